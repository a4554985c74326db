' Turns a DataTable or an array of DataRows into delimited text, one line per row ending in CRLF,
' and builds the header and footer lines of a pipe-separated file. GenerateCSV and GeneratePipeSep
' pass their separator to GenerateFile, and GenerateCommaSep calls GenerateCommaSepFile, whose
' body matches GenerateFile. Each function catches its own exceptions, logs them and returns an
' empty string, so a caller cannot tell a failure from an empty result. Values are written with
' ToString and are neither quoted nor escaped, so a DBNull becomes an empty field and a value
' containing the separator splits into extra fields.
Imports ClassLibrary
Imports System.Text

Public Module mdlFileGen

    Public Function GenerateCSV(ByVal dt As DataTable, Optional ByVal bWriteHeader As Boolean = False, Optional ByVal isLogFile As Boolean = False) As String
        Try
            Return GenerateFile(dt, ",", bWriteHeader, isLogFile)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return ""
        End Try
    End Function

    Public Function GeneratePipeSep(ByVal dt As DataTable, Optional ByVal bWriteHeader As Boolean = False, Optional ByVal isLogFile As Boolean = False) As String
        Try
            Return GenerateFile(dt, "|", bWriteHeader, isLogFile)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return ""
        End Try
    End Function

    Public Function GenerateCommaSep(ByVal dt As DataTable, Optional ByVal bWriteHeader As Boolean = False, Optional ByVal isLogFile As Boolean = False) As String
        Try
            Return GenerateCommaSepFile(dt, ",", bWriteHeader, isLogFile)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return ""
        End Try
    End Function

    ''' <param name="dt">datatable</param>
    ''' <param name="sSeperator">seperator char</param>
    ''' <returns>string in the required format</returns>
    Public Function GenerateCommaSepFile(ByVal dt As DataTable, Optional ByVal sSeperator As String = ",", Optional ByVal bWriteHeader As Boolean = False, Optional ByVal isLogFile As Boolean = False) As String
        ' isLogFile leaves out the last column. With 5 columns and isLogFile set, 4 are written:
        ' columns 0 to 2, each followed by the separator, then column 3 followed by CRLF.
        Try
            Dim sbdr As New System.Text.StringBuilder 'Takes less space
            Dim intColCnt As Integer = dt.Columns.Count
            Dim intColCnt_Adj As Integer = intColCnt
            If isLogFile Then intColCnt_Adj -= 1
            ' A table with no columns, or with one column and isLogFile set, makes the last index
            ' -1; the resulting exception is caught and an empty string is returned.
            If bWriteHeader = True Then
                For intCtr As Integer = 0 To intColCnt_Adj - 2
                    sbdr.Append(dt.Columns(intCtr).ColumnName + sSeperator)
                Next intCtr
                sbdr.Append(dt.Columns(intColCnt_Adj - 1).ColumnName + vbCrLf)
            End If
            For iRowCtr As Integer = 0 To dt.Rows.Count - 1
                For intColCtr As Integer = 0 To intColCnt_Adj - 2
                    sbdr.Append(dt.Rows(iRowCtr)(intColCtr).ToString + sSeperator)
                Next intColCtr
                sbdr.Append(dt.Rows(iRowCtr)(intColCnt_Adj - 1).ToString + vbCrLf)
            Next iRowCtr
            Return sbdr.ToString
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' The column count comes from the first row, so an empty array throws and an empty string is
    ''' returned. Without isLogFile, 6 columns give an adjusted value of 3, so the loop writes
    ''' columns 0 to 3 with separators, then column 5 with CRLF, and column 4 is skipped. With
    ''' isLogFile the adjusted value is 4, so all 6 columns are written.
    ''' </summary>
    Public Function GenerateFilefromRows(ByVal dr() As DataRow, Optional ByVal sSeperator As String = ",", Optional ByVal bWriteHeader As Boolean = False, Optional ByVal isLogFile As Boolean = False) As String
        Try
            Dim sbdr As New System.Text.StringBuilder 'Takes less space
            Dim intColCnt As Integer = dr(0).ItemArray.Length
            Dim intColCnt_Adj As Integer = intColCnt - 3
            If isLogFile Then intColCnt_Adj = intColCnt - 2
            For iRowCtr As Integer = 0 To dr.Length - 1
                For intColCtr As Integer = 0 To intColCnt_Adj
                    sbdr.Append(dr(iRowCtr)(intColCtr).ToString + sSeperator)
                Next intColCtr
                sbdr.Append(dr(iRowCtr)(intColCnt - 1).ToString + vbCrLf)
            Next iRowCtr
            Return sbdr.ToString
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return ""
        End Try
    End Function

    ''' <param name="dt">datatable</param>
    ''' <param name="sSeperator">seperator char</param>
    ''' <returns>string in the required format</returns>
    Public Function GenerateFile(ByVal dt As DataTable, Optional ByVal sSeperator As String = ",", Optional ByVal bWriteHeader As Boolean = False, Optional ByVal isLogFile As Boolean = False) As String
        ' Follows the same output rules as GenerateCommaSepFile; when a header is requested, it
        ' uses the same adjusted column count as the rows.
        Try
            Dim sbdr As New System.Text.StringBuilder 'Takes less space
            Dim intColCnt As Integer = dt.Columns.Count
            Dim intColCnt_Adj As Integer = intColCnt
            If isLogFile Then intColCnt_Adj -= 1
            If bWriteHeader = True Then
                For intCtr As Integer = 0 To intColCnt_Adj - 2
                    sbdr.Append(dt.Columns(intCtr).ColumnName + sSeperator)
                Next intCtr
                sbdr.Append(dt.Columns(intColCnt_Adj - 1).ColumnName + vbCrLf)
            End If
            For iRowCtr As Integer = 0 To dt.Rows.Count - 1
                For intColCtr As Integer = 0 To intColCnt_Adj - 2
                    sbdr.Append(dt.Rows(iRowCtr)(intColCtr).ToString + sSeperator)
                Next intColCtr
                sbdr.Append(dt.Rows(iRowCtr)(intColCnt_Adj - 1).ToString + vbCrLf)
            Next iRowCtr
            Return sbdr.ToString
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return ""
        End Try
    End Function


    ''' <summary>
    ''' The header line joins 00, the identifier, today's date as yyyyMMdd and 01 with pipes, and
    ''' ends in CRLF.
    ''' </summary>
    Public Function GenerateACERCHdr(ByVal dt As DataTable, ByVal sFileIdentifier As String) As String
        Try
            Return "00|" + sFileIdentifier + "|" + Date.Today.ToString("yyyyMMdd") + "|01" + vbCrLf
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' The footer line is 99 followed by the number of data rows; for example, 250 rows give 99|250
    ''' followed by CRLF.
    ''' </summary>
    Public Function GenerateACERCFtr(ByVal dt As DataTable) As String
        Try
            Return "99|" & dt.Rows.Count & vbCrLf
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return ""
        End Try
    End Function

End Module
