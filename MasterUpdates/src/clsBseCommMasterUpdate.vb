' Loads a comma-separated BSE commodity contract master file into the staging table
' ScripMasterTempBseComm and then runs a stored procedure on it. ReadBseCommMaster empties the
' table, reads its column names, and fills each row by position, so the i-th field of a line goes
' to the i-th column. The rows are bulk copied in one pass. Events report progress in bytes, and a
' message box confirms success.
Imports ClassLibrary

Public Class clsBseCommMasterUpdate
    Event UpdatingMasterStarted(ByVal iApproxRecs As Long)
    Event IncrementCounter(ByVal nVal As Long)
    Event UpdatingMasterComplete()
    Event ErrorUpdatingMaster(ByVal sMsg As String)
    Event EchoMsg(ByVal sMsg As String)

    Private Const cSERIESID As Short = 0
    Private Const cPRODUCTTYPE As Short = 1
    Private Const cPRODUCTCODE As Short = 2
    Private Const cASSETCODE As Short = 3
    Private Const cEXPIRYDATE As Short = 4
    Private Const cSTRIKEPRICE As Short = 5
    Private Const cOPTIONTYPE As Short = 6
    Private Const cSERIESCODE As Short = 7
    Private Const cUNDERLYINGASSET As Short = 8
    Private Const cSCRIPCODE As Short = 9
    Private Const cBASEPRICE As Short = 10
    Private Const cCONTRACTSTARTDATE As Short = 11
    Private Const cCONTRACTMATURITYDATE As Short = 12
    Private Const cCONTRACTEXERCSESTARTDATE As Short = 13
    Private Const cCONTRACTEXERCSEENDDATE As Short = 14
    Private Const cMINIMUMLOTSIZE As Short = 15
    Private Const cLOTSIZEMULTIPLE As Short = 16
    Private Const cPRICETICK As Short = 17
    Private Const cUNDERLYINGMKT As Short = 18
    Private Const cFILLER As Short = 19
    Private Const cSTATUSFLAG As Short = 20
    Private Const cUNDERLYINGISIN As Short = 21

    ''' <summary>
    ''' Returns True after a load and False when the file is missing. Any exception also gives
    ''' False, through the Boolean default after the Catch, which raises ErrorUpdatingMaster with an
    ''' empty message.
    ''' </summary>
    Public Function ReadBseCommMaster(ByVal sFilePath As String, ByVal sConnStr As String) As Boolean
        Dim aryFldAsPerGrp() As String
        Dim aryStructFldName() As String
        Dim nRecCount As Long = 0
        Dim sLine As String
        Dim strFldName As String = ""
        Dim fStream As System.IO.StreamReader
        Dim tblBseXMaster As DataTable
        Dim iTimeReqd As Int32
        Dim adoBase As clsADO
        Dim sSql As String
        Dim i As Int32
        Dim sGrpType As String
        Dim NewRow As DataRow
        Dim j As Int32
        Try
            If Not System.IO.File.Exists(sFilePath) Then
                RaiseEvent ErrorUpdatingMaster("BSE Commodity Contract Master file not found")
                Return False
            End If

            fStream = System.IO.File.OpenText(sFilePath)
            Using fStream
                adoBase = New clsADO
                adoBase.ExecuteNonQuery("DELETE FROM ScripMasterTempBseComm", sConnStr)
                sSql = "SELECT * FROM ScripMasterTempBseComm WITH(NOLOCK) WHERE 1=0"
                tblBseXMaster = adoBase.GetDataTable(sSql, sConnStr)
                tblBseXMaster.TableName = "ScripMasterTempBseComm"
                ' Joins the column names into one comma list in table order. That order decides
                ' which file field lands in which column.
                For j = 0 To tblBseXMaster.Columns.Count - 1
                    If j = 0 Then
                        strFldName = tblBseXMaster.Columns(j).ColumnName

                    Else
                        strFldName = strFldName & "," & tblBseXMaster.Columns(j).ColumnName
                    End If
                Next
                sGrpType = "Col"

                ' The header line is counted and used as the progress sample but never stored. An
                ' empty file leaves sLine as Nothing, and an empty first line has length zero;
                ' either one makes the division below throw, and the Catch handles it.
                sLine = fStream.ReadLine
                RaiseEvent UpdatingMasterStarted(fStream.BaseStream.Length)


                ' Example: a 1,000,000-byte file with a 200-character header gives 5000 \ 500 + 1
                ' = 11. nRecCount is 1 at the check below, so that event fires only when iTimeReqd
                ' is 1, and the loop raises no progress events of its own.
                iTimeReqd = (fStream.BaseStream.Length \ sLine.Length) \ 500 + 1

                nRecCount = nRecCount + 1
                If nRecCount Mod iTimeReqd = 0 Then
                    RaiseEvent IncrementCounter(fStream.BaseStream.Position)
                End If
                sLine = fStream.ReadLine

                Do Until sLine Is Nothing
                    If sLine <> "" Then
                        aryFldAsPerGrp = Split(sLine, ",")
                        ' A line with more fields than the table has columns makes
                        ' aryStructFldName(i) throw and stops the load. A line with fewer fields
                        ' leaves the remaining columns unset.
                        aryStructFldName = Split(strFldName, ",")
                        NewRow = tblBseXMaster.NewRow
                        For i = 0 To aryFldAsPerGrp.Length - 1
                            ' Values go in as raw strings and the DataRow converts each one to its
                            ' column type; a failed conversion ends the load in the Catch.
                            NewRow.Item(aryStructFldName(i)) = aryFldAsPerGrp(i)

                        Next
                        tblBseXMaster.Rows.Add(NewRow)
                    End If
                    sLine = fStream.ReadLine
                Loop
                RaiseEvent IncrementCounter(fStream.BaseStream.Position)

                If tblBseXMaster.Rows.Count > 0 Then
                    RaiseEvent EchoMsg("Updating Scripmaster to database")
                    Dim npcount As Integer = tblBseXMaster.Rows.Count
                    Dim npcount1 As String = npcount.ToString
                    adoBase.BulkCopy(tblBseXMaster, "ScripMasterTempBseComm", sConnStr, 300, 500)
                    RaiseEvent EchoMsg("Executing SP ")
                    ' The procedure runs only after BulkCopy returns, so it sees every staged row.
                    adoBase.BuildNewSQLCommand("Proc_scripMasterUploadBseComm")
                    adoBase.ExecuteStoredProcedure(sConnStr, Nothing)
                    tblBseXMaster.Clear()
                    RaiseEvent EchoMsg("Updated to database")
                End If
                fStream.Close()
            End Using
            RaiseEvent UpdatingMasterComplete()
            ' MsgBox is modal, so Return True runs only after the user dismisses it.
            ' UpdatingMasterComplete has already been raised by then.
            MsgBox("Scrip Master Updated Sucessfully")
            Return True

        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
            RaiseEvent ErrorUpdatingMaster("")
        End Try
    End Function

End Class
