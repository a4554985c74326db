Imports System.Management
Imports ClassLibrary.mdlStructure
Imports ClassLibrary.mdlCommon
''' <summary>
''' Help > System Info DashBoard: the processor load, memory and the free space of the drive the
''' server runs from, read through WMI every few seconds. Closing the form turns the menu item
''' back on.
''' </summary>
Public Class Form1

    Private wmiService As WMIService
    Private buffer As PerfomanceInfo_CPU

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            wmiService = WMIService.GetInstance(Nothing)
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
            For Each obj As ManagementObject In wmiService.GetObjects("Select LoadPercentage From Win32_Processor", True)
                buffer.CPUUsage = Conv2Sng(obj.Properties.Item("LoadPercentage").Value)
            Next
            lblCPU.Text = "CPU Usage : " & buffer.CPUUsage & " %"
            For Each obj As ManagementObject In wmiService.GetObjects("Select TotalVisibleMemorySize, FreePhysicalMemory From Win32_OperatingSystem", False)
                Dim dTotal As Double = Conv2Dbl(obj.Properties.Item("TotalVisibleMemorySize").Value) / 1024
                Dim dFree As Double = Conv2Dbl(obj.Properties.Item("FreePhysicalMemory").Value) / 1024
                lblMemory.Text = "Memory : " & Format(dTotal - dFree, "0") & " MB used of " & Format(dTotal, "0") & " MB"
            Next
            Dim sDrive As String = IO.Directory.GetDirectoryRoot(Application.ExecutablePath).Substring(0, 2)
            For Each obj As ManagementObject In wmiService.GetObjects("Select Size, FreeSpace From Win32_LogicalDisk Where DeviceID = '" & sDrive & "'", False)
                lblDisk.Text = "Disk " & sDrive & " : " & (Conv2Dbl(obj.Properties.Item("FreeSpace").Value) / 2 ^ 30).ToString("0") & _
                               " GB free of " & (Conv2Dbl(obj.Properties.Item("Size").Value) / 2 ^ 30).ToString("0") & " GB"
            Next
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
