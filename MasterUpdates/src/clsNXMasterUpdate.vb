' Loads a pipe-separated NCDEX contract file into the database through a staging table.
' ReadNCDEXMaster checks the header line, deletes expired rows from ScripMasterNCDEX and empties
' ScripMastertempNCDEX. It then turns each data line into a row of an in-memory table that copies
' the staging table's schema. Those rows are bulk-copied to the staging table, and afterwards the
' stored procedure PROC_ScripMasterUploadNCDEX is run. Progress and outcome go out through events:
' a start event with the file's byte length, counter events with the stream position, and then
' either a completion or an error event.
Imports ClassLibrary
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.clsCommon

Imports System.IO

Public Class clsNXMasterUpdate
    ''' <summary>
    ''' The argument is the file length in bytes, not a record count, so a listener can set a
    ''' progress range that the IncrementCounter positions then fill.
    ''' </summary>
    Public Event UpdatingMasterStarted(ByVal iApproxRecs As Int64)
    ''' <summary>
    ''' Carries the underlying stream's byte position, which StreamReader advances in buffer-sized
    ''' steps, so progress moves in jumps and may run ahead of the line being read.
    ''' </summary>
    Public Event IncrementCounter(ByVal nVal As Int64)
    Public Event UpdatingMasterComplete()
    ''' <summary>
    ''' Raised with a fixed not-found text when the file is missing, or with an empty string when
    ''' any exception is caught.
    ''' </summary>
    Public Event ErrorUpdatingMaster(ByVal sMsg As String)
    Public Event EchoMsg(ByVal sMsg As String)
    ''' <summary>
    ''' Zero-based field positions in a line split on "|", running from 0 through 74; a data line
    ''' with a non-blank Symbol must have at least 75 fields, because every one of them is read.
    ''' </summary>
    Private Const cSCRIPCODE As Int16 = 0
    Private Const cASSETTOKEN As Int16 = 1
    Private Const cINSTRUMENTNAME As Int16 = 2
    Private Const cSYMBOL As Int16 = 3
    Private Const cSERIES As Int16 = 4
    Private Const cRESERVED0 As Int16 = 5
    Private Const cEXPIRYDATE As Int16 = 6
    Private Const cSTRIKEPRICE As Int16 = 7
    Private Const cOPTIONTYPE As Int16 = 8
    Private Const cCATEGORY As Int16 = 9
    Private Const cCALEVEL As Int16 = 10
    Private Const cPERMITTEDTOTRADE As Int16 = 11
    Private Const cISSUERATE As Int16 = 12
    Private Const cFILLER13 As Int16 = 13
    Private Const cSECURITYSTATUS1 As Int16 = 14
    Private Const cELIGIBILITY1 As Int16 = 15
    Private Const cRESERVED1 As Int16 = 16
    Private Const cSECURITYSTATUS2 As Int16 = 17
    Private Const cELIGIBILITY2 As Int16 = 18
    Private Const cRESERVED2 As Int16 = 19
    Private Const cSECURITYSTATUS3 As Int16 = 20
    Private Const cELIGIBILITY3 As Int16 = 21
    Private Const cRESERVED3 As Int16 = 22
    Private Const cSECURITYSTATUS4 As Int16 = 23
    Private Const cELIGIBILITY4 As Int16 = 24
    Private Const cRESERVED4 As Int16 = 25
    Private Const cISSUESTARTDATE As Int16 = 26
    Private Const cINTERESTPAYMENTDATE As Int16 = 27
    Private Const cISSUEMATURITYDATE As Int16 = 28
    Private Const cMARGINPERCENTAGE As Int16 = 29
    Private Const cMINIMUMLOTQUANTITY As Int16 = 30
    Private Const cBOARDLOTQUANTITY As Int16 = 31
    Private Const cTICKSIZE As Int16 = 32
    Private Const cISSUEDCAPITAL As Int16 = 33
    Private Const cFREEZEQUANTITY As Int16 = 34
    Private Const cWARNINGQUANTITY As Int16 = 35
    Private Const cLISTINGDATE As Int16 = 36
    Private Const cEXPULSIONDATE As Int16 = 37
    Private Const cREADMISSIONDATE As Int16 = 38
    Private Const cRECORDDATE As Int16 = 39
    Private Const cNODELIVERYSTARTDATE As Int16 = 40
    Private Const cNODELIVERYENDDATE As Int16 = 41
    Private Const cLOWPRICERANGE As Int16 = 42
    Private Const cHIGHPRICERANGE As Int16 = 43
    Private Const cEXDATE As Int16 = 44
    Private Const cBOOKCLOSURESTARTDATE As Int16 = 45
    Private Const cBOOKCLOSUREENDDATE As Int16 = 46
    Private Const cLOCALDBUPDATEDATETIME As Int16 = 47
    Private Const cEXERCISESTARTDATE As Int16 = 48
    Private Const cEXERCISEENDDATE As Int16 = 49
    Private Const cTICKERSELECTION As Int16 = 50
    Private Const cOLDTOKENNUMBER As Int16 = 51
    Private Const cCREDITRATING As Int16 = 52
    Private Const cNAME As Int16 = 53
    Private Const cEGMAGM As Int16 = 54
    Private Const cINTERESTDIVIDEND As Int16 = 55
    Private Const cRIGHTSBONUS As Int16 = 56
    Private Const cMFAON As Int16 = 57
    Private Const cREMARKS As Int16 = 58
    Private Const cEXSTYLE As Int16 = 59
    Private Const cEXALLOWED As Int16 = 60
    Private Const cEXREJECTIONALLOWED As Int16 = 61
    Private Const cPLALLOWED As Int16 = 62
    Private Const cCHECKSUM As Int16 = 63
    Private Const cISCORPORATEADJUSTED As Int16 = 64
    Private Const cSYMBOLFORASSET As Int16 = 65
    Private Const cINSTRUMENTOFASSET As Int16 = 66
    Private Const cPRICEUNIT As Int16 = 67
    Private Const cQUANTITYUNIT As Int16 = 68
    Private Const cPRICENUM As Int16 = 69
    Private Const cPRICEDEN As Int16 = 70
    Private Const cDELIVERYLOTQUANTITY As Int16 = 71
    Private Const cDELIVERYUNIT As Int16 = 72
    Private Const cBASEPRICE As Int16 = 73
    Private Const cDELETEFLAG As Int16 = 74

    ''' <summary>
    ''' Returns True whenever the file exists, its header matches and no exception is thrown;
    ''' otherwise it returns False.
    ''' </summary>
    Public Function ReadNCDEXMaster(ByVal sFilePath As String, ByVal sConnectionString As String) As Boolean
        ' Any exception, including one from a malformed line, lands in the Catch below, which logs
        ' it and raises ErrorUpdatingMaster; the function then returns its default False.
        Try
            Dim fields As String()
            Dim ctr As Int64 = 0
            If System.IO.File.Exists(sFilePath) Then
                Using sr As StreamReader = File.OpenText(sFilePath)
                    Dim str As String = ""
                    str = sr.ReadLine()
                    ' The first line must start with "NCDEX|". An empty file gives Nothing here,
                    ' and a first line under six characters makes Substring throw; both cases go
                    ' to the Catch. A mismatch only shows a message box and returns False, raising
                    ' neither the completion event nor the error event.
                    If str.Substring(0, 6) <> "NCDEX|" Then
                        MsgBox("Does not appear to be ncdex contract.txt file")
                        Return False
                    Else
                        Dim objData As New clsADO
                        Dim sSql As String
                        ' Expired rows are removed from the master table before the new file is
                        ' read, so they are gone even if the import later fails or finds no rows.
                        sSql = "DELETE FROM ScripMasterNCDEX WHERE dbo.ntod(expiry) < getdate() "
                        objData.ExecuteNonQuery(sSql, sConnectionString)
                        ' The staging table is emptied so that the bulk copy below adds only this
                        ' file's rows.
                        objData.ExecuteNonQuery("TRUNCATE TABLE ScripMastertempNCDEX", sConnectionString)
                        ' WHERE 1=0 returns no rows but gives the DataTable the staging table's
                        ' columns, so rows made by NewRow match what BulkCopy writes.
                        sSql = "SELECT * " & vbNewLine & " FROM ScripMastertempNCDEX WHERE 1=0"
                        Dim oDataTable As DataTable = objData.GetDataTable(sSql, sConnectionString)
                        oDataTable.TableName = "ScripMastertempNCDEX"
                        Dim oRow As DataRow
                        ' Reads the first data line; the header line is never staged.
                        str = sr.ReadLine()
                        ' Raised after the header check and the staging preparation, before any
                        ' data line is parsed.
                        RaiseEvent UpdatingMasterStarted(sr.BaseStream.Length)
                        ' Estimates the line count from the length of the first data line and
                        ' reports about 50 times. Example: a 5,000,000-byte file with
                        ' 200-character lines gives 5,000,000 \ 200 \ 50 + 1 = 501, so every 501st
                        ' line reports. The +1 keeps the Mod divisor at least 1. A file with only
                        ' a header, or an empty first data line, uses a divisor of 1 in place of
                        ' the line's length.
                        Dim nRatio As Integer = CInt(sr.BaseStream.Length \ Math.Max(Len(str), 1) \ 50 + 1)
                        ' str becomes Nothing only at the end of the file; an empty string is a
                        ' line to skip, not the end.
                        Do Until str Is Nothing
                            ' ctr counts every line read, including blank and skipped ones, so the
                            ' reporting rhythm follows lines rather than stored rows.
                            ctr += 1
                            If ctr Mod nRatio = 0 Then
                                RaiseEvent IncrementCounter(sr.BaseStream.Position)
                            End If
                            If str <> "" Then
                                ' Split keeps empty fields, so "a||b" yields three entries and
                                ' positions stay aligned. A line with fewer fields than an index
                                ' read below throws IndexOutOfRangeException and ends the whole
                                ' import in the Catch.
                                fields = Split(str, "|")
                                ' Lines with a blank Symbol are skipped.
                                If fields(cSYMBOL).Trim <> "" Then
                                    oRow = oDataTable.NewRow()
                                    ' Each value is stored as the raw text between separators;
                                    ' only the Symbol check above trims.
                                    oRow.Item("ScripCode") = fields(cSCRIPCODE)
                                    oRow.Item("AssetToken") = fields(cASSETTOKEN)
                                    oRow.Item("InstrumentName") = fields(cINSTRUMENTNAME)
                                    oRow.Item("Symbol") = fields(cSYMBOL)
                                    oRow.Item("Series") = fields(cSERIES)
                                    oRow.Item("Reserved0") = fields(cRESERVED0)
                                    oRow.Item("ExpiryDate") = fields(cEXPIRYDATE)
                                    oRow.Item("StrikePrice") = fields(cSTRIKEPRICE)
                                    oRow.Item("OptionType") = fields(cOPTIONTYPE)
                                    oRow.Item("Category") = fields(cCATEGORY)
                                    oRow.Item("CALevel") = fields(cCALEVEL)
                                    oRow.Item("PermittedToTrade") = fields(cPERMITTEDTOTRADE)
                                    oRow.Item("IssueRate") = fields(cISSUERATE)
                                    oRow.Item("Filler13") = fields(cFILLER13)
                                    oRow.Item("SecurityStatus1") = fields(cSECURITYSTATUS1)
                                    oRow.Item("Eligibility1") = fields(cELIGIBILITY1)
                                    oRow.Item("Reserved1") = fields(cRESERVED1)
                                    oRow.Item("SecurityStatus2") = fields(cSECURITYSTATUS2)
                                    oRow.Item("Eligibility2") = fields(cELIGIBILITY2)
                                    oRow.Item("Reserved2") = fields(cRESERVED2)
                                    oRow.Item("SecurityStatus3") = fields(cSECURITYSTATUS3)
                                    oRow.Item("Eligibility3") = fields(cELIGIBILITY3)
                                    oRow.Item("Reserved3") = fields(cRESERVED3)
                                    oRow.Item("SecurityStatus4") = fields(cSECURITYSTATUS4)
                                    oRow.Item("Eligibility4") = fields(cELIGIBILITY4)
                                    oRow.Item("Reserved4") = fields(cRESERVED4)
                                    oRow.Item("IssueStartDate") = fields(cISSUESTARTDATE)
                                    oRow.Item("InterestPaymentDate") = fields(cINTERESTPAYMENTDATE)
                                    oRow.Item("IssueMaturityDate") = fields(cISSUEMATURITYDATE)
                                    oRow.Item("MarginPercentage") = fields(cMARGINPERCENTAGE)
                                    oRow.Item("MinimumLotQuantity") = fields(cMINIMUMLOTQUANTITY)
                                    oRow.Item("BoardLotQuantity") = fields(cBOARDLOTQUANTITY)
                                    oRow.Item("TickSize") = fields(cTICKSIZE)
                                    oRow.Item("IssuedCapital") = fields(cISSUEDCAPITAL)
                                    oRow.Item("FreezeQuantity") = fields(cFREEZEQUANTITY)
                                    oRow.Item("WarningQuantity") = fields(cWARNINGQUANTITY)
                                    oRow.Item("ListingDate") = fields(cLISTINGDATE)
                                    oRow.Item("ExpulsionDate") = fields(cEXPULSIONDATE)
                                    oRow.Item("ReadmissionDate") = fields(cREADMISSIONDATE)
                                    oRow.Item("RecordDate") = fields(cRECORDDATE)
                                    oRow.Item("NoDeliveryStartDate") = fields(cNODELIVERYSTARTDATE)
                                    oRow.Item("NoDeliveryEndDate") = fields(cNODELIVERYENDDATE)
                                    oRow.Item("LowPriceRange") = fields(cLOWPRICERANGE)
                                    oRow.Item("HighPriceRange") = fields(cHIGHPRICERANGE)
                                    oRow.Item("ExDate") = fields(cEXDATE)
                                    oRow.Item("BookClosureStartDate") = fields(cBOOKCLOSURESTARTDATE)
                                    oRow.Item("BookClosureEndDate") = fields(cBOOKCLOSUREENDDATE)
                                    oRow.Item("LocalDBUpdateDateTime") = fields(cLOCALDBUPDATEDATETIME)
                                    oRow.Item("ExerciseStartDate") = fields(cEXERCISESTARTDATE)
                                    oRow.Item("ExerciseEndDate") = fields(cEXERCISEENDDATE)
                                    oRow.Item("TickerSelection") = fields(cTICKERSELECTION)
                                    oRow.Item("OldTokenNumber") = fields(cOLDTOKENNUMBER)
                                    oRow.Item("CreditRating") = fields(cCREDITRATING)
                                    oRow.Item("Name") = fields(cNAME)
                                    oRow.Item("EGMAGM") = fields(cEGMAGM)
                                    oRow.Item("InterestDividend") = fields(cINTERESTDIVIDEND)
                                    oRow.Item("RightsBonus") = fields(cRIGHTSBONUS)
                                    oRow.Item("MFAON") = fields(cMFAON)
                                    oRow.Item("Remarks") = fields(cREMARKS)
                                    oRow.Item("ExStyle") = fields(cEXSTYLE)
                                    oRow.Item("ExAllowed") = fields(cEXALLOWED)
                                    oRow.Item("ExRejectionAllowed") = fields(cEXREJECTIONALLOWED)
                                    oRow.Item("PlAllowed") = fields(cPLALLOWED)
                                    oRow.Item("CheckSum") = fields(cCHECKSUM)
                                    oRow.Item("IsCorporateAdjusted") = fields(cISCORPORATEADJUSTED)
                                    oRow.Item("SymbolForAsset") = fields(cSYMBOLFORASSET)
                                    oRow.Item("InstrumentOfAsset") = fields(cINSTRUMENTOFASSET)
                                    oRow.Item("PriceUnit") = fields(cPRICEUNIT)
                                    oRow.Item("QuantityUnit") = fields(cQUANTITYUNIT)
                                    oRow.Item("PriceNum") = fields(cPRICENUM)
                                    oRow.Item("PriceDen") = fields(cPRICEDEN)
                                    oRow.Item("DeliveryLotQuantity") = fields(cDELIVERYLOTQUANTITY)
                                    oRow.Item("DeliveryUnit") = fields(cDELIVERYUNIT)
                                    oRow.Item("BasePrice") = fields(cBASEPRICE)
                                    oRow.Item("DeleteFlag") = fields(cDELETEFLAG)
                                    ' Rows accumulate in memory until the loop ends; nothing
                                    ' reaches the database line by line.
                                    oDataTable.Rows.Add(oRow)
                                End If
                            End If
                            str = sr.ReadLine()
                        Loop
                        ' A final report after the loop sends the end-of-stream position, so
                        ' listeners see progress reach the length given at the start.
                        RaiseEvent IncrementCounter(sr.BaseStream.Position)
                        ' With no stored rows, nothing is copied and the procedure is not run, yet
                        ' the function still raises completion and returns True.
                        If oDataTable.Rows.Count > 0 Then
                            RaiseEvent EchoMsg("Updating Scripmaster to database")
                            ' The bulk copy finishes before the procedure is built and run, so the
                            ' procedure works on the full staged set.
                            objData.BulkCopy(oDataTable, "ScripMastertempNCDEX", sConnectionString, 300, 500)
                            ' BuildNewSQLCommand prepares the procedure on objData, and
                            ' ExecuteStoredProcedure then runs that prepared command with no
                            ' parameters, so both calls must stay in this order on the same
                            ' object.
                            objData.BuildNewSQLCommand("PROC_ScripMasterUploadNCDEX")
                            objData.ExecuteStoredProcedure(sConnectionString, Nothing)
                            ' Clears the in-memory rows once they have been written.
                            oDataTable.Clear()
                            RaiseEvent EchoMsg("Updated to database")
                        End If
                        sr.Close()
                    End If
                End Using
                ' Reached on both the stored-rows path and the no-rows path, but not on a header
                ' mismatch, which has already returned.
                RaiseEvent UpdatingMasterComplete()
                ReadNCDEXMaster = True
            Else
                ' The function returns False on this path, since its return value is never set
                ' here.
                RaiseEvent ErrorUpdatingMaster("NSE Derivatives Master file not found")
            End If
        Catch ex As Exception
            ErrorLog(ex)
            RaiseEvent ErrorUpdatingMaster("")
        End Try
    End Function


End Class
