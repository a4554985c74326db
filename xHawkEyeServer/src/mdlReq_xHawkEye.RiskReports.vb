' Turns report requests that arrive as raw bytes into batched replies on the requesting socket.
' Three handlers follow one pattern. Each unpacks the bytes into a stClientPosnRequestNew and runs
' the matching g_oBusLogic query, which returns a FuncResponse whose oRetObject is a DataTable.
' The rows are copied into fixed-size response arrays, and SendData2Clients sends them one packet
' at a time with a count that runs down to 0 on the last packet. A failed query or any exception
' ends in SendErrorMsg with the response's message and the request's message code.
' ProcessClientReportRequest instead records the socket in g_slClientReportReqHO and sends
' g_AllClientReports(0).
Imports System.Data.SqlClient
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlStructure
Imports ClassLibrary.mdlCommon
Imports xHawkEyeServer.mdlCommon.gblVar
Imports xHawkEyeServer.mdlServer
Imports xHawkEyeDataLayer
Imports System.Web
Imports ClientServer.mdlCommon

Partial Module mdlReq_xHawkEye

#Region "Declaration"
#End Region

    ''' <summary>
    ''' Sends the risk report in packets of 50 rows. Pktcount starts at the number of packets and
    ''' drops by one before each send inside the loop, so the receiver sees N-1, N-2 and so on, then
    ''' 0. Example: 120 rows gives Pktcount 3. Rows 0-49 go out with 2, rows 50-99 with 1, and rows
    ''' 100-119 with 0.
    ''' </summary>
    Public Sub ProcessRiskReport(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        ' trCheck is created before the Try so the Catch can still pass its Msg to SendErrorMsg,
        ' whether the failure comes before the query or after it.
        Dim frMemberRequests As New stClientPosnRequestNew, trCheck As New FuncResponse
        Try
            Dim stMA As New stClientPosnRequestNew
            ' Bytes2Struct rebuilds the request struct from the received bytes using its type, and
            ' the result replaces the empty instance.
            stMA = Bytes2Struct(Bytes2Process, stMA.GetType)

            ' The FuncResponse carries the success flag in bStatus, a message in Msg and the table
            ' in oRetObject.
            trCheck = g_oBusLogic.GetRiskReport(stMA)

            If trCheck.bStatus Then
                Dim dtt As New DataTable
                ' The cast expects oRetObject to hold a DataTable whenever bStatus is true; any
                ' other object throws here and the handler falls into the Catch.
                dtt = CType(trCheck.oRetObject, DataTable)

                Dim stPackResponse As New stXM2MResponse
                ' There are 50 slots, indexed 0 to 49. Slots the last packet does not fill keep
                ' their default values and are still sent.
                ReDim stPackResponse.XM2MData(49)
                ' Math.Ceiling rounds up, so a partial last batch counts as a packet. Zero rows
                ' gives 0, and the single send after the loop then carries only default entries.
                stPackResponse.Pktcount = Math.Ceiling(dtt.Rows.Count / 50)
                With stPackResponse
                    Dim intIndex As Integer
                    For intRcrdIndx As Integer = 0 To dtt.Rows.Count - 1
                        ' The row position mod 50 picks the slot, so row 57 lands in slot 7 of the
                        ' second packet.
                        intIndex = intRcrdIndx Mod 50
                        With .XM2MData(intIndex)
                            ' Text columns go through ToString, so a DBNull here becomes an empty
                            ' string instead of an error.
                            .BranchID = dtt.Rows(intRcrdIndx).Item("BranchCode").ToString
                            .BranchName = dtt.Rows(intRcrdIndx).Item("BranchName").ToString
                            .ClientStatus = dtt.Rows(intRcrdIndx).Item("ClientType").ToString
                            .ClientCode = dtt.Rows(intRcrdIndx).Item("ClientCode").ToString
                            .ClientName = dtt.Rows(intRcrdIndx).Item("ClientName").ToString

                            ' Amounts are scaled by 100 into hundredths, so 1234.56 becomes
                            ' 123456. CDbl throws on DBNull, so a null in any of these required
                            ' columns aborts the report through the Catch. These lines fix which
                            ' struct field each column fills; the names do not match.
                            .ChequeRecd = CDbl(dtt.Rows(intRcrdIndx).Item("CMBPL")) * 100
                            .CashM2M = CDbl(dtt.Rows(intRcrdIndx).Item("CMMTM")) * 100
                            .FMTM = CDbl(dtt.Rows(intRcrdIndx).Item("FUTMTM")) * 100
                            .CMTM = CDbl(dtt.Rows(intRcrdIndx).Item("OptMTM")) * 100
                            .TotalM2M = CDbl(dtt.Rows(intRcrdIndx).Item("TotalMTM")) * 100
                            .LedBal = CDbl(dtt.Rows(intRcrdIndx).Item("CashLedBal")) * 100
                            .RealTimeLedBal = CDbl(dtt.Rows(intRcrdIndx).Item("FNOLedBal")) * 100
                            .Collateral = CDbl(dtt.Rows(intRcrdIndx).Item("NBFCLedBal")) * 100
                            .LiquidateValue = CDbl(dtt.Rows(intRcrdIndx).Item("TotalLedBal")) * 100
                            .ACat = CDbl(dtt.Rows(intRcrdIndx).Item("TodayBuying")) * 100
                            .ACatAHC = CDbl(dtt.Rows(intRcrdIndx).Item("TodaySelling")) * 100
                            .ShortSell = CDbl(dtt.Rows(intRcrdIndx).Item("ShortSell")) * 100
                            .Others = CDbl(dtt.Rows(intRcrdIndx).Item("OSStkVal")) * 100
                            .StockValue = CDbl(dtt.Rows(intRcrdIndx).Item("DebitStkVal")) * 100
                            .BODGHVPerc = CDbl(dtt.Rows(intRcrdIndx).Item("POADpVal")) * 100
                            .MgnAvailOnLTP = CDbl(dtt.Rows(intRcrdIndx).Item("NBFCStk")) * 100
                            .CollaterAHC = CDbl(dtt.Rows(intRcrdIndx).Item("FNOCollVal")) * 100
                            .TotalExposure = CDbl(dtt.Rows(intRcrdIndx).Item("TotalStkVal")) * 100
                            .NetCashPosn = CDbl(dtt.Rows(intRcrdIndx).Item("TotalStkAHC")) * 100
                            .ShortMargin = CDbl(dtt.Rows(intRcrdIndx).Item("SafetyCover")) * 100
                            .Perc2 = CDbl(dtt.Rows(intRcrdIndx).Item("RiskPerc")) * 100
                            .CashBuyValue = CDbl(dtt.Rows(intRcrdIndx).Item("BuyCMVar")) * 100
                            .CashSellValue = CDbl(dtt.Rows(intRcrdIndx).Item("SellCMVar")) * 100
                            .FNOMargin = CDbl(dtt.Rows(intRcrdIndx).Item("FNOSpnMgn")) * 100
                            .PrevFNOMgn = CDbl(dtt.Rows(intRcrdIndx).Item("FNOExpMgn")) * 100
                            .TotalShortMgn = CDbl(dtt.Rows(intRcrdIndx).Item("MgnTotal")) * 100
                            .CoverPerc = CDbl(dtt.Rows(intRcrdIndx).Item("FNOSpnCoverPerc")) * 100
                            .OptBuySellPrem = CDbl(dtt.Rows(intRcrdIndx).Item("OptPrem")) * 100
                            .OptBSPrem = CDbl(dtt.Rows(intRcrdIndx).Item("OptValue")) * 100
                            .IncDecMargin = CDbl(dtt.Rows(intRcrdIndx).Item("IncDec")) * 100
                            ' These columns are optional. When one is missing, the field keeps the
                            ' default from the freshly ReDim'd array, so tables without them still
                            ' produce a report with zero there.
                            If dtt.Columns.IndexOf("CurrencyMGN") <> -1 Then
                                .CurrSpanMgn = CDbl(dtt.Rows(intRcrdIndx).Item("CurrencyMGN")) * 100
                            End If
                            If dtt.Columns.IndexOf("CurrencyPrem") <> -1 Then
                                .CurrPrem = CDbl(dtt.Rows(intRcrdIndx).Item("CurrencyPrem")) * 100
                            End If
                            If dtt.Columns.IndexOf("CurrencyMTM") <> -1 Then
                                .CurrencyMTM = CDbl(dtt.Rows(intRcrdIndx).Item("CurrencyMTM")) * 100
                            End If
                            If dtt.Columns.IndexOf("EPIStock") <> -1 Then
                                .EPIStock = CDbl(dtt.Rows(intRcrdIndx).Item("EPIStock")) * 100
                            End If

                            If dtt.Columns.IndexOf("TotStkValExch") <> -1 Then
                                .TotStkValExch = CDbl(dtt.Rows(intRcrdIndx).Item("TotStkValExch")) * 100
                            End If

                            If dtt.Columns.IndexOf("ChequeRec") <> -1 Then
                                .ChequeRec = CDbl(dtt.Rows(intRcrdIndx).Item("ChequeRec")) * 100
                            End If

                            If dtt.Columns.IndexOf("Remarks") <> -1 Then
                                ' Remarks is copied as text and is not scaled.
                                .Remarks1 = dtt.Rows(intRcrdIndx).Item("Remarks").ToString
                            End If

                        End With


                        ' (index + 1) mod 50 = 0 is true on the row that fills slot 49, which
                        ' completes a batch.
                        If (intRcrdIndx + 1) Mod 50 = 0 Then
                            ' A full batch that ends on the last row is not sent here. It waits
                            ' for the final send with Pktcount 0, so exactly 100 rows produce two
                            ' packets (1, then 0) and never an empty trailing one.
                            If intRcrdIndx <> dtt.Rows.Count - 1 Then
                                stPackResponse.Pktcount = stPackResponse.Pktcount - 1
                                SendData2Clients(stPackResponse, MessageCodes.QUERY_XM2M, SocketID)
                                ' ReDim without Preserve creates a fresh array, so rows from the
                                ' batch just sent cannot reappear in the unused slots of the next
                                ' packet.
                                ReDim stPackResponse.XM2MData(49)
                            End If
                        End If
                    Next
                    ' A count of 0 marks the last packet for this request. It is sent even when
                    ' the loop sent nothing.
                    stPackResponse.Pktcount = 0
                    SendData2Clients(stPackResponse, MessageCodes.QUERY_XM2M, SocketID)
                End With

            Else
                ' The business layer's failure is relayed with its own message under the request's
                ' original message code, not QUERY_XM2M.
                SendErrorMsg(SocketID, trCheck.Msg, Msgcd)
            End If

        Catch ex As Exception
            ' Any packets sent before the exception stay sent, and the error message follows them
            ' on the same socket.
            ErrorLog(ex)
            SendErrorMsg(SocketID, trCheck.Msg, Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same 50-row batching and countdown as ProcessRiskReport, but runs the commodity
    ''' query and replies with QUERY_COMMODITYXM2M. Its column set differs, and most columns are
    ''' optional.
    ''' </summary>
    Public Sub ProcessCommodityRiskReport(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim frMemberRequests As New stClientPosnRequestNew, trCheck As New FuncResponse
        Try
            Dim stMA As New stClientPosnRequestNew
            stMA = Bytes2Struct(Bytes2Process, stMA.GetType)

            trCheck = g_oBusLogic.GetCommodityRiskReport(stMA)

            If trCheck.bStatus Then
                Dim dtt As New DataTable
                dtt = CType(trCheck.oRetObject, DataTable)

                Dim stPackResponse As New stXM2MResponse
                ReDim stPackResponse.XM2MData(49)
                stPackResponse.Pktcount = Math.Ceiling(dtt.Rows.Count / 50)
                With stPackResponse
                    Dim intIndex As Integer
                    For intRcrdIndx As Integer = 0 To dtt.Rows.Count - 1
                        intIndex = intRcrdIndx Mod 50
                        With .XM2MData(intIndex)
                            ' The five text columns and the eleven amounts that follow must exist
                            ' in the table. Indexing a missing column throws and ends in the
                            ' Catch.
                            .ZoneCode = dtt.Rows(intRcrdIndx).Item("ZoneCode").ToString
                            .BranchID = dtt.Rows(intRcrdIndx).Item("BranchID").ToString
                            .BranchName = dtt.Rows(intRcrdIndx).Item("BranchName").ToString
                            .ClientCode = dtt.Rows(intRcrdIndx).Item("ClientCode").ToString
                            .ClientName = dtt.Rows(intRcrdIndx).Item("ClientName").ToString

                            ' Amounts are scaled by 100 as in the risk report, and a DBNull in any
                            ' of them makes CDbl throw.
                            .LedBal = CDbl(dtt.Rows(intRcrdIndx).Item("LedgerWOSPNMGN")) * 100
                            .UnclearCheques = CDbl(dtt.Rows(intRcrdIndx).Item("UnclearCheques")) * 100
                            .FNOMargin = CDbl(dtt.Rows(intRcrdIndx).Item("MCXMargin")) * 100
                            .PrevFNOMgn = CDbl(dtt.Rows(intRcrdIndx).Item("NCDEXMargin")) * 100
                            .ShortMargin = CDbl(dtt.Rows(intRcrdIndx).Item("TotalMargin")) * 100
                            .CMTM = CDbl(dtt.Rows(intRcrdIndx).Item("MCXMTM")) * 100
                            .FMTM = CDbl(dtt.Rows(intRcrdIndx).Item("NCDEXMTM")) * 100
                            .TotalM2M = CDbl(dtt.Rows(intRcrdIndx).Item("TotalMTM")) * 100
                            .RealTimeLedBal = CDbl(dtt.Rows(intRcrdIndx).Item("LedgerAfterMTM")) * 100
                            .CoverPerc = CDbl(dtt.Rows(intRcrdIndx).Item("MTMPerc")) * 100
                            .Perc2 = CDbl(dtt.Rows(intRcrdIndx).Item("MarginPerc")) * 100
                            ' When an optional column is absent, its field stays at the default of
                            ' the freshly ReDim'd slot.
                            If dtt.Columns.IndexOf("MgnShortfall") <> -1 Then
                                .TotalShortMgn = CDbl(dtt.Rows(intRcrdIndx).Item("MgnShortfall")) * 100
                            End If

                            If dtt.Columns.IndexOf("Collateral") <> -1 Then
                                .Collateral = CDbl(dtt.Rows(intRcrdIndx).Item("Collateral")) * 100
                            End If

                            If dtt.Columns.IndexOf("TurnOver") <> -1 Then
                                .TurnOver = CDbl(dtt.Rows(intRcrdIndx).Item("TurnOver")) * 100
                            End If
                            If dtt.Columns.IndexOf("ExpMulti") <> -1 Then
                                .ExposureMulti = CDbl(dtt.Rows(intRcrdIndx).Item("ExpMulti")) * 100
                            End If

                            If dtt.Columns.IndexOf("RealTimeLed") <> -1 Then
                                .RealTimeLed = CDbl(dtt.Rows(intRcrdIndx).Item("RealTimeLed")) * 100
                            End If

                            ' Unlike the other optional columns, ClientStatus is explicitly set to
                            ' an empty string when clientSoft is absent.
                            If dtt.Columns.IndexOf("clientSoft") <> -1 Then
                                .ClientStatus = dtt.Rows(intRcrdIndx).Item("clientSoft").ToString
                            Else
                                .ClientStatus = ""
                            End If

                            If dtt.Columns.IndexOf("ExcessMgnUtilized") <> -1 Then
                                .ExcessMgnUtilized = CDbl(dtt.Rows(intRcrdIndx).Item("ExcessMgnUtilized")) * 100
                            End If

                            If dtt.Columns.IndexOf("IncDecMargin") <> -1 Then
                                .IncDecMargin = CDbl(dtt.Rows(intRcrdIndx).Item("IncDecMargin")) * 100
                            End If
                            If dtt.Columns.IndexOf("CTTChrgs") <> -1 Then
                                .CTTChrgs = CDbl(dtt.Rows(intRcrdIndx).Item("CTTChrgs")) * 100
                            End If
                            If dtt.Columns.IndexOf("TransactionChrgs") <> -1 Then
                                .TrnsctnChrgs = CDbl(dtt.Rows(intRcrdIndx).Item("TransactionChrgs")) * 100
                            End If
                            If dtt.Columns.IndexOf("GrossCommLedger") <> -1 Then
                                .GrossCommLedger = CDbl(dtt.Rows(intRcrdIndx).Item("GrossCommLedger")) * 100
                            End If
                            If dtt.Columns.IndexOf("clientcategory") <> -1 Then
                                ' FamilyCode and BranchType receive the raw cell value, with no
                                ' ToString or CDbl, so Visual Basic's implicit conversion to each
                                ' field's type applies.
                                .FamilyCode = dtt.Rows(intRcrdIndx).Item("clientcategory")
                            End If

                            If dtt.Columns.IndexOf("BranchType") <> -1 Then
                                .BranchType = dtt.Rows(intRcrdIndx).Item("BranchType")
                            End If

                            ' The remaining optional amounts follow the same rule: copied only if
                            ' the column exists, and scaled by 100.
                            If dtt.Columns.IndexOf("PayInOut") <> -1 Then
                                .PayinOut = CDbl(dtt.Rows(intRcrdIndx).Item("PayInOut")) * 100
                            End If
                            If dtt.Columns.IndexOf("MarginAvl") <> -1 Then
                                .MarginAvl = CDbl(dtt.Rows(intRcrdIndx).Item("MarginAvl")) * 100
                            End If

                            If dtt.Columns.IndexOf("Additional") <> -1 Then
                                .AddMgn = CDbl(dtt.Rows(intRcrdIndx).Item("Additional")) * 100
                            End If
                            If dtt.Columns.IndexOf("Tender") <> -1 Then
                                .TenderMgn = CDbl(dtt.Rows(intRcrdIndx).Item("Tender")) * 100
                            End If
                            If dtt.Columns.IndexOf("MTM") <> -1 Then
                                .M2M = CDbl(dtt.Rows(intRcrdIndx).Item("MTM")) * 100
                            End If
                            If dtt.Columns.IndexOf("BkdPL") <> -1 Then
                                .BkdPL = CDbl(dtt.Rows(intRcrdIndx).Item("BkdPL")) * 100
                            End If
                            ' The three option fields are filled only when ClientType is not
                            ' "MIRERO". They are assigned as stored, not multiplied by 100,
                            ' unlike the amounts above.
                            If gblVar.ClientType <> "MIRERO" Then
                                If dtt.Columns.IndexOf("OptLiqVal") <> -1 Then
                                    .OptLiqVal = dtt.Rows(intRcrdIndx).Item("OptLiqVal")
                                End If
                                If dtt.Columns.IndexOf("OptMTM") <> -1 Then
                                    .OptMTM = dtt.Rows(intRcrdIndx).Item("OptMTM")
                                End If
                                If dtt.Columns.IndexOf("OptionPremium") <> -1 Then
                                    .OptionPremium = dtt.Rows(intRcrdIndx).Item("OptionPremium")
                                End If
                            End If
                            ' OptionMargin is filled only when ClientType is "DALNELIX". It is
                            ' also assigned unscaled.
                            If gblVar.ClientType = "DALNELIX" Then
                                If dtt.Columns.IndexOf("OptionMargin") <> -1 Then
                                    .OptionMargin = dtt.Rows(intRcrdIndx).Item("OptionMargin")
                                End If
                            End If

                        End With

                        ' A batch is sent only when slot 49 is filled and more rows follow;
                        ' otherwise the final send below carries it.
                        If (intRcrdIndx + 1) Mod 50 = 0 Then
                            If intRcrdIndx <> dtt.Rows.Count - 1 Then
                                stPackResponse.Pktcount = stPackResponse.Pktcount - 1
                                SendData2Clients(stPackResponse, MessageCodes.QUERY_COMMODITYXM2M, SocketID)
                                ' A fresh array clears the slots before the next batch is filled.
                                ReDim stPackResponse.XM2MData(49)
                            End If
                        End If
                    Next
                    ' A count of 0 marks the end of the commodity report, including when there are
                    ' no rows.
                    stPackResponse.Pktcount = 0
                    SendData2Clients(stPackResponse, MessageCodes.QUERY_COMMODITYXM2M, SocketID)
                End With

            Else
                SendErrorMsg(SocketID, trCheck.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            ' Errors get the same treatment as the risk report: logged, then reported under the
            ' request's message code after any packets already sent.
            SendErrorMsg(SocketID, trCheck.Msg, Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the symbol-wise net position in batches of 100 rows under QUERY_POSITIONNET_SYMBOL.
    ''' Example: 250 rows gives PktCount 3. Rows 0-99 go out with 2 and rows 100-199 with 1. Rows
    ''' 200-249 go out with 0, along with 50 default slots.
    ''' </summary>
    Public Sub ProcessNetPositionSymbolWise(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim frMemberRequests As New stClientPosnRequestNew, trCheck As New FuncResponse
        Try
            Dim stMA As New stClientPosnRequestNew
            stMA = Bytes2Struct(Bytes2Process, stMA.GetType)

            trCheck = g_oBusLogic.GetNetPositionSymbolWise(stMA)

            If trCheck.bStatus Then
                Dim dtt As New DataTable
                dtt = CType(trCheck.oRetObject, DataTable)

                Dim stPackResponse As New stNetPositionSymbolWiseResponse
                ReDim stPackResponse.stNetPositionSymbolWiseData(99)
                ' Dividing by 100 matches the 100-slot array above. Changing the batch size means
                ' changing the array bound, this divisor and both mod 100 checks together.
                stPackResponse.PktCount = Math.Ceiling(dtt.Rows.Count / 100)
                With stPackResponse
                    Dim intIndex As Integer
                    For intRcrdIndx As Integer = 0 To dtt.Rows.Count - 1
                        ' Row 250 would land in slot 50 of the third packet; the slot is always
                        ' the row position mod 100.
                        intIndex = intRcrdIndx Mod 100
                        With .stNetPositionSymbolWiseData(intIndex)
                            .Segment = dtt.Rows(intRcrdIndx).Item("Segment").ToString
                            ' Every column, quantities and values included, is passed as text
                            ' through ToString with no scaling by 100. A DBNull therefore becomes
                            ' an empty string rather than throwing, and any conversion depends on
                            ' the field's type.
                            .BuyQty = dtt.Rows(intRcrdIndx).Item("BuyQuantity").ToString
                            .BuyValue = dtt.Rows(intRcrdIndx).Item("BuyValue").ToString
                            .SellQuantity = dtt.Rows(intRcrdIndx).Item("SellQty").ToString
                            .SellValue = dtt.Rows(intRcrdIndx).Item("SellValue").ToString
                            .NetQuantity = dtt.Rows(intRcrdIndx).Item("NetQty").ToString
                            .NetQuantityAfterDelta = dtt.Rows(intRcrdIndx).Item("NetQtyAfterDelta").ToString
                            .NetValue = dtt.Rows(intRcrdIndx).Item("NetValue").ToString
                        End With


                        ' This is true on the row that fills slot 99 and so completes a batch.
                        If (intRcrdIndx + 1) Mod 100 = 0 Then
                            ' A batch that ends on the last row is left for the final send, so the
                            ' receiver never gets an extra empty packet.
                            If intRcrdIndx <> dtt.Rows.Count - 1 Then
                                stPackResponse.PktCount = stPackResponse.PktCount - 1
                                SendData2Clients(stPackResponse, MessageCodes.QUERY_POSITIONNET_SYMBOL, SocketID)
                                ' The array is recreated so the next batch starts from default
                                ' entries.
                                ReDim stPackResponse.stNetPositionSymbolWiseData(99)
                            End If
                        End If
                    Next
                    ' The count of 0 marks the final packet, which holds the remaining rows or,
                    ' for an empty table, only defaults.
                    stPackResponse.PktCount = 0
                    SendData2Clients(stPackResponse, MessageCodes.QUERY_POSITIONNET_SYMBOL, SocketID)
                End With

            Else
                SendErrorMsg(SocketID, trCheck.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, trCheck.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Both parameters are optional. A SocketID of -1 means there is no socket to register. The
    ''' reply always uses RSP_CLIENTREPORTDETAILS, and MsgCd is used only for the error reply.
    ''' </summary>
    Public Sub ProcessClientReportRequest(Optional ByVal SocketID As Integer = -1, Optional ByVal MsgCd As MessageCodes = MessageCodes.RSP_CLIENTREPORTDETAILS)
        Try
            If SocketID <> -1 Then
                ' The Contains check keeps each socket in g_slClientReportReqHO only once, however
                ' often it asks.
                If Not g_slClientReportReqHO.Contains(SocketID) Then g_slClientReportReqHO.Add(SocketID)
            End If
            ' Sends the entry g_AllClientReports(0) to the given socket; this call runs even when
            ' SocketID is -1.
            SendClientReportDetails(g_AllClientReports(0), MessageCodes.RSP_CLIENTREPORTDETAILS, SocketID)

        Catch ex As Exception
            ErrorLog(ex)
            ' The error reply uses fixed text because there is no business-layer response here to
            ' take a message from.
            SendErrorMsg(SocketID, "Unable to process Risky Clients", MsgCd)
        End Try
    End Sub

End Module
