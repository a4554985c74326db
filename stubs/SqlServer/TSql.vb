' Stands in for SQL Server: T-SQL text as tokens and statements (the plain subset db/*.sql and the callers use).
Imports System.Text

Public Class Tok
    Public Kind As Char     ' w word, v @variable, s string, n number, q [quoted] name, p punctuation
    Public Text As String
    Public Sub New(ByVal k As Char, ByVal s As String)
        Kind = k : Text = s
    End Sub
    Public ReadOnly Property Up As String
        Get
            Return If(Kind = "w"c, Text.ToUpperInvariant(), "")
        End Get
    End Property
    Public Function IsP(ByVal s As String) As Boolean
        Return Kind = "p"c AndAlso Text = s
    End Function
    Public Overrides Function ToString() As String
        Select Case Kind
            Case "s"c : Return "'" & Text.Replace("'", "''") & "'"
            Case "q"c : Return "[" & Text & "]"
            Case Else : Return Text
        End Select
    End Function
End Class

Public Class Stmt
    Public Kind As String = "simple"   ' simple, block, if, while, try
    Public Toks As List(Of Tok)
    Public Cond As List(Of Tok)
    Public Body As Stmt
    Public ElseBody As Stmt
    Public Items As New List(Of Stmt)
End Class

Public Module TSql
    Public Function Tokenize(ByVal s As String) As List(Of Tok)
        Dim l As New List(Of Tok)
        Dim i = 0
        Dim n = s.Length
        While i < n
            Dim c = s(i)
            If Char.IsWhiteSpace(c) Then
                i += 1
            ElseIf c = "-"c AndAlso i + 1 < n AndAlso s(i + 1) = "-"c Then
                While i < n AndAlso s(i) <> vbLf : i += 1 : End While
            ElseIf c = "/"c AndAlso i + 1 < n AndAlso s(i + 1) = "*"c Then
                Dim e = s.IndexOf("*/", i + 2)
                i = If(e < 0, n, e + 2)
            ElseIf c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso i + 1 < n AndAlso s(i + 1) = "'"c) Then
                If c <> "'"c Then i += 1
                Dim sb As New StringBuilder
                i += 1
                While i < n
                    If s(i) = "'"c Then
                        If i + 1 < n AndAlso s(i + 1) = "'"c Then
                            sb.Append("'"c) : i += 2
                        Else
                            i += 1 : Exit While
                        End If
                    Else
                        sb.Append(s(i)) : i += 1
                    End If
                End While
                l.Add(New Tok("s"c, sb.ToString()))
            ElseIf c = "["c Then
                Dim e = s.IndexOf("]"c, i + 1)
                If e < 0 Then e = n
                l.Add(New Tok("q"c, s.Substring(i + 1, e - i - 1)))
                i = e + 1
            ElseIf c = """"c Then
                Dim e = s.IndexOf(""""c, i + 1)
                If e < 0 Then e = n
                l.Add(New Tok("q"c, s.Substring(i + 1, e - i - 1)))
                i = e + 1
            ElseIf c = "@"c Then
                Dim j = i + 1
                While j < n AndAlso (Char.IsLetterOrDigit(s(j)) OrElse "_@#$".IndexOf(s(j)) >= 0) : j += 1 : End While
                l.Add(New Tok("v"c, s.Substring(i, j - i)))
                i = j
            ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso i + 1 < n AndAlso Char.IsDigit(s(i + 1))) Then
                Dim j = i
                While j < n AndAlso (Char.IsDigit(s(j)) OrElse s(j) = "."c) : j += 1 : End While
                If j < n AndAlso (s(j) = "e"c OrElse s(j) = "E"c) AndAlso j + 1 < n AndAlso (Char.IsDigit(s(j + 1)) OrElse ((s(j + 1) = "-"c OrElse s(j + 1) = "+"c) AndAlso j + 2 < n AndAlso Char.IsDigit(s(j + 2)))) Then
                    j += 2
                    While j < n AndAlso Char.IsDigit(s(j)) : j += 1 : End While
                End If
                l.Add(New Tok("n"c, s.Substring(i, j - i)))
                i = j
            ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "#"c Then
                Dim j = i + 1
                While j < n AndAlso (Char.IsLetterOrDigit(s(j)) OrElse "_#$".IndexOf(s(j)) >= 0) : j += 1 : End While
                l.Add(New Tok("w"c, s.Substring(i, j - i)))
                i = j
            Else
                Dim two = If(i + 1 < n, s.Substring(i, 2), "")
                If two = "<=" OrElse two = ">=" OrElse two = "<>" OrElse two = "!=" OrElse two = "+=" OrElse two = "-=" OrElse two = "||" Then
                    l.Add(New Tok("p"c, two)) : i += 2
                Else
                    l.Add(New Tok("p"c, c.ToString())) : i += 1
                End If
            End If
        End While
        Return l
    End Function

    Friend ReadOnly StartWords As New HashSet(Of String)({"SELECT", "INSERT", "UPDATE", "DELETE", "DECLARE", "SET", "IF", "ELSE", "BEGIN", "END",
        "RETURN", "EXEC", "EXECUTE", "PRINT", "WHILE", "CREATE", "DROP", "TRUNCATE", "ALTER", "RAISERROR", "BREAK", "CONTINUE", "COMMIT", "ROLLBACK"})

    ' Splits tokens into statements: IF/ELSE, WHILE, BEGIN...END, BEGIN TRY...END TRY BEGIN CATCH...END CATCH, and plain ones.
    Public Class Parser
        Private ReadOnly T As List(Of Tok)
        Private I As Integer
        Public Sub New(ByVal toks As List(Of Tok))
            T = toks
        End Sub
        Private Function Up(ByVal k As Integer) As String
            Return If(k < T.Count, T(k).Up, "")
        End Function
        Private Sub SkipSemis()
            While I < T.Count AndAlso T(I).IsP(";") : I += 1 : End While
        End Sub
        Public Function ParseAll() As List(Of Stmt)
            Dim l As New List(Of Stmt)
            Do
                SkipSemis()
                If I >= T.Count Then Exit Do
                l.Add(ParseStmt())
            Loop
            Return l
        End Function
        Private Function ParseStmt() As Stmt
            SkipSemis()
            If I >= T.Count Then Throw New TsqlError(102, "Incorrect syntax near the end of the batch.", 15)
            Select Case Up(I)
                Case "BEGIN"
                    If Up(I + 1) = "TRAN" OrElse Up(I + 1) = "TRANSACTION" Then Return Simple()
                    If Up(I + 1) = "TRY" Then
                        I += 2
                        Dim st As New Stmt With {.Kind = "try"}
                        st.Body = New Stmt With {.Kind = "block", .Items = UntilEnd("TRY")}
                        If Up(I) = "BEGIN" AndAlso Up(I + 1) = "CATCH" Then
                            I += 2
                            st.ElseBody = New Stmt With {.Kind = "block", .Items = UntilEnd("CATCH")}
                        End If
                        Return st
                    End If
                    I += 1
                    Return New Stmt With {.Kind = "block", .Items = UntilEnd("")}
                Case "IF", "WHILE"
                    Dim st As New Stmt With {.Kind = If(Up(I) = "IF", "if", "while")}
                    I += 1
                    st.Cond = Collect(True)
                    st.Body = ParseStmt()
                    SkipSemis()
                    If st.Kind = "if" AndAlso Up(I) = "ELSE" Then
                        I += 1
                        st.ElseBody = ParseStmt()
                    End If
                    Return st
                Case Else
                    Return Simple()
            End Select
        End Function
        Private Function UntilEnd(ByVal sTag As String) As List(Of Stmt)
            Dim l As New List(Of Stmt)
            Do
                SkipSemis()
                If I >= T.Count Then Throw New TsqlError(102, "Incorrect syntax: END expected.", 15)
                If Up(I) = "END" AndAlso (sTag = "" OrElse Up(I + 1) = sTag) Then
                    I += If(sTag = "", 1, 2)
                    Return l
                End If
                l.Add(ParseStmt())
            Loop
        End Function
        Private Function Simple() As Stmt
            Dim st As New Stmt With {.Toks = New List(Of Tok)}
            Dim sFirst = Up(I)
            ' CREATE PROCEDURE/VIEW/FUNCTION/TRIGGER take the rest of the batch.
            If (sFirst = "CREATE" OrElse sFirst = "ALTER") AndAlso {"PROC", "PROCEDURE", "VIEW", "FUNCTION", "TRIGGER"}.Contains(Up(I + 1)) Then
                st.Toks.AddRange(T.Skip(I)) : I = T.Count
                Return st
            End If
            st.Toks.Add(T(I)) : I += 1
            If sFirst = "BEGIN" Then st.Toks.Add(T(I)) : I += 1
            st.Toks.AddRange(Collect(False, sFirst))
            Return st
        End Function
        ' Collects tokens up to the start of the next statement (depth 0, outside CASE).
        Private Function Collect(ByVal bCond As Boolean, Optional ByVal sFirst As String = "") As List(Of Tok)
            Dim l As New List(Of Tok)
            Dim iDepth = 0, iCase = 0
            Dim bSet = False, bBody = False
            While I < T.Count
                Dim tk = T(I)
                If tk.IsP("(") Then
                    iDepth += 1
                ElseIf tk.IsP(")") Then
                    iDepth -= 1
                ElseIf tk.IsP(";") AndAlso iDepth = 0 Then
                    Exit While
                ElseIf tk.Kind = "w"c Then
                    Dim u = tk.Up
                    If u = "VALUES" AndAlso iDepth = 0 Then bBody = True
                    If u = "CASE" Then
                        iCase += 1
                    ElseIf u = "END" AndAlso iCase > 0 Then
                        iCase -= 1
                    ElseIf iDepth = 0 AndAlso iCase = 0 AndAlso StartWords.Contains(u) AndAlso Not (u = "ELSE" AndAlso iCase > 0) Then
                        Dim sPrev = If(l.Count > 0, l(l.Count - 1).Up, "")
                        Dim bGo = False
                        If bCond AndAlso l.Count = 0 Then
                            bGo = True
                        ElseIf sFirst = "WITH" AndAlso (u = "SELECT" OrElse u = "INSERT" OrElse u = "UPDATE" OrElse u = "DELETE") Then
                            sFirst = u : bGo = True
                        ElseIf sFirst = "INSERT" AndAlso (u = "SELECT" OrElse u = "EXEC" OrElse u = "EXECUTE") AndAlso Not bBody Then
                            bBody = True : bGo = True
                        ElseIf u = "SELECT" AndAlso (sPrev = "UNION" OrElse sPrev = "ALL" OrElse sPrev = "EXCEPT" OrElse sPrev = "INTERSECT") Then
                            bGo = True
                        ElseIf sFirst = "UPDATE" AndAlso u = "SET" AndAlso Not bSet Then
                            bSet = True : bGo = True
                        ElseIf sPrev = "ON" AndAlso sFirst <> "SET" AndAlso (u = "DELETE" OrElse u = "UPDATE") Then
                            bGo = True
                        End If
                        If Not bGo Then Exit While
                    End If
                End If
                l.Add(tk) : I += 1
            End While
            Return l
        End Function
    End Class

    ' Splits tokens at depth-0 commas.
    Public Function SplitCommas(ByVal toks As List(Of Tok)) As List(Of List(Of Tok))
        Dim res As New List(Of List(Of Tok))
        Dim cur As New List(Of Tok)
        Dim d = 0
        For Each tk In toks
            If tk.IsP("(") Then d += 1
            If tk.IsP(")") Then d -= 1
            If d = 0 AndAlso tk.IsP(",") Then
                res.Add(cur) : cur = New List(Of Tok)
            Else
                cur.Add(tk)
            End If
        Next
        If cur.Count > 0 Then res.Add(cur)
        Return res
    End Function

    Public Function MatchParen(ByVal toks As List(Of Tok), ByVal iOpen As Integer) As Integer
        Dim d = 0
        For k = iOpen To toks.Count - 1
            If toks(k).IsP("(") Then d += 1
            If toks(k).IsP(")") Then
                d -= 1
                If d = 0 Then Return k
            End If
        Next
        Return toks.Count - 1
    End Function

    Public Function Text(ByVal toks As IEnumerable(Of Tok)) As String
        Return String.Join(" ", toks.Select(Function(x) x.ToString()))
    End Function

    ' "[dbo].[Proc_X]", "xHawkEye..Proc_X" -> "Proc_X"
    Public Function BareName(ByVal s As String) As String
        Dim parts = s.Trim().Split("."c).Where(Function(x) x.Trim() <> "").ToArray()
        If parts.Length = 0 Then Return ""
        Return parts(parts.Length - 1).Trim("["c, "]"c, """"c, " "c)
    End Function

    ' Table/object name from tokens starting at k: [db].[dbo].[x] -> x; returns the index after it.
    Public Function ReadName(ByVal toks As List(Of Tok), ByVal k As Integer, ByRef sName As String) As Integer
        sName = ""
        While k < toks.Count
            If toks(k).Kind = "w"c OrElse toks(k).Kind = "q"c Then
                sName = toks(k).Text : k += 1
                If k < toks.Count AndAlso toks(k).IsP(".") Then
                    k += 1
                    While k < toks.Count AndAlso toks(k).IsP(".") : k += 1 : End While
                    Continue While
                End If
                Exit While
            Else
                Exit While
            End If
        End While
        Return k
    End Function
End Module
