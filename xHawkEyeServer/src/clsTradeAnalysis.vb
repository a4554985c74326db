' Holds an exchange code, a trades table and a connection string as settable properties and has no
' logic of its own.
Imports System.Data.OleDb
Imports ClassLibrary.mdlCommon
Public Class clsTradeAnalysis
    ''' <summary>
    ''' The exchange code stays N until Exch is set.
    ''' </summary>
    Dim m_sExch As String = "N"
    Dim m_dtTrades As DataTable
    Dim m_sConn As String

    Public Sub New()
    End Sub

    Public Property Exch() As String
        Get
            Exch = m_sExch
        End Get
        Set(ByVal Value As String)
            m_sExch = Value
        End Set
    End Property

    Public Property dtTrades() As DataTable
        Get
            dtTrades = m_dtTrades
        End Get
        Set(ByVal Value As DataTable)
            m_dtTrades = Value
        End Set
    End Property

    Public Property sConn() As String
        Get
            sConn = m_sConn
        End Get
        Set(ByVal Value As String)
            m_sConn = Value
        End Set
    End Property
End Class
