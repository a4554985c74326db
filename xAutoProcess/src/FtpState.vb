' Bundles the state of one FTP operation so that code on different threads can share it: the
' FtpWebRequest in use, a file name, a status text, any captured exception and a cancel flag. The
' ManualResetEvent exposed as OperationComplete is the only synchronisation in the class, and
' nothing here signals it, so whoever finishes the operation must call Set to release anyone
' waiting.
Imports System.Web
Imports System.Net
Imports WinSCP
Imports ClassLibrary
Imports System.Threading

Public Class FtpState
    Private m_wait As ManualResetEvent
    Private m_Request As FtpWebRequest
    Private m_sFileName As String
    Private m_Ex As Exception = Nothing
    Private m_sStatus As String
    Private m_bCancelled As Boolean = False

    Public Sub New()
        ' Created unsignalled, so a WaitOne on OperationComplete blocks until some caller sets it;
        ' being manual-reset, it then stays signalled for every later waiter too.
        m_wait = New ManualResetEvent(False)
    End Sub

    Public ReadOnly Property OperationComplete() As ManualResetEvent
        Get
            Return m_wait
        End Get
    End Property

    Public Property Request() As FtpWebRequest
        Get
            Return m_Request
        End Get
        Set(ByVal value As FtpWebRequest)
            m_Request = value
        End Set
    End Property

    Public Property FileName() As String
        Get
            Return m_sFileName
        End Get
        Set(ByVal value As String)
            m_sFileName = value
        End Set
    End Property

    Public Property Exception() As Exception
        Get
            Return m_Ex
        End Get
        Set(ByVal value As Exception)
            m_Ex = value
        End Set
    End Property

    Public Property Status() As String
        Get
            Return m_sStatus
        End Get
        Set(ByVal value As String)
            m_sStatus = value
        End Set
    End Property

    Public Property Cancelled() As Boolean
        Get
            Return m_bCancelled
        End Get
        Set(ByVal value As Boolean)
            m_bCancelled = value
        End Set
    End Property

End Class
