Imports xHawkEyeStructures.mdlStructures
''' <summary>
''' Tools > Send Msg To All Clients: the typed message goes to every connected client through
''' SendMsg2All. Closing the form turns the menu item back on.
''' </summary>
Public Class frmSendMsg

    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click
        Try
            If txtMsg.Text.Trim = "" Then
                MsgBox(" Please enter the message ")
                txtMsg.Focus()
                Exit Sub
            End If
            If SendMsg2All(New stMessageAll With {.iMsgTyp = 1, .Msg = txtMsg.Text}) Then
                MsgBox("Message sent to all clients")
            Else
                MsgBox("Failed to send message to all clients")
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub frmSendMsg_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            g_oMDIRiskPert.mnuTools_SendMsgAll.Enabled = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
End Class
