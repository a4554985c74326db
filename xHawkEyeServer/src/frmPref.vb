' Preferences form whose only wired behaviour is closing: the Close button shuts the form, and
' FormClosed then re-enables the main window's Tools Pref entry, logging any error through
' ErrorLog.
Imports ClassLibrary.mdlCommon
Public Class frmPref

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

    End Sub
    Private Sub frmPref_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            g_oMDIRiskPert.mnuTools_Pref.Enabled = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
End Class
