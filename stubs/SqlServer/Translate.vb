' Stands in for SQL Server: one T-SQL statement as SQLite text ([names], dbo., table hints, TOP n, N'..', + on strings,
' ISNULL/GETDATE/CONVERT/CAST/DATEADD/... as SQLite or registered functions, @@ROWCOUNT and friends).
Imports System.Globalization
Imports System.Text
Imports Microsoft.Data.Sqlite

Partial Public Class Engine
    ' Token rewrites before rendering: TOP n -> LIMIT n, CONVERT/CAST -> convert_('type', x), DATEADD(part, ...) -> dateadd('part', ...),
    ' OBJECT_ID('x') -> (SELECT id FROM sysobjects WHERE name = 'x').
    Public Function Rewrite(ByVal toks0 As List(Of Tok)) As List(Of Tok)
        Dim t As New List(Of Tok)(toks0)
        Dim k = 0
        While k < t.Count
            Dim u = t(k).Up
            If u = "SELECT" Then
                Dim j = k + 1
                If j < t.Count AndAlso (t(j).Up = "DISTINCT" OrElse t(j).Up = "ALL") Then j += 1
                If j < t.Count AndAlso t(j).Up = "TOP" Then
                    Dim nToks As List(Of Tok)
                    Dim iLen As Integer
                    If t(j + 1).IsP("(") Then
                        Dim e = MatchParen(t, j + 1)
                        nToks = t.Skip(j + 2).Take(e - j - 2).ToList()
                        iLen = e - j + 1
                    Else
                        nToks = New List(Of Tok) From {t(j + 1)}
                        iLen = 2
                    End If
                    If j + iLen < t.Count AndAlso t(j + iLen).Up = "PERCENT" Then iLen += 1
                    If j + iLen + 1 < t.Count AndAlso t(j + iLen).Up = "WITH" AndAlso t(j + iLen + 1).Up = "TIES" Then iLen += 2
                    t.RemoveRange(j, iLen)
                    ' The end of this SELECT: the ")" closing its level, or the end of the statement.
                    Dim d = 0
                    Dim e2 = k + 1
                    While e2 < t.Count
                        If t(e2).IsP("(") Then d += 1
                        If t(e2).IsP(")") Then
                            If d = 0 Then Exit While
                            d -= 1
                        End If
                        e2 += 1
                    End While
                    Dim ins As New List(Of Tok) From {New Tok("w"c, "LIMIT")}
                    ins.AddRange(nToks)
                    t.InsertRange(e2, ins)
                End If
            ElseIf (u = "CONVERT" OrElse u = "TRY_CONVERT") AndAlso k + 1 < t.Count AndAlso t(k + 1).IsP("(") Then
                Dim e = MatchParen(t, k + 1)
                Dim j = k + 2
                Dim d = 0
                While j < e AndAlso Not (d = 0 AndAlso t(j).IsP(","))
                    If t(j).IsP("(") Then d += 1
                    If t(j).IsP(")") Then d -= 1
                    j += 1
                End While
                Dim sType = String.Concat(t.Skip(k + 2).Take(j - k - 2).Select(Function(x) x.Text))
                t.RemoveRange(k + 2, j - k - 2)
                t.Insert(k + 2, New Tok("s"c, sType))
                t(k) = New Tok("w"c, "convert_")
            ElseIf (u = "CAST" OrElse u = "TRY_CAST") AndAlso k + 1 < t.Count AndAlso t(k + 1).IsP("(") Then
                Dim e = MatchParen(t, k + 1)
                Dim iAs = -1
                Dim d = 0
                For j = k + 2 To e - 1
                    If t(j).IsP("(") Then d += 1
                    If t(j).IsP(")") Then d -= 1
                    If d = 0 AndAlso t(j).Up = "AS" Then iAs = j
                Next
                If iAs > 0 Then
                    Dim sType = String.Concat(t.Skip(iAs + 1).Take(e - iAs - 1).Select(Function(x) x.Text))
                    Dim expr = t.Skip(k + 2).Take(iAs - k - 2).ToList()
                    t.RemoveRange(k, e - k + 1)
                    Dim ins As New List(Of Tok) From {New Tok("w"c, "convert_"), New Tok("p"c, "("), New Tok("s"c, sType), New Tok("p"c, ",")}
                    ins.AddRange(expr) : ins.Add(New Tok("p"c, ")"))
                    t.InsertRange(k, ins)
                End If
            ElseIf u = "ISNULL" AndAlso k + 3 < t.Count AndAlso t(k + 1).IsP("(") Then
                ' ISNULL takes its first argument's type: after a scalar function returning datetime, ISNULL(dbo.f(x), 0)
                ' gives 1900-01-01, so the replacement is converted to datetime.
                Dim iFn = If(t(k + 2).Up = "DBO" AndAlso t(k + 3).IsP("."), k + 4, k + 2)
                Dim p As ProcDef = Nothing
                If iFn + 1 < t.Count AndAlso t(iFn).Kind = "w"c AndAlso t(iFn + 1).IsP("(") AndAlso m_dFuncs.TryGetValue(t(iFn).Text, p) AndAlso p.ReturnsDecl.ToLowerInvariant().StartsWith("datetime") Then
                    Dim e = MatchParen(t, iFn + 1)
                    If e + 1 < t.Count AndAlso t(e + 1).IsP(",") Then
                        t.Insert(MatchParen(t, k + 1), New Tok("p"c, ")"))
                        t.InsertRange(e + 2, {New Tok("w"c, "CONVERT"), New Tok("p"c, "("), New Tok("w"c, "datetime"), New Tok("p"c, ",")})
                    End If
                End If
            ElseIf (u = "DATEADD" OrElse u = "DATEDIFF" OrElse u = "DATEPART" OrElse u = "DATENAME") AndAlso k + 2 < t.Count AndAlso t(k + 1).IsP("(") AndAlso t(k + 2).Kind = "w"c Then
                t(k + 2) = New Tok("s"c, t(k + 2).Text)
            ElseIf u = "OBJECT_ID" AndAlso k + 2 < t.Count AndAlso t(k + 1).IsP("(") AndAlso t(k + 2).Kind = "s"c Then
                Dim e = MatchParen(t, k + 1)
                Dim sName = BareName(t(k + 2).Text)
                t.RemoveRange(k, e - k + 1)
                t.InsertRange(k, Tokenize("(SELECT id FROM sysobjects WHERE name = '" & sName.Replace("'", "''") & "')"))
            End If
            k += 1
        End While
        Return t
    End Function

    Public Function Translate(ByVal toks0 As List(Of Tok), ByVal c As Ctx) As String
        Dim t = Rewrite(toks0)
        Dim sb As New StringBuilder
        Dim bNoSpace = True
        Dim k = 0
        Dim Emit = Sub(s As String)
                       If Not bNoSpace Then sb.Append(" "c)
                       sb.Append(s)
                       bNoSpace = False
                   End Sub
        While k < t.Count
            Dim tk = t(k)
            Dim nx = If(k + 1 < t.Count, t(k + 1), Nothing)
            Select Case tk.Kind
                Case "q"c
                    Emit("""" & tk.Text.Replace("""", """""") & """")
                Case "s"c
                    Emit("'" & tk.Text.Replace("'", "''") & "'")
                Case "n"c
                    Emit(tk.Text)
                Case "v"c
                    Dim u = tk.Text.ToUpperInvariant()
                    If u.StartsWith("@@") Then
                        Select Case u
                            Case "@@ROWCOUNT" : Emit(If(c Is Nothing, "0", c.RowCount.ToString()))
                            Case "@@IDENTITY" : Emit("last_insert_rowid()")
                            Case "@@TRANCOUNT" : Emit(If(c Is Nothing OrElse c.S Is Nothing, "0", c.S.TranCount.ToString()))
                            Case "@@ERROR" : Emit(If(c Is Nothing, "0", c.ErrNumber.ToString()))
                            Case "@@SPID" : Emit(If(c Is Nothing OrElse c.S Is Nothing, "0", c.S.Spid.ToString()))
                            Case "@@FETCH_STATUS" : Emit("-1")
                            Case "@@SERVERNAME" : Emit("'SqlServer'")
                            Case "@@VERSION" : Emit("'Microsoft SQL Server (stand-in on SQLite)'")
                            Case Else : Emit("NULL")
                        End Select
                    Else
                        If c Is Nothing OrElse Not c.Vars.ContainsKey(tk.Text) Then Throw New TsqlError(137, "Must declare the scalar variable """ & tk.Text & """.", 15, 2)
                        If c.Vars(tk.Text).Decl = "TABLE" Then
                            Emit("""" & TempName(CStr(c.Vars(tk.Text).Value), c) & """")
                        Else
                            Emit(tk.Text)
                        End If
                    End If
                Case "p"c
                    If tk.IsP(".") Then
                        sb.Append("."c) : bNoSpace = True
                    ElseIf tk.IsP("(") AndAlso nx IsNot Nothing AndAlso Hints.Contains(nx.Up) Then
                        k = MatchParen(t, k)
                    ElseIf tk.IsP("+") AndAlso (IsStringy(If(k > 0, t(k - 1), Nothing), c) OrElse IsStringy(nx, c)) Then
                        Emit("||")
                    Else
                        Emit(tk.Text)
                    End If
                Case Else
                    Dim u = tk.Up
                    If nx IsNot Nothing AndAlso nx.IsP(".") Then
                        ' dbo.X, db..X, db.dbo.X -> X ; sys.objects -> sys_objects ; INFORMATION_SCHEMA.TABLES -> information_schema_tables
                        If u = "DBO" Then k += 2 : Continue While
                        If k + 2 < t.Count AndAlso t(k + 2).IsP(".") Then k += 3 : Continue While
                        If k + 3 < t.Count AndAlso t(k + 2).Up = "DBO" AndAlso t(k + 3).IsP(".") Then k += 4 : Continue While
                        If k + 3 < t.Count AndAlso t(k + 2).Up = "SYS" AndAlso t(k + 3).IsP(".") Then k += 2 : Continue While ' db.sys.X -> sys.X
                        If (u = "SYS" OrElse u = "INFORMATION_SCHEMA") AndAlso k + 2 < t.Count Then
                            Emit(u.ToLowerInvariant() & "_" & t(k + 2).Text.ToLowerInvariant())
                            k += 3 : Continue While
                        End If
                    End If
                    If tk.Text.StartsWith("#") Then Emit("""" & TempName(tk.Text, c) & """") : k += 1 : Continue While
                    Dim bCall = nx IsNot Nothing AndAlso nx.IsP("(")
                    If u = "WITH" AndAlso bCall AndAlso k + 2 < t.Count AndAlso Hints.Contains(t(k + 2).Up) Then
                        k = MatchParen(t, k + 1) + 1 : Continue While
                    End If
                    If bCall Then
                        Select Case u
                            Case "ISNULL" : Emit("ifnull")
                            Case "GETDATE", "SYSDATETIME", "CURRENT_TIMESTAMP"
                                Emit("(" & NowSql & ")") : k = MatchParen(t, k + 1) + 1 : Continue While
                            Case "GETUTCDATE"
                                Emit("(strftime('%Y-%m-%d %H:%M:%f','now'))") : k = MatchParen(t, k + 1) + 1 : Continue While
                            Case "SCOPE_IDENTITY", "IDENT_CURRENT"
                                Emit("last_insert_rowid()") : k = MatchParen(t, k + 1) + 1 : Continue While
                            Case "ERROR_MESSAGE"
                                Emit("'" & If(c Is Nothing, "", c.ErrMessage.Replace("'", "''")) & "'") : k = MatchParen(t, k + 1) + 1 : Continue While
                            Case "ERROR_NUMBER"
                                Emit(If(c Is Nothing, "0", c.ErrNumber.ToString())) : k = MatchParen(t, k + 1) + 1 : Continue While
                            Case "SUBSTRING" : Emit("substr")
                            Case "LEFT" : Emit("left_")
                            Case "RIGHT" : Emit("right_")
                            Case "CEILING" : Emit("ceiling_")
                            Case "FLOOR" : Emit("floor_")
                            Case "DATALENGTH" : Emit("length")
                            Case Else : Emit(tk.Text)
                        End Select
                    ElseIf u = "CURRENT_TIMESTAMP" Then
                        Emit("(" & NowSql & ")")
                    Else
                        Emit(tk.Text)
                    End If
            End Select
            k += 1
        End While
        Return sb.ToString()
    End Function

    ' A #table belongs to its session: "#t" of session 53 is the table "#t__53".
    Public Shared Function TempName(ByVal sName As String, ByVal c As Ctx) As String
        If c Is Nothing OrElse c.S Is Nothing OrElse Not sName.StartsWith("#") Then Return sName
        Return sName & "__" & c.S.Spid
    End Function

    Private Shared Function IsStringy(ByVal tk As Tok, ByVal c As Ctx) As Boolean
        If tk Is Nothing Then Return False
        If tk.Kind = "s"c Then Return True
        If tk.Kind = "v"c AndAlso c IsNot Nothing Then
            Dim slot As VarSlot = Nothing
            If c.Vars.TryGetValue(tk.Text, slot) Then
                If TypeOf slot.Value Is String Then Return True
                Dim ci = If(String.IsNullOrEmpty(slot.Decl), Nothing, ColInfo.FromDecl("", slot.Decl))
                Return ci IsNot Nothing AndAlso ci.SqlType = "nvarchar"
            End If
        End If
        Return False
    End Function

#Region "Functions registered on the connection"
    Private Shared Function IsNull(ByVal v As Object) As Boolean
        Return v Is Nothing OrElse TypeOf v Is DBNull
    End Function

    Private Sub RegisterFunctions()
        Conn.CreateFunction(Of Object, Object)("len", Function(a) If(IsNull(a), DBNull.Value, CObj(CLng(Conv.ToStr(a).TrimEnd(" "c).Length))), True)
        Conn.CreateFunction(Of Object, Object, Object)("charindex", Function(f, s) If(IsNull(f) OrElse IsNull(s), DBNull.Value, CObj(CLng(Conv.ToStr(s).IndexOf(Conv.ToStr(f), StringComparison.OrdinalIgnoreCase) + 1))), True)
        Conn.CreateFunction(Of Object, Object, Object, Object)("charindex", Function(f, s, st)
                                                                               If IsNull(f) OrElse IsNull(s) Then Return DBNull.Value
                                                                               Dim iStart = Math.Max(0, CInt(Conv.ToLong(st)) - 1)
                                                                               Dim ss = Conv.ToStr(s)
                                                                               If iStart >= ss.Length Then Return 0L
                                                                               Return CLng(ss.IndexOf(Conv.ToStr(f), iStart, StringComparison.OrdinalIgnoreCase) + 1)
                                                                           End Function, True)
        Conn.CreateFunction(Of Object, Object, Object)("left_", Function(s, n)
                                                                   If IsNull(s) OrElse IsNull(n) Then Return DBNull.Value
                                                                   Dim ss = Conv.ToStr(s)
                                                                   Return ss.Substring(0, Math.Max(0, Math.Min(ss.Length, CInt(Conv.ToLong(n)))))
                                                               End Function, True)
        Conn.CreateFunction(Of Object, Object, Object)("right_", Function(s, n)
                                                                    If IsNull(s) OrElse IsNull(n) Then Return DBNull.Value
                                                                    Dim ss = Conv.ToStr(s)
                                                                    Dim l = Math.Max(0, Math.Min(ss.Length, CInt(Conv.ToLong(n))))
                                                                    Return ss.Substring(ss.Length - l)
                                                                End Function, True)
        Conn.CreateFunction(Of Object, Object)("ceiling_", Function(a) If(IsNull(a), DBNull.Value, CObj(Math.Ceiling(Conv.ToDouble(a)))), True)
        Conn.CreateFunction(Of Object, Object)("floor_", Function(a) If(IsNull(a), DBNull.Value, CObj(Math.Floor(Conv.ToDouble(a)))), True)
        Conn.CreateFunction(Of Object, Object, Object)("power", Function(a, b) If(IsNull(a) OrElse IsNull(b), DBNull.Value, CObj(Math.Pow(Conv.ToDouble(a), Conv.ToDouble(b)))), True)
        Conn.CreateFunction(Of Object, Object, Object)("replicate", Function(s, n) If(IsNull(s) OrElse IsNull(n), DBNull.Value, CObj(String.Concat(Enumerable.Repeat(Conv.ToStr(s), CInt(Math.Max(0, Conv.ToLong(n))))))), True)
        Conn.CreateFunction(Of Object, Object)("space", Function(n) If(IsNull(n), DBNull.Value, CObj(New String(" "c, CInt(Math.Max(0, Conv.ToLong(n)))))), True)
        Conn.CreateFunction(Of Object, Object)("isnumeric", Function(a)
                                                                Dim d As Double
                                                                Return If(Not IsNull(a) AndAlso Double.TryParse(Conv.ToStr(a), NumberStyles.Float, CultureInfo.InvariantCulture, d), 1L, 0L)
                                                            End Function, True)
        Conn.CreateFunction(Of Object, Object, Object)("parsename", Function(s, n)
                                                                       If IsNull(s) OrElse IsNull(n) Then Return DBNull.Value
                                                                       Dim a = Conv.ToStr(s).Split("."c)
                                                                       Dim i = a.Length - CInt(Conv.ToLong(n))
                                                                       Return If(i < 0 OrElse i >= a.Length, DBNull.Value, CObj(a(i)))
                                                                   End Function, True)
        Conn.CreateFunction(Of Object)("newid", Function() Guid.NewGuid().ToString().ToUpperInvariant(), False)
        Conn.CreateFunction(Of Object, Object)("year", Function(a) DatePartOf("year", a), True)
        Conn.CreateFunction(Of Object, Object)("month", Function(a) DatePartOf("month", a), True)
        Conn.CreateFunction(Of Object, Object)("day", Function(a) DatePartOf("day", a), True)
        Conn.CreateFunction(Of Object, Object, Object)("datepart", Function(p, a) DatePartOf(Conv.ToStr(p), a), True)
        Conn.CreateFunction(Of Object, Object, Object)("datename", Function(p, a)
                                                                      Dim dt As DateTime
                                                                      If IsNull(a) OrElse Not Conv.TryDate(a, dt) Then Return DBNull.Value
                                                                      Select Case Conv.ToStr(p).ToLowerInvariant()
                                                                          Case "month", "mm", "m" : Return dt.ToString("MMMM", CultureInfo.InvariantCulture)
                                                                          Case "weekday", "dw" : Return dt.ToString("dddd", CultureInfo.InvariantCulture)
                                                                          Case Else : Return Conv.ToStr(DatePartOf(Conv.ToStr(p), a))
                                                                      End Select
                                                                  End Function, True)
        Conn.CreateFunction(Of Object, Object, Object, Object)("dateadd", AddressOf DateAdd, True)
        Conn.CreateFunction(Of Object, Object, Object, Object)("datediff", AddressOf DateDiff, True)
        Conn.CreateFunction(Of Object, Object, Object)("convert_", Function(ty, v) ConvertTo(Conv.ToStr(ty), v, 0), True)
        Conn.CreateFunction(Of Object, Object, Object, Object)("convert_", Function(ty, v, st) ConvertTo(Conv.ToStr(ty), v, If(IsNull(st), 0, CInt(Conv.ToLong(st)))), True)
    End Sub

    Private Shared Function DatePartOf(ByVal sPart As String, ByVal a As Object) As Object
        Dim dt As DateTime
        If IsNull(a) OrElse Not Conv.TryDate(a, dt) Then Return DBNull.Value
        Select Case sPart.ToLowerInvariant()
            Case "year", "yy", "yyyy" : Return CLng(dt.Year)
            Case "quarter", "qq", "q" : Return CLng((dt.Month - 1) \ 3 + 1)
            Case "month", "mm", "m" : Return CLng(dt.Month)
            Case "dayofyear", "dy", "y" : Return CLng(dt.DayOfYear)
            Case "day", "dd", "d" : Return CLng(dt.Day)
            Case "week", "wk", "ww" : Return CLng(CultureInfo.InvariantCulture.Calendar.GetWeekOfYear(dt, CalendarWeekRule.FirstDay, DayOfWeek.Sunday))
            Case "weekday", "dw" : Return CLng(dt.DayOfWeek) + 1
            Case "hour", "hh" : Return CLng(dt.Hour)
            Case "minute", "mi", "n" : Return CLng(dt.Minute)
            Case "second", "ss", "s" : Return CLng(dt.Second)
            Case "millisecond", "ms" : Return CLng(dt.Millisecond)
            Case Else : Throw New TsqlError(155, "'" & sPart & "' is not a recognized datepart option.", 15)
        End Select
    End Function

    Private Shared Function DateAdd(ByVal p As Object, ByVal n As Object, ByVal a As Object) As Object
        Dim dt As DateTime
        If IsNull(a) OrElse IsNull(n) OrElse Not Conv.TryDate(a, dt) Then Return DBNull.Value
        Dim d = Conv.ToDouble(n)
        Dim i = CInt(Math.Truncate(d))
        Select Case Conv.ToStr(p).ToLowerInvariant()
            Case "year", "yy", "yyyy" : dt = dt.AddYears(i)
            Case "quarter", "qq", "q" : dt = dt.AddMonths(3 * i)
            Case "month", "mm", "m" : dt = dt.AddMonths(i)
            Case "day", "dd", "d", "dayofyear", "dy", "y", "weekday", "dw" : dt = dt.AddDays(i)
            Case "week", "wk", "ww" : dt = dt.AddDays(7 * i)
            Case "hour", "hh" : dt = dt.AddHours(i)
            Case "minute", "mi", "n" : dt = dt.AddMinutes(i)
            Case "second", "ss", "s" : dt = dt.AddSeconds(i)
            Case "millisecond", "ms" : dt = dt.AddMilliseconds(i)
        End Select
        Return dt.ToString(Conv.DateFmt, CultureInfo.InvariantCulture)
    End Function

    ' Counts the boundaries crossed, as SQL Server's DATEDIFF does.
    Private Shared Function DateDiff(ByVal p As Object, ByVal a As Object, ByVal b As Object) As Object
        Dim d1, d2 As DateTime
        If IsNull(a) OrElse IsNull(b) OrElse Not Conv.TryDate(a, d1) OrElse Not Conv.TryDate(b, d2) Then Return DBNull.Value
        Select Case Conv.ToStr(p).ToLowerInvariant()
            Case "year", "yy", "yyyy" : Return CLng(d2.Year - d1.Year)
            Case "quarter", "qq", "q" : Return CLng((d2.Year - d1.Year) * 4 + (d2.Month - 1) \ 3 - (d1.Month - 1) \ 3)
            Case "month", "mm", "m" : Return CLng((d2.Year - d1.Year) * 12 + d2.Month - d1.Month)
            Case "week", "wk", "ww" : Return CLng(Math.Floor((d2.Date.AddDays(-CInt(d2.DayOfWeek)) - d1.Date.AddDays(-CInt(d1.DayOfWeek))).TotalDays / 7))
            Case "hour", "hh" : Return CLng(Math.Floor((d2.Date.AddHours(d2.Hour) - d1.Date.AddHours(d1.Hour)).TotalHours))
            Case "minute", "mi", "n" : Return CLng(Math.Floor((New DateTime(d2.Year, d2.Month, d2.Day, d2.Hour, d2.Minute, 0) - New DateTime(d1.Year, d1.Month, d1.Day, d1.Hour, d1.Minute, 0)).TotalMinutes))
            Case "second", "ss", "s" : Return CLng(Math.Floor((New DateTime(d2.Year, d2.Month, d2.Day, d2.Hour, d2.Minute, d2.Second) - New DateTime(d1.Year, d1.Month, d1.Day, d1.Hour, d1.Minute, d1.Second)).TotalSeconds))
            Case "millisecond", "ms" : Return CLng((d2 - d1).TotalMilliseconds)
            Case Else : Return CLng((d2.Date - d1.Date).TotalDays)
        End Select
    End Function

    ' CONVERT(type, value[, style]) and CAST(value AS type).
    Private Shared Function ConvertTo(ByVal sType As String, ByVal v As Object, ByVal iStyle As Integer) As Object
        If IsNull(v) Then Return DBNull.Value
        Dim ci = ColInfo.FromDecl("", sType)
        If ci Is Nothing Then Return v
        Dim inv = CultureInfo.InvariantCulture
        Try
            Select Case ci.SqlType
                Case "int", "bigint", "smallint", "tinyint", "bit"
                    Dim l = Conv.ToLong(v)
                    Return If(ci.SqlType = "bit", If(l <> 0, 1L, 0L), l)
                Case "float", "real", "money" : Return Conv.ToDouble(v)
                Case "decimal" : Return CDbl(Math.Round(Conv.ToDecimal(v), Math.Min(ci.Scale, 28), MidpointRounding.AwayFromZero))
                Case "datetime"
                    Dim dt As DateTime
                    Dim s = Conv.ToStr(v).Trim()
                    Dim fmt = StyleFormat(iStyle)
                    If TypeOf v Is String AndAlso fmt IsNot Nothing AndAlso DateTime.TryParseExact(s, fmt, inv, DateTimeStyles.AllowWhiteSpaces, dt) Then
                    ElseIf Not Conv.TryDate(v, dt) Then
                        Throw New TsqlError(241, "Conversion failed when converting date and/or time from character string.")
                    End If
                    If sType.ToLowerInvariant().StartsWith("date") AndAlso Not sType.ToLowerInvariant().StartsWith("datetime") Then dt = dt.Date
                    Return dt.ToString(Conv.DateFmt, inv)
                Case "nvarchar"
                    Dim s As String
                    Dim dt As DateTime
                    If TypeOf v Is String AndAlso iStyle <> 0 AndAlso DateRx.IsMatch(CStr(v)) AndAlso Conv.TryDate(v, dt) Then
                        s = dt.ToString(If(StyleFormat(iStyle), Conv.DateFmt), inv)
                    ElseIf TypeOf v Is Double Then
                        s = CDbl(v).ToString("0.##########", inv)
                    Else
                        s = Conv.ToStr(v)
                    End If
                    If ci.MaxLen > 0 AndAlso s.Length > ci.MaxLen Then s = s.Substring(0, ci.MaxLen)
                    Return s
                Case Else : Return v
            End Select
        Catch e As TsqlError
            Throw
        Catch ex As Exception
            Throw New TsqlError(245, "Conversion failed when converting the value '" & Conv.ToStr(v) & "' to data type " & sType & ".")
        End Try
    End Function

    Private Shared Function StyleFormat(ByVal iStyle As Integer) As String
        Select Case iStyle
            Case 101 : Return "MM/dd/yyyy"
            Case 103 : Return "dd/MM/yyyy"
            Case 104 : Return "dd.MM.yyyy"
            Case 105 : Return "dd-MM-yyyy"
            Case 106 : Return "dd MMM yyyy"
            Case 107 : Return "MMM dd, yyyy"
            Case 108 : Return "HH:mm:ss"
            Case 110 : Return "MM-dd-yyyy"
            Case 111 : Return "yyyy/MM/dd"
            Case 112 : Return "yyyyMMdd"
            Case 13, 113 : Return "dd MMM yyyy HH:mm:ss:fff"
            Case 20, 120 : Return "yyyy-MM-dd HH:mm:ss"
            Case 21, 121 : Return "yyyy-MM-dd HH:mm:ss.fff"
            Case 23 : Return "yyyy-MM-dd"
            Case Else : Return Nothing
        End Select
    End Function
#End Region
End Class
