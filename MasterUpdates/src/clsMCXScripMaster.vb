' Loads a comma-separated MCX scrip master file into SQL Server and reports progress through
' events. ReadMaster first removes expired rows with exchtype 'P' from scripmaster and empties the
' staging table MCXScripMasterBcp. It then reads that table's empty schema into a DataTable and
' turns each non-blank line into a row, picking fields by position through the index constants,
' with Null2Dbl converting the numeric ones. Once the whole file is in memory, the rows are
' bulk-copied to the staging table and Proc_scripMasterUploadMCXBCP is executed. Progress values
' are byte counts: the start event gets the file length and IncrementCounter gets stream
' positions.
Imports ClassLibrary

Public Class clsMCXScripMaster
    ''' <summary>
    ''' Despite its name, iApproxRecs receives the file length in bytes, and IncrementCounter later
    ''' sends stream positions on the same byte scale, so a listener can set a progress bar's
    ''' maximum from this value.
    ''' </summary>
    Public Event UpdatingMasterStarted(ByVal iApproxRecs As Long)
    Public Event IncrementCounter(ByVal nVal As Long)
    Public Event UpdatingMasterComplete()
    Public Event ErrorUpdatingMaster(ByVal sMsg As String)
    Public Event EchoMsg(ByVal sMsg As String)
    ''' <summary>
    ''' Zero-based positions of the fields in one split line, each used as an index into sTmp. The
    ''' Reserved positions are copied into the matching R columns of the staging table.
    ''' </summary>
    Private Const cReserved1 As Int16 = 0
    Private Const cReserved2 As Int16 = 1
    Private Const cReserved3 As Int16 = 2
    Private Const cReserved4 As Int16 = 3
    Private Const cReserved4_1 As Int16 = 4
    Private Const cInst_Identifier As Int16 = 5
    Private Const cInst_Code As Int16 = 6
    Private Const cReserved5 As Int16 = 7
    Private Const cInst_Type As Int16 = 8
    Private Const cPermit_Trd As Int16 = 9
    Private Const cReserved6 As Int16 = 10
    Private Const cReserved7 As Int16 = 11
    Private Const cBandhani_Range As Int16 = 12
    Private Const cReserved8 As Int16 = 13
    Private Const cReserved9 As Int16 = 14
    Private Const cReserved10 As Int16 = 15
    Private Const cReserved11 As Int16 = 16
    Private Const cContract_Start_Date As Int16 = 17
    Private Const cReserved12 As Int16 = 18
    Private Const cLast_Trd_Date As Int16 = 19
    Private Const cLot_Size As Int16 = 20
    Private Const cTick_Size As Int16 = 21
    Private Const cInst_Desc As Int16 = 22
    Private Const cReserved13 As Int16 = 23
    Private Const cReserved14 As Int16 = 24
    Private Const cReserved15 As Int16 = 25
    Private Const cDelivery_Start_Date As Int16 = 26
    Private Const cDelivery_End_Date As Int16 = 27
    Private Const cReserved16 As Int16 = 28
    Private Const cTrd2Trd_Indicator As Int16 = 29
    Private Const cIndex_Flag As Int16 = 30
    Private Const cDefault_Index As Int16 = 31
    Private Const cIndex_Inst As Int16 = 32
    Private Const cFeed_Flag As Int16 = 33
    Private Const cReserved17 As Int16 = 34
    Private Const cReserved18 As Int16 = 35
    Private Const cReserved19 As Int16 = 36
    Private Const cLast_Modified_Date As Int16 = 37
    Private Const cInst_Status_flag As Int16 = 38
    Private Const cInst_Info As Int16 = 39
    Private Const cMin_Lot As Int16 = 40
    Private Const cTender_Period_Start_Date As Int16 = 41
    Private Const cTender_Period_End_Date As Int16 = 42
    Private Const cCommodity_Group As Int16 = 43
    Private Const cName_of_Und_Comm As Int16 = 44
    Private Const cIdentifier_of_the_Und As Int16 = 45
    Private Const cReserved20 As Int16 = 46
    Private Const cReserved21 As Int16 = 47
    Private Const cReserved22 As Int16 = 48
    Private Const cReserved23 As Int16 = 49
    Private Const cReserved24 As Int16 = 50
    Private Const cReserved25 As Int16 = 51
    Private Const cReserved26 As Int16 = 52
    Private Const cInst_Name As Int16 = 53
    Private Const cOrg_Exp_Date As Int16 = 54
    Private Const cStrike_Price As Int16 = 55
    Private Const cOption_Type As Int16 = 56
    Private Const cCALevel As Int16 = 57
    Private Const cSegment_Id As Int16 = 58
    Private Const cReserved27 As Int16 = 59
    Private Const cReserved28 As Int16 = 60
    Private Const cPrice_Quote_Unit As Int16 = 61
    Private Const cPrice_Quote_Qty As Int16 = 62
    Private Const cTrms_Daily_Price_Range As Int16 = 63
    Private Const cUpper_Daily_Price_Range As Int16 = 64
    Private Const cLower_Daily_Price_Range As Int16 = 65
    Private Const cTender_Period_Indicator As Int16 = 66
    Private Const cSet_Metd As Int16 = 67
    Private Const cTrms_Initial_Margin As Int16 = 68
    Private Const cBuy_Int_Mrg_Rate As Int16 = 69
    Private Const cBase_Price As Int16 = 70
    Private Const cMax_Single_Trns_Qty As Int16 = 71
    Private Const cMax_Single_Trns_Value As Int16 = 72
    Private Const cInstrument_Class As Int16 = 73
    Private Const cNear_Month_Inst_Idnt As Int16 = 74
    Private Const cFar_Month_Inst_Idnt As Int16 = 75
    Private Const cTrading_Unit As Int16 = 76
    Private Const cTrd_Unit_Factor As Int16 = 77
    Private Const cDelivery_Unit As Int16 = 78
    Private Const cDelivery_Unit_factor As Int16 = 79
    Private Const cPrice_Numerator As Int16 = 80
    Private Const cSpecification As Long = 81
    Private Const cPrice_Denom As Int16 = 82
    Private Const cGeneral_Numer As Int16 = 83
    Private Const cGeneral_Denom As Int16 = 84
    Private Const cLot_Numer As Int16 = 85
    Private Const cLot_Denom As Int16 = 86
    Private Const cDecimal_Locator As Int16 = 87
    Private Const cReserved29 As Int16 = 88
    Private Const cReserved30 As Int16 = 89
    Private Const cReserved31 As Int16 = 90
    Private Const cReserved32 As Int16 = 91
    Private Const cReserved33 As Int16 = 92
    Private Const cReserved34 As Int16 = 93
    Private Const cSell_Int_Mrg_Rate As Int16 = 94
    Private Const cReserved36 As Int16 = 95
    Private Const cReserved37 As Int16 = 96
    Private Const cTrms_Spl_Mrg As Int16 = 97
    Private Const cBuy_Spl_Mrg_Rate As Int16 = 98
    Private Const cSell_Spl_Mrg_Rate As Int16 = 99
    Private Const cInt_Mrg_Sprd_Bnft_Flag As Int16 = 100
    Private Const cInst_EndDateTime As Int16 = 101
    Private Const cTradingCurr As Int16 = 102
    Private Const cReserved38 As Int16 = 103
    ''' <summary>
    ''' The highest index is 104, so every non-blank line must split into at least 105 fields; a
    ''' shorter line raises IndexOutOfRangeException, which ends the whole load in the Catch block
    ''' before any bulk copy.
    ''' </summary>
    Private Const cContract_Month As Int16 = 104
    ''' <summary>
    ''' Returns True only when the file exists and every step through the stored procedure succeeds;
    ''' a missing file or any exception leaves the default False.
    ''' </summary>
    Public Function ReadMaster(ByVal sFilePath As String, ByVal sConnectionString As String) As Boolean
        Try
            Dim sTmp() As String
            Dim nRecs As Long = 0

            If System.IO.File.Exists(sFilePath) Then
                Using sr As IO.StreamReader = IO.File.OpenText(sFilePath)
                    ' The first line is read before the loop because it is both the sample for the
                    ' record estimate below and the first record the loop processes. An empty file
                    ' leaves StrBuffer as Nothing, so the length division throws and the Catch
                    ' block reports the error.
                    Dim StrBuffer As String = sr.ReadLine
                    Dim oADO As New clsADO
                    ' Expired rows are deleted as soon as the file opens, before any parsing, so
                    ' this purge stands even if a later line fails to load.
                    Dim sSql As String = "DELETE FROM scripmaster WHERE dbo.ntod(expiry) < getdate() and exchtype='P'"

                    oADO.ExecuteNonQuery(sSql, sConnectionString)
                    ' Emptying the staging table first means the bulk copy and stored procedure
                    ' see only the rows from this file.
                    oADO.ExecuteNonQuery("TRUNCATE TABLE MCXScripMasterBcp", sConnectionString)
                    ' WHERE 1=0 returns no rows but gives the table's column schema, so NewRow
                    ' below has every column; a name assigned below that is not a column of
                    ' MCXScripMasterBcp would throw.
                    sSql = "SELECT * " & vbCrLf _
                    & " FROM MCXScripMasterBcp WHERE 1=0"
                    Dim oDt As DataTable = oADO.GetDataTable(sSql, sConnectionString)
                    oDt.TableName = "ScripMasterMCXBcp"

                    RaiseEvent UpdatingMasterStarted(sr.BaseStream.Length)

                    ' Estimates the line count from the first line's length. For example, a
                    ' 2,000,000-byte file with a 400-character first line gives 5000, and iUpdt =
                    ' 5000 \ 50 + 1 = 101, so IncrementCounter fires on every 101st line, about 50
                    ' times. The +1 keeps iUpdt at least 1 so the Mod below never divides by zero.
                    ' A first line of length zero makes this division throw.
                    Dim iApproxRecs As Int32 = CInt(sr.BaseStream.Length \ StrBuffer.Length)
                    Dim iUpdt As Int32 = iApproxRecs \ 50 + 1
                    While StrBuffer IsNot Nothing
                        nRecs += 1
                        ' BaseStream.Position reflects the StreamReader's buffered reads, so it
                        ' can run ahead of the line being handled and progress moves in coarse
                        ' steps.
                        If nRecs Mod iUpdt = 0 Then RaiseEvent IncrementCounter(sr.BaseStream.Position)

                        ' Blank lines still count towards nRecs for progress but add no row.
                        If StrBuffer <> "" Then
                            ' Split is a plain comma split with no quote handling, so a field
                            ' containing a comma would shift every later position.
                            sTmp = Split(StrBuffer, ",")
                            Dim oDr As DataRow = oDt.NewRow
                            ' Fields not passed through Null2Dbl are assigned as raw strings,
                            ' leaving any conversion to the DataType of the staging column.
                            oDr("R1") = sTmp(cReserved1)
                            oDr("R2") = sTmp(cReserved2)
                            oDr("R3") = sTmp(cReserved3)
                            oDr("R4") = sTmp(cReserved4)
                            oDr("R4_1") = sTmp(cReserved4_1)
                            oDr("Inst_Identifier") = sTmp(cInst_Identifier)
                            oDr("Inst_Code") = sTmp(cInst_Code)
                            oDr("R5") = sTmp(cReserved5)
                            oDr("Inst_Type") = sTmp(cInst_Type)
                            ' Null2Dbl maps an empty or unparsable field to 0, so these numeric
                            ' columns never receive an empty string.
                            oDr("Permit_Trd") = Null2Dbl(sTmp(cPermit_Trd))
                            oDr("R6") = sTmp(cReserved6)
                            oDr("R7") = sTmp(cReserved7)
                            oDr("Bandhani_Range") = sTmp(cBandhani_Range)
                            oDr("R8") = Null2Dbl(sTmp(cReserved8))
                            oDr("R9") = Null2Dbl(sTmp(cReserved9))
                            oDr("R10") = Null2Dbl(sTmp(cReserved10))
                            oDr("R11") = Null2Dbl(sTmp(cReserved11))
                            oDr("Contract_Start_Date") = sTmp(cContract_Start_Date)
                            oDr("R12") = sTmp(cReserved12)
                            oDr("Last_Trd_Date") = sTmp(cLast_Trd_Date)
                            oDr("Lot_Size") = sTmp(cLot_Size)
                            oDr("Tick_Size") = sTmp(cTick_Size)
                            oDr("Inst_Desc") = sTmp(cInst_Desc)
                            oDr("R13") = sTmp(cReserved13)
                            oDr("R14") = sTmp(cReserved14)
                            oDr("R15") = sTmp(cReserved15)
                            oDr("Delivery_Start_Date") = sTmp(cDelivery_Start_Date)
                            oDr("Delivery_End_Date") = sTmp(cDelivery_End_Date)
                            oDr("R16") = Null2Dbl(sTmp(cReserved16))
                            oDr("Trd2Trd_Indicator") = Null2Dbl(sTmp(cTrd2Trd_Indicator))
                            oDr("Index_Flag") = sTmp(cIndex_Flag)
                            oDr("Default_Index") = sTmp(cDefault_Index)
                            oDr("Index_Inst") = sTmp(cIndex_Inst)
                            oDr("Feed_Flag") = sTmp(cFeed_Flag)
                            oDr("R17") = Null2Dbl(sTmp(cReserved17))
                            oDr("R18") = Null2Dbl(sTmp(cReserved18))
                            oDr("R19") = Null2Dbl(sTmp(cReserved19))
                            oDr("Last_Modified_Date") = sTmp(cLast_Modified_Date)
                            oDr("Inst_Status_flag") = sTmp(cInst_Status_flag)
                            oDr("Inst_Info") = sTmp(cInst_Info)
                            oDr("Min_Lot") = sTmp(cMin_Lot)
                            oDr("Tender_Period_Start_Date") = sTmp(cTender_Period_Start_Date)
                            oDr("Tender_Period_End_Date") = sTmp(cTender_Period_End_Date)
                            oDr("Commodity_Group") = sTmp(cCommodity_Group)
                            oDr("Name_of_Und_Comm") = sTmp(cName_of_Und_Comm)
                            oDr("Identifier_of_the_Und") = sTmp(cIdentifier_of_the_Und)
                            oDr("R20") = sTmp(cReserved20)
                            oDr("R21") = sTmp(cReserved21)
                            oDr("R22") = Null2Dbl(sTmp(cReserved22))
                            oDr("R23") = Null2Dbl(sTmp(cReserved23))
                            oDr("R24") = Null2Dbl(sTmp(cReserved24))
                            oDr("R25") = Null2Dbl(sTmp(cReserved25))
                            oDr("R26") = Null2Dbl(sTmp(cReserved26))
                            oDr("Inst_Name") = sTmp(cInst_Name)
                            oDr("Org_Exp_Date") = sTmp(cOrg_Exp_Date)
                            oDr("Strike_Price") = sTmp(cStrike_Price)
                            oDr("Option_Type") = sTmp(cOption_Type)
                            oDr("CALevel") = sTmp(cCALevel)
                            oDr("Segment_Id") = sTmp(cSegment_Id)
                            oDr("R27") = sTmp(cReserved27)
                            oDr("R28") = sTmp(cReserved28)
                            oDr("Price_Quote_Unit") = sTmp(cPrice_Quote_Unit)
                            oDr("Price_Quote_Qty") = sTmp(cPrice_Quote_Qty)
                            oDr("Trms_Daily_Price_Range") = Null2Dbl(sTmp(cTrms_Daily_Price_Range))
                            oDr("Upper_Daily_Price_Range") = Null2Dbl(sTmp(cUpper_Daily_Price_Range))
                            oDr("Lower_Daily_Price_Range") = Null2Dbl(sTmp(cLower_Daily_Price_Range))
                            oDr("Tender_Period_Indicator") = sTmp(cTender_Period_Indicator)
                            oDr("Set_Metd") = sTmp(cSet_Metd)
                            oDr("Trms_Initial_Margin") = Null2Dbl(sTmp(cTrms_Initial_Margin))
                            oDr("Buy_Int_Mrg_Rate") = Null2Dbl(sTmp(cBuy_Int_Mrg_Rate))
                            oDr("Base_Price") = Null2Dbl(sTmp(cBase_Price))
                            oDr("Max_Single_Trns_Qty") = sTmp(cMax_Single_Trns_Qty)
                            oDr("Max_Single_Trns_Value") = sTmp(cMax_Single_Trns_Value)
                            oDr("Instrument_Class") = sTmp(cInstrument_Class)
                            oDr("Near_Month_Inst_Idnt") = sTmp(cNear_Month_Inst_Idnt)
                            oDr("Far_Month_Inst_Idnt") = sTmp(cFar_Month_Inst_Idnt)
                            oDr("Trading_Unit") = sTmp(cTrading_Unit)
                            oDr("Trd_Unit_Factor") = sTmp(cTrd_Unit_Factor)
                            oDr("Delivery_Unit") = sTmp(cDelivery_Unit)
                            oDr("Delivery_Unit_factor") = sTmp(cDelivery_Unit_factor)
                            oDr("Price_Numerator") = Null2Dbl(sTmp(cPrice_Numerator))
                            oDr("Specification") = sTmp(cSpecification)
                            oDr("Price_Denom") = Null2Dbl(sTmp(cPrice_Denom))
                            oDr("General_Numer") = Null2Dbl(sTmp(cGeneral_Numer))
                            oDr("General_Denom") = Null2Dbl(sTmp(cGeneral_Denom))
                            oDr("Lot_Numer") = Null2Dbl(sTmp(cLot_Numer))
                            oDr("Lot_Denom") = Null2Dbl(sTmp(cLot_Denom))
                            oDr("Decimal_Locator") = sTmp(cDecimal_Locator)
                            oDr("R29") = sTmp(cReserved29)
                            oDr("R30") = sTmp(cReserved30)
                            oDr("R31") = sTmp(cReserved31)
                            oDr("R32") = sTmp(cReserved32)
                            oDr("R33") = sTmp(cReserved33)
                            oDr("R34") = sTmp(cReserved34)
                            oDr("Sell_Int_Mrg_Rate") = sTmp(cSell_Int_Mrg_Rate)
                            oDr("R36") = sTmp(cReserved36)
                            oDr("R37") = sTmp(cReserved37)
                            oDr("Trms_Spl_Mrg") = Null2Dbl(sTmp(cTrms_Spl_Mrg))
                            oDr("Buy_Spl_Mrg_Rate") = Null2Dbl(sTmp(cBuy_Spl_Mrg_Rate))
                            oDr("Sell_Spl_Mrg_Rate") = Null2Dbl(sTmp(cSell_Spl_Mrg_Rate))
                            oDr("Int_Mrg_Sprd_Bnft_Flag") = sTmp(cInt_Mrg_Sprd_Bnft_Flag)
                            oDr("Inst_EndDateTime") = sTmp(cInst_EndDateTime)
                            oDr("TradingCurr") = sTmp(cTradingCurr)
                            oDr("R38") = sTmp(cReserved38)
                            oDr("Contract_Month") = sTmp(cContract_Month)

                            ' Rows build up in memory for the whole file; nothing reaches the
                            ' database until the loop ends.
                            oDt.Rows.Add(oDr)
                        End If
                        StrBuffer = sr.ReadLine()
                    End While
                    ' After ReadLine returns Nothing the reader has consumed the stream, so this
                    ' final position lets the progress display reach the length sent at start.
                    RaiseEvent IncrementCounter(sr.BaseStream.Position)

                    ' With no rows, neither the bulk copy nor the procedure runs; the staging
                    ' table stays empty and the only database change is the expiry purge above.
                    If oDt.Rows.Count > 0 Then
                        RaiseEvent EchoMsg("Updating Scripmaster to database")
                        ' Sends every accumulated row to MCXScripMasterBcp in one bulk operation.
                        oADO.BulkCopy(oDt, "MCXScripMasterBcp", sConnectionString, 300, 500)
                        ' The procedure runs only after the bulk copy returns, so it sees the
                        ' staging table fully loaded with this file's rows.
                        oADO.BuildNewSQLCommand("Proc_scripMasterUploadMCXBCP")
                        oADO.ExecuteStoredProcedure(sConnectionString, Nothing)
                        ' Releases the accumulated rows once the database work has finished.
                        oDt.Clear()
                        RaiseEvent EchoMsg("Updated to database")
                    End If

                    sr.Close()
                End Using
                ' Raised only on the success path, after the Using block has disposed the reader.
                RaiseEvent UpdatingMasterComplete()
                Return True
            Else
                ' A missing file touches no table: no purge or truncate runs, and the function
                ' returns False.
                RaiseEvent ErrorUpdatingMaster("MCX Scrip Master File not found")
            End If

        Catch ex As Exception
            ' Any failure, whether a short line, a schema mismatch or a database error, is logged
            ' and reported with an empty message. The purge and truncate that already ran are not
            ' undone here.
            ErrorLog(ex)
            RaiseEvent ErrorUpdatingMaster("")
        End Try
    End Function

    ''' <summary>
    ''' Converts a text field to Double with CDbl, returning 0 for an empty string. For example,
    ''' "12.5" gives 12.5, "" gives 0, and "abc" gives 0 after its conversion error is logged, so
    ''' one bad numeric field never stops the row from loading.
    ''' </summary>
    Private Function Null2Dbl(ByVal sval As String) As Double
        Dim retVal As Double = 0
        Try
            If sval <> "" Then retVal = CDbl(sval)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return retVal
    End Function
End Class
