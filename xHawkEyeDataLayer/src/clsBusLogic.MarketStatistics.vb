' Runs market-statistics and position-summary stored procedures and hands each result table back
' inside a FuncResponse. Every public function follows one pattern. A fresh clsADO is given a
' procedure name, input parameters copied from the request structure are attached,
' GetDataTableFromSP runs the procedure on ConnectionString, and the returned DataTable is
' inspected. A table with rows comes back with bStatus True. An empty table or Nothing comes back
' with bStatus False and a message, and any exception is passed to ErrorLog and turned into a
' failure response. The functions keep no state between calls apart from ConnectionString and
' ErrorLog, so they can be called in any order.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Data
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure


Imports ClassLibrary
Imports xHawkEyeStructures.mdlStructures


Partial Public Class clsBusLogic
    Inherits clsLimit


    ''' <summary>
    ''' Returns the stock trends table for the request's Exchange and InstrumentName. It also passes
    ''' iExpiry and iNoOfRecords to the procedure named by g_SP_PROC_StockTrends.
    ''' </summary>
    Public Function GetStockTrendsData(StMktReq As stMktStatisicsRequest) As FuncResponse
        Try
            Dim dtTable As DataTable
            ' A new clsADO is created on every call, so no command or parameter list is carried
            ' over from one function to the next.
            Dim Ado As New clsADO
            ' Res collects the outcome and is returned on every path except the Catch, which
            ' builds its own FuncResponse.
            Dim Res As New FuncResponse
            ' The command is built before any AddParameterToSQLCommand call, and every function in
            ' this file keeps that order.
            Ado.BuildNewSQLCommand(g_SP_PROC_StockTrends)
            ' Trim is called on Exchange and InstrumentName, so surrounding spaces are dropped
            ' before sending: " ABC " reaches @Exchange as "ABC". A Nothing field throws
            ' NullReferenceException here, which the Catch turns into the failure response.
            Ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@Exchange", StMktReq.Exchange.Trim(), ParameterDirection.Input)
            Ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@GrpSeries", StMktReq.InstrumentName.Trim(), ParameterDirection.Input)
            ' @Trends is filled from the request's iExpiry field and sent as BigInt, while
            ' @GrpSeries takes InstrumentName. A caller wanting a different trend value must set
            ' iExpiry.
            Ado.AddParameterToSQLCommand(SqlDbType.BigInt, "@Trends", StMktReq.iExpiry, ParameterDirection.Input)
            Ado.AddParameterToSQLCommand(SqlDbType.Int, "@NoOfRecords", StMktReq.iNoOfRecords, ParameterDirection.Input)
            ' GetDataTableFromSP runs the procedure on ConnectionString. The checks below treat a
            ' Nothing result and a table with no rows as two separate failure cases with different
            ' messages.
            dtTable = Ado.GetDataTableFromSP(ConnectionString)
            ' bStatus is preset to False so that the Nothing branch, which sets only Msg, still
            ' reports failure.
            Res.bStatus = False
            If Not IsNothing(dtTable) Then
                ' In Visual Basic, Not binds more loosely than <, so this reads Not (Count < 1)
                ' and is true for one or more rows. With 3 rows the result is bStatus True, an
                ' empty Msg and the table in oRetObject. With 0 rows it is bStatus False and the
                ' Not found message.
                If Not dtTable.Rows.Count < 1 Then
                    Res.bStatus = True
                    ' An empty Msg marks success, so callers that display Msg show nothing on the
                    ' success path.
                    Res.Msg = ""
                    Res.oRetObject = dtTable
                Else
                    Res.bStatus = False
                    Res.Msg = " Stock Trends Data Not found"
                End If
            Else
                ' oRetObject is not assigned on either failure path, so callers must test bStatus
                ' before reading it.
                Res.Msg = " Unable to get Stock Trends Data"
            End If
            Return Res
        Catch ex As Exception
            ' Any exception, whether from Trim on a Nothing field or from the database call, is
            ' logged here and not rethrown. The caller only sees bStatus False and the fixed
            ' message.
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Stock Trends Data"}
        End Try
    End Function

    Public Function GetMarketGainersLosers(StMktReq As stMktStatisicsRequest) As FuncResponse
        Try
            Dim dtTable As DataTable
            Dim Ado As New clsADO
            Dim Res As New FuncResponse
            Ado.BuildNewSQLCommand(g_sp_PROC_MarketGainersLosers)
            Ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@Exchange", StMktReq.Exchange.Trim(), ParameterDirection.Input)
            Ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@Series", StMktReq.InstrumentName.Trim(), ParameterDirection.Input)
            Ado.AddParameterToSQLCommand(SqlDbType.Int, "@NoOfRecords", StMktReq.iNoOfRecords, ParameterDirection.Input)
            ' The same Nothing-versus-empty handling applies: 0 rows yields the Not found message,
            ' and a Nothing table yields the Unable to get message.
            dtTable = Ado.GetDataTableFromSP(ConnectionString)
            Res.bStatus = False
            If Not IsNothing(dtTable) Then
                If Not dtTable.Rows.Count < 1 Then
                    Res.bStatus = True
                    Res.Msg = ""
                    Res.oRetObject = dtTable
                Else
                    Res.bStatus = False
                    Res.Msg = " Market Gainers and Losers Data not Found"
                End If
            Else
                Res.Msg = " Unable to get Market Gainers and Losers Data"
            End If
            Return Res
        Catch ex As Exception
            ErrorLog(ex)

            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Market Gainers and Losers Data"}
        End Try
    End Function

    Public Function GetStocksHighLowData(StMktReq As stMktStatisicsRequest) As FuncResponse
        Try
            Dim dtTable As DataTable
            Dim Ado As New clsADO
            Dim Res As New FuncResponse
            Ado.BuildNewSQLCommand(g_SP_PROC_StocksHighLow)
            Ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@Exchange", StMktReq.Exchange.Trim(), ParameterDirection.Input)
            Ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@GrpSeries", StMktReq.InstrumentName.Trim(), ParameterDirection.Input)
            Ado.AddParameterToSQLCommand(SqlDbType.Int, "@NoOfRecords", StMktReq.iNoOfRecords, ParameterDirection.Input)
            dtTable = Ado.GetDataTableFromSP(ConnectionString)
            Res.bStatus = False
            If Not IsNothing(dtTable) Then
                ' One row is enough for success; any count of 1 or more puts the whole table in
                ' oRetObject.
                If Not dtTable.Rows.Count < 1 Then
                    Res.bStatus = True
                    Res.Msg = ""
                    Res.oRetObject = dtTable
                Else
                    Res.bStatus = False
                    Res.Msg = " Stocks High Low Data Not found"
                End If
            Else
                Res.Msg = " Unable to get Stocks High Low Data"
            End If
            Return Res
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Stocks High Low Data"}
        End Try
    End Function


    ''' <summary>
    ''' Takes no request and attaches no parameters, so the command goes to GetDataTableFromSP with
    ''' only the procedure name set. The result handling is identical to the request-based
    ''' functions.
    ''' </summary>
    Public Function GetCircuitFilterSummary() As FuncResponse
        Try
            Dim dtTable As DataTable
            Dim Ado As New clsADO
            Dim Res As New FuncResponse
            Ado.BuildNewSQLCommand(g_sp_PROC_CircuitFilterSummary)
            ' Without inputs, nothing in this function can throw before the database call; an
            ' exception can only come from clsADO or the procedure run.
            dtTable = Ado.GetDataTableFromSP(ConnectionString)
            Res.bStatus = False
            If Not IsNothing(dtTable) Then
                If Not dtTable.Rows.Count < 1 Then
                    Res.bStatus = True
                    Res.Msg = ""
                    Res.oRetObject = dtTable
                Else
                    Res.bStatus = False
                    Res.Msg = " Circuit Filter Summary Data Not found"
                End If
            Else
                Res.Msg = " Unable to get Circuit Filter Summary"
            End If
            Return Res
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Circuit Filter Summary Data"}
        End Try
    End Function


    ''' <summary>
    ''' Parameterless like GetCircuitFilterSummary. It runs g_sp_PROC_InvestorCategorywiseTurnover
    ''' and returns its table when it has rows.
    ''' </summary>
    Public Function GetInvestorCategorywiseTurnover() As FuncResponse
        Try
            Dim dtTable As DataTable
            Dim Ado As New clsADO
            Dim Res As New FuncResponse
            Ado.BuildNewSQLCommand(g_sp_PROC_InvestorCategorywiseTurnover)
            dtTable = Ado.GetDataTableFromSP(ConnectionString)
            Res.bStatus = False
            If Not IsNothing(dtTable) Then
                If Not dtTable.Rows.Count < 1 Then
                    Res.bStatus = True
                    Res.Msg = ""
                    Res.oRetObject = dtTable
                Else
                    Res.bStatus = False
                    Res.Msg = "  Investor Categorywise Turnover Data Not found"
                End If
            Else
                Res.Msg = " Unable to get  Investor Categorywise Turnover"
            End If
            Return Res
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get  Investor Categorywise Turnover Data"}
        End Try
    End Function


    ''' <summary>
    ''' Parameterless; the trading highlights table from g_sp_PROC_TradingHighlights is returned as
    ''' is in oRetObject.
    ''' </summary>
    Public Function GetTradingHighlights() As FuncResponse
        Try
            Dim dtTable As DataTable
            Dim Ado As New clsADO
            Dim Res As New FuncResponse
            Ado.BuildNewSQLCommand(g_sp_PROC_TradingHighlights)
            dtTable = Ado.GetDataTableFromSP(ConnectionString)
            Res.bStatus = False
            If Not IsNothing(dtTable) Then
                If Not dtTable.Rows.Count < 1 Then
                    Res.bStatus = True
                    Res.Msg = ""
                    Res.oRetObject = dtTable
                Else
                    Res.bStatus = False
                    Res.Msg = "  Trading  Highlights Data Not found"
                End If
            Else
                Res.Msg = " Unable to get  Trading  Highlights"
            End If
            Return Res
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Trading Highlights Data"}
        End Try
    End Function

    Public Function GetMarketBulkDeals() As FuncResponse
        Try
            Dim dtTable As DataTable
            Dim Ado As New clsADO
            Dim Res As New FuncResponse
            Ado.BuildNewSQLCommand(g_sp_PROC_MarketBulkDeals)
            dtTable = Ado.GetDataTableFromSP(ConnectionString)
            Res.bStatus = False
            If Not IsNothing(dtTable) Then
                If Not dtTable.Rows.Count < 1 Then
                    Res.bStatus = True
                    Res.Msg = ""
                    Res.oRetObject = dtTable
                Else
                    Res.bStatus = False
                    Res.Msg = "  Market Bulk Deals Data Not found"
                End If
            Else
                Res.Msg = " Unable to get  Market Bulk Deals"
            End If
            Return Res
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Market Bulk Deals Data"}
        End Try
    End Function

    ''' <summary>
    ''' Same shape as GetMarketBulkDeals, but it runs g_sp_PROC_MarketBlockDeals; it has its own
    ''' messages so callers can tell the two apart by Msg.
    ''' </summary>
    Public Function GetMarketBlockDeals() As FuncResponse
        Try
            Dim dtTable As DataTable
            Dim Ado As New clsADO
            Dim Res As New FuncResponse
            Ado.BuildNewSQLCommand(g_sp_PROC_MarketBlockDeals)
            dtTable = Ado.GetDataTableFromSP(ConnectionString)
            Res.bStatus = False
            If Not IsNothing(dtTable) Then
                If Not dtTable.Rows.Count < 1 Then
                    Res.bStatus = True
                    Res.Msg = ""
                    Res.oRetObject = dtTable
                Else
                    Res.bStatus = False
                    Res.Msg = "  Market Block Deals Data Not found"
                End If
            Else
                Res.Msg = " Unable to get  Market Block Deals"
            End If
            Return Res
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Market Block Deals Data"}
        End Try
    End Function

    ''' <summary>
    ''' Runs g_sp_PROC_MCXNSESummary for one login. LoginID is trimmed and must not be Nothing, or
    ''' the Catch returns the failure message.
    ''' </summary>
    Public Function GetNSEMCXSummaryDetails(stReq As stClientPosnRequestNew) As FuncResponse
        Try
            Dim dtTable As DataTable
            Dim Ado As New clsADO
            Dim Res As New FuncResponse
            Ado.BuildNewSQLCommand(g_sp_PROC_MCXNSESummary)
            Ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim(), ParameterDirection.Input)
            dtTable = Ado.GetDataTableFromSP(ConnectionString)
            Res.bStatus = False
            If Not IsNothing(dtTable) Then
                If Not dtTable.Rows.Count < 1 Then
                    Res.bStatus = True
                    Res.Msg = ""
                    Res.oRetObject = dtTable
                Else
                    Res.bStatus = False
                    Res.Msg = " NSE-MCX  Data Not found"
                End If
            Else
                Res.Msg = " Unable to get NSE-MCX Details"
            End If
            Return Res
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process  NSE-MCX Details "}
        End Try
    End Function

    ''' <summary>
    ''' Matches GetNSEMCXSummaryDetails except for the procedure, which is given as the literal
    ''' "Proc_NseBseSummary" rather than a g_sp constant. Renaming that procedure in the database
    ''' means editing this string.
    ''' </summary>
    Public Function GetNSEBSESummary(stReq As stClientPosnRequestNew) As FuncResponse
        Try
            Dim dtTable As DataTable
            Dim Ado As New clsADO
            Dim Res As New FuncResponse
            ' Because the name is a literal here, searching the g_sp constants will not find this
            ' procedure.
            Ado.BuildNewSQLCommand("Proc_NseBseSummary")
            Ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim(), ParameterDirection.Input)
            dtTable = Ado.GetDataTableFromSP(ConnectionString)
            Res.bStatus = False
            If Not IsNothing(dtTable) Then
                If Not dtTable.Rows.Count < 1 Then
                    Res.bStatus = True
                    Res.Msg = ""
                    Res.oRetObject = dtTable
                Else
                    Res.bStatus = False
                    Res.Msg = " NSE-BSE  Data Not found"
                End If
            Else
                Res.Msg = " Unable to get NSE-BSE Details"
            End If
            Return Res
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process  NSE-BSE Details "}
        End Try
    End Function

    ''' <summary>
    ''' Takes ClientPosnRequest instead of stClientPosnRequestNew. It narrows the MCX-NSE summary to
    ''' one client by sending the trimmed ClientCode together with LoginID, so both fields must be
    ''' set.
    ''' </summary>
    Public Function GetNSEMCXSummaryDetailsResponse(stReq As ClientPosnRequest) As FuncResponse
        Try
            Dim dtTable As DataTable
            Dim Ado As New clsADO
            Dim Res As New FuncResponse
            Ado.BuildNewSQLCommand(g_sp_PROC_MCXNSESummaryDetails)
            Ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stReq.ClientCode.Trim(), ParameterDirection.Input)
            Ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim(), ParameterDirection.Input)
            dtTable = Ado.GetDataTableFromSP(ConnectionString)
            Res.bStatus = False
            If Not IsNothing(dtTable) Then
                If Not dtTable.Rows.Count < 1 Then
                    Res.bStatus = True
                    Res.Msg = ""
                    Res.oRetObject = dtTable
                Else
                    Res.bStatus = False
                    Res.Msg = "   NSE-MCX Summary Data Not found"
                End If
            Else
                Res.Msg = " Unable to get NSE-MCX Summary Details"
            End If
            Return Res
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process  NSE-MCX Summary Details "}
        End Try
    End Function

    ''' <summary>
    ''' Mirrors GetNSEMCXSummaryDetailsResponse for the NSE-BSE side. It passes ClientCode and
    ''' LoginID to the literal procedure "Proc_CurrCombinedClPosition".
    ''' </summary>
    Public Function GetNSEBSESummaryDetailsResponse(stReq As ClientPosnRequest) As FuncResponse
        Try
            Dim dtTable As DataTable
            Dim Ado As New clsADO
            Dim Res As New FuncResponse
            Ado.BuildNewSQLCommand("Proc_CurrCombinedClPosition")
            Ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stReq.ClientCode.Trim(), ParameterDirection.Input)
            Ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim(), ParameterDirection.Input)
            dtTable = Ado.GetDataTableFromSP(ConnectionString)
            Res.bStatus = False
            If Not IsNothing(dtTable) Then
                If Not dtTable.Rows.Count < 1 Then
                    Res.bStatus = True
                    Res.Msg = ""
                    Res.oRetObject = dtTable
                Else
                    Res.bStatus = False
                    Res.Msg = "   NSE-BSE Summary Details Not found"
                End If
            Else
                Res.Msg = " Unable to get NSE-BSE Summary Details"
            End If
            Return Res
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process  NSE-BSE Summary Details "}
        End Try
    End Function


    Public Function GetLiveMarketBulkDeals(stReq As stClientPosnRequestNew) As FuncResponse
        Try
            Dim dtTable As DataTable
            Dim Ado As New clsADO
            Dim Res As New FuncResponse
            Ado.BuildNewSQLCommand(g_sp_PROC_LiveMarketBulkDeals)
            Ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim(), ParameterDirection.Input)
            ' Only LoginID is trimmed; the three SmallInt values go as they are, and Option Strict
            ' Off allows their conversion without an explicit cast.
            Ado.AddParameterToSQLCommand(SqlDbType.SmallInt, "@BSE", stReq.MyClients, ParameterDirection.Input)
            Ado.AddParameterToSQLCommand(SqlDbType.SmallInt, "@NSE", stReq.MyClients1, ParameterDirection.Input)
            Ado.AddParameterToSQLCommand(SqlDbType.SmallInt, "@Filter", stReq.Filter, ParameterDirection.Input)
            dtTable = Ado.GetDataTableFromSP(ConnectionString)
            Res.bStatus = False
            If Not IsNothing(dtTable) Then
                If Not dtTable.Rows.Count < 1 Then
                    Res.bStatus = True
                    Res.Msg = ""
                    Res.oRetObject = dtTable
                Else
                    Res.bStatus = False
                    Res.Msg = "  Live Market Bulk Deals Data Not found"
                End If
            Else
                Res.Msg = " Unable to get Live Market Bulk Deals"
            End If
            Return Res
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Live Market Bulk Deals Data"}
        End Try
    End Function

    Public Function GetNakedShortCashData(ByVal stClPosnReq As ClientPositionDataRequest) As FuncResponse
        Try
            Dim dtTable As DataTable
            Dim Ado As New clsADO
            Dim Res As New FuncResponse
            Ado.BuildNewSQLCommand(g_SP_PROC_NakedshortCash)
            Ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClPosnReq.LoginID.Trim(), ParameterDirection.Input)
            ' IsBod is the only switch this function sends besides LoginID, so it is the one value
            ' that changes the result set for a given login.
            Ado.AddParameterToSQLCommand(SqlDbType.SmallInt, "@IsBOD", stClPosnReq.IsBod, ParameterDirection.Input)
            dtTable = Ado.GetDataTableFromSP(ConnectionString)
            Res.bStatus = False
            If Not IsNothing(dtTable) Then
                If Not dtTable.Rows.Count < 1 Then
                    Res.bStatus = True
                    Res.Msg = ""
                    Res.oRetObject = dtTable
                Else
                    Res.bStatus = False
                    Res.Msg = " Naked Short Cash Data Not found "
                End If
            Else
                Res.Msg = " Unable to Get Naked Short Cash Data."
            End If
            Return Res
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process Get Shortage Report Data."}
        End Try
    End Function

    Public Function GetNakedShortFNOData(ByVal stClPosnReq As ClientPosnRequest) As FuncResponse
        Try
            Dim dtTable As DataTable
            Dim Ado As New clsADO
            Dim Res As New FuncResponse
            Ado.BuildNewSQLCommand(g_SP_PROC_NakedshortFNO)

            Ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClPosnReq.LoginID.Trim(), ParameterDirection.Input)
            ' ClientCode is trimmed like LoginID, so both must be non-Nothing; the scrip name
            ' travels in this field.
            Ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripName", stClPosnReq.ClientCode.Trim(), ParameterDirection.Input)
            Ado.AddParameterToSQLCommand(SqlDbType.BigInt, "@Expiry", stClPosnReq.Expiry, ParameterDirection.Input)
            Ado.AddParameterToSQLCommand(SqlDbType.Int, "@ContractType", stClPosnReq.DataWithZero, ParameterDirection.Input)
            Ado.AddParameterToSQLCommand(SqlDbType.Int, "@LongShort", stClPosnReq.Filter, ParameterDirection.Input)
            Ado.AddParameterToSQLCommand(SqlDbType.Int, "@ExpiryOption", stClPosnReq.Filter1, ParameterDirection.Input)
            dtTable = Ado.GetDataTableFromSP(ConnectionString)
            Res.bStatus = False
            If Not IsNothing(dtTable) Then
                If Not dtTable.Rows.Count < 1 Then
                    Res.bStatus = True
                    Res.Msg = ""
                    Res.oRetObject = dtTable
                Else
                    Res.bStatus = False
                    Res.Msg = " Naked Short FNO Data Not found "
                End If
            Else
                Res.Msg = " Unable to Get Naked Short FNO Data."
            End If
            Return Res
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process Get Naked Short FNO Data."}
        End Try
    End Function


    ''' <summary>
    ''' Sends exactly the same parameters from the same fields as GetNakedShortFNOData and differs
    ''' only in the g_SP_PROC_NakedshortMCXSXFNO procedure. Its messages are identical to that
    ''' function's, so Msg alone does not show which of the two produced a result.
    ''' </summary>
    Public Function GetNakedShortMCXSXFNOData(ByVal stClPosnReq As ClientPosnRequest) As FuncResponse
        Try
            Dim dtTable As DataTable
            Dim Ado As New clsADO
            Dim Res As New FuncResponse
            Ado.BuildNewSQLCommand(g_SP_PROC_NakedshortMCXSXFNO)

            Ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClPosnReq.LoginID.Trim(), ParameterDirection.Input)
            Ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripName", stClPosnReq.ClientCode.Trim(), ParameterDirection.Input)
            Ado.AddParameterToSQLCommand(SqlDbType.BigInt, "@Expiry", stClPosnReq.Expiry, ParameterDirection.Input)
            Ado.AddParameterToSQLCommand(SqlDbType.Int, "@ContractType", stClPosnReq.DataWithZero, ParameterDirection.Input)
            Ado.AddParameterToSQLCommand(SqlDbType.Int, "@LongShort", stClPosnReq.Filter, ParameterDirection.Input)
            Ado.AddParameterToSQLCommand(SqlDbType.Int, "@ExpiryOption", stClPosnReq.Filter1, ParameterDirection.Input)
            ' Results follow the shared rule: one or more rows gives bStatus True with the table
            ' in oRetObject, and anything else gives bStatus False.
            dtTable = Ado.GetDataTableFromSP(ConnectionString)
            Res.bStatus = False
            If Not IsNothing(dtTable) Then
                If Not dtTable.Rows.Count < 1 Then
                    Res.bStatus = True
                    Res.Msg = ""
                    Res.oRetObject = dtTable
                Else
                    Res.bStatus = False
                    Res.Msg = " Naked Short FNO Data Not found "
                End If
            Else
                Res.Msg = " Unable to Get Naked Short FNO Data."
            End If
            Return Res
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process Get Naked Short FNO Data."}
        End Try
    End Function

End Class
