' Drives an upload screen where each group button loads that group's file definitions from the
' database into a grid: one row per file, with a clsBODProcess settings object kept in the row's
' UserData. The user can pick a different file for a row through its cell button, tick rows and
' press Import. Import walks the ticked rows in order, runs each row's optional pre stored
' procedure and checks the file. It then either passes the file to the scrip master routine or
' loads it into its table through clsUploadFile, writing an upload log entry at each stage.
' Successful loads untick their row, move upload-folder files into a dated folder and, for some
' tables, trigger margin recalculation. The scrip master button instead opens a separate import
' form and keeps this form disabled until that form's closed event arrives.
Imports System.IO
Imports ClassLibrary
Imports xHawkEyeDataLayer
Imports xHawkEyeStructures.Custom

Public Class frmBODProcess

    ''' <summary>
    ''' Grid column indexes shared by SetUpGrid, GetDatatoUpload, the cell button handler and the
    ''' upload loop, so the same index means the same column everywhere. Column 0 holds the import
    ''' tick box.
    ''' </summary>
    Private Const cIMPORT = 0
    Private Const cFILETYPE = 1
    Private Const cFILENAME = 2
    Private Const cEXTENSION = 3
    ''' <summary>
    ''' Column count; it sizes both clsGridSetting and the column-details array, so it must stay one
    ''' more than the highest column index above.
    ''' </summary>
    Private Const cNOOFCOLS = 4

    ''' <summary>
    ''' Holds the upload object for the file currently being loaded. It is replaced for each row,
    ''' and after a failed load its ErrMsg is read to decide what to show.
    ''' </summary>
    Private WithEvents objUploadFile As clsUploadFile
    ''' <summary>
    ''' Created on first use in UploadScripMasters and then reused for every later scrip master row.
    ''' </summary>
    Private WithEvents objMasterUpdates As MasterUpdates.clsMasterUpdates
    ''' <summary>
    ''' Lets UpdateStatus re-invoke itself on the form's UI thread.
    ''' </summary>
    Private Delegate Sub dgUpdateStatus(ByVal sStatus As String)

#Region "Events"
    Private Sub frmBODProcess_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Re-enables the matching menu entry on the main window once this form has closed.
            g_oMDIRiskPert.mnuFile_BODProcess.Enabled = True
        Catch ex As Exception
            'Nothing To DO
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmBODProcess_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            Dispose()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmBODProcess_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Character 27 is the Escape key, so Escape closes the form just as the Close button
            ' does.
            If e.KeyChar = Chr(27) Then
                Me.Close()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmBODProcess_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Both labels start blank; GetDatatoUpload fills the group label and the upload loop
            ' fills the status label.
            Me.lblStatus.Text = ""
            Me.lblUploadType.Text = ""
            ColorForm(Me)
            ' The grid must be set up before any group button fills it, because GetDatatoUpload
            ' writes by the column indexes defined there.
            Call SetUpGrid()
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

    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Try
            ' Import runs only when at least one data row is ticked; otherwise only the prompt is
            ' shown.
            If CheckSelection() Then
                DoUploadProcess()
            Else
                MsgBox(" Please Select Atleast One File To Upload ")
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnMasterDataImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMasterDataImport.Click
        Try
            GetDatatoUpload("MasterData")
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnScripMasterImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnScripMasterImport.Click
        Try
            Dim objResp As New FuncResponse
            objResp.bStatus = True      '' added for morning process changes
            If Not objResp.bStatus = True Then
                MsgBox("You Have Not Run The Morning Process... Before Processing This You Have To Run Morning Process...!!!", MsgBoxStyle.Information)
                Exit Sub
            End If
            ' Opens the separate scrip master import form and subscribes to its closed, error and
            ' success events. These three handlers are what restore this form afterwards.
            If objResp.bStatus Then
                Dim objUpload As New MasterUpdates.clsScripMasterUpdate()
                With objUpload
                    .ConnectionString = g_sConnStr
                    .MdiForm = g_oMDIRiskPert
                    .ShowScripMasterImportForm()
                    AddHandler .FormClosed, AddressOf onScripmasterFormClosed
                    AddHandler .ErrorinUploading, AddressOf onScripErrorinUploading
                    AddHandler .UploadedSuccessfully, AddressOf onUploadedSuccessfully
                End With
            End If
            ' Hides the grid and disables the whole form while the scrip master form is in use;
            ' onScripmasterFormClosed reverses all three changes.
            Me.chkSelectAll.Visible = False
            Me.c1fgUploadData.Visible = False
            Me.Enabled = False
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnBhavCopyImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBhavCopyImport.Click
        Try
            GetDatatoUpload("BhavCopy")
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnMarginDataImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMarginDataImport.Click
        Try
            GetDatatoUpload("MarginFiles")
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnHoldingDataImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHoldingDataImport.Click
        Try
            GetDatatoUpload("HoldingData")
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnPositionFilesImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPositionFilesImport.Click
        Try
            GetDatatoUpload("PositionFiles")
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnSPANImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSPANImport.Click
        Try
            GetDatatoUpload("SPAN")
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnLedBalImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLedBalImport.Click
        Try
            GetDatatoUpload("LedgerFiles")
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnOtherDailyFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOtherDailyFiles.Click
        Try
            GetDatatoUpload("OtherDailyFiles")
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnMonthlyFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMonthlyFiles.Click
        Try
            GetDatatoUpload("OtherMonthlyFiles")
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnMyUploads_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMyUploads.Click
        Try
            GetDatatoUpload("MyUploads")
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub chkSelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelectAll.CheckedChanged
        Try
            ' Row 0 is the header, so the loop runs Count minus 2 times and writes rows 1 to Count
            ' minus 1. With 4 rows, i goes 0 to 2 and rows 1 to 3 are set.
            For i As Integer = 0 To c1fgUploadData.Rows.Count - 2
                Me.c1fgUploadData.Rows(i + 1)(cIMPORT) = chkSelectAll.Checked
            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub c1fgUploadData_CellButtonClick(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles c1fgUploadData.CellButtonClick
        Try
            Dim openFD As New System.Windows.Forms.OpenFileDialog()

            ' Only the file name column carries a button (ComboList "..." in SetUpGrid), so clicks
            ' on other columns do nothing.
            If (e.Col = cFILENAME) Then
                Dim objBODProcess As clsBODProcess = c1fgUploadData.Rows(e.Row).UserData
                ' The dialog opens in the row's stored folder, and its filter is the row's stored
                ' extension list.
                openFD.InitialDirectory = objBODProcess.sFolder
                openFD.Filter = objBODProcess.sExtensions

                If (openFD.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                    ' The chosen path goes into the row's settings object, which recomputes its
                    ' paths. The short path is shown in the cell, and the row is ticked so the new
                    ' file is imported.
                    objBODProcess.Update(openFD.FileName)
                    Me.c1fgUploadData(e.Row, e.Col) = objBODProcess.sShortPath
                    Me.c1fgUploadData.Rows(e.Row).UserData = objBODProcess
                    Me.c1fgUploadData(e.Row, cIMPORT) = True
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
#End Region

#Region "Grid Settings"
    Private Sub SetUpGrid()
        Try

            Dim objclsColumnSetting As New clsGridSetting(cNOOFCOLS)
            Dim oHeaderStyle As clsGridSetting.GeneralSetting

            Dim MyfontBold = New Font("Tahoma", 8.25, FontStyle.Bold, GraphicsUnit.Point)
            'RHT20140310 Configure Flex as GTN
            oHeaderStyle.Header.BackColor = Color.FromArgb(255, 0, 100, 222)
            oHeaderStyle.Header.ForeColor = Color.White
            oHeaderStyle.Header.Border.Color = Color.FromArgb(50, 255, 255, 255)
            oHeaderStyle.Header.Font = MyfontBold
            ' Takes the content border width as it stands at this point, before the content width
            ' is assigned two lines below, so reordering these lines changes the header border
            ' width.
            oHeaderStyle.Header.Border.Width = oHeaderStyle.Content.Border.Width
            oHeaderStyle.Content.BackColor = Color.White
            oHeaderStyle.Content.ForeColor = Color.Black
            oHeaderStyle.Content.Border.Width = 1
            oHeaderStyle.Content.Border.Color = Color.FromArgb(50, Color.Gray.R, Color.Gray.G, Color.Gray.B)


            oHeaderStyle.bAllowColResizing = True
            oHeaderStyle.bAllowRowResizing = True
            oHeaderStyle.bColLine = True
            oHeaderStyle.bRowLine = True
            objclsColumnSetting.GenSetting = oHeaderStyle


            ' One row of settings per grid column. Slot 0 is the caption, 1 the data type, 3 the
            ' width and 5 the column index; the other slots are passed through to clsGridSetting
            ' as given.
            Dim strColDetails(,) As Object = New Object(cNOOFCOLS - 1, 5) {}

            strColDetails(cIMPORT, 0) = ""
            strColDetails(cIMPORT, 1) = clsGridSetting.MyType.Boolean
            strColDetails(cIMPORT, 2) = ""
            strColDetails(cIMPORT, 3) = 20
            strColDetails(cIMPORT, 4) = True
            strColDetails(cIMPORT, 5) = cIMPORT

            strColDetails(cFILETYPE, 0) = "File Type"
            strColDetails(cFILETYPE, 1) = clsGridSetting.MyType.String
            strColDetails(cFILETYPE, 2) = ""
            strColDetails(cFILETYPE, 3) = 150
            strColDetails(cFILETYPE, 4) = True
            strColDetails(cFILETYPE, 5) = cFILETYPE

            strColDetails(cFILENAME, 0) = "File Name"
            strColDetails(cFILENAME, 1) = clsGridSetting.MyType.String
            strColDetails(cFILENAME, 2) = ""
            strColDetails(cFILENAME, 3) = 285
            strColDetails(cFILENAME, 4) = True
            strColDetails(cFILENAME, 5) = cFILENAME

            strColDetails(cEXTENSION, 0) = "Extensions"
            strColDetails(cEXTENSION, 1) = clsGridSetting.MyType.String
            strColDetails(cEXTENSION, 2) = ""
            strColDetails(cEXTENSION, 3) = 285
            ' Only the Extensions column has False in this slot; the other three columns have
            ' True.
            strColDetails(cEXTENSION, 4) = False
            strColDetails(cEXTENSION, 5) = cEXTENSION

            objclsColumnSetting.SetColDetails(strColDetails)                                                         '------ Setting The Columns Properties
            Call objclsColumnSetting.SetupHeader(c1fgUploadData)                                                     '------ Setting The Header In Grid
            Call objclsColumnSetting.SetUpGrid(c1fgUploadData)

            ' With no fixed columns, the tick box column stays an editable data column rather than
            ' a row header.
            Me.c1fgUploadData.Cols.Fixed = 0
            ' An ellipsis ComboList makes the file name cells show a button that raises
            ' CellButtonClick instead of opening a drop-down.
            c1fgUploadData.Cols(cFILENAME).ComboList = "..."
            Me.c1fgUploadData.ShowButtons = C1.Win.C1FlexGrid.ShowButtonsEnum.Always

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
#End Region

#Region "ImportFile"
    ''' <summary>
    ''' Loads the file definitions for one group for the current user and rebuilds the grid from
    ''' them. Each row gets a clsBODProcess holding the table, separator, header and footer flags,
    ''' segment, pre and post procedure names and target database that DoUploadProcess later reads
    ''' from UserData.
    ''' </summary>
    Private Sub GetDatatoUpload(ByVal sGroupName As String)
        Try
            Me.lblStatus.Text = ""
            Me.lblUploadType.Text = sGroupName.Trim

            Dim objADO As New ClassLibrary.clsADO

            ' The stored procedure is filtered by the login id and the group name passed by the
            ' button, for example "SPAN" or "LedgerFiles".
            objADO.BuildNewSQLCommand("Proc_GetBODProcessData")
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", gblVar.UserID.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@GroupName", sGroupName.Trim, ParameterDirection.Input)

            Dim oDt As DataTable = objADO.GetDataTableFromSP(g_sConnStr)

            '[ 0 ][ 1 ]                 [ 2 ]   '       [ 3 ]
            'SrNo, FileType             FileName ,Extensions

            If oDt IsNot Nothing AndAlso oDt.Rows.Count > 0 Then
                ' One extra row for the header; for 5 result rows the grid gets 6 rows, with data
                ' in rows 1 to 5. Every row starts ticked.
                c1fgUploadData.Rows.Count = oDt.Rows.Count + 1
                For i As Integer = 0 To oDt.Rows.Count - 1
                    c1fgUploadData.Rows(i + 1)(cIMPORT) = True
                    c1fgUploadData.Rows(i + 1)(cFILETYPE) = CType(oDt.Rows(i)("FileType"), String).Trim
                    c1fgUploadData.Rows(i + 1)(cEXTENSION) = CType(oDt.Rows(i)("Extensions"), String).Trim

                    Dim objBODProcess As New clsBODProcess()
                    ' Update derives the full path, short path, folder and file name from the
                    ' stored file name; the cell shows only the short path.
                    objBODProcess.Update(CType(oDt.Rows(i)("FileName"), String).Trim)
                    c1fgUploadData.Rows(i + 1)(cFILENAME) = objBODProcess.sShortPath.Trim
                    ' The table name is upper-cased here, which the upload loop relies on when it
                    ' compares it with "EXPOSUREMARGIN", "NCDEXMARGIN" and "PS03".
                    objBODProcess.sTableName = CStr(oDt.Rows(i)("TableName")).Trim().ToUpper()
                    objBODProcess.sDescription = CStr(oDt.Rows(i)("Description")).Trim()
                    ' A DBNull in any of these columns makes the conversion throw. The Catch then
                    ' logs it and shows the failure message, and rows already filled stay in the
                    ' grid.
                    objBODProcess.bIgnoreFirstLine = CBool(oDt.Rows(i)("IgnoreFirstLine"))
                    objBODProcess.sFileType = CStr(oDt.Rows(i)("FileType")).Trim()
                    objBODProcess.sSeparator = CStr(oDt.Rows(i)("Separator"))
                    objBODProcess.iSegment = CInt(oDt.Rows(i)("Segment"))
                    objBODProcess.sPreSPName = CStr(oDt.Rows(i)("PreSP")).Trim()
                    objBODProcess.sPostSPName = CStr(oDt.Rows(i)("PostSP")).Trim()
                    objBODProcess.bIgnoreFooter = CBool(oDt.Rows(i)("IgnoreFooter"))
                    objBODProcess.sFields = CStr(oDt.Rows(i)("Fields")).Trim()
                    objBODProcess.sExtensions = CStr(oDt.Rows(i)("Extensions")).Trim()
                    objBODProcess.sGroupName = CStr(oDt.Rows(i)("GroupName")).Trim()
                    objBODProcess.sDBName = CStr(oDt.Rows(i)("DBName")).Trim()
                    c1fgUploadData.Rows(i + 1).UserData = objBODProcess

                    ' Re-sizes all columns after every row, so the widths fit the longest text
                    ' loaded so far.
                    c1fgUploadData.AutoSizeCols(0, c1fgUploadData.Cols.Count - 1, 3)
                Next
                chkSelectAll.Checked = True
            Else
                ' With no rows returned, the grid keeps whatever the previous group loaded; only
                ' the message is shown.
                MsgBox("Unable to process for " & sGroupName.Trim & "")
            End If

        Catch ex As Exception
            ErrorLog(ex)
            MsgBox("Failed to process for " & sGroupName.Trim & "")
        End Try
    End Sub

    ''' <summary>
    ''' Processes ticked rows top to bottom. Problems that skip a row (no file chosen, missing file,
    ''' wrong extension) are collected into one message shown at the end. A failed table load shows
    ''' its error and stops the loop, so later ticked rows are not tried. An exception anywhere also
    ''' ends the loop through the outer Catch.
    ''' </summary>
    Private Sub DoUploadProcess()         '''Added StoredProcedure for Updation changes
        Try
            Dim sMsg As String = ""
            For i As Integer = 1 To c1fgUploadData.Rows.Count - 1
                If CType(c1fgUploadData.Rows(i)(cIMPORT), Boolean) = True Then
                    Dim objBODProcess As clsBODProcess = c1fgUploadData.Rows(i).UserData                               'Getting the value from cs
                    If Not IsNothing(c1fgUploadData.Rows(i)(cFILENAME)) Then
                        ' A row whose pre stored procedure fails is skipped without adding to the
                        ' message.
                        If (DoPreSPProcess(objBODProcess)) Then
                            Dim bFileExists As Boolean = File.Exists(objBODProcess.sFullPath)
                            ' The pre stored procedure has already run before this existence
                            ' check, so a missing file still gets that step, for example a table
                            ' truncation.
                            If bFileExists Then                                                                     'If file exists then only proceed for Insert DB
                                ' Validating file name
                                If Not ValidateFilename(objBODProcess.sFileName, objBODProcess.sTableName.ToUpper, objBODProcess.sFileType) Then GoTo NextRecord
                                Dim sFileName As String = CType(c1fgUploadData.Rows(i)(cFILENAME), String).Trim           'local file name variable
                                Dim arrFileName() As String = sFileName.Split(".")
                                ' Each "|" piece is compared after dropping its first two
                                ' characters, so "*.csv" compares as "csv" and "*.*" as "*". A
                                ' piece shorter than two characters makes Substring throw, which
                                ' ends the whole run through the outer Catch.
                                Dim sExtns() As String = objBODProcess.sExtensions.Split("|")                       'RHT20130930
                                Dim bExtensionExists As Boolean = False
                                Dim sSec As String = ""

                                ' The loop ends on the first piece that qualifies: a wildcard
                                ' piece, or any file name containing a dot, marks the extension as
                                ' accepted. sSec keeps the extension only when it equals that
                                ' piece; "data.csv" against "*.csv" gives sSec "csv", and
                                ' otherwise sSec stays "".
                                For ext As Integer = 0 To sExtns.GetUpperBound(0)
                                    If sExtns(ext).Substring(2, sExtns(ext).Length - 2) = "*" Then                  ' CHK20120104
                                        bExtensionExists = True
                                        Exit For
                                    ElseIf arrFileName.Length > 1 Then                                              'RHT20130918
                                        If arrFileName(arrFileName.GetUpperBound(0)).ToString.Trim = sExtns(ext).Substring(2, sExtns(ext).Length - 2) Then
                                            sSec = arrFileName(arrFileName.GetUpperBound(0)).ToString.Trim
                                        End If
                                        bExtensionExists = True
                                        Exit For
                                    End If
                                Next

                                ' Scrip master and SPAN rows go to their own routines without the
                                ' extension result; every other group loads through clsUploadFile.
                                Select Case objBODProcess.sGroupName.Trim.ToUpper()
                                    Case "SCRIPMASTER"
                                        ' Narrowing to Short throws OverflowException for a
                                        ' segment outside the Short range, which ends the run
                                        ' through the outer Catch.
                                        objBODProcess.iSegment = CShort(objBODProcess.iSegment)
                                        UploadScripMasters(objBODProcess)

                                    Case "SPAN"
                                        objBODProcess.iSegment = CShort(objBODProcess.iSegment)
                                        UploadSPANData(objBODProcess)

                                    Case Else
                                        If bExtensionExists Then                                                    'Returns 0 if the extension is in Wrong Format  
                                            'Generate a clsUploadfile object for each file imported
                                            objUploadFile = New clsUploadFile("*", objBODProcess.sTableName, objBODProcess.sDescription, objBODProcess.sFullPath, _
                                                                               g_sConnStr, CType(objBODProcess.iSegment, ExchSegment), objBODProcess.sSeparator, objBODProcess.bIgnoreFirstLine, _
                                                                               objBODProcess.bIgnoreFooter, objBODProcess.sDBName, CType(0, Short)) '0 Stands For Date Passing 
                                            ' Each file writes a "Started" entry before loading,
                                            ' then "Success" or "Failed". Files with a follow-up
                                            ' step below can write a second entry after the first
                                            ' "Success".
                                            UTIL.mdlCommon.CreateUploadLog(objBODProcess.sFileName, objBODProcess.sFileGroup, g_sConnStr, "Started")
                                            ' sSec is passed as the file's extension, or "" when
                                            ' it did not match the extension list.
                                            If (objUploadFile.FileToTableNew(sSec.Trim, objBODProcess.sDescription)) Then           'Bool To Check The File Is Uploaded Or Not
                                                lblStatus.Text = objBODProcess.sDescription & " - Uploaded successfully"   'Get The Status Message To Screen

                                                lblStatus.Refresh()
                                                ' Lets the label repaint and the form process
                                                ' messages between files, since the loop runs on the
                                                ' UI thread.
                                                Application.DoEvents()
                                                ' Unticking the row means pressing Import again does
                                                ' not reload this file.
                                                c1fgUploadData.Rows(i)(cIMPORT) = False
                                                ' check for file already exists at reqd location in case too move it to topmost folder for all uploades backup and remove 
                                                MoveFile(objBODProcess)
                                                UTIL.mdlCommon.CreateUploadLog(objBODProcess.sFileName, objBODProcess.sFileGroup, g_sConnStr, "Success")

                                                ' These follow-up steps run only after a successful
                                                ' load and after the file has been moved. A failure
                                                ' here logs "Failed" beside the earlier "Success"
                                                ' for the same file.
                                                If objBODProcess.sTableName.Trim.ToUpper = "EXPOSUREMARGIN" Then
                                                    lblStatus.Text = objBODProcess.sDescription & " - Updating Expoure Margin"
                                                    lblStatus.Refresh()

                                                    If SpanFile.UpdateExposureMargin() Then
                                                        lblStatus.Text = objBODProcess.sDescription & " - Uploaded successfully"
                                                        UTIL.mdlCommon.CreateUploadLog(objBODProcess.sFileName, objBODProcess.sFileGroup, g_sConnStr, "Success")
                                                    Else
                                                        lblStatus.Text = objBODProcess.sDescription & " - Failed to read Exp Mgn to memory"
                                                        UTIL.mdlCommon.CreateUploadLog(objBODProcess.sFileName, objBODProcess.sFileGroup, g_sConnStr, "Failed")
                                                    End If

                                                ElseIf objBODProcess.sTableName.Trim.ToUpper = "NCDEXMARGIN" Then
                                                    lblStatus.Text = objBODProcess.sDescription & " - Updating Expoure Margin"
                                                    lblStatus.Refresh()
                                                    If SpanFile.UpdateExposureMarginNCDEX() Then
                                                        lblStatus.Text = objBODProcess.sDescription & " - Uploaded successfully"
                                                        UTIL.mdlCommon.CreateUploadLog(objBODProcess.sFileName, objBODProcess.sFileGroup, g_sConnStr, "Success")
                                                    Else
                                                        lblStatus.Text = objBODProcess.sDescription & " - Failed to read Exp Mgn to memory"
                                                        UTIL.mdlCommon.CreateUploadLog(objBODProcess.sFileName, objBODProcess.sFileGroup, g_sConnStr, "Failed")
                                                    End If

                                                ElseIf objBODProcess.sTableName.Contains("PS03") Then
                                                    lblStatus.Text = objBODProcess.sDescription & " - Calculating Initial Margin (SPAN & Exp)..."
                                                    lblStatus.Refresh()
                                                    If SpanFile.UpdateAllPS03SPANExp(objBODProcess.sTableName.Trim, CType(objBODProcess.iSegment, ExchSegment)) Then
                                                        lblStatus.Text = objBODProcess.sDescription & " - Uploaded successfully"
                                                        UTIL.mdlCommon.CreateUploadLog(objBODProcess.sFileName, objBODProcess.sFileGroup, g_sConnStr, "Success")
                                                    Else
                                                        lblStatus.Text = objBODProcess.sDescription & " - SPAN Calculation Not Done. Please Upload SPAN File"
                                                        UTIL.mdlCommon.CreateUploadLog(objBODProcess.sFileName, objBODProcess.sFileGroup, g_sConnStr, "Failed")
                                                    End If
                                                    lblStatus.Refresh()
                                                End If
                                                lblStatus.Refresh()

                                            Else
                                                ' In Visual Basic a Nothing string compares equal to
                                                ' "", so a Nothing ErrMsg takes the Else branch and
                                                ' only the status label is set.
                                                If objUploadFile.ErrMsg <> "" AndAlso Not IsNothing(objUploadFile.ErrMsg) Then 'RHT20131104
                                                    MsgBox(objUploadFile.ErrMsg)
                                                Else
                                                    lblStatus.Text = "Error Occurred For  " & objBODProcess.sFileGroup.Trim & "  Upload"
                                                End If
                                                UTIL.mdlCommon.CreateUploadLog(objBODProcess.sFileName, objBODProcess.sFileGroup, g_sConnStr, "Failed")
                                                ' Leaves the row loop at the first failed load;
                                                ' messages already collected are still shown below.
                                                Exit For
                                            End If
                                            lblStatus.Refresh()
                                        Else
                                            sMsg = sMsg & "Incorrect Extension For " & CType(c1fgUploadData.Rows(i)(cFILETYPE), String).Trim & vbNewLine
                                        End If
                                End Select
                            Else
                                'Adding The Multiple Files 
                                sMsg = sMsg & "File Does Not Exists: " & CType(c1fgUploadData.Rows(i)(cFILETYPE), String).Trim & vbNewLine
                            End If
                        End If
                    Else
                        sMsg = sMsg & "Please Select File For " & CType(c1fgUploadData.Rows(i)(cFILETYPE), String).Trim & vbNewLine
                    End If
                End If
' Target of the GoTo for rows whose file name fails validation.
NextRecord:
            Next 'Till End Of File, For File Existance
            If sMsg <> "" AndAlso Not IsNothing(sMsg) Then
                MsgBox(sMsg.Trim)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Moves a loaded file out of the upload folder, but only for files whose short path starts
    ''' with "\Data Upload"; files picked from elsewhere are left in place. Errors are only logged,
    ''' and the upload has already been recorded as a success.
    ''' </summary>
    Private Sub MoveFile(ByRef objBODProcess As clsBODProcess)
        Try
            Dim sNewFile As String
            Dim sFolderPath As String
            If objBODProcess.sShortPath.StartsWith("\Data Upload") Then
                sFolderPath = objBODProcess.sFolder
                ' Starting the reverse search one character before the end skips a trailing
                ' backslash. A folder such as "C:\App\Data Upload\Span\" therefore becomes
                ' "C:\App\Data Upload\" followed by today's date in dd-MMM-yy form and a
                ' backslash.
                sFolderPath = sFolderPath.Substring(0, InStrRev(sFolderPath, "\", sFolderPath.Length - 1)) & _
                 Now.ToString("dd-MMM-yy") & "\"
                If Not Directory.Exists(sFolderPath) Then
                    Directory.CreateDirectory(sFolderPath)
                End If
                sNewFile = sFolderPath & objBODProcess.sFileName
                ' Copy with overwrite then delete: a file of the same name already in the dated
                ' folder is replaced. If the copy fails, the delete is never reached and the
                ' source stays.
                File.Copy(objBODProcess.sFullPath, sNewFile, True)
                File.Delete(objBODProcess.sFullPath)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Maps the row's segment to an exchange code, an exchange type, a default file name and a log
    ''' group name. It then has clsMasterUpdates load the master, logging "Success" or "Failed"
    ''' under that group.
    ''' </summary>
    Private Sub UploadScripMasters(ByRef objBODProcess As clsBODProcess)
        Try
            Me.Cursor = Cursors.WaitCursor

            ''''''''''''Masters Working ''''''''''''''''''''
            Select Case objBODProcess.iSegment
                Case DBSegment.BSECash
                    ' Within this segment the file type text picks between two master files; any
                    ' type other than "BSE Cash Master" takes the second one.
                    If objBODProcess.sFileType = "BSE Cash Master" Then
                        objBODProcess.sExch = "B"
                        objBODProcess.sExchType = "C"
                        objBODProcess.sFileName = "SCRIP.MAS"
                        objBODProcess.sFile = "NBCSCRIPMASTER"
                    Else
                        objBODProcess.sExch = "B"
                        objBODProcess.sExchType = "D"
                        objBODProcess.sFileName = "SCRIPDET.MAS"
                        objBODProcess.sFile = "NBCSCRIPMASTER"

                    End If


                Case DBSegment.NSECash
                    objBODProcess.sExch = "N"
                    objBODProcess.sExchType = "C"
                    objBODProcess.sFileName = "Security.txt"
                    objBODProcess.sFile = "NCSCRIPMASTER"

                Case DBSegment.NSEFUT
                    'Upload NSE Future Master
                    objBODProcess.sExch = "N"
                    objBODProcess.sExchType = "D"
                    objBODProcess.sFileName = "contract.txt"
                    objBODProcess.sFile = "NFOSCRIPMASTER"

                Case DBSegment.CDXCurrency
                    'Upload CDX Currency
                    objBODProcess.sExch = "N"
                    objBODProcess.sExchType = "UD"
                    objBODProcess.sFileName = "cd_contract.txt"
                    objBODProcess.sFile = "NCUSCRIPMASTER"

                Case DBSegment.MCXCurrency
                    'Upload MCX Currency
                    objBODProcess.sExch = "M"
                    objBODProcess.sExchType = "U"
                    objBODProcess.sFileName = "ContractMasterCU.csv"
                    objBODProcess.sFile = "MCXSCRIPMASTERCU"

                Case DBSegment.MCXCommodity
                    'Upload MCX Commodity
                    objBODProcess.sExch = "M"
                    objBODProcess.sExchType = "X"
                    objBODProcess.sFileName = "ContractMaster.csv"
                    objBODProcess.sFile = "MCXSCRIPMASTER"
                Case DBSegment.NCDEXCo
                    'Upload NCDEX Commodity
                    objBODProcess.sExch = "N"
                    objBODProcess.sExchType = "X"
                    objBODProcess.sFileName = "ncdex_contract.txt"
                    objBODProcess.sFile = "NCDEXSCRIPMASTER"
                Case DBSegment.ICEXCo
                    'Upload ICEX Commodity
                    objBODProcess.sExch = "I"
                    objBODProcess.sExchType = "M"
                    ' The last case builds its default file name from today's date in ddMMyyyy
                    ' form.
                    objBODProcess.sFileName = "Contract_Master_" & Date.Today.ToString("ddMMyyyy") & ".csv"
                    objBODProcess.sFile = "ICEXSCRIPMASTER"
                Case Else
                    ' An unmatched segment only shows this message; execution continues into the
                    ' update below with whatever exchange values the object already holds.
                    MsgBox("Invalid Option")

            End Select

            If IsNothing(objMasterUpdates) Then
                objMasterUpdates = New MasterUpdates.clsMasterUpdates
            End If

            With objMasterUpdates
                .ConnectionString = g_sConnStr
                .Exch = objBODProcess.sExch.Trim
                .ExchType = objBODProcess.sExchType.Trim
                .FileNamePath = objBODProcess.sFullPath.Trim
                ' With no chosen file, the default name under the application's Masters folder is
                ' used instead.
                If .FileNamePath = "" Then
                    .FileNamePath = System.Windows.Forms.Application.StartupPath & "\Masters\" & objBODProcess.sFileName.Trim & ""
                End If
                If .UpdateMaster() Then
                    UTIL.mdlCommon.CreateUploadLog(objBODProcess.sFullPath, objBODProcess.sFile, g_sConnStr, "Success")
                Else
                    UTIL.mdlCommon.CreateUploadLog(objBODProcess.sFullPath, objBODProcess.sFile, g_sConnStr, "Failed")
                End If
            End With

            ' The cursor is restored on both the normal and the exception path.
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            ErrorLog(ex)
            UTIL.mdlCommon.CreateUploadLog(objBODProcess.sFullPath, objBODProcess.sFile, g_sConnStr, "Failed")
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub UploadSPANData(ByVal objBODProcess As clsBODProcess)
        Try

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Function UpdateMaster() As FuncResponse
        Dim objresp As New FuncResponse
        Try

            Return objresp
        Catch ex As Exception
            ErrorLog(ex)
            Return objresp
        End Try
    End Function

    ''' <summary>
    ''' Returns True when at least one data row (rows 1 onward) is ticked. A cell that was never set
    ''' converts to False, so such rows count as unticked.
    ''' </summary>
    Private Function CheckSelection() As Boolean
        Dim bReturn As Boolean = False
        Try

            Dim sSelection As String = ""

            ' A grid with only a header row builds an empty string and returns False.
            If c1fgUploadData.Rows.Count > 0 Then

                For i As Integer = 1 To c1fgUploadData.Rows.Count - 1

                    Dim bStatus As Boolean = CType(c1fgUploadData.Rows(i)(cIMPORT), Boolean)

                    If bStatus Then
                        sSelection = sSelection & "1"
                    Else
                        sSelection = sSelection & "0"
                    End If

                Next

                If sSelection.Contains("1") Then
                    bReturn = True
                End If
            End If


        Catch ex As Exception
            ErrorLog(ex)
        End Try

        Return bReturn
    End Function
#End Region

#Region "Common Functions"
    ''' <summary>
    ''' Runs the row's pre stored procedure, if one is named, before the file is loaded. Only
    ''' "PROC_TRUNCATETEMPTABLE" receives the row's table name; any other procedure is called
    ''' without parameters. No procedure name returns True, and an exception returns False, which
    ''' makes the caller skip the row.
    ''' </summary>
    Private Function DoPreSPProcess(ByRef objBODProcess As clsBODProcess) As Boolean
        Try
            Dim objADO As New ClassLibrary.clsADO
            If objBODProcess.sPreSPName.Trim <> "" Then
                objADO.BuildNewSQLCommand(objBODProcess.sPreSPName)
                If objBODProcess.sPreSPName.Trim.ToUpper = "PROC_TRUNCATETEMPTABLE" Then
                    objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@TableName", objBODProcess.sTableName.Trim, ParameterDirection.Input)
                End If
                Return objADO.ExecuteStoredProcedure(g_sConnStr, Nothing)
            Else
                Return True
            End If


        Catch ex As Exception
            ErrorLog(ex)
            Return False
        End Try
    End Function
#End Region

#Region "Form Status Visible"
    ''' <summary>
    ''' Can be called from any thread. Off the UI thread it re-invokes itself through the delegate
    ''' and Invoke, so the label is only touched on the UI thread, and the calling thread waits
    ''' until it is done.
    ''' </summary>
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

    ''' <summary>
    ''' Undoes what btnScripMasterImport_Click changed: shows the grid and tick box again and
    ''' re-enables the form and the button.
    ''' </summary>
    Public Sub onScripmasterFormClosed()
        Try
            btnScripMasterImport.Enabled = True
            chkSelectAll.Visible = True
            c1fgUploadData.Visible = True
            Me.Enabled = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' After a successful scrip master load, tells the server status window, when it exists, to
    ''' refresh its scrip master status.
    ''' </summary>
    Public Sub onUploadedSuccessfully()
        Try
            btnScripMasterImport.Enabled = True
            If Not IsNothing(g_ofrmServerStatus) Then
                g_ofrmServerStatus.SRVStatus = frmServerStatus.UpdateSRVStatus.scripmaster
                g_ofrmServerStatus.ServerStatusUpdate()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub onScripErrorinUploading()
        Try
            ' Errors leave this form disabled until the scrip master form's closed event arrives;
            ' this handler only re-enables the button.
            btnScripMasterImport.Enabled = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
#End Region
End Class
