' Carries the settings for one file to load as plain properties: table, group, exchange, segment,
' path parts, separator, field list, procedure names, database and header and footer flags. Update
' is the only member with logic. It stores a new full path, derives the folder, file name and
' short path through the private InStrRev2 helper and raises the changed flag. ToString returns
' the full path, so the object shows as its path wherever it is listed.
Option Strict On
Option Explicit On 
Option Compare Binary

Imports System.Data.SqlClient
Friend Class clsBODProcess
    Private m_sTableName As String = String.Empty
    Private m_sFileGroup As String = String.Empty
    Private m_GroupName As String = String.Empty
    Private m_sExch As String = String.Empty
    Private m_sExchType As String = String.Empty
    Private m_sFullPath As String = String.Empty
    ''' <summary>
    ''' Starts at -1 until a caller assigns a segment.
    ''' </summary>
    Private m_iSegment As Int32 = -1
    Private m_sFileName As String = String.Empty
    Private m_sFile As String = String.Empty
    Private m_sFileType As String = String.Empty
    Private m_sShortPath As String = String.Empty
    Private m_sFolder As String = String.Empty
    Private m_sExtensions As String = String.Empty
    Private m_sDescription As String = String.Empty
    Private m_sSeparator As String = String.Empty
    Private m_sFields As String = String.Empty
    Private m_sPreSPName As String = String.Empty
    Private m_sPostSPName As String = String.Empty
    Private m_sDBName As String = String.Empty
    ''' <summary>
    ''' Update sets this to True whenever it stores a different path; nothing in this class sets it
    ''' back to False, so it stays raised until a caller assigns bChanged.
    ''' </summary>
    Private m_bChanged As Boolean = False
    Private m_bIgnoreFirstLine As Boolean = False
    Private m_bIgnoreFooter As Boolean = False

    Public Property sTableName() As String
        Get
            Return m_sTableName
        End Get
        Set(ByVal Value As String)
            m_sTableName = Value
        End Set
    End Property
    Public Property sFileGroup() As String
        Get
            Return m_sFileGroup
        End Get
        Set(ByVal Value As String)
            m_sFileGroup = Value
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes m_sFileGroup, the same field as sFileGroup, so the two properties always
    ''' hold the same value; m_GroupName is not touched by either.
    ''' </summary>
    Public Property sGroupName() As String
        Get
            Return m_sFileGroup
        End Get
        Set(ByVal Value As String)
            m_sFileGroup = Value
        End Set
    End Property
    Public Property sExch() As String
        Get
            Return m_sExch
        End Get
        Set(ByVal Value As String)
            m_sExch = Value
        End Set
    End Property
    Public Property sExchType() As String
        Get
            Return m_sExchType
        End Get
        Set(ByVal Value As String)
            m_sExchType = Value
        End Set
    End Property

    Public Property sFullPath() As String
        Get
            Return m_sFullPath
        End Get
        Set(ByVal Value As String)
            m_sFullPath = Value
        End Set
    End Property
    Public Property iSegment() As Int32
        Get
            Return m_iSegment
        End Get
        Set(ByVal Value As Int32)
            m_iSegment = Value
        End Set
    End Property
    Public Property sFileName() As String
        Get
            Return m_sFileName
        End Get
        Set(ByVal Value As String)
            m_sFileName = Value
        End Set
    End Property
    Public Property sFile() As String
        Get
            Return m_sFile
        End Get
        Set(ByVal Value As String)
            m_sFile = Value
        End Set
    End Property
    Public Property sFileType() As String
        Get
            Return m_sFileType
        End Get
        Set(ByVal Value As String)
            m_sFileType = Value
        End Set
    End Property
    Public Property sShortPath() As String
        Get
            Return m_sShortPath
        End Get
        Set(ByVal Value As String)
            m_sShortPath = Value
        End Set
    End Property
    ''' <summary>
    ''' Trimmed on read only: the setter stores the value as given. Update fills the field with the
    ''' folder including its trailing backslash, e.g. "C:\Data\NSE\".
    ''' </summary>
    Public Property sFolder() As String
        Get
            Return m_sFolder.Trim()
        End Get
        Set(ByVal Value As String)
            m_sFolder = Value
        End Set
    End Property
    ''' <summary>
    ''' Trimmed on read only, as with sFolder.
    ''' </summary>
    Public Property sExtensions() As String
        Get
            Return m_sExtensions.Trim()
        End Get
        Set(ByVal Value As String)
            m_sExtensions = Value
        End Set
    End Property
    Public Property sDescription() As String
        Get
            Return m_sDescription
        End Get
        Set(ByVal Value As String)
            m_sDescription = Value
        End Set
    End Property
    ''' <summary>
    ''' Kept as given: clsUploadFile trims it, unless it is only whitespace, such as a tab or a space.
    ''' </summary>
    Public Property sSeparator() As String
        Get
            Return m_sSeparator
        End Get
        Set(ByVal Value As String)
            m_sSeparator = Value
        End Set
    End Property
    Public Property sFields() As String
        Get
            Return m_sFields
        End Get
        Set(ByVal Value As String)
            m_sFields = Value
        End Set
    End Property
    Public Property sPreSPName() As String
        Get
            Return m_sPreSPName
        End Get
        Set(ByVal Value As String)
            m_sPreSPName = Value
        End Set
    End Property
    Public Property sPostSPName() As String
        Get
            Return m_sPostSPName
        End Get
        Set(ByVal Value As String)
            m_sPostSPName = Value
        End Set
    End Property
    Public Property sDBName() As String
        Get
            Return m_sDBName
        End Get
        Set(ByVal Value As String)
            m_sDBName = Value
        End Set
    End Property

    Public Property bChanged() As Boolean
        Get
            Return m_bChanged
        End Get
        Set(ByVal Value As Boolean)
            m_bChanged = Value
        End Set
    End Property


    Public Property bIgnoreFirstLine() As Boolean
        Get
            Return m_bIgnoreFirstLine
        End Get
        Set(ByVal Value As Boolean)
            m_bIgnoreFirstLine = Value
        End Set
    End Property

    Public Property bIgnoreFooter() As Boolean
        Get
            Return m_bIgnoreFooter
        End Get
        Set(ByVal Value As Boolean)
            m_bIgnoreFooter = Value
        End Set
    End Property

    ''' <summary>
    ''' Splits a new full path into folder, file name and short path, and flags the object as
    ''' changed; any exception is logged rather than passed to the caller.
    ''' </summary>
    Public Sub Update(ByVal sFullPath As String)
        Try

            ' Runs only when the stored path is not Nothing and, once trimmed, differs from the
            ' new path; a repeat call with the same path leaves every field and the changed flag
            ' as they were.
            If Not (IsNothing(m_sFullPath) OrElse m_sFullPath.Trim = sFullPath) Then
                m_bChanged = True
                m_sFullPath = sFullPath

                ' The short path keeps the last folder and the file name with a leading backslash:
                ' for "C:\Data\NSE\bhav.csv" the split is at 8, giving "\NSE\bhav.csv". A result
                ' of 0 or 1 keeps the whole path.
                Dim iSplitAt As Int32 = InStrRev2(sFullPath, "\")
                If iSplitAt > 1 Then
                    m_sShortPath = sFullPath.Substring(iSplitAt - 1)
                Else
                    m_sShortPath = sFullPath
                End If

                ' InStrRev is 1-based, so the length equals the index just past the last backslash
                ' and the folder keeps it: "C:\Data\NSE\" and then "bhav.csv". With no backslash
                ' the folder is empty and the file name is the whole path.
                m_sFolder = m_sFullPath.Substring(0, InStrRev(m_sFullPath, "\"))
                m_sFileName = m_sFullPath.Substring(m_sFolder.Length)

                Dim iPos As Int32 = InStrRev(sFullPath, ".")
                Dim sExt As String = sFullPath.Substring(iPos)
            End If
        Catch ex As Exception
            ' The flag and full path are set before the splitting, so if a later step throws they
            ' keep their new values while the path parts keep their old ones.
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the 1-based position of the second-to-last match, found by searching again in the
    ''' text before the last match.
    ''' </summary>
    Private Function InStrRev2(ByVal sStrChk As String, ByVal sStrMatch As String) As Int32
        Try
            Dim iPos As Int32 = InStrRev(sStrChk, sStrMatch)
            ' A last backslash at position 3, as in "C:\bhav.csv", is returned as it is, so the
            ' short path becomes "\bhav.csv".
            If iPos <> 3 Then
                ' With one backslash elsewhere, e.g. "Data\x.csv", the second search finds nothing
                ' and returns 0. With none, iPos - 1 is -1, Substring throws, the error is logged
                ' and the function returns 0.
                Return InStrRev(sStrChk.Substring(0, iPos - 1), sStrMatch)
            Else
                Return iPos
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function


    ''' <summary>
    ''' List and combo controls show this text for the object.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return m_sFullPath
    End Function
End Class
