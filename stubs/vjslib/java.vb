' Stand-in for J#'s vjslib: the java.io streams and java.util.zip classes that the unzip path of
' AutoDownload (frmAutoDownload, archives named "VAR...zip") calls, written from that caller
' over System.IO and System.IO.Compression. Streams move signed bytes (SByte) as the caller's
' buffer is; read returns -1 at the end.
Imports System.IO
Imports System.IO.Compression

Namespace java.io

    Public MustInherit Class InputStream
        Public MustOverride Function read(ByVal buffer() As SByte, ByVal iOffset As Integer, ByVal iLength As Integer) As Integer
        Public Overridable Sub close()
        End Sub

        ' Reads from a .NET stream into the signed buffer; -1 when nothing is left.
        Protected Shared Function ReadFrom(ByVal oStream As Stream, ByVal buffer() As SByte, ByVal iOffset As Integer, ByVal iLength As Integer) As Integer
            Dim bytData(iLength - 1) As Byte
            Dim iRead As Integer = oStream.Read(bytData, 0, iLength)
            If iRead <= 0 Then Return -1
            System.Buffer.BlockCopy(bytData, 0, buffer, iOffset, iRead)
            Return iRead
        End Function
    End Class

    Public MustInherit Class OutputStream
        Public MustOverride Sub write(ByVal buffer() As SByte, ByVal iOffset As Integer, ByVal iLength As Integer)
        Public Overridable Sub flush()
        End Sub
        Public Overridable Sub close()
        End Sub
    End Class

    Public Class FileInputStream
        Inherits InputStream
        Private m_oStream As FileStream

        Public Sub New(ByVal sFileName As String)
            m_oStream = New FileStream(sFileName, FileMode.Open, FileAccess.Read)
        End Sub

        Friend ReadOnly Property BaseStream() As Stream
            Get
                Return m_oStream
            End Get
        End Property

        Public Overrides Function read(ByVal buffer() As SByte, ByVal iOffset As Integer, ByVal iLength As Integer) As Integer
            Return ReadFrom(m_oStream, buffer, iOffset, iLength)
        End Function

        Public Overrides Sub close()
            m_oStream.Dispose()
        End Sub
    End Class

    Public Class FileOutputStream
        Inherits OutputStream
        Private m_oStream As FileStream

        Public Sub New(ByVal sFileName As String, ByVal bAppend As Boolean)
            m_oStream = New FileStream(sFileName, If(bAppend, FileMode.Append, FileMode.Create), FileAccess.Write)
        End Sub

        Public Overrides Sub write(ByVal buffer() As SByte, ByVal iOffset As Integer, ByVal iLength As Integer)
            Dim bytData(iLength - 1) As Byte
            System.Buffer.BlockCopy(buffer, iOffset, bytData, 0, iLength)
            m_oStream.Write(bytData, 0, iLength)
        End Sub

        Public Overrides Sub flush()
            m_oStream.Flush()
        End Sub

        Public Overrides Sub close()
            m_oStream.Dispose()
        End Sub
    End Class

End Namespace

Namespace java.util.zip

    Public Class ZipEntry
        Private m_sName As String

        Friend Sub New(ByVal sName As String)
            m_sName = sName
        End Sub

        Public Function getName() As String
            Return m_sName
        End Function

        ' Zip folders are stored as names ending in "/".
        Public Function isDirectory() As Boolean
            Return m_sName.EndsWith("/")
        End Function
    End Class

    ''' <summary>
    ''' Walks the entries of an archive one after the other; read returns the data of the entry
    ''' that getNextEntry last handed out.
    ''' </summary>
    Public Class ZipInputStream
        Inherits java.io.InputStream
        Private m_oSource As java.io.FileInputStream
        Private m_oArchive As ZipArchive
        Private m_iIndex As Integer = -1
        Private m_oEntryStream As Stream

        Public Sub New(ByVal oSource As java.io.FileInputStream)
            m_oSource = oSource
            m_oArchive = New ZipArchive(oSource.BaseStream, ZipArchiveMode.Read, True)
        End Sub

        Public Function getNextEntry() As ZipEntry
            If m_oEntryStream IsNot Nothing Then m_oEntryStream.Dispose()
            m_oEntryStream = Nothing
            m_iIndex += 1
            If m_iIndex >= m_oArchive.Entries.Count Then Return Nothing
            Dim oEntry As ZipArchiveEntry = m_oArchive.Entries(m_iIndex)
            If Not oEntry.FullName.EndsWith("/") Then m_oEntryStream = oEntry.Open()
            Return New ZipEntry(oEntry.FullName)
        End Function

        Public Overrides Function read(ByVal buffer() As SByte, ByVal iOffset As Integer, ByVal iLength As Integer) As Integer
            If m_oEntryStream Is Nothing Then Return -1
            Return ReadFrom(m_oEntryStream, buffer, iOffset, iLength)
        End Function

        Public Overrides Sub close()
            If m_oEntryStream IsNot Nothing Then m_oEntryStream.Dispose()
            m_oArchive.Dispose()
            m_oSource.close()
        End Sub
    End Class

End Namespace
