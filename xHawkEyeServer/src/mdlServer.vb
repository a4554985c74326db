' Runs the TCP side of the server: it starts and stops one shared listener, reacts to its
' connection, disconnection, error and packet events, and sends framed replies to clients.
' Outgoing data flows from the Send helpers through SendData2Clients, which serializes a
' structure, to SendMsg2Client, which prefixes a MSG_HEADER, and then to Send2Client, which writes
' only to socket IDs the listener reports as existing. Connection events update the log, the
' client grid and the server form's client details. Incoming packets are forwarded to
' ProcessBytesRes together with their message code.
Imports System
Imports System.Runtime.InteropServices
Imports ClassLibrary
Imports xHawkEyeStructures
Imports xHawkEyeStructures.mdlStructures
Imports ClientServer


Public Module mdlServer

    Public WithEvents g_oServer As clsListener1
    Public WithEvents g_oBCast As clsUDPClient

    Private htCfdBytes As Hashtable

    Public Function StartServer(ByVal pPort As String) As Boolean
        Try
            ' The listener is created on the first start only and reused afterwards, and its
            ' EXE-update flag is read from the server form's checkbox at that moment. Heartbeats
            ' are switched off and single-thread mode on before Start is called.
            If IsNothing(g_oServer) Then g_oServer = New ClientServer.clsListener1(pPort, True, True, True, mdlCommon.g_oFrmServer.chkAllowEXEUpdate.Checked, 2)
            g_oServer.SendHtBt = False
            g_oServer.SingleThread = True
            g_oServer.Start()
            StartServer = True
        Catch ex As Exception
            ErrorLog(ex)
            Return False
        End Try
    End Function

    Public Function StopServer() As Boolean
        Try
            g_oServer.StopListening()
            ' A UDP client is created here if none exists, so that Disconnect always has an object
            ' to act on.
            If IsNothing(g_oBCast) Then g_oBCast = New ClientServer.clsUDPClient
            g_oBCast.Disconnect()
            StopServer = True
        Catch ex As Exception
            ErrorLog(ex)
            Return False
        End Try
    End Function

    Public Sub NewClientConnected(ByVal SocketID As Integer)
        Try
            UpdateLog("Client Connected on SocketID:" & CStr(SocketID), False)
            Add2Grid(SocketID)
            If Not IsNothing(g_oFrmServer) Then g_oFrmServer.UpdateClientDetails(g_slClients)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub ClientDisConnected(ByVal SocketID As Integer)
        Try
            UpdateLog("Client with SocketID:" & CStr(SocketID) & " got Disconnected.", False)
            ' The grid row is marked Disconnected before the client is removed, and the form is
            ' then refreshed from the updated list.
            UpdateGrid(SocketID, "Disconnected", "", "", "")
            Removeclient(SocketID)
            If Not IsNothing(g_oFrmServer) Then g_oFrmServer.UpdateClientDetails(g_slClients)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub SendErrorMsg(ByVal SocketID As Integer, ByVal Msg As String, ByVal MsgCd As MessageCodes)
        Try
            Dim EM As ErrorMessage
            EM = New ErrorMessage
            EM.ErrorMessage = "Unable to Process your Request."
            ' The generic text is the fallback, and a non-empty Msg replaces it. MsgCd records
            ' which request failed, while the packet itself goes out as Error_Msg.
            If Msg <> "" Then EM.ErrorMessage = Msg
            EM.MsgCd = MsgCd
            SendData2Clients(EM, MessageCodes.Error_Msg, SocketID)
            UpdateLogFile("Error Msg Sent to " & SocketID)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub SendErrorMsg(ByVal SocketID As Integer, ByVal Msg As String, ByVal MsgCd As MessageCodes, ByVal Seg As Custom.ExchSegment)
        Try
            Dim EM As ErrorMessage
            EM = New ErrorMessage
            ' Works like the other overload but also tags the error with the exchange segment.
            EM.seg = Seg
            EM.ErrorMessage = "Unable to Process your Request."
            If Msg <> "" Then EM.ErrorMessage = Msg
            EM.MsgCd = MsgCd
            SendData2Clients(EM, MessageCodes.Error_Msg, SocketID)
            UpdateLogFile("Error Msg Sent to " & SocketID)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub SendPointerMsg(ByVal SocketID As Integer, ByVal Msg As String, ByVal MsgCd As MessageCodes)
        Try
            Dim EM As ErrorMessage
            EM = New ErrorMessage
            EM.ErrorMessage = "Unable to Process your Request."
            If Msg <> "" Then EM.ErrorMessage = Msg
            EM.MsgCd = MsgCd
            ' Reuses the ErrorMessage structure but sends it under the Pointers code.
            SendData2Clients(EM, MessageCodes.Pointers, SocketID)
            UpdateLogFile("Pointer Msg Sent to " & SocketID)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Function SendData2Clients(ByVal DataPayLoad As Object, ByVal MsgCd As MessageCodes, Optional ByVal iSocketID As Integer = -1) As Boolean
        Try
            ' Serializes the structure with Struct2Bytes and passes it on for framing. If an
            ' exception occurs it is logged and the result stays False.
            SendData2Clients = SendMsg2Client(iSocketID, Struct2Bytes(DataPayLoad), MsgCd)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    Public Function SendMsg2Client(ByVal iSocketID As Integer, ByVal DataPayLoad() As Byte, ByVal MsgCd As MessageCodes) As Boolean
        Try
            Dim MH As MSG_HEADER
            Dim MsgBytes() As Byte

            MH = New MSG_HEADER
            MH.MsgCd = MsgCd
            ' MsgLen counts the header plus the payload, so a 40-byte payload with an H-byte
            ' header gives 40 + H. AddUp then joins the header bytes with the payload to form the
            ' frame that is sent.
            MH.MsgLen = DataPayLoad.Length + Marshal.SizeOf(MH)
            MsgBytes = AddUp(Struct2Bytes(MH), DataPayLoad)
            SendMsg2Client = Send2Client(MsgBytes, iSocketID, MsgCd)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    Private Function Send2Client(ByVal Bytes2Send() As Byte, ByVal iSocketID As Integer, ByVal MsgCd As MessageCodes) As Boolean
        Try
            ' Bytes are written only to socket IDs the listener reports as existing. Any other ID
            ' returns False, and an exception also leaves the result False.
            If g_oServer.Exists(iSocketID) Then
                Send2Client = g_oServer.Send(iSocketID, Bytes2Send)
            Else
                Return False
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    Private Sub g_oServer_ListeningStarted() Handles g_oServer.ListeningStarted
        Try
            ' The form calls are guarded because the form may not have been set.
            If Not IsNothing(g_oFrmServer) Then g_oFrmServer.ServerStarted()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub g_oServer_ListeningStopped() Handles g_oServer.ListeningStopped
        Try
            If Not IsNothing(g_oFrmServer) Then g_oFrmServer.ServerStopped()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub g_oServer_onConnectionAccept(ByVal SocketID As Integer) Handles g_oServer.onConnectionAccept
        Try
            NewClientConnected(SocketID)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub g_oServer_onSocketDisconnected(ByVal SocketID As Integer) Handles g_oServer.onSocketDisconnected
        Try
            ClientDisConnected(SocketID)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub g_oServer_onDataArrival(ByVal SocketID As Integer, ByVal BytesRecd() As Byte) Handles g_oServer.onDataArrival
        Try


        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub g_oServer_OnError1(ex As System.Exception)
        Try
            If Not ex.ToString.Contains("Cannot access a disposed object") Then ErrorLog(ex)
        Catch exc As Exception
            ErrorLog(exc)
        End Try
    End Sub

    Private Sub g_oServer_OnError(ex As System.Exception, AuxMsg As String) Handles g_oServer.OnError
        Try
            ' Exceptions whose text mentions a disposed object are dropped instead of logged, and
            ' all others go to ErrorLog.
            If Not ex.ToString.Contains("Cannot access a disposed object") Then ErrorLog(ex)
        Catch exc As Exception
            ErrorLog(exc)


        End Try
    End Sub

    Private Sub g_oServer_ProcessDataPacket(ByVal SocketID As Integer, ByVal Bytes2Process() As Byte, MsgCd As UShort) Handles g_oServer.ProcessDataPacket
        ' Hands each packet the listener delivers to ProcessBytesRes, with no local error
        ' handling.
        ProcessBytesRes(Bytes2Process, SocketID, MsgCd)
    End Sub

    Public Sub SendInfoMsg(ByVal SocketID As Integer, ByVal Msg As String, Optional ByVal MsgCd As MessageCodes = 0)
        Try
            Dim EM As ErrorMessage
            EM = New ErrorMessage
            If Msg <> "" Then
                EM.ErrorMessage = Msg
            Else
                EM.ErrorMessage = "Unable to Process your Request."
            End If
            ' A MsgCd of 0, which is the default, leaves the structure's code unset. The packet
            ' goes out as Information_Message.
            If MsgCd <> 0 Then
                EM.MsgCd = MsgCd
            End If
            SendData2Clients(EM, MessageCodes.Information_Message, SocketID)
            UpdateLogFile("Information Msg Sent to " & SocketID)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub SendDBError(ByVal MsgCd As MessageCodes, ByVal iSocketID As Integer)
        Try
            ' The text names the failed request by its enum name, for example "DB Error in
            ' Processing X." for code X, and the client code is left empty.
            SendGeneralError("", MsgCd, "DB Error in Processing " & MsgCd.ToString & ".", iSocketID)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub SendGeneralError(ByVal sClientCode As String, ByVal MsgCd As MessageCodes, ByVal sMsg As String, ByVal iSocketID As Integer)
        Dim GE As GeneralError
        GE = New GeneralError
        Try
            GE.ClientCode = sClientCode
            GE.MsgCd = MsgCd
            GE.Msg = sMsg
            ' Sent under General_Error, while the original MsgCd travels inside the structure.
            SendMsg2Client(iSocketID, Struct2Bytes(GE), MessageCodes.General_Error)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub SendExcepError(ByVal MsgCd As MessageCodes, ByVal iSocketID As Integer)
        Try
            SendGeneralError("", MsgCd, "Error in Processing " & MsgCd.ToString & ".", iSocketID)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Function Byte2String(ByVal aBytes As Byte()) As String
        If aBytes Is Nothing Then
            Return String.Empty
        Else
            ' Decodes the bytes as ASCII, strips NUL padding and trims spaces, so fixed-width
            ' fields come back as plain text. Nothing gives an empty string.
            Return System.Text.Encoding.ASCII.GetString(aBytes).Replace(vbNullChar, String.Empty).Trim
        End If
    End Function

    Public Function String2Byte(ByVal value As String, ByVal iLen As Integer) As Byte()
        ' Always produces exactly iLen ASCII bytes: padding to iLen + 1 keeps Remove(iLen) in
        ' range, and the tail is then cut off. For example, "AB" with 4 gives "AB" plus two
        ' spaces, and "ABCDEF" with 4 gives "ABCD". Non-ASCII characters become "?".
        Return System.Text.Encoding.ASCII.GetBytes(value.PadRight(iLen + 1).Remove(iLen))
    End Function

End Module
