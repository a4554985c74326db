Imports System.IO
Imports System.Text
Imports System.Data.SqlClient
Imports ClassLibrary.mdlCommon

''' <summary>
''' The upload log and the export-file writers the server's menus call.
''' - CreateUploadLog writes the UploadLog rows that Tools > File Upload Status lists
'''   (xHawkEyeServer frmProcess.LoadFileUploadStatus: FileName, FileType, Status, UploadedOn, today's rows).
''' - GenCSVFile/GenCSVFile3/GenCSPFile/GenCSPNewFile/GenACERFile write the files of Generate File
'''   (xHawkEyeServer frmProcess.DoGenerateFileProcess) and of the report export (xHawkEyeServer frmExportReport.ExportData):
'''   one line per row, fields joined by commas. Where the caller names no file, the file is
'''   "Output Files\" + key + yyyyMMdd under the program folder, as the callers name theirs.
''' </summary>
Public Module mdlCommon

    ''' <summary>
    ''' Records an upload's status in UploadLog. "Started" opens a row for the file; a later status
    ''' for the same file and type today (Success, Failed) closes that row, so the status screen shows
    ''' one line per upload with its latest state. UploadedOn is stored as a number (D2N), which the
    ''' status screen reads back with dbo.ntod / N2D.
    ''' </summary>
    Public Sub CreateUploadLog(ByVal sFileName As String, ByVal sFileType As String, ByVal sConnStr As String, ByVal sStatus As String)
        Try
            Using oConn As New SqlConnection(sConnStr)
                oConn.Open()
                Dim iRows As Integer = 0
                If sStatus.Trim.ToUpper <> "STARTED" Then
                    Using oCmd As New SqlCommand("UPDATE UploadLog SET Status=@Status, UploadedOn=@UploadedOn WHERE FileName=@FileName AND FileType=@FileType AND Status='Started' AND UploadedOn>=@DayStart", oConn)
                        oCmd.Parameters.AddWithValue("@Status", sStatus)
                        oCmd.Parameters.AddWithValue("@UploadedOn", D2N(Now))
                        oCmd.Parameters.AddWithValue("@FileName", sFileName)
                        oCmd.Parameters.AddWithValue("@FileType", sFileType)
                        oCmd.Parameters.AddWithValue("@DayStart", D2N(Now.Date))
                        iRows = oCmd.ExecuteNonQuery()
                    End Using
                End If
                If iRows = 0 Then
                    Using oCmd As New SqlCommand("INSERT INTO UploadLog (FileName, FileType, Status, UploadedOn) VALUES (@FileName, @FileType, @Status, @UploadedOn)", oConn)
                        oCmd.Parameters.AddWithValue("@FileName", sFileName)
                        oCmd.Parameters.AddWithValue("@FileType", sFileType)
                        oCmd.Parameters.AddWithValue("@Status", sStatus)
                        oCmd.Parameters.AddWithValue("@UploadedOn", D2N(Now))
                        oCmd.ExecuteNonQuery()
                    End Using
                End If
            End Using
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes a table to a CSV file: a header line of column names when bHeader, then one line per
    ''' row. bAppend adds to an existing file instead of replacing it (xHawkEyeServer frmExportReport passes
    ''' True, False: header, new file).
    ''' </summary>
    Public Function GenCSVFile(ByVal dt As DataTable, ByVal sFileName As String, ByVal bHeader As Boolean, ByVal bAppend As Boolean) As Boolean
        Try
            Dim sDir As String = Path.GetDirectoryName(sFileName)
            If sDir <> "" AndAlso Not Directory.Exists(sDir) Then Directory.CreateDirectory(sDir)
            Using sw As New StreamWriter(sFileName, bAppend)
                If bHeader Then
                    Dim aNames(dt.Columns.Count - 1) As String
                    For i As Integer = 0 To dt.Columns.Count - 1
                        aNames(i) = CSVField(dt.Columns(i).ColumnName)
                    Next
                    sw.WriteLine(String.Join(",", aNames))
                End If
                WriteRows(sw, dt)
            End Using
            Return True
        Catch ex As Exception
            ErrorLog(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs a SELECT and writes its rows to sFileName (xHawkEyeServer frmProcess OLDSTOCK, NEWCTCLSTOCK).
    ''' The key names the run in the upload log.
    ''' </summary>
    Public Function GenCSVFile(ByVal sKey As String, ByVal sSQL As String, ByVal sFileName As String, ByVal sConnStr As String, ByVal bHeader As Boolean) As Boolean
        Return GenFile(sKey, sSQL, CommandType.Text, sFileName, sConnStr, bHeader, "")
    End Function

    ''' <summary>
    ''' Runs a stored procedure and writes its rows to sFileName (xHawkEyeServer frmProcess OLDLIMIT,
    ''' OLDSCHEME, CTCLLIMIT, CTCLSCHEME), no header line.
    ''' </summary>
    Public Function GenCSVFile3(ByVal sKey As String, ByVal sSP As String, ByVal sFileName As String, ByVal sConnStr As String) As Boolean
        Return GenFile(sKey, sSP, CommandType.StoredProcedure, sFileName, sConnStr, False, "")
    End Function

    ''' <summary>
    ''' Runs a stored procedure and writes the CSP upload file Output Files\&lt;key&gt;&lt;yyyyMMdd&gt;.CSP.
    ''' </summary>
    Public Function GenCSPFile(ByVal sKey As String, ByVal sSP As String, ByVal sConnStr As String) As Boolean
        Return GenFile(sKey, sSP, CommandType.StoredProcedure, OutputFile(sKey, ".CSP"), sConnStr, False, "")
    End Function

    ''' <summary>
    ''' Runs a stored procedure and writes the new-format upload file Output Files\&lt;key&gt;&lt;yyyyMMdd&gt;.CSV,
    ''' whose first line is the upload title the caller passes (e.g. "Client Margin").
    ''' </summary>
    Public Function GenCSPNewFile(ByVal sKey As String, ByVal sSP As String, ByVal sConnStr As String, ByVal sTitle As String) As Boolean
        Return GenFile(sKey, sSP, CommandType.StoredProcedure, OutputFile(sKey, ".CSV"), sConnStr, False, sTitle)
    End Function

    ''' <summary>
    ''' Runs a SELECT whose columns are already the record layout (record type first, e.g. '03',
    ''' and 'USL' last: xHawkEyeServer frmProcess AMR, BEN, DPF, FNO) and writes Output Files\&lt;key&gt;&lt;yyyyMMdd&gt;.TXT.
    ''' </summary>
    Public Function GenACERFile(ByVal sKey As String, ByVal sSQL As String, ByVal sConnStr As String) As Boolean
        Return GenFile(sKey, sSQL, CommandType.Text, OutputFile(sKey, ".TXT"), sConnStr, False, "")
    End Function

    Private Function OutputFile(ByVal sKey As String, ByVal sExt As String) As String
        Return Path.Combine(Path.Combine(Application.StartupPath, "Output Files"), sKey & Now.ToString("yyyyMMdd") & sExt)
    End Function

    Private Function GenFile(ByVal sKey As String, ByVal sCmdText As String, ByVal eCmdType As CommandType, ByVal sFileName As String, ByVal sConnStr As String, ByVal bHeader As Boolean, ByVal sTitle As String) As Boolean
        Try
            CreateUploadLog(sKey, "GenerateFile", sConnStr, "Started")
            Dim dt As New DataTable
            Using oConn As New SqlConnection(sConnStr)
                Using oCmd As New SqlCommand(sCmdText, oConn)
                    oCmd.CommandType = eCmdType
                    oCmd.CommandTimeout = 0
                    Using oDA As New SqlDataAdapter(oCmd)
                        oDA.Fill(dt)
                    End Using
                End Using
            End Using
            Dim bDone As Boolean
            If sTitle <> "" Then
                Dim sDir As String = Path.GetDirectoryName(sFileName)
                If sDir <> "" AndAlso Not Directory.Exists(sDir) Then Directory.CreateDirectory(sDir)
                File.WriteAllText(sFileName, sTitle & Environment.NewLine)
                bDone = GenCSVFile(dt, sFileName, bHeader, True)
            Else
                bDone = GenCSVFile(dt, sFileName, bHeader, False)
            End If
            CreateUploadLog(sKey, "GenerateFile", sConnStr, If(bDone, "Success", "Failed"))
            Return bDone
        Catch ex As Exception
            ErrorLog(ex)
            CreateUploadLog(sKey, "GenerateFile", sConnStr, "Failed")
            Return False
        End Try
    End Function

    Private Sub WriteRows(ByVal sw As StreamWriter, ByVal dt As DataTable)
        Dim aVals(dt.Columns.Count - 1) As String
        For Each dr As DataRow In dt.Rows
            For i As Integer = 0 To dt.Columns.Count - 1
                aVals(i) = CSVField(If(IsDBNull(dr(i)), "", Convert.ToString(dr(i))))
            Next
            sw.WriteLine(String.Join(",", aVals))
        Next
    End Sub

    ''' <summary>A value holding a comma, quote or line break is quoted, with quotes doubled.</summary>
    Private Function CSVField(ByVal sVal As String) As String
        If sVal.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then
            Return """" & sVal.Replace("""", """""") & """"
        End If
        Return sVal
    End Function
End Module
