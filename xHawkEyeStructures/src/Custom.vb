' Maps trading segments to and from one-letter exchange and exchange-type codes, builds labelled
' segment lists for pickers (optionally filtered through the viewing permissions in GlobalVars),
' and defines fixed-layout structures for master-download and tick-data messages. A segment is
' written as a pair of letters, such as "N" and "D" for NSEFO: GetExch and GetExchType produce the
' pair, GetSegment(String, String) reads it back, and GetSegmentFilt turns it into a row-filter
' expression. GetAllSegments builds a fresh array on every call, and the description lookup and
' every GetAllSegmentsAllowed overload scan that array, so it is the one list that decides which
' segments the pickers can offer. The structures store text as fixed-width ASCII byte arrays and
' decimals as scaled integers behind properties, so each record marshals to a fixed byte size.
Imports ClassLibrary
Imports System.Runtime.InteropServices
Imports ClientServer
Public Module Custom
#Region "Class Varaibles"
    ''' <summary>
    ''' Byte-backed, so it takes one byte where ScripDetails marshals it as U1 for its Exchange
    ''' field.
    ''' </summary>
    Public Enum ExchangeEnum As Byte
        All = 0
        NSE = 1
        BSE = 2
    End Enum

    ''' <summary>
    ''' Byte-backed like ExchangeEnum; it fills ScripDetails.ExchangeType as a single unsigned byte.
    ''' </summary>
    Public Enum ExchangeTypeEnum As Byte
        All = 0
        Cash = 1
        FO = 2
    End Enum

    ''' <summary>
    ''' Backed by Short, so every structure field of this type marshals as two bytes. Many names are
    ''' aliases that share a value, so a comparison by value cannot tell them apart, and ToString on
    ''' a shared value may return any of its names. UCE and UCXCOMM both hold 12.
    ''' </summary>
    Public Enum ExchSegment As Short
        None = -1
        NSECash = 0
        BSECash = 1
        NSEFO = 2
        NSEFNO = NSEFO
        NSECurr = 3
        IRF = NSECurr
        MCXComm = 4
        MCX = MCXComm
        MCXCurr = 5
        MCXSX = MCXCurr
        NCDEXComm = 6
        NCDEX = NCDEXComm
        ICEXComm = 7
        BSEFO = 8
        ACEComm = 9
        NSEL = 10
        NCME = 11
        UCE = 12
        UCXCOMM = 12
        MCXSXCASH = 13
        MCXSXFNO = 14
        DGCEX = 15
        BSECURR = 16
        NSEComm = 17
        NCOMM = NSEComm
        BSEComm = 18
        BCOMM = BSEComm
        ''' <summary>
        ''' Segments takes 19, one above the highest value listed in GetAllSegments, and it does not
        ''' appear in that list.
        ''' </summary>
        Segments = 19
        IPSTA = 20
        ''' <summary>
        ''' Other names the callers give the segments above (trade imports, SPAN reads, token offsets).
        ''' </summary>
        NSE = NSECash
        CASH = NSECash
        BSE = BSECash
        FO = NSEFO
        FNO = NSEFO
        ncFNO = NSEFO
        FNSe = NSECurr
        CURR = NSECurr
        ncCURR = NSECurr
        mcCOMM = MCXComm
        BSEFNO = BSEFO
        bfFNO = BSEFO
        ICEX = ICEXComm
        NSELSPOT = NSEL
        nmCOMM = NCME
        MCXSXTD = MCXSXFNO
        DGCX = DGCEX
        dgmcfno = DGCEX
        bfBSECURR = BSECURR
        NGCOMM = NSEComm
        ncCOMM = NSEComm
        bgBSECOMM = BSEComm
        BullionIndia = BSEComm
        ''' <summary>
        ''' Segments the callers name with no counterpart above; each has a value of its own.
        ''' </summary>
        SLBM = 21
        NSECM = 22
        NSECDS = 23
        MCXEQ = 24
        BSESX = 25
        cSCOM = 26
        cSCURR = 27
        NCO = 28
        BCO = 29
        NCDEXMCXCOMM = 30
        NSEF_GOLD = 31
        BSECommodities = 32
        MCommx = 33
        MCXCommStar = 34
        MCXCurrStar = 35
        MCXCOMMFUT = 36
        NSEFUT = 37
        BSEFUT = 38
        MCXFUT = 39
        NSECurFUT = 40
        ''' <summary>
        ''' Values -2 to -8 lie below None. GetAllSegments lists none of them, and the permission
        ''' filters below drop any value under zero unless it is explicitly let through.
        ''' </summary>
        All = -2
        AllCash = -3
        AllNSE = -4
        AllCashFNO = -5
        AllComm = -6
        AllCurr = -7
        AllFNO = -8
    End Enum
#End Region

#Region "GetSegment related Functions"

    ''' <summary>
    ''' Gives the first letter of the Exch/ExchType pair that GetSegment(String, String) reads back.
    ''' Segments with no branch here, such as ACEComm or DGCEX, fall out of the If, and the function
    ''' returns the default Char, Chr(0). A caught exception returns Chr(0) the same way.
    ''' </summary>
    Public Function GetExch(ByVal Segment As ExchSegment) As Char
        Try
            If Segment = ExchSegment.NSECash Or Segment = ExchSegment.NSEFO Or Segment = ExchSegment.NSECurr Or Segment = ExchSegment.NCDEXComm Or Segment = ExchSegment.NSEComm Then
                Return "N"
            ElseIf Segment = ExchSegment.BSECash Or Segment = ExchSegment.BSECURR Or Segment = ExchSegment.BSEFO Or Segment = ExchSegment.BSEComm Then
                Return "B"
            ElseIf Segment = ExchSegment.ICEXComm Then
                Return "I"
            ElseIf Segment = ExchSegment.MCXComm Or Segment = ExchSegment.MCXCurr Then
                Return "M"
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Gives the second letter of the pair. For example, NSEFO gives "D", and with GetExch's "N"
    ''' the call GetSegment("N", "D") returns NSEFO again. NCDEXComm gives "M", and GetSegment maps
    ''' "N" with "M" back to NCDEXComm. Segments with no branch here, BSEFO among them, return
    ''' Chr(0).
    ''' </summary>
    Public Function GetExchType(ByVal Segment As ExchSegment) As Char
        Try
            If Segment = ExchSegment.NSECash Or Segment = ExchSegment.BSECash Then
                Return "C"
            ElseIf Segment = ExchSegment.NSEFO Then
                Return "D"
            ElseIf Segment = ExchSegment.NSECurr Or Segment = ExchSegment.MCXCurr Then
                Return "U"
            ElseIf Segment = ExchSegment.ICEXComm Or Segment = ExchSegment.MCXComm Or Segment = ExchSegment.NCDEXComm Or Segment = ExchSegment.BSEComm Then
                Return "M"
            ElseIf Segment = ExchSegment.NSEComm Then
                Return "G"
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Builds a new 20-entry array of value/description pairs on each call. Entry 0 is None,
    ''' labelled "All Segments", and the rest follow in ascending value from 0 to 18. A segment
    ''' added here becomes visible to the description lookup and to every GetAllSegmentsAllowed
    ''' overload.
    ''' </summary>
    Public Function GetAllSegments() As Object()
        Try
            ' An upper bound of 19 gives 20 slots. A slot left unfilled stays Nothing, so the
            ' .Value reads in the scanners would throw, and their Catch blocks would turn that
            ' into an empty or blank result.
            Dim oSeg(19) As Object

            oSeg(0) = New clsValDescPair(ExchSegment.None, "All Segments")
            oSeg(1) = New clsValDescPair(ExchSegment.NSECash, "NSE Cash")
            oSeg(2) = New clsValDescPair(ExchSegment.BSECash, "BSE Cash")
            oSeg(3) = New clsValDescPair(ExchSegment.NSEFO, "NSE Derivatives")
            oSeg(4) = New clsValDescPair(ExchSegment.NSECurr, "NSE Currency")

            oSeg(5) = New clsValDescPair(ExchSegment.MCXComm, "MCX Commodities")
            oSeg(6) = New clsValDescPair(ExchSegment.MCXCurr, "MCX Currency")
            oSeg(7) = New clsValDescPair(ExchSegment.NCDEXComm, "NCDEX Commodities")
            oSeg(8) = New clsValDescPair(ExchSegment.ICEXComm, "ICEX Commodities")

            oSeg(9) = New clsValDescPair(ExchSegment.BSEFO, "BSE Derivatives")
            oSeg(10) = New clsValDescPair(ExchSegment.ACEComm, "ACE Commodities")
            oSeg(11) = New clsValDescPair(ExchSegment.NSEL, "NSEL")
            oSeg(12) = New clsValDescPair(ExchSegment.NCME, "NCME")
            oSeg(13) = New clsValDescPair(ExchSegment.UCE, "UCE")
            oSeg(14) = New clsValDescPair(ExchSegment.MCXSXCASH, "MCX SX Cash")
            oSeg(15) = New clsValDescPair(ExchSegment.MCXSXFNO, "MCX SX Derivatives")
            oSeg(16) = New clsValDescPair(ExchSegment.DGCEX, "DGCX")
            oSeg(17) = New clsValDescPair(ExchSegment.BSECURR, "BSE Currency")
            oSeg(18) = New clsValDescPair(ExchSegment.NSEComm, "NSE Commodities")
            oSeg(19) = New clsValDescPair(ExchSegment.BSEComm, "BSE Commodities")

            Return oSeg
        Catch ex As Exception
            ErrorLog(ex)
            ' An empty String array converts to Object() through array covariance, so callers
            ' receive zero entries rather than Nothing.
            Return New String() {}
        End Try
    End Function
    ''' <summary>
    ''' Checks the pairs in order and returns the first match. Both "X" and "M" after "N" give
    ''' NCDEXComm, and ("M", "U") gives MCXCurr. Any pair not listed, and any exception, returns
    ''' None (-1).
    ''' </summary>
    Public Function GetSegment(ByVal sExch As String, ByVal sExchType As String) As ExchSegment
        Try
            If sExch = "N" And sExchType = "C" Then
                Return ExchSegment.NSECash
            ElseIf sExch = "B" And sExchType = "C" Then
                Return ExchSegment.BSECash
            ElseIf sExch = "B" And sExchType = "D" Then
                Return ExchSegment.BSEFO
            ElseIf sExch = "N" And sExchType = "D" Then
                Return ExchSegment.NSEFO
            ElseIf sExch = "N" And sExchType = "U" Then
                Return ExchSegment.NSECurr
            ElseIf sExch = "I" And sExchType = "M" Then
                Return ExchSegment.ICEXComm
            ElseIf sExch = "M" And sExchType = "M" Then
                Return ExchSegment.MCXComm
            ElseIf sExch = "N" And (sExchType = "X" Or sExchType = "M") Then
                Return ExchSegment.NCDEXComm
            ElseIf sExch = "M" And sExchType = "U" Then
                Return ExchSegment.MCXCurr
            ElseIf sExch = "N" And sExchType = "G" Then
                Return ExchSegment.NSEComm
            ElseIf sExch = "B" And sExchType = "M" Then
                Return ExchSegment.BSEComm
            Else
                Return ExchSegment.None
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Return ExchSegment.None
        End Try
    End Function

    ''' <summary>
    ''' Returns the enum name of the decoded segment; for example, ("N", "C") gives "NSECash" and an
    ''' unknown pair gives "None". For values that carry aliases, such as NSEFO, the text is
    ''' whichever name Enum.ToString picks for that value.
    ''' </summary>
    Public Function GetSegmentName(ByVal sExch As String, ByVal sExchType As String) As String
        Try
            Return GetSegment(sExch, sExchType).ToString
        Catch ex As Exception
            ErrorLog(ex)
            Return ExchSegment.None.ToString
        End Try
    End Function

    ''' <summary>
    ''' Scans GetAllSegments and compares each entry's Value, converted through Conv2Int, with
    ''' Segment. For example, NSECurr (3) matches entry 4 and returns "NSE Currency", and None
    ''' returns "All Segments". A segment missing from the list, such as SLBM, and any exception
    ''' both leave the result as the empty string.
    ''' </summary>
    Public Function GetSegment(ByVal Segment As ExchSegment) As String
        Dim seg = String.Empty
        Try
            Dim oSeg = GetAllSegments()
            For i = 0 To oSeg.GetUpperBound(0)
                If Conv2Int(DirectCast(oSeg(i), clsValDescPair).Value) = Segment Then
                    seg = DirectCast(oSeg(i), clsValDescPair).Description
                    Exit For
                End If
            Next i
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return seg
    End Function

    ''' <summary>
    ''' Format "L" decodes the row's letters into an enum name, so Exch "N" with Exchtype "U" gives
    ''' "NSECurr". Any other format joins the letters as they are and gives "NU". DataRow column
    ''' lookup by name ignores case when the name is unambiguous, so "Exch" and "exch" reach the
    ''' same column. A missing column throws, and the Catch returns the empty string.
    ''' </summary>
    Public Function GetSegmentName(ByVal dr As DataRow, ByVal SegmentFormat As String) As String
        Dim Segment = String.Empty
        Try
            If SegmentFormat = "L" Then
                Segment = GetSegmentName(dr("Exch").ToString(), dr("Exchtype").ToString())
            Else
                Segment = dr("exch").ToString() + dr("exchtype").ToString()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return Segment
    End Function

    ''' <summary>
    ''' Indexes a fixed array of eleven names, so 3 gives "NSECurr". An index outside 0 to 10 throws
    ''' IndexOutOfRangeException, which is caught and returns the empty string.
    ''' </summary>
    Public Function GetSegmentName(ByVal iSeg As Integer) As String
        Try
            Dim sSegDesc() As String = {"NSECash", "BSECash", "NSEFO", "NSECurr", "MCXComm", "MCXCurr", "NCDEXComm", "ICEXComm", "BSEFO", "ACEComm", "DGCX"}
            Return sSegDesc(iSeg)
        Catch ex As Exception
            ErrorLog(ex)
            Return String.Empty
        End Try
    End Function

#Region " Get All Segments "
    ''' <summary>
    ''' Keeps, in list order, each entry for which SegDenied with cVIEWING returns False and whose
    ''' value is zero or more. The second test drops the "All Segments" entry for None.
    ''' </summary>
    Function GetAllSegmentsAllowed(ByVal gblVar As GlobalVars) As Object()
        Try
            ' Purpose:   This function returns all permitted segments
            Dim i As Integer
            Dim iSegments As Integer

            iSegments = gblVar.Seg4Viewing

            Dim oSeg = GetAllSegments()
            Dim asSegments() As Object = {}
            For i = 0 To oSeg.Length - 1
                ' AndAlso puts the permission call first, so SegDenied is consulted for every
                ' entry, None included, before the sign test removes None.
                If gblVar.SegDenied(GlobalVars.cVIEWING, DirectCast(oSeg(i), clsValDescPair).Value) = False AndAlso Conv2Int(DirectCast(oSeg(i), clsValDescPair).Value) >= 0 Then
                    ' The array grows by one slot per match, and Preserve keeps earlier items.
                    ' After three matches the length is 3, and the next match makes it 4 and is
                    ' stored at index 3.
                    ReDim Preserve asSegments(asSegments.Length)
                    asSegments(asSegments.Length - 1) = oSeg(i)
                End If
            Next i

            Return asSegments
        Catch ex As Exception
            ErrorLog(ex)
            Return {}
        End Try

    End Function
    ''' <summary>
    ''' Values are distinct in GetAllSegments, so the result has at most one entry: the one whose
    ''' value equals iSegShow, provided it is not denied. For example, 2 gives {NSE Derivatives} or
    ''' an empty array. There is no sign test here, so -1 can return the "All Segments" entry.
    ''' </summary>
    Function GetAllSegmentsAllowed(ByVal gblVar As GlobalVars, ByVal iSegShow As Int16) As Object()
        ' Purpose:   This function returns all permitted segments
        Try
            Dim i As Integer

            Dim asSegments() As Object = {}
            Dim oSeg = GetAllSegments()
            For i = 0 To oSeg.Length - 1
                If gblVar.SegDenied(GlobalVars.cVIEWING, DirectCast(oSeg(i), clsValDescPair).Value) = False AndAlso CShort(DirectCast(oSeg(i), clsValDescPair).Value) = iSegShow Then
                    ReDim Preserve asSegments(asSegments.Length)
                    asSegments(asSegments.Length - 1) = oSeg(i)
                End If
            Next i
            Return asSegments
        Catch ex As Exception
            ErrorLog(ex)
            Return {}
        End Try

    End Function

    ''' <summary>
    ''' Works like the first overload but also lets through a negative entry whose value equals
    ''' iSeg2Ignore. The only negative value in the list is None, so passing None puts "All
    ''' Segments" at the front when it is not denied. Any other argument gives the same result as
    ''' the first overload, because OrElse only reaches the comparison for negative entries.
    ''' </summary>
    Function GetAllSegmentsAllowed1(ByVal gblVar As GlobalVars, ByVal iSeg2Ignore As ExchSegment) As Object()
        ' Purpose:   This function returns all permitted segments
        Try
            Dim i As Integer

            Dim asSegments() As Object = {}
            Dim oSeg = GetAllSegments()
            For i = 0 To oSeg.Length - 1
                ' The OrElse part is grouped in parentheses, so the permission test applies both
                ' to non-negative entries and to the entry let through by iSeg2Ignore.
                If gblVar.SegDenied(GlobalVars.cVIEWING, DirectCast(oSeg(i), clsValDescPair).Value) = False AndAlso (Conv2Int(DirectCast(oSeg(i), clsValDescPair).Value) >= 0 OrElse iSeg2Ignore = CShort(DirectCast(oSeg(i), clsValDescPair).Value)) Then
                    ReDim Preserve asSegments(asSegments.Length)
                    asSegments(asSegments.Length - 1) = oSeg(i)
                End If
            Next i
            Return asSegments
        Catch ex As Exception
            ErrorLog(ex)
            Return {}
        End Try

    End Function
    ''' <summary>
    ''' Copies all 20 entries with no permission check, None included, so the result matches
    ''' GetAllSegments in content and order.
    ''' </summary>
    Function GetAllSegmentsAllowed() As Object()
        Try
            Dim i As Integer

            Dim asSegments() As Object = {}
            Dim oSeg = GetAllSegments()
            For i = 0 To oSeg.Length - 1
                ReDim Preserve asSegments(asSegments.Length)
                asSegments(asSegments.Length - 1) = oSeg(i)
            Next i
            Return asSegments
        Catch ex As Exception
            ErrorLog(ex)
            Return {}
        End Try

    End Function
    ''' <summary>
    ''' Holds a nine-entry list with BSEFO last at index 8, one place earlier than in
    ''' GetAllSegments. The lookups in this module scan GetAllSegments, not this list.
    ''' </summary>
    Function GetAllSegments1() As Object()
        Try
            Dim oSeg(8) As Object

            oSeg(0) = New clsValDescPair(ExchSegment.None, "All Segments")
            oSeg(1) = New clsValDescPair(ExchSegment.NSECash, "NSE Cash")
            oSeg(2) = New clsValDescPair(ExchSegment.BSECash, "BSE Cash")
            oSeg(3) = New clsValDescPair(ExchSegment.NSEFO, "NSE Derivatives")
            oSeg(4) = New clsValDescPair(ExchSegment.NSECurr, "NSE Currency")
            oSeg(5) = New clsValDescPair(ExchSegment.MCXComm, "MCX Commodities")
            oSeg(6) = New clsValDescPair(ExchSegment.MCXCurr, "MCX Currency")
            oSeg(7) = New clsValDescPair(ExchSegment.NCDEXComm, "NCDEX Commodities")
            oSeg(8) = New clsValDescPair(ExchSegment.BSEFO, "BSE Derivatives")

            Return oSeg
        Catch ex As Exception
            ErrorLog(ex)
            Return New String() {}
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Returns a DataTable/DataView filter expression that quotes each letter. For example, NSEFO
    ''' gives "Exch='N' and Exchtype='D'". Segments without a branch return an empty string, and an
    ''' empty RowFilter does not filter out any rows.
    ''' </summary>
    Public Function GetSegmentFilt(ByVal Segment As ExchSegment) As String
        If Segment = ExchSegment.NSECash Then
            Return "Exch='N' and Exchtype='C'"
        ElseIf Segment = ExchSegment.BSECash Then
            Return "Exch='B' and Exchtype='C'"
        ElseIf Segment = ExchSegment.NSEFO Then
            Return "Exch='N' and Exchtype='D'"
        ElseIf Segment = ExchSegment.NSECurr Then
            Return "Exch='N' and Exchtype='U'"
        ElseIf Segment = ExchSegment.MCXComm Then
            Return "Exch='M' and Exchtype='M'"
        ElseIf Segment = ExchSegment.MCXCurr Then
            Return "Exch='M' and Exchtype='U'"
        ElseIf Segment = ExchSegment.NCDEXComm Then
            Return "Exch='N' and Exchtype='M'"
        ElseIf Segment = ExchSegment.ICEXComm Then
            Return "Exch='I' and Exchtype='M'"
        ElseIf Segment = ExchSegment.ACEComm Then
            ' ACEComm gets the letter pair A/M here. GetSegment(String, String) has no branch for
            ' that pair.
            Return "Exch='A' and ExchType='M'"
        Else
            Return String.Empty
        End If
    End Function
#End Region

#Region " Structures "

    ''' <summary>
    ''' Pack 1 leaves no padding, so the record is 43 bytes: ScripCode 4, the two enums 1 each,
    ''' Series 2, Symbol 10, five flag bytes, MasterUpdatedOn 4, and four price fields of 4 each.
    ''' Serializable lets formatter-based serialization handle it as well.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1), Serializable()> _
    Public Structure ScripDetails
        Dim ScripCode As Integer
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.U1)> Dim Exchange As ExchangeEnum
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.U1)> Dim ExchangeType As ExchangeTypeEnum
        ''' <summary>
        ''' Two ASCII bytes on the wire. The getter's Trim removes only the space padding that the
        ''' setter adds.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Private pSeries() As Byte
        Property Series() As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(pSeries))
            End Get
            Set(ByVal Value As String)
                ' A value shorter than two characters is padded with spaces, so "E" is stored as
                ' "E ", and the getter reads it back as "E". ASCII encoding writes any non-ASCII
                ' character as '?'.
                pSeries = System.Text.Encoding.ASCII.GetBytes(Value.PadRight(2))
            End Set
        End Property
        ''' <summary>
        ''' Ten ASCII bytes, space-padded by the setter in the same way as Series and trimmed on
        ''' read.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Private pSymbol() As Byte
        Property Symbol() As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(pSymbol))
            End Get
            Set(ByVal Value As String)
                pSymbol = System.Text.Encoding.ASCII.GetBytes(Value.PadRight(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.U1)> Public Category As Byte
        <MarshalAs(UnmanagedType.U1)> Public HairCut As Byte
        <MarshalAs(UnmanagedType.U1)> Public AllowedInMaster As Byte
        <MarshalAs(UnmanagedType.U1)> Public AllowedToTrade As Byte
        <MarshalAs(UnmanagedType.U1)> Public TradeToTrade As Byte
        Public MasterUpdatedOn As UInt32

        ''' <summary>
        ''' Prices here are raw UInt32 values with no scaling property, unlike the hundredths
        ''' properties in the download records.
        ''' </summary>
        Public Open As UInt32
        Public PreviousClose As UInt32
        Public High As UInt32
        Public Low As UInt32
    End Structure

    ''' <summary>
    ''' Pack 1 gives 36 bytes: the 8-byte date followed by seven UInt32 fields. TickDataResponse
    ''' carries fifty of these.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure Tick_Data

        Private _TickDt As Double
        ' The date travels as an OLE date (8 bytes, as a marshalled Date would).
        Property TickDt As Date
            Get
                ' The value round-trips through FromOADate and ToOADate, and the fractional day
                ' carries the time. An unset field of 0 reads as the OLE date origin.
                Return Date.FromOADate(_TickDt)
            End Get
            Set(value As Date)
                _TickDt = value.ToOADate
            End Set
        End Property
        Public LastRate As UInt32
        Public LastQty As UInt32
        Public LastTime As UInt32 'Time
        Public TotalQty As UInt32
        Public ATP As UInt32
        Public High As UInt32
        Public Low As UInt32
    End Structure

    ''' <summary>
    ''' Holds the permitted segments as a bitmask in one Int32, with the bit index equal to the
    ''' segment value, plus a start date in the same encoding used by the master records.
    ''' </summary>
    Public Structure IncrMasterDownloadRequest
        Dim _SegPermitted As Integer
        Dim _FromDate As Integer

        Property SegPermitted(ByVal Segment As ExchSegment) As Boolean
            Get
                ' For example, with _SegPermitted at 10 (binary 1010), NSECurr (3) tests mask 8
                ' and reads True, BSECash (1) tests mask 2 and reads True, and NSECash (0) tests
                ' mask 1 and reads False.
                Return (_SegPermitted And CInt(2 ^ Segment)) <> 0
            End Get
            Set(ByVal Value As Boolean)
                ' 2 ^ Segment is computed as a Double and then passed to CInt. Segments 0 to 30
                ' fit, while 31 and above overflow CInt and throw OverflowException. Negative
                ' segments give a fraction that CInt rounds to 0, so the getter always reports
                ' False for them.
                _SegPermitted = Convert2int32(_SegPermitted, CInt(2 ^ Segment), Value)
            End Set
        End Property

        Property FromDate() As Date
            Get
                ' The stored Int32 is whatever SecondsFrom1980 returned. Reading it through
                ' SecondsFrom1980ToDt is what lets the date round-trip.
                Return SecondsFrom1980ToDt(_FromDate)
            End Get
            Set(ByVal value As Date)
                _FromDate = SecondsFrom1980(value)
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Pack 2 gives 20 bytes: Symbol at offsets 0 to 9, MktLot at 10, Expiry at 14, and ContractID
    ''' at 18.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure FNOMasterSummArray
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Private _Symbol() As Byte
        Property Symbol() As String
            Get
                ' Null bytes are removed before trimming because Trim drops spaces only, so an
                ' all-zero field reads as an empty string, and so does a field never set.
                If _Symbol Is Nothing Then Return ""
                Return Trim(System.Text.Encoding.ASCII.GetString(_Symbol).Replace(vbNullChar, ""))
            End Get
            Set(ByVal Value As String)
                ' PadRight(11) followed by Remove(10) always yields exactly ten characters.
                ' "NIFTY" becomes "NIFTY" plus five spaces, and a twelve-character symbol keeps
                ' only its first ten.
                _Symbol = System.Text.Encoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property
        Public MktLot As UInt32
        Public Expiry As UInt32
        Public ContractID As UInt16

    End Structure

    ''' <summary>
    ''' Marshals as the two-byte Short Segment followed by 500 records of 20 bytes, 10002 bytes in
    ''' all. The SizeConst is written as the literal 500, so it and cNOOFRECS must change together.
    ''' Details must hold exactly that many elements before marshalling out, or the marshaller
    ''' rejects the embedded array.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure FNOMasterSumm
        Public Const cNOOFRECS As Integer = 500
        Dim Segment As ExchSegment
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=500)> Public Details() As FNOMasterSummArray
    End Structure

    ''' <summary>
    ''' Holds 500 records of 32 bytes each, 16000 bytes, with the same rule that the literal
    ''' SizeConst and cNOOFRECS must agree.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure FNOMasterDet
        Public Const cNOOFRECS As Integer = 500
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=500)> Public Details() As FNOMasterDetArray
    End Structure

    ''' <summary>
    ''' Pack 2 gives 32 bytes: ContractID 2, ScripCode 4, StrikeRate 4, PreviousClose 4, TickSize 2,
    ''' CPType 2 and UnderlyingType 1, then one padding byte that puts RecordUpdatedOn at offset 20,
    ''' followed by the two Int32 multipliers.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure FNOMasterDetArray
        Public ContractID As UInt16        'Unique for every Symbol-Expiry Combination(Tripple)
        Public ScripCode As UInt32
        Private _StrikeRate As UInt32    'F10.4
        ''' <summary>
        ''' Stored in hundredths. Setting 1520.5 stores 152050, and reading divides by 100.0 to give
        ''' 1520.5 again.
        ''' </summary>
        Property StrikeRate() As Single
            Get
                Return Conv2Sng(_StrikeRate / 100.0)
            End Get
            Set(ByVal value As Single)
                _StrikeRate = Conv2UInt(value * 100)
            End Set
        End Property
        Private _PreviousClose As UInt32    'F
        ''' <summary>
        ''' Uses the same hundredths scaling as StrikeRate, so 245.75 is held as 24575.
        ''' </summary>
        Property PreviousClose() As Single
            Get
                Return Conv2Sng(_PreviousClose / 100.0)
            End Get
            Set(ByVal value As Single)
                _PreviousClose = Conv2UInt(value * 100)
            End Set
        End Property
        Private _TickSize As UInt16
        ''' <summary>
        ''' The scale depends on the segment argument. NSECurr and MCXCurr use 10000, so 0.0025 is
        ''' held as 25, and other segments use 100, so 0.05 is held as 5. Reading a raw 25 under
        ''' NSEFO gives 0.25, so the same segment must be passed on read and write. UInt16 caps the
        ''' raw value at 65535, which is 6.5535 for the currency segments and 655.35 otherwise.
        ''' </summary>
        Property TickSize(ByVal seg As ExchSegment) As Single
            Get
                If seg = ExchSegment.NSECurr OrElse seg = ExchSegment.MCXCurr Then
                    Return _TickSize / 10000.0
                Else
                    Return _TickSize / 100.0
                End If
            End Get
            Set(ByVal value As Single)
                If seg = ExchSegment.NSECurr OrElse seg = ExchSegment.MCXCurr Then
                    _TickSize = Conv2UShort(value * 10000)
                Else
                    _TickSize = Conv2UShort(value * 100)
                End If
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Private _CPType() As Byte
        Property CPType() As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(_CPType).Replace(vbNullChar, ""))
            End Get
            Set(ByVal Value As String)
                ' Always stores exactly two characters. "CE" stays as it is, and "C" becomes "C "
                ' and reads back as "C".
                _CPType = System.Text.Encoding.ASCII.GetBytes(Value.PadRight(3).Remove(2))
            End Set
        End Property
        Private _UnderlyingType As Byte
        Property UnderlyingType() As String
            Get
                ' One byte holds a character code. Setting "I" stores Asc("I") = 73 and reading
                ' gives Chr(73). Only the first character of a longer value is kept, Asc throws
                ' ArgumentException on an empty string, and an unset byte reads as Chr(0).
                Return Chr(_UnderlyingType)
            End Get
            Set(ByVal Value As String)
                _UnderlyingType = Asc(Value)
            End Set
        End Property
        Public RecordUpdatedOn As UInt32
        Public Multiplier As Int32
        Public PriceMultiplier As Int32
    End Structure

    ''' <summary>
    ''' Full is stored as a byte that the setter writes as 1 or 0. Any other byte value that arrives
    ''' reads as False.
    ''' </summary>
    Public Structure FNOMasterComplete
        Dim Segment As ExchSegment
        Private _Full As Byte
        Property Full() As Boolean
            Get
                Return _Full = 1
            End Get
            Set(ByVal Value As Boolean)
                If Value = True Then
                    _Full = 1
                Else
                    _Full = 0
                End If
            End Set
        End Property
    End Structure

#Region " Master Download Structures "
    ''' <summary>
    ''' Pairs a segment with an Int32 record size, which is carried as a plain field with no
    ''' conversion.
    ''' </summary>
    Public Structure MasterDownloadResponseSize
        Dim Segment As ExchSegment
        Dim RecdSize As Int32 ' Record size
    End Structure

    Public Structure MasterDownloadRequest
        Dim Segment As ExchSegment
    End Structure

    ''' <summary>
    ''' Carries 150 MasterDnldScripDetails per message, followed by the Full and DownloadComplete
    ''' flag bytes, and only a byte of 1 reads True. This SizeConst uses cNOOFRECS itself, so
    ''' changing the constant also changes the marshalled array length.
    ''' </summary>
    Public Structure MasterDownloadResponse
        Public Const cNOOFRECS As Integer = 150
        Dim Segment As ExchSegment
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNOOFRECS)> Public scripDetails() As MasterDnldScripDetails
        Private _Full As Byte
        Property Full() As Boolean
            Get
                Return _Full = 1
            End Get
            Set(ByVal Value As Boolean)
                If Value = True Then
                    _Full = 1
                Else
                    _Full = 0
                End If
            End Set
        End Property
        Private _DownloadComplete As Byte
        Property DownloadComplete() As Boolean
            Get
                Return _DownloadComplete = 1
            End Get
            Set(ByVal Value As Boolean)
                If Value = True Then
                    _DownloadComplete = 1
                Else
                    _DownloadComplete = 0
                End If
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Pack 1 gives 12 bytes: three UInt32 fields with no padding.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure RequestTickData
        Public ScripCode As UInt32
        Public TimeFrom As UInt32
        Public TimeTo As UInt32
    End Structure

    ''' <summary>
    ''' Stores text as fixed-width ASCII, prices and rates in hundredths, and dates as Int32 values
    ''' converted through SecondsFrom1980 and SecondsFrom1980ToDt. Each string getter removes null
    ''' bytes before trimming, so zero-filled fields read as empty strings.
    ''' </summary>
    Public Structure MasterDnldScripDetails
        Public ScripCode As UInt32
        Public MktLot As UInt32

        Private _PreviousClose As UInt32
        Property PreviousClose() As Single
            Get
                ' For example, 245.75 is stored as 24575 and read back by dividing by 100.0.
                Return Conv2Sng(_PreviousClose / 100.0)
            End Get
            Set(ByVal value As Single)
                _PreviousClose = Conv2UInt(value * 100)
            End Set
        End Property

        Private _TickSize As UInt16
        ''' <summary>
        ''' Always uses a scale of 100, with no segment argument as FNOMasterDetArray has, so 0.05
        ''' is held as 5 and a currency tick of 0.0025 cannot be represented.
        ''' </summary>
        Property TickSize() As Single
            Get
                Return _TickSize / 100.0
            End Get
            Set(ByVal value As Single)
                _TickSize = Conv2UShort(value * 100)
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Private _TradeForTrade() As Byte
        Property TradeForTrade() As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(_TradeForTrade).Replace(vbNullChar, ""))
            End Get
            Set(ByVal Value As String)
                _TradeForTrade = System.Text.Encoding.ASCII.GetBytes(Value.PadRight(3).Remove(2))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Private _Series() As Byte
        Property Series() As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(_Series).Replace(vbNullChar, ""))
            End Get
            Set(ByVal Value As String)
                ' Pads to three characters and cuts to two, so "EQ" stays "EQ" and "E" becomes "E
                ' ".
                _Series = System.Text.Encoding.ASCII.GetBytes(Value.PadRight(3).Remove(2))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Private _Symbol() As Byte
        Property Symbol() As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(_Symbol).Replace(vbNullChar, ""))
            End Get
            Set(ByVal Value As String)
                _Symbol = System.Text.Encoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property

        Private _FaceValue As UInt32
        ''' <summary>
        ''' Uses the same scaling as the prices, so a face value of 10 is held as 1000.
        ''' </summary>
        Property FaceValue() As Single
            Get
                Return _FaceValue / 100.0
            End Get
            Set(ByVal value As Single)
                _FaceValue = Conv2UInt(value * 100)
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=12)> Private _ISIN() As Byte
        Property ISIN() As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(_ISIN).Replace(vbNullChar, ""))
            End Get
            Set(ByVal Value As String)
                ' Always stores exactly twelve characters, the length of an ISIN, padding shorter
                ' values with spaces and truncating longer ones.
                _ISIN = System.Text.Encoding.ASCII.GetBytes(Value.PadRight(13).Remove(12))
            End Set
        End Property
        ''' <summary>
        ''' The backing Int32 fields for the dates are Public, so callers can read or write the raw
        ''' encoded value directly, bypassing the date conversion that the paired property applies.
        ''' </summary>
        Public _RecordDate As Int32
        Property RecordDate() As Date
            Get
                Return SecondsFrom1980ToDt(_RecordDate)
            End Get
            Set(ByVal value As Date)
                _RecordDate = SecondsFrom1980(value)
            End Set
        End Property
        Public _ExDate As Int32
        Property ExDate() As Date
            Get
                Return SecondsFrom1980ToDt(_ExDate)
            End Get
            Set(ByVal value As Date)
                _ExDate = SecondsFrom1980(value)
            End Set
        End Property
        Public _BCStartDt As Int32
        Property BCStartDt() As Date
            Get
                Return SecondsFrom1980ToDt(_BCStartDt)
            End Get
            Set(ByVal value As Date)
                _BCStartDt = SecondsFrom1980(value)
            End Set
        End Property
        Public _BCEndDt As Int32
        Property BCEndDt() As Date
            Get
                Return SecondsFrom1980ToDt(_BCEndDt)
            End Get
            Set(ByVal value As Date)
                _BCEndDt = SecondsFrom1980(value)
            End Set
        End Property
        Public _NDStartDt As Int32
        Property NDStartDt() As Date
            Get
                Return SecondsFrom1980ToDt(_NDStartDt)
            End Get
            Set(ByVal value As Date)
                _NDStartDt = SecondsFrom1980(value)
            End Set
        End Property
        Public _NDEndDt As Int32
        Property NDEndDt() As Date
            Get
                Return SecondsFrom1980ToDt(_NDEndDt)
            End Get
            Set(ByVal value As Date)
                _NDEndDt = SecondsFrom1980(value)
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=25)> Private _Purpose() As Byte
        Property Purpose() As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(_Purpose).Replace(vbNullChar, ""))
            End Get
            Set(ByVal Value As String)
                ' Always stores exactly 25 characters, using the same pad-and-remove rule as the
                ' other text fields.
                _Purpose = System.Text.Encoding.ASCII.GetBytes(Value.PadRight(26).Remove(25))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=5)> Private _Group() As Byte
        Property Group() As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(_Group).Replace(vbNullChar, ""))
            End Get
            Set(ByVal Value As String)
                ' Always stores exactly five characters.
                _Group = System.Text.Encoding.ASCII.GetBytes(Value.PadRight(6).Remove(5))
            End Set
        End Property

        Private _AllowedInPreopen As Byte
        Property AllowedInPreopen() As Boolean
            Get
                Return _AllowedInPreopen = 1
            End Get
            Set(ByVal Value As Boolean)
                ' Stores the flag as a byte, 1 for True and 0 for False. Any other incoming byte
                ' reads as False.
                If Value Then _AllowedInPreopen = 1 Else _AllowedInPreopen = 0
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Private _Category() As Byte
        Property Category() As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(_Category).Replace(vbNullChar, ""))
            End Get
            Set(ByVal Value As String)
                ' Category is ten characters of text here, whereas ScripDetails carries it as a
                ' single byte.
                _Category = System.Text.Encoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property

        Public _HairCut As Int16
        ''' <summary>
        ''' Stored in hundredths in a signed Int16. For example, 12.5 is held as 1250, and the
        ''' representable range is -327.68 to 327.67.
        ''' </summary>
        Property HairCut() As Single
            Get
                Return _HairCut / 100.0
            End Get
            Set(ByVal value As Single)
                _HairCut = Conv2Int16(value * 100)
            End Set
        End Property

        Public RecordUpdatedOn As UInt32

    End Structure

    ''' <summary>
    ''' Pack 2 layout: the two-byte Segment, then 100 ICEXMasterDnldArray records, then the Full and
    ''' DownloadComplete bytes, which read True only when they hold 1.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
   Public Structure ICEXMasterDnldResp
        Public Const cNOOFRECS As Integer = 100
        Dim Segment As ExchSegment
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNOOFRECS)> Public Details() As ICEXMasterDnldArray

        Private _Full As Byte
        Property Full() As Boolean
            Get
                Return _Full = 1
            End Get
            Set(ByVal Value As Boolean)
                If Value = True Then
                    _Full = 1
                Else
                    _Full = 0
                End If
            End Set
        End Property
        Private _DownloadComplete As Byte
        Property DownloadComplete() As Boolean
            Get
                Return _DownloadComplete = 1
            End Get
            Set(ByVal Value As Boolean)
                If Value = True Then
                    _DownloadComplete = 1
                Else
                    _DownloadComplete = 0
                End If
            End Set
        End Property
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
        Public Structure ICEXMasterDnldArray
        ''' <summary>
        ''' Each record carries its own two-byte segment ahead of ScripCode.
        ''' </summary>
        Dim Seg As Custom.ExchSegment
        Public ScripCode As UInt32

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> Private _Symbol() As Byte
        Property Symbol() As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(_Symbol).Replace(vbNullChar, ""))
            End Get
            Set(ByVal Value As String)
                ' Always stores exactly fifty characters, padding with spaces or truncating as
                ' needed.
                _Symbol = System.Text.Encoding.ASCII.GetBytes(Value.PadRight(51).Remove(50))
            End Set
        End Property
        Public MktLot As UInt32
        Public Expiry As UInt32
        Private _TickSize As UInt16
        Property TickSize() As Single
            Get
                Return _TickSize / 100.0
            End Get
            Set(ByVal value As Single)
                _TickSize = Conv2UShort(value * 100)
            End Set
        End Property

        Private _LastRate As UInt32    'F
        Property LastRate() As Single
            Get
                ' Stored in hundredths like PreviousClose, so 1234.56 is held as 123456.
                Return Conv2Sng(_LastRate / 100.0)
            End Get
            Set(ByVal value As Single)
                _LastRate = Conv2UInt(value * 100)
            End Set
        End Property
        Private _PreviousClose As UInt32    'F
        Property PreviousClose() As Single
            Get
                Return Conv2Sng(_PreviousClose / 100.0)
            End Get
            Set(ByVal value As Single)
                _PreviousClose = Conv2UInt(value * 100)
            End Set
        End Property
        Public RecordUpdatedOn As UInt32
        Public Multiplier As Int32
        Public PriceMultiplier As Int32

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=25)> Private _CommodityGRP() As Byte
        Property CommodityGRP() As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(_CommodityGRP).Replace(vbNullChar, ""))
            End Get
            Set(ByVal Value As String)
                ' Always stores exactly 25 characters.
                _CommodityGRP = System.Text.Encoding.ASCII.GetBytes(Value.PadRight(26).Remove(25))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Private _inst_name() As Byte
        Property inst_name() As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(_inst_name).Replace(vbNullChar, ""))
            End Get
            Set(ByVal Value As String)
                ' inst_name, Quotation_Unit and Price_Quotation each store exactly ten characters,
                ' using the same pad-and-remove rule.
                _inst_name = System.Text.Encoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Private _Quotation_Unit() As Byte
        Property Quotation_Unit() As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(_Quotation_Unit).Replace(vbNullChar, ""))
            End Get
            Set(ByVal Value As String)
                _Quotation_Unit = System.Text.Encoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Private _Price_Quotation() As Byte
        Property Price_Quotation() As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(_Price_Quotation).Replace(vbNullChar, ""))
            End Get
            Set(ByVal Value As String)
                _Price_Quotation = System.Text.Encoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Private _CPType() As Byte
        Property CPType() As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(_CPType).Replace(vbNullChar, ""))
            End Get
            Set(ByVal Value As String)
                _CPType = System.Text.Encoding.ASCII.GetBytes(Value.PadRight(3).Remove(2))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=25)> Private _UnderLying() As Byte
        Property UnderLying() As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(_UnderLying).Replace(vbNullChar, ""))
            End Get
            Set(ByVal Value As String)
                ' A 25-character text field, distinct from the one-byte UnderlyingType code in
                ' FNOMasterDetArray.
                _UnderLying = System.Text.Encoding.ASCII.GetBytes(Value.PadRight(26).Remove(25))
            End Set
        End Property
    End Structure
#End Region

    ''' <summary>
    ''' Pack 1 places the 43-byte ScripDetails directly after the header with no gap.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure ScripDetailResponse
        <MarshalAs(UnmanagedType.Struct)> Public MsgHeader As MSG_HEADER
        <MarshalAs(UnmanagedType.Struct)> Public ScripData As ScripDetails
    End Structure

    ''' <summary>
    ''' After the header the payload is Token 4, TotalTicks 4, NoOfRecords 2, fifty Tick_Data of 36
    ''' bytes each (1800), and one DownloadComplete byte, 1811 bytes in all. Fifty Data slots are
    ''' always marshalled, whatever NoOfRecords holds.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure TickDataResponse
        <MarshalAs(UnmanagedType.Struct)> Public MsgHeader As MSG_HEADER
        Public Token As UInt32
        Public TotalTicks As Int32 ' Total No.of Ticks
        Public NoOfRecords As Int16
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> Public Data() As Tick_Data
        ''' <summary>
        ''' A raw byte with no Boolean wrapper, unlike the download flags in the other response
        ''' structures.
        ''' </summary>
        Public DownloadComplete As Byte
    End Structure

    ''' <summary>
    ''' Pack 1 places the two UInt32 fields directly after the header.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure TickDataPktsCount
        <MarshalAs(UnmanagedType.Struct)> Public MsgHeader As MSG_HEADER
        Public ScripCode As UInt32
        Public pktsCnt As UInt32
    End Structure

#End Region

End Module
