''' <summary>
''' Lets an operator enter a whole-number fund transfer day and saves it to the FUNDTRFDAYUPDATE
''' table. Load disables the owning MDI menu item that opens this form. The Close button and
''' FormClosing both re-enable it, so the item stays disabled only while the form is open.
''' </summary>
Public Class frmFundTrfDayUpdate

    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Try
            UpdateFundTrfDay()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Validates, then saves. Exceptions are logged and reported here, so the button handler's own
    ''' Catch only sees failures raised outside this method.
    ''' </summary>
    Private Sub UpdateFundTrfDay()
        Try
            Dim iFundTrfDay As Integer
            ' Trim lets padded input such as " 7 " parse as 7. Blank, decimal or non-numeric text
            ' fails TryParse, shows the validation message and returns focus to the box.
            If IsNothing(xtbFundTrfDay.Text) = False AndAlso Integer.TryParse(xtbFundTrfDay.Text.Trim, iFundTrfDay) Then
                Dim Ado As New clsADO
                Dim sSQLString As String = ""
                ' The statement has no WHERE clause, so it sets FUNDTRFDAY on every row of the
                ' table. It concatenates the parsed Integer, not the raw text box contents.
                sSQLString = "UPDATE FUNDTRFDAYUPDATE SET FUNDTRFDAY =" & iFundTrfDay.ToString() & ""
                ' Which message appears depends on the Boolean returned by clsADO.ExecuteNonQuery,
                ' run against the global connection string.
                If Ado.ExecuteNonQuery(sSQLString, g_sConnStr) Then
                    MsgBox("Fund Transfer updated Successfully")
                Else
                    MsgBox("Error To Update  Fund Transfer")
                End If
            Else
                MsgBox("Enter Valid Value in Fund Transfer")
                xtbFundTrfDay.Focus()
            End If
        Catch Ex As Exception
            ErrorLog(Ex)
            MsgBox("Error To Update Fund Transfer")
        End Try

    End Sub
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            ' FormClosing also re-enables this item, so the menu is restored whichever way the
            ' form is closed.
            g_oMDIRiskPert.mnuTools_CDEquiFundTrfDay.Enabled = True
            Me.Close()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub frmFundTrfDayUpdate_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Try
            ' Escape closes the form through the same FormClosing path that restores the menu
            ' item.
            If (e.KeyChar() = Microsoft.VisualBasic.ChrW(Keys.Escape)) Then
                Me.Close()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmFundTrfDayUpdate_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            g_oMDIRiskPert.mnuTools_CDEquiFundTrfDay.Enabled = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmFundTrfDayUpdate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The field is cleared and focused so each opening starts empty and ready for typing.
            g_oMDIRiskPert.mnuTools_CDEquiFundTrfDay.Enabled = False
            xtbFundTrfDay.Clear()
            xtbFundTrfDay.Focus()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
End Class
