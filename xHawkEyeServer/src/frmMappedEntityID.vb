' Lets a user pick a login and shows, in a read-only grid, the rows that a configured stored
' procedure returns for it. On load, the list is filled from LOGINMASTER, with each login's Sno
' and LoginId paired in one item. Show reads the first DISPLAYDATA row with isActive = 2 to get
' the procedure name and runs that procedure with the chosen login text as @LoginID. It then
' rebuilds the grid's columns from the result's columns and copies the result's rows beneath the
' header row. Closing the form re-enables its menu entry on the main window.
Imports System
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports ClassLibrary
Imports System.Data
Imports System.Math
Imports C1.Win.C1FlexGrid

Public Class frmMappedEntityID


    ''' <summary>
    ''' Holds one set of display settings; in this form only DisplayTitle and DisplayProcName are
    ''' assigned, and both are set by Show.
    ''' </summary>
    Private Structure StMappedEntityID
        Dim Srno As Integer
        Dim DisplayName As String
        Dim DisplayTitle As String
        Dim DisplayProcName As String
        Dim LoginID As String
    End Structure

    ''' <summary>
    ''' Kept at form level, so each Show click overwrites the values read on the previous click.
    ''' </summary>
    Dim l_DisplayData As New StMappedEntityID

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub frmMappedEntityID_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' Character 27 is Escape, so pressing Escape closes the form just as the Close button
        ' does.
        If e.KeyChar = Chr(27) Then Me.Close()
    End Sub

    Private Sub frmMappedEntityID_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            ' Turns the report's menu item back on; a failure here is logged and does not stop the
            ' close.
            g_oMDIRiskPert.mnuRep_MappedEntityID.Enabled = True
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmMappedEntityID_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim l_ADO As New clsADO
            ' Logins whose UserRight is 1, 4 or 7 are left out of the list.
            Dim l_sSQL As String = "SELECT * FROM LOGINMASTER WTIH(NOLOCK) WHERE UserRight NOT IN(1,4,7) "
            Dim l_dt As New DataTable
            l_dt = l_ADO.GetDataTable(l_sSQL, g_sConnStr)
            If Not IsNothing(l_dt) Then
                For l_int As Integer = 0 To l_dt.Rows.Count - 1
                    ' Each item keeps Sno as its value and LoginId as its description; Show later
                    ' reads the description.
                    Me.cmbSelect.Items.Add(New clsValDescPair(l_dt.Rows(l_int)("Sno").ToString, l_dt.Rows(l_int)("LoginId").ToString))
                Next
            End If
            l_ADO = Nothing
            ' Suggestions are drawn from the list's own items.
            Me.cmbSelect.AutoCompleteMode = Windows.Forms.AutoCompleteMode.Suggest
            Me.cmbSelect.AutoCompleteSource = Windows.Forms.AutoCompleteSource.ListItems
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Columns must be built before the fill, because the fill writes cells by column index into
    ''' the columns created here.
    ''' </summary>
    Private Sub FillDatafromTable(ByVal dt2Fill As DataTable)
        Try
            'fetch the grid and fill its header
            Call CreateGridFromTable(dt2Fill)
            'fill the content of grid in tehe table
            Call FillGridfromTable(dt2Fill)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub CreateGridFromTable(ByVal dt2Fill As DataTable)
        Try
            With c1fgMappedEntityID
                .Cols.Count = dt2Fill.Columns.Count
                ' Leaves only row 0, the header row that shows the captions, and drops any earlier
                ' data rows.
                .Rows.Count = 1
                .DrawMode = DrawModeEnum.OwnerDraw
                For l_int As Integer = 0 To dt2Fill.Columns.Count - 1
                    .Cols(l_int).Name = dt2Fill.Columns(l_int).ColumnName
                    .Cols(l_int).Caption = dt2Fill.Columns(l_int).ColumnName
                Next
            End With
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
    Private Sub FillGridfromTable(ByVal dt2Fill As DataTable)
        Try
            If Not dt2Fill Is Nothing Then
                With c1fgMappedEntityID
                    If Not dt2Fill Is Nothing Then
                        ' Redraw is off while the cells are copied, so the grid is painted once at
                        ' the end instead of after each cell.
                        .Redraw = False
                        ' Makes one grid row per data row plus the header; for example, 3 result
                        ' rows give 4 grid rows, and table row 0 lands in grid row 1.
                        .Rows.Count = dt2Fill.Rows.Count + 1
                        For l_int As Integer = 0 To dt2Fill.Rows.Count - 1
                            For innerCount As Integer = 0 To dt2Fill.Columns.Count - 1
                                .Rows(l_int + 1).Item(innerCount) = dt2Fill.Rows(l_int).Item(innerCount)
                            Next
                        Next
                        .Redraw = True
                        ' Sizes every column, from the first to the last, to its content with an
                        ' extra space of 8.
                        .AutoSizeCols(0, c1fgMappedEntityID.Cols.Count - 1, 8)
                    End If
                End With
            End If
            ' Runs even when no table was passed, so the grid stays read-only either way.
            c1fgMappedEntityID.AllowEditing = False
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShow.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim dt As New DataTable
            ' Clears earlier results first, so a failed lookup leaves an empty grid under the
            ' previous headers.
            c1fgMappedEntityID.Rows.Count = 1
            Dim l_ADO As New clsADO
            Dim dtMapped As New DataTable
            Dim l_StrLoginID As String = ""
            ' Show sends the login text shown in the list, not the Sno value. If nothing is picked
            ' from the list, this line throws; the catch resets the cursor and logs the error.
            l_StrLoginID = CType(Me.cmbSelect.SelectedItem, clsValDescPair).Description
            ' Only the first returned row supplies the title and the procedure name.
            Dim l_sql As String = "SELECT * FROM DISPLAYDATA with(nolock) where isActive = 2 "
            dtMapped = l_ADO.GetDataTable(l_sql, g_sConnStr)
            If Not IsNothing(dtMapped) Then
                l_DisplayData.DisplayTitle = dtMapped.Rows(0)("DisplayTitle").ToString
                l_DisplayData.DisplayProcName = dtMapped.Rows(0)("DISPLAYPROCNAME").ToString

                ' When the procedure name is empty, nothing runs and the grid stays cleared.
                If l_DisplayData.DisplayProcName <> "" Then
                    l_ADO.BuildNewSQLCommand(l_DisplayData.DisplayProcName)
                    l_ADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", l_StrLoginID.Trim, ParameterDirection.Input)
                    Dim dtnew As DataTable = l_ADO.GetDataTableFromSP(g_sConnStr)
                    Call FillDatafromTable(dtnew)
                End If
            End If
            l_ADO = Nothing
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            ' Restores the cursor here because an exception skips the normal reset.
            Me.Cursor = Cursors.Default
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub


End Class
