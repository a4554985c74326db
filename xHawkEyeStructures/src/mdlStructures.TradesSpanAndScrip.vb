' Defines fixed-size binary records for client positions, expiry filters, SPAN margins, margin
' shortfall and monitoring figures, trades, scrips, risky clients and branch-wise net-margin
' requests. Each record uses sequential layout with 2-byte packing so the interop marshaller can
' copy it byte for byte to and from unmanaged memory. Text is held in private byte arrays of fixed
' width behind String properties. Their setters pad or cut the input to exactly that width and
' encode it as ASCII, and their getters decode through Byte2String. Many amounts are stored as
' scaled integers and exposed as Single or Double properties that divide or multiply by 100 or
' 10000. The response records embed fixed-count arrays of the data records, and binary order
' follows field declaration order, not property order.
Imports xHawkEyeStructures.mdlCommon
Imports ClassLibrary.mdlCommon
Partial Public Module mdlStructures

    ''' <summary>
    ''' Position record. The six text arrays take 100 bytes in field order: BranchCode 10,
    ''' ClientCode 10, BSEScripCode 10, NSEScripCode 15, SymbolSeries 50 and ExchType 5. That puts
    ''' Expiry at offset 100, and the whole record is 208 bytes. Properties take no space, so the
    ''' ExchType property can sit before its field without changing the layout.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Charset:=System.Runtime.InteropServices.CharSet.Ansi, Pack:=2)> _
    Public Structure stAllSegClientPosnData
        ''' <summary>
        ''' Unlike its siblings, _BranchCode is Public, so code can assign it directly and bypass
        ''' the property's pad-and-cut. An array assigned that way should itself hold exactly 10
        ''' bytes to fill its SizeConst slot.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=10)> Public _BranchCode() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=10)> Private _ClientCode() As Byte
        Public Property BranchCode() As String
            Get
                Return Byte2String(_BranchCode)
            End Get
            Set(ByVal value As String)
                ' Padding to one more than the width and then cutting at the width always yields
                ' exactly 10 characters. For example, "AB" becomes "AB" plus 9 spaces (11 chars),
                ' and Remove(10) leaves "AB" plus 8 spaces. A 14-character code keeps only its
                ' first 10. Encoding.ASCII writes one byte per character and turns non-ASCII
                ' characters into '?'. A Nothing value throws at PadRight.
                _BranchCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property ClientCode() As String
            Get
                ' The getters in this structure return Byte2String's result as is, without the
                ' Trim applied by stLatestSPANData and the margin records below.
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property ExchType() As String
            Get
                Return Byte2String(_ExchType)
            End Get
            Set(ByVal value As String)
                ' Same rule at a width of 5: "AB" is stored as "AB" plus 3 spaces, and "ABCDEFG"
                ' as "ABCDE".
                _ExchType = System.Text.Encoding.ASCII.GetBytes(value.PadRight(6).Remove(5))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=10)> Private _BSEScripCode() As Byte
        Public Property BSEScripCode() As String
            Get
                Return Byte2String(_BSEScripCode)
            End Get
            Set(ByVal value As String)
                _BSEScripCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=15)> Private _NSEScripCode() As Byte
        Public Property NSEScripCode() As String
            Get
                Return Byte2String(_NSEScripCode)
            End Get
            Set(ByVal value As String)
                ' NSEScripCode is 15 bytes wide, so PadRight(16).Remove(15) keeps at most 15
                ' characters.
                _NSEScripCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=50)> Private _SymbolSeries() As Byte
        Public Property SymbolSeries() As String
            Get
                Return Byte2String(_SymbolSeries)
            End Get
            Set(ByVal value As String)
                ' SymbolSeries is 50 bytes here but only 30 in TradesRequest, ScripRequest and
                ' ScripData, so the same text can be cut differently depending on which record
                ' carries it.
                _SymbolSeries = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        ''' <summary>
        ''' _ExchType is declared after _SymbolSeries, so its 5 bytes sit at offsets 95 to 99 and
        ''' close the text block. Moving this field would shift every numeric field after it.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=5)> Private _ExchType() As Byte
        ''' <summary>
        ''' A VB Long is 8 bytes and an Integer is 4. With Pack 2 they sit back to back: Expiry at
        ''' 100, BOD at 108, BuyQty at 116, SellQty at 124, MktLot at 132 and TokenNo at 140.
        ''' </summary>
        Public Expiry As Long
        Public BOD As Long
        Public BuyQty As Long
        Public SellQty As Long
        Public MktLot As Long
        Public TokenNo As Integer
        ''' <summary>
        ''' Holds the strike price times 100 (two implied decimals). Setting StrikePrice to 152.35
        ''' stores 15235. The getter's "/" gives a Double that is narrowed to Single. The setter's
        ''' conversion to Long rounds to the nearest whole number, so 152.356 is stored as 15236.
        ''' </summary>
        Private _StrikePrice As Long
        Public Property StrikePrice() As Single
            Get
                Return _StrikePrice / 100
            End Get
            Set(ByVal value As Single)
                _StrikePrice = value * 100
            End Set
        End Property
        ''' <summary>
        ''' Rates carry four implied decimals: Rate 12.3456 is stored as 123456. A Single holds only
        ''' about seven significant digits, so rates with many integer digits keep fewer of their
        ''' low decimals through the round trip.
        ''' </summary>
        Private _Rate As Long
        Public Property Rate() As Single
            Get
                Return _Rate / 10000
            End Get
            Set(ByVal value As Single)
                _Rate = value * 10000
            End Set
        End Property
        ''' <summary>
        ''' The average buy and sell rates and the last rate below use the same ×10000 scaling as
        ''' Rate. Code that fills these fields directly must scale in the same way.
        ''' </summary>
        Private _BuyAvgRate As Long
        Public Property BuyAvgRate() As Single
            Get
                Return _BuyAvgRate / 10000
            End Get
            Set(ByVal value As Single)
                _BuyAvgRate = value * 10000
            End Set
        End Property
        Private _SellAvgRate As Long
        Public Property SellAvgRate() As Single
            Get
                Return _SellAvgRate / 10000
            End Get
            Set(ByVal value As Single)
                _SellAvgRate = value * 10000
            End Set
        End Property
        Private _LastRate As Long
        Public Property LastRate() As Single
            Get
                Return _LastRate / 10000
            End Get
            Set(ByVal value As Single)
                _LastRate = value * 10000
            End Set
        End Property
        ''' <summary>
        ''' The SPAN and exposure margins use the ×100 scaling of StrikePrice rather than the ×10000
        ''' of the rates.
        ''' </summary>
        Private _SPANMgn As Long
        Public Property SPANMgn() As Single
            Get
                Return _SPANMgn / 100
            End Get
            Set(ByVal value As Single)
                _SPANMgn = value * 100
            End Set
        End Property
        Private _ExposureMgn As Long
        Public Property ExposureMgn() As Single
            Get
                Return _ExposureMgn / 100
            End Get
            Set(ByVal value As Single)
                _ExposureMgn = value * 100
            End Set
        End Property
        ''' <summary>
        ''' _PriceDe and _GeneralDe are 4-byte Integers, unlike the Long fields above. Their stored
        ''' value cannot exceed 2,147,483,647, so setting PriceDe or GeneralDe above about
        ''' 21,474,836.47 makes the setter's conversion throw OverflowException.
        ''' </summary>
        Private _PriceDe As Integer
        Public Property PriceDe() As Single
            Get
                Return _PriceDe / 100
            End Get
            Set(ByVal value As Single)
                _PriceDe = value * 100
            End Set
        End Property
        Private _GeneralDe As Integer
        Public Property GeneralDe() As Single
            Get
                Return _GeneralDe / 100
            End Get
            Set(ByVal value As Single)
                _GeneralDe = value * 100
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Expiry filter record. The 6-byte group name is followed by two Longs. Pack 2 lets ExpiryDt
    ''' start at offset 6 instead of 8, so the record is 22 bytes.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Charset:=System.Runtime.InteropServices.CharSet.Ansi, Pack:=2)> _
    Public Structure stExpData
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=6)> Private _BSEGroupName() As Byte
        Public Property BSEGroupName() As String
            Get
                Return Byte2String(_BSEGroupName)
            End Get
            Set(ByVal value As String)
                ' Group names longer than 6 characters are cut to their first 6, and shorter ones
                ' are space-padded to 6.
                _BSEGroupName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(7).Remove(6))
            End Set
        End Property
        Public ExpiryDt As Long
        Public Filter As Long
    End Structure

    ''' <summary>
    ''' SPAN margin record. The 15-byte code is followed by 8-byte Longs, so Pack 2 adds one padding
    ''' byte and MktLot starts at offset 16. None of the numeric fields has a scaling property, so
    ''' they travel as raw integers.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Charset:=System.Runtime.InteropServices.CharSet.Ansi, Pack:=2)> _
    Public Structure stLatestSPANData
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=15)> Private _ScripCodeNSE() As Byte
        Public Property ScripCodeNSE() As String
            Get
                ' This getter trims its result, so callers get the code without padding spaces,
                ' while the setter still pads to 15.
                Return Byte2String(_ScripCodeNSE).Trim
            End Get
            Set(ByVal value As String)
                _ScripCodeNSE = System.Text.Encoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property
        Public MktLot As Long

        Public SPANMgnPerc As Long
        Public ExpMgnPerc As Long
        Public TotalMgnPerc As Long

        Public SPANMgnByShare As Long
        Public ExpMgnByShare As Long
        Public TotalMgnByShare As Long

        Public SPANMgnByLot As Long
        Public ExpMgnByLot As Long
        Public TotalMgnByLot As Long

        Public ExpiryDt As Long
        ''' <summary>
        ''' MktMovmentPerc is a 4-byte Integer among 8-byte Longs, at offset 104, with MktRate at
        ''' 108. Changing its type would move MktRate and the three additional-exposure fields after
        ''' it.
        ''' </summary>
        Public MktMovmentPerc As Integer
        Public MktRate As Long

        Public AddExpMgnPerc As Long
        Public AddExpMgnByLot As Long
        Public AddExpMgnByShare As Long

    End Structure

    ''' <summary>
    ''' Margin shortfall batch. It holds a Short, then 120 inline MarginShortFall_Data records
    ''' starting at offset 2, then a flag byte. One padding byte follows the flag, and then comes
    ''' PktCount.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Charset:=System.Runtime.InteropServices.CharSet.Ansi, Pack:=2)> _
    Public Structure MarginShortFallResponse
        ''' <summary>
        ''' cNoOfRecs sets how many records the layout reserves. Data must be allocated with exactly
        ''' that many elements before marshalling, for example ReDim Data(cNoOfRecs - 1), which
        ''' gives 120.
        ''' </summary>
        Public Const cNoOfRecs As Integer = 120
        Public Recs As Short
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> Public Data() As MarginShortFall_Data
        Private _SendComp As Byte
        ''' <summary>
        ''' Only the byte value 1 reads as True; 0, 2 or any other value reads as False. The setter
        ''' only ever writes 0 or 1.
        ''' </summary>
        Public Property SendComp() As Boolean
            Get
                Return (_SendComp = 1)
            End Get
            Set(ByVal value As Boolean)
                If value Then
                    _SendComp = 1
                Else
                    _SendComp = 0
                End If
            End Set
        End Property
        ''' <summary>
        ''' PktCount follows the 1-byte flag, and Pack 2 inserts one padding byte before it.
        ''' </summary>
        Public PktCount As Integer
    End Structure

    ''' <summary>
    ''' One shortfall record: 170 bytes of text (10+10+20+30+100) followed by 36 eight-byte Longs,
    ''' 458 bytes in all. It needs no padding because 170 is even. Every text getter here trims its
    ''' result.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Charset:=System.Runtime.InteropServices.CharSet.Ansi, Pack:=2)> _
Public Structure MarginShortFall_Data
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=10)> Private _ClientCode() As Byte
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode).Trim
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=10)> Private _POA() As Byte
        Public Property POA() As String
            Get
                Return Byte2String(_POA).Trim
            End Get
            Set(ByVal value As String)
                _POA = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=20)> Private _BranchCode() As Byte
        Public Property BranchCode() As String
            Get
                Return Byte2String(_BranchCode).Trim
            End Get
            Set(ByVal value As String)
                _BranchCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)> Private _ClientName() As Byte
        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName).Trim
            End Get
            Set(ByVal value As String)
                _ClientName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=100)> Private _Remarks() As Byte
        Public Property Remarks() As String
            Get
                Return Byte2String(_Remarks).Trim
            End Get
            Set(ByVal value As String)
                ' Remarks keeps at most 100 characters. Longer text is cut, not rejected.
                _Remarks = System.Text.Encoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property
        Public SPANMgn As Long
        Public ExposureMgn As Long
        Public OptBuyPrem As Long
        Public TotalSpanMgn As Long
        Public SPANRecd As Long
        Public DPBHC As Long
        Public DPAHC As Long
        Public DPBroker As Long
        Public DPExch As Long
        Public COLLBHC As Long
        Public COLLBroker As Long
        Public COLLExch As Long
        Public TotalBroker As Long
        Public TotalExch As Long
        ''' <summary>
        ''' _MgnShortfallPer is Public and holds the percentage times 100, so 12.34 is stored as
        ''' 1234. The getter divides by 100 and narrows the quotient to Single with CSng before
        ''' returning it as a Double, so the result carries only Single precision.
        ''' </summary>
        Public _MgnShortfallPer As Long
        Public Property MgnShortfallPer() As Double
            Get
                Return CSng(_MgnShortfallPer / 100)
            End Get
            Set(ByVal value As Double)
                ' Converting the Double to Long rounds to the nearest whole number, with exact
                ' halves going to the even neighbour, following VB's CLng rule.
                _MgnShortfallPer = value * 100
            End Set
        End Property
        Public MTM As Long
        Public ChequeRecev As Long
        Public SPANShortFall As Long
        Public SPANShortFallBroker As Long
        Public SPANShortFallExch As Long
        Public Datadt As Long
        Public TotalSPAN As Long
        Public PenaltyAmt As Long
        Public IncDecMgn As Long
        Public CurrSpanMgn As Long
        Public CurrPrem As Long
        Public LedBalCurrency As Long
        Public CurrencyMTM As Long
        Public NetPremium As Long
        Public EPIStock As Long
        ''' <summary>
        ''' _OPTLIQUIDVALUE is Public as well. Unlike the other scaled properties, its property
        ''' routes through Conv2Dbl and Conv2Lng from the imported common modules.
        ''' </summary>
        Public _OPTLIQUIDVALUE As Long
        Public Property OPTLIQUIDVALUE() As Double
            Get
                Return Conv2Dbl(_OPTLIQUIDVALUE / 100) 'The value in BackEnd is Calculated by Multiplying 100.
            End Get
            Set(ByVal value As Double)
                _OPTLIQUIDVALUE = Conv2Lng(value * 100)
            End Set
        End Property
        Public CPIAmt As Long
        Public CurrExpmgn As Long
        Public NBFCLedger As Long
        Public NBFCValue As Long
        Public NBFCAfterAHC As Long
    End Structure

    ''' <summary>
    ''' Margin monitor record. Its text totals 185 bytes (10+10+15+50+50+50), so Pack 2 adds one
    ''' byte and LedBal starts at offset 186. The other monetary values that follow are plain Longs
    ''' with no scaling property.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Charset:=System.Runtime.InteropServices.CharSet.Ansi, Pack:=2)> _
    Public Structure stCombMgnMonitorData
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode).Trim
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=10)> Private _BranchID() As Byte
        Public Property BranchID() As String
            Get
                Return Byte2String(_BranchID).Trim
            End Get
            Set(ByVal value As String)
                _BranchID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=15)> Private _FamilyCode() As Byte
        Public Property FamilyCode() As String
            Get
                Return Byte2String(_FamilyCode).Trim
            End Get
            Set(ByVal value As String)
                _FamilyCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=50)> Private _FamilyName() As Byte
        Public Property FamilyName() As String
            Get
                Return Byte2String(_FamilyName).Trim
            End Get
            Set(ByVal value As String)
                _FamilyName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        ''' <summary>
        ''' _BranchName is declared before _ClientName, so in the binary layout the branch name
        ''' precedes the client name even though the ClientName property comes first.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=50)> Private _BranchName() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=50)> Private _ClientName() As Byte
        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName).Trim
            End Get
            Set(ByVal value As String)
                _ClientName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property BranchName() As String
            Get
                Return Byte2String(_BranchName).Trim
            End Get
            Set(ByVal value As String)
                _BranchName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public LedBal As Long
        Public Cash As Long
        Public NonCash As Long
        Public VARMgn As Long
        Public SPANMgn As Long
        Public ExposureMgn As Long
        Public TotalMgn As Long
        Public DiffMgn As Long
        Public M2M As Long
        Public TotalAvailMgn As Long
        ''' <summary>
        ''' UtilPerc and M2MUtilPerC are whole Longs with no accessor that scales them, unlike
        ''' MgnShortfallPer in the shortfall record.
        ''' </summary>
        Public UtilPerc As Long
        Public OptBSPrem As Long
        Public OptM2M As Long
        Public M2MUtilPerC As Long
    End Structure

    ''' <summary>
    ''' Trades request: a 10-byte client code, a 30-byte symbol, a 4-byte Type at offset 40 and an
    ''' 8-byte date at offset 44, 52 bytes in all.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Charset:=System.Runtime.InteropServices.CharSet.Ansi, Pack:=2)> _
    Public Structure TradesRequest
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=10)> Private _clientcode() As Byte
        Public Property ClientCode() As String
            Get
                Return Byte2String(_clientcode)
            End Get
            Set(ByVal value As String)
                _clientcode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)> Private _SymbolSeries() As Byte
        Public Property SymbolSeries() As String
            Get
                Return Byte2String(_SymbolSeries)
            End Get
            Set(ByVal value As String)
                _SymbolSeries = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property
        Public Type As Integer
        Private _Datadt As Double
        ' The date travels as an OLE date (8 bytes, as a marshalled Date would).
        Property Datadt As Date
            Get
                ' Date.FromOADate throws ArgumentException for values outside the OLE Automation
                ' range. A zeroed field reads back as the OLE base date rather than Nothing.
                Return Date.FromOADate(_Datadt)
            End Get
            Set(value As Date)
                _Datadt = value.ToOADate
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Trades response. ClientCode fills offsets 0 to 9, and five inline 52-byte TradesData records
    ''' fill 10 to 269. ScripCode and ScripName follow, then Type at 310 and SendComplete at 314.
    ''' The record is padded to 316 bytes.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Charset:=System.Runtime.InteropServices.CharSet.Ansi, Pack:=2)> _
     Public Structure TradesResponse
        ''' <summary>
        ''' TradeFileData must be allocated with exactly cNoOfRecs (5) elements before marshalling,
        ''' because the layout reserves space for five records whatever the array holds.
        ''' </summary>
        Public Const cNoOfRecs As Short = 5
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=10)> Private _ClientCode() As Byte
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> Public TradeFileData() As TradesData
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=10)> Private _ScripCode() As Byte
        Public Property ScripCode() As String
            Get
                Return Byte2String(_ScripCode)
            End Get
            Set(ByVal value As String)
                _ScripCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)> Private _ScripName() As Byte
        Public Property ScripName() As String
            Get
                Return Byte2String(_ScripName)
            End Get
            Set(ByVal value As String)
                _ScripName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property
        Public Type As Integer
        ''' <summary>
        ''' SendComplete is a raw byte here, with no Boolean wrapper like
        ''' MarginShortFallResponse.SendComp, so callers read and write its numeric value directly.
        ''' </summary>
        Public SendComplete As Byte
    End Structure
    ''' <summary>
    ''' SPAN response. ClientCode is followed by five inline 70-byte SpanData records (offsets 10 to
    ''' 359), then ScripCode, ScripName, four Singles from offset 400 and a final byte.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Charset:=System.Runtime.InteropServices.CharSet.Ansi, Pack:=2)> _
Public Structure SpanResponse
        Public Const cNoOfRecs As Short = 5
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        ''' <summary>
        ''' SpanFileData needs exactly cNoOfRecs (5) elements before marshalling, like TradeFileData
        ''' in TradesResponse.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> Public SpanFileData() As SpanData
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=10)> Private _ScripCode() As Byte
        Public Property ScripCode() As String
            Get
                Return Byte2String(_ScripCode)
            End Get
            Set(ByVal value As String)
                _ScripCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)> Private _ScripName() As Byte
        Public Property ScripName() As String
            Get
                Return Byte2String(_ScripName)
            End Get
            Set(ByVal value As String)
                _ScripName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property
        ''' <summary>
        ''' These four values are raw 4-byte Singles with no scaling, unlike the ×100 Longs used for
        ''' the same quantities in stAllSegClientPosnData.
        ''' </summary>
        Public StrikePrice As Single
        Public span As Single
        Public Exposure As Single
        Public Total As Single
        Public SendComplete As Byte
    End Structure

    ''' <summary>
    ''' Scrip request: two 30-byte names, a 4-byte OpenInterest at offset 60 and a byte at 64. With
    ''' Pack 2 the record size is 66.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Charset:=System.Runtime.InteropServices.CharSet.Ansi, Pack:=2)>
    Public Structure ScripRequest
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)> Private _ScripName() As Byte
        Public Property ScripName() As String
            Get
                Return Byte2String(_ScripName)
            End Get
            Set(ByVal value As String)
                _ScripName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)> Private _SymbolSeries() As Byte
        Public Property SymbolSeries() As String
            Get
                Return Byte2String(_SymbolSeries)
            End Get
            Set(ByVal value As String)
                _SymbolSeries = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property
        Public OpenInterest As Integer
        Public SendComplete As Byte
    End Structure
    ''' <summary>
    ''' Scrip response. After the two 30-byte names come five inline 34-byte ScripData records
    ''' (offsets 60 to 229), then OpenInterest and a byte. scripFileData must be allocated with five
    ''' elements before marshalling.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Charset:=System.Runtime.InteropServices.CharSet.Ansi, Pack:=2)> _
    Public Structure ScripResponse
        Public Const cNoOfRecs As Short = 5
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)> Private _ScripName() As Byte
        Public Property ScripName() As String
            Get
                Return Byte2String(_ScripName)
            End Get
            Set(ByVal value As String)
                _ScripName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)> Private _SymbolSeries() As Byte
        Public Property SymbolSeries() As String
            Get
                Return Byte2String(_SymbolSeries)
            End Get
            Set(ByVal value As String)
                _SymbolSeries = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> Public scripFileData() As ScripData
        Public OpenInterest As Integer
        Public SendComplete As Byte
    End Structure

    ''' <summary>
    ''' Single-trade reply. A 10-byte client code is followed by exactly one 52-byte TradesData
    ''' embedded inline through UnmanagedType.Struct, then the exchange, scrip code and scrip name
    ''' bytes.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Charset:=System.Runtime.InteropServices.CharSet.Ansi, Pack:=2)> _
    Public Structure SingleTradeResponse
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=10)> Private _ClientCode() As Byte
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)> Public TradeFileData As TradesData
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)> Private _Exchange() As Byte
        Public Property Exchange() As String
            Get
                Return Byte2String(_Exchange)
            End Get
            Set(ByVal value As String)
                _Exchange = System.Text.Encoding.ASCII.GetBytes(value.PadRight(4).Remove(3))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=10)> Private _ScripCode() As Byte
        Public Property ScripCode() As String
            Get
                Return Byte2String(_ScripCode)
            End Get
            Set(ByVal value As String)
                _ScripCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        ''' <summary>
        ''' ScripName here is only 10 bytes wide, against 30 in TradesResponse and SpanResponse, so
        ''' setting a name longer than 10 characters keeps just its first 10.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=10)> Private _ScripName() As Byte
        Public Property ScripName() As String
            Get
                Return Byte2String(_ScripName)
            End Get
            Set(ByVal value As String)
                _ScripName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Trade record. Pack 2 puts one padding byte after the 3-byte Exchange, so BuySell starts at
    ''' offset 4 and the record is 52 bytes. That size fixes the layout of TradesResponse and
    ''' SingleTradeResponse.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Charset:=System.Runtime.InteropServices.CharSet.Ansi, Pack:=2)> _
    Public Structure TradesData
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)> Private _Exchange() As Byte
        Public Property Exchange() As String
            Get
                Return Byte2String(_Exchange)
            End Get
            Set(ByVal value As String)
                _Exchange = System.Text.Encoding.ASCII.GetBytes(value.PadRight(4).Remove(3))
            End Set
        End Property
        ''' <summary>
        ''' BuySell is a Single, and TradeTime and OrderTime are Longs without converting
        ''' properties. Whatever encoding the side and the times use is left entirely to the code
        ''' that fills and reads them.
        ''' </summary>
        Public BuySell As Single
        Public Qty As Integer
        Public Rate As Single
        Public OrderNo As Long
        Public TradeNo As Long
        Public TerminalId As Integer
        Public TradeTime As Long
        Public OrderTime As Long
    End Structure

    ''' <summary>
    ''' SPAN detail record: 10+10+30 bytes of text followed by five Singles, 70 bytes in all, used
    ''' as the element of SpanResponse.SpanFileData.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Charset:=System.Runtime.InteropServices.CharSet.Ansi, Pack:=2)> _
    Public Structure SpanData
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=10)> Private _ClientCode() As Byte
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=10)> Private _scripname() As Byte
        Public Property scripname() As String
            Get
                Return Byte2String(_scripname)
            End Get
            Set(ByVal value As String)
                _scripname = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)> Private _Symbol() As Byte
        Public Property Symbol() As String
            Get
                Return Byte2String(_Symbol)
            End Get
            Set(ByVal value As String)
                _Symbol = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property
        Public StrikePrice As Single
        Public span As Single
        Public Exposure As Single
        Public Total As Single
        ''' <summary>
        ''' TradeTime is a Single here but a Long in TradesData, so the two records store trade
        ''' times in different numeric forms.
        ''' </summary>
        Public TradeTime As Single
    End Structure
    ''' <summary>
    ''' Scrip entry: a 30-byte SymbolSeries and a 4-byte OpenInterest, 34 bytes. Five of these make
    ''' up ScripResponse.scripFileData.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Charset:=System.Runtime.InteropServices.CharSet.Ansi, Pack:=2)> _
    Public Structure ScripData
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)> Private _SymbolSeries() As Byte
        Public Property SymbolSeries() As String
            Get
                Return Byte2String(_SymbolSeries)
            End Get
            Set(ByVal value As String)
                _SymbolSeries = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property
        Public OpenInterest As Integer
    End Structure
    ''' <summary>
    ''' Risky client record. The text totals 130 bytes in field order: ClientCode 10, ClientName 50,
    ''' BranchID 10, MACode 10, MAName 50. Amount and LegderBal start at 130 and 138, RiskPercent at
    ''' 146, and the Longs at 150.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Charset:=System.Runtime.InteropServices.CharSet.Ansi, Pack:=2)> _
    Public Structure RiskyClientData
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=10)> Private _ClientCode() As Byte
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=50)> Private _ClientName() As Byte
        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(ByVal value As String)
                _ClientName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        ''' <summary>
        ''' _BranchID is declared here, before _MACode, so its bytes precede MACode even though the
        ''' BranchID property is written after MAName.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=10)> Private _BranchID() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=10)> Private _MACode() As Byte
        Public Property MACode() As String
            Get
                Return Byte2String(_MACode)
            End Get
            Set(ByVal value As String)
                _MACode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=50)> Private _MAName() As Byte
        Public Property MAName() As String
            Get
                Return Byte2String(_MAName)
            End Get
            Set(ByVal value As String)
                _MAName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property BranchID() As String
            Get
                Return Byte2String(_BranchID)
            End Get
            Set(ByVal value As String)
                _BranchID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        ''' <summary>
        ''' Amount and LegderBal are 8-byte Doubles and RiskPercent a 4-byte Integer. None of the
        ''' numeric fields in this record goes through a scaling property.
        ''' </summary>
        Public Amount As Double
        Public LegderBal As Double
        Public RiskPercent As Integer
        Public FNOPosition As Long
        Public FNOMTM As Long
        Public ShortMTM As Long
        Public ShortSell As Long
        Public GrossMargin As Long
        Public ACat As Long
        Public ACatAH As Long
        Public NetMargin As Long
        Public ZCat As Long
        Public VCat As Long
        Public ChequesRecd As Long
        Public Released As Long
        Public PerC As Long
        Public PLiqVal As Long
        Public CallerenA As Long
        Public CallerenZ As Long
    End Structure
    ''' <summary>
    ''' Branch-wise net margin request: three text codes of 10 bytes each, 30 bytes in all, with no
    ''' numeric fields. Each setter pads or cuts its value to exactly 10 ASCII bytes.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Charset:=System.Runtime.InteropServices.CharSet.Ansi, Pack:=2)> _
    Public Structure NetMarginBrWiseRequest
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=10)> Private _CLCode() As Byte
        Public Property CLCode() As String
            Get
                Return Byte2String(_CLCode)
            End Get
            Set(ByVal value As String)
                _CLCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=10)> Private _BrCode() As Byte
        Public Property BrCode() As String
            Get
                Return Byte2String(_BrCode)
            End Get
            Set(ByVal value As String)
                _BrCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=10)> Private _UsrType() As Byte
        Public Property UsrType() As String
            Get
                Return Byte2String(_UsrType)
            End Get
            Set(ByVal value As String)
                _UsrType = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
    End Structure
 
End Module
