' Routes margin, mark-to-market, option-greek, risk and pledge request codes that arrive from a
' terminal socket to handler routines, and sends each handler's result back on the same socket.
' ProcessBytesResMargin tries four Select Case tables in turn and reports whether any of them
' recognised the code. Most handlers decode the request bytes into a structure with Bytes2Struct
' and fetch a DataTable from g_oBusLogic or a SPAN routine. They copy its rows into fixed-size
' arrays and send them in packets whose PktCount ends at 0 on the last one. Pledge reports are
' sent instead as a compressed table split into numbered chunks of up to 10000 bytes, and the two
' save routines gather incoming pieces in a Static buffer before saving.
Imports ClassLibrary.mdlCommon
Imports xHawkEyeStructures

Public Module mdlReq_MarginData


    ''' <summary>
    ''' Returns True once one of the four sub-dispatchers recognises Msgcd, and False when none
    ''' does, so False tells the caller the code is not a margin request handled here. Each
    ''' sub-dispatcher starts at True and drops to False only in its Case Else, so a handler that
    ''' throws inside its branch still counts as handled and no later table is tried for that code.
    ''' The tables are consulted in a fixed order, and if a code ever appeared in two of them only
    ''' the first match would run.
    ''' </summary>
    Public Function ProcessBytesResMargin(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes) As Boolean
        ' Starting at False makes the first table always run; each later table is consulted only
        ' while no earlier one has claimed the code.
        ProcessBytesResMargin = False
        Try

            If ProcessBytesResMargin = False Then
                ' The FNO mark-to-market table goes first, then the calculator table, then the
                ' miscellaneous margin table, then the greek and pledge table.
                ProcessBytesResMargin = ProcessBytesResFNOM2MData(BytesRes, SocketID, Msgcd)
            End If

            If ProcessBytesResMargin = False Then
                ProcessBytesResMargin = ProcessBytesResMarginCalc(BytesRes, SocketID, Msgcd)
            End If

            If ProcessBytesResMargin = False Then
                ProcessBytesResMargin = ProcessBytesResMarginOthers(BytesRes, SocketID, Msgcd)
            End If


            If ProcessBytesResMargin = False Then
                ProcessBytesResMargin = ProcessBytesResOptionITMOTM(BytesRes, SocketID, Msgcd)
            End If

        Catch ex As Exception
            ' Each sub-dispatcher catches its own errors, so this handler only sees failures
            ' outside them; it logs and the function keeps whatever result was set before the
            ' failure.
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Handles the FNO mark-to-market summary family. Several codes share one handler and differ
    ''' only in the Type number passed, which chooses the data source and the reply code inside the
    ''' handler: ProcessFNOM2MSummaryIII gets 2 for FNOM2MSummaryIII, 3 for FNOM2MSummaryV, 4 for
    ''' FNOM2MBSEFnoSummaryV and 5 for FNOBSEM2MSummaryIII. The result is True for every listed code
    ''' and False only through Case Else.
    ''' </summary>
    Private Function ProcessBytesResFNOM2MData(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes) As Boolean
        Dim M2MSum() As mdlStructures.M2MSummary
        ' Assumed handled until Case Else says otherwise; a handler exception leaves this True,
        ' which stops ProcessBytesResMargin from trying later tables.
        ProcessBytesResFNOM2MData = True


        Try
            Select Case Msgcd
                Case mdlStructures.MessageCodes.M2MFNOSummaryI
                    ProcessM2MFnoSummary(BytesRes, SocketID, Msgcd)

                Case mdlStructures.MessageCodes.M2MFNOSummaryII ' Request To Get M2M FNO Summary Report
                    ' Type 1 is the only value ProcessM2MFnoSummaryAnt sends packets for, so this
                    ' call is the one that produces M2MFNOSummaryII replies.
                    ProcessM2MFnoSummaryAnt(BytesRes, SocketID, 1, Msgcd)

                Case mdlStructures.MessageCodes.FNOM2MSummaryIII ' Request To Get M2M FNO Summary Report
                    ' An empty FileDetails status is sent before the report is built, so it
                    ' reaches the socket ahead of every summary packet; FNOM2MSummaryV and
                    ' BNPelnenorFNOM2MSummaryV do the same, while the two BSE summary codes below
                    ' go straight to the handler.
                    SendSpanStatus(SocketID, mdlStructures.MessageCodes.FileDetails, "")
                    ProcessFNOM2MSummaryIII(BytesRes, SocketID, 2, Msgcd)

                Case mdlStructures.MessageCodes.MTMFNOSUMMARY
                    ' Type 4 is passed, but ProcessMTMFNOSUMMARY does not read it; its reply code
                    ' is fixed as MTMFNOSUMMARY.
                    ProcessMTMFNOSUMMARY(BytesRes, SocketID, 4, Msgcd)

                Case mdlStructures.MessageCodes.FNOM2MSummaryV  ' Request To Get M2M FNO Summary Report INcl Margin
                    SendSpanStatus(SocketID, mdlStructures.MessageCodes.FileDetails, "")
                    ProcessFNOM2MSummaryIII(BytesRes, SocketID, 3, Msgcd)

                Case mdlStructures.MessageCodes.M2MFNOSummaryDet  ' Request To Get M2M FNO Summary Report
                    ProcessM2MFnoSummaryDetail(BytesRes, SocketID, Msgcd)

                Case mdlStructures.MessageCodes.M2MFNOSummaryAntDet  ' Request To Get M2M FNO Summary Report
                    ' Type 1 makes ProcessM2MFnoSummaryAntDetail reply under M2MFNOSummaryAntDet.
                    ProcessM2MFnoSummaryAntDetail(BytesRes, SocketID, 1, Msgcd)

                Case mdlStructures.MessageCodes.M2MFNOSummaryVenDet  ' Request To Get M2M FNO Summary Report
                    ' Same handler as the line above; Type 2 changes only the reply code, to
                    ' M2MFNOSummaryVenDet.
                    ProcessM2MFnoSummaryAntDetail(BytesRes, SocketID, 2, Msgcd)

                Case mdlStructures.MessageCodes.FNOM2MBSEFnoSummaryV  ' Request To Get M2M FNO Summary Report INcl Margin
                    ' Types 4 and 5 make ProcessFNOM2MSummaryIII read the BSE source instead of
                    ' the NSE one.
                    ProcessFNOM2MSummaryIII(BytesRes, SocketID, 4, Msgcd)

                Case mdlStructures.MessageCodes.FNOBSEM2MSummaryIII  ' Request To Get M2M FNO Summary Report INcl Margin
                    ProcessFNOM2MSummaryIII(BytesRes, SocketID, 5, Msgcd)

                Case mdlStructures.MessageCodes.BNPelnenorFNOM2MSummaryV
                    SendSpanStatus(SocketID, mdlStructures.MessageCodes.FileDetails, "")
                    ' Passes Type 3 to ProcessFNOM2MSummaryVnew after the same FileDetails status
                    ' as the FNOM2MSummaryV path above.
                    ProcessFNOM2MSummaryVnew(BytesRes, SocketID, 3, Msgcd)

                Case mdlStructures.MessageCodes.MTMReportSummary
                    ProcessMTMReportSummary(BytesRes, SocketID, Msgcd)

                Case Else
                    ProcessBytesResFNOM2MData = False
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Routes SPAN-file, shortfall, net-margin, branch obligation, summary, scrip-margin, CRT,
    ''' in-the-money and margin-history codes. Pairs such as XM2MReport and XM2MReportNew reach one
    ''' handler with identical arguments, while ScripWiseClientMargin and AllClientsMargin differ
    ''' only in the 1 or 2 passed to ProcessScripClientMarginRequest. The result is False only
    ''' through Case Else.
    ''' </summary>
    Private Function ProcessBytesResMarginOthers(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes) As Boolean
        ProcessBytesResMarginOthers = True

        Try
            Select Case Msgcd

                Case mdlStructures.MessageCodes.LatestSPAN
                    ' Both latest-SPAN codes first send an empty FileDetails status to the socket,
                    ' then run the NSE or BSE SPAN handler, so the status always precedes the file
                    ' data.
                    SendSpanStatus(SocketID, mdlStructures.MessageCodes.FileDetails, "")
                    ProcessLatestSPAN(BytesRes, SocketID, Msgcd)


                Case mdlStructures.MessageCodes.BSEFNOLatestSPAN
                    SendSpanStatus(SocketID, mdlStructures.MessageCodes.FileDetails, "")
                    ProcessBSEFNOLatestSPAN(BytesRes, SocketID, Msgcd)

                Case mdlStructures.MessageCodes.MarginShortfall
                    ProcessMarginShortfallRequest(BytesRes, SocketID, Msgcd)

                Case mdlStructures.MessageCodes.FamilyWiseMarginShortfall
                    ProcessFamilyWiseMarginShortfallRequest(BytesRes, SocketID, Msgcd)

                Case mdlStructures.MessageCodes.NetMarginBranchWise
                    ProcessNetMarginBrWiseRequest(BytesRes, SocketID, Msgcd)


                Case mdlStructures.MessageCodes.NetMarginAllBranchWise
                    ProcessNetMarginAllBrWiseRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.BranchObligation
                    ProcessBranchObligationRequest(BytesRes, SocketID, Msgcd)

                Case mdlStructures.MessageCodes.BrObligationUni
                    ProcessObligationBranchRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.SummaryReport
                    ProcessSummaryReport(BytesRes, SocketID, Msgcd)

                Case mdlStructures.MessageCodes.SummaryReportPer
                    ProcessSummaryReportPer(BytesRes, SocketID, Msgcd)

                Case mdlStructures.MessageCodes.XM2MReport
                    ProcessXM2MReportRequest(BytesRes, SocketID, Msgcd)

                Case mdlStructures.MessageCodes.XM2MReportNew
                    ' XM2MReportNew is handled exactly like XM2MReport, same routine and same
                    ' arguments.
                    ProcessXM2MReportRequest(BytesRes, SocketID, Msgcd)

                Case mdlStructures.MessageCodes.ScripWiseMargin
                    ProcessScripMarginRequest(BytesRes, SocketID, Msgcd)

                Case mdlStructures.MessageCodes.ScripWiseClientMargin
                    ' The trailing 1 and 2 let one handler serve both the scrip-wise client view
                    ' and the all-clients view.
                    ProcessScripClientMarginRequest(BytesRes, SocketID, 1, Msgcd)

                Case mdlStructures.MessageCodes.AllClientsMargin
                    ProcessScripClientMarginRequest(BytesRes, SocketID, 2, Msgcd)

                Case mdlStructures.MessageCodes.ClientWiseScripMargin
                    ProcessClientWiseScripMarginRequest(BytesRes, SocketID, Msgcd)

                Case mdlStructures.MessageCodes.FNOM2MSummaryVDetail
                    ' The CRT handlers receive a segment tag and True; 'S1' is used here and for
                    ' the MCX-SX detail, 'S2' for the BSE detail, and the calculator table reuses
                    ' ProcessCRTRequest with 'M' and 'F'.
                    ProcessCRTRequest(BytesRes, SocketID, "S1", True, Msgcd)

                Case mdlStructures.MessageCodes.MCXSXFNOM2MSummaryVDetail
                    ProcessCRTMCXSXRequest(BytesRes, SocketID, "S1", True, Msgcd)

                Case mdlStructures.MessageCodes.FNOM2MBSESummaryVDetail
                    ProcessCRTRequest(BytesRes, SocketID, "S2", True, Msgcd)

                Case mdlStructures.MessageCodes.DGCXSummarydetails
                    ProcessDGCXSummary(BytesRes, SocketID, Msgcd)

                Case mdlStructures.MessageCodes.IntheMoneyOuttheMoneyI
                    ProcessIntheMoneyOuttheMoneyIDataRequest(BytesRes, SocketID, Msgcd)

                Case mdlStructures.MessageCodes.IntheMoneyOuttheMoneyII
                    ProcessIntheMoneyOuttheMoneyIIDataRequest(BytesRes, SocketID, Msgcd)


                Case mdlStructures.MessageCodes.MgnHistory ' Request To Get Client Margin History
                    ProcessClMgnHistoryRequest(BytesRes, SocketID, Msgcd)

                Case mdlStructures.MessageCodes.MgnHistoryDetails ' Request To Get Client Margin History
                    ProcessClMgnHistoryDetailsRequest(BytesRes, SocketID, Msgcd)

                Case mdlStructures.MessageCodes.MarginShortfallReply
                    ' MarginShortfallReply is answered by ProcessMarginShortfallReplyRequest in
                    ' this module, in 120-row packets.
                    ProcessMarginShortfallReplyRequest(BytesRes, SocketID, Msgcd)

                Case Else
                    ProcessBytesResMarginOthers = False
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Routes margin-calculator codes. The CRT codes pass 'F' (or 'M' for the older MarginCalc)
    ''' together with True to segment-specific CRT handlers. The MarginActualCalc codes go to
    ''' handlers in this module that build a position grid from the request, price each position and
    ''' run the matching SPAN routine.
    ''' </summary>
    Private Function ProcessBytesResMarginCalc(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes) As Boolean
        ProcessBytesResMarginCalc = True

        Try
            Select Case Msgcd

                Case mdlStructures.MessageCodes.MarginCalcScripData
                    ' MarginCalcScripData produces two replies from the same request bytes, the
                    ' scrip data first and then the expiry data with tag 'M', so the expiry reply
                    ' always follows the scrip reply.
                    ProcessMarginScrip(BytesRes, SocketID, Msgcd)
                    ProcessMarginExpiry(BytesRes, SocketID, "M", Msgcd)

                Case mdlStructures.MessageCodes.MarginCalc ' ProcessCRTRequest
                    ProcessCRTRequest(BytesRes, SocketID, "M", True, Msgcd)

                Case mdlStructures.MessageCodes.MarginCalcNew ' ProcessCRTRequest
                    ProcessCRTRequest(BytesRes, SocketID, "F", True, Msgcd)

                Case mdlStructures.MessageCodes.MarginCalcMCXCommNew ' ProcessCRTRequest
                    ProcessCRTMCXCommRequest(BytesRes, SocketID, "F", True, Msgcd)


                Case mdlStructures.MessageCodes.MarginCalcNSECurrNew ' ProcessCRTRequest
                    ProcessCRTNSECurrRequest(BytesRes, SocketID, "F", True, Msgcd)

                Case mdlStructures.MessageCodes.MarginCalcMCXCurrNew ' ProcessCRTRequest
                    ProcessCRTMCXCurrRequest(BytesRes, SocketID, "F", True, Msgcd)

                Case mdlStructures.MessageCodes.MarginCalcNCDEXCommNew ' ProcessCRTRequest
                    ProcessCRTNCDEXCommRequest(BytesRes, SocketID, "F", True, Msgcd)

                Case mdlStructures.MessageCodes.MarginCalcStPrice ' Request To Get St Price
                    ProcessMarginStPrice(BytesRes, SocketID, Msgcd)

                Case mdlStructures.MessageCodes.MarginActualCalc
                    ' The original actual-margin calculation; the New codes below each have their
                    ' own handler per segment.
                    ProcessActualMarginCalc(BytesRes, SocketID, Msgcd)

                Case mdlStructures.MessageCodes.MarginActualCalcNew
                    ProcessActualMarginCalcNew(BytesRes, SocketID, Msgcd)

                Case mdlStructures.MessageCodes.MarginActualCalcNewComm
                    ProcessMarginCalcCommNew(BytesRes, SocketID, Msgcd)

                Case mdlStructures.MessageCodes.MarginActualCalcNewNSEECurr
                    ProcessMarginCalcNSECurrNew(BytesRes, SocketID, Msgcd)

                Case mdlStructures.MessageCodes.MarginActualCalcNewNCDEXComm
                    ProcessMarginCalcNCDEXCommNew(BytesRes, SocketID, Msgcd)

                Case mdlStructures.MessageCodes.MarginActualCalcNewMCXCurr
                    ProcessMarginCalcMCXCurrNew(BytesRes, SocketID, Msgcd)

                Case mdlStructures.MessageCodes.OpenInterestAnalysis
                    ' OpenInterestAnalysis is routed from this table; its handler is further down
                    ' with the 40-row greek-style handlers.
                    ProcessOpenInterestAnalysisRequest(BytesRes, SocketID, Msgcd)

                Case Else
                    ' Only an unknown code reaches Case Else, which lets ProcessBytesResMargin try
                    ' the next table.
                    ProcessBytesResMarginCalc = False
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function


    ''' <summary>
    ''' Routes option-greek, greek calculator, risk manager, risk viewer and pledge codes. Every
    ''' greek handler except AddGreekPosn receives 2 as its type. Only ProcessOptionGreeksRequest
    ''' reads that value, and uses it to choose GreekCalculator over OptionGreeks as the reply code.
    ''' The OptionGreeks code itself passes 1.
    ''' </summary>
    Private Function ProcessBytesResOptionITMOTM(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes) As Boolean
        ProcessBytesResOptionITMOTM = True

        Try
            Select Case Msgcd


                Case mdlStructures.MessageCodes.OptionGreeks
                    ' Same handler as GreekCalculator below; 1 makes it reply under OptionGreeks
                    ' instead.
                    ProcessOptionGreeksRequest(BytesRes, SocketID, 1, Msgcd)

                Case mdlStructures.MessageCodes.GreekCalculator
                    ProcessOptionGreeksRequest(BytesRes, SocketID, 2, Msgcd)

                Case mdlStructures.MessageCodes.GreekCalculatorDetails
                    ProcessOptionGreeksDetailsRequest(BytesRes, SocketID, 2, Msgcd)

                Case mdlStructures.MessageCodes.GreekCalculatorStockFuture
                    ProcessStockFutureRequest(BytesRes, SocketID, 2, Msgcd)

                Case mdlStructures.MessageCodes.GreekCalculatorUser
                    ProcessOptionGreeksUserRequest(BytesRes, SocketID, 2, Msgcd)

                Case mdlStructures.MessageCodes.AddGreekPosn
                    ProcessAddGreekPosnRequest(BytesRes, SocketID, Msgcd)

                Case mdlStructures.MessageCodes.OptionGreek
                    ProcessOptionGreekRequest(BytesRes, SocketID, 2, Msgcd)

                Case mdlStructures.MessageCodes.OptionGreekPortFolio
                    ProcessOptionGreekPortFolioRequest(BytesRes, SocketID, 2, Msgcd)

                Case mdlStructures.MessageCodes.RiskManager
                    ProcessRiskManagerRequest(BytesRes, SocketID, 2, Msgcd)

                Case mdlStructures.MessageCodes.RiskViewer
                    ProcessRiskViewerRequest(BytesRes, SocketID, 2, Msgcd)

                Case mdlStructures.MessageCodes.PledgeNew
                    ' The first two pledge codes stream a compressed table; SavePledgeQty and
                    ' SaveReconcileQty save uploaded data and answer with a text message.
                    ProcessPledgeNewReport(BytesRes, SocketID, Msgcd)

                Case mdlStructures.MessageCodes.PledgeNewDetails
                    ProcessPledgeNewDetailsReport(BytesRes, SocketID, Msgcd)

                Case mdlStructures.MessageCodes.SavePledgeQty
                    ProcessSavePledgeQty(BytesRes, SocketID, Msgcd)

                Case mdlStructures.MessageCodes.PledgeAllocProcess
                    ProcessPledgeAllocation(BytesRes, SocketID, Msgcd)

                Case mdlStructures.MessageCodes.SaveReconcileQty
                    ProcessSaveReconcileQty(BytesRes, SocketID, Msgcd)

                Case Else
                    ' Last table tried; False here means ProcessBytesResMargin returns False for
                    ' the code.
                    ProcessBytesResOptionITMOTM = False
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Sends the FNO mark-to-market summary for every client returned by GetM2MFnoSummary; the
    ''' request bytes are not decoded. Rows go out 50 per packet under M2MFNOSummaryI. PktCount
    ''' starts at the number of packets and is lowered before each full packet is sent, so with 120
    ''' rows the packets carry 2, 1 and finally 0 for the last 20 rows. The client name travels in
    ''' SymbolSeries.
    ''' </summary>
    Public Sub ProcessM2MFnoSummary(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Dim oData As New ClassLibrary.mdlStructure.FuncResponse
        Dim DTM2MSum As DataTable
        Dim StM2MSum As New mdlStructures.M2MSummaryRes

        Try
            ' The request bytes are ignored; the report covers whatever rows the business layer
            ' returns.
            oData = g_oBusLogic.GetM2MFnoSummary()

            If oData.bStatus = True Then
                DTM2MSum = New DataTable
                ' The table comes from oRetObject; the New DataTable on the previous line is
                ' replaced at once.
                DTM2MSum = oData.oRetObject
                With StM2MSum
                    .M2MCFSummary = New mdlStructures.M2MSummary(49) {}
                    ' Ceiling of rows divided by 50: 0 rows give 0, 50 give 1 and 51 give 2.
                    .PktCount = Math.Ceiling(DTM2MSum.Rows.Count / 50)
                    Dim Indx As Integer
                    For i As Integer = 0 To DTM2MSum.Rows.Count - 1
                        ' Indx wraps every 50 rows, so row 50 goes into slot 0 of the second
                        ' packet.
                        Indx = i Mod 50
                        .M2MCFSummary(Indx).clientCode = DTM2MSum.Rows(i).Item("ClientCode").ToString()
                        ' SymbolSeries carries the client name in this report, not a scrip.
                        .M2MCFSummary(Indx).SymbolSeries = DTM2MSum.Rows(i).Item("ClientName").ToString()
                        ' Amounts are scaled by 100 before storing, so a ledger balance of 1234.56
                        ' is stored as 123456; the same scaling applies to every amount in this
                        ' loop.
                        .M2MCFSummary(Indx).LedBal = DTM2MSum.Rows(i).Item("LedBalFNO") * 100
                        .M2MCFSummary(Indx).FNOPosn = DTM2MSum.Rows(i).Item("FNOPosn") * 100
                        .M2MCFSummary(Indx).FNOM2M = DTM2MSum.Rows(i).Item("FNOM2M") * 100
                        .M2MCFSummary(Indx).OptPosn = DTM2MSum.Rows(i).Item("OptPosn") * 100
                        .M2MCFSummary(Indx).OptBuyPrem = DTM2MSum.Rows(i).Item("OptBuyPrem") * 100
                        .M2MCFSummary(Indx).OptSellPrem = DTM2MSum.Rows(i).Item("OptSellPrem") * 100
                        .M2MCFSummary(Indx).OptM2M = DTM2MSum.Rows(i).Item("OptMTM") * 100
                        .M2MCFSummary(Indx).IncDecMargin = DTM2MSum.Rows(i).Item("IncDecMargin") * 100
                        .M2MCFSummary(Indx).PDExposure = DTM2MSum.Rows(i).Item("PDExp") * 100
                        .M2MCFSummary(Indx).PDReq = DTM2MSum.Rows(i).Item("PDReq") * 100
                        ' A full packet is sent at every 50th row unless that row is also the
                        ' last; then the final send below carries it with PktCount 0, so exactly
                        ' 100 rows give packets marked 1 and 0 and no empty third packet.
                        If (i + 1) Mod 50 = 0 Then
                            If i <> DTM2MSum.Rows.Count - 1 Then
                                ' Lowering the count before sending makes the first of three
                                ' packets go out marked 2, so each packet tells how many more
                                ' follow.
                                .PktCount = .PktCount - 1
                                SendData2Clients(StM2MSum, mdlStructures.MessageCodes.M2MFNOSummaryI, SocketID)
                                ' ReDim without Preserve gives a fresh array of default entries,
                                ' so a short final packet does not repeat rows from the previous
                                ' packet in its unused slots.
                                ReDim .M2MCFSummary(49)
                            End If
                        End If
                    Next
                    ' The last packet always goes out with PktCount 0, even with no rows, in which
                    ' case the terminal receives one packet of 50 empty slots.
                    .PktCount = 0
                    SendData2Clients(StM2MSum, mdlStructures.MessageCodes.M2MFNOSummaryI, SocketID)
                End With
            Else
                ' When the business call fails, its own message is returned under the incoming
                ' request code.
                SendErrorMsg(SocketID, oData.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            ' Any exception while building or sending gives the terminal fixed text; packets
            ' already sent are not recalled.
            SendErrorMsg(SocketID, "Unable to Process M2M FNO Summary Request", Msgcd)
        End Try
    End Sub


    ''' <summary>
    ''' Sends the FNO summary detail for one client, whose code comes from the TradesRequest decoded
    ''' from the request bytes. Several fields carry columns under other names: SymbolSeries holds
    ''' the scrip, IncDecMargin holds LastRate, PDReq holds Span and PDExposure holds Exposure.
    ''' Paging is the same 50-row scheme as ProcessM2MFnoSummary, replying under M2MFNOSummaryDet.
    ''' </summary>
    Public Sub ProcessM2MFnoSummaryDetail(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Dim StFNOM2M As New mdlStructures.TradesRequest
        Dim oData As New ClassLibrary.mdlStructure.FuncResponse
        Dim DTM2MSum As DataTable
        Dim StM2MSum As New mdlStructures.M2MSummaryRes
        Try

            StFNOM2M = New mdlStructures.TradesRequest
            ' The New on the previous line only supplies the type for Bytes2Struct; the decoded
            ' structure replaces it.
            StFNOM2M = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, StFNOM2M.GetType)
            ' Only ClientCode from the decoded request is used.
            oData = g_oBusLogic.GetM2MFnoSummaryDetail(StFNOM2M.ClientCode)

            If oData.bStatus = True Then
                DTM2MSum = New DataTable
                DTM2MSum = oData.oRetObject
                With StM2MSum
                    .M2MCFSummary = New mdlStructures.M2MSummary(49) {}
                    .PktCount = Math.Ceiling(DTM2MSum.Rows.Count / 50)
                    Dim Indx As Integer
                    For i As Integer = 0 To DTM2MSum.Rows.Count - 1
                        Indx = i Mod 50
                        .M2MCFSummary(Indx).clientCode = DTM2MSum.Rows(i).Item("ClientCode").ToString()
                        .M2MCFSummary(Indx).SymbolSeries = DTM2MSum.Rows(i).Item("SymbolSeries").ToString()
                        ' IncDecMargin, PDReq and PDExposure are reused to carry last rate, SPAN
                        ' and exposure, each scaled by 100.
                        .M2MCFSummary(Indx).IncDecMargin = DTM2MSum.Rows(i).Item("LastRate") * 100
                        .M2MCFSummary(Indx).PDReq = DTM2MSum.Rows(i).Item("Span") * 100
                        .M2MCFSummary(Indx).PDExposure = DTM2MSum.Rows(i).Item("Exposure") * 100
                        ' Posn is scaled by 100 like the amounts around it.
                        .M2MCFSummary(Indx).Posn = DTM2MSum.Rows(i).Item("Posn") * 100

                        .M2MCFSummary(Indx).FNOPosn = DTM2MSum.Rows(i).Item("FNOPosn") * 100
                        .M2MCFSummary(Indx).FNOM2M = DTM2MSum.Rows(i).Item("FNOM2M") * 100
                        .M2MCFSummary(Indx).OptPosn = DTM2MSum.Rows(i).Item("OptPosn") * 100
                        .M2MCFSummary(Indx).OptBuyPrem = DTM2MSum.Rows(i).Item("OptBuyPrem") * 100
                        .M2MCFSummary(Indx).OptSellPrem = DTM2MSum.Rows(i).Item("OptSellPrem") * 100
                        .M2MCFSummary(Indx).OptM2M = DTM2MSum.Rows(i).Item("OptMTM") * 100
                        ' Same flush rule as ProcessM2MFnoSummary: every 50th row sends a full
                        ' packet unless it is the last row.
                        If (i + 1) Mod 50 = 0 Then
                            If i <> DTM2MSum.Rows.Count - 1 Then
                                .PktCount = .PktCount - 1
                                SendData2Clients(StM2MSum, mdlStructures.MessageCodes.M2MFNOSummaryDet, SocketID)
                                ReDim .M2MCFSummary(49)
                            End If
                        End If
                    Next
                    .PktCount = 0
                    SendData2Clients(StM2MSum, mdlStructures.MessageCodes.M2MFNOSummaryDet, SocketID)
                End With
            Else
                SendErrorMsg(SocketID, oData.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to M2M FNO Summary Detail Request", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the all-client FNO summary with initial and current SPAN and exposure margins from
    ''' GetM2MFnoSummaryAnt; the request bytes are not read. Packets are sent only when Type is 1,
    ''' the value the dispatcher passes for M2MFNOSummaryII. Paging is 50 rows per packet with
    ''' PktCount counting down to 0.
    ''' </summary>
    Public Sub ProcessM2MFnoSummaryAnt(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Type As Short, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim StSumm As New mdlStructures.ClientReq
        Dim oData As New ClassLibrary.mdlStructure.FuncResponse
        Dim DTM2MSum As DataTable
        Dim StM2MSum As New mdlStructures.M2MSummaryRes

        Try
            ' No filter is passed to the business call, so every client it returns is included.
            oData = g_oBusLogic.GetM2MFnoSummaryAnt()

            If oData.bStatus = True Then
                DTM2MSum = New DataTable
                DTM2MSum = oData.oRetObject
                With StM2MSum
                    .M2MCFSummary = New mdlStructures.M2MSummary(49) {}
                    .PktCount = Math.Ceiling(DTM2MSum.Rows.Count / 50)
                    Dim Indx As Integer
                    For i As Integer = 0 To DTM2MSum.Rows.Count - 1
                        Indx = i Mod 50
                        .M2MCFSummary(Indx).clientCode = DTM2MSum.Rows(i).Item("ClientCode").ToString()
                        .M2MCFSummary(Indx).SymbolSeries = DTM2MSum.Rows(i).Item("ClientName").ToString()
                        ' CustCode is carried alongside the client code and name.
                        .M2MCFSummary(Indx).CustCode = DTM2MSum.Rows(i).Item("CustCode").ToString()
                        .M2MCFSummary(Indx).LedBal = DTM2MSum.Rows(i).Item("LedBalFNO") * 100
                        ' InitSMgn and InitEMgn carry the initial SPAN and exposure margins and
                        ' CurrSMgn and CurrEMgn the current ones, all scaled by 100.
                        .M2MCFSummary(Indx).InitSMgn = DTM2MSum.Rows(i).Item("InitSPANMgn") * 100
                        .M2MCFSummary(Indx).InitEMgn = DTM2MSum.Rows(i).Item("InitExpMgn") * 100
                        .M2MCFSummary(Indx).FNOM2M = DTM2MSum.Rows(i).Item("FNOMTM") * 100
                        .M2MCFSummary(Indx).OptBuyPrem = DTM2MSum.Rows(i).Item("OptBuyPrem") * 100
                        .M2MCFSummary(Indx).OptSellPrem = DTM2MSum.Rows(i).Item("OptSellPrem") * 100
                        .M2MCFSummary(Indx).OptM2M = DTM2MSum.Rows(i).Item("OptMTM") * 100
                        .M2MCFSummary(Indx).CurrSMgn = DTM2MSum.Rows(i).Item("SPANMgn") * 100
                        .M2MCFSummary(Indx).CurrEMgn = DTM2MSum.Rows(i).Item("ExposureMgn") * 100
                        If (i + 1) Mod 50 = 0 Then
                            If i <> DTM2MSum.Rows.Count - 1 Then
                                ' The ReDim sits inside this Type check too, so the array is reset
                                ' only after a packet has actually been sent.
                                If Type = 1 Then
                                    .PktCount = .PktCount - 1
                                    SendData2Clients(StM2MSum, mdlStructures.MessageCodes.M2MFNOSummaryII, SocketID)
                                    ReDim .M2MCFSummary(49)
                                End If
                            End If
                        End If
                    Next
                    .PktCount = 0
                    ' The final packet also goes out only for Type 1, with PktCount 0.
                    If Type = 1 Then
                        SendData2Clients(StM2MSum, mdlStructures.MessageCodes.M2MFNOSummaryII, SocketID)
                    End If
                End With
            Else
                SendErrorMsg(SocketID, oData.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to M2M Process FNO Summary Request", MsgCd)
        End Try
    End Sub


    ''' <summary>
    ''' Builds the filtered FNO mark-to-market summary for the ClientReq decoded from the request.
    ''' Type chooses both the source and the reply code: 2 and 3 read GetFNOM2MSummaryIII and reply
    ''' under FNOM2MSummaryIII or FNOM2MSummaryV, while 4 and 5 read GetFNOBSEM2MSummaryIII and
    ''' reply under FNOM2MBSEFnoSummaryV or FNOBSEM2MSummaryIII. Because the sources can return
    ''' different column sets, most fields are copied only when their column exists. Paging is 50
    ''' rows per packet with PktCount counting down to 0.
    ''' </summary>
    Public Sub ProcessFNOM2MSummaryIII(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Type As Short, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim StSumm As New mdlStructures.ClientReq
        Dim oData As New ClassLibrary.mdlStructure.FuncResponse
        Dim DTM2MSum As DataTable
        Dim StM2MSum As New mdlStructures.M2MSummaryRes

        Try
            StSumm = New mdlStructures.ClientReq
            ' The decoded ClientReq is passed whole to the business layer; this routine reads none
            ' of its fields itself.
            StSumm = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, StSumm.GetType)

            ' Types 2 and 3 read the first source and types 4 and 5 the BSE source, matching the
            ' codes the dispatcher maps to them.
            If Type = 2 Or Type = 3 Then
                oData = g_oBusLogic.GetFNOM2MSummaryIII(StSumm)
            ElseIf Type = 4 Or Type = 5 Then
                oData = g_oBusLogic.GetFNOBSEM2MSummaryIII(StSumm)

            Else

            End If

            ' The same row mapping is used for all four types; only the optional columns differ by
            ' source.
            If oData.bStatus = True Then
                DTM2MSum = New DataTable
                DTM2MSum = oData.oRetObject
                With StM2MSum
                    .M2MCFSummary = New mdlStructures.M2MSummary(49) {}
                    .PktCount = Math.Ceiling(DTM2MSum.Rows.Count / 50)
                    Dim Indx As Integer
                    For i As Integer = 0 To DTM2MSum.Rows.Count - 1
                        Indx = i Mod 50
                        With .M2MCFSummary(Indx)
                            ' Codes, names and the other text fields in this block are trimmed
                            ' before copying.
                            .clientCode = DTM2MSum.Rows(i).Item("ClientCode").ToString.Trim()
                            .Clientname = DTM2MSum.Rows(i).Item("ClientName").ToString().Trim()
                            .CustCode = DTM2MSum.Rows(i).Item("CustCode").ToString().Trim()
                            ' The amounts read without a column check must exist in every source
                            ' used by the four types, or the row access throws and the terminal
                            ' gets the error text from the catch.
                            .LedBal = DTM2MSum.Rows(i).Item("LedBalFNO") * 100
                            .InitSMgn = DTM2MSum.Rows(i).Item("InitSPANMgn") * 100
                            .InitEMgn = DTM2MSum.Rows(i).Item("InitExpMgn") * 100
                            .FNOM2M = DTM2MSum.Rows(i).Item("FNOMTM") * 100
                            .OptBuyPrem = DTM2MSum.Rows(i).Item("OptBuyPrem") * 100
                            .OptSellPrem = DTM2MSum.Rows(i).Item("OptSellPrem") * 100
                            ' IndexOf returns -1 for an absent column; the check is needed because
                            ' reading a missing column by name through DataRow.Item throws, which
                            ' would abort the whole report through the catch.
                            If Not DTM2MSum.Columns.IndexOf("OptBSPrem") = -1 Then
                                .OptBSPrem = DTM2MSum.Rows(i).Item("OptBSPrem") * 100
                            End If
                            If Not DTM2MSum.Columns.IndexOf("OptM2M") = -1 Then
                                .OptM2M = DTM2MSum.Rows(i).Item("OptM2M") * 100
                            End If

                            .CurrSMgn = DTM2MSum.Rows(i).Item("SPANMgn") * 100
                            .CurrEMgn = DTM2MSum.Rows(i).Item("ExposureMgn") * 100
                            If Not DTM2MSum.Columns.IndexOf("Collateral") = -1 Then
                                ' MktLot carries the Collateral column here and OptPosn below
                                ' carries OptLiqValue, so these field names do not describe what
                                ' they hold in this reply.
                                .MktLot = DTM2MSum.Rows(i).Item("Collateral") * 100
                            End If
                            If Not DTM2MSum.Columns.IndexOf("OptLiqValue") = -1 Then
                                .OptPosn = DTM2MSum.Rows(i).Item("OptLiqValue") * 100
                            End If
                            If Not DTM2MSum.Columns.IndexOf("CollateralAHC") = -1 Then
                                ' More fields carry other columns: LedBalColl takes CollateralAHC,
                                ' PDReq takes M2MPerc, TotalCurrMgn takes MarginPerc and
                                ' CombinedLed takes TDayBal, each scaled by 100.
                                .LedBalColl = DTM2MSum.Rows(i).Item("CollateralAHC") * 100
                            End If
                            If Not DTM2MSum.Columns.IndexOf("M2MPerc") = -1 Then
                                .PDReq = DTM2MSum.Rows(i).Item("M2MPerc") * 100
                            End If
                            If Not DTM2MSum.Columns.IndexOf("MarginPerc") = -1 Then
                                .TotalCurrMgn = DTM2MSum.Rows(i).Item("MarginPerc") * 100
                            End If
                            If Not DTM2MSum.Columns.IndexOf("DayObligation") = -1 Then
                                .M2MDayObligation = DTM2MSum.Rows(i).Item("DayObligation") * 100
                            End If
                            If Not DTM2MSum.Columns.IndexOf("NetObligation") = -1 Then
                                .M2MNetObligation = DTM2MSum.Rows(i).Item("NetObligation") * 100
                            End If
                            If Not DTM2MSum.Columns.IndexOf("TDayBal") = -1 Then
                                .CombinedLed = DTM2MSum.Rows(i).Item("TDayBal") * 100
                            End If
                            If Not DTM2MSum.Columns.IndexOf("NETM2M") = -1 Then
                                .NETM2M = DTM2MSum.Rows(i).Item("NETM2M") * 100
                            End If
                            If Not DTM2MSum.Columns.IndexOf("StockValue") = -1 Then
                                ' StockValue is converted with Conv2Dbl and not scaled by 100,
                                ' unlike the amounts around it; bansc and nearexpiry below are
                                ' copied as they come.
                                .StockValue = ClassLibrary.mdlCommon.Conv2Dbl(DTM2MSum.Rows(i).Item("StockValue"))
                            End If
                            If Not DTM2MSum.Columns.IndexOf("bansc") = -1 Then
                                .bansc = DTM2MSum.Rows(i).Item("bansc")
                            End If
                            If Not DTM2MSum.Columns.IndexOf("nearexpiry") = -1 Then
                                .nearexpiry = DTM2MSum.Rows(i).Item("nearexpiry")
                            Else
                                ' A missing nearexpiry column gives an explicit 0.
                                .nearexpiry = 0
                            End If
                            If Not DTM2MSum.Columns.IndexOf("IncDecSpanMgn") = -1 Then
                                .IncDecSpanMgn = DTM2MSum.Rows(i).Item("IncDecSpanMgn") * 100
                            Else
                                ' A missing IncDec column is marked with Long.MaxValue rather than
                                ' 0, so an absent figure stays distinguishable from a real zero
                                ' change; the exposure and total fields below use the same marker.
                                .IncDecSpanMgn = Long.MaxValue
                            End If
                            If Not DTM2MSum.Columns.IndexOf("IncDecExpMgn") = -1 Then
                                .IncDecExpMgn = DTM2MSum.Rows(i).Item("IncDecExpMgn") * 100
                            Else
                                .IncDecExpMgn = Long.MaxValue
                            End If
                            If Not DTM2MSum.Columns.IndexOf("IncDecTotalMgn") = -1 Then
                                .IncDecTotalMgn = DTM2MSum.Rows(i).Item("IncDecTotalMgn") * 100
                            Else
                                .IncDecTotalMgn = Long.MaxValue
                            End If
                            If Not DTM2MSum.Columns.IndexOf("shortmargin") = -1 Then
                                .shortmargin = DTM2MSum.Rows(i).Item("shortmargin") * 100
                            End If
                            If Not DTM2MSum.Columns.IndexOf("FamilyCode") = -1 Then
                                ' Family, branch and dealer codes are copied only when the source
                                ' supplies them and are trimmed.
                                .FamilyCode = DTM2MSum.Rows(i).Item("FamilyCode").ToString.Trim()
                            End If
                            If Not DTM2MSum.Columns.IndexOf("BranchCode") = -1 Then
                                .BranchCode = DTM2MSum.Rows(i).Item("BranchCode").ToString.Trim()
                            End If
                            If Not DTM2MSum.Columns.IndexOf("DealerId") = -1 Then
                                .DealerId = DTM2MSum.Rows(i).Item("DealerId").ToString.Trim()
                            End If

                            If Not DTM2MSum.Columns.IndexOf("RMName") = -1 Then
                                ' BranchName receives the RMName column.
                                .BranchName = DTM2MSum.Rows(i).Item("RMName").ToString.Trim()
                            End If
                            If Not DTM2MSum.Columns.IndexOf("ChequeReceived") = -1 Then
                                .ChequeReceived = DTM2MSum.Rows(i).Item("ChequeReceived") * 100
                            End If
                            If Not DTM2MSum.Columns.IndexOf("BenAHC") = -1 Then
                                .BenAHC = DTM2MSum.Rows(i).Item("BenAHC") * 100
                            End If
                            If Not DTM2MSum.Columns.IndexOf("DPAHC") = -1 Then
                                .DPAHC = DTM2MSum.Rows(i).Item("DPAHC") * 100
                            End If
                            If Not DTM2MSum.Columns.IndexOf("AddExpMgn") = -1 Then
                                .AddExpMgn = DTM2MSum.Rows(i).Item("AddExpMgn") * 100
                            End If
                            If Not DTM2MSum.Columns.IndexOf("TotalLedBal") = -1 Then
                                ' TotLedBal takes TotalLedBal, scaled by 100.
                                .TotLedBal = DTM2MSum.Rows(i).Item("TotalLedBal") * 100
                            End If
                        End With
                        ' Flush rule as in the other summaries; the packet goes out under the code
                        ' chosen by Type, and the ReDim runs after whichever send was made.
                        If (i + 1) Mod 50 = 0 Then
                            If i <> DTM2MSum.Rows.Count - 1 Then
                                .PktCount = .PktCount - 1
                                If Type = 2 Then
                                    SendData2Clients(StM2MSum, mdlStructures.MessageCodes.FNOM2MSummaryIII, SocketID)
                                ElseIf Type = 3 Then
                                    SendData2Clients(StM2MSum, mdlStructures.MessageCodes.FNOM2MSummaryV, SocketID)
                                ElseIf Type = 4 Then
                                    SendData2Clients(StM2MSum, mdlStructures.MessageCodes.FNOM2MBSEFnoSummaryV, SocketID)
                                ElseIf Type = 5 Then
                                    SendData2Clients(StM2MSum, mdlStructures.MessageCodes.FNOBSEM2MSummaryIII, SocketID)
                                End If
                                ReDim .M2MCFSummary(49)
                            End If
                        End If
                    Next
                    ' The final packet uses the same Type-to-code mapping; for example 130 rows
                    ' with Type 3 give FNOM2MSummaryV packets marked 2, 1 and 0, the last holding
                    ' 30 rows.
                    .PktCount = 0
                    If Type = 2 Then
                        SendData2Clients(StM2MSum, mdlStructures.MessageCodes.FNOM2MSummaryIII, SocketID)
                    ElseIf Type = 3 Then
                        SendData2Clients(StM2MSum, mdlStructures.MessageCodes.FNOM2MSummaryV, SocketID)
                    ElseIf Type = 4 Then
                        SendData2Clients(StM2MSum, mdlStructures.MessageCodes.FNOM2MBSEFnoSummaryV, SocketID)
                    ElseIf Type = 5 Then
                        SendData2Clients(StM2MSum, mdlStructures.MessageCodes.FNOBSEM2MSummaryIII, SocketID)
                    Else

                    End If
                End With
            Else
                ' Source failure returns the business layer's message under the incoming code.
                SendErrorMsg(SocketID, oData.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to  Process FNO M2M Summary Request", MsgCd)
        End Try
    End Sub


    ''' <summary>
    ''' Sends the MTM FNO summary for the decoded ClientReq from GetMTMFNOSummary, always replying
    ''' under MTMFNOSUMMARY; the Type argument is not read. Unlike ProcessFNOM2MSummaryIII, the BOD,
    ''' CURRENT, SpanSf and OverAllShortFall columns are read without a column check, so a source
    ''' without them makes the row access throw and the terminal receives the error text from the
    ''' catch instead. Paging is 50 rows per packet.
    ''' </summary>
    Public Sub ProcessMTMFNOSUMMARY(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Type As Short, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim StSumm As New mdlStructures.ClientReq
        Dim oData As New ClassLibrary.mdlStructure.FuncResponse
        Dim DTM2MSum As DataTable
        Dim StM2MSum As New mdlStructures.M2MSummaryRes

        Try
            StSumm = New mdlStructures.ClientReq
            StSumm = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, StSumm.GetType)
            ' The decoded request is handed whole to the business layer.
            oData = g_oBusLogic.GetMTMFNOSummary(StSumm)

            If oData.bStatus = True Then
                DTM2MSum = New DataTable
                DTM2MSum = oData.oRetObject
                With StM2MSum
                    .M2MCFSummary = New mdlStructures.M2MSummary(49) {}
                    .PktCount = Math.Ceiling(DTM2MSum.Rows.Count / 50)
                    Dim Indx As Integer
                    For i As Integer = 0 To DTM2MSum.Rows.Count - 1
                        Indx = i Mod 50
                        With .M2MCFSummary(Indx)
                            .clientCode = DTM2MSum.Rows(i).Item("ClientCode").ToString.Trim()
                            ' SymbolSeries carries ClientName in this reply.
                            .SymbolSeries = DTM2MSum.Rows(i).Item("ClientName").ToString().Trim()
                            .CustCode = DTM2MSum.Rows(i).Item("CustCode").ToString().Trim()
                            .LedBal = DTM2MSum.Rows(i).Item("LedBalFNO") * 100
                            .InitSMgn = DTM2MSum.Rows(i).Item("InitSPANMgn") * 100
                            .InitEMgn = DTM2MSum.Rows(i).Item("InitExpMgn") * 100
                            .FNOM2M = DTM2MSum.Rows(i).Item("FNOMTM") * 100
                            .OptBuyPrem = DTM2MSum.Rows(i).Item("OptBuyPrem") * 100
                            .OptSellPrem = DTM2MSum.Rows(i).Item("OptSellPrem") * 100
                            .OptM2M = DTM2MSum.Rows(i).Item("OptMTM") * 100
                            .CurrSMgn = DTM2MSum.Rows(i).Item("SPANMgn") * 100
                            .CurrEMgn = DTM2MSum.Rows(i).Item("ExposureMgn") * 100
                            ' BOD, current, SPAN shortfall and overall shortfall are scaled by 100
                            ' like the margins.
                            .BOD = DTM2MSum.Rows(i).Item("BOD") * 100
                            .current = DTM2MSum.Rows(i).Item("CURRENT") * 100
                            .spansf = DTM2MSum.Rows(i).Item("SpanSf") * 100
                            .OverallShortFall = DTM2MSum.Rows(i).Item("OverAllShortFall") * 100
                            ' From here on, columns are optional and copied only when present,
                            ' with the same Collateral-to-MktLot and OptLiqValue-to-OptPosn
                            ' mapping as ProcessFNOM2MSummaryIII.
                            If Not DTM2MSum.Columns.IndexOf("Collateral") = -1 Then
                                .MktLot = DTM2MSum.Rows(i).Item("Collateral") * 100
                            End If
                            If Not DTM2MSum.Columns.IndexOf("OptLiqValue") = -1 Then
                                .OptPosn = DTM2MSum.Rows(i).Item("OptLiqValue") * 100
                            End If
                            If Not DTM2MSum.Columns.IndexOf("CollateralAHC") = -1 Then
                                .LedBalColl = DTM2MSum.Rows(i).Item("CollateralAHC") * 100
                            End If
                            If Not DTM2MSum.Columns.IndexOf("M2MPerc") = -1 Then
                                .PDReq = DTM2MSum.Rows(i).Item("M2MPerc") * 100
                            End If
                            If Not DTM2MSum.Columns.IndexOf("MarginPerc") = -1 Then
                                .TotalCurrMgn = DTM2MSum.Rows(i).Item("MarginPerc") * 100
                            End If
                            If Not DTM2MSum.Columns.IndexOf("shortfallper") = -1 Then
                                .ShortFallper = DTM2MSum.Rows(i).Item("shortfallper") * 100
                            End If
                            If Not DTM2MSum.Columns.IndexOf("UnrealizedAmt") = -1 Then
                                .ShortFallper = DTM2MSum.Rows(i).Item("UnrealizedAmt") * 100
                            End If

                        End With
                        ' Every 50th row sends a full packet under MTMFNOSUMMARY unless it is the
                        ' last row.
                        If (i + 1) Mod 50 = 0 Then
                            If i <> DTM2MSum.Rows.Count - 1 Then
                                .PktCount = .PktCount - 1
                                SendData2Clients(StM2MSum, mdlStructures.MessageCodes.MTMFNOSUMMARY, SocketID)
                                ReDim .M2MCFSummary(49)
                            End If
                        End If
                    Next
                    .PktCount = 0
                    SendData2Clients(StM2MSum, mdlStructures.MessageCodes.MTMFNOSUMMARY, SocketID)
                End With
            Else
                SendErrorMsg(SocketID, oData.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to  Process FNO M2M Summary Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Sends per-scrip detail for one client, whose code is taken from the decoded TradesRequest.
    ''' Type 1 replies under M2MFNOSummaryAntDet and Type 2 under M2MFNOSummaryVenDet. Paging is 50
    ''' rows per packet with PktCount counting down to 0. MktLot is copied unscaled while LastRate
    ''' and the margins are scaled by 100.
    ''' </summary>
    Public Sub ProcessM2MFnoSummaryAntDetail(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Type As Short, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim StFNOM2M As New mdlStructures.TradesRequest
        Dim oData As New ClassLibrary.mdlStructure.FuncResponse
        Dim DTM2MSum As DataTable
        Dim StM2MSum As New mdlStructures.M2MSummaryRes
        Try

            StFNOM2M = New mdlStructures.TradesRequest
            StFNOM2M = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, StFNOM2M.GetType)
            ' Only ClientCode from the request is used to select the rows.
            oData = g_oBusLogic.GetM2MFnoSummaryAntDetail(StFNOM2M.ClientCode)

            If oData.bStatus = True Then
                DTM2MSum = New DataTable
                DTM2MSum = oData.oRetObject
                With StM2MSum
                    .M2MCFSummary = New mdlStructures.M2MSummary(49) {}
                    .PktCount = Math.Ceiling(DTM2MSum.Rows.Count / 50)
                    Dim Indx As Integer
                    For i As Integer = 0 To DTM2MSum.Rows.Count - 1
                        Indx = i Mod 50
                        .M2MCFSummary(Indx).clientCode = DTM2MSum.Rows(i).Item("ClientCode").ToString()
                        ' SymbolSeries carries the scrip of each detail row.
                        .M2MCFSummary(Indx).SymbolSeries = DTM2MSum.Rows(i).Item("SymbolSeries").ToString()
                        .M2MCFSummary(Indx).InitSMgn = DTM2MSum.Rows(i).Item("InitSPANMgn") * 100
                        .M2MCFSummary(Indx).InitEMgn = DTM2MSum.Rows(i).Item("InitExpMgn") * 100
                        .M2MCFSummary(Indx).FNOM2M = DTM2MSum.Rows(i).Item("FNOMTM") * 100
                        .M2MCFSummary(Indx).OptBuyPrem = DTM2MSum.Rows(i).Item("OptBuyPrem") * 100
                        .M2MCFSummary(Indx).OptSellPrem = DTM2MSum.Rows(i).Item("OptSellPrem") * 100
                        .M2MCFSummary(Indx).OptM2M = DTM2MSum.Rows(i).Item("OptMTM") * 100
                        .M2MCFSummary(Indx).CurrSMgn = DTM2MSum.Rows(i).Item("SPANMgn") * 100
                        .M2MCFSummary(Indx).CurrEMgn = DTM2MSum.Rows(i).Item("ExposureMgn") * 100
                        ' MktLot is a count and is copied without the 100 scaling used for the
                        ' amounts.
                        .M2MCFSummary(Indx).MktLot = DTM2MSum.Rows(i).Item("MktLot")
                        .M2MCFSummary(Indx).LastRate = DTM2MSum.Rows(i).Item("LastRate") * 100
                        If (i + 1) Mod 50 = 0 Then
                            If i <> DTM2MSum.Rows.Count - 1 Then
                                .PktCount = .PktCount - 1
                                ' The reply code depends on Type; with any other Type the count is
                                ' lowered but nothing is sent and the array is not reset.
                                If Type = 1 Then
                                    SendData2Clients(StM2MSum, mdlStructures.MessageCodes.M2MFNOSummaryAntDet, SocketID)
                                    ReDim .M2MCFSummary(49)
                                ElseIf Type = 2 Then
                                    SendData2Clients(StM2MSum, mdlStructures.MessageCodes.M2MFNOSummaryVenDet, SocketID)
                                    ReDim .M2MCFSummary(49)
                                End If
                            End If
                        End If
                    Next
                    ' The final packet is marked 0 and sent under the same Type-dependent code.
                    .PktCount = 0
                    If Type = 1 Then
                        SendData2Clients(StM2MSum, mdlStructures.MessageCodes.M2MFNOSummaryAntDet, SocketID)
                        ReDim .M2MCFSummary(49)
                    ElseIf Type = 2 Then
                        SendData2Clients(StM2MSum, mdlStructures.MessageCodes.M2MFNOSummaryVenDet, SocketID)
                        ReDim .M2MCFSummary(49)
                    End If


                End With
            Else
                SendErrorMsg(SocketID, oData.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to M2M FNO Summary Detail Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Computes SPAN and exposure margin for a client's existing FNO positions plus positions sent
    ''' in the request. The first position's clientCode selects the base rows from
    ''' GetActualMarginCalc. Each request position with a client code is appended as a new row
    ''' priced from the cash market, and the grid is sorted by Contract. CalcSpanExpSingleClient
    ''' then produces per-scrip margins, which are sent 50 per packet under MarginActualCalc.
    ''' </summary>
    Public Sub ProcessActualMarginCalc(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Dim dtMarginPos As System.Data.DataTable
        Dim StMargineReq As mdlStructures.MarginPositionRes
        Dim FuncRes As New ClassLibrary.mdlStructure.FuncResponse
        Dim StMarginRes As mdlStructures.MarginPositionRes
        Dim dtGridData As System.Data.DataTable
        Dim dvData As System.Data.DataView
        Dim dtMargin As DataTable

        Try

            StMargineReq = New mdlStructures.MarginPositionRes


            ' The request is decoded as a MarginPositionRes, whose MarginPos array holds the
            ' positions to add.
            StMargineReq = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, StMargineReq.GetType)
            dtMarginPos = New DataTable
            ' Only MarginPos(0).clientCode is passed to the business layer, so the base rows are
            ' fetched for that one client.
            FuncRes = g_oBusLogic.GetActualMarginCalc(StMargineReq.MarginPos(0).clientCode)
            If FuncRes.bStatus = True Then
                dtGridData = New DataTable
                dtGridData = FuncRes.oRetObject
                ' The Int16 loop covers every slot of the decoded array; slots with an empty
                ' clientCode are skipped, so unused entries add no rows.
                For i As Int16 = 0 To StMargineReq.MarginPos.GetUpperBound(0)
                    If Not StMargineReq.MarginPos(i).clientCode.ToString = "" Then
                        Dim xTScripName As String = StMargineReq.MarginPos(i).ScripCodeNse.Trim
                        ' MINIFTY positions are priced with NIFTY's last rate; only the lookup
                        ' name changes, and the Contract column keeps MINIFTY.
                        If StMargineReq.MarginPos(i).ScripCodeNse.Trim = "MINIFTY" Then
                            xTScripName = "NIFTY"
                        End If
                        Dim clsFSO As New ClassLibrary.clsADO
                        ' Reads the latest cash-segment price (ExchType 'C', Exch 'N') for the
                        ' name, newest LastTradeTime first; single quotes are doubled so a name
                        ' containing one stays inside the SQL string literal.
                        Dim strLTP As String = "SELECT TOP 1 LastRate FROM ScripMaster WITH(NOLOCK) WHERE ExchType='C' AND Exch='N' AND Name='" & xTScripName.Trim.Replace("'", "''") & "' Order By LastTradeTime Desc "
                        Dim dtLTP As DataTable = clsFSO.GetDataTable(strLTP, g_sConnStr)
                        Dim drNew As DataRow
                        ' NewRow gives a row with the grid's schema; it only joins the table at
                        ' Rows.Add below.
                        drNew = dtGridData.NewRow
                        drNew("ClientCode") = StMargineReq.MarginPos(i).clientCode.Trim
                        drNew("Contract") = StMargineReq.MarginPos(i).ScripCodeNse.Trim
                        drNew("Contract1") = StMargineReq.MarginPos(i).ScripCodeNse.Trim
                        drNew("opttype") = StMargineReq.MarginPos(i).Instrument.Trim
                        ' Expiry arrives as seconds counted from 1980 and is stored as year and
                        ' month only (yyyyMM); the newer calculators below store yyyyMMdd.
                        drNew("expiry") = Format(ClassLibrary.mdlCommon.SecondsFrom1980ToDt(StMargineReq.MarginPos(i).Expiry), "yyyyMM")
                        drNew("strikeprice") = StMargineReq.MarginPos(i).StrikePrice
                        drNew("qty") = StMargineReq.MarginPos(i).TradedQty
                        ' With no price row, LastRate stays unset in the new row.
                        If dtLTP.Rows.Count > 0 Then
                            drNew("LastRate") = dtLTP.Rows(0)("LastRate")
                        End If
                        dtGridData.Rows.Add(drNew)
                    End If
                Next
                ' The DataView sorts on Contract and ToTable copies the rows out in that order, so
                ' the appended positions sit among the fetched ones before the SPAN call.
                dvData = New DataView(dtGridData, "", "Contract", DataViewRowState.CurrentRows)
                dtGridData = dvData.ToTable()

                ' The loop below reads ClientCode, ScripName, SpanMgn and ExposureMgn from the
                ' table this SPAN routine returns.
                dtMargin = xSPAN.mdlSPAN.CalcSpanExpSingleClient(dtGridData, "ScripCodeNse", "ClientCode", True, True)
                Dim StM2MSum As New mdlStructures.M2MSummaryRes
                With StM2MSum
                    .M2MCFSummary = New mdlStructures.M2MSummary(49) {}
                    .PktCount = Math.Ceiling(dtGridData.Rows.Count / 50)
                    Dim Indx As Integer
                    For i As Integer = 0 To dtMargin.Rows.Count - 1
                        Indx = i Mod 50
                        .M2MCFSummary(Indx).clientCode = dtMargin.Rows(i).Item("ClientCode").ToString()
                        .M2MCFSummary(Indx).SymbolSeries = dtMargin.Rows(i).Item("ScripName").ToString()
                        ' SPAN and exposure margins go into the Init fields, scaled by 100.
                        .M2MCFSummary(Indx).InitSMgn = dtMargin.Rows(i).Item("SpanMgn") * 100
                        .M2MCFSummary(Indx).InitEMgn = dtMargin.Rows(i).Item("ExposureMgn") * 100
                        If (i + 1) Mod 50 = 0 Then
                            If i <> dtMargin.Rows.Count - 1 Then
                                .PktCount = .PktCount - 1
                                ' Result rows are flushed every 50 under MarginActualCalc, with
                                ' the same last-row rule as the summaries.
                                SendData2Clients(StM2MSum, mdlStructures.MessageCodes.MarginActualCalc, SocketID)
                                ReDim .M2MCFSummary(49)
                            End If
                        End If
                    Next
                    .PktCount = 0
                    SendData2Clients(StM2MSum, mdlStructures.MessageCodes.MarginActualCalc, SocketID)
                End With
            Else
                ' If the base positions cannot be fetched, the business message is returned and no
                ' SPAN calculation runs.
                SendErrorMsg(SocketID, FuncRes.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Margin Expiry Request", Msgcd)
        End Try
    End Sub



    ''' <summary>
    ''' Newer actual-margin calculation. GetActualMarginCalc is still called for
    ''' MarginPos(0).clientCode, but only its schema is kept, so the grid holds just the positions
    ''' from the request. Last rates come from GetLastRateCalc using expiry, instrument and name,
    ''' and expiry is stored as yyyyMMdd. No sort is applied. The reply under MarginActualCalcNew
    ''' also carries additional exposure margin.
    ''' </summary>
    Public Sub ProcessActualMarginCalcNew(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Dim dtMarginPos As System.Data.DataTable
        Dim StMargineReq As mdlStructures.MarginPositionRes
        Dim FuncRes, FuncRes1 As New ClassLibrary.mdlStructure.FuncResponse
        Dim StMarginRes As mdlStructures.MarginPositionRes
        Dim dtGridData, dtGridDataActual As System.Data.DataTable
        Dim dtMargin As DataTable

        Try

            StMargineReq = New mdlStructures.MarginPositionRes


            StMargineReq = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, StMargineReq.GetType)
            dtMarginPos = New DataTable
            FuncRes = g_oBusLogic.GetActualMarginCalc(StMargineReq.MarginPos(0).clientCode)
            If FuncRes.bStatus = True Then
                dtGridData = New DataTable
                dtGridDataActual = FuncRes.oRetObject
                ' Clone copies the columns and constraints but no rows, so the fetched positions
                ' are not part of the calculation.
                dtGridData = dtGridDataActual.Clone()
                For i As Int16 = 0 To StMargineReq.MarginPos.GetUpperBound(0)
                    If Not StMargineReq.MarginPos(i).clientCode.ToString = "" Then
                        Dim xTScripName As String = StMargineReq.MarginPos(i).ScripCodeNse.Trim
                        Dim clsFSO As New ClassLibrary.clsADO

                        ' The business layer chooses the rate from the position's expiry,
                        ' instrument and name; its oRetObject is read as a DataTable without a
                        ' bStatus check.
                        FuncRes1 = g_oBusLogic.GetLastRateCalc(StMargineReq.MarginPos(i).Expiry, StMargineReq.MarginPos(i).Instrument, xTScripName.Trim)
                        Dim dtLTP As DataTable = FuncRes1.oRetObject
                        Dim drNew As DataRow
                        drNew = dtGridData.NewRow
                        drNew("ClientCode") = StMargineReq.MarginPos(i).clientCode.Trim
                        drNew("Contract") = StMargineReq.MarginPos(i).ScripCodeNse.Trim
                        drNew("Contract1") = StMargineReq.MarginPos(i).ScripCodeNse.Trim
                        drNew("opttype") = StMargineReq.MarginPos(i).Instrument.Trim
                        ' Expiry is kept to the day (yyyyMMdd), unlike the yyyyMM of
                        ' ProcessActualMarginCalc.
                        drNew("expiry") = Format(ClassLibrary.mdlCommon.SecondsFrom1980ToDt(StMargineReq.MarginPos(i).Expiry), "yyyyMMdd")
                        drNew("strikeprice") = StMargineReq.MarginPos(i).StrikePrice
                        drNew("qty") = StMargineReq.MarginPos(i).TradedQty
                        If dtLTP.Rows.Count > 0 Then
                            drNew("LastRate") = dtLTP.Rows(0)("LastRate")
                        End If
                        dtGridData.Rows.Add(drNew)
                    End If
                Next

                dtMargin = xSPAN.mdlSPAN.CalcSpanExpSingleClient(dtGridData, "ScripCodeNse", "ClientCode", True, True)
                Dim StM2MSum As New mdlStructures.M2MSummaryRes
                With StM2MSum
                    .M2MCFSummary = New mdlStructures.M2MSummary(49) {}
                    .PktCount = Math.Ceiling(dtGridData.Rows.Count / 50)
                    Dim Indx As Integer
                    For i As Integer = 0 To dtMargin.Rows.Count - 1
                        Indx = i Mod 50
                        .M2MCFSummary(Indx).clientCode = dtMargin.Rows(i).Item("ClientCode").ToString()
                        .M2MCFSummary(Indx).SymbolSeries = dtMargin.Rows(i).Item("ScripName").ToString()
                        .M2MCFSummary(Indx).InitSMgn = dtMargin.Rows(i).Item("SpanMgn") * 100
                        .M2MCFSummary(Indx).InitEMgn = dtMargin.Rows(i).Item("ExposureMgn") * 100
                        ' AddExpMgn is the extra result column this version sends, in
                        ' InitAddExpMgn.
                        .M2MCFSummary(Indx).InitAddExpMgn = dtMargin.Rows(i).Item("AddExpMgn") * 100
                        If (i + 1) Mod 50 = 0 Then
                            If i <> dtMargin.Rows.Count - 1 Then
                                .PktCount = .PktCount - 1
                                SendData2Clients(StM2MSum, mdlStructures.MessageCodes.MarginActualCalcNew, SocketID)
                                ReDim .M2MCFSummary(49)
                            End If
                        End If
                    Next
                    .PktCount = 0
                    SendData2Clients(StM2MSum, mdlStructures.MessageCodes.MarginActualCalcNew, SocketID)
                End With
            Else
                SendErrorMsg(SocketID, FuncRes.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Margin Expiry Request", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' MCX commodity calculation: schema from GetMarginCalcMCXComm, last rate from ScripMasterMCX
    ''' rows with ExchType 'M' and Exch 'M', and Underlying copied into each row.
    ''' CalcSpanExpSingleClientComm adds additional, special and tender margins to the SPAN and
    ''' exposure figures sent under MarginActualCalcNewComm.
    ''' </summary>
    Public Sub ProcessMarginCalcCommNew(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Dim dtMarginPos As System.Data.DataTable
        Dim StMargineReq As mdlStructures.MarginPositionRes
        Dim FuncRes, FuncRes1 As New ClassLibrary.mdlStructure.FuncResponse
        Dim StMarginRes As mdlStructures.MarginPositionRes
        Dim dtGridData As System.Data.DataTable
        Dim dtGridDataTemp As System.Data.DataTable
        Dim dtMargin As DataTable

        Try

            StMargineReq = New mdlStructures.MarginPositionRes


            StMargineReq = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, StMargineReq.GetType)
            dtMarginPos = New DataTable
            FuncRes = g_oBusLogic.GetMarginCalcMCXComm(StMargineReq.MarginPos(0).clientCode)
            If FuncRes.bStatus = True Then
                dtGridData = New DataTable
                dtGridDataTemp = FuncRes.oRetObject
                ' Only the schema of the fetched table is kept; the grid starts empty and holds
                ' just the request positions.
                dtGridData = dtGridDataTemp.Clone()
                For i As Int16 = 0 To StMargineReq.MarginPos.GetUpperBound(0)
                    If Not StMargineReq.MarginPos(i).clientCode.ToString = "" Then
                        Dim xTScripName As String = StMargineReq.MarginPos(i).ScripCodeNse.Trim
                        Dim clsFSO As New ClassLibrary.clsADO
                        ' Latest MCX commodity price for the trimmed, quote-doubled name, newest
                        ' trade first.
                        Dim strLTP As String = "SELECT TOP 1 LastRate FROM ScripMasterMCX WITH(NOLOCK) WHERE ExchType='M' AND Exch='M' AND Name='" & xTScripName.Trim.Replace("'", "''") & "'  Order By LastTradeTime Desc "
                        Dim dtLTP As DataTable = clsFSO.GetDataTable(strLTP, g_sConnStr)
                        Dim drNew As DataRow
                        drNew = dtGridData.NewRow
                        drNew("ClientCode") = StMargineReq.MarginPos(i).clientCode.Trim
                        drNew("Contract") = StMargineReq.MarginPos(i).ScripCodeNse.Trim
                        drNew("Contract1") = StMargineReq.MarginPos(i).ScripCodeNse.Trim
                        drNew("opttype") = StMargineReq.MarginPos(i).Instrument.Trim
                        drNew("expiry") = Format(ClassLibrary.mdlCommon.SecondsFrom1980ToDt(StMargineReq.MarginPos(i).Expiry), "yyyyMMdd")
                        drNew("strikeprice") = StMargineReq.MarginPos(i).StrikePrice
                        drNew("qty") = StMargineReq.MarginPos(i).TradedQty
                        ' Underlying is copied so the commodity SPAN routine has it for each
                        ' position; the equity calculators do not set it.
                        drNew("Underlying") = StMargineReq.MarginPos(i).Underlying
                        If dtLTP.Rows.Count > 0 Then
                            drNew("LastRate") = dtLTP.Rows(0)("LastRate")
                        End If
                        dtGridData.Rows.Add(drNew)
                    End If
                Next
                ' dtGridDataTemp is reused to hold the SPAN result; the fetched table it held
                ' before is no longer needed because dtGridData already has its schema.
                dtGridDataTemp = xSPAN.mdlSPAN.CalcSpanExpSingleClientComm(dtGridData, "ScripCodeNse", "ClientCode", True, True)

                Dim StM2MSum As New mdlStructures.M2MSummaryRes
                With StM2MSum
                    .M2MCFSummary = New mdlStructures.M2MSummary(49) {}
                    .PktCount = Math.Ceiling(dtGridData.Rows.Count / 50)
                    Dim Indx As Integer
                    For i As Integer = 0 To dtGridDataTemp.Rows.Count - 1
                        ' Result rows with a blank ClientCode are not copied, but Indx still
                        ' follows i, so such a row leaves its slot at default values instead of
                        ' shifting later rows up, and it still counts toward the 50-row flush.
                        If Not ClassLibrary.mdlCommon.Conv2Str(dtGridDataTemp.Rows(i)("ClientCode")) = "" Then
                            Indx = i Mod 50
                            .M2MCFSummary(Indx).clientCode = dtGridDataTemp.Rows(i).Item("ClientCode").ToString()
                            .M2MCFSummary(Indx).SymbolSeries = dtGridDataTemp.Rows(i).Item("ScripName").ToString()
                            .M2MCFSummary(Indx).InitSMgn = dtGridDataTemp.Rows(i).Item("SpanMgn") * 100
                            .M2MCFSummary(Indx).InitEMgn = dtGridDataTemp.Rows(i).Item("ExposureMgn") * 100
                            ' Additional, special and tender margins are specific to this reply
                            ' and are scaled by 100.
                            .M2MCFSummary(Indx).AdditionalMgn = dtGridDataTemp.Rows(i).Item("AddMgn") * 100
                            .M2MCFSummary(Indx).SpecialMgn = dtGridDataTemp.Rows(i).Item("SpecialMgn") * 100
                            .M2MCFSummary(Indx).TenderMgn = dtGridDataTemp.Rows(i).Item("TendMgn") * 100
                        End If
                        If (i + 1) Mod 50 = 0 Then
                            If i <> dtGridDataTemp.Rows.Count - 1 Then
                                .PktCount = .PktCount - 1
                                SendData2Clients(StM2MSum, mdlStructures.MessageCodes.MarginActualCalcNewComm, SocketID)
                                ReDim .M2MCFSummary(49)
                            End If
                        End If
                    Next
                    .PktCount = 0
                    SendData2Clients(StM2MSum, mdlStructures.MessageCodes.MarginActualCalcNewComm, SocketID)
                End With
            Else
                SendErrorMsg(SocketID, FuncRes.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Margin Expiry Request", Msgcd)
        End Try
    End Sub


    ''' <summary>
    ''' Returns a table with a LastRate column for a currency position, or an empty table for any
    ''' segment other than NSECurr and MCXCurr and when a query throws. For NSE, short options
    ''' (negative TradedQty with Instrument C or P) and the three pairs EURUSD, GBPUSD and USDJPY
    ''' use the RBIREfRate table by ScripCodeNse, and every other position reads the latest row with
    ''' an empty Cptype for the name. For MCX, only short options use the RBI rate.
    ''' </summary>
    Private Function getLastRate(ByVal Seg As Custom.ExchSegment, ByVal stActualMarginReq As mdlStructures.MarginPosition, ByVal sScripName As String) As DataTable
        ' Starting with an empty table means a segment with no branch, or a failure before a query
        ' returns, still gives callers a table they can test with Rows.Count.
        Dim dtLTP As New DataTable
        Try
            Dim clsFSO As New ClassLibrary.clsADO
            Dim strLTP As String
            If Seg = Custom.ExchSegment.NSECurr Then


                ' Worked case: TradedQty -10 with Instrument 'P' takes the RBI branch, while
                ' TradedQty 10 with 'P' does not unless the name is one of the three listed pairs.
                If (stActualMarginReq.TradedQty < 0 AndAlso (stActualMarginReq.Instrument = "C" OrElse stActualMarginReq.Instrument = "P")) OrElse sScripName.Trim = "EURUSD" OrElse sScripName.Trim = "GBPUSD" OrElse sScripName.Trim = "USDJPY" Then
                    ' Selects RBIREFRATE under the alias LastRate, so callers read the same column
                    ' name from either branch.
                    strLTP = "SELECT  RBIREFRATE LastRate FROM RBIREfRate with(nolock) WHERE Underlying='" & Replace(stActualMarginReq.ScripCodeNse, "'", "''") & "'"
                    dtLTP = clsFSO.GetDataTable(strLTP, g_sConnStr)
                Else
                    ' The request expiry has 52200 added before it is compared with the Expiry
                    ' column; the MCX query below compares the expiry unchanged.
                    strLTP = "SELECT TOP 1 LastRate FROM ScripMaster WITH(NOLOCK) WHERE ExchType='U' AND Exch='N' AND Name='" & sScripName.Trim.Replace("'", "''") & "' and Expiry=" & stActualMarginReq.Expiry + 52200 & " and Cptype='' Order By LastTradeTime Desc "
                    dtLTP = clsFSO.GetDataTable(strLTP, g_sConnStr)
                End If

            ElseIf Seg = Custom.ExchSegment.MCXCurr Then
                ' On MCX the pair names play no part; only a short call or put switches to the RBI
                ' rate.
                If stActualMarginReq.TradedQty < 0 AndAlso (stActualMarginReq.Instrument = "C" OrElse stActualMarginReq.Instrument = "P") Then
                    strLTP = "SELECT  RBIREFRATE LastRate FROM RBIREfRate with(nolock) WHERE Underlying='" & Replace(stActualMarginReq.ScripCodeNse, "'", "''") & "'"
                    dtLTP = clsFSO.GetDataTable(strLTP, g_sConnStr)
                Else
                    ' Reads from ScripMasterMCX with ExchType 'U' and Exch 'M', newest trade
                    ' first.
                    strLTP = "SELECT TOP 1 LastRate FROM ScripMasterMCX WITH(NOLOCK) WHERE ExchType='U' AND Exch='M' AND Name='" & sScripName.Trim.Replace("'", "''") & "' and Expiry=" & stActualMarginReq.Expiry & " and Cptype='' Order By LastTradeTime Desc "
                    dtLTP = clsFSO.GetDataTable(strLTP, g_sConnStr)
                End If

            End If


        Catch ex As Exception

            ' The error is logged and the function still returns dtLTP, so callers see no price
            ' instead of an exception.
            ErrorLog(ex)

        End Try
        ' Callers test Rows.Count, so an empty result leaves LastRate unset on the grid row.
        Return dtLTP
    End Function
    ''' <summary>
    ''' NSE currency calculation: schema from GetMarginCalcNSECurr, prices from getLastRate for
    ''' NSECurr, and CalcSpanExpSingleClientCurr receives the incoming Msgcd along with the grid.
    ''' Results go out 50 per packet under MarginActualCalcNewNSEECurr with SPAN and exposure
    ''' margins only.
    ''' </summary>
    Public Sub ProcessMarginCalcNSECurrNew(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Dim dtMarginPos As System.Data.DataTable
        Dim StMargineReq As mdlStructures.MarginPositionRes
        Dim FuncRes As New ClassLibrary.mdlStructure.FuncResponse
        Dim StMarginRes As mdlStructures.MarginPositionRes
        Dim dtGridData As System.Data.DataTable
        Dim dtGridDataTemp As System.Data.DataTable
        Dim dtMargin As DataTable

        Try

            StMargineReq = New mdlStructures.MarginPositionRes


            StMargineReq = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, StMargineReq.GetType)
            dtMarginPos = New DataTable
            FuncRes = g_oBusLogic.GetMarginCalcNSECurr(StMargineReq.MarginPos(0).clientCode)
            If FuncRes.bStatus = True Then
                dtGridData = New DataTable
                dtGridDataTemp = FuncRes.oRetObject
                dtGridData = dtGridDataTemp.Clone()
                For i As Int16 = 0 To StMargineReq.MarginPos.GetUpperBound(0)
                    If Not StMargineReq.MarginPos(i).clientCode.ToString = "" Then
                        Dim xTScripName As String = StMargineReq.MarginPos(i).ScripCodeNse.Trim
                        Dim clsFSO As New ClassLibrary.clsADO
                        ' getLastRate chooses between the RBI reference rate and the latest
                        ' futures price from the position's quantity, instrument and name.
                        Dim dtLTP As DataTable = getLastRate(Custom.ExchSegment.NSECurr, StMargineReq.MarginPos(i), xTScripName)
                        Dim drNew As DataRow
                        drNew = dtGridData.NewRow
                        drNew("ClientCode") = StMargineReq.MarginPos(i).clientCode.Trim
                        drNew("Contract") = StMargineReq.MarginPos(i).ScripCodeNse.Trim
                        drNew("Contract1") = StMargineReq.MarginPos(i).ScripCodeNse.Trim
                        drNew("opttype") = StMargineReq.MarginPos(i).Instrument.Trim
                        drNew("expiry") = Format(ClassLibrary.mdlCommon.SecondsFrom1980ToDt(StMargineReq.MarginPos(i).Expiry), "yyyyMMdd")
                        drNew("strikeprice") = StMargineReq.MarginPos(i).StrikePrice
                        drNew("qty") = StMargineReq.MarginPos(i).TradedQty
                        If dtLTP.Rows.Count > 0 Then
                            drNew("LastRate") = dtLTP.Rows(0)("LastRate")
                        End If
                        dtGridData.Rows.Add(drNew)
                    End If
                Next
                ' Msgcd here is MarginActualCalcNewNSEECurr whenever the call came through the
                ' dispatcher.
                dtGridDataTemp = xSPAN.mdlSPAN.CalcSpanExpSingleClientCurr(dtGridData, "ScripCodeNse", "ClientCode", True, True, Msgcd)

                Dim StM2MSum As New mdlStructures.M2MSummaryRes
                With StM2MSum
                    .M2MCFSummary = New mdlStructures.M2MSummary(49) {}
                    .PktCount = Math.Ceiling(dtGridData.Rows.Count / 50)
                    Dim Indx As Integer
                    For i As Integer = 0 To dtGridDataTemp.Rows.Count - 1
                        Indx = i Mod 50
                        .M2MCFSummary(Indx).clientCode = dtGridDataTemp.Rows(i).Item("ClientCode").ToString()
                        .M2MCFSummary(Indx).SymbolSeries = dtGridDataTemp.Rows(i).Item("ScripName").ToString()
                        .M2MCFSummary(Indx).InitSMgn = dtGridDataTemp.Rows(i).Item("SpanMgn") * 100
                        .M2MCFSummary(Indx).InitEMgn = dtGridDataTemp.Rows(i).Item("ExposureMgn") * 100
                        If (i + 1) Mod 50 = 0 Then
                            If i <> dtGridDataTemp.Rows.Count - 1 Then
                                .PktCount = .PktCount - 1
                                SendData2Clients(StM2MSum, mdlStructures.MessageCodes.MarginActualCalcNewNSEECurr, SocketID)
                                ReDim .M2MCFSummary(49)
                            End If
                        End If
                    Next
                    .PktCount = 0
                    SendData2Clients(StM2MSum, mdlStructures.MessageCodes.MarginActualCalcNewNSEECurr, SocketID)
                End With
            Else
                SendErrorMsg(SocketID, FuncRes.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Margin Expiry Request", Msgcd)
        End Try
    End Sub


    ''' <summary>
    ''' MCX currency calculation: prices come from getLastRate with MCXCurr, so only short options
    ''' use the RBI rate. The grid is built from the request positions alone and results go out 50
    ''' per packet under MarginActualCalcNewMCXCurr.
    ''' </summary>
    Public Sub ProcessMarginCalcMCXCurrNew(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Dim dtMarginPos As System.Data.DataTable
        Dim StMargineReq As mdlStructures.MarginPositionRes
        Dim FuncRes As New ClassLibrary.mdlStructure.FuncResponse
        Dim StMarginRes As mdlStructures.MarginPositionRes
        Dim dtGridData As System.Data.DataTable
        Dim dtGridDataTemp As System.Data.DataTable
        Dim dtMargin As DataTable

        Try

            StMargineReq = New mdlStructures.MarginPositionRes


            StMargineReq = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, StMargineReq.GetType)
            dtMarginPos = New DataTable
            FuncRes = g_oBusLogic.GetMarginCalcNSECurr(StMargineReq.MarginPos(0).clientCode)
            If FuncRes.bStatus = True Then
                dtGridData = New DataTable
                dtGridDataTemp = FuncRes.oRetObject
                dtGridData = dtGridDataTemp.Clone()
                For i As Int16 = 0 To StMargineReq.MarginPos.GetUpperBound(0)
                    If Not StMargineReq.MarginPos(i).clientCode.ToString = "" Then
                        Dim xTScripName As String = StMargineReq.MarginPos(i).ScripCodeNse.Trim
                        Dim clsFSO As New ClassLibrary.clsADO
                        ' MCXCurr makes getLastRate compare the expiry without an offset.
                        Dim dtLTP As DataTable = getLastRate(Custom.ExchSegment.MCXCurr, StMargineReq.MarginPos(i), xTScripName)
                        Dim drNew As DataRow
                        drNew = dtGridData.NewRow
                        drNew("ClientCode") = StMargineReq.MarginPos(i).clientCode.Trim
                        drNew("Contract") = StMargineReq.MarginPos(i).ScripCodeNse.Trim
                        drNew("Contract1") = StMargineReq.MarginPos(i).ScripCodeNse.Trim
                        drNew("opttype") = StMargineReq.MarginPos(i).Instrument.Trim
                        drNew("expiry") = Format(ClassLibrary.mdlCommon.SecondsFrom1980ToDt(StMargineReq.MarginPos(i).Expiry), "yyyyMMdd")
                        drNew("strikeprice") = StMargineReq.MarginPos(i).StrikePrice
                        drNew("qty") = StMargineReq.MarginPos(i).TradedQty
                        If dtLTP.Rows.Count > 0 Then
                            drNew("LastRate") = dtLTP.Rows(0)("LastRate")
                        End If
                        dtGridData.Rows.Add(drNew)
                    End If
                Next
                ' The code passed is the one the dispatcher routes to this handler.
                dtGridDataTemp = xSPAN.mdlSPAN.CalcSpanExpSingleClientCurr(dtGridData, "ScripCodeNse", "ClientCode", True, True, mdlStructures.MessageCodes.MarginActualCalcNewMCXCurr)

                Dim StM2MSum As New mdlStructures.M2MSummaryRes
                With StM2MSum
                    .M2MCFSummary = New mdlStructures.M2MSummary(49) {}
                    .PktCount = Math.Ceiling(dtGridData.Rows.Count / 50)
                    Dim Indx As Integer
                    For i As Integer = 0 To dtGridDataTemp.Rows.Count - 1
                        Indx = i Mod 50
                        .M2MCFSummary(Indx).clientCode = dtGridDataTemp.Rows(i).Item("ClientCode").ToString()
                        .M2MCFSummary(Indx).SymbolSeries = dtGridDataTemp.Rows(i).Item("ScripName").ToString()
                        .M2MCFSummary(Indx).InitSMgn = dtGridDataTemp.Rows(i).Item("SpanMgn") * 100
                        .M2MCFSummary(Indx).InitEMgn = dtGridDataTemp.Rows(i).Item("ExposureMgn") * 100
                        If (i + 1) Mod 50 = 0 Then
                            If i <> dtGridDataTemp.Rows.Count - 1 Then
                                .PktCount = .PktCount - 1
                                SendData2Clients(StM2MSum, mdlStructures.MessageCodes.MarginActualCalcNewMCXCurr, SocketID)
                                ReDim .M2MCFSummary(49)
                            End If
                        End If
                    Next
                    .PktCount = 0
                    SendData2Clients(StM2MSum, mdlStructures.MessageCodes.MarginActualCalcNewMCXCurr, SocketID)
                End With
            Else
                SendErrorMsg(SocketID, FuncRes.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Margin Expiry Request", Msgcd)
        End Try
    End Sub


    ''' <summary>
    ''' NCDEX commodity calculation: schema from GetMarginCalcNCDEXComm, last rate from
    ''' ScripMasterNCDEX, Underlying copied into each row, and CalcSpanExpSingleClientNCDEXComm
    ''' computing SPAN and exposure margins sent 50 per packet under MarginActualCalcNewNCDEXComm.
    ''' </summary>
    Public Sub ProcessMarginCalcNCDEXCommNew(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Dim dtMarginPos As System.Data.DataTable
        Dim StMargineReq As mdlStructures.MarginPositionRes
        Dim FuncRes As New ClassLibrary.mdlStructure.FuncResponse
        Dim StMarginRes As mdlStructures.MarginPositionRes
        Dim dtGridData As System.Data.DataTable
        Dim dtGridDataTemp As System.Data.DataTable
        Dim dtMargin As DataTable

        Try

            StMargineReq = New mdlStructures.MarginPositionRes


            StMargineReq = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, StMargineReq.GetType)
            dtMarginPos = New DataTable
            FuncRes = g_oBusLogic.GetMarginCalcNCDEXComm(StMargineReq.MarginPos(0).clientCode)
            If FuncRes.bStatus = True Then
                dtGridData = New DataTable
                dtGridDataTemp = FuncRes.oRetObject
                dtGridData = dtGridDataTemp.Clone()
                For i As Int16 = 0 To StMargineReq.MarginPos.GetUpperBound(0)
                    If Not StMargineReq.MarginPos(i).clientCode.ToString = "" Then
                        Dim xTScripName As String = StMargineReq.MarginPos(i).ScripCodeNse.Trim
                        Dim clsFSO As New ClassLibrary.clsADO
                        ' NCDEX prices come from rows with ExchType 'X' and Exch 'N', newest trade
                        ' first; the name is trimmed and quote-doubled as in the other lookups.
                        Dim strLTP As String = "SELECT TOP 1 LastRate FROM ScripMasterNCDEX WITH(NOLOCK) WHERE ExchType='X' AND Exch='N' AND Name='" & xTScripName.Trim.Replace("'", "''") & "'  Order By LastTradeTime Desc "
                        Dim dtLTP As DataTable = clsFSO.GetDataTable(strLTP, g_sConnStr)
                        Dim drNew As DataRow
                        drNew = dtGridData.NewRow
                        drNew("ClientCode") = StMargineReq.MarginPos(i).clientCode.Trim
                        drNew("Contract") = StMargineReq.MarginPos(i).ScripCodeNse.Trim
                        drNew("Contract1") = StMargineReq.MarginPos(i).ScripCodeNse.Trim
                        drNew("opttype") = StMargineReq.MarginPos(i).Instrument.Trim
                        drNew("expiry") = Format(ClassLibrary.mdlCommon.SecondsFrom1980ToDt(StMargineReq.MarginPos(i).Expiry), "yyyyMMdd")
                        drNew("strikeprice") = StMargineReq.MarginPos(i).StrikePrice
                        drNew("qty") = StMargineReq.MarginPos(i).TradedQty
                        ' Underlying is carried for the commodity SPAN routine, as in the MCX
                        ' commodity calculator.
                        drNew("Underlying") = StMargineReq.MarginPos(i).Underlying
                        If dtLTP.Rows.Count > 0 Then
                            drNew("LastRate") = dtLTP.Rows(0)("LastRate")
                        End If
                        dtGridData.Rows.Add(drNew)
                    End If
                Next
                dtGridDataTemp = xSPAN.mdlSPAN.CalcSpanExpSingleClientNCDEXComm(dtGridData, "ScripCodeNse", "ClientCode", True, True)

                Dim StM2MSum As New mdlStructures.M2MSummaryRes
                With StM2MSum
                    .M2MCFSummary = New mdlStructures.M2MSummary(49) {}
                    .PktCount = Math.Ceiling(dtGridData.Rows.Count / 50)
                    Dim Indx As Integer
                    For i As Integer = 0 To dtGridDataTemp.Rows.Count - 1
                        Indx = i Mod 50
                        .M2MCFSummary(Indx).clientCode = dtGridDataTemp.Rows(i).Item("ClientCode").ToString()
                        .M2MCFSummary(Indx).SymbolSeries = dtGridDataTemp.Rows(i).Item("ScripName").ToString()
                        .M2MCFSummary(Indx).InitSMgn = dtGridDataTemp.Rows(i).Item("SpanMgn") * 100
                        .M2MCFSummary(Indx).InitEMgn = dtGridDataTemp.Rows(i).Item("ExposureMgn") * 100
                        If (i + 1) Mod 50 = 0 Then
                            If i <> dtGridDataTemp.Rows.Count - 1 Then
                                .PktCount = .PktCount - 1
                                SendData2Clients(StM2MSum, mdlStructures.MessageCodes.MarginActualCalcNewNCDEXComm, SocketID)
                                ReDim .M2MCFSummary(49)
                            End If
                        End If
                    Next
                    .PktCount = 0
                    SendData2Clients(StM2MSum, mdlStructures.MessageCodes.MarginActualCalcNewNCDEXComm, SocketID)
                End With
            Else
                SendErrorMsg(SocketID, FuncRes.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Margin Expiry Request", Msgcd)
        End Try
    End Sub


    ''' <summary>
    ''' Sends option positions with strike, spot, trade price and LTP, each scaled by 100, from
    ''' GetOptionGreeksData for the decoded stEVNOBEXDataRequest. Packets hold 40 rows. sType 1
    ''' replies under OptionGreeks and 2 under GreekCalculator; any other value builds the packets
    ''' without sending them.
    ''' </summary>
    Public Sub ProcessOptionGreeksRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sType As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Dim StGrpMarginWsRequest As New mdlStructures.stEVNOBEXDataRequest
        Dim FuncRes As New ClassLibrary.mdlStructure.FuncResponse
        Dim DTGrpMgnWs As DataTable
        Dim StGrpMgnWsRes As mdlStructures.stOptionGreekResponse
        Try

            StGrpMarginWsRequest = New mdlStructures.stEVNOBEXDataRequest
            StGrpMarginWsRequest = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, StGrpMarginWsRequest.GetType)


            ' The decoded request is passed whole to the business layer; this routine reads none
            ' of its fields.
            FuncRes = g_oBusLogic.GetOptionGreeksData(StGrpMarginWsRequest)
            If FuncRes.bStatus = True Then
                DTGrpMgnWs = New DataTable
                DTGrpMgnWs = FuncRes.oRetObject
                With StGrpMgnWsRes
                    ' 40 slots per packet (upper bound 39); the ReDim below uses the same bound,
                    ' and the Mod 40 and division by 40 must stay in step with it.
                    .OptionGreek = New mdlStructures.StOptionGreekRes(39) {}
                    .Pktcount = Math.Ceiling(DTGrpMgnWs.Rows.Count / 40)
                    Dim Indx As Integer
                    For i As Integer = 0 To DTGrpMgnWs.Rows.Count - 1
                        Indx = i Mod 40
                        .OptionGreek(Indx).ClientCode = DTGrpMgnWs.Rows(i).Item("ClientCode").ToString.Trim
                        .OptionGreek(Indx).Symbol = DTGrpMgnWs.Rows(i).Item("Symbol").ToString.Trim
                        .OptionGreek(Indx).StrikePrice = DTGrpMgnWs.Rows(i).Item("StrikePrice") * 100
                        .OptionGreek(Indx).CallPut = DTGrpMgnWs.Rows(i).Item("CallPut").ToString.Trim
                        .OptionGreek(Indx).SpotPrice = DTGrpMgnWs.Rows(i).Item("SpotPrice") * 100
                        ' Qty is copied without scaling.
                        .OptionGreek(Indx).Qty = DTGrpMgnWs.Rows(i).Item("Qty")
                        .OptionGreek(Indx).TradePrice = DTGrpMgnWs.Rows(i).Item("TradePrice") * 100
                        .OptionGreek(Indx).LTP = DTGrpMgnWs.Rows(i).Item("LTP") * 100


                        If (i + 1) Mod 40 = 0 Then
                            If i <> DTGrpMgnWs.Rows.Count - 1 Then
                                .Pktcount = .Pktcount - 1
                                ' Reply code follows sType; the count is lowered and the array
                                ' reset even when neither code applies.
                                If sType = 1 Then
                                    SendData2Clients(StGrpMgnWsRes, mdlStructures.MessageCodes.OptionGreeks, SocketID)
                                ElseIf sType = 2 Then
                                    SendData2Clients(StGrpMgnWsRes, mdlStructures.MessageCodes.GreekCalculator, SocketID)
                                End If


                                ReDim .OptionGreek(39)
                            End If
                        End If
                    Next
                    .Pktcount = 0
                    If sType = 1 Then
                        SendData2Clients(StGrpMgnWsRes, mdlStructures.MessageCodes.OptionGreeks, SocketID)
                    ElseIf sType = 2 Then
                        SendData2Clients(StGrpMgnWsRes, mdlStructures.MessageCodes.GreekCalculator, SocketID)
                    End If

                End With
            Else
                SendErrorMsg(SocketID, FuncRes.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            ' The catch reports FuncRes.Msg, the message of the last business response, not fixed
            ' text, so a failure after a successful call may send that call's message.
            SendErrorMsg(SocketID, FuncRes.Msg, Msgcd)

        End Try
    End Sub

    ''' <summary>
    ''' Same row layout and 40-row paging as ProcessOptionGreeksRequest but from GetOptionGreekData,
    ''' always replying under OptionGreek; sType is accepted and not read.
    ''' </summary>
    Public Sub ProcessOptionGreekRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sType As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Dim StGrpMarginWsRequest As New mdlStructures.stEVNOBEXDataRequest
        Dim FuncRes As New ClassLibrary.mdlStructure.FuncResponse
        Dim DTGrpMgnWs As DataTable
        Dim StGrpMgnWsRes As mdlStructures.stOptionGreekResponse
        Try

            StGrpMarginWsRequest = New mdlStructures.stEVNOBEXDataRequest
            StGrpMarginWsRequest = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, StGrpMarginWsRequest.GetType)


            FuncRes = g_oBusLogic.GetOptionGreekData(StGrpMarginWsRequest)
            If FuncRes.bStatus = True Then
                DTGrpMgnWs = New DataTable
                DTGrpMgnWs = FuncRes.oRetObject
                With StGrpMgnWsRes
                    .OptionGreek = New mdlStructures.StOptionGreekRes(39) {}
                    .Pktcount = Math.Ceiling(DTGrpMgnWs.Rows.Count / 40)
                    Dim Indx As Integer
                    For i As Integer = 0 To DTGrpMgnWs.Rows.Count - 1
                        Indx = i Mod 40
                        .OptionGreek(Indx).ClientCode = DTGrpMgnWs.Rows(i).Item("ClientCode").ToString.Trim
                        .OptionGreek(Indx).Symbol = DTGrpMgnWs.Rows(i).Item("Symbol").ToString.Trim
                        .OptionGreek(Indx).StrikePrice = DTGrpMgnWs.Rows(i).Item("StrikePrice") * 100
                        .OptionGreek(Indx).CallPut = DTGrpMgnWs.Rows(i).Item("CallPut").ToString.Trim
                        .OptionGreek(Indx).SpotPrice = DTGrpMgnWs.Rows(i).Item("SpotPrice") * 100
                        .OptionGreek(Indx).Qty = DTGrpMgnWs.Rows(i).Item("Qty")
                        .OptionGreek(Indx).TradePrice = DTGrpMgnWs.Rows(i).Item("TradePrice") * 100
                        .OptionGreek(Indx).LTP = DTGrpMgnWs.Rows(i).Item("LTP") * 100

                        If (i + 1) Mod 40 = 0 Then
                            If i <> DTGrpMgnWs.Rows.Count - 1 Then
                                .Pktcount = .Pktcount - 1
                                SendData2Clients(StGrpMgnWsRes, mdlStructures.MessageCodes.OptionGreek, SocketID)
                                ReDim .OptionGreek(39)
                            End If
                        End If
                    Next
                    .Pktcount = 0
                    SendData2Clients(StGrpMgnWsRes, mdlStructures.MessageCodes.OptionGreek, SocketID)
                End With
            Else
                SendErrorMsg(SocketID, FuncRes.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, FuncRes.Msg, Msgcd)

        End Try
    End Sub


    ''' <summary>
    ''' Sends per-user portfolio risk rows from GetRiskManagerData. Only Rate is scaled by 100, into
    ''' LTP; balance, DeltaNeutral, the total delta, theta, vega and gamma and the lot size are
    ''' copied as they come. Replies go out under RiskManager in 40-row packets, and sType is not
    ''' read.
    ''' </summary>
    Public Sub ProcessRiskManagerRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sType As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Dim StGrpMarginWsRequest As New mdlStructures.stEVNOBEXDataRequest
        Dim FuncRes As New ClassLibrary.mdlStructure.FuncResponse
        Dim DTGrpMgnWs As DataTable
        Dim StGrpMgnWsRes As mdlStructures.stOptionGreekResponse
        Try

            StGrpMarginWsRequest = New mdlStructures.stEVNOBEXDataRequest
            StGrpMarginWsRequest = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, StGrpMarginWsRequest.GetType)


            FuncRes = g_oBusLogic.GetRiskManagerData(StGrpMarginWsRequest)
            If FuncRes.bStatus = True Then
                DTGrpMgnWs = New DataTable
                DTGrpMgnWs = FuncRes.oRetObject
                With StGrpMgnWsRes
                    .OptionGreek = New mdlStructures.StOptionGreekRes(39) {}
                    .Pktcount = Math.Ceiling(DTGrpMgnWs.Rows.Count / 40)
                    Dim Indx As Integer
                    For i As Integer = 0 To DTGrpMgnWs.Rows.Count - 1
                        Indx = i Mod 40
                        .OptionGreek(Indx).Username = DTGrpMgnWs.Rows(i).Item("UserName").ToString.Trim
                        .OptionGreek(Indx).Portfolio = DTGrpMgnWs.Rows(i).Item("Portfolio").ToString.Trim
                        ' LTP carries the Rate column here.
                        .OptionGreek(Indx).LTP = DTGrpMgnWs.Rows(i).Item("Rate") * 100
                        .OptionGreek(Indx).Bal = DTGrpMgnWs.Rows(i).Item("Balance")
                        .OptionGreek(Indx).DeltaNeutral = DTGrpMgnWs.Rows(i).Item("DeltaNeutral")
                        .OptionGreek(Indx).Tdelta = DTGrpMgnWs.Rows(i).Item("TDelta")
                        .OptionGreek(Indx).Ttheta = DTGrpMgnWs.Rows(i).Item("TTheta")
                        .OptionGreek(Indx).Tvega = DTGrpMgnWs.Rows(i).Item("TVega")
                        .OptionGreek(Indx).Tgamma = DTGrpMgnWs.Rows(i).Item("TGamma")
                        .OptionGreek(Indx).Lotsize = DTGrpMgnWs.Rows(i).Item("LotSize")
                        If (i + 1) Mod 40 = 0 Then
                            If i <> DTGrpMgnWs.Rows.Count - 1 Then
                                .Pktcount = .Pktcount - 1
                                SendData2Clients(StGrpMgnWsRes, mdlStructures.MessageCodes.RiskManager, SocketID)
                                ReDim .OptionGreek(39)
                            End If
                        End If
                    Next
                    .Pktcount = 0
                    SendData2Clients(StGrpMgnWsRes, mdlStructures.MessageCodes.RiskManager, SocketID)
                End With
            Else
                SendErrorMsg(SocketID, FuncRes.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, FuncRes.Msg, Msgcd)

        End Try
    End Sub

    ''' <summary>
    ''' Sends account-level risk rows from GetRiskViewerData, none of them scaled: balance, margins,
    ''' equity, DN and the delta, theta, vega and gamma values. Replies go out under RiskViewer, 40
    ''' per packet; sType is not read.
    ''' </summary>
    Public Sub ProcessRiskViewerRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sType As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Dim StGrpMarginWsRequest As New mdlStructures.stEVNOBEXDataRequest
        Dim FuncRes As New ClassLibrary.mdlStructure.FuncResponse
        Dim DTGrpMgnWs As DataTable
        Dim StGrpMgnWsRes As mdlStructures.stOptionGreekResponse
        Try

            StGrpMarginWsRequest = New mdlStructures.stEVNOBEXDataRequest
            StGrpMarginWsRequest = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, StGrpMarginWsRequest.GetType)


            FuncRes = g_oBusLogic.GetRiskViewerData(StGrpMarginWsRequest)
            If FuncRes.bStatus = True Then
                DTGrpMgnWs = New DataTable
                DTGrpMgnWs = FuncRes.oRetObject
                With StGrpMgnWsRes
                    .OptionGreek = New mdlStructures.StOptionGreekRes(39) {}
                    .Pktcount = Math.Ceiling(DTGrpMgnWs.Rows.Count / 40)
                    Dim Indx As Integer
                    For i As Integer = 0 To DTGrpMgnWs.Rows.Count - 1
                        Indx = i Mod 40
                        .OptionGreek(Indx).Username = DTGrpMgnWs.Rows(i).Item("UserName").ToString.Trim
                        .OptionGreek(Indx).Bal = DTGrpMgnWs.Rows(i).Item("Balance")
                        .OptionGreek(Indx).ExpSpanMargin = DTGrpMgnWs.Rows(i).Item("ExpSpanMargin")
                        .OptionGreek(Indx).TotMargin = DTGrpMgnWs.Rows(i).Item("TotalMargin")
                        .OptionGreek(Indx).Equity = DTGrpMgnWs.Rows(i).Item("Equity")
                        .OptionGreek(Indx).DN = DTGrpMgnWs.Rows(i).Item("DN")
                        .OptionGreek(Indx).Deltaval = DTGrpMgnWs.Rows(i).Item("DeltaVal")
                        .OptionGreek(Indx).Thetaval = DTGrpMgnWs.Rows(i).Item("ThetaVal")
                        .OptionGreek(Indx).Vegaval = DTGrpMgnWs.Rows(i).Item("VegaVal")
                        .OptionGreek(Indx).Gammaval = DTGrpMgnWs.Rows(i).Item("GammaVal")
                        If (i + 1) Mod 40 = 0 Then
                            If i <> DTGrpMgnWs.Rows.Count - 1 Then
                                .Pktcount = .Pktcount - 1
                                SendData2Clients(StGrpMgnWsRes, mdlStructures.MessageCodes.RiskViewer, SocketID)
                                ReDim .OptionGreek(39)
                            End If
                        End If
                    Next
                    .Pktcount = 0
                    SendData2Clients(StGrpMgnWsRes, mdlStructures.MessageCodes.RiskViewer, SocketID)
                End With
            Else
                SendErrorMsg(SocketID, FuncRes.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, FuncRes.Msg, Msgcd)

        End Try
    End Sub


    ''' <summary>
    ''' Sends stock and futures balance rows from GetStockFutureData: previous, today's, net and
    ''' traded figures plus their averages, all scaled by 100. Rows go out 40 per packet under
    ''' StockFuturesData, and Msgcd is used only for error replies.
    ''' </summary>
    Public Sub ProcesStockFuturesdataRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Dim StGrpMarginWsRequest As New mdlStructures.stEVNOBEXDataRequest
        Dim FuncRes As New ClassLibrary.mdlStructure.FuncResponse
        Dim DTStkFutData As DataTable
        Dim StGrpstkFutRes As mdlStructures.stStockFutureResponse
        Try

            StGrpMarginWsRequest = New mdlStructures.stEVNOBEXDataRequest
            StGrpMarginWsRequest = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, StGrpMarginWsRequest.GetType)


            FuncRes = g_oBusLogic.GetStockFutureData(StGrpMarginWsRequest)
            If FuncRes.bStatus = True Then
                DTStkFutData = New DataTable
                DTStkFutData = FuncRes.oRetObject
                With StGrpstkFutRes
                    ' stStockFutureRes slots, 40 per packet like the greek replies.
                    .StockFuture = New mdlStructures.stStockFutureRes(39) {}
                    .Pktcount = Math.Ceiling(DTStkFutData.Rows.Count / 40)
                    Dim Indx As Integer
                    For i As Integer = 0 To DTStkFutData.Rows.Count - 1
                        Indx = i Mod 40
                        .StockFuture(Indx).StockPrevBal = DTStkFutData.Rows(i).Item("StockPrevBal") * 100
                        .StockFuture(Indx).StockTodays = DTStkFutData.Rows(i).Item("StockTodays") * 100
                        .StockFuture(Indx).StockNet = DTStkFutData.Rows(i).Item("StockNet") * 100
                        .StockFuture(Indx).StockTrade = DTStkFutData.Rows(i).Item("StockTrade") * 100
                        .StockFuture(Indx).FutPreBal = DTStkFutData.Rows(i).Item("FutPreBal") * 100
                        .StockFuture(Indx).FutTodays = DTStkFutData.Rows(i).Item("FutTodays") * 100
                        .StockFuture(Indx).FutNet = DTStkFutData.Rows(i).Item("FutNet") * 100
                        .StockFuture(Indx).FutTrade = DTStkFutData.Rows(i).Item("FutTrade") * 100
                        .StockFuture(Indx).AvgPreBal = DTStkFutData.Rows(i).Item("AvgPreBal") * 100
                        .StockFuture(Indx).AvgTodays = DTStkFutData.Rows(i).Item("AvgTodays") * 100
                        .StockFuture(Indx).AvgNet = DTStkFutData.Rows(i).Item("AvgNet") * 100
                        .StockFuture(Indx).AvgTrade = DTStkFutData.Rows(i).Item("AvgTrade") * 100


                        If (i + 1) Mod 40 = 0 Then
                            If i <> DTStkFutData.Rows.Count - 1 Then
                                .Pktcount = .Pktcount - 1
                                SendData2Clients(StGrpstkFutRes, mdlStructures.MessageCodes.StockFuturesData, SocketID)
                                ReDim .StockFuture(39)
                            End If
                        End If
                    Next
                    .Pktcount = 0
                    SendData2Clients(StGrpstkFutRes, mdlStructures.MessageCodes.StockFuturesData, SocketID)

                End With
            Else
                SendErrorMsg(SocketID, FuncRes.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, FuncRes.Msg, Msgcd)

        End Try
    End Sub


    ''' <summary>
    ''' Returns name and market-lot pairs from GetOptionGreeksDetailsData. Name goes into
    ''' ClientCode, and mktLot goes into Qty after conversion to text. Replies go out under
    ''' GreekCalculatorDetails in 40-row packets.
    ''' </summary>
    Public Sub ProcessOptionGreeksDetailsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sType As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Dim StGrpMarginWsRequest As New mdlStructures.stEVNOBEXDataRequest
        Dim FuncRes As New ClassLibrary.mdlStructure.FuncResponse
        Dim DTGrpMgnWs As DataTable
        Dim StGrpMgnWsRes As mdlStructures.stOptionGreekResponse
        Try

            StGrpMarginWsRequest = New mdlStructures.stEVNOBEXDataRequest
            StGrpMarginWsRequest = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, StGrpMarginWsRequest.GetType)


            FuncRes = g_oBusLogic.GetOptionGreeksDetailsData(StGrpMarginWsRequest)
            If FuncRes.bStatus = True Then
                DTGrpMgnWs = New DataTable
                DTGrpMgnWs = FuncRes.oRetObject
                With StGrpMgnWsRes
                    .OptionGreek = New mdlStructures.StOptionGreekRes(39) {}
                    .Pktcount = Math.Ceiling(DTGrpMgnWs.Rows.Count / 40)
                    Dim Indx As Integer
                    For i As Integer = 0 To DTGrpMgnWs.Rows.Count - 1
                        Indx = i Mod 40
                        .OptionGreek(Indx).ClientCode = DTGrpMgnWs.Rows(i).Item("Name").ToString.Trim
                        ' mktLot is turned into a string first, then converted to Qty's type on
                        ' assignment.
                        .OptionGreek(Indx).Qty = DTGrpMgnWs.Rows(i).Item("mktLot").ToString

                        If (i + 1) Mod 40 = 0 Then
                            If i <> DTGrpMgnWs.Rows.Count - 1 Then
                                .Pktcount = .Pktcount - 1
                                SendData2Clients(StGrpMgnWsRes, mdlStructures.MessageCodes.GreekCalculatorDetails, SocketID)
                                ReDim .OptionGreek(39)
                            End If
                        End If
                    Next
                    .Pktcount = 0
                    SendData2Clients(StGrpMgnWsRes, mdlStructures.MessageCodes.GreekCalculatorDetails, SocketID)
                End With
            Else
                SendErrorMsg(SocketID, FuncRes.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, FuncRes.Msg, Msgcd)

        End Try
    End Sub

    ''' <summary>
    ''' Same name and market-lot layout as ProcessOptionGreeksDetailsRequest, read from
    ''' GetOptionGreeksPortfolioData and sent under OptionGreekPortFolio.
    ''' </summary>
    Public Sub ProcessOptionGreekPortFolioRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sType As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Dim StGrpMarginWsRequest As New mdlStructures.stEVNOBEXDataRequest
        Dim FuncRes As New ClassLibrary.mdlStructure.FuncResponse
        Dim DTGrpMgnWs As DataTable
        Dim StGrpMgnWsRes As mdlStructures.stOptionGreekResponse
        Try

            StGrpMarginWsRequest = New mdlStructures.stEVNOBEXDataRequest
            StGrpMarginWsRequest = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, StGrpMarginWsRequest.GetType)


            FuncRes = g_oBusLogic.GetOptionGreeksPortfolioData(StGrpMarginWsRequest)
            If FuncRes.bStatus = True Then
                DTGrpMgnWs = New DataTable
                DTGrpMgnWs = FuncRes.oRetObject
                With StGrpMgnWsRes
                    .OptionGreek = New mdlStructures.StOptionGreekRes(39) {}
                    .Pktcount = Math.Ceiling(DTGrpMgnWs.Rows.Count / 40)
                    Dim Indx As Integer
                    For i As Integer = 0 To DTGrpMgnWs.Rows.Count - 1
                        Indx = i Mod 40
                        .OptionGreek(Indx).ClientCode = DTGrpMgnWs.Rows(i).Item("Name").ToString.Trim
                        .OptionGreek(Indx).Qty = DTGrpMgnWs.Rows(i).Item("mktLot").ToString

                        If (i + 1) Mod 40 = 0 Then
                            If i <> DTGrpMgnWs.Rows.Count - 1 Then
                                .Pktcount = .Pktcount - 1
                                SendData2Clients(StGrpMgnWsRes, mdlStructures.MessageCodes.OptionGreekPortFolio, SocketID)
                                ReDim .OptionGreek(39)
                            End If
                        End If
                    Next
                    .Pktcount = 0
                    SendData2Clients(StGrpMgnWsRes, mdlStructures.MessageCodes.OptionGreekPortFolio, SocketID)
                End With
            Else
                SendErrorMsg(SocketID, FuncRes.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, FuncRes.Msg, Msgcd)

        End Try
    End Sub

    ''' <summary>
    ''' Decodes a stGreekRequest instead of the stEVNOBEXDataRequest the other greek handlers use,
    ''' and sends GetGreekStockFutureData rows under GreekCalculatorStockFuture. The option-greek
    ''' fields carry other columns, none scaled: ClientCode holds ROWName, CallPut holds Prevbalance
    ''' as text, SpotPrice holds Todays, Qty holds Net and Trade holds Trade.
    ''' </summary>
    Public Sub ProcessStockFutureRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sType As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Dim StGrpMarginWsRequest As New mdlStructures.stGreekRequest
        Dim FuncRes As New ClassLibrary.mdlStructure.FuncResponse
        Dim DTGrpMgnWs As DataTable
        Dim StGrpMgnWsRes As mdlStructures.stOptionGreekResponse
        Try

            StGrpMarginWsRequest = New mdlStructures.stGreekRequest
            StGrpMarginWsRequest = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, StGrpMarginWsRequest.GetType)


            FuncRes = g_oBusLogic.GetGreekStockFutureData(StGrpMarginWsRequest)
            If FuncRes.bStatus = True Then
                DTGrpMgnWs = New DataTable
                DTGrpMgnWs = FuncRes.oRetObject
                With StGrpMgnWsRes
                    .OptionGreek = New mdlStructures.StOptionGreekRes(39) {}
                    .Pktcount = Math.Ceiling(DTGrpMgnWs.Rows.Count / 40)
                    Dim Indx As Integer
                    For i As Integer = 0 To DTGrpMgnWs.Rows.Count - 1
                        Indx = i Mod 40
                        .OptionGreek(Indx).ClientCode = DTGrpMgnWs.Rows(i).Item("ROWName").ToString.Trim
                        ' Prevbalance is sent as trimmed text in CallPut rather than as a number.
                        .OptionGreek(Indx).CallPut = DTGrpMgnWs.Rows(i).Item("Prevbalance").ToString.Trim
                        .OptionGreek(Indx).SpotPrice = DTGrpMgnWs.Rows(i).Item("Todays")
                        .OptionGreek(Indx).Qty = DTGrpMgnWs.Rows(i).Item("Net")
                        .OptionGreek(Indx).Trade = DTGrpMgnWs.Rows(i).Item("Trade")

                        If (i + 1) Mod 40 = 0 Then
                            If i <> DTGrpMgnWs.Rows.Count - 1 Then
                                .Pktcount = .Pktcount - 1
                                SendData2Clients(StGrpMgnWsRes, mdlStructures.MessageCodes.GreekCalculatorStockFuture, SocketID)
                                ReDim .OptionGreek(39)
                            End If
                        End If
                    Next
                    .Pktcount = 0
                    SendData2Clients(StGrpMgnWsRes, mdlStructures.MessageCodes.GreekCalculatorStockFuture, SocketID)
                End With
            Else
                SendErrorMsg(SocketID, FuncRes.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, FuncRes.Msg, Msgcd)

        End Try
    End Sub


    ''' <summary>
    ''' Sends group name and tag pairs from GetGreekUserData, in ClientCode and CallPut, under
    ''' GreekCalculatorUser in 40-row packets.
    ''' </summary>
    Public Sub ProcessOptionGreeksUserRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sType As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Dim StGrpMarginWsRequest As New mdlStructures.stEVNOBEXDataRequest
        Dim FuncRes As New ClassLibrary.mdlStructure.FuncResponse
        Dim DTGrpMgnWs As DataTable
        Dim StGrpMgnWsRes As mdlStructures.stOptionGreekResponse
        Try

            StGrpMarginWsRequest = New mdlStructures.stEVNOBEXDataRequest
            StGrpMarginWsRequest = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, StGrpMarginWsRequest.GetType)


            FuncRes = g_oBusLogic.GetGreekUserData(StGrpMarginWsRequest)
            If FuncRes.bStatus = True Then
                DTGrpMgnWs = New DataTable
                DTGrpMgnWs = FuncRes.oRetObject
                With StGrpMgnWsRes
                    .OptionGreek = New mdlStructures.StOptionGreekRes(39) {}
                    .Pktcount = Math.Ceiling(DTGrpMgnWs.Rows.Count / 40)
                    Dim Indx As Integer
                    For i As Integer = 0 To DTGrpMgnWs.Rows.Count - 1
                        Indx = i Mod 40
                        .OptionGreek(Indx).ClientCode = DTGrpMgnWs.Rows(i).Item("GrpName").ToString.Trim
                        .OptionGreek(Indx).CallPut = DTGrpMgnWs.Rows(i).Item("Tag").ToString.Trim

                        If (i + 1) Mod 40 = 0 Then
                            If i <> DTGrpMgnWs.Rows.Count - 1 Then
                                .Pktcount = .Pktcount - 1
                                SendData2Clients(StGrpMgnWsRes, mdlStructures.MessageCodes.GreekCalculatorUser, SocketID)
                                ReDim .OptionGreek(39)
                            End If
                        End If
                    Next
                    .Pktcount = 0
                    SendData2Clients(StGrpMgnWsRes, mdlStructures.MessageCodes.GreekCalculatorUser, SocketID)
                End With
            Else
                SendErrorMsg(SocketID, FuncRes.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, FuncRes.Msg, Msgcd)

        End Try
    End Sub

    ''' <summary>
    ''' Passes the decoded request to AddposnData and sends back the rows it returns: symbol, strike
    ''' taken from StrikeRate, call or put, spot, trade price and LTP, prices scaled by 100. Replies
    ''' go out under AddGreekPosn in 40-row packets.
    ''' </summary>
    Public Sub ProcessAddGreekPosnRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Dim StGrpMarginWsRequest As New mdlStructures.stEVNOBEXDataRequest
        Dim FuncRes As New ClassLibrary.mdlStructure.FuncResponse
        Dim f2 As New ClassLibrary.mdlStructure.FuncResponse
        Dim DTGrpMgnWs As DataTable
        Dim StGrpMgnWsRes As mdlStructures.stOptionGreekResponse
        Try

            StGrpMarginWsRequest = New mdlStructures.stEVNOBEXDataRequest
            StGrpMarginWsRequest = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, StGrpMarginWsRequest.GetType)


            FuncRes = g_oBusLogic.AddposnData(StGrpMarginWsRequest)
            If FuncRes.bStatus = True Then
                DTGrpMgnWs = New DataTable
                DTGrpMgnWs = FuncRes.oRetObject
                With StGrpMgnWsRes
                    .OptionGreek = New mdlStructures.StOptionGreekRes(39) {}
                    .Pktcount = Math.Ceiling(DTGrpMgnWs.Rows.Count / 40)
                    Dim Indx As Integer
                    For i As Integer = 0 To DTGrpMgnWs.Rows.Count - 1
                        Indx = i Mod 40
                        .OptionGreek(Indx).Symbol = DTGrpMgnWs.Rows(i).Item("Symbol").ToString.Trim
                        ' The strike comes from the StrikeRate column, not StrikePrice as in the
                        ' other greek replies.
                        .OptionGreek(Indx).StrikePrice = DTGrpMgnWs.Rows(i).Item("StrikeRate") * 100
                        .OptionGreek(Indx).CallPut = DTGrpMgnWs.Rows(i).Item("CallPut").ToString.Trim
                        .OptionGreek(Indx).SpotPrice = DTGrpMgnWs.Rows(i).Item("SpotPrice") * 100
                        .OptionGreek(Indx).TradePrice = DTGrpMgnWs.Rows(i).Item("TradePrice") * 100
                        .OptionGreek(Indx).LTP = DTGrpMgnWs.Rows(i).Item("LTP") * 100

                        If (i + 1) Mod 40 = 0 Then
                            If i <> DTGrpMgnWs.Rows.Count - 1 Then
                                .Pktcount = .Pktcount - 1
                                SendData2Clients(StGrpMgnWsRes, mdlStructures.MessageCodes.AddGreekPosn, SocketID)
                                ReDim .OptionGreek(39)
                            End If
                        End If
                    Next
                    .Pktcount = 0
                    SendData2Clients(StGrpMgnWsRes, mdlStructures.MessageCodes.AddGreekPosn, SocketID)
                End With
            Else
                SendErrorMsg(SocketID, FuncRes.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, FuncRes.Msg, Msgcd)

        End Try
    End Sub

    ''' <summary>
    ''' Decodes a MarginShortFallReply as the request, passes it to GetMarginShortfallReplyData, and
    ''' sends the returned rows back in the same structure, 120 rows per packet under
    ''' MarginShortfallReply. Amounts are copied without scaling.
    ''' </summary>
    Public Sub ProcessMarginShortfallReplyRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Dim StGrpMarginWsRequest As New mdlStructures.MarginShortFallReply
        Dim FuncRes As New ClassLibrary.mdlStructure.FuncResponse
        Dim f2 As New ClassLibrary.mdlStructure.FuncResponse
        Dim DTGrpMgnWs As DataTable
        Dim StGrpMgnWsRes As mdlStructures.MarginShortFallReply
        Try

            StGrpMarginWsRequest = New mdlStructures.MarginShortFallReply
            StGrpMarginWsRequest = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, StGrpMarginWsRequest.GetType)
            FuncRes = g_oBusLogic.GetMarginShortfallReplyData(StGrpMarginWsRequest)
            If FuncRes.bStatus = True Then
                DTGrpMgnWs = New DataTable
                DTGrpMgnWs = FuncRes.oRetObject
                With StGrpMgnWsRes
                    ' 120 slots per packet (upper bound 119), matching the Mod 120 and division by
                    ' 120 below.
                    .Data = New mdlStructures.MarginShortFallReply_Data(119) {}
                    .PktCount = Math.Ceiling(DTGrpMgnWs.Rows.Count / 120)
                    Dim Indx As Integer
                    For i As Integer = 0 To DTGrpMgnWs.Rows.Count - 1
                        Indx = i Mod 120

                        ' Rows with an empty TRADE_DATE are skipped, but their slot index is still
                        ' used, so the slot keeps default values in the packet sent.
                        If Not DTGrpMgnWs.Rows(i).Item("TRADE_DATE").ToString = "" Then
                            With .Data(Indx)
                                .TRADE_DATE = DTGrpMgnWs.Rows(i).Item("TRADE_DATE").ToString
                                .PARTY_CODE = DTGrpMgnWs.Rows(i).Item("PARTY_CODE").ToString
                                .LONG_NAME = DTGrpMgnWs.Rows(i).Item("LONG_NAME").ToString
                                .NFO_INTIAL_MARGIN = DTGrpMgnWs.Rows(i).Item("NFO_INTIAL_MARGIN")
                                .NFO_PREMIUM = DTGrpMgnWs.Rows(i).Item("NFO_PREMIUM")
                                .NCUR_INTIAL_MARGIN = DTGrpMgnWs.Rows(i).Item("NCUR_INTIAL_MARGIN")
                                .NCUR_PREMIUM = DTGrpMgnWs.Rows(i).Item("NCUR_PREMIUM")
                                .MCUR_INTIAL_MARGIN = DTGrpMgnWs.Rows(i).Item("MCUR_INTIAL_MARGIN")
                                .MCUR_PREMIUM = DTGrpMgnWs.Rows(i).Item("MCUR_PREMIUM")
                                .TOTAL_MARGIN = DTGrpMgnWs.Rows(i).Item("TOTAL_MARGIN")
                                .FAMILYCODE = DTGrpMgnWs.Rows(i).Item("FAMILYCODE").ToString
                                .LED_NCM = DTGrpMgnWs.Rows(i).Item("LED_NCM")
                                .LED_BCM = DTGrpMgnWs.Rows(i).Item("LED_BCM")
                                .LED_NFO = DTGrpMgnWs.Rows(i).Item("LED_NFO")
                                .LED_NSX = DTGrpMgnWs.Rows(i).Item("LED_NSX")
                                .LED_MSX = DTGrpMgnWs.Rows(i).Item("LED_MSX")
                                .BENHOLDIN = DTGrpMgnWs.Rows(i).Item("BENHOLDIN")
                                .POAHOLDING = DTGrpMgnWs.Rows(i).Item("POAHOLDING")
                                .COLLATERAL = DTGrpMgnWs.Rows(i).Item("COLLATERAL")
                                .BFO_INTIAL_MARGIN = DTGrpMgnWs.Rows(i).Item("BFO_INTIAL_MARGIN")
                                .BFO_PREMIUM = DTGrpMgnWs.Rows(i).Item("BFO_PREMIUM")
                                .LED_BFO = DTGrpMgnWs.Rows(i).Item("LED_BFO")
                                .NCUR_EXPOSURE_MARGIN = DTGrpMgnWs.Rows(i).Item("NCUR_EXPOSURE_MARGIN")
                                .MCUR_EXPOSURE_MARGIN = DTGrpMgnWs.Rows(i).Item("MCUR_EXPOSURE_MARGIN")
                                .TOTALBALANCE = DTGrpMgnWs.Rows(i).Item("TOTALBALANCE")
                            End With
                        End If
                        ' Every 120th row sends a full packet unless it is the last row; 250 rows
                        ' give packets marked 2, 1 and 0, the last holding 10 rows.
                        If (i + 1) Mod 120 = 0 Then
                            If i <> DTGrpMgnWs.Rows.Count - 1 Then
                                .PktCount = .PktCount - 1
                                SendData2Clients(StGrpMgnWsRes, mdlStructures.MessageCodes.MarginShortfallReply, SocketID)
                                ReDim .Data(119)
                            End If
                        End If


                    Next
                    .PktCount = 0
                    SendData2Clients(StGrpMgnWsRes, mdlStructures.MessageCodes.MarginShortfallReply, SocketID)
                End With
            Else
                SendErrorMsg(SocketID, FuncRes.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Margin ShortFall Reply Request", Msgcd)
        End Try

    End Sub

    ''' <summary>
    ''' Sends the client MTM summary for the decoded ClientPosnRequest and the global client type,
    ''' 60 rows per packet under MTMReportSummary. Every column is optional and copied only if
    ''' present. Many go into stClientSummaryData fields with other names: DayMTM into ProfitLoss,
    ''' TotalMTM into NetTurnOver, the booked and unbooked MTM columns into the AHC and BHC margin
    ''' fields, and ActualCover into MTM.
    ''' </summary>
    Public Sub ProcessMTMReportSummary(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim StOnlClReq As New mdlStructures.ClientPosnRequest
        Dim oData As New ClassLibrary.mdlStructure.FuncResponse
        Dim DTClSumm As DataTable
        Dim StSumData As mdlStructures.stClSummaryDataResponse

        Try
            StOnlClReq = New mdlStructures.ClientPosnRequest
            StOnlClReq = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, StOnlClReq.GetType)
            DTClSumm = New DataTable
            ' gblVar.ClientType is passed with the request, so the same request can give different
            ' rows depending on that global setting.
            oData = g_oBusLogic.GetMTMReportSummary(StOnlClReq, gblVar.ClientType)
            If oData.bStatus = True Then
                DTClSumm = New DataTable
                DTClSumm = oData.oRetObject
                StSumData = New mdlStructures.stClSummaryDataResponse
                With StSumData
                    .stSummData = New mdlStructures.stClientSummaryData(59) {}
                    .PktCount = Math.Ceiling(DTClSumm.Rows.Count / 60)
                    Dim Indx As Integer
                    For i As Integer = 0 To DTClSumm.Rows.Count - 1
                        Indx = i Mod 60
                        ' Every column here is checked before reading, so a source that omits any
                        ' of them leaves that field at its default instead of failing the report.
                        If Not DTClSumm.Columns.IndexOf("BranchId") = -1 Then
                            .stSummData(Indx).BranchID = DTClSumm.Rows(i).Item("BranchId").ToString.Trim
                        End If
                        If Not DTClSumm.Columns.IndexOf("BranchName") = -1 Then
                            .stSummData(Indx).BranchName = DTClSumm.Rows(i).Item("BranchName").ToString.Trim
                        End If
                        If Not DTClSumm.Columns.IndexOf("ClientCode") = -1 Then
                            .stSummData(Indx).ClientCode = DTClSumm.Rows(i).Item("ClientCode").ToString.Trim
                        End If
                        If Not DTClSumm.Columns.IndexOf("LedgerBal") = -1 Then
                            .stSummData(Indx).LedgerBal = DTClSumm.Rows(i).Item("LedgerBal") * 100
                        End If
                        If Not DTClSumm.Columns.IndexOf("NetLedger") = -1 Then
                            .stSummData(Indx).NetLedger = DTClSumm.Rows(i).Item("NetLedger") * 100
                        End If
                        If Not DTClSumm.Columns.IndexOf("Holding") = -1 Then
                            .stSummData(Indx).Holding = DTClSumm.Rows(i).Item("Holding") * 100
                        End If
                        If Not DTClSumm.Columns.IndexOf("DayNetValue") = -1 Then
                            ' DayNetValue travels in NetSummPerc and NetOnlineValue in
                            ' FNOGrossExpo, both scaled by 100.
                            .stSummData(Indx).NetSummPerc = DTClSumm.Rows(i).Item("DayNetValue") * 100
                        End If
                        If Not DTClSumm.Columns.IndexOf("NetOnlineValue") = -1 Then
                            .stSummData(Indx).FNOGrossExpo = DTClSumm.Rows(i).Item("NetOnlineValue") * 100
                        End If
                        If Not DTClSumm.Columns.IndexOf("DayBuyValue") = -1 Then
                            .stSummData(Indx).BuyValue = DTClSumm.Rows(i).Item("DayBuyValue") * 100
                        End If
                        If Not DTClSumm.Columns.IndexOf("DaySellValue") = -1 Then
                            .stSummData(Indx).SellValue = DTClSumm.Rows(i).Item("DaySellValue") * 100
                        End If
                        If Not DTClSumm.Columns.IndexOf("DayMTM") = -1 Then
                            .stSummData(Indx).ProfitLoss = DTClSumm.Rows(i).Item("DayMTM") * 100
                        End If
                        If Not DTClSumm.Columns.IndexOf("TotalMTM") = -1 Then
                            .stSummData(Indx).NetTurnOver = DTClSumm.Rows(i).Item("TotalMTM") * 100
                        End If
                        If Not DTClSumm.Columns.IndexOf("NetValue") = -1 Then
                            .stSummData(Indx).TotalTurnOver = DTClSumm.Rows(i).Item("NetValue") * 100
                        End If
                        If Not DTClSumm.Columns.IndexOf("NetExposure") = -1 Then
                            .stSummData(Indx).Exposure = DTClSumm.Rows(i).Item("NetExposure") * 100
                        End If
                        If Not DTClSumm.Columns.IndexOf("DayBookedMTM") = -1 Then
                            ' The four booked and unbooked MTM columns fill AHCMargin,
                            ' AHCMarginPerc, BHCMargin and BHCMarginPerc in that order.
                            .stSummData(Indx).AHCMargin = DTClSumm.Rows(i).Item("DayBookedMTM") * 100
                        End If
                        If Not DTClSumm.Columns.IndexOf("DayUnBookedMTM") = -1 Then
                            .stSummData(Indx).AHCMarginPerc = DTClSumm.Rows(i).Item("DayUnBookedMTM") * 100
                        End If
                        If Not DTClSumm.Columns.IndexOf("BookedMTM") = -1 Then
                            .stSummData(Indx).BHCMargin = DTClSumm.Rows(i).Item("BookedMTM") * 100
                        End If
                        If Not DTClSumm.Columns.IndexOf("UnBookedMTM") = -1 Then
                            .stSummData(Indx).BHCMarginPerc = DTClSumm.Rows(i).Item("UnBookedMTM") * 100
                        End If
                        If Not DTClSumm.Columns.IndexOf("Difference") = -1 Then
                            .stSummData(Indx).AHCMarginPercNew = DTClSumm.Rows(i).Item("Difference") * 100
                        End If
                        If Not DTClSumm.Columns.IndexOf("CoverPerc") = -1 Then
                            .stSummData(Indx).BHCMarginPercNew = DTClSumm.Rows(i).Item("CoverPerc") * 100
                        End If
                        If Not DTClSumm.Columns.IndexOf("ActualCover") = -1 Then
                            .stSummData(Indx).MTM = DTClSumm.Rows(i).Item("ActualCover") * 100
                        End If
                        If Not DTClSumm.Columns.IndexOf("Collateral") = -1 Then
                            .stSummData(Indx).CollateralValueAHC = DTClSumm.Rows(i).Item("Collateral") * 100
                        End If
                        If Not DTClSumm.Columns.IndexOf("ClientName") = -1 Then
                            .stSummData(Indx).ClientName = DTClSumm.Rows(i).Item("ClientName").ToString.Trim
                        End If
                        If Not DTClSumm.Columns.IndexOf("ClientGroup") = -1 Then
                            .stSummData(Indx).ClientGroup = DTClSumm.Rows(i).Item("ClientGroup").ToString.Trim
                        End If
                        ' Here PktCount is lowered after the send, so the first packet carries the
                        ' full packet count: 150 rows go out marked 3, 2 and 0.
                        If (i + 1) Mod 60 = 0 Then
                            If i <> DTClSumm.Rows.Count - 1 Then
                                SendData2Clients(StSumData, mdlStructures.MessageCodes.MTMReportSummary, SocketID)
                                ReDim .stSummData(59)
                                .PktCount = .PktCount - 1
                            End If
                        End If
                    Next
                    .PktCount = 0
                    SendData2Clients(StSumData, mdlStructures.MessageCodes.MTMReportSummary, SocketID)
                End With
            Else
                SendErrorMsg(SocketID, oData.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process MTM Report Summary Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Sends per-strike call and put open-interest rows from GetOpenInterestAnalysisData; the
    ''' put-side fields have a p prefix. Net changes, strike and prices are scaled by 100, while
    ''' interpretation texts, OI, volume and position counts are copied as they come. Rows go out 40
    ''' per packet under OpenInterestAnalysis.
    ''' </summary>
    Public Sub ProcessOpenInterestAnalysisRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Dim StGrpMarginWsRequest As New mdlStructures.stEVNOBEXDataRequest
        Dim FuncRes As New ClassLibrary.mdlStructure.FuncResponse
        Dim DTGrpMgnWs As DataTable
        Dim StGrpMgnWsRes As mdlStructures.stOpenInterestAnalysisResponse
        Try

            StGrpMarginWsRequest = New mdlStructures.stEVNOBEXDataRequest
            StGrpMarginWsRequest = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, StGrpMarginWsRequest.GetType)


            FuncRes = g_oBusLogic.GetOpenInterestAnalysisData(StGrpMarginWsRequest)
            If FuncRes.bStatus = True Then
                DTGrpMgnWs = New DataTable
                DTGrpMgnWs = FuncRes.oRetObject
                With StGrpMgnWsRes
                    .OpenInetrestAnalysis = New mdlStructures.stOpenInetrestAnalysisRes(39) {}
                    .Pktcount = Math.Ceiling(DTGrpMgnWs.Rows.Count / 40)
                    Dim Indx As Integer
                    For i As Integer = 0 To DTGrpMgnWs.Rows.Count - 1
                        Indx = i Mod 40
                        ' Each row pairs the call side with the put side of one strike; the _put
                        ' or Put suffixed columns feed the p fields.
                        .OpenInetrestAnalysis(Indx).Interpretation = DTGrpMgnWs.Rows(i).Item("InterPretation")
                        .OpenInetrestAnalysis(Indx).pInterpretation = DTGrpMgnWs.Rows(i).Item("InterPretation_put")
                        .OpenInetrestAnalysis(Indx).OIChange = DTGrpMgnWs.Rows(i).Item("OIChange")
                        .OpenInetrestAnalysis(Indx).pOIChange = DTGrpMgnWs.Rows(i).Item("OIChange_put")
                        .OpenInetrestAnalysis(Indx).PriceChange = DTGrpMgnWs.Rows(i).Item("Pricechange")
                        .OpenInetrestAnalysis(Indx).pPriceChange = DTGrpMgnWs.Rows(i).Item("PriceChange_put")
                        .OpenInetrestAnalysis(Indx).Volume = DTGrpMgnWs.Rows(i).Item("Volume")
                        .OpenInetrestAnalysis(Indx).pVolume = DTGrpMgnWs.Rows(i).Item("VolumePut")
                        .OpenInetrestAnalysis(Indx).NetOI = DTGrpMgnWs.Rows(i).Item("NetOI")
                        .OpenInetrestAnalysis(Indx).pNetOI = DTGrpMgnWs.Rows(i).Item("NetOI_put")
                        .OpenInetrestAnalysis(Indx).ChangeInOI = DTGrpMgnWs.Rows(i).Item("ChangeInOI")
                        .OpenInetrestAnalysis(Indx).pChangeInOI = DTGrpMgnWs.Rows(i).Item("ChangeInOIPut")
                        ' Only the price-like values in this row are scaled by 100.
                        .OpenInetrestAnalysis(Indx).NetChange = DTGrpMgnWs.Rows(i).Item("NetChange") * 100
                        .OpenInetrestAnalysis(Indx).pNetChange = DTGrpMgnWs.Rows(i).Item("NetChange_Put") * 100
                        .OpenInetrestAnalysis(Indx).Strike = DTGrpMgnWs.Rows(i).Item("StrikeRate") * 100
                        .OpenInetrestAnalysis(Indx).LTP = DTGrpMgnWs.Rows(i).Item("LTP") * 100
                        .OpenInetrestAnalysis(Indx).pLTP = DTGrpMgnWs.Rows(i).Item("LTP_put") * 100
                        .OpenInetrestAnalysis(Indx).NoofPos = DTGrpMgnWs.Rows(i).Item("cNoOfPos")
                        .OpenInetrestAnalysis(Indx).NoofpPos = DTGrpMgnWs.Rows(i).Item("pNoOfPos")
                        If (i + 1) Mod 40 = 0 Then
                            If i <> DTGrpMgnWs.Rows.Count - 1 Then
                                .Pktcount = .Pktcount - 1
                                SendData2Clients(StGrpMgnWsRes, mdlStructures.MessageCodes.OpenInterestAnalysis, SocketID)
                                ReDim .OpenInetrestAnalysis(39)
                            End If
                        End If
                    Next
                    .Pktcount = 0
                    SendData2Clients(StGrpMgnWsRes, mdlStructures.MessageCodes.OpenInterestAnalysis, SocketID)
                End With
            Else
                SendErrorMsg(SocketID, FuncRes.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, FuncRes.Msg, Msgcd)

        End Try
    End Sub


    ''' <summary>
    ''' Sends the pledge report as a compressed file stream instead of row packets. The DataTable
    ''' from GetPledgeReportNew is compressed with CompressDataTable and sent in FileData chunks of
    ''' up to 10000 bytes under PledgeNew. Each chunk carries its sequence number, the total
    ''' compressed size, the fixed file name MyDt1 and DownloadComplete, which is True only on the
    ''' chunk that brings the byte count up to the total.
    ''' </summary>
    Public Sub ProcessPledgeNewReport(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim stReq As New mdlStructures.ClientPosnRequest
        Dim DT As DataTable

        Try

            Dim FObj As New ClassLibrary.clsFileIO
            Dim CompData As Byte()
            Dim tempDuplicate As Byte()
            stReq = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, stReq.GetType)
            DT = New DataTable
            ' The report comes back as a DataTable directly, so there is no bStatus to check; a
            ' failure surfaces as an exception and the fixed error text.
            DT = g_oBusLogic.GetPledgeReportNew(stReq)

            CompData = FObj.CompressDataTable(DT)

            Dim tempSize As Long
            tempSize = CompData.Length

            ' The array gets tempSize \ 9999 + 1 entries, at least the number of 10000-byte chunks
            ' needed: 25000 bytes give 3 entries and 3 chunks of 10000, 10000 and 5000.
            Dim DCFLmt(tempSize \ 9999) As ClientServer.mdlCustom.FileData
            Dim Indx As Integer = 0
            Dim cnt As Long = 0
            ' An empty compressed result skips the loop, so no chunk is sent.
            Do While cnt < tempSize

                ' A new 10000-byte buffer each pass (upper bound 9999), so the tail of a short
                ' last chunk is zeros and NoOfBytes tells how many bytes are real.
                ReDim tempDuplicate(9999)
                ' Always copies from the start of CompData, which works only because the block
                ' below cuts the sent bytes off before the next pass.
                Array.Copy(CompData, tempDuplicate, Math.Min(tempDuplicate.Length, CompData.Length))
                With DCFLmt(Indx)
                    .NoOfBytes = Math.Min(tempDuplicate.Length, CompData.Length)
                    cnt += .NoOfBytes
                    .SeqNo = Indx
                    .FileSize = tempSize
                    .FileName = "MyDt1"
                    .FileContent = tempDuplicate
                    ' With 25000 bytes cnt goes 10000, 20000, 25000, so only the third chunk is
                    ' marked complete.
                    .DownloadComplete = (cnt = tempSize)
                End With

                ' CompData is shortened only while more than one buffer remains; on the last pass
                ' it is left alone and the loop ends because cnt now equals tempSize.
                If CompData.Length > tempDuplicate.Length Then
                    CompData = ClientServer.mdlCommon.ChopOff(CompData, tempDuplicate.Length)


                End If
                ' Each chunk is sent as soon as it is filled, in SeqNo order.
                SendData2Clients(DCFLmt(Indx), mdlStructures.MessageCodes.PledgeNew, SocketID)
                Indx = Indx + 1
            Loop
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Pledge Report New Request", MsgCd)
        End Try
    End Sub


    ''' <summary>
    ''' Same chunked compressed transfer as ProcessPledgeNewReport, for the rows from
    ''' GetPledgeReportNewDetails, sent under PledgeNewDetails; the chunks also carry the file name
    ''' MyDt1.
    ''' </summary>
    Public Sub ProcessPledgeNewDetailsReport(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim stReq As New mdlStructures.ClientPosnRequest
        Dim DT As DataTable

        Try

            Dim FObj As New ClassLibrary.clsFileIO
            Dim CompData As Byte()
            Dim tempDuplicate As Byte()
            stReq = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, stReq.GetType)
            DT = New DataTable
            DT = g_oBusLogic.GetPledgeReportNewDetails(stReq)


            CompData = FObj.CompressDataTable(DT)
            Dim tempSize As Long
            tempSize = CompData.Length

            ' Sized as in ProcessPledgeNewReport: tempSize \ 9999 + 1 entries always covers the
            ' chunks of 10000 bytes.
            Dim DCFLmt(tempSize \ 9999) As ClientServer.mdlCustom.FileData
            Dim Indx As Integer = 0
            Dim cnt As Long = 0
            Do While cnt < tempSize

                ReDim tempDuplicate(9999)
                Array.Copy(CompData, tempDuplicate, Math.Min(tempDuplicate.Length, CompData.Length))
                With DCFLmt(Indx)
                    .NoOfBytes = Math.Min(tempDuplicate.Length, CompData.Length)
                    cnt += .NoOfBytes
                    .SeqNo = Indx
                    .FileSize = tempSize
                    .FileName = "MyDt1"
                    .FileContent = tempDuplicate
                    .DownloadComplete = (cnt = tempSize)
                End With

                If CompData.Length > tempDuplicate.Length Then
                    CompData = ClientServer.mdlCommon.ChopOff(CompData, tempDuplicate.Length)


                End If
                SendData2Clients(DCFLmt(Indx), mdlStructures.MessageCodes.PledgeNewDetails, SocketID)
                Indx = Indx + 1
            Loop
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Pledge Report New Request", MsgCd)
        End Try
    End Sub


    ''' <summary>
    ''' Saves pledge quantities from a ByteData piece sent by the terminal. The piece is added to a
    ''' Static clsSendRecvDT that every call of this procedure shares. SendComp is set True right
    ''' after adding, so every call rebuilds the table from the buffer, clears it, and passes the
    ''' table with the global client type to GetPledgeQty.
    ''' </summary>
    Public Sub ProcessSavePledgeQty(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim dt As DataTable

        ' Static: created once and kept between calls for the life of the process, shared by every
        ' socket that sends this code.
        Static ClSendRecv As New ClassLibrary.clsSendRecvDT
        Dim strClList As ClassLibrary.mdlCommon.ByteData
        Dim stReq As New mdlStructures.ClientPosnRequest
        Dim oData As New ClassLibrary.mdlStructure.FuncResponse
        Try
            stReq = New mdlStructures.ClientPosnRequest
            oData = New ClassLibrary.mdlStructure.FuncResponse
            dt = New DataTable

            strClList = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, strClList.GetType)

            ClSendRecv.Add(strClList)
            ' Setting SendComp here means each request is treated as complete on its own, whatever
            ' the terminal sent in that flag.
            strClList.SendComp = True

            If strClList.SendComp = True Then
                dt = ClSendRecv.GetDT(True)
                ' Clearing right after building the table empties the shared buffer before the
                ' save runs.
                ClSendRecv.Clear()
                Dim tempSize As Long = 0
                oData = g_oBusLogic.GetPledgeQty(dt, gblVar.ClientType)
                ' The "Data Saved" reply goes out through SendErrorMsg when GetPledgeQty reports
                ' success, and its message otherwise. The text is the only signal the terminal receives.
                If oData.bStatus = True Then
                    SendErrorMsg(SocketID, "Data Saved", MsgCd)
                Else
                    SendErrorMsg(SocketID, oData.Msg, MsgCd)
                End If
            End If
        Catch ex As Exception
            ' Clearing in the catch keeps a failed piece out of the next call's table.
            ClSendRecv.Clear()
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Pledge Report New Request", MsgCd)
        End Try
    End Sub


    ''' <summary>
    ''' Runs GetPledgeAllocation for the decoded request and, once it returns, tells the terminal
    ''' 'Allocaton Completed'; the returned table is not sent. An exception is only logged, so in
    ''' that case the terminal receives no reply at all.
    ''' </summary>
    Public Sub ProcessPledgeAllocation(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim stReq As New mdlStructures.ClientPosnRequest
        Dim dtFNORep As DataTable
        Try

            Dim FObj As New ClassLibrary.clsFileIO
            stReq = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, stReq.GetType)
            dtFNORep = New DataTable
            dtFNORep = g_oBusLogic.GetPledgeAllocation(stReq)
            SendErrorMsg(SocketID, "Allocaton Completed", MsgCd)
        Catch ex As Exception
            ErrorLog(ex)

        End Try
    End Sub


    ''' <summary>
    ''' Gathers a table sent in several pieces. Each call adds its ByteData piece to a Static
    ''' clsSendRecvDT, and only the piece whose SendComp is True triggers GetDT, clears the buffer
    ''' and saves through GetReconcileQty. Earlier pieces get no reply, and the completing one gets
    ''' 'Data Saved' or the business error text.
    ''' </summary>
    Public Sub ProcessSaveReconcileQty(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim dt As DataTable
        Dim stReq As New mdlStructures.ClientPosnRequest
        Dim oData As New ClassLibrary.mdlStructure.FuncResponse
        ' One buffer for every caller and the whole process lifetime, so pieces are joined in
        ' arrival order whichever socket sent them.
        Static ClSendRecv As New ClassLibrary.clsSendRecvDT
        Try

            oData = New ClassLibrary.mdlStructure.FuncResponse
            Dim strClList As ClassLibrary.mdlCommon.ByteData
            dt = New DataTable
            strClList = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, strClList.GetType)

            ClSendRecv.Add(strClList)

            ' Pieces before the last one only accumulate; nothing is saved until the terminal
            ' flags completion.
            If strClList.SendComp = True Then

                ' The buffer is cleared right after the table is built and before the save, so a
                ' failed save leaves no pieces behind.
                dt = ClSendRecv.GetDT(True)
                ClSendRecv.Clear()
                Dim tempSize As Long = 0
                oData = g_oBusLogic.GetReconcileQty(dt)

                If oData.bStatus = True Then
                    SendErrorMsg(SocketID, "Data Saved", MsgCd)
                Else
                    SendErrorMsg(SocketID, oData.Msg, MsgCd)
                End If
            End If
        Catch ex As Exception
            ' This catch clears ClSendRecv, so pieces added before the exception do not stay in
            ' the buffer and become part of the next reconcile request.
            ClSendRecv.Clear()
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Pledge Report New Request", MsgCd)
        End Try
    End Sub

End Module
