' Loads a comma-separated ICEX contract master text file into a DataTable built from the
' ICEXScripmaster query, bulk-copies those rows to the database and then runs the
' proc_scripmasterICEXupload stored procedure. Each data line is split on commas, and the
' column-index constants map every field position to a named DataRow column. Callers follow
' progress through events: UpdatingMasterStarted before parsing, IncrementCounter while reading,
' EchoMsg around the database steps, and UpdatingMasterComplete at the end. ErrorUpdatingMaster is
' raised when the file is missing or any exception escapes. The steps run in a fixed order: header
' check, schema fetch, parse, bulk copy, stored procedure.
Option Strict Off
Imports Microsoft.VisualBasic
Imports System.Data.OleDb
Imports ClassLibrary
Imports System.Data
Imports System.IO
Public Class clsIMMasterUpdate
#Region "Public Control"
    ''' <summary>
    ''' Raised twice per successful run. The first value is file bytes divided by header length, an
    ''' approximate line count. The second value is the total byte length, which matches the byte
    ''' positions later sent through IncrementCounter.
    ''' </summary>
    Public Event UpdatingMasterStarted(ByVal iApproxRecs As Long)
    ''' <summary>
    ''' Carries the underlying stream's byte position, not a line count. StreamReader reads ahead in
    ''' buffered blocks, so this value advances in jumps rather than line by line.
    ''' </summary>
    Public Event IncrementCounter(ByVal nVal As Long)
    Public Event UpdatingMasterComplete()
    Public Event ErrorUpdatingMaster(ByVal sMsg As String)
    Public Event EchoMsg(ByVal sMsg As String)

#End Region
#Region " Scripmaster upload for ICEX "
    ''' <summary>
    ''' Zero-based indexes into the array produced by splitting a line. The indexes run from 0 to
    ''' 50, so a data line with a non-blank expiry needs at least 51 comma-separated fields for
    ''' every column assignment below.
    ''' </summary>
    Private Const cINSTRTYPE_IM As Short = 0
    Private Const cUNIQUEID_IM As Short = 1
    Private Const cCONTRACTCODE_IM As Short = 2
    Private Const cCOMMASSET_IM As Short = 3
    Private Const cCOMMGROUP_IM As Short = 4
    Private Const cEXPIRY_IM As Short = 5
    Private Const cBASEPRICE_IM As Short = 6
    Private Const cCONTDESC_IM As Short = 7
    Private Const cQUOTATIONUNIT_IM As Short = 8
    Private Const cTRADINGLOT_IM As Short = 9
    Private Const cTRADINGUNIT_IM As Short = 10
    Private Const cAUCTIONSERIES_IM As Short = 11
    Private Const cPRICETICK_IM As Short = 12
    Private Const cNEARMONCONT_IM As Short = 13
    Private Const cFARMONCONT_IM As Short = 14
    Private Const cCONTSTDT_IM As Short = 15
    Private Const cCONTEDDT_IM As Short = 16
    Private Const cTENDERSTDT_IM As Short = 17
    Private Const cTENDEREDDT_IM As Short = 18
    Private Const cDELVSTDT_IM As Short = 19
    Private Const cDELVENDT_IM As Short = 20
    Private Const cINITMGNTYPE_IM As Short = 21
    Private Const cINITMGN_IM As Short = 22
    Private Const cINITMGNPERC_IM As Short = 23
    Private Const cCSBENEFIT_IM As Short = 24
    Private Const cCSBENEFITPERC_IM As Short = 25
    Private Const cDELVMGN_IM As Short = 26
    Private Const cDELVMGNPERC_IM As Short = 27
    Private Const cREGMGNMETHOD_IM As Short = 28
    Private Const cREGMGNENABLED_IM As Short = 29
    Private Const cREGMGN_IM As Short = 30
    Private Const cREGMGNPERC_IM As Short = 31
    Private Const cADDMGNMETHOD_IM As Short = 32
    Private Const cADDMGNENABLED_IM As Short = 33
    Private Const cADDMGN_IM As Short = 34
    Private Const cADDMGNPERC_IM As Short = 35
    Private Const cLONGMGNMETHOD_IM As Short = 36
    Private Const cLONGMGNENABLED_IM As Short = 37
    Private Const cLONGMGN_IM As Short = 38
    Private Const cLONGMGNPERC_IM As Short = 39
    Private Const cSHORTMGNMETHOD_IM As Short = 40
    Private Const cSHORTMGNENABLED_IM As Short = 41
    Private Const cSHORTMGN_IM As Short = 42
    Private Const cSHORTMGNPERC_IM As Short = 43
    Private Const cLIMITFORALLCLIENT_IM As Short = 44
    Private Const cLIMITFORONLYALLCLIENT_IM As Short = 45
    Private Const cLIMITFORONLYALLOWN_IM As Short = 46
    Private Const cLIMITPERCLIENT_IM As Short = 47
    Private Const cLIMITPEROWN_IM As Short = 48
    Private Const cSTATUS_IM As Short = 49
    Private Const cMULTIPLIER_IM As Short = 50

    ''' <summary>
    ''' Returns True once a file with a valid header has been fully parsed and loaded. It returns
    ''' False when the file is missing, when the header check fails, or when an exception is caught.
    ''' </summary>
    Public Function ReadICEXMaster(ByVal sFilePath As String, ByVal sConnectionString As String) As Boolean
        Try
            Dim sScripFileLine As String
            Dim nTotalRecs As Long = 0
            Dim fsScripFile As StreamReader
            Dim vTemp As Object
            ' A missing file raises only ErrorUpdatingMaster; neither the start event nor the
            ' completion event fires.
            If File.Exists(sFilePath) Then
                fsScripFile = File.OpenText(sFilePath)
                Try
                    sScripFileLine = fsScripFile.ReadLine
                    ' Uses integer division on the header line's length, for example 10000 bytes \
                    ' 100 characters = 100 estimated lines.
                    RaiseEvent UpdatingMasterStarted(fsScripFile.BaseStream.Length \ sScripFileLine.Length)
                    ' The first 15 characters of the header must read exactly "Instrument Type";
                    ' otherwise nothing is loaded and the function keeps its default False.
                    If sScripFileLine.Substring(0, 15) <> "Instrument Type" Then
                        MsgBox("Does not appear to be ICEX contract master file")
                    Else

                        Dim DTICEXScripmaster As DataTable
                        Dim nTobeReadIncr As Integer
                        Dim oDRDest As DataRow
                        Dim sSQL As String

                        Dim mobjADO As New ClassLibrary.clsADO

                        sSQL = "select * from ICEXScripmaster"

                        ' Selecting from the table gives the DataTable the column names used in
                        ' the row assignments below, so each name must exist in ICEXScripmaster.
                        DTICEXScripmaster = mobjADO.GetDataTable(sSQL, sConnectionString)
                        DTICEXScripmaster.TableName = "ScripMasterICEX"

                        ' The second ReadLine skips past the header, so the loop starts at the
                        ' first data line.
                        sScripFileLine = fsScripFile.ReadLine
                        RaiseEvent UpdatingMasterStarted(fsScripFile.BaseStream.Length)
                        ' Sets how many lines pass between progress events, aiming at about 50
                        ' updates. For example, 50000 bytes with a 500-character line gives 50000
                        ' \ 500 = 100, then 100 \ 50 = 2, plus 1 = every 3rd line. Math.Max keeps
                        ' the divisor at least 1 when the first data line is empty.
                        nTobeReadIncr = CInt(fsScripFile.BaseStream.Length \ Math.Max(Len(sScripFileLine), 1) \ 50 + 1)
                        Do While sScripFileLine IsNot Nothing
                            ' Counts every line read, including blank lines and skipped lines, so
                            ' progress pacing follows lines rather than rows added.
                            nTotalRecs += 1
                            If nTotalRecs Mod nTobeReadIncr = 0 Then
                                RaiseEvent IncrementCounter(fsScripFile.BaseStream.Position)
                            End If

                            If sScripFileLine <> "" Then ' the last record is empty will be read as ""
                                ' A plain Split has no quote handling, so a comma inside a field
                                ' value shifts every later field to the wrong column.
                                Dim sScripFileFields() As String = Split(sScripFileLine, ",")
                                ' Lines whose expiry field is blank or whitespace add no row at
                                ' all.
                                If sScripFileFields(cEXPIRY_IM).Trim.Length > 0 Then
                                    oDRDest = DTICEXScripmaster.Rows.Add
                                    oDRDest("Instrument_Type") = sScripFileFields(cINSTRTYPE_IM)
                                    oDRDest("Unique_Identifier") = sScripFileFields(cUNIQUEID_IM)
                                    oDRDest("Contract_Code") = sScripFileFields(cCONTRACTCODE_IM)
                                    oDRDest("Commodity_Asset") = sScripFileFields(cCOMMASSET_IM)
                                    oDRDest("Commodity_Group") = sScripFileFields(cCOMMGROUP_IM)

                                    ' Adds one leading zero to expiry values shorter than 8
                                    ' characters, for example "1052024" becomes "01052024". Only a
                                    ' single zero is added, so a 6-character value becomes 7
                                    ' characters.
                                    If Len(sScripFileFields(cEXPIRY_IM)) < 8 Then
                                        oDRDest("Expiry_Date") = "0" & sScripFileFields(cEXPIRY_IM)
                                    Else
                                        oDRDest("Expiry_Date") = sScripFileFields(cEXPIRY_IM)
                                    End If

                                    oDRDest("Base_Price") = sScripFileFields(cBASEPRICE_IM)
                                    oDRDest("Contract_Description") = sScripFileFields(cCONTDESC_IM)
                                    oDRDest("Quotation_Unit") = sScripFileFields(cQUOTATIONUNIT_IM)
                                    oDRDest("Trading_Lot") = sScripFileFields(cTRADINGLOT_IM)
                                    oDRDest("Trading_Unit") = sScripFileFields(cTRADINGUNIT_IM)
                                    oDRDest("Auction_Series") = sScripFileFields(cAUCTIONSERIES_IM)
                                    oDRDest("Price_Tick") = sScripFileFields(cPRICETICK_IM)
                                    oDRDest("Near_Month_Contract") = sScripFileFields(cNEARMONCONT_IM)
                                    oDRDest("Far_Month_Contract") = sScripFileFields(cFARMONCONT_IM)
                                    oDRDest("Contract_Start_Date") = sScripFileFields(cCONTSTDT_IM)
                                    oDRDest("Contract_End_Date") = sScripFileFields(cCONTEDDT_IM)
                                    oDRDest("Tender_Start_Date") = sScripFileFields(cTENDERSTDT_IM)
                                    oDRDest("Tender_End_Date") = sScripFileFields(cTENDEREDDT_IM)
                                    oDRDest("Delivery_Start_Date") = sScripFileFields(cDELVSTDT_IM)
                                    oDRDest("Delivery_End_Date") = sScripFileFields(cDELVENDT_IM)
                                    oDRDest("Initial_Margin_Type") = sScripFileFields(cINITMGNTYPE_IM)
                                    oDRDest("Initial_Margin") = sScripFileFields(cINITMGN_IM)
                                    oDRDest("Initial_Margin_PER") = sScripFileFields(cINITMGNPERC_IM)
                                    oDRDest("CS_Benefit") = sScripFileFields(cCSBENEFIT_IM)
                                    oDRDest("CS_Benefit_PER") = sScripFileFields(cCSBENEFITPERC_IM)
                                    oDRDest("Delivery_Margin") = sScripFileFields(cDELVMGN_IM)
                                    oDRDest("Delivery_Margin_PER") = sScripFileFields(cDELVMGNPERC_IM)
                                    oDRDest("Regulatory_Margin_Method") = sScripFileFields(cREGMGNMETHOD_IM)
                                    oDRDest("Regulatory_Margin_Enabled") = sScripFileFields(cREGMGNENABLED_IM)
                                    oDRDest("Regulatory_Margin") = sScripFileFields(cREGMGN_IM)
                                    oDRDest("Regulatory_Margin_PER") = sScripFileFields(cREGMGNPERC_IM)
                                    oDRDest("Add_Margin_Method") = sScripFileFields(cADDMGNMETHOD_IM)
                                    oDRDest("Additional_Margin_Enabled") = sScripFileFields(cADDMGNENABLED_IM)
                                    oDRDest("Additional_Margin") = sScripFileFields(cADDMGN_IM)
                                    oDRDest("Additional_Margin_PER") = sScripFileFields(cADDMGNPERC_IM)
                                    oDRDest("Long_Margin_Method") = sScripFileFields(cLONGMGNMETHOD_IM)
                                    oDRDest("Long_Margin_Enabled") = sScripFileFields(cLONGMGNENABLED_IM)
                                    oDRDest("Long_Margin") = sScripFileFields(cLONGMGN_IM)
                                    oDRDest("Long_Margin_PER") = sScripFileFields(cLONGMGNPERC_IM)
                                    oDRDest("Short_Margin_Method") = sScripFileFields(cSHORTMGNMETHOD_IM)
                                    oDRDest("Short_Margin_Enabled") = sScripFileFields(cSHORTMGNENABLED_IM)
                                    oDRDest("Short_Margin") = sScripFileFields(cSHORTMGN_IM)
                                    oDRDest("Short_Margin_PER") = sScripFileFields(cSHORTMGNPERC_IM)
                                    oDRDest("Limit_for_All_Client") = sScripFileFields(cLIMITFORALLCLIENT_IM)
                                    oDRDest("Limit_for_Only_All_Client") = sScripFileFields(cLIMITFORONLYALLCLIENT_IM)
                                    oDRDest("Limit_for_Only_All_Own") = sScripFileFields(cLIMITFORONLYALLOWN_IM)
                                    oDRDest("Limit_per_Client_Account") = sScripFileFields(cLIMITPERCLIENT_IM)
                                    oDRDest("Limit_per_Own_Account") = sScripFileFields(cLIMITPEROWN_IM)
                                    oDRDest("Status") = sScripFileFields(cSTATUS_IM)
                                    oDRDest("Multiplier") = sScripFileFields(cMULTIPLIER_IM)
                                    ' Marks every row currently in the table as Unchanged; this
                                    ' runs once per added row across the whole table.
                                    DTICEXScripmaster.AcceptChanges()
                                End If
                            End If
                            sScripFileLine = fsScripFile.ReadLine
                        Loop

                        ' Sends the final position after the loop so the progress reaches the byte
                        ' length given in the second UpdatingMasterStarted.
                        RaiseEvent IncrementCounter(fsScripFile.BaseStream.Position)

                        ' When no rows were parsed, the bulk copy and the stored procedure are
                        ' both skipped, but the function still returns True.
                        If DTICEXScripmaster.Rows.Count > 0 Then

                            RaiseEvent EchoMsg("Updating Scripmaster to database")

                            mobjADO.BulkCopy(DTICEXScripmaster, "ICEXSCRIPMASTER", sConnectionString, 300, 500)

                            RaiseEvent EchoMsg("Executing SP ")

                            ' Runs only after the bulk copy, so the procedure works on the rows
                            ' just loaded into ICEXSCRIPMASTER. vTemp receives whatever the call
                            ' returns and is not read afterwards.
                            mobjADO.BuildNewSQLCommand("proc_scripmasterICEXupload")
                            mobjADO.ExecuteStoredProcedure(sConnectionString, vTemp)
                            ' Empties the in-memory rows once the database steps finish.
                            DTICEXScripmaster.Clear()
                            RaiseEvent EchoMsg("Updated to database")

                        End If
                        fsScripFile.Close()
                        RaiseEvent EchoMsg("Updated to database")
                        fsScripFile.Close()
                        ReadICEXMaster = True

                    End If

                Finally
                    ' Runs on success, on a failed header check and on exceptions, so the file
                    ' handle is released in every path once the file has been opened.
                    If fsScripFile IsNot Nothing Then
                        fsScripFile.Dispose()
                    End If
                End Try
                ' Raised after the reader is disposed, including when the header check failed and
                ' the function returns False.
                RaiseEvent UpdatingMasterComplete()
            Else
                RaiseEvent ErrorUpdatingMaster("ICEX Scrip Master file not found")
            End If
        Catch ex As Exception
            ErrorLog(ex)
            RaiseEvent ErrorUpdatingMaster("")
        End Try
    End Function

#End Region


End Class
