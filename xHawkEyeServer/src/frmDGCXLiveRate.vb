Imports System.IO
Imports xHawkEyeStructures.Custom
''' <summary>
''' Masters > DGCX Live Rate and IPSTA Live Rate: the chosen rate file is loaded through
''' clsUploadFile.FileToTable into the table of the type in UploadView (DGCXLiveRate or
''' IPSTALiveRate), whose PROC_&lt;table&gt;UploadNew then applies the rates. Closing the form turns
''' the menu item back on.
''' </summary>
Public Class frmDGCXLiveRate

    Private m_UploadView As eUploadType = eUploadType.DGCX

    Public Property UploadView() As eUploadType
        Get
            Return m_UploadView
        End Get
        Set(ByVal value As eUploadType)
            m_UploadView = value
        End Set
    End Property

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Try
            Using ofd As New OpenFileDialog
                ofd.Filter = "Rate Files (*.csv;*.txt)|*.csv;*.txt|All Files (*.*)|*.*"
                If ofd.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    txtFilePath.Text = ofd.FileName
                End If
            End Using
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnUpload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpload.Click
        Try
            If txtFilePath.Text.Trim = "" OrElse Not File.Exists(txtFilePath.Text.Trim) Then
                MsgBox(" Please select the rate file ")
                Exit Sub
            End If
            Dim eSeg As ExchSegment = IIf(m_UploadView = eUploadType.IPSTA, ExchSegment.IPSTA, ExchSegment.DGCEX)
            Dim objUploadFile As New clsUploadFile("*", m_UploadView.ToString & "LiveRate", Me.Text, txtFilePath.Text.Trim, g_sConnStr, eSeg)
            Me.Cursor = Cursors.WaitCursor
            If objUploadFile.FileToTable() Then
                lblStatus.Text = Me.Text & " - Uploaded " & objUploadFile.Count & " rates"
            Else
                lblStatus.Text = objUploadFile.ErrMsg
            End If
        Catch ex As Exception
            ErrorLog(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub frmDGCXLiveRate_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            If m_UploadView = eUploadType.IPSTA Then
                g_oMDIRiskPert.mnuMast_IPSTALiveRate.Enabled = True
            Else
                g_oMDIRiskPert.mnuMast_DGCXLiveRate.Enabled = True
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
End Class
