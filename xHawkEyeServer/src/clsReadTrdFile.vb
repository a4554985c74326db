' Reads lines appended to an exchange trade, order or alert file since the offset last saved for
' its upload type, loads them into a SQL staging table, runs that type's stored procedure and, for
' many types, recomputes margins. The caller sets UploadType and FileName and calls ReadTrdFile.
' That method picks a field-width table and a start offset, turns each line into a row of string
' columns, checks the first line with ValidateTradeData and ValidateTradeDate, bulk-copies the
' rows and writes the end offset back to the module global it read. Events report progress,
' completion and stops, and per-type module counters decide whether a failed pass rewinds.
Imports System.IO
Imports xHawkEyeStructures.PointerStructures
Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeStructures.Custom
Imports ClassLibrary
Imports ClassLibrary.mdlCommon
Imports System.Data.SqlClient
Imports xSPAN.mdlSPAN

Public Class clsReadTrdFile

    ''' <summary>
    ''' Raised once when a pass begins and again from either catch block, so a handler sees a start
    ''' message and, on failure, an SQL or general error message.
    ''' </summary>
    Public Event ShowStatus(sMsg As String)
    ''' <summary>
    ''' The count sent is m_iLblCnt plus the rows gathered so far. For example, a base of 500 after
    ''' 30 rows reports 530. It is raised every tenth row and once more with the final row count
    ''' after a load.
    ''' </summary>
    Public Event UpdLineCount(iCnt As Long)
    ''' <summary>
    ''' Carries m_PrevData as sRemData, the text held back from a row, together with the row count
    ''' of the pass. It is raised on a zero-row pass, after a completed load, and with a count of 0
    ''' when the general catch rewinds the offset.
    ''' </summary>
    Public Event ReadComplete(obj As clsReadTrdFile, sRemData As String, iCount As Integer)
    ''' <summary>
    ''' Raised only when the first-line checks in ReadTrdFile fail. The pass then leaves through
    ''' Exit Try, so nothing is loaded and the offset global is not changed.
    ''' </summary>
    Public Event StopReading(obj As clsReadTrdFile)
    ''' <summary>
    ''' Raised only after the type's offset global has been set, either to the end of the lines just
    ''' loaded or back to the pass's start after an error, so a handler that persists offsets stores
    ''' the current value.
    ''' </summary>
    Public Event SaveLastReadPosn()
    ''' <summary>
    ''' Sends a DataTable read back from the staging table together with an exchange code. NSE
    ''' passes "N" and ICEX passes "B", and both only when gblPref.AutoSendTrades is True.
    ''' </summary>
    Public Event SendNewNSETrades2Client(dt As DataTable, ByVal sExch As String)
    ''' <summary>
    ''' ReadLineLog gets one line per pass with the type, a clock time and an offset. TrdReadLog,
    ''' declared next, gets millisecond-stamped lines around each truncate, bulk copy and procedure
    ''' call of the cases that use it.
    ''' </summary>
    Public Event ReadLineLog(ByVal sLog As String)
    Public Event TrdReadLog(ByVal sLog As String)
    ''' <summary>
    ''' Base value added to every count sent through UpdLineCount. It is set once by the constructor
    ''' and never changed afterwards.
    ''' </summary>
    Private m_iLblCnt As Long

    Private m_UploadType As eUploadType
    ''' <summary>
    ''' When this is empty or names no existing file, ReadTrdFile logs its start position and
    ''' returns without raising ReadComplete.
    ''' </summary>
    Private m_sFileName As String
    ''' <summary>
    ''' Text of a line that did not become a row. For BSE it is put in front of the next non-empty
    ''' line. For every type it is handed out through ReadComplete, so a caller can keep it between
    ''' instances through PrevData.
    ''' </summary>
    Private m_PrevData As String
    ''' <summary>
    ''' 0 means the trade-date check is still due for the next processed line. ReadTrdFile sets it
    ''' to 1 after that check passes, so later lines and later passes on the same instance skip the
    ''' check until the caller sets it back to 0.
    ''' </summary>
    Private m_iCurrState As Int32

    ''' <summary>
    ''' ReadTrdFile sets this from the upload type and passes it, directly or through Seg, to
    ''' CalcSpanExp. The ICEX case does not assign it, so for ICEX it keeps whatever value it
    ''' already had.
    ''' </summary>
    Private m_seg As ExchSegment

    Public Property UploadType() As eUploadType
        Get
            Return m_UploadType
        End Get
        Set(ByVal uploadType__1 As eUploadType)
            m_UploadType = uploadType__1
        End Set
    End Property
    Public Property FileName() As String
        Get
            Return m_sFileName
        End Get
        Set(ByVal value As String)
            m_sFileName = value
        End Set
    End Property
    ''' <summary>
    ''' Lets a caller seed the held-back text before a pass and read back what the pass left in it.
    ''' Only the BSE path prepends it to file lines.
    ''' </summary>
    Public Property PrevData() As String
        Get
            Return m_PrevData
        End Get
        Set(ByVal value As String)
            m_PrevData = value
        End Set
    End Property
    ''' <summary>
    ''' Setting this to 0 before a pass makes the first processed line go through ValidateTradeDate
    ''' again. ReadTrdFile only ever writes 1 to it, or 2 in the branch after the read loop.
    ''' </summary>
    Public Property CurrState() As Int32
        Get
            Return m_iCurrState
        End Get
        Set(ByVal value As Int32)
            m_iCurrState = value
        End Set
    End Property
    Public Property Seg() As ExchSegment
        Get
            Return m_seg
        End Get
        Set(ByVal value As ExchSegment)
            m_seg = value
        End Set
    End Property

    ''' <summary>
    ''' sLogFile is not kept by the constructor; only the label base used by UpdLineCount is stored.
    ''' </summary>
    Public Sub New(ByVal sLogFile As String, ByVal iLblCnt As Long)
        m_iLblCnt = iLblCnt
    End Sub

    ''' <summary>
    ''' One pass over the file, running from the saved offset to end of stream or to the row cap.
    ''' Each non-blank line becomes a DataTable row, the rows are loaded through the type's staging
    ''' table and procedure, and the offset global is advanced only after that succeeds. The state
    ''' argument is not read in the body. On a general exception, the type's failure counter decides
    ''' whether the offset global goes back to where the pass began.
    ''' </summary>
    Public Sub ReadTrdFile(ByVal state As Object)
        Dim iOldStartPosn As Long = 0
        Dim iNewStartPosn As Long = 0
        Dim iStartPosn As Long = 0
        Dim iCurrPosn As Long = 0
        Dim fs As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            RaiseEvent ShowStatus("Reading started")
            Dim iSecCount As Integer = SecondsFrom1980(Now)

            ' Each entry is a field width, and the number of entries is also the number of
            ' DataTable columns. For example, 25 entries give columns Col0 to Col24.
            Dim sColLen() As Int16 = Nothing
            ' Every case reads its start offset from its own module global, and the matching load
            ' case below writes the end offset back to that same global. Keeping each pair in step
            ' is what makes the next pass resume where this one stopped.
            Select Case m_UploadType
                Case eUploadType.NSE
                    m_seg = ExchSegment.NSECash
                    iStartPosn = g_iNCLinesRead
                    ' 25 widths. Field 19 of an NSE line is the one ValidateTradeDate reads as its
                    ' trade date.
                    sColLen = {16, 2, 10, 2, 25, 2, 2, 2, 5, 3, _
                               1, 9, 12, 1, _
                               10, 12, 1, _
                               4, 2, _
                               20, 20, 16, 5, _
                               20, 15}
                ' NFO and NSECDSBC share one width table and segment. NSECDSBC then switches its
                ' start to g_iNDPLinesRead, so the two types keep separate positions in their
                ' files.
                Case eUploadType.NFO, eUploadType.NSECDSBC
                    m_seg = ExchSegment.NSEFO
                    iStartPosn = g_iNDLinesRead
                    If m_UploadType = eUploadType.NSECDSBC Then iStartPosn = g_iNDPLinesRead
                    sColLen = {8, 2, 6, 10, 9, 10, 2, 25, 2, 3, 2, _
                               5, 3, _
                               1, 9, 12, _
                               1, 10, 12, _
                               5, 7, _
                               20, 20, 16, 5, _
                               20, 15}
                ' MCX lines reach the load step only when the stored offset passes the
                ' multiple-of-415 test in the MCX load case.
                Case eUploadType.MCX
                    m_seg = ExchSegment.MCXComm
                    iStartPosn = g_iMXLinesRead
                    sColLen = {10, 2, 2, 6, 10, 9, 2, 10, 2, 25, 2, 3, 2, 10, 2, _
                               1, 9, 12, _
                               1, 10, 12, _
                               12, 5, _
                               7, 20, 20, 15, _
                               5, 50, 20, 20, 15, _
                               12, 20, _
                               20, 10, 1}
                Case eUploadType.NCDEX
                    m_seg = ExchSegment.NCDEXComm
                    iStartPosn = g_iDXLinesRead
                    sColLen = {10, 2, 6, 10, 25, 10, 2, 25, 2, 3, 2, 10, 10, _
                               5, 9, 15, 10, 20, _
                               12, 5, _
                               10, 25, 25, 20, _
                               10, 20}
                ' MCXScrip gets widths and a start offset here, but there is no MCXScrip load case
                ' below, so its rows reach Case Else and its offset global is not advanced.
                Case eUploadType.MCXScrip
                    m_seg = ExchSegment.MCXComm
                    iStartPosn = g_iMXScripLinesRead
                    sColLen = {10, 12, 10, 10, 2, 10, 20, 5, 10, 10, _
                               10, 10, 10, 10, 10, 10, 10, 12, 10, 12, _
                               10, 10, 25, 10, 10, 10, 12, 12, 10, 10, _
                               10, 10, 10, 10, 10, 10, 10, 12, 10, 50, _
                               10, 12, 12, 50, 25, 10, 10, 10, 10, 10, _
                               10, 10, 10, 6, 12, 10, 10, 10, 10, 10, _
                               10, 10, 10, 10, 10, 10, 10, 10, 10, 10, _
                               10, 10, 10, 10, 10, 10, 10, 10, 10, 100, _
                               10, 10, 10, 10, 10, 10, 10, 10, 10, 10, _
                               10, 10, 10, 10, 10, 10, 10, 10, 10}
                Case eUploadType.MCXSXOTCCurr
                    m_seg = ExchSegment.MCXCurr
                    iStartPosn = g_iTXlinesRead
                    sColLen = {8, 2, 2, 6, 10, 12, 10, 10, 10, 25, 2, 3, 2, 10, 10, 5, 6, 12, 12, _
                               20, 12, 5, 10, _
                               20, 20, 20, 20, 5, 50, 20, 20, 20, 20, 20, 20, 10, 1}
                Case eUploadType.CurrNSE
                    m_seg = ExchSegment.NSECurr
                    iStartPosn = g_iCULinesRead
                    sColLen = {8, 2, 6, 10, 9, 10, 2, 25, 2, 3, 2, 5, 3, _
                               1, 9, 12, _
                               1, 10, 12, _
                               5, 7, _
                               20, 20, 16, 5, _
                               20, 15}
                ' The zero widths in this table make those columns always empty strings, because
                ' the truncation in the row loop cuts each field to its width.
                Case eUploadType.OrderData
                    m_seg = ExchSegment.NSECash
                    iStartPosn = g_iOrderRecds
                    sColLen = {16, 1, 6, 9, 5, 0, 0, 17, 1, 2, 1, 5, _
                               1, 1, 1, 1, 4, 4, 1, 1, 1, 5, 5, _
                               1, 0, 1, 1, 5, 0, 4, 5, 16, 2, 16, 5}
                ' 23 widths. The BSE row path accepts a line only when it splits into exactly this
                ' many fields.
                Case eUploadType.BSE
                    m_seg = ExchSegment.BSECash
                    iStartPosn = g_iBCLinesRead
                    sColLen = {5, 5, 8, 16, 10, 8, 2, 2, 13, 15, 13, _
                               20, _
                               1, 1, 8, 7, 15, _
                               1, 25, 20, 4, 20, 10}
                Case eUploadType.BSEFO
                    m_seg = ExchSegment.BSEFO
                    iStartPosn = g_iBFLinesRead
                    sColLen = {4, 20, 4, 1, 1, 2, 7, 7, 20, 8, 2, 11, 6, 6, 9, 9, _
                               4, 20, _
                               6, 6, 20, _
                               12, 1, 12, 1, 1, 1, 12, 6, 12, 6, 6, 6, 20, 20, _
                               11, 11, 1, 1, 1, 1, 1, 1, 20, 20, 1, 1}
                Case eUploadType.BSECD
                    m_seg = ExchSegment.BSECURR
                    iStartPosn = g_iBXLinesRead
                    sColLen = {4, 20, 4, 1, 2, 8, 20, 8, 2, 9, _
                               6, 6, 9, _
                               20, 4, 4, _
                               20, 6, 6, 20, _
                               12, 1, 12, 1, 1, 1, 12, 6, 12, 6, 6, 6, 20, 20, _
                               11, 11, 1, 1, 1, 1, 1, 1, 1, _
                               20, 20}
                ' ICEX sets no segment here; every field width is 50.
                Case (eUploadType.ICEX)
                    iStartPosn = g_iICEXlinesRead
                    sColLen = {50, 50, 50, 50, 50, _
                               50, 50, 50, 50, 50, _
                                  50, 50, 50, 50, 50, 50, _
                               50, 50, 50, _
                               50, 50, 50, _
                               50, 50}
                Case (eUploadType.NSELSPOT)
                    m_seg = ExchSegment.NSEL
                    iStartPosn = g_iNSLinesRead
                    sColLen = {8, 2, 2, 6, 10, 20, 2, 10, 2, 25, 2, 4, 2, 10, 2, 4, _
                               8, 12, _
                               4, 10, 12, _
                               50, 5, 7, _
                            20, 20, 15, 5, _
                               50, 20, 20, 50, 5, _
                               8, 20, 7, 1}
                Case (eUploadType.NCME)
                    m_seg = ExchSegment.NCME
                    iStartPosn = g_iNCMELinesRead
                    sColLen = {20, 20, 20, 20, 20, _
                               20, 20, 20, 20, 20, _
                                  20, 20, 20, 20, 20, 20, _
                               20, 20, 20}
                Case (eUploadType.MCXORDER)
                    m_seg = ExchSegment.MCXComm
                    iStartPosn = g_iMCXOrderLinesRead
                    sColLen = {15, 10, 10, 10, 10, _
                               10, 10, 10, 10, 25, _
                                  10, 10, 10, 10, 10, 10, _
                               10, 10, 10, 10, _
                               10, 10, 10, 10, 10, 10, _
                               20, 10, 10, 10, _
                               12, 10, 10, 50, 20, 20, _
                               20, 20, 20, 12}
                Case (eUploadType.ODINBSE)
                    m_seg = ExchSegment.BSECash
                    iStartPosn = g_iODINBSELinesRead
                    sColLen = {2, 10, 6, 20, 10, 10, 10, 10, 10, 10, 10, _
                               14, 1, 1, 10, 3, 12, _
                               1, 10, 10, _
                               1, 30, 30, 10}
                Case (eUploadType.MCXSXTN)
                    m_seg = ExchSegment.MCXSXCASH
                    iStartPosn = g_iMCXSXTNLinesRead
                    sColLen = {7, 2, 2, 6, 10, 9, 2, 10, 2, 25, 2, 3, 2, 10, 2, _
                               1, 9, 12, _
                               1, 10, 12, _
                               12, 5, _
                               7, 20, 20, 15, _
                               5, 50, 20, 20, 15, _
                               12, 20, _
                               20, 10, 10}
                Case (eUploadType.MCXSXTD)
                    m_seg = ExchSegment.MCXSXFNO
                    iStartPosn = g_iMCXSXTDLinesRead
                    sColLen = {7, 2, 2, 6, 10, 9, 2, 10, 2, 25, 2, 3, 2, 10, 2, _
                               1, 9, 12, _
                               1, 10, 12, _
                               12, 5, _
                               7, 20, 20, 15, _
                               5, 50, 20, 20, 15, _
                               12, 20, _
                               20, 10, 10}
                Case (eUploadType.DGCX)
                    m_seg = ExchSegment.DGCEX
                    iStartPosn = g_iDGCXLinesReads
                    sColLen = {50, 50, 50, 50, 50, _
                               50, 50, 50, 50, 50, _
                               50, 50, 50, 50, 50, 50, _
                               50, 50, 50, 50, _
                               50, 50, 50, 50, _
                               50, 50, 50, 50, _
                               50, 50, 50, 50, 50}
                Case (eUploadType.IPSTA)
                    m_seg = ExchSegment.IPSTA
                    iStartPosn = g_iIPSTALinesReads
                    sColLen = {50, 50, 50, 50, 50, _
                               50, 50, 50, 50, 50, _
                               50, 50, 50, 50, 50, 50, _
                               50, 50, 50, 50, _
                               50, 50, 50, 50, _
                               50, 50}
                Case (eUploadType.SLBM)
                    m_seg = ExchSegment.NSECash
                    iStartPosn = g_iSLBMLinesReads
                    sColLen = {50, 50, 50, 50, 50, _
                               50, 50, 50, 50, 50, _
                               50, 50, 50, 50, 50, 50, _
                               50, 50, 50, 50, _
                               50, 50, 50, 50, _
                               50}
                Case (eUploadType.MCXGURU)
                    m_seg = ExchSegment.MCXComm
                    iStartPosn = g_iMXGULinesRead
                    sColLen = {15, 2, 10, 12, 6, 10, 20, 2, 12, 2, 2, _
                               10, 2, 2, 2, 20, _
                               30, 10, 1, _
                               10}
                Case (eUploadType.MCXOIALerts)
                    m_seg = ExchSegment.MCXComm
                    iStartPosn = g_iMCXOIAlertLinesRead
                    sColLen = {16, 15, 50, 13, 7, 60, _
                               25, 10, _
                               16, 16, 15, _
                               5, 6, 10, _
                               256, 100}
                Case (eUploadType.MCXMAAlerts)
                    m_seg = ExchSegment.MCXComm
                    iStartPosn = g_iMCXMAAlertLinesRead
                    sColLen = {16, 15, 40, _
                               15, 7, 20, 20, 7}
                Case (eUploadType.NseComm)
                    m_seg = ExchSegment.NSEComm
                    iStartPosn = g_iNseCommLinesRead
                    sColLen = {8, 2, 6, 10, 9, 10, 2, 25, 2, 3, 2, 5, 3, _
                               1, 9, 12, _
                               1, 10, 12, _
                               5, 7, _
                               20, 20, 16, 5, _
                               20, 15}
                Case (eUploadType.BseComm)
                    m_seg = ExchSegment.BSEComm
                    iStartPosn = g_iBseCommLinesRead
                    sColLen = {8, 2, 2, 6, 12, 11, 2, 10, 2, 25, 2, 3, 2, 10, 2, _
                               1, 10, 11, _
                               1, 11, 12, _
                               11, 6, _
                               7, 20, 20, 10, _
                               5, 50, 20, 20, _
                                1, 12, _
                               6, 10, _
                               7, 1}
            End Select

            ' Logged before the file-name check, so a pass with no file still leaves a record of
            ' the offset it would have used.
            RaiseEvent ReadLineLog(m_UploadType.ToString & ",Time:" & Now.ToString("hh:mm:ss tt") & ", StartPos:" & CStr(iStartPosn))

            RaiseEvent TrdReadLog("------------------------------------------------- StartPosn:" & CStr(iStartPosn))

            If m_sFileName <> "" Then
                ' The catch path writes this value back to the offset global when it rewinds, so a
                ' retried pass reads the same lines again.
                iOldStartPosn = iStartPosn 'Start point if any invalid lines received are recovered

                If System.IO.File.Exists(m_sFileName) Then
                    ' Advanced by every consumed line, including blank or held ones. It is copied
                    ' to the offset global only after the load for this type succeeds.
                    iNewStartPosn = iStartPosn

                    Dim dt As New DataTable 'DataTable to import to db
                    Dim dc As DataColumn
                    ' One string column per width entry. The later CalcSpanExp calls and the
                    ' dt.Select filter refer to these names, for example Col3 and Col17.
                    For i As Integer = 0 To sColLen.Length - 1
                        dc = New DataColumn 'Declare DataColumn
                        dc.ColumnName = "Col" & CStr(i) 'Set column name for dt
                        dc.DataType = GetType(String) 'Set column data type
                        dt.Columns.Add(dc)  'Add column to table
                    Next i

                    ' Opened read-only with ReadWrite sharing, so the file can be read while
                    ' another process still has it open for writing.
                    fs = New System.IO.FileStream(m_sFileName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite)
                    sr = New System.IO.StreamReader(fs)

                    ' Positioned before the reader has buffered anything, so the first ReadLine
                    ' starts exactly at the saved offset. An offset at or past the end gives an
                    ' empty stream and a zero-row pass.
                    sr.BaseStream.Position = iStartPosn 'Set the start position to start reading

                    Dim sSingleLine As String, iChar As Char
                    Dim iLineCount As Integer = 0, bFirstRead As Boolean = False
                    iSecCount = SecondsFrom1980(Now)
                    Dim sStoredPrevData As String = System.String.Empty

                    ' Ends at end of stream, at the row cap, or when the line-length test for one
                    ' client type stops early. Validation failures leave through Exit Try instead.
                    While Not sr.EndOfStream
                        sSingleLine = sr.ReadLine()
                        ' The 2 counts a CR LF terminator, and the length counts characters. The
                        ' stored offset therefore matches the byte position only for single-byte
                        ' text ending in CR LF. For example, a 98-character line read from 0 moves
                        ' the offset to 100.
                        iNewStartPosn += sSingleLine.Length + 2
                        ' Only on the very first line of an ICEX file that has never been read,
                        ' with header removal on. The first line is dropped as a header and the
                        ' next line is used in its place, and that line's character count is added
                        ' here.
                        If m_UploadType = eUploadType.ICEX AndAlso iLineCount = 0 AndAlso g_iICEXlinesRead = 0 AndAlso gblPref.RemoveHdr = True Then
                            sSingleLine = sr.ReadLine()
                            iNewStartPosn += sSingleLine.Length
                        End If
                        ' Only BSE joins text across lines. The held text is put directly in front
                        ' of the new line and then cleared, with no delimiter added. For example,
                        ' held "A|B" and the line "C|D" give "A|BC|D", which has 3 fields.
                        ' sStoredPrevData keeps the prefix for the rollback below.
                        If m_UploadType = eUploadType.BSE Then
                            If sSingleLine <> "" AndAlso m_PrevData <> "" Then
                                sStoredPrevData = m_PrevData
                                sSingleLine = m_PrevData & sSingleLine
                                m_PrevData = String.Empty
                            End If
                        End If
                        ' Blank or whitespace-only lines add no row, but their length has already
                        ' moved the offset on, so they are not read again.
                        If sSingleLine.Trim <> "" Then
                            ' A comma is the default delimiter; NCDEX, NCME, ODINBSE and BSE
                            ' switch it to a pipe.
                            iChar = ","c

                            ' iLineCount counts rows added, not lines read. It stays unchanged
                            ' while lines are held back, so the same multiple of 10 can raise the
                            ' event more than once.
                            If iLineCount Mod 10 = 0 Then RaiseEvent UpdLineCount(m_iLblCnt + iLineCount)

                            If m_UploadType = eUploadType.NCDEX Then iChar = "|"c
                            If m_UploadType = eUploadType.NCME Then iChar = "|"c
                            If m_UploadType = eUploadType.ODINBSE Then iChar = "|"c
                            If m_UploadType = eUploadType.BSE Then iChar = "|"c
                            If m_UploadType = eUploadType.ICEX Then iChar = ","c

                            ' StreamReader.ReadLine also returns a last line that has no
                            ' terminator yet. For MIRERO NSE files, a line under 241 characters
                            ' is taken as incomplete. The offset moves back to that line's start
                            ' and reading stops, so the next pass reads it again. Example: 1202
                            ' after a 200-character line goes back to 1000.
                            If gblVar.ClientType = "MIRERO" Then
                                If m_UploadType = eUploadType.NSE Then
                                    If sSingleLine.Length >= 241 Then
                                    Else
                                        g_iNCLinesRead = iNewStartPosn - (sSingleLine.Length + 2)
                                        iNewStartPosn -= (sSingleLine.Length + 2)
                                        Exit While
                                    End If
                                End If
                            End If
                            ' Split is called with no limit, so every delimiter produces a field.
                            ' For example, "A|B||C" gives 4 fields, including an empty one.
                            Dim sExch() As String = Split(sSingleLine, CStr(iChar), , CompareMethod.Binary)

                            ' Runs only while reading from offset 0 and before any row exists.
                            ' Because iLineCount counts rows, every non-blank line is checked
                            ' until one row has been added.
                            If iStartPosn = 0 AndAlso iLineCount = 0 AndAlso Not ValidateTradeData(sExch) Then
                                ' Whichever button is pressed, StopReading is raised and Exit Try
                                ' ends the pass. Finally then closes the file and the offset
                                ' global is left unchanged.
                                If MsgBox("Are you sure ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                    RaiseEvent StopReading(Me)
                                    Exit Try
                                End If
                                RaiseEvent StopReading(Me)
                                Exit Try
                            End If

                            ' Gated by m_iCurrState, so the date check runs for the first line of
                            ' a fresh state only. A False result stops the pass in the same way as
                            ' the data check above.
                            If m_iCurrState = 0 AndAlso Not ValidateTradeDate(sExch) Then
                                RaiseEvent StopReading(Me)
                                Exit Try
                            End If

                            m_iCurrState = 1
                            ' BSE demands an exact field count, so a line split mid-record is held
                            ' and joined to the following text. Other types accept any count up to
                            ' the number of widths.
                            If m_UploadType = eUploadType.BSE Then
                                If sExch.Length = sColLen.Length Then
                                    Dim newrow As DataRow = dt.NewRow
                                    For i As Integer = 0 To sExch.GetUpperBound(0)
                                        Try
                                            ' PadRight(w + 1) makes the string longer than w, so
                                            ' Remove(w) cannot throw. Remove then cuts it to w
                                            ' characters and TrimEnd drops trailing spaces. For
                                            ' width 5, "AB" becomes "AB" and "ABCDEFG" becomes
                                            ' "ABCDE"; width 0 gives "".
                                            newrow(i) = sExch(i).ToString.PadRight(sColLen(i) + 1).Remove(sColLen(i)).TrimEnd
                                        Catch ex As Exception
                                            ErrorLog(ex)
                                            Dim ErrorMsg As String = ""
                                            ErrorMsg &= "First Trade File: " & m_UploadType.ToString
                                            ErrorMsg &= ", Lines accessed: " & CStr(iStartPosn)
                                            ErrorLog(ErrorMsg)
                                        End Try
                                    Next

                                    dt.Rows.Add(newrow)
                                    iLineCount += 1
                                Else
                                    ' When no row has been added this pass, m_PrevData goes back
                                    ' to the prefix taken at the start of the pass. The offset
                                    ' global only moves when rows are loaded, so the next pass
                                    ' rereads this text from the file and only the prefix must be
                                    ' carried. Once rows exist the offset will pass this line, so
                                    ' the whole line is held instead.
                                    If Not IsNothing(dt) AndAlso dt.Rows.Count = 0 Then
                                        m_PrevData = sStoredPrevData
                                    Else
                                        m_PrevData = sSingleLine
                                    End If
                                End If
                            Else
                                ' A line with fewer fields than widths still becomes a row, and
                                ' its missing columns stay DBNull.
                                If sExch.Length <= sColLen.Length Then
                                    Dim newrow As DataRow = dt.NewRow
                                    For i As Integer = 0 To sExch.GetUpperBound(0)
                                        Try
                                            newrow(i) = sExch(i).ToString.PadRight(sColLen(i) + 1).Remove(sColLen(i)).TrimEnd
                                        Catch ex As Exception
                                            ErrorLog(ex)
                                            Dim ErrorMsg As String = ""
                                            ErrorMsg &= "New Row Trade File: " & m_UploadType.ToString
                                            ErrorMsg &= ", Lines accessed: " & CStr(iStartPosn)
                                            ErrorMsg &= " Column " & CStr(i)
                                            ErrorLog(ErrorMsg)
                                        End Try
                                    Next

                                    dt.Rows.Add(newrow)
                                    iLineCount += 1
                                Else
                                    ' Same hold rule as the BSE branch, but for these types the
                                    ' held text is never put in front of a later line. It only
                                    ' leaves through ReadComplete.
                                    If Not IsNothing(dt) AndAlso dt.Rows.Count = 0 Then
                                        m_PrevData = sStoredPrevData
                                    Else
                                        m_PrevData = sSingleLine
                                    End If
                                End If
                            End If

                            ' Caps one pass at just over 200000 rows. iNewStartPosn already points
                            ' after the last consumed line, so the next pass resumes from there
                            ' once this batch is loaded.
                            If dt.Rows.Count > 200000 Then Exit While
                        End If

                    End While

                    If Not IsNothing(dt) Then
                        If dt.Rows.Count > 0 Then
                            If m_iCurrState = 0 Then
                                m_iCurrState = 2
                                Exit Try
                            End If

                            ' One clsADO instance serves every SQL call of the chosen case below.
                            m_iCurrState = 1
                            Dim objADO As New clsADO
                            ' Most cases follow one order: truncate the staging table, bulk-copy
                            ' dt into it, run the type's procedure, store iNewStartPosn in the
                            ' type's offset global, recompute margins where used, then zero the
                            ' type's failure counter. If any step throws, the steps after it do
                            ' not run.
                            Select Case UploadType
                                Case eUploadType.NSE 'Depending on Upload Type, populate appropriate table.
                                    RaiseEvent TrdReadLog("------------------------------------------------- NEW Posn:" & CStr(iNewStartPosn))
                                    iSecCount = SecondsFrom1980(Now)
                                    RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - Truncate TradeNSEUpload started")
                                    ' The table is emptied first so that it holds only this pass's
                                    ' rows when the bulk copy and procedure run.
                                    objADO.ExecuteNonQuery("TRUNCATE TABLE TradeNSEUpload", g_sConnStr)
                                    RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - Truncate TradeNSEUpload finished")

                                    RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - Bulkcopy started")
                                    objADO.BulkCopy(dt, "TradeNSEUpload", g_sConnStr, 300, 500) 'Import all rows to appropriate SQL table
                                    RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - Bulkcopy finished")

                                    iSecCount = SecondsFrom1980(Now)
                                    Dim dt1 As New DataTable
                                    ' The snapshot is read after the bulk copy and before
                                    ' Proc_TradeNSEUpload, so it holds the rows just copied into
                                    ' the staging table. It is sent only after the procedure
                                    ' finishes.
                                    If gblPref.AutoSendTrades = True Then
                                        Dim sQry As String = "SELECT * FROM TradeNSEUpload WITH (NOLOCK)"
                                        dt1 = objADO.GetDataTable(sQry, g_sConnStr)
                                    End If

                                    iSecCount = SecondsFrom1980(Now)
                                    'Call stored procedure to deal with imported data.(Validate/Delete old data)
                                    RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - PROC_TradeNSEUpload firing")
                                    objADO.BuildNewSQLCommand("Proc_TradeNSEUpload")
                                    objADO.ExecuteStoredProcedure(g_sConnStr)
                                    RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - PROC_TradeNSEUpload completed")
                                    iSecCount = SecondsFrom1980(Now)

                                    If gblPref.AutoSendTrades = True Then
                                        RaiseEvent SendNewNSETrades2Client(dt1, _
                                                                           "N")
                                        RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - SendNewNSETrades2Client completed")
                                    End If

                                    ' Written only after the procedure and the send have finished.
                                    ' If one of them throws, the global still holds the start
                                    ' offset and the same lines are read again on the next pass.
                                    g_iNCLinesRead = iNewStartPosn
                                    RaiseEvent TrdReadLog("------------------------------------------------- EndPosn:" & CStr(g_iNCLinesRead))
                                    RaiseEvent TrdReadLog("---------------------------------------------------------" & vbCrLf)
                                    ' A completed load clears this type's failure counter, so the
                                    ' catch path's count of 6 applies to consecutive failures.
                                    g_iNCLinesReadCount = 0
                                Case eUploadType.NFO
                                    RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - Truncate TradeNSEFNOUpload started")
                                    objADO.ExecuteNonQuery("TRUNCATE TABLE TradeNSEFNOUpload", g_sConnStr)
                                    RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - Truncate TradeNSEFNOUpload finished")

                                    RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - Bulkcopy started")
                                    objADO.BulkCopy(dt, "TradeNSEFNOUpload", g_sConnStr, 300, 500)
                                    RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - Bulkcopy finished")

                                    RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - PROC_TradeNSEFNOUpload firing")
                                    objADO.BuildNewSQLCommand("Proc_TradeNSEFNOUpload")

                                    ' For TORTAZO the procedure runs through GetDataTableFromSP
                                    ' instead of ExecuteStoredProcedure, so it still runs once on
                                    ' either path. Its result rows supply client codes joined by
                                    ' commas per Loginid. Each login gets its alert at the handle
                                    ' g_htHOLoginIDs holds for it.
                                    If gblVar.ClientType.ToUpper = "TORTAZO" Then
                                        ' The rows are grouped by Loginid. For example, (L1,C1),
                                        ' (L1,C2) and (L2,C3) give L1 → "C1,C2" and L2 → "C3", one
                                        ' entry per login.
                                        Dim dt11 As DataTable = objADO.GetDataTableFromSP(g_sConnStr)
                                        Dim cc As String = ""
                                        Dim lg As String = ""
                                        Dim dcLogins As New System.Collections.Generic.Dictionary(Of String, String)
                                        If Not IsNothing(dt11) AndAlso dt11.Rows.Count > 0 Then
                                            For ii As Integer = 0 To dt11.Rows.Count - 1
                                                lg = dt11.Rows(ii)("Loginid").ToString
                                                cc = dt11.Rows(ii)("ClientCode").ToString
                                                If dcLogins.ContainsKey(lg) Then
                                                    dcLogins(lg) &= "," & cc
                                                Else
                                                    dcLogins.Add(lg, cc)
                                                End If
                                            Next
                                        End If
                                        For Each kvLogin As System.Collections.Generic.KeyValuePair(Of String, String) In dcLogins
                                            ' A login with no entry in g_htHOLoginIDs gives
                                            ' Nothing, and CInt turns that into 0, which is then
                                            ' passed as the handle.
                                            Dim He As Integer = CInt(g_htHOLoginIDs(kvLogin.Key))
                                            SendData2Clients(New AlertMessage_Data With {.Msg = "Trade Occured For: " & kvLogin.Value}, MessageCodes.MSG_TORTAZO_TradeAlert, He)
                                        Next
                                    Else
                                        objADO.ExecuteStoredProcedure(g_sConnStr)
                                    End If

                                    RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - PROC_TradeNSEFNOUpload completed")
                                    ' Stored before the margin work, so a throw from CalcSpanExp
                                    ' or later leaves the offset already advanced. The catch path
                                    ' can still rewind it while the failure count is under 6.
                                    g_iNDLinesRead = iNewStartPosn
                                    RaiseEvent TrdReadLog("------------------------------------------------- EndPosn:" & CStr(g_iNDLinesRead))
                                    RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - CalcSpanExp started")
                                    ' Margin recomputation runs only for batches under 40000 rows.
                                    ' A larger batch, such as one cut at the row cap, loads its
                                    ' trades but skips both CalcSpanExp calls.
                                    If dt.Rows.Count < 40000 Then
                                        CalcSpanExp(dt, "Col3", "Col17", m_seg, True, True, True, False, False, False, False, False)

                                        RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - CalcSpanExp finished")
                                        ' Both statements run in one batch and turn NULL initial
                                        ' margins into 0 in SPANExposureMgn after the
                                        ' recomputation.
                                        Dim sUpdSql As String = "UPDATE SPANExposureMgn SET initspanmgn=0 WHERE initspanmgn IS NULL;UPDATE SPANExposureMgn SET initexpmgn=0 WHERE initexpmgn IS NULL"
                                        objADO.ExecuteNonQuery(sUpdSql, g_sConnStr)

                                        RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - CalcSpanExp started")
                                        Dim dt3 As DataTable
                                        Dim sTradeAccNo As String = ""
                                        ' Col1 is a string column and the filter compares it with
                                        ' the number 12, so rows whose Col1 reads as 12 are
                                        ' selected.
                                        Dim arr1() As DataRow = dt.Select("Col1=12")
                                        If arr1.GetUpperBound(0) >= 0 Then
                                            Dim sFilterData As String = ""
                                            For i As Integer = 0 To arr1.GetUpperBound(0)
                                                If i <> 0 Then sFilterData &= ","
                                                ' Each Col17 value is quoted and any single quote
                                                ' inside it is doubled. For example, A1 and B'2 give
                                                ' 'A1','B''2' for the IN list.
                                                sFilterData &= "'" & arr1(i).Item("Col17").ToString.Replace("'", "''") & "'"
                                            Next
                                            ' The distinct ScripID and OrgClCd pairs for those
                                            ' accounts are fed to a second CalcSpanExp, using the
                                            ' order table's column names in place of Col3 and
                                            ' Col17.
                                            dt3 = objADO.GetDataTable("SELECT Distinct ScripID,OrgClCd FROM TradeNseFNOOrder WITH(NOLOCK) WHERE TradeStatus=12 and TradersAccNo in(" & sFilterData & ")", g_sConnStr)
                                            If Not IsNothing(dt3) Then
                                                RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - CalcSpanExp started again")
                                                CalcSpanExp(dt3, _
                                                "ScripId", _
                                                "OrgClCd", Seg, True, True, True, False, False, False, False, False)
                                                RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - CalcSpanExp finished")
                                            End If
                                        End If
                                    End If

                                    ' The flag is set before the calls, so any later pass that
                                    ' finds it True skips UpdateExposureMargin and
                                    ' StartAutoProcess.
                                    If Not g_bisAutoSpanRunning Then
                                        g_bisAutoSpanRunning = True
                                        RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - UpdateExposureMargin started")
                                        SpanFile.UpdateExposureMargin()

                                        RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - UpdateExposureMargin finished")
                                        g_oMDIRiskPert.StartAutoProcess("SN", ExchSegment.NSECDS)

                                        RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - StartAutoProcess completed")
                                    End If

                                    RaiseEvent TrdReadLog("---------------------------------------------------------" & vbCrLf)
                                    g_iNDLinesReadCount = 0
                                Case eUploadType.NSECDSBC
                                    RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - Truncate TradeNSEFNOUpload started")
                                    objADO.ExecuteNonQuery("TRUNCATE TABLE TradeNSEFNOUpload", g_sConnStr)
                                    RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - Truncate TradeNSEFNOUpload finished")

                                    RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - Bulkcopy started")
                                    ' NSECDSBC loads the same rows into TradeNSEFNOUpload and,
                                    ' after its offset is stored, into TradeNSEFNOProUpload,
                                    ' running each table's procedure in turn.
                                    objADO.BulkCopy(dt, "TradeNSEFNOUpload", g_sConnStr, 300, 500)
                                    RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - Bulkcopy finished")

                                    RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - PROC_TradeNSEFNOUpload firing")
                                    objADO.BuildNewSQLCommand("Proc_TradeNSEFNOUpload")
                                    objADO.ExecuteStoredProcedure(g_sConnStr)
                                    RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - PROC_TradeNSEFNOUpload completed")

                                    ' This case started from g_iNDPLinesRead and records its end
                                    ' there; g_iNDLinesRead is left as it was. The same
                                    ' rows are then loaded into a second staging table for
                                    ' Proc_TradeNSEFNOProUpload.
                                    g_iNDPLinesRead = iNewStartPosn

                                    RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - Truncate TradeNSEFNOProUpload started")
                                    objADO.ExecuteNonQuery("TRUNCATE TABLE TradeNSEFNOProUpload", g_sConnStr)
                                    RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - Truncate TradeNSEFNOProUpload finished")

                                    RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - Bulkcopy started")
                                    objADO.BulkCopy(dt, "TradeNSEFNOProUpload", g_sConnStr, 300, 500)
                                    RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - Bulkcopy finished")

                                    RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - Proc_TradeNSEFNOProUpload firing")
                                    objADO.BuildNewSQLCommand("Proc_TradeNSEFNOProUpload")
                                    objADO.ExecuteStoredProcedure(g_sConnStr)
                                    RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - Proc_TradeNSEFNOProUpload completed")

                                    ' Margins are recomputed from the ProUpload staging table's
                                    ' ScripID and UserId columns rather than from dt.
                                    Dim dt2 As DataTable = objADO.GetDataTable("SELECT ScripID,UserId FROM TradeNSEFNOProUpload WITH(NOLOCK)", g_sConnStr)
                                    CalcSpanExp(dt2, _
                                                "ScripId", _
                                                "UserId", Seg, True, True, True, False, False, False, False, False)

                                    ' Besides the two columns the NFO case fills, this batch also
                                    ' turns NULL initAddexpmgn values into 0.
                                    Dim sUpdSql2 As String = "UPDATE SPANExposureMgn SET initspanmgn=0 WHERE initspanmgn IS NULL;UPDATE SPANExposureMgn SET initexpmgn=0 WHERE initexpmgn IS NULL;UPDATE SPANExposureMgn SET initAddexpmgn=0 WHERE initAddexpmgn IS NULL"
                                    objADO.ExecuteNonQuery(sUpdSql2, g_sConnStr)

                                    g_iNDPLinesReadCount = 0
                                Case eUploadType.CurrNSE
                                    ' CurrNSE takes the same steps as NSECDSBC's first load. The
                                    ' third flag of its CalcSpanExp call is False where NFO passes
                                    ' True, and it fills nulls in SPANExposureMgnRest.
                                    objADO.ExecuteNonQuery("TRUNCATE TABLE TradeNSECurrupload", g_sConnStr)
                                    objADO.BulkCopy(dt, "TradeNSECurrupload", g_sConnStr, 300, 500)
                                    objADO.BuildNewSQLCommand("Proc_TradeNSECurrupload")
                                    objADO.ExecuteStoredProcedure(g_sConnStr)
                                    g_iCULinesRead = iNewStartPosn
                                    RaiseEvent ReadLineLog(m_UploadType.ToString & ",Time:" & DateAndTime.Now.ToString("hh:mm:ss") & ", EndPosn:" & CStr(g_iCULinesRead))

                                    CalcSpanExp(dt, _
                                                "Col3", _
                                                "Col17", Seg, True, True, False, False, False, False, False, False)

                                    Dim sUpdSql As String = "UPDATE SPANExposureMgnRest SET initspanmgn=0 WHERE initspanmgn IS NULL;UPDATE SPANExposureMgnRest SET initexpmgn=0 WHERE initexpmgn IS NULL"
                                    objADO.ExecuteNonQuery(sUpdSql, g_sConnStr)

                                    g_iCULinesReadCount = 0
                                Case eUploadType.MCX 'Depending on Upload Type, populate appropriate table.
                                    ' The check uses the offset the pass started from, before it
                                    ' is updated below. For example, 830 Mod 415 is 0 and the load
                                    ' goes ahead, while 1000 Mod 415 is 170 and the pass stops
                                    ' here.
                                    If (g_iMXLinesRead Mod 415 <> 0) Then
                                        RaiseEvent ReadLineLog(m_UploadType.ToString & ",Time:" & DateAndTime.Now.ToString("hh:mm:ss tt") & ", Mismatch in bytes:" & CStr(g_iMXLinesRead))
                                        g_iMXLinesRead = iStartPosn
                                        ' Exit Sub leaves without loading, without
                                        ' SaveLastReadPosn and without ReadComplete. Finally still
                                        ' closes the reader and the file.
                                        Exit Sub
                                    End If
                                    objADO.ExecuteNonQuery("TRUNCATE TABLE TradesMCXUpload", g_sConnStr)
                                    objADO.BulkCopy(dt, "TradesMCXUpload", g_sConnStr, 300, 500)
                                    objADO.BuildNewSQLCommand("Proc_TradesMCXUpload")
                                    objADO.ExecuteStoredProcedure(g_sConnStr)
                                    g_iMXLinesRead = iNewStartPosn

                                    ' MCX takes its margin keys from Col4 and Col19 and sets the
                                    ' fourth CalcSpanExp flag.
                                    CalcSpanExp(dt, _
                                            "Col4", _
                                            "Col19", Seg, True, True, False, True, False, False, False, False)

                                    Dim sUpdSql As String = "UPDATE SPANExposureMgnMCX SET initspanmgn=0 WHERE initspanmgn IS NULL;UPDATE SPANExposureMgnMCX SET initexpmgn=0 WHERE initexpmgn IS NULL"
                                    objADO.ExecuteNonQuery(sUpdSql, g_sConnStr)

                                    RaiseEvent ReadLineLog(m_UploadType.ToString & ",Time:" & DateAndTime.Now.ToString("hh:mm:ss tt") & ", EndPos:" & CStr(g_iMXLinesRead))
                                    g_iMXLinesReadCount = 0

                                    ' Runs a second CalcSpanExp with the sixth flag set, then
                                    ' turns NULL margins in SPANExposureMgnMCXTM into 0.
                                    If gblVar.isClearingMem Then
                                        CalcSpanExp(dt, _
                                                "Col4", _
                                                "Col19", Seg, True, True, False, True, False, True, False, False)
                                        sUpdSql = "UPDATE SPANExposureMgnMCXTM SET spanmgn=0 WHERE spanmgn IS NULL"
                                        objADO.ExecuteNonQuery(sUpdSql, g_sConnStr)

                                        sUpdSql = "UPDATE SPANExposureMgnMCXTM SET ExposureMgn=0 WHERE ExposureMgn IS NULL"
                                        objADO.ExecuteNonQuery(sUpdSql, g_sConnStr)

                                        ' One statement replaces NULL with 0 in five margin
                                        ' columns of SPANExposureMgnMCXTM.
                                        sUpdSql = "Update SPANExposureMgnMCXTM SET SPANMgn= CASE WHEN SPANMgn  IS NULL THEN 0 ELSE SPANMgn END , ExposureMgn= CASE WHEN ExposureMgn IS NULL THEN 0 ELSE ExposureMgn END, TendMgn= CASE WHEN TendMgn IS NULL THEN 0 ELSE TendMgn END , AddMgn= CASE WHEN AddMgn IS NULL THEN 0 ELSE AddMgn END , SpecialMgn= CASE WHEN SpecialMgn IS NULL THEN 0 ELSE SpecialMgn END"
                                        objADO.ExecuteNonQuery(sUpdSql, g_sConnStr)
                                    End If
                                    CreatendSendAlert(UploadType)
                                Case eUploadType.MCXSXOTCCurr
                                    ' Same shape as the MCX case without the offset test. Its
                                    ' CalcSpanExp call sets both the third and the fourth flag.
                                    objADO.ExecuteNonQuery("TRUNCATE TABLE TradesMCXCurrUpload", g_sConnStr)
                                    objADO.BulkCopy(dt, "TradesMCXCurrUpload", g_sConnStr, 300, 500)
                                    objADO.BuildNewSQLCommand("Proc_TradesMCXCurrUpload")
                                    objADO.ExecuteStoredProcedure(g_sConnStr)
                                    ' Stores the end of the last line read. A later pass starts
                                    ' there.
                                    g_iTXlinesRead = iNewStartPosn

                                    CalcSpanExp(dt, _
                                                "Col4", _
                                                "Col19", Seg, True, True, True, True, False, False, False, False)

                                    Dim sUpdSql As String = "UPDATE SPANExposureMgnMCXcurr SET initspanmgn=0 WHERE initspanmgn IS NULL;UPDATE SPANExposureMgnMCXcurr SET initexpmgn=0 WHERE initexpmgn IS NULL"
                                    objADO.ExecuteNonQuery(sUpdSql, g_sConnStr)

                                    RaiseEvent ReadLineLog(m_UploadType.ToString & ",Time:" & DateAndTime.Now.ToString("hh:mm:ss") & ", EndPos:" & CStr(g_iTXlinesRead))
                                    g_iTXlinesReadCount = 0
                                Case eUploadType.NCDEX 'Depending on Upload Type, populate appropriate table.
                                    objADO.ExecuteNonQuery("TRUNCATE TABLE TradesNCDEXUpload", g_sConnStr)
                                    objADO.BulkCopy(dt, "TradesNCDEXUpload", g_sConnStr, 300, 500)
                                    objADO.BuildNewSQLCommand("Proc_TradesNCDEXUpload")
                                    objADO.ExecuteStoredProcedure(g_sConnStr)
                                    ' End of the last line read; a later pass starts there.
                                    g_iDXLinesRead = iNewStartPosn

                                    ' NCDEX uses CalcSpanNCDEX with Col3 and Col17 rather than
                                    ' CalcSpanExp.
                                    CalcSpanNCDEX(dt, _
                                        "Col3", _
                                        "Col17", True, True)

                                    Dim sUpdSql As String = "UPDATE SPANExposureMgnNCDEX SET initspanmgn=0 WHERE initspanmgn IS NULL;UPDATE SPANExposureMgnNCDEX SET initexpmgn=0 WHERE initexpmgn IS NULL"
                                    objADO.ExecuteNonQuery(sUpdSql, g_sConnStr)

                                    RaiseEvent ReadLineLog(m_UploadType.ToString & ",Time:" & DateAndTime.Now.ToString("hh:mm:ss") & ", EndPos:" & CStr(g_iDXLinesRead))
                                    g_iDXLinesReadCount = 0
                                Case eUploadType.OrderData
                                    ' OrderData loads and stores its offset but recomputes no
                                    ' margins.
                                    objADO.ExecuteNonQuery("TRUNCATE TABLE OrderDataUpload", g_sConnStr)
                                    objADO.BulkCopy(dt, "OrderDataUpload", g_sConnStr, 300, 500)
                                    objADO.BuildNewSQLCommand("Proc_OrderUpload")
                                    objADO.ExecuteStoredProcedure(g_sConnStr)
                                    ' End of the last line read, as in the NCDEX case.
                                    g_iOrderRecds = iNewStartPosn
                                    g_iOrderRecdsCount = 0

                                Case eUploadType.BSE 'Depending on Upload Type, populate appropriate table.
                                    RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - Truncate TradeBSENewUpload started")
                                    objADO.ExecuteNonQuery("TRUNCATE TABLE TradeBSENewUpload", g_sConnStr)
                                    RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - Truncate TradeBSENewUpload finished")

                                    ' The row count is captured before the bulk copy and written
                                    ' to the log after it.
                                    Dim ired As Integer = dt.Rows.Count
                                    Dim strirecs As String = ired.ToString
                                    RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - Bulkcopy started")
                                    objADO.BulkCopy(dt, "TradeBSENewUpload", g_sConnStr, 300, 500)
                                    RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - Total record inserted_____________________" & strirecs)
                                    RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - Bulkcopy finished")

                                    RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - Proc_TradeBSENewUpload firing")
                                    objADO.BuildNewSQLCommand("Proc_TradeBSENewUpload")
                                    objADO.ExecuteStoredProcedure(g_sConnStr)
                                    RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - Proc_TradeBSENewUpload completed")

                                    ' Stores iNewStartPosn, the end of the last line read, so a
                                    ' pass that left early at the row cap resumes after it.
                                    g_iBCLinesRead = iNewStartPosn

                                    RaiseEvent TrdReadLog("------------------------------------------------- EndPosn:" & CStr(g_iBCLinesRead))

                                    RaiseEvent TrdReadLog("---------------------------------------------------------" & vbCrLf)
                                    g_iBCLinesReadCount = 0
                                Case eUploadType.BSEFO
                                    ' BSEFO's CalcSpanExpBSE call passes Col7, Col35 and Col36.
                                    objADO.ExecuteNonQuery("TRUNCATE TABLE TradeBSEFNOCSVUpload", g_sConnStr)
                                    objADO.BulkCopy(dt, "TradeBSEFNOCSVUpload", g_sConnStr, 300, 500)
                                    objADO.BuildNewSQLCommand("PROC_TradeBSEFNOCSVUpload")
                                    objADO.ExecuteStoredProcedure(g_sConnStr)

                                    ' As in the BSE case, iNewStartPosn is stored.
                                    g_iBFLinesRead = iNewStartPosn

                                    CalcSpanExpBSE(dt, "Col7", "Col35", "Col36", True, True, True, True)
                                    Dim sUpdSql As String = "update spanExposureMgnBSE SET initspanmgn=0 WHERE initspanmgn IS NULL;UPDATE SPANExposureMgnBSE SET initexpmgn=0 WHERE initexpmgn IS NULL"
                                    objADO.ExecuteNonQuery(sUpdSql, g_sConnStr)
                                    g_iBFLinesReadCount = 0
                                Case eUploadType.DGCX
                                    ' DGCX and IPSTA each have their own margin routine, both
                                    ' called with Col3 and Col17.
                                    objADO.ExecuteNonQuery("TRUNCATE TABLE TradesDGCXUpload", g_sConnStr)
                                    objADO.BulkCopy(dt, "TradesDGCXUpload", g_sConnStr, 300, 500)
                                    objADO.BuildNewSQLCommand("PROC_TradesDGCXUpload")
                                    objADO.ExecuteStoredProcedure(g_sConnStr)
                                    g_iDGCXLinesReads = iNewStartPosn
                                    CalcSpanDGCX(dt, "Col3", _
                                                  "Col17", True, True)

                                    Dim sUpdSql As String = "UPDATE SPANExposureMgnDGCX SET initspanmgn=0 WHERE initspanmgn IS NULL;UPDATE SPANExposureMgnDGCX SET initexpmgn=0 WHERE initexpmgn IS NULL"
                                    objADO.ExecuteNonQuery(sUpdSql, g_sConnStr)
                                    g_iDGCXLinesReadCount = 0
                                Case eUploadType.IPSTA
                                    objADO.ExecuteNonQuery("TRUNCATE TABLE TradesIPSTAUpload", g_sConnStr)
                                    objADO.BulkCopy(dt, "TradesIPSTAUpload", g_sConnStr, 300, 500)
                                    objADO.BuildNewSQLCommand("PROC_TradesIPSTAUpload")
                                    objADO.ExecuteStoredProcedure(g_sConnStr)
                                    g_iIPSTALinesReads = iNewStartPosn
                                    CalcSpanIPSTA(dt, "Col3", _
                                                  "Col17", True, True)

                                    Dim sUpdSql As String = "UPDATE SPANExposureMgnIPSTA SET initspanmgn=0 WHERE initspanmgn IS NULL;UPDATE SPANExposureMgnIPSTA SET initexpmgn=0 WHERE initexpmgn IS NULL"
                                    objADO.ExecuteNonQuery(sUpdSql, g_sConnStr)
                                    g_iIPSTALinesReadCount = 0
                                Case eUploadType.BSECD
                                    ' BSECD's CalcSpanExpBSE call passes Col5, Col34 and Col35,
                                    ' with a False last flag where BSEFO passes True.
                                    objADO.ExecuteNonQuery("TRUNCATE TABLE TradeBSECurrCSVUpload", g_sConnStr)
                                    objADO.BulkCopy(dt, "TradeBSECurrCSVUpload", g_sConnStr, 300, 500)
                                    objADO.BuildNewSQLCommand("PROC_TradeBSECurrCSVUpload")
                                    objADO.ExecuteStoredProcedure(g_sConnStr)
                                    g_iBXLinesRead = iNewStartPosn
                                    CalcSpanExpBSE(dt, "Col5", "Col34", "Col35", True, True, True, False)
                                    Dim sUpdSql As String = "UPDATE SPANExposureMgnBSECurr SET initspanmgn=0 WHERE initspanmgn IS NULL;UPDATE SPANExposureMgnBSECurr SET initexpmgn=0 WHERE initexpmgn IS NULL"
                                    objADO.ExecuteNonQuery(sUpdSql, g_sConnStr)
                                    g_iBXLinesReadCount = 0
                                Case eUploadType.ICEX
                                    ' ICEX reads the staging rows back whether or not
                                    ' AutoSendTrades is set, but sends them only when it is.
                                    objADO.ExecuteNonQuery("TRUNCATE TABLE TradesICEXUpload", g_sConnStr)
                                    objADO.BulkCopy(dt, "TradesICEXUpload", g_sConnStr, 300, 500)
                                    Dim sQry As String = "SELECT * FROM TradesICEXUpload WITH (NOLOCK)"
                                    Dim dt1 As DataTable = objADO.GetDataTable(sQry, g_sConnStr)
                                    objADO.BuildNewSQLCommand("Proc_TradesICEXUpload")
                                    objADO.ExecuteStoredProcedure(g_sConnStr)
                                    If gblPref.AutoSendTrades = True Then
                                        RaiseEvent SendNewNSETrades2Client(dt1, _
                                                                           "B")
                                    End If
                                    g_iICEXlinesRead = iNewStartPosn
                                    g_iICEXlinesReadCount = 0
                                Case eUploadType.NSELSPOT
                                    objADO.ExecuteNonQuery("TRUNCATE TABLE TradesNSELSpotUpload", g_sConnStr)
                                    objADO.BulkCopy(dt, "TradesNSELSpotUpload", g_sConnStr, 300, 500)
                                    objADO.BuildNewSQLCommand("Proc_TradesNSELSpotUpload")
                                    objADO.ExecuteStoredProcedure(g_sConnStr)
                                    g_iNSLinesRead = iNewStartPosn
                                    g_iNSLinesReadCount = 0
                                Case eUploadType.NCME
                                    objADO.ExecuteNonQuery("TRUNCATE TABLE NCMETradesUpload", g_sConnStr)
                                    objADO.BulkCopy(dt, "NCMETradesUpload", g_sConnStr, 300, 500)
                                    objADO.BuildNewSQLCommand("Proc_NCMETradesUpload")
                                    objADO.ExecuteStoredProcedure(g_sConnStr)
                                    g_iNCMELinesRead = iNewStartPosn
                                    g_iNCMELinesReadCount = 0
                                Case eUploadType.MCXORDER
                                    ' No TRUNCATE runs before this bulk copy, so MCXOrder is not
                                    ' emptied by this code before new rows are added. ODINBSETrade
                                    ' below is handled the same way.
                                    objADO.BulkCopy(dt, "MCXOrder", g_sConnStr, 300, 500)
                                    objADO.BuildNewSQLCommand("Proc_MCXOrderUPloadNew")
                                    objADO.ExecuteStoredProcedure(g_sConnStr)
                                    g_iMCXOrderLinesRead = iNewStartPosn
                                    g_iMCXOrderLinesReadCount = 0
                                Case eUploadType.ODINBSE
                                    objADO.BulkCopy(dt, "ODINBSETrade", g_sConnStr, 300, 500)
                                    objADO.BuildNewSQLCommand("Proc_ODINBSETradeUPloadNew")
                                    objADO.ExecuteStoredProcedure(g_sConnStr)
                                    ' ODINBSE started from g_iODINBSELinesRead and its end offset
                                    ' goes back there; its counter goes to
                                    ' g_iMCXOrderLinesReadCount, the same counter MCXORDER uses.
                                    g_iODINBSELinesRead = iNewStartPosn
                                    g_iMCXOrderLinesReadCount = 0
                                Case eUploadType.MCXSXTN
                                    ' MCXSXTN and MCXSXTD load and store their offsets without any
                                    ' margin step.
                                    objADO.ExecuteNonQuery("TRUNCATE TABLE TradeMCXSXCashUpload", g_sConnStr)
                                    objADO.BulkCopy(dt, "TradeMCXSXCashUpload", g_sConnStr, 300, 500)
                                    objADO.BuildNewSQLCommand("Proc_TradeMCXSXCashUpload")
                                    objADO.ExecuteStoredProcedure(g_sConnStr)
                                    g_iMCXSXTNLinesRead = iNewStartPosn
                                    g_iMCXSXTNLinesReadCount = 0
                                Case eUploadType.MCXSXTD
                                    objADO.ExecuteNonQuery("TRUNCATE TABLE TRADEMCXSXFOUPLOAD", g_sConnStr)
                                    objADO.BulkCopy(dt, "TRADEMCXSXFOUPLOAD", g_sConnStr, 300, 500)
                                    objADO.BuildNewSQLCommand("Proc_TRADEMCXSXFOUPLOADuploadnew")
                                    objADO.ExecuteStoredProcedure(g_sConnStr)
                                    g_iMCXSXTDLinesRead = iNewStartPosn
                                    g_iMCXSXTDLinesReadCount = 0
                                Case eUploadType.SLBM
                                    ' dt1 is read back when AutoSendTrades is set, but this case
                                    ' raises no send event.
                                    iSecCount = SecondsFrom1980(Now)
                                    RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - Truncate TradeSLBMUpload started")
                                    objADO.ExecuteNonQuery("TRUNCATE TABLE TradeSLBMUpload", g_sConnStr)
                                    RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - Truncate TradeSLBMUpload finished")

                                    RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - Bulkcopy started")
                                    objADO.BulkCopy(dt, "TradeSLBMUpload", g_sConnStr, 300, 500)
                                    RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - Bulkcopy finished")
                                    iSecCount = SecondsFrom1980(Now)

                                    Dim dt1 As DataTable
                                    If gblPref.AutoSendTrades = True Then
                                        Dim sQry As String = "SELECT * FROM TradeSLBMUpload WITH (NOLOCK)"
                                        dt1 = objADO.GetDataTable(sQry, g_sConnStr)
                                    End If

                                    iSecCount = SecondsFrom1980(Now)
                                    'Call stored procedure to deal with imported data.(Validate/Delete old data)
                                    RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - PROC_TradeSLBMUpload firing")
                                    objADO.BuildNewSQLCommand("Proc_TradeSLBMUpload")
                                    objADO.ExecuteStoredProcedure(g_sConnStr)
                                    RaiseEvent TrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - PROC_TradeSLBMUpload completed")
                                    iSecCount = SecondsFrom1980(Now)

                                    g_iSLBMLinesReads = iNewStartPosn
                                    RaiseEvent TrdReadLog("------------------------------------------------- EndPosn:" & CStr(g_iSLBMLinesReads))
                                    g_iSLBMLinesReadCount = 0

                                Case eUploadType.MCXGURU 'Depending on Upload Type, populate appropriate table.
                                    ' MCXGURU passes Col5 before Col3 to CalcSpanExp and sets the
                                    ' fifth flag.
                                    objADO.ExecuteNonQuery("TRUNCATE TABLE TradeMCXNewUpload", g_sConnStr)
                                    objADO.BulkCopy(dt, "TradeMCXNewUpload", g_sConnStr, 300, 500)
                                    objADO.BuildNewSQLCommand("Proc_TradeMCXNewUpload")
                                    objADO.ExecuteStoredProcedure(g_sConnStr)
                                    g_iMXGULinesRead = iNewStartPosn

                                    CalcSpanExp(dt, _
                                            "Col5", _
                                            "Col3", Seg, True, True, False, True, True, False, False, False)

                                    Dim sUpdSql As String = "UPDATE SPANExposureMgnMCXGU SET initspanmgn=0 WHERE initspanmgn IS NULL;"
                                    sUpdSql &= "UPDATE SPANExposureMgnMCXGU SET initexpmgn=0 WHERE initexpmgn IS NULL"
                                    objADO.ExecuteNonQuery(sUpdSql, g_sConnStr)

                                    RaiseEvent ReadLineLog(m_UploadType.ToString & ",Time:" & DateAndTime.Now.ToString("hh:mm:ss") & ", EndPos:" & CStr(g_iMXGULinesRead))
                                    g_iMXGULinesReadCount = 0
                                Case eUploadType.MCXOIALerts 'Depending on Upload Type, populate appropriate table.
                                    ' The two alert types only load and store their offsets; no
                                    ' margin step follows.
                                    objADO.ExecuteNonQuery("TRUNCATE TABLE TradeMCXOIAlertsUpload", g_sConnStr)
                                    objADO.BulkCopy(dt, "TradeMCXOIAlertsUpload", g_sConnStr, 300, 500)
                                    objADO.BuildNewSQLCommand("Proc_TradeMCXOIAlertsUpload")
                                    objADO.ExecuteStoredProcedure(g_sConnStr)
                                    g_iMCXOIAlertLinesRead = iNewStartPosn

                                    RaiseEvent ReadLineLog(m_UploadType.ToString & ",Time:" & DateAndTime.Now.ToString("hh:mm:ss") & ", EndPos:" & CStr(g_iMCXOIAlertLinesRead))
                                    g_iMCXOIAlertReadCount = 0
                                Case eUploadType.MCXMAAlerts 'Depending on Upload Type, populate appropriate table.
                                    objADO.ExecuteNonQuery("TRUNCATE TABLE TradeMCXMAAlertsUpload", g_sConnStr)
                                    objADO.BulkCopy(dt, "TradeMCXMAAlertsUpload", g_sConnStr, 300, 500)
                                    objADO.BuildNewSQLCommand("Proc_TradeMCXMAAlertsUpload")
                                    objADO.ExecuteStoredProcedure(g_sConnStr)

                                    g_iMCXMAAlertLinesRead = iNewStartPosn

                                    RaiseEvent ReadLineLog(m_UploadType.ToString & ",Time:" & DateAndTime.Now.ToString("hh:mm:ss") & ", EndPos:" & CStr(g_iMCXMAAlertLinesRead))
                                    g_iMCXMAAlertReadCount = 0
                                Case eUploadType.NseComm 'Depending on Upload Type, populate appropriate table.
                                    ' NseComm and BseComm both fill nulls in SPANExposureMgnNEW.
                                    ' Their CalcSpanExp calls differ in key columns and in which
                                    ' of the last two flags is set.
                                    objADO.ExecuteNonQuery("TRUNCATE TABLE TradeNseCommUpload", g_sConnStr)
                                    objADO.BulkCopy(dt, "TradeNseCommUpload", g_sConnStr, 300, 500)
                                    objADO.BuildNewSQLCommand("Proc_TradeNseCommUpload")
                                    objADO.ExecuteStoredProcedure(g_sConnStr)
                                    g_iNseCommLinesRead = iNewStartPosn

                                    CalcSpanExp(dt, _
                                                "Col3", _
                                                "Col17", Seg, True, True, False, False, False, False, True, False)

                                    Dim sUpdSql As String = "UPDATE SPANExposureMgnNEW SET initspanmgn=0 WHERE initspanmgn IS NULL;UPDATE SPANExposureMgnNEW SET initexpmgn=0 WHERE initexpmgn IS NULL"
                                    objADO.ExecuteNonQuery(sUpdSql, g_sConnStr)
                                    RaiseEvent ReadLineLog(m_UploadType.ToString & ",Time:" & DateAndTime.Now.ToString("hh:mm:ss") & ", EndPos:" & CStr(g_iNseCommLinesRead))
                                    g_iNseCommReadCount = 0
                                Case eUploadType.BseComm
                                    objADO.ExecuteNonQuery("TRUNCATE TABLE TradeBseCommUpload", g_sConnStr)
                                    objADO.BulkCopy(dt, "TradeBseCommUpload", g_sConnStr, 300, 500)
                                    objADO.BuildNewSQLCommand("Proc_TradeBseCommUpload")
                                    objADO.ExecuteStoredProcedure(g_sConnStr)
                                    g_iBseCommLinesRead = iNewStartPosn

                                    CalcSpanExp(dt, _
                                                "Col4", _
                                                "Col19", Seg, True, True, False, False, False, False, False, True)

                                    Dim sUpdSql As String = "UPDATE SPANExposureMgnNEW SET initspanmgn=0 WHERE initspanmgn IS NULL;UPDATE SPANExposureMgnNEW SET initexpmgn=0 WHERE initexpmgn IS NULL"
                                    objADO.ExecuteNonQuery(sUpdSql, g_sConnStr)
                                    RaiseEvent ReadLineLog(m_UploadType.ToString & ",Time:" & DateAndTime.Now.ToString("hh:mm:ss") & ", EndPos:" & CStr(g_iBseCommLinesRead))
                                    g_iBseCommReadCount = 0
                                ' Reached by a type with no case above, such as MCXScrip. Its
                                ' offset global is not advanced, but SaveLastReadPosn and
                                ' ReadComplete still follow.
                                Case Else
                                    MsgBox("File Type is Invalid")
                            End Select
                            RaiseEvent ReadLineLog(m_UploadType.ToString & ",Time:" & Now.ToString("hh:mm:ss tt") & ", EndPosn:" & CStr(iStartPosn))

                            ' Raised after the type's offset global was updated, so the saved
                            ' value includes this pass. The reader and file are closed here and
                            ' again in Finally on every path.
                            RaiseEvent SaveLastReadPosn()
                            sr.Close()
                            fs.Close()
                        Else
                            ' A pass with no rows leaves the offset global unchanged and reports
                            ' m_PrevData together with a count of 0.
                            RaiseEvent ReadComplete(Me, m_PrevData, dt.Rows.Count)
                            Exit Try
                        End If
                    End If

                    ' Final count for a loaded pass: the label base plus the rows loaded.
                    RaiseEvent UpdLineCount(m_iLblCnt + dt.Rows.Count)

                    RaiseEvent ReadComplete(Me, m_PrevData, dt.Rows.Count)
                End If

            End If

        Catch ex As SqlException
            ' SQL failures are only logged and reported. No counter moves and no rewind,
            ' SaveLastReadPosn or ReadComplete happens, so the offset global keeps whatever value
            ' it had when the exception was raised.
            ErrorLog(ex)
            Dim ErrorMsg As String = ""
            ErrorMsg &= "Trade File: " & m_UploadType.ToString
            ErrorMsg &= ", Lines accessed: " & CStr(iStartPosn)
            ErrorLog(ErrorMsg)
            RaiseEvent ShowStatus("Error Occured(SQL)")
        Catch ex As Exception
            ' Any other exception bumps the type's failure counter, and the count decides below
            ' whether the offset is rewound.
            ErrorLog(ex)
            Dim ErrorMsg As String = ""
            ErrorMsg &= "Trade File: " & m_UploadType.ToString
            ErrorMsg &= ", Lines accessed: " & CStr(iStartPosn)
            ErrorLog(ErrorMsg)
            RaiseEvent ShowStatus("Error Occured")
            ' Types without a case here, such as SLBM and the alert types, leave iCurrPosn at 0,
            ' so their offset is always rewound below.
            Select Case UploadType
                Case eUploadType.NSE
                    g_iNCLinesReadCount += 1
                    iCurrPosn = g_iNCLinesReadCount

                Case eUploadType.NFO
                    g_iNDLinesReadCount += 1
                    iCurrPosn = g_iNDLinesReadCount

                Case eUploadType.NSECDSBC
                    g_iNDPLinesReadCount += 1
                    iCurrPosn = g_iNDPLinesReadCount

                Case eUploadType.CurrNSE
                    g_iCULinesReadCount += 1
                    iCurrPosn = g_iCULinesReadCount

                Case eUploadType.MCX
                    ' For MCX the counter becomes Math.Min(count − 10, 0), which is never above 0.
                    ' For example, 4 gives −6, so MCX always takes the rewind branch.
                    g_iMXLinesReadCount = CShort(Math.Min(g_iMXLinesReadCount - 10, 0))
                    iCurrPosn = g_iMXLinesReadCount

                Case eUploadType.MCXSXOTCCurr
                    g_iTXlinesReadCount += 1
                    iCurrPosn = g_iTXlinesReadCount

                Case eUploadType.NCDEX
                    g_iDXLinesReadCount += 1
                    iCurrPosn = g_iDXLinesReadCount

                Case eUploadType.OrderData
                    g_iOrderRecdsCount += 1
                    iCurrPosn = g_iOrderRecdsCount

                Case eUploadType.BSE
                    g_iBCLinesReadCount += 1
                    iCurrPosn = g_iBCLinesReadCount

                Case eUploadType.BSEFO
                    g_iBFLinesReadCount += 1
                    iCurrPosn = g_iBFLinesReadCount

                Case eUploadType.DGCX
                    g_iDGCXLinesReadCount += 1
                    iCurrPosn = g_iDGCXLinesReadCount

                Case eUploadType.IPSTA
                    g_iIPSTALinesReadCount += 1
                    iCurrPosn = g_iIPSTALinesReadCount

                Case eUploadType.BSECD
                    g_iBXLinesReadCount += 1
                    iCurrPosn = g_iBXLinesReadCount

                Case (eUploadType.ICEX)
                    g_iICEXlinesReadCount += 1
                    iCurrPosn = g_iICEXlinesReadCount

                Case (eUploadType.NSELSPOT)
                    g_iNSLinesReadCount += 1
                    iCurrPosn = g_iNSLinesReadCount

                Case (eUploadType.NCME)
                    g_iNCMELinesReadCount += 1
                    iCurrPosn = g_iNCMELinesReadCount

                Case (eUploadType.MCXORDER)
                    g_iMCXOrderLinesReadCount += 1
                    iCurrPosn = g_iMCXOrderLinesReadCount
                Case (eUploadType.ODINBSE)
                    ' ODINBSE counts its failures on g_iMCXOrderLinesReadCount, the counter
                    ' MCXORDER also uses.
                    g_iMCXOrderLinesReadCount += 1
                    iCurrPosn = g_iMCXOrderLinesReadCount

                Case (eUploadType.MCXSXTN)
                    g_iMCXSXTNLinesReadCount += 1
                    iCurrPosn = g_iMCXSXTNLinesReadCount

                Case (eUploadType.MCXSXTD)
                    g_iMCXSXTDLinesReadCount += 1
                    iCurrPosn = g_iMCXSXTDLinesReadCount
                Case eUploadType.MCXGURU
                    g_iMXGULinesReadCount += 1
                    iCurrPosn = g_iMXGULinesReadCount
            End Select

            ' Counts 1 to 5 rewind the offset global to where the pass began. From the sixth
            ' consecutive failure the global keeps the value it held when the exception was
            ' raised, and no events follow.
            If iCurrPosn < 6 Then '5 Times error occured on this line then increase position and continue
                Select Case UploadType
                    Case eUploadType.NSE
                        g_iNCLinesRead = iOldStartPosn

                    Case eUploadType.NFO
                        g_iNDLinesRead = iOldStartPosn

                    Case eUploadType.NSECDSBC
                        g_iNDPLinesRead = iOldStartPosn

                    Case eUploadType.CurrNSE
                        g_iCULinesRead = iOldStartPosn

                    Case eUploadType.MCX
                        g_iMXLinesRead = iOldStartPosn

                    Case eUploadType.MCXSXOTCCurr
                        g_iTXlinesRead = iOldStartPosn

                    Case eUploadType.NCDEX
                        g_iDXLinesRead = iOldStartPosn

                    Case eUploadType.OrderData
                        g_iOrderRecds = iOldStartPosn

                    Case eUploadType.BSE
                        g_iBCLinesRead = iOldStartPosn

                    Case eUploadType.BSEFO
                        g_iBFLinesRead = iOldStartPosn

                    Case eUploadType.DGCX
                        g_iDGCXLinesReads = iOldStartPosn

                    Case eUploadType.IPSTA
                        g_iIPSTALinesReads = iOldStartPosn

                    Case eUploadType.BSECD
                        g_iBXLinesRead = iOldStartPosn

                    Case (eUploadType.ICEX)
                        g_iICEXlinesRead = iOldStartPosn

                    Case (eUploadType.NSELSPOT)
                        g_iNSLinesRead = iOldStartPosn

                    Case (eUploadType.NCME)
                        g_iNCMELinesRead = iOldStartPosn

                    Case (eUploadType.MCXORDER)
                        g_iMCXOrderLinesRead = iOldStartPosn

                    Case (eUploadType.ODINBSE)
                        g_iODINBSELinesRead = iOldStartPosn

                    Case (eUploadType.MCXSXTN)
                        g_iMCXSXTNLinesRead = iOldStartPosn

                    Case (eUploadType.MCXSXTD)
                        g_iMCXSXTDLinesRead = iOldStartPosn
                    Case eUploadType.MCXGURU
                        g_iMXGULinesRead = iOldStartPosn
                End Select
                RaiseEvent ReadLineLog(m_UploadType.ToString & ",Time:" & Now.ToString("hh:mm:ss tt") & ", ErrorEndPosn:" & CStr(iStartPosn))
                ' Raised after the rewind, so the persisted offset is the start of the failed
                ' pass. ReadComplete then reports 0 rows.
                RaiseEvent SaveLastReadPosn()
                RaiseEvent UpdLineCount(m_iLblCnt + 0)

                RaiseEvent ReadComplete(Me, m_PrevData, 0)
            End If
        Finally
            ' Runs on every exit path, including Exit Try, Exit Sub and both catch blocks. Closing
            ' an already closed reader or stream does nothing.
            If Not IsNothing(sr) Then sr.Close()
            If Not IsNothing(fs) Then fs.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Checks the first row of a DataTable instead of a split line, using this overload's own
    ''' column index per type. Rows(0) on an empty table throws, the exception is caught, and the
    ''' function returns False.
    ''' </summary>
    Private Function ValidateTradeDate(ByVal dt As DataTable) As Boolean
        Try
            Dim TDt As Date = N2D(CUInt(g_DTExpiry))
            Dim dtE As Date = N2D(CUInt(g_DTExpiry))
            ' Index 19 is the default for any type the Select below does not list.
            Dim arrindex As Int16 = 19
            Select Case UploadType
                Case eUploadType.NSE
                    arrindex = 19
                Case eUploadType.NFO, eUploadType.NSECDSBC
                    arrindex = 22
                Case eUploadType.CurrNSE, eUploadType.NCDEX
                    arrindex = 21
                Case eUploadType.OrderData
                    arrindex = 31
                Case (eUploadType.MCX)
                    arrindex = 24
                Case eUploadType.MCXSXOTCCurr
                    arrindex = 24
                Case eUploadType.NSECDS
                    arrindex = 47
                Case eUploadType.BSE
                    arrindex = 19
                Case eUploadType.ICEX
                    arrindex = 4
                Case eUploadType.NSELSPOT
                    arrindex = 24
                ' These types skip the date check and count as valid.
                Case eUploadType.NCME, eUploadType.ODINBSE, eUploadType.MCXORDER
                    'nothing yet
                    Return True
            End Select

            If UploadType = eUploadType.BSE Then
                ' Compares column 9 with today's date in yyyy-MM-dd form. If they differ,
                ' answering No leaves the function at End Function, which returns False.
                If CStr(dt.Rows(0)(9)) <> Format(Now, "yyyy-MM-dd") Then
                    If MsgBox("You Have Not Selected Today's Trade File, do you want to continue?Y/N", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        Return True
                    End If
                Else : Return True
                End If
            ElseIf UploadType = eUploadType.ICEX Then
                If CStr(dt.Rows(0)(3)) <> Format(Now, "yyyyMMdd") Then
                    If MsgBox("You Have Not Selected Today's Trade File, do you want to continue?Y/N", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        Return True
                    End If
                Else : Return True
                End If
            Else
                ' Both sides are formatted with the current culture's short date pattern, and
                ' CDate also parses the field by that culture.
                If FormatDateTime(Now, DateFormat.ShortDate) <> FormatDateTime(CDate(dt.Rows(0)(arrindex)), DateFormat.ShortDate) Then
                    If MsgBox("You Have Not Selected Today's Trade File, do you want to continue?Y/N", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        Return True
                    End If
                Else : Return True
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Date check used by ReadTrdFile on split fields. It returns True when the date matches, when
    ''' the type skips the check, or when the user agrees to continue. It returns False when the
    ''' user declines or an exception is caught.
    ''' </summary>
    Private Function ValidateTradeDate(ByVal alTradeData() As String) As Boolean
        Try
            Dim TDt As Date = N2D(CUInt(g_DTExpiry))
            Dim dtE As Date = N2D(CUInt(g_DTExpiry))
            Dim arrindex As Int16 = 19
            Select Case UploadType
                Case eUploadType.NSE
                    arrindex = 19
                Case eUploadType.NFO, eUploadType.NSECDSBC
                    arrindex = 22
                Case eUploadType.CurrNSE, eUploadType.NCDEX
                    arrindex = 21
                Case eUploadType.OrderData
                    arrindex = 31
                Case eUploadType.MCX
                    arrindex = 24
                Case eUploadType.MCXSXOTCCurr, eUploadType.MCXSXTN, eUploadType.MCXSXTD
                    arrindex = 24
                Case eUploadType.NSECDS
                    arrindex = 47
                Case eUploadType.BSE
                    arrindex = 23
                Case eUploadType.ICEX
                    arrindex = 4
                Case eUploadType.NSELSPOT
                    arrindex = 24
                Case eUploadType.BSEFO
                    arrindex = 1
                Case eUploadType.BSECD
                    arrindex = 1
                Case eUploadType.SLBM
                    arrindex = 19
                ' These types skip the date check and count as valid.
                Case eUploadType.NCME, eUploadType.ODINBSE, eUploadType.MCXORDER, eUploadType.MCXOIALerts, eUploadType.MCXMAAlerts, eUploadType.NseComm, eUploadType.BseComm
                    ' nothing yet
                    Return True
            End Select

            If UploadType = eUploadType.BSE Then
                ' In a .NET custom format, "/" becomes the current culture's date separator. Field
                ' 9 must therefore match today's date with that separator, for example 2-digit
                ' month and day with the local separator.
                If CStr(alTradeData(9)) <> Format(Now, "yyyy/MM/dd") Then
                    If MsgBox("You Have Not Selected Today's Trade File, do you want to continue?Y/N", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        Return True
                    End If
                Else : Return True
                End If
            ElseIf UploadType = eUploadType.ICEX Then
                If CStr(alTradeData(3)) <> Format(Now, "yyyyMMdd") Then
                    If MsgBox("You Have Not Selected Today's Trade File, do you want to continue?Y/N", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        Return True
                    End If
                Else : Return True
                End If
            ElseIf UploadType = eUploadType.DGCX Then
                ' DGCX and SLBM look for today's date as "dd MMM yyyy" inside a field, and IPSTA
                ' as "ddMMyyyy", using Contains rather than equality. Month names follow the
                ' current culture.
                If CStr(alTradeData(23).Contains(Format(Now, "dd MMM yyyy"))) = True Then
                    Return True
                Else
                    If MsgBox("You Have Not Selected Today's Trade File, do you want to continue?Y/N", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        Return True
                    End If
                End If
            ElseIf UploadType = eUploadType.IPSTA Then
                If CStr(alTradeData(23).Contains(Format(Now, "ddMMyyyy"))) = True Then
                    Return True
                Else
                    If MsgBox("You Have Not Selected Today's Trade File, do you want to continue?Y/N", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        Return True
                    End If
                End If
            ElseIf UploadType = eUploadType.SLBM Then
                If CStr(alTradeData(20).Contains(Format(Now, "dd MMM yyyy"))) = True Then
                    Return True
                Else
                    If MsgBox("You Have Not Selected Today's Trade File, do you want to continue?Y/N", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        Return True
                    End If
                End If
            Else
                ' Both outcomes of this comparison return True. For these types, False comes only
                ' when the indexed field is missing or CDate cannot parse it, which sends control
                ' to the Catch.
                If FormatDateTime(Now, DateFormat.ShortDate) <> FormatDateTime(CDate(alTradeData(arrindex)), DateFormat.ShortDate) Then
                    Return True
                End If
                Return True
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Checks the first line of a file read from offset 0. The field at the column number mapped to
    ''' this upload type is sent to Proc_ValidScrip, and -1 means no check. True is returned once
    ''' the call completes, whatever rows come back, and False comes only from the Catch path.
    ''' </summary>
    Private Function ValidateTradeData(ByVal alTradeData() As String) As Boolean
        Try
            Dim objADO As New clsADO
            Dim dt1 As DataTable
            ' The map from upload type to column number is loaded from Proc_getTrdInfo when it is
            ' missing or lacks this type, and a new Hashtable replaces the old one. If the
            ' procedure returns no rows, the map is left as it was.
            If IsNothing(g_htTradeInfo) OrElse IsNothing(g_htTradeInfo(CInt(UploadType))) Then
                objADO.BuildNewSQLCommand("Proc_getTrdInfo")
                dt1 = objADO.GetDataTableFromSP(g_sConnStr)
                If Not IsNothing(dt1) AndAlso dt1.Rows.Count > 0 Then
                    g_htTradeInfo = New Hashtable
                    For i As Integer = 0 To dt1.Rows.Count - 1
                        ' Only the first colNo seen for each upload type is kept; later duplicates
                        ' are skipped.
                        If Not g_htTradeInfo.Contains(Conv2Int(dt1.Rows(i)("UploadType"))) Then
                            g_htTradeInfo.Add(Conv2Int(dt1.Rows(i)("UploadType")), Conv2Int(dt1.Rows(i)("colNo")))
                        End If
                    Next
                End If
                objADO = Nothing
            End If
            Dim ColNo As Integer = 0
            ' A type still missing from the map gives Nothing, and CInt turns that into column 0.
            ' If the map itself is Nothing, the lookup throws and the function returns False.
            ColNo = CInt(g_htTradeInfo(CInt(UploadType)))
            If ColNo = -1 Then
                Return True
            Else
                objADO = New clsADO
                objADO.BuildNewSQLCommand("Proc_ValidScrip")
                ' A line with fewer fields than ColNo + 1 throws here, and the function returns
                ' False.
                objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripName", alTradeData(ColNo), ParameterDirection.Input)
                objADO.AddParameterToSQLCommand(SqlDbType.Int, "@UploadType", UploadType, ParameterDirection.Input)
                dt1 = objADO.GetDataTableFromSP(g_sConnStr)
                If Not IsNothing(dt1) AndAlso dt1.Rows.Count > 0 Then
                    Dim bValue As Boolean = (dt1.Rows(0)("Status").ToString = "Y")
                End If
                objADO = Nothing
                Return True
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

End Class
