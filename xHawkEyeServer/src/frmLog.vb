''' <summary>
''' Shows today's log file in a text box, choosing between the error log and the server log from the
''' form's caption. On load, the bare caption selects a file named ErrLog or ServerLog plus the
''' current yyyyMMdd date under the startup folder's Logs directory. The file's text is appended to
''' XtbLog, and the matching global form's caption gains that date suffix. On closing, SetMenuStatus
''' matches the dated caption to re-enable the corresponding Help menu item.
''' </summary>
Public Class frmLog

    Private Sub frmLog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            SetMenuStatus(True)
            Me.Dispose()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmLog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Dim sLogpath As String
            ' getLogPath must run before the caption gets its date suffix, because it only
            ' recognises the bare "Error Log" or "Server Log" titles.
            sLogpath = getLogPath()
            AppendXtb(sLogpath)
            If Me.Text = "Error Log" Then
                g_ofrmErrorLog.Text = "Error Log" & Format(Now, "yyyyMMdd") & ""
            ElseIf Me.Text = "Server Log" Then
                g_ofrmServerLog.Text = "Server Log" & Format(Now, "yyyyMMdd") & ""
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Public Sub AppendXtb(ByVal spath As String)
        Try
            Dim oRead As IO.StreamReader
            ' The whole file is read at once and the reader is closed before appending. If the
            ' file cannot be opened, the exception is only logged.
            oRead = IO.File.OpenText(spath)
            Dim text As String = oRead.ReadToEnd()
            oRead.Close()
            XtbLog.AppendText(text)
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Sub
    Public Function getLogPath() As String
        Dim strSpath As String = ""
        Try
            If Me.Text = "Error Log" Then
                strSpath = Application.StartupPath & "\Logs\ErrLog" & Format(Now, "yyyyMMdd") & ".txt"
            ElseIf Me.Text = "Server Log" Then
                strSpath = Application.StartupPath & "\Logs\ServerLog" & Format(Now, "yyyyMMdd") & ".txt"
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return strSpath
    End Function
    Public Sub SetMenuStatus(ByVal status As Boolean)
        Try
            ' The dated caption from load is rebuilt with today's date for comparison. Any other
            ' caption leaves both menu items unchanged.
            If Me.Text = "Error Log" & Format(Now, "yyyyMMdd") & "" Then
                g_oMDIRiskPert.mnuHelp_ViewLogs_Error.Enabled = status
            ElseIf (Me.Text = "Server Log" & Format(Now, "yyyyMMdd") & "") Then
                g_oMDIRiskPert.mnuHelp_ViewLogs_Server.Enabled = status
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
End Class
