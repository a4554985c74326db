Imports System.Data.SqlClient
Imports ClassLibrary.mdlCommon
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlStructure
Imports xHawkEyeDataLayer.mdlCommon


Partial Public Class clsBusLogic : Inherits clsLimit
    ''' <summary>
    ''' Runs the stress point procedure for the trimmed login. It returns bStatus True, with the
    ''' table in oRetObject, only when at least one row comes back. An empty table and a missing
    ''' table both return False, with different messages. Any exception is logged and returned as a
    ''' failure instead of being thrown.
    ''' </summary>
    Public Function GetStressPointReportData(ByVal stReq As ClientPosnRequest) As FuncResponse

        Try
            ' The response is filled in below and returned at one point. The Catch builds a
            ' separate response, so a half-filled one is never handed back after an exception.
            Dim stRetResponse As New FuncResponse
            ' Starts as False so that every path except the single success branch returns a
            ' failure.
            stRetResponse.bStatus = False

            Dim oDT As DataTable
            ' Each call creates its own clsADO, so the command and parameters built below belong
            ' to this call alone. No other report method in this class reuses them.
            Dim oDB As New clsADO

            ' Parameters are added to the command built here, so this call comes before them.
            oDB.BuildNewSQLCommand(g_SP_PROC_StressPoint)
            ' Trim throws when LoginID is Nothing, and the Catch turns that into a failure
            ' response. The same holds for every trimmed request field in this class.
            oDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)

            ' The procedure runs here with only the trimmed login. The result is either a table or
            ' Nothing, and the two nested branches below tell those cases apart.
            oDT = oDB.GetDataTableFromSP(ConnectionString)

            If IsNothing(oDT) = False Then
                ' Zero rows counts as a failure, so callers never get an empty table with bStatus
                ' True.
                If oDT.Rows.Count >= 1 Then
                    stRetResponse.bStatus = True
                    stRetResponse.Msg = ""
                    stRetResponse.oRetObject = oDT
                Else
                    stRetResponse.Msg = "UserId ise TurnOver Data Not found"
                End If

            Else
                ' Reached when GetDataTableFromSP gives back Nothing instead of a table. The
                ' message differs from the empty-table one, so a caller can tell the two outcomes
                ' apart by text.
                stRetResponse.Msg = "Unable to get UserId ise TurnOver Data"
            End If

            Return stRetResponse

        Catch ex As Exception
            ' Logged here because the caller only receives the fixed message, not the exception.
            ErrorLog(ex)
            ' Example: a request whose LoginID is Nothing throws at Trim and lands here. The
            ' caller then gets bStatus False, this message, and no oRetObject.
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process UserId ise TurnOver Report "}
        End Try
    End Function

    ''' <summary>
    ''' Same contract as GetStressPointReportData, run against g_SP_PROC_GlobeUserIdwiseTO with only
    ''' the login.
    ''' </summary>
    Public Function GetGlobeUserIdwiseTOData(ByVal stReq As ClientPosnRequest) As FuncResponse

        Try
            Dim stRetResponse As New FuncResponse
            stRetResponse.bStatus = False

            Dim oDT As DataTable
            Dim oDB As New clsADO

            ' The command carries only the trimmed login. None of the other request fields read
            ' elsewhere in this class, such as Segment, Series or BranchCode, is sent.
            oDB.BuildNewSQLCommand(g_SP_PROC_GlobeUserIdwiseTO)
            oDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)

            oDT = oDB.GetDataTableFromSP(ConnectionString)

            If IsNothing(oDT) = False Then
                ' The test is the same as Count > 0, so a table with a single row already counts
                ' as success.
                If oDT.Rows.Count >= 1 Then
                    stRetResponse.bStatus = True
                    stRetResponse.Msg = ""
                    stRetResponse.oRetObject = oDT
                Else
                    ' This message and the one in the Else below match those of
                    ' GetGlobeMaxMgnUtilizationData, so the text alone does not show which of the
                    ' two methods ran.
                    stRetResponse.Msg = "Stress Report Data Not found"
                End If

            Else
                stRetResponse.Msg = "Unable to get stress Report Data"
            End If

            Return stRetResponse

        Catch ex As Exception
            ErrorLog(ex)
            ' The exception itself is not passed to the caller. Only ErrorLog receives it, and the
            ' returned message is fixed.
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Stress Report "}
        End Try
    End Function
    ''' <summary>
    ''' Same contract as GetStressPointReportData, run against g_SP_PROC_GlobeMaxMgnUtilization with
    ''' only the login.
    ''' </summary>
    Public Function GetGlobeMaxMgnUtilizationData(ByVal stReq As ClientPosnRequest) As FuncResponse

        Try
            Dim stRetResponse As New FuncResponse
            stRetResponse.bStatus = False

            Dim oDT As DataTable
            Dim oDB As New clsADO

            ' Apart from the procedure name, this method is built exactly like
            ' GetGlobeUserIdwiseTOData, including its three messages.
            oDB.BuildNewSQLCommand(g_SP_PROC_GlobeMaxMgnUtilization)
            oDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)

            oDT = oDB.GetDataTableFromSP(ConnectionString)

            If IsNothing(oDT) = False Then
                ' A table with zero rows is treated the same as a failure. bStatus stays False and
                ' oRetObject stays unset.
                If oDT.Rows.Count >= 1 Then
                    stRetResponse.bStatus = True
                    stRetResponse.Msg = ""
                    stRetResponse.oRetObject = oDT
                Else
                    stRetResponse.Msg = "Stress Report Data Not found"
                End If

            Else
                stRetResponse.Msg = "Unable to get stress Report Data"
            End If

            Return stRetResponse

        Catch ex As Exception
            ' ErrorLog runs before the failure response is built. A problem reached while logging
            ' would therefore leave the Catch without returning this response.
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Stress Report "}
        End Try
    End Function


    ''' <summary>
    ''' Same contract as GetStressPointReportData, run against g_SP_PROC_JMCashReport with only the
    ''' login.
    ''' </summary>
    Public Function GetJMCashReportData(ByVal stReq As ClientPosnRequest) As FuncResponse

        Try
            Dim stRetResponse As New FuncResponse
            stRetResponse.bStatus = False

            Dim oDT As DataTable
            Dim oDB As New clsADO

            ' Only the procedure and the messages set this method apart from the other login-only
            ' reports above.
            oDB.BuildNewSQLCommand(g_SP_PROC_JMCashReport)
            oDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)

            oDT = oDB.GetDataTableFromSP(ConnectionString)

            If IsNothing(oDT) = False Then
                If oDT.Rows.Count >= 1 Then
                    stRetResponse.bStatus = True
                    stRetResponse.Msg = ""
                    stRetResponse.oRetObject = oDT
                Else
                    ' An empty result gives this message with bStatus False, while a missing table
                    ' gives the message in the Else below.
                    stRetResponse.Msg = "Cash Report Data Not found"
                End If

            Else
                stRetResponse.Msg = "Unable to get Cash Report Data"
            End If

            Return stRetResponse

        Catch ex As Exception
            ErrorLog(ex)
            ' Every exception, whether from Trim on a Nothing login or from the database call,
            ' ends in this same message.
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Cash Report "}
        End Try
    End Function

    ''' <summary>
    ''' Returns a summary table for a login, narrowed by a second integer value taken from the
    ''' request. It follows the same contract as the reports above. bStatus is True, with the table
    ''' in oRetObject, only when at least one row comes back. An empty or missing table gives False
    ''' with its own message, and any exception is logged and returned as a failure.
    ''' </summary>
    Public Function GetJMAllSegmentSummary(ByVal stSummReq As ClientPosnRequest) As FuncResponse
        Dim sMarkerTEXT As String = ""
        Try
            Dim stRetResponse As New FuncResponse
            stRetResponse.bStatus = False

            Dim oDT As DataTable
            Dim oDB As New clsADO

            oDB.BuildNewSQLCommand(g_SP_PROC_JMAllSegSummReport)
            oDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stSummReq.LoginID.Trim, ParameterDirection.Input)
            ' DataWithZero is sent unchanged as the integer @Type, with no Trim. This second
            ' parameter is what sets the method apart from the login-only reports.
            oDB.AddParameterToSQLCommand(SqlDbType.Int, "@Type", stSummReq.DataWithZero, ParameterDirection.Input)
            ' Both parameters are added before this call, because the command runs here with
            ' whatever it holds at this point.
            oDT = oDB.GetDataTableFromSP(ConnectionString)

            If IsNothing(oDT) = False Then
                If oDT.Rows.Count >= 1 Then
                    stRetResponse.bStatus = True
                    stRetResponse.Msg = ""
                    stRetResponse.oRetObject = oDT
                Else
                    ' An empty table gives this message, and a missing table gives the one in the
                    ' Else below. Both leave bStatus False.
                    stRetResponse.Msg = "No  Client Summary found"
                End If

            Else
                stRetResponse.Msg = "Unable to get Client Summary"
            End If

            Return stRetResponse

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process " + sMarkerTEXT.Trim + " Client Summary"}
        End Try
    End Function

    ''' <summary>
    ''' Filters by segment and series as well as by login. Segment and Series are trimmed, so
    ''' Nothing in either one fails the same way a missing login does.
    ''' </summary>
    Public Function GetEnrichM2MReportData(ByVal stReqData As ClientPosnRequest) As FuncResponse

        Try
            Dim stRetResponse As New FuncResponse
            stRetResponse.bStatus = False

            Dim oDT As DataTable
            Dim oDB As New clsADO

            ' Four parameters go on this command in the order shown. The first three are trimmed
            ' text, and the fourth comes from iFromDate.
            oDB.BuildNewSQLCommand(g_SP_PROC_EnrichM2MReport)
            oDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReqData.LoginID.Trim, ParameterDirection.Input)
            oDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stReqData.Segment.Trim, ParameterDirection.Input)
            oDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@Series", stReqData.Series.Trim, ParameterDirection.Input)
            oDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@Value", stReqData.iFromDate, ParameterDirection.Input) 'use for value only
            ' If LoginID, Segment or Series is Nothing, the Trim calls above throw before this
            ' line is reached. The procedure therefore never runs with one of them missing.
            oDT = oDB.GetDataTableFromSP(ConnectionString)

            If IsNothing(oDT) = False Then
                If oDT.Rows.Count >= 1 Then
                    stRetResponse.bStatus = True
                    stRetResponse.Msg = ""
                    stRetResponse.oRetObject = oDT
                Else
                    ' Zero rows gives this message with bStatus False, so callers never see an
                    ' empty table reported as success.
                    stRetResponse.Msg = "No Data For M2M Report II"
                End If

            Else
                stRetResponse.Msg = "Unable to get M2M Report II"
            End If

            Return stRetResponse

        Catch ex As Exception
            ErrorLog(ex)
            ' Any exception from the four parameter lines or from the procedure call ends here
            ' with this one fixed message.
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process M2M Report II"}
        End Try
    End Function

    ''' <summary>
    ''' Day end variant. It takes only the login and follows the same row-count contract.
    ''' </summary>
    Public Function GetEnrichDayEndM2MReportData(ByVal stReqData As ClientPosnRequest) As FuncResponse

        Try
            Dim stRetResponse As New FuncResponse
            stRetResponse.bStatus = False

            Dim oDT As DataTable
            Dim oDB As New clsADO

            ' Unlike GetEnrichM2MReportData, no segment, series or value is sent. Nothing in those
            ' request fields therefore cannot make this call fail.
            oDB.BuildNewSQLCommand(g_SP_PROC_ENRICH_DayEndM2MReport)
            oDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReqData.LoginID.Trim, ParameterDirection.Input)

            oDT = oDB.GetDataTableFromSP(ConnectionString)

            If IsNothing(oDT) = False Then
                If oDT.Rows.Count >= 1 Then
                    stRetResponse.bStatus = True
                    stRetResponse.Msg = ""
                    stRetResponse.oRetObject = oDT
                Else
                    ' An empty result and a missing table give different messages, but both return
                    ' bStatus False with no oRetObject.
                    stRetResponse.Msg = "No Data For Day End M2M Report"
                End If

            Else
                stRetResponse.Msg = "Unable to get Day End M2M Report"
            End If

            Return stRetResponse

        Catch ex As Exception
            ErrorLog(ex)
            ' The exception goes to ErrorLog only. The caller sees this message with bStatus
            ' False.
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Day End M2M Report"}
        End Try
    End Function
    ''' <summary>
    ''' This method and the two after it share the same messages. A message alone therefore does not
    ''' tell the caller which procedure ran.
    ''' </summary>
    Public Function GetRaldavelOptionFNOM2MData(ByVal stReqData As ClientPosnRequest) As FuncResponse

        Try
            Dim stRetResponse As New FuncResponse
            stRetResponse.bStatus = False

            Dim oDT As DataTable
            Dim oDB As New clsADO

            oDB.BuildNewSQLCommand(g_SP_PROC_RaldavelOptionFNOM2M)
            ' The trimmed login is the only input, as in the other login-only reports. A Nothing
            ' login throws here and is handled by the Catch.
            oDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@loginID", stReqData.LoginID.Trim, ParameterDirection.Input)

            oDT = oDB.GetDataTableFromSP(ConnectionString)

            If IsNothing(oDT) = False Then
                If oDT.Rows.Count >= 1 Then
                    stRetResponse.bStatus = True
                    stRetResponse.Msg = ""
                    stRetResponse.oRetObject = oDT
                Else
                    ' This text is shared word for word with the two methods that follow.
                    stRetResponse.Msg = "No Data For Option FNO M2M Report"
                End If

            Else
                stRetResponse.Msg = "Unable to get Option FNO M2M Report"
            End If

            Return stRetResponse

        Catch ex As Exception
            ErrorLog(ex)
            ' The failure message here is also shared with the next two methods, so a logged
            ' exception cannot be tied to one of the three by this message alone.
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Option FNO M2M Report"}
        End Try
    End Function
    ''' <summary>
    ''' Same contract as GetRaldavelOptionFNOM2MData, run against g_SP_PROC_RaldavelOptionFNOM2MNew.
    ''' </summary>
    Public Function GetRaldavelOptionFNOM2MNewData(ByVal stReqData As ClientPosnRequest) As FuncResponse

        Try
            Dim stRetResponse As New FuncResponse
            stRetResponse.bStatus = False

            Dim oDT As DataTable
            Dim oDB As New clsADO

            ' Only this procedure name differs from GetRaldavelOptionFNOM2MData. The parameter,
            ' checks and messages are the same.
            oDB.BuildNewSQLCommand(g_SP_PROC_RaldavelOptionFNOM2MNew)
            oDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@loginID", stReqData.LoginID.Trim, ParameterDirection.Input)

            oDT = oDB.GetDataTableFromSP(ConnectionString)

            If IsNothing(oDT) = False Then
                ' One row or more counts as success. The table is returned as it came from the
                ' procedure, with no filtering or reshaping here.
                If oDT.Rows.Count >= 1 Then
                    stRetResponse.bStatus = True
                    stRetResponse.Msg = ""
                    stRetResponse.oRetObject = oDT
                Else
                    stRetResponse.Msg = "No Data For Option FNO M2M Report"
                End If

            Else
                stRetResponse.Msg = "Unable to get Option FNO M2M Report"
            End If

            Return stRetResponse

        Catch ex As Exception
            ErrorLog(ex)
            ' Same fixed message as the other two Option FNO methods, with the exception passed
            ' only to ErrorLog.
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Option FNO M2M Report"}
        End Try
    End Function

    ''' <summary>
    ''' Same contract as GetRaldavelOptionFNOM2MData, run against
    ''' g_SP_PROC_RaldavelOptionFNOM2MNew1.
    ''' </summary>
    Public Function GetRaldavelOptionFNOM2MNew1Data(ByVal stReqData As ClientPosnRequest) As FuncResponse

        Try
            Dim stRetResponse As New FuncResponse
            stRetResponse.bStatus = False

            Dim oDT As DataTable
            Dim oDB As New clsADO

            ' Only this procedure name differs from the two methods above. The parameter, checks
            ' and messages are the same.
            oDB.BuildNewSQLCommand(g_SP_PROC_RaldavelOptionFNOM2MNew1)
            oDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@loginID", stReqData.LoginID.Trim, ParameterDirection.Input)

            oDT = oDB.GetDataTableFromSP(ConnectionString)

            If IsNothing(oDT) = False Then
                If oDT.Rows.Count >= 1 Then
                    stRetResponse.bStatus = True
                    stRetResponse.Msg = ""
                    stRetResponse.oRetObject = oDT
                Else
                    ' A caller that needs to know which of the three procedures gave no rows must
                    ' track which method it called, because this text is the same in all three.
                    stRetResponse.Msg = "No Data For Option FNO M2M Report"
                End If

            Else
                stRetResponse.Msg = "Unable to get Option FNO M2M Report"
            End If

            Return stRetResponse

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Option FNO M2M Report"}
        End Try
    End Function

    ''' <summary>
    ''' Takes only the login and follows the same row-count contract.
    ''' </summary>
    Public Function GetAlvomexCombinedM2MReportData(ByVal stReqData As ClientPosnRequest) As FuncResponse

        Try
            Dim stRetResponse As New FuncResponse
            stRetResponse.bStatus = False

            Dim oDT As DataTable
            Dim oDB As New clsADO

            ' The command takes only the trimmed login, like the other single-parameter reports in
            ' this class.
            oDB.BuildNewSQLCommand(g_SP_Proc_AlvomexCombinedM2Mreport)
            oDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReqData.LoginID.Trim, ParameterDirection.Input)

            oDT = oDB.GetDataTableFromSP(ConnectionString)

            If IsNothing(oDT) = False Then
                If oDT.Rows.Count >= 1 Then
                    stRetResponse.bStatus = True
                    stRetResponse.Msg = ""
                    stRetResponse.oRetObject = oDT
                Else
                    ' Zero rows gives this message with bStatus False. A missing table gives the
                    ' message in the Else below.
                    stRetResponse.Msg = "No Data For Combined M2M Report"
                End If

            Else
                stRetResponse.Msg = "Unable to get Combined M2M Report"
            End If

            Return stRetResponse

        Catch ex As Exception
            ErrorLog(ex)
            ' The exception is logged, and the caller gets this fixed message with no oRetObject.
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Combined M2M Report"}
        End Try
    End Function

    ''' <summary>
    ''' Takes only the login and follows the same row-count contract.
    ''' </summary>
    Public Function GetGrossMarginData(ByVal stReqData As ClientPosnRequest) As FuncResponse

        Try
            Dim stRetResponse As New FuncResponse
            stRetResponse.bStatus = False

            Dim oDT As DataTable
            Dim oDB As New clsADO

            ' Only the trimmed login is sent, so the same login always gives the same parameter
            ' set for this procedure.
            oDB.BuildNewSQLCommand(g_SP_Proc_GrossMargin)
            oDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReqData.LoginID.Trim, ParameterDirection.Input)

            oDT = oDB.GetDataTableFromSP(ConnectionString)

            If IsNothing(oDT) = False Then
                If oDT.Rows.Count >= 1 Then
                    stRetResponse.bStatus = True
                    stRetResponse.Msg = ""
                    stRetResponse.oRetObject = oDT
                Else
                    ' This message ends with a space, unlike the one for a missing table, so a
                    ' caller comparing texts has to match it exactly.
                    stRetResponse.Msg = "No Data For All Segment Gross Margin "
                End If

            Else
                stRetResponse.Msg = "Unable to get All Segment Gross Margin"
            End If

            Return stRetResponse

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process All Segment Gross Margin"}
        End Try
    End Function

    ''' <summary>
    ''' Returns a report table for a login and a branch. bStatus is True, with the table in
    ''' oRetObject, only when at least one row comes back. An empty or missing table gives False
    ''' with its own message, and any exception is logged and returned as a failure.
    ''' </summary>
    Public Function GetAlvomexM2MReportIIIData(ByVal stReqData As ClientPosnRequest) As FuncResponse

        Try
            Dim stRetResponse As New FuncResponse
            stRetResponse.bStatus = False

            Dim oDT As DataTable
            Dim oDB As New clsADO

            oDB.BuildNewSQLCommand(g_SP_PROC_AlvomexM2MReportIII)
            oDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReqData.LoginID.Trim, ParameterDirection.Input)
            ' BranchCode is trimmed and sent as @BranchID. A Nothing branch fails the call the
            ' same way a Nothing login does. An empty one trims to an empty string and is passed
            ' on as such.
            oDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchID", stReqData.BranchCode.Trim, ParameterDirection.Input)

            oDT = oDB.GetDataTableFromSP(ConnectionString)

            If IsNothing(oDT) = False Then
                If oDT.Rows.Count >= 1 Then
                    stRetResponse.bStatus = True
                    stRetResponse.Msg = ""
                    stRetResponse.oRetObject = oDT
                Else
                    ' An empty table gives this message, and a missing table gives the one below.
                    ' In both cases oRetObject is left unset.
                    stRetResponse.Msg = "No Data For M2M Report III"
                End If

            Else
                stRetResponse.Msg = "Unable to get M2M Report III"
            End If

            Return stRetResponse

        Catch ex As Exception
            ErrorLog(ex)
            ' Any exception, including one from Trim on a Nothing BranchCode, ends in this fixed
            ' message.
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process M2M Report III"}
        End Try
    End Function

    ''' <summary>
    ''' Takes a MarginShortFallReply but uses only its LoginID. Cheque rows come back in oRetObject
    ''' under the same row-count contract.
    ''' </summary>
    Public Function GetCheque(ByVal stSendReq As MarginShortFallReply) As FuncResponse
        Try
            Dim stRetResponse As New FuncResponse
            stRetResponse.bStatus = False
            Dim oDT As DataTable
            Dim oDB As New clsADO

            ' The command takes only the trimmed login from the MarginShortFallReply. No other
            ' field of the request is read here.
            oDB.BuildNewSQLCommand(g_SP_PROC_ChequeDetails)
            oDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stSendReq.LoginID.Trim, ParameterDirection.Input)
            oDT = oDB.GetDataTableFromSP(ConnectionString)

            If IsNothing(oDT) = False Then
                If oDT.Rows.Count >= 1 Then
                    ' These three lines set the same values as in the other methods, only in a
                    ' different order. None of them can throw, so the response comes out the same.
                    stRetResponse.Msg = ""
                    stRetResponse.oRetObject = oDT
                    stRetResponse.bStatus = True
                Else
                    ' An empty table gives this message, and a missing table gives the one in the
                    ' Else below. Both return bStatus False.
                    stRetResponse.Msg = "Cheque Details not found"
                End If
            Else
                stRetResponse.Msg = "Unable to get Cheque Details"
            End If
            Return stRetResponse
        Catch ex As Exception
            ErrorLog(ex)
            ' The exception goes to ErrorLog. The caller sees only this message with bStatus
            ' False.
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Cheque Reply Request"}
        End Try
    End Function

    ''' <summary>
    ''' Writes one cheque record and reads no result back. Success means only that the procedure
    ''' call did not throw, and Msg is left unset on success.
    ''' </summary>
    Public Function SaveChequedetails(ByVal stSendReq As MarginShortFallReply_Data) As FuncResponse
        Try
            Dim stRetResponse As New FuncResponse
            stRetResponse.bStatus = False
            Dim oDB As New clsADO

            ' All six parameters must be added after this call and before ExecuteStoredProcedure,
            ' which runs the command as built at that point.
            oDB.BuildNewSQLCommand(g_SP_PROC_SaveChequeDetails)
            ' PARTY_CODE is passed as it stands, while the text fields below are trimmed. If any
            ' of those trimmed fields is Nothing, the save fails through the Catch.
            oDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stSendReq.PARTY_CODE, ParameterDirection.Input)
            ' chqamount and chqno are declared as Int parameters and passed without Trim, so they
            ' cannot fail the call the way the trimmed text fields can.
            oDB.AddParameterToSQLCommand(SqlDbType.Int, "@chqamount", stSendReq.chqamount, ParameterDirection.Input)
            oDB.AddParameterToSQLCommand(SqlDbType.Int, "@chqno", stSendReq.chqno, ParameterDirection.Input)
            oDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@chqdate", stSendReq.chqdate.Trim, ParameterDirection.Input)
            oDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@Nameofbank", stSendReq.Nameofbank.Trim, ParameterDirection.Input)
            oDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@REMARK", stSendReq.Remarks.Trim, ParameterDirection.Input)

            ' Nothing is read back from the procedure. No row count or output value is checked, so
            ' a call that affects no rows still counts as saved.
            oDB.ExecuteStoredProcedure(ConnectionString, Nothing)
            ' Reached only when ExecuteStoredProcedure returned without an exception.
            stRetResponse.bStatus = True
            Return stRetResponse
        Catch ex As Exception
            ErrorLog(ex)
            ' Example: a record whose Nameofbank is Nothing throws at Trim before the procedure
            ' runs. The caller gets bStatus False with this message, and nothing is written.
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Save Cheque Details"}
        End Try
    End Function

    ''' <summary>
    ''' Returns a portfolio table for a login, narrowed by an integer filter and by a scrip value
    ''' taken from the request. bStatus is True, with the table in oRetObject, only when at least
    ''' one row comes back. An empty or missing table gives False with its own message, and any
    ''' exception is logged and returned as a failure.
    ''' </summary>
    Public Function GetGlClWiseScripWisePortfolioData(ByVal stReqData As ClientPosnRequest) As FuncResponse

        Try
            Dim stRetResponse As New FuncResponse
            stRetResponse.bStatus = False

            Dim oDT As DataTable
            Dim oDB As New clsADO

            oDB.BuildNewSQLCommand(g_SP_PROC_Globe_ClientWiseScripWisePortFolio)
            oDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReqData.LoginID.Trim, ParameterDirection.Input)
            ' Filter is sent unchanged as the integer @Filter, with no Trim, so it cannot fail the
            ' call here.
            oDB.AddParameterToSQLCommand(SqlDbType.Int, "@Filter", stReqData.Filter, ParameterDirection.Input)
            ' The value for @Scrip comes from the Segment field, so a caller filtering by scrip
            ' must put that value in Segment. Nothing in Segment fails the call through Trim.
            oDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@Scrip", stReqData.Segment.Trim, ParameterDirection.Input)

            oDT = oDB.GetDataTableFromSP(ConnectionString)

            If IsNothing(oDT) = False Then
                If oDT.Rows.Count >= 1 Then
                    stRetResponse.bStatus = True
                    stRetResponse.Msg = ""
                    stRetResponse.oRetObject = oDT
                Else
                    ' This message and the one below are the same as in
                    ' GetClWiseScripWisePortfolioData, so the text alone does not show which
                    ' method ran.
                    stRetResponse.Msg = "No Data For ClientWise ScripWise Port Folio Report"
                End If

            Else
                stRetResponse.Msg = "Unable to get ClientWise ScripWise Port Folio Report"
            End If

            Return stRetResponse

        Catch ex As Exception
            ErrorLog(ex)
            ' Any exception from the three parameter lines or from the procedure call ends in this
            ' message.
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process ClientWise ScripWise Port Folio Report"}
        End Try
    End Function
    Public Function GetClWiseScripWisePortfolioData(ByVal stReqData As stClientPosnRequestNew) As FuncResponse
        Try
            Dim stRetResponse As New FuncResponse
            stRetResponse.bStatus = False
            Dim oDT As DataTable
            Dim oDB As New clsADO

            oDB.BuildNewSQLCommand(g_SP_PROC_ClientWiseScripWisePortFolio)

            ' The login is always sent and trimmed, so a Nothing LoginID fails here even when
            ' ClientCode is empty.
            oDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReqData.LoginID.Trim, ParameterDirection.Input)

            ' An empty ClientCode leaves @Scrip off the command. Nothing does the same, because
            ' Visual Basic compares Nothing as equal to an empty string. The value is not trimmed,
            ' so a code of only spaces still adds the parameter.
            If stReqData.ClientCode <> "" Then
                oDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@Scrip", stReqData.ClientCode, ParameterDirection.Input)
            End If

            ' When @Scrip is left off, the procedure runs with the login alone. Any value for
            ' @Scrip must then come from a default in the procedure itself.
            oDT = oDB.GetDataTableFromSP(ConnectionString)

            ' This is the same check as IsNothing(oDT) = False in the other methods. Only the way
            ' it is written differs.
            If Not IsNothing(oDT) Then
                If oDT.Rows.Count >= 1 Then
                    stRetResponse.bStatus = True
                    stRetResponse.Msg = ""
                    stRetResponse.oRetObject = oDT
                Else
                    ' Same empty-result message as GetGlClWiseScripWisePortfolioData, with bStatus
                    ' False and no oRetObject.
                    stRetResponse.Msg = "No Data For ClientWise ScripWise Port Folio Report"
                End If

            Else
                stRetResponse.Msg = "Unable to get ClientWise ScripWise Port Folio Report"
            End If

            Return stRetResponse

        Catch ex As Exception
            ErrorLog(ex)
            ' The exception goes to ErrorLog only. The caller receives this message, which is
            ' shared with GetGlClWiseScripWisePortfolioData.
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process ClientWise ScripWise Port Folio Report"}
        End Try
    End Function
End Class
