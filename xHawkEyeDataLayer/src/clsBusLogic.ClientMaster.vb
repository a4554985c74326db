' Wraps a set of stored procedures for client, tender and other master data and for client-wise
' OMM OI reads. Every method follows one path: build a command on a fresh clsADO, add typed input
' parameters, run it against Me.ConnectionString, then turn the outcome into a DataTable or a
' FuncResponse. The OI readers return the table itself. The amend methods return a FuncResponse
' that carries the result table in oRetObject. The staged methods bulk copy a caller's DataTable
' into a staging table before running a procedure keyed only by client code. Exceptions are logged
' through ErrorLog and never rethrown, so callers must inspect the return value.
Imports ClassLibrary
Imports xHawkEyeStructures
Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeStructures.Custom
Imports System.Drawing.Drawing2D
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlConstant
Imports ClassLibrary.mdlStructure
Imports System.Security.Cryptography

Partial Public Class clsBusLogic
    Inherits clsLimit

    ''' <summary>
    ''' Callers receive only the DataTable. It is an empty table when the procedure finds no rows,
    ''' and Nothing when the read yields nothing or an exception is caught and logged. The
    ''' FuncResponse filled below never leaves the method, so its messages do not reach the caller.
    ''' </summary>
    Public Function GetOmmOIClientWise(ByVal stReq As mdlStructures.ClientPosnRequest, ByVal seg As ExchSegment) As DataTable
        Try
            Dim dt As DataTable
            Dim objADO As New clsADO
            Dim bStatus As New FuncResponse
            Dim stCliDet As New stClientDetails
            objADO.BuildNewSQLCommand("Proc_OMMOIClientWise")
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stReq.LoginID, ParameterDirection.Input)
            ' The ExchSegment argument is sent as an Int, so the procedure sees the enum's numeric
            ' value rather than its name.
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@seg", seg, ParameterDirection.Input)
            dt = objADO.GetDataTableFromSP(Me.ConnectionString)
            bStatus.bStatus = False
            If Not IsNothing(dt) Then
                ' A table with at least one row counts as success. A table with zero rows is still
                ' returned unchanged at the end.
                If dt.Rows.Count >= 1 Then
                    bStatus.bStatus = True
                    bStatus.Msg = ""
                    bStatus.oRetObject = dt
                Else
                    bStatus.Msg = "Omm OI ClientWise OIV"
                End If
            Else
                bStatus.Msg = " OMM OI ClientWise OIV "
            End If
            objADO = Nothing
            Return dt
        Catch ex As Exception
            ErrorLog(ex)
            Dim bStatus As New FuncResponse
            bStatus.bStatus = False
            bStatus.Msg = " Failed to Process Omm OI ClientWise OIV "
            ' The error is already logged at this point, and the caller gets Nothing. A failed
            ' call therefore looks the same as a read that produced no table.
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Follows the same pattern as GetOmmOIClientWise, but only the login id is sent. The seg
    ''' argument is not passed to this procedure, so the rows depend on the login id alone.
    ''' </summary>
    Public Function GetOmmOIClientWise_NSEComm(ByVal stReq As mdlStructures.ClientPosnRequest, ByVal seg As ExchSegment) As DataTable
        Try
            Dim dt As DataTable
            Dim objADO As New clsADO
            Dim bStatus As New FuncResponse
            Dim stCliDet As New stClientDetails
            objADO.BuildNewSQLCommand("Proc_OMMOIClientWise_NSEComm")
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stReq.LoginID, ParameterDirection.Input)
            ' The table from this procedure is what the method returns, whether it holds rows,
            ' holds none, or is Nothing.
            dt = objADO.GetDataTableFromSP(Me.ConnectionString)
            bStatus.bStatus = False
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    bStatus.bStatus = True
                    bStatus.Msg = ""
                    bStatus.oRetObject = dt
                Else
                    bStatus.Msg = "Omm OI ClientWise OIV_NSEComm"
                End If
            Else
                bStatus.Msg = " OMM OI ClientWise OIV_NSEComm "
            End If
            objADO = Nothing
            Return dt
        Catch ex As Exception
            ErrorLog(ex)
            Dim bStatus As New FuncResponse
            bStatus.bStatus = False
            bStatus.Msg = " Failed to Process Omm OI ClientWise OIV_NSEComm "
            ' As in the other OI readers, an exception is logged and shows up to the caller only
            ' as a Nothing return.
            Return Nothing
        End Try
    End Function
    Public Function GetOmmOIClientWise_BSEComm(ByVal stReq As mdlStructures.ClientPosnRequest, ByVal seg As ExchSegment) As DataTable
        Try
            Dim dt As DataTable
            Dim objADO As New clsADO
            Dim bStatus As New FuncResponse
            Dim stCliDet As New stClientDetails
            objADO.BuildNewSQLCommand("Proc_OMMOIClientWise_BSEComm")
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stReq.LoginID, ParameterDirection.Input)
            ' An empty table is returned as it is, and only a Nothing table or an exception gives
            ' a Nothing result.
            dt = objADO.GetDataTableFromSP(Me.ConnectionString)
            bStatus.bStatus = False
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    bStatus.bStatus = True
                    bStatus.Msg = ""
                    bStatus.oRetObject = dt
                Else
                    bStatus.Msg = "Omm OI ClientWise OIV_BSEComm"
                End If
            Else
                bStatus.Msg = " OMM OI ClientWise OIV_BSEComm "
            End If
            objADO = Nothing
            Return dt
        Catch ex As Exception
            ErrorLog(ex)
            Dim bStatus As New FuncResponse
            bStatus.bStatus = False
            bStatus.Msg = " Failed to Process Omm OI ClientWise OIV_BSEComm "
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Sends one client master record together with AmdFlag to Proc_amdClientMaster and hands back
    ''' the procedure's result table in oRetObject. bStatus becomes True only when that table has
    ''' rows.
    ''' </summary>
    Public Function AMDClientMaster(ByVal stReq As mdlStructures.ClientMasterRequest) As mdlStructure.FuncResponse
        Dim bStatus As New mdlStructure.FuncResponse
        Try
            Dim dt As DataTable
            Dim objADO As New clsADO
            Dim stCliDet As New ClientMasterRequest
            objADO.BuildNewSQLCommand("Proc_amdClientMaster")

            ' Every string field from here to EmailId is trimmed before it is sent. Each of these
            ' fields must therefore be non-Nothing, because .Trim on Nothing raises
            ' NullReferenceException, and the catch below would report that as a processing
            ' failure.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stReq.ClientCode.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientName", stReq.ClientName.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@RegionCode", stReq.RegionCode.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", stReq.BranchCode.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@FamilyCode", stReq.FamilyCode.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@CurrCode", stReq.CurrCode.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@CLPosnCat", stReq.CLPosnCat.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ExchName", stReq.ExchName.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@TradingCode", stReq.TradingCode.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@CPCode", stReq.CPCode.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientType", stReq.ClientType.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Add1", stReq.Add1.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Add2", stReq.Add2.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Add3", stReq.Add3.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Add4", stReq.Add4.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@PhnNo", stReq.PhnNo.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@MobNo", stReq.MobNo.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@EmailId", stReq.EmailId.Trim, ParameterDirection.Input)
            ' LimitType is the only VarChar value here that is not trimmed, so it reaches the
            ' procedure exactly as the caller supplied it.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LimitType", stReq.LimitType, ParameterDirection.Input)
            ' Seg, Status and AMDFlag go as Int parameters. Status is bound under the procedure's
            ' @Clientstatus name, not @Status.
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@seg", stReq.Seg, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@Clientstatus", stReq.Status, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@AmdFlag", stReq.AMDFlag, ParameterDirection.Input)
            dt = objADO.GetDataTableFromSP(Me.ConnectionString)
            ' The AndAlso keeps the Rows access from running on a Nothing table. A procedure that
            ' completes but returns no rows is reported as " No Data found ", and bStatus is not
            ' set to True.
            If Not IsNothing(dt) AndAlso dt.Rows.Count > 0 Then
                bStatus.bStatus = True
                bStatus.oRetObject = dt
            Else
                bStatus.Msg = " No Data found "
            End If
            objADO = Nothing
        Catch ex As Exception
            ErrorLog(ex)
            bStatus.bStatus = False
            ' Exceptions from parameter building and from the read both end here with the same
            ' message, so the caller cannot tell which step failed.
            bStatus.Msg = " Failed to Process ClientMaster Data "
        End Try
        Return bStatus
    End Function
    ''' <summary>
    ''' Sends the advanced settings of a client to Proc_amdAdvClientMaster. Unlike AMDClientMaster,
    ''' none of the string values is trimmed, so padded input reaches the procedure as given.
    ''' </summary>
    Public Function AMDClientMasterAdv(ByVal stReq As mdlStructures.AdvClientMasterRequest) As mdlStructure.FuncResponse
        Dim bStatus As New mdlStructure.FuncResponse
        Try
            Dim dt As DataTable
            Dim objADO As New clsADO
            Dim stCliDet As New ClientMasterRequest
            objADO.BuildNewSQLCommand("Proc_amdAdvClientMaster")

            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stReq.ClientCode, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ExchName", stReq.ExchName, ParameterDirection.Input)
            ' Members with a leading underscore are bound directly under the procedure's parameter
            ' names without the underscore.
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@ExcludeFromBrokerMargin", stReq._ExcludeFromBrokerMargin, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@CrossMargin", stReq._CrossMargin, ParameterDirection.Input)
            ' Rates, alert levels and margin amounts are sent as Float, and the flag-like settings
            ' as Int. A value that cannot convert to the declared SqlDbType fails when the command
            ' runs and is caught below.
            objADO.AddParameterToSQLCommand(SqlDbType.Float, "@InterestRate", stReq.InterestRate, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@MTMinFundDeploy", stReq.MTMinFundDeploy, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Float, "@MarginAlert", stReq.MarginAlert, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Float, "@PositionLimitAlert", stReq.PositionLimitAlert, ParameterDirection.Input)
            ' ConsiderinMarginUtilisation, MarginMode and AdditionalMarginMode are sent as VarChar
            ' text rather than numbers.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ConsiderinMarginUtilisation", stReq.ConsiderinMarginUtilisation, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@Suspended", stReq.Suspended, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@MarginMode", stReq.MarginMode, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@AdditionalMarginMode", stReq.AdditionalMarginMode, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Float, "@AddtionalMargin", stReq.AddtionalMargin, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Float, "@MinimumAddtionalMargin", stReq.MinimumAddtionalMargin, ParameterDirection.Input)
            ' The SPAN, exposure, MTM and position limit switches and their sub-options are each a
            ' separate Int parameter, so the procedure receives every option in a single call.
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@RMSCheckedREquired", stReq.RMSCheckedREquired, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@SPAN", stReq.SPAN, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@Exposure", stReq._Exposure, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@MTM", stReq.MTM, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@PositionLimit", stReq.PositionLimit, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@SPAN_SPAN", stReq.SPAN_SPAN, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@SPAN_MTM", stReq.SPAN_MTM, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@SPAN_Exposure", stReq.SPAN_Exposure, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@MTM_MTM", stReq.MTM_MTM, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@MTM_MTMPremium", stReq.MTM_MTMPremium, ParameterDirection.Input)
            dt = objADO.GetDataTableFromSP(Me.ConnectionString)
            ' This uses the same success rule as AMDClientMaster: rows in the result set the flag
            ' and attach the table, and anything else gives " No Data found ".
            If Not IsNothing(dt) AndAlso dt.Rows.Count > 0 Then
                bStatus.bStatus = True
                bStatus.oRetObject = dt
            Else
                bStatus.Msg = " No Data found "
            End If
            objADO = Nothing
        Catch ex As Exception
            ErrorLog(ex)
            bStatus.bStatus = False
            bStatus.Msg = " Failed to Process ClientMaster Data "
        End Try
        Return bStatus
    End Function
    ''' <summary>
    ''' Only the client code goes to the procedure, so the rows to apply must already be in
    ''' tmp_RMSCheckDtls when it runs. Keep the bulk copy first. Errors are logged and reported
    ''' to the caller through bStatus and Msg.
    ''' </summary>
    Public Function AMDClientMasterSPAN(ByVal dt As DataTable, ByVal clientCode As String) As mdlStructure.FuncResponse
        Dim bStatus As New mdlStructure.FuncResponse
        Try
            Dim objADo As New clsADO
            ' The caller's table is written to the staging table before any command exists. If the
            ' copy throws, the procedure never runs and the catch reports failure. The two numeric
            ' arguments are passed to clsADO.BulkCopy as given.
            objADo.BulkCopy(dt, "tmp_RMSCheckDtls", Me.ConnectionString, 300, 500)
            objADo.BuildNewSQLCommand("Proc_amdClientMasterSPAN")
            objADo.AddParameterToSQLCommand(SqlDbType.VarChar, "@Clientcode", clientCode, ParameterDirection.Input)
            ' The success flag is whatever ExecuteStoredProcedure returns, and oRetObject is never
            ' set, so callers of these staged methods get a flag and no data.
            bStatus.bStatus = objADo.ExecuteStoredProcedure(Me.ConnectionString, Nothing)
        Catch ex As Exception
            ErrorLog(ex)
            bStatus.bStatus = False
            bStatus.Msg = " Failed to Process ClientMaster SPAN Data "
        End Try
        Return bStatus
    End Function
    ''' <summary>
    ''' The procedure gets only the client code and reads the staged rows from tmp_RMSCheckDtls, so
    ''' the copy must come first. Errors are logged and reported through bStatus and Msg.
    ''' </summary>
    Public Function AMDClientMasterExposure(ByVal dt As DataTable, ByVal clientCode As String) As mdlStructure.FuncResponse
        Dim bStatus As New mdlStructure.FuncResponse
        Try
            Dim objADo As New clsADO
            ' The staged rows go to the same tmp_RMSCheckDtls table that the SPAN, MTM and
            ' position limit methods use. Which rows the procedure applies is decided by the
            ' procedure, using the @Clientcode it receives.
            objADo.BulkCopy(dt, "tmp_RMSCheckDtls", Me.ConnectionString, 300, 500)
            objADo.BuildNewSQLCommand("Proc_amdClientMasterExposure")
            objADo.AddParameterToSQLCommand(SqlDbType.VarChar, "@Clientcode", clientCode, ParameterDirection.Input)
            ' Passing Nothing as the second argument means the call is made with no extra argument
            ' supplied. The method reports only the boolean result.
            bStatus.bStatus = objADo.ExecuteStoredProcedure(Me.ConnectionString, Nothing)
        Catch ex As Exception
            ErrorLog(ex)
            ' Unlike the SPAN and CMTM link methods, this catch sets only Msg. bStatus.bStatus
            ' keeps the value it had as constructed, because the assignment from
            ' ExecuteStoredProcedure never completes once an exception is thrown.
            bStatus.Msg = " Failed to Process ClientMaster Exposure Data "
        End Try
        Return bStatus
    End Function
    ''' <summary>
    ''' The procedure gets only the client code and reads the staged rows from tmp_RMSCheckDtls, so
    ''' the copy must come first. Errors are logged and reported through bStatus and Msg.
    ''' </summary>
    Public Function AMDClientMasterMTM(ByVal dt As DataTable, ByVal clientCode As String) As mdlStructure.FuncResponse
        Dim bStatus As New mdlStructure.FuncResponse
        Try
            Dim objADo As New clsADO
            ' Staging comes first here as well, with the same BulkCopy arguments as the SPAN and
            ' exposure methods.
            objADo.BulkCopy(dt, "tmp_RMSCheckDtls", Me.ConnectionString, 300, 500)
            objADo.BuildNewSQLCommand("Proc_amdClientMasterMTM")
            objADo.AddParameterToSQLCommand(SqlDbType.VarChar, "@Clientcode", clientCode, ParameterDirection.Input)
            bStatus.bStatus = objADo.ExecuteStoredProcedure(Me.ConnectionString, Nothing)
        Catch ex As Exception
            ErrorLog(ex)
            ' As in the exposure method, only Msg is set, and the flag is left as it was before
            ' the exception.
            bStatus.Msg = " Failed to Process ClientMaster MTM Data "
        End Try
        Return bStatus
    End Function
    ''' <summary>
    ''' The procedure gets only the client code and reads the staged rows from tmp_RMSCheckDtls, so
    ''' the copy must come first. Errors are logged and reported through bStatus and Msg.
    ''' </summary>
    Public Function AMDClientMasterPositionLimit(ByVal dt As DataTable, ByVal clientCode As String) As mdlStructure.FuncResponse
        Dim bStatus As New mdlStructure.FuncResponse
        Try
            Dim objADo As New clsADO
            objADo.BulkCopy(dt, "tmp_RMSCheckDtls", Me.ConnectionString, 300, 500)
            objADo.BuildNewSQLCommand("Proc_amdClientMasterPositionLimit")
            objADo.AddParameterToSQLCommand(SqlDbType.VarChar, "@Clientcode", clientCode, ParameterDirection.Input)
            ' The result of the position limit procedure becomes the success flag directly, and no
            ' table is returned.
            bStatus.bStatus = objADo.ExecuteStoredProcedure(Me.ConnectionString, Nothing)
        Catch ex As Exception
            ErrorLog(ex)
            bStatus.Msg = " Failed to Process ClientMaster Position Limit Data "
        End Try
        Return bStatus
    End Function
    ''' <summary>
    ''' Stages into tmp_CMTMLink rather than tmp_RMSCheckDtls, then runs the link procedure for this
    ''' client code. The copy must precede the call, and errors are logged and reported through
    ''' bStatus and Msg.
    ''' </summary>
    Public Function AMDClientMasterCMTMLink(ByVal dt As DataTable, ByVal clientCode As String) As mdlStructure.FuncResponse
        Dim bStatus As New mdlStructure.FuncResponse
        Try
            Dim objADo As New clsADO
            ' This staging target is tmp_CMTMLink, so its rows are kept apart from those staged in
            ' tmp_RMSCheckDtls by the other staged methods.
            objADo.BulkCopy(dt, "tmp_CMTMLink", Me.ConnectionString, 300, 500)
            objADo.BuildNewSQLCommand("Proc_amdClientMasterCMTMLink")
            objADo.AddParameterToSQLCommand(SqlDbType.VarChar, "@Clientcode", clientCode, ParameterDirection.Input)
            bStatus.bStatus = objADo.ExecuteStoredProcedure(Me.ConnectionString, Nothing)
        Catch ex As Exception
            ErrorLog(ex)
            ' This catch explicitly sets the flag to False as well as the message, matching
            ' AMDClientMasterSPAN.
            bStatus.bStatus = False
            bStatus.Msg = " Failed to Process ClientMaster CMTM Link Data "
        End Try
        Return bStatus
    End Function
    ''' <summary>
    ''' Reads the master data of one client from Proc_getClientMasterData. Type is passed through
    ''' unchanged as a VarChar filter. Only stReq.ClientCode is used from the request.
    ''' </summary>
    Public Function getClientMasterData(ByVal stReq As mdlStructures.ClientMasterRequest, ByVal Type As String) As mdlStructure.FuncResponse
        Dim bStatus As New mdlStructure.FuncResponse
        Try
            Dim objADo As New clsADO
            Dim dt As DataTable

            objADo.BuildNewSQLCommand("Proc_getClientMasterData")
            objADo.AddParameterToSQLCommand(SqlDbType.VarChar, "@Clientcode", stReq.ClientCode, ParameterDirection.Input)
            objADo.AddParameterToSQLCommand(SqlDbType.VarChar, "@Type", Type, ParameterDirection.Input)

            dt = objADo.GetDataTableFromSP(Me.ConnectionString)
            ' When no rows come back, or when an exception is logged below, the response returns
            ' with bStatus not set to True and no Msg. Callers cannot tell an empty result from a
            ' failure by the message.
            If Not IsNothing(dt) AndAlso dt.Rows.Count > 0 Then
                bStatus.bStatus = True
                bStatus.oRetObject = dt
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return bStatus
    End Function
    ''' <summary>
    ''' Amends a generic master whose procedure is chosen from the MessageCodes value. The procedure
    ''' name is built from the enum member's name, so the matching procedure must exist under the
    ''' name "Proc_amd" followed by that member name.
    ''' </summary>
    Public Function AMDMaster(ByVal stReq As mdlStructures.MasterRequest, ByVal MsgCd As MessageCodes) As mdlStructure.FuncResponse
        Dim bStatus As New mdlStructure.FuncResponse
        Try
            Dim dt As DataTable
            Dim objADO As New clsADO
            Dim stCliDet As New MasterRequest

            Dim proc_name As String = ""
            ' For example, if MsgCd.ToString yields "TenderMaster", the command targets
            ' "Proc_amdTenderMaster". An enum value with no named member turns into its number,
            ' which produces a different procedure name.
            proc_name = "Proc_amd" & MsgCd.ToString
            objADO.BuildNewSQLCommand(proc_name)

            ' Each optional parameter is added only when isParameterExists reports it on the
            ' chosen procedure. This lets one MasterRequest shape serve procedures with different
            ' signatures. Each check is a separate lookup against the connection string.
            Dim ParameterExists As Boolean = mdlCommon.isParameterExists(proc_name, "@ExchCode", Me.ConnectionString)
            ' Code and Desc are trimmed only when their parameter exists. A Nothing value then
            ' throws only for procedures that declare that parameter.
            If ParameterExists Then objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ExchCode", stReq.Code.Trim, ParameterDirection.Input)
            ParameterExists = mdlCommon.isParameterExists(proc_name, "@ExchName", Me.ConnectionString)
            ' stReq.Name feeds both @ExchName and @Symbol. A procedure that declares both receives
            ' the same trimmed text twice.
            If ParameterExists Then objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ExchName", stReq.Name.Trim, ParameterDirection.Input)
            ParameterExists = mdlCommon.isParameterExists(proc_name, "@Desc", Me.ConnectionString)
            If ParameterExists Then objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Desc", stReq.Desc.Trim, ParameterDirection.Input)
            ParameterExists = mdlCommon.isParameterExists(proc_name, "@Date", Me.ConnectionString)
            ' iDate is sent as an Int, so the date must already be encoded as a whole number by
            ' the caller.
            If ParameterExists Then objADO.AddParameterToSQLCommand(SqlDbType.Int, "@Date", stReq.iDate, ParameterDirection.Input)
            ParameterExists = mdlCommon.isParameterExists(proc_name, "@Symbol", Me.ConnectionString)
            If ParameterExists Then objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Symbol", stReq.Name.Trim, ParameterDirection.Input)
            ParameterExists = mdlCommon.isParameterExists(proc_name, "@TenderType", Me.ConnectionString)
            If ParameterExists Then objADO.AddParameterToSQLCommand(SqlDbType.Int, "@TenderType", stReq.TenderType, ParameterDirection.Input)
            ParameterExists = mdlCommon.isParameterExists(proc_name, "@MgnRatePerc", Me.ConnectionString)
            ' MgnRatePerc is the only Decimal parameter. TenderType, NoOfDays, Status, Seg and
            ' AMDFlag are all sent as Int.
            If ParameterExists Then objADO.AddParameterToSQLCommand(SqlDbType.Decimal, "@MgnRatePerc", stReq.MgnRatePerc, ParameterDirection.Input)
            ParameterExists = mdlCommon.isParameterExists(proc_name, "@NoOfDays", Me.ConnectionString)
            If ParameterExists Then objADO.AddParameterToSQLCommand(SqlDbType.Int, "@NoOfDays", stReq.NoOfDays, ParameterDirection.Input)
            ParameterExists = mdlCommon.isParameterExists(proc_name, "@Status", Me.ConnectionString)
            If ParameterExists Then objADO.AddParameterToSQLCommand(SqlDbType.Int, "@Status", stReq.Status, ParameterDirection.Input)
            ParameterExists = mdlCommon.isParameterExists(proc_name, "@seg", Me.ConnectionString)
            If ParameterExists Then objADO.AddParameterToSQLCommand(SqlDbType.Int, "@seg", stReq.Seg, ParameterDirection.Input)
            ParameterExists = mdlCommon.isParameterExists(proc_name, "@AmdFlag", Me.ConnectionString)
            If ParameterExists Then objADO.AddParameterToSQLCommand(SqlDbType.Int, "@AmdFlag", stReq.AMDFlag, ParameterDirection.Input)

            dt = objADO.GetDataTableFromSP(Me.ConnectionString)
            ' The same Boolean variable is reused here to hold whether the result table has rows.
            ' It no longer refers to any parameter check.
            ParameterExists = Not IsNothing(dt) AndAlso dt.Rows.Count > 0
            If ParameterExists Then
                bStatus.bStatus = True
                bStatus.oRetObject = dt
            Else
                bStatus.Msg = " No Data found "
            End If
            objADO = Nothing
        Catch ex As Exception
            ErrorLog(ex)
            bStatus.bStatus = False
            ' The failure message includes the enum member's name, which shows which master
            ' procedure failed.
            bStatus.Msg = " Failed to Process " & MsgCd.ToString & " Data "
        End Try
        Return bStatus
    End Function
    Public Function AMDTenderMaster(ByVal stReq As mdlStructures.ClientMasterRequest) As mdlStructure.FuncResponse
        Dim bStatus As New mdlStructure.FuncResponse
        Try
            Dim dt As DataTable
            Dim objADO As New clsADO
            Dim stCliDet As New ClientMasterRequest
            objADO.BuildNewSQLCommand("Proc_amdTenderMaster")
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ExchCode", stReq.ClientCode.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ExchName", stReq.ClientName.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@seg", stReq.Seg, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@EXchStatus", stReq.Status, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@AmdFlag", stReq.AMDFlag, ParameterDirection.Input)
            dt = objADO.GetDataTableFromSP(Me.ConnectionString)
            ' Success again needs at least one returned row, and otherwise the response carries "
            ' No Data found ".
            If Not IsNothing(dt) AndAlso dt.Rows.Count > 0 Then
                bStatus.bStatus = True
                bStatus.oRetObject = dt
            Else
                bStatus.Msg = " No Data found "
            End If
            objADO = Nothing
        Catch ex As Exception
            ErrorLog(ex)
            bStatus.bStatus = False
            ' Any exception, including a Nothing ClientCode or ClientName reaching .Trim, is
            ' logged and reported with this fixed message.
            bStatus.Msg = " Failed to Process Tender Master Data "
        End Try
        Return bStatus
    End Function

End Class
