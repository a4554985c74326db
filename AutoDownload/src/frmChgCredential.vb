''' <summary>
''' Modal dialog that returns OK through DialogResult when OK is clicked, and just closes on Cancel.
''' </summary>
Public Class frmChgCredential

    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        ' Leaving DialogResult unset makes a ShowDialog caller receive Cancel.
        Me.Close()
    End Sub

End Class
