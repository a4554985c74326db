''' <summary>
''' Loads a comma-separated MCX scrip master file into the database through one call to ReadMaster.
''' The first line of the file is treated as a header. Expired exchange 'X' rows are then removed
''' from scripmaster, and the MCXScripMaster staging table is truncated. Each data line is split and
''' mapped by fixed column position into a DataTable shaped like MCXScripMaster. That table is bulk
''' copied into MCXScripMaster, and Proc_scripMasterUploadMCX is run afterwards. Progress is
''' reported through events in bytes of the file, and Null2Dbl turns blank or numeric text fields
''' into Double values.
''' </summary>
Public Class clsMCXMasterUpdate
    ''' <summary>
    ''' Zero-based positions of fields in a split data line. The highest index used is 65, so every
    ''' non-blank line with a contract code needs at least 66 fields. A shorter line throws, and the
    ''' Catch in ReadMaster handles it, which ends the whole load.
    ''' </summary>
    Private Const cRecord_Type As Short = 0
    Private Const cInstrument_ID As Short = 1
    Private Const cUnique_Identifier As Short = 2
    Private Const cUnderlying_Unique As Short = 3
    Private Const cContract_Code As Short = 4
    Private Const cCommodity_Asset As Short = 5
    Private Const cCommodity_Group As Short = 6
    Private Const cOption_Type As Short = 7
    Private Const cStrike_Price As Short = 8
    Private Const cExpiry_Date As Short = 9
    Private Const cBase_Price As Short = 10
    Private Const cContract_Description As Short = 11
    Private Const cQuotation_Unit As Short = 12
    Private Const cQuotation_Metric As Short = 13
    Private Const cUnique_Identifier_of_Mapped_Auction_BUY_IN_CONTRACT As Short = 14
    Private Const cUnique_Identifier_of_Mapped_Auction_SELL_OUT_CONTRACT As Short = 15

    ''' <summary>
    ''' Reserved positions are still copied into their own columns, so the column order in the file
    ''' must keep these slots.
    ''' </summary>
    Private Const cReserved1 As Short = 16
    Private Const cReserved2 As Short = 17
    Private Const cTradable_Lot As Short = 18
    Private Const cPrice_Tick As Short = 19
    Private Const cNear_Month_Contract As Short = 20
    Private Const cFar_Month_Contract As Short = 21
    Private Const cContract_Start_Date As Short = 22
    Private Const cContract_End_Date As Short = 23
    Private Const cTender_Start_Date As Short = 24
    Private Const cTender_End_Date As Short = 25
    Private Const cDelivery_Start_Date As Short = 26
    Private Const cDelivery_End_Date As Short = 27
    Private Const cExpiry_Process_Date As Short = 28
    Private Const cMargin_Indicator As Short = 29
    Private Const cRegular_Buy_Margin As Short = 30
    Private Const cRegular_Sell_Margin As Short = 31
    Private Const cAdditional_Buy_Margin As Short = 32
    Private Const cAdditional_Sell_Margin As Short = 33
    Private Const cTender_Buy_Margin As Short = 34
    Private Const cTender_Sell_Margin As Short = 35
    Private Const cDelivery_Buy_Margin As Short = 36
    Private Const cDelivery_Sell_Margin As Short = 37
    Private Const cLimit_for_All_Client As Short = 38
    Private Const cLimit_for_Only_All_Client As Short = 39
    Private Const cLimit_for_Only_All_Own As Short = 40
    Private Const cLimit_Per_Client As Short = 41
    Private Const cLimit_Per_Own_Account As Short = 42
    Private Const cSpread_Benefit As Short = 43
    Private Const cRecord_Deleted As Short = 44
    Private Const cRemarks As Short = 45
    Private Const cPrice_Numerator As Short = 46
    Private Const cPrice_Denominator As Short = 47
    Private Const cGeneral_Numerator As Short = 48
    Private Const cGeneral_Denominator As Short = 49
    Private Const cLot_Numerator As Short = 50
    Private Const cLot_Denominator As Short = 51
    Private Const cDecimal_Locator As Short = 52
    Private Const cBlock_Deal As Short = 53
    Private Const cCurrency_Code As Short = 54
    Private Const cReserved3 As Short = 55
    Private Const cDelivery_Weight As Short = 56
    Private Const cDelivery_Unit As Short = 57
    Private Const cProductMonth As Short = 58
    Private Const cTradeGroupID As Short = 59
    Private Const cMatchingNo As Short = 60
    Private Const cPreOpenSession As Short = 61
    Private Const cSpreadType As Short = 62
    Private Const cExtremeLossBuyMargin As Short = 63
    Private Const cExtremeLossSellMargin As Short = 64
    Private Const cOptionPricingMethod As Short = 65

    ''' <summary>
    ''' UpdatingMasterStarted passes the file length in bytes, and IncrementCounter passes the
    ''' current stream position. A listener can therefore show progress as position divided by
    ''' length.
    ''' </summary>
    Public Event UpdatingMasterStarted(ByVal iApproxRecs As Long)
    Public Event IncrementCounter(ByVal nVal As Long)
    Public Event UpdatingMasterComplete()
    Public Event ErrorUpdatingMaster(ByVal sMsg As String)
    Public Event EchoMsg(ByVal sMsg As String)

    ''' <summary>
    ''' Returns True only when the whole file has been processed. A missing file or any exception
    ''' leaves the function without a Return, so the default False comes back.
    ''' </summary>
    Public Function ReadMaster(ByVal sFilePath As String, ByVal sConnectionString As String) As Boolean
        Try
            Dim sLineData As String
            Dim aData() As String
            Dim objdr As System.Data.DataRow
            Dim dt As DataTable
            Dim iIncrementBy As Integer
            Dim iLineCount As Long
            Dim sSql As String

            iLineCount = 0
            ' When the file is absent, ErrorUpdatingMaster is raised and the database is left
            ' untouched.
            If System.IO.File.Exists(sFilePath) Then
                Using objMasterFile As System.IO.StreamReader = System.IO.File.OpenText(sFilePath)
                    'skip header line
                    sLineData = objMasterFile.ReadLine()
                    Dim objADO As New ClassLibrary.clsADO
                    ' Expired rows are deleted before the new data is loaded. The expiry value
                    ' goes through dbo.ntod before it is compared with the current server date.
                    sSql = "DELETE FROM scripmaster WHERE dbo.ntod(expiry) < getdate() and exchtype='X'"
                    objADO.ExecuteNonQuery(sSql, sConnectionString)

                    ' The staging table is emptied before any line is parsed. If parsing later
                    ' fails, MCXScripMaster stays empty or partly filled.
                    objADO.ExecuteNonQuery("TRUNCATE TABLE MCXScripMaster", sConnectionString)

                    ' WHERE 1=0 returns no rows but carries the table's columns. NewRow therefore
                    ' yields rows with exactly the column names assigned below, and a misspelt
                    ' name throws.
                    sSql = "SELECT * " & vbCrLf & " FROM MCXScripMaster WHERE 1=0"
                    dt = objADO.GetDataTable(sSql, sConnectionString)
                    dt.TableName = "ScripMasterMCX"

                    'read first line of data
                    sLineData = objMasterFile.ReadLine()

                    ' The second ReadLine above has already read the first data line, so the
                    ' header is never counted as data.
                    RaiseEvent UpdatingMasterStarted(objMasterFile.BaseStream.Length)

                    ' Estimates how many lines to read between progress events, aiming for about
                    ' 50 updates. For example, a 1,000,000 byte file with a 200 character first
                    ' line gives 1,000,000 \ 200 = 5000, then \ 50 = 100, then + 1 = 101. Math.Max
                    ' keeps an empty or missing first line from causing a division by zero, and
                    ' the + 1 keeps the step at least 1.
                    iIncrementBy = (objMasterFile.BaseStream.Length \ Math.Max(Len(sLineData), 1) \ 50) + 1
                    Do Until sLineData Is Nothing
                        iLineCount = iLineCount + 1
                        If iLineCount Mod iIncrementBy = 0 Then
                            ' StreamReader reads ahead into a buffer, so Position can be ahead of
                            ' the line actually being parsed.
                            RaiseEvent IncrementCounter(objMasterFile.BaseStream.Position)
                        End If
                        ' Empty lines are skipped but still counted in iLineCount for the progress
                        ' step.
                        If sLineData <> "" Then
                            ' Every comma starts a new field; no quoting is interpreted.
                            aData = Split(sLineData, ",")
                            ' Lines with a blank contract code are skipped.
                            If aData(cContract_Code).Trim <> "" Then
                                objdr = dt.NewRow

                                objdr("Record_Type") = aData(cRecord_Type)
                                ' A blank Instrument_ID is stored as 0 instead of an empty string.
                                If aData(cInstrument_ID) <> "" Then
                                    objdr("Instrument_ID") = aData(cInstrument_ID)
                                Else
                                    objdr("Instrument_ID") = 0
                                End If
                                objdr("Unique_Identifier") = aData(cUnique_Identifier)
                                objdr("Underlying_Unique") = aData(cUnderlying_Unique)
                                objdr("Contract_Code") = aData(cContract_Code)
                                objdr("Commodity_Asset") = aData(cCommodity_Asset)
                                objdr("Commodity_Group") = aData(cCommodity_Group)
                                objdr("Option_Type") = aData(cOption_Type)
                                ' Numeric fields go through Null2Dbl, so a blank or unparsable
                                ' value becomes 0 instead of failing the row.
                                objdr("Strike_Price") = Null2Dbl(aData(cStrike_Price))
                                ' Date and text fields are assigned as raw strings. The DataRow
                                ' column type decides any conversion, and a value the column
                                ' rejects throws and ends the load.
                                objdr("Expiry_Date") = aData(cExpiry_Date)
                                objdr("Base_Price") = Null2Dbl(aData(cBase_Price))
                                objdr("Contract_Description") = aData(cContract_Description)
                                objdr("Quotation_Unit") = Null2Dbl(aData(cQuotation_Unit))
                                objdr("Quotation_Metric") = aData(cQuotation_Metric)
                                objdr("Unique_Identifier_of_Mapped_Auction_BUY_IN_CONTRACT") = Null2Dbl(aData(cUnique_Identifier_of_Mapped_Auction_BUY_IN_CONTRACT))
                                objdr("Unique_Identifier_of_Mapped_Auction_SELL_OUT_CONTRACT") = Null2Dbl(aData(cUnique_Identifier_of_Mapped_Auction_SELL_OUT_CONTRACT))
                                objdr("Reserved1") = aData(cReserved1)
                                objdr("Reserved2") = Null2Dbl(aData(cReserved2))
                                objdr("Tradable_Lot") = Null2Dbl(aData(cTradable_Lot))
                                objdr("Price_Tick") = Null2Dbl(aData(cPrice_Tick))
                                objdr("Near_Month_Contract") = Null2Dbl(aData(cNear_Month_Contract))
                                objdr("Far_Month_Contract") = Null2Dbl(aData(cFar_Month_Contract))
                                objdr("Contract_Start_Date") = aData(cContract_Start_Date)
                                objdr("Contract_End_Date") = aData(cContract_End_Date)
                                objdr("Tender_Start_Date") = aData(cTender_Start_Date)
                                objdr("Tender_End_Date") = aData(cTender_End_Date)
                                objdr("Delivery_Start_Date") = aData(cDelivery_Start_Date)
                                objdr("Delivery_End_Date") = aData(cDelivery_End_Date)
                                objdr("Expiry_Process_Date") = aData(cExpiry_Process_Date)
                                objdr("Margin_Indicator") = aData(cMargin_Indicator)
                                objdr("Regular_Buy_Margin") = Null2Dbl(aData(cRegular_Buy_Margin))
                                objdr("Regular_Sell_Margin") = Null2Dbl(aData(cRegular_Sell_Margin))
                                objdr("Additional_Buy_Margin") = Null2Dbl(aData(cAdditional_Buy_Margin))
                                objdr("Additional_Sell_Margin") = Null2Dbl(aData(cAdditional_Sell_Margin))
                                objdr("Tender_Buy_Margin") = Null2Dbl(aData(cTender_Buy_Margin))
                                objdr("Tender_Sell_Margin") = Null2Dbl(aData(cTender_Sell_Margin))
                                objdr("Delivery_Buy_Margin") = Null2Dbl(aData(cDelivery_Buy_Margin))
                                objdr("Delivery_Sell_Margin") = Null2Dbl(aData(cDelivery_Sell_Margin))
                                objdr("Limit_for_All_Client") = Null2Dbl(aData(cLimit_for_All_Client))
                                objdr("Limit_for_Only_All_Client") = Null2Dbl(aData(cLimit_for_Only_All_Client))
                                objdr("Limit_for_Only_All_Own") = Null2Dbl(aData(cLimit_for_Only_All_Own))
                                objdr("Limit_Per_Client") = Null2Dbl(aData(cLimit_Per_Client))
                                objdr("Limit_Per_Own_Account") = Null2Dbl(aData(cLimit_Per_Own_Account))
                                objdr("Spread_Benefit") = aData(cSpread_Benefit)
                                objdr("Record_Deleted") = aData(cRecord_Deleted)
                                objdr("Remarks") = aData(cRemarks)
                                objdr("Price_Numerator") = Null2Dbl(aData(cPrice_Numerator))
                                objdr("Price_Denominator") = Null2Dbl(aData(cPrice_Denominator))
                                objdr("General_Numerator") = Null2Dbl(aData(cGeneral_Numerator))
                                objdr("General_Denominator") = Null2Dbl(aData(cGeneral_Denominator))
                                objdr("Lot_Numerator") = Null2Dbl(aData(cLot_Numerator))
                                objdr("Lot_Denominator") = Null2Dbl(aData(cLot_Denominator))
                                objdr("Decimal_Locator") = Null2Dbl(aData(cDecimal_Locator))
                                objdr("Block_Deal") = Null2Dbl(aData(cBlock_Deal))
                                objdr("Currency_Code") = aData(cCurrency_Code)
                                objdr("Reserved3") = aData(cReserved3)
                                objdr("Delivery_Weight") = Null2Dbl(aData(cDelivery_Weight))
                                objdr("Delivery_Unit") = aData(cDelivery_Unit)
                                objdr("ProductMonth") = aData(cProductMonth)
                                ' These column names contain spaces and periods, and they must
                                ' match the staging table's columns exactly.
                                objdr("Trade Group ID") = aData(cTradeGroupID)
                                objdr("Matching No.") = aData(cMatchingNo)
                                objdr("Pre-Open Session") = aData(cPreOpenSession)
                                objdr("Spread Type") = aData(cSpreadType)
                                ' Unlike the other margins, the extreme loss margins are assigned
                                ' as raw strings rather than through Null2Dbl.
                                objdr("Extreme loss Buy Margin") = aData(cExtremeLossBuyMargin)
                                objdr("Extreme loss Sell Margin") = aData(cExtremeLossSellMargin)
                                objdr("Option Pricing Method") = aData(cOptionPricingMethod)

                                ' Rows accumulate in memory until the whole file has been read.
                                dt.Rows.Add(objdr)
                            End If
                        End If
                        'read next line
                        sLineData = objMasterFile.ReadLine()
                    Loop

                    ' A final progress event reports the position at end of file, because the loop
                    ' reports only every iIncrementBy lines.
                    RaiseEvent IncrementCounter(objMasterFile.BaseStream.Position)

                    ' If no rows were read, neither the bulk copy nor the stored procedure runs.
                    ' The expired rows have still been deleted and the staging table truncated.
                    If dt.Rows.Count > 0 Then
                        RaiseEvent EchoMsg("Updating Scripmaster to database")
                        objADO.BulkCopy(dt, "MCXScripMaster", sConnectionString, 300, 500)
                        ' The stored procedure runs only after the bulk copy returns, so it sees
                        ' the freshly loaded staging rows.
                        objADO.BuildNewSQLCommand("Proc_scripMasterUploadMCX")
                        objADO.ExecuteStoredProcedure(sConnectionString, Nothing)
                        dt.Clear()
                        RaiseEvent EchoMsg("Updated to database")
                    End If

                    objMasterFile.Close()
                End Using
                ' Completion is signalled only on the path where the file existed and no exception
                ' occurred.
                RaiseEvent UpdatingMasterComplete()
                Return True
            Else
                RaiseEvent ErrorUpdatingMaster("MCX Scrip Master File not found")
            End If


        Catch ex As Exception
            ' The exception is logged and ErrorUpdatingMaster is raised with an empty message.
            ' Database changes made before the failure are not undone here.
            ClassLibrary.mdlCommon.ErrorLog(ex)
            RaiseEvent ErrorUpdatingMaster("")
        End Try

    End Function

    ''' <summary>
    ''' Converts text with CDbl, which follows the current culture's number format. For example,
    ''' "12.5" gives 12.5 and "" gives 0. A value such as "abc" is logged and also gives 0, so a
    ''' conversion failure never reaches the caller.
    ''' </summary>
    Private Function Null2Dbl(ByVal sval As String) As Double
        Dim dVal As Double = 0
        Try
            If sval <> "" Then
                dVal = CDbl(sval)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
        Null2Dbl = dVal
    End Function
End Class
