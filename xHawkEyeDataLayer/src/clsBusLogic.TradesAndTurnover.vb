' Reads trade, turnover and related report data for the business-logic layer and hands each result
' back wrapped in a FuncResponse. Nearly every method follows the same path: create a clsADO
' helper, name a stored procedure, add trimmed input parameters, run it against the inherited
' ConnectionString, and turn the returned DataTable into a status, a message and the table itself.
' GetTotalTrades is the one method that builds inline SQL and runs it through GetDataTable instead
' of a stored procedure. No state is shared between calls, because each method makes its own
' clsADO. Any exception is passed to ErrorLog and turned into a failure response rather than
' thrown to the caller.
Imports ClassLibrary.mdlStructure
Imports ClassLibrary
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlLicence
Imports System.Data.SqlClient
Imports xHawkEyeStructures

Partial Public Class clsBusLogic
    Inherits clsLimit

#Region "Trades"

    Public Function GetTradesSLBMData(ByVal sLoginID As String, ByVal sType As String) As FuncResponse
        Dim FR As FuncResponse
        Dim dt As DataTable
        Dim DataADO As clsADO
        Try
            ' Starting from False means every path that does not reach the row check below returns
            ' failure.
            FR = New FuncResponse With {.bStatus = False}
            DataADO = New clsADO
            DataADO.BuildNewSQLCommand("PROC_SLBMTradesData")
            DataADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", sLoginID.Trim, ParameterDirection.Input)
            DataADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Type", sType.Trim, ParameterDirection.Input)
            ' All parameters are added before this call, which runs the prepared command against
            ' the inherited ConnectionString.
            dt = DataADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                ' Only a non-empty table counts as success. For example, a table with 0 rows
                ' yields bStatus False with the no-data message, so callers can tell "nothing
                ' found" from "query failed" by Msg alone.
                If dt.Rows.Count >= 1 Then
                    FR.Msg = ""
                    FR.bStatus = True
                    FR.oRetObject = dt
                Else
                    FR.Msg = "No Trades Data found "
                End If
            Else
                FR.Msg = "Unable to process Trades Data"
            End If
            DataADO = Nothing
            Return FR
        Catch ex As Exception
            ' The exception is logged and not rethrown, so callers see only bStatus False and a
            ' fixed message, never the original error.
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Trades Request"}
        End Try
    End Function

    ''' <summary>
    ''' Runs the all-trades update procedure for one order or trade number, identified together with
    ''' dealer, segment and login. Unlike the fetch methods, success here means only that the
    ''' procedure returned a table at all. An empty table still gives bStatus True, and nothing is
    ''' placed in oRetObject.
    ''' </summary>
    Public Function GetTradesDataUpdate(ByVal sOrdTrdNo As String, ByVal sSeg As String, ByVal sDealerID As String, ByVal sLoginID As String) As FuncResponse
        Dim FR As FuncResponse
        Dim DataADO As clsADO
        Try
            FR = New FuncResponse With {.bStatus = False}
            DataADO = New clsADO
            DataADO.BuildNewSQLCommand(g_SP_PROC_AllTradesDataUpdate)
            DataADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", sLoginID.Trim, ParameterDirection.Input)
            DataADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@OrdTrdNo", sOrdTrdNo.Trim, ParameterDirection.Input)
            DataADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@DealerId", sDealerID.Trim, ParameterDirection.Input)
            DataADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", sSeg.Trim, ParameterDirection.Input)

            ' Not IsNothing collapses the result to a Boolean and the table itself is dropped, so
            ' any rows the procedure returns are not visible to the caller.
            FR.bStatus = Not IsNothing(DataADO.GetDataTableFromSP(ConnectionString))

            Return FR
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Trades Request"}
        End Try
    End Function

    ''' <summary>
    ''' Variant of GetTradesDataUpdate keyed by client code, dealer and sales person instead of
    ''' order number and segment. It keeps the same rule that any non-Nothing table counts as
    ''' success.
    ''' </summary>
    Public Function GetTradesDataUpdateNew(ByVal sClientCodeID As String, ByVal sDealerID As String, ByVal sSalesPerson As String) As FuncResponse
        Dim FR As FuncResponse
        Dim DataADO As clsADO
        Try
            FR = New FuncResponse With {.bStatus = False}
            DataADO = New clsADO
            DataADO.BuildNewSQLCommand(g_SP_PROC_AllTradesDataUpdateNew)
            DataADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", sClientCodeID.Trim, ParameterDirection.Input)
            DataADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@DealerId", sDealerID.Trim, ParameterDirection.Input)
            DataADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@SalesPerson", sSalesPerson.Trim, ParameterDirection.Input)

            FR.bStatus = Not IsNothing(DataADO.GetDataTableFromSP(ConnectionString))

            Return FR
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Trades Request"}
        End Try
    End Function

    Public Function GetMCXSXTradesData(ByVal sLoginID As String, ByVal sType As String) As FuncResponse
        Dim FR As FuncResponse
        Dim dt As DataTable
        Dim DataADO As clsADO
        Try
            FR = New FuncResponse With {.bStatus = False}
            DataADO = New clsADO
            DataADO.BuildNewSQLCommand(g_SP_PROC_AllMCXSXTradesData)
            DataADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", sLoginID.Trim, ParameterDirection.Input)
            DataADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Type", sType.Trim, ParameterDirection.Input)
            dt = DataADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(dt) Then
                ' One row is enough for success; the whole table, however many rows it has, is
                ' passed back in oRetObject.
                If dt.Rows.Count >= 1 Then
                    FR.Msg = ""
                    FR.bStatus = True
                    FR.oRetObject = dt

                Else
                    FR.Msg = "No Trades Data found "
                End If
            Else
                FR.Msg = "Unable to process Trades Data"
            End If

            DataADO = Nothing
            Return FR
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Trades Request"}
        End Try
    End Function
    ''' <summary>
    ''' Same fetch pattern over the procedure named by g_SP_PROC_AllIpstaTradesData. Its messages
    ''' are identical to the other trade fetches, so a caller can't tell from Msg which of these
    ''' fetches produced it.
    ''' </summary>
    Public Function GetIpstaTradesData(ByVal sLoginID As String, ByVal sType As String) As FuncResponse
        Dim FR As FuncResponse
        Dim dt As DataTable
        Dim DataADO As clsADO
        Try
            FR = New FuncResponse With {.bStatus = False}
            DataADO = New clsADO
            DataADO.BuildNewSQLCommand(g_SP_PROC_AllIpstaTradesData)
            DataADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", sLoginID.Trim, ParameterDirection.Input)
            DataADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Type", sType.Trim, ParameterDirection.Input)
            dt = DataADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    FR.Msg = ""
                    FR.bStatus = True
                    FR.oRetObject = dt

                Else
                    FR.Msg = "No Trades Data found "
                End If
            Else
                FR.Msg = "Unable to process Trades Data"
            End If

            DataADO = Nothing
            Return FR
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Trades Request"}
        End Try
    End Function

    ' New Customertrades
    Public Function GetCustTradesData(ByVal CustCode As String, ByVal sBranch As String, ByVal sSegType As String) As FuncResponse
        ' Fetches trades for one customer code within a branch and segment type. Unlike the
        ' login-keyed fetches above, the three inputs are passed without Trim, so surrounding
        ' spaces reach the procedure exactly as given.
        Dim FR As FuncResponse
        Dim dt As DataTable
        Dim sRetMsg As String = ""
        Dim DataADO As clsADO
        Try
            ' FR is created and then set False in two steps, which has the same effect as the
            ' object initializer used in the other methods.
            FR = New FuncResponse
            FR.bStatus = False
            DataADO = New clsADO
            DataADO.BuildNewSQLCommand(g_SP_PROC_CustomerTrades)
            DataADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", CustCode, ParameterDirection.Input)
            DataADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", sBranch, ParameterDirection.Input)
            DataADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Type", sSegType, ParameterDirection.Input)

            dt = DataADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    FR.Msg = ""
                    FR.bStatus = True
                    FR.oRetObject = dt

                Else
                    FR.Msg = "No Trades Data found "
                End If
            Else
                FR.Msg = "Unable to process Trades Data"
            End If
            DataADO = Nothing
            Return FR
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Trades Request"}
        End Try
    End Function
    ''' <summary>
    ''' Customer-level counterpart of GetMCXSXTradesData, using g_SP_PROC_CustomerTradesMCXSX with
    ''' the same untrimmed client, branch and type inputs as GetCustTradesData.
    ''' </summary>
    Public Function GetMCXSXCustTradesData(ByVal CustCode As String, ByVal sBranch As String, ByVal sSegType As String) As FuncResponse
        Dim FR As FuncResponse
        Dim dt As DataTable
        Dim sRetMsg As String = ""
        Dim DataADO As clsADO
        Try
            FR = New FuncResponse
            FR.bStatus = False
            DataADO = New clsADO
            DataADO.BuildNewSQLCommand(g_SP_PROC_CustomerTradesMCXSX)
            DataADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", CustCode, ParameterDirection.Input)
            DataADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", sBranch, ParameterDirection.Input)
            DataADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Type", sSegType, ParameterDirection.Input)

            dt = DataADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    FR.Msg = ""
                    FR.bStatus = True
                    FR.oRetObject = dt
                Else
                    FR.Msg = "No Trades Data found "
                End If
            Else
                FR.Msg = "Unable to process Trades Data"
            End If
            DataADO = Nothing
            Return FR
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Trades Request"}
        End Try
    End Function
    Public Function GetTurnOverData(ByVal ReqStru As mdlStructures.ClientPosnRequest) As FuncResponse
        Dim FR As FuncResponse
        Dim dt As DataTable
        Dim DataADO As clsADO
        Try
            FR = New FuncResponse With {.bStatus = False}
            DataADO = New clsADO
            DataADO.BuildNewSQLCommand(g_SP_PROC_TurnOver)
            ' Segment and LoginID are trimmed, so a Nothing in either makes Trim throw and the
            ' Catch returns the turnover failure message.
            DataADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", ReqStru.Segment.Trim, ParameterDirection.Input)
            DataADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, ParameterDirection.Input)
            DataADO.AddParameterToSQLCommand(SqlDbType.SmallInt, "@StrikePriceOpt", ReqStru.DataWithZero, ParameterDirection.Input)

            dt = DataADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    FR.Msg = ""
                    FR.bStatus = True
                    FR.oRetObject = dt
                Else
                    FR.bStatus = False
                    FR.Msg = "No Total Trades TurnOver Data found "
                End If
            Else
                FR.Msg = "Unable to process Total Trades TurnOver Data"
            End If
            DataADO = Nothing
            Return FR
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Total Trades TurnOver Request"}
        End Try
    End Function
    ''' <summary>
    ''' Takes the same request fields and parameters as GetTurnOverData but sends them to the MCX-SX
    ''' turnover procedure. The messages are identical, so callers tell the two apart only by which
    ''' method they called.
    ''' </summary>
    Public Function GetTurnOverMCXSXData(ByVal ReqStru As mdlStructures.ClientPosnRequest) As FuncResponse
        Dim FR As FuncResponse
        Dim dt As DataTable
        Dim DataADO As clsADO
        Try
            FR = New FuncResponse With {.bStatus = False}
            DataADO = New clsADO
            DataADO.BuildNewSQLCommand(g_SP_PROC_TurnOverMCXSX)
            DataADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", ReqStru.Segment.Trim, ParameterDirection.Input)
            DataADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, ParameterDirection.Input)
            DataADO.AddParameterToSQLCommand(SqlDbType.SmallInt, "@StrikePriceOpt", ReqStru.DataWithZero, ParameterDirection.Input)

            dt = DataADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    FR.Msg = ""
                    FR.bStatus = True
                    FR.oRetObject = dt
                Else
                    FR.bStatus = False
                    FR.Msg = "No Total Trades TurnOver Data found "
                End If
            Else
                FR.Msg = "Unable to process Total Trades TurnOver Data"
            End If
            DataADO = Nothing
            Return FR
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Total Trades TurnOver Request"}
        End Try
    End Function

    Public Function GetScripWiseTurnOverData(ByVal ReqStru As mdlStructures.ClientPosnRequest) As FuncResponse
        Dim FR As FuncResponse
        Dim dt As DataTable
        Dim DataADO As clsADO
        Try
            FR = New FuncResponse With {.bStatus = False}
            DataADO = New clsADO
            DataADO.BuildNewSQLCommand(g_SP_Proc_ScripSummary)
            ' The value bound to @segment comes from ReqStru.Series, so a caller must place the
            ' segment code in Series for this method.
            DataADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@segment", ReqStru.Series.Trim, ParameterDirection.Input)
            DataADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, ParameterDirection.Input)

            dt = DataADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    FR.Msg = ""
                    FR.bStatus = True
                    FR.oRetObject = dt
                Else
                    FR.bStatus = False
                    FR.Msg = "No Scrip Wise TurnOver Data found "
                End If
            Else
                FR.Msg = "Unable to process Scrip Wise TurnOver Data"
            End If
            DataADO = Nothing
            Return FR
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Scrip Wise TurnOver Request"}
        End Try
    End Function

    ''' <summary>
    ''' Builds inline SQL over ClientPositionDaily instead of calling a stored procedure. It groups
    ''' rows by their Type code and labels TN as NSE CASH, TB as BSE CASH, and every other code in
    ''' the filter, here TD, as NSE FNO. A Type of 1 asks for a row count per code; any other value,
    ''' including 0 or negative numbers, asks for a value total.
    ''' </summary>
    Public Function GetTotalTrades(ByVal Type As Int16) As FuncResponse
        Dim FR As FuncResponse
        Dim dt As DataTable
        Dim DataADO As clsADO
        Dim sSPChk As String = ""
        Try

            FR = New FuncResponse
            FR.bStatus = False
            ' Only the exact value 1 selects the count query. For example, three TN rows and two
            ' TD rows give two result rows: NSE CASH 3 and NSE FNO 2.
            If Type = 1 Then
                ' WITH(NOLOCK) reads without waiting on locks held by writers, so the results can
                ' include rows from changes that are not yet committed.
                sSPChk = " SELECT CASE WHEN Type='TN' THEN 'NSE CASH' ELSE CASE WHEN Type='TB' THEN 'BSE CASH' ELSE 'NSE FNO' END END Segment, " & _
                            "COUNT(*) Total FROM ClientPositionDaily WITH(NOLOCK) WHERE TYPE IN ('TB','TN','TD') GROUP BY TYPE "
            Else
                ' For TD rows the strike price is added to the trade price before multiplying by
                ' quantity. A TD row with TrdPrice 10, StrikePrice 100 and TradeQty 5 therefore
                ' adds 550, while a TN row with TrdPrice 10 and TradeQty 5 adds 50.
                sSPChk = " SELECT CASE WHEN Type='TN' THEN 'NSE CASH' ELSE CASE WHEN Type='TB' THEN 'BSE CASH' ELSE 'NSE FNO' END END Segment, " & _
                            "CASE WHEN Type='TD' THEN SUM((TrdPrice+StrikePrice) *(TradeQty)) ELSE SUM(TrdPrice*TradeQty) END Total FROM ClientPositionDaily WITH(NOLOCK)" & _
                            " WHERE TYPE IN ('TB','TN','TD') GROUP BY TYPE "
            End If
            DataADO = New clsADO
            ' The statement contains no caller input; Type only chooses between the two fixed
            ' strings, so no parameters are needed.
            dt = DataADO.GetDataTable(sSPChk, ConnectionString)

            If Not IsNothing(dt) Then
                ' GROUP BY yields at most one row per code present, so at most three rows. If no
                ' row has a matching code, the result is empty and the no-data message is
                ' returned.
                If dt.Rows.Count >= 1 Then
                    FR.Msg = ""
                    FR.bStatus = True
                    FR.oRetObject = dt
                Else
                    FR.Msg = "No Trades Data found "
                End If
            Else
                FR.Msg = "Unable to process Trades Data"
            End If
            DataADO = Nothing
            Return FR
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Unable to process Trades TO Request"}
        End Try
    End Function

    Public Function GetTotalTurnOver(ByVal ReqStru As mdlStructures.ClientPosnRequest) As FuncResponse
        Dim FR As FuncResponse
        Dim dt As DataTable
        Dim sRetMsg As String = ""
        Dim DataADO As clsADO
        Try

            FR = New FuncResponse
            Dim sSPChk As String = ""
            FR.bStatus = False
            DataADO = New clsADO
            DataADO.BuildNewSQLCommand(g_SP_PROC_TotalTurnOver)
            DataADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, ParameterDirection.Input)
            DataADO.AddParameterToSQLCommand(SqlDbType.SmallInt, "@StrikePriceOpt", ReqStru.DataWithZero, ParameterDirection.Input)
            ' Of the turnover methods in this file, only this one passes Filter, so a shared
            ' request's Filter value matters here but not in GetTurnOverData or GetCurrTurnOver.
            DataADO.AddParameterToSQLCommand(SqlDbType.SmallInt, "@Filter", ReqStru.Filter, ParameterDirection.Input)

            dt = DataADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    FR.Msg = ""
                    FR.bStatus = True
                    FR.oRetObject = dt
                Else
                    FR.Msg = "No Trades Data found "
                End If
            Else
                FR.Msg = "Unable to process Trades Data"
            End If

            DataADO = Nothing
            Return FR
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Trades TO Request"}
        End Try
    End Function
    Public Function GetCurrTurnOver(ByVal ReqStru As mdlStructures.ClientPosnRequest) As FuncResponse
        Dim FR As FuncResponse
        Dim dt As DataTable
        Dim sRetMsg As String = ""
        Dim DataADO As clsADO
        Try

            FR = New FuncResponse
            Dim sSPChk As String = ""
            FR.bStatus = False
            DataADO = New clsADO
            DataADO.BuildNewSQLCommand(g_SP_PROC_CurrTotalTurnOver)
            DataADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, ParameterDirection.Input)
            DataADO.AddParameterToSQLCommand(SqlDbType.SmallInt, "@StrikePriceOpt", ReqStru.DataWithZero, ParameterDirection.Input)

            dt = DataADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    FR.Msg = ""
                    FR.bStatus = True
                    FR.oRetObject = dt
                Else
                    FR.Msg = "No Trades Data found "
                End If
            Else
                FR.Msg = "Unable to process Trades Data"
            End If

            DataADO = Nothing
            Return FR
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Currency Trades TO Request"}
        End Try
    End Function

    ''' <summary>
    ''' Fetches commodity turnover for a login from g_SP_PROC_CommTotalTurnOver. LoginID is the only
    ''' request field sent, so DataWithZero and Filter have no effect on the result.
    ''' </summary>
    Public Function GetCommTurnOver(ByVal ReqStru As mdlStructures.ClientPosnRequest) As FuncResponse
        Dim FR As FuncResponse
        Dim dt As DataTable
        Dim sRetMsg As String = ""
        Dim DataADO As clsADO
        Try

            FR = New FuncResponse
            Dim sSPChk As String = ""
            FR.bStatus = False
            DataADO = New clsADO
            DataADO.BuildNewSQLCommand(g_SP_PROC_CommTotalTurnOver)
            DataADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, ParameterDirection.Input)

            dt = DataADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    FR.Msg = ""
                    FR.bStatus = True
                    FR.oRetObject = dt
                Else
                    FR.Msg = "No Trades Data found "
                End If
            Else
                FR.Msg = "Unable to process Trades Data"
            End If

            DataADO = Nothing
            Return FR
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Commodity Trades TO Request"}
        End Try
    End Function

    Public Function GetTradesWTPANNo(ByVal sLoginID As String) As FuncResponse
        Dim FR As FuncResponse
        Dim dt As DataTable
        Dim sRetMsg As String = ""
        Dim DataADO As clsADO
        Try
            FR = New FuncResponse
            FR.bStatus = False
            DataADO = New clsADO
            DataADO.BuildNewSQLCommand(g_SP_PROC_TradesWithoutPANNo)
            DataADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", sLoginID.Trim, ParameterDirection.Input)
            dt = DataADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    FR.Msg = ""
                    FR.bStatus = True
                    FR.oRetObject = dt
                Else
                    FR.Msg = "No Trades Data found "
                End If
            Else
                FR.Msg = "Unable to process Trades Data"
            End If

            DataADO = Nothing
            Return FR
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Trades Request"}
        End Try
    End Function

    Public Function GetRCMData(ByVal Type As Int16, ByVal stRCMData As mdlStructures.ClientPosnRequest) As FuncResponse
        Dim FR As FuncResponse
        Dim dt As DataTable
        Dim DataADO As clsADO

        Try
            FR = New FuncResponse With {.bStatus = False}
            DataADO = New clsADO
            DataADO.BuildNewSQLCommand(g_SP_PROC_RCMTradesData)
            DataADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Type", Type, ParameterDirection.Input)
            DataADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stRCMData.LoginID.Trim, ParameterDirection.Input)
            DataADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Current", stRCMData.Filter, ParameterDirection.Input)
            DataADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@History", stRCMData.DataWithZero, ParameterDirection.Input)

            dt = DataADO.GetDataTableFromSP(ConnectionString)

            ' Same three outcomes as the other fetches: rows give success with the table, an empty
            ' table gives the no-data message, and Nothing gives the processing failure.
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    FR.Msg = ""
                    FR.bStatus = True
                    FR.oRetObject = dt
                Else
                    FR.Msg = "No Trades Data found "
                End If
            Else
                FR.Msg = "Unable to process Trades Data"
            End If

            DataADO = Nothing

            Return FR
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Trades Request"}
        End Try
    End Function

#End Region


End Class
