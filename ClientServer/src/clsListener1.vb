Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports System.Threading

''' <summary>
''' The TCP server. Each accepted connection gets a SocketID; the bytes a client sends are split
''' at each MSG_HEADER into messages, raised as ProcessDataPacket(SocketID, payload, MsgCd).
''' Events are raised on the listener's own threads.
''' </summary>
Public Class clsListener1
    Public Event ListeningStarted()
    Public Event ListeningStopped()
    Public Event onConnectionAccept(ByVal SocketID As Integer)
    Public Event onSocketDisconnected(ByVal SocketID As Integer)
    ''' <summary>
    ''' Every chunk as read from the socket, before it is split into messages.
    ''' </summary>
    Public Event onDataArrival(ByVal SocketID As Integer, ByVal BytesRecd() As Byte)
    Public Event OnError(ByVal ex As Exception, ByVal AuxMsg As String)
    Public Event ProcessDataPacket(ByVal SocketID As Integer, ByVal Bytes2Process() As Byte, ByVal MsgCd As UShort)

    Private m_iPort As Integer
    Private m_oListener As TcpListener
    Private m_htSockets As New Dictionary(Of Integer, clsListenerItem)
    Private m_iLastSocketID As Integer
    Private m_bRaiseDataArrival As Boolean
    Private m_iHtBtSecs As Integer
    Private m_oHtBtTimer As Timer
    Private m_htFiles As New Dictionary(Of String, FileDet)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' When True, every iHtBtSecs seconds each client gets a bare MSG_HEADER with MsgCd 0.
    ''' </summary>
    Public Property SendHtBt As Boolean
    ''' <summary>
    ''' True: a client's messages are raised one after another on its reading thread, in the order
    ''' sent. False: each message is raised on a thread-pool thread.
    ''' </summary>
    Public Property SingleThread As Boolean
    ''' <summary>
    ''' The server's "allow EXE update" setting, kept for the version check.
    ''' </summary>
    Public Property AllowEXEUpdate As Boolean

    Public Sub New(ByVal sPort As String, ByVal bSendHtBt As Boolean, ByVal bSingleThread As Boolean, ByVal bRaiseDataArrival As Boolean, ByVal bAllowEXEUpdate As Boolean, ByVal iHtBtSecs As Integer)
        m_iPort = CInt(sPort)
        SendHtBt = bSendHtBt
        SingleThread = bSingleThread
        m_bRaiseDataArrival = bRaiseDataArrival
        AllowEXEUpdate = bAllowEXEUpdate
        m_iHtBtSecs = iHtBtSecs
    End Sub

#Region " Listening "
    Public Sub Start()
        If m_oListener IsNot Nothing Then Exit Sub
        m_oListener = New TcpListener(IPAddress.Any, m_iPort)
        m_oListener.Start()
        Dim oAccept As New Thread(AddressOf AcceptLoop)
        oAccept.IsBackground = True
        oAccept.Start(m_oListener)
        If m_iHtBtSecs > 0 Then m_oHtBtTimer = New Timer(AddressOf SendHeartBeat, Nothing, m_iHtBtSecs * 1000, m_iHtBtSecs * 1000)
        RaiseEvent ListeningStarted()
    End Sub

    ''' <summary>
    ''' Stops accepting and closes every connected client (each raises onSocketDisconnected).
    ''' </summary>
    Public Sub StopListening()
        If m_oListener Is Nothing Then Exit Sub
        Dim oListener As TcpListener = m_oListener
        m_oListener = Nothing
        oListener.Stop()
        If m_oHtBtTimer IsNot Nothing Then m_oHtBtTimer.Dispose()
        m_oHtBtTimer = Nothing
        For Each oItem As clsListenerItem In GetItems()
            oItem.Close("Server stopped")
        Next
        RaiseEvent ListeningStopped()
    End Sub

    Private Sub AcceptLoop(ByVal oState As Object)
        Dim oListener As TcpListener = CType(oState, TcpListener)
        Do
            Dim oSocket As Socket
            Try
                oSocket = oListener.AcceptSocket()
            Catch ex As Exception
                ' Stop ends AcceptSocket with an exception; anything else is reported.
                If oListener Is m_oListener Then RaiseEvent OnError(ex, "AcceptSocket")
                Exit Do
            End Try
            Dim oItem As New clsListenerItem(Interlocked.Increment(m_iLastSocketID), oSocket)
            SyncLock m_htSockets
                m_htSockets.Add(oItem.SocketID, oItem)
            End SyncLock
            RaiseEvent onConnectionAccept(oItem.SocketID)
            Dim oRead As New Thread(AddressOf ReadLoop)
            oRead.IsBackground = True
            oRead.Start(oItem)
        Loop
    End Sub
#End Region

#Region " Receiving "
    Private Sub ReadLoop(ByVal oState As Object)
        Dim oItem As clsListenerItem = CType(oState, clsListenerItem)
        Dim aBuff(65535) As Byte
        Dim aPending() As Byte = New Byte() {}
        Try
            Do
                Dim iRead As Integer = oItem.Socket.Receive(aBuff)
                If iRead <= 0 Then Exit Do
                Dim aRecd(iRead - 1) As Byte
                Array.Copy(aBuff, aRecd, iRead)
                If m_bRaiseDataArrival Then RaiseEvent onDataArrival(oItem.SocketID, aRecd)
                aPending = SplitPackets(oItem.SocketID, AddUp(aPending, aRecd))
                If aPending Is Nothing Then Exit Do
            Loop
        Catch ex As SocketException
            ' The client went away or the socket was closed here.
        Catch ex As ObjectDisposedException
        Catch ex As Exception
            RaiseEvent OnError(ex, "Receive on socket " & oItem.SocketID)
        End Try
        RemoveSocket(oItem.SocketID)
    End Sub

    ''' <summary>
    ''' Raises each whole message in the bytes and returns the bytes of an unfinished one. A
    ''' header whose MsgLen is shorter than the header itself can't be framed: Nothing is returned
    ''' and the connection is dropped.
    ''' </summary>
    Private Function SplitPackets(ByVal iSocketID As Integer, ByVal aBytes() As Byte) As Byte()
        Dim iHdrSize As Integer = Marshal.SizeOf(GetType(MSG_HEADER))
        Do While aBytes.Length >= iHdrSize
            Dim aHdr(iHdrSize - 1) As Byte
            Array.Copy(aBytes, aHdr, iHdrSize)
            Dim stHdr As MSG_HEADER = CType(Bytes2Struct(aHdr, GetType(MSG_HEADER)), MSG_HEADER)
            If stHdr.MsgLen < iHdrSize Then
                RaiseEvent OnError(New InvalidOperationException("Bad message length " & stHdr.MsgLen), "Socket " & iSocketID)
                Return Nothing
            End If
            If aBytes.Length < stHdr.MsgLen Then Exit Do
            Dim aPayLoad(stHdr.MsgLen - iHdrSize - 1) As Byte
            Array.Copy(aBytes, iHdrSize, aPayLoad, 0, aPayLoad.Length)
            aBytes = ChopOff(aBytes, stHdr.MsgLen)
            If SingleThread Then
                RaisePacket(iSocketID, aPayLoad, stHdr.MsgCd)
            Else
                Dim iMsgCd As UShort = stHdr.MsgCd
                ThreadPool.QueueUserWorkItem(Sub() RaisePacket(iSocketID, aPayLoad, iMsgCd))
            End If
        Loop
        Return aBytes
    End Function

    Private Sub RaisePacket(ByVal iSocketID As Integer, ByVal aPayLoad() As Byte, ByVal iMsgCd As UShort)
        Try
            RaiseEvent ProcessDataPacket(iSocketID, aPayLoad, iMsgCd)
        Catch ex As Exception
            RaiseEvent OnError(ex, "ProcessDataPacket " & iMsgCd)
        End Try
    End Sub

    Private Sub RemoveSocket(ByVal iSocketID As Integer)
        Dim oItem As clsListenerItem = Nothing
        SyncLock m_htSockets
            If m_htSockets.TryGetValue(iSocketID, oItem) Then m_htSockets.Remove(iSocketID)
        End SyncLock
        If oItem Is Nothing Then Exit Sub
        oItem.Close("Disconnected")
        RaiseEvent onSocketDisconnected(iSocketID)
    End Sub
#End Region

#Region " Clients "
    ''' <summary>
    ''' The connected client with this SocketID, or Nothing.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal SocketID As Integer) As clsListenerItem
        Get
            Dim oItem As clsListenerItem = Nothing
            SyncLock m_htSockets
                m_htSockets.TryGetValue(SocketID, oItem)
            End SyncLock
            Return oItem
        End Get
    End Property

    Public Function Exists(ByVal SocketID As Integer) As Boolean
        SyncLock m_htSockets
            Return m_htSockets.ContainsKey(SocketID)
        End SyncLock
    End Function

    Public ReadOnly Property Count As Integer
        Get
            SyncLock m_htSockets
                Return m_htSockets.Count
            End SyncLock
        End Get
    End Property

    Public Sub Close(ByVal SocketID As Integer)
        Dim oItem As clsListenerItem = Item(SocketID)
        If oItem IsNot Nothing Then oItem.Close("Closed by server")
    End Sub

    ''' <summary>
    ''' Sends the bytes as they are to the client; False when it is not connected or the send fails.
    ''' </summary>
    Public Function Send(ByVal SocketID As Integer, ByVal Bytes2Send() As Byte) As Boolean
        Dim oItem As clsListenerItem = Item(SocketID)
        If oItem Is Nothing Then Return False
        Try
            Return oItem.Send(Bytes2Send)
        Catch ex As Exception
            RaiseEvent OnError(ex, "Send to socket " & SocketID)
            Return False
        End Try
    End Function

    Private Function GetItems() As List(Of clsListenerItem)
        SyncLock m_htSockets
            Return New List(Of clsListenerItem)(m_htSockets.Values)
        End SyncLock
    End Function

    Private Sub SendHeartBeat(ByVal oState As Object)
        If Not SendHtBt Then Exit Sub
        Dim stHdr As New MSG_HEADER
        stHdr.MsgLen = Marshal.SizeOf(stHdr)
        Dim aHtBt() As Byte = Struct2Bytes(stHdr)
        For Each oItem As clsListenerItem In GetItems()
            Send(oItem.SocketID, aHtBt)
        Next
    End Sub
#End Region

#Region " Client files "
    ''' <summary>
    ''' Reads the version and write time of every file in the folder the server hands its clients
    ''' (the client EXE and its files); getFileDetails answers from this list.
    ''' </summary>
    Public Sub PerformServerOperation(ByVal sPath As String)
        Dim htFiles As New Dictionary(Of String, FileDet)(StringComparer.OrdinalIgnoreCase)
        If IO.Directory.Exists(sPath) Then
            For Each sFile As String In IO.Directory.GetFiles(sPath)
                Dim oDet As New FileDet
                oDet.Version = FileVersionInfo.GetVersionInfo(sFile).FileVersion
                If oDet.Version Is Nothing Then oDet.Version = ""
                oDet.ModfDate = IO.File.GetLastWriteTime(sFile)
                htFiles(IO.Path.GetFileName(sFile)) = oDet
            Next
        End If
        m_htFiles = htFiles
    End Sub

    ''' <summary>
    ''' The details PerformServerOperation read for the file; an empty version when it has none.
    ''' </summary>
    Public Function getFileDetails(ByVal sFileName As String) As FileDet
        Dim oDet As FileDet = Nothing
        If Not m_htFiles.TryGetValue(sFileName, oDet) Then oDet.Version = ""
        Return oDet
    End Function
#End Region
End Class

''' <summary>
''' One connected client of clsListener1.
''' </summary>
Public Class clsListenerItem
    Private m_iSocketID As Integer
    Private m_oSocket As Socket
    Private m_sPublicIP As String
    Private m_oSendLock As New Object

    Friend Sub New(ByVal iSocketID As Integer, ByVal oSocket As Socket)
        m_iSocketID = iSocketID
        m_oSocket = oSocket
        m_sPublicIP = CType(oSocket.RemoteEndPoint, IPEndPoint).Address.ToString
    End Sub

    Public ReadOnly Property SocketID As Integer
        Get
            Return m_iSocketID
        End Get
    End Property

    Friend ReadOnly Property Socket As Socket
        Get
            Return m_oSocket
        End Get
    End Property

    ''' <summary>
    ''' The address the client connects from.
    ''' </summary>
    Public ReadOnly Property PublicIP As String
        Get
            Return m_sPublicIP
        End Get
    End Property

    ''' <summary>
    ''' Sends all the bytes; sends from several threads don't interleave.
    ''' </summary>
    Public Function Send(ByVal Bytes2Send() As Byte) As Boolean
        SyncLock m_oSendLock
            Dim iSent As Integer = 0
            Do While iSent < Bytes2Send.Length
                iSent += m_oSocket.Send(Bytes2Send, iSent, Bytes2Send.Length - iSent, SocketFlags.None)
            Loop
        End SyncLock
        Return True
    End Function

    ''' <summary>
    ''' Drops the connection; the listener then raises onSocketDisconnected once. The reason is
    ''' not sent: the wire has no message for it.
    ''' </summary>
    Public Sub Close(ByVal sReason As String)
        Try
            m_oSocket.Shutdown(SocketShutdown.Both)
        Catch ex As Exception
        End Try
        m_oSocket.Close()
    End Sub
End Class
