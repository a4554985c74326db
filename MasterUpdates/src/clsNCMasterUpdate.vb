' Parses a '|'-delimited master file whose first line starts with "NEATCM|". Each data line with a
' non-blank symbol becomes one row of an in-memory table shaped like scripmastertempnc. After the
' whole file is read, the rows are bulk-copied into that emptied staging table and
' Proc_scripMasterUploadNC is run. Progress and outcome go out only through the events, with
' progress given as byte counts of the stream. The field constants give the zero-based column of
' each value in a split line, and only some of them are read.
Imports System.IO
Imports ClassLibrary
Public Class clsNCMasterUpdate
    ''' <summary>
    ''' iApproxRecs receives the stream length in bytes, and IncrementCounter's nVal receives the
    ''' stream position in bytes, so a listener can show progress as a fraction of the file.
    ''' </summary>
    Public Event UpdatingMasterStarted(iApproxRecs As Long)
    Public Event IncrementCounter(nVal As Long)
    Public Event UpdatingMasterComplete()
    Public Event ErrorUpdatingMaster(sMsg As String)
    Public Event EchoMsg(sMsg As String)

    ''' <summary>
    ''' Zero-based field positions in each '|'-separated line.
    ''' </summary>
    Private Const cTOKEN_NC As Short = 0
    Private Const cSYMBOL_NC As Short = 1
    Private Const cSERIES_NC As Short = 2


    Private Const cINSTTYPE_NC As Short = 3

    Private Const cISSUEDCAPITAL_NC As Short = 4

    Private Const cPERMITTEDTOTRADE_NC As Short = 5
    Private Const cCREDITRATING_NC As Short = 6

    Private Const cTRADINGSTATUSNORMKT_NC As Short = 7
    Private Const cELIGIBILITYNORMKT_NC As Short = 8
    Private Const cTRADINGSTATUSODDLOT_NC As Short = 9
    Private Const cELIGIBILITYODDLOT_NC As Short = 10
    Private Const cTRADINGSTATUSSPOTMKT_NC As Short = 11
    Private Const cELIGIBILITYSPOTMKT_NC As Short = 12
    Private Const cTRADINGSTATUSAUCMKT_NC As Short = 13
    Private Const cELIGIBILITYAUCMKT_NC As Short = 14
    Private Const cTRADINGSTATUSSOMMKT_NC As Short = 15
    Private Const cELIGIBILITYSOMMKT_NC As Short = 16
    Private Const cTRADINGSTATUSPDMKT_NC As Short = 17
    Private Const cELIGIBILITYPDMKT_NC As Short = 18

    Private Const cBOARDLOTQTY_NC As Short = 19
    Private Const cMINSPREAD_NC As Short = 20
    Private Const cNAME_NC As Short = 21


    Private Const cRATE_NC As Short = 22

    Private Const cSTARTDATE_NC As Short = 23
    Private Const cIPD_NC As Short = 24
    Private Const cMATURITYDATE_NC As Short = 25
    Private Const cVOLUMEFREEZEPERCENT_NC As Short = 26
    Private Const cDATETIMEOPENED_NC As Short = 27

    Private Const cDATETIMEEXPLUSION_NC As Short = 28
    Private Const cDATETIMEREADMISSION_NC As Short = 29

    Private Const cDATETIMEEXDATE_NC As Short = 30
    Private Const cDATETIMERECORDDATE_NC As Short = 31
    Private Const cNODELVSTARTDT_NC As Short = 32
    Private Const cNODELVENDDT_NC As Short = 33
    Private Const cPARTICIPATEINMKTINDEX_NC As Short = 34
    Private Const cSTELIGIBLEAON_NC As Short = 35
    Private Const cMINFILL_NC As Short = 36
    Private Const cWARNINGPERCOFOUTSTNVOL_NC As Short = 37
    Private Const cBOOKCLOSUREDATESTART_NC As Short = 38
    Private Const cBOOKCLOSUREDATEEND_NC As Short = 39
    Private Const cPURPOSE1_NC As Short = 40
    Private Const cPURPOSE2_NC As Short = 41
    Private Const cPURPOSE3_NC As Short = 42
    Private Const cPURPOSE4_NC As Short = 43
    Private Const cPURPOSE5_NC As Short = 44
    Private Const cPURPOSE6_NC As Short = 45
    Private Const cPURPOSE6_SPREAD As Short = 46
    Private Const cPURPOSE6_MINQTY As Short = 47
    Private Const cPURPOSE6_SSEC As Short = 48

    Private Const cREMARKS_NC As Short = 49

    Private Const cLASTUPDTDATETIME_NC As Short = 50
    Private Const cDELETEFLAG_NC As Short = 51

    Private Const cFACEVALUE_NC As Short = 52
    Private Const cISIN_NC As Short = 53

    ''' <summary>
    ''' Returns True once the file is read past a valid header and False when the header check
    ''' fails. A missing file or a caught exception reaches End Function with no Return, so the
    ''' Boolean default False comes back.
    ''' </summary>
    Public Function ReadCMMaster(ByVal sFilePath As String, ByVal sConnectionString As String) As Boolean
        Try
            Dim asLineParts() As String
            Dim lReadCount As Long = 0
            Dim tmpStr As String
            If File.Exists(sFilePath) Then
                Using Reader As System.IO.StreamReader = File.OpenText(sFilePath)
                    tmpStr = Reader.ReadLine()
                    ' A first line shorter than seven characters, or an empty file that yields
                    ' Nothing, throws here and ends in the Catch instead of the message box; the
                    ' message-box path raises no event and leaves the staging table untouched.
                    If (tmpStr.Substring(0, 7) <> "NEATCM|") Then
                        MsgBox("Does not appear to be security.txt file")
                        Return False
                    Else

                        Dim objADO As New clsADO
                        Dim strsql As String

                        ' The staging table is emptied before any line is parsed, so a failure
                        ' later in the loop leaves it empty rather than holding the previous load.
                        objADO.ExecuteNonQuery("DELETE FROM scripmastertempnc", sConnectionString)
                        ' WHERE 1=0 returns no rows, only the staging table's columns, so rows
                        ' built from this schema line up with the bulk copy target.
                        strsql = "SELECT * FROM scripmastertempnc WITH(NOLOCK) WHERE 1=0"
                        Dim MatchTokenTbl As DataTable = objADO.GetDataTable(strsql, sConnectionString)
                        MatchTokenTbl.TableName = "ScripMasterCM"
                        ' Skips the header; this first data line also serves as the sample length
                        ' for estimating how many lines the file holds.
                        tmpStr = Reader.ReadLine()
                        RaiseEvent UpdatingMasterStarted(Reader.BaseStream.Length)
                        ' Aims at about 500 progress events: a 1,000,000-byte file whose first
                        ' data line has 200 characters gives 1,000,000 \ 200 \ 500 + 1 = 11, so
                        ' every 11th line reports. Math.Max keeps an empty or missing first data
                        ' line from dividing by zero.
                        Dim nUpdateFreq As Integer = (Reader.BaseStream.Length \ Math.Max(Len(tmpStr), 1) \ 500) + 1
                        Do While Not tmpStr Is Nothing
                            lReadCount = lReadCount + 1
                            ' BaseStream.Position counts bytes the StreamReader has already
                            ' buffered, so it can run ahead of the line being parsed.
                            If lReadCount Mod nUpdateFreq = 0 Then RaiseEvent IncrementCounter(Reader.BaseStream.Position)
                            If tmpStr <> "" Then
                                asLineParts = Split(tmpStr, "|")
                                Dim temp As String
                                Dim l As Integer

                                ' A security is eligible when the field at cELIGIBILITYNORMKT or
                                ' at cELIGIBILITYPDMKT is exactly "1". That single Y/N value fills
                                ' both allowedtotrade and allowedinmaster.
                                If asLineParts(cELIGIBILITYNORMKT_NC) = "1" OrElse asLineParts(cELIGIBILITYPDMKT_NC) = "1" Then
                                    l = 1
                                Else
                                    l = 0
                                End If
                                temp = IIf(l = 1, "Y", "N").ToString
                                ' Lines with a blank symbol add no row but still count toward
                                ' progress.
                                If asLineParts(cSYMBOL_NC).Trim <> "" Then
                                    Dim objRow As DataRow = MatchTokenTbl.NewRow()
                                    objRow("exch") = "N"
                                    objRow("exchtype") = "C"

                                    objRow("scripcode") = asLineParts(cTOKEN_NC)
                                    objRow("name") = asLineParts(cSYMBOL_NC)
                                    objRow("series") = asLineParts(cSERIES_NC)
                                    objRow("allowedtotrade") = temp
                                    objRow("allowedinmaster") = temp
                                    objRow("mktlot") = asLineParts(cBOARDLOTQTY_NC)
                                    ' Index 53 is the highest field read, so a line with fewer
                                    ' than 54 fields throws by this point. The Catch then abandons
                                    ' the whole file after the staging table has already been
                                    ' emptied.
                                    objRow("ISIN") = asLineParts(cISIN_NC)

                                    ' The credit-rating field is split on '-': "10-20" gives
                                    ' LowerCIR 10 and UpperCIR 20, "15" gives 15 and 0, and a
                                    ' blank field gives 0 and 0.
                                    Dim arr = asLineParts(cCREDITRATING_NC).Split("-"c)
                                    If arr(0).Trim() = "" Then
                                        objRow("LowerCIR") = 0
                                    Else
                                        objRow("LowerCIR") = arr(0)
                                    End If
                                    If arr.Length < 2 OrElse arr(1).Trim() = "" Then
                                        objRow("UpperCIR") = 0
                                    Else
                                        objRow("UpperCIR") = arr(1)
                                    End If


                                    ' The spread is scaled down by 100, so "5" becomes 0.05; a
                                    ' non-numeric value makes CSng throw and aborts the run.
                                    objRow("ticksize") = CSng(asLineParts(cMINSPREAD_NC)) / 100
                                    objRow("BrokerCirFilt") = asLineParts(cRATE_NC)

                                    MatchTokenTbl.Rows.Add(objRow)
                                End If

                            End If
                            tmpStr = Reader.ReadLine()
                        Loop
                        RaiseEvent IncrementCounter(Reader.BaseStream.Position)
                        ' With no usable rows, neither the bulk copy nor the stored procedure
                        ' runs.
                        If MatchTokenTbl.Rows.Count > 0 Then
                            RaiseEvent EchoMsg("Updating Scripmaster to database")
                            objADO.BulkCopy(MatchTokenTbl, "scripmastertempnc", sConnectionString, 300, 500)
                            RaiseEvent EchoMsg("Executing SP ")
                            ' The procedure runs only after BulkCopy returns, so it works on the
                            ' rows just written to scripmastertempnc.
                            objADO.BuildNewSQLCommand("Proc_scripMasterUploadNC")
                            objADO.ExecuteStoredProcedure(sConnectionString, Nothing)
                            MatchTokenTbl.Clear()
                            RaiseEvent EchoMsg("Updated to database")

                        End If
                        Reader.Close()
                    End If
                End Using
                ' True means the file was read, not that rows were loaded.
                RaiseEvent UpdatingMasterComplete()
                Return True
            Else
                ' No Return follows, so the function ends returning False.
                RaiseEvent ErrorUpdatingMaster("NSE Cash Master file not found")
            End If

        Catch ex As Exception
            ' Any parsing or database exception is logged and reported with an empty message.
            ErrorLog(ex)
            RaiseEvent ErrorUpdatingMaster("")
        End Try
    End Function

End Class
