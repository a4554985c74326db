' Stands in for SQL Server: the TCP listener and one session per connection (pre-login, login, SQL batch,
' RPC, bulk load, transaction manager requests), each request run against the SQLite engine under one lock.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading

Public Class Session
    Public Spid As Integer
    Public NoCount As Boolean
    Public TranCount As Integer
    Public TempTables As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)   ' #tables, kept per session
    Public BulkTable As String
    Public PacketSize As Integer = 4096
    Public Database As String = "xHawkEye"
End Class

Public Class TdsServer
    Private ReadOnly m_oEngine As Engine
    Private m_iNextSpid As Integer = 51

    Public Sub New(ByVal oEngine As Engine)
        m_oEngine = oEngine
    End Sub

    Public Sub Listen(ByVal iPort As Integer)
        Dim l As New TcpListener(IPAddress.Any, iPort)
        l.Start()
        Console.WriteLine("SqlServer stand-in listening on port " & iPort)
        Do
            Dim c = l.AcceptTcpClient()
            Dim s As New Session With {.Spid = Interlocked.Increment(m_iNextSpid)}
            Dim t As New Thread(Sub() Serve(c, s)) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub

    Private Function ReadMessage(ByVal st As Stream, ByRef iType As Integer, ByRef bReset As Boolean) As Byte()
        Dim ms As New MemoryStream
        Dim hdr(7) As Byte
        bReset = False
        Do
            If Not ReadFull(st, hdr, 8) Then Return Nothing
            iType = hdr(0)
            If (hdr(1) And &H18) <> 0 Then bReset = True
            Dim iLen = (CInt(hdr(2)) << 8) Or hdr(3)
            Dim body(iLen - 9) As Byte
            If iLen > 8 AndAlso Not ReadFull(st, body, iLen - 8) Then Return Nothing
            ms.Write(body, 0, iLen - 8)
            If (hdr(1) And 1) = 1 Then Exit Do
        Loop
        Return ms.ToArray()
    End Function

    Private Shared Function ReadFull(ByVal st As Stream, ByVal a As Byte(), ByVal n As Integer) As Boolean
        Dim iGot = 0
        While iGot < n
            Dim r = st.Read(a, iGot, n - iGot)
            If r <= 0 Then Return False
            iGot += r
        End While
        Return True
    End Function

    Private Sub Send(ByVal st As Stream, ByVal s As Session, ByVal iType As Integer, ByVal data As Byte())
        Dim iMax = Math.Max(512, s.PacketSize) - 8
        Dim iOff = 0
        Dim iPkt = 1
        Do
            Dim n = Math.Min(iMax, data.Length - iOff)
            Dim bLast = iOff + n >= data.Length
            Dim p(n + 7) As Byte
            p(0) = CByte(iType) : p(1) = CByte(If(bLast, 1, 0))
            p(2) = CByte((n + 8) >> 8) : p(3) = CByte((n + 8) And &HFF)
            p(4) = CByte(s.Spid >> 8) : p(5) = CByte(s.Spid And &HFF) : p(6) = CByte(iPkt And &HFF) : p(7) = 0
            Array.Copy(data, iOff, p, 8, n)
            st.Write(p, 0, p.Length)
            iOff += n : iPkt += 1
            If bLast Then Exit Do
        Loop
        st.Flush()
    End Sub

    Private Sub Serve(ByVal c As TcpClient, ByVal s As Session)
        Try
            c.NoDelay = True
            Using st = c.GetStream()
                Do
                    Dim iType As Integer
                    Dim bReset As Boolean
                    Dim msg = ReadMessage(st, iType, bReset)
                    If msg Is Nothing Then Exit Do
                    If bReset Then
                        ' A pooled connection handed out again starts clean (RESETCONNECTION).
                        SyncLock m_oEngine
                            m_oEngine.EndSession(s)
                        End SyncLock
                        s.NoCount = False
                    End If
                    Dim w As New TdsWriter
                    Select Case iType
                        Case &H12 : PreLoginReply(w)
                        Case &H10 : Login(msg, s, w)
                        Case &H6 : w.Done(&HFD, TdsWriter.DONE_ATTN, 0, 0)
                        Case Else
                            SyncLock m_oEngine
                                m_oEngine.Request(iType, msg, s, w)
                            End SyncLock
                    End Select
                    Send(st, s, 4, w.Ms.ToArray())
                Loop
            End Using
        Catch ex As IOException
        Catch ex As Exception
            Console.Error.WriteLine("session " & s.Spid & ": " & ex.ToString())
        Finally
            SyncLock m_oEngine
                m_oEngine.EndSession(s)
            End SyncLock
            c.Close()
        End Try
    End Sub

    ' Pre-login answer: version, no encryption (ENCRYPT_NOT_SUP), no instance, no MARS.
    Private Sub PreLoginReply(ByVal w As TdsWriter)
        Dim opts = New Integer()() {New Integer() {0, 6}, New Integer() {1, 1}, New Integer() {2, 1}, New Integer() {3, 0}, New Integer() {4, 1}}
        Dim iOff = opts.Length * 5 + 1
        For Each o In opts
            w.B(o(0)) : w.B(iOff >> 8) : w.B(iOff) : w.B(o(1) >> 8) : w.B(o(1))
            iOff += o(1)
        Next
        w.B(&HFF)
        w.Bytes(New Byte() {11, 0, &HB, &HB8, 0, 0})   ' version
        w.B(2)                                          ' ENCRYPT_NOT_SUP
        w.B(0)                                          ' instance
        w.B(0)                                          ' MARS off
    End Sub

    ' LOGIN7: any login is accepted; the answer names the database, the packet size and the collation.
    Private Sub Login(ByVal msg As Byte(), ByVal s As Session, ByVal w As TdsWriter)
        Dim r As New TdsReader(msg)
        r.Pos = 8
        Dim iPacket = r.I32()
        If iPacket >= 512 AndAlso iPacket <= 32767 Then s.PacketSize = iPacket
        r.Pos = 68
        Dim ibDb = r.U16()
        Dim cchDb = r.U16()
        If cchDb > 0 Then s.Database = Encoding.Unicode.GetString(msg, ibDb, cchDb * 2)
        w.EnvChange(1, s.Database, "master")
        w.EnvChangeBytes(7, TdsWriter.Collation, New Byte() {})
        w.EnvChange(2, "us_english", "")
        w.LoginAck()
        w.EnvChange(4, s.PacketSize.ToString(), s.PacketSize.ToString())
        w.Done(&HFD, 0, 0, 0)
    End Sub
End Class
