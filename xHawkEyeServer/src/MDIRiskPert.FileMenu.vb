' Handlers behind the main MDI window's file and master-data menus: most create a child form with
' a process key and caption, make it an MDI child of this window and disable the menu item that
' launched it. Import handlers instead check a prerequisite status through g_oDAL, ask the user to
' confirm, run the import and treat a trimmed response message of "1" as success, showing any
' other text as the error. Connecting the database copies g_sConnStr into the SPAN modules and
' business logic, enables menus by user rights and starts the server form. The morning SPAN step
' rebuilds the SPANExposureMGN table and snapshots its margins as initial values. Every method
' wraps its body in Try/Catch and sends exceptions to ErrorLog rather than letting them reach the
' form.
Imports ClassLibrary.clsScripMaster
Imports ClassLibrary.clsDAL
Imports ClassLibrary.clsADO
Imports ClassLibrary.clsGeneral
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure



Partial Public Class MDIRiskPert
    Inherits System.Windows.Forms.Form

#Region "Form Events"
    ''' <summary>
    ''' Disabling the menu item before Show keeps a second copy of this form from being opened;
    ''' nothing in this method turns it back on. The same frmMornProc class serves the end-of-day
    ''' menu, told apart only by the key passed to its constructor.
    ''' </summary>
    Private Sub mnuMorningProcessCommodity_Click(sender As Object, e As EventArgs) Handles mnuFile_MornProcComm.Click
        Try
            Dim o_MornProc As New frmMornProc("MorningProcessCommodity")
            o_MornProc.Text = " Morning Process Commodity"
            mnuFile_MornProcComm.Enabled = False
            o_MornProc.MdiParent = Me
            o_MornProc.Show()

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Requires the morning process to have run: GetMornProcStatus returning bStatus False stops
    ''' here before any confirmation is asked.
    ''' </summary>
    Private Sub mnuFileMastDataImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_MasterDataImport.Click

        Try

            Dim o_FuncResponse As New FuncResponse
            o_FuncResponse = g_oDAL.GetMornProcStatus()
            If o_FuncResponse.bStatus = False Then
                MsgBox("You Have Not Run The Morning Process... Before Processing This You Have To Run Morning Process...!!!", MsgBoxStyle.Information)
                Exit Sub
            End If
            If o_FuncResponse.bStatus = True Then

                If MsgBox("This Process will take some time, do you want to continue?Y/N", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                    ' The import's outcome is carried in Msg, not bStatus: "1" after trimming
                    ' means success, and any other text is shown to the user unchanged as the
                    ' failure reason.
                    o_FuncResponse = GetMasterDataFromTradePlus()

                    If o_FuncResponse.Msg.Trim = "1" Then

                        MsgBox("Master Data Uploaded SuccessFully", MsgBoxStyle.OkOnly)
                        ' Goes through the global g_oMDIRiskPert reference rather than Me; the
                        ' item was never disabled in this method, so this only keeps it enabled
                        ' before ChangeMenuState(True) runs.
                        g_oMDIRiskPert.mnuFile_MasterDataImport.Enabled = True
                        g_oMDIRiskPert.ChangeMenuState(True)
                    Else
                        MsgBox(o_FuncResponse.Msg.Trim, MsgBoxStyle.OkOnly)
                    End If
                End If

            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Unlike the morning-process forms, the import form is handed the menu item through
    ''' MDIMenuItem, so the form holds the item that was just disabled.
    ''' </summary>
    Private Sub mnuFileDailyImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_DailyImport.Click
        Try
            Dim Formimport As New frmFileImport("DailyImport")
            mnuFile_DailyImport.Enabled = False
            Formimport.MdiParent = Me
            Formimport.MDIMenuItem = mnuFile_DailyImport
            Formimport.Text = "Daily Import"
            Formimport.Show()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same frmFileImport pattern as the daily import; only the key "PAMLImport", the menu item and
    ''' the caption differ.
    ''' </summary>
    Private Sub mnuAMLImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_AMLImport.Click
        Try
            Dim Formimport As New frmFileImport("PAMLImport")
            mnuFile_AMLImport.Enabled = False
            Formimport.MdiParent = Me
            Formimport.MDIMenuItem = mnuFile_AMLImport
            Formimport.Text = "PAML Import"
            Formimport.Show()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' The holding import is gated on scrip master status, not on the morning process, so it can
    ''' run as soon as scrip masters are uploaded.
    ''' </summary>
    Private Sub mnuHolding_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Holding.Click

        Try
            Dim o_FuncResponse As New FuncResponse

            o_FuncResponse = g_oDAL.GetScripMasterStatus
            If o_FuncResponse.bStatus = False Then
                MsgBox("You Have Not Uploaded Scrip Masters...!!!", MsgBoxStyle.Information)
                Exit Sub
            End If
            If o_FuncResponse.bStatus = True Then

                If MsgBox("This Process will take some time, do you want to continue?Y/N", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                    o_FuncResponse = GetHoldingDataImport()

                    If o_FuncResponse.Msg.Trim = "1" Then
                        MsgBox("Holding Data Uploaded SuccessFully", MsgBoxStyle.OkOnly)
                        g_oMDIRiskPert.mnuFile_Holding.Enabled = True
                        g_oMDIRiskPert.ChangeMenuState(True)
                    Else
                        MsgBox(o_FuncResponse.Msg.Trim, MsgBoxStyle.OkOnly)
                    End If
                End If

            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same gate and confirmation as the holding import, but calls GetHoldingDataImportNew and
    ''' shows a generic success message.
    ''' </summary>
    Private Sub mnuOnlineProc_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFile_Online_Proc.Click
        Try
            Dim o_FuncResponse As New FuncResponse

            o_FuncResponse = g_oDAL.GetScripMasterStatus
            If o_FuncResponse.bStatus = False Then
                MsgBox("You Have Not Uploaded Scrip Masters...!!!", MsgBoxStyle.Information)
                Exit Sub
            End If
            If o_FuncResponse.bStatus = True Then

                If MsgBox("This Process will take some time, do you want to continue?Y/N", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                    o_FuncResponse = GetHoldingDataImportNew()

                    If o_FuncResponse.Msg.Trim = "1" Then
                        MsgBox("Uploaded Successfully", MsgBoxStyle.OkOnly)
                        g_oMDIRiskPert.mnuFile_Online_Proc.Enabled = True
                        g_oMDIRiskPert.ChangeMenuState(True)
                    Else
                        MsgBox(o_FuncResponse.Msg.Trim, MsgBoxStyle.OkOnly)
                    End If
                End If

            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Monthly variant of the frmFileImport pattern, keyed "MonthlyImport".
    ''' </summary>
    Private Sub mnuFileMonthlyImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_MonthlyImport.Click
        Try
            Dim Formimport As New frmFileImport("MonthlyImport")
            mnuFile_MonthlyImport.Enabled = False
            Formimport.MdiParent = Me
            Formimport.MDIMenuItem = mnuFile_MonthlyImport
            Formimport.Text = "Monthly Import"
            Formimport.Show()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' End of day reuses frmMornProc with the key "MorningProcess" and only the caption marks it as
    ''' end of day.
    ''' </summary>
    Private Sub mnuFileEOD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_EOD.Click
        Try
            Dim o_MornProc As New frmMornProc("MorningProcess")
            o_MornProc.Text = " End of the Day"
            mnuFile_EOD.Enabled = False
            o_MornProc.MdiParent = Me
            o_MornProc.Show()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Order matters here: the SPAN modules receive g_sConnStr before any menu is enabled, and
    ''' ChangeAllMenuState(True) runs before AssignMenusBasedOnRights so the user's rights are
    ''' applied last and can narrow what was just enabled.
    ''' </summary>
    Private Sub mnuConnectDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_ConnectDB.Click
        Try
            If g_oDAL.isDBAccessible() Then
                xSPAN.g_sSpanConnStr = g_sConnStr
                RMS.mdlSPANNEW.g_sConnStr = g_sConnStr

                UpdateLog("Database Connected...", False)
                g_oMDIRiskPert.ChangeAllMenuState(True)
                g_oBusLogic.ConnectionString = g_sConnStr
                g_oMDIRiskPert.AssignMenusBasedOnRights(gblVar.UserID)
                ' Each successful click creates a new frmxHawkEyeServer and replaces whatever
                ' g_oFrmServer held before calling ServerStarted.
                g_oFrmServer = New frmxHawkEyeServer()
                If Not IsNothing(g_oFrmServer) Then

                    g_oFrmServer.ServerStarted()
                End If
            Else
                MsgBox("Unable to build db connection.")
                UpdateLog("Error Connecting Database..", False)
            End If

        Catch ex As Exception
            ' Any exception during connection or server start lands here, so the user is told to
            ' retry even if the database check itself succeeded.
            MsgBox(" Database Connection Error. please try again, by clicking on Start Listening ")
            UpdateLog("Error in Starting Server..", False)
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' The morning SPAN run needs risk arrays in memory; an empty g_htRiskArrays means no SPAN file
    ''' has been loaded, and updateInitialSpan(False) records that outcome.
    ''' </summary>
    Private Sub mnuMorningSPAN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_MorningSPAN.Click

        Try
            If xSPAN.g_htRiskArrays.Count > 0 Then
                Dim o As New clsADO
                Dim sql As String
                ' All rows are removed first so the table holds only margins from this calculation
                ' when the initial columns are copied below.
                sql = "DELETE FROM SPANExposureMGN"
                o.ExecuteNonQuery(sql, g_sConnStr)
                xSPAN.CalcSpanExp(True, False, xHawkEyeStructures.Custom.ExchSegment.ALL) ' Calculate and Save Initial Span Margin
                ' Snapshots the freshly computed SpanMgn and ExposureMgn into InitSPANMgn and
                ' InitExpMgn, giving later recalculations a morning baseline to compare against.
                sql = "UPDATE SPANExposureMgn SET InitSPANMgn=SpanMgn,InitExpMgn=ExposureMgn"
                o.ExecuteNonQuery(sql, g_sConnStr)
                o = Nothing
                MsgBox(" MORNING SPAN PROCESS DONE ")
                updateInitialSpan(True)
            Else
                MsgBox("You Have Not Uploaded SPAN File.. Please Upload that first...!!!")
                updateInitialSpan(False)

            End If
        Catch ex As Exception
            ' An exception anywhere in the sequence, including after the delete, reports the
            ' initial SPAN as not done.
            updateInitialSpan(False)
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' The backup menu item is not disabled, so each click opens another backup window.
    ''' </summary>
    Private Sub mnuDataBaseBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_DataBaseBackup.Click
        Try
            Dim formbackup As New frmDatabaseBackup
            formbackup.MdiParent = Me
            formbackup.Show()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Runs PROC_ChequeUpload with no parameters; the Finally block restores the default cursor
    ''' whether the procedure succeeds or throws.
    ''' </summary>
    Private Sub mnuChequeUpload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_ChequeUpload.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim o As New clsADO
            o.BuildNewSQLCommand("PROC_ChequeUpload")
            o.ExecuteStoredProcedure(g_sConnStr, Nothing)
            MsgBox("Process Completed Successfully")
        Catch ex As Exception
            ErrorLog(ex)
            MsgBox("Process encountered an Unknown Error")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Application.Exit closes every form of the application, including the MDI children opened
    ''' from these menus.
    ''' </summary>
    Private Sub mnuFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Exit.Click
        Try
            Application.Exit()
        Catch exp As Exception
            ErrorLog(exp)
        End Try
    End Sub
    ''' <summary>
    ''' Same open-and-disable pattern; frmBODProcess takes no constructor key.
    ''' </summary>
    Private Sub mnu_File_BODProcess_Click(sender As Object, e As EventArgs) Handles mnuFile_BODProcess.Click
        Try
            Dim BODMorningProcForm As New frmBODProcess
            mnuFile_BODProcess.Enabled = False
            BODMorningProcForm.MdiParent = Me
            BODMorningProcForm.Text = "BOD Process"
            BODMorningProcForm.Show()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Ageing report form, opened once at a time by disabling its menu item.
    ''' </summary>
    Private Sub mnu_File_AgeingReport_Click(sender As Object, e As EventArgs) Handles mnuFile_AgeingReport.Click
        Try
            Dim AgeingForm As New frmAgeing
            mnuFile_AgeingReport.Enabled = False
            AgeingForm.MdiParent = Me
            AgeingForm.Text = "Ageing Report"
            AgeingForm.Show()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Bulk portfolio import form, following the same single-instance pattern.
    ''' </summary>
    Private Sub mnuBulkPortfolioFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_BulkPortfolioFile.Click
        Try
            Dim o_frmBulkPFImport As New frmBulkPortfolioFile
            o_frmBulkPFImport.Text = "Bulk Portfolio File"
            mnuFile_BulkPortfolioFile.Enabled = False
            o_frmBulkPFImport.MdiParent = Me
            o_frmBulkPFImport.Show()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Delegates to DispFileImp1Form with the menu item, the file key "LDFile" and the window
    ''' caption.
    ''' </summary>
    Private Sub mnuLDFileImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMast_LDFileImport.Click

        Try
            DispFileImp1Form(mnuMast_LDFileImport, "LDFile", "Client Activation Data")
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Exposure margins are refreshed before the SPAN import form opens; the arguments to
    ''' DispFileImpScripMast are the menu item, a two-letter code, caption, mode "MASTERUPDATE",
    ''' file key and False.
    ''' </summary>
    Private Sub mnuSPANImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMast_SPANImport_NSEFNO.Click
        Try
            SpanFile.UpdateExposureMargin()
            DispFileImpScripMast(mnuMast_SPANImport_NSEFNO, "SN", "SPAN ", "MASTERUPDATE", "SPANFO", False)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' NSE currency variant: its own exposure-margin refresh and the "SC" and "SPANCU" keys.
    ''' </summary>
    Private Sub mnuSPANCurrImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMast_SPANImport_NSECurr.Click
        Try
            SpanFile.UpdateExposureMarginNSECurr()
            DispFileImpScripMast(mnuMast_SPANImport_NSECurr, "SC", "SPAN Currency", "MASTERUPDATE", "SPANCU", False)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' MCX commodity variant with the "MC" and "SPANMC" keys.
    ''' </summary>
    Private Sub mnuSPANMCXImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMast_SPANImport_MCXComm.Click
        Try
            SpanFile.UpdateExposureMarginMCX()
            DispFileImpScripMast(mnuMast_SPANImport_MCXComm, "MC", "SPAN MCX", "MASTERUPDATE", "SPANMC", False)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' NCDEX is the only SPAN import that calls SPANDet2Memory, and it does so before the
    ''' exposure-margin refresh.
    ''' </summary>
    Private Sub mnuSPANNCDEXImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMast_SPANImport_NCDEX.Click
        Try
            SpanFile.SPANDet2Memory()
            SpanFile.UpdateExposureMarginNCDEX()
            DispFileImpScripMast(mnuMast_SPANImport_NCDEX, "NX", "SPAN NCDEX", "MASTERUPDATE", "SPANDX", False)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' MCX currency calls the same exposure-margin refresh as the NSE currency import, then opens
    ''' the form with the "TX" and "SPANTX" keys.
    ''' </summary>
    Private Sub mnuSPANMCXCurrImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMast_SPANImport_MCXCurr.Click
        Try
            SpanFile.UpdateExposureMarginNSECurr()
            DispFileImpScripMast(mnuMast_SPANImport_MCXCurr, "TX", "SPAN MCX Currency", "MASTERUPDATE", "SPANTX", False)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' This method has no Handles clause, so no menu click in this class reaches it directly.
    ''' </summary>
    Private Sub mnuScripMasterUpload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim o_FuncResponse As New FuncResponse
            o_FuncResponse = g_oDAL.GetMornProcStatus()
            If o_FuncResponse.bStatus = False Then
                MsgBox("You Have Not Run The Morning Process... Before Processing This You Have To Run Morning Process...!!!", MsgBoxStyle.Information)
                Exit Sub
            End If
            If o_FuncResponse.bStatus = True Then
                ' g_ofrmProcess is reused while it is alive; a new frmProcess is created only if
                ' it is Nothing or has been disposed, so repeated calls bring back the same
                ' window.
                If IsNothing(g_ofrmProcess) OrElse g_ofrmProcess.IsDisposed Then
                    g_ofrmProcess = New frmProcess
                End If
                With g_ofrmProcess
                    .MdiParent = Me
                    .CurrProcess = frmProcess.ProcessType.ScripMaster
                    .Show()
                End With
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub mnuAdDelModClBnk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMast_AdDelModClBnk.Click
        Try
            Dim formObj As New frmCustBankImport
            mnuMast_AdDelModClBnk.Enabled = False
            formObj.MdiParent = Me
            formObj.Show()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Has no Handles clause and an empty Try, so calling it does nothing.
    ''' </summary>
    Private Sub mnuReloadSM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' bStatus is set to True directly, so the morning-process message below can never appear and
    ''' the scrip master form always opens.
    ''' </summary>
    Private Sub mnuAllScripMaster_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMast_ScripMaster.Click
        Try
            Dim o_FuncResponse As New FuncResponse
            o_FuncResponse.bStatus = True
            If o_FuncResponse.bStatus = False Then
                MsgBox("You Have Not Run The Morning Process... Before Processing This You Have To Run Morning Process...!!!", MsgBoxStyle.Information)
                Exit Sub
            End If
            If o_FuncResponse.bStatus = True Then
                ' The With block works on a new clsScripMasterUpdate that is not stored in a
                ' variable; the handlers attached below connect its closing, error and success
                ' events to this form's methods.
                With New MasterUpdates.clsScripMasterUpdate
                    .ConnectionString = g_sConnStr

                    .MdiForm = g_oMDIRiskPert
                    .CallerMenu = mnuMast_ScripMaster
                    .ShowScripMasterImportForm()
                    AddHandler .FormClosed, AddressOf onScripmasterFormClosed
                    AddHandler .ErrorinUploading, AddressOf onScripErrorinUploading
                    AddHandler .UploadedSuccessfully, AddressOf onUploadedSuccessfully
                End With
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


    Private Sub mnuNBMapping_Click(sender As Object, e As EventArgs) Handles mnuMast_NBMapping.Click
        Try
            MapNseBse()
        Catch ex As Exception
            ErrorLog(ex)

        End Try
    End Sub
    ''' <summary>
    ''' Public so it can be called from outside this form; nothing runs unless the user confirms and
    ''' Allowed2Map agrees. The text returned by ExecuteNseBseMapping is shown as-is.
    ''' </summary>
    Public Sub MapNseBse()
        Try

            If MsgBox("Do you want to Proceed ?", MsgBoxStyle.YesNo) = vbYes Then
                If Allowed2Map() Then
                    Dim sMsg As String = ExecuteNseBseMapping()
                    MsgBox(sMsg)
                End If
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the first row returned by Proc_Ready4Mapping. For example, ScripMasterUploaded 1 and
    ''' HoldingUploaded 0 asks the user and returns True only on Yes. HoldingUploaded 1 or a
    ''' non-numeric value returns True. ScripMasterUploaded other than 1 shows a message and returns
    ''' False. If either column is missing the result is False.
    ''' </summary>
    Private Function Allowed2Map() As Boolean
        Try
            Dim o As New clsADO
            Dim dt As DataTable
            o.BuildNewSQLCommand("Proc_Ready4Mapping")
            dt = o.GetDataTableFromSP(g_sConnStr)
            If IsNothing(dt) Then Return False
            If dt.Columns.Contains("ScripMasterUploaded") AndAlso dt.Columns.Contains("HoldingUploaded") Then
                ' An empty result set with both columns makes Rows(0) throw; the Catch then logs
                ' the error and returns False.
                If IsNumeric(dt.Rows(0).Item("ScripMasterUploaded")) AndAlso CInt(dt.Rows(0).Item("ScripMasterUploaded")) = 1 Then
                    If IsNumeric(dt.Rows(0).Item("HoldingUploaded")) AndAlso Not CInt(dt.Rows(0).Item("HoldingUploaded")) = 1 Then
                        If MsgBox("Holding File not uploaded.Still if you want to process Scrip(ISIN) Mapping,click Yes", MsgBoxStyle.YesNo) = vbYes Then
                            Return True
                        End If
                    Else
                        Return True
                    End If
                Else
                    MsgBox("Cannot continue, as Scripmaster is not updated")
                    Return False
                End If
            End If
            Return False
        Catch ex As Exception
            ErrorLog(ex)
            Return False
        End Try
    End Function

#End Region
End Class
