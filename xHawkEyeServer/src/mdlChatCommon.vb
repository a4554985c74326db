Module mdlChatCommon

    Public g_dLoginDt As Date, g_sServerIP As String = "203.0.113.12", g_iIntPort As Integer = 25010
    Public g_StopWatch As New Stopwatch
    Public g_sUserType As String = "", g_sRights As String = ""
    Public g_dtUsers As New DataTable
    Public g_sNTag As String = ""
    ''' <summary>
    ''' Assigning gblVar1 to a variable copies its fields, so edits to the copy don't reach gblVar1.
    ''' The arrays and hashtables inside stay shared.
    ''' </summary>
    Public Structure GlobalVar
        Public ServerIP As String                   'IP of Sever
        Public IntPort As Integer                   'Port of Server for incoming msgs
        Public UserID As String                     'Logged In UserID
        Public UserType As String                   'UserType, i.e Admin, Manager
        Public Password As String                   'Password of UserID
        Public LoggedIn As Boolean                  'Flag to determine status
        Public Users() As ClassLibrary.clsValDescPair 'Array of UserID and Name
        Public UserTypes() As ClassLibrary.clsValDescPair 'UserType and Description
        Public Clients() As ClassLibrary.clsValDescPair 'ClientCode and ClientName
        Public htClients As Hashtable               'Clients Hashtable
        Public Projects() As ClassLibrary.clsValDescPair 'Project and Description
        Public htProjects As Hashtable              'Projects Hashtable
    End Structure
    Public gblVar1 As GlobalVar
    Public Const cPWDEXPDAYS As Integer = 90
    Public Function GetBooleanValue(ByVal pValue As String) As Boolean
        If pValue Is Nothing Then
            Return False
        End If
        ' Only "true" in any case returns True; "1", "yes" or padded text return False.
        Return String.Compare(pValue, "true", True) = 0
    End Function
    Public Function GetBooleanValue(ByVal pValue As Boolean) As Boolean
        Return pValue
    End Function

    Public Function GetDate() As Date
        Try
            ' Time is the login date plus the stopwatch, not the local clock: 90 s after 09:00:00
            ' gives 09:01:30. An unstarted stopwatch returns g_dLoginDt unchanged.
            Return DateAdd(DateInterval.Second, g_StopWatch.Elapsed.TotalSeconds, g_dLoginDt)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Function
    Public Sub ApplicationClose()
        Try
            Application.Exit()
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

End Module
