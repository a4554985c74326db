' Routes one commodity, currency or combined-report request to its handler, chosen by the message
' code. ProcessBytesResMCXNCDEX receives the raw request bytes, the socket ID and the code, then
' hands the bytes and socket to the matching handler. Many handlers serve several exchanges, told
' apart only by a short tag string such as "MCX", "NCDEX", "MXU" or "MNX", or by an ExchSegment
' value. The Boolean result tells the caller whether this module claimed the code; replies and
' error messages go back over the socket, not through the return value.
Imports CRMServer.OracleHelper
Imports System.Data.SqlDbType
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.ZipClass
Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeStructures
Imports xHawkEyeStructures.Custom
Imports xHawkEyeServer.mdlServer
Imports xHawkEyeServer.mdlDataInsert
Imports C1.C1Excel
Imports xHawkEyeDataLayer
Imports xHawkEyeDataLayer.Queries
Imports System.Runtime.InteropServices
Imports PointerStructures.Pointers
Imports System.Data.SqlClient

Partial Module mdlReq_MCXNCDEX

    ''' <summary>
    ''' Returns True for every message code listed in the Select, even when the handler throws,
    ''' because the Catch never changes ReturnValue. It returns False only for a code that no Case
    ''' matches, so a caller can tell a code this module does not know from one it handled, whether
    ''' or not handling succeeded.
    ''' </summary>
    Function ProcessBytesResMCXNCDEX(ByVal BytesRes() As Byte, ByVal SocketID As Integer, _
                    ByVal MsgCd As mdlStructures.MessageCodes) As Boolean

        ' Starts as True so that every matched Case keeps it without setting it; only Case Else
        ' clears it.
        Dim ReturnValue As Boolean = True

        ' A single Try covers all handlers. An exception from any of them, or from the follow-up
        ' ProcessLastTradeTime call, ends dispatch here and skips any later call in the same Case.
        Try

            ' Each Case passes the unchanged request bytes and socket, so every handler parses its
            ' own request layout from BytesRes.
            Select Case MsgCd

                ' Position and back-office requests are handled in two steps: the position handler
                ' runs first, then ProcessLastTradeTime gets the same bytes and code. If the first
                ' call throws, the second never runs.
                Case mdlStructures.MessageCodes.REQ_CMDTY_CLIENTBO_MCX_EXCEL
                    ProcessMCXClientPosnBODRequest(BytesRes, SocketID, "MCX", MsgCd)
                    ProcessLastTradeTime(BytesRes, SocketID, MsgCd)

                ' Takes no exchange tag, unlike the MCX handlers around it.
                Case mdlStructures.MessageCodes.REQ_DEALERWISECLCOMBINED
                    ProcessDealerwiseClCombinedRequest(BytesRes, SocketID, MsgCd)



                ' The "New" variant keeps the same pairing as the older code: its own position
                ' handler with "MCX", then ProcessLastTradeTime.
                Case mdlStructures.MessageCodes.REQ_CMDTY_CLIENTBO_MCX_EXCEL_NEW
                    ProcessMCXClientPosnBODNewRequest(BytesRes, SocketID, "MCX", MsgCd)
                    ProcessLastTradeTime(BytesRes, SocketID, MsgCd)

                ' Uses its own handler with the "MCXBR" tag, again followed by
                ' ProcessLastTradeTime.
                Case mdlStructures.MessageCodes.REQ_CMDTY_CLIENTBO_MCXBR_EXCEL_NEW
                    ProcessMCXBRClientPosnBODNewRequest(BytesRes, SocketID, "MCXBR", MsgCd)
                    ProcessLastTradeTime(BytesRes, SocketID, MsgCd)



                ' The family version has no ProcessLastTradeTime follow-up, unlike the
                ' single-client position codes.
                Case mdlStructures.MessageCodes.REQ_FAMILY_CMDTY_CLIENTBO_MCX_EXCEL
                    ProcessFamMCXClientPosnBODRequest(BytesRes, SocketID, "MCX", MsgCd)


                ' The all-clients position handler is shared with the MXU code further down, which
                ' passes "MXU" instead of "MCX".
                Case mdlStructures.MessageCodes.REQ_CMDTY_ALLCLIENTSBO_MCX_EXCEL
                    ProcessMCXALLClientPosnBODPosnRequest(BytesRes, SocketID, "MCX", MsgCd)

                ' The trades, terminal and summary handlers in this group also serve NCDEX and the
                ' NMCX codes. Only the tag changes ("MCX", "NCDEX" or "MXU"), so a change to one
                ' of these handlers affects all three.
                Case mdlStructures.MessageCodes.REQ_MCX_CLIENT_TRADES
                    ProcessMCXClientTradesRequest(BytesRes, SocketID, "MCX", MsgCd)

                Case mdlStructures.MessageCodes.REQ_MCX_ALLCLIENTS_TRADES
                    ProcessMCXAllClientsTrades(BytesRes, SocketID, "MCX", MsgCd)

                Case mdlStructures.MessageCodes.REQ_MCX_CLIENT_TERMINAL_WISE
                    ProcessMCXClientWiseTerminalRequest(BytesRes, SocketID, "MCX", MsgCd)

                Case mdlStructures.MessageCodes.REQ_MCX_TERMINAL_WISE_SUMMARY
                    ProcessMCXTerminalWiseSummayRequest(BytesRes, SocketID, "MCX", MsgCd)

                Case mdlStructures.MessageCodes.REQ_MCX_SUMMARY
                    ProcessMCXSummaryRequest(BytesRes, SocketID, "MCX", MsgCd)

                ' DGCX has its own summary handler, given the "DGCX" tag.
                Case mdlStructures.MessageCodes.REQ_DGCX_SUMMARY
                    ProcessDGCXSummaryRequest(BytesRes, SocketID, "DGCX", MsgCd)

                ' Two calls in a fixed order: the SPAN file display uses only the socket and code,
                ' then the latest-SPAN handler gets the request bytes.
                Case mdlStructures.MessageCodes.REQ_MCX_LATESTSPAN
                    ProcessMCXSPANFileDisplay(SocketID, MsgCd)
                    ProcessMCXLATESTSPANRequest(BytesRes, SocketID, MsgCd)

                ' The margin shortfall handlers for MCX and NCDEX are separate methods and take no
                ' tag.
                Case mdlStructures.MessageCodes.REQ_MCX_MARGIN_SHORTFALL
                    ProcessMCXMarginShortfallRequest(BytesRes, SocketID, MsgCd)

                ' NCDEX position requests use NCDEX-specific handlers but keep the same
                ' ProcessLastTradeTime follow-up as MCX.
                Case mdlStructures.MessageCodes.REQ_NCDEX_CLIENTBO
                    ProcessNCDEXClientPosnBODRequest(BytesRes, SocketID, "NCDEX", MsgCd)
                    ProcessLastTradeTime(BytesRes, SocketID, MsgCd)

                Case mdlStructures.MessageCodes.REQ_NCDEX_CLIENTBO_NEW
                    ProcessNCDEXClientPosnBODNewRequest(BytesRes, SocketID, "NCDEX", MsgCd)
                    ProcessLastTradeTime(BytesRes, SocketID, MsgCd)

                ' The all-clients NCDEX variant has no ProcessLastTradeTime step.
                Case mdlStructures.MessageCodes.REQ_NCDEX_CLIENTBO_ALLCLIENTS
                    ProcessNCDEXALLClientPosnBODPosnRequest(BytesRes, SocketID, "NCDEX", MsgCd)

                ' From here, NCDEX trade, summary and terminal codes reuse the MCX-named handlers
                ' with the "NCDEX" tag.
                Case mdlStructures.MessageCodes.REQ_NCDEX_CLIENT_TRADES
                    ProcessMCXClientTradesRequest(BytesRes, SocketID, "NCDEX", MsgCd)

                Case mdlStructures.MessageCodes.REQ_NCDEX_ALLCLIENTS_TRADES
                    ProcessMCXAllClientsTrades(BytesRes, SocketID, "NCDEX", MsgCd)

                Case mdlStructures.MessageCodes.REQ_NCDEX_TERMINAL_WISE_SUMMARY
                    ProcessMCXTerminalWiseSummayRequest(BytesRes, SocketID, "NCDEX", MsgCd)

                Case mdlStructures.MessageCodes.REQ_NCDEX_CLIENT_TERMINAL_WISE
                    ProcessMCXClientWiseTerminalRequest(BytesRes, SocketID, "NCDEX", MsgCd)

                Case mdlStructures.MessageCodes.REQ_NCDEX_SUMMARY
                    ProcessMCXSummaryRequest(BytesRes, SocketID, "NCDEX", MsgCd)

                ' Four holiday codes share one handler. MsgCd is the only argument that differs
                ' among them, so any per-variant behaviour must come from the code passed on.
                Case mdlStructures.MessageCodes.REQ_NCDEX_SPAN_HOLIDAY, mdlStructures.MessageCodes.REQ_NCDEX_SPAN_HOLIDAY_THREE, mdlStructures.MessageCodes.REQ_NCDEX_SPAN_HOLIDAY_FOUR, mdlStructures.MessageCodes.REQ_NCDEX_SPAN_HOLIDAY_FIVE
                    ProcessNCDEXLATESTSPANRequest(BytesRes, SocketID, MsgCd)

                Case mdlStructures.MessageCodes.REQ_NCDEX_MARGIN_SHORTFALL
                    ProcessNCDEXMarginShortfallRequest(BytesRes, SocketID, MsgCd)

                Case mdlStructures.MessageCodes.REQ_COMM_CL_INTRADAY_COMBINED
                    ProcessCommClientIntradayCombinedRequest(BytesRes, SocketID, MsgCd)

                ' The summary and detail arbitrage report 3 requests both pass the "AR3" tag.
                Case mdlStructures.MessageCodes.REQ_COMM_ARBREP3
                    ProcessCommArbitReport3Request(BytesRes, SocketID, "AR3", MsgCd)

                Case mdlStructures.MessageCodes.REQ_COMM_ARBREP3_DETAIL
                    ProcessCommArbitReport3DetailRequest(BytesRes, SocketID, "AR3", MsgCd)

                Case mdlStructures.MessageCodes.REQ_COMM_ARBITREPI
                    ProcessCommArbitReportIRequest(BytesRes, SocketID, MsgCd)

                Case mdlStructures.MessageCodes.REQ_COMM_ARBITREPI_DETAIL
                    ProcessCommArbitReportIDetailRequest(BytesRes, SocketID, MsgCd)

                Case mdlStructures.MessageCodes.REQ_COMM_BRWISE_SUMMARY
                    ProcessCommBrWiseSummaryRequest(BytesRes, SocketID, MsgCd)

                Case mdlStructures.MessageCodes.REQ_COMM_BRWISE_SUMMARY_DETAIL
                    ProcesscommBrWiseSummaryDetailsRequest(BytesRes, SocketID, MsgCd)

                ' The MCXU non-MCX report codes reuse the MCX position handlers with "MXU",
                ' including the ProcessLastTradeTime follow-up for the single-client variants.
                Case mdlStructures.MessageCodes.REQ_CMDTY_CLIENTBO_MCXU_NONMCXREPORT
                    ProcessMCXClientPosnBODRequest(BytesRes, SocketID, "MXU", MsgCd)
                    ProcessLastTradeTime(BytesRes, SocketID, MsgCd)

                Case mdlStructures.MessageCodes.REQ_CMDTY_CLIENTBO_MCXU_NONMCXREPORT_NEW
                    ProcessMCXClientPosnBODNewRequest(BytesRes, SocketID, "MXU", MsgCd)
                    ProcessLastTradeTime(BytesRes, SocketID, MsgCd)

                Case mdlStructures.MessageCodes.REQ_CMDTY_ALLCLIENTSBO_MCXU_NONMCXREPORT
                    ProcessMCXALLClientPosnBODPosnRequest(BytesRes, SocketID, "MXU", MsgCd)

                Case mdlStructures.MessageCodes.REQ_NMCX_MCX_ALLCLIENTS_TRADES
                    ProcessMCXAllClientsTrades(BytesRes, SocketID, "MXU", MsgCd)

                Case mdlStructures.MessageCodes.REQ_NMCX_MCX_CLIENT_TRADES
                    ProcessMCXClientTradesRequest(BytesRes, SocketID, "MXU", MsgCd)

                Case mdlStructures.MessageCodes.REQ_NMCX_MCX_TERMINAL_WISE_SUMMARY
                    ProcessMCXTerminalWiseSummayRequest(BytesRes, SocketID, "MXU", MsgCd)

                Case mdlStructures.MessageCodes.REQ_NMCX_CLIENT_TERMINAL_WISE
                    ProcessMCXClientWiseTerminalRequest(BytesRes, SocketID, "MXU", MsgCd)

                Case mdlStructures.MessageCodes.REQ_NMCX_MCX_SUMMARY
                    ProcessMCXSummaryRequest(BytesRes, SocketID, "MXU", MsgCd)

                ' This code goes to the family position handler with "MXU", not to the MCXBR
                ' handler used above.
                Case mdlStructures.MessageCodes.REQ_MCXBR_CLIENTPOS_AND_BO_DETAIL
                    ProcessFamMCXClientPosnBODRequest(BytesRes, SocketID, "MXU", MsgCd)

                ' Commodity and currency scrip-wise quantity requests each have a summary handler
                ' and a client-detail handler.
                Case mdlStructures.MessageCodes.REQ_COMMODITY_SCRIP_WISE
                    ProcessCombinedScripCommodityQtyRequest(BytesRes, SocketID, MsgCd)

                Case mdlStructures.MessageCodes.REQ_COMMODITY_SCRIP_WISE_CLIENT
                    ProcessCombinedScripCommodityQtyDetailsRequest(BytesRes, SocketID, MsgCd)

                Case mdlStructures.MessageCodes.REQ_CURRENCY_SCRIP_WISE
                    ProcessCombinedScripCurrencyQtyRequest(BytesRes, SocketID, MsgCd)

                Case mdlStructures.MessageCodes.REQ_CURRENCY_SCRIP_WISE_CLIENT
                    ProcessCombinedScripCurrencyQtyDetailsRequest(BytesRes, SocketID, MsgCd)

                ' Passes the "NBC" tag.
                Case mdlStructures.MessageCodes.REQ_ELMEVEX_COMM_SUMMARY
                    ' The same handler serves REQ_ELMEVEX_MNX_SUMMARY with "MNX". Variant II has
                    ' its own handler but still passes "NBC".
                    ProcessElmeVexCommoditySummaryRequest(BytesRes, SocketID, "NBC", MsgCd)

                Case mdlStructures.MessageCodes.REQ_ELMEVEX_COMM_SUMMARY_II
                    ProcessElmeVexCommoditySummaryRequestII(BytesRes, SocketID, "NBC", MsgCd)

                ' The MINEZO summary code is dispatched to ProcessKNAMCXSummaryRequest, which
                ' takes no tag.
                Case mdlStructures.MessageCodes.REQ_MINEZO_MCX_SUMMARY
                    ProcessKNAMCXSummaryRequest(BytesRes, SocketID, MsgCd)

                Case mdlStructures.MessageCodes.REQ_MINEZO_MARGIN_REPORT
                    ProcessMINEZOCommodityMarginReportRequest(BytesRes, SocketID, MsgCd)

                Case mdlStructures.MessageCodes.REQ_ELMEVEX_MNX_SUMMARY
                    ProcessElmeVexCommoditySummaryRequest(BytesRes, SocketID, "MNX", MsgCd)

                ' The MNX client summary shares the combined client-position handler with
                ' REQ_COMBINED_CL_POSITION, which passes "MCXNCDEX" instead of "MNX".
                Case mdlStructures.MessageCodes.REQ_MNX_CLIENT_SUMMARY
                    ProcessCombinedClientPositionRequest(BytesRes, SocketID, "MNX", MsgCd)

                ' Both the NSE/BSE summary and its detail request use the "NB" tag.
                Case mdlStructures.MessageCodes.REQ_NSE_BSE_SUMMARY
                    ProcessNseBseCommSummaryRequest(BytesRes, SocketID, "NB", MsgCd)

                Case mdlStructures.MessageCodes.REQ_NSE_BSE_SUMMARY_DETAILS
                    ProcessNseBseCommSummaryDetailsRequest(BytesRes, SocketID, "NB", MsgCd)

                Case mdlStructures.MessageCodes.REQ_COMBINED_CL_POSITION
                    ProcessCombinedClientPositionRequest(BytesRes, SocketID, "MCXNCDEX", MsgCd)

                Case mdlStructures.MessageCodes.REQ_GLOBE_COMMODITY_M2M
                    ProcessGlobeCommodityM2MReportRequest(BytesRes, SocketID, MsgCd)

                Case mdlStructures.MessageCodes.REQ_NCDEX_DELIVERY_INTENTION_LIST
                    ProcessNCDEXDeliveryIntentionListRequest(BytesRes, SocketID, MsgCd)

                ' The position-limit requests are split across four handlers: commodity
                ' client-wise, commodity contract-wise, currency contract-wise, and member-wise
                ' for commodity and currency. None of them takes a tag.
                Case mdlStructures.MessageCodes.REQ_POSITION_LIMIT_CLIENT_WISE
                    ProcessPositionLimitClientWiseRequest(BytesRes, SocketID, MsgCd)

                Case mdlStructures.MessageCodes.REQ_POSITION_LIMIT_CONTRACT_WISE
                    ProcessPositionLimitContractWiseRequest(BytesRes, SocketID, MsgCd)

                Case mdlStructures.MessageCodes.REQ_CURRENCY_POSITION_LIMIT_CONTRACT_WISE
                    ProcessCurrPosnLimitContractWiseRequest(BytesRes, SocketID, MsgCd)

                Case mdlStructures.MessageCodes.REQ_COMMODITY_TM_MEMBER_WISE_POSN_LIMIT
                    ProcessCommTMemberWisePosnLimitRequest(BytesRes, SocketID, MsgCd)

                Case mdlStructures.MessageCodes.REQ_CURRENCY_TM_MEMBER_WISE_POSN_LIMIT

                    ProcessCurrMemberWisePosnLimitRequest(BytesRes, SocketID, MsgCd)

                ' The commodity margin summary, client back-office segment lookup and back-office
                ' detail requests each go to their own handler.
                Case mdlStructures.MessageCodes.REQ_CON_COMMODITY_MARGIN_SUMMARY
                    ProcessCONCommodityMarginSummaryRequest(BytesRes, SocketID, MsgCd)

                Case mdlStructures.MessageCodes.REQ_GET_COMMODITY_CLIENT_BO_SEGMENT
                    ProcessGetCommodityClientBOSegmentRequest(BytesRes, SocketID, MsgCd)

                Case mdlStructures.MessageCodes.REQ_COMMODITY_BACK_OFFICE_DETAILS
                    ProcessCommodityClientBackOffDetailsRequest(BytesRes, SocketID, MsgCd)

                Case mdlStructures.MessageCodes.REQ_NAKED_SHORT_MCX
                    ProcessNakedShortMCXRequest(BytesRes, SocketID, MsgCd)

                Case mdlStructures.MessageCodes.REQ_COMM_MARGIN_SHORTFALL
                    ProcessCommMgnShortFallRequest(BytesRes, SocketID, MsgCd)

                ' Each exchange's M2M summary (MCX, DGCX, NCDEX) has a separate handler rather
                ' than a shared one with a tag.
                Case mdlStructures.MessageCodes.REQ_COMM_MCX_M2M_SUMMARY
                    ProcessCommMCXM2MSummary(BytesRes, SocketID, MsgCd)

                Case mdlStructures.MessageCodes.REQ_COMM_DGCX_M2M_SUMMARY
                    ProcessCommDGCXM2MSummary(BytesRes, SocketID, MsgCd)

                Case mdlStructures.MessageCodes.REQ_COMM_NCDEX_M2M_SUMMARY
                    ProcessCommNCDEXM2MSummary(BytesRes, SocketID, MsgCd)

                ' The RCM reports are also split per exchange.
                Case mdlStructures.MessageCodes.REQ_MCX_RCM_REPORT
                    ProcessMCXRCMRequest(BytesRes, SocketID, MsgCd)

                Case mdlStructures.MessageCodes.REQ_NCDEX_RCM_REPORT
                    ProcessNCDEXRCMRequest(BytesRes, SocketID, MsgCd)

                Case mdlStructures.MessageCodes.REQ_COMM_TM_TO_OTHER_REPORT
                    ProcessCommodityTMReportRequest(BytesRes, SocketID, MsgCd)

                Case mdlStructures.MessageCodes.REQ_COMMODITY_M2M_REPORT_NEW
                    ProcessCommodityM2MReportNewRequest(BytesRes, SocketID, MsgCd)

                ' Passes the "Ipsta" tag to the all-clients trades handler.
                Case mdlStructures.MessageCodes.REQ_IPSTA_ALLCLIENTS_COMBINED_TRADES
                    ProcessIpstaAllClientsTrades(BytesRes, SocketID, "Ipsta", MsgCd)

                ' The client-to-client transfer report is served by
                ' ProcessCommodityTMReportNewRequest, the "New" form of the handler used for the
                ' TM-to-other report.
                Case mdlStructures.MessageCodes.REQ_COMM_CLIENT_TO_CLIENTTRANSFER_REPORT
                    ProcessCommodityTMReportNewRequest(BytesRes, SocketID, MsgCd)


                ' The code-to-handler pairings in this block go by the code as written. The
                ' handler names do not mirror the message code names, so check here before
                ' renaming either side.
                Case mdlStructures.MessageCodes.REQ_COMBINED_PENDING_ORDER_TOTAL_MTM
                    ProcessCombinedTMOIVRequest(BytesRes, SocketID, MsgCd)


                Case mdlStructures.MessageCodes.REQ_COMBINED_PENDING_ORDER_CLIENT_LIMIT1each
                    ProcessCombinedClientOIVRequest(BytesRes, SocketID, MsgCd)


                Case mdlStructures.MessageCodes.REQ_MCXNCDEX_COMBINED_TRADES
                    ProcessCombinedTMLimitRequest(BytesRes, SocketID, MsgCd)


                Case mdlStructures.MessageCodes.REQ_TM_TO_CLIENTWISE
                    ProcessCombinedClientLimitRequest(BytesRes, SocketID, MsgCd)


                ' The online risk monitor has three entry points: a plain request, a family
                ' request and a details request, each with its own handler.
                Case mdlStructures.MessageCodes.REQ_ONLINERISKMONITOR
                    ProcessOnlineRiskMonitorRequest(BytesRes, SocketID, MsgCd)


                ' The historical pledge data request and the pledge-by-date request use separate
                ' handlers.
                Case mdlStructures.MessageCodes.REQ_GET_PLEDGE_HISTORICAL_DATA
                    ProcessPledgeHistoricalData(BytesRes, SocketID, MsgCd)

                Case mdlStructures.MessageCodes.REQ_GET_PLEDGE_DETAILS_FOR_DATE
                    ProcessPledgeHistDates(BytesRes, SocketID, MsgCd)

                Case mdlStructures.MessageCodes.REQ_ONLINERISKMONITOR_FAMILY
                    ProcessOnlineRiskMonitorFamilyRequest(BytesRes, SocketID, MsgCd)

                Case mdlStructures.MessageCodes.REQ_COMMODITY_ITM_OTM_REPORT
                    ProcessCommITMOTMRequest(BytesRes, SocketID, MsgCd)

                ' The money and numbered report codes each map one-to-one to a handler without a
                ' tag.
                Case mdlStructures.MessageCodes.Req_MoneyDealReport
                    ProcessDealMoneyReport(BytesRes, SocketID, MsgCd)

                Case mdlStructures.MessageCodes.REQ_SCRIPWISE_CL_POSITION
                    ProcessScripwiseClientPosition(BytesRes, SocketID, MsgCd)

                Case mdlStructures.MessageCodes.Req_MoneyReport1
                    Processreport1(BytesRes, SocketID, MsgCd)

                Case mdlStructures.MessageCodes.Req_Reportii
                    Processreport2(BytesRes, SocketID, MsgCd)

                Case mdlStructures.MessageCodes.Req_Report5
                    Processreport5(BytesRes, SocketID, MsgCd)

                Case mdlStructures.MessageCodes.Req_Report6
                    ProcessReport6(BytesRes, SocketID, MsgCd)

                ' The online monitor handlers get an ExchSegment value instead of a string tag.
                ' The three handlers are each called for MCXCommStar, MCXCurrStar, MCXSX and
                ' MCommx, so the message code alone picks the segment.
                Case mdlStructures.MessageCodes.REQ_ONLINEMONITOR_MCXCOMM
                    ProcessOnlineMonitor(BytesRes, SocketID, MsgCd, ExchSegment.MCXCommStar)

                Case mdlStructures.MessageCodes.REQ_OMM_OITM_OIV_MCXCOMM
                    ProcessOmmOITMOIV(BytesRes, SocketID, MsgCd, ExchSegment.MCXCommStar)

                Case mdlStructures.MessageCodes.REQ_OMM_OI_CLIENTWISE_MCXCOMM
                    ProcessOmmOIClientWise(BytesRes, SocketID, MsgCd, ExchSegment.MCXCommStar)

                Case mdlStructures.MessageCodes.REQ_ONLINEMONITOR_MCXCUR
                    ProcessOnlineMonitor(BytesRes, SocketID, MsgCd, ExchSegment.MCXCurrStar)

                Case mdlStructures.MessageCodes.REQ_OMM_OITM_OIV_MCXCUR
                    ProcessOmmOITMOIV(BytesRes, SocketID, MsgCd, ExchSegment.MCXCurrStar)

                Case mdlStructures.MessageCodes.REQ_OMM_OI_CLIENTWISE_MCXCUR
                    ProcessOmmOIClientWise(BytesRes, SocketID, MsgCd, ExchSegment.MCXCurrStar)

                Case mdlStructures.MessageCodes.REQ_ONLINEMONITOR_MCXSX
                    ProcessOnlineMonitor(BytesRes, SocketID, MsgCd, ExchSegment.MCXSX)

                Case mdlStructures.MessageCodes.REQ_OMM_OITM_OIV_MCXSX
                    ProcessOmmOITMOIV(BytesRes, SocketID, MsgCd, ExchSegment.MCXSX)

                Case mdlStructures.MessageCodes.REQ_OMM_OI_CLIENTWISE_MCXSX
                    ProcessOmmOIClientWise(BytesRes, SocketID, MsgCd, ExchSegment.MCXSX)

                ' The MCXSX_COMM codes map to the MCommx segment, not to MCXSX.
                Case mdlStructures.MessageCodes.REQ_OMM_OI_CLIENTWISE_MCXSX_COMM
                    ProcessOmmOIClientWise(BytesRes, SocketID, MsgCd, ExchSegment.MCommx)

                Case mdlStructures.MessageCodes.REQ_OMM_OITM_OIV_MCXSX_COMM
                    ProcessOmmOITMOIV(BytesRes, SocketID, MsgCd, ExchSegment.MCommx)

                Case mdlStructures.MessageCodes.REQ_ONLINEMONITOR_MCXSX_COMM
                    ProcessOnlineMonitor(BytesRes, SocketID, MsgCd, ExchSegment.MCommx)

                Case mdlStructures.MessageCodes.REQ_ONLINERISKMONITOR_DETAILSREQUEST
                    ProcessOnlineRiskMonitorDetailsrequest(BytesRes, SocketID, MsgCd)

                Case mdlStructures.MessageCodes.REQ_QUAVETIX_REPORT_AFCL_TYPE
                    ProcessQuavetixreport(BytesRes, SocketID, MsgCd)

                ' An unrecognised code produces no reply and no error message here; the only sign
                ' is the False result.
                Case Else

                    ReturnValue = False


            End Select


        Catch ex As Exception
            ' The exception is logged first, then an error message is sent to the requesting
            ' socket, tagged with the same message code so the client can match it to its request.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Failed to Process 'ProcessBytesResMCXNCDEX'", MsgCd)
        End Try

        ' True unless Case Else ran, including after a caught handler exception.
        Return ReturnValue

    End Function

End Module
