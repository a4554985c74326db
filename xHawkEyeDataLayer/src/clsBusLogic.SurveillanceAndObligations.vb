' Each public method fetches report data for one view (surveillance, risk, positions, traded
' clients, dealer and salesperson masters, obligations, bills, margin monitoring, branch turnover,
' option M2M and dealer-wise figures) by running one stored procedure and returning its result
' table inside a FuncResponse. Every method follows the same path: it reads the procedure name
' from mdlCommon, builds a command on a new clsADO, binds the trimmed LoginID plus any
' method-specific fields from the shared stEVNOBEXDataRequest, and runs the command against this
' instance's ConnectionString. The outcome is coded the same way throughout: bStatus True with the
' DataTable in oRetObject, or bStatus False with a message that tells a missing table apart from
' an empty one. No state is shared between calls, so the methods can be called in any order.
Imports ClassLibrary

Partial Public Class clsBusLogic
    Inherits clsLimit

#Region "Surveillance Report"

#Region "Version 2 Functions"

    Public Function GetSurveillanceData(stSendReq As xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest) As mdlStructure.FuncResponse
        Dim strMsg As String = ""
        ' The LoginID.Trim() calls below are inside this Try, so a LoginID of Nothing raises a
        ' NullReferenceException. The Catch turns it into a failed response, and the exception
        ' never reaches the caller.
        Try
            Dim objRes As mdlStructure.FuncResponse
            objRes = New mdlStructure.FuncResponse()
            Dim strSP As String = ""
            ' The procedure name comes from a shared mdlCommon value, so pointing this report at
            ' another procedure means changing that value, not this method.
            strSP = mdlCommon.g_SP_Proc_SurveillanceData

            ' bStatus starts False so that every path fails except the one that finds rows. Only
            ' the branch that finds rows sets it to True.
            objRes.bStatus = False
            ' A new clsADO on each call means no command or parameter list carries over between
            ' calls or methods. The command is built first and the parameters are added to it
            ' afterwards, in that order.
            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand(strSP)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@FromDate", stSendReq._FromDate, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@ToDate", stSendReq._ToDate, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stSendReq.LoginID.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@Show", stSendReq.TradedToday, ParameterDirection.Input)

            ' The connection string belongs to this instance, so every method in this class
            ' queries the same database.
            Dim dt As DataTable = objADO.GetDataTableFromSP(Me.ConnectionString)
            ' Two failures are kept apart here. A Nothing table gets the "Unable to Get" message
            ' and a table with no rows gets the "No Data" message. Both leave oRetObject unset and
            ' bStatus False.
            If Not IsNothing(dt) Then
                ' Worked case: a table with 0 rows fails the >= 1 test and returns the No Data
                ' message. A table with 1 or 500 rows is returned whole, with no paging or
                ' trimming.
                If dt.Rows.Count >= 1 Then
                    objRes.bStatus = True
                    ' Msg is cleared on success, so an empty message together with bStatus True
                    ' marks the normal result.
                    objRes.Msg = ""
                    objRes.oRetObject = dt
                Else
                    objRes.Msg = "No Data For Surveillance Report"
                End If
            Else
                objRes.Msg = "Unable to Get Surveillance Data"
            End If

            Return objRes
        Catch ex As Exception
            ' The exception is logged before the response is built. The caller receives only a
            ' fixed message, never the exception text.
            ClassLibrary.mdlCommon.ErrorLog(ex)
            ' A new FuncResponse is returned because objRes is declared inside the Try block and
            ' is out of scope in the Catch. oRetObject stays empty.
            Return New mdlStructure.FuncResponse() With {.bStatus = False, .Msg = "Failed to Process For Surveillance Report"}
        End Try
    End Function

#End Region
#End Region

#Region "Agri Non-Agri Risk"

#Region "Version 2 Functions"

    ''' <summary>
    ''' Takes only the login. Dates, filters and Mode on the request are ignored, so the procedure
    ''' alone decides which rows this user sees.
    ''' </summary>
    Public Function GetAgriNonAgriRiskReportData(stSendReq As xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest) As mdlStructure.FuncResponse
        Dim strMsg As String = ""
        Try
            Dim objRes As mdlStructure.FuncResponse
            objRes = New mdlStructure.FuncResponse()
            Dim strSP As String = ""
            strSP = mdlCommon.g_SP_Proc_AgriNonAgriRiskReport

            objRes.bStatus = False
            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand(strSP)
            ' Trimming removes stray spaces around the login before it is sent. The same trim is
            ' repeated in every method of this class.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stSendReq.LoginID.Trim(), ParameterDirection.Input)

            Dim dt As DataTable = objADO.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    objRes.bStatus = True
                    objRes.Msg = ""
                    objRes.oRetObject = dt
                Else
                    objRes.Msg = "No Data For Agri Non-Agri Risk Report"
                End If
            Else
                ' This message means the data layer returned no table at all, which is different
                ' from the empty-result message above.
                objRes.Msg = "Unable to Get Agri Non-Agri Risk Data"
            End If

            Return objRes
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New mdlStructure.FuncResponse() With {.bStatus = False, .Msg = "Failed to Process For Agri Non-Agri Risk Report"}
        End Try
    End Function

#End Region
#End Region

#Region "Position Details EVNOBEX"

#Region "Version 2 Functions"

    Public Function GetEVNOBEXPosnDetails(stSendReq As xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest) As mdlStructure.FuncResponse
        Dim strMsg As String = ""
        Try
            Dim objRes As mdlStructure.FuncResponse
            objRes = New mdlStructure.FuncResponse()
            Dim strSP As String = ""
            strSP = mdlCommon.g_SP_Proc_EVNOBEXPosnDetails

            objRes.bStatus = False
            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand(strSP)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stSendReq.LoginID.Trim(), ParameterDirection.Input)
            ' FilterOption is not trimmed here, unlike LoginID, so leading or trailing spaces
            ' reach the procedure unchanged.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripName", stSendReq.FilterOption, ParameterDirection.Input)
            ' FilterType is bound as Int under @Flag here. GetBPTRMsReport sends it as @FilterType
            ' and GetAllSegBranchWiseTO as @Filter, so the procedure each method calls gives the
            ' field its meaning.
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@Flag", stSendReq.FilterType, ParameterDirection.Input)
            ' Mode is read only by this method. The other methods leave it unsent, whatever value
            ' the caller sets.
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@Mode", stSendReq.Mode, ParameterDirection.Input)
            Dim dt As DataTable = objADO.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    objRes.bStatus = True
                    objRes.Msg = ""
                    objRes.oRetObject = dt
                Else
                    objRes.Msg = "No Data For Position Details Report"
                End If
            Else
                objRes.Msg = "Unable to Get Position Details Data"
            End If

            Return objRes
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New mdlStructure.FuncResponse() With {.bStatus = False, .Msg = "Failed to Process For Position Details Report"}
        End Try
    End Function

    ''' <summary>
    ''' Looks up traded clients for a login within a segment, both bound as VarChar text.
    ''' </summary>
    Public Function GetEVNOBEXTradedClientDetails(stSendReq As xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest) As mdlStructure.FuncResponse
        Dim strMsg As String = ""
        Try
            Dim objRes As mdlStructure.FuncResponse
            objRes = New mdlStructure.FuncResponse()
            Dim strSP As String = ""
            strSP = mdlCommon.g_SP_Proc_EVNOBEXTradedClientDetails

            objRes.bStatus = False
            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand(strSP)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stSendReq.LoginID.Trim(), ParameterDirection.Input)
            ' This FilterOption is also sent untrimmed, so a segment code with padding is passed
            ' with the padding intact.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stSendReq.FilterOption, ParameterDirection.Input)
            Dim dt As DataTable = objADO.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    objRes.bStatus = True
                    objRes.Msg = ""
                    objRes.oRetObject = dt
                Else
                    objRes.Msg = "No Data For EVNOBEX Traded Clients Details Report"
                End If
            Else
                ' As elsewhere, this message marks a Nothing table rather than a table with no
                ' rows.
                objRes.Msg = "Unable to Get EVNOBEX Traded Clients Details Data"
            End If

            Return objRes
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New mdlStructure.FuncResponse() With {.bStatus = False, .Msg = "Failed to Process For EVNOBEX Traded Clients Details Report"}
        End Try
    End Function

#End Region
#End Region

#Region "EVNOBEX RMS Report"

#Region "Version 2 Functions"

    ''' <summary>
    ''' Sends the trimmed login and FilterType. Every other field of the request is unused.
    ''' </summary>
    Public Function GetBPTRMsReport(stSendReq As xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest) As mdlStructure.FuncResponse
        Dim strMsg As String = ""
        Try
            Dim objRes As mdlStructure.FuncResponse
            objRes = New mdlStructure.FuncResponse()
            Dim strSP As String = ""
            strSP = mdlCommon.g_SP_Proc_BPTRMSReport

            objRes.bStatus = False
            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand(strSP)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stSendReq.LoginID.Trim(), ParameterDirection.Input)
            ' The integer passes straight through, so 0 or a negative number is sent as-is, with
            ' no range check in this method.
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@FilterType", stSendReq.FilterType, ParameterDirection.Input)
            Dim dt As DataTable = objADO.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    objRes.bStatus = True
                    objRes.Msg = ""
                    objRes.oRetObject = dt
                Else
                    objRes.Msg = "No Data For EVNOBEX RMS Report Report"
                End If
            Else
                objRes.Msg = "Unable to Get EVNOBEX RMS Report Data"
            End If

            Return objRes
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New mdlStructure.FuncResponse() With {.bStatus = False, .Msg = "Failed to Process For EVNOBEX RMS Report"}
        End Try
    End Function

#End Region
#End Region

#Region "EVNOBEX Dealer Name Master"

#Region "Version 2 Functions"

    ''' <summary>
    ''' Loads the dealer master list for the login. No filter is bound, so each call returns the
    ''' procedure's full result for that user.
    ''' </summary>
    Public Function GetDealerMasterDetails(stSendReq As xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest) As mdlStructure.FuncResponse
        Dim strMsg As String = ""
        Try
            Dim objRes As mdlStructure.FuncResponse
            objRes = New mdlStructure.FuncResponse()
            Dim strSP As String = ""
            strSP = mdlCommon.g_SP_Proc_EVNOBEXDealerMaster

            objRes.bStatus = False
            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand(strSP)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stSendReq.LoginID.Trim(), ParameterDirection.Input)
            ' The table is fetched in one call and handed back whole. Callers bind or cache it
            ' themselves.
            Dim dt As DataTable = objADO.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    objRes.bStatus = True
                    objRes.Msg = ""
                    objRes.oRetObject = dt
                Else
                    objRes.Msg = "No Data For EVNOBEX Salesperson Master"
                End If
            Else
                objRes.Msg = "Unable to Get EVNOBEX Salesperson Master"
            End If

            Return objRes
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New mdlStructure.FuncResponse() With {.bStatus = False, .Msg = "Failed to Process For EVNOBEX Salesperson Master"}
        End Try
    End Function

#End Region
#End Region

#Region "EVNOBEX Sales Person Name Master"

#Region "Version 2 Functions"

    ''' <summary>
    ''' Loads the salesperson master list with the login as its only input, through the same null
    ''' and empty checks as the other methods.
    ''' </summary>
    Public Function GetSalesPersonMasterDetails(stSendReq As xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest) As mdlStructure.FuncResponse
        Dim strMsg As String = ""
        Try
            Dim objRes As mdlStructure.FuncResponse
            objRes = New mdlStructure.FuncResponse()
            Dim strSP As String = ""
            strSP = mdlCommon.g_SP_Proc_EVNOBEXSalesPersonMaster

            objRes.bStatus = False
            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand(strSP)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stSendReq.LoginID.Trim(), ParameterDirection.Input)
            ' No filter is sent, so two calls with the same login get the same query. Any
            ' difference comes only from the database.
            Dim dt As DataTable = objADO.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    objRes.bStatus = True
                    objRes.Msg = ""
                    objRes.oRetObject = dt
                Else
                    objRes.Msg = "No Data For EVNOBEX Dealer Master"
                End If
            Else
                objRes.Msg = "Unable to Get EVNOBEX Dealer Master"
            End If

            Return objRes
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New mdlStructure.FuncResponse() With {.bStatus = False, .Msg = "Failed to Process For EVNOBEX DealerMaster"}
        End Try
    End Function

#End Region
#End Region

#Region "Financial Obligation"

#Region "Version 2 Functions"

    ''' <summary>
    ''' Returns financial obligation rows for the login. Nothing else from the request is read.
    ''' </summary>
    Public Function GetFinancialObligation(stSendReq As xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest) As mdlStructure.FuncResponse
        Dim strMsg As String = ""
        Try
            Dim objRes As mdlStructure.FuncResponse
            objRes = New mdlStructure.FuncResponse()
            Dim strSP As String = ""
            strSP = mdlCommon.g_SP_Proc_FinancialObligation

            objRes.bStatus = False
            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand(strSP)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stSendReq.LoginID.Trim(), ParameterDirection.Input)
            ' A Nothing table and a table with no rows get different messages below, so callers
            ' can tell an empty result from a missing one.
            Dim dt As DataTable = objADO.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    objRes.bStatus = True
                    objRes.Msg = ""
                    objRes.oRetObject = dt
                Else
                    objRes.Msg = "No Data For Financial Obligation Report"
                End If
            Else
                objRes.Msg = "Unable to Get Financial Obligation Data"
            End If

            Return objRes
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New mdlStructure.FuncResponse() With {.bStatus = False, .Msg = "Failed to Process For Financial Obligation Report"}
        End Try
    End Function

#End Region
#End Region

#Region "Bill Details"

#Region "Version 2 Functions"

    ''' <summary>
    ''' Of all the methods here, only this one reads FromDt. It sends the converted date together
    ''' with a segment integer, the trimmed login and a client code.
    ''' </summary>
    Public Function GetBillDetails(stSendReq As xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest) As mdlStructure.FuncResponse
        Dim strMsg As String = ""
        Try
            Dim objRes As mdlStructure.FuncResponse
            objRes = New mdlStructure.FuncResponse()
            Dim strSP As String = ""
            strSP = mdlCommon.g_SP_PROC_VenBillDetails

            objRes.bStatus = False
            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand(strSP)
            ' FromDt is turned into text with ToString and passed to mdlCommon.yyyymmdd. The
            ' result is bound as an Int, so the helper must return a value that converts to an
            ' integer.
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@Date", mdlCommon.yyyymmdd(stSendReq.FromDt.ToString()), ParameterDirection.Input)
            ' FilterType is bound as an Int under @Segment here. In GetEVNOBEXTradedClientDetails the
            ' segment comes from FilterOption as VarChar instead, so the field that carries the
            ' segment depends on the method.
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@Segment", stSendReq.FilterType, ParameterDirection.Input)
            ' In this method the login is bound after the date and segment. The order makes no
            ' difference as long as the helper binds parameters by name.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stSendReq.LoginID.Trim(), ParameterDirection.Input)
            ' This is the one place where FilterOption is trimmed. A FilterOption of Nothing
            ' therefore throws here and ends in the Catch with the bill-details failure message.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stSendReq.FilterOption.Trim(), ParameterDirection.Input)
            ' All four parameters are attached by now. Adding one that the procedure does not
            ' declare, or leaving one out, surfaces here as an exception that the Catch logs.
            Dim dt As DataTable = objADO.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    objRes.bStatus = True
                    objRes.Msg = ""
                    objRes.oRetObject = dt
                Else
                    objRes.Msg = "No Data For Bill Details Report"
                End If
            Else
                objRes.Msg = "Unable to Get Bill Details Data"
            End If

            Return objRes
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New mdlStructure.FuncResponse() With {.bStatus = False, .Msg = "Failed to Process For Bill Details Report"}
        End Try
    End Function

#End Region
#End Region

#Region "Margin Monitor Client Details"

#Region "Version 2 Functions"

    ''' <summary>
    ''' Fetches margin monitor client rows for the login, with no date or filter inputs.
    ''' </summary>
    Public Function GetMgnMonitorClientDetails(stSendReq As xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest) As mdlStructure.FuncResponse
        Dim strMsg As String = ""
        Try
            Dim objRes As mdlStructure.FuncResponse
            objRes = New mdlStructure.FuncResponse()
            Dim strSP As String = ""
            strSP = mdlCommon.g_SP_PROC_MgnMonitorClient

            objRes.bStatus = False
            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand(strSP)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stSendReq.LoginID.Trim(), ParameterDirection.Input)
            ' The table is handed back unchanged. Column names and types are whatever the
            ' procedure returns.
            Dim dt As DataTable = objADO.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    objRes.bStatus = True
                    objRes.Msg = ""
                    objRes.oRetObject = dt
                Else
                    objRes.Msg = "No Data For Margin Monitor Client Details Report"
                End If
            Else
                objRes.Msg = "Unable to Get Margin Monitor Client Details Data"
            End If

            Return objRes
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New mdlStructure.FuncResponse() With {.bStatus = False, .Msg = "Failed to Process For Margin Monitor Client Details Report"}
        End Try
    End Function

#End Region
#End Region

#Region "Security Obligation"

#Region "Version 2 Functions"

    ''' <summary>
    ''' Returns security obligation rows for the login. The shape matches GetFinancialObligation,
    ''' except for the procedure it calls.
    ''' </summary>
    Public Function GetSecurityObligation(stSendReq As xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest) As mdlStructure.FuncResponse
        Dim strMsg As String = ""
        Try
            Dim objRes As mdlStructure.FuncResponse
            objRes = New mdlStructure.FuncResponse()
            Dim strSP As String = ""
            strSP = mdlCommon.g_SP_Proc_SecurityObligation

            objRes.bStatus = False
            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand(strSP)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stSendReq.LoginID.Trim(), ParameterDirection.Input)
            ' If the procedure produces no table, the "Unable to Get" branch below runs rather
            ' than the Catch, unless the data layer throws instead.
            Dim dt As DataTable = objADO.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    objRes.bStatus = True
                    objRes.Msg = ""
                    objRes.oRetObject = dt
                Else
                    objRes.Msg = "No Data For Security Obligation Report"
                End If
            Else
                objRes.Msg = "Unable to Get Security Obligation Data"
            End If

            Return objRes
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New mdlStructure.FuncResponse() With {.bStatus = False, .Msg = "Failed to Process For Security Obligation Report"}
        End Try
    End Function

#End Region
#End Region

#Region "NBFC Risk Report"

#Region "Version 2 Functions"

    ''' <summary>
    ''' Fetches NBFC risk rows keyed only by the login.
    ''' </summary>
    Public Function GetNBFCRiskReport(stSendReq As xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest) As mdlStructure.FuncResponse
        Dim strMsg As String = ""
        Try
            Dim objRes As mdlStructure.FuncResponse
            objRes = New mdlStructure.FuncResponse()
            Dim strSP As String = ""
            strSP = mdlCommon.g_SP_Proc_NBFCRiskReport

            objRes.bStatus = False
            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand(strSP)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stSendReq.LoginID.Trim(), ParameterDirection.Input)
            ' Zero rows is reported as a failure (bStatus False), even though the query itself
            ' ran. Callers should read Msg to tell "no data" apart from an error.
            Dim dt As DataTable = objADO.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    objRes.bStatus = True
                    objRes.Msg = ""
                    objRes.oRetObject = dt
                Else
                    objRes.Msg = "No Data For NBFC Risk Report"
                End If
            Else
                objRes.Msg = "Unable to Get NBFC Risk Data"
            End If

            Return objRes
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New mdlStructure.FuncResponse() With {.bStatus = False, .Msg = "Failed to Process For NBFC Risk Report"}
        End Try
    End Function

#End Region
#End Region

#Region "All Segment Branch Summary"

#Region "Version 2 Functions"

    Public Function GetAllSegBranchWiseTO(stSendReq As xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest) As mdlStructure.FuncResponse
        Dim strMsg As String = ""
        Try
            Dim objRes As mdlStructure.FuncResponse
            objRes = New mdlStructure.FuncResponse()
            Dim strSP As String = ""
            strSP = mdlCommon.g_SP_Proc_AllSegBranchWiseTO

            objRes.bStatus = False
            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand(strSP)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stSendReq.LoginID.Trim(), ParameterDirection.Input)
            ' FilterType is an integer on the request, so 0 is sent whenever the caller never set
            ' it.
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@Filter", stSendReq.FilterType, ParameterDirection.Input)
            Dim dt As DataTable = objADO.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    objRes.bStatus = True
                    objRes.Msg = ""
                    objRes.oRetObject = dt
                Else
                    objRes.Msg = "No Data For All Segment Branch Summary Report"
                End If
            Else
                objRes.Msg = "Unable to Get All Segment Branch Summary Data"
            End If

            Return objRes
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New mdlStructure.FuncResponse() With {.bStatus = False, .Msg = "Failed to Process For All Segment Branch Summary Report"}
        End Try
    End Function

#End Region
#End Region

#Region "Galvetro Report"

#Region "Version 2 Functions"

    ''' <summary>
    ''' Fetches the Galvetro report for a login.
    ''' </summary>
    Public Function GetGalvetroReport(stSendReq As xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest) As mdlStructure.FuncResponse
        ' strMsg is declared but nothing in this method reads it. The response carries its own
        ' Msg.
        Dim strMsg As String = ""
        Try
            Dim objRes As mdlStructure.FuncResponse
            objRes = New mdlStructure.FuncResponse()
            Dim strSP As String = ""
            ' This report and the dealer-wise one below each read their own mdlCommon procedure
            ' name, even though both are keyed only by the login.
            strSP = mdlCommon.g_SP_Proc_GalvetroReport

            objRes.bStatus = False
            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand(strSP)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stSendReq.LoginID.Trim(), ParameterDirection.Input)
            ' Only the login is bound, so the rows depend entirely on what the procedure allows
            ' for that user.
            Dim dt As DataTable = objADO.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    objRes.bStatus = True
                    objRes.Msg = ""
                    objRes.oRetObject = dt
                Else
                    objRes.Msg = "No Data For Galvetro Risk Report"
                End If
            Else
                objRes.Msg = "Unable to Get Galvetro Risk Data"
            End If

            Return objRes
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New mdlStructure.FuncResponse() With {.bStatus = False, .Msg = "Failed to Process For Galvetro Risk Report"}
        End Try
    End Function

#End Region
#End Region

#Region "Option M2M Report"

#Region "Version 2 Functions"

    ''' <summary>
    ''' Fetches option M2M rows for the login, through the same empty and null handling as every
    ''' other method in this class.
    ''' </summary>
    Public Function GetOptionMTMReport(stSendReq As xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest) As mdlStructure.FuncResponse
        Dim strMsg As String = ""
        Try
            Dim objRes As mdlStructure.FuncResponse
            objRes = New mdlStructure.FuncResponse()
            Dim strSP As String = ""
            strSP = mdlCommon.g_SP_Proc_OptionMTMReport

            objRes.bStatus = False
            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand(strSP)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stSendReq.LoginID.Trim(), ParameterDirection.Input)
            ' One procedure call, one table. No retry happens if it fails: the Catch logs the
            ' error and returns a failure.
            Dim dt As DataTable = objADO.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    objRes.bStatus = True
                    objRes.Msg = ""
                    objRes.oRetObject = dt
                Else
                    objRes.Msg = "No Data For Option M2M Report"
                End If
            Else
                objRes.Msg = "Unable to Get Option M2M Data"
            End If

            Return objRes
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New mdlStructure.FuncResponse() With {.bStatus = False, .Msg = "Failed to Process For Option M2M Report"}
        End Try
    End Function

#End Region
#End Region

#Region "Galvetro Dealer Wise Report"

#Region "Version 2 Functions"

    ''' <summary>
    ''' Fetches the dealer-wise Galvetro report for a login.
    ''' </summary>
    Public Function GetGalvetroDealerwiseReport(stSendReq As xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest) As mdlStructure.FuncResponse
        ' Uses the same login-only call as GetGalvetroReport, against a separate dealer-wise
        ' procedure.
        Dim strMsg As String = ""
        Try
            Dim objRes As mdlStructure.FuncResponse
            objRes = New mdlStructure.FuncResponse()
            Dim strSP As String = ""
            strSP = mdlCommon.g_SP_Proc_GalvetroDealerwiseReport

            objRes.bStatus = False
            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand(strSP)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stSendReq.LoginID.Trim(), ParameterDirection.Input)
            ' A Nothing table, a table with no rows and a thrown exception each produce a
            ' different message, so callers can tell the three cases apart.
            Dim dt As DataTable = objADO.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    objRes.bStatus = True
                    objRes.Msg = ""
                    objRes.oRetObject = dt
                Else
                    objRes.Msg = "No Data For Galvetro Dealer Wise Report"
                End If
            Else
                objRes.Msg = "Unable to Get Galvetro Dealer Wise Data"
            End If

            Return objRes
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New mdlStructure.FuncResponse() With {.bStatus = False, .Msg = "Failed to Process For Galvetro Dealer Wise Report"}
        End Try
    End Function

#End Region
#End Region

End Class
