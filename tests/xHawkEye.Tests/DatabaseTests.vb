Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports ClassLibrary

''' <summary>
''' The database jobs through ClassLibrary.clsADO against the SQL Server stand-in (stubs/SqlServer), which test.sh
''' starts on the port that db/xHawkEye.udl names.
''' </summary>
Public Class DatabaseTests

    Friend Shared Function ConnStr() As String
        Dim sDir As String = Path.GetDirectoryName(GetType(DatabaseTests).Assembly.Location)
        While sDir IsNot Nothing AndAlso Not File.Exists(Path.Combine(sDir, "db", "xHawkEye.udl"))
            sDir = Path.GetDirectoryName(sDir)
        End While
        Return New clsConnStr().GetConnectionString(Path.Combine(sDir, "db", "xHawkEye.udl"))
    End Function

    ''' <summary>Runs each statement against the stand-in; one that fails fails the test and names itself.</summary>
    Friend Shared Sub Exec(ByVal ParamArray aSql() As String)
        Dim oADO As New clsADO
        For Each sSql As String In aSql
            Assert.True(oADO.ExecuteNonQuery(sSql, ConnStr()), sSql)
        Next
    End Sub

    <Fact>
    Public Sub BulkCopyRowsReadBackByGetDataTable()
        Dim oADO As New clsADO
        Dim sConn As String = ConnStr()
        Assert.True(oADO.ExecuteNonQuery("DELETE FROM ServerMenus WHERE MenuID >= 9000", sConn))
        Dim dt As New DataTable
        dt.Columns.Add("MenuID", GetType(Integer))
        dt.Columns.Add("Caption", GetType(String))
        dt.Columns.Add("Name", GetType(String))
        dt.Columns.Add("Seg", GetType(Integer))
        dt.Columns.Add("Type", GetType(Integer))
        dt.Rows.Add(9001, "Trades NSE", "mnuTrans_Trades", 2, 1)
        dt.Rows.Add(9002, "Trades MCX", "mnuTrans_TradesMCX", 4, 1)
        Assert.True(oADO.BulkCopy(dt, "ServerMenus", sConn, 300, 500))
        Dim dtBack As DataTable = oADO.GetDataTable("SELECT MenuID, Caption, Seg FROM ServerMenus WITH (NOLOCK) WHERE MenuID >= 9000 ORDER BY MenuID", sConn)
        Assert.Equal(2, dtBack.Rows.Count)
        Assert.Equal(9002, CInt(dtBack.Rows(1)("MenuID")))
        Assert.Equal("Trades MCX", dtBack.Rows(1)("Caption").ToString)
        Assert.Equal(4, CInt(dtBack.Rows(1)("Seg")))
    End Sub

    <Fact>
    Public Sub OutputParameterReachesTheCaller()
        Dim oADO As New clsADO
        Dim sConn As String = ConnStr()
        oADO.ExecuteNonQuery("IF OBJECT_ID('Proc_Test_Double') IS NOT NULL DROP PROCEDURE Proc_Test_Double", sConn)
        Assert.True(oADO.ExecuteNonQuery("CREATE PROCEDURE Proc_Test_Double @Value int, @Result int OUTPUT, @Msg varchar(50) OUTPUT AS " & _
                                         "BEGIN SET @Result = @Value * 2 IF @Result > 10 SET @Msg = 'big' ELSE SET @Msg = 'small' END", sConn))
        oADO.BuildNewSQLCommand("Proc_Test_Double")
        oADO.AddParameterToSQLCommand(SqlDbType.Int, "@Value", 21, ParameterDirection.Input)
        oADO.AddParameterToSQLCommand(SqlDbType.Int, "@Result", 0, ParameterDirection.Output)
        oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Msg", "", ParameterDirection.Output)
        Assert.True(oADO.ExecuteStoredProcedure(sConn))
        Assert.Equal(42, CInt(oADO.SQLCommand.Parameters("@Result").Value))
        Assert.Equal("big", oADO.SQLCommand.Parameters("@Msg").Value.ToString)
    End Sub

    <Fact>
    Public Sub UndefinedProcedureGivesError2812()
        Dim oADO As New clsADO
        Dim iBefore As Integer = ErrLogText().Length
        oADO.BuildNewSQLCommand("Proc_NotInDb")
        Assert.False(oADO.ExecuteStoredProcedure(ConnStr()))
        Dim sNew As String = ErrLogText().Substring(iBefore)
        Assert.Contains("Could not find stored procedure 'Proc_NotInDb'", sNew)
        Assert.Contains("Error Number:2812", sNew)
    End Sub

    ' The code names the folder Logs and logs alike: it is found whatever its case.
    Friend Shared Function ErrLogText() As String
        Dim sLogs As String = Directory.GetDirectories(Application.StartupPath).FirstOrDefault(Function(d) String.Equals(Path.GetFileName(d), "Logs", StringComparison.OrdinalIgnoreCase))
        Dim sLog As String = If(sLogs Is Nothing, "", Path.Combine(sLogs, "ErrLog" & Format(Now, "yyyyMMdd") & ".txt"))
        Return If(File.Exists(sLog), File.ReadAllText(sLog), "")
    End Function
End Class
