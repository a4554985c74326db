' Loads a comma-separated NSEL scrip master file into the NSELSCRIPMASTER table and then runs a
' stored procedure to carry the data onward. ReadNSELMaster first deletes expired 'X' rows from
' scripmaster and empties NSELSCRIPMASTER. It then parses each line by fixed field position into
' an in-memory DataTable, using Null2Dbl for numeric columns. It bulk-copies the table and calls
' Proc_scripMasterUploadNSEL. Progress and failures are reported only through the class's events,
' and the Boolean result is True only when the whole sequence finishes without an exception.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.IO
Imports ClassLibrary

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths

''' <summary>
''' Callers must handle the events declared below to see progress or errors, because ReadNSELMaster
''' never throws and reports failure only through ErrorUpdatingMaster and a False result.
''' </summary>
Public Class clsNSELMasterUpdate


    '******************************************************************************
    'Purpose    :Reads NSEL Scrip Master Flat File and populates Database tables
    '*******************************************************************************

Private Const cRecord_Type As Short = 0
''' <summary>
''' Zero-based positions of each field within a split line, from cRecord_Type at 0 through
''' cDelivery_Unit at 57. A line must therefore split into at least 58 fields, or indexing past the
''' end throws.
''' </summary>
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
    ''' UpdatingMasterStarted receives the file's byte length rather than a record count, and
    ''' IncrementCounter receives a byte position, so both report on the same byte scale.
    ''' </summary>
    Public Event UpdatingMasterStarted(iApproxRecs As Long)
    Public Event IncrementCounter(nVal As Long)
    Public Event UpdatingMasterComplete()
    Public Event ErrorUpdatingMaster(sMsg As String)
    Public Event EchoMsg(sMsg As String)


Public Function ReadNSELMaster(sFilePath As String, sConnectionString As String) As Boolean
    Dim sFields() As String
    Dim lcount As Long
    Dim sLine As String
    Dim oSRNSELScripMaster As System.IO.StreamReader
    Dim dtMasterUpload As DataTable
    Dim nIncrement As Integer
    Dim oADO As ClassLibrary.clsADO
    Dim sSQL As String
    Dim oDr As DataRow
    Dim oParam As Object
    
    Try
        lcount = 0
        If File.Exists(sFilePath) Then
            oSRNSELScripMaster = File.OpenText(sFilePath)

            Using oSRNSELScripMaster
                ' The first line of the file is read and discarded, so it is never parsed as a
                ' record.
                sLine = oSRNSELScripMaster.ReadLine
                
                oADO = New clsADO
                ' Expired rows are removed and NSELSCRIPMASTER is truncated before the file is
                ' parsed. If a later line fails, these deletions have already happened and nothing
                ' new is loaded.
                sSQL = "DELETE FROM scripmaster WHERE dbo.ntod(expiry) < getdate() and exchtype='X'"
                oADO.ExecuteNonQuery(sSQL, sConnectionString)

                'Create data table like databae
                oADO.ExecuteNonQuery("TRUNCATE TABLE NSELSCRIPMASTER", sConnectionString)

                ' WHERE 1=0 returns no rows, only the table's column schema, so new rows built
                ' from it match NSELSCRIPMASTER's columns for the bulk copy.
                sSQL = "SELECT * " & vbCrLf & " FROM NSELSCRIPMASTER WHERE 1=0"
                dtMasterUpload = oADO.GetDataTable(sSQL, sConnectionString)
                dtMasterUpload.TableName = "SCRIPMASTERNSEL"
                ' This second line is the first record processed, and its length also serves below
                ' as the typical line length for estimating progress steps.
                sLine = oSRNSELScripMaster.ReadLine
                
                
                RaiseEvent UpdatingMasterStarted(oSRNSELScripMaster.BaseStream.Length)
                'approx number of records
                nIncrement = oSRNSELScripMaster.BaseStream.Length \ Math.Max(Len(sLine), 1) \ 50 + 1
                Do While Not sLine Is Nothing
                    lcount = lcount + 1
                    If lcount Mod nIncrement = 0 Then
                        ' BaseStream.Position reflects the StreamReader's buffered reads, so it
                        ' advances in buffer-sized jumps rather than line by line.
                        RaiseEvent IncrementCounter(oSRNSELScripMaster.BaseStream.Position)
                    End If
                    If sLine <> "" Then
                        ' Fields are taken purely by position after a plain comma split, with no
                        ' quote handling.
                        sFields = Split(sLine, ",")
                        ' Lines whose contract code is blank or whitespace are skipped entirely
                        ' and produce no row.
                        If sFields(cContract_Code).Trim <> "" Then
                            oDr = dtMasterUpload.NewRow
                            oDr.Item("Record_Type") = sFields(cRecord_Type)
                            ' A blank Instrument_ID is stored as 0. Other text fields are assigned
                            ' as raw strings and converted by the DataRow to each column's type.
                            If sFields(cInstrument_ID) <> "" Then
                                oDr.Item("Instrument_ID") = sFields(cInstrument_ID)
                            Else
                                oDr.Item("Instrument_ID") = 0
                            End If
                            oDr.Item("Unique_Identifier") = sFields(cUnique_Identifier)
                            oDr.Item("Underlying_Unique") = sFields(cUnderlying_Unique)
                            oDr.Item("Contract_Code") = sFields(cContract_Code)
                            oDr.Item("Commodity_Asset") = sFields(cCommodity_Asset)
                            oDr.Item("Commodity_Group") = sFields(cCommodity_Group)
                            oDr.Item("Option_Type") = sFields(cOption_Type)
                            ' Numeric columns go through Null2Dbl, so a blank field becomes 0
                            ' rather than raising an error on conversion.
                            oDr.Item("Strike_Price") = Null2Dbl(sFields(cStrike_Price))
                            oDr.Item("Expiry_Date") = sFields(cExpiry_Date)
                            oDr.Item("Base_Price") = Null2Dbl(sFields(cBase_Price))
                            oDr.Item("Contract_Description") = sFields(cContract_Description)
                            oDr.Item("Quotation_Unit") = Null2Dbl(sFields(cQuotation_Unit))
                            oDr.Item("Quotation_Metric") = sFields(cQuotation_Metric)
                            oDr.Item("Unique_Identifier_of_Mapped_Auction_BUY_IN_CONTRACT") = Null2Dbl(sFields(cUnique_Identifier_of_Mapped_Auction_BUY_IN_CONTRACT))
                            oDr.Item("Unique_Identifier_of_Mapped_Auction_SELL_OUT_CONTRACT") = Null2Dbl(sFields(cUnique_Identifier_of_Mapped_Auction_SELL_OUT_CONTRACT))
                            oDr.Item("Reserved1") = sFields(cReserved1)
                            oDr.Item("Reserved2") = Null2Dbl(sFields(cReserved2))
                            oDr.Item("Tradable_Lot") = Null2Dbl(sFields(cTradable_Lot))
                            oDr.Item("Price_Tick") = Null2Dbl(sFields(cPrice_Tick))
                            oDr.Item("Near_Month_Contract") = Null2Dbl(sFields(cNear_Month_Contract))
                            oDr.Item("Far_Month_Contract") = Null2Dbl(sFields(cFar_Month_Contract))
                            oDr.Item("Contract_Start_Date") = sFields(cContract_Start_Date)
                            oDr.Item("Contract_End_Date") = sFields(cContract_End_Date)
                            oDr.Item("Tender_Start_Date") = sFields(cTender_Start_Date)
                            oDr.Item("Tender_End_Date") = sFields(cTender_End_Date)
                            oDr.Item("Delivery_Start_Date") = sFields(cDelivery_Start_Date)
                            oDr.Item("Delivery_End_Date") = sFields(cDelivery_End_Date)
                            oDr.Item("Expiry_Process_Date") = sFields(cExpiry_Process_Date)
                            oDr.Item("Margin_Indicator") = sFields(cMargin_Indicator)
                            oDr.Item("Regular_Buy_Margin") = Null2Dbl(sFields(cRegular_Buy_Margin))
                            oDr.Item("Regular_Sell_Margin") = Null2Dbl(sFields(cRegular_Sell_Margin))
                            oDr.Item("Additional_Buy_Margin") = Null2Dbl(sFields(cAdditional_Buy_Margin))
                            oDr.Item("Additional_Sell_Margin") = Null2Dbl(sFields(cAdditional_Sell_Margin))
                            oDr.Item("Tender_Buy_Margin") = Null2Dbl(sFields(cTender_Buy_Margin))
                            oDr.Item("Tender_Sell_Margin") = Null2Dbl(sFields(cTender_Sell_Margin))
                            oDr.Item("Delivery_Buy_Margin") = Null2Dbl(sFields(cDelivery_Buy_Margin))
                            oDr.Item("Delivery_Sell_Margin") = Null2Dbl(sFields(cDelivery_Sell_Margin))
                            oDr.Item("Limit_for_All_Client") = Null2Dbl(sFields(cLimit_for_All_Client))
                            oDr.Item("Limit_for_Only_All_Client") = Null2Dbl(sFields(cLimit_for_Only_All_Client))
                            oDr.Item("Limit_for_Only_All_Own") = Null2Dbl(sFields(cLimit_for_Only_All_Own))
                            oDr.Item("Limit_Per_Client") = Null2Dbl(sFields(cLimit_Per_Client))
                            oDr.Item("Limit_Per_Own_Account") = Null2Dbl(sFields(cLimit_Per_Own_Account))
                            oDr.Item("Spread_Benefit") = sFields(cSpread_Benefit)
                            oDr.Item("Record_Deleted") = sFields(cRecord_Deleted)
                            oDr.Item("Remarks") = sFields(cRemarks)
                            oDr.Item("Price_Numerator") = Null2Dbl(sFields(cPrice_Numerator))
                            oDr.Item("Price_Denominator") = Null2Dbl(sFields(cPrice_Denominator))
                            oDr.Item("General_Numerator") = Null2Dbl(sFields(cGeneral_Numerator))
                            oDr.Item("General_Denominator") = Null2Dbl(sFields(cGeneral_Denominator))
                            oDr.Item("Lot_Numerator") = Null2Dbl(sFields(cLot_Numerator))
                            oDr.Item("Lot_Denominator") = Null2Dbl(sFields(cLot_Denominator))
                            oDr.Item("Decimal_Locator") = Null2Dbl(sFields(cDecimal_Locator))
                            oDr.Item("Block_Deal") = Null2Dbl(sFields(cBlock_Deal))
                            oDr.Item("Currency_Code") = sFields(cCurrency_Code)
                            oDr.Item("Reserved3") = sFields(cReserved3)
                            oDr.Item("Delivery_Weight") = Null2Dbl(sFields(cDelivery_Weight))
                            oDr.Item("Delivery_Unit") = sFields(cDelivery_Unit)

                            dtMasterUpload.Rows.Add(oDr)
                        End If
                    End If
                    sLine = oSRNSELScripMaster.ReadLine
                Loop
                ' A final progress event reports the end-of-file position, so listeners reach the
                ' total length even when the line count is not a multiple of nIncrement.
                RaiseEvent IncrementCounter(oSRNSELScripMaster.BaseStream.Position)
                ' The bulk copy and the stored procedure run only when at least one row was
                ' parsed. An input file with no usable records leaves NSELSCRIPMASTER empty after
                ' the truncate.
                If dtMasterUpload.Rows.Count > 0 Then
                    RaiseEvent EchoMsg("Updating Scripmaster to database")
                    oADO.BulkCopy(dtMasterUpload, "NSELScripMaster", sConnectionString, 300, 500)

                    'Do Contract Code Mapping and mark
                    'expired,cm,cds,dx,mcx false to y
                    oADO.BuildNewSQLCommand("Proc_scripMasterUploadNSEL")
                    oADO.ExecuteStoredProcedure(sConnectionString, oParam)
                    dtMasterUpload.Clear()
                    RaiseEvent EchoMsg("Updated to database")
                End If
                oSRNSELScripMaster.Close()
            End Using
            RaiseEvent UpdatingMasterComplete()
            ' The function returns True only when this line is reached. A missing file or any
            ' exception leaves the default False.
            ReadNSELMaster = True
        Else
            ' A missing file raises this event and returns False before any database statement is
            ' executed.
            RaiseEvent ErrorUpdatingMaster("NSEL Scrip Master File not found")
        End If


    Catch ex As Exception
        ' Any exception, including a short line or a database failure, is logged and reported with
        ' an empty message. The partially built table is never written.
        ErrorLog(ex)
        RaiseEvent ErrorUpdatingMaster("")
    End Try
End Function

''' <summary>
''' Converts a text field to Double, returning 0 for an empty string. For example, "12.5" gives 12.5
''' and "" gives 0.
''' </summary>
Private Function Null2Dbl(sval As String) As Double

    Try
        ' The result is set to 0 first, so if CDbl throws on non-numeric text the exception is
        ' logged here and 0 is returned, without aborting the caller's load.
        Null2Dbl = 0
        If sval <> "" Then
            Null2Dbl = CDbl(sval)
        End If

    Catch ex As Exception
        ErrorLog(ex)
    End Try
End Function

End Class
