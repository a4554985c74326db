Public Class frmAboutUs

    Friend Sub ShowProduct(ByVal sProductName As String, ByVal sProductVersion As String)
        Me.Text = "About " & sProductName
        lblProductName.Text = sProductName
        lblVersion.Text = "Version " & sProductVersion
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

End Class
