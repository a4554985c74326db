' Each public function here wraps one stored procedure. It builds a clsADO command and adds
' request fields as input parameters, mostly trimmed strings. It then runs the command against the
' inherited ConnectionString and packs the resulting DataTable into a FuncResponse. bStatus
' becomes True only when a table comes back with at least one row; otherwise Msg tells an empty
' result apart from a Nothing table. Any exception is passed to ErrorLog and replaced by a fresh
' failed response, so callers never see exceptions. The functions share no state beyond
' ConnectionString and the procedure-name globals, so they can be called in any order.
Option Strict On

Imports xHawkEyeStructures
Imports System.Data.SqlClient
Imports ClassLibrary
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.clsADO
Imports ClassLibrary.mdlADO
Partial Public Class clsBusLogic : Inherits clsLimit

    Public Function GetBSESXTerminalSummary(ByVal stReqStru As mdlStructures.ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Dim stResponseW As mdlStructure.FuncResponse
        Try
            Dim dtData As DataTable
            stResponseW = New mdlStructure.FuncResponse
            ' Starting from False means both non-success branches below return failure and only
            ' need to set Msg; only the row-count success branch flips it to True.
            stResponseW.bStatus = False
            Dim adoCommand1 As New clsADO
            adoCommand1.BuildNewSQLCommand(g_SP_Proc_BSESXTerminalSummary)
            ' Trim is called on the field directly, so a Nothing ClientCode or LoginID raises
            ' NullReferenceException here. The Catch block then returns the generic failure
            ' message rather than the "No data" one.
            adoCommand1.AddParameterToSQLCommand(SqlDbType.VarChar, "@TerminalID", stReqStru.ClientCode.Trim, ParameterDirection.Input)
            adoCommand1.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReqStru.LoginID.Trim, ParameterDirection.Input)
            ' GetDataTableFromSP executes the procedure built above. A Nothing result is handled
            ' as a processing failure, separately from a table that came back with zero rows.
            dtData = adoCommand1.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dtData) Then
                ' Not (Count < 1) is the same as Count >= 1. With 0 rows, Count < 1 is True, the
                ' Not makes it False, and the Else branch sets the "not found" message. With 1 or
                ' more rows, the table is returned.
                If Not dtData.Rows.Count < 1 Then
                    stResponseW.Msg = ""
                    stResponseW.bStatus = True
                    ' The DataTable is handed back through oRetObject as a general object, so
                    ' callers must check bStatus before casting it back to DataTable.
                    stResponseW.oRetObject = dtData
                Else
                    stResponseW.Msg = " No BSE-SX Terminal Data found "
                End If
            Else
                stResponseW.Msg = "Unable to process BSE-SX Terminal Data"
            End If
            Return stResponseW
        Catch ex As Exception
            ' ErrorLog records the exception. A new response is returned instead of stResponseW,
            ' so any fields set before the failure are discarded.
            Call ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process BSE-SX Terminal Request"}
        End Try
    End Function

    Public Function GetCurrencyTerminalSummary(ByVal stTermReq As mdlStructures.ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Dim stResponseW As mdlStructure.FuncResponse
        Dim dtData As DataTable
        Try
            stResponseW = New mdlStructure.FuncResponse
            stResponseW.bStatus = False
            Dim adoCommand1 As New clsADO
            ' The procedure name comes from a shared global constant, so renaming the procedure
            ' means changing that constant, not this method.
            adoCommand1.BuildNewSQLCommand(g_SP_Proc_CUTerminalWiseSummary)
            adoCommand1.AddParameterToSQLCommand(SqlDbType.VarChar, "@TerminalID", stTermReq.ClientCode.Trim, ParameterDirection.Input)
            adoCommand1.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stTermReq.LoginID.Trim, ParameterDirection.Input)
            dtData = adoCommand1.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dtData) Then
                If Not dtData.Rows.Count < 1 Then
                    stResponseW.bStatus = True
                    stResponseW.Msg = ""
                    stResponseW.oRetObject = dtData
                Else
                    ' An empty table still counts as a failed call. A caller that treats "no rows"
                    ' as a normal state must inspect Msg rather than bStatus.
                    stResponseW.Msg = "No NSE-SX Terminal Summary Found"
                End If
            Else
                stResponseW.Msg = "Unable to get NSE-SX Terminal Summary"
            End If
            Return stResponseW
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process NSE-SX Terminal Summary"}
        End Try
    End Function

    ''' <summary>
    ''' Only LoginID is sent, with no terminal or client filter. Which rows come back is therefore
    ''' decided entirely by the procedure for that login.
    ''' </summary>
    Public Function GetCurrencySummary(ByVal stSummReq As mdlStructures.ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Dim stResponseW As mdlStructure.FuncResponse
        Dim dtData As DataTable
        Try
            stResponseW = New mdlStructure.FuncResponse
            stResponseW.bStatus = False
            Dim adoCommand1 As New clsADO
            adoCommand1.BuildNewSQLCommand(g_SP_Proc_CUNSECurrSummary)
            adoCommand1.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stSummReq.LoginID.Trim, ParameterDirection.Input)
            dtData = adoCommand1.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dtData) Then
                If Not dtData.Rows.Count < 1 Then
                    stResponseW.bStatus = True
                    stResponseW.Msg = ""
                    stResponseW.oRetObject = dtData
                Else
                    ' Messages are returned with their leading and trailing spaces as written, so
                    ' code that compares Msg text must match them exactly.
                    stResponseW.Msg = "No NSE-SX Client Summary found"
                End If
            Else
                stResponseW.Msg = "Unable to get NSE-SX Client Summary"
            End If
            Return stResponseW
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process NSE-SX Client Summary"}
        End Try
    End Function

    ''' <summary>
    ''' Returns the NSE-SX M2M summary for the login; the parameters and result handling match
    ''' GetCurrencySummary, only the procedure differs.
    ''' </summary>
    Public Function GetCurrM2MSummary(ByVal stSummReq As mdlStructures.ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse

        Dim stResponseW As mdlStructure.FuncResponse
        Dim dtData As DataTable
        Try
            stResponseW = New mdlStructure.FuncResponse
            stResponseW.bStatus = False
            Dim adoCommand1 As New clsADO
            ' Nothing is checked on the request before use; an empty LoginID after trimming is
            ' still sent and left to the procedure to interpret.
            adoCommand1.BuildNewSQLCommand(g_SP_Proc_CUNSECurrM2MSummary)
            adoCommand1.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stSummReq.LoginID.Trim, ParameterDirection.Input)
            dtData = adoCommand1.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dtData) Then
                If Not dtData.Rows.Count < 1 Then
                    stResponseW.bStatus = True
                    stResponseW.Msg = ""
                    stResponseW.oRetObject = dtData
                Else
                    stResponseW.Msg = "No Data For NSE-SX M2M Summary "
                End If
            Else
                stResponseW.Msg = "Unable to get NSE-SX M2M Summary "
            End If
            Return stResponseW
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process NSE-SX M2M Summary"}
        End Try
    End Function

    ''' <summary>
    ''' Returns the BSE-SX M2M summary. Unlike its neighbours, it names the procedure with a literal
    ''' string instead of a g_SP_ constant, so this line must change if that procedure is renamed.
    ''' </summary>
    Public Function GetBSESXM2MSummary(ByVal stSummReq As mdlStructures.ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Dim stResponseW As mdlStructure.FuncResponse
        Dim dtData As DataTable
        Try
            stResponseW = New mdlStructure.FuncResponse
            stResponseW.bStatus = False
            Dim adoCommand1 As New clsADO
            adoCommand1.BuildNewSQLCommand("Proc_CUBSECurrM2MSummary")
            adoCommand1.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stSummReq.LoginID.Trim, ParameterDirection.Input)
            dtData = adoCommand1.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dtData) Then
                If Not dtData.Rows.Count < 1 Then
                    stResponseW.bStatus = True
                    stResponseW.Msg = ""
                    stResponseW.oRetObject = dtData
                Else
                    stResponseW.Msg = "No Data For BSE-SX M2M Summary "
                End If
            Else
                stResponseW.Msg = "Unable to get BSE-SX M2M Summary "
            End If
            Return stResponseW
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process BSE-SX M2M Summary"}
        End Try
    End Function

    Public Function GetMCXCurrM2MSummary(ByVal stSummReq As mdlStructures.ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse

        Dim stResponseW As mdlStructure.FuncResponse
        Dim dtData As DataTable
        Try
            stResponseW = New mdlStructure.FuncResponse
            stResponseW.bStatus = False
            Dim adoCommand1 As New clsADO
            adoCommand1.BuildNewSQLCommand(g_SP_Proc_CUMCXCurrM2MSummary)
            adoCommand1.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stSummReq.LoginID.Trim, ParameterDirection.Input)
            dtData = adoCommand1.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dtData) Then
                If Not dtData.Rows.Count < 1 Then
                    stResponseW.bStatus = True
                    stResponseW.Msg = ""
                    stResponseW.oRetObject = dtData
                Else
                    stResponseW.Msg = "No Data For MCX-SX M2M Summary "
                End If
            Else
                stResponseW.Msg = "Unable to get MCX-SX M2M Summary "
            End If
            Return stResponseW
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process MCX-SX M2M Summary"}
        End Try
    End Function

    Public Function GetCurrencyM2MReportData(ByVal ReqStru As mdlStructures.ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Dim stResponseW As mdlStructure.FuncResponse
        Dim dtData As DataTable
        Dim adoCommand1 As clsADO
        Try
            stResponseW = New mdlStructure.FuncResponse
            adoCommand1 = New clsADO
            adoCommand1.BuildNewSQLCommand(g_SP_PROC_CurrencyM2MReport)
            adoCommand1.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, ParameterDirection.Input)
            ' Unlike LoginID, this value is not trimmed, so whatever the caller put in
            ' DataWithZero reaches the procedure unchanged.
            adoCommand1.AddParameterToSQLCommand(SqlDbType.VarChar, "@FilterType", ReqStru.DataWithZero, ParameterDirection.Input)
            dtData = adoCommand1.GetDataTableFromSP(ConnectionString)

            ' Here bStatus is set only after the procedure call. If the call throws, execution
            ' goes straight to Catch, which builds its own failed response, so the order makes no
            ' difference to the result.
            stResponseW.bStatus = False
            If Not IsNothing(dtData) Then
                If Not dtData.Rows.Count < 1 Then
                    stResponseW.bStatus = True
                    stResponseW.Msg = ""
                    stResponseW.oRetObject = dtData
                Else
                    stResponseW.bStatus = False
                    stResponseW.Msg = " No Currnecy M2M Report Data Not found "
                End If
            Else
                ' Reached only when GetDataTableFromSP returns Nothing. An empty table goes to the
                ' earlier branch instead.
                stResponseW.Msg = " Unable to get Currnecy M2M Report details."
            End If
            Return stResponseW

        Catch ex As Exception
            Call ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Currnecy M2M Report details."}
        End Try
    End Function

    ''' <summary>
    ''' Same parameters and flow as GetCurrencyM2MReportData, but it runs the TM report procedure
    ''' held in g_SP_PROC_Globe_CurrencyTMReport.
    ''' </summary>
    Public Function GetCurrencyTMReportData(ByVal ReqStru As mdlStructures.ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Dim stResponseW As mdlStructure.FuncResponse
        Dim dtData As DataTable
        Dim adoCommand1 As clsADO
        Try
            stResponseW = New mdlStructure.FuncResponse
            adoCommand1 = New clsADO
            adoCommand1.BuildNewSQLCommand(g_SP_PROC_Globe_CurrencyTMReport)
            adoCommand1.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, ParameterDirection.Input)
            ' DataWithZero feeds @FilterType here too, so both the M2M and TM reports are filtered
            ' the same way from one request field.
            adoCommand1.AddParameterToSQLCommand(SqlDbType.VarChar, "@FilterType", ReqStru.DataWithZero, ParameterDirection.Input)
            dtData = adoCommand1.GetDataTableFromSP(ConnectionString)

            stResponseW.bStatus = False
            If Not IsNothing(dtData) Then
                If Not dtData.Rows.Count < 1 Then
                    stResponseW.bStatus = True
                    stResponseW.Msg = ""
                    stResponseW.oRetObject = dtData
                Else
                    stResponseW.bStatus = False
                    stResponseW.Msg = " No Currnecy TM Report Data Not found "
                End If
            Else
                stResponseW.Msg = " Unable to get Currnecy TM Report details."
            End If
            Return stResponseW

        Catch ex As Exception
            Call ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Currnecy TM Report details."}
        End Try
    End Function

    Public Function GetCurrArbitrageRepIData(ByVal stClientData As mdlStructures.ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Dim stResponseW As mdlStructure.FuncResponse
        Dim dtData As DataTable
        Dim adoCommand1 As clsADO
        Dim error_location As String = ""
        Try
            stResponseW = New mdlStructure.FuncResponse
            adoCommand1 = New clsADO
            adoCommand1.BuildNewSQLCommand(g_SP_Proc_CurrArbritageI)
            adoCommand1.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stClientData.Segment.Trim, ParameterDirection.Input)
            ' Filter is declared as SqlDbType.Int under the name @MyClients. Under Option Strict
            ' the Filter field must already be compatible with the parameter method's value
            ' argument.
            adoCommand1.AddParameterToSQLCommand(SqlDbType.Int, "@MyClients", stClientData.Filter, ParameterDirection.Input)

            dtData = adoCommand1.GetDataTableFromSP(ConnectionString)

            stResponseW.bStatus = False
            If Not IsNothing(dtData) Then
                If Not dtData.Rows.Count < 1 Then
                    stResponseW.bStatus = True
                    stResponseW.Msg = ""
                    stResponseW.oRetObject = dtData
                Else
                    stResponseW.bStatus = False
                    ' bStatus was already False from the line before the If. The reassignment here
                    ' keeps the Else branch self-contained without changing the outcome.
                    stResponseW.Msg = "Currency Arbitrage Report I Data Not found "
                End If
            Else
                stResponseW.Msg = " Unable to get Currency Arbitrage Report I Data."
            End If
            Return stResponseW
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process Currency  Arbitrage Report I."}
        End Try
    End Function

    ''' <summary>
    ''' Detail counterpart taking a stDealerIDRequest. It sends both Segment and DealerID trimmed,
    ''' so Nothing in either field ends in the Catch block's failure response.
    ''' </summary>
    Public Function GetCurrArbitrageRepIDetData(ByVal stClientData As mdlStructures.stDealerIDRequest) As ClassLibrary.mdlStructure.FuncResponse
        Dim stResponseW As mdlStructure.FuncResponse
        Dim dtData As DataTable
        Dim adoCommand1 As clsADO
        Dim error_location As String = ""
        Try
            stResponseW = New mdlStructure.FuncResponse
            adoCommand1 = New clsADO
            adoCommand1.BuildNewSQLCommand(g_SP_PRoc_CurrArbritageIDetails)
            adoCommand1.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stClientData.Segment.Trim, ParameterDirection.Input)
            ' DealerID narrows the result to one dealer within the segment. The empty-table
            ' message below is returned whenever that pair yields no rows.
            adoCommand1.AddParameterToSQLCommand(SqlDbType.VarChar, "@DealerID", stClientData.DealerID.Trim, ParameterDirection.Input)

            dtData = adoCommand1.GetDataTableFromSP(ConnectionString)

            stResponseW.bStatus = False
            If Not IsNothing(dtData) Then
                If Not dtData.Rows.Count < 1 Then
                    stResponseW.bStatus = True
                    stResponseW.Msg = ""
                    stResponseW.oRetObject = dtData
                Else
                    stResponseW.bStatus = False
                    stResponseW.Msg = "Currency Arbitrage Report I Details Data Not found "
                End If
            Else
                stResponseW.Msg = " Unable to get Currency Arbitrage Report I Details Data."
            End If
            Return stResponseW

        Catch ex As Exception
            Call ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process Currency  Arbitrage Report I Details Data."}
        End Try
    End Function

    ''' <summary>
    ''' Fetches combined intraday data by DealerID and BranchCode. The messages speak of client
    ''' position, so callers see "Client Position" text for this commodity procedure.
    ''' </summary>
    Public Function GetCLCommIntradayCombined(stDataReq As mdlStructures.stDealerIDRequest) As ClassLibrary.mdlStructure.FuncResponse
        Dim stResponseW As mdlStructure.FuncResponse
        Dim dtData As DataTable
        Dim adoCommand1 As clsADO

        Try
            stResponseW = New mdlStructure.FuncResponse
            adoCommand1 = New clsADO

            ' The procedure name is copied into a local before building the command; the local is
            ' used for nothing else here.
            Dim error_Location As String = g_SP_Proc_CLCommIntradayCombined
            adoCommand1.BuildNewSQLCommand(error_Location)
            adoCommand1.AddParameterToSQLCommand(SqlDbType.VarChar, "@DealerID", stDataReq.DealerID.Trim, ParameterDirection.Input)
            adoCommand1.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", stDataReq.BranchCode.Trim, ParameterDirection.Input)
            dtData = adoCommand1.GetDataTableFromSP(ConnectionString)

            stResponseW.bStatus = False
            If Not IsNothing(dtData) Then
                If Not dtData.Rows.Count < 1 Then
                    stResponseW.bStatus = True
                    stResponseW.Msg = ""
                    stResponseW.oRetObject = dtData
                Else
                    ' Unlike the report methods, this branch relies on the False set before the If
                    ' and does not reset bStatus itself.
                    stResponseW.Msg = " Client Position Not found "
                End If
            Else
                stResponseW.Msg = " Unable to get Client Position Details."
            End If
            Return stResponseW

        Catch ex As Exception
            Call ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Client Position details."}
        End Try
    End Function
    Public Function GetDealerWiseIntradayCombined(stDataReq As mdlStructures.stDealerIDRequest) As ClassLibrary.mdlStructure.FuncResponse
        Dim stResponseW As mdlStructure.FuncResponse
        Dim dtData As DataTable
        Dim adoCommand1 As clsADO

        Try
            stResponseW = New mdlStructure.FuncResponse
            adoCommand1 = New clsADO

            Dim error_Location As String = g_SP_Proc_DealerWiseIntradayCombined
            adoCommand1.BuildNewSQLCommand(error_Location)
            adoCommand1.AddParameterToSQLCommand(SqlDbType.VarChar, "@DealerID", stDataReq.DealerID.Trim, ParameterDirection.Input)
            ' The value bound to @Loginid is taken from the BranchCode field, so callers must put
            ' the expected value in BranchCode.
            adoCommand1.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", stDataReq.BranchCode.Trim, ParameterDirection.Input)
            ' @Flag is declared Int while the other two parameters are VarChar. DataWithZero is
            ' passed without conversion at this point.
            adoCommand1.AddParameterToSQLCommand(SqlDbType.Int, "@Flag", stDataReq.DataWithZero, ParameterDirection.Input)
            dtData = adoCommand1.GetDataTableFromSP(ConnectionString)

            stResponseW.bStatus = False
            If Not IsNothing(dtData) Then
                If Not dtData.Rows.Count < 1 Then
                    stResponseW.bStatus = True
                    stResponseW.Msg = ""
                    stResponseW.oRetObject = dtData
                Else
                    ' These messages are the same as in GetCLCommIntradayCombined, so Msg alone
                    ' does not show which of the two calls failed.
                    stResponseW.Msg = " Client Position Not found "
                End If
            Else
                stResponseW.Msg = " Unable to get Client Position Details."
            End If
            Return stResponseW

        Catch ex As Exception
            Call ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Client Position details."}
        End Try
    End Function

#Region "---Commodity Arbitrage REport---"
    Public Function GetCommArbitrageRep3Data(ByVal stClientData As mdlStructures.ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Dim stResponseW As mdlStructure.FuncResponse
        Dim dtData As DataTable
        Dim adoCommand1 As clsADO
        Dim error_location As String = ""
        Try
            stResponseW = New mdlStructure.FuncResponse
            adoCommand1 = New clsADO
            adoCommand1.BuildNewSQLCommand(g_SP_Proc_CommArbriTage3)
            ' @iView is declared VarChar, while the DealerWise method sends the same request field
            ' as Int. Each procedure receives the type declared at its own call.
            adoCommand1.AddParameterToSQLCommand(SqlDbType.VarChar, "@iView", stClientData.DataWithZero, ParameterDirection.Input)

            dtData = adoCommand1.GetDataTableFromSP(ConnectionString)

            stResponseW.bStatus = False
            If Not IsNothing(dtData) Then
                If Not dtData.Rows.Count < 1 Then
                    stResponseW.bStatus = True
                    stResponseW.Msg = ""
                    stResponseW.oRetObject = dtData
                Else
                    stResponseW.bStatus = False
                    stResponseW.Msg = " No Comm Arbitrage Report Summary Data Not found "
                End If
            Else
                stResponseW.Msg = " Unable to get Comm Arbitrage Report Summary Data."
            End If
            Return stResponseW

        Catch ex As Exception
            Call ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process Comm  Arbitrage Report Summary Data."}
        End Try
    End Function

    Public Function GetCommArbitrageRep3Details(ByVal stDealerData As mdlStructures.stDealerIDRequest) As ClassLibrary.mdlStructure.FuncResponse
        Dim stResponseW As mdlStructure.FuncResponse
        Dim dtData As DataTable
        Dim adoCommand1 As clsADO
        Try
            stResponseW = New mdlStructure.FuncResponse
            adoCommand1 = New clsADO
            adoCommand1.BuildNewSQLCommand(g_SP_Proc_CommArbitage3Details)
            adoCommand1.AddParameterToSQLCommand(SqlDbType.VarChar, "@DealerID", stDealerData.DealerID.Trim, ParameterDirection.Input)
            ' DataWithZero is not trimmed here, while DealerID on the line above is.
            adoCommand1.AddParameterToSQLCommand(SqlDbType.VarChar, "@iView", stDealerData.DataWithZero, ParameterDirection.Input)
            dtData = adoCommand1.GetDataTableFromSP(ConnectionString)

            stResponseW.bStatus = False
            If Not IsNothing(dtData) Then
                If Not dtData.Rows.Count < 1 Then
                    stResponseW.bStatus = True
                    stResponseW.Msg = ""
                    stResponseW.oRetObject = dtData
                Else
                    stResponseW.bStatus = False
                    stResponseW.Msg = " No Comm Arbitrage Report Client Data Not found "
                End If
            Else
                stResponseW.Msg = " Unable to get Comm Arbitrage Report Client Data."
            End If
            Return stResponseW

        Catch ex As Exception
            Call ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process Comm  Arbitrage Report Client Data."}
        End Try
    End Function

    Public Function GetCommArbitrageRepIData(ByVal stClientData As mdlStructures.ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Dim stResponseW As mdlStructure.FuncResponse
        Dim dtData As DataTable
        Dim adoCommand1 As clsADO
        Dim error_location As String = ""
        Try
            stResponseW = New mdlStructure.FuncResponse
            adoCommand1 = New clsADO
            adoCommand1.BuildNewSQLCommand(g_SP_Proc_CommArbritageI)
            adoCommand1.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stClientData.Segment.Trim, ParameterDirection.Input)
            ' As in the currency version, Filter is bound as an Int parameter, and no login
            ' reaches the procedure.
            adoCommand1.AddParameterToSQLCommand(SqlDbType.Int, "@MyClients", stClientData.Filter, ParameterDirection.Input)

            dtData = adoCommand1.GetDataTableFromSP(ConnectionString)

            stResponseW.bStatus = False
            If Not IsNothing(dtData) Then
                If Not dtData.Rows.Count < 1 Then
                    stResponseW.bStatus = True
                    stResponseW.Msg = ""
                    stResponseW.oRetObject = dtData
                Else
                    stResponseW.bStatus = False
                    stResponseW.Msg = "Comm Arbitrage Report I Data Not found "
                End If
            Else
                stResponseW.Msg = " Unable to get Comm Arbitrage Report I Data."
            End If
            Return stResponseW
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process Comm  Arbitrage Report I."}
        End Try
    End Function

    ''' <summary>
    ''' Commodity counterpart of GetCurrArbitrageRepIDetData. It sends Segment and DealerID, both
    ''' trimmed, to the commodity detail procedure.
    ''' </summary>
    Public Function GetCommArbitrageRepIDetData(ByVal stClientData As mdlStructures.stDealerIDRequest) As ClassLibrary.mdlStructure.FuncResponse
        Dim stResponseW As mdlStructure.FuncResponse
        Dim dtData As DataTable
        Dim adoCommand1 As clsADO
        Dim error_location As String = ""
        Try
            stResponseW = New mdlStructure.FuncResponse
            adoCommand1 = New clsADO
            adoCommand1.BuildNewSQLCommand(g_SP_Proc_CommArbitageIDetails)
            adoCommand1.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stClientData.Segment.Trim, ParameterDirection.Input)
            adoCommand1.AddParameterToSQLCommand(SqlDbType.VarChar, "@DealerID", stClientData.DealerID.Trim, ParameterDirection.Input)

            ' The table comes back under the same rules as every other method: Nothing gives the
            ' "Unable to get" message, zero rows gives "Not found", and anything else succeeds.
            dtData = adoCommand1.GetDataTableFromSP(ConnectionString)

            stResponseW.bStatus = False
            If Not IsNothing(dtData) Then
                If Not dtData.Rows.Count < 1 Then
                    stResponseW.bStatus = True
                    stResponseW.Msg = ""
                    stResponseW.oRetObject = dtData
                Else
                    stResponseW.bStatus = False
                    stResponseW.Msg = "Comm Arbitrage Report I Details Data Not found "
                End If
            Else
                stResponseW.Msg = " Unable to get Comm Arbitrage Report I Details Data."
            End If
            Return stResponseW

        Catch ex As Exception
            ' Failures are logged and reported with a message specific to this detail report,
            ' which is the only way callers can tell this failure from the summary report's.
            Call ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process Comm  Arbitrage Report I Details Data."}
        End Try
    End Function
#End Region

End Class
