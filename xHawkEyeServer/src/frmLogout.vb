' Clicking the logout button logs out the user identified by the typed client code; exceptions are
' logged.
Imports ClassLibrary.mdlCommon
Imports xHawkEyeServer.mdlCommon
Public Class frmLogout
    Private Sub btnLogout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogout.Click
        Try
            LogoutUser(xtbClientCode.Text)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
End Class
