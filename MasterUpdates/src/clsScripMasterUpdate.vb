' Opens the master import form and passes its events on to whoever holds this object.
' ShowScripMasterImportForm creates a new form in the global g_ofrmMastImport, makes it an MDI
' child when MdiForm is a container, hooks its three events and shows it. The on-handlers simply
' re-raise those events as this class's own. MdiForm must be set first; otherwise the
' IsMdiContainer check throws, the error is logged and no form is shown.
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.clsCommon
Public Class clsScripMasterUpdate
    Dim m_sConnStr As String
    Dim m_tsmCallerMenu As ToolStripMenuItem
    Dim m_mdiParent As Form
    Public Event UploadedSuccessfully()
    Public Event ErrorinUploading()
    Public Event FormClosed()
    Public Event EchoMsg()

    Public Property ConnectionString() As String
        Get
            Return m_sConnStr
        End Get
        Set(ByVal value As String)
            m_sConnStr = value
            g_sScripConnStr = value 'global connection string used for all forms
        End Set
    End Property

    Public Property CallerMenu() As ToolStripMenuItem
        Set(ByVal value As ToolStripMenuItem)
            m_tsmCallerMenu = value
        End Set
        Get
            Return m_tsmCallerMenu
        End Get
    End Property

    Public Property MdiForm() As Form
        Get
            Return m_mdiParent
        End Get
        Set(ByVal value As Form)
            m_mdiParent = value
        End Set
    End Property


    Public Sub ShowScripMasterImportForm()
        Try
            ' Each call replaces the global reference with a fresh form, so the handlers are
            ' attached only to the newest one.
            g_ofrmMastImport = New frmMasterImport
            With g_ofrmMastImport
                If m_mdiParent.IsMdiContainer Then
                    .MdiParent = m_mdiParent
                End If
                .ShowInTaskbar = True
                AddHandler g_ofrmMastImport.FormClosed, AddressOf onFormClosed
                AddHandler g_ofrmMastImport.UploadedSuccessfully, AddressOf onUploadedSuccessfully
                AddHandler g_ofrmMastImport.ErrorinUploading, AddressOf onErrorinUploading

                .Show()
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub onFormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        Try
            RaiseEvent FormClosed()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub onUploadedSuccessfully()
        Try
            RaiseEvent UploadedSuccessfully()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub onErrorinUploading()
        Try
            RaiseEvent ErrorinUploading()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

End Class
