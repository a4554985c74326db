' Defines fixed-size, byte-exact message layouts for dealer, client-position, ledger, margin, M2M
' and bill data, so that a structure maps one-to-one onto a buffer through interop marshalling.
' Each string is held in a private or public Byte array of declared length, with a String property
' in front of it: the setter pads or truncates to that length and encodes as ASCII, and the getter
' decodes through mdlCommon.Byte2String. Prices and values are stored as Long fixed-point integers
' behind Single or Double properties, scaled by 10000 or by 100 depending on the structure. Field
' declaration order, array sizes and Pack:=2 together fix every byte offset, so reordering,
' resizing or retyping any field changes the wire format.
Imports System.Text
Imports System.Runtime.InteropServices
Imports ClsMsgHeader

''' <summary>
''' Holds only structure types. Because they are nested in a Module, other code can name them
''' without the module prefix, and Byte2String can be called unqualified here.
''' </summary>
Public Module mdlStructures

#Region " xHawkEye App Structures "

#Region " Validate User (Request) "

#End Region

#Region " Validate User Pwd (Response) "

    ''' <summary>
    ''' With Pack:=2 the eight byte arrays take 105 bytes, so the first Long starts at offset 106
    ''' after one padding byte. The sixteen Long fields follow, including the private backing
    ''' fields, which gives 234 bytes in all. Properties add nothing to the layout.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, pack:=2)> Public Structure stDealerIDRespData

#Region " Variable Declaration "

        ''' <summary>
        ''' This backing array is public, so callers can assign it directly and bypass the padding
        ''' in BranchCode. The setter is what guarantees that the array has exactly the 10 elements
        ''' SizeConst declares.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Public _BranchID() As Byte
        Public Property BranchCode() As String
            Get
                Return mdlCommon.Byte2String(_BranchID)
            End Get
            Set(ByVal Value As String)
                ' Padding to N+1 before Remove(N) ensures the string is longer than N, because
                ' String.Remove(startIndex) throws when startIndex is not inside the string. For
                ' example, "B1" becomes "B1" plus nine spaces, then the first 10 characters;
                ' "ABCDEFGHIJKL" stays as it is and is cut to "ABCDEFGHIJ". ASCII encodes each
                ' character as one byte, so the array always has 10 elements. A Nothing value
                ' throws on PadRight.
                _BranchID = Encoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        Public Property ClientCode() As String
            Get
                Return mdlCommon.Byte2String(_ClientCode)
            End Get
            Set(ByVal Value As String)
                _ClientCode = Encoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Private _Category() As Byte
        Public Property Category() As String
            Get
                Return mdlCommon.Byte2String(_Category)
            End Get
            Set(ByVal Value As String)
                _Category = Encoding.ASCII.GetBytes(Value.PadRight(4 + 1).Remove(4))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Private _Exchange() As Byte
        Public Property Exchange() As String
            Get
                Return mdlCommon.Byte2String(_Exchange)
            End Get
            Set(ByVal Value As String)
                _Exchange = Encoding.ASCII.GetBytes(Value.PadRight(3 + 1).Remove(3))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BSEScripCode() As Byte
        Public Property BSEScripCode() As String
            Get
                Return mdlCommon.Byte2String(_BSEScripCode)
            End Get
            Set(ByVal Value As String)
                _BSEScripCode = Encoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _NSEScripCode() As Byte
        Public Property NSEScripCode() As String
            Get
                Return mdlCommon.Byte2String(_NSEScripCode)
            End Get
            Set(ByVal Value As String)
                _NSEScripCode = Encoding.ASCII.GetBytes(Value.PadRight(15 + 1).Remove(15))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _SymbolSeries() As Byte
        Public Property SymbolSeries() As String
            Get
                Return mdlCommon.Byte2String(_SymbolSeries)
            End Get
            Set(ByVal Value As String)
                _SymbolSeries = Encoding.ASCII.GetBytes(Value.PadRight(50 + 1).Remove(50))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Private _Series() As Byte
        Public Property Series() As String
            Get
                Return mdlCommon.Byte2String(_Series)
            End Get
            Set(ByVal Value As String)
                _Series = Encoding.ASCII.GetBytes(Value.PadRight(3 + 1).Remove(3))
            End Set
        End Property

        ''' <summary>
        ''' These quantities and amounts cross the wire as raw 64-bit integers with no scaling in
        ''' this structure. Only the private fields behind properties below are converted.
        ''' </summary>
        Public BODQty As Long
        Public BuyQty As Long
        Public SellQty As Long
        Public NetQty As Long
        Public LiqValue As Long
        Public TokenNo As Long
        Public Expiry As Long
        Public SPANMgn As Long
        Public ExpMgn As Long
        Public TotMgn As Long

        Private _Rate As Long
        ''' <summary>
        ''' The value is stored as fixed-point with four implied decimals. Setting 2.5 stores 25000;
        ''' reading gives 25000 / 10000 = 2.5. The "/" operator yields a Double, which is narrowed
        ''' to Single, and the Single-to-Long assignment rounds to the nearest integer, so precision
        ''' beyond four decimals is lost. These implicit narrowings compile only with Option Strict
        ''' Off.
        ''' </summary>
        Public Property Rate() As Single
            Get
                Return (_Rate / 10000)
            End Get
            Set(ByVal Value As Single)
                _Rate = (Value * 10000)
            End Set
        End Property
        Private _LastRate As Long
        Public Property LastRate As Single
            Get
                Return (_LastRate / 10000)
            End Get
            Set(ByVal value As Single)
                _LastRate = (value * 10000)
            End Set
        End Property
        Private _BuyValue As Long
        ''' <summary>
        ''' In this structure BuyValue, SellValue and StrikePrice use the 10000 scale. The
        ''' same-named properties in stCurrencyClientPosnData use 100, so a raw value copied between
        ''' the two structures is off by a factor of 100.
        ''' </summary>
        Public Property BuyValue As Single
            Get
                Return (_BuyValue / 10000)
            End Get
            Set(ByVal value As Single)
                _BuyValue = (value * 10000)
            End Set
        End Property
        Private _SellValue As Long
        Public Property SellValue As Single
            Get
                Return (_SellValue / 10000)
            End Get
            Set(ByVal value As Single)
                _SellValue = (value * 10000)
            End Set
        End Property

        ''' <summary>
        ''' Even without a property, this private Long still takes 8 bytes between _SellValue and
        ''' _StrikePrice. Removing it would shift _StrikePrice and change the structure size.
        ''' </summary>
        Private _LiqValue As Long
        Private _StrikePrice As Long
        Public Property StrikePrice As Single
            Get
                Return _StrikePrice / 10000
            End Get
            Set(ByVal value As Single)
                _StrikePrice = value * 10000
            End Set
        End Property
#End Region

#Region " No File Response "

#End Region


    End Structure

#End Region


#Region "Currency Position Response Packet "
    ''' <summary>
    ''' TotRecs takes 4 bytes and the 3-byte array follows at offset 4. Pack:=2 rounds the 7 bytes
    ''' up to a structure size of 8. Dim inside a Structure declares a Public field.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stClientDataResponeLength
        Dim TotRecs As Integer

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
        Private _PrefilldtType() As Byte
        Public Property PrefilldtType() As String
            Get
                Return Trim(mdlCommon.Byte2String(_PrefilldtType))
            End Get
            Set(ByVal Value As String)
                ' The parameter is reused to hold the exactly 3-character form before encoding.
                ' The getter trims with VB Trim, so the padding spaces are not returned.
                Value = Value.PadRight(3 + 1).Remove(3)
                _PrefilldtType = Encoding.ASCII.GetBytes(Value)
            End Set
        End Property

    End Structure
#End Region

#Region " User Details "

    ''' <summary>
    ''' Unlike its neighbours, this structure has no StructLayout attribute. VB still lays it out
    ''' sequentially, but with default packing rather than 2, so ContactNo is aligned to offset 208
    ''' instead of 202 after the 2-byte UShort and the two 100-byte arrays. Its marshalled size
    ''' therefore differs from a Pack:=2 reading of the same fields.
    ''' </summary>
    Public Structure stUserDetails
        Dim canCreateMaalFodo As UShort
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> _
        Private _EmailID() As Byte
        Public Property EmailID() As String
            Get
                ' The guard makes a structure that was never assigned, whose array is still
                ' Nothing, read as an empty string without reaching Byte2String. WebURL has no
                ' such guard.
                If Not IsNothing(_EmailID) Then
                    Return mdlCommon.Byte2String(_EmailID)
                Else
                    Return ""
                End If
            End Get
            Set(ByVal Value As String)
                _EmailID = Encoding.ASCII.GetBytes(Value.PadRight(100 + 1).Remove(100))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> _
        Private _WebURL() As Byte
        Public Property WebURL As String
            Get
                ' WebURL trims its decoded text with VB Trim, which removes only spaces. EmailID
                ' returns the Byte2String result unchanged.
                Return Trim(Byte2String(_WebURL))
            End Get
            Set(ByVal value As String)
                _WebURL = Encoding.ASCII.GetBytes(value.PadRight(100 + 1).Remove(100))
            End Set
        End Property

        ''' <summary>
        ''' These are plain public fields, eight and four bytes wide, copied as they are.
        ''' </summary>
        Dim ContactNo As Long
        Dim AutoBCastReq As Integer

        Dim iNoOfScansAllowedEQ As Integer
        Dim iNoOfScansAllowedComm As Integer
    End Structure

#End Region

#Region " Client Ledger Balance History "

    ''' <summary>
    ''' The two 10-byte codes take 20 bytes, then nine Long fields take 72, giving 92 bytes with no
    ''' padding.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stClLedBalHistoryData

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Public _BranchCode() As Byte
        Public Property BranchCode() As String
            Get
                Return Byte2String(_BranchCode)
            End Get
            Set(ByVal Value As String)
                _BranchCode = Encoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        Public Property ClientCode() As String
            Get
                Return mdlCommon.Byte2String(_ClientCode)
            End Get
            Set(ByVal Value As String)
                _ClientCode = Encoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        Public CashLedBal As Long
        Public FNOLedBal As Long
        Public CollateralLedBal As Long
        Public TotalLedBal As Long
        Public CurrencyLedBal As Long
        Public MCXCurrLedBal As Long
        Public MCXLedBal As Long
        Public NCDEXLedBal As Long
        ''' <summary>
        ''' Here the data date is a 64-bit integer, while stdtBillDetails carries its dates as
        ''' 10-character ASCII strings.
        ''' </summary>
        Public Datadt As Long

    End Structure

#End Region


#Region " Client Wise Scrip Margin "
    ''' <summary>
    ''' The 10-byte code and the 30-byte symbol take 40 bytes, followed by four Long margins for 72
    ''' bytes in all. The margins have no scaling properties and are passed as raw integers.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure ClientWiseScripMargin
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private pclientCode() As Byte


        Public Property clientCode() As String
            Get
                Return Byte2String(pclientCode)
            End Get
            Set(ByVal value As String)
                ' PadRight(11) is the same as 10 + 1 in the other setters. It keeps Remove(10)
                ' inside the string so the array always has 10 bytes.
                pclientCode = Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
        Private pSymbolSeries() As Byte

        Public Property SymbolSeries() As String
            Get
                Return Byte2String(pSymbolSeries)
            End Get
            Set(ByVal value As String)
                pSymbolSeries = Encoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property

        Public InitSPANMgn As Long
        Public InitExposureMgn As Long
        Public ExposureMgn As Long
        Public SPANMgn As Long

    End Structure
    ''' <summary>
    ''' Consists only of three byte arrays (10 + 10 + 30), so the layout is 50 bytes with no
    ''' padding. LoginID and Remarks guard against an unassigned array; ClientCode does not.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stUpdateRemarksRequest

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _LoginID() As Byte
        Public Property LoginID() As String
            Get
                If Not IsNothing(_LoginID) Then
                    Return mdlCommon.Byte2String(_LoginID)
                Else
                    Return ""
                End If
            End Get
            Set(ByVal Value As String)
                _LoginID = Encoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        Public Property ClientCode() As String
            Get
                Return mdlCommon.Byte2String(_ClientCode)
            End Get
            Set(ByVal Value As String)
                _ClientCode = Encoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Private _Remarks() As Byte
        Public Property Remarks() As String
            Get
                If Not IsNothing(_Remarks) Then
                    Return mdlCommon.Byte2String(_Remarks)
                Else
                    Return ""
                End If
            End Get
            Set(ByVal Value As String)
                _Remarks = Encoding.ASCII.GetBytes(Value.PadRight(30 + 1).Remove(30))
            End Set
        End Property

    End Structure
#End Region

#Region " Bill Details "
    ''' <summary>
    ''' Six text arrays totalling 60 bytes come first, then six Doubles, for 108 bytes. The property
    ''' declarations after the fields do not affect offsets.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stdtBillDetails

        ''' <summary>
        ''' Layout follows this field declaration order, not the order of the properties below. To
        ''' move a field on the wire, move its declaration.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Private _Marker() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ScripCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _SecurityName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Private _Marker1() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _Datadt() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _Datadt1() As Byte
        ''' <summary>
        ''' These amounts, quantities and rates are ordinary Doubles with no fixed-point scaling,
        ''' unlike the Long-backed rates in the other structures.
        ''' </summary>
        Public DrAmount As Double
        Public CrAmount As Double
        Public Quantity As Double
        Public Quantity1 As Double
        Public Rate As Double
        Public Rate1 As Double

        Public Property Marker() As String
            Get
                Return mdlCommon.Byte2String(_Marker)
            End Get
            Set(ByVal Value As String)
                _Marker = Encoding.ASCII.GetBytes(Value.PadRight(5 + 1).Remove(5))
            End Set
        End Property

        Public Property ScripCode() As String
            Get
                Return mdlCommon.Byte2String(_ScripCode)
            End Get
            Set(ByVal Value As String)
                _ScripCode = Encoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        Public Property SecurityName() As String
            Get
                Return mdlCommon.Byte2String(_SecurityName)
            End Get
            Set(ByVal Value As String)
                _SecurityName = Encoding.ASCII.GetBytes(Value.PadRight(20 + 1).Remove(20))
            End Set
        End Property
        Public Property Marker1() As String
            Get
                Return mdlCommon.Byte2String(_Marker1)
            End Get
            Set(ByVal Value As String)
                _Marker1 = Encoding.ASCII.GetBytes(Value.PadRight(5 + 1).Remove(5))
            End Set
        End Property
        Public Property Datadt() As String
            Get
                Return mdlCommon.Byte2String(_Datadt)
            End Get
            Set(ByVal Value As String)
                _Datadt = Encoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        Public Property Datadt1() As String
            Get
                Return mdlCommon.Byte2String(_Datadt1)
            End Get
            Set(ByVal Value As String)
                _Datadt1 = Encoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

    End Structure

#End Region

#Region " Currency Client Position "

    ''' <summary>
    ''' Holds a fixed block of position records followed by header-like fields. Each
    ''' stCurrencyClientPosnData is 296 bytes, so the array takes 150 × 296 = 44400 bytes. The three
    ''' codes add 24 bytes, then LedgerBalance and Pktcount bring the total to 44436 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stCurrencyClientPositionResponse

        ''' <summary>
        ''' A Const is not an instance field and takes no space in the layout. It only sets the
        ''' array length, so changing it changes the size of the whole message.
        ''' </summary>
        Public Const cNoOfRecs As Int16 = 150


        ''' <summary>
        ''' The array is embedded by value. It must hold exactly cNoOfRecs elements when marshalled,
        ''' so a caller building this structure has to allocate all 150 entries, even when fewer are
        ''' meaningful.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> Public stCurrClPosnData() As stCurrencyClientPosnData

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        Public Property ClientCode() As String
            Get
                Return mdlCommon.Byte2String(_ClientCode)
            End Get
            Set(ByVal Value As String)
                _ClientCode = Encoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Public _BranchCode() As Byte
        Public Property BranchCode() As String
            Get
                Return mdlCommon.Byte2String(_BranchCode)
            End Get
            Set(ByVal Value As String)
                _BranchCode = Encoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Private _Category() As Byte
        Public Property Category() As String
            Get
                Return mdlCommon.Byte2String(_Category)
            End Get
            Set(ByVal Value As String)
                _Category = Encoding.ASCII.GetBytes(Value.PadRight(4 + 1).Remove(4))
            End Set
        End Property

        Public LedgerBalance As Long
        ''' <summary>
        ''' Pktcount and LedgerBalance sit after the 44400-byte array. Their offsets depend on
        ''' cNoOfRecs and on the size of every field in stCurrencyClientPosnData.
        ''' </summary>
        Public Pktcount As Integer
    End Structure

    ''' <summary>
    ''' The ten byte arrays total 115 bytes, so TokenNo starts at offset 116 after one padding byte.
    ''' Twenty-two Long fields follow, the last of them _LiqValue, which is declared near the end
    ''' but still belongs to the layout; that gives 296 bytes. These same 296 bytes are repeated 150
    ''' times inside stCurrencyClientPositionResponse.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, pack:=2)> Public Structure stCurrencyClientPosnData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Private _Exchange() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BSEScripCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _NSEScripCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _ScripName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Private _SymbolSeries() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Private _OptType() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Private _Category() As Byte


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Public _BranchCode() As Byte

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ProductCOde() As Byte
        ''' <summary>
        ''' TokenNo is 4 bytes here, whereas stDealerIDRespData declares it as an 8-byte Long.
        ''' Assigning between the two narrows or widens the value.
        ''' </summary>
        Public TokenNo As Int32
        Public BOD As Long

        Public BuyQty As Long
        Public SellQty As Long
        Public Expiry As Long


        Public NetQty As Long
        Public HairCutN As Long

        ''' <summary>
        ''' Order matters for the binary layout: these twelve backing fields are read positionally
        ''' between HairCutN and Booked. Some use a 10000 scale and others a 100 scale, as set by
        ''' their properties below.
        ''' </summary>
        Private _StrikePrice As Long
        Private _BuyValue As Long
        Private _SellValue As Long
        Private _Rate As Long
        Private _BuyAvgRate As Long
        Private _SellAvgRate As Long
        Private _LastRate As Long
        Private _SPANMgn As Long
        Private _ExpMgn As Long
        Private _SpotPrice As Long
        Private _BODValue As Long
        Private _NetValue As Long
        Public Booked As Long

        Public M2M As Long
        Public BookedM2M As Long

        Public Property BranchCode() As String
            Get
                Return mdlCommon.Byte2String(_BranchCode)
            End Get
            Set(ByVal Value As String)
                _BranchCode = Encoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        Public Property Exchange() As String
            Get
                Return mdlCommon.Byte2String(_Exchange)
            End Get
            Set(ByVal Value As String)
                _Exchange = Encoding.ASCII.GetBytes(Value.PadRight(3 + 1).Remove(3))
            End Set
        End Property

        Public Property NSEScripCode() As String
            Get
                Return mdlCommon.Byte2String(_NSEScripCode)
            End Get
            Set(ByVal Value As String)
                _NSEScripCode = Encoding.ASCII.GetBytes(Value.PadRight(15 + 1).Remove(15))
            End Set
        End Property

        Public Property BSEScripCode() As String
            Get
                Return mdlCommon.Byte2String(_BSEScripCode)
            End Get
            Set(ByVal Value As String)
                _BSEScripCode = Encoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        Public Property ScripName() As String
            Get
                Return mdlCommon.Byte2String(_ScripName)
            End Get
            Set(ByVal Value As String)
                _ScripName = Encoding.ASCII.GetBytes(Value.PadRight(20 + 1).Remove(20))
            End Set
        End Property

        Public Property SymbolSeries() As String
            Get
                Return mdlCommon.Byte2String(_SymbolSeries)
            End Get
            Set(ByVal Value As String)
                _SymbolSeries = Encoding.ASCII.GetBytes(Value.PadRight(30 + 1).Remove(30))
            End Set
        End Property

        Public Property ProductCode() As String
            Get
                Return mdlCommon.Byte2String(_ProductCOde).Trim
            End Get
            Set(ByVal Value As String)
                _ProductCOde = Encoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        ''' <summary>
        ''' The property is typed Double, but the getter passes the quotient through CSng, so the
        ''' result carries only Single precision. For example, 1234567 stored reads back as about
        ''' 123.4567, with rounding noise past roughly seven significant digits. The setter
        ''' multiplies by 10000 and rounds to Long.
        ''' </summary>
        Public Property Rate() As Double
            Get
                Return CSng(_Rate / 10000.0)
            End Get
            Set(ByVal Value As Double)
                _Rate = Value * 10000.0
            End Set
        End Property

        Public Property BuyAvgRate() As Double
            Get
                Return CSng(_BuyAvgRate / 10000.0)
            End Get
            Set(ByVal Value As Double)
                _BuyAvgRate = Value * 10000.0
            End Set
        End Property

        Public Property SellAvgRate() As Double
            Get
                Return CSng(_SellAvgRate / 10000.0)
            End Get
            Set(ByVal Value As Double)
                _SellAvgRate = Value * 10000.0
            End Set
        End Property

        Public Property LastRate() As Double
            Get
                Return CSng(_LastRate / 10000.0)
            End Get
            Set(ByVal Value As Double)
                _LastRate = Value * 10000.0
            End Set
        End Property

        ''' <summary>
        ''' This property and those for ExpMgn, StrikePrice, SpotPrice, BODValue, BuyValue,
        ''' SellValue and NetValue use two implied decimals. Setting 1500.25 stores 150025; reading
        ''' divides by 100.0 and narrows to Single.
        ''' </summary>
        Public Property SPANMgn() As Single
            Get
                Return _SPANMgn / 100.0
            End Get
            Set(ByVal Value As Single)
                _SPANMgn = Value * 100
            End Set
        End Property

        Public Property ExpMgn() As Single
            Get
                Return _ExpMgn / 100.0
            End Get
            Set(ByVal Value As Single)
                _ExpMgn = Value * 100
            End Set
        End Property

        Public Property ClientCode() As String
            Get
                Return mdlCommon.Byte2String(_ClientCode)
            End Get
            Set(ByVal Value As String)
                _ClientCode = Encoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        ''' <summary>
        ''' With the 100 scale, a strike of 75.25 is stored as 7525 here but as 752500 in
        ''' stDealerIDRespData.
        ''' </summary>
        Public Property StrikePrice() As Single
            Get
                Return _StrikePrice / 100.0
            End Get
            Set(ByVal Value As Single)
                _StrikePrice = (Value * 100)
            End Set
        End Property
        Public Property OptType() As String
            Get
                Return mdlCommon.Byte2String(_OptType)
            End Get
            Set(ByVal Value As String)
                _OptType = Encoding.ASCII.GetBytes(Value.PadRight(3 + 1).Remove(3))
            End Set
        End Property
        Public Property Category() As String
            Get
                Return mdlCommon.Byte2String(_Category)
            End Get
            Set(ByVal Value As String)
                _Category = Encoding.ASCII.GetBytes(Value.PadRight(4 + 1).Remove(4))
            End Set
        End Property
        Public Property SpotPrice() As Single
            Get
                Return _SpotPrice / 100.0
            End Get
            Set(ByVal Value As Single)
                _SpotPrice = Value * 100
            End Set
        End Property

        Public Property BODValue() As Single
            Get
                Return _BODValue / 100.0
            End Get
            Set(ByVal Value As Single)
                _BODValue = Value * 100
            End Set
        End Property

        Public Property BuyValue() As Single
            Get
                Return _BuyValue / 100.0
            End Get
            Set(ByVal Value As Single)
                _BuyValue = Value * 100
            End Set
        End Property

        Public Property SellValue() As Single
            Get
                Return _SellValue / 100.0
            End Get
            Set(ByVal Value As Single)
                _SellValue = Value * 100
            End Set
        End Property
        Public Property NetValue() As Single
            Get
                Return _NetValue / 100.0
            End Get
            Set(ByVal Value As Single)
                _NetValue = Value * 100
            End Set
        End Property

        Private _LiqValue As Long
        ''' <summary>
        ''' LiqValue uses the 10000 scale and the same CSng narrowing as Rate. Its backing field is
        ''' the last field of the layout.
        ''' </summary>
        Public Property LiqValue() As Double
            Get
                Return CSng(_LiqValue / 10000.0)
            End Get
            Set(ByVal Value As Double)
                _LiqValue = (Value * 10000.0)
            End Set
        End Property

    End Structure

#End Region

#Region " Currency M2M Summary "
    ''' <summary>
    ''' Five text arrays totalling 120 bytes are followed by twenty-six Long fields (208 bytes), for
    ''' 328 bytes. None of the Longs has a scaling property, so any implied decimals are left to the
    ''' code that reads them.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stCUM2MSummary
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _BranchID() As Byte
        Public Property BranchID() As String
            Get
                Return mdlCommon.Byte2String(_BranchID)
            End Get
            Set(ByVal Value As String)
                _BranchID = Encoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> _
        Private _BranchName() As Byte
        Public Property BranchName() As String
            Get
                Return mdlCommon.Byte2String(_BranchName)
            End Get
            Set(ByVal Value As String)
                _BranchName = Encoding.ASCII.GetBytes(Value.PadRight(40 + 1).Remove(40))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ClientCode() As Byte
        Public Property ClientCode() As String
            Get
                Return mdlCommon.Byte2String(_ClientCode)
            End Get
            Set(ByVal Value As String)
                _ClientCode = Encoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private _ClientName() As Byte
        Public Property ClientName() As String
            Get
                Return mdlCommon.Byte2String(_ClientName)
            End Get
            Set(ByVal Value As String)
                _ClientName = Encoding.ASCII.GetBytes(Value.PadRight(50 + 1).Remove(50))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _CustCode() As Byte
        Public Property CustCode() As String
            Get
                Return mdlCommon.Byte2String(_CustCode)
            End Get
            Set(ByVal Value As String)
                _CustCode = Encoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        ''' <summary>
        ''' Raw 64-bit integers passed through without conversion. Their order fixes their offsets
        ''' from byte 120 onward.
        ''' </summary>
        Public CULedBal As Long
        'Currency Ledger Balance
        Public CurrencyM2M As Long
        Public OptBuyPrem As Long
        Public OptSellPrem As Long
        Public OptBSPrem As Long
        Public DayObligation As Long
        Public OptM2M As Long
        Public InitSPANMgn As Long
        Public InitExpMgn As Long
        Public InitTotMgn As Long
        Public TodaysSPANMgn As Long
        Public TodaysExpMgn As Long
        Public TodaysTotMgn As Long
        Public IncDecMargin As Long
        Public IncDecExpMargin As Long
        Public IncDecTotMargin As Long
        Public NetObligation As Long
        Public OptLiqValue As Long
        Public Collateral As Long
        Public M2MPerc As Long
        Public MgnPerc As Long
        Public TDayBal As Long
        Public Unclearchq As Long
        Public Total As Long
        Public Shortfall As Long
        Public CollAHC As Long
    End Structure

#End Region

#Region " Currency M2M Data (Margin & M2M Sell Command Handler) "
    ''' <summary>
    ''' Three text arrays (10 + 10 + 50) take 70 bytes, then nine Long fields take 72, giving 142
    ''' bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stCurrencyM2MData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _BranchID() As Byte
        Public Property BranchID() As String
            Get
                Return mdlCommon.Byte2String(_BranchID)
            End Get
            Set(ByVal Value As String)
                _BranchID = Encoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ClientCode() As Byte
        Public Property ClientCode() As String
            Get
                Return mdlCommon.Byte2String(_ClientCode)
            End Get
            Set(ByVal Value As String)
                _ClientCode = Encoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private _ClientName() As Byte
        Public Property ClientName() As String
            Get
                Return mdlCommon.Byte2String(_ClientName)
            End Get
            Set(ByVal Value As String)
                _ClientName = Encoding.ASCII.GetBytes(Value.PadRight(50 + 1).Remove(50))
            End Set
        End Property

        Public Deposit As Long
        Public TotalM2M As Long
        Public M2MPerC As Long
        Public TotalMargin As Long
        Public MarginPerc As Long
        Public ChequeRecd As Long
        Public NetFund As Long
        Public EqNetFundMgn As Long
        Public ComNetFund As Long
    End Structure
#End Region

#Region " Currency Latest SPAN Data "
    ''' <summary>
    ''' ScripName (15) and Exchange (5) take 20 bytes, then eight Long fields, for 84 bytes.
    ''' LotSize, the margin figures and Expiry are raw integers with no scaling here.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stCURRENCYLATESTSPANData

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> _
        Private _ScripName() As Byte
        Public Property ScripName() As String
            Get
                ' Only ScripName trims its decoded text, using String.Trim, which also removes
                ' other whitespace. Exchange returns the Byte2String result unchanged.
                Return mdlCommon.Byte2String(_ScripName).Trim
            End Get
            Set(ByVal Value As String)
                _ScripName = Encoding.ASCII.GetBytes(Value.PadRight(15 + 1).Remove(15))
            End Set
        End Property


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> _
        Private _Exchange() As Byte
        Public Property Exchange() As String
            Get
                Return mdlCommon.Byte2String(_Exchange)
            End Get
            Set(ByVal Value As String)
                _Exchange = Encoding.ASCII.GetBytes(Value.PadRight(5 + 1).Remove(5))
            End Set
        End Property

        Public LotSize As Long
        Public SPANMgnPerc As Long
        Public SPANMgnByShare As Long
        Public SPANMgnByLot As Long
        Public MarketMovment As Long
        Public TenderMgn As Long
        Public DeliveryMgn As Long
        Public Expiry As Long


    End Structure

#End Region

#Region " NSE MCX Combined Position "
    ''' <summary>
    ''' Five text arrays take 190 bytes (20 + 10 + 10 + 50 + 100), then twenty-five Long fields take
    ''' 200, giving 390 bytes with no padding, since 190 is even.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stNSEMCX

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
        Private _BranchName() As Byte
        Public Property BranchName() As String
            Get
                Return mdlCommon.Byte2String(_BranchName)
            End Get
            Set(ByVal Value As String)
                _BranchName = Encoding.ASCII.GetBytes(Value.PadRight(20 + 1).Remove(20))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _BranchID() As Byte
        Public Property BranchID() As String
            Get
                Return mdlCommon.Byte2String(_BranchID)
            End Get
            Set(ByVal Value As String)
                _BranchID = Encoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ClientCode() As Byte
        Public Property ClientCode() As String
            Get
                Return mdlCommon.Byte2String(_ClientCode)
            End Get
            Set(ByVal Value As String)
                _ClientCode = Encoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private _ClientName() As Byte
        Public Property ClientName() As String
            Get
                Return mdlCommon.Byte2String(_ClientName)
            End Get
            Set(ByVal Value As String)
                _ClientName = Encoding.ASCII.GetBytes(Value.PadRight(50 + 1).Remove(50))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> _
        Private _Remarks() As Byte
        Public Property Remarks() As String
            Get
                Return mdlCommon.Byte2String(_Remarks)
            End Get
            Set(ByVal Value As String)
                _Remarks = Encoding.ASCII.GetBytes(Value.PadRight(100 + 1).Remove(100))
            End Set
        End Property



        ''' <summary>
        ''' Each of these is a raw 64-bit integer with no scaling property. Inserting, removing or
        ''' reordering any of them shifts every later offset.
        ''' </summary>
        Public MCXSXDrCr As Long
        Public BSESXDrCr As Long
        Public NSESXDrCr As Long
        Public FinalDrCr As Long
        Public Unclear As Long
        Public CollateralValue As Long
        Public CollateralValueAHC As Long
        Public CollValAHCExch As Long
        Public SPANMGN As Long
        Public ExpMGN As Long
        Public TotMGN As Long
        Public OptionBSPremium As Long
        Public OptionLiqValue As Long
        Public CombinedM2M As Long
        Public NetFundAvailable As Long
        Public MgnShortFall As Long
        Public M2M As Long
        Public MarginPerc As Long
        Public ExpNoofTimes As Long
        Public FOTOTMGN As Long
        Public NetPremium As Long
        Public TLedger As Long
        Public EPIStock As Long
        Public IncDecMgn As Long
        Public Total As Long

    End Structure
#End Region

#End Region

End Module
