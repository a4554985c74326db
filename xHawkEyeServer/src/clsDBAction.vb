Public Class clsDBAction
    'Name of Stored Procedure
    Private m_sSP As String
    'Key for communicating Event Arguments
    Private m_sKey As String
    'Connection String, Avoid using this from app.config directly.
    Private m_sConStr As String
    'Define Event
    Public Event DBactionDone(ByVal sKey As String, ByVal Status As Boolean)
    Public Property SP() As String
        Get
            Return m_sSP
        End Get
        Set(ByVal value As String)
            m_sSP = value
        End Set
    End Property
    Public Property Key() As String
        Get
            Return m_sKey
        End Get
        Set(ByVal value As String)
            m_sKey = value
        End Set
    End Property
    Public Property ConStr() As String
        Get
            Return m_sConStr
        End Get
        Set(ByVal value As String)
            m_sConStr = value
        End Set
    End Property
    ''' <summary>
    ''' Reports through DBactionDone instead of throwing. A failure is logged and raised with False.
    ''' </summary>
    Public Sub PerformDBAction()
        Dim bDone As Boolean = False
        Try
            'DB Part
            Dim db As New ClassLibrary.clsADO
            With db
                .BuildNewSQLCommand(m_sSP)
                .ExecuteStoredProcedure(m_sConStr, Nothing)
            End With
            db = Nothing
            ' A handler that throws here lands in the Catch, where it is only logged.
            bDone = True
            RaiseEvent DBactionDone(m_sKey, True)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            If Not bDone Then RaiseEvent DBactionDone(m_sKey, False)
        End Try
    End Sub
End Class
