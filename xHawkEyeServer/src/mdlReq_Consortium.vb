' Builds and sends the responses to consortium report requests, each sent as a series of
' fixed-size packets. ProcessBytesResConsortium picks a handler by message code. Each handler
' decodes the request bytes with Bytes2Struct, gets a DataTable from g_oBusLogic, copies its rows
' into a preallocated array of structures and sends that array with SendData2Clients each time it
' fills. Pktcount counts down as packets go out, and the last packet always carries 0. Failures
' are logged with ErrorLog and reported to the same socket through SendErrorMsg, tagged with the
' request's message code.
Imports ClassLibrary
Imports xHawkEyeStructures
Imports ClientServer
Module mdlReq_Consortium

    ''' <summary>
    ''' Returns False only when Msgcd matches none of the cases. When a handler runs, the result is
    ''' True even if that handler fails, because each handler catches its own exceptions and reports
    ''' them to the client.
    ''' </summary>
    Public Function ProcessBytesResConsortium(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes) As Boolean
        ' Starts as True, so an exception caught below still returns True; only the Case Else
        ' branch clears it.
        Dim bReturn As Boolean = True
        Try
            Select Case Msgcd
                Case mdlStructures.MessageCodes.ConsortiumMarginReport
                    ProcessCONMarginRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ConsortiumConsolidateReport
                    ProcessCONConsolidateRequest(BytesRes, SocketID, Msgcd)
                ' The new consolidated code shares the older handler, which checks Msgcd to decide
                ' which code to send back.
                Case mdlStructures.MessageCodes.ConsoritumConsolidatedReportNEW
                    ProcessCONConsolidateRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ConsortiumDetailReport
                    ProcessCONDetailDataRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ConsortiumOverAllCashSummary
                    ProcessCONOverAllCashSummaryRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ApprovedUnapproved
                    ProcessApprovedUnapprovedRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ApprovedUnapprovedPosn
                    ProcessApprovedUnapprovedPosnRequest(BytesRes, SocketID, Msgcd)
                ' An unknown code sends nothing to the client; the caller learns of it only
                ' through the False result.
                Case Else
                    bReturn = False
            End Select

        Catch ex As Exception
            ' Reached only if a handler lets an exception escape. Handlers normally report their
            ' own errors, so the client may not get a second message from here.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Error to Process 'ProcessBytesResConsortium'", Msgcd)
        End Try
        Return bReturn

    End Function
    ''' <summary>
    ''' Sends the consortium margin report as packets of up to 150 stConFNOData rows. Money and
    ''' percentage columns are multiplied by 100 before they are stored. Every numeric column read
    ''' through CDbl must be non-null: CDbl on DBNull throws InvalidCastException. That jumps to the
    ''' catch block and stops sending partway through the report.
    ''' </summary>
    Public Sub ProcessCONMarginRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Dim objFuncResponse As New mdlStructure.FuncResponse
        Try
            Dim tempCMMPosnRequest As New mdlStructures.ClientPosnRequest
            tempCMMPosnRequest = Bytes2Struct(Bytes2Process, tempCMMPosnRequest.GetType)


            ' The request structure goes to the business layer unchanged; any filtering by client
            ' or branch happens there.
            objFuncResponse = g_oBusLogic.GetConsortiumMarginReport(tempCMMPosnRequest)
            If objFuncResponse.bStatus = True Then
                Dim dt As New DataTable
                dt = objFuncResponse.oRetObject
                Dim CMMResponse As New mdlStructures.stConFNOResponse

                ' Upper bound 149 gives 150 slots, which matches the Mod 150 batching below.
                CMMResponse.ConFNOData = New mdlStructures.stConFNOData(149) {}
                ' Total packet count, which counts down as packets are sent. With 320 rows,
                ' Ceiling(320/150) = 3; packets then go out with 2, 1 and finally 0. With no rows
                ' the value is 0 and the loop is skipped, so one packet of default entries is sent
                ' with Pktcount 0. If dt is Nothing, reading Rows throws and the catch block
                ' reports the error.
                CMMResponse.Pktcount = Math.Ceiling(dt.Rows.Count / 150)

                For iCtr As Integer = 0 To dt.Rows.Count - 1
                    ' Slot inside the current packet: row 0 goes to slot 0, row 150 to slot 0 of
                    ' the second packet, and row 319 to slot 19 of the third.
                    Dim i As Integer = iCtr Mod 150


                    With CMMResponse.ConFNOData(i)
                        .ClientCode = dt.Rows(iCtr)("ClientCode").ToString.Trim
                        .BranchName = dt.Rows(iCtr)("BranchName").ToString.Trim
                        .ID = dt.Rows(iCtr)("ID")
                        ' Scaling by 100 keeps two decimal places in the packet; for example, a
                        ' ledger balance of 1523.45 becomes 152345. The client has to divide by
                        ' 100 again.
                        .FNOLedBal = CDbl(dt.Rows(iCtr)("LedBalFNO")) * 100
                        .UpdatedLedBal = CDbl(dt.Rows(iCtr)("UpdatedLedBal")) * 100
                        .Collateral = CDbl(dt.Rows(iCtr)("CollateralAHC")) * 100
                        .DPHolding = CDbl(dt.Rows(iCtr)("DPHolding")) * 100
                        .CashM2M = CDbl(dt.Rows(iCtr)("CashM2M")) * 100
                        .FNOM2M = CDbl(dt.Rows(iCtr)("FNOM2M")) * 100
                        .MCXM2M = CDbl(dt.Rows(iCtr)("MCXM2M")) * 100
                        .CurrencyM2M = CDbl(dt.Rows(iCtr)("CurrencyM2M")) * 100
                        .OptBuyPrem = CDbl(dt.Rows(iCtr)("OptBuyPrem")) * 100
                        .OptSellPrem = CDbl(dt.Rows(iCtr)("OptSellPrem")) * 100
                        .TotalOptBSPrem = CDbl(dt.Rows(iCtr)("TotalOptBSPrem")) * 100
                        .OptionValue = CDbl(dt.Rows(iCtr)("OptionValue")) * 100
                        .PrevFNOMgn = CDbl(dt.Rows(iCtr)("PrevFNOMgn")) * 100
                        .PrevMCXMgn = CDbl(dt.Rows(iCtr)("PrevMCXMgn")) * 100
                        .PrevCurrencyMgn = CDbl(dt.Rows(iCtr)("PrevCurrencyMgn")) * 100
                        .TodaysFNOMgn = CDbl(dt.Rows(iCtr)("TodaysFNOMgn")) * 100
                        .TodaysMCXMgn = CDbl(dt.Rows(iCtr)("TodaysMCXMgn")) * 100
                        .TodaysCurrencyMgn = CDbl(dt.Rows(iCtr)("TodaysCurrencyMgn")) * 100
                        .TotalFNOMgn = CDbl(dt.Rows(iCtr)("TotalFNOMgn")) * 100
                        .TotalMCXMgn = CDbl(dt.Rows(iCtr)("TotalMCXMgn")) * 100
                        .TotalCurrencyMgn = CDbl(dt.Rows(iCtr)("TotalCurrencyMgn")) * 100
                        .TotalSPANMgn = CDbl(dt.Rows(iCtr)("TotalSPANMgn")) * 100
                        .TotalExpMgn = CDbl(dt.Rows(iCtr)("TotalExpMgn")) * 100
                        .TotalMargin = CDbl(dt.Rows(iCtr)("TotalMargin")) * 100
                        ' Percentages are scaled as well, so 12.5 percent is sent as 1250.
                        .M2MPercent = CDbl(dt.Rows(iCtr)("M2MPerc")) * 100
                        .FNOShortage = CDbl(dt.Rows(iCtr)("FNOShortage")) * 100
                        .FNOShortagePerc = CDbl(dt.Rows(iCtr)("FNOShortagePerc")) * 100

                        ' A blank or null POA becomes 0. Assigning an empty string straight to the
                        ' field would fail on conversion.
                        If dt.Rows(iCtr)("POA").ToString.Trim = "" Then
                            .POA = 0
                        Else
                            .POA = dt.Rows(iCtr)("POA")
                        End If

                        ' fnobuy and fnosell are optional columns. When they are absent, the
                        ' fields keep their default value rather than raising an error.
                        If dt.Columns.IndexOf("fnobuy") <> -1 Then
                            .fnobuy = CType(dt.Rows(iCtr)("fnobuy"), Long)
                        End If
                        If dt.Columns.IndexOf("fnosell") <> -1 Then
                            .fnosell = CType(dt.Rows(iCtr)("fnosell"), Long)
                        End If
                        .Remarks = dt.Rows(iCtr)("Remarks").ToString.Trim
                    End With
                    ' Sends a packet once a batch of 150 fills, except when that row is the
                    ' table's last row. The last batch is always sent after the loop with Pktcount
                    ' 0, so a table of exactly 300 rows sends one packet with 1 and a final one
                    ' with 0, never an extra empty packet.
                    If ((iCtr + 1) Mod 150 = 0) Then
                        If Not (iCtr = dt.Rows.Count() - 1) Then
                            ' Decremented before the send, so the first full packet already
                            ' carries the number of packets still to come after it.
                            CMMResponse.Pktcount = CMMResponse.Pktcount - 1
                            SendData2Clients(CMMResponse, mdlStructures.MessageCodes.ConsortiumMarginReport, SocketID)
                            ' A fresh array for the next batch. Without it, a partial final batch
                            ' would keep the previous batch's rows in its unused slots.
                            CMMResponse.ConFNOData = New mdlStructures.stConFNOData(149) {}
                        End If
                    End If
                Next
                ' Pktcount 0 marks the last packet. It holds the remaining rows, with default
                ' entries after them.
                CMMResponse.Pktcount = 0
                SendData2Clients(CMMResponse, mdlStructures.MessageCodes.ConsortiumMarginReport, SocketID)

            Else

                ' A business-layer failure passes its own message to the client, and no data
                ' packets are sent.
                SendErrorMsg(SocketID, objFuncResponse.Msg, Msgcd)

                Exit Sub
            End If
        Catch ex As Exception
            ' The client gets whatever message objFuncResponse held when the exception happened.
            ' For a failure during row copying, that is the message from the successful business
            ' call rather than a description of the exception.
            ErrorLog(ex)
            SendErrorMsg(SocketID, objFuncResponse.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Consolidated report handler shared by two message codes, using packets of 100
    ''' stCONConsolidateData rows. The batching works like the margin report, and every packet is
    ''' sent back under the same code the request arrived with.
    ''' </summary>
    Public Sub ProcessCONConsolidateRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Dim objFuncResponse As New mdlStructure.FuncResponse

        Try
            Dim tempConsolPosnRequest As New mdlStructures.ClientPosnRequest
            tempConsolPosnRequest = Bytes2Struct(Bytes2Process, tempConsolPosnRequest.GetType)


            objFuncResponse = g_oBusLogic.GetConsortiumConsolidateReport(tempConsolPosnRequest)
            If objFuncResponse.bStatus = True Then
                Dim dt As New DataTable
                dt = objFuncResponse.oRetObject
                ' Unlike the other handlers, a missing or empty table produces an error message
                ' instead of a single empty packet.
                If Not (IsNothing(dt) OrElse dt.Rows.Count <= 0) Then
                    Dim ConsolResponse As New mdlStructures.stCONConsolidateResponse
                    ConsolResponse.CONFNOData = New mdlStructures.stCONConsolidateData(99) {}
                    ' For example, 250 rows give Ceiling(250/100) = 3. Packets then go out with 2
                    ' after row index 99, 1 after index 199, and 0 for the last 50 rows.
                    ConsolResponse.Pktcount = Math.Ceiling(dt.Rows.Count / 100)


                    For iCtr As Integer = 0 To dt.Rows.Count - 1
                        Dim i As Integer = iCtr Mod 100

                        With ConsolResponse.CONFNOData(i)
                            .ClientCode = dt.Rows(iCtr)("ClientCode").ToString.Trim
                            .BranchID = dt.Rows(iCtr)("BranchID").ToString.Trim
                            .ClientType = dt.Rows(iCtr)("ClientType").ToString.Trim
                            ' POA is assigned as it stands, without the blank check used in the
                            ' margin report, so a value that cannot convert to the field's type
                            ' raises an error and goes to the catch block.
                            .POA = dt.Rows(iCtr)("POA")
                            .BODLedBal = CDbl(dt.Rows(iCtr)("BODLedger")) * 100
                            .UpdatedLedBal = CDbl(dt.Rows(iCtr)("UpdatedLedger")) * 100
                            .Collateral = CDbl(dt.Rows(iCtr)("Collateral")) * 100
                            .CollateralAHC = CDbl(dt.Rows(iCtr)("CollateralAHC")) * 100
                            .ShortSell = CDbl(dt.Rows(iCtr)("ShortSell")) * 100
                            .TotalMgn = CDbl(dt.Rows(iCtr)("TotalMgn")) * 100
                            .CoverPerC = CDbl(dt.Rows(iCtr)("CoverPerC")) * 100
                            .MgnShortFall = CDbl(dt.Rows(iCtr)("MgnShortFall")) * 100
                            .MarginUtilPerc = CDbl(dt.Rows(iCtr)("MarginUtilPerc")) * 100
                            .DPHoldingAHC = CDbl(dt.Rows(iCtr)("DPHoldingAHC")) * 100
                            .ZCat = CDbl(dt.Rows(iCtr)("ZCat")) * 100
                            .PrevDayMargin = CDbl(dt.Rows(iCtr)("PrevDayMargin")) * 100
                            .ChequesRecd = CDbl(dt.Rows(iCtr)("ChequesRecd")) * 100
                            .FNOMargin = CDbl(dt.Rows(iCtr)("FNOMargin")) * 100
                            .MCXMargin = CDbl(dt.Rows(iCtr)("MCXMargin")) * 100
                            .CurrencyMargin = CDbl(dt.Rows(iCtr)("CurrencyMargin")) * 100
                            .OptBuyPrem = CDbl(dt.Rows(iCtr)("OptBuyPrem")) * 100
                            .OptSellPrem = CDbl(dt.Rows(iCtr)("OptSellPrem")) * 100
                            .OptionValue = CDbl(dt.Rows(iCtr)("OptionValue")) * 100
                            .CashM2M = CDbl(dt.Rows(iCtr)("CashM2M")) * 100
                            .FNOM2M = CDbl(dt.Rows(iCtr)("FNOM2M")) * 100
                            .MCXM2M = CDbl(dt.Rows(iCtr)("MCXM2M")) * 100
                            .CurrencyM2M = CDbl(dt.Rows(iCtr)("CurrencyM2M")) * 100
                            .OptionDrCr = CDbl(dt.Rows(iCtr)("OptionDrCr")) * 100
                            .Remarks = dt.Rows(iCtr)("Remarks").ToString.Trim
                            .ProfitLoss = CDbl(dt.Rows(iCtr)("ProfitLoss")) * 100
                        End With

                        If ((iCtr + 1) Mod 100 = 0) Then
                            If Not (iCtr = dt.Rows.Count() - 1) Then
                                ConsolResponse.Pktcount = ConsolResponse.Pktcount - 1

                                ' Echoes the code the request came in with, so a client using
                                ' either code gets its replies under that code.
                                If Msgcd = mdlStructures.MessageCodes.ConsortiumConsolidateReport Then
                                    SendData2Clients(ConsolResponse, mdlStructures.MessageCodes.ConsortiumConsolidateReport, SocketID)
                                Else
                                    SendData2Clients(ConsolResponse, mdlStructures.MessageCodes.ConsoritumConsolidatedReportNEW, SocketID)
                                End If

                                ConsolResponse.CONFNOData = New mdlStructures.stCONConsolidateData(99) {}
                            End If
                        End If
                    Next
                    ' Final packet, which holds the remaining rows; the same code check as in the
                    ' loop applies.
                    ConsolResponse.Pktcount = 0
                    If Msgcd = mdlStructures.MessageCodes.ConsortiumConsolidateReport Then
                        SendData2Clients(ConsolResponse, mdlStructures.MessageCodes.ConsortiumConsolidateReport, SocketID)
                    Else
                        SendData2Clients(ConsolResponse, mdlStructures.MessageCodes.ConsoritumConsolidatedReportNEW, SocketID)
                    End If
                Else
                    ' Reached only when the business call succeeded but returned no rows or no
                    ' table.
                    SendErrorMsg(SocketID, " No Records found.", Msgcd)
                End If
            Else
                SendErrorMsg(SocketID, objFuncResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, objFuncResponse.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Sends the detail report as packets of up to 200 stCONM2MData rows, with the same countdown
    ''' and final-packet rule as the margin report.
    ''' </summary>
    Public Sub ProcessCONDetailDataRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Dim objFuncResponse As New mdlStructure.FuncResponse
        Try
            Dim tempCMMPosnRequest As New mdlStructures.ClientPosnRequest
            tempCMMPosnRequest = Bytes2Struct(Bytes2Process, tempCMMPosnRequest.GetType)

            objFuncResponse = g_oBusLogic.GetConsortiumDetailReportData(tempCMMPosnRequest)

            If objFuncResponse.bStatus = True Then
                Dim dt As New DataTable
                dt = objFuncResponse.oRetObject
                Dim DetailDataResponse As New mdlStructures.stCONM2MResponse
                DetailDataResponse.CM2MData = New mdlStructures.stCONM2MData(199) {}

                ' For example, 450 rows give 3 packets: 200 rows with Pktcount 2, then 200 with 1,
                ' then the last 50 with 0.
                DetailDataResponse.Pktcount = Math.Ceiling(dt.Rows.Count / 200)

                For iCtr As Integer = 0 To dt.Rows.Count - 1
                    Dim i As Integer = iCtr Mod 200

                    With DetailDataResponse.CM2MData(i)
                        .BranchID = dt.Rows(iCtr)("BranchID").ToString.Trim

                        .ClientCode = dt.Rows(iCtr)("ClientCode").ToString.Trim
                        .ClientName = dt.Rows(iCtr)("ClientName").ToString.Trim
                        .Category = dt.Rows(iCtr)("Category").ToString.Trim

                        .LedBal = CDbl(dt.Rows(iCtr)("LedBal")) * 100
                        .ChequeRecd = CDbl(dt.Rows(iCtr)("ChequeRecd")) * 100
                        ' Quantities are copied without scaling; only value columns are multiplied
                        ' by 100.
                        .CashBuyQty = dt.Rows(iCtr)("CashBuyQty")
                        .CashBuyValue = CDbl(dt.Rows(iCtr)("CashBuyValue")) * 100
                        .CashSellQty = dt.Rows(iCtr)("CashSellQty")
                        .CashSellValue = CDbl(dt.Rows(iCtr)("CashSellValue")) * 100
                        .TotalM2M = CDbl(dt.Rows(iCtr)("TotalM2M")) * 100
                        .ShortSell = CDbl(dt.Rows(iCtr)("ShortSell")) * 100
                        .FNOMargin = CDbl(dt.Rows(iCtr)("FNOMargin")) * 100
                        .MCXMargin = CDbl(dt.Rows(iCtr)("MCXMargin")) * 100
                        .CurrencyMargin = CDbl(dt.Rows(iCtr)("CurrencyMargin")) * 100
                        .OptBSPrem = CDbl(dt.Rows(iCtr)("OptBuySellPrem")) * 100
                        .TotalExposure = CDbl(dt.Rows(iCtr)("TotalExposure")) * 100
                        .RealTimeLedBal = CDbl(dt.Rows(iCtr)("RealTimeLedBal")) * 100
                        .Collateral = CDbl(dt.Rows(iCtr)("Collateral")) * 100
                        .CollateralAHC = CDbl(dt.Rows(iCtr)("CollateralAHC")) * 100
                        .DPValue = CDbl(dt.Rows(iCtr)("DPValue")) * 100
                        .DPValueAHC = CDbl(dt.Rows(iCtr)("DPValueAHC")) * 100

                        .OptionValue = CDbl(dt.Rows(iCtr)("OptionValue")) * 100
                        .POA = dt.Rows(iCtr)("POA")
                        .LiquidateValue = CDbl(dt.Rows(iCtr)("LiquidateValue")) * 100
                        .CoverPerc = CDbl(dt.Rows(iCtr)("CoverPerc")) * 100
                        .CoverPercAHC = CDbl(dt.Rows(iCtr)("CoverPercAHC")) * 100
                        .Remarks = dt.Rows(iCtr)("Remarks").ToString.Trim

                    End With

                    ' A packet is sent here only when 200 slots are full and more rows follow. The
                    ' last batch waits for the send after the loop.
                    If ((iCtr + 1) Mod 200 = 0) Then
                        If Not (iCtr = dt.Rows.Count() - 1) Then
                            DetailDataResponse.Pktcount = DetailDataResponse.Pktcount - 1
                            SendData2Clients(DetailDataResponse, mdlStructures.MessageCodes.ConsortiumDetailReport, SocketID)
                            DetailDataResponse.CM2MData = New mdlStructures.stCONM2MData(199) {}
                        End If
                    End If
                Next
                DetailDataResponse.Pktcount = 0
                SendData2Clients(DetailDataResponse, mdlStructures.MessageCodes.ConsortiumDetailReport, SocketID)
            Else
                SendErrorMsg(SocketID, objFuncResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Any exception here sends a fixed message instead of the business-layer message.
            SendErrorMsg(SocketID, "Unable to Process Detail Report Request", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the overall cash summary as packets of up to 200 stCONCashSummaryData rows, with the
    ''' same batching as the detail report.
    ''' </summary>
    Public Sub ProcessCONOverAllCashSummaryRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim objFuncResponse As New mdlStructure.FuncResponse
        Try
            Dim OverAllSummRequest As New mdlStructures.ClientPosnRequest
            OverAllSummRequest = Bytes2Struct(Bytes2Process, OverAllSummRequest.GetType)

            objFuncResponse = g_oBusLogic.GetCONOverAllCashSummary(OverAllSummRequest)

            If objFuncResponse.bStatus = True Then
                Dim dt As New DataTable
                dt = objFuncResponse.oRetObject
                Dim OverAllSummResponse As New mdlStructures.stCONCashSummaryResponse
                OverAllSummResponse.stSummData = New mdlStructures.stCONCashSummaryData(199) {}

                OverAllSummResponse.PktCount = Math.Ceiling(dt.Rows.Count / 200)

                For iCtr As Integer = 0 To dt.Rows.Count - 1
                    Dim i As Integer = iCtr Mod 200

                    With OverAllSummResponse.stSummData(i)
                        .BranchID = dt.Rows(iCtr)("BranchId").ToString.Trim
                        .ClientCode = dt.Rows(iCtr)("ClientCode").ToString.Trim
                        .ClientName = dt.Rows(iCtr)("ClientName").ToString.Trim
                        .LedgerBal = CDbl(dt.Rows(iCtr)("LedBal")) * 100
                        .Collateral = CDbl(dt.Rows(iCtr)("Collateral")) * 100
                        ' BODValue is filled from the DPholding column, not from a column with a
                        ' matching name.
                        .BODValue = CDbl(dt.Rows(iCtr)("DPholding")) * 100
                        .BuyValue = CDbl(dt.Rows(iCtr)("BuyValue")) * 100
                        .SellValue = CDbl(dt.Rows(iCtr)("SellValue")) * 100
                        .NetValue = CDbl(dt.Rows(iCtr)("NetValue")) * 100
                        .TurnOver = CDbl(dt.Rows(iCtr)("TurnOver")) * 100
                        .BkdM2M = CDbl(dt.Rows(iCtr)("BkdM2M")) * 100
                        .NetLedBal = CDbl(dt.Rows(iCtr)("NetledBal")) * 100
                        .POA = dt.Rows(iCtr)("POA")
                        .Remarks = dt.Rows(iCtr)("Remarks").ToString.Trim
                    End With
                    ' Sends a full packet only if rows remain after it; the final packet is sent
                    ' after the loop with PktCount 0.
                    If ((iCtr + 1) Mod 200 = 0) Then
                        If Not (iCtr = dt.Rows.Count() - 1) Then
                            OverAllSummResponse.PktCount = OverAllSummResponse.PktCount - 1
                            SendData2Clients(OverAllSummResponse, mdlStructures.MessageCodes.ConsortiumOverAllCashSummary, SocketID)
                            OverAllSummResponse.stSummData = New mdlStructures.stCONCashSummaryData(199) {}
                        End If
                    End If
                Next
                OverAllSummResponse.PktCount = 0
                SendData2Clients(OverAllSummResponse, mdlStructures.MessageCodes.ConsortiumOverAllCashSummary, SocketID)
            Else
                SendErrorMsg(SocketID, objFuncResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Exceptions send a fixed message to the client, not objFuncResponse.Msg.
            SendErrorMsg(SocketID, "Unable to Over All Cash Summary Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Sends approved and unapproved stock figures using the margin report's stConFNOResponse
    ''' layout, 150 rows per packet. Values go into fields named after margin items, for example
    ''' approved stock value into Collateral. The client must interpret the fields by the
    ''' ApprovedUnapproved message code.
    ''' </summary>
    Public Sub ProcessApprovedUnapprovedRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal msgcd As mdlStructures.MessageCodes)
        Dim objFuncResponse As New mdlStructure.FuncResponse

        Try
            Dim tempCMMPosnRequest As New mdlStructures.ClientPosnRequest
            tempCMMPosnRequest = Bytes2Struct(Bytes2Process, tempCMMPosnRequest.GetType)


            objFuncResponse = g_oBusLogic.GetApprovedUnapproved(tempCMMPosnRequest)
            If objFuncResponse.bStatus = True Then
                Dim dt As New DataTable
                dt = objFuncResponse.oRetObject
                Dim CMMResponse As New mdlStructures.stConFNOResponse

                CMMResponse.ConFNOData = New mdlStructures.stConFNOData(149) {}
                CMMResponse.Pktcount = Math.Ceiling(dt.Rows.Count / 150)

                For iCtr As Integer = 0 To dt.Rows.Count - 1
                    Dim i As Integer = iCtr Mod 150


                    With CMMResponse.ConFNOData(i)
                        .ClientCode = dt.Rows(iCtr)("ClientCode").ToString.Trim

                        ' These values are copied without the factor of 100 used in the margin
                        ' report, even though they share the same structure.
                        .FNOLedBal = (dt.Rows(iCtr)("BodLedbal"))
                        .UpdatedLedBal = (dt.Rows(iCtr)("UpdatedLedBal"))
                        .Collateral = (dt.Rows(iCtr)("ApprovedStockVal"))
                        .DPHolding = (dt.Rows(iCtr)("NonApprovedstockVal"))
                        .CashM2M = (dt.Rows(iCtr)("TodayApprovedBuy"))
                        .FNOM2M = (dt.Rows(iCtr)("TodayNonApprovedBuy"))
                        .MCXM2M = (dt.Rows(iCtr)("TodayApprovedSell"))
                        .CurrencyM2M = (dt.Rows(iCtr)("TodayNonApprovedsell"))
                    End With
                    ' Same countdown batching as the margin report: a full packet is sent only if
                    ' more rows follow, and the last one goes out after the loop with 0.
                    If ((iCtr + 1) Mod 150 = 0) Then
                        If Not (iCtr = dt.Rows.Count() - 1) Then
                            CMMResponse.Pktcount = CMMResponse.Pktcount - 1
                            SendData2Clients(CMMResponse, mdlStructures.MessageCodes.ApprovedUnapproved, SocketID)
                            CMMResponse.ConFNOData = New mdlStructures.stConFNOData(149) {}
                        End If
                    End If
                Next
                CMMResponse.Pktcount = 0
                SendData2Clients(CMMResponse, mdlStructures.MessageCodes.ApprovedUnapproved, SocketID)
            Else
                SendErrorMsg(SocketID, objFuncResponse.Msg, msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' The reported message comes from objFuncResponse, as in the margin handler.
            SendErrorMsg(SocketID, objFuncResponse.Msg, msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends approved and non-approved positions per scrip, 150 rows per packet. It decodes a
    ''' ClientPositionDataRequest rather than the ClientPosnRequest used by the other handlers. It
    ''' can also register the requesting socket for the client code before sending any data.
    ''' </summary>
    Public Sub ProcessApprovedUnapprovedPosnRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal msgcd As mdlStructures.MessageCodes)
        Dim objFuncResponse As New mdlStructure.FuncResponse

        Try
            Dim tempClientPosnDataRequest As New mdlStructures.ClientPositionDataRequest
            tempClientPosnDataRequest = Bytes2Struct(Bytes2Process, tempClientPosnDataRequest.GetType)
            Dim strSymbol As String = ""
            ' Segment is trimmed here, before the business call, and written back trimmed after
            ' it.
            strSymbol = tempClientPosnDataRequest.Segment.Trim
            objFuncResponse = g_oBusLogic.GetClientApprovedNonapprovedPosn(tempClientPosnDataRequest)
            tempClientPosnDataRequest.Segment = strSymbol.Trim

            If objFuncResponse.bStatus = True Then
                Dim dt As DataTable
                dt = objFuncResponse.oRetObject

                Dim ClientPositionDataResponse As New mdlStructures.stClientPositionDataResponse
                ClientPositionDataResponse.stClPosnData = New mdlStructures.stClientPositionData(149) {}

                ' Only when IsBod is 1, the socket is added to g_slClientsForSummary under the
                ' client code and message code. Code that reads that collection can then find this
                ' requester; other requests only get the one-off reply.
                If (tempClientPosnDataRequest.IsBod = 1) Then
                    AddSocket2Coll(g_slClientsForSummary, tempClientPosnDataRequest.ClientCode, SocketID, msgcd)
                End If
                ' dt has no New here, so a Nothing result throws at Rows and is reported by the
                ' catch block.
                ClientPositionDataResponse.Pktcount = Math.Ceiling(dt.Rows.Count / 150)

                For iCtr As Integer = 0 To dt.Rows.Count - 1
                    Dim i As Integer = iCtr Mod 150
                    With ClientPositionDataResponse.stClPosnData(i)
                        .BranchCode = dt.Rows(iCtr)("BranchID")
                        .ClientCode = dt.Rows(iCtr)("ClientCode")
                        .Category = dt.Rows(iCtr)("Category")
                        .BSEScripCode = dt.Rows(iCtr)("ScripCode")
                        .AZCat = dt.Rows(iCtr)("AZCat")
                        ' Token number is always sent as 0 by this handler; scrips are identified
                        ' by the BSE and NSE scrip codes instead.
                        .TokenNo = 0
                        .NSEScripCode = dt.Rows(iCtr)("ScripCodeNSE")
                        .Exchange = getStrDataIFColExists(dt.Rows(iCtr), "Exchange")
                        .SymbolSeries = dt.Rows(iCtr)("SymbolSeries")
                        ' Series is filled only when the table has that column; otherwise the
                        ' field keeps its default.
                        If (dt.Columns.IndexOf("Series") <> -1) Then
                            .Series = dt.Rows(iCtr)("Series")
                        End If
                        .BOD = dt.Rows(iCtr)("BOD")
                        .Rate = dt.Rows(iCtr)("Rate")
                        .BODValue = dt.Rows(iCtr)("BODValue")
                        .BuyQty = dt.Rows(iCtr)("BuyQty")
                        .BuyAvgRate = dt.Rows(iCtr)("BuyAvgRate")
                        .BuyValue = dt.Rows(iCtr)("BuyValue")
                        .SellQty = dt.Rows(iCtr)("SellQty")
                        .SellAvgRate = dt.Rows(iCtr)("SellAvgRate")
                        .SellValue = dt.Rows(iCtr)("SellValue")
                        .LastRate = dt.Rows(iCtr)("LastRate")
                        .NetValue = dt.Rows(iCtr)("NetValue")
                        ' SPAN, exposure, expiry, strike price and client name are filled only
                        ' when the table has a SpanMgn column. Otherwise the row carries only
                        ' cash-position fields and the rest stay at their defaults.
                        If (dt.Rows(iCtr).Table.Columns.IndexOf("SpanMgn") <> -1) Then
                            ' Null margins become 0, so direct assignment from DBNull cannot
                            ' throw.
                            If dt.Rows(iCtr)("SPANMgn") Is DBNull.Value Then
                                .SPANMgn = 0
                            Else
                                .SPANMgn = dt.Rows(iCtr)("SPANMgn")
                            End If
                            If dt.Rows(iCtr)("ExposureMgn") Is DBNull.Value Then
                                .ExposureMgn = 0
                            Else
                                .ExposureMgn = dt.Rows(iCtr)("ExposureMgn")
                            End If
                            ' Expiry is set only if the column exists and holds a value IsDate
                            ' accepts; otherwise the field stays at its default.
                            If (dt.Rows(iCtr).Table.Columns.IndexOf("Expiry") <> -1 AndAlso IsDate(dt.Rows(iCtr)("Expiry"))) Then
                                .Expiry = D2N(CDate(dt.Rows(iCtr)("Expiry")))
                            End If
                            ' Strike price is divided by 100, the opposite of the times-100
                            ' scaling used in the other reports.
                            .StrikePrice = getNumDataIFColExistsDBL(dt.Rows(iCtr), "StrikePrice") / 100
                            If (dt.Rows(iCtr).Table.Columns.IndexOf("ClientName") <> -1) Then
                                .ClientName = dt.Rows(iCtr)("ClientName")
                            End If
                        End If
                    End With
                    ' Sends a full packet only if rows remain after it, so the last batch always
                    ' goes out after the loop with Pktcount 0.
                    If ((iCtr + 1) Mod 150 = 0) Then
                        If (iCtr <> dt.Rows.Count() - 1) Then
                            ClientPositionDataResponse.Pktcount = ClientPositionDataResponse.Pktcount - 1
                            SendData2Clients(ClientPositionDataResponse, mdlStructures.MessageCodes.ApprovedUnapprovedPosn, SocketID)
                            ClientPositionDataResponse.stClPosnData = New mdlStructures.stClientPositionData(149) {}
                        End If
                    End If
                Next
                ' Final packet, with Pktcount 0, holding the rows left after the last full batch.
                ClientPositionDataResponse.Pktcount = 0
                SendData2Clients(ClientPositionDataResponse, mdlStructures.MessageCodes.ApprovedUnapprovedPosn, SocketID)
            Else
                SendErrorMsg(SocketID, objFuncResponse.Msg, msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' On an exception, the client gets objFuncResponse.Msg. If the socket was already
            ' registered for IsBod 1, it stays registered.
            SendErrorMsg(SocketID, objFuncResponse.Msg, msgcd)
        End Try
    End Sub
End Module
