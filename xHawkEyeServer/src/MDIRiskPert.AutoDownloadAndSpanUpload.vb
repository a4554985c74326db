' Wires the auto-download child form to the file upload routines and hosts several other menu
' handlers of the main MDI form. A menu click opens a single frmAutoDownload instance. Its
' StartUpload event runs UploadFile, which reads the upload entries for a key and turns each
' configured name into a dated file in the download folder through GetRightFileName. Each file
' then goes to the scrip master, SPAN or contract loader by category, and the result returns
' through UploadDone. StartDBAction runs a stored procedure on a worker thread and relays its
' result through dbActionDone. The other handlers start per-segment SPAN processes or open child
' forms, disabling their menu item until the form closes.
Imports xHawkEyeStructures.mdlFileImport
Imports xHawkEyeStructures
Imports xHawkEyeStructures.Custom
Imports ClassLibrary
Imports AutoDownload
Imports MasterUpdates

Partial Public Class MDIRiskPert
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below bind to whichever instance is assigned
    ''' here. Every status and result callback in this file goes through this reference.
    ''' </summary>
    Public WithEvents g_ofrmAutoDownload As AutoDownload.frmAutoDownload
    Private Sub mnuMasters_AutoDownload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMast_AutoDownload.Click
        Try
            mnuMast_AutoDownload.Enabled = False
            ' Reuses the open instance and creates a new one only when none exists or the old one
            ' was disposed. The menu item stays disabled until the AutoDownloadFormClosed handler
            ' re-enables it.
            If IsNothing(g_ofrmAutoDownload) OrElse g_ofrmAutoDownload.IsDisposed = True Then
                g_ofrmAutoDownload = New AutoDownload.frmAutoDownload
            End If
            With g_ofrmAutoDownload
                .MdiParent = Me
                .Show()
            End With

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Each request gets its own clsDBAction and thread, with the key carried along so the result
    ''' can be matched to its entry on the form. The completion handler is attached before the
    ''' thread starts, so a fast finish is not missed.
    ''' </summary>
    Private Sub g_ofrmAutoDownload_StartDBAction(ByVal sKey As String, ByVal sSPName As String) Handles g_ofrmAutoDownload.StartDBAction
        Try

            Dim ofrm As New clsDBAction
            ofrm.SP = sSPName
            ofrm.Key = sKey
            ofrm.ConStr = g_sConnStr
            AddHandler ofrm.DBactionDone, AddressOf dbActionDone
            Dim odbthread As New Threading.Thread(AddressOf ofrm.PerformDBAction)
            odbthread.Start()
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Passes the key and success flag of a finished stored-procedure run back to the auto-download
    ''' form.
    ''' </summary>
    Private Sub dbActionDone(ByVal sKey As String, ByVal bStatus As Boolean)
        Try
            g_ofrmAutoDownload.objUpload_DBAction(sKey, bStatus)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub UpdateFileName(ByVal sKey As String, ByVal sFileName As String)
        Try
            g_ofrmAutoDownload.UpdateFileName(sKey, sFileName)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' The upload runs synchronously in this handler. Its final status and message are then handed
    ''' to the form through UploadDone.
    ''' </summary>
    Private Sub g_ofrmAutoDownload_StartUpload(ByVal sKey As String, ByVal sSessionID As String) Handles g_ofrmAutoDownload.StartUpload
        Try
            Dim Resp As New FuncResponse
            Resp = UploadFile(sKey, sSessionID)
            UploadDone(sKey, Resp.bStatus, Resp.Msg)

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Copies one upload entry into the clsUploadData shape the contract loader expects. The header
    ''' count sets both a flag and a count: 2 gives IgnoreFirstLine True and IgnoreTopLines 2, while
    ''' 0 gives False and 0. The footer count only sets a flag, and Segment and Seg both get
    ''' iSegment. If a step throws, the partly filled object is still returned.
    ''' </summary>
    Private Function conv2UploadData(ByVal sKey As String, ByVal objUploadData As stUploadData) As clsUploadData
        Dim objLocalUpload As New clsUploadData
        Try
            With objLocalUpload
                .sKey = sKey
                .bAutoLoad = objUploadData.bChanged
                .DBName = ""
                .Description = objUploadData.sDescription
                .Fields = objUploadData.sFields
                .FileGroup = objUploadData.sFileGroup
                .FileType = objUploadData.sFileType
                .Filter = objUploadData.sFilter
                .IgnoreFirstLine = objUploadData.iNoofLine2IgnorefromHdr > 0
                .IgnoreTopLines = objUploadData.iNoofLine2IgnorefromHdr
                .IgnoreFooter = objUploadData.iNoofLine2Ignorefromftr > 0
                .PostSP = objUploadData.sPostSP
                .PreSP = objUploadData.sPreSP
                .Segment = objUploadData.iSegment
                .Seg = objUploadData.iSegment
                .Separator = objUploadData.sColSeparator
                .TableName = objUploadData.sTableName
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return objLocalUpload
    End Function
    ''' <summary>
    ''' Processes the entries in order, so the returned Msg describes only the last file handled.
    ''' bStatus is the result of the last file actually loaded, because a missing file does not
    ''' reset bUploaded. With no entries, the response stays False with an empty message.
    ''' </summary>
    Public Function UploadFile(ByVal sKey As String, ByVal sSessionID As String) As FuncResponse
        Dim objFuncResponse As New FuncResponse
        objFuncResponse.bStatus = False
        objFuncResponse.Msg = ""
        Try


            Dim sFile2Upload As String
            Dim objUploadDataNew As New clsUploadDataNew(sKey, g_sConnStr)
            ' The scrip connection string falls back to the main one when it has not been set.
            If g_sScripConnStr = "" Then
                g_sScripConnStr = g_sConnStr
            End If
            ' The files lie in the folder the AutoDownload screen downloads to (its own gblVar).
            gblVar.DwnldPath = AutoDownload.mdlCommon.gblVar.DwnldPath
            Dim bUploaded As Boolean = False
            If objUploadDataNew.ostUploadData.Length > 0 Then
                AddLog(sKey, "Upload Started", sSessionID)
                AddLog(sKey, objUploadDataNew, sSessionID)

                For iCnt As Integer = 0 To objUploadDataNew.ostUploadData.Length - 1 Step 1
                    ' In VB, a Nothing string and an empty string both compare equal to Nothing.
                    ' The loop therefore stops at the first entry without a file name, and the
                    ' entries after it are skipped.
                    If objUploadDataNew.ostUploadData(iCnt).File2Upload = Nothing Then Exit For
                    ' The date each name is resolved against depends on the file type. BHAVCOPY
                    ' (NSE-SX) uses the shared dtNseCurrFile, VaR FILE (BSE CASH) starts seven
                    ' days ahead, and every other type uses yesterday when iHasdate is -1 and
                    ' today otherwise.
                    If objUploadDataNew.ostUploadData(iCnt).sFileType = "BHAVCOPY (NSE-SX)" Then
                        ' An unset Date formats as "00010101", so an unset dtNseCurrFile falls back
                        ' to the current time.
                        If dtNseCurrFile.ToString("yyyyMMdd") = "00010101" Then
                            dtNseCurrFile = Now
                        End If
                        sFile2Upload = GetRightFileName(sKey, gblVar.DwnldPath & "\" & objUploadDataNew.ostUploadData(iCnt).File2Upload, dtNseCurrFile, objUploadDataNew.ostUploadData(iCnt).HasDate, objUploadDataNew.ostUploadData(iCnt).sUserID)
                    ElseIf objUploadDataNew.ostUploadData(iCnt).sFileType = "VaR FILE (BSE CASH)" Then
                        ' Starting a week ahead lets the backward search in GetRightFileName, when
                        ' HasDate is set, cover dates from seven days ahead down to twelve days
                        ' back.
                        sFile2Upload = GetRightFileName(sKey, gblVar.DwnldPath & "\" & objUploadDataNew.ostUploadData(iCnt).File2Upload, Now.AddDays(7), objUploadDataNew.ostUploadData(iCnt).HasDate, objUploadDataNew.ostUploadData(iCnt).sUserID)
                    Else
                        ' IIf returns Object, so Conv2Date turns the chosen value back into a
                        ' Date.
                        sFile2Upload = GetRightFileName(sKey, gblVar.DwnldPath & "\" & objUploadDataNew.ostUploadData(iCnt).File2Upload, Conv2Date(IIf(objUploadDataNew.ostUploadData(iCnt).iHasdate = -1, Now.AddDays(objUploadDataNew.ostUploadData(iCnt).iHasdate), Now)), objUploadDataNew.ostUploadData(iCnt).HasDate, objUploadDataNew.ostUploadData(iCnt).sUserID)
                    End If


                    ' The resolved name is checked again here because GetRightFileName can return
                    ' a candidate it never found.
                    If IO.File.Exists(sFile2Upload) Then
                        ' Stores the resolved path back into the entry and shows it on the form
                        ' before loading starts.
                        objUploadDataNew.ostUploadData(iCnt).File2Upload = sFile2Upload
                        UpdateFileName(sKey, sFile2Upload)
                        g_ofrmAutoDownload.UpdateStatus(sKey, getFileName(sFile2Upload) & " Upload Started ")

                        ' Categories other than these three leave bUploaded as the previous entry
                        ' set it.
                        If objUploadDataNew.ostUploadData(iCnt).objUploadCategory = UploadCategory.ScripMaster Then
                            bUploaded = ProcessScripMasterUpdate(objUploadDataNew.ostUploadData(iCnt).iSegment, sFile2Upload, objUploadDataNew.ostUploadData(iCnt).sFileType, sKey)

                        ElseIf objUploadDataNew.ostUploadData(iCnt).objUploadCategory = UploadCategory.SpanFile Then
                            g_ofrmAutoDownload.UpdateStatus(sKey, " Loading Exposure Margin.")
                            bUploaded = ProcessSPANImport(objUploadDataNew.ostUploadData(iCnt).iSegment, sFile2Upload, objUploadDataNew.ostUploadData(iCnt).sFileType)
                        ElseIf objUploadDataNew.ostUploadData(iCnt).objUploadCategory = UploadCategory.ContractFile Then
                            ' The status handler is attached before Update and UploadData run, so
                            ' the loader's progress messages reach the form. UploadData receives
                            ' the same object it is called on.
                            Dim objUpload As New clsUploadData
                            objUpload = conv2UploadData(sKey, objUploadDataNew.ostUploadData(iCnt))
                            AddHandler objUpload.EchoStatus, AddressOf EchoStatus
                            objUpload.Update(sFile2Upload)

                            bUploaded = objUpload.UploadData(objUpload, sFile2Upload, objUploadDataNew.ostUploadData(iCnt).sFileType)

                        End If
                        ' IIf yields Object, hence the ToString before concatenation.
                        objFuncResponse.Msg = getFileName(sFile2Upload) & IIf(bUploaded, " Uploaded successfully ", " Upload Failed ").ToString
                    Else
                        objFuncResponse.Msg = getFileName(sFile2Upload) & " File Does Not Exists"
                    End If

                Next
            End If
            objFuncResponse.bStatus = bUploaded
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return objFuncResponse
    End Function
    ''' <summary>
    ''' Forwards the contract loader's status messages to the auto-download form under the same key.
    ''' </summary>
    Private Sub EchoStatus(ByVal sKey As String, ByVal sMsg As String)
        Try
            g_ofrmAutoDownload.UpdateStatus(sKey, sMsg)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' The slash replacement is used only to find the last separator, and the substring is taken
    ''' from the original string. For example, "C:\dl\a.csv" gives "C:\dl\" and "x/b.csv" gives
    ''' "x/". A name with no separator is returned whole.
    ''' </summary>
    Private Function getPath(ByVal sFilePath As String) As String
        Dim sRetPath As String = ""
        Try
            Dim iIndex As Integer
            iIndex = Replace(sFilePath, "/", "\").LastIndexOf("\")
            If iIndex <> -1 Then
                sRetPath = sFilePath.Substring(0, iIndex + 1)
            Else
                sRetPath = sFilePath
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return sRetPath
    End Function
    ''' <summary>
    ''' Applies the user ID and then the date to the name. It searches the folder for a match and,
    ''' when bLook4Prevdt is True, steps the date back one day at a time. Twenty dates are checked
    ''' at most. If the twentieth also fails, the name for the day after is returned without being
    ''' checked.
    ''' </summary>
    Private Function GetRightFileName(ByVal sKey As String, ByVal sfile2upload As String, ByVal oDate As Date, ByVal bLook4Prevdt As Boolean, ByVal sUserID As String) As String
        Try

            sfile2upload = AssignUsr(sfile2upload, sUserID)
            g_ofrmAutoDownload.UpdateStatus(sKey, "Checking if " & oDate.ToString & " exists")
            Dim sUpdFIleName As String = AssignDt(sfile2upload, oDate)
            Dim i As Integer = 1
            While True
                g_ofrmAutoDownload.UpdateStatus(sKey, "Checking if " & getFileName(sUpdFIleName) & " exists")
                ' The file part is used as a GetFiles search pattern, so wildcards in it match
                ' real files and the first match replaces the name. A missing folder makes
                ' GetFiles throw, which the Catch below handles.
                Dim sFiles() As String = IO.Directory.GetFiles(getPath(sUpdFIleName), getFileName(sUpdFIleName))
                If sFiles.Length > 0 Then
                    sUpdFIleName = sFiles(0)
                End If
                Dim bfileExists As Boolean = IO.File.Exists(sUpdFIleName)
                ' The loop stops as soon as a file exists. Without look-back, the first candidate
                ' is returned even when it is absent.
                If bfileExists = True OrElse bLook4Prevdt = False Then
                    Exit While
                Else
                    oDate = DateAdd(DateInterval.Day, -1, oDate)
                    sUpdFIleName = AssignDt(sfile2upload, oDate)
                    i += 1
                    ' i counts the dates tried, which caps the search at twenty days.
                    If i > 20 Then
                        Exit While
                    Else
                        Continue While
                    End If
                End If
            End While

            Return sUpdFIleName
        Catch ex As Exception
            ErrorLog(ex)
            ' On error the name is returned with the user ID already applied, if that step
            ' succeeded, but with no date applied.
            Return sfile2upload
        End Try

    End Function
    ''' <summary>
    ''' Reports the outcome of a whole upload run for the key to the auto-download form.
    ''' </summary>
    Public Sub UploadDone(ByVal sKey As String, ByVal bFlag As Boolean, Msg As String)
        Try
            g_ofrmAutoDownload.objUpload_UploadDone(sKey, bFlag, Msg)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Re-enables the menu item and refreshes the server status panels, since the closed session
    ''' may have changed SPAN, scrip master and other states.
    ''' </summary>
    Private Sub g_ofrmAutoDownload_AutoDownloadFormClosed() Handles g_ofrmAutoDownload.AutoDownloadFormClosed
        Try
            mnuMast_AutoDownload.Enabled = True

            g_ofrmServerStatus.PopulateSpanstatus()
            g_ofrmServerStatus.PopulateScripMasterStatus()
            g_ofrmServerStatus.PopulateDetailstatus()
            g_ofrmServerStatus.PopulateLastBackUpStatus()
            g_ofrmServerStatus.PopulateMornProcStatus()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' When called from a worker thread, it re-invokes itself on the UI thread through the delegate
    ''' with the same four arguments. On the UI thread, value is turned into a percentage of
    ''' TotBytes: 512 of 2048 gives 25. VB's / operator divides in floating point, so the fraction
    ''' is not truncated.
    ''' </summary>
    Public Sub EchoProcess(ByVal Key As String, ByVal value As Integer, ByVal TotBytes As Long, ByVal BytesRecd As Long)
        Try

            If Me.InvokeRequired = True Then
                Dim d As New dg_EchoProcess(AddressOf EchoProcess)

                Me.Invoke(d, New Object() {Key, value, TotBytes, BytesRecd})
            Else
                g_ofrmAutoDownload.EchoProgress(Key, value / TotBytes * 100, TotBytes, BytesRecd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same marshalling pattern as EchoProcess, so status text from worker threads reaches
    ''' the form on the UI thread.
    ''' </summary>
    Public Sub EchoMsg(ByVal Key As String, ByVal Msg As String)
        Try

            If Me.InvokeRequired = True Then
                Dim d As New dg_EchoMsg(AddressOf EchoMsg)

                Me.Invoke(d, New Object() {Key, Msg})
            Else
                g_ofrmAutoDownload.UpdateStatus(Key, Msg)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A new settings form is created on each click, and the menu item is disabled while the form
    ''' is shown.
    ''' </summary>
    Private Sub mnuTools_Settings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTools_Settings.Click
        Try
            Dim setFrom As frmSetting
            setFrom = New frmSetting
            setFrom.MdiParent = Me
            Me.mnuTools_Settings.Enabled = False
            setFrom.Show()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuReloadEntiyID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_ReloadEntiyID.Click
        Try
            ' The confirmation appears only on success. On failure, ReloadEntityID has already
            ' shown the service message.
            If ReloadEntityID() = True Then
                MsgBox("Reload Complete")
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the in-memory entity table first, so a failed fetch leaves it empty. On success the
    ''' fetched table replaces it and the login entity IDs are stored again.
    ''' </summary>
    Private Function ReloadEntityID() As Boolean
        Try
            g_dtEntityMaster.Clear()
            Dim objResponse As FuncResponse
            objResponse = g_oBusLogic.GetEntityIds()
            If objResponse.bStatus = True Then
                g_dtEntityMaster = objResponse.oRetObject
                g_oBusLogic.StoreLoginEntityIds()
                Return True
            Else
                MsgBox(objResponse.Msg)
                Return False
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Only this segment runs its auto process on a separate thread. The other segment handlers
    ''' below run on the UI thread.
    ''' </summary>
    Private Sub mnuTools_StartAutoProcess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTools_AutoUploadSPAN_NSEFNO.Click
        Try
            Dim thread As Threading.Thread
            thread = New Threading.Thread(AddressOf fnothreadspan)
            thread.Start()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sets the shared running flag before refreshing exposure margins and starting the NSEFNO
    ''' process. The flag is not reset here.
    ''' </summary>
    Private Sub fnothreadspan()
        g_bisAutoSpanRunning = True
        SpanFile.UpdateExposureMargin()
        StartAutoProcess("SN", ExchSegment.NSEFNO)
    End Sub

    ''' <summary>
    ''' Each segment handler follows the same order: refresh the segment's exposure margin data
    ''' where a routine is called, then start the auto process with the code and segment shown.
    ''' </summary>
    Private Sub mnuTools_MCXSPANAutoUpload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTools_AutoUploadSPAN_MCX_COMM.Click
        Try
            SpanFile.UpdateExposureMarginMCX()
            StartAutoProcess("MC", ExchSegment.MCX)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuTools_AutoUploadSPAN_NSECURR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTools_AutoUploadSPAN_NSECURR.Click
        Try
            SpanFile.UpdateExposureMarginNSECurr()
            StartAutoProcess("SC", ExchSegment.NSECURR)
        Catch ex As Exception
            ErrorLog(ex)
        End Try


    End Sub

    Private Sub mnuTools_AutoUploadSPAN_MCXCURR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTools_AutoUploadSPAN_MCXCURR.Click
        Try
            SpanFile.UpdateExposureMarginNSECurr()
            StartAutoProcess("TX", ExchSegment.MCXSX)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' SPAN details are loaded into memory before the NCDEX exposure margin refresh and process
    ''' start.
    ''' </summary>
    Private Sub mnuTools_AutoUploadSPAN_NCDEX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTools_AutoUploadSPAN_NCDEX.Click
        Try
            SpanFile.SPANDet2Memory()
            SpanFile.UpdateExposureMarginNCDEX()
            StartAutoProcess("NX", ExchSegment.NCDEX)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub tlstrpClicked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' No exposure margin refresh is called before this process starts.
    ''' </summary>
    Private Sub mnuTools_AutoUploadSPAN_NSECOMM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTools_AutoUploadSPAN_NSECOMM.Click
        Try
            StartAutoProcess("NG", ExchSegment.NCOMM)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The generic margin routine is called with the segment as its argument, unlike the
    ''' segment-specific routines above.
    ''' </summary>
    Private Sub mnuTools_AutoUploadSPAN_BSECOMM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTools_AutoUploadSPAN_BSECOMM.Click
        Try
            SpanFile.UpdateExposureMarginNew(ExchSegment.BCOMM)
            StartAutoProcess("BM", ExchSegment.BCOMM)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Starts the BSECURR process directly, with no margin refresh step.
    ''' </summary>
    Private Sub mnuTools_AutoUploadSPAN_BSECURR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTools_AutoUploadSPAN_BSECURR.Click
        Try
            StartAutoProcess("BU", ExchSegment.BSECURR)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps one instance, the way the auto-download menu does. The connection string is set before
    ''' Show, and the FormClosed handler below re-enables the menu item.
    ''' </summary>
    Private Sub mnuMaalFodoNormal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMaalPhodo_Normal.Click
        Try
            mnuMaalPhodo_Normal.Enabled = False
            If IsNothing(g_ofrmMaalPhodoNormal) OrElse g_ofrmMaalPhodoNormal.IsDisposed = True Then
                g_ofrmMaalPhodoNormal = New xMaalPhodo.frmMaalPhodoNormal
            End If
            With g_ofrmMaalPhodoNormal
                .MdiParent = Me
                .ConnStr = g_sConnStr
                .Show()

            End With

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Bound through Handles, so it re-enables the menu for whichever instance is currently
    ''' assigned.
    ''' </summary>
    Private Sub g_ofrmMaalPhodoNormal_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles g_ofrmMaalPhodoNormal.FormClosed
        Try
            Me.mnuMaalPhodo_Normal.Enabled = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reuses or recreates the symbol change form and passes the connection string before showing
    ''' it. The menu item is disabled while it is open.
    ''' </summary>
    Private Sub mnuTools_UpdSym_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTools_UpdSym.Click
        Try
            mnuTools_UpdSym.Enabled = False
            If IsNothing(g_ofrmChgSym) OrElse g_ofrmChgSym.IsDisposed = True Then
                g_ofrmChgSym = New frmChgSym
            End If
            With g_ofrmChgSym
                .MdiParent = Me
                .ConnStr = g_sConnStr
                .Show()

            End With

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A new importer is created on each click. The clicked menu item is passed as CallerMenu, and
    ''' the closing, error and success events are wired to handlers on this form.
    ''' </summary>
    Private Sub mnuMasters_SpanImports_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMast_SpanImports.Click
        Try
            Dim ofrmImportUploadFile As New xSPAN.clsSPANIMPORT
            With ofrmImportUploadFile
                .ConnectionString = g_sConnStr
                .MdiForm = g_oMDIRiskPert
                .CallerMenu = sender
                .ShowScripMasterImportForm()

                AddHandler .FormClosed, AddressOf onFormClosedSPAN
                AddHandler .ErrorinUploading, AddressOf onErrorinUploadingSPAN
                AddHandler .UploadedSuccessfully, AddressOf onUploadedSuccessfullySPAN
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Re-enables the SPAN import menu when the importer reports that its form has closed.
    ''' </summary>
    Public Sub onFormClosedSPAN()
        Try
            Me.mnuMast_SpanImports.Enabled = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

End Class
