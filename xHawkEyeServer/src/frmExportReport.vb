' Windows form that lists the export reports the current user may run, lets the user choose output
' files, and exports each ticked report. On load the form is coloured, the four-column grid is
' built, and one row per report is filled from a stored procedure keyed by the user id. Each row's
' UserData holds a clsUploadData carrying the file path and the procedure to run. Export walks the
' ticked rows and, per row, runs its procedure, stores the path in the database and hands the
' result to GenCSVFile. The shared counter cnt records failures.
Imports C1.Win.C1FlexGrid
Imports ClassLibrary
Imports xHawkEyeServer.mdlCommon.gblVar
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports xHawkEyeServer.GridSettings
Imports UTIL
Public Class frmExportReport
    ''' <summary>
    ''' Column positions in cfgImport. Because Cols.Fixed is set to 0, index 0 is the check box
    ''' column, and grid row 0 is the header.
    ''' </summary>
    Const cIMPORT As Int32 = 0
    Const cFILETYPE As Int32 = 1
    Const cFILENAME As Int32 = 2
    Const cSPNAME As Int32 = 3
    Const cNOOFCOLS As Int32 = 4
    ''' <summary>
    ''' Number of reports that failed in the current export run. btnExport_Click resets it, and the
    ''' per-report ExportData catch increments it.
    ''' </summary>
    Private cnt As Integer = 0

    Private Sub frmExportReport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            Call ColorForm(Me)
            Call SetUpGrid()
            Call PopulateGridNew()
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Try
            btnExport.Enabled = False
            btnClose.Enabled = False

            Me.Cursor = Cursors.WaitCursor
            cnt = 0
            Call ExportData()
            ' cnt is still 0 only if no report reached its catch block. Each failure has already
            ' shown its own error message, so the success message is skipped.
            If cnt = 0 Then
                MsgBox("File Exported Successfully")

            End If
            Me.Cursor = Cursors.Default
            btnClose.Enabled = True
            btnExport.Enabled = True

        Catch ex As Exception
            Call ErrorLog(ex)

        End Try
    End Sub


    Private Sub cfgImport_CellButtonClick(ByVal sender As Object, ByVal e As RowColEventArgs) Handles cfgImport.CellButtonClick
        Try

            Dim objSFD As New SaveFileDialog
            ' Only the File Name column gets the "..." button in SetUpGrid. Cancelling the dialog
            ' leaves the row unchanged.
            If e.Col = 2 Then
                Dim objCFL As clsUploadData = cfgImport.Rows(e.Row).UserData

                objSFD.InitialDirectory = objCFL.Folder
                objSFD.Filter = objCFL.Filter
                If objSFD.ShowDialog() <> DialogResult.OK Then Exit Sub
                ' Updating clsUploadData refreshes ShortPath for display. Ticking the row means a
                ' newly chosen file is always included in the next export.
                objCFL.Update(objSFD.FileName)
                cfgImport(e.Row, e.Col) = objCFL.ShortPath
                cfgImport.Rows(e.Row).UserData = objCFL
                cfgImport(e.Row, cIMPORT) = True

            End If

        Catch ex As Exception
            Call ErrorLog(ex)

        End Try
    End Sub

    Private Sub frmFileImport_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try


        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub
    Private Sub SetUpGrid()
        Try
            ' The 4 passed here matches the four rows of ColSettings (0 to 3). Each row describes
            ' one grid column: header text first, type second, width fourth and column position
            ' last.
            Dim obj As New clsGridSetting(4)
            Dim sGeneral As clsGridSetting.GeneralSetting
            Dim fntHead As New Font("Tahoma", 8.25, FontStyle.Bold, GraphicsUnit.Point)
            sGeneral.Header.BackColor = System.Drawing.Color.FromArgb(255, 0, 100, 222)
            sGeneral.Header.ForeColor = Color.White
            sGeneral.Header.Border.Color = System.Drawing.Color.FromArgb(50, 255, 255, 255)
            sGeneral.Header.Font = fntHead

            sGeneral.Content.BackColor = Color.White
            sGeneral.Content.ForeColor = Color.Black
            sGeneral.Content.Border.Width = 1
            sGeneral.Header.Border.Width = sGeneral.Content.Border.Width
            sGeneral.Content.Border.Color = Color.FromArgb(50, Color.Gray.R, Color.Gray.G, Color.Gray.B)
            sGeneral.bAllowColResizing = True
            sGeneral.bAllowRowResizing = True
            sGeneral.bColLine = True
            sGeneral.bRowLine = True
            obj.GenSetting = sGeneral

            Dim ColSettings(3, 5) As Object

            ColSettings(0, 0) = ""
            ColSettings(0, 1) = clsGridSetting.MyType.Boolean
            ColSettings(0, 2) = ""
            ColSettings(0, 3) = 20
            ColSettings(0, 4) = True
            ColSettings(0, 5) = 0

            ColSettings(1, 0) = "Report Name"
            ColSettings(1, 1) = clsGridSetting.MyType.String
            ColSettings(1, 2) = ""
            ColSettings(1, 3) = 185
            ColSettings(1, 4) = True
            ColSettings(1, 5) = 1


            ColSettings(2, 0) = "File Name"
            ColSettings(2, 1) = clsGridSetting.MyType.String
            ColSettings(2, 2) = ""
            ColSettings(2, 3) = 285
            ColSettings(2, 4) = True
            ColSettings(2, 5) = 2

            ColSettings(3, 0) = "Extensions"
            ColSettings(3, 1) = clsGridSetting.MyType.String
            ColSettings(3, 2) = ""
            ColSettings(3, 3) = 285
            ColSettings(3, 4) = False
            ColSettings(3, 5) = 3

            obj.SetColDetails(ColSettings)

            obj.SetupHeader(cfgImport)
            obj.SetUpGrid(cfgImport)
            ' With no fixed columns, column 0 is the ordinary check box column that cIMPORT points
            ' to.
            cfgImport.Cols.Fixed = 0
            ' An ellipsis ComboList, shown on every row by AlwaysCombo, gives column 2 a button
            ' whose clicks reach cfgImport_CellButtonClick.
            cfgImport.Cols(2).ComboList = "..."
            cfgImport.ShowButtons = ShowButtonsEnum.AlwaysCombo


        Catch ex As Exception
            Call ErrorLog(ex)
        End Try

    End Sub


    Private Sub PopulateGridNew()
        Try

            Dim obj As New clsADO
            Dim dt As DataTable
            obj.BuildNewSQLCommand("Proc_GETExportReportRights")
            obj.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", gblVar.UserID, ParameterDirection.Input)
            dt = obj.GetDataTableFromSP(g_sConnStr)
            If Not dt Is Nothing Then
                ' One extra row keeps header row 0, so table row i maps to grid row i + 1. New
                ' rows take chkAll's current state.
                cfgImport.Rows.Count = dt.Rows.Count + 1
                For i As Int32 = 0 To dt.Rows.Count - 1
                    cfgImport.Rows(i + 1)(cIMPORT) = chkAll.Checked
                    cfgImport.Rows(i + 1)(cFILETYPE) = CStr(dt.Rows(i)("ReportName")).Trim
                    Dim objCFL As New clsUploadData
                    ' The PostSP column is optional in the procedure's result. When it is absent,
                    ' the row's procedure name is empty.
                    If Not dt.Columns.IndexOf("PostSP") = -1 Then
                        objCFL.PostSP = CStr(dt.Rows(i)("PostSP")).Trim
                    Else
                        objCFL.PostSP = ""
                    End If

                    objCFL.Update(CStr(dt.Rows(i)("FileName")).Trim)
                    cfgImport.Rows(i + 1)(cFILENAME) = objCFL.ShortPath
                    cfgImport.Rows(i + 1).UserData = objCFL
                Next

            End If
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try


    End Sub
    Private Sub ExportData()
        Try

            Dim sMsg As String = ""
            Dim bRetunStatus As Boolean = False

            ' Starts at 1 to skip the header row.
            For i As Int32 = 1 To cfgImport.Rows.Count - 1

                If cfgImport.Rows(i)(cIMPORT) Then
                    ' A row with no file name value is skipped even when it is ticked.
                    If Not IsNothing(cfgImport.Rows(i)(cFILENAME)) Then
                        Dim objCFL As clsUploadData = cfgImport.Rows(i).UserData
                        Dim sFilePath As String = objCFL.ShortPath
                        Dim sSPName As String = objCFL.PostSP
                        ' The row's PostSP is the procedure that produces the data. The full
                        ' FileName is where the file is written, and ShortPath is the value stored
                        ' in the database.
                        Call ExportData(sSPName, objCFL.FileName, sFilePath)

                    End If
                End If
            Next
            If Not (sMsg = "" OrElse IsNothing(sMsg) = True) Then
                MsgBox(sMsg.Trim)
            End If

            If bRetunStatus Then
                MsgBox(lblStatus.Text.Trim)
            End If

        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Runs the procedure without parameters, then records the path against the DataExportDetails
    ''' row whose DisplayProcName equals the procedure name, and only then writes the file. A
    ''' failure in GenCSVFile therefore still leaves the new path stored.
    ''' </summary>
    Private Sub ExportData(ByVal sSPName As String, ByVal sFileName As String, ByVal sFilePath As String)
        Try
            Dim dt As DataTable
            Dim obj As New clsADO

            obj.BuildNewSQLCommand(sSPName)

            dt = obj.GetDataTableFromSP(g_sConnStr)

            ' Single quotes are doubled so each value stays inside its SQL literal. For example, a
            ' path such as C:\a'b becomes C:\a''b.
            obj.ExecuteNonQuery("Update DataExportDetails set FileName='" + Replace(sFilePath, "'", "''") + "' where DisplayProcName='" + Replace(sSPName, "'", "''") + "'", g_sConnStr)
            Call GenCSVFile(dt, (sFileName), True, False)

        Catch ex As Exception
            ' Catching here rather than in the caller lets the loop in ExportData() go on to the
            ' next ticked report after a failure.
            Call ErrorLog(ex)
            MsgBox("Error in Exporting File")
            cnt += 1

        End Try
    End Sub
    Private Sub chkAll_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkAll.CheckedChanged
        Try

            Dim i As Int32

            ' i runs from 0 to Count - 2 and writes row i + 1, so only the data rows change and
            ' the header is left alone. With three data rows, Count is 4, so i runs 0 to 2 and
            ' rows 1 to 3 are set.
            For i = 0 To cfgImport.Rows.Count - 2
                cfgImport.Rows(i + 1)(cIMPORT) = chkAll.Checked
            Next


        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub

   
End Class
