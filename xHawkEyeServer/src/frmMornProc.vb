' Runs one of two daily morning stored procedures, chosen by the group name passed to the
' constructor, and shows today's run status. The run button warns when no successful database
' backup is logged for today, disables itself, counts today's completed runs of the chosen
' procedure, and asks before running it again. A run executes the procedure, refreshes the status
' label and, when the server status form exists, tells it a morning process happened. Closing the
' form re-enables the main window's menu entries.
Imports ClassLibrary.mdlCommon
Imports ClassLibrary
Imports xHawkEyeDataLayer

Public Class frmMornProc
    ''' <summary>
    ''' Group name from the constructor; GetMorningType maps it to the stored procedure that is run
    ''' and counted.
    ''' </summary>
    Dim m_sMorningType As String

    Public ReadOnly Property MorningType() As String
        Get
            Return m_sMorningType
        End Get
    End Property

    Public Sub New(ByVal sMorningGroup As String)
        Try
            InitializeComponent()
            m_sMorningType = sMorningGroup

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Me.Close()

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnMornProc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMornProc.Click
        Try
            ' The backup warning is informational only; the run goes ahead whatever the result.
            If Checkbackupstatus() = False Then
                MsgBox("DataBase Backup is not done Today")

            End If
            Me.btnMornProc.Enabled = False
            Dim nCount As Int16
            nCount = CountMorningprocess()
            ' CountMorningprocess returns 0 on any error, so a failed count runs without asking.
            If nCount >= 1 Then
                If MsgBox("Morning process already done Today..Want To Continue?", MsgBoxStyle.YesNo) = vbNo Then
                    Exit Sub
                Else
                    RunMorningProcess()
                End If
            Else
                RunMorningProcess()
            End If

        Catch ex As Exception
            ErrorLog(ex)

        End Try
    End Sub

    ''' <summary>
    ''' FormClosing re-enables two menu items; this handler also re-enables the commodity entry.
    ''' </summary>
    Private Sub frmMornProc_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try

            g_oMDIRiskPert.mnuFile_MornProc.Enabled = True
            g_oMDIRiskPert.mnuFile_EOD.Enabled = True
            g_oMDIRiskPert.mnuFile_MornProcComm.Enabled = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmMornProc_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try

            g_oMDIRiskPert.mnuFile_MornProc.Enabled = True
            g_oMDIRiskPert.mnuFile_EOD.Enabled = True

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmMornProc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ColorForm(Me)
            lblMornProcStatus.Text = Now.ToString("dd MMM yy") & " : " & GetMornProcStatus()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The parameter shadows the field of the same name. Any group name other than the two listed
    ''' yields an empty string, which is then used as the procedure name and in the count query.
    ''' </summary>
    Private Function GetMorningType(ByVal m_sMorningType As String) As String
        Dim sMorningType As String = String.Empty

        Try
            If m_sMorningType = "MorningProcess" Then
                sMorningType = "PROC_MorningProcess"
            ElseIf m_sMorningType = "MorningProcessCommodity" Then
                sMorningType = "PROC_MorningProcessCommodity"
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try

        Return sMorningType

    End Function

    Private Function GetMornProcStatus() As String
        Try
            Dim oADO As New clsADO
            Dim sQry As String = "Proc_GetMornProcStatus"
            Dim dtRunTime As Date = oADO.ExecuteScalarQuery(sQry, g_sConnStr)

            ' Either a default Date (binary value 0) or 1 Jan 1900 is treated as no run recorded.
            If dtRunTime.ToBinary = 0 Or dtRunTime = New Date(1900, 1, 1) Then
                Return "not been run today"
            Else
                Return "run earlier at " + dtRunTime.ToString("HH:mm:ss")
            End If

        Catch ex As Exception
            ErrorLog(ex)
            ' On error the label shows only the date followed by " : ".
            Return String.Empty
        End Try
    End Function
    Private Sub RunMornProc()
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim oADO As New clsADO
            Dim sMorningType As String
            sMorningType = GetMorningType(m_sMorningType)
            oADO.BuildNewSQLCommand(sMorningType)

            ' Only on success is the morning process menu item disabled and ChangeMenuState(True)
            ' called on the main window.
            If oADO.ExecuteStoredProcedure(g_sConnStr, Nothing) Then
                MsgBox(" Morning Process completed successfully.")
                g_oMDIRiskPert.mnuFile_MornProc.Enabled = False
                g_oMDIRiskPert.ChangeMenuState(True)
            Else
                MsgBox("Morning Process encountered an error")
            End If

        Catch ex As Exception
            ErrorLog(ex)
            MsgBox("Morning Process encountered an unknown error")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' True only when the latest successful backup's DataDate converts to today's date on this
    ''' machine's clock.
    ''' </summary>
    Function Checkbackupstatus() As Boolean
        Dim blnFlag As Boolean = False
        Try

            Dim ObjADO As New clsADO
            ' ISNULL turns "no successful backup rows" into 0, which the check below skips,
            ' leaving the result False.
            Dim strQuery As String = "SELECT ISNULL(MAX(DataDate),0) DataDate FROM Databaselog WITH(NOLOCK) WHERE DBBackupStatus='Success'"
            Dim dt As DataTable = ObjADO.GetDataTable(strQuery, g_sConnStr)
            If Not IsNothing(dt) AndAlso dt.Rows.Count > 0 Then
                If CUInt(dt.Rows(0)(0)) <> 0 Then
                    Dim dtBackup As Date = N2D(CUInt(dt.Rows(0)(0)))
                    Dim dtBack As Date = dtBackup.Date
                    Dim dtNow As Date
                    dtNow = Now.Date
                    If dtBack = dtNow Then
                        blnFlag = True
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return blnFlag
    End Function
    Private Function CountMorningprocess() As Int16
        Try
            Dim strSQl As String
            Dim dt As DataTable
            Dim nCount As Int16
            Dim oADO As New clsADO

            ' Style 101 renders only the date, so this counts runs made on the server's current
            ' day at any time. It counts only rows of this form's procedure marked 'Done'.
            strSQl = "SELECT count(*) NOofTime FROM DBLog..Log_StoredProcedure WITH (NOLOCK)" & _
                   " WHERE Proc_Name='" & GetMorningType(m_sMorningType) & "' AND Remarks='Done'" & _
                   " AND convert(varchar, ProcessRunAt, 101) = convert(varchar, getdate(), 101)"
            dt = oADO.GetDataTable(strSQl, g_sConnStr)
            ' The count comes back as text and is converted implicitly to Int16.
            nCount = dt.Rows(0).Item(0).ToString
            Return nCount
        Catch ex As Exception
            ErrorLog(ex)
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' RunMornProc handles its own errors, so the label refresh and server status update happen
    ''' whether or not the procedure succeeded; the label is read after the run so it shows the new
    ''' run time.
    ''' </summary>
    Private Sub RunMorningProcess()
        Try
            Call RunMornProc()
            lblMornProcStatus.Text = Now.ToString("dd MMM yy") & " : " & GetMornProcStatus()
            If Not IsNothing(g_ofrmServerStatus) Then
                g_ofrmServerStatus.SRVStatus = frmServerStatus.UpdateSRVStatus.MornProcess
                g_ofrmServerStatus.ServerStatusUpdate()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

End Class
