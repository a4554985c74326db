' Defines fixed-layout NCDEX records that the runtime marshaller can copy to and from flat byte
' blocks. There is a SPAN margin record and a client position record, and each has a response
' structure holding a fixed array of them plus a packet count. Sequential layout with Pack:=2 and
' the ByValArray sizes fix every field's offset, so the order in which fields are declared (not
' properties) sets the byte format. Text fields are fixed-length ASCII byte arrays behind string
' properties that pad or cut on write and go through mdlCommon.Byte2String on read. Most money
' fields are Long counts of hundredths shown as Single properties.
Imports System
Imports System.Runtime.InteropServices
Imports System.Text

Public Module mdlStructNCDEX
    ''' <summary>
    ''' With Pack:=2 every field is aligned to at most 2 bytes, so this record is 15 name bytes, 1
    ''' pad byte, 31 Longs and 1 Integer: 16 + 248 + 4 = 268 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stNCDEXLATESTSPANData
#Region "Declarations..."
        ''' <summary>
        ''' Holds exactly 15 bytes when set through ScripName, which matches SizeConst.
        ''' </summary>
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=15)> Private _ScripName() As Byte
        Public Property ScripName() As String
            Get
                ' The only getter in this module that trims, so a name shorter than 15 characters
                ' comes back without its padding.
                Return mdlCommon.Byte2String(Me._ScripName).Trim()
            End Get
            Set(ByVal value As String)
                ' Padding to one past the size guarantees Remove(15) has something to drop, so the
                ' result is always exactly 15 characters: "GOLD" becomes "GOLD" plus 11 spaces,
                ' and a 20-character name is cut to its first 15. A Nothing value throws on
                ' PadRight, and characters outside ASCII become "?".
                Me._ScripName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property

        ''' <summary>
        ''' These fields are stored and read as raw integers, with no scaling property in front of
        ''' them.
        ''' </summary>
        Public LotSize As Long
        Public SPANMgnPerc As Long
        Public SPANMgnByShare As Long
        Public SPANMgnByLot As Long
        ''' <summary>
        ''' The only 4-byte numeric field in this record; changing its type moves the offset of
        ''' every field after it.
        ''' </summary>
        Public MarketMovment As Integer
        Public TenderMgn As Long
        Public TenderMgnByShare As Long
        Public TenderMgnByLot As Long
        Public TotalMgnPerc As Long
        Public TotalMgnByShare As Long
        Public DeliveryMgn As Long
        Public Expiry As Long
        Public AdditionalLongMgn As Long
        Public AdditionalShortMgn As Long
        Public SpecialLongMgn As Long
        Public SpecialShortMgn As Long
        Public AdditionalLongMgnByLot As Long
        Public AdditionalShortMgnByLot As Long
        Public SpecialLongMgnByLot As Long
        Public SpecialShortMgnByLot As Long
        Public TotalMgnByLot As Long
        Public TotalLongMgnByLot As Long
        Public TotalShortMgnByLot As Long
        Public MktRate As Long
        Public ExposureMgnPerc As Long
        Public ExposureMgnPerLot As Long
        Public Change As Long
        Public ELM As Long
        Public AddPreExpMgn As Long
        Public SPANMgnPerLot As Long
        Public ELMMgnPerLot As Long
        Public AddPreExpMgLot As Long
#End Region

    End Structure
    ''' <summary>
    ''' Sizes to 200 × 268 = 53,600 bytes of records, followed by the 4-byte PktCount at offset
    ''' 53,600.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stNCDEXLATESTSPANResponse
#Region "Declarations..."
        ''' <summary>
        ''' A constant takes no space in the layout; it only sets the array length below.
        ''' </summary>
        Public Const cNoOfRecs As Short = 200
        ''' <summary>
        ''' Marshalling always moves all 200 slots, however many hold real data, so the block size
        ''' never varies.
        ''' </summary>
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> Public stNCDEXLATESTSPAN() As stNCDEXLATESTSPANData
        Public PktCount As Integer

#End Region

    End Structure
#Region "Here is the code to Handle NCDEX..."
    ''****************************************************************************************
    'NCDEX SECTION
    ''****************************************************************************************
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stNCDEXClPosnData
#Region "Declarations..."

        ''' <summary>
        ''' Public, so callers can write it directly, but a direct write must still be exactly 10
        ''' bytes to match SizeConst.
        ''' </summary>
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Public _BranchID() As Byte

        Public Property BranchID() As String
            Get
                ' Unlike the SPAN record's ScripName, none of these getters call Trim, so any
                ' padding that Byte2String keeps reaches the caller.
                Return mdlCommon.Byte2String(Me._BranchID)
            End Get
            Set(ByVal value As String)
                ' Same pad-then-cut pattern as ScripName above, cut to 10 characters.
                Me._BranchID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte

        Public Property ClientCode() As String
            Get
                Return mdlCommon.Byte2String(Me._ClientCode)
            End Get
            Set(ByVal value As String)
                Me._ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _NSEScripCode() As Byte

        Public Property NSEScripCode() As String
            Get
                Return mdlCommon.Byte2String(Me._NSEScripCode)
            End Get
            Set(ByVal value As String)
                Me._NSEScripCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=20)> Private _ScripName() As Byte

        Public Property ScripName() As String
            Get
                Return mdlCommon.Byte2String(Me._ScripName)
            End Get
            Set(ByVal value As String)
                Me._ScripName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=50)> Private _SymbolSeries() As Byte

        Public Property SymbolSeries() As String
            Get
                Return mdlCommon.Byte2String(Me._SymbolSeries)
            End Get
            Set(ByVal value As String)
                ' Cuts to 50 characters, the widest text field in the record.
                Me._SymbolSeries = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=3)> Private _Exchange() As Byte

        Public Property Exchange() As String
            Get
                Return mdlCommon.Byte2String(Me._Exchange)
            End Get
            Set(ByVal value As String)
                Me._Exchange = System.Text.Encoding.ASCII.GetBytes(value.PadRight(4).Remove(3))
            End Set
        End Property

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=3)> Private _OptType() As Byte

        Public Property OptType() As String
            Get
                Return mdlCommon.Byte2String(Me._OptType)
            End Get
            Set(ByVal value As String)
                Me._OptType = System.Text.Encoding.ASCII.GetBytes(value.PadRight(4).Remove(3))
            End Set
        End Property

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Private _Category() As Byte

        Public Property Category() As String
            Get
                Return mdlCommon.Byte2String(Me._Category)
            End Get
            Set(ByVal value As String)
                Me._Category = System.Text.Encoding.ASCII.GetBytes(value.PadRight(5).Remove(4))
            End Set
        End Property

        ''' <summary>
        ''' These three arrays sit here in the layout, before TokenNo, even though their properties
        ''' are declared much further down.
        ''' </summary>
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _PriceUnit() As Byte
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=7)> _
        Private _QtyUnit() As Byte
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=7)> _
        Private _DelvUnit() As Byte

        Public TokenNo As Integer
        ''' <summary>
        ''' Quantities, expiry and lot size stay raw Longs with no scaling.
        ''' </summary>
        Public BOD As Long

        Public BuyQty As Long
        Public SellQty As Long
        Public Expiry As Long
        Public MktLot As Long
        Private _StrikePrice As Long
        Private _BuyValue As Long
        Private _SellValue As Long
        ''' <summary>
        ''' Has no property, but it still takes 8 bytes at this position in the record.
        ''' </summary>
        Private _LiqValue As Long
        Private _Rate As Long
        Private _BuyPrice As Long
        Private _SellPrice As Long
        Private _LastRate As Long
        Private _SPANMgn As Long
        Private _ExpMgn As Long
        Private _SpotPrice As Long
        Private _BODValue As Long
        Private _NetValue As Long
        ''' <summary>
        ''' The numerator and denominator pairs are scaled by 100 like the prices, so a stored 100
        ''' reads back as 1.
        ''' </summary>
        Private _Price_Numerator As Long
        Private _Price_Denominator As Long
        Private _General_Numerator As Long
        Private _General_Denominator As Long
        ''' <summary>
        ''' Public raw fields: writing them directly bypasses the ×100 scaling, so they must be
        ''' given hundredths, e.g. 5000 for 50.00.
        ''' </summary>
        Public _TenderMGN As Long
        Public _ADDMGN As Long
        Public _SpecialMGN As Long
        Public _BuyAvgRate As Long

        ''' <summary>
        ''' The getter divides the stored Long by 100, and the setter multiplies by 100 and rounds
        ''' to the nearest whole number: setting 152.75 stores 15275, which reads back as 152.75.
        ''' Single keeps only about 7 significant digits, so large values can lose their last
        ''' decimal places.
        ''' </summary>
        Public Property Rate() As Single
            Get
                Return _Rate / 100
            End Get
            Set(ByVal value As Single)
                _Rate = value * 100
            End Set
        End Property
        Public Property BuyPrice() As Single
            Get
                Return _BuyPrice / 100
            End Get
            Set(ByVal value As Single)
                _BuyPrice = value * 100
            End Set
        End Property
        Public Property SellPrice() As Single
            Get
                Return _SellPrice / 100
            End Get
            Set(ByVal value As Single)
                _SellPrice = value * 100
            End Set
        End Property
        Public Property LastRate() As Single
            Get
                Return _LastRate / 100
            End Get
            Set(ByVal value As Single)
                _LastRate = value * 100
            End Set
        End Property
        Public Property SPANMgn() As Single
            Get
                Return _SPANMgn / 100
            End Get
            Set(ByVal value As Single)
                _SPANMgn = value * 100
            End Set
        End Property
        Public Property ExpMgn() As Single
            Get
                Return _ExpMgn / 100
            End Get
            Set(ByVal value As Single)
                _ExpMgn = value * 100
            End Set
        End Property
        Public Property StrikePrice() As Single
            Get
                Return _StrikePrice / 100
            End Get
            Set(ByVal value As Single)
                _StrikePrice = value * 100
            End Set
        End Property
        Public Property SpotPrice() As Single
            Get
                Return _SpotPrice / 100
            End Get
            Set(ByVal value As Single)
                _SpotPrice = value * 100
            End Set
        End Property
        Public Property BODValue() As Single
            Get
                Return _BODValue / 100
            End Get
            Set(ByVal value As Single)
                _BODValue = value * 100
            End Set
        End Property
        Public Property BuyValue() As Single
            Get
                Return _BuyValue / 100
            End Get
            Set(ByVal value As Single)
                _BuyValue = value * 100
            End Set
        End Property
        Public Property SellValue() As Single
            Get
                Return _SellValue / 100
            End Get
            Set(ByVal value As Single)
                _SellValue = value * 100
            End Set
        End Property
        Public Property NetValue() As Single
            Get
                Return _NetValue / 100
            End Get
            Set(ByVal value As Single)
                _NetValue = value * 100
            End Set
        End Property
        Public Property Price_Numerator() As Single
            Get
                Return _Price_Numerator / 100
            End Get
            Set(ByVal value As Single)
                _Price_Numerator = value * 100
            End Set
        End Property
        ''' <summary>
        ''' Scaled by 10,000 rather than 100, which keeps four decimals: 101.2345 is stored as
        ''' 1012345.
        ''' </summary>
        Public Property BuyAvgRate() As Single
            Get
                Return _BuyAvgRate / 10000
            End Get
            Set(ByVal value As Single)
                _BuyAvgRate = value * 10000
            End Set
        End Property

        Public Property Price_Denominator() As Single
            Get
                Return _Price_Denominator / 100
            End Get
            Set(ByVal value As Single)
                _Price_Denominator = value * 100
            End Set
        End Property
        Public Property General_Numerator() As Single
            Get
                Return _General_Numerator / 100
            End Get
            Set(ByVal value As Single)
                _General_Numerator = value * 100
            End Set
        End Property
        Public Property General_Denominator() As Single
            Get
                Return _General_Denominator / 100
            End Get
            Set(ByVal value As Single)
                _General_Denominator = value * 100
            End Set
        End Property
        ''' <summary>
        ''' Reads and writes the 10-byte _PriceUnit declared next to _QtyUnit and _DelvUnit above.
        ''' </summary>
        Public Property PriceUnit() As String
            Get
                Return mdlCommon.Byte2String(Me._PriceUnit)
            End Get
            Set(ByVal value As String)
                Me._PriceUnit = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property Qtyunit() As String
            Get
                Return mdlCommon.Byte2String(Me._QtyUnit)
            End Get
            Set(ByVal value As String)
                ' Cut to 7 characters, matching _QtyUnit's SizeConst.
                Me._QtyUnit = System.Text.Encoding.ASCII.GetBytes(value.PadRight(8).Remove(7))
            End Set
        End Property
        Public Property DelvUnit() As String
            Get
                Return mdlCommon.Byte2String(Me._DelvUnit)
            End Get
            Set(ByVal value As String)
                Me._DelvUnit = System.Text.Encoding.ASCII.GetBytes(value.PadRight(8).Remove(7))
            End Set
        End Property
        Public Property ADDMGN() As Single
            Get
                Return _ADDMGN / 100
            End Get
            Set(ByVal value As Single)
                _ADDMGN = value * 100
            End Set
        End Property

        Public Property TenderMGN() As Single
            Get
                Return _TenderMGN / 100
            End Get
            Set(ByVal value As Single)
                _TenderMGN = value * 100
            End Set
        End Property

        Public Property SpecialMGN() As Single
            Get
                Return _SpecialMGN / 100
            End Get
            Set(ByVal value As Single)
                _SpecialMGN = value * 100
            End Set
        End Property
#End Region

#Region "Functions & Procedures..."
#End Region

#Region "Class Specific Events..."
#End Region
        ''' <summary>
        ''' Adds the raw hundredths first and divides once: SPAN 150050 plus exposure 20025, with
        ''' the rest zero, gives 170075, which reads as 1700.75. Doing it this way avoids summing
        ''' five separately rounded Singles.
        ''' </summary>
        Public ReadOnly Property TotalMgn() As Single
            Get
                TotalMgn = (_SPANMgn + _ExpMgn + _ADDMGN + _TenderMGN + _SpecialMGN) / 100

            End Get
        End Property
    End Structure
#End Region

#Region "Declarations..."
    ''' <summary>
    ''' The layout is a 10-byte client code, a 4-byte category, 150 records of 346 bytes, a 10-byte
    ''' branch code, an 8-byte LedgerBal and a 4-byte Pktcount: 51,936 bytes in all.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure stNCDEXClientPosnResponse
        ''' <summary>
        ''' Holds 150 records, not the 200 in the SPAN response.
        ''' </summary>
        Public Const cNoOfRecs As Short = 150

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ClientCode() As Byte
        Public Property ClientCode() As String
            Get
                Return mdlCommon.Byte2String(Me._ClientCode)
            End Get
            Set(ByVal value As String)
                Me._ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> _
        Private _Category() As Byte
        Public Property Category() As String
            Get
                Return mdlCommon.Byte2String(Me._Category)
            End Get
            Set(ByVal value As String)
                Me._Category = System.Text.Encoding.ASCII.GetBytes(value.PadRight(5).Remove(4))
            End Set
        End Property

        ''' <summary>
        ''' Starts at offset 14, right after ClientCode and Category, so the header text fields must
        ''' keep their sizes.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)>
        Public stNCDEXBaseData As stNCDEXClPosnData()

        ''' <summary>
        ''' Public like _BranchID, and a direct write must still be 10 bytes.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
        Public _BranchCode As Byte()
        Public Property BranchCode() As String
            Get
                Return mdlCommon.Byte2String(Me._BranchCode)
            End Get
            Set(ByVal value As String)
                Me._BranchCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        ''' <summary>
        ''' Raw Long with no scaling property.
        ''' </summary>
        Public LedgerBal As Long
        Public Pktcount As Integer
    End Structure
#End Region
End Module
