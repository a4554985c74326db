' Windows form that lists back-office steps in one C1FlexGrid and runs them, with its behaviour
' chosen by the ProcessType held in CurrProcess. On load it builds the grid columns, then fills
' the rows from a fixed step table kept in CurrSteps, or from UploadLog or FileImport rows read
' from the database. The start button walks the rows in order. Day-end and validation rows call
' their stored procedures and stop at the first failure, file rows run only when ticked and go
' through DoGenerateFileProcess, and scrip-master rows start the MasterUpdates routine chosen by
' their code. Each row's state is shown as an image from ImgPrcStep plus text in Desc, and
' updateGrid lets another thread set both for a row by its code. While the form is open the main
' window's file-upload-status menu item stays disabled.
Imports ClassLibrary
Imports ClassLibrary.mdlCommon
Imports System.IO.Directory
Imports RMS.Connectivity
Imports RMS.Connectivity.clsRMSConnectionFactory
Imports C1.Win.C1FlexGrid
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Public Class frmProcess

    ''' <summary>
    ''' Selects the title, the row source and what the start button does; DayEndProcess is 0, so it
    ''' is the mode CurrProcess reports when it is never set.
    ''' </summary>
    Public Enum ProcessType
        DayEndProcess = 0
        ValidateProcess = 1
        GenerateFile = 2
        FileUploadStatus = 3
        ScripMaster = 4
    End Enum
    ''' <summary>
    ''' Row states; GetCellImage maps each to an image at index 0, 1 and 2 of ImgPrcStep, and
    ''' updateGrid receives one from callers outside this form.
    ''' </summary>
    Public Enum ProcessSteps
        Processing = 0
        Success = 1
        ErrorOccured = 2
    End Enum
    Private WithEvents oclsMasterUpdates As New MasterUpdates.clsMasterUpdates()
    Private sCallerGridforMenu As String = ""
    ''' <summary>
    ''' Has the same signature as updateGrid, so updateGrid can pass itself to Invoke and be run
    ''' again on the UI thread.
    ''' </summary>
    Private Delegate Sub dg_updateGrid(ByVal sExch As String, ByVal sExchType As String, ByVal sMessage As String, ByVal oStep As ProcessSteps)

    ''' <summary>
    ''' Step table shown in the grid. Column 0 holds the stored procedure or file key, column 1 the
    ''' display name used in result messages, and column 2 the initial Desc text. Table row i is
    ''' grid row i + 1 because grid row 0 is the header. It stays Nothing in the upload-status and
    ''' scrip-master modes, which fill the grid from the database.
    ''' </summary>
    Private CurrSteps(,) As String
    Private m_oCurrProcess As ProcessType
    Private Const cFILENAME As Integer = 4
    ''' <summary>
    ''' Number of grid columns built by SetUpGrid: a tick box, Status, Process, Desc and Proc.
    ''' </summary>
    Private Const cNOOFCOLS As Integer = 5

    ''' <summary>
    ''' Must be set before the form loads, because Load reads it to pick the grid rows; the setter
    ''' also changes the window title at once.
    ''' </summary>
    Public Property CurrProcess() As ProcessType
        Get
            CurrProcess = m_oCurrProcess
        End Get
        Set(ByVal Value As ProcessType)
            m_oCurrProcess = Value
            SetTitle(Value)
        End Set
    End Property
    ''' <summary>
    ''' A value not listed here leaves the caption unchanged.
    ''' </summary>
    Private Sub SetTitle(ByVal cpType As ProcessType)
        Try
            Select Case cpType
                Case ProcessType.DayEndProcess
                    Me.Text = " Day End Process "
                Case ProcessType.ValidateProcess
                    Me.Text = " Process Validation "
                Case ProcessType.GenerateFile
                    Me.Text = "Generate Files"
                Case ProcessType.FileUploadStatus
                    Me.Text = "Process Completion Status"
                Case ProcessType.ScripMaster
                    Me.Text = "Scrip Master Upload Status"
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Runs the day-end stored procedures one after another on g_sConnStr, starting with the two
    ''' validation procedures, and reports each result in a message box. A False result from one
    ''' procedure does not stop the later ones. One clsADO is reused, and BuildNewSQLCommand is
    ''' called before each execute to switch the procedure name.
    ''' </summary>
    Private Sub DayEndProcess()
        ProcessValidation()
        Me.Cursor = Cursors.WaitCursor
        Dim csLiq As New clsADO
        csLiq.BuildNewSQLCommand("Proc_UpdateMargin")
        ' The margin and bonus steps report only success; a False result from either passes
        ' without a message.
        If csLiq.ExecuteStoredProcedure(g_sConnStr, Nothing) Then
            MsgBox("Margin Report Done")
        End If
        csLiq.BuildNewSQLCommand("Proc_Der_AfterMargin")
        Me.Cursor = Cursors.WaitCursor
        If csLiq.ExecuteStoredProcedure(g_sConnStr, Nothing) Then
            MsgBox(" A Category completed successfully.")
        Else
            MsgBox("A Category encountered an error")
        End If

        csLiq.BuildNewSQLCommand("Proc_Der_BeforeMargin")
        Me.Cursor = Cursors.WaitCursor
        If csLiq.ExecuteStoredProcedure(g_sConnStr, Nothing) Then
            MsgBox(" B Category completed successfully.")
        Else
            MsgBox("B Category encountered an error")
        End If

        csLiq.BuildNewSQLCommand("Proc_Der_Short")
        Me.Cursor = Cursors.WaitCursor
        If csLiq.ExecuteStoredProcedure(g_sConnStr, Nothing) Then
            MsgBox(" Short completed successfully.")
        Else
            MsgBox("Short encountered an error")
        End If

        csLiq.BuildNewSQLCommand("Proc_DER_MorningLiquidation")
        Me.Cursor = Cursors.WaitCursor
        If csLiq.ExecuteStoredProcedure(g_sConnStr, Nothing) Then
            MsgBox(" Morning Margin completed successfully.")
        Else
            MsgBox("Morning Margin encountered an error")
        End If

        csLiq.BuildNewSQLCommand("Proc_DER_BONUSCorp")
        Me.Cursor = Cursors.WaitCursor
        If csLiq.ExecuteStoredProcedure(g_sConnStr, Nothing) Then
            MsgBox("Bonus completed successfully")
        End If

        csLiq.BuildNewSQLCommand("Proc_DER_FNO")
        Me.Cursor = Cursors.WaitCursor
        If csLiq.ExecuteStoredProcedure(g_sConnStr, Nothing) Then
            MsgBox(" FNO completed successfully.")
        Else
            MsgBox("FNO encountered an error")
        End If

        csLiq.BuildNewSQLCommand("PROC_CleanData4Jholclients")
        Me.Cursor = Cursors.WaitCursor

        If csLiq.ExecuteStoredProcedure(g_sConnStr, Nothing) Then
            MsgBox(" Removed unwanted customer data.")
        Else
            MsgBox("Removed unwanted customer data encountered an error")
        End If

        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Runs Proc_UpdateStock and then Proc_UpdateLedBal, the same two procedures that head the
    ''' day-end step list. Each success gets a message and a False result passes silently. An
    ''' exception skips any remaining procedure and is logged.
    ''' </summary>
    Private Sub ProcessValidation()
        Try
            Dim csLiq As New clsADO
            csLiq.BuildNewSQLCommand("Proc_UpdateStock")
            If csLiq.ExecuteStoredProcedure(g_sConnStr, Nothing) Then
                MsgBox("Stock Update Done")
            End If
            csLiq.BuildNewSQLCommand("Proc_UpdateLedBal")
            If csLiq.ExecuteStoredProcedure(g_sConnStr, Nothing) Then
                MsgBox("Ledger Update Done ")
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Re-enables the main window's menu item that Load disabled, so it becomes usable again
    ''' however the form is closed.
    ''' </summary>
    Private Sub frmProcess_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Try
            g_oMDIRiskPert.mnuTools_FileUploadStatus.Enabled = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Columns are built first because every row loader addresses columns by name. Only
    ''' GenerateFile shows the tick column, where ticks select the files to make. FileUploadStatus
    ''' hides the start button because it only views today's log.
    ''' </summary>
    Private Sub frmProcess_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            SetUpGrid(CurrProcess = ProcessType.GenerateFile)
            Select Case CurrProcess
                Case ProcessType.DayEndProcess
                    LoadDayEndProcessinStepsGrid()
                Case ProcessType.ValidateProcess
                    LoadProcessValidationStepsinGrid()
                Case ProcessType.GenerateFile
                    LoadFiles2GenerateinGrid()
                Case ProcessType.FileUploadStatus
                    Me.btnStartProcess.Visible = False
                    LoadFileUploadStatus()
                Case ProcessType.ScripMaster
                    LoadMasterFileUploadStatus()
            End Select

            ' Attaches the context menu once the grid is set up, then disables the menu item that
            ' opened this form until the form closes.
            SetCMenuSource(Me.Controls)
            g_oMDIRiskPert.mnuTools_FileUploadStatus.Enabled = False
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Describes the five columns to clsGridSetting and applies the header and content styling to
    ''' c1Process; bShow decides whether the first column, the tick box, is visible.
    ''' </summary>
    Private Sub SetUpGrid(ByVal bShow As Boolean)
        Try
            Dim ArrObj(,) As Object
            Dim g_setting As New clsGridSetting(cNOOFCOLS)
            Dim General_Setting As New clsGridSetting.GeneralSetting
            Dim font3 As New Font("Tahoma", 8.25!, FontStyle.Bold, GraphicsUnit.Point)
            General_Setting.Header.BackColor = Color.FromArgb(255, 0, 100, 222)
            General_Setting.Header.ForeColor = Color.White
            General_Setting.Header.Border.Color = Color.FromArgb(50, 255, 255, 255)
            General_Setting.Header.Font = font3
            General_Setting.Header.Border.Width = General_Setting.Content.Border.Width

            General_Setting.Content.BackColor = Color.White
            General_Setting.Content.ForeColor = Color.Black
            General_Setting.Content.Border.Width = 1
            General_Setting.Content.Border.Color = Color.FromArgb(50, Color.Gray.R, Color.Gray.G, Color.Gray.B)

            General_Setting.bAllowColResizing = True
            General_Setting.bAllowRowResizing = True
            General_Setting.bColLine = True
            General_Setting.bRowLine = True

            g_setting.GenSetting = General_Setting


            ' Holds one row per column with six slots each. Slot 0 holds the names ("Status",
            ' "Process", "Desc", "Proc") by which the rest of the form finds columns, slot 1 holds
            ' the cell type and slot 4 holds visibility.
            ReDim ArrObj(cNOOFCOLS - 1, 5)

            ArrObj(0, 0) = ""
            ArrObj(0, 1) = clsGridSetting.MyType.Boolean
            ArrObj(0, 2) = ""
            ArrObj(0, 3) = 20
            ' The tick column is visible only when bShow is True, which Load passes only in
            ' GenerateFile mode.
            ArrObj(0, 4) = bShow
            ArrObj(0, 5) = 0

            ArrObj(1, 0) = "Status"
            ArrObj(1, 1) = clsGridSetting.MyType.Image
            ArrObj(1, 2) = ""
            ArrObj(1, 3) = 45
            ArrObj(1, 4) = True
            ArrObj(1, 5) = 1

            ArrObj(2, 0) = "Process"
            ArrObj(2, 1) = clsGridSetting.MyType.String
            ArrObj(2, 2) = ""
            ArrObj(2, 3) = 150
            ArrObj(2, 4) = True
            ArrObj(2, 5) = 2

            ArrObj(3, 0) = "Desc"
            ArrObj(3, 1) = clsGridSetting.MyType.String
            ArrObj(3, 2) = ""
            ArrObj(3, 3) = 150
            ArrObj(3, 4) = True
            ArrObj(3, 5) = 3

            ArrObj(4, 0) = "Proc"
            ArrObj(4, 1) = clsGridSetting.MyType.String
            ArrObj(4, 2) = ""
            ArrObj(4, 3) = 150
            ' Proc holds the procedure, file or master code and is hidden; only the upload-status
            ' view shows it, and there it reuses the column for the upload time.
            ArrObj(4, 4) = False
            ArrObj(4, 5) = 4


            g_setting.SetColDetails(ArrObj)
            g_setting.SetupHeader(c1Process)
            g_setting.SetUpGrid(c1Process)


            ' With no fixed columns, index 0 is the tick column that btnStartProcess reads with
            ' Item(0), and index 2 is Process.
            c1Process.Cols.Fixed = 0

            Select Case CurrProcess
                Case ProcessType.FileUploadStatus
                    c1Process.Cols.Item("Proc").Visible = True
                    c1Process.Cols.Item("Proc").Caption = "Time of upload"
                Case ProcessType.DayEndProcess
                    ' In C1FlexGrid, a ComboList of "..." gives the Process cells of the step
                    ' modes an ellipsis button.
                    c1Process.Cols.Item(2).ComboList = "..."
                Case ProcessType.GenerateFile
                    c1Process.Cols.Item(2).ComboList = "..."
                Case ProcessType.ValidateProcess
                    c1Process.Cols.Item(2).ComboList = "..."
            End Select

        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Sizes the grid to one header row plus one row per step, then copies each step's name,
    ''' initial text and key into Process, Desc and Proc. For example, a table with upper bound 8
    ''' (nine steps) gives ten rows. The table is kept in CurrSteps so that result messages can
    ''' reuse the display names.
    ''' </summary>
    Private Sub LoadProcessStepsinGrid(ByVal ProcessSteps(,) As String)
        Try
            With c1Process
                .Rows.Count = ProcessSteps.GetUpperBound(0) + 2
                For Counter As Integer = 0 To ProcessSteps.GetUpperBound(0)
                    .Rows(Counter + 1).Item("Process") = ProcessSteps(Counter, 1)
                    .Rows(Counter + 1).Item("Desc") = ProcessSteps(Counter, 2)
                    .Rows(Counter + 1).Item("Proc") = ProcessSteps(Counter, 0)
                Next
            End With
            ' CurrSteps is replaced only after every row is written; an exception in the loop
            ' leaves the previous table in place.
            CurrSteps = ProcessSteps
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The nine day-end steps, which btnStartProcess runs top to bottom, so the order here is the
    ''' run order. Column 0 is the stored procedure name passed to DoProcess.
    ''' </summary>
    Private Sub LoadDayEndProcessinStepsGrid()
        Try

            Dim Processes(8, 2) As String


            Processes(0, 0) = "Proc_UpdateStock"
            Processes(0, 1) = "Update Stock "
            Processes(0, 2) = "Not Started"

            Processes(1, 0) = "Proc_UpdateLedBal"
            Processes(1, 1) = "Update Ledger Balance "
            Processes(1, 2) = "Not Started"

            Processes(2, 0) = "Proc_UpdateMargin"
            Processes(2, 1) = "Margin Report "
            Processes(2, 2) = "Not Started"

            Processes(3, 0) = "Proc_Der_AfterMargin"
            Processes(3, 1) = " A Category"
            Processes(3, 2) = "Not Started"

            Processes(4, 0) = "Proc_Der_BeforeMargin"
            Processes(4, 1) = " B Category"
            Processes(4, 2) = "Not Started"

            Processes(5, 0) = "Proc_Der_Short"
            Processes(5, 1) = " Short"
            Processes(5, 2) = "Not Started"

            Processes(6, 0) = "Proc_DER_MorningLiquidation"
            Processes(6, 1) = "Morning Margin"
            Processes(6, 2) = "Not Started"

            Processes(7, 0) = "Proc_DER_BONUSCorp"
            Processes(7, 1) = "Bonus"
            Processes(7, 2) = "Not Started"

            Processes(8, 0) = "Proc_DER_FNO"
            Processes(8, 1) = "FNO"
            Processes(8, 2) = "Not Started"

            LoadProcessStepsinGrid(Processes)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' The two validation steps, which are the same procedures ProcessValidation runs.
    ''' </summary>
    Private Sub LoadProcessValidationStepsinGrid()
        Try

            Dim Processes(1, 2) As String

            Processes(0, 0) = "Proc_UpdateStock"
            Processes(0, 1) = "Stock "
            Processes(0, 2) = "Not Started"

            Processes(1, 0) = "Proc_UpdateLedBal"
            Processes(1, 1) = " Ledger"
            Processes(1, 2) = "Not Started"

            LoadProcessStepsinGrid(Processes)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' The five file keys for GenerateFile mode. Each key in column 0 must match a Case in
    ''' DoGenerateFileProcess, or the row ends in an error.
    ''' </summary>
    Private Sub LoadFiles2GenerateinGrid()
        Try

            Dim Processes(4, 2) As String

            Processes(0, 0) = "NEWOMNESTOCK"
            Processes(0, 1) = "NEW OMNYSYS STOCK"
            Processes(0, 2) = "Not Started"

            Processes(1, 0) = "NEWOMNELIMIT"
            Processes(1, 1) = "NEW OMNYSYS LIMIT"
            Processes(1, 2) = "Not Started"

            Processes(2, 0) = "NEWOMNESCHEME"
            Processes(2, 1) = "NEW OMNYSYS SCHEME"
            Processes(2, 2) = "Not Started"

            Processes(3, 0) = "NEWOMNELIMIT_Comm"
            Processes(3, 1) = "NEW OMNYSYS LIMIT Comm"
            Processes(3, 2) = "Not Started"

            Processes(4, 0) = "NEWOMNESCHEME_Comm"
            Processes(4, 1) = "NEW OMNYSYS SCHEME Comm"
            Processes(4, 2) = "Not Started"

            LoadProcessStepsinGrid(Processes)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the grid rows for the current mode. ScripMaster asks for confirmation, then starts the
    ''' MasterUpdates routine that matches each row's Proc code. Day-end and validation run every
    ''' row's procedure in order and stop at the first failure. GenerateFile runs only ticked rows
    ''' and carries on after a failure.
    ''' </summary>
    Private Sub btnStartProcess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartProcess.Click
        Dim IColIndex As Integer
        Dim counter As Integer = 0
        IColIndex = c1Process.Cols.IndexOf("Status")
        Dim sProcess As String
        Try

            ' The MasterUpdates routines are called with three empty strings, and a row whose Proc
            ' code is not in the list below is skipped without a message.
            If CurrProcess = ProcessType.ScripMaster Then
                If MsgBox("Is updated files are placed under Masters folder of Server?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                    ' Row 0 is the header, so the data rows run from 1 to Rows.Count - 1; all
                    ' three branches use this range.
                    For counter = 1 To c1Process.Rows.Count - 1
                        sProcess = c1Process.Rows(counter).Item("Proc")

                        If sProcess = "NC" Then
                            MasterUpdates.mdlCommon.StartMASTERUPDATENC("", "", "")

                        ElseIf sProcess = "ND" Then
                            MasterUpdates.mdlCommon.StartMASTERUPDATENFO("", "", "")

                        ElseIf sProcess = "BC" Then
                            MasterUpdates.mdlCommon.StartMASTERUPDATEBC("", "", "")

                        ElseIf sProcess = "BD" Then
                            MasterUpdates.mdlCommon.StartMASTERUPDATEBD("", "", "")

                        ElseIf sProcess = "CU" Then
                            MasterUpdates.mdlCommon.StartMASTERUPDATENCU("", "", "")

                        ElseIf sProcess = "MX" Then
                            MasterUpdates.mdlCommon.StartMASTERUPDATEMX("", "", "")

                        ElseIf sProcess = "MU" Then
                            MasterUpdates.mdlCommon.StartMASTERUPDATEMU("", "", "")

                        End If
                    Next
                Else
                    MsgBox("Place files under MASTERS folder of Server, and then start process again.")
                End If
            ElseIf CurrProcess <> ProcessType.GenerateFile Then
                For counter = 1 To c1Process.Rows.Count - 1
                    ' The icon and text are set before the call so the row shows as running. Grid
                    ' row counter corresponds to CurrSteps row counter - 1.
                    c1Process.SetCellImage(counter, IColIndex, GetCellImage(ProcessSteps.Processing))
                    c1Process.Rows(counter).Item("Desc") = "Processing..."
                    If DoProcess(c1Process.Rows(counter).Item("Proc")) Then
                        c1Process.SetCellImage(counter, IColIndex, GetCellImage(ProcessSteps.Success))
                        c1Process.Rows(counter).Item("Desc") = CurrSteps(counter - 1, 1) & " done successfully."
                    Else
                        c1Process.SetCellImage(counter, IColIndex, GetCellImage(ProcessSteps.ErrorOccured))
                        c1Process.Rows(counter).Item("Desc") = " Error occured in processing " & CurrSteps(counter - 1, 1)
                        ' Later rows keep their "Not Started" text and get no status image.
                        Exit For
                    End If
                Next
            Else
                For counter = 1 To c1Process.Rows.Count - 1
                    ' Item(0) is the tick box; an unticked row keeps its current icon and text.
                    If c1Process.Rows(counter).Item(0) Then
                        c1Process.SetCellImage(counter, IColIndex, GetCellImage(ProcessSteps.Processing))
                        c1Process.Rows(counter).Item("Desc") = "Processing..."
                        If DoGenerateFileProcess(c1Process.Rows(counter).Item("Proc")) Then
                            c1Process.SetCellImage(counter, IColIndex, GetCellImage(ProcessSteps.Success))
                            c1Process.Rows(counter).Item("Desc") = CurrSteps(counter - 1, 1) & " done successfully."
                        Else
                            c1Process.SetCellImage(counter, IColIndex, GetCellImage(ProcessSteps.ErrorOccured))
                            c1Process.Rows(counter).Item("Desc") = CurrSteps(counter - 1, 0)
                            c1Process.Rows(counter).Item("Desc") = " Error occured in processing " & CurrSteps(counter - 1, 1)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ' Marks the row that was being processed when the exception occurred as failed.
            ' CurrSteps is Nothing in scrip-master mode, so the message then takes the name from
            ' the row's Process cell.
            ErrorLog(ex)
            c1Process.SetCellImage(counter, IColIndex, GetCellImage(ProcessSteps.ErrorOccured))
            If CurrSteps IsNot Nothing Then
                c1Process.Rows(counter).Item("Desc") = " Error occured in processing " & CurrSteps(counter - 1, 1)
            Else
                c1Process.Rows(counter).Item("Desc") = " Error occured in processing " & c1Process.Rows(counter).Item("Process")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Maps a step state to its image in ImgPrcStep; an unknown state or a failure to read the
    ''' image list returns Nothing instead of throwing.
    ''' </summary>
    Private Function GetCellImage(ByVal oProcessSteps As ProcessSteps) As Image
        Try
            Select Case oProcessSteps
                Case ProcessSteps.Processing
                    Return ImgPrcStep.Images(0)
                Case ProcessSteps.Success
                    Return ImgPrcStep.Images(1)
                Case ProcessSteps.ErrorOccured
                    Return ImgPrcStep.Images(2)
                Case Else
                    Return Nothing
            End Select
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Runs one stored procedure by name on g_sConnStr and returns its Boolean result. After a
    ''' logged exception the function ends with no Return and so yields False, which btnStartProcess
    ''' treats as a failed step.
    ''' </summary>
    Private Function DoProcess(ByVal pSPNAME As String) As Boolean
        Try
            Dim csLiq As New clsADO
            csLiq.BuildNewSQLCommand(pSPNAME)
            Return csLiq.ExecuteStoredProcedure(g_sConnStr, Nothing)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Makes one output file for the given key and returns the result of the UTIL.mdlCommon
    ''' generator it calls. Depending on the key, the generator receives either inline SQL or a
    ''' stored procedure name. A key with no matching Case, or a logged exception, falls out of the
    ''' function and yields False.
    ''' </summary>
    Private Function DoGenerateFileProcess(ByVal pSPNAME As String) As Boolean
        Try
            Select Case pSPNAME
                Case "AMR"
                    Dim strSQl As String
                    ' Each row starts with the literal '03' and ends with 'USL'; only clients with
                    ' ProductCode 2 and BusinessType 'E' in CustomerMaster are included.
                    strSQl = "SELECT '03',ClientCode,CONVERT(VARCHAR,LedBal),'USL' USL " & _
                             "FROM DERLedBal WITH(NOLOCK) WHERE ClientCode IN (SELECT ClientCode FROM CustomerMaster WITH(NOLOCK) WHERE ProductCode=2 and BusinessType='E')"

                    Return UTIL.mdlCommon.GenACERFile("AMR", strSQl, g_sConnStr)
                Case "BEN"
                    Dim strSQl As String
                    ' Leaves out clients listed in DebitClientInGSove or TradenotConfirmed, and
                    ' any zero Ben quantity. The SCode filter keeps numeric codes below 600000 and
                    ' every non-numeric code: '500325' stays, '600001' is dropped and 'ABC' stays.
                    strSQl = "SELECT '04', s.CCode, isnull(C.DPID,'DP DEFAULT'), ISIN, Ben,'USL' " & _
                             "FROM Stock s WITH(NOLOCK) LEFT JOIN CustomerMaster c ON c.ClientCode=s.CCode " & _
                             "INNER JOIN ScripNseBseMapping m ON m.LDCode=s.SCode " & _
                             "WHERE c.ProductCode=2 and BusinessType='E' " & _
                             "AND s.CCode NOT IN (SELECT Code from DebitClientInGSove UNION SELECT ClientId FROM TradenotConfirmed WITH(NOLOCK) ) " & _
                             "AND ((IsNumeric(SCode) = 1 AND convert(numeric,SCode) < 600000) OR IsNumeric(SCode)=0)" & _
                             "AND Ben<>0 "

                    Return UTIL.mdlCommon.GenACERFile("BEN", strSQl, g_sConnStr)
                Case "DPF"
                    Dim strSQl As String
                    ' Joins two halves with UNION ALL. Clients in DebitClientInGSove or
                    ' TradenotConfirmed report the DPF column, and all other clients report DPF1,
                    ' so a client appears in at most one half. Zero quantities are dropped, and
                    ' both halves use the '06' tag and the SCode filter used for BEN.
                    strSQl = " SELECT '06', s.CCode, isnull(C.DPID,'DP DEFAULT'), ISIN, DPF,'USL' " & _
                             " FROM Stock s WITH(NOLOCK) LEFT JOIN CustomerMaster c ON c.ClientCode=s.CCode and BusinessType='E'" & _
                             " INNER JOIN ScripNseBseMapping m ON m.LDCode=s.SCode" & _
                             " WHERE ProductCode=2 AND s.CCode IN ( SELECT Code from DebitClientInGSove WITH(NOLOCK) UNION SELECT ClientId FROM TradenotConfirmed WITH(NOLOCK)) " & _
                             " AND ((IsNumeric(SCode) = 1 AND convert(numeric,SCode) < 600000) OR IsNumeric(SCode)=0) AND DPF<>0 " & _
                             " UNION ALL " & _
                             " SELECT '06', s.CCode, isnull(C.DPID,'DP DEFAULT'), ISIN, DPF1,'USL' " & _
                             " FROM Stock s WITH(NOLOCK) LEFT JOIN CustomerMaster c ON c.ClientCode=s.CCode and BusinessType='E'" & _
                             " INNER JOIN ScripNseBseMapping m ON m.LDCode=s.SCode" & _
                             " WHERE ProductCode=2 AND s.CCode NOT IN ( SELECT Code from DebitClientInGSove WITH(NOLOCK) UNION SELECT ClientId FROM TradenotConfirmed WITH(NOLOCK)) " & _
                             " AND ((IsNumeric(SCode) = 1 AND convert(numeric,SCode) < 600000) OR IsNumeric(SCode)=0) AND DPF1<>0 "

                    Return UTIL.mdlCommon.GenACERFile("DPF", strSQl, g_sConnStr)
                Case "FNO"

                    Dim strSQl As String
                    ' Maps Profilecode to a scheme: 'EXPSQRF' gives 'EXPINTRA', 'NONSQOFF' gives
                    ' 'INTRADAY', and anything else gives 'MARGIN', including a client with no row
                    ' in cspdiffold. A blank Strike becomes '0' and a blank OptType becomes 'FF'.
                    ' Buy and sell amounts are kept as decimal(12,2) only when OptType is blank,
                    ' and are 0 otherwise.
                    strSQl = "SELECT '07', CID,CASE WHEN Profilecode ='EXPSQRF' THEN 'EXPINTRA' ELSE CASE  WHEN Profilecode='NONSQOFF' THEN 'INTRADAY' ELSE 'MARGIN' END END SCHEME  , Instrument, Symbol, Expiry, " & _
                             "CASE WHEN Strike ='' THEN '0' ELSE Strike END Strike,CASE WHEN OptType='' THEN 'FF' ELSE OptType END, " & _
                             "BuyQty, SellQty, CASE WHEN OptType='' THEN convert(decimal(12,2),BuyAmt,0)  ELSE 0 END BuyAmt, " & _
                             "CASE WHEN OptType='' THEN convert(decimal(12,2),SellAmt,0)  ELSE 0 END SellAmt " & _
                             "FROM FNODer FD WITH(NOLOCK) LEFT JOIN cspdiffold CD WITH(NOLOCK) " & _
                             "ON FD.CID = CD.CLIENTCODE   " & _
                             "WHERE CID IN ( SELECT ClientCode FROM CustomerMaster WITH(NOLOCK) WHERE ProductCode=2 and BusinessType='E') "

                    Return UTIL.mdlCommon.GenACERFile("FNO", strSQl, g_sConnStr)

                Case "CSP"
                    Dim strSP As String
                    ' CSP and the NEWOMNE keys pass a stored procedure name instead of SQL, so the
                    ' generator receives only the name and the connection string.
                    strSP = "PROC_DERCSPOnline"
                    Return UTIL.mdlCommon.GenCSPFile("CSP", strSP, g_sConnStr)

                Case "OLDLIMIT"
                    Dim strSP As String = "PROC_DERLimitNew"
                    ' The file path is the Output Files folder under the startup path, followed by
                    ' a prefix, today's date as yyyyMMdd and .CSV. OLDLIMIT and CTCLLIMIT call the
                    ' same procedure and differ only in file name and label, and so do OLDSCHEME
                    ' and CTCLSCHEME.
                    Dim sFileName As String = Application.StartupPath & "\Output Files\" & "OLDLIMIT" & Now.ToString("yyyyMMdd") & ".CSV"
                    Return UTIL.mdlCommon.GenCSVFile3("OldLimit", strSP, sFileName, g_sConnStr)

                Case "OLDSCHEME"
                    Dim strSP As String = "PROC_DERSchemeNew"
                    Dim sFileName As String = Application.StartupPath & "\Output Files\" & "OLDSCHEME" & Now.ToString("yyyyMMdd") & ".CSV"
                    Return UTIL.mdlCommon.GenCSVFile3("OldSCHEME", strSP, sFileName, g_sConnStr)


                Case "OLDSTOCK"

                    Dim strSQl As String
                    ' Selects stock with non-zero DPF for ProductCode 1 clients. The NSE symbol is
                    ' used when present, otherwise ScripCode. Rows where both come out blank, or
                    ' both are NULL, are dropped, and the outer SELECT appends one empty column.
                    strSQl = "SELECT *,'' FROM (  " & _
                             "SELECT s.CCode, DPF, CASE WHEN sm.NSESymbol='' OR SM.NSESYMBOL IS NULL THEN '' ELSE RTRIM(sm.NSESymbol)  END NSESYMBOL  , " & _
                             "CASE WHEN sm.NSESymbol='' THEN sm.ScripCode ELSE '' END SCRIPCODE  FROM Stock S WITH(NOLOCK) LEFT JOIN ScripNseBseMapping sm ON sm.LDCode=s.SCode  " & _
                             "WHERE s.CCode IN (SELECT ClientCode FROM CustomerMaster WHERE ProductCode=1 and BusinessType='E')  " & _
                             "AND ((IsNumeric(SCode) = 1 AND convert(numeric,SCode) < 600000)  OR IsNumeric(SCode)=0) " & _
                             "AND DPF<>0 " & _
                             "  ) AS T  WHERE NOT((T.NSESYMBOL='' AND T.SCRIPCODE='' )OR (T.SCRIPCODE IS NULL AND T.NSESYMBOL IS NULL)) "


                    Return UTIL.mdlCommon.GenCSVFile("OldStock", strSQl, Application.StartupPath & "\Output Files\" & "OLDSTOCK" & Now.ToString("yyyyMMdd") & ".CSV", g_sConnStr, False)


                Case "CTCLLIMIT"
                    Dim strSP As String = "PROC_DERLimitNew"
                    Dim sFileName As String = Application.StartupPath & "\Output Files\" & "NEWCTCLLIMIT" & Now.ToString("yyyyMMdd") & ".CSV"
                    Return UTIL.mdlCommon.GenCSVFile3("NEWCTCLLIMIT", strSP, sFileName, g_sConnStr)

                Case "CTCLSCHEME"
                    Dim strSP As String = "PROC_DERSchemeNew"
                    Dim sFileName As String = Application.StartupPath & "\Output Files\" & "NEWCTCLSCHEME" & Now.ToString("yyyyMMdd") & ".CSV"
                    Return UTIL.mdlCommon.GenCSVFile3("NEWCTCLSCHEME", strSP, sFileName, g_sConnStr)

                Case "CTCLSTOCK"
                    Dim strSQl As String
                    ' Has the same shape as OLDSTOCK but covers ProductCode 3 clients; ScripCode
                    ' is filled only when the NSE symbol is blank or NULL.
                    strSQl = " SELECT *,'' FROM ( " & _
                             " SELECT s.CCode, DPF, RTRIM(sm.NSESymbol) NSESYMBOL, " & _
                             " CASE WHEN sm.NSESymbol='' Or sm.NSESYMBOL IS NULL THEN sm.ScripCode ELSE '' END SYMBOLSCRIPCODEFROM " & _
                             " FROM Stock S   WITH(NOLOCK) LEFT JOIN ScripNseBseMapping sm ON sm.LDCode=s.SCode" & _
                             " WHERE s.CCode IN (SELECT ClientCode FROM CustomerMaster WHERE ProductCode=3 and BusinessType='E')" & _
                             " AND ((IsNumeric(SCode) = 1 AND convert(numeric,SCode) < 600000) OR IsNumeric(SCode)=0) AND DPF<>0" & _
                             " ) AS T WHERE NOT (T.NSESYMBOL ='' AND T.NSESYMBOL IS NULL) "


                    Return UTIL.mdlCommon.GenCSVFile("NEWCTCLSTOCK", strSQl, Application.StartupPath & "\Output Files\" & "NEWCTCLSTOCK" & Now.ToString("yyyyMMdd") & ".CSV", g_sConnStr, False)


                Case "NEWOMNESTOCK"
                    Dim strSP As String = "PROC_DER_NEWOMNESTOCK"
                    ' The fourth argument is a fixed label passed to GenCSPNewFile. The _Comm keys
                    ' use their own procedures but the same labels as the plain keys.
                    Return UTIL.mdlCommon.GenCSPNewFile("NEWOMNESTOCK", strSP, g_sConnStr, "Clear and Upload Holdings With Collateral Qty")

                Case "NEWOMNELIMIT"
                    Dim strSP As String = "PROC_DER_NEWOMNELIMIT"
                    Return UTIL.mdlCommon.GenCSPNewFile("NEWOMNELIMIT", strSP, g_sConnStr, "Client Margin")

                Case "NEWOMNESCHEME"
                    Dim strSP As String = "PROC_DER_NEWOMNESCHEME"
                    Return UTIL.mdlCommon.GenCSPNewFile("NEWOMNESCHEME", strSP, g_sConnStr, "RMS Category Assign to Account")

                Case "NEWOMNELIMIT_Comm"
                    Dim strSP As String = "PROC_DER_NEWOMNELIMIT_Comm"
                    Return UTIL.mdlCommon.GenCSPNewFile("NEWOMNELIMIT_Comm", strSP, g_sConnStr, "Client Margin")

                Case "NEWOMNESCHEME_Comm"
                    Dim strSP As String = "PROC_DER_NEWOMNESCHEME_Comm"
                    Return UTIL.mdlCommon.GenCSPNewFile("NEWOMNESCHEME_Comm", strSP, g_sConnStr, "RMS Category Assign to Account")

            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Reads today's UploadLog rows, ordered by upload time and then file type. Dates are compared
    ''' by their mm/dd/yyyy text (CONVERT style 101), so the time of day is ignored. A Nothing or
    ''' empty result leaves the grid as SetUpGrid built it.
    ''' </summary>
    Private Sub LoadFileUploadStatus()
        Try
            Dim oclsADO As New clsADO
            Dim dt As New DataTable
            Dim strSQL As String
            strSQL = "SELECT * FROM UploadLog U WHERE convert(varchar,dbo.ntod(UploadedOn),101)= convert(varchar,getdate(),101) ORDER BY UploadedOn,FileType"
            dt = oclsADO.GetDataTable(strSQL, g_sConnStr)
            If Not IsNothing(dt) Then
                If dt.Rows.Count > 0 Then
                    LoadFileUploadStatus2Grid(dt)
                End If
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Resets the grid to the header row and adds one row per log record. The Status text, trimmed
    ''' and upper-cased, picks the icon from SUCCESS, FAILED or STARTED, and any other text leaves
    ''' no icon. FileName goes to Process, FileType to Desc, and the upload time to the Proc column
    ''' captioned "Time of upload".
    ''' </summary>
    Private Sub LoadFileUploadStatus2Grid(ByVal dt As DataTable)
        Try
            Dim iColInd As Integer
            iColInd = c1Process.Cols.IndexOf("Status")
            c1Process.Rows.Count = 1
            With c1Process
                For counter As Integer = 0 To dt.Rows.Count - 1
                    .Rows.Count = .Rows.Count + 1
                    If CType(dt.Rows(counter).Item("Status"), String).ToUpper.Trim = "SUCCESS" Then
                        .SetCellImage(counter + 1, iColInd, GetCellImage(ProcessSteps.Success))
                    ElseIf CType(dt.Rows(counter).Item("Status"), String).ToUpper.Trim = "FAILED" Then
                        .SetCellImage(counter + 1, iColInd, GetCellImage(ProcessSteps.ErrorOccured))
                    ElseIf CType(dt.Rows(counter).Item("Status"), String).ToUpper.Trim = "STARTED" Then
                        .SetCellImage(counter + 1, iColInd, GetCellImage(ProcessSteps.Processing))
                    End If
                    .Rows(counter + 1).Item("Process") = CType(dt.Rows(counter).Item("FileName"), String).Trim
                    .Rows(counter + 1).Item("Desc") = CType(dt.Rows(counter).Item("FileType"), String).Trim
                    ' The converted UploadedOn is written out with the date and a 12-hour time,
                    ' parsed back by CDate and cut down to the time, so 14:05:09 shows as 02:05:09
                    ' PM.
                    .Rows(counter + 1).Item("Proc") = Format(CDate(N2D(dt.Rows(counter).Item("UploadedOn")).ToString("dd-MMM-yyyy hh:mm:ss tt")), "hh:mm:ss tt")
                Next

            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Lists the FileImport rows of the 'ScripMaster' group; as with the upload log, an empty
    ''' result leaves the grid untouched.
    ''' </summary>
    Private Sub LoadMasterFileUploadStatus()
        Try
            Dim oclsADO As New clsADO
            Dim dt As New DataTable
            Dim strSQL As String
            strSQL = "SELECT * FROM FileImport With(Nolock) Where FileGroup='ScripMaster'"
            dt = oclsADO.GetDataTable(strSQL, g_sConnStr)
            If Not IsNothing(dt) Then
                If dt.Rows.Count > 0 Then
                    LoadMasterFileUploadStatus2Grid(dt)
                End If
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Adds one row per FileImport record. Description fills both Process and Desc, and Filetype
    ''' goes to Proc. btnStartProcess reads Proc as the code that picks a MasterUpdates routine, and
    ''' updateGrid matches rows against it.
    ''' </summary>
    Private Sub LoadMasterFileUploadStatus2Grid(ByVal dt As DataTable)
        Try
            Dim iColInd As Integer
            iColInd = c1Process.Cols.IndexOf("Status")
            c1Process.Rows.Count = 1
            With c1Process
                ' Sets the row count once, whereas the upload-log loader grows it one row at a
                ' time; either way the grid ends with one row per record plus the header.
                .Rows.Count = dt.Rows.Count + 1
                For counter As Integer = 0 To dt.Rows.Count - 1
                    .Rows(counter + 1).Item("Process") = CType(dt.Rows(counter).Item("Description"), String).Trim
                    .Rows(counter + 1).Item("Desc") = CType(dt.Rows(counter).Item("Description"), String).Trim
                    .Rows(counter + 1).Item("Proc") = CType(dt.Rows(counter).Item("Filetype"), String).Trim
                Next

            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the Desc text and status icon of the row whose Proc code equals sExch followed by
    ''' sExchType; for example, 'N' and 'D' match the row 'ND'. It can be called from any thread:
    ''' off the UI thread it re-enters itself through Invoke, which blocks until the UI thread has
    ''' run it. Only the first matching row changes, and a call with no match just refreshes the
    ''' grid.
    ''' </summary>
    Public Sub updateGrid(ByVal sExch As String, ByVal sExchType As String, ByVal sMessage As String, ByVal oStep As ProcessSteps)
        Try
            If Me.InvokeRequired Then

                Dim delObj_UpdateGrid As dg_updateGrid
                delObj_UpdateGrid = AddressOf updateGrid
                Me.Invoke(delObj_UpdateGrid, New Object() {sExch, sExchType, sMessage, oStep})
            Else

                Dim IColIndex As Integer
                With c1Process
                    IColIndex = .Cols.IndexOf("Status")

                    ' The counter runs over data rows only, and counter + 1 skips the header.
                    For counter As Integer = 0 To .Rows.Count - 2
                        If .Rows(counter + 1).Item("Proc").ToString = sExch & sExchType Then
                            .Rows(counter + 1).Item("Desc") = sMessage
                            If oStep = ProcessSteps.Success Then
                                c1Process.SetCellImage(counter + 1, IColIndex, GetCellImage(ProcessSteps.Success))
                            ElseIf oStep = ProcessSteps.ErrorOccured Then
                                c1Process.SetCellImage(counter + 1, IColIndex, GetCellImage(ProcessSteps.ErrorOccured))
                            ElseIf oStep = ProcessSteps.Processing Then
                                c1Process.SetCellImage(counter + 1, IColIndex, GetCellImage(ProcessSteps.Processing))
                            End If
                            Exit For
                        End If
                    Next
                    .Refresh()
                End With
            End If
        Catch ex As Exception
            ErrorLog(ex)

        End Try
    End Sub
    ''' <summary>
    ''' Exports the grid contents through clsSaveExcel; the Excel handler below does the same
    ''' through SaveExcel.
    ''' </summary>
    Private Sub CSVToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CSVToolStripMenuItem.Click
        Try
            Dim oclsSaveExcel As New clsSaveExcel
            oclsSaveExcel.SaveCSV(c1Process)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub ExcelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExcelToolStripMenuItem.Click
        Try
            Dim oclsSaveExcel As New clsSaveExcel
            oclsSaveExcel.SaveExcel(c1Process)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Gives every C1FlexGrid directly in the collection the ConxtMenuFileUpload menu. The loop
    ''' does not recurse, so grids inside panels or other containers are not reached.
    ''' </summary>
    Private Sub SetCMenuSource(ByVal controlCol As Control.ControlCollection)
        Try
            For Each ctlE As Control In controlCol
                If TypeOf ctlE Is C1.Win.C1FlexGrid.C1FlexGrid Then ctlE.ContextMenuStrip = ConxtMenuFileUpload
            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Close raises FormClosing, which already re-enables the menu item; the line after Close sets
    ''' it again.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Me.Close()
            g_oMDIRiskPert.mnuTools_FileUploadStatus.Enabled = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

End Class
