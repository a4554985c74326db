''' <summary>
''' Keeps one clsSocClient per dealer code, all connecting to the IP and port fixed in the
''' constructor. Connect replaces any existing entry for a code after closing its old connection.
''' </summary>
Public Class clsSocClients
    Private m_Clients As Dictionary(Of String, clsSocClient)
    Private m_sIP As String   'For connecting to SGU
    Private m_Port As Integer   'For connecting to SGU

    ''' <summary>
    ''' The getter throws KeyNotFoundException for an unknown code, and the setter adds or replaces
    ''' the entry.
    ''' </summary>
    Default Property Item(ByVal sDlrCode As String) As clsSocClient
        Get
            Item = m_Clients(sDlrCode)
        End Get
        Set(ByVal Value As clsSocClient)
            m_Clients(sDlrCode) = Value
        End Set
    End Property

    ReadOnly Property Contains(ByVal sDlrCode As String) As Boolean
        Get
            Contains = m_Clients.ContainsKey(sDlrCode)
        End Get
    End Property
    ReadOnly Property ContainsClient(ByVal sClientCode As String, ByVal sDlrCode As String) As Boolean
        Get
            ' Searches the dictionary of the global g_oSocClients instance, which need not be this
            ' one, and reports True when a different dealer code already holds sClientCode.
            For Each kvp As KeyValuePair(Of String, clsSocClient) In g_oSocClients.m_Clients
                If kvp.Value.ClientCode = sClientCode And kvp.Key <> sDlrCode Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property
    ReadOnly Property ContainsSocket(ByVal SocketID As Integer) As Boolean
        Get
            ' On a match this removes the entry from this instance's dictionary and returns at
            ' once, so reading the property can lower Count.
            For Each kvp As KeyValuePair(Of String, clsSocClient) In g_oSocClients.m_Clients
                If kvp.Value.ClientSocketID = SocketID Then
                    m_Clients.Remove(kvp.Key)
                    Return True
                End If
            Next
            Return False
        End Get
    End Property
    ReadOnly Property Count() As Integer
        Get
            Count = m_Clients.Count
        End Get
    End Property

    Public Sub New(ByVal sIP As String, ByVal Port As Integer)
        MyBase.New()
        m_Clients = New Dictionary(Of String, clsSocClient)
        m_sIP = sIP
        m_Port = Port
    End Sub

    Public Sub Connect(ByVal sDlrCode As String)
        Try
            If Contains(sDlrCode) Then
                m_Clients(sDlrCode).Disconnect()
                m_Clients.Remove(sDlrCode)
            End If
            ' If the Connect below throws, the new entry stays in the dictionary and the error is
            ' only logged.
            m_Clients.Add(sDlrCode, New clsSocClient(sDlrCode))
            m_Clients(sDlrCode).Connect(m_sIP, m_Port)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
End Class
