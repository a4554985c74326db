' Tests of the server's import jobs (issue 17) through their own classes and forms, each on a small file of its own,
' against the SQL Server stand-in that ./test.sh starts (db/001_tables.sql, db/200_menus_imports.sql).
Imports ClassLibrary
Imports xHawkEyeServer
Imports xHawkEyeServer.mdlCommon

<Collection("Imports")>
Public Class ImportTests

    Private Shared Function Rows(ByVal sSql As String) As DataTable
        Return New clsADO().GetDataTable(sSql, DatabaseTests.ConnStr())
    End Function

    ''' <summary>
    ''' One trade line of each layout read by clsReadTrdFile (the trade import's reader) from a file of its own, staged and
    ''' moved into Trades by the type's upload procedure. {T} is today's trade time, {E} the expiry (25th of next month).
    ''' </summary>
    <Theory>
    <InlineData(0, "1001,11,RELIANCE,EQ,RELIANCE IND,0,1,1,12345,1,1,10,2500.50,1,IMPC01,PART1,,,,{T},{T},1000000001,0,{T},CTCL1",
                "IMPC01", 0, "RELIANCE", "B", 10, 25005.0, "", 0.0)>
    <InlineData(1, "2001,11,OPTIDX,NIFTY,{E},24000.00,CE,NIFTY OPT,1,RL,1,12345,1,2,50,120.25,1,IMPC02,PART1,OPEN,UNCOVER,{T},{T},2000000001,0,{T},CTCL2",
                "IMPC02", 2, "NIFTY", "S", 50, 6012.5, "CE", 24000.0)>
    <InlineData(2, "3001,11,FUTCUR,USDINR,{E},0,XX,USDINR FUT,1,RL,1,12345,1,1,1000,83.5,1,IMPC03,PART1,OPEN,UNCOVER,{T},{T},3000000001,0,{T},CTCL3",
                "IMPC03", 3, "USDINR", "B", 1000, 83500.0, "", 0.0)>
    Public Sub TradeFileLineBecomesATrade(ByVal iType As Integer, ByVal sLine As String, ByVal sClient As String, ByVal iSeg As Integer,
                                          ByVal sSymbol As String, ByVal sBuySell As String, ByVal iQty As Integer, ByVal dValue As Double,
                                          ByVal sOptType As String, ByVal dStrike As Double)
        ' What the server's start sets: the database of the program and of its SPAN library, the installation's client type.
        g_sConnStr = DatabaseTests.ConnStr()
        xSPAN.mdlCommon.g_sSpanConnStr = g_sConnStr
        If gblVar.ClientType Is Nothing Then gblVar.ClientType = "STD"
        Dim dtExpiry As Date = New Date(Today.Year, Today.Month, 25).AddMonths(1)
        Dim sFile As String = Path.Combine(Path.GetTempPath(), "trades_" & Guid.NewGuid.ToString("N") & ".txt")
        File.WriteAllText(sFile, sLine.Replace("{T}", Format(Now, "dd MMM yyyy") & " 10:15:20").Replace("{E}", dtExpiry.ToString("ddMMMyyyy").ToUpper) & vbCrLf)
        Dim bAutoSpan As Boolean = g_bisAutoSpanRunning
        Try
            Assert.True(New clsADO().ExecuteNonQuery("DELETE FROM Trades WHERE ClientCode = '" & sClient & "'", g_sConnStr))
            g_iNCLinesRead = 0 : g_iNDLinesRead = 0 : g_iCULinesRead = 0
            ' The F&O pass would start the console's SPAN process, which runs on its own once a day.
            g_bisAutoSpanRunning = True
            Dim oRead As New clsReadTrdFile("", 0)
            oRead.UploadType = CType(iType, eUploadType)
            oRead.FileName = sFile
            oRead.ReadTrdFile(Nothing)
        Finally
            g_bisAutoSpanRunning = bAutoSpan
            File.Delete(sFile)
        End Try

        Dim dt As DataTable = Rows("SELECT Seg, Symbol, BuySell, Qty, Rate, Value, OptionType, StrikePrice, Expiry, TradeDate FROM Trades WHERE ClientCode = '" & sClient & "'")
        Assert.Equal(1, dt.Rows.Count)
        Dim dr As DataRow = dt.Rows(0)
        Assert.Equal(iSeg, CInt(dr("Seg")))
        Assert.Equal(sSymbol, dr("Symbol").ToString)
        Assert.Equal(sBuySell, dr("BuySell").ToString)
        Assert.Equal(iQty, CInt(dr("Qty")))
        Assert.Equal(dValue, CDbl(dr("Value")), 2)
        Assert.Equal(sOptType, dr("OptionType").ToString)
        Assert.Equal(dStrike, CDbl(dr("StrikePrice")), 2)
        Assert.Equal(Today, CDate(dr("TradeDate")).Date)
        Assert.Equal(If(iSeg = 0, 0, CInt((dtExpiry - #1/1/1980#).TotalSeconds)), CInt(dr("Expiry")))
    End Sub
End Class
