' Periodically broadcasts a turnover summary to every connected client. StartTimer converts a
' minute count to milliseconds and hooks SendMessagetoClients to the shared timer's Elapsed event.
' On each tick, SendMessagetoClients queries the database, builds one text message and hands it to
' SendMsg2AllUsers. SendMsg2AllUsers walks the global client list and sends through
' SendData2Clients. StopTimer halts the ticks, and errors are logged rather than rethrown.
Imports System.Net.Sockets
Imports System
Imports System.Data
Imports ClassLibrary
Imports xHawkEyeStructures
Imports xHawkEyeStructures.mdlStructures
Imports System.Timers
Imports ClientServer


Public Class Notifier
    Public g_tmrTimer As Timers.Timer
    Public g_iTimeInterval As Long
    Public g_sNotifName As String

    'Initialize the  Time and stat the timer.
    Public Function StartTimer(ByVal iTimeInterval As Long, ByVal sNotifName As String) As Boolean
        Try
            AddHandler g_tmrTimer.Elapsed, AddressOf SendMessagetoClients

            ' Converts minutes to milliseconds, so 5 becomes 300000. A zero or negative result
            ' skips starting the timer, and the function then returns False by default.
            g_iTimeInterval = iTimeInterval * 60000
            If g_iTimeInterval > 0 Then
                With g_tmrTimer
                    .Interval = CInt(g_iTimeInterval)
                    .Enabled = True
                    .Start()
                End With
                Return True
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    Public Sub StopTimer()
        Try
            With g_tmrTimer
                .Enabled = False
                .Stop()
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub SendMessagetoClients(sender As Object, e As ElapsedEventArgs)
        Try

            'Get the TotalTurnOver from PROC_TotalTurnOver
            Dim stMsgAll As stMessageAll
            stMsgAll = New stMessageAll

            Dim oADO As New clsADO
            Dim oDT As DataTable
            oADO.BuildNewSQLCommand("PROC_TotalTurnOver")
            ' An empty branch code is passed, and the result is expected to hold at least three
            ' rows, each with a Segment and a TotalTrades column.
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", "", ParameterDirection.Input)

            oDT = oADO.GetDataTableFromSP(g_sConnStr)
            ' Builds three lines of the form "Segment :: TotalTrades" joined by CRLF. With fewer
            ' than three rows the row access throws, the error is logged and nothing is sent.
            stMsgAll.Msg = "" & oDT.Rows(0)("Segment").ToString & " :: " & CStr(oDT.Rows(0)("TotalTrades").ToString) & vbCrLf _
                & oDT.Rows(1)("Segment").ToString & " :: " & CStr(oDT.Rows(1)("TotalTrades").ToString) & vbCrLf _
                & oDT.Rows(2)("Segment").ToString & " :: " & CStr(oDT.Rows(2)("TotalTrades").ToString) & ""
            If SendMsg2AllUsers(stMsgAll) Then
                System.Diagnostics.Trace.WriteLine("Message sent to all clients")
            Else
                System.Diagnostics.Trace.WriteLine("Failed to send message to all clients")
            End If
        Catch ex As Exception
            ErrorLog(ex)

        End Try

    End Sub

    Public Function SendMsg2AllUsers(ByVal stMsgAll As stMessageAll) As Boolean
        Try

            Dim bReturn As Boolean

            bReturn = False
            Dim i As Integer
            ' Each entry's value is used as the socket ID. The result is True when at least one
            ' send succeeds, so an empty list or all failed sends give False.
            For i = 0 To g_slClients.Count - 1
                If SendData2Clients(stMsgAll, MessageCodes.Broadcast_All, g_slClients.GetByIndex(i)) Then bReturn = True
            Next

            If bReturn Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

End Class
