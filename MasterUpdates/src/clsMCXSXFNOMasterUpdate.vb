' Loads a comma-separated scrip master file into the MCXSXFNOScripMaster database table, replacing
' what the table held, and then runs the Proc_scripMasterUploadMCXSXFNO stored procedure.
' ReadMaster first empties the table and takes an empty DataTable whose columns come from the
' database. It then reads the file line by line, uses the index constants to copy up to 116
' positional fields into a new row, and bulk-copies all rows in one step. The five events let a
' caller follow the run: a start figure, byte-based progress, stage messages, then either
' completion or an error message. The table is only refilled after the whole file has been parsed
' without an exception.
Imports ClassLibrary
Imports System.IO
Public Class clsMCXSXFNOMasterUpdate
    ''' <summary>
    ''' The argument passed here is the file's length in bytes, not a count of records, so listeners
    ''' should treat it as the full scale for IncrementCounter.
    ''' </summary>
    Event UpdatingMasterStarted(ByVal iApproxRecs As Long)
    ''' <summary>
    ''' Receives the underlying stream's byte position, which uses the same units as the
    ''' UpdatingMasterStarted figure, so value divided by that figure gives the fraction done.
    ''' </summary>
    Event IncrementCounter(ByVal nVal As Long)
    Event UpdatingMasterComplete()
    ''' <summary>
    ''' Raised with a text message when the file does not exist, and with an empty string when any
    ''' exception is caught, so listeners cannot rely on the message to tell failures apart.
    ''' </summary>
    Event ErrorUpdatingMaster(ByVal sMsg As String)
    ''' <summary>
    ''' Used only around the database stage, after parsing, to announce the bulk copy, the stored
    ''' procedure call and the finish.
    ''' </summary>
    Event EchoMsg(ByVal sMsg As String)

    'MCX SXFNO Master File Indexes
    Const cMESSAGECODE_MD As Short = 0
    ''' <summary>
    ''' Each constant is a zero-based position in the array produced by splitting one line on
    ''' commas, so these values must follow the file's field order exactly; changing one reads a
    ''' different field into its column.
    ''' </summary>
    Const cTIMESTAMP_MD As Short = 1
    Const cERRORCODE_MD As Short = 2
    Const cTIMESTAMP1_MD As Short = 3
    Const cMESSAGELENGTH_MD As Short = 4
    ''' <summary>
    ''' Index 5 is also used as the row filter, since a line is loaded only when this field is
    ''' non-blank after trimming.
    ''' </summary>
    Const cTOKEN_MD As Short = 5
    Const cSYMBOL_MD As Short = 6
    Const cSERIES_MD As Short = 7
    Const cINSTRUMENTTYPE_MD As Short = 8
    Const cPERMITTEDTOTRADE_MD As Short = 9
    Const cBELONGSTOEXCHANGE_MD As Short = 10
    Const cFREEZEPERCENT_MD As Short = 11
    Const cBANDHANIRANGEINFO_MD As Short = 12
    Const cNORMAL_MARKETALLOWED_MD As Short = 13
    Const cNORMAL_SECURITYSTATUS_MD As Short = 14
    Const cSPOT_MARKETALLOWED_MD As Short = 15
    Const cSPOT_SECURITYSTATUS_MD As Short = 16
    Const cISSUESTARTDATE_MD As Short = 17
    Const cISSUEPDATE_MD As Short = 18
    Const cISSUEMATURITYDATE_MD As Short = 19
    Const cREGULARLOT_MD As Short = 20
    Const cPRICETICK_MD As Short = 21
    Const cSECURITYDESC_MD As Short = 22
    Const cLISTINGDATE_MD As Short = 23
    Const cRECORDDATE_MD As Short = 24
    Const cEXDATE_MD As Short = 25
    Const cDELIVERYSTARTDATE_MD As Short = 26
    Const cDELIVERYENDDATE_MD As Short = 27
    Const cBUYBACKINDICATOR_MD As Short = 28
    Const cTRADE2TRADE_MD As Short = 29
    Const cINDEXPARTICIPANT_MD As Short = 30
    Const cISDEFAULTINDEX_MD As Short = 31
    Const cISINDEXINSTRUMENT_MD As Short = 32
    Const cFEEDONLYCONTRACT_MD As Short = 33
    Const cBONUS_MD As Short = 34
    Const cRIGHTS_MD As Short = 35
    Const cDIVIDEND_MD As Short = 36
    Const cLASTUPDATETIME_MD As Short = 37
    ''' <summary>
    ''' Despite its bare name, this index feeds the StatusFlag column.
    ''' </summary>
    Const _MD As Short = 38
    Const cREMARKS_MD As Short = 39
    Const cMINIMUMLOT_MD As Short = 40
    Const cEXERCISESTARTDATE_MD As Short = 41
    Const cEXERCISEENDDATE_MD As Short = 42
    Const cASSETINSTRUMENT_MD As Short = 43
    Const cASSETNAME_MD As Short = 44
    Const cASSETTOKEN_MD As Short = 45
    Const cINTRINSICVALUE_MD As Short = 46
    Const cEXTRINSICVALUE_MD As Short = 47
    Const cISASSET_MD As Short = 48
    Const cPLALLOWED_MD As Short = 49
    Const cEXREJECTIONALLOWED_MD As Short = 50
    Const cEXALLOWED_MD As Short = 51
    Const cEXCERCISESTYLE_MD As Short = 52
    Const cINSTRUMENTNAME_MD As Short = 53
    Const cEXPIRYDATE_MD As Short = 54
    Const cSTRIKEPRICE_MD As Short = 55
    Const cOPTIONTYPE_MD As Short = 56
    Const cCALEVEL_MD As Short = 57
    Const cMARKETSEGMENTID_MD As Short = 58
    Const cBCASTFLAG_MD As Short = 59
    Const cMAXNUMBEROFACTIVECONTRACTS_MD As Short = 60
    Const cPRICEQUOTUNIT_MD As Short = 61
    Const cPRICEQUOTFACTOR_MD As Short = 62
    Const cPRICEBANDCONFIG_MD As Short = 63
    Const cHIGHPRICERANGE_MD As Short = 64
    Const cLOWPRICERANGE_MD As Short = 65
    Const cTENDERPERIODINDICATOR_MD As Short = 66
    Const cSETTLEMENTMETHOD_MD As Short = 67
    Const cTERMSOFINITIALMARGIN_MD As Short = 68
    Const cBUYINITIALMARGINRATE_MD As Short = 69
    Const cBASEPRICE_MD As Short = 70
    Const cMAXSINGLETRANSACTIONQUANTITY_MD As Short = 71
    Const cMAXSINGLETRANSACTIONVALUE_MD As Short = 72
    Const cINSTRUMENTCLASS_MD As Short = 73
    Const cTOKEN1_MD As Short = 74
    Const cTOKEN2_MD As Short = 75
    Const cTRADINGUNIT_MD As Short = 76
    Const cTRADINGUNITFACTOR_MD As Short = 77
    Const cDELIVERYUNIT_MD As Short = 78
    Const cDELIVERYUNITFACTOR_MD As Short = 79
    Const cPRICENUM_MD As Short = 80
    Const cSPECIFICATION_MD As Short = 81
    Const cPRICEDEN_MD As Short = 82
    Const cGENERALNUM_MD As Short = 83
    Const cGENERALDEN_MD As Short = 84
    Const cLOTNUMERATOR_MD As Short = 85
    Const cLOTDENOMINATOR_MD As Short = 86
    Const cDECIMALLOCATOR_MD As Short = 87
    Const cSERIESSETTTLEMENTTYPE_MD As Short = 88
    Const cISSUEDCAPITAL_MD As Short = 89
    Const cFACEVALUE_MD As Short = 90
    Const cCORPORATEACTIONREASON_MD As Short = 91
    Const cFREEFLOATCAPITAL_MD As Short = 92
    Const cISINNUMBER_MD As Short = 93
    Const cSELLINITIALMARGINRATE_MD As Short = 94
    Const cCREDITRATING_MD As Short = 95
    Const cMARKETVERTICAL_MD As Short = 96
    Const cTERMSOFSPECIALMARGIN_MD As Short = 97
    Const cBUYSPECIALMARGINRATE_MD As Short = 98
    Const cSELLSPECIALMARGINRATE_MD As Short = 99
    Const cINITIALMARGINSPREADBENEFITFLAG_MD As Short = 100
    Const cINSTRUMENTENDDATE_MD As Short = 101
    Const cTRADINGCURRENCYCODE_MD As Short = 102
    Const cSETTLINGCURRENCYCODE_MD As Short = 103
    ''' <summary>
    ''' Field 104 is written to the column named Date.
    ''' </summary>
    Const cDATE1_MD As Short = 104
    Const cPREOPENALLOWED_MD As Short = 105
    Const cGROUPID_MD As Short = 106
    Const cMATCHINGTYPE_MD As Short = 107
    Const cSPREADTYPE_MD As Short = 108
    Const cRESERVED1_MD As Short = 109
    Const cVALUEMETHOD_MD As Short = 110
    Const cRESERVED2_MD As Short = 111
    Const cSLBMELIGIBILITY_MD As Short = 112
    Const cRESERVED3_MD As Short = 113
    Const cRESERVED4_MD As Short = 114
    ''' <summary>
    ''' Index 115 is the highest one read, so every non-empty line with a non-blank token must have
    ''' at least 116 comma-separated fields. Any fields beyond that are ignored.
    ''' </summary>
    Const cRESERVED5_MD As Short = 115

    ''' <summary>
    ''' Returns True only on the success path. A missing file or any exception leaves the function
    ''' without a Return, so it yields the default False. The database is changed even when nothing
    ''' is loaded, because the DELETE runs before the first line is read.
    ''' </summary>
    Public Function ReadMaster(ByVal sFilePath As String, ByVal sConnectionString As String) As Boolean
        Try
            Dim ArrMessage() As String
            Dim nCtr As Long = 0
            Dim i As Integer
            ' When the file is absent, no database work is done and UpdatingMasterComplete is not
            ' raised.
            If File.Exists(sFilePath) = True Then
                Using sr As StreamReader = System.IO.File.OpenText(sFilePath)
                    Dim sMsg As String
                    ' The same clsADO instance is used for the delete, the schema query, the bulk
                    ' copy and the stored procedure, and BuildNewSQLCommand prepares state on it
                    ' that ExecuteStoredProcedure then uses.
                    Dim clsADO As New clsADO
                    ' All existing rows are removed before parsing starts. If parsing later
                    ' throws, the Catch runs before any BulkCopy, so the table is left empty
                    ' rather than holding the old data.
                    clsADO.ExecuteNonQuery("DELETE FROM MCXSXFNOScripMaster", sConnectionString)
                    Const sSQL = "SELECT * FROM MCXSXFNOScripMaster WITH(NOLOCK) WHERE 1=0"
                    ' WHERE 1=0 returns no rows, only the column layout, so mdt starts empty but
                    ' already has the database's column names and types. The Row("...") names
                    ' below must match those columns or the assignment throws.
                    Dim mdt As DataTable = clsADO.GetDataTable(sSQL, sConnectionString)
                    ' Named the same as the destination table that BulkCopy is given below.
                    mdt.TableName = "MCXSXFNOScripMaster"
                    Dim Row As DataRow
                    ' The first line is read before the loop so its length can be used to estimate
                    ' the progress step. The loop then processes this same line first. On an empty
                    ' file sMsg is Nothing and the loop does not run.
                    sMsg = sr.ReadLine
                    ' Raised after the table has been cleared, with the stream length rather than
                    ' a line count.
                    RaiseEvent UpdatingMasterStarted(sr.BaseStream.Length)
                    ' Progress is raised about 500 times per file. Estimated lines are file bytes
                    ' divided by the first line's length, then divided by 500, plus 1 so the step
                    ' is never zero. For example, 10,000,000 bytes with a 400-character first line
                    ' gives 25,000 \ 500 + 1 = 51, so an event fires every 51st line. An empty
                    ' file or an empty first line uses a divisor of 1 in place of the first line's
                    ' length.
                    Dim nFactor As Integer = CInt(((sr.BaseStream.Length) \ Math.Max(Len(sMsg), 1) \ 500) + 1)
                    ' ReadLine returns Nothing only at end of file, so blank lines still enter the
                    ' loop and are counted.
                    Do While Not sMsg Is Nothing
                        ' Blank lines and skipped lines are counted too, so the progress step is
                        ' based on physical lines rather than loaded rows.
                        nCtr += 1
                        If nCtr Mod nFactor = 0 Then
                            ' Position is the number of bytes the reader has pulled from the file.
                            ' Because StreamReader reads ahead in blocks, this can be ahead of the
                            ' current line.
                            RaiseEvent IncrementCounter(sr.BaseStream.Position)
                        End If
                        ' Empty lines produce no row and do not raise an error.
                        If sMsg <> "" Then
                            ' Split does no quote handling, so a field that itself contains a
                            ' comma shifts every later index by one. A line with fewer than six
                            ' fields throws when the token is read below, and that exception is
                            ' handled by the Catch.
                            ArrMessage = Split(sMsg, ",")
                            ' Lines whose token is blank are skipped without error.
                            If Not ArrMessage(cTOKEN_MD).Trim = "" Then
                                ' Values are assigned as strings, and each column converts them to
                                ' its own database-derived type. A value that cannot be converted,
                                ' such as an empty string in a numeric column, throws and ends the
                                ' whole load through the Catch.
                                Row = mdt.NewRow
                                Row("MessageCode") = ArrMessage(cMESSAGECODE_MD)
                                Row("TimeStamp") = ArrMessage(cTIMESTAMP_MD)
                                Row("ErrorCode") = ArrMessage(cERRORCODE_MD)
                                Row("TimeStamp1") = ArrMessage(cTIMESTAMP1_MD)
                                Row("MessageLength") = ArrMessage(cMESSAGELENGTH_MD)
                                Row("Token") = ArrMessage(cTOKEN_MD)
                                Row("Symbol") = ArrMessage(cSYMBOL_MD)
                                ' Series is the only field trimmed before storing, so every other
                                ' field keeps any surrounding spaces from the file.
                                Row("Series") = ArrMessage(cSERIES_MD).Trim
                                Row("InstrumentType") = ArrMessage(cINSTRUMENTTYPE_MD)
                                Row("PermittedToTrade") = ArrMessage(cPERMITTEDTOTRADE_MD)

                                Row("BelongsToExchange") = ArrMessage(cBELONGSTOEXCHANGE_MD)
                                Row("FreezePercent") = ArrMessage(cFREEZEPERCENT_MD)
                                Row("BandhaniRangeInfo") = ArrMessage(cBANDHANIRANGEINFO_MD)
                                Row("Normal_MarketAllowed") = ArrMessage(cNORMAL_MARKETALLOWED_MD)
                                Row("Normal_SecurityStatus") = ArrMessage(cNORMAL_SECURITYSTATUS_MD)
                                Row("Spot_MarketAllowed") = ArrMessage(cSPOT_MARKETALLOWED_MD)
                                Row("Spot_SecurityStatus") = ArrMessage(cSPOT_SECURITYSTATUS_MD)
                                Row("IssueStartDate") = ArrMessage(cISSUESTARTDATE_MD)
                                Row("IssuePDate") = ArrMessage(cISSUEPDATE_MD)
                                Row("IssueMaturityDate") = ArrMessage(cISSUEMATURITYDATE_MD)
                                Row("RegularLot") = ArrMessage(cREGULARLOT_MD)

                                Row("PriceTick") = ArrMessage(cPRICETICK_MD)
                                Row("SecurityDesc") = ArrMessage(cSECURITYDESC_MD)
                                Row("ListingDate") = ArrMessage(cLISTINGDATE_MD)
                                Row("RecordDate") = ArrMessage(cRECORDDATE_MD)
                                Row("ExDate") = ArrMessage(cEXDATE_MD)
                                Row("DeliveryStartDate") = ArrMessage(cDELIVERYSTARTDATE_MD)
                                Row("DeliveryEndDate") = ArrMessage(cDELIVERYENDDATE_MD)
                                Row("BuyBackIndicator") = ArrMessage(cBUYBACKINDICATOR_MD)
                                Row("Trade2Trade") = ArrMessage(cTRADE2TRADE_MD)
                                Row("IndexParticipant") = ArrMessage(cINDEXPARTICIPANT_MD)
                                Row("IsDefaultIndex") = ArrMessage(cISDEFAULTINDEX_MD)
                                Row("IsIndexInstrument") = ArrMessage(cISINDEXINSTRUMENT_MD)
                                Row("FeedOnlyContract") = ArrMessage(cFEEDONLYCONTRACT_MD)
                                Row("Bonus") = ArrMessage(cBONUS_MD)
                                Row("Rights") = ArrMessage(cRIGHTS_MD)
                                Row("Dividend") = ArrMessage(cDIVIDEND_MD)
                                Row("LastUpdateTime") = ArrMessage(cLASTUPDATETIME_MD)
                                ' Reads index 38, the constant named _MD.
                                Row("StatusFlag") = ArrMessage(_MD)
                                Row("Remarks") = ArrMessage(cREMARKS_MD)
                                Row("MinimumLot") = ArrMessage(cMINIMUMLOT_MD)
                                Row("ExerciseStartDate") = ArrMessage(cEXERCISESTARTDATE_MD)
                                Row("ExerciseEndDate") = ArrMessage(cEXERCISEENDDATE_MD)
                                Row("AssetInstrument") = ArrMessage(cASSETINSTRUMENT_MD)
                                Row("AssetName") = ArrMessage(cASSETNAME_MD)
                                Row("AssetToken") = ArrMessage(cASSETTOKEN_MD)
                                Row("IntrinsicValue") = ArrMessage(cINTRINSICVALUE_MD)
                                Row("ExtrinsicValue") = ArrMessage(cEXTRINSICVALUE_MD)
                                Row("IsAsset") = ArrMessage(cISASSET_MD)
                                Row("PlAllowed") = ArrMessage(cPLALLOWED_MD)
                                Row("ExRejectionAllowed") = ArrMessage(cEXREJECTIONALLOWED_MD)
                                Row("ExAllowed") = ArrMessage(cEXALLOWED_MD)
                                Row("ExcerciseStyle") = ArrMessage(cEXCERCISESTYLE_MD)
                                Row("InstrumentName") = ArrMessage(cINSTRUMENTNAME_MD)
                                Row("ExpiryDate") = ArrMessage(cEXPIRYDATE_MD)
                                Row("StrikePrice") = ArrMessage(cSTRIKEPRICE_MD)
                                Row("OptionType") = ArrMessage(cOPTIONTYPE_MD)
                                Row("CALevel") = ArrMessage(cCALEVEL_MD)
                                Row("MarketSegmentId") = ArrMessage(cMARKETSEGMENTID_MD)
                                Row("BcastFlag") = ArrMessage(cBCASTFLAG_MD)
                                Row("MaxNumberOfActiveContracts") = ArrMessage(cMAXNUMBEROFACTIVECONTRACTS_MD)
                                Row("PriceQuotUnit") = ArrMessage(cPRICEQUOTUNIT_MD)
                                Row("PriceQuotFactor") = ArrMessage(cPRICEQUOTFACTOR_MD)
                                Row("PriceBandConfig") = ArrMessage(cPRICEBANDCONFIG_MD)
                                Row("HighPriceRange") = ArrMessage(cHIGHPRICERANGE_MD)
                                Row("LowPriceRange") = ArrMessage(cLOWPRICERANGE_MD)
                                Row("TenderPeriodIndicator") = ArrMessage(cTENDERPERIODINDICATOR_MD)
                                Row("SettlementMethod") = ArrMessage(cSETTLEMENTMETHOD_MD)
                                Row("TermsOfInitialMargin") = ArrMessage(cTERMSOFINITIALMARGIN_MD)
                                Row("BuyInitialMarginRate") = ArrMessage(cBUYINITIALMARGINRATE_MD)
                                Row("BasePrice") = ArrMessage(cBASEPRICE_MD)
                                Row("MaxSingleTransactionQuantity") = ArrMessage(cMAXSINGLETRANSACTIONQUANTITY_MD)
                                Row("MaxSingleTransactionValue") = ArrMessage(cMAXSINGLETRANSACTIONVALUE_MD)
                                Row("InstrumentClass") = ArrMessage(cINSTRUMENTCLASS_MD)
                                Row("Token1") = ArrMessage(cTOKEN1_MD)
                                Row("Token2") = ArrMessage(cTOKEN2_MD)
                                Row("TradingUnit") = ArrMessage(cTRADINGUNIT_MD)
                                Row("TradingUnitFactor") = ArrMessage(cTRADINGUNITFACTOR_MD)
                                Row("DeliveryUnit") = ArrMessage(cDELIVERYUNIT_MD)
                                Row("DeliveryUnitFactor") = ArrMessage(cDELIVERYUNITFACTOR_MD)
                                Row("PriceNum") = ArrMessage(cPRICENUM_MD)
                                Row("Specification") = ArrMessage(cSPECIFICATION_MD)
                                Row("PriceDen") = ArrMessage(cPRICEDEN_MD)
                                Row("GeneralNum") = ArrMessage(cGENERALNUM_MD)
                                Row("GeneralDen") = ArrMessage(cGENERALDEN_MD)
                                Row("LotNumerator") = ArrMessage(cLOTNUMERATOR_MD)
                                Row("LotDenominator") = ArrMessage(cLOTDENOMINATOR_MD)
                                Row("DecimalLocator") = ArrMessage(cDECIMALLOCATOR_MD)
                                Row("SeriesSetttlementType") = ArrMessage(cSERIESSETTTLEMENTTYPE_MD)
                                Row("IssuedCapital") = ArrMessage(cISSUEDCAPITAL_MD)
                                Row("FaceValue") = ArrMessage(cFACEVALUE_MD)
                                Row("CorporateActionReason") = ArrMessage(cCORPORATEACTIONREASON_MD)
                                Row("FreeFloatCapital") = ArrMessage(cFREEFLOATCAPITAL_MD)
                                Row("ISINNumber") = ArrMessage(cISINNUMBER_MD)
                                Row("SellInitialMarginRate") = ArrMessage(cSELLINITIALMARGINRATE_MD)
                                Row("CreditRating") = ArrMessage(cCREDITRATING_MD)
                                Row("MarketVertical") = ArrMessage(cMARKETVERTICAL_MD)
                                Row("TermsOfSpecialMargin") = ArrMessage(cTERMSOFSPECIALMARGIN_MD)
                                Row("BuySpecialMarginRate") = ArrMessage(cBUYSPECIALMARGINRATE_MD)
                                Row("SellSpecialMarginRate") = ArrMessage(cSELLSPECIALMARGINRATE_MD)
                                Row("InitialMarginSpreadBenefitFlag") = ArrMessage(cINITIALMARGINSPREADBENEFITFLAG_MD)
                                Row("InstrumentEndDate") = ArrMessage(cINSTRUMENTENDDATE_MD)
                                Row("TradingCurrencyCode") = ArrMessage(cTRADINGCURRENCYCODE_MD)
                                Row("SettlingCurrencyCode") = ArrMessage(cSETTLINGCURRENCYCODE_MD)
                                ' Field 104, the constant cDATE1_MD, goes into the column named
                                ' Date.
                                Row("Date") = ArrMessage(cDATE1_MD)
                                Row("PreOpenAllowed") = ArrMessage(cPREOPENALLOWED_MD)

                                Row("GroupId") = ArrMessage(cGROUPID_MD)
                                Row("MatchingType") = ArrMessage(cMATCHINGTYPE_MD)
                                Row("SpreadType") = ArrMessage(cSPREADTYPE_MD)
                                Row("Reserved1") = ArrMessage(cRESERVED1_MD)
                                Row("ValueMethod") = ArrMessage(cVALUEMETHOD_MD)
                                Row("Reserved2") = ArrMessage(cRESERVED2_MD)
                                Row("SLBMEligibility") = ArrMessage(cSLBMELIGIBILITY_MD)
                                Row("Reserved3") = ArrMessage(cRESERVED3_MD)
                                Row("Reserved4") = ArrMessage(cRESERVED4_MD)
                                Row("Reserved5") = ArrMessage(cRESERVED5_MD)
                                ' Rows are only collected in memory here. Nothing reaches the
                                ' database until the loop has finished, so memory use grows with
                                ' the number of loaded lines.
                                mdt.Rows.Add(Row)
                            End If

                        End If
                        ' Advancing at the end of the loop body keeps the first line, read before
                        ' the loop, from being skipped.
                        sMsg = sr.ReadLine
                    Loop
                    ' A final progress event after the loop reports the end-of-read position, so
                    ' listeners reach their end point even when the line count is not a multiple
                    ' of nFactor.
                    RaiseEvent IncrementCounter(sr.BaseStream.Position)
                    ' When no line produced a row, neither the bulk copy nor the stored procedure
                    ' runs. The table stays empty from the earlier DELETE, yet the method still
                    ' reports completion and returns True.
                    If mdt.Rows.Count > 0 Then
                        RaiseEvent EchoMsg("Updating Scripmaster to database")
                        ' All collected rows are sent in one call to the table that was emptied
                        ' above. The 300 and 500 arguments are passed to BulkCopy unchanged.
                        clsADO.BulkCopy(mdt, "MCXSXFNOScripMaster", sConnectionString, 300, 500)
                        RaiseEvent EchoMsg("Executing SP ")
                        ' The command must be built before ExecuteStoredProcedure runs it on the
                        ' same clsADO instance, which is called here with Nothing as its second
                        ' argument.
                        clsADO.BuildNewSQLCommand("Proc_scripMasterUploadMCXSXFNO")
                        clsADO.ExecuteStoredProcedure(sConnectionString, Nothing)
                        ' Clearing the rows after the procedure has run frees the parsed data
                        ' before the reader is closed.
                        mdt.Clear()
                        RaiseEvent EchoMsg("Updated to database")
                    End If
                    sr.Close()
                End Using
                ' Raised only after the reader has been disposed and any database work has
                ' finished without an exception.
                RaiseEvent UpdatingMasterComplete()
                Return True
            Else
                ' Execution falls through to the end of the function, so the caller gets False
                ' with no completion event.
                RaiseEvent ErrorUpdatingMaster("MCXSX Cash Master file not found")
            End If
        Catch ex As Exception
            ' The exception goes to ErrorLog, while listeners get only an empty message. Any row
            ' already bulk-copied stays in the table, because nothing here undoes that work.
            ErrorLog(ex)
            RaiseEvent ErrorUpdatingMaster("")
        End Try

    End Function

   
End Class
