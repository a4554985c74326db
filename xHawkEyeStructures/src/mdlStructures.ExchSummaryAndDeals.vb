' Defines fixed-width record layouts for client, branch, margin, ledger, bulk-deal, cross-trade
' and long/short position reports, each shaped so the marshaler can copy it to or from a flat
' block of bytes. Text values live in private ASCII byte arrays whose length matches their
' MarshalAs SizeConst. The public String properties pad or cut a value to exactly that width on
' set, and decode it with Byte2String on get. Amounts and rates behind Double or Single properties
' are kept as Long counts of hundredths: they are multiplied by 100 on set and divided by 100 on
' get. In structures marked Sequential with Pack 2, the order of field declarations, not of
' properties, is the binary layout, and no field is aligned beyond two bytes. Option Strict Off is
' what lets the Single setters assign a Single product straight into a Long field.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports ClassLibrary

Partial Public Module mdlStructures

    Partial Public Structure M2MSummary

        ''' <summary>
        ''' The setter pads to 11 characters, then Remove(10) keeps the first 10, so plain ASCII
        ''' input always gives a 10-byte array. For example, "AB12" becomes "AB12" plus six spaces,
        ''' and a 14-character code loses its last four. Padding one past the width keeps the Remove
        ''' start index inside the string. A Nothing value throws on PadRight.
        ''' </summary>
        Public Property CustCode As String
            Get
                CustCode = Byte2String(pCustCode)
            End Get
            Set(ByVal Value As String)
                ' ASCII encoding writes one byte per plain ASCII character, which is what makes
                ' the character width equal the byte width; characters outside ASCII are replaced
                ' by the encoder.
                pCustCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property BranchID As String
            Get
                BranchID = Byte2String(pBranchID)
            End Get
            Set(ByVal Value As String)
                ' BranchID uses the same 10-character rule as CustCode, so two IDs that differ
                ' only after character 10 are stored identically.
                pBranchID = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property BranchName As String
            Get
                BranchName = Byte2String(pBranchName)
            End Get
            Set(ByVal Value As String)
                ' Same pad-and-cut rule at width 40: a 45-character branch name keeps its first 40
                ' characters, and an empty one becomes 40 spaces.
                pBranchName = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(41).Remove(40))
            End Set
        End Property

        Public Property RMName As String
            Get
                RMName = Byte2String(pRMName)
            End Get
            Set(ByVal Value As String)
                pRMName = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(41).Remove(40))
            End Set
        End Property

        Public Property Clientname As String
            Get
                Clientname = Byte2String(pClientName)
            End Get
            Set(ByVal Value As String)
                ' Client names get 50 characters here, wider than the 40 used for names in
                ' stBrM2MSummary.
                pClientName = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(51).Remove(50))
            End Set
        End Property

        Public Property Flag As String
            Get
                Flag = Byte2String(pFlag)
            End Get
            Set(ByVal Value As String)
                ' Flag keeps a single character: "YES" is stored as "Y", and an empty string as
                ' one space.
                pFlag = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(2).Remove(1))
            End Set
        End Property

        ''' <summary>
        ''' StockValue is held as a Long number of hundredths. Setting 1234.56 hands roughly 123456
        ''' to Conv2Lng, and reading divides the stored Long by 100, which in Visual Basic yields a
        ''' Double again.
        ''' </summary>
        Public Property StockValue As Double
            Get
                StockValue = _StockValue / 100
            End Get
            Set(ByVal Value As Double)
                _StockValue = Conv2Lng(Value * 100)
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' MarginPosition's text fields fill 95 bytes (10+15+15+50+4+1). Under Pack 2, one padding byte
    ''' puts Buysell at offset 96, TradedQty starts at 98 rather than the 104 that eight-byte
    ''' alignment would give, and the record ends after StrikePrice at 122 bytes.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, Pack:=2)> _
    Public Structure MarginPosition

        Public Property clientCode() As String
            Get
                clientCode = Byte2String(pclientCode)
            End Get
            Set(ByVal Value As String)
                pclientCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property
        ''' <summary>
        ''' SizeConst 10 reserves ten inline bytes, matching the ten characters the setter keeps;
        ''' changing one without the other mismatches the array and moves every later field.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private pclientCode As Byte()

        Public Property ScripCodeNse() As String
            Get
                ScripCodeNse = Byte2String(pScripCodeNse)
            End Get
            Set(ByVal Value As String)
                ' The NSE scrip code keeps 15 characters, padded to 16 first so Remove(15) stays
                ' inside the string.
                pScripCodeNse = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(16).Remove(15))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> _
        Private pScripCodeNse As Byte()

        Public Property Underlying() As String
            Get
                Underlying = Byte2String(_Underlying)
            End Get
            Set(ByVal Value As String)
                _Underlying = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(16).Remove(15))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> _
        Private _Underlying As Byte()

        Public Property SymbolSeries() As String
            Get
                SymbolSeries = Byte2String(pSymbolSeries)
            End Get
            Set(ByVal Value As String)
                ' SymbolSeries is the widest text slot in this record at 50 bytes, taking offsets
                ' 40 to 89.
                pSymbolSeries = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(51).Remove(50))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private pSymbolSeries As Byte()

        Public Property Series() As String
            Get
                Series = Byte2String(pSeries)
            End Get
            Set(ByVal Value As String)
                pSeries = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(5).Remove(4))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Private pSeries As Byte()

        Public Property Instrument() As String
            Get
                Instrument = Byte2String(pInstrument)
            End Get
            Set(ByVal Value As String)
                ' Instrument keeps one character; anything after the first is dropped.
                pInstrument = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(2).Remove(1))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Private pInstrument As Byte()

        ''' <summary>
        ''' Dim inside a Structure declares a public field. These four have no wrapping property, so
        ''' callers read and write the raw values, with no hundredths scaling applied.
        ''' </summary>
        Dim Buysell As Short
        Dim TradedQty As Long
        Dim Expiry As Long
        Dim StrikePrice As Double

    End Structure

    ''' <summary>
    ''' stBrM2MSummary's four text fields take 100 bytes, so the seventeen Long amounts start at
    ''' offset 100 with no padding, and _StockValue sits last at offset 236, for 244 bytes in all.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stBrM2MSummary
        Public Property BranchID As String
            Get
                BranchID = Byte2String(_BranchID)
            End Get
            Set(ByVal Value As String)
                _BranchID = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property
        ''' <summary>
        ''' The attribute binds to the array declared on the next line; its 10 must stay equal to
        ''' the width the BranchID setter produces.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
        Private _BranchID() As Byte

        Public Property BranchName As String
            Get
                BranchName = Byte2String(_BranchName)
            End Get
            Set(ByVal Value As String)
                _BranchName = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(41).Remove(40))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)>
        Private _BranchName() As Byte

        Public Property ClientCode As String
            Get
                ClientCode = Byte2String(_ClientCode)
            End Get
            Set(ByVal Value As String)
                _ClientCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
        Private _ClientCode() As Byte

        Public Property ClientName As String
            Get
                ClientName = Byte2String(_ClientName)
            End Get
            Set(ByVal Value As String)
                ' Client names are 40 characters in this record, against 50 in
                ' stClientExchSummaryData and CrossTradeData.
                _ClientName = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(41).Remove(40))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)>
        Private _ClientName() As Byte
        ''' <summary>
        ''' These margin and obligation amounts are raw public Longs with no scaling property; only
        ''' StockValue below converts from hundredths.
        ''' </summary>
        Public LedBal As Long
        Public InitSPANMgn As Long
        Public InitExpMgn As Long
        Public TotalInitMgn As Long
        Public FNOM2M As Long
        Public OptBuyPrem As Long
        Public OptSellPrem As Long
        Public OptBSPrem As Long
        Public OptM2M As Long
        Public Obligation As Long
        Public CurrSPANMgn As Long
        Public CurrExpMgn As Long
        Public TotalCurrMgn As Long
        Public IncDecSPANMargin As Long
        Public IncDecExpMargin As Long
        Public TotalIncDecMargin As Long
        Public NetObligation As Long

        ''' <summary>
        ''' Same hundredths rule as M2MSummary.StockValue. Because _StockValue is also public, code
        ''' can read the raw scaled Long directly, for example 250075 for 2500.75.
        ''' </summary>
        Public Property StockValue As Double
            Get
                StockValue = Me._StockValue / 100
            End Get
            Set(ByVal value As Double)
                Me._StockValue = Conv2Lng(value * 100)
            End Set
        End Property
        Public _StockValue As Long
    End Structure

    ''' <summary>
    ''' stClientExchSummaryData has 70 bytes of text, then thirteen Boolean fields. Without a
    ''' MarshalAs on them, each Boolean marshals as a four-byte value, so the flags occupy 52 bytes
    ''' rather than 13, giving 122 bytes in all.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stClientExchSummaryData
        Public Property ClientCode As String
            Get
                ClientCode = Byte2String(_ClientCode)
            End Get
            Set(ByVal Value As String)
                _ClientCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
        Private _ClientCode() As Byte

        Public Property BranchID As String
            Get
                BranchID = Byte2String(_BranchID)
            End Get
            Set(ByVal Value As String)
                _BranchID = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
        Private _BranchID() As Byte

        Public Property ClientName As String
            Get
                ClientName = Byte2String(_ClientName)
            End Get
            Set(ByVal Value As String)
                _ClientName = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(51).Remove(50))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
        Private _ClientName() As Byte

        ''' <summary>
        ''' One Dim declares all thirteen public flags, and the order of the names is their binary
        ''' order; reordering the names moves the flags in the layout.
        ''' </summary>
        Dim bBSECash, bNSECash, bNSEFNO, MCX, NCDEX, ICEX, NSEL, NSECurr, MCXCurr, USECurr, NSESX, MCXSX, bBSEFNO As Boolean
    End Structure

    ''' <summary>
    ''' In stClientExchSummaryDetails the getters Trim the decoded text, so the space padding the
    ''' setters add does not reach callers, and leading spaces are removed too. The text totals 97
    ''' bytes (10+10+10+15+50+2), so BuyQty starts at offset 98 after one padding byte.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stClientExchSummaryDetails
        Public Property BranchID As String
            Get
                BranchID = Byte2String(_BranchID).Trim()
            End Get
            Set(ByVal Value As String)
                _BranchID = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
        Private _BranchID() As Byte

        Public Property ClientCode As String
            Get
                ClientCode = Byte2String(_ClientCode).Trim()
            End Get
            Set(ByVal Value As String)
                _ClientCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
        Private _ClientCode() As Byte

        Public Property BSEScripCode As String
            Get
                BSEScripCode = Byte2String(_BSEScripCode).Trim()
            End Get
            Set(ByVal Value As String)
                _BSEScripCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
        Private _BSEScripCode() As Byte

        Public Property NSEScripCode As String
            Get
                NSEScripCode = Byte2String(_NSEScripCode).Trim()
            End Get
            Set(ByVal Value As String)
                ' The NSE scrip code is 15 characters here, the same width MarginPosition uses.
                _NSEScripCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(16).Remove(15))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)>
        Private _NSEScripCode() As Byte

        Public Property SymbolSeries As String
            Get
                SymbolSeries = Byte2String(_SymbolSeries).Trim()
            End Get
            Set(ByVal Value As String)
                _SymbolSeries = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(51).Remove(50))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
        Private _SymbolSeries() As Byte

        Public Property Exch As String
            Get
                Exch = Byte2String(_Exch).Trim()
            End Get
            Set(ByVal Value As String)
                ' Exch keeps two characters, so a three-letter code is cut to its first two
                ' letters.
                _Exch = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(3).Remove(2))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Private _Exch() As Byte
        ''' <summary>
        ''' BuyQty and SellQty are plain Long counts without scaling.
        ''' </summary>
        Public BuyQty As Long
        Public SellQty As Long
        ''' <summary>
        ''' Rates are stored as Long hundredths. value * 100 is a Single, and Option Strict Off's
        ''' implicit conversion rounds it to a whole Long, so 45.5 stores 4550; values beyond the
        ''' Long range throw OverflowException. The getter divides to a Double and narrows it back
        ''' to Single.
        ''' </summary>
        Public Property BuyAvgRate As Single
            Get
                BuyAvgRate = Me._BuyAvgRate / 100
            End Get
            Set(ByVal value As Single)
                Me._BuyAvgRate = value * 100
            End Set
        End Property

        Private _BuyAvgRate As Long
        Public Property SellAvgRate As Single
            Get
                SellAvgRate = Me._SellAvgRate / 100
            End Get
            Set(ByVal value As Single)
                Me._SellAvgRate = value * 100
            End Set
        End Property

        Private _SellAvgRate As Long
        Public Property LastRate As Single
            Get
                LastRate = Me._LastRate / 100
            End Get
            Set(ByVal value As Single)
                Me._LastRate = value * 100
            End Set
        End Property

        Private _LastRate As Long
        ''' <summary>
        ''' Margins follow the same rule: 1520.25 is stored as 152025 and read back as 1520.25.
        ''' </summary>
        Public Property SPANMgn As Single
            Get
                SPANMgn = Me._SPANMgn / 100
            End Get
            Set(ByVal value As Single)
                Me._SPANMgn = value * 100
            End Set
        End Property
        Private _SPANMgn As Long
        Public Property ExposureMgn As Single
            Get
                ExposureMgn = Me._ExposureMgn / 100
            End Get
            Set(ByVal value As Single)
                Me._ExposureMgn = value * 100
            End Set
        End Property
        Private _ExposureMgn As Long
    End Structure

    ''' <summary>
    ''' In stClBODetails the text fields total 206 bytes (10+15+10+10+150+5+6), an even count.
    ''' Datadt and the three amounts therefore follow without padding at offsets 206 to 237, making
    ''' the record 238 bytes.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stClBODetails

        Public Property ClientCode() As String
            Get
                ClientCode = Byte2String(_ClientCode)
            End Get
            Set(ByVal Value As String)
                _ClientCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ClientCode As Byte()

        Public Property LedgerNo() As String
            Get
                LedgerNo = Byte2String(_LedgerNo)
            End Get
            Set(ByVal Value As String)
                _LedgerNo = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(16).Remove(15))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> _
        Private _LedgerNo As Byte()

        ''' <summary>
        ''' Filler1 and Filler2 are ordinary 10-character text slots; they still take space in the
        ''' layout and must stay in place for Remarks and later fields to line up.
        ''' </summary>
        Public Property Filler1() As String
            Get
                Filler1 = Byte2String(_Filler1)
            End Get
            Set(ByVal Value As String)
                _Filler1 = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _Filler1 As Byte()

        Public Property Filler2() As String
            Get
                Filler2 = Byte2String(_Filler2)
            End Get
            Set(ByVal Value As String)
                _Filler2 = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _Filler2 As Byte()

        Public Property Remarks() As String
            Get
                Remarks = Byte2String(_Remarks)
            End Get
            Set(ByVal Value As String)
                ' Remarks is the widest slot in the module: text beyond 150 characters is cut off.
                _Remarks = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(151).Remove(150))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=150)> _
        Private _Remarks As Byte()

        Public Property DrCr() As String
            Get
                DrCr = Byte2String(_DrCr)
            End Get
            Set(ByVal Value As String)
                ' DrCr keeps five characters and Exchange below keeps six; both are padded one
                ' past their width before the cut.
                _DrCr = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(6).Remove(5))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> _
        Private _DrCr As Byte()

        Public Property Exchange() As String
            Get
                Exchange = Byte2String(_Exchange)
            End Get
            Set(ByVal Value As String)
                _Exchange = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(7).Remove(6))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
        Private _Exchange As Byte()

        ''' <summary>
        ''' These are raw public Longs with no hundredths wrapper, unlike the rate properties
        ''' elsewhere in the module.
        ''' </summary>
        Dim Datadt As Long
        Dim DrAmount As Long
        Dim CrAmount As Long
        Dim NetAmount As Long

    End Structure

    ''' <summary>
    ''' In BulkDealData the text takes 100 bytes, so BuySell sits at offset 100. From DealRate at
    ''' offset 102, the Longs and the ImpactCost Double follow on two-byte boundaries.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, Pack:=2)> _
    Public Structure BulkDealData

        Public Property BranchID() As String
            Get
                BranchID = Byte2String(_BranchID)
            End Get
            Set(ByVal Value As String)
                _BranchID = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
         Private _BranchID As Byte()
        Public Property BranchName() As String
            Get
                BranchName = Byte2String(_BranchName)
            End Get
            Set(ByVal Value As String)
                _BranchName = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(41).Remove(40))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> _
        Private _BranchName As Byte()

        Public Property ClientCode() As String
            Get
                ClientCode = Byte2String(_ClientCode)
            End Get
            Set(ByVal Value As String)
                _ClientCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ClientCode As Byte()

        Public Property ScripCode() As String
            Get
                ScripCode = Byte2String(_ScripCode)
            End Get
            Set(ByVal Value As String)
                _ScripCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ScripCode As Byte()

        Public Property ScripCodeNSE() As String
            Get
                ScripCodeNSE = Byte2String(_ScripCodeNSE)
            End Get
            Set(ByVal Value As String)
                _ScripCodeNSE = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(16).Remove(15))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> _
        Private _ScripCodeNSE As Byte()

        Public Property Exchange() As String
            Get
                Exchange = Byte2String(_Exchange)
            End Get
            Set(ByVal Value As String)
                ' Exchange is 10 characters in this record, while CrossTradeData gives it 3 and
                ' stClBODetails 6; each record's width comes from its own SizeConst.
                _Exchange = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _Exchange As Byte()

        Public Property Series() As String
            Get
                Series = Byte2String(_Series)
            End Get
            Set(ByVal Value As String)
                ' Series keeps three characters here, against four in MarginPosition and five in
                ' CrossTradeData.
                _Series = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(4).Remove(3))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
        Private _Series As Byte()

        Public Property BseGroup As String
            Get
                BseGroup = Byte2String(_BSEGroup)
            End Get
            Set(ByVal Value As String)
                _BSEGroup = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(3).Remove(2))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Private _BSEGroup As Byte()

        ''' <summary>
        ''' DealRate and the other fields here are raw public values. Only LastRate, TradeValueOnLTP
        ''' and Percentage below are converted from hundredths.
        ''' </summary>
        Public BuySell As Short
        Public DealRate As Long
        Public DealDate As Long
        Public TrdQty As Long
        Public ExchQty As Long
        Public LedBal As Long
        Public ImpactCost As Double

        Public Property LastRate As Single
            Get
                LastRate = Me._LastRate / 100
            End Get
            Set(ByVal value As Single)
                Me._LastRate = value * 100
            End Set
        End Property
        Private _LastRate As Long

        Public Property TradeValueOnLTP As Single
            Get
                TradeValueOnLTP = Me._TradeValueOnLTP / 100
            End Get
            Set(ByVal value As Single)
                Me._TradeValueOnLTP = value * 100
            End Set
        End Property
        Private _TradeValueOnLTP As Long

        ''' <summary>
        ''' Percentage is stored as hundredths: 12.5 is kept as 1250 and read back as 12.5.
        ''' </summary>
        Public Property Percentage As Single
            Get
                Percentage = Me._Percentage / 100
            End Get
            Set(ByVal value As Single)
                Me._Percentage = value * 100
            End Set
        End Property
        Private _Percentage As Long

    End Structure

    ''' <summary>
    ''' CrossTradeData's layout follows the private field order. _BranchID is the first 10 bytes
    ''' even though its property is declared near the end, and _OBranchID sits between _TradeNo and
    ''' _OClientCode. The text totals 296 bytes, so OrderTime starts at offset 296 and BuySell at
    ''' 320.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, Pack:=2)> _
    Public Structure CrossTradeData
        ''' <summary>
        ''' Moving this declaration below the other text fields would shift every one of them by 10
        ''' bytes; the BranchID property later in the structure only wraps it.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _BranchID As Byte()

        Public Property ClientCode() As String
            Get
                ClientCode = Byte2String(_ClientCode)
            End Get
            Set(ByVal Value As String)
                _ClientCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
          Private _ClientCode As Byte()

        Public Property ClientName() As String
            Get
                ClientName = Byte2String(_ClientName)
            End Get
            Set(ByVal Value As String)
                _ClientName = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(51).Remove(50))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private _ClientName As Byte()


        Public Property Exchange() As String
            Get
                Exchange = Byte2String(_Exchange)
            End Get
            Set(ByVal Value As String)
                _Exchange = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(4).Remove(3))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
        Private _Exchange As Byte()

        Public Property ScripCode() As String
            Get
                ScripCode = Byte2String(_ScripCode)
            End Get
            Set(ByVal Value As String)
                _ScripCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ScripCode As Byte()

        Public Property ScripCodeNSE() As String
            Get
                ScripCodeNSE = Byte2String(_ScripCodeNSE)
            End Get
            Set(ByVal Value As String)
                _ScripCodeNSE = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(16).Remove(15))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> _
        Private _ScripCodeNSE As Byte()

        Public Property ScripName() As String
            Get
                ScripName = Byte2String(_ScripName)
            End Get
            Set(ByVal Value As String)
                ' ScripName keeps 31 characters, padded to 32 before the cut.
                _ScripName = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(32).Remove(31))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=31)> _
        Private _ScripName As Byte()

        Public Property Series() As String
            Get
                Series = Byte2String(_Series)
            End Get
            Set(ByVal Value As String)
                _Series = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(6).Remove(5))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> _
        Private _Series As Byte()

        Public Property InstrumentType() As String
            Get
                InstrumentType = Byte2String(_InstrumentType)
            End Get
            Set(ByVal Value As String)
                _InstrumentType = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _InstrumentType As Byte()

        ''' <summary>
        ''' Expiry and StrikePrice are held as 10-character text in this record, unlike the numeric
        ''' Long and Double fields of the same names in MarginPosition.
        ''' </summary>
        Public Property Expiry() As String
            Get
                Expiry = Byte2String(_Expiry)
            End Get
            Set(ByVal Value As String)
                _Expiry = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _Expiry As Byte()

        Public Property StrikePrice() As String
            Get
                StrikePrice = Byte2String(_StrikePrice)
            End Get
            Set(ByVal Value As String)
                _StrikePrice = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _StrikePrice As Byte()

        Public Property OrderNo() As String
            Get
                OrderNo = Byte2String(_OrderNo)
            End Get
            Set(ByVal Value As String)
                ' Order and trade numbers keep 20 characters each, as does OOrderNo below.
                _OrderNo = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(21).Remove(20))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
        Private _OrderNo As Byte()

        Public Property TradeNo() As String
            Get
                TradeNo = Byte2String(_TradeNo)
            End Get
            Set(ByVal Value As String)
                _TradeNo = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(21).Remove(20))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
        Private _TradeNo As Byte()

        ''' <summary>
        ''' Declared here so its ten bytes follow _TradeNo in the layout; the OBranchID property
        ''' further down only wraps it.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _OBranchID As Byte()

        Public Property OClientCode() As String
            Get
                OClientCode = Byte2String(_OClientCode)
            End Get
            Set(ByVal Value As String)
                _OClientCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
          Private _OClientCode As Byte()

        Public Property OClientName() As String
            Get
                OClientName = Byte2String(_OClientName)
            End Get
            Set(ByVal Value As String)
                ' Same 50-character width as ClientName.
                _OClientName = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(51).Remove(50))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private _OClientName As Byte()

        Public Property OOrderNo() As String
            Get
                OOrderNo = Byte2String(_OOrderNo)
            End Get
            Set(ByVal Value As String)
                _OOrderNo = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(21).Remove(20))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
        Private _OOrderNo As Byte()

        ''' <summary>
        ''' Wraps the _BranchID field declared at the top of the structure; where this property sits
        ''' has no effect on offsets.
        ''' </summary>
        Public Property BranchID() As String
            Get
                BranchID = Byte2String(_BranchID)
            End Get
            Set(ByVal Value As String)
                _BranchID = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property


        Public Property OBranchID() As String
            Get
                OBranchID = Byte2String(_OBranchID)
            End Get
            Set(ByVal Value As String)
                _OBranchID = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property BSEGroup As String
            Get
                BSEGroup = Byte2String(_BSEGroup)
            End Get
            Set(ByVal Value As String)
                _BSEGroup = Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(3).Remove(2))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Private _BSEGroup As Byte()

        ''' <summary>
        ''' These public numeric fields follow the 296 bytes of text in this order. Percentage here
        ''' is a raw Long, not the hundredths property that BulkDealData exposes.
        ''' </summary>
        Dim OrderTime As Long
        Dim TradeTime As Long
        Dim OOrderTime As Long

        Dim BuySell As Short
        Dim TrdQty As Long
        Dim TrdRate As Double
        Dim TerminalID As Long
        Dim OTerminalID As Long
        Dim ExchQty As Long
        Dim Percentage As Long
        Dim NNFCode As Long
        Dim ONNFCode As Long

    End Structure

    ''' <summary>
    ''' In LongShortData the text takes 110 bytes, with ScripCodeNSE widened to 30. The fourteen
    ''' position and amount Longs therefore fill offsets 110 to 221, the Integer Percent sits at
    ''' 222, and NoofClients ends the record at 278 bytes.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, Pack:=2)> _
    Public Structure LongShortData
        Public Property ClientCode() As String
            Get
                ClientCode = Byte2String(_ClientCode)
            End Get
            Set(ByVal Value As String)
                _ClientCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
            Private _ClientCode As Byte()

        Public Property Exchange() As String
            Get
                Exchange = Byte2String(_Exchange)
            End Get
            Set(ByVal Value As String)
                ' Exchange keeps 10 characters in this record.
                _Exchange = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
            Private _Exchange As Byte()


        Public Property ScripCode() As String
            Get
                ScripCode = Byte2String(_ScripCode)
            End Get
            Set(ByVal Value As String)
                _ScripCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
            Private _ScripCode As Byte()

        Public Property ScripCodeNSE() As String
            Get
                ScripCodeNSE = Byte2String(_ScripCodeNSE)
            End Get
            Set(ByVal Value As String)
                ' The NSE scrip code is 30 characters here, twice the 15 used by the other
                ' records.
                _ScripCodeNSE = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(31).Remove(30))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Private _ScripCodeNSE As Byte()

        Public Property SymbolSeries() As String
            Get
                SymbolSeries = Byte2String(_SymbolSeries)
            End Get
            Set(ByVal Value As String)
                _SymbolSeries = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(51).Remove(50))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
            Private _SymbolSeries As Byte()


        ''' <summary>
        ''' Quantities and amounts are raw Longs. Net and NetAmt are plain fields, not computed from
        ''' the six legs next to them.
        ''' </summary>
        Public LongFutures As Long
        Public ShortFutures As Long
        Public LongCall As Long
        Public ShortCall As Long
        Public LongPut As Long
        Public ShortPut As Long

        Public Net As Long

        Public LongFuturesAmt As Long
        Public ShortFuturesAmt As Long
        Public LongCallAmt As Long
        Public ShortCallAmt As Long
        Public LongPutAmt As Long
        Public ShortPutAmt As Long

        Public NetAmt As Long
        ''' <summary>
        ''' Percent and NoofClients are four-byte Integers among eight-byte Longs; Pack 2 lets the
        ''' Long after Percent start at offset 226 with no padding.
        ''' </summary>
        Public Percent As Integer
        Public TradeQty As Long
        Public TradeTime As Long
        Public TradeNo As Long
        Public OrderNo As Long
        Public TerminalID As Long
        Public AtCheck As Long
        Public NoofClients As Integer


    End Structure


End Module
