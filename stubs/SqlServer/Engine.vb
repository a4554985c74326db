' Stands in for SQL Server: runs the requests of a session on SQLite. T-SQL is translated to SQLite in the plainest
' way (names, hints, TOP, functions); procedures from db/*.sql are kept as parsed statements and interpreted.
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.Data.Sqlite

Public Class VarSlot
    Public Decl As String
    Public Value As Object = DBNull.Value
End Class

Public Class ProcParam
    Public Name As String
    Public Decl As String
    Public IsOutput As Boolean
    Public DefaultToks As List(Of Tok)
End Class

Public Class ProcDef
    Public Name As String
    Public Params As New List(Of ProcParam)
    Public Body As List(Of Stmt)
    Public ReturnsDecl As String     ' scalar functions: the RETURNS type
End Class

Public Class Ctx
    Public Vars As New Dictionary(Of String, VarSlot)(StringComparer.OrdinalIgnoreCase)
    Public W As TdsWriter
    Public S As Session
    Public InProc As Boolean
    Public ProcName As String = ""
    Public NoCount As Boolean
    Public RowCount As Long
    Public ReturnValue As Integer
    Public ReturnObject As Object
    Public ErrNumber As Integer
    Public ErrMessage As String = ""
    Public Level As Integer
    Public TempTables As New List(Of String)   ' #tables made at this level of a procedure
End Class

Public Class ReturnSignal : Inherits Exception : End Class
Public Class BreakSignal : Inherits Exception : End Class
Public Class ContinueSignal : Inherits Exception : End Class

Public Class RpcParam
    Public Name As String
    Public Value As Object
    Public IsOutput As Boolean
    Public Type As InType
    Public Target As String    ' variable receiving an output value (EXEC in T-SQL)
End Class

Partial Public Class Engine
    Public ReadOnly Conn As SqliteConnection
    Private ReadOnly m_dProcs As New Dictionary(Of String, ProcDef)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly m_dFuncs As New Dictionary(Of String, ProcDef)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly m_dDecl As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)
    Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Private Const NowSql As String = "strftime('%Y-%m-%d %H:%M:%f','now','localtime')"

    Public Sub New(ByVal sFile As String)
        Conn = New SqliteConnection("Data Source=" & If(sFile = "", ":memory:", sFile))
        Conn.Open()
        RegisterFunctions()
        For Each s In {"CREATE TABLE IF NOT EXISTS sys_procs_ (id INTEGER PRIMARY KEY, name TEXT COLLATE NOCASE)",
                       "CREATE TABLE IF NOT EXISTS sys_proc_params_ (proc_id INTEGER, name TEXT COLLATE NOCASE, type TEXT, is_output INTEGER, ordinal INTEGER)",
                       "CREATE VIEW IF NOT EXISTS sysobjects AS SELECT rowid AS id, name COLLATE NOCASE AS name, CASE type WHEN 'table' THEN 'U' WHEN 'view' THEN 'V' ELSE 'X' END AS xtype, CASE type WHEN 'table' THEN 'U' WHEN 'view' THEN 'V' ELSE 'X' END AS type FROM sqlite_master WHERE type IN ('table','view') UNION ALL SELECT 1000000 + id, name, 'P', 'P' FROM sys_procs_",
                       "CREATE VIEW IF NOT EXISTS syscolumns AS SELECT m.rowid AS id, p.name COLLATE NOCASE AS name, p.cid + 1 AS colid, lower(trim(CASE WHEN instr(p.type, '(') > 0 THEN substr(p.type, 1, instr(p.type, '(') - 1) ELSE p.type END)) AS xtype, lower(trim(CASE WHEN instr(p.type, '(') > 0 THEN substr(p.type, 1, instr(p.type, '(') - 1) ELSE p.type END)) AS xusertype, CASE WHEN lower(p.type) LIKE '%(max)%' THEN -1 WHEN instr(p.type, '(') > 0 THEN CAST(substr(p.type, instr(p.type, '(') + 1) AS INTEGER) WHEN lower(p.type) IN ('tinyint', 'bit') THEN 1 WHEN lower(p.type) = 'smallint' THEN 2 WHEN lower(p.type) = 'int' THEN 4 ELSE 8 END AS length FROM sqlite_master m, pragma_table_info(m.name) p WHERE m.type = 'table'",
                       "CREATE VIEW IF NOT EXISTS systypes AS SELECT DISTINCT xtype AS name, xtype, xtype AS xusertype FROM syscolumns",
                       "CREATE VIEW IF NOT EXISTS sys_objects AS SELECT id AS object_id, name, xtype AS type, CASE xtype WHEN 'U' THEN 'USER_TABLE' WHEN 'V' THEN 'VIEW' ELSE 'SQL_STORED_PROCEDURE' END AS type_desc FROM sysobjects",
                       "CREATE VIEW IF NOT EXISTS sys_tables AS SELECT object_id, name FROM sys_objects WHERE type = 'U'",
                       "CREATE VIEW IF NOT EXISTS sys_procedures AS SELECT object_id, name FROM sys_objects WHERE type = 'P'",
                       "CREATE VIEW IF NOT EXISTS sys_parameters AS SELECT 1000000 + proc_id AS object_id, name, ordinal AS parameter_id, is_output FROM sys_proc_params_",
                       "CREATE VIEW IF NOT EXISTS information_schema_tables AS SELECT 'xHawkEye' AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, name COLLATE NOCASE AS TABLE_NAME, CASE type WHEN 'view' THEN 'VIEW' ELSE 'BASE TABLE' END AS TABLE_TYPE FROM sqlite_master WHERE type IN ('table','view')",
                       "CREATE VIEW IF NOT EXISTS information_schema_columns AS SELECT 'xHawkEye' AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, m.name COLLATE NOCASE AS TABLE_NAME, p.name COLLATE NOCASE AS COLUMN_NAME, p.cid + 1 AS ORDINAL_POSITION, p.type AS DATA_TYPE FROM sqlite_master m, pragma_table_info(m.name) p WHERE m.type = 'table'",
                       "CREATE VIEW IF NOT EXISTS information_schema_routines AS SELECT name AS ROUTINE_NAME, 'PROCEDURE' AS ROUTINE_TYPE FROM sys_procs_"}
            NonQuery(s, Nothing)
        Next
    End Sub

#Region "Requests"
    Public Sub Request(ByVal iType As Integer, ByVal msg As Byte(), ByVal s As Session, ByVal w As TdsWriter)
        Dim r As New TdsReader(msg)
        If iType = 1 OrElse iType = 3 OrElse iType = &HE Then
            ' ALL_HEADERS
            Dim iLen = r.I32()
            r.Pos = iLen
        End If
        Select Case iType
            Case 1 : SqlBatch(Encoding.Unicode.GetString(msg, r.Pos, msg.Length - r.Pos), s, w)
            Case 3 : Rpc(r, s, w)
            Case 7 : BulkLoad(r, s, w)
            Case &HE : TranRequest(r, s, w)
            Case Else
                w.ErrorToken(8009, 1, 16, "Request type " & iType & " is not handled by the stand-in.", "", 1)
                w.Done(&HFD, TdsWriter.DONE_ERROR, 0, 0)
        End Select
    End Sub

    Private Shared Sub WriteError(ByVal w As TdsWriter, ByVal e As TsqlError)
        w.ErrorToken(e.Number, e.State, e.ErrClass, e.Message, e.ProcName, 1)
    End Sub

    Public Sub EndSession(ByVal s As Session)
        If s.TranCount > 0 Then
            Try
                Tran("ROLLBACK", New Ctx With {.S = s, .W = New TdsWriter})
            Catch
            End Try
        End If
        DropTemp(s, s.TempTables.ToList())
    End Sub

    ' Drops #tables (at the session's end, or at the end of the procedure that made them).
    Private Sub DropTemp(ByVal s As Session, ByVal names As List(Of String))
        For Each n In names
            Try
                NonQuery("DROP TABLE IF EXISTS """ & n & """", Nothing)
            Catch
            End Try
            s.TempTables.Remove(n)
        Next
    End Sub

    Private Sub SqlBatch(ByVal sText As String, ByVal s As Session, ByVal w As TdsWriter)
        Dim iStatus = 0
        Try
            Dim m = Regex.Match(sText, "SET\s+FMTONLY\s+ON\s+select\s+\*\s+from\s+(.+?)\s+SET\s+FMTONLY\s+OFF", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If m.Success Then
                BulkMetadata(TempName(BareName(m.Groups(1).Value), New Ctx With {.S = s}), s, w)
            Else
                m = Regex.Match(sText, "^\s*insert\s+bulk\s+(.+?)\s*\(", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                If m.Success Then
                    s.BulkTable = TempName(BareName(m.Groups(1).Value), New Ctx With {.S = s})
                Else
                    Dim c As New Ctx With {.W = w, .S = s, .NoCount = s.NoCount}
                    ExecBatch(sText, c)
                    s.NoCount = c.NoCount
                End If
            End If
        Catch e As TsqlError
            WriteError(w, e) : iStatus = TdsWriter.DONE_ERROR
        End Try
        w.Done(&HFD, iStatus Or If(s.TranCount > 0, TdsWriter.DONE_INXACT, 0), 0, 0)
    End Sub

    Public Sub ExecBatch(ByVal sText As String, ByVal c As Ctx)
        Dim toks = Tokenize(sText)
        ' A batch that begins with a procedure's name runs the procedure, as SQL Server does.
        If toks.Count > 0 AndAlso toks(0).Kind = "w"c AndAlso Not StartWords.Contains(toks(0).Up) AndAlso toks(0).Up <> "WITH" Then toks.Insert(0, New Tok("w"c, "EXEC"))
        Dim l = New TSql.Parser(toks).ParseAll()
        For Each st In l
            ExecStmt(st, c)
        Next
    End Sub

    Private Sub Rpc(ByVal r As TdsReader, ByVal s As Session, ByVal w As TdsWriter)
        Do
            Dim sName As String
            Dim iNameLen = r.U16()
            If iNameLen = &HFFFF Then
                Dim iId = r.U16()
                sName = If(iId = 10, "sp_executesql", "proc#" & iId)
            Else
                sName = r.Uni(iNameLen)
            End If
            r.U16()   ' option flags
            Dim ps As New List(Of RpcParam)
            While Not r.AtEnd AndAlso r.Buf(r.Pos) <> &H80 AndAlso r.Buf(r.Pos) <> &HFF AndAlso r.Buf(r.Pos) <> &HFE
                Dim p As New RpcParam With {.Name = r.BVarchar()}
                p.IsOutput = (r.B() And 1) = 1
                p.Type = r.ReadTypeInfo(False)
                p.Value = r.ReadValue(p.Type, False)
                ps.Add(p)
            End While
            Dim bMore = Not r.AtEnd
            Dim iStatus = If(bMore, TdsWriter.DONE_MORE, 0)
            Dim c As New Ctx With {.W = w, .S = s, .InProc = True, .NoCount = s.NoCount}
            Try
                Dim iRet As Integer
                Dim dOut As Dictionary(Of String, Object)
                If BareName(sName).Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
                    dOut = ExecuteSql(ps, c)
                    iRet = 0
                Else
                    dOut = CallProc(sName, ps, c, iRet)
                End If
                w.ReturnStatus(iRet)
                For k = 0 To ps.Count - 1
                    If ps(k).IsOutput Then
                        Dim v As Object = Nothing
                        If dOut IsNot Nothing AndAlso ps(k).Name <> "" AndAlso dOut.ContainsKey(ps(k).Name) Then v = dOut(ps(k).Name)
                        w.ReturnValue(k, ps(k).Name, ps(k).Type.ToCol(), v)
                    End If
                Next
            Catch e As TsqlError
                WriteError(w, e) : iStatus = iStatus Or TdsWriter.DONE_ERROR
            End Try
            w.Done(&HFE, iStatus Or If(s.TranCount > 0, TdsWriter.DONE_INXACT, 0), &HE0, 0)
            If Not bMore Then Exit Do
            r.B()
        Loop
    End Sub

    ' sp_executesql @stmt, @params, @p1 = ... : the text runs with the parameters as variables.
    Private Function ExecuteSql(ByVal ps As List(Of RpcParam), ByVal c As Ctx) As Dictionary(Of String, Object)
        If ps.Count = 0 Then Return Nothing
        Dim sStmt = Conv.ToStr(ps(0).Value)
        If ps.Count > 1 AndAlso ps(1).Value IsNot Nothing Then
            For Each d In SplitCommas(Tokenize(Conv.ToStr(ps(1).Value)))
                If d.Count = 0 OrElse d(0).Kind <> "v"c Then Continue For
                Dim sDecl = Text(d.Skip(1).TakeWhile(Function(x) x.Up <> "OUTPUT" AndAlso x.Up <> "OUT" AndAlso Not x.IsP("=")))
                c.Vars(d(0).Text) = New VarSlot With {.Decl = sDecl}
            Next
        End If
        Dim iPos = 0
        For k = 2 To ps.Count - 1
            Dim sName = ps(k).Name
            If sName = "" Then
                sName = c.Vars.Keys.ElementAtOrDefault(iPos)
                iPos += 1
                ps(k).Name = sName
            End If
            If sName Is Nothing Then Continue For
            If Not c.Vars.ContainsKey(sName) Then c.Vars(sName) = New VarSlot
            SetVar(c, sName, Conv.ToSqlite(ps(k).Value))
        Next
        ExecBatch(sStmt, c)
        Dim dOut As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        For Each kv In c.Vars
            dOut(kv.Key) = kv.Value.Value
        Next
        Return dOut
    End Function

    ' Runs a procedure of db/ (or a system one the client library calls); returns its output values by name.
    Public Function CallProc(ByVal sFullName As String, ByVal ps As List(Of RpcParam), ByVal caller As Ctx, ByRef iRet As Integer) As Dictionary(Of String, Object)
        Dim sName = BareName(sFullName)
        If sName.StartsWith("sp_procedure_params", StringComparison.OrdinalIgnoreCase) Then
            ProcedureParams(ps, caller)
            iRet = 0
            Return Nothing
        End If
        Dim p As ProcDef = Nothing
        If Not m_dProcs.TryGetValue(sName, p) Then Throw New TsqlError(2812, "Could not find stored procedure '" & sName & "'.", 16, 62)
        If caller.Level > 32 Then Throw New TsqlError(217, "Maximum stored procedure, function, trigger, or view nesting level exceeded (limit 32).")
        Dim c As New Ctx With {.W = caller.W, .S = caller.S, .InProc = True, .ProcName = p.Name, .NoCount = caller.NoCount, .Level = caller.Level + 1}
        Dim iPos = 0
        Dim bNamed = False
        For Each a In ps
            Dim pp As ProcParam = Nothing
            If a.Name <> "" Then
                bNamed = True
                pp = p.Params.FirstOrDefault(Function(x) x.Name.Equals(a.Name.TrimEnd(), StringComparison.OrdinalIgnoreCase))
                If pp Is Nothing Then Throw New TsqlError(8145, a.Name & " is not a parameter for procedure " & p.Name & ".", 16, 2)
            Else
                If iPos >= p.Params.Count Then Throw New TsqlError(8144, "Procedure or function " & p.Name & " has too many arguments specified.", 16, 2)
                pp = p.Params(iPos)
                iPos += 1
                a.Name = pp.Name
            End If
            c.Vars(pp.Name) = New VarSlot With {.Decl = pp.Decl}
            SetVar(c, pp.Name, Conv.ToSqlite(a.Value))
        Next
        For Each pp In p.Params
            If c.Vars.ContainsKey(pp.Name) Then Continue For
            If pp.DefaultToks Is Nothing Then
                Throw New TsqlError(201, "Procedure or function '" & p.Name & "' expects parameter '" & pp.Name & "', which was not supplied.", 16, 4)
            End If
            c.Vars(pp.Name) = New VarSlot With {.Decl = pp.Decl}
            SetVar(c, pp.Name, Eval(pp.DefaultToks, c))
        Next
        Try
            For Each st In p.Body
                ExecStmt(st, c)
            Next
        Catch ex As ReturnSignal
        Catch e As TsqlError
            If e.ProcName = "" Then e.ProcName = p.Name
            Throw
        Finally
            DropTemp(c.S, c.TempTables)
        End Try
        iRet = c.ReturnValue
        Dim dOut As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        For Each pp In p.Params
            If pp.IsOutput Then dOut(pp.Name) = c.Vars(pp.Name).Value
        Next
        Return dOut
    End Function

    ' What SqlCommandBuilder.DeriveParameters reads: one row per parameter, the return value first.
    Private Sub ProcedureParams(ByVal ps As List(Of RpcParam), ByVal c As Ctx)
        Dim sProc = ""
        For Each a In ps
            If a.Name.Equals("@procedure_name", StringComparison.OrdinalIgnoreCase) Then sProc = BareName(Conv.ToStr(a.Value))
        Next
        Dim p As ProcDef = Nothing
        If Not m_dProcs.TryGetValue(sProc, p) Then Throw New TsqlError(2812, "Could not find stored procedure '" & sProc & "'.", 16, 62)
        Dim rs As New ResultSet
        For Each n In {"PARAMETER_NAME", "PARAMETER_TYPE", "DATA_TYPE", "MANAGED_DATA_TYPE", "CHARACTER_MAXIMUM_LENGTH", "NUMERIC_PRECISION", "NUMERIC_SCALE",
                       "TYPE_CATALOG_NAME", "TYPE_SCHEMA_NAME", "TYPE_NAME", "XML_CATALOGNAME", "XML_SCHEMANAME", "XML_SCHEMACOLLECTIONNAME", "SS_DATETIME_PRECISION", "ORDINAL_POSITION"}
            Dim sType = If(n.StartsWith("TYPE_") OrElse n.StartsWith("XML") OrElse n = "PARAMETER_NAME", "nvarchar", If(n = "CHARACTER_MAXIMUM_LENGTH" OrElse n = "ORDINAL_POSITION", "int", "smallint"))
            rs.Cols.Add(New ColInfo With {.Name = n, .SqlType = sType, .MaxLen = 128})
        Next
        rs.Rows.Add(New Object() {"@RETURN_VALUE", 4, 4, 8, Nothing, 10, 0, Nothing, Nothing, "int", Nothing, Nothing, Nothing, Nothing, 0})
        Dim k = 1
        For Each pp In p.Params
            Dim ci = If(ColInfo.FromDecl("", pp.Decl), New ColInfo)
            Dim iManaged = ManagedType(pp.Decl)
            rs.Rows.Add(New Object() {pp.Name, If(pp.IsOutput, 3, 1), iManaged, iManaged, If(ci.SqlType = "nvarchar" OrElse ci.SqlType = "varbinary", CObj(ci.MaxLen), Nothing),
                        If(ci.SqlType = "decimal", CObj(ci.Precision), Nothing), If(ci.SqlType = "decimal", CObj(ci.Scale), Nothing), Nothing, Nothing,
                        Regex.Replace(pp.Decl.ToLowerInvariant(), "\(.*", "").Trim(), Nothing, Nothing, Nothing, Nothing, k})
            k += 1
        Next
        WriteResult(rs, c, &HC1)
    End Sub

    ' SqlDbType numbers of the declared types.
    Private Shared Function ManagedType(ByVal sDecl As String) As Integer
        Select Case Regex.Replace(sDecl.ToLowerInvariant(), "\(.*", "").Trim()
            Case "bigint" : Return 0
            Case "binary" : Return 1
            Case "bit" : Return 2
            Case "char" : Return 3
            Case "datetime" : Return 4
            Case "decimal", "numeric" : Return 5
            Case "float" : Return 6
            Case "image" : Return 7
            Case "int" : Return 8
            Case "money" : Return 9
            Case "nchar" : Return 10
            Case "ntext" : Return 11
            Case "nvarchar" : Return 12
            Case "real" : Return 13
            Case "uniqueidentifier" : Return 14
            Case "smalldatetime" : Return 15
            Case "smallint" : Return 16
            Case "smallmoney" : Return 17
            Case "text" : Return 18
            Case "tinyint" : Return 20
            Case "varbinary" : Return 21
            Case "date" : Return 31
            Case Else : Return 22   ' varchar
        End Select
    End Function

    ' SqlBulkCopy asks first: select @@trancount; SET FMTONLY ON select * from T SET FMTONLY OFF; exec ..sp_tablecollations_100 N'T'
    Private Sub BulkMetadata(ByVal sTable As String, ByVal s As Session, ByVal w As TdsWriter)
        Dim cols = TableCols(sTable)
        If cols.Count = 0 Then Throw New TsqlError(208, "Invalid object name '" & sTable & "'.", 16, 1)
        Dim c As New Ctx With {.W = w, .S = s}
        Dim rs As New ResultSet
        rs.Cols.Add(New ColInfo With {.Name = "", .SqlType = "int"})
        rs.Rows.Add(New Object() {CLng(s.TranCount)})
        WriteResult(rs, c, &HC1)
        w.ColMetadata(cols)
        w.Done(&HFD, TdsWriter.DONE_MORE, &HC1, 0)
        rs = New ResultSet
        rs.Cols.Add(New ColInfo With {.Name = "colid", .SqlType = "int"})
        rs.Cols.Add(New ColInfo With {.Name = "name", .SqlType = "nvarchar", .MaxLen = 128})
        rs.Cols.Add(New ColInfo With {.Name = "tds_collation", .SqlType = "varbinary", .MaxLen = 5})
        rs.Cols.Add(New ColInfo With {.Name = "collation_name", .SqlType = "nvarchar", .MaxLen = 128})
        For k = 0 To cols.Count - 1
            Dim bChar = cols(k).SqlType = "nvarchar"
            rs.Rows.Add(New Object() {CLng(k + 1), cols(k).Name, If(bChar, TdsWriter.Collation, Nothing), If(bChar, "SQL_Latin1_General_CP1_CI_AS", Nothing)})
        Next
        WriteResult(rs, c, &HC1)
    End Sub

    ' The table's columns with their declared types (sizes kept), as the wire describes them.
    Private Function TableCols(ByVal sTable As String) As List(Of ColInfo)
        Dim l As New List(Of ColInfo)
        Using cmd = Conn.CreateCommand()
            cmd.CommandText = "SELECT name, type FROM pragma_table_info(@t)"
            cmd.Parameters.AddWithValue("@t", sTable)
            Using rd = cmd.ExecuteReader()
                While rd.Read()
                    Dim ci = ColInfo.FromDecl(rd.GetString(0), rd.GetString(1))
                    If ci Is Nothing Then ci = New ColInfo With {.Name = rd.GetString(0)}
                    l.Add(ci)
                End While
            End Using
        End Using
        Return l
    End Function

    ' BULK_LOAD: COLMETADATA, ROW tokens, DONE -> rows inserted into the table named by "insert bulk".
    Private Sub BulkLoad(ByVal r As TdsReader, ByVal s As Session, ByVal w As TdsWriter)
        Dim lCount As Long = 0
        Try
            If r.B() <> &H81 Then Throw New TsqlError(4815, "Received an invalid column length from the bcp client.")
            Dim n = r.U16()
            Dim types As New List(Of InType)
            Dim names As New List(Of String)
            For k = 1 To n
                r.U32() : r.U16()
                types.Add(r.ReadTypeInfo(True))
                names.Add(r.BVarchar())
            Next
            ' A savepoint, so that the load also works inside a session's transaction.
            NonQuery("SAVEPOINT bulk_load", Nothing)
            Using cmd = Conn.CreateCommand()
                cmd.CommandText = "INSERT INTO """ & s.BulkTable & """ (" & String.Join(",", names.Select(Function(x) """" & x & """")) & ") VALUES (" &
                    String.Join(",", Enumerable.Range(0, n).Select(Function(x) "@p" & x)) & ")"
                Dim prms = Enumerable.Range(0, n).Select(Function(x) cmd.Parameters.Add(New SqliteParameter("@p" & x, DBNull.Value))).ToList()
                Try
                    While Not r.AtEnd
                        Dim tk = r.B()
                        If tk = &HD1 Then
                            For k = 0 To n - 1
                                prms(k).Value = Conv.ToSqlite(r.ReadValue(types(k), True))
                            Next
                            cmd.ExecuteNonQuery()
                            lCount += 1
                        Else
                            Exit While
                        End If
                    End While
                    NonQuery("RELEASE bulk_load", Nothing)
                Catch ex As Exception
                    NonQuery("ROLLBACK TO bulk_load", Nothing)
                    NonQuery("RELEASE bulk_load", Nothing)
                    If TypeOf ex Is SqliteException Then Throw MapError(DirectCast(ex, SqliteException))
                    Throw
                End Try
            End Using
            w.Done(&HFD, TdsWriter.DONE_COUNT, 0, lCount)
        Catch e As TsqlError
            WriteError(w, e)
            w.Done(&HFD, TdsWriter.DONE_ERROR, 0, 0)
        End Try
    End Sub

    ' Transaction manager request: begin (5), commit (7), rollback (8).
    Private Sub TranRequest(ByVal r As TdsReader, ByVal s As Session, ByVal w As TdsWriter)
        Dim iReq = r.U16()
        Dim c As New Ctx With {.S = s, .W = New TdsWriter}
        Dim desc = BitConverter.GetBytes(CLng(s.Spid))
        Try
            Select Case iReq
                Case 5
                    Tran("BEGIN", c)
                    w.EnvChangeBytes(8, desc, New Byte() {})
                Case 7
                    Tran("COMMIT", c)
                    w.EnvChangeBytes(9, New Byte() {}, desc)
                Case 8
                    Tran("ROLLBACK", c)
                    w.EnvChangeBytes(10, New Byte() {}, desc)
            End Select
            w.Done(&HFD, 0, 0, 0)
        Catch e As TsqlError
            WriteError(w, e)
            w.Done(&HFD, TdsWriter.DONE_ERROR, 0, 0)
        End Try
    End Sub

    ' A session's transaction is a SQLite savepoint on the shared connection.
    Private Sub Tran(ByVal sWhat As String, ByVal c As Ctx)
        Dim sp = "tran_" & c.S.Spid
        Select Case sWhat
            Case "BEGIN"
                If c.S.TranCount = 0 Then NonQuery("SAVEPOINT " & sp, Nothing)
                c.S.TranCount += 1
            Case "COMMIT"
                If c.S.TranCount = 0 Then Throw New TsqlError(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.")
                c.S.TranCount -= 1
                If c.S.TranCount = 0 Then NonQuery("RELEASE " & sp, Nothing)
            Case "ROLLBACK"
                If c.S.TranCount = 0 Then Throw New TsqlError(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.")
                NonQuery("ROLLBACK TO " & sp, Nothing)
                NonQuery("RELEASE " & sp, Nothing)
                c.S.TranCount = 0
        End Select
    End Sub
#End Region

#Region "Loading db/*.sql"
    ' Runs every db/*.sql in file-name order, batch by batch (GO lines); a failing batch is reported and skipped.
    Public Sub LoadScripts(ByVal sDir As String)
        If Not Directory.Exists(sDir) Then
            Console.Error.WriteLine("no script folder " & sDir)
            Return
        End If
        Dim s As New Session With {.Spid = 1}
        For Each f In Directory.GetFiles(sDir, "*.sql").OrderBy(Function(x) Path.GetFileName(x), StringComparer.OrdinalIgnoreCase)
            Dim sText = File.ReadAllText(f)
            Dim iBatch = 0
            For Each b In Regex.Split(sText, "^\s*GO\s*(?:--[^\n]*)?$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                iBatch += 1
                If b.Trim() = "" Then Continue For
                Try
                    ExecBatch(b, New Ctx With {.W = New TdsWriter, .S = s})
                Catch e As TsqlError
                    Console.Error.WriteLine(Path.GetFileName(f) & " batch " & iBatch & ": " & e.Number & " " & e.Message)
                Catch ex As Exception
                    Console.Error.WriteLine(Path.GetFileName(f) & " batch " & iBatch & ": " & ex.Message)
                End Try
            Next
        Next
        Console.WriteLine("loaded " & m_dProcs.Count & " procedures")
    End Sub
#End Region
End Class
