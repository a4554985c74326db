' Appends the rows a stored procedure returns for a segment to a user-chosen CSV file, either once
' on demand or repeatedly on a timer. The save dialog stores the chosen path in an upload-data
' object kept on the file-name text box's Tag, and the export and timer handlers read the path
' back from there. For the MCX segment, the import button writes once and then starts tmrMCX,
' which repeats the same export every m_Interval minutes. Ctrl+T reveals an interval editor that
' restarts a running timer and saves the value to user settings. The status and progress-bar
' helpers marshal onto the UI thread, so they can be called from worker threads.
Imports ClassLibrary

Public Class FrmExport
    Private m_sFileGroup As String
    Private m_sFileType As String
    ''' <summary>
    ''' Export interval in minutes, multiplied by 60000 to get timer milliseconds; the default of 1
    ''' gives a 60000 ms tick.
    ''' </summary>
    Private m_Interval As Integer = 1
    Private m_bAutoLoad As Boolean
    Private m_sSegment As String
    Private m_sFilePath As String
    Private m_MDIMenuItem As ToolStripMenuItem

    ''' <summary>
    ''' Set by btnOpenFile_Click and tmrMCX_Tick and read by btnImport_Click, so the import button
    ''' depends on a file having been chosen first; otherwise the access throws and the Catch logs
    ''' it.
    ''' </summary>
    Private objUploadData As clsUploadData

    Public ReadOnly Property FileGroup() As String
        Get
            Return m_sFileGroup
        End Get
    End Property

    Public ReadOnly Property FileType() As String
        Get
            Return m_sFileType
        End Get
    End Property

    Public ReadOnly Property AutoLoad() As Boolean
        Get
            Return m_bAutoLoad
        End Get
    End Property

    Public ReadOnly Property Segment() As String
        Get
            Return m_sSegment
        End Get
    End Property

    ''' <summary>
    ''' Write-only setter for m_sFilePath; UpdateXtbTag reads the field afterwards, so the path must
    ''' be assigned before that call.
    ''' </summary>
    Private WriteOnly Property FilePath() As String
        Set(ByVal value As String)
            m_sFilePath = value
        End Set
    End Property

    Public Property MDIMenuItem() As ToolStripMenuItem
        Get
            Return m_MDIMenuItem
        End Get
        Set(ByVal value As ToolStripMenuItem)
            m_MDIMenuItem = value
        End Set
    End Property

    Public Sub New(ByVal sSegment As String, ByVal sGroupName As String, ByVal sFileType As String, ByVal bAutoLoad As Boolean)
        ' This call is required by the Windows Form Designer.
       
        Try
            InitializeComponent()

            m_sSegment = sSegment
            m_sFileGroup = sGroupName
            m_sFileType = sFileType
            m_bAutoLoad = bAutoLoad

          
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
          
            Me.Close()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnOpenFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenFile.Click
        Try
            Dim objFileBrowser As New SaveFileDialog
            ' Reuses the upload data from an earlier selection so the dialog opens in that file's
            ' folder.
            objUploadData = xtbFileName.Tag
            If Not objUploadData Is Nothing Then
                objFileBrowser.InitialDirectory = objUploadData.Folder
            Else
                objUploadData = New clsUploadData
            End If

            If objFileBrowser.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' The path must be assigned before UpdateXtbTag, because UpdateXtbTag passes
                ' m_sFilePath to Update.
                FilePath = objFileBrowser.FileName
                UpdateXtbTag(objUploadData)
                objUploadData = xtbFileName.Tag
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmFileImport_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            ' Re-enables whatever menu item the owner assigned through MDIMenuItem; if none was
            ' assigned, the resulting exception is logged.
            m_MDIMenuItem.Enabled = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub ShowCtrl(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            ' Ctrl+T toggles the interval editor and its button together and widens the form from
            ' 426 to 497 pixels so they fit.
            If e.Control AndAlso (e.KeyCode = Keys.T) Then
               
                xtbInterval.Visible = Not xtbInterval.Visible
                btnUpdate.Visible = xtbInterval.Visible
                If xtbInterval.Visible Then xtbInterval.Focus()
                If xtbInterval.Visible = True Then
                    Me.Size = New Size(497, 113)
                Else
                    Me.Size = New Size(426, 113)
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmScripMastImport_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ShowCtrl(sender, e)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmScripMastImport_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Chr(Keys.Escape) is the Esc character, so pressing Esc closes the form.
            If e.KeyChar = Chr(Keys.Escape) Then Me.Close()

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub PopulateCtrl()
        Try
            ' Builds one upload-data object per returned row and passes each to UpdateXtbTag, so
            ' the Tag and m_sFilePath end up holding the last row's values.
            Dim dt As DataTable = g_oDAL.getGridData(m_sFileGroup, m_sFileType)
            If Not dt Is Nothing Then
                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim oUploadData As New clsUploadData
                    oUploadData.Update(dt.Rows(i).Item("FileName").ToString())
                    oUploadData.TableName = dt.Rows(i).Item("TableName").ToString().Trim().ToUpper()
                    oUploadData.Description = dt.Rows(i).Item("Description").ToString()
                    oUploadData.IgnoreFirstLine = CBool(dt.Rows(i).Item("IgnoreFirstLine"))
                    ' IgnoreTopLines is filled from the same IgnoreFirstLine column, converted to
                    ' an integer.
                    oUploadData.IgnoreTopLines = Conv2Int(dt.Rows(i).Item("IgnoreFirstLine"))
                    oUploadData.FileGroup = dt.Rows(i).Item("FileType").ToString()
                    m_sFilePath = dt.Rows(i).Item("FileName").ToString()
                    UpdateXtbTag(oUploadData)
                Next
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub UpdateXtbTag(ByVal oUploadData As clsUploadData)
        Try
            ' Refreshes the object from m_sFilePath, then makes it the text box's Tag and shows
            ' its ShortPath, which is where the other handlers look for the current file.
            oUploadData.Update(m_sFilePath)
            Me.xtbFileName.Tag = oUploadData
            Me.xtbFileName.Text = oUploadData.ShortPath

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Delegate Sub dgUpdateStatus(ByVal sStatus As String)
    Public Sub UpdateStatus(ByVal sStatus As String)
        Try
            ' When called from a non-UI thread, re-enters this method on the UI thread through
            ' Invoke; Refresh repaints the label at once.
            If Me.InvokeRequired = True Then
                Dim objDelegate As New dgUpdateStatus(AddressOf UpdateStatus)
                Me.Invoke(objDelegate, sStatus)
            Else
                lblStatus.Text = sStatus
                lblStatus.Refresh()
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Delegate Sub dgIncrementPgb(ByVal iStep As Integer, ByRef iCnt As Integer)
    Public Sub IncrementPgb(ByVal iStep As Integer, ByRef iCnt As Integer)
        Try
            If Me.InvokeRequired = True Then
                Dim objDelegate As New dgIncrementPgb(AddressOf IncrementPgb)
                ' Arguments travel in an array, and iCnt is read back from args(1) after Invoke,
                ' so the caller's ByRef counter sees any change the UI-thread call made.
                Dim args As Object() = {iStep, iCnt}
                Me.Invoke(objDelegate, args)
                iCnt = CInt(args(1))
            Else
                ' Advances the bar by 2 only when iCnt is a multiple of iStep, then bumps iCnt; an
                ' iStep of 0 raises a divide error, and the Catch hides the bar.
                If iCnt Mod iStep = 0 Then
                    pgb.Value += 2
                    pgb.Refresh()
                    Application.DoEvents()
                    iCnt += 1
                End If
            End If

        Catch ex As Exception
            pgb.Visible = False
            ErrorLog(ex)
        End Try
    End Sub

    Private Delegate Function dgInitPgb(ByVal iMax As Integer) As Integer
    Public Function InitPgb(ByVal iMax As Integer) As Integer
        Dim iRet As Integer
        Try
            If Me.InvokeRequired = True Then
                Dim objDelegate As New dgInitPgb(AddressOf InitPgb)
                iRet = CInt(Me.Invoke(objDelegate, iMax))
            Else
                pgb.Visible = True
                pgb.Value = 0

                ' Returns the step size as iMax divided by 50 and rounded up; for example, 120
                ' gives 3, and 100 gives 2.
                iRet = CInt(Math.Ceiling(iMax / 50))
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return iRet
    End Function

    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Try
            ' A non-numeric entry makes CInt throw, so nothing after it runs and the setting is
            ' not saved.
            m_Interval = CInt(xtbInterval.Text)
            If m_sSegment = "MCX" Then
                With tmrMCX
                    ' Only a running timer is restarted with the new interval, for example 5
                    ' minutes becomes 300000 ms; a stopped timer keeps its state until the import
                    ' button starts it.
                    If .Enabled = True Then
                        .Enabled = False
                        .Interval = m_Interval * 60000
                        .Enabled = True
                        .Start()
                    End If
                End With
            End If
            MsgBox("Updated Successfully")
            ' Persisted under a per-segment key such as ExportFile_MCX.
            g_oUserINFO.WriteValue("ExportFile_" & m_sSegment, CStr(m_Interval))
            g_oUserINFO.SaveToFile(bisEncrypted)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub tmrMCX_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrMCX.Tick
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Re-reads the Tag on each tick, so a file chosen after the timer started is used on
            ' the next tick.
            objUploadData = xtbFileName.Tag
            Readdatatoexport(objUploadData.FullPath, "MCX")
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Try
            If m_sSegment = "MCX" Then
                Readdatatoexport(objUploadData.FullPath, "MCX")
                ' The first export runs immediately, and the timer is started only if it is not
                ' already running, so repeated clicks do not reset its schedule.
                If tmrMCX.Enabled = False Then
                    tmrMCX.Enabled = True
                    tmrMCX.Interval = m_Interval * 60000
                    tmrMCX.Start()
                End If
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub Readdatatoexport(ByVal filename As String, ByVal exch As String)
        Try
            Dim sSPName As String = "PROC_Readdatatoexport"
            Dim dtGrid As New DataTable

            Dim objADO As New clsADO

            objADO.BuildNewSQLCommand(sSPName)

            ' The stored procedure is filtered by the trimmed segment name passed as @Segment.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", exch.Trim(), ParameterDirection.Input)

            dtGrid = objADO.GetDataTableFromSP(g_sConnStr)


            ' Makes sure the file exists, because DataTableToExcel opens it with FileMode.Open; a
            ' newly created empty file also causes the header row to be written.
            If System.IO.File.Exists(filename) = True Then
            Else
                Dim fs As System.IO.FileStream = System.IO.File.Create(filename)
                fs.Close()
            End If

            DataTableToExcel(dtGrid, filename, True)


        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

 
    Public Sub DataTableToExcel(ByVal dt As DataTable, ByVal sPath As String, ByVal bHeader As Boolean)
        Try
            Dim filename1 As String
            filename1 = sPath
            Dim FStr As New System.IO.FileStream(filename1, IO.FileMode.Open, IO.FileAccess.Read)
            Dim size As String = CStr(FStr.Length)
            FStr.Close()

            ' The header is written only when the file is empty, so timer runs that append to the
            ' same file keep a single header line.
            If size = "0" Then
                For Each col As DataColumn In dt.Columns
                    System.IO.File.AppendAllText(filename1, dt.Columns(col.ColumnName).ToString + ",")
                Next
                System.IO.File.AppendAllText(filename1, vbCrLf)
            End If
            ' Every field, including the last, is followed by a comma, and each row ends with
            ' CRLF; each AppendAllText call opens and closes the file.
            For Each Dr As DataRow In dt.Rows
                For Each col As DataColumn In dt.Columns
                    System.IO.File.AppendAllText(filename1, CsvField(Dr(col).ToString) + ",")
                Next
                System.IO.File.AppendAllText(filename1, vbCrLf)
            Next

            UpdateStatus("File Written at " & Now.ToString)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Function CsvField(ByVal sValue As String) As String
        ' Quotes a value only if it contains a comma, CR or LF, doubling any inner quotes; for
        ' example, a,"b becomes "a,""b".
        If sValue.IndexOfAny(New Char() {","c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then
            Return """" & sValue.Replace("""", """""") & """"
        End If
        Return sValue
    End Function

    Private Sub FrmExport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try


        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

End Class
