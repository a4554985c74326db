' Declares fixed-layout records for arbitrage, position, dealer-trade, commodity and dealer-lookup
' data. Each is a sequential structure packed to 2 bytes, meant to be marshalled to or from a raw
' byte block. Text lives in fixed-width ASCII byte arrays, and each setter pads with spaces or
' cuts to the exact SizeConst, so field widths match the declared layout. Numbers are 64-bit Long
' fields. Many stay public and raw, while money and price fields are private and read through
' properties that divide by 100 or 10000 and multiply back on write. Layout follows field
' declaration order only, so properties add no bytes wherever they sit.
Imports System.String
Imports System.Text
Imports System.Runtime.InteropServices


Partial Public Module mdlStructures
    ''' <summary>
    ''' Marshalled size is 372 bytes: 132 bytes of text arrays (10+10+10+2+50+50), then 30
    ''' eight-byte Longs, including the seven declared at the end. Pack:=2 adds no padding here
    ''' because 132 is even.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
   Public Structure ArbitrageRep1Data

        ''' <summary>
        ''' Each text field is a byte array whose length the setter fixes at SizeConst. Assigning
        ''' the array any other way must keep that length, because the marshaller works against the
        ''' declared size.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _DealerID() As Byte

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _USERID() As Byte

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Private _ExchType() As Byte

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _DealerName() As Byte

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _Sector() As Byte

        ''' <summary>
        ''' Fields declared with Dim inside a Structure are Public, so these quantities are read and
        ''' written directly, with no scaling.
        ''' </summary>
        Dim BOD As Long
        Dim NetPosn As Long
        Dim BuyQty As Long
        Dim SellQty As Long

        ''' <summary>
        ''' Private scaled values. Those behind Single properties below hold ten-thousandths, and
        ''' those behind Double properties hold hundredths. _Value has no property but still
        ''' occupies its eight bytes in the layout.
        ''' </summary>
        Private _Booked As Long
        Private _Value As Long
        Private _BuyValue As Long
        Private _SellValue As Long
        Private _BuyAvgRate As Long
        Private _SellAvgRate As Long
        Private _Rate As Long
        Private _BuyPrice As Long
        Private _SellPrice As Long
        Private _LastRate As Long
        Private _M2M As Long
        Private _BookedM2m As Long
        Private _NetM2M As Long
        Private _Expenses As Long
        Private _SPANMgn As Long
        Private _ExpMgn As Long
        Private _LiqValue As Long
        Private _Turnover As Long
        Private _Netvalue As Long

        Public Property ClientCode As String
            Set(value As String)
                ' Padding to 11 and then calling Remove(10) yields exactly 10 characters whatever
                ' the input. "AB12" becomes "AB12" plus six spaces, and a 12-character code loses
                ' its last two. Padding one past the width keeps Remove from throwing, since
                ' String.Remove(n) needs n below the length. ASCII encoding gives one byte per
                ' character and maps non-ASCII characters to '?'. A Nothing value throws
                ' NullReferenceException at PadRight.
                _ClientCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
            Get
                ' The getter hands the whole 10-byte array, trailing pad spaces included, to
                ' Byte2String. In a default instance whose property was never set, the array is
                ' Nothing.
                ClientCode = Byte2String(_ClientCode)
            End Get
        End Property

        ''' <summary>
        ''' DealerID and USERID follow the same fit-to-width rule as ClientCode, each filling
        ''' exactly 10 bytes.
        ''' </summary>
        Public Property DealerID As String
            Set(value As String)

                _DealerID = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
            Get
                DealerID = Byte2String(_DealerID)
            End Get
        End Property

        Public Property USERID As String
            Set(value As String)
                _USERID = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
            Get
                USERID = Byte2String(_USERID)
            End Get
        End Property

        Public Property DealerName As String
            Set(value As String)
                ' Fifty-byte width: padded to 51, then cut at 50, so a name longer than 50
                ' characters is truncated without any error.
                _DealerName = ASCIIEncoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
            Get
                DealerName = Byte2String(_DealerName)
            End Get
        End Property

        Public Property Sector As String
            Set(value As String)
                _Sector = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
            Get
                Sector = Byte2String(_Sector)
            End Get
        End Property

        Public Property ExchType As String
            Set(value As String)
                ' Two-byte field: pad to 3, cut at 2, so "A" is stored as "A " and "ABC" as "AB".
                _ExchType = ASCIIEncoding.ASCII.GetBytes(value.PadRight(3).Remove(2))
            End Set
            Get
                ExchType = Byte2String(_ExchType)
            End Get
        End Property

        ''' <summary>
        ''' Prices here use a scale of 10000. The setter multiplies, and VB's implicit
        ''' Single-to-Long conversion rounds to nearest with ties to even. So 12.34567 becomes
        ''' 123456.7, then 123457, and reads back as 12.3457.
        ''' </summary>
        Public Property Rate() As Single
            Get
                ' The / operator yields a Double, which is narrowed implicitly to the Single
                ' return type. Only about seven significant digits come back, so a large price
                ' loses its last decimal places on the way out.
                Rate = _Rate / 10000
            End Get
            Set(ByVal Value As Single)
                _Rate = Value * 10000
            End Set
        End Property

        Public Property BuyPrice() As Single
            Get
                BuyPrice = _BuyPrice / 10000
            End Get
            Set(ByVal Value As Single)
                _BuyPrice = Value * 10000
            End Set
        End Property
        Public Property BuyAvgRate() As Single
            Get
                BuyAvgRate = _BuyAvgRate / 10000
            End Get
            Set(ByVal Value As Single)
                _BuyAvgRate = Value * 10000
            End Set
        End Property
        Public Property SellAvgRate() As Single
            Get
                SellAvgRate = _SellAvgRate / 10000
            End Get
            Set(ByVal Value As Single)
                _SellAvgRate = Value * 10000
            End Set
        End Property
        Public Property SellPrice() As Single
            Get
                SellPrice = _SellPrice / 10000
            End Get
            Set(ByVal Value As Single)
                _SellPrice = Value * 10000
            End Set
        End Property

        ''' <summary>
        ''' Double amounts use a scale of 100. The setter rounds Value*100 to a Long. The getter
        ''' divides by 100 and passes the quotient through CSng before widening it back to Double,
        ''' so the result carries Single precision. For example, a stored 9876543212 gives
        ''' 98765432.12, which CSng turns into 98765432.
        ''' </summary>
        Public Property LastRate() As Double
            Get
                LastRate = CSng(_LastRate / 100)
            End Get
            Set(ByVal Value As Double)
                ' If Value*100 falls outside Long range, beyond about 9.22E16 in this unit, the
                ' conversion throws OverflowException rather than wrapping.
                _LastRate = Value * 100
            End Set
        End Property

        Public Property M2M() As Double
            Get
                M2M = CSng(_M2M / 100)
            End Get
            Set(ByVal Value As Double)
                _M2M = Value * 100
            End Set
        End Property

        ''' <summary>
        ''' Negative amounts keep their sign through the round trip because the backing Long is
        ''' signed. For example, -1502.5 is stored as -150250 and read back as -1502.5.
        ''' </summary>
        Public Property Booked() As Double
            Get
                Booked = CSng(_Booked / 100)
            End Get
            Set(ByVal Value As Double)
                _Booked = Value * 100
            End Set
        End Property

        Public Property BookedM2m() As Double
            Get
                BookedM2m = CSng(_BookedM2m / 100)
            End Get
            Set(ByVal Value As Double)
                _BookedM2m = Value * 100
            End Set
        End Property

        ''' <summary>
        ''' Buy and sell values use the hundredths scale, unlike BuyAvgRate and SellAvgRate above,
        ''' whose backing Longs hold ten-thousandths. Copying a raw field from one group to the
        ''' other would be off by a factor of 100.
        ''' </summary>
        Public Property BuyValue() As Double
            Get
                BuyValue = CSng(_BuyValue / 100)
            End Get
            Set(ByVal Value As Double)
                _BuyValue = Value * 100
            End Set
        End Property

        Public Property SellValue() As Double
            Get
                SellValue = CSng(_SellValue / 100)
            End Get
            Set(ByVal Value As Double)
                _SellValue = Value * 100
            End Set
        End Property
        Public Property NetM2M() As Double
            Get
                NetM2M = CSng(_NetM2M / 100)
            End Get
            Set(ByVal Value As Double)
                _NetM2M = Value * 100
            End Set
        End Property

        Public Property Expenses() As Double
            Get
                Expenses = CSng(_Expenses / 100)
            End Get
            Set(ByVal Value As Double)
                _Expenses = Value * 100
            End Set
        End Property
        ''' <summary>
        ''' Margin figures follow the same hundredths round trip. IncDecSpanMgn and IncDecExpMgn at
        ''' the end of the structure are raw public Longs with no property, so this structure
        ''' applies no scaling to them.
        ''' </summary>
        Public Property SPANMgn() As Double
            Get
                SPANMgn = CSng(_SPANMgn / 100)
            End Get
            Set(ByVal Value As Double)
                _SPANMgn = Value * 100
            End Set
        End Property

        Public Property ExpMgn() As Double
            Get
                ExpMgn = CSng(_ExpMgn / 100)
            End Get
            Set(ByVal Value As Double)
                _ExpMgn = Value * 100
            End Set
        End Property

        Public Property LiqValue() As Double
            Get
                LiqValue = CSng(_LiqValue / 100)
            End Get
            Set(ByVal Value As Double)
                _LiqValue = Value * 100
            End Set
        End Property

        Public Property Turnover() As Double
            Get
                Turnover = CSng(_Turnover / 100)
            End Get
            Set(ByVal Value As Double)
                _Turnover = Value * 100
            End Set
        End Property
        Public Property Netvalue() As Double
            Get
                Netvalue = CSng(_Netvalue / 100)
            End Get
            Set(ByVal Value As Double)
                _Netvalue = Value * 100
            End Set
        End Property

        ''' <summary>
        ''' These Dim fields are Public and come after _Netvalue in the marshalled layout, filling
        ''' its last 56 bytes, even though they are declared after the properties. Layout follows
        ''' field order alone, so moving them changes the offsets of every field that would then
        ''' follow.
        ''' </summary>
        Dim BodNetVal As Long
        Dim DaysNetVal As Long
        Dim IncDecTotalMgn As Long
        Dim IncDecSpanMgn As Long
        Dim IncDecExpMgn As Long
        Dim ChangedLTP As Long
        Dim ChangedMTM As Long
    End Structure

    ''' <summary>
    ''' Marshalled size is 300 bytes: text arrays total 148 bytes (10+10+10+15+50+50+3), then 19
    ''' Longs. Unlike ArbitrageRep1Data, every scaled property here is a Single at a scale of 100,
    ''' prices included.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stArbritage1DetailsData
        ''' <summary>
        ''' _BranchCode is public as well as wrapped by a property. Code that assigns it directly
        ''' must supply exactly 10 bytes, as the setter does.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Public _BranchCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BSEScripCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _NSEScripCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _SymbolSeries() As Byte


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _Sector() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Private _Exchange() As Byte

        ''' <summary>
        ''' Nsevar, Bsevar and the quantity fields are unscaled public Longs. Expiry, declared with
        ''' Dim, is public too.
        ''' </summary>
        Public Nsevar As Long
        Public Bsevar As Long
        Dim Expiry As Long
        Public BOD As Long
        Public BuyQty As Long
        Public SellQty As Long
        Private _StrikePrice As Long
        Private _Rate As Long
        Private _BODValue As Long
        Private _BuyValue As Long
        Private _SellValue As Long
        Private _BuyAvgRate As Long
        Private _SellAvgRate As Long
        Private _NetValue As Long
        Private _LastRate As Long
        Private _SPANMgn As Long
        Private _ExposureMgn As Long
        Private _Booked As Long
        Private _M2M As Long


        Public Property BranchCode As String
            Set(value As String)
                _BranchCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
            Get
                BranchCode = Byte2String(_BranchCode)
            End Get
        End Property
        Public Property ClientCode As String
            Set(value As String)
                _ClientCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
            Get
                ClientCode = Byte2String(_ClientCode)
            End Get
        End Property

        Public Property Exchange As String
            Set(value As String)
                ' Three-byte field: pad to 4, cut at 3.
                _Exchange = ASCIIEncoding.ASCII.GetBytes(value.PadRight(4).Remove(3))
            End Set
            Get
                Exchange = Byte2String(_Exchange)
            End Get
        End Property
        Public Property BSEScripCode As String
            Set(value As String)
                _BSEScripCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
            Get
                BSEScripCode = Byte2String(_BSEScripCode)
            End Get
        End Property

        Public Property NSEScripCode As String
            Set(value As String)
                ' The NSE scrip code gets 15 bytes, while the BSE code above gets 10. Each setter
                ' pads to SizeConst+1 and cuts at SizeConst.
                _NSEScripCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
            Get
                NSEScripCode = Byte2String(_NSEScripCode)
            End Get
        End Property

        Public Property Sector As String
            Set(value As String)
                _Sector = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
            Get
                Sector = Byte2String(_Sector)
            End Get
        End Property


        Public Property SymbolSeries As String
            Set(value As String)
                _SymbolSeries = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
            Get
                SymbolSeries = Byte2String(_SymbolSeries)
            End Get
        End Property

        ''' <summary>
        ''' Hundredths scale: 1234.56 is stored as 123456 and read back through a Double quotient
        ''' narrowed to Single.
        ''' </summary>
        Public Property BODValue() As Single
            Get
                BODValue = _BODValue / 100
            End Get
            Set(ByVal Value As Single)
                _BODValue = Value * 100
            End Set
        End Property

        Public Property BuyValue() As Single
            Get
                BuyValue = _BuyValue / 100
            End Get
            Set(ByVal Value As Single)
                _BuyValue = Value * 100
            End Set
        End Property
        Public Property SellValue() As Single
            Get
                SellValue = _SellValue / 100
            End Get
            Set(ByVal Value As Single)
                _SellValue = Value * 100
            End Set
        End Property

        Public Property NetValue() As Single
            Get
                NetValue = _NetValue / 100
            End Get
            Set(ByVal Value As Single)
                _NetValue = Value * 100
            End Set
        End Property

        Public Property StrikePrice() As Single
            Get
                StrikePrice = _StrikePrice / 100
            End Get
            Set(ByVal Value As Single)
                _StrikePrice = Value * 100
            End Set
        End Property


        ''' <summary>
        ''' Rate here holds hundredths, whereas ArbitrageRep1Data.Rate holds ten-thousandths. The
        ''' same raw value reads 100 times larger through this property.
        ''' </summary>
        Public Property Rate() As Single
            Get
                Rate = _Rate / 100
            End Get
            Set(ByVal Value As Single)
                _Rate = Value * 100
            End Set
        End Property


        Public Property BuyAvgRate() As Single
            Get
                BuyAvgRate = _BuyAvgRate / 100
            End Get
            Set(ByVal Value As Single)
                _BuyAvgRate = Value * 100
            End Set
        End Property
        Public Property SellAvgRate() As Single
            Get
                SellAvgRate = _SellAvgRate / 100
            End Get
            Set(ByVal Value As Single)
                _SellAvgRate = Value * 100
            End Set
        End Property

        Public Property LastRate() As Single
            Get
                LastRate = _LastRate / 100
            End Get
            Set(ByVal Value As Single)
                _LastRate = Value * 100
            End Set
        End Property
        ''' <summary>
        ''' The setter conversion throws OverflowException when Value*100 exceeds Long range. A
        ''' Single can reach about 3.4E38, far above that limit.
        ''' </summary>
        Public Property SPANMgn() As Single

            Get
                SPANMgn = _SPANMgn / 100
            End Get
            Set(ByVal Value As Single)
                _SPANMgn = Value * 100
            End Set
        End Property
        Public Property ExposureMgn() As Single
            Get
                ExposureMgn = _ExposureMgn / 100
            End Get
            Set(ByVal Value As Single)
                _ExposureMgn = Value * 100
            End Set
        End Property
        Public Property Booked() As Single
            Get
                Booked = _Booked / 100
            End Get
            Set(ByVal Value As Single)
                _Booked = Value * 100
            End Set
        End Property
        Public Property M2M() As Single
            Get
                M2M = _M2M / 100
            End Get
            Set(ByVal Value As Single)
                _M2M = Value * 100
            End Set
        End Property
    End Structure
    ''' <summary>
    ''' Marshalled size is 100 bytes: 60 bytes of text (10+50) and five raw public Longs, none
    ''' scaled by this structure.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure ArbitrageRep2Data
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _ClientName() As Byte

        Public GrossExpenses As Long
        Public Expenses As Long
        Public FundUtil As Long
        Public NetProfitLoss As Long
        Public LatencyTime As Long

        Public Property ClientCode As String
            Set(value As String)
                _ClientCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
            Get
                ClientCode = Byte2String(_ClientCode)
            End Get
        End Property

        Public Property ClientName As String
            Set(value As String)
                _ClientName = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
            Get
                ClientName = Byte2String(_ClientName)
            End Get
        End Property


    End Structure

    ''' <summary>
    ''' Text arrays total 85 bytes (10+10+15+50), an odd count, so Pack:=2 inserts one padding byte
    ''' and BOD starts at offset 86. Eight Longs follow, for a total of 150 bytes, and any code
    ''' reading the raw block must skip that gap.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stAllSegmentPosnResponseData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BSEScripCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _NSEScripCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _SymbolSeries() As Byte

        ''' <summary>
        ''' The per-segment quantities and the net position are raw public Longs.
        ''' </summary>
        Public BOD As Long
        Public BCashQty As Long
        Public NCashQty As Long
        Public NFNOQty As Long
        Public NETPosnQty As Long

        Private _BCashAvgPrice As Long
        Private _NCashAvgPrice As Long
        Private _NFNOAvgPrice As Long


        Public Property ClientCode As String
            Set(value As String)
                _ClientCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
            Get
                ClientCode = Byte2String(_ClientCode)
            End Get
        End Property

        Public Property NSEScripCode As String
            Set(value As String)
                _NSEScripCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
            Get
                NSEScripCode = Byte2String(_NSEScripCode)
            End Get
        End Property

        Public Property BSEScripCode As String
            Set(value As String)
                _BSEScripCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
            Get
                BSEScripCode = Byte2String(_BSEScripCode)
            End Get
        End Property
        Public Property SymbolSeries As String
            Set(value As String)
                _SymbolSeries = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
            Get
                SymbolSeries = Byte2String(_SymbolSeries)
            End Get
        End Property

        ''' <summary>
        ''' Cash average prices use a scale of 10000, so 245.1234 is stored as 2451234.
        ''' </summary>
        Public Property BCashAvgPrice() As Single
            Get
                BCashAvgPrice = _BCashAvgPrice / 10000
            End Get
            Set(ByVal Value As Single)
                _BCashAvgPrice = Value * 10000
            End Set
        End Property

        Public Property NCashAvgPrice() As Single
            Get
                NCashAvgPrice = _NCashAvgPrice / 10000
            End Get
            Set(ByVal Value As Single)
                _NCashAvgPrice = Value * 10000
            End Set
        End Property

        ''' <summary>
        ''' This average price uses a scale of 100, not 10000, so 245.12 is stored as 24512. Its raw
        ''' field therefore cannot be compared directly with the two cash price fields above.
        ''' </summary>
        Public Property NFNOAvgPrice() As Single
            Get
                NFNOAvgPrice = _NFNOAvgPrice / 100
            End Get
            Set(ByVal Value As Single)
                _NFNOAvgPrice = Value * 100
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' Marshalled size is 406 bytes: 110 bytes of text (15+15+50+15+15), then 37 public Longs. No
    ''' property scales any of the numeric fields. _ClientCode has no property, yet its 15 bytes
    ''' remain in the layout between SymbolSeries and GroupID.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stArbitrageRep3Data

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _DealerID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _NSEScripCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _SymbolSeries() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _GroupID() As Byte

        ''' <summary>
        ''' Every number from here on is a raw public Long. Whatever scale the values carry is not
        ''' converted by this structure.
        ''' </summary>
        Public CMQty As Long
        Public CurrFNO As Long
        Public NearFNO As Long
        Public FarFNO As Long
        Public BCashQty As Long
        Public NetQty As Long
        Public NCashExpenses As Long
        Public BCashExpenses As Long
        Public Booked As Long
        Public M2M As Long
        Public BkdM2M As Long
        Public Latency As Long
        Public CashFundUtilised As Long
        Public FNOMgn As Long
        Public Expense As Long
        Public FundUtiExpense As Long
        Public FNOExpense As Long
        Public TotalExpense As Long
        Public PNL As Long
        Public PNLExpense As Long
        Public BKDM2MExpense As Long
        Public CurrMgn As Long
        Public CurrExpense As Long
        Public OpBal As Long
        Public TCCM As Long
        Public TCFO As Long
        Public STTCM As Long
        Public STTDEL As Long
        Public STTFO As Long
        Public STAMP As Long
        Public Expenses As Long
        Public FundUtil As Long
        Public Expenses1 As Long
        Public NetPL As Long
        Public BOD As Long
        Public MCXMgn As Long
        Public NCDEXMgn As Long

        ''' <summary>
        ''' DealerID here is 15 bytes, not the 10 used by several other structures. A 12-character
        ''' ID fits whole here but loses two characters when set on ArbitrageRep1Data.
        ''' </summary>
        Public Property DealerID As String
            Set(value As String)
                Me._DealerID = ASCIIEncoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
            Get
                DealerID = Byte2String(Me._DealerID)
            End Get
        End Property

        Public Property GroupID As String
            Set(value As String)
                Me._GroupID = ASCIIEncoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
            Get
                GroupID = Byte2String(Me._GroupID)
            End Get
        End Property

        Public Property NSEScripCode As String
            Set(value As String)
                _NSEScripCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
            Get
                NSEScripCode = Byte2String(_NSEScripCode)
            End Get
        End Property

        Public Property SymbolSeries As String
            Set(value As String)
                _SymbolSeries = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
            Get
                SymbolSeries = Byte2String(_SymbolSeries)
            End Get
        End Property

    End Structure

    ''' <summary>
    ''' Text arrays total 101 bytes (10+10+10+15+50+4+2), so one padding byte precedes BODQty at
    ''' offset 102. The two Longs end at 118, the two-byte Buysell ends at 120, and six more Longs
    ''' bring the total to 168 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> Public Structure stDealerTradeData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _DealerID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ScripCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _ScripCodeNSE() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _SymbolSeries() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Private _Series() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Private _Exchtype() As Byte

        Public BODQty As Long
        Public BODRate As Long
        ''' <summary>
        ''' Buysell is a two-byte Short. With Pack:=2, the next Long follows it at once with no
        ''' padding.
        ''' </summary>
        Public Buysell As Short
        Public TradedQty As Long
        Public TradePrice As Long
        Public OrderNo As Long
        Public TradeNo As Long
        Public Ordertime As Long
        Public TerminalID As Long

        Public Property DealerID As String
            Set(value As String)
                _DealerID = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
            Get
                DealerID = Byte2String(_DealerID)
            End Get
        End Property
        Public Property ClientCode As String
            Set(value As String)
                _ClientCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
            Get
                ClientCode = Byte2String(_ClientCode)
            End Get
        End Property

        Public Property ScripCode As String
            Set(value As String)
                ' ScripCode is cut to 10 bytes, while ScripCodeNse below is cut to 15.
                _ScripCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
            Get
                ScripCode = Byte2String(_ScripCode)
            End Get

        End Property
        Public Property ScripCodeNse As String
            Set(value As String)
                _ScripCodeNSE = ASCIIEncoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
            Get
                ScripCodeNse = Byte2String(_ScripCodeNSE)
            End Get
        End Property

        Public Property SymbolSeries As String
            Set(value As String)
                _SymbolSeries = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
            Get
                SymbolSeries = Byte2String(_SymbolSeries)
            End Get
        End Property

        Public Property Series As String
            Set(value As String)
                ' Four-byte field: pad to 5, cut at 4.
                _Series = ASCIIEncoding.ASCII.GetBytes(value.PadRight(5).Remove(4))
            End Set
            Get
                Series = Byte2String(_Series)
            End Get

        End Property

        Public Property ExchType As String
            Set(value As String)
                _Exchtype = ASCIIEncoding.ASCII.GetBytes(value.PadRight(3).Remove(2))
            End Set
            Get
                ExchType = Byte2String(_Exchtype)
            End Get
        End Property

    End Structure

    ''' <summary>
    ''' Marshalled size is 50 bytes: a 10-byte dealer ID and five raw public Longs.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stDealernetPosnData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _DealerID() As Byte

        Public Expenses As Long
        Public Exposure As Long
        Public FundUtlize As Long
        Public TurnOver As Long
        Public NetProfit As Long

        Public Property DealerID As String
            Set(value As String)
                _DealerID = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
            Get
                DealerID = Byte2String(_DealerID)
            End Get
        End Property

    End Structure

    ''' <summary>
    ''' Marshalled size is 252 bytes: 92 bytes of text (10+10+2+50+20), then 20 Longs. Five
    ''' quantities, including MKTLOT, are raw public fields. The other fifteen sit behind Single
    ''' properties, each at a scale of 100.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
   Public Structure stCommodityArbitrageRep1Data

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _DealerID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Private _ExchType() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _DealerName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _CTCLLoginID() As Byte
        Public BOD As Long
        Public NetPosn As Long
        Public BuyQty As Long
        Public SellQty As Long
        Public MKTLOT As Long

        Private _Rate As Long
        Private _BuyAvgRate As Long
        Private _BuyValue As Long
        Private _SellValue As Long
        Private _SellAvgRate As Long
        Private _LastRate As Long
        Private _Booked As Long
        Private _M2M As Long
        Private _BookedM2M As Long
        Private _GND As Long
        Private _PDE As Long
        Private _Expences As Long
        Private _NETM2M As Long
        Private _SPANMgn As Long
        Private _ExpMgn As Long

        Public Property ClientCode As String
            Set(value As String)
                _ClientCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
            Get
                ClientCode = Byte2String(_ClientCode)
            End Get
        End Property

        Public Property DealerID As String
            Set(value As String)
                _DealerID = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
            Get
                DealerID = Byte2String(_DealerID)
            End Get
        End Property

        Public Property DealerName As String
            Set(value As String)
                _DealerName = ASCIIEncoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
            Get
                DealerName = Byte2String(_DealerName)
            End Get
        End Property
        Public Property CTCLLoginID As String
            Set(value As String)
                ' Twenty-byte field: pad to 21, cut at 20.
                _CTCLLoginID = ASCIIEncoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
            Get
                CTCLLoginID = Byte2String(_CTCLLoginID)
            End Get
        End Property

        Public Property ExchType As String
            Set(value As String)
                _ExchType = ASCIIEncoding.ASCII.GetBytes(value.PadRight(3).Remove(2))
            End Set
            Get
                ExchType = Byte2String(_ExchType)
            End Get
        End Property

        ''' <summary>
        ''' Every Single property in this structure uses the hundredths scale. For example, a rate
        ''' of 5123.45 is multiplied to about 512345.02 and rounds to 512345.
        ''' </summary>
        Public Property Rate() As Single
            Get
                Rate = _Rate / 100
            End Get
            Set(ByVal Value As Single)
                _Rate = Value * 100
            End Set
        End Property

        Public Property BuyAvgRate() As Single
            Get
                BuyAvgRate = _BuyAvgRate / 100
            End Get
            Set(ByVal Value As Single)
                _BuyAvgRate = Value * 100
            End Set
        End Property
        Public Property SellAvgRate() As Single
            Get
                SellAvgRate = _SellAvgRate / 100
            End Get
            Set(ByVal Value As Single)
                _SellAvgRate = Value * 100
            End Set
        End Property
        Public Property LastRate() As Single
            Get
                LastRate = _LastRate / 100
            End Get
            Set(ByVal Value As Single)
                _LastRate = Value * 100
            End Set
        End Property

        Public Property M2M() As Single
            Get
                M2M = _M2M / 100
            End Get
            Set(ByVal Value As Single)
                _M2M = Value * 100
            End Set
        End Property

        Public Property Booked() As Single
            Get
                Booked = _Booked / 100
            End Get
            Set(ByVal Value As Single)
                _Booked = Value * 100
            End Set
        End Property

        Public Property BookedM2M() As Single
            Get
                BookedM2M = _BookedM2M / 100
            End Get
            Set(ByVal Value As Single)
                _BookedM2M = Value * 100
            End Set
        End Property

        Public Property BuyValue() As Single
            Get
                BuyValue = _BuyValue / 100
            End Get
            Set(ByVal Value As Single)
                _BuyValue = Value * 100
            End Set
        End Property

        Public Property SellValue() As Single
            Get
                SellValue = _SellValue / 100
            End Get
            Set(ByVal Value As Single)
                _SellValue = Value * 100
            End Set
        End Property
        ''' <summary>
        ''' GND and PDE follow the same hundredths round trip as the other amounts.
        ''' </summary>
        Public Property GND() As Single
            Get
                GND = _GND / 100
            End Get
            Set(ByVal Value As Single)
                _GND = Value * 100
            End Set
        End Property
        Public Property PDE() As Single
            Get
                PDE = _PDE / 100
            End Get
            Set(ByVal Value As Single)
                _PDE = Value * 100
            End Set
        End Property
        Public Property NetM2M() As Single
            Get
                NetM2M = _NETM2M / 100
            End Get
            Set(ByVal Value As Single)
                _NETM2M = Value * 100
            End Set
        End Property

        ''' <summary>
        ''' The property name keeps the spelling of its backing field _Expences, and callers must
        ''' use it as spelled.
        ''' </summary>
        Public Property Expences() As Single

            Get
                Expences = _Expences / 100
            End Get

            Set(ByVal Value As Single)
                _Expences = Value * 100
            End Set

        End Property

        Public Property SPANMgn() As Single
            Get
                SPANMgn = _SPANMgn / 100
            End Get
            Set(ByVal Value As Single)
                _SPANMgn = Value * 100
            End Set
        End Property
        Public Property ExpMgn() As Single
            Get
                ExpMgn = _ExpMgn / 100
            End Get
            Set(ByVal Value As Single)
                _ExpMgn = Value * 100
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' Text arrays total 55 bytes (30+10+5+10), so Pack:=2 adds one padding byte. The four-byte
    ''' DataWithZero then sits at offset 56, giving 60 bytes in all.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stDealerIDRequest
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Private _DealerID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Private _Segment() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _LoginID() As Byte
        ''' <summary>
        ''' DataWithZero is public because it is declared with Dim. It is the only non-text field
        ''' here and has no scaling.
        ''' </summary>
        Dim DataWithZero As Int32
        Public Property LoginID As String
            Set(value As String)
                _LoginID = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
            Get
                ' The LoginID, DealerID and Segment getters trim the result, removing the space
                ' padding their setters added.
                Return mdlCommon.Byte2String(Me._LoginID).Trim
            End Get

        End Property
        Public Property DealerID As String
            Set(value As String)
                ' DealerID here is 30 bytes wide, wider than the 10 or 15 bytes it gets in the
                ' other structures.
                _DealerID = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
            Get
                Return mdlCommon.Byte2String(_DealerID).Trim
            End Get
        End Property

        Public Property BranchCode As String
            Set(value As String)
                _BranchCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
            Get
                ' This getter does not trim, unlike its neighbours, so a short branch code comes
                ' back with trailing spaces.
                Return mdlCommon.Byte2String(_BranchCode)
            End Get
        End Property
        Public Property Segment As String
            Set(value As String)
                ' Five-byte field: pad to 6, cut at 5.
                _Segment = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(6).Remove(5))
            End Set
            Get
                Return mdlCommon.Byte2String(_Segment).Trim
            End Get
        End Property
    End Structure
End Module
