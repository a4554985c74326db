' Lets the user enter a base capital figure and stores it in the Details table. Load disables the
' base capital menu item on g_oMDIRiskPert, and FormClosed re-enables it, so the menu cannot open
' the form again while it is shown. The button checks that the entry is a decimal, writes it with
' one UPDATE through clsADO, and reports the result in a message box. Escape closes the form, and
' each handler sends exceptions to ErrorLog.
#Region "Imports"
Imports ClassLibrary.mdlCommon
Imports ClassLibrary
#End Region
Public Class frmUpdateBaseCapital
#Region "Subs"
    Private Sub btnBaseCapital_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBaseCapital.Click
        Try
            UpdateBaseCapital()
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
#End Region
#Region "Functions"
    Private Sub frmUpdateBaseCapital_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Undoes the Load-time disable; without it the menu item would stay disabled after the
            ' form closes.
            g_oMDIRiskPert.mnuTools_BaseCapital.Enabled = True
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
    Private Sub frmUpdateBaseCapital_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            If e.KeyChar = ChrW(Keys.Escape) Then
                Me.Close()
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
    Private Sub frmUpdateBaseCapital_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            g_oMDIRiskPert.mnuTools_BaseCapital.Enabled = False
            Me.xtbBaseCapital.Clear()
            Me.xtbBaseCapital.Focus()
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
    Private Sub UpdateBaseCapital()
        Try
            Dim oADO As clsADO ''ClassLibrary.clsADO
            Dim sSql As String
            Dim dBaseCapital As Decimal
            ' The AndAlso order keeps Trim from running on Nothing. Blank or non-numeric text such
            ' as "abc" goes to the Else branch, while "1500.5" parses into dBaseCapital.
            If Not IsNothing(xtbBaseCapital.Text) AndAlso Not xtbBaseCapital.Text.Trim = "" AndAlso Decimal.TryParse(xtbBaseCapital.Text.Trim, dBaseCapital) Then
                oADO = New clsADO
                sSql = ""

                ' Invariant formatting keeps a period as the decimal separator, so 1500.5 appears
                ' as "1500.5" in the SQL under any locale. With no WHERE clause, every Details row
                ' gets this value.
                sSql = "UPDATE Details SET BASECAPITAL =" & dBaseCapital.ToString(System.Globalization.CultureInfo.InvariantCulture) & ""
                If oADO.ExecuteNonQuery(sSql, g_sConnStr) Then
                    MsgBox("Base Capital updated Successfully")
                Else
                    MsgBox("Error To Update  Base Capital")
                End If
            Else
                MsgBox("Enter Valid Value in Base Capital")
                xtbBaseCapital.Focus()
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            MsgBox("Error To Update Base Capital")
        End Try
    End Sub
#End Region
End Class
