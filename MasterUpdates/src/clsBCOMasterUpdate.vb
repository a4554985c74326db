' Loads a comma-separated contract master file into the bsecontMasternew table and then runs a
' stored procedure over the loaded rows. The table is emptied first, its empty result set supplies
' the column layout, and each data line fills one row by position. The rows are sent in a single
' bulk copy before the procedure runs. Events report the start, progress, status messages,
' completion or failure to whoever handles them.
Imports System.IO
Imports xHawkEyeStructures
Imports ClassLibrary
Public Class clsBCOMasterUpdate
    Public Event UpdatingMasterStarted(iApproxRecs As Long)
    Public Event IncrementCounter(nVal As Long)
    Public Event UpdatingMasterComplete()
    Public Event ErrorUpdatingMaster(sMsg As String)
    Public Event EchoMsg(sMsg As String)

    Const cSERIESID As Short = 0
    Const cPRODUCTTYPE As Short = 1
    Const cPRODUCTCODE As Short = 2
    Const cASSETCODE As Short = 3
    Const cEXPIRYDATE As Short = 4
    Const cSTRIKEPRICE As Short = 5
    Const cOPTIONTYPE As Short = 6
    Const cSERIESCODE As Short = 7
    Const cUNDERLYINGASSET As Short = 8
    Const cSCRIPCODE As Short = 9
    Const cBASEPRICE As Short = 10
    Const cCONTRACTSTARTDATE As Short = 11
    Const cCONTRACTMATURITYDATE As Short = 12
    Const cCONTRACTEXERCSESTARTDATE As Short = 13
    Const cCONTRACTEXERCSEENDDATE As Short = 14
    Const cMINIMUMLOTSIZE As Short = 15
    Const cLOTSIZEMULTIPLE As Short = 16
    Const cPRICETICK As Short = 17
    Const cUNDERLYINGMKT As Short = 18
    Const cFILLER As Short = 19
    Const cSTATUSFLAG As Short = 20
    Const cUNDERLYINGISIN As Short = 21
    ''' <summary>
    ''' Returns True only when the whole load finishes; a missing file or any exception leaves the
    ''' default False.
    ''' </summary>
    Public Function ReadBCOMaster(sFilePath As String, sConnStr As String) As Boolean
        Try
            Dim cols() As String
            Dim sValues() As String
            Dim oRow As DataRow
            Dim iCtr As Long
            Dim fields As String
            Dim oSR As StreamReader
            Dim rec As String
            Dim DT As DataTable, nRecCount As Integer, sMsg As String
            Dim objADO As clsADO
            iCtr = 0
            fields = ""
            If File.Exists(sFilePath) Then
                oSR = File.OpenText(sFilePath)
                Using oSR
                    objADO = New clsADO
                    Dim sSQL As String, sPrefix As String
                    ' The table is emptied before the file is read, so the bulk copy replaces its
                    ' contents instead of appending to them.
                    objADO.ExecuteNonQuery("DELETE FROM bsecontMasternew", sConnStr)
                    ' The WHERE 1=0 filter returns no rows but still gives a DataTable with the
                    ' table's columns, which then receives the file's rows.
                    sSQL = "SELECT * FROM bsecontMasternew WITH(NOLOCK) WHERE 1=0"
                    DT = objADO.GetDataTable(sSQL, sConnStr)
                    DT.TableName = "bsecontMasternew"
                    ' Builds a comma-joined list of column names in table order, because file
                    ' values are matched to columns by position and not by header.
                    For i As Integer = 0 To DT.Columns.Count - 1
                        If i = 0 Then
                            fields = DT.Columns(i).ColumnName
                        Else
                            fields = fields & "," & DT.Columns(i).ColumnName
                        End If
                    Next
                    sPrefix = "Col"
                    ' The first line is read only as a length sample and is never loaded as data.
                    rec = oSR.ReadLine()
                    RaiseEvent UpdatingMasterStarted(oSR.BaseStream.Length)
                    Dim iDivBy As Integer
                    ' Estimates the line count from file size over the first line's length, then
                    ' targets about 500 progress steps; for example, a 1,000,000-byte file with a
                    ' 100-character first line gives 10000 \ 500 + 1 = 21.
                    iDivBy = (((oSR.BaseStream.Length) \ Math.Max(Len(rec), 1)) \ 500) + 1
                    iCtr = iCtr + 1
                    If iCtr Mod iDivBy = 0 Then RaiseEvent IncrementCounter(oSR.BaseStream.Position)

                    rec = oSR.ReadLine()
                    Do Until rec Is Nothing
                        If Not rec = "" Then
                            sValues = Split(rec, ",")
                            cols = Split(fields, ",")
                            oRow = DT.NewRow
                            ' A line with fewer values leaves the remaining columns unset, while a
                            ' line with more values than columns makes cols(n) go out of range and
                            ' ends the load in the Catch block.
                            For n As Integer = 0 To sValues.Length - 1

                                oRow.Item(cols(n)) = sValues(n)
                            Next
                            DT.Rows.Add(oRow)
                        End If
                        rec = oSR.ReadLine()
                    Loop
                    RaiseEvent IncrementCounter(oSR.BaseStream.Position)
                    ' A file with no data lines skips the copy and the procedure but still reports
                    ' success.
                    If DT.Rows.Count > 0 Then
                        RaiseEvent EchoMsg("Updating Scripmaster to database")
                        nRecCount = DT.Rows.Count
                        sMsg = nRecCount.ToString
                        objADO.BulkCopy(DT, "bsecontMasternew", sConnStr, 300, 500)
                        RaiseEvent EchoMsg("Executing SP ")
                        objADO.BuildNewSQLCommand("Proc_scripMasterUploadBCOnew")
                        objADO.ExecuteStoredProcedure(sConnStr, Nothing)
                        DT.Clear()
                        RaiseEvent EchoMsg("Updated to database")
                    End If

                    oSR.Close()
                End Using
                RaiseEvent UpdatingMasterComplete()
                MsgBox("Scrip Master Updated Sucessfully")
                ReadBCOMaster = True

            Else
                RaiseEvent ErrorUpdatingMaster("BSE Contract Master file not found")
            End If
        Catch ex As Exception
            ErrorLog(ex)
            RaiseEvent ErrorUpdatingMaster("")
        End Try
    End Function


End Class
