Imports ClassLibrary
''' <summary>
''' Lets the user type SQL in a text box and press F5 to run either the selected text or, if nothing
''' is selected, the whole box against the shared connection string g_sConnStr. Text that begins
''' with SELECT, after any leading comments are skipped, is loaded into a read-only grid whose first
''' row holds the column names. Any other text is executed as a non-query and confirmed with a
''' "Done" message. The grid's context menu exports its contents to Excel or CSV, and closing the
''' form turns the main window's query menu item back on.
''' </summary>
Public Class frmQuerySolution

    Private iCurrCol As Integer
    Private objMenuParent As Object
    ''' <summary>
    ''' Name of the control that opened the grid context menu, set when the menu opens and reset to
    ''' empty if reading it fails.
    ''' </summary>
    Private sCallerGridforMenu As String = ""

    Private Sub Query_Solution_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the columns first so they exist before FillGridfromTable writes any cells; each step
    ''' logs its own errors.
    ''' </summary>
    Private Sub FillDatafromTable(ByVal dt2Fill As DataTable)
        Try
            CreateGridFromTable(dt2Fill)
            FillGridfromTable(dt2Fill)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies every cell of the DataTable into the grid, cell by cell, below the caption row; a
    ''' Nothing table leaves the grid unchanged apart from locking editing.
    ''' </summary>
    Private Sub FillGridfromTable(ByVal dt2Fill As DataTable)
        Try

            'Fill Data from Table
            If (dt2Fill IsNot Nothing) Then

                With c1fgQueryDetails
                    'Fill Data from Table
                    If (dt2Fill IsNot Nothing) Then
                        ' Repainting stays off while cells are written and is turned back on
                        ' before the columns are autosized.
                        .Redraw = False
                        ' Row 0 is the caption row left by CreateGridFromTable, so a 3-row table
                        ' needs 4 grid rows and table row i lands in grid row i+1.
                        .Rows.Count = dt2Fill.Rows.Count + 1
                        .ContextMenuStrip = cmnuCRISP
                        For iRow As Integer = 0 To dt2Fill.Rows.Count - 1
                            For iCol As Integer = 0 To dt2Fill.Columns.Count - 1
                                .Rows(iRow + 1).Item(iCol) = dt2Fill.Rows(iRow).Item(iCol)
                            Next
                        Next
                        .Redraw = True
                        .AutoSizeCols(0, c1fgQueryDetails.Cols.Count - 1, 8)
                    End If
                End With
            End If
            ' Query results are shown read-only.
            c1fgQueryDetails.AllowEditing = False
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the grid to a single caption row with one column per DataTable column, naming and
    ''' captioning each column after its source column, so rows from an earlier query are dropped; a
    ''' Nothing table throws here and is only logged.
    ''' </summary>
    Private Sub CreateGridFromTable(ByVal dt2Fill As DataTable)
        Try
            With c1fgQueryDetails
                .Cols.Count = dt2Fill.Columns.Count
                .Rows.Count = 1
                .DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw
                .ContextMenuStrip = cmnuCRISP
                For i As Integer = 0 To dt2Fill.Columns.Count - 1
                    .Cols(i).Name = dt2Fill.Columns(i).ColumnName
                    .Cols(i).Caption = dt2Fill.Columns(i).ColumnName
                    .ContextMenuStrip = cmnuCRISP
                Next
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub xtbMessages_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles xtbMessages.KeyDown
        Dim oclsADO As clsADO
        Dim dt2BP As DataTable
        Dim sQuery As String
        Try
            ' Only F5 runs anything; with two statements in the box, selecting one runs just that
            ' one.
            If (e.KeyCode = Keys.F5) Then
                oclsADO = New clsADO
                sQuery = xtbMessages.SelectedText()
                If (sQuery = "") Then
                    sQuery = xtbMessages.Text
                End If
                If (xtbMessages.SelectedText <> "") Then
                    sQuery = xtbMessages.SelectedText
                End If
                dt2BP = New DataTable()
                ' Only row-returning SELECT text goes to the grid; everything else goes through
                ' ExecuteNonQuery.
                If IsSelectQuery(sQuery) Then
                    With oclsADO
                        dt2BP = .GetDataTable(sQuery, g_sConnStr)
                    End With
                    FillDatafromTable(dt2BP)
                Else
                    With oclsADO
                        .ExecuteNonQuery(sQuery, g_sConnStr)
                    End With
                    MsgBox("Done")
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
            MsgBox("Error Occcured")
        End Try
    End Sub

    Private Function IsSelectQuery(ByVal sQuery As String) As Boolean
        Dim s As String = sQuery.TrimStart()
        Do
            If s.StartsWith("--", StringComparison.Ordinal) Then
                Dim iEnd As Integer = s.IndexOf(vbLf, StringComparison.Ordinal)
                If iEnd < 0 Then Return False
                s = s.Substring(iEnd + 1).TrimStart()
            ElseIf s.StartsWith("/*", StringComparison.Ordinal) Then
                Dim iEnd As Integer = s.IndexOf("*/", 2, StringComparison.Ordinal)
                If iEnd < 0 Then Return False
                s = s.Substring(iEnd + 2).TrimStart()
            Else
                Exit Do
            End If
        Loop
        Return s.StartsWith("SELECT", StringComparison.OrdinalIgnoreCase)
    End Function

    Private Sub Query_Solution_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            ' Turns the main window's query menu item back on when this form closes.
            g_oMDIRiskPert.mnuRep_QuerySol.Enabled = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


#Region "Grid Context Menu evts based on exe type"
    ''' <summary>
    ''' Records which control the menu was opened from.
    ''' </summary>
    Private Sub cmnuCRISP_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmnuCRISP.Opening
        Try
            Dim oContextMenu As ContextMenuStrip
            oContextMenu = CType(sender, ContextMenuStrip)
            If IsNothing(oContextMenu.SourceControl) = False Then
                sCallerGridforMenu = oContextMenu.SourceControl.Name
            End If
        Catch ex As Exception
            sCallerGridforMenu = ""
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Both export items pass the whole grid to clsSaveExcel, one as Excel and one as CSV.
    ''' </summary>
    Private Sub cmnu_SaveAs_Excel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnu_SaveAs_Excel.Click
        Try
            Dim oclsSaveExcel As New clsSaveExcel
            oclsSaveExcel.SaveExcel(c1fgQueryDetails)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub cmnu_SaveAs_CSV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnu_SaveAs_CSV.Click
        Try
            Dim oclsSaveExcel As New clsSaveExcel
            oclsSaveExcel.SaveCSV(c1fgQueryDetails)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#End Region

End Class
