Public Class frmWhtsNew

    ''' <summary>Shows the text of the what's-new file, or says that it is missing.</summary>
    Friend Sub ShowFile(ByVal sFilePath As String)
        Try
            If sFilePath <> "" AndAlso IO.File.Exists(sFilePath) Then
                txtWhatsNew.Text = IO.File.ReadAllText(sFilePath)
            Else
                txtWhatsNew.Text = "File not found: " & sFilePath
            End If
        Catch ex As Exception
            txtWhatsNew.Text = ex.Message
        End Try
        txtWhatsNew.Select(0, 0)
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
