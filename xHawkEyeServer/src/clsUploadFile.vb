' Imports delimited, DBF and Excel files into SQL Server staging tables and then runs a per-table
' upload procedure. A caller builds an instance with the field list, table, file and separator,
' then calls FileToTable, FileToTableNew or FileToDT. Each of these reads the table's empty
' schema, fills a DataTable from the file through PopulateDT, ParseCSV or ParseCSVNew, bulk-copies
' it, and executes PROC_<table>UploadNew. Progress goes out through the UpdateStatus and
' IncrementCounter events and a dated log file, and the last failure text is kept for ErrMsg. The
' readers share m_sFileName, which PopulateDT replaces with the CSV path after an Excel
' conversion.
Imports ClassLibrary
Imports xHawkEyeDataLayer
Imports Microsoft.Office.Interop
Imports xHawkEyeStructures.Custom
Imports System.Text
Imports System.IO

''' <summary>
''' Holds one upload job's settings from construction onward, so an instance serves one file and one
''' target table.
''' </summary>
Public Class clsUploadFile
    Inherits xHawkEyeStructures.clsLimit

#Region "Private Declarations"
    Dim m_sFields As String
    Dim m_sTableName As String
    Dim m_sFileName As String
    Dim m_sConn As String
    Dim m_sSeparator As String
    Dim m_sMsg As String
    ''' <summary>
    ''' When true, a single header line is skipped; PopulateDT uses it only when m_iIgnoreTopLines
    ''' is 0 or 1.
    ''' </summary>
    Dim m_bIgnoreFirstLine As Boolean
    ''' <summary>
    ''' Number of leading lines PopulateDT discards; it takes effect only when greater than 1.
    ''' </summary>
    Dim m_iIgnoreTopLines As Integer
    Dim m_bIgnoreFooter As Boolean
    Dim m_sDBName As String
    ''' <summary>
    ''' Row count of the table just filled, set before the bulk copy so callers can read it after a
    ''' load.
    ''' </summary>
    Public Count As Integer
    ''' <summary>
    ''' Shadows the base class member, so the connection properties below store into this field and
    ''' not the inherited one.
    ''' </summary>
    Private Shadows _ConnectionString As String

#End Region
    ''' <summary>
    ''' Raised with a human-readable step and elapsed seconds after each stage of a load.
    ''' </summary>
    Public Event UpdateStatus(ByVal sStatus As String)
    ''' <summary>
    ''' Raised by PopulateDT with the reader's byte position and the file's byte length, so
    ''' listeners can show a percentage.
    ''' </summary>
    Public Event IncrementCounter(ByVal nVal As Long, ByVal iLen As Long)

    ''' <summary>
    ''' Empty after construction; each failed load overwrites it with the text callers read through
    ''' ErrMsg.
    ''' </summary>
    Private m_sErrMsg As String

    Public ReadOnly Property ErrMsg() As String
        Get
            Return m_sErrMsg
        End Get
    End Property

#Region "Objects"
    Public g_oClsUser As New xHawkEyeDataLayer.clsUser
    ''' <summary>
    ''' The path includes the date the instance was created, so one long-lived instance keeps
    ''' writing to that day's file.
    ''' </summary>
    Public m_ReadDailyImportLog As New ClassLibrary.clsWriteLog(Application.StartupPath & "\logs\ReadDailyImport_" & Now.ToString("yyyyMMdd") & ".txt")
    Private m_Seg As xHawkEyeStructures.Custom.ExchSegment

#End Region

    Public g_oClsUserLimit As New xHawkEyeDataLayer.clsUser

    ''' <summary>
    ''' Setting it updates only the limit user object and the shared backing field.
    ''' </summary>
    Public Property LimitConnectionString() As String
        Set(ByVal value As String)
            _ConnectionString = value
            g_oClsUserLimit.ConnectionString = value
        End Set
        Get
            Return _ConnectionString
        End Get
    End Property
    ''' <summary>
    ''' Setting it pushes the same value to both user objects, through LimitConnectionString for the
    ''' second one.
    ''' </summary>
    Public Overloads Property ConnectionString() As String
        Set(ByVal value As String)
            _ConnectionString = value
            g_oClsUser.ConnectionString = value
            LimitConnectionString = value
        End Set
        Get
            Return _ConnectionString
        End Get
    End Property

    ''' <summary>
    ''' Every string argument is trimmed. If any of them is Nothing, Trim throws, the error is
    ''' logged, and the later fields keep their defaults.
    ''' </summary>
    Public Sub New(ByVal sFields As String, ByVal sTableName As String, ByVal sMsg As String, ByVal sFileName As String, ByVal sConn As String, ByVal Seg As xHawkEyeStructures.Custom.ExchSegment, Optional ByVal sSplitBy As String = ",", _
                   Optional ByVal bIgnoreFirstline As Boolean = False, Optional ByVal bIgnoreFooter As Boolean = False, Optional ByVal sDBName As String = "", _
                   Optional ByVal iIgnoreTopLines As Integer = 0)
        Try

            m_sFields = sFields.Trim
            m_sTableName = sTableName.Trim
            m_sMsg = sMsg.Trim
            m_sFileName = sFileName.Trim
            m_sConn = sConn.Trim
            m_sDBName = sDBName.Trim
            m_bIgnoreFooter = bIgnoreFooter
            ' A separator that trims to empty, such as a tab, is kept raw so that whitespace
            ' delimiters survive; "," trims to itself.
            If sSplitBy.Trim <> "" Then m_sSeparator = sSplitBy.Trim Else m_sSeparator = sSplitBy
            m_bIgnoreFirstLine = bIgnoreFirstline
            m_iIgnoreTopLines = iIgnoreTopLines
            m_sErrMsg = String.Empty
            m_Seg = Seg
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only after the file is parsed, bulk-copied and the upload procedure has run.
    ''' Any failure logs, sets m_sErrMsg and ends with the default False.
    ''' </summary>
    Public Function FileToTable() As Boolean
        Dim dt As DataTable
        Dim oADO As clsADO
        Dim sSQL As String
        Try
            oADO = New clsADO
            ' WHERE 1=0 returns no rows but yields a DataTable whose columns match m_sFields,
            ' which PopulateDT fills by position.
            sSQL = "SELECT " & m_sFields & " FROM " & m_sTableName & " WITH(NOLOCK) WHERE 1=0"
            dt = oADO.GetDataTable(sSQL, m_sConn)
            If dt IsNot Nothing Then
                Dim dt1 As Date
                dt1 = Now()
                ' Substring matches on the table name route these loads to ParseCSV, which
                ' discards the schema table and builds generic Col000, Col001 columns instead.
                If m_sTableName.IndexOf("LEDGERBOFNOVEN") >= 0 OrElse m_sTableName.IndexOf("LEDGERBOCASHVEN") >= 0 OrElse m_sTableName.IndexOf("LEDGERBOCURRVEN") >= 0 OrElse m_sTableName.IndexOf("ILLIQUIDSCRIPS") >= 0 OrElse m_sTableName.IndexOf("ILLIQUIDSCRIPSNSE") >= 0 OrElse _
                    m_sTableName.IndexOf("LEDGERBOCOMBINED") >= 0 OrElse m_sTableName.IndexOf("FIVEDAYSDEBITCHECK") >= 0 OrElse m_sTableName.IndexOf("MCXCURRENCYBHAV") >= 0 Then
                    dt = New DataTable
                    If ParseCSV(dt) = False Then
                        Return False
                    End If

                Else
                    If PopulateDT(dt) = False Then
                        Return False
                    End If
                End If
                ' dt1 is reset before each stage, so each logged duration covers only that stage.
                m_ReadDailyImportLog.Add(m_sMsg & " - Populated DataTable in " & (Now.Subtract(dt1).TotalSeconds) & " secs at" & Now.TimeOfDay.ToString())
                RaiseEvent UpdateStatus(m_sMsg & " - Populated DataTable in " & (Now.Subtract(dt1).TotalSeconds) & " secs")
                dt1 = Now()
                Count = dt.Rows.Count
                ' The table name and connection come from the constructor; the two numeric
                ' arguments are passed through to clsADO unchanged.
                oADO.BulkCopy(dt, m_sTableName, m_sConn, 300, 500)
                m_ReadDailyImportLog.Add(m_sMsg & " - Copy done in " & (Now.Subtract(dt1).TotalSeconds) & " secs at" & Now.TimeOfDay.ToString())
                RaiseEvent UpdateStatus(m_sMsg & " - Copy done in " & (Now.Subtract(dt1).TotalSeconds) & " secs")
                dt1 = Now()
                ' The procedure name is built from the table name, so a table ABC requires
                ' PROC_ABCUploadNew to exist.
                oADO.BuildNewSQLCommand("PROC_" & m_sTableName & "UploadNew")
                oADO.ExecuteStoredProcedure(m_sConn)
                m_ReadDailyImportLog.Add(m_sMsg & " - QueryExec in " & (Now.Subtract(dt1).TotalSeconds) & " secs at" & Now.TimeOfDay.ToString())
                RaiseEvent UpdateStatus(m_sMsg & " - QueryExec in " & (Now.Subtract(dt1).TotalSeconds) & " secs")

                Return True
            Else
                ' A Nothing schema table means the schema query failed, and the load stops before
                ' reading the file.
                m_ReadDailyImportLog.Add("Upload failed for " & m_sMsg & " at" & Now.TimeOfDay.ToString())
                m_sErrMsg = "Upload failed for " & m_sMsg
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            m_ReadDailyImportLog.Add("ERROR...In File Upload for " & m_sMsg & " at" & Now.TimeOfDay.ToString())
            m_sErrMsg = "ERROR...In File Upload for " & m_sMsg
        End Try
    End Function


    ''' <summary>
    ''' Widens FileToTable with a database prefix, table creation for DBF files, a dispatch on
    ''' extension and separator, an optional segment parameter and a per-file result log under
    ''' logs\Hawkeye_Bod_Logs.
    ''' </summary>
    Public Function FileToTableNew(ByVal sFileExtension As String, ByVal FileName As String) As Boolean
        Dim dt As DataTable
        Dim dtcopy As DataTable
        Dim oADO As clsADO
        Dim oADO1 As clsADO
        Dim dtError As DataTable
        Dim sSQL As String
        Dim sDBNm As String = String.Empty
        Try
            dtcopy = New DataTable
            oADO = New clsADO
            oADO1 = New clsADO


            ' A non-empty database name becomes "DB.." so that later SQL uses the three-part form
            ' with the default schema.
            sDBNm = m_sDBName.Trim
            If m_sDBName.Trim <> "" Then
                sDBNm = m_sDBName.Trim & ".."
            End If
            dt = New DataTable
            dtError = New DataTable
            Dim dtLogs As New DataTable
            RaiseEvent UpdateStatus(m_sMsg & " - Reading file ")
            ' The loop runs at most twice for a DBF file: the first pass creates a missing table,
            ' and the second finds it and reads its schema. Any other missing table ends the loop
            ' with an empty dt.
            Do
                If oADO.TableExists(m_sTableName.Trim, m_sConn) Then
                    sSQL = "SELECT " & m_sFields & " FROM " & sDBNm.Trim & m_sTableName.Trim & " WITH(NOLOCK) WHERE 1=0"
                    dt = oADO.GetDataTable(sSQL, m_sConn)
                    Exit Do

                ElseIf sFileExtension.ToUpper = "DBF" Then


                    ' The DBF rows are kept in dtcopy so the data step further down can reuse them
                    ' instead of reading the file again.
                    dtcopy = ReadDBF(m_sFileName)

                    Dim stable As String = "Create table " & m_sTableName.Trim & "("

                    ' Every DBF column becomes VARCHAR(max); the last column closes the
                    ' parenthesis instead of adding a comma.
                    For Fields As Integer = 0 To dtcopy.Columns.Count - 1


                        If Fields = dtcopy.Columns.Count - 1 Then
                            ' Doubling "]" keeps bracketed names valid; a column a]b becomes
                            ' [a]]b].
                            stable = stable & "[" & dtcopy.Columns(Fields).ColumnName.ToString.Replace("]", "]]") & "] VARCHAR(max))"
                        Else
                            stable = stable & "[" & dtcopy.Columns(Fields).ColumnName.ToString.Replace("]", "]]") & "] VARCHAR(max),"
                        End If

                    Next

                    Try
                        ' If the CREATE fails, the loop exits with dt still empty, and the column
                        ' check below reports "Upload failed".
                        oADO.ExecuteNonQuery(stable, m_sConn)
                    Catch ex As Exception
                        Exit Do
                    End Try
                Else
                    ' createtable only logs, so dt stays without columns and the load is reported
                    ' as failed.
                    createtable(m_sTableName.Trim)
                    Exit Do
                End If

            Loop

            ' A table with no columns means the schema was never read, either because creation
            ' failed or because the table was missing.
            If (Not dt Is Nothing) AndAlso dt.Columns.Count > 0 Then
                Dim dt1 As Date
                dt1 = Now()
                ' The check uses the ConnectionString property rather than m_sConn. Any columns in
                ' the procedure's result block the customer master load.
                If m_sTableName.ToString = "CUSTOMERMASTERUPLOAD" Then
                    oADO.BuildNewSQLCommand("PROC_CheckCustomer")
                    Dim otable As DataTable
                    otable = oADO.GetDataTableFromSP(ConnectionString)
                    If otable.Columns.Count > 0 Then
                        m_sErrMsg = "You Can't Upload Data During Market hours"
                        Return False
                    End If
                End If
                ' Comma-separated CSV or TXT files go to ParseCSV. DBF files, "|" files and other
                ' separators go to PopulateDT, except for the two VARMARGINBSE tables, which use
                ' ParseCSVNew.
                If m_sSeparator.Trim() = "," AndAlso (sFileExtension.Trim.ToUpper() = "CSV" OrElse sFileExtension.Trim.ToUpper() = "TXT") Then
                    dt = New DataTable
                    If ParseCSV(dt) = False Then
                        Return False
                    End If
                Else
                    If sFileExtension.Trim.ToUpper = "DBF" Then
                        If dtcopy.Rows.Count <> 0 Then
                            ' dtcopy has rows only when this call created the table; otherwise the
                            ' DBF file is read here for the first time.
                            dt = dtcopy.Copy
                        Else
                            dt = ReadDBF(m_sFileName)
                        End If

                        ' PopulateDT returns True at once for a table named "DBF", leaving such a
                        ' table as read.
                        If PopulateDT(dt) = False Then
                            Return False
                        End If
                    Else
                        If m_sSeparator.Trim = "|" Then
                            If PopulateDT(dt) = False Then
                                Return False
                            End If
                        Else
                            If m_sTableName.ToString.ToUpper = "VARMARGINBSE" OrElse m_sTableName.ToString.ToUpper = "VARMARGINBSENEW" Then
                                If ParseCSVNew(dt) = False Then
                                    Return False
                                End If
                            Else
                                If PopulateDT(dt) = False Then
                                    Return False
                                End If
                            End If

                        End If

                    End If
                End If

                m_ReadDailyImportLog.Add(m_sMsg & " - Populated DataTable in " & (Now.Subtract(dt1).TotalSeconds) & " secs at" & Now.TimeOfDay.ToString())
                RaiseEvent UpdateStatus(m_sMsg & " - Populated DataTable in " & (Now.Subtract(dt1).TotalSeconds) & " secs")

                dt1 = Now()
                Count = dt.Rows.Count
                ' The bulk-copy destination carries the same database prefix as the schema query.
                oADO.BulkCopy(dt, sDBNm.Trim & m_sTableName, m_sConn, 300, 500)

                m_ReadDailyImportLog.Add(m_sMsg & " - Copy done in " & (Now.Subtract(dt1).TotalSeconds) & " secs at" & Now.TimeOfDay.ToString())
                RaiseEvent UpdateStatus(m_sMsg & " - Copy done in " & (Now.Subtract(dt1).TotalSeconds) & " secs")
                dt1 = Now()
                GC.Collect()

                Try
                    oADO.BuildNewSQLCommand("PROC_" & m_sTableName & "UploadNew")
                    ' The parameter is added only when the procedure declares @seg, so procedures
                    ' without it are still called correctly.
                    If xHawkEyeDataLayer.mdlCommon.isParameterExists("PROC_" & m_sTableName & "UploadNew", "@seg", m_sConn) Then
                        oADO.AddParameterToSQLCommand(SqlDbType.Int, "@Seg", m_Seg, ParameterDirection.Input)
                    End If
                    ' The procedure's result set replaces dt and is written below as the
                    ' invalid-record section.
                    dt = oADO.GetDataTableFromSP(m_sConn)
                    m_ReadDailyImportLog.Add(m_sMsg & " - QueryExec in " & (Now.Subtract(dt1).TotalSeconds) & " secs at" & Now.TimeOfDay.ToString())
                    RaiseEvent UpdateStatus(m_sMsg & " - QueryExec in " & (Now.Subtract(dt1).TotalSeconds) & " secs")
                    GC.Collect()
                    ' The dated folder is created only when the logs folder already exists.
                    ' CreateDirectory does nothing for a folder that is already there.
                    If (Directory.Exists(Application.StartupPath & "\logs")) Then
                        Directory.CreateDirectory(Application.StartupPath & "\logs\Hawkeye_Bod_Logs\")
                        Directory.CreateDirectory(Application.StartupPath & "\logs\Hawkeye_Bod_Logs\" & Now.Date.ToString("ddMMyyyy"))
                    End If
                    ' The second result set comes from Proc_FileUploadLogs, keyed by the file name
                    ' the caller passed.
                    oADO.BuildNewSQLCommand("Proc_FileUploadLogs")
                    oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@FileName", FileName, ParameterDirection.Input)
                    dtError = oADO.GetDataTableFromSP(m_sConn)
                    ' For a file name M on a given day the path is
                    ' logs\Hawkeye_Bod_Logs\<ddMMyyyy>\M_<ddMMyyyy>.txt.
                    Dim stable = Application.StartupPath & "\logs\Hawkeye_Bod_Logs\" & Now.Date.ToString("ddMMyyyy") & "\" & FileName & "_" & Now.Date.ToString("ddMMyyyy") & ".txt"
                    Dim sb As StringBuilder
                    Dim sbInvalid As StringBuilder
                    Dim objUtilities As New clsUtilities
                    ' Both result tables go to the same path, and the returned text is also
                    ' embedded in the summary below.
                    sb = objUtilities.DataTableToExcel(dt, stable)
                    sbInvalid = objUtilities.DataTableToExcel(dtError, stable)

                    ' The summary records the stage start time held in dt1, the bulk-copied row
                    ' count and both result texts.
                    objUtilities.WriteLog(FileName & "_" & Now.Date.ToString("ddMMyyyy") & ".txt", "Date & Time of Uplaod:" & dt1 & vbNewLine & _
                                                                                "Total No Of Records:" & Count & vbNewLine & _
                                                                                "InValid Records:" & sb.ToString & vbNewLine & vbNewLine & sbInvalid.ToString)
                    Return True

                Catch ex As Exception
                    ' A failure in the procedure or logging steps closes the ADO object and ends
                    ' with the default False after the bulk copy has already been done.
                    ErrorLog(ex)
                    m_ReadDailyImportLog.Add("ERROR...In SP For File Upload for " & m_sMsg & " at" & Now.TimeOfDay.ToString())
                    m_sErrMsg = "ERROR...In SP For File Upload for " & m_sMsg
                    dt = Nothing
                    oADO.Close()
                    oADO.Dispose()
                    GC.Collect()
                End Try

            Else
                ' Reached when the schema query returned nothing or returned a table without
                ' columns.
                m_ReadDailyImportLog.Add("Upload failed for " & m_sMsg & " at" & Now.TimeOfDay.ToString())
                m_sErrMsg = "Upload failed for " & m_sMsg
            End If
        Catch ex As Exception
            ErrorLog(ex)
            m_ReadDailyImportLog.Add("ERROR...In File Upload for " & m_sMsg & " at" & Now.TimeOfDay.ToString())
            m_sErrMsg = "ERROR...In File Upload for " & m_sMsg
        End Try
    End Function

    ''' <summary>
    ''' Does not create anything; it only writes the table name to the error log.
    ''' </summary>
    Sub createtable(ByVal sTableName As String)
        ErrorLog("Table Does not exists" & sTableName)
    End Sub

    ''' <summary>
    ''' Same schema-then-PopulateDT path as FileToTable, but hands back the filled table without
    ''' copying it to the database. Returns Nothing on any failure.
    ''' </summary>
    Public Function FileToDT() As DataTable
        Dim dt As DataTable
        Dim oADO As clsADO
        Dim sSQL As String
        Try
            oADO = New clsADO
            sSQL = "SELECT " & m_sFields & " FROM " & m_sTableName & " WITH(NOLOCK) WHERE 1=0"
            dt = oADO.GetDataTable(sSQL, m_sConn)
            If dt IsNot Nothing Then
                If PopulateDT(dt) = False Then
                    Return Nothing
                End If

                Return dt
            Else
                m_ReadDailyImportLog.Add("Upload failed for " & m_sMsg & " at" & Now.TimeOfDay.ToString())
                m_sErrMsg = "Upload failed for " & m_sMsg
            End If
        Catch ex As Exception
            ErrorLog(ex)
            m_ReadDailyImportLog.Add("ERROR...In File Upload for " & m_sMsg & " at" & Now.TimeOfDay.ToString())
            m_sErrMsg = "ERROR...In File Upload for " & m_sMsg
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Tries CRLF, then CR, then LF, and returns the first split that yields more than one element.
    ''' Text with no line breaks comes back as a single-element array.
    ''' </summary>
    Private Function SplitDataInLines(ByVal sChar As String) As String()
        Dim sLines() As String = Nothing
        Try
            sLines = Split(sChar, vbCrLf)
            If sLines.GetUpperBound(0) > 0 Then
                Return sLines
            End If
            sLines = Split(sChar, vbCr)
            If sLines.GetUpperBound(0) > 0 Then
                Return sLines
            End If
            sLines = Split(sChar, vbLf)
            If sLines.GetUpperBound(0) > 0 Then
                Return sLines
            End If
            ' Reaching here means all three splits found no break, so the whole input is returned
            ' as one line.
            Return sLines
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' A field wrapped as "|~...~|" may contain the separator. It is swapped for "|!@##@!|", split,
    ''' and the placeholder field gets the inner text back. Example: "A|~x|y~|B" split on "|" gives
    ''' A, x|y, B. Only the first wrapped field is handled. An unclosed "|~" makes Substring throw,
    ''' and Nothing is returned.
    ''' </summary>
    Private Function SplitLine(ByVal sLnCont As String, ByVal sSeparator As String) As String()
        Dim sTemp As String()
        Dim sToChk, sFromChk As String
        Dim nPos As Integer
        Dim sToBeReplaced As String
        sTemp = New String() {}
        Try
            sFromChk = sLnCont
            sToChk = "|~"
            nPos = sFromChk.IndexOf(sToChk)
            If nPos = -1 Then
                sTemp = Split(sLnCont, sSeparator)
            Else
                sToBeReplaced = sLnCont.Substring(nPos, sLnCont.IndexOf("~|", nPos + 2) - nPos + 2)
                sLnCont = sLnCont.Replace(sToBeReplaced, "|!@##@!|")
                sTemp = Split(sLnCont, sSeparator)
                For ind As Integer = 0 To sTemp.Length - 1
                    If sTemp(ind) = "!@##@!" Then
                        sTemp(ind) = sToBeReplaced.Substring(2, sToBeReplaced.Length - 4)
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            ErrorLog(ex)
            sTemp = Nothing
        End Try
        Return sTemp
    End Function

    ''' <summary>
    ''' Returns the text after the last backslash. With no backslash, LastIndexOf gives -1, so the
    ''' whole string is returned.
    ''' </summary>
    Private Function getOnlyFileName(ByVal sFileName As String) As String
        getOnlyFileName = sFileName
        Try
            getOnlyFileName = sFileName.Substring(sFileName.LastIndexOf("\") + 1)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Created by each PopulateDT call; rows that fail to convert are appended here, and its file
    ''' name is shown to the user.
    ''' </summary>
    Public g_oLog As ClassLibrary.clsWriteLog
    ''' <summary>
    ''' Fills the schema table by position from the file using SplitLine and m_sSeparator,
    ''' converting each field by the SQL type from GetTableDefn. Bad rows are logged and skipped,
    ''' but the whole call then returns False.
    ''' </summary>
    Private Function PopulateDT(ByRef dt As DataTable) As Boolean
        If dt.TableName = "DBF" Then
            Return True
        End If
        Dim fl As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            Dim file As New FileInfo(m_sFileName)
            ' Excel files are converted to CSV first. m_sFileName is then repointed at the CSV, so
            ' later reads in this instance use it.
            If file.Extension.ToUpper() = ".XLS" OrElse file.Extension.ToUpper() = ".XLSX" Then
                Dim CSVFIleName As String = ConvertXLS2CSVNew(m_sFileName)
                If CSVFIleName = "" Then
                    MsgBox(" Issue in converting xls file.")
                    Return False
                End If
                m_sFileName = CSVFIleName

            End If
            ' For an input a.txt the error log is Logs\a_ERR.txt under the application folder.
            g_oLog = New clsWriteLog(Application.StartupPath & "\Logs\" & Replace(getOnlyFileName(m_sFileName), ".txt", "_ERR.txt"))
            ' FileShare.ReadWrite lets the file be read while another process still has it open
            ' for writing.
            fl = New FileStream(m_sFileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            sr = New StreamReader(fl)
            ' The column definitions are keyed by upper-cased name, matching the upper-cased
            ' DataTable column names used in the lookup below.
            Dim colDefn As Hashtable = GetTableDefn()
            Dim val() As Object = Nothing
            Dim sLnCont As String = String.Empty
            ' Values of 0 or 1 fall through to the first-line flag, so only counts of 2 or more
            ' skip several lines.
            If m_iIgnoreTopLines > 1 Then
                For indRead As Integer = 0 To m_iIgnoreTopLines - 1
                    sLnCont = sr.ReadLine
                Next
            ElseIf m_bIgnoreFirstLine Then
                sLnCont = sr.ReadLine
            End If
            sLnCont = sr.ReadLine
            Dim bFlag As Boolean = True
            ' An empty first data line, or the literal NO RECORDS, is treated as a file with no
            ' rows, and the call returns True.
            If sLnCont <> "" AndAlso sLnCont.ToUpper <> "NO RECORDS" Then
                RaiseEvent IncrementCounter(sr.BaseStream.Position, sr.BaseStream.Length)
                Dim iLoopCounter As Integer = 0
                ' Estimates the line count from the first line's length to raise about 500
                ' progress events. A 1,000,000-byte file with a 100-character first line gives
                ' 10000 \ 500 + 1 = 21, so the event fires every 21 lines.
                Dim iMod As Integer = (sr.BaseStream.Length \ sLnCont.Length) \ 500 + 1
                ' The inner loop stops at a blank line or at the end of the file. The outer loop
                ' resumes after blank lines until the stream is exhausted, so blank lines in the
                ' middle are skipped.
                Do
                    Do
                        If iLoopCounter Mod iMod = 0 Then
                            RaiseEvent IncrementCounter(sr.BaseStream.Position, sr.BaseStream.Length)
                        End If
                        If sLnCont.Trim.Length > 0 Then
                            ' Fields are split with SplitLine so that one |~...~| wrapped value
                            ' may contain the separator.
                            Dim sData() As String = SplitLine(sLnCont, m_sSeparator)
                            Try
                                Dim drw As DataRow = dt.NewRow
                                ' Field i goes into column i. A line with more fields than the
                                ' table has columns throws, and that line is logged as bad;
                                ' missing trailing fields leave their columns unset.
                                For ind As Integer = 0 To sData.GetUpperBound(0)
                                    val = colDefn.Item(dt.Columns(ind).ColumnName.ToUpper)
                                    If val(0).ToString = "varchar" OrElse val(0).ToString = "char" Then
                                        ' A length of -1 is what the system columns report for
                                        ' varchar(max); the field's own length is then used, so no
                                        ' truncation happens.
                                        Dim iLen As Integer = val(1)
                                        If iLen = -1 Then
                                            iLen = sData(ind).ToString.Length
                                        End If
                                        ' Cuts the text to iLen characters without throwing on
                                        ' short input. With iLen 5, ABCDEFG becomes ABCDE, and AB
                                        ' is padded to six characters, cut to five, then trimmed
                                        ' back to AB.
                                        drw.Item(ind) = sData(ind).ToString.PadRight(iLen + 1).Remove(iLen).TrimEnd
                                    ElseIf val(0).ToString = "datetime" Then
                                        If Trim(sData(ind)) <> "" Then
                                            drw.Item(ind) = sData(ind)
                                        Else
                                            ' A blank date field is stored as the current time
                                            ' rather than left null.
                                            drw.Item(ind) = Now
                                        End If
                                    ElseIf val(0).ToString = "numeric" Then
                                        If Trim(sData(ind)) <> "" Then
                                            drw.Item(ind) = sData(ind)
                                        Else
                                            ' Blank numeric fields become 0, and so do blank
                                            ' bigint fields and blank fields of any other type
                                            ' below.
                                            drw.Item(ind) = 0
                                        End If
                                    ElseIf val(0).ToString.ToUpper() = "BIGINT" Then
                                        If Trim(sData(ind)) <> "" Then
                                            drw.Item(ind) = Conv2Int64(sData(ind))
                                        Else
                                            drw.Item(ind) = 0
                                        End If
                                    Else
                                        If Trim(sData(ind)) <> "" Then
                                            drw.Item(ind) = Conv2Str(sData(ind))
                                        Else
                                            drw.Item(ind) = 0
                                        End If
                                    End If
                                Next
                                dt.Rows.Add(drw)
                                drw = Nothing
                            Catch ex As Exception
                                ' One bad row does not stop the read; the line is logged, the flag
                                ' is cleared, and the remaining rows are still added.
                                ErrorLog(ex)
                                Me.g_oLog.Add(sLnCont & vbNewLine)
                                bFlag = False
                            End Try
                        End If
                        ' ReadLine returns Nothing at the end of the file, which compares equal to
                        ' String.Empty and ends the inner loop.
                        sLnCont = sr.ReadLine
                        iLoopCounter += 1
                    Loop While sLnCont <> String.Empty
                Loop Until sr.EndOfStream = True
                RaiseEvent IncrementCounter(sr.BaseStream.Position, sr.BaseStream.Length)
            End If
            ' A single failed row makes the whole call return False, so callers skip the bulk copy
            ' even though good rows were loaded.
            If bFlag = False Then
                MsgBox("Error in uploading file. Please check log file in " & g_oLog.FileName & " for errors.")
                Return False
            End If
            Return True
        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex)
            Return False
        Finally
            ' The inner Try absorbs the error when the stream was never opened and fl or sr is
            ' still Nothing.
            Try
                fl.Close()
                sr.Close()
                sr.Dispose()
                fl.Dispose()
                fl = Nothing
                sr = Nothing
            Catch ex As Exception
            End Try

        End Try
    End Function

    ''' <summary>
    ''' Checks only the first line. PS03 files must start with today's date unless the user
    ''' confirms, and master uploads are allowed only while ClientPositioNDaily has no rows. Any
    ''' exception is treated as a failed check.
    ''' </summary>
    Private Function ValidateFileData(ByVal sData() As String, ByVal sTableName As String) As Boolean
        Dim sTokens() As String
        Dim dt As DataTable
        Dim oADO As clsADO
        Dim sSQL As String
        Try
            sTokens = Split(sData(0), m_sSeparator)
            If sTableName.Trim = "PS03" Then
                If sTokens(0) = Today.ToString(Format("dd-MMM-yyyy")) Then
                    Return True
                Else
                    If MsgBox("You have Selected Wrong File..Do you want to continue?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            ElseIf sTableName.Trim = "CUSTOMERMASTERUPLOAD" OrElse sTableName.Trim = "BRANCHMASTERUPLOAD" Then
                ' A zero row count means the daily position table is empty, which is the only
                ' state in which the customer or branch master may be loaded.
                sSQL = "Select Count(*) NoOfRecords FROM ClientPositioNDaily with(NOLOCK)"
                oADO = New ClassLibrary.clsADO
                dt = oADO.GetDataTable(sSQL, m_sConn)
                If CInt(dt.Rows(0)("NoOfRecords")) = 0 Then
                    Return True
                Else
                    MsgBox("You Cannot Upload Master File Now. If you want to upload it then do morning process again.")
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            ' Errors, including an empty sData array, are reported only as False, without logging.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns a map from each upper-cased column name to {type name, length} read from the legacy
    ''' system catalog views, in column order. Returns Nothing on failure.
    ''' </summary>
    Private Function GetTableDefn() As Hashtable
        Dim dt As DataTable
        Dim oADO As clsADO
        Try
            Dim ht As Hashtable
            Dim sSql As String
            Dim sDBName As String = String.Empty
            sDBName = m_sDBName.Trim
            ' A blank database name leaves the prefix empty, so the catalog views of the
            ' connection's own database are queried.
            If m_sDBName.Trim <> "" Then
                sDBName = m_sDBName.Trim & ".."
            End If
            ' The table name is matched exactly, with single quotes doubled so that names
            ' containing quotes still form a valid literal.
            sSql = "SELECT c.name, t.name datatype, c.length FROM " & sDBName.Trim & " SysColumns c WITH(NOLOCK) INNER JOIN " & sDBName.Trim & " systypes t on c.xtype=t.xtype WHERE id IN (SELECT id FROM " & sDBName.Trim & " sysobjects WHERE name ='" & m_sTableName.Trim.Replace("'", "''") & "') ORDER BY C.ColID "
            oADO = New clsADO
            dt = oADO.GetDataTable(sSql, m_sConn)
            ht = New Hashtable()
            For ind As Integer = 0 To dt.Rows.Count - 1
                ' The join on xtype can return a column more than once; only the first row for
                ' each name is kept.
                If Not ht.Contains(dt.Rows(ind)("name").ToString.ToUpper) Then
                    ht.Add(dt.Rows(ind)("name").ToString.ToUpper, New Object() {dt.Rows(ind)("datatype"), dt.Rows(ind)("length")})
                End If
            Next
            Return ht
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reads quoted comma-separated fields into generic columns Col000, Col001 and so on, ignoring
    ''' any schema columns already in dt. The separator is fixed to a comma whatever m_sSeparator
    ''' holds.
    ''' </summary>
    Private Function ParseCSV(ByRef dt As DataTable) As Boolean
        Dim csv As FileIO.TextFieldParser = Nothing
        Dim sData As String()
        Try
            csv = New FileIO.TextFieldParser(m_sFileName)
            csv.TextFieldType = FileIO.FieldType.Delimited
            csv.Delimiters = New String() {","}
            csv.HasFieldsEnclosedInQuotes = True
            csv.TrimWhiteSpace = True
            While Not (csv.EndOfData)
                sData = csv.ReadFields()
                ' Columns are added as wider rows appear: a first row of 3 fields creates Col000
                ' to Col002, and a later row of 5 adds Col003 and Col004.
                If sData.Length > dt.Columns.Count Then
                    For ind As Integer = dt.Columns.Count To sData.Length - 1
                        dt.Columns.Add("Col" & ind.ToString("000"))
                    Next
                End If
                Dim nr As DataRow = dt.NewRow()
                For ind As Integer = 0 To sData.Length - 1
                    nr("Col" & ind.ToString("000")) = sData(ind)
                Next
                dt.Rows.Add(nr)
            End While
            dt.AcceptChanges()
            ' The header is removed after AcceptChanges, so Remove deletes it outright. On an
            ' empty file, Rows(0) throws and the call returns False.
            If m_bIgnoreFirstLine = True Then
                dt.Rows.Remove(dt.Rows(0))
            End If
            Return True
        Catch ex As Exception
            ErrorLog(ex)
            Return False
        Finally
            If csv IsNot Nothing Then csv.Close()
        End Try
    End Function


    ''' <summary>
    ''' Like ParseCSV, but it fills the schema columns already in dt by position and applies varchar
    ''' truncation and blank-to-zero rules from GetTableDefn.
    ''' </summary>
    Private Function ParseCSVNew(ByRef dt As DataTable) As Boolean
        Dim csv As FileIO.TextFieldParser = Nothing
        Try
            csv = New FileIO.TextFieldParser(m_sFileName)
            csv.TextFieldType = FileIO.FieldType.Delimited
            csv.Delimiters = New String() {","}
            csv.HasFieldsEnclosedInQuotes = True
            csv.TrimWhiteSpace = True
            ' Fields past the schema columns have no definition and are stored as read.
            Dim ht As Hashtable = GetTableDefn()
            Dim val() As Object = Nothing
            Dim iCntr As Integer = 0
            While Not csv.EndOfData
                iCntr += 1
                Dim sData() As String = csv.ReadFields()
                ' With m_bIgnoreFirstLine, line one is skipped while reading.
                If iCntr = 1 AndAlso m_bIgnoreFirstLine = True Then

                Else

                    ' Extra fields get generic ColNNN columns after the schema columns, so a wide
                    ' row is kept rather than rejected.
                    If sData.Length > dt.Columns.Count Then
                        For ind As Integer = dt.Columns.Count To sData.Length - 1
                            dt.Columns.Add("Col" & ind.ToString("000"))
                        Next
                    End If

                    Dim nr As DataRow = dt.NewRow()
                    For ind As Integer = 0 To sData.Length - 1
                        val = ht.Item(dt.Columns(ind).ColumnName.ToUpper)
                        If Not IsNothing(val) Then
                            If val(0).ToString = "varchar" Then
                                Dim iLen As Integer = val(1)
                                ' Truncates to the declared varchar length the same way PopulateDT
                                ' does; for length 5, ABCDEFG is stored as ABCDE.
                                nr(ind) = sData(ind).ToString.PadRight(iLen + 1).Remove(iLen).TrimEnd
                            ElseIf val(0).ToString = "datetime" Then
                                nr(ind) = sData(ind)
                            ElseIf val(0).ToString = "numeric" OrElse val(0).ToString = "money" Then
                                If Trim(sData(ind)) <> "" Then
                                    nr(ind) = sData(ind)
                                Else
                                    nr(ind) = 0
                                End If
                            Else
                                nr(ind) = sData(ind)
                            End If
                        Else
                            nr(ind) = sData(ind)
                        End If
                    Next
                    dt.Rows.Add(nr)
                End If
            End While
            dt.AcceptChanges()
            Return True
        Catch ex As Exception
            ErrorLog(ex)
            Return False
        Finally
            If csv IsNot Nothing Then csv.Close()
        End Try
    End Function
    ''' <summary>
    ''' Standalone version of the ParseCSV logic that builds and returns its own table of ColNNN
    ''' columns, with no header handling and Nothing on error.
    ''' </summary>
    Private Function ParseCSVOld(ByVal sFile As String) As DataTable
        Dim csv As FileIO.TextFieldParser
        Dim sData As String()
        Dim dt As DataTable
        Try
            dt = New DataTable
            csv = New FileIO.TextFieldParser(sFile)
            csv.TextFieldType = FileIO.FieldType.Delimited
            csv.Delimiters = New String() {","}
            csv.HasFieldsEnclosedInQuotes = True
            csv.TrimWhiteSpace = True
            While Not (csv.EndOfData)
                sData = csv.ReadFields()
                If sData.Length > dt.Columns.Count Then
                    For ind As Integer = dt.Columns.Count To sData.Length - 1
                        dt.Columns.Add("Col" & ind.ToString("000"))
                    Next
                End If
                Dim nr As DataRow = dt.NewRow()
                For ind As Integer = 0 To sData.Length - 1
                    nr("Col" & ind.ToString("000")) = sData(ind)
                Next
                dt.Rows.Add(nr)
            End While
            dt.AcceptChanges()
            Return dt
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Opens the workbook with Excel automation and saves its first workbook as CSV next to the
    ''' source. Returns the new path, or "" on failure, which PopulateDT reports to the user.
    ''' </summary>
    Private Function ConvertXLS2CSVNew(ByVal sFileName As String) As String
        ConvertXLS2CSVNew = ""
        Dim xlappObj As Excel.ApplicationClass = Nothing
        Try
            xlappObj = New Excel.ApplicationClass()
            xlappObj.Workbooks.Open(sFileName)
            xlappObj.PromptForSummaryInfo = False
            xlappObj.DisplayAlerts = False
            ' Mid is 1-based and LastIndexOf is 0-based, so the result starts at the dot. For
            ' C:\data\m.xlsx it is .xlsx.
            Dim sExt As String = Mid(sFileName, sFileName.LastIndexOf(".") + 1)
            ' The name is upper-cased before the replace, so C:\data\m.xlsx becomes C:\DATA\M.csv.
            Dim sCSVFileName As String = Replace(sFileName.ToUpper, sExt.ToUpper, ".csv")
            ' An old CSV is deleted first so that SaveAs, with alerts off, writes a fresh file.
            If IO.File.Exists(sCSVFileName) Then
                IO.File.Delete(sCSVFileName)
            End If
            xlappObj.Workbooks.Item(1).SaveAs(sCSVFileName, Excel.XlFileFormat.xlCSV)
            xlappObj.Workbooks.Item(1).Close()
            xlappObj.Quit()
            xlappObj = Nothing
            ConvertXLS2CSVNew = sCSVFileName
        Catch ex As Exception
            ErrorLog(ex)
            ' Excel is told to quit on failure so that the automation process does not stay open.
            If xlappObj IsNot Nothing Then xlappObj.Quit()
        End Try
    End Function

    ''' <summary>
    ''' Reads the sheet named results through the Jet OLE DB provider and writes it as a CSV file.
    ''' Returns the CSV path, or "" on failure.
    ''' </summary>
    Private Function ConvertXLS2CSV(ByVal sFileName As String) As String
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim cn As System.Data.OleDb.OleDbConnection
        Dim da As System.Data.OleDb.OleDbDataAdapter
        Dim sCSVData As String = ""
        cn = Nothing
        Try
            Dim dt As DataTable
            ' HDR=NO makes the first sheet row data rather than column names, so headers stay in
            ' the output.
            Dim sConnString As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sFileName & ";Extended Properties=""Excel 8.0;HDR=NO"";"
            ' The replace is case-sensitive, so only a lowercase .xls extension is changed to
            ' .csv.
            Dim sCSVFileName As String = Replace(sFileName, ".xls", ".csv")
            cn = New System.Data.OleDb.OleDbConnection(sConnString)
            cn.Open()
            Dim nIndex As Integer = 0
            Dim sSheetName As String = "results"
            ' Only a successful Fill leaves the loop. Each failed attempt is logged, and the same
            ' sheet name is tried again.
            Do
                nIndex += 1
                cmd = New System.Data.OleDb.OleDbCommand("SELECT * FROM [" & sSheetName & "$]", cn)
                cmd.CommandType = CommandType.Text
                da = New System.Data.OleDb.OleDbDataAdapter(cmd)
                dt = New DataTable
                Try
                    da.Fill(dt)
                    Exit Do
                Catch ex As Exception
                    ErrorLog(ex)
                End Try

            Loop
            ' The filled sheet table is turned into CSV text and written to the .csv path in one
            ' call.
            sCSVData = GenerateCSV(dt, False, False)
            Dim objFileIO As New clsFileIO
            objFileIO.WriteToFile(sCSVFileName, sCSVData, True)
            Return sCSVFileName
        Catch ex As System.Exception
            ErrorLog(ex)
        Finally
            cn.Close()
            cmd = Nothing
            da = Nothing
        End Try
        Return ""
    End Function

End Class
