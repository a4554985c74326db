Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Windows.Forms
Imports xHawkEyeServer
Imports xHawkEyeServer.mdlCommon

''' <summary>
''' The server's start behind the licence: frmServerLogin.btnLogin_Click goes on, once CheckLogin and isValidLicNew
''' have passed, with popGblVar and ShowServerScreen. This test takes that path from there (the licence check itself is
''' never called: its stand-in always refuses), with the shipped ServerConfig.cfg and the rows of db/ (user ADMIN, whose
''' rights leave out menu tag 9; client user CLIENT1). The SQL Server stand-in serves the database, as test.sh starts it.
''' </summary>
Public Class ServerStartTests
    Private Const cTimeOut As Integer = 20000

    ''' <summary>
    ''' Pumps the window messages until fnDone holds; False after cTimeOut.
    ''' </summary>
    Friend Shared Function WaitFor(ByVal fnDone As Func(Of Boolean)) As Boolean
        Dim sw As Stopwatch = Stopwatch.StartNew
        Do Until fnDone()
            If sw.ElapsedMilliseconds > cTimeOut Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Answers No to each modal box the start shows (ReleaseNewVersion's " Client Updated successfully"); No, because
    ''' the console's closing question Ends the process on any other answer. The timer ticks inside the box's own loop; a box
    ''' that a worker thread shows (the settlement rate upload's) is answered on its own thread, which its loop then sees.
    ''' </summary>
    Friend Shared Sub AnswerModalBoxes(ByVal sender As Object, ByVal e As EventArgs)
        For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList
            If frm.Modal AndAlso frm.InvokeRequired Then
                frm.BeginInvoke(New Action(Sub() frm.DialogResult = DialogResult.No))
            ElseIf frm.Modal Then
                frm.DialogResult = DialogResult.No
            End If
        Next
    End Sub

    Friend Shared Function MenuItem(ByVal sName As String, Optional ByVal colItems As ToolStripItemCollection = Nothing) As ToolStripItem
        For Each oItem As ToolStripItem In If(colItems, g_oMDIRiskPert.MainMenuStrip.Items)
            If oItem.Name = sName Then Return oItem
            If TypeOf oItem Is ToolStripMenuItem Then
                Dim oFound As ToolStripItem = MenuItem(sName, CType(oItem, ToolStripMenuItem).DropDownItems)
                If oFound IsNot Nothing Then Return oFound
            End If
        Next
        Return Nothing
    End Function

    Friend Shared Function ShippedFile(ByVal sRelPath As String) As String
        Dim sDir As String = Path.GetDirectoryName(GetType(ServerStartTests).Assembly.Location)
        While sDir IsNot Nothing AndAlso Not File.Exists(Path.Combine(sDir, sRelPath))
            sDir = Path.GetDirectoryName(sDir)
        End While
        Return Path.Combine(sDir, sRelPath)
    End Function

    <Fact>
    Public Sub LoginPathOpensConsoleListensAndListsClient()
        ' A copy of the shipped settings: the start saves them back (port, client version) where it read them.
        Dim sCfg As String = Path.GetTempFileName
        Dim oOldServer As ClientServer.clsListener1 = mdlServer.g_oServer
        Dim oOldStatus As frmServerStatus = g_ofrmServerStatus
        Dim oClient As TcpClient = Nothing
        Dim tmrAnswer As New Timer With {.Interval = 200}
        AddHandler tmrAnswer.Tick, AddressOf AnswerModalBoxes
        tmrAnswer.Start()
        Try
            ' What the program has at its start: the shipped settings and database link, no listener and no windows yet.
            ' The port is a free one, set in the settings popGblVar reads it from.
            File.Copy(ShippedFile(Path.Combine("xHawkEyeServer", "src", "ServerConfig.cfg")), sCfg, True)
            g_oUserINFO = New ClassLibrary.clsPersistValues(sCfg)
            g_sConnStr = DatabaseTests.ConnStr()
            g_oDAL = New xHawkEyeDataLayer.clsDAL(g_sConnStr)
            Dim oProbe As New TcpListener(IPAddress.Loopback, 0)
            oProbe.Start()
            Dim iPort As Integer = CType(oProbe.LocalEndpoint, IPEndPoint).Port
            oProbe.Stop()
            g_oUserINFO.WriteValue("Port", iPort)
            mdlServer.g_oServer = Nothing
            g_oFrmServer = Nothing
            g_oMDIRiskPert = Nothing
            ' The server status window, which the listener's start puts into the MDI window, is the program's new one: the
            ' socket tests' listener shows theirs on its own, and one that went with an earlier MDI window is disposed.
            g_ofrmServerStatus = New frmServerStatus

            ' The login's path after isValidLicNew, with what the user typed in the login form.
            Dim frmLogin As New frmServerLogin
            frmLogin.Controls.Find("xtbLogin", True)(0).Text = "admin"
            frmLogin.Controls.Find("xtbPwd", True)(0).Text = "admin123"
            GetType(frmServerLogin).GetMethod("popGblVar", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frmLogin, Nothing)
            Assert.Equal("ADMIN", gblVar.UserID)
            Assert.Equal(iPort, gblVar.iPort)
            ShowServerScreen()
            frmLogin.Close()

            ' The MDI window, and in it the console, which starts the listener once it has loaded; the rights of ADMIN then
            ' show File > Morning Process (tag 2) and keep File > Database Process (tag 9) hidden.
            Assert.True(WaitFor(Function() g_oMDIRiskPert IsNot Nothing AndAlso g_oMDIRiskPert.Visible))
            Assert.True(WaitFor(Function() g_oFrmServer IsNot Nothing AndAlso g_oFrmServer.Visible))
            Assert.Same(g_oMDIRiskPert, g_oFrmServer.MdiParent)
            Assert.True(WaitFor(Function() MenuItem("mnuFile_MornProc").Available))
            Assert.False(MenuItem("mnuFile_DBProc").Available)

            oClient = New TcpClient
            oClient.Connect(IPAddress.Loopback, iPort)
            Dim c1fg As C1.Win.C1FlexGrid.C1FlexGrid = CType(g_oFrmServer.Controls.Find("c1fgLoginDetails", True)(0), C1.Win.C1FlexGrid.C1FlexGrid)
            Assert.True(WaitFor(Function() c1fg.Rows.Count > 1))
            Assert.Equal("127.0.0.1", CStr(c1fg.Item(c1fg.Rows.Count - 1, "IP Address")))
            Assert.Equal(" Connected ", CStr(c1fg.Item(c1fg.Rows.Count - 1, "Last Activity")))

            ' The start made the version of the client program in RequiredFiles the allowed one: a client of it logs in.
            Assert.Equal("1.0.0.1", gblVar.VersionAllowed)
            Using oLogin As TcpClient = ServerRequestTests.Connect(iPort, gblVar.VersionAllowed)
                Dim tLogin = Threading.Tasks.Task.Run(Function() ServerRequestTests.Login(oLogin.GetStream, "CLIENT@123"))
                Assert.True(WaitFor(Function() tLogin.IsCompleted))
                Assert.True(tLogin.Result.Success)
            End Using
        Finally
            If oClient IsNot Nothing Then oClient.Close()
            ' The console's FormClosing asks and, on any answer but No, Ends the process: the windows are disposed, not
            ' closed, while the timer still answers No.
            If mdlServer.g_oServer IsNot Nothing Then mdlServer.StopServer()
            If g_oFrmServer IsNot Nothing Then g_oFrmServer.Dispose()
            If g_oMDIRiskPert IsNot Nothing Then g_oMDIRiskPert.Dispose()
            g_oFrmServer = Nothing
            g_oMDIRiskPert = Nothing
            mdlServer.g_oServer = oOldServer
            g_ofrmServerStatus = oOldStatus
            tmrAnswer.Dispose()
            File.Delete(sCfg)
        End Try
    End Sub
End Class
