' Edits pledge settings held in the database through the stored procedure Proc_SavePledgeSetting,
' plus a DPStock checkbox that is stored in the per-user preference file (g_oUserINFO) instead.
' Load calls the procedure with @Filter 0 and fills both text boxes from the first row it returns.
' Save calls it with @Filter 1 and an @Filter1 flag taken from the checkbox. The checkbox state is
' only written to the preference file when the form closes, not when Save is clicked.
Imports ClassLibrary.mdlCommon
Imports ClassLibrary
Imports System.Data.SqlClient
Imports xHawkEyeStructures
Imports xHawkEyeDataLayer

Public Class frmPledgeSettings2


    ''' <summary>
    ''' Writing the checkbox here means its preference is kept on every close, even if Save was
    ''' never clicked; Load reads the same "DPStock" key back the next time the form opens.
    ''' </summary>
    Private Sub frmPledgeSettings2_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            With g_oUserINFO
                .WriteValue("DPStock", chkDPStock.CheckState)
                .SaveToFile(bisEncrypted)
            End With
        Catch ex As Exception
            ErrorLog(ex)
        Finally
            ' This runs even when saving the preference file throws, so the menu entry is
            ' always re-enabled.
            g_oMDIRiskPert.mnuTools_PledgeSettings2.Enabled = True
        End Try
    End Sub

    Private Sub frmPledgeSettings2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim l_ClsADO As clsADO
            l_ClsADO = New clsADO
            Dim l_tblPledgeSettings As DataTable
            Dim FilterVals As New ClientPosnRequest
            FilterVals.Filter = 0
            ' Reading and saving use the same procedure; here the text boxes still hold their
            ' initial contents, so those are what go into @ClientAbove and @MinimumStockValue.
            l_ClsADO.BuildNewSQLCommand("Proc_SavePledgeSetting")
            l_ClsADO.AddParameterToSQLCommand(SqlDbType.SmallInt, "@Filter", FilterVals.Filter, ParameterDirection.Input)
            l_ClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientAbove", xtbClientDebit.Text, ParameterDirection.Input)
            l_ClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@MinimumStockValue", xtbMinStock.Text, ParameterDirection.Input)
            l_tblPledgeSettings = l_ClsADO.GetDataTableFromSP(g_sConnStr)
            ' Column 0 fills the client debit box and column 1 the minimum stock box. If no row
            ' comes back, Rows(0) throws, the boxes keep their earlier text, and the checkbox
            ' restore below is skipped.
            xtbClientDebit.Text = l_tblPledgeSettings.Rows(0).Item(0).ToString
            xtbMinStock.Text = l_tblPledgeSettings.Rows(0).Item(1).ToString
            With g_oUserINFO
                ' The value is stored as a CheckState number and converted back with CInt.
                chkDPStock.CheckState = CInt(.ReadValue("DPStock"))
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            Dim l_ClsADO As clsADO
            l_ClsADO = New clsADO
            Dim FilterVals As New ClientPosnRequest
            FilterVals.Filter = 1
            If chkDPStock.Checked = False Then
                FilterVals.Filter1 = 0
                l_ClsADO.BuildNewSQLCommand("Proc_SavePledgeSetting")
                l_ClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientAbove", xtbClientDebit.Text.Trim, ParameterDirection.Input)
                l_ClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@MinimumStockValue", xtbMinStock.Text.Trim, ParameterDirection.Input)
                l_ClsADO.AddParameterToSQLCommand(SqlDbType.SmallInt, "@Filter", FilterVals.Filter, ParameterDirection.Input)
                l_ClsADO.AddParameterToSQLCommand(SqlDbType.SmallInt, "@Filter1", FilterVals.Filter1, ParameterDirection.Input)
                l_ClsADO.ExecuteStoredProcedure(g_sConnStr, Nothing)
                MessageBox.Show("Data Saved Successfully.")
            Else
                FilterVals.Filter1 = 1
                l_ClsADO.BuildNewSQLCommand("Proc_SavePledgeSetting")
                l_ClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientAbove", xtbClientDebit.Text.Trim, ParameterDirection.Input)
                l_ClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@MinimumStockValue", xtbMinStock.Text.Trim, ParameterDirection.Input)
                l_ClsADO.AddParameterToSQLCommand(SqlDbType.SmallInt, "@Filter", FilterVals.Filter, ParameterDirection.Input)
                l_ClsADO.AddParameterToSQLCommand(SqlDbType.SmallInt, "@Filter1", FilterVals.Filter1, ParameterDirection.Input)
                l_ClsADO.ExecuteStoredProcedure(g_sConnStr, Nothing)
                MessageBox.Show("Data Saved Successfully.")

            End If
        Catch ex As Exception
            ' A failure anywhere in building or running the command ends up here, after any
            ' earlier success message has been skipped.
            MessageBox.Show("Error in Saving Data.")
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            ' Closing raises FormClosing, which stores the checkbox and re-enables the menu entry.
            Me.Close()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
End Class
