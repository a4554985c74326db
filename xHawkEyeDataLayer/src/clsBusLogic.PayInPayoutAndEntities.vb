' Runs a set of reporting stored procedures for positions, pay-in/pay-out, M2M, uncovered,
' concentration, exposure, control-statement, entity and margin data, and returns each result set
' inside a FuncResponse. Every query method follows the same flow: build a clsADO command from a
' procedure name, add trimmed request fields as input parameters, fetch one DataTable over the
' inherited ConnectionString, and turn the outcome into a status, message and result object. A
' table with at least one row gives bStatus True, an empty Msg and the table in oRetObject. An
' empty table or a Nothing table gives bStatus False with a report-specific message.
' StoreLoginEntityIds instead fills the shared mdlCommon.g_htClientMappedEntityDetails map.
Imports System.Data.SqlClient
Imports xHawkEyeStructures.mdlStructures

Partial Public Class clsBusLogic
    Inherits clsLimit

    ''' <summary>
    ''' Returns the company-wise position table for the requesting login, and is the template the
    ''' following report methods copy. Only LoginID is sent, so other fields of the request have no
    ''' effect here. There are four outcomes: rows found, zero rows, no table, and an exception,
    ''' which becomes a logged failure response.
    ''' </summary>
    Public Function GetCompanyWisePosition(stClientWisePosition As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            ' Assigning Nothing yields a default FuncResponse whose fields are then filled one by
            ' one. bStatus is set False explicitly so every path except the rows-found branch
            ' reports failure.
            Dim funcReturn As ClassLibrary.mdlStructure.FuncResponse = Nothing
            funcReturn.bStatus = False
            Dim dsData As DataTable
            Dim ado As New ClassLibrary.clsADO
            ado.BuildNewSQLCommand(mdlCommon.g_SP_PROC_CompanyWisePosition)
            ' Trim strips padding before the value reaches the procedure. A Nothing LoginID makes
            ' Trim throw, and that ends in the Catch below instead of reaching the database.
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClientWisePosition.LoginID.Trim, ParameterDirection.Input)
            dsData = ado.GetDataTableFromSP(Me.ConnectionString)
            ' Two checks keep distinct messages apart: Nothing means the fetch produced no table
            ' at all, while a table with zero rows means the query ran but matched nothing.
            If Not IsNothing(dsData) Then
                If dsData.Rows.Count >= 1 Then
                    funcReturn.bStatus = True
                    funcReturn.Msg = ""
                    ' The whole DataTable goes back untyped in oRetObject, so callers must cast it
                    ' and know the procedure's column layout.
                    funcReturn.oRetObject = dsData
                Else
                    funcReturn.Msg = "No Data Found for Company Wise Position"
                End If
            Else
                funcReturn.Msg = "Unable to get Data for Company Wise Position"
            End If

            Return funcReturn
        Catch ex As Exception
            ' Any failure in building the command, adding parameters or fetching is logged, then
            ' replaced by a fresh failure response, so callers never see the exception.
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process for Company Wise Position"}
        End Try
    End Function
    ''' <summary>
    ''' Returns exchange-wise pay-in/pay-out rows for the login through the procedure named by
    ''' g_SP_PROC_ExchWisePayInPayout. LoginID is its only parameter, and the success, empty and
    ''' failure handling match the company-wise method.
    ''' </summary>
    Public Function GetExchangeWisePayInPayout(stClientWisePosition As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim funcReturn As ClassLibrary.mdlStructure.FuncResponse = Nothing
            funcReturn.bStatus = False
            Dim dsData As DataTable
            Dim ado As New ClassLibrary.clsADO
            ado.BuildNewSQLCommand(mdlCommon.g_SP_PROC_ExchWisePayInPayout)
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClientWisePosition.LoginID.Trim, ParameterDirection.Input)
            dsData = ado.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(dsData) Then
                If dsData.Rows.Count >= 1 Then
                    funcReturn.bStatus = True
                    funcReturn.Msg = ""
                    funcReturn.oRetObject = dsData
                Else
                    funcReturn.Msg = "No Data Found for Exchange Wise PayIn Payout"
                End If
            Else
                funcReturn.Msg = "Unable to get Data for Exchange Wise PayIn Payout"
            End If

            Return funcReturn
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process for Exchange Wise PayIn Payout"}
        End Try
    End Function

    ''' <summary>
    ''' Fetches commodity position details filtered by login, scrip, a show-all flag and segment. It
    ''' takes stClientPosnRequestNew rather than ClientPosnRequest, so callers must fill that
    ''' structure's fields.
    ''' </summary>
    Public Function CommPositionDetails(stClientWisePosition As xHawkEyeStructures.mdlStructures.stClientPosnRequestNew) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim funcReturn As ClassLibrary.mdlStructure.FuncResponse = Nothing
            funcReturn.bStatus = False
            Dim dsData As DataTable
            Dim ado As New ClassLibrary.clsADO
            ado.BuildNewSQLCommand(mdlCommon.g_SP_PROC_CommPositionDetails)
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClientWisePosition.LoginID.Trim, ParameterDirection.Input)
            ' The scrip filter is fed from the request's ClientCode field, trimmed, so callers put
            ' the scrip name into ClientCode.
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripName", stClientWisePosition.ClientCode.Trim, ParameterDirection.Input)
            ' FilterType is passed as an Int parameter named @ShowAll; how its values are read is
            ' decided by the procedure.
            ado.AddParameterToSQLCommand(SqlDbType.Int, "@ShowAll", stClientWisePosition.FilterType, ParameterDirection.Input)
            ' Segment is passed as-is without Trim, unlike LoginID and ClientCode, so any padding
            ' reaches the procedure.
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stClientWisePosition.Segment, ParameterDirection.Input)
            dsData = ado.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(dsData) Then
                If dsData.Rows.Count >= 1 Then
                    funcReturn.bStatus = True
                    funcReturn.Msg = ""
                    funcReturn.oRetObject = dsData
                Else
                    funcReturn.Msg = "No Data Found for Commodity Position Details"
                End If
            Else
                funcReturn.Msg = "Unable to get Data for Commodity Position Details"
            End If

            Return funcReturn
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process for Commodity Position Details"}
        End Try
    End Function
    ''' <summary>
    ''' Derivative-segment version of the exchange-wise pay-in/pay-out query, differing only in the
    ''' procedure constant. Its messages are identical to GetExchangeWisePayInPayout, so a caller
    ''' cannot tell from Msg alone which of the two produced a result.
    ''' </summary>
    Public Function GetExchangeWisePayInPayoutDerivativeSegment(stClientWisePosition As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim funcReturn As ClassLibrary.mdlStructure.FuncResponse = Nothing
            funcReturn.bStatus = False
            Dim dsData As DataTable
            Dim ado As New ClassLibrary.clsADO
            ado.BuildNewSQLCommand(mdlCommon.g_SP_PROC_ExchWisePayInPayoutDerivativeSegment)
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClientWisePosition.LoginID.Trim, ParameterDirection.Input)
            dsData = ado.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(dsData) Then
                If dsData.Rows.Count >= 1 Then
                    funcReturn.bStatus = True
                    funcReturn.Msg = ""
                    funcReturn.oRetObject = dsData
                Else
                    funcReturn.Msg = "No Data Found for Exchange Wise PayIn Payout"
                End If
            Else
                funcReturn.Msg = "Unable to get Data for Exchange Wise PayIn Payout"
            End If

            Return funcReturn
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process for Exchange Wise PayIn Payout"}
        End Try
    End Function
    ''' <summary>
    ''' Runs the all-segment M2M report for a login and one client. Both LoginID and ClientCode are
    ''' trimmed, so a Nothing ClientCode ends in the failure response as well.
    ''' </summary>
    Public Function GetAllsegmentM2M(stClientWisePosition As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim funcReturn As ClassLibrary.mdlStructure.FuncResponse = Nothing
            funcReturn.bStatus = False
            Dim dsData As DataTable
            Dim ado As New ClassLibrary.clsADO
            ado.BuildNewSQLCommand(mdlCommon.g_SP_PROC_AllsegmentM2MReport)
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClientWisePosition.LoginID.Trim, ParameterDirection.Input)
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stClientWisePosition.ClientCode.Trim, ParameterDirection.Input)
            dsData = ado.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(dsData) Then
                If dsData.Rows.Count >= 1 Then
                    funcReturn.bStatus = True
                    funcReturn.Msg = ""
                    funcReturn.oRetObject = dsData
                Else
                    ' This empty-result message is worded differently from the others ("No Data
                    ' Found All segment"), so callers comparing message text need this exact
                    ' string.
                    funcReturn.Msg = "No Data Found All segment M2M Report"
                End If
            Else
                funcReturn.Msg = "Unable to get Data for All Segment M2M Report"
            End If

            Return funcReturn
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process All Segment M2M Report"}
        End Try
    End Function
    ''' <summary>
    ''' Returns the FO summary for a login and client code, with the same two trimmed parameters and
    ''' outcome handling as the M2M report.
    ''' </summary>
    Public Function GetFOSummary(stClientWisePosition As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim funcReturn As ClassLibrary.mdlStructure.FuncResponse = Nothing
            funcReturn.bStatus = False
            Dim dsData As DataTable
            Dim ado As New ClassLibrary.clsADO
            ado.BuildNewSQLCommand(mdlCommon.g_SP_PROC_FOSummary)
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClientWisePosition.LoginID.Trim, ParameterDirection.Input)
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stClientWisePosition.ClientCode.Trim, ParameterDirection.Input)
            dsData = ado.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(dsData) Then
                If dsData.Rows.Count >= 1 Then
                    funcReturn.bStatus = True
                    funcReturn.Msg = ""
                    funcReturn.oRetObject = dsData
                Else
                    funcReturn.Msg = "No Data Found for FO Summary"
                End If
            Else
                funcReturn.Msg = "Unable to get Data for FO Summary"
            End If

            Return funcReturn
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process FO Summary"}
        End Try
    End Function

    ''' <summary>
    ''' Client-wise uncovered report, keyed by login only; any client or filter fields in the
    ''' request are ignored.
    ''' </summary>
    Public Function GetClientWiseUncoveredReport(stClientWisePosition As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim funcReturn As ClassLibrary.mdlStructure.FuncResponse = Nothing
            funcReturn.bStatus = False
            Dim dsData As DataTable
            Dim ado As New ClassLibrary.clsADO
            ado.BuildNewSQLCommand(mdlCommon.g_SP_PROC_ClientWiseUncoveredReport)
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClientWisePosition.LoginID.Trim, ParameterDirection.Input)
            dsData = ado.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(dsData) Then
                If dsData.Rows.Count >= 1 Then
                    funcReturn.bStatus = True
                    funcReturn.Msg = ""
                    funcReturn.oRetObject = dsData
                Else
                    funcReturn.Msg = "No Data Found for Client Wise Uncovered Report"
                End If
            Else
                funcReturn.Msg = "Unable to get Data for Client Wise Uncovered Report"
            End If

            Return funcReturn
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Client Wise Uncovered Report"}
        End Try
    End Function
    ''' <summary>
    ''' Branch- or zone-wise uncovered report. The request's Filter value selects between branch and
    ''' zone grouping inside the procedure and is sent untrimmed as an Int.
    ''' </summary>
    Public Function GetBranchOrZoneWiseUncoveredReport(stClientWisePosition As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim funcReturn As ClassLibrary.mdlStructure.FuncResponse = Nothing
            funcReturn.bStatus = False
            Dim dsData As DataTable
            Dim ado As New ClassLibrary.clsADO
            ado.BuildNewSQLCommand(mdlCommon.g_SP_PROC_BranchZoneWiseUncoveredReport)
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClientWisePosition.LoginID.Trim, ParameterDirection.Input)
            ' Filter goes to a SqlDbType.Int parameter, so it must hold a value the provider can
            ' convert to an integer, or the fetch fails into the Catch.
            ado.AddParameterToSQLCommand(SqlDbType.Int, "@BranchOrZone", stClientWisePosition.Filter, ParameterDirection.Input)
            dsData = ado.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(dsData) Then
                If dsData.Rows.Count >= 1 Then
                    funcReturn.bStatus = True
                    funcReturn.Msg = ""
                    funcReturn.oRetObject = dsData
                Else
                    funcReturn.Msg = "No Data Found for Branch Or Zone  Wise Uncovered Report"
                End If
            Else
                funcReturn.Msg = "Unable to get Data for Branch Or Zone Wise Uncovered Report"
            End If

            Return funcReturn
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Branch  Or Zone Wise Uncovered Report"}
        End Try
    End Function
    ''' <summary>
    ''' Branch-wise scrip concentration report with three numeric thresholds besides the login.
    ''' </summary>
    Public Function GetBranchWiseScripConcentrationReport(stClientWisePosition As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim funcReturn As ClassLibrary.mdlStructure.FuncResponse = Nothing
            funcReturn.bStatus = False
            Dim dsData As DataTable
            Dim ado As New ClassLibrary.clsADO
            ado.BuildNewSQLCommand(mdlCommon.g_SP_PROC_BranchWiseScripConcentrationReport)
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClientWisePosition.LoginID.Trim, ParameterDirection.Input)
            ' The request fields are reused under different meanings here: Filter feeds @VarMgn,
            ' DP feeds @VarMgnVal and Filter1 feeds @BuyValue, all as Int parameters.
            ado.AddParameterToSQLCommand(SqlDbType.Int, "@VarMgn", stClientWisePosition.Filter, ParameterDirection.Input)
            ado.AddParameterToSQLCommand(SqlDbType.Int, "@VarMgnVal", stClientWisePosition.DP, ParameterDirection.Input)
            ado.AddParameterToSQLCommand(SqlDbType.Int, "@BuyValue", stClientWisePosition.Filter1, ParameterDirection.Input)
            dsData = ado.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(dsData) Then
                If dsData.Rows.Count >= 1 Then
                    funcReturn.bStatus = True
                    funcReturn.Msg = ""
                    funcReturn.oRetObject = dsData
                Else
                    funcReturn.Msg = "No Data Found for Branch Wise Scrip Concentration Report"
                End If
            Else
                funcReturn.Msg = "Unable to get Data for Branch Wise Scrip Concentration Report"
            End If

            Return funcReturn
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Branch Wise Scrip Concentration Report"}
        End Try
    End Function

    Public Function GetClientWiseScripWiseVarMgn(stClientWisePosition As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim funcReturn As ClassLibrary.mdlStructure.FuncResponse = Nothing
            funcReturn.bStatus = False
            Dim dsData As DataTable
            Dim ado As New ClassLibrary.clsADO
            ado.BuildNewSQLCommand(mdlCommon.g_SP_PROC_ClientWiseScripWiseVaRMgn)
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClientWisePosition.LoginID.Trim, ParameterDirection.Input)
            ado.AddParameterToSQLCommand(SqlDbType.Int, "@VarMgn", stClientWisePosition.Filter, ParameterDirection.Input)
            dsData = ado.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(dsData) Then
                If dsData.Rows.Count >= 1 Then
                    funcReturn.bStatus = True
                    funcReturn.Msg = ""
                    funcReturn.oRetObject = dsData
                Else
                    funcReturn.Msg = "No Data Found for Client Wise Scrip Wise VaR Mgn Report"
                End If
            Else
                funcReturn.Msg = "Unable to get Data for Client Wise Scrip Wise VaR Mgn Report"
            End If

            Return funcReturn
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Client Wise Scrip Wise VaR Mgn Report"}
        End Try
    End Function
    ''' <summary>
    ''' Client exposure report for the login. The procedure constant is
    ''' g_SP_Proc_ClientExposureReport; VB name lookup ignores case, so the mixed casing does not
    ''' matter.
    ''' </summary>
    Public Function GetClientExposureReport(stClientWisePosition As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim funcReturn As ClassLibrary.mdlStructure.FuncResponse = Nothing
            funcReturn.bStatus = False
            Dim dsData As DataTable
            Dim ado As New ClassLibrary.clsADO
            ado.BuildNewSQLCommand(mdlCommon.g_SP_Proc_ClientExposureReport)
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClientWisePosition.LoginID.Trim, ParameterDirection.Input)
            dsData = ado.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(dsData) Then
                If dsData.Rows.Count >= 1 Then
                    funcReturn.bStatus = True
                    funcReturn.Msg = ""
                    funcReturn.oRetObject = dsData
                Else
                    funcReturn.Msg = "No Data Found for Client Exposure Report"
                End If
            Else
                funcReturn.Msg = "Unable to get Data for Client Exposure Report"
            End If

            Return funcReturn
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Client Exposure Report"}
        End Try
    End Function
    ''' <summary>
    ''' Exchange-wise control statement. The exchange code comes from the request's Segment field,
    ''' which is trimmed here; a Nothing Segment therefore leads to the failure response.
    ''' </summary>
    Public Function GetControlStatement(stClientWisePosition As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim funcReturn As ClassLibrary.mdlStructure.FuncResponse = Nothing
            funcReturn.bStatus = False
            Dim dsData As DataTable
            Dim ado As New ClassLibrary.clsADO
            ado.BuildNewSQLCommand(mdlCommon.g_SP_PROC_GetControlStatementExchWise)
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClientWisePosition.LoginID.Trim, ParameterDirection.Input)
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@Exch", stClientWisePosition.Segment.Trim, ParameterDirection.Input)
            dsData = ado.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(dsData) Then
                If dsData.Rows.Count >= 1 Then
                    funcReturn.bStatus = True
                    funcReturn.Msg = ""
                    funcReturn.oRetObject = dsData
                Else
                    funcReturn.Msg = "No Data Found for Control Statement"
                End If
            Else
                funcReturn.Msg = "Unable to get Data for Control Statement"
            End If

            Return funcReturn
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process for Control Statement"}
        End Try
    End Function

    ''' <summary>
    ''' Returns the rows of Proc_GetEntityMaster under the branch-id name. The procedure name is a
    ''' literal rather than an mdlCommon constant, and no parameters are sent, so the result does
    ''' not depend on the caller's login.
    ''' </summary>
    Public Function GetBranchIds() As ClassLibrary.mdlStructure.FuncResponse
        Dim funcReturn As ClassLibrary.mdlStructure.FuncResponse = Nothing
        ' The message is set before the Try so that both the no-data path and the exception path
        ' return it with bStatus left at its default False.
        funcReturn.Msg = "Unable to Process GetBranchIds "
        Try
            Dim dsBranchId As DataTable
            Dim ado As New ClassLibrary.clsADO
            ado.BuildNewSQLCommand("Proc_GetEntityMaster")
            dsBranchId = ado.GetDataTableFromSP(Me.ConnectionString)
            ' AndAlso short-circuits, so Rows is never read on a Nothing table; one message then
            ' covers both no table and an empty table.
            If Not IsNothing(dsBranchId) AndAlso dsBranchId.Rows.Count >= 1 Then
                funcReturn.bStatus = True
                funcReturn.oRetObject = dsBranchId
                funcReturn.Msg = ""
            End If
        Catch ex As Exception
            ' Unlike the report methods, the exception is only logged and execution falls through
            ' to return the preset failure response.
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
        Return funcReturn
    End Function

    ''' <summary>
    ''' Returns entity-wise branch data for a user, segment and lineage, at summary or detail level
    ''' depending on Depth.
    ''' </summary>
    Public Function GetEntityWiseBranchSummary(st As xHawkEyeStructures.mdlStructures.ClientPosnRequest, Depth As Int16) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim ado As New ClassLibrary.clsADO

            Dim dsData As DataTable
            Dim FunReturn As New ClassLibrary.mdlStructure.FuncResponse
            Dim FolderPath As String = ""
            ' Only a Depth of exactly 1 picks the summary procedure; any other value, such as 0, 2
            ' or -1, runs PROC_EntityWiseBranchSummaryDetail.
            If Depth = 1 Then
                ado.BuildNewSQLCommand("PROC_EntityWiseBranchSummary")
            Else
                ado.BuildNewSQLCommand("PROC_EntityWiseBranchSummaryDetail")
            End If
            ' LoginID, Segment and Lineage are all trimmed, so a Nothing in any of them throws and
            ' returns the "Failed to Process Entity Data" response.
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@usERiD", st.LoginID.Trim, ParameterDirection.Input)
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", st.Segment.Trim, ParameterDirection.Input)
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@Lineage", st.Lineage.Trim, ParameterDirection.Input)
            dsData = ado.GetDataTableFromSP(Me.ConnectionString)

            ' FunReturn was created with New, and bStatus is still set False here so the no-table
            ' branch, which does not set it, reports failure.
            FunReturn.bStatus = False
            If Not IsNothing(dsData) Then
                If dsData.Rows.Count >= 1 Then
                    FunReturn.bStatus = True
                    FunReturn.Msg = ""
                    FunReturn.oRetObject = dsData
                Else
                    FunReturn.bStatus = False
                    FunReturn.Msg = " Entity Data Not found "
                End If
            Else
                FunReturn.Msg = " Unable to get Entity Data."

            End If

            Return FunReturn

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process Entity Data."}
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the shared login-to-entity map from clsDAL.getLoginEntityIds, keying on column 0
    ''' and storing column 1, both as strings. It returns nothing; callers see the result only
    ''' through mdlCommon.g_htClientMappedEntityDetails.
    ''' </summary>
    Public Sub StoreLoginEntityIds()
        Try
            Dim dsEntity As DataTable
            Dim oDAL As New clsDAL(Me.ConnectionString)
            ' The fetch runs before the map is cleared, so if it throws, the Catch is reached with
            ' the previous contents still in place.
            dsEntity = oDAL.getLoginEntityIds()
            ' Once cleared, a Nothing or empty result leaves the map empty rather than keeping
            ' stale entries.
            mdlCommon.g_htClientMappedEntityDetails.Clear()

            If Not IsNothing(dsEntity) AndAlso dsEntity.Rows.Count > 0 Then
                For i As Integer = 0 To dsEntity.Rows.Count - 1
                    ' Duplicate keys are skipped, so the first row for a login wins. For example,
                    ' rows (A,1), (A,2) leave A mapped to "1" and no duplicate-key exception is
                    ' raised.
                    If Not mdlCommon.g_htClientMappedEntityDetails.Contains(dsEntity.Rows(i).Item(0).ToString) Then
                        mdlCommon.g_htClientMappedEntityDetails.Add(dsEntity.Rows(i).Item(0).ToString, dsEntity.Rows(i).Item(1).ToString)
                    End If
                Next
            End If

        Catch ex As Exception
            ' An exception during the loop is logged and swallowed, leaving the map holding only
            ' the entries added before the failure.
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Reads Proc_GetEntityMaster without parameters, the same procedure GetBranchIds calls, and
    ''' wraps the table in a FuncResponse.
    ''' </summary>
    Public Function GetEntityIds() As ClassLibrary.mdlStructure.FuncResponse
        Dim funcReturn As ClassLibrary.mdlStructure.FuncResponse = Nothing
        ' Preset message covers the case where the procedure returns no table or zero rows;
        ' bStatus stays at its default False.
        funcReturn.Msg = "Unable to Process GetEntityIds "
        Try
            Dim dsEntityId As DataTable
            Dim ado As New ClassLibrary.clsADO
            ado.BuildNewSQLCommand("Proc_GetEntityMaster")
            dsEntityId = ado.GetDataTableFromSP(Me.ConnectionString)
            ' Rows.Count > 0 is the same test as the >= 1 used elsewhere; AndAlso keeps Rows from
            ' being read on Nothing.
            If Not IsNothing(dsEntityId) AndAlso dsEntityId.Rows.Count > 0 Then
                funcReturn.bStatus = True
                funcReturn.oRetObject = dsEntityId
                funcReturn.Msg = ""
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            ' On an exception the preset message is replaced so callers can tell a database error
            ' from an empty result, while bStatus remains False.
            funcReturn.Msg = "DB Error while processing GetEntityIds "
        End Try
        Return funcReturn
    End Function
    ''' <summary>
    ''' Returns net commodity margin rows for a login from PROC_NETMARGINCOMM, with the same empty,
    ''' missing and failed outcomes as the report methods.
    ''' </summary>
    Public Function getMargin_CommRequest(st As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim ado As New ClassLibrary.clsADO

            Dim dsData As DataTable
            Dim FunReturn As ClassLibrary.mdlStructure.FuncResponse = Nothing
            Dim FolderPath As String = ""
            ' Only the trimmed LoginID is sent (as @Loginid); other request fields do not affect
            ' the result.
            ado.BuildNewSQLCommand("PROC_NETMARGINCOMM")
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", st.LoginID.Trim, ParameterDirection.Input)
            dsData = ado.GetDataTableFromSP(Me.ConnectionString)
            ' FunReturn started as Nothing, so this explicit False keeps the no-table branch,
            ' which only sets Msg, from reporting success.
            FunReturn.bStatus = False
            If Not IsNothing(dsData) Then
                If dsData.Rows.Count >= 1 Then
                    FunReturn.bStatus = True
                    FunReturn.Msg = ""
                    FunReturn.oRetObject = dsData
                Else
                    ' Repeats the False already set above; the zero-row case still returns the
                    ' message without a table in oRetObject.
                    FunReturn.bStatus = False
                    FunReturn.Msg = " Commodity margin data Not found "
                End If
            Else
                FunReturn.Msg = " Unable to get Commodity margin data."

            End If

            Return FunReturn

        Catch ex As Exception
            ' The exception is logged and a new failure response is returned, so nothing partly
            ' filled from FunReturn escapes.
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process Commodity margin data."}
        End Try
    End Function
End Class
