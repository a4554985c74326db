' Loads a delimited text file into a SQL Server table, or returns it as a filled DataTable, with a
' chosen line separator and a number of header and footer lines to skip. FileToTable and FileToDT
' both read an empty schema table for the configured columns and have PopulateDT fill it, one row
' per non-blank line and one column per field by position. PopulateDT uses the SQL types and
' lengths from GetTableDefn. FileToTable then runs an optional stored procedure, bulk-copies the
' rows and runs a second optional one, raising UpdateStatus with the seconds each step took.
' Settings come from a constructor, and failures are logged and leave a text in ErrMsg.
Imports System.IO
Imports ClassLibrary

Public Class clsUploadFileNew
    'Private field members
    Private m_sFields As String
    Private m_sTableName As String
    Private m_sFileName As String
    Private m_sConn As String
    ''' <summary>
    ''' Column separator passed to Split, which treats the whole text as the delimiter, so it may be
    ''' longer than one character.
    ''' </summary>
    Private m_colSeparator As String
    Private m_sMsg As String
    ''' <summary>
    ''' Counts of leading and trailing lines that PopulateDT skips.
    ''' </summary>
    Private m_iNoofLine2IgnorefromHdr As Integer
    Private m_iNoofLine2Ignorefromftr As Integer
    Private m_sPreSP As String
    Private m_sPostSP As String
    ''' <summary>
    ''' Character code of the line separator, turned back into a character with Chr in PopulateDT.
    ''' For example, 10 is LF.
    ''' </summary>
    Private m_LineSeparator As Integer

    'Events
    Public Event UpdateStatus(ByVal sStatus As String)

    'Properties
    Private m_sErrMsg As String
    ''' <summary>
    ''' Starts empty and is reset only by the constructors, so a message from a failed call stays
    ''' after a later call succeeds.
    ''' </summary>
    Public ReadOnly Property ErrMsg() As String
        Get
            Return m_sErrMsg
        End Get
    End Property
    ''' <summary>
    ''' constructor for Text File data
    ''' Fields "field1,field2,field3...,fielfn", 
    ''' TableName "SCRIPdb..BRANCHTABLE"
    ''' FileName "C:\Temp\Salorder231260.txt"
    ''' sSplitBy is a ","
    ''' </summary>
    ''' <param name="sConn"></param>
    ''' <param name="objUploadData"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal sConn As String, ByVal objUploadData As clsUploadData)
        Try
            'Constructor from objUploadData
            m_sConn = sConn
            ' This overload sets no header or footer counts, so they stay 0, and lines are
            ' split on LF.
            m_LineSeparator = Asc(vbLf)
            ' The pre and post procedures and the column separator all come from objUploadData. An
            ' exception here is only logged, leaving the object partly set.
            With objUploadData
                m_sFields = .Fields
                m_sTableName = .TableName
                m_sMsg = .Description
                m_sFileName = .FullPath
                m_colSeparator = .Separator
                m_sErrMsg = String.Empty
                m_sPreSP = .PreSP
                m_sPostSP = .PostSP
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Public Sub New(ByVal sFields As String, ByVal sTableName As String, ByVal sMsg As String, _
                    ByVal sFileName As String, ByVal sConn As String, Optional ByVal sColSeparator As String = ",", _
                    Optional ByVal sLineSeparator As String = ",", Optional ByVal iNoofLine2IgnorefromHdr As Integer = 0, _
                    Optional ByVal iNoofLine2Ignorefromftr As Integer = 0, Optional ByVal sPreSp As String = "", _
                    Optional ByVal sPostSP As String = "")
        Try
            m_sFields = sFields
            m_sTableName = sTableName
            m_sMsg = sMsg
            m_sFileName = sFileName
            m_sConn = sConn

            ' The column separator defaults to a comma. The pre and post procedures default to "",
            ' which FileToTable skips.
            m_colSeparator = sColSeparator
            m_iNoofLine2IgnorefromHdr = iNoofLine2IgnorefromHdr
            m_iNoofLine2Ignorefromftr = iNoofLine2Ignorefromftr
            ' sLineSeparator must be a character code written as text, because it is stored as an
            ' Integer and later passed to Chr. For example, "10" splits on LF. Other text splits on LF.
            If IsNumeric(sLineSeparator) Then
                ' The numeric text is converted implicitly to Integer, so "13" stores 13 and the
                ' file is later split on CR.
                m_LineSeparator = sLineSeparator
            Else
                m_LineSeparator = Asc(vbLf)
            End If
            m_sPreSP = sPreSp
            m_sPostSP = sPostSP
            m_sErrMsg = String.Empty
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Function FileToTable() As Boolean
        Try
            Dim objADO As New clsADO
            Dim dt As DataTable
            ' WHERE 1=0 returns no rows, so dt is empty but has the listed columns in order, which
            ' PopulateDT fills by position.
            Dim sSQL As String = "SELECT " & m_sFields & " FROM " & m_sTableName & " WITH(NOLOCK) WHERE 1=0"
            Dim dtNow As Date

            dt = objADO.GetDataTable(sSQL, m_sConn)

            If dt IsNot Nothing Then
                dtNow = Now()
                ' PopulateDT returns False on any error, and sets m_sErrMsg then.
                If PopulateDT(dt) = False Then
                    Return False
                Else
                    RaiseEvent UpdateStatus(m_sMsg & " - Populated DataTable in " & Now.Subtract(dtNow).TotalSeconds & " secs")
                End If

                ' The whole file is parsed before the database is touched, so a bad file leaves
                ' the table unchanged. An exception in a procedure or the bulk copy skips the
                ' later steps and is caught below.
                If m_sPreSP <> "" Then
                    dtNow = Now()
                    objADO.BuildNewSQLCommand(m_sPreSP)
                    objADO.ExecuteStoredProcedure(m_sConn, Nothing)
                    RaiseEvent UpdateStatus(m_sMsg & " - QueryExec in " & Now.Subtract(dtNow).TotalSeconds & " secs")
                End If

                dtNow = Now()
                objADO.BulkCopy(dt, m_sTableName, m_sConn, 300, 500)
                RaiseEvent UpdateStatus(m_sMsg & " - BulkCopy done in " & Now.Subtract(dtNow).TotalSeconds & " secs")
                If m_sPostSP <> "" Then
                    dtNow = Now()
                    objADO.BuildNewSQLCommand(m_sPostSP)
                    objADO.ExecuteStoredProcedure(m_sConn, Nothing)
                    RaiseEvent UpdateStatus(m_sMsg & " - QueryExec in " & Now.Subtract(dtNow).TotalSeconds & " secs")
                End If

                Return True
            Else
                ' A failed schema read falls through, and the function returns False, its default,
                ' since no Return is reached.
                m_sErrMsg = "Upload failed for " & m_sMsg
            End If
        Catch ex As Exception
            ErrorLog(ex)
            m_sErrMsg = "ERROR...In File Upload for " & m_sMsg
        End Try
    End Function

    ''' <summary>
    ''' Same parse as FileToTable, but with no procedures, bulk copy or status events. The filled
    ''' table is returned, or Nothing on any failure with ErrMsg set.
    ''' </summary>
    Public Function FileToDT() As DataTable
        Try
            Dim objADO As New clsADO
            Dim dt As DataTable
            Dim sSQL As String = "SELECT " & m_sFields & " FROM " & m_sTableName & " WITH(NOLOCK) WHERE 1=0"

            dt = objADO.GetDataTable(sSQL, m_sConn)

            If dt IsNot Nothing Then
                If PopulateDT(dt) = False Then
                    Return Nothing
                Else
                    Return dt
                End If
            Else
                m_sErrMsg = "Upload failed for " & m_sMsg
            End If
        Catch ex As Exception
            ErrorLog(ex)
            m_sErrMsg = "ERROR...In File Upload for " & m_sMsg
        End Try
        Return Nothing
    End Function

    Private Function PopulateDT(ByRef dt As DataTable) As Boolean
        Dim fileStream As FileStream = Nothing
        Try
            fileStream = New FileStream(m_sFileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Dim streamRead As StreamReader = New StreamReader(fileStream)
            Dim strContent As String
            Dim lines() As String
            Dim htTblDefn As Hashtable
            Dim objRow As DataRow
            Dim fields() As String
            Dim iStart, iCnt As Integer
            Dim objTmp() As Object = Nothing
            Dim iLen As Integer

            strContent = streamRead.ReadToEnd()

            ' Tables named exactly "MD", or FNOBHAV in any case, are split on LF whatever
            ' m_LineSeparator holds.
            If m_sTableName = "MD" Or m_sTableName.ToUpper = "FNOBHAV" Then
                lines = Split(strContent, vbLf)
            Else
                ' Chr turns the stored code into one character, so only single-character line
                ' separators are possible.
                lines = Split(strContent, Chr(m_LineSeparator))
            End If


            htTblDefn = GetTableDefn()
            ' Header lines are skipped by starting the loop at that index. With 0, loading starts
            ' at the first piece.
            iStart = m_iNoofLine2IgnorefromHdr

            ' Skips the given number of header and footer pieces. With 5 pieces, one header line
            ' and one footer line, pieces 1 to 3 are loaded.
            ' A blank last piece, the text after a trailing separator, is no line, so the footer
            ' lines are counted before it.
            Dim iEnd As Integer = lines.GetUpperBound(0)
            If lines(iEnd).Trim() = "" Then iEnd -= 1
            ' When the header and footer counts cover every line, the range is empty and no rows
            ' are added, yet the call still returns True. An empty file gives one blank piece and
            ' an iEnd of -1, and likewise no rows.
            For iCnt = iStart To iEnd - m_iNoofLine2Ignorefromftr
                ' Whitespace-only lines inside the range add no row, but they still count toward
                ' the header and footer totals.
                If lines(iCnt).Trim() <> "" Then

                    fields = Split(lines(iCnt), m_colSeparator)
                    objRow = dt.NewRow()

                    For j As Integer = 0 To fields.GetUpperBound(0)
                        ' Field j goes to column j. Extra fields make dt.Columns(j) throw and fail
                        ' the load, and missing fields leave columns at their defaults. A column
                        ' absent from htTblDefn leaves objTmp as Nothing, so the next test throws.
                        objTmp = htTblDefn(dt.Columns(j).ColumnName.ToUpper)

                        If objTmp(0).ToString = "varchar" OrElse objTmp(0).ToString = "char" Then
                            iLen = objTmp(1)
                            ' A negative length, which SQL Server reports for max-sized columns,
                            ' gives no limit to cut to, so the text is only trimmed.
                            If iLen < 0 Then
                                objRow(j) = fields(j).TrimEnd
                            Else
                                ' Padding to iLen+1 keeps Remove in range. With iLen 3, "ABCDE"
                                ' becomes "ABC". "A" becomes "A   ", then "A  ", then "A".
                                objRow(j) = fields(j).PadRight(iLen + 1).Remove(iLen).TrimEnd
                            End If
                        ElseIf objTmp(0).ToString = "nvarchar" OrElse objTmp(0).ToString = "nchar" OrElse objTmp(0).ToString = "text" Then
                            ' Unicode and long text is kept as text, trailing spaces dropped.
                            objRow(j) = fields(j).TrimEnd
                        ElseIf objTmp(0).ToString = "datetime" OrElse objTmp(0).ToString = "smalldatetime" OrElse objTmp(0).ToString = "date" Then
                            ' Only the exact empty string goes to Conv2Date. Whitespace-only text
                            ' is not empty here, unlike the numeric tests that Trim first, and is
                            ' assigned as is for the column to convert.
                            If fields(j) <> "" Then
                                objRow(j) = fields(j)
                            Else
                                objRow(j) = ClassLibrary.Conv2Date(fields(j))
                            End If
                        ElseIf objTmp(0).ToString = "numeric" Then
                            If Trim(fields(j)) <> "" Then
                                ' Non-blank numeric text is assigned as is for the column to
                                ' convert. Blank gives 0.
                                objRow(j) = (fields(j))
                            Else
                                objRow(j) = 0
                            End If
                        Else
                            If Trim(fields(j)) <> "" Then
                                ' Other types go through ClassLibrary.Conv2Dbl. Blank gives 0.
                                objRow(j) = ClassLibrary.Conv2Dbl(fields(j))
                            Else
                                objRow(j) = 0
                            End If
                        End If
                    Next
                    dt.Rows.Add(objRow)
                End If
            Next
            fileStream.Close()
            Return True
        Catch ex As Exception
            ErrorLog(ex)
            ' ErrMsg carries ex.Message, such as the message for a missing file, so callers see
            ' the cause.
            m_sErrMsg = "ERROR...In File Upload for " & m_sMsg & " - " & ex.Message
            Return False
        Finally
            ' Closing again here covers exceptions thrown before the Close above.
            If fileStream IsNot Nothing Then
                fileStream.Close()
            End If
        End Try
    End Function

    Private Function GetTableDefn() As Hashtable
        Try
            Dim sPrefix As String = ""
            If m_sTableName.LastIndexOf(".") >= 0 Then sPrefix = m_sTableName.Substring(0, m_sTableName.LastIndexOf(".") + 1)
            ' sPrefix keeps everything up to the last dot, so "db..T" reads db..SysColumns and
            ' "db.dbo.T" reads db.dbo.SysColumns. Objects are matched by bare name from
            ' PARSENAME(..., 1), so same-named objects under different owners all contribute rows.
            ' A repeated column name then makes ht.Add throw, and Nothing is returned.
            Dim sFldDefn As String = "SELECT c.name, t.name datatype, c.length FROM " & sPrefix & "SysColumns c inner join " & sPrefix & "systypes t on c.xusertype=t.xusertype WHERE id IN (SELECT id FROM " & sPrefix & "sysobjects WHERE name = PARSENAME('" & Replace(m_sTableName, "'", "''") & "', 1)) ORDER BY C.ColID "
            Dim objADO As New clsADO
            Dim dtProps As DataTable = objADO.GetDataTable(sFldDefn, m_sConn)
            Dim ht As New Hashtable
            Dim sTmp, sTmp1 As String

            For iCnt As Integer = 0 To dtProps.Rows.Count - 1
                sTmp = dtProps.Rows(iCnt)("name").ToString.ToUpper()

                If m_sFields = "*" Then
                    ht.Add(sTmp, New Object() {dtProps.Rows(iCnt)("datatype"), dtProps.Rows(iCnt)("length")})
                Else
                    ' Wraps the list in commas and folds ", " to ",", so "Code, Name" becomes
                    ' ",CODE,NAME,". Contains is a plain substring test, so a column whose name
                    ' occurs inside a listed name is kept too.
                    sTmp1 = (", " & m_sFields.ToUpper & ", ").Replace(", ", ",")
                    If sTmp1.Contains(sTmp) Then
                        ht.Add(sTmp, New Object() {dtProps.Rows(iCnt)("datatype"), dtProps.Rows(iCnt)("length")})
                    End If
                End If
            Next
            ' Keys are upper-cased names, matching the ToUpper lookup in PopulateDT. Values are
            ' {type name, length}.
            Return ht
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function
End Class
