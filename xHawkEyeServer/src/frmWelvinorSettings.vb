' Runs three database procedures from buttons and shows when the first two last ran. On load, the
' form shows its inputs and fills the two status labels by querying the log table. Each button
' handler builds a new ClientPosnRequest, sends its LoginID (plus an optional amount for processes
' 1 and 3) to its stored procedure, and then refreshes a status label. Errors go to ErrorLog; the
' button handlers also show a message box.
Imports ClassLibrary
Imports xHawkEyeServer.mdlCommon

Public Class frmWelvinorSettings

    ' ---------------FORM CLOSING-------------------------
    Private Sub frmWelvinorSettings_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Turns the Tools menu entry on the shared MDI form back on as this form closes, so
            ' the settings can be opened again.
            g_oMDIRiskPert.mnuTools_RelSettings.Enabled = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


    '---------------FORM LOAD-------------------------
    Private Sub frmWelvinorSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            ' Shows the amount inputs, the run buttons and the status labels every time the form
            ' opens.
            Me.lblAmt.Visible = True
            Me.xtbProc1.Visible = True
            Me.btnProc1.Visible = True
            Me.btnProc2.Visible = True
            Me.lblAmount.Visible = True
            Me.xtbProc3.Visible = True
            Me.btnProc3.Visible = True
            Me.lblProc1.Visible = True
            Me.lblProc2.Visible = True

            ' Fills both "last runtime" labels before the user clicks anything.
            GetProc1Status()
            GetProc2Status()

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    '-----------------------PROCESS1--------------------
    Private Sub btnProc1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProc1.Click
        Try
            Dim oClientPosnRequest As xHawkEyeStructures.mdlStructures.ClientPosnRequest
            oClientPosnRequest = New xHawkEyeStructures.mdlStructures.ClientPosnRequest

            ' An empty box leaves Amt at its default. Text that is not a whole number makes CLng
            ' throw, so the handler shows "ERROR" and the procedure does not run.
            If Me.xtbProc1.Text <> "" Then
                oClientPosnRequest.Amt = CLng(Me.xtbProc1.Text)
            End If

            Dim oADO As New clsADO
            oADO.BuildNewSQLCommand("Proc_MaalPhodoClientData")
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", oClientPosnRequest.LoginID.Trim, ParameterDirection.Input)
            ' The amount goes to the procedure as a VarChar parameter, not a numeric one.
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Amt", oClientPosnRequest.Amt, ParameterDirection.Input)
            oADO.GetDataTableFromSP(g_sConnStr)

            MsgBox("Process 1 Completed")
            ' Runs again after the procedure, so the label picks up the log entry the run may have
            ' added.
            GetProc1Status()

        Catch ex As Exception
            MsgBox("ERROR")
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the latest Datadt, passed through dbo.ntod, among log rows named after the process 1
    ''' procedure plus "_E". On failure, only Msg is set: the label keeps its old text and nothing
    ''' is logged. Callers ignore the result.
    ''' </summary>
    Public Function GetProc1Status() As FuncResponse
        Dim oResult As FuncResponse
        oResult = New FuncResponse
        Try
            Dim sdatadt As String
            Dim oADO As New clsADO
            Dim sSql As String = "SELECT max(dbo.ntod(Datadt)) FROM XtremLog WHERE LogName='Proc_MaalPhodoClientData_E'"

            sdatadt = oADO.ExecuteScalarQuery(sSql, g_sConnStr)
            oResult.bStatus = True
            Me.lblProc1.Text = " LAST RUNTIME : " + sdatadt
            Return oResult
        Catch ex As Exception
            oResult.Msg = " NOT UPDATED "
        End Try
    End Function

    '-----------------------PROCESS2--------------------
    Private Sub btnProc2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProc2.Click
        Try
            Dim oClientPosnRequest As xHawkEyeStructures.mdlStructures.ClientPosnRequest
            oClientPosnRequest = New xHawkEyeStructures.mdlStructures.ClientPosnRequest

            Dim oADO As New clsADO
            ' Process 2 takes no amount, so LoginID is its only parameter.
            oADO.BuildNewSQLCommand("Proc_MaalPhodo_Process_T7")
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", oClientPosnRequest.LoginID.Trim, ParameterDirection.Input)
            oADO.GetDataTableFromSP(g_sConnStr)

            MsgBox("Process 2 Completed")
            GetProc2Status()

        Catch ex As Exception
            MsgBox("ERROR")
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Works like GetProc1Status, but for log rows of the process 2 procedure and lblProc2.
    ''' </summary>
    Public Function GetProc2Status() As FuncResponse
        Dim oResult As FuncResponse
        oResult = New FuncResponse
        Try
            Dim sdatadt As String
            Dim oADO As New clsADO
            Dim sSql As String = "SELECT max(dbo.ntod(Datadt)) FROM XtremLog WHERE LogName='Proc_MaalPhodo_Process_T7_E'"

            sdatadt = oADO.ExecuteScalarQuery(sSql, g_sConnStr)
            oResult.bStatus = True
            Me.lblProc2.Text = " LAST RUNTIME : " + sdatadt
            Return oResult
        Catch ex As Exception
            oResult.Msg = " NOT UPDATED "
        End Try
    End Function


    '-----------------------PROCESS3--------------------
    Private Sub btnProc3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProc3.Click
        Try
            Dim oClientPosnRequest As xHawkEyeStructures.mdlStructures.ClientPosnRequest
            oClientPosnRequest = New xHawkEyeStructures.mdlStructures.ClientPosnRequest

            ' Same amount rule as process 1: empty text keeps the default, and non-numeric text
            ' ends in the error message.
            If Me.xtbProc3.Text <> "" Then
                oClientPosnRequest.Amt = CLng(Me.xtbProc3.Text)
            End If

            Dim oADO As New clsADO
            oADO.BuildNewSQLCommand("Proc_MaalPhodoProcess3")
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", oClientPosnRequest.LoginID.Trim, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Amt", oClientPosnRequest.Amt, ParameterDirection.Input)
            oADO.GetDataTableFromSP(g_sConnStr)

            MsgBox("Process 3 Completed")
            GetProc2Status()

        Catch ex As Exception
            MsgBox("ERROR")
            ErrorLog(ex)
        End Try
    End Sub

End Class
