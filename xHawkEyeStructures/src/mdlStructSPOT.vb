' Defines the spot-segment client position record and the response block that carries 150 of them
' plus a packet count, both laid out for copying to and from flat byte blocks through the runtime
' marshaller. Pack:=2 sequential layout makes field declaration order set each offset, and
' properties add no bytes. Text fields are fixed-length ASCII byte arrays whose setters pad or cut
' to size. Money fields are Long counts of hundredths behind Single properties, while quantities,
' expiry and liquidation value are plain Longs.
Imports System
Imports System.Runtime.InteropServices
Imports System.Text

Public Module mdlStructSPOT
    ''' <summary>
    ''' Sizes to 150 × 254 = 38,100 bytes of records, followed by Pktcount at offset 38,100, for
    ''' 38,104 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure stSPOTClientPositionDataResponse

#Region "Declarations..."
        ''' <summary>
        ''' Takes no space in the layout; it only sets the array length.
        ''' </summary>
        Public Const cNoOfRecs As Short = 150
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)>
        Public stClPosnData As stSPOTClientPositionData()

        Public Pktcount As Integer

#End Region

    End Structure
    ''' <summary>
    ''' The layout is 114 bytes of text arrays, 5 Longs, a 4-byte TokenNo and 12 more Longs, for 254
    ''' bytes per record.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure stSPOTClientPositionData

        ''' <summary>
        ''' Public, so a direct write bypasses the setter and must supply exactly 10 bytes.
        ''' </summary>
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)>
        Public _BranchCode As Byte()
        Public Property BranchCode() As String
            Get
                ' Trim drops the spaces the setter pads with, so callers get the bare code.
                ' Every text getter in this record trims the same way.
                Return mdlCommon.Byte2String(Me._BranchCode).Trim
            End Get
            Set(ByVal value As String)
                ' Padding to 11 and removing from index 10 always yields 10 ASCII characters.
                ' Longer codes are cut, and a Nothing value throws.
                Me._BranchCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)>
        Private _ClientCode() As Byte
        Public Property ClientCode() As String
            Get
                Return mdlCommon.Byte2String(Me._ClientCode).Trim
            End Get
            Set(ByVal value As String)
                Me._ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property


        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)>
        Private _NSEScripCode() As Byte
        Public Property NSEScripCode() As String
            Get
                Return mdlCommon.Byte2String(Me._NSEScripCode).Trim
            End Get
            Set(ByVal value As String)
                Me._NSEScripCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)>
        Private _Category() As Byte
        Public Property Category() As String
            Get
                Return mdlCommon.Byte2String(Me._Category).Trim
            End Get
            Set(ByVal value As String)
                Me._Category = System.Text.Encoding.ASCII.GetBytes(value.PadRight(5).Remove(4))
            End Set
        End Property

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=50)>
        Private _SymbolSeries() As Byte
        Public Property SymbolSeries() As String
            Get
                Return mdlCommon.Byte2String(Me._SymbolSeries).Trim
            End Get
            Set(ByVal value As String)
                Me._SymbolSeries = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        ''' <summary>
        ''' Five bytes here against three in the NCDEX position record, so the two records' exchange
        ''' fields aren't interchangeable byte for byte.
        ''' </summary>
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=5)>
        Private _Exchange() As Byte
        Public Property Exchange() As String
            Get
                Return mdlCommon.Byte2String(Me._Exchange).Trim
            End Get
            Set(ByVal value As String)
                Me._Exchange = System.Text.Encoding.ASCII.GetBytes(value.PadRight(6).Remove(5))
            End Set
        End Property

        ''' <summary>
        ''' A single byte: PadRight(2).Remove(1) keeps only the first character, and an empty string
        ''' is stored as one space.
        ''' </summary>
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)>
        Private _AZCat() As Byte
        Public Property AZCat() As String
            Get
                Return mdlCommon.Byte2String(Me._AZCat).Trim
            End Get
            Set(ByVal value As String)
                Me._AZCat = System.Text.Encoding.ASCII.GetBytes(value.PadRight(2).Remove(1))
            End Set
        End Property

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)>
        Private _Series() As Byte
        Public Property Series() As String
            Get
                Return mdlCommon.Byte2String(Me._Series).Trim
            End Get
            Set(ByVal value As String)
                Me._Series = System.Text.Encoding.ASCII.GetBytes(value.PadRight(5).Remove(4))
            End Set
        End Property


        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=20)>
        Private _ScripName() As Byte
        Public Property ScripName() As String
            Get
                Return mdlCommon.Byte2String(Me._ScripName).Trim
            End Get
            Set(ByVal value As String)
                Me._ScripName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property


        ''' <summary>
        ''' Raw Longs with no scaling; TokenNo comes after these here, unlike in the NCDEX record,
        ''' so the two layouts differ in order as well as content.
        ''' </summary>
        Public Expiry As Long
        Public BOD As Long
        Public BuyQty As Long
        Public SellQty As Long
        Public NetQty As Long
        Public TokenNo As Integer
        ''' <summary>
        ''' Public and raw, unlike the other money fields, which sit behind ×100 properties.
        ''' </summary>
        Public LiqValue As Long
        ''' <summary>
        ''' Private scaled fields, each read through a property that divides by 100.
        ''' </summary>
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

        ''' <summary>
        ''' Setting 2500.5 stores 250050; reading divides by 100 and narrows to Single.
        ''' </summary>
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
        Public Property StrikePrice() As Single
            Get
                Return _StrikePrice / 100
            End Get
            Set(ByVal value As Single)
                _StrikePrice = value * 100
            End Set
        End Property
        Public Property Rate() As Single
            Get
                Return _Rate / 100
            End Get
            Set(ByVal value As Single)
                _Rate = value * 100
            End Set
        End Property
        ''' <summary>
        ''' Scaled by 100 here, while the NCDEX record uses 10,000, so 101.2345 is stored as 10123
        ''' and reads back as 101.23.
        ''' </summary>
        Public Property BuyAvgRate() As Single
            Get
                Return _BuyAvgRate / 100
            End Get
            Set(ByVal value As Single)
                _BuyAvgRate = value * 100
            End Set
        End Property
        Public Property SellAvgRate() As Single
            Get
                Return _SellAvgRate / 100
            End Get
            Set(ByVal value As Single)
                _SellAvgRate = value * 100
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
        ''' <summary>
        ''' This record has no total-margin property, so callers combine SPANMgn and ExposureMgn
        ''' themselves.
        ''' </summary>
        Public Property ExposureMgn() As Single
            Get
                Return _ExposureMgn / 100
            End Get
            Set(ByVal value As Single)
                _ExposureMgn = value * 100
            End Set
        End Property


    End Structure


End Module
