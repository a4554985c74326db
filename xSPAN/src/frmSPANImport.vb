Imports ClassLibrary.mdlCommon
''' <summary>
''' The chooser clsSPANIMPORT shows: one line per host SPAN import menu item; Import (or a double
''' click) clicks the chosen item and closes the chooser.
''' </summary>
Public Class frmSPANImport
    Public Event ImportOpened()
    Public Event ErrorinOpening()
    Private m_lstMenus As List(Of ToolStripMenuItem)

    Public Sub New(ByVal lstMenus As List(Of ToolStripMenuItem))
        InitializeComponent()
        m_lstMenus = lstMenus
        For Each mnu As ToolStripMenuItem In lstMenus
            lstImports.Items.Add(mnu.Text.Replace("&", ""))
        Next
        If lstImports.Items.Count > 0 Then lstImports.SelectedIndex = 0
    End Sub

    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click, lstImports.DoubleClick
        Try
            If lstImports.SelectedIndex < 0 Then Exit Sub
            m_lstMenus(lstImports.SelectedIndex).PerformClick()
            RaiseEvent ImportOpened()
            Me.Close()
        Catch ex As Exception
            ErrorLog(ex)
            RaiseEvent ErrorinOpening()
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
