' Runs a series of commodity summary, margin, position, M2M, TM, delivery and trade stored
' procedures and wraps each result in a FuncResponse. Every method takes the same path: it creates
' its own clsADO, builds a command from a procedure name, binds request fields as input
' parameters, fetches a DataTable with Me.ConnectionString, and then grades the table. bStatus
' becomes True only when the table exists and has at least one row. A missing table, an empty
' table and an exception each give bStatus False, each with its own message. The methods share
' only the connection string; each call builds a command object of its own.
Imports ClassLibrary
Imports ClassLibrary.clsEncrypt
Imports xHawkEyeStructures
Imports ClassLibrary.mdlStructure
Partial Public Class clsBusLogic
    Inherits clsLimit

    ''' <summary>
    ''' Returns the summary rows for one login, narrowed by the request's Filter. On success
    ''' oRetObject is the DataTable itself, not wrapped, so callers cast it straight to DataTable.
    ''' </summary>
    Public Function GetElmeVexCommoditySummary(ByVal stSummReq As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As FuncResponse
        ' The whole body sits inside Try, so an exception from the ADO calls or from Trim becomes
        ' a failed response instead of propagating to the caller.
        Try

            ' bStatus starts False, so every path that does not reach the row check, including the
            ' empty-table branch, reports failure without setting it again.
            Dim stFunRes As New FuncResponse
            stFunRes.bStatus = False
            Dim dtSumm As DataTable

            ' A new clsADO per call keeps the command and its parameters private to this request;
            ' nothing from an earlier call is reused.
            Dim objBOD As New ClassLibrary.clsADO
            ' The procedure name comes from mdlCommon, so pointing this method at another
            ' procedure means changing that constant, not this code.
            objBOD.BuildNewSQLCommand(mdlCommon.g_SP_PROC_ElmeVex_CommoditySummary)
            ' LoginID is trimmed before binding, so "ABC " and "ABC" reach the procedure the same
            ' way. If LoginID is Nothing, Trim throws a NullReferenceException, and the Catch
            ' turns it into the generic failure response.
            objBOD.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stSummReq.LoginID.Trim, ParameterDirection.Input)
            ' Filter is sent as given, without Trim, so trailing spaces reach the procedure and a
            ' Nothing Filter does not throw here.
            objBOD.AddParameterToSQLCommand(SqlDbType.VarChar, "@Filter", stSummReq.Filter, ParameterDirection.Input)
            dtSumm = objBOD.GetDataTableFromSP(Me.ConnectionString)

            ' The two failure texts let a caller tell a missing table ("Unable to get") from a
            ' table with zero rows ("No Data Found"). In both cases oRetObject is left unset.
            If Not IsNothing(dtSumm) Then
                ' One row is enough for success. For example, a table with 1 row gives bStatus
                ' True, and a table with 0 rows leaves it False.
                If dtSumm.Rows.Count >= 1 Then
                    stFunRes.bStatus = True
                    stFunRes.Msg = ""
                    ' oRetObject is filled only in this branch, so callers must check bStatus
                    ' before casting it.
                    stFunRes.oRetObject = dtSumm
                Else
                    stFunRes.Msg = "No Data Found for Combined Commodity Summary"
                End If
            Else
                stFunRes.Msg = "Unable to get Data for Combined Commodity Summary"
            End If
            Return stFunRes
        Catch ex As Exception
            ' The exception is logged first, and then a fresh FuncResponse is returned, so
            ' anything already set on stFunRes is discarded.
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process for Combined Commodity Summary"}
        End Try
    End Function
    ''' <summary>
    ''' Follows the same flow as the combined summary, but only LoginID is bound, so the rows depend
    ''' on the login alone. The DataTable goes directly into oRetObject.
    ''' </summary>
    Public Function GetAllCommoditySummary(ByVal stSummReq As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As FuncResponse
        Try

            Dim stFunRes As New FuncResponse
            stFunRes.bStatus = False
            Dim dtSumm As DataTable

            Dim objBOD As New ClassLibrary.clsADO
            objBOD.BuildNewSQLCommand(mdlCommon.g_SP_PROC_AllCommoditySummary)
            objBOD.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stSummReq.LoginID.Trim, ParameterDirection.Input)
            dtSumm = objBOD.GetDataTableFromSP(Me.ConnectionString)

            If Not IsNothing(dtSumm) Then
                If dtSumm.Rows.Count >= 1 Then
                    stFunRes.bStatus = True
                    stFunRes.Msg = ""
                    stFunRes.oRetObject = dtSumm
                Else
                    stFunRes.Msg = "No Data Found for All Commodity Summary"
                End If
            Else
                stFunRes.Msg = "Unable to get Data for All Commodity Summary"
            End If
            Return stFunRes
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process for All Commodity Summary"}
        End Try
    End Function
    ''' <summary>
    ''' Same shape as GetElmeVexCommoditySummary, but it calls the II procedure and sends no
    ''' Filter, so the caller's filter is not applied here.
    ''' </summary>
    Public Function GetElmeVexCommoditySummaryII(ByVal stSummReq As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As FuncResponse
        Try

            Dim stFunRes As New FuncResponse
            stFunRes.bStatus = False
            Dim dtSumm As DataTable

            Dim objBOD As New ClassLibrary.clsADO
            objBOD.BuildNewSQLCommand(mdlCommon.g_SP_PROC_ElmeVex_CommoditySummaryII)
            objBOD.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stSummReq.LoginID.Trim, ParameterDirection.Input)
            dtSumm = objBOD.GetDataTableFromSP(Me.ConnectionString)

            If Not IsNothing(dtSumm) Then
                If dtSumm.Rows.Count >= 1 Then
                    stFunRes.bStatus = True
                    stFunRes.Msg = ""
                    stFunRes.oRetObject = dtSumm
                Else
                    ' The messages end in "II", so a caller or a log reader can tell this path
                    ' apart from GetElmeVexCommoditySummary, whose texts are otherwise the same.
                    stFunRes.Msg = "No Data Found for Combined Commodity Summary II"
                End If
            Else
                stFunRes.Msg = "Unable to get Data for Combined Commodity Summary II"
            End If
            Return stFunRes
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process for Combined Commodity Summary II"}
        End Try
    End Function
    ''' <summary>
    ''' Binds only LoginID. GetSRECommodityMarginSummaryIIDetailsData calls a separate procedure
    ''' that also takes a ClientCode. The DataTable is returned unwrapped.
    ''' </summary>
    Public Function GetSRECommodityMarginSummaryIIData(ByVal stSummReq As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As FuncResponse
        Try

            Dim stFunRes As New FuncResponse
            stFunRes.bStatus = False
            Dim dtSumm As DataTable
            Dim objBOD As New ClassLibrary.clsADO
            objBOD.BuildNewSQLCommand(mdlCommon.g_SP_PROC_SRE_CommodityMarginSummaryII)
            objBOD.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stSummReq.LoginID.Trim, ParameterDirection.Input)
            dtSumm = objBOD.GetDataTableFromSP(Me.ConnectionString)

            If Not IsNothing(dtSumm) Then
                If dtSumm.Rows.Count >= 1 Then
                    stFunRes.bStatus = True
                    stFunRes.Msg = ""
                    stFunRes.oRetObject = dtSumm
                Else
                    stFunRes.Msg = "No Data Found for Commodity Margin Summary II "
                End If
            Else
                stFunRes.Msg = "Unable to get Data for Commodity Margin Summary II "
            End If
            Return stFunRes
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process for Commodity Margin Summary II"}
        End Try
    End Function

    ''' <summary>
    ''' Narrows the result to one client by binding both ClientCode and LoginID, each trimmed. The
    ''' DataTable is returned unwrapped, unlike the client position methods further down.
    ''' </summary>
    Public Function GetSRECommodityMarginSummaryIIDetailsData(ByVal stReq As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As FuncResponse
        Try
            Dim stFunRes As New FuncResponse
            Dim objBOD As New ClassLibrary.clsADO
            objBOD.BuildNewSQLCommand(mdlCommon.g_SP_PROC_SRE_CommodityMarginSummaryIIDetails)
            ' The trims run as the parameters are added, so a Nothing ClientCode throws before
            ' LoginID is read, and the Catch returns the generic failure text.
            objBOD.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stReq.ClientCode.Trim, ParameterDirection.Input)
            objBOD.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)
            Dim dtSumm As DataTable = objBOD.GetDataTableFromSP(Me.ConnectionString)

            ' bStatus is set here, after the fetch, rather than first. No return happens in
            ' between, so every non-success path still ends with False.
            stFunRes.bStatus = False
            If Not IsNothing(dtSumm) Then
                If dtSumm.Rows.Count >= 1 Then
                    stFunRes.bStatus = True
                    stFunRes.Msg = ""
                    stFunRes.oRetObject = dtSumm
                Else
                    stFunRes.Msg = " Commbined Client Position Details Not found "
                End If
            Else
                stFunRes.Msg = " Unable to get Commbined Client Position Details."
            End If
            Return stFunRes
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Commbined Client Position details."}
        End Try
    End Function

    ''' <summary>
    ''' Login-only summary with the same grading. The DataTable goes directly into oRetObject.
    ''' </summary>
    Public Function GetKNAMCXSummary(ByVal stSummReq As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As FuncResponse
        Try

            Dim stFunRes As New FuncResponse
            stFunRes.bStatus = False
            Dim dtSumm As DataTable

            Dim objBOD As New ClassLibrary.clsADO
            objBOD.BuildNewSQLCommand(mdlCommon.g_SP_Proc_KNAMCXSummary)
            objBOD.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stSummReq.LoginID.Trim, ParameterDirection.Input)
            dtSumm = objBOD.GetDataTableFromSP(Me.ConnectionString)

            If Not IsNothing(dtSumm) Then
                If dtSumm.Rows.Count >= 1 Then
                    stFunRes.bStatus = True
                    stFunRes.Msg = ""
                    stFunRes.oRetObject = dtSumm
                Else
                    stFunRes.Msg = "No Data Found for MCX Summary"
                End If
            Else
                stFunRes.Msg = "Unable to get Data for MCX Summary"
            End If
            Return stFunRes
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process for MCX Summary"}
        End Try
    End Function

    ''' <summary>
    ''' Login-only margin report. The grading is the same, and the result is the DataTable itself.
    ''' </summary>
    Public Function GetMINEZOCommodityMarginReportData(ByVal stSummReq As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As FuncResponse
        Try

            Dim stFunRes As New FuncResponse
            stFunRes.bStatus = False
            Dim dtSumm As DataTable
            Dim objBOD As New ClassLibrary.clsADO
            objBOD.BuildNewSQLCommand(mdlCommon.g_SP_PROC_MINEZO_CommodityMarginReport)
            objBOD.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stSummReq.LoginID.Trim, ParameterDirection.Input)
            dtSumm = objBOD.GetDataTableFromSP(Me.ConnectionString)

            If Not IsNothing(dtSumm) Then
                If dtSumm.Rows.Count >= 1 Then
                    stFunRes.bStatus = True
                    stFunRes.Msg = ""
                    stFunRes.oRetObject = dtSumm
                Else
                    stFunRes.Msg = "No Data Found for Commodity Margin Report"
                End If
            Else
                stFunRes.Msg = "Unable to get Data for Commodity Margin Report"
            End If
            Return stFunRes
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process for Commodity Margin Report"}
        End Try
    End Function
    ''' <summary>
    ''' Login-only margin summary with its own procedure constant. The result is graded the same way
    ''' and returned unwrapped.
    ''' </summary>
    Public Function GetCONCommodityMarginSummaryData(ByVal stSummReq As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As FuncResponse
        Try

            Dim stFunRes As New FuncResponse
            stFunRes.bStatus = False
            Dim dtSumm As DataTable
            Dim objBOD As New ClassLibrary.clsADO
            objBOD.BuildNewSQLCommand(mdlCommon.g_SP_PROC_CON_CommodityMarginSummary)
            objBOD.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stSummReq.LoginID.Trim, ParameterDirection.Input)
            dtSumm = objBOD.GetDataTableFromSP(Me.ConnectionString)

            If Not IsNothing(dtSumm) Then
                If dtSumm.Rows.Count >= 1 Then
                    stFunRes.bStatus = True
                    stFunRes.Msg = ""
                    stFunRes.oRetObject = dtSumm
                Else
                    stFunRes.Msg = "No Data Found for Commodity Margin Summary"
                End If
            Else
                stFunRes.Msg = "Unable to get Data for Commodity Margin Summary"
            End If
            Return stFunRes
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process for Commodity Margin Summary"}
        End Try
    End Function

    ''' <summary>
    ''' Unlike the summary methods, success wraps the table in stClientDetails through dtClientData
    ''' and stores that structure in oRetObject. Callers must cast to stClientDetails, not
    ''' DataTable.
    ''' </summary>
    Public Function GetCombineClientPositionData(ByVal stReq As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As FuncResponse
        Dim Err As String = ""
        Try
            Dim stFunRes As New FuncResponse
            Dim objBOD As New ClassLibrary.clsADO
            ' stClnDet is created up front but attached to the response only on success. On
            ' failure oRetObject stays unset, even though the structure exists.
            Dim stClnDet As New stClientDetails
            Dim strQry As String = ""
            ' The procedure name passes through strQry before BuildNewSQLCommand; the value used
            ' is exactly the mdlCommon constant.
            strQry = mdlCommon.g_SP_Proc_MCXNCDEXClientPosnBod
            objBOD.BuildNewSQLCommand(strQry)
            objBOD.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stReq.ClientCode.Trim, ParameterDirection.Input)
            objBOD.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)
            ' The fetch runs before bStatus is set. If it throws, the Catch builds the response
            ' and stFunRes is never returned.
            Dim dt As DataTable = objBOD.GetDataTableFromSP(Me.ConnectionString)
            stFunRes.bStatus = False
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    stFunRes.bStatus = True
                    stFunRes.Msg = ""
                    stClnDet.dtClientData = dt
                    stFunRes.oRetObject = stClnDet
                Else
                    stFunRes.Msg = " Commbined Client Position Data With BOD Not found "
                End If
            Else
                stFunRes.Msg = " Unable to get Commbined Client Position Details."
            End If
            Return stFunRes
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Commbined Client Position details."}
        End Try
    End Function

    ''' <summary>
    ''' Same wrapping and messages as GetCombineClientPositionData; only the procedure constant
    ''' differs. Msg therefore cannot show which of the two methods ran.
    ''' </summary>
    Public Function GetNseBseCommSummaryDetails(ByVal stReq As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As FuncResponse
        Dim Err As String = ""
        Try
            Dim stFunRes As New FuncResponse
            Dim objBOD As New ClassLibrary.clsADO
            Dim stClnDet As New stClientDetails
            Dim strQry As String = ""
            strQry = mdlCommon.g_SP_Proc_NseBseClientPosnBod
            objBOD.BuildNewSQLCommand(strQry)
            objBOD.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stReq.ClientCode.Trim, ParameterDirection.Input)
            objBOD.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)
            Dim dt As DataTable = objBOD.GetDataTableFromSP(Me.ConnectionString)
            stFunRes.bStatus = False
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    stFunRes.bStatus = True
                    stFunRes.Msg = ""
                    stClnDet.dtClientData = dt
                    stFunRes.oRetObject = stClnDet
                Else
                    stFunRes.Msg = " Commbined Client Position Data With BOD Not found "
                End If
            Else
                stFunRes.Msg = " Unable to get Commbined Client Position Details."
            End If
            Return stFunRes
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Commbined Client Position details."}
        End Try
    End Function

    ''' <summary>
    ''' Same parameters and messages as GetElmeVexCommoditySummary; only the procedure differs, so
    ''' both summaries read identically to the user.
    ''' </summary>
    Public Function GetNseBseCommSummary(ByVal stSummReq As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As FuncResponse
        Try

            Dim stFunRes As New FuncResponse
            stFunRes.bStatus = False
            Dim dtSumm As DataTable

            Dim objBOD As New ClassLibrary.clsADO
            objBOD.BuildNewSQLCommand(mdlCommon.g_SP_Proc_NseBseCommSummary)
            objBOD.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stSummReq.LoginID.Trim, ParameterDirection.Input)
            objBOD.AddParameterToSQLCommand(SqlDbType.VarChar, "@Filter", stSummReq.Filter, ParameterDirection.Input)
            dtSumm = objBOD.GetDataTableFromSP(Me.ConnectionString)

            If Not IsNothing(dtSumm) Then
                If dtSumm.Rows.Count >= 1 Then
                    stFunRes.bStatus = True
                    stFunRes.Msg = ""
                    stFunRes.oRetObject = dtSumm
                Else
                    stFunRes.Msg = "No Data Found for Combined Commodity Summary"
                End If
            Else
                stFunRes.Msg = "Unable to get Data for Combined Commodity Summary"
            End If
            Return stFunRes
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process for Combined Commodity Summary"}
        End Try
    End Function

    ''' <summary>
    ''' A third client position variant. It uses the same ClientCode and LoginID binding, the same
    ''' stClientDetails wrapping and the same messages, with its own procedure constant.
    ''' </summary>
    Public Function GetCommCrossClientPositionData(ByVal stReq As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As FuncResponse
        Dim Err As String = ""
        Try
            Dim stFunRes As New FuncResponse
            Dim objBOD As New ClassLibrary.clsADO
            Dim stClnDet As New stClientDetails
            Dim strQry As String = ""
            strQry = mdlCommon.g_SP_Proc_MCXNCDEXCrossClientPosnBod
            objBOD.BuildNewSQLCommand(strQry)
            objBOD.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stReq.ClientCode.Trim, ParameterDirection.Input)
            objBOD.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)
            Dim dt As DataTable = objBOD.GetDataTableFromSP(Me.ConnectionString)
            stFunRes.bStatus = False
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    stFunRes.bStatus = True
                    stFunRes.Msg = ""
                    stClnDet.dtClientData = dt
                    stFunRes.oRetObject = stClnDet
                Else
                    stFunRes.Msg = " Commbined Client Position Data With BOD Not found "
                End If
            Else
                stFunRes.Msg = " Unable to get Commbined Client Position Details."
            End If
            Return stFunRes
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Commbined Client Position details."}
        End Try
    End Function
    Public Function GetGlobeCommodityM2MReportData(ByVal ReqStru As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As FuncResponse
        Try
            Dim stFunRes As New FuncResponse
            Dim objBOD As New ClassLibrary.clsADO
            objBOD.BuildNewSQLCommand(mdlCommon.g_SP_PROC_Globe_CommodityM2MReport)
            objBOD.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, ParameterDirection.Input)
            ' DataWithZero is forwarded unchanged under the name @FilterType; this method neither
            ' inspects nor validates it.
            objBOD.AddParameterToSQLCommand(SqlDbType.VarChar, "@FilterType", ReqStru.DataWithZero, ParameterDirection.Input)
            Dim dt As DataTable = objBOD.GetDataTableFromSP(Me.ConnectionString)
            stFunRes.bStatus = False
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    stFunRes.bStatus = True
                    stFunRes.Msg = ""
                    stFunRes.oRetObject = dt
                Else
                    ' bStatus is already False from the assignment after the fetch, so this line
                    ' leaves the outcome unchanged.
                    stFunRes.bStatus = False
                    stFunRes.Msg = " No Commodity M2M Report Data Not found "
                End If
            Else
                stFunRes.Msg = " Unable to get Commodity M2M Report details."
            End If
            Return stFunRes
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Commodity M2M Report details."}
        End Try
    End Function
    Public Function GetCommodityTMReportData(ByVal ReqStru As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As FuncResponse
        Try
            Dim stFunRes As New FuncResponse
            Dim objBOD As New ClassLibrary.clsADO
            objBOD.BuildNewSQLCommand(mdlCommon.g_SP_PROC_Globe_CommodityTMReport)
            objBOD.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, ParameterDirection.Input)
            objBOD.AddParameterToSQLCommand(SqlDbType.VarChar, "@FilterType", ReqStru.DataWithZero, ParameterDirection.Input)
            Dim dt As DataTable = objBOD.GetDataTableFromSP(Me.ConnectionString)
            stFunRes.bStatus = False
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    stFunRes.bStatus = True
                    stFunRes.Msg = ""
                    stFunRes.oRetObject = dt
                Else
                    stFunRes.bStatus = False
                    stFunRes.Msg = " No Commodity TM Report Data Not found "
                End If
            Else
                stFunRes.Msg = " Unable to get Commodity TM Report details."
            End If
            Return stFunRes
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Commodity TM Report details."}
        End Try
    End Function
    ''' <summary>
    ''' Same parameters and grading as GetCommodityTMReportData, but it runs a different procedure.
    ''' The success result is the DataTable itself.
    ''' </summary>
    Public Function GetCommodityTMReportDataNew(ByVal ReqStru As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As FuncResponse
        Try
            Dim stFunRes As New FuncResponse
            Dim objBOD As New ClassLibrary.clsADO
            ' The procedure name here is a string literal rather than an mdlCommon constant, so
            ' renaming the procedure means editing this line. The other methods pick up a changed
            ' constant automatically.
            objBOD.BuildNewSQLCommand("PROC_Globe_CommodityTMReport1")
            objBOD.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, ParameterDirection.Input)
            objBOD.AddParameterToSQLCommand(SqlDbType.VarChar, "@FilterType", ReqStru.DataWithZero, ParameterDirection.Input)
            Dim dt As DataTable = objBOD.GetDataTableFromSP(Me.ConnectionString)
            stFunRes.bStatus = False
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    stFunRes.bStatus = True
                    stFunRes.Msg = ""
                    stFunRes.oRetObject = dt
                Else
                    stFunRes.bStatus = False
                    stFunRes.Msg = " No Commodity TM Report New Data Not found "
                End If
            Else
                stFunRes.Msg = " Unable to get Commodity TM Report New details."
            End If
            Return stFunRes
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            ' This catch message matches GetCommodityTMReportData's, so an exception in either
            ' method returns identical text; only the non-exception messages mention "New".
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Commodity TM Report details."}
        End Try
    End Function
    ''' <summary>
    ''' Takes no request and binds no parameters, so the list does not depend on the login or any
    ''' filter. The DataTable is returned unwrapped.
    ''' </summary>
    Public Function GetNCDEXDeliveryList() As FuncResponse
        Try
            Dim stFunRes As New FuncResponse
            Dim objBOD As New ClassLibrary.clsADO
            objBOD.BuildNewSQLCommand(mdlCommon.g_SP_PROC_NCDEXDELIVERYLIST)
            ' The command runs right after it is built, with no AddParameterToSQLCommand call in
            ' between.
            Dim dt As DataTable = objBOD.GetDataTableFromSP(Me.ConnectionString)
            stFunRes.bStatus = False
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    stFunRes.bStatus = True
                    stFunRes.Msg = ""
                    stFunRes.oRetObject = dt
                Else
                    stFunRes.bStatus = False
                    stFunRes.Msg = " No NCDEX Delivery List Data Not found "
                End If
            Else
                stFunRes.Msg = " Unable to get NCDEX Delivery List Data."
            End If
            Return stFunRes
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get NCDEX Delivery List Data."}
        End Try
    End Function
    Public Function GetCommRCMTrds(ByVal Type As Int16, ByVal stSummReq As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As FuncResponse
        Try
            Dim stFunRes As New FuncResponse
            Dim objBOD As New ClassLibrary.clsADO
            objBOD.BuildNewSQLCommand(mdlCommon.g_SP_PROC_RCMTradesData)
            objBOD.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stSummReq.LoginID.Trim, ParameterDirection.Input)
            ' Type is an Int16 supplied by the caller; no range check is made here, so any value
            ' is forwarded.
            objBOD.AddParameterToSQLCommand(SqlDbType.VarChar, "@Type", Type, ParameterDirection.Input)
            ' Filter and DataWithZero are bound as given, without Trim, so their exact text
            ' reaches the procedure.
            objBOD.AddParameterToSQLCommand(SqlDbType.VarChar, "@Current", stSummReq.Filter, ParameterDirection.Input)
            objBOD.AddParameterToSQLCommand(SqlDbType.VarChar, "@History", stSummReq.DataWithZero, ParameterDirection.Input)
            Dim dt As DataTable = objBOD.GetDataTableFromSP(Me.ConnectionString)
            stFunRes.bStatus = False
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    stFunRes.bStatus = True
                    stFunRes.Msg = ""
                    stFunRes.oRetObject = dt
                Else
                    stFunRes.bStatus = False
                    ' Callers see this result described as "Modified Trades" in every failure
                    ' message, including the Catch text.
                    stFunRes.Msg = " Modified Trades Data Not found "
                End If
            Else
                stFunRes.Msg = " Unable to get Modified Trades Data."
            End If
            Return stFunRes
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Modified Trades Data."}
        End Try
    End Function
End Class
