' Wraps one ClientServer.clsClient connection and tags each of its events with the dealer code
' given at construction, so a holder of many such objects can tell which connection raised it.
' Connect, SendData and the disconnect methods pass straight through to the inner client. The code
' and ID properties only store values set by callers, and nothing in this class reads them.
Imports System
Imports System.Net.Sockets
Imports ClientServer.clsClient

Imports ClassLibrary.mdlCommon
Public Class clsSocClient
#Region " API to ClientServer.dll"
    Public Event SocketConnected(ByVal sDlrCode As String)
    Public Event SocketDisconnected(ByVal sDlrCode As String)
    Public Event DataReceived(ByVal sDlrCode As String, ByVal BytesRecd() As Byte)
    Public Event DataSent(ByVal sDlrCode As String, ByVal BytesSent() As Byte)
#End Region

    Private m_DlrCode As String
    ''' <summary>
    ''' Created with the object and released by Disconnect or Remove. After either call, Connect and
    ''' SendData would fail with a NullReferenceException, so a fresh clsSocClient is needed to
    ''' reconnect.
    ''' </summary>
    Private WithEvents m_oClient As New ClientServer.clsClient
    Private m_ClientCode As String
    Private m_ClientSocketID As Integer
    Private m_ChannelID_NC As Long
    Private m_ChannelID_BC As Long
    Private m_ChannelID_ND As Long

#Region " Constructors "
    Public Sub New(ByVal sDlrCode As String)
        MyBase.New()
        m_DlrCode = sDlrCode
    End Sub
#End Region

#Region " Properties "
    Public Property ClientCode() As String
        Get
            ClientCode = m_ClientCode
        End Get
        Set(ByVal Value As String)
            m_ClientCode = Value
        End Set
    End Property

    Public Property ClientSocketID() As Integer
        Get
            ClientSocketID = m_ClientSocketID
        End Get
        Set(ByVal Value As Integer)
            m_ClientSocketID = Value
        End Set
    End Property

    Public Property ChannelID_NC() As Long
        Get
            ChannelID_NC = m_ChannelID_NC
        End Get
        Set(ByVal Value As Long)
            m_ChannelID_NC = Value
        End Set
    End Property

    Public Property ChannelID_BC() As Long
        Get
            ChannelID_BC = m_ChannelID_BC
        End Get
        Set(ByVal Value As Long)
            m_ChannelID_BC = Value
        End Set
    End Property

    Public Property ChannelID_ND() As Long
        Get
            ChannelID_ND = m_ChannelID_ND
        End Get
        Set(ByVal Value As Long)
            m_ChannelID_ND = Value
        End Set
    End Property
#End Region

#Region " TCP/IP Wrappers "
    Public Sub Connect(ByVal sIP As String, ByVal Port As Integer)
        m_oClient.Connect(sIP, Port, False, False, False, False)
    End Sub

    Public Sub Disconnect()
        ' Setting the WithEvents field to Nothing also unhooks the Handles methods below from the
        ' old client.
        m_oClient.Disconnect("Unknown Reason")
        m_oClient = Nothing
    End Sub

    ''' <summary>
    ''' Does the same as Disconnect.
    ''' </summary>
    Public Sub Remove(ByRef sDrCode As String)
        m_oClient.Disconnect("Unknown Reason")
        m_oClient = Nothing
    End Sub

    Public Sub SendData(ByVal Bytes2Send() As Byte)
        m_oClient.Send(Bytes2Send)
    End Sub
#End Region

#Region " Binded Events of Socket Client Object "
    ''' <summary>
    ''' Each handler re-raises the inner event with m_DlrCode added and passes the byte arrays on as
    ''' received.
    ''' </summary>
    Private Sub m_oClient_SocketConnected() Handles m_oClient.SocketConnected
        RaiseEvent SocketConnected(m_DlrCode)
    End Sub

    Private Sub m_oClient_SocketDisconnected() Handles m_oClient.SocketDisconnected
        RaiseEvent SocketDisconnected(m_DlrCode)
    End Sub

    Private Sub m_oClient_SocketDataArrival(ByVal BytesRecd() As Byte) Handles m_oClient.SocketDataArrival
        RaiseEvent DataReceived(m_DlrCode, BytesRecd)
    End Sub

    Private Sub m_oClient_DataSent(ByVal BytesSent() As Byte) Handles m_oClient.DataSent
        RaiseEvent DataSent(m_DlrCode, BytesSent)
    End Sub
#End Region
End Class
