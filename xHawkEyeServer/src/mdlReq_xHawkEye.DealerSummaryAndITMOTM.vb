' Answers client requests for dealer summaries, in-the-money/out-of-the-money views, all-segment
' client positions and context-menu rights. Each handler decodes the request bytes into a
' structure where the request has one, asks g_oBusLogic for a DataTable, and streams the rows back
' over the caller's socket in fixed-size packets. A handler fills an array of record slots and
' hands it to SendData2Clients when a block fills and more rows remain, then reallocates the array
' and continues; the last block goes out after the loop with its own Pktcount. A failed business
' call, or an exception while reading rows, ends in SendErrorMsg, possibly after some packets have
' already been sent.
Option Strict Off
Option Explicit On

Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlStructure
Imports ClassLibrary.mdlCommon
Imports ClientServer.mdlCommon

Partial Module mdlReq_xHawkEye

    ''' <summary>
    ''' Streams the terminal-wise dealer summary in blocks of 200 rows, choosing the reply's message
    ''' code from sSegment.
    ''' </summary>
    Public Sub ProcessTermWiseDealerSummaryRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sSegment As String, ByVal MsgCd As MessageCodes)
        Dim oStDealerRequest As New stDealerIDRequest
        Dim FuncReturn2 As New FuncResponse
        Try
            ' The raw bytes are mapped onto stDealerIDRequest by Bytes2Struct, so the byte layout
            ' must match that structure.
            oStDealerRequest = CType(Bytes2Struct(Bytes2Process, oStDealerRequest.GetType), stDealerIDRequest)
            ' Only the copy stored in the request is trimmed; the segment comparisons further down
            ' use sSegment exactly as passed.
            oStDealerRequest.Segment = sSegment.Trim

            FuncReturn2 = g_oBusLogic.GetTerminalWiseDealerSummary(oStDealerRequest)

            If FuncReturn2.bStatus = True Then
                Dim dt As DataTable = CType(FuncReturn2.oRetObject, DataTable)
                Dim StDealerResponse As New stDealerIDResponse
                ' Slots 0 to 199 give 200 records per packet, matching the Mod 200 arithmetic
                ' below.
                ReDim StDealerResponse.DealerData(199)
                Dim i, iMod As Int32
                For i = 0 To dt.Rows.Count - 1
                    ' Row 205 lands in slot 5 of the second packet, because 205 Mod 200 = 5.
                    iMod = i Mod 200
                    With StDealerResponse.DealerData(iMod)
                        ' Optional columns are read only when the table has them, so the same loop
                        ' serves cash and F&O result shapes; absent ones keep their default
                        ' values.
                        If dt.Columns.IndexOf("ScripCode") <> -1 Then
                            .BSEScripCode = CStr(dt.Rows(i).Item("ScripCode"))
                        End If
                        ' ToString turns a DBNull cell into an empty string rather than throwing.
                        .NSEScripCode = dt.Rows(i).Item("ScripCodeNSE").ToString()
                        .SymbolSeries = dt.Rows(i).Item("SymbolSeries").ToString()
                        ' The quantity columns are required: a missing column or a DBNull cell
                        ' throws here, which jumps to the error reply.
                        .BODQty = CType(dt.Rows(i).Item("BOD"), Long)
                        ' Prices are sent as whole numbers scaled by 10000 and rounded by CLng, so
                        ' 123.4567 becomes 1234567 before being stored as Single.
                        .Rate = CType(CLng(CDbl(dt.Rows(i).Item("Rate")) * 10000), Single)
                        .BuyQty = CType(dt.Rows(i).Item("BuyQty"), Long)
                        .BuyValue = CType(CLng(CDbl(dt.Rows(i).Item("BuyValue")) * 10000), Single)
                        .SellQty = CType(dt.Rows(i).Item("SellQty"), Long)
                        .SellValue = CType(CLng(CDbl(dt.Rows(i).Item("SellValue")) * 10000), Single)
                        .NetQty = CType(dt.Rows(i).Item("NetQty"), Long)
                        .LastRate = CType(CLng(CDbl(dt.Rows(i).Item("LastRate")) * 10000), Single)
                        ' LiqValue keeps the same 10000 scaling but stays a Long, for example
                        ' 1.23456 becomes 12346 after rounding.
                        .LiqValue = CType(CDbl(dt.Rows(i).Item("LiqValue")) * 10000, Long)
                        If dt.Columns.IndexOf("Expiry") <> -1 Then
                            .Expiry = D2N(CDate(dt.Rows(i).Item("Expiry")))
                        End If
                        If dt.Columns.IndexOf("Series") <> -1 Then .Series = CStr(dt.Rows(i).Item("Series"))
                        If dt.Columns.IndexOf("StrikePrice") <> -1 Then .StrikePrice = CType(dt.Rows(i).Item("StrikePrice"), Long)
                        If dt.Columns.IndexOf("SPANMgn") <> -1 Then .SPANMgn = CType(dt.Rows(i).Item("SPANMgn"), Long)
                        If dt.Columns.IndexOf("ExpMgn") <> -1 Then .ExpMgn = CType(dt.Rows(i).Item("ExpMgn"), Long)
                    End With
                    ' A packet is sent inside the loop only when a block of 200 fills and rows
                    ' remain. With 400 rows, index 199 sends the first packet, while index 399 is
                    ' the last row and is left for the final send, so exactly two packets go out.
                    If (i + 1) Mod 200 = 0 Then
                        If i <> dt.Rows.Count - 1 Then
                            ' Pktcount starts at 0 here, so the intermediate packets carry -1, -2
                            ' and so on, and only the last one carries 0.
                            StDealerResponse.Pktcount -= 1
                            ' A segment other than "C", "F" or "CF" sends no packets at all,
                            ' although every row is still read.
                            If sSegment = "C" Then
                                SendData2Clients(StDealerResponse, MessageCodes.MSG_CODE_DEALER_SUMMARY_CASH, SocketID)
                            ElseIf sSegment = "F" Then
                                SendData2Clients(StDealerResponse, MessageCodes.MSG_CODE_DEALER_SUMMARY_FNO, SocketID)
                            ElseIf sSegment = "CF" Then
                                SendData2Clients(StDealerResponse, MessageCodes.MSG_CODE_DEALER_SUMMARY_ALL_SEG, SocketID)
                            End If
                            ' Reallocating gives fresh default slots, so rows from the previous
                            ' block are not resent in a partly filled final packet.
                            ReDim StDealerResponse.DealerData(199)
                        End If
                    End If
                Next
                ' The final packet is marked 0. Its slots past the last row stay at their
                ' defaults, and an empty table yields one packet with no filled slots.
                StDealerResponse.Pktcount = 0
                'Last Pkt
                If sSegment = "C" Then
                    SendData2Clients(StDealerResponse, MessageCodes.MSG_CODE_DEALER_SUMMARY_CASH, SocketID)
                ElseIf sSegment = "F" Then
                    SendData2Clients(StDealerResponse, MessageCodes.MSG_CODE_DEALER_SUMMARY_FNO, SocketID)
                ElseIf sSegment = "CF" Then
                    SendData2Clients(StDealerResponse, MessageCodes.MSG_CODE_DEALER_SUMMARY_ALL_SEG, SocketID)
                End If
            Else
                ' The business layer's own message is returned under the request's message code.
                SendErrorMsg(SocketID, FuncReturn2.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' FuncReturn2 is still the freshly created response if the failure happened before or
            ' during the business call, so the message sent is whatever that object holds.
            SendErrorMsg(SocketID, FuncReturn2.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the first in-the-money/out-of-the-money view in packets of the reply's 50 rows. Pktcount counts
    ''' down so that it shows how many packets are still to follow.
    ''' </summary>
    Public Sub ProcessIntheMoneyOuttheMoneyIDataRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Int32, ByVal Msgcd As MessageCodes)
        Dim ReturnData2Request As New FuncResponse
        Dim oClientPositnReq As New ClientPosnRequest
        Dim Count As Int32
        Dim PktRem As Integer
        Try

            ' Bytes2Struct maps the request bytes onto ClientPosnRequest; the same structure feeds
            ' the second in/out-of-the-money view below.
            oClientPositnReq = CType(Bytes2Struct(Bytes2Process, oClientPositnReq.GetType), ClientPosnRequest)

            ReturnData2Request = g_oBusLogic.getInMoneyOutMoneyIData(oClientPositnReq)
            If ReturnData2Request.bStatus = True Then
                Dim dt As DataTable = CType(ReturnData2Request.oRetObject, DataTable)
                Dim StIneIData2Send As New stIntheMoneyOuttheMoneyResponse
                ' With Option Strict Off the rounded-up Double converts implicitly to Int32. For
                ' example, 120 rows in blocks of 50 gives a Count of 3.
                Count = Math.Ceiling(dt.Rows.Count / stIntheMoneyOuttheMoneyResponse.cNoOfRecs)
                ReDim StIneIData2Send.stIntheMoneyOuttheMoneyDt(stIntheMoneyOuttheMoneyResponse.cNoOfRecs - 1)
                For index As Integer = 0 To dt.Rows.Count - 1
                    ' cNoOfRecs sets both the slot count and the block boundary, so changing it
                    ' keeps the two consistent.
                    PktRem = index Mod stIntheMoneyOuttheMoneyResponse.cNoOfRecs
                    With StIneIData2Send.stIntheMoneyOuttheMoneyDt(PktRem)
                        .BranchCode = CStr(dt.Rows(index)("BranchID"))
                        .ClientCode = CStr(dt.Rows(index)("ClientCode"))
                        .ClientName = CStr(dt.Rows(index)("ClientName"))
                        .NSEScripCode = CStr(dt.Rows(index)("ScripCodeNSE"))
                        .SymbolSeries = CStr(dt.Rows(index)("SymbolSeries"))
                        .BOD = CType(dt.Rows(index)("BOD"), Long)
                        ' Unlike the dealer summary, rates and values are copied as Single without
                        ' any 10000 scaling.
                        .Rate = CType(dt.Rows(index)("Rate"), Single)
                        .LastRate = CType(dt.Rows(index)("LastRate"), Single)
                        .SpotPrice = CType(dt.Rows(index)("SpotPrice"), Single)
                        .BuyQty = CType(dt.Rows(index)("BuyQty"), Long)
                        .BuyAvgRate = CType(dt.Rows(index)("BuyPrice"), Single)
                        .BuyValue = CType(dt.Rows(index)("BuyValue"), Single)
                        .SellQty = CType(dt.Rows(index)("SellQty"), Long)
                        .SellAvgRate = CType(dt.Rows(index)("SellPrice"), Single)
                        .SellValue = CType(dt.Rows(index)("SellValue"), Single)
                        .NetQty = CType(dt.Rows(index)("NetQty"), Long)
                        .TotalValue = CType(dt.Rows(index)("TotalValue"), Single)
                        ' dt.Rows(index).Table is dt itself; ExchQty, OI and Chng are filled only
                        ' when the result carries those columns.
                        If dt.Rows(index).Table.Columns.IndexOf("ExchQty") <> -1 Then .ExchQty = CType(dt.Rows(index)("ExchQty"), Long)
                        If dt.Rows(index).Table.Columns.IndexOf("OI") <> -1 Then .OI = CType(dt.Rows(index)("OI"), Long)
                        If dt.Rows(index).Table.Columns.IndexOf("Chng") <> -1 Then .ChgPerc = CType(dt.Rows(index)("Chng"), Double)
                    End With
                    ' The boundary works as in the dealer summary: a full block is sent in the
                    ' loop only if more rows follow.
                    If (index + 1) Mod stIntheMoneyOuttheMoneyResponse.cNoOfRecs = 0 Then
                        If index <> dt.Rows.Count - 1 Then
                            Count = Count - 1
                            ' Count is decremented before each send, so with Count 3 the packets
                            ' carry 2, then 1, then 0 on the final send.
                            StIneIData2Send.Pktcount = Count
                            SendData2Clients(StIneIData2Send, MessageCodes.MSG_CODE_INMONEY_DATA_I, SocketID)
                            ReDim StIneIData2Send.stIntheMoneyOuttheMoneyDt(stIntheMoneyOuttheMoneyResponse.cNoOfRecs - 1)
                        End If
                    End If
                Next
                ' With no rows Count starts at 0, so the single packet sent here carries -1.
                Count = Count - 1
                StIneIData2Send.Pktcount = Count
                SendData2Clients(StIneIData2Send, MessageCodes.MSG_CODE_INMONEY_DATA_I, SocketID)
            Else
                SendErrorMsg(SocketID, ReturnData2Request.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, ReturnData2Request.Msg, Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Streams the second in/out-of-the-money view with the same packet counting as the first,
    ''' filling a smaller set of position fields and replying under MSG_CODE_INMONEY_DATA_II.
    ''' </summary>
    Public Sub ProcessIntheMoneyOuttheMoneyIIDataRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Int32, ByVal Msgcd As MessageCodes)
        Dim ReturnData2Request As New FuncResponse
        Dim oClientPositnReq As New ClientPosnRequest
        Dim Count As Int32
        Dim PktRem As Integer
        Try
            oClientPositnReq = CType(Bytes2Struct(Bytes2Process, oClientPositnReq.GetType), ClientPosnRequest)


            ReturnData2Request = g_oBusLogic.getInMoneyOutMoneyDataII(oClientPositnReq)
            If ReturnData2Request.bStatus = True Then
                Dim dt As DataTable = CType(ReturnData2Request.oRetObject, DataTable)
                Dim StIneIData2Send As New stIntheMoneyOuttheMoneyResponse
                Count = Math.Ceiling(dt.Rows.Count / stIntheMoneyOuttheMoneyResponse.cNoOfRecs)
                ReDim StIneIData2Send.stIntheMoneyOuttheMoneyDt(stIntheMoneyOuttheMoneyResponse.cNoOfRecs - 1)
                For index As Integer = 0 To dt.Rows.Count - 1
                    PktRem = index Mod stIntheMoneyOuttheMoneyResponse.cNoOfRecs
                    With StIneIData2Send.stIntheMoneyOuttheMoneyDt(PktRem)
                        .BranchCode = CStr(dt.Rows(index)("BranchID"))
                        .ClientName = CStr(dt.Rows(index)("ClientName"))
                        .ClientCode = CStr(dt.Rows(index)("ClientCode"))
                        .SymbolSeries = CStr(dt.Rows(index)("SymbolSeries"))
                        .SpotPrice = CType(dt.Rows(index)("SpotPrice"), Single)
                        ' NetPosnQty is read as Integer, and OutOrIn and Diff come straight from
                        ' the business result without scaling.
                        .NetPosnQty = CType(dt.Rows(index)("NetPosnQty"), Integer)
                        .OutOrIn = CStr(dt.Rows(index)("OutOrIn"))
                        .Diff = CType(dt.Rows(index)("Diff"), Single)
                        If dt.Rows(index).Table.Columns.IndexOf("ExchQty") <> -1 Then .ExchQty = CType(dt.Rows(index)("ExchQty"), Long)
                        If dt.Rows(index).Table.Columns.IndexOf("OI") <> -1 Then .OI = CType(dt.Rows(index)("OI"), Long)
                        If dt.Rows(index).Table.Columns.IndexOf("Chng") <> -1 Then .ChgPerc = CType(dt.Rows(index)("Chng"), Double)
                    End With
                    If (index + 1) Mod stIntheMoneyOuttheMoneyResponse.cNoOfRecs = 0 Then
                        If index <> dt.Rows.Count - 1 Then
                            Count = Count - 1
                            StIneIData2Send.Pktcount = Count
                            ' Only the message code differs from the first view, so clients tell
                            ' the two replies apart by code alone.
                            SendData2Clients(StIneIData2Send, MessageCodes.MSG_CODE_INMONEY_DATA_II, SocketID)
                            ReDim StIneIData2Send.stIntheMoneyOuttheMoneyDt(stIntheMoneyOuttheMoneyResponse.cNoOfRecs - 1)
                        End If
                    End If
                Next
                Count = Count - 1
                StIneIData2Send.Pktcount = Count
                SendData2Clients(StIneIData2Send, MessageCodes.MSG_CODE_INMONEY_DATA_II, SocketID)
            Else
                SendErrorMsg(SocketID, ReturnData2Request.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, ReturnData2Request.Msg, Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Streams client positions across segments in blocks of 100 rows, counting Pktcount down from
    ''' the total number of packets.
    ''' </summary>
    Public Sub ProcessAllSegClientPosnRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim ReturnData2Request As New FuncResponse
        Dim StAddNewReq As New stAllSegClientPosnDataRequest
        Dim BSEScripCodeOrSegment As String
        Dim index, PktRem As Int32
        Try
            StAddNewReq = CType(Bytes2Struct(Bytes2Process, StAddNewReq.GetType), stAllSegClientPosnDataRequest)
            BSEScripCodeOrSegment = ""
            ReturnData2Request = g_oBusLogic.GetAllSegClientPosnData(StAddNewReq)

            If ReturnData2Request.bStatus = True Then
                Dim dt As DataTable = CType(ReturnData2Request.oRetObject, DataTable)

                Dim stClientPosn2Send As New stAllSegClientPosnResponse
                ReDim stClientPosn2Send.stAllSegClData(99)
                ' Pktcount starts at the packet total. With 250 rows it is 3, the sends at index
                ' 99 and 199 carry 2 and 1, and the last packet carries 0 with 50 filled slots.
                stClientPosn2Send.Pktcount = Math.Ceiling(dt.Rows.Count / 100)
                For index = 0 To dt.Rows.Count - 1
                    PktRem = index Mod 100
                    With stClientPosn2Send.stAllSegClData(PktRem)
                        'Branch Code & Client Code
                        .BranchCode = CStr(dt.Rows(index)("BranchID"))
                        .ClientCode = CStr(dt.Rows(index)("ClientCode"))

                        ' CStr throws on a DBNull cell, so these identifying columns must be
                        ' non-null for every row.
                        .BSEScripCode = CStr(dt.Rows(index)("ScripCode"))
                        ' TokenNo is always sent as 0.
                        .TokenNo = 0
                        .NSEScripCode = CStr(dt.Rows(index)("ScripCodeNSE"))

                        'Data
                        .ExchType = CStr(dt.Rows(index)("ExchType"))
                        .SymbolSeries = CStr(dt.Rows(index)("SymbolSeries"))
                        .BOD = CType(dt.Rows(index)("BOD"), Integer)
                        .Rate = CType(dt.Rows(index)("Rate"), Single)
                        .BuyQty = CType(dt.Rows(index)("BuyQty"), Long)
                        .BuyAvgRate = CType(dt.Rows(index)("BuyAvgRate"), Single)
                        .SellQty = CType(dt.Rows(index)("SellQty"), Long)
                        .SellAvgRate = CType(dt.Rows(index)("SellAvgRate"), Single)
                        .LastRate = CType(dt.Rows(index)("LastRate"), Single)
                        .MktLot = CType(dt.Rows(index)("MktLot"), Long)

                        .PriceDe = CType(dt.Rows(index)("PriceDe"), Single)
                        .GeneralDe = CType(dt.Rows(index)("GeneralDe"), Single)

                        ' DataColumnCollection name lookups ignore case when the name is
                        ' unambiguous, so checking "SpanMgn" admits the "SPANMgn" reads below. The
                        ' margin, expiry and strike fields are filled only for results that have
                        ' this column.
                        If dt.Rows(index).Table.Columns.IndexOf("SpanMgn") <> -1 Then


                            ' Null margins are sent as 0 instead of failing the cast.
                            If dt.Rows(index)("SPANMgn") Is System.DBNull.Value Then
                                .SPANMgn = 0
                            Else
                                .SPANMgn = CType(dt.Rows(index)("SPANMgn"), Single)
                            End If
                            If dt.Rows(index)("ExposureMgn") Is System.DBNull.Value Then
                                .ExposureMgn = 0
                            Else
                                .ExposureMgn = CType(dt.Rows(index)("ExposureMgn"), Single)
                            End If

                            ' Expiry is set only when the column exists and the cell converts to a
                            ' date; otherwise it keeps its default value.
                            If dt.Rows(index).Table.Columns.IndexOf("Expiry") <> -1 AndAlso
                            IsDate(dt.Rows(index)("Expiry")) = True Then
                                .Expiry = D2N(CDate(dt.Rows(index)("Expiry")))
                            End If
                            ' StrikePrice goes through getNumDataIFColExists rather than a direct
                            ' cell read.
                            .StrikePrice = CType(getNumDataIFColExists(dt.Rows(index), "StrikePrice"), Single)
                        End If
                    End With
                    If (index + 1) Mod 100 = 0 Then
                        If index <> dt.Rows.Count - 1 Then
                            ' Decrements from the starting total, unlike the dealer summary, which
                            ' counts down from 0.
                            stClientPosn2Send.Pktcount -= 1
                            SendData2Clients(stClientPosn2Send, MessageCodes.MSG_CODE_ALL_SEG_CLIENT_POSN, SocketID)
                            ReDim stClientPosn2Send.stAllSegClData(99)
                        End If
                    End If
                Next index
                ' The last packet is forced to 0 regardless of the running count.
                stClientPosn2Send.Pktcount = 0
                SendData2Clients(stClientPosn2Send, MessageCodes.MSG_CODE_ALL_SEG_CLIENT_POSN, SocketID)
            Else
                SendErrorMsg(SocketID, ReturnData2Request.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, ReturnData2Request.Msg, Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Takes no request fields; the business layer returns the context-menu table, which is sent in
    ''' blocks of 100 rows.
    ''' </summary>
    Public Sub ProcessGetContextMenuDataRequest(ByVal Bytes2Process() As Byte, SocketID As Int32, ByVal Msgcd As MessageCodes)
        Dim FuncRetData As FuncResponse
        Dim ContextData As DataTable
        Dim StRetData As stContextMenuResponse
        Dim index As Integer
        Dim PktRem As Integer
        Try
            FuncRetData = g_oBusLogic.GetContextMenuData()
            ' When the business layer reports failure, its message is sent back as an error reply.
            If FuncRetData.bStatus = True Then
                ContextData = New Data.DataTable
                ContextData = CType(FuncRetData.oRetObject, Data.DataTable)
                StRetData = New stContextMenuResponse
                ReDim StRetData.Data(99)
                ' Starts at the packet total and counts down, ending at 0 as in the all-segment
                ' reply.
                StRetData.Pktcount = Math.Ceiling(ContextData.Rows.Count / 100)
                For index = 0 To ContextData.Rows.Count - 1
                    PktRem = index Mod 100
                    With StRetData.Data(PktRem)
                        ' ToString yields an empty string for DBNull, so null rights or report
                        ' names do not abort the reply.
                        .ContextMenuRights = ContextData.Rows(index)("Rights").ToString
                        .ReportName = ContextData.Rows(index)("ReportName").ToString
                    End With
                    If (index + 1) Mod 100 = 0 Then
                        If index <> ContextData.Rows.Count - 1 Then
                            StRetData.Pktcount = StRetData.Pktcount - 1
                            SendData2Clients(StRetData, MessageCodes.MSG_CODE_CONTEXT_MENU_DATA, SocketID)
                            ReDim StRetData.Data(99)
                        End If
                    End If
                Next
                StRetData.Pktcount = 0
                SendData2Clients(StRetData, MessageCodes.MSG_CODE_CONTEXT_MENU_DATA, SocketID)
            Else
                SendErrorMsg(SocketID, FuncRetData.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' The catch block sends a fixed message rather than the business layer's message.
            SendErrorMsg(SocketID, "Failed to Process Get Context Menu Data'", Msgcd)
        End Try
    End Sub

End Module
