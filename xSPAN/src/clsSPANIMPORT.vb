Imports ClassLibrary.mdlCommon
''' <summary>
''' "Span Imports" (xHawkEyeServer Masters menu, MDIRiskPert.AutoDownloadAndSpanUpload). Opens a chooser of the host's own per-exchange
''' SPAN import menu items (Text "... SPAN Import" in the menu strip that holds CallerMenu) and clicks
''' the chosen one, so the host's SPAN file import and reader do the import; this library keeps no
''' reader of its own. CallerMenu stays disabled while the chooser is open; the host re-enables it on
''' FormClosed.
''' </summary>
Public Class clsSPANIMPORT
    Dim m_sConnStr As String
    Dim m_tsmCallerMenu As ToolStripMenuItem
    Dim m_mdiParent As Form
    Private WithEvents m_frmSPANImport As frmSPANImport
    Public Event UploadedSuccessfully()
    Public Event ErrorinUploading()
    Public Event FormClosed()

    Public Property ConnectionString() As String
        Get
            Return m_sConnStr
        End Get
        Set(ByVal value As String)
            m_sConnStr = value
        End Set
    End Property

    Public Property CallerMenu() As ToolStripMenuItem
        Get
            Return m_tsmCallerMenu
        End Get
        Set(ByVal value As ToolStripMenuItem)
            m_tsmCallerMenu = value
        End Set
    End Property

    Public Property MdiForm() As Form
        Get
            Return m_mdiParent
        End Get
        Set(ByVal value As Form)
            m_mdiParent = value
        End Set
    End Property

    ''' <summary>Lists the SPAN import items the user can click now (rights applied: Available and Enabled).</summary>
    Public Sub ShowScripMasterImportForm()
        Try
            Dim oStrip As ToolStrip = m_mdiParent.MainMenuStrip
            If Not m_tsmCallerMenu Is Nothing Then
                Dim oItem As ToolStripItem = m_tsmCallerMenu
                While Not oItem.OwnerItem Is Nothing
                    oItem = oItem.OwnerItem
                End While
                oStrip = oItem.Owner
            End If
            Dim lstMenus As New List(Of ToolStripMenuItem)
            AddSpanImports(oStrip.Items, lstMenus)

            m_frmSPANImport = New frmSPANImport(lstMenus)
            If m_mdiParent.IsMdiContainer Then m_frmSPANImport.MdiParent = m_mdiParent
            If Not m_tsmCallerMenu Is Nothing Then m_tsmCallerMenu.Enabled = False
            m_frmSPANImport.Show()
        Catch ex As Exception
            ErrorLog(ex)
            RaiseEvent ErrorinUploading()
        End Try
    End Sub

    Private Sub AddSpanImports(ByVal oItems As ToolStripItemCollection, ByVal lstMenus As List(Of ToolStripMenuItem))
        For Each oItem As ToolStripItem In oItems
            Dim mnu As ToolStripMenuItem = TryCast(oItem, ToolStripMenuItem)
            If mnu Is Nothing OrElse Not mnu.Available Then Continue For
            If mnu.HasDropDownItems Then
                AddSpanImports(mnu.DropDownItems, lstMenus)
            ElseIf Not mnu Is m_tsmCallerMenu AndAlso mnu.Enabled AndAlso If(mnu.Text, "").Replace("&", "").ToUpper.Contains("SPAN IMPORT") Then
                lstMenus.Add(mnu)
            End If
        Next
    End Sub

    Private Sub m_frmSPANImport_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles m_frmSPANImport.FormClosed
        RaiseEvent FormClosed()
    End Sub

    Private Sub m_frmSPANImport_ImportOpened() Handles m_frmSPANImport.ImportOpened
        RaiseEvent UploadedSuccessfully()
    End Sub

    Private Sub m_frmSPANImport_ErrorinOpening() Handles m_frmSPANImport.ErrorinOpening
        RaiseEvent ErrorinUploading()
    End Sub
End Class
