' Defines the fixed-size byte images of report response packets. Each response structure holds one
' inline array of report records followed by an Integer count. Sequential layout with 2-byte
' packing makes a structure's marshaled size depend only on its capacity constant and its record
' type, and both ends of the exchange must agree on all three. A packet is converted between
' managed and unmanaged memory as a whole. stMenu stands apart as a plain menu descriptor with no
' marshaling attributes. Option Strict Off allows implicit narrowing conversions and late binding
' anywhere in this file.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

Partial Public Module mdlStructures

    ''' <summary>
    ''' Menu entry descriptor that carries no packing or marshaling attributes, unlike every
    ''' response structure below. Dim fields inside a Structure are Public by default, so all of
    ''' these members are freely settable.
    ''' </summary>
    Structure stMenu
        Dim Name As String
        Dim Caption As String
        Dim Seg As Custom.ExchSegment
        Dim Type As mdlFileImport.UploadCategory
        ''' <summary>
        ''' Twelve free-form string slots; like any String field of a Structure, each stays Nothing
        ''' until it is assigned.
        ''' </summary>
        Dim Param1 As String
        Dim Param2 As String
        Dim Param3 As String
        Dim Param4 As String
        Dim Param5 As String
        Dim Param6 As String
        Dim Param7 As String
        Dim Param8 As String
        Dim Param9 As String
        Dim Param10 As String
        Dim Param11 As String
        Dim Param12 As String
    End Structure

#Region " All Other Reports Structure"

    ''' <summary>
    ''' Pack:=2 caps field alignment at 2 bytes. Pktcount therefore starts at the first even offset
    ''' after the record array instead of being padded to a 4-byte boundary, and the marshaled size
    ''' is 50 times the packed record size plus the 4 bytes of the count.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stNCDEXRepResponse
        ''' <summary>
        ''' Capacity of the record array, fed into SizeConst below; changing it changes the packet's
        ''' byte size, so sender and receiver must use the same value.
        ''' </summary>
        Public Const cNoOfRecs As Short = 50

        ''' <summary>
        ''' ByValArray embeds the records inline rather than as a pointer. The managed array must be
        ''' allocated with exactly SizeConst elements before the structure is marshaled, because the
        ''' marshaler rejects an embedded array whose length differs from the declared one. A
        ''' default-constructed structure holds Nothing here.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
            Public NCDEXRepData() As stNCDEXRepData
        ''' <summary>
        ''' Trailing 4-byte count placed after all record slots. Where the inline notes below say
        ''' so, it carries the number of filled slots when a packet holds fewer records than its
        ''' capacity, so readers should stop there rather than walk every slot.
        ''' </summary>
        Public Pktcount As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stMCXRepResponse
        Public Const cNoOfRecs As Short = 50

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
            Public MCXRepData() As stMCXRepData
        Public Pktcount As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stMarketPosnResponse
        Public Const cNoOfRecs As Short = 50

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
            Public MktPosn() As stMarketPosn
        Public PktCount As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stMarketTurnOverResponse
        ''' <summary>
        ''' Only 10 records per packet. A 25-row turnover report therefore spans three packets
        ''' holding 10, 10 and 5 records.
        ''' </summary>
        Public Const cNoOfRecs As Short = 10

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
            Public stMktTOData() As stMarketTurnOverData
        Public Pktcount As Integer
    End Structure

    ''' <summary>
    ''' Declared with no access modifier, so inside the module this structure defaults to Friend and
    ''' is visible only within its assembly, unlike its Public neighbours.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stGalvetroResponse
        Public Const cNoOfRecs As Short = 50

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
            Public GalvetroResp() As stGalvetroResp
        Public Pktcount As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stJMMarginRepIResponse
        ''' <summary>
        ''' 20 margin records per packet, well below the 50 used by the neighbouring report
        ''' responses.
        ''' </summary>
        Public Const cNoOfRecs As Short = 20

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
            Public stJMMrgRepIData() As stJMMrgRepIData
        Public Pktcount As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stJMRiskReportDataResponse
        Public Const cNoOfRecs As Short = 50

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
            Public stJMRiskData() As stJMRiskReportData
        Public Pktcount As Integer
    End Structure

#End Region

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stOpenInterestResponse
        ''' <summary>
        ''' With 100 slots, a 250-record report fills two packets and leaves 50 records in a third,
        ''' whose PktCount is then 50 by the note below. The 50 unused slots still occupy bytes in
        ''' the marshaled image.
        ''' </summary>
        Public Const cNoOfRecs As Short = 100

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
            Public stOIData() As stOpenInterestData

        Public PktCount As Integer 'if no of records is less than 100
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stScripWiseOpnIntersetResponse

        Public Const cNoOfRecs As Short = 100

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
            Public stScripWiseOpnInt() As stScripWiseOpnInterestData

        Public PktCount As Integer 'if no of records is less than 100
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stStockFutureResponse

        ''' <summary>
        ''' 40 records of stStockFutureRes at 96 bytes each give 3840 bytes, so with the trailing
        ''' count the marshaled packet is 3844 bytes.
        ''' </summary>
        Public Const cNoOfRecs As Short = 40

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public StockFuture() As stStockFutureRes


        Public Pktcount As Integer
    End Structure

    ''' <summary>
    ''' Record of twelve VB Long values, each 8 bytes, in four groups by prefix: stock, future and
    ''' average, each with previous balance, today's, net and trade figures. Every field has the
    ''' same width, so Pack:=2 adds no padding and the record is exactly 96 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stStockFutureRes
        Public StockPrevBal As Long
        Public StockTodays As Long
        Public StockNet As Long
        Public StockTrade As Long
        Public FutPreBal As Long
        Public FutTodays As Long
        Public FutNet As Long
        Public FutTrade As Long
        Public AvgPreBal As Long
        Public AvgTodays As Long
        Public AvgNet As Long
        Public AvgTrade As Long
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stRelDataResponse
        Public Const cNoOfRecs As Short = 50

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public stRelData() As stRelClientData

        Public PktCount As Integer 'pkt by pkt resp
    End Structure


    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stOptionGreekResponse
        Public Const cNoOfRecs As Short = 40

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public OptionGreek() As StOptionGreekRes

        Public Pktcount As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stOpenInterestAnalysisResponse

        Public Const cNoOfRecs As Short = 40

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public OpenInetrestAnalysis() As stOpenInetrestAnalysisRes

        Public Pktcount As Integer

    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stShortageReportResponse
        ''' <summary>
        ''' 150 slots, the same capacity as stShortageReportCommResponse, while the currency variant
        ''' uses 200. Buffers for shortage reports must therefore be sized from the constant of the
        ''' matching structure.
        ''' </summary>
        Public Const cNoOfRecs As Short = 150

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public stShortRepData() As stShortageReportData

        Public Pktcount As Integer

    End Structure


    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stZonalRemarksResp
        Public Const cNoOfRecs As Short = 100

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
            Public stData() As stZonalRemarksData

        Public Pktcount As Integer 'if records are < 100


    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stRemarksResp
        ''' <summary>
        ''' Only five remarks per packet, so a list of more than five remarks spans several packets.
        ''' </summary>
        Public Const cNoOfRecs As Short = 5

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
           Public stData() As stRemarks

        Public Pktcount As Integer


    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stRealTimeRiskDataResponse
        ''' <summary>
        ''' The note below applies to Pktcount, which keeps its place after all 100 record slots
        ''' regardless of how many are filled.
        ''' </summary>
        Public Const cNoOfRecs As Short = 100
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public stSRealTime() As stRealTimeRiskData

        'if records are < 100
        Public Pktcount As Integer


    End Structure


    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stVenSummResponse
        ''' <summary>
        ''' 200 slots, the largest capacity in this module. For a given record size, this response
        ''' and the other 200-record responses yield the biggest packets.
        ''' </summary>
        Public Const cNoOfRecs As Short = 200

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
            Public SummData() As stVenSummData

        Public Pktcount As Integer 'if no of records is less than 200

    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stNFNOSegResponse
        Public Const cNoOfRecs As Short = 40

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
           Public NFNOSegment() As stNFNOSegment

        Public Pktcount As Integer

    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stAlvomexGrossMargin
        ''' <summary>
        ''' Named without a Response suffix but built the same way: 200 record slots followed by a
        ''' count.
        ''' </summary>
        Public Const cNoOfRecs As Short = 200

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
            Public stAlvomexGrossMarginDt() As stAlvomexGrossMargindata

        Public Pktcount As Integer 'if no of records is less than 200
    End Structure


    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stXM2MResponse
        Public Const cNoOfRecs As Short = 50
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
            Public XM2MData() As stXM2MData

        Public Pktcount As Integer


    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stVENCombinedReportResponse
        Public Const cNoOfRecs As Short = 100
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
            Public stCombData() As stCombReportData

        Public Pktcount As Integer 'if records are < 100
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stVENCombinedReportIIResponse
        Public Const cNoOfRecs As Short = 30
        ''' <summary>
        ''' Ten raw bytes placed before the records, giving a fixed 10-byte header in the packet
        ''' image. Being Private with no accessor in this structure, its content moves only through
        ''' marshaling.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
            Private _ClientCode() As Byte
        ''' <summary>
        ''' Records start at byte offset 10, right after the client-code bytes. 10 is even, so
        ''' Pack:=2 adds no padding between the two fields.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
            Public stCombIIData() As stCombReportIIData

        Public Pktcount As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stScripWiseQtyResponse
        Public Const cNoOfRecs As Short = 200
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
            Public stScripData() As stScripWiseQtyData

        Public Pktcount As Integer
    End Structure


    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stLatestSPANResponse
        ''' <summary>
        ''' MaxLatestSPANPkt below re-exports this value widened to Integer, so a change here moves
        ''' that constant as well.
        ''' </summary>
        Public Const cNoOfRecs As Short = 100
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
           Public stLatestSPAN() As stLatestSPANData

        Public PktCount As Integer 'if records are < 100
    End Structure
    ''' <summary>
    ''' Records per stLatestSPANResponse packet.
    ''' </summary>
    Public Const MaxLatestSPANPkt As Integer = stLatestSPANResponse.cNoOfRecs

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stNSECurrencyLatestSPANResponse
        ''' <summary>
        ''' 200 slots against 100 for stLatestSPANResponse, so the two SPAN packet types differ in
        ''' size and cannot be read with each other's layout.
        ''' </summary>
        Public Const cNoOfRecs As Short = 200
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
           Public stCurrnseSPANdata() As stNSECurrencyLatestSPANData

        Public PktCount As Integer 'if records are < 200

    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stElmeVexCashFNOMgnCoverResponse
        Public Const cNoOfRecs As Short = 100
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
          Public stElmeVexCashFNOMgnCover() As stElmeVexCashFNOMgnCoverData

        Public PktCount As Integer 'if records are < 100

    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stSummaryReportRepsonse
        Public Const cNoOfRecs As Short = 50
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
            Public SummaryData() As stSummaryData

        Public Pktcount As Integer
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stMargin_CommDataResponse
        Public Const cNoOfRecs As Short = 100
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
            Public oMargin_CommData() As stMargin_CommData

        Public PktCount As Integer 'if records are < 100

    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stMargin_ShortFallCURRFO
        Public Const cNoOfRecs As Short = 100
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
            Public oMargin_ShortFallCURRFOData() As stMargin_ShortFallCURRFOData

        Public PktCount As Integer 'if records are < 100

    End Structure


    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stTradingHighlightsResponse
        ''' <summary>
        ''' Declared as Integer rather than Short like the other capacities. SizeConst takes an
        ''' Integer either way, so the array is sized the same.
        ''' </summary>
        Public Const cNoOfRecs As Integer = 10
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
            Public stCrflsummData() As stTradingHighlightsData

        Public Pktcount As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stBelviroM2MReportIIIResponse
        ''' <summary>
        ''' With 180 slots, a 400-record report arrives as packets of 180, 180 and 40 records.
        ''' </summary>
        Public Const cNoOfRecs As Short = 180
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
            Public stBelviroM2MData() As stBelviroM2MData

        Public Pktcount As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stAlvomexCombinedM2MReportResponse
        Public Const cNoOfRecs As Short = 200
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
            Public stAlvomexCombM2MDt() As stAlvomexCombM2MData

        Public Pktcount As Integer


    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stTotalsecuritesResponse
        Public Const cNoOfRecs As Short = 150
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
            Public stTotalsecuritesData() As stTotalsecurites

        Public PktCount As Integer 'if records are < 150

    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stStocksTrendsResponse
        Public Const cNoOfRecs As Short = 100
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
           Public stStockData() As stStocksTrendsData

        Public Pktcount As Integer

    End Structure


    ''' <summary>
    ''' Like stGalvetroResponse, this structure has no access modifier and is therefore Friend.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stShortageReportCommResponse
        Public Const cNoOfRecs As Short = 150
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
           Public stShortRepCommData() As stShortageReportCommData
        Public Pktcount As Integer 'no of records < cnoofrecs
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stShortageReportCurrResponse
        ''' <summary>
        ''' The note on Pktcount refers to this structure's own constant, which here is 200 rather
        ''' than the 150 of the commodity shortage response.
        ''' </summary>
        Public Const cNoOfRecs As Short = 200
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
            Public stShortRepCurrData() As stShortageReportCurrData
        Public Pktcount As Integer 'no of records < cnoofrecs
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stVenFNOM2MSummaryResponse
        Public Const cNoOfRecs As Short = 200
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
           Public stVenM2MData() As stVenFNOM2MSummary
        Public Pktcount As Integer 'no of records < cnoofrecs
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stKYNFNOM2MSummaryResponse
        Public Const cNoOfRecs As Short = 200
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
           Public stKYNM2MData() As stKYNFNOM2MSummary
        Public Pktcount As Integer 'no of records < cnoofrecs
    End Structure

    ''' <summary>
    ''' Despite the name, this is a response packet of the same shape as the others: 200
    ''' stOptionData slots and a trailing count.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stOptionPremium
        Public Const cNoOfRecs As Short = 200
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
            Public stOptionDt() As stOptionData
        Public Pktcount As Integer 'no of records < cnoofrecs
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stNSEMCXReportResponse
        Public Const cNoOfRecs As Short = 150
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
            Public stNSEMCXReport() As stNSEMCX

        Public PktCount As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stNSEMCXSummaryDetailsReportResponse

        Public Const cNoOfRecs As Short = 200
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
            Public stNSEMCXSummaryDetailsReport() As stNSEMCXSummaryDetails

        Public PktCount As Integer 'if no of records are less than 200
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stSmsreport
        Public Const cNoOfRecs As Short = 200
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
            Public SmsreportData() As stSmsreportData

        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' A response packet again without a Response suffix: 100 record slots, then the count.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stMINEZOShortMargin
        Public Const cNoOfRecs As Short = 100
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
            Public MINEZOShortMargindata() As stMINEZOShortMarginData

        Public Pktcount As Integer 'if records are < 100

    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stVenMarginSortfallResponse
        Public Const cNoOfRecs As Short = 50
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
           Public VenMarginSortfall() As stVenMarginSortfall

        Public Pktcount As Integer


    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stdailyalerts
        ''' <summary>
        ''' 20 alerts per packet, so a day with 45 alerts needs three packets holding 20, 20 and 5
        ''' records.
        ''' </summary>
        Public Const cNoOfRecs As Short = 20
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
            Public DailyAlertsData() As stdailyalertsdata

        Public Pktcount As Integer 'if records are < 20

    End Structure


    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stNetPositionSymbolWiseResponse
        Public Const cNoOfRecs As Short = 100
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
            Public stNetPositionSymbolWiseData() As stNetPositionSymbolWise
        Public PktCount As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stMarketBulkDealsResponse
        Public Const cNoOfRecs As Short = 100
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
            Public stMrBulkDealData() As stMarketBulkDealData
        Public Pktcount As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stMarketGainerLosersResponse
        Public Const cNoOfRecs As Short = 100
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
            Public stMrGLData() As stMarketGainerLoserData
        Public Pktcount As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stNewAgeingDataResponse
        ''' <summary>
        ''' 60 ageing records per packet, a capacity used by no other structure here.
        ''' </summary>
        Public Const cNoOfRecs As Short = 60
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
            Public stAgeingData() As stNewAgeingData
        Public PktCount As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stTradingMemberLimitResponse

        Public Const cNoOfRecs As Short = 50
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
            Public stTMLimitData() As stTradingMemberLimitData
        Public PktCount As Integer

    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stTradingMemberReponse

        ''' <summary>
        ''' Named NoOfRecs rather than cNoOfRecs as in every other response structure here, so code
        ''' that refers to the capacity by name must use this spelling for this type.
        ''' </summary>
        Public Const NoOfRecs As Short = 100
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=NoOfRecs)> _
            Public stTrdMemberDt() As stTradingMemberData

        Public PktCount As Integer 'if records are < 100

    End Structure
End Module
