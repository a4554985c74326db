' Lets the user pick an active search definition from the SEARCHDATA table, enter a code name, and
' see the result of the stored procedure that the definition names in a grid. On load, each active
' row becomes a combo item keyed by srno. The Search button or Enter passes the selected srno to
' SearchData. SearchData reads that row's DISPLAYPROCNAME, runs the procedure with @codename, then
' rebuilds the grid's columns from the result before copying its rows. The Search button stays
' enabled only while both inputs are filled, and closing the form re-enables the menu entry that
' opens it.
Imports System.Data.SqlClient
Imports ClassLibrary.mdlCommon


Public Class frmSearch

    ''' <summary>
    ''' Holds details of the chosen search definition; only DisplayProcName is ever assigned in this
    ''' form.
    ''' </summary>
    Private Structure StDisplayData
        Dim Srno As Integer
        Dim DisplayName As String
        Dim DisplayTitle As String
        Dim DisplayProcName As String
    End Structure

    ''' <summary>
    ''' Overwritten by each SearchData call with the procedure name of the selected definition.
    ''' </summary>
    Dim m_DisplayData As StDisplayData
    Private Sub frmSearch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadData2Cmb()
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmSearch_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Keys.Escape Then
                ' Closing raises FormClosed, which re-enables the menu entry.
                Me.Close()
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub xtbCodeName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                ' This check compares the raw text, so a code name made only of spaces passes
                ' here, while btnToSearchData trims it and keeps the button disabled.
                If xtbCodeName.Text = "" Or cmbTableName.Text = "" Then
                    MsgBox("CodeName and TableName Field Cannot Be Blank")
                Else
                    Dim iSrNo As Integer = 0
                    ' The item's Value is the srno stored by LoadData2Cmb; it selects which
                    ' SEARCHDATA row SearchData uses.
                    iSrNo = DirectCast(cmbTableName.SelectedItem, ClassLibrary.clsValDescPair).Value()
                    SearchData(iSrNo)
                End If
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmSearch_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Lets the main MDI form open the search again once this instance is gone.
            mdlCommon.g_oMDIRiskPert.mnuRep_SearchData.Enabled = True
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
    Private Sub xtbCodeName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xtbCodeName.TextChanged
        Try
            ' Both inputs call btnToSearchData, so the button state follows every edit.
            btnToSearchData()
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub cmbTableName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbTableName.SelectedIndexChanged
        Try
            btnToSearchData()
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Try
            Dim iSrNo As Integer = 0
            iSrNo = DirectCast(cmbTableName.SelectedItem, ClassLibrary.clsValDescPair).Value()
            SearchData(iSrNo)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub LoadData2Cmb()
        Try
            Dim cADO As New ClassLibrary.clsADO
            ' Only active definitions are listed, one combo item per row.
            Dim sSql As String = "SELECT * FROM SEARCHDATA WITH(NOLOCK) WHERE ISACTIVE=1"
            Dim Dt As New DataTable
            Dt = cADO.GetDataTable(sSql, mdlCommon.g_sConnStr)
            If Not IsNothing(Dt) AndAlso Dt.Rows.Count > 0 Then
                For loop1 = 0 To Dt.Rows.Count - 1
                    ' Value is srno and the shown text is DISPLAYNAME; e.g. a row with srno 3 and
                    ' DISPLAYNAME "Clients" shows "Clients" and yields 3 when selected.
                    cmbTableName.Items.Add(New ClassLibrary.clsValDescPair(Dt.Rows(loop1).Item("srno").ToString, Dt.Rows(loop1).Item("DISPLAYNAME").ToString))
                Next
            End If
            cADO = Nothing
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Columns must be created first, because FillGridfromTable writes cells by column index and
    ''' needs a matching column count.
    ''' </summary>
    Private Sub FillDatafromTable(ByVal dt2Fill As DataTable)
        Try
            CreateGridFromTable(dt2Fill)
            FillGridfromTable(dt2Fill)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
    Private Sub FillGridfromTable(ByVal dt2Fill As DataTable)
        Try
            If Not dt2Fill Is Nothing Then
                With c1fgSearchData
                    If Not dt2Fill Is Nothing Then
                        .ContextMenuStrip = cmnuClntDisplay
                        ' Repainting is paused during the cell-by-cell copy and resumed
                        ' afterwards.
                        .Redraw = False
                        ' Row 0 is the header, so table row i goes to grid row i+1; a 5-row result
                        ' gives Rows.Count 6.
                        .Rows.Count = dt2Fill.Rows.Count + 1
                        For iRowCnt = 0 To dt2Fill.Rows.Count - 1
                            For iColCnt = 0 To dt2Fill.Columns.Count - 1
                                .Rows(iRowCnt + 1)(iColCnt) = dt2Fill.Rows(iRowCnt)(iColCnt)
                            Next
                        Next
                        .Redraw = True
                        ' Fits every column, from the first to the last, to its contents after the
                        ' data is in place.
                        .AutoSizeCols(0, c1fgSearchData.Cols.Count - 1, 8)
                    End If
                End With
            End If
            ' The grid is made read-only, even when no table was passed.
            c1fgSearchData.AllowEditing = False
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
    Private Sub CreateGridFromTable(ByVal dt2Fill As DataTable)
        Try
            With c1fgSearchData
                ' Column count and names mirror the result table. Rows.Count 1 keeps only the
                ' header, dropping any earlier results.
                .Cols.Count = dt2Fill.Columns.Count
                .Rows.Count = 1
                .DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw
                For iColCnt = 0 To dt2Fill.Columns.Count - 1
                    .Cols(iColCnt).Name = dt2Fill.Columns(iColCnt).ColumnName
                    .Cols(iColCnt).Caption = dt2Fill.Columns(iColCnt).ColumnName
                Next
            End With
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
    Private Sub SearchData(ByVal iSrNo As Integer)
        Try
            Dim dt2SearchResults As New DataTable
            ' Earlier results are cleared first, so a search that finds no procedure leaves just
            ' the header row.
            c1fgSearchData.Rows.Count = 1
            Dim cADO As New ClassLibrary.clsADO
            Dim Dt As New DataTable
            ' The srno comes from the combo item's integer value.
            Dim sSql As String = "SELECT * FROM SEARCHDATA with(nolock) where isActive = 1 and srno=" & iSrNo
            Dt = cADO.GetDataTable(sSql, mdlCommon.g_sConnStr)
            If Not IsNothing(Dt) Then
                ' The first returned row supplies the procedure to run; the procedure name comes
                ' from table data rather than from code.
                m_DisplayData.DisplayProcName = Dt.Rows(0).Item("DISPLAYPROCNAME").ToString
                ' An empty procedure name skips the search and leaves the grid cleared.
                If m_DisplayData.DisplayProcName <> "" Then
                    cADO.BuildNewSQLCommand(m_DisplayData.DisplayProcName)
                    ' The code name text is passed untrimmed as the procedure's only parameter.
                    cADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@codename", xtbCodeName.Text, ParameterDirection.Input)
                    dt2SearchResults = cADO.GetDataTableFromSP(mdlCommon.g_sConnStr)
                    FillDatafromTable(dt2SearchResults)
                End If
            End If
            cADO = Nothing
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnToSearchData()
        Try
            ' Only the code name is trimmed, so spaces alone keep the button disabled.
            btnSearch.Enabled = If(xtbCodeName.Text.Trim = "" OrElse cmbTableName.Text = "", False, True)

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
    Private Sub mnuSaveExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveExcel.Click
        Try
            Dim clsexcel As New clsSaveExcel
            ' The grid itself is passed, so the export reflects whatever the grid currently holds.
            clsexcel.SaveExcel(c1fgSearchData)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            ' FormClosed then re-enables the menu entry, just as when Escape is pressed.
            Me.Close()
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

End Class
