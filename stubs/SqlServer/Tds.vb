' Stands in for SQL Server: the TDS wire format ([MS-TDS]) as the framework's SqlClient speaks it.
' Types on the wire, the token writer (results, errors, return values) and the reader of incoming values.
Imports System.IO
Imports System.Text
Imports System.Numerics

Public Class ColInfo
    Public Name As String = ""
    Public SqlType As String = "nvarchar"   ' int bigint smallint tinyint bit float real decimal money datetime nvarchar varbinary uniqueidentifier
    Public MaxLen As Integer = 4000          ' characters (nvarchar) or bytes (varbinary); -1 = max
    Public Precision As Integer = 18
    Public Scale As Integer = 0

    ' Maps a declared SQL Server type ("varchar(20)", "decimal(18,2)", "INTEGER") to a wire type.
    Public Shared Function FromDecl(ByVal sName As String, ByVal sDecl As String) As ColInfo
        Dim c As New ColInfo With {.Name = sName}
        If sDecl Is Nothing Then sDecl = ""
        Dim s = sDecl.Trim().ToLowerInvariant()
        Dim sArgs As String = ""
        Dim p = s.IndexOf("("c)
        If p >= 0 Then
            sArgs = s.Substring(p + 1).TrimEnd(")"c, " "c).Trim()
            s = s.Substring(0, p).Trim()
        End If
        s = s.Replace(" collate nocase", "").Trim()
        Select Case s
            Case "int", "integer" : c.SqlType = "int"
            Case "bigint" : c.SqlType = "bigint"
            Case "smallint" : c.SqlType = "smallint"
            Case "tinyint" : c.SqlType = "tinyint"
            Case "bit" : c.SqlType = "bit"
            Case "float", "double", "double precision" : c.SqlType = "float"
            Case "real" : c.SqlType = "real"
            Case "decimal", "numeric"
                c.SqlType = "decimal"
                c.Precision = 18 : c.Scale = 0
                If sArgs <> "" Then
                    Dim a = sArgs.Split(","c)
                    c.Precision = CInt(a(0).Trim())
                    If a.Length > 1 Then c.Scale = CInt(a(1).Trim())
                End If
            Case "money", "smallmoney" : c.SqlType = "money"
            Case "datetime", "smalldatetime", "date", "datetime2", "time", "datetimeoffset" : c.SqlType = "datetime"
            Case "char", "varchar", "nchar", "nvarchar", "sysname"
                c.SqlType = "nvarchar"
                If sArgs = "max" Then
                    c.MaxLen = -1
                ElseIf sArgs <> "" Then
                    c.MaxLen = CInt(sArgs)
                ElseIf s = "sysname" Then
                    c.MaxLen = 128
                Else
                    c.MaxLen = 1
                End If
            Case "text", "ntext", "xml" : c.SqlType = "nvarchar" : c.MaxLen = -1
            Case "binary", "varbinary"
                c.SqlType = "varbinary"
                c.MaxLen = If(sArgs = "max", -1, If(sArgs = "", 1, CInt(sArgs)))
            Case "image", "timestamp", "rowversion" : c.SqlType = "varbinary" : c.MaxLen = -1
            Case "uniqueidentifier" : c.SqlType = "uniqueidentifier"
            Case Else : Return Nothing
        End Select
        Return c
    End Function
End Class

' A result set read from SQLite, ready for the wire.
Public Class ResultSet
    Public Cols As New List(Of ColInfo)
    Public Rows As New List(Of Object())
End Class

' Builds the token stream of one response.
Public Class TdsWriter
    Public ReadOnly Ms As New MemoryStream
    Public Const DONE_MORE As Integer = 1, DONE_ERROR As Integer = 2, DONE_INXACT As Integer = 4, DONE_COUNT As Integer = &H10, DONE_ATTN As Integer = &H20
    Public Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}   ' Latin1_General, case-insensitive

    Public Sub B(ByVal v As Integer)
        Ms.WriteByte(CByte(v And &HFF))
    End Sub
    Public Sub U16(ByVal v As Integer)
        B(v) : B(v >> 8)
    End Sub
    Public Sub I32(ByVal v As Integer)
        Ms.Write(BitConverter.GetBytes(v), 0, 4)
    End Sub
    Public Sub U32(ByVal v As UInteger)
        Ms.Write(BitConverter.GetBytes(v), 0, 4)
    End Sub
    Public Sub I64(ByVal v As Long)
        Ms.Write(BitConverter.GetBytes(v), 0, 8)
    End Sub
    Public Sub Bytes(ByVal a As Byte())
        Ms.Write(a, 0, a.Length)
    End Sub
    Public Sub BVarchar(ByVal s As String)
        If s Is Nothing Then s = ""
        B(s.Length) : Bytes(Encoding.Unicode.GetBytes(s))
    End Sub
    Public Sub UsVarchar(ByVal s As String)
        If s Is Nothing Then s = ""
        U16(s.Length) : Bytes(Encoding.Unicode.GetBytes(s))
    End Sub

    ' A token with a USHORT length: the body is written by the action.
    Private Sub WithLength(ByVal iToken As Integer, ByVal body As Action(Of TdsWriter))
        Dim w As New TdsWriter
        body(w)
        B(iToken) : U16(CInt(w.Ms.Length)) : Bytes(w.Ms.ToArray())
    End Sub

    Public Sub EnvChange(ByVal iType As Integer, ByVal sNew As String, ByVal sOld As String)
        WithLength(&HE3, Sub(w)
                             w.B(iType) : w.BVarchar(sNew) : w.BVarchar(sOld)
                         End Sub)
    End Sub
    Public Sub EnvChangeBytes(ByVal iType As Integer, ByVal aNew As Byte(), ByVal aOld As Byte())
        WithLength(&HE3, Sub(w)
                             w.B(iType) : w.B(aNew.Length) : w.Bytes(aNew) : w.B(aOld.Length) : w.Bytes(aOld)
                         End Sub)
    End Sub
    Public Sub LoginAck()
        WithLength(&HAD, Sub(w)
                             w.B(1) : w.Bytes(New Byte() {&H74, 0, 0, 4})
                             w.BVarchar("Microsoft SQL Server") : w.Bytes(New Byte() {11, 0, &HB, &HB8})
                         End Sub)
    End Sub
    Public Sub ErrorToken(ByVal iNumber As Integer, ByVal iState As Integer, ByVal iClass As Integer, ByVal sMsg As String, ByVal sProc As String, ByVal iLine As Integer)
        WithLength(&HAA, Sub(w)
                             w.I32(iNumber) : w.B(iState) : w.B(iClass) : w.UsVarchar(sMsg)
                             w.BVarchar("SqlServer") : w.BVarchar(sProc) : w.I32(iLine)
                         End Sub)
    End Sub
    Public Sub Done(ByVal iToken As Integer, ByVal iStatus As Integer, ByVal iCmd As Integer, ByVal lCount As Long)
        B(iToken) : U16(iStatus) : U16(iCmd) : I64(lCount)
    End Sub
    Public Sub ReturnStatus(ByVal iValue As Integer)
        B(&H79) : I32(iValue)
    End Sub

    Public Sub TypeInfo(ByVal c As ColInfo)
        Select Case c.SqlType
            Case "int" : B(&H26) : B(4)
            Case "bigint" : B(&H26) : B(8)
            Case "smallint" : B(&H26) : B(2)
            Case "tinyint" : B(&H26) : B(1)
            Case "bit" : B(&H68) : B(1)
            Case "float" : B(&H6D) : B(8)
            Case "real" : B(&H6D) : B(4)
            Case "decimal" : B(&H6A) : B(17) : B(c.Precision) : B(c.Scale)
            Case "money" : B(&H6E) : B(8)
            Case "datetime" : B(&H6F) : B(8)
            Case "uniqueidentifier" : B(&H24) : B(16)
            Case "varbinary" : B(&HA5) : U16(If(c.MaxLen < 0 OrElse c.MaxLen > 8000, &HFFFF, c.MaxLen))
            Case Else : B(&HE7) : U16(If(c.MaxLen < 0 OrElse c.MaxLen > 4000, &HFFFF, c.MaxLen * 2)) : Bytes(Collation)
        End Select
    End Sub

    Public Sub ColMetadata(ByVal cols As List(Of ColInfo))
        B(&H81) : U16(cols.Count)
        For Each c In cols
            U32(0) : U16(&H9) : TypeInfo(c) : BVarchar(c.Name)
        Next
    End Sub

    Public Sub Row(ByVal cols As List(Of ColInfo), ByVal vals As Object())
        B(&HD1)
        For i = 0 To cols.Count - 1
            Value(cols(i), vals(i))
        Next
    End Sub

    Public Sub ResultSetTokens(ByVal rs As ResultSet)
        ColMetadata(rs.Cols)
        For Each r In rs.Rows
            Row(rs.Cols, r)
        Next
    End Sub

    Public Sub ReturnValue(ByVal iOrdinal As Integer, ByVal sName As String, ByVal c As ColInfo, ByVal v As Object)
        B(&HAC) : U16(iOrdinal) : BVarchar(sName) : B(1) : U32(0) : U16(&H9) : TypeInfo(c) : Value(c, v)
    End Sub

    ' Writes one value of the column's wire type; values come from SQLite (Long, Double, String, Byte()) or .NET.
    Public Sub Value(ByVal c As ColInfo, ByVal v As Object)
        Dim bNull = v Is Nothing OrElse TypeOf v Is DBNull
        Try
            Select Case c.SqlType
                Case "int", "bigint", "smallint", "tinyint"
                    Dim n = If(c.SqlType = "int", 4, If(c.SqlType = "bigint", 8, If(c.SqlType = "smallint", 2, 1)))
                    If bNull Then B(0) : Return
                    Dim l = Conv.ToLong(v)
                    B(n) : Ms.Write(BitConverter.GetBytes(l), 0, n)
                Case "bit"
                    If bNull Then B(0) : Return
                    B(1) : B(If(Conv.ToLong(v) <> 0, 1, 0))
                Case "float"
                    If bNull Then B(0) : Return
                    B(8) : Bytes(BitConverter.GetBytes(Conv.ToDouble(v)))
                Case "real"
                    If bNull Then B(0) : Return
                    B(4) : Bytes(BitConverter.GetBytes(CSng(Conv.ToDouble(v))))
                Case "decimal"
                    If bNull Then B(0) : Return
                    Dim d = Math.Round(Conv.ToDecimal(v), Math.Min(c.Scale, 28), MidpointRounding.AwayFromZero)
                    Dim bi = New BigInteger(d * CDec(Math.Pow(10, c.Scale)))
                    B(17) : B(If(bi.Sign < 0, 0, 1))
                    Dim a = BigInteger.Abs(bi).ToByteArray()
                    Dim buf(15) As Byte
                    Array.Copy(a, buf, Math.Min(16, a.Length))
                    Bytes(buf)
                Case "money"
                    If bNull Then B(0) : Return
                    Dim l = CLng(Math.Round(Conv.ToDecimal(v) * 10000D))
                    B(8) : I32(CInt(l >> 32)) : U32(CUInt(l And &HFFFFFFFFL))
                Case "datetime"
                    Dim dt As DateTime
                    If bNull OrElse Not Conv.TryDate(v, dt) Then B(0) : Return
                    Dim iDays = CInt((dt.Date - New DateTime(1900, 1, 1)).TotalDays)
                    Dim lTicks = CLng(Math.Round(dt.TimeOfDay.Ticks / 10000.0 * 0.3))
                    If lTicks >= 25920000 Then lTicks = 25919999
                    B(8) : I32(iDays) : U32(CUInt(lTicks))
                Case "uniqueidentifier"
                    Dim g As Guid
                    If bNull OrElse Not Guid.TryParse(v.ToString(), g) Then B(0) : Return
                    B(16) : Bytes(g.ToByteArray())
                Case "varbinary"
                    Dim a As Byte() = If(bNull, Nothing, If(TypeOf v Is Byte(), DirectCast(v, Byte()), Encoding.UTF8.GetBytes(v.ToString())))
                    VarBytes(a, c.MaxLen < 0 OrElse c.MaxLen > 8000)
                Case Else
                    Dim a As Byte() = If(bNull, Nothing, Encoding.Unicode.GetBytes(Conv.ToStr(v)))
                    VarBytes(a, c.MaxLen < 0 OrElse c.MaxLen > 4000)
            End Select
        Catch ex As Exception
            Throw New TsqlError(8114, "Error converting data type to " & c.SqlType & ".")
        End Try
    End Sub

    Private Sub VarBytes(ByVal a As Byte(), ByVal bPlp As Boolean)
        If bPlp Then
            If a Is Nothing Then I64(-1) : Return
            I64(a.Length)
            If a.Length > 0 Then I32(a.Length) : Bytes(a)
            I32(0)
        Else
            If a Is Nothing Then U16(&HFFFF) : Return
            U16(a.Length) : Bytes(a)
        End If
    End Sub
End Class

' Type of an incoming value (RPC parameter or bulk-load column).
Public Class InType
    Public Code As Integer
    Public MaxLen As Integer
    Public Precision As Integer
    Public Scale As Integer
    Public Plp As Boolean

    ' The same value's type as a result column (for RETURNVALUE of output parameters).
    Public Function ToCol() As ColInfo
        Dim c As New ColInfo
        Select Case Code
            Case &H30 : c.SqlType = "tinyint"
            Case &H34 : c.SqlType = "smallint"
            Case &H38 : c.SqlType = "int"
            Case &H7F : c.SqlType = "bigint"
            Case &H26 : c.SqlType = If(MaxLen = 1, "tinyint", If(MaxLen = 2, "smallint", If(MaxLen = 8, "bigint", "int")))
            Case &H32, &H68 : c.SqlType = "bit"
            Case &H3B : c.SqlType = "real"
            Case &H3E : c.SqlType = "float"
            Case &H6D : c.SqlType = If(MaxLen = 4, "real", "float")
            Case &H6A, &H6C, &H37, &H3F : c.SqlType = "decimal" : c.Precision = Math.Max(1, Precision) : c.Scale = Scale
            Case &H3C, &H7A, &H6E : c.SqlType = "money"
            Case &H3A, &H3D, &H6F, &H28, &H29, &H2A, &H2B : c.SqlType = "datetime"
            Case &H24 : c.SqlType = "uniqueidentifier"
            Case &HA5, &HAD, &H22, &H25, &H2D : c.SqlType = "varbinary" : c.MaxLen = If(Plp OrElse Code = &H22, -1, Math.Max(MaxLen, 1))
            Case Else : c.SqlType = "nvarchar" : c.MaxLen = If(Plp OrElse Code = &H23 OrElse Code = &H63, -1, 4000)
        End Select
        Return c
    End Function
End Class

' Reads a received message (after the packets are joined).
Public Class TdsReader
    Public ReadOnly Buf As Byte()
    Public Pos As Integer
    Public Sub New(ByVal a As Byte(), Optional ByVal iPos As Integer = 0)
        Buf = a : Pos = iPos
    End Sub
    Public ReadOnly Property AtEnd As Boolean
        Get
            Return Pos >= Buf.Length
        End Get
    End Property
    Public Function B() As Integer
        Pos += 1 : Return Buf(Pos - 1)
    End Function
    Public Function U16() As Integer
        Pos += 2 : Return BitConverter.ToUInt16(Buf, Pos - 2)
    End Function
    Public Function I32() As Integer
        Pos += 4 : Return BitConverter.ToInt32(Buf, Pos - 4)
    End Function
    Public Function U32() As UInteger
        Pos += 4 : Return BitConverter.ToUInt32(Buf, Pos - 4)
    End Function
    Public Function I64() As Long
        Pos += 8 : Return BitConverter.ToInt64(Buf, Pos - 8)
    End Function
    Public Function Bytes(ByVal n As Integer) As Byte()
        Dim a(n - 1) As Byte
        Array.Copy(Buf, Pos, a, 0, n) : Pos += n
        Return a
    End Function
    Public Function Uni(ByVal nChars As Integer) As String
        Dim s = Encoding.Unicode.GetString(Buf, Pos, nChars * 2)
        Pos += nChars * 2 : Return s
    End Function
    Public Function BVarchar() As String
        Return Uni(B())
    End Function

    Public Function ReadTypeInfo(ByVal bInColMetadata As Boolean) As InType
        Dim t As New InType With {.Code = B()}
        Select Case t.Code
            Case &H1F, &H30, &H32, &H34, &H38, &H3A, &H3B, &H3C, &H3D, &H3E, &H7A, &H7F, &H28
            Case &H24, &H26, &H68, &H6D, &H6E, &H6F : t.MaxLen = B()
            Case &H6A, &H6C, &H37, &H3F : t.MaxLen = B() : t.Precision = B() : t.Scale = B()
            Case &H29, &H2A, &H2B : t.Scale = B()
            Case &HA5, &HAD, &H25, &H2D : t.MaxLen = U16() : t.Plp = (t.MaxLen = &HFFFF)
            Case &HA7, &HAF, &HE7, &HEF, &H27, &H2F
                t.MaxLen = U16() : t.Plp = (t.MaxLen = &HFFFF) : Pos += 5
            Case &H22, &H23, &H63
                t.MaxLen = I32()
                If t.Code <> &H22 Then Pos += 5
                If bInColMetadata Then
                    Dim nParts = B()
                    For i = 1 To nParts : Uni(U16()) : Next
                End If
            Case Else
                Throw New TsqlError(8009, "The incoming tabular data stream (TDS) protocol stream is incorrect: type 0x" & t.Code.ToString("X2") & " is not handled.")
        End Select
        Return t
    End Function

    Private Function Plp() As Byte()
        Dim lTotal = I64()
        If lTotal = -1 Then Return Nothing
        Dim ms As New MemoryStream
        Do
            Dim n = I32()
            If n = 0 Then Exit Do
            ms.Write(Buf, Pos, n) : Pos += n
        Loop
        Return ms.ToArray()
    End Function

    ' Returns Nothing for NULL, else Long, Double, Decimal, DateTime, String, Byte(), Guid.
    Public Function ReadValue(ByVal t As InType, ByVal bBulkRow As Boolean) As Object
        Select Case t.Code
            Case &H1F : Return Nothing
            Case &H30 : Return CLng(B())
            Case &H32 : Return CLng(B())
            Case &H34 : Pos += 2 : Return CLng(BitConverter.ToInt16(Buf, Pos - 2))
            Case &H38 : Return CLng(I32())
            Case &H7F : Return I64()
            Case &H3B : Pos += 4 : Return CDbl(BitConverter.ToSingle(Buf, Pos - 4))
            Case &H3E : Pos += 8 : Return BitConverter.ToDouble(Buf, Pos - 8)
            Case &H3C : Return Money(8)
            Case &H7A : Return Money(4)
            Case &H3D : Return DateTimeVal(8)
            Case &H3A : Return DateTimeVal(4)
        End Select
        Select Case t.Code
            Case &H26, &H68, &H6D, &H6E, &H6F, &H24, &H6A, &H6C, &H37, &H3F, &H28, &H29, &H2A, &H2B
                Dim n = B()
                If n = 0 Then Return Nothing
                Select Case t.Code
                    Case &H26
                        Select Case n
                            Case 1 : Return CLng(B())
                            Case 2 : Pos += 2 : Return CLng(BitConverter.ToInt16(Buf, Pos - 2))
                            Case 4 : Return CLng(I32())
                            Case Else : Return I64()
                        End Select
                    Case &H68 : Return CLng(B())
                    Case &H6D
                        If n = 4 Then Pos += 4 : Return CDbl(BitConverter.ToSingle(Buf, Pos - 4))
                        Pos += 8 : Return BitConverter.ToDouble(Buf, Pos - 8)
                    Case &H6E : Return Money(n)
                    Case &H6F : Return DateTimeVal(n)
                    Case &H24 : Return New Guid(Bytes(16))
                    Case &H28
                        Dim a = Bytes(3)
                        Return New DateTime(1, 1, 1).AddDays(a(0) Or (a(1) << 8) Or (a(2) << 16))
                    Case &H29, &H2A, &H2B
                        Dim nTime = If(t.Scale <= 2, 3, If(t.Scale <= 4, 4, 5))
                        Dim tb = Bytes(nTime)
                        Dim lTime As Long = 0
                        For i = nTime - 1 To 0 Step -1 : lTime = (lTime << 8) Or tb(i) : Next
                        Dim ts = New TimeSpan(lTime * CLng(Math.Pow(10, 7 - t.Scale)))
                        If t.Code = &H29 Then Return New DateTime(1900, 1, 1).Add(ts)
                        Dim a = Bytes(3)
                        If t.Code = &H2B Then Pos += 2
                        Return New DateTime(1, 1, 1).AddDays(a(0) Or (a(1) << 8) Or (a(2) << 16)).Add(ts)
                    Case Else   ' decimal / numeric
                        Dim iSign = B()
                        Dim a = Bytes(n - 1)
                        Dim bi = New BigInteger(a.Concat(New Byte() {0}).ToArray())
                        Dim d = CDec(bi) / CDec(Math.Pow(10, t.Scale))
                        Return If(iSign = 0, -d, d)
                End Select
            Case &HA7, &HAF, &HE7, &HEF, &H27, &H2F, &HA5, &HAD, &H25, &H2D
                Dim a As Byte()
                If t.Plp Then
                    a = Plp()
                Else
                    Dim n = U16()
                    If n = &HFFFF Then Return Nothing
                    a = Bytes(n)
                End If
                If a Is Nothing Then Return Nothing
                Select Case t.Code
                    Case &HE7, &HEF : Return Encoding.Unicode.GetString(a)
                    Case &HA7, &HAF, &H27, &H2F : Return Encoding.Latin1.GetString(a)
                    Case Else : Return a
                End Select
            Case &H22, &H23, &H63
                If bBulkRow Then
                    Dim nPtr = B()
                    If nPtr = 0 Then Return Nothing
                    Pos += nPtr + 8
                End If
                Dim n = I32()
                If n = -1 Then Return Nothing
                Dim a = Bytes(n)
                Return If(t.Code = &H63, Encoding.Unicode.GetString(a), If(t.Code = &H23, Encoding.Latin1.GetString(a), CObj(a)))
        End Select
        Return Nothing
    End Function

    Private Function Money(ByVal n As Integer) As Decimal
        If n = 4 Then Return CDec(I32()) / 10000D
        Dim hi = I32()
        Dim lo = U32()
        Return CDec((CLng(hi) << 32) Or lo) / 10000D
    End Function
    Private Function DateTimeVal(ByVal n As Integer) As DateTime
        If n = 4 Then
            Dim iDays = U16()
            Dim iMin = U16()
            Return New DateTime(1900, 1, 1).AddDays(iDays).AddMinutes(iMin)
        End If
        Dim iD = I32()
        Dim iT = U32()
        Return New DateTime(1900, 1, 1).AddDays(iD).AddTicks(CLng(Math.Round(iT * 10000000.0 / 300.0)))
    End Function
End Class

' Conversions between SQLite values and the wire.
Public Module Conv
    Public Const DateFmt As String = "yyyy-MM-dd HH:mm:ss.fff"
    Private ReadOnly Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

    Public Function ToLong(ByVal v As Object) As Long
        If TypeOf v Is Long Then Return CLng(v)
        If TypeOf v Is Boolean Then Return If(CBool(v), 1, 0)
        If TypeOf v Is String Then
            Dim s = CStr(v).Trim()
            If s.Equals("true", StringComparison.OrdinalIgnoreCase) Then Return 1
            If s.Equals("false", StringComparison.OrdinalIgnoreCase) Then Return 0
            Return CLng(Math.Truncate(Double.Parse(s, Inv)))
        End If
        Return CLng(Math.Truncate(Convert.ToDouble(v, Inv)))
    End Function
    Public Function ToDouble(ByVal v As Object) As Double
        If TypeOf v Is String Then Return Double.Parse(CStr(v).Trim(), Inv)
        Return Convert.ToDouble(v, Inv)
    End Function
    Public Function ToDecimal(ByVal v As Object) As Decimal
        If TypeOf v Is String Then Return Decimal.Parse(CStr(v).Trim(), Globalization.NumberStyles.Float, Inv)
        If TypeOf v Is Double Then Return CDec(Math.Round(CDbl(v), 10))
        Return Convert.ToDecimal(v, Inv)
    End Function
    Public Function ToStr(ByVal v As Object) As String
        If TypeOf v Is Double Then Return CDbl(v).ToString("R", Inv)
        If TypeOf v Is DateTime Then Return CDate(v).ToString(DateFmt, Inv)
        If TypeOf v Is Byte() Then Return Encoding.UTF8.GetString(DirectCast(v, Byte()))
        Return Convert.ToString(v, Inv)
    End Function
    Public Function TryDate(ByVal v As Object, ByRef dt As DateTime) As Boolean
        If TypeOf v Is DateTime Then dt = CDate(v) : Return True
        If TypeOf v Is String Then
            Return DateTime.TryParse(CStr(v), Inv, Globalization.DateTimeStyles.None, dt)
        End If
        If TypeOf v Is Long OrElse TypeOf v Is Double Then
            ' A number is a day count from 1900-01-01, as SQL Server converts it.
            dt = New DateTime(1900, 1, 1).AddDays(Convert.ToDouble(v))
            Return True
        End If
        Return False
    End Function

    ' A .NET value (from the wire) as SQLite stores it.
    Public Function ToSqlite(ByVal v As Object) As Object
        If v Is Nothing OrElse TypeOf v Is DBNull Then Return DBNull.Value
        If TypeOf v Is DateTime Then Return CDate(v).ToString(DateFmt, Inv)
        If TypeOf v Is Decimal Then Return CDbl(CDec(v))
        If TypeOf v Is Boolean Then Return If(CBool(v), 1L, 0L)
        If TypeOf v Is Guid Then Return v.ToString().ToUpperInvariant()
        If TypeOf v Is Integer OrElse TypeOf v Is Short OrElse TypeOf v Is Byte Then Return CLng(v)
        If TypeOf v Is Single Then Return CDbl(CSng(v))
        Return v
    End Function
End Module

' An error as SQL Server reports it (number, class, state, message).
Public Class TsqlError
    Inherits Exception
    Public Number As Integer
    Public ErrClass As Integer
    Public State As Integer
    Public ProcName As String = ""
    Public Sub New(ByVal iNumber As Integer, ByVal sMsg As String, Optional ByVal iClass As Integer = 16, Optional ByVal iState As Integer = 1)
        MyBase.New(sMsg)
        Number = iNumber : ErrClass = iClass : State = iState
    End Sub
End Class
