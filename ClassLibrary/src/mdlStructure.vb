Imports System.Management

''' <summary>
''' Structures the data layer hands to the server.
''' </summary>
Public Module mdlStructure

    ''' <summary>
    ''' The answer of every business call: bStatus tells success, Msg the text for the user and
    ''' oRetObject carries the data (mostly a DataTable).
    ''' </summary>
    Public Structure FuncResponse
        Public bStatus As Boolean
        Public Msg As String
        Public oRetObject As Object
    End Structure

    ''' <summary>
    ''' The back-office family a client request asks for.
    ''' </summary>
    Public Enum enmSegment
        Equity = 0
        Commodity = 1
        NDFC = 2
    End Enum

    ''' <summary>
    ''' A sample of the processor load.
    ''' </summary>
    Public Structure PerfomanceInfo_CPU
        Public CPUUsage As Single
    End Structure

    ''' <summary>
    ''' Runs WMI queries against one machine (Nothing or "" for this one).
    ''' </summary>
    Public Class WMIService
        Private m_oScope As ManagementScope

        Private Sub New(ByVal sMachineName As String)
            If String.IsNullOrEmpty(sMachineName) Then sMachineName = "."
            m_oScope = New ManagementScope("\\" & sMachineName & "\root\cimv2")
        End Sub

        Public Shared Function GetInstance(ByVal sMachineName As String) As WMIService
            Return New WMIService(sMachineName)
        End Function

        ''' <summary>
        ''' The objects the WQL query selects; bConnect opens the scope first when it is not yet
        ''' connected.
        ''' </summary>
        Public Function GetObjects(ByVal sQuery As String, ByVal bConnect As Boolean) As ManagementObject()
            Dim lstObjects As New List(Of ManagementObject)
            Try
                If bConnect AndAlso Not m_oScope.IsConnected Then m_oScope.Connect()
                Using oSearcher As New ManagementObjectSearcher(m_oScope, New ObjectQuery(sQuery))
                    For Each oObj As ManagementObject In oSearcher.Get()
                        lstObjects.Add(oObj)
                    Next
                End Using
            Catch ex As Exception
                ErrorLog(ex)
            End Try
            Return lstObjects.ToArray
        End Function
    End Class

End Module
