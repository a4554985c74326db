' Defines fixed-size binary records whose marshalled bytes follow the declaration order of their
' fields, so each structure can be copied to or from an unmanaged buffer as one block. Text is
' held in private byte arrays of fixed length. Each setter pads or cuts its value to exactly that
' length in ASCII, and each getter turns the bytes back into a string through Byte2String, some
' getters also trimming. Several amounts are stored as 64-bit integers in hundredths behind Double
' or Single properties that scale by 100. AllSegmentM2MReport wraps a fixed block of
' AllSegmentM2MReport_Data rows with a one-byte flag, so changing the order, size or type of any
' field changes the byte image that other code reads.
Imports System.Text
Imports xHawkEye
Partial Public Module mdlStructures

    ''' <summary>
    ''' Sequential layout with Pack 2 puts fields in declaration order and aligns none beyond 2
    ''' bytes. After the 20-byte date, the nine 8-byte Long totals follow with no gap, giving 92
    ''' bytes per record. Properties add no bytes; only the private arrays and public fields are
    ''' laid out.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2, CharSet:=System.Runtime.InteropServices.CharSet.Ansi)> Public Structure stInvestorCategorywiseTurnoverData
        ''' <summary>
        ''' ByValArray with SizeConst 20 embeds exactly 20 bytes inline in the marshalled record
        ''' rather than a reference. The setter is what keeps the managed array at that length.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Private _TrdDate() As Byte
        Public Property TrdDate() As String
            Get
                ' Trim drops leading and trailing white space from Byte2String's result, which
                ' includes the right-padding the setter adds.
                Return Byte2String(_TrdDate).Trim
            End Get
            Set(ByVal Value As String)
                ' PadRight(21) makes any value at least one character longer than 20, so
                ' Remove(20) always has something to drop and leaves exactly 20 characters. "ABC"
                ' becomes "ABC" plus 17 spaces, while a 25-character value loses its last 5. ASCII
                ' encoding then writes one byte per character, with characters outside ASCII
                ' written as '?'. A Nothing value throws NullReferenceException at PadRight.
                _TrdDate = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(20 + 1).Remove(20))
            End Set
        End Property
        Public ClntBuy As Long
        Public ClntSell As Long
        Public ClntNet As Long
        Public PrptyBuy As Long
        Public PrptySell As Long
        Public PrptyNet As Long
        Public TtlBuy As Long
        Public TtlSell As Long
        Public TtlNet As Long
    End Structure

    ''' <summary>
    ''' Layout is a 30-byte name followed by six 8-byte Longs, 78 bytes per record.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2, CharSet:=System.Runtime.InteropServices.CharSet.Ansi)> Public Structure stTradingHighlightsData
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Private _Name() As Byte
        Public Property Name() As String
            Get
                ' Unlike the trimmed getters elsewhere in this module, this one returns
                ' Byte2String's result unchanged, so callers see any pad spaces it keeps.
                Return Byte2String(_Name)
            End Get
            Set(ByVal Value As String)
                ' Same pad-then-cut rule with width 30: shorter values are space-filled and longer
                ' ones are cut after 30 characters.
                _Name = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        Public NoofScrips As Long
        Public NoofTrades As Long
        Public TotalNoofSharesCrore As Long
        Public TotalTurnoverCrore As Long
        Public PercenofTotalTurnover As Long
        Public AverageDailyTurnover As Long
    End Structure

    ''' <summary>
    ''' Three untrimmed text fields of 10, 50 and 50 bytes come first. Their total is 110, an even
    ''' count, so three 8-byte Doubles follow with no padding, giving 134 bytes per record.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2, CharSet:=System.Runtime.InteropServices.CharSet.Ansi)> Public Structure stMarketGainerLoserData
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _ScripCode() As Byte
        Public Property ScripCode() As String
            Get
                Return Byte2String(_ScripCode)
            End Get
            Set(ByVal Value As String)
                ' Width 10: a 12-character code keeps only its first 10 characters, so two codes
                ' that differ only after position 10 become identical.
                _ScripCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Private _Company() As Byte
        Public Property Company() As String
            Get
                Return Byte2String(_Company)
            End Get
            Set(ByVal Value As String)
                _Company = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(50 + 1).Remove(50))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Private _Group() As Byte
        Public Property Group() As String
            Get
                Return Byte2String(_Group)
            End Get
            Set(ByVal Value As String)
                _Group = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(50 + 1).Remove(50))
            End Set
        End Property
        Public LTP As Double
        Public Changed As Double
        Public ChangedPercent As Double
    End Structure

    ''' <summary>
    ''' Nine trimmed text fields totalling 210 bytes come first, followed by 27 numeric fields of 8
    ''' bytes each, mixing Long and Double. Since 210 is even and every numeric field is 8 bytes,
    ''' Pack 2 adds no padding, and a record is 426 bytes.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2, CharSet:=System.Runtime.InteropServices.CharSet.Ansi)> Public Structure stJMClScripData
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _CPCode() As Byte
        Public Property CPCode() As String
            Get
                Return Byte2String(_CPCode).Trim
            End Get
            Set(ByVal Value As String)
                ' Every text setter in this record uses the same pad-to-width-plus-one then cut
                ' rule, so each array is always exactly its SizeConst long after a set.
                _CPCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode).Trim
            End Get
            Set(ByVal Value As String)
                _ClientCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Private _BranchName() As Byte
        Public Property BranchName() As String
            Get
                Return Byte2String(_BranchName).Trim
            End Get
            Set(ByVal Value As String)
                _BranchName = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Private _ClientName() As Byte
        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName).Trim
            End Get
            Set(ByVal Value As String)
                _ClientName = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(50 + 1).Remove(50))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Private _FamilyName() As Byte
        Public Property FamilyName() As String
            Get
                Return Byte2String(_FamilyName).Trim
            End Get
            Set(ByVal Value As String)
                _FamilyName = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Private _Region() As Byte
        Public Property Region() As String
            Get
                Return Byte2String(_Region).Trim
            End Get
            Set(ByVal Value As String)
                _Region = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(20 + 1).Remove(20))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Private _SubFamily() As Byte
        Public Property SubFamily() As String
            Get
                Return Byte2String(_SubFamily).Trim
            End Get
            Set(ByVal Value As String)
                _SubFamily = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(20 + 1).Remove(20))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _ShortName() As Byte
        Public Property ShortName() As String
            Get
                Return Byte2String(_ShortName).Trim
            End Get
            Set(ByVal Value As String)
                _ShortName = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Private _AllocationBrName() As Byte
        Public Property AllocationBrName() As String
            Get
                Return Byte2String(_AllocationBrName).Trim
            End Get
            Set(ByVal Value As String)
                _AllocationBrName = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        ''' <summary>
        ''' Held as an 8-byte integer rather than as fixed-width text like the codes above.
        ''' </summary>
        Public ISIN As Long
        Public HoldValue As Double
        Public BFNetQty As Long
        Public DayNetQty As Long
        Public DayNetValue As Double
        Public NetQty As Long
        Public NetValue As Double
        Public OP As Double
        Public ShortFall As Double
        Public SpanShortFall As Double
        Public LedgerMTM As Double
        Public AHCMargin As Double
        Public BHCMargin As Double
        Public AHCMarginPerc As Double
        Public BHCMarginPerc As Double
        Public Varmargin As Double
        Public LTP As Double
        Public MaxLTP As Double
        Public DayM2M As Double
        Public TotalM2M As Double
        Public NetExposure As Double
        Public DayBuyQty As Long
        Public DayBuyValue As Double
        Public DaySellQty As Long
        Public DaySellValue As Double
        Public Ledger As Double
        Public Collateral As Double
    End Structure

    ''' <summary>
    ''' The text block holds fields of 10, 10, 50 and 30 bytes, four 40-byte fields, a 1000-byte
    ''' remarks field and five 10-byte fields, for 1310 bytes. Then come 25 Doubles and 8 Longs, so
    ''' a record is 1574 bytes.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2, CharSet:=System.Runtime.InteropServices.CharSet.Ansi)> Public Structure stJMMrgRepIData
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _CustCode() As Byte
        Public Property CustCode() As String
            Get
                Return Byte2String(_CustCode).Trim
            End Get
            Set(ByVal Value As String)
                _CustCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode).Trim
            End Get
            Set(ByVal Value As String)
                _ClientCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Private _ClientName() As Byte
        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName).Trim
            End Get
            Set(ByVal Value As String)
                _ClientName = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(50 + 1).Remove(50))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Private _BranchName() As Byte
        Public Property BranchName() As String
            Get
                Return Byte2String(_BranchName).Trim
            End Get
            Set(ByVal Value As String)
                _BranchName = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=40)> Private _BullBearQty() As Byte
        Public Property BullBearQty() As String
            Get
                Return Byte2String(_BullBearQty).Trim
            End Get
            Set(ByVal Value As String)
                _BullBearQty = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(40 + 1).Remove(40))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=40)> Private _BullBearV() As Byte
        Public Property BullBearV() As String
            Get
                Return Byte2String(_BullBearV).Trim
            End Get
            Set(ByVal Value As String)
                _BullBearV = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(40 + 1).Remove(40))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=40)> Private _BullBearValue() As Byte
        Public Property BullBearValue() As String
            Get
                Return Byte2String(_BullBearValue).Trim
            End Get
            Set(ByVal Value As String)
                _BullBearValue = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(40 + 1).Remove(40))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=40)> Private _BullBearRat() As Byte
        Public Property BullBearRat() As String
            Get
                Return Byte2String(_BullBearRat).Trim
            End Get
            Set(ByVal Value As String)
                _BullBearRat = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(40 + 1).Remove(40))
            End Set
        End Property
        ''' <summary>
        ''' The setter pads every value to the full 1000 characters, so even an empty remark is
        ''' written as 1000 spaces and occupies the whole slot.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1000)> Private _ClientsRemarks() As Byte
        Public Property ClientsRemarks() As String
            Get
                Return Byte2String(_ClientsRemarks).Trim
            End Get
            Set(ByVal Value As String)
                _ClientsRemarks = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(1000 + 1).Remove(1000))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _Region() As Byte
        Public Property Region() As String
            Get
                Return Byte2String(_Region).Trim
            End Get
            Set(ByVal Value As String)
                _Region = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _SubBroker() As Byte
        Public Property SubBroker() As String
            Get
                Return Byte2String(_SubBroker).Trim
            End Get
            Set(ByVal Value As String)
                _SubBroker = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _RM() As Byte
        Public Property RM() As String
            Get
                Return Byte2String(_RM).Trim
            End Get
            Set(ByVal Value As String)
                _RM = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _Category() As Byte
        Public Property Category() As String
            Get
                Return Byte2String(_Category).Trim
            End Get
            Set(ByVal Value As String)
                _Category = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _Products() As Byte
        Public Property Products() As String
            Get
                Return Byte2String(_Products).Trim
            End Get
            Set(ByVal Value As String)
                _Products = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        Public LedBal As Double
        Public FNOColletral As Double
        Public OP As Double
        Public ShortFall As Double
        Public SpanShortFall As Double
        Public LedgerMTM As Double
        Public SpanIncDec As Double
        Public InitSpanMgn As Double
        Public InitTotalMgn As Double
        Public InitExpMgn As Double
        Public FNOMTM As Double
        Public OptBuyPrem As Double
        Public OptSellPrem As Double
        Public OptBSPrem As Double
        Public DayObligation As Double
        Public CurrSpanMgn As Double
        Public CurrExpMgn As Double
        Public CurrTotalMgn As Double
        Public IncDecSpanMgn As Double
        Public IncDecExpMgn As Double
        Public IncDecTotalMgn As Double
        Public NetObligation As Double
        Public OptValLTP As Double
        Public OptM2M As Double
        Public Deposit As Double
        ''' <summary>
        ''' From here the fields switch from Double to Long. Both are 8 bytes, so offsets do not
        ''' move, but these fields cannot carry fractions.
        ''' </summary>
        Public StressPt As Long
        Public CollAHCExch As Long
        Public CollGrossVal As Long
        Public CollAHCPreviousClose As Long
        Public FundTransfer As Long
        Public UnsettledBills As Long
        Public SEBIMTFMargins As Long
        Public SEBIMTFCashColateral As Long
    End Structure

    ''' <summary>
    ''' Two trimmed 10-byte text fields are followed by six Longs, 68 bytes per record.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2, CharSet:=System.Runtime.InteropServices.CharSet.Ansi)> Public Structure stGlobeUseIDTORes
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _Segment() As Byte
        Public Property Segment() As String
            Get
                Return Byte2String(_Segment).Trim
            End Get
            Set(ByVal Value As String)
                _Segment = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _UserID() As Byte
        Public Property UserID() As String
            Get
                Return Byte2String(_UserID).Trim
            End Get
            Set(ByVal Value As String)
                _UserID = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        Public BuyLimit As Long
        Public BuyUsedLimit As Long
        Public BuyAgedPerc As Long
        Public SellLimit As Long
        Public SellUsedLimit As Long
        Public SellAgedPerc As Long
    End Structure

    ''' <summary>
    ''' Layout is a 20-byte code, a 10-byte segment, four Longs, the 8-byte date and three more
    ''' Longs, 94 bytes in all.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2, CharSet:=System.Runtime.InteropServices.CharSet.Ansi)> Public Structure stGlobeMaxMgnUtiRes
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Private _MemberCode() As Byte
        Public Property Membercode() As String
            Get
                Return Byte2String(_MemberCode).Trim
            End Get
            Set(ByVal Value As String)
                ' Width 20 here, where the segment below uses 10; each setter cuts to its own
                ' field's width.
                _MemberCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(20 + 1).Remove(20))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _Segment() As Byte
        Public Property Segment() As String
            Get
                Return Byte2String(_Segment).Trim
            End Get
            Set(ByVal Value As String)
                _Segment = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        Public Limit As Long
        Public Span As Long
        Public Exposure As Long
        Public SpanPerc As Long
        ''' <summary>
        ''' _Time's position between SpanPerc and SpanHigh fixes where the date sits in the record.
        ''' The Time property only converts the value, so moving the field, not the property, is
        ''' what shifts bytes.
        ''' </summary>
        Private _Time As Double
        ' The date travels as an OLE date (8 bytes, as a marshalled Date would).
        Property Time As Date
            Get
                ' A new structure has _Time of zero, which FromOADate maps to the OLE base date
                ' rather than Date.MinValue. Values outside the OLE date range throw
                ' ArgumentException.
                Return Date.FromOADate(_Time)
            End Get
            Set(value As Date)
                ' ToOADate encodes whole days as the integer part and the time of day as the
                ' fraction, so six in the morning adds 0.25 to the day number.
                _Time = value.ToOADate
            End Set
        End Property
        Public SpanHigh As Long
        Public ExpHigh As Long
        Public TotSpanExpHigh As Long
    End Structure

    ''' <summary>
    ''' Field order, not property order, fixes the layout. The nine text arrays add up to 235 bytes,
    ''' an odd count, so Pack 2 inserts one padding byte before QuantityTraded. The five Longs then
    ''' bring the record to 276 bytes.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2, CharSet:=System.Runtime.InteropServices.CharSet.Ansi)> Public Structure stMarketBulkDealData
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Private _Date() As Byte
        Public Property trDate() As String
            Get
                Return Byte2String(_Date).Trim
            End Get
            Set(ByVal Value As String)
                ' Width 12: longer date strings are cut after 12 characters and shorter ones are
                ' space-filled.
                _Date = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(12 + 1).Remove(12))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Private _Symbol() As Byte
        Public Property Symbol() As String
            Get
                Return Byte2String(_Symbol).Trim
            End Get
            Set(ByVal Value As String)
                _Symbol = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Private _SecurityName() As Byte
        Public Property SecurityName() As String
            Get
                Return Byte2String(_SecurityName).Trim
            End Get
            Set(ByVal Value As String)
                _SecurityName = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(50 + 1).Remove(50))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Private _ClientName() As Byte
        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName).Trim
            End Get
            Set(ByVal Value As String)
                _ClientName = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(50 + 1).Remove(50))
            End Set
        End Property
        ''' <summary>
        ''' _BuySell is declared here, so its 10 bytes sit between the client name and remarks even
        ''' though the BuySell property appears further down.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _BuySell() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Private _Remarks() As Byte
        Public Property Remarks() As String
            Get
                Return Byte2String(_Remarks).Trim
            End Get
            Set(ByVal Value As String)
                _Remarks = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(50 + 1).Remove(50))
            End Set
        End Property
        Public Property BuySell() As String
            Get
                Return Byte2String(_BuySell).Trim
            End Get
            Set(ByVal Value As String)
                _BuySell = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        ''' <summary>
        ''' This property comes before its backing field. The layout follows the field, so
        ''' _TradePriceperAvg's 8 bytes come after QuantityTraded.
        ''' </summary>
        Public Property TradePriceperAvg() As Double
            Get
                ' Dividing a Long by 100 with / yields a Double, so a stored 1235 reads back as
                ' 12.35. Values with more than two decimals do not survive a round trip.
                Return (_TradePriceperAvg / 100)
            End Get
            Set(ByVal Value As Double)
                ' CLng rounds to the nearest whole number, with ties going to even, and throws
                ' OverflowException when Value * 100 falls outside the Long range. For example,
                ' 12.349 becomes 1234.9, which is stored as 1235 and reads back as 12.35.
                _TradePriceperAvg = CLng(Value * 100)
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Private _Exchange() As Byte
        Public Property Exchange() As String
            Get
                Return Byte2String(_Exchange).Trim
            End Get
            Set(ByVal Value As String)
                ' Width 3: "AB" becomes "AB " and "ABCD" becomes "ABC".
                _Exchange = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(3 + 1).Remove(3))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode).Trim
            End Get
            Set(ByVal Value As String)
                _ClientCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Private _ScripCode() As Byte
        Public Property ScripCode() As String
            Get
                Return Byte2String(_ScripCode).Trim
            End Get
            Set(ByVal Value As String)
                _ScripCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(20 + 1).Remove(20))
            End Set
        End Property
        Public QuantityTraded As Long
        ''' <summary>
        ''' Raw hundredths behind TradePriceperAvg. It occupies the 8 bytes right after
        ''' QuantityTraded.
        ''' </summary>
        Private _TradePriceperAvg As Long

        Private _IssdCapBSE As Long
        Public Property IssdCapBSE() As Double
            Get
                ' Reads keep the hundredths: stored 123456 returns 1234.56, matching the two
                ' decimal places the setter keeps.
                Return (_IssdCapBSE / 100)
            End Get
            Set(ByVal Value As Double)
                ' Same scaling as TradePriceperAvg: 1234.567 gives 123456.7, which CLng rounds to
                ' 123457.
                _IssdCapBSE = CLng(Value * 100)
            End Set
        End Property
        Private _IssdCapNSE As Long
        Public Property IssdCapNSE() As Double
            Get
                Return (_IssdCapNSE / 100)
            End Get
            Set(ByVal Value As Double)
                ' Same scaling and overflow behaviour as IssdCapBSE.
                _IssdCapNSE = CLng(Value * 100)
            End Set
        End Property

        Private _DealValue As Long
        Public Property DealValue() As Single
            Get
                ' The raw value is a Long, but the property is a Single with about seven
                ' significant digits. A stored 123456789 divides to 1234567.89, and CSng returns
                ' 1234568, so large amounts lose their hundredths.
                Return CSng(_DealValue / 100)
            End Get
            Set(ByVal Value As Single)
                ' Value * 100 is computed in Single precision before CLng, so large inputs are
                ' already rounded when they are scaled and stored.
                _DealValue = CLng(Value * 100)
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Pack 1 places the 2-byte Recs, the 30 inline rows and the 1-byte flag back to back with no
    ''' padding. Each row keeps its own Pack 2 size of 1546 bytes, so the whole record is 2 + 46380
    ''' + 1 = 46383 bytes.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=1, CharSet:=System.Runtime.InteropServices.CharSet.Ansi)>
    Public Structure AllSegmentM2MReport
        ''' <summary>
        ''' A public constant, so the MarshalAs size below and any caller sizing Data use the same
        ''' row count.
        ''' </summary>
        Public Const cNoOfRecs As Integer = 30
        Public Recs As Short
        ''' <summary>
        ''' ByValArray with SizeConst cNoOfRecs embeds exactly 30 row structures inline, so the
        ''' record always reserves 30 rows whatever Recs holds. Data must be an array of exactly
        ''' that length when the structure is marshalled, or marshalling fails.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> Public Data() As AllSegmentM2MReport_Data
        ''' <summary>
        ''' Keeping the flag as a Byte fixes it at one byte in the layout. A Boolean field would
        ''' marshal as a 4-byte value by default.
        ''' </summary>
        Private _SendComp As Byte
        Public Property SendComp() As Boolean
            Get
                ' Only the exact byte 1 reads as True; 0 and any other value, such as 2, read as
                ' False.
                Return _SendComp = 1
            End Get
            Set(ByVal Value As Boolean)
                ' The setter writes only 0 or 1, so any value set here round-trips through the
                ' getter.
                If Value Then
                    _SendComp = 1
                Else
                    _SendComp = 0
                End If
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Eight untrimmed text fields totalling 1202 bytes, an even count, are followed by 43 Longs of
    ''' 8 bytes each, so each row is 1546 bytes. Any size change here is multiplied by 30 in
    ''' AllSegmentM2MReport.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2, CharSet:=System.Runtime.InteropServices.CharSet.Ansi)> Public Structure AllSegmentM2MReport_Data

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchID() As Byte
        Public Property BranchID() As String
            Get
                ' Row getters do not trim, so callers get Byte2String's output including any
                ' padding it keeps, unlike the trimmed getters in the report records above.
                Return Byte2String(_BranchID)
            End Get
            Set(ByVal Value As String)
                _BranchID = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal Value As String)
                _ClientCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Private _ClientName() As Byte
        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(ByVal Value As String)
                _ClientName = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(30 + 1).Remove(30))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Private _FamilyCode() As Byte

        Public Property FamilyCode() As String
            Get
                Return Byte2String(_FamilyCode)
            End Get
            Set(ByVal Value As String)
                _FamilyCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(30 + 1).Remove(30))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1000)> Private _Remarks() As Byte

        Public Property Remarks() As String
            Get
                Return Byte2String(_Remarks)
            End Get
            Set(ByVal Value As String)
                ' A fixed 1000-byte slot in each row, repeated 30 times in the wrapper, so remarks
                ' alone take 30000 bytes of each AllSegmentM2MReport.
                _Remarks = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(1000 + 1).Remove(1000))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=100)> Private _EmailId() As Byte

        Public Property EmailID() As String
            Get
                Return Byte2String(_EmailId)
            End Get
            Set(ByVal Value As String)
                ' Width 100: addresses longer than 100 characters are cut, and non-ASCII
                ' characters become '?'.
                _EmailId = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(100 + 1).Remove(100))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Private _MobileNo() As Byte

        Public Property MobileNo() As String
            Get
                Return Byte2String(_MobileNo)
            End Get
            Set(ByVal Value As String)
                ' Width 12: a longer number keeps only its first 12 characters.
                _MobileNo = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(12 + 1).Remove(12))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _RemeshireCode() As Byte

        Public Property RemeshireCode() As String
            Get
                Return Byte2String(_RemeshireCode)
            End Get
            Set(ByVal Value As String)
                _RemeshireCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        Public LedBalEquity As Long
        Public LedBalComTrade As Long
        Public LedBalCurrency As Long
        Public LedBalCombined As Long '7
        Public FNOPL As Long '8
        Public COMMPL As Long '9
        Public CurrPL As Long '10
        Public MarginFNO As Long '11
        Public MarginCOMM As Long '12
        Public MarginCURR As Long '13
        Public ChequeRecd As Long '14
        Public RealtimeLedBalEquity As Long '15 
        Public RealTimeLedComm As Long '16
        Public RealTimeCurr As Long '17
        Public RealTimeCombined As Long '18
        Public TotalM2M As Long '19
        Public OptLiqVal As Long '20
        Public OptBuySellPrem As Long '21
        Public LiquidateValue As Long '22
        ''' <summary>
        ''' Public, so callers can read or write the raw hundredths directly and bypass the scaling
        ''' in coverPerc.
        ''' </summary>
        Public _coverPerc As Long
        Public Property coverPerc() As Double '23
            Get
                ' The getter narrows to Single before returning a Double. A raw 12345 gives
                ' 123.45, which as a Single widens back to about 123.4499969, not exactly 123.45.
                Return CSng(_coverPerc / 100)
            End Get
            Set(ByVal Value As Double)
                ' Scaling uses full Double precision, and CLng throws OverflowException if Value *
                ' 100 is outside the Long range.
                _coverPerc = CLng(Value * 100)
            End Set
        End Property
        Public CashM2M As Long '24
        Public NetBuy As Long '25
        Public ShortSell As Long '26
        Public ACategory As Long '27
        Public Zcategory As Long '28
        Public CashBuyValue As Long '29
        Public CashSellValue As Long '30
        Public OptionBrokerage As Long '31
        Public Collateral As Long '32
        Public NetBal As Long '33
        Public ACategoryAHC As Long '34
        Public OptMTM As Long '35
        Public CollatAHC As Long '36
        Public Perc2 As Long '37
        Public SBDepo As Long '38
        Public SecurityAmt As Long '39
        Public HoldingSold As Long '40
        Public TotalM2MExclLed As Long '41
        Public Others As Long '42
        Public MarginIncDec As Long '43
        Public MTFBalance As Long '44

        ''' <summary>
        ''' The two Reserved fields take the last 16 bytes of each row and count toward its
        ''' 1546-byte size. Removing them would shift every following row in the wrapper's array.
        ''' </summary>
        Public Reserved As Long
        Public Reserved1 As Long

    End Structure

    ''' <summary>
    ''' A 10-byte untrimmed code is followed by twelve Longs, 106 bytes per record.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2, CharSet:=System.Runtime.InteropServices.CharSet.Ansi)> Public Structure stFOSummaryData
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal Value As String)
                ' Width 10, with the same pad-then-cut rule, so the array is always 10 bytes after
                ' a set.
                _ClientCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        Public LedBal As Long
        Public FNOM2M As Long
        Public OptionObligation As Long
        Public FNOOptionObligation As Long
        Public NetObligation As Long
        Public Perc As Long
        Public OptionLiquidValue As Long
        Public OptionBSPremium As Long
        Public OptionBuyPremium As Long
        Public OptionSellPremium As Long
        Public CurrSpanMgn As Long
        Public CurrExpMgn As Long
    End Structure

End Module
