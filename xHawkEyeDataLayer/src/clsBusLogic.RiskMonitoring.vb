' Each public function runs one stored procedure through a new clsADO instance and returns its
' result set wrapped in a FuncResponse. The sequence is the same in every method: build the
' command from a procedure name, add the request fields as input parameters (string fields trimmed
' first), then execute against the inherited ConnectionString. bStatus becomes True only when a
' DataTable comes back with at least one row; otherwise only Msg tells an empty result apart from
' a missing table. Nothing is shared between calls except ConnectionString and the procedure-name
' values, and exceptions are logged with ErrorLog and turned into a failed response rather than
' rethrown.
Imports System

Imports System.Data
Imports System.Data.SqlClient
Imports ClassLibrary.clsADO
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports xHawkEyeStructures

Partial Public Class clsBusLogic : Inherits clsLimit

    ''' <summary>
    ''' Sends only the trimmed login to PROC_MarginShortFallCurrFO, a procedure named by a literal
    ''' rather than by one of the g_SP_ values the other methods use. A Nothing LoginID makes Trim
    ''' throw, which the Catch turns into the generic failure response.
    ''' </summary>
    Public Function getMarginShortFallCurrFO(st As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As FuncResponse
        Try
            Dim cAdo As New ClassLibrary.clsADO
            Dim dt As System.Data.DataTable
            Dim fResp As New FuncResponse
            Dim strWhere As String = ""
            'Build SQL SP command with parameters
            cAdo.BuildNewSQLCommand("PROC_MarginShortFallCurrFO")
            cAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", st.LoginID.Trim, ParameterDirection.Input)
            'running stored procedure and Fetching record from SQL server.
            dt = cAdo.GetDataTableFromSP(ConnectionString)
            ' Setting bStatus to False here means the Nothing-table branch below only has to set a
            ' message. The failure state is already in place.
            fResp.bStatus = False
            'Checking table having data or not
            If IsNothing(dt) = False Then
                ' A table with zero rows is treated as a failure, not a success with an empty
                ' grid. Callers can therefore rely on oRetObject holding a non-empty DataTable
                ' whenever bStatus is True.
                If dt.Rows.Count >= 1 Then
                    fResp.bStatus = True
                    fResp.Msg = ""
                    fResp.oRetObject = dt
                Else
                    fResp.bStatus = False
                    fResp.Msg = " Margin Short Fall data Not found "
                End If
            Else
                ' This branch covers GetDataTableFromSP returning Nothing instead of a table.
                ' bStatus stays False from above and oRetObject is left unset.
                fResp.Msg = " Unable to get Margin Short Fall."
            End If
            Return fResp
        Catch Excep As Exception
            ErrorLog(Excep)
            ' Any exception, from Trim on a Nothing field through to the database call, ends here.
            ' The caller gets a fresh response with no data object and a fixed message; the detail
            ' goes only to ErrorLog.
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process Margin Short Fall data."}
        End Try
    End Function

    ''' <summary>
    ''' Filters the risk-monitoring procedure by login and client code, with FilterType passed as an
    ''' Int. Both strings are trimmed, so a Nothing ClientCode raises an exception inside the Try
    ''' and comes back as the "Failed to Process" response instead of reaching the procedure.
    ''' </summary>
    Public Function GetRiskMonitoring(stReq As stClientPosnRequestNew) As FuncResponse
        Try
            Dim fnResp As New FuncResponse
            fnResp.bStatus = False

            Dim cAdo As New ClassLibrary.clsADO
            Dim dt As System.Data.DataTable

            cAdo.BuildNewSQLCommand(g_SP_PROC_DALNELIXRiskMonitoring)
            cAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)
            cAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stReq.ClientCode.Trim, ParameterDirection.Input)
            ' FilterType is forwarded unchanged. Its meaning is decided by the stored procedure,
            ' not by this code.
            cAdo.AddParameterToSQLCommand(SqlDbType.Int, "@FilterType", stReq.FilterType, ParameterDirection.Input)
            dt = cAdo.GetDataTableFromSP(ConnectionString)

            'Checking table having data or not
            If IsNothing(dt) = False Then
                ' The success rule matches the other methods: at least one row is needed before
                ' the table is attached and bStatus is set to True.
                If dt.Rows.Count >= 1 Then
                    fnResp.bStatus = True
                    fnResp.Msg = ""
                    fnResp.oRetObject = dt
                Else
                    fnResp.Msg = "Risk Monitoring Data Not found"
                End If
            Else
                fnResp.Msg = "Unable to get Risk Monitoring Details."
            End If
            Return fnResp
        Catch Excep As Exception
            ErrorLog(Excep)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Get Risk Monitoring details"}
        End Try
    End Function
    ''' <summary>
    ''' Summary variant: only the trimmed login is sent, so the procedure's result is scoped by
    ''' login alone. Client code and filter fields on the request are ignored here.
    ''' </summary>
    Public Function GetRiskMonitoringSummary(stReq As stClientPosnRequestNew) As FuncResponse
        Try
            Dim fnResp As New FuncResponse
            fnResp.bStatus = False

            Dim cAdo As New ClassLibrary.clsADO
            Dim dt As System.Data.DataTable

            cAdo.BuildNewSQLCommand(g_SP_PROC_RiskMonitoringSummary)
            cAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)
            dt = cAdo.GetDataTableFromSP(ConnectionString)

            'Checking table having data or not
            If IsNothing(dt) = False Then
                If dt.Rows.Count >= 1 Then
                    fnResp.bStatus = True
                    fnResp.Msg = ""
                    fnResp.oRetObject = dt
                Else
                    fnResp.Msg = "Risk Monitoring Summary Data Not found"
                End If
            Else
                fnResp.Msg = "Unable to get Risk Monitoring Summary Details."
            End If
            Return fnResp
        Catch Excep As Exception
            ErrorLog(Excep)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Get Risk Monitoring Summary details"}
        End Try
    End Function
    ''' <summary>
    ''' Sends client code plus three small-integer selectors (MyClients, MyClients1, Filter) to the
    ''' comparison procedure. The request values are declared as SmallInt parameters, so they need
    ''' to fit that type.
    ''' </summary>
    Public Function GetRiskMonitoringComparison(stReq As stClientPosnRequestNew) As FuncResponse
        Try
            Dim fnResp As New FuncResponse
            fnResp.bStatus = False

            Dim cAdo As New ClassLibrary.clsADO
            Dim dt As System.Data.DataTable

            cAdo.BuildNewSQLCommand(g_SP_PROC_RiskMonitoringComparison)
            cAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)
            cAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stReq.ClientCode.Trim, ParameterDirection.Input)
            ' MyClients and MyClients1 are passed as two separate parameters in this order. The
            ' procedure receives both even if a caller sets only one of them.
            cAdo.AddParameterToSQLCommand(SqlDbType.SmallInt, "@MyClients", stReq.MyClients, ParameterDirection.Input)
            cAdo.AddParameterToSQLCommand(SqlDbType.SmallInt, "@MyClients1", stReq.MyClients1, ParameterDirection.Input)
            cAdo.AddParameterToSQLCommand(SqlDbType.SmallInt, "@Filter", stReq.Filter, ParameterDirection.Input)
            dt = cAdo.GetDataTableFromSP(ConnectionString)

            'Checking table having data or not
            If IsNothing(dt) = False Then
                If dt.Rows.Count >= 1 Then
                    fnResp.bStatus = True
                    fnResp.Msg = ""
                    fnResp.oRetObject = dt
                Else
                    fnResp.Msg = "Risk Monitoring Comparison Data Not found"
                End If
            Else
                fnResp.Msg = "Unable to get Risk Monitoring Comparison Details."
            End If
            Return fnResp
        Catch Excep As Exception
            ErrorLog(Excep)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Get Risk Monitoring Comparison details"}
        End Try
    End Function
    ''' <summary>
    ''' Takes exactly the same parameter set as GetRiskMonitoringComparison, bound to a different
    ''' procedure value. A change to one parameter list usually has to be mirrored in the other to
    ''' keep the two requests aligned.
    ''' </summary>
    Public Function GetRiskMonitoringCommodity(stReq As stClientPosnRequestNew) As FuncResponse
        Try
            Dim fnResp As New FuncResponse
            fnResp.bStatus = False

            Dim cAdo As New ClassLibrary.clsADO
            Dim dt As System.Data.DataTable

            cAdo.BuildNewSQLCommand(g_SP_PROC_RiskMonitoringCommodity)
            cAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)
            cAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stReq.ClientCode.Trim, ParameterDirection.Input)
            cAdo.AddParameterToSQLCommand(SqlDbType.SmallInt, "@MyClients", stReq.MyClients, ParameterDirection.Input)
            cAdo.AddParameterToSQLCommand(SqlDbType.SmallInt, "@MyClients1", stReq.MyClients1, ParameterDirection.Input)
            cAdo.AddParameterToSQLCommand(SqlDbType.SmallInt, "@Filter", stReq.Filter, ParameterDirection.Input)
            dt = cAdo.GetDataTableFromSP(ConnectionString)

            'Checking table having data or not
            If IsNothing(dt) = False Then
                If dt.Rows.Count >= 1 Then
                    fnResp.bStatus = True
                    fnResp.Msg = ""
                    fnResp.oRetObject = dt
                Else
                    fnResp.Msg = "Risk Monitoring Commodity Data Not found"
                End If
            Else
                fnResp.Msg = "Unable to get Risk Monitoring Commodity Details."
            End If
            Return fnResp
        Catch Excep As Exception
            ErrorLog(Excep)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Get Risk Monitoring Commodity details"}
        End Try
    End Function
    ''' <summary>
    ''' Runs the risk-report procedure with the trimmed login as its only input. Any other fields on
    ''' stClientPosnRequestNew are not read.
    ''' </summary>
    Public Function GetRiskReport(stReq As xHawkEyeStructures.mdlStructures.stClientPosnRequestNew) As FuncResponse
        Try
            Dim fnResp As New FuncResponse
            fnResp.bStatus = False

            Dim cAdo As New ClassLibrary.clsADO
            Dim dt As System.Data.DataTable

            cAdo.BuildNewSQLCommand(g_SP_PROC_FUTCAP_RiskReport)
            cAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)
            dt = cAdo.GetDataTableFromSP(ConnectionString)

            'Checking table having data or not
            If IsNothing(dt) = False Then
                If dt.Rows.Count >= 1 Then
                    fnResp.bStatus = True
                    fnResp.Msg = ""
                    fnResp.oRetObject = dt
                Else
                    fnResp.Msg = "Risk Report Data Not found"
                End If
            Else
                fnResp.Msg = "Unable to get Risk Report Details."
            End If
            Return fnResp
        Catch Excep As Exception
            ErrorLog(Excep)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Get Risk Report details"}
        End Try
    End Function
    ''' <summary>
    ''' Builds the commodity risk report from the login and one integer switch. That switch is read
    ''' from the request's FilterType field.
    ''' </summary>
    Public Function GetCommodityRiskReport(stReq As xHawkEyeStructures.mdlStructures.stClientPosnRequestNew) As FuncResponse
        Try
            Dim fnResp As New FuncResponse
            fnResp.bStatus = False

            Dim cAdo As New ClassLibrary.clsADO
            Dim dt As System.Data.DataTable

            cAdo.BuildNewSQLCommand(g_SP_PROC_CommodityRiskReport)
            cAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)
            ' The request's FilterType is bound to the procedure's @IsBranch parameter. Whatever
            ' the caller puts in FilterType is what the procedure sees as its branch flag.
            cAdo.AddParameterToSQLCommand(SqlDbType.Int, "@IsBranch", stReq.FilterType, ParameterDirection.Input)
            dt = cAdo.GetDataTableFromSP(ConnectionString)

            'Checking table having data or not
            If IsNothing(dt) = False Then
                If dt.Rows.Count >= 1 Then
                    fnResp.bStatus = True
                    fnResp.Msg = ""
                    fnResp.oRetObject = dt
                Else
                    fnResp.Msg = "Commodity Risk Report Data Not found"
                End If
            Else
                fnResp.Msg = "Unable to get Commodity Risk Report Details."
            End If
            Return fnResp
        Catch Excep As Exception
            ErrorLog(Excep)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Get Commodity Risk Report details"}
        End Try
    End Function

    Public Function GetAllCommodityRiskReport(stReq As xHawkEyeStructures.mdlStructures.stClientPosnRequestNew) As FuncResponse
        Try
            Dim fnResp As New FuncResponse
            fnResp.bStatus = False

            Dim cAdo As New ClassLibrary.clsADO
            Dim dt As System.Data.DataTable

            cAdo.BuildNewSQLCommand(g_SP_PROC_AllCommodityRiskReport)
            cAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)
            dt = cAdo.GetDataTableFromSP(ConnectionString)

            'Checking table having data or not
            If IsNothing(dt) = False Then
                If dt.Rows.Count >= 1 Then
                    fnResp.bStatus = True
                    fnResp.Msg = ""
                    fnResp.oRetObject = dt
                Else
                    fnResp.Msg = "All Commodity Risk Report Data Not found"
                End If
            Else
                fnResp.Msg = "Unable to get All Commodity Risk Report Details."
            End If
            Return fnResp
        Catch Excep As Exception
            ErrorLog(Excep)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Get All Commodity Risk Report details"}
        End Try
    End Function

#Region "MCX Commodity M2M Summary"

    'THIS PROCEDURE IS USED TO GET MCX COMMODIY M2M DATA SUMMARY.


    Public Function GetCommMCXM2MSummary(stSummReq As xHawkEyeStructures.mdlStructures.stClientPosnRequestNew) As FuncResponse
        ' Fetches the MCX M2M summary for the caller's login by running the procedure held in
        ' g_SP_Proc_CommMCXM2MSummary. The non-empty-table rule decides success, and the messages
        ' name MCX so the caller can tell which exchange returned nothing.
        Try
            Dim fnResp As New FuncResponse
            fnResp.bStatus = False

            Dim cAdo As New ClassLibrary.clsADO
            Dim dt As System.Data.DataTable

            cAdo.BuildNewSQLCommand(g_SP_Proc_CommMCXM2MSummary)
            cAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stSummReq.LoginID.Trim, ParameterDirection.Input)
            dt = cAdo.GetDataTableFromSP(ConnectionString)

            If IsNothing(dt) = False Then
                If dt.Rows.Count >= 1 Then
                    fnResp.bStatus = True
                    fnResp.Msg = ""
                    fnResp.oRetObject = dt
                Else
                    ' An empty table yields a "No Data" message with bStatus False. The trailing
                    ' space is part of the message text.
                    fnResp.Msg = "No Data For MCX Commodity M2M Summary "
                End If
            Else
                fnResp.Msg = "Unable to get MCX Commodity M2M Summary "
            End If
            Return fnResp
        Catch Excep As Exception
            ErrorLog(Excep)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process MCX Commodity M2M Summary"}
        End Try
    End Function

#End Region

#Region "DGCX Commodity M2M Summary"

    'THIS PROCEDURE IS USED TO GET DGCX COMMODIY M2M DATA SUMMARY.

    Public Function GetCommDGCXM2MSummary(stSummReq As xHawkEyeStructures.mdlStructures.stClientPosnRequestNew) As FuncResponse
        ' Mirrors the MCX summary but runs the DGCX procedure value. The only inputs are the
        ' trimmed login and the connection string.
        Try
            Dim fnResp As New FuncResponse
            fnResp.bStatus = False

            Dim cAdo As New ClassLibrary.clsADO
            Dim dt As System.Data.DataTable

            cAdo.BuildNewSQLCommand(g_SP_Proc_CommDGCXM2MSummary)
            cAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stSummReq.LoginID.Trim, ParameterDirection.Input)
            dt = cAdo.GetDataTableFromSP(ConnectionString)

            If IsNothing(dt) = False Then
                If dt.Rows.Count >= 1 Then
                    fnResp.bStatus = True
                    fnResp.Msg = ""
                    fnResp.oRetObject = dt
                Else
                    fnResp.Msg = "No Data For DGCX Commodity M2M Summary "
                End If
            Else
                fnResp.Msg = "Unable to get DGCX Commodity M2M Summary "
            End If
            Return fnResp
        Catch Excep As Exception
            ErrorLog(Excep)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process DGCX Commodity M2M Summary"}
        End Try
    End Function

#End Region

#Region "NCDEX Commodity M2M Summary"

    'THIS PROCEDURE IS USED TO GET NCDEX COMMODIY M2M DATA SUMMARY.

    Public Function GetCommNCDEXM2MSummary(stSummReq As xHawkEyeStructures.mdlStructures.stClientPosnRequestNew) As FuncResponse
        ' NCDEX counterpart of the MCX and DGCX summary methods. It uses the same single login
        ' parameter and the same success and failure messages apart from the exchange name.
        Try
            Dim fnResp As New FuncResponse
            fnResp.bStatus = False

            Dim cAdo As New ClassLibrary.clsADO
            Dim dt As System.Data.DataTable

            cAdo.BuildNewSQLCommand(g_SP_Proc_CommNCDEXM2MSummary)
            cAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stSummReq.LoginID.Trim, ParameterDirection.Input)
            dt = cAdo.GetDataTableFromSP(ConnectionString)

            If IsNothing(dt) = False Then
                If dt.Rows.Count >= 1 Then
                    fnResp.bStatus = True
                    fnResp.Msg = ""
                    fnResp.oRetObject = dt
                Else
                    fnResp.Msg = "No Data For NCDEX Commodity M2M Summary "
                End If
            Else
                ' Unlike the MCX and DGCX versions, this message has no trailing space. Callers
                ' matching on the exact text would see that difference.
                fnResp.Msg = "Unable to get NCDEX Commodity M2M Summary"
            End If
            Return fnResp
        Catch Excep As Exception
            ErrorLog(Excep)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process NCDEX Commodity M2M Summary"}
        End Try
    End Function

#End Region

#Region "Capital Management Report For Terminals"

    'THIS PROCEDURE IS USED TO GET CAPITAL MANAGEMENT DETAIL

    Public Function GetCapitalManagement(stSummReq As xHawkEyeStructures.mdlStructures.stClientPosnRequestNew) As FuncResponse
        ' Returns capital-management rows for the login through g_SP_Proc_CapitalManagement. Any
        ' exception is reduced to the fixed "Failed to Process Capital Management " message after
        ' ErrorLog records it.
        Try
            Dim fnResp As New FuncResponse
            fnResp.bStatus = False

            Dim cAdo As New ClassLibrary.clsADO
            Dim dt As System.Data.DataTable

            cAdo.BuildNewSQLCommand(g_SP_Proc_CapitalManagement)
            cAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stSummReq.LoginID.Trim, ParameterDirection.Input)
            dt = cAdo.GetDataTableFromSP(ConnectionString)

            If IsNothing(dt) = False Then
                If dt.Rows.Count >= 1 Then
                    fnResp.bStatus = True
                    fnResp.Msg = ""
                    fnResp.oRetObject = dt
                Else
                    fnResp.Msg = "No Data For Capital Management "
                End If
            Else
                fnResp.Msg = "Unable to get Capital Management "
            End If
            Return fnResp
        Catch Excep As Exception
            ErrorLog(Excep)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Capital Management "}
        End Try
    End Function

#End Region

#Region "Get Client Position Data for All Segments For BOD "

    'THIS PROCEDURE IS USED TO GET Client Position Data for All Segments   

    Public Function GetClientPositionDataAllSegments(stClPosnReq As xHawkEyeStructures.mdlStructures.ClientPositionDataRequest) As FuncResponse
        ' Sends client code, segment and login to the all-segment position procedure, using a
        ' ClientPositionDataRequest rather than the stClientPosnRequestNew the summary methods
        ' take.
        Try
            Dim cAdo As New ClassLibrary.clsADO
            Dim fnResp As New FuncResponse
            Dim dt As System.Data.DataTable

            'Build SQL SP command with parameters
            cAdo.BuildNewSQLCommand(g_SP_Proc_ClientPositionDataAllSegments)
            cAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stClPosnReq.ClientCode.Trim, ParameterDirection.Input)
            ' The segment comes from the request's Filter field, trimmed, so Filter must be a
            ' non-Nothing string here. A Nothing value throws in Trim and returns the failure
            ' response.
            cAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stClPosnReq.Filter.Trim, ParameterDirection.Input)
            cAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClPosnReq.LoginID.Trim, ParameterDirection.Input)
            dt = cAdo.GetDataTableFromSP(ConnectionString)

            ' bStatus is set only after the query has run. Until then the response still has its
            ' default state, which nothing reads before this line.
            fnResp.bStatus = False

            If IsNothing(dt) = False Then
                If dt.Rows.Count >= 1 Then
                    fnResp.bStatus = True
                    fnResp.Msg = ""
                    fnResp.oRetObject = dt
                Else
                    fnResp.bStatus = False
                    fnResp.Msg = " All Segments Client Position Data Not found "
                End If
            Else
                fnResp.Msg = " Unable to Get All Segments Client Position Data"
            End If


            ' Releasing the clsADO reference happens only on the normal path. When an exception is
            ' thrown, the Catch returns without reaching this line.
            cAdo = Nothing
            Return fnResp
        Catch Excep As Exception
            ErrorLog(Excep)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process Get All Segments Client Position Data."}
        End Try
    End Function

#End Region

    Public Function GetNSESXRCMTrds(stSummReq As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As FuncResponse
        Try
            Dim cAdo As New ClassLibrary.clsADO
            Dim fnResp As New FuncResponse
            Dim dt As System.Data.DataTable
            cAdo.BuildNewSQLCommand(g_SP_PROC_NSESXRCMTradesData)
            cAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stSummReq.LoginID.Trim, ParameterDirection.Input)
            ' DataWithZero is passed under VarChar type. The numeric comparisons below decide only
            ' the message label, not what the procedure receives.
            cAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@Filter", stSummReq.DataWithZero, ParameterDirection.Input)
            Dim srtSegmentName As String = ""
            ' Codes 0, 1 and 2 map to Rejected, Cancelled and Modified; the separate If checks can
            ' match at most one value. Any other code leaves the label empty, so the message
            ' becomes " Trades Data Not found ".
            If stSummReq.DataWithZero = 0 Then
                srtSegmentName = " Rejected"
            End If
            If stSummReq.DataWithZero = 1 Then
                srtSegmentName = " Cancelled"
            End If
            If stSummReq.DataWithZero = 2 Then
                srtSegmentName = " Modified"
            End If
            dt = cAdo.GetDataTableFromSP(ConnectionString)
            fnResp.bStatus = False
            If IsNothing(dt) = False Then
                If dt.Rows.Count >= 1 Then
                    fnResp.bStatus = True
                    fnResp.Msg = ""
                    fnResp.oRetObject = dt
                Else
                    fnResp.bStatus = False
                    ' Example: DataWithZero = 1 with a zero-row table gives " Cancelled Trades
                    ' Data Not found ". The label's leading space supplies the separator after the
                    ' empty prefix.
                    fnResp.Msg = srtSegmentName & " Trades Data Not found "
                End If
            Else
                ' With DataWithZero = 2 and no table returned, the message reads " Unable to get
                ' Modified Trades Data."; the label's own leading space sits between "get" and the
                ' word.
                fnResp.Msg = " Unable to get" & srtSegmentName & " Trades Data."
            End If
            Return fnResp
        Catch Excep As Exception
            ErrorLog(Excep)

            ' The Catch recomputes the label because srtSegmentName from the Try block is out of
            ' scope here. The exception may also have been raised before it was assigned, for
            ' example by Trim on a Nothing LoginID.
            Dim fnResp As New FuncResponse
            Dim srtSegmentName As String = ""
            If stSummReq.DataWithZero = 0 Then
                srtSegmentName = " Rejected"
            End If
            If stSummReq.DataWithZero = 1 Then
                srtSegmentName = " Cancelled"
            End If
            If stSummReq.DataWithZero = 2 Then
                srtSegmentName = " Modified"
            End If
            fnResp.bStatus = False
            ' Example: DataWithZero = 0 gives " Failed to Process get Rejected Trades Data."; an
            ' unmapped code drops the word, leaving " Failed to Process get Trades Data.".
            fnResp.Msg = " Failed to Process get" & srtSegmentName & " Trades Data."
            Return fnResp
        End Try
    End Function

    Public Function GetMCXSXRCMTrds(stSummReq As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As FuncResponse
        Try
            Dim cAdo As New ClassLibrary.clsADO
            Dim fnResp As New FuncResponse
            Dim dt As System.Data.DataTable
            cAdo.BuildNewSQLCommand(g_SP_PROC_MCXSXRCMTradesData)
            cAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stSummReq.LoginID.Trim, ParameterDirection.Input)
            cAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@Filter", stSummReq.DataWithZero, ParameterDirection.Input)
            ' The query runs before the label is set. An exception thrown here therefore reaches
            ' the Catch with no label computed, and the Catch rebuilds it.
            dt = cAdo.GetDataTableFromSP(ConnectionString)

            Dim srtSegmentName As String = ""
            ' Same three-way mapping as the NSE method: 0 gives Rejected, 1 gives Cancelled, 2
            ' gives Modified, and any other value gives an empty label.
            If stSummReq.DataWithZero = 0 Then
                srtSegmentName = " Rejected"
            End If
            If stSummReq.DataWithZero = 1 Then
                srtSegmentName = " Cancelled"
            End If
            If stSummReq.DataWithZero = 2 Then
                srtSegmentName = " Modified"
            End If
            fnResp.bStatus = False

            If IsNothing(dt) = False Then
                If dt.Rows.Count >= 1 Then
                    fnResp.bStatus = True
                    fnResp.Msg = ""
                    fnResp.oRetObject = dt
                Else
                    fnResp.bStatus = False
                    ' Example: DataWithZero = 2 with an empty table yields " Modified Trades Data
                    ' Not found ", the same wording the NSE method produces.
                    fnResp.Msg = srtSegmentName & " Trades Data Not found "
                End If
            Else
                fnResp.Msg = " Unable to get" & srtSegmentName & " Trades Data."
            End If

            Return fnResp
        Catch Excep As Exception
            ErrorLog(Excep)
            ' The failure response is built from scratch, with the label derived again from
            ' DataWithZero. The message matches the NSE method's wording for the same code.
            Dim fnResp As New FuncResponse
            Dim srtSegmentName As String = ""
            If stSummReq.DataWithZero = 0 Then
                srtSegmentName = " Rejected"
            End If
            If stSummReq.DataWithZero = 1 Then
                srtSegmentName = " Cancelled"
            End If
            If stSummReq.DataWithZero = 2 Then
                srtSegmentName = " Modified"
            End If
            fnResp.bStatus = False
            fnResp.Msg = " Failed to Process get" & srtSegmentName & " Trades Data."
            Return fnResp
        End Try
    End Function

End Class
