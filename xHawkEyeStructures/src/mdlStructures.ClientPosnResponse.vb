' Defines fixed-width binary records that hold client position requests and responses, daily
' alerts, SMS report rows, upload file details and related-client data. Most text fields are
' stored as byte arrays of a declared length. Each is exposed through a string property: the
' setter pads or cuts the value to exactly that width and ASCII-encodes it, and the getter decodes
' it through Byte2String, in some cases also trimming spaces or stripping NUL characters. Numeric
' fields are plain public Long, Integer, Int16, Byte or Single fields. In the structures marked
' Sequential with Pack:=2, declaration order and sizes decide every byte offset, so adding,
' removing, reordering or resizing a field moves everything after it. stClientPositionResponse
' embeds 30 stClientPosnData records inline, followed by its own fields.
Imports System.Runtime.InteropServices
Partial Public Module mdlStructures

    Partial Public Structure ClientPosnRequest

        ''' <summary>
        ''' The getter applies no trimming of its own, so any space padding added by the setter
        ''' reaches callers unless Byte2String removes it.
        ''' </summary>
        Public Property DealerID() As String
            Get
                Return Byte2String(_DealerID)
            End Get
            Set(ByVal value As String)
                ' The pad-then-cut idiom always yields exactly 10 characters. PadRight(11)
                ' guarantees at least 11 characters, and Remove(10) drops everything from index 10
                ' on. "D01" becomes "D01" plus 7 spaces, and a 14-character value keeps only its
                ' first 10. ASCII.GetBytes writes one byte per character, with non-ASCII
                ' characters turned into '?', so the array is always 10 bytes long. Passing
                ' Nothing throws, because PadRight is called on the value.
                _DealerID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property LoginID() As String
            Get
                ' An unset field holds Nothing in a default structure instance, so this guard
                ' returns an empty string instead of decoding a missing array.
                If IsNothing(_LoginID) = False Then
                    ' Trim runs before NUL removal here, so spaces hidden behind trailing NULs
                    ' survive. A decoded "AB " followed by two NULs comes back as "AB ", whereas
                    ' Lineage, which removes NULs first, returns "AB".
                    Return Byte2String(_LoginID).Trim().Replace(Chr(0), "")
                Else
                    Return ""
                End If

            End Get
            Set(ByVal value As String)
                ' Uses the same 10-byte width as DealerID; longer login IDs are silently cut to
                ' their first 10 characters.
                _LoginID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get

            Set(ByVal value As String)
                ' 30-byte field: PadRight(31).Remove(30) gives exactly 30 characters, so a
                ' 35-character code keeps its first 30.
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property

        Public Property ScripName() As String
            Get
                Return Byte2String(_ScripName)
            End Get
            Set(ByVal value As String)
                _ScripName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property

        ''' <summary>
        ''' Here this value is carried as a 30-character ASCII string, not as a number; callers
        ''' convert it themselves.
        ''' </summary>
        Public Property MktIncDec() As String
            Get
                Return Byte2String(_MktIncDec)
            End Get

            Set(ByVal value As String)
                _MktIncDec = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property

        Public Property BranchCode() As String
            Get
                Return Byte2String(_BranchCode)
            End Get

            Set(ByVal value As String)
                _BranchCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property Series() As String
            Get
                Return Byte2String(_Series)
            End Get

            Set(ByVal value As String)
                ' Series is 12 bytes in this request. Widths differ from structure to structure,
                ' so each setter's numbers must match its own field size.
                _Series = System.Text.Encoding.ASCII.GetBytes(value.PadRight(13).Remove(12))
            End Set
        End Property

        Public Property Segment() As String
            Get
                ' Trim strips the spaces the setter pads with, so callers get the bare segment
                ' text.
                Return Byte2String(_Segment).Trim()
            End Get

            Set(ByVal value As String)
                _Segment = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property


        ''' <summary>
        ''' The Boolean is stored as a numeric flag, 1 for True and 0 for False, so it occupies a
        ''' fixed numeric slot in the record.
        ''' </summary>
        Public Property IntraDay() As Boolean
            Get
                ' Only a stored value of exactly 1 reads as True. Any other value, including
                ' another nonzero value that arrived in received bytes, reads as False.
                Return _IntraDay = 1
            End Get
            Set(ByVal value As Boolean)
                If value = True Then
                    _IntraDay = 1
                Else
                    _IntraDay = 0
                End If
            End Set
        End Property

        Public Property Lineage() As String
            Get
                ' NULs are removed before trimming, so trailing padding made of spaces, NULs or a
                ' mix of both is all removed.
                Return Byte2String(_Lineage).Replace(Chr(0), "").Trim()
            End Get

            Set(ByVal value As String)
                ' Fixed at 30 bytes; text beyond 30 characters is dropped without notice.
                _Lineage = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property


    End Structure
#Region "Daily Alerts Data"
    ''' <summary>
    ''' Sequential with Pack:=2 puts num at offset 0–19, data at 20–169 and the 8-byte _dt at 170,
    ''' for 178 bytes in total. Pack 2 caps alignment at 2 bytes, and 170 is already even, so the
    ''' Double needs no padding.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stdailyalertsdata
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=20)> _
        Private _num As Byte()
        ''' <summary>
        ''' The getter decodes all 20 bytes as they are, so padding from the setter is returned
        ''' unless Byte2String removes it.
        ''' </summary>
        Public Property num() As String
            Get
                Return Byte2String(_num)
            End Get

            Set(ByVal value As String)
                ' 20-byte field: PadRight(21).Remove(20) fixes the length at exactly 20 ASCII
                ' bytes, matching SizeConst.
                _num = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=150)> _
        Private _data As Byte()
        Public Property data() As String
            Get
                Return Byte2String(_data)
            End Get
            Set(ByVal value As String)
                ' At 150 bytes this is the widest text field in the record; anything beyond 150
                ' characters is truncated.
                _data = System.Text.Encoding.ASCII.GetBytes(value.PadRight(151).Remove(150))
            End Set
        End Property

        ''' <summary>
        ''' Only this Double is part of the marshalled layout; the Date property below is a managed
        ''' view computed on each access.
        ''' </summary>
        Private _dt As Double
        ' The date travels as an OLE date (8 bytes, as a marshalled Date would).
        Property dt As Date
            Get
                ' A default _dt of zero reads back as the OLE base date rather than Date.MinValue,
                ' and FromOADate throws for values outside the OLE date range.
                Return Date.FromOADate(_dt)
            End Get
            Set(value As Date)
                _dt = value.ToOADate
            End Set
        End Property

    End Structure
#End Region


    ''' <summary>
    ''' Layout: ClientCode at 0–9, Segment at 10–39, then three 8-byte Longs at 40, 48 and 56, for
    ''' 64 bytes in total. No padding is needed because every Long starts on an even offset.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stSmsreportData
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ClientCode As Byte()

        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                ' Client codes are 10 bytes here; longer codes lose their tail characters.
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=30)> _
        Private _Segment As Byte()
        Public Property Segment() As String
            Get
                Return Byte2String(_Segment)
            End Get
            Set(ByVal value As String)
                ' Segment gets 30 bytes in this record, far wider than the 2-byte Segment in
                ' stUploadFileDetails.
                _Segment = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property

        ''' <summary>
        ''' VB Long is 64-bit, so each of these three fields takes 8 bytes in the record.
        ''' </summary>
        Public BuySell As Long

        Public MarginIncrement As Long

        Public LossIncrement As Long

    End Structure

    ''' <summary>
    ''' Layout: FileName at 0–49, Segment at 50–51, Expiry at 52–59, ILLiquid at 60, SendComplete at
    ''' 61, and Seg starting at 62. The width of Seg's type decides the total size.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stUploadFileDetails
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private _FileName As Byte()
        Public Property FileName() As String
            Get
                ' Trim removes the padding spaces, so callers get the bare file name for
                ' comparisons.
                Return Byte2String(_FileName).Trim()
            End Get

            Set(ByVal value As String)
                ' File names are limited to 50 ASCII characters; a longer path is cut at the 50th
                ' character.
                _FileName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> _
        Private _Segment As Byte()
        Public Property Segment() As String
            Get
                Return Byte2String(_Segment).Trim()
            End Get

            Set(ByVal value As String)
                ' Only two characters fit: "AB" is kept as is, "ABC" becomes "AB", and "A" becomes
                ' "A" plus a space.
                _Segment = System.Text.Encoding.ASCII.GetBytes(value.PadRight(3).Remove(2))
            End Set
        End Property
        ''' <summary>
        ''' Expiry is a raw 64-bit number; this record does no date conversion on it.
        ''' </summary>
        Public Expiry As Long

        ''' <summary>
        ''' ILLiquid and SendComplete are single raw bytes with no conversion; their meaning is left
        ''' to the code that reads them.
        ''' </summary>
        Public ILLiquid As Byte
        Public SendComplete As Byte
        ''' <summary>
        ''' Marshalled by its own type's rules, so changing that type's underlying size changes this
        ''' structure's total size.
        ''' </summary>
        Public Seg As Custom.ExchSegment
    End Structure

    ''' <summary>
    ''' With Pack:=2 the fields sit back to back. The text fields ClientCode through Series fill
    ''' 0–19 and 36–77, the two Longs fill 20–35, and RFLLoan ends at byte 241. The trailing text
    ''' fields then fill 242–361, for 362 bytes in total.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stRelClientData

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ClientCode As Byte()
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                ' Each 10-byte text setter in this structure uses the same pad-then-cut idiom, so
                ' every stored array matches its SizeConst of 10.
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ScripName As Byte()
        Public Property ScripName() As String
            Get
                Return Byte2String(_ScripName)
            End Get
            Set(ByVal value As String)
                _ScripName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        ''' <summary>
        ''' NetBuyPosn starts at offset 20, right after two 10-byte arrays, and ShortSellQty at 28.
        ''' </summary>
        Public NetBuyPosn As Long
        Public ShortSellQty As Long
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _Zone As Byte()
        Public Property Zone() As String
            Get
                Return Byte2String(_Zone)
            End Get
            Set(ByVal value As String)
                _Zone = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _Family As Byte()
        Public Property Family() As String
            Get
                Return Byte2String(_Family)
            End Get
            Set(ByVal value As String)
                _Family = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _RMCode As Byte()
        Public Property RMCode() As String
            Get
                Return Byte2String(_RMCode)
            End Get
            Set(ByVal value As String)
                _RMCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ClientName As Byte()
        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(ByVal value As String)
                ' ClientName has only 10 bytes in this record, so names over 10 characters are
                ' truncated.
                _ClientName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> _
        Private _Series As Byte()
        Public Property Series() As String
            Get
                Return Byte2String(_Series)
            End Get
            Set(ByVal value As String)
                ' Series is 2 bytes here but 4 bytes in stClientPositionResponse, so the same
                ' series text can be stored shorter in this record.
                _Series = System.Text.Encoding.ASCII.GetBytes(value.PadRight(3).Remove(2))
            End Set
        End Property
        ''' <summary>
        ''' Eight consecutive 8-byte Longs run from offset 78 to 141.
        ''' </summary>
        Public GrossStockValue As Long
        Public GrossStockValueAHC As Long

        Public GrossStockValueTR As Long
        Public GrossStockValueAHCTR As Long

        Public BODTotal As Long
        Public TotalQty As Long

        Public TDayOpenBuy As Long
        Public TDaySell As Long
        ''' <summary>
        ''' Pktcount is a 4-byte Integer between 8-byte Longs, at offsets 142–145. With Pack:=2 the
        ''' next Long, LTP, starts directly at 146 with no gap.
        ''' </summary>
        Public Pktcount As Integer

        Public LTP As Long
        Public Haircut As Long
        Public ExchQty As Long
        Public Volume As Long
        Public Perc As Long
        Public LedgerDebit As Long
        Public SebiMTFDebit As Long
        Public LTV As Long
        Public ScriptConcentration As Long
        Public VarNetColl As Long
        Public VarELMNetColl As Long

        ''' <summary>
        ''' RFLLoan is the last numeric field and ends at byte 241; the remaining fields are all
        ''' text.
        ''' </summary>
        Public RFLLoan As Long


        ''' <summary>
        ''' The text fields from here on use 10 bytes each for four fields, then 20 bytes each for
        ''' four fields, ending at offset 361.
        ''' </summary>
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _xToken As Byte()
        Public Property xToken() As String
            Get
                Return Byte2String(_xToken)
            End Get
            Set(ByVal value As String)
                _xToken = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _Region As Byte()
        Public Property Region() As String
            Get
                Return Byte2String(_Region)
            End Get
            Set(ByVal value As String)
                _Region = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _NSESymbol As Byte()
        Public Property NSESymbol() As String
            Get
                Return Byte2String(_NSESymbol)
            End Get
            Set(ByVal value As String)
                _NSESymbol = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ScripCode As Byte()
        Public Property ScripCode() As String
            Get
                Return Byte2String(_ScripCode)
            End Get
            Set(ByVal value As String)
                _ScripCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=20)> _
        Private _DataDt As Byte()
        Public Property DataDt() As String
            Get
                Return Byte2String(_DataDt)
            End Get
            Set(ByVal value As String)
                ' DataDt is carried as 20 characters of text, not as a numeric date, so callers
                ' parse it themselves.
                _DataDt = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=20)> _
        Private _Branch As Byte()
        Public Property Branch() As String
            Get
                Return Byte2String(_Branch)
            End Get
            Set(ByVal value As String)
                _Branch = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=20)> _
        Private _Partner As Byte()
        Public Property Partner() As String
            Get
                Return Byte2String(_Partner)
            End Get
            Set(ByVal value As String)
                _Partner = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=20)> _
        Private _ISINno As Byte()
        Public Property ISINno() As String
            Get
                Return Byte2String(_ISINno)
            End Get
            Set(ByVal value As String)
                ' ISINno is 20 bytes here, while stClientPosnData has both a 20-byte ISINno and a
                ' 10-byte ISIN.
                _ISINno = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Partial Public Structure stClientPosnData


        ''' <summary>
        ''' ClientCode sits at offset 0. Byte arrays need no alignment, so the text fields run back
        ''' to back until the first numeric field.
        ''' </summary>
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ClientCode As Byte()
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=5)> _
        Private _Exchange As Byte()
        Public Property Exchange() As String
            Get
                Return Byte2String(_Exchange)
            End Get
            Set(ByVal value As String)
                ' 5-byte field: PadRight(6).Remove(5) turns "NSE" into "NSE" plus two spaces.
                _Exchange = System.Text.Encoding.ASCII.GetBytes(value.PadRight(6).Remove(5))
            End Set
        End Property

        ''' <summary>
        ''' This field and several that follow have no property in this code, but they still take
        ''' their full SizeConst bytes in the layout. Removing or resizing one shifts every later
        ''' offset.
        ''' </summary>
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _BSEScripCode As Byte()

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=15)> _
        Private _NSEScripCode As Byte()


        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=20)> _
        Private _ScripName As Byte()

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private _SymbolSeries As Byte()

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> _
        Private _Series As Byte()

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _CCode As Byte()

        ''' <summary>
        ''' OptType is 3 bytes, so "CE" is stored as "CE" plus a space and "CALL" as "CAL".
        ''' </summary>
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=3)> _
        Private _OptType As Byte()
        Public Property OptType() As String
            Get
                Return Byte2String(_OptType)
            End Get
            Set(ByVal value As String)
                _OptType = System.Text.Encoding.ASCII.GetBytes(value.PadRight(4).Remove(3))
            End Set
        End Property

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> _
        Private _Category As Byte()

        ''' <summary>
        ''' A structure member declared with Dim is Public by default, so unlike its Private
        ''' neighbours this array can be read and replaced directly, bypassing the fixed-width
        ''' setters.
        ''' </summary>
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Dim _BranchCode As Byte()

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private _BranchName As Byte()

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private _ClientName As Byte()


        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _MACode As Byte()

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private _MAName As Byte()

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ProductCOde As Byte()

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=15)> _
        Private _Instrument As Byte()

        ''' <summary>
        ''' AZCat is a single byte at offset 324, which leaves the following arrays at odd offsets.
        ''' That is harmless for byte arrays.
        ''' </summary>
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)> _
        Private _AZCat As Byte()

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ScripGroup As Byte()
        Public Property ScripGroup() As String
            Get
                Return Byte2String(_ScripGroup)
            End Get
            Set(ByVal value As String)
                _ScripGroup = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=30)> _
        Private _Product As Byte()
        Public Property Product() As String
            Get
                Return Byte2String(_Product)
            End Get
            Set(ByVal value As String)
                ' Product, ClientCategory, ClientRMSCategory, ClientStatus, Branch and Franchise
                ' are each 30 bytes wide in this record.
                _Product = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=30)> _
        Private _ClientCategory As Byte()
        Public Property ClientCategory() As String
            Get
                Return Byte2String(_ClientCategory)
            End Get
            Set(ByVal value As String)
                _ClientCategory = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=30)> _
        Private _ClientRMSCategory As Byte()
        Public Property ClientRMSCategory() As String
            Get
                Return Byte2String(_ClientRMSCategory)
            End Get
            Set(ByVal value As String)
                _ClientRMSCategory = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property


        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=30)> _
        Private _ClientStatus As Byte()
        Public Property ClientStatus() As String
            Get
                Return Byte2String(_ClientStatus)
            End Get
            Set(ByVal value As String)
                _ClientStatus = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _Region As Byte()
        Public Property Region() As String
            Get
                Return Byte2String(_Region)
            End Get
            Set(ByVal value As String)
                _Region = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=30)> _
        Private _Branch As Byte()
        Public Property Branch() As String
            Get
                Return Byte2String(_Branch)
            End Get
            Set(ByVal value As String)
                _Branch = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=30)> _
        Private _Franchise As Byte()
        Public Property Franchise() As String
            Get
                Return Byte2String(_Franchise)
            End Get
            Set(ByVal value As String)
                _Franchise = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=20)> _
        Private _ISINno As Byte()
        Public Property ISINno() As String
            Get
                Return Byte2String(_ISINno)
            End Get
            Set(ByVal value As String)
                _ISINno = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _Symbol As Byte()
        Public Property Symbol() As String
            Get
                Return Byte2String(_Symbol)
            End Get
            Set(ByVal value As String)
                _Symbol = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _NSESymbol As Byte()
        Public Property NSESymbol() As String
            Get
                Return Byte2String(_NSESymbol)
            End Get
            Set(ByVal value As String)
                _NSESymbol = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ScripCode As Byte()
        Public Property ScripCode() As String
            Get
                Return Byte2String(_ScripCode)
            End Get
            Set(ByVal value As String)
                _ScripCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _xToken As Byte()
        Public Property xToken() As String
            Get
                Return Byte2String(_xToken)
            End Get
            Set(ByVal value As String)
                _xToken = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _Partner As Byte()
        Public Property Partner() As String
            Get
                Return Byte2String(_Partner)
            End Get
            Set(ByVal value As String)
                _Partner = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        ''' <summary>
        ''' The text arrays before this field add up to 595 bytes. Because that is odd, Pack:=2
        ''' makes the marshaller insert one padding byte, and TokenNo starts at 596. Changing any
        ''' earlier array by an odd number of bytes would remove or move this padding.
        ''' </summary>
        Public TokenNo As Integer
        ''' <summary>
        ''' BOD, BuyQty, SellQty, Expiry, NetQty, AHCValue and MktIncDec are 8-byte Longs that
        ''' follow the 4-byte TokenNo.
        ''' </summary>
        Public BOD As Long
        Public BuyQty As Long
        Public SellQty As Long

        Public Expiry As Long
        Public NetQty As Long
        Public AHCValue As Long

        Public MktIncDec As Long

        ''' <summary>
        ''' _DealerId has no accessor here but still reserves its 10 bytes in the layout.
        ''' </summary>
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _DealerId As Byte()

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ScripCodeNse As Byte()
        Public Property ScripCodeNse() As String
            Get
                Return Byte2String(_ScripCodeNse)
            End Get
            Set(ByVal value As String)
                _ScripCodeNse = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ISIN As Byte()
        Public Property ISIN() As String
            Get
                Return Byte2String(_ISIN)
            End Get
            Set(ByVal value As String)
                _ISIN = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _Stock_Qty As Byte()
        ''' <summary>
        ''' Stock_Qty is stored as 10 characters of text, not as a number; callers parse it
        ''' themselves.
        ''' </summary>
        Public Property Stock_Qty() As String
            Get
                Return Byte2String(_Stock_Qty)
            End Get
            Set(ByVal value As String)
                _Stock_Qty = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _AccountName As Byte()
        Public Property AccountName() As String
            Get
                Return Byte2String(_AccountName)
            End Get
            Set(ByVal value As String)
                _AccountName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _Status As Byte()
        Public Property Status() As String
            Get
                Return Byte2String(_Status)
            End Get
            Set(ByVal value As String)
                _Status = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _Zone As Byte()
        Public Property Zone() As String
            Get
                Return Byte2String(_Zone)
            End Get
            Set(ByVal value As String)
                _Zone = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        ''' <summary>
        ''' FamilyName reserves 100 bytes, the largest array in this record, even though nothing
        ''' here reads or writes it.
        ''' </summary>
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=100)> _
        Private _FamilyName As Byte()

        ''' <summary>
        ''' These private Single fields have no accessors in this code, yet each still takes 4 bytes
        ''' in the layout, in declaration order.
        ''' </summary>
        Private _BkdM2M As Single
        Private _Bkd As Single
        Private _M2M As Single
        Private _LiqVal As Single

        Private _HairCut As Single
        Private _TotValAHC As Single
        Private _StrikePrice As Single
        Private _BuyValue As Single
        Private _SellValue As Single
        Private _Rate As Single

        Private _BuyAvgRate As Single
        Private _SellAvgRate As Single
        Private _LastRate As Single
        Private _SPANMgn As Single
        Private _ExpMgn As Single
        Private _SpotPrice As Single

        Private _BODValue As Single
        Private _NetValue As Single
        Private _Ledger As Single

        Private _AdditionalMgn As Single
        Private _SpecialMgn As Single
        Private _TenderMgn As Single
        Private _TotalMgn As Single
        Private _Price_Denominator As Single
        Private _General_Denominator As Single
        Private _General_Numerator As Single
        Private _Price_Numerator As Single
        Private _NBFCQty As Single
        Private _IntraQty As Single

        ''' <summary>
        ''' offlinestatus is a 2-byte Int16. Under Pack:=2 it never forces padding before the Long
        ''' that follows.
        ''' </summary>
        Public offlinestatus As Int16
        Public LiqValue As Long
        Private _LedBal As Single
        ''' <summary>
        ''' NetMargin and NetColl are 4-byte Singles, while the numeric fields around them are
        ''' 8-byte Longs.
        ''' </summary>
        Public NetMargin As Single
        Public NetColl As Single

        Public LTP As Long
        Public MTMValue As Long
        Public BuyAvgPrice As Long
        Public SellAvgPrice As Long
        Public TodNetTrans As Long
        Public BODExcRate As Long
        Public MTMProfitLoss As Long
        Public TotMargin As Long
        Public BrtFwdOpenPosn As Long
        Public NetCFPosn As Long
        Public ExpDate As Long
        Public StkPrice As Long
        ''' <summary>
        ''' PrevclsPrice is a 4-byte Single among 8-byte Longs, so it takes half the space of its
        ''' neighbours.
        ''' </summary>
        Public PrevclsPrice As Single
        Public MktLot As Long
        Public NoofClient As Long
        Public MTMPerc As Long
        Public Spanerosion As Long
        Public Dp As Long
        Public VB As Long
        Public SR As Long
        Public Funded As Long
        Public Coll As Long
        Public SebiMTFDebit As Long
        Public Debit As Long
        Public AHC_Value As Long
        Public ClosingDebit As Long

        Public ClosingCredit As Long

        Public PledgedAmt As Long
        Public AlreadyPledgedAmount As Long
        Public RemDebit As Long
        Public RemainingDebit As Long
        Public NSE_Cash As Long
        Public BSE_Cash As Long
        Public NSE_FNO_OPT As Long
        Public NSE_FNO_FUT As Long
        Public NSE_FNO As Long
        Public MCX_FUT As Long
        Public MCX_OPT As Long
        Public NCDEX_FUT As Long
        Public NCDEX_OPT As Long
        Public NCDEX As Long
        Public MCX As Long
        Public Nrml_FO_Margin As Long
        Public Spot_Rate As Long
        Public AdditionExpMgn As Long

        Public VarNetColl As Long
        Public VarELMNetColl As Long
        Public RFLLoan As Long
        ''' <summary>
        ''' Last field of the record; with Pack:=2 any tail padding is at most one byte, added to
        ''' make the size even.
        ''' </summary>
        Public MtoMwarningpresent As Long
    End Structure


    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stClientPositionResponse
        ''' <summary>
        ''' A Const is not an instance field, so it takes no bytes in the record; it only supplies
        ''' the SizeConst for the array below.
        ''' </summary>
        Public Const cNoOfRecs As Int16 = 30
        ''' <summary>
        ''' Embeds cNoOfRecs (30) full stClientPosnData records inline, each marshalled with its own
        ''' layout including its nested arrays. The response is therefore at least 30 times the size
        ''' of one position record. Because it is declared with Dim, the array is Public.
        ''' </summary>
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Dim stClientPosnRespData() As stClientPosnData

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ClientCode As Byte()
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ScripName As Byte()

        Public Property ScripName() As String
            Get
                Return Byte2String(_ScripName)
            End Get

            Set(ByVal value As String)
                ' Here ScripName is 10 bytes, narrower than the 20-byte ScripName in
                ' stClientPosnData, so longer names are cut to 10 characters.
                _ScripName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _Exchange As Byte()

        Public Property Exchange() As String
            Get
                Return Byte2String(_Exchange)
            End Get

            Set(ByVal value As String)
                ' Exchange is 10 bytes in this response but 5 bytes in each embedded position
                ' record.
                _Exchange = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        ''' <summary>
        ''' Declared with Dim, so this member is Public by default, like the same field in
        ''' stClientPosnData.
        ''' </summary>
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Dim _BranchCode As Byte()

        Public Property BranchCode() As String
            Get
                Return Byte2String(_BranchCode)
            End Get

            Set(ByVal value As String)
                _BranchCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> _
        Private _Category As Byte()

        Public Property Category() As String
            Get
                Return Byte2String(_Category)
            End Get
            Set(ByVal value As String)
                ' Category is 4 bytes: "A" becomes "A" plus three spaces, and "RETAIL" becomes
                ' "RETA".
                _Category = System.Text.Encoding.ASCII.GetBytes(value.PadRight(5).Remove(4))
            End Set
        End Property

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> _
        Private _Series As Byte()

        Public Property Series() As String
            Get
                Return Byte2String(_Series)
            End Get
            Set(ByVal value As String)
                ' Series is 4 bytes here, so values longer than 4 characters keep only their first
                ' 4.
                _Series = System.Text.Encoding.ASCII.GetBytes(value.PadRight(5).Remove(4))
            End Set
        End Property

        ''' <summary>
        ''' LedgerBalance, MktIncDec and MTMValue are 8-byte Longs; Pktcount between them is a
        ''' 4-byte Int32.
        ''' </summary>
        Public LedgerBalance As Long
        Public Pktcount As Int32
        Public MktIncDec As Long
        Public MTMValue As Long

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _Franchisee As Byte()

        ''' <summary>
        ''' Franchisee is 10 bytes here, whereas Franchise in stClientPosnData is 30 bytes, so the
        ''' same text may be cut shorter in this field.
        ''' </summary>
        Public Property Franchisee() As String
            Get
                Return Byte2String(_Franchisee)
            End Get
            Set(ByVal value As String)
                _Franchisee = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property


        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _InstrumentType As Byte()
        Public Property InstrumentType() As String
            Get
                Return Byte2String(_InstrumentType)
            End Get
            Set(ByVal value As String)
                _InstrumentType = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _OptionType As Byte()
        Public Property OptionType() As String
            Get
                Return Byte2String(_OptionType)
            End Get
            Set(ByVal value As String)
                _OptionType = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        ''' <summary>
        ''' BuyValue, SellValue and NetValue are the final three 8-byte Longs and close the response
        ''' record.
        ''' </summary>
        Public BuyValue As Long

        Public SellValue As Long

        Public NetValue As Long

    End Structure

End Module
