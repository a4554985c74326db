' Defines structures laid out for marshaling to unmanaged memory. Sequential layout with 2-byte
' packing fixes each field's offset in declaration order, and every text value lives in a private
' byte array whose MarshalAs SizeConst sets its exact width. Public string properties convert in
' both directions: setters pad or cut the value to that width and encode it as ASCII, and getters
' pass the bytes through Byte2String, some of them also trimming spaces or removing NUL
' characters. Flags sit in Byte or Short fields behind Boolean properties, and two quantities are
' stored as integers counting hundredths.
Imports System.Runtime.InteropServices
Imports xHawkEyeStructures.Custom

Partial Public Module mdlStructures
    Partial Public Structure stClientPosnDataoffline
        ''' <summary>
        ''' The backing integer counts hundredths. The setter multiplies by 100 and CLng rounds to
        ''' the nearest whole number, with ties going to even, and the getter divides by 100. For
        ''' example, 0.125 becomes 12.5, which is stored as 12 and reads back as 0.12, while 0.375
        ''' becomes 37.5, stored as 38, reading 0.38. A value whose hundredths exceed the Long range
        ''' makes CLng throw OverflowException.
        ''' </summary>
        Public Property NBFCQty() As Single
            Get
                Return CSng(_NBFCQty / 100)
            End Get
            Set(ByVal Value As Single)
                _NBFCQty = CLng(Value * 100)
            End Set
        End Property
        ''' <summary>
        ''' Uses the same hundredths scaling as NBFCQty, so every set drops digits past the second
        ''' decimal place after rounding.
        ''' </summary>
        Public Property IntraQty() As Single
            Get
                Return CSng(_IntraQty / 100)
            End Get
            Set(ByVal Value As Single)
                _IntraQty = CLng(Value * 100)
            End Set
        End Property

    End Structure
    ''' <summary>
    ''' Holds only two byte arrays, 10 then 30 bytes, so with Pack 2 no padding is inserted and the
    ''' marshaled size is 40 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, Size:=0)> _
Public Structure stGreekRequest
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Private _NSESymbol() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Private _SymbolSeries() As Byte
        Public Property NSESymbol() As String
            Get
                ' Unlike the LoginID getters further down, this getter has no Nothing check, so
                ' what it returns for a never-set array depends entirely on Byte2String.
                Return Byte2String(_NSESymbol)
            End Get
            Set(ByVal value As String)
                ' PadRight(11) guarantees at least 11 characters, so Remove(10) cannot throw, and
                ' Remove(10) then cuts the string to exactly 10, matching SizeConst. For example,
                ' "ABC" becomes "ABC" plus seven spaces, and a 12-character value loses its last
                ' two characters. A Nothing value throws before anything is stored, and ASCII
                ' encoding turns any non-ASCII character into "?".
                _NSESymbol = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        Public Property SymbolSeries() As String
            Get
                Return Byte2String(_SymbolSeries)
            End Get
            Set(ByVal value As String)
                ' Same pad-then-cut rule at width 30, so the array is always exactly 30 bytes
                ' whatever length of string is assigned.
                _SymbolSeries = System.Text.Encoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set

        End Property
    End Structure
    ''' <summary>
    ''' Starts with a Short record count, then a fixed inline block of cNoOfRecs records, then the
    ''' login, a completion flag and a packet counter. Under Pack 2 each MarginShortFallReply_Data
    ''' marshals to 418 bytes, so Data takes 120 × 418 = 50,160 bytes. The whole structure is
    ''' therefore 2 + 50,160 + 10 + 1 bytes, plus one padding byte and a 4-byte Integer, which makes
    ''' 50,178.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, Size:=0)> _
    Public Structure MarginShortFallReply
        ''' <summary>
        ''' Used as the SizeConst of Data, so changing it changes the marshaled size of every reply
        ''' by 418 bytes per record.
        ''' </summary>
        Public Const cNoOfRecs As Integer = 120
        Public Recs As Short
        ''' <summary>
        ''' Marshaled inline as cNoOfRecs consecutive records rather than as a pointer, so the byte
        ''' length of this block is fixed no matter how many entries carry data.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> Public Data() As MarginShortFallReply_Data

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Private _LoginID() As Byte
        Public Property LoginID() As String
            Get
                ' Returns "" when the array was never assigned, as in a structure created with New
                ' or left at its default, instead of handing Nothing to Byte2String.
                If Not IsNothing(_LoginID) Then
                    Return Byte2String(_LoginID)
                Else : Return ""
                End If
            End Get
            Set(ByVal value As String)
                _LoginID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        ''' <summary>
        ''' A single Byte keeps the flag one byte wide in the layout, where a plain Boolean would
        ''' marshal as four bytes. SendComp reads True only for exactly 1, so any other nonzero byte
        ''' that arrives reads as False.
        ''' </summary>
        Private _SendComp As Byte
        Public Property SendComp() As Boolean
            Get
                Return _SendComp = 1
            End Get
            Set(ByVal value As Boolean)
                If value Then _SendComp = 1 Else _SendComp = 0
            End Set
        End Property
        ''' <summary>
        ''' Follows the one-byte flag at an odd offset, so Pack 2 inserts one padding byte before
        ''' this 4-byte Integer.
        ''' </summary>
        Public PktCount As Integer

    End Structure
    ''' <summary>
    ''' One record of the reply. Eight fixed-width ASCII text fields come first and total 225 bytes,
    ''' followed by 22 Doubles and two Longs. Because 225 is odd, Pack 2 places one padding byte
    ''' before the first Double, giving 226 + 176 + 16 = 418 bytes per record. Every string getter
    ''' in this record trims, so the spaces written by the setters are not returned.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, Size:=0)> _
        Public Structure MarginShortFallReply_Data

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Private _TRADE_DATE() As Byte
        Public Property TRADE_DATE() As String

            Get
                ' Trim removes the padding spaces the setter added, but String.Trim removes only
                ' white space, so any NUL characters in Byte2String's result stay in the value.
                Return Byte2String(_TRADE_DATE).Trim
            End Get
            Set(ByVal value As String)
                _TRADE_DATE = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Private _PARTY_CODE() As Byte
        Public Property PARTY_CODE() As String
            Get
                Return Byte2String(_PARTY_CODE).Trim
            End Get
            Set(ByVal value As String)
                _PARTY_CODE = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Private _LONG_NAME() As Byte
        Public Property LONG_NAME() As String
            Get
                Return Byte2String(_LONG_NAME).Trim()
            End Get
            Set(ByVal value As String)
                _LONG_NAME = System.Text.Encoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=15)> Private _FAMILYCODE() As Byte
        Public Property FAMILYCODE() As String
            Get
                Return Byte2String(_FAMILYCODE).Trim()
            End Get
            Set(ByVal value As String)
                _FAMILYCODE = System.Text.Encoding.ASCII.GetBytes(value.PadRight(15 + 1).Remove(15))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Private _Nameofbank() As Byte
        Public Property Nameofbank() As String
            Get
                Return Byte2String(_Nameofbank).Trim()
            End Get
            Set(ByVal value As String)
                _Nameofbank = System.Text.Encoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=100)> Private _Remarks() As Byte
        Public Property Remarks() As String
            Get
                Return Byte2String(_Remarks).Trim()
            End Get
            Set(ByVal value As String)
                ' The widest text field in the record at 100 bytes; longer remarks are silently
                ' cut to their first 100 characters.
                _Remarks = System.Text.Encoding.ASCII.GetBytes(value.PadRight(100 + 1).Remove(100))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=20)> Private _chqdate() As Byte
        Public Property chqdate() As String
            Get
                Return Byte2String(_chqdate).Trim()
            End Get
            Set(ByVal value As String)
                _chqdate = System.Text.Encoding.ASCII.GetBytes(value.PadRight(20 + 1).Remove(20))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Private _ClientCode() As Byte
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode).Trim()
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        ''' <summary>
        ''' These public fields marshal as-is in declaration order. Reordering, adding or retyping
        ''' any of them shifts every later offset in the 418-byte record and in each following
        ''' element of MarginShortFallReply.Data.
        ''' </summary>
        Public NFO_INTIAL_MARGIN As Double
        Public NFO_PREMIUM As Double
        Public NCUR_INTIAL_MARGIN As Double
        Public NCUR_PREMIUM As Double
        Public MCUR_INTIAL_MARGIN As Double
        Public MCUR_PREMIUM As Double
        Public TOTAL_MARGIN As Double
        Public LED_NCM As Double
        Public LED_BCM As Double
        Public LED_NFO As Double
        Public LED_NSX As Double
        Public LED_MSX As Double
        Public BENHOLDIN As Double
        Public POAHOLDING As Double
        Public COLLATERAL As Double
        Public BFO_INTIAL_MARGIN As Double
        Public BFO_PREMIUM As Double
        Public LED_BFO As Double
        Public NCUR_EXPOSURE_MARGIN As Double
        Public MCUR_EXPOSURE_MARGIN As Double
        Public availability As Double
        Public TOTALBALANCE As Double
        ''' <summary>
        ''' Together with chqno this is a 64-bit Long, and the pair occupies the last 16 bytes of
        ''' the record, offsets 402 to 417.
        ''' </summary>
        Public chqamount As Long

        Public chqno As Long

    End Structure

    ''' <summary>
    ''' Eleven text fields come first: nine of 30 bytes plus 10 and 20, totalling 300 bytes. Two
    ''' 8-byte Longs follow at offsets 300 and 308, for 316 bytes in all. None of these getters
    ''' trims, so values come back with whatever padding Byte2String leaves.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, Size:=0)> _
Public Structure stCustomerLastTradeData

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Private _ClientCode() As Byte
        Public Property ClientCode() As String
            Get
                ' With no Trim here, a code set as "A1" is stored as "A1" plus 28 spaces. It
                ' should be trimmed before being compared with codes read through the trimming
                ' getters of MarginShortFallReply_Data.
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Private _Segment() As Byte
        Public Property Segment() As String
            Get
                Return Byte2String(_Segment)
            End Get
            Set(ByVal value As String)
                _Segment = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=20)> Private _LastTrade() As Byte
        Public Property LastTrade() As String
            Get
                Return Byte2String(_LastTrade)
            End Get
            Set(ByVal value As String)
                _LastTrade = System.Text.Encoding.ASCII.GetBytes(value.PadRight(20 + 1).Remove(20))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Private _NcashDT() As Byte
        Public Property NCashDT() As String
            Get
                Return Byte2String(_NcashDT)
            End Get
            Set(ByVal value As String)
                _NcashDT = System.Text.Encoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Private _BcashDT() As Byte
        Public Property BcashDT() As String
            Get
                Return Byte2String(_BcashDT)
            End Get
            Set(ByVal value As String)
                _BcashDT = System.Text.Encoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Private _NFODT() As Byte
        Public Property NFODT() As String
            Get
                Return Byte2String(_NFODT)
            End Get
            Set(ByVal value As String)
                _NFODT = System.Text.Encoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Private _MCXDT() As Byte
        Public Property MCXDT() As String
            Get
                Return Byte2String(_MCXDT)
            End Get
            Set(ByVal value As String)
                _MCXDT = System.Text.Encoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Private _NCDEXDT() As Byte
        Public Property NCDEXDT() As String
            Get
                Return Byte2String(_NCDEXDT)
            End Get
            Set(ByVal value As String)
                _NCDEXDT = System.Text.Encoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Private _NSECUR() As Byte
        Public Property NSECUR() As String
            Get
                Return Byte2String(_NSECUR)
            End Get
            Set(ByVal value As String)
                _NSECUR = System.Text.Encoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Private _BSECUR() As Byte
        Public Property BSECUR() As String
            Get
                Return Byte2String(_BSECUR)
            End Get
            Set(ByVal value As String)
                _BSECUR = System.Text.Encoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Private _BSEFNO() As Byte
        Public Property BSEFNO() As String
            Get
                Return Byte2String(_BSEFNO)
            End Get
            Set(ByVal value As String)
                _BSEFNO = System.Text.Encoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        ''' <summary>
        ''' Plain 8-byte integers with no conversion. Both start at even offsets after the 300 text
        ''' bytes, so Pack 2 adds no padding here.
        ''' </summary>
        Public DaysSinceLastTrade As Long
        Public Color As Long
    End Structure


    ''' <summary>
    ''' Six text fields of 30, 30, 10, 10, 10 and 10 bytes fill the first 100 bytes, followed by
    ''' thirteen 8-byte Longs ending at offset 204. Most values come in pairs, one plain and one
    ''' prefixed with p. The paired fields are independent members, and nothing in this structure
    ''' relates one to the other.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, Size:=0)> _
    Public Structure stOpenInetrestAnalysisRes
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Private _Interpretation() As Byte
        Public Property Interpretation() As String
            Get
                Return Byte2String(_Interpretation)
            End Get
            Set(ByVal value As String)
                _Interpretation = System.Text.Encoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Private _pInterpretation() As Byte
        Public Property pInterpretation() As String
            Get
                Return Byte2String(_pInterpretation)
            End Get
            Set(ByVal value As String)
                _pInterpretation = System.Text.Encoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        ''' <summary>
        ''' Stored as text rather than as a number, so what the field holds is exactly the string
        ''' that was set, cut to 10 characters.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Private _OIChange() As Byte
        Public Property OIChange() As String
            Get
                Return Byte2String(_OIChange)
            End Get
            Set(ByVal value As String)
                _OIChange = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Private _pOIChange() As Byte
        Public Property pOIChange() As String
            Get
                Return Byte2String(_pOIChange)
            End Get
            Set(ByVal value As String)
                _pOIChange = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Private _PriceChange() As Byte
        Public Property PriceChange() As String
            Get
                Return Byte2String(_PriceChange)
            End Get
            Set(ByVal value As String)
                _PriceChange = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Private _pPriceChange() As Byte
        Public Property pPriceChange() As String
            Get
                Return Byte2String(_pPriceChange)
            End Get
            Set(ByVal value As String)
                _pPriceChange = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        ''' <summary>
        ''' Prices and counts are Longs with no scaling applied by this structure, unlike the
        ''' hundredths conversion used in stClientPosnDataoffline.
        ''' </summary>
        Public Strike As Long
        Public Volume As Long
        Public pVolume As Long
        Public NetOI As Long
        Public pNetOI As Long
        Public ChangeInOI As Long
        Public pChangeInOI As Long
        Public NetChange As Long
        Public pNetChange As Long
        Public LTP As Long
        Public pLTP As Long
        Public NoofPos As Long
        Public NoofpPos As Long


    End Structure
    ''' <summary>
    ''' Three text fields of 20, 255 and 1024 bytes are followed by numeric and enum fields. Every
    ''' string getter here trims and then deletes NUL characters, so returned values carry no
    ''' padding spaces and no embedded NULs.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, Size:=0)> _
    Public Structure MasterRequest

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=20)> Private _Code() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=255)> Private _Name() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1024)> Private _Desc() As Byte

        Public Property Code() As String
            Get
                ' Trimming happens before NUL removal, and Trim does not treat NUL as white space.
                ' If Byte2String's result ends in "AB  " followed by NULs, Trim finds no trailing
                ' white space and Replace then yields "AB  " with its spaces kept.
                Return Byte2String(_Code).Trim.Replace(Chr(0), "")
            End Get
            Set(ByVal value As String)
                _Code = System.Text.Encoding.ASCII.GetBytes(value.PadRight(20 + 1).Remove(20))
            End Set
        End Property

        Public Property Name() As String
            Get
                Return Byte2String(_Name).Trim.Replace(Chr(0), "")
            End Get
            Set(ByVal value As String)
                _Name = System.Text.Encoding.ASCII.GetBytes(value.PadRight(255 + 1).Remove(255))
            End Set
        End Property

        Public Property Desc() As String
            Get
                Return Byte2String(_Desc).Trim.Replace(Chr(0), "")
            End Get
            Set(ByVal value As String)
                _Desc = System.Text.Encoding.ASCII.GetBytes(value.PadRight(1024 + 1).Remove(1024))
            End Set
        End Property

        ''' <summary>
        ''' The three text fields total 1,299 bytes, an odd offset, so Pack 2 puts one padding byte
        ''' before this Integer, which starts at 1,300.
        ''' </summary>
        Public NoOfDays As Integer
        Public MgnRatePerc As Single

        ''' <summary>
        ''' Seg, TenderType and AMDFlag are enums, so each marshals with the width of its underlying
        ''' type. Changing that type in the enum's declaration changes this structure's layout.
        ''' </summary>
        Public Seg As ExchSegment

        Public TenderType As eTenderType
        Public Status As Integer
        Public iDate As Integer
        Public AMDFlag As eAMDFlag

    End Structure
    ''' <summary>
    ''' A client record made of many fixed-width ASCII text fields followed by dates, filters,
    ''' flags, amounts, alert levels and status. Trimming is not uniform across the getters: some
    ''' trim and remove NULs, RegionCode only trims, and most return Byte2String's output unchanged.
    ''' Callers comparing these values must account for the padding.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, Size:=0)> _
 Public Structure ClientMasterRequest
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=100)> Private _ClientName() As Byte
        Public Property ClientName() As String
            Get
                ' Trims first and then removes NULs, so spaces that Byte2String leaves before
                ' trailing NULs survive, as in MasterRequest.Code.
                Return Byte2String(_ClientName).Trim.Replace(Chr(0), "")
            End Get
            Set(ByVal value As String)
                _ClientName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(100 + 1).Remove(100))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Private _LoginID() As Byte
        Public Property LoginID() As String
            Get
                ' Same Nothing guard as MarginShortFallReply.LoginID, with trimming and NUL
                ' removal added to the returned text.
                If Not IsNothing(_LoginID) Then
                    Return Byte2String(_LoginID).Trim.Replace(Chr(0), "")
                Else : Return ""
                End If
            End Get
            Set(ByVal value As String)
                _LoginID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Private _ClientCode() As Byte
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Private _MktIncDec() As Byte
        Public Property MktIncDec() As String
            Get
                Return Byte2String(_MktIncDec)
            End Get
            Set(ByVal value As String)
                _MktIncDec = System.Text.Encoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Private _BranchCode() As Byte
        Public Property BranchCode() As String
            Get
                Return Byte2String(_BranchCode)
            End Get
            Set(ByVal value As String)
                _BranchCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Private _FamilyCode() As Byte
        Public Property FamilyCode() As String
            Get
                Return Byte2String(_FamilyCode)
            End Get
            Set(ByVal value As String)
                _FamilyCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Private _RegionCode() As Byte
        Public Property RegionCode() As String
            Get
                ' Trims padding spaces but, unlike ClientName, leaves any NUL characters in place.
                Return Byte2String(_RegionCode).Trim()
            End Get
            Set(ByVal value As String)
                _RegionCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Private _CLPosnCat() As Byte
        Public Property CLPosnCat() As String
            Get
                ' Removes NULs before trimming, the reverse of ClientName. Spaces that preceded
                ' trailing NULs are therefore also trimmed, so "X " followed by NULs yields "X".
                Return Byte2String(_CLPosnCat).Replace(Chr(0), "").Trim()
            End Get
            Set(ByVal value As String)
                _CLPosnCat = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Private _ExchName() As Byte
        Public Property ExchName() As String
            Get
                Return Byte2String(_ExchName)
            End Get
            Set(ByVal value As String)
                _ExchName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Private _CurrCode() As Byte
        Public Property CurrCode() As String
            Get
                Return Byte2String(_CurrCode)
            End Get
            Set(ByVal value As String)
                _CurrCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=15)> Private _TradingCode() As Byte
        Public Property TradingCode() As String
            Get
                Return Byte2String(_TradingCode)
            End Get
            Set(ByVal value As String)
                _TradingCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(15 + 1).Remove(15))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=15)> Private _CPCode() As Byte
        Public Property CPCode() As String
            Get
                Return Byte2String(_CPCode)
            End Get
            Set(ByVal value As String)
                _CPCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(15 + 1).Remove(15))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=15)> Private _ClientType() As Byte
        Public Property ClientType() As String
            Get
                Return Byte2String(_ClientType)
            End Get
            Set(ByVal value As String)
                _ClientType = System.Text.Encoding.ASCII.GetBytes(value.PadRight(15 + 1).Remove(15))
            End Set
        End Property


        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> Private _Add1() As Byte
        Public Property Add1() As String
            Get
                Return Byte2String(_Add1)
            End Get
            Set(ByVal value As String)
                _Add1 = System.Text.Encoding.ASCII.GetBytes(value.PadRight(50 + 1).Remove(50))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> Private _Add2() As Byte
        Public Property Add2() As String
            Get
                Return Byte2String(_Add2)
            End Get
            Set(ByVal value As String)
                _Add2 = System.Text.Encoding.ASCII.GetBytes(value.PadRight(50 + 1).Remove(50))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> Private _Add3() As Byte
        Public Property Add3() As String
            Get
                Return Byte2String(_Add3)
            End Get
            Set(ByVal value As String)
                _Add3 = System.Text.Encoding.ASCII.GetBytes(value.PadRight(50 + 1).Remove(50))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> Private _Add4() As Byte
        Public Property Add4() As String
            Get
                Return Byte2String(_Add4)
            End Get
            Set(ByVal value As String)
                _Add4 = System.Text.Encoding.ASCII.GetBytes(value.PadRight(50 + 1).Remove(50))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=15)> Private _PhnNo() As Byte
        Public Property PhnNo() As String
            Get
                Return Byte2String(_PhnNo)
            End Get
            Set(ByVal value As String)
                _PhnNo = System.Text.Encoding.ASCII.GetBytes(value.PadRight(15 + 1).Remove(15))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Private _MobNo() As Byte
        Public Property MobNo() As String
            Get
                Return Byte2String(_MobNo)
            End Get
            Set(ByVal value As String)
                _MobNo = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=20)> Private _EmailId() As Byte
        Public Property EmailId() As String
            Get
                Return Byte2String(_EmailId)
            End Get
            Set(ByVal value As String)
                _EmailId = System.Text.Encoding.ASCII.GetBytes(value.PadRight(20 + 1).Remove(20))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Private _RMSMode() As Byte
        Public Property RMSMode() As String
            Get
                Return Byte2String(_RMSMode)
            End Get
            Set(ByVal value As String)
                _RMSMode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Private _AddMargMode() As Byte
        Public Property AddMargMode() As String
            Get
                Return Byte2String(_AddMargMode)
            End Get
            Set(ByVal value As String)
                _AddMargMode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Private _MarginUtil() As Byte
        Public Property MarginUtil() As String
            Get
                Return Byte2String(_MarginUtil)
            End Get
            Set(ByVal value As String)
                _MarginUtil = System.Text.Encoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Private _LimitType() As Byte
        Public Property LimitType() As String
            Get
                Return Byte2String(_LimitType)
            End Get
            Set(ByVal value As String)
                _LimitType = System.Text.Encoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        Public Expiry As Long
        Public iFromDate As Integer
        Public iToDate As Integer
        Public StrikePrice As Single
        ''' <summary>
        ''' A plain Boolean field, which the marshaler writes as a 4-byte value by default. This
        ''' differs from the Short-backed IntraDay flag, which takes 2 bytes.
        ''' </summary>
        Public bSearchByDate As Boolean
        Public DataWithZero As Integer
        Public Filter As Integer
        Public Eth As Integer
        Public Filter1 As Integer
        Public percent As Integer
        Public DP As Integer

        ''' <summary>
        ''' Dim inside a Structure declares a Public member, so _IntraDay can also be assigned
        ''' directly. IntraDay reads True only when it holds exactly 1, and the Short keeps the flag
        ''' 2 bytes wide.
        ''' </summary>
        Dim _IntraDay As Short
        Public Property IntraDay() As Boolean
            Get
                Return _IntraDay = 1
            End Get
            Set(ByVal value As Boolean)
                If value Then _IntraDay = 1 Else _IntraDay = 0
            End Set
        End Property
        ''' <summary>
        ''' Has no property in this structure but still occupies 2 bytes between _IntraDay and Seg,
        ''' so removing or retyping it shifts every later offset.
        ''' </summary>
        Dim IsBod As Short
        Public Seg As ExchSegment
        ''' <summary>
        ''' Amt, IntRate and the alert values are 64-bit Longs stored without any scaling or
        ''' conversion.
        ''' </summary>
        Public Amt As Long
        Public IntRate As Long
        Public MarginAlert As Long
        Public MTMAlert As Long
        Public PosnAlert As Long
        ''' <summary>
        ''' CrossMargin and Fundeploy are raw Shorts here. AdvClientMasterRequest, by contrast,
        ''' wraps its CrossMargin in a Boolean property that writes only 0 or 1.
        ''' </summary>
        Public CrossMargin As Short
        Public Fundeploy As Short
        Public AddMargin As Long
        Public MinAddMarg As Long
        Public Span As Integer
        Public Exp As Integer
        Public MTM As Integer
        Public PosnLim As Integer
        ''' <summary>
        ''' Public alongside the Status property, which only passes the value through, so writes
        ''' through either name change the same storage. A property declared without a modifier in a
        ''' structure is Public.
        ''' </summary>
        Public _Status As eClientStatus
        Property Status As eClientStatus
            Get

                Return _Status
            End Get
            Set(value As eClientStatus)
                _Status = value
            End Set
        End Property
        Public AMDFlag As eAMDFlag
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2, Size:=0)> _
    Partial Public Structure AdvClientMasterRequest
        ''' <summary>
        ''' Five 30-byte text fields are declared together before any property, so they take the
        ''' first 150 bytes in this order. The three mode getters trim and remove NULs, while
        ''' ClientCode and ExchName return Byte2String's output unchanged. Short-backed flags and
        ''' Single rates follow.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Private _ExchName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Private _ConsiderinMarginUtilisation() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Private _MarginMode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Private _AdditionalMarginMode() As Byte
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property

        ''' <summary>
        ''' Returns the raw 30-byte text without trimming, so this value keeps its padding, unlike
        ''' ClientMasterRequest's trimmed fields.
        ''' </summary>
        Public Property ExchName() As String
            Get
                Return Byte2String(_ExchName)
            End Get
            Set(ByVal value As String)
                _ExchName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        Public Property ConsiderinMarginUtilisation() As String
            Get
                Return Byte2String(_ConsiderinMarginUtilisation).Trim.Replace(Chr(0), "")
            End Get
            Set(ByVal value As String)
                _ConsiderinMarginUtilisation = System.Text.Encoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        Public Property MarginMode() As String
            Get
                Return Byte2String(_MarginMode).Trim.Replace(Chr(0), "")
            End Get
            Set(ByVal value As String)
                _MarginMode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        Public Property AdditionalMarginMode() As String
            Get
                Return Byte2String(_AdditionalMarginMode).Trim.Replace(Chr(0), "")
            End Get
            Set(ByVal value As String)
                _AdditionalMarginMode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property


        ''' <summary>
        ''' Each Boolean property in this structure wraps a Short that the setter sets to exactly 1
        ''' or 0, keeping the flag 2 bytes wide. Any other value stored in the Short reads as False.
        ''' </summary>
        Dim _ExcludeFromBrokerMargin As Short
        Public Property ExcludeFromBrokerMargin() As Boolean
            Get
                Return _ExcludeFromBrokerMargin = 1
            End Get
            Set(ByVal value As Boolean)
                If value Then _ExcludeFromBrokerMargin = 1 Else _ExcludeFromBrokerMargin = 0
            End Set
        End Property
        Dim _CrossMargin As Short
        Public Property CrossMargin() As Boolean
            Get
                Return _CrossMargin = 1
            End Get
            Set(ByVal value As Boolean)
                If value Then _CrossMargin = 1 Else _CrossMargin = 0
            End Set
        End Property
        ''' <summary>
        ''' A Single of 4 bytes between two Short flags. All fields here have even sizes, so Pack 2
        ''' inserts no padding.
        ''' </summary>
        Public InterestRate As Single
        Dim _MTMinFundDeploy As Short
        Public Property MTMinFundDeploy() As Boolean
            Get
                Return _MTMinFundDeploy = 1
            End Get
            Set(ByVal value As Boolean)
                If value Then _MTMinFundDeploy = 1 Else _MTMinFundDeploy = 0
            End Set
        End Property
        Public MarginAlert As Single
        Public PositionLimitAlert As Single
        Public MTMAlert As Single
        ''' <summary>
        ''' _Suspended and the Shorts after it are public and have no Boolean wrapper. Callers read
        ''' and write their raw numbers, and each occupies 2 bytes in declaration order.
        ''' </summary>
        Public _Suspended As Short
        Public AddtionalMargin As Single
        Public MinimumAddtionalMargin As Single
        Public _RMSCheckedREquired As Short
        Public _SPAN As Short
        Public _Exposure As Short
        Public _MTM As Short
        Public _PositionLimit As Short
        Public _SPAN_SPAN As Short
        Public _SPAN_MTM As Short
        Public _SPAN_Exposure As Short
        Public _MTM_MTM As Short
        Public _MTM_MTMPremium As Short
    End Structure
End Module
