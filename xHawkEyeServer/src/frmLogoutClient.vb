' Password-confirmation dialog that, on a match, sends a shutdown message to one client socket and
' then logs that client out. The caller sets sLoginID and iSocketId before showing it. The button
' checks the password, runs the shutdown or shows an error, and then disposes the form. Pressing
' Enter only checks the password.
Imports ClassLibrary.mdlCommon
Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeDataLayer.mdlDataLayer

Public Class frmLogoutClient
    ''' <summary>
    ''' Login and socket of the client to shut down. Closing the form clears the login.
    ''' </summary>
    Public sLoginID As String = ""
    Public iSocketId As Integer = 0
    Public sPassword As String = "<password>"
    Private Sub frmLogoutClient_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            Me.Dispose()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub frmLogoutClient_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            btnClick.Enabled = True
            sLoginID = ""
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub frmLogoutClient_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            btnClick.Enabled = True
            If IsNothing(sLoginID) Then sLoginID = ""
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub btnClick_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClick.Click
        Try
            ' Dispose below runs whichever way this check goes, so a wrong password also closes
            ' the dialog.
            If IsValidatePwd() = True Then
                PerformShutdown(sLoginID.Trim, iSocketId)
            Else
                MsgBox(" You have Entered wrong Password ")
            End If
            Me.Dispose()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub xtbPassword_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles xtbPassword.KeyDown
        Try
            ' Enter only validates and re-enables the button. It does not start the shutdown.
            If e.KeyCode = Keys.Enter Then
                If IsValidatePwd() = True Then
                    btnClick.Enabled = True
                Else
                    MsgBox(" You have Entered wrong Password ")
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Function IsValidatePwd() As Boolean
        Try
            ' Both sides are trimmed, so surrounding spaces typed by the user do not cause a
            ' mismatch.
            Return (xtbPassword.Text.Trim = sPassword.Trim)
        Catch ex As Exception
            ErrorLog(ex)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' The parameters shadow the form's fields of the same names.
    ''' </summary>
    Private Sub PerformShutdown(ByVal sLoginId As String, ByVal iSocketID As Integer)
        Try
            Dim oMessage As New stMessageAll
            oMessage.Msg = "Catastrophic Error Occured........Application Shutdown By Server"
            mdlServer.SendData2Clients(oMessage, MessageCodes.SHUTDOWNDATA, iSocketID) 'added
            ' The shutdown message is sent first, then a 100 ms pause, and only then is the client
            ' logged out.
            System.Threading.Thread.Sleep(100)
            mdlCommon.LogoutClient(sLoginId.Trim, iSocketID)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
End Class
