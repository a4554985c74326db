' Defines fixed-layout structures that are marshaled to and from byte blocks. They cover three
' response envelopes (a record count, a fixed array of rows, a send-complete flag byte and a
' packet count) and the row types inside them, plus request, filter, index, message and what's-new
' records. Each text field is a private byte array of a declared length behind a String property.
' The setter pads with spaces and cuts to exactly that length before ASCII-encoding, so the bytes
' match the SizeConst; getters convert back through Byte2String, and some then trim. Fields are
' laid out in declaration order, so reordering or resizing any field shifts every offset after it.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Partial Public Module mdlStructures

    Partial Public Structure stCONCashSummaryData
        Public Property Remarks() As String
            Get
                ' Converts the stored bytes back through Byte2String without trimming, so the
                ' padding spaces the setter wrote reach the caller unless Byte2String removes
                ' them.
                Return Byte2String(_Remarks)
            End Get
            Set(ByVal Value As String)
                ' PadRight(11) guarantees at least 11 characters and Remove(10) cuts back to
                ' exactly 10. So "AB" becomes "AB" plus eight spaces, and a 13-character value
                ' keeps its first 10. The ASCII encoder stores any non-ASCII character as "?". A
                ' Nothing value throws NullReferenceException before anything is stored.
                _Remarks = System.Text.Encoding.ASCII.GetBytes((Value.PadRight(11)).Remove(10))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Response envelope for up to 50 margin rows. With sequential layout and Pack:=2, Recs sits at
    ''' offset 0 and Data at 2, spanning 50 × 418 bytes. The _SendComp byte is at 20902, and
    ''' Pktcount is aligned to 20904, giving 20908 bytes in all.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure stElmeVexMarginDtResponse
        ''' <summary>
        ''' Recs is a separate count; Data is marshaled at its full declared length whatever Recs
        ''' holds.
        ''' </summary>
        Public Recs As Short
        ''' <summary>
        ''' SizeConst takes cNoOfRecs, so changing that constant resizes the envelope. In a new
        ''' instance Data is Nothing and must be allocated before any entry can be set.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)>
        Public Data() As stElmeVexMarginData
        ''' <summary>
        ''' One raw byte in the layout, followed by one padding byte so that Pktcount starts on a
        ''' 2-byte boundary.
        ''' </summary>
        Private _SendComp As Byte
        ''' <summary>
        ''' Const members take no space in the marshaled layout; this value only sizes Data through
        ''' SizeConst.
        ''' </summary>
        Public Const cNoOfRecs As Short = 50
        <MarshalAs(UnmanagedType.I4)>
        Public Pktcount As Int32
        ''' <summary>
        ''' Reads True only when the byte is exactly 1, so any other nonzero value received reads as
        ''' False. Writing stores 1 or 0.
        ''' </summary>
        Public Property SendComp() As Boolean
            Get
                Return (Me._SendComp = 1)
            End Get
            Set(ByVal Value As Boolean)
                If (Value = True) Then
                    Me._SendComp = 1
                Else
                    Me._SendComp = 0
                End If
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' One margin row of 418 bytes. It holds 257 bytes of fixed ASCII text, then one padding byte
    ''' so the first Int64 starts at offset 258, then twenty Int64 values.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure stElmeVexMarginData
        ''' <summary>
        ''' Each text field's SizeConst must equal the length its property setter produces, here 10
        ''' for ClientCode; a mismatch changes the row size.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private _ClientName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _BranchCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
        Private _MainBrCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _FamilyCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> _
        Private _FamilyName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
        Private _Introducer() As Byte
        ''' <summary>
        ''' A one-byte array, so Cat holds a single character.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Private _Cat() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
        Private _HandledBy() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _GroupID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Private _T2T() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
        Private _Remarks1() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
        Private _Remarks2() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
        Private _Remarks3() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
        Private _Remarks4() As Byte
        ''' <summary>
        ''' These Int64 fields are public and stored as they arrive, with no scaling property in
        ''' this structure, unlike the hundredths fields of VelveFenPhodoFileData.
        ''' </summary>
        <MarshalAs(UnmanagedType.I8)>
        Public CurrentBalance As Int64
        <MarshalAs(UnmanagedType.I8)>
        Public SpanMargin As Int64
        <MarshalAs(UnmanagedType.I8)>
        Public NetDr As Int64
        <MarshalAs(UnmanagedType.I8)>
        Public T4 As Int64
        <MarshalAs(UnmanagedType.I8)>
        Public T5 As Int64
        <MarshalAs(UnmanagedType.I8)>
        Public T7 As Int64
        <MarshalAs(UnmanagedType.I8)>
        Public T15 As Int64
        <MarshalAs(UnmanagedType.I8)>
        Public T30 As Int64
        <MarshalAs(UnmanagedType.I8)>
        Public ActHold As Int64
        <MarshalAs(UnmanagedType.I8)>
        Public POAHold As Int64
        <MarshalAs(UnmanagedType.I8)>
        Public TotalStock As Int64
        <MarshalAs(UnmanagedType.I8)>
        Public TotalStockAHC As Int64
        <MarshalAs(UnmanagedType.I8)>
        Public StockPercAHC As Int64
        <MarshalAs(UnmanagedType.I8)>
        Public StockPerc As Int64
        <MarshalAs(UnmanagedType.I8)>
        Public TZStockValue As Int64
        <MarshalAs(UnmanagedType.I8)>
        Public XtoZStock As Int64
        <MarshalAs(UnmanagedType.I8)>
        Public XtoZPerStock As Int64
        <MarshalAs(UnmanagedType.I8)>
        Public NakedDebit As Int64
        <MarshalAs(UnmanagedType.I8)>
        Public PctStock As Int64
        <MarshalAs(UnmanagedType.I8)>
        Public Total As Int64
        Public Property Cat() As String
            Get
                Return Byte2String(_Cat)
            End Get
            Set(ByVal Value As String)
                ' PadRight(2).Remove(1) keeps one character: an empty string becomes a single
                ' space, and "XY" becomes "X".
                _Cat = System.Text.Encoding.ASCII.GetBytes((Value.PadRight(2)).Remove(1))
            End Set
        End Property
        Public Property ClientCode() As String
            Get
                Return Byte2String(Me._ClientCode)
            End Get
            Set(ByVal Value As String)
                Me._ClientCode = System.Text.Encoding.ASCII.GetBytes((Value.PadRight(11)).Remove(10))
            End Set
        End Property
        Public Property ClientName() As String
            Get
                Return Byte2String(Me._ClientName)
            End Get
            Set(ByVal Value As String)
                ' Keeps 50 characters, matching SizeConst 50; a longer name is cut without
                ' warning.
                Me._ClientName = System.Text.Encoding.ASCII.GetBytes((Value.PadRight(51)).Remove(50))
            End Set
        End Property
        Public Property BranchCode() As String
            Get
                Return Byte2String(Me._BranchCode)
            End Get
            Set(ByVal Value As String)
                Me._BranchCode = System.Text.Encoding.ASCII.GetBytes((Value.PadRight(11)).Remove(10))
            End Set
        End Property
        Public Property MainBrCode() As String
            Get
                Return Byte2String(Me._MainBrCode)
            End Get
            Set(ByVal Value As String)
                Me._MainBrCode = System.Text.Encoding.ASCII.GetBytes((Value.PadRight(11)).Remove(10))
            End Set
        End Property
        Public Property FamilyCode() As String
            Get
                Return Byte2String(Me._FamilyCode)
            End Get
            Set(ByVal Value As String)
                Me._FamilyCode = System.Text.Encoding.ASCII.GetBytes((Value.PadRight(11)).Remove(10))
            End Set
        End Property
        Public Property FamilyName() As String
            Get
                Return Byte2String(Me._FamilyName)
            End Get
            Set(ByVal Value As String)
                ' FamilyName is the one 15-character field here, so its pad-and-cut numbers are 16
                ' and 15, not 11 and 10.
                Me._FamilyName = System.Text.Encoding.ASCII.GetBytes((Value.PadRight(16)).Remove(15))
            End Set
        End Property
        Public Property Introducer() As String
            Get
                Return Byte2String(Me._Introducer)
            End Get
            Set(ByVal Value As String)
                ' Keeps 30 characters, matching the 30-byte _Introducer array.
                Me._Introducer = System.Text.Encoding.ASCII.GetBytes((Value.PadRight(31)).Remove(30))
            End Set
        End Property
        Public Property HandledBy() As String
            Get
                Return Byte2String(Me._HandledBy)
            End Get
            Set(ByVal Value As String)
                Me._HandledBy = System.Text.Encoding.ASCII.GetBytes((Value.PadRight(31)).Remove(30))
            End Set
        End Property
        Public Property GroupID() As String
            Get
                Return Byte2String(Me._GroupID)
            End Get
            Set(ByVal Value As String)
                Me._GroupID = System.Text.Encoding.ASCII.GetBytes((Value.PadRight(11)).Remove(10))
            End Set
        End Property
        Public Property T2T() As String
            Get
                Return Byte2String(Me._T2T)
            End Get
            Set(ByVal Value As String)
                Me._T2T = System.Text.Encoding.ASCII.GetBytes((Value.PadRight(2)).Remove(1))
            End Set
        End Property
        Public Property Remarks1() As String
            Get
                Return Byte2String(Me._Remarks1)
            End Get
            Set(ByVal Value As String)
                ' The four remark fields use the same pad-then-cut rule at 20 characters, matching
                ' their SizeConst of 20.
                Me._Remarks1 = System.Text.Encoding.ASCII.GetBytes(Value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property Remarks2() As String
            Get
                Return Byte2String(Me._Remarks2)
            End Get
            Set(ByVal Value As String)
                Me._Remarks2 = System.Text.Encoding.ASCII.GetBytes(Value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property Remarks3() As String
            Get
                Return Byte2String(Me._Remarks3)
            End Get
            Set(ByVal Value As String)
                Me._Remarks3 = System.Text.Encoding.ASCII.GetBytes(Value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property Remarks4() As String
            Get
                Return Byte2String(Me._Remarks4)
            End Get
            Set(ByVal Value As String)
                Me._Remarks4 = System.Text.Encoding.ASCII.GetBytes(Value.PadRight(21).Remove(20))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Pktcount is at 0, Recs at 4, and Data at 6, holding 50 rows of 50 bytes that end at 2506,
    ''' where SendComplete begins. The two enum fields and _SendComp follow, and their offsets
    ''' depend on the enums' underlying types.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure MiretorClientDetRepMaalPhodo
        Public Const cNoOfRecs As Short = 50
        ''' <summary>
        ''' Pktcount leads here but trails in stElmeVexMarginDtResponse, so the two envelopes
        ''' cannot be read with each other's layout.
        ''' </summary>
        <MarshalAs(UnmanagedType.I4)>
        Public Pktcount As Int32
        <MarshalAs(UnmanagedType.I2)>
        Public Recs As Short
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)>
        Public Data() As MiretorClientDetRepMaalPhodoData
        ''' <summary>
        ''' SendComplete is a separate raw byte. The SendComp property reads and writes only
        ''' _SendComp, so setting one leaves the other unchanged.
        ''' </summary>
        <MarshalAs(UnmanagedType.I1)>
        Public SendComplete As Byte
        ''' <summary>
        ''' Enum fields marshal as their underlying integer type, so changing the underlying type of
        ''' eMaalPhodoType1 or eSegment1 moves _SendComp.
        ''' </summary>
        Public MaalPhodoType As eMaalPhodoType1
        Public Segment As eSegment1
        Private _SendComp As Byte
        Public Property SendComp() As Boolean
            Get
                Return (Me._SendComp = 1)
            End Get
            Set(ByVal Value As Boolean)
                If (Value = True) Then
                    Me._SendComp = 1
                Else
                    Me._SendComp = 0
                End If
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' A 50-byte row of 10 bytes of client code and 40 bytes of branch name. It has no numeric
    ''' fields, so Pack:=2 adds no padding.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure MiretorClientDetRepMaalPhodoData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> _
        Private _BranchName() As Byte
        Public Property ClientCode() As String
            Get
                Return Byte2String(Me._ClientCode)
            End Get
            Set(ByVal Value As String)
                Me._ClientCode = System.Text.Encoding.ASCII.GetBytes((Value.PadRight(11)).Remove(10))
            End Set
        End Property
        Public Property BranchName() As String
            Get
                ' This getter trims its result, unlike the getters of stElmeVexMarginData.
                Return Byte2String(Me._BranchName).Trim
            End Get
            Set(ByVal Value As String)
                ' Keeps 40 characters, matching SizeConst 40.
                Me._BranchName = System.Text.Encoding.ASCII.GetBytes((Value.PadRight(41)).Remove(40))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Mixed numeric and text record. Under Pack:=2 each Int64 follows a Short or Int32 with no
    ''' gap: _NetPosition at 2, _LastRate at 10, _Mgn at 18, MktLot at 26, _FutRate at 30, Priority
    ''' at 38, DataDt at 40, _LedBal at 48. The text fields then start at 56.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure VelveFenPhodoFileData
        <MarshalAs(UnmanagedType.I2)>
        Public iIdentifier As Short
        ''' <summary>
        ''' _NetPosition, _LastRate, _Mgn, _FutRate and _LedBal hold hundredths. They are public, so
        ''' writing them directly skips the ×100 done by the Single properties below.
        ''' </summary>
        <MarshalAs(UnmanagedType.I8)>
        Public _NetPosition As Int64
        <MarshalAs(UnmanagedType.I8)>
        Public _LastRate As Int64
        <MarshalAs(UnmanagedType.I8)>
        Public _Mgn As Int64
        <MarshalAs(UnmanagedType.I4)>
        Public MktLot As Int32
        <MarshalAs(UnmanagedType.I8)>
        Public _FutRate As Int64
        <MarshalAs(UnmanagedType.I2)>
        Public Priority As Short
        <MarshalAs(UnmanagedType.I8)>
        Public DataDt As Int64
        <MarshalAs(UnmanagedType.I8)>
        Public _LedBal As Int64
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
        Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
        Private _EachLot() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Private _Status() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
        Private _ScripCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)>
        Private _NSEScripCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
        Private _SymbolSeries() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
        Private _Series() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
        Private _NewSeries() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
        Private _InstrumentType() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
        Private _StrikePrice() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Private _AZCat() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
        Private _CatCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
        Private _GroupID() As Byte

        Public Property ClientCode() As String
            Get
                ' This getter trims, unlike stElmeVexMarginData.ClientCode, so the same stored
                ' code can read back differently from the two records.
                Return Byte2String(Me._ClientCode).Trim
            End Get
            Set(ByVal Value As String)
                Me._ClientCode = System.Text.Encoding.ASCII.GetBytes((Value.PadRight(11)).Remove(10))
            End Set
        End Property

        Public Property EachLot() As String
            Get
                Return Byte2String(Me._EachLot)
            End Get
            Set(ByVal Value As String)
                ' Four characters, so "12345" is stored as "1234" and "7" as "7" plus three
                ' spaces.
                Me._EachLot = System.Text.Encoding.ASCII.GetBytes((Value.PadRight(5)).Remove(4))
            End Set
        End Property

        ''' <summary>
        ''' Although declared among the properties, this field is laid out by declaration order,
        ''' after _GroupID, at offsets 185 to 194. The structure then totals 196 bytes, 195 rounded
        ''' up to the 2-byte pack.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
        Private _Participant() As Byte
        Public Property Participant() As String
            Get
                Return Byte2String(Me._Participant).Trim
            End Get
            Set(ByVal Value As String)
                Me._Participant = System.Text.Encoding.ASCII.GetBytes((Value.PadRight(11)).Remove(10))
            End Set
        End Property

        Public Property Status() As String
            Get
                Return Byte2String(Me._Status).Trim
            End Get
            Set(ByVal Value As String)
                ' Two characters only; a longer status keeps its first two.
                Me._Status = System.Text.Encoding.ASCII.GetBytes((Value.PadRight(3)).Remove(2))
            End Set
        End Property

        Public Property ScripCode() As String
            Get
                Return Byte2String(Me._ScripCode).Trim
            End Get
            Set(ByVal Value As String)
                Me._ScripCode = System.Text.Encoding.ASCII.GetBytes((Value.PadRight(11)).Remove(10))
            End Set
        End Property

        Public Property NSEScripCode() As String
            Get
                Return Byte2String(Me._NSEScripCode).Trim
            End Get
            Set(ByVal Value As String)
                ' NSEScripCode keeps 15 characters and SymbolSeries 50, matching their SizeConst
                ' values; the setter numbers and the attribute must change together.
                Me._NSEScripCode = System.Text.Encoding.ASCII.GetBytes((Value.PadRight(16)).Remove(15))
            End Set
        End Property
        Public Property SymbolSeries() As String
            Get
                Return Byte2String(Me._SymbolSeries).Trim
            End Get
            Set(ByVal Value As String)
                Me._SymbolSeries = System.Text.Encoding.ASCII.GetBytes((Value.PadRight(51)).Remove(50))
            End Set
        End Property
        Public Property Series() As String
            Get
                Return Byte2String(Me._Series).Trim
            End Get
            Set(ByVal Value As String)
                Me._Series = System.Text.Encoding.ASCII.GetBytes((Value.PadRight(5)).Remove(4))
            End Set
        End Property
        Public Property NewSeries() As String
            Get
                Return Byte2String(Me._NewSeries).Trim
            End Get
            Set(ByVal Value As String)
                Me._NewSeries = System.Text.Encoding.ASCII.GetBytes((Value.PadRight(5)).Remove(4))
            End Set
        End Property
        Public Property InstrumentType() As String
            Get
                Return Byte2String(Me._InstrumentType).Trim
            End Get
            Set(ByVal Value As String)
                ' Six characters, matching the 6-byte _InstrumentType array.
                Me._InstrumentType = System.Text.Encoding.ASCII.GetBytes((Value.PadRight(7)).Remove(6))
            End Set
        End Property
        Public Property StrikePrice() As String
            Get
                Return Byte2String(Me._StrikePrice).Trim
            End Get
            Set(ByVal Value As String)
                Me._StrikePrice = System.Text.Encoding.ASCII.GetBytes((Value.PadRight(11)).Remove(10))
            End Set
        End Property
        Public Property AZCat() As String
            Get
                Return Byte2String(Me._AZCat).Trim
            End Get
            Set(ByVal Value As String)
                Me._AZCat = System.Text.Encoding.ASCII.GetBytes((Value.PadRight(2)).Remove(1))
            End Set
        End Property
        Public Property CatCode() As String
            Get
                Return Byte2String(Me._CatCode).Trim
            End Get
            Set(ByVal Value As String)
                Me._CatCode = System.Text.Encoding.ASCII.GetBytes((Value.PadRight(4)).Remove(3))
            End Set
        End Property
        Public Property GroupID() As String
            Get
                Return Byte2String(Me._GroupID).Trim
            End Get
            Set(ByVal Value As String)
                Me._GroupID = System.Text.Encoding.ASCII.GetBytes((Value.PadRight(11)).Remove(10))
            End Set
        End Property

        ''' <summary>
        ''' Stored as an Int64 count of hundredths. Setting 12.34 stores CLng(1234.0) = 1234, and
        ''' reading divides by 100 as Double, then narrows to Single, which compiles because Option
        ''' Strict is Off.
        ''' </summary>
        Public Property LedBal() As Single
            Get
                Return Me._LedBal / 100
            End Get
            Set(ByVal Value As Single)
                ' CLng rounds to the nearest integer with ties to even, so 0.125 × 100 = 12.5
                ' stores 12. A value whose hundredths exceed the Int64 range throws
                ' OverflowException.
                Me._LedBal = CLng(Value * 100)
            End Set
        End Property

        ''' <summary>
        ''' Single carries about seven significant digits, so large positions lose their low digits
        ''' both on the way in and on the way out.
        ''' </summary>
        Public Property NetPosition() As Single
            Get
                Return Me._NetPosition / 100
            End Get
            Set(ByVal Value As Single)
                Me._NetPosition = CLng(Value * 100)
            End Set
        End Property

        Public Property LastRate() As Single
            Get
                Return Me._LastRate / 100
            End Get
            Set(ByVal Value As Single)
                Me._LastRate = CLng(Value * 100)
            End Set
        End Property

        Public Property Mgn() As Single
            Get
                Return Me._Mgn / 100
            End Get
            Set(ByVal Value As Single)
                Me._Mgn = CLng(Value * 100)
            End Set
        End Property

        ''' <summary>
        ''' Same hundredths convention as LedBal, with the same rounding and precision limits.
        ''' </summary>
        Public Property FutRate() As Single
            Get
                Return Me._FutRate / 100
            End Get
            Set(ByVal Value As Single)
                Me._FutRate = CLng(Value * 100)
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Pktcount comes first here, as in MiretorClientDetRepMaalPhodo. Recs is at 4 and Data at 6,
    ''' holding 200 rows of 216 bytes. _SendComp is at 43206, and one padding byte brings the total
    ''' to 43208.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure stKNARMSSnapShotResponse
        ''' <summary>
        ''' 200 slots, four times the 50 of the margin envelopes; the marshaled size scales directly
        ''' with this constant.
        ''' </summary>
        Public Const cNoOfRecs As Short = 200
        <MarshalAs(UnmanagedType.I4)>
        Public Pktcount As Int32
        <MarshalAs(UnmanagedType.I2)>
        Public Recs As Short
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)>
        Public Data() As stRMSSnapShot
        Private _SendComp As Byte
        Public Property SendComp() As Boolean
            Get
                Return (Me._SendComp = 1)
            End Get
            Set(ByVal Value As Boolean)
                If (Value = True) Then
                    Me._SendComp = 1
                Else
                    Me._SendComp = 0
                End If
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' 80 bytes of text, which is already 2-byte aligned, then seventeen Int64 values, for 216
    ''' bytes per row.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure stRMSSnapShot
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private _ClientName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _BranchID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _Category() As Byte
        <MarshalAs(UnmanagedType.I8)>
        Public BODLiqValue As Int64
        <MarshalAs(UnmanagedType.I8)>
        Public LTPLiqValue As Int64
        <MarshalAs(UnmanagedType.I8)>
        Public LiqValPerc As Int64
        <MarshalAs(UnmanagedType.I8)>
        Public ChangeInLiqVal As Int64
        <MarshalAs(UnmanagedType.I8)>
        Public LTPLiqValxtrem As Int64
        <MarshalAs(UnmanagedType.I8)>
        Public SpanMgn As Int64
        <MarshalAs(UnmanagedType.I8)>
        Public ExpMgn As Int64
        <MarshalAs(UnmanagedType.I8)>
        Public TotalMgn As Int64
        <MarshalAs(UnmanagedType.I8)>
        Public LEDBAL As Int64
        <MarshalAs(UnmanagedType.I8)>
        Public NetDelv As Int64
        <MarshalAs(UnmanagedType.I8)>
        Public MTM As Int64
        <MarshalAs(UnmanagedType.I8)>
        Public TotMgnPerc As Int64
        <MarshalAs(UnmanagedType.I8)>
        Public OPTBSPrem As Int64
        <MarshalAs(UnmanagedType.I8)>
        Public AgriMgn As Int64
        <MarshalAs(UnmanagedType.I8)>
        Public NonAgriMgn As Int64
        <MarshalAs(UnmanagedType.I8)>
        Public OPTBODVal As Int64
        <MarshalAs(UnmanagedType.I8)>
        Public FundRecd As Int64
        Public Property ClientCode() As String
            Get
                ' These getters apply Trim, so the spaces padded in by the setters, and any
                ' leading whitespace, do not come back to the caller.
                Return Byte2String(Me._ClientCode).Trim
            End Get
            Set(ByVal Value As String)
                Me._ClientCode = System.Text.Encoding.ASCII.GetBytes((Value.PadRight(11)).Remove(10))
            End Set
        End Property
        Public Property ClientName() As String
            Get
                Return Byte2String(Me._ClientName).Trim
            End Get
            Set(ByVal Value As String)
                Me._ClientName = System.Text.Encoding.ASCII.GetBytes((Value.PadRight(51)).Remove(50))
            End Set
        End Property
        Public Property BranchID() As String
            Get
                Return Byte2String(Me._BranchID).Trim
            End Get
            Set(ByVal Value As String)
                Me._BranchID = System.Text.Encoding.ASCII.GetBytes((Value.PadRight(11)).Remove(10))
            End Set
        End Property

        Public Property Category() As String
            Get
                Return Byte2String(Me._Category).Trim
            End Get
            Set(ByVal Value As String)
                Me._Category = System.Text.Encoding.ASCII.GetBytes((Value.PadRight(11)).Remove(10))
            End Set
        End Property
    End Structure
    ''' <summary>
    ''' The 21-byte name is odd-sized, so Pack:=2 inserts one padding byte and IndexCode lands at
    ''' 22. The ten Int32 values fill 24 to 64, and MarketCapitalisation fills 64 to 72.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure PrevINDICES
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=21)>
        Private PIndexName() As Byte
        <MarshalAs(UnmanagedType.I2)>
        Public IndexCode As Short
        <MarshalAs(UnmanagedType.I4)>
        Public IndexValue As Int32
        <MarshalAs(UnmanagedType.I4)>
        Public HighIndexValue As Int32
        <MarshalAs(UnmanagedType.I4)>
        Public LowIndexValue As Int32
        <MarshalAs(UnmanagedType.I4)>
        Public OpeningIndex As Int32
        <MarshalAs(UnmanagedType.I4)>
        Public ClosingIndex As Int32
        <MarshalAs(UnmanagedType.I4)>
        Public PercentChange As Int32
        <MarshalAs(UnmanagedType.I4)>
        Public YearlyHigh As Int32
        <MarshalAs(UnmanagedType.I4)>
        Public YearlyLow As Int32
        <MarshalAs(UnmanagedType.I4)>
        Public NoOfUpmoves As Int32
        <MarshalAs(UnmanagedType.I4)>
        Public NoOfDownmoves As Int32
        <MarshalAs(UnmanagedType.I8)>
        Public MarketCapitalisation As Int64
        Public Property IndexName() As String
            Get
                ' In a default instance PIndexName is Nothing; this check returns an empty string
                ' instead of passing Nothing to Byte2String.
                If (IsNothing(PIndexName) = False) Then
                    Return Byte2String(PIndexName)
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                ' Reassigning the ByVal parameter changes only the local copy. Twenty-one
                ' characters are kept, matching SizeConst 21.
                value = value.PadRight(22).Remove(21)
                PIndexName = System.Text.Encoding.ASCII.GetBytes(value)
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Three 20-byte text fields run back to back for 60 bytes, then filter is an Int64 at offset
    ''' 60, for 68 bytes in all.
    ''' </summary>
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, Pack:=2)>
    Public Structure ClientReq
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=20)>
        Private _Loginid() As Byte
        Public Property Loginid() As String
            Get
                ' The Visual Basic Trim function returns an empty string for a Nothing argument
                ' instead of throwing.
                Return Trim(Byte2String(Me._Loginid))
            End Get
            Set(value As String)
                value = value.PadRight(21).Remove(20)
                Me._Loginid = System.Text.Encoding.ASCII.GetBytes(value)
            End Set
        End Property

        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=20)>
        Private _ScripName() As Byte
        Public Property ScripName() As String
            Get
                Return Trim(Byte2String(Me._ScripName))
            End Get
            Set(ByVal value As String)
                value = value.PadRight(21).Remove(20)
                Me._ScripName = System.Text.Encoding.ASCII.GetBytes(value)
            End Set
        End Property

        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=20)>
        Private _BranchName() As Byte
        Public Property BranchName() As String
            Get
                Return Trim(Byte2String(Me._BranchName))
            End Get
            Set(ByVal value As String)
                value = value.PadRight(21).Remove(20)
                Me._BranchName = System.Text.Encoding.ASCII.GetBytes(value)
            End Set
        End Property

        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.I8)>
        Public filter As Long
    End Structure

    ''' <summary>
    ''' Marked Serializable, so formatter-based serialization copies the private byte array along
    ''' with Time. Marshaled, the 100-byte name fills offsets 0 to 99 and Time sits at 100, for 108
    ''' bytes in all.
    ''' </summary>
    <Serializable()>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure GetAuoSaveTimeData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)>
        Private _ReportName() As Byte
        Public Property ReportName() As String
            Get
                Return Byte2String(_ReportName)
            End Get
            Set(ByVal Value As String)
                ' Report names longer than 100 characters are cut at 100.
                _ReportName = System.Text.Encoding.ASCII.GetBytes((Value.PadRight(101)).Remove(100))
            End Set
        End Property
        <MarshalAs(UnmanagedType.I8)>
        Public Time As Int64

    End Structure

    ''' <summary>
    ''' IsBOD is at 0, then text fields of 20, 10, 50, 8, 3 and 10 bytes end at 103. One padding
    ''' byte places Expiry at 104 and StrikePrice at 112, for 120 bytes in all.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure Allposnfilter
        <MarshalAs(UnmanagedType.I2)>
        Public IsBOD As Short

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        Private _Loginid() As Byte
        Public Property Loginid() As String
            Get
                Return Trim(Byte2String(Me._Loginid))
            End Get
            Set(value As String)
                value = value.PadRight(21).Remove(20)
                Me._Loginid = System.Text.Encoding.ASCII.GetBytes(value)
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
        Private FClientCode() As Byte
        Public Property clientcode() As String
            Get
                Return Byte2String(Me.FClientCode).Trim
            End Get
            Set(ByVal Value As String)
                Me.FClientCode = System.Text.Encoding.ASCII.GetBytes((Value.PadRight(11)).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
        Private FScripName() As Byte
        Public Property ScripName() As String
            Get
                Return Byte2String(Me.FScripName).Trim
            End Get
            Set(ByVal Value As String)
                Me.FScripName = System.Text.Encoding.ASCII.GetBytes((Value.PadRight(51)).Remove(50))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
        Private FSegment() As Byte
        Public Property Segement() As String
            Get
                Return Byte2String(Me.FSegment).Trim
            End Get
            Set(ByVal Value As String)
                ' Eight characters, matching the 8-byte FSegment array.
                Me.FSegment = System.Text.Encoding.ASCII.GetBytes((Value.PadRight(9)).Remove(8))
            End Set
        End Property

        ''' <summary>
        ''' The three-byte option type leaves the text block at an odd length, which forces the
        ''' padding byte before Expiry.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
        Private FOptionType() As Byte
        Public Property OptionType() As String
            Get
                Return Byte2String(Me.FOptionType).Trim
            End Get
            Set(ByVal Value As String)
                Me.FOptionType = System.Text.Encoding.ASCII.GetBytes((Value.PadRight(4)).Remove(3))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
        Private FMktIncDec() As Byte
        Public Property MktIncDec() As String
            Get
                Return Byte2String(Me.FMktIncDec).Trim
            End Get
            Set(ByVal Value As String)
                Me.FMktIncDec = System.Text.Encoding.ASCII.GetBytes((Value.PadRight(11)).Remove(10))
            End Set
        End Property

        ''' <summary>
        ''' Expiry and StrikePrice are raw Int64 values with no conversion property in this
        ''' structure.
        ''' </summary>
        <MarshalAs(UnmanagedType.I8)>
        Public Expiry As Int64

        <MarshalAs(UnmanagedType.I8)>
        Public StrikePrice As Int64
    End Structure

    ''' <summary>
    ''' Unlike the structures around it, this one has no StructLayout attribute, so it takes the
    ''' default sequential layout and default packing. Marshaled, MsgDT aligns to offset 8 after six
    ''' padding bytes, and the 1024-byte message starts at 16, for 1040 bytes in all.
    ''' </summary>
    Public Structure USERMSG
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.I2)>
        Public MsgType As Int16

        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.I8)>
        Public MsgDT As Int64

        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1024)>
        Private pCallMsg() As Byte

        Public Property CallMsg() As String
            Get
                Return Trim(Byte2String(pCallMsg))
            End Get
            Set(ByVal value As String)
                ' Keeps 1024 characters; a longer message is cut without warning.
                value = value.PadRight(1025).Remove(1024)
                pCallMsg = System.Text.Encoding.ASCII.GetBytes(value)
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' iUpdatedOn is at 0 and iSent at 4. Ten WhatsNewDetails of 1299 bytes each start at offset 6,
    ''' followed by 100 bytes of product name and 20 of version, for 13116 bytes in all.
    ''' </summary>
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, Pack:=2)>
    Public Structure WhatsNew
        Public Const cNoOfRecs As Short = 10

        <MarshalAs(UnmanagedType.U4)>
        Public iUpdatedOn As UInt32
        <MarshalAs(UnmanagedType.I2)>
        Public iSent As Short
        ''' <summary>
        ''' Declared before _ProductName, so the details block comes ahead of the product name and
        ''' version in the byte layout. It is Nothing until allocated to cNoOfRecs entries.
        ''' </summary>
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)>
        Public WhtsNewData() As WhatsNewDetails

        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=100)>
        Private _ProductName() As Byte
        Public Property ProductName() As String
            Get
                Return Byte2String(Me._ProductName).Trim
            End Get
            Set(value As String)
                Me._ProductName = System.Text.Encoding.ASCII.GetBytes((value.PadRight(101)).Remove(100))
            End Set
        End Property
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=20)>
        Private _Version() As Byte
        Public Property Version() As String
            Get
                Return Byte2String(Me._Version).Trim
            End Get
            Set(value As String)
                Me._Version = System.Text.Encoding.ASCII.GetBytes((value.PadRight(21)).Remove(20))
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' Only byte fields, 255 + 20 + 1024 = 1299 bytes with no padding; this odd size is repeated
    ''' ten times inside WhatsNew.
    ''' </summary>
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, Pack:=2)>
    Public Structure WhatsNewDetails
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=255)>
        Private _Details() As Byte
        ''' <summary>
        ''' Title reads and writes the 255-byte _Details field; no field is named after Title.
        ''' </summary>
        Public Property Title() As String
            Get
                Return Byte2String(Me._Details).Trim
            End Get
            Set(value As String)
                Me._Details = System.Text.Encoding.ASCII.GetBytes((value.PadRight(256)).Remove(255))
            End Set
        End Property
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=20)>
        Private _Feature() As Byte
        Public Property Feature() As String
            Get
                Return Byte2String(Me._Feature).Trim
            End Get
            Set(value As String)
                Me._Feature = System.Text.Encoding.ASCII.GetBytes((value.PadRight(21)).Remove(20))
            End Set
        End Property
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1024)>
        Private _Description() As Byte
        Public Property Description() As String
            Get
                Return Byte2String(Me._Description).Trim
            End Get
            Set(value As String)
                ' The 1024-byte description is the largest part of each 1299-byte row, and longer
                ' text is cut at 1024 characters.
                Me._Description = System.Text.Encoding.ASCII.GetBytes((value.PadRight(1025)).Remove(1024))
            End Set
        End Property
    End Structure

End Module
