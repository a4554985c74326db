' Answers commodity arbitrage, branch-wise summary and combined client-position requests from a
' socket client. Each handler decodes the request struct from the received bytes and asks
' g_oBusLogic for the data. It then streams the rows back as fixed-size struct packets: 100 rows
' for arbitrage and positions, 150 for arbitrage detail, 60 for branch summaries. Each packet's
' PktCount holds the number of packets still to follow, so the client knows a packet is the last
' when it reads 0. A business-layer failure or an exception is answered with SendErrorMsg under
' the incoming message code.
#Region "Option Statements"
Option Explicit On
Option Infer Off
#End Region

Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlCommon
Imports ClientServer.mdlCommon
Imports xHawkEyeStructures.mdlStructMCX
Imports ClassLibrary

Partial Module mdlReq_MCXNCDEX

    ''' <summary>
    ''' Sends the arbitrage report in packets of up to 100 rows, reusing one response struct and
    ''' clearing its detail array between packets.
    ''' </summary>
    Public Sub ProcessCommArbitReportIRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim oReq As New ClientPosnRequest
        Dim oFuncResp As New FuncResponse
        Try
            ' The raw bytes are mapped onto the ClientPosnRequest layout, so Bytes2Process must
            ' match that struct's size and field order.
            oReq = DirectCast(Bytes2Struct(Bytes2Process, oReq.GetType), ClientPosnRequest)
            oFuncResp = g_oBusLogic.GetCommArbitrageRepIData(oReq)
            If oFuncResp.bStatus = True Then
                Dim dtData As DataTable = DirectCast(oFuncResp.oRetObject, DataTable)
                Dim stsummData As New stCommodityArbitrageRep1
                Dim intPktCount As Integer
                ' Total packet count, e.g. 250 rows gives Ceiling(2.5) = 3, and 0 rows gives 0.
                intPktCount = Math.Ceiling(dtData.Rows.Count / 100)
                ' ReDim with upper bound 99 creates 100 slots, one per row of a packet.
                ReDim stsummData.stCommArbitrageRep1Det(99)

                For i As Integer = 0 To dtData.Rows.Count - 1
                    ' Row i goes to slot i Mod 100, so rows 0, 100 and 200 all land in slot 0 of
                    ' successive packets.
                    Dim idx As Integer = i Mod 100
                    stsummData.stCommArbitrageRep1Det(idx).CTCLLoginID = dtData.Rows(i)("CTCLLoginId")
                    stsummData.stCommArbitrageRep1Det(idx).DealerID = dtData.Rows(i)("DealerID")
                    stsummData.stCommArbitrageRep1Det(idx).BOD = dtData.Rows(i)("BOD")
                    ' CLng rounds to the nearest whole number rather than truncating, so a rate of
                    ' 99.6 is sent as 100.
                    stsummData.stCommArbitrageRep1Det(idx).Rate = CLng(dtData.Rows(i)("RATE"))
                    stsummData.stCommArbitrageRep1Det(idx).BuyQty = dtData.Rows(i)("BuyQty")
                    stsummData.stCommArbitrageRep1Det(idx).BuyAvgRate = dtData.Rows(i)("BuyAvgRate")
                    stsummData.stCommArbitrageRep1Det(idx).BuyValue = dtData.Rows(i)("Buyvalue")
                    stsummData.stCommArbitrageRep1Det(idx).SellQty = dtData.Rows(i)("SellQty")
                    stsummData.stCommArbitrageRep1Det(idx).SellAvgRate = dtData.Rows(i)("SellAvgRate")
                    ' SellValue is copied only when the table has that column; otherwise the slot
                    ' keeps the default value set by the last ReDim.
                    If dtData.Columns.IndexOf("SellValue") <> -1 Then stsummData.stCommArbitrageRep1Det(idx).SellValue = dtData.Rows(i)("Sellvalue")
                    stsummData.stCommArbitrageRep1Det(idx).NetPosn = dtData.Rows(i)("NetPosition")
                    stsummData.stCommArbitrageRep1Det(idx).Booked = dtData.Rows(i)("Booked")
                    stsummData.stCommArbitrageRep1Det(idx).M2M = dtData.Rows(i)("M2M")
                    stsummData.stCommArbitrageRep1Det(idx).MKTLOT = dtData.Rows(i)("MKTLOT")
                    stsummData.stCommArbitrageRep1Det(idx).GND = CLng(dtData.Rows(i)("GND"))
                    stsummData.stCommArbitrageRep1Det(idx).PDE = CLng(dtData.Rows(i)("PDE"))
                    stsummData.stCommArbitrageRep1Det(idx).Expences = CLng(dtData.Rows(i)("Expences"))
                    stsummData.stCommArbitrageRep1Det(idx).NetM2M = CLng(dtData.Rows(i)("NetM2M"))
                    ' Margins are sent as hundredths in a Long, e.g. 1234.567 becomes 123456.7 and
                    ' rounds to 123457.
                    stsummData.stCommArbitrageRep1Det(idx).SPANMgn = CLng(CDbl(dtData.Rows(i)("SPANMgn")) * 100)
                    stsummData.stCommArbitrageRep1Det(idx).ExpMgn = CLng(CDbl(dtData.Rows(i)("ExpMgn")) * 100)

                    ' A packet is sent inside the loop only when it is full and more rows follow.
                    ' The full packet that ends the table is left to the send after the loop, so
                    ' it goes out once and carries PktCount 0.
                    If (i + 1) Mod 100 = 0 Then
                        If i <> dtData.Rows.Count - 1 Then
                            ' Counting down before each send gives, for 250 rows, PktCount 2 on
                            ' the first packet and 1 on the second.
                            intPktCount = intPktCount - 1
                            stsummData.Pktcount = intPktCount
                            SendData2Clients(stsummData, MessageCodes.GetCommArbitrageReportI_Response, SocketID)
                            ' Clearing the array keeps rows from the previous packet out of a
                            ' shorter final packet; unused slots stay at default values.
                            ReDim stsummData.stCommArbitrageRep1Det(99)
                        End If
                    End If
                Next
                ' Each earlier packet took one from the count, so this final packet gets 0. For an
                ' empty table the Max keeps it from going to -1, and one packet with an
                ' all-default array is still sent.
                intPktCount = Math.Max(intPktCount - 1, 0)
                stsummData.Pktcount = intPktCount
                SendData2Clients(stsummData, MessageCodes.GetCommArbitrageReportI_Response, SocketID)
            Else
                ' The business layer's own message is returned to the client under the request's
                ' message code.
                SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' oFuncResp is created up front, so its Msg can be read even when the failure came
            ' before or during the business call.
            SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
        End Try

    End Sub

    ''' <summary>
    ''' Sends the arbitrage detail rows for one dealer, using the same countdown scheme as the
    ''' summary but with 150 rows per packet.
    ''' </summary>
    Public Sub ProcessCommArbitReportIDetailRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim oReq As New stDealerIDRequest
        Dim oFuncResp As New FuncResponse
        Try
            oReq = DirectCast(Bytes2Struct(Bytes2Process, oReq.GetType), stDealerIDRequest)
            oFuncResp = g_oBusLogic.GetCommArbitrageRepIDetData(oReq)
            If oFuncResp.bStatus = True Then
                Dim dtData As DataTable = DirectCast(oFuncResp.oRetObject, DataTable)
                Dim stsummData As New stCommArbitrageReport1DetailsResponse
                Dim intPktCount As Integer
                ' E.g. 301 rows gives Ceiling(2.0067) = 3 packets: 150, 150 and 1 row.
                intPktCount = Math.Ceiling(dtData.Rows.Count / 150)
                ' Upper bound 149 gives 150 slots, matching the i Mod 150 index below.
                ReDim stsummData.stArbRep1BaseData(149)

                For i As Integer = 0 To dtData.Rows.Count - 1
                    Dim idx As Integer = i Mod 150
                    stsummData.stArbRep1BaseData(idx).ClientCode = dtData.Rows(i)("DealerID")
                    stsummData.stArbRep1BaseData(idx).ScripName = dtData.Rows(i)("ScripName")
                    stsummData.stArbRep1BaseData(idx).SymbolSeries = dtData.Rows(i)("SymbolSeries")
                    stsummData.stArbRep1BaseData(idx).Exchange = dtData.Rows(i)("ExchType")
                    stsummData.stArbRep1BaseData(idx).BOD = dtData.Rows(i)("BOD")
                    stsummData.stArbRep1BaseData(idx).Rate = Conv2Sng(dtData.Rows(i)("RATE"))
                    stsummData.stArbRep1BaseData(idx).BuyQty = dtData.Rows(i)("BuyQty")
                    stsummData.stArbRep1BaseData(idx).BuyAvgRate = CSng(dtData.Rows(i)("BuyAvgrate"))
                    stsummData.stArbRep1BaseData(idx).SellQty = dtData.Rows(i)("SellQty")
                    stsummData.stArbRep1BaseData(idx).SellAvgRate = CSng(dtData.Rows(i)("SellAvgRate"))
                    stsummData.stArbRep1BaseData(idx).NetValue = CSng(dtData.Rows(i)("NetPosition"))
                    stsummData.stArbRep1BaseData(idx).LastRate = CSng(dtData.Rows(i)("LTP"))
                    stsummData.stArbRep1BaseData(idx).Booked = CSng(dtData.Rows(i)("Booked"))
                    stsummData.stArbRep1BaseData(idx).M2M = CSng(dtData.Rows(i)("M2M"))
                    stsummData.stArbRep1BaseData(idx).BkdM2M = CSng(dtData.Rows(i)("BkdM2M"))
                    stsummData.stArbRep1BaseData(idx).SPANMgn = CLng(CDbl(dtData.Rows(i)("SpanMgn")) * 100)
                    stsummData.stArbRep1BaseData(idx).MKTLOT = dtData.Rows(i)("MKTLOT")
                    ' GND and PDE are scaled to hundredths, e.g. 12.5 becomes 1250, before being
                    ' stored in the struct field.
                    stsummData.stArbRep1BaseData(idx).GND = CDbl(dtData.Rows(i)("GND")) * 100
                    stsummData.stArbRep1BaseData(idx).PDE = CDbl(dtData.Rows(i)("PDE")) * 100
                    stsummData.stArbRep1BaseData(idx).ExpMgn = CLng(CDbl(dtData.Rows(i)("ExpMgn")) * 100)

                    ' As in the summary handler, only full packets with rows still to come are
                    ' sent here; the last full or partial packet goes out after the loop.
                    If (i + 1) Mod 150 = 0 Then
                        If i <> dtData.Rows.Count - 1 Then
                            intPktCount = intPktCount - 1
                            stsummData.Pktcount = intPktCount
                            SendData2Clients(stsummData, MessageCodes.GetCommArbitrageReportI_Detail_Response, SocketID)
                            ReDim stsummData.stArbRep1BaseData(149)
                        End If
                    End If
                Next
                ' The final packet always gets 0 here, including the single empty packet sent for
                ' a table with no rows.
                intPktCount = Math.Max(intPktCount - 1, 0)
                stsummData.Pktcount = intPktCount
                SendData2Clients(stsummData, MessageCodes.GetCommArbitrageReportI_Detail_Response, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends branch-wise commodity totals in packets of 60 rows, keeping the countdown in the
    ''' struct's own PktCount field.
    ''' </summary>
    Public Sub ProcessCommBrWiseSummaryRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim dtdetailsData As DataTable
            Dim oReq As New ClientPosnRequest
            Dim oFuncResp As FuncResponse

            ' The request is assigned straight from Bytes2Struct without an explicit cast, which
            ' depends on implicit narrowing being allowed.
            oReq = Bytes2Struct(Bytes2Process, oReq.GetType)

            dtdetailsData = New DataTable
            oFuncResp = g_oBusLogic.GetCommBranchWiseSummary(oReq)

            If oFuncResp.bStatus = True Then
                Dim dtData As New DataTable
                dtData = oFuncResp.oRetObject
                Dim stsummData As New stClSummaryDataResponse
                ReDim stsummData.stSummData(59)
                ' E.g. 130 rows gives 3 packets: 60, 60 and 10 rows, sent with PktCount 2, 1 and
                ' 0.
                stsummData.PktCount = Math.Ceiling(dtData.Rows.Count / 60)

                For i As Integer = 0 To dtData.Rows.Count - 1
                    Dim idx As Integer = i Mod 60
                    stsummData.stSummData(idx).BranchID = dtData.Rows(i)("BranchId").ToString.Trim()
                    ' For branch rows the branch name goes into the ClientName field of the shared
                    ' summary struct.
                    stsummData.stSummData(idx).ClientName = dtData.Rows(i)("BranchName").ToString.Trim()
                    ' Money fields are sent in hundredths, e.g. a BuyValue of 1500.25 becomes
                    ' 150025.
                    stsummData.stSummData(idx).BuyValue = CDbl(dtData.Rows(i)("BuyValue")) * 100
                    stsummData.stSummData(idx).SellValue = CDbl(dtData.Rows(i)("SellValue")) * 100
                    stsummData.stSummData(idx).LedgerBal = CDbl(dtData.Rows(i)("LedgerBal")) * 100
                    stsummData.stSummData(idx).ProfitLoss = CDbl(dtData.Rows(i)("ProfitLoss")) * 100
                    stsummData.stSummData(idx).NetTurnOver = CDbl(dtData.Rows(i)("NetAmt")) * 100
                    stsummData.stSummData(idx).TotalTurnOver = CDbl(dtData.Rows(i)("TurnOver")) * 100
                    stsummData.stSummData(idx).NetLedger = CDbl(dtData.Rows(i)("NetLedger")) * 100
                    stsummData.stSummData(idx).TotalClients = dtData.Rows(i)("NoOfClients")
                    ' Margin columns are optional; when a column is absent, its field keeps the
                    ' default from the last ReDim.
                    If dtData.Columns.IndexOf("SpanMgn") <> -1 Then
                        stsummData.stSummData(idx).SPAN = CDbl(dtData.Rows(i)("SpanMgn")) * 100
                    End If
                    If dtData.Columns.IndexOf("OtherMgn") <> -1 Then
                        stsummData.stSummData(idx).OtherMgn = CDbl(dtData.Rows(i)("OtherMgn")) * 100
                    End If
                    If dtData.Columns.IndexOf("TotalMgn") <> -1 Then
                        stsummData.stSummData(idx).TotalMgn = CDbl(dtData.Rows(i)("TotalMgn")) * 100
                    End If
                    ' A full packet is sent here only if rows remain, so a table whose size is a
                    ' multiple of 60 still ends with the send after the loop.
                    If ((i + 1) Mod 60 = 0) Then
                        If i <> dtData.Rows.Count - 1 Then
                            stsummData.PktCount = stsummData.PktCount - 1
                            SendData2Clients(stsummData, MessageCodes.GetCommBrWiseSummary_Response, SocketID)
                            ReDim stsummData.stSummData(59)
                        End If
                    End If
                Next
                ' The last packet is marked with 0 directly. An empty table still yields one
                ' packet whose 60 slots are all defaults.
                stsummData.PktCount = 0
                SendData2Clients(stsummData, MessageCodes.GetCommBrWiseSummary_Response, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' A fixed text is sent here instead of oFuncResp.Msg, because oFuncResp is not
            ' assigned until the business call returns.
            SendErrorMsg(SocketID, "Unable to Commodity Process Branch Wise Summary Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the client-level rows behind the branch summary in packets of 60, using the same
    ''' struct and countdown as the branch summary.
    ''' </summary>
    Public Sub ProcesscommBrWiseSummaryDetailsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim dtdetailsData As DataTable
            Dim oReq As New stDealerIDRequest
            Dim oFuncResp As FuncResponse

            oReq = Bytes2Struct(Bytes2Process, oReq.GetType)

            dtdetailsData = New DataTable
            oFuncResp = g_oBusLogic.GetCommBranchWiseSummaryDetails(oReq)

            If oFuncResp.bStatus = True Then
                Dim dtData As New DataTable
                dtData = oFuncResp.oRetObject
                Dim stsummData As New stClSummaryDataResponse
                ReDim stsummData.stSummData(59)
                ' Same packet arithmetic as the branch summary, e.g. 61 rows gives 2 packets of 60
                ' and 1 row.
                stsummData.PktCount = Math.Ceiling(dtData.Rows.Count / 60)

                For i As Integer = 0 To dtData.Rows.Count - 1
                    Dim idx As Integer = i Mod 60
                    stsummData.stSummData(idx).BranchID = dtData.Rows(i)("BranchId").ToString.Trim()
                    ' Unlike the branch summary, each row here also carries the client code,
                    ' client name and branch name.
                    stsummData.stSummData(idx).ClientCode = dtData.Rows(i)("ClientCode").ToString.Trim()
                    stsummData.stSummData(idx).ClientName = dtData.Rows(i)("ClientName").ToString.Trim()
                    stsummData.stSummData(idx).BranchName = dtData.Rows(i)("BranchName").ToString.Trim()
                    stsummData.stSummData(idx).BuyValue = CDbl(dtData.Rows(i)("BuyValue")) * 100
                    stsummData.stSummData(idx).SellValue = CDbl(dtData.Rows(i)("SellValue")) * 100
                    stsummData.stSummData(idx).LedgerBal = CDbl(dtData.Rows(i)("LedgerBal")) * 100
                    ' Holding is copied only by this detail handler, also scaled to hundredths.
                    stsummData.stSummData(idx).Holding = CDbl(dtData.Rows(i)("Holding")) * 100
                    stsummData.stSummData(idx).ProfitLoss = CDbl(dtData.Rows(i)("ProfitLoss")) * 100
                    stsummData.stSummData(idx).NetTurnOver = CDbl(dtData.Rows(i)("NetAmt")) * 100
                    stsummData.stSummData(idx).TotalTurnOver = CDbl(dtData.Rows(i)("TurnOver")) * 100
                    stsummData.stSummData(idx).NetLedger = CDbl(dtData.Rows(i)("NetLedger")) * 100
                    If dtData.Columns.IndexOf("SpanMgn") <> -1 Then
                        stsummData.stSummData(idx).SPAN = CDbl(dtData.Rows(i)("SpanMgn")) * 100
                    End If
                    If dtData.Columns.IndexOf("OtherMgn") <> -1 Then
                        stsummData.stSummData(idx).OtherMgn = CDbl(dtData.Rows(i)("OtherMgn")) * 100
                    End If
                    If dtData.Columns.IndexOf("TotalMgn") <> -1 Then
                        stsummData.stSummData(idx).TotalMgn = CDbl(dtData.Rows(i)("TotalMgn")) * 100
                    End If
                    If ((i + 1) Mod 60 = 0) Then
                        If i <> dtData.Rows.Count - 1 Then
                            stsummData.PktCount = stsummData.PktCount - 1
                            SendData2Clients(stsummData, MessageCodes.GetCommBrWiseSummaryDetail_Response, SocketID)
                            ReDim stsummData.stSummData(59)
                        End If
                    End If
                Next
                ' The final packet is marked 0 whether it holds a partial batch, a full last batch
                ' or, for an empty table, no rows.
                stsummData.PktCount = 0
                SendData2Clients(stsummData, MessageCodes.GetCommBrWiseSummaryDetail_Response, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' A fixed text is used because oFuncResp may not be assigned when the exception
            ' happens.
            SendErrorMsg(SocketID, "Unable to Process Commodity Branch Wise Summary Detail  Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends a client's combined commodity positions in packets of 100 rows. The segment argument
    ''' picks both the data queried and the response message code.
    ''' </summary>
    Public Sub ProcessCombinedClientPositionRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal Msgcd As MessageCodes)
        Dim oReq As New ClientPosnRequest
        Dim oFuncResp As New FuncResponse
        Try
            oReq = DirectCast(Bytes2Struct(Bytes2Process, oReq.GetType), ClientPosnRequest)
            ' The caller's segment replaces whatever segment came in the request bytes.
            oReq.Segment = segment.Trim
            oFuncResp = g_oBusLogic.GetCombineClientPositionData(oReq)
            UpdateGrid(SocketID, "MCX NCDEX BOD Posn Req For " + oReq.ClientCode.Trim, "", "", "")

            If oFuncResp.bStatus = True Then

                ' For this call the business layer returns an stClientDetails, holding the
                ' position rows and the ledger balance.
                Dim objDtStMCX As stClientDetails = DirectCast(oFuncResp.oRetObject, stClientDetails)
                Dim Flag As Boolean = False
                Dim rsspn As New stMCXClientPosnResponse
                Dim totalCount As Integer
                ' Packet count, e.g. 250 rows gives 3, 100 rows gives 1, and 0 rows gives 0.
                totalCount = Math.Ceiling(objDtStMCX.dtClientData.Rows.Count / 100)
                rsspn.PktCount = totalCount
                ReDim rsspn.stMCXBaseData(99)
                Dim mtmDetails As DataTable
                ' rsspn is reused for every packet, so each packet carries this same ledger
                ' balance.
                rsspn.LedgerBal = objDtStMCX.LedgerBal
                mtmDetails = objDtStMCX.dtClientData

                ' stCnt is the next free slot in the current packet, from 0 to 99.
                Dim stCnt As Integer = 0
                For t As Integer = 0 To mtmDetails.Rows.Count - 1
                    ' When stCnt is 99, the current row fills the last slot and the packet is sent
                    ' right away. For exactly 100 rows this first packet goes out with PktCount 0.
                    If stCnt = 99 Then
                        Flag = False
                        totalCount = totalCount - 1
                        rsspn.PktCount = totalCount
                        ' The row is written into slot 99 before sending, so the packet sent holds
                        ' 100 rows.
                        ConvertDtSttoStruMCX(rsspn, mtmDetails.Rows(t), stCnt, False)
                        ' Only the five listed segments have a response code; for any other
                        ' segment the packet is built but not sent.
                        If segment.Trim = "MCXNCDEX" Then
                            SendData2Clients(rsspn, MessageCodes.COMMClientPosn_Response, SocketID)
                        ElseIf segment.Trim = "MNX" Then
                            SendData2Clients(rsspn, MessageCodes.MNXClientPosn_Response, SocketID)
                        ElseIf segment.Trim = "CommCT" Then
                            SendData2Clients(rsspn, MessageCodes.CommCTClientPosn_Response, SocketID)
                        ElseIf segment.Trim = "CommST" Then
                            SendData2Clients(rsspn, MessageCodes.CommSTClientPosn_Response, SocketID)
                        ElseIf segment.Trim = "AllC" Then
                            SendData2Clients(rsspn, MessageCodes.AllCClientPosn_Response, SocketID)
                        End If
                        ' Clearing the array and resetting stCnt starts the next packet empty,
                        ' with no leftover rows.
                        ReDim rsspn.stMCXBaseData(99)
                        stCnt = 0

                    Else
                        ' Flag marks that at least one row is sitting in a packet not yet sent.
                        Flag = True
                        ConvertDtSttoStruMCX(rsspn, mtmDetails.Rows(t), stCnt, False)
                        stCnt = stCnt + 1
                    End If
                Next

                ' The final partial packet is sent only if rows are pending. With 250 rows it
                ' holds 50 rows with PktCount 0; a row count that is a multiple of 100, or zero,
                ' sends nothing here, and an empty table sends no packet at all.
                If Flag = True Then
                    totalCount = totalCount - 1
                    rsspn.PktCount = totalCount
                    If segment.Trim = "MCXNCDEX" Then
                        SendData2Clients(rsspn, MessageCodes.COMMClientPosn_Response, SocketID)
                    ElseIf segment.Trim = "MNX" Then
                        SendData2Clients(rsspn, MessageCodes.MNXClientPosn_Response, SocketID)
                    ElseIf segment.Trim = "AllC" Then
                        SendData2Clients(rsspn, MessageCodes.AllCClientPosn_Response, SocketID)
                    ElseIf segment.Trim = "CommCT" Then
                        SendData2Clients(rsspn, MessageCodes.CommCTClientPosn_Response, SocketID)
                    ElseIf segment.Trim = "CommST" Then
                        SendData2Clients(rsspn, MessageCodes.CommSTClientPosn_Response, SocketID)
                    End If
                End If

            Else
                SendErrorMsg(SocketID, oFuncResp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' The error text always says MCXNCDEX, whichever segment was asked for.
            Dim strExch As String = ""
            strExch = "MCXNCDEX"
            SendErrorMsg(SocketID, "Unable to Process " + strExch + " Client Position With BOD Request", Msgcd)
        End Try
    End Sub

End Module
