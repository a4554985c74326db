' Loads a comma-separated master file of contract records into the MCXScripMaster database table
' and then runs a stored procedure on it. ReadMaster truncates the table, reads its empty schema
' into a DataTable, turns each usable line into a row, bulk-copies all rows at once and then calls
' the procedure. Null2Dbl turns numeric fields into Double. Callers follow progress and outcome
' through the events: a start event carrying the file length, position updates, echo messages
' around the database work, and either a completion or an error event. Because the truncation runs
' before any line is parsed, an exception while parsing leaves the table empty.
Imports ClassLibrary
Public Class clsMCX_CUMasterUpdate

   Public Event UpdatingMasterStarted(ByVal iApproxRecs As Long)
   Public Event IncrementCounter(ByVal nVal As Long)
   Public Event UpdatingMasterComplete()
   Public Event ErrorUpdatingMaster(ByVal sMsg As String)
   Public Event EchoMsg(ByVal sMsg As String)

   ''' <summary>
   ''' Zero-based positions of the fields in each split line. The first 52 positions, 0 to 51, are
   ''' the ones copied into the row.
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


   ''' <summary>
   ''' Returns True only after the file has been processed. When the file is missing or an exception
   ''' is caught, no Return runs, so the function returns its default of False.
   ''' </summary>
   Public Function ReadMaster(ByVal sFilePath As String, ByVal sConnectionString As String) As Boolean
      Try
         Dim nCntr As Long = 0
         If IO.File.Exists(sFilePath.Trim) Then
            Using oRdr As IO.StreamReader = IO.File.OpenText(sFilePath)
               ' This first line is replaced by the next ReadLine before it is ever parsed, so it
               ' acts as a header and never becomes a row.
               Dim sLine As String = oRdr.ReadLine
               Dim oAdo As New clsADO
               oAdo.ExecuteNonQuery("TRUNCATE TABLE MCXScripMaster", sConnectionString)
               ' The WHERE 1=0 filter returns no rows but still returns the column schema, so
               ' dt.NewRow gives rows with the same columns as MCXScripMaster for the bulk copy.
               Dim sSql As String = "SELECT * " & vbCrLf & " FROM MCXScripMaster WHERE 1=0"
               Dim dt As DataTable = oAdo.GetDataTable(sSql, sConnectionString)
               dt.TableName = "ScripMasterMCX"

               sLine = oRdr.ReadLine
               RaiseEvent UpdatingMasterStarted(oRdr.BaseStream.Length)
               ' Estimates the number of lines as file length divided by the length of the first
               ' data line, then fires progress about 50 times. For example, a 100000-byte file
               ' with 200-character lines gives 100000 \ 200 = 500, then 500 \ 50 = 10, plus 1, so
               ' an update every 11th line. Math.Max keeps the divisor at 1 or more when that line
               ' is empty or missing.
               Dim nMod As Integer = CInt((oRdr.BaseStream.Length \ Math.Max(Len(sLine), 1) \ 50) + 1)
               Do While Not sLine Is Nothing
                  nCntr += 1
                  If nCntr Mod nMod = 0 Then
                     ' Reports the byte position rather than the line count, to match the file
                     ' length sent at the start. StreamReader reads ahead in buffers, so the
                     ' position moves in buffer-sized steps.
                     RaiseEvent IncrementCounter(oRdr.BaseStream.Position)
                  End If
                  ' Blank lines are skipped. A line with fewer fields than the highest position
                  ' read (51) throws on indexing, and the Catch then abandons the whole load.
                  If sLine <> "" Then
                     Dim sLines() As String = Split(sLine, ",")
                     ' Lines with a blank contract code produce no row.
                     If sLines(cContract_Code).Trim = "" Then
                     Else
                        Dim dr As DataRow = dt.NewRow
                        dr("Record_Type") = sLines(cRecord_Type)
                        ' An empty Instrument_ID becomes 0. Other text fields are assigned as raw
                        ' strings, and the DataTable converts them to each column's type.
                        If sLines(cInstrument_ID) = "" Then
                           dr("Instrument_ID") = 0
                        Else
                           dr("Instrument_ID") = sLines(cInstrument_ID)
                        End If
                        dr("Unique_Identifier") = sLines(cUnique_Identifier)
                        dr("Underlying_Unique") = sLines(cUnderlying_Unique)
                        dr("Contract_Code") = sLines(cContract_Code)
                        dr("Commodity_Asset") = sLines(cCommodity_Asset)
                        dr("Commodity_Group") = sLines(cCommodity_Group)
                        dr("Option_Type") = sLines(cOption_Type)
                        ' Numeric fields go through Null2Dbl, so blank or unparsable text is
                        ' stored as 0 instead of throwing.
                        dr("Strike_Price") = Null2Dbl(sLines(cStrike_Price))
                        dr("Expiry_Date") = sLines(cExpiry_Date)
                        dr("Base_Price") = Null2Dbl(sLines(cBase_Price))
                        dr("Contract_Description") = sLines(cContract_Description)
                        dr("Quotation_Unit") = Null2Dbl(sLines(cQuotation_Unit))
                        dr("Quotation_Metric") = sLines(cQuotation_Metric)
                        dr("Unique_Identifier_of_Mapped_Auction_BUY_IN_CONTRACT") = Null2Dbl(sLines(cUnique_Identifier_of_Mapped_Auction_BUY_IN_CONTRACT))
                        dr("Unique_Identifier_of_Mapped_Auction_SELL_OUT_CONTRACT") = Null2Dbl(sLines(cUnique_Identifier_of_Mapped_Auction_SELL_OUT_CONTRACT))
                        dr("Reserved1") = sLines(cReserved1)
                        dr("Reserved2") = Null2Dbl(sLines(cReserved2))
                        dr("Tradable_Lot") = Null2Dbl(sLines(cTradable_Lot))
                        dr("Price_Tick") = Null2Dbl(sLines(cPrice_Tick))
                        dr("Near_Month_Contract") = Null2Dbl(sLines(cNear_Month_Contract))
                        dr("Far_Month_Contract") = Null2Dbl(sLines(cFar_Month_Contract))
                        dr("Contract_Start_Date") = sLines(cContract_Start_Date)
                        dr("Contract_End_Date") = sLines(cContract_End_Date)
                        dr("Tender_Start_Date") = sLines(cTender_Start_Date)
                        dr("Tender_End_Date") = sLines(cTender_End_Date)
                        dr("Delivery_Start_Date") = sLines(cDelivery_Start_Date)
                        dr("Delivery_End_Date") = sLines(cDelivery_End_Date)
                        dr("Expiry_Process_Date") = sLines(cExpiry_Process_Date)
                        dr("Margin_Indicator") = sLines(cMargin_Indicator)
                        dr("Regular_Buy_Margin") = Null2Dbl(sLines(cRegular_Buy_Margin))
                        dr("Regular_Sell_Margin") = Null2Dbl(sLines(cRegular_Sell_Margin))
                        dr("Additional_Buy_Margin") = Null2Dbl(sLines(cAdditional_Buy_Margin))
                        dr("Additional_Sell_Margin") = Null2Dbl(sLines(cAdditional_Sell_Margin))
                        dr("Tender_Buy_Margin") = Null2Dbl(sLines(cTender_Buy_Margin))
                        dr("Tender_Sell_Margin") = Null2Dbl(sLines(cTender_Sell_Margin))
                        dr("Delivery_Buy_Margin") = Null2Dbl(sLines(cDelivery_Buy_Margin))
                        dr("Delivery_Sell_Margin") = Null2Dbl(sLines(cDelivery_Sell_Margin))
                        dr("Limit_for_All_Client") = Null2Dbl(sLines(cLimit_for_All_Client))
                        dr("Limit_for_Only_All_Client") = Null2Dbl(sLines(cLimit_for_Only_All_Client))
                        dr("Limit_for_Only_All_Own") = Null2Dbl(sLines(cLimit_for_Only_All_Own))
                        dr("Limit_Per_Client") = Null2Dbl(sLines(cLimit_Per_Client))
                        dr("Limit_Per_Own_Account") = Null2Dbl(sLines(cLimit_Per_Own_Account))
                        dr("Spread_Benefit") = sLines(cSpread_Benefit)
                        dr("Record_Deleted") = sLines(cRecord_Deleted)
                        dr("Remarks") = sLines(cRemarks)
                        dr("Price_Numerator") = Null2Dbl(sLines(cPrice_Numerator))
                        dr("Price_Denominator") = Null2Dbl(sLines(cPrice_Denominator))
                        dr("General_Numerator") = Null2Dbl(sLines(cGeneral_Numerator))
                        dr("General_Denominator") = Null2Dbl(sLines(cGeneral_Denominator))
                        dr("Lot_Numerator") = Null2Dbl(sLines(cLot_Numerator))
                        dr("Lot_Denominator") = Null2Dbl(sLines(cLot_Denominator))
                        dt.Rows.Add(dr)
                     End If
                  End If
                  sLine = oRdr.ReadLine
               Loop

               ' A final progress update at the end-of-file position, so the progress display
               ' reaches its end even when the last line was not a multiple of nMod.
               RaiseEvent IncrementCounter(oRdr.BaseStream.Position)
               ' With no rows, neither the bulk copy nor the stored procedure runs. The table
               ' stays truncated, and the method still reports completion and returns True.
               If dt.Rows.Count > 0 Then
                  RaiseEvent EchoMsg("Updating Scripmaster to database")
                  oAdo.BulkCopy(dt, "MCXScripMaster", sConnectionString, 300, 500)
                  ' The procedure is built and run only after the bulk copy, so it runs with the
                  ' new rows already in MCXScripMaster.
                  oAdo.BuildNewSQLCommand("Proc_scripMasterUploadMCXCurr")
                  oAdo.ExecuteStoredProcedure(sConnectionString, Nothing)
                  ' Releases the rows held in memory once they are in the database.
                  dt.Clear()
                  RaiseEvent EchoMsg("Updated to database")
               End If
               oRdr.Close()
            End Using
            RaiseEvent UpdatingMasterComplete()
            Return True
         End If
         ' Reached only when the file is missing. The error event fires and the function returns
         ' False.
         RaiseEvent ErrorUpdatingMaster("Currency Master File not found")
      Catch ex As Exception
         ' Any exception from reading, parsing or the database calls ends up here. It is logged,
         ' the error event fires with an empty message, and the function returns False.
         ErrorLog(ex)
         RaiseEvent ErrorUpdatingMaster("")
      End Try

   End Function
   ''' <summary>
   ''' Converts a field to Double: "" gives 0 and "12.5" gives 12.5. Text that CDbl cannot parse,
   ''' such as "abc", is logged and also gives 0. CDbl parses using the current culture's number
   ''' format.
   ''' </summary>
   Private Function Null2Dbl(ByVal sval As String) As Double
      Dim dval As Double = 0
      Try
         If sval <> "" Then dval = CDbl(sval)
      Catch ex As Exception
         ErrorLog(ex)
      End Try
      Return dval
   End Function
End Class
