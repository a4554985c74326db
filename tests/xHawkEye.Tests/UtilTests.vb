''' <summary>
''' UTIL.mdlCommon.GenCSVFile as xHawkEyeServer frmExportReport.ExportData calls it: (table, file, True, False)
''' writes a header line of column names and one comma-separated line per row into a new file.
''' </summary>
Public Class UtilTests
    <Fact>
    Public Sub GenCSVFile_WritesHeaderAndRows()
        Dim sFile As String = Path.Combine(Path.GetTempPath(), "UtilTests_" & Guid.NewGuid.ToString("N") & ".csv")
        File.WriteAllText(sFile, "old content" & Environment.NewLine)
        Try
            Dim dt As New DataTable
            dt.Columns.Add("ClientCode", GetType(String))
            dt.Columns.Add("Name", GetType(String))
            dt.Columns.Add("LedBal", GetType(Double))
            dt.Rows.Add("A001", "Shah, R", 1500.5)
            dt.Rows.Add("A002", "Rao", DBNull.Value)

            Assert.True(UTIL.mdlCommon.GenCSVFile(dt, sFile, True, False))

            Dim aLines() As String = File.ReadAllLines(sFile)
            Assert.Equal(New String() {"ClientCode,Name,LedBal", "A001,""Shah, R"",1500.5", "A002,Rao,"}, aLines)
        Finally
            File.Delete(sFile)
        End Try
    End Sub
End Class
