' Answers a client's combine margin report request. The request bytes are decoded into a
' ClientPosnRequest, and the business layer returns margin rows as a DataTable. Those rows are
' copied into fixed 60-slot response structures and sent back over the requesting socket. Each
' full block of 60 rows goes out as soon as it fills, and a final packet with PktCount set to 0
' always closes the reply, even when no rows came back. A failed business call or any exception
' sends an error message on the same socket instead.
Option Strict Off
Option Explicit On

Imports xHawkEyeStructures.mdlStructures
Imports ClientServer.mdlCommon
Imports ClassLibrary.mdlCommon
Imports System.Data
Imports System.Data.SqlClient
Imports ClassLibrary.mdlStructure
Imports PointerStructures.modDeclares
Imports xHawkEyeDataLayer
Partial Module mdlReq_xHawkEye

    ''' <summary>
    ''' Takes the raw request bytes, the socket to answer on and the request's message code. MsgCd
    ''' is used only in error replies; every data packet is sent with RES_COMBINE_MARGIN_RPT.
    ''' </summary>
    Public Sub ProcessCombineMarginReportRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Try
            Dim stRqst As New mdlStructures.ClientPosnRequest, dtMrgnData As New DataTable
            ' The byte buffer is mapped onto the ClientPosnRequest layout by its type. The New
            ' instance above only supplies that type and is then replaced by the decoded result.
            stRqst = Bytes2Struct(Bytes2Process, stRqst.GetType)
            ' The decoded request goes to the business layer along with the global client type. On
            ' success, oRetObject must hold a DataTable: any other object makes the cast below
            ' throw, which lands in the Catch block.
            Dim frCurr As FuncResponse = g_oBusLogic.GetCombineMargin(stRqst, gblVar.ClientType)
            If frCurr.bStatus Then
                Dim dt As New DataTable
                dt = CType(frCurr.oRetObject, DataTable)
                Dim stMarginData As New stCombineMarginDataResponse
                ' The response holds exactly 60 slots, indices 0 to 59. Any slot not written for a
                ' packet keeps its default value, so a short final packet carries trailing empty
                ' entries.
                stMarginData.stMarginData = New stCombineMarginData(59) {}
                ' Rounds the packet count up from the row count. The / operator divides as
                ' floating point, so 130 rows gives Ceiling(2.1667) = 3, and 0 rows gives 0.
                stMarginData.PktCount = Math.Ceiling(dt.Rows.Count / 60)
                Dim m As Integer, m1 As Integer
                For m = 0 To dt.Rows.Count - 1
                    ' Gives the slot index within the current packet: row 0 goes to slot 0, row 59
                    ' to slot 59, row 60 back to slot 0 of the next packet, and row 129 to slot 9.
                    m1 = m Mod 60
                    With stMarginData
                        ' Each field is filled only when the table has the matching column, so a
                        ' missing column leaves the slot's default value instead of throwing. Text
                        ' columns go through ToString and Trim, which turns a DBNull into an empty
                        ' string.
                        If dt.Columns.IndexOf("ClientCode") <> -1 Then .stMarginData(m1).ClientCode = dt.Rows(m)("ClientCode").ToString.Trim
                        If dt.Columns.IndexOf("ClientName") <> -1 Then .stMarginData(m1).ClientName = dt.Rows(m)("ClientName").ToString.Trim
                        If dt.Columns.IndexOf("Region") <> -1 Then .stMarginData(m1).Region = dt.Rows(m)("Region").ToString.Trim
                        If dt.Columns.IndexOf("ClientStatus") <> -1 Then .stMarginData(m1).ClientStatus = dt.Rows(m)("ClientStatus").ToString.Trim
                        If dt.Columns.IndexOf("ClientType") <> -1 Then .stMarginData(m1).ClientType = dt.Rows(m)("ClientType").ToString.Trim
                        ' Numeric columns are converted with CDbl and multiplied by 100 before
                        ' being stored, so a GrossRatio of 1.25 is stored as 125. CDbl throws on a
                        ' DBNull value, which jumps to the Catch block after any full packets have
                        ' already gone out.
                        If dt.Columns.IndexOf("GrossRatio") <> -1 Then .stMarginData(m1).GrossRatio = CDbl(dt.Rows(m)("GrossRatio")) * 100
                        If dt.Columns.IndexOf("NetRatio") <> -1 Then .stMarginData(m1).NetRatio = CDbl(dt.Rows(m)("NetRatio")) * 100
                        If dt.Columns.IndexOf("AvlGroMargin") <> -1 Then .stMarginData(m1).AvlGroMargin = CDbl(dt.Rows(m)("AvlGroMargin")) * 100
                        If dt.Columns.IndexOf("AvlNetMargin") <> -1 Then .stMarginData(m1).AvlNetMargin = CDbl(dt.Rows(m)("AvlNetMargin")) * 100
                        If dt.Columns.IndexOf("NetMargin") <> -1 Then .stMarginData(m1).NetMargin = CDbl(dt.Rows(m)("NetMargin")) * 100
                        If dt.Columns.IndexOf("Ledger") <> -1 Then .stMarginData(m1).Ledger = CDbl(dt.Rows(m)("Ledger")) * 100
                        If dt.Columns.IndexOf("AdHoc") <> -1 Then .stMarginData(m1).AdHoc = CDbl(dt.Rows(m)("AdHoc")) * 100
                        If dt.Columns.IndexOf("PayIn") <> -1 Then .stMarginData(m1).PayIn = CDbl(dt.Rows(m)("PayIn")) * 100
                        If dt.Columns.IndexOf("SettleCheque") <> -1 Then .stMarginData(m1).SettleCheque = CDbl(dt.Rows(m)("SettleCheque")) * 100
                        If dt.Columns.IndexOf("ShortSell") <> -1 Then .stMarginData(m1).ShortSell = CDbl(dt.Rows(m)("ShortSell")) * 100
                        If dt.Columns.IndexOf("TDayBuy") <> -1 Then .stMarginData(m1).TDayBuy = CDbl(dt.Rows(m)("TDayBuy")) * 100
                        If dt.Columns.IndexOf("TDaySell") <> -1 Then .stMarginData(m1).TDaySell = CDbl(dt.Rows(m)("TDaySell")) * 100
                        If dt.Columns.IndexOf("NetDayBuySell") <> -1 Then .stMarginData(m1).NetDayBuySell = CDbl(dt.Rows(m)("NetDayBuySell")) * 100
                        If dt.Columns.IndexOf("NetProfit") <> -1 Then .stMarginData(m1).NetProfit = CDbl(dt.Rows(m)("NetProfit")) * 100
                        If dt.Columns.IndexOf("NetLoss") <> -1 Then .stMarginData(m1).NetLoss = CDbl(dt.Rows(m)("NetLoss")) * 100
                        If dt.Columns.IndexOf("TDayShortSell") <> -1 Then .stMarginData(m1).TDayShortSell = CDbl(dt.Rows(m)("TDayShortSell")) * 100
                        If dt.Columns.IndexOf("GrossColl") <> -1 Then .stMarginData(m1).GrossColl = CDbl(dt.Rows(m)("GrossColl")) * 100
                        If dt.Columns.IndexOf("NetColl") <> -1 Then .stMarginData(m1).NetColl = CDbl(dt.Rows(m)("NetColl")) * 100
                        If dt.Columns.IndexOf("ApprovedStk") <> -1 Then .stMarginData(m1).ApprovedStk = CDbl(dt.Rows(m)("ApprovedStk")) * 100
                        If dt.Columns.IndexOf("MarginTDayShortSell") <> -1 Then .stMarginData(m1).MarginTDayShortSell = CDbl(dt.Rows(m)("MarginTDayShortSell")) * 100
                        If dt.Columns.IndexOf("MarginBlockedCashMIS") <> -1 Then .stMarginData(m1).MarginBlockedCashMIS = CDbl(dt.Rows(m)("MarginBlockedCashMIS")) * 100
                        If dt.Columns.IndexOf("MarginBlockedCO") <> -1 Then .stMarginData(m1).MarginBlockedCO = CDbl(dt.Rows(m)("MarginBlockedCO")) * 100
                        If dt.Columns.IndexOf("MarginReleasedCO") <> -1 Then .stMarginData(m1).MarginReleasedCO = CDbl(dt.Rows(m)("MarginReleasedCO")) * 100
                        If dt.Columns.IndexOf("MISFOMargin") <> -1 Then .stMarginData(m1).MISFOMargin = CDbl(dt.Rows(m)("MISFOMargin")) * 100
                        If dt.Columns.IndexOf("NRMLFOMargin") <> -1 Then .stMarginData(m1).NRMLFOMargin = CDbl(dt.Rows(m)("NRMLFOMargin")) * 100
                        If dt.Columns.IndexOf("NOV") <> -1 Then .stMarginData(m1).NOV = CDbl(dt.Rows(m)("NOV")) * 100
                        If dt.Columns.IndexOf("RMSCategory") <> -1 Then .stMarginData(m1).RMSCategory = dt.Rows(m)("RMSCategory").ToString.Trim
                        If dt.Columns.IndexOf("Branch") <> -1 Then .stMarginData(m1).Branch = dt.Rows(m)("Branch").ToString.Trim
                        If dt.Columns.IndexOf("Franchisee") <> -1 Then .stMarginData(m1).Franchisee = dt.Rows(m)("Franchisee").ToString.Trim
                        ' TradeToday is the only numeric column copied without the factor of 100.
                        If dt.Columns.IndexOf("TradeToday") <> -1 Then .stMarginData(m1).TradeToday = CDbl(dt.Rows(m)("TradeToday"))
                        If dt.Columns.IndexOf("SPAN_NRML") <> -1 Then .stMarginData(m1).SPAN_NRML = CDbl(dt.Rows(m)("SPAN_NRML")) * 100
                        If dt.Columns.IndexOf("Exp_NRML") <> -1 Then .stMarginData(m1).Exp_NRML = CDbl(dt.Rows(m)("Exp_NRML")) * 100
                        If dt.Columns.IndexOf("SPAN_MIS") <> -1 Then .stMarginData(m1).SPAN_MIS = CDbl(dt.Rows(m)("SPAN_MIS")) * 100
                        If dt.Columns.IndexOf("Exp_MIS") <> -1 Then .stMarginData(m1).Exp_MIS = CDbl(dt.Rows(m)("Exp_MIS")) * 100
                        If dt.Columns.IndexOf("OPTBUYPREM") <> -1 Then .stMarginData(m1).OPTBUYPREM = CDbl(dt.Rows(m)("OPTBUYPREM")) * 100
                        If dt.Columns.IndexOf("OPTSELLPREM") <> -1 Then .stMarginData(m1).OPTSELLPREM = CDbl(dt.Rows(m)("OPTSELLPREM")) * 100
                        If dt.Columns.IndexOf("NetPremium") <> -1 Then .stMarginData(m1).NetPremium = CDbl(dt.Rows(m)("NetPremium")) * 100
                        If dt.Columns.IndexOf("FUTUREMARGIN") <> -1 Then .stMarginData(m1).FUTUREMARGIN = CDbl(dt.Rows(m)("FUTUREMARGIN")) * 100
                        ' From here on, several columns land in fields with different names, such
                        ' as RealizedFutureM2MMIS into FutureBkd and UnRealizedFutureM2MMIS into
                        ' FutureM2M. Renaming a column or a field means keeping this mapping in
                        ' step on both sides.
                        If dt.Columns.IndexOf("RealizedFutureM2MMIS") <> -1 Then .stMarginData(m1).FutureBkd = CDbl(dt.Rows(m)("RealizedFutureM2MMIS")) * 100
                        If dt.Columns.IndexOf("UnRealizedFutureM2MMIS") <> -1 Then .stMarginData(m1).FutureM2M = CDbl(dt.Rows(m)("UnRealizedFutureM2MMIS")) * 100
                        If dt.Columns.IndexOf("RealizedFutureM2MNRML") <> -1 Then .stMarginData(m1).FutureBkdNrml = CDbl(dt.Rows(m)("RealizedFutureM2MNRML")) * 100
                        If dt.Columns.IndexOf("UnRealizedFutureM2MNRML") <> -1 Then .stMarginData(m1).FutureM2MNrml = CDbl(dt.Rows(m)("UnRealizedFutureM2MNRML")) * 100
                        If dt.Columns.IndexOf("RealizedFutureM2MBO") <> -1 Then .stMarginData(m1).FutureBkdBO = CDbl(dt.Rows(m)("RealizedFutureM2MBO")) * 100
                        If dt.Columns.IndexOf("UnRealizedFutureM2MBO") <> -1 Then .stMarginData(m1).FutureM2MBO = CDbl(dt.Rows(m)("UnRealizedFutureM2MBO")) * 100
                        If dt.Columns.IndexOf("RealizedFutureM2MCO") <> -1 Then .stMarginData(m1).FutureBkdCO = CDbl(dt.Rows(m)("RealizedFutureM2MCO")) * 100
                        If dt.Columns.IndexOf("UnRealizedFutureM2MCO") <> -1 Then .stMarginData(m1).FutureM2MCO = CDbl(dt.Rows(m)("UnRealizedFutureM2MCO")) * 100
                        If dt.Columns.IndexOf("UnRealizedOptionM2M") <> -1 Then .stMarginData(m1).UnRealizedOptM2M = CDbl(dt.Rows(m)("UnRealizedOptionM2M")) * 100
                        ' Realized and unrealized BO and CO figures go into the NetPro and NetLoss
                        ' fields respectively, not into fields named after the columns.
                        If dt.Columns.IndexOf("RealizedPNLBO") <> -1 Then .stMarginData(m1).NetProBO = CDbl(dt.Rows(m)("RealizedPNLBO")) * 100
                        If dt.Columns.IndexOf("UnRealizedPNLBO") <> -1 Then .stMarginData(m1).NetLossBO = CDbl(dt.Rows(m)("UnRealizedPNLBO")) * 100
                        If dt.Columns.IndexOf("RealizedPNLCO") <> -1 Then .stMarginData(m1).NetProCO = CDbl(dt.Rows(m)("RealizedPNLCO")) * 100
                        If dt.Columns.IndexOf("UnRealizedPNLCO") <> -1 Then .stMarginData(m1).NetLossCO = CDbl(dt.Rows(m)("UnRealizedPNLCO")) * 100
                        If dt.Columns.IndexOf("RealizedMTM") <> -1 Then .stMarginData(m1).RealizedMTM = CDbl(dt.Rows(m)("RealizedMTM")) * 100
                        If dt.Columns.IndexOf("UnRealizedMTM") <> -1 Then .stMarginData(m1).UnRealizedMTM = CDbl(dt.Rows(m)("UnRealizedMTM")) * 100
                        If dt.Columns.IndexOf("MISCurrMargin") <> -1 Then .stMarginData(m1).MISCurrMargin = CDbl(dt.Rows(m)("MISCurrMargin")) * 100
                        If dt.Columns.IndexOf("MISCurrSPANMargin") <> -1 Then .stMarginData(m1).MISCurrSPANMargin = CDbl(dt.Rows(m)("MISCurrSPANMargin")) * 100
                        If dt.Columns.IndexOf("MISCurrExpMargin") <> -1 Then .stMarginData(m1).MISCurrExpMargin = CDbl(dt.Rows(m)("MISCurrExpMargin")) * 100
                        If dt.Columns.IndexOf("NRMLCurrMargin") <> -1 Then .stMarginData(m1).NRMLCurrMargin = CDbl(dt.Rows(m)("NRMLCurrMargin")) * 100
                        If dt.Columns.IndexOf("NRMLCurrSPANMargin") <> -1 Then .stMarginData(m1).NRMLCurrSPANMargin = CDbl(dt.Rows(m)("NRMLCurrSPANMargin")) * 100
                        If dt.Columns.IndexOf("NRMLCurrExpMargin") <> -1 Then .stMarginData(m1).NRMLCurrExpMargin = CDbl(dt.Rows(m)("NRMLCurrExpMargin")) * 100
                        If dt.Columns.IndexOf("CurrMTM") <> -1 Then .stMarginData(m1).CurrMTM = CDbl(dt.Rows(m)("CurrMTM")) * 100
                        If dt.Columns.IndexOf("NOV2") <> -1 Then .stMarginData(m1).NOV2 = CDbl(dt.Rows(m)("NOV2")) * 100
                        If dt.Columns.IndexOf("MarginReq") <> -1 Then .stMarginData(m1).MarginReq = CDbl(dt.Rows(m)("MarginReq")) * 100
                        ' This column name contains a percent sign, and IndexOf must find it
                        ' exactly as written for M2MPerc to be filled.
                        If dt.Columns.IndexOf("M2M%") <> -1 Then .stMarginData(m1).M2MPerc = CDbl(dt.Rows(m)("M2M%")) * 100
                        If dt.Columns.IndexOf("SpanErosion") <> -1 Then .stMarginData(m1).SpanErosion = CDbl(dt.Rows(m)("SpanErosion")) * 100
                        If dt.Columns.IndexOf("SebiMTFDebit") <> -1 Then .stMarginData(m1).SebiMTFDebit = CDbl(dt.Rows(m)("SebiMTFDebit")) * 100
                        If dt.Columns.IndexOf("LOAN_WITH_FO") <> -1 Then .stMarginData(m1).LOAN_WITH_FO = CDbl(dt.Rows(m)("LOAN_WITH_FO")) * 100
                        If dt.Columns.IndexOf("LTV_WITH_FO") <> -1 Then .stMarginData(m1).LTV_WITH_FO = CDbl(dt.Rows(m)("LTV_WITH_FO")) * 100
                        If dt.Columns.IndexOf("LOAN_WITHOUT_FO") <> -1 Then .stMarginData(m1).LOAN_WITHOUT_FO = CDbl(dt.Rows(m)("LOAN_WITHOUT_FO")) * 100
                        If dt.Columns.IndexOf("LTV_WITHOUT_FO") <> -1 Then .stMarginData(m1).LTV_WITHOUT_FO = CDbl(dt.Rows(m)("LTV_WITHOUT_FO")) * 100
                        If dt.Columns.IndexOf("WithoutUnrealizeOPTMTM") <> -1 Then .stMarginData(m1).WithoutUnrealizeOPTMTM = CDbl(dt.Rows(m)("WithoutUnrealizeOPTMTM")) * 100
                        If dt.Columns.IndexOf("VarNetColl") <> -1 Then .stMarginData(m1).VarNetColl = CDbl(dt.Rows(m)("VarNetColl")) * 100
                        If dt.Columns.IndexOf("VarELMNetColl") <> -1 Then .stMarginData(m1).VarELMNetColl = CDbl(dt.Rows(m)("VarELMNetColl")) * 100
                        If dt.Columns.IndexOf("SYDETIXLoan") <> -1 Then .stMarginData(m1).SYDETIXLoan = CDbl(dt.Rows(m)("SYDETIXLoan")) * 100
                    End With
                    ' True after every 60th row (m = 59, 119, ...), which is when the current
                    ' packet has just been filled.
                    If (m + 1) Mod 60 = 0 Then
                        ' A full block is sent here only when more rows follow. If the row count
                        ' is an exact multiple of 60, the last full block is left for the send
                        ' after the loop, so it goes out once and with PktCount 0.
                        If m <> dt.Rows.Count - 1 Then
                            ' Intermediate packets carry the current countdown value of PktCount.
                            ' For 130 rows they go out with 3 and then 2.
                            SendData2Clients(stMarginData, mdlStructures.MessageCodes.RES_COMBINE_MARGIN_RPT, SocketID)
                            ' ReDim without Preserve replaces the array with 60 fresh default
                            ' entries. This keeps data from the previous packet out of slots the
                            ' next packet does not fill.
                            ReDim stMarginData.stMarginData(59)
                            ' Counts down the packets still to send. The value reached after the
                            ' last in-loop send is overwritten with 0 below.
                            stMarginData.PktCount -= 1
                        End If
                    End If
                Next
                ' by taking reminder 
                stMarginData.PktCount = 0
                ' With PktCount forced to 0, this packet ends the reply. For 130 rows it holds
                ' rows 120 to 129 in slots 0 to 9; for 120 rows it holds the full second block;
                ' for 0 rows it is a 60-slot packet of defaults.
                SendData2Clients(stMarginData, mdlStructures.MessageCodes.RES_COMBINE_MARGIN_RPT, SocketID)
            Else
                ' When the business call reports failure, its own message is sent back, tagged
                ' with the request's message code.
                SendErrorMsg(SocketID, frCurr.Msg, MsgCd)
            End If
        Catch ex As Exception
            ' Any exception, including a failed cast or conversion, is logged and answered with a
            ' generic error. Packets already sent before the failure stay sent, so a client can
            ' receive partial data followed by the error.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process Combine Margin Report Request", MsgCd)
        End Try
    End Sub


End Module
