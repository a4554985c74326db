' Routes currency-segment request messages arriving on a client socket to handler methods chosen
' by message code, and implements three of those handlers. Each handler turns the request bytes
' into a request structure with Bytes2Struct and asks g_oBusLogic for the data. It then copies the
' rows of the returned DataTable into fixed-size arrays inside response structures and sends them
' to the socket in packets through SendData2Clients. Pktcount counts down on each packet, and the
' last packet sent carries 0. Business failures and exceptions are reported back with SendErrorMsg
' under the request's message code.
Imports xHawkEyeStructures.xHawkEyeStructures.mdlStructures
Imports xHawkEyeStructures
Imports xHawkEyeStructures.xHawkEyeStructures
Imports xHawkEyeStructures.mdlStructures
Imports ClientServer
Imports ClientServer.ClientServer
Imports ClassLibrary
Imports ClassLibrary.ClassLibrary

Partial Module mdlReq_Currency
    ''' <summary>
    ''' Returns True whenever the message code matches a case, even if the handler then throws,
    ''' because the Catch logs and replies but never resets the result. It returns False only
    ''' through Case Else, when none of the currency message codes match. Most handlers get the
    ''' literal segment "CU". The BSE-SX position, trade, terminal and detail handlers get no
    ''' segment argument, but ProcessBSESXM2MSummary is still passed "CU".
    ''' </summary>
    Public Function ProcessBytesResCurr(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes) As Boolean
        ProcessBytesResCurr = True
        Try
            Select Case Msgcd
                Case MessageCodes.MCRequestCUClientPositionWithBOD
                    'Client Position With BOD Request
                    ProcessCUClPosnBODRequest(BytesRes, SocketID, "CU", Msgcd)

                Case MessageCodes.MCRequestCUClientPositionWithBOD_NEW
                    'Client Position With BOD Request
                    ProcessCUClPosnBODNewRequest(BytesRes, SocketID, "CU", Msgcd)

                ' The BSE-SX handlers here take only bytes, socket and code, so any segment choice
                ' is left to the handler itself.
                Case MessageCodes.MCRequestBSESXClientPositionWithBOD_NEW
                    'Client Position With BOD Request
                    ProcessBSESXClPosnBODNewRequest(BytesRes, SocketID, Msgcd)

                Case MessageCodes.MCRequestCUAllClientPositionWithBOD
                    'Client Position With BOD Request
                    ProcessCUAllClientBODPosnRequest(BytesRes, SocketID, "CU", Msgcd)

                Case MessageCodes.MCRequestBSESXClientPositionWithBOD
                    'Client Position With BOD Request
                    ProcessBSESXAllClBODPosnRequest(BytesRes, SocketID, Msgcd)

                Case MessageCodes.MCRequestCUTrades
                    'Client Trades Request
                    ProcessCUCustTradesRequest(BytesRes, SocketID, "CU", Msgcd)

                Case MessageCodes.MCRequestBSESXTrades
                    'Client Trades Request
                    ProcessBSESXTradesRequest(BytesRes, SocketID, Msgcd)

                Case MessageCodes.MCRequestBSESXAllTrades
                    'Client Trades Request
                    ProcessBSESXAllTradesRequest(BytesRes, SocketID, Msgcd)

                Case MessageCodes.MCRequestBSESXTerminalWiseSummary
                    ProcessBSESXTerminalWiseSummaryRequest(BytesRes, SocketID, Msgcd)

                Case MessageCodes.MCRequestCUCustsAllTrades
                    'Client All Trades Request
                    ProcessCUAllClTrades(BytesRes, SocketID, "CU", Msgcd)

                Case MessageCodes.MCRequestCUTerminalWiseSummay
                    'Terminal Wise Trade
                    ProcessCUTerminalWiseSummayRequest(BytesRes, SocketID, "CU", Msgcd)

                Case MessageCodes.MCRequestCUCurClWiseTerminal
                    ' NSE-SX Client Wise Terminal
                    ProcessCUClWiseTerminalRequest(BytesRes, SocketID, "CU", Msgcd)

                Case MessageCodes.MCRequestCUNSESummaryReport
                    ' NSE-SX Summary Report
                    ProcessCUNSECurrSummaryRequest(BytesRes, SocketID, "CU", Msgcd)

                Case MessageCodes.MCRequestCURREXM2MSummmary
                    'm2m summary
                    ProcessCUCurrM2MSummary(BytesRes, SocketID, "CU", MsgCd)

                ' This BSE-SX handler is still passed the "CU" segment string, unlike the other
                ' BSE-SX cases in this Select.
                Case MessageCodes.MCReqBSESXM2MSummmary
                    'm2m summary
                    ProcessBSESXM2MSummary(BytesRes, SocketID, "CU", MsgCd)

                Case MessageCodes.MCRequestCUMCXCURRM2MSummmary
                    'm2m summary
                    ProcessCUMCXCurrM2MSummary(BytesRes, SocketID, "CU", MsgCd)

                Case MessageCodes.MCRequestCurrM2MReport
                    'm2m report
                    ProcessCurrencyM2MReportRequest(BytesRes, SocketID, MsgCd)

                Case MessageCodes.MCRequestCurrArbitReportI
                    'MCRequestCurrArbitReportI
                    ProcessCurrArbitReportIRequest(BytesRes, SocketID, MsgCd)

                Case MessageCodes.MCRequestCurrArbitReportIDet
                    'MCRequestCurrArbitReportI
                    ProcessCurrArbitReportIDetailRequest(BytesRes, SocketID, MsgCd)

                Case MessageCodes.MCRequestFamCUClientPositionWithBOD
                    'Family Client Position With BOD Request
                    ProcessFamCUClPosnBODRequest(BytesRes, SocketID, "CU", Msgcd)

                Case MessageCodes.MCRequestCurrencyLatestSPAN
                    'MCRequestCurrencyLatestSPAN
                    ProcessCURRENCYLATESTSPANRequest(BytesRes, SocketID, Msgcd)

                Case MessageCodes.MCRequestCONCurrencyMarginReport
                    'MCRequestCONCurrencyMarginReport
                    ProcessCONCurrencyMarginReportRequest(BytesRes, SocketID, Msgcd)

                Case MessageCodes.MCRequestCurrCombinedPosition
                    'MCRequestCurrCombinedPosition
                    ProcessCurrCombinedClPositionRequest(BytesRes, SocketID, Msgcd)

                ' Each latest-SPAN case makes two calls in a fixed order. The file-display handler
                ' runs first, with only the socket and code, and then the request handler that
                ' decodes BytesRes.
                Case MessageCodes.MCRequestNSECurrencyLatestSPAN
                    'Currency Latest SPAN
                    ProcessNSECurrencyLatestSpanFileDisplay(SocketID, Msgcd)
                    ProcessNSECurrencyLatestSpanRequest(BytesRes, SocketID, Msgcd)

                Case MessageCodes.MCRequestBSECurrencyLatestSPAN
                    'Currency Latest SPAN
                    ProcessBSECurrencyLatestSpanFileDisplay(SocketID, Msgcd)
                    ProcessBSECurrencyLatestSpanRequest(BytesRes, SocketID, Msgcd)

                Case MessageCodes.MCRequestMCXCurrencyLatestSPAN
                    'Currency Latest SPAN
                    ProcessMCXCurrencySPANFileDisplay(SocketID, Msgcd)
                    ProcessMCXCurrencyLatestSpanRequest(BytesRes, SocketID, Msgcd)

                Case MessageCodes.MCRequestCurrencyShort
                    ProcessCombinedCurrenyShortRequest(BytesRes, SocketID, Msgcd)

                Case MessageCodes.MCRequestCurMarketWidePosnLimit
                    'MCRequestMarketWidePosnLimit
                    ProcessCurrMktWidePosnLimitRequest(BytesRes, SocketID, Msgcd)

                Case MessageCodes.MCRequestCurClWiseMarketWidePosnLimit
                    'MCRequestClWiseMarketWidePosnLimit
                    ProcessClWiseCurrMktWidePosnLimitRequest(BytesRes, SocketID, Msgcd)

                Case MessageCodes.MCRequestNSESXRCM
                    'NSE-SX RCM
                    ProcessNSESXRCMRequest(BytesRes, SocketID, Msgcd)

                Case MessageCodes.MCRequestMCXSXRCM
                    'MCX-SX RCM
                    ProcessMCXSXRCMRequest(BytesRes, SocketID, Msgcd)

                Case MessageCodes.MCRequestCurrencyTurnoverMismatchReport '930
                    'MCRequestCurrencyTurnoverMismatchReport
                    ProcessCurrencyTMReportRequest(BytesRes, SocketID, Msgcd)

                Case MessageCodes.MCRequestCurrM2MReportNew
                    'm2m report
                    ProcessCurrencyM2MReportNewRequest(BytesRes, SocketID, MsgCd)

                Case MessageCodes.MCRequestCUMCXM2MSummmaryDetails
                    'm2m summary details
                    ProcessCUMCXCurrM2MSummaryDetails(BytesRes, SocketID, MsgCd)

                Case MessageCodes.MCRequestCUNSEM2MSummmaryDetails
                    'm2m summary details
                    ProcessCUNSECurrM2MSummaryDetails(BytesRes, SocketID, MsgCd)

                Case MessageCodes.MCRequestBSESXM2MSummmaryDetails
                    'm2m summary details
                    ProcessBSESXM2MSummaryDetails(BytesRes, SocketID, MsgCd)

                Case MessageCodes.MCRequestCurrencyBrWiseSum
                    'MCRequestCurrencyBrWiseSum
                    ProcessCurrBrWiseSummaryRequest(BytesRes, SocketID, MsgCd)

                Case MessageCodes.MCRequestCurrencyBrWiseSumDetails
                    'MCRequestCurrencyBrWiseSummaryDetails
                    ProcesscurrBrWiseSummaryDetailsRequest(BytesRes, SocketID, MsgCd)

                Case MessageCodes.MCRequestCurrencyTurnOver
                    'MCRequestCurrencyTurnOver
                    ProcessCurrTurnOverRequest(BytesRes, SocketID, MsgCd)

                ' An unmatched code is not answered here. The caller learns of it only through the
                ' False result.
                Case Else
                    ProcessBytesResCurr = False
            End Select

        Catch ex As Exception
            ' Any exception raised while dispatching is logged and answered with a generic failure
            ' text under the original code, so the client still gets a reply.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Failed to Process 'ProcessBytesResCurr'", Msgcd)
        End Try
    End Function

    ''' <summary>
    ''' Builds the first arbitrage report for a ClientPosnRequest and streams it in packets of up to
    ''' 100 rows under MCRequestCurrArbitReportI. Rates are sent as whole numbers scaled by 10000,
    ''' and money amounts as whole numbers scaled by 100.
    ''' </summary>
    Public Sub ProcessCurrArbitReportIRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim oFuncRes As FuncResponse = Nothing
        Try
            Dim oClReq As ClientPosnRequest = Bytes2Struct(Bytes2Process, GetType(ClientPosnRequest))
            oFuncRes = g_oBusLogic.GetCurrArbitrageRepIData(oClReq)
            If oFuncRes.bStatus = True Then
                Dim oDt As DataTable = oFuncRes.oRetObject
                Dim oArbitRep1 As New ArbitrageRep1
                ' Math.Ceiling returns a Double, which is narrowed to Integer. For example, 250
                ' rows gives 3 packets and 200 rows gives 2.
                Dim nPackets As Integer = Math.Ceiling(oDt.Rows.Count / 100)
                ' An upper bound of 99 gives 100 slots, indexed 0 to 99. ReDim without Preserve
                ' starts every slot at its default value.
                ReDim oArbitRep1.ArbitrageRep1Det(99)
                Dim nLastPkCount As Integer = oDt.Rows.Count - 1
                For iRow As Integer = 0 To nLastPkCount
                    ' The row number wraps onto a slot index. Row 0 and row 100 both land in slot
                    ' 0, because slot 0 is refilled only after the earlier packet has been sent.
                    Dim nCurrentPkRow As Integer = iRow Mod 100
                    With oArbitRep1.ArbitrageRep1Det(nCurrentPkRow)
                        .UserID = oDt.Rows(iRow).Item("CTCLLoginId")
                        .DealerID = oDt.Rows(iRow).Item("DealerID")
                        .BOD = oDt.Rows(iRow).Item("BOD")
                        ' Rates become fixed-point longs with four implied decimals; 82.1234
                        ' becomes 821234. CLng rounds to the nearest whole number, so any fifth
                        ' decimal is lost. CDbl fails on a DBNull cell, which sends control to the
                        ' Catch.
                        .Rate = CLng(CDbl(oDt.Rows(iRow).Item("RATE")) * 10000)
                        .BuyQty = oDt.Rows(iRow).Item("BuyQty")
                        .BuyAvgRate = CLng(CDbl(oDt.Rows(iRow).Item("BuyAvgRate")) * 10000)
                        ' Values carry two implied decimals; 1234.56 becomes 123456.
                        .BuyValue = CLng(CDbl(oDt.Rows(iRow).Item("Buyvalue")) * 100)
                        .SellQty = oDt.Rows(iRow).Item("SellQty")
                        .SellAvgRate = CLng(CDbl(oDt.Rows(iRow).Item("SellAvgRate")) * 10000)
                        .SellValue = CLng(CDbl(oDt.Rows(iRow).Item("Sellvalue")) * 100)
                        ' These columns are optional. When the table lacks one, IndexOf returns -1
                        ' and the field keeps its default of zero.
                        If oDt.Columns.IndexOf("NetM2M") <> -1 Then .NetM2M = CLng(CDbl(oDt.Rows(iRow).Item("NetM2M")) * 100)
                        If oDt.Columns.IndexOf("Expenses") <> -1 Then .Expenses = CLng(CDbl(oDt.Rows(iRow).Item("Expenses")) * 100)
                        .NetPosn = oDt.Rows(iRow).Item("NetPosition")
                        .Booked = CLng(CDbl(oDt.Rows(iRow).Item("Booked")) * 100)
                        .M2M = CLng(CDbl(oDt.Rows(iRow).Item("M2M")) * 100)
                        If oDt.Columns.IndexOf("BkdM2M") <> -1 Then .BookedM2m = CLng(CDbl(oDt.Rows(iRow).Item("BkdM2M")) * 100)
                        If oDt.Columns.IndexOf("SpanMgn") <> -1 Then .SPANMgn = CLng(CDbl(oDt.Rows(iRow).Item("SpanMgn")) * 100)
                        If oDt.Columns.IndexOf("ExpMgn") <> -1 Then .ExpMgn = CLng(CDbl(oDt.Rows(iRow).Item("ExpMgn")) * 100)

                    End With

                    ' A packet is flushed once slot 99 is filled, unless that row is the table's
                    ' last row. In that case the after-loop send below handles it, so a full final
                    ' packet is not sent twice.
                    If (iRow + 1) Mod 100 = 0 Then
                        If iRow <> oDt.Rows.Count - 1 Then
                            ' The count is decremented before each send, so it tells the client
                            ' how many packets are still to come after this one.
                            nPackets -= 1
                            oArbitRep1.Pktcount = nPackets
                            SendData2Clients(oArbitRep1, MessageCodes.MCRequestCurrArbitReportI, SocketID)
                            ' A new empty array stops leftover rows from the previous packet from
                            ' appearing in the next, partly filled packet. For 250 rows, the third
                            ' packet holds 50 real rows and 50 default slots.
                            ReDim oArbitRep1.ArbitrageRep1Det(99)
                        End If
                    End If
                Next

                ' The closing send always happens, even with no rows. Traces: 250 rows gives
                ' Pktcount values 2, 1, 0; 200 rows gives 1, 0. An empty table sends one
                ' all-default packet with Pktcount -1.
                nPackets -= 1
                oArbitRep1.Pktcount = nPackets
                SendData2Clients(oArbitRep1, MessageCodes.MCRequestCurrArbitReportI, SocketID)
            Else
                ' When the business layer reports failure, its own message text is passed back to
                ' the client.
                SendErrorMsg(SocketID, oFuncRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oFuncRes.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the detail view of the first arbitrage report for a dealer request. It uses the same
    ''' countdown packet scheme as ProcessCurrArbitReportIRequest, with up to 150 rows per packet,
    ''' and replies under MCRequestCurrArbitReportIDet.
    ''' </summary>
    Public Sub ProcessCurrArbitReportIDetailRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim oFuncRes As FuncResponse = Nothing
        Try
            Dim oClReq As stDealerIDRequest = Bytes2Struct(Bytes2Process, GetType(stDealerIDRequest))
            oFuncRes = g_oBusLogic.GetCurrArbitrageRepIDetData(oClReq)
            If oFuncRes.bStatus = True Then
                Dim oDt As DataTable = oFuncRes.oRetObject
                Dim oArbitRep1Detail As New stCommArbitrageReport1DetailsResponse
                ' 150 rows per packet here. For example, 400 rows gives Ceiling(2.67) = 3 packets.
                Dim nPackets As Integer = Math.Ceiling(oDt.Rows.Count / 150)
                ' An upper bound of 149 gives 150 slots, matching the Mod 150 used below.
                ReDim oArbitRep1Detail.stArbRep1BaseData(149)
                Dim nLastPkCount As Integer = oDt.Rows.Count - 1
                For iRow As Integer = 0 To nLastPkCount
                    Dim nCurrentPkRow As Integer = iRow Mod 150
                    With oArbitRep1Detail.stArbRep1BaseData(nCurrentPkRow)
                        .ClientCode = oDt.Rows(iRow).Item("ClientCode")
                        .ScripName = oDt.Rows(iRow).Item("ScripName")
                        .SymbolSeries = oDt.Rows(iRow).Item("SymbolSeries")
                        .Exchange = oDt.Rows(iRow).Item("ExchType")
                        .BOD = oDt.Rows(iRow).Item("BOD")
                        .Rate = CLng(CDbl(oDt.Rows(iRow).Item("RATE")) * 10000)
                        .BuyQty = oDt.Rows(iRow).Item("BuyQty")
                        .BuyAvgRate = CLng(CDbl(oDt.Rows(iRow).Item("BuyAvgrate")) * 10000)
                        .SellQty = oDt.Rows(iRow).Item("SellQty")
                        .SellAvgRate = CLng(CDbl(oDt.Rows(iRow).Item("SellAvgRate")) * 10000)
                        ' NetPosition is sent unscaled, as a plain rounded whole number, unlike
                        ' the scaled money fields around it.
                        .NetValue = CLng(CDbl(oDt.Rows(iRow).Item("NetPosition")))
                        ' The last traded price is scaled by 100, not by the 10000 used for Rate
                        ' and the average rates. The client must divide each field by its own
                        ' factor.
                        .LastRate = CLng(CDbl(oDt.Rows(iRow).Item("LTP")) * 100)
                        ' LiqValue, ExpMgn and TotalMgn are read only when present. BkdM2m and
                        ' SpanMgn are read unconditionally, so their absence raises an exception
                        ' that is handled by the Catch.
                        If oDt.Columns.IndexOf("LiqValue") <> -1 Then .LiqValue = CLng(CDbl(oDt.Rows(iRow).Item("LiqValue")) * 100)
                        .Booked = CLng(CDbl(oDt.Rows(iRow).Item("Booked")) * 100)
                        .M2M = CLng(CDbl(oDt.Rows(iRow).Item("M2M")) * 100)
                        .BkdM2M = CLng(CDbl(oDt.Rows(iRow).Item("BkdM2m")) * 100)
                        .SPANMgn = CLng(CDbl(oDt.Rows(iRow).Item("SpanMgn")) * 100)
                        If oDt.Columns.IndexOf("ExpMgn") <> -1 Then .ExpMgn = CLng(CDbl(oDt.Rows(iRow).Item("ExpMgn")) * 100)
                        If oDt.Columns.IndexOf("TotalMgn") <> -1 Then .TotalMgn = CLng(CDbl(oDt.Rows(iRow).Item("TotalMgn")) * 100)
                    End With

                    ' A full packet is flushed only when more rows remain; otherwise the
                    ' after-loop send delivers it.
                    If (iRow + 1) Mod 150 = 0 Then
                        If iRow <> oDt.Rows.Count - 1 Then
                            nPackets -= 1
                            oArbitRep1Detail.Pktcount = nPackets
                            SendData2Clients(oArbitRep1Detail, MessageCodes.MCRequestCurrArbitReportIDet, SocketID)
                            ReDim oArbitRep1Detail.stArbRep1BaseData(149)
                        End If
                    End If
                Next

                ' As in the summary report, the closing send always happens and carries Pktcount 0
                ' when rows existed, or -1 for an empty table.
                nPackets -= 1
                oArbitRep1Detail.Pktcount = nPackets
                SendData2Clients(oArbitRep1Detail, MessageCodes.MCRequestCurrArbitReportIDet, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oFuncRes.Msg, MsgCd)
        End Try
    End Sub


    ''' <summary>
    ''' Answers a client position-with-BOD request. The request's segment is overwritten with the
    ''' trimmed segment argument before the business call. The request is also recorded with
    ''' UpdateGrid, and the rows are streamed in packets of 150 under
    ''' MCRequestCUClientPositionWithBOD.
    ''' </summary>
    Public Sub ProcessCUClPosnBODRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal Msgcd As MessageCodes)
        Dim oFuncRes As FuncResponse = Nothing
        Try
            Dim oClReq As ClientPosnRequest = Bytes2Struct(Bytes2Process, GetType(ClientPosnRequest))
            ' The passed segment replaces whatever segment arrived in the request bytes, so the
            ' business layer always sees "CU" when called from the dispatcher.
            oClReq.Segment = segment.Trim
            oFuncRes = g_oBusLogic.GetCurrencyClPosnBod(oClReq)
            ' UpdateGrid is called before the status check, so failed requests are recorded as
            ' well.
            UpdateGrid(SocketID, "NSE-SX BOD Posn Req For " & oClReq.ClientCode.Trim, , , )
            If oFuncRes.bStatus = True Then
                Dim oClDetails As stClientDetails = oFuncRes.oRetObject
                Dim nClPosn As stCurrencyClientPositionResponse
                ' Records whether rows have been written since the last send. It decides whether a
                ' final partial packet is needed after the loop.
                Dim nPacketCNt As Boolean = False
                nClPosn = New stCurrencyClientPositionResponse
                ' Used as a countdown. For example, 151 rows gives 2 packets.
                Dim nPackets As Integer = Math.Ceiling(oClDetails.dtClientData.Rows.Count / 150)
                ' This first value is always overwritten before any send.
                nClPosn.Pktcount = nPackets
                ReDim nClPosn.stCurrClPosnData(149)
                Dim iRow As Integer = 0
                Dim nCurrCLposn As DataTable = oClDetails.dtClientData
                For iDtrow As Integer = 0 To nCurrCLposn.Rows.Count - 1
                    ' The row that reaches slot 149 fills the last slot and triggers the send, so
                    ' each full packet carries 150 rows (slots 0 to 149). Trace for 151 rows: rows
                    ' 0 to 149 go out with Pktcount 1, and row 150 lands in slot 0 of a new array.
                    If iRow = 149 Then
                        nPacketCNt = False
                        nPackets -= 1
                        nClPosn.Pktcount = nPackets
                        ' The row is written into the slot before sending, so the send includes
                        ' it. The slot index is passed in, so this call decides which array
                        ' element is filled.
                        ConvertDtSttoStructNSECurr(nClPosn, nCurrCLposn.Rows(iDtrow), iRow, False)
                        SendData2Clients(nClPosn, MessageCodes.MCRequestCUClientPositionWithBOD, SocketID)
                        ' A new array clears the sent rows before the counter restarts at 0.
                        ReDim nClPosn.stCurrClPosnData(149)
                        iRow = 0
                    Else
                        nPacketCNt = True
                        ConvertDtSttoStructNSECurr(nClPosn, nCurrCLposn.Rows(iDtrow), iRow, False)
                        iRow += 1
                    End If
                Next
                ' A final send happens only when rows are pending. When the row count is an exact
                ' multiple of 150, the last send in the loop already carried Pktcount 0, and with
                ' no rows nothing is sent at all. This differs from the arbitrage reports, which
                ' always send once.
                If nPacketCNt = True Then
                    nPackets -= 1
                    nClPosn.Pktcount = nPackets
                    SendData2Clients(nClPosn, MessageCodes.MCRequestCUClientPositionWithBOD, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, oFuncRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Exceptions get a fixed text, not the business-layer message, so this path does not
            ' rely on oFuncRes having been assigned.
            SendErrorMsg(SocketID, "Unable to Process NSE-SX Client Position With BOD Request", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same steps as ProcessCUClPosnBODRequest, with the same 150-row packets,
    ''' countdown and conditional final send. Only the message code stamped on the outgoing packets
    ''' differs: it is MCRequestCUClientPositionWithBOD_NEW.
    ''' </summary>
    Public Sub ProcessCUClPosnBODNewRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal Msgcd As MessageCodes)
        Dim oFuncRes As FuncResponse = Nothing
        Try
            Dim oClReq As ClientPosnRequest = Bytes2Struct(Bytes2Process, GetType(ClientPosnRequest))
            oClReq.Segment = segment.Trim
            oFuncRes = g_oBusLogic.GetCurrencyClPosnBod(oClReq)
            UpdateGrid(SocketID, "NSE-SX BOD Posn Req For " & oClReq.ClientCode.Trim, , , )
            If oFuncRes.bStatus = True Then
                Dim oClDetails As stClientDetails = oFuncRes.oRetObject
                Dim nClPosn As stCurrencyClientPositionResponse
                Dim nPacketCNt As Boolean = False
                nClPosn = New stCurrencyClientPositionResponse
                Dim nPackets As Integer = Math.Ceiling(oClDetails.dtClientData.Rows.Count / 150)
                nClPosn.Pktcount = nPackets
                ReDim nClPosn.stCurrClPosnData(149)
                Dim iRow As Integer = 0
                Dim nCurrCLposn As DataTable = oClDetails.dtClientData
                For iDtrow As Integer = 0 To nCurrCLposn.Rows.Count - 1
                    If iRow = 149 Then
                        nPacketCNt = False
                        nPackets -= 1
                        nClPosn.Pktcount = nPackets
                        ConvertDtSttoStructNSECurr(nClPosn, nCurrCLposn.Rows(iDtrow), iRow, False)
                        ' Replies use the _NEW code regardless of the Msgcd argument, which is
                        ' used only for error replies.
                        SendData2Clients(nClPosn, MessageCodes.MCRequestCUClientPositionWithBOD_NEW, SocketID)
                        ReDim nClPosn.stCurrClPosnData(149)
                        iRow = 0
                    Else
                        nPacketCNt = True
                        ConvertDtSttoStructNSECurr(nClPosn, nCurrCLposn.Rows(iDtrow), iRow, False)
                        iRow += 1
                    End If
                Next
                ' The same rule as the older handler applies: no trailing packet after an exact
                ' multiple of 150 rows, and no packet at all for an empty table.
                If nPacketCNt = True Then
                    nPackets -= 1
                    nClPosn.Pktcount = nPackets
                    SendData2Clients(nClPosn, MessageCodes.MCRequestCUClientPositionWithBOD_NEW, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, oFuncRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process NSE-SX Client Position With BOD Request", Msgcd)
        End Try
    End Sub

End Module
