' Runs read-only report and summary queries. Each method builds a stored-procedure command on a
' new clsADO, binds fields from the request as input parameters, and fetches one DataTable through
' the class's ConnectionString. The methods return one of two result shapes. Those returning
' FuncResponse set bStatus True and place the table in oRetObject only when at least one row came
' back; otherwise they return bStatus False with a message. Those returning DataTable hand the
' fetched table, or Nothing, straight to the caller. Two of them first read the procedure name
' from a lookup table keyed by the request's BranchCode, then run that procedure. Every method
' catches its exceptions, passes them to ErrorLog and returns a failure value instead of
' rethrowing.
Imports ClassLibrary
Imports xHawkEyeStructures
Imports UTIL

Partial Public Class clsBusLogic

    Inherits clsLimit

#Region "Terminal Summary"

    ''' <summary>
    ''' Calls g_SP_PROC_TerminalClientSummary with the trimmed segment, terminal and branch. Callers
    ''' see three outcomes. A Nothing table gives bStatus False with "Unable to Get…". Zero rows
    ''' give bStatus False with "No … found". One or more rows give bStatus True, an empty Msg and
    ''' the table in oRetObject. Since bStatus is False for both empty and failed fetches, only Msg
    ''' tells them apart. A Nothing argument makes its .Trim throw, and the Catch turns that into
    ''' the "Failed to Process…" response.
    ''' </summary>
    Public Function GetCLWiseTerminal(ByVal sBranch As String, ByVal sTerminalID As String, ByVal sSegment As String) As FuncResponse
        Try
            Dim oData As FuncResponse
            oData.bStatus = False
            Dim Dt As DataTable
            Dim oClsDB As New clsADO
            oClsDB.BuildNewSQLCommand(g_SP_PROC_TerminalClientSummary)

            '@Segment, @TerminalID, @Branch
            oClsDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", sSegment.Trim, ParameterDirection.Input)
            oClsDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@TerminalID", sTerminalID.Trim, ParameterDirection.Input)
            oClsDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", sBranch.Trim, ParameterDirection.Input)
            ' Executes the command assembled by the calls above. Building the command first and
            ' adding parameters after is the order these methods follow.
            Dt = oClsDB.GetDataTableFromSP(ConnectionString)

            ' The Nothing test comes before Rows is read. A failed fetch therefore gets its own
            ' message rather than a NullReferenceException.
            If Not IsNothing(Dt) Then
                If Dt.Rows.Count < 1 Then
                    oData.Msg = "No Client Wise Terminal Summary found"
                    Return oData
                Else
                    oData.bStatus = True
                    oData.Msg = ""
                    oData.oRetObject = Dt
                    Return oData
                End If
            Else
                oData.Msg = "Unable to Get Client Wise Terminal Summary"
                Return oData
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Client Wise Terminal Summary"}
        End Try
    End Function

    ''' <summary>
    ''' Same flow, outcomes and messages as GetCLWiseTerminal, but it runs
    ''' g_SP_PROC_TerminalClientSummaryMCXSX. The shared message text means a caller cannot tell
    ''' from Msg which of the two procedures produced it.
    ''' </summary>
    Public Function GetMCXSXCLWiseTerminal(ByVal sBranch As String, ByVal sTerminalID As String, ByVal sSegment As String) As FuncResponse
        Try
            Dim oData As FuncResponse
            oData.bStatus = False
            Dim Dt As DataTable
            Dim oClsDB As New clsADO
            oClsDB.BuildNewSQLCommand(g_SP_PROC_TerminalClientSummaryMCXSX)

            '@Segment, @TerminalID, @Branch
            oClsDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", sSegment.Trim, ParameterDirection.Input)
            oClsDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@TerminalID", sTerminalID.Trim, ParameterDirection.Input)
            oClsDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", sBranch.Trim, ParameterDirection.Input)
            Dt = oClsDB.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(Dt) Then
                If Dt.Rows.Count < 1 Then
                    oData.Msg = "No Client Wise Terminal Summary found"
                    Return oData
                Else
                    oData.bStatus = True
                    oData.Msg = ""
                    oData.oRetObject = Dt
                    Return oData
                End If
            Else
                oData.Msg = "Unable to Get Client Wise Terminal Summary"
                Return oData
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Client Wise Terminal Summary"}
        End Try
    End Function
#End Region
    ''' <summary>
    ''' Calls g_SP_Proc_ProfitLoss for one segment and login. It follows the same three-way result
    ''' as the terminal summaries: Nothing means failure, zero rows means not found, and otherwise
    ''' the table is in oRetObject.
    ''' </summary>
    Public Function GetCLWiseProfitLoss(ByVal stCLwisePL As ClientPosnRequest) As FuncResponse
        Try
            Dim oData As FuncResponse
            oData.bStatus = False
            Dim Dt As DataTable
            Dim oClsDB As New clsADO
            oClsDB.BuildNewSQLCommand(g_SP_Proc_ProfitLoss)

            '@Segment, @LoginID, @Holding
            oClsDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stCLwisePL.Segment.Trim, ParameterDirection.Input)
            oClsDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stCLwisePL.LoginID.Trim, ParameterDirection.Input)
            ' DataWithZero is bound as an Int under the name @Holding, so its value reaches the
            ' procedure unchanged under a different name.
            oClsDB.AddParameterToSQLCommand(SqlDbType.Int, "@Holding", stCLwisePL.DataWithZero, ParameterDirection.Input)
            Dt = oClsDB.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(Dt) Then
                If Dt.Rows.Count < 1 Then
                    oData.Msg = "No Client Wise Profit-Loss Data found"
                    Return oData
                Else
                    oData.bStatus = True
                    oData.Msg = ""
                    oData.oRetObject = Dt
                    Return oData
                End If
            Else
                oData.Msg = "Unable to Get Client Wise Profit-Loss Data"
                Return oData
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Client Wise Profit-Loss Data"}
        End Try
    End Function

    Public Function GetClientData(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim oData As FuncResponse
            Dim sSql As String = ""
            oData.bStatus = False
            Dim Dt As DataTable
            Dim oClsDB As New clsADO
            oClsDB.BuildNewSQLCommand(g_SP_PROC_ClientsData)

            '@sLoginID
            oClsDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@sLoginID", ReqStru.LoginID.Trim, ParameterDirection.Input)
            Dt = oClsDB.GetDataTableFromSP(ConnectionString)


            If Not IsNothing(Dt) Then
                If Dt.Rows.Count < 1 Then
                    oData.Msg = "No Client Data Found"
                    Return oData
                Else
                    oData.Msg = ""
                    oData.bStatus = True
                    oData.oRetObject = Dt
                    Return oData
                End If
            Else
                oData.Msg = "Unable to Process Client Data"
                Return oData
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = " Error to Client data"}
        End Try
    End Function

    Public Function GetMappedData(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim oData As FuncResponse
            Dim sSql As String = ""
            oData.bStatus = False
            Dim Dt As DataTable
            Dim oClsDB As New clsADO
            oClsDB.BuildNewSQLCommand(g_SP_PROC_GetMappedData)

            '@LoginID
            oClsDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, ParameterDirection.Input)
            Dt = oClsDB.GetDataTableFromSP(ConnectionString)


            If Not IsNothing(Dt) Then
                If Dt.Rows.Count < 1 Then
                    oData.Msg = "No Client Data Found"
                    Return oData
                Else
                    oData.Msg = ""
                    oData.bStatus = True
                    oData.oRetObject = Dt
                    Return oData
                End If
            Else
                oData.Msg = "Unable to Process Client Data"
                Return oData
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = " Error to Client data"}
        End Try
    End Function
    ''' <summary>
    ''' Calls g_SP_PROC_BranchWiseSummary with segment, exchange, login and an integer filter. The
    ''' result follows the same FuncResponse rules: bStatus True with the table only when rows
    ''' exist.
    ''' </summary>
    Public Function GetBranchWiseSummary(ByVal stReq As ClientPosnRequest, ByVal sSegment As String) As FuncResponse
        Try
            Dim oData As FuncResponse
            oData.bStatus = False
            Dim Dt As DataTable
            Dim ClientDB As New clsADO

            ' For segment "F", @Exch is sent as an empty string whatever Series the caller set.
            ' The test is exact and case-sensitive and runs on the untrimmed segment. For example,
            ' " F" or "f" skips this branch, yet " F" is still trimmed to "F" when it is bound
            ' below.
            If sSegment = "F" Then
                stReq.Series = "" 'As this sp MID is used for both FO and CDS
            End If

            ClientDB.BuildNewSQLCommand(g_SP_PROC_BranchWiseSummary)

            '@Segment, @Exch
            ClientDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", sSegment.Trim, ParameterDirection.Input)
            ' Series.Trim runs for every segment except "F". A Nothing Series there throws, which
            ' the Catch reports as "Failed to Process Branch Wise Summary".
            ClientDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@Exch", stReq.Series.Trim, ParameterDirection.Input)
            ClientDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)
            ' Filter goes in as an Int and is the one parameter that GetBranchWiseMCXSXSummary
            ' does not send.
            ClientDB.AddParameterToSQLCommand(SqlDbType.Int, "@Filter", stReq.Filter, ParameterDirection.Input)
            Dt = ClientDB.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(Dt) Then
                If Dt.Rows.Count < 1 Then
                    oData.Msg = "No Branch Wise Summary found"
                    Return oData
                Else
                    oData.bStatus = True
                    oData.Msg = ""
                    oData.oRetObject = Dt
                    Return oData
                End If
            Else
                oData.Msg = "Unable to get Branch Wise Summary"
                Return oData
            End If

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Branch Wise Summary"}
        End Try
    End Function

    ''' <summary>
    ''' Same flow and messages as GetBranchWiseSummary, including clearing Series for segment "F".
    ''' It calls g_SP_PROC_BranchWiseSummaryMCXSX and binds only segment, exchange and login.
    ''' </summary>
    Public Function GetBranchWiseMCXSXSummary(ByVal stReq As ClientPosnRequest, ByVal sSegment As String) As FuncResponse
        Try
            Dim oData As FuncResponse
            oData.bStatus = False
            Dim Dt As DataTable
            Dim ClientDB As New clsADO

            If sSegment = "F" Then
                stReq.Series = "" 'As this sp MID is used for both FO and CDS
            End If

            ClientDB.BuildNewSQLCommand(g_SP_PROC_BranchWiseSummaryMCXSX)

            '@Segment, @Exch
            ClientDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", sSegment.Trim, ParameterDirection.Input)
            ClientDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@Exch", stReq.Series.Trim, ParameterDirection.Input)
            ClientDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)
            Dt = ClientDB.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(Dt) Then
                If Dt.Rows.Count < 1 Then
                    oData.Msg = "No Branch Wise Summary found"
                    Return oData
                Else
                    oData.bStatus = True
                    oData.Msg = ""
                    oData.oRetObject = Dt
                    Return oData
                End If
            Else
                oData.Msg = "Unable to get Branch Wise Summary"
                Return oData
            End If

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Branch Wise Summary"}
        End Try
    End Function

    Public Function GetDtReportData(ByVal stDtDetails As ClientPosnRequest) As DataTable
        Try
            Dim oClsDB As New clsADO
            Dim Dt As New DataTable
            Dim sSql As String
            Dim sProcName As String = ""
            ' CLng turns BranchCode into a whole number before it is joined into the query text.
            ' For example, 12 or "12" gives "…WHERE SrNo=12 AND ISACTIVE=1". A value CLng cannot
            ' convert throws, and the method returns Nothing. The NOLOCK hint lets the lookup read
            ' without waiting on locks held by writers.
            sSql = "SELECT ProcName FROM ClientDisplayData WITH(NOLOCK) WHERE SrNo=" & CLng(stDtDetails.BranchCode).ToString & " AND ISACTIVE=1"
            Dt = oClsDB.GetDataTable(sSql, ConnectionString)
            ' Only the first row is used, so if several active rows match, the database's row
            ' order decides the procedure. If no active row matches, Rows(0) throws and the Catch
            ' returns Nothing.
            sProcName = Dt.Rows(0)("ProcName").ToString
            oClsDB.BuildNewSQLCommand(sProcName)
            oClsDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim, ParameterDirection.Input)

            Return oClsDB.GetDataTableFromSP(ConnectionString)
        Catch ex As Exception
            ErrorLog(ex)
            Dim FuncResponse = New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process Client Display Data"}
            ' Any failure, whether in the lookup, the conversion or the procedure call, reaches
            ' the caller only as Nothing. The detail goes to ErrorLog alone.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Runs the fixed procedure Proc_ClientPositionFenlario for one client code, segment and login,
    ''' with a BOD flag. It returns the fetched table directly, which may be empty or Nothing, and
    ''' returns Nothing after logging on any exception.
    ''' </summary>
    Public Function GetDtClientPositionData(ByVal stDtDetails As ClientPositionDataRequest) As DataTable
        Try
            Dim Dt As New DataTable
            Dim oClsDB As New clsADO
            Dim sSql As String = ""
            oClsDB.BuildNewSQLCommand("Proc_ClientPositionFenlario")

            '@ClientCode,@IsBOD,@Segment,@LoginID
            oClsDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stDtDetails.ClientCode.Trim, ParameterDirection.Input)
            ' IsBod is bound as SmallInt. Every other integer parameter in this class is bound as
            ' Int.
            oClsDB.AddParameterToSQLCommand(SqlDbType.SmallInt, "@IsBOD", stDtDetails.IsBod, ParameterDirection.Input)
            oClsDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stDtDetails.Segment.Trim, ParameterDirection.Input)
            oClsDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim, ParameterDirection.Input)

            Return oClsDB.GetDataTableFromSP(ConnectionString)
        Catch ex As Exception
            ErrorLog(ex)
            Dim FuncResponse = New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process Client Display Data"}
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Runs Proc_MaalPhodo_Reverse for one login and returns its table directly. It returns Nothing
    ''' after logging if anything throws, including a Nothing LoginID or Segment hitting .Trim.
    ''' </summary>
    Public Function GetReverseData(ByVal stDtDetails As ClientPosnRequest) As DataTable
        Try
            Dim Dt As New DataTable
            Dim oClsDB As New clsADO
            Dim sSql As String = ""
            oClsDB.BuildNewSQLCommand("Proc_MaalPhodo_Reverse")

            oClsDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim, ParameterDirection.Input)
            ' The request's Segment, not its Filter field, fills @Filter, and it is sent as
            ' VarChar text.
            oClsDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@Filter", stDtDetails.Segment.Trim, ParameterDirection.Input)

            Return oClsDB.GetDataTableFromSP(ConnectionString)
        Catch ex As Exception
            ErrorLog(ex)
            Dim FuncResponse = New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process MaalPhodo Reverse Data"}
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Runs Proc_MaalPhodo_M2M with the login as its only parameter. The table comes back
    ''' unchanged, and an exception gives Nothing after a log entry.
    ''' </summary>
    Public Function GetM2MData(ByVal stDtDetails As ClientPosnRequest) As DataTable
        Try
            Dim Dt As New DataTable
            Dim oClsDB As New clsADO
            Dim sSql As String = ""
            oClsDB.BuildNewSQLCommand("Proc_MaalPhodo_M2M")

            oClsDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim, ParameterDirection.Input)

            Return oClsDB.GetDataTableFromSP(ConnectionString)
        Catch ex As Exception
            ErrorLog(ex)
            Dim FuncResponse = New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process MaalPhodo Reverse Data"}
            Return Nothing
        End Try
    End Function

    Public Function GetDt(ByVal stDtDetails As ClientPosnRequest) As DataTable
        Try
            Dim oClsDB As New clsADO
            Dim Dt As New DataTable
            Dim sSql As String
            Dim sProcName As String = ""
            sSql = "SELECT DisplayProcName FROM DisplayDataSMS WTIH(NOLOCK) WHERE SrNo=" & CLng(stDtDetails.BranchCode).ToString & " AND ISACTIVE=1"
            Dt = oClsDB.GetDataTable(sSql, ConnectionString)
            ' With more than one active matching row, only the first returned row chooses the
            ' procedure.
            sProcName = Dt.Rows(0)("DisplayProcName").ToString
            oClsDB.BuildNewSQLCommand(sProcName)
            oClsDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim, ParameterDirection.Input)
            Return oClsDB.GetDataTableFromSP(ConnectionString)
        Catch ex As Exception
            ErrorLog(ex)
            Dim FuncResponse = New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process Client Display Data"}
            Return Nothing
        End Try
    End Function

    Public Function GetDtFileGenData(ByVal stDtDetails As ClientPosnRequest) As DataTable
        Try
            Dim oClsDB As New clsADO
            Dim sProcName As String = "", iSrNo As String = ""
            Dim DtProc As DataTable

            ' BranchCode is sent as text through ToString and Trim, without the CLng conversion
            ' used by the lookup methods. Only surrounding spaces are removed before the value
            ' reaches the procedure.
            iSrNo = stDtDetails.BranchCode.ToString
            oClsDB.BuildNewSQLCommand("Proc_DTFileGen")
            oClsDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim, ParameterDirection.Input)
            oClsDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@SrNo", iSrNo.Trim, ParameterDirection.Input)
            DtProc = oClsDB.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(DtProc) Then
                Return DtProc
            Else
                Return Nothing
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Dim FuncResponse = New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process Client Display Data"}
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The Catch here calls ErrorLog, so a failure returns Nothing after a log entry.
    ''' </summary>
    Public Function GetMTFLiveDtData(ByVal stDtDetails As ClientPosnRequest) As DataTable
        Try
            Dim oClsDB As New clsADO
            Dim sProcName As String = "", iSrNo As String = ""
            Dim DtProc As DataTable
            Dim DtTable As New DataTable

            ' Runs the fixed procedure Proc_XtremOnline_MTF with the login as its only parameter.
            ' An empty table is returned as-is, unlike the FuncResponse methods, which treat zero
            ' rows as a failed status.
            oClsDB.BuildNewSQLCommand("Proc_XtremOnline_MTF")
            oClsDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim, ParameterDirection.Input)

            DtProc = oClsDB.GetDataTableFromSP(ConnectionString)

            If IsNothing(DtProc) = False Then
                Return DtProc
            Else
                Return Nothing
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Dim FuncResponse = New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process MTF Live Data"}
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' As in GetMTFLiveDtData, the Catch logs. A failure and a missing result both return
    ''' Nothing.
    ''' </summary>
    Public Function GetTradingWithoutMoneyDtData(ByVal stDtDetails As ClientPosnRequest) As DataTable
        Try
            Dim oClsDB As New clsADO
            Dim sProcName As String = "", iSrNo As String = ""
            Dim DtProc As DataTable
            Dim DtTable As New DataTable

            ' Runs the fixed procedure Proc_XtremOnline_TWM with the login as its only parameter,
            ' following the same result rules as GetMTFLiveDtData.
            oClsDB.BuildNewSQLCommand("Proc_XtremOnline_TWM")
            oClsDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim, ParameterDirection.Input)

            DtProc = oClsDB.GetDataTableFromSP(ConnectionString)

            If IsNothing(DtProc) = False Then
                Return DtProc
            Else
                Return Nothing
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Dim FuncResponse = New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process MTF Live Data"}
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' The Catch logs, and the Nothing check returns DtProc either way.
    ''' </summary>
    Public Function GetTwoThreeLegDtData(ByVal stDtDetails As ClientPosnRequest) As DataTable
        Try
            Dim oClsDB As New clsADO
            Dim sProcName As String = "", iSrNo As String = ""
            Dim DtProc As DataTable
            Dim DtTable As New DataTable

            ' Runs the fixed procedure Proc_Xtrem_ONMI_23Leg with the login as its only parameter.
            ' Rows, or their absence, pass through untouched.
            oClsDB.BuildNewSQLCommand("Proc_Xtrem_ONMI_23Leg")
            oClsDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim, ParameterDirection.Input)

            DtProc = oClsDB.GetDataTableFromSP(ConnectionString)

            If IsNothing(DtProc) = False Then
                Return DtProc
            Else
                Return Nothing
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Dim FuncResponse = New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process MTF Live Data"}
            Return Nothing
        End Try

    End Function

#Region "Pledge V"
    ''' <summary>
    ''' Runs Proc_PledgeReportV for one login with an integer filter and returns the resulting table
    ''' directly. A Nothing result and any caught exception both come back as Nothing, the latter
    ''' after ErrorLog records it.
    ''' </summary>
    Public Function GetPledgeVData(ByVal stDtDetails As ClientPosnRequest) As DataTable

        Try


            Dim oClsDB As New clsADO
            Dim sProcName As String = "", iSrNo As String = ""
            Dim DtProc As DataTable
            Dim DtTable As New DataTable

            oClsDB.BuildNewSQLCommand("Proc_PledgeReportV")
            oClsDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim, ParameterDirection.Input)
            ' Filter is sent as Int. The procedure receives the request's numeric Filter, not the
            ' Segment text that GetReverseData sends under the same parameter name.
            oClsDB.AddParameterToSQLCommand(SqlDbType.Int, "@Filter", stDtDetails.Filter, ParameterDirection.Input)

            DtProc = oClsDB.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(DtProc) Then
                Return DtProc
            Else
                Return Nothing
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Dim FuncResponse = New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process Pledge Report V"}
            Return Nothing
        End Try

    End Function
#End Region

#Region "Commodity TurnOver"
    ''' <summary>
    ''' The Catch logs the error. An error and a Nothing result both reach the caller as Nothing.
    ''' </summary>
    Public Function GetCommodityTurnOver(ByVal stDtDetails As ClientPosnRequest) As DataTable

        Try


            Dim oClsDB As New clsADO
            Dim sProcName As String = "", iSrNo As String = ""
            Dim DtProc As DataTable
            Dim DtTable As New DataTable

            ' Runs Proc_DealerWiseCommReport with seven inputs from the request. A Nothing
            ' LoginID, Segment or ScripName makes its .Trim throw, so the method logs and returns
            ' Nothing before the procedure is called.
            oClsDB.BuildNewSQLCommand("Proc_DealerWiseCommReport")
            oClsDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim, ParameterDirection.Input)
            oClsDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stDtDetails.Segment.Trim, ParameterDirection.Input)
            ' The percent field is bound as an Int under @Percent.
            oClsDB.AddParameterToSQLCommand(SqlDbType.Int, "@Percent", stDtDetails.percent, ParameterDirection.Input)
            oClsDB.AddParameterToSQLCommand(SqlDbType.Int, "@Filter1", stDtDetails.Filter1, ParameterDirection.Input)
            oClsDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripName", stDtDetails.ScripName.Trim, ParameterDirection.Input)
            oClsDB.AddParameterToSQLCommand(SqlDbType.Int, "@Filter", stDtDetails.Filter, ParameterDirection.Input)
            ' The request's iToDate field, not its Series field, fills @Series. It is sent as
            ' VarChar without the Trim applied to the other text parameters.
            oClsDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@Series", stDtDetails.iToDate, ParameterDirection.Input)


            DtProc = oClsDB.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(DtProc) Then
                Return DtProc
            Else
                Return Nothing
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Dim FuncResponse = New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process Commodity TurnOver Report"}
            Return Nothing
        End Try

    End Function
#End Region
End Class
