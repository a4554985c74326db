' Holds the settings for one upload source: a file path plus a filter, target table name,
' description, file group and a flag for skipping a header line. Update is the only way to set the
' path; it splits the full path into folder, file name and short path and raises the Changed flag,
' which stays set until a caller clears it through the property. ToString returns the full path.
Imports ClassLibrary

Public Class clsUploadData

    Private m_sFullPath As String
    Private m_sShortPath As String
    Private m_sFolder As String
    Private m_sFilter As String
    Private m_bChanged As Boolean = False
    Private m_sTableName As String
    Private m_sDescription As String

    Private m_sFileName As String
    Private m_bIgnoreFirstLine As Boolean
    Private m_sFileGroup As String

    Public Sub c()

    End Sub

    Public Sub SetFileGroup(ByVal sFileGroup As String)
        Try
            m_sFileGroup = sFileGroup
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reads back an empty string rather than Nothing when no group has been set.
    ''' </summary>
    Public Property FileGroup() As String
        Get
            If Not IsNothing(m_sFileGroup) Then
                Return m_sFileGroup
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            m_sFileGroup = value
        End Set
    End Property

    Public ReadOnly Property FullPath() As String
        Get
            Return m_sFullPath
        End Get
    End Property

    Public ReadOnly Property ShortPath() As String
        Get
            Return m_sShortPath
        End Get
    End Property

    Public ReadOnly Property Folder() As String
        Get
            Return m_sFolder
        End Get
    End Property

    Public Property Filter() As String
        Get
            Return m_sFilter
        End Get
        Set(ByVal value As String)
            m_sFilter = value
        End Set
    End Property

    Public Property Changed() As Boolean
        Get
            Return m_bChanged
        End Get
        Set(ByVal value As Boolean)
            m_bChanged = value
        End Set
    End Property

    Public Property TableName() As String
        Get
            Return m_sTableName
        End Get
        Set(ByVal value As String)
            m_sTableName = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return m_sDescription
        End Get
        Set(ByVal value As String)
            m_sDescription = value
        End Set
    End Property

    Public ReadOnly Property FileName() As String
        Get
            Return m_sFileName
        End Get
    End Property

    Public Property IgnoreFirstLine() As Boolean
        Get
            Return m_bIgnoreFirstLine
        End Get
        Set(ByVal value As Boolean)
            m_bIgnoreFirstLine = value
        End Set
    End Property

    Public Sub Update(ByVal sFullPath As String)
        Try
            Dim sExt As String
            Dim nPos As Integer

            ' A path equal to the current one leaves every derived value and the Changed flag
            ' untouched. Example for C:\data\in\a.csv: the short path becomes \in\a.csv, the
            ' folder C:\data\in\ with its trailing backslash, and the file name a.csv.
            If m_sFullPath <> sFullPath Then
                m_bChanged = True

                m_sFullPath = sFullPath

                ' InStrRev2 gives the 1-based position of the backslash before the last one, so
                ' Substring(nPos - 1) keeps the parent folder and the file name; for C:\a.csv it
                ' returns 3 and the short path is \a.csv.
                nPos = InStrRev2(sFullPath, "\")
                If (nPos > 1) Then
                    m_sShortPath = sFullPath.Substring(nPos - 1)
                Else
                    m_sShortPath = sFullPath
                End If

                ' InStrRev is 1-based, so using its result as a length keeps the last backslash
                ' inside Folder, and FileName then starts right after it.
                m_sFolder = m_sFullPath.Substring(0, InStrRev(m_sFullPath, "\"))

                m_sFileName = m_sFullPath.Substring(m_sFolder.Length)

                nPos = InStrRev(sFullPath, ".")
                sExt = sFullPath.Substring(nPos)

            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the 1-based position of the second-to-last match by searching again in the text
    ''' before the last one, except when the last match sits at position 3, as in a drive root like
    ''' C:\, where that position is returned as is. Example: C:\data\in\a.csv has its last backslash
    ''' at 11, and searching C:\data\in gives 8.
    ''' </summary>
    Private Function InStrRev2(ByVal sStrChk As String, ByVal sStrMatch As String) As Integer
        Try
            Dim nPos As Integer

            nPos = InStrRev(sStrChk, sStrMatch)
            If (nPos <> 3) Then
                Return InStrRev(sStrChk.Substring(0, nPos - 1), sStrMatch)
            Else
                Return nPos
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    Public Overrides Function ToString() As String
        Return m_sFullPath
    End Function

End Class
