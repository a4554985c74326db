''' <summary>
''' Groups an upload category enum with a structure that holds the settings for importing one file.
''' The Dim fields of stUploadData are public, and its String fields stay Nothing until they are
''' assigned.
''' </summary>
Public Module mdlFileImport
    Public Enum UploadCategory As Int16
        ScripMaster = 1
        SPAN = 2
        ''' <summary>
        ''' SpanFile and ContractFile alias SPAN and Other, so they compare equal and ToString may
        ''' return either name.
        ''' </summary>
        SpanFile = SPAN
        Other = 3
        ContractFile = Other
        AutoSPAN = 4
    End Enum

    Public Structure stUploadData
        Dim iSegment As Int32
        Dim sFullPath As String
        Dim sFields As String
        Dim sColSeparator As String
        Dim sLineSeparator As String
        Dim sShortPath As String
        Dim sFolder As String
        Dim sFilter As String
        Dim bChanged As Boolean
        Dim sTableName As String
        Dim sDescription As String
        Dim sFileName As String
        Dim iNoofLine2IgnorefromHdr As Int32
        Dim iNoofLine2Ignorefromftr As Int32
        Dim sFileGroup As String
        Dim sPreSP As String
        Dim sPostSP As String
        Dim sFileType As String
        Dim File2Upload As String
        Dim objUploadCategory As UploadCategory
        Dim HasDate As Boolean
        Dim iHasdate As Int32
        Dim sUserID As String

    End Structure
End Module
