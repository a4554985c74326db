' Data-access methods for withdrawal requests, payout reports, client margins and branch lookups,
' each answering with a FuncResponse whose bStatus starts as False. A method either runs a stored
' procedure through clsADO (BuildNewSQLCommand, then AddParameterToSQLCommand for each parameter,
' then GetDataTableFromSP) or sends SQL text through GetDataTable, ExecuteNonQuery or
' ExecuteScalarQuery, always against LimitConnectionString. On success bStatus turns True and any
' DataTable goes into oRetObject. An exception is passed to ErrorLog and becomes a failed response
' with a short message. Several methods hand their work to g_oClsUserLimit and only add that error
' handling.
Option Strict Off

Imports ClassLibrary
Imports xHawkEyeStructures

Partial Public Class clsLimit

    ''' <summary>
    ''' Runs one UPDATE per withdrawal record, across every ViewWithdrawalRecords in alData. Each
    ''' record whose ClientCode is not blank gets the current time as ProcessDate and isModify set
    ''' to 'True'. The statements run one at a time, with no enclosing transaction.
    ''' </summary>
    Public Function UpdateProddate(ByVal alData As ArrayList) As FuncResponse
        Dim stReturn As New FuncResponse
        stReturn.bStatus = False
        Dim CommQuery As String = ""
        Dim oADO As New ClassLibrary.clsADO
        ' Holds only the result of the most recent ExecuteNonQuery. The returned status therefore
        ' reflects the last update run, and stays False if alData is empty or every ClientCode is
        ' blank.
        Dim bIsTransOK As Boolean = False
        Dim stWithDrawalRecords As New xHawkEyeStructures.clsLimit.ViewWithdrawalRecords
        Try
            For i As Integer = 0 To alData.Count - 1
                stWithDrawalRecords = CType(alData(i), xHawkEyeStructures.clsLimit.ViewWithdrawalRecords)
                ' GetUpperBound(0) needs Records to be an array; if it is Nothing, the exception
                ' lands in the Catch below.
                For j As Integer = 0 To stWithDrawalRecords.Records.GetUpperBound(0)
                    If stWithDrawalRecords.Records(j).ClientCode.Trim <> "" Then
                        ' Formatting the time to whole seconds and parsing it back with CDate
                        ' drops the sub-second part before D2N. ReqId goes through CLng, so a
                        ' non-numeric id throws before any SQL is built.
                        CommQuery = "UPDATE WithDrawalRequest SET ProcessDate=" & D2N(CDate(Date.Now.ToString("dd-MMM-yyyy hh:mm:ss tt"))) & ",isModify='True' WHERE ReqId=" & CLng(stWithDrawalRecords.Records(j).ReqId) & ""
                        bIsTransOK = oADO.ExecuteNonQuery(CommQuery, LimitConnectionString)
                    End If
                Next
            Next

            ' A False result here leaves Msg unset, so callers cannot tell "nothing updated" from
            ' a failed last update by the message.
            If bIsTransOK = True Then
                stReturn.bStatus = True
            End If
        Catch oExp As Exception
            ErrorLog(oExp)
            stReturn.bStatus = False
            stReturn.Msg = "Error updating"
        End Try
        Return stReturn
    End Function

    ''' <summary>
    ''' Runs Proc_NetMarginPayout with no parameters. A table is returned only when it exists and
    ''' has at least one row; otherwise the answer is "No records".
    ''' </summary>
    Public Function PayoutReport() As FuncResponse
        Dim stReturn As New FuncResponse
        Try
            stReturn.bStatus = False
            Dim oTable As New DataTable
            Dim oADO As New ClassLibrary.clsADO
            oADO.BuildNewSQLCommand("Proc_NetMarginPayout")
            oTable = oADO.GetDataTableFromSP(LimitConnectionString)
            If Not IsNothing(oTable) AndAlso oTable.Rows.Count > 0 Then
                stReturn.bStatus = True
                stReturn.oRetObject = oTable
            Else
                stReturn.bStatus = False
                stReturn.Msg = "No records"
            End If
        Catch oExp As Exception
            ErrorLog(oExp)
            stReturn.bStatus = False
            stReturn.Msg = "error fetching payout details"
        End Try
        Return stReturn
    End Function
    ''' <summary>
    ''' Calls the same procedure as PayoutReport, this time with filter parameters. The bReq, bPro
    ''' and bAll flags go in as bits, and all four range dates pass through D2N and are sent as
    ''' BigInt.
    ''' </summary>
    Public Function PayoutReportSearch(ByVal oSearchRequest As xHawkEyeStructures.clsLimit.SearchLimitRequest) As FuncResponse
        Dim stReturn As New FuncResponse
        Try
            stReturn.bStatus = False
            Dim oTable As New DataTable
            Dim oADO As New ClassLibrary.clsADO
            oADO.BuildNewSQLCommand("Proc_NetMarginPayout")
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BrId", oSearchRequest.BranchID.Trim, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.Bit, "@isReq", oSearchRequest.bReq, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.Bit, "@isPro", oSearchRequest.bPro, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.Bit, "@isAll", oSearchRequest.bAll, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@FrmReq", D2N(oSearchRequest.FromDate), ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@ToReq", D2N(oSearchRequest.ToDate), ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@FrmPro", D2N(oSearchRequest.FromProDate), ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@ToPro", D2N(oSearchRequest.ToProDate), ParameterDirection.Input)
            oTable = oADO.GetDataTableFromSP(LimitConnectionString)
            If Not IsNothing(oTable) AndAlso oTable.Rows.Count > 0 Then
                stReturn.bStatus = True
                stReturn.oRetObject = oTable
            Else
                stReturn.bStatus = False
                stReturn.Msg = "No records"
            End If
        Catch oExp As Exception
            ErrorLog(oExp)
            stReturn.bStatus = False
            stReturn.Msg = "error fetching payout details"
        End Try
        Return stReturn
    End Function

    ''' <summary>
    ''' Builds a SELECT on WithDrawalRequest as SQL text, picking the base query from the branch
    ''' string GetBranchIDFORLogin returns for the login. An empty string selects requests in every
    ''' branch of customers under the login's entity lineage. "0" selects requests the login raised
    ''' that are IN PROCESS, APPROVED or REJECTED. Any other value selects that one branch. With
    ''' bAll set, the base query is used unfiltered; otherwise the search filters are appended. Text
    ''' values have single quotes doubled before being embedded.
    ''' </summary>
    Public Function FetchProcessedRequestsold(ByVal oSearchData As xHawkEyeStructures.clsLimit.SearchLimitRequest) As FuncResponse
        Dim stReturn As New FuncResponse
        Dim Condition As String = ""
        stReturn.bStatus = False
        Dim oADO As New ClassLibrary.clsADO
        Dim Query As String
        Dim oTable As DataTable = Nothing
        Dim BranchIDs As String
        Dim strAll As String
        Try
            BranchIDs = GetBranchIDFORLogin(oSearchData.LoginID.Trim)
            If oSearchData.bAll = True Then
                If BranchIDs = "" Or BranchIDs = "0" Then
                    If BranchIDs = "" Then
                        ' Gathers branches of clients whose EntityID has, inside its
                        ' backslash-delimited Lineage, either the first entity whose
                        ' BackOfficeLogin contains the login or the login itself. UNION ALL merges
                        ' both lists, and IN ignores duplicates.
                        strAll = " SELECT * FROM WithDrawalRequest WITH(NOLOCK) WHERE BranchID IN  " & _
                                 " (SELECT Distinct(BranchID) BranchID  FROM CustomerMaster WITH(NOLOCK)  " & _
                                 " WHERE ClientCode IN ( SELECT EntityID FROM EntityMaster WITH(NOLOCK) " & _
                                 " WHERE Lineage Like '%\' + (select TOP 1 EntityId from EntityMaster WITH(NOLOCK) " & _
                                 " WHERE BackOfficeLogin like '%\' + '" & oSearchData.LoginID.Trim.Replace("'", "''") & "' + '\%') + '\%' " & _
                                 " UNION ALL (SELECT EntityID FROM EntityMaster WITH(NOLOCK) WHERE Lineage Like '%\' + '" & oSearchData.LoginID.Trim.Replace("'", "''") & "' + '\%' ))) "
                        Query = strAll
                    Else
                        Query = " SELECT * FROM WithDrawalRequest L WITH(NOLOCK) WHERE STATUS IN ('IN PROCESS','APPROVED','REJECTED') AND RequestedBy='" + oSearchData.LoginID.Trim.Replace("'", "''") + "' "
                    End If
                Else
                    Query = " SELECT * FROM WithDrawalRequest L WITH(NOLOCK) WHERE BranchId = '" + BranchIDs.Replace("'", "''") + "'"
                End If
            Else
                ' These three base queries alias the table as L, which the appended "AND L."
                ' filters below rely on. Each ends at WHERE level, so the filters simply extend
                ' the condition.
                If BranchIDs = "" Or BranchIDs = "0" Then
                    If BranchIDs = "" Then
                        strAll = " SELECT * FROM WithDrawalRequest L WITH(NOLOCK) " & _
                                 " WHERE BranchID IN   (SELECT Distinct(BranchID) BranchID  FROM CustomerMaster WITH(NOLOCK) " & _
                                 "  WHERE ClientCode IN ( SELECT  EntityID FROM EntityMaster WITH(NOLOCK) " & _
                                 " WHERE Lineage Like '%\' + (select TOP 1 EntityId from EntityMaster WITH(NOLOCK) " & _
                                 " WHERE BackOfficeLogin like '%\' + '" & oSearchData.LoginID.Trim.Replace("'", "''") & "' + '\%') + '\%' " & _
                                 " UNION ALL (SELECT  EntityID FROM EntityMaster WITH(NOLOCK) WHERE Lineage Like '%\' + '" & oSearchData.LoginID.Trim.Replace("'", "''") & "' + '\%' ))) "
                        Query = strAll
                    Else
                        Query = " SELECT * FROM WithDrawalRequest L WITH(NOLOCK) WHERE STATUS IN ('IN PROCESS','APPROVED','REJECTED') AND RequestedBy='" + oSearchData.LoginID.Trim.Replace("'", "''") + "' "
                    End If
                Else
                    Query = " SELECT * FROM WithDrawalRequest L WITH(NOLOCK) WHERE BranchId = '" + BranchIDs.Replace("'", "''") + "'"
                End If

                ' "@" in BranchID, and "@" or "ALL" in Status, act as wildcards that add no
                ' condition. Blank CustId, Segment or ProdType likewise skip their filter.
                If oSearchData.BranchID.Trim <> "@" Then
                    Query = Query + " AND L.BranchID= '" & oSearchData.BranchID.Trim.Replace("'", "''") & "'"
                End If
                If oSearchData.Status.Trim = "@" OrElse oSearchData.Status.Trim = "ALL" Then

                Else
                    Query = Query + " AND L.Status = '" & oSearchData.Status.Trim.Replace("'", "''") & "'"
                End If
                If oSearchData.CustId.Trim <> "" Then
                    Query = Query + " AND L.CustomerID= '" & oSearchData.CustId.Trim.Replace("'", "''") & "'"
                End If
                If oSearchData.Segment.Trim <> "" Then
                    Query = Query + " AND L.Segment='" & oSearchData.Segment.Trim.Replace("'", "''") & "'"
                End If
                If oSearchData.ProdType.Trim <> "" Then
                    Query = Query + " AND L.Paymentoption='" & oSearchData.ProdType.Trim.Replace("'", "''") & "'"
                End If
                If oSearchData.bReq = True Then
                    ' The upper bound is rewritten as that day at 23:59:59, so a range ending on
                    ' any day includes all requests made during that day rather than stopping at
                    ' midnight.
                    Query = Query + " AND L.ReqDate between " & D2N(oSearchData.FromDate) & " AND " & D2N(CDate(oSearchData.ToDate.ToString("dd-MMM-yyyy 23:59:59"))) & ""
                End If
                If oSearchData.bPro = True Then
                    ' The process-date range also requires isProcessed to be 'True', so
                    ' unprocessed requests drop out whenever bPro is set.
                    Query = Query + " AND L.ProcessDate between " & D2N(oSearchData.FromProDate) & " AND " & D2N(CDate(oSearchData.ToProDate.ToString("dd-MMM-yyyy 23:59:59"))) & " AND isProcessed='True' "
                End If
            End If

            oTable = oADO.GetDataTable(Query, LimitConnectionString)
            ' A Nothing table and an empty table both fail, but with differently worded messages.
            If Not IsNothing(oTable) Then
                If oTable.Rows.Count >= 1 Then
                    stReturn.bStatus = True
                    stReturn.Msg = ""
                    stReturn.oRetObject = oTable
                Else
                    stReturn.Msg = "No  Details found"
                End If
            Else
                stReturn.Msg = "NO Details Found"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            stReturn.bStatus = False
            stReturn.Msg = "Error fetching data"
        End Try
        Return stReturn
    End Function

    ''' <summary>
    ''' Runs the same search as FetchProcessedRequestsold through Proc_FetchProcessedRequests, with
    ''' every filter passed as a parameter so no SQL text is built here. Request dates go in as
    ''' DateTime. Process dates come from _FrmProDt and _ToProDt as BigInt, not from FromProDate and
    ''' ToProDate.
    ''' </summary>
    Public Function FetchProcessedRequests(ByVal oSearchData As xHawkEyeStructures.clsLimit.SearchLimitRequest) As FuncResponse
        Dim stReturn As New FuncResponse
        Dim Condition As String = ""
        stReturn.bStatus = False
        Try
            Dim oADO As New ClassLibrary.clsADO
            Dim oTable As DataTable = Nothing
            oADO.BuildNewSQLCommand("Proc_FetchProcessedRequests")
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", oSearchData.LoginID.Trim, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchID", oSearchData.BranchID.Trim, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Status", oSearchData.Status.Trim, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@CustID", oSearchData.CustId.Trim, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@SegMent", oSearchData.Segment.Trim, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ProdType", oSearchData.ProdType.ToString.Trim, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.Bit, "@bReq", oSearchData.bReq, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.DateTime, "@ReqFromDate", oSearchData.FromDate, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.DateTime, "@ReqToDate", oSearchData.ToDate, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.Bit, "@bProcess", oSearchData.bPro, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@ProcessFromDate", oSearchData._FrmProDt, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@ProcessToDate", oSearchData._ToProDt, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.Bit, "@All", oSearchData.bAll, ParameterDirection.Input)

            oTable = oADO.GetDataTableFromSP(LimitConnectionString)
            If Not IsNothing(oTable) Then
                If oTable.Rows.Count >= 1 Then
                    stReturn.bStatus = True
                    stReturn.Msg = ""
                    stReturn.oRetObject = oTable
                Else
                    stReturn.Msg = "No  Details found"
                End If
            Else
                stReturn.Msg = "NO Details Found"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            stReturn.bStatus = False
            stReturn.Msg = "Error fetching data"
        End Try
        Return stReturn
    End Function

    Public Function FetcBrIDs(ByVal stBrIDs As xHawkEyeStructures.clsLimit.BranchIDRequest) As FuncResponse
        Dim stReturn As New FuncResponse
        stReturn.bStatus = False
        Try
            Dim CommQuery As String = ""
            Dim oADO As New ClassLibrary.clsADO
            Dim oTable As New DataTable
            oADO.BuildNewSQLCommand("Proc_GetBranchofEntityNew")
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginCode", stBrIDs.LoginID.Trim, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Type", "1", ParameterDirection.Input)
            oTable = oADO.GetDataTableFromSP(LimitConnectionString)
            ' And evaluates both operands, so a Nothing table still reaches oTable.Rows. That case
            ' ends in the Catch with "Error fetching branchids" rather than "No branch details".
            If Not IsNothing(oTable) And (oTable.Rows.Count > 0) Then
                stReturn.bStatus = True
                stReturn.oRetObject = oTable
            Else
                stReturn.bStatus = False
                stReturn.Msg = "No branch details"
            End If
        Catch oExp As Exception
            ErrorLog(oExp)
            stReturn.bStatus = False
            stReturn.Msg = "Error fetching branchids"
        End Try
        Return stReturn
    End Function

    ''' <summary>
    ''' Adds a LimitRequestTransaction row for each entry with a nonzero ReqID in every
    ''' LimitApproval in alData. The row has status 11, amount 0, TypeOfUser 'X' and the approver's
    ''' name. No row is removed from any table here.
    ''' </summary>
    Public Function DELREJBOUNREQ(ByVal alData As ArrayList) As FuncResponse
        Dim stReturn As New FuncResponse
        stReturn.bStatus = False
        Dim CommQuery As String = ""
        Dim oADO As New ClassLibrary.clsADO
        Dim bIsTransOK As Boolean = False
        Dim stLimitApproval As New xHawkEyeStructures.clsLimit.LimitApproval
        Dim strgetid As String = ""
        Dim intReqid As Integer
        Try
            For i As Integer = 0 To alData.Count - 1
                stLimitApproval = CType(alData(i), xHawkEyeStructures.clsLimit.LimitApproval)
                For j As Integer = 0 To stLimitApproval.LimitApprovalArray.GetUpperBound(0)
                    If stLimitApproval.LimitApprovalArray(j).ReqID <> 0 Then
                        ' The new row takes the highest SRNO that LimitRequest holds for the
                        ' ReqId, tying it to that request's latest entry. This read and the insert
                        ' below are separate round trips.
                        strgetid = "SELECT MAX(SRNO) FROM LimitRequest WHERE ReqId=" & CLng(stLimitApproval.LimitApprovalArray(j).ReqID) & ""
                        intReqid = CInt(oADO.ExecuteScalarQuery(strgetid, LimitConnectionString))
                        ' ReqID is embedded through CLng, and ApprovedBy with its quotes doubled.
                        ' The timestamp comes from D2N(Date.Now), without the seconds rounding
                        ' UpdateProddate applies.
                        CommQuery = "INSERT INTO LimitRequestTransaction (SrNo,ReqId,Status,Amt,UpdatedBy,UpdatedOn,TypeOfUser,iReRequested) " & vbCrLf & _
                                    "VALUES(" & intReqid & "," & CLng(stLimitApproval.LimitApprovalArray(j).ReqID) & ",11,0,'" & stLimitApproval.ApprovedBy.Trim.Replace("'", "''") & "'," & D2N(Date.Now) & ",'X',0)" & vbCrLf
                        bIsTransOK = oADO.ExecuteNonQuery(CommQuery, LimitConnectionString)
                    End If
                Next
            Next

            ' As in UpdateProddate, only the last insert decides the status. With no nonzero ReqID
            ' at all, the answer is the failure message.
            If bIsTransOK = True Then
                stReturn.bStatus = True
                stReturn.Msg = "Records deleted successfully"
            Else
                stReturn.bStatus = False
                stReturn.Msg = "Failed to delete records"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            stReturn.bStatus = False
            stReturn.Msg = "Error deleting records"
        End Try
        Return stReturn
    End Function
    ''' <summary>
    ''' Runs Proc_NetMarginClient for the client code and BSType given. An empty result means "No
    ''' margin set for the client".
    ''' </summary>
    Public Function FetchMargin(ByVal oReqforClientBankDetails As xHawkEyeStructures.clsLimit.ReqforClientBankDetails) As FuncResponse
        Dim stReturn As New FuncResponse
        Try
            stReturn.bStatus = False
            Dim oTable As New DataTable
            Dim oADO As New ClassLibrary.clsADO
            Dim oStartDate, oEndDate, dtNow As Date
            dtNow = Date.Now
            oStartDate = New Date(dtNow.Year, dtNow.Month, dtNow.Day, 0, 0, 0)
            oEndDate = New Date(dtNow.Year, dtNow.Month, dtNow.Day, 23, 59, 59)
            oADO.BuildNewSQLCommand("Proc_NetMarginClient")
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", oReqforClientBankDetails.ClientCode.Trim, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BSType", oReqforClientBankDetails.BSType.Trim, ParameterDirection.Input)
            oTable = oADO.GetDataTableFromSP(LimitConnectionString)
            ' Rows.Count is read before the Nothing test, and And does not short-circuit. A
            ' Nothing table therefore raises an exception, which ends as "Error fetching Margin".
            If oTable.Rows.Count > 0 And Not IsNothing(oTable) Then
                stReturn.bStatus = True
                stReturn.oRetObject = oTable
            Else
                stReturn.bStatus = False
                stReturn.Msg = "No margin set for the client"
            End If


        Catch oExp As Exception
            ErrorLog(oExp)
            stReturn.bStatus = False
            stReturn.Msg = "Error fetching Margin"
        End Try
        Return stReturn
    End Function
    ''' <summary>
    ''' Reads LedBal from CommoditiesLED for one client with inline SQL, quotes in the code doubled.
    ''' Empty and Nothing results are handled the same way as in FetchMargin.
    ''' </summary>
    Public Function FetchMarginCM(ByVal oReqforClientBankDetails As xHawkEyeStructures.clsLimit.ReqforClientBankDetails) As FuncResponse
        Dim stReturn As New FuncResponse
        Try
            stReturn.bStatus = False
            Dim oTable As New DataTable
            Dim oADO As New ClassLibrary.clsADO
            Dim strsql As String = ""
            strsql = "SELECT LedBal FROM CommoditiesLED WHERE ClientCode='" & oReqforClientBankDetails.ClientCode.Trim.Replace("'", "''") & "' "
            oTable = oADO.GetDataTable(strsql, LimitConnectionString)
            If oTable.Rows.Count > 0 And Not IsNothing(oTable) Then
                stReturn.bStatus = True
                stReturn.oRetObject = oTable
            Else
                stReturn.bStatus = False
                stReturn.Msg = "No margin set for the client"
            End If


        Catch oExp As Exception
            ErrorLog(oExp)
            stReturn.bStatus = False
            stReturn.Msg = "Error fetching Margin"
        End Try
        Return stReturn
    End Function

    ''' <summary>
    ''' Forwards to g_oClsUserLimit and returns its response as it is. The local defaults only
    ''' matter if that call throws.
    ''' </summary>
    Public Function GetWithDrawalRecords(ByVal stBranchID As xHawkEyeStructures.clsLimit.BranchIDRequest) As FuncResponse
        Dim stReturn As New FuncResponse
        Try
            stReturn = g_oClsUserLimit.GetWithDrawalRecords(stBranchID)
        Catch ex As Exception
            ErrorLog(ex)
            stReturn.bStatus = False
            stReturn.Msg = "Failed to Process Request"
        End Try
        Return stReturn
    End Function

    ''' <summary>
    ''' Passes the broker bank account lookup straight to g_oClsUserLimit. Only an exception it
    ''' throws is translated here.
    ''' </summary>
    Public Function GetBrokerBankAccDetails() As FuncResponse
        Dim stReturn As New FuncResponse
        Try
            stReturn = g_oClsUserLimit.GetBrokerBankAccDetails()
        Catch ex As Exception
            ErrorLog(ex)
            stReturn.bStatus = False
            stReturn.Msg = "Failed to Process Request"
        End Try
        Return stReturn
    End Function

    ''' <summary>
    ''' Saves through g_oClsUserLimit.SaveWithDrawal. Whatever status and message it returns reach
    ''' the caller unchanged.
    ''' </summary>
    Public Function SaveWithDrawalRequest(ByVal stSaveWithDrawal As xHawkEyeStructures.clsLimit.SaveWithDrawal) As FuncResponse
        Dim stReturn As New FuncResponse
        Try
            stReturn = g_oClsUserLimit.SaveWithDrawal(stSaveWithDrawal)
        Catch ex As Exception
            ErrorLog(ex)
            stReturn.bStatus = False
            stReturn.Msg = "Failed to Process Request"
        End Try
        Return stReturn
    End Function

    ''' <summary>
    ''' Takes the same SaveWithDrawal structure as saving, but routes it to UpdateWithDrawal.
    ''' </summary>
    Public Function UpdateWithDrawalRequest(ByVal stUpdateWithDrawal As xHawkEyeStructures.clsLimit.SaveWithDrawal) As FuncResponse
        Dim stReturn As New FuncResponse
        Try
            stReturn = g_oClsUserLimit.UpdateWithDrawal(stUpdateWithDrawal)
        Catch ex As Exception
            ErrorLog(ex)
            stReturn.bStatus = False
            stReturn.Msg = "Failed to Process Request"
        End Try
        Return stReturn
    End Function

    ''' <summary>
    ''' Reports the server clock to the caller as text in Msg, rather than in oRetObject.
    ''' </summary>
    Public Function SendServerDateTime() As FuncResponse
        Dim stReturn As New FuncResponse
        Try
            stReturn.bStatus = True
            ' Uses the same 12-hour pattern with AM/PM marker that UpdateProddate uses for
            ' ProcessDate, so a caller can parse both the same way.
            stReturn.Msg = Date.Now.ToString("dd-MMM-yyyy hh:mm:ss tt")
        Catch ex As Exception
            ErrorLog(ex)
            stReturn.bStatus = False
            stReturn.Msg = "Failed to Process Request"
        End Try
        Return stReturn
    End Function

End Class
