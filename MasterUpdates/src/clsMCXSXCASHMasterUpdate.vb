' Loads a comma-separated master file into the MCXEQScripMaster staging table and then runs the
' stored procedure Proc_scripMasterUploadMCXEQ through clsADO. ReadMaster checks that the file
' exists, deletes every row from the staging table, and fetches its empty schema. It then maps
' each accepted line to a DataRow using the index constants below. The filled table is bulk copied
' before the procedure is called. Progress and status reach the caller only through the events, so
' handlers must be attached before ReadMaster is called. UpdatingMasterStarted comes first, then
' IncrementCounter, then EchoMsg, then UpdatingMasterComplete; ErrorUpdatingMaster replaces the
' last of these on failure.
Imports System.IO
Imports ClassLibrary

Public Class clsMCXSXCASHMasterUpdate

    '-------------------------Added 3 lines on 18 Aug 2011---------------------------------
    Public Event UpdatingMasterStarted(ByVal iApproxRecs As Long)
    ''' <summary>
    ''' The value is the reader's BaseStream.Position, a byte offset on the same scale as the length
    ''' sent by UpdatingMasterStarted. StreamReader reads ahead in buffered blocks, so the position
    ''' can run ahead of the line actually being parsed.
    ''' </summary>
    Public Event IncrementCounter(ByVal nVal As Long)
    ''' <summary>
    ''' Raised only on the success path, after the reader has been disposed and any database work
    ''' has finished.
    ''' </summary>
    Public Event UpdatingMasterComplete()
    '--------------------------------------------------------------------------------

    Public Event ErrorUpdatingMaster(ByVal sMsg As String)
    ''' <summary>
    ''' Carries plain status text during the database phase only; nothing is echoed while lines are
    ''' being parsed.
    ''' </summary>
    Public Event EchoMsg(ByVal sMsg As String)

    ''' <summary>
    ''' Returns True only when the file exists and the whole run finishes without an exception;
    ''' every other path leaves the function's default value, False. With a missing file, handlers
    ''' get a message and the table is untouched. On any exception they get an empty string after
    ''' logging.
    ''' </summary>
    Public Function ReadMaster(ByVal sFilePath As String, ByVal sConnectionString As String) As Boolean

        Try
            Dim objLine As String

            Dim sText() As String
            ' Counts every line read, including blank lines and lines skipped for having no token,
            ' so progress steps follow raw lines, not imported rows.
            Dim nCntr As Long = 0

            ' When the file is missing, nothing is deleted and no progress events are raised.
            If File.Exists(sFilePath) = True Then
                ' The Using block disposes the reader even when a parse or database call throws
                ' inside it.
                Using fsRead As StreamReader = File.OpenText(sFilePath)
                    Dim oADO As New ClassLibrary.clsADO
                    ' The delete runs before a single line is parsed. Any failure after this point
                    ' leaves the staging table with no rows, since rows are only written by the
                    ' bulk copy near the end.
                    oADO.ExecuteNonQuery("DELETE FROM MCXEQScripMaster", sConnectionString)
                    ' The WHERE 1=0 filter returns no rows but still brings back the column
                    ' schema. NewRow therefore produces rows with exactly the table's columns. Any
                    ' dsRow("Name") below that does not match a column name throws and ends the
                    ' run.
                    Dim sSQL As String = "SELECT * FROM MCXEQScripMaster WITH(NOLOCK) WHERE 1=0"
                    Dim dtMCXSXCASHMaster As DataTable
                    dtMCXSXCASHMaster = oADO.GetDataTable(sSQL, sConnectionString)
                    dtMCXSXCASHMaster.TableName = "MCXEQScripMaster"

                    ' The first line is read here so that its length can feed nCounterFactor, and
                    ' it is then processed by the loop like any other line. No header line is
                    ' skipped; a header is only dropped if its token field is blank.
                    objLine = fsRead.ReadLine()

                    ' Sends the total byte length so a handler can size its progress range before
                    ' any IncrementCounter arrives.
                    RaiseEvent UpdatingMasterStarted(fsRead.BaseStream.Length)
                    ' Progress step from the file's byte length divided by the first line's
                    ' character length (a rough line count), then by 500, plus one. Example:
                    ' 1,000,000 bytes with a 400-character first line gives 1,000,000 \ 400 \ 500
                    ' + 1 = 6, so every 6th line raises IncrementCounter, about 400 times in all.
                    ' An empty file or a blank first line uses a divisor of 1 in place of the
                    ' first line's length.
                    Dim nCounterFactor As Integer = CInt(fsRead.BaseStream.Length \ Math.Max(Len(objLine), 1) \ 500 + 1)
                    ' ReadLine returns Nothing only at end of stream. A blank line comes back as
                    ' an empty string and keeps the loop going.
                    While objLine Is Nothing = False
                        nCntr = nCntr + 1

                        ' With nCounterFactor at least 1, the Mod test fires on lines
                        ' nCounterFactor, 2×nCounterFactor and so on. A factor of 1 raises the
                        ' event on every line.
                        If nCntr Mod nCounterFactor = 0 Then RaiseEvent IncrementCounter(fsRead.BaseStream.Position) 'added on 18 Aug 2011

                        If objLine <> "" Then            'Skip empty lines of Master File (enhancement)
                            ' Split treats every comma as a separator with no quoting. A comma
                            ' inside a field shifts all later fields one index to the right, so
                            ' they land in the wrong columns.
                            sText = Split(objLine, ",")
                            ' Lines with a blank token are skipped. Every
                            ' accepted line must split into at least 116 fields (indexes 0 to
                            ' 115), or the index throws and the whole import stops with the
                            ' staging table left empty.
                            If sText(cTOKEN).Trim() <> "" Then 'Check No Token

                                ' NewRow takes the table's schema but the row does not belong to
                                ' the table until Rows.Add at the end of the block. An exception
                                ' in between discards it.
                                Dim dsRow As DataRow = dtMCXSXCASHMaster.NewRow
                                ' Fields are stored as raw split text. Only Symbol and Series are
                                ' trimmed; every other value keeps any surrounding spaces from the
                                ' file.
                                dsRow("MessageCode") = sText(cMESSAGECODE)
                                dsRow("TimeStamp") = sText(cTIMESTAMP)
                                dsRow("ErrorCode") = sText(cERRORCODE)
                                dsRow("TimeStamp1") = sText(cTIMESTAMP1)
                                dsRow("MessageLength") = sText(cMESSAGELENGTH)
                                dsRow("Token") = sText(cTOKEN)
                                dsRow("Symbol") = sText(cSYMBOL).Trim()
                                dsRow("Series") = sText(cSERIES).Trim()
                                dsRow("InstrumentType") = sText(cINSTRUMENTTYPE)
                                dsRow("PermittedToTrade") = sText(cPERMITTEDTOTRADE)
                                dsRow("BelongsToExchange") = sText(cBELONGSTOEXCHANGE)
                                dsRow("FreezePercent") = sText(cFREEZEPERCENT)
                                dsRow("BandhaniRangeInfo") = sText(cBANDHANIRANGEINFO)
                                dsRow("Normal_MarketAllowed") = sText(cNORMAL_MARKETALLOWED)
                                dsRow("Normal_SecurityStatus") = sText(cNORMAL_SECURITYSTATUS)
                                dsRow("Spot_MarketAllowed") = sText(cSPOT_MARKETALLOWED)
                                dsRow("Spot_SecurityStatus") = sText(cSPOT_SECURITYSTATUS)
                                dsRow("IssueStartDate") = sText(cISSUESTARTDATE)
                                dsRow("IssuePDate") = sText(cISSUEPDATE)
                                dsRow("IssueMaturityDate") = sText(cISSUEMATURITYDATE)
                                dsRow("RegularLot") = sText(cREGULARLOT)
                                dsRow("PriceTick") = sText(cPRICETICK)
                                dsRow("SecurityDesc") = sText(cSECURITYDESC)
                                dsRow("ListingDate") = sText(cLISTINGDATE)
                                dsRow("RecordDate") = sText(cRECORDDATE)
                                dsRow("ExDate") = sText(cEXDATE)
                                dsRow("DeliveryStartDate") = sText(cDELIVERYSTARTDATE)
                                dsRow("DeliveryEndDate") = sText(cDELIVERYENDDATE)
                                dsRow("BuyBackIndicator") = sText(cBUYBACKINDICATOR)
                                dsRow("Trade2Trade") = sText(cTRADE2TRADE)
                                dsRow("IndexParticipant") = sText(cINDEXPARTICIPANT)
                                dsRow("IsDefaultIndex") = sText(cISDEFAULTINDEX)
                                dsRow("IsIndexInstrument") = sText(cISINDEXINSTRUMENT)
                                dsRow("FeedOnlyContract") = sText(cFEEDONLYCONTRACT)
                                dsRow("Bonus") = sText(cBONUS)
                                dsRow("Rights") = sText(cRIGHTS)
                                dsRow("Dividend") = sText(cDIVIDEND)
                                dsRow("LastUpdateTime") = sText(cLASTUPDATETIME)
                                dsRow("StatusFlag") = sText(cSTATUSFLAG)
                                dsRow("Remarks") = sText(cREMARKS)
                                dsRow("MinimumLot") = sText(cMINIMUMLOT)
                                dsRow("ExerciseStartDate") = sText(cEXERCISESTARTDATE)
                                dsRow("ExerciseEndDate") = sText(cEXERCISEENDDATE)
                                dsRow("AssetInstrument") = sText(cASSETINSTRUMENT)
                                dsRow("AssetName") = sText(cASSETNAME)
                                dsRow("AssetToken") = sText(cASSETTOKEN)
                                dsRow("IntrinsicValue") = sText(cINTRINSICVALUE)
                                dsRow("ExtrinsicValue") = sText(cEXTRINSICVALUE)
                                dsRow("IsAsset") = sText(cISASSET)
                                dsRow("PlAllowed") = sText(cPLALLOWED)
                                'added on 21 Aug 2011
                                If sText(cEXREJECTIONALLOWED) = "" Then sText(cEXREJECTIONALLOWED) = "0"
                                dsRow("ExRejectionAllowed") = sText(cEXREJECTIONALLOWED)
                                ' Same rule for ExAllowed. The default is written back into sText
                                ' first and then copied into the row after the comment below.
                                If sText(cEXALLOWED) = "" Then sText(cEXALLOWED) = "0"
                                'end of addition
                                dsRow("ExAllowed") = sText(cEXALLOWED)
                                dsRow("ExcerciseStyle") = sText(cEXCERCISESTYLE)
                                dsRow("InstrumentName") = sText(cINSTRUMENTNAME)
                                dsRow("ExpiryDate") = sText(cEXPIRYDATE)
                                dsRow("StrikePrice") = sText(cSTRIKEPRICE)
                                dsRow("OptionType") = sText(cOPTIONTYPE)
                                dsRow("CALevel") = sText(cCALEVEL)
                                dsRow("MarketSegmentId") = sText(cMARKETSEGMENTID)
                                dsRow("BcastFlag") = sText(cBCASTFLAG)
                                dsRow("MaxNumberOfActiveContracts") = sText(cMAXNUMBEROFACTIVECONTRACTS)
                                dsRow("PriceQuotUnit") = sText(cPRICEQUOTUNIT)
                                dsRow("PriceQuotFactor") = sText(cPRICEQUOTFACTOR)
                                dsRow("PriceBandConfig") = sText(cPRICEBANDCONFIG)
                                dsRow("HighPriceRange") = sText(cHIGHPRICERANGE)
                                dsRow("LowPriceRange") = sText(cLOWPRICERANGE)
                                dsRow("TenderPeriodIndicator") = sText(cTENDERPERIODINDICATOR)
                                dsRow("SettlementMethod") = sText(cSETTLEMENTMETHOD)
                                dsRow("TermsOfInitialMargin") = sText(cTERMSOFINITIALMARGIN)
                                dsRow("BuyInitialMarginRate") = sText(cBUYINITIALMARGINRATE)
                                dsRow("BasePrice") = sText(cBASEPRICE)
                                dsRow("MaxSingleTransactionQuantity") = sText(cMAXSINGLETRANSACTIONQUANTITY)
                                dsRow("MaxSingleTransactionValue") = sText(cMAXSINGLETRANSACTIONVALUE)
                                dsRow("InstrumentClass") = sText(cINSTRUMENTCLASS)
                                dsRow("Token1") = sText(cTOKEN1)
                                dsRow("Token2") = sText(cTOKEN2)
                                dsRow("TradingUnit") = sText(cTRADINGUNIT)
                                dsRow("TradingUnitFactor") = sText(cTRADINGUNITFACTOR)
                                dsRow("DeliveryUnit") = sText(cDELIVERYUNIT)
                                dsRow("DeliveryUnitFactor") = sText(cDELIVERYUNITFACTOR)
                                dsRow("PriceNum") = sText(cPRICENUM)
                                dsRow("Specification") = sText(cSPECIFICATION)
                                dsRow("PriceDen") = sText(cPRICEDEN)
                                dsRow("GeneralNum") = sText(cGENERALNUM)
                                dsRow("GeneralDen") = sText(cGENERALDEN)
                                dsRow("LotNumerator") = sText(cLOTNUMERATOR)
                                dsRow("LotDenominator") = sText(cLOTDENOMINATOR)
                                dsRow("DecimalLocator") = sText(cDECIMALLOCATOR)
                                ' The column name is used exactly as spelled, including the triple
                                ' t, and must match the staging table's column for the assignment
                                ' to succeed.
                                dsRow("SeriesSetttlementType") = sText(cSERIESSETTTLEMENTTYPE)
                                dsRow("IssuedCapital") = sText(cISSUEDCAPITAL)
                                dsRow("FaceValue") = sText(cFACEVALUE)
                                dsRow("CorporateActionReason") = sText(cCORPORATEACTIONREASON)
                                dsRow("FreeFloatCapital") = sText(cFREEFLOATCAPITAL)
                                dsRow("ISINNumber") = sText(cISINNUMBER)
                                dsRow("SellInitialMarginRate") = sText(cSELLINITIALMARGINRATE)
                                dsRow("CreditRating") = sText(cCREDITRATING)
                                dsRow("MarketVertical") = sText(cMARKETVERTICAL)
                                dsRow("TermsOfSpecialMargin") = sText(cTERMSOFSPECIALMARGIN)
                                dsRow("BuySpecialMarginRate") = sText(cBUYSPECIALMARGINRATE)
                                dsRow("SellSpecialMarginRate") = sText(cSELLSPECIALMARGINRATE)
                                dsRow("InitialMarginSpreadBenefitFlag") = sText(cINITIALMARGINSPREADBENEFITFLAG)
                                dsRow("InstrumentEndDate") = sText(cINSTRUMENTENDDATE)
                                dsRow("TradingCurrencyCode") = sText(cTRADINGCURRENCYCODE)
                                dsRow("SettlingCurrencyCode") = sText(cSETTLINGCURRENCYCODE)
                                ' The table column "Date" is filled from index 104, the constant
                                ' cDATE1.
                                dsRow("Date") = sText(cDATE1)
                                dsRow("PreOpenAllowed") = sText(cPREOPENALLOWED)
                                dsRow("GroupId") = sText(cGROUPID)
                                dsRow("MatchingType") = sText(cMATCHINGTYPE)
                                dsRow("SpreadType") = sText(cSPREADTYPE)
                                dsRow("Reserved1") = sText(cRESERVED1)
                                dsRow("ValueMethod") = sText(cVALUEMETHOD)
                                dsRow("Reserved2") = sText(cRESERVED2)
                                dsRow("SLBMEligibility") = sText(cSLBMELIGIBILITY)
                                dsRow("Reserved3") = sText(cRESERVED3)
                                dsRow("Reserved4") = sText(cRESERVED4)
                                dsRow("Reserved5") = sText(cRESERVED5)

                                ' Every accepted row stays in memory until the bulk copy, so
                                ' memory use grows with the size of the file.
                                dtMCXSXCASHMaster.Rows.Add(dsRow)
                            End If
                        End If

                        ' Reading at the bottom of the loop lets the While test see Nothing at end
                        ' of file before any further processing.
                        objLine = fsRead.ReadLine()

                    End While
                    'added on 18 Aug 2011
                    RaiseEvent IncrementCounter(fsRead.BaseStream.Position)
                    'added bulk copy and SP call to fill production table
                    If dtMCXSXCASHMaster.Rows.Count > 0 Then
                        ' This block runs only when at least one row was built. With zero rows the
                        ' staging table stays empty, the procedure is not called, and ReadMaster
                        ' still raises UpdatingMasterComplete and returns True.
                        RaiseEvent EchoMsg("Updating Scripmaster to database")
                        ' The table is written to the same MCXEQScripMaster table that was emptied
                        ' earlier, using the connection string passed in by the caller.
                        oADO.BulkCopy(dtMCXSXCASHMaster, "MCXEQScripMaster", sConnectionString, 300, 500)
                        RaiseEvent EchoMsg("Executing SP ")
                        ' The procedure name is set on oADO by this call, and
                        ' ExecuteStoredProcedure then runs that command, so the two calls must
                        ' stay in this order.
                        oADO.BuildNewSQLCommand("Proc_scripMasterUploadMCXEQ")
                        oADO.ExecuteStoredProcedure(sConnectionString, Nothing)
                        ' Clearing the table releases the in-memory rows once they have been
                        ' written.
                        dtMCXSXCASHMaster.Clear()
                        RaiseEvent EchoMsg("Updated to database")
                    End If

                    ' Closing here is followed by End Using disposing the same reader, and a
                    ' second close of a closed StreamReader does not throw.
                    fsRead.Close()
                End Using

                ' Raised after the reader is disposed, so a handler may open or move the file
                ' without conflict.
                RaiseEvent UpdatingMasterComplete()
                ' Assigning to the function name sets the return value; execution continues to the
                ' end of the function.
                ReadMaster = True
            Else
                ' No exception is thrown on this path, and the function returns False.
                RaiseEvent ErrorUpdatingMaster("MCXSX Cash Master file not found")
            End If
        Catch ex As Exception
            ' Handlers receive an empty message, so the cause of the failure is only available
            ' through ErrorLog. The return value stays False.
            ErrorLog(ex)
            RaiseEvent ErrorUpdatingMaster("")
        End Try

    End Function

#Region " Master Columns "

    ''' <summary>
    ''' These are zero-based positions in the array produced by Split, one per table column, running
    ''' without gaps from 0 to 115. Adding or removing a field in the file means shifting every
    ''' later constant and the ReadMaster line that uses it.
    ''' </summary>
    Const cMESSAGECODE As Short = 0
    Const cTIMESTAMP As Short = 1
    Const cERRORCODE As Short = 2
    Const cTIMESTAMP1 As Short = 3
    Const cMESSAGELENGTH As Short = 4
    Const cTOKEN As Short = 5
    Const cSYMBOL As Short = 6
    Const cSERIES As Short = 7
    Const cINSTRUMENTTYPE As Short = 8
    Const cPERMITTEDTOTRADE As Short = 9
    Const cBELONGSTOEXCHANGE As Short = 10
    Const cFREEZEPERCENT As Short = 11
    Const cBANDHANIRANGEINFO As Short = 12
    Const cNORMAL_MARKETALLOWED As Short = 13
    Const cNORMAL_SECURITYSTATUS As Short = 14
    Const cSPOT_MARKETALLOWED As Short = 15
    Const cSPOT_SECURITYSTATUS As Short = 16
    Const cISSUESTARTDATE As Short = 17
    Const cISSUEPDATE As Short = 18
    Const cISSUEMATURITYDATE As Short = 19
    Const cREGULARLOT As Short = 20
    Const cPRICETICK As Short = 21
    Const cSECURITYDESC As Short = 22
    Const cLISTINGDATE As Short = 23
    Const cRECORDDATE As Short = 24
    Const cEXDATE As Short = 25
    Const cDELIVERYSTARTDATE As Short = 26
    Const cDELIVERYENDDATE As Short = 27
    Const cBUYBACKINDICATOR As Short = 28
    Const cTRADE2TRADE As Short = 29
    Const cINDEXPARTICIPANT As Short = 30
    Const cISDEFAULTINDEX As Short = 31
    Const cISINDEXINSTRUMENT As Short = 32
    Const cFEEDONLYCONTRACT As Short = 33
    Const cBONUS As Short = 34
    Const cRIGHTS As Short = 35
    Const cDIVIDEND As Short = 36
    Const cLASTUPDATETIME As Short = 37
    Const cSTATUSFLAG As Short = 38
    Const cREMARKS As Short = 39
    Const cMINIMUMLOT As Short = 40
    Const cEXERCISESTARTDATE As Short = 41
    Const cEXERCISEENDDATE As Short = 42
    Const cASSETINSTRUMENT As Short = 43
    Const cASSETNAME As Short = 44
    Const cASSETTOKEN As Short = 45
    Const cINTRINSICVALUE As Short = 46
    Const cEXTRINSICVALUE As Short = 47
    Const cISASSET As Short = 48
    Const cPLALLOWED As Short = 49
    Const cEXREJECTIONALLOWED As Short = 50
    Const cEXALLOWED As Short = 51
    Const cEXCERCISESTYLE As Short = 52
    Const cINSTRUMENTNAME As Short = 53
    Const cEXPIRYDATE As Short = 54
    Const cSTRIKEPRICE As Short = 55
    Const cOPTIONTYPE As Short = 56
    Const cCALEVEL As Short = 57
    Const cMARKETSEGMENTID As Short = 58
    Const cBCASTFLAG As Short = 59
    Const cMAXNUMBEROFACTIVECONTRACTS As Short = 60
    Const cPRICEQUOTUNIT As Short = 61
    Const cPRICEQUOTFACTOR As Short = 62
    Const cPRICEBANDCONFIG As Short = 63
    Const cHIGHPRICERANGE As Short = 64
    Const cLOWPRICERANGE As Short = 65
    Const cTENDERPERIODINDICATOR As Short = 66
    Const cSETTLEMENTMETHOD As Short = 67
    Const cTERMSOFINITIALMARGIN As Short = 68
    Const cBUYINITIALMARGINRATE As Short = 69
    Const cBASEPRICE As Short = 70
    Const cMAXSINGLETRANSACTIONQUANTITY As Short = 71
    Const cMAXSINGLETRANSACTIONVALUE As Short = 72
    Const cINSTRUMENTCLASS As Short = 73
    Const cTOKEN1 As Short = 74
    Const cTOKEN2 As Short = 75
    Const cTRADINGUNIT As Short = 76
    Const cTRADINGUNITFACTOR As Short = 77
    Const cDELIVERYUNIT As Short = 78
    Const cDELIVERYUNITFACTOR As Short = 79
    Const cPRICENUM As Short = 80
    Const cSPECIFICATION As Short = 81
    Const cPRICEDEN As Short = 82
    Const cGENERALNUM As Short = 83
    Const cGENERALDEN As Short = 84
    Const cLOTNUMERATOR As Short = 85
    Const cLOTDENOMINATOR As Short = 86
    Const cDECIMALLOCATOR As Short = 87
    Const cSERIESSETTTLEMENTTYPE As Short = 88
    Const cISSUEDCAPITAL As Short = 89
    Const cFACEVALUE As Short = 90
    Const cCORPORATEACTIONREASON As Short = 91
    Const cFREEFLOATCAPITAL As Short = 92
    Const cISINNUMBER As Short = 93
    Const cSELLINITIALMARGINRATE As Short = 94
    Const cCREDITRATING As Short = 95
    Const cMARKETVERTICAL As Short = 96
    Const cTERMSOFSPECIALMARGIN As Short = 97
    Const cBUYSPECIALMARGINRATE As Short = 98
    Const cSELLSPECIALMARGINRATE As Short = 99
    Const cINITIALMARGINSPREADBENEFITFLAG As Short = 100
    Const cINSTRUMENTENDDATE As Short = 101
    Const cTRADINGCURRENCYCODE As Short = 102
    Const cSETTLINGCURRENCYCODE As Short = 103
    Const cDATE1 As Short = 104
    Const cPREOPENALLOWED As Short = 105
    Const cGROUPID As Short = 106
    Const cMATCHINGTYPE As Short = 107
    Const cSPREADTYPE As Short = 108
    Const cRESERVED1 As Short = 109
    Const cVALUEMETHOD As Short = 110
    Const cRESERVED2 As Short = 111
    Const cSLBMELIGIBILITY As Short = 112
    Const cRESERVED3 As Short = 113
    Const cRESERVED4 As Short = 114
    Const cRESERVED5 As Short = 115



#End Region

    ''' <summary>
    ''' Returns 0.0 for an empty string, and also for Nothing, because VB string comparison treats
    ''' Nothing as equal to "". Text is converted with CDbl under the current culture. For example,
    ''' "12.5" gives 12.5, while "abc" makes CDbl throw; that exception is logged and 0.0 is
    ''' returned.
    ''' </summary>
    Private Function Null2Dbl(ByVal sval As String) As Double
        Dim dReturn As Double = 0.0

        Try
            If sval <> "" Then
                dReturn = CDbl(sval)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try

        Return dReturn
    End Function

End Class
