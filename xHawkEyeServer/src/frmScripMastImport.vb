' Imports one master or SPAN file for the segment code given to the constructor. Load reads the
' stored file rows into a clsUploadData kept in xtbFileName.Tag, which the import button, the
' timers and the closing handler all read back. Import branches on the segment: some codes call a
' MasterUpdates routine once, while the others call SPAN.ReadSpanFile and may start a per-segment
' timer whose Tick reruns SPAN.CalculateSPANFileNew every m_Interval minutes, guarded by m_busy.
' UpdateStatus, InitPgb and IncrementPgb are public and use Invoke when called off the UI thread,
' which matters because the SN import reads its file on a worker thread with the form passed in.
' On closing, a changed path is written back to the import tables.
Imports ClassLibrary.clsADO
Imports UTIL.mdlCommon
Imports ClassLibrary.mdlCommon
Imports xHawkEyeStructures
Imports xHawkEyeStructures.Custom
Imports Microsoft.Office.Interop
Imports System.Threading

Public Class frmScripMastImport

#Region " Declares "
    ''' <summary>
    ''' Group name from the constructor; together with m_sFileType it is the key for the getGridData
    ''' lookup in PopulateCtrl and for the UPDATE statements in FormClosing.
    ''' </summary>
    Private m_sFileGroup As String
    Private m_sFileType As String
    ''' <summary>
    ''' Minutes between timer ticks. Each timer's Interval is m_Interval * 60000 ms, e.g. 3 gives
    ''' 180000. The initial 1 is replaced in Load by the stored value or a per-segment default.
    ''' </summary>
    Private m_Interval As Integer = 1
    ''' <summary>
    ''' When True and Load found a file name, Load clicks Import itself so the file is imported
    ''' without user action.
    ''' </summary>
    Private m_bAutoLoad As Boolean
    ''' <summary>
    ''' Two-letter segment code that selects the branch in btnImport_Click, ShowCtrl, the Load
    ''' defaults and btnUpdate_Click.
    ''' </summary>
    Private m_sSegment As String
    ''' <summary>
    ''' Path waiting to be applied. UpdateXtbTag always reads this field, so it must be set before
    ''' that call: btnOpenFile_Click sets it through FilePath and PopulateCtrl sets it directly.
    ''' </summary>
    Private m_sFilePath As String
    ''' <summary>
    ''' Menu item that opened this form. FormClosed re-enables it, so it must be assigned before the
    ''' form closes; otherwise that call fails and the error goes to ErrorLog.
    ''' </summary>
    Private m_MDIMenuItem As ToolStripMenuItem
    ''' <summary>
    ''' Replaced by the tag's object at the start of each import. ThreadProc reads this field on its
    ''' worker thread, so it has to hold the SN file before that thread starts.
    ''' </summary>
    Private objUploadData As New clsUploadData
    ''' <summary>
    ''' Raised by the timers' Tick handlers while a calculation runs. IncrementPgb calls DoEvents, which can
    ''' dispatch another Tick in the middle of that calculation.
    ''' </summary>
    Private m_busy As Boolean = False

    ''' <summary>
    ''' Delegates whose signatures match the three public progress methods, so each method can pass
    ''' itself to Me.Invoke when it is called from another thread.
    ''' </summary>
    Private Delegate Sub dgIncrementPgb(ByVal iStep As Integer, ByRef iCnt As Integer)
    Private Delegate Function dgInitPgb(ByVal iMax As Integer) As Integer
    Private Delegate Sub dgUpdateStatus(ByVal sStatus As String)
#End Region

#Region " Public Properties "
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
    ''' Setter only stores the value. The path takes effect when UpdateXtbTag is called next.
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
#End Region

#Region " Constructor "
    ''' <summary>
    ''' Only stores the four arguments. Data is not loaded and the tag stays empty until the Load
    ''' event runs PopulateCtrl.
    ''' </summary>
    Public Sub New(ByVal sSegment As String, ByVal sGroupName As String, ByVal sFileType As String, ByVal bAutoLoad As Boolean)
        MyBase.New()
        Try
            InitializeComponent()
            ' Add any initialization after the InitializeComponent () call.
            m_sSegment = sSegment
            m_sFileGroup = sGroupName
            m_sFileType = sFileType
            m_bAutoLoad = bAutoLoad
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#End Region

#Region " Control Events "

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reuses the clsUploadData already in the tag so the dialog opens in its Folder. A new object
    ''' is made only when the tag is empty. If the dialog is cancelled, neither the tag nor the text
    ''' changes.
    ''' </summary>
    Private Sub btnOpenFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenFile.Click
        Try
            Dim oFileBrowser As New OpenFileDialog
            Dim oUploadData As clsUploadData

            oUploadData = xtbFileName.Tag

            If Not oUploadData Is Nothing Then
                oFileBrowser.InitialDirectory = oUploadData.Folder
            Else
                oUploadData = New clsUploadData
            End If

            If oFileBrowser.ShowDialog = Windows.Forms.DialogResult.OK Then
                FilePath = oFileBrowser.FileName
                UpdateXtbTag(oUploadData)
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs one import for m_sSegment. The buttons stay disabled until the work returns. Every
    ''' segment writes Started and Success rows to the upload log. A thrown exception writes Failed
    ''' instead, as long as the tag held an object.
    ''' </summary>
    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Try
            Dim objADO As New ClassLibrary.clsADO

            Dim strsql As String
            Dim dt As DataTable


            ' Disabling both buttons stops a second import or a close while this one runs. Both
            ' the success path and the Catch block enable them again.
            btnImport.Enabled = False
            btnClose.Enabled = False
            Me.Cursor = Cursors.WaitCursor

            ' If no file was ever loaded or chosen, the tag is Nothing. The first CreateUploadLog
            ' call then throws, and the Catch block skips the Failed log because objUploadData is
            ' Nothing.
            objUploadData = xtbFileName.Tag

            ' Checks the database for an object named SPAN_Spread and stores the result in
            ' gblPref.SPANSpreadExist before the SPAN read. NG and BM are not in this list, so
            ' they show the scripmaster status and leave SPANSpreadExist unchanged.
            If m_sSegment = "SC" OrElse m_sSegment = "SU" OrElse m_sSegment = "SN" OrElse m_sSegment = "NX" OrElse m_sSegment = "BF" OrElse m_sSegment = "MC" OrElse m_sSegment = "TX" OrElse m_sSegment = "BU" OrElse m_sSegment = "DG" Then
                UpdateStatus("SPAN upload started")
                strsql = "SELECT Name FROM sysobjects WITH(NOLOCK) WHERE Name='SPAN_Spread'"
                dt = objADO.GetDataTable(strsql, g_sConnStr)
                If Not IsNothing(dt) AndAlso dt.Rows.Count > 0 Then
                    gblPref.SPANSpreadExist = True
                Else
                    gblPref.SPANSpreadExist = False
                End If

            Else
                UpdateStatus("Scripmaster upload started")
            End If
            ' Started is logged before the branch and Success after it. For SN, Success is written
            ' as soon as the worker thread is started, not when the read finishes.
            CreateUploadLog(objUploadData.FileName, objUploadData.FileGroup, g_sConnStr, "Started")
            ' NC, ND, BC, BD and CU run a single master update with the full path and start no
            ' timer.
            If m_sSegment = "NC" Then
                MasterUpdates.mdlCommon.StartMASTERUPDATENC(objUploadData.FullPath, "", "")
            ElseIf m_sSegment = "ND" Then
                MasterUpdates.mdlCommon.StartMASTERUPDATENFO(objUploadData.FullPath, "", "")
            ElseIf m_sSegment = "BC" Then
                MasterUpdates.mdlCommon.StartMASTERUPDATEBC(objUploadData.FullPath, "", "")
            ElseIf m_sSegment = "BD" Then
                MasterUpdates.mdlCommon.StartMASTERUPDATEBD(objUploadData.FullPath, "", "")
            ElseIf m_sSegment = "CU" Then
                MasterUpdates.mdlCommon.StartMASTERUPDATENCU(objUploadData.FullPath, "", "")
            ElseIf m_sSegment = "SN" Then

                ' The SN read runs on its own thread so this handler returns while it works.
                ' Progress and status calls from that thread reach the UI through Invoke.
                Dim oTask As New System.Threading.Thread(AddressOf ThreadProc)
                oTask.Start()

                ' Each timer is started only when it is not already running, so importing again
                ' does not restart a countdown that is in progress. The first Tick comes one full
                ' interval after the start.
                If Not tmrNSEFNO.Enabled Then
                    tmrNSEFNO.Enabled = True
                    tmrNSEFNO.Interval = m_Interval * 60000
                    tmrNSEFNO.Start()

                End If
            ElseIf m_sSegment = "SC" Then
                SPAN.ReadSpanFile(objUploadData.FullPath, Me, "SC", ExchSegment.NSECM)
                If Not tmrNSESX.Enabled Then
                    tmrNSESX.Enabled = True
                    tmrNSESX.Interval = m_Interval * 60000
                    tmrNSESX.Start()

                End If

            ElseIf m_sSegment = "MC" Then
                SPAN.ReadSpanFile(objUploadData.FullPath, Me, "MC", ExchSegment.MCXEQ)
                If Not tmrMCX.Enabled Then
                    tmrMCX.Enabled = True
                    tmrMCX.Interval = m_Interval * 60000
                    tmrMCX.Start()

                End If

            ElseIf m_sSegment = "TX" Then
                SPAN.ReadSpanFile(objUploadData.FullPath, Me, "TX", ExchSegment.MCXSX)
                If Not tmrBSE.Enabled Then
                    tmrMCXSX.Enabled = True
                    tmrMCXSX.Interval = m_Interval * 60000
                    tmrMCXSX.Start()

                End If
            ElseIf m_sSegment = "BF" Then
                SPAN.ReadSpanFile(objUploadData.FullPath, Me, "BF", ExchSegment.BSEFO)
                If Not tmrBSE.Enabled Then
                    tmrBSE.Enabled = True
                    tmrBSE.Interval = m_Interval * 60000
                    tmrBSE.Start()
                End If

            ElseIf m_sSegment = "BU" Then
                ' BU reads the file once and starts no timer.
                SPAN.ReadSpanFile(objUploadData.FullPath, Me, "BU", ExchSegment.BSESX)

            ElseIf m_sSegment = "NX" Then
                SPAN.ReadSpanFile(objUploadData.FullPath, Me, "NX", ExchSegment.NCDEX)
                ' NX, DG, NG and BM start their timers only when gblVar.ReloadAutoSpan is True.
                ' Otherwise the file is read once.
                If gblVar.ReloadAutoSpan = True Then
                    If Not tmrNCDEX.Enabled Then
                        tmrNCDEX.Enabled = True
                        tmrNCDEX.Interval = m_Interval * 60000
                        tmrNCDEX.Start()

                    End If
                End If
            ElseIf m_sSegment = "DG" Then
                SPAN.ReadSpanFile(objUploadData.FullPath, Me, "DG", ExchSegment.DGCX)
                If gblVar.ReloadAutoSpan = True Then
                    If Not tmrDGCX.Enabled Then
                        tmrDGCX.Enabled = True
                        tmrDGCX.Interval = m_Interval * 60000
                        tmrDGCX.Start()

                    End If
                End If
            ElseIf m_sSegment = "NG" Then
                SPAN.ReadSpanFile(objUploadData.FullPath, Me, "NG", ExchSegment.NSECOMM)
                If gblVar.ReloadAutoSpan = True Then
                    ' The IsNothing test means this branch does nothing more when the NG timer
                    ' object does not exist.
                    If Not IsNothing(tmrNSEComm) AndAlso Not tmrNSEComm.Enabled Then
                        tmrNSEComm.Enabled = True
                        tmrNSEComm.Interval = m_Interval * 60000
                        tmrNSEComm.Start()

                    End If
                End If
            ElseIf m_sSegment = "BM" Then
                SPAN.ReadSpanFile(objUploadData.FullPath, Me, "BM", ExchSegment.BSECOMM)
                If gblVar.ReloadAutoSpan = True Then
                    If Not IsNothing(tmrBSEComm) AndAlso Not tmrBSEComm.Enabled Then
                        tmrBSEComm.Enabled = True
                        tmrBSEComm.Interval = m_Interval * 60000
                        tmrBSEComm.Start()

                    End If
                End If
            End If

            CreateUploadLog(objUploadData.FileName, objUploadData.FileGroup, g_sConnStr, "Success")
            Me.Cursor = Cursors.Default
            btnClose.Enabled = True
            btnImport.Enabled = True

        Catch ex As Exception
            ErrorLog(ex)
            Me.Cursor = Cursors.Default
            btnClose.Enabled = True
            btnImport.Enabled = True
            If Not objUploadData Is Nothing Then
                CreateUploadLog(objUploadData.FileName, objUploadData.FileGroup, g_sConnStr, "Failed")
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Worker-thread body for the SN import. It reads the form field objUploadData, so a second
    ''' import that replaces that field while this runs changes which path a later read would use.
    ''' The Catch keeps a failure on this thread from going unhandled.
    ''' </summary>
    Private Sub ThreadProc()
        Try
            SPAN.ReadSpanFile(objUploadData.FullPath, Me, "SN", ExchSegment.NSEFO)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmFileImport_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            m_MDIMenuItem.Enabled = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Saves the chosen path only when the upload object reports Changed. The same UPDATE runs
    ''' against FileImport and FileImportNEw, matched on file type and group. Each single quote is
    ''' doubled so the text stays inside the SQL literal, e.g. C:\Span's\a.txt becomes
    ''' 'C:\Span''s\a.txt'.
    ''' </summary>
    Private Sub frmScripMastImport_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            Dim objADO As New ClassLibrary.clsADO
            Dim oUploadData As clsUploadData = xtbFileName.Tag
            Dim strsql As String
            If Not IsNothing(oUploadData) Then
                If oUploadData.Changed Then
                    strsql = "UPDATE FileImport SET FileName='" & Replace(oUploadData.FullPath, "'", "''") & "' WHERE FileType='" & Replace(m_sFileType, "'", "''") & "' AND FileGroup='" & Replace(m_sFileGroup, "'", "''") & "'"
                    objADO.ExecuteNonQuery(strsql, g_sConnStr)
                    strsql = "UPDATE FileImportNEw SET FileName='" & Replace(oUploadData.FullPath, "'", "''") & "' WHERE FileType='" & Replace(m_sFileType, "'", "''") & "' AND FileGroup='" & Replace(m_sFileGroup, "'", "''") & "'"
                    objADO.ExecuteNonQuery(strsql, g_sConnStr)
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
#End Region

#Region " Private Function "

    ''' <summary>
    ''' Ctrl+T toggles the interval box and the Update button, but only for the seven segments that
    ''' can run a timer. The form widens to 497×113 to show them, or to 550 for MC so chkECO also
    ''' fits, and goes back to the 440×115 size set in Load when they are hidden.
    ''' </summary>
    Private Sub ShowCtrl(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            If m_sSegment = "MC" OrElse m_sSegment = "BF" OrElse m_sSegment = "NX" OrElse m_sSegment = "TX" OrElse m_sSegment = "DG" OrElse m_sSegment = "SN" OrElse m_sSegment = "SC" Then
                If e.Control AndAlso e.KeyCode = Keys.T Then
                    xtbInterval.Visible = Not xtbInterval.Visible
                    btnUpdate.Visible = xtbInterval.Visible
                    If xtbInterval.Visible Then
                        xtbInterval.Focus()
                    End If
                    If xtbInterval.Visible = True Then
                        Me.Size = New Size(497, 113)
                        If m_sSegment = "MC" Then
                            chkECO.Visible = True
                            Me.Size = New Size(550, 113)
                        End If
                    Else
                        Me.Size = New Size(440, 115)
                    End If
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
    ''' <summary>
    ''' ChrW(Keys.Escape) is character 27, so pressing Escape closes the form the same way the Close
    ''' button does.
    ''' </summary>
    Private Sub frmScripMastImport_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            If e.KeyChar = ChrW(Keys.Escape) Then
                Me.Close()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' The order matters. PopulateCtrl must fill the tag and text before the auto-load test at the
    ''' end. Show and BringToFront make the form visible before a possibly long automatic import.
    ''' The interval must be read before any timer starts.
    ''' </summary>
    Private Sub frmFileImport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Dim str As String
            Dim str_Punch As String

            ColorForm(Me)

            PopulateCtrl()
            Me.Size = New Size(440, 115)


            Me.Show()

            Me.BringToFront()

            ' The stored interval key is "Span_" followed by the segment, e.g. "Span_MC".
            ' btnUpdate_Click writes the same key.
            str = g_oUserINFO.ReadValue("Span_" & m_sSegment)
            m_Interval = Conv2Int(str)
            str_Punch = g_oUserINFO.ReadValue("MCXECO")
            ' A stored "1" turns the ECO flag on, but any other value leaves the flag as it was.
            ' Setting chkECO.Checked to True raises CheckedChanged, which writes "1" again and
            ' saves the settings.
            If str_Punch = "1" Then
                gblVar.CalcSpanMCXECO = True
            End If
            If gblVar.CalcSpanMCXECO = True Then
                chkECO.Visible = True
                chkECO.Checked = True
            End If
            ' When the stored value converts to 0, MC and NX default to 4 minutes and BF and TX to
            ' 3. Every other segment keeps 0.
            If m_Interval = 0 Then
                If m_sSegment = "MC" Then
                    m_Interval = 4
                ElseIf m_sSegment = "BF" Then
                    m_Interval = 3
                ElseIf m_sSegment = "NX" Then
                    m_Interval = 4
                ElseIf m_sSegment = "TX" Then
                    m_Interval = 3
                End If
            End If
            xtbInterval.Text = m_Interval

            ' The auto import runs after the stored interval is read above, so any timer it
            ' starts uses that interval.
            If m_bAutoLoad AndAlso xtbFileName.Text <> "" Then
                btnImport.PerformClick()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the tag from the import preference rows for this group and type. Each row calls
    ''' UpdateXtbTag, so with several rows the last one is the one kept. A Nothing or empty table
    ''' leaves the tag Nothing and the text empty, which also stops the automatic import in Load.
    ''' </summary>
    Private Sub PopulateCtrl()
        Try
            Dim dtImportPref As DataTable
            dtImportPref = g_oDAL.getGridData(m_sFileGroup, m_sFileType)
            Dim oUploadData As clsUploadData
            Dim i As Integer

            If Not dtImportPref Is Nothing Then
                For i = 0 To dtImportPref.Rows.Count - 1
                    oUploadData = New clsUploadData
                    oUploadData.Update(dtImportPref.Rows(i)("FileName").ToString)
                    oUploadData.TableName = dtImportPref.Rows(i).Item("TableName").ToString.Trim.ToUpper
                    oUploadData.Description = dtImportPref.Rows(i).Item("Description").ToString
                    oUploadData.IgnoreFirstLine = CBool(dtImportPref.Rows(i).Item("IgnoreFirstLine"))
                    oUploadData.IgnoreTopLines = Conv2Int(dtImportPref.Rows(i).Item("IgnoreFirstLine"))
                    oUploadData.FileGroup = dtImportPref.Rows(i).Item("FileType").ToString
                    ' Set before UpdateXtbTag because that method calls Update again with
                    ' m_sFilePath. Setting it here makes that second call use this row's path.
                    m_sFilePath = dtImportPref.Rows(i).Item("FileName").ToString

                    UpdateXtbTag(oUploadData)
                Next
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The single place where the tag is written. It applies m_sFilePath to the object, shows the
    ''' full path as the tooltip and the short path as the text, and stores the object that Import,
    ''' the timers and FormClosing read.
    ''' </summary>
    Private Sub UpdateXtbTag(ByVal oUploadData As clsUploadData)
        Try
            oUploadData.Update((m_sFilePath))
            ToolTip1.SetToolTip(Me.xtbFileName, oUploadData.FullPath)
            Me.xtbFileName.Tag = oUploadData

            xtbFileName.Text = oUploadData.ShortPath

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#End Region

#Region " Public Sub "

    ''' <summary>
    ''' Invoke blocks the calling thread until the label is set on the UI thread. Refresh repaints
    ''' right away, because the UI thread may stay busy in the import and not paint otherwise.
    ''' </summary>
    Public Sub UpdateStatus(ByVal sStatus As String)
        Try
            If Me.InvokeRequired Then
                Dim dg As New dgUpdateStatus(AddressOf UpdateStatus)
                Me.Invoke(dg, New Object() {sStatus})
            Else
                lblStatus.Text = sStatus
                lblStatus.Refresh()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The bar moves only when iCnt is a multiple of iStep. With step 20 that happens at 0, 20, 40
    ''' and so on, and each time the bar gains 2 and iCnt gains 1, so calling again with the same
    ''' count does not move it twice. An iStep of 0 or a Value past the bar's Maximum throws, and
    ''' the Catch hides the bar.
    ''' </summary>
    Public Sub IncrementPgb(ByVal iStep As Integer, ByRef iCnt As Integer)
        Try
            If Me.InvokeRequired Then
                Dim dg As New dgIncrementPgb(AddressOf IncrementPgb)
                Me.Invoke(dg, New Object() {iStep, iCnt})
            Else
                If iCnt Mod iStep = 0 Then
                    With pgb
                        .Value += 2
                        .Refresh()
                        Windows.Forms.Application.DoEvents()
                        iCnt += 1
                    End With
                End If
            End If
        Catch ex As Exception
            pgb.Visible = False
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the bar at 0 and returns the step to pass to IncrementPgb: Ceiling(iMax / 50), e.g.
    ''' 1000 gives 20 and 1001 gives 21, so about 50 advances of 2 cover the work. An iMax of 0
    ''' returns 0. After an exception the function returns the default 0.
    ''' </summary>
    Public Function InitPgb(ByVal iMax As Integer) As Integer
        Try
            If Me.InvokeRequired Then
                Dim dg As New dgInitPgb(AddressOf InitPgb)
                Return CInt(Me.Invoke(dg, New Object() {iMax}))
            Else
                pgb.Visible = True
                pgb.Value = 0
                Return Math.Ceiling(iMax / 50)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Reruns the NX calculation on the path in the tag. All seven Tick handlers share m_busy, so a
    ''' tick that arrives while any calculation runs is skipped, not queued. bStarted makes sure
    ''' only the handler that set the flag clears it, so a skipped nested tick cannot clear it in
    ''' the middle of a calculation.
    ''' </summary>
    Private Sub tmrNCDEX_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrNCDEX.Tick

        Dim objUploadData As New clsUploadData
        Dim bStarted As Boolean = False
        Try
            If Not m_busy Then
                m_busy = True
                bStarted = True
                Me.Cursor = Cursors.WaitCursor
                objUploadData = xtbFileName.Tag
                SPAN.CalculateSPANFileNew(objUploadData.FullPath, Me, "NX")
                Me.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            ErrorLog(ex)
        Finally
            If bStarted Then
                m_busy = False
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Same guarded pattern for MC, whose timer the MC import branch starts.
    ''' </summary>
    Private Sub tmrMCX_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrMCX.Tick
        Dim objUploadData As New clsUploadData
        Dim bStarted As Boolean = False
        Try
            If Not m_busy Then
                m_busy = True
                bStarted = True
                Me.Cursor = Cursors.WaitCursor
                objUploadData = xtbFileName.Tag
                SPAN.CalculateSPANFileNew(objUploadData.FullPath, Me, "MC")
                Me.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            ErrorLog(ex)
        Finally
            If bStarted Then
                m_busy = False
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same guarded pattern for TX, using the timer started in the TX import branch.
    ''' </summary>
    Private Sub tmrMCXSX_Tick(sender As Object, e As EventArgs) Handles tmrMCXSX.Tick
        Dim objUploadData As New clsUploadData
        Dim bStarted As Boolean = False
        Try
            If Not m_busy Then
                m_busy = True
                bStarted = True
                Me.Cursor = Cursors.WaitCursor
                objUploadData = xtbFileName.Tag
                SPAN.CalculateSPANFileNew(objUploadData.FullPath, Me, "TX")
                Me.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            ErrorLog(ex)
        Finally
            If bStarted Then
                m_busy = False
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same guarded pattern for SC.
    ''' </summary>
    Private Sub tmrNSESX_Tick(sender As Object, e As EventArgs) Handles tmrNSESX.Tick
        Dim objUploadData As New clsUploadData
        Dim bStarted As Boolean = False
        Try
            If Not m_busy Then
                m_busy = True
                bStarted = True
                Me.Cursor = Cursors.WaitCursor
                objUploadData = xtbFileName.Tag
                SPAN.CalculateSPANFileNew(objUploadData.FullPath, Me, "SC")
                Me.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            ErrorLog(ex)
        Finally
            If bStarted Then
                m_busy = False
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same guarded pattern for DG, whose timer runs only when ReloadAutoSpan was True at import.
    ''' </summary>
    Private Sub tmrDGCX_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrDGCX.Tick
        Dim objUploadData As New clsUploadData
        Dim bStarted As Boolean = False
        Try
            If Not m_busy Then
                m_busy = True
                bStarted = True
                Me.Cursor = Cursors.WaitCursor
                objUploadData = xtbFileName.Tag
                SPAN.CalculateSPANFileNew(objUploadData.FullPath, Me, "DG")
                Me.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            ErrorLog(ex)
        Finally
            If bStarted Then
                m_busy = False
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Same guarded pattern for SN. This Tick recalculates on the UI thread, unlike the SN import,
    ''' which reads on a worker thread.
    ''' </summary>
    Private Sub tmrNSEFNO_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrNSEFNO.Tick
        Dim objUploadData As New clsUploadData
        Dim bStarted As Boolean = False
        Try
            If Not m_busy Then
                m_busy = True
                bStarted = True
                Me.Cursor = Cursors.WaitCursor
                objUploadData = xtbFileName.Tag
                SPAN.CalculateSPANFileNew(objUploadData.FullPath, Me, "SN")
                Me.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            ErrorLog(ex)
        Finally
            If bStarted Then
                m_busy = False
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same guarded pattern for BF.
    ''' </summary>
    Private Sub tmrBSE_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrBSE.Tick
        Dim objUploadData As New clsUploadData
        Dim bStarted As Boolean = False
        Try
            If Not m_busy Then
                m_busy = True
                bStarted = True
                Me.Cursor = Cursors.WaitCursor
                objUploadData = xtbFileName.Tag
                SPAN.CalculateSPANFileNew(objUploadData.FullPath, Me, "BF")
                Me.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            ErrorLog(ex)
        Finally
            If bStarted Then
                m_busy = False
            End If
        End Try
    End Sub

    Private Sub xtbFileName_KeyDown(sender As Object, e As KeyEventArgs) Handles xtbFileName.KeyDown
        Try

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Converts the box text to m_Interval, so text that is not a number throws before anything is
    ''' changed or saved. Only the segment's timer that is already running gets the new interval. A
    ''' stopped timer uses the new m_Interval the next time an import in this form starts it.
    ''' </summary>
    Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdate.Click
        Try
            m_Interval = xtbInterval.Text
            If m_sSegment = "MC" Then
                Dim tmrMCX1 As System.Windows.Forms.Timer = tmrMCX
                ' Only a running timer is updated. Disabling it first makes the countdown restart
                ' from the new Interval, which here is m_Interval × 60000 ms (e.g. 4 → 240000).
                If tmrMCX1.Enabled = True Then
                    tmrMCX1.Enabled = False
                    tmrMCX1.Interval = m_Interval * 60000
                    tmrMCX1.Enabled = True
                    tmrMCX1.Start()
                End If
                ' Clears only the local reference. The form's timer keeps running.
                tmrMCX1 = Nothing
            ElseIf m_sSegment = "BF" Then
                Dim tmrBSE1 As System.Windows.Forms.Timer = tmrBSE
                If tmrBSE1.Enabled = True Then
                    tmrBSE1.Enabled = False
                    tmrBSE1.Interval = m_Interval * 60000
                    tmrBSE1.Enabled = True
                    tmrBSE1.Start()
                End If
                tmrBSE1 = Nothing
            ElseIf m_sSegment = "NX" Then
                Dim tmrNCDEX1 As System.Windows.Forms.Timer = tmrNCDEX
                If tmrNCDEX1.Enabled = True Then
                    tmrNCDEX1.Enabled = False
                    tmrNCDEX1.Interval = m_Interval * 60000
                    tmrNCDEX1.Enabled = True
                    tmrNCDEX1.Start()
                End If
                tmrNCDEX1 = Nothing
            ElseIf m_sSegment = "TX" Then
                Dim tmrMCX1 As System.Windows.Forms.Timer = tmrMCXSX
                If tmrMCX1.Enabled = True Then
                    tmrMCX1.Enabled = False
                    tmrMCX1.Interval = m_Interval * 60000
                    tmrMCX1.Enabled = True
                    tmrMCX1.Start()
                End If
                tmrMCX1 = Nothing
            ElseIf m_sSegment = "SN" Then
                Dim tmrMCX1 As System.Windows.Forms.Timer = tmrNSEFNO
                If tmrMCX1.Enabled = True Then
                    tmrMCX1.Enabled = False
                    tmrMCX1.Interval = m_Interval * 60000
                    tmrMCX1.Enabled = True
                    tmrMCX1.Start()
                End If
                tmrMCX1 = Nothing
            ElseIf m_sSegment = "SC" Then
                Dim tmrMCX1 As System.Windows.Forms.Timer = tmrNSESX
                If tmrMCX1.Enabled = True Then
                    tmrMCX1.Enabled = False
                    tmrMCX1.Interval = m_Interval * 60000
                    tmrMCX1.Enabled = True
                    tmrMCX1.Start()
                End If
                tmrMCX1 = Nothing
            ElseIf m_sSegment = "DG" Then
                Dim tmrMCX1 As System.Windows.Forms.Timer = tmrDGCX
                If tmrMCX1.Enabled = True Then
                    tmrMCX1.Enabled = False
                    tmrMCX1.Interval = m_Interval * 60000
                    tmrMCX1.Enabled = True
                    tmrMCX1.Start()
                End If
                tmrMCX1 = Nothing
            End If
            MsgBox("Updated Successfully")
            ' Saves under the same "Span_" key that Load reads, so the next time the form opens it
            ' starts with this interval.
            g_oUserINFO.WriteValue("Span_" & m_sSegment, CStr(m_Interval))
            g_oUserINFO.SaveToFile(bisEncrypted)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the check box into gblVar.CalcSpanMCXECO and saves it under MCXECO as "1" or "0",
    ''' the value Load reads back when the form opens.
    ''' </summary>
    Private Sub chkECO_CheckedChanged(sender As Object, e As EventArgs) Handles chkECO.CheckedChanged
        Try
            If chkECO.Checked = True Then
                gblVar.CalcSpanMCXECO = True
                g_oUserINFO.WriteValue("MCXECO", CStr(1))
                g_oUserINFO.SaveToFile(bisEncrypted)
            Else
                gblVar.CalcSpanMCXECO = False
                g_oUserINFO.WriteValue("MCXECO", CStr(0))
                g_oUserINFO.SaveToFile(bisEncrypted)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
End Class
