' Shows one row of server settings from the database as an editable two-column grid behind a
' password panel, and writes edited values back. On load the form shrinks to the password panel
' and the grid is filled while hidden. A correct password swaps the panels, enlarges the form and
' reloads the grid. GetServerDetail fetches the row, SetGridDetail turns each column into a grid
' row, and the update handler reads those rows back by position into the update procedure's
' parameters.
Imports ClassLibrary.clsADO
Imports ClassLibrary.mdlCommon
Imports DevExpress.XtraGauges.Win
Imports DevExpress.XtraGauges.Core.Base
Imports DevExpress.XtraGauges.Win.Gauges.Digital
Imports DevExpress.XtraGauges.Core.Model

Public Class frmUpdateDetailTable

    Private Sub frmUpdateDetailTable_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Escape closes the form from either panel; any error is only logged.
            If e.KeyChar = ChrW(Keys.Escape) Then Me.Close()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmUpdateDetailTable_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            pnlDetailGrid.Visible = False
            pnlPwd.Visible = True
            xtbPwd.Focus()
            ' This size fits only the password panel; btnok_Click enlarges the form when the grid
            ' is revealed.
            Me.Size = New Size(240, 144)


            Dim dt As DataTable

            ' The grid is filled here even though it stays hidden until the password is accepted.
            dt = GetServerDetail()
            SetGridDetail(dt)
        Catch ex As Exception
            ErrorLog(ex)
        End Try


    End Sub
    ''' <summary>
    ''' Returns the details procedure's table, or Nothing when it has no rows or the call fails; a
    ''' failure is logged and shown in a message box first.
    ''' </summary>
    Function GetServerDetail() As DataTable
        Try
            Dim dt As New DataTable
            Dim objADO As New ClassLibrary.clsADO
            objADO.BuildNewSQLCommand("PROC_GetDetailsData")
            dt = objADO.GetDataTableFromSP(g_sConnStr)
            If dt.Rows.Count > 0 Then
                Return dt
            Else
                Return Nothing
            End If
        Catch ex As Exception
            ErrorLog(ex)
            MsgBox("Unable to load server details")
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Transposes the first data row, so each column becomes a grid row holding its name under
    ''' Setting and its value under Value. For example, a 5-column table gives 6 grid rows, counting
    ''' the header. A Nothing table throws on dt.Columns and is only logged, so the grid keeps its
    ''' old contents.
    ''' </summary>
    Sub SetGridDetail(ByVal dt As DataTable)
        Try
            With c1fgServerDetail
                .DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw
                .Rows.Count = dt.Columns.Count + 1
                .Cols.Count = 2

                .Cols(0).Item(0) = "Setting"
                .Cols(1).Item(0) = "Value"

                For i As Integer = 0 To dt.Columns.Count - 1
                    .Cols(0).Item(i + 1) = dt.Columns(i).ColumnName
                Next

                For j As Integer = 0 To dt.Columns.Count - 1
                    ' Only row 0 of the table is shown; any further rows are ignored.
                    .Cols(1).Item(j + 1) = dt.Rows(0)(j)
                Next

                .Cols(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightBottom
                .Cols(0).StyleNew.BackColor = Color.Black
                .Cols(0).StyleNew.ForeColor = Color.Silver
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Try

            Dim objADO As New ClassLibrary.clsADO
            objADO.BuildNewSQLCommand("Proc_UpdateDetailsTable")
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", gblVar.UserID.Trim, ParameterDirection.Input)
            ' Rows 1 to 5 are read by position, so the procedure's first five columns must be
            ' PublicIP, IP, BaseCapital, TradePlusIP and TradePlusDBName in that order. A grid
            ' with fewer rows throws and ends in the failure message.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@PublicIP", c1fgServerDetail.Rows(1)(1).ToString, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@IP", c1fgServerDetail.Rows(2)(1).ToString, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Money, "@BaseCapital", c1fgServerDetail.Rows(3)(1).ToString, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@TradePlusIP", c1fgServerDetail.Rows(4)(1).ToString, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@TradePlusDBName", c1fgServerDetail.Rows(5)(1).ToString, ParameterDirection.Input)
            If objADO.ExecuteStoredProcedure(g_sConnStr, Nothing) = True Then
                MsgBox("Updated successfully")
            Else : MsgBox("unable to Updated")
            End If


        Catch ex As Exception
            ErrorLog(ex)
            MsgBox("unable to Updated")
        End Try
    End Sub

   

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            ' Disposes the form outright, while Escape and btnPwdClose go through Close.
            Me.Dispose()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnok.Click
        Try


            ' The password is the DetailPwd setting of ServerConfig.cfg; only its upper- and lower-case
            ' forms are accepted, so mixed case is rejected; a missing setting unlocks nothing.
            Dim sPwd As String = g_oUserINFO.ReadValue("DetailPwd")
            If sPwd <> "" AndAlso (xtbPwd.Text = sPwd.ToUpper Or xtbPwd.Text = sPwd.ToLower) Then
                pnlPwd.Visible = False
                pnlDetailGrid.Visible = True


                Me.Size = New Size(240, 325)
                Dim dt As DataTable

                ' Reloading replaces the values filled on load with the current database row.
                dt = GetServerDetail()
                SetGridDetail(dt)
            Else
                MsgBox("Incorrect Password")

                xtbPwd.Focus()

            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnPwdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPwdClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
End Class
