' Defines fixed-layout record structures. Each record is a run of fixed-width ASCII byte arrays
' followed by 64-bit integer (and a few floating-point) fields, laid out sequentially with 2-byte
' packing so it can be marshaled to and from a flat block of bytes. Text goes in through setters
' that pad or cut it to the array width and encode it as ASCII, and comes back out through
' Byte2String. Many decimal figures are kept as scaled Long values: they are multiplied by 100 or
' 10000 on the way in and divided on the way out, so the stored bytes hold whole numbers while
' callers see Single or Double. The structures share no state and need no call order, but field
' declaration order and array sizes are the byte layout, so changing either changes every record
' of that type.
Option Explicit On
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Module mdlStructures
    ''' <summary>
    ''' Sequential layout keeps fields in declaration order, and Pack:=2 aligns each field to at
    ''' most 2 bytes. This record therefore marshals to 78 bytes of text arrays (already even, so no
    ''' pad) plus 17 eight-byte Long fields, 214 bytes in all.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stNSEMCXSummaryDetails
        ''' <summary>
        ''' SizeConst makes the marshaler copy exactly this many bytes inline. In a new instance the
        ''' array stays Nothing until the ClientCode setter assigns it, because a Structure leaves
        ''' reference fields unset.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=15)> Private _ScripName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> Private _SymbolSeries() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Private _Exchange() As Byte
        ''' <summary>
        ''' VB Long is 64-bit, so each numeric field here takes 8 bytes. The public ones hold raw
        ''' values, and this structure applies no scaling to them.
        ''' </summary>
        Public BOD As Long
        ''' <summary>
        ''' The private Long fields back the scaled properties below. Each stored integer is the
        ''' displayed value times that property's factor, so code reading the raw bytes must apply
        ''' the same divisor.
        ''' </summary>
        Private _Rate As Long
        Public BuyQty As Long
        Private _BuyAvgRate As Long
        Public SellQty As Long
        Private _SellAvgRate As Long
        Public NetQty As Long
        Public LTP As Long
        Private _LiqValue As Long
        Private _BkdPL As Long
        Public TotalM2M As Long
        Public TotalBkdM2M As Long
        Public SPANMgn As Long
        Public ExpMgn As Long
        Public TotalMgn As Long
        Public fOtotalMargin As Long
        Public NetPremium As Long

        Public Property ClientCode() As String
            Get
                ' The getter returns Byte2String's result without trimming, so any padding that
                ' survives it reaches the caller, unlike the trimmed ScripName.
                Return (Byte2String(_ClientCode))
            End Get
            Set(ByVal Value As String)
                ' PadRight(11) makes the string at least one character longer than the 10-byte
                ' width, so Remove(10) always has a tail to cut and leaves exactly 10 characters.
                ' For example, "AB12" becomes "AB12" plus six spaces, and "ABCDEFGHIJKL" becomes
                ' "ABCDEFGHIJ". ASCII encoding gives one byte per character, so the array length
                ' matches SizeConst, and characters outside ASCII are written as "?". A Nothing
                ' value fails at PadRight.
                _ClientCode = Encoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property ' ClientCode As String

        Public Property ScripName() As String
            Get
                ' Trim removes leading and trailing whitespace from what Byte2String returns, so
                ' the setter's right padding does not reach the caller.
                Return (Byte2String(_ScripName)).Trim
            End Get
            Set(ByVal Value As String)
                _ScripName = Encoding.ASCII.GetBytes(Value.PadRight(16).Remove(15))
            End Set
        End Property ' ScripName As String

        Public Property SymbolSeries() As String
            Get
                Return (Byte2String(_SymbolSeries))
            End Get
            Set(ByVal Value As String)
                _SymbolSeries = Encoding.ASCII.GetBytes(Value.PadRight(51).Remove(50))
            End Set
        End Property ' SymbolSeries As String

        Public Property Exchange() As String
            Get
                Return (Byte2String(_Exchange))
            End Get
            Set(ByVal Value As String)
                ' The width here is only 3, so "NS" is stored as "NS " and a four-letter value
                ' loses its last character.
                _Exchange = Encoding.ASCII.GetBytes(Value.PadRight(4).Remove(3))
            End Set
        End Property ' Exchange As String

        ''' <summary>
        ''' Rate and the two average rates keep four decimal places. They are stored as value ×
        ''' 10000, so 123.4567 is held as 1234567.
        ''' </summary>
        Public Property Rate() As Single
            Get
                ' In VB, "/" is floating-point division, so the getter does not truncate: 1234567
                ' / 10000 gives 123.4567 as a Double, which is narrowed to Single on return.
                Return _Rate / 10000
            End Get
            Set(ByVal Value As Single)
                ' Assigning the Single product to a Long rounds to the nearest whole number, with
                ' ties going to even, so digits past the fourth decimal are lost. A Single also
                ' carries only about seven significant digits, so a large rate has already lost
                ' its low digits before scaling.
                _Rate = Value * 10000
            End Set
        End Property ' Rate As Single

        Public Property BuyAvgRate() As Single
            Get
                Return _BuyAvgRate / 10000
            End Get
            Set(ByVal Value As Single)
                _BuyAvgRate = Value * 10000
            End Set
        End Property ' BuyAvgRate As Single

        Public Property SellAvgRate() As Single
            Get
                Return _SellAvgRate / 10000
            End Get
            Set(ByVal Value As Single)
                _SellAvgRate = Value * 10000
            End Set
        End Property ' SellAvgRate As Single

        ''' <summary>
        ''' LiqValue and BkdPL use a factor of 100 rather than the 10000 used for the rates above.
        ''' For example, 2500.75 is stored as 250075 and read back as 2500.75.
        ''' </summary>
        Public Property LiqValue() As Single
            Get
                Return _LiqValue / 100
            End Get
            Set(ByVal Value As Single)
                _LiqValue = Value * 100
            End Set
        End Property ' LiqValue As Single

        Public Property BkdPL() As Single
            Get
                Return _BkdPL / 100
            End Get
            Set(ByVal Value As Single)
                _BkdPL = Value * 100
            End Set
        End Property ' BkdPL As Single
    End Structure 'stNSEMCXSummaryDetails 

    ''' <summary>
    ''' Text arrays of 10, 10 and 50 bytes (70, even, so no padding) plus 12 raw Long fields give a
    ''' 166-byte marshaled record. This structure scales none of its numbers.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stCurrencyMarginReportData
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Private _BranchID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> Private _ClientName() As Byte
        Public LedBal As Long
        Public UpdatedLedBal As Long
        Public UnClearChq As Long
        Public SPANMgn As Long
        Public ExpMgn As Long
        Public TotalMgn As Long
        Public MgnShortFall As Long
        Public MgnPerc As Long
        Public M2M As Long
        Public M2MPerc As Long
        Public Collateral As Long
        Public CollateralAHC As Long
        Public Property BranchID() As String
            Get
                Return (Byte2String(_BranchID))
            End Get
            Set(ByVal Value As String)
                _BranchID = Encoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property ' BranchID As String
        Public Property ClientCode() As String
            Get
                Return (Byte2String(_ClientCode))
            End Get
            Set(ByVal Value As String)
                _ClientCode = Encoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property ' ClientCode As String
        Public Property ClientName() As String
            Get
                Return (Byte2String(_ClientName))
            End Get
            Set(ByVal Value As String)
                ' Width 50 means a 60-character name keeps only its first 50 characters, while a
                ' shorter one is space-padded to 50.
                _ClientName = Encoding.ASCII.GetBytes(Value.PadRight(51).Remove(50))
            End Set
        End Property ' ClientName As String
    End Structure ' stCurrencyMarginReportData

    ''' <summary>
    ''' The 15-byte name leaves the next field at offset 15, and Pack:=2 moves the first Long to
    ''' offset 16. One pad byte therefore follows the name, and the record totals 16 + 13 × 8 = 120
    ''' bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stNSECurrencyLatestSPANData
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=15)> Private _ScripName() As Byte
        ''' <summary>
        ''' LotSize and every percentage, per-share and per-lot field are raw Longs with no scaling
        ''' property, so whatever decimal convention they carry is set by the code that fills them.
        ''' </summary>
        Public LotSize As Long
        Public SPANMgnPerc As Long
        Public ExpMgnPerc As Long
        Public TotalMgnPerc As Long
        Public SPANMgnByShare As Long
        Public ExpMgnByShare As Long
        Public TotalMgnByShare As Long
        Public SpanMgnByLot As Long
        Public ExpMgnByLot As Long
        Public TotalMgnBYLot As Long
        Public MarketMovement As Long
        Public Expiry As Long
        Public MktRate As Long

        Public Property ScripName() As String
            Get
                Return (Byte2String(_ScripName)).Trim
            End Get
            Set(ByVal Value As String)
                _ScripName = Encoding.ASCII.GetBytes(Value.PadRight(16).Remove(15))
            End Set
        End Property ' ScripName As String

    End Structure ' stNSECurrencyLatestSPANData

    ''' <summary>
    ''' The two text arrays end at offset 65, so one pad byte puts the first Long at 66, and seven
    ''' Longs bring the record to 122 bytes. OIPerc and ChgPerc are raw here, unlike the scaled
    ''' ChgPerc in stIntheMoneyOuttheMoneyData.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stScripWiseOpnInterestData
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=15)> Private _NSEScripCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> Private _SymbolSeries() As Byte
        Public BrokerOI As Long
        Public PreviousOI As Long
        Public CurrentOI As Long
        Public IncDec As Long
        Public OIPerc As Long
        Public LTP As Long
        Public ChgPerc As Long

        Public Property NSEScripCode() As String
            Get
                Return (Byte2String(_NSEScripCode))
            End Get
            Set(ByVal Value As String)
                ' The same 15-character cut as the ScripName setters, so a code and a scrip name
                ' truncate at the same length.
                _NSEScripCode = Encoding.ASCII.GetBytes(Value.PadRight(16).Remove(15))
            End Set
        End Property ' NSEScripCode As String

        Public Property SymbolSeries() As String
            Get
                Return (Byte2String(_SymbolSeries))
            End Get
            Set(ByVal Value As String)
                _SymbolSeries = Encoding.ASCII.GetBytes(Value.PadRight(51).Remove(50))
            End Set
        End Property ' SymbolSeries As String
    End Structure ' stScripWiseOpnInterestData

    ''' <summary>
    ''' 70 bytes of text and six raw Long fields make a 118-byte marshaled record. Like the currency
    ''' margin record, it exposes its numbers without scaling.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
   Structure stElmeVexCashFNOMgnCoverData
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Private _BranchID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> Private _ClientName() As Byte
        Public CashCoverPerc As Long
        Public CashFNOMarginCover As Long
        Public FNOM2MPerc As Long
        Public OptProfitLoss As Long
        Public BODOptBuyVal As Long
        Public BODOptSellVal As Long

        Public Property BranchID() As String
            Get
                Return (Byte2String(_BranchID))
            End Get
            Set(ByVal Value As String)
                _BranchID = Encoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property ' BranchID As String

        Public Property ClientCode() As String
            Get
                Return (Byte2String(_ClientCode))
            End Get
            Set(ByVal Value As String)
                _ClientCode = Encoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property ' ClientCode As String

        Public Property ClientName() As String
            Get
                Return (Byte2String(_ClientName))
            End Get
            Set(ByVal Value As String)
                _ClientName = Encoding.ASCII.GetBytes(Value.PadRight(51).Remove(50))
            End Set
        End Property ' ClientName As String
    End Structure 'stElmeVexCashFNOMgnCoverData

    ''' <summary>
    ''' The ten text arrays total 360 bytes, so the numeric block starts at an even offset with no
    ''' padding. Then come 15 Longs and 2 Doubles, each 8 bytes, for a 496-byte record. Every scaled
    ''' member here uses a factor of 100.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stIntheMoneyOuttheMoneyData
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Public _BranchCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=15)> Private _NSEScripCode() As Byte 'NSEScripCode
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> Private _SymbolSeries() As Byte 'SymbolSeries
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> Private _ClientName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=25)> Private _OutOrIn() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> Private _Symbol() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> Private _Expiry() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> Private _Strikeprice() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> Private _Series() As Byte
        Public BOD As Long
        Public BuyQty As Long
        Public SellQty As Long
        Public NetQty As Long
        Public NetPosnQty As Long
        Public ExchQty As Long
        Public OI As Long
        ''' <summary>
        ''' From here on every private field is scaled by 100. The Rate here therefore keeps two
        ''' decimals, while stNSEMCXSummaryDetails.Rate keeps four.
        ''' </summary>
        Private _ChgPerc As Long
        Private _Rate As Long
        Private _LastRate As Long
        ''' <summary>
        ''' _SpotPrice and _Diff are Doubles, stored as 8-byte floating-point values. Their setters
        ''' still round to whole hundredths with CLng before storing, so each Double holds an
        ''' integral value.
        ''' </summary>
        Private _SpotPrice As Double
        Private _BuyAvgRate As Long
        Private _SellAvgRate As Long
        Private _BuyValue As Long
        Private _SellValue As Long
        Private _TotalValue As Long
        Private _Diff As Double
        Public Property BranchCode() As String
            Get
                Return (Byte2String(_BranchCode))
            End Get
            Set(ByVal Value As String)
                _BranchCode = Encoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property ' BranchCode As String
        ''' <summary>
        ''' Symbol, Expiry, Strikeprice and Series are all 50-byte text fields, so expiry and strike
        ''' price are kept as strings here, neither parsed nor scaled.
        ''' </summary>
        Public Property Symbol() As String
            Get
                Return (Byte2String(_Symbol))
            End Get
            Set(ByVal Value As String)
                _Symbol = Encoding.ASCII.GetBytes(Value.PadRight(51).Remove(50))
            End Set
        End Property ' Symbol As String
        Public Property Expiry() As String
            Get
                Return (Byte2String(_Expiry))
            End Get
            Set(ByVal Value As String)
                _Expiry = Encoding.ASCII.GetBytes(Value.PadRight(51).Remove(50))
            End Set
        End Property ' Expiry As String
        Public Property Strikeprice() As String
            Get
                Return (Byte2String(_Strikeprice))
            End Get
            Set(ByVal Value As String)
                _Strikeprice = Encoding.ASCII.GetBytes(Value.PadRight(51).Remove(50))
            End Set
        End Property ' Strikeprice As String
        Public Property Series() As String
            Get
                Return (Byte2String(_Series))
            End Get
            Set(ByVal Value As String)
                _Series = Encoding.ASCII.GetBytes(Value.PadRight(51).Remove(50))
            End Set
        End Property ' Series As String
        Public Property ClientCode() As String
            Get
                Return (Byte2String(_ClientCode))
            End Get
            Set(ByVal Value As String)
                _ClientCode = Encoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property ' ClientCode As String
        Public Property ClientName() As String
            Get
                Return (Byte2String(_ClientName))
            End Get
            Set(ByVal Value As String)
                _ClientName = Encoding.ASCII.GetBytes(Value.PadRight(51).Remove(50))
            End Set
        End Property ' ClientName As String
        Public Property NSEScripCode() As String
            Get
                Return (Byte2String(_NSEScripCode))
            End Get
            Set(ByVal Value As String)
                _NSEScripCode = Encoding.ASCII.GetBytes(Value.PadRight(16).Remove(15))
            End Set
        End Property ' NSEScripCode As String
        Public Property SymbolSeries() As String
            Get
                Return (Byte2String(_SymbolSeries))
            End Get
            Set(ByVal Value As String)
                _SymbolSeries = Encoding.ASCII.GetBytes(Value.PadRight(51).Remove(50))
            End Set
        End Property ' SymbolSeries As String
        ''' <summary>
        ''' ChgPerc is exposed as Double but stored in a Long at two decimals.
        ''' </summary>
        Public Property ChgPerc() As Double
            Get
                Return (_ChgPerc / 100)
            End Get
            Set(ByVal Value As Double)
                ' The Double-to-Long assignment rounds half to even. For example, 0.125 gives
                ' 12.5, which is stored as 12 and read back as 0.12, while -3.456 gives -345.6,
                ' which is stored as -346 and read back as -3.46.
                _ChgPerc = Value * 100
            End Set
        End Property ' ChgPerc As Double
        Public Property Rate() As Single
            Get
                Return (_Rate / 100)
            End Get
            Set(ByVal Value As Single)
                _Rate = Value * 100
            End Set
        End Property ' Rate As Single
        Public Property LastRate() As Single
            Get
                Return (_LastRate / 100)
            End Get
            Set(ByVal Value As Single)
                _LastRate = Value * 100
            End Set
        End Property ' LastRate As Single
        Public Property SpotPrice() As Single
            Get
                Return (_SpotPrice / 100)
            End Get
            Set(ByVal Value As Single)
                ' CLng rounds Value × 100 to a whole number before it is widened into the Double
                ' field, so 101.257 becomes 10126 and reads back as 101.26 once the getter's
                ' Double result is narrowed to Single.
                _SpotPrice = CLng(Value * 100)
            End Set
        End Property ' SpotPrice As Single
        Public Property BuyAvgRate() As Single
            Get
                Return (_BuyAvgRate / 100)
            End Get
            Set(ByVal Value As Single)
                _BuyAvgRate = Value * 100
            End Set
        End Property ' BuyAvgRate As Single
        Public Property SellAvgRate() As Single
            Get
                Return (_SellAvgRate / 100)
            End Get
            Set(ByVal Value As Single)
                _SellAvgRate = Value * 100
            End Set
        End Property ' SellAvgRate As Single
        ''' <summary>
        ''' BuyValue, SellValue and TotalValue keep two decimals in Longs. A Single input carries
        ''' only about seven significant digits, so a value in the tens of millions is already
        ''' approximate before the × 100 scaling.
        ''' </summary>
        Public Property BuyValue() As Single
            Get
                Return (_BuyValue / 100)
            End Get
            Set(ByVal Value As Single)
                _BuyValue = Value * 100
            End Set
        End Property ' BuyValue As Single
        Public Property SellValue() As Single
            Get
                Return (_SellValue / 100)
            End Get
            Set(ByVal Value As Single)
                _SellValue = Value * 100
            End Set
        End Property ' SellValue As Single
        Public Property TotalValue() As Single
            Get
                Return (_TotalValue / 100)
            End Get
            Set(ByVal Value As Single)
                _TotalValue = Value * 100
            End Set
        End Property ' TotalValue As Single
        Public Property OutOrIn() As String
            Get
                Return (Byte2String(_OutOrIn))
            End Get
            Set(ByVal Value As String)
                ' PadRight(26).Remove(25) fixes OutOrIn at 25 characters: "IN" is stored as "IN"
                ' followed by 23 spaces.
                _OutOrIn = Encoding.ASCII.GetBytes(Value.PadRight(26).Remove(25))
            End Set
        End Property ' OutOrIn As String
        Public Property Diff() As Single
            Get
                Return (_Diff / 100)
            End Get
            Set(ByVal Value As Single)
                ' This uses the same rounding as SpotPrice. A small difference such as 0.004
                ' becomes 0.4, rounds to 0, and reads back as 0.
                _Diff = CLng(Value * 100)
            End Set
        End Property ' Diff As Single
    End Structure ' stIntheMoneyOuttheMoneyData

    ''' <summary>
    ''' Text arrays of 10, 50 and 10 bytes (70 in all) are followed by six raw Long quantity fields,
    ''' giving 118 bytes. The properties are declared in a different order from the fields, and only
    ''' field order sets the byte layout.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
   Structure stDeliveryTurnoverReportData
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Private _BranchCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> Private _BranchName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Private _ClientCode() As Byte
        Public IntraDayQty As Long
        Public Delivary As Long
        Public NSEDelivary As Long
        Public BSEDelivary As Long
        Public NSEIntraDayQty As Long
        Public BSEIntraDayQty As Long

        Public Property ClientCode() As String
            Get
                Return (Byte2String(_ClientCode))
            End Get
            Set(ByVal Value As String)
                _ClientCode = Encoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property ' ClientCode As String

        Public Property BranchCode() As String
            Get
                Return (Byte2String(_BranchCode))
            End Get
            Set(ByVal Value As String)
                _BranchCode = Encoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property ' BranchCode As String

        Public Property BranchName() As String
            Get
                ' Only BranchName trims, so ClientCode and BranchCode return their text exactly as
                ' Byte2String produces it.
                Return (Byte2String(_BranchName)).Trim
            End Get
            Set(ByVal Value As String)
                _BranchName = Encoding.ASCII.GetBytes(Value.PadRight(51).Remove(50))
            End Set
        End Property ' BranchName As String

    End Structure 'stDeliveryTurnoverReportData

    ''' <summary>
    ''' One 10-byte identifier and four raw Long totals make a 42-byte record. No property derives
    ''' TotalTurnover from the other three fields, so it holds whatever the filling code puts there.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
   Structure stDealerWiseTurnoverData
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Private _DealerID() As Byte
        Public NSECash As Long
        Public BSECash As Long
        Public NSEFNO As Long
        Public TotalTurnover As Long

        Public Property DealerID() As String
            Get
                Return (Byte2String(_DealerID))
            End Get
            Set(ByVal Value As String)
                _DealerID = Encoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property ' DealerID As String

    End Structure ' stDealerWiseTurnoverData

    ''' <summary>
    ''' Text arrays of 10, 10, 40 and 40 bytes (100, even) are followed by 36 private Longs, giving
    ''' a 388-byte marshaled record. Each numeric value is reachable only through a property that
    ''' scales by 100. The property order differs from the field order, and the bytes follow the
    ''' field list.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stRaldavelOptionM2MData
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Private _BranchID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=40)> Private _BranchName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=40)> Private _RMName() As Byte
        ''' <summary>
        ''' The setters round to whole hundredths, so a LedBal of -1520.456 becomes -152045.6, is
        ''' stored as -152046, and reads back as -1520.46.
        ''' </summary>
        Private _LedBal As Long
        Private _StockVal As Long
        Private _FNOM2M As Long
        Private _PremiumDr As Long
        Private _PremiumCr As Long
        Private _OptM2M As Long
        Private _NetWorth As Long
        Private _CurrSpanMgn As Long
        Private _CurrExpMgn As Long
        Private _TotalMgn As Long
        Private _IncDecMgn As Long
        Private _FNOOptM2M As Long
        Private _FNOSpanMgn As Long
        Private _FNOExpMgn As Long
        Private _ForexOptM2M As Long
        Private _ForexPremDr As Long
        Private _ForexPremCr As Long
        Private _ForexTotMgn As Long
        Private _AddExpMgn As Long
        Private _MCXM2M As Long
        Private _NCDEXM2M As Long
        Private _MCXOptMTM As Long
        Private _NCDEXOptMTM As Long
        Private _MCXOptBuyPremium As Long
        Private _MCXOptSellPremium As Long
        Private _NCDEXOptBuyPremium As Long
        Private _NCDEXOptSellPremium As Long
        Private _SpanMgnMCX As Long
        Private _ExposureMgnMCX As Long
        Private _TotmgnMCX As Long
        Private _SpanmgnNCDEX As Long
        Private _ExposuremgnNCDEX As Long
        Private _TotmgnNCDEX As Long
        Private _TendMgn As Long
        Private _AddMgn As Long
        Private _SpecialMgn As Long

        Public Property ClientCode() As String
            Get
                Return (Byte2String(_ClientCode))
            End Get
            Set(ByVal Value As String)
                _ClientCode = Encoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property ' ClientCode As String
        Public Property BranchID() As String
            Get
                Return (Byte2String(_BranchID))
            End Get
            Set(ByVal Value As String)
                _BranchID = Encoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property ' BranchID As String
        Public Property BranchName() As String
            Get
                Return (Byte2String(_BranchName))
            End Get
            Set(ByVal Value As String)
                ' BranchName and RMName are 40 bytes here, narrower than the 50-byte BranchName in
                ' stDeliveryTurnoverReportData, so the same text can be cut at a different length
                ' depending on the record.
                _BranchName = Encoding.ASCII.GetBytes(Value.PadRight(41).Remove(40))
            End Set
        End Property ' BranchName As String
        Public Property RMName() As String
            Get
                Return (Byte2String(_RMName))
            End Get
            Set(ByVal Value As String)
                _RMName = Encoding.ASCII.GetBytes(Value.PadRight(41).Remove(40))
            End Set
        End Property ' RMName As String
        Public Property LedBal() As Single
            Get
                Return (_LedBal / 100)
            End Get
            Set(ByVal Value As Single)
                _LedBal = Value * 100
            End Set
        End Property ' LedBal As Single
        Public Property StockVal() As Single
            Get
                Return (_StockVal / 100)
            End Get
            Set(ByVal Value As Single)
                _StockVal = Value * 100
            End Set
        End Property ' StockVal As Single
        Public Property FNOM2M() As Single
            Get
                Return (_FNOM2M / 100)
            End Get
            Set(ByVal Value As Single)
                _FNOM2M = Value * 100
            End Set
        End Property ' FNOM2M As Single
        Public Property FNOOptM2M() As Single
            Get
                Return (_FNOOptM2M / 100)
            End Get
            Set(ByVal Value As Single)
                _FNOOptM2M = Value * 100
            End Set
        End Property ' FNOOptM2M As Single
        Public Property ForexPremDr() As Single
            Get
                Return (_ForexPremDr / 100)
            End Get
            Set(ByVal Value As Single)
                _ForexPremDr = Value * 100
            End Set
        End Property ' ForexPremDr As Single
        Public Property ForexPremCr() As Single
            Get
                Return (_ForexPremCr / 100)
            End Get
            Set(ByVal Value As Single)
                _ForexPremCr = Value * 100
            End Set
        End Property ' ForexPremCr As Single
        Public Property PremiumDr() As Single
            Get
                Return (_PremiumDr / 100)
            End Get
            Set(ByVal Value As Single)
                _PremiumDr = Value * 100
            End Set
        End Property ' PremiumDr As Single
        Public Property PremiumCr() As Single
            Get
                Return (_PremiumCr / 100)
            End Get
            Set(ByVal Value As Single)
                _PremiumCr = Value * 100
            End Set
        End Property ' PremiumCr As Single
        Public Property OptM2M() As Single
            Get
                Return (_OptM2M / 100)
            End Get
            Set(ByVal Value As Single)
                _OptM2M = Value * 100
            End Set
        End Property ' OptM2M As Single
        Public Property ForexOptM2M() As Single
            Get
                Return (_ForexOptM2M / 100)
            End Get
            Set(ByVal Value As Single)
                _ForexOptM2M = Value * 100
            End Set
        End Property ' ForexOptM2M As Single
        Public Property NetWorth() As Single
            Get
                Return (_NetWorth / 100)
            End Get
            Set(ByVal Value As Single)
                _NetWorth = Value * 100
            End Set
        End Property ' NetWorth As Single
        Public Property CurrSpanMgn() As Single
            Get
                Return (_CurrSpanMgn / 100)
            End Get
            Set(ByVal Value As Single)
                _CurrSpanMgn = Value * 100
            End Set
        End Property ' CurrSpanMgn As Single
        Public Property FNOSpanMgn() As Single
            Get
                Return (_FNOSpanMgn / 100)
            End Get
            Set(ByVal Value As Single)
                _FNOSpanMgn = Value * 100
            End Set
        End Property ' FNOSpanMgn As Single
        Public Property FNOExpMgn() As Single
            Get
                Return (_FNOExpMgn / 100)
            End Get
            Set(ByVal Value As Single)
                _FNOExpMgn = Value * 100
            End Set
        End Property ' FNOExpMgn As Single
        Public Property CurrExpMgn() As Single
            Get
                Return (_CurrExpMgn / 100)
            End Get
            Set(ByVal Value As Single)
                _CurrExpMgn = Value * 100
            End Set
        End Property ' CurrExpMgn As Single
        Public Property ForexTotMgn() As Single
            Get
                Return (_ForexTotMgn / 100)
            End Get
            Set(ByVal Value As Single)
                _ForexTotMgn = Value * 100
            End Set
        End Property ' ForexTotMgn As Single

        Public Property MCXM2M() As Single
            Get
                Return (_MCXM2M / 100)
            End Get
            Set(ByVal Value As Single)
                _MCXM2M = Value * 100
            End Set
        End Property ' MCXM2M As Single

        Public Property NCDEXM2M() As Single
            Get
                Return (_NCDEXM2M / 100)
            End Get
            Set(ByVal Value As Single)
                _NCDEXM2M = Value * 100
            End Set
        End Property ' NCDEXM2M As Single


        Public Property MCXOptMTM() As Single
            Get
                Return (_MCXOptMTM / 100)
            End Get
            Set(ByVal Value As Single)
                _MCXOptMTM = Value * 100
            End Set
        End Property ' MCXOptMTM As Single


        Public Property NCDEXOptMTM() As Single
            Get
                Return (_NCDEXOptMTM / 100)
            End Get
            Set(ByVal Value As Single)
                _NCDEXOptMTM = Value * 100
            End Set
        End Property ' NCDEXOptMTM As Single


        Public Property MCXOptBuyPremium() As Single
            Get
                Return (_MCXOptBuyPremium / 100)
            End Get
            Set(ByVal Value As Single)
                _MCXOptBuyPremium = Value * 100
            End Set
        End Property ' MCXOptBuyPremium As Single


        Public Property MCXOptSellPremium() As Single
            Get
                Return (_MCXOptSellPremium / 100)
            End Get
            Set(ByVal Value As Single)
                _MCXOptSellPremium = Value * 100
            End Set
        End Property ' MCXOptSellPremium As Single


        Public Property NCDEXOptBuyPremium() As Single
            Get
                Return (_NCDEXOptBuyPremium / 100)
            End Get
            Set(ByVal Value As Single)
                _NCDEXOptBuyPremium = Value * 100
            End Set
        End Property ' NCDEXOptBuyPremium As Single


        Public Property NCDEXOptSellPremium() As Single
            Get
                Return (_NCDEXOptSellPremium / 100)
            End Get
            Set(ByVal Value As Single)
                _NCDEXOptSellPremium = Value * 100
            End Set
        End Property ' NCDEXOptSellPremium As Single

        Public Property SpanMgnMCX() As Single
            Get
                Return (_SpanMgnMCX / 100)
            End Get
            Set(ByVal Value As Single)
                _SpanMgnMCX = Value * 100
            End Set
        End Property ' SpanMgnMCX As Single


        Public Property ExposureMgnMCX() As Single
            Get
                Return (_ExposureMgnMCX / 100)
            End Get
            Set(ByVal Value As Single)
                _ExposureMgnMCX = Value * 100
            End Set
        End Property ' ExposureMgnMCX As Single


        Public Property TotmgnMCX() As Single
            Get
                Return (_TotmgnMCX / 100)
            End Get
            Set(ByVal Value As Single)
                _TotmgnMCX = Value * 100
            End Set
        End Property ' TotmgnMCX As Single


        Public Property SpanmgnNCDEX() As Single
            Get
                Return (_SpanmgnNCDEX / 100)
            End Get
            Set(ByVal Value As Single)
                _SpanmgnNCDEX = Value * 100
            End Set
        End Property ' SpanmgnNCDEX As Single


        Public Property ExposuremgnNCDEX() As Single
            Get
                Return (_ExposuremgnNCDEX / 100)
            End Get
            Set(ByVal Value As Single)
                _ExposuremgnNCDEX = Value * 100
            End Set
        End Property ' ExposuremgnNCDEX As Single


        Public Property TotmgnNCDEX() As Single
            Get
                Return (_TotmgnNCDEX / 100)
            End Get
            Set(ByVal Value As Single)
                _TotmgnNCDEX = Value * 100
            End Set
        End Property ' TotmgnNCDEX As Single

        Public Property TendMgn() As Single
            Get
                Return (_TendMgn / 100)
            End Get
            Set(ByVal Value As Single)
                _TendMgn = Value * 100
            End Set
        End Property ' TendMgn As Single

        Public Property AddMgn() As Single
            Get
                Return (_AddMgn / 100)
            End Get
            Set(ByVal Value As Single)
                _AddMgn = Value * 100
            End Set
        End Property ' AddMgn As Single

        Public Property SpecialMgn() As Single
            Get
                Return (_SpecialMgn / 100)
            End Get
            Set(ByVal Value As Single)
                _SpecialMgn = Value * 100
            End Set
        End Property ' SpecialMgn As Single

        ''' <summary>
        ''' TotalMgn is a single stored field, not a sum: the getter does not add the span, exposure
        ''' or other margin fields.
        ''' </summary>
        Public Property TotalMgn() As Single
            Get
                Return (_TotalMgn / 100)
            End Get
            Set(ByVal Value As Single)
                _TotalMgn = Value * 100
            End Set
        End Property ' TotalMgn As Single

        ''' <summary>
        ''' A negative Single is scaled and rounded the same way as a positive one, so the sign is
        ''' kept in the stored Long.
        ''' </summary>
        Public Property IncDecMgn() As Single
            Get
                Return (_IncDecMgn / 100)
            End Get
            Set(ByVal Value As Single)
                _IncDecMgn = Value * 100
            End Set
        End Property ' IncDecMgn As Single

        Public Property AddExpMgn() As Single
            Get
                Return (_AddExpMgn / 100)
            End Get
            Set(ByVal Value As Single)
                _AddExpMgn = Value * 100
            End Set
        End Property ' AddExpMgn As Single
    End Structure ' stRaldavelOptionM2MData

    ''' <summary>
    ''' 20 bytes of text, six private Longs and two private Singles give a 76-byte marshaled record.
    ''' The Longs round to whole hundredths, but the two cover-percentage fields are Singles, so
    ''' their scaled value keeps its fraction.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stAlvomexCombM2MData
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Private _BranchID() As Byte
        Private _CashLedBal As Long
        Private _FNOLedBal As Long
        Private _FNOMargin As Long
        Private _NetValue As Long
        Private _M2M As Long
        Private _ShortSell As Long
        ''' <summary>
        ''' Each Single is 4 bytes, so these two fields add 8 bytes after the Longs. Storing Value ×
        ''' 100 in a Single involves no integer conversion; it only shifts the scale.
        ''' </summary>
        Private _CoverPercOnM2M As Single
        Private _CoverPercFNOMargin As Single

        Public Property ClientCode() As String
            Get
                Return (Byte2String(_ClientCode))
            End Get
            Set(ByVal Value As String)
                _ClientCode = Encoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property ' ClientCode As String
        Public Property BranchID() As String
            Get
                Return (Byte2String(_BranchID))
            End Get
            Set(ByVal Value As String)
                _BranchID = Encoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property ' BranchID As String
        ''' <summary>
        ''' M2M rounds like the other Long-backed properties: 987.654 becomes 98765.4, is stored as
        ''' 98765, and reads back as 987.65.
        ''' </summary>
        Public Property M2M() As Single
            Get
                Return (_M2M / 100)
            End Get
            Set(ByVal Value As Single)
                _M2M = Value * 100
            End Set
        End Property ' M2M As Single
        Public Property CashLedBal() As Single
            Get
                Return (_CashLedBal / 100)
            End Get
            Set(ByVal Value As Single)
                _CashLedBal = Value * 100
            End Set
        End Property ' CashLedBal As Single
        Public Property FNOLedBal() As Single
            Get
                Return (_FNOLedBal / 100)
            End Get
            Set(ByVal Value As Single)
                _FNOLedBal = Value * 100
            End Set
        End Property ' FNOLedBal As Single
        Public Property NetValue() As Single
            Get
                Return (_NetValue / 100)
            End Get
            Set(ByVal Value As Single)
                _NetValue = Value * 100
            End Set
        End Property ' NetValue As Single
        Public Property ShortSell() As Single
            Get
                Return (_ShortSell / 100)
            End Get
            Set(ByVal Value As Single)
                _ShortSell = Value * 100
            End Set
        End Property ' ShortSell As Single
        Public Property FNOMargin() As Single
            Get
                Return (_FNOMargin / 100)
            End Get
            Set(ByVal Value As Single)
                _FNOMargin = Value * 100
            End Set
        End Property ' FNOMargin As Single
        Public Property CoverPercOnM2M() As Single
            Get
                Return (_CoverPercOnM2M / 100)
            End Get
            Set(ByVal Value As Single)
                ' 12.345 is stored as about 1234.5, and the getter divides back to about 12.345.
                ' Any error comes only from Single arithmetic, not from rounding to a whole
                ' number.
                _CoverPercOnM2M = Value * 100
            End Set
        End Property ' CoverPercOnM2M As Single
        Public Property CoverPercFNOMargin() As Single
            Get
                Return (_CoverPercFNOMargin / 100)
            End Get
            Set(ByVal Value As Single)
                _CoverPercFNOMargin = Value * 100
            End Set
        End Property ' CoverPercFNOMargin As Single
    End Structure ' stAlvomexCombM2MData

End Module
