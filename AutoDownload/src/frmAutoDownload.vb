' Lists the active auto-download jobs for the segments ticked in ccbSegment, downloads each
' selected job's file through clsDownload, clsFTPDownload or clsWinScp objects, unpacks and
' converts it, then raises StartUpload or StartDBAction so a subscriber loads it or runs a stored
' procedure. PopulateGrid builds one grid row per database row, and PopulateGridRow gives each row
' a HostedProgBar in m_ProgBars, a downloader in m_Dwnlds and a clsFileStatus in m_FileStatus, all
' under the key "Key" plus the row's sno. btnStart_Click starts the work; downloader events update
' the row, and on completion CanProceed decides whether the upload may begin. objUpload_UploadDone
' and objUpload_DBAction take the results back and start child rows whose parents are done. Two
' counters track work in flight, and Start is enabled again only when both reach zero; methods
' that may be called from worker threads move to the UI thread with BeginInvoke.
Imports C1.Win.C1FlexGrid
Imports xHawkEyeStructures
Imports C1.C1Zip
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports ClassLibrary

Public Class frmAutoDownload
    ''' <summary>
    ''' Grid column names. SetupGrid assigns them to the columns, and every cell access goes through
    ''' them, so a change here changes every lookup. cKEY is also the prefix of every row key ("Key"
    ''' &amp; sno), and the upload handlers and CanProceed rebuild keys from bare parent and child
    ''' numbers by putting cKEY in front.
    ''' </summary>
    Private Const cSEL As String = "Sel"
    Private Const cSTATUS As String = "Status"
    Private Const cPROCESS As String = "Process"
    Private Const cDWNLDPROG As String = "DwnldProg"
    Private Const cPERC As String = "Perc"
    Private Const cRECDBYTES As String = "RecdBytes"
    Private Const cTOTALBYTES As String = "TotalBytes"
    Private Const cKEY As String = "Key"
    Private Const cTIP As String = "Tip"
    Private Const cDT As String = "Dt"
    Private Const cDWNLDSTARTED As String = "DwnldStarted"


    ''' <summary>
    ''' Comma-joined segment values built in ccbSegment_TextChanged and placed as they are inside
    ''' the IN (...) clause of PopulateGrid's query.
    ''' </summary>
    Private m_sSegment As String
    ''' <summary>
    ''' StartUpload and StartDBAction hand a row's work to the subscriber by row key. The results
    ''' are taken back through the public methods objUpload_UploadDone and objUpload_DBAction, which
    ''' accept calls from any thread.
    ''' </summary>
    Public Event StartUpload(ByVal sKey As String, ByVal sSessionID As String)
    Public Event StartDBAction(ByVal sKey As String, ByVal sSPName As String)
    Public Event AutoDownloadFormClosed()
    ''' <summary>
    ''' PopulateGridRow wires this event to objUpload_UploadDone, so raising it runs the same
    ''' completion path as a direct call.
    ''' </summary>
    Public Event UploadDone(ByVal sKey As String, ByVal UploadStatus As Boolean, ByVal Msg As String)

    ''' <summary>
    ''' One HostedProgBar per row key. Besides drawing progress, it is the way from a key to its
    ''' grid row (h_pb.Row), so every handler that receives only a key finds its row through this
    ''' collection. It is cleared, and its bars disposed, when the segment selection changes.
    ''' </summary>
    Private m_ProgBars As New Collection
    ''' <summary>
    ''' Downloader objects by row key. A row whose URL matches none of the handled schemes gets no
    ''' entry here, and btnStart_Click treats such a row as upload-only or stored-procedure-only.
    ''' </summary>
    Private m_Dwnlds As New Collection
    Private m_Uploads As New Collection
    ''' <summary>
    ''' clsFileStatus by row key, holding the Downloaded and Uploaded flags, the file name and the
    ''' parent and child keys that decide the order of uploads.
    ''' </summary>
    Private m_FileStatus As New Hashtable
    ''' <summary>
    ''' Number of downloads and uploads in progress. They go up when work starts and down in
    ''' AfterDownloadFile and AfterUploadFile, and EnableStartButton runs only when both are zero.
    ''' </summary>
    Private m_iNoOfDwnlds As Integer = 0
    Private m_iNoofUploads As Integer = 0
    Private m_Seg As String
    Private rowCount As Integer = 0
    Private m_StartTime As DateTime

#Region "btnStart Click - Starts Process"
    ''' <summary>
    ''' Walks the ticked rows in grid order. Rows with a downloader start their download. Other rows
    ''' go straight to a stored procedure or an upload when CanProceed allows. Each started job
    ''' raises a counter that a later completion event lowers.
    ''' </summary>
    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        Try
            ' Start and the segment list stay disabled while jobs run, so the grid and its
            ' collections cannot be rebuilt under running downloads; EnableStartButton turns both
            ' back on.
            btnStart.Enabled = False
            ccbSegment.Enabled = False
            m_iNoOfDwnlds = 0
            m_iNoofUploads = 0
            m_StartTime = Now()
            ' A new session id for each run; every StartUpload raised during the run carries it.
            g_sSessionID = getSessionID()
            g_AutoDownload.Add(String.Format(" Auto Process Started : SessionID:{0}", g_sSessionID))
            Me.Cursor = Cursors.WaitCursor
            Dim dr As Row
            For iRow As Integer = cfgDownload.Rows.Fixed To cfgDownload.Rows.Count - 1
                dr = cfgDownload.Rows(iRow)
                ' Puts back the default text colour in case an earlier run left the remarks red or
                ' green.
                cfgDownload.GetCellRange(dr.Index, cfgDownload.Cols(cTIP).Index).StyleNew.ForeColor = cfgDownload.ForeColor

                If dr(cSEL) Then
                    Dim sKey As String = dr(cKEY).ToString
                    Dim prevFileName As String = ""
                    Try
                        If Not IsNothing(m_Dwnlds) AndAlso m_Dwnlds.Count > 0 Then prevFileName = m_Dwnlds.Item(1).ToString()
                    Catch

                    End Try

                    ' Marking DwnldStarted lets AfterDownloadFile lower the download counter
                    ' exactly once for this row, whichever completion or failure event arrives.
                    If m_Dwnlds.Contains(sKey) Then
                        Dim h_pb As HostedProgBar = m_ProgBars.Item(sKey)
                        h_pb.Minimum = 0
                        h_pb.Maximum = 100
                        m_iNoOfDwnlds += 1
                        dr.Item(cDWNLDSTARTED) = True
                        UpdateDnldCounter()
                        DrawCircle(dr.Index, cfgDownload.Cols(cSTATUS).Index, Color.LightGreen)
                        ' clsDownload.StartDownload is called on this thread. The FTP and
                        ' clsWinScp downloads run on new background threads, which do not keep the
                        ' process alive when the form's application exits.
                        If TypeOf (m_Dwnlds.Item(sKey)) Is clsDownload Then
                            Dim objDwnld As clsDownload = CType(m_Dwnlds.Item(sKey), clsDownload)
                            objDwnld.Date = Now()
                            objDwnld.StartDownload()
                        ElseIf TypeOf (m_Dwnlds.Item(sKey)) Is clsFTPDownload Then
                            Dim objDwnld As clsFTPDownload = CType(m_Dwnlds.Item(sKey), clsFTPDownload)
                            objDwnld.Date = Now()
                            Dim thDownload As Threading.Thread
                            thDownload = New Threading.Thread(AddressOf objDwnld.StartDownload)
                            thDownload.IsBackground = True
                            thDownload.Start()
                        ElseIf TypeOf (m_Dwnlds.Item(sKey)) Is clsWinScp Then
                            Dim objDwnld As clsWinScp = CType(m_Dwnlds.Item(sKey), clsWinScp)
                            objDwnld.Date = Now()
                            Dim thDownload As Threading.Thread
                            thDownload = New Threading.Thread(AddressOf objDwnld.StartDownload)
                            thDownload.IsBackground = True
                            thDownload.Start()
                        End If
                        ' Lets the grid repaint and pending events run between rows, since this
                        ' loop holds the UI thread.
                        Application.DoEvents()
                    Else
                        ' No downloader for this key: the source DataRow stored in UserData by
                        ' PopulateGrid decides the action.
                        Dim dr_o As DataRow
                        Dim dr_gr As Row = cfgDownload.Rows(dr.Index)
                        dr_o = dr_gr.UserData
                        DrawCircle(dr.Index, cfgDownload.Cols(cSTATUS).Index, Color.Orange)
                        ' A non-empty PostSp means a stored procedure row and takes precedence.
                        ' Otherwise a non-empty saveto means a file upload. When both are empty
                        ' nothing starts and nothing is counted.
                        If dr_o.Item("PostSp").ToString.Trim <> "" Then
                            ' CanProceed also marks this key as downloaded and records saveto as
                            ' its file, so child rows see it as ready.
                            If CanProceed(sKey, dr_o.Item("saveto").ToString) Then
                                DrawCircle(dr_gr.Index, cfgDownload.Cols(cSTATUS).Index, Color.Orange)
                                dr(cTIP) = dr_o.Item("ProcessName").ToString & " started" & vbNewLine & dr(cTIP).ToString
                                m_iNoofUploads += 1
                                UpdateUploadCounter()
                                RaiseEvent StartDBAction(sKey, dr_o.Item("PostSp").ToString)
                            Else
                                DrawCircle(dr_gr.Index, cfgDownload.Cols(cSTATUS).Index, Color.Yellow)
                                ' The row waits in yellow; a parent's completion in
                                ' objUpload_UploadDone or objUpload_DBAction can start it later
                                ' through its ChildKeys.
                                dr(cTIP) = " Some preceding process yet to complete. Hence upload not started" & vbNewLine & dr(cTIP).ToString
                            End If
                        ElseIf dr_o.Item("saveto").ToString <> "" Then
                            If CanProceed(sKey, dr_o.Item("saveto").ToString) Then
                                DrawCircle(dr_gr.Index, cfgDownload.Cols(cSTATUS).Index, Color.Orange)
                                m_iNoofUploads += 1
                                UpdateUploadCounter()
                                UploadFile(sKey)
                            Else
                                DrawCircle(dr_gr.Index, cfgDownload.Cols(cSTATUS).Index, Color.Yellow)
                                dr(cTIP) = " Some preceding process yet to complete. Hence upload not started" & vbNewLine & dr(cTIP).ToString
                            End If
                        End If
                    End If
                End If
            Next
            g_AutoDownload.Add(String.Format(" Auto Process Completed : SessionID:{0}", g_sSessionID))
            ' When nothing was counted, no completion event will arrive to restore the controls,
            ' so they are restored here.
            If m_iNoOfDwnlds = 0 AndAlso m_iNoofUploads = 0 Then
                btnStart.Enabled = True
                Me.Cursor = Cursors.Default
                MsgBox("No Files to Download or Upload")
                ccbSegment.Enabled = True
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Puts the user id and then the date tokens into the path. When bLook4Prevdt is set and the
    ''' file is missing, it steps back one day at a time. Counting the starting name, at most six
    ''' names are built: day D, then D-1 through D-5, and the D-5 name is returned without checking
    ''' that it exists. On an exception it returns the path with only the user id replaced.
    ''' </summary>
    Private Function GetRightFileName(ByVal sKey As String, ByVal sfile2upload As String, ByVal oDate As Date, ByVal bLook4Prevdt As Boolean, ByVal sUserID As String) As String
        Try
            sfile2upload = AssignUsr(sfile2upload, sUserID)
            Dim sFullFileName As String = AssignDt(sfile2upload, oDate)
            Dim iCount As Integer = 1
            Do While Not File.Exists(sFullFileName) AndAlso bLook4Prevdt
                oDate = DateAdd(DateInterval.Day, -1, oDate)
                sFullFileName = AssignDt(sfile2upload, oDate)
                iCount += 1
                If iCount > 5 Then
                    Exit Do
                End If
            Loop
            Return sFullFileName
        Catch ex As Exception
            ErrorLog(ex)
            Return sfile2upload
        End Try
    End Function

    ''' <summary>
    ''' Replaces the literal token "[USERID]" in the text; an exception gives an empty string.
    ''' </summary>
    Public Function AssignUsr(ByVal sText As String, ByVal sUsr As String) As String
        Try
            Return Replace(sText, "[USERID]", sUsr)
        Catch ex As Exception
            ErrorLog(ex)
            Return String.Empty
        End Try
    End Function
#End Region

#Region "btnReset Click - Resets Tip, Status"
    ''' <summary>
    ''' Clears each row's progress, byte counts, remarks and DwnldStarted flag, and puts the status
    ''' circle back to orange. The counters are not changed here; the Ctrl+X handler zeroes them.
    ''' </summary>
    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        Try
            Dim dr As Row
            For iRow As Integer = cfgDownload.Rows.Fixed To cfgDownload.Rows.Count - 1
                dr = cfgDownload.Rows(iRow)
                cfgDownload.GetCellRange(dr.Index, cfgDownload.Cols(cTIP).Index).StyleNew.ForeColor = cfgDownload.ForeColor
                dr.Item(cDWNLDSTARTED) = False
                dr.Item(cPERC) = Nothing
                dr.Item(cTOTALBYTES) = Nothing
                dr.Item(cRECDBYTES) = Nothing
                dr.Item(cTIP) = Nothing
                ' The bar is found by the row's key, so every grid row needs a matching entry in
                ' m_ProgBars.
                UpdateProgBar(m_ProgBars.Item(dr.Item(cKEY).ToString), 0)
                DrawCircle(dr.Index, cfgDownload.Cols(cSTATUS).Index, Color.Orange)
            Next
            ' Reset stays disabled until EnableStartButton turns it on after the next run ends.
            btnReset.Enabled = False
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
#End Region

#Region "CheckALL"

    ''' <summary>
    ''' Ticking or unticking chkAll sets the Sel column of every data row to the same value.
    ''' </summary>
    Private Sub chkAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAll.CheckedChanged
        Try
            SetChkState(chkAll.Checked)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' The progress bars are separate controls laid over the grid, so they must be moved whenever
    ''' columns resize, the grid scrolls or the grid itself changes size.
    ''' </summary>
    Private Sub cfgDownload_AfterResizeColumn(ByVal sender As System.Object, _
                                              ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) _
                                                        Handles cfgDownload.AfterResizeColumn
        UpdateProgBarPosn()
    End Sub

    Private Sub cfgDownload_AfterScroll(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) _
                                                        Handles cfgDownload.AfterScroll
        UpdateProgBarPosn()
    End Sub

    Private Sub cfgDownload_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles cfgDownload.Resize, cfgDownload.RegionChanged
        UpdateProgBarPosn()
    End Sub

    ''' <summary>
    ''' Shows the row's remarks as the grid tooltip while the mouse is over the status or remarks
    ''' column. MouseRow &gt; 0 skips the header row and positions outside any row.
    ''' </summary>
    Private Sub cfgDownload_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cfgDownload.MouseMove
        Try
            Dim sMsg As String = String.Empty
            If ccbSegment.CheckedItems.Count > 0 Then
                With cfgDownload
                    If (.MouseCol = .Cols(cSTATUS).Index OrElse .MouseCol = .Cols(cTIP).Index) AndAlso .MouseRow > 0 Then
                        If Not .Rows(.MouseRow).Item(cTIP) Is Nothing Then
                            sMsg = .Rows(.MouseRow).Item(cTIP).ToString.Trim()
                        End If
                    End If
                End With
            End If
            ' An empty message clears any tooltip left from the previous row.
            ToolTip1.SetToolTip(Me.cfgDownload, sMsg)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmAutoDownload_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            RaiseEvent AutoDownloadFormClosed()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Ctrl+X resets all rows, sets both counters to zero and enables Start without waiting for
    ''' jobs that may still be running.
    ''' </summary>
    Private Sub frmAutoDownload_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If e.Control AndAlso e.KeyCode = Keys.X Then
                btnReset_Click(btnReset, New System.EventArgs)
                m_iNoOfDwnlds = 0
                UpdateDnldCounter()
                m_iNoofUploads = 0
                UpdateUploadCounter()
                EnableStartButton()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#Region " Form & Column setup + Populate Grid"
    ''' <summary>
    ''' Creates the download folder when it is missing; CreateDirectory also builds any missing
    ''' parent folders.
    ''' </summary>
    Private Sub chknCreateFolder()
        Try
            If Not Directory.Exists(gblVar.DwnldPath) Then Directory.CreateDirectory(gblVar.DwnldPath)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Leaves only the header rows, fills the segment list, and checks the database connection.
    ''' With no connection the application exits before the grid is set up.
    ''' </summary>
    Private Sub frmAutoDownload_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Try
            cfgDownload.Rows.Count = cfgDownload.Rows.Fixed
            ccbSegment.Items.AddRange(GetSegmentsDownload())
            If ValidConn() Then
                ' The download path must be set before any row is populated, because
                ' PopulateGridRow builds save paths from it.
                gblVar.DwnldPath = Application.StartupPath & "\Downloads"
                chknCreateFolder()
                SetupGrid()
            Else
                Application.Exit()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#End Region

#Region " obj Progress & Status events"
    ''' <summary>
    ''' Moves the row's bar to the reported percentage and stores the percentage and byte counts in
    ''' the row. The public EchoProgress wraps this method for callers on other threads.
    ''' </summary>
    Private Sub objDwnld_EchoProgress(ByVal Key As String, ByVal value As Integer, ByVal TotBytes As Long, ByVal BytesRecd As Long)
        Try
            Dim h_pb As HostedProgBar = m_ProgBars.Item(Key)
            Dim gr As Row

            UpdateProgBar(h_pb, value)
            gr = h_pb.Row()
            gr.Item(cPERC) = value
            ' A total of zero is taken as unknown, so an earlier known total is kept instead of
            ' being wiped.
            If TotBytes <> 0 Then gr.Item(cTOTALBYTES) = TotBytes
            gr.Item(cRECDBYTES) = BytesRecd
            h_pb = Nothing
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' New messages go in front, so the remarks cell and its tooltip read newest first.
    ''' </summary>
    Private Sub objDwnld_EchoStatus(ByVal Key As String, ByVal sMsg As String)
        Try
            Dim h_pb As HostedProgBar = m_ProgBars.Item(Key)
            Dim gr As Row = h_pb.Row()
            gr.Item(cTIP) = sMsg & vbNewLine & gr.Item(cTIP).ToString
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the bar, marks the row red, logs the cancellation, releases the download count and
    ''' deletes the partly written file.
    ''' </summary>
    Private Sub objDwnld_DownloadCancelled(ByVal Key As String, ByVal sFile As String)
        Dim h_pb As HostedProgBar
        Dim gr As Row

        Try
            h_pb = CType(m_ProgBars.Item(Key), HostedProgBar)
            UpdateProgBar(h_pb, 0)
            gr = h_pb.Row
            DrawCircle(gr.Index, cfgDownload.Cols(cSTATUS).Index, Color.Red)

            cfgDownload.GetCellRange(gr.Index, cfgDownload.Cols(cTIP).Index).StyleNew.ForeColor = Color.Red
            g_AutoDownload.Add(String.Format("Key:{0}, Msg:{1}" & vbNewLine, Key, "Download cancelled by user"))
            gr.Item(cTIP) = "Download cancelled by user" & vbNewLine & gr.Item(cTIP).ToString
            AfterDownloadFile(gr)
            h_pb = Nothing
            If File.Exists(sFile) Then File.Delete(sFile)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Marks the row downloaded, unpacks the file, converts any Excel output to CSV, and then
    ''' either starts the upload or leaves the row waiting in yellow for its parents.
    ''' </summary>
    Private Sub objDwnld_DownloadCompleted(ByVal Key As String, ByVal m_sSaveTo As String)
        Dim gr As Row = Nothing
        Try
            ' After a segment change m_ProgBars may be empty, and then the event is ignored.
            If m_ProgBars.Count <> 0 Then
                Dim h_pb As HostedProgBar = m_ProgBars(Key)
                UpdateProgBar(h_pb, 0)
                gr = h_pb.Row()
                DrawCircle(gr.Index, cfgDownload.Cols(cSTATUS).Index, Color.FromArgb(0, 128, 0))
                h_pb = Nothing
                Dim sKey As String = gr(cKEY).ToString
                Dim sFile As String = String.Empty
                Dim sData As String = String.Empty
                Dim sFileLst() As String
                ' The three branches differ only in downloader type and in one point: the FTP
                ' branch converts only the first extracted file, while the other two look at every
                ' extracted file.
                If m_Dwnlds.Contains(sKey) Then
                    If TypeOf (m_Dwnlds.Item(sKey)) Is clsDownload Then
                        Dim objdwn As clsDownload
                        Dim iCount As Int32
                        Dim sCsvFileName As String
                        objdwn = m_Dwnlds.Item(sKey)
                        cfgDownload.GetCellRange(gr.Index, cfgDownload.Cols(cTIP).Index).StyleNew.ForeColor = Color.Green
                        sFile = objdwn.URLFileName
                        gr.Item(cTIP) = "Downloaded " & sFile & vbNewLine & gr.Item(cTIP).ToString
                        gr.Item(cTIP) = "Extracting " & sFile & vbNewLine & gr.Item(cTIP).ToString
                        ' The same path is passed as the file and as the zip name, and extraction
                        ' goes into the download folder.
                        sFileLst = UncompressFileifRequired(sKey, gblVar.DwnldPath & "\" & sFile, gblVar.DwnldPath & "\" & sFile, gblVar.DwnldPath)
                        gr.Item(cTIP) = "Extracted " & sFile & vbNewLine & gr.Item(cTIP).ToString
                        For iCount = 0 To sFileLst.Length - 1

                            ' The ".xls" test is a substring match, so ".xlsx" names also go
                            ' through ConvertFile.
                            If sFileLst(iCount).IndexOf(".xls") <> -1 Then
                                sCsvFileName = ConvertFile(sFileLst(iCount))
                                If sCsvFileName <> sFileLst(0) Then
                                    gr.Item(cTIP) = " Converting  " & sFile & vbNewLine & gr.Item(cTIP).ToString
                                    gr.Item(cTIP) = sFileLst(iCount) & " Converted to " & sCsvFileName & " CSV " & vbNewLine & gr.Item(cTIP).ToString
                                End If
                            End If
                        Next
                        ' CanProceed is true when the row has no parents or all known parents are
                        ' uploaded. In that case the upload is counted and raised now; otherwise
                        ' the row turns yellow and waits.
                        If CanProceed(sKey, sFile) Then
                            DrawCircle(gr.Index, cfgDownload.Cols(cSTATUS).Index, Color.LightGreen)
                            m_iNoofUploads += 1
                            UpdateUploadCounter()
                            UploadFile(sKey)
                        Else
                            DrawCircle(gr.Index, cfgDownload.Cols(cSTATUS).Index, Color.Yellow)
                            gr.Item(cTIP) = sFile & " downloaded. Some preceding process yet to complete. Hence upload not started" & vbNewLine & gr.Item(cTIP).ToString
                        End If
                    ElseIf TypeOf (m_Dwnlds.Item(sKey)) Is clsFTPDownload Then
                        Dim sCsvFileName As String
                        Dim objdwn As clsFTPDownload
                        objdwn = m_Dwnlds.Item(sKey)
                        cfgDownload.GetCellRange(gr.Index, cfgDownload.Cols(cTIP).Index).StyleNew.ForeColor = Color.Green
                        sFile = objdwn.URLFileName
                        gr.Item(cTIP) = "Downloaded " & sFile & vbNewLine & gr.Item(cTIP).ToString
                        gr.Item(cTIP) = "Extracting " & sFile & vbNewLine & gr.Item(cTIP).ToString
                        sFileLst = UncompressFileifRequired(sKey, gblVar.DwnldPath & "\" & sFile, gblVar.DwnldPath & "\" & sFile, gblVar.DwnldPath)
                        gr.Item(cTIP) = "Extracted " & sFile & vbNewLine & gr.Item(cTIP).ToString
                        If sFileLst(0).IndexOf(".xls") <> -1 Then
                            gr.Item(cTIP) = " Converting  " & sFile & vbNewLine & gr.Item(cTIP).ToString
                            sCsvFileName = ConvertFile(sFileLst(0))
                            If sCsvFileName <> sFileLst(0) Then gr.Item(cTIP) = " Converted " & sFileLst(0) & " to " & sCsvFileName & " " & vbNewLine & gr.Item(cTIP).ToString
                        End If
                        If CanProceed(sKey, sFile) Then
                            DrawCircle(gr.Index, cfgDownload.Cols(cSTATUS).Index, Color.LightGreen)
                            m_iNoofUploads += 1
                            UpdateUploadCounter()
                            UploadFile(sKey)
                        Else
                            DrawCircle(gr.Index, cfgDownload.Cols(cSTATUS).Index, Color.Yellow)
                            gr.Item(cTIP) = sFile & " downloaded. Some preceding process yet to complete. Hence upload not started" & vbNewLine & gr.Item(cTIP).ToString
                        End If
                    ElseIf TypeOf (m_Dwnlds.Item(sKey)) Is clsWinScp Then
                        Dim objdwn As clsWinScp
                        Dim iCount As Int32
                        Dim sCsvFileName As String
                        objdwn = m_Dwnlds.Item(sKey)
                        cfgDownload.GetCellRange(gr.Index, cfgDownload.Cols(cTIP).Index).StyleNew.ForeColor = Color.Green
                        sFile = objdwn.URLFileName
                        gr.Item(cTIP) = "Downloaded " & sFile & vbNewLine & gr.Item(cTIP).ToString
                        gr.Item(cTIP) = "Extracting " & sFile & vbNewLine & gr.Item(cTIP).ToString
                        sFileLst = UncompressFileifRequired(sKey, gblVar.DwnldPath & "\" & sFile, gblVar.DwnldPath & "\" & sFile, gblVar.DwnldPath)
                        gr.Item(cTIP) = "Extracted " & sFile & vbNewLine & gr.Item(cTIP).ToString
                        For iCount = 0 To sFileLst.Length - 1

                            If sFileLst(iCount).IndexOf(".xls") <> -1 Then
                                sCsvFileName = ConvertFile(sFileLst(iCount))
                                If sCsvFileName <> sFileLst(0) Then
                                    gr.Item(cTIP) = " Converting  " & sFile & vbNewLine & gr.Item(cTIP).ToString
                                    gr.Item(cTIP) = sFileLst(iCount) & " Converted to " & sCsvFileName & " CSV " & vbNewLine & gr.Item(cTIP).ToString
                                End If
                            End If

                        Next
                        If CanProceed(sKey, sFile) Then
                            DrawCircle(gr.Index, cfgDownload.Cols(cSTATUS).Index, Color.LightGreen)
                            m_iNoofUploads += 1
                            UpdateUploadCounter()
                            UploadFile(sKey)
                        Else
                            DrawCircle(gr.Index, cfgDownload.Cols(cSTATUS).Index, Color.Yellow)
                            gr.Item(cTIP) = sFile & " downloaded. Some preceding process yet to complete. Hence upload not started" & vbNewLine & gr.Item(cTIP).ToString
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        Finally
            ' Counted down only after the row's upload has started, so the last download does not
            ' re-enable Start while its upload is still to run.
            If gr IsNot Nothing Then AfterDownloadFile(gr)
        End Try
    End Sub
    ''' <summary>
    ''' Reads one sheet of a workbook through the ACE OLE DB provider and writes it as a CSV beside
    ''' the source, for example C:\D\rep.xls to C:\D\rep.csv. HDR=NO keeps the first sheet row as
    ''' data. It returns the CSV path, also when reading fails.
    ''' </summary>
    Private Function ConvertFile(ByVal sFileName As String) As String
        Dim cmd As OleDbCommand
        Dim con As OleDbConnection
        Dim da As OleDbDataAdapter
        Dim dr As DataRow
        Dim sCsvFileName As String = ""
        con = Nothing
        Try
            Dim dtSchema As DataTable
            Dim dtSheet As DataTable
            Dim sqlConString As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & sFileName & ";Extended Properties=""Excel 12.0;HDR=NO"";"
            ' The name is cut after the last backslash and the extension from the last dot; for
            ' rep.xls these give rep.xls, .xls and rep.
            Dim sFName As String = sFileName.Substring(sFileName.LastIndexOf("\") + 1)
            Dim sExt As String = sFName.Substring(sFName.LastIndexOf("."))

            Dim sInputFileNmsnoExt As String = sFName.Replace(sExt, "")
            ' Preferred sheet names, tried in this order against the workbook's table list.
            Dim sSheetNames() As String = {"Sheet1", "RESULTS_BOD", sInputFileNmsnoExt}
            Dim sSheetnm As String
            sCsvFileName = Replace(sFileName, sExt, ".csv")


            con = New OleDbConnection(sqlConString)
            con.Open()
            Dim ictr As Integer = 0
            Dim sTableName As String = ""
            ' The schema table lists one row per sheet or named range, and its table_name column
            ' is compared with the preferred names.
            dtSchema = con.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, Nothing)
            Dim sActualTable As String = ""
            If Not IsNothing(dtSchema) AndAlso dtSchema.Rows.Count > 0 Then
                For ii As Integer = 0 To sSheetNames.GetUpperBound(0)
                    For icount As Integer = 0 To dtSchema.Rows.Count - 1
                        ' The name in the second schema row is kept as the fallback used when no
                        ' preferred name matches.
                        If icount = 1 Then
                            sActualTable = dtSchema.Rows(icount)("table_name").ToString
                        End If
                        If sSheetNames(ii) = dtSchema.Rows(icount)("table_name").ToString Then
                            sTableName = sSheetNames(ii)
                            Exit For
                        End If
                    Next
                    If sTableName <> "" Then Exit For
                Next
            End If
            ' When nothing matched and there is no second schema row, the name falls back to
            ' Sheet1.
            If sTableName = "" Then sTableName = sActualTable
            If sTableName = "" Then sTableName = "Sheet1"
            ' Dollar signs and quotes are removed because the query below adds the "$" suffix
            ' itself.
            sTableName = Replace(Replace(sTableName, "$", ""), "'", "")
            ' Reads the sheet; after a failed read it changes the table name and tries again. ictr
            ' limits this to eleven attempts.
            Do
                ictr += 1
                cmd = New OleDbCommand("SELECT * FROM [" & sTableName & "$]", con)
                cmd.CommandType = CommandType.Text
                da = New OleDbDataAdapter(cmd)
                dtSheet = New DataTable
                Try
                    da.Fill(dtSheet)

                    Exit Do
                Catch ex As Exception
                    ErrorLog(ex)
                    If sTableName <> "RESULTS_BOD" Then
                        sTableName = "RESULTS_BOD"
                    ElseIf sTableName.ToUpper <> "RESULTS_BOD" Then
                        sTableName = "RESULTS_BOD"
                    ElseIf sTableName <> sInputFileNmsnoExt Then
                        sTableName = sInputFileNmsnoExt
                    End If

                    If ictr > 10 Then Exit Do
                End Try
            Loop
            Dim sData As String
            ' No header line is written, which suits the HDR=NO read above.
            sData = GenerateCSV(dtSheet)
            Dim clsFile As New clsFileIO
            clsFile.WriteToFile(sCsvFileName, sData, True)
            Return sCsvFileName
        Catch ex As Exception
            ErrorLog(ex)
        Finally
            ' The Finally closes the connection even when the read or the file write fails.
            con.Close()
            cmd = Nothing
            da = Nothing
        End Try
        Return sCsvFileName
    End Function
    ''' <summary>
    ''' CSV form of GenerateFile with a comma separator.
    ''' </summary>
    Public Function GenerateCSV(ByVal dt As DataTable, Optional ByVal bWriteHeader As Boolean = False, Optional ByVal isLogFile As Boolean = False) As String
        Try
            Return GenerateFile(dt, ",", bWriteHeader, isLogFile)
        Catch ex As Exception
            ErrorLog(ex)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Builds delimited text row by row. When isLogFile is set, the last column is left out. A
    ''' value that contains the separator is wrapped in double quotes, so a row ("a", "b,c") gives
    ''' a,"b,c".
    ''' </summary>
    Public Function GenerateFile(ByVal dt As DataTable, _
                                Optional ByVal sSeperator As String = ",", _
                            Optional ByVal bWriteHeader As Boolean = False, Optional ByVal isLogFile As Boolean = False) As String
        Try
            Dim iICount, iJCount As Integer
            Dim sData As New System.Text.StringBuilder
            iICount = dt.Columns.Count
            iJCount = iICount
            If isLogFile Then iJCount = iICount - 1
            If bWriteHeader Then
                ' Columns up to the second-to-last column are followed by the separator, and the
                ' last one by a newline, so no line ends with a separator.
                For iIndex As Integer = 0 To iJCount - 2
                    sData.Append(dt.Columns(iIndex).ColumnName & sSeperator)
                Next
                sData.Append(dt.Columns(iJCount - 1).ColumnName & vbNewLine)
            End If
            Dim sValue As String = ""
            For iPCount As Integer = 0 To dt.Rows.Count - 1
                For iIndex As Integer = 0 To iJCount - 2
                    sValue = dt.Rows(iPCount)(iIndex).ToString
                    If sValue.Contains(sSeperator) Then sData.Append(Chr(34) & sValue & Chr(34) & sSeperator) Else sData.Append(sValue & sSeperator)
                Next
                sValue = dt.Rows(iPCount)(iJCount - 1).ToString
                If sValue.Contains(sSeperator) Then sData.Append(Chr(34) & sValue & Chr(34) & vbNewLine) Else sData.Append(sValue & vbNewLine)
            Next

            Return sData.ToString
        Catch ex As Exception
            ErrorLog(ex)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Marks the key as downloaded and stores the file name when one is given. It then returns True
    ''' when the row has no parents, or when every parent present in m_FileStatus is uploaded.
    ''' Parents not loaded in the current grid are skipped. A missing key or a parent not yet
    ''' uploaded falls through to the default False. Example: with parents "3" and "5", Key3
    ''' uploaded and Key5 not, the result is False.
    ''' </summary>
    Private Function CanProceed(ByVal sKey As String, ByVal sFile As String) As Boolean
        Try
            Dim bCanProceed As Boolean
            If m_FileStatus.Contains(sKey) Then
                Dim objFile2upload As clsFileStatus = CType(m_FileStatus(sKey), clsFileStatus)
                If sFile <> "" Then objFile2upload.File = sFile
                objFile2upload.Downloaded = True
                ' Writes the object back under its key, so the change holds even if clsFileStatus
                ' is a value type.
                m_FileStatus(sKey) = objFile2upload
                Dim bCanUpload As Boolean = True
                If objFile2upload.ParentKeys.Count > 0 Then
                    For Each sParent As String In objFile2upload.ParentKeys
                        If sParent <> "" Then
                            If m_FileStatus.Contains(cKEY & sParent) Then
                                Dim objParent As clsFileStatus = CType(m_FileStatus(cKEY & sParent), clsFileStatus)
                                bCanUpload = bCanUpload AndAlso objParent.Uploaded = True
                                If bCanUpload = False Then Exit For
                            End If
                        End If
                    Next
                    If bCanUpload Then
                        Return True
                    End If
                Else
                    Return True
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Raises StartUpload with the key and the current session id.
    ''' </summary>
    Private Sub UploadFile(ByVal sKey As String)
        Try
            RaiseEvent StartUpload(sKey, g_sSessionID)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the paths of the files to process. A zip gives one path per entry inside the zip's
    ''' folder; a .gz is decompressed through Decompressfile; any other file is returned as it is.
    ''' On an error the paths collected so far are returned, which may be an empty array.
    ''' </summary>
    Public Function UncompressFileifRequired(ByVal sKey As String, ByVal sFileName As String, ByVal zipFileName As String, ByVal saveToDir As String) As String()
        Dim sFileLst(-1) As String
        Try
            Dim objFileInfo As New FileInfo(sFileName)
            Dim sTxtFileName As String = sFileName.Remove(sFileName.Length - objFileInfo.Extension.Length) & ".txt"
            Dim sExtractedFile As String = ""
            If C1ZipFile.IsZipFile(sFileName) Then
                Dim objZip As New C1ZipFile
                objZip.Open(sFileName)
                Try
                Dim sDir As String = objFileInfo.DirectoryName
                If Not Directory.Exists(sDir) Then Directory.CreateDirectory(sDir)
                Dim iCount As Integer = 0
                For Each objEntry As C1ZipEntry In objZip.Entries
                    ReDim Preserve sFileLst(iCount)
                    ' getFileName flattens the entry name, so all entries land directly in the
                    ' zip's folder.
                    sExtractedFile = sDir & "\" & getFileName(objEntry.FileName)
                    sFileLst(iCount) = sExtractedFile
                    ' Names that contain both "VAR" and ".zip" are extracted with the
                    ' java.util.zip streams into saveToDir instead of the C1 extraction.
                    If sFileName.Contains("VAR") And sFileName.Contains(".zip") Then
                        Dim zipIn As java.util.zip.ZipInputStream = Nothing
                        Dim fileOut As java.io.FileOutputStream = Nothing
                        Try
                            zipIn = New java.util.zip.ZipInputStream(New java.io.FileInputStream(zipFileName))
                            Dim zipEntry As java.util.zip.ZipEntry
                            Do
                                zipEntry = zipIn.getNextEntry()
                                If zipEntry Is Nothing Then Exit Do
                                Try
                                    If Not zipEntry.isDirectory() Then
                                        ' Path.GetFileName drops folders inside the archive, and
                                        ' the file is created with append set to False, so an
                                        ' existing file is overwritten.
                                        fileOut = New java.io.FileOutputStream(Path.Combine(saveToDir, Path.GetFileName(zipEntry.getName())), False)
                                        CopyStream(zipIn, fileOut)
                                    End If
                                Catch ex As Exception
                                    Throw ex
                                Finally
                                    If fileOut IsNot Nothing Then
                                        fileOut.flush()
                                        fileOut.close()
                                    End If
                                End Try
                            Loop
                        Catch ex As Exception
                            Throw ex
                        Finally
                            If zipIn IsNot Nothing Then zipIn.close()
                        End Try
                    Else
                        objZip.Entries.Extract(objEntry.FileName, sExtractedFile)
                    End If
                    iCount += 1
                Next
                Finally
                    ' The C1 zip is closed even when an extraction throws.
                    objZip.Close()
                End Try
            ElseIf objFileInfo.Extension = ".gz" Then
                Decompressfile(sFileName)
                ReDim sFileLst(0)
                sFileLst(0) = sFileName
            Else
                ReDim sFileLst(0)
                sFileLst(0) = sFileName
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return sFileLst
    End Function

    ''' <summary>
    ''' Copies in 8000-element chunks. Java streams work with signed bytes, hence SByte. read gives
    ''' -1 at the end of the stream, so any result of zero or less ends the copy.
    ''' </summary>
    Private Shared Sub CopyStream(ByVal source As java.io.InputStream, ByVal destination As java.io.OutputStream)
        Dim buffer(7999) As SByte
        Dim iRead As Integer
        Dim sErrMsg As String
        Do While True
            Try
                iRead = source.read(buffer, 0, buffer.Length)
                If iRead > 0 Then
                    destination.write(buffer, 0, iRead)
                Else
                    Exit Sub
                End If
            Catch ex As Exception
                sErrMsg = ex.Message
                Throw
            End Try
        Loop
    End Sub

    ''' <summary>
    ''' Decompresses a .gz file into the same folder. The inner extension is kept, so data.csv.gz
    ''' becomes data.csv, and a name without one gets .txt, so data.gz becomes data.txt. On success
    ''' the ByRef argument is changed to the output path.
    ''' </summary>
    Public Sub Decompressfile(ByRef sFileName As String)
        Dim fsOut As FileStream
        Dim fsIn As FileStream = Nothing
        fsOut = Nothing
        Dim gzStream As System.IO.Compression.GZipStream = Nothing
        Try
            Dim objFileInfo As New FileInfo(sFileName)
            Dim sName As String = objFileInfo.Name
            Dim sExt As String = sName.Substring(sName.LastIndexOf("."))
            Dim sBaseName As String = sName.Replace(sExt, "")
            Dim iPos As Integer = sBaseName.LastIndexOf(".")
            Dim sNewExt As String = ".txt"
            If iPos <> -1 Then
                sNewExt = sBaseName.Substring(iPos)
                sBaseName = sBaseName.Replace(sNewExt, "")
            End If
            Dim sOutFile As String = objFileInfo.Directory.ToString() & "\" & sBaseName & sNewExt
            Dim sDir As String = Mid(sFileName, 1, sFileName.LastIndexOf("\"))
            fsIn = New FileStream(sFileName, FileMode.Open, FileAccess.Read, FileShare.Read)
            ' leaveOpen is True, so fsIn is closed on its own in the Finally.
            gzStream = New System.IO.Compression.GZipStream(fsIn, System.IO.Compression.CompressionMode.Decompress, True)
            ' The last four bytes of a gzip file are its trailer size field. They are read into
            ' bufLength, and then the position is set back to 0 so decompression starts at the
            ' header.
            Dim bufLength(4) As Byte
            fsIn.Position = fsIn.Length - 4
            fsIn.Read(bufLength, 0, 4)
            fsIn.Position = 0
            Dim iChunk As Integer = 50000
            Dim buffer(iChunk) As Byte
            Dim iOffset As Integer = 0
            Dim iTotal As Integer = 0
            Dim iRead As Integer
            ' The buffer grows by one chunk after each read, and each read fills it from iOffset
            ' on, so the whole output is held in memory and written once when the stream ends.
            Do While True
                iRead = gzStream.Read(buffer, iOffset, iChunk)
                If iRead = 0 Then Exit Do
                ReDim Preserve buffer(buffer.Length + iChunk)
                iOffset += iRead
                iTotal += iRead
            Loop
            fsOut = New FileStream(sOutFile, FileMode.Create)
            fsOut.Write(buffer, 0, iTotal)
            sFileName = sOutFile
            Return
        Catch ex As Exception
            ErrorLog(ex)
            Return
        Finally
            If fsIn IsNot Nothing Then fsIn.Close()
            If gzStream IsNot Nothing Then gzStream.Close()
            If fsOut IsNot Nothing Then fsOut.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Bad credentials: the bar is reset, the row turns red, and the download count is released
    ''' before the message is added to the remarks.
    ''' </summary>
    Private Sub objDwnld_InvalidCredentials(ByVal Key As String)
        Dim h_pb As HostedProgBar
        Dim gr As Row

        Try
            h_pb = CType(m_ProgBars.Item(Key), HostedProgBar)
            UpdateProgBar(h_pb, 0)
            gr = h_pb.Row
            DrawCircle(gr.Index, cfgDownload.Cols(cSTATUS).Index, Color.Red)
            AfterDownloadFile(gr)
            cfgDownload.GetCellRange(gr.Index, cfgDownload.Cols(cTIP).Index).StyleNew.ForeColor = Color.Red
            gr.Item(cTIP) = "Invalid Credentials" & vbNewLine & gr.Item(cTIP).ToString
            h_pb = Nothing
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The remote file was missing: the row turns red and the download count is released.
    ''' </summary>
    Private Sub objDwnld_FileNotFound(ByVal Key As String)
        Dim h_pb As HostedProgBar
        Dim gr As Row

        Try
            h_pb = CType(m_ProgBars.Item(Key), HostedProgBar)
            gr = h_pb.Row
            DrawCircle(gr.Index, cfgDownload.Cols(cSTATUS).Index, Color.Red)
            AfterDownloadFile(gr)
            cfgDownload.GetCellRange(gr.Index, cfgDownload.Cols(cTIP).Index).StyleNew.ForeColor = Color.Red
            gr.Item(cTIP) = "File Not found" & vbNewLine & gr.Item(cTIP).ToString
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Logs the downloader's exception, marks the row red, releases the download count and puts the
    ''' exception message at the top of the remarks.
    ''' </summary>
    Private Sub objDwnld_EchoError(ByVal ex As Exception, ByVal Key As String)
        Dim h_pb As HostedProgBar
        Dim gr As Row

        Try
            ErrorLog(ex)
            h_pb = CType(m_ProgBars.Item(Key), HostedProgBar)
            gr = h_pb.Row
            DrawCircle(gr.Index, cfgDownload.Cols(cSTATUS).Index, Color.Red)
            AfterDownloadFile(gr)
            cfgDownload.GetCellRange(gr.Index, cfgDownload.Cols(cTIP).Index).StyleNew.ForeColor = Color.Red
            gr.Item(cTIP) = ex.Message & vbNewLine & gr.Item(cTIP).ToString
        Catch exErr As Exception
            ErrorLog(exErr)
        End Try
    End Sub

#End Region

#Region " ObjUpload events"

    ''' <summary>
    ''' Takes an upload result. It moves to the UI thread when needed, colours the row, records the
    ''' Uploaded flag and, on success, starts any child rows that are now ready. It ends by lowering
    ''' the upload count for this row.
    ''' </summary>
    Public Sub objUpload_UploadDone(ByVal Key As String, ByVal UploadStatus As Boolean, ByVal Msg As String)
        Try
            If Me.InvokeRequired Then
                Dim d As New dgobjUpload_UploadDone(AddressOf objUpload_UploadDone)
                Me.BeginInvoke(d, New Object() {Key, UploadStatus, Msg})
            Else
                Dim h_pb As HostedProgBar = m_ProgBars.Item(Key)
                Dim gr As Row = h_pb.Row

                UpdateProgBar(h_pb, 0)
                If Not UploadStatus Then
                    DrawCircle(gr.Index, cfgDownload.Cols(cSTATUS).Index, Color.Red)
                    cfgDownload.GetCellRange(gr.Index, cfgDownload.Cols(cTIP).Index).StyleNew.ForeColor = Color.Red
                Else
                    DrawCircle(gr.Index, cfgDownload.Cols(cSTATUS).Index, Color.FromArgb(0, 128, 0))
                End If
                If m_FileStatus.Contains(Key) Then
                    ' Sel stays ticked after a failure, so the next Start retries the row, and it
                    ' is cleared after a success.
                    gr.Item(cSEL) = Not UploadStatus
                    Dim objFile2upload As clsFileStatus = CType(m_FileStatus(Key), clsFileStatus)
                    Dim dr As DataRow = gr.UserData
                    gr.Item(cTIP) = Msg & vbNewLine & gr.Item(cTIP).ToString
                    objFile2upload.Uploaded = UploadStatus
                    m_FileStatus(Key) = objFile2upload
                    ' A failed upload releases its count and starts no children.
                    If Not UploadStatus Then
                        AfterUploadFile(gr)
                        Exit Sub
                    End If


                    Dim sChildKey As String
                    ' A child entry is either a bare number, or "parents*child" with parents
                    ' joined by "|". With "2|4*7", Key7 starts only when Key2 and Key4 are both
                    ' uploaded and Key7 is downloaded but not yet uploaded.
                    For Each sChildKey In objFile2upload.ChildKeys
                        If sChildKey.Contains("*") Then
                            Dim sParentKeys() As String = sChildKey.Split("*")
                            Dim bCanUpload As Boolean = True
                            Dim sKeys() As String = sParentKeys(0).Split("|")
                            For Each sKey1 As String In sKeys
                                Dim objKey1 As clsFileStatus = CType(m_FileStatus(cKEY & sKey1), clsFileStatus)
                                bCanUpload = bCanUpload AndAlso objKey1.Uploaded = True
                                If bCanUpload = False Then Exit For
                            Next
                            Dim objChildKey As clsFileStatus = CType(m_FileStatus(cKEY & sParentKeys(1)), clsFileStatus)
                            If bCanUpload AndAlso objChildKey.Downloaded AndAlso Not objChildKey.Uploaded Then
                                Dim h_Child As HostedProgBar = m_ProgBars(cKEY & sParentKeys(1))
                                Dim gr1 As Row = h_Child.Row
                                DrawCircle(gr1.Index, cfgDownload.Cols(cSTATUS).Index, Color.LightGreen)
                                m_iNoofUploads += 1
                                UpdateUploadCounter()
                                RaiseEvent StartUpload(cKEY & sParentKeys(1), g_sSessionID)
                            End If
                        Else
                            Dim objChildKey As clsFileStatus = CType(m_FileStatus(cKEY & sChildKey), clsFileStatus)
                            ' A key absent from the Hashtable gives Nothing, and the check skips
                            ' it.
                            If objChildKey Is Nothing = False AndAlso objChildKey.Downloaded AndAlso Not objChildKey.Uploaded Then
                                Dim h_Child As HostedProgBar = m_ProgBars(cKEY & sChildKey)
                                Dim gr1 As Row = h_Child.Row
                                DrawCircle(gr1.Index, cfgDownload.Cols(cSTATUS).Index, Color.LightGreen)
                                m_iNoofUploads += 1
                                UpdateUploadCounter()
                                RaiseEvent StartUpload(cKEY & sChildKey, g_sSessionID)
                            End If
                        End If
                    Next
                End If
                ' Children are counted before this upload's count is lowered, so the counters do
                ' not reach zero between the two.
                AfterUploadFile(gr)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Takes a stored procedure result in the same way as objUpload_UploadDone. For a bare child
    ''' key, it looks at the child's own DataRow to choose between another stored procedure and a
    ''' file upload, and asks CanProceed first, which also marks the child downloaded.
    ''' </summary>
    Public Sub objUpload_DBAction(ByVal Key As String, ByVal ActionStatus As Boolean)
        Try
            If Me.InvokeRequired Then
                Dim d As New dgobjUpload_DBAction(AddressOf objUpload_DBAction)
                Me.BeginInvoke(d, New Object() {Key, ActionStatus})
            Else

                Dim h_pb As HostedProgBar = m_ProgBars.Item(Key)
                Dim gr As Row = h_pb.Row

                If m_FileStatus.Contains(Key) Then
                    Dim objFile2upload As clsFileStatus = CType(m_FileStatus(Key), clsFileStatus)
                    If ActionStatus Then
                        gr.Item(cTIP) = gr.Item(cPROCESS).ToString & " Succeeded." & vbNewLine & gr.Item(cTIP).ToString
                        DrawCircle(gr.Index, cfgDownload.Cols(cSTATUS).Index, Color.FromArgb(0, 128, 0))
                    Else
                        gr.Item(cTIP) = gr.Item(cPROCESS).ToString & "  failed." & vbNewLine & gr.Item(cTIP).ToString
                        DrawCircle(gr.Index, cfgDownload.Cols(cSTATUS).Index, Color.Red)

                    End If
                    ' As with uploads, Sel stays ticked only when the action failed.
                    gr.Item(cSEL) = Not ActionStatus
                    objFile2upload.Uploaded = ActionStatus
                    m_FileStatus(Key) = objFile2upload
                    If Not ActionStatus Then
                        AfterUploadFile(gr)
                        Exit Sub
                    End If

                    Dim sChildKey As String
                    For Each sChildKey In objFile2upload.ChildKeys
                        If sChildKey.Contains("*") Then
                            Dim sParentKeys() As String = sChildKey.Split("*")
                            Dim bCanUpload As Boolean = True
                            Dim sKeys() As String = sParentKeys(0).Split("|")
                            For Each sKey1 As String In sKeys
                                Dim objKey1 As clsFileStatus = CType(m_FileStatus(cKEY & sKey1), clsFileStatus)
                                bCanUpload = bCanUpload AndAlso objKey1.Uploaded = True
                                If bCanUpload = False Then Exit For
                            Next
                            Dim objChildKey As clsFileStatus = CType(m_FileStatus(cKEY & sParentKeys(1)), clsFileStatus)
                            If bCanUpload AndAlso objChildKey.Downloaded AndAlso Not objChildKey.Uploaded Then
                                ' For the "parents*child" form, this note is added to the
                                ' finishing row's remarks, not the child's.
                                gr.Item(cTIP) = objChildKey.File & " upload started" & vbNewLine & gr.Item(cTIP).ToString
                                m_iNoofUploads += 1
                                UpdateUploadCounter()
                                RaiseEvent StartUpload(cKEY & sParentKeys(1), g_sSessionID)
                            End If

                        Else
                            Dim objChildKey As clsFileStatus = CType(m_FileStatus(cKEY & sChildKey), clsFileStatus)
                            If objChildKey Is Nothing = False AndAlso objChildKey.Downloaded AndAlso Not objChildKey.Uploaded Then
                                Dim h_Child As HostedProgBar = m_ProgBars(cKEY & sChildKey)
                                Dim gr1 As Row = h_Child.Row
                                gr1.Item(cTIP) = objChildKey.File & " started" & vbNewLine & gr1.Item(cTIP).ToString
                                Dim dr As DataRow = gr1.UserData
                                If dr.Item("PostSp").ToString <> "" Then
                                    If CanProceed(cKEY & sChildKey, dr.Item("saveto").ToString) Then
                                        gr1.Item(cTIP) = dr.Item("ProcessName").ToString & " started" & vbNewLine & gr1.Item(cTIP).ToString
                                        m_iNoofUploads += 1
                                        UpdateUploadCounter()
                                        RaiseEvent StartDBAction(cKEY & sChildKey, dr.Item("PostSp").ToString)
                                    Else
                                        DrawCircle(gr1.Index, cfgDownload.Cols(cSTATUS).Index, Color.Yellow)
                                        gr1.Item(cTIP) = " Some preceding process yet to complete. Hence upload not started" & vbNewLine & gr1.Item(cTIP).ToString
                                    End If
                                ElseIf dr.Item("saveto").ToString <> "" Then
                                    If CanProceed(cKEY & sChildKey, dr.Item("saveto").ToString) Then
                                        gr1.Item(cTIP) = objChildKey.File & " upload started" & vbNewLine & gr1.Item(cTIP).ToString
                                        m_iNoofUploads += 1
                                        UpdateUploadCounter()
                                        RaiseEvent StartUpload(cKEY & sChildKey, g_sSessionID)
                                    Else
                                        DrawCircle(gr1.Index, cfgDownload.Cols(cSTATUS).Index, Color.Yellow)
                                        gr1.Item(cTIP) = dr.Item("saveto").ToString & " exists. Some preceding process yet to complete. Hence upload not started" & vbNewLine & gr1.Item(cTIP).ToString
                                    End If
                                End If
                            End If
                        End If
                    Next
                    AfterUploadFile(gr)
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Puts a status message at the top of the row's remarks, on the UI thread; unknown keys are
    ''' ignored.
    ''' </summary>
    Public Sub UpdateStatus(ByVal Key As String, ByVal Msg As String)
        Try
            If Me.InvokeRequired Then
                Dim d As New dgUpdateStatus(AddressOf UpdateStatus)
                Me.BeginInvoke(d, New Object() {Key, Msg})
            Else
                Dim h_pb As HostedProgBar = m_ProgBars.Item(Key)
                Dim gr As Row = h_pb.Row

                If m_FileStatus.Contains(Key) Then
                    gr.Item(cTIP) = Msg & vbNewLine & gr.Item(cTIP).ToString
                End If
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#End Region


#Region "Helper functions/procedures "
    ''' <summary>
    ''' Stores the file name only when none is recorded yet. The name set in PopulateGridRow, or the
    ''' first one reported, is kept.
    ''' </summary>
    Public Sub UpdateFileName(ByVal Key As String, ByVal FileName As String)
        Try
            If Me.InvokeRequired Then
                Dim d As New dgUpdateFileName(AddressOf UpdateFileName)
                Me.BeginInvoke(d, New Object() {Key, FileName})
            Else
                Dim h_pb As HostedProgBar = m_ProgBars.Item(Key)
                Dim gr As Row

                gr = h_pb.Row()
                If m_FileStatus.Contains(Key) Then
                    Dim objFileStatus As clsFileStatus = CType(m_FileStatus(Key), clsFileStatus)
                    If objFileStatus.File = "" Then objFileStatus.File = FileName
                    m_FileStatus(Key) = objFileStatus
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Takes the connection string from CONNSTR in ServerConfig.cfg, or, when that is empty, from
    ''' xHawkEye.udl. It is cached in gblVar.ConnStr, so later calls only test the connection. An
    ''' exception gives the default False.
    ''' </summary>
    Private Function ValidConn() As Boolean
        Try
            If gblVar.ConnStr = "" Then
                Dim sxHawkEyeCnfnFile As String = Windows.Forms.Application.StartupPath & _
                                                            "\ServerConfig.cfg"
                Dim objClsPersistVal As clsPersistValues = New clsPersistValues(sxHawkEyeCnfnFile)
                Dim ConnStr As String = objClsPersistVal.ReadValue("CONNSTR")
                If ConnStr = "" Then
                    gblVar.ConnStr = New ClassLibrary.clsConnStr().GetConnectionString(Windows.Forms.Application.StartupPath & _
                                                 "\xHawkEye.udl")
                Else
                    gblVar.ConnStr = ConnStr
                End If
            End If
            Return New ClassLibrary.clsADO().CheckConnection(gblVar.ConnStr)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Loads the proxy settings first, because PopulateGridRow passes them to each downloader. It
    ''' then makes one grid row for each active autodownload row in the chosen segments.
    ''' </summary>
    Private Sub PopulateGrid()
        ' Get data from Autodownload table and populate grid
        Try

            If ccbSegment.CheckedItems.Count = 0 Then Exit Sub
            Dim dt As DataTable
            Dim objclsADO As New clsADO
            Dim strsql As String
            Dim iCount As Integer
            Dim dr As Row
            objclsADO.BuildNewSQLCommand("PROC_GetInternetSetting")
            dt = objclsADO.GetDataTableFromSP(gblVar.ConnStr)
            If Not (dt Is Nothing) AndAlso dt.Rows.Count > 0 Then
                gblVar.ProxyIP = dt.Rows(0).Item("ProxyIP").ToString
                gblVar.ProxyPort = Conv2Int(dt.Rows(0).Item("ProxyPort"))
                gblVar.ProxyUserName = dt.Rows(0).Item("ProxyUserName").ToString
                gblVar.ProxyPwd = dt.Rows(0).Item("ProxyPwd").ToString
            End If
            dt = Nothing
            gblVar.DwnldPath = Application.StartupPath & "\Downloads"

            ' Ordering by Segment and seqno makes grid order the order in which btnStart_Click
            ' processes rows.
            strsql = "SELECT * FROM autodownload WITH (NOLOCK) where isactive =1  and segment IN (" & m_sSegment & ")  ORDER BY Segment, seqno" 'only active rows

            dt = objclsADO.GetDataTable(strsql, gblVar.ConnStr)
            ' Downloaders and file states are replaced here. m_ProgBars is cleared only in
            ' ccbSegment_TextChanged, and PopulateGridRow skips keys that already have a bar.
            m_Dwnlds = New Collection
            m_FileStatus = New Hashtable
            If Not (dt Is Nothing) AndAlso (dt.Rows.Count > 0) Then
                ' Cutting back to the header rows first removes old rows before the grid is sized
                ' to the new result.
                cfgDownload.Rows.Count = cfgDownload.Rows.Fixed
                cfgDownload.Rows.Count = cfgDownload.Rows.Fixed + dt.Rows.Count
                For iCount = 0 To dt.Rows.Count - 1
                    dr = cfgDownload.Rows(cfgDownload.Rows.Fixed + iCount)
                    PopulateGridRow(dt.Rows(iCount), dr, Now())
                    ' The source DataRow is kept on the grid row, where btnStart_Click, the stored
                    ' procedure handler and the credential editor read PostSp, saveto, ProcessName
                    ' and credentials.
                    dr.UserData = dt.Rows(iCount)
                Next

            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Each array row gives a column's name, caption, type, position, width, editable flag, visible
    ''' flag and format. The position entry is not read; column order follows array order. Only Sel
    ''' is editable, and Key, Dt and DwnldStarted are hidden.
    ''' </summary>
    Private Sub SetupGrid()
        Try
            Dim objClmns(,) As Object = {{cSEL, cSEL, GetType(Boolean), 0, 20, True, True, ""}, _
                                         {cSTATUS, cSTATUS, GetType(String), 1, 50, False, True, ""}, _
                                         {cPROCESS, "Download URL", GetType(String), 2, 200, False, True, ""}, _
                                         {cDWNLDPROG, "Progress", GetType(String), 3, 200, False, True, ""}, _
                                         {cPERC, "%", GetType(Integer), 4, 45, False, True, "#0 \%"}, _
                          {cRECDBYTES, "Bytes Received", GetType(Integer), 5, 90, False, True, "#0"}, _
                                         {cTOTALBYTES, "Total Bytes", GetType(Integer), 6, 90, False, True, "#0"}, _
                                         {cKEY, cKEY, GetType(String), 7, 0, False, False, ""}, _
                                         {cTIP, "Remarks", GetType(String), 8, 200, False, True, ""}, _
                                         {cDT, cDT, GetType(DateTime), 9, 0, False, False, ""}, _
                                         {cDWNLDSTARTED, cDWNLDSTARTED, GetType(Boolean), 10, 0, False, False, ""}}

            cfgDownload.Cols.Count = objClmns.GetUpperBound(0) + 1
            cfgDownload.Cols.Fixed = 0
            cfgDownload.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
            cfgDownload.ExtendLastCol = True

            For iCount As Integer = 0 To objClmns.GetUpperBound(0)
                Dim gc As Column = cfgDownload.Cols(iCount)
                gc.Name = objClmns(iCount, 0)
                gc.Caption = objClmns(iCount, 1)
                gc.DataType = objClmns(iCount, 2)
                gc.Width = objClmns(iCount, 4)
                gc.AllowEditing = objClmns(iCount, 5)
                gc.Visible = objClmns(iCount, 6)
                gc.Format = objClmns(iCount, 7)
                ' Integer columns are right-aligned and all others left-aligned, and headers
                ' follow the same alignment except Status, which is centred.
                If gc.DataType Is GetType(Integer) Then
                    gc.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
                Else
                    gc.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
                End If
                gc.TextAlignFixed = gc.TextAlign
                gc = Nothing
            Next
            cfgDownload.Cols(cSTATUS).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            cfgDownload.Cols(cSTATUS).ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.CenterCenter
            cfgDownload.BackColor = Color.MintCream
            cfgDownload.Styles.Fixed.BackColor = Color.DarkSeaGreen
            cfgDownload.Styles.Fixed.Font = New Font(Me.cfgDownload.Font, FontStyle.Bold)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets up one grid row and its key "Key" &amp; sno. It creates the progress bar and the
    ''' downloader chosen by URL scheme, wires the downloader's events, and adds the row's
    ''' clsFileStatus. A URL that matches no scheme leaves the row without a downloader.
    ''' </summary>
    Private Sub PopulateGridRow(ByVal dr As DataRow, ByVal gr As Row, ByVal dt As Date)
        Try
            Dim clsDwnld As clsDownload
            Dim objDwnld As clsFTPDownload
            Dim objDwn As clsWinScp
            Dim objFile2upload As clsFileStatus
            Dim sKey As String = cKEY & dr.Item("sno").ToString

            ' A key that already has a bar ends the call, so a repeated sno gets no second bar,
            ' downloader or file state.
            If m_ProgBars.Contains(sKey) Then Exit Sub
            m_ProgBars.Add(New HostedProgBar(Me.cfgDownload, New ProgressBar, gr.Index, _
                                             cfgDownload.Cols(cDWNLDPROG).Index, sKey), sKey)

            gr.Item(cPROCESS) = dr.Item("processname").ToString
            gr.Item(cKEY) = sKey
            gr.Item(cDWNLDSTARTED) = False
            gr.Item(cDT) = dt
            gr.Item(cTIP) = String.Empty
            DrawCircle(gr.Index, cfgDownload.Cols(cSTATUS).Index, Color.Orange)
            Dim sURL As String
            Dim sSaveTo As String
            Dim sUsrId As String = ""
            sURL = dr.Item("DownloadURL").ToString
            sSaveTo = dr.Item("SaveTo").ToString
            If dr.Table.Columns.IndexOf("Userid") <> -1 Then sUsrId = dr.Item("UserID").ToString
            If Not sSaveTo = String.Empty Then
                ' SaveTo is taken as relative to the download folder.
                sSaveTo = gblVar.DwnldPath & "\" & sSaveTo
            End If


            If sURL.ToUpper.StartsWith("HTTPS") And sURL.IndexOf("~") > 0 Then
                ' The proxy constructor is used only when a proxy IP is set, and UseProxy defaults
                ' to 1 when the column is absent.
                If gblVar.ProxyIP = String.Empty Then
                    objDwn = New clsWinScp(sURL, sSaveTo, sKey, dr.Item("username").ToString, dr.Item("pwd").ToString)
                Else
                    Dim iProxyVal As Int16 = 1
                    If dr.Table.Columns.IndexOf("UseProxy") > 0 Then iProxyVal = Conv2Int16(dr.Item("UseProxy"))
                    objDwn = New clsWinScp(sURL, sSaveTo, sKey, gblVar.ProxyIP, gblVar.ProxyPort, gblVar.ProxyUserName, gblVar.ProxyPwd, sUsrId, dr.Item("username").ToString, dr.Item("pwd").ToString, iProxyVal)
                End If

                ' Look4PrevDt and HasDate are both set from the HasDate column.
                objDwn.Look4PrevDt = Conv2Int(dr.Item("HasDate"))
                objDwn.HasDate = Conv2Int(dr.Item("HasDate"))
                objDwn.Date = dt
                If m_Dwnlds.Contains(sKey) Then
                Else : m_Dwnlds.Add(objDwn, sKey)
                End If
                AddHandler objDwn.EchoStatus, AddressOf objDwnld_EchoStatus
                AddHandler objDwn.EchoProgress, AddressOf objDwnld_EchoProgress
                AddHandler objDwn.DownloadCancelled, AddressOf objDwnld_DownloadCancelled
                AddHandler objDwn.DownloadCompleted, AddressOf objDwnld_DownloadCompleted
                AddHandler objDwn.InvalidCredentials, AddressOf objDwnld_InvalidCredentials
                AddHandler objDwn.FileNotFound, AddressOf objDwnld_FileNotFound
                AddHandler objDwn.EchoError, AddressOf objDwnld_EchoError
            ElseIf sURL.ToUpper.StartsWith("HTTP") Then
                If gblVar.ProxyIP = String.Empty Then
                    clsDwnld = New clsDownload(sURL, sSaveTo, sKey)
                Else
                    Dim iProxyVal As Int16 = 1
                    If dr.Table.Columns.IndexOf("UseProxy") > 0 Then iProxyVal = Conv2Int16(dr.Item("UseProxy"))
                    clsDwnld = New clsDownload(sURL, sSaveTo, sKey, gblVar.ProxyIP, gblVar.ProxyPort, gblVar.ProxyUserName, gblVar.ProxyPwd, sUsrId, dr.Item("username").ToString, dr.Item("pwd").ToString, iProxyVal)

                End If
                clsDwnld.Look4PrevDt = Conv2Int(dr.Item("HasDate"))
                clsDwnld.HasDate = Conv2Int(dr.Item("HasDate"))
                clsDwnld.Date = dt

                If m_Dwnlds.Contains(sKey) Then
                Else : m_Dwnlds.Add(clsDwnld, sKey)
                End If

                AddHandler clsDwnld.EchoStatus, AddressOf objDwnld_EchoStatus
                AddHandler clsDwnld.EchoProgress, AddressOf objDwnld_EchoProgress
                AddHandler clsDwnld.DownloadCancelled, AddressOf objDwnld_DownloadCancelled
                AddHandler clsDwnld.DownloadCompleted, AddressOf objDwnld_DownloadCompleted
                AddHandler clsDwnld.InvalidCredentials, AddressOf objDwnld_InvalidCredentials
                AddHandler clsDwnld.FileNotFound, AddressOf objDwnld_FileNotFound
                AddHandler clsDwnld.EchoError, AddressOf objDwnld_EchoError
            ElseIf sURL.ToUpper.StartsWith("FTP") Then
                Dim iProxyVal As Int16 = 1
                If dr.Table.Columns.IndexOf("UseProxy") > 0 Then iProxyVal = Conv2Int16(dr.Item("UseProxy"))
                objDwnld = New clsFTPDownload(sURL, sSaveTo, dr.Item("username").ToString, dr.Item("pwd").ToString, sKey, gblVar.ProxyIP, gblVar.ProxyPort, gblVar.ProxyUserName, gblVar.ProxyPwd, sUsrId, iProxyVal)
                objDwnld.Look4PrevDt = Conv2Int(dr.Item("HasDate"))
                objDwnld.HasDate = Conv2Int(dr.Item("HasDate"))
                objDwnld.Date = dt
                ' The file timestamp check is set only when the query returns a CheckFileTimeStamp
                ' column.
                If Not (dr.Table.Columns.IndexOf("CheckFileTimeStamp") = -1) Then
                    objDwnld.Look4TimeStamp = Conv2Int(dr.Item("CheckFileTimeStamp"))
                End If
                If m_Dwnlds.Contains(sKey) Then
                Else : m_Dwnlds.Add(objDwnld, sKey)
                End If

                AddHandler objDwnld.EchoStatus, AddressOf objDwnld_EchoStatus
                AddHandler objDwnld.EchoProgress, AddressOf objDwnld_EchoProgress
                AddHandler objDwnld.DownloadCancelled, AddressOf objDwnld_DownloadCancelled
                AddHandler objDwnld.DownloadCompleted, AddressOf objDwnld_DownloadCompleted
                AddHandler objDwnld.InvalidCredentials, AddressOf objDwnld_InvalidCredentials
                AddHandler objDwnld.FileNotFound, AddressOf objDwnld_FileNotFound
                AddHandler objDwnld.EchoError, AddressOf objDwnld_EchoError
            End If

            AddHandler Me.UploadDone, AddressOf objUpload_UploadDone


            objFile2upload = New clsFileStatus()
            objFile2upload.ParentKeysStr = dr.Item("ParentProcess").ToString
            objFile2upload.ChildKeysStr = dr.Item("ChildProcess").ToString
            objFile2upload.UploadCategory = CType(dr.Item("UpdCat"), xHawkEyeStructures.mdlFileImport.UploadCategory)
            ' Rows without SaveTo use the process name as their file. The others start empty and
            ' are filled by CanProceed or UpdateFileName.
            objFile2upload.File = IIf(dr.Item("SaveTo").ToString = "", dr.Item("processname"), "").ToString
            If m_FileStatus.Contains(sKey) Then
            Else
                m_FileStatus.Add(sKey, objFile2upload)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the same Sel value into every data row, skipping the header rows.
    ''' </summary>
    Private Sub SetChkState(ByVal bState As Boolean)
        Try
            For iCount As Integer = cfgDownload.Rows.Fixed To cfgDownload.Rows.Count - 1
                If cfgDownload.Cols.IndexOf(cSEL) <> -1 Then cfgDownload.Rows(iCount).Item(cSEL) = bState
            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' The capturing group in the split keeps each &lt;&lt;format&gt;&gt; token as its own array
    ''' element. Each token is replaced by the date written with that .NET format and made upper
    ''' case; rep_&lt;&lt;yyyyMMdd&gt;&gt;.csv becomes rep_ followed by the eight-digit date and
    ''' .csv. On an error the result is an empty string.
    ''' </summary>
    Private Function AssignDt(ByVal sText As String, ByVal dt As Date) As String
        Try
            Dim strArray() As String
            strArray = System.Text.RegularExpressions.Regex.Split(sText, "(<<.*?>>)")
            For iIndex As Integer = 0 To strArray.Length - 1
                If strArray(iIndex).StartsWith("<<") Then
                    strArray(iIndex) = dt.ToString(System.Text.RegularExpressions.Regex.Replace(strArray(iIndex), "<<|>>", "")).ToUpper
                End If
            Next
            Return String.Join("", strArray)
        Catch ex As Exception
            ErrorLog(ex)
            Return String.Empty
        End Try

    End Function
#End Region

#Region "Progress Bar Functions"
    ''' <summary>
    ''' Moves every hosted bar to match its cell after a layout change.
    ''' </summary>
    Private Sub UpdateProgBarPosn()
        Try
            Dim h_pb As HostedProgBar
            For Each h_pb In m_ProgBars
                h_pb.UpdatePosition()
            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets a bar's value, on the UI thread when needed. A value above Maximum is clamped, so 130
    ''' on a bar with maximum 100 shows 100.
    ''' </summary>
    Private Sub UpdateProgBar(ByVal h_pb As HostedProgBar, ByVal value As Integer)
        Try
            If Me.InvokeRequired Then
                Dim d As New dgUpdateProgBar(AddressOf UpdateProgBar)
                Me.BeginInvoke(d, New Object() {h_pb, value})
            Else
                If h_pb.Maximum >= value Then
                    h_pb.Value = value
                Else
                    h_pb.Value = h_pb.Maximum
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Thread-safe entry point for progress reports; it runs objDwnld_EchoProgress on the UI
    ''' thread.
    ''' </summary>
    Public Sub EchoProgress(ByVal Key As String, ByVal value As Integer, ByVal TotBytes As Long, ByVal BytesRecd As Long)
        Try
            If Me.InvokeRequired Then
                Dim d As New dgEchoProgress(AddressOf EchoProgress)
                Me.BeginInvoke(d, New Object() {Key, value, TotBytes, BytesRecd})
            Else
                objDwnld_EchoProgress(Key, value, TotBytes, BytesRecd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#End Region

#Region "Draw Circle"
    ''' <summary>
    ''' Draws a 15-pixel circle bitmap into a grid cell as a status light. The border uses 20% of
    ''' each fill channel, so orange (255,165,0) gets a (51,33,0) border.
    ''' </summary>
    Private Sub DrawCircle(ByVal iRow As Integer, ByVal iCol As Integer, ByVal clrFill As Color)
        Try
            Dim rctCircle As New Rectangle(0, 0, 15, 15)
            Dim objBmp As New Bitmap(rctCircle.Width, rctCircle.Height)
            Dim objGrphcs As Graphics = Graphics.FromImage(objBmp)

            ' you want the circle smooth, do not you?!
            objGrphcs.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

            ' we will use 1 pixel smaller rectangle so that
            ' border will not be cut off when drawn
            rctCircle = New Rectangle(0, 0, rctCircle.Width - 1, rctCircle.Height - 1)
            ' this defines the circle
            Dim objBrush As New SolidBrush(clrFill)
            objGrphcs.FillEllipse(objBrush, rctCircle)
            objBrush.Dispose()

            Dim clrBorder As Color = Color.FromArgb(CInt(0.2 * clrFill.R), CInt(0.2 * clrFill.G), CInt(0.2 * clrFill.B))
            ' this defines the border
            Dim objPen As New Pen(clrBorder)
            objGrphcs.DrawEllipse(objPen, rctCircle)
            objPen.Dispose()
            objGrphcs.Dispose()
            ' populate the cell image
            cfgDownload.SetCellImage(iRow, iCol, objBmp)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
#End Region

#Region "After Download/Upload functions"
    ''' <summary>
    ''' Lowers the download count only while DwnldStarted is True and clears the flag at once. A row
    ''' reached by both a failure event and the completion Finally is therefore counted down only
    ''' once.
    ''' </summary>
    Private Sub AfterDownloadFile(ByVal gr As Row)
        Try
            If CBool(gr.Item(cDWNLDSTARTED)) Then
                gr.Item(cDWNLDSTARTED) = False
                m_iNoOfDwnlds -= 1
                UpdateDnldCounter()
                If m_iNoOfDwnlds = 0 AndAlso m_iNoofUploads = 0 Then EnableStartButton()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Lowers the upload count with no per-row guard, so each raised upload or action must be
    ''' followed by exactly one call here.
    ''' </summary>
    Private Sub AfterUploadFile(ByVal gr As Row)
        Try
            m_iNoofUploads -= 1
            UpdateUploadCounter()
            If m_iNoOfDwnlds = 0 AndAlso m_iNoofUploads = 0 Then EnableStartButton()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Turns Start, Reset and the segment list back on, on the UI thread.
    ''' </summary>
    Private Sub EnableStartButton()
        Try
            If Me.InvokeRequired Then
                Dim d As New dgEnableStartButton(AddressOf EnableStartButton)
                Me.BeginInvoke(d)
            Else
                btnStart.Enabled = True
                Me.Cursor = Cursors.Default
                btnReset.Enabled = True
                ccbSegment.Enabled = True
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
#End Region


    ''' <summary>
    ''' Rebuilds the grid for the new segment selection. It disposes the old bars, joins the checked
    ''' segment values with commas, so values A and B give "A,B", and repopulates, or empties the
    ''' grid when nothing is checked.
    ''' </summary>
    Private Sub ccbSegment_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ccbSegment.TextChanged
        Try
            Dim iCount As Integer

            m_ProgBars.Clear()
            ' The loop runs backwards because disposing a control removes it from the Controls
            ' collection.
            For iCtl As Integer = Me.cfgDownload.Controls.Count - 1 To 0 Step -1
                If TypeOf Me.cfgDownload.Controls(iCtl) Is ProgressBar Then Me.cfgDownload.Controls(iCtl).Dispose()
            Next
            Me.cfgDownload.Controls.Clear()
            If ccbSegment.CheckedItems.Count <> 0 Then
                m_sSegment = CType(ccbSegment.CheckedItems(0), clsValDescPair).Value
            End If

            For iCount = 1 To ccbSegment.CheckedItems.Count - 1
                m_sSegment = m_sSegment & "," & CType(ccbSegment.CheckedItems(iCount), clsValDescPair).Value
            Next


            If ccbSegment.CheckedItems.Count <> 0 Then

                PopulateGrid()
            Else
                cfgDownload.Rows.Count = cfgDownload.Rows.Fixed
            End If
            ' Unticking chkAll also clears Sel on every row through SetChkState.
            chkAll.Checked = False

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#Region "Delegates"
    ''' <summary>
    ''' Delegate types matching the methods that pass themselves to BeginInvoke when called off the
    ''' UI thread.
    ''' </summary>
    Private Delegate Sub dgEchoProgress(ByVal Key As String, ByVal value As Integer, ByVal TotBytes As Long, ByVal BytesRecd As Long)
    Private Delegate Sub dgUpdateProgBar(ByVal h_pb As HostedProgBar, ByVal value As Integer)
    Private Delegate Sub dgobjUpload_UploadDone(ByVal Key As String, ByVal UploadStatus As Boolean, ByVal Msg As String)
    Private Delegate Sub dgobjUpload_DBAction(ByVal Key As String, ByVal ActionStatus As Boolean)
    Private Delegate Sub dgUpdateStatus(ByVal Key As String, ByVal Msg As String)
    Private Delegate Sub dgUpdateFileName(ByVal Key As String, ByVal FileName As String)
    Private Delegate Sub dgUpdateDnldCounter()
    Private Delegate Sub dgUpdateUploadCounter()
    Private Delegate Sub dgEnableStartButton()
#End Region

#Region "Update Download / Upload Counter"
    ''' <summary>
    ''' Shows the current download count in its label, on the UI thread.
    ''' </summary>
    Public Sub UpdateDnldCounter()
        Try
            If Me.InvokeRequired Then
                Dim d As New dgUpdateDnldCounter(AddressOf UpdateDnldCounter)
                Me.BeginInvoke(d)
            Else
                lblNoofDnlds.Text = " Downloads :" & m_iNoOfDwnlds

            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Shows the current upload count in its label, on the UI thread.
    ''' </summary>
    Public Sub UpdateUploadCounter()
        Try
            If Me.InvokeRequired Then
                Dim d As New dgUpdateUploadCounter(AddressOf UpdateUploadCounter)
                Me.BeginInvoke(d)
            Else
                lblNoofUploads.Text = " Uploads :" & m_iNoofUploads

            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
#End Region
    Private Sub cfgDownload_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cfgDownload.DoubleClick
        Try
            Dim dr_o As DataRow
            Dim dr_gr As Row
            dr_gr = cfgDownload.Rows(cfgDownload.Row)
            dr_o = dr_gr.UserData
            Dim ofrm As frmChgCredential
            ofrm = New frmChgCredential
            With ofrm
                .txtUserName.Text = dr_o.Item("UserName").ToString
                .txtPWD.Text = dr_o.Item("Pwd").ToString
                .Text = dr_o.Item("ProcessName").ToString
                Dim Res As DialogResult = .ShowDialog
                If Res = Windows.Forms.DialogResult.OK Then
                    Dim dtURL As DataTable
                    Dim objDB As New ClassLibrary.clsADO
                    objDB.BuildNewSQLCommand("Proc_UpdateAutoDownload")
                    objDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@SrNo", dr_gr.Item(cKEY).ToString, ParameterDirection.Input)
                    objDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@UserName", .txtUserName.Text, ParameterDirection.Input)
                    objDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@Pwd", .txtPWD.Text, ParameterDirection.Input)
                    dtURL = objDB.GetDataTableFromSP(gblVar.ConnStr)
                    dr_o.Item("USerName") = .txtUserName.Text
                    dr_o.Item("Pwd") = .txtPWD.Text
                    dr_gr.UserData = dr_o

                    MsgBox("Updated")
                End If
            End With
        Catch ex As Exception
            ErrorLog(ex)
            MsgBox("Failed To Update")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the same Downloads folder that frmAutoDownload_Load sets as gblVar.DwnldPath.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try

            System.Diagnostics.Process.Start("Explorer.exe", Application.StartupPath & "\Downloads")
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
End Class
