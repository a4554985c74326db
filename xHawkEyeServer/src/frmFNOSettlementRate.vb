' Mirrors the AutoFOSettlement user setting in a checkbox, runs nsefnodownloadfile on demand, and
' re-enables the owning menu entry when the form closes. Every handler passes any exception to
' ErrorLog rather than letting it reach the form.
Imports ClassLibrary.mdlCommon
Public Class frmFNOSettlementRate
    Private Sub chkAutoFOSettlement_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoFOSettlement.CheckedChanged
        Try
            If chkAutoFOSettlement.Checked = True Then
                g_oUserINFO.WriteValue("AutoFOSettlement", "Y")
            Else
                ' An empty string stands for off, and Load treats any non-empty stored value as
                ' on.
                g_oUserINFO.WriteValue("AutoFOSettlement", "")
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnReload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReload.Click
        Try
            ' Disabling the button during the call stops it from being clicked again while the
            ' download runs.
            btnReload.Enabled = False
            nsefnodownloadfile()
            btnReload.Enabled = True

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmFNOSettlementRate_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            g_oMDIRiskPert.mnuTools_FOSettlement.Enabled = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmFNOSettlementRate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Setting Checked here raises CheckedChanged, which writes "Y" back to the stored
            ' setting.
            If Not g_oUserINFO.ReadValue("AutoFOSettlement") = "" Then
                chkAutoFOSettlement.Checked = True
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
End Class
