' Holds the scrip master for up to 19 exchange segments, from downloaded batches to the lookups
' the rest of the program runs on it. Raw arrays come in through the Add...2AL and Add...Summ2HT
' methods and wait in per-segment lists. QueueAL2DT records what to convert. DownloadComplete
' drains that queue through the segment converters, merges the per-segment DataTables into one
' table, writes it compressed to ScripMaster.bin and raises DownloadCompleted. ReadFromFile
' reverses the save by splitting the merged table back into segment tables. Token lookups read the
' merged table, while the underlying, expiry and strike lists read segment tables through
' GetFilteredData, and several of them wait on m_InProcess while a merge runs.
Option Strict Off
Imports ClassLibrary

Public Class clsScripMaster
    ''' <summary>
    ''' Raised by the NSEFO, BSEFO, NSECurr and MCXCurr converters when an incremental conversion
    ''' finds more than one queued batch for its segment; that conversion then returns at once and
    ''' leaves its batches in the list.
    ''' </summary>
    Public Event ReqMasterFullDwnld(ByVal seg As Custom.ExchSegment)
    ''' <summary>
    ''' Raised by ReadFromFile after the saved master has been split and old expiries removed; it is
    ''' not raised when the file does not exist.
    ''' </summary>
    Public Event ReadMasterDone()
    ''' <summary>
    ''' Raised at the end of DownloadComplete, after the merged table has been written to disk and
    ''' the completion flag set.
    ''' </summary>
    Public Event DownloadCompleted()


    ''' <summary>
    ''' One DataTable per segment, indexed by the ExchSegment value. The constructor resizes it to
    ''' 19 slots (0 to 18), and CreateMasterDT gives each slot the same 35-column schema, which is
    ''' what lets MergeDataTables combine the tables and SplitDataTables rebuild them.
    ''' </summary>
    Private m_dt() As DataTable = {}
    ''' <summary>
    ''' Union of all segment tables. Token lookups search it and SaveDT2File persists it;
    ''' MergeDataTables and ReadFromFile replace it as a whole.
    ''' </summary>
    Private m_dtMerged As DataTable
    ''' <summary>
    ''' Per-segment list of raw batches still waiting for conversion. Each item is a whole array
    ''' exactly as handed to an Add...2AL method, so each converter casts the items back to the
    ''' array type its segment uses.
    ''' </summary>
    Private m_alMasters() As ArrayList
    'Here htfnosumm is used to store additional paramaters such as mktlot , expriy etc. which is not part of scripMaster_L2
    Private m_htFNOSumm As Hashtable, m_htCurrSumm As Hashtable, m_htMCXCurrSumm As Hashtable, m_htBSEFOSumm As Hashtable
    ''' <summary>
    ''' Master file in the application folder; SaveDT2File keeps a copy with a "_1" suffix while it
    ''' rewrites it.
    ''' </summary>
    Private m_sMasterFile As String = Application.StartupPath & "\ScripMaster.bin"
    ''' <summary>
    ''' Cache of underlying-name arrays keyed by segment, filled by GetUnderlyings; each converter
    ''' removes its own segment's entry so the next request rebuilds it from the new rows.
    ''' </summary>
    Private m_htUnderlyings As New Hashtable
    Private m_aICEXUnderlyings() As String = {}
    ''' <summary>
    ''' Expiry strings shared by every segment. m_AllExpiriesSeg records which segment filled the
    ''' array, and Nothing there forces the segment-wide GetAllExpiries overload to rebuild on its
    ''' next call.
    ''' </summary>
    Private m_aAllExpiries() As String = {}
    Private m_AllExpiriesSeg As Nullable(Of Custom.ExchSegment)
    ''' <summary>
    ''' Cached, sorted scrip lists, where an empty array means not built yet; ConvertAL2DTCash
    ''' empties the NSE or BSE list for the exchange it converts.
    ''' </summary>
    Private m_aNSEScrips() As String = {}
    Private m_aNSECurrScrips() As String = {}
    Private m_aBSEScrips() As String = {}

    ''' <summary>
    ''' Conversion tickets of {segment, full flag}. QueueAL2DT creates the queue on first use, and
    ''' ConvertAL2DT drains it in the order the tickets were queued.
    ''' </summary>
    Private m_QueueAL2DT As Queue
    ''' <summary>
    ''' Download state for indices 0 to 18, read and written through DwnldStatus; a segment value
    ''' above 18 throws IndexOutOfRangeException.
    ''' </summary>
    Private m_DwnldStatus(18) As mdlCommon.eDwnldStatus

    ''' <summary>
    ''' Set True by DownloadComplete once a save has run; apart from the property setter, nothing in
    ''' this class sets it back to False.
    ''' </summary>
    Private m_bDwnldComp As Boolean
    Public Property DwnldComp() As Boolean
        Get
            Return m_bDwnldComp
        End Get
        Set(value As Boolean)
            m_bDwnldComp = value
        End Set
    End Property
    ''' <summary>
    ''' True only while MergeDataTables rebuilds m_dtMerged. GetSymbol, GetSegment, GetMarketLot,
    ''' GetMultFactor and IsOptionScrip loop on it before they select.
    ''' </summary>
    Private m_InProcess As Boolean = False
    ''' <summary>
    ''' Gives the number of batches (arrays) queued for the segment, not the number of scrips: two
    ''' AddFNOScrips2AL calls give 2 whatever their sizes.
    ''' </summary>
    Default Public ReadOnly Property ALCount(ByVal Segment As Custom.ExchSegment) As Integer
        Get
            ' The segment value indexes the list directly, so only 0 to 18 are valid.
            Return m_alMasters(Segment).Count
        End Get
    End Property
    Public Property DwnldStatus(ByVal Segment As Custom.ExchSegment) As mdlCommon.eDwnldStatus
        Get
            Return m_DwnldStatus(Segment)
        End Get
        Set(ByVal value As mdlCommon.eDwnldStatus)
            m_DwnldStatus(Segment) = value
        End Set
    End Property
    ''' <summary>
    ''' Creates the 19 batch lists and the 19 table slots before CreateMasterDT runs, because that
    ''' method relies on m_dt already having its final length. A failure is logged and leaves the
    ''' object partly built.
    ''' </summary>
    Public Sub New()
        Try
            ReDim m_alMasters(18)
            Dim iCount As Integer
            For iCount = 0 To m_alMasters.Length - 1
                m_alMasters(iCount) = New ArrayList
            Next
            ReDim m_dt(18)
            m_htFNOSumm = New Hashtable
            m_htCurrSumm = New Hashtable
            m_htMCXCurrSumm = New Hashtable
            m_htBSEFOSumm = New Hashtable
            ' Runs after ReDim m_dt, so each of the 19 slots receives a table and its columns.
            CreateMasterDT()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
   
    ''' <summary>
    ''' Drops the segment's queued batches and, for the four derivative and currency segments, their
    ''' ContractID summaries. The converters call it last because they read the summaries while they
    ''' fill rows.
    ''' </summary>
    Public Sub ClearMasterAL(ByVal Segment As Custom.ExchSegment)
        Try
            m_alMasters(Segment).Clear()
            If Segment = Custom.ExchSegment.NSEFO Then
                m_htFNOSumm.Clear()
            End If
            If Segment = Custom.ExchSegment.NSECurr Then
                m_htCurrSumm.Clear()
            End If
            If Segment = Custom.ExchSegment.MCXCurr Then
                m_htMCXCurrSumm.Clear()
            End If
            If Segment = Custom.ExchSegment.BSEFO Then
                m_htBSEFOSumm.Clear()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Queues one cash batch for the given segment; ConvertAL2DTCash later casts it back to
    ''' MasterDnldScripDetails().
    ''' </summary>
    Public Sub AddCashScrips2AL(ByVal stScripDet() As Custom.MasterDnldScripDetails, ByVal Segment As Custom.ExchSegment)
        Try
            m_alMasters(Segment).Add(stScripDet)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Indexes each summary by ContractID for the NSEFO converter. ContractID 0 is skipped, and a
    ''' repeated ContractID keeps the first entry: with two entries for 55, only the first is
    ''' stored. Must run before ConvertAL2DTFNO for the same contracts.
    ''' </summary>
    Public Sub AddFNOSumm2HT(ByVal stFNOSumm() As Custom.FNOMasterSummArray)
        Try
            For Each stFNOSumm2HT In stFNOSumm
                If stFNOSumm2HT.ContractID <> 0 AndAlso m_htFNOSumm.Contains(stFNOSumm2HT.ContractID) = False Then
                    m_htFNOSumm.Add(stFNOSumm2HT.ContractID, stFNOSumm2HT)
                End If
            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Always queues under NSEFO; the matching summaries go in through AddFNOSumm2HT.
    ''' </summary>
    Public Sub AddFNOScrips2AL(ByVal stFNOScripDetArray() As Custom.FNOMasterDetArray)
        Try
            m_alMasters(Custom.ExchSegment.NSEFO).Add(stFNOScripDetArray)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same rules as AddFNOSumm2HT, for the table that ConvertAL2DTCurr reads.
    ''' </summary>
    Public Sub AddCurrSumm2HT(ByVal stFNOSumm() As Custom.FNOMasterSummArray)
        Try
            For Each stFNOSumm2HT In stFNOSumm
                If stFNOSumm2HT.ContractID <> 0 AndAlso m_htCurrSumm.Contains(stFNOSumm2HT.ContractID) = False Then
                    m_htCurrSumm.Add(stFNOSumm2HT.ContractID, stFNOSumm2HT)
                End If
            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same rules as AddFNOSumm2HT, for the table that ConvertAL2DTMCXCurr reads.
    ''' </summary>
    Public Sub AddMCXCurrSumm2HT(ByVal stFNOSumm() As Custom.FNOMasterSummArray)
        Try
            For Each stFNOSumm2HT In stFNOSumm
                If stFNOSumm2HT.ContractID <> 0 AndAlso m_htMCXCurrSumm.Contains(stFNOSumm2HT.ContractID) = False Then
                    m_htMCXCurrSumm.Add(stFNOSumm2HT.ContractID, stFNOSumm2HT)
                End If
            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same rules as AddFNOSumm2HT, for the table that ConvertAL2DTBSEFNO reads; that converter
    ''' trims each summary's Symbol, so each queued ContractID needs an entry here first.
    ''' </summary>
    Public Sub AddBSEFOSumm2HT(ByVal stFNOSumm() As Custom.FNOMasterSummArray)
        Try
            For Each stFNOSumm2HT In stFNOSumm
                If stFNOSumm2HT.ContractID <> 0 AndAlso m_htBSEFOSumm.Contains(stFNOSumm2HT.ContractID) = False Then
                    m_htBSEFOSumm.Add(stFNOSumm2HT.ContractID, stFNOSumm2HT)
                End If
            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Always queues under NSECurr; the summaries go in through AddCurrSumm2HT.
    ''' </summary>
    Public Sub AddCurrScrips2AL(ByVal stFNOScripDetArray() As Custom.FNOMasterDetArray)
        Try
            m_alMasters(Custom.ExchSegment.NSECurr).Add(stFNOScripDetArray)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Always queues under MCXCurr; the summaries go in through AddMCXCurrSumm2HT.
    ''' </summary>
    Public Sub AddMCXCurrScrips2AL(ByVal stFNOScripDetArray() As Custom.FNOMasterDetArray)
        Try
            m_alMasters(Custom.ExchSegment.MCXCurr).Add(stFNOScripDetArray)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Always queues under BSEFO; the summaries go in through AddBSEFOSumm2HT.
    ''' </summary>
    Public Sub AddBSEFOScrips2AL(ByVal stFNOScripDetArray() As Custom.FNOMasterDetArray)
        Try
            m_alMasters(Custom.ExchSegment.BSEFO).Add(stFNOScripDetArray)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Queues an ICEX-style batch for any segment, and AddData2AL does the same with its arguments
    ''' in the other order. The segment decides later whether ConvertAL2DTICEX or ConvertAL2DT reads
    ''' the batch.
    ''' </summary>
    Public Sub AddICEX2AL(ByVal Seg As Custom.ExchSegment, ByVal stICEXDet() As Custom.ICEXMasterDnldArray)
        Try
            m_alMasters(Seg).Add(stICEXDet)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Public Sub AddData2AL(ByVal stICEXDet() As Custom.ICEXMasterDnldArray, ByVal segment As Custom.ExchSegment)
        Try
            m_alMasters(segment).Add(stICEXDet)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Gives every slot in m_dt the same columns in the same order. Only string columns get a
    ''' MaxLength from the third value, and the widths given for numeric columns are ignored. Adding
    ''' an existing column name throws, so this has to run on tables without columns, as the
    ''' constructor does.
    ''' </summary>
    Public Sub CreateMasterDT()
        Try
            Dim iSeg As Integer
            ' Covers every slot, which is 19 after the constructor.
            For iSeg = 0 To m_dt.Length - 1
                If m_dt(iSeg) Is Nothing Then m_dt(iSeg) = New DataTable("ScripMaster")
                ' Each entry is name, type and width. Writing a string longer than its width, such
                ' as a 51-character Name, throws in ADO.NET; the converter then logs the exception
                ' and stops the rest of that segment's batches.
                Dim oDtInfo(,) As Object = {{"Exch", GetType(String), 1}, _
                                           {"ExchType", GetType(String), 1}, _
                                           {"ScripCode", GetType(Double), 10}, _
                                           {"Name", GetType(String), 50}, _
                                           {"Expiry", GetType(Integer), 4}, _
                                           {"CPType", GetType(String), 4}, _
                                           {"UnderlyingType", GetType(String), 1}, _
                                           {"StrikePrice", GetType(Single), 8}, _
                                           {"MktLot", GetType(Integer), 10}, _
                                           {"LastRate", GetType(Double), 10}, _
                                           {"PreviousClose", GetType(Double), 10}, _
                                           {"RecordUpdatedOn", GetType(Integer), 5}, _
                                           {"TradeForTrade", GetType(String), 1}, _
                                           {"Series", GetType(String), 4}, _
                                           {"TickSize", GetType(Single), 4}, _
                                           {"FaceValue", GetType(Single), 4}, _
                                           {"RecordDate", GetType(Integer), 4}, _
                                           {"ExDate", GetType(Integer), 4}, _
                                           {"BCStartDt", GetType(Integer), 4}, _
                                           {"BCEndDt", GetType(Integer), 4}, _
                                           {"NDStartDt", GetType(Integer), 4}, _
                                           {"NDEndDt", GetType(Integer), 4}, _
                                           {"Purpose", GetType(String), 25}, _
                                           {"ISIN", GetType(String), 15}, _
                                           {"Category", GetType(String), 10}, _
                                           {"AllowedinPreOpen", GetType(String), 1}, _
                                           {"Group", GetType(String), 10}, _
                                           {"HairCut", GetType(Single), 4}, _
                                           {"Multiplier", GetType(Integer), 10}, _
                                           {"PriceMultiplier", GetType(Integer), 10}, _
                                           {"CmdtyGrp", GetType(String), 10}, _
                                           {"inst_name", GetType(String), 10}, _
                                           {"Quotation_Unit", GetType(String), 10}, _
                                           {"Price_Quotation", GetType(String), 10}, _
                                           {"UnderLying", GetType(String), 50}}
                Dim iCol As Integer
                ' GetUpperBound(0) is 34 for the 35 definitions, so each one is added.
                For iCol = 0 To oDtInfo.GetUpperBound(0)
                    Dim DB As New DataColumn
                    DB.ColumnName = oDtInfo(iCol, 0).ToString
                    DB.DataType = oDtInfo(iCol, 1)
                    ' For example, Name gets MaxLength 50, while ScripCode, a Double, gets no
                    ' limit despite its 10.
                    If DB.DataType Is GetType(String) Then DB.MaxLength = Conv2Int(oDtInfo(iCol, 2))
                    m_dt(iSeg).Columns.Add(DB)

                Next
            Next

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Only records the request. Nothing is converted until ConvertAL2DT runs, normally through
    ''' DownloadComplete.
    ''' </summary>
    Public Sub QueueAL2DT(ByVal Segment As Custom.ExchSegment, ByVal bFull As Boolean)
        Try
            ' The queue is created here, so ConvertAL2DT depends on at least one earlier call to
            ' this method.
            If m_QueueAL2DT Is Nothing Then m_QueueAL2DT = New Queue
            m_QueueAL2DT.Enqueue(New Object() {Segment, bFull})
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Marks the segment Completed, then converts every queued ticket for every segment, not only
    ''' this one. Merging has to come before SaveDT2File because the save writes m_dtMerged. Returns
    ''' True when it gets to the end; if something throws here, the exception is logged, False (the
    ''' Boolean default) is returned and DownloadCompleted is not raised.
    ''' </summary>
    Public Function DownloadComplete(ByVal Segment As Custom.ExchSegment) As Boolean
        Try

            m_DwnldStatus(Segment) = eDwnldStatus.Completed
            ConvertAL2DT()
            Dim sStatus As String = GetStatus()
            ' The status returns to Idle once conversion has run, before merging and saving.
            m_DwnldStatus(Segment) = eDwnldStatus.Idle
            MergeDataTables()
            ' The file is rewritten from the whole merged table on each completed download.
            SaveDT2File(m_dtMerged)
            m_bDwnldComp = True
            RaiseEvent DownloadCompleted()

            Return True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Concatenates the 19 status values in index order into one string.
    ''' </summary>
    Private Function GetStatus() As String
        Dim sStr As String = String.Empty
        Dim iCount As Integer
        For iCount = 0 To 18
            sStr = sStr & m_DwnldStatus(iCount)
        Next
        Return sStr
    End Function
    ''' <summary>
    ''' Resets all 19 slots to Idle.
    ''' </summary>
    Private Sub SetDwnldStatus2Idle()
        Dim i As Integer
        For i = 0 To 18
            m_DwnldStatus(i) = eDwnldStatus.Idle
        Next
    End Sub
    ''' <summary>
    ''' Dequeues each ticket and routes it by segment; a segment with no matching Case is dequeued
    ''' and dropped. If the queue was never created, the Count check throws and the exception is
    ''' logged.
    ''' </summary>
    Public Sub ConvertAL2DT()
        Try
            Do While m_QueueAL2DT.Count > 0
                Dim oOrderTicket As Object() = CType(m_QueueAL2DT.Dequeue, Object())
                ' Each ticket is the two-element array built by QueueAL2DT: first the segment,
                ' then the full flag.
                Dim Segment As Custom.ExchSegment = CType(oOrderTicket(0), Short)
                Dim bFull As Boolean = CType(oOrderTicket(1), Boolean)
                ' Select Case takes the first matching Case, so MCXCurr goes to
                ' ConvertAL2DTMCXCurr.
                Select Case Segment
                    Case Custom.ExchSegment.NSECash, Custom.ExchSegment.BSECash
                        ConvertAL2DTCash(Segment, bFull)
                    Case Custom.ExchSegment.NSEFO
                        ConvertAL2DTFNO(bFull)
                    Case Custom.ExchSegment.NSECurr
                        ConvertAL2DTCurr(bFull)
                    Case Custom.ExchSegment.MCXCurr
                        ConvertAL2DTMCXCurr(bFull)
                    Case Custom.ExchSegment.BSEFO
                        ConvertAL2DTBSEFNO(bFull)
                    Case Custom.ExchSegment.ICEXComm, Custom.ExchSegment.ACEComm
                        ConvertAL2DTICEX(Segment, bFull)
                    Case Custom.ExchSegment.MCXComm, Custom.ExchSegment.MCXCurr
                        ConvertAL2DT(bFull, Segment)
                    Case Custom.ExchSegment.NCDEXComm
                        ConvertAL2DT(bFull, Segment)
                End Select
            Loop

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Full mode empties the segment table and adds every scrip as a row; incremental mode updates
    ''' rows whose ScripCode already exists and appends the rest. Example: the table holds 101 and
    ''' 102 and a batch brings 102 and 103; row 102 is overwritten in place and 103 is appended.
    ''' </summary>
    Public Sub ConvertAL2DTCash(ByVal Segment As Custom.ExchSegment, ByVal bFull As Boolean)
        ' Set when the current scrip matched an existing row, so that row is edited in place
        ' rather than added again; it is reset after each such row.
        Dim bRowPresent As Boolean
        Try
            ' Full mode clears the segment's rows first, keeping the columns.
            If bFull Then
                RemoveRowsInDT(Segment)
            End If

            ' An incremental run on an empty table is treated as full, which avoids one Select per
            ' scrip when there is nothing to match.
            If bFull = False Then bFull = (m_dt(Segment).Rows.Count = 0)
            ' Empties the cached name list for this exchange, so GetNSEScrips or GetBSEScrips
            ' rebuilds it from the new rows.
            If Segment = Custom.ExchSegment.NSECash Then
                ReDim m_aNSEScrips(-1)
            Else
                ReDim m_aBSEScrips(-1)
            End If
            Dim iScripGrpCount As Integer
            Dim iScripCount As Integer
            Dim iCount As Integer
            For iScripGrpCount = 0 To m_alMasters(Segment).Count - 1
                ' Each list item must be a MasterDnldScripDetails array, as queued by
                ' AddCashScrips2AL.
                Dim stScripDetArr() As Custom.MasterDnldScripDetails = CType(m_alMasters(Segment).Item(iScripGrpCount), Custom.MasterDnldScripDetails())

                For iScripCount = 0 To stScripDetArr.GetUpperBound(0)
                    Dim drScrip As DataRow
                    ' Entries with ScripCode 0 are skipped, and the loop moves on to the next
                    ' entry.
                    If stScripDetArr(iScripCount).ScripCode = 0 Then Continue For
                    Dim dr() As DataRow
                    If bFull = False Then
                        ' Only the first match is used if the table holds the code more than once.
                        dr = m_dt(Segment).Select("scripcode=" & stScripDetArr(iScripCount).ScripCode)
                        If dr.Length = 0 Then
                            drScrip = m_dt(Segment).NewRow
                        Else
                            drScrip = dr(0)
                            bRowPresent = True
                        End If
                    Else
                        ' Full mode creates a new row without looking for an existing one, so a
                        ' ScripCode repeated across batches yields repeated rows.
                        drScrip = m_dt(Segment).NewRow
                        iCount = iCount + 1
                    End If
                    ' Exch and ExchType must be the codes GetSegmentFilt looks for, or
                    ' SplitDataTables would not put this row back into its segment after a reload.
                    drScrip.Item("Exch") = GetExch(Segment)
                    drScrip.Item("ExchType") = GetExchType(Segment)
                    ' When there is no exact match, ADO.NET matches column names without regard to
                    ' case, so "mktLot" and "name" reach MktLot and Name.
                    drScrip.Item("mktLot") = stScripDetArr(iScripCount).MktLot
                    ' LastRate starts at 0 for cash rows; the ICEX-style converters copy it from
                    ' the batch instead.
                    drScrip.Item("LastRate") = 0
                    drScrip.Item("PreviousClose") = stScripDetArr(iScripCount).PreviousClose
                    drScrip.Item("ScripCode") = stScripDetArr(iScripCount).ScripCode
                    drScrip.Item("Series") = stScripDetArr(iScripCount).Series
                    drScrip.Item("name") = stScripDetArr(iScripCount).Symbol.Trim
                    drScrip.Item("TradeForTrade") = stScripDetArr(iScripCount).TradeForTrade
                    drScrip.Item("TickSize") = stScripDetArr(iScripCount).TickSize
                    drScrip.Item("FaceValue") = stScripDetArr(iScripCount).FaceValue
                    drScrip.Item("ISIN") = stScripDetArr(iScripCount).ISIN
                    drScrip.Item("RecordDate") = stScripDetArr(iScripCount)._RecordDate
                    drScrip.Item("ExDate") = stScripDetArr(iScripCount)._ExDate
                    drScrip.Item("BCStartDt") = stScripDetArr(iScripCount)._BCStartDt
                    drScrip.Item("BCEndDt") = stScripDetArr(iScripCount)._BCEndDt
                    drScrip.Item("NDStartDt") = stScripDetArr(iScripCount)._NDStartDt
                    drScrip.Item("NDEndDt") = stScripDetArr(iScripCount)._NDEndDt
                    drScrip.Item("Purpose") = stScripDetArr(iScripCount).Purpose
                    drScrip.Item("Category") = stScripDetArr(iScripCount).Category
                    ' Stored as "Y" or "N" in a one-character column.
                    If stScripDetArr(iScripCount).AllowedInPreopen Then
                        drScrip.Item("AllowedInPreopen") = "Y"
                    Else
                        drScrip.Item("AllowedInPreopen") = "N"
                    End If

                    drScrip.Item("RecordUpdatedOn") = stScripDetArr(iScripCount).RecordUpdatedOn
                    drScrip.Item("Group") = stScripDetArr(iScripCount).Group
                    drScrip.Item("HairCut") = stScripDetArr(iScripCount).HairCut
                    If bRowPresent Then
                        bRowPresent = False
                    Else
                        m_dt(Segment).Rows.Add(drScrip)
                    End If

                Next
            Next
            ' AcceptChanges clears the row states, and ClearMasterAL then releases the batches; an
            ' exception earlier skips both and leaves the batches queued.
            m_dt(Segment).AcceptChanges()
            ClearMasterAL(Segment)
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Converts the NSEFO batches, taking MktLot, name and Expiry from m_htFNOSumm and the other
    ''' columns from each detail record. In incremental mode only one queued batch is accepted.
    ''' </summary>
    Public Sub ConvertAL2DTFNO(ByVal bFull As Boolean)
        Dim bRowPresent As Boolean

        Try
            ' Example: an incremental ticket with two queued arrays raises the event with NSEFO
            ' and returns; both arrays stay queued and the table is unchanged.
            If bFull = False AndAlso m_alMasters(Custom.ExchSegment.NSEFO).Count > 1 Then
                RaiseEvent ReqMasterFullDwnld(Custom.ExchSegment.NSEFO)
                Exit Sub
            End If
            If bFull Then
                RemoveRowsInDT(Custom.ExchSegment.NSEFO)
            End If
            ' Empties the shared expiry cache and this segment's underlying cache, so the next
            ' list requests read the converted rows.
            ReDim m_aAllExpiries(-1)
            If m_htUnderlyings.Contains(Custom.ExchSegment.NSEFO) Then m_htUnderlyings.Remove(Custom.ExchSegment.NSEFO)
            Dim iScripGrpCount As Integer
            Dim iScripCount As Integer
            For iScripGrpCount = 0 To m_alMasters(Custom.ExchSegment.NSEFO).Count - 1
                ' Each item must be an FNOMasterDetArray array as queued by AddFNOScrips2AL; any
                ' other type makes the cast throw, and the batches stay queued.
                Dim stScripDetArr() As Custom.FNOMasterDetArray = CType(m_alMasters(Custom.ExchSegment.NSEFO).Item(iScripGrpCount), Custom.FNOMasterDetArray())
                For iScripCount = 0 To stScripDetArr.GetUpperBound(0)
                    Dim drScrip As DataRow
                    If stScripDetArr(iScripCount).ScripCode = 0 Then Continue For
                    Dim dr() As DataRow
                    ' Unlike the cash converter, an incremental run here still selects once per
                    ' scrip even when the table is empty.
                    If bFull = False Then
                        dr = m_dt(Custom.ExchSegment.NSEFO).Select("scripcode=" & stScripDetArr(iScripCount).ScripCode)
                        If dr.Length = 0 Then
                            drScrip = m_dt(Custom.ExchSegment.NSEFO).NewRow
                        Else
                            drScrip = dr(0)
                            bRowPresent = True
                        End If
                    Else
                        drScrip = m_dt(Custom.ExchSegment.NSEFO).NewRow
                    End If
                    ' The summary must be in m_htFNOSumm, under this record's ContractID, before
                    ' the conversion runs. A missing entry gives a default structure, which leaves
                    ' MktLot and Expiry at 0 and Symbol empty.
                    Dim stFNOSumm As Custom.FNOMasterSummArray = CType(m_htFNOSumm.Item(stScripDetArr(iScripCount).ContractID), Custom.FNOMasterSummArray)
                    drScrip.Item("Exch") = GetExch(Custom.ExchSegment.NSEFO)
                    drScrip.Item("ExchType") = GetExchType(Custom.ExchSegment.NSEFO)
                    drScrip.Item("mktLot") = stFNOSumm.MktLot
                    drScrip.Item("ScripCode") = stScripDetArr(iScripCount).ScripCode
                    ' Concatenating an empty string turns a Nothing Symbol into an empty string
                    ' before Trim.
                    drScrip.Item("name") = (stFNOSumm.Symbol & "").Trim
                    drScrip.Item("Expiry") = stFNOSumm.Expiry
                    drScrip.Item("LastRate") = 0
                    drScrip.Item("PreviousClose") = stScripDetArr(iScripCount).PreviousClose
                    drScrip.Item("CPType") = stScripDetArr(iScripCount).CPType
                    drScrip.Item("UnderlyingType") = stScripDetArr(iScripCount).UnderlyingType
                    drScrip.Item("StrikePrice") = stScripDetArr(iScripCount).StrikeRate
                    drScrip.Item("TickSize") = stScripDetArr(iScripCount).TickSize(Custom.ExchSegment.NSEFO)
                    drScrip.Item("RecordUpdatedOn") = stScripDetArr(iScripCount).RecordUpdatedOn
                    If bRowPresent Then
                        bRowPresent = False
                    Else
                        m_dt(Custom.ExchSegment.NSEFO).Rows.Add(drScrip)
                    End If
                Next
            Next
            m_dt(Custom.ExchSegment.NSEFO).AcceptChanges()
            ' ClearMasterAL also empties m_htFNOSumm, so the summaries have to be added again
            ' before the next NSEFO batch is converted.
            ClearMasterAL(Custom.ExchSegment.NSEFO)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as ConvertAL2DTFNO, reading m_htBSEFOSumm and writing the BSEFO table.
    ''' </summary>
    Public Sub ConvertAL2DTBSEFNO(ByVal bFull As Boolean)
        Dim bRowPresent As Boolean

        Try
            ' Incremental runs accept a single queued batch; with more, ReqMasterFullDwnld is
            ' raised with BSEFO and the method returns.
            If bFull = False AndAlso m_alMasters(Custom.ExchSegment.BSEFO).Count > 1 Then
                RaiseEvent ReqMasterFullDwnld(Custom.ExchSegment.BSEFO)
                Exit Sub
            End If
            If bFull Then
                RemoveRowsInDT(Custom.ExchSegment.BSEFO)
            End If
            ' Empties the shared expiry cache and the BSEFO underlying cache, as the NSEFO
            ' converter does.
            ReDim m_aAllExpiries(-1)
            If m_htUnderlyings.Contains(Custom.ExchSegment.BSEFO) Then m_htUnderlyings.Remove(Custom.ExchSegment.BSEFO)
            Dim iScripGrpCount As Integer
            Dim iScripCount As Integer
            For iScripGrpCount = 0 To m_alMasters(Custom.ExchSegment.BSEFO).Count - 1
                Dim stScripDetArr() As Custom.FNOMasterDetArray = CType(m_alMasters(Custom.ExchSegment.BSEFO).Item(iScripGrpCount), Custom.FNOMasterDetArray())
                For iScripCount = 0 To stScripDetArr.GetUpperBound(0)
                    Dim drScrip As DataRow
                    If stScripDetArr(iScripCount).ScripCode = 0 Then Continue For
                    Dim dr() As DataRow
                    If bFull = False Then
                        dr = m_dt(Custom.ExchSegment.BSEFO).Select("scripcode=" & stScripDetArr(iScripCount).ScripCode)
                        If dr.Length = 0 Then
                            drScrip = m_dt(Custom.ExchSegment.BSEFO).NewRow
                        Else
                            drScrip = dr(0)
                            bRowPresent = True
                        End If
                    Else
                        drScrip = m_dt(Custom.ExchSegment.BSEFO).NewRow
                    End If
                    ' The lookup uses the record's ContractID, so AddBSEFOSumm2HT must already
                    ' have stored that ContractID.
                    Dim stFNOSumm As Custom.FNOMasterSummArray = CType(m_htBSEFOSumm.Item(stScripDetArr(iScripCount).ContractID), Custom.FNOMasterSummArray)
                    drScrip.Item("Exch") = GetExch(Custom.ExchSegment.BSEFO)
                    drScrip.Item("ExchType") = GetExchType(Custom.ExchSegment.BSEFO)
                    drScrip.Item("mktLot") = stFNOSumm.MktLot
                    drScrip.Item("ScripCode") = stScripDetArr(iScripCount).ScripCode
                    drScrip.Item("name") = stFNOSumm.Symbol.Trim
                    drScrip.Item("Expiry") = stFNOSumm.Expiry
                    drScrip.Item("LastRate") = 0
                    drScrip.Item("PreviousClose") = stScripDetArr(iScripCount).PreviousClose
                    drScrip.Item("CPType") = stScripDetArr(iScripCount).CPType
                    drScrip.Item("UnderlyingType") = stScripDetArr(iScripCount).UnderlyingType
                    drScrip.Item("StrikePrice") = stScripDetArr(iScripCount).StrikeRate
                    drScrip.Item("TickSize") = stScripDetArr(iScripCount).TickSize(Custom.ExchSegment.BSEFO)
                    drScrip.Item("RecordUpdatedOn") = stScripDetArr(iScripCount).RecordUpdatedOn
                    If bRowPresent Then
                        bRowPresent = False
                    Else
                        m_dt(Custom.ExchSegment.BSEFO).Rows.Add(drScrip)
                    End If
                Next
            Next
            m_dt(Custom.ExchSegment.BSEFO).AcceptChanges()
            ClearMasterAL(Custom.ExchSegment.BSEFO)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Reports whether the table holds a row whose Expiry is earlier than the start of tomorrow in
    ''' SecondsFrom1980 units; if the query throws, it returns False, the Boolean default.
    ''' </summary>
    Private Function Chk4NewExpiry(ByVal dt As DataTable) As Boolean
        Try
            Dim drExp() As DataRow
            Dim iExpiry As Integer = SecondsFrom1980(GetDate.Date.AddDays(1))
            drExp = dt.Select("Expiry<" & iExpiry)
            Return drExp.Length > 0
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Same flow as ConvertAL2DTFNO for NSECurr, reading m_htCurrSumm and also copying Multiplier,
    ''' which GetMultFactor later returns.
    ''' </summary>
    Public Sub ConvertAL2DTCurr(ByVal bFull As Boolean)
        Dim bRowPresent As Boolean
        Try
            If bFull = False AndAlso m_alMasters(Custom.ExchSegment.NSECurr).Count > 1 Then
                RaiseEvent ReqMasterFullDwnld(Custom.ExchSegment.NSECurr)
                Exit Sub
            End If
            If bFull Then
                RemoveRowsInDT(Custom.ExchSegment.NSECurr)

            End If
            ' Empties the shared expiry cache and the NSECurr underlying cache before the rows
            ' change.
            ReDim m_aAllExpiries(-1)
            If m_htUnderlyings.Contains(Custom.ExchSegment.NSECurr) Then m_htUnderlyings.Remove(Custom.ExchSegment.NSECurr)
            Dim iScripGrpCount As Integer
            Dim iScripCount As Integer
            For iScripGrpCount = 0 To m_alMasters(Custom.ExchSegment.NSECurr).Count - 1
                Dim stScripDetArr() As Custom.FNOMasterDetArray = CType(m_alMasters(Custom.ExchSegment.NSECurr).Item(iScripGrpCount), Custom.FNOMasterDetArray())
                For iScripCount = 0 To stScripDetArr.GetUpperBound(0)
                    Dim drScrip As DataRow
                    If stScripDetArr(iScripCount).ScripCode = 0 Then Continue For
                    Dim dr() As DataRow
                    If bFull = False Then
                        dr = m_dt(Custom.ExchSegment.NSECurr).Select("scripcode=" & stScripDetArr(iScripCount).ScripCode)
                        If dr.Length = 0 Then
                            drScrip = m_dt(Custom.ExchSegment.NSECurr).NewRow
                        Else
                            drScrip = dr(0)
                            bRowPresent = True
                        End If
                    Else
                        drScrip = m_dt(Custom.ExchSegment.NSECurr).NewRow
                    End If
                    Dim stFNOSumm As Custom.FNOMasterSummArray = CType(m_htCurrSumm.Item(stScripDetArr(iScripCount).ContractID), Custom.FNOMasterSummArray)
                    drScrip.Item("Exch") = GetExch(Custom.ExchSegment.NSECurr)
                    drScrip.Item("ExchType") = GetExchType(Custom.ExchSegment.NSECurr)
                    drScrip.Item("mktLot") = stFNOSumm.MktLot
                    drScrip.Item("ScripCode") = stScripDetArr(iScripCount).ScripCode
                    drScrip.Item("name") = (stFNOSumm.Symbol.Trim & "")
                    drScrip.Item("Expiry") = stFNOSumm.Expiry
                    drScrip.Item("LastRate") = 0
                    drScrip.Item("PreviousClose") = stScripDetArr(iScripCount).PreviousClose
                    drScrip.Item("CPType") = stScripDetArr(iScripCount).CPType
                    drScrip.Item("UnderlyingType") = stScripDetArr(iScripCount).UnderlyingType
                    drScrip.Item("StrikePrice") = stScripDetArr(iScripCount).StrikeRate
                    drScrip.Item("TickSize") = stScripDetArr(iScripCount).TickSize(Custom.ExchSegment.NSECurr)
                    drScrip.Item("RecordUpdatedOn") = stScripDetArr(iScripCount).RecordUpdatedOn
                    drScrip.Item("multiplier") = stScripDetArr(iScripCount).Multiplier
                    If bRowPresent Then
                        bRowPresent = False
                    Else
                        m_dt(Custom.ExchSegment.NSECurr).Rows.Add(drScrip)
                    End If

                Next
            Next
            m_dt(Custom.ExchSegment.NSECurr).AcceptChanges()
            ClearMasterAL(Custom.ExchSegment.NSECurr)
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Same flow as ConvertAL2DTFNO for MCXCurr, reading m_htMCXCurrSumm and copying Multiplier.
    ''' </summary>
    Public Sub ConvertAL2DTMCXCurr(ByVal bFull As Boolean)
        Dim bRowPresent As Boolean
        Try
            If bFull = False AndAlso m_alMasters(Custom.ExchSegment.MCXCurr).Count > 1 Then
                RaiseEvent ReqMasterFullDwnld(Custom.ExchSegment.MCXCurr)
                Exit Sub
            End If
            If bFull Then
                RemoveRowsInDT(Custom.ExchSegment.MCXCurr)

            End If
            ' Empties the shared expiry cache and the MCXCurr underlying cache before the rows
            ' change.
            ReDim m_aAllExpiries(-1)
            If m_htUnderlyings.Contains(Custom.ExchSegment.MCXCurr) Then m_htUnderlyings.Remove(Custom.ExchSegment.MCXCurr)
            Dim iScripGrpCount As Integer
            Dim iScripCount As Integer
            For iScripGrpCount = 0 To m_alMasters(Custom.ExchSegment.MCXCurr).Count - 1
                Dim stScripDetArr() As Custom.FNOMasterDetArray = CType(m_alMasters(Custom.ExchSegment.MCXCurr).Item(iScripGrpCount), Custom.FNOMasterDetArray())
                For iScripCount = 0 To stScripDetArr.GetUpperBound(0)
                    Dim drScrip As DataRow
                    If stScripDetArr(iScripCount).ScripCode = 0 Then Continue For
                    Dim dr() As DataRow
                    If bFull = False Then
                        dr = m_dt(Custom.ExchSegment.MCXCurr).Select("scripcode=" & stScripDetArr(iScripCount).ScripCode)
                        If dr.Length = 0 Then
                            drScrip = m_dt(Custom.ExchSegment.MCXCurr).NewRow
                        Else
                            drScrip = dr(0)
                            bRowPresent = True
                        End If
                    Else
                        drScrip = m_dt(Custom.ExchSegment.MCXCurr).NewRow
                    End If
                    Dim stFNOSumm As Custom.FNOMasterSummArray = CType(m_htMCXCurrSumm.Item(stScripDetArr(iScripCount).ContractID), Custom.FNOMasterSummArray)
                    drScrip.Item("Exch") = GetExch(Custom.ExchSegment.MCXCurr)
                    drScrip.Item("ExchType") = GetExchType(Custom.ExchSegment.MCXCurr)
                    drScrip.Item("mktLot") = stFNOSumm.MktLot
                    drScrip.Item("ScripCode") = stScripDetArr(iScripCount).ScripCode
                    drScrip.Item("name") = (stFNOSumm.Symbol.Trim & "")
                    drScrip.Item("Expiry") = stFNOSumm.Expiry
                    drScrip.Item("LastRate") = 0
                    drScrip.Item("PreviousClose") = stScripDetArr(iScripCount).PreviousClose
                    drScrip.Item("CPType") = stScripDetArr(iScripCount).CPType
                    drScrip.Item("UnderlyingType") = stScripDetArr(iScripCount).UnderlyingType
                    drScrip.Item("StrikePrice") = stScripDetArr(iScripCount).StrikeRate
                    drScrip.Item("TickSize") = stScripDetArr(iScripCount).TickSize(Custom.ExchSegment.MCXCurr)
                    drScrip.Item("RecordUpdatedOn") = stScripDetArr(iScripCount).RecordUpdatedOn
                    drScrip.Item("multiplier") = stScripDetArr(iScripCount).Multiplier

                    If bRowPresent Then
                        bRowPresent = False
                    Else
                        m_dt(Custom.ExchSegment.MCXCurr).Rows.Add(drScrip)
                    End If
                Next
            Next
            m_dt(Custom.ExchSegment.MCXCurr).AcceptChanges()
            ClearMasterAL(Custom.ExchSegment.MCXCurr)
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Converts ICEX-style batches for ICEXComm and ACEComm. Each value comes from the batch entry
    ''' itself, with no summary table, and incremental mode has no single-batch limit.
    ''' </summary>
    Public Sub ConvertAL2DTICEX(ByVal Seg As Custom.ExchSegment, ByVal bFull As Boolean)
        Dim bRowPresent As Boolean

        Try
            If bFull Then
                RemoveRowsInDT(Seg)

            End If
            If m_htUnderlyings.Contains(Seg) Then m_htUnderlyings.Remove(Seg)
            Dim iScripGrpCount As Integer
            Dim iScripCount As Integer
            For iScripGrpCount = 0 To m_alMasters(Seg).Count - 1
                Dim stScripDetArr() As Custom.ICEXMasterDnldArray = CType(m_alMasters(Seg).Item(iScripGrpCount), Custom.ICEXMasterDnldArray())
                For iScripCount = 0 To stScripDetArr.GetUpperBound(0)
                    Dim drScrip As DataRow
                    ' Unlike the cash and FNO converters, a zero ScripCode ends the scan of the
                    ' current array, so entries after it in that array are not converted.
                    If stScripDetArr(iScripCount).ScripCode = 0 Then Exit For
                    Dim dr() As DataRow
                    If bFull = False Then
                        dr = m_dt(Seg).Select("scripcode=" & stScripDetArr(iScripCount).ScripCode)
                        If dr.Length = 0 Then
                            drScrip = m_dt(Seg).NewRow
                        Else
                            drScrip = dr(0)
                            bRowPresent = True
                        End If
                    Else
                        drScrip = m_dt(Seg).NewRow
                    End If
                    drScrip.Item("Exch") = GetExch(Seg)
                    drScrip.Item("ExchType") = GetExchType(Seg)

                    drScrip.Item("ScripCode") = stScripDetArr(iScripCount).ScripCode
                    drScrip.Item("name") = stScripDetArr(iScripCount).Symbol.Trim
                    ' Expiry is taken from the batch entry as it is.
                    drScrip.Item("Expiry") = stScripDetArr(iScripCount).Expiry
                    drScrip.Item("mktLot") = stScripDetArr(iScripCount).MktLot
                    drScrip.Item("TickSize") = stScripDetArr(iScripCount).TickSize
                    drScrip.Item("PreviousClose") = stScripDetArr(iScripCount).PreviousClose
                    ' LastRate and PreviousClose both come from the batch rather than being set to
                    ' zero.
                    drScrip.Item("LastRate") = stScripDetArr(iScripCount).LastRate
                    drScrip.Item("RecordUpdatedOn") = stScripDetArr(iScripCount).RecordUpdatedOn
                    If bRowPresent Then
                        bRowPresent = False
                    Else
                        m_dt(Seg).Rows.Add(drScrip)
                    End If
                Next
            Next
            m_dt(Seg).AcceptChanges()
            ClearMasterAL(Seg)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Converts ICEX-style batches for MCXComm and NCDEXComm, writing commodity group, option type,
    ''' multipliers, quotation fields and underlying besides the columns ConvertAL2DTICEX fills.
    ''' </summary>
    Public Sub ConvertAL2DT(ByVal bFull As Boolean, ByVal Seg As Custom.ExchSegment)
        Dim bRowPresent As Boolean

        Try
            If bFull Then
                RemoveRowsInDT(Seg)
            End If
            ' Removing the cached underlyings makes the next GetUnderlyings call read the
            ' converted rows.
            If m_htUnderlyings.Contains(Seg) Then m_htUnderlyings.Remove(Seg)
            Dim iScripGrpCount As Integer
            Dim iScripCount As Integer
            For iScripGrpCount = 0 To m_alMasters(Seg).Count - 1
                Dim stScripDetArr() As Custom.ICEXMasterDnldArray = CType(m_alMasters(Seg).Item(iScripGrpCount), Custom.ICEXMasterDnldArray())
                For iScripCount = 0 To stScripDetArr.GetUpperBound(0)
                    Dim drScrip As DataRow
                    ' As in ConvertAL2DTICEX, a zero ScripCode ends the scan of the current array.
                    If stScripDetArr(iScripCount).ScripCode = 0 Then Exit For
                    Dim dr() As DataRow
                    If bFull = False Then
                        dr = m_dt(Seg).Select("scripcode=" & stScripDetArr(iScripCount).ScripCode)
                        If dr.Length = 0 Then
                            drScrip = m_dt(Seg).NewRow
                        Else
                            drScrip = dr(0)
                            bRowPresent = True
                        End If
                    Else
                        drScrip = m_dt(Seg).NewRow
                    End If
                    drScrip.Item("Exch") = GetExch(Seg)
                    drScrip.Item("ExchType") = GetExchType(Seg)

                    drScrip.Item("ScripCode") = stScripDetArr(iScripCount).ScripCode
                    drScrip.Item("CmdtyGrp") = stScripDetArr(iScripCount).CommodityGRP
                    drScrip.Item("name") = stScripDetArr(iScripCount).Symbol.Trim
                    drScrip.Item("Expiry") = stScripDetArr(iScripCount).Expiry
                    drScrip.Item("mktLot") = stScripDetArr(iScripCount).MktLot
                    drScrip.Item("TickSize") = stScripDetArr(iScripCount).TickSize
                    drScrip.Item("CPType") = stScripDetArr(iScripCount).CPType
                    drScrip.Item("PreviousClose") = stScripDetArr(iScripCount).PreviousClose
                    drScrip.Item("LastRate") = stScripDetArr(iScripCount).LastRate
                    drScrip.Item("Multiplier") = stScripDetArr(iScripCount).Multiplier
                    drScrip.Item("PriceMultiplier") = stScripDetArr(iScripCount).PriceMultiplier

                    drScrip.Item("Quotation_Unit") = stScripDetArr(iScripCount).inst_name
                    drScrip.Item("Quotation_Unit") = stScripDetArr(iScripCount).Quotation_Unit
                    drScrip.Item("Price_Quotation") = stScripDetArr(iScripCount).Price_Quotation

                    drScrip.Item("RecordUpdatedOn") = stScripDetArr(iScripCount).RecordUpdatedOn
                    drScrip.Item("UnderLying") = stScripDetArr(iScripCount).UnderLying
                    If bRowPresent Then
                        bRowPresent = False
                    Else
                        m_dt(Seg).Rows.Add(drScrip)
                    End If
                Next
            Next
            m_dt(Seg).AcceptChanges()
            ClearMasterAL(Seg)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Copies the current file to the "_1" backup, overwrites the master with the compressed table,
    ''' and copies the backup back if anything fails. The Finally block deletes the backup in both
    ''' cases; File.Delete does nothing when the file is absent.
    ''' </summary>
    Public Sub SaveDT2File(ByVal dt As DataTable)
        Try

            If IO.File.Exists(m_sMasterFile) Then IO.File.Copy(m_sMasterFile, m_sMasterFile & "_1")
            Dim clsDS As New clsCompDecomp
            Dim sBuff() As Byte = clsDS.CompressDataTable(dt)
            ' FileMode.Create truncates an existing file, so a shorter buffer leaves none of the
            ' old bytes behind.
            Using FS As New IO.FileStream(m_sMasterFile, IO.FileMode.Create)
                FS.Write(sBuff, 0, sBuff.Length)
            End Using
        Catch ex As Exception
            ' The backup is copied over the master with overwrite on, restoring the file as it was
            ' before the write.
            If IO.File.Exists(m_sMasterFile & "_1") Then IO.File.Copy(m_sMasterFile & "_1", m_sMasterFile, True)
            ErrorLog(ex)
        Finally
            IO.File.Delete(m_sMasterFile & "_1")
        End Try
    End Sub
    ''' <summary>
    ''' Loads the saved master: the whole file is read into one buffer, decompressed into m_dtMerged
    ''' and split into segment tables, after which RemoveOldExpiries may rewrite the file. Nothing
    ''' happens when the file is absent.
    ''' </summary>
    Public Sub ReadFromFile()
        Try
            If IO.File.Exists(m_sMasterFile) Then
                Dim FS As New IO.FileStream(m_sMasterFile, IO.FileMode.Open, IO.FileAccess.Read)
                ' Sized to the file length, because a VB array declaration takes the upper bound:
                ' a 1000-byte file gives indices 0 to 999.
                Dim sb(Conv2Int(FS.Length - 1)) As Byte
                FS.Read(sb, 0, sb.Length)
                FS.Close()
                Dim clsDS As New clsCompDecomp
                m_dtMerged = clsDS.DecompressDataSet(sb)
                SplitDataTables()
                RemoveOldExpiries()
                RaiseEvent ReadMasterDone()

            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Clears rows but keeps the columns, so the converters can add rows with the same schema; an
    ''' empty slot is left alone.
    ''' </summary>
    Private Sub RemoveRowsInDT(ByVal Segment As Custom.ExchSegment)
        Try
            If m_dt(Segment) Is Nothing Then
            Else
                m_dt(Segment).Clear()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Drops contracts whose Expiry is not later than D2N(Now) from the seven listed segments,
    ''' leaving cash and BSEFO alone. The merged table and the file are rebuilt only if some segment
    ''' actually lost rows.
    ''' </summary>
    Public Sub RemoveOldExpiries()
        Try
            Dim bRemovedOldExpiry As Boolean = False
            Dim aSegs() As Custom.ExchSegment = {Custom.ExchSegment.NSEFO, Custom.ExchSegment.NSECurr, Custom.ExchSegment.MCXComm, Custom.ExchSegment.MCXCurr, Custom.ExchSegment.NCDEXComm, Custom.ExchSegment.ICEXComm, Custom.ExchSegment.ACEComm}
            For Each Seg As Custom.ExchSegment In aSegs
                ' Missing or empty tables are skipped, so no filter is set on them.
                If m_dt(Seg) Is Nothing OrElse m_dt(Seg).Rows.Count <= 0 Then Continue For
                m_dt(Seg).DefaultView.RowFilter = "Expiry>" & D2N(Now)
                ' ToTable copies only the rows that pass the filter and keeps the table name, so
                ' comparing counts tells whether anything expired.
                Dim dtNewDT As DataTable = m_dt(Seg).DefaultView.ToTable(m_dt(Seg).TableName)
                ' When no row expired, the original table is kept, and its DefaultView still
                ' carries this filter.
                If dtNewDT.Rows.Count < m_dt(Seg).Rows.Count Then
                    ' The replacement is taken from the filtered copy's own view, which has no
                    ' filter.
                    m_dt(Seg) = dtNewDT.DefaultView.ToTable
                    dtNewDT = Nothing
                    bRemovedOldExpiry = True
                End If
            Next
            If bRemovedOldExpiry Then
                MergeDataTables()
                SaveDT2File(m_dtMerged)
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds m_dtMerged as a copy of slot 0 plus the rows of each other slot. Without a primary
    ''' key, Merge appends rows, so a ScripCode present in two segments appears twice. m_InProcess
    ''' is cleared on both paths so that a failed merge does not leave readers waiting.
    ''' </summary>
    Public Sub MergeDataTables()
        Try
            m_InProcess = True

            ' Copy leaves slot 0's own table unchanged while the other slots' rows are merged into
            ' the copy.
            m_dtMerged = m_dt(0).Copy
            Dim iCount As Integer
            For iCount = 1 To m_dt.Length - 1
                m_dtMerged.Merge(m_dt(iCount))
            Next
            m_InProcess = False
        Catch ex As Exception
            m_InProcess = False
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds each segment table from m_dtMerged with its GetSegmentFilt filter; slots without a
    ''' filter keep the tables they already have. The merged view's RowFilter stays at the last
    ''' filter set, which Select on m_dtMerged does not use.
    ''' </summary>
    Public Sub SplitDataTables()
        Dim sFilt As String
        Dim iCount As Integer
        Try
            For iCount = 0 To 18
                sFilt = GetSegmentFilt(iCount)
                If sFilt <> String.Empty Then
                    m_dtMerged.DefaultView.RowFilter = sFilt
                    ' ToTable on the filtered view gives each segment its own copy of the matching
                    ' rows.
                    m_dt(iCount) = m_dtMerged.DefaultView.ToTable
                End If
            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Returns a segment's distinct names, cached per segment in m_htUnderlyings. With bAddItemALL
    ''' the cached array is copied after a "--All--" entry, e.g. {"ABC","XYZ"} becomes
    ''' {"--All--","ABC","XYZ"}, and the cached array itself stays as it was.
    ''' </summary>
    Public Function GetUnderlyings(ByVal Segment As Custom.ExchSegment, Optional ByVal bAddItemALL As Boolean = False) As String()
        Try

            ' None has no table, so it is answered before any lookup.
            If Segment = Custom.ExchSegment.None Then Return New String() {}
            If m_htUnderlyings.Contains(Segment) = False Then
                Dim dr() As DataRow = GetFilteredData(Segment, String.Empty, True, New String() {"name"}, bAddItemALL)
                ' GetFilteredData sorts the view by Expiry before taking distinct names, so the
                ' names come in that view order, not alphabetically.
                If dr.Length > 0 Then m_htUnderlyings.Add(Segment, Array.ConvertAll(dr, New Converter(Of DataRow, String)(AddressOf DR2Underlying)))
            End If
            If bAddItemALL Then
                Dim asTmp() As String = CType(m_htUnderlyings.Item(Segment), String())
                Dim sResult() As String = {"--All--"}
                ' ReDim Preserve grows the one-element array to hold every cached name after
                ' "--All--".
                ReDim Preserve sResult(asTmp.Length)
                System.Array.Copy(asTmp, 0, sResult, 1, asTmp.Length)
                Return sResult
            End If
            ' A segment with no rows has no cache entry, so the cast gives Nothing and an empty
            ' array is returned.
            Dim aUnderlyings() As String = CType(m_htUnderlyings.Item(Segment), String())
            If aUnderlyings Is Nothing Then Return New String() {}
            Return aUnderlyings

        Catch ex As Exception
            ErrorLog(ex)
            Return New String() {}
        End Try
    End Function
    ''' <summary>
    ''' Converter for Array.ConvertAll; logs and returns an empty string if the row has no name
    ''' column.
    ''' </summary>
    Private Function DR2Underlying(ByVal dr As DataRow) As String
        Try
            Return dr.Item("name").ToString
        Catch ex As Exception
            ErrorLog(ex)
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Maps a segment to the Exch/ExchType pair its rows carry, e.g. NSEFO to N and D. Any other
    ''' segment gives an empty string, which SplitDataTables treats as no filter and getScripsData
    ''' as no condition.
    ''' </summary>
    Private Function GetSegmentFilt(ByVal Segment As Custom.ExchSegment) As String
        If Segment = Custom.ExchSegment.NSECash Then
            Return "Exch='N' and Exchtype='C'"
        ElseIf Segment = Custom.ExchSegment.BSECash Then
            Return "Exch='B' and Exchtype='C'"
        ElseIf Segment = Custom.ExchSegment.NSEFO Then
            Return "Exch='N' and Exchtype='D'"
        ElseIf Segment = Custom.ExchSegment.NSECurr Then
            Return "Exch='N' and Exchtype='U'"
        ElseIf Segment = Custom.ExchSegment.MCXComm Then
            Return "Exch='M' and Exchtype='M'"
        ElseIf Segment = Custom.ExchSegment.MCXCurr Then
            Return "Exch='M' and Exchtype='U'"
        ElseIf Segment = Custom.ExchSegment.NCDEXComm Then
            Return "Exch='N' and Exchtype='M'"
        ElseIf Segment = Custom.ExchSegment.ICEXComm Then
            Return "Exch='I' and Exchtype='M'"
        ElseIf Segment = Custom.ExchSegment.ACEComm Then
            Return "Exch='A' and ExchType='M'"
        End If
        Return String.Empty
    End Function
    ''' <summary>
    ''' Builds the expiry list for one underlying. With "--ALL--" as underlying it delegates to
    ''' GetAllExpiries, passing "--ALL--" through or first converting the instrument type to a
    ''' CPType clause. NCDEXComm filters CPType by the raw type, with "XX" meaning empty. The listed
    ''' commodity and MCX segments get no converted CPType clause, and every other segment does.
    ''' </summary>
    Public Function GetExpiries(ByVal Segment As Custom.ExchSegment, ByVal sUnderLying As String, ByVal sInstType As String, Optional ByVal bAddItemALL As Boolean = False) As String()
        Try
            If sUnderLying.ToUpper = "--ALL--" Then
                Return GetAllExpiries(Segment, If(sInstType.ToUpper = "--ALL--", sInstType, InstType2CPType(sInstType)), bAddItemALL)
            End If
            Dim sRowFilt As String = "name='" & sUnderLying & "'"
            If Segment = Custom.ExchSegment.NCDEXComm Then
                If sInstType = "XX" Then sInstType = ""
                sRowFilt = sRowFilt & " and (cptype='" & sInstType & "')"
            End If
            Select Case Segment
                Case Custom.ExchSegment.ICEXComm, Custom.ExchSegment.MCXComm, Custom.ExchSegment.MCXCurr, Custom.ExchSegment.NCDEXComm, Custom.ExchSegment.ACEComm
                Case Else
                    ' Example for NSEFO with "ABC" and "Calls": name='ABC' and (cptype='CA' or
                    ' cptype='CE'); the parentheses keep the or inside this clause.
                    sRowFilt = sRowFilt & " and (cptype='" & InstType2CPType(sInstType) & "')"
            End Select

            Dim dr() As DataRow = GetFilteredData(Segment, sRowFilt, True, New String() {"expiry"}, bAddItemALL)
            ' With bAddItemALL the list starts with "--All--", so two expiries give a
            ' three-element array.
            If bAddItemALL Then
                Dim sResult() As String = {"--All--"}
                Dim asData() As String = Array.ConvertAll(dr, New Converter(Of DataRow, String)(AddressOf DR2Expiry))
                ReDim Preserve sResult(asData.Length)
                System.Array.Copy(asData, 0, sResult, 1, asData.Length)
                Return sResult
            End If
            Return Array.ConvertAll(dr, New Converter(Of DataRow, String)(AddressOf DR2Expiry))
        Catch ex As Exception
            ErrorLog(ex)
            Return New String() {}
        End Try
    End Function
    ''' <summary>
    ''' Filters by CPType only, stores the result in the shared cache and clears m_AllExpiriesSeg,
    ''' so the segment-wide overload rebuilds on its next call. From GetExpiries, sInstType arrives
    ''' already converted by InstType2CPType.
    ''' </summary>
    Public Function GetAllExpiries(ByVal Segment As Custom.ExchSegment, ByVal sInstType As String, ByVal bAddItemALL As Boolean) As String()
        Try
            ' "--ALL--", in any case, delegates to the segment-wide overload.
            If sInstType.ToUpper = "--ALL--" Then
                Return GetAllExpiries(Segment, bAddItemALL)
            End If
            Dim sRowFilt As String = "cptype='" & sInstType & "'"
            Dim dr() As DataRow = GetFilteredData(Segment, sRowFilt, True, New String() {"expiry"}, bAddItemALL)
            m_aAllExpiries = Array.ConvertAll(dr, New Converter(Of DataRow, String)(AddressOf DR2Expiry))
            m_AllExpiriesSeg = Nothing
            Return m_aAllExpiries
        Catch ex As Exception
            ErrorLog(ex)
            Return New String() {}
        End Try
    End Function
    Public Function GetAllExpiries(ByVal Segment As Custom.ExchSegment, ByVal bAddItemALL As Boolean) As String()
        Try
            ' m_aAllExpiries is one array shared by all segments, and it is filled here while it
            ' is empty or was filled for another segment. The FNO, BSEFO and currency converters
            ' empty it, and the other overload overwrites it.
            If m_aAllExpiries.Length = 0 OrElse m_AllExpiriesSeg Is Nothing OrElse m_AllExpiriesSeg.Value <> Segment Then    'Get the Expiries
                Dim dr() As DataRow = GetFilteredData(Segment, String.Empty, True, New String() {"expiry"}, bAddItemALL)
                m_aAllExpiries = Array.ConvertAll(dr, New Converter(Of DataRow, String)(AddressOf DR2Expiry))
                m_AllExpiriesSeg = Segment
            End If
            Return m_aAllExpiries
        Catch ex As Exception
            ErrorLog(ex)
            Return New String() {}
        End Try
    End Function
    ''' <summary>
    ''' Earliest expiry in the segment table, leaving out the names S&amp;P500 and DJIA;
    ''' GetOptionChain uses it, and 0 comes back if Compute throws.
    ''' </summary>
    Public Function GetCurrExpiry(ByVal Seg As Custom.ExchSegment) As Integer
        Try
            Return Conv2Int(m_dt(Seg).Compute("min(expiry)", "name not in('S&P500','DJIA')"))
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Among rows with the same name and a ScripCode above iToken, returns the one with the lowest
    ''' Expiry; the ScripCode condition, not the expiry, excludes the current contract. Returns 0
    ''' when nothing matches.
    ''' </summary>
    Public Function GetNextExpiryToken(ByVal Seg As Custom.ExchSegment, ByVal iToken As UInt32) As UInt32
        Dim iNextexpToken As UInt32 = 0
        Try
            Dim drScrip() As DataRow
            ' An unknown token makes GetValue return Nothing, and ToString on it throws, so the
            ' function logs and returns 0.
            Dim sCurrUndName As String = GetValue(iToken, "Name").ToString
            drScrip = m_dt(Seg).Select("Name ='" & sCurrUndName & "' And Scripcode>" & iToken, "Expiry asc")
            If IsNothing(drScrip) = False AndAlso drScrip.Length > 0 Then
                iNextexpToken = Conv2UInt(drScrip(0).Item("ScripCode"))
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return iNextexpToken
    End Function
    ''' <summary>
    ''' Reads CPType from the merged table and maps it with mdlCommon.GetInstType; an unknown token
    ''' passes an empty CPType.
    ''' </summary>
    Public Function InstType(ByVal iToken As UInt32) As mdlStructures.eInstType
        Try
            Dim sRowFilt As String = "scripcode=" & iToken.ToString
            Dim dr() As DataRow = m_dtMerged.Select(sRowFilt)
            Dim cpType As String = String.Empty
            If dr.Length > 0 Then
                cpType = dr(0).Item("CPType").ToString
            End If
            Return mdlCommon.GetInstType(cpType)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Returns the text placed between cptype=' and ' in a filter. For calls and puts it closes and
    ''' reopens the quotes, so cptype='CA' or cptype='CE' results. Futures map to an empty CPType,
    ''' and any other text also gives an empty string.
    ''' </summary>
    Private Function InstType2CPType(ByVal sInstType As String) As String
        Try
            If sInstType.ToUpper = "FUTURES" Then Return ""
            If sInstType.ToUpper = "CALLS" Then Return "CA' or cptype='CE"
            If sInstType.ToUpper = "PUTS" Then Return "PA' or cptype='PE"
            If sInstType.ToUpper = "SPREAD" Then Return "SP"
            Return String.Empty
        Catch ex As Exception
            ErrorLog(ex)
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Expiry is stored as seconds since 1980 and is formatted as day, abbreviated month and
    ''' two-digit year.
    ''' </summary>
    Private Function DR2Expiry(ByVal dr As DataRow) As String
        Try
            Dim dt As Date = SecondsFrom1980ToDt(Conv2Int(dr.Item("expiry")))
            Return dt.ToString("ddMMMyy")
        Catch ex As Exception
            ErrorLog(ex)
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Lists distinct strike prices for one underlying, instrument type and expiry, sorted as
    ''' numbers.
    ''' </summary>
    Public Function GetStrikePrices(ByVal Segment As Custom.ExchSegment, ByVal sUnderLying As String, ByVal sInstType As String, ByVal sExpiry As String, Optional ByVal bAddItemALL As Boolean = False) As String()
        Try
            ' The cptype clause is always present, so an unmatched instrument type yields
            ' cptype=''.
            Dim sRowFilt As String = "name='" & sUnderLying & "' and (cptype='" & InstType2CPType(sInstType) & "')"
            ' BSEFO and MCXCurr compare Expiry with the converted date; other segments add 52200
            ' to it. Example: if SecondsFrom1980 gives X for the chosen date, NSEFO rows must have
            ' Expiry = X + 52200.
            If sExpiry.ToUpper <> "--ALL--" Then
                Select Case Segment
                    Case Custom.ExchSegment.BSEFO, Custom.ExchSegment.MCXCurr
                        sRowFilt = sRowFilt & " and expiry=" & SecondsFrom1980(CDate(sExpiry))
                    Case Else
                        sRowFilt = sRowFilt & " and expiry=" & SecondsFrom1980(CDate(sExpiry)) + 52200
                End Select
            End If
            Dim dr() As DataRow = GetFilteredData(Segment, sRowFilt, True, New String() {"strikeprice"}, bAddItemALL)
            Dim aStrikePrices() As Single = Array.ConvertAll(dr, New Converter(Of DataRow, Single)(AddressOf DR2StrikePrices))
            ' Sorting as Single puts 95 before 100, where sorting the strings would put "100"
            ' first.
            Array.Sort(aStrikePrices)
            If bAddItemALL Then
                Dim sResult() As String = {"--All--"}
                ' The sorted values are turned back into text through the Single overload of
                ' DR2StrikePrices.
                Dim asData() As String = Array.ConvertAll(aStrikePrices, New Converter(Of Single, String)(AddressOf DR2StrikePrices))
                ReDim Preserve sResult(asData.Length)
                System.Array.Copy(asData, 0, sResult, 1, asData.Length)
                Return sResult
            End If
            Return Array.ConvertAll(aStrikePrices, New Converter(Of Single, String)(AddressOf DR2StrikePrices))
        Catch ex As Exception
            ErrorLog(ex)
            Return New String() {}
        End Try
    End Function
    ''' <summary>
    ''' Two overloads share this name; Array.ConvertAll picks between them by the Converter type.
    ''' This one returns 0 if reading the row throws.
    ''' </summary>
    Private Function DR2StrikePrices(ByVal dr As DataRow) As Single
        Try
            Return Conv2Sng(dr.Item("strikeprice"))
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    Private Function DR2StrikePrices(ByVal aItem As Single) As String
        Try
            Return aItem.ToString
        Catch ex As Exception
            ErrorLog(ex)
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Fixed value/description pairs offered as instrument types; the value is what
    ''' GetNMUnderlyings filters CPType on.
    ''' </summary>
    Public Function GetNMInstType() As clsValDescPair()
        Try

            Return New clsValDescPair() {New clsValDescPair("XX", "FUTCOM"), New clsValDescPair("ST", "SPOT")}

        Catch ex As Exception
            ErrorLog(ex)
            Return New clsValDescPair() {}
        End Try
    End Function
    ''' <summary>
    ''' Distinct names in segment index 6 whose CPType equals sInstTyp; an empty array when none
    ''' match or the query throws.
    ''' </summary>
    Public Function GetNMUnderlyings(ByVal sInstTyp As String) As String()
        Try

            Dim sFilt As String = "CPType='" & sInstTyp & "'"
            Dim dr() As DataRow = GetFilteredData(6, sFilt, True, New String() {"name"}, False)
            If dr.Length > 0 Then
                Return Array.ConvertAll(dr, New Converter(Of DataRow, String)(AddressOf DR2Underlying))
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return New String() {}
    End Function
    ''' <summary>
    ''' Builds the name list of segment index 7 once; after that the cached array is returned,
    ''' because nothing in this class empties it again.
    ''' </summary>
    Public Function GetICEXUnderlyings(Optional ByVal bAddItemALL As Boolean = False) As String()
        Try
            If m_aICEXUnderlyings.Length = 0 Then
                Dim dr() As DataRow = GetFilteredData(7, String.Empty, True, New String() {"name"}, bAddItemALL)
                m_aICEXUnderlyings = Array.ConvertAll(dr, New Converter(Of DataRow, String)(AddressOf DR2Underlying))
            End If
            Return m_aICEXUnderlyings
        Catch ex As Exception
            ErrorLog(ex)
            Return New String() {}
        End Try
    End Function
    ''' <summary>
    ''' Expiries of one underlying in segment index 7, with an optional leading "--All--".
    ''' </summary>
    Public Function GetICEXExpiries(ByVal sUnderLying As String, Optional ByVal bAddItemALL As Boolean = False) As String()
        Try

            Dim sRowFilt As String = "name='" & sUnderLying & "'"

            Dim dr() As DataRow = GetFilteredData(7, sRowFilt, True, New String() {"expiry"}, bAddItemALL)
            If bAddItemALL Then
                Dim sResult() As String = {"--All--"}
                Dim asData() As String = Array.ConvertAll(dr, New Converter(Of DataRow, String)(AddressOf DR2Expiry))
                ReDim Preserve sResult(asData.Length)
                System.Array.Copy(asData, 0, sResult, 1, asData.Length)
                Return sResult
            End If
            Return Array.ConvertAll(dr, New Converter(Of DataRow, String)(AddressOf DR2Expiry))
        Catch ex As Exception
            ErrorLog(ex)
            Return New String() {}
        End Try
    End Function
    ''' <summary>
    ''' Central query for the list methods: filters and sorts the segment's DefaultView, copies the
    ''' chosen columns (distinct when bDistinct is True), then clears the filter and leaves the
    ''' Expiry sort. An empty sRowFilter leaves the view's current filter in place. bAddItemALL is
    ''' accepted but not read here. After an exception the empty array is returned.
    ''' </summary>
    Private Function GetFilteredData(ByVal Segment As Custom.ExchSegment, ByVal sRowFilter As String, ByVal bDistinct As Boolean, ByVal aColumns() As String, ByVal bAddItemALL As Boolean) As DataRow()
        Dim dr() As DataRow = {}
        Try
            Dim dt As DataTable
            If aColumns.Length > 0 Then
                If sRowFilter <> String.Empty Then m_dt(Segment).DefaultView.RowFilter = sRowFilter
                m_dt(Segment).DefaultView.Sort = "Expiry"
                ' With bDistinct True, repeated value combinations of the chosen columns collapse
                ' to one row: ten contracts sharing one expiry give one expiry row.
                dt = m_dt(Segment).DefaultView.ToTable(bDistinct, aColumns)
                m_dt(Segment).DefaultView.RowFilter = ""
                ' A request for the expiry column alone is re-sorted by Expiry on the copied
                ' table; other columns keep the view order.
                If aColumns.Length = 1 AndAlso aColumns(0).ToUpper = "EXPIRY" Then
                    dr = dt.Select("", "Expiry")
                Else
                    dr = dt.Select("")
                End If
            Else
                If aColumns.Length = 1 AndAlso aColumns(0).ToUpper = "EXPIRY" Then
                    dr = m_dt(Segment).Select("", "Expiry")
                Else
                    dr = m_dt(Segment).Select("")
                End If
            End If
            Return dr
        Catch ex As Exception
            ErrorLog(ex)
            Return dr
        End Try
    End Function
    ''' <summary>
    ''' Builds a filter from the arguments that are not "--ALL--", with "1=1" letting each clause
    ''' start with " and". Example: ("ABC", "--ALL--", "--ALL--", "", NSEFO) gives 1=1 and
    ''' name='ABC'.
    ''' </summary>
    Public Function GetContracts(ByVal sUnderlying As String, ByVal sInstType As String, ByVal sExpiry As String, ByVal sStrikePrice As String, ByVal seg As Custom.ExchSegment) As DataRow()
        Dim dr() As DataRow = {}
        Try
            Dim sRowFilt As String = "1=1"
            If sUnderlying.ToUpper <> "--ALL--" Then sRowFilt = sRowFilt & " and name='" & sUnderlying & "'"
            If seg = Custom.ExchSegment.NSEFO Then
                ' The instrument-type clause is added only for NSEFO.
                If sInstType.ToUpper <> "--ALL--" Then sRowFilt = sRowFilt & " and (cptype='" & InstType2CPType(sInstType) & "')"
            End If
            If sExpiry.ToUpper <> "--ALL--" Then
                ' Expiry always gets 52200 added here, whatever the segment.
                sRowFilt = sRowFilt & " and Expiry=" & SecondsFrom1980(CDate(sExpiry)) + 52200
            End If
            ' A strike clause is added only when a strike is given and is not "--ALL--"; the text
            ' gets a "0" prefix before Conv2Sng.
            If sStrikePrice.Length > 0 AndAlso sStrikePrice.ToUpper <> "--ALL--" Then sRowFilt = sRowFilt & " and strikeprice=" & Conv2Sng("0" & sStrikePrice)
            dr = m_dt(seg).Select(sRowFilt)
            Return dr
        Catch ex As Exception
            ErrorLog(ex)
            Return dr
        End Try
    End Function
    ''' <summary>
    ''' Searches cash scrips by code when the text is numeric, otherwise by a LIKE pattern the
    ''' caller supplies; without * or % wildcards, LIKE matches whole names only.
    ''' </summary>
    Public Function LookupCashScrips(ByVal sSearchString As String, Optional ByVal Seg As Custom.ExchSegment = Custom.ExchSegment.None) As DataRow()
        Dim dr() As DataRow = {}
        Try
            Dim dt As DataTable
            If Seg = Custom.ExchSegment.None Then
                ' Merging into a copy keeps the two cash tables unchanged while both are searched
                ' together.
                dt = m_dt(Custom.ExchSegment.NSECash).Copy
                dt.Merge(m_dt(Custom.ExchSegment.BSECash))
            Else
                dt = m_dt(Seg)
            End If
            Dim sRowFilt As String = String.Empty
            ' IsNumeric picks the mode: "500010" searches codes, "AB*" searches names.
            If IsNumeric(sSearchString) Then
                sRowFilt = sRowFilt & "scripcode =" & sSearchString
            Else
                sRowFilt = sRowFilt & "name like '" & sSearchString & "'"
            End If
            ' When Seg is None, the rows come from the merged copy, not from the segment tables.
            dr = dt.Select(sRowFilt)
            dt = Nothing
            Return dr
        Catch ex As Exception
            ErrorLog(ex)
            Return dr
        End Try
    End Function
    ''' <summary>
    ''' NSEFO-only lookup by name, type, expiry (plus 52200) and strike. With no match, dr(0)
    ''' throws, and the function logs it and returns 0.
    ''' </summary>
    Public Function GetToken(ByVal sUnderlying As String, ByVal sInstType As String, ByVal sExpiry As String, ByVal sStrikePrice As String) As UInt32
        Try
            Dim sRowFilt As String = "name='" & sUnderlying.Trim & "' and (cptype='" & InstType2CPType(sInstType) & "') and Expiry=" & SecondsFrom1980(CDate(sExpiry)) + 52200 & " and strikeprice=" & Conv2Sng("0" & sStrikePrice)
            Dim dr() As DataRow = m_dt(Custom.ExchSegment.NSEFO).Select(sRowFilt)
            Return CType(dr(0).Item("scripcode"), UInt32)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' ICEX, MCX and ACE commodities filter on name and expiry only, as does NCDEXComm. BSEFO and
    ''' MCXCurr add CPType and use the converted date as is, and other segments add CPType and add
    ''' 52200 to the date. An empty strike adds no strike clause, and 0 comes back when nothing
    ''' matches.
    ''' </summary>
    Public Function GetToken(ByVal Segment As Custom.ExchSegment, ByVal sUnderlying As String, ByVal sInstType As String, ByVal sExpiry As String, ByVal sStrikePrice As String) As UInt32
        Try
            Dim sRowFilt As String = "name='" & sUnderlying.Trim & "' "
            If Segment = Custom.ExchSegment.ICEXComm OrElse Segment = Custom.ExchSegment.MCXComm OrElse Segment = Custom.ExchSegment.ACEComm Then
                sRowFilt = sRowFilt & "and Expiry=" & SecondsFrom1980(CDate(sExpiry))
            ElseIf Segment = Custom.ExchSegment.NCDEXComm Then
                If SecondsFrom1980(CDate(sExpiry)) <> 0 Then
                    sRowFilt = sRowFilt & "and Expiry=" & SecondsFrom1980(CDate(sExpiry))
                Else
                    sRowFilt = sRowFilt & "and Expiry=" & SecondsFrom1980(CDate(sExpiry))
                End If
            ElseIf Segment = Custom.ExchSegment.BSEFO Then
                sRowFilt = sRowFilt & "and (cptype='" & InstType2CPType(sInstType) & "') and Expiry=" & SecondsFrom1980(CDate(sExpiry))
            ElseIf Segment = Custom.ExchSegment.MCXCurr Then
                sRowFilt = sRowFilt & "and (cptype='" & InstType2CPType(sInstType) & "') and Expiry=" & SecondsFrom1980(CDate(sExpiry))
            Else
                sRowFilt = sRowFilt & "and (cptype='" & InstType2CPType(sInstType) & "') and Expiry=" & SecondsFrom1980(CDate(sExpiry)) + 52200
            End If
            If sStrikePrice <> "" Then sRowFilt = sRowFilt & " and strikeprice=" & Conv2Sng(sStrikePrice)
            Dim dr() As DataRow = m_dt(Segment).Select(sRowFilt)
            If dr.Length > 0 Then Return CType(dr(0).Item("scripcode"), UInt32)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Cash token by name; for NSE the series must match too, while for BSE it is ignored. With no
    ''' match, dr(0) throws, and the function logs it and returns 0.
    ''' </summary>
    Public Function GetToken(ByVal sExch As String, ByVal sScrip As String, ByVal sSeries As String) As UInt32
        Try
            Dim Seg As Custom.ExchSegment = Custom.ExchSegment.NSECash
            If sExch = "B" Then Seg = Custom.ExchSegment.BSECash
            Dim sRowFilt As String = "name='" & sScrip & "'"
            If sExch = "N" Then sRowFilt = sRowFilt & " and series='" & sSeries & "'"
            Dim dr() As DataRow = m_dt(Seg).Select(sRowFilt)
            Return CType(dr(0).Item("scripcode"), UInt32)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Name and expiry only, with no offset or CPType; the first matching row wins, and 0 means
    ''' none.
    ''' </summary>
    Public Function GetToken(ByVal Seg As Custom.ExchSegment, ByVal sUnderlying As String, ByVal sExpiry As String) As UInt32
        Try
            Dim sRowFilt As String = "name='" & sUnderlying.Trim & "' and Expiry=" & SecondsFrom1980(CDate(sExpiry))
            Dim dr() As DataRow = m_dt(Seg).Select(sRowFilt)
            If dr.Length > 0 Then Return CType(dr(0).Item("scripcode"), UInt32)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' The strike is a Short, so only whole strikes can be matched; the default 0 matches rows
    ''' whose strike is 0. Expiry gets 52200 added whatever the segment, and 0 comes back when
    ''' nothing matches.
    ''' </summary>
    Public Function GetLTP(ByVal Seg As Custom.ExchSegment, ByVal sUnderlying As String, ByVal sExpiry As String, Optional ByVal sStrikeprice As Short = 0) As UInt32
        Try
            Dim sRowFilt As String = "name='" & sUnderlying.Trim & "' and Expiry=" & SecondsFrom1980(CDate(sExpiry)) + 52200 & " and strikeprice=" & sStrikeprice
            Dim dr() As DataRow = m_dt(Seg).Select(sRowFilt)
            If dr.Length > 0 Then Return CType(dr(0).Item("Lastrate"), UInt32)

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Same filter as GetLTP, returning PreviousClose instead.
    ''' </summary>
    Public Function GetPreviousclose(ByVal Seg As Custom.ExchSegment, ByVal sUnderlying As String, ByVal sExpiry As String, Optional ByVal sStrikeprice As Short = 0) As UInt32
        Try
            Dim sRowFilt As String = "name='" & sUnderlying.Trim & "' and Expiry=" & SecondsFrom1980(CDate(sExpiry)) + 52200 & " and strikeprice=" & sStrikeprice
            Dim dr() As DataRow = m_dt(Seg).Select(sRowFilt)
            If dr.Length > 0 Then Return CType(dr(0).Item("Previousclose"), UInt32)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Maps any token to the NSE cash token with the same name; 0 when either lookup fails.
    ''' </summary>
    Public Function GetCashToken(ByVal iToken As UInt32) As UInt32
        Try
            Dim sRowFilt As String = "scripcode=" & iToken.ToString
            Dim dr() As DataRow = m_dtMerged.Select(sRowFilt)
            If dr.Length > 0 Then
                Dim sName As String = dr(0).Item("name").ToString.Trim
                Dim sUnderlyingtype As String = dr(0).Item("underlyingtype").ToString.Trim
                ' Only the EQ series of NSE cash is accepted.
                sRowFilt = "name='" & sName & "' and exch='N' and exchtype='C' and series='EQ'"
                dr = m_dtMerged.Select(sRowFilt)
                If dr.Length > 0 Then
                    Return Conv2UInt(dr(0).Item("scripcode"))
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Maps a token to the NSE derivative future (CPType XX) with the same name and expiry; 0 when
    ''' none is found.
    ''' </summary>
    Public Function GetFutToken(ByVal iToken As UInt32) As UInt32
        Try
            Dim sRowFilt As String = "scripcode=" & iToken.ToString
            Dim dr() As DataRow = m_dtMerged.Select(sRowFilt)
            If dr.Length > 0 Then
                Dim sName As String = dr(0).Item("name").ToString.Trim
                Dim sUnderlyingtype As String = dr(0).Item("underlyingtype").ToString.Trim
                ' The source row's expiry is inserted as text, so the future must carry exactly
                ' the same value.
                sRowFilt = "name='" & sName & "' and exch='N' and exchtype='D' and cptype='XX' and expiry=" & dr(0).Item("expiry").ToString
                dr = m_dtMerged.Select(sRowFilt)
                If dr.Length > 0 Then
                    Return Conv2UInt(dr(0).Item("scripcode"))
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Maps a token to the NSE option with CPType CA and the same name, expiry and strike.
    ''' </summary>
    Public Function GetCallToken(ByVal iToken As UInt32) As UInt32
        Try
            Dim sRowFilt As String = "scripcode=" & iToken.ToString
            Dim dr() As DataRow = m_dtMerged.Select(sRowFilt)
            If dr.Length > 0 Then
                Dim sName As String = dr(0).Item("name").ToString.Trim
                Dim sUnderlyingtype As String = dr(0).Item("underlyingtype").ToString.Trim
                ' Only stock underlyings (UnderlyingType S) get the second lookup; others return
                ' 0.
                If sUnderlyingtype = "S" Then
                    sRowFilt = "name='" & sName & "' and exch='N' and exchtype='D' and cptype='CA' and expiry=" & dr(0).Item("expiry").ToString & " and strikeprice=" & dr(0).Item("strikeprice").ToString
                    dr = m_dtMerged.Select(sRowFilt)
                    If dr.Length > 0 Then
                        Return Conv2UInt(dr(0).Item("scripcode"))
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    Public Function GetPutToken(ByVal iToken As UInt32) As UInt32
        Try
            Dim sRowFilt As String = "scripcode=" & iToken.ToString
            Dim dr() As DataRow = m_dtMerged.Select(sRowFilt)
            If dr.Length > 0 Then
                Dim sName As String = dr(0).Item("name").ToString.Trim
                Dim sUnderlyingtype As String = dr(0).Item("underlyingtype").ToString.Trim
                ' The put lookup takes the same expiry and strike as the source token. Stock
                ' underlyings use the "PA" code, matching the call lookup.
                Dim sCPType As String = "PE"
                If sUnderlyingtype = "S" Then sCPType = "PA"

                sRowFilt = "name='" & sName & "' and exch='N' and exchtype='D' and cptype='" & sCPType & "' and expiry=" & dr(0).Item("expiry").ToString & " and strikeprice=" & dr(0).Item("strikeprice").ToString
                dr = m_dtMerged.Select(sRowFilt)
                If dr.Length > 0 Then
                    Return Conv2UInt(dr(0).Item("scripcode"))
                End If

            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Maps a BSE cash token to the NSE EQ token of the same trimmed name; 0 when there is none.
    ''' </summary>
    Public Function GetNSEToken(ByVal iBSEToken As UInt32) As UInt32
        Try
            Dim sRowFilt As String = "scripcode=" & iBSEToken.ToString
            Dim dr() As DataRow = m_dt(Custom.ExchSegment.BSECash).Select(sRowFilt)
            If dr.Length > 0 Then
                Dim sName As String = dr(0).Item("name").ToString.Trim
                sRowFilt = "name='" & sName & "' and exch='N' and exchtype='C' and series='EQ'"
                dr = m_dt(Custom.ExchSegment.NSECash).Select(sRowFilt)
                If dr.Length > 0 Then
                    Return Conv2UInt(dr(0).Item("scripcode"))
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Maps an NSE cash token to the first BSE cash row of the same trimmed name, whatever its
    ''' series.
    ''' </summary>
    Public Function GetBSEToken(ByVal iNSEToken As UInt32) As UInt32
        Try
            Dim sRowFilt As String = "scripcode=" & iNSEToken.ToString
            Dim dr() As DataRow = m_dt(Custom.ExchSegment.NSECash).Select(sRowFilt)
            If dr.Length > 0 Then
                Dim sName As String = dr(0).Item("name").ToString.Trim
                sRowFilt = "name='" & sName & "' and exch='B' and exchtype='C'"
                dr = m_dt(Custom.ExchSegment.BSECash).Select(sRowFilt)
                If dr.Length > 0 Then
                    Return Conv2UInt(dr(0).Item("scripcode"))
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Dispatches on the first letter of sExch: N, B or U. Other letters give an empty array, and
    ''' an empty sExch makes Substring throw, which is logged and also gives an empty array.
    ''' </summary>
    Public Function GetScrips(ByVal sExch As String) As String()
        Try
            If sExch.Substring(0, 1) = "N" Then
                Return GetNSEScrips()
            ElseIf sExch.Substring(0, 1) = "B" Then
                Return GetBSEScrips()
            ElseIf sExch.Substring(0, 1) = "U" Then
                Return GetNSECurrScrips()
            End If
            Return New String() {}
        Catch ex As Exception
            ErrorLog(ex)
            Return New String() {}
        End Try
    End Function
    ''' <summary>
    ''' Names of segment index 0, sorted and cached. Rows are not made distinct, so a name with
    ''' several series appears once per row.
    ''' </summary>
    Public Function GetNSEScrips() As String()
        Try
            If m_aNSEScrips.Length = 0 Then
                Dim dr() As DataRow = GetFilteredData(0, String.Empty, False, New String() {"name"}, False)
                m_aNSEScrips = Array.ConvertAll(dr, New Converter(Of DataRow, String)(AddressOf DR2ScripName))
                System.Array.Sort(m_aNSEScrips)
            End If
            Return m_aNSEScrips
        Catch ex As Exception
            ErrorLog(ex)
            Return New String() {}
        End Try
    End Function
    ''' <summary>
    ''' Builds the list for index 1 as sorted names followed by sorted scrip codes in text form.
    ''' Example: names {XYZ, ABC} and codes {500010, 500002} give {ABC, XYZ, 500002, 500010}.
    ''' </summary>
    Public Function GetBSEScrips() As String()
        Try
            If m_aBSEScrips.Length = 0 Then
                Dim aBSCashScrips() As String = {}
                Dim aBSFOScrips() As String = {}
                Dim dr() As DataRow = GetFilteredData(1, String.Empty, False, New String() {"name"}, False)
                aBSCashScrips = Array.ConvertAll(dr, New Converter(Of DataRow, String)(AddressOf DR2ScripName))
                System.Array.Sort(aBSCashScrips)
                Dim aSCCode() As Integer
                dr = GetFilteredData(1, String.Empty, False, New String() {"scripcode"}, False)
                aSCCode = Array.ConvertAll(dr, New Converter(Of DataRow, Integer)(AddressOf DR2ScripCode))
                ' Codes are sorted as integers before becoming text, so 99 comes before 100.
                System.Array.Sort(aSCCode)
                aBSFOScrips = Array.ConvertAll(aSCCode, New Converter(Of Integer, String)(AddressOf DR2ScripCode))
                ' The upper bound is the total count minus one: 2 names and 2 codes give indices 0
                ' to 3.
                ReDim m_aBSEScrips(aBSCashScrips.Length + aBSFOScrips.Length - 1)
                Array.Copy(aBSCashScrips, 0, m_aBSEScrips, 0, aBSCashScrips.Length)
                Array.Copy(aBSFOScrips, 0, m_aBSEScrips, aBSCashScrips.Length, aBSFOScrips.Length)
            End If
            Return m_aBSEScrips
        Catch ex As Exception
            ErrorLog(ex)
            Return New String() {}
        End Try
    End Function
    ''' <summary>
    ''' Descriptions for index 3 in the DR2ScripDetail format, sorted as strings and cached; nothing
    ''' in this class empties this cache again.
    ''' </summary>
    Public Function GetNSECurrScrips() As String()
        Try
            If m_aNSECurrScrips.Length = 0 Then
                ' Five columns are copied with distinctness off, so each row stands for one
                ' contract.
                Dim dr() As DataRow = GetFilteredData(3, String.Empty, False, New String() {"name", "expiry", "Scripcode", "CPTYPE", "StrikePrice"}, False)
                m_aNSECurrScrips = Array.ConvertAll(dr, New Converter(Of DataRow, String)(AddressOf DR2ScripDetail))
                System.Array.Sort(m_aNSECurrScrips)
            End If
            Return m_aNSECurrScrips
        Catch ex As Exception
            ErrorLog(ex)
            Return New String() {}
        End Try
    End Function
    Private Function DR2ScripName(ByVal dr As DataRow) As String
        Try
            Return dr.Item("name").ToString
        Catch ex As Exception
            ErrorLog(ex)
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' A CPType of XX and a strike of "0" are left blank, so a future reads as name, date, two
    ''' spaces, a dash and the code.
    ''' </summary>
    Private Function DR2ScripDetail(ByVal dr As DataRow) As String
        Try
            ' 15NOV07 - 1150CA-56567656
            Return dr.Item("name").ToString & " " & N2D(dr.Item("Expiry")).ToString("ddMMMyy") & " " & IIf(dr.Item("Cptype").ToString <> "XX", dr.Item("Cptype").ToString, "").ToString & " " & IIf(dr.Item("StrikePrice").ToString <> "0", dr.Item("StrikePrice").ToString, "").ToString & "-" & dr.Item("Scripcode").ToString
        Catch ex As Exception
            ErrorLog(ex)
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns 0, the Integer default, if the conversion throws.
    ''' </summary>
    Private Function DR2ScripCode(ByVal dr As DataRow) As Integer
        Try
            Return Conv2Int(dr.Item("scripcode"))
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    Private Function DR2ScripCode(ByVal iItem As Integer) As String
        Try
            Return iItem.ToString
        Catch ex As Exception
            ErrorLog(ex)
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Series of a cash name, from NSE unless sExch is "B"; not distinct, so one entry per matching
    ''' row.
    ''' </summary>
    Public Function GetSeries(ByVal sExch As String, ByVal sScrip As String) As String()
        Try
            Dim Seg As Custom.ExchSegment = Custom.ExchSegment.NSECash
            If sExch = "B" Then Seg = Custom.ExchSegment.BSECash
            Dim sRowFilt As String = "name='" & sScrip & "'"
            Dim dr() As DataRow = GetFilteredData(Seg, sRowFilt, False, New String() {"series"}, False)
            Return Array.ConvertAll(dr, New Converter(Of DataRow, String)(AddressOf DR2Series))
        Catch ex As Exception
            ErrorLog(ex)
            Return New String() {}
        End Try
    End Function
    Private Function DR2Series(ByVal dr As DataRow) As String
        Try
            Return dr.Item("series").ToString
        Catch ex As Exception
            ErrorLog(ex)
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Empty string when the token is unknown or the query fails.
    ''' </summary>
    Public Function GetSeries(ByVal iToken As UInt32) As String
        Try
            Dim sRowFilt As String = "scripcode=" & iToken.ToString
            Dim dr() As DataRow = m_dtMerged.Select(sRowFilt)
            If dr.Length > 0 Then
                Return dr(0).Item("series").ToString
            Else
                Return String.Empty
            End If

        Catch ex As Exception
            ErrorLog(ex)
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Trimmed name, or an empty string when the token is unknown.
    ''' </summary>
    Public Function GetName(ByVal iToken As UInt32) As String
        Try
            Dim sRowFilt As String = "scripcode=" & iToken.ToString
            Dim dr() As DataRow = m_dtMerged.Select(sRowFilt)
            If dr.Length > 0 Then
                Return dr(0).Item("name").ToString.Trim
            Else
                Return String.Empty
            End If

        Catch ex As Exception
            ErrorLog(ex)
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' The long format "L" waits for any merge and then formats the row through GetSymbol(DataRow);
    ''' any other format goes to GetSymbol1, which does not wait. Before a master is loaded, an
    ''' empty string comes back.
    ''' </summary>
    Public Function GetSymbol(ByVal iToken As UInt32, Optional ByVal SymbolFormat As String = "L") As String
        Try
            If SymbolFormat = "L" Then
                If m_dtMerged Is Nothing = False Then
                    Dim sRowFilt As String = "scripcode=" & iToken.ToString
                    'While changes is in m_dtmerged do not read the data
                    While m_InProcess
                        ' DoEvents keeps the message loop running while waiting, and Sleep(1)
                        ' stops the loop from spinning at full speed.
                        System.Windows.Forms.Application.DoEvents()
                        System.Threading.Thread.Sleep(1)
                    End While

                    Dim dr() As DataRow = m_dtMerged.Select(sRowFilt)
                    If dr.Length > 0 Then
                        Return GetSymbol(dr(0), "L")
                    Else
                        Return String.Empty
                    End If
                Else : Return String.Empty
                End If
            Else
                Return GetSymbol1(iToken)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            Return String.Empty
        End Try
    End Function
    Public Function GetSymbol1(ByVal iToken As UInt32) As String
        Try
            Dim sRowFilt As String = "scripcode=" & iToken.ToString
            Dim dr() As DataRow = m_dtMerged.Select(sRowFilt)
            If dr.Length > 0 Then
                Return GetSymbol1(dr(0))
            Else
                Return String.Empty
            End If

        Catch ex As Exception
            ErrorLog(ex)
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Builds the display symbol. For ExchType D, M or U rows it appends the expiry date when
    ''' non-zero and, for options, the CPType and strike. Example: ABC, an expiry shown as 15NOV07,
    ''' CE and strike 1150 give ABC 15NOV07 CE 1150; for ICEX or ACE commodities the spaces are then
    ''' removed. The result is upper-cased.
    ''' </summary>
    Public Function GetSymbol(ByVal dr As DataRow, Optional ByVal SymbolFormat As String = "L") As String
        Try
            Dim sRes As String = dr.Item("name").ToString.Trim
            'Truncate for future symbols in MCXCOMM [copper future is below 10 characters]
            If sRes.ToUpper = "COPPERCATHODE" Then sRes = sRes.Substring(0, 7)
            ' Passing Nothing as the format is treated as the long format.
            If IsNothing(SymbolFormat) Then SymbolFormat = "L"
            If SymbolFormat = "L" Then
                ' Cash rows (ExchType C) keep only the name.
                If dr.Item("exchtype").ToString = "D" OrElse dr.Item("exchtype").ToString = "M" OrElse dr.Item("exchtype").ToString = "U" Then
                    Dim iExpiry As Integer = Conv2Int(dr.Item("expiry"))
                    If iExpiry <> 0 Then
                        sRes = sRes & " " & SecondsFrom1980ToDt(iExpiry).ToString("ddMMMyy")
                    End If
                    Dim sCPType As String = dr.Item("cptype").ToString
                    If sCPType <> "XX" AndAlso sCPType <> "" Then
                        ' The "#.##" format drops trailing zeros: 1150 gives 1150, 1150.5 gives
                        ' 1150.5 and 0 gives an empty string.
                        sRes = sRes & " " & sCPType & " " & Conv2Sng(dr.Item("strikeprice")).ToString("#.##")
                    End If
                    If (dr.Item("exch").ToString = "I" OrElse dr.Item("exch").ToString = "A") AndAlso dr.Item("exchtype").ToString = "M" Then
                        sRes = sRes.Replace(" ", "")
                    End If
                End If
            End If
            Return sRes.ToUpper
        Catch ex As Exception
            ErrorLog(ex)
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Short form: the name alone, upper-cased, with spaces removed for ICEX commodities (Exch I,
    ''' ExchType M) but not for ACE ones.
    ''' </summary>
    Public Function GetSymbol1(ByVal dr As DataRow) As String
        Try
            Dim sRes As String = dr.Item("name").ToString.Trim
            'Truncate for future symbols in MCXCOMM [copper future is below 10 characters]
            If sRes.ToUpper = "COPPERCATHODE" Then sRes = sRes.Substring(0, 7)
            If dr.Item("exchtype").ToString = "D" OrElse dr.Item("exchtype").ToString = "M" OrElse dr.Item("exchtype").ToString = "U" Then
                If dr.Item("exch").ToString = "I" AndAlso dr.Item("exchtype").ToString = "M" Then
                    sRes = sRes.Replace(" ", "")
                End If
            End If
            Return sRes.ToUpper
        Catch ex As Exception
            ErrorLog(ex)
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Looks up Exch and ExchType for the token and maps them with Custom.GetSegment; a missing
    ''' table, unknown token or failed query gives None.
    ''' </summary>
    Public Function GetSegment(ByVal iToken As UInt32) As Custom.ExchSegment
        Try
            If m_dtMerged Is Nothing = False Then
                Dim sRowFilt As String = "scripcode=" & iToken.ToString
                'While changes is in m_dtmerged do not read the data
                While m_InProcess
                    System.Windows.Forms.Application.DoEvents()
                    System.Threading.Thread.Sleep(1)
                End While
                Dim dr() As DataRow
                Try
                    dr = m_dtMerged.Select(sRowFilt)
                Catch ex As Exception
                    ErrorLog(ex)
                    Return Custom.ExchSegment.None
                End Try

                If dr.Length > 0 Then
                    Return Custom.GetSegment(dr(0).Item("Exch").ToString, dr(0).Item("ExchType").ToString)
                Else
                    Return Custom.ExchSegment.None
                End If
            Else
                Return Custom.ExchSegment.None
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Return Custom.ExchSegment.None
        End Try
    End Function
    ''' <summary>
    ''' Rows of the merged table for one token; an empty array before a master is loaded.
    ''' </summary>
    Public Function GetScripData(ByVal iToken As UInt32) As DataRow()
        Try
            Dim sRowFilt As String = "scripcode=" & iToken.ToString
            If m_dtMerged Is Nothing Then Return New DataRow() {}
            Return m_dtMerged.Select(sRowFilt)

        Catch ex As Exception
            ErrorLog(ex)
            Return New DataRow() {}
        End Try
    End Function
    ''' <summary>
    ''' Builds scripcode in (...) from the tokens: {101, 205} gives scripcode in (101,205).
    ''' </summary>
    Public Function GetScripData(ByVal aToken() As UInt32) As DataRow()
        Try

            Dim sRowFilt As String = "scripcode in (" & Join(Array.ConvertAll(aToken, New Converter(Of UInt32, String)(AddressOf Token2String)), ",") & ")"
            If m_dtMerged Is Nothing Then Return New DataRow() {}
            Return m_dtMerged.Select(sRowFilt)
        Catch ex As Exception
            ErrorLog(ex)
            Return New DataRow() {}
        End Try
    End Function
    Private Function Token2String(ByVal iToken As UInt32) As String
        Try
            Return iToken.ToString
        Catch ex As Exception
            ErrorLog(ex)
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Takes the token's segment, its short symbol and that segment's earliest expiry, then returns
    ''' each NSEFO token with that name and expiry, futures and options alike.
    ''' </summary>
    Public Function GetOptionChain(ByVal iToken As UInt32) As UInt32()
        Try
            Dim Segment As Custom.ExchSegment = GetSegment(iToken)
            ' GetSymbol1 supplies the plain name without expiry or strike, as the name column
            ' stores it.
            Dim sRowFilt As String = "name='" & GetSymbol1(iToken) & "' and Expiry=" & GetCurrExpiry(Segment)
            Dim dr() As DataRow = m_dt(Custom.ExchSegment.NSEFO).Select(sRowFilt)
            Return Array.ConvertAll(dr, New Converter(Of DataRow, UInt32)(AddressOf DR2Token))
        Catch ex As Exception
            ErrorLog(ex)
            Return New UInt32() {}
        End Try
    End Function
    
    ''' <summary>
    ''' Returns the other contracts of the same underlying: NSEFO futures for cash or NSE derivative
    ''' tokens, or same-CPType contracts in the token's own segment for commodity or currency
    ''' tokens. Anything else, or an unknown token, gives an empty array.
    ''' </summary>
    Public Function GetFutureChain(ByVal iToken As UInt32) As UInt32()
        Try
            Dim drScrip() As DataRow = GetScripData(iToken)
            If drScrip.Length > 0 Then
                Dim sExchType As String = drScrip(0).Item("ExchType").ToString
                Dim sExch As String = drScrip(0).Item("Exch").ToString
                Dim sCpType As String = drScrip(0).Item("CpType").ToString
                Dim Segment As Custom.ExchSegment = GetSegment(iToken)
                ' C and D rows both search the NSEFO table by name, so a BSE cash token also finds
                ' NSE futures of that name.
                If sExchType = "C" OrElse sExchType = "D" Then
                    Dim sRowFilt As String = "name='" & drScrip(0).Item("name").ToString.Trim & "' and CPType='XX' and scripcode <> " & iToken
                    Dim dr() As DataRow = m_dt(Custom.ExchSegment.NSEFO).Select(sRowFilt)
                    Return Array.ConvertAll(dr, New Converter(Of DataRow, UInt32)(AddressOf DR2Token))
                ElseIf sExchType = "M" OrElse sExchType = "U" Then
                    Dim sRowFilt As String = "name='" & drScrip(0).Item("Name").ToString & "' and scripcode <> " & iToken & " And Cptype='" & sCpType & "'"

                    Dim dr() As DataRow = m_dt(Segment).Select(sRowFilt)
                    Return Array.ConvertAll(dr, New Converter(Of DataRow, UInt32)(AddressOf DR2Token))
                Else
                    Return {}
                End If
            Else : Return New UInt32() {}
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Return {}
        End Try
    End Function
    ''' <summary>
    ''' Returns 0 if the value cannot be converted.
    ''' </summary>
    Private Function DR2Token(ByVal dr As DataRow) As UInt32
        Try
            Return CType(dr.Item("scripcode"), UInt32)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' True when TradeForTrade is "Y", and also for an unknown token or a failed query.
    ''' </summary>
    Public Function IsTrade2Trade(ByVal iToken As UInt32) As Boolean
        Try
            Dim drScrip() As DataRow
            Dim sRowFilt As String = "scripcode=" & iToken
            drScrip = m_dtMerged.Select(sRowFilt)
            If IsNothing(drScrip) = False AndAlso drScrip.Length > 0 Then
                Return drScrip(0).Item("TradeForTrade").ToString.ToUpper = "Y"
            End If
            Return True
        Catch ex As Exception
            ErrorLog(ex)
            Return True
        End Try
    End Function
    ''' <summary>
    ''' Returns the row's MktLot after waiting for any merge; an unknown token or missing master
    ''' gives 0, and a thrown exception gives 1.
    ''' </summary>
    Public Function GetMarketLot(ByVal iToken As UInt32) As Integer
        Dim dr() As DataRow
        Dim sRowFilt As String
        Try
            If IsNothing(m_dtMerged) = False Then
                sRowFilt = "scripcode=" & iToken.ToString
                'While changes is in m_dtmerged do not read the data
                While m_InProcess
                    System.Windows.Forms.Application.DoEvents()
                    System.Threading.Thread.Sleep(1)
                End While
                dr = m_dtMerged.Select(sRowFilt)
                If dr.Length > 0 Then
                    Return Conv2Int(dr(0).Item("MktLot"))
                End If
            End If

        Catch ex As Exception
            ErrorLog(ex)
            Return 1
        End Try
    End Function
    ''' <summary>
    ''' Tick size of the token: 0.05 when the master or the row is missing, and after an exception.
    ''' </summary>
    Public Function GetTickSize(ByVal iToken As UInt32) As Single
        Try
            If m_dtMerged Is Nothing = False Then
                Dim drScrips() As DataRow
                Dim sRowFilt As String = ("scripcode=" + iToken.ToString)
                drScrips = m_dtMerged.Select(sRowFilt)
                If drScrips.Length > 0 Then
                    ' A row with a null TickSize returns 0 rather than the 0.05 fallback.
                    If IsDBNull(drScrips(0)("TickSize")) Then Return 0.0!
                    Return Conv2Sng(drScrips(0)("TickSize"))
                Else
                    Return 0.05
                End If
            Else
                Return 0.05
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Return 0.05
        End Try
    End Function
    ''' <summary>
    ''' Contract summary filled by GetContDesc; a default instance, with empty Symbol and zero
    ''' values, means the token was not found.
    ''' </summary>
    Public Structure ContDesc
        Public Symbol As String
        Public InstType As mdlStructures.eInstType
        Private _Expiry As Double
        ' The date travels as an OLE date (8 bytes, as a marshalled Date would).
        Property Expiry As Date
            Get
                Return Date.FromOADate(_Expiry)
            End Get
            Set(value As Date)
                _Expiry = value.ToOADate
            End Set
        End Property
        Public StrikePrice As Single
        Public MktLot As Integer
    End Structure
    ''' <summary>
    ''' Copies name, instrument type, expiry, strike and lot from the merged row; an unknown token
    ''' or an exception returns the default structure.
    ''' </summary>
    Public Function GetContDesc(ByVal iToken As UInt32) As ContDesc
        Dim dr() As DataRow = Nothing
        Dim sRowFilt As String
        Dim stContDesc As New ContDesc
        Try
            sRowFilt = "scripcode=" & iToken.ToString
            dr = m_dtMerged.Select(sRowFilt)
            If dr.Length > 0 Then
                stContDesc.Symbol = dr(0).Item("name").ToString
                stContDesc.InstType = GetInstType(dr(0).Item("CPType").ToString)
                ' The column holds seconds since 1980; the structure then keeps the date as an OLE
                ' date.
                stContDesc.Expiry = SecondsFrom1980ToDt(Conv2Int(dr(0).Item("expiry")))
                stContDesc.StrikePrice = Conv2Sng(dr(0).Item("strikeprice"))
                stContDesc.MktLot = Conv2Int(dr(0).Item("MktLot"))
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return stContDesc

    End Function
    ''' <summary>
    ''' Multiplier from the token's own segment table; 1 when the segment is None or the token is
    ''' not in that table.
    ''' </summary>
    Public Function GetMultFactor(ByVal iToken As UInt32) As Single
        Dim dr() As DataRow
        Dim sRowFilt As String
        Dim Seg As Custom.ExchSegment
        Try
            sRowFilt = "scripcode=" & iToken.ToString
            ' GetSegment waits on m_InProcess itself, and the loop below waits again before the
            ' segment table is read.
            Seg = GetSegment(iToken)
            If Seg <> Custom.ExchSegment.None Then
                'While changes is in m_dt do not read the data
                While m_InProcess
                    System.Windows.Forms.Application.DoEvents()
                    System.Threading.Thread.Sleep(1)
                End While
                dr = m_dt(Seg).Select(sRowFilt)
                If Not dr Is Nothing AndAlso dr.Length > 0 Then
                    Return Conv2Sng(dr(0).Item("multiplier"))
                Else
                    Return 1.0!
                End If
            End If
            Return 1.0!
        Catch ex As Exception
            ErrorLog(ex)
            Return 1
        End Try
    End Function
    ''' <summary>
    ''' Raw value of any column for a token; Nothing when the token is unknown or the column does
    ''' not exist, in which case the exception is logged.
    ''' </summary>
    Public Function GetValue(ByVal iToken As UInt32, ByVal sFld As String) As Object
        Try
            Dim sRowFilt As String = "scripcode=" & iToken.ToString
            Dim dr() As DataRow = m_dtMerged.Select(sRowFilt)
            If dr.Length > 0 Then
                Return dr(0).Item(sFld)
            Else
                Return Nothing
            End If

        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Largest RecordUpdatedOn across all loaded rows; 0 before a master is loaded.
    ''' </summary>
    Public Function GetMaxDate() As Integer
        Try
            If m_dtMerged Is Nothing = False Then
                Dim iMaxDt As Integer = 0
                Dim drRow As DataRow
                For Each drRow In m_dtMerged.Rows
                    ' Nulls are skipped: 5, null and 9 give 9.
                    If IsDBNull(drRow.Item("recordupdatedon")) = False Then
                        If Conv2Int(drRow.Item("recordupdatedon")) > iMaxDt Then
                            iMaxDt = Conv2Int(drRow.Item("recordupdatedon"))
                        End If

                    End If
                Next
                Return iMaxDt
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    Public Function GetUnderlyingType(ByVal iToken As UInt32) As mdlCommon.eUnderlyingType
        Try
            Dim sRowFilt As String = "scripcode=" & iToken.ToString
            Dim dr() As DataRow = m_dtMerged.Select(sRowFilt)
            If dr.Length > 0 Then
                Dim sUnderLyingType As String = dr(0).Item("UnderlyingType").ToString
                If sUnderLyingType.ToUpper = "I" Then
                    Return mdlCommon.eUnderlyingType.Index
                Else
                    Return mdlCommon.eUnderlyingType.Stock
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' True when CPType is neither XX nor empty; False for an unknown token.
    ''' </summary>
    Public Function IsOptionScrip(ByVal iToken As UInt32) As Boolean
        Try
            Dim dr() As DataRow
            Dim sRowFilt As String = "scripcode=" & iToken.ToString
            'While changes is in m_dt do not read the data
            While m_InProcess
                System.Windows.Forms.Application.DoEvents()
                System.Threading.Thread.Sleep(1)
            End While
            dr = m_dtMerged.Select(sRowFilt)
            If dr.Length > 0 Then
                Return (dr(0).Item("CPType").ToString <> "XX" AndAlso dr(0).Item("CPType").ToString <> "")
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Cash scrip reference fields read from the master, filled by GetCashMDDet.
    ''' </summary>
    Public Structure CashMDDet
        Public FaceValue As Single
        Public ISIN As String
        Public RecordDate As Integer
        Public ExDate As Integer
        Public BCStartDt As Integer
        Public BCEndDt As Integer
        Public NDStartDt As Integer
        Public NDEndDt As Integer
        Public Purpose As String
    End Structure
    ''' <summary>
    ''' Returns the default structure when the token is unknown or reading fails.
    ''' </summary>
    Public Function GetCashMDDet(ByVal iToken As UInt32) As CashMDDet
        Dim stCashDet As New CashMDDet
        Try
            Dim drScrip() As DataRow = GetScripData(iToken)
            If Not IsNothing(drScrip) AndAlso drScrip.Length > 0 Then
                stCashDet.FaceValue = Conv2Sng(drScrip(0).Item("FaceValue"))
                stCashDet.ISIN = drScrip(0).Item("ISIN").ToString
                stCashDet.RecordDate = Conv2Int(drScrip(0).Item("RecordDate"))
                stCashDet.ExDate = Conv2Int(drScrip(0).Item("ExDate"))
                stCashDet.BCStartDt = Conv2Int(drScrip(0).Item("BCStartDt"))
                stCashDet.BCEndDt = Conv2Int(drScrip(0).Item("BCEndDt"))
                stCashDet.NDStartDt = Conv2Int(drScrip(0).Item("NDStartDt"))
                stCashDet.NDEndDt = Conv2Int(drScrip(0).Item("NDEndDt"))
                stCashDet.Purpose = drScrip(0).Item("Purpose").ToString
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return stCashDet
    End Function
    ''' <summary>
    ''' Segment rows selected with that segment's Exch/ExchType filter; for segments without a
    ''' filter, the empty condition returns every row of the table.
    ''' </summary>
    Public Function getScripsData(ByVal seg As Custom.ExchSegment) As DataRow()
        Dim drSript() As DataRow = {}
        Try
            Dim sFilt As String = GetSegmentFilt(seg)
            drSript = m_dt(seg).Select(sFilt)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return drSript
    End Function

End Class
