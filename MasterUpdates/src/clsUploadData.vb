' Holds the settings for one upload file: its path pieces, dialog filter, target table, field
' list, separator, PreSP and PostSP texts, file type and exchange segment. Most properties just
' store what callers set. Update is the member that derives state: it splits a full path into
' ShortPath, Folder and FileName, builds Filter from the extension and sets Changed. ToString
' returns the full path, so a list control holding these objects shows the path.
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.clsCommon
Imports xHawkEyeStructures
Public Class clsUploadData

    Dim m_sFullPath As String
    Dim m_sShortPath As String
    Dim m_sFolder As String
    Dim m_sFilter As String
    Dim m_bChanged As Boolean = False
    Dim m_sTableName As String
    Dim m_sDescription As String
    Dim m_sFields As String
    Dim m_sFileName As String
    Dim m_bIgnoreFirstLine As Boolean
    Dim m_sSeparator As String
    Dim m_sPreSP As String
    Dim m_sPostSP As String
    Dim m_sFileType As String

    Dim m_Segment As Custom.ExchSegment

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
        Set(ByVal value As String)
            m_sFilter = value
        End Set
        Get
            Return m_sFilter
        End Get
    End Property

    ''' <summary>
    ''' Update sets this to True when the path differs, and nothing in this class resets it; callers
    ''' clear it through this setter.
    ''' </summary>
    Public Property Changed() As Boolean
        Set(ByVal value As Boolean)
            m_bChanged = value
        End Set
        Get
            Return m_bChanged
        End Get
    End Property

    Public Property TableName() As String
        Set(ByVal value As String)
            m_sTableName = value
        End Set
        Get
            Return m_sTableName
        End Get
    End Property

    Public Property Description() As String
        Set(ByVal value As String)
            m_sDescription = value
        End Set
        Get
            Return m_sDescription
        End Get
    End Property

    Public Property FileType() As String
        Set(ByVal value As String)
            m_sFileType = value
        End Set
        Get
            Return m_sFileType
        End Get
    End Property

    Public Property Fields() As String
        Set(ByVal value As String)
            m_sFields = value
        End Set
        Get
            Return m_sFields
        End Get
    End Property

    Public ReadOnly Property FileName() As String
        Get
            Return m_sFileName
        End Get
    End Property

    Public Property IgnoreFirstLine() As Boolean
        Set(ByVal value As Boolean)
            m_bIgnoreFirstLine = value
        End Set
        Get
            Return m_bIgnoreFirstLine
        End Get
    End Property

    Public Property Separator() As String
        Set(ByVal value As String)
            ' Surrounding whitespace is trimmed unless the separator is itself whitespace, such as a tab or space.
            ' Assigning Nothing throws.
            If value.Trim = "" Then m_sSeparator = value Else m_sSeparator = value.Trim
        End Set
        Get
            ' Returns Nothing if no separator was ever assigned.
            Return m_sSeparator
        End Get
    End Property

    Public Property PreSP() As String
        Set(ByVal value As String)
            m_sPreSP = value
        End Set
        Get
            Return m_sPreSP
        End Get
    End Property

    Public Property PostSP() As String
        Set(ByVal value As String)
            m_sPostSP = value
        End Set
        Get
            Return m_sPostSP
        End Get
    End Property

    Public Property Segment() As Custom.ExchSegment
        Set(ByVal value As Custom.ExchSegment)
            m_Segment = value
        End Set
        Get
            Return m_Segment
        End Get
    End Property

    ''' <summary>
    ''' Nothing happens when the path is unchanged. On a new instance the stored path is Nothing,
    ''' which VB compares as equal to an empty string, so Update("") changes nothing.
    ''' </summary>
    Public Sub Update(ByVal sFullPath As String)
        Try
            Dim sExt As String
            Dim iPos As Integer

            If m_sFullPath <> sFullPath Then
                m_bChanged = True
                m_sFullPath = sFullPath

                ' ShortPath keeps the last folder and the file name. Example: for
                ' "C:\data\in\file.csv", InStrRev2 returns 8, so Substring(7) gives
                ' "\in\file.csv". With a single backslash, as in "C:\file.csv", InStrRev2 returns
                ' 0 and ShortPath is the whole path.
                iPos = InStrRev2(sFullPath, "\")
                If iPos > 1 Then
                    m_sShortPath = sFullPath.Substring(iPos - 1)
                Else
                    m_sShortPath = sFullPath
                End If
                ' Folder keeps its trailing backslash ("C:\data\in\"). A path with no backslash
                ' gives an empty Folder, and FileName is then the whole path.
                m_sFolder = m_sFullPath.Substring(0, InStrRev(m_sFullPath, "\"))
                m_sFileName = m_sFullPath.Substring(m_sFolder.Length)

                ' InStrRev is 1-based, so using it as a 0-based Substring start skips the dot
                ' itself: "file.csv" gives "csv". With no dot it returns 0, and the whole path is
                ' taken as the extension.
                iPos = InStrRev(sFullPath, ".")
                sExt = sFullPath.Substring(iPos)

                ' Overwrites any Filter set earlier, using the OpenFileDialog format, for example
                ' "csv files (*.csv)|*.csv|All files (*.*)|*.*".
                m_sFilter = sExt & " files (*." & sExt & ")|*." & sExt & "|All files (*.*)|*.*"
            End If
        Catch ex As Exception
            ' A failure here leaves in place whatever was already assigned above, including
            ' Changed and FullPath.
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the 1-based position of the next-to-last occurrence of sStrMatch by searching again
    ''' in the text before the last occurrence. It returns 0 when there is no match, when the last
    ''' match is at position 1, when no earlier match exists, or after a logged exception.
    ''' </summary>
    Private Function InStrRev2(ByVal sStrChk As String, ByVal sStrMatch As String) As Integer
        Try
            Dim iPos As Integer
            iPos = InStrRev(sStrChk, sStrMatch)
            If iPos > 1 Then
                Return InStrRev(sStrChk.Substring(0, iPos - 1), sStrMatch)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    Public Overrides Function ToString() As String
        Return m_sFullPath
    End Function

End Class
