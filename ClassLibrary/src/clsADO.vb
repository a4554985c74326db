Imports System.Data.SqlClient

''' <summary>
''' The product's way to SQL Server: build a stored procedure call (BuildNewSQLCommand, then
''' AddParameterToSQLCommand per parameter) and run it, or run a plain SQL text. Each run opens
''' its own connection from the connection string it is given. Failures are written to the error
''' log and answered with Nothing or False.
''' </summary>
Public Class clsADO
    Implements IDisposable

    Private m_oCommand As SqlCommand
    Private m_oConnection As SqlConnection
    Private m_sConnStr As String = ""
    Private m_iTimeout As Integer = -1

    Public Sub New()
    End Sub

    ''' <summary>
    ''' For Open and Connection; iTimeout (seconds) is also given to every command.
    ''' </summary>
    Public Sub New(ByVal sConnStr As String, ByVal iTimeout As Integer)
        m_sConnStr = sConnStr
        m_iTimeout = iTimeout
    End Sub

    Public ReadOnly Property SQLCommand() As SqlCommand
        Get
            Return m_oCommand
        End Get
    End Property

    Public ReadOnly Property Connection() As SqlConnection
        Get
            Return m_oConnection
        End Get
    End Property

    Public Sub Open()
        Try
            If m_oConnection Is Nothing Then m_oConnection = New SqlConnection(m_sConnStr)
            If m_oConnection.State <> ConnectionState.Open Then m_oConnection.Open()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub Close()
        Try
            If m_oConnection IsNot Nothing Then m_oConnection.Close()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If m_oCommand IsNot Nothing Then m_oCommand.Dispose()
        If m_oConnection IsNot Nothing Then m_oConnection.Dispose()
        m_oCommand = Nothing
        m_oConnection = Nothing
    End Sub

#Region "Stored procedures"
    ''' <summary>
    ''' Starts a new call of the stored procedure; parameters added before are dropped.
    ''' </summary>
    Public Sub BuildNewSQLCommand(ByVal sProcName As String)
        m_oCommand = New SqlCommand(sProcName)
        m_oCommand.CommandType = CommandType.StoredProcedure
        If m_iTimeout >= 0 Then m_oCommand.CommandTimeout = m_iTimeout
    End Sub

    Public Sub AddParameterToSQLCommand(ByVal eType As SqlDbType, ByVal sName As String, ByVal oValue As Object, _
                                        Optional ByVal eDirection As ParameterDirection = ParameterDirection.Input)
        Dim oParam As New SqlParameter(sName, eType)
        oParam.Direction = eDirection
        oParam.Value = IIf(oValue Is Nothing, DBNull.Value, oValue)
        ' A variable-length output needs a size for the value coming back.
        If eDirection <> ParameterDirection.Input AndAlso _
           (eType = SqlDbType.VarChar OrElse eType = SqlDbType.NVarChar OrElse eType = SqlDbType.Char OrElse eType = SqlDbType.NChar) Then
            oParam.Size = -1
        End If
        m_oCommand.Parameters.Add(oParam)
    End Sub

    Public Function GetDataTableFromSP(ByVal sConnStr As String) As DataTable
        Try
            Using oConn As New SqlConnection(sConnStr)
                m_oCommand.Connection = oConn
                Dim dt As New DataTable
                Using oAdapter As New SqlDataAdapter(m_oCommand)
                    oAdapter.Fill(dt)
                End Using
                m_oCommand.Connection = Nothing
                Return dt
            End Using
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Function GetDataSetFromSP(ByVal sConnStr As String) As DataSet
        Try
            Using oConn As New SqlConnection(sConnStr)
                m_oCommand.Connection = oConn
                Dim ds As New DataSet
                Using oAdapter As New SqlDataAdapter(m_oCommand)
                    oAdapter.Fill(ds)
                End Using
                m_oCommand.Connection = Nothing
                Return ds
            End Using
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Runs the procedure built last; True when it ran. oRowsAffected receives the row count.
    ''' </summary>
    Public Function ExecuteStoredProcedure(ByVal sConnStr As String, Optional ByRef oRowsAffected As Object = Nothing) As Boolean
        Try
            Using oConn As New SqlConnection(sConnStr)
                oConn.Open()
                m_oCommand.Connection = oConn
                oRowsAffected = m_oCommand.ExecuteNonQuery()
                m_oCommand.Connection = Nothing
            End Using
            Return True
        Catch ex As Exception
            ErrorLog(ex)
            Return False
        End Try
    End Function
#End Region

#Region "SQL text"
    Private Function NewTextCommand(ByVal sSql As String, ByVal oConn As SqlConnection) As SqlCommand
        Dim oCmd As New SqlCommand(sSql, oConn)
        If m_iTimeout >= 0 Then oCmd.CommandTimeout = m_iTimeout
        Return oCmd
    End Function

    Public Function GetDataTable(ByVal sSql As String, ByVal sConnStr As String) As DataTable
        Try
            Using oConn As New SqlConnection(sConnStr)
                Using oAdapter As New SqlDataAdapter(NewTextCommand(sSql, oConn))
                    Dim dt As New DataTable
                    oAdapter.Fill(dt)
                    Return dt
                End Using
            End Using
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Function ExecuteNonQuery(ByVal sSql As String, ByVal sConnStr As String) As Boolean
        Try
            Using oConn As New SqlConnection(sConnStr)
                oConn.Open()
                NewTextCommand(sSql, oConn).ExecuteNonQuery()
            End Using
            Return True
        Catch ex As Exception
            ErrorLog(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The first column of the first row; Nothing when there is none or the query fails.
    ''' </summary>
    Public Function ExecuteScalarQuery(ByVal sSql As String, ByVal sConnStr As String) As Object
        Try
            Using oConn As New SqlConnection(sConnStr)
                oConn.Open()
                Return NewTextCommand(sSql, oConn).ExecuteScalar()
            End Using
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Function CheckConnection(ByVal sConnStr As String) As Boolean
        Try
            Using oConn As New SqlConnection(sConnStr)
                oConn.Open()
                Return oConn.State = ConnectionState.Open
            End Using
        Catch ex As Exception
            ErrorLog(ex)
            Return False
        End Try
    End Function

    Public Function TableExists(ByVal sTableName As String, ByVal sConnStr As String) As Boolean
        Try
            Using oConn As New SqlConnection(sConnStr)
                oConn.Open()
                Dim oCmd As SqlCommand = NewTextCommand("SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME=@TableName", oConn)
                oCmd.Parameters.AddWithValue("@TableName", sTableName)
                Return Conv2Int(oCmd.ExecuteScalar()) > 0
            End Using
        Catch ex As Exception
            ErrorLog(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes the rows of dt into sTableName, columns by position. A failure is logged and
    ''' thrown on, so the caller does not go on with a half-loaded table.
    ''' </summary>
    Public Function BulkCopy(ByVal dt As DataTable, ByVal sTableName As String, ByVal sConnStr As String, _
                             Optional ByVal iTimeout As Integer = 30, Optional ByVal iBatchSize As Integer = 0) As Boolean
        Try
            Using oBulk As New SqlBulkCopy(sConnStr)
                oBulk.DestinationTableName = sTableName
                oBulk.BulkCopyTimeout = iTimeout
                oBulk.BatchSize = iBatchSize
                oBulk.WriteToServer(dt)
            End Using
            Return True
        Catch ex As Exception
            ErrorLog(ex)
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Runs sDeleteSql and copies dt into sTableName (as BulkCopy) in one transaction, so a failed copy
    ''' keeps the old rows; the failure is thrown to the caller.
    ''' </summary>
    Public Function ReplaceTable(ByVal sDeleteSql As String, ByVal dt As DataTable, ByVal sTableName As String, ByVal sConnStr As String, _
                                 Optional ByVal iTimeout As Integer = 30, Optional ByVal iBatchSize As Integer = 0) As Boolean
        Using oConn As New SqlConnection(sConnStr)
            oConn.Open()
            Using oTran As SqlTransaction = oConn.BeginTransaction()
                Dim oCmd As New SqlCommand(sDeleteSql, oConn, oTran)
                oCmd.ExecuteNonQuery()
                Using oBulk As New SqlBulkCopy(oConn, SqlBulkCopyOptions.Default, oTran)
                    oBulk.DestinationTableName = sTableName
                    oBulk.BulkCopyTimeout = iTimeout
                    oBulk.BatchSize = iBatchSize
                    oBulk.WriteToServer(dt)
                End Using
                oTran.Commit()
            End Using
        End Using
        Return True
    End Function
#End Region

End Class
