' Answers four report requests from a client socket: our market position, its commodity variant,
' bulk deals and cross trades. Each handler decodes the raw bytes into a ClientPosnRequest and
' asks g_oBusLogic for a DataTable. It copies the rows into a fixed-size array inside a response
' structure and streams that array to the same socket with SendData2Clients. The position and
' bulk-deal reports hold 50 rows per packet and cross trades hold 3. PktCount counts down to 0 on
' the closing packet so the client can tell when the reply is complete. A failed business call or
' any exception during the copy is reported back through SendErrorMsg under the request's message
' code.
Option Strict Off
Option Explicit On

Imports ClassLibrary.mdlStructure
Imports PointerStructures.Pointers
Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeDataLayer.DTOLayer
Imports ClassLibrary
Imports ClientServer
Imports System.Threading.Timer

Partial Public Module mdlReq_MoreReports


#Region "OurMktPosn"
    ''' <summary>
    ''' Overwrites the request's series with the trimmed sType before the query, so sType decides
    ''' both what is fetched and which message code carries the reply.
    ''' </summary>
    Public Sub ProcessOurMktPosnRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sType As String, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim res As FuncResponse = Nothing
        Dim pkt As xHawkEyeStructures.mdlStructures.ClientPosnRequest
        Dim dsData As DataTable
        Dim LongShortresData As LongShortResponse
        Try
            pkt = New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            ' Bytes2Struct returns the decoded value, which replaces pkt; the New instance above
            ' only supplies the type to decode into.
            pkt = Bytes2Struct(Bytes2Process, pkt.GetType())
            pkt.Series = sType.Trim()
            res = g_oBusLogic.GetOurMktPosition(pkt)
            If res.bStatus Then
                dsData = New DataTable()
                dsData = DirectCast(res.oRetObject, DataTable)
                LongShortresData = New LongShortResponse
                LongShortresData.LSData = New LongShortData(49) {}
                ' Packet count example: 120 rows give Ceiling(2.4) = 3, so the packets go out with
                ' PktCount 2, 1 and then 0 for the 20-row remainder. With exactly 100 rows the
                ' count starts at 2, only row 49 triggers an in-loop send (with 1), and the full
                ' 50-row final packet goes with 0. An empty table sends one packet of 50 default
                ' entries with PktCount 0.
                LongShortresData.PktCount = CInt(Math.Ceiling((dsData.Rows.Count / 50)))
                Dim cnt As Integer = 0
                For cnt = 0 To dsData.Rows.Count - 1
                    Dim mindex As Integer

                    ' Slot within the current packet, which wraps back to 0 after every 50th row.
                    mindex = cnt Mod 50

                    With LongShortresData.LSData(mindex)
                        .Exchange = dsData.Rows(cnt).Item("Exchange").ToString()
                        .ScripCodeNSE = dsData.Rows(cnt).Item("ScripCodeNSE").ToString()
                        .SymbolSeries = dsData.Rows(cnt).Item("SymbolSeries").ToString()
                        ' Amounts are multiplied by 100 before sending, so 12.34 becomes 1234; the
                        ' two quantities below are sent unscaled as Long. The fields follow
                        ' LongShortData's names rather than the columns (Bought goes to
                        ' LongCallAmt, M2MPl to NetAmt), so this pairing must match what the
                        ' client reads.
                        .LongCallAmt = CDbl(dsData.Rows(cnt).Item("Bought")) * 100
                        .ShortFuturesAmt = CDbl(dsData.Rows(cnt).Item("Sold")) * 100
                        .ShortCallAmt = CDbl(dsData.Rows(cnt).Item("Gross")) * 100
                        .LongPutAmt = CDbl(dsData.Rows(cnt).Item("Exposure")) * 100
                        .ShortPutAmt = CDbl(dsData.Rows(cnt).Item("Booked")) * 100
                        .NetAmt = CDbl(dsData.Rows(cnt).Item("M2MPl")) * 100
                        .ShortPut = CLng(dsData.Rows(cnt).Item("OurQty"))
                        .Net = CLng(dsData.Rows(cnt).Item("ExchQty"))
                        .LongFuturesAmt = CDbl(dsData.Rows(cnt).Item("PerCen")) * 100
                        .AtCheck = CDbl(dsData.Rows(cnt).Item("Atchk")) * 100
                    End With
                    ' A packet is flushed after each 50th row unless that row is also the last. In
                    ' that case the full array waits for the closing send below, so it carries
                    ' PktCount 0.
                    If (cnt + 1) Mod 50 = 0 Then
                        If cnt <> (dsData.Rows.Count - 1) Then
                            LongShortresData.PktCount = LongShortresData.PktCount - 1
                            ' Compares sType untrimmed: only exactly "C" selects the client
                            ' summary code, and any other value gets the scrip summary code.
                            If sType = "C" Then
                                SendData2Clients(LongShortresData, MessageCodes.ClientSummaryPosn, SocketID)
                                ' ReDim without Preserve allocates a new array of default entries,
                                ' so a short final packet carries no rows left over from the
                                ' previous packet.
                                ReDim LongShortresData.LSData(49)
                            Else
                                SendData2Clients(LongShortresData, MessageCodes.SendScripSummaryPosn, SocketID)
                                ReDim LongShortresData.LSData(49)
                            End If
                        End If
                    End If
                Next
                ' The closing packet is sent even when the loop sent nothing, and its slots past
                ' the last row keep default values.
                LongShortresData.PktCount = 0
                If sType = "C" Then
                    SendData2Clients(LongShortresData, MessageCodes.ClientSummaryPosn, SocketID)
                Else
                    SendData2Clients(LongShortresData, MessageCodes.SendScripSummaryPosn, SocketID)
                End If
            Else
                ' When the query fails, only the business layer's message goes back and no data
                ' packets are sent.
                SendErrorMsg(SocketID, res.Msg, MsgCd)
            End If
        Catch ex As Exception
            ' A conversion failure on any row, such as a DBNull in a numeric column, ends the
            ' reply here. Packets already sent stay sent, and the error message follows them.
            ErrorLog(ex)
            SendErrorMsg(SocketID, res.Msg, MsgCd)
        End Try
    End Sub
#End Region

#Region "OurMktPosnComm"
    ''' <summary>
    ''' Same flow as ProcessOurMktPosnRequest for the commodity report. sType is also passed to the
    ''' business layer, and the scrip code comes from the ScripCode column instead of ScripCodeNSE.
    ''' </summary>
    Public Sub ProcessOurMktPosnCommRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sType As String, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim res As FuncResponse = Nothing
        Dim pkt As xHawkEyeStructures.mdlStructures.ClientPosnRequest
        Dim dsData As DataTable
        Dim LongShortresData As LongShortResponse
        Try
            pkt = New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            pkt = Bytes2Struct(Bytes2Process, pkt.GetType())
            pkt.Series = sType.Trim()
            res = g_oBusLogic.GetOurMktPositionComm(pkt, sType)
            If res.bStatus Then
                dsData = New DataTable()
                dsData = DirectCast(res.oRetObject, DataTable)
                LongShortresData = New LongShortResponse
                LongShortresData.LSData = New LongShortData(49) {}
                LongShortresData.PktCount = CInt(Math.Ceiling((dsData.Rows.Count / 50)))
                Dim cnt As Integer = 0
                For cnt = 0 To dsData.Rows.Count - 1
                    Dim mindex As Integer

                    mindex = cnt Mod 50

                    With LongShortresData.LSData(mindex)
                        .Exchange = dsData.Rows(cnt).Item("Exchange").ToString()
                        .ScripCodeNSE = dsData.Rows(cnt).Item("ScripCode").ToString()
                        .SymbolSeries = dsData.Rows(cnt).Item("SymbolSeries").ToString()
                        .LongCallAmt = CDbl(dsData.Rows(cnt).Item("Bought")) * 100
                        .ShortFuturesAmt = CDbl(dsData.Rows(cnt).Item("Sold")) * 100
                        .ShortCallAmt = CDbl(dsData.Rows(cnt).Item("Gross")) * 100
                        .LongPutAmt = CDbl(dsData.Rows(cnt).Item("Exposure")) * 100
                        .ShortPutAmt = CDbl(dsData.Rows(cnt).Item("Booked")) * 100
                        .NetAmt = CDbl(dsData.Rows(cnt).Item("M2MPl")) * 100
                        .ShortPut = CLng(dsData.Rows(cnt).Item("OurQty"))
                        .Net = CLng(dsData.Rows(cnt).Item("ExchQty"))
                        .LongFuturesAmt = CDbl(dsData.Rows(cnt).Item("PerCen")) * 100
                        .AtCheck = CDbl(dsData.Rows(cnt).Item("Atchk")) * 100
                    End With
                    If (cnt + 1) Mod 50 = 0 Then
                        If cnt <> (dsData.Rows.Count - 1) Then
                            LongShortresData.PktCount = LongShortresData.PktCount - 1
                            ' Only exactly "CommM" picks the client-summary code; every other
                            ' sType is answered with the scrip-summary code.
                            If sType = "CommM" Then
                                SendData2Clients(LongShortresData, MessageCodes.ClientSummaryPosnComm_M, SocketID)
                                ReDim LongShortresData.LSData(49)
                            Else
                                SendData2Clients(LongShortresData, MessageCodes.ScripSummaryPosnComm_M, SocketID)
                                ReDim LongShortresData.LSData(49)
                            End If
                        End If
                    End If
                Next
                LongShortresData.PktCount = 0
                If sType = "CommM" Then
                    SendData2Clients(LongShortresData, MessageCodes.ClientSummaryPosnComm_M, SocketID)
                Else
                    SendData2Clients(LongShortresData, MessageCodes.ScripSummaryPosnComm_M, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, res.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, res.Msg, MsgCd)
        End Try
    End Sub
#End Region

#Region "Bulk Deal"


    ''' <summary>
    ''' Streams bulk deals 50 rows per packet under the single BulkDealData code. Unlike the
    ''' position handlers, it keeps the request's series as decoded and answers an exception with a
    ''' fixed message.
    ''' </summary>
    Public Sub ProcessbulkDealRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim dsData As New DataTable
        Dim res As FuncResponse
        Dim pkt As xHawkEyeStructures.mdlStructures.ClientPosnRequest
        Dim Resp As xHawkEyeStructures.mdlStructures.BulkDealResponse
        Try
            pkt = New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            pkt = Bytes2Struct(Bytes2Process, pkt.GetType())
            res = g_oBusLogic.GetBulkDeal(pkt)
            If res.bStatus Then
                dsData = DirectCast(res.oRetObject, DataTable)
                Resp = New xHawkEyeStructures.mdlStructures.BulkDealResponse
                Resp.BulkDealData = New xHawkEyeStructures.mdlStructures.BulkDealData(49) {}
                Resp.PktCount = CInt(Math.Ceiling(dsData.Rows.Count / 50))
                Dim mindex As Integer
                Dim cnt As Integer = 0
                For cnt = 0 To dsData.Rows.Count - 1
                    mindex = cnt Mod 50
                    With Resp.BulkDealData(mindex)
                        .ClientCode = dsData.Rows(cnt).Item("Clientcode").ToString().Trim()
                        .BranchID = dsData.Rows(cnt).Item("BranchId").ToString().Trim()
                        .Exchange = dsData.Rows(cnt).Item("Exchange").ToString().Trim()
                        ' DealDate is converted by D2N. A DBNull or non-date value throws and ends
                        ' the reply through the Catch.
                        .DealDate = D2N(CDate(dsData.Rows(cnt).Item("DealDate")))
                        .ScripCode = dsData.Rows(cnt).Item("ScripCode").ToString().Trim()
                        .ScripCodeNSE = dsData.Rows(cnt).Item("ScripName").ToString().Trim()
                        ' BuySell is converted from its string form, so text such as "1" converts,
                        ' while an empty value throws.
                        .BuySell = CShort(dsData.Rows(cnt).Item("BuySell").ToString())
                        ' The price is scaled by 100 like the position amounts, and the quantity
                        ' is sent as is.
                        .DealRate = CDbl(dsData.Rows(cnt).Item("TrdPrice")) * 100
                        .TrdQty = CLng(dsData.Rows(cnt).Item("TradeQty"))
                    End With
                    If (cnt + 1) Mod 50 = 0 Then
                        If cnt <> (dsData.Rows.Count - 1) Then
                            ' Same countdown as the position reports: 75 rows give a count of 2,
                            ' the first packet goes with 1 and the 25-row remainder with 0.
                            Resp.PktCount = Resp.PktCount - 1
                            SendData2Clients(Resp, MessageCodes.BulkDealData, SocketID)
                            ReDim Resp.BulkDealData(49)
                        End If
                    End If
                Next
                Resp.PktCount = 0
                SendData2Clients(Resp, MessageCodes.BulkDealData, SocketID)
                ReDim Resp.BulkDealData(49)
            Else
                SendErrorMsg(SocketID, res.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Any failure sends this fixed text rather than the business layer's message.
            SendErrorMsg(SocketID, "Unable to process Bulk Deal Request", Msgcd)
        End Try
    End Sub
#End Region

#Region "CrossTrade"
    ''' <summary>
    ''' Streams cross-trade rows three per packet, sending CT requests under SendCrossTradesData and
    ''' ST requests under SendScripTrdData.
    ''' </summary>
    Public Sub ProcessCrossTradesRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sType As String, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim res As FuncResponse
        Dim pkt As xHawkEyeStructures.mdlStructures.ClientPosnRequest
        Dim dsData As DataTable
        Dim CTStruct As xHawkEyeStructures.mdlStructures.CrossTradeResponse
        Try
            pkt = New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            pkt = Bytes2Struct(Bytes2Process, pkt.GetType())
            pkt.Series = sType.Trim()
            res = g_oBusLogic.GetCrossTradesData(pkt)
            If res.bStatus Then
                dsData = New DataTable
                dsData = DirectCast(res.oRetObject, DataTable)
                ' CTStruct is filled without New, which relies on CrossTradeResponse being a
                ' structure; only its array needs allocating.
                CTStruct.CrossTradeData = New xHawkEyeStructures.mdlStructures.CrossTradeData(2) {}
                ' With three rows per packet, 7 rows give Ceiling(7/3) = 3. Rows 0-2 go with
                ' PktCount 2, rows 3-5 with 1, and row 6 alone in the closing packet with 0.
                CTStruct.PktCount = CInt(Math.Ceiling(dsData.Rows.Count / 3))
                Dim cnt As Integer = 0
                For cnt = 0 To dsData.Rows.Count - 1
                    Dim mIndex As Integer

                    mIndex = cnt Mod 3


                    With CTStruct.CrossTradeData(mIndex)
                        ' CStr on these required columns throws for a DBNull or a missing column,
                        ' which aborts the reply through the Catch after any packets already sent.
                        .BranchID = CStr(dsData.Rows(cnt).Item("BranchId"))
                        .ClientCode = CStr(dsData.Rows(cnt).Item("Clientcode"))
                        .ClientName = CStr(dsData.Rows(cnt).Item("ClientName"))
                        .Exchange = CStr(dsData.Rows(cnt).Item("Exchange"))
                        .ScripCode = CStr(dsData.Rows(cnt).Item("ScripCode"))
                        .ScripCodeNSE = CStr(dsData.Rows(cnt).Item("ScripCodeNSE"))
                        .ScripName = CStr(dsData.Rows(cnt).Item("SymbolSeries"))
                        .BuySell = CShort(dsData.Rows(cnt).Item("BuySell"))
                        .TrdQty = CLng(dsData.Rows(cnt).Item("TradeQty"))
                        ' The trade rate is sent unscaled, unlike Percentage below and the amounts
                        ' in the other reports.
                        .TrdRate = CDbl(dsData.Rows(cnt).Item("TrdPrice"))
                        .OrderNo = CStr(dsData.Rows(cnt).Item("OrderNo"))
                        .TradeNo = CStr(dsData.Rows(cnt).Item("TradeNo"))
                        .TradeTime = D2N(CDate(dsData.Rows(cnt).Item("TradeTime")))
                        .OrderTime = D2N(CDate(dsData.Rows(cnt).Item("OrderTime")))
                        .OBranchID = CStr(dsData.Rows(cnt).Item("OBranchId"))
                        .OClientCode = CStr(dsData.Rows(cnt).Item("OClientcode"))
                        .OClientName = CStr(dsData.Rows(cnt).Item("OClientName"))
                        .OOrderNo = CStr(dsData.Rows(cnt).Item("OOrderNo"))
                        .OOrderTime = D2N(CDate(dsData.Rows(cnt).Item("OOrderTime")))
                        .TerminalID = CLng(dsData.Rows(cnt).Item("TerminalID"))

                        .OTerminalID = CLng(dsData.Rows(cnt).Item("OTerminalID"))
                        ' BSEGroup, ExchQty, NNFCode and ONNFCode are read only when the query
                        ' returned those columns. Column presence is the same for every row, so
                        ' when a column is absent that field stays at its default throughout.
                        If dsData.Columns.IndexOf("BSEGroup") <> -1 Then
                            .BSEGroup = CStr(dsData.Rows(cnt).Item("BSEGroup"))
                        End If
                        If dsData.Columns.IndexOf("ExchQty") <> -1 Then
                            .ExchQty = CLng(dsData.Rows(cnt).Item("ExchQty"))
                        End If
                        ' Percentage is multiplied by 100 before sending, so 2.5 becomes 250.
                        .Percentage = CDbl(dsData.Rows(cnt).Item("Percentage")) * 100
                        If dsData.Columns.IndexOf("NNFCode") <> -1 Then
                            .NNFCode = CLng(dsData.Rows(cnt).Item("NNFCode"))
                        End If
                        If dsData.Columns.IndexOf("ONNFCode") <> -1 Then
                            .ONNFCode = CLng(dsData.Rows(cnt).Item("ONNFCode"))
                        End If


                    End With
                    If (cnt + 1) Mod 3 = 0 Then
                        If cnt <> (dsData.Rows.Count - 1) Then
                            CTStruct.PktCount = CTStruct.PktCount - 1
                            ' The trimmed sType is compared here. For a value other than CT or ST
                            ' nothing is sent, but the count still drops and the array is still
                            ' reset, so the client receives no packets at all.
                            If sType.Trim() = "CT" Then
                                SendData2Clients(CTStruct, MessageCodes.SendCrossTradesData, SocketID)
                            Else
                                If sType.Trim() = "ST" Then
                                    SendData2Clients(CTStruct, MessageCodes.SendScripTrdData, SocketID)
                                End If
                            End If
                            ReDim CTStruct.CrossTradeData(2)
                        End If
                    End If
                Next
                ' The closing packet follows the same CT/ST choice and likewise goes nowhere for
                ' any other sType.
                CTStruct.PktCount = 0
                If sType.Trim() = "CT" Then
                    SendData2Clients(CTStruct, MessageCodes.SendCrossTradesData, SocketID)
                Else
                    If sType.Trim() = "ST" Then
                        SendData2Clients(CTStruct, MessageCodes.SendScripTrdData, SocketID)
                    End If
                End If
            Else
                SendErrorMsg(SocketID, res.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process Cross Trades request data", MsgCd)
        End Try
    End Sub
#End Region

End Module
