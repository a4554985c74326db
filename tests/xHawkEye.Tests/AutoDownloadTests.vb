' Tests of AutoDownload and xAutoProcess: each fetches a file that its database rows name from an HTTP
' server on 127.0.0.1 (an HttpListener in the test). They need the SQL Server stand-in that ./test.sh starts on the
' port db/xHawkEye.udl names; the programs read that file from Application.StartupPath.
Imports System.Data.SqlClient
Imports System.IO.Compression
Imports System.Net
Imports System.Threading
Imports System.Windows.Forms

<Collection("AutoDownload")>
Public Class AutoDownloadTests

    <Fact>
    Public Sub AutoDownload_DownloadsTheFileItsTableListsAndUnzipsIt()
        Dim sConn As String = AutoDownloadTestDb.ConnStr()
        Dim iSno As Integer = 9301
        Dim sEntry As String = "adtest_" & iSno & ".csv"
        Dim sDir As String = Path.Combine(Application.StartupPath, "Downloads")
        If File.Exists(Path.Combine(sDir, sEntry)) Then File.Delete(Path.Combine(sDir, sEntry))
        Using oHttp As New LocalHttpServer()
            oHttp.Files("/exch/fo" & iSno & ".zip") = LocalHttpServer.ZipOf(sEntry, "NIFTY,26000,100")
            AutoDownloadTestDb.Exec(sConn, "DELETE FROM autodownload WHERE sno = @sno", "@sno", iSno)
            AutoDownloadTestDb.Exec(sConn, "INSERT INTO autodownload (sno, processname, DownloadURL, SaveTo, username, pwd, HasDate, PostSp, ParentProcess, ChildProcess, UpdCat, segment, seqno, isactive) " &
                                    "VALUES (@sno, 'Test bhavcopy', @url, @saveto, '', '', 0, '', '', '', 0, 33, 1, 1)",
                                    "@sno", iSno, "@url", oHttp.BaseUrl & "exch/fo" & iSno & ".zip", "@saveto", "fo" & iSno & ".zip")
            Dim frm As New AutoDownload.frmAutoDownload
            Dim sUploadKey As String = Nothing
            AddHandler frm.StartUpload, Sub(sKey As String, sSessionID As String) sUploadKey = sKey
            Try
                frm.Show()
                Application.DoEvents()
                ' Segments 33 and 32 (Others, Holding) hold only this test's row.
                Dim ccb As CheckComboBoxTest.CheckedComboBox = CType(frm.Controls.Find("ccbSegment", True)(0), CheckComboBoxTest.CheckedComboBox)
                For Each sSeg As String In New String() {"33", "32"}
                    Dim iItem As Integer = -1
                    For i As Integer = 0 To ccb.Items.Count - 1
                        If CStr(CType(ccb.Items(i), ClassLibrary.clsValDescPair).Value) = sSeg Then iItem = i
                    Next
                    Assert.NotEqual(-1, iItem)
                    ccb.SetItemChecked(iItem, True)
                Next
                Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = CType(frm.Controls.Find("cfgDownload", True)(0), C1.Win.C1FlexGrid.C1FlexGrid)
                Assert.Equal(grid.Rows.Fixed + 1, grid.Rows.Count)
                CType(frm.Controls.Find("chkAll", True)(0), CheckBox).Checked = True
                CType(frm.Controls.Find("btnStart", True)(0), Button).PerformClick()
                Dim dtEnd As Date = Now.AddSeconds(30)
                Do While sUploadKey Is Nothing AndAlso Now < dtEnd
                    Application.DoEvents()
                    Thread.Sleep(50)
                Loop
                ' The download is done but its upload has not reported back, so Start stays off.
                dtEnd = Now.AddMilliseconds(500)
                Do While Now < dtEnd
                    Application.DoEvents()
                    Thread.Sleep(50)
                Loop
                Assert.False(CType(frm.Controls.Find("btnStart", True)(0), Button).Enabled)
            Finally
                frm.Close()
                AutoDownloadTestDb.Exec(sConn, "DELETE FROM autodownload WHERE sno = @sno", "@sno", iSno)
            End Try
            ' Downloaded, unzipped into Downloads\ and handed on for upload under the row's key.
            Assert.Equal("Key" & iSno, sUploadKey)
            Assert.Equal("NIFTY,26000,100", File.ReadAllText(Path.Combine(sDir, sEntry)))
        End Using
    End Sub

End Class

''' <summary>
''' The database the programs use: db/xHawkEye.udl of the repository (found upward from the tests), which is also put
''' where the programs look for it (Application.StartupPath).
''' </summary>
Friend Module AutoDownloadTestDb
    Public Function ConnStr() As String
        Dim sDir As String = AppDomain.CurrentDomain.BaseDirectory
        While sDir IsNot Nothing AndAlso Not File.Exists(Path.Combine(sDir, "db", "xHawkEye.udl"))
            sDir = Path.GetDirectoryName(sDir.TrimEnd(Path.DirectorySeparatorChar))
        End While
        Dim sUdl As String = Path.Combine(sDir, "db", "xHawkEye.udl")
        Dim sStartupUdl As String = Path.Combine(Application.StartupPath, "xHawkEye.udl")
        If Not File.Exists(sStartupUdl) OrElse Not File.ReadAllBytes(sStartupUdl).SequenceEqual(File.ReadAllBytes(sUdl)) Then File.Copy(sUdl, sStartupUdl, True)
        Return New ClassLibrary.clsConnStr().GetConnectionString(sUdl)
    End Function

    Public Sub Exec(ByVal sConn As String, ByVal sSql As String, ByVal ParamArray oNameValues() As Object)
        Using oConn As New SqlConnection(sConn)
            oConn.Open()
            Using oCmd As New SqlCommand(sSql, oConn)
                For i As Integer = 0 To oNameValues.Length - 1 Step 2
                    oCmd.Parameters.AddWithValue(CStr(oNameValues(i)), oNameValues(i + 1))
                Next
                oCmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub
End Module

''' <summary>
''' An HTTP server on 127.0.0.1 and a free port that answers GET with the bytes of Files(path), 404 otherwise.
''' </summary>
Friend Class LocalHttpServer
    Implements IDisposable

    Public ReadOnly Files As New Concurrent.ConcurrentDictionary(Of String, Byte())
    Public ReadOnly BaseUrl As String
    Private ReadOnly m_oListener As New HttpListener

    Public Sub New()
        Dim oProbe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        oProbe.Start()
        Dim iPort As Integer = CType(oProbe.LocalEndpoint, IPEndPoint).Port
        oProbe.Stop()
        BaseUrl = "http://127.0.0.1:" & iPort & "/"
        m_oListener.Prefixes.Add(BaseUrl)
        m_oListener.Start()
        m_oListener.BeginGetContext(AddressOf Serve, Nothing)
    End Sub

    Private Sub Serve(ByVal ar As IAsyncResult)
        Dim oCtx As HttpListenerContext
        Try
            oCtx = m_oListener.EndGetContext(ar)
            m_oListener.BeginGetContext(AddressOf Serve, Nothing)
        Catch
            Exit Sub
        End Try
        Try
            Dim bData() As Byte = Nothing
            ' No kept-alive connection outlives this server (a later one may get the same port).
            oCtx.Response.KeepAlive = False
            If Files.TryGetValue(oCtx.Request.Url.AbsolutePath, bData) Then
                oCtx.Response.ContentType = "application/zip"
                oCtx.Response.ContentLength64 = bData.Length
                oCtx.Response.OutputStream.Write(bData, 0, bData.Length)
            Else
                oCtx.Response.StatusCode = 404
            End If
            oCtx.Response.Close()
        Catch
        End Try
    End Sub

    Public Shared Function ZipOf(ByVal sEntry As String, ByVal sText As String) As Byte()
        Using ms As New MemoryStream
            Using oZip As New ZipArchive(ms, ZipArchiveMode.Create, True)
                Using sw As New StreamWriter(oZip.CreateEntry(sEntry).Open())
                    sw.Write(sText)
                End Using
            End Using
            Return ms.ToArray()
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_oListener.Close()
    End Sub
End Class
