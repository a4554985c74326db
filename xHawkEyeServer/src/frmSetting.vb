Imports ClassLibrary.mdlCommon
''' <summary>
''' Tools > Settings: the server's settings in ServerConfig.cfg that the login reads (popGblVar).
''' Save writes them back to the file; they take effect at the next login. Closing the form turns
''' the menu item back on.
''' </summary>
Public Class frmSetting

    Private Sub frmSetting_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Call ColorForm(Me)
            With g_oUserINFO
                txtAppName.Text = .ReadValue("APPName")
                txtClientType.Text = .ReadValue("ClientType")
                txtServerType.Text = .ReadValue("ServerType")
                txtMsg.Text = .ReadValue("Msg")
                chkRemoveHdr.Checked = .ReadValue("RemoveHdr") = "Y"
                chkSendAlerts2Clients.Checked = .ReadValue("SendAlerts2Clients") = "Y"
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            With g_oUserINFO
                .WriteValue("APPName", txtAppName.Text.Trim)
                .WriteValue("ClientType", txtClientType.Text.Trim)
                .WriteValue("ServerType", txtServerType.Text.Trim)
                .WriteValue("Msg", txtMsg.Text.Trim)
                .WriteValue("RemoveHdr", IIf(chkRemoveHdr.Checked, "Y", "N").ToString)
                .WriteValue("SendAlerts2Clients", IIf(chkSendAlerts2Clients.Checked, "Y", "N").ToString)
                .SaveToFile(bisEncrypted)
            End With
            MsgBox("Settings saved. They apply from the next login.")
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub frmSetting_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            g_oMDIRiskPert.mnuTools_Settings.Enabled = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
End Class
