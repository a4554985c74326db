' Routes incoming ICEX request messages by message code to handlers that decode the request bytes
' into a structure, fetch a DataTable from g_oBusLogic and stream the rows back to the same
' socket. Each streaming handler fills a preallocated array at slot row index modulo the batch
' size, sends a packet whenever a batch fills (unless that row is the last one), lowers the packet
' count before each such send, and on success finishes with one closing packet whose count is 0. A
' failed business call or a caught exception is turned into an error message tagged with the
' request's message code. The SPAN file display routine differs: it sends a single structure
' rather than batches.
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports ClientServer.mdlCommon
Imports xHawkEyeStructures.mdlStructures

Module mdlReq_ICEX
    ''' <summary>
    ''' Returns True when the code belongs to this module, even if the handler then fails, and False
    ''' for any other code so the caller can try elsewhere. An exception raised here is logged, and
    ''' the flag keeps whatever value it had.
    ''' </summary>
    Public Function ProcessBytesResICEX(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes) As Boolean
        Dim bHandleMsgCode As Boolean = True
        Try
            Select Case Msgcd
                ' The single-client and all-clients codes share one handler, which chooses its
                ' response code from whether the decoded ClientCode is blank, not from Msgcd.
                Case MessageCodes.ReqICEXClPosnwithBOD
                    ProcessICEXClientPositionwithBODRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.ReqICEXClAllPosnwithBOD
                    ProcessICEXClientPositionwithBODRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.ReqICEXClWiseTrades
                    ' The literal "ICEX" becomes the request's Segment inside the handler before
                    ' the business call, so the shared commodity queries are limited to this
                    ' segment.
                    ProcessICEXClWiseTradesRequest(BytesRes, SocketID, "ICEX", Msgcd)
                Case MessageCodes.ReqICEXAllClWiseTrades
                    ProcessICEXClWiseTradesRequest(BytesRes, SocketID, "ICEX", Msgcd)
                Case MessageCodes.ReqICEXClientWiseTerminal
                    ProcessICEXClientWiseTerminalRequest(BytesRes, SocketID, "ICEX", Msgcd)
                Case MessageCodes.ReqICEXTeminalSummary
                    ProcessICEXTerminalSummayRequest(BytesRes, SocketID, "ICEX", Msgcd)
                Case MessageCodes.ReqICEXSummary
                    ProcessICEXSummaryRequest(BytesRes, SocketID, "ICEX", Msgcd)
                Case MessageCodes.ReqICEXLatestSPAN
                    ' Unlike the other handlers, the SPAN handler takes no segment argument and
                    ' leaves Segment as decoded.
                    ProcessICEXLatestSPANRequest(BytesRes, SocketID, Msgcd)
                Case Else
                    bHandleMsgCode = False
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return bHandleMsgCode
    End Function

#Region "ICEX Client Position with BOD"
    ''' <summary>
    ''' Sends position rows in batches of 150 structures. Each packet's Pktcount says how many
    ''' packets are still to follow, and the closing packet carries 0.
    ''' </summary>
    Public Sub ProcessICEXClientPositionwithBODRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim oFunResp As New FuncResponse
        Try
            Dim oClientPosnReq As New xHawkEyeStructures.mdlStructures.ClientPositionDataRequest
            oClientPosnReq = Bytes2Struct(Bytes2Process, oClientPosnReq.GetType)
            Dim sRepName As String = Nothing
            ' A blank or all-space ClientCode means the report covers all clients. That choice
            ' fixes which response code every packet of this reply uses.
            If Not (oClientPosnReq.ClientCode.Trim = "") Then
                sRepName = "Client"
            Else
                sRepName = "All"
            End If

            oFunResp = g_oBusLogic.GetICEXClientPositionwithBOD(oClientPosnReq)
            If oFunResp.bStatus Then
                Dim odt As DataTable = CType(oFunResp.oRetObject, DataTable)
                Dim oClPosData As New xHawkEyeStructures.mdlStructICEX.stICEXClientPositionDataResponse
                ' ReDim creates slots 0 to 149, one batch, and every slot starts with default
                ' values.
                ReDim oClPosData.stClPosnData(149)
                ' With 150 rows this gives 1. Row 149 is the last row, so the loop sends nothing,
                ' and the single closing packet carries all 150 rows with count 0. With no rows
                ' the count is 0 and only the closing packet, with all slots at default, is sent.
                oClPosData.Pktcount = Math.Ceiling(odt.Rows.Count / 150)
                Dim iCnt As Integer
                For iCnt = 0 To odt.Rows.Count - 1
                    ' The slot restarts at 0 after each 150 rows, so row 150 goes back to slot 0
                    ' once the filled batch has been sent and the array reallocated.
                    Dim iIndx As Integer = iCnt Mod 150
                    With oClPosData.stClPosnData(iIndx)
                        .BranchCode = odt.Rows(iCnt).Item("BranchID")
                        .ClientCode = CType(odt.Rows(iCnt).Item("ClientCode"), String)
                        .ScripName = CType(odt.Rows(iCnt).Item("ScripName"), String)
                        .SymbolSeries = CType(odt.Rows(iCnt).Item("SymbolSeries"), String)
                        .Exchange = CType(odt.Rows(iCnt).Item("Exchange"), String)
                        .BOD = CType(odt.Rows(iCnt).Item("BOD"), Int32)
                        .Rate = CType(odt.Rows(iCnt).Item("Rate"), Single)
                        .BuyQty = CType(odt.Rows(iCnt).Item("BuyQty"), Int64)
                        .BuyAvgRate = CType(odt.Rows(iCnt).Item("BuyAvgRate"), Single)
                        .SellQty = CType(odt.Rows(iCnt).Item("SellQty"), Int64)
                        .SellAvgRate = CType(odt.Rows(iCnt).Item("SellAvgRate"), Single)
                        .LastRate = CType(odt.Rows(iCnt).Item("LastRate"), Single)
                        .BODValue = CType(odt.Rows(iCnt).Item("BODValue"), Single)
                        .BuyValue = CType(odt.Rows(iCnt).Item("BuyValue"), Single)
                        .SellValue = CType(odt.Rows(iCnt).Item("SellValue"), Single)
                        .NetValue = CType(odt.Rows(iCnt).Item("NetValue"), Single)
                        .LiqValue = CType(odt.Rows(iCnt).Item("LiqValue"), Single)
                        .M2M = CType(odt.Rows(iCnt).Item("M2M"), Single)
                        .BkdM2M = CType(odt.Rows(iCnt).Item("BkdM2M"), Single)

                        ' SPANMgn and Expiry are optional columns. Expiry is checked only inside
                        ' the SpanMgn branch, so a table with Expiry but no SpanMgn leaves both
                        ' fields at their defaults.
                        If Not odt.Rows(iCnt).Table.Columns.IndexOf("SpanMgn") = -1 Then
                            ' A DBNull margin is sent as 0 rather than left to fail the Single
                            ' conversion.
                            If odt.Rows(iCnt).Item("SPANMgn") Is System.DBNull.Value Then
                                .SPANMgn = 0
                            Else
                                .SPANMgn = CType(odt.Rows(iCnt).Item("SPANMgn"), Single)
                            End If
                            If Not odt.Rows(iCnt).Table.Columns.IndexOf("Expiry") = -1 Then
                                ' A non-date Expiry value is skipped silently, and the slot keeps
                                ' its default.
                                If IsDate(odt.Rows(iCnt).Item("Expiry")) Then
                                    .Expiry = D2N(CDate(odt.Rows(iCnt).Item("Expiry")))
                                End If
                            End If
                        End If

                        ' A full batch of 150 that holds the last row is not sent inside the loop,
                        ' so the closing send below carries it. With 320 rows the
                        ' count starts at 3, the packets carry 2 and 1, and the closing packet
                        ' carries 0 with 20 rows.
                        If (iCnt + 1) Mod 150 = 0 AndAlso Not iCnt = odt.Rows.Count - 1 Then
                            ' The decrement happens before the send, so each early packet reports
                            ' how many packets are still to come after it.
                            oClPosData.Pktcount -= 1
                            If sRepName.Trim = "Client" Then
                                SendData2Clients(oClPosData, MessageCodes.ResICEXClPosnwithBOD, SocketID)
                            ElseIf sRepName.Trim = "All" Then
                                SendData2Clients(oClPosData, MessageCodes.ResICEXAllClPosnwithBOD, SocketID)
                            End If
                            ' A fresh array stops a short final batch from carrying rows left over
                            ' from the previous batch in its trailing slots.
                            ReDim oClPosData.stClPosnData(149)
                        End If
                    End With
                Next
                ' The count is forced to 0 whatever decrements came before, so the client sees
                ' this packet as the last one. It holds the final partial or full batch.
                oClPosData.Pktcount = 0
                If sRepName.Trim = "Client" Then
                    SendData2Clients(oClPosData, MessageCodes.ResICEXClPosnwithBOD, SocketID)
                ElseIf sRepName.Trim = "All" Then
                    SendData2Clients(oClPosData, MessageCodes.ResICEXAllClPosnwithBOD, SocketID)
                End If
            Else
                ' On a business failure, the business layer's message goes back under the original
                ' request code instead of a data response.
                SendErrorMsg(SocketID, oFunResp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' If the exception came before the business call finished, oFunResp is still the
            ' freshly created object, so its Msg is whatever that object holds by default.
            SendErrorMsg(SocketID, oFunResp.Msg, Msgcd)
        End Try
    End Sub
#End Region

#Region "ICEX Client Wise Trades Request"
    ''' <summary>
    ''' Sends trade rows in batches of 50, using the same count-down packet scheme as the position
    ''' handler. Its catch sends a fixed text instead of the business message.
    ''' </summary>
    Private Sub ProcessICEXClWiseTradesRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal Msgcd As MessageCodes)
        Dim oFunResp As New FuncResponse
        Dim oCommoditywiseTrdsDT As DataTable
        Try
            Dim oClientPosnReq As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            oClientPosnReq = Bytes2Struct(Bytes2Process, oClientPosnReq.GetType)
            ' The segment passed in by the dispatcher overrides whatever the client put in
            ' Segment.
            oClientPosnReq.Segment = segment.Trim
            oCommoditywiseTrdsDT = New DataTable

            oFunResp = g_oBusLogic.GetCommodityTrades(oClientPosnReq)
            Dim sRepName As String = Nothing
            ' The business call runs first, and the report scope is decided only afterwards. Like
            ' the position handler, the scope picks the single-client or all-clients response
            ' code.
            If Not (oClientPosnReq.ClientCode.Trim = "") Then
                sRepName = "Client"
            Else
                sRepName = "All"
            End If
            If oFunResp.bStatus Then
                Dim dt As New DataTable
                dt = CType(oFunResp.oRetObject, DataTable)

                Dim oRetTradePos As New xHawkEyeStructures.mdlStructures.TradePositionRes
                ReDim oRetTradePos.TradePos(49)
                ' For example, 120 rows give 3. Rows 49 and 99 fill batches, which go out with
                ' counts 2 and 1, and the closing packet carries the last 20 rows with count 0.
                oRetTradePos.Pktcount = Math.Ceiling(dt.Rows.Count / 50)
                Dim iCnt As Integer
                For iCnt = 0 To dt.Rows.Count - 1
                    Dim iIndx As Integer = iCnt Mod 50
                    With oRetTradePos.TradePos(iIndx)
                        ' The string fields are trimmed. The order and trade numbers below are not
                        ' trimmed.
                        .Branchcode = CType(dt.Rows(iCnt).Item("BranchID"), String).Trim
                        .ClientCode = CType(dt.Rows(iCnt).Item("ClientCode"), String).Trim
                        .ScripName = CType(dt.Rows(iCnt).Item("ScripName"), String).Trim
                        .SymbolSeries = CType(dt.Rows(iCnt).Item("SymbolSeries"), String).Trim
                        .Series = CType(dt.Rows(iCnt).Item("Series"), String).Trim
                        .Buysell = CType(dt.Rows(iCnt).Item("Buysell"), Int16)
                        .TradedQty = CType(dt.Rows(iCnt).Item("TradeQty"), Int64)
                        ' The price is sent multiplied by 100, so 12.5 goes out as 1250.
                        .TradePrice = CType(dt.Rows(iCnt).Item("TrdPrice"), Double) * 100
                        .ICEXOrderNo = CType(dt.Rows(iCnt).Item("OrderNo"), String)
                        .Ordertime = SecondsFrom1980(CType(dt.Rows(iCnt).Item("Ordertime"), Date))
                        .ICEXTrdNo = CType(dt.Rows(iCnt).Item("TradeNo"), String)
                        .TerminalID = CType(dt.Rows(iCnt).Item("TerminalID"), Int64)

                        ' A full batch that holds the last row is not sent here; the closing send
                        ' after the loop delivers it.
                        If (iCnt + 1) Mod 50 = 0 Then
                            If Not iCnt = dt.Rows.Count - 1 Then
                                oRetTradePos.Pktcount = oRetTradePos.Pktcount - 1
                                If sRepName.Trim = "Client" Then
                                    SendData2Clients(oRetTradePos, MessageCodes.ResICEXClWiseTrades, SocketID)
                                ElseIf sRepName.Trim = "All" Then
                                    SendData2Clients(oRetTradePos, MessageCodes.ResICEXAllClWiseTrades, SocketID)
                                End If
                                ' The array is reallocated so the next batch starts with all 50
                                ' slots at default.
                                ReDim oRetTradePos.TradePos(49)
                            End If
                        End If
                    End With
                Next
                oRetTradePos.Pktcount = 0
                If sRepName.Trim = "Client" Then
                    SendData2Clients(oRetTradePos, MessageCodes.ResICEXClWiseTrades, SocketID)
                ElseIf sRepName.Trim = "All" Then
                    SendData2Clients(oRetTradePos, MessageCodes.ResICEXAllClWiseTrades, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, oFunResp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' The error text is fixed here, so the business layer's Msg is not passed on after an
            ' exception.
            SendErrorMsg(SocketID, "Unable to Process ICEX Trades Request", Msgcd)
        End Try
    End Sub

#End Region

#Region "ICEX Client Wise Terminal Wise Report"
    ''' <summary>
    ''' Per-client terminal rows go out in batches of 200. The business call is the same one the
    ''' terminal summary handler uses, but this handler reads ClientCode where that one reads
    ''' TerminalId and NoOfClients.
    ''' </summary>
    Public Sub ProcessICEXClientWiseTerminalRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal MsgCd As MessageCodes)
        Dim oFuncResp As New FuncResponse
        Try
            Dim oClientPosnReq As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            oClientPosnReq = Bytes2Struct(Bytes2Process, oClientPosnReq.GetType)
            oClientPosnReq.Segment = segment.Trim

            oFuncResp = g_oBusLogic.GetCommodityTerminalSummary(oClientPosnReq)
            Dim odt As New DataTable
            If oFuncResp.bStatus Then
                Dim dt As New DataTable
                dt = CType(oFuncResp.oRetObject, DataTable)

                Dim TerminalSummaryResponse As New xHawkEyeStructures.mdlStructures.TerminalSummaryResponse
                ReDim TerminalSummaryResponse.TerminalData(199)
                ' For example, 450 rows give 3. Packets go out at rows 199 and 399 with counts 2
                ' and 1, and the closing packet carries 50 rows with count 0.
                TerminalSummaryResponse.PktCount = Math.Ceiling(dt.Rows.Count / 200)
                Dim iCnt As Integer
                For iCnt = 0 To dt.Rows.Count - 1
                    Dim iIndx As Integer = iCnt Mod 200
                    ' ToString is used here instead of a cast, so a DBNull client code becomes an
                    ' empty string rather than throwing.
                    TerminalSummaryResponse.TerminalData(iIndx).ClientCode = dt.Rows(iCnt).Item("ClientCode").ToString()
                    ' Every money value is scaled by 100 in the same way, so 100.25 is sent as
                    ' 10025.
                    TerminalSummaryResponse.TerminalData(iIndx).BuyValue = CType(dt.Rows(iCnt).Item("BuyValue"), Double) * 100
                    TerminalSummaryResponse.TerminalData(iIndx).SellValue = CType(dt.Rows(iCnt).Item("SellValue"), Double) * 100
                    TerminalSummaryResponse.TerminalData(iIndx).NetTurnOver = CType(dt.Rows(iCnt).Item("NetTurnOver"), Double) * 100
                    TerminalSummaryResponse.TerminalData(iIndx).TotalTurnOver = CType(dt.Rows(iCnt).Item("TotalTurnOver"), Double) * 100
                    TerminalSummaryResponse.TerminalData(iIndx).M2M = CType(dt.Rows(iCnt).Item("M2M"), Double) * 100

                    If (iCnt + 1) Mod 200 = 0 Then
                        If Not iCnt = dt.Rows.Count - 1 Then
                            TerminalSummaryResponse.PktCount = TerminalSummaryResponse.PktCount - 1
                            ' One response code is used for every packet, whether or not the
                            ' request named a client.
                            SendData2Clients(TerminalSummaryResponse, MessageCodes.ResICEXClientWiseTerminal, SocketID)
                            ReDim TerminalSummaryResponse.TerminalData(199)
                        End If
                    End If
                Next
                TerminalSummaryResponse.PktCount = 0
                SendData2Clients(TerminalSummaryResponse, MessageCodes.ResICEXClientWiseTerminal, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process ICEX Terminal Wise Summary Request", MsgCd)
        End Try
    End Sub
#End Region

#Region "ICEX Terminal Wise Summary Request"
    ''' <summary>
    ''' Terminal-wise totals go out in batches of 200 under ResICEXTeminalSummary, built from the
    ''' same business call as the client-wise terminal report.
    ''' </summary>
    Public Sub ProcessICEXTerminalSummayRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal MsgCd As MessageCodes)
        Dim oFuncResp As New FuncResponse
        Try
            Dim oClientPosnReq As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            oClientPosnReq = Bytes2Struct(Bytes2Process, oClientPosnReq.GetType)
            oClientPosnReq.Segment = segment.Trim
            oFuncResp = g_oBusLogic.GetCommodityTerminalSummary(oClientPosnReq)
            Dim odt As New DataTable
            If oFuncResp.bStatus Then
                Dim dt As New DataTable
                dt = CType(oFuncResp.oRetObject, DataTable)

                Dim TerminalSummaryResponse As New xHawkEyeStructures.mdlStructures.TerminalSummaryResponse
                ReDim TerminalSummaryResponse.TerminalData(199)
                TerminalSummaryResponse.PktCount = Math.Ceiling(dt.Rows.Count / 200)
                Dim iCnt As Integer
                For iCnt = 0 To dt.Rows.Count - 1
                    Dim iIndx As Integer = iCnt Mod 200
                    ' TerminalId is cast straight to Int64, so a DBNull in this column throws and
                    ' ends in the catch branch's error message.
                    TerminalSummaryResponse.TerminalData(iIndx).TerminalID = CType(dt.Rows(iCnt).Item("TerminalId"), Int64)
                    TerminalSummaryResponse.TerminalData(iIndx).BuyValue = CType(dt.Rows(iCnt).Item("BuyValue"), Double) * 100
                    TerminalSummaryResponse.TerminalData(iIndx).SellValue = CType(dt.Rows(iCnt).Item("SellValue"), Double) * 100
                    TerminalSummaryResponse.TerminalData(iIndx).NetTurnOver = CType(dt.Rows(iCnt).Item("NetTurnOver"), Double) * 100
                    TerminalSummaryResponse.TerminalData(iIndx).TotalTurnOver = CType(dt.Rows(iCnt).Item("TotalTurnOver"), Double) * 100
                    TerminalSummaryResponse.TerminalData(iIndx).M2M = CType(dt.Rows(iCnt).Item("M2M"), Double) * 100
                    ' NoOfClients is a count and is sent unscaled, unlike the value fields above
                    ' it.
                    TerminalSummaryResponse.TerminalData(iIndx).NoOfClients = CType(dt.Rows(iCnt).Item("NoOfClients"), Int64)
                    If (iCnt + 1) Mod 200 = 0 Then
                        If Not iCnt = dt.Rows.Count - 1 Then
                            TerminalSummaryResponse.PktCount = TerminalSummaryResponse.PktCount - 1
                            SendData2Clients(TerminalSummaryResponse, MessageCodes.ResICEXTeminalSummary, SocketID)
                            ReDim TerminalSummaryResponse.TerminalData(199)
                        End If
                    End If
                Next
                ' The closing packet always carries count 0, even when the row total is an exact
                ' multiple of 200 and this packet is full.
                TerminalSummaryResponse.PktCount = 0
                SendData2Clients(TerminalSummaryResponse, MessageCodes.ResICEXTeminalSummary, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process ICEX Terminal Summary Report Request", MsgCd)
        End Try
    End Sub
#End Region

#Region "ICEX Summary Request"
    ''' <summary>
    ''' Client summary rows go out in batches of 60 under ResICEXSummary, with the same packet-count
    ''' scheme as the other handlers.
    ''' </summary>
    Public Sub ProcessICEXSummaryRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal MsgCd As MessageCodes)
        Dim oFuncResp As New FuncResponse
        Try
            Dim oClientPosnReq As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            oClientPosnReq = Bytes2Struct(Bytes2Process, oClientPosnReq.GetType)
            oClientPosnReq.Segment = segment.Trim

            oFuncResp = g_oBusLogic.GetCommoditySummary(oClientPosnReq)
            Dim odt As New DataTable
            If oFuncResp.bStatus Then
                Dim dt As New DataTable
                dt = CType(oFuncResp.oRetObject, DataTable)


                Dim ClSummaryDataResponse As New xHawkEyeStructures.mdlStructures.stClSummaryDataResponse
                ReDim ClSummaryDataResponse.stSummData(59)
                ' For example, 61 rows give 2. Row 59 fills the first batch, which goes out with
                ' count 1, and the closing packet carries the single remaining row with count 0.
                ClSummaryDataResponse.PktCount = Math.Ceiling(dt.Rows.Count / 60)
                Dim iCnt As Integer
                For iCnt = 0 To dt.Rows.Count - 1
                    Dim iIndx As Integer = iCnt Mod 60
                    ClSummaryDataResponse.stSummData(iIndx).BranchID = dt.Rows(iCnt).Item("BranchID").ToString()
                    ClSummaryDataResponse.stSummData(iIndx).ClientCode = dt.Rows(iCnt).Item("ClientCode").ToString()
                    ClSummaryDataResponse.stSummData(iIndx).ClientName = dt.Rows(iCnt).Item("ClientName").ToString()
                    ClSummaryDataResponse.stSummData(iIndx).BuyValue = CType(dt.Rows(iCnt).Item("BuyValue"), Double) * 100
                    ClSummaryDataResponse.stSummData(iIndx).SellValue = CType(dt.Rows(iCnt).Item("SellValue"), Double) * 100
                    ' LedgerBal is filled from the BOICEX column, and NetLedger below from
                    ' NetLedBal; both are scaled by 100.
                    ClSummaryDataResponse.stSummData(iIndx).LedgerBal = CType(dt.Rows(iCnt).Item("BOICEX"), Double) * 100
                    ClSummaryDataResponse.stSummData(iIndx).ProfitLoss = CType(dt.Rows(iCnt).Item("ProfitLoss"), Double) * 100
                    ClSummaryDataResponse.stSummData(iIndx).NetTurnOver = CType(dt.Rows(iCnt).Item("NetTurnOver"), Double) * 100
                    ClSummaryDataResponse.stSummData(iIndx).TotalTurnOver = CType(dt.Rows(iCnt).Item("TotalTurnOver"), Double) * 100
                    ClSummaryDataResponse.stSummData(iIndx).NetLedger = CType(dt.Rows(iCnt).Item("NetLedBal"), Double) * 100
                    If (iCnt + 1) Mod 60 = 0 Then
                        If Not iCnt = dt.Rows.Count - 1 Then
                            ClSummaryDataResponse.PktCount = ClSummaryDataResponse.PktCount - 1
                            SendData2Clients(ClSummaryDataResponse, MessageCodes.ResICEXSummary, SocketID)
                            ReDim ClSummaryDataResponse.stSummData(59)
                        End If
                    End If
                Next
                ClSummaryDataResponse.PktCount = 0
                SendData2Clients(ClSummaryDataResponse, MessageCodes.ResICEXSummary, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process ICEX Summary Request", MsgCd)
        End Try
    End Sub
#End Region

#Region "ICEX Latest SPAN Request"
    ''' <summary>
    ''' Latest SPAN margins go out in batches of 200, using the commodity SPAN response structure
    ''' under the ICEX response code.
    ''' </summary>
    Public Sub ProcessICEXLatestSPANRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim oFuncResp As New FuncResponse
        Try
            Dim oClientPosnReq As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            ' The decoded request goes to the business call as the client sent it, because this
            ' handler has no segment parameter to write into Segment.
            oClientPosnReq = Bytes2Struct(Bytes2Process, oClientPosnReq.GetType)

            oFuncResp = g_oBusLogic.GetICEXLATESTSPAN(oClientPosnReq)
            If oFuncResp.bStatus Then
                Dim odt As New DataTable
                odt = CType(oFuncResp.oRetObject, DataTable)

                Dim ocommoditySPANdata As New xHawkEyeStructures.mdlStructMCX.stCommodityLatestSPANResponse
                ReDim ocommoditySPANdata.stCommSPANdata(199)
                ocommoditySPANdata.PktCount = Math.Ceiling(odt.Rows.Count / 200)
                Dim iCnt As Integer
                For iCnt = 0 To odt.Rows.Count - 1
                    Dim iIndx As Integer = iCnt Mod 200
                    With ocommoditySPANdata.stCommSPANdata(iIndx)
                        .ScripName = odt.Rows(iCnt)("ScripName").ToString
                        ' Expiry is read as an unsigned number already held by the table, not
                        ' converted from a date as the position handler does.
                        .Expiry = CType(odt.Rows(iCnt)("Expiry"), UInt32)
                        ' The lot size and each margin and movement figure are multiplied by 100,
                        ' so a lot size of 10 is sent as 1000.
                        .LotSize = CType(odt.Rows(iCnt)("LotSize"), Double) * 100
                        .SPANMgnPerc = CType(odt.Rows(iCnt)("SPANMgnPerc"), Double) * 100
                        .SPANMgnByLot = CType(odt.Rows(iCnt)("SPANMgnByLot"), Double) * 100
                        .SPANMgnByShare = CType(odt.Rows(iCnt)("SPANMgnByShare"), Double) * 100
                        .MarketMovment = CType(odt.Rows(iCnt)("MarketMovement"), Double) * 100
                        .TenderMgn = CType(odt.Rows(iCnt)("TenderMgn"), Double) * 100
                        .DeliveryMgn = CType(odt.Rows(iCnt)("DeliveryMgn"), Double) * 100
                    End With

                    ' This check sits outside the With block but uses the same batch rule: send
                    ' early only when a batch of 200 fills before the last row.
                    If (iCnt + 1) Mod 200 = 0 Then
                        If Not iCnt = odt.Rows.Count - 1 Then
                            ocommoditySPANdata.PktCount = ocommoditySPANdata.PktCount - 1
                            SendData2Clients(ocommoditySPANdata, MessageCodes.ResICEXLatestSPAN, SocketID)
                            ReDim ocommoditySPANdata.stCommSPANdata(199)
                        End If
                    End If
                Next
                ' The closing packet carries the final batch with count 0. With no rows it is the
                ' only packet, and all its slots are at default.
                ocommoditySPANdata.PktCount = 0
                SendData2Clients(ocommoditySPANdata, MessageCodes.ResICEXLatestSPAN, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncResp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Latest ICEX SPAN Request", Msgcd)
        End Try
    End Sub
#End Region

#Region "ICEX SPAN FileDisplay"
    ''' <summary>
    ''' The dispatcher does not route to this routine. It replies to the socket with one upload-file
    ''' structure built from the business layer's SPAN file list.
    ''' </summary>
    Public Sub ProcessICEXSPANFileDisplay(ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim oFuncresp As New FuncResponse
        Try
            oFuncresp = g_oBusLogic.GetICEXSPANFileName()
            If oFuncresp.bStatus Then
                Dim odt As New DataTable
                odt = CType(oFuncresp.oRetObject, DataTable)

                Dim oUploadFData As New xHawkEyeStructures.mdlStructures.stUploadFileDetails
                ' Each row overwrites the same two fields, so the packet carries only the last
                ' row's FName and DataDt. With no rows, both fields stay at their defaults.
                For iCnt As Integer = 0 To odt.Rows.Count - 1
                    oUploadFData.FileName = odt.Rows(iCnt)("FName").ToString
                    oUploadFData.Expiry = D2N(CDate(odt.Rows(iCnt)("DataDt")))
                Next
                ' SendComplete is set to 0 before the single send, and no further packet follows
                ' for this request.
                oUploadFData.SendComplete = 0
                SendData2Clients(oUploadFData, MessageCodes.ResICEXSPANFileDetails, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncresp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' As in the position handler, this Msg comes from the business call only if the
            ' exception came after that call returned.
            SendErrorMsg(SocketID, oFuncresp.Msg, MsgCd)
        End Try
    End Sub
#End Region

End Module
