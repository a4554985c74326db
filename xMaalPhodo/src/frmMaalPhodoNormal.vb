Imports System.Data.SqlClient

''' <summary>
''' Maal Phodo Normal (server menu Maal Phodo > Maal Phodo Normal): shows a client's open
''' positions as the normal maal phodo reads them (Proc_MaalFodoClientPosition, the procedure the
''' server's maal phodo uses for the normal type), from the database ConnStr names.
''' </summary>
Public Class frmMaalPhodoNormal

    Public Property ConnStr() As String = ""

    Private Sub btnShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShow.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            dgvPositions.DataSource = Nothing
            If txtClientCode.Text.Trim = "" Then
                MsgBox("Kindly enter the client code")
                Exit Sub
            End If
            dgvPositions.DataSource = GetClientPosition(txtClientCode.Text.Trim)
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Function GetClientPosition(ByVal sClientCode As String) As DataTable
        Dim dt As New DataTable
        Using cn As New SqlConnection(ConnStr)
            Using cmd As New SqlCommand("Proc_MaalFodoClientPosition", cn)
                cmd.CommandType = CommandType.StoredProcedure
                cmd.Parameters.Add("@ClientCode", SqlDbType.VarChar).Value = sClientCode
                Using da As New SqlDataAdapter(cmd)
                    da.Fill(dt)
                End Using
            End Using
        End Using
        Return dt
    End Function

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
