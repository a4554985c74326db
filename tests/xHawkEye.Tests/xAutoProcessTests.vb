' Test of xAutoProcess: the timed SPAN download fetches the file the database names next from an HTTP server on
' 127.0.0.1 (an HttpListener in the test) into SPAN\. Needs the SQL Server stand-in that ./test.sh starts; the
' test database and HTTP server (AutoDownloadTestDb, LocalHttpServer) stand in AutoDownloadTests.vb.
Imports System.Threading
Imports System.Windows.Forms

<Collection("AutoDownload")>
Public Class xAutoProcessTests

    <Fact>
    Public Sub AutoDownloadndUpload_FetchesTheNextSpanFileIntoSpan()
        Dim sFile As String = "nsccl.test9302.i1.zip"
        Dim sTarget As String = Path.Combine(Application.StartupPath, "SPAN", sFile)
        If File.Exists(sTarget) Then File.Delete(sTarget)
        Dim bZip() As Byte = LocalHttpServer.ZipOf("nsccl.test9302.i1.spn", "<spanFile/>")
        ' Handed on to the server as StartupPath\SPAN\<file>, with the bytes the server sent.
        Assert.Equal(Application.StartupPath & "\SPAN\" & sFile, DownloadThroughTheProcess(sFile, bZip, True))
        Assert.Equal(bZip, File.ReadAllBytes(sTarget))
    End Sub

    <Fact>
    Public Sub AutoDownloadndUpload_NoFilePending_TheNextTickFetchesTheFile()
        Dim sFile As String = "nsccl.test9303.i1.zip"
        Dim bZip() As Byte = LocalHttpServer.ZipOf("nsccl.test9303.i1.spn", "<spanFile/>")
        Assert.Equal(Application.StartupPath & "\SPAN\" & sFile, DownloadThroughTheProcess(sFile, bZip, False))
    End Sub

    ''' <summary>
    ''' Serves bZip as sFile and names it in SpanDownloadFiles, either before the process starts or, when
    ''' bPendingAtStart is False, after its first check found nothing, followed by one tick. Returns the path
    ''' the process hands on to the server (Nothing when nothing came within 30 seconds).
    ''' </summary>
    Private Function DownloadThroughTheProcess(ByVal sFile As String, ByVal bZip() As Byte, ByVal bPendingAtStart As Boolean) As String
        Dim sConn As String = AutoDownloadTestDb.ConnStr()
        Dim sInsertFile As String = "INSERT INTO SpanDownloadFiles (Exch, Seg, SeqNo, FName) VALUES ('SN', 2, 1, @fname)"
        Using oHttp As New LocalHttpServer()
            oHttp.Files("/span/" & sFile) = bZip
            AutoDownloadTestDb.Exec(sConn, "DELETE FROM SpanDownloadURL WHERE Exch = 'SN'")
            AutoDownloadTestDb.Exec(sConn, "DELETE FROM SpanDownloadFiles WHERE Exch = 'SN'")
            AutoDownloadTestDb.Exec(sConn, "INSERT INTO SpanDownloadURL (Exch, Seg, URL, UsrName, Pwd) VALUES ('SN', 2, @url, '', '')", "@url", oHttp.BaseUrl & "span/")
            If bPendingAtStart Then AutoDownloadTestDb.Exec(sConn, sInsertFile, "@fname", sFile)

            ' As the server starts it (xHawkEyeServer mdlCommon): an MDI parent, Segment, Seg and the connection.
            ' The program's UI thread posts WebClient's completion through WinForms, not through the test runner's context.
            Dim oContext As SynchronizationContext = SynchronizationContext.Current
            SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
            Dim oMdi As New Form With {.IsMdiContainer = True}
            Dim oAuto As New xAutoProcess.clsAutoProcess
            Dim sDownloaded As String = Nothing
            AddHandler oAuto.SpanDownloaded, Sub(sPath As String, sSegment As String, eSeg As xHawkEyeStructures.Custom.ExchSegment) sDownloaded = sPath
            Try
                oMdi.Show()
                oAuto.Segment = "SN"
                oAuto.Seg = xHawkEyeStructures.Custom.ExchSegment.NSEFO
                oAuto.m_sConStr = sConn
                oAuto.StartAutoProcess(oMdi)
                If Not bPendingAtStart Then
                    ' The first check, as the form opened, found no file pending; the next tick finds this one.
                    AutoDownloadTestDb.Exec(sConn, sInsertFile, "@fname", sFile)
                    oAuto.m_ofrmAutoPRocess.AutoDownloadndUpload(Nothing, Nothing)
                End If
                Dim dtEnd As Date = Now.AddSeconds(30)
                Do While sDownloaded Is Nothing AndAlso Now < dtEnd
                    Application.DoEvents()
                    Thread.Sleep(50)
                Loop
            Finally
                If oAuto.m_ofrmAutoPRocess IsNot Nothing Then oAuto.m_ofrmAutoPRocess.Close()
                oMdi.Close()
                SynchronizationContext.SetSynchronizationContext(oContext)
                AutoDownloadTestDb.Exec(sConn, "DELETE FROM SpanDownloadFiles WHERE Exch = 'SN' AND FName = @fname", "@fname", sFile)
            End Try
            Return sDownloaded
        End Using
    End Function

End Class
