' Fetches terminal, family, option-premium, in/out-of-the-money, collateral, all-segment position,
' currency position and currency trade data by running stored procedures, and reports each outcome
' as a FuncResponse. Every public function creates its own clsADO, builds a command for one
' procedure, adds input parameters (mostly trimmed strings), and fills a DataTable through
' GetDataTableFromSP on the shared ConnectionString. The result is mapped the same way each time:
' Nothing gives an "Unable" message, zero rows a "Not found" message, and one or more rows set
' bStatus True with the table in oRetObject. No state is kept between calls, so the functions can
' be called in any order. Exceptions are passed to ErrorLog and come back as a failure response,
' not thrown to the caller.
Option Strict Off
Option Explicit On
Imports System.Data
Imports System.Data.SqlClient
Imports ClassLibrary
Imports ClassLibrary.mdlStructure
Imports ClassLibrary.mdlCommon
Imports xHawkEyeStructures.mdlStructures

Partial Public Class clsBusLogic
    Inherits clsLimit

#Region "TerminalWise Summary Starts Here"
    ''New Functionality -- 6th aug 2014
    Public Function GetTerminalWiseDealerSummary(ByVal stDataReq As stDealerIDRequest) As FuncResponse
        ' Runs the terminal-wise summary procedure for one dealer, branch and segment. The
        ' request's DealerID is sent as @TerminalID. On success the bare DataTable is returned,
        ' with no wrapper.
        Try
            Dim dtTemp As DataTable
            Dim objCls As New clsADO
            Dim funcResp As New FuncResponse
            Dim pSPName As String = g_SP_Proc_TerminalWiseSummary
            objCls.BuildNewSQLCommand(pSPName)
            ' Trim is called on each request field, so a Nothing field throws a
            ' NullReferenceException here. The Catch below turns that into the generic failure
            ' response, and the procedure never runs.
            objCls.AddParameterToSQLCommand(SqlDbType.VarChar, "@TerminalID", stDataReq.DealerID.Trim, ParameterDirection.Input)
            objCls.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", stDataReq.BranchCode.Trim, ParameterDirection.Input)
            objCls.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stDataReq.Segment.Trim, ParameterDirection.Input)
            dtTemp = objCls.GetDataTableFromSP(ConnectionString)
            ' The response starts as a failure, so the two unsuccessful branches only need to set
            ' Msg. Only a table with rows changes bStatus to True.
            funcResp.bStatus = False
            ' A Nothing result and an empty table are reported differently. For example,
            ' Rows.Count 0 gives bStatus False with the not-found text, while Rows.Count 1 already
            ' counts as success.
            If IsNothing(dtTemp) = False Then
                If dtTemp.Rows.Count >= 1 Then
                    funcResp.bStatus = True
                    funcResp.Msg = ""
                    funcResp.oRetObject = dtTemp
                Else
                    funcResp.Msg = " Terminal Wise Data  Not found. "
                End If
            Else
                funcResp.Msg = " Unable to get Terminal Wise Data."
            End If
            Return funcResp
        Catch ex As Exception
            ' The exception is logged and a new response is returned, so the caller gets a
            ' FuncResponse instead of an exception.
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Terminal Wise Data."}
        End Try
    End Function

#End Region


#Region "Family Representative ClientPosition"

    ''' <summary>
    ''' Gets family-wise client positions for a login, segment and family code. IsBOD chooses which
    ''' of two procedures runs, and both take the same three parameters.
    ''' </summary>
    Public Function getFamRepClPosnData(ByVal pLoginId As String, ByVal pSegment As String, ByVal IsBOD As Boolean, ByVal pFamilyCode As String) As FuncResponse
        Try
            Dim dtTemp As DataTable
            Dim objCls As New clsADO
            Dim funcResp As New FuncResponse
            Dim prsData As New stClientDetails
            Dim pSPName As String
            ' IsBOD True runs g_SP_Proc_FamilyCdWiseClientposition, and False runs
            ' g_SP_Proc_FamilyCdWiseClientIntposition. The response shape is the same either way,
            ' so callers need not know which procedure ran.
            If IsBOD = True Then
                pSPName = g_SP_Proc_FamilyCdWiseClientposition
            Else
                pSPName = g_SP_Proc_FamilyCdWiseClientIntposition
            End If
            objCls.BuildNewSQLCommand(pSPName)
            objCls.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", pLoginId.Trim, ParameterDirection.Input)
            objCls.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", pSegment.Trim, ParameterDirection.Input)
            objCls.AddParameterToSQLCommand(SqlDbType.VarChar, "@FamilyCode", pFamilyCode.Trim, ParameterDirection.Input)
            dtTemp = objCls.GetDataTableFromSP(ConnectionString)
            funcResp.bStatus = False
            If IsNothing(dtTemp) = False Then
                If dtTemp.Rows.Count >= 1 Then
                    funcResp.bStatus = True
                    funcResp.Msg = ""
                    ' Here the table is wrapped in stClientDetails.dtClientData rather than
                    ' returned bare, so callers must cast oRetObject to stClientDetails for this
                    ' function.
                    prsData.dtClientData = dtTemp
                    funcResp.oRetObject = prsData
                Else
                    funcResp.Msg = " Family Wise Data  Not found "
                End If
            Else
                funcResp.Msg = " Unable to get Family Wise Data."
            End If
            Return funcResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Family Wise Data."}
        End Try
    End Function

#End Region

#Region "Client Option Premium"

    ''' <summary>
    ''' Gets option premium rows for one client within a branch. Both codes are trimmed, and the
    ''' table is returned unwrapped in oRetObject.
    ''' </summary>
    Public Function getOptionPremData(ByVal sClientCode As String, ByVal sBranchCode As String) As FuncResponse
        Try
            Dim dtTemp As DataTable
            Dim objCls As New clsADO
            Dim funcResp As New FuncResponse
            objCls.BuildNewSQLCommand(g_SP_Proc_OptionPremium)
            objCls.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", sClientCode.Trim, ParameterDirection.Input)
            objCls.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", sBranchCode.Trim, ParameterDirection.Input)
            dtTemp = objCls.GetDataTableFromSP(ConnectionString)
            funcResp.bStatus = False
            If IsNothing(dtTemp) = False Then
                If dtTemp.Rows.Count >= 1 Then
                    funcResp.bStatus = True
                    funcResp.Msg = ""
                    funcResp.oRetObject = dtTemp
                Else
                    funcResp.bStatus = False
                    funcResp.Msg = " Client Data for Option Premium Not found "
                End If
            Else
                funcResp.Msg = " Unable to get Client Data for Option Premium."
            End If
            Return funcResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Client Data for Option Premium."}
        End Try
    End Function

#End Region

#Region " In The Money Out The Money "

    ''' <summary>
    ''' Returns through the function-name variable instead of Return. The response is created first,
    ''' so every path, including the Catch, leaves a FuncResponse in getInMoneyOutMoneyIData when
    ''' the function ends.
    ''' </summary>
    Public Function getInMoneyOutMoneyIData(ByVal stScripReq As ClientPosnRequest) As FuncResponse
        Try
            getInMoneyOutMoneyIData = New FuncResponse
            Dim retsql As Boolean
            Dim dtTemp As DataTable
            Dim objCls As New clsADO
            objCls.BuildNewSQLCommand(g_SP_Proc_InTheMoneyOutTheMoney)
            objCls.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stScripReq.LoginID.Trim, ParameterDirection.Input)
            ' Request fields are sent under different parameter names. Filter goes to @TickValue,
            ' DataWithZero to @Option, Filter1 to @ExpiryOption, and Expiry to @Expiry.
            objCls.AddParameterToSQLCommand(SqlDbType.Int, "@TickValue", stScripReq.Filter, ParameterDirection.Input)
            objCls.AddParameterToSQLCommand(SqlDbType.Int, "@Option", stScripReq.DataWithZero, ParameterDirection.Input)
            ' isParameterExists checks the named procedure on ConnectionString before the call is
            ' made. @ExpiryOption is therefore sent only when that procedure declares it, and the
            ' same code works whether or not it does.
            retsql = isParameterExists(g_SP_Proc_InTheMoneyOutTheMoney, "@ExpiryOption", ConnectionString)
            If retsql = True Then
                objCls.AddParameterToSQLCommand(SqlDbType.Int, "@ExpiryOption", stScripReq.Filter1, ParameterDirection.Input)
            End If
            ' @Expiry is added on every call, after the optional parameter.
            objCls.AddParameterToSQLCommand(SqlDbType.Int, "@Expiry", stScripReq.Expiry, ParameterDirection.Input)
            dtTemp = objCls.GetDataTableFromSP(ConnectionString)
            ' The response is set to False only after the table is read. The not-found branch then
            ' restates False explicitly.
            getInMoneyOutMoneyIData.bStatus = False
            If IsNothing(dtTemp) = False Then
                If dtTemp.Rows.Count >= 1 Then
                    getInMoneyOutMoneyIData.bStatus = True
                    getInMoneyOutMoneyIData.Msg = ""
                    getInMoneyOutMoneyIData.oRetObject = dtTemp
                Else
                    getInMoneyOutMoneyIData.bStatus = False
                    getInMoneyOutMoneyIData.Msg = " Client Data for 'In The Money / Out the Money' Not found "
                End If
            Else
                getInMoneyOutMoneyIData.Msg = " Unable to get Client Data for In The Money / Out The Money."
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Assigning to the function name here makes this failure response the value the
            ' function returns.
            getInMoneyOutMoneyIData = New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Client Data for In The Money Out The Money."}
        End Try
    End Function
    ' Change 28-03-2013
    Public Function MappedEntityID(ByVal LoginID As ClientPosnRequest) As FuncResponse
        ' Looks up mapped entity IDs for a login. The parameter named LoginID is the whole
        ' ClientPosnRequest, and only its LoginID field is used.
        Try
            Dim dtTemp As DataTable
            Dim objCls As New clsADO
            Dim funcResp As New FuncResponse
            objCls.BuildNewSQLCommand(g_SP_Proc_MappedEntityID)
            objCls.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", LoginID.LoginID.Trim, ParameterDirection.Input)
            dtTemp = objCls.GetDataTableFromSP(ConnectionString)
            funcResp.bStatus = False
            If IsNothing(dtTemp) = False Then
                If dtTemp.Rows.Count >= 1 Then
                    funcResp.bStatus = True
                    funcResp.Msg = ""
                    funcResp.oRetObject = dtTemp
                Else
                    funcResp.bStatus = False
                    funcResp.Msg = " Client Data for MappedEntityID Not found "
                End If
            Else
                funcResp.Msg = " Unable to get MappedEntityID."
            End If
            Return funcResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get MappedEntityID."}
        End Try
    End Function

    ''' <summary>
    ''' Second in/out-of-the-money query. It sends only the login, none of the filter or expiry
    ''' fields used by getInMoneyOutMoneyIData, and it also returns through its own name.
    ''' </summary>
    Public Function getInMoneyOutMoneyDataII(ByVal sReqstru As ClientPosnRequest) As FuncResponse
        Try
            getInMoneyOutMoneyDataII = New FuncResponse
            ' Set to False before the query, so both unsuccessful branches below only assign Msg.
            getInMoneyOutMoneyDataII.bStatus = False
            Dim dtTemp As DataTable
            Dim objCls As New clsADO
            objCls.BuildNewSQLCommand(g_SP_PROC_OptionITMOTM)
            objCls.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", sReqstru.LoginID.Trim, ParameterDirection.Input)
            dtTemp = objCls.GetDataTableFromSP(ConnectionString)
            If IsNothing(dtTemp) = False Then
                If dtTemp.Rows.Count >= 1 Then
                    getInMoneyOutMoneyDataII.bStatus = True
                    getInMoneyOutMoneyDataII.Msg = ""
                    getInMoneyOutMoneyDataII.oRetObject = dtTemp
                Else
                    getInMoneyOutMoneyDataII.Msg = "No Data For In The Money Out The Money II"
                End If
            Else
                getInMoneyOutMoneyDataII.Msg = "Unable to Get Data For In The Money Out The Money II"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            getInMoneyOutMoneyDataII = New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For In The Money Out The Money II"}
        End Try
    End Function


#End Region

#Region "Collateral Data"

    ''' <summary>
    ''' sType picks the collateral report. "C" runs g_SP_PROC_CashCollateralReport and "F" runs
    ''' g_SP_PROC_FNOCollateralReport, after trimming.
    ''' </summary>
    Public Function getCollateralData(ByVal stCollData As ClientPosnRequest, ByVal sType As String) As FuncResponse
        Try
            Dim dtTemp As DataTable
            Dim objCls As New clsADO
            Dim funcResp As New FuncResponse
            ' For any other sType this stays empty and is passed to BuildNewSQLCommand as is.
            Dim pSpName As String = ""
            If sType.Trim = "C" Then
                pSpName = g_SP_PROC_CashCollateralReport
            ElseIf sType.Trim = "F" Then
                pSpName = g_SP_PROC_FNOCollateralReport
            End If
            objCls.BuildNewSQLCommand(pSpName)
            objCls.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stCollData.ClientCode.Trim, ParameterDirection.Input)
            objCls.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stCollData.LoginID.Trim, ParameterDirection.Input)
            ' Series is passed as @Filter without Trim, unlike the two code fields above.
            objCls.AddParameterToSQLCommand(SqlDbType.VarChar, "@Filter", stCollData.Series, ParameterDirection.Input)
            dtTemp = objCls.GetDataTableFromSP(ConnectionString)
            funcResp.bStatus = False
            If IsNothing(dtTemp) = False Then
                If dtTemp.Rows.Count >= 1 Then
                    funcResp.bStatus = True
                    funcResp.Msg = ""
                    funcResp.oRetObject = dtTemp
                Else
                    funcResp.bStatus = False
                    funcResp.Msg = " Client Data for Collateral Not found "
                End If
            Else
                funcResp.Msg = " Unable to get Client Data for Collateral."
            End If
            Return funcResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Client Data for Collateral."}
        End Try
    End Function
    ''' <summary>
    ''' Gets cash collateral details for one client and login using stClientPosnRequestNew. Only
    ''' ClientCode and LoginID are read, and the table is returned unwrapped.
    ''' </summary>
    Public Function getCollateralDetails(ByVal stCollData As stClientPosnRequestNew) As FuncResponse
        Try
            Dim dtTemp As DataTable
            Dim objCls As New clsADO
            Dim funcResp As New FuncResponse
            objCls.BuildNewSQLCommand(g_SP_PROC_CashCollateralDetails)
            objCls.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stCollData.ClientCode.Trim, ParameterDirection.Input)
            objCls.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stCollData.LoginID.Trim, ParameterDirection.Input)
            dtTemp = objCls.GetDataTableFromSP(ConnectionString)
            funcResp.bStatus = False
            If IsNothing(dtTemp) = False Then
                If dtTemp.Rows.Count >= 1 Then
                    funcResp.bStatus = True
                    funcResp.Msg = ""
                    funcResp.oRetObject = dtTemp
                Else
                    funcResp.bStatus = False
                    funcResp.Msg = " Client Data for Collateral Details Not found "
                End If
            Else
                funcResp.Msg = " Unable to get Client Data for Collateral Details."
            End If
            Return funcResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Client Data for Collateral Details."}
        End Try
    End Function

    ''' <summary>
    ''' Same flow as getCollateralDetails but runs g_SP_PROC_CashHoldingDetails. Both fields are
    ''' trimmed, so a Nothing code ends in the Catch.
    ''' </summary>
    Public Function getCashHoldingDetails(ByVal stCollData As stClientPosnRequestNew) As FuncResponse
        Try
            Dim dtTemp As DataTable
            Dim objCls As New clsADO
            Dim funcResp As New FuncResponse
            objCls.BuildNewSQLCommand(g_SP_PROC_CashHoldingDetails)
            objCls.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stCollData.ClientCode.Trim, ParameterDirection.Input)
            objCls.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stCollData.LoginID.Trim, ParameterDirection.Input)
            dtTemp = objCls.GetDataTableFromSP(ConnectionString)
            funcResp.bStatus = False
            If IsNothing(dtTemp) = False Then
                If dtTemp.Rows.Count >= 1 Then
                    funcResp.bStatus = True
                    funcResp.Msg = ""
                    funcResp.oRetObject = dtTemp
                Else
                    funcResp.bStatus = False
                    funcResp.Msg = " Client Data for Cash Holding Details Not found "
                End If
            Else
                funcResp.Msg = " Unable to get Client Data for Cash Holding Details."
            End If
            Return funcResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Client Data for Cash Holding Details."}
        End Try
    End Function

#End Region


#Region "All Segment Client Position Data"

    ''' <summary>
    ''' Gets client positions across segments for a login, client and segment. All three values are
    ''' trimmed and sent as VarChar, and the DataTable goes directly into oRetObject.
    ''' </summary>
    Public Function GetAllSegClientPosnData(ByVal stClPosnReq As stAllSegClientPosnDataRequest) As FuncResponse
        Try
            Dim dtTemp As DataTable
            Dim objCls As New clsADO
            Dim funcResp As New FuncResponse
            objCls.BuildNewSQLCommand(g_SP_PROC_AllSegmentClientPosn)
            objCls.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClPosnReq.LoginID.Trim, ParameterDirection.Input)
            objCls.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stClPosnReq.ClientCode.Trim, ParameterDirection.Input)
            objCls.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stClPosnReq.Segment.Trim, ParameterDirection.Input)
            dtTemp = objCls.GetDataTableFromSP(ConnectionString)
            funcResp.bStatus = False
            If IsNothing(dtTemp) = False Then
                If dtTemp.Rows.Count >= 1 Then
                    funcResp.bStatus = True
                    funcResp.Msg = ""
                    funcResp.oRetObject = dtTemp
                Else
                    funcResp.bStatus = False
                    funcResp.Msg = " All Segment Client Position Data Not found "
                End If
            Else
                funcResp.Msg = " Unable to Get All Segment Client Position Data."
            End If
            Return funcResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process Get All Segment Client Position Data."}
        End Try
    End Function
#End Region


#Region " NSE-SX Currency Client Positon With BOD"

    ''' <summary>
    ''' Gets NSE-SX currency positions with BOD for one client and login. Like the family function,
    ''' the table is wrapped in stClientDetails.
    ''' </summary>
    Public Function GetCurrencyClPosnBod(ByVal stReq As ClientPosnRequest) As FuncResponse
        Try
            Dim dtTemp As DataTable
            Dim objCls As New clsADO
            Dim funcResp As New FuncResponse
            ' The local variable has the same name as its type. The New clause refers to the type,
            ' and later uses refer to this instance.
            Dim stClientDetails As New stClientDetails
            objCls.BuildNewSQLCommand(g_SP_Proc_CUClientPosnBod)
            objCls.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stReq.ClientCode.Trim, ParameterDirection.Input)
            objCls.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)

            dtTemp = objCls.GetDataTableFromSP(ConnectionString)
            funcResp.bStatus = False
            If IsNothing(dtTemp) = False Then
                If dtTemp.Rows.Count >= 1 Then
                    funcResp.bStatus = True
                    funcResp.Msg = ""
                    stClientDetails.dtClientData = dtTemp
                    funcResp.oRetObject = stClientDetails
                Else
                    funcResp.Msg = " NSE-SX Client Position Data With BOD Not found "
                End If
            Else
                funcResp.Msg = " Unable to get NSE-SX Client Position Details."
            End If
            Return funcResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get NSE-SX Client Position details."}
        End Try
    End Function
#End Region

#Region " BSE-SX Currency Client Positon With BOD"

    ''' <summary>
    ''' BSE-SX counterpart of GetCurrencyClPosnBod. It takes a ClientPositionDataRequest instead of
    ''' a ClientPosnRequest and runs g_SP_Proc_BSESXClientPosnBod, with the result also wrapped in
    ''' stClientDetails.
    ''' </summary>
    Public Function GetBSECurrencyClPosnBod(ByVal stReq As ClientPositionDataRequest) As FuncResponse
        Try
            Dim dtTemp As DataTable
            Dim objCls As New clsADO
            Dim funcResp As New FuncResponse
            Dim stClientDetails As New stClientDetails
            objCls.BuildNewSQLCommand(g_SP_Proc_BSESXClientPosnBod)
            objCls.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)
            objCls.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stReq.ClientCode.Trim, ParameterDirection.Input)
            dtTemp = objCls.GetDataTableFromSP(ConnectionString)
            funcResp.bStatus = False
            If IsNothing(dtTemp) = False Then
                If dtTemp.Rows.Count >= 1 Then
                    funcResp.bStatus = True
                    funcResp.Msg = ""
                    stClientDetails.dtClientData = dtTemp
                    funcResp.oRetObject = stClientDetails
                Else
                    funcResp.Msg = " BSE-SX Client Position Data With BOD Not found "
                End If
            Else
                funcResp.Msg = " Unable to get BSE-SX Client Position Details."
            End If
            Return funcResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get BSE-SX Client Position details."}
        End Try
    End Function
#End Region

#Region " Fan NSE-SX Currency Client Positon With BOD"

    ''' <summary>
    ''' Runs g_SP_Proc_FamNseCUClientPosnBod with the same parameters and the same messages as
    ''' GetCurrencyClPosnBod. A caller therefore cannot tell the two apart from Msg alone.
    ''' </summary>
    Public Function GetFamCurrencyClPosnBod(ByVal stReq As ClientPosnRequest) As FuncResponse
        Try
            Dim dtTemp As DataTable
            Dim objCls As New clsADO
            Dim funcResp As New FuncResponse
            Dim stClientDetails As New stClientDetails
            objCls.BuildNewSQLCommand(g_SP_Proc_FamNseCUClientPosnBod)
            objCls.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stReq.ClientCode.Trim, ParameterDirection.Input)
            objCls.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)
            dtTemp = objCls.GetDataTableFromSP(ConnectionString)
            funcResp.bStatus = False
            If IsNothing(dtTemp) = False Then
                If dtTemp.Rows.Count >= 1 Then
                    funcResp.bStatus = True
                    funcResp.Msg = ""
                    stClientDetails.dtClientData = dtTemp
                    funcResp.oRetObject = stClientDetails
                Else
                    funcResp.Msg = " NSE-SX Client Position Data With BOD Not found "
                End If
            Else
                funcResp.Msg = " Unable to get NSE-SX Client Position Details."
            End If
            Return funcResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get NSE-SX Client Position details."}
        End Try
    End Function
#End Region

#Region " Currency Trades Summary Data"

    ''' <summary>
    ''' Gets client-wise NSE-SX currency trades and returns through the function name. The response
    ''' starts as False, so only the branch with rows changes bStatus.
    ''' </summary>
    Public Function GetCurrencyTrades(ByVal stReqStru As ClientPosnRequest) As FuncResponse
        Try
            GetCurrencyTrades = New FuncResponse
            GetCurrencyTrades.bStatus = False
            Dim dtTemp As DataTable
            Dim objCls As New clsADO
            objCls.BuildNewSQLCommand(g_SP_Proc_CUClWiseCurrTrades)
            objCls.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stReqStru.ClientCode.Trim, ParameterDirection.Input)
            objCls.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReqStru.LoginID.Trim, ParameterDirection.Input)
            dtTemp = objCls.GetDataTableFromSP(ConnectionString)
            If IsNothing(dtTemp) = False Then
                If dtTemp.Rows.Count >= 1 Then
                    ' Msg is cleared only in this branch, which needs at least one row. An empty
                    ' Msg with bStatus True therefore always comes with a table in oRetObject.
                    GetCurrencyTrades.Msg = ""
                    GetCurrencyTrades.bStatus = True
                    GetCurrencyTrades.oRetObject = dtTemp
                Else
                    GetCurrencyTrades.Msg = " No NSE-SX Trades Data found "
                End If
            Else
                GetCurrencyTrades.Msg = "Unable to process NSE-SX Trades Data"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' The Catch puts a new response in the function name and discards any fields already
            ' set on the earlier one.
            GetCurrencyTrades = New FuncResponse With {.bStatus = False, .Msg = "Failed to Process NSE-SX Trades Request"}
        End Try
    End Function
#End Region


#Region " BSE-SX Currency Trades Summary Data"

    ''' <summary>
    ''' BSE-SX counterpart of GetCurrencyTrades. It runs g_SP_Proc_BSESXClWiseTrades with the same
    ''' two trimmed parameters and the same handling of Nothing, empty and filled tables.
    ''' </summary>
    Public Function GetBSECurrencyTrades(ByVal stReqStru As ClientPosnRequest) As FuncResponse
        Try
            GetBSECurrencyTrades = New FuncResponse
            GetBSECurrencyTrades.bStatus = False
            Dim dtTemp As DataTable
            Dim objCls As New clsADO
            objCls.BuildNewSQLCommand(g_SP_Proc_BSESXClWiseTrades)
            objCls.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stReqStru.ClientCode.Trim, ParameterDirection.Input)
            objCls.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReqStru.LoginID.Trim, ParameterDirection.Input)
            dtTemp = objCls.GetDataTableFromSP(ConnectionString)
            If IsNothing(dtTemp) = False Then
                If dtTemp.Rows.Count >= 1 Then
                    GetBSECurrencyTrades.Msg = ""
                    GetBSECurrencyTrades.bStatus = True
                    GetBSECurrencyTrades.oRetObject = dtTemp
                Else
                    GetBSECurrencyTrades.Msg = " No BSE-SX Trades Data found "
                End If
            Else
                GetBSECurrencyTrades.Msg = "Unable to process BSE-SX Trades Data"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' As in GetCurrencyTrades, the failure response assigned here is what reaches the
            ' caller after the exception has been logged.
            GetBSECurrencyTrades = New FuncResponse With {.bStatus = False, .Msg = "Failed to Process BSE-SX Trades Request"}
        End Try
    End Function
#End Region


End Class
