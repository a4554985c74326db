Imports ClassLibrary
''' <summary>
''' Shows the About and What's New windows through one shared helper, as child windows of the main
''' MDI window. Showing About disables its Help menu entry. The helper's AboutUsclosed event turns
''' that entry back on, so it cannot be reopened from the menu while shown. What's New reads
''' WhatsNew.txt from the application's startup folder.
''' </summary>
Public Module mdlAboutUs

    Public g_sFilePath As String = Application.StartupPath & "\WhatsNew.txt"
    Public WithEvents oclsxUtil As New xAboutUs.clsUtilAboutUs

    Public Sub ShowAboutUs()

        Try
            With oclsxUtil
                .ProductName = g_ProductName
                .ProductVersion = g_ProductVersion
                .ofrmAboutUs.MdiParent = g_oMDIRiskPert
                .ShowAboutUs()
                g_oMDIRiskPert.mnuHelp_AboutUs.Enabled = False
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    Public Sub ShowWhtsNew()
        Try
            With oclsxUtil
                .WhatsNewFilePath = g_sFilePath
                .ofrmWhtsNew.MdiParent = g_oMDIRiskPert
                .ShowWhtsNew()
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub xUtil_AboutUsclosed() Handles oclsxUtil.AboutUsclosed
        g_oMDIRiskPert.mnuHelp_AboutUs.Enabled = True
    End Sub

    Private Sub xUtil_WhatsNewclosed() Handles oclsxUtil.WhatsNewClosed
    End Sub

End Module
