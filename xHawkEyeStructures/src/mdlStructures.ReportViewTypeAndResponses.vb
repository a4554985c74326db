' Defines shared enumerations that label report views and other choices, plus response structures
' laid out for binary marshaling. Each response structure pairs one inline, fixed-length array of
' records, sized by its own cNoOfRecs constant, with an integer count that follows the array. Two
' of them also carry a 64-bit ledger balance between the array and the count. Sequential layout
' with 2-byte packing fixes field order and offsets, so these structures can be copied to and from
' raw memory with the Marshal class. The enums use implicit numbering from zero, so member order
' decides each member's value.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices

Partial Public Module mdlStructures

    ''' <summary>
    ''' The members are numbered implicitly, so NEAT is 0 and BSE is 1. A newly declared eSegment1
    ''' variable defaults to 0 and therefore reads as NEAT.
    ''' </summary>
    Public Enum eSegment1
        NEAT = 0
        BSE
    End Enum

    ''' <summary>
    ''' Each member after LiveMargins takes the previous value plus one, so the 671 members run from
    ''' 0 to 670 in declaration order. Inserting, removing or reordering a member renumbers every
    ''' later member and changes any value already stored or compared as a number. New members added
    ''' after VWDYNAMICMENUS leave existing values unchanged. No underlying type is given, so it is
    ''' Integer.
    ''' </summary>
    Public Enum eReportViewType
        LiveMargins = 0
        MCXLiveMargins
        NcdexLiveMargins
        RiskAnalysis
        ''' <summary>
        ''' Worked numbering: LiveMargins is 0, MCXLiveMargins is 1, NcdexLiveMargins is 2 and
        ''' RiskAnalysis is 3, so ClientPositionWithBOD is 4.
        ''' </summary>
        ClientPositionWithBOD
        ClientPositionWithBODNew
        NseCommClientPosition
        BseCommClientPosition
        NseBseCommSummary
        ClientPositionCash
        ClientPositionCashNew
        ClientPositionFNO
        ClientPositionFNONew
        ClientPositionIntraCombined
        ClPositionIntraCombinedNew
        ClientPositionIntraCash
        ClientPositionIntraCashNew
        ClientPositionIntraCashSegWise
        ClPositionIntraCashSegWiseNew
        ClientPositionIntraFNO
        ClientPositionIntraFNONew
        CompanyWisePosition
        ClientPositionSLBM
        OptionPremium
        OptionPremiumNew
        CashCollateralReport
        CashCollateralReportNew
        CashCollateralDetail
        FNOCollateralReport
        FNOCollateralReportNew
        CashHoldingDetail
        AllSegClientPosn
        IntheMoneyOuttheMoneyI
        IntheMoneyOuttheMoneyII
        ArbitrageCashFNOPosn
        ArbitrageAllSegmentPosn
        ArbitrageReport2
        ArbitrageReport4
        ArbitrageReport5
        DealerWiseNetPosnReport
        ClIntraCashDealer
        ClIntraFNODealer
        ClIntraCombinedDealer
        TerminalWiseCashSummary
        TerminalWiseFNOSummary
        TerminalWiseCombinedSummary
        FamRepClPosnWithBOD
        FamRepClPosnCash
        FamRepClPosnFNO
        FamRepIntraClPosnCash
        FamRepIntraClPosnFNO
        FamRepIntraClPosnCombined
        FamNSECurrClientPosnWithBODNew
        FamMCXCurrClBODPosnwithBodNew
        CombinedCommodityShort
        TotalSecuritiesNewreport
        ''' <summary>
        ''' By position, ArbitrageReportVI is 56 and ArbitrageReportVII is 57. ArbitrageReportVIII
        ''' is 59 because EVNOBEXCombinedCommodity takes 58 between them.
        ''' </summary>
        ArbitrageReportVI '  Arbitrage Report 6
        ArbitrageReportVII '  Arbitrage Report 7
        EVNOBEXCombinedCommodity
        ArbitrageReportVIII ' -- Report-8
        ExchangeWiseCashSegment
        ExchangeWiseDerivativeSegment
        AllSegmentM2MReport
        FOSummary
        ApprovedUnapproved
        ClientWiseUncoveredReport
        BranchOrZoneWiseUncoveredReport
        ClientWiseScripWiseVarMgn
        ClientExposureReport
        BranchWiseScripConcentrationReport
        NewDorlalixCombinedIIReport
        CombinedCurrenyShort
        CurrencyCombinedReport
        CurrMktWidePosnLimit
        ClWiseCurrMktWidePosnLimit
        AllPosn
        AllPosnNew
        AllPosnNew1
        MCXAllPosnNew
        MCXAllPosnNewoffline
        NCDEXAllPosnNew
        AllSegCombinedReport
        MappedClients
        NBFCAllPosn
        AllPosnUni
        AllCash
        AllCashUni
        AllBseCash
        AllFno
        AllFnoQty
        AllFnoQtyUni
        AllIntra
        AllIntraUni
        AllIntraCash
        AllIntraCashUni
        AllIntraNse
        AllIntraNseUni
        AllIntraBse
        AllIntraBseUni
        AllIntraFNO
        AllIntraFNOUni
        AllCLIntraQtyCash
        AllCLIntraQtyCashUni
        AllClIntraQtyFNO
        AllClIntraQtyFNOUni
        AllCashQty
        XM2MReport
        XM2MReportNew
        M2MFnoSummaryI
        M2MFnoSummaryII
        FNOM2MSummaryIII
        AlvomexFNOM2MSummaryIII
        ScripWiseMgn
        ScripClientWiseMgn
        LatestSPAN
        ClientMargin
        ClientWiseScripMargin
        MgnHistory
        MarginShortfall
        FamilyWiseMarginShortfall
        NetPositionBranchWise
        BranchObligation
        BranchObligationUni
        SummaryReport
        SummaryReportPer
        NetPositionAllBranchWise
        TradesBseCash
        TradesNseCash
        TradesNseFNO
        TradesBseFNO
        TradesSLBM
        TotalBSECashTO
        TotalNSECashTO
        TotalNSEFNOTO
        OverallCashTO
        ScripWiseCombinedTO
        TotalTurnover
        TotalTrades
        TradesWTPANNo
        DayEndMgnRep
        NewClient
        BseCashClientSummary
        NseCashClientSummary
        NBCashClientSummary
        ScripwiseCashSummary
        DailyAlerts
        BseCashTerminal
        NseCashTerminal
        NBCashTerminal
        NseFNOClientSummary
        CombinedClientSummary
        CombinedClientSummaryNew
        JMCombinedClientSummaryNew
        CombinedSummaryCashFO
        CurrClientWisePosnLimit
        CurrMemberWisePosnLimit
        CurrContactWisePosnLimit
        NseFNOTerminal
        CombinedTerminal
        CLWiseBCashTerminal
        CLWiseNCashTerminal
        CLWiseNFNOTerminal
        ClWiseCashPL
        ClWiseFNOPL
        ClWiseCFPL
        ''' <summary>
        ''' MarketWidePosnLimit has value 165. MarketWidePosnLimit1 is a separate member with value
        ''' 166, not an alias of it.
        ''' </summary>
        MarketWidePosnLimit 'MarketWideposnLimit
        MarketWidePosnLimit1
        TradingMemberPosnLimit
        ClientWisePosnLimit
        MarketBulkDeals
        MarketBlockDeals
        LiveMarketBulkDeals
        TradingMemberI
        TradingMemberII
        TradingMemberIII
        CustBCTrades
        CustNCTrades
        CustNDTrades
        CustBDTrades
        CLwiseTOverBCash
        CLwiseTOverMCX
        CLwiseTOverSPOT
        CLwiseTOverMCXCurr
        CLwiseTOverNSECurr
        CLwiseTOverCombinedCurr
        CLwiseTOverNCDEX
        CLwiseCombinedCommTOver
        CLwiseTOverNCash
        CLwiseTOverOCash
        CLwiseTOverFNO
        CLwiseTOverCombined
        GrpwiseTOverBCash
        GrpwiseTOverNCash
        GrpwiseTOverNFNO
        GrpwiseTOverOCash
        GrpwiseTOverCombined
        ClientData
        ClientBackOfficeDetails 'ClientBackofficeDetails
        ClientBackOfficeDetailsNBFC
        DeliveryIntradayTurnOver
        JMClScripWiseEqtReport
        JMMarginReportI
        JMCashReport
        JMMarginReportNEW
        JMCashReportNew
        MappedData
        JMClScripWiseEqtReportNew
        JMAllSegSummaryReport
        ModTrades
        CanTrades
        RejTrades
        ModFTrades
        CanFTrades
        RejFTrades
        GiveUpAPP
        GiveUpRej
        LongShort
        LongShortScrip
        OurMktPositionCash
        OurMktPositionFNO
        OurMktPositionMCX
        OurMktPositionNCDEX
        BulkDeal
        StakeReport
        FirstTrade
        IlliquidScripsBSE
        TradesDifference
        IlliquidScripsTrades
        IlliquidScripsNSE
        BanScrips
        BanScripsTrades
        BanScripsummary
        ClientLedBalHistory
        CurrClientLedBalHistory
        MCXCurrClientLedBalHistory
        MCXClientLedBalHistory
        NCDEXClientLedBalHistory
        ClientPosnHistory
        NseCurrClientPosnHistory
        MCXCurrClientPosnHistory
        MCXClientPosnHistory
        NCDEXClientPosnHistory
        OpenInterest
        LanviraFNOReport
        LanviraM2MReport
        LanviraBODMarginReport
        LanviraCashMarginReport
        LanviraConsolidateReport
        LanviraFNOShortage
        KNARMSSnapShotNew
        MarginShortfallNew
        MINEZOCombConsolidateReport
        MINEZOCombConsolidatedReportNew
        KNAM2MSummaryReport
        KNAM2MSummaryReportNew
        MINEZOShortMarginReport
        BPTNSECashReportII
        BPTNSEFNOReportNew
        BPTNSECashReportNew
        BPTNSECombinedReportNew
        BPTMCXNew
        BPTNCDEX
        SHISummaryReport
        DorlalixSummary
        DorlalixSummaryNew
        DorlalixFNOM2MSummary
        DorlalixFNOM2MSummaryNew
        DorlalixCombinedReport
        DorlalixCombinedReportII
        DorlalixCombineReportIINew
        VenMarginShortfall
        OpeningBalSummaryNew
        OpeningBalSummary
        DayEndSMSSummary
        KYNFNOM2MSummary
        GlobeM2MReport
        GlobeCombinedSummary 'GlobeCombinedSummary
        GlobeCombinedSummaryNew
        GlobeExchDebitChkReport
        GlobeExchDebitChkReportNew
        GlobeClWiseObligationDetails
        GlobeClWiseObligationDetailsNew
        GlobeClLedgerSummary
        GlobeClLedgerSummaryNew
        GlobeStockPayoutReport 'GlobeStockPayOut
        GlobeCurrencyM2MSummary
        GlobeCurrencyM2MSummaryNEW
        GlobeExchangeWiseMarginReport
        GlobeSMSReport
        ElmeVexMarginData
        EnrichM2MReport
        ElmeVexCashFNOMarginCoverReport
        NakedShortCash
        NakedShortFNO
        VenNakedShortSell
        EnrichDayEndM2MReport
        EnrichM2MReportNew
        EnrichDayEndM2MReportNew
        DealerWiseTurnover
        RaldavelOptionFNOM2M
        RaldavelOptionFNOM2MNew
        AlvomexCombinedM2MReport
        AlvomexCombinedM2MReportNew
        GlobeClWiseScripWisePortFolio
        AlvomexM2MReportIII
        AlvomexM2MReportIIINew
        AllSegmentGrossMargin
        MTMFNOSUMMARY
        RaldavelOptionFNOM2MNew1
        MarketTurnOver
        DerivativesTrends
        UnusualVolumeStocks
        StockTrends
        StockHighLow
        CircuitFilterSummary
        MarketGainersLosers
        InvestorCategorywiseTurnover
        TradingHighlights
        ConsortiumDetailReport
        ConsortiumMarginReport
        ConsortiumConsolidateReport
        ConsortiumOverAllCashSummary
        ConsortiumConsolidateReportNew
        NSECurrClientPosnWithBOD
        NSECurrAllClientPosnWithBOD
        NSECurrAllTrades
        NSECurrTerminalSummary
        NSECurrClWiseTerminalSummary
        NSECurrSummary
        NSECurrClWiseTrades
        NSECurrencyLatestSpan
        CurrencyM2MReport
        CurrencyLatestSPAN
        CONCurrencyMarginReport
        CurrCombinedClPosition
        CurrencyTMReport
        CurrClPosnBODTM
        BrWiseCashSummary
        MCXClientPosnWithBOD
        MCXAllClientBODPosn
        MCXAllTrades
        MCXTerminalSummary
        MCXClWiseTerminalSummary
        MCXSummary
        DGCXSummary
        MCXClWiseTrades
        MCXLatestSPAN
        MCXMarginShortfall
        NCDEXClientPosnWithBOD
        NCDEXAllClientBODPosn
        NCDEXAllTrades
        NCDEXTerminalSummary
        NCDEXClWiseTerminalSummary
        NCDEXSummary
        NCDEXClWiseTrades
        NCDEXLatestSPAN
        NCDEXMarginShortfall
        CommDealerwiseIntradayCombined
        DealerwiseClCombined
        MCXCurrencyClPosnWithBOD
        MCXCurrencyAllClBODPosn
        MCXCurrencyAllTrades
        MCXCurrencyClWiseTrades
        MCXCurrencyTerminalSummary
        MCXCurrencyClWiseTerminalSummary
        MCXCurrencySummary
        MCXCurrencyLatestSpan
        ElmeVexCommoditySummary
        ElmeVexCommoditySummaryII
        KNAMCXSummary
        MINEZOCommodityMarginReport
        CombinedClientPosition
        CommodityM2MReport
        CommodityTMReport
        NCDEXDeliveryIntentionList
        CommClientWisePosnLimit
        CommContractWisePosnLimit
        CommTMemberWisePosnLimit
        CONCommodityMarginSummary
        CommodityClientBackOffDetails
        CommModifiedMCXTrades
        CommModifiedNCDEXTrades
        CommodityCombinedM2M
        CurrModifiedNSESXTrades
        CurrModifiedMCXSXTrades
        RiskReport
        FNOM2MSummaryNew
        CommodityRiskReport
        M2MReportNew
        CurrencyM2MReportNew
        CommodityM2MReportNew
        ICEXClientPositionwithBOD
        ICEXAllClientBODPosn
        ICEXClWiseTrades
        ICEXAllTrades
        ICEXClWiseTerminalSummary
        ICEXTerminalSummary
        ICEXSummary
        ICEXLatestSPAN
        ACEClientPositionwithBOD
        ACEAllClientBODPosn
        ACEClWiseTrades
        ACEAllTrades
        ACEClWiseTerminalSummary
        ACETerminalSummary
        ACESummary
        ACELatestSPAN
        SPOTClientPositionWithBOD '  SPOT
        SPOTAllClientPositionWithBOD ' SPOT
        SPOTClWiseTrades
        SPOTAllTrades
        SPOTClWiseTerminalSummary
        SPOTTerminalSummary
        SPOTSummary
        SPOTLatestSPAN
        NCMBClientPositionWithBOD
        NCMBAllClientPositionWithBOD
        ExchWisePayInPayout
        ControlStatementEquity
        ControlStatementComm
        VellemexRealTimeRiskReport
        BranchWiseSummary
        BranchWiseSummaryDetails
        RiskMonitoring
        MCXComM2MSummary
        DGCXM2MSummary
        NCDEXComM2MSummary
        CapitalManagement
        ClientPositionWithBODAllSegments
        TMReport
        ClientPositionWithBODTM
        CLPosnBODTM
        ComClPosnWithBODTM
        ClWiseScripWisePortFolioNew
        RiskMonitoringComparison
        RiskMonitoringCommodity
        ClientReport
        RiskMonitoringSummary
        Margin_Comm
        MarginShortFallCurrFO
        BranchWiseMCXCommodityTurnOver
        BranchWiseNCDEXCommodityTurnOver
        BranchWiseMCXNCDEXCommodityTurnOver
        EquityRMSReport
        FNOBSEM2MSummaryIII
        ClientPositionMCXSXFNO
        ClientPositionIntraMCXSXFNO
        AllMCXSXFno
        AllMCXSXFnoQtyUni
        AllMCXSXFnoQty
        AllIntraMCXSXFNOUni
        AllIntraMCXSXFNO
        NakedShortMCXSXFNO
        MCXSXFNOM2MSummaryIII
        MCXSXFNOScripWiseMgn
        MCXSXFNOScripClientWiseMgn
        MCXSXFNOLatestSPAN
        TradesMCXSXFNO
        TradesMCXSXCash
        TotalMCXSXFNOTO
        TotalMCXSXCashTO
        AllClIntraQtyMCXSXFNOUni
        AllClIntraQtyMCXSXFNO
        AllCLIntraQtyMCXSXCashUni
        AllCLIntraQtyMCXSXCash
        MCXSXFNOTrades
        MCXSXCashTrades
        CLwiseTOverMCXSXFNO
        CLwiseTOverMCXSXCash
        MCXSXFNOTerminal
        MCXSXCashTerminal
        CLWiseMCXSXFNOTerminal
        CLWiseMCXSXCashTerminal
        GrpwiseTOverMCXSXFNO
        GrpwiseTOverMCXSXCash
        MCXSXLongShort
        MCXSXLongShortScrip
        OurMktPositionMCXSXCash
        OurMktPositionMCXSXFNO
        IlliquidScripsMCXSX
        MCXSXBanScrips
        MCXSXBanScripsTrades
        MCXSXBanScripsummary
        AllCommodityRiskReport
        BSEFNOLatestSPAN
        TMBSECashTO
        TMNSECashTO
        TMNSEFNOTO
        TMMCXSXCashTO
        TMMCXSXFNOTO
        TMOverallCashTO
        TMCombinedTO
        TMNSECurrTO
        TMMCXCurrTO
        TMMCXCommTO
        TMNCDEXCommTO
        StressPoint
        CommRMSSnapShot
        SurveillanceData ' Surveillance
        MCXClpositionWithBODNew
        NCDEXClpositionWithBODNew
        NSESXClpositionWithBODNew
        MCXSXClpositionWithBODNew
        FinancialObligation
        SecurityObligation
        NBFCRiskReport
        BillDetails
        DealerTradeDetails
        CommRMSReport
        DGCXClientPosnBOD
        DGCXAllClientPosnBOD
        EVNOBEXPosnDetails
        AgriNonAgriRiskReport
        MgnMonitorClient
        GalvetroReport
        TradedBanComm
        BanCommTrades
        BanCommSummary
        UCXClPosnwithBOD
        UCXAllClientPosnBOD
        UCXClwiseTrades
        UCXAllTrades
        UCXClwiseTerminalSummary
        UCXTerminalSummary
        UCXSummary
        UCXLatestSpan
        ''' <summary>
        ''' ArbitrageReportIX is 526, far from ArbitrageReportVIII at 59, because values follow
        ''' declaration position rather than name.
        ''' </summary>
        ArbitrageReportIX
        UCXClwiseTO
        MrktPosnUCX
        UCXMgnCalc
        GalvetroDealerwiseReport
        OptionMTMReport
        ClientRemarks
        FundUtilization
        EVNOBEXTradedClientDetails
        AllSegBranchWiseTO
        BPTRMSReport
        ''' <summary>
        ''' OptionGreeks is 537 and OptionGreek further down is 590. They are distinct values, so a
        ''' Select Case branch written for one does not match the other.
        ''' </summary>
        OptionGreeks
        GlobeUserIdwiseTO
        GlobeMaxMgnUtilization
        CommPosnDetails
        CurrTurnOver
        CommTurnOver
        MCXBRwiseCLPosnBOD
        BSESXClientPosnBOD
        BSESXAllBSESXClientPosnBOD
        BSESXClwiseTrade
        BSESXAllTrades
        BSECurrencyLatestSpan
        BSESXTerminalWiseSummary
        CommMgnShortFall
        BSESXClWiseTerminalSummary
        VarMargin
        VarMarginNSE
        MarginDifferenceReport
        MarginShortfallReply
        VarMArginBSE
        OffLineOrders
        ClPositionIntraCashSegWiseNewforho
        VenNakedSell
        JalbevikClientPositionWithBOD
        JalbevikAllPosn
        JalbevikSummary
        JalbevikAllTrades
        CombinedScripWiseCashQtyDetails
        ApprovedUnapprovedposn
        TradesDataNew
        PledgeReport
        PledgeReportIV
        RelHoldingReport
        RelCOReport
        RelBOReport
        RelPositionConversionReport
        CustomerLastTrade
        MTMReportSummary
        NSEFnoSummaryNew
        FnoM2MSummaryVNew
        FNOM2MSummaryVI
        OverallCashSummaryNew
        MaalPhodoNew
        ScripConcentration
        UserDefinedReportNew
        MTFLiveReport
        TradingWithoutMoney
        TwoThreeLegReport
        CombineMarginReport
        AgeingReport
        AntimoneyLaundering
        ''' <summary>
        ''' PMLAReport is 588, while the similarly named PMLA further down is 656. These are two
        ''' separate values.
        ''' </summary>
        PMLAReport
        UnPledgeReportI
        OptionGreek
        GreekCalculator
        PledgeReportV
        RiskManager
        RiskViewer
        PledgeReportI
        PledgeReportII
        BSESXM2MSummary
        WelvinorAnalysis
        CommOpenInterest
        JMRiskReport
        CommCombinedTurnOver
        RiskObservation
        ScripConcentAnalysis
        OpenInterestAnalysis
        GlobalSurveillance
        CommodityMTF
        CombineMargin2
        RiskManagement
        MeltelorRMS
        DebitClientTrading
        OnlineMonitoring
        OnlineMonitoring_NSEComm
        TradeReconcile
        NBFCReport
        SecurityMargin
        CircuitObservation2
        VenClientPosition
        NewMTMReport
        VenScripConc
        CommodityTmReportNew
        CombinedTMOIV
        CombinedClientOIV
        CombinedTMLimit
        CombinedClientLimit
        AlertsGeneration
        PledgeNew
        Pledge1
        ClientPosition
        DGCXAllEXCHSummary
        OnlineRiskMonitor
        PledgeHistory
        OnlineRiskMonitorFamily
        ORCDoubleGrid
        SquareOfReport
        CommITMOTM
        OnlineMonitor_MCX
        OMM_OI_TM_MCX
        OMM_OI_ClientWise_MCX
        CommodityPosn
        CommodityMargin
        OnlineMonitor_NCDEX
        OnlineMonitor_NSEComm
        OnlineMonitor_BSEComm
        OMM_OI_TM_NCDEX
        OMM_OI_TM_NSEComm
        OMM_OI_TM_BSEComm
        OMM_OI_ClientWise_NCDEX
        OMM_OI_ClientWise_NSEComm
        OMM_OI_ClientWise_BSEComm
        RaldavelNBFCReport
        DealMoneyReport
        ScripwiseClientPosition
        NseCommAllClientPosnWithBodNew
        BseCommAllClientPosnWithBodNew
        Quavetixreport
        PMLA
        NSECOMMLatestSpan
        BSECOMMLatestSpan
        LASReport
        Report1
        Report2
        Report4
        Report5
        DynamicReport
        Report6
        CombinedReport
        RMSnONnFOR
        RMSnFNnbeforFOR
        RMSCOMMnFOR
        ''' <summary>
        ''' As the last member, VWDYNAMICMENUS holds the highest value, 670. [Enum].GetValues on
        ''' this type returns 671 values with this one last.
        ''' </summary>
        VWDYNAMICMENUS
    End Enum

    ''' <summary>
    ''' Pack:=2 caps alignment at 2 bytes, so PktCount begins right after the 200 inline stAllExpiry
    ''' records, with at most 2-byte alignment padding. The block is therefore about 200 times the
    ''' element size plus 4 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure stAllExpiryDatesResponse
        ''' <summary>
        ''' A Const is not an instance field, so it adds no bytes to the layout. It only feeds
        ''' SizeConst below and gives callers the array length to allocate.
        ''' </summary>
        Public Const cNoOfRecs As Int16 = 200
        ''' <summary>
        ''' ByValArray with SizeConst embeds exactly cNoOfRecs elements inline instead of a
        ''' reference. A new instance leaves this array as Nothing. Allocating New
        ''' stAllExpiry(cNoOfRecs - 1) gives 200 slots at indices 0 to 199. An embedded array whose
        ''' length differs from SizeConst makes Marshal.StructureToPtr throw ArgumentException.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> Public stAllExpiry() As stAllExpiry
        ''' <summary>
        ''' This is a 4-byte Integer placed after the last array element. When read back with
        ''' Marshal.PtrToStructure, the array always has all 200 slots, whatever this count holds.
        ''' </summary>
        Public PktCount As Integer
    End Structure

    ''' <summary>
    ''' None = 0 is also the default of any eTenderType field, so an unset field equals None. Any
    ''' other Integer can still be cast to this type but matches no named member.
    ''' </summary>
    Public Enum eTenderType

        ''' <summary>
        ''' Keep None at 0 so that zero-filled memory and default-initialized fields map to a named
        ''' member.
        ''' </summary>
        None = 0

    End Enum

    ''' <summary>
    ''' Unlike most structures here, this one places a Long LedgerBal between the record array and
    ''' the count. Because of Pack:=2, that 8-byte field aligns on a 2-byte boundary instead of 8,
    ''' so no wider padding is added before it.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure stAllClientPositionResponse

        ''' <summary>
        ''' This gives 200 stAllClientPositionData slots, indices 0 to 199, fixed in the layout
        ''' whether or not all are filled.
        ''' </summary>
        Public Const cNoOfRecs As Int16 = 200

        ''' <summary>
        ''' The managed array must be allocated with exactly cNoOfRecs elements before marshaling
        ''' out. On the way in, PtrToStructure creates it with that length.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> Public stAllClients() As stAllClientPositionData
        ''' <summary>
        ''' Long is 64-bit in Visual Basic, so this field adds 8 bytes after the array. It is stored
        ''' once per structure, not once per record.
        ''' </summary>
        Public LedgerBal As Long
        ''' <summary>
        ''' The count comes after LedgerBal, so its offset is 8 bytes later than in structures that
        ''' hold only an array and a count.
        ''' </summary>
        Public Pktcount As Integer

    End Structure

    ''' <summary>
    ''' This follows the same pattern with a smaller array: 150 stArbitrageRep3Data records followed
    ''' by a 4-byte count.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure stArbitrageRep3Response

        ''' <summary>
        ''' 150 slots means valid indices 0 to 149. Code that copies this buffer must size it from
        ''' this constant, not from the 200 used elsewhere.
        ''' </summary>
        Public Const cNoOfRecs As Int16 = 150

        ''' <summary>
        ''' Whenever it is marshaled out, the embedded array length must equal 150 exactly.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> Public ArbitrageRep3Data() As stArbitrageRep3Data
        ''' <summary>
        ''' The count field sits at byte offset 150 times the stArbitrageRep3Data size, adjusted
        ''' only by 2-byte alignment.
        ''' </summary>
        Public Pktcount As Integer
    End Structure

    ''' <summary>
    ''' This holds 100 stAlmM2MData records followed by a count. There is no ledger balance field,
    ''' unlike the client position responses.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure stAlmM2MResponse

        ''' <summary>
        ''' 100 slots give indices 0 to 99.
        ''' </summary>
        Public Const cNoOfRecs As Int16 = 100

        ''' <summary>
        ''' A structure created with New or left at its default has this array as Nothing until it
        ''' is allocated with cNoOfRecs elements.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> Public AlmM2MData() As stAlmM2MData
        Public Pktcount As Integer

    End Structure

    ''' <summary>
    ''' This holds 100 stAllSegClientPosnData records followed by a count. Its layout matches
    ''' stAlmM2MResponse except for the element type.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure stAllSegClientPosnResponse

        ''' <summary>
        ''' Valid indices run from 0 to 99. The constant is per structure, so changing it here
        ''' leaves the other response sizes unchanged.
        ''' </summary>
        Public Const cNoOfRecs As Int16 = 100

        ''' <summary>
        ''' The SizeConst value comes from cNoOfRecs, so changing the constant changes both the
        ''' allocation length callers should use and the marshaled block size together.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> Public stAllSegClData() As stAllSegClientPosnData
        Public Pktcount As Integer

    End Structure

    ''' <summary>
    ''' Despite the name pattern, this is also a response container: 200 stAllSegBranchwiseTO
    ''' records followed by a count.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure stAllSegmentBranchwiseTO

        ''' <summary>
        ''' 200 slots give indices 0 to 199.
        ''' </summary>
        Public Const cNoOfRecs As Int16 = 200

        ''' <summary>
        ''' The field is named Data instead of following the element-type name. Code that reads it
        ''' uses this exact name.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> Public Data() As stAllSegBranchwiseTO
        Public Pktcount As Integer

    End Structure

    ''' <summary>
    ''' This holds 200 stArbitrageReportVIII records followed by PktCount. The field is spelled with
    ''' a capital C here, as in stAllExpiryDatesResponse, unlike the Pktcount fields elsewhere.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure stArbitrageReportVIIIResponse

        ''' <summary>
        ''' 200 slots give indices 0 to 199.
        ''' </summary>
        Public Const cNoOfRecs As Int16 = 200

        ''' <summary>
        ''' The array field shares its name with the structure name prefix but holds
        ''' stArbitrageReportVIII elements. Its length must equal 200 when marshaled out.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> Public stArbitrageReportVIIIData() As stArbitrageReportVIII
        Public PktCount As Integer

    End Structure

    ''' <summary>
    ''' This holds 100 stAgeingData records followed by a count, with the same 2-byte packing as the
    ''' other responses.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure stAgeingResponse


        ''' <summary>
        ''' 100 slots give indices 0 to 99.
        ''' </summary>
        Public Const cNoOfRecs As Int16 = 100

        ''' <summary>
        ''' The array is named stBaseData even though its elements are stAgeingData. Code reaches
        ''' the records through this field name.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> Public stBaseData() As stAgeingData
        Public Pktcount As Integer
    End Structure

    ''' <summary>
    ''' This is the second structure with a ledger balance. It holds 100
    ''' stAllSegmentPosnResponseData records, then an 8-byte LedgerBal, then a 4-byte count.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure stAllSegmentPosnRepsonse

        ''' <summary>
        ''' 100 slots give indices 0 to 99. This is half the capacity of
        ''' stAllClientPositionResponse, even though both carry LedgerBal.
        ''' </summary>
        Public Const cNoOfRecs As Int16 = 100

        ''' <summary>
        ''' The embedded array length must equal cNoOfRecs exactly for StructureToPtr to succeed.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> Public stAllSegPosnRespData() As stAllSegmentPosnResponseData
        ''' <summary>
        ''' This is one 64-bit balance for the whole structure, placed directly after the 100
        ''' records with at most 2-byte alignment.
        ''' </summary>
        Public LedgerBal As Long
        ''' <summary>
        ''' The count is the last field, so it sits 8 bytes after the end of the array.
        ''' </summary>
        Public Pktcount As Integer

    End Structure

    ''' <summary>
    ''' This has the smallest capacity among these responses: 50 stAlmData records followed by a
    ''' count.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure stAlmResponse

        ''' <summary>
        ''' 50 slots give indices 0 to 49. Reading index 50 or beyond raises
        ''' IndexOutOfRangeException.
        ''' </summary>
        Public Const cNoOfRecs As Int16 = 50

        ''' <summary>
        ''' Like every array here, this stays Nothing in a default instance until it is allocated
        ''' with cNoOfRecs elements or filled by PtrToStructure.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> Public AllData() As stAlmData
        ''' <summary>
        ''' The count follows 50 stAlmData records, so its offset is 50 times the element size,
        ''' adjusted only by 2-byte alignment.
        ''' </summary>
        Public Pktcount As Integer

    End Structure

End Module
