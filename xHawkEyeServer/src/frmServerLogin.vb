' Server login form: it checks that both fields are filled, checks the upper-cased credentials
' through g_oDAL and, once the licence check passes, fills the gblVar and gblPref settings before
' opening the server screen. Settings come partly from the first row of a details table and partly
' from g_oUserINFO values. Every handler logs errors through ErrorLog. popGblVar rethrows after
' logging, so the login handler's catch logs the error again and the form stays open.
Option Strict Off
Option Explicit On
Imports ClassLibrary
Public Class frmServerLogin
    Private sLoginID As String = "", connstr As String = ""
    Private Sub frmLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Call ColorForm(Me)
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub
    Private Sub btnLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogin.Click
        Try
            ' On a blank field isValid shows its own message and moves focus there, so nothing
            ' further happens here.
            If isValid(xtbLogin.Text, xtbPwd.Text) Then
                Call UpdateLog("Logging Server.....", False)

                ' Both values are upper-cased first, so whatever case the user types, the same
                ' strings reach CheckLogin.
                If g_oDAL.CheckLogin(xtbLogin.Text.ToUpper(), xtbPwd.Text.ToUpper()) = True Then
                    ' If the licence check fails, nothing else runs and the form stays open.
                    If isValidLicNew() = True Then
                        ' The globals must be filled before the server screen opens, since that
                        ' screen follows this call.
                        Call popGblVar()
                        Call ShowServerScreen()
                        ' Log clean-up runs on a thread-pool thread with this form as its state.
                        ' Me.Close comes after the queue call, so the clean-up may still be
                        ' running once the form is closed.
                        Threading.ThreadPool.QueueUserWorkItem(AddressOf CleanUpLogs, Me)
                        Me.Close()
                    End If
                Else
                    MsgBox(" Invalid Loginid / Password ")
                End If
            End If
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.Close()
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Table values are applied first, and user-info values fill in or override afterwards.
    ''' </summary>
    Private Sub popGblVar()
        Try
            Dim dt As New DataTable
            Dim iAllowedSeg As Integer
            dt = g_oDAL.getDetails
            ' Only the first row is read. A Nothing or empty table leaves every table-derived
            ' setting unchanged.
            If Not IsNothing(dt) AndAlso dt.Rows.Count >= 1 Then
                gblVar.ClientType = dt.Rows(0).Item("ClientType").ToString
                gblVar.ClientName = dt.Rows(0).Item("AppName")
                ' Each optional column is tested with IndexOf, so a table without that column
                ' skips the setting instead of throwing.
                If dt.Columns.IndexOf("AutoSpanReload") <> -1 Then
                    gblPref.AutoSpanReload = dt.Rows(0).Item("AutoSpanReload")
                End If
                If dt.Columns.IndexOf("NoofScansAllowedEQ") <> -1 Then
                    gblPref.NoofScansAllowedEQ = Conv2Int16(dt.Rows(0).Item("NoofScansAllowedEQ"))
                End If
                If dt.Columns.IndexOf("NoofScansAllowedCOMM") <> -1 Then
                    gblPref.NoofScansAllowedComm = Conv2Int16(dt.Rows(0).Item("NoofScansAllowedComm"))
                End If
                ' A zero value defaults to 10, whether it was read as zero or never read.
                If gblPref.NoofScansAllowedEQ = 0 Then gblPref.NoofScansAllowedEQ = 10
                If gblPref.NoofScansAllowedComm = 0 Then gblPref.NoofScansAllowedComm = 10
                If dt.Columns.IndexOf("ClientType") <> -1 Then
                    gblVar.isClearingMem = dt.Rows(0).Item("ClientType").ToString.ToUpper = "GLO"
                End If
                If dt.Columns.IndexOf("CalcSpanDealerWise") <> -1 Then
                    gblVar.CalcSpanDealerWise = dt.Rows(0).Item("CalcSpanDealerWise").ToString.ToUpper = "Y"
                End If
                If dt.Columns.IndexOf("ReloadAllTrades") <> -1 Then
                    gblVar.ReloadAllTrades = dt.Rows(0).Item("ReloadAllTrades").ToString.ToUpper = "Y"
                End If
                If dt.Columns.IndexOf("ReloadAutoSpan") <> -1 Then
                    gblVar.ReloadAutoSpan = dt.Rows(0).Item("ReloadAutoSpan").ToString.ToUpper = "Y"
                End If
                If dt.Columns.IndexOf("withthreading") <> -1 Then
                    gblVar.Withthreading = dt.Rows(0).Item("withthreading").ToString.ToUpper = "Y"
                End If
                ' A "Y" in CalcSpanTMWise can also turn isClearingMem on, but only when ClientType
                ' was not "GLO".
                If Not gblVar.isClearingMem AndAlso dt.Columns.IndexOf("CalcSpanTMWise") <> -1 Then
                    gblVar.isClearingMem = dt.Rows(0).Item("CalcSpanTMWise").ToString.ToUpper = "Y"
                End If
            End If
            gblVar.UserID = xtbLogin.Text.ToUpper
            gblVar.Password = xtbPwd.Text.ToUpper
            gblVar.AppName = g_oUserINFO.ReadValue("APPName")
            If gblVar.AppName = "" Then gblVar.AppName = " xHawkEye SERVER "
            ' A ClientType from the table wins. User info is used only when that value is blank.
            If gblVar.ClientType = "" Then gblVar.ClientType = g_oUserINFO.ReadValue("ClientType")
            ' These flags are true only for an exact upper-case "Y". Unlike the table flags, they
            ' are not upper-cased before the comparison.
            gblPref.RemoveHdr = g_oUserINFO.ReadValue("RemoveHdr").ToString = "Y"
            gblVar.ServerType = g_oUserINFO.ReadValue("ServerType")
            gblVar.VersionAllowed = g_oUserINFO.ReadValue("VerNoAllowed")
            gblVar.VersionMsg = g_oUserINFO.ReadValue("Msg")
            gblVar.iPort = Conv2Int(g_oUserINFO.ReadValue("Port"))
            gblPref.SendRiskyClients = g_oUserINFO.ReadValue("SendRiskyClients") = "Y"
            gblPref.SendRiskyClientsComm = g_oUserINFO.ReadValue("SendRiskyClientsComm") = "Y"
            gblPref.SendAlerts2Clients = g_oUserINFO.ReadValue("SendAlerts2Clients") = "Y"
            gblPref.SPANSpreadExist = g_oDAL.isTblExists("SPAN_Spread")
            iAllowedSeg = g_oDAL.getSegAllowed()
            ' The same segment value serves both trading and viewing.
            gblVar.Seg4Trading = iAllowedSeg
            gblVar.Seg4Viewing = iAllowedSeg
        Catch ex As Exception
            Call ErrorLog(ex)
            ' The rethrow ends popGblVar, so the login handler skips the screen and the close.
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' The checks test trimmed copies. The login is checked before the password, and the first
    ''' blank field gets the message and focus.
    ''' </summary>
    Private Function isValid(ByVal sLogin As String, ByVal sPwd As String) As Boolean
        Try
            If sLogin.Trim = "" Then
                MsgBox(" Please enter proper Login ID ")
                xtbLogin.Focus()
                isValid = False
                Exit Function
            ElseIf sPwd.Trim = "" Then
                MsgBox(" Please enter proper Password")
                xtbPwd.Focus()
                isValid = False
                Exit Function
            Else
                isValid = True
            End If
        Catch ex As Exception
            Call ErrorLog(ex)
            isValid = False
        End Try
    End Function
End Class
