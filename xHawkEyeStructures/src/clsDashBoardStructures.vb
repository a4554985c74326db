' Defines fixed-layout records that are converted to and from raw bytes for a dashboard: client,
' stock, position and summary rows, request records, and response records that batch those rows.
' Every structure is laid out sequentially with 2-byte packing, so the order and size of the
' declared fields fix the byte image and its marshaled size. Text is kept in fixed-length ASCII
' byte arrays behind String properties whose setters pad or cut the text to the declared width.
' Most numbers are plain Long, Integer, Single or Double fields, but several holdings quantities
' are 4-character text. Response structures embed row structures as fixed-count arrays, so
' changing a row's layout changes every response that carries it.
Imports System.Runtime.InteropServices

''' <summary>
''' Serves only as a container for nested types; it declares no fields or methods of its own, so an
''' instance holds no state.
''' </summary>
Public Class clsDashBoardStructures

    ''' <summary>
    ''' The 15 byte arrays total 356 bytes. That is even, so LedBal starts at offset 356 with no
    ''' padding, and the 12 eight-byte Longs bring each record to 452 bytes. ClientDetResponse
    ''' carries one of these.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, Pack:=2)> _
    Public Structure ClientDetails
        ''' <summary>
        ''' SizeConst fixes how many bytes this array takes in the layout. The BranchName setter
        ''' produces exactly 10 bytes to match, so the two numbers must change together; the same
        ''' pairing holds for every text field in this file.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Dim _BranchName As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Dim _ClientCode As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Dim _ClientName As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Dim _MACode As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Dim _MAName As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Dim _Category As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
        Dim _ProductName As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
        Dim _DPId As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Dim _POA As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Dim _LAS As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Dim _PanNo As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> _
        Dim _EmailId As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Dim _RMName As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Dim _RMCode As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Dim _MobNo As Byte()
        ''' <summary>
        ''' In a Structure, Dim fields are Public, so these amounts are read and written directly
        ''' with no properties. Each is an 8-byte Int64 in the layout.
        ''' </summary>
        Dim LedBal As Long
        Dim ShortBal As Long
        Dim GrossMargin As Long
        Dim ACat As Long
        Dim ZCat As Long
        Dim NetMargin As Long
        Dim LiquidateValue As Long
        Dim Cheques As Long
        Dim DPCallerenA As Long
        Dim DPCallerenZ As Long
        Dim DPGlobeA As Long
        Dim DPGlobeZ As Long

        ''' <summary>
        ''' Each text property passes the stored bytes to Byte2String when read and rebuilds the
        ''' whole array when written. Reading therefore returns whatever the setter stored,
        ''' including its trailing spaces in the bytes.
        ''' </summary>
        Public Property BranchName() As String
            Get
                Return Byte2String(_BranchName)
            End Get
            Set(ByVal value As String)
                ' PadRight(11) followed by Remove(10) always yields exactly 10 characters. "AB"
                ' becomes AB plus 9 spaces (11 characters), then everything from index 10 is
                ' dropped, leaving AB plus 8 spaces. A 14-character value is cut to its first 10.
                ' ASCII.GetBytes gives one byte per character, with non-ASCII characters becoming
                ' '?'. A Nothing value throws NullReferenceException at PadRight.
                _BranchName = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property
        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(ByVal value As String)
                ' Same rule at width 50: a 60-character name keeps its first 50 characters, and a
                ' shorter one is filled with spaces to 50 bytes.
                _ClientName = System.Text.Encoding.ASCII.GetBytes((value.PadRight(51).Remove(50)))
            End Set
        End Property
        Public Property MACode() As String
            Get
                Return Byte2String(_MACode)
            End Get
            Set(ByVal value As String)
                _MACode = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property
        Public Property MAName() As String
            Get
                Return Byte2String(_MAName)
            End Get
            Set(ByVal value As String)
                _MAName = System.Text.Encoding.ASCII.GetBytes((value.PadRight(51).Remove(50)))
            End Set
        End Property
        Public Property Category() As String
            Get
                Return Byte2String(_Category)
            End Get
            Set(ByVal value As String)
                ' This Category is 4 bytes wide, unlike StockDetails.Category, which is 1.
                ' PadRight(5).Remove(4) matches this field's SizeConst of 4.
                _Category = System.Text.Encoding.ASCII.GetBytes((value.PadRight(5).Remove(4)))
            End Set
        End Property
        Public Property ProductName() As String
            Get
                Return Byte2String(_ProductName)
            End Get
            Set(ByVal value As String)
                _ProductName = System.Text.Encoding.ASCII.GetBytes((value.PadRight(21).Remove(20)))
            End Set
        End Property
        Public Property DPId() As String
            Get
                Return Byte2String(_DPId)
            End Get
            Set(ByVal value As String)
                _DPId = System.Text.Encoding.ASCII.GetBytes((value.PadRight(21).Remove(20)))
            End Set
        End Property
        Public Property POA() As String
            Get
                Return Byte2String(_POA)
            End Get
            Set(ByVal value As String)
                ' POA and LAS hold one byte each. PadRight(2).Remove(1) keeps only the first
                ' character, so "Yes" is stored as "Y" and an empty string as a single space.
                _POA = System.Text.Encoding.ASCII.GetBytes((value.PadRight(2).Remove(1)))
            End Set
        End Property
        Public Property LAS() As String
            Get
                Return Byte2String(_LAS)
            End Get
            Set(ByVal value As String)
                _LAS = System.Text.Encoding.ASCII.GetBytes((value.PadRight(2).Remove(1)))
            End Set
        End Property
        Public Property PanNo() As String
            Get
                Return Byte2String(_PanNo)
            End Get
            Set(ByVal value As String)
                _PanNo = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property
        Public Property EmailId() As String
            Get
                Return Byte2String(_EmailId)
            End Get
            Set(ByVal value As String)
                ' EmailId is the widest field in ClientDetails at 100 bytes. Longer text is cut at
                ' 100 characters without any error.
                _EmailId = System.Text.Encoding.ASCII.GetBytes((value.PadRight(101).Remove(100)))
            End Set
        End Property
        Public Property RMName() As String
            Get
                Return Byte2String(_RMName)
            End Get
            Set(ByVal value As String)
                _RMName = System.Text.Encoding.ASCII.GetBytes((value.PadRight(51).Remove(50)))
            End Set
        End Property
        Public Property RMCode() As String
            Get
                Return Byte2String(_RMCode)
            End Get
            Set(ByVal value As String)
                _RMCode = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property
        Public Property MobNo() As String
            Get
                Return Byte2String(_MobNo)
            End Get
            Set(ByVal value As String)
                ' Input longer than 10 characters loses everything after the tenth character
                ' without warning.
                _MobNo = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property


    End Structure

    ''' <summary>
    ''' The 20 + 500 text bytes put LedBal at offset 520, and 13 Longs follow, for 624 bytes per
    ''' record. ClientIntraDetResponse carries exactly one.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, Pack:=2)> _
    Public Structure ClientIntraDetails
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
        Dim _RiskType As Byte()
        ''' <summary>
        ''' Lineage is the largest text field at 500 bytes. Because its setter pads with
        ''' PadRight(501), even an empty value fills all 500 bytes with spaces.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=500)> _
        Dim _Lineage As Byte()
        Dim LedBal As Long
        Dim FNOPos As Long
        Dim FNOM2M As Long
        Dim ShortBal As Long
        Dim GrossMargin As Long
        Dim ACat As Long
        Dim ACatAHC As Long
        Dim ZCat As Long
        Dim VCat As Long
        Dim NetMargin As Long
        Dim LiquidateValue As Long
        Dim PerC As Long
        Dim Released As Long

        Public Property RiskType() As String
            Get
                Return Byte2String(_RiskType)
            End Get
            Set(ByVal value As String)
                _RiskType = System.Text.Encoding.ASCII.GetBytes((value.PadRight(21).Remove(20)))
            End Set
        End Property
        Public Property Lineage() As String
            Get
                Return Byte2String(_Lineage)
            End Get
            Set(ByVal value As String)
                _Lineage = System.Text.Encoding.ASCII.GetBytes((value.PadRight(501).Remove(500)))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' The text fields total 10 + 30 + 1 = 41 bytes, an odd number, so Pack 2 adds one padding byte
    ''' and CultShr starts at offset 42. The 8 Longs bring each record to 106 bytes, and
    ''' StockDetResponse carries 100 of them.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, Pack:=2)> _
    Public Structure StockDetails
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Dim _ScripId As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
        Dim _ScripName As Byte()
        ''' <summary>
        ''' Because of that padding byte, growing this field to 2 bytes would leave CultShr at 42
        ''' and the record at 106 bytes. Any larger size moves every field after it.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Dim _Category As Byte()
        Dim CultShr As Long
        Dim Gratis As Long
        Dim CorpAct As Long
        Dim PayoutShort As Long
        Dim DPCalleren As Long
        Dim DPGlobe As Long
        Dim AucPend As Long
        ''' <summary>
        ''' LastRate is a Long like the other amounts, so it holds whole numbers only; a fractional
        ''' rate cannot be stored in it without scaling.
        ''' </summary>
        Dim LastRate As Long
        Public Property ScripID() As String
            Get
                Return Byte2String(_ScripId)
            End Get
            Set(ByVal value As String)
                _ScripId = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property
        Public Property ScripName() As String
            Get
                Return Byte2String(_ScripName)
            End Get
            Set(ByVal value As String)
                _ScripName = System.Text.Encoding.ASCII.GetBytes((value.PadRight(31).Remove(30)))
            End Set
        End Property
        Public Property Category() As String
            Get
                Return Byte2String(_Category)
            End Get
            Set(ByVal value As String)
                ' Keeps only the first character, which matches the 1-byte field.
                _Category = System.Text.Encoding.ASCII.GetBytes((value.PadRight(2).Remove(1)))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' The 74 text bytes put the Integer TokenNo at offset 74 and the first Long at 78, for 134
    ''' bytes per record. stCSSClPosnDataRespone batches 100 of these.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stCSSClPosnData

        ''' <summary>
        ''' Private fields are marshaled like public ones, because access level has no effect on
        ''' layout. These arrays stay part of the byte image but can be reached only through the
        ''' properties below.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ClientCode As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private _SymbolSeries As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _BSEScripCode As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Private _Category As Byte()
        ''' <summary>
        ''' TokenNo is a 4-byte Integer among 8-byte Longs. With Pack 2, the Longs after it start at
        ''' offset 78 without padding up to a multiple of 8.
        ''' </summary>
        Dim TokenNo As Integer
        Dim DPQty As Long
        Dim BENQty As Long
        Dim CollQty As Long
        Dim Rate As Long
        Dim TotalValue As Long
        Dim HairCut As Long
        Dim TotalValueAHC As Long

        ''' <summary>
        ''' The properties appear in a different order from the fields (BSEScripCode before
        ''' SymbolSeries). Only the field order above decides the layout.
        ''' </summary>
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property
        Public Property BSEScripCode() As String
            Get
                Return Byte2String(_BSEScripCode)
            End Get
            Set(ByVal value As String)
                _BSEScripCode = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property
        Public Property SymbolSeries() As String
            Get
                Return Byte2String(_SymbolSeries)
            End Get
            Set(ByVal value As String)
                _SymbolSeries = System.Text.Encoding.ASCII.GetBytes((value.PadRight(51).Remove(50)))
            End Set
        End Property
        Public Property Category() As String
            Get
                Return Byte2String(_Category)
            End Get
            Set(ByVal value As String)
                _Category = System.Text.Encoding.ASCII.GetBytes((value.PadRight(5).Remove(4)))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Two 4-byte Integers followed by 50 text bytes make a 58-byte record. iReport and iVal2 are
    ''' Public fields assigned directly, while StrValue1 goes through the width-50 setter.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, Pack:=2)> _
    Public Structure DataReqStruct
        Public iReport As Integer
        Public iVal2 As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private _StrValue1 As Byte()
        ''' <summary>
        ''' An empty string is stored as 50 spaces, and text over 50 characters keeps only its first
        ''' 50.
        ''' </summary>
        Public Property StrValue1() As String
            Get
                Return Byte2String(_StrValue1)
            End Get
            Set(ByVal value As String)
                _StrValue1 = System.Text.Encoding.ASCII.GetBytes((value.PadRight(51).Remove(50)))
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' Values run explicitly from 0 to 33 with no gaps, and a report is identified by its number. A
    ''' new member needs a new number, because renumbering existing members changes which report any
    ''' stored or transmitted integer maps to.
    ''' </summary>
    Public Enum CDBReports
        FormLoad = 0
        Turnover = 1
        ActiveTraders = 2
        TopScrip = 3
        TopScripNC = 4
        TopScripBC = 5
        TopScripNF = 6
        TOPScripNCU = 7
        TOPScripMCXU = 8
        TOPScripMCX = 9
        TOPScripNCDEX = 10
        TOPScripNSEL = 11
        TopM2M = 12
        TopM2MOAPft = 13
        TopM2MNCPft = 14
        TopM2MBCPft = 15
        TopM2MNFPft = 16
        TopM2MOALs = 17
        TopM2MNCLs = 18
        TopM2MBCLs = 19
        TopM2MNFLs = 20
        TopMgn = 21
        TopMgnNC = 22
        TopMgnBC = 23
        TopMgnNF = 24
        MgnScripWiseNF = 25
        M2MBrWise = 26
        MktPostn = 27
        PosLots = 28
        M2MTerPft = 29
        M2MTerLs = 30
        PosLotsCW = 31
        TotalMgn = 32
        TurnoverOtherSeg = 33
    End Enum
    ''' <summary>
    ''' This enum is numbered separately from CDBReports, from 0 (All) to 14. The same integer names
    ''' different reports in the two enums, so a value must be read against the right one.
    ''' </summary>
    Public Enum RMDBReport
        All = 0
        Trades = 1
        HoldingPosn = 2
        Collateral = 3
        Ben = 4
        Pool = 5
        RTCash = 6
        RTFNO = 7
        Mgn = 8
        ClientDetail = 9
        MornMgn = 10
        RTCurr = 11
        RTComm = 12
        CurrTrades = 13
        CommTrades = 14
    End Enum

    ''' <summary>
    ''' The nine text fields total 128 bytes. Ten Longs take the record to 208, the Double _Percent
    ''' to 216, three Longs to 240, the Integer sngCLIPRO to 244, and six more Longs to 292 bytes.
    ''' stCDBDataResponse carries 100 of these records.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stCDBData

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _BranchID As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ClientCode As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private _Name As Byte()
        ''' <summary>
        ''' Segment is 8 bytes wide, the only 8-wide text field here, and its setter uses
        ''' PadRight(9).Remove(8) to match.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
        Private _Segment As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ClientCode2 As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _AmtInWords As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _TurnOverWords As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _M2MWords As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _PayInPayOutWords As Byte()
        Public TurnOver As Long
        Public TotalTrades As Long
        Public TotalClients As Long
        Public TotalMgn As Long
        Public SPANMgn As Long
        Public ExposureMgn As Long
        Public InitSPANMgn As Long
        Public InitExposureMgn As Long
        Public M2M As Long
        Public M2MLoss As Long
        ''' <summary>
        ''' _Percent is a Double holding the percentage multiplied by 100. It is read and written
        ''' only through the Single Percent property.
        ''' </summary>
        Private _Percent As Double
        ''' <summary>
        ''' Despite the sng prefix, these three fields are typed Long and take 8 bytes each in the
        ''' layout; the prefix says nothing about their size.
        ''' </summary>
        Public sngLong As Long
        Public sngShort As Long
        Public sngPayInOut As Long
        Public sngCLIPRO As Integer
        Public TurnOver2 As Long
        Public TradedClients As Long
        Public Intraday As Long
        Public Delivery As Long
        Public Ledger As Long
        Public BasePerc As Long

        ''' <summary>
        ''' The Branchcode property writes the _BranchID field. Because the names differ, a search
        ''' for BranchID finds only the field.
        ''' </summary>
        Public Property Branchcode() As String
            Get
                Return Byte2String(_BranchID)
            End Get
            Set(ByVal value As String)
                _BranchID = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property
        Public Property Name() As String
            Get
                Return Byte2String(_Name)
            End Get
            Set(ByVal value As String)
                _Name = System.Text.Encoding.ASCII.GetBytes((value.PadRight(51).Remove(50)))
            End Set
        End Property
        Public Property AmtInWords() As String
            Get
                Return Byte2String(_AmtInWords)
            End Get
            Set(ByVal value As String)
                _AmtInWords = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property
        Public Property TurnOverWords() As String
            Get
                Return Byte2String(_TurnOverWords)
            End Get
            Set(ByVal value As String)
                _TurnOverWords = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property
        Public Property M2MWords() As String
            Get
                Return Byte2String(_M2MWords)
            End Get
            Set(ByVal value As String)
                _M2MWords = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property
        Public Property PayInPayOutWords() As String
            Get
                Return Byte2String(_PayInPayOutWords)
            End Get
            Set(ByVal value As String)
                _PayInPayOutWords = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property


        ''' <summary>
        ''' This setter is declared after the words properties, but its field is fourth in the
        ''' layout, before ClientCode2.
        ''' </summary>
        Public Property Segment() As String
            Get
                Return Byte2String(_Segment)
            End Get
            Set(ByVal value As String)
                _Segment = System.Text.Encoding.ASCII.GetBytes((value.PadRight(9).Remove(8)))
            End Set
        End Property
        Public Property ClientCode2() As String
            Get
                Return Byte2String(_ClientCode2)
            End Get
            Set(ByVal value As String)
                _ClientCode2 = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property

        ''' <summary>
        ''' Percent scales by 100 in both directions. Setting 12.5 stores 1250 in _Percent, and
        ''' reading divides by 100 to return 12.5. A _Percent of 875 in the bytes reads back as
        ''' 8.75.
        ''' </summary>
        Public Property Percent() As Single
            Get
                ' CSng narrows the quotient back to Single, so any digits in _Percent beyond
                ' Single precision are lost when reading.
                Return CSng(Me._Percent / 100)
            End Get
            Set(ByVal value As Single)
                ' value * 100 is computed as a Single and only then widened to Double, so the
                ' stored number has Single precision, not Double.
                Me._Percent = value * 100
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' Holds a single 4-byte Single, so the whole record is 4 bytes.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, Pack:=2)> _
    Public Structure BaseCapital
        Public BaseCapitalVal As Single
    End Structure

    ''' <summary>
    ''' Three 4-byte Singles make a 12-byte record. Unlike the sngLong and sngShort Longs in
    ''' stCDBData, these fields really are Singles.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, Pack:=2)> _
    Public Structure LongShortRatio
        Public sngLong As Single
        Public sngShort As Single
        Public sngFNOM2M As Single
    End Structure
    ''' <summary>
    ''' Two Singles, 8 bytes in all.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, Pack:=2)> _
    Public Structure ProClientRatio
        Public sngPro As Single
        Public sngClient As Single
    End Structure

    ''' <summary>
    ''' A Const inside a Structure is not an instance field and takes no bytes; it only supplies
    ''' SizeConst. The record is therefore 100 stCDBData rows (29,200 bytes) followed by the 4-byte
    ''' Pktcount, 29,204 bytes in total.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, Pack:=2)> _
      Public Structure stCDBDataResponse
        Const cNoOfRecs As Short = 100
        ''' <summary>
        ''' When read back with Marshal.PtrToStructure, this array always has cNoOfRecs elements,
        ''' however many rows hold data.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public stRespData() As stCDBData
        Dim Pktcount As Integer

    End Structure


    ''' <summary>
    ''' 100 stCSSClPosnData rows of 134 bytes each plus the 4-byte Pktcount make 13,404 bytes.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, Pack:=2)> _
      Public Structure stCSSClPosnDataRespone
        Const cNoOfRecs As Short = 100
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public stCSSData() As stCSSClPosnData
        Dim Pktcount As Integer
    End Structure

    ''' <summary>
    ''' Carries 30 position rows instead of 100, followed by a SendComplete byte and Pktcount. The
    ''' row type comes from mdlStructures, so its size decides the size of this record.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, Pack:=2)> _
    Public Structure ClientDBBODResponse
        Const cNoOfRecs As Short = 30
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public RealTimeClientData() As mdlStructures.stClientPosnData
        Public SendComplete As Byte
        Dim Pktcount As Integer
    End Structure
    ''' <summary>
    ''' The embedded MSG_HEADER comes first, followed by the 10-byte ClientCode, the 10-byte
    ''' LoginID, the 2-byte Seg and the Integer iReport. The header's size decides where the text
    ''' fields start.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stClientRequest
        <MarshalAs(UnmanagedType.Struct)> _
        Public MsgHdr As ClientServer.MSG_HEADER
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Dim _ClientCode As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Dim _LoginID As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Dim _Seg As Byte()
        ''' <summary>
        ''' iReport is a Dim field and therefore Public, so it is set directly as an Integer.
        ''' Nothing here rejects values outside the named reports.
        ''' </summary>
        Dim iReport As Integer

        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property LoginID() As String
            Get
                Return Byte2String(_LoginID)
            End Get
            Set(ByVal value As String)
                _LoginID = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property
        Public Property Seg() As String
            Get
                Return Byte2String(_Seg)
            End Get
            Set(ByVal value As String)
                ' Seg keeps two characters: a longer code is cut to its first two, and a single
                ' character gets a trailing space.
                _Seg = System.Text.Encoding.ASCII.GetBytes(value.PadRight(3).Remove(2))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Holds the header, then an array of exactly one 452-byte ClientDetails, then the SendComplete
    ''' byte.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, Pack:=2)> _
    Public Structure ClientDetResponse
        Const cNoOfRec As Short = 1
        <MarshalAs(UnmanagedType.Struct)> _
        Public MsgHdr As ClientServer.MSG_HEADER
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRec)> _
        Public ClDetails() As ClientDetails
        Public SendComplete As Byte
    End Structure
    ''' <summary>
    ''' Holds the header, then 100 StockDetails of 106 bytes each (10,600 bytes), then SendComplete.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, Pack:=2)> _
    Public Structure StockDetResponse
        Const cNoOfRec As Short = 100
        <MarshalAs(UnmanagedType.Struct)> _
        Public MsgHdr As ClientServer.MSG_HEADER
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRec)> _
        Public StkDetails() As StockDetails
        Public SendComplete As Byte
    End Structure
    ''' <summary>
    ''' Holds the header, then one 624-byte ClientIntraDetails, then SendComplete.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, Pack:=2)> _
       Public Structure ClientIntraDetResponse
        Const cNoOfRec As Short = 1
        <MarshalAs(UnmanagedType.Struct)> _
        Public MsgHdr As ClientServer.MSG_HEADER
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRec)> _
        Public ClDetails() As ClientIntraDetails
        Public SendComplete As Byte
    End Structure

    ''' <summary>
    ''' The 250 text bytes put TotValue at offset 250, and 10 + 10 + 4 more text bytes end the
    ''' record at 282. These fields are Public, so code that assigns the arrays directly must supply
    ''' the SizeConst length itself; only the Get-prefixed properties pad and truncate.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, Pack:=2)> _
        Public Structure BaseClientHoldingsFields

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
           Public _CustomerID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> _
          Public _ScripID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> _
        Public _ScripName() As Byte
        Public TotValue As Double
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
           Public _CustomerCategory() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
         Public _ScripCategory() As Byte
        ''' <summary>
        ''' The haircut percentage is stored as 4 ASCII characters, not as a number. Through
        ''' GetHairCutPercentage, "12.50" is stored as "12.5", and an empty string becomes four
        ''' spaces.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Public HairCutPercentage() As Byte

        ''' <summary>
        ''' Although the name starts with Get, this property is read-write. Its setter fills
        ''' _CustomerID with exactly 50 bytes.
        ''' </summary>
        Public Property GetCustomerID() As String
            Get
                Return Byte2String(_CustomerID)
            End Get
            Set(ByVal value As String)
                _CustomerID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        Public Property GetScripID() As String
            Get
                Return Byte2String(_ScripID)
            End Get
            Set(ByVal value As String)
                _ScripID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property

        Public Property GetScripName() As String
            Get
                Return Byte2String(_ScripName)
            End Get
            Set(ByVal value As String)
                _ScripName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property

        Public Property GetCustomerCategory() As String
            Get
                Return Byte2String(_CustomerCategory)
            End Get
            Set(ByVal value As String)
                _CustomerCategory = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property GetScripCategory() As String
            Get
                Return Byte2String(_ScripCategory)
            End Get
            Set(ByVal value As String)
                _ScripCategory = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property GetHairCutPercentage() As String
            Get
                Return Byte2String(HairCutPercentage)
            End Get
            Set(ByVal value As String)
                HairCutPercentage = System.Text.Encoding.ASCII.GetBytes(value.PadRight(5).Remove(4))
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' A single 50-byte text field, the same width as _CustomerID in both holdings records, so one
    ''' customer value fits all three identically.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, Pack:=2)> _
    Public Structure BaseCustomerIDFields
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Public _CustomerID() As Byte

        Public Property GetCustomerID() As String
            Get
                Return Byte2String(_CustomerID)
            End Get
            Set(ByVal value As String)
                _CustomerID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' The 250 text bytes put TradeDate at 250 and end it at 254. Eight 4-byte text fields follow,
    ''' up to 286, then AvgPrice to 290, NBFC and Pool to 298, CLSPrice to 302, TotValue to 310, HC
    ''' to 314 and AdjVal to 322 bytes.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, Pack:=2)> _
    Public Structure BaseHoldingsFields
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
          Public _CustomerID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> _
           Public _ScripID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> _
        Public _ScripName() As Byte
        Public TradeDate As Integer
        ''' <summary>
        ''' NSDL through Pool are each 4 ASCII characters, not numeric fields, so a value longer
        ''' than four characters cannot be held: setting GetQty to "12345" stores "1234".
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
           Public NSDL() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Public CDSL() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Public MF() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
           Public Expt() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
           Public Collateral() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
           Public BSE() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Public Qty() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
           Public TotQty() As Byte
        ''' <summary>
        ''' AvgPrice falls at offset 286, which is even, so Pack 2 adds no padding before it.
        ''' </summary>
        Public AvgPrice As Single
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Public NBFC() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Public Pool() As Byte
        Public CLSPrice As Single
        Public TotValue As Double
        Public HC As Single
        Public AdjVal As Double


        ''' <summary>
        ''' These identifier widths (50, 100, 100) match BaseClientHoldingsFields, so the first 250
        ''' bytes of both holdings records have the same layout.
        ''' </summary>
        Public Property GetCustomerID() As String
            Get
                Return Byte2String(_CustomerID)
            End Get
            Set(ByVal value As String)
                _CustomerID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        Public Property GetScripID() As String
            Get
                Return Byte2String(_ScripID)
            End Get
            Set(ByVal value As String)
                _ScripID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property
        Public Property GetScripName() As String
            Get
                Return Byte2String(_ScripName)
            End Get
            Set(ByVal value As String)
                _ScripName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property
        ''' <summary>
        ''' Each 4-byte property below follows the same PadRight(5).Remove(4) rule, so an empty
        ''' value becomes four spaces.
        ''' </summary>
        Public Property GetNSDL() As String
            Get
                Return Byte2String(NSDL)
            End Get
            Set(ByVal value As String)
                NSDL = System.Text.Encoding.ASCII.GetBytes(value.PadRight(5).Remove(4))
            End Set
        End Property

        Public Property GetCDSL() As String
            Get
                Return Byte2String(CDSL)
            End Get
            Set(ByVal value As String)
                CDSL = System.Text.Encoding.ASCII.GetBytes(value.PadRight(5).Remove(4))
            End Set
        End Property

        Public Property GetMF() As String
            Get
                Return Byte2String(MF)
            End Get
            Set(ByVal value As String)
                MF = System.Text.Encoding.ASCII.GetBytes(value.PadRight(5).Remove(4))
            End Set
        End Property


        Public Property GetExpt() As String
            Get
                Return Byte2String(Expt)
            End Get
            Set(ByVal value As String)
                Expt = System.Text.Encoding.ASCII.GetBytes(value.PadRight(5).Remove(4))
            End Set
        End Property

        Public Property GetCollateral() As String
            Get
                Return Byte2String(Collateral)
            End Get
            Set(ByVal value As String)
                Collateral = System.Text.Encoding.ASCII.GetBytes(value.PadRight(5).Remove(4))
            End Set
        End Property

        Public Property GetBSE() As String
            Get
                Return Byte2String(BSE)
            End Get
            Set(ByVal value As String)
                BSE = System.Text.Encoding.ASCII.GetBytes(value.PadRight(5).Remove(4))
            End Set
        End Property

        Public Property GetQty() As String
            Get
                Return Byte2String(Qty)
            End Get
            Set(ByVal value As String)
                Qty = System.Text.Encoding.ASCII.GetBytes(value.PadRight(5).Remove(4))
            End Set
        End Property
        Public Property GetTotQty() As String
            Get
                Return Byte2String(TotQty)
            End Get
            Set(ByVal value As String)
                TotQty = System.Text.Encoding.ASCII.GetBytes(value.PadRight(5).Remove(4))
            End Set
        End Property
        Public Property GetNBFC() As String
            Get
                Return Byte2String(NBFC)
            End Get
            Set(ByVal value As String)
                NBFC = System.Text.Encoding.ASCII.GetBytes(value.PadRight(5).Remove(4))
            End Set
        End Property
        Public Property GetPool() As String
            Get
                Return Byte2String(Pool)
            End Get
            Set(ByVal value As String)
                ' Pool is the last text field, just before CLSPrice. Changing its width shifts
                ' every numeric field after it.
                Pool = System.Text.Encoding.ASCII.GetBytes(value.PadRight(5).Remove(4))
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' The client's dashboard form names the client reports it asks for in stClientRequest.iReport;
    ''' the data layer reads the same values (ClsDashBoard.getClientData: 2 HL, 3 CO, 4 BN, 5 PL).
    ''' </summary>
    Public Class frmDashBoard
        ''' <summary>
        ''' No member has the value 0 or 1, so a default eDBClientReport of 0 matches no named
        ''' report.
        ''' </summary>
        Public Enum eDBClientReport
            HL = 2
            CO = 3
            BN = 4
            PL = 5
        End Enum
    End Class

End Class
