' Turns risk-monitoring and surveillance requests that arrive as byte buffers into paged replies
' on the requesting socket. ProcessBytesResDALNELIX picks a handler by message code. Each handler
' rebuilds a request structure with Bytes2Struct, asks g_oBusLogic for a DataTable, and copies
' each row into a fixed-size array inside a response structure. Filled arrays go out through
' SendData2Clients with Pktcount counting down, and on success a final packet with Pktcount 0 ends
' every reply. Amounts and percentages travel as Long values in hundredths, and a failed lookup or
' exception is logged with ErrorLog and reported through SendErrorMsg under the request's message
' code.
Imports ClassLibrary.mdlCommon
Imports ClientServer.mdlCommon
Imports xHawkEyeStructures.mdlStructures

Module mdlReq_DALNELIX

#Region "DALNELIX Processing"

    ''' <summary>
    ''' Returns False only when Msgcd matches none of the six cases. Any handled code returns True,
    ''' even when the handler or this method hit an error, because such errors are reported to the
    ''' client rather than to the caller.
    ''' </summary>
    Function ProcessBytesResDALNELIX(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes) As Boolean
        Dim Bret As Boolean = True
        Try
            Select Case Msgcd
                Case MessageCodes.MSG_DALNELIX_RISK_MONITORING
                    ProcessRiskMonitoring(BytesRes, SocketID, Msgcd)
                Case MessageCodes.MSG_DALNELIX_RISK_MONITORING_COMPARISON
                    ProcessRiskMonitoringComparison(BytesRes, SocketID, Msgcd)
                Case MessageCodes.MSG_DALNELIX_RISK_MONITORING_COMMODITY
                    ProcessRiskMonitoringCommodity(BytesRes, SocketID, Msgcd)
                Case MessageCodes.MSG_DALNELIX_RISK_MONITORING_SUMMARY
                    ProcessRiskMonitoringSummary(BytesRes, SocketID, Msgcd)
                Case MessageCodes.RES_SURVEILLANCE_DATA_REQUEST
                    ' Both surveillance-style handlers take an extra integer argument, passed here
                    ' as 3, ahead of the message code; ProcessRiskMonitoring and its siblings take
                    ' only bytes, socket and code.
                    ProcessSurveillanceDataRequest(BytesRes, SocketID, 3, Msgcd)
                Case MessageCodes.RES_AGRI_NON_AGRI_RISK_REPORT_DATA_REQUEST
                    ProcessAgriNonAgriRiskReportRequest(BytesRes, SocketID, 3, Msgcd)
                Case Else
                    Bret = False
            End Select
        Catch exp As Exception
            ErrorLog(exp)
            ' This catch sends a fixed text. The handlers catch their own exceptions and send
            ' their own messages, so this path covers only failures raised outside them.
            SendErrorMsg(SocketID, "Unable to Process 'ProcessBytesRes'", Msgcd)
        End Try
        Return Bret
    End Function

    ''' <summary>
    ''' Sends per-client risk rows under MSG_DALNELIX_RISK_MONITORING in packets of 50. A failed lookup
    ''' or any exception produces an error message instead of, or after, the data.
    ''' </summary>
    Sub ProcessRiskMonitoring(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim stClientPosnRequest As stClientPosnRequestNew
        Dim Response As ClassLibrary.mdlStructure.FuncResponse
        Response = New ClassLibrary.mdlStructure.FuncResponse
        Try
            ' The fresh instance only supplies GetType, so Bytes2Struct knows which structure
            ' layout to fill; the structure it returns replaces this instance on the next line.
            stClientPosnRequest = New stClientPosnRequestNew
            stClientPosnRequest = CType(Bytes2Struct(Bytes2Process, stClientPosnRequest.GetType), stClientPosnRequestNew)
            ' On success the table of rows is carried in oRetObject. On failure only bStatus and
            ' Msg are used below.
            Response = g_oBusLogic.GetRiskMonitoring(stClientPosnRequest)
            If Response.bStatus Then
                Dim dtRes As New DataTable

                ' The New DataTable above is discarded here. If oRetObject is not a DataTable, the
                ' cast throws and the catch sends Response.Msg as an error.
                dtRes = CType(Response.oRetObject, DataTable)

                Dim stXM2MRes As New stXM2MResponse
                ' ReDim to 49 gives slots 0 to 49, which matches the Mod 50 paging below. Changing
                ' the page size means changing this bound, the divisor in Ceiling, both Mod 50
                ' tests and the ReDim after each send together.
                ReDim stXM2MRes.XM2MData(49)
                ' Floating division then Ceiling gives the number of packets: 120 rows give 2.4,
                ' rounded up to 3; 100 rows give exactly 2; an empty table gives 0.
                stXM2MRes.Pktcount = CInt(Math.Ceiling(dtRes.Rows.Count / 50))
                For iCtr As Integer = 0 To dtRes.Rows.Count - 1
                    ' The slot within the current packet: row 0 and row 50 both land in slot 0,
                    ' because the array is reallocated after every full packet is sent.
                    Dim i As Integer = iCtr Mod 50
                    With stXM2MRes
                        ' ClientCode, ClientName, BranchID and the unguarded numeric columns below
                        ' must exist in the table. A missing column makes the DataRow indexer
                        ' throw, which aborts the reply with an error after any packets already
                        ' sent.
                        .XM2MData(i).ClientCode = dtRes.Rows(iCtr)("ClientCode").ToString

                        ' Columns.Contains here and IndexOf <> -1 further down test the same
                        ' thing. Optional columns that have an Else branch get "" or 0 when
                        ' absent.
                        If dtRes.Columns.Contains("ClientStatus") = True Then
                            .XM2MData(i).ClientStatus = dtRes.Rows(iCtr)("ClientStatus").ToString
                        Else
                            .XM2MData(i).ClientStatus = ""
                        End If
                        .XM2MData(i).ClientName = dtRes.Rows(iCtr)("ClientName").ToString
                        If (dtRes.Columns.IndexOf("ClientType") <> -1) Then
                            .XM2MData(i).ClientType = dtRes.Rows(iCtr)("ClientType").ToString
                        Else
                            .XM2MData(i).ClientType = ""
                        End If
                        .XM2MData(i).BranchID = dtRes.Rows(iCtr)("BranchID").ToString
                        ' With no Else branch, a missing ZoneCode column leaves the slot's field
                        ' at its default from the last ReDim, not at "".
                        If dtRes.Columns.Contains("ZoneCode") = True Then
                            .XM2MData(i).ZoneCode = dtRes.Rows(iCtr)("ZoneCode").ToString
                        End If
                        ' Amounts are sent in hundredths as Long. CLng rounds half to even, so 1.5
                        ' becomes 150 and 0.125 becomes 12, not 13. A DBNull cell makes CDbl throw
                        ' and ends the reply with an error.
                        .XM2MData(i).LedBal = CLng(CDbl(dtRes.Rows(iCtr)("LedBal")) * 100)
                        .XM2MData(i).ChequeRecd = CLng(CDbl(dtRes.Rows(iCtr)("ChequeRecd")) * 100)
                        .XM2MData(i).CashBuyValue = CLng(CDbl(dtRes.Rows(iCtr)("CashBuyValue")) * 100)
                        .XM2MData(i).CashSellValue = CLng(CDbl(dtRes.Rows(iCtr)("CashSellValue")) * 100)
                        .XM2MData(i).ShortSell = CLng(CDbl(dtRes.Rows(iCtr)("ShortSell")) * 100)
                        ' From here several fields take columns of other names, such as OptBuyPrem
                        ' into StockValue and OptSellPrem into MgnAvailOnBOD. The pairing exists
                        ' only in these lines, so renaming a column or field means editing the
                        ' matching line.
                        .XM2MData(i).StockValue = CLng(CDbl(dtRes.Rows(iCtr)("OptBuyPrem")) * 100)
                        .XM2MData(i).MgnAvailOnBOD = CLng(CDbl(dtRes.Rows(iCtr)("OptSellPrem")) * 100)
                        .XM2MData(i).CashM2M = CLng(CDbl(dtRes.Rows(iCtr)("FUTM2M")) * 100)
                        .XM2MData(i).RealTimeLedBal = CLng(CDbl(dtRes.Rows(iCtr)("RealTmLedbal")) * 100)
                        .XM2MData(i).FNOMargin = CLng(CDbl(dtRes.Rows(iCtr)("RealTmtotStkBHC")) * 100)
                        .XM2MData(i).FNOM2M = CLng(CDbl(dtRes.Rows(iCtr)("RealTmOptBuyPrem")) * 100)
                        .XM2MData(i).OptBSPrem = CLng(CDbl(dtRes.Rows(iCtr)("RealTmOptSellPrem")) * 100)
                        .XM2MData(i).Collateral = CLng(CDbl(dtRes.Rows(iCtr)("CoverValBHC")) * 100)
                        .XM2MData(i).LiquidateValue = CLng(CDbl(dtRes.Rows(iCtr)("CoverValBHCPer")) * 100)
                        .XM2MData(i).MgnAvailOnLTP = CLng(CDbl(dtRes.Rows(iCtr)("RealTmTotStkAHC")) * 100)
                        .XM2MData(i).ShortMargin = CLng(CDbl(dtRes.Rows(iCtr)("CoverValAHC")) * 100)
                        .XM2MData(i).SPANMgn = CLng(CDbl(dtRes.Rows(iCtr)("CoverValAHCPer")) * 100)
                        .XM2MData(i).SMgn = CLng(CDbl(dtRes.Rows(iCtr)("SMgn")) * 100)
                        .XM2MData(i).CMTM = CLng(CDbl(dtRes.Rows(iCtr)("CMTM")) * 100)
                        .XM2MData(i).FMTM = CLng(CDbl(dtRes.Rows(iCtr)("FMTM")) * 100)
                        If (dtRes.Columns.IndexOf("ApprovedUncoveredLimit") <> -1) Then
                            ' Unlike the other amounts, this value is converted with CLng alone
                            ' and is not multiplied by 100. A cell holding 2500.4 is sent as 2500.
                            .XM2MData(i).ApprovedUncoveredLimit = CLng(dtRes.Rows(iCtr)("ApprovedUncoveredLimit"))
                        End If
                        If (dtRes.Columns.IndexOf("ApprovedBy") <> -1) Then
                            ' CStr throws on a DBNull cell, whereas ToString yields "". A null in
                            ' Ageing or FamilyCode ends the reply with an error.
                            .XM2MData(i).ApprovedBy = dtRes.Rows(iCtr)("ApprovedBy").ToString
                        Else
                            .XM2MData(i).ApprovedBy = ""
                        End If
                        If (dtRes.Columns.IndexOf("Remarks") <> -1) Then
                            .XM2MData(i).Remarks = dtRes.Rows(iCtr)("Remarks").ToString
                        Else
                            .XM2MData(i).Remarks = ""
                        End If
                        If (dtRes.Columns.IndexOf("ValidityDate") <> -1) Then
                            ' CDate throws on DBNull or on text that is not a date, so a null
                            ' validity date ends the reply with an error. D2N's result is stored
                            ' as it is.
                            .XM2MData(i).ValidityDate = D2N(CDate(dtRes.Rows(iCtr)("ValidityDate")))
                        End If

                        If (dtRes.Columns.IndexOf("CoverPerc") <> -1) Then
                            ' A percentage is scaled like an amount: 12.5 is sent as 1250.
                            .XM2MData(i).CoverPerc = CLng(CDbl(dtRes.Rows(iCtr)("CoverPerc")) * 100)
                        End If
                        If (dtRes.Columns.IndexOf("ExpUnderlying") <> -1) Then
                            .XM2MData(i).ExpUnderlying = CLng(CDbl(dtRes.Rows(iCtr)("ExpUnderlying")) * 100)
                        End If
                        If (dtRes.Columns.IndexOf("TodaysCURRMTM") <> -1) Then
                            .XM2MData(i).TodaysCURRMTM = CLng(CDbl(dtRes.Rows(iCtr)("TodaysCURRMTM")) * 100)
                        End If
                        If (dtRes.Columns.IndexOf("SpanExpCurrMgnApp") <> -1) Then
                            .XM2MData(i).SpanExpCurrMgnApp = CLng(CDbl(dtRes.Rows(iCtr)("SpanExpCurrMgnApp")) * 100)
                        End If
                        If (dtRes.Columns.IndexOf("RemarksAmt") <> -1) Then
                            .XM2MData(i).RemarksAmt = CLng(CDbl(dtRes.Rows(iCtr)("RemarksAmt")) * 100)
                        End If
                        If (dtRes.Columns.IndexOf("ZoneRemarks") <> -1) Then
                            .XM2MData(i).ZoneRemarks = dtRes.Rows(iCtr)("ZoneRemarks").ToString
                        Else
                            .XM2MData(i).ZoneRemarks = ""
                        End If
                        If (dtRes.Columns.IndexOf("MgnShortFall") <> -1) Then
                            .XM2MData(i).MgnshortFall = CLng(CDbl(dtRes.Rows(iCtr)("MgnShortFall")) * 100)
                        End If
                        If (dtRes.Columns.IndexOf("OSSales") <> -1) Then
                            .XM2MData(i).OSSales = CLng(CDbl(dtRes.Rows(iCtr)("OSSales")) * 100)
                        End If
                        If (dtRes.Columns.IndexOf("SBNetBalAmt") <> -1) Then
                            .XM2MData(i).SBNetBalAmt = CLng(CDbl(dtRes.Rows(iCtr)("SBNetBalAmt")) * 100)
                        End If
                        If dtRes.Columns.Contains("ContactPerson") = True Then
                            .XM2MData(i).ContactPerson = dtRes.Rows(iCtr)("ContactPerson").ToString
                        End If
                        If (dtRes.Columns.IndexOf("Ageing") <> -1) Then
                            .XM2MData(i).Ageing = CStr(dtRes.Rows(iCtr)("Ageing"))
                        Else
                            .XM2MData(i).Ageing = ""
                        End If
                        If (dtRes.Columns.IndexOf("FamilyCode") <> -1) Then
                            .XM2MData(i).FamilyCode = CStr(dtRes.Rows(iCtr)("FamilyCode"))
                        Else
                            .XM2MData(i).FamilyCode = ""
                        End If
                        If (dtRes.Columns.IndexOf("RealTmTotStkAHCLKP") <> -1) Then
                            ' Sent unscaled, like ApprovedUncoveredLimit, and set to 0 when the
                            ' column is absent.
                            .XM2MData(i).RealTmTotStkAHCLKP = CLng(dtRes.Rows(iCtr)("RealTmTotStkAHCLKP"))
                        Else
                            .XM2MData(i).RealTmTotStkAHCLKP = 0
                        End If

                        If (dtRes.Columns.IndexOf("MutualFundValAHC") <> -1) Then
                            .XM2MData(i).MutualFundValAHC = CLng(CDbl(dtRes.Rows(iCtr)("MutualFundValAHC")) * 100)
                        End If

                        If (dtRes.Columns.IndexOf("MutualFundValBHC") <> -1) Then
                            .XM2MData(i).MutualFundValBHC = CLng(CDbl(dtRes.Rows(iCtr)("MutualFundValBHC")) * 100)
                        End If
                        If (dtRes.Columns.IndexOf("SPANMgn") <> -1) Then
                            ' Spnmgn is filled from the SPANMgn column, while the similarly named
                            ' SPANMgn field already holds CoverValAHCPer from above.
                            .XM2MData(i).Spnmgn = CLng(CDbl(dtRes.Rows(iCtr)("SPANMgn")) * 100)
                        End If
                        If (dtRes.Columns.IndexOf("EXPMgn") <> -1) Then
                            .XM2MData(i).Expmgn = CLng(CDbl(dtRes.Rows(iCtr)("EXPMgn")) * 100)
                        End If
                    End With
                    ' A full packet is sent only when it is not the last row. With 100 rows, the
                    ' send at index 49 carries Pktcount 1. At index 99 nothing is sent here, and
                    ' the final send below carries rows 50 to 99 with Pktcount 0.
                    If (((iCtr + 1) Mod 50) = 0) Then
                        If iCtr <> (dtRes.Rows.Count - 1) Then
                            ' Decrementing before each send makes the counter on the wire count
                            ' down. With 120 rows the packets carry 2, then 1, and the final one
                            ' carries 0.
                            stXM2MRes.Pktcount = stXM2MRes.Pktcount - 1
                            SendData2Clients(stXM2MRes, MessageCodes.MSG_DALNELIX_RISK_MONITORING, SocketID)
                            ' A fresh array gives the next packet empty slots, so a short last
                            ' packet holds only this page's rows in its low slots, with defaults
                            ' after them.
                            ReDim stXM2MRes.XM2MData(49)
                        End If
                    End If
                Next

                ' This send runs even for an empty table. The client then gets a single packet of
                ' 50 default entries with Pktcount 0, which is also how every successful reply
                ' ends.
                stXM2MRes.Pktcount = 0
                SendData2Clients(stXM2MRes, MessageCodes.MSG_DALNELIX_RISK_MONITORING, SocketID)
            Else
                ' The lookup failed, so no data packet is sent, only the message from the business
                ' layer.
                SendErrorMsg(SocketID, Response.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Packets sent before the exception have already gone out, so the client can receive
            ' partial data followed by this error. If the exception came before the lookup
            ' returned, Msg is whatever the freshly constructed FuncResponse holds.
            SendErrorMsg(SocketID, Response.Msg, Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same read, page and send steps as ProcessRiskMonitoring under
    ''' MSG_DALNELIX_RISK_MONITORING_COMPARISON, adding previous-day comparison columns. ClientType
    ''' is not read, and ClientName is required.
    ''' </summary>
    Sub ProcessRiskMonitoringComparison(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim stClientPosnRequest As stClientPosnRequestNew
        Dim Response As ClassLibrary.mdlStructure.FuncResponse
        Response = New ClassLibrary.mdlStructure.FuncResponse
        Try
            stClientPosnRequest = New stClientPosnRequestNew
            stClientPosnRequest = CType(Bytes2Struct(Bytes2Process, stClientPosnRequest.GetType), stClientPosnRequestNew)
            Response = g_oBusLogic.GetRiskMonitoringComparison(stClientPosnRequest)
            If Response.bStatus Then
                Dim dtRes As New DataTable

                dtRes = CType(Response.oRetObject, DataTable)

                Dim stXM2MRes As New stXM2MResponse
                ReDim stXM2MRes.XM2MData(49)
                ' Same 50-row paging as the other risk replies: 75 rows give 2 packets, carrying 1
                ' and then 0.
                stXM2MRes.Pktcount = CInt(Math.Ceiling(dtRes.Rows.Count / 50))
                For iCtr As Integer = 0 To dtRes.Rows.Count - 1
                    Dim i As Integer = iCtr Mod 50
                    With stXM2MRes
                        .XM2MData(i).ClientCode = dtRes.Rows(iCtr)("ClientCode").ToString
                        If dtRes.Columns.Contains("ClientStatus") = True Then
                            .XM2MData(i).ClientStatus = dtRes.Rows(iCtr)("ClientStatus").ToString
                        Else
                            .XM2MData(i).ClientStatus = ""
                        End If
                        ' Unlike ProcessRiskMonitoring, the ClientType field is never set here, so
                        ' it keeps its default from the ReDim.
                        .XM2MData(i).ClientName = dtRes.Rows(iCtr)("ClientName").ToString
                        .XM2MData(i).BranchID = dtRes.Rows(iCtr)("BranchID").ToString
                        If dtRes.Columns.Contains("ZoneCode") = True Then
                            .XM2MData(i).ZoneCode = dtRes.Rows(iCtr)("ZoneCode").ToString
                        End If
                        .XM2MData(i).LedBal = CLng(CDbl(dtRes.Rows(iCtr)("LedBal")) * 100)
                        .XM2MData(i).ChequeRecd = CLng(CDbl(dtRes.Rows(iCtr)("ChequeRecd")) * 100)
                        .XM2MData(i).CashBuyValue = CLng(CDbl(dtRes.Rows(iCtr)("CashBuyValue")) * 100)
                        .XM2MData(i).CashSellValue = CLng(CDbl(dtRes.Rows(iCtr)("CashSellValue")) * 100)
                        .XM2MData(i).ShortSell = CLng(CDbl(dtRes.Rows(iCtr)("ShortSell")) * 100)
                        .XM2MData(i).StockValue = CLng(CDbl(dtRes.Rows(iCtr)("OptBuyPrem")) * 100)
                        .XM2MData(i).MgnAvailOnBOD = CLng(CDbl(dtRes.Rows(iCtr)("OptSellPrem")) * 100)
                        .XM2MData(i).CashM2M = CLng(CDbl(dtRes.Rows(iCtr)("FUTM2M")) * 100)
                        .XM2MData(i).RealTimeLedBal = CLng(CDbl(dtRes.Rows(iCtr)("RealTmLedbal")) * 100)
                        .XM2MData(i).FNOMargin = CLng(CDbl(dtRes.Rows(iCtr)("RealTmtotStkBHC")) * 100)
                        .XM2MData(i).FNOM2M = CLng(CDbl(dtRes.Rows(iCtr)("RealTmOptBuyPrem")) * 100)
                        .XM2MData(i).OptBSPrem = CLng(CDbl(dtRes.Rows(iCtr)("RealTmOptSellPrem")) * 100)
                        .XM2MData(i).Collateral = CLng(CDbl(dtRes.Rows(iCtr)("CoverValBHC")) * 100)
                        .XM2MData(i).LiquidateValue = CLng(CDbl(dtRes.Rows(iCtr)("CoverValBHCPer")) * 100)
                        .XM2MData(i).MgnAvailOnLTP = CLng(CDbl(dtRes.Rows(iCtr)("RealTmTotStkAHC")) * 100)
                        .XM2MData(i).ShortMargin = CLng(CDbl(dtRes.Rows(iCtr)("CoverValAHC")) * 100)
                        .XM2MData(i).SPANMgn = CLng(CDbl(dtRes.Rows(iCtr)("CoverValAHCPer")) * 100)
                        .XM2MData(i).SMgn = CLng(CDbl(dtRes.Rows(iCtr)("SMgn")) * 100)
                        .XM2MData(i).CMTM = CLng(CDbl(dtRes.Rows(iCtr)("CMTM")) * 100)
                        .XM2MData(i).FMTM = CLng(CDbl(dtRes.Rows(iCtr)("FMTM")) * 100)
                        ' ============================[[ Additional Return value ]] =================================
                        .XM2MData(i).PrevFNOMgn = CLng(CDbl(dtRes.Rows(iCtr)("PrevDayLedWOSpnMgn")) * 100)
                        ' The previous-day columns are unguarded, so the comparison query must
                        ' return all five, and none may be DBNull. Each lands in a field of
                        ' another name, such as DiffPrevCurrDayLed into ACat and DebitAboveT90
                        ' into ZCat.
                        .XM2MData(i).TotalM2M = CLng(CDbl(dtRes.Rows(iCtr)("PrevDayCoverValBHC")) * 100)
                        .XM2MData(i).ACat = CLng(CDbl(dtRes.Rows(iCtr)("DiffPrevCurrDayLed")) * 100)
                        .XM2MData(i).ACatAHC = CLng(CDbl(dtRes.Rows(iCtr)("DiffPrevCurrDayCoverBHC")) * 100)
                        .XM2MData(i).ZCat = CLng(CDbl(dtRes.Rows(iCtr)("DebitAboveT90")) * 100)
                    End With
                    If (((iCtr + 1) Mod 50) = 0) Then
                        If iCtr <> (dtRes.Rows.Count - 1) Then
                            stXM2MRes.Pktcount = stXM2MRes.Pktcount - 1
                            ' Packets go out under the comparison code, which matches Msgcd when
                            ' called from ProcessBytesResDALNELIX.
                            SendData2Clients(stXM2MRes, MessageCodes.MSG_DALNELIX_RISK_MONITORING_COMPARISON, SocketID)
                            ReDim stXM2MRes.XM2MData(49)
                        End If
                    End If
                Next

                stXM2MRes.Pktcount = 0
                ' The closing Pktcount 0 packet is sent whether or not earlier packets went out.
                SendData2Clients(stXM2MRes, MessageCodes.MSG_DALNELIX_RISK_MONITORING_COMPARISON, SocketID)
            Else
                SendErrorMsg(SocketID, Response.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' As in the other handlers, the catch reuses Response.Msg rather than the exception
            ' text, which goes only to ErrorLog.
            SendErrorMsg(SocketID, Response.Msg, Msgcd)
        End Try
    End Sub


    ''' <summary>
    ''' Same paging and base column mapping as the comparison handler, sent under
    ''' MSG_DALNELIX_RISK_MONITORING_COMMODITY, with two optional extra columns.
    ''' </summary>
    Sub ProcessRiskMonitoringCommodity(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim stClientPosnRequest As stClientPosnRequestNew
        Dim Response As ClassLibrary.mdlStructure.FuncResponse
        Response = New ClassLibrary.mdlStructure.FuncResponse
        Try
            stClientPosnRequest = New stClientPosnRequestNew
            stClientPosnRequest = CType(Bytes2Struct(Bytes2Process, stClientPosnRequest.GetType), stClientPosnRequestNew)
            Response = g_oBusLogic.GetRiskMonitoringCommodity(stClientPosnRequest)
            If Response.bStatus Then
                Dim dtRes As New DataTable

                dtRes = CType(Response.oRetObject, DataTable)

                Dim stXM2MRes As New stXM2MResponse
                ReDim stXM2MRes.XM2MData(49)
                ' An empty commodity table still produces the single Pktcount 0 packet sent after
                ' the loop.
                stXM2MRes.Pktcount = CInt(Math.Ceiling(dtRes.Rows.Count / 50))
                For iCtr As Integer = 0 To dtRes.Rows.Count - 1
                    Dim i As Integer = iCtr Mod 50
                    With stXM2MRes
                        .XM2MData(i).ClientCode = dtRes.Rows(iCtr)("ClientCode").ToString
                        If dtRes.Columns.Contains("ClientStatus") = True Then
                            .XM2MData(i).ClientStatus = dtRes.Rows(iCtr)("ClientStatus").ToString
                        Else
                            .XM2MData(i).ClientStatus = ""
                        End If
                        .XM2MData(i).ClientName = dtRes.Rows(iCtr)("ClientName").ToString
                        .XM2MData(i).BranchID = dtRes.Rows(iCtr)("BranchID").ToString
                        If dtRes.Columns.Contains("ZoneCode") = True Then
                            .XM2MData(i).ZoneCode = dtRes.Rows(iCtr)("ZoneCode").ToString
                        End If
                        .XM2MData(i).LedBal = CLng(CDbl(dtRes.Rows(iCtr)("LedBal")) * 100)
                        .XM2MData(i).ChequeRecd = CLng(CDbl(dtRes.Rows(iCtr)("ChequeRecd")) * 100)
                        .XM2MData(i).CashBuyValue = CLng(CDbl(dtRes.Rows(iCtr)("CashBuyValue")) * 100)
                        .XM2MData(i).CashSellValue = CLng(CDbl(dtRes.Rows(iCtr)("CashSellValue")) * 100)
                        .XM2MData(i).ShortSell = CLng(CDbl(dtRes.Rows(iCtr)("ShortSell")) * 100)
                        .XM2MData(i).StockValue = CLng(CDbl(dtRes.Rows(iCtr)("OptBuyPrem")) * 100)
                        .XM2MData(i).MgnAvailOnBOD = CLng(CDbl(dtRes.Rows(iCtr)("OptSellPrem")) * 100)
                        .XM2MData(i).CashM2M = CLng(CDbl(dtRes.Rows(iCtr)("FUTM2M")) * 100)
                        .XM2MData(i).RealTimeLedBal = CLng(CDbl(dtRes.Rows(iCtr)("RealTmLedbal")) * 100)
                        .XM2MData(i).FNOMargin = CLng(CDbl(dtRes.Rows(iCtr)("RealTmtotStkBHC")) * 100)
                        .XM2MData(i).FNOM2M = CLng(CDbl(dtRes.Rows(iCtr)("RealTmOptBuyPrem")) * 100)
                        .XM2MData(i).OptBSPrem = CLng(CDbl(dtRes.Rows(iCtr)("RealTmOptSellPrem")) * 100)
                        .XM2MData(i).Collateral = CLng(CDbl(dtRes.Rows(iCtr)("CoverValBHC")) * 100)
                        .XM2MData(i).LiquidateValue = CLng(CDbl(dtRes.Rows(iCtr)("CoverValBHCPer")) * 100)
                        .XM2MData(i).MgnAvailOnLTP = CLng(CDbl(dtRes.Rows(iCtr)("RealTmTotStkAHC")) * 100)
                        .XM2MData(i).ShortMargin = CLng(CDbl(dtRes.Rows(iCtr)("CoverValAHC")) * 100)
                        .XM2MData(i).SPANMgn = CLng(CDbl(dtRes.Rows(iCtr)("CoverValAHCPer")) * 100)
                        .XM2MData(i).SMgn = CLng(CDbl(dtRes.Rows(iCtr)("SMgn")) * 100)
                        .XM2MData(i).CMTM = CLng(CDbl(dtRes.Rows(iCtr)("CMTM")) * 100)
                        .XM2MData(i).FMTM = CLng(CDbl(dtRes.Rows(iCtr)("FMTM")) * 100)

                        If dtRes.Columns.IndexOf("ExcessMgnUtilised") <> -1 Then
                            ' The column is spelled ExcessMgnUtilised and the field
                            ' ExcessMgnUtilized. The value is scaled to hundredths only when the
                            ' column is present; otherwise the field keeps its default.
                            .XM2MData(i).ExcessMgnUtilized = CLng(CDbl(dtRes.Rows(iCtr)("ExcessMgnUtilised")) * 100)
                        End If

                        ' ============================[[ Additional Return value ]] =================================
                        If (dtRes.Columns.IndexOf("FamilyCode") <> -1) Then
                            ' CStr throws on a DBNull family code, which ends the reply with an
                            ' error. When the column is absent, the field is left at its default
                            ' instead of being set to "".
                            .XM2MData(i).FamilyCode = CStr(dtRes.Rows(iCtr)("FamilyCode"))
                        End If


                    End With
                    If (((iCtr + 1) Mod 50) = 0) Then
                        If iCtr <> (dtRes.Rows.Count - 1) Then
                            stXM2MRes.Pktcount = stXM2MRes.Pktcount - 1
                            ' Each full 50-row packet is sent before the array is reallocated, so
                            ' the same structure instance is reused for every page.
                            SendData2Clients(stXM2MRes, MessageCodes.MSG_DALNELIX_RISK_MONITORING_COMMODITY, SocketID)
                            ReDim stXM2MRes.XM2MData(49)
                        End If
                    End If
                Next

                stXM2MRes.Pktcount = 0
                SendData2Clients(stXM2MRes, MessageCodes.MSG_DALNELIX_RISK_MONITORING_COMMODITY, SocketID)
            Else
                SendErrorMsg(SocketID, Response.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, Response.Msg, Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends a shorter per-client summary under MSG_DALNELIX_RISK_MONITORING_SUMMARY. Only balance,
    ''' cover and margin columns are required, and most descriptive columns are optional.
    ''' </summary>
    Sub ProcessRiskMonitoringSummary(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim stClientPosnRequest As stClientPosnRequestNew
        Dim Response As ClassLibrary.mdlStructure.FuncResponse
        Response = New ClassLibrary.mdlStructure.FuncResponse
        Try
            stClientPosnRequest = New stClientPosnRequestNew
            stClientPosnRequest = CType(Bytes2Struct(Bytes2Process, stClientPosnRequest.GetType), stClientPosnRequestNew)
            Response = g_oBusLogic.GetRiskMonitoringSummary(stClientPosnRequest)
            If Response.bStatus Then
                Dim dtRes As New DataTable

                dtRes = CType(Response.oRetObject, DataTable)

                Dim stXM2MRes As New stXM2MResponse
                ReDim stXM2MRes.XM2MData(49)
                ' Paging is identical to the other risk replies, 50 rows per packet with Pktcount
                ' counting down to 0.
                stXM2MRes.Pktcount = CInt(Math.Ceiling(dtRes.Rows.Count / 50))
                For iCtr As Integer = 0 To dtRes.Rows.Count - 1
                    Dim i As Integer = iCtr Mod 50
                    With stXM2MRes
                        .XM2MData(i).ClientCode = dtRes.Rows(iCtr)("ClientCode").ToString

                        ' Here ClientName is optional and becomes "" when absent; the other risk
                        ' handlers require it.
                        If dtRes.Columns.IndexOf("ClientName") <> -1 Then
                            .XM2MData(i).ClientName = dtRes.Rows(iCtr)("ClientName").ToString
                        Else
                            .XM2MData(i).ClientName = ""
                        End If
                        If (dtRes.Columns.IndexOf("ClientType") <> -1) Then
                            .XM2MData(i).ClientType = dtRes.Rows(iCtr)("ClientType").ToString
                        Else
                            .XM2MData(i).ClientType = ""
                        End If
                        .XM2MData(i).BranchID = dtRes.Rows(iCtr)("BranchID").ToString
                        If dtRes.Columns.Contains("ZoneCode") = True Then
                            .XM2MData(i).ZoneCode = dtRes.Rows(iCtr)("ZoneCode").ToString
                        End If
                        .XM2MData(i).RealTimeLedBal = CLng(CDbl(dtRes.Rows(iCtr)("RealTmLedbal")) * 100)
                        .XM2MData(i).Collateral = CLng(CDbl(dtRes.Rows(iCtr)("CoverValBHC")) * 100)
                        .XM2MData(i).LiquidateValue = CLng(CDbl(dtRes.Rows(iCtr)("CoverValBHCPer")) * 100)
                        ' CoverValAHC goes to CovervalAHC here, whereas the other risk handlers
                        ' put the same column into ShortMargin.
                        .XM2MData(i).CovervalAHC = CLng(CDbl(dtRes.Rows(iCtr)("CoverValAHC")) * 100)
                        .XM2MData(i).SPANMgn = CLng(CDbl(dtRes.Rows(iCtr)("CoverValAHCPer")) * 100)
                        .XM2MData(i).SMgn = CLng(CDbl(dtRes.Rows(iCtr)("SMgn")) * 100)

                        If (dtRes.Columns.IndexOf("Remarks") <> -1) Then
                            .XM2MData(i).Remarks = dtRes.Rows(iCtr)("Remarks").ToString
                        Else
                            .XM2MData(i).Remarks = ""
                        End If
                        ' The column is read as ContPerson, not ContactPerson, and must exist.
                        ' CStr throws on DBNull, so a client row without a contact ends the reply
                        ' with an error.
                        .XM2MData(i).ContactPerson = CStr(dtRes.Rows(iCtr)("ContPerson"))
                        ' SBNetBalAmt is required here and fills NetCashPosn, while
                        ' ProcessRiskMonitoring treats it as optional and fills SBNetBalAmt.
                        .XM2MData(i).NetCashPosn = CLng(CDbl(dtRes.Rows(iCtr)("SBNetBalAmt")) * 100)
                        If (dtRes.Columns.IndexOf("CoverPerc") <> -1) Then
                            .XM2MData(i).CoverPerc = CLng(CDbl(dtRes.Rows(iCtr)("CoverPerc")) * 100)
                        Else
                            ' An absent CoverPerc column yields 0, so a client cannot tell a
                            ' missing column from a zero cover percentage.
                            .XM2MData(i).CoverPerc = 0
                        End If
                        If (dtRes.Columns.IndexOf("Ageing") <> -1) Then
                            .XM2MData(i).Ageing = CStr(dtRes.Rows(iCtr)("Ageing"))
                        Else
                            .XM2MData(i).Ageing = ""
                        End If
                        If (dtRes.Columns.IndexOf("ExpUnderlying") <> -1) Then
                            .XM2MData(i).ExpUnderlying = CLng(CDbl(dtRes.Rows(iCtr)("ExpUnderlying")) * 100)
                        End If
                        If (dtRes.Columns.IndexOf("ZoneRemarks") <> -1) Then
                            .XM2MData(i).ZoneRemarks = dtRes.Rows(iCtr)("ZoneRemarks").ToString
                        Else
                            .XM2MData(i).ZoneRemarks = ""
                        End If
                        If (dtRes.Columns.IndexOf("RemarksAmt") <> -1) Then
                            .XM2MData(i).RemarksAmt = CLng(CDbl(dtRes.Rows(iCtr)("RemarksAmt")) * 100)
                        End If

                        If (dtRes.Columns.IndexOf("SpanExpCurr") <> -1) Then
                            .XM2MData(i).SpanExpCurr = CLng(CDbl(dtRes.Rows(iCtr)("SpanExpCurr")) * 100)
                        End If

                    End With
                    If (((iCtr + 1) Mod 50) = 0) Then
                        If iCtr <> (dtRes.Rows.Count - 1) Then
                            stXM2MRes.Pktcount = stXM2MRes.Pktcount - 1
                            ' The summary packets use their own message code, so their Pktcount
                            ' sequence is separate from those of other risk replies.
                            SendData2Clients(stXM2MRes, MessageCodes.MSG_DALNELIX_RISK_MONITORING_SUMMARY, SocketID)
                            ReDim stXM2MRes.XM2MData(49)
                        End If
                    End If
                Next

                stXM2MRes.Pktcount = 0
                SendData2Clients(stXM2MRes, MessageCodes.MSG_DALNELIX_RISK_MONITORING_SUMMARY, SocketID)
            Else
                SendErrorMsg(SocketID, Response.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, Response.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Pages surveillance rows 40 per packet under RES_SURVEILLANCE_DATA_REQUEST. It reuses the
    ''' stNFNOSegResponse layout, so several values travel in fields named for other data.
    ''' </summary>
    Sub ProcessSurveillanceDataRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sType As Integer, ByVal Msgcd As MessageCodes)
        Dim stEVNOBEXReq As stEVNOBEXDataRequest
        Dim Response As ClassLibrary.mdlStructure.FuncResponse
        Response = New ClassLibrary.mdlStructure.FuncResponse
        Try
            stEVNOBEXReq = New stEVNOBEXDataRequest
            stEVNOBEXReq = CType(Bytes2Struct(Bytes2Process, stEVNOBEXReq.GetType), stEVNOBEXDataRequest)
            Response = g_oBusLogic.GetSurveillanceData(stEVNOBEXReq)
            If Response.bStatus Then
                Dim dtRes As New DataTable
                dtRes = CType(Response.oRetObject, DataTable)
                Dim stNFNOSegRespnse As New stNFNOSegResponse
                ' Forty slots, 0 to 39, which must agree with the divisor 40 in Ceiling, both Mod
                ' 40 tests and the ReDim after each send.
                ReDim stNFNOSegRespnse.NFNOSegment(39)
                ' With 85 rows this yields 3 (85/40 = 2.125, rounded up), and the packets carry 2,
                ' 1 and 0.
                stNFNOSegRespnse.Pktcount = CInt(Math.Ceiling(dtRes.Rows.Count / 40))
                For iCtr As Integer = 0 To dtRes.Rows.Count - 1
                    Dim i As Integer = iCtr Mod 40
                    With stNFNOSegRespnse
                        ' Text values are trimmed, so padded codes and names reach the client
                        ' without trailing spaces. A DBNull cell becomes "".
                        .NFNOSegment(i).ClientCode = dtRes.Rows(iCtr)("ClientCode").ToString.Trim
                        ' The Date column is sent as text in BranchName, in whatever format
                        ' ToString gives for the cell's type.
                        .NFNOSegment(i).BranchName = dtRes.Rows(iCtr)("Date").ToString.Trim
                        ' Profit and volume figures are scaled to hundredths like the risk
                        ' amounts: 1234.56 becomes 123456.
                        .NFNOSegment(i).CashMTM = CLng(CDbl(dtRes.Rows(iCtr)("CashMTM")) * 100)
                        .NFNOSegment(i).FNOMTM = CLng(CDbl(dtRes.Rows(iCtr)("FNOMTM")) * 100)
                        .NFNOSegment(i).CurrMTM = CLng(CDbl(dtRes.Rows(iCtr)("CurrMTM")) * 100)
                        .NFNOSegment(i).TotMTM = CLng(CDbl(dtRes.Rows(iCtr)("TotMTM")) * 100)
                        .NFNOSegment(i).CashVol = CLng(CDbl(dtRes.Rows(iCtr)("CashVol")) * 100)
                        .NFNOSegment(i).FNOVol = CLng(CDbl(dtRes.Rows(iCtr)("FNOVol")) * 100)
                        .NFNOSegment(i).CurrVol = CLng(CDbl(dtRes.Rows(iCtr)("CurrVol")) * 100)
                        .NFNOSegment(i).TotVol = CLng(CDbl(dtRes.Rows(iCtr)("TotVol")) * 100)
                        ' ZoneCode is carried in FamilyCode, and ClientType in RMCode two lines
                        ' below, so the client must read those fields for these values.
                        .NFNOSegment(i).FamilyCode = dtRes.Rows(iCtr)("ZoneCode").ToString.Trim
                        .NFNOSegment(i).BranchCode = dtRes.Rows(iCtr)("BranchCode").ToString.Trim
                        .NFNOSegment(i).ClientName = dtRes.Rows(iCtr)("ClientName").ToString.Trim
                        .NFNOSegment(i).RMCode = dtRes.Rows(iCtr)("ClientType").ToString.Trim
                        If dtRes.Columns.IndexOf("CashBkdPL") <> -1 Then
                            ' Booked P&L columns are optional. Cash goes to CashHolding and
                            ' currency to CurrOptVal, and an absent column leaves the field at its
                            ' default.
                            .NFNOSegment(i).CashHolding = CLng(CDbl(dtRes.Rows(iCtr)("CashBkdPL")) * 100)
                        End If
                        If dtRes.Columns.IndexOf("FNOBkdPL") <> -1 Then
                            .NFNOSegment(i).FNObkdPL = CLng(CDbl(dtRes.Rows(iCtr)("FNOBkdPL")) * 100)
                        End If
                        If dtRes.Columns.IndexOf("CURRBkdPL") <> -1 Then
                            .NFNOSegment(i).CurrOptVal = CLng(CDbl(dtRes.Rows(iCtr)("CURRBkdPL")) * 100)
                        End If
                    End With

                    If (((iCtr + 1) Mod 40) = 0) Then
                        If iCtr <> (dtRes.Rows.Count - 1) Then
                            stNFNOSegRespnse.Pktcount = stNFNOSegRespnse.Pktcount - 1
                            ' Each full 40-row page is sent before the array is reallocated, and
                            ' the last row's page is held for the closing send.
                            SendData2Clients(stNFNOSegRespnse, MessageCodes.RES_SURVEILLANCE_DATA_REQUEST, SocketID)
                            ReDim stNFNOSegRespnse.NFNOSegment(39)
                        End If
                    End If
                Next

                stNFNOSegRespnse.Pktcount = 0
                ' As in the risk handlers, this Pktcount 0 packet ends the reply even when the
                ' table is empty.
                SendData2Clients(stNFNOSegRespnse, MessageCodes.RES_SURVEILLANCE_DATA_REQUEST, SocketID)

            Else
                SendErrorMsg(SocketID, Response.Msg, Msgcd)
            End If
        Catch exp As Exception
            ErrorLog(exp)
            SendErrorMsg(SocketID, Response.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Pages stock and futures rows 40 per packet. No client identifier is copied, so each entry
    ''' carries only the twelve numeric columns in hundredths.
    ''' </summary>
    Sub ProcesStockFuturesdataRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim stEVNOBEXReq As stEVNOBEXDataRequest
        Dim Response As ClassLibrary.mdlStructure.FuncResponse
        Response = New ClassLibrary.mdlStructure.FuncResponse
        Try
            stEVNOBEXReq = New stEVNOBEXDataRequest
            stEVNOBEXReq = CType(Bytes2Struct(Bytes2Process, stEVNOBEXReq.GetType), stEVNOBEXDataRequest)
            ' The request layout is the same stEVNOBEXDataRequest used by the surveillance
            ' handlers.
            Response = g_oBusLogic.GetStockFutureData(stEVNOBEXReq)
            If Response.bStatus Then
                Dim dtRes As New DataTable
                dtRes = CType(Response.oRetObject, DataTable)
                Dim stStockFutureRes As New stStockFutureResponse
                ReDim stStockFutureRes.StockFuture(39)
                stStockFutureRes.Pktcount = CInt(Math.Ceiling(dtRes.Rows.Count / 40))
                For iCtr As Integer = 0 To dtRes.Rows.Count - 1
                    Dim i As Integer = iCtr Mod 40
                    With stStockFutureRes
                        ' All twelve columns are required and non-null. A missing column or DBNull
                        ' cell throws and ends the reply with an error after any packets already
                        ' sent.
                        .StockFuture(i).StockPrevBal = CLng(CDbl(dtRes.Rows(iCtr)("StockPrevBal")) * 100)
                        .StockFuture(i).StockTodays = CLng(CDbl(dtRes.Rows(iCtr)("StockTodays")) * 100)
                        .StockFuture(i).StockNet = CLng(CDbl(dtRes.Rows(iCtr)("StockNet")) * 100)
                        .StockFuture(i).StockTrade = CLng(CDbl(dtRes.Rows(iCtr)("StockTrade")) * 100)
                        .StockFuture(i).FutPreBal = CLng(CDbl(dtRes.Rows(iCtr)("FutPreBal")) * 100)
                        .StockFuture(i).FutTodays = CLng(CDbl(dtRes.Rows(iCtr)("FutTodays")) * 100)
                        .StockFuture(i).FutNet = CLng(CDbl(dtRes.Rows(iCtr)("FutNet")) * 100)
                        .StockFuture(i).FutTrade = CLng(CDbl(dtRes.Rows(iCtr)("FutTrade")) * 100)
                        .StockFuture(i).AvgPreBal = CLng(CDbl(dtRes.Rows(iCtr)("AvgPreBal")) * 100)
                        .StockFuture(i).AvgTodays = CLng(CDbl(dtRes.Rows(iCtr)("AvgTodays")) * 100)
                        .StockFuture(i).AvgNet = CLng(CDbl(dtRes.Rows(iCtr)("AvgNet")) * 100)
                        .StockFuture(i).AvgTrade = CLng(CDbl(dtRes.Rows(iCtr)("AvgTrade")) * 100)

                    End With

                    If (((iCtr + 1) Mod 40) = 0) Then
                        If iCtr <> (dtRes.Rows.Count - 1) Then
                            stStockFutureRes.Pktcount = stStockFutureRes.Pktcount - 1
                            ' Data packets go out under RES_USER_SURVEILLANCE_DATA_REQUEST
                            ' whatever Msgcd was passed, while error messages below use Msgcd.
                            SendData2Clients(stStockFutureRes, MessageCodes.RES_USER_SURVEILLANCE_DATA_REQUEST, SocketID)
                            ReDim stStockFutureRes.StockFuture(39)
                        End If
                    End If
                Next
                stStockFutureRes.Pktcount = 0
                ' The closing packet with Pktcount 0 uses the same fixed code as the pages.
                SendData2Clients(stStockFutureRes, MessageCodes.RES_USER_SURVEILLANCE_DATA_REQUEST, SocketID)

            Else
                ' A failed lookup sends only the business layer's message, with no data packets.
                SendErrorMsg(SocketID, Response.Msg, Msgcd)
            End If
        Catch exp As Exception
            ErrorLog(exp)
            SendErrorMsg(SocketID, Response.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Pages margin and ledger rows 40 per packet under RES_AGRI_NON_AGRI_RISK_REPORT_DATA_REQUEST,
    ''' reusing stNFNOSegResponse with fields of its own for each column.
    ''' </summary>
    Sub ProcessAgriNonAgriRiskReportRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sType As Integer, ByVal Msgcd As MessageCodes)
        Dim stEVNOBEXReq As stEVNOBEXDataRequest
        Dim Response As ClassLibrary.mdlStructure.FuncResponse
        Response = New ClassLibrary.mdlStructure.FuncResponse
        Try
            stEVNOBEXReq = New stEVNOBEXDataRequest
            stEVNOBEXReq = CType(Bytes2Struct(Bytes2Process, stEVNOBEXReq.GetType), stEVNOBEXDataRequest)
            ' The request structure is decoded the same way as in ProcessSurveillanceDataRequest,
            ' and only the business-layer call differs.
            Response = g_oBusLogic.GetAgriNonAgriRiskReportData(stEVNOBEXReq)
            If Response.bStatus Then
                Dim dtRes As New DataTable
                dtRes = CType(Response.oRetObject, DataTable)
                Dim stNFNOSegRespnse As New stNFNOSegResponse
                ReDim stNFNOSegRespnse.NFNOSegment(39)
                stNFNOSegRespnse.Pktcount = CInt(Math.Ceiling(dtRes.Rows.Count / 40))
                For iCtr As Integer = 0 To dtRes.Rows.Count - 1
                    Dim i As Integer = iCtr Mod 40
                    With stNFNOSegRespnse
                        ' Identity text is trimmed, and every column read in this block is
                        ' required; none is guarded by IndexOf.
                        .NFNOSegment(i).ClientCode = dtRes.Rows(iCtr)("ClientCode").ToString.Trim
                        .NFNOSegment(i).ClientName = dtRes.Rows(iCtr)("ClientName").ToString.Trim
                        .NFNOSegment(i).BranchCode = dtRes.Rows(iCtr)("BranchCode").ToString.Trim
                        ' LedBal fills the Ledger field. Like the rest of this block, it is scaled
                        ' to hundredths, so -250.75 becomes -25075.
                        .NFNOSegment(i).Ledger = CLng(CDbl(dtRes.Rows(iCtr)("LedBal")) * 100)
                        .NFNOSegment(i).UpdatedLed = CLng(CDbl(dtRes.Rows(iCtr)("UpdatedLed")) * 100)
                        .NFNOSegment(i).UnClrChq = CLng(CDbl(dtRes.Rows(iCtr)("UnClrChq")) * 100)
                        .NFNOSegment(i).MCXAgriSpanMgn = CLng(CDbl(dtRes.Rows(iCtr)("MCXAgriSpanMgn")) * 100)
                        .NFNOSegment(i).MCXNonAgriSpanMgn = CLng(CDbl(dtRes.Rows(iCtr)("MCXNonAgriSpanMgn")) * 100)
                        .NFNOSegment(i).NCDEXAgriSpanMgn = CLng(CDbl(dtRes.Rows(iCtr)("NCDEXAgriSpanMgn")) * 100)
                        .NFNOSegment(i).NCDEXNonAgriSpanMgn = CLng(CDbl(dtRes.Rows(iCtr)("NCDEXNonAgriSpanMgn")) * 100)
                        .NFNOSegment(i).MCXNCDEXAgriSpanMgn = CLng(CDbl(dtRes.Rows(iCtr)("MCXNCDEXAgriSpanMgn")) * 100)
                        .NFNOSegment(i).MCXNCDEXNonAgriSpanMgn = CLng(CDbl(dtRes.Rows(iCtr)("MCXNCDEXNonAgriSpanMgn")) * 100)
                        .NFNOSegment(i).NetAvailable = CLng(CDbl(dtRes.Rows(iCtr)("NetAvailable")) * 100)
                        .NFNOSegment(i).MCXAddMgn = CLng(CDbl(dtRes.Rows(iCtr)("MCXAddMgn")) * 100)
                        .NFNOSegment(i).NCDEXAddMgn = CLng(CDbl(dtRes.Rows(iCtr)("NCDEXAddMgn")) * 100)
                        .NFNOSegment(i).TotMgn = CLng(CDbl(dtRes.Rows(iCtr)("TotMgn")) * 100)
                        .NFNOSegment(i).MgnShortfall = CLng(CDbl(dtRes.Rows(iCtr)("MgnShortfall")) * 100)
                        ' Percentages are scaled too, so 37.5 is sent as 3750 and the client
                        ' divides by 100 to show it.
                        .NFNOSegment(i).MgnPerc = CLng(CDbl(dtRes.Rows(iCtr)("MgnPerc")) * 100)
                        .NFNOSegment(i).MTM = CLng(CDbl(dtRes.Rows(iCtr)("MTM")) * 100)
                        .NFNOSegment(i).MTMPerc = CLng(CDbl(dtRes.Rows(iCtr)("MTMPerc")) * 100)

                    End With

                    If (((iCtr + 1) Mod 40) = 0) Then
                        If iCtr <> (dtRes.Rows.Count - 1) Then
                            stNFNOSegRespnse.Pktcount = stNFNOSegRespnse.Pktcount - 1
                            ' Each full page is sent under the report's own code and then
                            ' reallocated, and the page holding the last row waits for the closing
                            ' send.
                            SendData2Clients(stNFNOSegRespnse, MessageCodes.RES_AGRI_NON_AGRI_RISK_REPORT_DATA_REQUEST, SocketID)
                            ReDim stNFNOSegRespnse.NFNOSegment(39)
                        End If
                    End If
                Next

                stNFNOSegRespnse.Pktcount = 0
                ' The closing Pktcount 0 packet carries the final page, or 40 default entries when
                ' no rows came back.
                SendData2Clients(stNFNOSegRespnse, MessageCodes.RES_AGRI_NON_AGRI_RISK_REPORT_DATA_REQUEST, SocketID)

            Else
                SendErrorMsg(SocketID, Response.Msg, Msgcd)
            End If
        Catch exp As Exception
            ErrorLog(exp)
            ' Packets already sent stay with the client, and this error follows them under Msgcd.
            SendErrorMsg(SocketID, Response.Msg, Msgcd)
        End Try
    End Sub
#End Region

End Module
