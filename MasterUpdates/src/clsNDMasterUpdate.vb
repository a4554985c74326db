' Loads the NSE derivatives contract master into the scripmastertempfno staging table and then
' runs Proc_scripMasterUploadFNO over it. The master is a pipe-separated file whose first line
' starts with NEATFO|. Before any parsing, expired derivative rows are deleted from scripmaster
' and the staging table is truncated. Each data line is split and mapped by the field position
' constants to named columns, with some values scaled or translated, and collected in a DataTable.
' That table is bulk copied in one batch, and progress and errors are reported through events.
Imports ClassLibrary
Imports System.IO
Imports System.Data.SqlClient
Imports System.Data.SqlDbType


Public Class clsNDMasterUpdate

    ''' <summary>
    ''' These are field positions in a split row.
    ''' </summary>
    Const cTOKEN As Short = 0
    ''' <summary>
    ''' The highest position read below is cCHECKSUM, so a data line needs at least 64 fields or the
    ''' load throws and stops.
    ''' </summary>
    Const cASSETTOKEN As Short = 1
    Const cINSTRTYPE As Short = 2
    Const cSYMBOL As Short = 3
    Const cSERIES As Short = 4
    Const cFILLER1 As Short = 5
    Const cEXPIRYDATE As Short = 6
    Const cSTRIKEPRICE As Short = 7
    Const cOPTIONTYPE As Short = 8
    Const cFILLER2 As Short = 9
    Const cFILLER3 As Short = 10
    Const cFILLER4 As Short = 11
    Const cCALEVEL As Short = 12
    Const cFILLER5 As Short = 13
    Const cPERMITTEDTOTRADE As Short = 14
    Const cFILLER6 As Short = 15
    Const cFILLER7 As Short = 16
    Const cISSUERATE As Short = 17
    Const cFILLER8 As Short = 18
    Const cFILLER9 As Short = 19
    Const cSECURITYSTATUS As Short = 20
    Const cFILLER10 As Short = 21
    Const cFILLER11 As Short = 22
    Const cELIGIBILITY As Short = 23
    Const cFILLER12 As Short = 24
    Const cFILLER13 As Short = 25
    Const cISSUESTARTDATE As Short = 26
    Const cINTERESTPAYMENTDATE As Short = 27
    Const cISSUEMATURITYDATE As Short = 28
    Const cMARGINPERCENTAGE As Short = 29
    Const cMINIMUMLOTQUANTITY As Short = 30
    Const cBOARDLOTQUANTITY As Short = 31
    Const cTICKSIZE As Short = 32
    Const cISSUEDCAPITAL As Short = 33
    Const cFREEZEQUANTITY As Short = 34
    Const cWARNINGQUANTITY As Short = 35
    Const cLISTINGDATE As Short = 36
    Const cEXPULSIONDATE As Short = 37
    Const cREADMISSIONDATE As Short = 38
    Const cRECORDDATE As Short = 39
    Const cNODELIVERYSTARTDATE As Short = 40
    Const cNODELIVERYENDDATE As Short = 41
    Const cLOWPRICERANGE As Short = 42
    Const cHIGHPRICERANGE As Short = 43
    Const cEXDATE As Short = 44
    Const cBOOKCLOSURESTARTDATE As Short = 45
    Const cBOOKCLOSUREENDDATE As Short = 46
    Const cLOCALDBUPDATEDATETIME As Short = 47
    Const cEXERCISESTARTDATE As Short = 48
    Const cEXERCISEENDDATE As Short = 49
    Const cTICKERSELECTION As Short = 50
    Const cOLDTOKENNUMBER As Short = 51
    Const cCREDITRATING As Short = 52
    Const cNAME As Short = 53
    Const cEGMAGM As Short = 54
    Const cINTERESTDIVIDEND As Short = 55
    Const cRIGHTSBONUS As Short = 56
    Const cMFAON As Short = 57
    Const cREMARKS As Short = 58
    Const cEXSTYLE As Short = 59
    Const cEXALLOWED As Short = 60
    Const cEXREJECTIONALLOWED As Short = 61
    Const cPLALLOWED As Short = 62
    Const cCHECKSUM As Short = 63
    Const cISCORPORATEADJUSTED As Short = 64
    Const cSYMBOLFORASSET As Short = 65
    Const cINSTRUMENTOFASSET As Short = 66
    Const cBASEPRICE As Short = 67
    Const cDELETEFLAG As Short = 68

    ''' <summary>
    ''' These events carry only their payload, with no segment, exchange or key as the commodity
    ''' loader's events do.
    ''' </summary>
    Event UpdatingMasterStarted(ByVal iApproxRecs As Long)
    Event IncrementCounter(ByVal nVal As Long)
    Event UpdatingMasterComplete()
    Event ErrorUpdatingMaster(ByVal sMsg As String)
    Event EchoMsg(ByVal sMsg As String)

    ''' <summary>
    ''' Returns True once the file has been read. A wrong header, a missing file or an exception
    ''' returns False.
    ''' </summary>
    Function ReadFNOMaster(ByVal sFilePath As String, ByVal sConnectionString As String) As Boolean
        ' A missing file raises ErrorUpdatingMaster and falls through to the function's default
        ' False.
        Try
            Dim sArr() As String, sDetails As String, balCount As Long = 0
            If File.Exists(sFilePath) Then
                Using fin As StreamReader = File.OpenText(sFilePath)

                    sDetails = fin.ReadLine()
                    ' A header under seven characters, or an empty file where ReadLine returns
                    ' Nothing, throws here and is handled by the Catch block.
                    If sDetails.Substring(0, 7) <> "NEATFO|" Then
                        MsgBox("Does not appear to be contract.txt file")
                        Return False
                    Else
                        Dim oDB As New clsADO
                        ' Delete the expiry instruments
                        Dim sSQL As String = "DELETE FROM scripmaster WHERE dbo.ntod(expiry) < getdate() and exchtype='d'"
                        oDB.ExecuteNonQuery(sSQL, sConnectionString)
                        oDB.ExecuteNonQuery("TRUNCATE TABLE scripmastertempfno", sConnectionString)
                        sSQL = "SELECT * " & vbCrLf & _
                               " FROM scripmastertempfno WHERE 1=0"
                        ' WHERE 1=0 returns only the staging table's schema; the bulk copy
                        ' destination is passed by name, not taken from the DataTable's TableName.
                        Dim oDT As DataTable = oDB.GetDataTable(sSQL, sConnectionString)
                        oDT.TableName = "ScripMasterFNO"
                        Dim oRow As DataRow
                        ' If the file holds only a header, this is Nothing and the loop below
                        ' does not run.
                        sDetails = fin.ReadLine

                        RaiseEvent UpdatingMasterStarted(fin.BaseStream.Length)

                        ' Same progress step as the commodity loader: a 2,000,000 byte file with
                        ' 250-character lines gives 2,000,000 \ 250 \ 500 + 1 = 17, so an event
                        ' every 17 lines.
                        Dim lOnePercent As Integer = CInt(fin.BaseStream.Length \ Math.Max(Len(sDetails), 1) \ 500 + 1)
                        While Not sDetails Is Nothing
                            balCount += 1
                            If (balCount Mod lOnePercent) = 0 Then
                                RaiseEvent IncrementCounter(fin.BaseStream.Position)
                            End If
                            If sDetails <> "" Then

                                sArr = Split(sDetails, "|")

                                ' Lines with a blank symbol field are skipped.
                                If sArr(cSYMBOL).Trim <> "" Then ' options or futures
                                    oRow = oDT.NewRow()
                                    ' Every loaded row is tagged exchange N and exchange type D.
                                    oRow.Item("exch") = "N"
                                    oRow.Item("exchtype") = "D"
                                    oRow.Item("scripcode") = sArr(cTOKEN)
                                    oRow.Item("name") = sArr(cSYMBOL)
                                    oRow.Item("series") = sArr(cSERIES)
                                    oRow.Item("expiry") = sArr(cEXPIRYDATE)
                                    oRow.Item("cptype") = sArr(cOPTIONTYPE)
                                    ' Strike price and tick size are divided by 100, so a strike
                                    ' field of 1850000 becomes 18500 and a tick field of 5 becomes
                                    ' 0.05; a non-numeric value throws and aborts the whole load.
                                    oRow.Item("strikerate") = CDbl(sArr(cSTRIKEPRICE)) / 100
                                    ' Instrument types ending in IDX give I, those ending in STK
                                    ' or IVX give S, and any other type leaves underlyingtype
                                    ' unassigned in the new row.
                                    If sArr(cINSTRTYPE).EndsWith("IDX") Then
                                        oRow.Item("underlyingtype") = "I"
                                    ElseIf sArr(cINSTRTYPE).EndsWith("STK") OrElse sArr(cINSTRTYPE).EndsWith("IVX") Then
                                        oRow.Item("underlyingtype") = "S"
                                    End If

                                    'PERMITTED TO TRADE
                                    Dim sExistsInMaster As String = IIf(sArr(cPERMITTEDTOTRADE) = "1", "Y", "N").ToString

                                    oRow.Item("mktlot") = sArr(cBOARDLOTQUANTITY)
                                    oRow.Item("allowedtotrade") = sExistsInMaster
                                    oRow.Item("allowedinmaster") = sExistsInMaster
                                    oRow.Item("InstrumentName") = sArr(cINSTRTYPE)
                                    oRow.Item("ticksize") = CSng(sArr(cTICKSIZE)) / 100
                                    oRow.Item("CHECKSUM") = sArr(cCHECKSUM)
                                    oDT.Rows.Add(oRow)
                                End If
                            End If
                            sDetails = fin.ReadLine
                        End While

                        RaiseEvent IncrementCounter(fin.BaseStream.Position)
                        If oDT.Rows.Count > 0 Then
                            RaiseEvent EchoMsg("Updating Scripmaster to database")
                            ' All rows go to the staging table in a single bulk copy, and the
                            ' upload procedure runs only when at least one row was built.
                            oDB.BulkCopy(oDT, "scripmastertempfno", sConnectionString, 300, 500)

                            oDB.BuildNewSQLCommand("Proc_scripMasterUploadFNO")
                            oDB.ExecuteStoredProcedure(sConnectionString)
                            oDT.Clear()
                            RaiseEvent EchoMsg("Updated to database")
                        End If

                        fin.Close()
                    End If
                End Using
                ' Raised for any file with a matching header, even if no rows were loaded.
                RaiseEvent UpdatingMasterComplete()

                Return True
            Else
                RaiseEvent ErrorUpdatingMaster("NSE Derivatives Master file not found")
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Listeners receive an empty message; the exception itself is passed to ErrorLog, and
            ' the function returns False.
            RaiseEvent ErrorUpdatingMaster("")
        End Try
    End Function

End Class
