' Loads a comma-separated master file into the scripmasterdgcxtemp table and then runs
' Proc_scripmasterdgcx. The table is emptied first, and an empty copy of its schema decides how
' each field is placed: field N goes to column N. The rows are bulk-copied in one batch, and the
' procedure runs only when at least one row was read. Listeners follow progress through
' UpdatingMasterStarted, IncrementCounter and EchoMsg, and the run ends with
' UpdatingMasterComplete or ErrorUpdatingMaster.
Imports System.IO
Imports ClassLibrary
Imports System.Data.SqlClient
Imports xHawkEyeStructures

Public Class clsDGCXMasterUpdate
    ''' <summary>
    ''' The value passed is the file length in bytes, not a record count, so listeners should scale
    ''' it against the byte positions sent by IncrementCounter.
    ''' </summary>
    Public Event UpdatingMasterStarted(ByVal iApproxRecs As Long)
    Public Event IncrementCounter(ByVal nVal As Long)
    Public Event UpdatingMasterComplete()
    Public Event ErrorUpdatingMaster(ByVal sMsg As String)
    Public Event EchoMsg(ByVal sMsg As String)
#Region "Column Constants"
    Const cCOL0 As Short = 0
    Const cCOL1 As Short = 1
    Const cCOL2 As Short = 2
    Const cCOL3 As Short = 3
    Const cCOL4 As Short = 4
    Const cCOL5 As Short = 5
    Const cCOL6 As Short = 6
    Const cCOL7 As Short = 7
    Const cCOL8 As Short = 8
    Const cCOL9 As Short = 9
    Const cCOL10 As Short = 10
    Const cCOL11 As Short = 11
    Const cCOL12 As Short = 12
    Const cCOL13 As Short = 13
    Const cCOL14 As Short = 14
    Const cCOL15 As Short = 15
    Const cCOL16 As Short = 16
    Const cCOL17 As Short = 17
    Const cCOL18 As Short = 18
    Const cCOL19 As Short = 19
    Const cCOL20 As Short = 20
    Const cCOL21 As Short = 21
    Const cCOL22 As Short = 22
    Const cCOL23 As Short = 23
    Const cCOL24 As Short = 24
    Const cCOL25 As Short = 25
    Const cCOL26 As Short = 26
    Const cCOL27 As Short = 27
    Const cCOL28 As Short = 28
    Const cCOL29 As Short = 29
    Const cCOL30 As Short = 30
    Const cCOL31 As Short = 31
    Const cCOL32 As Short = 32
    Const cCOL33 As Short = 33
    Const cCOL34 As Short = 34
    Const cCOL35 As Short = 35
    Const cCOL36 As Short = 36
    Const cCOL37 As Short = 37
    Const cCOL38 As Short = 38
    Const cCOL39 As Short = 39
    Const cCOL40 As Short = 40
    Const cCOL41 As Short = 41
    Const cCOL42 As Short = 42
    Const cCOL43 As Short = 43
    Const cCOL44 As Short = 44
    Const cCOL45 As Short = 45
    Const cCOL46 As Short = 46
    Const cCOL47 As Short = 47
    Const cCOL48 As Short = 48
    Const cCOL49 As Short = 49
    Const cCOL50 As Short = 50
    Const cCOL51 As Short = 51
    Const cCOL52 As Short = 52
    Const cCOL53 As Short = 53
    Const cCOL54 As Short = 54
#End Region

#Region "DGCX File"

    ''' <summary>
    ''' Returns True only when the file exists and no exception occurs, even if it held no rows. A
    ''' missing file or any exception returns False.
    ''' </summary>
    Public Function ReadDGCXMaster(ByVal sFilePath As String, ByVal sConnectionString As String) As Boolean

        Try
            Dim HeaderValue As String = ""
            Dim linecounter As Long = 0
            Dim allLine As String()


            If File.Exists(sFilePath) Then
                Using objReader As StreamReader = File.OpenText(sFilePath)
                    Dim ScripLine As String = objReader.ReadLine
                    Dim nMax As Integer
                    Dim nIncr, nIncr1 As Integer

                    '--------------------------- Truncate the Temp table ----------------------------
                    'Delete the contents of the temp table
                    Dim objAdoUtils As New ClassLibrary.clsADO
                    ' The table is emptied before reading, so the stored procedure later sees only
                    ' this file's rows.
                    objAdoUtils.ExecuteNonQuery("DELETE FROM scripmasterdgcxtemp", sConnectionString)

                    '---------------------------------- Add data ------------------------------------------
                    Dim sSqlSelect As String = "SELECT * FROM scripmasterdgcxtemp WITH(NOLOCK) WHERE 1=0"
                    ' The WHERE 1=0 query returns no rows, only the table's column layout, which
                    ' is used to build typed rows.
                    Dim dt As DataTable = objAdoUtils.GetDataTable(sSqlSelect, sConnectionString)
                    dt.TableName = "scripmasterdgcxtemp"

                    ' Joins the column names in table order, which is the order fields are matched
                    ' by position.
                    For nIncr = 0 To dt.Columns.Count - 1
                        If nIncr = cCOL0 Then
                            HeaderValue = dt.Columns(nIncr).ColumnName
                        Else
                            HeaderValue = HeaderValue & "," & dt.Columns(nIncr).ColumnName
                        End If
                    Next

                    Dim ColName As String = "Col"
                    ' The first line has already been read, so the line-length estimate below can
                    ' use it.
                    RaiseEvent UpdatingMasterStarted(objReader.BaseStream.Length)

                    ' Estimates how many lines make up about 1/500 of the file. For example,
                    ' 100000 bytes with a 200-character first line gives 100000\200=500,
                    ' 500\500=1, plus 1, so progress is reported every 2 lines. Math.Max stops a
                    ' division by zero when the first line is empty.
                    nMax = ((objReader.BaseStream.Length \ Math.Max(Len(ScripLine), 1)) \ 500) + 1

                    'Start adding the data to the data table
                    While Not ScripLine Is Nothing
                        linecounter = linecounter + 1
                        If linecounter Mod nMax = 0 Then
                            ' Position is taken from the underlying stream, which the reader fills
                            ' in buffered chunks, so reported progress moves in steps.
                            RaiseEvent IncrementCounter(objReader.BaseStream.Position)
                        End If
                        If ScripLine <> "" Then   'Do not add any empty line
                            ' Splits on every comma, so quoted fields that contain commas are not
                            ' kept whole.
                            allLine = Split(ScripLine, ",")
                            Dim header As String() = Split(HeaderValue, ",")
                            Dim SQLRow As DataRow = dt.NewRow()
                            For nIncr1 = 0 To allLine.Length - 1
                                ' A line with more fields than the table has columns throws and
                                ' ends in the catch. Fewer fields leave the remaining columns
                                ' unset. Each value goes in as a string and is converted to the
                                ' column's type, and a failed conversion also throws.
                                SQLRow(header(nIncr1)) = allLine(nIncr1)
                            Next
                            dt.Rows.Add(SQLRow)
                        End If
                        ScripLine = objReader.ReadLine  'Go To the next line in the text file
                    End While
                    ' Reports the final position so the progress display reaches the end.
                    RaiseEvent IncrementCounter(objReader.BaseStream.Position)

                    If dt.Rows.Count > 0 Then
                        RaiseEvent EchoMsg("Updating Scripmaster to database")
                        objAdoUtils.BulkCopy(dt, "scripmasterdgcxtemp", sConnectionString, 300, 500)
                        RaiseEvent EchoMsg("Executing SP ")

                        objAdoUtils.BuildNewSQLCommand("Proc_scripmasterdgcx")
                        objAdoUtils.ExecuteStoredProcedure(sConnectionString)
                        dt.Clear()
                        RaiseEvent EchoMsg("Updated to database")
                        MsgBox("Scrip Master Updated Sucessfully")
                        objReader.Close()
                    End If
                End Using
                RaiseEvent UpdatingMasterComplete()
                Return True
            Else
                RaiseEvent ErrorUpdatingMaster("DGCX Cash Master file not found")
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            ' The message is empty, and the details go only to the error log.
            RaiseEvent ErrorUpdatingMaster("")
        End Try

    End Function
#End Region
End Class
