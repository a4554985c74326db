Imports ClassLibrary.mdlCommon
''' <summary>
''' Help > System Info DashBoard: the processor load, the memory in use and the free space of the
''' drive the server runs from, refreshed every few seconds. Closing the form turns the menu item
''' back on.
''' </summary>
Public Class Form1

    Private m_pcCPU As PerformanceCounter

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            m_pcCPU = New PerformanceCounter("Processor", "% Processor Time", "_Total")
            m_pcCPU.NextValue()
            ShowSysInfo()
            tmrRefresh.Enabled = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub tmrRefresh_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrRefresh.Tick
        ShowSysInfo()
    End Sub

    Private Sub ShowSysInfo()
        Try
            lblCPU.Text = "CPU Usage : " & Format(m_pcCPU.NextValue(), "0") & " %"
            Dim oInfo As New Microsoft.VisualBasic.Devices.ComputerInfo
            Dim dTotal As Double = oInfo.TotalPhysicalMemory / 2 ^ 20
            lblMemory.Text = "Memory : " & Format(dTotal - oInfo.AvailablePhysicalMemory / 2 ^ 20, "0") & " MB used of " & Format(dTotal, "0") & " MB"
            Dim oDrive As New IO.DriveInfo(IO.Path.GetPathRoot(Application.ExecutablePath))
            lblDisk.Text = "Disk " & oDrive.Name & " : " & Format(oDrive.AvailableFreeSpace / 2 ^ 30, "0") & _
                           " GB free of " & Format(oDrive.TotalSize / 2 ^ 30, "0") & " GB"
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub Form1_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            tmrRefresh.Enabled = False
            g_oSysInfoHelp = False
            g_oMDIRiskPert.mnuHelp_SysInfoDasshBoard.Enabled = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
End Class
