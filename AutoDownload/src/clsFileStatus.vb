' Holds the tracking state for one file: its path, an upload category, download and upload flags,
' and lists of parent and child keys. Each key list can be replaced outright or rebuilt from a
' comma-separated string. Nothing here enforces an order between setting these values.
Imports System
Imports xHawkEyeStructures.ZipFileHelper
Imports System.Timers
Imports xHawkEyeStructures.mdlFileImport

Public Class clsFileStatus

    Private m_alParentKeys As New ArrayList
    Public Property ParentKeys() As ArrayList
        Get
            Return m_alParentKeys
        End Get
        Set(ByVal value As ArrayList)
            m_alParentKeys = value
        End Set
    End Property

    Public WriteOnly Property ParentKeysStr() As String
        Set(ByVal value As String)
            ' This clears the ArrayList currently held. If a caller assigned its own list through
            ' ParentKeys, that caller's list is emptied and refilled too.
            m_alParentKeys.Clear()

            Dim sSplitKeys() As String
            Dim sKeyValue As String

            ' Entries are not trimmed and empty entries are kept. For example, "a,,b" yields three
            ' keys, the middle one empty, and "a, b" stores " b" with its leading space.
            sSplitKeys = value.Split(CChar(","))

            For Each sKeyValue In sSplitKeys
                m_alParentKeys.Add(sKeyValue)
            Next
        End Set
    End Property

    Private m_alChildKeys As New ArrayList
    Public Property ChildKeys() As ArrayList
        Get
            Return m_alChildKeys
        End Get
        Set(ByVal value As ArrayList)
            m_alChildKeys = value
        End Set
    End Property

    Public WriteOnly Property ChildKeysStr() As String
        Set(ByVal value As String)
            ' This parses the same way as ParentKeysStr: it clears the held list, which may be a
            ' caller's ArrayList, then adds every untrimmed piece.
            m_alChildKeys.Clear()

            Dim sSplitKeys() As String
            Dim sKeyValue As String

            sSplitKeys = value.Split(CChar(","))

            For Each sKeyValue In sSplitKeys
                m_alChildKeys.Add(sKeyValue)
            Next
        End Set
    End Property

    Private m_bDownloaded As Boolean
    Public Property Downloaded() As Boolean
        Get
            Return m_bDownloaded
        End Get
        Set(ByVal value As Boolean)
            m_bDownloaded = value
        End Set
    End Property

    Private m_bUploaded As Boolean
    Public Property Uploaded() As Boolean
        Get
            Return m_bUploaded
        End Get
        Set(ByVal value As Boolean)
            m_bUploaded = value
        End Set
    End Property

    Private m_UploadCategory As UploadCategory
    Public Property UploadCategory() As UploadCategory
        Get
            Return m_UploadCategory
        End Get
        Set(ByVal value As UploadCategory)
            m_UploadCategory = value
        End Set
    End Property

    Private m_sFile As String
    Public Property File() As String
        Get
            Return m_sFile
        End Get
        Set(ByVal value As String)
            m_sFile = value
        End Set
    End Property

End Class
