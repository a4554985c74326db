Imports ClassLibrary
Imports xHawkEyeStructures
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports UTIL
Imports ClientServer


Partial Module mdlReq_xHawkEye

    Public g_htSPANDetails As New Collections.Hashtable

    Private m_objPkts As New clsFilePackets

    Public htdailyalerts As New Hashtable

    ''' <summary>
    ''' Elapsed fires on a thread-pool thread, so handlers must marshal any access to Windows Forms
    ''' controls.
    ''' </summary>
    Public WithEvents activeclientstimer As New System.Timers.Timer()
    Private time1 As Integer = 0
    Private GLODTFORACTIVECLIENTS As New DataTable()

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these packet objects' events.
    ''' </summary>
    Private WithEvents m_objPktsGuTrades As New clsFilePackets()
    Private WithEvents m_objPktsGuRMS As New clsFilePackets()

End Module
