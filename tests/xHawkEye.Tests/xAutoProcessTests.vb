' Test of xAutoProcess: the timed SPAN download fetches the file the database names next from an HTTP server on
' 127.0.0.1 (an HttpListener in the test) into SPAN\. Needs the SQL Server stand-in that ./test.sh starts; the
' helpers (AutoDownloadTestDb, LocalHttpServer) stand in AutoDownloadTests.vb.
Imports System.Threading
Imports System.Windows.Forms

<Collection("AutoDownload")>
Public Class xAutoProcessTests

    <Fact>
    Public Sub AutoDownloadndUpload_FetchesTheNextSpanFileIntoSpan()
        Dim sConn As String = AutoDownloadTestDb.ConnStr()
        Dim sFile As String = "nsccl.test9302.i1.zip"
        Dim sTarget As String = Path.Combine(Application.StartupPath, "SPAN", sFile)
        If File.Exists(sTarget) Then File.Delete(sTarget)
        Dim bZip() As Byte = LocalHttpServer.ZipOf("nsccl.test9302.i1.spn", "<spanFile/>")
        Using oHttp As New LocalHttpServer()
            oHttp.Files("/span/" & sFile) = bZip
            AutoDownloadTestDb.Exec(sConn, "DELETE FROM SpanDownloadURL WHERE Exch = 'SN'")
            AutoDownloadTestDb.Exec(sConn, "DELETE FROM SpanDownloadFiles WHERE Exch = 'SN'")
            AutoDownloadTestDb.Exec(sConn, "INSERT INTO SpanDownloadURL (Exch, Seg, URL, UsrName, Pwd) VALUES ('SN', 2, @url, '', '')", "@url", oHttp.BaseUrl & "span/")
            AutoDownloadTestDb.Exec(sConn, "INSERT INTO SpanDownloadFiles (Exch, Seg, SeqNo, FName) VALUES ('SN', 2, 1, @fname)", "@fname", sFile)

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
            ' Handed on to the server as StartupPath\SPAN\<file>, with the bytes the server sent.
            Assert.Equal(Application.StartupPath & "\SPAN\" & sFile, sDownloaded)
            Assert.Equal(bZip, File.ReadAllBytes(sTarget))
        End Using
    End Sub

    <Fact>
    Public Sub AutoDownloadndUpload_NoFilePending_TheNextTickFetchesTheFile()
        Dim sConn As String = AutoDownloadTestDb.ConnStr()
        Dim sFile As String = "nsccl.test9303.i1.zip"
        Dim bZip() As Byte = LocalHttpServer.ZipOf("nsccl.test9303.i1.spn", "<spanFile/>")
        Using oHttp As New LocalHttpServer()
            oHttp.Files("/span/" & sFile) = bZip
            AutoDownloadTestDb.Exec(sConn, "DELETE FROM SpanDownloadURL WHERE Exch = 'SN'")
            AutoDownloadTestDb.Exec(sConn, "DELETE FROM SpanDownloadFiles WHERE Exch = 'SN'")
            AutoDownloadTestDb.Exec(sConn, "INSERT INTO SpanDownloadURL (Exch, Seg, URL, UsrName, Pwd) VALUES ('SN', 2, @url, '', '')", "@url", oHttp.BaseUrl & "span/")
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
                ' The first check, as the form opens, finds no file pending; the next tick finds this one.
                oAuto.StartAutoProcess(oMdi)
                AutoDownloadTestDb.Exec(sConn, "INSERT INTO SpanDownloadFiles (Exch, Seg, SeqNo, FName) VALUES ('SN', 2, 1, @fname)", "@fname", sFile)
                oAuto.m_ofrmAutoPRocess.AutoDownloadndUpload(Nothing, Nothing)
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
            Assert.Equal(Application.StartupPath & "\SPAN\" & sFile, sDownloaded)
        End Using
    End Sub

End Class
