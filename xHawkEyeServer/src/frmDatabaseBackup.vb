' Lets the user choose a folder, back up the database into it through a stored procedure and
' record the result in a log table. The browse button fills the path box. The backup button checks
' that box with validselect and passes the path to Proc_DBBKUP. It then reports the outcome and
' writes a Success or Failed row through updateDBlog. On success it also asks the server status
' form, if one exists, to refresh its last-backup status.
Imports ClassLibrary
Public Class frmDatabaseBackup
    ''' <summary>
    ''' Written into the log row's BackupTakenBy column by updateDBlog.
    ''' </summary>
    Public g_sServer As String = "ALTADOR"
    Private Sub btnbrowse_Click(sender As System.Object, e As System.EventArgs) Handles btnbrowse.Click
        Try

            If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
                xtbBackupPath.Text = FolderBrowserDialog1.SelectedPath
            End If

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnBackup_Click(sender As System.Object, e As System.EventArgs) Handles btnBackup.Click
        Try
            Dim DBNAme, sstatus As String
            If validselect() Then
                sstatus = ""
                Dim objADO As New clsADO
                DBNAme = xtbBackupPath.Text
                objADO.BuildNewSQLCommand("Proc_DBBKUP")
                objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@DBPATH", DBNAme.ToString(), ParameterDirection.Input)
                Me.Cursor = Cursors.WaitCursor
                If (objADO.ExecuteStoredProcedure(g_sConnStr)) Then
                    MsgBox("Backup Database Done")
                    sstatus = "Success"
                Else
                    MsgBox("Failed To Back up")
                    sstatus = "Failed"
                End If
                ' Logging runs for both outcomes; only the exact string "Success" leads to the
                ' status refresh below.
                updateDBlog(sstatus)
                If sstatus = "Success" Then
                    If Not IsNothing(g_ofrmServerStatus) Then
                        g_ofrmServerStatus.SRVStatus = frmServerStatus.UpdateSRVStatus.LastBackup
                        g_ofrmServerStatus.ServerStatusUpdate()
                    End If
                End If


                Me.Cursor = Cursors.Default
            Else
                MsgBox("Select the Path where to Back Up")
            End If

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try

    End Sub

    Public Function validselect() As Boolean
        Try
            ' Only an empty box fails; the path is not checked for existence.
            If xtbBackupPath.Text = "" Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Function

    Public Sub updateDBlog(sstatus As String)
        Try
            Dim objADO As New clsADO, objADOUpdate As clsADO
            Dim DBNAme As String
            ' Opens a connection only to read the current database name for the log row, then
            ' closes it.
            objADOUpdate = New clsADO(g_sConnStr, 1200)
            objADOUpdate.Open()
            DBNAme = objADOUpdate.Connection.Database.ToString
            objADOUpdate.Connection.Close()
            ' Single quotes in each text value are doubled so they stay inside the SQL literals;
            ' the timestamp from D2N is inserted without quotes.
            Dim sqlStr = "INSERT INTO Databaselog(DBName,DBBackupStatus ,DataDate ,BackupTakenBy) values ('" & Replace(DBNAme.ToString, "'", "''") & "','" & Replace(sstatus, "'", "''") & "'," & ClassLibrary.mdlCommon.D2N(Now) & ",'" & Replace(g_sServer, "'", "''") & "') "
            objADO.ExecuteNonQuery(sqlStr, g_sConnStr)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
End Class
