' Settles the day's client withdrawal (payout) requests, resets limit data, reads the last process
' time, updates payout remarks, and computes withdrawable cash and net margin. PROCESSPAYOUTS
' takes candidate rows from Proc_NetMarginPayout, lets PerformCalc decide each row, then marks
' that client's same-day WithDrawalRequest, MorningLiquidation and TempPayouts rows approved or
' rejected. Each database call uses a new clsADO against LimitConnectionString. Methods returning
' a FuncResponse start with bStatus False and set it True only on success. Every method logs
' exceptions through ErrorLog and does not rethrow them.
Imports ClassLibrary
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure

Partial Public Class clsLimit

#Region "Clients Fund Control Functions"

    Public Function PROCESSPAYOUTS() As FuncResponse
        Dim oRes As New FuncResponse
        Try
            oRes.bStatus = False
            Dim sSQL As String = ""
            Dim oADO As New clsADO
            Dim bStatus As Boolean
            Dim dt As New DataTable
            Dim bisSuccess As Boolean = False
            Dim sPayoutquery As String = ""
            Dim PayincludingEquity As String = ""
            Dim sTempPayoutQuery As String = ""

            ' The window runs from 00:00:00 to 23:59:59 of today's local date, so a run at 14:30
            ' covers that whole day; requests with a ProcessDate on other days are left alone.
            Dim dCurrent As Date = Date.Now
            Dim ProcessDateFrom As New Date(dCurrent.Year, dCurrent.Month, dCurrent.Day, 0, 0, 0)
            Dim ProcessDateTo As New Date(dCurrent.Year, dCurrent.Month, dCurrent.Day, 23, 59, 59)

            oADO.BuildNewSQLCommand("Proc_NetMarginPayout")
            dt = oADO.GetDataTableFromSP(LimitConnectionString)

            If IsNothing(dt) = False AndAlso dt.Rows.Count > 0 Then
                For i As Integer = 0 To dt.Rows.Count - 1 Step 1
                    ' A True result from PerformCalc approves this row's request, and False
                    ' rejects it; both paths finish with the TempPayouts update below.
                    bStatus = PerformCalc(dt.Rows(i))
                    If bStatus = True Then
                        ' Approves the full requested amount, but only for requests still IN
                        ' PROCESS, dated today, for this client and segment, so a second run on
                        ' the same day skips rows already processed. Single quotes are doubled so
                        ' the client code and segment stay inside their SQL literals.
                        sPayoutquery = "UPDATE WithDrawalRequest SET ApprovedAmount=WithDrawalAMount,Status='APPROVED',ProcessedDate=" & D2N(Date.Now) & ",isProcessed='True' WHERE CustomerId='" & CStr(dt.Rows(i).Item("ClientCode")).Trim.Replace("'", "''") & "' AND Status='IN PROCESS' AND ProcessDate BETWEEN " & D2N(ProcessDateFrom) & " AND " & D2N(ProcessDateTo) & " AND Segment='" & dt.Rows(i).Item("Segment").ToString.Trim.Replace("'", "''") & "' "

                        ' Sets MorningLiquidation.Payouts to today's approved segment E amount, or
                        ' 0 through ISNULL when there is none. It runs for any approved row
                        ' whatever its segment, and the subquery must find at most one matching
                        ' request.
                        PayincludingEquity = "UPDATE MorningLiquidation SET Payouts=ISNULL((SELECT ApprovedAmount FROM WithDrawalRequest WHERE CustomerId='" & CStr(dt.Rows(i).Item("ClientCode")).Trim.Replace("'", "''") & "' AND ProcessDate BETWEEN " & D2N(ProcessDateFrom) & " AND " & D2N(ProcessDateTo) & "  " & " AND Status='APPROVED' AND Segment='E'),0) WHERE ClientCode ='" & CStr(dt.Rows(i).Item("ClientCode")).Trim.Replace("'", "''") & "'"


                        ' Matches on client and date only, not segment, so every TempPayouts row
                        ' for the client today gets the status of the row being handled.
                        sTempPayoutQuery = "UPDATE TempPayouts SET STatus='APPROVED' WHERE Clientcode='" & CStr(dt.Rows(i).Item("ClientCode")).Trim.Replace("'", "''") & "' AND ProcessDate BETWEEN " & D2N(ProcessDateFrom) & " AND " & D2N(ProcessDateTo) & " "

                        ' bisSuccess stays True once any row's request update succeeds, so the
                        ' final status reflects every row processed.
                        bisSuccess = oADO.ExecuteNonQuery(sPayoutquery, LimitConnectionString) OrElse bisSuccess
                        ' This update's result does not count toward bisSuccess.
                        oADO.ExecuteNonQuery(PayincludingEquity, LimitConnectionString)

                    Else
                        ' A rejection sets the approved amount to zero and leaves
                        ' MorningLiquidation unchanged.
                        sPayoutquery = "UPDATE WithDrawalRequest SET ApprovedAmount=0.0 ,Status='REJECTED',ProcessedDate=" & D2N(Date.Now) & ",isProcessed='True' WHERE CustomerId='" & CStr(dt.Rows(i).Item("ClientCode")).Trim.Replace("'", "''") & "' AND Status='IN PROCESS' AND ProcessDate BETWEEN " & D2N(ProcessDateFrom) & " AND " & D2N(ProcessDateTo) & " AND Segment='" & dt.Rows(i).Item("Segment").ToString.Trim.Replace("'", "''") & "' "

                        sTempPayoutQuery = "UPDATE TempPayouts SET STatus='REJECTED' WHERE Clientcode='" & CStr(dt.Rows(i).Item("ClientCode")).Trim.Replace("'", "''") & "' AND ProcessDate BETWEEN " & D2N(ProcessDateFrom) & " AND " & D2N(ProcessDateTo) & " "

                        bisSuccess = oADO.ExecuteNonQuery(sPayoutquery, LimitConnectionString) OrElse bisSuccess

                    End If
                    oADO.ExecuteNonQuery(sTempPayoutQuery, LimitConnectionString)
                Next
            End If

            ' If the procedure returned no rows, or no request update reported success, the caller
            ' gets False with the "No requests to be processed" message.
            If bisSuccess = True Then
                oRes.bStatus = True
            Else
                oRes.bStatus = False
                oRes.Msg = "No requests to be processed"
            End If

        Catch ex As Exception
            ' Updates already applied for earlier rows stay in place; only the response reports
            ' the failure.
            ErrorLog(ex)
            oRes.bStatus = False
            oRes.Msg = "Process completed with errors"
        End Try
        Return oRes

    End Function

    ''' <summary>
    ''' Runs Proc_StartLimitTesting, and bStatus simply mirrors whether the procedure call reported
    ''' success.
    ''' </summary>
    Public Function CLEARDATA() As FuncResponse
        Dim oResp As New FuncResponse
        Dim osql As String
        Dim oADO As clsADO
        Dim bisSucess As Boolean

        Try
            oResp.bStatus = False
            oADO = New clsADO
            osql = ""
            bisSucess = False


            oADO.BuildNewSQLCommand("Proc_StartLimitTesting")
            bisSucess = oADO.ExecuteStoredProcedure(LimitConnectionString)
            If bisSucess = True Then
                oResp.bStatus = True
            Else
                oResp.bStatus = False
            End If

        Catch ex As Exception
            ErrorLog(ex)
            oResp.bStatus = False
            oResp.Msg = "Error occurred"
        End Try
        Return oResp
    End Function
    ''' <summary>
    ''' The table is returned in oRetObject only when it has rows; an empty table leaves bStatus
    ''' False with no message.
    ''' </summary>
    Public Function GetLastProcessTime() As FuncResponse
        Dim oRes As New FuncResponse
        Try
            oRes.bStatus = False

            Dim oADO As New clsADO
            Dim dt As New DataTable
            oADO.BuildNewSQLCommand(g_SP_GetLastProcessTime)
            dt = oADO.GetDataTableFromSP(LimitConnectionString)
            If IsNothing(dt) = False Then
                If dt.Rows.Count > 0 Then
                    oRes.bStatus = True
                    oRes.oRetObject = dt
                End If
            Else
                oRes.bStatus = False
            End If

        Catch ex As Exception
            ErrorLog(ex)
            oRes.bStatus = False
            oRes.Msg = "Error occurred"
        End Try
        Return oRes

    End Function
    ''' <summary>
    ''' For segment E this returns the sum of ledger and exchange items, minus the withdrawal
    ''' request and DP charges, with CMLED added only when it is negative. For example, LEDBAL 1000,
    ''' CMLED -200 and WDREQ 100 give 700, while CMLED +200 gives 900. Segment C returns CMLED -
    ''' WDREQ, and any other segment returns 0.
    ''' </summary>
    Public Function getCASHWD(ByVal sSegment As String,
                          ByVal CMLED As Double,
                          ByVal LEDBAL As Double,
                          ByVal NSEN As Double,
                          ByVal NSEW As Double,
                          ByVal BSER As Double,
                         ByVal BSEO As Double,
                         ByVal FNOMTM As Double,
                         ByVal OPTBUY As Double,
                         ByVal MGNSHORT As Double,
                         ByVal NODEL As Double,
                         ByVal WDREQ As Double,
                         ByVal DPMINCHG As Double,
                         ByVal DPEXCHG As Double) As Double
        Dim dRet As Double = 0.0R
        Try
            ' The segment is trimmed but compared case-sensitively, so "e" falls through to 0. A
            ' Nothing segment throws, is logged, and returns 0.
            If sSegment.Trim = "E" Then
                If CMLED < 0R Then
                    dRet = LEDBAL + NSEN + NSEW + BSER + BSEO + FNOMTM + OPTBUY + MGNSHORT + NODEL + CMLED - (WDREQ + DPMINCHG + DPEXCHG)
                Else
                    dRet = LEDBAL + NSEN + NSEW + BSER + BSEO + FNOMTM + OPTBUY + MGNSHORT + NODEL - (WDREQ + DPMINCHG + DPEXCHG)
                End If
            ElseIf sSegment.Trim = "C" Then
                dRet = CMLED - (WDREQ)
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return dRet
    End Function


    ''' <summary>
    ''' Segment E returns STKVAL - FNOMGN, so 500 and 300 give 200. Any other segment adds the
    ''' ledger and exchange items to STKVAL and subtracts FNOMGN and the DP charges, so LEDBAL 1000,
    ''' STKVAL 500, FNOMGN 300 and DPMINCHG 20 give 1180.
    ''' </summary>
    Public Function getNETMGNWD(ByVal sSegment As String, ByVal STKVAL As Double, ByVal FNOMGN As Double, Optional ByVal CMLED As Double = 0.0R, Optional ByVal LEDBAL As Double = 0.0R, Optional ByVal NSEN As Double = 0.0R, Optional ByVal NSEW As Double = 0.0R, Optional ByVal BSER As Double = 0.0R, Optional ByVal BSEO As Double = 0.0R, Optional ByVal FNOMTM As Double = 0.0R, Optional ByVal OPTBUY As Double = 0.0R, Optional ByVal MGNSHORT As Double = 0.0R, Optional ByVal NODEL As Double = 0.0R, Optional ByVal WDREQ As Double = 0.0R, Optional ByVal DPMINCHG As Double = 0.0R, Optional ByVal DPEXCHG As Double = 0.0R) As Double
        Try
            If sSegment.Trim = "E" Then
                Return (STKVAL - FNOMGN)
            Else
                Return (LEDBAL + NSEN + NSEW + BSER + BSEO + FNOMTM + OPTBUY + MGNSHORT + NODEL + STKVAL) - (FNOMGN + DPMINCHG + DPEXCHG)
            End If

        Catch ex As Exception
            ' After a logged exception the function returns the Double default of 0.
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Passes ReqID and Remarks as typed parameters to Proc_UpdatePayoutRemarks rather than
    ''' building SQL text, and bStatus mirrors the procedure's success.
    ''' </summary>
    Public Function ProcessUpdatePayoutRemarks(ByVal oPayoutRemarks As xHawkEyeStructures.clsLimit.RemarksDetail) As FuncResponse
        Dim oResp As New FuncResponse
        Dim osql As String
        Dim oADO As clsADO
        Dim bisSuccess As Boolean
        Try
            oResp.bStatus = False
            oADO = New clsADO
            osql = ""
            bisSuccess = False

            oADO.BuildNewSQLCommand("Proc_UpdatePayoutRemarks")
            oADO.AddParameterToSQLCommand(SqlDbType.Int, "@ReqID", oPayoutRemarks.ReqID, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Remarks", oPayoutRemarks.Remarks, ParameterDirection.Input)


            bisSuccess = oADO.ExecuteStoredProcedure(LimitConnectionString)
            If bisSuccess = True Then
                oResp.bStatus = True
            Else
                oResp.bStatus = False
            End If

        Catch ex As Exception
            ErrorLog(ex)
            oResp.bStatus = False
            oResp.Msg = "Error occurred in updating remarks"
        End Try
        Return oResp
    End Function
#End Region
End Class
