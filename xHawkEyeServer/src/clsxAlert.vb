Imports System.Timers
Imports ClassLibrary

''' <summary>
''' Holds one alert setting read from a DataRow. While the alert is active, a System.Timers.Timer
''' polls the database and raises SendDetails with the built text.
''' </summary>
Public Class clsxAlert
    Public Delegate Sub SendDetailsEventHandler(ByVal sMsg As String)
    Public Event SendDetails As SendDetailsEventHandler
    ''' <summary>
    ''' Set while SendData runs, so an Elapsed tick that arrives before the previous one finishes is
    ''' skipped rather than run in parallel.
    ''' </summary>
    Private bisProcessing As Boolean
    Private m_iSettgno As Integer
    Private m_sSettgName As String
    Private m_iTimeInterval As Integer
    Private m_bisActive As Boolean
    ''' <summary>
    ''' Defaults to True, and the DataRow constructor never changes it, so activating an instance
    ''' from a row always starts a timer.
    ''' </summary>
    Private m_bHasTimer As Boolean = True
    Private m_sProcName As String
    Private m_oTimer As Timer

    Public Property Settgno() As Integer
        Get
            Return m_iSettgno
        End Get
        Set(ByVal v_iSettgno As Integer)
            m_iSettgno = v_iSettgno
        End Set
    End Property

    Public Property SettgName() As String
        Get
            Return m_sSettgName
        End Get
        Set(ByVal v_sSettgName As String)
            m_sSettgName = v_sSettgName
        End Set
    End Property

    Public Property TimeInterval() As Integer
        Get
            Return m_iTimeInterval
        End Get
        Set(ByVal v_iTimeInterval As Integer)
            m_iTimeInterval = v_iTimeInterval
        End Set
    End Property

    Public Property isActive() As Boolean
        Get
            Return m_bisActive
        End Get
        Set(ByVal v_bisActive As Boolean)
            ' Any running timer is stopped first, so setting True again on an active instance
            ' replaces its timer with a new one.
            If m_bisActive Then
                StopSending()
            End If
            m_bisActive = v_bisActive
            If v_bisActive = True Then
                StartSending()
            ElseIf v_bisActive = False Then
                StopSending()
            End If
        End Set
    End Property

    Public Property HasTimer() As Boolean
        Get
            Return m_bHasTimer
        End Get
        Set(ByVal v_bHasTimer As Boolean)
            m_bHasTimer = v_bHasTimer
        End Set
    End Property

    Public Property ProcName() As String
        Get
            Return m_sProcName
        End Get
        Set(ByVal v_sProcName As String)
            m_sProcName = v_sProcName
        End Set
    End Property

    Public Sub StartSending()
        Try
            ' Each call builds a new timer, and isActive stops any existing one before calling
            ' this.
            If m_bHasTimer Then
                m_oTimer = New Timer()

                AddHandler m_oTimer.Elapsed, AddressOf SendData

                ' Time elapsed event is raised every thirty seconds
                m_oTimer.Interval = 30000
                ' Enabling already starts a System.Timers.Timer, and the Start call that follows
                ' has the same effect.
                m_oTimer.Enabled = True

                ' Start the event
                m_oTimer.Start()
            End If
        Catch ex As Exception
            mdlCommon.ErrorLog(ex)
        Finally

        End Try
    End Sub

    Public Sub StopSending()
        Try
            ' Guards the case where isActive is set False before any timer was created.
            If IsNothing(m_oTimer) = False Then
                m_oTimer.Stop()
                m_oTimer.Enabled = False
                m_oTimer.Dispose()
            End If
        Catch ex As Exception
            mdlCommon.ErrorLog(ex)
        Finally

        End Try
    End Sub

    Public Sub New(ByVal Dr As DataRow)
        Try
            ' TimeInterval arrives in minutes and is stored in milliseconds, so 5 becomes 300000.
            ' isActive is assigned before ProcName, so the timer can be running before the row is
            ' fully read. A missing column or bad cast skips the remaining assignments and is only
            ' logged.
            Settgno = Dr("Srno")
            SettgName = Dr("ReportName")
            TimeInterval = CInt(Dr("TimeInterval")) * 60 * 1000
            isActive = Dr("isActive")
            ProcName = Dr("ProcName")
        Catch ex As Exception
            mdlCommon.ErrorLog(ex)
        Finally

        End Try
    End Sub

    Public Sub New()
        Try

        Catch ex As Exception
            mdlCommon.ErrorLog(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Handles Elapsed, which a System.Timers.Timer raises on a thread-pool thread every 30000 ms.
    ''' </summary>
    Private Sub SendData(ByVal sender As Object, ByVal e As ElapsedEventArgs)
        Try
            Dim sMsg As String
            If bisProcessing = False Then
                bisProcessing = True
                Try
                    sMsg = GetndSendData()
                    ' The single-space default from GetndSendData trims to empty, so no event
                    ' fires when there is nothing to report.
                    If sMsg.Trim <> "" Then
                        RaiseEvent SendDetails(sMsg)
                    End If
                Finally
                    ' Resets the flag even when GetndSendData throws, so later ticks are not
                    ' blocked.
                    bisProcessing = False
                End Try
            End If
        Catch ex As Exception
            mdlCommon.ErrorLog(ex)
        Finally

        End Try
    End Sub

    Public Function GetndSendData() As String
        ' Returned unchanged when the query gives Nothing or no rows, or when it throws before any
        ' row is read.
        Dim sMessage As String = " "
        Try
            Dim oADO As clsADO = New clsADO()
            Dim iCtr As Integer
            Dim oDataTable As DataTable
            oADO.BuildNewSQLCommand("Proc_display2")
            oDataTable = oADO.GetDataTableFromSP(mdlCommon.g_sConnStr)

            If Not IsNothing(oDataTable) AndAlso oDataTable.Rows.Count > 0 Then
                ' With SettgName "X" and MSG rows "A" and "B", the result is "X", "A" and "B",
                ' each followed by CrLf.
                sMessage = m_sSettgName & vbCrLf
                For iCtr = 0 To oDataTable.Rows.Count - 1
                    sMessage = sMessage & "" & oDataTable.Rows(iCtr)("MSG").ToString.Trim & vbCrLf
                Next
            End If
        Catch ex As Exception
            ' If a row fails partway through, the partly built text is still returned and can
            ' raise SendDetails.
            mdlCommon.ErrorLog(ex)
        Finally

        End Try
        Return sMessage
    End Function
End Class
