Imports System.Net.Sockets

''' <summary>
''' The server's UDP broadcast socket.
''' </summary>
Public Class clsUDPClient
    Private m_oUdp As New UdpClient()

    Public Sub Disconnect()
        m_oUdp.Close()
    End Sub
End Class
