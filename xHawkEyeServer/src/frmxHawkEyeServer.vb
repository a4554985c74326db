' Runs the server console form. Starting the listener first checks the database, then hands the
' shared connection string to other modules and starts the socket server on the typed port. When
' ServerStarted is called, it loads preferences, SPAN data and lookup tables into memory. Socket
' callbacks from worker threads reach the form through delegate methods that re-invoke themselves
' on the UI thread before touching the connection grid, the log box or the client count. Check
' boxes start or stop 30-second timers that push risky-client, commodity, report and alert data,
' and their states are written to the user settings file. Notifier and alert preference grids are
' filled from database tables and saved back row by row, and a timer watches disk usage through
' WMI.
Imports System.Threading
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary
Imports ClassLibrary.mdlStructure
Imports System.Runtime.InteropServices
Imports xHawkEyeStructures
Imports C1.Win.C1FlexGrid

Imports System.IO
Imports System.Environment
Imports System.Management

Public Class frmxHawkEyeServer

#Region "Declarations"
    ''' <summary>
    ''' Column names of the connection grid, used as keys in Item(row, name) lookups, so they must
    ''' match the column names stored in the grid layout.
    ''' </summary>
    Private Const cSocketID As String = "Socket ID"
    Private Const cIP As String = "IP Address"
    Private Const cLoginID As String = "Login ID"
    Private Const cActivity As String = "Last Activity"
    Private Const cTime As String = "Activity Time"
    Private Const cDisconnect As String = "Disconnect"
    Private Const cVerNo As String = "VerNo"

    ''' <summary>
    ''' Refresh interval in milliseconds for g_Timer, set by SaveDataFromGrid from a minute value;
    ''' StartAutoRefresh only starts the timer when it is above zero.
    ''' </summary>
    Private g_TimeInterval As Integer = 1
    Private g_EnableTimeInterval As Boolean = False
    ''' <summary>
    ''' Timer driven by StartAutoRefresh and StopAutoRefresh; being a System.Timers.Timer, its
    ''' Elapsed event runs on a thread-pool thread rather than the UI thread.
    ''' </summary>
    Public g_Timer As New System.Timers.Timer
    Private check As String = ""

#End Region

    ''' <summary>
    ''' Builds the grid-settings helpers that tie this form and the connection grid to the current
    ''' user; the rest of the setup runs in AfterFormLoad, which is hooked to the grid settings'
    ''' AfterFormLoad event.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        'GridSettings
        Dim objFrmStng As New GridSettings.clsFormSettings
        objFrmStng.ParentForm = Me
        objFrmStng.FormName = Me.Name
        objFrmStng.UserId = gblVar.UserID
        objFrmStng.WindowState = FormWindowState.Normal

        Dim objC1Stng As New GridSettings.clsGridSettings
        objC1Stng.ParentForm = Me
        objC1Stng.GridName = "ConnDetails"
        objC1Stng.Grid = Me.c1fgLoginDetails
        objC1Stng.UserId = gblVar.UserID
        objC1Stng.CloseOnEscapeKey = True
        AddHandler objC1Stng.AfterFormLoad, AddressOf AfterFormLoad

    End Sub
    ''' <summary>
    ''' Asks for confirmation; No cancels the close. Yes saves the risky-clients flag as the Boolean
    ''' text "True" or "False" (SaveServerConfig writes "Y"/"N" under the same key), disposes the
    ''' MDI parent and ends the whole process with End.
    ''' </summary>
    Private Sub frmxHawkEyeServer_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            Dim i As Integer = MsgBox("It Will Close the Application..Want To Continue?", MsgBoxStyle.YesNo)
            If i = MsgBoxResult.No Then
                e.Cancel = True
            Else
                g_oUserINFO.WriteValue("SendRiskyClients", chkSendRiskyClients.Checked.ToString)
                g_oUserINFO.SaveToFile(bisEncrypted)
                e.Cancel = False
                g_oMDIRiskPert.Dispose()
                End
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub
    ''' <summary>
    ''' MsgBox returns 6 for Yes, so the server is stopped only on Yes. The port box is unlocked
    ''' again so a different port can be typed before restarting.
    ''' </summary>
    Private Sub btnStopListen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStopListen.Click
        Try
            Dim strMsg As String = "It Will Stop the Server and Clear The History..Want To Continue?"
            Dim intResponse As Integer = MsgBox(strMsg, MsgBoxStyle.YesNo + MsgBoxStyle.Question)
            If intResponse = 6 Then
                pctDown.Visible = True
                pctUp.Visible = False
                xtbPort.Enabled = True
                If (StopServer()) Then

                End If
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub
    ''' <summary>
    ''' The database check comes first, so no listener is started without a reachable database. The
    ''' connection string is copied into the SPAN and RMS modules before StartServer, so their code
    ''' uses the same database as the server.
    ''' </summary>
    Private Sub btnStartListen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartListen.Click
        Try
            pctUp.Visible = True
            pctDown.Visible = False
            UpdateLog("Starting Server...", False)
            If g_oDAL.isDBAccessible Then
                xSPAN.mdlCommon.g_sSpanConnStr = g_sConnStr
                RMS.mdlSPANNEW.g_sConnStr = g_sConnStr
                UpdateLog("Database Connected...", False)
                btnStartListen.Enabled = False
                btnStopListen.Enabled = True
                xtbPort.Enabled = False
                StartServer(xtbPort.Text)
                ' After the server starts, new-version release runs, then the business-logic
                ' object gets the connection string before it stores login entity IDs, which it
                ' needs for its query.
                ReleaseNewVersion(False)
                g_oBusLogic.ConnectionString = g_sConnStr
                g_oBusLogic.StoreLoginEntityIds()
            Else
                MsgBox("Unable to build db connection.")
                UpdateLog("Error Connecting Database..", False)
            End If
            ' Runs on both success and failure of the database check, so the server-status menu
            ' item is disabled after any start attempt that does not throw.
            g_oMDIRiskPert.mnuHelp_ServerStatus.Enabled = False
        Catch ex As Exception
            MsgBox(" Database Connection Error. please try again, by clicking on Start Listening ")
            UpdateLog("Error in Starting Server..", False)
            ErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the logout dialog for the selected connection row, passing its socket ID. Rows with no
    ''' login ID yet, where the socket connected but never logged in, get a fixed marker string
    ''' instead of a user ID.
    ''' </summary>
    Private Sub c1fgLoginDetails_CellButtonClick(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles c1fgLoginDetails.CellButtonClick
        Try

            Dim objfrm As New frmLogoutClient
            If objfrm.IsDisposed Then
                objfrm = New frmLogoutClient
            End If
            Dim rDisc As C1.Win.C1FlexGrid.Row = c1fgLoginDetails.Rows(c1fgLoginDetails.RowSel)

            If Not IsNothing(rDisc.Item(cLoginID)) AndAlso CStr(rDisc.Item(cLoginID)).Trim <> "" Then

                objfrm.sLoginID = CStr(rDisc.Item(cLoginID))
            Else
                objfrm.sLoginID = "$xtrem$"
            End If

            ' CInt throws if the socket cell is empty; the exception is logged and the dialog is
            ' not shown.
            objfrm.iSocketId = CInt(rDisc.Item(cSocketID))

            objfrm.Show()

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub chkSendRiskyClients_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSendRiskyClients.CheckedChanged
        Try
            ' The risky-clients setting is only applied for client type "UNI"; for other types the
            ' box toggles without changing gblPref or any timer.
            If gblVar.ClientType = "UNI" Then
                gblPref.SendRiskyClients = chkSendRiskyClients.Checked
                If gblPref.SendRiskyClients Then Call StartSendingRiskyClients() Else Call StopSendingRiskyClients()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmxHawkEyeServer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            ' Setting Checked here raises chkAllowEXEUpdate_CheckedChanged, which pushes the value
            ' to g_oServer only if the server object already exists.
            chkAllowEXEUpdate.Checked = True

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub chkSendClientReport_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSendClientReport.CheckedChanged
        Try
            ' The flag is set before the start or stop call because StartSendingClientReport exits
            ' when the flag is False.
            g_bSentClientReport = chkSendClientReport.Checked
            If g_bSentClientReport Then Call StartSendingClientReport() Else Call StopSendingClientReport()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub chkAllowEXEUpdate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAllowEXEUpdate.CheckedChanged
        Try
            ' Only a live server object is updated; a value changed before the server exists is
            ' not applied later by this handler.
            If Not IsNothing(g_oServer) Then g_oServer.AllowEXEUpdate = chkAllowEXEUpdate.Checked
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub chkSendRiskyClientsComm_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSendRiskyClientsComm.CheckedChanged
        Try
            gblPref.SendRiskyClientsComm = chkSendRiskyClientsComm.Checked
            If gblPref.SendRiskyClientsComm Then Call StartSendingRiskyClientsComm() Else Call StopSendingRiskyClientsComm()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the choice as "Y"/"N" in the settings file at once, then starts or stops the alert
    ''' timer through SendAlert2Clients.
    ''' </summary>
    Private Sub chkSendAlerts2Clients_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkSendAlerts2Clients.CheckedChanged
        Try
            gblPref.SendAlerts2Clients = chkSendAlerts2Clients.Checked
            g_oUserINFO.WriteValue("SendAlerts2Clients", IIf(gblPref.SendAlerts2Clients, "Y", "N").ToString)
            g_oUserINFO.SaveToFile(bisEncrypted)
            SendAlert2Clients()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub xtbMessages_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles xtbMessages.GotFocus
        xtbMessages.BackColor = Color.Black
        xtbMessages.ForeColor = Color.White
    End Sub
    ''' <summary>
    ''' Ctrl+Alt+Shift+S saves the trimmed log text through the same Save2Notepad call as the
    ''' context-menu item.
    ''' </summary>
    Private Sub xtbMessages_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles xtbMessages.KeyDown
        Try
            If e.Alt = True And e.Control = True And e.Shift = True And e.KeyCode = Keys.S Then
                Dim sv As New clsSaveExcel
                sv.Save2Notepad(xtbMessages.Text.Trim)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub xtbMessages_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles xtbMessages.LostFocus
        xtbMessages.BackColor = Color.Black
        xtbMessages.ForeColor = Color.White
    End Sub

    ''' <summary>
    ''' Saves every data row (row 0 is the header) and turns the notifier timer on if at least one
    ''' row is both active and has DisplayInterval true. A row whose save fails, for example because
    ''' of an interval below 1, does not stop the loop or change that decision.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            Dim i As Integer = 0
            Dim iTotRows As Integer = 0
            Dim bDisplayInterval As Boolean = False
            Dim bIsActive As Boolean = False

            For i = 1 To cfgNotifierPref.Rows.Count - 1
                SaveDataFromGrid(i)
                ' CBool on the text of isActive accepts "True"/"False" as written by the cmbStatus
                ' editor; other text throws, is logged, and leaves the notifier state unchanged.
                If CBool(cfgNotifierPref.Rows(i).Item("isActive").ToString()) And CBool(cfgNotifierPref.Rows(i).Item("DisplayInterval")) = True Then
                    bIsActive = True

                End If
            Next

            If bIsActive = True Then
                g_oNotifierTest.HasTimer = True
                g_oNotifierTest.isActive = True
            Else
                g_oNotifierTest.HasTimer = False
                g_oNotifierTest.isActive = False
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern for alert rows: each row is written back, and the alert object is active when
    ''' any row has isActive true.
    ''' </summary>
    Private Sub btnAlertSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAlertSave.Click
        Try
            Dim i As Integer = 0
            Dim iTotRows As Integer = 0
            Dim bIsActive As Boolean = False

            For i = 1 To cfgAlertPref.Rows.Count - 1
                SaveDataFromGridAlert(i)
                If CBool(cfgAlertPref.Rows(i).Item("isActive").ToString()) Then
                    bIsActive = True

                End If
            Next

            If bIsActive = True Then
                g_oAlertTest.isActive = True
            Else
                g_oAlertTest.isActive = False
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub chkAutoSendNewTrades_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoSendNewTrades.CheckedChanged
        Try
            gblPref.AutoSendTrades = chkAutoSendNewTrades.Checked
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuSaveExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuSaveExcel.Click
        Try
            Dim sExcel As New clsSaveExcel
            sExcel.SaveExcel(c1fgLoginDetails)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuSaveCSV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuSaveCSV.Click
        Try
            Dim sExcel As New clsSaveExcel
            sExcel.SaveCSV(c1fgLoginDetails)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub cmnuSaveNotepad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuSaveNotepad.Click
        Try
            Dim sExcel As New clsSaveExcel
            sExcel.Save2Notepad(xtbMessages.Text.Trim)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#Region "Update, Add&Remove From Grids"
    ''' <summary>
    ''' Each public update method below checks InvokeRequired and, when called from a socket thread,
    ''' re-invokes itself through its delegate on the UI thread, because WinForms controls may only
    ''' be touched by the thread that created them.
    ''' </summary>
    Delegate Sub dgUpdateFormLog(ByVal pMessage As String)

    Public Sub UpdateFormLog(ByVal pMessage As String)
        Try
            If Me.InvokeRequired Then
                Dim d As New dgUpdateFormLog(AddressOf UpdateFormLog)
                Me.Invoke(d, New Object() {pMessage})
            Else
                ' New messages are put in front of the existing text, so the newest line is always
                ' at the top of the log box.
                xtbMessages.Text = pMessage & vbCrLf & xtbMessages.Text
                xtbMessages.Refresh()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Delegate Sub dgAdd2Grid(ByVal iSocketID As Integer)
    ''' <summary>
    ''' Adds a row for a newly accepted socket with its IP and a " Connected " activity. The login
    ''' ID stays empty until UpdateGrid sees a login.
    ''' </summary>
    Public Sub Add2Grid(ByVal iSocketID As Integer)
        Try
            If Me.InvokeRequired Then
                Dim d As New dgAdd2Grid(AddressOf Add2Grid)
                Me.Invoke(d, New Object() {iSocketID})
            Else
                ' Timestamp text: day, abbreviated month, four-digit year, 12-hour time with four
                ' digits of fractional seconds and AM/PM.
                Dim sTime As String = Format(Now, "dd/MMM/yyyy hh:mm:ss:ffff tt")

                With c1fgLoginDetails
                    .Rows.Add()
                    Dim i As Integer = .Rows.Count - 1
                    .Item(i, cSocketID) = iSocketID
                    .Item(i, cIP) = GetPublicIp(iSocketID)
                    .Item(i, cActivity) = " Connected "
                    .Item(i, cTime) = sTime
                End With
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Delegate Sub dgUpdateGrid(ByVal SocketId As Integer, ByVal pMessage As String, ByVal pUserId As String, ByVal pIPAdd As String, ByVal VerNo As String)
    ''' <summary>
    ''' Finds the row by socket ID and applies a status message. "Disconnected" deletes the row;
    ''' "Login Successful" writes the user ID and client-supplied IP. Any other message refreshes
    ''' the activity and, while no login ID is known, the IP from the socket. Unknown sockets are
    ''' ignored.
    ''' </summary>
    Public Sub UpdateGrid(ByVal SocketId As Integer, ByVal pMessage As String, ByVal pUserId As String, ByVal pIPAdd As String, ByVal VerNo As String)
        Try
            If Me.InvokeRequired Then
                Dim d As New dgUpdateGrid(AddressOf UpdateGrid)
                Me.Invoke(d, New Object() {SocketId, pMessage, pUserId, pIPAdd, VerNo})
            Else
                Dim sTime As String = Format(Now, "dd/MMM/yyyy hh:mm:ss:ffff tt")

                Dim dt As DateTime = Now

                With c1fgLoginDetails
                    ' FindRow searches from row 0, case-sensitively, in the socket ID column; -1
                    ' means this socket has no row.
                    Dim iSocketRow As Integer = .FindRow(SocketId, 0, c1fgLoginDetails.Cols.IndexOf(cSocketID), True)
                    'if already userid exists then remove it
                    If iSocketRow <> -1 AndAlso (pMessage = "Login Successful" OrElse pMessage = "Reconnect") Then
                        ' On login or reconnect, a row already holding the same user ID in column
                        ' 1 belongs to an older socket and is removed so each user appears once.
                        ' Example: socket 12 is on row 3 and the user is also on row 2; removing
                        ' row 2 moves socket 12 to row 2, so its row is looked up again.
                        Dim iUserRow As Integer = .FindRow(pUserId, 0, 1, True)
                        If iUserRow <> -1 AndAlso iUserRow <> iSocketRow Then
                            .RemoveItem(iUserRow)
                            iSocketRow = .FindRow(SocketId, 0, c1fgLoginDetails.Cols.IndexOf(cSocketID), True)
                        End If
                    End If

                    If iSocketRow <> -1 Then
                        If pMessage = "Disconnected" Then
                            .Rows.Remove(iSocketRow)
                        Else
                            If pMessage = "Login Successful" Then
                                .Item(iSocketRow, cLoginID) = pUserId
                            End If

                            ' An empty message leaves the previous activity text but still updates
                            ' time, version and, if missing, the login ID.
                            If pMessage <> "" Then .Item(iSocketRow, cActivity) = pMessage
                            If pMessage = "Login Successful" Then
                                .Item(iSocketRow, cIP) = pIPAdd
                            ElseIf IsNothing(.Item(iSocketRow, cLoginID)) OrElse .Item(iSocketRow, cLoginID).ToString = "" Then
                                .Item(iSocketRow, cIP) = GetPublicIp(SocketId)
                            End If
                            .Item(iSocketRow, cTime) = sTime
                            ' Fills the login ID from pUserId only while the cell is empty, so a
                            ' user ID set at login is not overwritten by later messages.
                            If IsNothing(.Item(iSocketRow, cLoginID)) OrElse .Item(iSocketRow, cLoginID).ToString = "" Then .Item(iSocketRow, cLoginID) = pUserId

                            If VerNo <> "" Then .Item(iSocketRow, cVerNo) = VerNo
                        End If
                    End If
                End With
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Delegate Sub dgUpdateLoginLogs(ByVal SocketId As Integer, ByVal pMessage As String, ByVal pUserId As String, ByVal pIPAdd As String, ByVal VerNo As String)
    ''' <summary>
    ''' Writes one login-log record through the Proc_UserLoginLogs stored procedure, with the
    ''' trimmed user ID, the current time in the numeric form D2N returns, and the message. It runs
    ''' on the UI thread so its failure message box appears over the form.
    ''' </summary>
    Public Sub UpdateLoginLogs(ByVal SocketId As Integer, ByVal pMessage As String, ByVal pUserId As String, ByVal pIPAdd As String, ByVal VerNo As String)
        Try
            If Me.InvokeRequired Then
                Dim d As New dgUpdateLoginLogs(AddressOf UpdateLoginLogs)
                Me.Invoke(d, New Object() {SocketId, pMessage, pUserId, pIPAdd, VerNo})
            Else
                Dim sTime As String = Format(Now, "dd/MMM/yyyy hh:mm:ss:ffff tt")
                Dim dt As DateTime = Now
                Dim oAdo As New clsADO
                oAdo.BuildNewSQLCommand("Proc_UserLoginLogs")
                oAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", pUserId.ToString.Trim, ParameterDirection.Input)
                oAdo.AddParameterToSQLCommand(SqlDbType.Int, "@DateTime", D2N(dt), ParameterDirection.Input)
                oAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@Msg", pMessage.ToString.Trim, ParameterDirection.Input)
                If oAdo.ExecuteStoredProcedure(g_sConnStr, Nothing) Then
                Else
                    MsgBox("Error in saving Login Logs")
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Delegate Sub dgUpdateClientDetails(ByVal arrClients As SortedList)
    ''' <summary>
    ''' Only refreshes the user-count label from g_oServer.Count; the sorted list passed in is not
    ''' read.
    ''' </summary>
    Public Sub UpdateClientDetails(ByVal slClients As SortedList)
        Try
            If Me.InvokeRequired Then
                Dim d As New dgUpdateClientDetails(AddressOf UpdateClientDetails)
                Me.Invoke(d, New Object() {slClients})
            Else
                If Not IsNothing(g_oServer) Then
                    lblClientCount.Text = "Total User : " & g_oServer.Count.ToString
                    lblClientCount.Refresh()
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
#End Region

#Region "Functions"

    Delegate Sub dgServerStarted()
    Delegate Sub dgServerStopped()

    ''' <summary>
    ''' Runs the post-start setup on the UI thread: records the port, switches the buttons, loads
    ''' everything in ServerStartUP, then saves the port and flags to the settings file.
    ''' </summary>
    Public Sub ServerStarted()
        Try
            If Me.InvokeRequired Then
                Dim d As New dgServerStarted(AddressOf ServerStarted)
                Me.Invoke(d)
            Else
                gblVar.iPort = Conv2Int(xtbPort.Text)
                UpdateLog("Server Started...", False)
                UpdateLog("Waiting for Connection...", False)
                btnStopListen.Enabled = True
                btnStartListen.Enabled = False
                ServerStartUP()
                SaveServerConfig()
                If Not IsNothing(g_oMDIRiskPert) Then g_oMDIRiskPert.ActivateMenus()

            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Resets the buttons for a new start and stops the alert timer; the other sending timers are
    ''' left as they are.
    ''' </summary>
    Public Sub ServerStopped()
        Try
            If Me.InvokeRequired Then
                Dim d As New dgServerStopped(AddressOf ServerStopped)
                Me.Invoke(d)
            Else
                UpdateLog("Server Stopped.", False)
                btnStopListen.Enabled = False
                btnStartListen.Enabled = True
                StopSendingAlerts2Clients()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


    Private Declare Function RemoveMenu Lib "user32" (ByVal hMenu As IntPtr, ByVal nPosition As Integer, ByVal wFlags As Long) As IntPtr

    Private Declare Function GetSystemMenu Lib "user32" (ByVal hWnd As IntPtr, ByVal bRevert As Boolean) As IntPtr

    Private Declare Function GetMenuItemCount Lib "user32" (ByVal hMenu As IntPtr) As Integer

    Private Declare Function DrawMenuBar Lib "user32" (ByVal hwnd As IntPtr) As Boolean

    Const MF_BYPOSITION As Long = &H400

    Const MF_REMOVE As Long = &H1000

    Const MF_DISABLED As Long = &H2

    ''' <summary>
    ''' Gets the window's system-menu handle and item count, then redraws the menu bar through the
    ''' user32 calls declared above; any exception is swallowed.
    ''' </summary>
    Public Sub DisableCloseButton(ByVal hwnd As IntPtr)
        Try
            Dim hMenu As IntPtr
            Dim menuItemCount As Integer
            hMenu = GetSystemMenu(hwnd, False)
            menuItemCount = GetMenuItemCount(hMenu)
            DrawMenuBar(hwnd)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs once the saved grid layout has been applied. A ComboList of "..." gives the Disconnect
    ''' cells an ellipsis button that raises CellButtonClick.
    ''' </summary>
    Private Sub AfterFormLoad()
        Try
            If c1fgLoginDetails.Cols.IndexOf(cDisconnect) <> -1 Then
                c1fgLoginDetails.Cols(cDisconnect).ComboList = "..."
                c1fgLoginDetails.Cols(cDisconnect).AllowEditing = True
            End If

            DisableCloseButton(Me.Handle)
            ' Setting the check boxes from gblPref raises their CheckedChanged handlers, which
            ' start or stop the matching timers.
            GetServerConfig()
            btnStopListen.Enabled = False
            UpdateClientDetails(g_slClients)
            xtbPort.Text = gblVar.iPort.ToString

            ' Starts listening at once, as if the user had pressed Start Listening, using the port
            ' loaded from gblVar.
            btnStartListen.PerformClick()

            cmbStatus.Items.Add("True")
            cmbStatus.Items.Add("False")

            ' Clears all data rows and keeps only the header row.
            c1fgLoginDetails.Rows.Count = 1

        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Lays out the notifier preference grid. Each arrHead entry holds name, caption, unused
    ''' position, width and format. Send2HO and isActive use the cmbStatus True/False editor, and
    ''' the name and serial columns are read-only. The table argument is not read.
    ''' </summary>
    Private Sub CreateNotifierPrefGird(ByVal dt As DataTable)
        Try
            With cfgNotifierPref
                ' The row count of 3 is temporary; FillDataInNotifierPrefGird resizes the grid to
                ' the table's row count.
                .Cols.Count = 6
                .Rows.Count = 3
                Dim arrHead(,) As Object = {{"Srno", "Srno", 1, 50, ""} _
                                                , {"NotifName", "NotifName", 2, 50, ""} _
                                                , {"TimeInterval", "TimeInterval", 3, 50, ""} _
                                                , {"DisplayInterval", "DisplayInterval", 4, 50, ""} _
                                                , {"Send2HO", "Send2HO", 5, 50, ""} _
                                                , {"isActive", "isActive", 6, 50, ""} _
                                               }


                For i As Integer = 0 To arrHead.GetUpperBound(0)
                    .Cols(i).Name = CStr(arrHead(i, 0))
                    .Cols(i).Caption = CStr(arrHead(i, 1))
                    .Cols(i).Width = CInt(arrHead(i, 3))
                    .Cols(i).Format = arrHead(i, 4).ToString

                Next
                .Cols("DisplayInterval").Visible = False
                .AllowEditing = True

                .Cols("Send2HO").Editor = cmbStatus
                .Cols("isActive").Editor = cmbStatus
                .Cols("Send2HO").Visible = False
                .Cols("Srno").AllowEditing = False
                .Cols("NotifName").AllowEditing = False
                .Cols("DisplayInterval").AllowEditing = False
            End With

        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Alert preference grid with serial, report name and isActive; only isActive is editable,
    ''' through the cmbStatus True/False combo.
    ''' </summary>
    Private Sub CreateAlertPrefGird(ByVal dt As DataTable)
        Try
            With cfgAlertPref
                .Cols.Count = 3
                .Rows.Count = 10
                Dim arrHead(,) As Object = {{"Srno", "Srno", 1, 50, ""} _
                                                , {"ReportName", "ReportName", 2, 50, ""} _
                                                , {"isActive", "isActive", 3, 50, ""} _
                                               }


                For i As Integer = 0 To arrHead.GetUpperBound(0)
                    .Cols(i).Name = CStr(arrHead(i, 0))
                    .Cols(i).Caption = CStr(arrHead(i, 1))
                    .Cols(i).Width = CInt(arrHead(i, 3))
                    .Cols(i).Format = arrHead(i, 4).ToString

                Next

                .Cols("isActive").Editor = cmbStatus
                .Cols("Srno").AllowEditing = False
                .Cols("ReportName").AllowEditing = False
            End With

        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Copies the notifier table into grid rows 1 to n (row 0 is the header) and creates a fresh
    ''' notifier object each call. The object gets a timer and is active only when some row is both
    ''' active and has DisplayInterval true.
    ''' </summary>
    Private Sub FillDataInNotifierPrefGird(ByVal dt As DataTable)
        Try
            If IsNothing(dt) = False Then
                With cfgNotifierPref
                    If IsNothing(dt) = False Then
                        Dim bDisplayHO As Boolean = False
                        Dim bIsActive As Boolean = False

                        ' Redraw is turned off during the fill to avoid a repaint for each cell,
                        ' and turned back on before the columns are auto-sized with 8 extra units
                        ' of space.
                        .Redraw = False
                        .Rows.Count = dt.Rows.Count + 1
                        ' ReDim with the row count gives n+1 elements, indexes 0 to n.
                        ReDim g_oNotifier(dt.Rows.Count)
                        g_oNotifierTest = New clsxNotifier

                        For i As Integer = 0 To dt.Rows.Count - 1
                            .Rows(i + 1).Item("Srno") = i + 1
                            .Rows(i + 1).Item("NotifName") = dt.Rows(i).Item("NotifName")
                            .Rows(i + 1).Item("TimeInterval") = dt.Rows(i).Item("TimeInterval")
                            .Rows(i + 1).Item("DisplayInterval") = dt.Rows(i).Item("DisplayInterval")
                            .Rows(i + 1).Item("Send2HO") = dt.Rows(i).Item("Send2HO")
                            .Rows(i + 1).Item("isActive") = dt.Rows(i).Item("isActive")

                            If CBool(.Rows(i + 1).Item("isActive")) = True And CBool(.Rows(i + 1).Item("DisplayInterval")) = True Then
                                bDisplayHO = True
                            End If
                        Next
                        If bDisplayHO = True Then
                            g_oNotifierTest.HasTimer = True
                            g_oNotifierTest.isActive = True
                        End If

                        ' The new notifier's SendDetails event is routed to SendDetails2Users,
                        ' which forwards the text through SendNotification.
                        AddHandler g_oNotifierTest.SendDetails, AddressOf SendDetails2Users
                        .Redraw = True
                        .AutoSizeCols(0, cfgNotifierPref.Cols.Count - 1, 8)
                    End If
                End With
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    Public Sub SendDetails2Users(ByVal sDetails As String)
        Try
            SendNotification(sDetails)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same fill pattern for alerts: rows 1 to n from the table, a new alert object that is active
    ''' when any row's isActive is true, and its SendDetails event routed to SendDetails2Users.
    ''' </summary>
    Private Sub FillDataInAlertPrefGird(ByVal dt As DataTable)
        Try
            If IsNothing(dt) = False Then
                With cfgAlertPref
                    If IsNothing(dt) = False Then
                        Dim bIsActiveTrue As Boolean = False
                        Dim bIsActive As Boolean = False

                        .Redraw = False
                        .Rows.Count = dt.Rows.Count + 1
                        ReDim g_oAlert(dt.Rows.Count)
                        g_oAlertTest = New clsxAlert

                        For i As Integer = 0 To dt.Rows.Count - 1
                            .Rows(i + 1).Item("SRNO") = dt.Rows(i).Item("SRNO")
                            .Rows(i + 1).Item("ReportName") = dt.Rows(i).Item("ReportName")
                            .Rows(i + 1).Item("isActive") = dt.Rows(i).Item("isActive")

                            If CBool(.Rows(i + 1).Item("isActive")) = True Then
                                bIsActiveTrue = True
                            End If
                        Next
                        If bIsActiveTrue = True Then
                            g_oAlertTest.isActive = True
                        End If

                        AddHandler g_oAlertTest.SendDetails, AddressOf SendDetails2Users
                        .Redraw = True
                        .AutoSizeCols(0, cfgAlertPref.Cols.Count - 1, 8)
                    End If
                End With
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Layout must be built before filling, because the fill writes by column name.
    ''' </summary>
    Private Sub GetNotifierPreferencesData()
        Try
            Dim dt As DataTable = g_oDAL.getNotifPrefData
            CreateNotifierPrefGird(dt)
            FillDataInNotifierPrefGird(dt)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub GetAlertPreferencesData()
        Try
            Dim dt As DataTable = g_oDAL.getAlertPrefData
            CreateAlertPrefGird(dt)
            FillDataInAlertPrefGird(dt)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Validates and writes one notifier row back by NotifName. The minute interval is turned into
    ''' milliseconds for g_Timer (5 gives 5 × 60 × 1000 = 300000), so after a full save loop
    ''' g_TimeInterval holds the last row's value. Intervals below 1 show a message and return False
    ''' without writing.
    ''' </summary>
    Public Function SaveDataFromGrid(ByVal iRow As Integer) As Boolean
        Try
            Dim oADo As New clsADO
            Dim sSQL As String = ""
            With cfgNotifierPref
                If CInt(.Rows(iRow).Item("TimeInterval")) < 1 Then
                    MsgBox("time interval must be greater than 0")
                    Return False
                End If
                g_TimeInterval = CInt(.Rows(iRow).Item("TimeInterval")) * 60 * 1000
                g_EnableTimeInterval = True

                Dim bToHO As Short = 0
                Dim bToBranch As Short = 0
                Dim bIsActive As Short = 0
                Dim bCode As Short = 0
                ' The flags compare the cell text with "True", so only that exact text becomes 1;
                ' DisplayBranch is always written as 0.
                If .Rows(iRow).Item("isActive").ToString.Trim = "True" Then bIsActive = 1

                If .Rows(iRow).Item("Send2HO").ToString.Trim = "True" Then
                    bToHO = 1
                End If

                sSQL = "Update NotifierPreferences SET TimeInterval= " & _
                    .Rows(iRow).Item("TimeInterval").ToString.Trim & _
                    ",DisplayHO=" & bToHO.ToString.Trim & _
                    ",DisplayBranch=" & bToBranch.ToString.Trim & _
                    ",IsActive=" & bIsActive.ToString.Trim & _
                    " WHERE NotifName= '" & .Rows(iRow).Item("NotifName").ToString.Trim.Replace("'", "''") & "'"

                Return oADo.ExecuteNonQuery(sSQL, g_sConnStr)
            End With
        Catch ex As Exception
            ErrorLog(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes one alert row's isActive flag back by ReportName. The interval check only applies if
    ''' the grid has a TimeInterval column; the alert grid built by CreateAlertPrefGird has none, so
    ''' it is skipped.
    ''' </summary>
    Public Function SaveDataFromGridAlert(ByVal iRow As Integer) As Boolean
        Try
            Dim oADo As New clsADO
            Dim sSQL As String = ""
            With cfgAlertPref
                If .Cols.IndexOf("TimeInterval") <> -1 AndAlso CInt(.Rows(iRow).Item("TimeInterval")) < 1 Then
                    MsgBox("time interval must be greater than 0")
                    Return False
                End If
                g_EnableTimeInterval = True

                Dim bIsActive As Short = 0
                If .Rows(iRow).Item("isActive").ToString.Trim = "True" Then bIsActive = 1

                sSQL = "Update ALERTMASTER SET IsActive=" & _
                    bIsActive.ToString.Trim & _
                    " WHERE ReportName= '" & .Rows(iRow).Item("ReportName").ToString.Trim.Replace("'", "''") & "'"

                Return oADo.ExecuteNonQuery(sSQL, g_sConnStr)
            End With
        Catch ex As Exception
            ErrorLog(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Starts g_Timer with the millisecond interval from the last notifier save; nothing happens
    ''' when the interval is zero or negative.
    ''' </summary>
    Public Sub StartAutoRefresh()
        Try
            If g_TimeInterval > 0 Then
                With g_Timer
                    .Interval = g_TimeInterval
                    .Enabled = True
                    .Start()
                End With
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub StopAutoRefresh()
        Try
            With g_Timer
                .Enabled = False
                .Stop()
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public g_TimetoSend As Integer = 0
#End Region

#Region "functions"
    ''' <summary>
    ''' Sends an empty stMessageAll through SendMsg2All and then through SendMsg2AllUsers, showing a
    ''' box with the result of the second send; the query result is not used.
    ''' </summary>
    Public Function SendMessagetoClients() As Boolean
        Try
            Dim msg As New stMessageAll
            SendMsg2All(msg)
            Dim sQuery As String = "SELECT LoginID FROM LoginMaster WITH(NOLOCK) WHERE LoginID='RM7' AND ISHO=1"


            Dim dt As DataTable = (New clsADO).GetDataTable(sQuery, g_sConnStr)
            If SendMsg2AllUsers(msg) = True Then
                MsgBox("Message sent to all clients")
            Else
                MsgBox("Failed to send message to all clients")
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Function

    ''' <summary>
    ''' Sends the message to every socket ID held as a value in g_slClients and returns True when at
    ''' least one send succeeded. With no clients, or if every send fails, it returns False.
    ''' </summary>
    Public Function SendMsg2AllUsers(ByVal stMsgAll As stMessageAll) As Boolean
        Try
            Dim bFlg As Boolean = False
            For iSock As Integer = 0 To g_slClients.Count - 1
                If SendData2Clients(stMsgAll, MessageCodes.MSGALL, CInt(g_slClients.GetByIndex(iSock))) Then
                    bFlg = True
                End If
            Next
            If bFlg = True Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Function

    ''' <summary>
    ''' Shows the server-status form 10 pixels from the right edge of the MDI parent, applies the
    ''' risky-client flags, and, when automatic SPAN reload is on, imports each segment that
    ''' CanShowSpanupload allows. It then loads preferences and lookup tables.
    ''' </summary>
    Private Sub ServerStartUP()
        Try
            With g_ofrmServerStatus
                .MdiParent = g_oMDIRiskPert
                .Show()
                .Left = g_oMDIRiskPert.Width - .Width - 10
            End With

            UpdateClientVersion(False)
            gblPref.SendRiskyClients = CBool(chkSendRiskyClients.Checked)
            gblPref.SendRiskyClientsComm = CBool(chkSendRiskyClientsComm.Checked)

            If gblPref.SendRiskyClients Then Call StartSendingRiskyClients() Else Call StopSendingRiskyClients()
            ' Unlike the line above, commodity risky-client sending is only started here, never
            ' stopped.
            If gblPref.SendRiskyClientsComm Then Call StartSendingRiskyClientsComm()

            If gblPref.AutoSpanReload Then
                ' Exposure margins are updated before the SPAN import for the segments that have
                ' such a call, so the import runs after the margin data is refreshed.
                If g_oDAL.CanShowSpanupload("MASTERUPDATE", "SPANFO") Then
                    SpanFile.UpdateExposureMargin()

                    With g_oMDIRiskPert
                        DispFileImpScripMast(.mnuMast_SPANImport_NSEFNO, "SN", "SPAN ", "MASTERUPDATE", "SPANFO", True)
                    End With
                End If
                If g_oDAL.CanShowSpanupload("MASTERUPDATE", "SPANCU") Then
                    With g_oMDIRiskPert
                        DispFileImpScripMast(.mnuMast_SPANImport_NSECurr, "SC", "SPAN Currency", "MASTERUPDATE", "SPANCU", True)
                    End With
                End If
                If g_oDAL.CanShowSpanupload("MASTERUPDATE", "SPANMC") Then
                    With g_oMDIRiskPert
                        DispFileImpScripMast(.mnuMast_SPANImport_MCXComm, "MC", "SPAN MCX", "MASTERUPDATE", "SPANMC", True)
                    End With
                End If

                If g_oDAL.CanShowSpanupload("MASTERUPDATE", "SPANTX") Then
                    With g_oMDIRiskPert
                        DispFileImpScripMast(.mnuMast_SPANImport_MCXCurr, "TX", "SPAN MCX Currency", "MASTERUPDATE", "SPANTX", True)
                    End With
                End If

                If g_oDAL.CanShowSpanupload("MASTERUPDATE", "SPANDX") Then
                    SpanFile.UpdateExposureMarginNCDEX()
                    With g_oMDIRiskPert
                        DispFileImpScripMast(.mnuMast_SPANImport_NCDEX, "NX", "SPAN NCDEX", "MASTERUPDATE", "SPANDX", True)
                    End With
                End If

                If g_oDAL.CanShowSpanupload("MASTERUPDATE", "SPANBM") Then
                    SpanFile.UpdateExposureMarginNew(xHawkEyeStructures.Custom.ExchSegment.BSE)
                    With g_oMDIRiskPert
                        DispFileImpScripMast(.mnuMast_SPANImport_NCDEX, "BM", "SPAN BSE COMM", "MASTERUPDATE", "SPANBM", True)
                    End With
                End If

            End If

            GetNotifierPreferencesData()
            GetAlertPreferencesData()
            ' The scrip map and RBI reference rates load on this thread before the next lines; the
            ' underlying and RMS memory loads are queued on the thread pool and can still be
            ' running when this method returns.
            LoadScripmaster2Memory()
            xSPAN.mdlCommon.LoadRBIRefRate2Memory()

            ThreadPool.QueueUserWorkItem(AddressOf xSPAN.mdlSPAN.Underlying2Memory)
            ThreadPool.QueueUserWorkItem(AddressOf RMS.mdlCommon.LoadMemory)
            ' Setting the box raises its CheckedChanged handler, which saves the setting and
            ' starts or stops alerts; the explicit call after it repeats the start or stop, and
            ' the timer guard prevents a second timer.
            chkSendAlerts2Clients.Checked = gblPref.SendAlerts2Clients
            SendAlert2Clients()


        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    Private Sub SendAlert2Clients()
        Try
            If gblPref.SendAlerts2Clients Then Call StartSendingAlerts2Clients() Else Call StopSendingAlerts2Clients()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#End Region

#Region " Load Scripmaster to Hashtable "

    ''' <summary>
    ''' Builds the upper-case name-to-underlying map in xSPAN.mdlSPAN.g_htScripMaster from the MCX
    ''' scrip master rows of exchange type 'M'. Existing entries are kept between calls and updated
    ''' in place.
    ''' </summary>
    Private Sub LoadScripmaster2Memory()
        Try

            Dim sSql As String = "SELECT name,underlying From Scripmastermcx with(nolock) where exchtype='M'"
            Dim dt As DataTable = New clsADO().GetDataTable(sSql, g_sConnStr)

            If Not IsNothing(dt) AndAlso dt.Rows.Count > 0 Then

                For i As Integer = 0 To dt.Rows.Count - 1
                    If Not xSPAN.mdlSPAN.g_htScripMaster.Contains(dt.Rows(i).Item("Name").ToString.ToUpper) Then
                        xSPAN.mdlSPAN.g_htScripMaster.Add(dt.Rows(i).Item("Name").ToString.ToUpper, dt.Rows(i).Item("underlying").ToString.ToUpper)
                    Else
                        ' For a name already in the map, a blank underlying does not replace a
                        ' known one. Example: ABC maps to XYZ, and a later ABC row with an empty
                        ' underlying leaves XYZ.
                        If Not dt.Rows(i).Item("underlying").ToString.ToUpper = "" Then
                            xSPAN.mdlSPAN.g_htScripMaster.Item(dt.Rows(i).Item("Name").ToString.ToUpper) = dt.Rows(i).Item("underlying").ToString.ToUpper
                        End If
                    End If

                Next
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Starts a 30-second timer whose Elapsed handler runs on a pool thread. It returns early when
    ''' the setting is off or a timer is already running, so repeated calls do not add a second
    ''' timer or handler.
    ''' </summary>
    Public Sub StartSendingRiskyClients()
        Try
            If gblPref.SendRiskyClients = False Then Exit Sub
            If IsNothing(g_tmrRiskyClients) = False AndAlso g_tmrRiskyClients.Enabled = True Then Exit Sub

            g_tmrRiskyClients = New System.Timers.Timer
            AddHandler g_tmrRiskyClients.Elapsed, AddressOf PopulateAndSendRiskyClientDetails
            g_tmrRiskyClients.Interval = 30000
            g_tmrRiskyClients.Enabled = True
            g_tmrRiskyClients.Start()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub StartSendingAlerts2Clients()
        Try
            If gblPref.SendAlerts2Clients = False Then Exit Sub
            If IsNothing(g_tmrAlerts2Clients) = False AndAlso g_tmrAlerts2Clients.Enabled = True Then Exit Sub

            g_tmrAlerts2Clients = New System.Timers.Timer
            AddHandler g_tmrAlerts2Clients.Elapsed, AddressOf PopulateAndSendAlerts2Clients
            g_tmrAlerts2Clients.Interval = 30000
            g_tmrAlerts2Clients.Enabled = True
            g_tmrAlerts2Clients.Start()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Has no running-timer check, so each call with the flag on creates a new 30-second report
    ''' timer.
    ''' </summary>
    Public Sub StartSendingClientReport()
        Try
            If g_bSentClientReport = False Then Exit Sub
            g_tmrClientReport = New System.Timers.Timer
            AddHandler g_tmrClientReport.Elapsed, AddressOf PopulateAndSendClientReportDetails
            g_tmrClientReport.Interval = 30000
            g_tmrClientReport.Enabled = True
            g_tmrClientReport.Start()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub StartSendingRiskyClientsComm()
        Try
            If gblPref.SendRiskyClientsComm = False Then Exit Sub
            If IsNothing(g_tmrRiskyClientsComm) = False AndAlso g_tmrRiskyClientsComm.Enabled = True Then Exit Sub
            g_tmrRiskyClientsComm = New System.Timers.Timer
            AddHandler g_tmrRiskyClientsComm.Elapsed, AddressOf PopulateAndSendRiskyClientDetailsComm
            g_tmrRiskyClientsComm.Interval = 30000
            g_tmrRiskyClientsComm.Enabled = True
            g_tmrRiskyClientsComm.Start()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Stops the timer and detaches its handler but keeps the object, so the next start sees it
    ''' disabled and builds a new one.
    ''' </summary>
    Public Sub StopSendingRiskyClients()
        Try
            If IsNothing(g_tmrRiskyClients) Then Exit Sub
            g_tmrRiskyClients.Enabled = False
            g_tmrRiskyClients.Stop()
            RemoveHandler g_tmrRiskyClients.Elapsed, AddressOf PopulateAndSendRiskyClientDetails
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub StopSendingAlerts2Clients()
        Try
            If IsNothing(g_tmrAlerts2Clients) Then Exit Sub
            g_tmrAlerts2Clients.Enabled = False
            g_tmrAlerts2Clients.Stop()
            RemoveHandler g_tmrAlerts2Clients.Elapsed, AddressOf PopulateAndSendAlerts2Clients
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Disposes the report timer after stopping it; called before any start, g_tmrClientReport is
    ''' Nothing and the resulting exception is only logged.
    ''' </summary>
    Public Sub StopSendingClientReport()
        Try
            g_tmrClientReport.Enabled = False
            g_tmrClientReport.Stop()
            g_tmrClientReport.Dispose()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' There is no null check here, so calling it before the commodity timer exists raises an
    ''' exception that is logged.
    ''' </summary>
    Public Sub StopSendingRiskyClientsComm()
        Try
            g_tmrRiskyClientsComm.Enabled = False
            g_tmrRiskyClientsComm.Stop()
            RemoveHandler g_tmrRiskyClientsComm.Elapsed, AddressOf PopulateAndSendRiskyClientDetailsComm
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub GetServerConfig()
        Try
            chkSendRiskyClients.Checked = gblPref.SendRiskyClients
            chkSendRiskyClientsComm.Checked = gblPref.SendRiskyClientsComm
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Persists the port and the two risky-client flags as "Y"/"N" to the settings file, encrypted
    ''' when bisEncrypted is set.
    ''' </summary>
    Private Sub SaveServerConfig()
        Try
            g_oUserINFO.WriteValue("Port", gblVar.iPort)
            g_oUserINFO.WriteValue("SendRiskyClients", IIf(gblPref.SendRiskyClients, "Y", "N").ToString)
            g_oUserINFO.WriteValue("SendRiskyClientsComm", IIf(gblPref.SendRiskyClientsComm, "Y", "N").ToString)
            g_oUserINFO.SaveToFile(bisEncrypted)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Passes the previous tick's time to the alert query and stores the current time for the next
    ''' tick, so each query covers alerts since the last tick (0 on the first). The result goes to
    ''' every HO user socket.
    ''' </summary>
    Private Sub TimeTosendMsg_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimeTosendMsg.Tick
        Try

            Dim dt As DataTable
            Dim oRes As FuncResponse
            Dim oMsg As AlertMessage_Data
            oMsg._TimeOfSend = g_TimetoSend
            g_TimetoSend = CInt(D2N(Now()))


            oRes = g_oDAL.SendAlertToClient(oMsg)


            dt = oRes.oRetObject

            For i As Integer = 0 To g_slHOUsers.Count - 1
                ProcessMsg(CInt(g_slHOUsers.GetByIndex(i)), oRes, dt)
            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Maps one alert row's Code, Sr and AlertHeader to a message item; on a conversion error it
    ''' logs and returns what was filled so far.
    ''' </summary>
    Private Function PopulateStructfromDr_sendmsg(ByVal dr As DataRow) As AlertMessage_Data
        Dim result As New AlertMessage_Data

        Try
            result.Msg = Conv2Str(dr.Item("Code"))
            result.SrNo = Conv2Int(dr.Item("Sr"))
            result.Header = Conv2Str(dr.Item("AlertHeader"))

        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Sends the alert rows in packets of 50. With 120 rows, packets go after rows 50 and 100 with
    ''' SendComp False, then the remaining 20 with Recs 20 and SendComp True. With exactly 100 rows,
    ''' the second packet is already marked complete and nothing is left to send.
    ''' </summary>
    Public Sub ProcessMsg(ByVal iSocketID As Integer, ByVal oFR As FuncResponse, ByVal dt As DataTable)
        Dim enMsgCode As MessageCodes = MessageCodes.SendAlertMsg

        Try
            Dim nStep As Short = 50


            Dim oMsg As New AlertMessges
            ReDim oMsg.Data(nStep - 1)
            oMsg.SendComp = False
            oMsg.Recs = nStep

            If oFR.bStatus Then
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim iCur As Integer = 0
                    For i As Integer = 0 To dt.Rows.Count - 1
                        Dim row As DataRow = dt.Rows(i)
                        oMsg.Data(iCur) = PopulateStructfromDr_sendmsg(row)
                        iCur += 1


                        If iCur = nStep Then
                            ' SendComp is True only when this full packet also holds the last
                            ' table row.
                            oMsg.SendComp = (dt.Rows.Count = (i + 1))
                            SendMsg2Client(iSocketID, ClientServer.mdlCommon.Struct2Bytes(oMsg), enMsgCode)
                            iCur = 0
                            ' A fresh array is needed because the previous one has already been
                            ' packed into bytes; the next packet's items are filled from index 0
                            ' again.
                            ReDim oMsg.Data(nStep - 1)
                        End If

                    Next
                    If iCur > 0 Then
                        oMsg.SendComp = True
                        oMsg.Recs = CShort(iCur)
                        SendMsg2Client(iSocketID, ClientServer.mdlCommon.Struct2Bytes(oMsg), enMsgCode)
                    End If
                Else
                    ' An empty result still sends one completed packet with a blank message, so
                    ' the client is not left waiting; Recs stays at 50.
                    With oMsg.Data(0)
                        .Msg = ""
                    End With
                    oMsg.SendComp = True
                    SendMsg2Client(iSocketID, ClientServer.mdlCommon.Struct2Bytes(oMsg), enMsgCode)
                End If



            Else
                ' A failed query is reported with the alert message code, so the client can match
                ' the error to its request.
                SendDBError(enMsgCode, iSocketID)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendExcepError(enMsgCode, iSocketID)
        End Try


    End Sub

    Private Sub TimeForSys_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimeForSys.Tick
        Try
            GetSystemmsg()


        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private wmiService As WMIService
    Private buffer() As PerfomanceInfo_CPU

    Dim h1, h2 As Double
    Dim sendOnemsg As Boolean = False
    ''' <summary>
    ''' Computes disk usage of the executable's drive as 100 − free/total × 100 and alerts once
    ''' above 70 percent. Example: 500 GB total and 100 GB free is 80 percent. A zero total gives
    ''' NaN or negative infinity, which never passes the test.
    ''' </summary>
    Private Sub GetSystemmsg()
        Try
            ReDim buffer(2)
            wmiService = WMIService.GetInstance(Nothing)

            h1 = GetTotalHDDSizeGB(wmiService)
            h2 = GetFreeHDDSizeGB(wmiService)
            If ((100 - ((h2 / h1) * 100)) > 70 AndAlso sendOnemsg = False AndAlso g_oSysInfo = False) Then
                ' The flag and the stopped timer keep further ticks from stacking alerts while the
                ' modal box is open; OK, the only button, turns them back and opens Explorer at
                ' drive C.
                sendOnemsg = True
                TimeForSys.Enabled = False
                Dim res As MsgBoxResult = MsgBox("YOUR MACHINE HAS LOW SPACE," & vbCrLf & "PLEASE FREE SOME SPACE.", MsgBoxStyle.Critical, "System Alert")
                If res = MsgBoxResult.Ok Then
                    sendOnemsg = False
                    TimeForSys.Enabled = True
                    System.Diagnostics.Process.Start("explorer.exe", "/e,/select,c:")
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sums the Size of the logical disk matching the drive of the executable ("C:" from "C:\"),
    ''' then shifts right 30 bits to get whole gigabytes: 512110190592 bytes gives 476. The query
    ''' may be cached because the size does not change.
    ''' </summary>
    Private Shared Function GetTotalHDDSizeGB(ByVal wmiService As WMIService) As Integer
        Dim rootDir As String = Directory.GetDirectoryRoot(Windows.Forms.Application.ExecutablePath)
        Dim driveLetter As String = rootDir.Substring(0, 2)

        ' Query the disk and get the size information
        Dim result As ManagementObject() = wmiService.GetObjects(("Select Size From Win32_LogicalDisk " & ("Where DeviceID = '" _
                            + (driveLetter + "'"))), True)
        Dim totalSizeGB As ULong = 0
        For Each obj As ManagementObject In result
            Dim prop As PropertyData = obj.Properties.Item("Size")
            If ((Not (prop) Is Nothing) _
                        AndAlso (Not (prop.Value) Is Nothing)) Then
                totalSizeGB = (totalSizeGB + CType(prop.Value, ULong))
            Else
                totalSizeGB = (totalSizeGB + 0)
            End If

        Next

        Return Convert.ToInt32(Fix(totalSizeGB >> 30))
    End Function

    ''' <summary>
    ''' Same as the total-size query but for FreeSpace and with caching off, so each check reads the
    ''' current free space.
    ''' </summary>
    Private Shared Function GetFreeHDDSizeGB(ByVal wmiService As WMIService) As Integer
        Dim rootDir As String = Directory.GetDirectoryRoot(Windows.Forms.Application.ExecutablePath)
        Dim driveLetter As String = rootDir.Substring(0, 2)

        ' Query the disk and get the free space information
        Dim result As ManagementObject() = wmiService.GetObjects(("Select FreeSpace From Win32_LogicalDisk " & ("Where DeviceID = '" _
                            + (driveLetter + "'"))), False)
        Dim freeSpaceBytes As ULong = 0
        For Each obj As ManagementObject In result
            Dim prop As PropertyData = obj.Properties.Item("FreeSpace")
            If ((Not (prop) Is Nothing) _
                        AndAlso (Not (prop.Value) Is Nothing)) Then
                freeSpaceBytes = (freeSpaceBytes + CType(prop.Value, ULong))
            Else
                freeSpaceBytes = (freeSpaceBytes + 0)
            End If

        Next

        Return Convert.ToInt32(Fix(freeSpaceBytes >> 30))
    End Function


    ''' <summary>
    ''' Returns the query results as an array, or an empty array when no collection was returned.
    ''' </summary>
    Public Function GetObjects(ByVal queryString As String, ByVal allowQueryCaching As Boolean) As ManagementObject()
        Dim results As ManagementObject() = New ManagementObject(-1) {}
        Dim objectCollection As ManagementObjectCollection = GetObjectCollection(queryString, allowQueryCaching)
        If (objectCollection IsNot Nothing) Then
            results = New ManagementObject((objectCollection.Count - 1)) {}
            objectCollection.CopyTo(results, 0)
        End If

        Return results
    End Function

    ''' <summary>
    ''' When caching is allowed, a collection stored for the exact query text is reused; otherwise
    ''' the query is run through the Scope property, and the result is stored or replaces the stored
    ''' one when caching is allowed.
    ''' </summary>
    Public Function GetObjectCollection(ByVal queryString As String, ByVal allowQueryCaching As Boolean) As ManagementObjectCollection
        'Query the cache if enabled
        Dim result As ManagementObjectCollection = Nothing
        If allowQueryCaching Then
            QueryCache.TryGetValue(queryString, result)
        End If

        If result Is Nothing Then
            'Perform the query
            result = GetManagementObjectCollection(queryString)
            If allowQueryCaching Then
                If QueryCache.ContainsKey(queryString) Then
                    QueryCache(queryString) = result
                Else
                    QueryCache.Add(queryString, result)
                End If
            End If
        End If

        Return result
    End Function

    Private ReadOnly Property QueryCache() As Dictionary(Of String, ManagementObjectCollection)
        Get
            Return Me.queryCacheCore

        End Get
    End Property


    ''' <summary>
    ''' The searcher is disposed when the Using block ends; the collection it returned is kept and
    ''' handed to the caller.
    ''' </summary>
    Private Function GetManagementObjectCollection(ByVal queryString As String) As ManagementObjectCollection
        Dim results As ManagementObjectCollection = Nothing
        Dim q As New ObjectQuery(queryString)
        Using mos As New ManagementObjectSearcher(Me.Scope, q)
            results = mos.Get()
        End Using

        Return results
    End Function
    Private queryCacheCore As Dictionary(Of String, ManagementObjectCollection)
    Private scopeCore As ManagementScope


    Public ReadOnly Property Scope() As ManagementScope
        Get
            Return Me.scopeCore
        End Get
    End Property
End Class
