Imports System.IO

''' <summary>
''' Appends lines to one text file; the folder is made on first write.
''' </summary>
Public Class clsWriteLog
    Private m_sFileName As String
    Private ReadOnly m_oLock As New Object

    Public Sub New(ByVal sFileName As String)
        m_sFileName = sFileName
    End Sub

    Public ReadOnly Property FileName() As String
        Get
            Return m_sFileName
        End Get
    End Property

    Public Sub Add(ByVal sLine As String)
        Try
            SyncLock m_oLock
                Dim sDir As String = Path.GetDirectoryName(FixPath(m_sFileName))
                If sDir <> "" AndAlso Not Directory.Exists(sDir) Then Directory.CreateDirectory(sDir)
                File.AppendAllText(FixPath(m_sFileName), sLine & vbCrLf)
            End SyncLock
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
End Class
