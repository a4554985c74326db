' Handles the clicks of the Tools, MaalPhodo, day-end RMS, Sales MIS, window-layout and Help menus
' of the MDI main form. Each click either opens a child window under this form or runs a one-off
' action. Most handlers build the form, set MdiParent to Me, often disable the menu item that
' opened it, and then call Show. Forms held in global variables such as g_ofrmServerStatus are
' reused across clicks and rebuilt only when they are Nothing or disposed. frmFileImport and
' frmProcess are shared screens whose job is picked by a mode string or a ProcessType given before
' Show. Most handlers catch their own exceptions and pass them to ErrorLog, so a failure stays
' inside the click event.
Imports ClassLibrary
Imports xtb.clsTrade
Imports ClassLibrary.clsUtilities
Imports ClassLibrary.clsValidation
Imports AutoDownload.mdlCommon
Imports xAboutUs.mdlAbout
Imports xAutoProcess.clsAutoProcess
Imports xSPAN.clsAutoProSPAN
Imports UTIL.clsFileImport
Imports ClassLibrary.clsControlsDisable
Imports RMS.clsRiskManagement
Imports xLicence.clsxLicence
Imports xLicence

Partial Public Class MDIRiskPert
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Creates a new export window on every click and leaves the menu item enabled, so several
    ''' export windows can be open at once.
    ''' </summary>
    Private Sub mnuExportData_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuRep_ExportData.Click
        Try
            Dim frm As New frmExportReport
            frm.MdiParent = Me
            frm.Show()

        Catch Ex As Exception

            ErrorLog(Ex)
        End Try
    End Sub


    Private Sub mnuToolsPref_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuTools_Pref.Click

        Try
            Dim frm As New frmPref
            frm.MdiParent = Me
            ' Disabling the item before Show stops a second click from opening another preferences
            ' window.
            mnuTools_Pref.Enabled = False
            frm.Show()

        Catch Ex As Exception

            ErrorLog(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens a fresh base-capital window on each click; no menu item is disabled here.
    ''' </summary>
    Private Sub mnuBaseCapital_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTools_BaseCapital.Click
        Try

            Dim frmBaseCapital As New frmUpdateBaseCapital

            frmBaseCapital.MdiParent = Me
            frmBaseCapital.Show()

        Catch ex As Exception

            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuCoorporateAction_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuTools_CorporateAction.Click
        Try


            Dim frm As New frmCorporateAction
            frm.MdiParent = Me
            ' The corporate-action item is turned off before Show, so only one window opens from
            ' this menu.
            Me.mnuTools_CorporateAction.Enabled = False
            frm.Show()

        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Sub

    Private Sub mnuCorporateActionNew_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim frm As New frmCorporateActionNew
            frm.MdiParent = Me
            frm.Show()

        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Sub


    Private Sub mnuCorporateActionEQ_Click(ByVal sender As Object, ByVal e As EventArgs)


        Try
            Dim frm As New frmCorporateActEQ
            frm.MdiParent = Me
            frm.Show()

        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Sub

    Private Sub mnuPayoutProcessDate_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try

            ' The constructor argument "Payout" is the mode string that tells the shared import
            ' form which import to run.
            Dim frm As New frmFileImport("Payout")

            Me.mnuFile_DailyImport.Enabled = False
            frm.MdiParent = Me
            ' The form is given mnuFile_DailyImport, the item just disabled here, not a Payout
            ' item of its own.
            frm.MDIMenuItem = Me.mnuFile_DailyImport
            frm.Text = "Payout"
            frm.Show()

        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Sub

    Private Sub mnuTools_RMMaster_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuTools_RMMaster.Click
        Try
            ' Runs in "SRMMASTER" mode. It disables and hands over mnuSalesMIS_Import, which the
            ' kit-series and Sales MIS import handlers also use, so that one item goes grey while
            ' any of these import windows opens.
            Dim frm As New frmFileImport("SRMMASTER")
            Me.mnuSalesMIS_Import.Enabled = False
            frm.MdiParent = Me
            frm.MDIMenuItem = Me.mnuSalesMIS_Import
            frm.Text = "Files Import for Sales MIS"
            frm.Show()
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Sub


    Private Sub mnuTools_SalesMIS_KitSeries_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuTools_SalesMIS_KitSeries.Click
        Try
            Dim frm As New frmFileImport("SKITSERIES")
            Me.mnuSalesMIS_Import.Enabled = False
            frm.MdiParent = Me
            frm.MDIMenuItem = Me.mnuSalesMIS_Import
            frm.Text = "Files Import for Sales MIS"
            frm.Show()
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Sub

    Private Sub mnuTools_RevertProcess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try

            ' Runs in "REVERTPROCESS" mode but keeps the "Payout" caption and the daily-import
            ' menu item.
            Dim frm As New frmFileImport("REVERTPROCESS")

            Me.mnuFile_DailyImport.Enabled = False
            frm.MdiParent = Me
            frm.MDIMenuItem = Me.mnuFile_DailyImport
            frm.Text = "Payout"
            frm.Show()

        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Sub

    Private Sub mnuTools_UpdateClient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTools_UpdateClient.Click
        Try
            ' Calls ReleaseNewVersion with True; no form is opened.
            mdlCommon.ReleaseNewVersion(True)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuSendMsgAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTools_SendMsgAll.Click
        Try
            ' The item is disabled before the instance check, so it is grey even when an existing
            ' window is reused.
            Me.mnuTools_SendMsgAll.Enabled = False
            If IsNothing(g_objfrmSendMsgAll) OrElse g_objfrmSendMsgAll.IsDisposed Then
                ' My.Forms.frmSendMsg gives the project's default instance. Storing it globally
                ' lets later clicks show the same window until it is disposed.
                g_objfrmSendMsgAll = My.Forms.frmSendMsg
            End If
            g_objfrmSendMsgAll.MdiParent = Me
            g_objfrmSendMsgAll.Show()

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuDetailTableupdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTools_DetailTableupdate.Click
        Try

            ' A new detail-table update window is created on each click.
            Dim frmDetailUpdate As New frmUpdateDetailTable
            frmDetailUpdate.MdiParent = Me
            frmDetailUpdate.Show()

        Catch ex As Exception

            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuFileUploadStatus_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuTools_FileUploadStatus.Click
        Try
            With New frmProcess
                .MdiParent = Me
                ' CurrProcess is assigned before Show, so the shared process form has its mode
                ' when it appears.
                .CurrProcess = frmProcess.ProcessType.FileUploadStatus
                .Show()
            End With

            ' This item is disabled after Show, unlike most handlers, so if Show throws the item
            ' stays enabled.
            mnuTools_FileUploadStatus.Enabled = False


        Catch Ex As Exception

            ErrorLog(Ex)
        End Try
    End Sub

    Private Sub mnuTools_FOSettlement_Click(sender As Object, e As EventArgs) Handles mnuTools_FOSettlement.Click
        Try
            ' The settlement-rate form is kept in a global and rebuilt only when it is missing or
            ' disposed. Reopening it after closing gives a new instance.
            If g_ofrmFNOSettlementRate Is Nothing OrElse g_ofrmFNOSettlementRate.IsDisposed Then
                g_ofrmFNOSettlementRate = New frmFNOSettlementRate
            End If
            With g_ofrmFNOSettlementRate
                .MdiParent = Me
                .Show()
                mnuTools_FOSettlement.Enabled = False
            End With

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuTools_AdminUtils_RefreshDatabaseConnection_Click(sender As Object, e As EventArgs) Handles mnuTools_AdminUtils_RefreshDatabaseConnection.Click
        Try
            With New clsConnStr
                ' Reads the connection string again from the UDL file at g_sUDL_FILE_FULLPATH, so
                ' edits to that file take effect without a restart.
                g_sConnStr = .GetConnectionString(g_sUDL_FILE_FULLPATH)
            End With
            ' The SPAN and RMS modules keep their own connection-string variables. Each one must
            ' be given the new value, or it keeps using the old string.
            xSPAN.mdlCommon.g_sSpanConnStr = mdlCommon.g_sConnStr
            RMS.mdlSPANNEW.g_sConnStr = mdlCommon.g_sConnStr
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuTools_AdminUtil_RefreshMenus_Click(sender As Object, e As EventArgs) Handles mnuTools_AdminUtil_RefreshMenus.Click
        Try
            ' Runs the menu activation again, so menu enabled states are worked out anew from the
            ' current conditions.
            ActivateMenus()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuTools_LogoutUser_Click(sender As Object, e As EventArgs) Handles mnuTools_LogoutUser.Click
        Try

            ' A new logout window opens on each click.
            With New frmLogout
                .MdiParent = Me
                .Show()
            End With


        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuTools_RegisterLicence_Click(sender As Object, e As EventArgs) Handles mnuTools_RegisterLicence.Click
        Try
        Catch Ex As Exception

            ErrorLog(Ex)
        End Try
    End Sub


    Private Sub mnuMPOnline_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuMaalPhodo_Online.Click

        Try
            Dim frm As New frmMaalPhodo

            frm.MdiParent = Me
            ' Disabled before Show so a second click cannot open another MaalPhodo window.
            Me.mnuMaalPhodo_Online.Enabled = False
            frm.Show()

        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Sub

    Private Sub mnuCreateMaalFodoFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuMaalPhodo_CreateMaalFodoFile.Click
        Try
            ' Create and EvlaLia share this one global form, so both menus show the same
            ' instance. Each handler disables only its own menu item.
            If IsNothing(g_ofrmCreateMaalFodoFile) OrElse g_ofrmCreateMaalFodoFile.IsDisposed = True Then
                g_ofrmCreateMaalFodoFile = New frmCreateMaalFodo
            End If

            g_ofrmCreateMaalFodoFile.MdiParent = Me
            Me.mnuMaalPhodo_CreateMaalFodoFile.Enabled = False
            g_ofrmCreateMaalFodoFile.Show()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuMaalFodoEvlaLia_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuMaalPhodo_EvlaLia.Click
        Try
            ' If the Create menu has already built the shared window, this click just reattaches
            ' and shows it. It turns off only the EvlaLia item.
            If IsNothing(g_ofrmCreateMaalFodoFile) OrElse g_ofrmCreateMaalFodoFile.IsDisposed = True Then
                g_ofrmCreateMaalFodoFile = New frmCreateMaalFodo
            End If

            g_ofrmCreateMaalFodoFile.MdiParent = Me
            Me.mnuMaalPhodo_EvlaLia.Enabled = False
            g_ofrmCreateMaalFodoFile.Show()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuFileDlyImport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuDER_FileDlyImport.Click
        Try

            ' "DailyImport" mode is the one import here with its own menu item,
            ' mnuDER_FileDlyImport.
            Dim frm As New frmFileImport("DailyImport")

            Me.mnuDER_FileDlyImport.Enabled = False
            frm.MdiParent = Me
            frm.MDIMenuItem = Me.mnuDER_FileDlyImport
            frm.Text = "Daily Import"
            frm.Show()

        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Sub


    Private Sub mnuDERImportFiles_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuDER_ImportFiles.Click
        Try

            ' "DayEndRMS" mode uses mnuFile_DailyImport, the same item the Payout and revert
            ' handlers use.
            Dim frm As New frmFileImport("DayEndRMS")

            Me.mnuFile_DailyImport.Enabled = False
            frm.MdiParent = Me
            frm.MDIMenuItem = Me.mnuFile_DailyImport
            frm.Text = "Files Import for Day-End RMS"
            frm.Show()

        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Sub

    Private Sub mnuDERProc1_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try

            ' Opens the shared process form in ValidateProcess mode. No menu item is disabled, so
            ' each click opens another window.
            With New frmProcess
                .MdiParent = Me
                .CurrProcess = frmProcess.ProcessType.ValidateProcess
                .Show()
            End With


        Catch Ex As Exception
            Me.Cursor = Cursors.Default
            ErrorLog(Ex)
        End Try
    End Sub

    Private Sub MnuDER_GenerateFiles_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuDER_GenerateFiles.Click
        Try
            With New frmProcess
                .MdiParent = Me
                ' Same as the validation handler but in GenerateFile mode.
                .CurrProcess = frmProcess.ProcessType.GenerateFile
                .Show()
            End With


        Catch Ex As Exception
            Me.Cursor = Cursors.Default
            ErrorLog(Ex)
        End Try
    End Sub

    Private Sub mnuDER_MgnPro_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuDER_MgnPro.Click
        Try
            With New frmProcess
                .MdiParent = Me
                ' Same pattern in DayEndProcess mode.
                .CurrProcess = frmProcess.ProcessType.DayEndProcess
                .Show()
            End With


        Catch Ex As Exception
            Me.Cursor = Cursors.Default
            ErrorLog(Ex)
        End Try
    End Sub

    Private Sub mnuDER_ZeroBalProcess_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuDER_ZeroBalProcess.Click
        Try

            ' Both zero-balance processes run one after the other on the UI thread, with a wait
            ' cursor in the meantime. If the equity step throws, the commodity step is skipped and
            ' the Catch puts the cursor back.
            Me.Cursor = Cursors.WaitCursor
            EquityZeroLedBalProcess()
            CommodityZeroLedBalProcess()
            Me.Cursor = Cursors.Default

        Catch Ex As Exception
            ErrorLog(Ex)
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub mnuImportSales_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSalesMIS_Import.Click
        Try
            ' "SalesMIS" mode; this item is also the one the RM master and kit-series imports
            ' disable.
            Dim frm As New frmFileImport("SalesMIS")

            Me.mnuSalesMIS_Import.Enabled = False
            frm.MdiParent = Me
            frm.MDIMenuItem = Me.mnuSalesMIS_Import
            frm.Text = "Files Import for Sales MIS"
            frm.Show()

        Catch Ex As Exception

            ErrorLog(Ex)
        End Try
    End Sub

    Private Sub CascadeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CascadeToolStripMenuItem.Click
        ' LayoutMdi arranges every open MDI child of this form; the three handlers below differ
        ' only in the MdiLayout value.
        LayoutMdi(MdiLayout.Cascade)
    End Sub

    Private Sub TileVerticleToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TileVerticalToolStripMenuItem.Click
        LayoutMdi(MdiLayout.TileVertical)
    End Sub

    Private Sub TileHorizontalToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TileHorizontalToolStripMenuItem.Click
        LayoutMdi(MdiLayout.TileHorizontal)
    End Sub

    Private Sub ArrangeIconsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ArrangeIconsToolStripMenuItem.Click
        LayoutMdi(MdiLayout.ArrangeIcons)
    End Sub
    Private Sub mnuHelp_ServerStatus_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelp_ServerStatus.Click
        Try
            ' The server-status window is a global single instance, rebuilt only when missing or
            ' disposed.
            If IsNothing(g_ofrmServerStatus) OrElse g_ofrmServerStatus.IsDisposed = True Then
                g_ofrmServerStatus = New frmServerStatus
            End If
            g_ofrmServerStatus.MdiParent = Me
            ' Disables the item through the global g_oMDIRiskPert, not Me. That reaches this
            ' form's item only when the global refers to this form.
            g_oMDIRiskPert.mnuHelp_ServerStatus.Enabled = False
            g_ofrmServerStatus.Show()
            ' The location is set after Show, and the dashboard handler moves this window back to
            ' the same point.
            g_ofrmServerStatus.Location = New Point(1070, 0)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuHelp_ServerUploadHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelp_ServerUploadHelp.Click
        Try

            ' Builds the help path under the application's startup folder.
            Dim sFile As String = Application.StartupPath & "\help\help.pdf"
            ' Process.Start opens the PDF in the system's associated viewer. A missing file or a
            ' missing viewer throws, and the error is logged.
            System.Diagnostics.Process.Start(sFile)
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Sub

    Private Sub mnuHelp_Licence_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelp_Licence.Click
        Try
            With New clsxLicence
                ' Shows the licence form, passing True.
                .ShowLicFrm(True)
            End With

        Catch Ex As Exception
            ErrorLog(Ex)

        End Try
    End Sub

    Private Sub mnuHelp_ViewLogs_Server_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelp_ViewLogs_Server.Click
        Try
            If g_ofrmServerLog Is Nothing OrElse g_ofrmServerLog.IsDisposed = True Then
                g_ofrmServerLog = New frmLog
            End If
            g_ofrmServerLog.MdiParent = Me
            Me.mnuHelp_ViewLogs_Server.Enabled = False
            ' The title is set before the file check, so a window that is never shown still
            ' carries it.
            g_ofrmServerLog.Text = "Server Log"

            ' The log form reports which file it would display, and that path decides whether it
            ' is shown.
            Dim sFile As String = g_ofrmServerLog.getLogPath()

            If System.IO.File.Exists(sFile) Then
                g_ofrmServerLog.Show()
            Else

                ' When there is no log file, the form is not shown. SetMenuStatus(True) is called
                ' on it instead.
                MsgBox(" No Server Log File Available ")
                g_ofrmServerLog.SetMenuStatus(True)
            End If
        Catch Ex As Exception

            ErrorLog(Ex)
        End Try
    End Sub

    Private Sub mnuHelp_ViewLogs_Error_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelp_ViewLogs_Error.Click
        Try
            ' Same flow as the server log but with its own global form, so both log windows can be
            ' open together.
            If g_ofrmErrorLog Is Nothing OrElse g_ofrmErrorLog.IsDisposed = True Then
                g_ofrmErrorLog = New frmLog
            End If

            g_ofrmErrorLog.MdiParent = Me
            Me.mnuHelp_ViewLogs_Error.Enabled = False
            g_ofrmErrorLog.Text = "Error Log"

            Dim sFile As String = g_ofrmErrorLog.getLogPath()

            If System.IO.File.Exists(sFile) Then
                g_ofrmErrorLog.Show()
            Else

                ' Missing-file branch: a message, then SetMenuStatus(True) on the form that was
                ' not shown.
                MsgBox(" No Error Log File Available ")
                g_ofrmErrorLog.SetMenuStatus(True)
            End If
        Catch Ex As Exception

            ErrorLog(Ex)
        End Try
    End Sub

    Public Sub mnuHelp_SysInfoDasshBoard_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelp_SysInfoDasshBoard.Click
        Try

            ' The dashboard form is a global single instance, rebuilt only when missing or
            ' disposed.
            If IsNothing(g_oFrmCPU) OrElse g_oFrmCPU.IsDisposed Then
                g_oFrmCPU = New Form1
            End If
            g_oFrmCPU.MdiParent = Me
            mnuHelp_SysInfoDasshBoard.Enabled = False
            g_oFrmCPU.Show()
            ' After the dashboard is shown, an existing server-status window is moved back to its
            ' fixed position.
            If g_ofrmServerStatus IsNot Nothing Then
                g_ofrmServerStatus.Location = New Point(1070, 0)
            End If
            ' g_oSysInfoHelp is set only after the dashboard has shown without throwing.
            g_oSysInfoHelp = True
        Catch Ex As Exception

            ErrorLog(Ex)
        End Try
    End Sub

End Class
