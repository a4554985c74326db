' Form that sends an equity corporate action to the stored procedure PROC_CorporateActEQ. The
' adjustment factor box starts disabled on load and is enabled once an action type is selected.
' The update button gathers the trimmed text fields, runs the procedure and reports the outcome by
' message box. Exceptions go to ErrorLog.
Imports ClassLibrary.mdlCommon
Imports ClassLibrary
Public Class frmCorporateActEQ

    Private Sub CmbCorpActnType_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles CmbCorpActnType.SelectedIndexChanged
        Try
            ' Any selection change enables the box, and nothing disables it again after load.
            txtAdjstmentFactor.Enabled = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmCorporateActEQ_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            ' The box stays locked until an action type is picked, so a factor is entered only
            ' alongside a type.
            txtAdjstmentFactor.Enabled = False
            btnUpdate.Enabled = True

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


    Private Sub btnUpdate_Click(sender As System.Object, e As System.EventArgs) Handles btnUpdate.Click
        Try
            UpdateData()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' The Boolean returned by ExecuteStoredProcedure chooses which of the two messages is shown.
    ''' </summary>
    Private Sub UpdateData()
        Try
            Dim clsDB As New clsADO
            With clsDB
                .BuildNewSQLCommand("PROC_CorporateActEQ")

                .AddParameterToSQLCommand(SqlDbType.VarChar, "@NSESymbol", txtNSESymbol.Text.Trim(), ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "@Series", txtSeries.Text.Trim(), ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.Decimal, "@BSEScripCode", txtBSEScripcode.Text.Trim(), ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.Decimal, "@iADjuFact", txtAdjstmentFactor.Text.Trim(), ParameterDirection.Input)
                ' With no type selected, SelectedItem is Nothing and ToString throws, which lands
                ' in the catch below.
                .AddParameterToSQLCommand(SqlDbType.Decimal, "@CorpActType", CmbCorpActnType.SelectedItem.ToString(), ParameterDirection.Input)
                If (.ExecuteStoredProcedure(g_sConnStr)) Then
                    MsgBox("Corporate Action Applied Successfully")
                Else
                    MsgBox("Error in Applying Corporate Action")
                End If
            End With
        Catch ex As Exception
            ' This message differs from the one for a False result, so an exception and a failed
            ' execution can be told apart.
            MsgBox("Failed to Apply Corporate Action")
            ErrorLog(ex)
        End Try
    End Sub
End Class
