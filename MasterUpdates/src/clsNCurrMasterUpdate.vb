' Parses a '|'-delimited contract file whose first line starts with "NEATCD|" and builds one
' in-memory row per data line with a non-blank symbol. After the whole file is read, the rows are
' bulk-copied into the emptied scripmastertemp table and Proc_scripMasterUploadNSECurr is run.
' Before parsing, it also deletes the scripmaster rows of exchtype 'U' whose expiry, as converted
' by dbo.ntod, is earlier than the current date. Progress and outcome go out only through the
' events, with byte counts of the stream for progress. The field constants give zero-based columns
' in a split line, and only some of them are read.
Imports System.IO
Imports ClassLibrary


Public Class clsNCurrMasterUpdate
    ''' <summary>
    ''' iApproxRecs carries the stream length in bytes and IncrementCounter's nVal carries the
    ''' current stream position in bytes; neither is a record count.
    ''' </summary>
    Public Event UpdatingMasterStarted(iApproxRecs As Long)
    Public Event IncrementCounter(nVal As Long)
    Public Event UpdatingMasterComplete()
    Public Event ErrorUpdatingMaster(sMsg As String)
    Public Event EchoMsg(sMsg As String)

    ''' <summary>
    ''' Zero-based field positions in each '|'-separated line.
    ''' </summary>
    Private Const cTOKEN As Short = 0
    Private Const cASSETTOKEN As Short = 1
    Private Const cINSTRNAME As Short = 2
    Private Const cSYMBOL As Short = 3
    Private Const cSERIES As Short = 4
    Private Const cFILLER1 As Short = 5
    Private Const cEXPIRYDATE As Short = 6
    Private Const cSTRIKEPRICE As Short = 7
    Private Const cOPTIONTYPE As Short = 8
    Private Const Precision As Short = 9
    Private Const cCALEVEL As Short = 10
    Private Const cFILLER5 As Short = 11
    Private Const cPERMITTEDTOTRADE As Short = 12
    Private Const cISSUERATE As Short = 13
    Private Const cSECURITYSTATUS As Short = 14
    Private Const cELIGIBILITY As Short = 15
    Private Const cFILLER12 As Short = 16
    Private Const Csecuritystatus1 As Short = 17
    Private Const cELIGIBILITY1 As Short = 18
    Private Const cFILLER121 As Short = 19
    Private Const cSECURITYSTATUS2 As Short = 20
    Private Const cELIGIBILITY2 As Short = 21
    Private Const cFILLER122 As Short = 22
    Private Const cSECURITYSTATUS3 As Short = 23
    Private Const cELIGIBILITY3 As Short = 24
    Private Const cFILLER123 As Short = 25
    Private Const cISSUESTARTDATE As Short = 26
    Private Const cINTERESTPAYMENTDATE As Short = 27
    Private Const cISSUEMATURITYDATE As Short = 28
    Private Const cMARGINPERCENTAGE As Short = 29
    Private Const cMINIMUMLOTQUANTITY As Short = 30
    Private Const cBOARDLOTQUANTITY As Short = 31
    Private Const cTICKSIZE As Short = 32
    Private Const cISSUEDCAPITAL As Short = 33
    Private Const cFREEZEQUANTITY As Short = 34
    Private Const cWARNINGQUANTITY As Short = 35
    Private Const cLISTINGDATE As Short = 36
    Private Const cEXPULSIONDATE As Short = 37
    Private Const cREADMISSIONDATE As Short = 38
    Private Const cRECORDDATE As Short = 39
    Private Const cNODELIVERYSTARTDATE As Short = 40
    Private Const cNODELIVERYENDDATE As Short = 41
    Private Const cLOWPRICERANGE As Short = 42
    Private Const cHIGHPRICERANGE As Short = 43
    Private Const cEXDATE As Short = 44
    Private Const cBOOKCLOSURESTARTDATE As Short = 45
    Private Const cBOOKCLOSUREENDDATE As Short = 46
    Private Const cLOCALDBUPDATEDATETIME As Short = 47
    Private Const cEXERCISESTARTDATE As Short = 48
    Private Const cEXERCISEENDDATE As Short = 49
    Private Const cTICKERSELECTION As Short = 50
    Private Const cIMULTIPLIER As Short = 51
    Private Const cCREDITRATING As Short = 52
    Private Const cNAME As Short = 53
    Private Const cEGMAGM As Short = 54
    Private Const cINTERESTDIVIDEND As Short = 55
    Private Const cRIGHTSBONUS As Short = 56
    Private Const cMFAON As Short = 57
    Private Const cREMARKS As Short = 58
    Private Const cEXSTYLE As Short = 59
    Private Const cEXALLOWED As Short = 60
    Private Const cEXREJECTIONALLOWED As Short = 61
    Private Const cPLALLOWED As Short = 62
    Private Const cCHECKSUM As Short = 63
    Private Const cISCORPORATEADJUSTED As Short = 64
    Private Const cSYMBOLFORASSET As Short = 65
    Private Const cINSTRUMENTOFASSET As Short = 66
    Private Const cBASEPRICE As Short = 67
    Private Const cDELETEFLAG As Short = 68
    Private Const cParticipantId As Short = 68
    Private Const cParticipantName As Short = 68
    Private Const cParticipantStatus As Short = 68
    Private Const cPDeleteFlag As Short = 68
    Private Const cLastUpdateTime As Short = 68



    ''' <summary>
    ''' Returns True after reading a file with a valid header, and False when the header check
    ''' fails. A missing file or a caught exception returns the Boolean default False because no
    ''' Return is reached.
    ''' </summary>
    Public Function ReadNCUCMaster(ByVal sFilePath As String, ByVal sConnectionString As String) As Boolean
        Try
            Dim asLineParts() As String
            Dim lReadCount As Long = 0
            Dim tmpStr As String
            If File.Exists(sFilePath) Then
                Using Reader As System.IO.StreamReader = File.OpenText(sFilePath)
                    tmpStr = Reader.ReadLine()
                    ' A first line shorter than seven characters, or an empty file, throws here
                    ' and is handled by the Catch instead of the message box. The message-box path
                    ' raises no event.
                    If (tmpStr.Substring(0, 7) <> "NEATCD|") Then
                        MsgBox("Does not appear to be Currency contract.txt file")
                        Return False
                    Else

                        Dim objADO As New clsADO
                        Dim strsql As String

                        ' Staging is emptied before parsing, so a failure in the loop leaves it
                        ' empty.
                        strsql = "TRUNCATE TABLE scripmastertemp"
                        objADO.ExecuteNonQuery(strsql, sConnectionString)

                        ' This delete takes effect before the file is parsed, so expired currency
                        ' rows are removed even when the rest of the load fails.
                        strsql = "DELETE FROM scripmaster WHERE dbo.ntod(expiry) < getdate() and exchtype='U'"
                        objADO.ExecuteNonQuery(strsql, sConnectionString)

                        ' WHERE 1=0 fetches only the column schema, giving an empty table whose
                        ' columns match the bulk copy target.
                        strsql = "SELECT * FROM scripmastertemp WHERE 1=0"
                        Dim MatchTokenTbl As DataTable = objADO.GetDataTable(strsql, sConnectionString)
                        MatchTokenTbl.TableName = "ScripMasterCurr"
                        ' Skips the header; this first data line is the sample length for the
                        ' progress estimate.
                        tmpStr = Reader.ReadLine()
                        RaiseEvent UpdatingMasterStarted(Reader.BaseStream.Length)
                        ' Aims at about 50 progress events: a 600,000-byte file with a
                        ' 300-character first data line gives 600,000 \ 300 \ 50 + 1 = 41, so
                        ' every 41st line reports. Math.Max guards against an empty or missing
                        ' first data line.
                        Dim nUpdateFreq As Integer = (Reader.BaseStream.Length \ Math.Max(Len(tmpStr), 1) \ 50) + 1
                        Do While Not tmpStr Is Nothing
                            lReadCount = lReadCount + 1
                            If lReadCount Mod nUpdateFreq = 0 Then RaiseEvent IncrementCounter(Reader.BaseStream.Position)
                            If tmpStr <> "" Then
                                asLineParts = Split(tmpStr, "|")
                                ' Lines with a blank symbol add no row but still count toward
                                ' progress.
                                If asLineParts(cSYMBOL).Trim <> "" Then
                                    ' Rows.Add() places an empty row in the table at once and its
                                    ' columns are filled afterwards. An exception while converting
                                    ' a field leaves a partly filled row, but the Catch then skips
                                    ' the bulk copy, so that row is never written.
                                    Dim objRow As DataRow = MatchTokenTbl.Rows.Add()
                                    objRow("exch") = "N"
                                    objRow("exchtype") = "U"
                                    ' Tokens are shifted by 10,000,000, so token 1234 is stored as
                                    ' scripcode 10001234; CDbl throws on a non-numeric token.
                                    objRow("scripcode") = CDbl(asLineParts(cTOKEN)) + 10000000
                                    objRow("name") = asLineParts(cSYMBOL)
                                    objRow("series") = asLineParts(cSERIES)
                                    objRow("expiry") = asLineParts(cEXPIRYDATE)
                                    objRow("cptype") = asLineParts(cOPTIONTYPE)
                                    ' Option type "XX" stores a strike of 0; otherwise the raw
                                    ' strike is divided by 10,000,000, so 725000000 becomes 72.5.
                                    If asLineParts(cOPTIONTYPE).Trim = "XX" Then
                                        objRow("strikerate") = 0
                                    Else
                                        objRow("strikerate") = Conv2Dbl(asLineParts(cSTRIKEPRICE)) / 10000000
                                    End If
                                    If asLineParts(cPERMITTEDTOTRADE) = "1" Then
                                        objRow("AllowedToTrade") = "Y"
                                    Else
                                        objRow("AllowedToTrade") = "N"
                                    End If
                                    objRow("mktlot") = asLineParts(cBOARDLOTQUANTITY)
                                    ' The value is Y only when the eligibility field is exactly
                                    ' "1", and the same value fills allowedtotrade and
                                    ' allowedinmaster.
                                    Dim temp = IIf(asLineParts(cELIGIBILITY) = "1", "Y", "N").ToString
                                    objRow("allowedtotrade") = temp
                                    objRow("allowedinmaster") = temp
                                    objRow("InstrumentName") = asLineParts(cINSTRNAME)

                                    ' Tick size is scaled down by 100,000, so "2500" becomes
                                    ' 0.025; CSng throws on a non-numeric value and aborts the
                                    ' run.
                                    objRow("ticksize") = CSng(asLineParts(cTICKSIZE)) / 100000
                                    objRow("Multiplier") = CSng(asLineParts(cIMULTIPLIER))

                                    MatchTokenTbl.AcceptChanges()
                                Else
                                End If

                            Else

                            End If
                            tmpStr = Reader.ReadLine()
                        Loop
                        ' Reports the end position so a progress display can reach the end of the
                        ' file.
                        RaiseEvent IncrementCounter(Reader.BaseStream.Position)
                        ' With no usable rows, neither the bulk copy nor the stored procedure
                        ' runs, and scripmastertemp stays empty.
                        If MatchTokenTbl.Rows.Count > 0 Then
                            RaiseEvent EchoMsg("Updating Scripmaster to database")
                            objADO.BulkCopy(MatchTokenTbl, "scripmastertemp", sConnectionString, 300, 500)
                            ' The procedure runs only after BulkCopy returns, so it sees the rows
                            ' just written to scripmastertemp.
                            objADO.BuildNewSQLCommand("Proc_scripMasterUploadNSECurr")
                            objADO.ExecuteStoredProcedure(sConnectionString, Nothing)
                            MatchTokenTbl.Clear()
                            RaiseEvent EchoMsg("Updated to database")
                        End If
                        Reader.Close()
                    End If
                End Using
                RaiseEvent UpdatingMasterComplete()
                Return True
            Else
                ' No Return follows, so False is returned.
                RaiseEvent ErrorUpdatingMaster("Currency Master File not found")
            End If
        Catch ex As Exception
            ' Parsing and database exceptions are logged and reported with an empty message. If
            ' the expired-row delete already ran, it is not undone.
            ErrorLog(ex)
            RaiseEvent ErrorUpdatingMaster("")
        End Try
    End Function

    Public Function ReadNCUPMaster(ByVal sFilePath As String, ByVal sConnectionString As String) As Boolean
        Try
            RaiseEvent UpdatingMasterComplete()

        Catch ex As Exception
            ErrorLog(ex)
            RaiseEvent ErrorUpdatingMaster("")
        End Try
    End Function

End Class
