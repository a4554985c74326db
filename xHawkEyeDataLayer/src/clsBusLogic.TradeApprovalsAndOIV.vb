' Reads trade-monitoring data from stored procedures and sends trade approval and rejection
' decisions back, as part of clsBusLogic, which inherits clsLimit. Each method creates its own
' clsADO, names a stored procedure, binds request fields as input parameters and runs the command
' against ConnectionString. Most read methods give the caller the DataTable itself, or Nothing
' once an exception has been logged through mdlCommon.ErrorLog. GetTradesApproval and
' GetNewM2MReport wrap their table in a FuncResponse instead. The approval and rejection methods
' walk a caller-supplied table and act only on rows whose SELECT column converts to True. Each
' call uses only local objects plus ConnectionString, so the methods need no particular calling
' order.
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlStructure
Imports ClassLibrary.mdlCommon
Imports ClassLibrary
Partial Public Class clsBusLogic
    Inherits clsLimit

#Region "Get Client Debit Client"

    ''' <summary>
    ''' Runs Proc_T7DebitClient with the trimmed LoginID and Filter and returns the procedure's
    ''' table unchanged. A table with zero rows is also returned, so callers must check for Nothing
    ''' and for an empty Rows collection. Nothing comes back when GetDataTableFromSP yields Nothing
    ''' or when an exception has been caught and logged.
    ''' </summary>
    Public Function GetProcessDebitClientTrading(ReqStru As ClientPosnRequest) As DataTable
        Try
            Dim dtDP As DataTable
            Dim dadDetails As New clsADO
            Dim oResp As FuncResponse
            oResp = New FuncResponse

            Dim oDetails As stClientDetails
            oDetails = New stClientDetails
            dadDetails.BuildNewSQLCommand("Proc_T7DebitClient")
            ' Trim dereferences LoginID, so a request with LoginID set to Nothing throws here. The
            ' Catch then logs the error and returns Nothing, and the caller sees the same result
            ' as for a database failure.
            dadDetails.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, ParameterDirection.Input)
            dadDetails.AddParameterToSQLCommand(SqlDbType.Int, "@Filter", ReqStru.Filter, ParameterDirection.Input)

            dtDP = dadDetails.GetDataTableFromSP(ConnectionString)


            oResp.bStatus = False
            If Not IsNothing(dtDP) Then
                If dtDP.Rows.Count < 1 Then

                    oResp.Msg = " Debit Client Not found "
                Else
                    oResp.bStatus = True
                    oResp.Msg = ""
                    oResp.oRetObject = dtDP

                End If
            Else

                oResp.Msg = " Unable to get Debit Client "
            End If
            dadDetails = Nothing
            Return dtDP
        Catch ex As Exception
            mdlCommon.ErrorLog(ex)
            Dim oResp As New FuncResponse
            oResp.bStatus = False
            oResp.Msg = " Failed to Process Debit Client "

            Return Nothing
        End Try

    End Function

#End Region

#Region "Get Client Debit Client Trading Details"

    ''' <summary>
    ''' Same pattern as GetProcessDebitClientTrading, but it runs Proc_DrClientTrading and also
    ''' narrows by client code. The three parameters are LoginID, Filter and ClientCode. If any call
    ''' in the Try throws, the method logs the error and returns Nothing.
    ''' </summary>
    Public Function GetProcessDebitClientTradingDetails(ReqStru As ClientPosnRequest) As DataTable
        Try
            Dim dtDPTD As DataTable
            Dim dadDetails As New clsADO
            Dim oResp As FuncResponse
            oResp = New FuncResponse

            Dim oDetails As stClientDetails
            oDetails = New stClientDetails
            dadDetails.BuildNewSQLCommand("Proc_DrClientTrading")
            dadDetails.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, ParameterDirection.Input)
            dadDetails.AddParameterToSQLCommand(SqlDbType.Int, "@Filter", ReqStru.Filter, ParameterDirection.Input)
            ' ClientCode is trimmed the same way as LoginID, so " A12 " is bound as "A12". A
            ' ClientCode of Nothing throws here and ends in the Catch.
            dadDetails.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", ReqStru.ClientCode.Trim, ParameterDirection.Input)

            dtDPTD = dadDetails.GetDataTableFromSP(ConnectionString)


            oResp.bStatus = False
            If Not IsNothing(dtDPTD) Then
                If dtDPTD.Rows.Count < 1 Then

                    oResp.Msg = " Debit Client Trading Details Not found "
                Else
                    oResp.bStatus = True
                    oResp.Msg = ""
                    oResp.oRetObject = dtDPTD

                End If
            Else

                oResp.Msg = " Unable to get Debit Client Trading Details "
            End If
            dadDetails = Nothing
            Return dtDPTD
        Catch ex As Exception
            mdlCommon.ErrorLog(ex)
            Dim oResp As New FuncResponse
            oResp.bStatus = False
            oResp.Msg = " Failed to Process Debit Client Trading Details "

            Return Nothing
        End Try

    End Function

#End Region

#Region "Get Client Online Margin"

    ''' <summary>
    ''' Returns whatever table GetDataTableFromSP yields for the command built below, including an
    ''' empty one. It returns Nothing when that call yields Nothing or when an exception is logged.
    ''' </summary>
    Public Function GetOnlineMrgin(ReqStru As ClientPosnRequest) As DataTable
        Try
            Dim dtDP As DataTable
            Dim dadDetails As New clsADO
            Dim oResp As FuncResponse
            oResp = New FuncResponse

            Dim oDetails As stClientDetails
            oDetails = New stClientDetails
            dadDetails.BuildNewSQLCommand("")

            dtDP = dadDetails.GetDataTableFromSP(ConnectionString)


            oResp.bStatus = False
            If Not IsNothing(dtDP) Then
                If dtDP.Rows.Count < 1 Then

                    oResp.Msg = " Online Margin Data Not found "
                Else
                    oResp.bStatus = True
                    oResp.Msg = ""
                    oResp.oRetObject = dtDP

                End If
            Else

                oResp.Msg = " Unable to get Online Margin Data "
            End If
            dadDetails = Nothing
            Return dtDP
        Catch ex As Exception
            mdlCommon.ErrorLog(ex)
            Dim oResp As New FuncResponse
            oResp.bStatus = False
            oResp.Msg = " Failed to Process Online Margin Data "

            Return Nothing
        End Try

    End Function

#End Region

#Region "Get Scrip Wise Margin For Client"

    ''' <summary>
    ''' Follows the same return contract as GetOnlineMrgin: it gives the raw table from
    ''' GetDataTableFromSP, and Nothing after a logged exception.
    ''' </summary>
    Public Function GetScripMarginClient(ReqStru As ClientPosnRequest) As DataTable
        Try
            Dim dtDP As DataTable
            Dim dadDetails As New clsADO
            Dim oResp As FuncResponse
            oResp = New FuncResponse

            Dim oDetails As stClientDetails
            oDetails = New stClientDetails
            dadDetails.BuildNewSQLCommand("")

            dtDP = dadDetails.GetDataTableFromSP(ConnectionString)


            oResp.bStatus = False
            If Not IsNothing(dtDP) Then
                If dtDP.Rows.Count < 1 Then

                    oResp.Msg = " Scrip Wise Margin For Client Not found "
                Else
                    oResp.bStatus = True
                    oResp.Msg = ""
                    oResp.oRetObject = dtDP

                End If
            Else

                oResp.Msg = " Unable to get Scrip Wise Margin For Client "
            End If
            dadDetails = Nothing
            Return dtDP
        Catch ex As Exception
            mdlCommon.ErrorLog(ex)
            Dim oResp As New FuncResponse
            oResp.bStatus = False
            oResp.Msg = " Failed to Process Scrip Wise Margin For Client "

            Return Nothing
        End Try

    End Function

#End Region

#Region "Get Client Position"

    ''' <summary>
    ''' Follows the same return contract as GetOnlineMrgin: the caller gets the raw table, possibly
    ''' empty, or Nothing after a logged exception.
    ''' </summary>
    Public Function GetClientPosition(ReqStru As ClientPosnRequest) As DataTable
        Try
            Dim dtDP As DataTable
            Dim dadDetails As New clsADO
            Dim oResp As FuncResponse
            oResp = New FuncResponse

            Dim oDetails As stClientDetails
            oDetails = New stClientDetails
            dadDetails.BuildNewSQLCommand("")

            dtDP = dadDetails.GetDataTableFromSP(ConnectionString)


            oResp.bStatus = False
            If Not IsNothing(dtDP) Then
                If dtDP.Rows.Count < 1 Then

                    oResp.Msg = " Client Trading Details Not found "
                Else
                    oResp.bStatus = True
                    oResp.Msg = ""
                    oResp.oRetObject = dtDP

                End If
            Else

                oResp.Msg = " Unable to get Client Trading Details "
            End If
            dadDetails = Nothing
            Return dtDP
        Catch ex As Exception
            mdlCommon.ErrorLog(ex)
            Dim oResp As New FuncResponse
            oResp.bStatus = False
            oResp.Msg = " Failed to Process Client Trading Details "

            Return Nothing
        End Try

    End Function

#End Region

#Region "Get Reconcile Trades"

    ''' <summary>
    ''' Takes a ClientDataNEW rather than a ClientPosnRequest, and only its Filter1 field reaches
    ''' Proc_TradeReconcile. The result is returned as is, or Nothing once an exception is logged.
    ''' </summary>
    Public Function GetReconcileTrades(ReqStru As ClientDataNEW) As DataTable
        Try
            Dim dtDP As DataTable
            Dim oResp As FuncResponse
            oResp = New FuncResponse

            Dim oDetails As stClientDetails
            oDetails = New stClientDetails
            Dim dadDetails As New clsADO
            dadDetails.BuildNewSQLCommand("Proc_TradeReconcile")
            ' The parameter is typed SmallInt, so Filter1 has to fit in the range -32768 to 32767
            ' when it is bound.
            dadDetails.AddParameterToSQLCommand(SqlDbType.SmallInt, "@Filter", ReqStru.Filter1, ParameterDirection.Input)


            dtDP = dadDetails.GetDataTableFromSP(ConnectionString)


            oResp.bStatus = False
            If Not IsNothing(dtDP) Then
                If dtDP.Rows.Count < 1 Then

                    oResp.Msg = " Trades Data Not found "
                Else
                    oResp.bStatus = True
                    oResp.Msg = ""
                    oResp.oRetObject = dtDP

                End If
            Else

                oResp.Msg = " Unable to get Trades Data "
            End If
            dadDetails = Nothing
            Return dtDP
        Catch ex As Exception
            mdlCommon.ErrorLog(ex)
            Dim oResp As New FuncResponse
            oResp.bStatus = False
            oResp.Msg = " Failed to Process Trades Data "

            Return Nothing
        End Try
    End Function
#End Region

#Region "Get Trades Approval"

    ''' <summary>
    ''' Unlike the table-returning readers, this method reports through a FuncResponse. bStatus is
    ''' True only when Proc_GetTradesApproval returns at least one row, and in that case the table
    ''' is placed in oRetObject. Otherwise Msg tells an empty result ("Trades Data Not found") apart
    ''' from a Nothing result ("Unable to get Trades Data").
    ''' </summary>
    Public Function GetTradesApproval() As FuncResponse
        Dim oResp As New FuncResponse
        Try
            Dim oDetails As stClientDetails
            oDetails = New stClientDetails
            Dim dadDetails As New clsADO
            dadDetails.BuildNewSQLCommand("Proc_GetTradesApproval")
            Dim dt As DataTable
            dt = dadDetails.GetDataTableFromSP(ConnectionString)
            ' bStatus is reset to False first, so only the non-empty branch below can report
            ' success.
            oResp.bStatus = False
            If Not IsNothing(dt) Then
                If dt.Rows.Count < 1 Then
                    oResp.Msg = " Trades Data Not found "
                Else
                    oResp.bStatus = True
                    oResp.Msg = ""
                    oResp.oRetObject = dt
                End If
            Else
                oResp.Msg = " Unable to get Trades Data "
            End If
            dadDetails = Nothing
        Catch ex As Exception
            ' The Return sits after End Try, so this path also returns the same oResp, now with
            ' bStatus False and the failure message.
            mdlCommon.ErrorLog(ex)
            oResp.bStatus = False
            oResp.Msg = " Failed to Process Trades Data "
        End Try

        Return oResp
    End Function
    ''' <summary>
    ''' Sends every row whose SELECT column is true to Proc_TradesApproval, one procedure call per
    ''' row. Each call stands alone, so if a later row throws, rows already sent stay approved. If
    ''' an exception is logged, the caller receives bStatus False and the count already approved.
    ''' </summary>
    Public Function GetTradesApproval1(dt As DataTable) As FuncResponse
        ' nCount is declared outside the Try so that the Catch can still report how many rows were
        ' sent before the failure.
        Dim nCount As Integer = 0
        Try
            Dim oResp As New FuncResponse
            Dim oDetails As New stClientDetails
            Dim req As New ClientPosnRequest
            For i As Integer = 0 To dt.Rows.Count - 1
                ' CBool accepts Boolean values and strings such as "True" or "False". A DBNull or
                ' an unconvertible value throws InvalidCastException and sends control to the
                ' Catch, so the rows after it are not looked at.
                If CBool(dt.Rows(i)("SELECT")) = True Then
                    Dim dadDetails As New clsADO
                    dadDetails.BuildNewSQLCommand("Proc_TradesApproval")
                    ' SrNo and ClientCode are passed as the raw cell objects. Conversion to Int
                    ' and VarChar happens at the parameter, so the table must carry values those
                    ' types accept.
                    dadDetails.AddParameterToSQLCommand(SqlDbType.Int, "@SrNo", dt.Rows(i)("SrNo"), ParameterDirection.Input)
                    dadDetails.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", dt.Rows(i)("ClientCode"), ParameterDirection.Input)
                    dadDetails.ExecuteStoredProcedure(ConnectionString)
                    ' nCount is incremented only after ExecuteStoredProcedure returns, so a row
                    ' whose call throws is not counted as approved.
                    nCount += 1
                    oResp.bStatus = True
                    ' Msg is overwritten on every selected row, so it ends up holding the total.
                    ' For example, three selected rows leave "3Approved Successfully", with no
                    ' space between the number and the text.
                    oResp.Msg = CStr(nCount) & "Approved Successfully"
                End If
            Next
            ' If no row has SELECT set to True, neither bStatus nor Msg is assigned, and the
            ' response keeps the values FuncResponse starts with.
            Return oResp
        Catch ex As Exception

            mdlCommon.ErrorLog(ex)
            Dim oResp As New FuncResponse
            oResp.bStatus = False
            ' Example: rows 0 and 3 are selected, row 0 succeeds and row 3's procedure call
            ' throws. nCount is then 1, and the caller gets " Failed to Approve Trades 1
            ' Approved".
            oResp.Msg = " Failed to Approve Trades " & CStr(nCount) & " Approved"
            Return oResp
        End Try
    End Function

    ''' <summary>
    ''' Mirror of GetTradesApproval1 that calls Proc_TradesRejection instead. It has the same rules:
    ''' per-row calls, SELECT must convert to Boolean, rows already sent stay rejected if a later
    ''' one throws, and a logged exception gives bStatus False with the count already rejected.
    ''' </summary>
    Public Function GetTradesRejection(dt As DataTable) As FuncResponse
        Dim nCount As Integer = 0
        Try
            Dim oResp As New FuncResponse
            Dim oDetails As New stClientDetails
            Dim req As New ClientPosnRequest
            For i As Integer = 0 To dt.Rows.Count - 1
                If CBool(dt.Rows(i)("SELECT")) = True Then
                    Dim dadDetails As New clsADO
                    dadDetails.BuildNewSQLCommand("Proc_TradesRejection")
                    dadDetails.AddParameterToSQLCommand(SqlDbType.Int, "@SrNo", dt.Rows(i)("SrNo"), ParameterDirection.Input)
                    dadDetails.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", dt.Rows(i)("ClientCode"), ParameterDirection.Input)
                    dadDetails.ExecuteStoredProcedure(ConnectionString)
                    ' Counting happens after the procedure call returns, as in the approval loop.
                    ' A row that throws is therefore never included in the rejected total.
                    nCount += 1
                    oResp.bStatus = True
                    ' The last selected row sets the final text. For example, two rejections leave
                    ' "2Rejected Successfully".
                    oResp.Msg = CStr(nCount) & "Rejected Successfully"
                End If
            Next
            ' When nothing is selected, this returns a FuncResponse whose status and message were
            ' never set by the loop.
            Return oResp
        Catch ex As Exception

            mdlCommon.ErrorLog(ex)
            Dim oResp As New FuncResponse
            oResp.bStatus = False
            ' Example: three rows are selected and the third call throws. The caller gets " Failed
            ' to Rejected Trades 2 Rejected".
            oResp.Msg = " Failed to Rejected Trades " & CStr(nCount) & " Rejected"
            Return oResp
        End Try
    End Function
#End Region

#Region "Get NBFC Report"

    ''' <summary>
    ''' Runs Proc_NBFCReport with Filter as a SmallInt, so Filter must fit in the range -32768 to
    ''' 32767. The table is returned as is, or Nothing after a logged exception.
    ''' </summary>
    Public Function GetNBFCReport(stReq As ClientPosnRequest) As DataTable
        Try
            Dim dtDP As DataTable
            Dim dadDetails As New clsADO
            Dim oResp As FuncResponse
            oResp = New FuncResponse

            Dim oDetails As stClientDetails
            oDetails = New stClientDetails
            dadDetails.BuildNewSQLCommand("Proc_NBFCReport")
            dadDetails.AddParameterToSQLCommand(SqlDbType.SmallInt, "@Filter", stReq.Filter, ParameterDirection.Input)


            dtDP = dadDetails.GetDataTableFromSP(ConnectionString)


            oResp.bStatus = False
            If Not IsNothing(dtDP) Then
                If dtDP.Rows.Count < 1 Then

                    oResp.Msg = " NBFC Data Not found "
                Else
                    oResp.bStatus = True
                    oResp.Msg = ""
                    oResp.oRetObject = dtDP

                End If
            Else

                oResp.Msg = " Unable to get NBFC Data "
            End If
            dadDetails = Nothing
            Return dtDP
        Catch ex As Exception
            mdlCommon.ErrorLog(ex)
            Dim oResp As New FuncResponse
            oResp.bStatus = False
            oResp.Msg = " Failed to Process Trades Data "

            Return Nothing
        End Try
    End Function
#End Region

#Region "Get Security Margin data"

    ''' <summary>
    ''' Runs Proc_CDispStandardMgn with no parameters bound, so every caller gets the same result
    ''' set for the same database state. It returns that table, or Nothing after a logged exception.
    ''' </summary>
    Public Function GetSecurityMargin(stReq As ClientPosnRequest) As DataTable
        Try
            Dim dtDP As DataTable
            Dim dadDetails As New clsADO
            Dim oResp As FuncResponse
            oResp = New FuncResponse

            Dim oDetails As stClientDetails
            oDetails = New stClientDetails
            dadDetails.BuildNewSQLCommand("Proc_CDispStandardMgn")

            dtDP = dadDetails.GetDataTableFromSP(ConnectionString)


            oResp.bStatus = False
            If Not IsNothing(dtDP) Then
                If dtDP.Rows.Count < 1 Then

                    oResp.Msg = " Security Margin Data Not found "
                Else
                    oResp.bStatus = True
                    oResp.Msg = ""
                    oResp.oRetObject = dtDP

                End If
            Else

                oResp.Msg = " Unable to get Security Margin Data "
            End If
            dadDetails = Nothing
            Return dtDP
        Catch ex As Exception
            mdlCommon.ErrorLog(ex)
            Dim oResp As New FuncResponse
            oResp.bStatus = False
            oResp.Msg = " Failed to Process Security Margin Data "

            Return Nothing
        End Try
    End Function

#End Region

#Region "CircuitObservation 2 Details (Combined)"
    ''' <summary>
    ''' Runs PROC_Dorlalix_CombinedReportIITestingthreaddcurr with eight input parameters taken from
    ''' a single ClientPosnRequest. It returns the table as is, including an empty one, or Nothing
    ''' after a logged exception.
    ''' </summary>
    Public Function GetCircuitObs2Det(stCirObvII As ClientPosnRequest) As DataTable
        Try
            Dim dtCirObsv2Det As DataTable
            Dim dadCirObsv2Det As New clsADO
            Dim oResp As FuncResponse
            oResp = New FuncResponse

            Dim oDetails As stClientDetails
            oDetails = New stClientDetails
            dadCirObsv2Det.BuildNewSQLCommand("PROC_Dorlalix_CombinedReportIITestingthreaddcurr")
            dadCirObsv2Det.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stCirObvII.LoginID.Trim, ParameterDirection.Input)
            dadCirObsv2Det.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stCirObvII.ClientCode.Trim, ParameterDirection.Input)
            ' Several request fields are bound under different parameter names: DataWithZero goes
            ' to @Type, Filter1 to @TradeToday, percent to @Percent, Segment to @GroupId and Eth
            ' to @Coll. A change on either side has to keep this mapping in step.
            dadCirObsv2Det.AddParameterToSQLCommand(SqlDbType.Int, "@Type", stCirObvII.DataWithZero, ParameterDirection.Input)
            dadCirObsv2Det.AddParameterToSQLCommand(SqlDbType.Int, "@Filter", stCirObvII.Filter, ParameterDirection.Input)
            dadCirObsv2Det.AddParameterToSQLCommand(SqlDbType.Int, "@TradeToday", stCirObvII.Filter1, ParameterDirection.Input)
            dadCirObsv2Det.AddParameterToSQLCommand(SqlDbType.Int, "@Percent", stCirObvII.percent, ParameterDirection.Input)
            ' Segment is trimmed before binding, so a Segment of Nothing throws here, just as
            ' LoginID and ClientCode do above. All three failures end in the Catch with a return
            ' value of Nothing.
            dadCirObsv2Det.AddParameterToSQLCommand(SqlDbType.VarChar, "@GroupId", stCirObvII.Segment.Trim, ParameterDirection.Input)
            dadCirObsv2Det.AddParameterToSQLCommand(SqlDbType.Int, "@Coll", stCirObvII.Eth, ParameterDirection.Input)

            dtCirObsv2Det = dadCirObsv2Det.GetDataTableFromSP(ConnectionString)

            oResp.bStatus = False
            If Not IsNothing(dtCirObsv2Det) Then
                If dtCirObsv2Det.Rows.Count < 1 Then

                    oResp.Msg = " Circuit Observation Details Not found "
                Else
                    oResp.bStatus = True
                    oResp.Msg = ""
                    oResp.oRetObject = dtCirObsv2Det

                End If
            Else

                oResp.Msg = " Unable to get Circuit Observation Details "
            End If
            dadCirObsv2Det = Nothing
            Return dtCirObsv2Det
        Catch ex As Exception
            mdlCommon.ErrorLog(ex)
            Dim oResp As New FuncResponse
            oResp.bStatus = False
            oResp.Msg = " Failed to Process Circuit Observation Details "

            Return Nothing
        End Try
    End Function
#End Region
#Region "new M2MReport rxjs"
    ''' <summary>
    ''' Runs PROC_ALTADOR_M2MReport1 with no parameters and reports through a FuncResponse. There
    ''' are three outcomes: rows give bStatus True with the table in oRetObject, an empty table
    ''' gives "No Data", and a Nothing result gives "Unable to get M2M Report".
    ''' </summary>
    Public Function GetNewM2MReport(ByVal stReqData As ClientPosnRequest) As FuncResponse
        Try
            Dim oResp As New FuncResponse
            oResp.bStatus = False
            Dim dtstM2MDetRep As DataTable
            Dim dadM2MRepDet As New clsADO
            dadM2MRepDet.BuildNewSQLCommand("PROC_ALTADOR_M2MReport1")
            dtstM2MDetRep = dadM2MRepDet.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(dtstM2MDetRep) Then
                ' The negated test is true only when Rows.Count is at least 1, which makes this
                ' the success branch.
                If Not dtstM2MDetRep.Rows.Count < 1 Then
                    oResp.bStatus = True
                    oResp.Msg = ""
                    oResp.oRetObject = dtstM2MDetRep
                Else
                    oResp.Msg = "No Data"
                End If
            Else
                oResp.Msg = "Unable to get M2M Report"
            End If
            Return oResp
        Catch Ex As Exception
            mdlCommon.ErrorLog(Ex)
            ' The Catch builds a fresh response with an object initializer, so the caller receives
            ' only bStatus False and the failure text.
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process M2M Report"}
        End Try
    End Function

#End Region

#Region "OIV Summary Commodity(TM)"
    Public Function GetCombinedTMOIV(stReq As ClientPosnRequest) As DataTable
        Try
            Dim dtCombTMOIV As DataTable
            Dim dadCombTMOIV As New clsADO
            Dim oResp As FuncResponse
            oResp = New FuncResponse

            Dim oDetails As stClientDetails
            oDetails = New stClientDetails
            dadCombTMOIV.BuildNewSQLCommand("Proc_OpenInterestComm")
            ' No Trim is called here, so LoginID and ClientCode values of Nothing are not
            ' dereferenced and go to clsADO unchanged.
            dadCombTMOIV.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stReq.LoginID, ParameterDirection.Input)
            dadCombTMOIV.AddParameterToSQLCommand(SqlDbType.VarChar, "@TMCode", stReq.ClientCode, ParameterDirection.Input)
            dtCombTMOIV = dadCombTMOIV.GetDataTableFromSP(ConnectionString)

            oResp.bStatus = False
            If Not IsNothing(dtCombTMOIV) Then
                If dtCombTMOIV.Rows.Count < 1 Then

                    oResp.Msg = " TM OIV Data Not found "
                Else
                    oResp.bStatus = True
                    oResp.Msg = ""
                    oResp.oRetObject = dtCombTMOIV

                End If
            Else

                oResp.Msg = " Unable to get TM OIV Data "
            End If
            dadCombTMOIV = Nothing
            Return dtCombTMOIV
        Catch ex As Exception
            mdlCommon.ErrorLog(ex)
            Dim oResp As New FuncResponse
            oResp.bStatus = False
            oResp.Msg = " Failed to Process TM OIV Data "

            Return Nothing
        End Try
    End Function
#End Region

#Region "OIV Summary Commodity(Client)"
    Public Function GetCombinedClientOIV(stReq As ClientPosnRequest) As DataTable
        Try
            Dim dtCombClientOIV As DataTable
            Dim dadCombClientOIV As New clsADO
            Dim oResp As FuncResponse
            oResp = New FuncResponse

            Dim oDetails As stClientDetails
            oDetails = New stClientDetails
            dadCombClientOIV.BuildNewSQLCommand("Proc_OpenInterestComm_CLIENT")
            dadCombClientOIV.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stReq.LoginID, ParameterDirection.Input)
            dadCombClientOIV.AddParameterToSQLCommand(SqlDbType.VarChar, "@TMCode", stReq.ClientCode, ParameterDirection.Input)
            dtCombClientOIV = dadCombClientOIV.GetDataTableFromSP(ConnectionString)

            oResp.bStatus = False
            If Not IsNothing(dtCombClientOIV) Then
                If dtCombClientOIV.Rows.Count < 1 Then

                    oResp.Msg = " Client OIV Data Not found "
                Else
                    oResp.bStatus = True
                    oResp.Msg = ""
                    oResp.oRetObject = dtCombClientOIV

                End If
            Else

                oResp.Msg = " Unable to get Client OIV Data "
            End If
            dadCombClientOIV = Nothing
            Return dtCombClientOIV
        Catch ex As Exception
            mdlCommon.ErrorLog(ex)
            Dim oResp As New FuncResponse
            oResp.bStatus = False
            oResp.Msg = " Failed to Process Client OIV Data "

            Return Nothing
        End Try
    End Function
#End Region

#Region "TM Limit(COMB)"
    Public Function GetCombinedTMLimit(stReq As ClientPosnRequest) As DataTable
        Try
            Dim dtCombTMLimitNew As DataTable
            Dim dadCombTMLimitNew As New clsADO
            Dim oResp As FuncResponse
            oResp = New FuncResponse

            Dim oDetails As stClientDetails
            oDetails = New stClientDetails
            dadCombTMLimitNew.BuildNewSQLCommand("PROC_Globe_CommodityTMReport1")
            dadCombTMLimitNew.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stReq.LoginID, ParameterDirection.Input)
            ' Filter is bound here as Int under the name @FilterType, while most other methods in
            ' this class send it as @Filter.
            dadCombTMLimitNew.AddParameterToSQLCommand(SqlDbType.Int, "@FilterType", stReq.Filter, ParameterDirection.Input)
            dtCombTMLimitNew = dadCombTMLimitNew.GetDataTableFromSP(ConnectionString)

            oResp.bStatus = False
            If Not IsNothing(dtCombTMLimitNew) Then
                If dtCombTMLimitNew.Rows.Count < 1 Then

                    oResp.Msg = " TM Limit Data Not found "
                Else
                    oResp.bStatus = True
                    oResp.Msg = ""
                    oResp.oRetObject = dtCombTMLimitNew

                End If
            Else

                oResp.Msg = " Unable to get TM Limit Data "
            End If
            dadCombTMLimitNew = Nothing
            Return dtCombTMLimitNew
        Catch ex As Exception
            mdlCommon.ErrorLog(ex)
            Dim oResp As New FuncResponse
            oResp.bStatus = False
            oResp.Msg = " Failed to Process TM Limit Data "

            Return Nothing
        End Try
    End Function
#End Region

End Class
