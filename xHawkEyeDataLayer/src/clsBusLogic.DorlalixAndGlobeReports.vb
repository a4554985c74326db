' Reporting methods of clsBusLogic, each of which runs one stored procedure and returns the result
' as a FuncResponse. Each method creates its own clsADO command from a procedure name, adds typed
' input parameters taken from the request structure, and reads one DataTable using the class's
' ConnectionString. The table is then mapped to one of three outcomes. A Nothing table gives
' bStatus False with an "Unable" message. An empty table gives bStatus False with a "not found"
' message. A table with rows gives bStatus True, an empty Msg and the table in oRetObject. Any
' exception goes to ErrorLog and becomes a new failure response, so callers get a response object
' from these methods rather than an exception. The methods keep no fields of their own between
' calls, so the order in which they are called does not matter to this code.
Imports ClassLibrary.clsADO
Imports System.Security.Cryptography
Imports xHawkEyeStructures
Imports ClassLibrary
Imports UTIL


Partial Public Class clsBusLogic
    Inherits clsLimit

    Public Function GetDorlalixCombinedReportIIData(ReqStru As ClientPosnRequest) As mdlStructure.FuncResponse
        Try

            Dim sql As String = ""
            Dim DS As DataTable
            Dim sqlAdoNew As New ClassLibrary.clsADO
            Dim stResponse As New FuncResponse

            ' The procedure name is a literal here, while the other methods use a g_SP_ value, so
            ' renaming the procedure means editing this call.
            sqlAdoNew.BuildNewSQLCommand("PROC_Dorlalix_CombinedReportIITestingthreaddcurr")

            ' Trim is called on LoginID, ClientCode and Segment. If any of them is Nothing, it
            ' raises NullReferenceException before the command runs, and the Catch below turns
            ' that into the generic failure response rather than a not-found message.
            sqlAdoNew.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, ParameterDirection.Input)
            sqlAdoNew.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", ReqStru.ClientCode.Trim, ParameterDirection.Input)
            sqlAdoNew.AddParameterToSQLCommand(SqlDbType.Int, "@Type", ReqStru.DataWithZero, ParameterDirection.Input)
            sqlAdoNew.AddParameterToSQLCommand(SqlDbType.Int, "@Filter", ReqStru.Filter, ParameterDirection.Input)
            sqlAdoNew.AddParameterToSQLCommand(SqlDbType.Int, "@TradeToday", ReqStru.Filter1, ParameterDirection.Input)
            sqlAdoNew.AddParameterToSQLCommand(SqlDbType.Int, "@Percent", ReqStru.percent, ParameterDirection.Input)
            sqlAdoNew.AddParameterToSQLCommand(SqlDbType.VarChar, "@GroupId", ReqStru.Segment.Trim, ParameterDirection.Input)
            sqlAdoNew.AddParameterToSQLCommand(SqlDbType.Int, "@Coll", ReqStru.Eth, ParameterDirection.Input)


            ' GetDataTableFromSP runs the command on ConnectionString. The checks below treat a
            ' Nothing return and a zero-row table as two different failures, so callers can tell
            ' an empty result from one that could not be read.
            DS = sqlAdoNew.GetDataTableFromSP(ConnectionString)

            ' Failure is set as the starting outcome so that the Nothing branch, which assigns
            ' only Msg, still reports bStatus False.
            stResponse.bStatus = False

            If Not IsNothing(DS) Then
                ' Not Count < 1 is the same test as Count >= 1. A table with 0 rows takes the
                ' not-found branch, while a table with 1 or more rows marks success.
                If Not DS.Rows.Count < 1 Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    ' The DataTable reference is handed over directly, so the caller works on the
                    ' same object GetDataTableFromSP returned.
                    stResponse.oRetObject = DS
                Else
                    stResponse.bStatus = False
                    stResponse.Msg = "Combined Report II Data not found "
                End If
            Else
                ' Reached when GetDataTableFromSP returns Nothing. bStatus keeps the False value
                ' assigned before the checks.
                stResponse.Msg = " Unable to get Combined II Report Data "
            End If

            Return stResponse
        Catch ex As Exception
            ' The exception is logged and then dropped. The caller sees only bStatus False and a
            ' fixed message, so the error details are available only through ErrorLog.
            ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Combined Report Data "}
        End Try
    End Function
    ''' <summary>
    ''' Follows the same flow as GetDorlalixCombinedReportIIData, but uses the procedure in
    ''' g_SP_PROC_Dorlalix_CombinedReportIInew and sends three parameters. Its messages match the
    ''' other combined report method word for word, so Msg alone does not show which of the two ran.
    ''' </summary>
    Public Function GetDorlalixCombinedReportIINewData(ReqStru As ClientPosnRequest) As mdlStructure.FuncResponse
        Try

            Dim sql As String = ""
            Dim DS As DataTable
            Dim sqlAdoNew As New ClassLibrary.clsADO
            Dim stResponse As New FuncResponse

            sqlAdoNew.BuildNewSQLCommand(g_SP_PROC_Dorlalix_CombinedReportIInew)

            sqlAdoNew.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, ParameterDirection.Input)
            ' DP and Filter1 go in as Int parameters, @DP and @Sh, with no conversion here. Only
            ' LoginID is trimmed, so only a Nothing LoginID throws in this method.
            sqlAdoNew.AddParameterToSQLCommand(SqlDbType.Int, "@DP", ReqStru.DP, ParameterDirection.Input)
            sqlAdoNew.AddParameterToSQLCommand(SqlDbType.Int, "@Sh", ReqStru.Filter1, ParameterDirection.Input)

            DS = sqlAdoNew.GetDataTableFromSP(ConnectionString)

            stResponse.bStatus = False

            If Not IsNothing(DS) Then
                If Not DS.Rows.Count < 1 Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = DS
                Else
                    stResponse.bStatus = False
                    stResponse.Msg = "Combined Report II Data not found "
                End If
            Else
                stResponse.Msg = " Unable to get Combined II Report Data "
            End If

            Return stResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Combined Report Data "}
        End Try
    End Function
    ''' <summary>
    ''' The request argument is accepted, but none of its fields are sent. The opening summary
    ''' procedure runs with no parameters, so the request contents have no effect on the call.
    ''' </summary>
    Public Function GetOpeningBalSummaryData(ReqStru As stAllSegClientPosnDataRequest) As mdlStructure.FuncResponse
        Try

            Dim sql As String = ""
            Dim DS As DataTable
            Dim sqlAdoNew As New ClassLibrary.clsADO
            Dim stResponse As New FuncResponse

            sqlAdoNew.BuildNewSQLCommand(g_SP_Proc_OpeningBellSummary)
            DS = sqlAdoNew.GetDataTableFromSP(ConnectionString)

            stResponse.bStatus = False

            If Not IsNothing(DS) Then
                If Not DS.Rows.Count < 1 Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = DS
                Else
                    stResponse.bStatus = False
                    stResponse.Msg = "Opening Balance Summary Data not found "
                End If
            Else
                stResponse.Msg = " Unable to get Opening Balance Summary Data "
            End If

            Return stResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Opening Balance Summary Data "}
        End Try
    End Function
    ''' <summary>
    ''' Sends only the trimmed LoginID to the real time risk procedure. A Nothing LoginID therefore
    ''' ends in the Catch branch rather than in either message below.
    ''' </summary>
    Public Function GetRealTimeRiskReport(ReqStru As ClientPositionDataRequest) As mdlStructure.FuncResponse
        Try

            Dim sql As String = ""
            Dim DS As DataTable
            Dim sqlAdoNew As New ClassLibrary.clsADO
            Dim stResponse As New FuncResponse

            sqlAdoNew.BuildNewSQLCommand(g_SP_Proc_RealTimeRiskReport)

            sqlAdoNew.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, ParameterDirection.Input)
            DS = sqlAdoNew.GetDataTableFromSP(ConnectionString)

            stResponse.bStatus = False

            If Not IsNothing(DS) Then
                If Not DS.Rows.Count < 1 Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = DS
                Else
                    stResponse.bStatus = False
                    stResponse.Msg = "Real Time Risk Report Data not found "
                End If
            Else
                stResponse.Msg = " Unable to get Real Time Risk Report Data "
            End If

            Return stResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Real Time Data "}
        End Try
    End Function
    Public Function GetDayEndSMSSummaryData(ReqStru As stAllSegClientPosnDataRequest) As mdlStructure.FuncResponse
        Try

            Dim sql As String = ""
            Dim DS As DataTable
            Dim sqlAdoNew As New ClassLibrary.clsADO
            Dim stResponse As New FuncResponse

            sqlAdoNew.BuildNewSQLCommand(g_SP_Proc_ALLClientSMS)

            sqlAdoNew.AddParameterToSQLCommand(SqlDbType.SmallInt, "@ClientType", ReqStru.iOnLineOffLine, ParameterDirection.Input)
            ' Segment is trimmed, so a Nothing Segment throws here and ends in the Catch's failure
            ' response.
            sqlAdoNew.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", ReqStru.Segment.Trim, ParameterDirection.Input)
            DS = sqlAdoNew.GetDataTableFromSP(ConnectionString)

            stResponse.bStatus = False

            If Not IsNothing(DS) Then
                If Not DS.Rows.Count < 1 Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = DS
                Else
                    stResponse.bStatus = False
                    stResponse.Msg = "Day End SMS Summary Data not found "
                End If
            Else
                stResponse.Msg = " Unable to get Day End SMS Summary Data "
            End If

            Return stResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Day End SMS Summary Data "}
        End Try
    End Function
    ''' <summary>
    ''' Same shape as GetDayEndSMSSummaryData, with the same two parameters, SmallInt type and
    ''' messages. Only the procedure named by g_SP_PROC_Ven_NakedSellSMSReport differs, so Msg alone
    ''' cannot tell the two apart.
    ''' </summary>
    Public Function GetVenSMSSummaryData(ReqStru As stAllSegClientPosnDataRequest) As mdlStructure.FuncResponse
        Try

            Dim sql As String = ""
            Dim DS As DataTable
            Dim sqlAdoNew As New ClassLibrary.clsADO
            Dim stResponse As New FuncResponse

            sqlAdoNew.BuildNewSQLCommand(g_SP_PROC_Ven_NakedSellSMSReport)

            sqlAdoNew.AddParameterToSQLCommand(SqlDbType.SmallInt, "@ClientType", ReqStru.iOnLineOffLine, ParameterDirection.Input)
            sqlAdoNew.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", ReqStru.Segment.Trim, ParameterDirection.Input)
            DS = sqlAdoNew.GetDataTableFromSP(ConnectionString)

            stResponse.bStatus = False

            If Not IsNothing(DS) Then
                If Not DS.Rows.Count < 1 Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = DS
                Else
                    stResponse.bStatus = False
                    stResponse.Msg = "Day End SMS Summary Data not found "
                End If
            Else
                stResponse.Msg = " Unable to get Day End SMS Summary Data "
            End If

            Return stResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Day End SMS Summary Data "}
        End Try
    End Function
    Public Function GetConsortiumDetailReportData(ByVal sReqStruct As ClientPosnRequest) As mdlStructure.FuncResponse
        Try
            Dim stResponse As New FuncResponse
            ' bStatus is set False once here and not set again in the empty or Nothing branches,
            ' so both of those branches depend on this line to report failure.
            stResponse.bStatus = False
            Dim qDt As DataTable
            Dim sqlAdoNew As New ClassLibrary.clsADO
            sqlAdoNew.BuildNewSQLCommand(g_SP_PROC_Consortium_DetailReport)
            sqlAdoNew.AddParameterToSQLCommand(SqlDbType.Int, "@rad", sReqStruct.DataWithZero, ParameterDirection.Input)
            ' Series is sent as VarChar after Trim, so any numeric reading of it happens inside
            ' the procedure. A Nothing Series throws before the command runs.
            sqlAdoNew.AddParameterToSQLCommand(SqlDbType.VarChar, "@sM2MPerc", sReqStruct.Series.Trim, ParameterDirection.Input)
            sqlAdoNew.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", sReqStruct.ClientCode.Trim, ParameterDirection.Input)
            sqlAdoNew.AddParameterToSQLCommand(SqlDbType.VarChar, "@sLoginID", sReqStruct.LoginID.Trim, ParameterDirection.Input)
            qDt = sqlAdoNew.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(qDt) Then
                If Not qDt.Rows.Count < 1 Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = qDt
                Else
                    stResponse.Msg = "No Data For Detail Report"
                End If
            Else
                stResponse.Msg = "Unable to get Detail Report"
            End If
            Return stResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process M2M Report"}
        End Try
    End Function
    Public Function GetCONOverAllCashSummary(ByVal ReqStru As ClientPosnRequest) As mdlStructure.FuncResponse
        Try
            Dim stResponse As New FuncResponse
            stResponse.bStatus = False
            Dim qDt As DataTable
            Dim sqlAdoNew As New ClassLibrary.clsADO
            sqlAdoNew.BuildNewSQLCommand(g_SP_PROC_Consortium_CashSummary)
            sqlAdoNew.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", ReqStru.LoginID.Trim, ParameterDirection.Input)
            qDt = sqlAdoNew.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(qDt) Then
                If Not qDt.Rows.Count < 1 Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = qDt
                Else
                    stResponse.Msg = "No Data For Over All Cash Summary"
                End If
            Else
                stResponse.Msg = "Unable to get Over All Cash Summary"
            End If
            Return stResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Over All Cash Summary"}
        End Try
    End Function
    ''' <summary>
    ''' Unlike most methods here, LoginID is passed without Trim. Surrounding spaces reach the
    ''' procedure as given, and the value is not dereferenced in this method.
    ''' </summary>
    Public Function GetApprovedUnapproved(stSendReq As ClientPosnRequest) As mdlStructure.FuncResponse

        Dim strMsg As String = ""
        Try
            Dim stResponse As New FuncResponse
            Dim sApprovedUnapprovedReport As String = ""
            ' The procedure name is copied into a local before use. The command is still built
            ' from the value g_SP_PROC_ApprovedUnapprovedReport holds at call time.
            sApprovedUnapprovedReport = g_SP_PROC_ApprovedUnapprovedReport

            stResponse.bStatus = False
            Dim qDt As DataTable
            Dim sqlAdoNew As New ClassLibrary.clsADO
            sqlAdoNew.BuildNewSQLCommand(sApprovedUnapprovedReport)
            sqlAdoNew.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", stSendReq.LoginID, ParameterDirection.Input)
            qDt = sqlAdoNew.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(qDt) Then
                If Not qDt.Rows.Count < 1 Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = qDt
                Else
                    stResponse.Msg = "No Data For ApprovedUnapprovedReport "
                End If
            Else
                stResponse.Msg = "Unable to Get ApprovedUnapprovedReport "
            End If
            Return stResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process For ApprovedUnapprovedReport "}
        End Try
    End Function
    Public Function GetClientApprovedNonapprovedPosn(stSendReq As ClientPositionDataRequest) As mdlStructure.FuncResponse

        Dim strMsg As String = ""
        Try
            Dim stResponse As New FuncResponse
            Dim sApprovedUnapprovedposn As String = ""
            sApprovedUnapprovedposn = g_SP_PROC_ApprovedUnapprovedposn

            stResponse.bStatus = False
            Dim qDt As DataTable
            Dim sqlAdoNew As New ClassLibrary.clsADO
            sqlAdoNew.BuildNewSQLCommand(sApprovedUnapprovedposn)
            sqlAdoNew.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", stSendReq.LoginID, ParameterDirection.Input)
            sqlAdoNew.AddParameterToSQLCommand(SqlDbType.VarChar, "@Clientcode", stSendReq.ClientCode, ParameterDirection.Input)
            sqlAdoNew.AddParameterToSQLCommand(SqlDbType.Int, "@Filter", stSendReq.IsBod, ParameterDirection.Input)
            qDt = sqlAdoNew.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(qDt) Then
                If Not qDt.Rows.Count < 1 Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = qDt
                Else
                    stResponse.Msg = "No Data For ApprovedUnapprovedposn "
                End If
            Else
                stResponse.Msg = "Unable to Get ApprovedUnapprovedposn "
            End If
            ' Only one of the two branches above sets oRetObject, so callers should read it only
            ' when bStatus is True.
            Return stResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process For ApprovedUnapprovedposn "}
        End Try
    End Function
    Public Function GlobeExchDebtChkData(ByVal sCientType As ClientPosnRequest) As mdlStructure.FuncResponse
        Try
            Dim sqlAdoNew As clsADO
            Dim DS As DataTable
            Dim stResponse As New mdlStructure.FuncResponse

            ' The clsADO is declared and then created on a separate line. The effect is the same
            ' as the New-in-declaration style used above: one new command object per call.
            sqlAdoNew = New clsADO
            sqlAdoNew.BuildNewSQLCommand(g_SP_PROC_Globe_DebitCheck)

            sqlAdoNew.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", sCientType.LoginID.Trim, ParameterDirection.Input)
            DS = sqlAdoNew.GetDataTableFromSP(ConnectionString)

            stResponse.bStatus = False

            If Not IsNothing(DS) Then
                If Not DS.Rows.Count < 1 Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = DS
                Else
                    stResponse.bStatus = False
                    stResponse.Msg = " No Data found For Exchange Debit Check "
                End If
            Else
                stResponse.Msg = " Unable to get Exchange Debit Check details."
            End If

            Return stResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Exchange Debit Check details."}
        End Try
    End Function

    ''' <summary>
    ''' Returns the data its messages call Client Obligation Data. Only
    ''' g_SP_PROC_Globe_ClWiseObligation and the message text set it apart from
    ''' GlobeExchDebtChkData.
    ''' </summary>
    Public Function GlobeClWiseOblDetails(ByVal sCientType As ClientPosnRequest) As mdlStructure.FuncResponse
        Try
            Dim sqlAdoNew As clsADO
            Dim DS As DataTable
            Dim stResponse As New mdlStructure.FuncResponse

            sqlAdoNew = New clsADO
            sqlAdoNew.BuildNewSQLCommand(g_SP_PROC_Globe_ClWiseObligation)

            sqlAdoNew.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", sCientType.LoginID.Trim, ParameterDirection.Input)
            DS = sqlAdoNew.GetDataTableFromSP(ConnectionString)

            stResponse.bStatus = False

            If Not IsNothing(DS) Then
                If Not DS.Rows.Count < 1 Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = DS
                Else
                    stResponse.bStatus = False
                    stResponse.Msg = " Client Obligation Data not found "
                End If
            Else
                stResponse.Msg = " Unable to get Client Obligation Data."
            End If

            Return stResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process to get Client Obligation Data."}
        End Try
    End Function
    ''' <summary>
    ''' Same template as the Globe methods above, run against g_SP_PROC_Globe_ClLedgerSummary. An
    ''' empty table is reported as "Client Ledger Summary not found".
    ''' </summary>
    Public Function GlobeClLedgerSummary(ByVal sCientType As ClientPosnRequest) As mdlStructure.FuncResponse
        Try
            Dim sqlAdoNew As clsADO
            Dim DS As DataTable
            Dim stResponse As New mdlStructure.FuncResponse

            sqlAdoNew = New clsADO
            sqlAdoNew.BuildNewSQLCommand(g_SP_PROC_Globe_ClLedgerSummary)

            sqlAdoNew.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", sCientType.LoginID.Trim, ParameterDirection.Input)
            DS = sqlAdoNew.GetDataTableFromSP(ConnectionString)

            stResponse.bStatus = False

            If Not IsNothing(DS) Then
                If Not DS.Rows.Count < 1 Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = DS
                Else
                    stResponse.bStatus = False
                    stResponse.Msg = " Client Ledger Summary not found "
                End If
            Else
                stResponse.Msg = " Unable to get Client Ledger Summary Data."
            End If

            Return stResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process to get Client Ledger Summary Data."}
        End Try
    End Function
    Public Function GlobeStockPayoutReportData(ByVal sCientType As ClientPosnRequest) As mdlStructure.FuncResponse
        Try
            Dim sqlAdoNew As clsADO
            Dim DS As DataTable
            Dim stResponse As New mdlStructure.FuncResponse

            sqlAdoNew = New clsADO
            sqlAdoNew.BuildNewSQLCommand(g_SP_PROC_Globe_StockPayoutReport)

            sqlAdoNew.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", sCientType.LoginID.Trim, ParameterDirection.Input)
            DS = sqlAdoNew.GetDataTableFromSP(ConnectionString)

            stResponse.bStatus = False

            If Not IsNothing(DS) Then
                If Not DS.Rows.Count < 1 Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = DS
                Else
                    stResponse.bStatus = False
                    stResponse.Msg = " Stock Payout Report Data not found "
                End If
            Else
                stResponse.Msg = " Unable to get Stock Payout Report Data."
            End If

            Return stResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process to get Stock Payout Report Data."}
        End Try
    End Function
    Public Function GlobeCurrencyM2MSummaryData(ByVal stReqStru As ClientPosnRequest) As mdlStructure.FuncResponse
        Try
            Dim sqlAdoNew As clsADO
            Dim DS As DataTable
            Dim stResponse As New mdlStructure.FuncResponse

            sqlAdoNew = New clsADO
            sqlAdoNew.BuildNewSQLCommand(g_SP_PROC_Globe_CurrencyM2MSummary)

            sqlAdoNew.AddParameterToSQLCommand(SqlDbType.VarChar, "@sSegType", stReqStru.Segment.Trim, ParameterDirection.Input)
            sqlAdoNew.AddParameterToSQLCommand(SqlDbType.VarChar, "@sLoginID", stReqStru.LoginID.Trim, ParameterDirection.Input)
            DS = sqlAdoNew.GetDataTableFromSP(ConnectionString)

            stResponse.bStatus = False

            If Not IsNothing(DS) Then
                If Not DS.Rows.Count < 1 Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = DS
                Else
                    stResponse.bStatus = False
                    stResponse.Msg = " Currency M2M Summary Report Data not found "
                End If
            Else
                stResponse.Msg = " Unable to get Currency M2M Summary Report Data."
            End If

            Return stResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process to get Currency M2M Summary Report Data."}
        End Try
    End Function
    ''' <summary>
    ''' Takes stEVNOBEXDataRequest instead of a position request type. FilterOption is sent as
    ''' trimmed text and FilterType as Int, and the procedure interprets the two together.
    ''' </summary>
    Public Function ElmeVexMarginData(ByVal sCientType As stEVNOBEXDataRequest) As mdlStructure.FuncResponse
        Try
            Dim sqlAdoNew As clsADO
            Dim DS As DataTable
            Dim stResponse As New mdlStructure.FuncResponse

            sqlAdoNew = New clsADO
            sqlAdoNew.BuildNewSQLCommand(g_SP_PROC_ElmeVex_MarginData)

            sqlAdoNew.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", sCientType.LoginID.Trim, ParameterDirection.Input)
            ' A Nothing FilterOption throws at Trim, just as a Nothing LoginID does one line
            ' above, so both end in the failure response.
            sqlAdoNew.AddParameterToSQLCommand(SqlDbType.VarChar, "@FilterOption", sCientType.FilterOption.Trim, ParameterDirection.Input)
            sqlAdoNew.AddParameterToSQLCommand(SqlDbType.Int, "@FilterType", sCientType.FilterType, ParameterDirection.Input)
            DS = sqlAdoNew.GetDataTableFromSP(ConnectionString)
            ' Clearing the local only drops this method's reference to the command object. DS was
            ' already assigned, so the checks below still see the returned table.
            sqlAdoNew = Nothing
            stResponse.bStatus = False

            If Not IsNothing(DS) Then
                If Not DS.Rows.Count < 1 Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = DS
                Else
                    stResponse.bStatus = False
                    stResponse.Msg = " Margin Data not found "
                End If
            Else
                stResponse.Msg = " Unable to get Margin Data."
            End If

            Return stResponse
        Catch ex As Exception
            ' As in every method here, logging comes first and a new response is returned. No
            ' partly filled stResponse from the Try block reaches the caller.
            ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process to get Margin Data."}
        End Try
    End Function

End Class
