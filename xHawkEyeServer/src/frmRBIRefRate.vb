' Loads every row of the RBIRefRate table into a three-column grid, lets the user edit it and
' writes the whole grid back to the table. On load, GetData fills the shared table dt and
' FillRBIRefRateData calls DrawGrid to build the columns before copying the rows in. The update
' rebuilds dt from the grid, replaces the stored table, then reloads the form and calls
' LoadRBIRefRate2Memory. KeyDown sets a flag that the following KeyPress reads to drop keys that
' are not digits or a period.
Imports ClassLibrary
Public Class frmRBIRefRate
    ''' <summary>
    ''' Filled on load and reused by the update, which clears its rows but keeps its columns as the
    ''' schema for the rebuilt rows.
    ''' </summary>
    Dim dt As DataTable
    ''' <summary>
    ''' Written by KeyDown and read by the KeyPress that follows it for the same key.
    ''' </summary>
    Private bNonNumberEntered As Boolean = False
    Dim charactersAllowed As String = ".1234567890"

    Private Sub frmRBIRefRate_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            dt = GetData()
            ' The grid is still drawn when dt is Nothing, so the headers appear over an empty
            ' grid.
            If dt Is Nothing Then MsgBox("Unable to load RBI reference rates")
            FillRBIRefRateData(dt)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
    Public Function GetData() As DataTable
        Try
            Dim pADO = New ClassLibrary.clsADO()
            Dim sSQL As String = "SELECT * FROM RBIRefRate WITH(NOLOCK)"
            Return pADO.GetDataTable(sSQL, g_sConnStr)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            ' Both callers treat Nothing as a failed read.
            Return Nothing
        End Try
    End Function
    Private Function FillRBIRefRateData(ByVal dt As DataTable) As Boolean
        Try
            ' Three rows of column name and caption, as DrawGrid expects.
            Dim arrCol(2, 1) As Object
            arrCol(0, 0) = "UnderLying" : arrCol(0, 1) = "UnderLying"
            arrCol(1, 0) = "RBIRefRate" : arrCol(1, 1) = "RBIRefRate"
            arrCol(2, 0) = "OptExpMgn" : arrCol(2, 1) = "OptExpMgn"
            Me.DrawGrid(arrCol)
            If Not (IsNothing(dt)) Then
                If (dt.Rows.Count > 0) Then
                    With Me.c1fgRBIRefRate
                        .Redraw = False
                        ' For example, 5 data rows plus the one fixed header row gives 6 grid
                        ' rows. The loop writes to iRow + 1 to skip that header row.
                        .Rows.Count = dt.Rows.Count + .Rows.Fixed
                        For iRow As Integer = 0 To dt.Rows.Count - 1
                            ' Columns are copied by position, so the table's first three columns
                            ' must be in the grid's column order.
                            .Rows(iRow + 1).Item(0) = dt.Rows(iRow).Item(0)
                            .Rows(iRow + 1).Item(1) = dt.Rows(iRow).Item(1)
                            .Rows(iRow + 1).Item(2) = dt.Rows(iRow).Item(2)
                        Next
                        .Redraw = True
                        .AutoSizeCols(0, .Cols.Count - 1, 1)
                        ' UnderLying identifies each row, so only the other two columns can be
                        ' edited.
                        .Cols.Item("UnderLying").AllowEditing = False
                    End With
                End If

            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Function
    Private Function DrawGrid(ByVal arrCol(,) As Object) As Boolean
        Try
            With Me.c1fgRBIRefRate
                ' An upper bound of 2 gives 3 columns.
                .Cols.Count = arrCol.GetUpperBound(0) + 1
                ' Resetting to one row drops any rows from an earlier load, so a reload does not
                ' leave stale rows behind.
                .Rows.Count = 1
                .DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw
                For iCol As Int16 = 0 To arrCol.GetUpperBound(0)
                    .Cols(iCol).Name = arrCol(iCol, 0)
                    .Cols(iCol).Caption = arrCol(iCol, 1)
                Next
            End With
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return False
        End Try
    End Function

    Private Sub btnUpdate_Click(sender As System.Object, e As System.EventArgs) Handles btnUpdate.Click
        Dim pADO As ClassLibrary.clsADO
        Dim rowNew As DataRow
        Dim dValue As Double
        Try
            If dt Is Nothing Then
                MsgBox("RBI reference rates were not loaded; update cancelled")
                Return
            End If
            With c1fgRBIRefRate
                dt.Clear()
                For i As Integer = 1 To .Rows.Count - 1
                    ' Rows with a blank rate are left out of the rebuilt table, so saving removes
                    ' them from the stored table.
                    If ((.Rows(i)(1)).ToString() <> "") Then
                        ' A non-numeric rate stops the update before the database is touched.
                        If (Not (Double.TryParse((Me.c1fgRBIRefRate.Rows(i)(1)).ToString(), dValue))) Then
                            MsgBox("Please Enter Numbers Only")
                            Return
                        Else
                            rowNew = dt.NewRow()
                            rowNew("UnderLying") = .Rows(i)(0)
                            rowNew("RBIRefRate") = .Rows(i)(1)
                            ' OptExpMgn is copied only when the loaded table has that column.
                            If (rowNew.Table.Columns.Contains("OptExpMgn")) Then
                                rowNew("OptExpMgn") = .Rows(i)(2)
                            End If

                            dt.Rows.Add(rowNew)
                        End If

                    End If
                Next

            End With
            dt.AcceptChanges()
            pADO = New ClassLibrary.clsADO()
            ' Fresh copy of the stored rows, read before truncating so they can be put back if the
            ' copy fails.
            Dim dtOld As DataTable = GetData()
            If dtOld Is Nothing Then
                MsgBox("Unable to read current RBI reference rates; update cancelled")
                Return
            End If
            ' The stored table is replaced whole: every row is truncated, then the rebuilt rows
            ' are bulk-copied in. If the copy fails, the previous rows are put back.
            pADO.ExecuteNonQuery("Truncate Table RBIRefRate", g_sConnStr)
            Try
                pADO.BulkCopy(dt, "RBIRefRate", g_sConnStr, 300, 500)
            Catch exCopy As Exception
                ' Rethrowing after the restore lets the outer handler log the error and show it to
                ' the user.
                pADO.ExecuteNonQuery("Truncate Table RBIRefRate", g_sConnStr)
                pADO.BulkCopy(dtOld, "RBIRefRate", g_sConnStr, 300, 500)
                Throw
            End Try
            MsgBox("Data Updated")
            ' Reloading refreshes both the grid and dt from what was actually stored.
            frmRBIRefRate_Load(sender, e)
            xSPAN.mdlCommon.LoadRBIRefRate2Memory()
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            MsgBox("Update failed: " & ex.Message)
        End Try
    End Sub

    Private Sub frmRBIRefRate_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Turns the menu item back on when the form closes.
            g_oMDIRiskPert.mnuTools_RBIRefRate.Enabled = True
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try

    End Sub
    Private Sub c1fgRBIRefRate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles c1fgRBIRefRate.KeyDown
        Try
            bNonNumberEntered = False
            ' Allowed keys are the digit row, the number pad digits, Decimal, OemPeriod and
            ' Backspace. Any other key sets the flag.
            If (e.KeyCode < Keys.D0 OrElse e.KeyCode > Keys.D9) Then
                If (e.KeyCode < Keys.NumPad0 OrElse e.KeyCode > Keys.NumPad9) Then
                    If (e.KeyCode <> Keys.Decimal) Then
                        If ((e.KeyCode <> Keys.OemPeriod)) Then
                            If (e.KeyCode <> Keys.Back) Then
                                bNonNumberEntered = True
                            End If
                        End If

                    End If
                End If
            End If
            ' This compares against Shift alone, so Shift with a digit, such as Shift+8, is
            ' blocked even though the key is a digit.
            If ModifierKeys = Keys.Shift Then 'disable shift+# which is supposed to give special characters
                bNonNumberEntered = True
            End If

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try

    End Sub
    Private Sub c1fgRBIRefRate_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles c1fgRBIRefRate.KeyPress
        Try
            If (bNonNumberEntered) Then
                ' Marking the event handled keeps the character out of the grid cell.
                e.Handled = True
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try

    End Sub
End Class
