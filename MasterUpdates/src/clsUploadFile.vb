' Loads a delimited text file into a SQL Server table, or into a DataTable the caller keeps.
' FileToTable and FileToDT both read an empty schema table for the configured columns and have
' PopulateDT fill it, one row per line and one column per field by position. GetTableDefn supplies
' each column's SQL type and length for that step. FileToTable then runs an optional stored
' procedure, bulk-copies the rows and runs a second optional one, raising UpdateStatus with the
' seconds each step took. Settings are fixed by a constructor, and failures are logged and leave a
' text in ErrMsg.
Imports System.IO
Imports ClassLibrary

Public Class clsUploadFile
    'Private field members
    Private m_sFields As String
    Private m_sTableName As String
    Private m_sFileName As String
    Private m_sConn As String
    Private m_sSplitBy As String
    Private m_sMsg As String
    ''' <summary>
    ''' When True, the first line of the file is treated as a header and not loaded.
    ''' </summary>
    Private m_bIgnoreFirstLine As Boolean
    ''' <summary>
    ''' Stored procedures run just before and just after the bulk copy. An empty value skips the
    ''' step.
    ''' </summary>
    Private m_sPreSP As String
    Private m_sPostSP As String

    'Events
    Public Event UpdateStatus(ByVal sStatus As String)

    'Properties
    Private m_sErrMsg As String
    ''' <summary>
    ''' Starts empty and is reset only by the constructors, so a message left by a failed call stays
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
        ' Every setting, including the pre and post procedures, comes from objUploadData. An
        ' exception here, such as from a Nothing objUploadData, is only logged, leaving the object
        ' partly set.
        Try
            m_sConn = sConn

            With objUploadData
                m_sFields = .Fields
                m_sTableName = .TableName
                m_sMsg = .Description
                m_sFileName = .FullPath

                m_sSplitBy = .Separator
                m_bIgnoreFirstLine = .IgnoreFirstLine

                m_sErrMsg = String.Empty

                m_sPreSP = .PreSP
                m_sPostSP = .PostSP
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub New(ByVal sFields As String, ByVal sTableName As String, ByVal sMsg As String, _
                    ByVal sFileName As String, ByVal sConn As String, Optional ByVal sSplitBy As String = ",", Optional ByVal bIgnoreFirstline As Boolean = False)
        ' This overload leaves m_sPreSP and m_sPostSP as Nothing, which VB compares equal to "",
        ' so FileToTable runs no stored procedure for objects built here.
        Try
            m_sFields = sFields
            m_sTableName = sTableName
            m_sMsg = sMsg
            m_sFileName = sFileName
            m_sConn = sConn

            m_sSplitBy = sSplitBy
            m_bIgnoreFirstLine = bIgnoreFirstline
            m_sErrMsg = String.Empty
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Function FileToTable() As Boolean
        Try
            Dim objADO As New clsADO
            Dim dt As DataTable
            ' WHERE 1=0 returns no rows, so dt comes back empty but with the columns of m_sFields
            ' in that order, ready for PopulateDT to fill.
            Dim sSQL As String = "SELECT " & m_sFields & " FROM " & m_sTableName & " WITH(NOLOCK) WHERE 1=0"
            Dim dtNow As Date

            dt = objADO.GetDataTable(sSQL, m_sConn)

            If dt IsNot Nothing Then
                dtNow = Now()
                ' PopulateDT returns False on any error, and sets m_sErrMsg in that case.
                If PopulateDT(dt) = False Then
                    Return False
                Else
                    RaiseEvent UpdateStatus(m_sMsg & " - Populated DataTable in " & Now.Subtract(dtNow).TotalSeconds & " secs")
                End If

                ' The whole file is parsed before any database change, so a bad file stops the
                ' load before the procedures or the bulk copy run. An exception in a later step
                ' skips the steps after it and ends in the Catch below.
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
                ' A failed schema read falls out of the If, and the function returns False, its
                ' default value.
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
            streamRead.Close()

            ' Only "MD" in that exact case, or FNOBHAV in any case, is split on LF. Every other
            ' file is split on CRLF, so a bare LF inside such a file stays inside its line.
            If m_sTableName = "MD" Or m_sTableName.ToUpper = "FNOBHAV" Then
                lines = Split(strContent, vbLf)
            Else
                lines = Split(strContent, vbCrLf)
            End If

            htTblDefn = GetTableDefn()
            ' Starting at piece 1 skips the header line.
            iStart = IIf(m_bIgnoreFirstLine, 1, 0)

            ' The last piece of the split is loaded only when it holds text. It is the empty text
            ' after a trailing line break.
            For iCnt = iStart To lines.GetUpperBound(0)
                If iCnt = lines.GetUpperBound(0) AndAlso lines(iCnt) = "" Then Exit For
                ' Field j goes to column j. A line with more fields than columns makes
                ' dt.Columns(j) throw and fails the whole load. A line with fewer fields leaves
                ' the remaining columns at their defaults.
                fields = Split(lines(iCnt), m_sSplitBy)
                objRow = dt.NewRow()

                For j As Integer = 0 To fields.GetUpperBound(0)
                    ' objTmp(0) is the SQL type name and objTmp(1) the declared length. A column
                    ' with no entry leaves objTmp as Nothing, and the first test below then
                    ' throws.
                    objTmp = htTblDefn(dt.Columns(j).ColumnName.ToUpper)

                    If objTmp(0).ToString = "varchar" OrElse objTmp(0).ToString = "char" Then
                        iLen = objTmp(1)
                        ' Pads to one past iLen so Remove never runs short, then cuts to iLen
                        ' characters and drops trailing spaces. With iLen 5, "ABCDEFG" becomes
                        ' "ABCDE". "AB" becomes "AB    ", then "AB   ", then "AB".
                        objRow(j) = fields(j).PadRight(iLen + 1).Remove(iLen).TrimEnd
                    ElseIf objTmp(0).ToString = "datetime" OrElse objTmp(0).ToString = "smalldatetime" OrElse objTmp(0).ToString = "text" _
                        OrElse objTmp(0).ToString = "nvarchar" OrElse objTmp(0).ToString = "nchar" OrElse objTmp(0).ToString = "date" Then
                        ' Assigned as the raw text; turning it into the column's type is left to
                        ' the DataRow.
                        objRow(j) = fields(j)
                    ElseIf objTmp(0).ToString = "numeric" Then
                        ' Blank numeric fields become 0. Others are assigned as text for the
                        ' column to convert.
                        If Trim(fields(j)) <> "" Then
                            objRow(j) = (fields(j))
                        Else
                            objRow(j) = 0
                        End If
                    Else
                        If Trim(fields(j)) <> "" Then
                            ' Any other type goes through CDbl, so text that is not a number
                            ' throws and fails the load.
                            objRow(j) = CDbl(fields(j))
                        Else
                            objRow(j) = 0
                        End If
                    End If
                Next
                dt.Rows.Add(objRow)
            Next
            fileStream.Close()
            Return True
        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex)
            m_sErrMsg = "ERROR...In File Upload for " & m_sMsg
        Finally
            ' Closing again here covers exceptions thrown before the Close above.
            If fileStream IsNot Nothing Then fileStream.Close()
        End Try
    End Function

    Private Function GetTableDefn() As Hashtable
        Try
            ' Column types come from the system tables of the table's own database, matched by
            ' object id with quotes doubled. A column name found twice makes ht.Add throw, and Nothing is returned.
            Dim sDB As String = ""
            ' A three-part name such as SCRIPdb..BRANCHTABLE, or db.dbo.table, splits into three
            ' pieces, so SysColumns and systypes are read from that database. A shorter name uses
            ' the connection's current database.
            Dim sParts() As String = Split(m_sTableName, ".")
            If sParts.Length = 3 Then sDB = sParts(0) & ".."
            Dim sFldDefn As String = "SELECT c.name, t.name datatype, c.length FROM " & sDB & "SysColumns c inner join " & sDB & "systypes t on c.xusertype=t.xusertype WHERE c.id = OBJECT_ID('" & Replace(m_sTableName, "'", "''") & "') ORDER BY C.ColID "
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
                    ' ",CODE,NAME,". The test is a plain substring check, so a column whose name
                    ' occurs inside a listed name is kept as well.
                    sTmp1 = (", " & m_sFields.ToUpper & ", ").Replace(", ", ",")
                    If sTmp1.Contains(sTmp) Then
                        ht.Add(sTmp, New Object() {dtProps.Rows(iCnt)("datatype"), dtProps.Rows(iCnt)("length")})
                    End If
                End If
            Next
            ' Keys are upper-cased column names, matching the ToUpper lookup in PopulateDT. Values
            ' are {type name, length}.
            Return ht
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function
End Class
