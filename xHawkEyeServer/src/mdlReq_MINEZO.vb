' Answers report requests arriving on a client socket by sending the report data back in
' fixed-size binary batches. ProcessBytesResMINEZO picks a handler by message code. Each handler
' rebuilds a ClientPosnRequest from the received bytes, gets a DataTable from g_oBusLogic, copies
' each row into a reply struct array with numeric values multiplied by 100, and sends a packet
' whenever the array fills. The M2M and consolidate handlers count Pktcount down so that the last
' packet carries 0. The snapshot handler marks its last packet with SendComp and gives the number
' of used entries in Recs. Failures are logged and an error is sent to the same socket.
Imports ClassLibrary.mdlCommon
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlStructure
Imports ClientServer.mdlCommon
Imports System.Math
Module mdlReq_MINEZO

    ''' <summary>
    ''' Returns False only when Msgcd matches none of the six cases. If a handler throws an
    ''' exception that reaches the Catch here, RetVal stays True, because it was set before the
    ''' call.
    ''' </summary>
    Public Function ProcessBytesResMINEZO(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes) As Boolean
        Dim RetVal As Boolean = True
        Try
            Select Case Msgcd
                Case MessageCodes.KNAM2MSummaryReport
                    ProcessM2MSUmmaryReportRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.KNAM2MSummaryReportNew
                    ProcessM2MSUmmaryReportNewRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.KNAM2MTsys
                    ' This code goes to the RMS snapshot handler. That handler frames its replies
                    ' with SendComp and Recs, not with the Pktcount countdown the other handlers
                    ' use.
                    ProcessRMSSnapShotNewRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.MINEZOCombinedConsolidateReport
                    ProcessCombinedConsolidateRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.MINEZOCombinedConsolidateReportNew
                    ProcessCombinedConsolidateNewRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.MINEZOShortMarginReport
                    ProcessMINEZOShortMarginReportRequest(BytesRes, SocketID, Msgcd)
                Case Else
                    RetVal = False
            End Select
        Catch ex As Exception
            ErrorLog(ex)
            ' The error goes back under the message code of the incoming request, whichever
            ' handler failed.
            mdlServer.SendErrorMsg(SocketID, "Failed to Process 'ProcessBytesResMINEZO'", Msgcd)
        End Try
        Return RetVal
    End Function

    ''' <summary>
    ''' Sends the combined consolidate report in packets of 100 rows. Pktcount starts at the number
    ''' of packets and is reduced by one before each full packet is sent; the final packet always
    ''' carries 0. For 250 rows, Pktcount starts at 3. Packets go out after row 99 with 2, after row
    ''' 199 with 1, and then rows 200 to 249 go out with 0, with slots 50 to 99 left at their
    ''' defaults. An empty table produces one packet of 100 default entries with Pktcount 0.
    ''' </summary>
    Public Sub ProcessCombinedConsolidateRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, _
                                               ByVal Msgcd As MessageCodes)
        Dim oFncRes As New FuncResponse
        Try
            Dim objRequest As New ClientPosnRequest
            ' The new instance serves only to supply the target type to Bytes2Struct, and its
            ' value is replaced by the deserialized struct.
            objRequest = CType(Bytes2Struct(Bytes2Process, objRequest.GetType), ClientPosnRequest)
            oFncRes = g_oBusLogic.GetMINEZOCombinedConsolidateReport(objRequest)

            ' When the business call fails, its own Msg goes back to the client under the
            ' request's code, and nothing else is sent.
            If oFncRes.bStatus Then
                Dim dtM2MData As New DataTable
                dtM2MData = oFncRes.oRetObject

                Dim objRes As New stAlmM2MResponse
                ' The array always has 100 slots. The client must rely on Pktcount and the row
                ' data, because unused slots in the last packet stay at default values.
                objRes.AlmM2MData = New stAlmM2MData(99) {}
                ' In VB the / operator divides as Double, so 250/100 gives 2.5 and Ceiling makes
                ' it 3. Zero rows give 0.
                objRes.Pktcount = Ceiling((dtM2MData.Rows.Count) / 100)

                For i As Integer = 0 To dtM2MData.Rows.Count - 1
                    ' Row i fills slot i Mod 100, so row 100 reuses slot 0 after the first packet
                    ' has been sent.
                    Dim iIndx As Integer = i Mod 100

                    With objRes.AlmM2MData(iIndx)
                        .ClientCode = dtM2MData.Rows(i)("AcCode").ToString.Trim
                        .ClientName = dtM2MData.Rows(i)("AcName").ToString.Trim
                        .BranchID = dtM2MData.Rows(i)("Branch").ToString.Trim
                        ' Amounts are sent as values times 100, so a ledger of 12.34 is sent as
                        ' 1234. A DBNull in any numeric column makes CDbl throw, which ends the
                        ' loop; packets already sent are not recalled.
                        .GrossLedBal = CDbl(dtM2MData.Rows(i)("GrossLedger")) * 100
                        .CashM2M = CDbl(dtM2MData.Rows(i)("CashMgn")) * 100
                        .LiquidateValue = CDbl(dtM2MData.Rows(i)("MarginReq")) * 100
                        .NetFundMgn = CDbl(dtM2MData.Rows(i)("NetFundMargin")) * 100
                        .ACat = CDbl(dtM2MData.Rows(i)("AZCat")) * 100
                        .ACatAHC = CDbl(dtM2MData.Rows(i)("AZCatAHC")) * 100
                        .Shortage = CDbl(dtM2MData.Rows(i)("ShortMargin")) * 100
                        .ShortSell = CDbl(dtM2MData.Rows(i)("ShortMarginAHC")) * 100
                        .OptionValue = CDbl(dtM2MData.Rows(i)("AdjOpenPosn")) * 100
                        .NetMargin = CDbl(dtM2MData.Rows(i)("MarginCash")) * 100
                        .NetMarginAZCat = CDbl(dtM2MData.Rows(i)("MarginFO")) * 100
                        .MarginPerc = CDbl(dtM2MData.Rows(i)("StockPerc")) * 100
                    End With
                    ' The check passes when the batch of 100 just filled, that is at i = 99, 199
                    ' and so on.
                    If (i + 1) Mod 100 = 0 Then
                        ' A batch that ends on the table's last row is not sent here. It falls
                        ' through to the final send, so it goes out with Pktcount 0. For 200 rows,
                        ' the send at i = 99 carries 1, and rows 100 to 199 go out last with 0.
                        If i <> dtM2MData.Rows.Count - 1 Then
                            objRes.Pktcount -= 1
                            SendData2Clients(objRes, MessageCodes.MINEZOCombinedConsolidateReport, SocketID)
                            ' ReDim without Preserve gives a fresh array of defaults. A shorter
                            ' final batch therefore does not carry rows left over from the
                            ' previous packet.
                            ReDim objRes.AlmM2MData(99)
                        End If
                    End If
                Next
                ' This is forced to 0 instead of decremented, so the closing packet is marked as
                ' last even when the table was empty.
                objRes.Pktcount = 0
                SendData2Clients(objRes, MessageCodes.MINEZOCombinedConsolidateReport, SocketID)
            Else
                SendErrorMsg(SocketID, oFncRes.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            ' Sends whatever Msg oFncRes holds at this point. That is the business-layer message
            ' if that call had returned, or the value of a fresh FuncResponse if the failure came
            ' earlier.
            SendErrorMsg(SocketID, oFncRes.Msg, Msgcd)
        End Try

    End Sub

    ''' <summary>
    ''' Works like ProcessCombinedConsolidateRequest, using the same business call, 100-row packets
    ''' and Pktcount countdown. Only the reply goes out under MINEZOCombinedConsolidateReportNew.
    ''' </summary>
    Public Sub ProcessCombinedConsolidateNewRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, _
                                               ByVal Msgcd As MessageCodes)
        Dim oFncRes As New FuncResponse
        Try
            Dim objRequest As New ClientPosnRequest
            objRequest = CType(Bytes2Struct(Bytes2Process, objRequest.GetType), ClientPosnRequest)
            oFncRes = g_oBusLogic.GetMINEZOCombinedConsolidateReport(objRequest)

            If oFncRes.bStatus Then
                Dim dtM2MData As New DataTable
                dtM2MData = oFncRes.oRetObject

                Dim objRes As New stAlmM2MResponse
                objRes.AlmM2MData = New stAlmM2MData(99) {}
                objRes.Pktcount = Ceiling((dtM2MData.Rows.Count) / 100)

                For i As Integer = 0 To dtM2MData.Rows.Count - 1
                    Dim iIndx As Integer = i Mod 100

                    With objRes.AlmM2MData(iIndx)
                        .ClientCode = dtM2MData.Rows(i)("AcCode").ToString.Trim
                        .ClientName = dtM2MData.Rows(i)("AcName").ToString.Trim
                        .BranchID = dtM2MData.Rows(i)("Branch").ToString.Trim
                        .GrossLedBal = CDbl(dtM2MData.Rows(i)("GrossLedger")) * 100
                        .CashM2M = CDbl(dtM2MData.Rows(i)("CashMgn")) * 100
                        .LiquidateValue = CDbl(dtM2MData.Rows(i)("MarginReq")) * 100
                        .NetFundMgn = CDbl(dtM2MData.Rows(i)("NetFundMargin")) * 100
                        .ACat = CDbl(dtM2MData.Rows(i)("AZCat")) * 100
                        .ACatAHC = CDbl(dtM2MData.Rows(i)("AZCatAHC")) * 100
                        .Shortage = CDbl(dtM2MData.Rows(i)("ShortMargin")) * 100
                        .ShortSell = CDbl(dtM2MData.Rows(i)("ShortMarginAHC")) * 100
                        .OptionValue = CDbl(dtM2MData.Rows(i)("AdjOpenPosn")) * 100
                        .NetMargin = CDbl(dtM2MData.Rows(i)("MarginCash")) * 100
                        .NetMarginAZCat = CDbl(dtM2MData.Rows(i)("MarginFO")) * 100
                        .MarginPerc = CDbl(dtM2MData.Rows(i)("StockPerc")) * 100
                    End With
                    If (i + 1) Mod 100 = 0 Then
                        If i <> dtM2MData.Rows.Count - 1 Then
                            objRes.Pktcount -= 1
                            ' The reply code differs from the non-New handler, so the client tells
                            ' the two apart by message code alone.
                            SendData2Clients(objRes, MessageCodes.MINEZOCombinedConsolidateReportNew, SocketID)
                            ReDim objRes.AlmM2MData(99)
                        End If
                    End If
                Next
                objRes.Pktcount = 0
                SendData2Clients(objRes, MessageCodes.MINEZOCombinedConsolidateReportNew, SocketID)
            Else
                SendErrorMsg(SocketID, oFncRes.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oFncRes.Msg, Msgcd)
        End Try

    End Sub

    ''' <summary>
    ''' Sends the short margin report with the same 100-row packets and Pktcount countdown as the
    ''' consolidate handlers. It fills stMINEZOShortMarginData entries, and some of its columns are
    ''' optional.
    ''' </summary>
    Public Sub ProcessMINEZOShortMarginReportRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, _
                                          ByVal Msgcd As MessageCodes)
        Dim oFncRes As New FuncResponse
        Try
            Dim objRequest As New ClientPosnRequest
            objRequest = CType(Bytes2Struct(Bytes2Process, objRequest.GetType), ClientPosnRequest)
            oFncRes = g_oBusLogic.GetMINEZOShortMarginReport(objRequest)

            If oFncRes.bStatus Then
                Dim dtData As New DataTable
                dtData = oFncRes.oRetObject

                Dim objRes As New stMINEZOShortMargin
                objRes.MINEZOShortMargindata = New stMINEZOShortMarginData(99) {}
                objRes.Pktcount = Ceiling((dtData.Rows.Count) / 100)

                For i As Integer = 0 To dtData.Rows.Count - 1
                    Dim iIndx As Integer = i Mod 100

                    With objRes.MINEZOShortMargindata(iIndx)
                        .ClientCode = dtData.Rows(i)("AcCode").ToString.Trim
                        .ClientName = dtData.Rows(i)("AcName").ToString.Trim
                        ' Branch is read from the BranchCode column here, while the consolidate
                        ' handlers read a column named Branch.
                        .BranchCode = dtData.Rows(i)("BranchCode").ToString.Trim

                        .GrossLedBal = CDbl(dtData.Rows(i)("GrossLedger")) * 100
                        .PendingCheque = CDbl(dtData.Rows(i)("PendingCheque")) * 100
                        .LedBal = CDbl(dtData.Rows(i)("LedgerBal")) * 100
                        .AfterHCSTKAvail = CDbl(dtData.Rows(i)("AfterHCSTKAvail")) * 100
                        .BeforeHCSTKAvail = CDbl(dtData.Rows(i)("BeforeHCSTKAvail")) * 100
                        .SPANMargin = CDbl(dtData.Rows(i)("SpanMargin")) * 100
                        ' IndexOf returns -1 when the table lacks the column. In that case
                        ' CurrSPANMargin keeps its default instead of raising an exception, so
                        ' tables with and without currency columns both work.
                        If dtData.Columns.IndexOf("currencySpanMgn") <> -1 Then
                            .CurrSPANMargin = CDbl(dtData.Rows(i)("currencySpanMgn")) * 100
                        End If
                        .NetOptValue = CDbl(dtData.Rows(i)("NetOptionValue")) * 100
                        ' The same optional-column check applies here, so CurrNetOptValue stays at
                        ' its default when the column is absent.
                        If dtData.Columns.IndexOf("CurrNetOptionValue") <> -1 Then
                            .CurrNetOptValue = CDbl(dtData.Rows(i)("CurrNetOptionValue")) * 100
                        End If
                        .BookedMTM = CDbl(dtData.Rows(i)("BookedM2M")) * 100
                        .CreditforSell = CDbl(dtData.Rows(i)("CreditforSell")) * 100
                        .BookedPL = CDbl(dtData.Rows(i)("BookedPL")) * 100
                        .WithoutPendcheque = CDbl(dtData.Rows(i)("WithoutPendingCheque")) * 100
                        .WithPendcheque = CDbl(dtData.Rows(i)("WithPendingCheque")) * 100
                        ' Penaltyamt is filled only when the table has that column; otherwise it
                        ' stays at its default.
                        If dtData.Columns.IndexOf("Penaltyamt") <> -1 Then
                            .Penaltyamt = CDbl(dtData.Rows(i)("Penaltyamt")) * 100
                        End If
                    End With
                    If (i + 1) Mod 100 = 0 Then
                        If i <> dtData.Rows.Count - 1 Then
                            objRes.Pktcount -= 1
                            SendData2Clients(objRes, MessageCodes.MINEZOShortMarginReport, SocketID)
                            ' The array is renewed to 100 default entries, so a short final packet
                            ' holds only the remaining rows.
                            ReDim objRes.MINEZOShortMargindata(99)
                        End If
                    End If
                Next
                objRes.Pktcount = 0
                SendData2Clients(objRes, MessageCodes.MINEZOShortMarginReport, SocketID)
            Else
                SendErrorMsg(SocketID, oFncRes.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            ' As in the other handlers, an exception after some packets were sent results in those
            ' packets being followed by an error message.
            SendErrorMsg(SocketID, oFncRes.Msg, Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the M2M summary in packets of 50 rows, with the same Pktcount countdown ending at 0.
    ''' For 120 rows, Pktcount starts at 3. Packets go out after row 49 with 2, after row 99 with 1,
    ''' and then rows 100 to 119 go out with 0.
    ''' </summary>
    Public Sub ProcessM2MSUmmaryReportRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, _
                                              ByVal Msgcd As MessageCodes)
        Dim oFncRes As New FuncResponse
        Try
            Dim objRequest As New ClientPosnRequest
            objRequest = CType(Bytes2Struct(Bytes2Process, objRequest.GetType), ClientPosnRequest)
            oFncRes = g_oBusLogic.GetKNAM2MSummaryReport(objRequest)

            If oFncRes.bStatus Then
                Dim dtM2MData As New DataTable
                dtM2MData = oFncRes.oRetObject

                Dim objRes As New stXM2MResponse
                objRes.XM2MData = New stXM2MData(49) {}
                objRes.Pktcount = Ceiling((dtM2MData.Rows.Count) / 50)

                For i As Integer = 0 To dtM2MData.Rows.Count - 1
                    Dim iIndx As Integer = i Mod 50

                    With objRes.XM2MData(iIndx)
                        ' Unlike the other handlers, the text fields here are not trimmed, so any
                        ' padding in the source values is sent as is.
                        .BranchID = dtM2MData.Rows(i)("BranchID").ToString
                        .ClientCode = dtM2MData.Rows(i)("ClientCode").ToString
                        .ClientName = dtM2MData.Rows(i)("ClientName").ToString
                        .LedBal = CDbl(dtM2MData.Rows(i)("LedBal")) * 100
                        .ChequeRecd = CDbl(dtM2MData.Rows(i)("ChequeRecd")) * 100
                        .MgnAvailOnBOD = CDbl(dtM2MData.Rows(i)("MarginAvailOnBOD")) * 100
                        .StockValue = CDbl(dtM2MData.Rows(i)("StockValue")) * 100
                        .CashBuyValue = CDbl(dtM2MData.Rows(i)("CashBuyValue")) * 100
                        .CashSellValue = CDbl(dtM2MData.Rows(i)("CashSellValue")) * 100
                        .CashM2M = CDbl(dtM2MData.Rows(i)("CashM2M")) * 100
                        .ShortSell = CDbl(dtM2MData.Rows(i)("ShortSell")) * 100
                        .FNOMargin = CDbl(dtM2MData.Rows(i)("FNOMargin")) * 100
                        ' Several struct fields take columns with other names. FNOM2M comes from
                        ' FNOPL, and below, ShortMargin comes from NetMarginAvail; this mapping
                        ' must be kept when columns change.
                        .FNOM2M = CDbl(dtM2MData.Rows(i)("FNOPL")) * 100
                        .OptBSPrem = CDbl(dtM2MData.Rows(i)("OptBuySellPrem")) * 100
                        .RealTimeLedBal = CDbl(dtM2MData.Rows(i)("RealTimeLedBal")) * 100
                        .Collateral = CDbl(dtM2MData.Rows(i)("Collateral")) * 100
                        .LiquidateValue = CDbl(dtM2MData.Rows(i)("LiquidateValue")) * 100
                        .MgnAvailOnLTP = CDbl(dtM2MData.Rows(i)("MarginAvailOnLTP")) * 100
                        .ShortMargin = CDbl(dtM2MData.Rows(i)("NetMarginAvail")) * 100
                        .SPANMgn = CDbl(dtM2MData.Rows(i)("SPANMgn")) * 100
                        .TotalShortMgn = CDbl(dtM2MData.Rows(i)("TotalShortMgn")) * 100

                    End With
                    ' The check passes at i = 49, 99 and so on, matching the 50-slot array.
                    If (i + 1) Mod 50 = 0 Then
                        If i <> dtM2MData.Rows.Count - 1 Then
                            objRes.Pktcount -= 1
                            SendData2Clients(objRes, MessageCodes.KNAM2MSummaryReport, SocketID)
                            ' Renews the 50-entry array so that stale rows cannot appear in the
                            ' last packet.
                            ReDim objRes.XM2MData(49)
                        End If
                    End If
                Next
                objRes.Pktcount = 0
                SendData2Clients(objRes, MessageCodes.KNAM2MSummaryReport, SocketID)
            Else
                SendErrorMsg(SocketID, oFncRes.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oFncRes.Msg, Msgcd)
        End Try

    End Sub

    ''' <summary>
    ''' Same as ProcessM2MSUmmaryReportRequest, with the same business call, 50-row packets and
    ''' countdown. The reply is sent under KNAM2MSummaryReportNew.
    ''' </summary>
    Public Sub ProcessM2MSUmmaryReportNewRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, _
                                              ByVal Msgcd As MessageCodes)
        Dim oFncRes As New FuncResponse
        Try
            Dim objRequest As New ClientPosnRequest
            objRequest = CType(Bytes2Struct(Bytes2Process, objRequest.GetType), ClientPosnRequest)
            oFncRes = g_oBusLogic.GetKNAM2MSummaryReport(objRequest)

            If oFncRes.bStatus Then
                Dim dtM2MData As New DataTable
                dtM2MData = oFncRes.oRetObject

                Dim objRes As New stXM2MResponse
                objRes.XM2MData = New stXM2MData(49) {}
                objRes.Pktcount = Ceiling((dtM2MData.Rows.Count) / 50)

                For i As Integer = 0 To dtM2MData.Rows.Count - 1
                    Dim iIndx As Integer = i Mod 50

                    With objRes.XM2MData(iIndx)
                        .BranchID = dtM2MData.Rows(i)("BranchID").ToString
                        .ClientCode = dtM2MData.Rows(i)("ClientCode").ToString
                        .ClientName = dtM2MData.Rows(i)("ClientName").ToString
                        .LedBal = CDbl(dtM2MData.Rows(i)("LedBal")) * 100
                        .ChequeRecd = CDbl(dtM2MData.Rows(i)("ChequeRecd")) * 100
                        .MgnAvailOnBOD = CDbl(dtM2MData.Rows(i)("MarginAvailOnBOD")) * 100
                        .StockValue = CDbl(dtM2MData.Rows(i)("StockValue")) * 100
                        .CashBuyValue = CDbl(dtM2MData.Rows(i)("CashBuyValue")) * 100
                        .CashSellValue = CDbl(dtM2MData.Rows(i)("CashSellValue")) * 100
                        .CashM2M = CDbl(dtM2MData.Rows(i)("CashM2M")) * 100
                        .ShortSell = CDbl(dtM2MData.Rows(i)("ShortSell")) * 100
                        .FNOMargin = CDbl(dtM2MData.Rows(i)("FNOMargin")) * 100
                        .FNOM2M = CDbl(dtM2MData.Rows(i)("FNOPL")) * 100
                        .OptBSPrem = CDbl(dtM2MData.Rows(i)("OptBuySellPrem")) * 100
                        .RealTimeLedBal = CDbl(dtM2MData.Rows(i)("RealTimeLedBal")) * 100
                        .Collateral = CDbl(dtM2MData.Rows(i)("Collateral")) * 100
                        .LiquidateValue = CDbl(dtM2MData.Rows(i)("LiquidateValue")) * 100
                        .MgnAvailOnLTP = CDbl(dtM2MData.Rows(i)("MarginAvailOnLTP")) * 100
                        .ShortMargin = CDbl(dtM2MData.Rows(i)("NetMarginAvail")) * 100
                        .SPANMgn = CDbl(dtM2MData.Rows(i)("SPANMgn")) * 100
                        .TotalShortMgn = CDbl(dtM2MData.Rows(i)("TotalShortMgn")) * 100

                    End With
                    If (i + 1) Mod 50 = 0 Then
                        If i <> dtM2MData.Rows.Count - 1 Then
                            objRes.Pktcount -= 1
                            ' Both sends in this handler use the New code, not Msgcd, so the reply
                            ' code is fixed whatever code routed here.
                            SendData2Clients(objRes, MessageCodes.KNAM2MSummaryReportNew, SocketID)
                            ReDim objRes.XM2MData(49)
                        End If
                    End If
                Next
                objRes.Pktcount = 0
                SendData2Clients(objRes, MessageCodes.KNAM2MSummaryReportNew, SocketID)
            Else
                SendErrorMsg(SocketID, oFncRes.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oFncRes.Msg, Msgcd)
        End Try

    End Sub

#Region "RMS SNAP SHOT NEW"

    ''' <summary>
    ''' Copies one DataRow into a snapshot struct, scaling numeric values by 100. If a required
    ''' column is missing or holds DBNull, the exception is logged and the partly filled struct is
    ''' returned. The failing row is still sent, with only the fields set before the failure.
    ''' </summary>
    Private Function PopulateStructfromDr_RMSSnapShotNew(ByVal dr As DataRow) As stRMSSnapShot
        Dim retStruct As New stRMSSnapShot
        Try
            retStruct.ClientCode = dr("ClientCode").ToString.Trim
            retStruct.BranchID = dr("BranchID").ToString.Trim
            retStruct.ClientName = dr("ClientName").ToString.Trim
            retStruct.BODLiqValue = CDbl(dr("BODLiqValue")) * 100
            retStruct.LTPLiqValue = CDbl(dr("LTPLiqValue")) * 100
            retStruct.ChangeInLiqVal = CDbl(dr("ChangeInLiqVal")) * 100
            retStruct.LiqValPerc = CDbl(dr("LiqValPerc")) * 100

            ' The columns tested with IndexOf are optional and leave their fields at default when
            ' absent. The unchecked columns, such as LedBal, NetDelv and OPTBSPrem, must be
            ' present or the function stops at that point.
            If dr.Table.Columns.IndexOf("LTPLiqValxtrem") <> -1 Then
                retStruct.LTPLiqValxtrem = CDbl(dr("LTPLiqValxtrem")) * 100
            End If
            If dr.Table.Columns.IndexOf("SpanMgn") <> -1 Then
                retStruct.SpanMgn = CDbl(dr("SpanMgn")) * 100
            End If

            If dr.Table.Columns.IndexOf("ExpMgn") <> -1 Then
                retStruct.ExpMgn = CDbl(dr("ExpMgn")) * 100
            End If

            retStruct.LEDBAL = CDbl(dr("LedBal")) * 100

            If dr.Table.Columns.IndexOf("TotalMgn") <> -1 Then
                retStruct.TotalMgn = CDbl(dr("TotalMgn")) * 100
            End If
            retStruct.NetDelv = CDbl(dr("NetDelv")) * 100
            retStruct.OPTBSPrem = CDbl(dr("OPTBSPrem")) * 100

            retStruct.OPTBODVal = CDbl(dr("OPTBODVal")) * 100

            If dr.Table.Columns.IndexOf("FundRecd") <> -1 Then
                retStruct.FundRecd = CDbl(dr("FundRecd")) * 100
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return retStruct
    End Function

    ''' <summary>
    ''' Sends the RMS snapshot in packets of 200 entries. Recs gives the number of valid entries and
    ''' SendComp marks the last packet. For 450 rows, two full packets go out with SendComp False,
    ''' then 50 rows with Recs 50 and SendComp True. For 400 rows, the second full packet already
    ''' has SendComp True and no trailing packet follows.
    ''' </summary>
    Public Sub ProcessRMSSnapShotNewRequest(ByVal BytesRecd() As Byte, ByVal iSocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim objFuncResp As FuncResponse
            Dim objCPRequest As New ClientPosnRequest
            Dim CPobj As ClientPosnRequest

            CPobj = CType(Bytes2Struct(BytesRecd, objCPRequest.GetType), ClientPosnRequest)
            objFuncResp = g_oBusLogic.GetKNARMSSnapShotData(CPobj)
            ' The table is taken before bStatus is checked and may be Nothing. That case is
            ' handled by the IsNot Nothing test below, not here.
            Dim dt As DataTable = objFuncResp.oRetObject

            Dim MaxRows As Int16 = 200
            Dim objSnapShotResponse As New stKNARMSSnapShotResponse
            ReDim objSnapShotResponse.Data(0 To MaxRows - 1)
            objSnapShotResponse.SendComp = False
            ' Recs starts at the full batch size, so every full packet reports 200 without being
            ' set again.
            objSnapShotResponse.Recs = MaxRows
            Dim iCnt As Integer
            If objFuncResp.bStatus Then
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then

                    iCnt = 0
                    For i As Integer = 0 To dt.Rows.Count - 1
                        Dim dr As DataRow = dt.Rows(i)
                        objSnapShotResponse.Data(iCnt) = PopulateStructfromDr_RMSSnapShotNew(dr)
                        iCnt += 1
                        ' iCnt counts entries in the current packet. Reaching 200 sends the
                        ' packet, and SendComp is True only if this row was the table's last.
                        If iCnt = MaxRows Then
                            objSnapShotResponse.SendComp = (dt.Rows.Count = i + 1)
                            SendMsg2Client(iSocketID, Struct2Bytes(objSnapShotResponse), MsgCd)
                            ' iCnt is reset and the array is renewed, so the next packet starts at
                            ' slot 0 with default entries.
                            iCnt = 0
                            ReDim objSnapShotResponse.Data(0 To MaxRows - 1)
                        End If
                    Next

                    ' Entries are left over only when the row count is not a multiple of 200. That
                    ' remainder goes out as the completing packet, with Recs set to its actual
                    ' size.
                    If iCnt > 0 Then
                        objSnapShotResponse.SendComp = True
                        objSnapShotResponse.Recs = iCnt
                        SendMsg2Client(iSocketID, Struct2Bytes(objSnapShotResponse), MsgCd)
                    End If
                Else
                    ' With no rows, one packet is still sent so that the client gets SendComp
                    ' True. Recs remains 200 and all entries keep their defaults apart from this
                    ' ClientCode assignment.
                    objSnapShotResponse.Data(0).ClientCode = ""
                    objSnapShotResponse.SendComp = True
                    SendMsg2Client(iSocketID, Struct2Bytes(objSnapShotResponse), MsgCd)
                End If
            Else
                ' A failed business call gets SendDBError, not the business message, which is what
                ' the other handlers send.
                SendDBError(MsgCd, iSocketID)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' An exception at any point gets SendExcepError, even if some snapshot packets have
            ' already been sent with SendComp False.
            SendExcepError(MsgCd, iSocketID)
        End Try
    End Sub
#End Region
End Module
