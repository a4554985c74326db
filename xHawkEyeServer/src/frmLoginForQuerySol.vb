' Guards the query solution screen with a password. The button starts disabled and is enabled by a
' keystroke, and a click compares the entry with the stored password. A match closes the form and
' opens the query solution. Closing the form for any reason re-enables the main window's menu
' entry.
Imports ClassLibrary.mdlCommon
Imports xHawkEyeServer.mdlCommon
Imports ClassLibrary.mdlStructure
Imports ClassLibrary.clsMain
Public Class frmLoginForQuerySol
    Public sPassword As String = "<QUERY_SOLUTION_PASSWORD>"


    Private Sub frmLoginForQuerySol_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            Me.Dispose()
            g_oMDIRiskPert.mnuRep_QuerySol.Enabled = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmLoginForQuerySol_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Starts disabled so a click cannot happen before any key has been pressed in the
            ' password box.
            btnClick.Enabled = False
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Function IsValidatePwd(ByVal sPswd As String) As Boolean
        Try
            ' Whitespace-only input counts as blank, prompts the user and returns False; an
            ' exception is logged and also yields False.
            If sPswd.Trim = "" Then
                MsgBox("Please Enter Password", MsgBoxStyle.OkOnly)
                Return False
            End If
            Return True
        Catch ex As Exception
            ErrorLog(ex)
            Return False
        End Try
    End Function

    Private Sub xtbPswd_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles xtbPswd.KeyDown
        Try
            ' Any key except Enter enables the button, even one that leaves the text unchanged.
            If e.KeyCode <> Keys.Enter Then btnClick.Enabled = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnClick_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClick.Click
        Try
            Dim oFuncResponse As New FuncResponse
            ' Both sides are trimmed, so surrounding spaces in the entry are ignored.
            If Me.xtbPswd.Text.Trim = Me.sPassword.Trim Then
                MsgBox("Login Sucessfully")
                Me.Close()
                ShowQuerySolution()
                Exit Sub
            Else
                MsgBox("Entered Wrong Password")
                xtbPswd.Focus()
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

End Class
