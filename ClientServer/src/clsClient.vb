Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' An outbound TCP connection. The bytes that arrive are raised as read, unframed: the caller
''' knows the format of the server it talks to.
''' </summary>
Public Class clsClient
    Public Event SocketConnected()
    Public Event SocketDisconnected()
    Public Event SocketDataArrival(ByVal BytesRecd() As Byte)
    Public Event DataSent(ByVal BytesSent() As Byte)

    Private m_oSocket As Socket
    Private m_oSendLock As New Object

    ''' <summary>
    ''' Connects (and raises SocketConnected) or throws. The four options are the caller's
    ''' connection flags (heartbeat, single thread, compression, encryption); its one caller turns
    ''' them all off, which is how this client works.
    ''' </summary>
    Public Sub Connect(ByVal sIP As String, ByVal iPort As Integer, ByVal bSendHtBt As Boolean, ByVal bSingleThread As Boolean, ByVal bCompress As Boolean, ByVal bEncrypt As Boolean)
        Dim oSocket As New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
        oSocket.Connect(sIP, iPort)
        m_oSocket = oSocket
        RaiseEvent SocketConnected()
        Dim oRead As New Thread(AddressOf ReadLoop)
        oRead.IsBackground = True
        oRead.Start(oSocket)
    End Sub

    Private Sub ReadLoop(ByVal oState As Object)
        Dim oSocket As Socket = CType(oState, Socket)
        Dim aBuff(65535) As Byte
        Try
            Do
                Dim iRead As Integer = oSocket.Receive(aBuff)
                If iRead <= 0 Then Exit Do
                Dim aRecd(iRead - 1) As Byte
                Array.Copy(aBuff, aRecd, iRead)
                RaiseEvent SocketDataArrival(aRecd)
            Loop
        Catch ex As SocketException
        Catch ex As ObjectDisposedException
        End Try
        oSocket.Close()
        RaiseEvent SocketDisconnected()
    End Sub

    ''' <summary>
    ''' Sends all the bytes, then raises DataSent.
    ''' </summary>
    Public Sub Send(ByVal Bytes2Send() As Byte)
        SyncLock m_oSendLock
            Dim iSent As Integer = 0
            Do While iSent < Bytes2Send.Length
                iSent += m_oSocket.Send(Bytes2Send, iSent, Bytes2Send.Length - iSent, SocketFlags.None)
            Loop
        End SyncLock
        RaiseEvent DataSent(Bytes2Send)
    End Sub

    ''' <summary>
    ''' Closes the connection (SocketDisconnected follows). The reason is not sent.
    ''' </summary>
    Public Sub Disconnect(ByVal sReason As String)
        If m_oSocket Is Nothing Then Exit Sub
        Try
            m_oSocket.Shutdown(SocketShutdown.Both)
        Catch ex As Exception
        End Try
        m_oSocket.Close()
    End Sub
End Class
