' Stand-in for ComponentOne C1.C1Zip (zip archives), written from the product's callers, over
' System.IO.Compression: test whether a file is a zip, open it, list its entries and extract them.
Imports System.IO
Imports System.IO.Compression

Namespace C1.C1Zip

    ''' <summary>A zip archive on disk.</summary>
    Public Class C1ZipFile
        Private m_FileName As String
        Private m_Entries As C1ZipEntryCollection
        Private m_Password As String = ""

        Public Sub New()
        End Sub

        ''' <summary>True when the file exists and starts with a zip local-file or end-of-archive signature.</summary>
        Public Shared Function IsZipFile(ByVal sFileName As String) As Boolean
            Try
                If Not File.Exists(sFileName) Then Return False
                Using fs As New FileStream(sFileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    Dim b(3) As Byte
                    If fs.Read(b, 0, 4) < 4 Then Return False
                    Return b(0) = &H50 AndAlso b(1) = &H4B AndAlso ((b(2) = 3 AndAlso b(3) = 4) OrElse (b(2) = 5 AndAlso b(3) = 6))
                End Using
            Catch ex As IOException
                Return False
            End Try
        End Function

        ''' <summary>Opens an existing archive and reads its entry list.</summary>
        Public Sub Open(ByVal sFileName As String)
            m_FileName = sFileName
            m_Entries = New C1ZipEntryCollection(Me)
        End Sub

        Public Sub Close()
            m_Entries = Nothing
            m_FileName = Nothing
        End Sub

        Friend ReadOnly Property FileName() As String
            Get
                Return m_FileName
            End Get
        End Property

        ''' <summary>Password of encrypted entries; only unencrypted archives are read.</summary>
        Public Property Password() As String
            Get
                Return m_Password
            End Get
            Set(ByVal value As String)
                m_Password = value
            End Set
        End Property

        Public ReadOnly Property Entries() As C1ZipEntryCollection
            Get
                If m_Entries Is Nothing Then Throw New InvalidOperationException("No zip file is open.")
                Return m_Entries
            End Get
        End Property
    End Class

    ''' <summary>The entries of an open archive.</summary>
    Public Class C1ZipEntryCollection
        Implements IEnumerable

        Private m_Owner As C1ZipFile
        Private m_List As New List(Of C1ZipEntry)

        Friend Sub New(ByVal owner As C1ZipFile)
            m_Owner = owner
            Using za As ZipArchive = ZipFile.OpenRead(owner.FileName)
                For Each ze As ZipArchiveEntry In za.Entries
                    m_List.Add(New C1ZipEntry(ze.FullName))
                Next
            End Using
        End Sub

        ''' <summary>Writes the entry's content to sDestFile (its folder is created if missing).</summary>
        Public Sub Extract(ByVal sEntryName As String, ByVal sDestFile As String)
            Using za As ZipArchive = ZipFile.OpenRead(m_Owner.FileName)
                Dim ze As ZipArchiveEntry = Nothing
                For Each z As ZipArchiveEntry In za.Entries
                    If String.Equals(z.FullName, sEntryName, StringComparison.OrdinalIgnoreCase) Then ze = z : Exit For
                Next
                If ze Is Nothing Then Throw New ArgumentException("Entry '" & sEntryName & "' not found in " & m_Owner.FileName)
                Dim sDir As String = Path.GetDirectoryName(Path.GetFullPath(sDestFile))
                If sDir <> "" AndAlso Not Directory.Exists(sDir) Then Directory.CreateDirectory(sDir)
                Using src As Stream = ze.Open(), dst As New FileStream(sDestFile, FileMode.Create, FileAccess.Write)
                    src.CopyTo(dst)
                End Using
            End Using
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_List.GetEnumerator()
        End Function
    End Class

    ''' <summary>One entry of an archive: its name (with any folder inside the archive).</summary>
    Public Class C1ZipEntry
        Private m_FileName As String

        Friend Sub New(ByVal sName As String)
            m_FileName = sName
        End Sub

        Public ReadOnly Property FileName() As String
            Get
                Return m_FileName
            End Get
        End Property

    End Class

End Namespace
