' Declares the fixed-layout request and response payloads and the code enums used with them. Most
' payloads use Sequential layout with Pack:=2, so fields follow in declaration order and are never
' aligned past 2 bytes. Each embedded array is marshalled inline with a fixed length, usually
' taken from the type's cNoOfRecs constant. Code that converts these with Marshal must therefore
' fill each array with exactly that many elements, and unused slots still take up bytes. Several
' enums give more than one name to the same number.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.CompilerServices
Imports ClientServer

Partial Public Module mdlStructures

    ''' <summary>
    ''' This structure has no StructLayout attribute, so the VB default applies: Sequential layout
    ''' with natural packing rather than the 2-byte packing used below.
    ''' </summary>
    Public Structure NSEIndices
        Public IndexID As IndicesNameEnum
        Public Time As UInteger
        Public IndexValue As UInteger
        Public NoOfUpMoves As UInteger
        Public NoOfDownMoves As UInteger
        Public ClosingIndex As UInteger
    End Structure

    ''' <summary>
    ''' At most 125 records fit in one packet, and the struct's size is always 125 records plus 4
    ''' bytes for Pktcount, however many records are filled.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> Public Structure NetMarginBrWiseResponse
        Public Const cNoOfRecs As Short = 125
        ''' <summary>
        ''' ByValArray stores the elements inline. If the array holds a different number of elements
        ''' than SizeConst, Marshal.StructureToPtr throws instead of padding or cutting the array.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> Public NetMarginBrWiseData() As NetMarginBrWiseData
        Public Pktcount As Integer
    End Structure

    ''' <summary>
    ''' This uses the same record type as NetMarginBrWiseResponse but only 75 slots per packet, so
    ''' the two layouts differ in size and can't be swapped.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> Public Structure NetMarginAllBrResponse
        Public Const cNoOfRecs As Short = 75
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> Public NetMarginBrWiseData() As NetMarginBrWiseData
        Public Pktcount As Integer
    End Structure

    ''' <summary>
    ''' Each packet carries up to 150 SummaryData records followed by a 4-byte count.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> Public Structure SummaryReportResponse
        Public Const cNoOfRecs As Short = 150
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> Public SummaryData() As SummaryData
        Public Pktcount As Integer
    End Structure

    ''' <summary>
    ''' The record limit here is 200. Note the field is spelled PktCount, not Pktcount.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> Public Structure TerminalSummaryResponse
        Public Const cNoOfRecs As Short = 200
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> Public TerminalData() As stTerminalDetails
        Public PktCount As Integer
    End Structure

    ''' <summary>
    ''' The packet ends with a one-byte isLastPacket flag instead of a 4-byte count. With Pack:=2, a
    ''' trailing byte after an even-sized block adds one padding byte.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> Public Structure RiskyClientRes
        Public Const cNoOfRecs As Short = 50
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> Public RiskyClientsData() As RiskyClientData
        Public isLastPacket As Byte
    End Structure

    ''' <summary>
    ''' This holds one RiskyClientData embedded directly, followed by the same last-packet byte as
    ''' RiskyClientRes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> Public Structure SingleRiskyClientRes
        <MarshalAs(UnmanagedType.Struct)> Public RiskyClientsData As RiskyClientData
        Public isLastPacket As Byte
    End Structure

    ''' <summary>
    ''' Two 4-byte integers with no padding, so this struct marshals to exactly 8 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> Public Structure MiretorClientDetReqMaalPhodo
        Public iFrom As Integer
        Public iTo As Integer
    End Structure

    ''' <summary>
    ''' The segment value comes after the count. Its size depends on eSegment1's underlying type,
    ''' which changes the total layout size.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> Public Structure VelveFenPhodoFile
        Public Const cNoOfRecs As Short = 50
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> Public Data() As VelveFenPhodoFileData
        Public Pktcount As Integer
        ''' <summary>
        ''' The segment sits at the end, so every one of the 50 data slots precedes it in the byte
        ''' image.
        ''' </summary>
        Public eSegmentType As eSegment1
    End Structure


    <StructLayout(LayoutKind.Sequential, Pack:=2)> Public Structure NewClientRes
        Public Const cNoOfRecs As Short = 50
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> Public NewClnt() As NewClient
        Public PktCount As Integer
    End Structure


    ''' <summary>
    ''' This holds a single Short, so it marshals to 2 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> Public Structure VarMargin
        Public seg As Short
    End Structure

    ''' <summary>
    ''' No StructLayout attribute, so default packing applies. The header is embedded by value ahead
    ''' of the scrip code.
    ''' </summary>
    Public Structure OI_ScripChangeRequest
        <MarshalAs(UnmanagedType.Struct)> Public MsgHeader As MSG_HEADER
        Public ScripCode As UInteger
    End Structure

    Public Structure RTNodeClickInfo
        Public EntityID As String
        Public Eth As Integer
    End Structure

    ''' <summary>
    ''' Default packing pads after iLastPkt so that the Int64 starts on an 8-byte boundary. Always
    ''' 10 ClientVersion slots follow.
    ''' </summary>
    Public Structure VersionDetails
        Public Const cNoOfRecs As Short = 10
        Public iLastPkt As Short  'u will increment it by 1 each time u r sync'g versions
        Public iDtUpdated As Int64
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> Public ClientVersion() As ClientVersion
    End Structure

    ''' <summary>
    ''' Default packing applies, so padding may fall between NoOfScrips and the UInt32 array.
    ''' </summary>
    Public Structure ScripDetailRequest
        <MarshalAs(UnmanagedType.Struct)> Public MsgHeader As MSG_HEADER
        Public NoOfScrips As Short
        ''' <summary>
        ''' Exactly 100 codes are always marshalled, 400 bytes in all, whatever NoOfScrips holds.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> Public ScripCode() As UInt32
        Public DownloadComplete As Byte
    End Structure

    ''' <summary>
    ''' Stored as a Short. Several names below share a value, so comparing or using Select Case on
    ''' ADD also matches Added and Insert.
    ''' </summary>
    Public Enum eAMDFlag As Short
        ADD = 1
        ''' <summary>
        ''' Aliases make ToString on an aliased value return one of the sharing names, which may not
        ''' be the one the caller wrote.
        ''' </summary>
        Added = ADD
        Insert = ADD
        MODIFY = 2
        Updated = MODIFY
        DELETE = 3
        VIEW = 4
        ViewAll = 5
        Browse = 6
        BrowseData = 7
        FillPart = 8
        FillPart1 = 9
        IPO = 10
        Levis = 11
        PMLA = 12
    End Enum

    ''' <summary>
    ''' Outcome of a login check, read as the response's Success flag.
    ''' </summary>
    Public Enum Enum_SuccessCode As Byte
        ''' <summary>
        ''' The underlying type is Byte, so the value fits in a single-byte field of a packed
        ''' response.
        ''' </summary>
        SessionAlreadyBigin = 0
        RequestProcessedAndSuccessfull = 1
    End Enum

    ''' <summary>
    ''' These values start at 0, so a zero-initialised field reads as Login.
    ''' </summary>
    Public Enum eAction2Perform As Integer
        Login = 0
        FirstTimeLogin = 1
        AdminChangedPwd = 2
        ChangePwd = 3
    End Enum

    ''' <summary>
    ''' None = 0 is what a new or zeroed field holds before a real status is set.
    ''' </summary>
    Public Enum eClientStatus As Integer
        None = 0
        Active = 1
        Inactive = 2
        Closed = 3
        Deleted = 4
    End Enum

    Public Enum eCustomerType As Integer
        None = 0
        Offline = 1
        Online = 2
        Third = 3
        NEAT = 6
        BSE = 7
    End Enum

    ''' <summary>
    ''' Stored as a Short. All is negative, so it can't clash with any real instrument code.
    ''' </summary>
    Public Enum eInstType As Short
        ''' <summary>
        ''' -1 is a filter value meaning every instrument type, not an instrument kind of its own.
        ''' </summary>
        All = -1
        Futures = 0
        Calls = 1
        Puts = 2
        Spread = 3
    End Enum

    Public Enum eMaalPhodoType1 As Integer
        Normal = 0
        T30 = 1
        T7 = 2
    End Enum

    ''' <summary>
    ''' Several aliases resolve to 1, for example ContractMaster = eClient = ClientMaster. Code that
    ''' switches on these values must treat those names as one case.
    ''' </summary>
    Public Enum eMasterData As Short
        ClientMaster = 1
        CMTMLink = 2
        MemberExchange = 3
        AlertDetails = 4
        HolidayMaster = 5
        TenderMaster = 6
        ''' <summary>
        ''' These aliases are defined in terms of the earlier members, so changing ClientMaster,
        ''' MemberExchange, HolidayMaster or TenderMaster also changes every alias chained to it.
        ''' </summary>
        eClient = ClientMaster
        MemberMaster = MemberExchange
        SegWiseHoliday = HolidayMaster
        HoldayMaster = HolidayMaster
        TenderSymbol = TenderMaster
        ContractMaster = eClient
        TerminalMaster = 8
        BlackList = 9
        Brokerage = 10
    End Enum

    ''' <summary>
    ''' These values run unbroken from 0 to 101, so each report name maps to its own number, and the
    ''' numbers must not be renumbered once other code stores or sends them.
    ''' </summary>
    Public Enum eReportType As Integer
        ClCombinedPosn = 0
        CombinedScripWiseFNOQty = 1
        CombinedScripWiseCashQty = 2
        FNOScripWiseMktPosn = 3
        FNOM2MSummaryV = 4
        DGCXSummaryI = 5
        DorlalixDueReport = 6
        ArbitrageReport1 = 7
        ArbitrageReportISectorWise = 8
        ArbitrageReport3 = 9
        grWiseArbitrageReportIII = 10
        ArbitrageReport6 = 11
        BrWiseCashSummary = 12
        BrWiseFNOSummary = 13
        BrWiseFNOM2MSummary = 14
        CrossTrades = 15
        CommCrossTrades = 16
        SelfTrades = 17
        CommSelfTrades = 18
        BSEGroupWiseCashQty = 19
        BrWiseLedBalHistory = 20
        CurrBrWiseLedBalHistory = 21
        MCXCurrBrWiseLedBalHistory = 22
        MCXBrWiseLedBalHistory = 23
        NCDEXBrWiseLedBalHistory = 24
        CombinedScripWiseCommQty = 25
        CombinedScripWiseCurrQty = 26
        CircuitObservation = 27
        CircuitObservationII = 28
        CommArbritage3 = 29
        CommArbritageI = 30
        CurrArbritageI = 31
        CommBrWiseSummary = 32
        MCXNCDEXSummary = 33
        NseBseCommSummary = 34
        SRECommodityMarginSummaryII = 35
        CombMgnMonitor = 36
        IlliquidScripsummary = 37
        ClientExchSummary = 38
        ScripWiseOpenInterest = 39
        DebitDetailsNB = 40
        NSEMCXSummary = 41
        MCXCurrM2MSummary = 42
        NSECurrM2MSummary = 43
        NetPositionSymbolWise = 44
        FNOM2MBSEFNOSummaryV = 45
        MarginCalcNewEq = 46
        MarginCalcNewComm = 47
        MarginCalcNewCurr = 48
        MarginCalcNewNCDEXComm = 49
        MCXSXFNOM2MSummaryV = 50
        CombinedScripWiseMCXSXFNOQty = 51
        CombinedScripWiseMCXSXCashQty = 52
        BrWiseMCXSXFNOSummary = 53
        MarginCalcNewMCXCurr = 54
        AllCommoditySummary = 55
        DGCXAllClientPosnBOD = 56
        RMMISDATA = 57
        MisReport = 58
        ExchWiseMisReport = 59
        RMPerf = 60
        DateRange = 61
        MonthTODate = 62
        YearTodate = 63
        DealerwiseCombinedCommScripQty = 64
        CurrBrWiseSummary = 65
        Comment = 66
        CurrCrossTrades = 67
        CurrSelfTrades = 68
        Arbitrage3Curr = 69
        BanScripProSummary = 70
        PledgeReportI = 71
        PledgeReportII = 72
        PledgeReportIII = 73
        ScripAnalysis = 74
        FnoM2MSummaryVNew = 75
        FNOM2MSummaryVI = 76
        MaalPhodoNew = 77
        ScripConcentration = 78
        DorlalixCombinedReportII = 79
        MTFLiveReport = 80
        TradingWithoutMoney = 81
        TwoThreeLegReport = 82
        CombineMarginReport = 83
        AgeingReport = 84
        AntimoneyLaundering = 85
        UnPledgeReportI = 86
        OptionGreek = 87
        GreekCalculator = 88
        PledgeReportV = 89
        RiskManager = 90
        RiskViewer = 91
        BSESXM2MSummary = 92
        NSEBSESummary = 93
        ScripConcentAnalysis = 94
        Pledge1 = 95
        Pledge2 = 96
        BranchwiseTurnover = 97
        SquareOfReport = 98
        PhysicalDelivery = 99
        Report3 = 100
        Report4 = 101
    End Enum

End Module
