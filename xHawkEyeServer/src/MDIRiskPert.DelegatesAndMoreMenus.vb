' Handles the main window's menu clicks that open child forms, start imports, reloads, exports and
' automatic downloads, and carry out maintenance such as refreshing in-memory lookups, reindexing
' and clearing working folders. Most form-opening handlers follow one pattern: create a new child
' form, make this window its MdiParent, disable the menu item that launched it and show the form,
' so the item stays greyed out until other code enables it again, as the two upload callbacks
' below do for the import menu. Import, reload and export handlers pass segment codes and captions
' on to the class's shared helpers rather than doing the work here. Every handler wraps its body
' in Try/Catch and sends any exception to ErrorLog, so a failure is logged instead of reaching the
' UI thread.
Imports xHawkEyeDataLayer.DBLayer
Imports ClassLibrary.mdlCommon
Imports xHawkEyeStructures.Custom
Imports xSPAN.mdlSPAN
Imports System.IO


Partial Public Class MDIRiskPert
    Inherits System.Windows.Forms.Form

#Region "Delegate declaration"
    ''' <summary>
    ''' Delegate types whose parameter lists match the class's span, menu-building, auto-process and
    ''' echo routines, so those routines can be handed around as callbacks, for example to
    ''' Control.Invoke.
    ''' </summary>
    Private Delegate Sub dgupdateInitialSpan(ByVal bInitialSpan As Boolean)
    Private Delegate Sub dggetSubMenus(ByVal oMenu As ToolStripItem, ByVal RightsAssigned As String)
    Private Delegate Sub dggetSubMenus1(ByVal oMenu As ToolStripItem, ByVal iAppID As Integer)
    Private Delegate Sub dgSetMenusBasedOnRights(ByVal Rightsassigned As String)
    Private Delegate Sub dgStartAutoProcess(ByVal sSegment As String, ByVal seg As ExchSegment)
    Private Delegate Sub dg_EchoMsg(ByVal Key As String, ByVal Msg As String)
    Private Delegate Sub dg_EchoProcess(ByVal Key As String, ByVal value As Integer, ByVal TotBytes As Long, ByVal BytesRecd As Long)
    Private Delegate Sub dg_ActivateMenus()
    Private Delegate Sub dgCreateMenus(ByVal dtMenus As DataTable)
    Private Delegate Sub dgGetMenusBasedOnRights(ByVal iAppID As Integer)

#End Region

    ''' <summary>
    ''' Called when an upload succeeds: re-enables the import menu and, only when the global
    ''' server-status form exists, records the Span stage on it and asks it to redraw; the null
    ''' check keeps this working when that form was never opened.
    ''' </summary>
    Public Sub onUploadedSuccessfullySPAN()
        Try
            Me.mnuMast_SpanImports.Enabled = True
            If Not IsNothing(g_ofrmServerStatus) Then
                g_ofrmServerStatus.SRVStatus = frmServerStatus.UpdateSRVStatus.Span
                g_ofrmServerStatus.ServerStatusUpdate()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Failure counterpart of the method above: it only re-enables the import menu so the user can
    ''' retry, and it posts nothing to the server-status form.
    ''' </summary>
    Public Sub onErrorinUploadingSPAN()
        Try
            Me.mnuMast_SpanImports.Enabled = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub SearchDataToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRep_SearchData.Click
        Try
            Dim ofrmSearch As New frmSearch
            ofrmSearch.MdiParent = Me
            'Disabling Searcdata menu
            Me.mnuRep_SearchData.Enabled = False
            ofrmSearch.Show()

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub mnuRBIRefRate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTools_RBIRefRate.Click
        Try
            Dim ofrmRBIRefRate As New frmRBIRefRate
            ofrmRBIRefRate.MdiParent = Me
            Me.mnuTools_RBIRefRate.Enabled = False
            ofrmRBIRefRate.Show()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuBaseCapitalUpdation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTools_BaseCapitalUpdation.Click
        Try
            Dim ofrmBaseCapital As New frmBaseCapitalUpdate
            ofrmBaseCapital.MdiParent = Me
            Me.mnuTools_BaseCapitalUpdation.Enabled = False
            ofrmBaseCapital.Show()
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub
    Private Sub mnuPledgeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTools_PledgeSettings.Click
        Try
            Dim ofrmPledgeSettings As New frmPledgeSettings
            ofrmPledgeSettings.MdiParent = Me
            ' Setting Text here replaces whatever caption the form's designer gave it.
            ofrmPledgeSettings.Text = "Pledge Settings"
            Me.mnuTools_PledgeSettings.Enabled = False
            ofrmPledgeSettings.Show()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub mnuCDEquiFundTrfDay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTools_CDEquiFundTrfDay.Click
        Try
            Dim ofrmFundTrfDayUpdate As New frmFundTrfDayUpdate
            ofrmFundTrfDayUpdate.MdiParent = Me
            Me.mnuTools_CDEquiFundTrfDay.Enabled = False
            ofrmFundTrfDayUpdate.Show()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub mnuAutoSaveUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTools_AutoSaveUpdate.Click
        Try
            Dim ofrmAutoSave As New frmAutoSaveUpdate
            ofrmAutoSave.MdiParent = Me
            Me.mnuTools_AutoSaveUpdate.Enabled = False
            ofrmAutoSave.Show()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub mnuZoneRemarks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTools_ZoneRemarks.Click
        Try
            ' Same create, disable and show sequence as the other Tools handlers; the menu item
            ' stays disabled after the form opens.
            Dim ofrmZoneDALNELIX As New frmZoneDALNELIX
            If ofrmZoneDALNELIX Is Nothing OrElse ofrmZoneDALNELIX.IsDisposed Then
                ofrmZoneDALNELIX = New frmZoneDALNELIX
            End If
            ofrmZoneDALNELIX.MdiParent = Me
            Me.mnuTools_ZoneRemarks.Enabled = False
            ofrmZoneDALNELIX.Show()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub mnuOnlineSMSFileGeneration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTools_OnlineSMSFileGeneration.Click
        Try
            Dim ofrmSMSFileGeneration As New frmSMSFileGeneration
            If ofrmSMSFileGeneration Is Nothing OrElse ofrmSMSFileGeneration.IsDisposed Then
                ofrmSMSFileGeneration = New frmSMSFileGeneration
            End If
            ofrmSMSFileGeneration.MdiParent = Me
            Me.mnuTools_OnlineSMSFileGeneration.Enabled = False
            ofrmSMSFileGeneration.Show()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub mnuSPANBSEImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMast_SPANImport_BSEFNO.Click
        Try
            ' Exposure margins are updated before the import dialog opens, so that work is
            ' finished before any file is chosen; the trailing False is passed to
            ' DispFileImpScripMast unchanged.
            SpanFile.UpdateExposureMarginBSE()
            DispFileImpScripMast(Me.mnuMast_SPANImport_BSEFNO, "BF", "SPAN BSE FNO", "MASTERUPDATE", "SPANBF", False)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub mnuSPANBSESX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMast_SPANImport_BSECurr.Click
        Try
            SpanFile.UpdateExposureMarginNSECurr()
            ' Uses the same DispFileImpScripMast call shape as the handler above, differing only
            ' in the menu item, segment code, caption and key.
            DispFileImpScripMast(Me.mnuMast_SPANImport_BSECurr, "BU", "SPAN BSE SX", "MASTERUPDATE", "SPANBU", False)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuReloadMCXSXCash_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_ReloadTrades_MCXSXCash.Click
        Try
            ' The segment code passed to StartReloadTrades selects what is reloaded; the Catch
            ' puts the cursor back to the default before logging, so a failed reload does not
            ' leave the pointer changed.
            StartReloadTrades("MTN")
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub mnuReloadMCXSXFNO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_ReloadTrades_MCXSXFNO.Click
        Try
            StartReloadTrades("MTD")
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub mnu_File_ReloadMemory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_ReloadMemory.Click
        Try
            Dim sSelStr As String
            Dim dtScripListMCX As DataTable
            ' Reads with the nolock hint, so the query takes no shared locks and can return rows
            ' that other sessions have not yet committed.
            sSelStr = "SELECT name,underlying From Scripmastermcx with(nolock) where exchtype='M'"
            Dim oDataLayer As ClassLibrary.clsADO = New ClassLibrary.clsADO
            dtScripListMCX = oDataLayer.GetDataTable(sSelStr, g_sConnStr)
            ' A Nothing or empty result skips the merge entirely, but the rate reload and the
            ' confirmation message still run.
            If Not IsNothing(dtScripListMCX) AndAlso dtScripListMCX.Rows.Count > 0 Then
                For i As Integer = 0 To dtScripListMCX.Rows.Count - 1
                    ' Keys and values are both stored upper-cased. For example, a row with Name
                    ' "abc" and underlying "x" adds key "ABC" with value "X" when the key is new.
                    If Not g_htScripMaster.Contains(dtScripListMCX.Rows(i).Item("Name").ToString.ToUpper) Then
                        g_htScripMaster.Add(dtScripListMCX.Rows(i).Item("Name").ToString.ToUpper, dtScripListMCX.Rows(i).Item("underlying").ToString.ToUpper)
                    Else
                        ' For an existing key, an empty underlying keeps the stored value while a
                        ' non-empty one overwrites it; keys no longer returned by the query are
                        ' never removed, so the refresh only adds or updates.
                        If Not dtScripListMCX.Rows(i).Item("underlying").ToString.ToUpper = "" Then
                            g_htScripMaster.Item(dtScripListMCX.Rows(i).Item("Name").ToString.ToUpper) = dtScripListMCX.Rows(i).Item("underlying").ToString.ToUpper
                        End If
                    End If
                Next
            End If
            oDataLayer = Nothing
            ' Rates are reloaded after the lookup merge, and "Memory Refreshed" appears only when
            ' neither step throws.
            xSPAN.mdlCommon.LoadRBIRefRate2Memory()
            MsgBox("Memory Refreshed")
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuReindexing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Reindexing.Click
        Try
            Dim oDatalayer As New ClassLibrary.clsADO
            Dim oDtTemp As DataTable
            ' The stored procedure runs through GetDataTable, and success is judged only by
            ' getting a non-Nothing table back, so a result with zero rows still reports
            ' completion.
            oDtTemp = oDatalayer.GetDataTable("Proc_Reindex", g_sConnStr)
            If Not IsNothing(oDtTemp) Then
                MsgBox("Reindex Completed")
            Else
                MsgBox("Error in Reindexing")
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuTrans_TradesDG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_TradesDG.Click
        Try
            ' The reload menu item is passed to the import form too; both items are then disabled,
            ' and the lines-read counter is reset to 0 so the next import counts from the start.
            DispTradesImportForm(mnuTrans_TradesDG, eUploadType.DGCX, "DGCX Trades Import", "DGCX Trade File", Me.mnuTrans_ReloadTrades_DGCXTrades)
            Me.mnuTrans_TradesDG.Enabled = False
            Me.mnuTrans_ReloadTrades_DGCXTrades.Enabled = False
            g_iDGCXLinesReadCount = 0
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub reloadDGCXTrades_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_ReloadTrades_DGCXTrades.Click
        Try
            StartReloadTrades("DG")
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub mnuDGCXLiveRate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMast_DGCXLiveRate.Click
        Try
            Dim ofrmDGCXLiveRate As New frmDGCXLiveRate
            ofrmDGCXLiveRate.Text = "DGCX Live Rate"
            Me.mnuMast_DGCXLiveRate.Enabled = False
            ofrmDGCXLiveRate.MdiParent = Me
            ' UploadView tells the shared live-rate form which upload type it serves; the IPSTA
            ' handler below reuses this same form class with a different view.
            ofrmDGCXLiveRate.UploadView = eUploadType.DGCX
            ofrmDGCXLiveRate.Show()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub mnuMast_SPANImportDGCX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMast_SPANImportDGCX.Click
        Try
            DispFileImpScripMast(mnuMast_SPANImportDGCX, "DG", "SPAN DGCX", "MASTERUPDATE", "SPANDG", False)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub mnuautodownloadnseirf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuautodownloadnseirf.Click
        Try
            ' Margins are updated first, then the automatic download starts with process key "SC1"
            ' and the IRF segment.
            SpanFile.UpdateExposureMarginNSECurr()
            StartAutoProcess("SC1", ExchSegment.IRF)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub McxTradeFileExportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExport_ReCreateFile_MCXTRADE.Click
        Try
            ' The export form opens only when resetdatabasecount returns True; otherwise the click
            ' does nothing and shows no message.
            If SpanFile.resetdatabasecount = True Then
                ' The menu item passed to DispFileExport is mnuFileEXport_McxTrade, while this
                ' handler is attached to mnuFileExport_ReCreateFile_MCXTRADE.
                DispFileExport(Me.mnuFileEXport_McxTrade, "MCX", "MCX", "Export", "ExportMCX", False)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub mnuTrans_IPSTA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_IPSTA.Click
        Try
            ' Same sequence as the DGCX import: open the import form with its paired reload item,
            ' disable both items, then reset this segment's lines-read counter.
            DispTradesImportForm(mnuTrans_IPSTA, eUploadType.IPSTA, "IPSTA Trades Import", "IPSTA Trade File", Me.mnuTrans_ReloadTrades_IPSTA)
            Me.mnuTrans_IPSTA.Enabled = False
            Me.mnuTrans_ReloadTrades_IPSTA.Enabled = False

            g_iIPSTALinesReadCount = 0
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub mnuTrans_ReloadTrades_IPSTA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_ReloadTrades_IPSTA.Click
        Try
            StartReloadTrades("IP")
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub IPSTALiveRateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMast_IPSTALiveRate.Click
        Try
            Dim ofrmDGCXLiveRate As New frmDGCXLiveRate
            ofrmDGCXLiveRate.Text = "IPSTA Live Rate"
            Me.mnuMast_IPSTALiveRate.Enabled = False
            ofrmDGCXLiveRate.MdiParent = Me
            ofrmDGCXLiveRate.UploadView = eUploadType.IPSTA
            ' Besides the caption and UploadView, the file label is retitled so the shared form
            ' reads correctly for this segment.
            ofrmDGCXLiveRate.LabelControl1.Text = "IPSTA Live Rate File"
            ofrmDGCXLiveRate.Show()
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub
    Private Sub mnuTrans_TradesSLBM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_TradesSLBM.Click
        Try
            ' Same import sequence again; g_iSLBMLinesReadCount is reset after the form is shown.
            DispTradesImportForm(mnuTrans_TradesSLBM, eUploadType.SLBM, "SLBM Trades Import", "SLBM Trade File", Me.mnuTrans_ReloadTrades_SLBM)
            Me.mnuTrans_TradesSLBM.Enabled = False
            Me.mnuTrans_ReloadTrades_SLBM.Enabled = False

            g_iSLBMLinesReadCount = 0
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub mnuFlushAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_FlushAll.Click
        Try
            ' Clears three folders under the startup path in turn. "Done" is shown even if one
            ' folder fails, because Deletefiles catches and logs its own exceptions.
            Deletefiles(Application.StartupPath + "\Downloads")
            Deletefiles(Application.StartupPath + "\SPAN")
            Deletefiles(Application.StartupPath + "\Logs")
            MsgBox("Done")
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Deletes the files directly inside sLogFolder, creating the folder first when it is missing
    ''' so Directory.GetFiles does not throw. Subfolders and their contents are left alone.
    ''' </summary>
    Private Sub Deletefiles(ByVal sLogFolder As String)
        Try

            With My.Computer.FileSystem
                If Not .DirectoryExists(sLogFolder) Then .CreateDirectory(sLogFolder)
                Dim currentdate As DateTime = Today
                Dim fileEntries As String() = Directory.GetFiles(sLogFolder)
                Dim fName As String
                For Each fName In fileEntries
                    ' Both tests are case-sensitive substring matches on full paths. For example,
                    ' "...\Logs\ErrLog1.txt" is kept and "...\Logs\trace.txt" is deleted; in the
                    ' other folders every file is removed.
                    If sLogFolder.Contains("Logs") Then
                        If fName.Contains("ErrLog") Then
                            'skip the log file
                        Else
                            ' If any deletion throws, the Catch ends the loop, so the files after
                            ' it stay in place.
                            .DeleteFile(fName)
                        End If
                    Else
                        .DeleteFile(fName)
                    End If
                Next
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub mnuRelSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTools_RelSettings.Click
        Try
            Dim ofrmWelvinorSettings As New frmWelvinorSettings
            ofrmWelvinorSettings.MdiParent = Me
            ofrmWelvinorSettings.Text = "Welvinor Settings"
            ' Unlike most handlers here, this one leaves its menu item enabled, so each click
            ' opens another settings window.
            ofrmWelvinorSettings.Enabled = True
            ofrmWelvinorSettings.Show()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub mnuPledgeSettings2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTools_PledgeSettings2.Click
        Try
            Dim ofrmPledgeSettings2 As New frmPledgeSettings2
            ofrmPledgeSettings2.MdiParent = Me
            ofrmPledgeSettings2.Text = "Pledge Settings 2"
            ' As with the settings form above, the menu item is not disabled, so repeated clicks
            ' create additional instances.
            ofrmPledgeSettings2.Enabled = True
            ofrmPledgeSettings2.Show()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub mnuResetAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_ResetAll.Click
        Try
            Dim ofrmDayReset As New frmDayReset
            ofrmDayReset.MdiParent = Me
            ofrmDayReset.Text = "Reset All"
            ofrmDayReset.Enabled = True
            ' The Reset All item is disabled while the reset form is open, matching the pattern
            ' used by the import and tools handlers.
            Me.mnuFile_ResetAll.Enabled = False
            ofrmDayReset.Show()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub mnuBulkPortfolio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBulkPortfolio.Click
        Try
            Dim ofrmBulkPortFolio As New frmBulkPortfolioFile
            ofrmBulkPortFolio.MdiParent = Me
            ' The caption is set to an empty string, and the line after it sets the menu item to
            ' enabled rather than disabled, so repeated clicks open more windows.
            ofrmBulkPortFolio.Text = ""
            Me.mnuBulkPortfolio.Enabled = True

            ofrmBulkPortFolio.Show()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

End Class
