' Each public method runs one stored procedure against the inherited ConnectionString through a
' new clsADO instance and hands back the DataTable it produces. The caller's login ID is always
' sent, and some methods also send a client code, filter values or percentage and amount limits.
' There are two return shapes: some methods wrap the table in a FuncResponse whose bStatus and Msg
' describe the outcome, and others return the DataTable directly. Calls share no state beyond
' ConnectionString and ErrorLog, so they are independent and need no particular order. Exceptions
' are logged through ErrorLog and turned into a failure value instead of being raised to the
' caller.
Imports ClassLibrary
Imports System.Data.SqlClient
Imports xHawkEyeStructures
Imports TRACE = System.Diagnostics.Trace
Imports xHawkEyeStructures.mdlStructures

Partial Public Class clsBusLogic
    Inherits clsLimit
#Region "Public Methods"
    ''' <summary>
    ''' Sends the login ID, amount limit, percentage and filter to the procedure named by
    ''' g_SP_Proc_GetPledgeReportII. The FuncResponse has bStatus True only when at least one row
    ''' comes back, and in that case the table is in oRetObject.
    ''' </summary>
    Public Function GetPledgeReportII(ByVal pClientCode As String, ByVal pLoginID As String, ByVal maxamt As Long, ByVal perc As Integer, ByVal showall As Short, ByVal IsBOD As Boolean) As FuncResponse
        Try
            Dim oDT As DataTable

            Dim oADO As New clsADO
            Dim response As New ClassLibrary.mdlStructure.FuncResponse
            Dim stClntDtls As mdlStructures.stClientDetails

            oADO.BuildNewSQLCommand(g_SP_Proc_GetPledgeReportII)
            ' Trim strips surrounding spaces so the procedure gets the bare login ID. If pLoginID
            ' is Nothing, Trim throws, and the Catch block returns the failure response without
            ' running the query.
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", pLoginID.Trim, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.Int, "@MaxAMt", maxamt, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.Int, "@Perc", perc, ParameterDirection.Input)
            ' showall is declared Short and is widened into the Int @Filter parameter. maxamt and
            ' perc are also bound as Int values.
            oADO.AddParameterToSQLCommand(SqlDbType.Int, "@Filter", showall, ParameterDirection.Input)

            ' GetDataTableFromSP runs the prepared command on the inherited ConnectionString. The
            ' checks below handle a Nothing result separately from a table with no rows.
            oDT = oADO.GetDataTableFromSP(ConnectionString)

            ' bStatus starts as False, so the empty and Nothing branches only need to set Msg. For
            ' example, 0 rows gives bStatus False with the Not found text, and 5 rows gives
            ' bStatus True, an empty Msg and the table in oRetObject.
            response.bStatus = False
            If IsNothing(oDT) = False Then
                If oDT.Rows.Count >= 1 Then
                    response.bStatus = True
                    response.Msg = ""
                    response.oRetObject = oDT
                Else
                    response.Msg = " Stock Pledge Report II Not found "
                End If
            Else
                response.Msg = " Unable to get Stock Pledge Report II"
            End If

            ' This only clears the local variable; the table returned to the caller is already
            ' referenced by response.
            oADO = Nothing
            Return response
        Catch ex As Exception
            ' Any exception, whether from Trim, parameter binding or the data call, is logged
            ' here. A new FuncResponse carrying the failure text replaces it, so the exception
            ' never reaches the caller.
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Stock Pledge Report II"}
        End Try
    End Function

    Public Function GetPledgeReportIIDetails(ByVal pClientCode As Long, ByVal pLoginID As String, ByVal pSegment As String, ByVal perc As Integer, ByVal filter As Integer, ByVal filter1 As Integer) As FuncResponse
        Try
            Dim oDT As DataTable

            Dim oADO As New clsADO
            Dim response As New ClassLibrary.mdlStructure.FuncResponse
            Dim stClntDtls As mdlStructures.stClientDetails

            oADO.BuildNewSQLCommand(g_SP_Proc_GetPledgeReportIIDetails)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", pLoginID.Trim, ParameterDirection.Input)
            ' A Nothing pSegment makes Trim throw, just as a Nothing pLoginID does. Both cases end
            ' in the Catch block's failure response.
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@SymbolSeries", pSegment.Trim, ParameterDirection.Input)
            ' pClientCode is a Long but is bound as the Int @maxdebit parameter.
            oADO.AddParameterToSQLCommand(SqlDbType.Int, "@maxdebit", pClientCode, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.Int, "@perc", perc, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.Int, "@filter", filter, ParameterDirection.Input)
            ' filter and filter1 are passed unchanged as two separate Int parameters, with nothing
            ' combining them here.
            oADO.AddParameterToSQLCommand(SqlDbType.Int, "@filter1", filter1, ParameterDirection.Input)

            oDT = oADO.GetDataTableFromSP(ConnectionString)

            ' The success, empty and Nothing outcomes follow the same rules as GetPledgeReportII;
            ' only the message texts differ.
            response.bStatus = False
            If IsNothing(oDT) = False Then
                If oDT.Rows.Count >= 1 Then
                    response.bStatus = True
                    response.Msg = ""
                    response.oRetObject = oDT
                Else
                    response.Msg = " Stock Pledge Report II Not found "
                End If
            Else
                response.Msg = " Unable to get Stock Pledge II Report."
            End If

            oADO = Nothing
            Return response
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Stock Pledge Report."}
        End Try
    End Function
    ''' <summary>
    ''' Callers get the DataTable itself rather than a FuncResponse. The value can be a table with
    ''' zero rows, Nothing when the data call returns Nothing, or Nothing after a caught exception,
    ''' so callers must check both for Nothing and for Rows.Count.
    ''' </summary>
    Public Function GetPledgeReport(ByVal pLoginID As String) As DataTable
        Try
            Dim oDT As DataTable

            Dim oADO As New clsADO
            Dim response As New ClassLibrary.mdlStructure.FuncResponse
            Dim stClntDtls As mdlStructures.stClientDetails

            ' The procedure name comes from g_SP_Proc_PledgeReportIII, and the login ID is its
            ' only input.
            oADO.BuildNewSQLCommand(g_SP_Proc_PledgeReportIII)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", pLoginID.Trim, ParameterDirection.Input)

            oDT = oADO.GetDataTableFromSP(ConnectionString)

            response.bStatus = False
            If IsNothing(oDT) = False Then
                If oDT.Rows.Count >= 1 Then
                    response.bStatus = True
                    response.Msg = ""
                    response.oRetObject = oDT
                Else
                    response.Msg = " Stock Pledge Report III Not found "
                End If
            Else
                response.Msg = " Unable to get Stock Pledge III Report "
            End If

            oADO = Nothing
            ' The table is returned exactly as received, so an empty result stays an empty table
            ' and is not converted to Nothing.
            Return oDT
        Catch ex As Exception
            ErrorLog(ex)
            Dim response As New ClassLibrary.mdlStructure.FuncResponse
            response.bStatus = False
            response.Msg = " Failed to Process get Stock Pledge Report III "
            ' After the exception is logged, this Nothing is the only failure signal the caller
            ' receives.
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Only LoginID is read from the ClientPosnRequest, and it is sent to the procedure named
    ''' PROC_DisplayPledgeData. The outcome is wrapped in a FuncResponse using the same
    ''' rows-to-status rules as the report methods above.
    ''' </summary>
    Public Function GetPledge1(ByVal stRealTimeClntReq As mdlStructures.ClientPosnRequest) As FuncResponse
        Try
            Dim response As New ClassLibrary.mdlStructure.FuncResponse
            ' response is created with bStatus False before any database work, so the Not found
            ' and Nothing branches only set Msg.
            response.bStatus = False

            Dim oDT As DataTable
            Dim oADO As New clsADO

            oADO.BuildNewSQLCommand("PROC_DisplayPledgeData")

            ' A request whose LoginID is Nothing throws in Trim, and the call then returns the
            ' Catch block's failure response.
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stRealTimeClntReq.LoginID.Trim, ParameterDirection.Input)
            oDT = oADO.GetDataTableFromSP(ConnectionString)

            If IsNothing(oDT) = False Then
                If oDT.Rows.Count >= 1 Then
                    response.bStatus = True
                    response.Msg = ""
                    response.oRetObject = oDT
                Else
                    response.Msg = "No  data found"
                End If
            Else
                response.Msg = "Unable  data"
            End If

            ' Unlike the DataTable methods, the clsADO reference is not cleared before returning.
            ' It simply goes out of scope.
            Return response
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process  data"}
        End Try
    End Function
    ''' <summary>
    ''' Runs proc_ClientStockType for the login and returns the raw DataTable. It has the same
    ''' contract as GetPledgeReport: the table may be empty or Nothing, and Nothing is also returned
    ''' after a logged exception.
    ''' </summary>
    Public Function GetPledgeReportDetails(ByVal pLoginID As String) As DataTable
        Try
            Dim oDT As DataTable

            Dim oADO As New clsADO
            Dim response As New ClassLibrary.mdlStructure.FuncResponse
            Dim stClntDtls As mdlStructures.stClientDetails

            oADO.BuildNewSQLCommand("proc_ClientStockType")
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", pLoginID.Trim, ParameterDirection.Input)

            ' This is the only database call; the result is not filtered or post-processed before
            ' it is returned.
            oDT = oADO.GetDataTableFromSP(ConnectionString)

            response.bStatus = False
            If IsNothing(oDT) = False Then
                If oDT.Rows.Count >= 1 Then
                    response.bStatus = True
                    response.Msg = ""
                    response.oRetObject = oDT
                Else
                    response.Msg = "  Pledge1 Report  Not found "
                End If
            Else
                response.Msg = " Unable to get  Pledge1 Report "
            End If

            oADO = Nothing
            Return oDT
        Catch ex As Exception
            ErrorLog(ex)
            Dim response As New ClassLibrary.mdlStructure.FuncResponse
            response.bStatus = False
            response.Msg = " Failed to Process get  Pledge1   "
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Follows the same pattern as GetPledge1 but runs Proc_DisplayPledgedClients. As there, only
    ''' the request's LoginID is used, and the table reaches the caller inside oRetObject only when
    ''' it has rows.
    ''' </summary>
    Public Function GetPledge2(ByVal stRealTimeClntReq As mdlStructures.ClientPosnRequest) As FuncResponse
        Try
            Dim response As New ClassLibrary.mdlStructure.FuncResponse
            response.bStatus = False

            Dim oDT As DataTable
            Dim oADO As New clsADO

            oADO.BuildNewSQLCommand("Proc_DisplayPledgedClients")

            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stRealTimeClntReq.LoginID.Trim, ParameterDirection.Input)
            oDT = oADO.GetDataTableFromSP(ConnectionString)

            ' A Nothing table gives the Unable message, and a table with no rows gives the No data
            ' found message. bStatus stays False in both cases.
            If IsNothing(oDT) = False Then
                If oDT.Rows.Count >= 1 Then
                    response.bStatus = True
                    response.Msg = ""
                    response.oRetObject = oDT
                Else
                    response.Msg = "No  data found"
                End If
            Else
                response.Msg = "Unable  data"
            End If

            Return response
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process  data"}
        End Try
    End Function
    ''' <summary>
    ''' Runs Proc_DisplayPledgeDetails for the login and returns the DataTable directly. Callers
    ''' must treat an empty table and Nothing as separate results.
    ''' </summary>
    Public Function GetPledgeReport2Details(ByVal pLoginID As String) As DataTable
        Try
            Dim oDT As DataTable

            Dim oADO As New clsADO
            Dim response As New ClassLibrary.mdlStructure.FuncResponse
            Dim stClntDtls As mdlStructures.stClientDetails

            oADO.BuildNewSQLCommand("Proc_DisplayPledgeDetails")
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", pLoginID.Trim, ParameterDirection.Input)

            oDT = oADO.GetDataTableFromSP(ConnectionString)

            response.bStatus = False
            If IsNothing(oDT) = False Then
                If oDT.Rows.Count >= 1 Then
                    response.bStatus = True
                    response.Msg = ""
                    response.oRetObject = oDT
                Else
                    response.Msg = "  Pledge2 Report  Not found "
                End If
            Else
                response.Msg = " Unable to get  Pledge2 Report "
            End If

            oADO = Nothing
            ' The table goes back as received, whatever the row count.
            Return oDT
        Catch ex As Exception
            ErrorLog(ex)
            Dim response As New ClassLibrary.mdlStructure.FuncResponse
            response.bStatus = False
            response.Msg = " Failed to Process get  Pledge2   "
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Sends the login ID, client code and filter from the request to the procedure named by
    ''' g_SP_Proc_PledgeReportIIIDetails, and returns the DataTable directly. It returns Nothing
    ''' after an exception.
    ''' </summary>
    Public Function GetPledgeReportIIIDetails(ByVal strreq As mdlStructures.ClientPosnRequest) As DataTable
        Try
            Dim oDT As DataTable

            Dim oADO As New clsADO
            Dim response As New ClassLibrary.mdlStructure.FuncResponse
            Dim stClntDtls As mdlStructures.stClientDetails

            oADO.BuildNewSQLCommand(g_SP_Proc_PledgeReportIIIDetails)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", strreq.LoginID.Trim, ParameterDirection.Input)
            ' ClientCode is trimmed like LoginID, so both fields must be set. A Nothing in either
            ' one throws and makes the method return Nothing.
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", strreq.ClientCode.Trim, ParameterDirection.Input)
            ' Filter is bound here with SqlDbType.VarChar, while Getsp4 binds the same request
            ' field with SqlDbType.Int.
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@filter", strreq.Filter, ParameterDirection.Input)

            oDT = oADO.GetDataTableFromSP(ConnectionString)

            response.bStatus = False
            If IsNothing(oDT) = False Then
                If oDT.Rows.Count >= 1 Then
                    response.bStatus = True
                    response.Msg = ""
                    response.oRetObject = oDT
                Else
                    response.Msg = " Stock Pledge Report III Details Not found "
                End If
            Else
                response.Msg = " Unable to get Stock Pledge III Details Report "
            End If

            oADO = Nothing
            Return oDT
        Catch ex As Exception
            ErrorLog(ex)
            Dim response As New ClassLibrary.mdlStructure.FuncResponse
            response.bStatus = False
            response.Msg = " Failed to Process get Stock Pledge Report III Details "
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Runs PROC_BranchwiseTurnoverDetail with only the request's LoginID. The result is wrapped in
    ''' a FuncResponse, where bStatus True means at least one row and the table is in oRetObject.
    ''' </summary>
    Public Function GetBranchTurn(ByVal stRealTimeClntReq As mdlStructures.ClientPosnRequest) As FuncResponse
        Try
            Dim response As New ClassLibrary.mdlStructure.FuncResponse
            response.bStatus = False

            Dim oDT As DataTable
            Dim oADO As New clsADO

            oADO.BuildNewSQLCommand("PROC_BranchwiseTurnoverDetail")

            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stRealTimeClntReq.LoginID.Trim, ParameterDirection.Input)
            ' The result is checked first for Nothing and then for row count, so a Nothing table
            ' never reaches Rows.Count.
            oDT = oADO.GetDataTableFromSP(ConnectionString)

            If IsNothing(oDT) = False Then
                If oDT.Rows.Count >= 1 Then
                    response.bStatus = True
                    response.Msg = ""
                    response.oRetObject = oDT
                Else
                    response.Msg = "No  data found"
                End If
            Else
                response.Msg = "Unable  data"
            End If

            Return response
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process  data"}
        End Try
    End Function
    ''' <summary>
    ''' Runs PROC_SquareOfReport for the login and wraps the result in a FuncResponse.
    ''' GetSquareOfReportDetails runs proc_SquareOfReportDetail and returns its table unwrapped.
    ''' </summary>
    Public Function GetSquareOfReport(ByVal stRealTimeClntReq As mdlStructures.ClientPosnRequest) As FuncResponse
        Try
            Dim response As New ClassLibrary.mdlStructure.FuncResponse
            response.bStatus = False

            Dim oDT As DataTable
            Dim oADO As New clsADO

            oADO.BuildNewSQLCommand("PROC_SquareOfReport")

            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stRealTimeClntReq.LoginID.Trim, ParameterDirection.Input)
            oDT = oADO.GetDataTableFromSP(ConnectionString)

            If IsNothing(oDT) = False Then
                If oDT.Rows.Count >= 1 Then
                    response.bStatus = True
                    response.Msg = ""
                    response.oRetObject = oDT
                Else
                    response.Msg = "No  data found"
                End If
            Else
                response.Msg = "Unable  data"
            End If

            ' On success the same table object is returned inside response.oRetObject; the rows
            ' are not copied.
            Return response
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process  data"}
        End Try
    End Function
 
    ''' <summary>
    ''' Runs proc_BranchwiseClientDetail for the login and returns the raw DataTable. Nothing is
    ''' returned when the call yields no table or throws.
    ''' </summary>
    Public Function GetBranchClient(ByVal pLoginID As String) As DataTable
        Try
            Dim oDT As DataTable

            Dim oADO As New clsADO
            Dim response As New ClassLibrary.mdlStructure.FuncResponse
            Dim stClntDtls As mdlStructures.stClientDetails

            oADO.BuildNewSQLCommand("proc_BranchwiseClientDetail")
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", pLoginID.Trim, ParameterDirection.Input)

            ' The message branches below do not change oDT, so the return value depends only on
            ' this call.
            oDT = oADO.GetDataTableFromSP(ConnectionString)

            response.bStatus = False
            If IsNothing(oDT) = False Then
                If oDT.Rows.Count >= 1 Then
                    response.bStatus = True
                    response.Msg = ""
                    response.oRetObject = oDT
                Else
                    response.Msg = "  Branchwise Report  Not found "
                End If
            Else
                response.Msg = " Unable to get  Branchwsie Report "
            End If

            oADO = Nothing
            Return oDT
        Catch ex As Exception
            ErrorLog(ex)
            Dim response As New ClassLibrary.mdlStructure.FuncResponse
            response.bStatus = False
            response.Msg = " Failed to Process get  Branchwise Report   "
            Return Nothing
        End Try

    End Function
  
    ''' <summary>
    ''' response is declared before the Try block so the Catch block can update the same object. The
    ''' method still returns oDT, or Nothing after an exception.
    ''' </summary>
    Public Function Getsp3(ByVal pLoginID As String) As DataTable
        Dim response As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim oDT As DataTable

            Dim oADO As New clsADO
           
            Dim stClntDtls As mdlStructures.stClientDetails

            ' The literal name proc_sp3 is used here instead of a g_SP_ constant, and the login ID
            ' is its only parameter.
            oADO.BuildNewSQLCommand("proc_sp3")
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", pLoginID.Trim, ParameterDirection.Input)

            oDT = oADO.GetDataTableFromSP(ConnectionString)

            ' AndAlso short-circuits, so Rows.Count is read only when oDT is not Nothing. With
            ' And, a Nothing table would throw and land in the Catch. Empty and Nothing results
            ' share one message here.
            If IsNothing(oDT) = False AndAlso oDT.Rows.Count >= 1 Then
                response.bStatus = True
                response.Msg = ""
                response.oRetObject = oDT
            Else
                response.Msg = " Unable to get   Report "
            End If

            oADO = Nothing
            ' An empty table and Nothing are both possible returns, and the caller has to tell
            ' them apart.
            Return oDT
        Catch ex As Exception
            ErrorLog(ex)
            response.bStatus = False
            response.Msg = " Failed to Process get   Report   "
            Return Nothing
        End Try


    End Function
    ''' <summary>
    ''' Sends the request's login ID and client code to proc_sp3details and returns the table
    ''' directly. Both fields are trimmed, so neither may be Nothing.
    ''' </summary>
    Public Function Getsp3details(ByVal strreq As mdlStructures.ClientPosnRequest) As DataTable
        Dim response As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim oDT As DataTable

            Dim oADO As New clsADO

            Dim stClntDtls As mdlStructures.stClientDetails

            oADO.BuildNewSQLCommand("proc_sp3details")
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", strreq.LoginID.Trim, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", strreq.ClientCode.Trim, ParameterDirection.Input)
            oDT = oADO.GetDataTableFromSP(ConnectionString)

            ' The combined condition sets bStatus True only for a non-Nothing table with one or
            ' more rows. For example, 2 rows sets it True and 0 rows leaves it False.
            If IsNothing(oDT) = False AndAlso oDT.Rows.Count >= 1 Then
                response.bStatus = True
                response.Msg = ""
                response.oRetObject = oDT
            Else
                response.Msg = " Unable to get   Report "
            End If

            oADO = Nothing
            Return oDT
        Catch ex As Exception
            ErrorLog(ex)
            response.bStatus = False
            response.Msg = " Failed to Process get   Report   "
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Sends LoginID and Filter from the request to proc_sp4. Unlike the other methods, LoginID is
    ''' not trimmed here, so surrounding spaces reach the procedure and a Nothing LoginID does not
    ''' throw at this point.
    ''' </summary>
    Public Function Getsp4(ByVal ReqStru As mdlStructures.ClientPosnRequest) As DataTable
        Dim response As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim oDT As DataTable

            Dim oADO As New clsADO

            Dim stClntDtls As mdlStructures.stClientDetails

            oADO.BuildNewSQLCommand("proc_sp4")
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID, ParameterDirection.Input)
            ' Filter is bound as Int here, while GetPledgeReportIIIDetails sends the same field as
            ' VarChar.
            oADO.AddParameterToSQLCommand(SqlDbType.Int, "@filter", ReqStru.Filter, ParameterDirection.Input)
            oDT = oADO.GetDataTableFromSP(ConnectionString)

            If IsNothing(oDT) = False AndAlso oDT.Rows.Count >= 1 Then
                response.bStatus = True
                response.Msg = ""
                response.oRetObject = oDT
            Else
                response.Msg = " Unable to get   Report "
            End If

            oADO = Nothing
            ' The returned table is the object from GetDataTableFromSP, with no checks applied to
            ' its contents.
            Return oDT
        Catch ex As Exception
            ErrorLog(ex)
            response.bStatus = False
            response.Msg = " Failed to Process get   Report   "
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Runs proc_sp4Details1 with the trimmed login ID and client code and returns the DataTable
    ''' directly. It returns Nothing after a logged exception.
    ''' </summary>
    Public Function Getsp4Details1(ByVal strreq As mdlStructures.ClientPosnRequest) As DataTable
        Dim response As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim oDT As DataTable

            Dim oADO As New clsADO

            Dim stClntDtls As mdlStructures.stClientDetails

            oADO.BuildNewSQLCommand("proc_sp4Details1")
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", strreq.LoginID.Trim, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", strreq.ClientCode.Trim, ParameterDirection.Input)
            oDT = oADO.GetDataTableFromSP(ConnectionString)

            ' Only a non-Nothing table with rows sets bStatus True. Every other case keeps the
            ' single Unable message.
            If IsNothing(oDT) = False AndAlso oDT.Rows.Count >= 1 Then
                response.bStatus = True
                response.Msg = ""
                response.oRetObject = oDT
            Else
                response.Msg = " Unable to get   Report "
            End If

            oADO = Nothing
            Return oDT
        Catch ex As Exception
            ErrorLog(ex)
            response.bStatus = False
            response.Msg = " Failed to Process get   Report   "
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Takes a ClientPositionDataRequest rather than a ClientPosnRequest, runs the procedure named
    ''' by g_SP_PROC_sp4details2, and wraps the result in a FuncResponse. ClientCode is added before
    ''' LoginID, and both are trimmed, so neither may be Nothing.
    ''' </summary>
    Public Function Getsp4Details2(ByVal stClPosnReq As mdlStructures.ClientPositionDataRequest) As FuncResponse
        Try
            Dim oDT As DataTable

            Dim oADO As New clsADO
            Dim response As New ClassLibrary.mdlStructure.FuncResponse

            oADO.BuildNewSQLCommand(g_SP_PROC_sp4details2)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stClPosnReq.ClientCode.Trim, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClPosnReq.LoginID.Trim, ParameterDirection.Input)


            oDT = oADO.GetDataTableFromSP(ConnectionString)

            ' bStatus starts as False here, so the Nothing branch reports failure without setting
            ' it again.
            response.bStatus = False
            If IsNothing(oDT) = False Then
                If oDT.Rows.Count >= 1 Then
                    response.bStatus = True
                    response.Msg = ""
                    response.oRetObject = oDT
                Else
                    response.bStatus = False
                    response.Msg = " Client  Data Not found "
                End If
            Else
                response.Msg = " Unable to Get Client  Data."
            End If

            oADO = Nothing
            Return response
        Catch ex As Exception
            ErrorLog(ex)
            ' Callers see only this failure response; the details of the exception go to ErrorLog.
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process Get Client  Data."}
        End Try
    End Function
    ''' <summary>
    ''' Runs proc_SquareOfReportDetail for the login and returns the raw DataTable. As with the
    ''' other DataTable methods, callers must handle an empty table, a Nothing result and the
    ''' Nothing returned after a logged exception.
    ''' </summary>
    Public Function GetSquareOfReportDetails(ByVal pLoginID As String) As DataTable
        Try
            Dim oDT As DataTable

            Dim oADO As New clsADO
            Dim response As New ClassLibrary.mdlStructure.FuncResponse
            Dim stClntDtls As mdlStructures.stClientDetails

            oADO.BuildNewSQLCommand("proc_SquareOfReportDetail")
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", pLoginID.Trim, ParameterDirection.Input)

            oDT = oADO.GetDataTableFromSP(ConnectionString)

            response.bStatus = False
            If IsNothing(oDT) = False Then
                If oDT.Rows.Count >= 1 Then
                    response.bStatus = True
                    response.Msg = ""
                    response.oRetObject = oDT
                Else
                    response.Msg = "  SquareOfReport Report  Not found "
                End If
            Else
                response.Msg = " Unable to get  SquareOfReport Report "
            End If

            oADO = Nothing
            ' The table is passed back unchanged, so the caller gets exactly what the procedure
            ' produced.
            Return oDT
        Catch ex As Exception
            ErrorLog(ex)
            Dim response As New ClassLibrary.mdlStructure.FuncResponse
            response.bStatus = False
            response.Msg = " Failed to Process get  SquareOfReport Report   "
            Return Nothing
        End Try
    End Function

#End Region

End Class
