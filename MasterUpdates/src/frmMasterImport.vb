' Lists the master files for the chosen segments in a grid, lets the user pick replacement files,
' and imports each checked row. The grid is first filled from the AfterFormLoad handler registered
' in the constructor, and is rebuilt whenever the segment checklist changes. The Import button
' walks the grid, validates each file name, and calls ProcessScripMasterUpdate. The public
' progress methods at the end can be called from any thread and marshal onto the UI thread. They
' share iPos with the import loop, so the row being imported is the one OnUpdationEnd unchecks; on
' closing, changed file names are written back.
Imports ClassLibrary
Imports System.Data.SqlClient
Imports GridSettings
Imports C1.Win.C1FlexGrid
Imports xHawkEyeStructures.Custom

Public Class frmMasterImport
    ''' <summary>
    ''' Column keys for the grid. The Import, FileType and FileName columns are addressed by these
    ''' names throughout.
    ''' </summary>
    Private Const cIMPORT As String = "Import"
    Const cFILETYPE As String = "FileType"
    Const cFILENAME As String = "FileName"
    Const cFileGroup As String = "Masters"
    Private Const cGridName As String = "MasterImport"
    ''' <summary>
    ''' Supplies the rows for a file group and segment list, and saves changed file paths when the
    ''' form closes.
    ''' </summary>
    Private objclsFormFunction As clsFormFunction = New clsFormFunction
    Private WithEvents objUploadFile As clsUploadFile

    Public Event UploadedSuccessfully()
    Public Event ErrorinUploading()


    ''' <summary>
    ''' Grid row currently being imported, set before the row is checked or validated; OnUpdationEnd
    ''' clears the Import flag of this row.
    ''' </summary>
    Private iPos As Integer = 0
    Private m_sFileGroup As String
    Private m_sTitle As String
    ''' <summary>
    ''' Comma-separated segment values passed to PopulateData, for example "1,3"; Load sets it to
    ''' "-1".
    ''' </summary>
    Private m_sSegment As String
    ''' <summary>
    ''' Stays False until AfterFormLoad has filled the grid, so segment-text changes during startup
    ''' clear rows instead of querying.
    ''' </summary>
    Private m_FormLoaded As Boolean = False

    ReadOnly Property FileGroup() As String
        Get
            Return m_sFileGroup
        End Get
    End Property

    ''' <summary>
    ''' Registers AfterFormLoad on the grid-settings object, so the first PopulateGrid runs from
    ''' that event rather than here.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        Try
            InitializeComponent()

            m_sFileGroup = cFileGroup

            Dim objForm As New clsGridSettings
            With objForm
                .ParentForm = Me
                .Grid = cfgImport
                .GridName = cGridName
                .UserId = ""
                .CloseOnEscapeKey = True
                AddHandler .AfterFormLoad, AddressOf AfterFormLoad
            End With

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

    ''' <summary>
    ''' Both buttons are disabled for the whole loop so the import cannot be restarted or the form
    ''' closed mid-run; Finally restores them even after an error.
    ''' </summary>
    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Try
            Dim objUploadData As clsUploadData
            btnImport.Enabled = False
            btnClose.Enabled = False
            Me.Cursor = Cursors.WaitCursor

            ' Row 0 is the fixed header, so data rows start at 1.
            For iRow As Integer = 1 To cfgImport.Rows.Count - 1
                iPos = iRow

                '//Check if Import Is True
                If CBool(cfgImport.Rows(iRow).Item(cIMPORT)) Then

                    objUploadData = CType(cfgImport.Rows(iRow).UserData, clsUploadData)

                    '//Validate Filename
                    If Not ValidateFilename(objUploadData.FileName, objUploadData.TableName.ToUpper, objUploadData.FileType) Then
                        Continue For
                    End If

                    ' The segment is converted to Integer and the file type upper-cased before the
                    ' call, with an empty string as the last argument.
                    ProcessScripMasterUpdate(CInt(objUploadData.Segment), objUploadData.FullPath, objUploadData.FileType.ToUpper, "")


                End If
            Next


        Catch ex As Exception
            ErrorLog(ex)
        Finally
            Me.Cursor = Cursors.Default
            btnClose.Enabled = True
            btnImport.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' Runs for the ellipsis button that AfterFormLoad puts in FileName cells; other columns are
    ''' ignored. A chosen file updates the row's data object, shows its short path and re-checks
    ''' Import.
    ''' </summary>
    Private Sub cfgImport_CellButtonClick(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles cfgImport.CellButtonClick
        Try
            ' Using disposes the dialog whether or not a file is picked.
            Using objOFD As New OpenFileDialog
            Dim objUploadData As clsUploadData
            If e.Col = cfgImport.Cols(cFILENAME).Index Then
                objUploadData = CType(cfgImport.Rows(e.Row).UserData, clsUploadData)
                objOFD.InitialDirectory = objUploadData.Folder
                objOFD.Filter = objUploadData.Filter

                If objOFD.ShowDialog = DialogResult.OK Then
                    objUploadData.Update(objOFD.FileName)
                    cfgImport.Item(e.Row, e.Col) = objUploadData.ShortPath
                    cfgImport.Rows(e.Row).Item(cIMPORT) = True
                    cfgImport.Rows(e.Row).UserData = objUploadData
                End If

            End If
            End Using
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the hovered row's data object text as the grid tooltip. MouseRow &gt; 0 skips the
    ''' header row and the -1 returned outside any row, which leave the tooltip empty.
    ''' </summary>
    Private Sub cfgImport_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cfgImport.MouseMove
        Try
            Dim sMsg As String = String.Empty
            With cfgImport
                If .MouseRow > 0 Then
                    If Not .Rows(.MouseRow).UserData Is Nothing Then
                        sMsg = .Rows(.MouseRow).UserData.ToString
                    End If
                End If
                ' The tooltip is set only when the text differs, so it is not reset on every mouse
                ' move.
                If sMsg <> ToolTip1.GetToolTip(cfgImport) Then
                    ToolTip1.SetToolTip(cfgImport, sMsg)
                End If
            End With

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub chkAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAll.CheckedChanged
        Try
            ' Skips the loop when the grid has no Import column.
            If cfgImport.Cols.IndexOf(cIMPORT) <> -1 Then
                For iRow As Integer = 1 To cfgImport.Rows.Count - 1
                    cfgImport.Rows(iRow).Item(cIMPORT) = chkAll.Checked
                Next
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the full path and file type of each row whose data reports Changed, under this form's
    ''' file group. Errors are logged and do not cancel the close.
    ''' </summary>
    Private Sub frmMasterImport_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            Dim objUploadData As clsUploadData
            For iRow As Integer = 1 To cfgImport.Rows.Count - 1
                objUploadData = CType(cfgImport.Rows(iRow).UserData, clsUploadData)
                If objUploadData.Changed Then
                    objclsFormFunction.UpdateFileNameInDataBase(objUploadData.FullPath, objUploadData.FileType, m_sFileGroup)
                End If
            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the segment checklist, checks its first item and starts with segment list "-1", which
    ''' is used until the checklist text changes after loading.
    ''' </summary>
    Private Sub frmMasterImport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            m_sTitle = Me.Text

            lblSegment.Visible = True
            ccbSeg.Visible = True
            Me.ccbSeg.Items.AddRange(GetAllSegmentsAllowed())

            ccbSeg.SetItemChecked(0, True)
            m_sSegment = "-1"
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub AfterFormLoad()
        Try
            '//Populate and Bind
            PopulateGrid()
            ' A ComboList of "..." gives each FileName cell an ellipsis button, which raises
            ' CellButtonClick.
            cfgImport.Cols(cFILENAME).ComboList = "..."
            chkAll.Checked = False
            cfgImport.SelectionMode = SelectionModeEnum.Cell
            ' From here on, segment changes repopulate the grid.
            m_FormLoaded = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Joins the Value of every checked item into a comma list, e.g. checked values 2 and 5 give
    ''' "2,5", then reloads the grid. Before loading finishes, or with nothing checked, the grid is
    ''' cut back to its header rows. The title always shows the checklist text.
    ''' </summary>
    Private Sub ccbSeg_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ccbSeg.TextChanged
        Try
            If m_FormLoaded AndAlso ccbSeg.CheckedItems.Count <> 0 Then
                m_sSegment = CStr(CType(ccbSeg.CheckedItems(0), clsValDescPair).Value)
                For iCnt As Integer = 1 To ccbSeg.CheckedItems.Count - 1
                    m_sSegment += "," + CStr(CType(ccbSeg.CheckedItems(iCnt), clsValDescPair).Value)
                Next
                PopulateGrid()
            Else
                cfgImport.Rows.Count = cfgImport.Rows.Fixed
            End If

            Me.Text = m_sTitle & " - " & ccbSeg.Text

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs before the check state changes. While item 0 is checked, whichever item is being
    ''' toggled ends up unchecked. Toggling item 0 while any of items 1 to 7 or 13 is checked clears
    ''' every other item; each SetItemCheckState raises this handler again with an index other than
    ''' 0.
    ''' </summary>
    Private Sub ccbSeg_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles ccbSeg.ItemCheck
        Try

            If ccbSeg.GetItemCheckState(0) = CheckState.Checked Then
                e.NewValue = CheckState.Unchecked
            End If

            If (ccbSeg.GetItemChecked(1) OrElse ccbSeg.GetItemChecked(2) OrElse ccbSeg.GetItemChecked(3) OrElse ccbSeg.GetItemChecked(4) OrElse ccbSeg.GetItemChecked(5) OrElse ccbSeg.GetItemChecked(6) OrElse ccbSeg.GetItemChecked(7) OrElse ccbSeg.GetItemChecked(13)) Then
                If e.Index = 0 Then
                    For i As Short = 1 To CType(ccbSeg.Items.Count - 1, Short)
                        ccbSeg.SetItemCheckState(i, CheckState.Unchecked)
                    Next
                End If
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rows are indexed as iCnt + 1 on the assumption of a single fixed row, matching the loops
    ''' elsewhere that start at row 1. Each row's UserData keeps the whole upload object, which
    ''' Import, the file picker, the tooltip and closing read back.
    ''' </summary>
    Private Sub PopulateGrid()
        Try
            Dim arrUploadData As clsUploadData() = objclsFormFunction.PopulateData(m_sFileGroup, m_sSegment)
            ' If PopulateData returns Nothing, the existing rows are left as they are and only a
            ' message is shown.
            If Not IsNothing(arrUploadData) Then
                cfgImport.Rows.Count = cfgImport.Rows.Fixed
                For iCnt As Integer = 0 To arrUploadData.GetUpperBound(0)
                    cfgImport.Rows.Add()

                    cfgImport.Rows(iCnt + 1).Item(cIMPORT) = True
                    cfgImport.Rows(iCnt + 1).Item(cFILETYPE) = arrUploadData(iCnt).FileType
                    cfgImport.Rows(iCnt + 1).Item(cFILENAME) = arrUploadData(iCnt).ShortPath

                    cfgImport.Rows(iCnt + 1).UserData = arrUploadData(iCnt)
                Next
            Else
                MsgBox("Scripmaster Upload Not Found")
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs Proc_CheckFileImport with trimmed name, table and type, and reads ISValid from its
    ''' first row. If the procedure does not exist the file counts as valid. An invalid name can
    ''' still be accepted by answering Yes. After an exception the function falls through and
    ''' returns False.
    ''' </summary>
    Function ValidateFilename(ByVal sFilename As String, ByVal sTablename As String, Optional ByVal sFileType As String = "") As Boolean
        Try
            Dim Isvalid As Boolean = True
            Dim objADO As New clsADO
            If CheckStoredProcedureExists("Proc_CheckFileImport", g_sScripConnStr) = True Then
                objADO.BuildNewSQLCommand("Proc_CheckFileImport")
                objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@FileName", sFilename.Trim, ParameterDirection.Input)
                objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@TableName", sTablename.Trim, ParameterDirection.Input)
                objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@FileType", sFileType.Trim, ParameterDirection.Input)
                Dim dt As DataTable = objADO.GetDataTableFromSP(g_sScripConnStr)
                Isvalid = CBool(dt.Rows(0).Item("ISValid"))
            End If
            If Not Isvalid Then
                If MsgBox("File Name Seems To be Wrong...Still want to UploadFile ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Upload FileName Error") = MsgBoxResult.Yes Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return Isvalid
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Looks up a stored procedure by name in sysobjects (type 'P'), using a parameter for the
    ''' name. It returns True on the first row found. With no row, or after a logged exception, it
    ''' returns the default False. The Using blocks close the reader and connection even on Exit
    ''' Function.
    ''' </summary>
    Private Function CheckStoredProcedureExists(ByVal proc As String, ByVal sConnStr As String) As Boolean
        Try
            Dim SqlStr As String = "select * from sysobjects where type='P' and name= @name"
            Dim exists As Boolean = False

            Using sqlConnection1 As New SqlConnection(sConnStr)
            sqlConnection1.Open()
            Using cmd As New SqlCommand(SqlStr, sqlConnection1)
            cmd.Parameters.AddWithValue("@name", proc)
            Using reader As SqlDataReader = cmd.ExecuteReader()

            While (reader.Read())
                exists = True
                CheckStoredProcedureExists = exists
                Exit Function
            End While
            End Using
            End Using
            End Using

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

#Region "Upload Update Section"

    ''' <summary>
    ''' Each method below checks InvokeRequired and, when called off the UI thread, re-runs itself
    ''' through a matching delegate with the blocking Me.Invoke, so controls are touched only on the
    ''' UI thread.
    ''' </summary>
    Private Delegate Sub dgUpdateStatus(ByVal sStatus As String)
    Public Sub UpdateStatus(ByVal sStatus As String)
        Try
            If Me.InvokeRequired Then
                Dim d As New dgUpdateStatus(AddressOf UpdateStatus)
                Me.Invoke(d, New Object() {sStatus})
            Else
                lblStatus.Text = sStatus
                lblStatus.Refresh()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Delegate Sub dgIncrementPgb(ByVal iStep As Integer, ByRef iCnt As Integer)
    ''' <summary>
    ''' Adds 2 to the bar each time the counter is a multiple of iStep, then increments the counter.
    ''' With the step from InitPgb, this comes to about 50 bumps, i.e. about 100 in total.
    ''' </summary>
    Public Sub IncrementPgb(ByVal iStep As Integer, ByRef iCnt As Integer)
        Try
            If Me.InvokeRequired Then
                Dim d As New dgIncrementPgb(AddressOf IncrementPgb)
                ' Invoke passes a boxed copy, so the counter incremented on the UI thread is read
                ' back from args(1) into the ByRef parameter.
                Dim args As Object() = New Object() {iStep, iCnt}
                Me.Invoke(d, args)
                iCnt = CInt(args(1))
            Else
                If iCnt Mod iStep = 0 Then
                    pgb.Value += 2
                    pgb.Refresh()
                    Application.DoEvents()
                End If
                iCnt += 1
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Delegate Function dgInitPgb(ByVal iMax As Integer) As Integer
    ''' <summary>
    ''' Returns the step for IncrementPgb: ceiling of iMax / 50. For 1234 records the step is 25,
    ''' and counts 0, 25 … 1225 give 50 bumps of 2. The bar's Maximum is not set here.
    ''' </summary>
    Public Function InitPgb(ByVal iMax As Integer) As Integer
        Try
            If Me.InvokeRequired Then
                Dim d As New dgInitPgb(AddressOf InitPgb)
                Return CInt(Me.Invoke(d, New Object() {iMax}))
            Else
                pgb.Visible = True
                pgb.Value = 0
                Return CInt(Math.Ceiling(iMax / 50))
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    Private Delegate Sub dgOnUpdationStart(ByVal iApproxRecs As Long, ByVal Exch As String, ByVal ExchType As String)
    ''' <summary>
    ''' Sizes the bar to the approximate record count, narrowed from Long with CInt, and shows the
    ''' exchange description with that count.
    ''' </summary>
    Public Sub OnUpdationStart(ByVal iApproxRecs As Long, ByVal Exch As String, ByVal ExchType As String)
        Try
            If Me.InvokeRequired Then
                Dim d As New dgOnUpdationStart(AddressOf OnUpdationStart)
                Me.Invoke(d, New Object() {iApproxRecs, Exch, ExchType})
            Else
                pgb.Visible = True
                pgb.Value = 0
                pgb.Maximum = CInt(iApproxRecs)
                lblStatus.Text = "Updating Master for " & GetExchDetails(Exch, ExchType) & ". No of Recs: " & iApproxRecs.ToString
                lblStatus.Refresh()
                Application.DoEvents()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Delegate Sub dgIncrPrgBar(ByVal iVal As Long, ByVal Exch As String, ByVal ExchType As String)
    ''' <summary>
    ''' Sets the bar to iVal, capped at Maximum. With Maximum 1000 and iVal 1200 the bar shows 1000,
    ''' so an approximate total that runs over does not push Value past Maximum.
    ''' </summary>
    Public Sub IncrPrgBar(ByVal iVal As Long, ByVal Exch As String, ByVal ExchType As String)
        Try
            If Me.InvokeRequired Then
                Dim d As New dgIncrPrgBar(AddressOf IncrPrgBar)
                Me.Invoke(d, New Object() {iVal, Exch, ExchType})
            Else
                If iVal <= pgb.Maximum Then
                    pgb.Value = CInt(iVal)
                Else
                    pgb.Value = pgb.Maximum
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Delegate Sub dgOnUpdationEnd(ByVal Exch As String, ByVal ExchType As String)

    ''' <summary>
    ''' Hides the bar and unchecks the row at iPos, so running Import again skips a file already
    ''' loaded, then raises UploadedSuccessfully.
    ''' </summary>
    Public Sub OnUpdationEnd(ByVal Exch As String, ByVal ExchType As String)
        Try
            If Me.InvokeRequired Then
                Dim d As New dgOnUpdationEnd(AddressOf OnUpdationEnd)
                Me.Invoke(d, New Object() {Exch, ExchType})
            Else
                pgb.Maximum = 0
                pgb.Visible = False
                lblStatus.Text = "Updated Master for " & GetExchDetails(Exch, ExchType)
                lblStatus.Refresh()
                cfgImport.Rows(iPos).Item(cIMPORT) = False
                RaiseEvent UploadedSuccessfully()

            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Delegate Sub dgOnMstUpdErr(ByVal Exch As String, ByVal ExchType As String)
    ''' <summary>
    ''' Only raises ErrorinUploading on the UI thread; the row keeps its Import check, so it is
    ''' retried on the next Import.
    ''' </summary>
    Public Sub OnMstUpdErr(ByVal Exch As String, ByVal ExchType As String)
        Try
            If Me.InvokeRequired Then
                Dim d As New dgOnMstUpdErr(AddressOf OnMstUpdErr)
                Me.Invoke(d, New Object() {Exch, ExchType})
            Else

                RaiseEvent ErrorinUploading()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#End Region

End Class
