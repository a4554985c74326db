' Stands in for SQL Server (not available on Linux): a small TDS server for the framework's SqlClient that keeps the
' data in SQLite and loads the product's schema and procedures from db/*.sql at start.
' Start: dotnet run --project stubs/SqlServer -- --port 14330 --db db [--file data.sqlite]   (default: in memory)
'
' Wire: pre-login (no encryption), LOGIN7 (any login), SQL batches, RPC (procedures, sp_executesql, DeriveParameters'
' sp_procedure_params_*), output parameters and return status, errors with SQL Server's numbers (2812, 208, 207, 2627,
' 515, 2714, 201, 8144, 8145, 137, 50000 for RAISERROR), SqlBulkCopy (its FMTONLY metadata query and the bulk load),
' SqlTransaction (begin/commit/rollback as a SQLite savepoint per session).
' T-SQL handled (write db/*.sql in this subset): GO batches; [names], dbo./db..; WITH (NOLOCK) and (NOLOCK); TOP n;
' N'..'; + joining strings next to a literal or string variable; CREATE TABLE (SQL Server types kept for the wire,
' IDENTITY, char columns case-insensitive), CREATE INDEX, ALTER TABLE ADD/DROP COLUMN, CREATE VIEW, DROP; #tables and
' DECLARE @t TABLE (per session); SELECT/INSERT/UPDATE/DELETE incl. INSERT ... EXEC, SELECT ... INTO,
' UPDATE/DELETE ... FROM ... JOIN, WITH cte; TRUNCATE TABLE; CREATE PROCEDURE (parameters with types, defaults,
' OUTPUT) and scalar CREATE FUNCTION, run by an interpreter: DECLARE, SET, SELECT @v = ..., IF/ELSE, WHILE/BREAK/
' CONTINUE, BEGIN...END, BEGIN TRY/CATCH, RETURN, EXEC [@r =] proc (or a batch opening with its name), EXEC (@sql), sp_executesql, RAISERROR,
' BEGIN TRAN/COMMIT/ROLLBACK, SET NOCOUNT; OBJECT_ID, sysobjects/syscolumns/systypes, sys.objects/tables/procedures/parameters (also as db.sys.X),
' INFORMATION_SCHEMA.TABLES/COLUMNS/ROUTINES; GETDATE, ISNULL, CONVERT/CAST (styles 101-121), LEN, LEFT, RIGHT,
' SUBSTRING, CHARINDEX, REPLICATE, SPACE, ISNUMERIC, PARSENAME, DATEADD, DATEDIFF, DATEPART, DATENAME, YEAR/MONTH/DAY, NEWID,
' SCOPE_IDENTITY/@@IDENTITY, @@ROWCOUNT, @@TRANCOUNT, ERROR_MESSAGE/ERROR_NUMBER, and SQLite's own functions.
Module Program
    Function Main(ByVal args As String()) As Integer
        Dim iPort = 14330
        Dim sDb = "db"
        Dim sFile = ""
        For i = 0 To args.Length - 2
            Select Case args(i)
                Case "--port" : iPort = CInt(args(i + 1))
                Case "--db" : sDb = args(i + 1)
                Case "--file" : sFile = args(i + 1)
            End Select
        Next
        Dim oEngine As New Engine(sFile)
        oEngine.LoadScripts(sDb)
        Dim oServer As New TdsServer(oEngine)
        oServer.Listen(iPort)
        Return 0
    End Function
End Module
