Imports System.Runtime.InteropServices
Partial Public Module mdlStructures
    ''' <summary>
    ''' Pack:=2 limits alignment to two bytes, so PktCount begins right after the array's bytes,
    ''' rounded up to an even offset instead of a four-byte boundary. For example, if one
    ''' stArbitrageReportVI marshals to 30 bytes, the 120 slots take 3600 bytes, PktCount sits at
    ''' offset 3600, and the record is 3604 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stArbitrageReportVIResponse
        ''' <summary>
        ''' It has to be a Const because MarshalAs accepts only compile-time values. Changing it
        ''' changes the byte size of the whole record and moves every offset after the array.
        ''' </summary>
        Public Const cNoOfRecs As Short = 120
        ''' <summary>
        ''' ByValArray places the elements inline instead of as a pointer. When the structure is
        ''' marshalled out, the managed array must hold cNoOfRecs elements, because a shorter array
        ''' does not match the declared length of the layout.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public stArbitrageReportVIData() As stArbitrageReportVI
        ''' <summary>
        ''' This is read from the four bytes immediately after the last array slot. The byte image
        ''' always spans all 120 slots, whatever this value holds, so the array's length says
        ''' nothing about how many slots carry data.
        ''' </summary>
        Public PktCount As Integer
    End Structure
    ''' <summary>
    ''' This follows the same layout rule with 100 slots, so Pktcount sits at 100 times the
    ''' marshalled size of one stArbritage1DetailsData element.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stArbritage1Details
        Public Const cNoOfRecs As Short = 100
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public Data() As stArbritage1DetailsData
        ''' <summary>
        ''' VB treats Pktcount and PktCount as the same name, but reflection and serializers that
        ''' match names case-sensitively see them as different fields across these response types.
        ''' </summary>
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' There are 150 inline slots, so the trailing count field starts at 150 element sizes, rounded
    ''' to an even offset.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stEVNOBEXCombinedCommodityResponse
        Public Const cNoOfRecs As Short = 150
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public stEVNOBEXCombinedCommodityData() As stEVNOBEXCombinedCommodity
        Public PktCount As Integer
    End Structure
    ''' <summary>
    ''' At 50 slots, this is one of the smaller packets in the module. Its Pktcount follows 50
    ''' stDealerCodes images.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stEVNOBEXDealerMaster
        Public Const cNoOfRecs As Short = 50
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public Data() As stDealerCodes
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' It holds 40 inline stBPTRMS slots. With fewer slots, the array makes up a smaller share of
    ''' the record than in the 200-slot responses.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stBPTRMSReport
        Public Const cNoOfRecs As Short = 40
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public NFNOSegment() As stBPTRMS
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' There are 100 slots, and the Int32 after them completes the record.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stBillDetailsResponse
        Public Const cNoOfRecs As Short = 100
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public OStdtBillDetails() As stdtBillDetails
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' VB named arguments are case-insensitive, so SizeConst here and sizeconst elsewhere set the
    ''' same attribute parameter.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stBrFNOM2MSummaryResponse
        Public Const cNoOfRecs As Short = 200
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public BrM2MSummary() As stBrM2MSummary
        Public PktCount As Integer
    End Structure
    ''' <summary>
    ''' There are 60 slots. For example, with 50-byte elements, PktCount sits at offset 3000 and the
    ''' record is 3004 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stBranchObligResponse
        Public Const cNoOfRecs As Short = 60
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public stObligationData() As stBranchObligData
        Public PktCount As Integer
    End Structure
    ''' <summary>
    ''' It has 100 stBranchWiseScripConReport slots, laid out back to back with 2-byte packing.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stBranchWiseScripConReportResponse
        Public Const cNoOfRecs As Short = 100
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public stData() As stBranchWiseScripConReport
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' There are 200 slots, the largest count used in this module. The record grows by 200 bytes
    ''' for every byte added to stCONCashSummaryData.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stCONCashSummaryResponse
        Public Const cNoOfRecs As Short = 200
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public stSummData() As stCONCashSummaryData
        Public PktCount As Integer
    End Structure
    ''' <summary>
    ''' There are 100 slots, then Pktcount.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stCONConsolidateResponse
        Public Const cNoOfRecs As Short = 100
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public CONFNOData() As stCONConsolidateData
        Public Pktcount As Integer
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stCONM2MResponse
        Public Const cNoOfRecs As Short = 200
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public CM2MData() As stCONM2MData
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' There are 200 slots. The field shares its stem with the element type, but the field name
    ''' ends without the Data suffix.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stCURRENCYLATESTSPANResponse
        Public Const cNoOfRecs As Short = 200
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public stCURRENCYLATESTSPAN() As stCURRENCYLATESTSPANData
        Public PktCount As Integer
    End Structure
    ''' <summary>
    ''' This one is named like a detail record, but it is a packet: 50 stCashHoldingDetailData slots
    ''' followed by Pktcount.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stCashHoldingDetail
        Public Const cNoOfRecs As Short = 50
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public stCashHoldingData() As stCashHoldingDetailData
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' At 10 slots, this is the smallest array here, so Pktcount sits at just 10 element sizes into
    ''' the record.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stCircuitFilterSummaryResponse
        Public Const cNoOfRecs As Short = 10
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public stCrflsummData() As stCircuitFilterSummaryData
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' There are 200 stCircuitObservationData slots, then Pktcount.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stCircuitObservationResponse
        Public Const cNoOfRecs As Short = 200
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public stCirObvData() As stCircuitObservationData
        Public Pktcount As Integer
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stClBODetailsResponse
        Public Const cNoOfRecs As Short = 100
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public stCLBOData() As stClBODetails
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' A Short follows Pktcount. Under Pack:=2, iSent lands at array bytes plus 4 with no padding,
    ''' and the record is array bytes plus 6. For example, 200 elements of 40 bytes give 8000 bytes,
    ''' Pktcount at 8000, iSent at 8004, and a total of 8006.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stClLedBalDataRespone
        Public Const cNoOfRecs As Short = 200
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public stClLedBal() As stClData
        Public Pktcount As Integer
        ''' <summary>
        ''' As a 2-byte field, it ends the record on an even offset, so Pack:=2 adds no tail padding
        ''' after it.
        ''' </summary>
        Public iSent As Short
    End Structure
    ''' <summary>
    ''' This uses the common shape with 200 slots and no field after Pktcount, unlike the
    ''' current-balance response above.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stClLedBalHistoryResponse
        Public Const cNoOfRecs As Short = 200
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public stLedBalData() As stClLedBalHistoryData
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' There are 60 stClientSummaryData slots.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stClSummaryDataResponse
        Public Const cNoOfRecs As Short = 60
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public stSummData() As stClientSummaryData
        Public PktCount As Integer
    End Structure
    ''' <summary>
    ''' This has the same three-part shape as stClLedBalDataRespone: 200 slots, an Int32, then a
    ''' Short at array bytes plus 4.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stClientDataResponse
        Public Const cNoOfRecs As Short = 200
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public stClData() As stClientData
        Public Pktcount As Integer
        Public iSent As Short
    End Structure
    ''' <summary>
    ''' This has no layout or MarshalAs attributes and holds a managed DataTable reference. Unlike
    ''' its neighbours, it is not a fixed byte record.
    ''' </summary>
    Public Structure stClientDetails
        Public dtClientData As DataTable
        ''' <summary>
        ''' A VB Long is 64 bits wide, so this holds values beyond the Int32 range used by the
        ''' packet count fields.
        ''' </summary>
        Public LedgerBal As Long
    End Structure
    ''' <summary>
    ''' There are 150 stClientExchSummaryDetails slots.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stClientExchSummaryDetailsResponse
        Public Const cNoOfRecs As Short = 150
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public stClExchData() As stClientExchSummaryDetails
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' There are 150 slots, matching the detail response above, so both records carry the same
    ''' number of elements per packet.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stClientExchSummaryResponse
        Public Const cNoOfRecs As Short = 150
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public stClExchata() As stClientExchSummaryData
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' There are 100 stClientExposureReport slots, then Pktcount.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stClientExposureReportResponse
        Public Const cNoOfRecs As Short = 100
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public stData() As stClientExposureReport
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' There are 150 stClientPositionData slots.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stClientPositionDataResponse
        Public Const cNoOfRecs As Short = 150
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public stClPosnData() As stClientPositionData
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' This pairs a String with a 64-bit Long and has no layout attributes, so its size is not
    ''' fixed the way the packet records' sizes are.
    ''' </summary>
    Public Structure stClientRemarkDetails
        Public Segment As String
        Public Amount As Long
    End Structure
    ''' <summary>
    ''' There are 200 ClientWiseScripMargin slots, and the constant below is defined from this
    ''' cNoOfRecs.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stClientWiseScripMarginResp
        ''' <summary>
        ''' MaxClientWiseSMgnPkt is defined from this value, so changing it here also changes that
        ''' module constant, widened to Integer.
        ''' </summary>
        Public Const cNoOfRecs As Short = 200
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public ClientWiseSMgn() As ClientWiseScripMargin
        Public PktCount As Integer
    End Structure
    ''' <summary>
    ''' Records per stClientWiseScripMarginResp packet.
    ''' </summary>
    Public Const MaxClientWiseSMgnPkt As Integer = stClientWiseScripMarginResp.cNoOfRecs
    ''' <summary>
    ''' There are 200 stClientWiseUncoveredReportData slots.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stClientWiseUncoveredReportResp
        Public Const cNoOfRecs As Short = 200
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public stData() As stClientWiseUncoveredReportData
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' There are 200 slots, then PktCount.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stCombMgnMonitorResponse
        Public Const cNoOfRecs As Short = 200
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public stCombMgnData() As stCombMgnMonitorData
        Public PktCount As Integer
    End Structure
    ''' <summary>
    ''' There are 60 stCombineMarginData slots.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stCombineMarginDataResponse
        Public Const cNoOfRecs As Short = 60
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public stMarginData() As stCombineMarginData
        Public PktCount As Integer
    End Structure
    ''' <summary>
    ''' There are 50 stCommM2MSummary slots. The field name's mixed casing must be matched exactly
    ''' by anything that looks it up case-sensitively.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stCommM2MSummaryResponse
        Public Const cNoOfRecs As Short = 50
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public M2MSUmmData() As stCommM2MSummary
        Public PktCount As Integer
    End Structure
    ''' <summary>
    ''' This is named like a single record but is a packet of 150 stCommMarginShortfallData slots
    ''' followed by Pktcount.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stCommMarginShortfall
        Public Const cNoOfRecs As Short = 150
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public stCommMgnShortfallData() As stCommMarginShortfallData
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' There are 50 slots.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stCommPosnDetailsResponse
        Public Const cNoOfRecs As Short = 50
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public stCommPosnDetails() As stCommPosnDetailsData
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' There are 100 stCommodityArbitrageRep1Data slots.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stCommodityArbitrageRep1
        Public Const cNoOfRecs As Short = 100
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public stCommArbitrageRep1Det() As stCommodityArbitrageRep1Data
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' There are 200 slots.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stCompanyWisePositionResponse
        Public Const cNoOfRecs As Short = 200
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public CompanyWisePosition() As stCompanyWisePositionData
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' There are 150 stConFNOData slots.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stConFNOResponse
        Public Const cNoOfRecs As Short = 150
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public ConFNOData() As stConFNOData
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' There are 100 stContextMenuData slots in the generic Data field.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stContextMenuResponse
        Public Const cNoOfRecs As Short = 100
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public Data() As stContextMenuData
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' There are 50 slots.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stControlStatementResponse
        Public Const cNoOfRecs As Short = 50
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public stControlStatement() As stControlStatementData
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' This holds four 64-bit Long fields with no attributes. A VB structure defaults to sequential
    ''' layout, so the fields stay in the declared order.
    ''' </summary>
    Public Structure stCorpusDt
        Public Corpus As Long
        Public BPS As Long
        Public cummulativeamountdeployed As Long
        Public Dailyamountdeployed As Long
    End Structure
    ''' <summary>
    ''' There are 50 stCurrencyCombinedData slots.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stCurrencyCombinedResponse
        Public Const cNoOfRecs As Short = 50
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public CurrCmndData() As stCurrencyCombinedData
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' There are 200 slots, then Pktcount.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stCurrencyM2MDataRepsonse
        Public Const cNoOfRecs As Short = 200
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public CurrencyM2MData() As stCurrencyM2MData
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' The trailing underscore continues the attribute onto the next line, and the layout is the
    ''' same as the one-line declarations.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> _
    Public Structure stCurrencyM2MSummaryResponse
        Public Const cNoOfRecs As Short = 50
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public M2MSUmmData() As stCUM2MSummary
        Public PktCount As Integer
    End Structure
    ''' <summary>
    ''' There are 200 stCurrencyMarginReportData slots.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stCurrencyMarginReportResponse
        Public Const cNoOfRecs As Short = 200
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public stCurrencyMarginReport() As stCurrencyMarginReportData
        Public PktCount As Integer
    End Structure
    ''' <summary>
    ''' This is a 200-slot packet. Its field shares the name of its element type,
    ''' stCustomerLastTradeData.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stCustomerLastTrade
        Public Const cNoOfRecs As Short = 200
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public stCustomerLastTradeData() As stCustomerLastTradeData
        Public PktCount As Integer
    End Structure
    ''' <summary>
    ''' There are 20 slots, one of the smaller packets.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> _
    Public Structure stDayEndSMSSummaryResponse
        Public Const cNoOfRecs As Short = 20
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public stSMSData() As stSMSSummaryData
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' There are 200 stDealerIDRespData slots.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stDealerIDResponse
        Public Const cNoOfRecs As Short = 200
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public DealerData() As stDealerIDRespData
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' There are 100 slots.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stDealerNetPosnResponse
        Public Const cNoOfRecs As Short = 100
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public stDNPosnData() As stDealernetPosnData
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' There are 100 stDealerTradeData slots.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stDealerTradeResponse
        Public Const cNoOfRecs As Short = 100
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public stDTradeData() As stDealerTradeData
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' There are 100 slots, then PktCount.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stDealerWiseTurnoverResponse
        Public Const cNoOfRecs As Short = 100
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public stDealerWiseTurnoverDt() As stDealerWiseTurnoverData
        Public PktCount As Integer
    End Structure
    ''' <summary>
    ''' There are 200 stDeliveryTurnoverReportData slots.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stDeliveryTurnoverReportResponse
        Public Const cNoOfRecs As Short = 200
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public stDeliveryTurnoverReprotDt() As stDeliveryTurnoverReportData
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' There are 100 slots, with the attribute continued over two lines.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> _
    Public Structure stDerivativesTrendsResponse
        Public Const cNoOfRecs As Short = 100
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public stDerTrendsData() As stDerivsTrendsData
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' There are 150 stRaldavelOptionM2MData slots.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stRaldavelOptionM2MResponse
        Public Const cNoOfRecs As Short = 150
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public stRaldavelOptionM2MDt() As stRaldavelOptionM2MData
        Public PktCount As Integer
    End Structure
    ''' <summary>
    ''' There are 100 stEquityRMSData slots.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stEquityRMSResponse
        Public Const cNoOfRecs As Short = 100
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public EquityRMSData() As stEquityRMSData
        Public PktCount As Integer
    End Structure
    ''' <summary>
    ''' There are 50 slots.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stExchangeWisePayInPayOutResponse
        Public Const cNoOfRecs As Short = 50
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public stExchangeWisePayInPayOut() As stExchangeWisePayInPayoutData
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' There are 200 slots. Its offsets depend on the size of
    ''' stExchangeWisePayInPayoutDerivativeSegmentData in the same way as the other packets.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stExchangeWisePayInPayoutDerivativeSegmentResponse
        Public Const cNoOfRecs As Short = 200
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public stExchangeWisePayInPayoutDerivativeSegment() As stExchangeWisePayInPayoutDerivativeSegmentData
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' This is named like a single date, but it is a packet of 50 stExpData slots. The field and
    ''' its element type share the name stExpData.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> _
    Public Structure stExpiryDate
        Public Const cNoOfRecs As Short = 50
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public stExpData() As stExpData
        Public PktCount As Integer
    End Structure
    ''' <summary>
    ''' There are 200 stFNOScripMktPosnData slots.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stFNOScripMktPosnResponse
        Public Const cNoOfRecs As Short = 200
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public stMktPosnData() As stFNOScripMktPosnData
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' There are 200 stFOSummaryData slots.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stFOSummary
        Public Const cNoOfRecs As Short = 200
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public stFOSmryData() As stFOSummaryData
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' There is no array here. A Long takes 8 bytes, and a Boolean is marshalled by default as a
    ''' 4-byte Win32 BOOL, so isNewVersionRel sits at offset 8 and the record is 12 bytes. A
    ''' one-byte flag on the other side would not line up.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stForceDownloadClient
        Public LastLoginDt As Long
        Public isNewVersionRel As Boolean
    End Structure
    ''' <summary>
    ''' There are 200 stGlobeSummData slots.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> _
    Public Structure stGlobeCombinedSummaryRes
        Public Const cNoOfRecs As Short = 200
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public stCombSummData() As stGlobeSummData
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' There are 200 slots.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stGlobeCurrM2MDataRepsonse
        Public Const cNoOfRecs As Short = 200
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public stCurrM2MData() As stGlobeCurrM2MData
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' There are 200 stExchangeWiseMarginData slots.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stGlobeExchangeWiseMarginRes
        Public Const cNoOfRecs As Short = 200
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public ExchangeWiseMarginData() As stExchangeWiseMarginData
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' There are 100 stGlobeM2MData slots.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stGlobeM2MDataRepsonse
        Public Const cNoOfRecs As Short = 100
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public GlobeM2MData() As stGlobeM2MData
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' There are 120 slots. This structure and stGlobeUseIDTOResponse both name their array
    ''' stGlobeUseIDData, but the element types differ.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stGlobeMaxMgnUtiResponse
        Public Const cNoOfRecs As Short = 120
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public stGlobeUseIDData() As stGlobeMaxMgnUtiRes
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' There are 120 stGlobeUseIDTORes slots, so the byte size differs from the previous structure
    ''' whenever the element sizes differ.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stGlobeUseIDTOResponse
        Public Const cNoOfRecs As Short = 120
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public stGlobeUseIDData() As stGlobeUseIDTORes
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' There are 100 stIlliquidScripData slots.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> _
    Public Structure stIlliquidscripsResponse
        Public Const cNoOfRecs As Short = 100
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public stIllScripData() As stIlliquidScripData
        Public PktCount As Integer
    End Structure
    ''' <summary>
    ''' There are 50 slots.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stIntheMoneyOuttheMoneyResponse
        Public Const cNoOfRecs As Short = 50
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public stIntheMoneyOuttheMoneyDt() As stIntheMoneyOuttheMoneyData
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' There are 10 slots.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stInvestorCategorywiseTurnoverResponse
        ''' <summary>
        ''' Unlike the others, this constant is typed Integer. SizeConst accepts it just as it
        ''' accepts the Short values.
        ''' </summary>
        Public Const cNoOfRecs As Integer = 10
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> _
        Public stIvsttovrData() As stInvestorCategorywiseTurnoverData
        Public Pktcount As Integer
    End Structure
    ''' <summary>
    ''' There are 100 stJMClScripData slots. Like every array field here, the managed array is
    ''' Nothing in a default-constructed structure until it is assigned.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> Public Structure stJMClScripWiseEqtResponse
        Public Const cNoOfRecs As Short = 100
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public stJMClScripData() As stJMClScripData
        Public Pktcount As Integer
    End Structure
End Module
