Imports System.Text
Imports System.Windows.Forms
Imports ClassLibrary

Public Class ClassLibraryTests

    Private Function TempFile(ByVal sExt As String) As String
        Return Path.Combine(Path.GetTempPath(), "cl_" & Guid.NewGuid.ToString("N") & sExt)
    End Function

    <Fact>
    Public Sub DateNumbersRoundTrip()
        Dim dt As New Date(2024, 3, 15, 14, 30, 45)
        Assert.Equal(86400L, mdlCommon.D2N(New Date(1980, 1, 2)))
        Assert.Equal(dt, mdlCommon.N2D(CUInt(mdlCommon.D2N(dt))))
        ' The server logs a D2N time through SecondsFrom1980ToDt, so both count in one unit.
        Assert.Equal(dt, mdlCommon.SecondsFrom1980ToDt(CInt(mdlCommon.D2N(dt))))
    End Sub

    <Fact>
    Public Sub ConversionsGiveZeroForEmptyOrBadValues()
        Assert.Equal(0, mdlCommon.Conv2Int(DBNull.Value))
        Assert.Equal(0, mdlCommon.Conv2Int("abc"))
        Assert.Equal(42, mdlCommon.Conv2Int("42"))
        Assert.Equal("", mdlCommon.Conv2Str(DBNull.Value))
        Assert.Equal(1.5F, mdlCommon.Conv2Sng("1.5"))
        Assert.Equal(0UI, mdlCommon.Conv2UInt(Nothing))
    End Sub

    <Fact>
    Public Sub UdlFileGivesSqlClientConnectionString()
        Dim sFile As String = TempFile(".udl")
        File.WriteAllText(sFile, "[oledb]" & vbCrLf & "; Everything after this line is an OLE DB initstring" & vbCrLf & _
            "Provider=SQLOLEDB.1;Password=secret;Persist Security Info=True;User ID=sa;Initial Catalog=xHawkEye;Data Source=127.0.0.1,14330" & vbCrLf, Encoding.Unicode)
        Try
            Dim oBuilder As New System.Data.SqlClient.SqlConnectionStringBuilder(New clsConnStr().GetConnectionString(sFile))
            Assert.Equal("127.0.0.1,14330", oBuilder.DataSource)
            Assert.Equal("xHawkEye", oBuilder.InitialCatalog)
            Assert.Equal("sa", oBuilder.UserID)
            Assert.Equal("secret", oBuilder.Password)
        Finally
            File.Delete(sFile)
        End Try
    End Sub

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub SettingsFileRoundTrip(ByVal bEncrypted As Boolean)
        Dim sFile As String = TempFile(".cfg")
        Try
            Dim sConnStr As String = "Data Source=127.0.0.1;Initial Catalog=xHawkEye;User ID=sa;Password=p=1"
            Dim oWrite As New clsPersistValues(sFile)
            oWrite.WriteValue("CONNSTR", sConnStr)
            oWrite.WriteValue("Port", 5000)
            oWrite.SaveToFile(bEncrypted)
            Assert.Equal(Not bEncrypted, File.ReadAllText(sFile).Contains("CONNSTR"))

            Dim oRead As New clsPersistValues(sFile)
            Assert.Equal(sConnStr, oRead.ReadValue("CONNSTR"))
            Assert.Equal("5000", oRead.ReadValue("Port"))
            Assert.Equal("", oRead.ReadValue("Missing"))
        Finally
            File.Delete(sFile)
        End Try
    End Sub

    <Fact>
    Public Sub ErrorLogWritesTodaysLog()
        Dim sMark As String = "ClassLibraryTests " & Guid.NewGuid.ToString("N")
        mdlCommon.ErrorLog(New InvalidOperationException(sMark))
        ' The code names the folder Logs and logs alike: it is found whatever its case.
        Dim sLogs As String = Directory.GetDirectories(Application.StartupPath).First(Function(d) String.Equals(Path.GetFileName(d), "Logs", StringComparison.OrdinalIgnoreCase))
        Dim sLog As String = Path.Combine(sLogs, "ErrLog" & Format(Now, "yyyyMMdd") & ".txt")
        Assert.Contains(sMark, File.ReadAllText(sLog))
    End Sub

    <Fact>
    Public Sub TableSentInPacketsComesBackWhole()
        Dim dt As New DataTable("Clients")
        dt.Columns.Add("ClientCode", GetType(String))
        dt.Columns.Add("Margin", GetType(Double))
        For i As Integer = 0 To 1999
            dt.Rows.Add(Guid.NewGuid.ToString, i * 1.5)
        Next
        Dim oSend As New clsSendRecvDT
        Dim aPackets() As mdlCommon.ByteData = oSend.dt2byteData(dt, True)
        Assert.True(aPackets.Length > 1)
        Assert.True(aPackets(aPackets.Length - 1).SendComp)

        Dim oRecv As New clsSendRecvDT
        For Each oPacket As mdlCommon.ByteData In aPackets
            oRecv.Add(oPacket)
        Next
        Dim dtBack As DataTable = oRecv.GetDT(True)
        Assert.Equal(2000, dtBack.Rows.Count)
        Assert.Equal(dt.Rows(1999)("ClientCode"), dtBack.Rows(1999)("ClientCode"))
    End Sub

End Class
