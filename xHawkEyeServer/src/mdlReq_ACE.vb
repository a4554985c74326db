' Turns ACE report requests into paged binary replies for one client socket. ProcessBytesResACE
' picks a handler by message code. Each handler decodes the request bytes with Bytes2Struct, asks
' g_oBusLogic for a DataTable and copies its rows into a fixed-size array inside a response
' object. Each full block that is not the last is sent with a falling Pktcount, and one closing
' packet always goes out with Pktcount 0. Business-layer failures and exceptions go back to the
' same socket through SendErrorMsg under the request's message code.
Imports ClassLibrary
Imports ClientServer
Imports xHawkEyeStructures

#Region "xHawk"

Module mdlReq_ACE

    ''' <summary>
    ''' Returns True when Msgcd names an ACE request, even if the handler then fails. Each handler
    ''' catches and reports its own errors, so the return value only says whether the code was
    ''' routed here.
    ''' </summary>
    Public Function ProcessBytesResACE(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes) As Boolean
        ' Starts True so that only Case Else marks a miss; an exception during dispatch is logged
        ' and the function still returns True.
        Dim blnMatchFound As Boolean = True
        Try
            Select Case Msgcd
                ' Both position codes share one handler, and it picks the response code from the
                ' request's client code rather than from Msgcd.
                Case MessageCodes.medREQUEST_ACE_CLPOSN_POSN
                    ProcessACEClientPositionwithBODRequest(BytesRes, SocketID, Msgcd)

                Case MessageCodes.medREQUEST_ACE_CLPOSN_POSN_ALL
                    ProcessACEClientPositionwithBODRequest(BytesRes, SocketID, Msgcd)

                Case MessageCodes.medREQUEST_ACE_CLWISE_TRADES
                    ' The literal "ACE" becomes the request's Segment before the business-layer
                    ' query; the client-wise terminal, terminal summary and summary handlers
                    ' receive it the same way.
                    ProcessACEClWiseTradesRequest(BytesRes, SocketID, "ACE", Msgcd)

                Case MessageCodes.medREQUEST_ACE_CLWISE_TRADES_ALL
                    ProcessACEClWiseTradesRequest(BytesRes, SocketID, "ACE", Msgcd)

                Case MessageCodes.medREQUEST_ACE_CLITERMINAL
                    ProcessACEClientWiseTerminalRequest(BytesRes, SocketID, "ACE", Msgcd)

                Case MessageCodes.medREQUEST_ACE_TERMINAL_SUMM
                    ProcessACETerminalSummayRequest(BytesRes, SocketID, "ACE", Msgcd)

                Case MessageCodes.medREQUEST_ACE_SUMM
                    ProcessACESummaryRequest(BytesRes, SocketID, "ACE", Msgcd)

                Case MessageCodes.medREQUEST_ACE_LATESTSPAN
                    ProcessACELatestSPANRequest(BytesRes, SocketID, Msgcd)

                Case Else
                    blnMatchFound = False
            End Select

        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return blnMatchFound
    End Function

    ''' <summary>
    ''' Streams client positions with BOD to the socket in packets of 150 rows, sent under the
    ''' client or all-clients response code.
    ''' </summary>
    Public Sub ProcessACEClientPositionwithBODRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim objRes As New FuncResponse
        Try
            Dim Request As New ClientPositionDataRequest
            ' Bytes2Struct builds the request from the raw bytes; the New instance only supplies
            ' the target type.
            Request = CType(Bytes2Struct(Bytes2Process, Request.GetType), ClientPositionDataRequest)
            Dim strMsg As String = Nothing

            ' A blank or all-space client code means all clients, and that choice fixes the
            ' response code on every packet. For example, "   " trims to "" and selects the _ALL
            ' code even if Msgcd was the single-client one.
            If Not Request.ClientCode.Trim = "" Then
                strMsg = "Client"
            Else
                strMsg = "All"
            End If

            objRes = g_oBusLogic.GetACEClientPositionwithBOD(Request)
            If objRes.bStatus Then
                ' Required columns are read by name with CStr, CInt, CLng and CSng, so a missing
                ' column or a DBNull in one of them throws into the Catch, possibly after earlier
                ' blocks were already sent.
                Dim dtResult As DataTable = CType(objRes.oRetObject, DataTable)
                Dim BOARes As New stICEXClientPositionDataResponse
                With BOARes
                    ' Slots 0 to 149 give 150 entries; row i lands in slot i Mod 150.
                    ReDim .stClPosnData(149)
                    ' For 320 rows this gives 3; packets go out at i=149 with 2 and at i=299 with
                    ' 1, and the closing packet carries rows 300 to 319 in slots 0 to 19 with
                    ' Pktcount 0. With 0 rows the loop is skipped and a single all-default packet
                    ' with Pktcount 0 is sent.
                    .Pktcount = Math.Ceiling(dtResult.Rows.Count / 150)

                    For i As Integer = 0 To dtResult.Rows.Count - 1
                        Dim nIdx As Integer = i Mod 150
                        With .stClPosnData(nIdx)
                            .BranchCode = CStr(dtResult.Rows(i)("BranchID"))
                            .ClientCode = CStr(dtResult.Rows(i)("ClientCode"))
                            .ScripName = CStr(dtResult.Rows(i)("ScripName"))
                            .SymbolSeries = CStr(dtResult.Rows(i)("SymbolSeries"))
                            .Exchange = CStr(dtResult.Rows(i)("Exchange"))
                            .BOD = CInt(dtResult.Rows(i)("BOD"))
                            .Rate = CSng(dtResult.Rows(i)("Rate"))
                            .BuyQty = CLng(dtResult.Rows(i)("BuyQty"))
                            .BuyAvgRate = CSng(dtResult.Rows(i)("BuyAvgRate"))
                            .SellQty = CLng(dtResult.Rows(i)("SellQty"))
                            .SellAvgRate = CSng(dtResult.Rows(i)("SellAvgRate"))
                            .LastRate = CSng(dtResult.Rows(i)("LastRate"))
                            .BODValue = CSng(dtResult.Rows(i)("BODValue"))
                            .BuyValue = CSng(dtResult.Rows(i)("BuyValue"))
                            .SellValue = CSng(dtResult.Rows(i)("SellValue"))
                            .NetValue = CSng(dtResult.Rows(i)("NetValue"))
                            .LiqValue = CSng(dtResult.Rows(i)("LiqValue"))
                            .M2M = CSng(dtResult.Rows(i)("M2M"))
                            .BkdM2M = CSng(dtResult.Rows(i)("BkdM2M"))
                            ' SPAN margin and expiry are optional. When the SpanMgn column is
                            ' absent both stay at their defaults, even if an Expiry column exists,
                            ' because the Expiry check is nested inside; a DBNull margin becomes
                            ' 0.
                            If dtResult.Rows(i).Table.Columns.IndexOf("SpanMgn") <> -1 Then
                                If dtResult.Rows(i)("SPANMgn") Is System.DBNull.Value Then
                                    .SPANMgn = 0
                                Else
                                    .SPANMgn = CSng(dtResult.Rows(i)("SPANMgn"))
                                End If
                                If dtResult.Rows(i).Table.Columns.IndexOf("Expiry") <> -1 AndAlso IsDate(dtResult.Rows(i)("Expiry")) Then
                                    ' Filled only when the Expiry column holds something IsDate
                                    ' accepts; otherwise the field keeps its default.
                                    .Expiry = D2N(CDate(dtResult.Rows(i)("Expiry")))
                                End If
                            End If
                        End With
                        ' This sends each full block of 150 as soon as it fills, unless it ends on
                        ' the last row. That block is left for the final send below, marked 0.
                        If (i + 1) Mod 150 = 0 AndAlso Not i = dtResult.Rows.Count - 1 Then
                            ' After the decrement, Pktcount equals the number of packets still to
                            ' follow, counting the closing one.
                            .Pktcount = .Pktcount - 1
                            If strMsg.Trim = "Client" Then
                                SendData2Clients(BOARes, MessageCodes.medRESPONSE_ACE_CLPOSN_POSN, SocketID)
                            ElseIf strMsg.Trim = "All" Then
                                SendData2Clients(BOARes, MessageCodes.medRESPONSE_ACE_CLPOSN_POSN_ALL, SocketID)
                            End If
                            ' A fresh default array keeps the previous block's rows out of the
                            ' unused slots of a later, partly filled packet.
                            ReDim .stClPosnData(149)
                        End If
                    Next
                    ' The closing packet is marked 0 and holds the rows not yet sent.
                    .Pktcount = 0
                    If strMsg.Trim = "Client" Then
                        SendData2Clients(BOARes, MessageCodes.medRESPONSE_ACE_CLPOSN_POSN, SocketID)
                    ElseIf strMsg.Trim = "All" Then
                        SendData2Clients(BOARes, MessageCodes.medRESPONSE_ACE_CLPOSN_POSN_ALL, SocketID)
                    End If
                End With
            Else
                ' The business layer's own failure text goes back under the original request code.
                SendErrorMsg(SocketID, objRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Sends whatever Msg objRes holds at this point: the business result if the call
            ' returned, or the initial FuncResponse's value if the failure came first.
            SendErrorMsg(SocketID, objRes.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams a client's trades, or all clients' trades, for the given segment in packets of 50,
    ''' using the same block and Pktcount scheme as the position handler.
    ''' </summary>
    Private Sub ProcessACEClWiseTradesRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal Msgcd As MessageCodes)
        Dim objres As New FuncResponse
        Try
            Dim ClPositionRequest As New ClientPosnRequest
            ClPositionRequest = CType(Bytes2Struct(Bytes2Process, ClPositionRequest.GetType), ClientPosnRequest)
            ClPositionRequest.Segment = segment.Trim
            Dim DtPosnData As New DataTable
            ' The query runs before strMsg is worked out; strMsg only chooses the response code.
            objres = g_oBusLogic.GetCommodityTrades(ClPositionRequest)
            Dim strMsg As String = Nothing

            If Not ClPositionRequest.ClientCode.Trim = "" Then
                strMsg = "Client"
            Else
                strMsg = "All"
            End If
            If objres.bStatus Then
                Dim DtResultData As New DataTable
                DtResultData = CType(objres.oRetObject, DataTable)
                Dim clPosnResponse As New TradePositionRes
                With clPosnResponse
                    ReDim .TradePos(49)
                    ' For 120 trades this gives 3; packets go at i=49 with 2 and i=99 with 1, and
                    ' the closing packet holds rows 100 to 119 with 0.
                    .Pktcount = Math.Ceiling(DtResultData.Rows.Count / 50)
                    For i As Integer = 0 To DtResultData.Rows.Count - 1
                        Dim nIdx As Integer = i Mod 50
                        With .TradePos(nIdx)
                            .Branchcode = CStr(DtResultData.Rows(i)("BranchID")).Trim
                            .ClientCode = CStr(DtResultData.Rows(i)("ClientCode")).Trim
                            .ScripName = CStr(DtResultData.Rows(i)("ScripName")).Trim
                            .SymbolSeries = CStr(DtResultData.Rows(i)("SymbolSeries")).Trim
                            .Series = CStr(DtResultData.Rows(i)("Series")).Trim
                            .Buysell = CShort(DtResultData.Rows(i)("Buysell"))
                            .TradedQty = CLng(DtResultData.Rows(i)("TradeQty"))
                            ' The price is scaled by 100 before it is stored, so 2450.75 becomes
                            ' 245075.
                            .TradePrice = CDbl(DtResultData.Rows(i)("TrdPrice")) * 100
                            .ICEXOrderNo = CStr(DtResultData.Rows(i)("OrderNo"))
                            ' Order time is sent as the value SecondsFrom1980 returns for the
                            ' row's date; a non-date value throws into the Catch.
                            .Ordertime = SecondsFrom1980(CDate(DtResultData.Rows(i)("Ordertime")))
                            .ICEXTrdNo = CStr(DtResultData.Rows(i)("TradeNo"))
                            .TerminalID = CLng(DtResultData.Rows(i)("TerminalID"))
                        End With
                        ' The split test matches the position handler's: a block that ends on the
                        ' last row is left for the closing send.
                        If (i + 1) Mod 50 = 0 Then
                            If Not i = DtResultData.Rows.Count - 1 Then
                                .Pktcount = .Pktcount - 1
                                If strMsg = "Client" Then
                                    SendData2Clients(clPosnResponse, MessageCodes.medRESPONSE_ACE_CLWISE_TRADES, SocketID)
                                ElseIf strMsg = "All" Then
                                    SendData2Clients(clPosnResponse, MessageCodes.medRESPONSE_ACE_CLWISE_TRADES_All, SocketID)
                                End If
                                ReDim .TradePos(49)
                            End If
                        End If
                    Next
                    .Pktcount = 0
                    If strMsg = "Client" Then
                        SendData2Clients(clPosnResponse, MessageCodes.medRESPONSE_ACE_CLWISE_TRADES, SocketID)
                    ElseIf strMsg = "All" Then
                        SendData2Clients(clPosnResponse, MessageCodes.medRESPONSE_ACE_CLWISE_TRADES_All, SocketID)
                    End If
                End With
            Else
                SendErrorMsg(SocketID, objres.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' A fixed message is used here rather than objres.Msg.
            SendErrorMsg(SocketID, "Unable to Process ACE Trades Request", Msgcd)
        End Try
    End Sub


    ''' <summary>
    ''' Uses the same business call as the terminal summary but fills ClientCode instead of
    ''' TerminalID, so TerminalID and NoOfClients stay at default in these packets; blocks of 200
    ''' rows.
    ''' </summary>
    Public Sub ProcessACEClientWiseTerminalRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal MsgCd As MessageCodes)
        Dim objres As New FuncResponse
        Try
            Dim oReq As ClientPosnRequest
            oReq = CType(Bytes2Struct(Bytes2Process, oReq.GetType), ClientPosnRequest)
            oReq.Segment = segment.Trim
            objres = g_oBusLogic.GetCommodityTerminalSummary(oReq)
            Dim dtResultData As New DataTable
            If objres.bStatus Then
                Dim dtresult As New DataTable
                dtresult = CType(objres.oRetObject, DataTable)
                Dim oRes As New TerminalSummaryResponse
                With oRes
                    ReDim .TerminalData(199)
                    ' For 450 rows this gives 3; packets go at i=199 with 2 and i=399 with 1, and
                    ' the closing packet holds rows 400 to 449 with 0.
                    .PktCount = Math.Ceiling(dtresult.Rows.Count / 200)
                    For i As Integer = 0 To dtresult.Rows.Count - 1
                        Dim nIdx As Integer = i Mod 200
                        .TerminalData(nIdx).ClientCode = dtresult.Rows(i)("ClientCode").ToString
                        ' Money columns are scaled by 100, so 1234.56 becomes 123456, and a DBNull
                        ' in any of them throws into the Catch.
                        .TerminalData(nIdx).BuyValue = CDbl(dtresult.Rows(i)("BuyValue")) * 100
                        .TerminalData(nIdx).SellValue = CDbl(dtresult.Rows(i)("SellValue")) * 100
                        .TerminalData(nIdx).NetTurnOver = CDbl(dtresult.Rows(i)("NetTurnOver")) * 100
                        .TerminalData(nIdx).TotalTurnOver = CDbl(dtresult.Rows(i)("TotalTurnOver")) * 100
                        .TerminalData(nIdx).M2M = CDbl(dtresult.Rows(i)("M2M")) * 100
                        If (i + 1) Mod 200 = 0 Then
                            If Not i = dtresult.Rows.Count - 1 Then
                                .PktCount = .PktCount - 1
                                SendData2Clients(oRes, MessageCodes.medRESPONSE_ACE_CLITERMINAL, SocketID)
                                ReDim .TerminalData(199)
                            End If
                        End If
                    Next
                    .PktCount = 0
                    SendData2Clients(oRes, MessageCodes.medRESPONSE_ACE_CLITERMINAL, SocketID)
                End With
            Else
                SendErrorMsg(SocketID, objres.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process ACE Terminal Wise Summary Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Sends the same terminal summary query, keyed by TerminalID with NoOfClients added and
    ''' ClientCode left unset, in blocks of 200 under the terminal summary response code.
    ''' </summary>
    Public Sub ProcessACETerminalSummayRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal MsgCd As MessageCodes)
        Dim objres As New FuncResponse
        Try
            Dim oReq As ClientPosnRequest
            oReq = CType(Bytes2Struct(Bytes2Process, oReq.GetType), ClientPosnRequest)
            oReq.Segment = segment.Trim
            objres = g_oBusLogic.GetCommodityTerminalSummary(oReq)
            Dim dtResultData As New DataTable
            If objres.bStatus Then
                Dim dtresult As New DataTable
                dtresult = CType(objres.oRetObject, DataTable)
                Dim oRes As New TerminalSummaryResponse
                With oRes
                    ReDim .TerminalData(199)
                    .PktCount = Math.Ceiling(dtresult.Rows.Count / 200)
                    For i As Integer = 0 To dtresult.Rows.Count - 1
                        Dim nIdx As Integer = i Mod 200
                        .TerminalData(nIdx).TerminalID = CLng(dtresult.Rows(i)("TerminalId"))
                        .TerminalData(nIdx).BuyValue = CDbl(dtresult.Rows(i)("BuyValue")) * 100
                        .TerminalData(nIdx).SellValue = CDbl(dtresult.Rows(i)("SellValue")) * 100
                        .TerminalData(nIdx).NetTurnOver = CDbl(dtresult.Rows(i)("NetTurnOver")) * 100
                        .TerminalData(nIdx).TotalTurnOver = CDbl(dtresult.Rows(i)("TotalTurnOver")) * 100
                        .TerminalData(nIdx).M2M = CDbl(dtresult.Rows(i)("M2M")) * 100
                        ' NoOfClients is the only unscaled count here; the money values above it
                        ' are multiplied by 100.
                        .TerminalData(nIdx).NoOfClients = CLng(dtresult.Rows(i)("NoOfClients"))
                        If (i + 1) Mod 200 = 0 Then
                            If Not i = dtresult.Rows.Count - 1 Then
                                .PktCount = .PktCount - 1
                                SendData2Clients(oRes, MessageCodes.medRESPONSE_ACE_TERMINAL_SUMM, SocketID)
                                ReDim .TerminalData(199)
                            End If
                        End If
                    Next
                    .PktCount = 0
                    SendData2Clients(oRes, MessageCodes.medRESPONSE_ACE_TERMINAL_SUMM, SocketID)
                End With
            Else
                SendErrorMsg(SocketID, objres.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process ACE Terminal Summary Report Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams the per-client summary in blocks of 60 rows, with the same split and closing-packet
    ''' rule as the other handlers.
    ''' </summary>
    Public Sub ProcessACESummaryRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal MsgCd As MessageCodes)
        Dim objres As New FuncResponse
        Try
            Dim oReq As ClientPosnRequest
            oReq = CType(Bytes2Struct(Bytes2Process, oReq.GetType), ClientPosnRequest)
            oReq.Segment = segment.Trim
            objres = g_oBusLogic.GetCommoditySummary(oReq)
            Dim dtResultData As New DataTable
            If objres.bStatus Then
                Dim dtresult As New DataTable
                dtresult = CType(objres.oRetObject, DataTable)
                Dim oRes As New stClSummaryDataResponse
                With oRes
                    ReDim .stSummData(59)
                    ' For 130 rows this gives 3; packets go at i=59 with 2 and i=119 with 1, and
                    ' the closing packet holds rows 120 to 129 with 0.
                    .PktCount = Math.Ceiling(dtresult.Rows.Count / 60)
                    For i As Integer = 0 To dtresult.Rows.Count - 1
                        Dim nIdx As Integer = i Mod 60
                        .stSummData(nIdx).BranchID = dtresult.Rows(i)("BranchID").ToString
                        .stSummData(nIdx).ClientCode = dtresult.Rows(i)("ClientCode").ToString
                        .stSummData(nIdx).ClientName = dtresult.Rows(i)("ClientName").ToString
                        .stSummData(nIdx).BuyValue = CDbl(dtresult.Rows(i)("BuyValue")) * 100
                        .stSummData(nIdx).SellValue = CDbl(dtresult.Rows(i)("SellValue")) * 100
                        ' Field and column names differ here: LedgerBal reads the BOACE column and
                        ' NetLedger reads NetLedBal.
                        .stSummData(nIdx).LedgerBal = CDbl(dtresult.Rows(i)("BOACE")) * 100
                        .stSummData(nIdx).ProfitLoss = CDbl(dtresult.Rows(i)("ProfitLoss")) * 100
                        .stSummData(nIdx).NetTurnOver = CDbl(dtresult.Rows(i)("NetTurnOver")) * 100
                        .stSummData(nIdx).TotalTurnOver = CDbl(dtresult.Rows(i)("TotalTurnOver")) * 100
                        .stSummData(nIdx).NetLedger = CDbl(dtresult.Rows(i)("NetLedBal")) * 100
                        If (i + 1) Mod 60 = 0 Then
                            If Not i = dtresult.Rows.Count - 1 Then
                                .PktCount = .PktCount - 1
                                SendData2Clients(oRes, MessageCodes.medRESPONSE_ACE_SUMM, SocketID)
                                ReDim .stSummData(59)
                            End If
                        End If
                    Next
                    .PktCount = 0
                    SendData2Clients(oRes, MessageCodes.medRESPONSE_ACE_SUMM, SocketID)
                End With
            Else
                SendErrorMsg(SocketID, objres.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process ACE Summary Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Unlike the other handlers, this one sets no Segment, so the query uses the request exactly
    ''' as it was decoded.
    ''' </summary>
    Public Sub ProcessACELatestSPANRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim objres As FuncResponse
        Try
            Dim reqdata As ClientPosnRequest
            reqdata = CType(Bytes2Struct(Bytes2Process, reqdata.GetType), ClientPosnRequest)

            objres = g_oBusLogic.GetACELATESTSPAN(reqdata)
            If objres.bStatus Then
                Dim dtResultData As New DataTable
                dtResultData = CType(objres.oRetObject, DataTable)
                Dim oRes As New stCommodityLatestSPANResponse
                With oRes
                    ReDim .stCommSPANdata(199)
                    ' Blocks of 200 rows, split and closed like the terminal handlers.
                    .PktCount = Math.Ceiling(dtResultData.Rows.Count / 200)
                    For i As Integer = 0 To dtResultData.Rows.Count - 1
                        Dim nIdx As Integer = i Mod 200
                        With .stCommSPANdata(nIdx)
                            .ScripName = dtResultData.Rows(i)("ScripName").ToString
                            ' Expiry passes through unscaled as an unsigned integer; a negative or
                            ' non-numeric value makes CUInt throw into the Catch.
                            .Expiry = CUInt(dtResultData.Rows(i)("Expiry"))
                            ' LotSize and every margin and movement value are multiplied by 100,
                            ' so a percentage of 7.5 goes out as 750.
                            .LotSize = CDbl(dtResultData.Rows(i)("LotSize")) * 100
                            .SPANMgnPerc = CDbl(dtResultData.Rows(i)("SPANMgnPerc")) * 100
                            .SPANMgnByLot = CDbl(dtResultData.Rows(i)("SPANMgnByLot")) * 100
                            .SPANMgnByShare = CDbl(dtResultData.Rows(i)("SPANMgnByShare")) * 100
                            .MarketMovment = CDbl(dtResultData.Rows(i)("MarketMovement")) * 100
                            .TenderMgn = CDbl(dtResultData.Rows(i)("TenderMgn")) * 100
                            .DeliveryMgn = CDbl(dtResultData.Rows(i)("DeliveryMgn")) * 100
                        End With

                        If (i + 1) Mod 200 = 0 Then
                            If Not i = dtResultData.Rows.Count - 1 Then
                                .PktCount = .PktCount - 1
                                SendData2Clients(oRes, MessageCodes.medRESPONSE_ACE_LATESTSPAN, SocketID)
                                ReDim .stCommSPANdata(199)
                            End If
                        End If
                    Next
                    .PktCount = 0
                    SendData2Clients(oRes, MessageCodes.medRESPONSE_ACE_LATESTSPAN, SocketID)
                End With
            Else
                SendErrorMsg(SocketID, objres.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Latest ACE SPAN Request", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' No request bytes are read and ProcessBytesResACE never routes here; exactly one
    ''' stUploadFileDetails packet is sent per call.
    ''' </summary>
    Public Sub ProcessACESPANFileDisplay(ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim objres As New FuncResponse
        Try
            objres = g_oBusLogic.GetACESPANFileName()
            If objres.bStatus Then
                Dim dtResult As New DataTable
                dtResult = CType(objres.oRetObject, DataTable)
                Dim FileData As New stUploadFileDetails
                With FileData
                    ' Each pass overwrites the same two fields, so only the last row's file name
                    ' and date are sent; with no rows both fields stay at default.
                    For i As Integer = 0 To dtResult.Rows.Count - 1
                        .FileName = dtResult.Rows(i)("FName").ToString
                        .Expiry = D2N(CDate(dtResult.Rows(i)("DataDt")))
                    Next
                    ' Set to 0 on the only packet sent, the same marker value the other handlers
                    ' put in Pktcount on their closing packet.
                    .SendComplete = 0
                    SendData2Clients(FileData, MessageCodes.medRESPONSE_ACE_LATESTSPAN_File, SocketID)
                End With
            Else
                SendErrorMsg(SocketID, objres.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' As in the position handler, the reply carries objres.Msg as it stands when the
            ' exception occurs.
            SendErrorMsg(SocketID, objres.Msg, MsgCd)
        End Try
    End Sub

End Module
#End Region
