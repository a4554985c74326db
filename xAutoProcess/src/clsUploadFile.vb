' Loads a delimited text file into a SQL Server table and runs follow-up stored procedures.
' FileToTable asks the database for an empty result with the target columns, fills that DataTable
' from the file, bulk copies it into the table, then runs PROC_<table>UploadNew and
' PROC_AfterFilesUploadDaily, raising UpdateStatus with elapsed seconds after each stage. Most
' tables are read by PopulateDT, which splits lines and fields itself and converts each value by
' the column type read from the system catalog; a few ledger and illiquid-scrip tables go through
' ParseCSV, which handles quoted fields. FileToDT stops after the fill and returns the table.
Imports System.IO
Imports ClassLibrary
Imports System.Data
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.FileIO

Public Class clsUploadFile

    Private m_sFields As String
    Private m_sTableName As String
    Private m_sFileName As String
    Private m_sConn As String
    Private m_sSplitBy As String
    Private m_sMsg As String
    Private m_bIgnoreFirstLine As Boolean

    ''' <summary>
    ''' Raised by FileToTable after each stage with the caller's message, the stage name and its
    ''' duration, for example "&lt;msg&gt; - Copy done in 2.5 secs".
    ''' </summary>
    Public Event UpdateStatus(ByVal sStatus As String)

    ''' <summary>
    ''' Empty after construction; set to a failure text when the schema query returns nothing or an
    ''' exception is caught, and not cleared again by this class.
    ''' </summary>
    Private m_sErrMsg As String
    Public ReadOnly Property ErrMsg() As String
        Get
            Return m_sErrMsg
        End Get
    End Property

    ''' <summary>
    ''' sFields is the column list in file order, because PopulateDT puts field n into column n of
    ''' the table built from it; sMsg only labels status and error texts.
    ''' </summary>
    Public Sub New(ByVal sFields As String, ByVal sTableName As String, ByVal sMsg As String, ByVal sFileName As String, ByVal sConn As String, Optional ByVal sSplitBy As String = ",", Optional ByVal bIgnoreFirstline As Boolean = False)
        Try
            m_sFields = sFields
            m_sTableName = sTableName
            m_sMsg = sMsg
            m_sFileName = sFileName
            m_sConn = sConn
            ' BSEBHAV files are always split on a pipe, whatever delimiter the caller passes.
            If sTableName = "BSEBHAV" Then
                m_sSplitBy = "|"
            Else
                m_sSplitBy = sSplitBy
            End If
            m_bIgnoreFirstLine = bIgnoreFirstline

            m_sErrMsg = String.Empty

        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    Public Function FileToTable() As Boolean
        Try
            Dim objADO As New clsADO
            Dim sSql As String
            Dim dt As DataTable
            Dim dtStart As Date

            ' WHERE 1=0 returns no rows, only a DataTable whose columns follow m_sFields in order
            ' and carry the database types, ready to be filled.
            sSql = "SELECT " & m_sFields & " FROM " & m_sTableName & " WITH(NOLOCK) WHERE 1=0"
            dt = objADO.GetDataTable(sSql, m_sConn)
            If Not dt Is Nothing Then

                dtStart = Now()

                ' These tables get a fresh, column-less DataTable so that ParseCSV can create
                ' Col000, Col001 and so on from the file itself; the schema table just fetched is
                ' dropped. A match anywhere in the name counts, so longer names containing these
                ' texts take this branch too.
                If m_sTableName.IndexOf("LEDGERBOFNOVEN") >= 0 OrElse m_sTableName.IndexOf("LEDGERBOCASHVEN") >= 0 OrElse m_sTableName.IndexOf("LEDGERBOCURRVEN") >= 0 OrElse m_sTableName.IndexOf("ILLIQUIDSCRIPS") >= 0 OrElse m_sTableName.IndexOf("ILLIQUIDSCRIPSNSE") >= 0 OrElse m_sTableName.IndexOf("LEDGERBOCOMBINED") >= 0 Then
                    dt = New DataTable
                    If Not ParseCSV(dt) Then
                        Return False
                    End If
                Else
                    If Not PopulateDT(dt) Then
                        Return False
                    End If
                End If

                RaiseEvent UpdateStatus(m_sMsg & " - Populated DataTable in " & Now.Subtract(dtStart).TotalSeconds & " secs")
                dtStart = Now()

                objADO.BulkCopy(dt, m_sTableName, m_sConn, 300, 500)

                RaiseEvent UpdateStatus(m_sMsg & " - Copy done in " & Now.Subtract(dtStart).TotalSeconds & " secs")
                dtStart = Now()

                ' The per-table procedure name is built from the table name, so NSECASH gives
                ' PROC_NSECASHUploadNew; the shared PROC_AfterFilesUploadDaily then runs after it
                ' on every successful upload.
                objADO.BuildNewSQLCommand("PROC_" & m_sTableName & "UploadNew")
                objADO.ExecuteStoredProcedure(m_sConn, Nothing)

                RaiseEvent UpdateStatus(m_sMsg & " - QueryExec in " & Now.Subtract(dtStart).TotalSeconds & " secs")
                dtStart = Now()

                objADO.BuildNewSQLCommand("PROC_AfterFilesUploadDaily")
                objADO.ExecuteStoredProcedure(m_sConn, Nothing)

                RaiseEvent UpdateStatus(m_sMsg & " - PostUpload in " & Now.Subtract(dtStart).TotalSeconds & " secs")

                Return True
            Else
                ' A schema query that returns Nothing falls through to the function's default
                ' result, False.
                m_sErrMsg = "Upload failed for " & m_sMsg
            End If

        Catch ex As Exception
            ErrorLog(ex)
            m_sErrMsg = "ERROR...In File Upload for " & m_sMsg
        End Try
    End Function

    ''' <summary>
    ''' Same schema query and PopulateDT fill as FileToTable, without the CSV branch, bulk copy or
    ''' procedures; returns Nothing on any failure, with ErrMsg set when the schema query returns
    ''' nothing or an exception reaches this method.
    ''' </summary>
    Public Function FileToDT() As DataTable
        Try
            Dim objADO As New clsADO
            Dim sSql As String
            Dim dt As DataTable

            sSql = "SELECT " & m_sFields & " FROM " & m_sTableName & " WITH(NOLOCK) WHERE 1=0"
            dt = objADO.GetDataTable(sSql, m_sConn)
            If Not dt Is Nothing Then

                If Not PopulateDT(dt) Then
                    Return Nothing
                End If

                Return dt

            Else
                m_sErrMsg = "Upload failed for " & m_sMsg
            End If

        Catch ex As Exception
            ErrorLog(ex)
            m_sErrMsg = "ERROR...In File Upload for " & m_sMsg
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Picks the first line break among CRLF, CR and LF that splits the text into more than one
    ''' piece. For a, LF, b, LF the first two leave one piece and LF gives a, b and an empty tail;
    ''' text with no break at all comes back as a one-element array.
    ''' </summary>
    Private Function SplitDataInLines(ByVal sChar As String) As String()
        Try
            Dim sSplit() As String

            sSplit = Nothing

            sSplit = Split(sChar, vbCrLf)
            If sSplit.GetUpperBound(0) > 0 Then
                Return sSplit
            End If

            sSplit = Split(sChar, vbCr)
            If sSplit.GetUpperBound(0) > 0 Then
                Return sSplit
            End If

            sSplit = Split(sChar, vbLf)
            If sSplit.GetUpperBound(0) > 0 Then
                Return sSplit
            End If

            Return sSplit
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reads the whole file into memory, splits it into lines and fields, and adds one row per line
    ''' to dt, mapping fields to columns by position. Returns True when every line loads; on an
    ''' exception it shows a message box, logs, and returns the default False, with rows added so
    ''' far left in dt.
    ''' </summary>
    Private Function PopulateDT(ByRef dt As DataTable) As Boolean
        Try
            Dim fs As New FileStream(m_sFileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Dim sr As StreamReader
            Dim sLines As String
            Dim sSplitLines() As String
            Dim nIndex As Integer
            Dim oField() As Object
            Dim nTotCol As Integer
            Dim drNew As DataRow
            Dim sText() As String
            Dim nRow As Integer, nCol As Integer
            Dim nTotRow As Integer

            sr = New StreamReader(fs)
            sLines = sr.ReadToEnd
            sr.Close()
            sSplitLines = Nothing

            ' NSECASH, NSEFNO and BSESCRIPMASTER detect their line break; MD, FNOBHAV,
            ' MARKETWIDEPOSNLIMIT and BANSECURITIES split on LF alone; all other tables on CRLF.
            ' MD is compared exactly as written, the others after upper-casing.
            If m_sTableName.Trim().ToUpper() <> "NSECASH" AndAlso m_sTableName.Trim().ToUpper() <> "NSEFNO" AndAlso m_sTableName.Trim().ToUpper() <> "BSESCRIPMASTER" Then
                If (m_sTableName = "MD") OrElse (m_sTableName.ToUpper() = "FNOBHAV") OrElse m_sTableName.ToUpper() = "MARKETWIDEPOSNLIMIT" OrElse m_sTableName.ToUpper() = "BANSECURITIES" Then
                    sSplitLines = Split(sLines, vbLf)
                Else
                    sSplitLines = Split(sLines, vbCrLf)
                End If
            Else
                sSplitLines = SplitDataInLines(sLines)
            End If

            ' Maps each upper-case column name to its type name and length, which pick the
            ' conversion for each field below.
            Dim htColTypes As Hashtable = GetTableDefn()
            oField = Nothing

            ' Starting at 1 skips the header line.
            nIndex = IIf(m_bIgnoreFirstLine, 1, 0)
            ' The last split element is loaded only when it holds text. It is the empty tail
            ' after a trailing line break.
            For nRow = nIndex To sSplitLines.GetUpperBound(0)
                If nRow = sSplitLines.GetUpperBound(0) AndAlso sSplitLines(nRow) = "" Then Exit For
                sText = Split(sSplitLines(nRow), m_sSplitBy)

                drNew = dt.NewRow

                For nCol = 0 To sText.GetUpperBound(0)
                    ' The type is looked up by the name of the column at the same position as the
                    ' field, so the order of m_sFields decides how each field is converted.
                    oField = DirectCast(htColTypes(dt.Columns(nCol).ColumnName.ToUpper()), Object())
                    If oField(0).ToString() = "varchar" OrElse oField(0).ToString() = "char" Then
                        Dim size As Integer = CInt(oField(1))
                        ' Padding to size + 1 first keeps Remove(size) valid for short values, so
                        ' every value is cut to the column length. With size 5, ABCDEFG becomes
                        ' ABCDE, and AB becomes AB plus three spaces, which TrimEnd removes.
                        drNew(nCol) = sText(nCol).PadRight(size + 1).Remove(size).TrimEnd()
                    ElseIf oField(0).ToString() = "datetime" OrElse oField(0).ToString() = "smalldatetime" OrElse oField(0).ToString() = "date" _
                        OrElse oField(0).ToString() = "text" OrElse oField(0).ToString() = "nvarchar" OrElse oField(0).ToString() = "nchar" Then
                        ' Stored as raw text, leaving the conversion to the DataTable column's
                        ' type.
                        drNew(nCol) = sText(nCol)
                    ElseIf oField(0).ToString() = "numeric" Then
                        If Trim(sText(nCol)) <> "" Then
                            drNew(nCol) = sText(nCol)
                        Else
                            ' A blank numeric field is stored as 0 rather than null; a filled one
                            ' is handed over as text for the column to convert.
                            drNew(nCol) = 0
                        End If
                    Else
                        ' Any other type, such as int or float, goes through CDbl, so a
                        ' non-numeric value raises and ends the whole load.
                        If Trim(sText(nCol)) <> "" Then
                            drNew(nCol) = CDbl(sText(nCol))
                        Else
                            drNew(nCol) = 0
                        End If
                    End If
                Next nCol

                dt.Rows.Add(drNew)
            Next nRow

            fs.Close()

            Return True

        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Reads name, type name and length of every column of the table from the SQL Server system
    ''' tables, doubling any quote in the table name for the literal; returns Nothing if the query
    ''' fails.
    ''' </summary>
    Private Function GetTableDefn() As Hashtable

        Try

            Dim sSql As String = "SELECT c.name, t.name datatype, c.length FROM SysColumns c inner join systypes t on c.xusertype=t.xusertype WHERE id IN (SELECT id FROM sysobjects WHERE name ='" & m_sTableName.Replace("'", "''") & "') ORDER BY C.ColID "
            Dim dt As DataTable
            Dim nCnt As Integer

            Dim objADO As New clsADO
            dt = objADO.GetDataTable(sSql, m_sConn)

            Dim oColTypes As New Hashtable

            For nCnt = 0 To dt.Rows.Count - 1
                ' Keys are upper-cased so the lookup in PopulateDT ignores the case of the
                ' DataTable column names.
                oColTypes.Add(dt.Rows(nCnt)("name").ToString().ToUpper(), New Object() {dt.Rows(nCnt)("datatype"), dt.Rows(nCnt)("length")})
            Next

            Return oColTypes
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Always splits on commas, whatever m_sSplitBy holds, and loads every line, header included,
    ''' since m_bIgnoreFirstLine is not read here. Columns are looked up as Col000, Col001 and so
    ''' on, so dt must arrive without columns of other names.
    ''' </summary>
    Private Function ParseCSV(ByRef dt As DataTable) As Boolean

        Try
            ' Parsing CSV with the TextFieldParser in the Microsoft.VisualBasic.FileIO namespace, which handles
            ' quoted strings so that delimiters inside them are dealt with properly.

            ' we must specify what Field Type we have, the most common are Delimited or FixedWidth.
            ' we also need an array to hold the delimiters we will use.

            Using csvReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(m_sFileName)
            csvReader.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited
            csvReader.Delimiters = New String() {","}

            ' we can specify how to deal with embedded quotes as well as left over white space using optional properties. 
            csvReader.HasFieldsEnclosedInQuotes = True
            csvReader.TrimWhiteSpace = True

            Dim sPartRow As String()
            Dim drNew As DataRow
            Dim nCol As Integer

            Do While Not csvReader.EndOfData

                sPartRow = csvReader.ReadFields

                ' Need to add Columns if more than defined in table for ADO
                If sPartRow.Length > dt.Columns.Count Then
                    ' Columns grow as rows arrive, so a later, longer row adds columns that
                    ' earlier, shorter rows leave null.
                    For nCol = dt.Columns.Count To sPartRow.Length - 1
                        dt.Columns.Add("Col" & nCol.ToString("000"))
                    Next
                End If

                drNew = dt.NewRow()
                For nCol = 0 To sPartRow.Length - 1
                    drNew("Col" & nCol.ToString("000")) = sPartRow(nCol)
                Next
                dt.Rows.Add(drNew)
            Loop
            End Using

            ' Marks all loaded rows as Unchanged.
            dt.AcceptChanges()

            Return True

        Catch ex As Exception
            ErrorLog(ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Builds and returns a new DataTable from sFile the same way ParseCSV fills one, or Nothing
    ''' after logging if parsing fails.
    ''' </summary>
    Private Function ParseCSVOld(ByVal sFile As String) As DataTable

        Try
            Dim sPartRow As String()

            ' Create the DataTable into which to dump the data.
            Dim dt As New DataTable
            Dim drNew As DataRow
            Dim nCol As Integer

            Dim csvReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(sFile)

            ' we must specify what Field Type we have, the most common are Delimited or FixedWidth.
            ' we also need an array to hold the delimiters we will use.
            csvReader.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited
            csvReader.Delimiters = New String() {","}

            ' we can specify how to deal with embedded quotes as well as left over white space using optional properties. 
            csvReader.HasFieldsEnclosedInQuotes = True
            csvReader.TrimWhiteSpace = True

            Do While Not csvReader.EndOfData

                sPartRow = csvReader.ReadFields

                ' Need to add Columns if more than defined in table for ADO
                If sPartRow.Length > dt.Columns.Count Then
                    For nCol = dt.Columns.Count To sPartRow.Length - 1
                        dt.Columns.Add("Col" & nCol.ToString("000"))
                    Next
                End If

                drNew = dt.NewRow()
                For nCol = 0 To sPartRow.Length - 1
                    drNew("Col" & nCol.ToString("000")) = sPartRow(nCol)
                Next

                dt.Rows.Add(drNew)
            Loop

            dt.AcceptChanges()

            Return dt
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try

    End Function

End Class
