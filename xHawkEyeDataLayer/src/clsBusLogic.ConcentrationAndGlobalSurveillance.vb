' Runs report and status queries for position, margin, concentration and surveillance screens
' against the database at the inherited ConnectionString. Every method builds its own clsADO, so
' calls share nothing beyond that connection string and the inherited ErrorLog. Stored-procedure
' calls follow one order: BuildNewSQLCommand names the procedure, AddParameterToSQLCommand adds
' inputs, then GetDataTableFromSP or ExecuteStoredProcedure runs it. The remaining methods pass
' inline SQL text to GetDataTable. Results come back as a FuncResponse, True only after a
' successful run (with rows, for fetches), or as the raw DataTable; exceptions are logged and
' become a failed response or Nothing.
Imports ClassLibrary
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.clsADO
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlStructure
Partial Public Class clsBusLogic
    Inherits clsLimit

    ''' <summary>
    ''' Lists ledger-balance object names from the DBLOG database as a plain table. On any exception
    ''' the error is logged and Nothing is returned, so callers must handle Nothing as well as an
    ''' empty table.
    ''' </summary>
    Public Function GetLedgerBalDate(stDtDetails As ClientPosnRequest) As DataTable
        Try
            Dim objclsADO As New clsADO
            Dim dt As New DataTable
            Dim sFilter As String = ""
            ' LIKE with % on both sides matches LedgerBalances anywhere in an object name, and
            ' Right(Name,6) keeps only the last six characters, so an object named exactly
            ' LedgerBalances comes back as lances. SrNo is the constant 1 on every row, so it does
            ' not number the rows.
            Dim query As String = "select 1 SrNo, Right(Name,6) Name from DBLOG.sys.objects where name like '%LedgerBalances%'"
            dt = objclsADO.GetDataTable(query, ConnectionString)
            objclsADO = Nothing
            Return dt
        Catch ex As Exception
            ErrorLog(ex)
            Dim objFunResp As New FuncResponse
            objFunResp.bStatus = False
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Fetches the MTM summary for a login through a stored procedure whose name comes from a
    ''' shared constant. The table is attached only when it has at least one row; an empty result, a
    ''' Nothing result and an exception each get their own message.
    ''' </summary>
    Public Function GetMTMReportSummary(ReqStru As ClientPosnRequest, sClientType As String) As FuncResponse
        Try
            Dim objFunResp As New FuncResponse
            objFunResp.bStatus = False
            Dim objCADO As New clsADO()
            objCADO.BuildNewSQLCommand(g_SP_PROC_MTMSummaryReport)
            ' Trim runs before the call, so a Nothing LoginID throws here and falls to the Catch,
            ' producing the failed response without reaching the database; the same holds in every
            ' method that trims LoginID.
            objCADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim(), ParameterDirection.Input)
            ' Filter is sent as VarChar here, while GetCombineMargin sends the same field as Int
            ' and GetGlobalSurvDetails as SmallInt, so its content must suit whichever procedure
            ' is called.
            objCADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@filter", ReqStru.Filter, ParameterDirection.Input)
            Dim objDT As DataTable = objCADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(objDT) Then
                ' Zero rows counts as a failure with a not-found message rather than an empty
                ' success, so callers that test only bStatus can tell an empty result from an
                ' error only through Msg.
                If objDT.Rows.Count >= 1 Then
                    objFunResp.bStatus = True
                    objFunResp.Msg = ""
                    objFunResp.oRetObject = objDT
                Else
                    objFunResp.Msg = "No MTM Report Summary found"
                End If
            Else
                objFunResp.Msg = "Unable to get MTM Report Summary"
            End If
            Return objFunResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process MTM Report Summary"}
        End Try
    End Function

    ''' <summary>
    ''' Same shape as GetMTMReportSummary, but for the client summary procedure named by a shared
    ''' constant.
    ''' </summary>
    Public Function GetClientSummaryNew(ReqStru As ClientPosnRequest, sClientType As String) As FuncResponse
        Try
            Dim objFunResp As New FuncResponse
            objFunResp.bStatus = False
            Dim objCADO As New clsADO()
            objCADO.BuildNewSQLCommand(g_SP_PROC_ClientSummaryNew)
            objCADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim(), ParameterDirection.Input)
            ' The @filter parameter is filled from Series, not Filter, so callers must put the
            ' filter value in Series for this report.
            objCADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@filter", ReqStru.Series, ParameterDirection.Input)
            Dim objDT As DataTable = objCADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(objDT) Then
                If objDT.Rows.Count >= 1 Then
                    objFunResp.bStatus = True
                    objFunResp.Msg = ""
                    objFunResp.oRetObject = objDT
                Else
                    objFunResp.Msg = "No Client Summary found"
                End If
            Else
                objFunResp.Msg = "Unable to get client Summary"
            End If
            Return objFunResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process Client Summary"}
        End Try
    End Function

    ''' <summary>
    ''' Runs the client-wise scrip-wise portfolio procedure with amount and percent thresholds and
    ''' wraps the rows in a FuncResponse, failing when none come back.
    ''' </summary>
    Public Function GetScripConcentrationReport(stClientWisePosition As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As FuncResponse
        Try
            Dim objFunResp As New FuncResponse
            objFunResp.bStatus = False
            Dim objclsADO As New clsADO
            objclsADO.BuildNewSQLCommand(g_SP_PROC_ClientWiseScripWisePortFolio)
            objclsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClientWisePosition.LoginID.Trim(), ParameterDirection.Input)
            ' ClientCode carries a scrip code here. In Visual Basic a Nothing string compares
            ' equal to an empty string, so both Nothing and empty skip this parameter, and the
            ' procedure then receives no @Scrip from this call.
            If stClientWisePosition.ClientCode <> "" Then
                objclsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Scrip", stClientWisePosition.ClientCode, ParameterDirection.Input)
            End If
            ' Both thresholds are added whether or not @Scrip was, and both are declared Int.
            objclsADO.AddParameterToSQLCommand(SqlDbType.Int, "@Amt", stClientWisePosition.Amt, ParameterDirection.Input)
            objclsADO.AddParameterToSQLCommand(SqlDbType.Int, "@percent", stClientWisePosition.percent, ParameterDirection.Input)
            Dim objDT As DataTable = objclsADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(objDT) Then
                If objDT.Rows.Count >= 1 Then
                    objFunResp.bStatus = True
                    objFunResp.Msg = ""
                    objFunResp.oRetObject = objDT
                Else
                    objFunResp.Msg = "No Data Found for Scrip Concentration Report"
                End If
            Else
                objFunResp.Msg = "Unable to get Data for Scrip Concentration Report"
            End If
            Return objFunResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process Scrip Concentration Report"}
        End Try
    End Function
    ''' <summary>
    ''' Triggers the scrip concentration processing procedure for a login without reading any rows
    ''' back.
    ''' </summary>
    Public Function ProcessScripConcentrationReport(stClientWisePosition As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As FuncResponse
        Try
            Dim objFunResp As New FuncResponse
            objFunResp.bStatus = False
            Dim objclsADO As New clsADO
            objclsADO.BuildNewSQLCommand("Proc_ProcessScripConcentration")
            objclsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClientWisePosition.LoginID.Trim(), ParameterDirection.Input)
            ' Success is reported as soon as ExecuteStoredProcedure returns without throwing; no
            ' row count or result is checked, and any exception it raises becomes the Error in
            ' Scrip Concentration Process response.
            objclsADO.ExecuteStoredProcedure(ConnectionString, Nothing)
            objFunResp.bStatus = True
            objFunResp.Msg = "Scrip Concentration Process Done."
            Return objFunResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = "Error in Scrip Concentration Process"}
        End Try
    End Function
    ''' <summary>
    ''' Runs the Ven scrip concentration procedure with the same inputs as
    ''' GetScripConcentrationReport but returns the table itself rather than a FuncResponse.
    ''' </summary>
    Public Function getVenScripConc(ReqStru As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As DataTable
        Try
            Dim objFunResp As New FuncResponse
            Dim objCADO As New clsADO
            Dim ClientDetails As New stClientDetails

            objCADO.BuildNewSQLCommand("Proc_VenScripConcentration")
            objCADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim(), ParameterDirection.Input)

            ' Same rule as the portfolio report: a Nothing or empty ClientCode leaves @Scrip out.
            If (ReqStru.ClientCode <> "") Then
                objCADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Scrip", ReqStru.ClientCode, ParameterDirection.Input)
            End If
            objCADO.AddParameterToSQLCommand(SqlDbType.Int, "@Amt", ReqStru.Amt, ParameterDirection.Input)
            objCADO.AddParameterToSQLCommand(SqlDbType.Int, "@percent", ReqStru.percent, ParameterDirection.Input)
            Dim objDT As DataTable = objCADO.GetDataTableFromSP(ConnectionString)
            objFunResp.bStatus = False

            If Not IsNothing(objDT) Then
                If objDT.Rows.Count >= 1 Then
                    objFunResp.bStatus = True
                    objFunResp.Msg = ""
                    objFunResp.oRetObject = objDT
                Else
                    objFunResp.Msg = "No Data Found for Scrip Concentration Report"
                End If
            Else
                objFunResp.Msg = "Unable to get Data for Scrip Concentration Report"
            End If
            objCADO = Nothing
            ' The table is returned as fetched, so callers may get Nothing (from the fetch or
            ' after an exception) or a table with zero rows, and must check for both.
            Return objDT
        Catch ex As Exception
            ErrorLog(ex)
            Dim objFunResp As New FuncResponse
            objFunResp.bStatus = False
            objFunResp.Msg = "Failed to Process Scrip Concentration Report"
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Fetches the combined margin report from Proc_XtremOnlineReport and wraps it like the other
    ''' summaries, with the message No Data when the table is empty.
    ''' </summary>
    Public Function GetCombineMargin(ReqStru As ClientPosnRequest, sClientType As String) As FuncResponse
        Try
            Dim objFunResp As New FuncResponse
            objFunResp.bStatus = False
            Dim objCADO As New clsADO()
            objCADO.BuildNewSQLCommand("Proc_XtremOnlineReport")
            objCADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim(), ParameterDirection.Input)
            objCADO.AddParameterToSQLCommand(SqlDbType.Int, "@Filter", ReqStru.Filter, ParameterDirection.Input)
            Dim objDT As DataTable = objCADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(objDT) Then
                If objDT.Rows.Count >= 1 Then
                    objFunResp.bStatus = True
                    objFunResp.Msg = ""
                    objFunResp.oRetObject = objDT
                Else
                    objFunResp.Msg = "No Data"
                End If
            Else
                objFunResp.Msg = "Unable to get Combine Margin Data"
            End If
            Return objFunResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process Combine Margin Data"}
        End Try
    End Function
    ''' <summary>
    ''' Returns the latest Datadt logged for the pledge process as a one-column table inside a
    ''' FuncResponse.
    ''' </summary>
    Public Function GetPledgeStatus(ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim objFunResp As New FuncResponse
            objFunResp.bStatus = False
            Dim objCADO As New clsADO
            Dim dt As DataTable
            ' MAX without GROUP BY always yields exactly one row, even when no PledgeProcess entry
            ' exists; then the value is DBNull, so a True bStatus does not prove a date was found
            ' and callers must test the cell for DBNull.
            Dim query As String = "SELECT max(Datadt) FROM XtremLog WHERE LogName = 'PledgeProcess'"
            dt = objCADO.GetDataTable(query, ConnectionString)
            dt.TableName = "XtremLog"
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    objFunResp.bStatus = True
                    objFunResp.Msg = ""
                    objFunResp.oRetObject = dt
                End If
            End If
            ' No Msg is set on the failure path here, so callers should rely on bStatus alone.
            Return objFunResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False}
        End Try
    End Function

    ''' <summary>
    ''' Returns the latest Datadt for each of two maal phodo process logs inside a FuncResponse.
    ''' </summary>
    Public Function GetMaalPhodoStatus(ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim objFunResp As New FuncResponse
            objFunResp.bStatus = False
            Dim objCADO As New clsADO
            Dim dt As DataTable
            ' GROUP BY gives one row per log name that has entries, so the table holds zero, one
            ' or two rows. LogName itself is not selected, so rows are told apart only by position
            ' under the descending LogName order, and if one log is missing the other moves into
            ' the first row.
            Dim query As String = "SELECT max(Datadt) FROM XtremLog WHERE LogName IN ('Proc_MaalPhodoClientData_E', 'Proc_MaalPhodo_Process_T7_E') GROUP BY LogName Order By LogName desc"
            dt = objCADO.GetDataTable(query, ConnectionString)
            dt.TableName = "XtremLog"
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    objFunResp.bStatus = True
                    objFunResp.Msg = ""
                    objFunResp.oRetObject = dt
                End If
            End If
            Return objFunResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False}
        End Try
    End Function

    ''' <summary>
    ''' Returns at most seven Segment and SegmentName rows from segmentmaster as a plain DataTable,
    ''' or Nothing after a logged exception.
    ''' </summary>
    Public Function GetWelvinorAnalysis(stDtDetails As ClientPosnRequest) As DataTable
        Try
            Dim objclsADO As New clsADO
            Dim dt As New DataTable
            Dim sFilter As String = ""
            Dim query As String = "SELECT TOP (7) Segment, SegmentName FROM segmentmaster WTIH(NOLOCK)"
            dt = objclsADO.GetDataTable(query, ConnectionString)
            objclsADO = Nothing
            Return dt
        Catch ex As Exception
            ErrorLog(ex)
            Dim objFunResp As New FuncResponse
            objFunResp.bStatus = False
            objFunResp.Msg = "Failed to Process Analysis Report Data"
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Runs Proc_PledgeReportV for a login and hands back its table directly; an empty table is
    ''' returned as is, while a Nothing fetch or an exception returns Nothing.
    ''' </summary>
    Public Function GetWelvinorAnalysisDetails(stDtDetails As ClientPosnRequest) As DataTable
        Try
            Dim objCADO As New clsADO
            Dim dtAnalysis As New DataTable
            Dim sFilter As String = ""
            Dim sSegments As String = ""

            objCADO.BuildNewSQLCommand("Proc_PledgeReportV")
            objCADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim(), ParameterDirection.Input)
            Dim objDT As DataTable = objCADO.GetDataTableFromSP(ConnectionString)
            If Not (IsNothing(objDT)) Then
                Return objDT
            End If
            Return Nothing
        Catch ex As Exception
            ErrorLog(ex)
            Dim objFunResp As New FuncResponse
            objFunResp.bStatus = False
            objFunResp.Msg = "Failed to Process Analysis Report"
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Fetches the anti-money-laundering report for a login; success requires at least one row, as
    ''' in the other summaries.
    ''' </summary>
    Public Function GetAntimoneyLaundering(ReqStru As ClientPosnRequest, sClientType As String) As FuncResponse
        Try
            Dim objFunResp As New FuncResponse
            objFunResp.bStatus = False
            Dim objCADO As New clsADO()
            objCADO.BuildNewSQLCommand("Proc_AntimoneyLaundering")
            objCADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim(), ParameterDirection.Input)
            Dim objDT As DataTable = objCADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(objDT) Then
                If objDT.Rows.Count >= 1 Then
                    objFunResp.bStatus = True
                    objFunResp.Msg = ""
                    objFunResp.oRetObject = objDT
                Else
                    objFunResp.Msg = "No Data found"
                End If
            Else
                objFunResp.Msg = "Unable to get Data"
            End If
            Return objFunResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process Data"}
        End Try
    End Function

    ''' <summary>
    ''' Fetches net positions for one client code. The code is passed untrimmed, unlike LoginID
    ''' elsewhere, so any surrounding spaces reach the procedure.
    ''' </summary>
    Public Function GetNetPosition(ByVal ClientCode As String) As FuncResponse
        Try
            Dim objFunResp As New FuncResponse
            objFunResp.bStatus = False
            Dim objCADO As New clsADO()
            objCADO.BuildNewSQLCommand("Proc_GetNetPosition")
            objCADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", ClientCode, ParameterDirection.Input)
            Dim objDT As DataTable = objCADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(objDT) Then
                If objDT.Rows.Count >= 1 Then
                    objFunResp.bStatus = True
                    objFunResp.Msg = ""
                    objFunResp.oRetObject = objDT
                Else
                    objFunResp.Msg = "No Data For Long Short Report"
                End If
            Else
                objFunResp.Msg = "Unable to Get Long Short Report"
            End If
            Return objFunResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process For Long Short Report"}
        End Try
    End Function
    ''' <summary>
    ''' Looks up details for one scrip code through Proc_GetScripDetails, passing the code
    ''' untrimmed, and wraps the rows the same way as GetNetPosition, with the same message texts.
    ''' </summary>
    Public Function GetScripMasterDetails(ByVal Scripcode As String) As FuncResponse
        Try
            Dim objFunResp As New FuncResponse
            objFunResp.bStatus = False
            Dim objCADO As New clsADO()
            objCADO.BuildNewSQLCommand("Proc_GetScripDetails")
            objCADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripCode", Scripcode, ParameterDirection.Input)
            Dim objDT As DataTable = objCADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(objDT) Then
                If objDT.Rows.Count >= 1 Then
                    objFunResp.bStatus = True
                    objFunResp.Msg = ""
                    objFunResp.oRetObject = objDT
                Else
                    objFunResp.Msg = "No Data For Long Short Report"
                End If
            Else
                objFunResp.Msg = "Unable to Get Long Short Report"
            End If
            Return objFunResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process For Long Short Report"}
        End Try
    End Function

    ''' <summary>
    ''' Fetches the global surveillance portfolio summary for a login through Proc_CDispPortfolio;
    ''' GetGlobalSurvDetails calls the related details procedure and returns a raw table instead.
    ''' </summary>
    Public Function GetGlobalSurvData(ByVal LoginID As String) As FuncResponse
        Try
            Dim objFunResp As New FuncResponse
            objFunResp.bStatus = False
            Dim objCADO As New clsADO()
            objCADO.BuildNewSQLCommand("Proc_CDispPortfolio")
            objCADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", LoginID.Trim(), ParameterDirection.Input)
            Dim objDT As DataTable = objCADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(objDT) Then
                If objDT.Rows.Count >= 1 Then
                    objFunResp.bStatus = True
                    objFunResp.Msg = ""
                    objFunResp.oRetObject = objDT
                Else
                    objFunResp.Msg = "No Data For Global Surveillance Report"
                End If
            Else
                objFunResp.Msg = "Unable to Get Global Surveillance Report"
            End If
            Return objFunResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process For Global Surveillance Report"}
        End Try
    End Function

    ''' <summary>
    ''' Fetches the Meltelor RMS report for a login; GetMeltelorRMSDetails also takes a client code
    ''' and returns a raw table.
    ''' </summary>
    Public Function GetMeltelorRMSData(ByVal LoginID As String) As FuncResponse
        Try
            Dim objFunResp As New FuncResponse
            objFunResp.bStatus = False
            Dim objCADO As New clsADO()
            objCADO.BuildNewSQLCommand("Proc_MeltelorRMSReport")
            objCADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", LoginID.Trim(), ParameterDirection.Input)
            Dim objDT As DataTable = objCADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(objDT) Then
                If objDT.Rows.Count >= 1 Then
                    objFunResp.bStatus = True
                    objFunResp.Msg = ""
                    objFunResp.oRetObject = objDT
                Else
                    objFunResp.Msg = "No Data For Meltelor RMS Report"
                End If
            Else
                objFunResp.Msg = "Unable to Get Meltelor RMS Report"
            End If
            Return objFunResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process For Meltelor RMS Report"}
        End Try
    End Function

    ''' <summary>
    ''' Reads customer master rows for one client code, passed untrimmed.
    ''' </summary>
    Public Function GetCustomerData(ByVal ClientCode As String) As FuncResponse
        Try
            Dim objFunResp As New FuncResponse
            objFunResp.bStatus = False
            Dim objCADO As New clsADO()
            objCADO.BuildNewSQLCommand("Proc_FetchCustomerMaster")
            objCADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", ClientCode, ParameterDirection.Input)
            Dim objDT As DataTable = objCADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(objDT) Then
                If objDT.Rows.Count >= 1 Then
                    objFunResp.bStatus = True
                    objFunResp.Msg = ""
                    objFunResp.oRetObject = objDT
                Else
                    ' The client code is appended to each message; with the & operator a Nothing
                    ' code contributes an empty string, so the message still builds.
                    objFunResp.Msg = "No Data For :" & ClientCode
                End If
            Else
                objFunResp.Msg = "Unable to Get Data for :" & ClientCode
            End If
            Return objFunResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process Data For :" & ClientCode}
        End Try
    End Function

    ''' <summary>
    ''' Fetches Meltelor RMS details for one login and client and returns the table itself, which
    ''' may be Nothing or empty.
    ''' </summary>
    Public Function GetMeltelorRMSDetails(ReqStru As ClientPosnRequest) As DataTable

        Try
            Dim objFunResp As New FuncResponse
            Dim objCADO As New clsADO
            Dim objClientDetails As New stClientDetails

            objCADO.BuildNewSQLCommand("Proc_MeltelorRMSDetails")
            objCADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim(), ParameterDirection.Input)
            ' ClientCode is trimmed here, so unlike the optional scrip filters it must not be
            ' Nothing; a Nothing value throws, is logged, and the method returns Nothing.
            objCADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", ReqStru.ClientCode.Trim(), ParameterDirection.Input)

            Dim objDT As DataTable = objCADO.GetDataTableFromSP(ConnectionString)
            objFunResp.bStatus = False

            If Not IsNothing(objDT) Then
                If objDT.Rows.Count >= 1 Then
                    objFunResp.bStatus = True
                    objFunResp.Msg = ""
                    objFunResp.oRetObject = objDT
                Else
                    objFunResp.Msg = " Meltelor RMS Details Not found "
                End If
            Else
                objFunResp.Msg = " Unable to get Meltelor RMS Details Report "
            End If
            objCADO = Nothing

            Return objDT
        Catch ex As Exception
            ErrorLog(ex)
            Dim objFunResp As New FuncResponse
            objFunResp.bStatus = False
            objFunResp.Msg = " Failed to Process Meltelor RMS Details "
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Fetches global surveillance detail rows for a login and filter, returning the raw table or
    ''' Nothing.
    ''' </summary>
    Public Function GetGlobalSurvDetails(ReqStru As ClientPosnRequest) As DataTable

        Try
            Dim objFunResp As New FuncResponse
            Dim objCADO As New clsADO
            Dim objClientDetails As New stClientDetails

            objCADO.BuildNewSQLCommand("Proc_CDispPortfolioDetails")
            objCADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim(), ParameterDirection.Input)
            ' Filter is declared SmallInt here, so its value must fit that SQL type's range of
            ' -32768 to 32767.
            objCADO.AddParameterToSQLCommand(SqlDbType.SmallInt, "@Filter", ReqStru.Filter, ParameterDirection.Input)

            Dim objDT As DataTable = objCADO.GetDataTableFromSP(ConnectionString)
            objFunResp.bStatus = False

            If Not IsNothing(objDT) Then
                If objDT.Rows.Count >= 1 Then
                    objFunResp.bStatus = True
                    objFunResp.Msg = ""
                    objFunResp.oRetObject = objDT
                Else
                    objFunResp.Msg = " Global Surveillance Details Not found "
                End If
            Else
                objFunResp.Msg = " Unable to get Global Surveillance Details Report "
            End If
            objCADO = Nothing

            Return objDT
        Catch ex As Exception
            ErrorLog(ex)
            Dim objFunResp As New FuncResponse
            objFunResp.bStatus = False
            objFunResp.Msg = " Failed to Process Global Surveillance Details "
            Return Nothing
        End Try
    End Function

End Class
