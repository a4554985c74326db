' Stands in for SQL Server: the statement interpreter (DECLARE/SET/IF/WHILE/RETURN/EXEC/TRY, SELECT/INSERT/UPDATE/DELETE,
' CREATE TABLE/PROCEDURE/INDEX) and the T-SQL -> SQLite translation of each statement.
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.Data.Sqlite

Partial Public Class Engine
    Private Shared ReadOnly Hints As New HashSet(Of String)({"NOLOCK", "ROWLOCK", "UPDLOCK", "READPAST", "HOLDLOCK", "TABLOCK", "TABLOCKX", "PAGLOCK",
        "READUNCOMMITTED", "READCOMMITTED", "INDEX", "NOWAIT", "XLOCK", "SERIALIZABLE", "REPEATABLEREAD", "FORCESEEK"})
    Private Shared ReadOnly CharTypes As New HashSet(Of String)({"CHAR", "VARCHAR", "NCHAR", "NVARCHAR", "TEXT", "NTEXT", "SYSNAME"})

#Region "Statements"
    Public Sub ExecStmt(ByVal st As Stmt, ByVal c As Ctx)
        Select Case st.Kind
            Case "block"
                For Each x In st.Items
                    ExecStmt(x, c)
                Next
            Case "if"
                If EvalCond(st.Cond, c) Then
                    ExecStmt(st.Body, c)
                ElseIf st.ElseBody IsNot Nothing Then
                    ExecStmt(st.ElseBody, c)
                End If
            Case "while"
                While EvalCond(st.Cond, c)
                    Try
                        ExecStmt(st.Body, c)
                    Catch ex As BreakSignal
                        Exit While
                    Catch ex As ContinueSignal
                    End Try
                End While
            Case "try"
                Try
                    ExecStmt(st.Body, c)
                Catch e As TsqlError
                    c.ErrNumber = e.Number : c.ErrMessage = e.Message
                    If st.ElseBody IsNot Nothing Then ExecStmt(st.ElseBody, c)
                End Try
            Case Else
                ExecSimple(st.Toks, c)
        End Select
    End Sub

    Private Sub ExecSimple(ByVal toks As List(Of Tok), ByVal c As Ctx)
        If toks.Count = 0 Then Return
        Select Case toks(0).Up
            Case "SELECT" : ExecSelect(toks, c)
            Case "INSERT"
                Dim iExec = toks.FindIndex(Function(x) x.Up = "EXEC" OrElse x.Up = "EXECUTE")
                If iExec > 0 Then
                    InsertExec(toks, iExec, c)
                Else
                    Dml(toks, c, &HC3)
                End If
            Case "UPDATE" : Dml(toks, c, &HC5)
            Case "DELETE" : Dml(toks, c, &HC4)
            Case "TRUNCATE"
                Dim sName As String = ""
                ReadName(toks, 2, sName)
                NonQuery("DELETE FROM """ & TempName(sName, c) & """", c)
            Case "DECLARE" : DeclareVars(toks, c)
            Case "SET" : ExecSet(toks, c)
            Case "RETURN"
                If toks.Count > 1 Then
                    c.ReturnObject = Eval(toks.Skip(1).ToList(), c)
                    Dim l As Long
                    If TypeOf c.ReturnObject Is Long OrElse TypeOf c.ReturnObject Is Double OrElse (TypeOf c.ReturnObject Is String AndAlso Long.TryParse(CStr(c.ReturnObject), l)) Then c.ReturnValue = CInt(Conv.ToLong(c.ReturnObject))
                End If
                Throw New ReturnSignal
            Case "EXEC", "EXECUTE" : ExecExec(toks, c, Nothing)
            Case "PRINT"
            Case "RAISERROR"
                Dim args = SplitCommas(toks.Skip(2).Take(MatchParen(toks, 1) - 2).ToList())
                Dim sMsg = Conv.ToStr(Eval(args(0), c))
                Dim iSev = If(args.Count > 1, CInt(Conv.ToLong(Eval(args(1), c))), 16)
                Dim iState = If(args.Count > 2, CInt(Conv.ToLong(Eval(args(2), c))), 1)
                If args.Count > 3 Then
                    Dim vals = args.Skip(3).Select(Function(a) Eval(a, c)).ToArray()
                    Dim k = 0
                    sMsg = Regex.Replace(sMsg, "%[sdi]", Function(m)
                                                             k += 1
                                                             Return If(k <= vals.Length, Conv.ToStr(vals(k - 1)), m.Value)
                                                         End Function)
                End If
                If iSev >= 11 Then Throw New TsqlError(50000, sMsg, iSev, iState)
            Case "BREAK" : Throw New BreakSignal
            Case "CONTINUE" : Throw New ContinueSignal
            Case "BEGIN" : Tran("BEGIN", c)
            Case "COMMIT" : Tran("COMMIT", c)
            Case "ROLLBACK" : Tran("ROLLBACK", c)
            Case "CREATE", "ALTER", "DROP" : Ddl(toks, c)
            Case "WITH"
                ' WITH cte AS (...) SELECT ... / INSERT / UPDATE / DELETE
                Dim iBody = toks.FindIndex(1, Function(x) {"SELECT", "INSERT", "UPDATE", "DELETE"}.Contains(x.Up))
                Dim d = 0
                For j = 1 To toks.Count - 1
                    If toks(j).IsP("(") Then d += 1
                    If toks(j).IsP(")") Then d -= 1
                    If d = 0 AndAlso {"SELECT", "INSERT", "UPDATE", "DELETE"}.Contains(toks(j).Up) Then iBody = j : Exit For
                Next
                If iBody > 0 AndAlso toks(iBody).Up = "SELECT" Then
                    Dim rs = Query(toks, c)
                    c.RowCount = rs.Rows.Count
                    WriteResult(rs, c, &HC1)
                Else
                    Dim n = NonQuery(Translate(toks, c), c)
                    c.RowCount = n
                    c.W.Done(If(c.InProc, &HFF, &HFD), TdsWriter.DONE_MORE Or If(c.NoCount, 0, TdsWriter.DONE_COUNT), &HC3, n)
                End If
            Case Else
                Throw New TsqlError(102, "Incorrect syntax near '" & toks(0).Text & "'.", 15)
        End Select
    End Sub

    ' The select list: items from k to the first FROM/WHERE/... at depth 0; returns the index after it.
    Private Shared Function SelectList(ByVal toks As List(Of Tok), ByVal k As Integer, ByVal items As List(Of List(Of Tok))) As Integer
        Dim cur As New List(Of Tok)
        Dim d = 0
        While k < toks.Count
            Dim tk = toks(k)
            If tk.IsP("(") Then d += 1
            If tk.IsP(")") Then d -= 1
            If d = 0 AndAlso {"FROM", "WHERE", "GROUP", "ORDER", "HAVING", "UNION", "INTO", "EXCEPT", "INTERSECT", "LIMIT"}.Contains(tk.Up) Then Exit While
            If d = 0 AndAlso tk.IsP(",") Then
                items.Add(cur) : cur = New List(Of Tok)
            Else
                cur.Add(tk)
            End If
            k += 1
        End While
        If cur.Count > 0 Then items.Add(cur)
        Return k
    End Function

    Private Sub ExecSelect(ByVal toks0 As List(Of Tok), ByVal c As Ctx)
        Dim toks = Rewrite(toks0)
        Dim k = 1
        Dim head As New List(Of Tok) From {toks(0)}
        If toks.Count > 1 AndAlso (toks(1).Up = "DISTINCT" OrElse toks(1).Up = "ALL") Then head.Add(toks(1)) : k = 2
        Dim items As New List(Of List(Of Tok))
        Dim iEnd = SelectList(toks, k, items)
        Dim rest = toks.Skip(iEnd).ToList()
        Dim bAssign = items.Count > 0 AndAlso items(0).Count > 2 AndAlso items(0)(0).Kind = "v"c AndAlso Not items(0)(0).Text.StartsWith("@@") AndAlso items(0)(1).IsP("=")
        If bAssign Then
            Dim sTargets As New List(Of String)
            Dim q As New List(Of Tok)(head)
            For Each it In items
                If q.Count > head.Count Then q.Add(New Tok("p"c, ","))
                sTargets.Add(it(0).Text)
                q.AddRange(it.Skip(2))
            Next
            q.AddRange(rest)
            Dim rs = Query(q, c)
            For Each row In rs.Rows
                For i = 0 To sTargets.Count - 1
                    SetVar(c, sTargets(i), row(i))
                Next
            Next
            c.RowCount = rs.Rows.Count
            Return
        End If
        ' T-SQL "alias = expr" in the select list becomes "expr AS alias".
        Dim q2 As New List(Of Tok)(head)
        For Each it In items
            If q2.Count > head.Count Then q2.Add(New Tok("p"c, ","))
            If it.Count > 2 AndAlso (it(0).Kind = "w"c OrElse it(0).Kind = "q"c OrElse it(0).Kind = "s"c) AndAlso it(1).IsP("=") Then
                q2.AddRange(it.Skip(2)) : q2.Add(New Tok("w"c, "AS")) : q2.Add(New Tok("q"c, it(0).Text))
            Else
                q2.AddRange(it)
            End If
        Next
        If rest.Count > 0 AndAlso rest(0).Up = "INTO" Then
            ' SELECT ... INTO t FROM ... -> CREATE TABLE t AS SELECT ... FROM ...
            Dim sName As String = ""
            Dim iAfter = ReadName(rest, 1, sName)
            Dim create As New List(Of Tok) From {New Tok("w"c, "CREATE"), New Tok("w"c, "TABLE"), NameTok(sName), New Tok("w"c, "AS")}
            create.AddRange(q2) : create.AddRange(rest.Skip(iAfter))
            c.RowCount = NonQuery(Translate(create, c), c)
            NoteTemp(sName, c)
            m_dDecl.Clear()
            Return
        End If
        q2.AddRange(rest)
        Dim rs2 = Query(q2, c)
        c.RowCount = rs2.Rows.Count
        WriteResult(rs2, c, &HC1)
    End Sub

    Public Sub WriteResult(ByVal rs As ResultSet, ByVal c As Ctx, ByVal iCmd As Integer)
        c.W.ResultSetTokens(rs)
        c.W.Done(If(c.InProc, &HFF, &HFD), TdsWriter.DONE_MORE Or If(c.NoCount, 0, TdsWriter.DONE_COUNT), iCmd, rs.Rows.Count)
    End Sub

    ' A name as a token: #tables go by the word path of Translate (which makes them the session's own).
    Private Shared Function NameTok(ByVal sName As String) As Tok
        Return New Tok(If(sName.StartsWith("#"), "w"c, If(sName.StartsWith("@"), "v"c, "q"c)), sName)
    End Function

    Private Shared Sub NoteTemp(ByVal sName As String, ByVal c As Ctx)
        If Not sName.StartsWith("#") OrElse c.S Is Nothing Then Return
        Dim n = TempName(sName, c)
        c.S.TempTables.Add(n)
        If c.InProc Then c.TempTables.Add(n)
    End Sub

    Private Sub Dml(ByVal toks As List(Of Tok), ByVal c As Ctx, ByVal iCmd As Integer)
        toks = DmlForm(Rewrite(toks))
        Dim n = NonQuery(Translate(toks, c), c)
        c.RowCount = n
        c.W.Done(If(c.InProc, &HFF, &HFD), TdsWriter.DONE_MORE Or If(c.NoCount, 0, TdsWriter.DONE_COUNT), iCmd, n)
    End Sub

    ' T-SQL forms SQLite lacks: INSERT t (no INTO), DELETE t (no FROM), UPDATE ... SET a.c = ... FROM t a JOIN ...,
    ' DELETE a FROM t a JOIN ... ; the joined forms run over the target's rowids.
    Private Shared Function DmlForm(ByVal t As List(Of Tok)) As List(Of Tok)
        Dim u = t(0).Up
        Dim froms As New List(Of Integer)
        Dim d = 0
        For k = 1 To t.Count - 1
            If t(k).IsP("(") Then d += 1
            If t(k).IsP(")") Then d -= 1
            If d = 0 AndAlso t(k).Up = "FROM" Then froms.Add(k)
        Next
        If u = "INSERT" AndAlso t.Count > 1 AndAlso t(1).Up <> "INTO" Then
            t = New List(Of Tok)(t) : t.Insert(1, New Tok("w"c, "INTO"))
        ElseIf u = "UPDATE" Then
            Dim iSet = t.FindIndex(Function(x) x.Up = "SET")
            Dim iFrom = froms.FirstOrDefault(Function(x) x > iSet)
            Dim sTarget = t(iSet - 1).Text
            Dim sets = SplitCommas(t.Skip(iSet + 1).Take(If(iFrom > 0, iFrom, t.Count) - iSet - 1).ToList())
            If iFrom = 0 Then
                ' UPDATE t SET t.c = ... : the column stands bare.
                Dim q As New List(Of Tok)(t.Take(iSet + 1))
                Dim iEnd = iSet + 1 + sets.Sum(Function(x) x.Count) + sets.Count - 1
                For i = 0 To sets.Count - 1
                    If i > 0 Then q.Add(New Tok("p"c, ","))
                    Dim a = sets(i)
                    Dim iEq = a.FindIndex(Function(x) x.IsP("="))
                    q.Add(a(iEq - 1)) : q.AddRange(a.Skip(iEq))
                Next
                q.AddRange(t.Skip(iEnd))
                Return q
            End If
            Dim rest = t.Skip(iFrom + 1).ToList()
            Dim sReal = RealTable(rest, sTarget)
            Dim sub1 As New List(Of Tok) From {New Tok("w"c, "SELECT"), NameTok(sTarget), New Tok("p"c, "."), New Tok("w"c, "rowid"), New Tok("w"c, "AS"), New Tok("w"c, "rid__")}
            Dim cols As New List(Of String)
            For i = 0 To sets.Count - 1
                Dim a = sets(i)
                Dim iEq = a.FindIndex(Function(x) x.IsP("="))
                cols.Add(a(iEq - 1).Text)
                sub1.Add(New Tok("p"c, ",")) : sub1.Add(New Tok("p"c, "("))
                sub1.AddRange(a.Skip(iEq + 1))
                sub1.Add(New Tok("p"c, ")")) : sub1.Add(New Tok("w"c, "AS")) : sub1.Add(New Tok("w"c, "v" & i & "__"))
            Next
            sub1.Add(New Tok("w"c, "FROM")) : sub1.AddRange(rest)
            Dim q2 As New List(Of Tok) From {New Tok("w"c, "UPDATE"), NameTok(sReal), New Tok("w"c, "SET")}
            For i = 0 To cols.Count - 1
                If i > 0 Then q2.Add(New Tok("p"c, ","))
                q2.AddRange({New Tok("q"c, cols(i)), New Tok("p"c, "="), New Tok("w"c, "q__"), New Tok("p"c, "."), New Tok("w"c, "v" & i & "__")})
            Next
            q2.Add(New Tok("w"c, "FROM")) : q2.Add(New Tok("p"c, "(")) : q2.AddRange(sub1) : q2.Add(New Tok("p"c, ")")) : q2.Add(New Tok("w"c, "q__"))
            q2.AddRange({New Tok("w"c, "WHERE"), NameTok(sReal), New Tok("p"c, "."), New Tok("w"c, "rowid"), New Tok("p"c, "="), New Tok("w"c, "q__"), New Tok("p"c, "."), New Tok("w"c, "rid__")})
            Return q2
        ElseIf u = "DELETE" Then
            Dim bFrom1 = t.Count > 1 AndAlso t(1).Up = "FROM"
            If Not bFrom1 AndAlso froms.Count = 0 Then
                t = New List(Of Tok)(t) : t.Insert(1, New Tok("w"c, "FROM"))
            ElseIf (Not bFrom1 AndAlso froms.Count >= 1) OrElse froms.Count >= 2 Then
                Dim sTarget As String = ""
                ReadName(t, If(bFrom1, 2, 1), sTarget)
                Dim rest = t.Skip(froms(If(bFrom1, 1, 0)) + 1).ToList()
                Dim sReal = RealTable(rest, sTarget)
                Dim q As New List(Of Tok) From {New Tok("w"c, "DELETE"), New Tok("w"c, "FROM"), NameTok(sReal), New Tok("w"c, "WHERE"), New Tok("w"c, "rowid"),
                    New Tok("w"c, "IN"), New Tok("p"c, "("), New Tok("w"c, "SELECT"), NameTok(sTarget), New Tok("p"c, "."), New Tok("w"c, "rowid"), New Tok("w"c, "FROM")}
                q.AddRange(rest) : q.Add(New Tok("p"c, ")"))
                Return q
            End If
        End If
        Return t
    End Function

    ' The table an alias of the FROM clause stands for ("FROM Tbl a" -> Tbl for a); else the name itself.
    Private Shared Function RealTable(ByVal rest As List(Of Tok), ByVal sName As String) As String
        For k = 1 To rest.Count - 1
            If (rest(k).Kind = "w"c OrElse rest(k).Kind = "q"c) AndAlso rest(k).Text.Equals(sName, StringComparison.OrdinalIgnoreCase) Then
                Dim j = k - 1
                If rest(j).Up = "AS" Then j -= 1
                If j >= 0 AndAlso (rest(j).Kind = "q"c OrElse rest(j).Kind = "v"c OrElse (rest(j).Kind = "w"c AndAlso Not {"FROM", "JOIN", "ON", "AND", "OR", "WHERE", "INNER", "LEFT", "OUTER", "CROSS"}.Contains(rest(j).Up))) Then
                    Return rest(j).Text
                End If
            End If
        Next
        Return sName
    End Function

    ' INSERT [INTO] t [(cols)] EXEC proc ... : the procedure's first result set is inserted.
    Private Sub InsertExec(ByVal toks As List(Of Tok), ByVal iExec As Integer, ByVal c As Ctx)
        Dim cap As New Ctx With {.W = New TdsWriter, .S = c.S, .InProc = True, .Level = c.Level, .NoCount = True}
        For Each kv In c.Vars : cap.Vars(kv.Key) = kv.Value : Next
        Dim rows As New List(Of Object())
        ExecExec(toks.Skip(iExec).ToList(), cap, rows)
        Dim head = toks.Take(iExec).ToList()
        Dim n As Long = 0
        For Each row In rows
            Dim q As New List(Of Tok)(head)
            q.Add(New Tok("w"c, "VALUES")) : q.Add(New Tok("p"c, "("))
            For i = 0 To row.Length - 1
                If i > 0 Then q.Add(New Tok("p"c, ","))
                q.Add(New Tok("v"c, "@__v" & i))
                c.Vars("@__v" & i) = New VarSlot With {.Value = If(row(i), DBNull.Value)}
            Next
            q.Add(New Tok("p"c, ")"))
            n += NonQuery(Translate(q, c), c)
        Next
        c.RowCount = n
        c.W.Done(If(c.InProc, &HFF, &HFD), TdsWriter.DONE_MORE Or If(c.NoCount, 0, TdsWriter.DONE_COUNT), &HC3, n)
    End Sub

    Private Sub DeclareVars(ByVal toks As List(Of Tok), ByVal c As Ctx)
        For Each d In SplitCommas(toks.Skip(1).ToList())
            If d.Count = 0 OrElse d(0).Kind <> "v"c Then Throw New TsqlError(102, "Incorrect syntax near 'DECLARE'.", 15)
            Dim k = 1
            If k < d.Count AndAlso d(k).Up = "AS" Then k += 1
            If k < d.Count AndAlso d(k).Up = "TABLE" Then
                ' DECLARE @t TABLE (...): a #table of the session, dropped with the procedure.
                Dim sTab = "#tv_" & d(0).Text.Substring(1)
                Dim ct As New List(Of Tok) From {New Tok("w"c, "CREATE"), New Tok("w"c, "TABLE"), New Tok("w"c, sTab)}
                ct.AddRange(d.Skip(k + 1))
                NonQuery("DROP TABLE IF EXISTS """ & TempName(sTab, c) & """", c)
                NonQuery(Translate(CreateTableToks(ct), c), c)
                NoteTemp(sTab, c)
                c.Vars(d(0).Text) = New VarSlot With {.Decl = "TABLE", .Value = sTab}
                Continue For
            End If
            Dim iEq = d.FindIndex(Function(x) x.IsP("="))
            Dim sDecl = Text(d.Skip(k).Take(If(iEq < 0, d.Count, iEq) - k))
            c.Vars(d(0).Text) = New VarSlot With {.Decl = sDecl}
            If iEq > 0 Then SetVar(c, d(0).Text, Eval(d.Skip(iEq + 1).ToList(), c))
        Next
    End Sub

    Private Sub ExecSet(ByVal toks As List(Of Tok), ByVal c As Ctx)
        If toks.Count > 2 AndAlso toks(1).Kind = "v"c Then
            Dim sOp = toks(2).Text
            Dim v = Eval(toks.Skip(3).ToList(), c)
            If sOp = "+=" OrElse sOp = "-=" Then
                Dim e As New List(Of Tok) From {toks(1), New Tok("p"c, sOp.Substring(0, 1)), New Tok("v"c, "@__rhs")}
                c.Vars("@__rhs") = New VarSlot With {.Value = v}
                v = Eval(e, c)
            End If
            SetVar(c, toks(1).Text, v)
        ElseIf toks.Count > 2 AndAlso toks(1).Up = "NOCOUNT" Then
            c.NoCount = toks(2).Up = "ON"
        End If
        ' Other SET options (ANSI_NULLS, QUOTED_IDENTIFIER, DATEFORMAT, ...) change nothing here.
    End Sub

    ' EXEC [@ret =] proc [@p =] value [OUTPUT], ... ; EXEC (@sql) ; EXEC sp_executesql @sql, N'@a int', @a = 1
    Private Sub ExecExec(ByVal toks As List(Of Tok), ByVal c As Ctx, ByVal capture As List(Of Object()))
        Dim k = 1
        If k < toks.Count AndAlso toks(k).IsP("(") Then
            Dim sSql = Conv.ToStr(Eval(toks.Skip(2).Take(MatchParen(toks, 1) - 2).ToList(), c))
            Dim c2 As New Ctx With {.W = c.W, .S = c.S, .InProc = c.InProc, .NoCount = c.NoCount, .Level = c.Level + 1}
            ExecBatch(sSql, c2)
            Return
        End If
        Dim sRet As String = Nothing
        If k + 1 < toks.Count AndAlso toks(k).Kind = "v"c AndAlso toks(k + 1).IsP("=") Then sRet = toks(k).Text : k += 2
        Dim sProc As String = ""
        k = ReadName(toks, k, sProc)
        Dim ps As New List(Of RpcParam)
        For Each a In SplitCommas(toks.Skip(k).ToList())
            If a.Count = 0 Then Continue For
            Dim p As New RpcParam With {.Name = ""}
            Dim j = 0
            If a.Count > 2 AndAlso a(0).Kind = "v"c AndAlso a(1).IsP("=") Then p.Name = a(0).Text : j = 2
            Dim vt = a.Skip(j).ToList()
            If vt.Count > 0 AndAlso (vt(vt.Count - 1).Up = "OUTPUT" OrElse vt(vt.Count - 1).Up = "OUT") Then
                p.IsOutput = True
                vt.RemoveAt(vt.Count - 1)
                If vt.Count = 1 AndAlso vt(0).Kind = "v"c Then p.Target = vt(0).Text
            End If
            If vt.Count = 1 AndAlso vt(0).Up = "DEFAULT" Then Continue For
            p.Value = Eval(vt, c)
            If TypeOf p.Value Is DBNull Then p.Value = Nothing
            ps.Add(p)
        Next
        Dim iRet As Integer
        Dim dOut As Dictionary(Of String, Object)
        Dim w = c.W
        Dim cc = c
        If capture IsNot Nothing Then
            cc = New Ctx With {.W = New TdsWriter, .S = c.S, .InProc = True, .Level = c.Level, .NoCount = True}
        End If
        If BareName(sProc).Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
            Dim c2 As New Ctx With {.W = cc.W, .S = c.S, .InProc = True, .NoCount = c.NoCount, .Level = c.Level + 1}
            dOut = ExecuteSql(ps, c2)
        Else
            dOut = CallProc(sProc, ps, cc, iRet)
        End If
        If capture IsNot Nothing Then capture.AddRange(ResultRowsFrom(cc.W))
        For Each p In ps
            If p.IsOutput AndAlso p.Target IsNot Nothing AndAlso dOut IsNot Nothing AndAlso dOut.ContainsKey(p.Name) Then SetVar(c, p.Target, dOut(p.Name))
        Next
        If sRet IsNot Nothing Then SetVar(c, sRet, CLng(iRet))
        If Not c.InProc AndAlso capture Is Nothing Then
            w.ReturnStatus(iRet)
            w.Done(&HFE, TdsWriter.DONE_MORE, &HE0, 0)
        End If
    End Sub

    ' The rows of the first result set a captured procedure call wrote (for INSERT ... EXEC).
    Private Shared Function ResultRowsFrom(ByVal w As TdsWriter) As List(Of Object())
        Dim rows As New List(Of Object())
        Dim a = w.Ms.ToArray()
        Dim r As New TdsReader(a)
        If a.Length = 0 OrElse a(0) <> &H81 Then Return rows
        r.B()
        Dim n = r.U16()
        Dim types As New List(Of InType)
        For k = 1 To n
            r.U32() : r.U16()
            types.Add(r.ReadTypeInfo(True))
            r.BVarchar()
        Next
        While Not r.AtEnd AndAlso r.Buf(r.Pos) = &HD1
            r.B()
            rows.Add(types.Select(Function(t) Conv.ToSqlite(r.ReadValue(t, False))).ToArray())
        End While
        Return rows
    End Function

    Private Sub Ddl(ByVal toks As List(Of Tok), ByVal c As Ctx)
        Dim k = 1
        While k < toks.Count AndAlso {"UNIQUE", "CLUSTERED", "NONCLUSTERED", "OR"}.Contains(toks(k).Up)
            k += 1
        End While
        Dim sWhat = If(k < toks.Count, toks(k).Up, "")
        Dim sVerb = toks(0).Up
        m_dDecl.Clear()
        If sWhat = "PROC" OrElse sWhat = "PROCEDURE" Then
            If sVerb = "DROP" Then
                Dim sName As String = ""
                ReadName(toks, k + 1, sName)
                If Not m_dProcs.Remove(sName) Then Throw New TsqlError(3701, "Cannot drop the procedure '" & sName & "', because it does not exist or you do not have permission.", 11)
                NonQuery("DELETE FROM sys_procs_ WHERE name = '" & sName.Replace("'", "''") & "'", Nothing)
            Else
                DefineProc(toks, k + 1, False)
            End If
            Return
        End If
        If sWhat = "FUNCTION" Then
            Dim sName As String = ""
            ReadName(toks, k + 1, sName)
            If sVerb = "DROP" Then
                If Not m_dFuncs.Remove(sName) Then Throw New TsqlError(3701, "Cannot drop the function '" & sName & "', because it does not exist or you do not have permission.", 11)
            Else
                DefineProc(toks, k + 1, True)
            End If
            Return
        End If
        If sWhat = "TRIGGER" OrElse sWhat = "TYPE" OrElse sWhat = "STATISTICS" Then
            Throw New TsqlError(50000, sVerb & " " & sWhat & " is not handled by the stand-in.")
        End If
        If sVerb = "CREATE" AndAlso sWhat = "TABLE" Then
            NonQuery(Translate(CreateTableToks(toks), c), c)
            Dim sName As String = ""
            ReadName(toks, k + 1, sName)
            NoteTemp(sName, c)
        ElseIf sVerb = "CREATE" AndAlso sWhat = "INDEX" Then
            ' CREATE [UNIQUE] INDEX ix ON t (cols) [INCLUDE (...)] [WITH (...)] [ON [PRIMARY]]
            Dim sIx = toks(k + 1).Text
            Dim sTab As String = ""
            Dim j = ReadName(toks, k + 3, sTab)
            Dim iClose = MatchParen(toks, j)
            Dim cols = Text(toks.Skip(j).Take(iClose - j + 1))
            NonQuery("CREATE " & If(toks.Any(Function(x) x.Up = "UNIQUE"), "UNIQUE ", "") & "INDEX IF NOT EXISTS ""ix_" & sTab & "_" & sIx & """ ON """ & sTab & """ " &
                     Translate(toks.Skip(j).Take(iClose - j + 1).ToList(), c), c)
        ElseIf sVerb = "ALTER" AndAlso sWhat = "TABLE" Then
            Dim sTab As String = ""
            Dim j = ReadName(toks, k + 1, sTab)
            If j < toks.Count AndAlso toks(j).Up = "ADD" AndAlso j + 1 < toks.Count AndAlso Not {"CONSTRAINT", "PRIMARY", "UNIQUE", "FOREIGN", "CHECK", "DEFAULT"}.Contains(toks(j + 1).Up) Then
                For Each col In SplitCommas(toks.Skip(j + 1).ToList())
                    Dim ct As New List(Of Tok) From {New Tok("w"c, "CREATE"), New Tok("w"c, "TABLE"), New Tok("q"c, "x"), New Tok("p"c, "(")}
                    ct.AddRange(col) : ct.Add(New Tok("p"c, ")"))
                    Dim def = CreateTableToks(ct)
                    NonQuery("ALTER TABLE """ & sTab & """ ADD COLUMN " & Translate(def.Skip(4).Take(def.Count - 5).ToList(), c), c)
                Next
            ElseIf j < toks.Count AndAlso toks(j).Up = "DROP" AndAlso j + 1 < toks.Count AndAlso toks(j + 1).Up = "COLUMN" Then
                NonQuery("ALTER TABLE """ & sTab & """ " & Translate(toks.Skip(j).ToList(), c), c)
            Else
                Throw New TsqlError(50000, "ALTER TABLE " & Text(toks.Skip(j)) & " is not handled by the stand-in.", 10)
            End If
        ElseIf sVerb = "DROP" AndAlso sWhat = "INDEX" Then
            ' Indexes do not change results here.
        Else
            If sVerb = "ALTER" AndAlso sWhat = "VIEW" Then
                Dim sName As String = ""
                ReadName(toks, k + 1, sName)
                NonQuery("DROP VIEW IF EXISTS """ & sName & """", c)
                toks = New List(Of Tok)(toks)
                toks(0) = New Tok("w"c, "CREATE")
            End If
            NonQuery(Translate(toks, c), c)
        End If
    End Sub

    ' CREATE TABLE: SQL Server column types stay as declared (they give the wire types); IDENTITY becomes INTEGER PRIMARY KEY
    ' AUTOINCREMENT; character columns compare case-insensitively (COLLATE NOCASE); storage options are dropped.
    Private Function CreateTableToks(ByVal toks As List(Of Tok)) As List(Of Tok)
        Dim iOpen = toks.FindIndex(Function(x) x.IsP("("))
        Dim iClose = MatchParen(toks, iOpen)
        Dim parts = SplitCommas(toks.Skip(iOpen + 1).Take(iClose - iOpen - 1).ToList())
        Dim bIdentity = parts.Any(Function(p) p.Any(Function(x) x.Up = "IDENTITY"))
        Dim outp As New List(Of Tok)(toks.Take(iOpen + 1))
        Dim bFirst = True
        For Each p In parts
            Dim l = StripOptions(p)
            If l.Count = 0 Then Continue For
            Dim u = l(0).Up
            If u = "CONSTRAINT" OrElse u = "PRIMARY" OrElse u = "UNIQUE" OrElse u = "FOREIGN" OrElse u = "CHECK" OrElse u = "INDEX" Then
                If u = "INDEX" OrElse (bIdentity AndAlso l.Any(Function(x) x.Up = "PRIMARY")) Then Continue For
            Else
                Dim col As New List(Of Tok) From {l(0)}
                Dim k = 1
                Dim sType = If(k < l.Count, l(k).Up, "")
                Dim typeToks As New List(Of Tok)
                If k < l.Count Then typeToks.Add(l(k)) : k += 1
                If k < l.Count AndAlso l(k).IsP("(") Then
                    Dim e = MatchParen(l, k)
                    For j = k To e
                        typeToks.Add(If(l(j).Up = "MAX", New Tok("n"c, "-1"), l(j)))
                    Next
                    k = e + 1
                End If
                Dim rest = l.Skip(k).ToList()
                If rest.Any(Function(x) x.Up = "IDENTITY") Then
                    Dim iId = rest.FindIndex(Function(x) x.Up = "IDENTITY")
                    If iId + 1 < rest.Count AndAlso rest(iId + 1).IsP("(") Then rest.RemoveRange(iId, MatchParen(rest, iId + 1) - iId + 1) Else rest.RemoveAt(iId)
                    rest.RemoveAll(Function(x) x.Up = "PRIMARY" OrElse x.Up = "KEY")
                    typeToks = New List(Of Tok) From {New Tok("w"c, "INTEGER"), New Tok("w"c, "PRIMARY"), New Tok("w"c, "KEY"), New Tok("w"c, "AUTOINCREMENT")}
                ElseIf bIdentity Then
                    Dim iPk = rest.FindIndex(Function(x) x.Up = "PRIMARY")
                    If iPk >= 0 Then rest.RemoveRange(iPk, Math.Min(2, rest.Count - iPk))
                End If
                col.AddRange(typeToks)
                If CharTypes.Contains(sType) Then
                    Dim iCol = rest.FindIndex(Function(x) x.Up = "COLLATE")
                    Dim bCs = iCol >= 0 AndAlso iCol + 1 < rest.Count AndAlso rest(iCol + 1).Text.ToUpperInvariant().Contains("_CS_")
                    If iCol >= 0 Then rest.RemoveRange(iCol, Math.Min(2, rest.Count - iCol))
                    col.Add(New Tok("w"c, "COLLATE")) : col.Add(New Tok("w"c, If(bCs, "BINARY", "NOCASE")))
                End If
                col.AddRange(rest)
                l = col
            End If
            If Not bFirst Then outp.Add(New Tok("p"c, ","))
            outp.AddRange(l)
            bFirst = False
        Next
        outp.Add(New Tok("p"c, ")"))
        Return outp
    End Function

    ' Drops CLUSTERED/NONCLUSTERED, WITH (...), ON [PRIMARY], TEXTIMAGE_ON, ASC/DESC are kept.
    Private Shared Function StripOptions(ByVal p As List(Of Tok)) As List(Of Tok)
        Dim l As New List(Of Tok)
        Dim k = 0
        While k < p.Count
            Dim u = p(k).Up
            If u = "CLUSTERED" OrElse u = "NONCLUSTERED" Then
                k += 1
            ElseIf u = "WITH" AndAlso k + 1 < p.Count AndAlso p(k + 1).IsP("(") Then
                k = MatchParen(p, k + 1) + 1
            ElseIf (u = "ON" OrElse u = "TEXTIMAGE_ON") AndAlso k + 1 < p.Count AndAlso (p(k + 1).Up = "PRIMARY" OrElse p(k + 1).Text.ToUpperInvariant() = "PRIMARY") Then
                k += 2
            ElseIf u = "NOT" AndAlso k + 2 < p.Count AndAlso p(k + 1).Up = "FOR" Then
                k += 3
            Else
                l.Add(p(k)) : k += 1
            End If
        End While
        Return l
    End Function

    ' CREATE PROCEDURE name [(] @p type [= default] [OUTPUT], ... [)] [WITH ...] AS body
    Private Sub DefineProc(ByVal toks As List(Of Tok), ByVal k As Integer, ByVal bFunction As Boolean)
        Dim p As New ProcDef
        Dim sName As String = ""
        k = ReadName(toks, k, sName)
        p.Name = sName
        If k < toks.Count AndAlso toks(k).IsP(";") Then k += 2
        Dim bParen = k < toks.Count AndAlso toks(k).IsP("(")
        If bParen Then k += 1
        While k < toks.Count AndAlso toks(k).Kind = "v"c
            Dim pp As New ProcParam With {.Name = toks(k).Text}
            k += 1
            If toks(k).Up = "AS" Then k += 1
            Dim typeToks As New List(Of Tok) From {toks(k)}
            k += 1
            If k < toks.Count AndAlso toks(k).IsP("(") Then
                Dim e = MatchParen(toks, k)
                typeToks.AddRange(toks.Skip(k).Take(e - k + 1))
                k = e + 1
            End If
            pp.Decl = Text(typeToks).Replace("( ", "(").Replace(" )", ")").Replace(" , ", ",")
            If toks(k).Up = "VARYING" Then k += 1
            If toks(k).IsP("=") Then
                k += 1
                pp.DefaultToks = New List(Of Tok)
                While k < toks.Count AndAlso Not toks(k).IsP(",") AndAlso Not {"OUTPUT", "OUT", "READONLY", "AS"}.Contains(toks(k).Up) AndAlso Not (bParen AndAlso toks(k).IsP(")"))
                    pp.DefaultToks.Add(toks(k)) : k += 1
                End While
            End If
            While k < toks.Count AndAlso {"OUTPUT", "OUT", "READONLY"}.Contains(toks(k).Up)
                If toks(k).Up <> "READONLY" Then pp.IsOutput = True
                k += 1
            End While
            p.Params.Add(pp)
            If k < toks.Count AndAlso toks(k).IsP(",") Then k += 1
        End While
        If bParen AndAlso k < toks.Count AndAlso toks(k).IsP(")") Then k += 1
        Dim iStart = k
        While k < toks.Count AndAlso toks(k).Up <> "AS"
            k += 1
        End While
        If k >= toks.Count Then Throw New TsqlError(156, "Incorrect syntax near the keyword 'PROCEDURE': AS expected.", 15)
        p.Body = New TSql.Parser(toks.Skip(k + 1).ToList()).ParseAll()
        If bFunction Then
            ' CREATE FUNCTION f (@a type, ...) RETURNS type AS BEGIN ... RETURN expr END: a scalar function callable from SQL.
            Dim ret = toks.Skip(iStart + 1).Take(k - iStart - 1).TakeWhile(Function(x) x.Up <> "WITH").ToList()
            If iStart >= toks.Count OrElse toks(iStart).Up <> "RETURNS" OrElse ret.Count = 0 OrElse ret(0).Up = "TABLE" OrElse ret(0).Kind = "v"c Then
                Throw New TsqlError(50000, "Only scalar functions are handled by the stand-in (" & p.Name & ").")
            End If
            p.ReturnsDecl = Text(ret).Replace("( ", "(").Replace(" )", ")").Replace(" , ", ",")
            Dim bNew = Not m_dFuncs.ContainsKey(p.Name)
            m_dFuncs(p.Name) = p
            Dim sFn = p.Name
            If bNew Then Conn.CreateFunction(Of Object)(sFn, Function(args As Object()) CallFunction(sFn, args), False)
            Return
        End If
        m_dProcs(p.Name) = p
        NonQuery("DELETE FROM sys_procs_ WHERE name = '" & p.Name.Replace("'", "''") & "'", Nothing)
        NonQuery("INSERT INTO sys_procs_ (name) VALUES ('" & p.Name.Replace("'", "''") & "')", Nothing)
        Dim iOrd = 1
        For Each pp In p.Params
            NonQuery("INSERT INTO sys_proc_params_ SELECT id, '" & pp.Name & "', '" & pp.Decl.Replace("'", "''") & "', " & If(pp.IsOutput, 1, 0) & ", " & iOrd & " FROM sys_procs_ WHERE name = '" & p.Name.Replace("'", "''") & "'", Nothing)
            iOrd += 1
        Next
    End Sub
#End Region

    Private ReadOnly m_oFuncSession As New Session With {.Spid = 2}
    Private Function CallFunction(ByVal sName As String, ByVal args As Object()) As Object
        Dim p As ProcDef = Nothing
        If Not m_dFuncs.TryGetValue(sName, p) Then Throw New TsqlError(4121, "Cannot find the user-defined function 'dbo." & sName & "'.")
        If args.Length <> p.Params.Count Then Throw New TsqlError(313, "An insufficient number of arguments were supplied for the procedure or function " & sName & ".")
        Dim c As New Ctx With {.W = New TdsWriter, .S = m_oFuncSession, .InProc = True, .ProcName = sName, .NoCount = True}
        For i = 0 To args.Length - 1
            c.Vars(p.Params(i).Name) = New VarSlot With {.Decl = p.Params(i).Decl}
            SetVar(c, p.Params(i).Name, args(i))
        Next
        Try
            For Each st In p.Body
                ExecStmt(st, c)
            Next
        Catch ex As ReturnSignal
        End Try
        Return Coerce(p.ReturnsDecl, c.ReturnObject)
    End Function

#Region "Values and variables"
    Public Sub SetVar(ByVal c As Ctx, ByVal sName As String, ByVal v As Object)
        Dim slot As VarSlot = Nothing
        If Not c.Vars.TryGetValue(sName, slot) Then Throw New TsqlError(137, "Must declare the scalar variable """ & sName & """.", 15, 2)
        slot.Value = Coerce(slot.Decl, v)
    End Sub

    ' A value assigned to a variable of the declared type, as SQLite keeps it.
    Private Shared Function Coerce(ByVal sDecl As String, ByVal v As Object) As Object
        If v Is Nothing OrElse TypeOf v Is DBNull Then Return DBNull.Value
        v = Conv.ToSqlite(v)
        Dim ci = If(String.IsNullOrEmpty(sDecl), Nothing, ColInfo.FromDecl("", sDecl))
        If ci Is Nothing Then Return v
        Try
            Select Case ci.SqlType
                Case "int", "bigint", "smallint", "tinyint", "bit"
                    Dim l = Conv.ToLong(v)
                    If ci.SqlType = "bit" Then l = If(l <> 0, 1, 0)
                    Return l
                Case "float", "real", "money" : Return Conv.ToDouble(v)
                Case "decimal" : Return CDbl(Math.Round(Conv.ToDecimal(v), Math.Min(ci.Scale, 28), MidpointRounding.AwayFromZero))
                Case "datetime"
                    Dim dt As DateTime
                    If Not Conv.TryDate(v, dt) Then Throw New FormatException()
                    Return dt.ToString(Conv.DateFmt, CultureInfo.InvariantCulture)
                Case "nvarchar"
                    Dim s = Conv.ToStr(v)
                    If ci.MaxLen > 0 AndAlso s.Length > ci.MaxLen Then s = s.Substring(0, ci.MaxLen)
                    Return s
                Case Else : Return v
            End Select
        Catch ex As Exception
            If ci.SqlType = "datetime" Then Throw New TsqlError(241, "Conversion failed when converting date and/or time from character string.")
            Throw New TsqlError(245, "Conversion failed when converting the value '" & Conv.ToStr(v) & "' to data type " & ci.SqlType & ".")
        End Try
    End Function

    Public Function Eval(ByVal expr As List(Of Tok), ByVal c As Ctx) As Object
        If expr.Count = 0 Then Return DBNull.Value
        Dim q As New List(Of Tok) From {New Tok("w"c, "SELECT")}
        q.AddRange(expr)
        Dim rs = Query(q, c)
        If rs.Rows.Count = 0 Then Return DBNull.Value
        Return If(rs.Rows(0)(0), DBNull.Value)
    End Function

    Private Function EvalCond(ByVal cond As List(Of Tok), ByVal c As Ctx) As Boolean
        Dim q As New List(Of Tok) From {New Tok("w"c, "SELECT"), New Tok("w"c, "CASE"), New Tok("w"c, "WHEN"), New Tok("p"c, "(")}
        q.AddRange(cond)
        ' 'a ' = 'A': two literals compare as SQL Server's collation does, ignoring case and trailing blanks.
        For k = q.Count - 2 To 5 Step -1
            If q(k).IsP("=") AndAlso q(k - 1).Kind = "s"c AndAlso q(k + 1).Kind = "s"c Then
                Dim bEq = String.Equals(q(k - 1).Text.TrimEnd(" "c), q(k + 1).Text.TrimEnd(" "c), StringComparison.OrdinalIgnoreCase)
                q.RemoveRange(k - 1, 3)
                q.InsertRange(k - 1, {New Tok("n"c, "1"), New Tok("p"c, "="), New Tok("n"c, If(bEq, "1", "0"))})
            End If
        Next
        q.AddRange({New Tok("p"c, ")"), New Tok("w"c, "THEN"), New Tok("n"c, "1"), New Tok("w"c, "ELSE"), New Tok("n"c, "0"), New Tok("w"c, "END")})
        Return Conv.ToLong(Eval(q.Skip(1).ToList(), c)) = 1
    End Function
#End Region

#Region "SQLite"
    Public Function NonQuery(ByVal sSql As String, ByVal c As Ctx) As Integer
        Using cmd = Conn.CreateCommand()
            cmd.CommandText = sSql
            If c IsNot Nothing Then Bind(cmd, c)
            Try
                Return cmd.ExecuteNonQuery()
            Catch ex As SqliteException
                Throw MapError(ex)
            End Try
        End Using
    End Function

    Private Sub Bind(ByVal cmd As SqliteCommand, ByVal c As Ctx)
        For Each m As Match In Regex.Matches(cmd.CommandText, "(?<![@\w])@[A-Za-z_#$][\w#$]*")
            If cmd.Parameters.Contains(m.Value) Then Continue For
            Dim slot As VarSlot = Nothing
            If c.Vars.TryGetValue(m.Value, slot) Then cmd.Parameters.AddWithValue(m.Value, If(slot.Value, DBNull.Value))
        Next
    End Sub

    ' Runs a SELECT and reads it whole; column wire types come from the declared column types, else from the values.
    Public Function Query(ByVal toks As List(Of Tok), ByVal c As Ctx) As ResultSet
        Dim rs As New ResultSet
        Using cmd = Conn.CreateCommand()
            cmd.CommandText = Translate(toks, c)
            Bind(cmd, c)
            Try
                Using rd = cmd.ExecuteReader()
                    Dim decl(rd.FieldCount - 1) As String
                    Dim sch = rd.GetSchemaTable()
                    For i = 0 To rd.FieldCount - 1
                        Dim sTab = Conv.ToStr(sch.Rows(i)("BaseTableName"))
                        Dim sCol = Conv.ToStr(sch.Rows(i)("BaseColumnName"))
                        If sTab <> "" AndAlso sCol <> "" Then decl(i) = DeclOf(sTab, sCol)
                    Next
                    While rd.Read()
                        Dim row(rd.FieldCount - 1) As Object
                        rd.GetValues(row)
                        rs.Rows.Add(row)
                    End While
                    For i = 0 To rd.FieldCount - 1
                        ' An expression without an alias has no name, as SQL Server sends it.
                        Dim sName = rd.GetName(i)
                        If decl(i) Is Nothing AndAlso sName.IndexOfAny("( +-*/'|".ToCharArray()) >= 0 Then sName = ""
                        Dim ci = If(decl(i) Is Nothing, Nothing, ColInfo.FromDecl(sName, decl(i)))
                        If ci Is Nothing Then ci = Infer(sName, rs.Rows, i)
                        If ci.SqlType = "nvarchar" Then ci.MaxLen = If(ci.MaxLen < 0 OrElse rs.Rows.Any(Function(r) TypeOf r(i) Is String AndAlso CStr(r(i)).Length > 4000), -1, 4000)
                        If ci.SqlType = "varbinary" Then ci.MaxLen = -1
                        rs.Cols.Add(ci)
                    Next
                End Using
            Catch ex As SqliteException
                Throw MapError(ex)
            End Try
        End Using
        Return rs
    End Function

    Private Function DeclOf(ByVal sTable As String, ByVal sCol As String) As String
        Dim d As Dictionary(Of String, String) = Nothing
        If Not m_dDecl.TryGetValue(sTable, d) Then
            d = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            Using cmd = Conn.CreateCommand()
                cmd.CommandText = "SELECT name, type FROM pragma_table_info(@t)"
                cmd.Parameters.AddWithValue("@t", sTable)
                Using rd = cmd.ExecuteReader()
                    While rd.Read()
                        d(rd.GetString(0)) = rd.GetString(1)
                    End While
                End Using
            End Using
            m_dDecl(sTable) = d
        End If
        Dim s As String = Nothing
        d.TryGetValue(sCol, s)
        If s = "" Then Return Nothing
        Return s
    End Function

    Private Shared ReadOnly DateRx As New Regex("^\d{4}-\d{2}-\d{2} \d{2}:\d{2}:\d{2}(\.\d+)?$")
    Private Shared Function Infer(ByVal sName As String, ByVal rows As List(Of Object()), ByVal i As Integer) As ColInfo
        Dim bLong = False, bDbl = False, bStr = False, bBlob = False, bDate = True, bBig = False
        For Each r In rows
            Dim v = r(i)
            If TypeOf v Is Long Then
                bLong = True
                If CLng(v) > Integer.MaxValue OrElse CLng(v) < Integer.MinValue Then bBig = True
            ElseIf TypeOf v Is Double Then
                bDbl = True
            ElseIf TypeOf v Is String Then
                bStr = True
                If Not DateRx.IsMatch(CStr(v)) Then bDate = False
            ElseIf TypeOf v Is Byte() Then
                bBlob = True
            End If
        Next
        Dim c As New ColInfo With {.Name = sName}
        If bStr Then
            c.SqlType = If(bDate AndAlso Not bLong AndAlso Not bDbl, "datetime", "nvarchar")
        ElseIf bBlob Then
            c.SqlType = "varbinary"
        ElseIf bDbl Then
            c.SqlType = "float"
        ElseIf bLong Then
            c.SqlType = If(bBig, "bigint", "int")
        Else
            c.SqlType = "nvarchar"
        End If
        Return c
    End Function

    Private Shared Function MapError(ByVal ex As SqliteException) As TsqlError
        Dim s = ex.Message
        Dim m = Regex.Match(s, "no such table: (?:main\.)?([\w#$@]+)")
        If m.Success Then Return New TsqlError(208, "Invalid object name '" & m.Groups(1).Value & "'.", 16, 1)
        m = Regex.Match(s, "no such column: ([\w#$@.]+)")
        If m.Success Then Return New TsqlError(207, "Invalid column name '" & m.Groups(1).Value.Split("."c).Last() & "'.", 16, 1)
        m = Regex.Match(s, "UNIQUE constraint failed: (\w+)\.")
        If m.Success Then Return New TsqlError(2627, "Violation of PRIMARY KEY constraint. Cannot insert duplicate key in object 'dbo." & m.Groups(1).Value & "'.", 14, 1)
        m = Regex.Match(s, "NOT NULL constraint failed: (\w+)\.(\w+)")
        If m.Success Then Return New TsqlError(515, "Cannot insert the value NULL into column '" & m.Groups(2).Value & "', table '" & m.Groups(1).Value & "'; column does not allow nulls.", 16, 2)
        m = Regex.Match(s, "table ""?([^""' ]+)""? already exists")
        If m.Success Then Return New TsqlError(2714, "There is already an object named '" & m.Groups(1).Value & "' in the database.", 16, 6)
        m = Regex.Match(s, "near ""([^""]*)"": syntax error")
        If m.Success Then Return New TsqlError(102, "Incorrect syntax near '" & m.Groups(1).Value & "'.", 15, 1)
        m = Regex.Match(s, "no such function: (\w+)")
        If m.Success Then Return New TsqlError(195, "'" & m.Groups(1).Value & "' is not a recognized built-in function name.", 15, 10)
        Return New TsqlError(50000, s.Replace("SQLite Error ", ""), 16, 1)
    End Function
#End Region
End Class
