' Fetches margin-calculation, SPAN file, last-trade-time, percentage, margin-shortfall,
' combined-margin-monitor and long/short report data from SQL Server for the clsBusLogic partial
' class. Each public function creates its own clsADO, builds either a stored-procedure command
' with named parameters or an inline SELECT, and reads one DataTable through ConnectionString. It
' then returns that table inside a FuncResponse. The functions share no state beyond
' ConnectionString and the inherited helpers, so they may be called in any order. Every function
' catches exceptions, hands them to ErrorLog and returns bStatus False with a fixed message, so
' callers test bStatus instead of catching.
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlEncryptDecrypt
Imports xHawkEyeDataLayer.clsDataLayerEvents
Imports System.Linq
Imports System.Data
Imports System.Data.SqlClient
Imports System.Math

Partial Public Class clsBusLogic
    Inherits clsLimit

#Region "SM Margin"


    ''' <summary>
    ''' Runs the MCX commodity margin procedure for one client. Unlike the lookups further down, the
    ''' three margin-calc functions mark bStatus True without checking the table. An empty table or
    ''' Nothing therefore still counts as success, and callers must inspect oRetObject themselves. A
    ''' Nothing sClientCode fails on Trim and ends in the Catch with bStatus False.
    ''' </summary>
    Public Function GetMarginCalcMCXComm(ByVal sClientCode As String) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stFnResp As New ClassLibrary.mdlStructure.FuncResponse
            stFnResp.bStatus = False

            Dim oDataTable As DataTable
            Dim sqlAdo As New ClassLibrary.clsADO

            sqlAdo.BuildNewSQLCommand(g_SP_PROC_GetMarginCalcMCXComm)
            ' The client code is trimmed, so " ABC01 " and "ABC01" reach the procedure as the same
            ' value.
            sqlAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", sClientCode.Trim, ParameterDirection.Input)

            ' Msg and oRetObject are set before bStatus is raised, so a response with bStatus True
            ' carries whatever this call returned, including Nothing.
            oDataTable = sqlAdo.GetDataTableFromSP(ConnectionString)
            stFnResp.Msg = ""
            stFnResp.oRetObject = oDataTable
            stFnResp.bStatus = True
            Return stFnResp
        Catch ex As Exception
            ' The exception goes to ErrorLog and a brand-new response is returned, so the partly
            ' filled stFnResp is discarded and the caller never receives a half-built result.
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Margin Calc New MCX Commodity Request "}
        End Try
    End Function

    ''' <summary>
    ''' Same contract as GetMarginCalcMCXComm, against the NSE currency margin procedure: a trimmed
    ''' client code goes in and a DataTable comes out, with bStatus True whenever no exception
    ''' occurs.
    ''' </summary>
    Public Function GetMarginCalcNSECurr(ByVal sClientCode As String) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stFnResp As New ClassLibrary.mdlStructure.FuncResponse
            stFnResp.bStatus = False

            Dim oDataTable As DataTable
            Dim sqlAdo As New ClassLibrary.clsADO

            sqlAdo.BuildNewSQLCommand(g_SP_PROC_GetMarginCalcNSECurr)
            sqlAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", sClientCode.Trim, ParameterDirection.Input)

            oDataTable = sqlAdo.GetDataTableFromSP(ConnectionString)
            stFnResp.Msg = ""
            stFnResp.oRetObject = oDataTable
            stFnResp.bStatus = True
            Return stFnResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Margin Calc New NSE Currency Request "}
        End Try
    End Function

    ''' <summary>
    ''' Same contract as GetMarginCalcMCXComm, against the NCDEX commodity margin procedure.
    ''' </summary>
    Public Function GetMarginCalcNCDEXComm(ByVal sClientCode As String) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stFnResp As New ClassLibrary.mdlStructure.FuncResponse
            stFnResp.bStatus = False

            Dim oDataTable As DataTable
            Dim sqlAdo As New ClassLibrary.clsADO

            sqlAdo.BuildNewSQLCommand(g_SP_PROC_GetMarginCalcNCDEXComm)
            sqlAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", sClientCode.Trim, ParameterDirection.Input)

            oDataTable = sqlAdo.GetDataTableFromSP(ConnectionString)
            stFnResp.Msg = ""
            stFnResp.oRetObject = oDataTable
            stFnResp.bStatus = True
            Return stFnResp

        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Margin Calc New NCDEX Commodity Request "}
        End Try
    End Function

#End Region
#Region "SPAN FILES RELATED TO MARGIN"
    ''' <summary>
    ''' Looks up SPAN file details for one segment through the stored procedure. From here on every
    ''' function uses a three-way outcome. A table with at least one row gives bStatus True with the
    ''' table in oRetObject. An empty table gives bStatus False with a "No Data" message and no
    ''' object. Nothing gives bStatus False with an "Error" message. The segment is trimmed, so a
    ''' Nothing sSeg throws and returns the Catch message.
    ''' </summary>
    Public Function GetSPANFileName(ByVal sSeg As String) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stfnresp As New ClassLibrary.mdlStructure.FuncResponse
            stfnresp.bStatus = False
            Dim odt As DataTable
            Dim msqlado As New ClassLibrary.clsADO
            msqlado.BuildNewSQLCommand(g_SP_PROC_GetSPANfileName)
            msqlado.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", sSeg.Trim, ParameterDirection.Input)
            odt = msqlado.GetDataTableFromSP(ConnectionString)

            ' Nothing and an empty table are kept apart so the caller can show different messages
            ' for a failed fetch and for a fetch that found no rows.
            If Not IsNothing(odt) Then
                ' Only the row count decides success: a single row whose columns are all empty
                ' still yields bStatus True.
                If odt.Rows.Count >= 1 Then
                    stfnresp.bStatus = True
                    stfnresp.Msg = ""
                    stfnresp.oRetObject = odt
                Else
                    stfnresp.Msg = "No Data For SPAN Details"
                End If
            Else
                stfnresp.Msg = "Error to Get SPAN Details "
            End If
            Return stfnresp
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process For SPAN Details "}
        End Try
    End Function
#End Region

#Region "LT CLIENTCODE BASED"
    ''' <summary>
    ''' Returns last-trade-time rows for the client and segment in the request. ClientCode and
    ''' Segment are passed as given, without Trim, so surrounding spaces reach the procedure. Only
    ''' these two fields of ClientPositionDataRequest are read.
    ''' </summary>
    Public Function getLastTradeTime(ByVal stClientPosn As xHawkEyeStructures.mdlStructures.ClientPositionDataRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stfnresp As New ClassLibrary.mdlStructure.FuncResponse
            stfnresp.bStatus = False
            Dim odt As DataTable
            Dim msqlado As New ClassLibrary.clsADO
            msqlado.BuildNewSQLCommand(g_SP_PROCLastTradeTime)
            msqlado.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stClientPosn.ClientCode, ParameterDirection.Input)
            msqlado.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stClientPosn.Segment, ParameterDirection.Input)
            odt = msqlado.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(odt) Then
                If odt.Rows.Count >= 1 Then
                    stfnresp.bStatus = True
                    stfnresp.Msg = ""
                    stfnresp.oRetObject = odt
                Else
                    stfnresp.Msg = "No Data For Last Trade Time Details"
                End If
            Else
                stfnresp.Msg = "Error to Get Last Trade Time Details "
            End If
            Return stfnresp
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process For Last Trade Time Details "}
        End Try
    End Function
#End Region

#Region "PERCENTAGE"
    ''' <summary>
    ''' Runs the percentage procedure with no parameters, so the result does not depend on any
    ''' caller input. The three-way outcome described at GetSPANFileName applies.
    ''' </summary>
    Public Function GetPercentage() As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stfnresp As New ClassLibrary.mdlStructure.FuncResponse
            stfnresp.bStatus = False
            Dim odt As DataTable
            Dim msqlado As New ClassLibrary.clsADO
            msqlado.BuildNewSQLCommand(g_SP_PROCPercentage)
            odt = msqlado.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(odt) Then
                If odt.Rows.Count >= 1 Then
                    stfnresp.bStatus = True
                    stfnresp.Msg = ""
                    stfnresp.oRetObject = odt
                Else
                    stfnresp.Msg = "No Data For Percentage Details"
                End If
            Else
                stfnresp.Msg = "Error to Get Percentage Details "
            End If
            Return stfnresp
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process For Percentage Details "}
        End Try
    End Function
#End Region

#Region "MCX SPAN "
    ''' <summary>
    ''' Reads the newest MCX SPAN upload record straight from UploadFileName instead of through a
    ''' procedure, and returns FType, FName and DataDt for that record.
    ''' </summary>
    Public Function GetMCXSPANFileName() As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stfnresp As New ClassLibrary.mdlStructure.FuncResponse
            stfnresp.bStatus = False
            Dim odt As DataTable
            Dim msqlado As New ClassLibrary.clsADO
            ' TOP 1 with ORDER BY DataDt DESC keeps at most one row: if 'SPANMCX' rows exist with
            ' DataDt on day 1 and day 2, only the day 2 row comes back. WITH(NOLOCK) reads without
            ' waiting on locks, so a row from an uncommitted insert can appear.
            Dim sQry As String = " SELECT Top 1 FType,FName,DataDt FROM UploadFileName WITH(NOLOCK) WHERE FType='SPANMCX' ORDER BY DataDt Desc "
            odt = msqlado.GetDataTable(sQry, ConnectionString)
            If Not IsNothing(odt) Then
                If odt.Rows.Count >= 1 Then
                    stfnresp.bStatus = True
                    stfnresp.Msg = ""
                    stfnresp.oRetObject = odt
                Else
                    stfnresp.Msg = "No Data For SPANMCX Details"
                End If
            Else
                stfnresp.Msg = "Error to Get SPANMCX Details "
            End If
            Return stfnresp
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process For SPANMCX Details "}
        End Try

    End Function
#End Region

#Region "UCX SPAN"
    ''' <summary>
    ''' Runs the same query as GetMCXSPANFileName, filtering on FType 'SPANMCX' and using the same
    ''' messages, so both functions return the same row. Editing the filter here changes only this
    ''' function.
    ''' </summary>
    Public Function GetUCXSPANFileName() As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stfnresp As New ClassLibrary.mdlStructure.FuncResponse
            stfnresp.bStatus = False
            Dim odt As DataTable
            Dim msqlado As New ClassLibrary.clsADO
            Dim sQry As String = " SELECT Top 1 FType,FName,DataDt FROM UploadFileName WITH(NOLOCK) WHERE FType='SPANMCX' ORDER BY DataDt Desc "
            odt = msqlado.GetDataTable(sQry, ConnectionString)
            If Not IsNothing(odt) Then
                If odt.Rows.Count >= 1 Then
                    stfnresp.bStatus = True
                    stfnresp.Msg = ""
                    stfnresp.oRetObject = odt
                Else
                    stfnresp.Msg = "No Data For SPANMCX Details"
                End If
            Else
                stfnresp.Msg = "Error to Get SPANMCX Details "
            End If
            Return stfnresp
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process For SPANMCX Details "}
        End Try
    End Function
#End Region

#Region "NSE CURRENCY SPAN "
    ''' <summary>
    ''' Same newest-upload lookup as GetMCXSPANFileName, with FType 'SPANNSECurr'. The literal must
    ''' match the stored FType value as the database collation compares it.
    ''' </summary>
    Public Function GetNSECURRSPANFileName() As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stfnresp As New ClassLibrary.mdlStructure.FuncResponse
            stfnresp.bStatus = False
            Dim odt As DataTable
            Dim msqlado As New ClassLibrary.clsADO
            Dim sQry As String = " SELECT Top 1 FType,FName,DataDt FROM UploadFileName WITH(NOLOCK) WHERE FType='SPANNSECurr' ORDER BY DataDt Desc "
            odt = msqlado.GetDataTable(sQry, ConnectionString)
            If Not IsNothing(odt) Then
                If odt.Rows.Count >= 1 Then
                    stfnresp.bStatus = True
                    stfnresp.Msg = ""
                    stfnresp.oRetObject = odt
                Else
                    stfnresp.Msg = "No Data For SPAN NSECURRENCY Details"
                End If
            Else
                stfnresp.Msg = "Error to Get SPAN NSECURRENCY Details "
            End If
            Return stfnresp
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process For SPAN NSECURRENCY Details "}
        End Try
    End Function
#End Region

#Region "BSE CURRENCY SPAN "
    ''' <summary>
    ''' Same newest-upload lookup as GetMCXSPANFileName, with FType 'SPANBSECurr' and its own
    ''' messages.
    ''' </summary>
    Public Function GetBSECURRSPANFileName() As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stfnresp As New ClassLibrary.mdlStructure.FuncResponse
            stfnresp.bStatus = False
            Dim odt As DataTable
            Dim msqlado As New ClassLibrary.clsADO
            Dim sQry As String = " SELECT Top 1 FType,FName,DataDt FROM UploadFileName WITH(NOLOCK) WHERE FType='SPANBSECurr' ORDER BY DataDt Desc "
            odt = msqlado.GetDataTable(sQry, ConnectionString)
            If Not IsNothing(odt) Then
                If odt.Rows.Count >= 1 Then
                    stfnresp.bStatus = True
                    stfnresp.Msg = ""
                    stfnresp.oRetObject = odt
                Else
                    stfnresp.Msg = "No Data For SPAN BSECURRENCY Details"
                End If
            Else
                stfnresp.Msg = "Error to Get SPAN BSECURRENCY Details "
            End If
            Return stfnresp
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process For SPAN BSECURRENCY Details "}
        End Try
    End Function
#End Region

#Region "MCX CURRENCY SPAN"
    ''' <summary>
    ''' Same newest-upload lookup as GetMCXSPANFileName, with FType 'SPANMCXCurr' and its own
    ''' messages.
    ''' </summary>
    Public Function GetMCXCURRSPANFileName() As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stfnresp As New ClassLibrary.mdlStructure.FuncResponse
            stfnresp.bStatus = False
            Dim odt As DataTable
            Dim msqlado As New ClassLibrary.clsADO
            Dim sQry As String = " SELECT Top 1 FType,FName,DataDt FROM UploadFileName WITH(NOLOCK) WHERE FType='SPANMCXCurr' ORDER BY DataDt Desc "
            odt = msqlado.GetDataTable(sQry, ConnectionString)
            If Not IsNothing(odt) Then
                If odt.Rows.Count >= 1 Then
                    stfnresp.bStatus = True
                    stfnresp.Msg = ""
                    stfnresp.oRetObject = odt
                Else
                    stfnresp.Msg = "No Data For SPAN MCX-CURRENCY Details"
                End If
            Else
                stfnresp.Msg = "Error to Get SPAN MCX-CURRENCY Details "
            End If
            Return stfnresp
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process For SPAN MCX-CURRENCY Details "}
        End Try
    End Function
#End Region

#Region "MCX-CURRENCY LATEST SPAN"
    Public Function GetMCXCURRENCYLATESTSPAN(ByVal ReqStru As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stfnresp As New ClassLibrary.mdlStructure.FuncResponse
            stfnresp.bStatus = False
            Dim odt As DataTable
            Dim msqlado As New ClassLibrary.clsADO
            msqlado.BuildNewSQLCommand(g_SP_PROC_MCXCURRENCYLatestSPAN)
            msqlado.AddParameterToSQLCommand(SqlDbType.BigInt, "@ExpiryDt", ReqStru.Expiry, ParameterDirection.Input)
            msqlado.AddParameterToSQLCommand(SqlDbType.Int, "@Option", ReqStru.DataWithZero, ParameterDirection.Input)
            odt = msqlado.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(odt) Then
                If odt.Rows.Count >= 1 Then
                    stfnresp.Msg = ""
                    stfnresp.oRetObject = odt
                    stfnresp.bStatus = True
                Else
                    stfnresp.Msg = " LATEST MCX-SX  SPAN not found"
                End If
            Else
                stfnresp.Msg = "Unable to get LATEST MCX-SX  SPAN Details"
            End If
            Return stfnresp
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process LATEST MCX-SX  SPAN Request"}
        End Try
    End Function
#End Region

#Region "NCDEX SPAN"
    ''' <summary>
    ''' Fetches the latest SPAN rows for a segment through Proc_getLatestSpan. That procedure is
    ''' named here by a literal, not by a global constant as the other procedures are.
    ''' </summary>
    Public Function GetNCDEXSPANFileName(ByVal ReqStru As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stfnresp As New ClassLibrary.mdlStructure.FuncResponse
            stfnresp.bStatus = False

            Dim odt As DataTable
            Dim msqlado As New ClassLibrary.clsADO
            Dim sSPName As String = "Proc_getLatestSpan"
            msqlado.BuildNewSQLCommand(sSPName)
            ' The procedure is probed for an @Seg parameter before one is added. This lets the
            ' code run both against databases whose procedure takes @Seg and against those whose
            ' procedure takes none. SQL Server rejects a call that passes a parameter the
            ' procedure does not declare.
            Dim bIsExists As Boolean = isParameterExists(sSPName, "@Seg", ConnectionString)

            If bIsExists Then
                ' ReqStru.Seg is sent only when @Seg exists; otherwise the segment in the request
                ' is ignored.
                msqlado.AddParameterToSQLCommand(SqlDbType.Int, "@Seg", ReqStru.Seg, ParameterDirection.Input)
            End If
            odt = msqlado.GetDataTableFromSP(ConnectionString)
            If (Not IsNothing(odt)) Then
                If (odt.Rows.Count >= 1) Then
                    stfnresp.bStatus = True
                    stfnresp.Msg = ""
                    stfnresp.oRetObject = odt
                Else
                    stfnresp.Msg = "No Data For SPANNCDEX Details"
                End If
            Else
                stfnresp.Msg = "Error to Get SPANNCDEX Details "
            End If
            Return stfnresp
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process For SPANNCDEX Details "}
        End Try
    End Function

#End Region

#Region "Margin ShortFall"
    ''' <summary>
    ''' Returns margin-shortfall rows for the logged-in user. Only LoginID is read from the request,
    ''' and it is trimmed, so a Nothing LoginID throws and yields the Catch message with bStatus
    ''' False.
    ''' </summary>
    Public Function GetMarginShortfallData(ByVal stSendReq As xHawkEyeStructures.mdlStructures.ClientPositionDataRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stfnresp As New ClassLibrary.mdlStructure.FuncResponse
            stfnresp.bStatus = False
            Dim odt As DataTable
            Dim msqlado As New ClassLibrary.clsADO
            msqlado.BuildNewSQLCommand(g_SP_PROC_MarginShortFall)
            msqlado.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stSendReq.LoginID.Trim, ParameterDirection.Input)
            odt = msqlado.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(odt) Then
                If odt.Rows.Count >= 1 Then
                    stfnresp.Msg = ""
                    stfnresp.oRetObject = odt
                    stfnresp.bStatus = True
                Else
                    stfnresp.Msg = "Margin ShorFall not found"
                End If
            Else
                stfnresp.Msg = "Unable to get Margin ShorFall Details"
            End If
            Return stfnresp
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Margin ShorFall Request"}
        End Try
    End Function
#End Region

#Region "Margin ShortFall Reply"

    ''' <summary>
    ''' Same shape as GetMarginShortfallData, but it takes a MarginShortFallReply and calls the
    ''' shortfall-reply procedure. Again only the trimmed LoginID is sent.
    ''' </summary>
    Public Function GetMarginShortfallReplyData(ByVal stSendReq As xHawkEyeStructures.mdlStructures.MarginShortFallReply) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stfnresp As New ClassLibrary.mdlStructure.FuncResponse
            stfnresp.bStatus = False
            Dim odt As DataTable
            Dim msqlado As New ClassLibrary.clsADO
            msqlado.BuildNewSQLCommand(g_SP_PROC_MarginShortFallReply)
            msqlado.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stSendReq.LoginID.Trim, ParameterDirection.Input)
            odt = msqlado.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(odt) Then
                If odt.Rows.Count >= 1 Then
                    stfnresp.Msg = ""
                    stfnresp.oRetObject = odt
                    stfnresp.bStatus = True
                Else
                    stfnresp.Msg = "Margin ShortFall Reply not found"
                End If
            Else
                stfnresp.Msg = "Unable to get Margin ShortFall Reply Details"
            End If
            Return stfnresp
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Margin ShortFall Reply Request"}
        End Try

    End Function
#End Region

#Region "Family Wise Margin ShortFall"
    ''' <summary>
    ''' Family-wise variant of the margin-shortfall lookup. It takes an stClientPosnRequestNew and
    ''' sends only its trimmed LoginID.
    ''' </summary>
    Public Function GetFamilyWiseMarginShortfallData(ByVal stSendReq As xHawkEyeStructures.mdlStructures.stClientPosnRequestNew) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stfnresp As New ClassLibrary.mdlStructure.FuncResponse
            stfnresp.bStatus = False
            Dim odt As DataTable
            Dim msqlado As New ClassLibrary.clsADO
            msqlado.BuildNewSQLCommand(g_SP_PROC_FamilyWiseMarginShortFall)
            msqlado.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stSendReq.LoginID.Trim, ParameterDirection.Input)
            odt = msqlado.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(odt) Then
                If odt.Rows.Count >= 1 Then
                    stfnresp.Msg = ""
                    stfnresp.oRetObject = odt
                    stfnresp.bStatus = True
                Else
                    stfnresp.Msg = "Family Wise Margin ShorFall not found"
                End If
            Else
                stfnresp.Msg = "Unable to get Family Wise Margin ShorFall Details"
            End If
            Return stfnresp
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Family Wise Margin ShorFall Request"}
        End Try
    End Function
#End Region

#Region "Combined Margin Monitor Data"

    ''' <summary>
    ''' Returns combined margin-monitor rows for one user, filtered by the request. Four request
    ''' fields feed the procedure. LoginID and FilterOption are trimmed, so either being Nothing
    ''' throws and ends in the Catch.
    ''' </summary>
    Public Function GetCombinedMgnMonitorData(ByVal stSendReq As xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stfnresp As New ClassLibrary.mdlStructure.FuncResponse
            stfnresp.bStatus = False
            Dim odt As DataTable
            Dim msqlado As New ClassLibrary.clsADO
            msqlado.BuildNewSQLCommand(g_SP_PROC_CombinedMarginMonitor)
            msqlado.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stSendReq.LoginID.Trim, ParameterDirection.Input)
            msqlado.AddParameterToSQLCommand(SqlDbType.VarChar, "@FilterOption", stSendReq.FilterOption.Trim, ParameterDirection.Input)
            ' FilterType is passed through unchanged as an Int, so its meaning is decided entirely
            ' by the procedure.
            msqlado.AddParameterToSQLCommand(SqlDbType.Int, "@FilterType", stSendReq.FilterType, ParameterDirection.Input)
            ' @SegType is filled from the request's TradedToday field, so the caller chooses the
            ' segment type by setting TradedToday.
            msqlado.AddParameterToSQLCommand(SqlDbType.Int, "@SegType", stSendReq.TradedToday, ParameterDirection.Input)
            odt = msqlado.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(odt) Then
                If odt.Rows.Count >= 1 Then
                    stfnresp.Msg = ""
                    stfnresp.oRetObject = odt
                    stfnresp.bStatus = True
                Else
                    stfnresp.Msg = "Combined Margin Monitor Data not found"
                End If
            Else
                stfnresp.Msg = "Unable to get Combined Margin Monitor Data Details"
            End If
            Return stfnresp
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Combined Margin Monitor Data Request"}
        End Try
    End Function
#End Region


#Region "LongShort Report"
    Public Function GetLongShortReport(ByVal stallclReq As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stfnresp As New ClassLibrary.mdlStructure.FuncResponse
            stfnresp.bStatus = False
            Dim odt As DataTable
            Dim msqlado As New ClassLibrary.clsADO
            msqlado.BuildNewSQLCommand(g_SP_Proc_LongShort)
            msqlado.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", stallclReq.LoginID.Trim, ParameterDirection.Input)
            msqlado.AddParameterToSQLCommand(SqlDbType.BigInt, "@Expiry", stallclReq.Expiry, ParameterDirection.Input)
            msqlado.AddParameterToSQLCommand(SqlDbType.Int, "@ContractWise", stallclReq.DataWithZero, ParameterDirection.Input)
            msqlado.AddParameterToSQLCommand(SqlDbType.VarChar, "@ContractType", stallclReq.Segment.Trim, ParameterDirection.Input)
            odt = msqlado.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(odt) Then
                If odt.Rows.Count >= 1 Then
                    stfnresp.bStatus = True
                    stfnresp.Msg = ""
                    stfnresp.oRetObject = odt
                Else
                    stfnresp.Msg = "No Data For Long Short Report"
                End If
            Else
                stfnresp.Msg = "Unable to Get Long Short Report"
            End If
            Return stfnresp
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process For Long Short Report"}
        End Try
    End Function
#End Region

End Class
