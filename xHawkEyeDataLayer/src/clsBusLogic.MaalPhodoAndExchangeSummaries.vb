' Fetches report data through a new clsADO command per call, running either a stored procedure or
' a fixed SELECT and passing fields of a ClientPosnRequest as parameters. Most methods follow one
' shape: build the command, add trimmed parameters, fill a DataTable, then wrap it in a
' FuncResponse whose bStatus turns True only when rows came back. The Maal Phodo and display-data
' methods return the DataTable itself, or Nothing on error. Calls share no state beyond the
' ConnectionString member and can run in any order, and every Catch logs through
' mdlCommon.ErrorLog instead of rethrowing.
Option Strict Off
Imports System.Data.SqlClient
Imports ClassLibrary.mdlStructure
Imports xHawkEyeStructures
Imports ClassLibrary

Partial Public Class clsBusLogic
    Inherits clsLimit


#Region "Maal Phodo Report "

    ''' <summary>
    ''' Runs Proc_MaalPhodoProcess3 with the trimmed login and the amount. The response it builds
    ''' has bStatus True and an empty Msg once the procedure returns without an exception, and it
    ''' carries no table in oRetObject. When anything throws, the error is logged and the function
    ''' ends without assigning its result, so the caller gets Nothing rather than a FuncResponse.
    ''' </summary>
    Public Function GetMaalProc3Data(stDtDetails As mdlStructures.ClientPosnRequest) As FuncResponse

        Try
            Dim dtData As New DataTable
            Dim dtMaalProc3 As DataTable
            Dim sSql As String = ""
            Dim providerName As String = ""

            Dim cmnd As New ClassLibrary.clsADO

            cmnd.BuildNewSQLCommand("Proc_MaalPhodoProcess3")
            cmnd.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim, ParameterDirection.Input)
            cmnd.AddParameterToSQLCommand(SqlDbType.VarChar, "@Amt", stDtDetails.Amt, ParameterDirection.Input)

            dtMaalProc3 = cmnd.GetDataTableFromSP(ConnectionString)
            ' Assigning to the function name sets the return value. Execution then falls out of
            ' the Try and ends the function with this response.
            GetMaalProc3Data = New FuncResponse With {.bStatus = True, .Msg = ""}

        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try

    End Function

    ''' <summary>
    ''' Returns the client analysis table from Proc_MaalPhodoClientDataAnalysisVal for one login and
    ''' client code, named T7_Mid_. Failure reaches the caller only as Nothing, with the details in
    ''' the error log, so callers must test the result before using it.
    ''' </summary>
    Public Function GetMaalValData(stDtDetails As mdlStructures.ClientPosnRequest) As DataTable

        Try
            Dim dtData As New DataTable
            Dim dtMaalVal As DataTable
            Dim sSql As String = ""
            Dim providerName As String = ""

            Dim cmnd As New ClassLibrary.clsADO

            cmnd.BuildNewSQLCommand("Proc_MaalPhodoClientDataAnalysisVal")
            cmnd.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim, ParameterDirection.Input)
            cmnd.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stDtDetails.ClientCode.Trim, ParameterDirection.Input)

            dtMaalVal = cmnd.GetDataTableFromSP(ConnectionString)
            ' The fixed name T7_Mid_ pairs with the T7_Lower_ name that GetMaalVal1Data gives its
            ' table, so the two results keep distinct names.
            dtMaalVal.TableName = "T7_Mid_"


            If Not IsNothing(dtMaalVal) Then
                Return dtMaalVal
            Else
                Return Nothing
            End If

        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            Dim respose As New ClassLibrary.mdlStructure.FuncResponse
            respose.bStatus = False
            respose.Msg = "Failed to Process Client Analysis Val Data"
            ' The caller receives only Nothing here. The exception text exists only in the log
            ' written by ErrorLog.
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Same flow as GetMaalValData, but it calls Proc_MaalPhodoClientDataAnalysisVal1 and names the
    ''' table T7_Lower_. It also takes the trimmed login and client code, and gives Nothing on
    ''' failure.
    ''' </summary>
    Public Function GetMaalVal1Data(stDtDetails As mdlStructures.ClientPosnRequest) As DataTable

        Try
            Dim dtData As New DataTable
            Dim dtMaalVal1 As DataTable
            Dim sSql As String = ""
            Dim providerName As String = ""

            Dim cmnd As New ClassLibrary.clsADO

            cmnd.BuildNewSQLCommand("Proc_MaalPhodoClientDataAnalysisVal1")
            cmnd.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim, ParameterDirection.Input)
            cmnd.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stDtDetails.ClientCode.Trim, ParameterDirection.Input)

            dtMaalVal1 = cmnd.GetDataTableFromSP(ConnectionString)
            ' T7_Lower_ is the counterpart of the T7_Mid_ name set in GetMaalValData.
            dtMaalVal1.TableName = "T7_Lower_"


            If Not IsNothing(dtMaalVal1) Then
                Return dtMaalVal1
            Else
                Return Nothing
            End If

        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            Dim respose As New ClassLibrary.mdlStructure.FuncResponse
            respose.bStatus = False
            respose.Msg = "Failed to Process Client Analysis Val1 Data"
            Return Nothing
        End Try
    End Function

#End Region

#Region "Report Display Data"

    ''' <summary>
    ''' Reads the active rows of ClientDisplayData as serial number, display name and title. It
    ''' hands back whatever GetDataTable yields, or Nothing after logging if the query throws.
    ''' </summary>
    Public Function GetDtDispReportData(stDtDetails As mdlStructures.ClientPosnRequest) As DataTable

        Try

            Dim cmnd As New ClassLibrary.clsADO
            Dim dtData As New DataTable
            Dim sSql As String = ""

            ' The query is a constant with no parameters, so the rows returned depend only on
            ' which records have ISACTIVE=1.
            sSql = "SELECT SrNo,DisplayName,DisplayTital FROM ClientDisplayData WTIH(NOLOCK) WHERE ISACTIVE=1"
            Return cmnd.GetDataTable(sSql, ConnectionString)

        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)

            Dim respose As New ClassLibrary.mdlStructure.FuncResponse
            respose.bStatus = False
            respose.Msg = "Failed to Process Client Report Display Data"

            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Reads the active PMLAReportSetting rows, including each row's report parameter column. It
    ''' returns the table from GetDataTable, or Nothing after logging an exception.
    ''' </summary>
    Public Function GetPMLAData(stDtDetails As mdlStructures.ClientPosnRequest) As DataTable

        Try

            Dim cmnd As New ClassLibrary.clsADO
            Dim dtData As New DataTable
            Dim sSql As String = ""

            ' Report-Param is wrapped in square brackets because the hyphen would otherwise make
            ' SQL Server read it as a subtraction.
            sSql = "SELECT SrNo,DisplayName,DisplayTitle,[Report-Param] FROM PMLAReportSetting WTIH(NOLOCK) WHERE ISACTIVE=1"
            Return cmnd.GetDataTable(sSql, ConnectionString)

        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)

            Dim respose As New ClassLibrary.mdlStructure.FuncResponse
            respose.bStatus = False
            respose.Msg = "Failed to Process Client Report Display Data"

            Return Nothing
        End Try

    End Function
#End Region
    ''' <summary>
    ''' Returns a branch-wise summary for a segment, branch and exchange. The request structure is
    ''' shared across reports, so its fields are reused here: ClientCode carries the branch code and
    ''' Series carries the exchange. The table goes back in oRetObject only when it has rows.
    ''' </summary>
    Function GetBranchWiseSummaryDetail(stReq As mdlStructures.ClientPosnRequest) As FuncResponse
        Try
            Dim objResponse As New FuncResponse
            Dim dtData As DataTable
            Dim cmnd As New ClassLibrary.clsADO

            ' bStatus starts False, so every path that does not reach the rows branch reports
            ' failure. Msg tells the cases apart: zero rows gives "No Branch Wise Summary found",
            ' while a Nothing table gives "Unable to get Branch Wise Summary".
            objResponse.bStatus = False

            cmnd.BuildNewSQLCommand(mdlCommon.g_SP_PROC_BranchWiseSummaryDetail)
            cmnd.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stReq.Segment.Trim, ParameterDirection.Input)
            ' ClientCode is sent as the branch code. Trim on a Nothing field throws a
            ' NullReferenceException, which the Catch below logs and turns into a failed response.
            cmnd.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", stReq.ClientCode.Trim, ParameterDirection.Input)
            cmnd.AddParameterToSQLCommand(SqlDbType.VarChar, "@Exch", stReq.Series.Trim, ParameterDirection.Input)
            cmnd.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)
            ' Filter is passed as an Int and is not trimmed, unlike the string parameters.
            cmnd.AddParameterToSQLCommand(SqlDbType.Int, "@Filter", stReq.Filter, ParameterDirection.Input)

            dtData = cmnd.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dtData) Then
                If dtData.Rows.Count > 0 Then
                    objResponse.bStatus = True
                    objResponse.Msg = ""
                    objResponse.oRetObject = dtData
                Else
                    objResponse.Msg = "No Branch Wise Summary found"
                End If
            Else
                objResponse.Msg = "Unable to get Branch Wise Summary"
            End If

            Return objResponse

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            ' Any exception, including one from a parameter Trim, ends here with a fresh failed
            ' response. The caller never sees the exception itself.
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Branch Wise Summary"}

        End Try

    End Function
    Function GetMCXSXBranchWiseSummaryDetail(stReq As mdlStructures.ClientPosnRequest) As FuncResponse
        Try
            Dim objResponse As New FuncResponse
            Dim dtData As DataTable
            Dim cmnd As New ClassLibrary.clsADO

            objResponse.bStatus = False

            cmnd.BuildNewSQLCommand(mdlCommon.g_SP_PROC_BranchWiseSummaryDetailMCXSX)
            cmnd.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stReq.Segment.Trim, ParameterDirection.Input)
            cmnd.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", stReq.ClientCode.Trim, ParameterDirection.Input)
            cmnd.AddParameterToSQLCommand(SqlDbType.VarChar, "@Exch", stReq.Series.Trim, ParameterDirection.Input)
            cmnd.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)

            dtData = cmnd.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dtData) Then
                If dtData.Rows.Count > 0 Then
                    objResponse.bStatus = True
                    objResponse.Msg = ""
                    objResponse.oRetObject = dtData
                Else
                    objResponse.Msg = "No Branch Wise Summary found"
                End If
            Else
                objResponse.Msg = "Unable to get Branch Wise Summary"
            End If

            Return objResponse

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Branch Wise Summary"}

        End Try

    End Function
    ''' <summary>
    ''' Returns the branch-wise FNO M2M summary for a login. The login is the only parameter, so the
    ''' result depends on the procedure's own scoping by that login. bStatus becomes True only for a
    ''' non-empty table.
    ''' </summary>
    Function GetBrWiseFNOM2MSummary(stReq As mdlStructures.ClientPosnRequest) As FuncResponse

        Try
            Dim objResponse As New FuncResponse
            Dim dtData As DataTable
            Dim cmnd As New ClassLibrary.clsADO

            objResponse.bStatus = False

            cmnd.BuildNewSQLCommand(mdlCommon.g_SP_PROC_BrWiseFNOM2MSummary)
            cmnd.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)
            dtData = cmnd.GetDataTableFromSP(ConnectionString)
            ' Nothing and an empty table give different messages, "Unable to get" versus "No ...
            ' found", while bStatus stays False for both.
            If Not IsNothing(dtData) Then
                If dtData.Rows.Count > 0 Then
                    objResponse.bStatus = True
                    objResponse.Msg = ""
                    objResponse.oRetObject = dtData
                Else
                    objResponse.Msg = "No Branch Wise FNO M2M Summary found"
                End If
            Else
                objResponse.Msg = "Unable to get Branch Wise FNO M2M Summary"
            End If

            Return objResponse

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Branch Wise FNO M2M Summary"}

        End Try

    End Function
    ''' <summary>
    ''' Returns the FNO M2M detail rows for one branch and login, with the branch code again taken
    ''' from ClientCode. Outcomes follow the same three cases as the summary method: rows, no rows,
    ''' or an exception.
    ''' </summary>
    Function GetBrWiseFNOM2MSummaryDetails(stReq As mdlStructures.ClientPosnRequest) As FuncResponse
        Try
            Dim objResponse As New FuncResponse
            Dim dtData As DataTable
            Dim cmnd As New ClassLibrary.clsADO

            objResponse.bStatus = False

            cmnd.BuildNewSQLCommand(mdlCommon.g_SP_PROC_BrWiseFNOM2MSummaryDetails)
            cmnd.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", stReq.ClientCode.Trim, ParameterDirection.Input)
            cmnd.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)
            dtData = cmnd.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dtData) Then
                If dtData.Rows.Count > 0 Then
                    objResponse.bStatus = True
                    objResponse.Msg = ""
                    objResponse.oRetObject = dtData
                Else
                    objResponse.Msg = "No Branch Wise FNO M2M Summary Details found"
                End If
            Else
                objResponse.Msg = "Unable to get Branch Wise FNO M2M Summary Details"
            End If

            Return objResponse

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Branch Wise FNO M2M Summary Details"}

        End Try
    End Function

    ''' <summary>
    ''' Returns the client exchange summary for a login via g_SP_PROC_ClientExchSummary. The table
    ''' is placed in oRetObject with bStatus True only when it holds rows.
    ''' </summary>
    Function GetClientExchangeSummary(stReq As mdlStructures.ClientPosnRequest) As FuncResponse
        Try
            Dim objResponse As New FuncResponse
            Dim dtData As DataTable
            Dim cmnd As New ClassLibrary.clsADO

            objResponse.bStatus = False

            cmnd.BuildNewSQLCommand(mdlCommon.g_SP_PROC_ClientExchSummary)
            cmnd.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)
            dtData = cmnd.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dtData) Then
                If dtData.Rows.Count > 0 Then
                    objResponse.bStatus = True
                    objResponse.Msg = ""
                    objResponse.oRetObject = dtData
                Else
                    objResponse.Msg = "No Client Exchange Summary found"
                End If
            Else
                objResponse.Msg = "Unable to get Client Exchange Summary"
            End If

            Return objResponse

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Client Exchange Summary"}

        End Try
    End Function

    ''' <summary>
    ''' Returns exchange summary details for one client and segment. Unlike the summary method it
    ''' sends no login, only the trimmed ClientCode and Segment. It reuses the summary's exact
    ''' messages, so a caller cannot tell the two apart by Msg.
    ''' </summary>
    Function GetClientExchangeSummaryDetails(stReq As mdlStructures.ClientPosnRequest) As FuncResponse

        Try
            Dim objResponse As New FuncResponse
            Dim dtData As DataTable
            Dim cmnd As New ClassLibrary.clsADO

            objResponse.bStatus = False

            cmnd.BuildNewSQLCommand(mdlCommon.g_SP_PROC_ClientExchSummaryDetails)
            cmnd.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stReq.ClientCode.Trim, ParameterDirection.Input)
            cmnd.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stReq.Segment.Trim, ParameterDirection.Input)
            dtData = cmnd.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dtData) Then
                If dtData.Rows.Count > 0 Then
                    objResponse.bStatus = True
                    objResponse.Msg = ""
                    objResponse.oRetObject = dtData
                Else
                    objResponse.Msg = "No Client Exchange Summary found"
                End If
            Else
                objResponse.Msg = "Unable to get Client Exchange Summary"
            End If

            Return objResponse

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Client Exchange Summary"}

        End Try

    End Function
    Function GetClientBOSegment(stReq As mdlStructures.ClientPosnRequest) As FuncResponse

        Try
            Dim objResponse As New FuncResponse
            Dim dtData As DataTable
            Dim cmnd As New ClassLibrary.clsADO
            objResponse.bStatus = False

            cmnd.BuildNewSQLCommand(mdlCommon.g_SP_PROC_GetClientBOSegment)
            ' DataWithZero goes in unconverted as an Int parameter. This differs from the string
            ' fields elsewhere, which are trimmed VarChar values.
            cmnd.AddParameterToSQLCommand(SqlDbType.Int, "@Segment", stReq.DataWithZero, ParameterDirection.Input)

            dtData = cmnd.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dtData) Then
                ' Here bStatus is set after oRetObject, but the order has no effect because
                ' nothing reads the response before it is returned.
                If dtData.Rows.Count > 0 Then
                    objResponse.Msg = ""
                    objResponse.oRetObject = dtData
                    objResponse.bStatus = True
                Else
                    objResponse.Msg = "Segment Data not found"
                End If
            Else
                objResponse.Msg = "Unable to Get Segment Data "
            End If

            Return objResponse

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For Segment Data "}

        End Try
    End Function
    ''' <summary>
    ''' Returns a client's back-office details, choosing the procedure by comparing DataWithZero
    ''' with enmSegment. Equity, Commodity and NDFC each map to their own procedure, and all three
    ''' receive the same login, client code and exchange parameters. The exchange comes from the
    ''' Segment field.
    ''' </summary>
    Public Function GetClientBackOfficeDetails(ReqStru As mdlStructures.ClientPosnRequest) As FuncResponse
        Dim FRespose As New FuncResponse()
        Try
            FRespose.bStatus = False
            Dim dtDetails As DataTable
            Dim sSql As String = ""
            Dim cmd As New clsADO
            ' Only these three enmSegment values select a procedure. With any other value sSql
            ' keeps its initial value, and whatever the command then raises is logged and reported
            ' by the Catch.
            If ReqStru.DataWithZero = enmSegment.Equity Then
                sSql = g_SP_PROC_ClientBackOFFICEDetails
            ElseIf ReqStru.DataWithZero = enmSegment.Commodity Then
                sSql = g_SP_PROC_CommodityClientBackOFFICEDetails
            ElseIf ReqStru.DataWithZero = enmSegment.NDFC Then
                sSql = g_SP_PROC_NDFCClientBackOFFICEDetails
            End If
            cmd.BuildNewSQLCommand(sSql)
            cmd.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, ParameterDirection.Input)
            cmd.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClienTCode", ReqStru.ClientCode.Trim, ParameterDirection.Input)
            ' The request's Segment field is what the procedure receives as the exchange.
            cmd.AddParameterToSQLCommand(SqlDbType.VarChar, "@Exchange", ReqStru.Segment.Trim, ParameterDirection.Input)

            dtDetails = cmd.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(dtDetails) Then
                If dtDetails.Rows.Count > 0 Then
                    FRespose.bStatus = True
                    FRespose.Msg = ""
                    FRespose.oRetObject = dtDetails
                Else
                    FRespose.Msg = "No Client Back OFFICE Details found"
                End If
            Else
                FRespose.Msg = "Unable to get Client Back OFFICE Details "
            End If

            Return FRespose
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            ' A new response is returned here instead of FRespose, so a partly filled FRespose is
            ' never seen by the caller after an exception.
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Client Back OFFICE Details "}
        End Try
    End Function
    Function GetXM2MReportData(stReqData As mdlStructures.ClientPosnRequest) As FuncResponse

        Try
            Dim objResponse As New FuncResponse
            Dim dtData As DataTable
            Dim cmnd As New ClassLibrary.clsADO

            objResponse.bStatus = False

            cmnd.BuildNewSQLCommand(mdlCommon.g_SP_PROC_XTREM_M2MReport)
            cmnd.AddParameterToSQLCommand(SqlDbType.VarChar, "@sLoginID", stReqData.LoginID.Trim, ParameterDirection.Input)
            cmnd.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stReqData.ClientCode.Trim, ParameterDirection.Input)
            cmnd.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchID", stReqData.Segment.Trim, ParameterDirection.Input)
            cmnd.AddParameterToSQLCommand(SqlDbType.VarChar, "@Family", stReqData.Series.Trim, ParameterDirection.Input)
            ' VB treats Nothing as equal to an empty string in this comparison, so @Filter is left
            ' off the command for both. A ScripName of "  INFY " is sent as "INFY". A value of
            ' only spaces passes the test and is sent as an empty string.
            If stReqData.ScripName <> "" Then
                cmnd.AddParameterToSQLCommand(SqlDbType.VarChar, "@Filter", stReqData.ScripName.Trim, ParameterDirection.Input)
            End If

            ' @Filter1 is added on every call, whether or not @Filter was.
            cmnd.AddParameterToSQLCommand(SqlDbType.Int, "@Filter1", stReqData.Filter1, ParameterDirection.Input)

            dtData = cmnd.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dtData) Then
                If dtData.Rows.Count > 0 Then
                    objResponse.bStatus = True
                    objResponse.Msg = ""
                    objResponse.oRetObject = dtData
                Else
                    objResponse.Msg = "No Data For M2M Report"
                End If
            Else
                objResponse.Msg = "Unable to get M2M Report"
            End If

            Return objResponse

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process M2M Report"}

        End Try
    End Function
    ''' <summary>
    ''' Returns delivery and intraday turnover data for a login. It follows the usual pattern:
    ''' bStatus True with the table for rows, False with a message for no rows or a Nothing table,
    ''' and a logged failure response on exception.
    ''' </summary>
    Function GetDeliveryIntradayTurnoverData(stReq As mdlStructures.ClientPosnRequest) As FuncResponse

        Try
            Dim objResponse As New FuncResponse
            Dim dtData As DataTable
            Dim cmnd As New ClassLibrary.clsADO

            objResponse.bStatus = False

            cmnd.BuildNewSQLCommand(mdlCommon.g_SP_PROC_DeliveryIntraday)
            cmnd.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)

            ' The login is the only input, so the result depends on how g_SP_PROC_DeliveryIntraday
            ' scopes the data by that login.
            dtData = cmnd.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dtData) Then
                If dtData.Rows.Count > 0 Then
                    objResponse.bStatus = True
                    objResponse.Msg = ""
                    objResponse.oRetObject = dtData
                Else
                    objResponse.Msg = "No Turn Over Data found"
                End If
            Else
                objResponse.Msg = "Unable to get Turn Over Data"
            End If

            Return objResponse

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Turn Over"}

        End Try
    End Function
    ''' <summary>
    ''' Returns the scrip-wise equity report rows for a login from
    ''' g_SP_PROC_JMCLScripWiseEquityReport. Outcomes are reported through bStatus and Msg in the
    ''' same way as the other summary methods.
    ''' </summary>
    Function GetJMClScripWiseEqtReData(stReq As mdlStructures.ClientPosnRequest) As FuncResponse

        Try
            Dim objResponse As New FuncResponse
            Dim dtData As DataTable
            Dim cmnd As New ClassLibrary.clsADO

            objResponse.bStatus = False

            cmnd.BuildNewSQLCommand(mdlCommon.g_SP_PROC_JMCLScripWiseEquityReport)
            cmnd.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)

            dtData = cmnd.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dtData) Then
                If dtData.Rows.Count > 0 Then
                    objResponse.bStatus = True
                    objResponse.Msg = ""
                    objResponse.oRetObject = dtData
                Else
                    objResponse.Msg = "No Clients Scrip Wise Data found"
                End If
            Else
                objResponse.Msg = "Unable to get Clients Scrip Wise Data"
            End If

            Return objResponse

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Clients Scrip Wise Report"}

        End Try
    End Function

    ''' <summary>
    ''' Returns margin report data for a login from g_SP_PROC_JMMarginReportI. A non-empty table
    ''' comes back in oRetObject. Zero rows or a Nothing table leave bStatus False with different
    ''' messages, and an exception gives the "Failed to Process Margin Report I" response.
    ''' </summary>
    Function GetJMMarginReportIData(stReq As mdlStructures.ClientPosnRequest) As FuncResponse

        Try
            Dim objResponse As New FuncResponse
            Dim dtData As DataTable
            Dim cmnd As New ClassLibrary.clsADO

            objResponse.bStatus = False

            cmnd.BuildNewSQLCommand(mdlCommon.g_SP_PROC_JMMarginReportI)
            cmnd.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)
            dtData = cmnd.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dtData) Then
                If dtData.Rows.Count > 0 Then
                    objResponse.bStatus = True
                    objResponse.Msg = ""
                    objResponse.oRetObject = dtData
                Else
                    objResponse.Msg = "Margin Report Data Not found"
                End If
            Else
                objResponse.Msg = "Unable to get Margin Report Data"
            End If

            Return objResponse

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Margin Report I"}

        End Try
    End Function
End Class
