' Answers client requests for commodity position data. Each handler decodes a request structure
' from the raw socket bytes, fetches rows through g_oBusLogic, copies each row into a fixed-size
' response array and sends the array back on the requesting socket as a series of packets. The NSE
' and BSE handlers send 150 rows per packet and differ only in the business call, the segment code
' they answer and their reply message codes. The two CRT handlers send 30 rows per packet. In
' every packet that is sent, Pktcount is the number of packets still to follow, so zero marks the
' last one. A failed business call or any exception is answered through SendErrorMsg on the same
' socket, and exceptions are also passed to ErrorLog.
Imports ClientServer
Imports ClassLibrary
Imports xHawkEyeDataLayer
Imports ClassLibrary.mdlCommon
Imports xHawkEyeStructures
Imports xHawkEyeStructures.mdlStructures
Imports System.Math
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports Microsoft
Imports Microsoft.VisualBasic
Imports Microsoft.Win32


Partial Module mdlReq_xHawkEye

#Region "NseCommClientPosition"
    ''' <summary>
    ''' Sends one client's NSE commodity positions in packets of 150 rows. When IsBod is 1 it also
    ''' registers the socket for later summary updates. Replies go out only for segment "NG".
    ''' </summary>
    Friend Sub ProcessNseCommClientPositionDataRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim lFuncResponse As New FuncResponse()
        Try
            ' The structure type is taken from the still-empty local variable, and Bytes2Struct
            ' fills it from the received bytes.
            Dim iClientPosnRequest As ClientPositionDataRequest = CType(Bytes2Struct(Bytes2Process, iClientPosnRequest.GetType), ClientPositionDataRequest)

            ' The trimmed segment is kept before the business call and written back after it. The
            ' "NG" tests below therefore use the segment as received, whatever the call leaves in
            ' the field.
            Dim tmpSegment As String = ""
            tmpSegment = iClientPosnRequest.Segment.Trim

            lFuncResponse = g_oBusLogic.GetNseCommClientPosition(iClientPosnRequest)
            iClientPosnRequest.Segment = tmpSegment.Trim
            If lFuncResponse.bStatus Then
                Dim dt As DataTable = lFuncResponse.oRetObject
                Dim iClientPosnDataResponse As New stClientPositionDataResponse
                ' The array has 150 slots, indexed 0 to 149. Rows are written into slot i Mod 150.
                iClientPosnDataResponse.stClPosnData = New stClientPositionData(149) {}
                ' Only beginning-of-day requests add this socket to g_slClientsForSummary under
                ' the client code. Registration happens before any rows are read.
                If iClientPosnRequest.IsBod = 1 Then
                    AddSocket2Coll(g_slClientsForSummary, iClientPosnRequest.clientCode, SocketID, MsgCd)
                End If
                ' Holds the total packet count and counts down as packets go out. For example, 320
                ' rows gives Ceiling(2.13) = 3.
                iClientPosnDataResponse.Pktcount = Ceiling(dt.Rows.Count / 150)
                Dim i As Integer = 0
                Dim iMod As Integer = 0
                For i = 0 To dt.Rows.Count - 1
                    iMod = (i Mod 150)
                    With iClientPosnDataResponse.stClPosnData(iMod)

                        ' These columns are read without an existence check. A missing column, or
                        ' a DBNull in one of the CType conversions, throws and ends in the Catch
                        ' below. By then, earlier full packets may already have been sent.
                        .BranchCode = dt.Rows(i).Item("BranchID")
                        .ClientCode = dt.Rows(i).Item("ClientCode")
                        .Category = dt.Rows(i).Item("Category")
                        .BSEScripCode = dt.Rows(i).Item("ScripCode")
                        .AZCat = dt.Rows(i).Item("AZCat")
                        ' The token number is always sent as zero in this response.
                        .TokenNo = 0
                        .NSEScripCode = dt.Rows(i).Item("ScripCodeNSE")
                        .Exchange = getStrDataIFColExists(dt.Rows(i), "Exchange")
                        .SymbolSeries = dt.Rows(i).Item("SymbolSeries")
                        ' Series is optional. When the column is absent, the slot keeps its
                        ' default value.
                        If dt.Columns.IndexOf("Series") <> -1 Then
                            .series = dt.Rows(i).Item("Series")
                        End If
                        .BOD = CType(dt.Rows(i).Item("BOD"), Integer)

                        .Rate = CType(dt.Rows(i).Item("Rate"), Single)
                        .BODValue = CType(dt.Rows(i).Item("BODValue"), Single)
                        .BuyQty = CType(dt.Rows(i).Item("BuyQty"), Long)
                        .BuyAvgRate = CType(dt.Rows(i).Item("BuyAvgRate"), Single)
                        .BuyValue = CType(dt.Rows(i).Item("BuyValue"), Single)
                        .SellQty = CType(dt.Rows(i).Item("SellQty"), Long)
                        .SellAvgRate = CType(dt.Rows(i).Item("SellAvgRate"), Single)
                        .SellValue = CType(dt.Rows(i).Item("SellValue"), Single)
                        .LastRate = CType(dt.Rows(i).Item("LastRate"), Single)
                        .NetValue = CType(dt.Rows(i).Item("NetValue"), Single)


                        ' Every margin-related field below is filled only when the SpanMgn column
                        ' exists. Inside that block, ExposureMgn is read without its own check.
                        ' SPANMgn, ExposureMgn and DayNetQty turn DBNull into 0.
                        If dt.Rows(i).Table.Columns.IndexOf("SpanMgn") <> -1 Then
                            If dt.Rows(i).Item("SPANMgn") Is DBNull.Value Then
                                .SPANMgn = 0
                            Else
                                .SPANMgn = dt.Rows(i).Item("SPANMgn")
                            End If
                            If dt.Rows(i).Item("ExposureMgn") Is DBNull.Value Then
                                .ExposureMgn = 0
                            Else
                                .ExposureMgn = dt.Rows(i).Item("ExposureMgn")
                            End If
                            ' Expiry is set only when the column exists and its value parses as a
                            ' date. Otherwise the slot keeps its default.
                            If dt.Rows(i).Table.Columns.IndexOf("Expiry") <> -1 AndAlso IsDate(dt.Rows(i).Item("Expiry")) Then
                                .expiry = D2N(CType(dt.Rows(i).Item("Expiry"), Date))
                            End If
                            ' The strike price is scaled down by 100. For example, a value of
                            ' 250000 from the helper is sent as 2500.
                            .StrikePrice = getNumDataIFColExistsDBL(dt.Rows(i), "StrikePrice") / 100
                            If dt.Rows(i).Table.Columns.IndexOf("ClientName") <> -1 Then
                                .ClientName = CType(dt.Rows(i).Item("ClientName"), String)
                            End If
                            If dt.Rows(i).Table.Columns.IndexOf("DayNetQty") <> -1 Then

                                If dt.Rows(i).Item("DayNetQty") Is DBNull.Value Then
                                    .DayNetQty = 0
                                Else
                                    .DayNetQty = CType(dt.Rows(i).Item("DayNetQty"), Integer)
                                End If
                            End If
                        End If

                    End With
                    ' A full packet is ready after every 150th row. With 320 rows, sends happen
                    ' after rows 149 and 299 with Pktcount 2 and 1. The last 20 rows go after the
                    ' loop with Pktcount 0.
                    If (i + 1) Mod 150 = 0 Then
                        ' A packet that ends on the last row is left for the send after the loop,
                        ' so it carries Pktcount 0. With 300 rows, only row 149 sends here. The
                        ' second full packet goes after the loop.
                        If i <> dt.Rows.Count - 1 Then
                            ' Pktcount is decremented even when the segment or IsBod value means
                            ' nothing is sent.
                            iClientPosnDataResponse.Pktcount = iClientPosnDataResponse.Pktcount - 1
                            If iClientPosnRequest.IsBod = 1 Then

                                ' Replies go out only for segment "NG". The original message code
                                ' is echoed, and any other code is answered as
                                ' NseCommClientPosition_Refresh. The IsBod 1 and 0 branches behave
                                ' the same. Other IsBod values send nothing.
                                If iClientPosnRequest.Segment = "NG" Then
                                    If MsgCd = MessageCodes.NseCommClientPosition Then
                                        SendData2Clients(iClientPosnDataResponse, MessageCodes.NseCommClientPosition, SocketID)
                                    Else
                                        SendData2Clients(iClientPosnDataResponse, MessageCodes.NseCommClientPosition_Refresh, SocketID)
                                    End If

                                End If
                            ElseIf iClientPosnRequest.IsBod = 0 Then
                                If iClientPosnRequest.Segment = "NG" Then
                                    If MsgCd = MessageCodes.NseCommClientPosition Then
                                        SendData2Clients(iClientPosnDataResponse, MessageCodes.NseCommClientPosition, SocketID)
                                    Else
                                        SendData2Clients(iClientPosnDataResponse, MessageCodes.NseCommClientPosition_Refresh, SocketID)
                                    End If
                                End If
                            End If
                            ' A fresh array keeps rows from the packet just sent from showing up
                            ' in the unfilled slots of the next one.
                            iClientPosnDataResponse.stClPosnData = New stClientPositionData(149) {}
                        End If
                    End If
                Next
                ' The final packet is sent with Pktcount 0 even if it is partly filled. For an
                ' empty table, it is a single packet of 150 default slots.
                iClientPosnDataResponse.Pktcount = 0

                If iClientPosnRequest.IsBod = 1 Then

                    If iClientPosnRequest.Segment = "NG" Then
                        If MsgCd = MessageCodes.NseCommClientPosition Then
                            SendData2Clients(iClientPosnDataResponse, MessageCodes.NseCommClientPosition, SocketID)
                        Else
                            SendData2Clients(iClientPosnDataResponse, MessageCodes.NseCommClientPosition_Refresh, SocketID)
                        End If
                    End If
                ElseIf iClientPosnRequest.IsBod = 0 Then
                    If iClientPosnRequest.Segment = "NG" Then
                        If MsgCd = MessageCodes.NseCommClientPosition Then
                            SendData2Clients(iClientPosnDataResponse, MessageCodes.NseCommClientPosition, SocketID)
                        Else
                            SendData2Clients(iClientPosnDataResponse, MessageCodes.NseCommClientPosition_Refresh, SocketID)
                        End If
                    End If
                End If

            Else
                ' When the business layer reports failure, its own message is returned with the
                ' request's message code.
                SendErrorMsg(SocketID, lFuncResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ' Errors are logged and a fixed message is sent. Packets sent before the failure are
            ' not recalled.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Error to Process 'ProcessNseCommClientPositionDataRequest'", MsgCd)
        End Try
    End Sub
#End Region

#Region "BseCommClientPosition"

    ''' <summary>
    ''' Works the same way as the NSE handler, step by step. It gets its rows from
    ''' GetBseCommClientPosition, answers only segment "BM", and replies with BseCommClientPosition
    ''' or BseCommClientPosition_Refresh.
    ''' </summary>
    Friend Sub ProcessBseCommClientPositionDataRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim lFuncResponse As New FuncResponse()
        Try
            Dim iClientPosnRequest As ClientPositionDataRequest = CType(Bytes2Struct(Bytes2Process, iClientPosnRequest.GetType), ClientPositionDataRequest)

            Dim tmpSegment As String = ""
            tmpSegment = iClientPosnRequest.Segment.Trim

            lFuncResponse = g_oBusLogic.GetBseCommClientPosition(iClientPosnRequest)
            ' The segment trimmed before the call is restored here, so the "BM" tests below
            ' compare against the received value.
            iClientPosnRequest.Segment = tmpSegment.Trim
            If lFuncResponse.bStatus Then
                Dim dt As DataTable = lFuncResponse.oRetObject
                Dim iClientPosnDataResponse As New stClientPositionDataResponse
                iClientPosnDataResponse.stClPosnData = New stClientPositionData(149) {}
                If iClientPosnRequest.IsBod = 1 Then
                    AddSocket2Coll(g_slClientsForSummary, iClientPosnRequest.clientCode, SocketID, MsgCd)
                End If
                ' For example, 150 rows gives Pktcount 1. The only packet is then sent after the
                ' loop with Pktcount reset to 0.
                iClientPosnDataResponse.Pktcount = Ceiling(dt.Rows.Count / 150)
                Dim i As Integer = 0
                Dim iMod As Integer = 0
                For i = 0 To dt.Rows.Count - 1
                    iMod = (i Mod 150)
                    With iClientPosnDataResponse.stClPosnData(iMod)

                        .BranchCode = dt.Rows(i).Item("BranchID")
                        .ClientCode = dt.Rows(i).Item("ClientCode")
                        .Category = dt.Rows(i).Item("Category")
                        .BSEScripCode = dt.Rows(i).Item("ScripCode")
                        .AZCat = dt.Rows(i).Item("AZCat")
                        .TokenNo = 0
                        .NSEScripCode = dt.Rows(i).Item("ScripCodeNSE")
                        .Exchange = getStrDataIFColExists(dt.Rows(i), "Exchange")
                        .SymbolSeries = dt.Rows(i).Item("SymbolSeries")
                        If dt.Columns.IndexOf("Series") <> -1 Then
                            .Series = dt.Rows(i).Item("Series")
                        End If
                        .BOD = CType(dt.Rows(i).Item("BOD"), Integer)

                        .Rate = CType(dt.Rows(i).Item("Rate"), Single)
                        .BODValue = CType(dt.Rows(i).Item("BODValue"), Single)
                        .BuyQty = CType(dt.Rows(i).Item("BuyQty"), Long)
                        .BuyAvgRate = CType(dt.Rows(i).Item("BuyAvgRate"), Single)
                        .BuyValue = CType(dt.Rows(i).Item("BuyValue"), Single)
                        .SellQty = CType(dt.Rows(i).Item("SellQty"), Long)
                        .SellAvgRate = CType(dt.Rows(i).Item("SellAvgRate"), Single)
                        .SellValue = CType(dt.Rows(i).Item("SellValue"), Single)
                        .LastRate = CType(dt.Rows(i).Item("LastRate"), Single)
                        .NetValue = CType(dt.Rows(i).Item("NetValue"), Single)
                        ' As in the NSE handler, SpanMgn controls whether every margin, expiry,
                        ' strike, name and day-quantity field is filled.
                        If dt.Rows(i).Table.Columns.IndexOf("SpanMgn") <> -1 Then
                            If dt.Rows(i).Item("SPANMgn") Is DBNull.Value Then
                                .SPANMgn = 0
                            Else
                                .SPANMgn = dt.Rows(i).Item("SPANMgn")
                            End If
                            If dt.Rows(i).Item("ExposureMgn") Is DBNull.Value Then
                                .ExposureMgn = 0
                            Else
                                .ExposureMgn = dt.Rows(i).Item("ExposureMgn")
                            End If
                            If dt.Rows(i).Table.Columns.IndexOf("Expiry") <> -1 AndAlso IsDate(dt.Rows(i).Item("Expiry")) Then
                                .Expiry = D2N(CType(dt.Rows(i).Item("Expiry"), Date))
                            End If
                            ' The strike price is divided by 100 here as well.
                            .StrikePrice = getNumDataIFColExistsDBL(dt.Rows(i), "StrikePrice") / 100
                            If dt.Rows(i).Table.Columns.IndexOf("ClientName") <> -1 Then
                                .ClientName = CType(dt.Rows(i).Item("ClientName"), String)
                            End If
                            If dt.Rows(i).Table.Columns.IndexOf("DayNetQty") <> -1 Then

                                If dt.Rows(i).Item("DayNetQty") Is DBNull.Value Then
                                    .DayNetQty = 0
                                Else
                                    .DayNetQty = CType(dt.Rows(i).Item("DayNetQty"), Integer)
                                End If
                            End If
                        End If

                    End With
                    ' This packet boundary, and the rule that skips the last row, match the NSE
                    ' handler. The final packet is always left for the send after the loop.
                    If (i + 1) Mod 150 = 0 Then
                        If i <> dt.Rows.Count - 1 Then
                            iClientPosnDataResponse.Pktcount = iClientPosnDataResponse.Pktcount - 1
                            If iClientPosnRequest.IsBod = 1 Then
                                ' Only segment "BM" is answered. A request code other than
                                ' BseCommClientPosition is answered with the refresh code.
                                If iClientPosnRequest.Segment = "BM" Then
                                    If MsgCd = MessageCodes.BseCommClientPosition Then
                                        SendData2Clients(iClientPosnDataResponse, MessageCodes.BseCommClientPosition, SocketID)
                                    Else
                                        SendData2Clients(iClientPosnDataResponse, MessageCodes.BseCommClientPosition_Refresh, SocketID)
                                    End If
                                End If
                            ElseIf iClientPosnRequest.IsBod = 0 Then
                                If iClientPosnRequest.Segment = "BM" Then
                                    If MsgCd = MessageCodes.BseCommClientPosition Then
                                        SendData2Clients(iClientPosnDataResponse, MessageCodes.BseCommClientPosition, SocketID)
                                    Else
                                        SendData2Clients(iClientPosnDataResponse, MessageCodes.BseCommClientPosition_Refresh, SocketID)
                                    End If
                                End If
                            End If
                            ' A new array is needed before the next 150 rows, or stale rows would
                            ' leak into a short final packet.
                            iClientPosnDataResponse.stClPosnData = New stClientPositionData(149) {}
                        End If
                    End If
                Next
                ' The last packet is marked with 0 and sent unconditionally apart from the segment
                ' and IsBod tests.
                iClientPosnDataResponse.Pktcount = 0
                If iClientPosnRequest.IsBod = 1 Then
                    If iClientPosnRequest.Segment = "BM" Then
                        If MsgCd = MessageCodes.BseCommClientPosition Then
                            SendData2Clients(iClientPosnDataResponse, MessageCodes.BseCommClientPosition, SocketID)
                        Else
                            SendData2Clients(iClientPosnDataResponse, MessageCodes.BseCommClientPosition_Refresh, SocketID)
                        End If
                    End If
                ElseIf iClientPosnRequest.IsBod = 0 Then
                    If iClientPosnRequest.Segment = "BM" Then
                        If MsgCd = MessageCodes.BseCommClientPosition Then
                            SendData2Clients(iClientPosnDataResponse, MessageCodes.BseCommClientPosition, SocketID)
                        Else
                            SendData2Clients(iClientPosnDataResponse, MessageCodes.BseCommClientPosition_Refresh, SocketID)
                        End If
                    End If
                End If

            Else
                SendErrorMsg(SocketID, lFuncResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Error to Process 'ProcessBseCommClientPositionDataRequest'", MsgCd)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Sends every matching client's CRT position rows in packets of 30. It sends only when IsBOD
    ''' is True; otherwise rows are converted but nothing goes out.
    ''' </summary>
    Friend Sub ProcessAllClientsCRTNewRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal IsBOD As Boolean, ByVal MsgCd As MessageCodes)
        Dim lClientPosnResponse As FuncResponse
        Try
            Dim lClientPosnRequest As New ClientPosnRequest
            lClientPosnRequest = CType(Bytes2Struct(Bytes2Process, lClientPosnRequest.GetType), ClientPosnRequest)
            Dim iRecordCount As Integer = 0
            ' The request's segment, trimmed login ID and trimmed client code go to the business
            ' layer, with empty strings in the other two text arguments. On success, oRetObject
            ' holds a stClientDetails whose dtClientData has the rows.
            lClientPosnResponse = g_oBusLogic.getAllClientPositionCF(lClientPosnRequest.Segment, IsBOD, "", lClientPosnRequest.LoginID.Trim, lClientPosnRequest.ClientCode.Trim, "")
            If lClientPosnResponse.bStatus Then

                Dim lClientDetails As stClientDetails = lClientPosnResponse.oRetObject
                Dim lDtClientData As DataTable = lClientDetails.dtClientData
                Dim iFlag As Boolean = False
                Dim iRowCount As Integer = 0
                Dim lClientPositionResponse As New stClientPositionResponse
                ' Pktcount starts at the total number of 30-row packets. For example, 65 rows
                ' gives 3.
                iRowCount = Ceiling(lDtClientData.Rows.Count / 30)
                lClientPositionResponse.Pktcount = iRowCount
                ' The array has 30 slots, indexed 0 to 29. pCnt is the next free slot.
                lClientPositionResponse.stClientPosnRespData = New stClientPosnData(29) {}

                Dim pCnt As Integer = 0
                For i As Integer = 0 To lDtClientData.Rows.Count - 1

                    ' When pCnt reaches 29, the current row fills the thirtieth slot and the
                    ' packet is sent at once. With 65 rows, rows 29 and 59 trigger sends with
                    ' Pktcount 2 and 1.
                    If pCnt = 29 Then
                        ' iFlag is False right after a send and True while unsent rows are held.
                        ' After the loop, it decides whether a partial packet still needs to go.
                        iFlag = False
                        iRowCount = iRowCount - 1
                        lClientPositionResponse.Pktcount = iRowCount

                        ConvertDtSttoStru(lClientPositionResponse, lDtClientData.Rows(i), pCnt, False)
                        If IsBOD = True Then
                            SendData2Clients(lClientPositionResponse, MessageCodes.AllClientsCRTNEWResponse, SocketID)
                        End If
                        ' A new array and pCnt reset start the next packet. Leftover rows from the
                        ' previous packet cannot appear in it.
                        lClientPositionResponse.stClientPosnRespData = New stClientPosnData(29) {}
                        pCnt = 0

                    Else
                        ' The row is stored in slot pCnt without sending. pCnt then moves to the
                        ' next slot.
                        iFlag = True
                        ConvertDtSttoStru(lClientPositionResponse, lDtClientData.Rows(i), pCnt, False)
                        pCnt = pCnt + 1
                    End If
                Next
                ' Sends the remaining rows, for example rows 60 to 64 of 65, with Pktcount
                ' decremented to 0. When the row count is an exact multiple of 30, the last
                ' in-loop send already carried 0, and nothing is sent here.
                If iFlag = True Then
                    iRowCount = iRowCount - 1
                    lClientPositionResponse.Pktcount = iRowCount

                    If IsBOD = True Then
                        SendData2Clients(lClientPositionResponse, MessageCodes.AllClientsCRTNEWResponse, SocketID)
                    End If

                ElseIf lDtClientData.Rows.Count = 0 Then
                    ' An empty result is reported as an error with the AllClientsCRTResponse code,
                    ' not the request's MsgCd.
                    SendErrorMsg(SocketID, lClientPosnResponse.Msg, MessageCodes.AllClientsCRTResponse)
                End If
            Else
                ' A failed business call returns the business layer's message with the request's
                ' message code.
                SendErrorMsg(SocketID, lClientPosnResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ' Errors are logged, and a fixed message is sent with the request code. Packets
            ' already sent stay sent.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Error to Process 'ProcessAllClientsCRTRequest'", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Follows the same 30-row packet scheme as ProcessAllClientsCRTNewRequest. The segment is
    ''' taken from the parameter rather than the decoded request, rows are converted by
    ''' ConvertDtSttoStru1, and packets are sent only when IsBOD is True and the segment is "CF".
    ''' </summary>
    Friend Sub ProcessAllClientsCRTNewRequest1(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Segment As String, ByVal IsBOD As Boolean, ByVal MsgCd As MessageCodes)
        Dim lClientPosnResponse As FuncResponse
        Try
            Dim lClientPosnRequest As New ClientPosnRequest
            lClientPosnRequest = CType(Bytes2Struct(Bytes2Process, lClientPosnRequest.GetType), ClientPosnRequest)
            Dim iRecordCount As Integer = 0
            ' Only the parameter segment, IsBOD, an empty string and the trimmed login ID and
            ' client code are passed here.
            lClientPosnResponse = g_oBusLogic.getAllClientPositionCF1(Segment, IsBOD, "", lClientPosnRequest.LoginID.Trim, lClientPosnRequest.ClientCode.Trim)
            If lClientPosnResponse.bStatus Then

                Dim lClientDetails As stClientDetails = lClientPosnResponse.oRetObject
                Dim lDtClientData As DataTable = lClientDetails.dtClientData
                Dim iFlag As Boolean = False
                Dim iRowCount As Integer = 0
                Dim lClientPositionResponse As New stClientPositionResponse
                iRowCount = Ceiling(lDtClientData.Rows.Count / 30)
                lClientPositionResponse.Pktcount = iRowCount
                lClientPositionResponse.stClientPosnRespData = New stClientPosnData(29) {}

                Dim pCnt As Integer = 0
                For i As Integer = 0 To lDtClientData.Rows.Count - 1

                    ' The thirtieth row of a packet triggers the send. Pktcount is decremented
                    ' first, so the last packet sent carries 0.
                    If pCnt = 29 Then
                        iFlag = False
                        iRowCount = iRowCount - 1
                        lClientPositionResponse.Pktcount = iRowCount

                        ConvertDtSttoStru1(lClientPositionResponse, lDtClientData.Rows(i), pCnt, False)
                        If IsBOD = True Then
                            ' Only segment "CF" is answered, always with the Bhavcopy_CF code.
                            ' Other segments still go through the whole conversion without sending
                            ' anything.
                            If Segment = "CF" Then
                                SendData2Clients(lClientPositionResponse, MessageCodes.Bhavcopy_CF, SocketID)
                            End If

                        End If
                        lClientPositionResponse.stClientPosnRespData = New stClientPosnData(29) {}
                        pCnt = 0

                    Else
                        iFlag = True
                        ConvertDtSttoStru1(lClientPositionResponse, lDtClientData.Rows(i), pCnt, False)
                        pCnt = pCnt + 1
                    End If
                Next
                ' A partial final packet is sent here with Pktcount 0. For 30 rows, the single
                ' packet has already left inside the loop, and iFlag is False.
                If iFlag = True Then
                    iRowCount = iRowCount - 1
                    lClientPositionResponse.Pktcount = iRowCount

                    If IsBOD = True Then
                        If Segment = "CF" Then
                            SendData2Clients(lClientPositionResponse, MessageCodes.Bhavcopy_CF, SocketID)
                        End If

                    End If

                ElseIf lDtClientData.Rows.Count = 0 Then
                    ' Unlike the other CRT handler, an empty result is reported with the request's
                    ' own message code.
                    SendErrorMsg(SocketID, lClientPosnResponse.Msg, MsgCd)
                End If
            Else
                SendErrorMsg(SocketID, lClientPosnResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ' The exception is logged, and a fixed message is sent under the request's code.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Error to Process 'ProcessAllClientsCRTRequest'", MsgCd)
        End Try
    End Sub

End Module
