' Routes each incoming client request, identified by a message code, to the method that builds the
' matching report or performs the matching action, and holds module-level state.
' ProcessBytesResHawkEye is the entry point. It first offers the message to
' ProcessBytesResHawkEyeReports, whose Select Case maps each known code to one handler, passing it
' the raw bytes, the socket id and the code. Only if that returns False does it pass the message
' down a fixed chain of dispatchers in other modules. The Boolean result tells the caller whether
' any of them accepted the code, and because every field lives in a module, one copy of each
' exists for the whole process and is seen by every request.
Imports ClassLibrary
Imports xHawkEyeStructures
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports UTIL
Imports ClientServer


Partial Module mdlReq_xHawkEye

    ''' <summary>
    ''' This table is public and module-level, so one instance is shared across the whole process.
    ''' Hashtable keys and values are typed as Object, so any reader must cast each entry back to
    ''' the type its writer stored.
    ''' </summary>
    Public g_htSPANDetails As New Collections.Hashtable

    ''' <summary>
    ''' This instance is created once, when the module is first used, and every caller reuses it
    ''' rather than getting a new one per request.
    ''' </summary>
    Private m_objPkts As New clsFilePackets

    ''' <summary>
    ''' This is also a public, process-wide Hashtable, so as with g_htSPANDetails its entries come
    ''' back as Object and need casting.
    ''' </summary>
    Public htdailyalerts As New Hashtable

    ''' <summary>
    ''' A System.Timers.Timer stays idle until Start is called or Enabled is set. After that it
    ''' raises Elapsed on a thread-pool thread, so its handler can run at the same time as request
    ''' dispatching. WithEvents lets a method in this module subscribe through a Handles clause.
    ''' </summary>
    Public WithEvents activeclientstimer As New System.Timers.Timer()
    ''' <summary>
    ''' It starts at 0 and, being module-level, keeps its value across timer ticks and requests
    ''' instead of resetting on each call.
    ''' </summary>
    Private time1 As Integer = 0
    ''' <summary>
    ''' The table is created empty with no columns, so columns must be defined before any rows can
    ''' be added.
    ''' </summary>
    Private GLODTFORACTIVECLIENTS As New DataTable()

    ''' <summary>
    ''' Unlike m_objPkts, this field is declared WithEvents, so methods marked Handles
    ''' m_objPktsGuTrades receive this instance's events. It is a different object from
    ''' m_objPktsGuRMS below, so events from one never arrive at handlers bound to the other.
    ''' </summary>
    Private WithEvents m_objPktsGuTrades As New clsFilePackets()
    ''' <summary>
    ''' This is the second WithEvents packet object; its handlers bind through Handles
    ''' m_objPktsGuRMS.
    ''' </summary>
    Private WithEvents m_objPktsGuRMS As New clsFilePackets()

    ''' <summary>
    ''' Offers the message to this module's own handlers first and then to the menu dispatchers
    ''' in the order below; returns True once one accepts it, the same way ProcessBytesRes chains
    ''' its dispatchers. False means nobody accepted it.
    ''' </summary>
    Public Function ProcessBytesResHawkEye(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes) As Boolean
        ' Starting at False makes the first line run unconditionally. Each later line runs only
        ' while every earlier dispatcher has returned False, so at most one dispatcher accepts a
        ' given message.
        Dim Success As Boolean = False
        Try
            ' This module's own codes are tried before any menu module, so a code that a later
            ' dispatcher also recognises is taken here and the later one never sees it.
            ' ProcessBytesResHawkEyeReports returns True even when its handler throws, which also
            ' stops the chain at this point.
            If Not Success Then Success = ProcessBytesResHawkEyeReports(BytesRes, SocketID, Msgcd)
            If Not Success Then Success = mdlReq_ClientPosition.ProcessBytesResClientPosnMenu(BytesRes, SocketID, Msgcd)
            If Not Success Then Success = mdlReq_ClientData.ProcessBytesResClientDataMenu(BytesRes, SocketID, Msgcd)
            If Not Success Then Success = mdlReq_TradeData.ProcessBytesResTradeMenu(BytesRes, SocketID, Msgcd)
            If Not Success Then Success = mdlReq_MoreReports.ProcessBytesResMoreRepMenu(BytesRes, SocketID, Msgcd)
            ' The MCXSX module is queried five times in a row, once per report group. Each of its
            ' dispatchers has to return False for codes it does not own, or the groups after it
            ' are skipped.
            If Not Success Then Success = mdlReq_MCXSX.ProcessBytesResClientPositionReportsMCXSX(BytesRes, SocketID, Msgcd)
            If Not Success Then Success = mdlReq_MCXSX.ProcessBytesResMarginReportsMCXSX(BytesRes, SocketID, Msgcd)
            If Not Success Then Success = mdlReq_MCXSX.ProcessBytesResTradesDataReportsMCXSX(BytesRes, SocketID, Msgcd)
            If Not Success Then Success = mdlReq_MCXSX.ProcessBytesResCleintsDataReportsMCXSX(BytesRes, SocketID, Msgcd)
            If Not Success Then Success = mdlReq_MCXSX.ProcessBytesResMoreReportsMCXSX(BytesRes, SocketID, Msgcd)
            ' This is the last link in the chain; if it also returns False, the method reports the
            ' code as unhandled.
            If Not Success Then Success = mdlReq_mYReports.ProcessBytesResMYRepMenu(BytesRes, SocketID, Msgcd)
        Catch ex As Exception
            ' Any exception from a menu dispatcher lands here and skips all remaining dispatchers.
            ' Success still holds False, because every earlier dispatcher had to return False for
            ' the chain to reach the one that threw. Example: if ProcessBytesResTradeMenu throws,
            ' MoreReports, the five MCXSX calls and mYReports are never tried, and the caller gets
            ' False.
            ErrorLog(ex)
        End Try
        ' True means some dispatcher accepted the code, not that its handler succeeded; a failing
        ' handler in ProcessBytesResHawkEyeReports still yields True.
        Return Success
    End Function

    ''' <summary>
    ''' The module's own requests: each code is the request code named after its handler.
    ''' Returns False only on Case Else.
    ''' </summary>
    Private Function ProcessBytesResHawkEyeReports(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes) As Boolean
        ' The flag defaults to True, so every matched Case reports the message as handled whatever
        ' its handler did; only Case Else clears it. Example: a TradeBook request whose handler
        ' throws still returns True after the error reply below, so ProcessBytesResHawkEye does
        ' not pass it on.
        Dim blnProcessed As Boolean = True
        Try
            ' Each Case calls exactly one handler, passing the raw request bytes, the socket id
            ' and the code itself. This method sends nothing on success, so any reply to the
            ' client comes from inside the handler. A new request code needs a Case here;
            ' otherwise it falls through to Case Else and then on to the next dispatcher in the
            ' chain.
            Select Case Msgcd
                Case mdlStructures.MessageCodes.MarketWidePosnLimit
                    ' This handler and the TradeBook one take an extra integer after Msgcd, passed
                    ' as 0 here.
                    ProcessMarketWidePosnLimit(BytesRes, SocketID, Msgcd, 0)
                Case mdlStructures.MessageCodes.TradeBook
                    ProcessTradeBookRequest(BytesRes, SocketID, Msgcd, 0)
                Case mdlStructures.MessageCodes.AZCatRequest
                    ProcessAZCatRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.MappedData
                    ProcessMappedDataRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.DTDisplay
                    ProcessDTDispReq(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.DTFileGen
                    ProcessDTFileGenRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.DTReport1
                    ProcessDTReportRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.DTReport2
                    ProcessDTReportRequestNEW(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.MTFLiveReport
                    ProcessMTFLiveReportRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.PMLAData
                    ProcessPMLAData(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.TradingWithoutMoney
                    ProcessTradingWithoutMoneyRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.CommExpiry
                    ProcessCommExpiry(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.CommScrips
                    ProcessCommScrips(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.CommodityTurnOver
                    ProcessCommodityTurnover(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.PledgeReportV
                    ProcessPledgeReportV(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.RiskHeaders
                    ProcessRiskHeaders(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.RiskObserv1
                    ProcessRiskObserv1(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.TwoThreeLeg
                    ProcessTwoThreeLegReportRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.MaalPhodoStatus
                    ProcessMaalPhodoStatus(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.PledgeReportStatus
                    ProcessPledgeReportStatus(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.RiskManagement
                    ProcessRiskManagement(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.WelvinorAnalysis
                    ProcessWelvinorAnalysis(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.WelvinorAnalysisDetails
                    ProcessWelvinorAnalysisDetails(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.CombineMarginReport
                    ProcessCombineMarginReportRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.AgeingNewReport1
                    ProcessAgeingNewReport1Request(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.AgeingNewReport
                    ProcessAgeingNewReportRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.CombineMargin2
                    ProcessCombineMargin2Request(BytesRes, SocketID, Msgcd)
                ' The M2M, M2M1, Reverse, Reverse1, Reverse2, File, File1 and Proc1 to Proc3
                ' variants below each have their own code and their own handler. They are routed
                ' independently, not through one shared handler with a mode argument.
                Case mdlStructures.MessageCodes.NewMaalPhodoM2M1
                    ProcessMaalM2M1Request(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.NewMaalPhodoM2M
                    ProcessMaalM2MRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.NewMaalPhodoReverse
                    ProcessMaalReverseRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.DownloadMTMFiles
                    ProcessDownloadMTMFiles(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.DownloadReverseFiles
                    ProcessDownloadReverseFiles(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.NewMaalPhodoFile
                    ProcessMaalFileRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.NewMaalPhodoFile1
                    ProcessMaalFileRequest1(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.MaalPhodoFile
                    ProcessMaalPhodoFile(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.MaalFodoRequest
                    ProcessMaalFodoRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.NewMaalPhodoProc1
                    ProcessMaalProc1Request(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.NewMaalPhodoProc2
                    ProcessMaalProc2Request(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.NewMaalPhodoProc3
                    ProcessMaalProc3Request(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.NewMaalPhodoReverse1
                    ProcessMaalReverse1Request(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.NewMaalPhodoReverse2
                    ProcessMaalReverse2Request(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.UnPledgeReportDetails
                    ProcessUnPledgeReportDetails(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.UnPledgeReportI
                    ProcessUnPledgeReportIRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.CombMgnMonitorDetails
                    ProcessCombinedMgnMonitorDetailsRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.CombMgnMonitor
                    ProcessCombinedMgnMonitorRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.MarketTurnOver
                    ProcessMarketTurnOverRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.CircuitFilterSummary
                    ProcessCircuitFilterSummaryRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.DerivativesTrends
                    ProcessDerivativesTrendsRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.MarketGainersLosers
                    ProcessMarketGainersLosersRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.StockHighLow
                    ProcessStockHighLowRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.StockTrends
                    ProcessStockTrendsRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.UnusualVolumeStocks
                    ProcessUnusualVolumeStocksRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.InvestorCategorywiseTurnover
                    ProcessInvestorCategorywiseTurnoverRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.MarketBlockDeals
                    ProcessMarketBlockDealsRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.MarketBulkDeals
                    ProcessMarketBulkDealsRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.NSEMCXSummary
                    ProcessNSEMCXSummary(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.TradingHighlights
                    ProcessTradingHighlightsRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.LiveMarketBulkDeals
                    ProcessLiveMarketBulkDealsRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.NSEBSESummary
                    ProcessNSEBSESummary(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.NSEBSESummaryDetails
                    ProcessNSEBSESummaryDetails(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.NSEMCXSummaryDetails
                    ProcessNSEMCXSummaryDetails(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.DayEndSMSSummary
                    ProcessDayEndSMSSummaryRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.OpeningBalSummaryNew
                    ProcessOpeningBalSummaryNewRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.OpeningBalSummary
                    ProcessOpeningBalSummaryRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ScripAnalysis
                    ' This handler takes an extra String in third position, given as an empty
                    ' string here. Msgcd comes fourth, so its parameter order differs from most
                    ' calls in this Select.
                    ProcessScripAnalysisRequest(BytesRes, SocketID, "", Msgcd)
                Case mdlStructures.MessageCodes.FNOScripWiseMktPosnDetails
                    ProcessFNOScripWiseMktPosnDetailsRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.FNOScripWiseMktPosn
                    ProcessFNOScripWiseMktPosnRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.DayEndMgnReport
                    ProcessDayEndMgnReportRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.BseCommClientPosition
                    ProcessBseCommClientPositionDataRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.NseCommClientPosition
                    ProcessNseCommClientPositionDataRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.AgeingReport
                    ProcessAgeingReport(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ClientPositionWithBODAllSegments
                    ProcessClientPositionDataAllSegmentsRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ClientPositionSLBM
                    ProcessClientPositionSLBMRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.GetBillDetails
                    ProcessGetBillDetails(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.UpdateRemarks
                    ProcessUpdateRemarks(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.CommPosnDetails
                    ProcessCommPositionDetails(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.CompanyWisePosition
                    ProcessCompanyWisePositionRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ExchangeWisePayDerivativeSegment
                    ProcessExchangeWisePayInPayOutDerivativeSegment(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ExchangeWisePayInPayout
                    ProcessExchangeWisePayInPayout(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.AllSegmentM2MReport
                    ProcessAllsegmentM2MReport(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.FOSummary
                    ProcessFOSummary(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.BranchWiseOrZoneWiseUncoveredReport
                    ProcessBranchOrZoneWiseUncoveredReport(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.BranchWiseScripConcentrationReport
                    ProcessBranchWiseScripConcentrationReport(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ClientWiseUncoveredReport
                    ProcessClientWiseUncoveredReport(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ProcessScripConcentration
                    ProcessProcessScripConcentrationReport(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.VenScripConc
                    ProcessVenScripConcReport(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ClientExposureReport
                    ProcessClientExposureReport(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.GetBranchID
                    ProcessGetBranchIds(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.CapitalManagement
                    ProcessCapitalManagementRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.MarginShortFallCurrFO
                    ProcessMarginShortFallCurrFO(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.margin_comm
                    ProcessMargin_CommRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.CommodityRiskReport
                    ProcessCommodityRiskReport(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.NetPositionSymbolWise
                    ProcessNetPositionSymbolWise(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.RiskReport
                    ProcessRiskReport(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.BanCommSummary
                    ProcessBanCommsummaryRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.MgnMonitorClient
                    ' MgnMonitorClient takes an extra integer, 0 here, placed before Msgcd,
                    ' whereas MarketWidePosnLimit and TradeBook take theirs after it.
                    ProcessMgnMonitorClientRequest(BytesRes, SocketID, 0, Msgcd)
                Case mdlStructures.MessageCodes.QueryExecute
                    ProcessQueryExecuteRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ScripProDatails
                    ProcessScripProDetailsRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.CustomerLastTrade1
                    ProcessCustomerLastTradeAnalysis(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.CustomerLastTrade
                    ProcessCustomerLastTradeRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.LedgerBalDate
                    ProcessLedgerBalDate(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ParamRequest
                    ProcessParamRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.AntimoneyLaundering
                    ProcessAntimoneyLaunderingRequest(BytesRes, SocketID, Msgcd)
                ' ClientPosition is handled here and always returns True. Because this dispatcher
                ' runs first in ProcessBytesResHawkEye, this code never reaches
                ' ProcessBytesResClientPosnMenu through that chain.
                Case mdlStructures.MessageCodes.ClientPosition
                    ProcessClientPosition(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.NewMTMReport
                    ProcessNewMTMReport(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.OnlineMarginMonitor
                    ProcessOnlineMarginMonitoring(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ScripMarginClient
                    ProcessScripMarginClient(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.TradeRejectGU
                    ProcessTradesRejection(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.amdAlerts
                    ProcessAmdAlerts(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.CommodityPosnReq
                    ProcessCommodityPosnReq(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.NBFCReport
                    ProcessNBFCReport(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.OmmOITMOIV_BSEComm
                    ' The exchange segment is passed explicitly and matches the code's suffix:
                    ' BSEComm for the _BSEComm codes and NSEComm for the _NSEComm ones. Each
                    ' exchange's code therefore keeps its own handler and its own segment value.
                    ProcessOmmOITMOIV_BSEComm(BytesRes, SocketID, Msgcd, Custom.ExchSegment.BSEComm)
                Case mdlStructures.MessageCodes.OnlineMonitor_BSEComm
                    ProcessOnlineMonitor_BSEComm(BytesRes, SocketID, Msgcd, Custom.ExchSegment.BSEComm)
                Case mdlStructures.MessageCodes.OnlineMonitor_NSEComm
                    ProcessOnlineMonitor_NSEComm(BytesRes, SocketID, Msgcd, Custom.ExchSegment.NSEComm)
                Case mdlStructures.MessageCodes.ClientPositionFenlario
                    ProcessClientPositionFenlarioRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.CommodityMarginApprovalReq
                    ProcessCommodityMarginApprovalReq(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.CommodityMarginReq
                    ProcessCommodityMarginReq(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.CommodityPosnApprovalReq
                    ProcessCommodityPosnApprovalReq(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.MaalPhodoCashMTM2
                    ProcessMaalPhodoCashMTM2Request(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ClientWiseScripWiseVarMgn
                    ProcessClientWiseScripWiseVaRMgn(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.CommTurnOver
                    ProcessCommTurnOverRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ControlStatement
                    ProcessControlStatement(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.CustomerTrade
                    ProcessCustomerTradeRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.DailyAlerts
                    ProcessDailyAlerts(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.GenerateFile
                    ProcessGenerateFileRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.LiveMargin
                    ProcessLiveMarginRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.MCXLiveMargin
                    ProcessMCXLiveMarginRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.NCDEXLiveMargin
                    ProcessNCDEXLiveMarginRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.MaalPhodoCashMTM1
                    ProcessMaalPhodoCashMTM1Request(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.margindifferencereport
                    ProcessMarginDifferenceReportRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.OfflineOrders
                    ProcessOfflineOrdersRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.OfflineOrdersmcx
                    ProcessOfflineOrdersRequestmcx(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.OmmOIClientWise_NSEComm
                    ' These follow the same scheme as the earlier commodity cases: each _NSEComm
                    ' and _BSEComm code gets its own handler plus the matching Custom.ExchSegment
                    ' value.
                    ProcessOmmOIClientWise_NSEComm(BytesRes, SocketID, Msgcd, Custom.ExchSegment.NSEComm)
                Case mdlStructures.MessageCodes.OmmOITMOIV_NSEComm
                    ProcessOmmOITMOIV_NSEComm(BytesRes, SocketID, Msgcd, Custom.ExchSegment.NSEComm)
                Case mdlStructures.MessageCodes.OmmOIClientWise_BSEComm
                    ProcessOmmOIClientWise_BSEComm(BytesRes, SocketID, Msgcd, Custom.ExchSegment.BSEComm)
                Case mdlStructures.MessageCodes.TickerSound
                    ProcessTickersoundRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.TotalTrades
                    ' TotalTrades and TotalTurnover share one handler and pass the same arguments
                    ' except for the integer before Msgcd: 1 for TotalTrades, 2 for TotalTurnover.
                    ' That value and Msgcd are therefore all that distinguishes the two requests
                    ' inside ProcessTotalTrades.
                    ProcessTotalTrades(BytesRes, SocketID, 1, Msgcd)
                Case mdlStructures.MessageCodes.TotalTurnover
                    ProcessTotalTrades(BytesRes, SocketID, 2, Msgcd)
                Case mdlStructures.MessageCodes.TradedBanComm
                    ' Like MgnMonitorClient, this call passes an extra 0 before Msgcd.
                    ProcessTradedBanCommReportRequest(BytesRes, SocketID, 0, Msgcd)
                Case mdlStructures.MessageCodes.VarMargin
                    ProcessVarMarginRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.WelvinorHoldingReport
                    ProcessWelvinorHoldingReportRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.WelvinorCOReport
                    ProcessWelvinorCOReportRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.WelvinorBOReport
                    ProcessWelvinorBOReportRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.WelvinorPositionConversionReport
                    ProcessWelvinorPositionConversionReportRequest(BytesRes, SocketID, Msgcd)
                Case Else
                    ' Unknown codes fall here. Returning False lets ProcessBytesResHawkEye try the
                    ' ClientPosition, ClientData and other menu dispatchers next, so adding a Case
                    ' for a code those dispatchers own would capture it here first.
                    blnProcessed = False
            End Select
        Catch ex As Exception
            ' A handler exception is logged here and is not rethrown, so the remaining dispatchers
            ' in ProcessBytesResHawkEye are not tried for this message.
            ErrorLog(ex)
            ' The client gets an error reply carrying the original Msgcd, so it can match the
            ' failure to its request. blnProcessed stays True, so the caller treats the message as
            ' handled and stops dispatching.
            SendErrorMsg(SocketID, "Unable to Process 'ProcessBytesResHawkEye'", Msgcd)
        End Try
        Return blnProcessed
    End Function

End Module
