' Tests of MasterUpdates: a scrip master file read into its staging table and carried into ScripMaster by its
' procedure, through the SQL Server stand-in that ./test.sh starts (db/050_scripmaster.sql).
Imports System.Windows.Forms
Imports ClassLibrary

<Collection("MasterUpdates")>
Public Class MasterUpdatesTests

    ' One line of the NSE cash security file: 54 "|"-separated fields, those the reader takes filled in.
    Private Shared Function NseCashLine(ByVal iToken As Integer, ByVal sSymbol As String, ByVal sBand As String, ByVal sEligible As String) As String
        Dim asField(53) As String
        For i As Integer = 0 To 53
            asField(i) = ""
        Next
        asField(0) = iToken.ToString
        asField(1) = sSymbol
        asField(2) = "EQ"
        asField(6) = sBand
        asField(8) = sEligible
        asField(18) = "0"
        asField(19) = "1"
        asField(20) = "5"
        asField(22) = "10"
        asField(53) = "INE000A0" & iToken.ToString
        Return String.Join("|", asField)
    End Function

    ''' <summary>Loads the file through the import dispatcher while the timer answers its message boxes; the file is deleted.</summary>
    Private Shared Function UploadNseCashFile(ByVal sConn As String, ByVal sFile As String, ByVal tmr As Timer) As Boolean
        tmr.Start()
        Try
            Dim oScrip As New MasterUpdates.clsScripMasterUpdate
            oScrip.ConnectionString = sConn
            Return MasterUpdates.mdlCommon.ProcessScripMasterUpdate(0, sFile, "")
        Finally
            tmr.Dispose()
            File.Delete(sFile)
        End Try
    End Function

    <Fact>
    Public Sub NseCashMasterFileIsStagedAndCarriedIntoScripMaster()
        Dim sConn As String = DatabaseTests.ConnStr()
        Dim oADO As New clsADO
        Assert.True(oADO.ExecuteNonQuery("DELETE FROM ScripMaster WHERE Exch = 'N' AND ExchType = 'C' AND ScripCode >= 990000", sConn))
        ' A scrip already in the master: the file renames it, and its rate is kept.
        Assert.True(oADO.ExecuteNonQuery("INSERT INTO ScripMaster (Exch, ExchType, ScripCode, Name, Series, MktLot, LastRate) VALUES ('N', 'C', 990001, 'OLDNAME', 'EQ', 1, 101.5)", sConn))
        Dim sFile As String = Path.Combine(Path.GetTempPath(), "security_" & Guid.NewGuid.ToString("N") & ".txt")
        File.WriteAllLines(sFile, New String() {"NEATCM|" & Format(Now, "ddMMyyyy"),
                                                 NseCashLine(990001, "NEWNAME", "90.10-110.20", "1"),
                                                 NseCashLine(990002, "SECOND", "-50", "0"),
                                                 NseCashLine(990003, "", "1-2", "1")})
        ' A message box (the readers' error path) would wait for a click: the timer closes it and the test fails.
        Dim sMsg As String = Nothing
        Dim tmr As New Timer With {.Interval = 500}
        AddHandler tmr.Tick, Sub()
                                 For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                                     If f.GetType.FullName.Contains("MessageBox") Then
                                         sMsg = String.Join(" ", f.Controls.Cast(Of Control).Select(Function(c) c.Text))
                                         f.Close()
                                     End If
                                 Next
                             End Sub
        Assert.True(UploadNseCashFile(sConn, sFile, tmr))
        Assert.Null(sMsg)

        ' The staging table holds the file's rows; the line without a symbol is left out.
        Dim dtTemp As DataTable = oADO.GetDataTable("SELECT scripcode FROM scripmastertempnc ORDER BY scripcode", sConn)
        Assert.Equal(2, dtTemp.Rows.Count)

        Dim dt As DataTable = oADO.GetDataTable("SELECT ScripCode, Name, AllowedInMaster, LowerCIR, UpperCIR, TickSize, LastRate, ISIN FROM ScripMaster " &
                                                "WHERE Exch = 'N' AND ExchType = 'C' AND ScripCode >= 990000 ORDER BY ScripCode", sConn)
        Assert.Equal(2, dt.Rows.Count)
        Assert.Equal("NEWNAME", dt.Rows(0)("Name").ToString)
        Assert.Equal("Y", dt.Rows(0)("AllowedInMaster").ToString)
        Assert.Equal(90.1, CDbl(dt.Rows(0)("LowerCIR")), 3)
        Assert.Equal(110.2, CDbl(dt.Rows(0)("UpperCIR")), 3)
        Assert.Equal(0.05, CDbl(dt.Rows(0)("TickSize")), 3)
        Assert.Equal(101.5, CDbl(dt.Rows(0)("LastRate")), 3)
        Assert.Equal("INE000A0990001", dt.Rows(0)("ISIN").ToString)
        Assert.Equal("SECOND", dt.Rows(1)("Name").ToString)
        Assert.Equal("N", dt.Rows(1)("AllowedInMaster").ToString)
        Assert.Equal(0.0, CDbl(dt.Rows(1)("LowerCIR")), 3)
        Assert.Equal(50.0, CDbl(dt.Rows(1)("UpperCIR")), 3)
    End Sub

    ''' <summary>An NSE cash line whose band is blank: the file still loads, the band as 0 to 0 (modal boxes answered No).</summary>
    <Fact>
    Public Sub NseCashLineWithoutBandStillLoads()
        Dim sConn As String = DatabaseTests.ConnStr()
        Dim oADO As New clsADO
        Assert.True(oADO.ExecuteNonQuery("DELETE FROM ScripMaster WHERE Exch = 'N' AND ExchType = 'C' AND ScripCode >= 990000", sConn))
        Dim sFile As String = Path.Combine(Path.GetTempPath(), "security_" & Guid.NewGuid.ToString("N") & ".txt")
        File.WriteAllLines(sFile, New String() {"NEATCM|" & Format(Now, "ddMMyyyy"), NseCashLine(990011, "NOBAND", "", "1")})
        ' Segment 1 with a file type it does not list loads nothing and says so.
        Assert.False(MasterUpdates.mdlCommon.ProcessScripMasterUpdate(1, sFile, "NSE CASH MASTER"))
        Dim tmr As New Timer With {.Interval = 200}
        AddHandler tmr.Tick, AddressOf ServerStartTests.AnswerModalBoxes
        Assert.True(UploadNseCashFile(sConn, sFile, tmr))
        Dim dt As DataTable = oADO.GetDataTable("SELECT Name, LowerCIR, UpperCIR FROM ScripMaster WHERE Exch = 'N' AND ExchType = 'C' AND ScripCode = 990011", sConn)
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal("NOBAND", dt.Rows(0)("Name").ToString)
        Assert.Equal(0.0, CDbl(dt.Rows(0)("LowerCIR")), 3)
        Assert.Equal(0.0, CDbl(dt.Rows(0)("UpperCIR")), 3)
    End Sub

    ''' <summary>
    ''' A file of its own through MasterUpdates' two file readers (clsUploadFile, clsUploadFileNew) and xAutoProcess' (clsUploadFile)
    ''' into a table with text, date and number columns: each reader gives every line, the last one with no line break after it,
    ''' with its text and dates (modal boxes answered No).
    ''' </summary>
    <Fact>
    Public Sub UploadReadersKeepTextAndDates()
        Dim sConn As String = DatabaseTests.ConnStr()
        DatabaseTests.Exec("IF OBJECT_ID('dbo.MasterUploadTest') IS NOT NULL DROP TABLE dbo.MasterUploadTest",
                           "CREATE TABLE dbo.MasterUploadTest (Code varchar(10) NULL, Series char(2) NULL, Name nvarchar(20) NULL, ListDt date NULL, Qty numeric(18, 2) NULL)")
        Dim sFile As String = Path.Combine(Path.GetTempPath(), "upload_" & Guid.NewGuid.ToString("N") & ".txt")
        Dim tmr As New Timer With {.Interval = 200}
        AddHandler tmr.Tick, AddressOf ServerStartTests.AnswerModalBoxes
        tmr.Start()
        Try
            File.WriteAllText(sFile, "A1,EQ,Alpha,2024-01-15,10" & vbCrLf & "B2,BE,Beta,2024-02-20,20")
            For Each dt As DataTable In {New MasterUpdates.clsUploadFile("Code, Series, Name, ListDt, Qty", "MasterUploadTest", "Test", sFile, sConn).FileToDT(),
                                         New xAutoProcess.clsUploadFile("Code, Series, Name, ListDt, Qty", "MasterUploadTest", "Test", sFile, sConn).FileToDT()}
                Assert.NotNull(dt)
                Assert.Equal(2, dt.Rows.Count)
                Assert.Equal("EQ", dt.Rows(0)("Series").ToString)
                Assert.Equal("Beta", dt.Rows(1)("Name").ToString)
                Assert.Equal(#2/20/2024#, CDate(dt.Rows(1)("ListDt")))
            Next
            ' A header line and a footer line to skip, the file ending with a line break.
            File.WriteAllText(sFile, "HDR,2" & vbLf & "A1,EQ,Alpha,2024-01-15,10" & vbLf & "B2,BE,Beta,2024-02-20,20" & vbLf & "TRL,2" & vbLf)
            Dim dtNew As DataTable = New MasterUpdates.clsUploadFileNew("Code, Series, Name, ListDt, Qty", "MasterUploadTest", "Test", sFile, sConn, ",", "10", 1, 1).FileToDT()
            Assert.NotNull(dtNew)
            Assert.Equal(2, dtNew.Rows.Count)
            Assert.Equal("Beta", dtNew.Rows(1)("Name").ToString)
            Assert.Equal(#2/20/2024#, CDate(dtNew.Rows(1)("ListDt")))
        Finally
            tmr.Dispose()
            File.Delete(sFile)
        End Try
    End Sub
End Class
