' Records a SPAN file against an exchange segment in the database, then parses that file. Callers
' set FilePath, Segment, ConStr and Seg before StartReadingSpan runs, and its single Object
' parameter fits a thread-pool or timer callback. The stored-procedure step has its own Try block,
' so a database failure is logged and parsing still goes ahead.
Imports ClassLibrary
Imports xHawkEyeStructures


Public Class clsReadSpan

    Private m_sFilePath As String
    Private m_sSegment As String
    Private m_sConStr As String
    Private m_Seg As xHawkEyeStructures.Custom.ExchSegment

    Public Property FilePath() As String
        Get
            FilePath = m_sFilePath
        End Get
        Set(ByVal value As String)
            m_sFilePath = value
        End Set
    End Property
    Public Property Segment() As String
        Get
            Segment = m_sSegment
        End Get
        Set(ByVal value As String)
            m_sSegment = value
        End Set
    End Property
    Public Property ConStr() As String
        Get
            ConStr = m_sConStr
        End Get
        Set(ByVal value As String)
            m_sConStr = value
        End Set
    End Property
    Public Property Seg() As xHawkEyeStructures.Custom.ExchSegment
        Get
            Seg = m_Seg
        End Get
        Set(ByVal value As xHawkEyeStructures.Custom.ExchSegment)
            m_Seg = value
        End Set
    End Property


    Public Sub StartReadingSpan(ByVal state As Object)
        Try
            Try
                Dim oADO As New clsADO
                Dim sSPName As String = "Proc_UpdateSpanDetails"

                oADO.BuildNewSQLCommand(sSPName)
                oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Exch", m_sSegment, ParameterDirection.Input)
                oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@SpanFile", m_sFilePath, ParameterDirection.Input)
                oADO.ExecuteStoredProcedure(m_sConStr)
            Catch ex As Exception
                ClassLibrary.mdlCommon.ErrorLog(ex)
            End Try
            ' NCO and BCO are parsed by SPANNEW.ReadSpanFileNEWCOMMON, and every other Seg value
            ' goes to SPAN.ReadSpanFile.
            If m_Seg = xHawkEyeStructures.Custom.ExchSegment.NCO Or m_Seg = xHawkEyeStructures.Custom.ExchSegment.BCO Then
                SPANNEW.ReadSpanFileNEWCOMMON(m_sFilePath, m_Seg, "", "BM", Nothing)
            Else
                SPAN.ReadSpanFile(m_sFilePath, Nothing, m_sSegment, m_Seg)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

End Class
