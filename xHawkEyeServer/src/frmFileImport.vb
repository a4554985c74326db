' Lets a user pick and load data files into database tables for one file group and a chosen set of
' segments, then runs follow-up margin steps for some tables. On load the grid is built, the
' segment list is filled and a stored procedure returns the allowed rows; each grid row keeps its
' settings in a clsUploadData stored as the row's UserData. Import starts UploadData on a worker
' thread, which checks, pre-processes, loads, moves and logs each ticked file, and sends every
' label, tick and form change back to the UI thread through Invoke. EndUpload restores the
' controls when the run ends, and closing the form writes any changed file paths back to the
' FileImport and FileImportNew tables.
Imports ClassLibrary
Imports ClassLibrary.mdlCommon
Imports System.Threading
''' <summary>
''' Row 0 of cfgImport is the header, so every loop here starts at row 1. Each handler casts the
''' row's UserData back to clsUploadData to reach its settings.
''' </summary>
Public Class frmFileImport
    Dim m_sFileGroup As String
#Region " Column Constants "
    Const cIMPORT As Int32 = 0
    Const cFILETYPE As Int32 = 1
    Const cFILENAME As Int32 = 2
    Const cEXTENSION As Int32 = 3
    ''' <summary>
    ''' The column count given to clsGridSetting in SetUpGrid. It must match the four column indexes
    ''' above and the rows of the column table there, so it must change whenever a column is added.
    ''' </summary>
    Const cNOOFCOLS As Int32 = 4
#End Region

#Region " Variable Defintions "
    ''' <summary>
    ''' Replaced with a new object for each file that is loaded, so the UpdateStatus events handled
    ''' below always come from the upload in progress. It is written from the worker thread.
    ''' </summary>
    Private WithEvents objUploadFile As clsUploadFile
    ''' <summary>
    ''' Column of cfgFileFormat under the mouse when the context menu opened. It is only set when
    ''' MouseCol is 0 or more, so a click outside the columns keeps the earlier value.
    ''' </summary>
    Private m_iCurrCol As Integer
    '2010-05-26
    Private m_sSegment As String
    '2010-05-25
    'Info Logs
    Private m_sTitle As String
    '2010-05-25
    Public m_ReadDailyImportLog As New ClassLibrary.clsWriteLog(Application.StartupPath & "\logs\ReadDailyImport_" & Now.ToString("yyyyMMdd") & ".txt")
    ''' <summary>
    ''' Menu item that opened this form. The FormClosed handler turns it back on.
    ''' </summary>
    Private m_MDIMenuItem As ToolStripMenuItem
#End Region

#Region " Properties "
    ''' <summary>
    ''' File group given to the constructor. It is read-only because the grid contents and the
    ''' close-time updates both depend on it.
    ''' </summary>
    Public ReadOnly Property FileGroup() As String
        Get
            Return m_sFileGroup
        End Get
    End Property
#End Region

#Region " Progress Form Management "
    ''' <summary>
    ''' Must be set before the form closes. If it is Nothing, the FormClosed handler throws, logs
    ''' the error and the menu item stays disabled.
    ''' </summary>
    Public Property MDIMenuItem() As ToolStripMenuItem
        Get
            Return m_MDIMenuItem
        End Get
        Set(ByVal value As ToolStripMenuItem)
            m_MDIMenuItem = value
        End Set
    End Property
#End Region

#Region " Construction/Destruction "
    ''' <summary>
    ''' Only builds the controls and stores the group. The grid is filled later, in the Load
    ''' handler.
    ''' </summary>
    Public Sub New(ByVal sFileGroup As String)
        Try
            Call InitializeComponent()
            m_sFileGroup = sFileGroup
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub
#End Region

#Region " Form Management "
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Call Me.Close()
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Disabling btnImport also keeps the form open, because FormClosing cancels the close while
    ''' that button is disabled.
    ''' </summary>
    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Try
            btnImport.Enabled = False
            btnClose.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            ' Start returns at once; the cursor and both buttons are restored by EndUpload once
            ' UploadData has finished on the worker thread.
            Dim oThread As New System.Threading.Thread(AddressOf UploadData)
            oThread.Start()
        Catch ex As Exception
            Call ErrorLog(ex)
            ' If the thread could not start, the Finally block of UploadData will never run, so
            ' the controls are restored here.
            Call EndUpload()
        End Try
    End Sub

    ''' <summary>
    ''' Safe to call from either thread. From the worker it posts itself to the UI thread. On the UI
    ''' thread it resets the cursor and turns both buttons back on.
    ''' </summary>
    Private Sub EndUpload()
        Try
            ' BeginInvoke does not wait, so the worker ends even when the form is gone.
            If Me.InvokeRequired Then
                ' Once the form is disposed nothing is posted, and the call just returns.
                If Not Me.IsDisposed Then Me.BeginInvoke(New MethodInvoker(AddressOf EndUpload))
            Else
                Me.Cursor = Cursors.Default
                btnClose.Enabled = True
                btnImport.Enabled = True
            End If
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. Each ticked row that has a file name goes through these steps:
    ''' the file must exist, ValidateFilename must pass, the pre-procedure must run, the extension
    ''' must check out, the load must succeed, and then a table-specific step may follow. Problems
    ''' that do not stop the run are collected in sErrMsg and shown together at the end. The first
    ''' failed load ends the loop. Finally always calls EndUpload, even after an Exit Sub taken from
    ''' one of the prompts.
    ''' </summary>
    Private Sub UploadData()
        Dim bFileImported As Boolean
        Dim sErrMsg As String
        Dim sMsg As String
        ' Holds the text "True" once a loaded table's name contains MG13. After the loop, that
        ' text decides whether frmDisplayData opens.
        Dim bMG13 As String = "False"
        Try
            sMsg = ""
            sErrMsg = ""
            bFileImported = False

            Dim objUploadData As clsUploadData
            ' Starts at 1 to skip the header row.
            For i As Int32 = 1 To cfgImport.Rows.Count - 1
                If CBool(cfgImport.Rows(i)(cIMPORT)) Then
                    If Not IsNothing(cfgImport.Rows(i)(cFILENAME)) Then
                        ' This is the clsUploadData made by PopulateGridNew, possibly changed
                        ' since by the file dialog in cfgImport_CellButtonClick.
                        objUploadData = CType(cfgImport.Rows(i).UserData, clsUploadData)
                        ' A missing file adds a "File does not exists" line to sErrMsg. It still
                        ' counts as an attempted row for bFileImported.
                        If IO.File.Exists(objUploadData.FullPath) Then
                            'VALIDATE FILE
                            If Not ValidateFilename(objUploadData.FileName, objUploadData.TableName.ToUpper(), objUploadData.FileGroup) Then Continue For
                            'Do Pre SP process
                            If DoPreSPProcess(objUploadData.PreSP, objUploadData.TableName.ToUpper) Then
                                'Object's File
                                Dim sFiles() As String = CStr(cfgImport.Rows(i)(cFILENAME)).Trim.Split(".")
                                'Correct File
                                Dim sFilter() As String = objUploadData.Filter.Split("|")

                                ' sAllowed is later passed to FileToTableNew as the extension. It
                                ' is empty both for a "*" filter and for an extension that did not
                                ' match.
                                Dim bAllowed As Boolean = False
                                Dim sAllowed As String = String.Empty
                                ' Filter holds the Extensions setting split on "|", for example
                                ' "*.csv|*.txt" gives two pieces. Each piece is expected to have
                                ' at least two characters, because Substring(2, ...) is taken from
                                ' every piece.
                                For k As Int32 = 0 To sFilter.GetUpperBound(0)
                                    ' Substring(2, Length - 2) drops the first two characters, so
                                    ' "*.*" gives "*" and "*.csv" gives "csv".
                                    If sFilter(k).Substring(2, sFilter(k).Length - 2) = "*" Then
                                        sAllowed = ""
                                        bAllowed = True
                                        Exit For
                                    Else
                                        ' Only the first filter piece that is not "*" is ever
                                        ' compared. If the file name has a dot, the file is
                                        ' accepted whether or not its extension matches. sAllowed
                                        ' holds the extension (the text after the last dot) on a
                                        ' match and stays empty
                                        ' otherwise, e.g. "x.txt" against "*.csv" gives bAllowed
                                        ' True and sAllowed "". A name without a dot is accepted
                                        ' only through a "*" piece.
                                        If sFiles.Length > 1 Then
                                            ' Example: the file name "trade.csv" splits into
                                            ' "trade" and "csv". The last part is compared with
                                            ' "csv" taken from "*.csv", so sAllowed becomes "csv".
                                            If sFiles(sFiles.GetUpperBound(0)).ToString.Trim = sFilter(k).Substring(2, sFilter(k).Length - 2) Then
                                                sAllowed = sFiles(sFiles.GetUpperBound(0)).ToString.Trim()
                                            Else
                                                sAllowed = ""
                                            End If
                                            bAllowed = True
                                            Exit For
                                        End If

                                    End If

                                Next

                                ' bAllowed stays False only when no piece is "*" and the file name
                                ' has no dot. That case adds an "Incorrect extension" line to
                                ' sErrMsg further down.
                                If bAllowed Then
                                    ' The first argument is always "*". Separator, header and
                                    ' footer skipping, segment and database name all come from the
                                    ' row's settings.
                                    objUploadFile = New clsUploadFile("*", objUploadData.TableName, objUploadData.Description, objUploadData.FullPath, g_sConnStr, objUploadData.Seg, objUploadData.Separator, objUploadData.IgnoreFirstLine, objUploadData.IgnoreFooter, objUploadData.DBName, objUploadData.IgnoreTopLines)
                                    '2010-05-25
                                    m_ReadDailyImportLog.Add(objUploadData.FileName & objUploadData.FileGroup & "Started at" & Now.TimeOfDay.ToString)
                                    ' Each file gets a "Started" upload-log row here, then
                                    ' "Success" or "Failed" rows later. A matching line goes to
                                    ' the daily text log, where file name and group are joined
                                    ' with no separator.
                                    Call UTIL.mdlCommon.CreateUploadLog(objUploadData.FileName, objUploadData.FileGroup, g_sConnStr, "Started")

                                    ' Returns True when the file's data reached its table. On
                                    ' False, the Else branch at the end shows the error and stops
                                    ' the loop.
                                    If objUploadFile.FileToTableNew(sAllowed.Trim, objUploadData.Description) Then
                                        '--2010-05-28
                                        m_ReadDailyImportLog.Add(objUploadData.Description & " - Uploaded successfully at" & Now.TimeOfDay.ToString)
                                        sMsg = objUploadData.Description & " - Uploaded successfully"
                                        ' Updatelbl and UntickRow both wait on Invoke, so the
                                        ' label and the unticked box are in place before the next
                                        ' step. An unticked row is skipped if Import is pressed
                                        ' again.
                                        Call Updatelbl(sMsg)
                                        Application.DoEvents()
                                        Call UntickRow(i)
                                        ' Only a row whose data was loaded opens frmDisplayData
                                        ' after the loop.
                                        If objUploadData.TableName.Contains("MG13") Or objUploadData.TableName.Contains("MG 13") Then
                                            bMG13 = "True"
                                        End If
                                        ' The file is moved before the table-specific steps, so it
                                        ' has already left its folder even if a later margin step
                                        ' fails. MoveFile only acts on paths under "\Data Upload".
                                        Call MoveFile(objUploadData)
                                        ' A "Success" row is logged for the load itself. A
                                        ' table-specific step below then adds a second "Success"
                                        ' or a "Failed" row.
                                        m_ReadDailyImportLog.Add(objUploadData.FileName & objUploadData.FileGroup & "Success at" & Now.TimeOfDay.ToString)
                                        Call UTIL.mdlCommon.CreateUploadLog(objUploadData.FileName, objUploadData.FileGroup, g_sConnStr, "Success")
                                        ' The tests run in order: EXPOSUREMARGIN, NCDEXMARGIN,
                                        ' contains PS03, MCXMARGIN, contains HOLDING or ISIN. Only
                                        ' the first match runs. Table names were upper-cased when
                                        ' the grid was filled, so the Contains tests match the
                                        ' upper-case forms.
                                        If objUploadData.TableName.Trim.ToUpper = "EXPOSUREMARGIN" Then
                                            '--2010-05-25
                                            m_ReadDailyImportLog.Add(objUploadData.Description & " - Updating Exposure Margin at" & Now.TimeOfDay.ToString)
                                            sMsg = objUploadData.Description & " - Updating Exposure Margin"
                                            Call Updatelbl(sMsg)

                                            ' Returns True when the margin step succeeded. On
                                            ' False, a "Failed" row follows the earlier "Success"
                                            ' row for the same file.
                                            If SpanFile.UpdateExposureMargin() Then
                                                '--2010-05-28
                                                m_ReadDailyImportLog.Add(objUploadData.Description & " - Uploaded successfully at" & Now.TimeOfDay.ToString)
                                                sMsg = objUploadData.Description & " - Uploaded successfully"
                                                Call Updatelbl(sMsg)
                                                m_ReadDailyImportLog.Add(objUploadData.FileName & objUploadData.FileGroup & "Success at" & Now.TimeOfDay.ToString)
                                                Call UTIL.mdlCommon.CreateUploadLog(objUploadData.FileName, objUploadData.FileGroup, g_sConnStr, "Success")

                                            Else
                                                '--2010-05-28
                                                m_ReadDailyImportLog.Add(objUploadData.Description & " - Failed to read Exp Mgn to memory at" & Now.TimeOfDay.ToString)
                                                sMsg = objUploadData.Description & " - Failed to read Exp Mgn to memory"
                                                Call Updatelbl(sMsg)
                                                m_ReadDailyImportLog.Add(objUploadData.FileName & objUploadData.FileGroup & "Failed at" & Now.TimeOfDay.ToString)
                                                Call UTIL.mdlCommon.CreateUploadLog(objUploadData.FileName, objUploadData.FileGroup, g_sConnStr, "Failed")
                                                Call Updatelbl(sMsg)
                                            End If
                                        ElseIf objUploadData.TableName.Trim.ToUpper = "NCDEXMARGIN" Then
                                            '--2010-05-25
                                            m_ReadDailyImportLog.Add(objUploadData.Description & " - Updating Exposure Margin at" & Now.TimeOfDay.ToString)
                                            sMsg = objUploadData.Description & " - Updating Exposure Margin"
                                            Call Updatelbl(sMsg)

                                            ' Same pattern as the EXPOSUREMARGIN branch above, but
                                            ' calls the NCDEX margin step.
                                            If SpanFile.UpdateExposureMarginNCDEX() Then
                                                '--2010-05-28
                                                m_ReadDailyImportLog.Add(objUploadData.Description & " - Uploaded successfully at" & Now.TimeOfDay.ToString)
                                                sMsg = objUploadData.Description & " - Uploaded successfully"
                                                Call Updatelbl(sMsg)
                                                m_ReadDailyImportLog.Add(objUploadData.FileName & objUploadData.FileGroup & "Success at" & Now.TimeOfDay.ToString)
                                                Call UTIL.mdlCommon.CreateUploadLog(objUploadData.FileName, objUploadData.FileGroup, g_sConnStr, "Success")

                                            Else
                                                '--2010-05-28
                                                m_ReadDailyImportLog.Add(objUploadData.Description & " - Failed to read Exp Mgn to memory at" & Now.TimeOfDay.ToString)
                                                sMsg = objUploadData.Description & " - Failed to read Exp Mgn to memory"
                                                Call Updatelbl(sMsg)
                                                m_ReadDailyImportLog.Add(objUploadData.FileName & objUploadData.FileGroup & "Failed at" & Now.TimeOfDay.ToString)
                                                Call UTIL.mdlCommon.CreateUploadLog(objUploadData.FileName, objUploadData.FileGroup, g_sConnStr, "Failed")
                                            End If
                                        ElseIf objUploadData.TableName.Contains("PS03") Then
                                            ' Runs before the scrip master check and whatever the
                                            ' answer to the prompt below.
                                            SpanFile.UpdatePS03SPANExpDw()
                                            ' Returns False when the scrip master has not been
                                            ' uploaded for this table. That raises a Yes/No prompt
                                            ' from the worker thread.
                                            If SpanFile.chkScripMasterUpload(objUploadData.TableName.Trim) = False Then
                                                Dim mymsg As Integer = MsgBox("ScripMaster Not Uploaded. Do you want to continue?", MsgBoxStyle.YesNo)
                                                ' An answer of 7 leaves the whole run through Exit
                                                ' Sub. Later rows are skipped, the collected
                                                ' messages are not shown, and Finally still restores
                                                ' the buttons. Unlike the HOLDING branch, no
                                                ' "Failed" row is logged first.
                                                If mymsg = 7 Then
                                                    Exit Sub
                                                End If
                                                '--2010-05-25
                                                m_ReadDailyImportLog.Add(objUploadData.Description & " - Calculating Initial Margin (SPAN & Exp)... at" & Now.TimeOfDay.ToString)
                                                sMsg = objUploadData.Description & " - Calculating Initial Margin (SPAN & Exp)..."
                                                Call Updatelbl(sMsg)
                                                ' Both paths, scrip master present or the user chose
                                                ' to go on, run the same SPAN and exposure
                                                ' calculation with the table name and Seg.
                                                If SpanFile.UpdateAllPS03SPANExp(objUploadData.TableName.Trim, objUploadData.Seg) Then
                                                    '--2010-05-28
                                                    m_ReadDailyImportLog.Add(objUploadData.Description & " - Uploaded successfully at" & Now.TimeOfDay.ToString)
                                                    sMsg = objUploadData.Description & " - Uploaded successfully"
                                                    Call Updatelbl(sMsg)
                                                    m_ReadDailyImportLog.Add(objUploadData.FileName & objUploadData.FileGroup & "Success at" & Now.TimeOfDay.ToString)
                                                    Call UTIL.mdlCommon.CreateUploadLog(objUploadData.FileName, objUploadData.FileGroup, g_sConnStr, "Success")
                                                Else
                                                    '--2010-05-28
                                                    m_ReadDailyImportLog.Add(objUploadData.Description & " - SPAN Calculation Not Done. Please Upload SPAN File at" & Now.TimeOfDay.ToString)
                                                    sMsg = objUploadData.Description & " - SPAN Calculation Not Done. Please Upload SPAN File"
                                                    Call Updatelbl(sMsg)
                                                    m_ReadDailyImportLog.Add(objUploadData.FileName & objUploadData.FileGroup & "Failed at" & Now.TimeOfDay.ToString)
                                                    Call UTIL.mdlCommon.CreateUploadLog(objUploadData.FileName, objUploadData.FileGroup, g_sConnStr, "Failed")
                                                End If
                                            Else

                                                '--2010-05-25
                                                m_ReadDailyImportLog.Add(objUploadData.Description & " - Calculating Initial Margin (SPAN & Exp)... at" & Now.TimeOfDay.ToString)
                                                sMsg = objUploadData.Description & " - Calculating Initial Margin (SPAN & Exp)..."
                                                Call Updatelbl(sMsg)
                                                If SpanFile.UpdateAllPS03SPANExp(objUploadData.TableName.Trim, objUploadData.Seg) Then
                                                    '--2010-05-28
                                                    m_ReadDailyImportLog.Add(objUploadData.Description & " - Uploaded successfully at" & Now.TimeOfDay.ToString)
                                                    sMsg = objUploadData.Description & " - Uploaded successfully"
                                                    Call Updatelbl(sMsg)
                                                    m_ReadDailyImportLog.Add(objUploadData.FileName & objUploadData.FileGroup & "Success at" & Now.TimeOfDay.ToString)
                                                    Call UTIL.mdlCommon.CreateUploadLog(objUploadData.FileName, objUploadData.FileGroup, g_sConnStr, "Success")
                                                Else
                                                    '--2010-05-28
                                                    m_ReadDailyImportLog.Add(objUploadData.Description & " - SPAN Calculation Not Done. Please Upload SPAN File at" & Now.TimeOfDay.ToString)
                                                    sMsg = objUploadData.Description & " - SPAN Calculation Not Done. Please Upload SPAN File"
                                                    Call Updatelbl(sMsg)
                                                    m_ReadDailyImportLog.Add(objUploadData.FileName & objUploadData.FileGroup & "Failed at" & Now.TimeOfDay.ToString)
                                                    Call UTIL.mdlCommon.CreateUploadLog(objUploadData.FileName, objUploadData.FileGroup, g_sConnStr, "Failed")
                                                End If
                                            End If
                                        ElseIf objUploadData.TableName.Trim.ToUpper = "MCXMARGIN" Then
                                            '--2010-05-25
                                            m_ReadDailyImportLog.Add(objUploadData.Description & " - Updating Exposure Margin at" & Now.TimeOfDay.ToString)
                                            sMsg = objUploadData.Description & " - Updating Exposure Margin"
                                            Call Updatelbl(sMsg)

                                            If SpanFile.UpdateExposureMarginMCX() Then
                                                '--2010-05-28
                                                m_ReadDailyImportLog.Add(objUploadData.Description & " - Uploaded successfully at" & Now.TimeOfDay.ToString)
                                                sMsg = objUploadData.Description & " - Uploaded successfully"
                                                Call Updatelbl(sMsg)
                                                m_ReadDailyImportLog.Add(objUploadData.FileName & objUploadData.FileGroup & "Success at" & Now.TimeOfDay.ToString)
                                                Call UTIL.mdlCommon.CreateUploadLog(objUploadData.FileName, objUploadData.FileGroup, g_sConnStr, "Success")
                                            Else
                                                '--2010-05-28
                                                m_ReadDailyImportLog.Add(objUploadData.Description & " - Failed to read Exp Mgn to memory at" & Now.TimeOfDay.ToString)
                                                sMsg = objUploadData.Description & " - Failed to read Exp Mgn to memory"
                                                Call Updatelbl(sMsg)
                                                m_ReadDailyImportLog.Add(objUploadData.FileName & objUploadData.FileGroup & "Failed at" & Now.TimeOfDay.ToString)
                                                Call UTIL.mdlCommon.CreateUploadLog(objUploadData.FileName, objUploadData.FileGroup, g_sConnStr, "Failed")
                                            End If
                                        ElseIf objUploadData.TableName.Contains("HOLDING") OrElse objUploadData.TableName.Contains("ISIN") Then
                                            If SpanFile.chkScripMasterUpload(objUploadData.TableName.Trim) = False Then
                                                Dim mymsg As Integer = MsgBox("ScripMaster Not Uploaded. Do you want to continue?", MsgBoxStyle.YesNo)
                                                ' An answer of 7 logs "Failed" and then leaves the
                                                ' run. The Finally block still calls EndUpload.
                                                If mymsg = 7 Then
                                                    '--2010-05-28
                                                    m_ReadDailyImportLog.Add(objUploadData.FileName & objUploadData.FileGroup & "Failed at" & Now.TimeOfDay.ToString)
                                                    Call UTIL.mdlCommon.CreateUploadLog(objUploadData.FileName, objUploadData.FileGroup, g_sConnStr, "Failed")
                                                    Exit Sub
                                                End If
                                            End If
                                        End If


                                    Else
                                        ' Shows the uploader's own message when it has one.
                                        ' Otherwise a generic message goes to the label and
                                        ' becomes the text of the final summary box.
                                        If Not (objUploadFile.ErrMsg = "") AndAlso Not IsNothing(objUploadFile.ErrMsg) Then
                                            MsgBox(objUploadFile.ErrMsg)
                                        Else
                                            m_ReadDailyImportLog.Add("Error Occurred For  " & objUploadData.FileGroup & "  Upload at" & Now.TimeOfDay.ToString)
                                            sMsg = "Error Occurred For  " & objUploadData.FileGroup & "  Upload"
                                            Call Updatelbl(sMsg)
                                        End If

                                        '--2010-05-28
                                        m_ReadDailyImportLog.Add(objUploadData.FileName & objUploadData.FileGroup & "Failed at" & Now.TimeOfDay.ToString)
                                        Call UTIL.mdlCommon.CreateUploadLog(objUploadData.FileName, objUploadData.FileGroup, g_sConnStr, "Failed")
                                        ' A failed load stops the loop, so later ticked rows are
                                        ' not tried. Messages collected so far, and the last
                                        ' status, are still shown.
                                        Exit For
                                    End If
                                Else
                                    sErrMsg = sErrMsg & "Incorrect extension for " & cfgImport.Rows(i)(cFILETYPE).ToString.Trim & vbCrLf
                                End If
                            Else
                                sErrMsg = sErrMsg & "File Pre Process failed for " & cfgImport.Rows(i)(cFILETYPE).ToString & vbCrLf
                            End If
                        Else
                            sErrMsg = sErrMsg & "File does not exists: " & cfgImport.Rows(i)(cFILETYPE).ToString.Trim & vbCrLf
                        End If
                        ' Set for every ticked row that has a file name, whatever happened to it.
                        ' So the last status text is shown whenever at least one row was
                        ' attempted.
                        bFileImported = True
                    End If
                End If
            Next

            ' Shown first: all per-row problems together, then the last status line as a separate
            ' box.
            If Not (sErrMsg = "") AndAlso Not IsNothing(sErrMsg) Then
                MsgBox(sErrMsg.Trim)
            End If

            If bFileImported Then
                MsgBox(lblStatus.Text.Trim)
            End If

            ' Called on the worker thread; ShowDisplayData marshals itself to the UI thread before opening the
            ' form.
            If bMG13 = "True" Then
                Dim st As String = "abc"
                ShowDisplayData(st)
            End If
        Catch ex As Exception
            Call ErrorLog(ex)
        Finally
            Call EndUpload()
        End Try
    End Sub
    ''' <summary>
    ''' Opens frmDisplayData as a child of the same MDI parent and sets mg13status. When called off
    ''' the UI thread it re-invokes itself through Invoke. Any exception is logged.
    ''' </summary>
    Public Sub ShowDisplayData(ByVal state As Object)
        Try


            If Me.InvokeRequired Then
                Me.Invoke(New dgShowDisplayData(AddressOf ShowDisplayData), state)
            Else
                Dim obj_frmDisplayData As New frmDisplayData
                obj_frmDisplayData.MdiParent = Me.MdiParent
                obj_frmDisplayData.Show()
                mg13status = "True"
            End If
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Has the same signature as ShowDisplayData, so Invoke can call it again on the UI thread.
    ''' </summary>
    Delegate Sub dgShowDisplayData(ByVal state As Object)

    ''' <summary>
    ''' Invoke blocks the worker until the label has been set, which keeps status updates in order
    ''' with the loading steps.
    ''' </summary>
    Private Sub Updatelbl(ByVal state As Object)
        If Me.InvokeRequired Then
            Me.Invoke(New dgUpdatelbl(AddressOf Updatelbl), state)
        Else
            lblStatus.Text = state
        End If
    End Sub

    Private Function DoPreSPProcess(ByVal sPreSPName As String, ByVal sTableName As String) As Boolean
        Try
            Dim objADO As New clsADO
            If Not sPreSPName.Trim = "" Then
                objADO.BuildNewSQLCommand(sPreSPName)
                If sPreSPName.Trim.ToUpper = "PROC_TRUNCATETEMPTABLE" Then
                    objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@TableName", sTableName.Trim, ParameterDirection.Input)
                End If

                Return objADO.ExecuteStoredProcedure(mdlCommon.g_sConnStr)
            Else
                Return True
            End If
        Catch ex As Exception
            Call ErrorLog(ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' A simpler loader that uses FileToTable with fixed settings: no header or footer skipping, no
    ''' database name and no top lines. It writes to lblStatus and the grid directly, so it must run
    ''' on the UI thread.
    ''' </summary>
    Private Sub ScripMasterUpload()
        Try
            Dim objUploadData As clsUploadData
            Dim sSep As String
            For i As Int32 = 1 To cfgImport.Rows.Count - 1
                If CBool(cfgImport.Rows(i)(0)) Then
                    objUploadData = CType(cfgImport.Rows(i).UserData, clsUploadData)
                    sSep = ","
                    ' The separator is "|" when the table name contains NSECASH, NSEFNO or BSECASH
                    ' at any position past its first character. Otherwise it is ",".
                    If objUploadData.TableName.IndexOf("NSECASH") > 0 OrElse objUploadData.TableName.IndexOf("NSEFNO") > 0 OrElse objUploadData.TableName.IndexOf("BSECASH") > 0 Then
                        sSep = "|"
                    End If
                    objUploadFile = New clsUploadFile("*", objUploadData.TableName, objUploadData.Description, objUploadData.FullPath, mdlCommon.g_sConnStr, objUploadData.Seg, sSep, False, False, "", 0)
                    If objUploadFile.FileToTable Then
                        lblStatus.Text = objUploadData.Description & " - Uploaded successfully"
                        lblStatus.Refresh()
                        Application.DoEvents()
                        cfgImport.Rows(i)(0) = False
                        Call MoveFile(objUploadData)
                    Else
                        If objUploadFile.ErrMsg <> "" Then MsgBox(objUploadFile.ErrMsg)
                    End If
                End If
            Next
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Reads the whole file, then writes it back with each LF replaced by CRLF. FileMode.Open does
    ''' not truncate the file, but the new text is never shorter, so every old character gets
    ''' overwritten. For example "a" LF "b" (3 characters) becomes "a" CR LF "b" (4 characters).
    ''' </summary>
    Private Sub PrepareVarMargin(ByVal sFileName As String)
        Try
            Dim fs As New IO.FileStream(sFileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
            Dim sr As New IO.StreamReader(fs)
            Dim str As String = sr.ReadToEnd
            sr.Close()
            fs.Close()
            fs = New IO.FileStream(sFileName, IO.FileMode.Open, IO.FileAccess.Write, IO.FileShare.ReadWrite)
            Dim sRw As New IO.StreamWriter(fs)
            str = str.Replace(vbLf, vbCrLf)
            sRw.Write(str)
            sRw.Close()
            fs.Close()
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Files under "\Data Upload" are moved into a folder named after today's date in dd-MMM-yy
    ''' form. That folder sits beside the file's own folder. Errors are only logged, so the import
    ''' is still reported as successful.
    ''' </summary>
    Private Sub MoveFile(ByVal objUploadData As clsUploadData)
        Try
            If objUploadData.ShortPath.StartsWith("\Data Upload") Then
                Dim sFolder As String = objUploadData.Folder
                ' Folder is expected to end with "\". Example: for "D:\Data Upload\NSE\" (19
                ' characters), InStrRev searches backward from position 18 and finds the "\" at
                ' position 15. Substring(0, 15) keeps "D:\Data Upload\", and the date folder is
                ' then added to that.
                sFolder = sFolder.Substring(0, InStrRev(sFolder, "\", sFolder.Length - 1)) & Now.ToString("dd-MMM-yy") & "\"
                If Not IO.Directory.Exists(sFolder) Then IO.Directory.CreateDirectory(sFolder)
                Dim sDestFile As String = sFolder & objUploadData.FileName
                ' Copy with overwrite followed by Delete replaces any file of the same name
                ' already in the dated folder.
                IO.File.Copy(objUploadData.FullPath, sDestFile, True)
                IO.File.Delete(objUploadData.FullPath)
            End If
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' The ellipsis on the file name column opens a file dialog that starts in the row's folder and
    ''' uses its filter. A chosen file updates the row's settings and ticks the row. The ellipsis on
    ''' the file type column shows that table's column layout in cfgFileFormat.
    ''' </summary>
    Private Sub cfgImport_CellButtonClick(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles cfgImport.CellButtonClick
        Try
            Using objOpenFile As New OpenFileDialog
            If e.Col = cFILENAME Then
                Dim objUploadData As clsUploadData = CType(cfgImport.Rows(e.Row).UserData, clsUploadData)

                objOpenFile.InitialDirectory = objUploadData.Folder
                objOpenFile.Filter = objUploadData.Filter
                If objOpenFile.ShowDialog = Windows.Forms.DialogResult.OK Then
                    ' The close handler saves the path of each row whose Changed flag is set, and
                    ' writes it to both tables.
                    objUploadData.Update(objOpenFile.FileName)
                    cfgImport.Item(e.Row, e.Col) = objUploadData.ShortPath
                    cfgImport.Rows(e.Row).UserData = objUploadData
                    cfgImport.Item(e.Row, cIMPORT) = True
                End If
            ElseIf e.Col = cFILETYPE Then
                Dim objUploadData As clsUploadData = CType(cfgImport.Rows(e.Row).UserData, clsUploadData)
                Call uploadfileFormat(objUploadData)

                cfgFileFormat.ContextMenuStrip = cmnuCRISP
            End If
            End Using
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the UserData text of the row under the mouse. MouseRow &gt; 0 leaves out the header,
    ''' and also the -1 returned outside any row. SetToolTip is only called when the text differs,
    ''' so it is not reset on every mouse move.
    ''' </summary>
    Private Sub cfgImport_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cfgImport.MouseMove
        Try
            Dim sToolTip As String = String.Empty

            With cfgImport
                If .MouseRow > 0 AndAlso Not .Rows(.MouseRow).UserData Is Nothing Then
                    sToolTip = .Rows(.MouseRow).UserData.ToString
                End If

                If sToolTip <> ToolTip1.GetToolTip(cfgImport) Then
                    ToolTip1.SetToolTip(cfgImport, sToolTip)
                End If
            End With
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Turns the menu item back on, which lets the user open this form again.
    ''' </summary>
    Private Sub frmFileImport_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            MDIMenuItem.Enabled = True
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Doubles each single quote so a value can sit inside a quoted SQL literal, and turns Nothing
    ''' into "". For example a'b becomes a''b.
    ''' </summary>
    Private Shared Function SqlQuote(ByVal sValue As String) As String
        Return If(sValue, "").Replace("'", "''")
    End Function

    ''' <summary>
    ''' While an import is running, the close is cancelled. Otherwise, every row whose settings were
    ''' changed writes its full path to FileImport and FileImportNew, matched on file type (grid
    ''' column 1) and this form's group. An error is logged and the form still closes.
    ''' </summary>
    Private Sub frmFileImport_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' The form stays open while an import is running on the worker thread.
            If Not btnImport.Enabled Then
                e.Cancel = True
                Exit Sub
            End If
            Dim objADO As New clsADO
            Dim objUploadData As clsUploadData
            For i As Int32 = 1 To cfgImport.Rows.Count - 1
                objUploadData = CType(cfgImport.Rows(i).UserData, clsUploadData)
                If objUploadData.Changed Then
                    Dim sSQL As String = "UPDATE FileImport SET FileName='" & SqlQuote(objUploadData.FullPath) & "' WHERE FileType='" & SqlQuote(cfgImport.Rows(i)(1).ToString) & "' AND FileGroup='" & SqlQuote(m_sFileGroup) & "'"
                    objADO.ExecuteNonQuery(sSQL, mdlCommon.g_sConnStr)
                    sSQL = "UPDATE FileImportNew SET FileName='" & SqlQuote(objUploadData.FullPath) & "' WHERE FileType='" & SqlQuote(cfgImport.Rows(i)(1).ToString) & "' AND FileGroup='" & SqlQuote(m_sFileGroup) & "'"
                    objADO.ExecuteNonQuery(sSQL, mdlCommon.g_sConnStr)
                End If
            Next
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmFileImport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            m_sTitle = Me.Text
            chkAll.Checked = False
            '2010-06-24
            lblStatus.Text = ""
            lblSegment.Visible = True
            ccbSeg.Visible = True
            Call mdlCommon.ColorForm(Me)
            Call SetUpGrid()
            ccbSeg.Items.AddRange(xHawkEyeStructures.Custom.GetAllSegmentsAllowed(gblVar))
            ' Item 0 acts as the choice that excludes all others (see ccbSeg_ItemCheck).
            ccbSeg.SetItemChecked(0, True)
            m_sSegment = "-1"
            Call PopulateGridNew()
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Raised by clsUploadFile while it loads, which can be on the worker thread, so the work goes
    ''' through uPDATELBLNEW.
    ''' </summary>
    Private Sub objUploadFile_UpdateStatus(ByVal sStatus As String) Handles objUploadFile.UpdateStatus
        Try
            '2010-05-25
            Call uPDATELBLNEW(sStatus)
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' From another thread it invokes Updatelbl rather than itself. So the Refresh and DoEvents
    ''' lines run only when it is called on the UI thread.
    ''' </summary>
    Private Sub uPDATELBLNEW(ByVal sStatus As String)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New dgUpdatelbl(AddressOf Updatelbl), sStatus)
            Else
                lblStatus.Text = sStatus
                lblStatus.Refresh()
                Application.DoEvents()
            End If

        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Matches Updatelbl; also used by uPDATELBLNEW.
    ''' </summary>
    Private Delegate Sub dgUpdatelbl(ByVal state As Object)
    Private Delegate Sub dguPDATELBLNEW(ByVal sStatus As String)

    ''' <summary>
    ''' Clears the import tick of one row. From the worker it waits on Invoke until the change has
    ''' been made.
    ''' </summary>
    Private Sub UntickRow(ByVal iRow As Int32)
        If Me.InvokeRequired Then
            Me.Invoke(New dgUntickRow(AddressOf UntickRow), iRow)
        Else
            cfgImport.Rows(iRow)(cIMPORT) = False
        End If
    End Sub
    Private Delegate Sub dgUntickRow(ByVal iRow As Int32)
#End Region

#Region " Grid Handling "
    ''' <summary>
    ''' Builds header and cell styles and the four columns. Each entry in the column table gives the
    ''' header text, data type, an empty string, width, a flag and the column index.
    ''' </summary>
    Private Sub SetUpGrid()
        Try
            'prepare the grid for use
            Dim objCFG As New clsGridSetting(cNOOFCOLS)
            Dim enuGeneral As clsGridSetting.GeneralSetting

            'set DB columns
            enuGeneral = New clsGridSetting.GeneralSetting
            Dim fFont As New System.Drawing.Font("Tahoma", 8.25, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)

            'header settings
            enuGeneral.Header.BackColor = Color.FromArgb(255, 0, 100, 222)
            enuGeneral.Header.ForeColor = Color.White
            enuGeneral.Header.Border.Color = Color.FromArgb(50, 255, 255, 255)
            enuGeneral.Header.Font = fFont
            ' Read before Content.Border.Width is set to 1 below, so the header takes whatever
            ' width the content border had at that moment.
            enuGeneral.Header.Border.Width = enuGeneral.Content.Border.Width

            'content settings
            enuGeneral.Content.BackColor = Color.White
            enuGeneral.Content.ForeColor = Color.Black
            enuGeneral.Content.Border.Width = 1
            enuGeneral.Content.Border.Color = Color.FromArgb(50, Color.Gray.R, Color.Gray.G, Color.Gray.B)

            enuGeneral.bAllowColResizing = True
            enuGeneral.bAllowRowResizing = True
            enuGeneral.bColLine = True
            enuGeneral.bRowLine = True
            objCFG.GenSetting = enuGeneral

            'Set column info
            Dim vaColDetails(,) As Object = {{"", clsGridSetting.MyType.Boolean, "", 20, True, cIMPORT}, _
                                             {"File Type", clsGridSetting.MyType.String, "", 185, True, cFILETYPE}, _
                                             {"File Name", clsGridSetting.MyType.String, "", 285, True, cFILENAME}, _
                                             {"Extensions", clsGridSetting.MyType.String, "", 285, False, cEXTENSION}}
            Call objCFG.SetColDetails(vaColDetails)
            Call objCFG.SetupHeader(cfgImport)
            Call objCFG.SetUpGrid(cfgImport)
            ' No fixed column, so the tick column can be edited. Row 0 is still used as the
            ' header.
            cfgImport.Cols.Fixed = 0

            ' Columns 1 and 2 are the file type and file name columns. Their ellipsis buttons
            ' raise CellButtonClick, which is handled above.
            cfgImport.Cols(1).ComboList = "..." 'need this to show the ... button
            cfgImport.Cols(2).ComboList = "..." 'need this to show the ... button
            cfgImport.ShowButtons = C1.Win.C1FlexGrid.ShowButtonsEnum.Always 'need this to show the ... button
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub

    Private Sub PopulateGrid()
        Try
            Dim objADO As New clsADO

            Dim sSPName As String = "Proc_GETFileImportRights"
            objADO.BuildNewSQLCommand(sSPName)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", gblVar.UserID, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@FileGroup", m_sFileGroup, ParameterDirection.Input)
            Dim dt As DataTable = objADO.GetDataTableFromSP(mdlCommon.g_sConnStr)

            If Not dt Is Nothing Then
                cfgImport.Rows.Count = dt.Rows.Count + 1

                Dim objUploadData As clsUploadData
                For i As Int32 = 0 To dt.Rows.Count - 1
                    cfgImport.Rows(i + 1)(cIMPORT) = True
                    cfgImport.Rows(i + 1)(cFILETYPE) = dt.Rows(i)("FileType").ToString()
                    cfgImport.Rows(i + 1)(cEXTENSION) = dt.Rows(i)("Extensions").ToString()
                    objUploadData = New clsUploadData
                    objUploadData.Update(dt.Rows(i)("FileName").ToString())
                    cfgImport.Rows(i + 1)(cFILENAME) = objUploadData.ShortPath
                    objUploadData.TableName = dt.Rows(i)("TableName").ToString().Trim.ToUpper()
                    objUploadData.Description = dt.Rows(i)("Description").ToString()
                    objUploadData.IgnoreFirstLine = CBool(dt.Rows(i)("IgnoreFirstLine"))
                    objUploadData.IgnoreTopLines = ClassLibrary.mdlCommon.Conv2Int(dt.Rows(i)("IgnoreFirstLine"))
                    objUploadData.FileGroup = dt.Rows(i)("FileType").ToString()
                    objUploadData.Filter = dt.Rows(i)("Extensions").ToString()
                    cfgImport.Rows(i + 1).UserData = objUploadData
                Next
            End If
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub

    Private Sub PopulateGridNew()
        Try
            Dim objADO As New clsADO

            Dim sSPName As String = "Proc_GETFileImportRights"
            objADO.BuildNewSQLCommand(sSPName)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", gblVar.UserID, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@FileGroup", m_sFileGroup, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", m_sSegment, ParameterDirection.Input)
            Dim dt As DataTable = objADO.GetDataTableFromSP(mdlCommon.g_sConnStr)

            If Not dt Is Nothing Then
                ' Resizing to the table's row count plus one drops rows from any earlier load. If
                ' dt is Nothing, the grid is left as it was.
                cfgImport.Rows.Count = dt.Rows.Count + 1
                Dim objUploadData As clsUploadData
                For i As Int32 = 0 To dt.Rows.Count - 1
                    ' New rows copy the state of the select-all box rather than being ticked.
                    cfgImport.Rows(i + 1)(cIMPORT) = chkAll.Checked
                    cfgImport.Rows(i + 1)(cFILETYPE) = CStr(dt.Rows(i)("FileType")).Trim
                    cfgImport.Rows(i + 1)(cEXTENSION) = CStr(dt.Rows(i)("Extensions")).Trim
                    objUploadData = New clsUploadData
                    objUploadData.Update(CStr(dt.Rows(i)("FileName")).Trim)
                    cfgImport.Rows(i + 1)(cFILENAME) = objUploadData.ShortPath
                    objUploadData.TableName = CStr(dt.Rows(i)("TableName")).Trim.ToUpper()
                    objUploadData.Description = CStr(dt.Rows(i)("Description")).Trim()
                    objUploadData.IgnoreFirstLine = CBool(dt.Rows(i)("IgnoreFirstLine"))
                    objUploadData.IgnoreTopLines = ClassLibrary.mdlCommon.Conv2Int(dt.Rows(i)("IgnoreFirstLine"))
                    objUploadData.FileGroup = CStr(dt.Rows(i)("FileType")).Trim
                    If dt.Columns.IndexOf("Separator") <> -1 Then
                        objUploadData.Separator = CStr(dt.Rows(i)("Separator"))
                    Else
                        objUploadData.Separator = ","
                    End If

                    ' A Segment column feeds both Segment and Seg, the second as a Short. Seg is
                    ' what clsUploadFile and the PS03 calculation receive.
                    If dt.Columns.IndexOf("Segment") <> -1 Then
                        objUploadData.Segment = CInt(dt.Rows(i)("Segment"))
                    Else
                        objUploadData.Segment = eUploadType.NSE
                    End If

                    If dt.Columns.IndexOf("PreSP") <> -1 Then
                        objUploadData.PreSP = CStr(dt.Rows(i)("PreSP")).Trim
                    Else
                        objUploadData.PreSP = ""
                    End If

                    If dt.Columns.IndexOf("PostSP") <> -1 Then
                        objUploadData.PostSP = CStr(dt.Rows(i)("PostSP")).Trim
                    Else
                        objUploadData.PostSP = ","
                    End If
                    If dt.Columns.IndexOf("IgnoreFooter") <> -1 Then
                        objUploadData.IgnoreFooter = CBool(dt.Rows(i)("IgnoreFooter"))
                    Else
                        objUploadData.IgnoreFooter = False
                    End If
                    If dt.Columns.IndexOf("Fields") <> -1 Then
                        objUploadData.Fields = CStr(dt.Rows(i)("Fields")).Trim
                    Else
                        objUploadData.Fields = "*"
                    End If
                    If dt.Columns.IndexOf("Extensions") <> -1 Then
                        objUploadData.Filter = CStr(dt.Rows(i)("Extensions")).Trim
                    Else
                        objUploadData.Filter = ","
                    End If
                    If dt.Columns.IndexOf("DBName") <> -1 Then
                        objUploadData.DBName = CStr(dt.Rows(i)("DBName")).Trim
                    Else
                        objUploadData.DBName = ""
                    End If
                    If dt.Columns.IndexOf("Segment") <> -1 Then
                        objUploadData.Seg = CShort(dt.Rows(i)("Segment"))
                    Else
                        objUploadData.Seg = 0
                    End If
                    cfgImport.Rows(i + 1).UserData = objUploadData
                Next
            End If
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub
#End Region


    ''' <summary>
    ''' Writes to grid rows 1 through Count - 1. When only the header row exists, the upper bound is
    ''' -1 and nothing is written.
    ''' </summary>
    Private Sub chkAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAll.CheckedChanged
        Try
            For iRow As Int32 = 0 To cfgImport.Rows.Count - 2
                cfgImport.Rows(iRow + 1)(cIMPORT) = chkAll.Checked
            Next
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the active column definitions of a table as a sideways grid. Column 0 holds the three
    ''' result column names as row captions. Each definition fills one column from 1 on, with name,
    ''' maximum length and data type in rows 0 to 2; for example, four definitions give five
    ''' columns. The form is made 400 pixels tall to show the grid.
    ''' </summary>
    Private Sub uploadfileFormat(ByVal oUploadData As clsUploadData)
        Try
            Dim strtablename As String = oUploadData.TableName
            Dim objADO As New clsADO
            Dim sSQL As String
            sSQL = "SELECT ColumnName,MaxLength,DataType FROM uploadFileFormat WHERE TableName='" & SqlQuote(strtablename) & "' AND Active=1"

            Dim dt As DataTable = objADO.GetDataTable(sSQL, mdlCommon.g_sConnStr)
            If Not IsNothing(dt) Then
                With cfgFileFormat
                    Dim j As Short
                    For j = 0 To dt.Columns.Count - 1
                        .Item(j, 0) = dt.Columns(j).ColumnName
                    Next
                End With
            Else
            End If

            If Not IsNothing(dt) Then
                lblFileFormat.Visible = True
                Me.Size = New Size(Me.Size.Width, 400)
                With cfgFileFormat
                    .Visible = True
                    .Redraw = True
                    .Rows.Fixed = 1
                    .Rows.Count = 3
                    .Cols.Count = dt.Rows.Count + 1
                    If dt.Rows.Count > 0 Then
                        Dim i As Short
                        For i = 0 To dt.Rows.Count - 1
                            .Item(0, i + 1) = dt.Rows(i)(0).ToString
                            .Item(1, i + 1) = dt.Rows(i)(1).ToString
                            .Item(2, i + 1) = dt.Rows(i)(2).ToString
                        Next
                    End If
                    .Rows(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
                End With
            Else

            End If
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Records which format column the menu was opened on.
    ''' </summary>
    Private Sub cmnuCRISP_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmnuCRISP.Opening
        Try
            Dim iCol As Integer = cfgFileFormat.MouseCol
            If iCol >= 0 Then m_iCurrCol = iCol
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Exports the file format grid as it is shown, through clsSaveExcel.
    ''' </summary>
    Private Sub cmnu_SaveAs_CSV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnu_SaveAs_CSV.Click
        Try
            Dim objXLS As New clsSaveExcel
            objXLS.SaveCSV(cfgFileFormat)
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Joins the values of the checked segments with commas, for example values 1 and 3 give "1,3",
    ''' then reloads the grid for them. With nothing checked, the grid is cut down to its fixed
    ''' rows. The title always shows the control's text after the original form title.
    ''' </summary>
    Private Sub ccbSeg_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ccbSeg.TextChanged
        Try
            If ccbSeg.CheckedItems.Count <> 0 Then
                m_sSegment = CStr(CType(ccbSeg.CheckedItems(0), ClassLibrary.clsValDescPair).Value)
                For iCount As Integer = 1 To ccbSeg.CheckedItems.Count - 1
                    m_sSegment = m_sSegment & "," & CStr(CType(ccbSeg.CheckedItems(iCount), ClassLibrary.clsValDescPair).Value)
                Next
                '2010-05-26
                Call PopulateGridNew()
            Else
                cfgImport.Rows.Count = cfgImport.Rows.Fixed

            End If
            Me.Text = m_sTitle & " - " & ccbSeg.Text
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' While item 0 is checked, any item being changed is forced to Unchecked, so other segments
    ''' cannot be added until item 0 is cleared. Checking or unchecking item 0 clears all other
    ''' items. For example, with item 0 checked, ticking item 2 leaves it unticked.
    ''' </summary>
    Private Sub ccbSeg_ItemCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles ccbSeg.ItemCheck
        Try
            If ccbSeg.GetItemCheckState(0) = CheckState.Checked Then
                e.NewValue = CheckState.Unchecked
            End If
            If e.Index = 0 Then
                For i As Int16 = 1 To ccbSeg.Items.Count - 1
                    ccbSeg.SetItemCheckState(i, CheckState.Unchecked)
                Next
            End If
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub
End Class
