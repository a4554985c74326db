Imports ClassLibrary.mdlCommon
Imports System.Data.SqlClient
Imports xHawkEyeStructures.mdlFileImport
Imports System.Net
Imports System.Threading
''' <summary>
''' Carries the state of one FTP operation between the code that starts it and the code that waits
''' on it: the request, file name, status text, any exception raised and a cancellation flag, plus
''' an event for signalling completion.
''' </summary>
Public Class FtpState

    Private m_wait As ManualResetEvent
    Private m_Request As FtpWebRequest
    Private m_sFileName As String
    Private m_Ex As Exception = Nothing
    Private m_sStatus As String
    Private m_bCancelled As Boolean = False

    Sub New()
        ' The event starts unsignaled, so anything waiting on OperationComplete blocks until some
        ' code calls Set on it.
        m_wait = New ManualResetEvent(False)
    End Sub

    Public ReadOnly Property OperationComplete() As ManualResetEvent
        Get
            Return m_wait
        End Get
    End Property

    Public Property Request() As FtpWebRequest
        Get
            Return m_Request
        End Get
        Set(ByVal value As FtpWebRequest)
            m_Request = value
        End Set
    End Property

    Public Property FileName As String
        Get
            Return m_sFileName
        End Get
        Set(value As String)
            m_sFileName = value
        End Set
    End Property

    Public Property Exception() As Exception
        Get
            Return m_Ex
        End Get
        Set(ByVal value As Exception)
            m_Ex = value
        End Set
    End Property

    Public Property Status() As String
        Get
            Return m_sStatus
        End Get
        Set(ByVal value As String)
            m_sStatus = value
        End Set
    End Property

    Public Property Cancelled() As Boolean
        Get
            Return m_bCancelled
        End Get
        Set(ByVal value As Boolean)
            m_bCancelled = value
        End Set
    End Property


End Class

''' <summary>
''' Loads the file import definitions for one key from the database into an array of stUploadData,
''' one entry per returned row.
''' </summary>
Public Class clsUploadDataNew

    ''' <summary>
    ''' Starts as an empty array rather than Nothing, so ToString and other Length checks work even
    ''' when the constructor loads nothing.
    ''' </summary>
    Public ostUploadData As stUploadData() = New stUploadData() {}
    Public Sub New()

    End Sub
    Public Sub New(ByVal sKey As String, ByVal sConStr As String)
        Try
            Dim Conn As New ClassLibrary.clsADO
            With Conn
                .BuildNewSQLCommand("Proc_GetFileImportNew")
                .AddParameterToSQLCommand(SqlDbType.VarChar, "@Key", sKey, ParameterDirection.Input)
                Dim dt As DataTable = .GetDataTableFromSP(sConStr)
                ' When the procedure returns no table or no rows, the array stays empty.
                If Not IsNothing(dt) AndAlso dt.Rows.Count > 0 Then
                    ' ReDim sizes the array to exactly the row count, so index ir matches row ir.
                    ReDim ostUploadData(dt.Rows.Count - 1)
                    For ir As Integer = 0 To dt.Rows.Count - 1
                        ' sFullPath and sFileName are both filled from the same FileName column.
                        ostUploadData(ir).sFullPath = Conv2Str(dt.Rows(ir)("FileName"))
                        ostUploadData(ir).sFields = Conv2Str(dt.Rows(ir)("Fields"))
                        ostUploadData(ir).iSegment = Conv2Int(dt.Rows(ir)("Segment"))
                        ostUploadData(ir).sColSeparator = Conv2Str(dt.Rows(ir)("ColSeparator"))
                        ostUploadData(ir).sLineSeparator = Conv2Str(dt.Rows(ir)("LineSeparator"))
                        ostUploadData(ir).sFilter = Conv2Str(dt.Rows(ir)("EXTENSIONS"))
                        ostUploadData(ir).sTableName = Conv2Str(dt.Rows(ir)("TableName"))
                        ostUploadData(ir).sDescription = Conv2Str(dt.Rows(ir)("Description"))
                        ostUploadData(ir).sFileName = Conv2Str(dt.Rows(ir)("FileName"))
                        ostUploadData(ir).iNoofLine2IgnorefromHdr = Conv2Int(dt.Rows(ir)("HdrLines2Ignore"))
                        ostUploadData(ir).iNoofLine2Ignorefromftr = Conv2Int(dt.Rows(ir)("FtrLines2Ignore"))
                        ostUploadData(ir).sFileGroup = Conv2Str(dt.Rows(ir)("FileGroup"))
                        ostUploadData(ir).sPreSP = Conv2Str(dt.Rows(ir)("PreSP"))
                        ostUploadData(ir).sPostSP = Conv2Str(dt.Rows(ir)("PostSP"))
                        ostUploadData(ir).sFileType = Conv2Str(dt.Rows(ir)("FileType"))
                        ostUploadData(ir).File2Upload = Conv2Str(dt.Rows(ir)("File2Upload"))
                        ' CShort converts directly, without Conv2Int, so a DBNull UpdCat throws;
                        ' the catch below then logs it, and this row and all later rows keep their
                        ' default values.
                        ostUploadData(ir).objUploadCategory = CType(CShort(dt.Rows(ir)("UpdCat")), UploadCategory)
                        ' HasDate is stored twice: as a Boolean that is True for any nonzero
                        ' value, and as the raw integer in iHasdate.
                        ostUploadData(ir).HasDate = (Conv2Int(dt.Rows(ir)("HasDate")) <> 0)
                        ostUploadData(ir).iHasdate = Conv2Int(dt.Rows(ir)("HasDate"))
                        ostUploadData(ir).sUserID = Conv2Str(dt.Rows(ir)("USERID"))
                        ' When the result set has a TMCODE column, its value replaces the USERID
                        ' value just read.
                        If dt.Columns.IndexOf("TMCODE") >= 0 Then
                            ostUploadData(ir).sUserID = Conv2Str(dt.Rows(ir)("TMCODE"))
                        End If
                    Next
                End If
            End With
        Catch ex As Exception
            ' Errors are logged and not rethrown, so the object keeps whatever rows were loaded
            ' before the failure.
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub Update(ByVal sFullPath As String)
        Try

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the position of the last occurrence of sStrMatch if that is position 3, otherwise
    ''' the position of the occurrence before it; for "C:\a\b.txt" and "\" the last match is 5, so
    ''' it searches "C:\a" and returns 3.
    ''' </summary>
    Private Function InStrRev2(ByVal sStrChk As String, ByVal sStrMatch As String) As Integer
        Try
            Dim iResult As Integer = InStrRev(sStrChk, sStrMatch)
            Select Case iResult
                Case 3
                    Return iResult
                Case Else
                    ' If there is no match, iResult is 0 and Substring(0, -1) throws; the catch
                    ' logs it, and the function returns the Integer default of 0.
                    Return InStrRev(sStrChk.Substring(0, iResult - 1), sStrMatch)
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Reads the first record, or returns an empty string when no record has been loaded.
    ''' </summary>
    Public Overrides Function ToString() As String
        If ostUploadData.Length = 0 Then Return String.Empty
        Return ostUploadData(0).sFullPath
    End Function
End Class
