' Fetches position, trade, margin and bulk-deal report tables for the business-logic layer and
' wraps each in a FuncResponse. Nearly every method follows one path: a new clsADO is given a
' stored-procedure name, fields from the ClientPosnRequest are bound as typed parameters, and the
' procedure is run against the inherited ConnectionString. The resulting DataTable is then sorted
' into three outcomes: a table with at least one row gives success with the table in oRetObject,
' an empty table gives a "No Data" message, and Nothing gives an "Unable"/"Error" message. Any
' exception is passed to ErrorLog and replaced by a fresh failed response. The methods share no
' state beyond ConnectionString and ErrorLog, so they can be called in any order.
Option Strict Off

Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary
Imports ClassLibrary.clsADO
Imports ClassLibrary.mdlStructure
Imports ClassLibrary.mdlCommon
Imports System.Data.SqlClient
Imports UTIL.clsCommon
Imports System.Data

Partial Public Class clsBusLogic
    Inherits clsLimit

    ''' <summary>
    ''' This function is used to my GetLongShortReport Data
    ''' </summary>
    ''' <param name="stallclReq">Structure which contain All the request parameter</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetMCXSXLongShortReport(ByVal stallclReq As ClientPosnRequest) As FuncResponse
        ' The Try also covers the Trim calls on the request, so a Nothing LoginID or Segment
        ' raises an exception that is logged and turned into the generic failure response.
        Try
            Dim oFuncResponse As New FuncResponse
            ' bStatus starts False so that the empty-table and Nothing branches below report
            ' failure without setting it again.
            oFuncResponse.bStatus = False
            Dim objADO As New clsADO
            ' The procedure name is set on this objADO instance first, and the
            ' AddParameterToSQLCommand calls that follow bind their values to that command.
            objADO.BuildNewSQLCommand(g_SP_Proc_LongShortMCXSX)


            ' LoginID is bound under the name @BranchCode here, while the scrip reports below bind
            ' it as @LoginID; each name has to match the parameter declared by its procedure.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", stallclReq.LoginID.Trim())
            objADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@Expiry", stallclReq.Expiry)
            ' The request's DataWithZero value is what the procedure receives as @ContractWise.
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@ContractWise", stallclReq.DataWithZero)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ContractType", stallclReq.Segment.Trim)


            ' With Option Strict Off, the request values above are converted implicitly to
            ' whatever types AddParameterToSQLCommand accepts.
            Dim dtPosn As DataTable = objADO.GetDataTableFromSP(ConnectionString)

            ' Outcome example: a table with 0 rows skips to the Else branch and returns bStatus
            ' False with "No Data For Long Short Report", and oRetObject is left unset; a table
            ' with 3 rows returns bStatus True and that table.
            If Not IsNothing(dtPosn) Then
                If (dtPosn.Rows.Count >= 1) Then


                    oFuncResponse.bStatus = True
                    ' On success Msg is explicitly emptied, so a non-empty Msg always accompanies
                    ' a False bStatus in this method.
                    oFuncResponse.Msg = ""
                    oFuncResponse.oRetObject = dtPosn
                Else
                    oFuncResponse.Msg = "No Data For Long Short Report"
                End If
            Else
                oFuncResponse.Msg = "Unable to Get Long Short Report"
            End If
            Return oFuncResponse
        Catch ex As Exception
            Call ErrorLog(ex)
            ' The response built inside the Try is discarded here; the new one carries only the
            ' failure flag and message and no table.
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For Long Short Report"}
        End Try
    End Function
    Public Function GetLongShortScripReport(ByVal stallclReq As ClientPosnRequest) As FuncResponse
        Try
            Dim oFuncResponse As New FuncResponse
            oFuncResponse.bStatus = False
            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand(g_SP_Proc_LongShortScrip)


            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stallclReq.LoginID.Trim())
            objADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@Expiry", stallclReq.Expiry)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@ContractWise", stallclReq.DataWithZero)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ContractType", stallclReq.Segment.Trim)


            Dim dtPosn As DataTable = objADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(dtPosn) Then
                If (dtPosn.Rows.Count >= 1) Then


                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    oFuncResponse.oRetObject = dtPosn
                Else
                    oFuncResponse.Msg = "No Data For Long Short Scrip Report"
                End If
            Else
                oFuncResponse.Msg = "Unable to Get Long Short Scrip Report"
            End If
            Return oFuncResponse
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For Long Short Scrip Report"}
        End Try
    End Function
    ''' <summary>
    ''' Binds the same four parameters as GetLongShortScripReport and returns the same messages, so
    ''' a caller cannot tell from Msg alone which of the two scrip reports failed.
    ''' </summary>
    Public Function GetLongShortScripMCXSXReport(ByVal stallclReq As ClientPosnRequest) As FuncResponse
        Try
            Dim oFuncResponse As New FuncResponse
            oFuncResponse.bStatus = False
            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand(g_SP_Proc_LongShortScripMCXSX)


            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stallclReq.LoginID.Trim())
            objADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@Expiry", stallclReq.Expiry)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@ContractWise", stallclReq.DataWithZero)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ContractType", stallclReq.Segment.Trim)


            Dim dtPosn As DataTable = objADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(dtPosn) Then
                If (dtPosn.Rows.Count >= 1) Then


                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    oFuncResponse.oRetObject = dtPosn
                Else
                    oFuncResponse.Msg = "No Data For Long Short Scrip Report"
                End If
            Else
                oFuncResponse.Msg = "Unable to Get Long Short Scrip Report"
            End If
            Return oFuncResponse
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For Long Short Scrip Report"}
        End Try
    End Function

    ''' <summary>
    ''' Function to get data of  OurMarket Position
    ''' </summary>
    ''' <param name="stallclReq"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetOurMktPosition(ByVal stallclReq As ClientPosnRequest) As FuncResponse
        ' The response is declared before the Try here, but the Catch still returns a newly built
        ' response rather than this one.
        Dim oFuncResponse As New FuncResponse
        Try
            oFuncResponse.bStatus = False

            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand(g_SP_Proc_OurMktPosition)

            ' The request's Series field is what the procedure receives as @sType; only Series and
            ' LoginID are read from the request.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@sType", stallclReq.Series.Trim)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", stallclReq.LoginID.Trim)

            Dim dtMPos As DataTable = objADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(dtMPos) Then
                If (dtMPos.Rows.Count >= 1) Then
                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    oFuncResponse.oRetObject = dtMPos
                Else
                    oFuncResponse.Msg = "No Data For Our Market Position Report"
                End If
            Else
                oFuncResponse.Msg = "Unable to Get Our Market Position Report"
            End If
            Return oFuncResponse
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For Our Market Position Report"}
        End Try
    End Function
    ''' <summary>
    ''' Identical to GetOurMktPosition apart from the procedure it runs, including all three
    ''' messages.
    ''' </summary>
    Public Function GetOurMktPositionMCXSX(ByVal stallclReq As ClientPosnRequest) As FuncResponse
        Dim oFuncResponse As New FuncResponse
        Try
            oFuncResponse.bStatus = False

            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand(g_SP_Proc_OurMktPositionMCXSX)

            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@sType", stallclReq.Series.Trim)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", stallclReq.LoginID.Trim)

            Dim dtMPos As DataTable = objADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(dtMPos) Then
                If (dtMPos.Rows.Count >= 1) Then
                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    oFuncResponse.oRetObject = dtMPos
                Else
                    oFuncResponse.Msg = "No Data For Our Market Position Report"
                End If
            Else
                oFuncResponse.Msg = "Unable to Get Our Market Position Report"
            End If
            Return oFuncResponse
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For Our Market Position Report"}
        End Try
    End Function
    ''' <summary>
    ''' Function to get Data of  OurMarketCOmmodities  Position
    ''' </summary>
    ''' <param name="stallclReq"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetOurMktPositionComm(ByVal stallclReq As ClientPosnRequest, ByVal sType As String) As FuncResponse
        ' The caller's sType is reduced to one letter before it is bound: exactly "CommM" becomes
        ' "M" and any other value becomes "N". For example, "CommM" gives "M" and "CommN" gives
        ' "N". A Nothing argument compares equal to an empty string in VB, so it also gives "N".
        Try
            Dim oFuncResponse As New FuncResponse
            If sType = "CommM" Then
                sType = "M"
            Else
                sType = "N"
            End If
            oFuncResponse.bStatus = False

            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand(g_SP_Proc_OurMktPositionComm)

            ' sType is always "M" or "N" by this point, so the Trim has no effect; the request's
            ' own Series is not used by this method.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@sType", sType.Trim)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", stallclReq.LoginID.Trim)

            Dim dtMPos As DataTable = objADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(dtMPos) Then
                If (dtMPos.Rows.Count >= 1) Then
                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    oFuncResponse.oRetObject = dtMPos
                Else
                    oFuncResponse.Msg = "No Data For Our Market Commodities Position  Report"
                End If
            Else
                oFuncResponse.Msg = "Unable to Get Our Market  Commodities Position Report"
            End If
            Return oFuncResponse
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For Our Market  Commodities  Position Report"}
        End Try
    End Function
    Public Function GetOurMktPositionUCX(ByVal stallclReq As ClientPosnRequest) As FuncResponse
        Try
            Dim oFuncResponse As New FuncResponse
            oFuncResponse.bStatus = False

            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand(g_SP_Proc_OurMktPositionUCX)

            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", stallclReq.LoginID.Trim)

            Dim dtMPos As DataTable = objADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(dtMPos) Then
                If (dtMPos.Rows.Count >= 1) Then
                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    oFuncResponse.oRetObject = dtMPos
                Else
                    oFuncResponse.Msg = "No Data For Our Market Commodities Position  Report"
                End If
            Else
                oFuncResponse.Msg = "Unable to Get Our Market  Commodities Position Report"
            End If
            Return oFuncResponse
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For Our Market  Commodities  Position Report"}
        End Try
    End Function
    Public Function GetStakeData(ByVal stallclReq As ClientPosnRequest) As FuncResponse
        Try
            Dim oFuncResponse As New FuncResponse
            oFuncResponse.bStatus = False
            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand(g_SP_Proc_Stake)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stallclReq.LoginID.Trim())
            Dim dtCurreny As DataTable = objADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dtCurreny) Then
                If (dtCurreny.Rows.Count >= 1) Then
                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    oFuncResponse.oRetObject = dtCurreny
                Else
                    oFuncResponse.Msg = "No Data For Stake Report"
                End If
            Else
                oFuncResponse.Msg = "Error to Get Stake Data"
            End If
            Return oFuncResponse
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For Stake Report"}
        End Try
    End Function
    ''' <summary>
    ''' Unlike the other methods, this one takes no request and runs inline SQL through GetDataTable
    ''' instead of a stored procedure, so every caller receives the whole FirstTrade table
    ''' regardless of login.
    ''' </summary>
    Public Function GetFirstTradeData() As FuncResponse
        Try
            Dim oFuncResponse As New FuncResponse
            oFuncResponse.bStatus = False
            Dim objADO As New clsADO
            ' DISTINCT applies across all nine listed columns, so two rows collapse into one only
            ' when every one of those columns matches. The NOLOCK hint reads without taking shared
            ' locks and can return rows from uncommitted transactions. The leading and trailing
            ' spaces in the string pieces keep the tokens apart when they are joined.
            Dim fstrade As String = " SELECT Distinct ClientCode,ScripCodeNse,Series,TradeQty,Exchange,DataDt, TradeNo, OrderNo, TerminalID " _
                                 & " FROM FirstTrade WITH(NOLOCK) "
            Dim dtfstrade As DataTable = objADO.GetDataTable(fstrade, ConnectionString)
            If Not IsNothing(dtfstrade) Then
                If (dtfstrade.Rows.Count >= 1) Then
                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    oFuncResponse.oRetObject = dtfstrade
                Else
                    oFuncResponse.Msg = "No Data For First Trade Details"
                End If
            Else
                oFuncResponse.Msg = "Error to Get First Trade Details "
            End If
            Return oFuncResponse
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For First Trade Details "}
        End Try
    End Function
    ''' <summary>
    ''' Binds only the trimmed LoginID; the outcome messages name the cash FNO margin cover report.
    ''' </summary>
    Public Function GetElmeVexCashFNOMgnCoverData(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim oFuncResponse As New FuncResponse
            oFuncResponse.bStatus = False
            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand(g_SP_PROC_ElmeVex_CashFNOMarginCoverReport)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim())
            Dim dtDetails As DataTable = objADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dtDetails) Then
                If (dtDetails.Rows.Count >= 1) Then
                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    oFuncResponse.oRetObject = dtDetails
                Else
                    oFuncResponse.Msg = "No Data For Cash FNO Margin Cover Report"
                End If
            Else
                oFuncResponse.Msg = "Error to Get Cash FNO Margin Cover Report"
            End If
            Return oFuncResponse
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For Cash FNO Margin Cover Report"}
        End Try
    End Function

    Public Function GetElmeVexDebitDetailsData(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim oFuncResponse As New FuncResponse
            oFuncResponse.bStatus = False
            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand(g_SP_PROC_ElmeVexRisk)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim())
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@Type", ReqStru.DataWithZero)
            Dim dtDetails As DataTable = objADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dtDetails) Then
                If (dtDetails.Rows.Count >= 1) Then
                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    oFuncResponse.oRetObject = dtDetails
                Else
                    oFuncResponse.Msg = "No Data For Debit Details Report"
                End If
            Else
                oFuncResponse.Msg = "Error to Get Debit Details Report"
            End If
            Return oFuncResponse
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For Debit Details Report"}
        End Try
    End Function

    Public Function GetElmeVexDebitDetailsDtData(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim oFuncResponse As New FuncResponse
            oFuncResponse.bStatus = False
            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand(g_SP_PROC_ElmeVexRiskDetails)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@FamilyCode", ReqStru.ClientCode.Trim())
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@Type", ReqStru.DataWithZero)
            Dim dtDetails As DataTable = objADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dtDetails) Then
                If (dtDetails.Rows.Count >= 1) Then
                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    oFuncResponse.oRetObject = dtDetails
                Else
                    oFuncResponse.Msg = "No Data For Debit Details Report"
                End If
            Else
                oFuncResponse.Msg = "Error to Get Debit Details Report"
            End If
            Return oFuncResponse
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For Debit Details Report"}
        End Try
    End Function

    ''' <summary>
    ''' The message label is chosen before the Try so the Catch can use it as well. The Series is
    ''' trimmed first, so " CT " gives "Cross" and "ST" gives "Self". If Series is Nothing, the Trim
    ''' call here throws outside the Try, and that exception reaches the caller without being
    ''' logged.
    ''' </summary>
    Public Function GetCrossTradesData(ByVal stallclReq As ClientPosnRequest) As FuncResponse
        Dim sCT As String = "Cross"

        If Not stallclReq.Series.Trim = "CT" Then
            sCT = "Self"
        End If

        Try
            ' Unlike most methods in this class, bStatus is not assigned before the row checks.
            Dim oFuncResponse As New FuncResponse
            Dim objADO As New clsADO

            objADO.BuildNewSQLCommand(g_SP_PROC_CrossTrades)

            ' The same trimmed Series that chose the label is sent as @Type, so the wording of the
            ' message and the procedure input agree.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Type", stallclReq.Series.Trim)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stallclReq.LoginID.Trim)
            ' Filter and Filter1 are passed as given without Trim, unlike the other string fields;
            ' only this equity variant sends a @BranchFilter.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Filter", stallclReq.Filter)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchFilter", stallclReq.Filter1)

            Dim dt As DataTable = objADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    oFuncResponse.Msg = ""
                    oFuncResponse.bStatus = True
                    oFuncResponse.oRetObject = dt
                Else
                    ' Example: with Series "CT" and an empty result, Msg becomes "No Cross Trades
                    ' Data"; with any other Series it becomes "No Self Trades Data".
                    oFuncResponse.Msg = "No " & sCT & " Trades Data"
                End If
            Else
                oFuncResponse.Msg = "Unable to process " & sCT & " Trades Data"
            End If

            Return oFuncResponse
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process " & sCT & " Trades Data"}
        End Try
    End Function
    Public Function GetCommCrossTradesData(ByVal stallclReq As ClientPosnRequest) As FuncResponse
        Dim sCT As String = "Cross"

        ' As in GetCrossTradesData, a Nothing Series throws here, before the Try, and the
        ' exception goes to the caller.
        If Not stallclReq.Series.Trim = "CommCT" Then
            sCT = "Self"
        End If

        Try
            Dim oFuncResponse As New FuncResponse
            Dim objADO As New clsADO

            objADO.BuildNewSQLCommand(g_SP_PROC_CommCrossTrades)

            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Type", stallclReq.Series.Trim)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stallclReq.LoginID.Trim)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Filter", stallclReq.Filter)

            Dim dt As DataTable = objADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    oFuncResponse.Msg = ""
                    oFuncResponse.bStatus = True
                    oFuncResponse.oRetObject = dt
                Else
                    oFuncResponse.Msg = "No " & sCT & " Trades Data"
                End If
            Else
                oFuncResponse.Msg = "Unable to process " & sCT & " Trades Data"
            End If

            Return oFuncResponse
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process " & sCT & " Trades Data"}
        End Try
    End Function
    ''' <summary>
    ''' Currency variant: the Cross label needs the trimmed Series to be "CurrCT", and it binds the
    ''' same three parameters as the commodity variant.
    ''' </summary>
    Public Function GetCurrCrossTradesData(ByVal stallclReq As ClientPosnRequest) As FuncResponse
        Dim sCT As String = "Cross"

        ' Any other value, including the "CT" or "CommCT" used by the sibling methods, makes the
        ' messages say "Self".
        If Not stallclReq.Series.Trim = "CurrCT" Then
            sCT = "Self"
        End If

        Try
            Dim oFuncResponse As New FuncResponse
            Dim objADO As New clsADO

            objADO.BuildNewSQLCommand(g_SP_PROC_CurrCrossTrades)

            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Type", stallclReq.Series.Trim)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stallclReq.LoginID.Trim)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Filter", stallclReq.Filter)

            Dim dt As DataTable = objADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    oFuncResponse.Msg = ""
                    oFuncResponse.bStatus = True
                    oFuncResponse.oRetObject = dt
                Else
                    oFuncResponse.Msg = "No " & sCT & " Trades Data"
                End If
            Else
                oFuncResponse.Msg = "Unable to process " & sCT & " Trades Data"
            End If

            Return oFuncResponse
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process " & sCT & " Trades Data"}
        End Try
    End Function
    Public Function GetBulkDeal(ByVal stallclReq As ClientPosnRequest) As FuncResponse
        Try
            Dim oFuncResponse As New FuncResponse
            oFuncResponse.bStatus = False
            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand(g_SP_Name_Proc_GetBulkDeal)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", stallclReq.LoginID.Trim())
            ' The new DataTable is replaced by the procedure's result on the next line, so the
            ' IsNothing check tests what GetDataTableFromSP returned, not this instance.
            Dim dt As New DataTable
            dt = objADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If (dt.Rows.Count >= 1) Then
                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    oFuncResponse.oRetObject = dt
                Else
                    ' The messages for this report begin with a space, unlike those of the other
                    ' methods.
                    oFuncResponse.Msg = " No Bulk deal data found."
                End If
            Else
                ' bStatus is already False from the start of the method, so this assignment leaves
                ' the outcome unchanged.
                oFuncResponse.bStatus = False
                oFuncResponse.Msg = " Unable to GetBulk Deal data"
            End If

            Return oFuncResponse
        Catch ex As Exception
            Call ErrorLog(ex)
            ' On an exception the caller gets "Error to GetBulk Deal data", which differs in
            ' wording from the Nothing-table message above.
            Return New FuncResponse With {.bStatus = False, .Msg = " Error to GetBulk Deal data"}
        End Try

    End Function


End Class
