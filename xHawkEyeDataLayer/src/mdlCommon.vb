' Holds process-wide shared state: a settings file name and its full path under the start-up
' folder, a few shared collections, one threshold value, and a long run of public string fields
' whose texts are procedure names. After them come small helpers. They read a DataRow column by
' name with an empty-string or zero fallback, turn date text into an eight-digit year-month-day
' string, and ask SQL Server whether a stored procedure declares a given parameter. Every helper
' catches its own exceptions, passes them to the module's ErrorLog (which forwards to
' ClassLibrary's logger), and returns a fallback value instead of rethrowing. No call order is
' required beyond having a connection string for the parameter check.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports ClassLibrary

''' <summary>
''' As a VB Module, every member is shared and usable anywhere in the project without the module
''' name. Field initialisers run once, the first time any member of the module is touched, and the
''' values then live for the whole process.
''' </summary>
Public Module mdlCommon
    ''' <summary>
    ''' Public and not a constant, so any code may overwrite it at run time, and every later reader
    ''' sees the new text.
    ''' </summary>
    Public g_sClientProductName As String = "xHawkEyeClient"
    ''' <summary>
    ''' Only the bare file name. The full path below is built from it once, so changing this field
    ''' later does not change g_sUDL_FILE_FULLPATH.
    ''' </summary>
    Public g_sUDL_FILE_NAME As String = "xHawkEye.udl"
    ''' <summary>
    ''' Computed once, when the module is first touched, by joining the executable's start-up
    ''' folder, a backslash and the file name; a start-up folder F gives F\xHawkEye.udl. It is not
    ''' recomputed, so code that changes g_sUDL_FILE_NAME must also reset this field.
    ''' </summary>
    Public g_sUDL_FILE_FULLPATH As String = Application.StartupPath & "\" & g_sUDL_FILE_NAME
    ''' <summary>
    ''' One Hashtable shared by the whole process. It starts empty and nothing in this module fills
    ''' or clears it. Keys and values are untyped Objects, so readers must cast what they get back,
    ''' and a missing key yields Nothing rather than an exception.
    ''' </summary>
    Public g_htClientMappedEntityDetails As Hashtable = New Hashtable
    ''' <summary>
    ''' Starts as a DataTable with no columns and no rows. Code that reads it before something fills
    ''' it sees zero rows, and Columns(name) returns Nothing for any name until columns are added.
    ''' </summary>
    Public g_ClientDetails As DataTable = New DataTable
    ''' <summary>
    ''' Another shared Hashtable that starts empty. Lookups of absent keys return Nothing, so
    ''' callers need their own default for that case.
    ''' </summary>
    Public g_AutoSaveTime As Hashtable = New Hashtable
    ''' <summary>
    ''' From here down, each g_SP field holds text that, in all but one case, starts with a Proc_
    ''' prefix in some letter case; it is the form isParameterExists takes as SpName. These are
    ''' writable Public fields, not Const, so their values can change at run time. The text often
    ''' differs from the field name, so search for the quoted text, not the field name, when tracing
    ''' a procedure. Here the field says CheckLogin while the text ends in LoginUserNew.
    ''' </summary>
    Public g_SP_Name_Proc_CheckLogin As String = "Proc_LoginUserNew"
    Public g_SP_Name_Proc_UpdatePLM As String = "Proc_UpdatePLM"
    Public g_SP_Name_Proc_ChangePWD As String = "Proc_ChangePassword"
    Public g_SP_Proc_ClientPositionData As String = "Proc_ClientPositionData"
    Public g_SP_Proc_NseCommClientPosition As String = "Proc_NseCommClientPosition"
    Public g_SP_Proc_BseCommClientPosition As String = "Proc_BseCommClientPosition"
    Public g_SP_Proc_ClientPositionSLBM As String = "Proc_ClientPositionSLBM"
    Public g_SP_PROC_CurrCombinedClPosn As String = "Proc_CurrCombinedClPosn"
    Public g_SP_Proc_ClientPositionDataMCXSX As String = "Proc_ClientPositionDataMCXSX"
    Public g_SP_Proc_ClientPositionDataTM As String = "Proc_ClientPositionDataTM"
    Public g_SP_Proc_ClientPositionDataCommTM As String = "Proc_ClientPositionDataCommTM"
    Public g_SP_Proc_ClientPositionDataCurrTM As String = "Proc_ClientPositionDataCurrTM"
    Public g_SP_Proc_ClientPositionDataAllSegments As String = "Proc_ClientPositionDataAllSegments"
    Public g_SP_Name_Proc_ClientPositionBODTree As String = "Proc_ClientPositionBODTree"
    Public g_SP_Name_Proc_ClientPositionBodCF As String = "Proc_ClientPositionBodCF"
    Public g_SP_Name_Proc_ClientPositionBodMCXSXCF As String = "Proc_ClientPositionBodMCXSXCF"
    ''' <summary>
    ''' The field ends in RTCurr but its text is Proc_CSSRM_RTCurrency. The next field follows the
    ''' same pattern for its commodity text.
    ''' </summary>
    Public g_SP_Name_Proc_RTCurr As String = "Proc_CSSRM_RTCurrency"
    Public g_SP_Name_Proc_RTComm As String = "Proc_CSSRM_RTCommodity"
    Public g_SP_Proc_ClientPositionBodBseNse As String = "Proc_ClientPositionBodBseNse"
    Public g_SP_Proc_ClientPositionIntCF As String = "Proc_ClientPositionIntCF"
    Public g_SP_Name_Proc_ClientPositionMCXComm As String = "Proc_ClientPositionMCXComm"
    Public g_SP_Name_Proc_ClientPositionNCDEXComm As String = "Proc_ClientPositionNCDEXComm"
    Public g_SP_PROC_GetLedBalData As String = "PROC_GetLedBalData"
    ''' <summary>
    ''' The text carries a trailing New that the field name lacks, while the next field's text ends
    ''' in CF1. The two texts are distinct even though their field names differ by only one
    ''' character.
    ''' </summary>
    Public g_SP_Proc_AllClientPositionBodCF As String = "Proc_AllClientPositionBodCFNew"
    Public g_SP_Proc_AllClientPositionBodCF1 As String = "Proc_AllClientPositionBodCF1"
    Public g_SP_Proc_AllClientPositionBodMCXSXCF As String = "Proc_AllClientPositionBodMCXSXCF"
    Public g_SP_Proc_NBFCAllClientPositionBodCF As String = "Proc_NBFCAllClientPositionBodCF"
    Public g_SP_Proc_AllClientPositionIntCF As String = "Proc_AllClientPositionIntCF"
    Public g_SP_Proc_AllClientPositionIntCFQTY As String = "Proc_AllClientPositionIntCFQTY"
    Public g_SP_Proc_AllClientPositionIntCFQTYMCXSX As String = "Proc_AllClientPositionIntCFQTYMCXSX"
    Public g_SP_Proc_AllClientPositionBodCFRM As String = "Proc_AllClientPositionBodCFRM"
    Public g_SP_Proc_CustTOver As String = "PROC_CustTOver"
    Public g_SP_Proc_TMTOver As String = "PROC_TMTOver"
    Public g_SP_Proc_CustTOverMCXSX As String = "PROC_CustTOverMCXSX"
    Public g_SP_Proc_TMTOverMCXSX As String = "Proc_TMTOverMCXSX"
    Public g_SP_Proc_CustTOverCommodity As String = "PROC_CustTOverCommodity"
    Public g_SP_Proc_UCXClwiseTO As String = "Proc_UCXClwiseTO"
    Public g_SP_Proc_TMTOverCommodity As String = "PROC_TMTOverCommodity"
    Public g_SP_Proc_CustTOverCurrency As String = "PROC_CustTOverCurrency"
    Public g_SP_Proc_TMTOverCurrency As String = "PROC_TMTOverCurrency"
    Public g_SP_PROC_CashClientSummary As String = "PROC_CashClientSummary"
    Public g_SP_PROC_ScripwiseCashSummary As String = "PROC_ScripwiseCashSummary"
    Public g_SP_PROC_CashClientSummaryUNI As String = "PROC_CashClientSummaryUNI"
    Public g_SP_PROC_CashClientSummaryJM As String = "PROC_CashClientSummaryJM"
    Public g_SP_PROC_TerminalSummary As String = "PROC_TerminalSummary"
    Public g_SP_PROC_TerminalSummaryMCXSX As String = "PROC_TerminalSummaryMCXSX"
    Public g_SP_PROC_ClientsData As String = "PROC_ClientsData"
    Public g_SP_PROC_GetMappedData As String = "PROC_GetMappedClientsDetails"
    Public g_SP_PROC_NewClients As String = "PROC_NewClients"
    Public g_SP_PROC_NakedshortCash As String = "PROC_NakedshortCash"
    Public g_SP_PROC_NakedshortFNO As String = "PROC_NakedshortFNO"
    Public g_SP_PROC_NakedshortMCXSXFNO As String = "PROC_NakedshortMCXSXFNO"
    Public g_SP_PROC_CombinedCommShort As String = "PROC_CombinedCommShort"
    Public g_SP_PROC_CombinedCurrShort As String = "PROC_CombinedCurrShort"
    ''' <summary>
    ''' Text and field name put their words in different orders (MarketWidePositionCurr versus
    ''' CurrMktWidePosnLimit), and the word Limit appears only in the field name. The next field
    ''' follows the same pattern.
    ''' </summary>
    Public g_SP_PROC_CurrMktWidePosnLimit As String = "PROC_MarketWidePositionCurr"
    Public g_SP_PROC_ClWiseCurrMktWidePosnLimit As String = "PROC_ClWiseMarketWidePositionCurr"
    Public g_SP_PROC_NakedShortSell As String = "PROC_Dorlalix_NakedShortSell"
    ''' <summary>
    ''' The field says Ven while its text says Dorlalix, so a search for one word will not find the
    ''' other.
    ''' </summary>
    Public g_SP_PROC_Ven_NakedSellSMSReport As String = "PROC_Dorlalix_NakedSellSMSReport"
    Public g_SP_PROC_COMMODITYMARGINSHORTREPORT As String = "PROC_COMMODITYMARGINSHORTREPORT"
    Public g_SP_PROC_XTREM_M2MReport As String = "PROC_XTREM_M2MReport"
    ''' <summary>
    ''' The text ends in a space. It is therefore not equal, as a string, to the same name without
    ''' the space, and any exact string comparison or dictionary lookup against it must include that
    ''' space.
    ''' </summary>
    Public g_SP_PROC_sp4details2 As String = "PROC_sp4details2 "
    Public g_SP_PROC_EnrichM2MReport As String = "PROC_EnrichM2MReport"
    Public g_SP_PROC_ClientMgnHistory As String = "PROC_ClientMgnHistory"
    Public g_SP_PROC_OptionGreeks As String = "PROC_OptionGreeks"
    Public g_SP_PROC_AddGreekPosn As String = "PROC_AddGreekPosn"
    Public g_SP_PROC_StockFutureData As String = "PROC_StockFutureData"
    Public g_SP_PROC_OptionGreeksDetails As String = "PROC_OptionGreeksDetails"
    Public g_SP_PROC_GreekStockFutureData As String = "PROC_GreekStockFutureData"
    Public g_SP_PROC_OptionGreeksUser As String = "PROC_OptionGreeksUser"
    Public g_SP_PROC_OpenPosition As String = "PROC_OpenPosition"
    Public g_SP_PROC_ScripWiseMargin As String = "PROC_ScripWiseMargin"
    Public g_SP_PROC_ScripWiseMarginMCXSX As String = "PROC_ScripWiseMarginMCXSX"
    Public g_SP_PROC_ScripWiseClientMgn As String = "PROC_ScripWiseClientMgn"
    Public g_SP_PROC_MCXSXScripWiseClientMgn As String = "PROC_ScripWiseClientMgnMCXSX"
    Public g_SP_PROC_ENRICH_DayEndM2MReport As String = "PROC_ENRICH_DayEndM2MReport"
    Public g_SP_PROC_RaldavelOptionFNOM2M As String = "PROC_RaldavelOptionFNOM2M"
    Public g_SP_PROC_RaldavelOptionFNOM2MNew As String = "PROC_RaldavelOptionFNOM2MNew"
    Public g_SP_PROC_RaldavelOptionFNOM2MNew1 As String = "PROC_RaldavelOptionFNOM2MNew1"
    Public g_SP_Proc_AlvomexCombinedM2Mreport As String = "Proc_AlvomexCombinedM2Mreport"
    ''' <summary>
    ''' Like the sp4details2 field above, this text ends in a space, and exact string comparisons
    ''' will see it.
    ''' </summary>
    Public g_SP_Proc_GrossMargin As String = "Proc_GrossMargin "
    Public g_SP_PROC_ClientWiseScripWisePortFolio As String = "PROC_ClientWiseScripWisePortFolio"
    Public g_SP_PROC_Globe_ClientWiseScripWisePortFolio As String = "PROC_Globe_ClientWiseScripWisePortFolio"
    Public g_SP_PROC_ClientWiseScripMargin As String = "PROC_ClientWiseScripMargin"
    Public g_SP_PROC_AlvomexM2MReportIII As String = "PROC_AlvomexM2MReportIII"
    Public g_SP_M2MFnoSummary As String = "Proc_M2MFNOSummary"
    Public g_SP_M2MFnoSummaryDetail As String = "Proc_M2MFNOSummaryDetail"
    Public g_SP_Proc_M2MFNOSummaryAnt As String = "Proc_M2MFNOSummaryAnt"
    Public g_SP_Proc_BNM2MFNOSummaryAnt As String = "Proc_BNM2MFNOSummaryAnt"
    Public g_SP_Proc_M2MMCXSXFNOSummaryAnt As String = "Proc_M2MMCXSXFNOSummaryAnt"
    ''' <summary>
    ''' The text's words come in a different order from the field name: FNOBSE rather than BSEFNO.
    ''' </summary>
    Public g_SP_Proc_M2MBSEFNOSummaryAnt As String = "Proc_M2MFNOBSESummaryAnt"
    ''' <summary>
    ''' This text also ends in a space. Trimming it in one place but not another would make two
    ''' copies of the name compare unequal.
    ''' </summary>
    Public g_SP_Proc_MTMFNOSummary As String = "Proc_MTMFNOSummary "
    Public g_SP_Proc_AlvomexFNOM2MSummary As String = "Proc_AlvomexFNOM2MSummary"
    Public g_SP_M2MFnoSummaryAntDetail As String = "Proc_M2MFNOSummaryANTDetail"
    Public g_SP_Name_Proc_ClientScripWiseDetails As String = "Proc_ClientScripWiseDetails"
    Public g_SP_Name_Proc_MktWiseScripDetails As String = "Proc_MktWiseScripDetails"
    Public g_SP_Name_Proc_ClientScripHistoryWiseDetails As String = "Proc_ClientScripHistoryWiseDetails"
    Public g_SP_Name_PROC_ClientRemark As String = "PROC_ClientRemark"
    Public g_SP_Name_PROC_FundUtilization As String = "PROC_FundUtilization"
    Public g_SP_Name_PROC_clientAmountDetails As String = "PROC_clientAmountDetails"
    Public g_SP_Name_Proc_GetBulkDeal As String = "Proc_GetBulkDeal"
    Public g_SP_Proc_NetMarginTemp As String = "Proc_NetMarginTemp"
    Public g_SP_Proc_NetMarginTempRMNEW As String = "Proc_NetMarginTempRMNEW"
    Public g_SP_Name_PROC_GetScripNames As String = "PROC_GetScripNames"
    Public g_SP_Name_PROC_StockUpdate As String = "PROC_StockUpdate"
    Public g_SP_Name_Proc_AllClients As String = "Proc_AllClients"
    Public g_SP_Name_Proc_AllClientsRM As String = "Proc_AllClientsRM"
    Public g_SP_PROC_LatestSPAN As String = "PROC_LatestSPAN"
    ''' <summary>
    ''' The text puts BSEFNO after LatestSPAN, the reverse of the field name.
    ''' </summary>
    Public g_SP_PROC_BSEFNOLatestSPAN As String = "PROC_LatestSPANBSEFNO"
    Public g_SP_PROC_LatestSPANMCXSX As String = "PROC_LatestSPANMCXSX"
    Public g_SP_PROC_MarginCalculatorExpiry As String = "PROC_MarginCalculatorExpiry"
    Public g_SP_PROC_MarginCalculatorScrip As String = "PROC_MarginCalculatorScrip"
    Public g_SP_PROC_GetActualMarginCalc As String = "PROC_GetActualMarginCalc"
    Public g_SP_PROC_GetLastRate As String = "PROC_GetLastRate"
    ''' <summary>
    ''' These three field names leave out the word Actual that their texts contain.
    ''' </summary>
    Public g_SP_PROC_GetMarginCalcMCXComm As String = "PROC_GetActualMarginCalcMCXComm"
    Public g_SP_PROC_GetMarginCalcNSECurr As String = "PROC_GetActualMarginCalcNSECurr"
    Public g_SP_PROC_GetMarginCalcNCDEXComm As String = "PROC_GetActualMarginCalcNCDEXComm"
    Public g_SP_PROC_GetSPANfileName As String = "PROC_GetSPANFileName"
    Public g_SP_PROCLastTradeTime As String = "PROC_LASTTRADETIME"
    Public g_SP_PROCPercentage As String = "PROC_PERCENTAGE"
    Public g_SP_PROC_MarginShortFall As String = "PROC_MarginShortFall"
    Public g_SP_PROC_MarginShortFallReply As String = "PROC_MarginShortFallReply"
    Public g_SP_PROC_ChequeDetails As String = "PROC_ChequeDetails"
    Public g_SP_PROC_SaveChequeDetails As String = "PROC_SaveChequeDetails"
    Public g_SP_PROC_FamilyWiseMarginShortFall As String = "PROC_FamilyWiseMarginShortFall"
    Public g_SP_PROC_CombinedMarginMonitor As String = "PROC_CombinedMarginMonitor"
    Public g_SP_PROC_BranchObligationNew As String = "PROC_BranchObligationNew"
    Public g_SP_Name_proc_NetPositionAZCat As String = "Proc_NetPositionAZCat"
    Public g_SP_Name_proc_ObligationBranch As String = "Proc_ObligationBranch"
    Public g_SP_Name_Proc_GetSummaryReportNew As String = "Proc_GetSummaryReportNew"
    ''' <summary>
    ''' The text ends in NEWRm, which the field name does not show.
    ''' </summary>
    Public g_SP_Name_Proc_GetSummaryReportRM As String = "Proc_GetSummaryReportNEWRm"
    Public g_SP_Name_Proc_GetRiskyClientsNew As String = "Proc_GetRiskyClientsNew"
    Public g_SP_Name_Proc_GetRiskyClientsNewComm As String = "Proc_GetRiskyClientsNewComm"
    Public g_SP_Name_Proc_GetCustOfEntity As String = "Proc_GetCustOfEntity"
    Public g_SP_Name_Proc_GetBranchOfEntity As String = "Proc_GetBranchOfEntity"
    Public g_SP_Name_Proc_GetBanks As String = "Proc_GetBanks"
    Public g_SP_Name_Proc_GetClients4Branch As String = "Proc_GetClients4Branch"
    Public g_SP_Name_Proc_GetCompBanks As String = "Proc_GetCompBanks"
    Public g_SP_Name_Proc_GetRiskyClientsDB As String = "Proc_GetRiskyClientsDB"
    Public g_SP_Name_Proc_GetClientReportsNew As String = "Proc_GetClientReportsNew"
    Public g_SP_PROC_AllTradesData As String = "PROC_AllTradesData"
    Public g_SP_PROC_AllDealerTradesData As String = "PROC_AllDealerTradesData"
    Public g_SP_PROC_CommRMSReport As String = "PROC_CommRMSReport"
    Public g_SP_PROC_AllTradesDataUpdate As String = "PROC_AllTradesDataUpdate"
    Public g_SP_PROC_AllTradesDataUpdateNew As String = "PROC_AllTradesDataUpdateNew"
    Public g_SP_PROC_AllMCXSXTradesData As String = "PROC_AllTradesDataMCXSX"
    Public g_SP_PROC_TotalTurnOver As String = "PROC_TotalTurnOver"
    Public g_SP_PROC_TradesWithoutPANNo As String = "PROC_TradesWithoutPANNo"
    Public g_SP_PROC_MarketWidePosition As String = "PROC_MarketWidePosition"
    Public g_SP_PROC_MWPosnTradingMemberLimit As String = "PROC_MWPosnTradingMemberLimit"
    Public g_SP_PROC_MWPosnClientLimit As String = "PROC_MWPosnClientLimit"
    Public g_SP_PROC_CurrTotalTurnOver As String = "PROC_CurrTotalTurnOver"
    Public g_SP_PROC_CommTotalTurnOver As String = "PROC_CommTotalTurnOver"
    Public g_SP_PROC_AllIpstaTradesData As String = "PROC_AllTradesDataIpsta"
    Public g_SP_PROC_TradingMemberI As String = "PROC_TradingMemberI"
    Public g_SP_PROC_TradingMemberII As String = "PROC_TradingMemberII"
    Public g_SP_PROC_TradingMemberIII As String = "PROC_TradingMemberIII"
    Public g_SP_PROC_RCMTradesData As String = "PROC_RCMTradesData"
    Public g_SP_PROC_NSESXRCMTradesData As String = "PROC_NSESXRCMTradesData"
    Public g_SP_PROC_MCXSXRCMTradesData As String = "PROC_MCXSXRCMTradesData"
    Public g_SP_PROC_MCXRCMTradesData As String = "PROC_MCXRCMTradesData"
    Public g_SP_PROC_NCDEXRCMTradesData As String = "PROC_NCDEXRCMTradesData"
    Public g_SP_Proc_LongShort As String = "Proc_LongShort"
    Public g_SP_Proc_LongShortMCXSX As String = "Proc_LongShortMCXSX"
    Public g_SP_Proc_LongShortScrip As String = "Proc_LongShortScrip"
    Public g_SP_Proc_LongShortScripMCXSX As String = "Proc_LongShortScripMCXSX"
    Public g_SP_Proc_OurMktPosition As String = "Proc_OurMktPosition"
    Public g_SP_Proc_OurMktPositionMCXSX As String = "Proc_OurMktPositionMCXSX"
    ''' <summary>
    ''' The text's prefix is PROC_ while the field says Proc_, here and on the next line. Whether
    ''' the server treats letter case as significant in object names depends on its collation, so
    ''' the exact text should be kept as written.
    ''' </summary>
    Public g_SP_Proc_OurMktPositionComm As String = "PROC_OurMktPositionComm"
    Public g_SP_Proc_OurMktPositionUCX As String = "PROC_OurMktPositionUCX"
    Public g_SP_PROC_TerminalClientSummary As String = "PROC_TerminalClientSummary"
    Public g_SP_PROC_TerminalClientSummaryMCXSX As String = "PROC_TerminalClientSummaryMCXSX"
    Public g_SP_Proc_Stake As String = "PROC_Stake"
    Public g_SP_PROC_CrossTrades As String = "PROC_CrossTrades"
    Public g_SP_PROC_CommCrossTrades As String = "PROC_CommCrossTrades"
    Public g_SP_PROC_CurrCrossTrades As String = "PROC_CurrCrossTrades"
    Public g_SP_Proc_ProfitLoss As String = "Proc_ProfitLoss"
    Public g_SP_PROC_BranchWiseSummary As String = "PROC_BranchWiseSummary"
    Public g_SP_PROC_BranchWiseSummaryMCXSX As String = "PROC_BranchWiseSummaryMCXSX"
    Public g_SP_PROC_BranchWiseSummaryDetail As String = "PROC_BranchWiseSummaryDetail"
    Public g_SP_PROC_BranchWiseSummaryDetailMCXSX As String = "PROC_BranchWiseSummaryDetailMCXSX"
    Public g_SP_PROC_BrWiseFNOM2MSummary As String = "PROC_BrWiseFNOM2MSummary"
    Public g_SP_PROC_BrWiseFNOM2MSummaryDetails As String = "PROC_BrWiseFNOM2MSummaryDetails"
    Public g_SP_PROC_ScripWiseopenInterest As String = "PROC_ScripWiseopenInterest"
    Public g_SP_PROC_ScripWiseopenInterestDetails As String = "PROC_ScripWiseopenInterestDetails"
    Public g_SP_PROC_ElmeVex_CashFNOMarginCoverReport As String = "PROC_ElmeVex_CashFNOMarginCoverReport"
    Public g_SP_PROC_ElmeVexRisk As String = "PROC_ElmeVexRisk"
    Public g_SP_PROC_ElmeVexRiskDetails As String = "PROC_ElmeVexRiskDetails"
    Public g_SP_PROC_ClientExchSummary As String = "PROC_ClientExchSummary"
    Public g_SP_PROC_ClientExchSummaryDetails As String = "PROC_ClientExchSummaryDetails"
    Public g_SP_PROC_DeliveryIntraday As String = "PROC_DeliveryIntraday"
    Public g_SP_PROC_JMCLScripWiseEquityReport As String = "PROC_JMCLScripWiseEquityReport"
    Public g_SP_PROC_JMMarginReportI As String = "PROC_JMMarginReport"
    Public g_SP_PROC_StressPoint As String = "PROC_StressPoint"
    Public g_SP_PROC_GlobeUserIdwiseTO As String = "PROC_GlobeUserIdwiseTO"
    Public g_SP_PROC_GlobeMaxMgnUtilization As String = "PROC_GlobeMaxMgnUtilization"
    Public g_SP_PROC_JMCashReport As String = "PROC_JMCashReport"
    ''' <summary>
    ''' Field name and text differ; the text is PROC_ALLSegmentSummaryReport.
    ''' </summary>
    Public g_SP_PROC_JMAllSegSummReport As String = "PROC_ALLSegmentSummaryReport"
    Public g_SP_PROC_GetClientBOSegment As String = "PROC_GetClientBOSegment"
    Public g_SP_PROC_ClientBackOFFICEDetails As String = "PROC_ClientBackOFFICEDetails"
    Public g_SP_PROC_CommodityClientBackOFFICEDetails As String = "PROC_CommodityClientBackOFFICEDetails"
    Public g_SP_PROC_NDFCClientBackOFFICEDetails As String = "PROC_NDFCClientBackOFFICEDetails"
    Public g_SP_PROC_GetBSEGroupNames As String = "PROC_GetBSEGroupNames"
    Public g_SP_PROC_BSEGroupWiseCashQty As String = "PROC_BSEGroupWiseCashQty"
    Public g_SP_PROC_EVNOBEX_CommodityCombined As String = "PROC_EVNOBEX_CommodityCombined"
    Public g_SP_PROC_BSEGroupWiseCashQtyDetails As String = "PROC_BSEGroupWiseCashQtyDetails"
    Public g_SP_Proc_ShowLedgerHistory As String = "Proc_ShowLedgerHistory"
    Public g_SP_Proc_GetClientPosnHistoryDate As String = "Proc_GetClientPosnHistoryDate"
    Public g_SP_Proc_ShowClientPositionHISTORY As String = "Proc_ShowClientPositionHISTORY"
    Public g_SP_Proc_GetMCXClientPosnHistoryDate As String = "Proc_GetMCXClientPosnHistoryDate"
    Public g_SP_Proc_GetNCDEXClientPosnHistoryDate As String = "Proc_GetNCDEXClientPosnHistoryDate"
    Public g_SP_Proc_ShowMCXClientPositionHISTORY As String = "Proc_ShowMCXClientPositionHISTORY"
    Public g_SP_Proc_ShowNCDEXClientPositionHISTORY As String = "Proc_ShowNCDEXClientPositionHISTORY"
    Public g_SP_Proc_GetLedgerBalHistoryDate As String = "Proc_GetLedgerBalHistoryDate"
    Public g_SP_Proc_ShowBranchWiseLedgerHistory As String = "Proc_ShowBranchWiseLedgerHistory"
    Public g_SP_Proc_ShowLedgerBranchHistory As String = "Proc_ShowLedgerBranchHistory"
    Public g_SP_Proc_ArbitrageReportVI As String = "Proc_ArbitrageReportVI"
    Public g_SP_Proc_ArbitrageReportIX As String = "Proc_ArbitrageReportIX"
    Public g_SP_Proc_ArbitrageReportVII As String = "Proc_ArbitrageReportVII"
    Public g_SP_Proc_ArbitrageReportVIII As String = "Proc_ArbitrageReportVIII"
    Public g_SP_Proc_MappedEntityID As String = "Proc_MappedEntityID"
    Public g_SP_Proc_CorpusData As String = "Proc_CorpusData"
    Public g_SP_Proc_TotalSecurities As String = "Proc_TotalSecurities"
    Public g_SP_Proc_GetRemarks As String = "Proc_GetRemarks"
    Public g_SP_Proc_OpenInterest As String = "Proc_OpenInterest"
    Public g_SP_PROC_CirCuit As String = "PROC_CirCuit"
    Public g_SP_PROC_CirCuitObservationII As String = "PROC_CirCuitObservationII"
    Public g_SP_PROC_CirCuitObservationIIDetails As String = "PROC_CirCuitObservationIIDetails"
    Public g_SP_PROC_OpenInterestAnalysis As String = "PROC_OpenInterestAnalysis"
    Public g_SP_PROC_MarketTurnOver As String = "PROC_MarketTurnOver"
    Public g_SP_PROC_DerivativesTrends As String = "PROC_DerivativesTrends"
    Public g_SP_PROC_UnusualVolumeStocks As String = "PROC_UnusualVolumeStocks"
    Public g_SP_PROC_StockTrends As String = "PROC_StockTrends"
    Public g_SP_PROC_StocksHighLow As String = "PROC_StocksHighLow"
    Public g_sp_PROC_CircuitFilterSummary As String = "PROC_CircuitFilterSummary"
    Public g_sp_PROC_MarketGainersLosers As String = "PROC_MarketGainersLosers"
    Public g_sp_PROC_InvestorCategorywiseTurnover As String = "PROC_InvestorCategorywiseTurnover"
    Public g_sp_PROC_TradingHighlights As String = "PROC_TradingHighlights"
    Public g_sp_PROC_MarketBulkDeals As String = "PROC_MarketBulkDeals"
    Public g_sp_PROC_MarketBlockDeals As String = "PROC_MarketBlockDeals"
    Public g_sp_PROC_LiveMarketBulkDeals As String = "PROC_LiveMarketBulkDeals"
    Public g_sp_PROC_MCXNSESummary As String = "PROC_MCXNSESummary"
    ''' <summary>
    ''' This text equals the value of g_SP_Proc_CurrCombinedClPosition further down and does not
    ''' match this field's own name. Neither field refers to the other, so a change to that name has
    ''' to be made in both.
    ''' </summary>
    Public g_sp_PROC_MCXNSESummaryDetails As String = "Proc_CurrCombinedClPosition"
    Public g_SP_Proc_ALM_FNOReport As String = "Proc_ALM_FNOReport"
    Public g_SP_Proc_ALM_M2MReport As String = "Proc_ALM_M2M"
    Public g_SP_Proc_ALM_M2MSummary As String = "Proc_ALM_M2MSummary"
    Public g_SP_PROC_ALM_BODMargin As String = "PROC_ALM_BODMargin"
    Public g_SP_PROC_ALM_CASHFNO As String = "PROC_ALM_CASHFNO"
    Public g_SP_PROC_ALM_Consolidate As String = "PROC_ALM_Consolidate"
    Public g_SP_PROC_ALM_FNOShortage As String = "PROC_ALM_FNOShortage"
    Public g_SP_PROC_AutoSaveTime As String = "PROC_AutoSaveTime"
    Public g_SP_PROC_Consortium_Consolidate As String = "PROC_Consortium_Consolidate"
    Public g_SP_Proc_Consortium_MarginReport As String = "Proc_Consortium_MarginReport"
    Public g_SP_PROC_Consortium_DetailReport As String = "PROC_Consortium_DetailReport"
    Public g_SP_PROC_Consortium_CashSummary As String = "PROC_Consortium_CashSummary"
    Public g_SP_PROC_ApprovedUnapprovedReport As String = "PROC_ApprovedUnapprovedReport"
    Public g_SP_PROC_ApprovedUnapprovedposn As String = "PROC_ApprovedUnapprovedposn"
    Public g_SP_Proc_CombinedConsolidate As String = "Proc_CombinedConsolidate"
    Public g_SP_Proc_MINEZO_ShortMargin As String = "Proc_MINEZO_ShortMargin"
    Public g_SP_PROC_MINEZO_M2MSummaryReport As String = "PROC_MINEZO_M2MSummaryReport"
    Public g_SP_PROC_MINEZO_RMSSnapshot As String = "PROC_MINEZO_RMSSnapshot"
    Public g_SP_PROC_CommRMSSnapshot As String = "PROC_CommRMSSnapshot"
    Public g_SP_PROC_FistData As String = "PROC_FistData"
    Public g_SP_PROC_FistDataDateWise As String = "PROC_FistDataDateWise"
    Public g_SP_Proc_Shi_SummaryReport As String = "Proc_Shi_SummaryReport"
    Public g_SP_Proc_Dorlalix_Summary As String = "Proc_Dorlalix_Summary"
    Public g_SP_PROC_Dorlalix_FNOM2MSummary As String = "PROC_Dorlalix_FNOM2MSummary"
    Public g_SP_PROC_KYN_FNOM2MSummary As String = "PROC_KYN_FNOM2MSummary"
    Public g_SP_PROC_Dorlalix_CombinedReport As String = "PROC_Dorlalix_CombinedReport"
    Public g_SP_PROC_Dorlalix_CombinedReportII As String = "PROC_Dorlalix_CombinedReportIItestingt"
    Public g_SP_PROC_Dorlalix_CombinedReportIInew As String = "PROC_Dorlalix_CombinedReportIInew"
    Public g_SP_Proc_ALLClientSMS As String = "Proc_ALLClientSMS"
    Public g_SP_PROC_Dorlalix_CommodityCombinedM2M As String = "PROC_Dorlalix_CommodityCombinedM2M"
    Public g_SP_Proc_OpeningBellSummary As String = "Proc_OpeningBellSummary"
    Public g_SP_Proc_RealTimeRiskReport As String = "Proc_RealTimeRiskReport"
    Public g_SP_PROC_Globe_M2MReport As String = "PROC_Globe_M2MReport"
    Public g_SP_PROC_Globe_TMReport As String = "PROC_Globe_TMReport"
    Public g_SP_PROC_Globe_CombinedSummary As String = "PROC_Globe_CombinedSummary"
    Public g_SP_PROC_Globe_ExchangeWiseMargin As String = "PROC_Globe_ExchangeWiseMargin"
    Public g_SP_PROC_Globe_SmsReport As String = "PROC_Globe_SmsReport"
    Public g_SP_PROC_Globe_DebitCheck As String = "PROC_Globe_DebitCheck"
    Public g_SP_PROC_Globe_ClWiseObligation As String = "PROC_Globe_ClWiseObligation"
    Public g_SP_PROC_Globe_ClLedgerSummary As String = "PROC_Globe_ClLedgerSummary"
    Public g_SP_PROC_Globe_StockPayoutReport As String = "PROC_Globe_StockPayoutReport"
    Public g_SP_PROC_Globe_CurrencyM2MSummary As String = "PROC_Globe_CurrencyM2MSummary"
    Public g_SP_PROC_INDUS_Summary As String = "PROC_INDUS_Summary"
    Public g_SP_PROC_ElmeVex_MarginData As String = "PROC_ElmeVex_MarginData"
    Public g_SP_PROC_TurnOver As String = "PROC_TurnOver"
    Public g_SP_PROC_TurnOverMCXSX As String = "PROC_TurnOverMCXSX"
    Public g_SP_Proc_ScripSummary As String = "Proc_ScripSummary"
    ''' <summary>
    ''' The prefix case of the text (PROC_) differs from the field (Proc_) here and on the next
    ''' line.
    ''' </summary>
    Public g_SP_Proc_GroupWiseTOver As String = "PROC_GroupWiseTOver"
    Public g_SP_Proc_GroupWiseTOverMCXSX As String = "PROC_GroupWiseTOverMCXSX"
    Public g_SP_Proc_BranchWiseTOver As String = "PROC_BranchWiseTOver"
    Public g_SP_PROC_IntScripWiseQty As String = "PROC_IntScripWiseQty"
    Public g_SP_PROC_IntScripWiseQtyMCXSX As String = "PROC_IntScripWiseQtyMCXSX"
    Public g_SP_PROC_IntScripWiseQtyNSEBSE As String = "PROC_IntScripWiseQtyNSEBSE"
    ''' <summary>
    ''' This field and the next hold identical text. A change meant only for the MCXSX field has to
    ''' replace that field's text; the other field keeps its own copy.
    ''' </summary>
    Public g_SP_PROC_ScripDetails As String = "Proc_ScripDetails"
    Public g_SP_PROC_ScripDetailsMCXSX As String = "Proc_ScripDetails"
    Public g_SP_PROC_ScripAnalysis As String = "PROC_ScripAnalysis"
    ''' <summary>
    ''' Same situation as the pair above: this field and the next hold identical text.
    ''' </summary>
    Public g_SP_PROC_ScripDetailsNSEBSE As String = "Proc_ScripDetailsNSEBSE"
    Public g_SP_PROC_ScripDetailsNSEBSEMCXSX As String = "Proc_ScripDetailsNSEBSE"
    Public g_SP_PROC_DerivativeScripMktPosn As String = "PROC_DerivativeScripMktPosn"
    Public g_SP_PROC_DerivativeScripMktPosnDetails As String = "PROC_DerivativeScripMktPosnDetails"
    Public g_SP_Proc_evnobex_FnoReport As String = "Proc_evnobex_FnoReport"
    Public g_SP_Proc_evnobex_CashReport As String = "Proc_evnobex_CashReport"
    Public g_SP_Proc_evnobex_CombinedReport As String = "Proc_evnobex_CombinedReport"
    Public g_SP_PROC_EVNOBEX_MCXReport As String = "PROC_EVNOBEX_MCXReport"
    Public g_SP_PROC_Ven_MarginShortfall As String = "PROC_Ven_MarginShortfall"
    Public g_SP_Proc_MarginShortfallNew As String = "Proc_MarginShortfallNew"
    Public g_SP_PROC_EVNOBEX_NCDEXReport As String = "PROC_EVNOBEX_NCDEXReport"
    Public g_SP_Proc_SurveillanceData As String = "Proc_SurveillanceData"
    Public g_SP_Proc_FinancialObligation As String = "Proc_FinancialObligation"
    Public g_SP_Proc_SecurityObligation As String = "Proc_SecurityObligation"
    Public g_SP_Proc_NBFCRiskReport As String = "Proc_NBFCRiskReport"
    Public g_SP_PROC_VenBillDetails As String = "Proc_VenBillDetails"
    Public g_SP_Proc_EVNOBEXPosnDetails As String = "Proc_EVNOBEXPosnDetails"
    Public g_SP_Proc_AgriNonAgriRiskReport As String = "Proc_AgriNonAgriRiskReport"
    Public g_SP_PROC_MgnMonitorClient As String = "PROC_MgnMonitorClient"
    Public g_SP_Proc_GalvetroReport As String = "Proc_GalvetroReport"
    Public g_SP_Proc_TradedBanComm As String = "Proc_TradedBanComm"
    Public g_SP_Proc_GalvetroDealerwiseReport As String = "Proc_GalvetroDealerwiseReport"
    Public g_SP_Proc_OptionMTMReport As String = "Proc_OptionMTMReport"
    Public g_SP_Proc_EVNOBEXTradedClientDetails As String = "Proc_EVNOBEXTradedClientDetails"
    Public g_SP_Proc_EVNOBEXDealerMaster As String = "Proc_EVNOBEXDealerMaster"
    Public g_SP_Proc_EVNOBEXSalesPersonMaster As String = "Proc_EVNOBEXSalesPersonMaster"
    Public g_SP_Proc_AllSegBranchWiseTO As String = "Proc_AllSegBranchWiseTO"
    Public g_SP_Proc_BPTRMSReport As String = "Proc_BPTRMSReport"
    ''' <summary>
    ''' The text is an abbreviated, all-upper-case form that does not match the field name.
    ''' </summary>
    Public g_SP_PROC_CurrencyCombinedReport As String = "PROC_CURRENCYCOMBINEDREP"
    Public g_SP_PROC_CustomerTrades As String = "PROC_CustomerTrades"
    Public g_SP_PROC_CustomerTradesMCXSX As String = "PROC_CustomerTradesMCXSX"
    Public g_SP_Proc_ScripWiseFNOQty As String = "Proc_ScripWiseFNOQty"
    Public g_SP_Proc_ScripWiseFNOQtyMCXSX As String = "Proc_ScripWiseFNOQtyMCXSX"
    Public g_SP_Proc_OptionPremium As String = "Proc_OptionPremium"
    Public g_SP_PROC_CashCollateralReport As String = "PROC_CashCollateralReport"
    Public g_SP_PROC_CashCollateralDetails As String = "PROC_CashCollateralDetails"
    ''' <summary>
    ''' The text is PROC_CASHHOLDINGDETAIL, singular and in upper case, unlike the field name.
    ''' </summary>
    Public g_SP_PROC_CashHoldingDetails As String = "PROC_CASHHOLDINGDETAIL"
    Public g_SP_PROC_FNOCollateralReport As String = "PROC_FNOCollateralReport"
    Public g_SP_PROC_AllSegmentClientPosn As String = "PROC_AllSegmentClientPosn"
    Public g_SP_Proc_InTheMoneyOutTheMoney As String = "Proc_InTheMoneyOutTheMoney"
    Public g_SP_PROC_OptionITMOTM As String = "PROC_OptionITMOTM"
    ''' <summary>
    ''' The text spells out Position where the field says Posn.
    ''' </summary>
    Public g_SP_Proc_ArbitrageCashFNOPosn As String = "Proc_ArbitrageCashFNOPosition"
    Public g_SP_Proc_ArbitrageReportI As String = "Proc_ArbitrageReportI"
    Public g_SP_Proc_ArbitrageReportISecWise As String = "Proc_ArbitrageReportISecWise"
    Public g_SP_Proc_ArbitrageReportIDetails As String = "Proc_ArbitrageReportIDetails"
    Public g_SP_Proc_ArbitrageReportISecWiseDetails As String = "Proc_ArbitrageReportISecWiseDetails"
    Public g_SP_PROC_ArbitrageReport2 As String = "PROC_ArbitrageReport2"
    Public g_SP_Proc_Globe_Basic As String = "Proc_Globe_Basic"
    Public g_SP_Proc_ArbitrageCurr3 As String = "Proc_ArbitrageCurr3"
    Public g_SP_Proc_GrpWise_Globe_Basic As String = "Proc_GRPWise_Globe_Basic"
    Public g_SP_Proc_Globe_Summary As String = "Proc_Globe_Summary"
    Public g_SP_Proc_ArbitrageCurr3Details As String = "Proc_ArbitrageCurr3Details"
    Public g_SP_Proc_GrpWiseGlobe_Summary As String = "Proc_GRPWise_Globe_Summary"
    Public g_SP_Proc_ArbitrageAllSegmentPosition As String = "Proc_ArbitrageAllSegmentPosition"
    Public g_SP_PROC_DealerWiseTradeDetails As String = "PROC_DealerWiseTradeDetails"
    Public g_SP_PROC_DealerWiseAvgTradeDetails As String = "PROC_DealerWiseAvgTradeDetails"
    Public g_SP_PROC_DealerWiseNetPositionReport As String = "PROC_DealerWiseNetPositionReport"
    Public g_SP_PROC_DealerWiseTurnOver As String = "PROC_DealerWiseTurnOver"
    Public g_SP_Proc_ClientIntradayTerminal As String = "Proc_ClientIntradayTerminal"
    Public g_SP_Proc_TerminalWiseSummary As String = "Proc_TerminalWiseSummary"
    Public g_SP_Proc_FamilyCdWiseClientIntposition As String = "Proc_FamilyCdWiseClientIntposition"
    Public g_SP_Proc_FamilyCdWiseClientposition As String = "Proc_FamilyCdWiseClientposition"
    Public g_SP_Proc_Illiquidscrips As String = "Proc_Illiquidscrips"
    Public g_SP_Proc_IlliquidscripsMCXSX As String = "Proc_IlliquidscripsMCXSX"
    Public g_SP_Proc_IlliquidscripsTrades As String = "Proc_IlliquidscripsTrades"
    Public g_SP_Proc_Illiquidscripsummary As String = "Proc_Illiquidscripsummary"
    Public g_SP_PROC_IlliquidScripSummaryDetails As String = "PROC_IlliquidScripSummaryDetails"
    Public g_SP_PROC_UpdateRemarks As String = "PROC_UpdateRemarks"
    Public g_SP_PROC_BillDetails As String = "Proc_BillDetails"
    Public g_SP_Proc_Banscrips As String = "Proc_Banscrips"
    Public g_SP_Proc_BanscripsMCXSX As String = "Proc_BanscripsMCXSX"
    Public g_SP_Proc_BanscripsTrades As String = "Proc_BanscripsTrades"
    Public g_SP_Proc_BanscripsTradesMCXSX As String = "Proc_BanscripsTradesMCXSX"
    Public g_SP_PROC_Banscripsummary As String = "PROC_Banscripsummary"
    Public g_SP_PROC_BanscripProsummary As String = "PROC_BanscripProsummary"
    Public g_SP_PROC_BanscripsummaryMCXSX As String = "PROC_BanscripsummaryMCXSX"
    Public g_SP_PROC_BanCommsummary As String = "PROC_BanCommsummary"
    Public g_SP_Proc_CUClientPosnBod As String = "Proc_CUClientPosnBod"
    Public g_SP_Proc_CUTerminalWiseSummary As String = "Proc_CUTerminalWiseSummary"
    Public g_SP_Proc_CUNSECurrSummary As String = "Proc_CUNSECurrSummary"
    Public g_SP_Proc_CUClWiseCurrTrades As String = "Proc_CUClWiseCurrTrades"
    Public g_SP_Proc_CUNSECurrM2MSummary As String = "Proc_CUNSECurrM2MSummary"
    Public g_SP_Proc_CUMCXCurrM2MSummary As String = "Proc_CUMCXCurrM2MSummary"
    Public g_SP_PROC_CurrencyM2MReport As String = "PROC_CurrencyM2MReport"
    Public g_SP_PROC_CurrencyLatestSPAN As String = "PROC_CurrencyLatestSPAN"
    Public g_SP_PROC_CON_CurrencyMarginReport As String = "PROC_CON_CurrencyMarginReport"
    Public g_SP_Proc_CurrCombinedClPosition As String = "Proc_CurrCombinedClPosition"
    Public g_SP_PROC_NSECurrencyLatestSpan As String = "PROC_NSECurrencyLatestSpan"
    ''' <summary>
    ''' The text spells out Family where the field says Fam. Later fields with the Fam prefix follow
    ''' the same pattern.
    ''' </summary>
    Public g_SP_Proc_FamNseCUClientPosnBod As String = "Proc_FamilyCUClientPosnBod"
    Public g_SP_Proc_BSESXClientPosnBod As String = "Proc_BSESXClientPosnBod"
    Public g_SP_Proc_BSESXClWiseTrades As String = "Proc_BSESXClWiseTrades"
    Public g_SP_PROC_BSECurrencyLatestSpan As String = "PROC_BSECurrencyLatestSpan"
    Public g_SP_Proc_BSESXTerminalSummary As String = "Proc_BSESXTerminalSummary"
    Public g_SP_PROC_Globe_CurrencyTMReport As String = "PROC_Globe_CurrencyTMReport"
    Public g_SP_Proc_MCXClientPosnBod As String = "Proc_MCXClientPosnBod"
    Public g_SP_Proc_AllSegmentCombined As String = "Proc_AllSegmentCombined"
    Public g_SP_Proc_MCXTerminalWiseSummary As String = "Proc_MCXTerminalWiseSummary"
    Public g_SP_Proc_MCXSummary As String = "Proc_MCXSummary"
    Public g_SP_Proc_MCXClWiseTrades As String = "Proc_MCXClWiseTrades"
    Public g_SP_Proc_MCXNCDEXClientPosnBod As String = "Proc_MCXNCDEXClientPosnBod"
    Public g_SP_Proc_NseBseCommSummary As String = "Proc_NseBseCommSummary"
    Public g_SP_Proc_NseBseClientPosnBod As String = "Proc_NseBseClientPosnBod"
    Public g_SP_Proc_MCXNCDEXCrossClientPosnBod As String = "Proc_MCXNCDEXCrossClientPosnBod"
    Public g_SP_PROC_Globe_CommodityM2MReport As String = "PROC_Globe_CommodityM2MReport"
    Public g_SP_PROC_MCXLatestSPAN As String = "PROC_MCXLatestSPAN"
    Public g_SP_PROC_UCXLatestSPAN As String = "PROC_UCXLatestSPAN"
    Public g_SP_PROC_MCXMarginShortFall As String = "PROC_MCXMarginShortFall"
    Public g_SP_PROC_MCXCURRENCYLatestSPAN As String = "Proc_MCXCurrencyLatestSpan"
    Public g_SP_Proc_FamMCXClientPosnBod As String = "Proc_FamilyMCXClientPosnBod"
    Public g_SP_Proc_DGCXClientPosnBod As String = "Proc_DGCXClientPosnBod"
    Public g_SP_Proc_BanCommTrades As String = "Proc_BanCommTrades"
    Public g_SP_Proc_UCXClientPosnBod As String = "Proc_UCXClientPosnBod"
    Public g_SP_Proc_MCXBRClientPosnBod As String = "Proc_MCXBRClientPosnBod"
    Public g_SP_Proc_IpstaSummary As String = "Proc_IpstaSummary"
    Public g_SP_Proc_IpstaClWiseTrades As String = "Proc_IpstaClWiseTrades"
    Public g_SP_PROC_CommodityScripWiseQty As String = "PROC_CommodityScripWiseQty"
    Public g_SP_PROC_CurrencyScripWiseQty As String = "PROC_CurrencyScripWiseQty"
    Public g_SP_PROC_CommodityScripWiseQtyDetails As String = "PROC_CommodityScripWiseQtyDetails"
    Public g_SP_PROC_CurrencyScripWiseQtyDetails As String = "PROC_CurrencyScripWiseQtyDetails"
    Public g_SP_PROC_ElmeVex_CommoditySummary As String = "PROC_ElmeVex_CommoditySummary"
    Public g_SP_PROC_AllCommoditySummary As String = "PROC_All_CommoditySummary"
    Public g_SP_PROC_ElmeVex_CommoditySummaryII As String = "PROC_ElmeVex_CommoditySummaryII"
    Public g_SP_Proc_KNAMCXSummary As String = "Proc_KNAMCXSummary"
    Public g_SP_PROC_MINEZO_CommodityMarginReport As String = "PROC_MINEZO_CommodityMarginReport"
    Public g_SP_PROC_CON_CommodityMarginSummary As String = "PROC_CON_CommodityMarginSummary"
    Public g_SP_PROC_SRE_CommodityMarginSummaryII As String = "PROC_SRE_CommodityMarginSummaryII"
    Public g_SP_PROC_SRE_CommodityMarginSummaryIIDetails As String = "PROC_SRE_CommodityMarginSummaryIIDetails"
    Public g_SP_PROC_Globe_CommodityTMReport As String = "PROC_Globe_CommodityTMReport"
    Public g_SP_Proc_NCDEXClientPosnBod As String = "Proc_NCDEXClientPosnBod"
    Public g_SP_PROC_NCDEXTerminalWiseSummary As String = "PROC_NCDEXTerminalWiseSummary"
    Public g_SP_Proc_NCDEXSummary As String = "Proc_NCDEXSummary"
    Public g_SP_Proc_NCDEXClWiseTrades As String = "Proc_NCDEXClWiseTrades"
    ''' <summary>
    ''' The field name reads UCXlWiseTrades while the text reads UCXClWiseTrades, so the two
    ''' spellings do not match in a search.
    ''' </summary>
    Public g_SP_Proc_UCXlWiseTrades As String = "Proc_UCXClWiseTrades"
    Public g_SP_PROC_NCDEXDELIVERYLIST As String = "PROC_NCDEXDELIVERYLIST"
    Public g_SP_PROC_NCDEXLatestSPAN As String = "PROC_NCDEXLatestSPAN"
    Public g_SP_PROC_NCDEXMarginShortFall As String = "PROC_NCDEXMarginShortFall"
    Public g_SP_Proc_FamNCDEXClientPosnBod As String = "Proc_FamilyNCDEXClientPosnBod"
    Public g_SP_Proc_ICEXClientPosnBod As String = "Proc_ICEXClientPosnBod"
    Public g_SP_Proc_ICEXClWiseTrades As String = "Proc_ICEXClWiseTrades"
    Public g_SP_PROC_ICEXTerminalWiseSummary As String = "PROC_ICEXTerminalWiseSummary"
    Public g_SP_Proc_ICEXSummary As String = "Proc_ICEXSummary"
    Public g_SP_PROC_ICEXLatestSPAN As String = "PROC_ICEXLatestSPAN"
    Public g_SP_Proc_ACEClientPosnBod As String = "Proc_ACEClientPosnBod"
    Public g_SP_Proc_ACEClWiseTrades As String = "Proc_ACEClWiseTrades"
    Public g_SP_PROC_ACETerminalWiseSummary As String = "PROC_ACETerminalWiseSummary"
    Public g_SP_PROC_UCXTerminalWiseSummary As String = "PROC_UCXTerminalWiseSummary"
    Public g_SP_Proc_ACESummary As String = "Proc_ACESummary"
    Public g_SP_Proc_UCXSummary As String = "Proc_UCXSummary"
    Public g_SP_PROC_ACELatestSPAN As String = "PROC_ACELatestSPAN"
    ''' <summary>
    ''' The field prefix is PROC_ but the text prefix is Proc_; nearby fields mix letter cases in
    ''' the same way.
    ''' </summary>
    Public g_SP_PROC_SPOTClientPosnBod As String = "Proc_SPOTClientPosnBod"
    Public g_SP_Proc_SPOTClWiseTrades As String = "Proc_SPOTClWiseTrades"
    Public g_SP_PROC_SPOTTerminalWiseSummary As String = "PROC_SPOTTerminalWiseSummary"
    Public g_SP_Proc_SPOTSummary As String = "PROC_SPOTSummary"
    Public g_SP_PROC_SPOTLatestSPAN As String = "PROC_SPOTLatestSPAN"
    Public g_SP_PROC_NCMBClientPosnBod As String = "Proc_NCMBClientPosnBod"
    Public g_SP_Proc_MCXCurrencyClientPosnBod As String = "Proc_MCXCurrencyClientPosnBod"
    Public g_SP_Proc_MCXCurrencyTrades As String = "Proc_MCXCurrencyTrades"
    Public g_SP_PROC_MCXCurrencyTerminalSummary As String = "PROC_MCXCurrencyTerminalSummary"
    Public g_SP_Proc_MCXCurrencySummary As String = "Proc_MCXCurrencySummary"
    Public g_SP_Proc_FamMCXCurrencyClientPosnBod As String = "Proc_FamilyMCXCurrencyClientPosnBod"
    Public g_SP_Proc_CLCommIntradayCombined As String = "Proc_CLCommIntradayCombined"
    Public g_SP_Proc_DealerWiseIntradayCombined As String = "Proc_DealerWiseIntradayCombined"
    Public g_SP_Proc_TerminalWiseIntradayCombined As String = "Proc_TerminalWiseIntradayCombined"
    Public g_SP_Proc_CommArbriTage3 As String = "Proc_CommArbriTage3"
    Public g_SP_Proc_CommArbitage3Details As String = "Proc_CommArbitage3Details"
    Public g_SP_Proc_CommArbritageI As String = "Proc_CommArbritageI"
    ''' <summary>
    ''' The text starts with a mixed-case PRoc_ prefix and spells Arbritage where the field spells
    ''' Arbitage. The next field also uses PRoc_.
    ''' </summary>
    Public g_SP_Proc_CommArbitageIDetails As String = "PRoc_CommArbritageIDetails"
    Public g_SP_PRoc_CurrArbritageIDetails As String = "PRoc_CurrArbritageIDetails"
    Public g_SP_Proc_CurrArbritageI As String = "Proc_CurrArbritageI"
    Public g_SP_PROC_CommBranchWiseSummary As String = "PROC_CommBranchWiseSummary"
    Public g_SP_PROC_CurrBranchWiseSummary As String = "PROC_CurrBranchWiseSummary"
    Public g_SP_PROC_CommBranchWiseSummaryDetail As String = "PROC_CommBranchWiseSummaryDetail"
    Public g_SP_PROC_CurrBranchWiseSummaryDetail As String = "PROC_CurrBranchWiseSummaryDetail"
    Public g_SP_Proc_CommodityClientWisePosnLimit As String = "Proc_CommodityClientWisePosnLimit"
    Public g_SP_Proc_CommodityContractWisePosnLimit As String = "Proc_CommodityContractWisePosnLimit"
    Public g_SP_Proc_CommodityMemberWisePosnLimit As String = "Proc_CommodityMemberWisePosnLimit"
    Public g_SP_Proc_CurrencyClientWisePosnLimit As String = "Proc_CurrencyClientWisePosnLimit"
    Public g_SP_Proc_CurrencyContractWisePosnLimit As String = "Proc_CurrencyContractWisePosnLimit"
    Public g_SP_Proc_PELVODOR_EQRMSReport As String = "Proc_PELVODOR_EQRMSReport"
    Public g_SP_Proc_CurrencyMemberWisePosnLimit As String = "Proc_CurrencyMemberWisePosnLimit"
    ''' <summary>
    ''' Held as a Double, unlike the string fields around it. Arithmetic that mixes it with Decimal
    ''' values gives a Double result, and storing that result in a Decimal needs CDec when Option
    ''' Strict is on. It is public and writable, so a change made anywhere applies to every reader.
    ''' </summary>
    Public g_PercentUtilisation As Double = 0.8
    Public g_SP_Name_Proc_AddHOKitDispatched As String = "Proc_AddHOKitDispatched"
    ''' <summary>
    ''' The text here equals the value of g_SP_Name_Proc_GetRcvdKits below; the two fields are
    ''' independent copies of one name.
    ''' </summary>
    Public g_SP_Name_Proc_GetReceivedKits As String = "Proc_GetReceivedKits"
    Public g_SP_Name_Proc_UpdateReceivedKits As String = "Proc_UpdateReceivedKits"
    Public g_SP_Name_Proc_InsertNewKIt As String = "Proc_NewKit"
    Public g_SP_Name_Proc_InsertKitHolder As String = "Proc_InsertKitHolderData"
    Public g_SP_Name_Proc_GetMaxKitNo As String = "Proc_GetMaxKitNo"
    ''' <summary>
    ''' This is the only text in the run without a Proc_ prefix in any letter case.
    ''' </summary>
    Public g_SP_Name_Proc_ApproveKitNo As String = "ApprovedKitNo"
    Public g_SP_Name_Proc_KitStatus As String = "Proc_KitStatus"
    ''' <summary>
    ''' Same text as g_SP_Name_Proc_GetReceivedKits above.
    ''' </summary>
    Public g_SP_Name_Proc_GetRcvdKits As String = "Proc_GetReceivedKits"
    Public g_SP_Name_Proc_EquityKitReq As String = "Proc_RequestEquityKits"
    Public g_SP_Name_Proc_NewKitReq As String = "Proc_BranchRequestKits"
    Public g_SP_Name_Proc_CommodityKitReq As String = "Proc_RequestCommodityKits"
    Public g_SP_Name_Proc_DpKitReq As String = "Proc_RequestDematKits"
    Public g_SP_Name_Proc_UpdateKIt As String = "Proc_UpdateKit"
    Public g_SP_Name_Proc_DisplayBranchRequests As String = "Proc_DisplayBranchRequests"
    Public g_SP_Name_Proc_DisplayBranchRequestsForHO As String = "Proc_DisplayBranchRequestsForHO"
    ''' <summary>
    ''' The field ends in ToHO while its text ends in HO. It sits next to a field ending in ForHO,
    ''' and all three texts differ, so the exact field matters.
    ''' </summary>
    Public g_SP_Name_Proc_DisplayBranchRequestsToHO As String = "Proc_DisplayBranchRequestsHO"
    Public g_SP_PROC_CompanyWisePosition As String = "PROC_CompanyWisePosition"
    Public g_SP_PROC_ExchWisePayInPayout As String = "PROC_ExchWisePayInPayout"
    Public g_SP_PROC_CommPositionDetails As String = "PROC_CommPositionDetails"
    ''' <summary>
    ''' The text begins Proc_Exchange and says PayOut, while the field says PROC_ExchWise, so the
    ''' two do not share a searchable stem.
    ''' </summary>
    Public g_SP_PROC_ExchWisePayInPayoutDerivativeSegment As String = "Proc_ExchangePayInPayOutDerivativeSegment"
    Public g_SP_PROC_GetControlStatementExchWise As String = "PROC_GetControlStatementExchWise"
    Public g_SP_PROC_AllsegmentM2MReport As String = "PROC_AllSegmentM2MReport"
    Public g_SP_PROC_FOSummary As String = "PROC_FOSUMMARY"
    Public g_SP_PROC_ClientWiseUncoveredReport As String = "PROC_ClientWiseUncoveredReport"
    ''' <summary>
    ''' The text contains BranchOrZone where the field says BranchZone.
    ''' </summary>
    Public g_SP_PROC_BranchZoneWiseUncoveredReport As String = "PROC_BranchOrZoneWiseUncoveredReport"
    Public g_SP_PROC_BranchWiseScripConcentrationReport As String = "PROC_BranchWiseScripConcentrationReport"
    Public g_SP_PROC_ClientWiseScripWiseVaRMgn As String = "PROC_ClientWiseScripWiseVaRMgn"
    Public g_SP_Proc_ClientExposureReport As String = "Proc_ClientExposureReport"
    Public g_SP_Name_Proc_GetBranchOfEntityNew As String = "Proc_GetBranchOfEntityNew"
    Public g_SP_SalesMISBranch As String = "PROC_SalesMISBranch"
    Public g_SP_SalesMISBranch_RM As String = "PROC_SalesMISBranchRM"
    Public g_SP_Branch_RM_clients As String = "PROC_SalesMISBranchRMclients"
    Public g_SP_ClientRequestLogs As String = "PROC_ClientRequestLogs"
    Public g_SP_GetLastProcessTime As String = "PROC_GETLASTPROCESSTIME"
    ''' <summary>
    ''' Apart from the prefix, field name and text share no words; the text is PROC_LKPRISKREPORT.
    ''' </summary>
    Public g_SP_PROC_DALNELIXRiskMonitoring As String = "PROC_LKPRISKREPORT"
    Public g_SP_PROC_RiskMonitoringComparison As String = "PROC_RiskReportComparison"
    Public g_SP_PROC_ALTEVIA_RiskReport As String = "PROC_ALTEVIA_RiskReport"
    Public g_SP_PROC_FUTCAP_RiskReport As String = "PROC_FUTCAP_RiskReport"
    Public g_SP_PROC_RiskMonitoringCommodity As String = "PROC_RiskReportCommodity"
    Public g_SP_PROC_RiskMonitoringSummary As String = "PROC_RiskMonitoringSummary"
    ''' <summary>
    ''' The word order in these three texts differs from the fields; for example, the field says
    ''' CommMCXM2M and the text says MCXCOM2M.
    ''' </summary>
    Public g_SP_Proc_CommMCXM2MSummary As String = "Proc_MCXCOMM2MSummary"
    Public g_SP_Proc_CommDGCXM2MSummary As String = "Proc_DGCXM2MSummary"
    Public g_SP_Proc_CommNCDEXM2MSummary As String = "Proc_NCDEXCOMM2MSummary"
    Public g_SP_Proc_CapitalManagement As String = "Proc_CapitalManagement"
    Public g_SP_PROC_CommodityRiskReport As String = "PROC_CommodityRiskReport"
    Public g_SP_PROC_AllCommodityRiskReport As String = "PROC_AllCommodityRiskReport"
    Public g_SP_PROC_NetPositionSymbolWise As String = "PROC_NetPositionSymbolWise"
    Public g_SP_Name_Proc_VarMargin As String = "PROC_VarMargin"
    Public g_SP_Name_Proc_LiveMargin As String = "PROC_LiveMargin"
    ''' <summary>
    ''' This field and g_PROC_CustomerLastTrade below lack the g_SP_ prefix that the rest of the run
    ''' uses, so a search for g_SP_ misses them.
    ''' </summary>
    Public g_PROC_TickerSound As String = "PROC_TickerSound"
    ''' <summary>
    ''' The text's prefix is all lower case.
    ''' </summary>
    Public g_SP_Name_Proc_OfflineOrdersHO As String = "proc_OfflineOrdersHO"
    Public g_PROC_CustomerLastTrade As String = "PROC_CustomerLastTrade"
    ''' <summary>
    ''' The field names say GetPledgeReport while the texts say PledgeReport, and the first field
    ''' uses 1 where its text uses I.
    ''' </summary>
    Public g_SP_Proc_GetPledgeReport1 As String = "Proc_PledgeReportI"
    Public g_SP_Proc_GetPledgeReport1Details As String = "Proc_PledgeReportIDetails"
    Public g_SP_Proc_GetPledgeReportII As String = "Proc_PledgeReportII"
    Public g_SP_Proc_GetPledgeReportIIDetails As String = "Proc_PledgeReportIIDetails"
    Public g_SP_Proc_PledgeReportIII As String = "Proc_PledgeReportIII"
    Public g_SP_Proc_PledgeReportIIIDetails As String = "Proc_PledgeReportIIIDetails"
    Public g_SP_Proc_PledgeReportIV As String = "Proc_PledgeReportIV"
    Public g_SP_Proc_WelvinorHoldingReport As String = "Proc_WelvinorHoldingReport"
    Public g_SP_Proc_WelvinorCOReport As String = "Proc_WelvinorCOReport"
    Public g_SP_Proc_WelvinorBOReport As String = "Proc_WelvinorBOReport"
    Public g_SP_Proc_WelvinorPositionConversion As String = "Proc_WelvinorPositionConversion"
    Public g_SP_PROC_MTMSummaryReport As String = "PROC_MTMSummaryReport"
    Public g_SP_PROC_ClientSummaryNew As String = "PROC_ClientSummaryNew"
    Public g_SP_PROC_getUserDetails As String = "PROC_GetUserDetails"
    Public g_SP_Proc_IpstaClientPositionData As String = "Proc_IpstaClientPositionData"

    ''' <summary>
    ''' Reads one column of a row as a String and gives an empty string when the table has no column
    ''' of that name. The result cannot tell a missing column, a null cell and a real empty value
    ''' apart, because all three come back as an empty string.
    ''' </summary>
    Public Function getStrDataIFColExists(ByVal dr As DataRow, ByVal sColName As String) As String
        Try
            ' IndexOf returns -1 for an absent column. Testing it first keeps a missing column
            ' away from dr(sColName), which would throw, so the common missing-column case returns
            ' quickly and is not logged.
            If dr.Table.Columns.IndexOf(sColName) <> -1 Then
                ' The Object value goes through VB's implicit conversion to String, so the number
                ' 42 becomes "42". A DBNull cell cannot be converted: it raises
                ' InvalidCastException, is logged below, and also yields an empty string.
                Return dr(sColName)
            Else
                Return ""
            End If
        Catch ex As Exception
            ' Reached for a DBNull cell, a value that cannot become a String, or a row that is
            ' Nothing. The error is logged and the caller still gets an empty string, so the
            ' failure does not stop it.
            Call ErrorLog(ex)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Reads a column as a Long and gives 0 when the column is absent, the cell is blank or
    ''' whitespace, or the value cannot be converted. The blank test uses ToString, and DBNull's
    ''' ToString is empty, so null cells return 0 here without raising anything, unlike the String
    ''' reader above.
    ''' </summary>
    Public Function getNumDataIFColExists(ByVal dr As DataRow, ByVal sColName As String) As Long
        Try
            If dr.Table.Columns.IndexOf(sColName) <> -1 Then
                ' Trim makes a cell of only spaces count as blank. Without it, a text such as
                ' three spaces would fail the conversion and go through the logging path.
                If dr(sColName).ToString.Trim <> "" Then
                    ' The Object is converted to Long by VB rules, which round to the nearest
                    ' whole number and send halves to the even neighbour: 12.7 becomes 13, 12.5
                    ' becomes 12 and 13.5 becomes 14. Text such as abc raises InvalidCastException
                    ' and a number too large for a Long raises OverflowException; both are caught
                    ' below.
                    Return dr(sColName)
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        Catch ex As Exception
            ' Every failure collapses to 0 after logging. A genuine zero, a missing column, a
            ' blank cell and a bad value all look the same to the caller.
            Call ErrorLog(ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Same shape as getNumDataIFColExists but converts to Decimal, so fractions survive: 12.75
    ''' comes back as 12.75 instead of being rounded to 13. Absent columns and blank,
    ''' whitespace-only or DBNull cells give 0. Values Decimal cannot hold, and text that is not a
    ''' number, are logged and also give 0.
    ''' </summary>
    Public Function getDecDataIFColExists(ByVal dr As DataRow, ByVal sColName As String) As Decimal
        Try
            If dr.Table.Columns.IndexOf(sColName) <> -1 Then
                If dr(sColName).ToString.Trim <> "" Then
                    ' Text cells are parsed by VB's conversion rules, which follow the current
                    ' culture's number format. A decimal separator that does not match that
                    ' culture can fail the conversion or give a different number.
                    Return dr(sColName)
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        Catch ex As Exception
            ' As with the Long reader, a fallback of 0 after logging hides which failure occurred.
            Call ErrorLog(ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Turns date text into an eight-character string of year, month and day with no separators.
    ''' Empty input gives an empty string, and text that cannot be read as a date gives "0". Callers
    ''' therefore see three kinds of result and must treat "0" as a failure marker, not as a date.
    ''' </summary>
    Public Function yyyymmdd(ByVal sDate As String) As String
        Try
            Dim sRet As String = ""
            ' In VB a Nothing string compares equal to "", so Nothing also takes the empty path
            ' and returns an empty string. Text made only of spaces is not equal to "", so it goes
            ' on to the conversion, which fails and yields "0".
            If sDate <> "" Then
                ' CType from String to Date reads the text using the current culture's date order,
                ' so the same text can name different days on machines with different regional
                ' settings. A time of day in the text is accepted here and then dropped by the
                ' format below.
                Dim dt As Date = CType(sDate, Date)
                ' Capital MM is the month; lower-case mm would be minutes. The pattern gives four
                ' year digits, then two month digits, then two day digits, with single digits
                ' zero-padded, so month 3 appears as 03 and day 9 as 09.
                sRet = Format(dt, "yyyyMMdd")
            End If
            Return sRet
        Catch ex As Exception
            Call ErrorLog(ex)
            ' Any failure returns the string "0" after logging, unlike the empty string used for
            ' empty input.
            Return "0"
        End Try
    End Function
    ''' <summary>
    ''' Asks SQL Server for the parameter list of the procedure named in SpName and reports whether
    ''' any parameter's name matches ParamName, ignoring letter case. Each call opens a fresh
    ''' connection and makes a round trip to the server, and nothing is cached, so calling it in a
    ''' loop repeats the query every time.
    ''' </summary>
    Public Function isParameterExists(ByVal SpName As String, ByVal ParamName As String, ByVal sConn As String) As Boolean
        Try
            ' Using disposes the connection on every exit path, including the early Return from
            ' inside the loop and an exception thrown by Open or DeriveParameters.
            Using sqlConnection As New System.Data.SqlClient.SqlConnection
            sqlConnection.ConnectionString = sConn
            Dim sqlCmd As New System.Data.SqlClient.SqlCommand
            sqlCmd.Connection = sqlConnection
            sqlCmd.CommandText = SpName
            ' DeriveParameters needs the StoredProcedure command type and raises an exception for
            ' any other. It reads the parameters of the procedure whose name is the CommandText.
            sqlCmd.CommandType = Data.CommandType.StoredProcedure
            ' DeriveParameters needs an open connection, so Open must come first. A bad connection
            ' string or an unreachable server fails here and lands in the Catch.
            sqlConnection.Open()
            ' Fills the command's Parameters with those the server reports for the procedure,
            ' including the return-value parameter, each named with its leading @ sign. A
            ' procedure that does not exist raises an exception here.
            System.Data.SqlClient.SqlCommandBuilder.DeriveParameters(sqlCmd)
            ' The parameter list is already held in sqlCmd.Parameters, so the connection can close
            ' before the loop, which makes no server calls.
            sqlConnection.Close()
            ' The server's names carry the @ sign, so ParamName must include it too: asking for
            ' @Id can match, while Id alone never does.
            For Each p As SqlParameter In sqlCmd.Parameters
                ' ToUpper on both sides makes the match case-insensitive, so @id and @ID both
                ' match a parameter declared as @Id. If ParamName is Nothing and the procedure has
                ' any parameters, this line raises NullReferenceException, which is logged like
                ' any other failure.
                If p.ParameterName.ToUpper = ParamName.ToUpper Then
                    ' Returns on the first match; leaving the Using block on the way out still
                    ' closes and disposes the connection.
                    Return True
                End If
            Next
            End Using
        Catch ex As Exception
            ' After logging, control falls to the end of the function, which returns False because
            ' no Return ran. The same happens when the loop finds no match, so False means either
            ' that no such parameter exists or that the check could not be made.
            Call ErrorLog(ex)
        End Try
    End Function
    ' mdlCommon.ErrorLog(ex) written in this project binds here: hand it on to ClassLibrary's log.
    Friend Sub ErrorLog(ByVal ex As Exception)
        ' The full ClassLibrary.mdlCommon path is required here. An unqualified ErrorLog inside
        ' this Sub would call this same Sub again and recurse until the stack overflows.
        ClassLibrary.mdlCommon.ErrorLog(ex)
    End Sub
End Module
