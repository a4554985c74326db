' Handles limit approvals, limit requests and limit releases, and returns every result as a
' FuncResponse whose bStatus, Msg and oRetObject carry the outcome. Many methods only forward to
' the shared g_oClsUserLimit object and turn any exception into a logged failure with a generic
' message. The other methods read from LimitConnectionString themselves, using clsADO's
' stored-procedure or text-query helpers that return a DataTable. Release handling opens a
' SqlConnection and transaction directly. Rows that LIMITRELEASEREQ inserts with isFreed=0 are the
' ones RELEASELIMITDET lists as pending, and RELEASELIMIT then passes each entry to
' Proc_ReleaseLimits.
Imports System.Data.SqlClient
Imports System.Math
Imports ClassLibrary
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports xHawkEyeStructures.clsLimit
Imports xHawkEyeStructures

Partial Public Class clsLimit

    ''' <summary>
    ''' Forwarding wrapper: the result comes entirely from g_oClsUserLimit. If that call throws, the
    ''' assignment never happens, so the caller gets the fresh FuncResponse with bStatus False and
    ''' the generic message after the exception is logged. The other wrappers in this class follow
    ''' the same pattern.
    ''' </summary>
    Public Function LimitRejection(ByVal stLimitApproval As LimitApproval) As FuncResponse
        Dim stFnRes As New FuncResponse
        Try
            stFnRes = g_oClsUserLimit.LimitRejection(stLimitApproval)
        Catch ex As Exception
            ErrorLog(ex)
            stFnRes.bStatus = False
            stFnRes.Msg = "Failed to Process Request"
        End Try
        Return stFnRes
    End Function

    ''' <summary>
    ''' Same forwarding pattern, passing the approval record unchanged to
    ''' g_oClsUserLimit.RMSUnCheck.
    ''' </summary>
    Public Function RMSUnCheck(ByVal stLimitApproval As LimitApproval) As FuncResponse
        Dim stFnRes As New FuncResponse
        Try
            stFnRes = g_oClsUserLimit.RMSUnCheck(stLimitApproval)
        Catch ex As Exception
            ErrorLog(ex)
            stFnRes.bStatus = False
            stFnRes.Msg = "Failed to Process Request"
        End Try
        Return stFnRes
    End Function

    ''' <summary>
    ''' Same forwarding pattern for ACCReject. The parameter is passed ByVal by default, as in the
    ''' other wrappers.
    ''' </summary>
    Public Function ACCReject(stLimitApproval As LimitApproval) As FuncResponse
        Dim stFnRes As New FuncResponse
        Try
            stFnRes = g_oClsUserLimit.ACCReject(stLimitApproval)
        Catch ex As Exception
            ErrorLog(ex)
            stFnRes.bStatus = False
            stFnRes.Msg = "Failed to Process Request"
        End Try
        Return stFnRes
    End Function

    ''' <summary>
    ''' Only a non-empty table counts as success, because bStatus starts False. Two messages tell
    ''' the cases apart: a Nothing table gives "Unable to get Branch Details", and a table with zero
    ''' rows gives "No Branch Details found". A Nothing sLogin or sType throws on .Trim and ends in
    ''' the catch's message.
    ''' </summary>
    Public Function FetchBranchListNew(ByVal sLogin As String, ByVal sType As String) As FuncResponse
        Try
            Dim stFnRes As New FuncResponse
            stFnRes.bStatus = False

            Dim dt_Branch As System.Data.DataTable
            Dim oCmd As New clsADO
            ' The procedure name comes from a shared constant, and both inputs are trimmed before
            ' being bound as VarChar parameters.
            oCmd.BuildNewSQLCommand(g_SP_Name_Proc_GetBranchOfEntityNew)
            oCmd.AddParameterToSQLCommand(Data.SqlDbType.VarChar, "@LoginCode", sLogin.Trim, ParameterDirection.Input)
            oCmd.AddParameterToSQLCommand(Data.SqlDbType.VarChar, "@Type", sType.Trim, ParameterDirection.Input)
            dt_Branch = oCmd.GetDataTableFromSP(LimitConnectionString)
            If Not IsNothing(dt_Branch) Then
                If dt_Branch.Rows.Count > 0 Then
                    stFnRes.bStatus = True
                    stFnRes.Msg = ""
                    stFnRes.oRetObject = dt_Branch
                Else
                    stFnRes.Msg = "No Branch Details found"
                End If
            Else
                stFnRes.Msg = "Unable to get Branch Details"
            End If

            Return stFnRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Unable to process Branch Request"}
        End Try
    End Function

    ''' <summary>
    ''' Reads only rows with Active=1 from ProductMaster. The NOLOCK hint makes SQL Server read
    ''' without waiting on other transactions' locks, so rows those transactions have not yet
    ''' committed can appear.
    ''' </summary>
    Public Function FetchProductList() As FuncResponse
        Try
            Dim stFnRes As New FuncResponse
            stFnRes.bStatus = False

            Dim dt_Product As DataTable
            Dim oCmd As New clsADO
            Dim strSql As String = " SELECT ProductCode,ProductName FROM ProductMaster WITH(NOLOCK) WHERE Active=1"
            dt_Product = oCmd.GetDataTable(strSql, LimitConnectionString)
            If Not IsNothing(dt_Product) Then
                If dt_Product.Rows.Count > 0 Then
                    stFnRes.bStatus = True
                    stFnRes.Msg = ""
                    stFnRes.oRetObject = dt_Product
                Else
                    stFnRes.Msg = "No Product Details found"
                End If
            Else
                stFnRes.Msg = "Unable to get Product Details"
            End If
            Return stFnRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Unable to process Product Request"}
        End Try
    End Function

    ''' <summary>
    ''' Forwards the search record to g_oClsUserLimit.ViewLimitRequest. The search record is also
    ''' the input shape for GetCheques4Update.
    ''' </summary>
    Public Function ViewLimitRequest(ByVal stViewLimitRequest As SearchLimitRequest) As FuncResponse
        Dim stFnRes As New FuncResponse
        Try
            stFnRes = g_oClsUserLimit.ViewLimitRequest(stViewLimitRequest)
        Catch ex As Exception
            ErrorLog(ex)
            stFnRes.bStatus = False
            stFnRes.Msg = "Failed to Process Request"
        End Try
        Return stFnRes
    End Function

    ''' <summary>
    ''' Takes no input and returns whatever g_oClsUserLimit.FetchCmpBankNames builds. Exceptions are
    ''' logged the same way as in the other wrappers.
    ''' </summary>
    Public Function FetchCmpBankNames() As FuncResponse
        Dim stFnRes As New FuncResponse
        Try
            stFnRes = g_oClsUserLimit.FetchCmpBankNames()
        Catch ex As Exception
            ErrorLog(ex)
            stFnRes.bStatus = False
            stFnRes.Msg = "Failed to Process Request"
        End Try
        Return stFnRes
    End Function

    Public Function GetCheques4Update(ByVal stGetChequesReq As SearchLimitRequest) As FuncResponse
        Dim stFnRes As New FuncResponse
        Try
            stFnRes = g_oClsUserLimit.GetCheques4Update(stGetChequesReq)
        Catch ex As Exception
            ErrorLog(ex)
            stFnRes.bStatus = False
            stFnRes.Msg = "Failed to Process Request"
        End Try
        Return stFnRes
    End Function

    ''' <summary>
    ''' EQUITY and COMMODITY are matched after Trim and ToUpper, while "Both" must match exactly
    ''' after Trim. The trimmed value, in its original case, is then placed into the WHERE clause,
    ''' so " equity " takes the first branch and filters on [Type]='equity'.
    ''' </summary>
    Public Function GETBANKNAMES(ByVal Type As String) As FuncResponse
        Dim stFnRes As New FuncResponse
        Try
            stFnRes.bStatus = False
            Dim oDB As New clsADO
            Dim dtBAnkNames As New System.Data.DataTable
            Dim strQuery As String = ""
            If Type.Trim.ToUpper = "EQUITY" Then
                strQuery = "SELECT [Bank Name] BankName FROM CompanyBankMaster WHERE [Type]='" & Type.Trim & "'"
            ElseIf Type.Trim.ToUpper = "COMMODITY" Then
                strQuery = "SELECT [Bank Name] BankName FROM CompanyBankMaster WHERE [Type]='" & Type.Trim & "'"
            ElseIf Type.Trim = "Both" Then
                ' DISTINCT collapses bank names that appear on more than one row for this type.
                strQuery = "SELECT DISTINCT [Bank Name] BankName FROM CompanyBankMaster WHERE [Type]='" & Type.Trim & "'"
            End If
            ' The DataTable created above is replaced by the query result. Rows.Count is read with
            ' no Nothing check, so a Nothing result raises an exception that the catch reports as
            ' "Error retreiving company bank names".
            dtBAnkNames = oDB.GetDataTable(strQuery, LimitConnectionString)
            If dtBAnkNames.Rows.Count > 0 Then
                stFnRes.bStatus = True
                stFnRes.oRetObject = dtBAnkNames
            Else
                stFnRes.bStatus = False
                stFnRes.Msg = "No details for bank names"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            stFnRes.bStatus = False
            stFnRes.Msg = "Error retreiving company bank names"
        End Try
        Return stFnRes
    End Function

    ''' <summary>
    ''' Only EntityId is read from the LimitReleaseArray. Unlike the Fetch methods, any non-Nothing
    ''' table is reported as success, even one with zero rows, so callers must check the row count
    ''' themselves.
    ''' </summary>
    Public Function LIMITRELEASEDET(ByVal stLimitRelease As LimitReleaseArray) As FuncResponse
        Dim stFnRes As New FuncResponse
        Try
            stFnRes.bStatus = False
            Dim oDB As New clsADO
            Dim dt_Limit As New DataTable
            oDB.BuildNewSQLCommand("PROC_LIMIT4RELEASE")
            oDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@EntityId", stLimitRelease.EntityId.Trim, ParameterDirection.Input)
            dt_Limit = oDB.GetDataTableFromSP(LimitConnectionString)
            If Not IsNothing(dt_Limit) Then
                stFnRes.bStatus = True
                stFnRes.oRetObject = dt_Limit
            Else
                stFnRes.bStatus = False
                stFnRes.Msg = "No details found"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            stFnRes.bStatus = False
            stFnRes.Msg = "Error fetching data"
        End Try
        Return stFnRes
    End Function

    ''' <summary>
    ''' Writes one release request row for each entry in the ArrayList's LimitRelease records whose
    ''' EntityId is not blank. Every check and insert runs in one transaction, so the call either
    ''' stores all eligible entries or none.
    ''' </summary>
    Public Function LIMITRELEASEREQ(ByVal alData As ArrayList) As FuncResponse
        Dim stFnRes As New FuncResponse
        Try
            stFnRes.bStatus = False
            Dim bVal As Boolean = False
            Dim stREq As New LimitRelease
            Dim iVal As Integer = 0
            ' No column list is given, so the seven values must follow the table's column order.
            ' The trailing literal 0 fills the last column.
            Dim strInsert As String = "INSERT INTO LIMITRELEASEREQUESTS VALUES(@ReqId,@EntityId,@ClientCode,@BranchCode,@LimitAmount,@BlockedAmount,0)"
            ' Counts rows for the same requester, client and ReqId that still have isFreed=0. The
            ' count runs on the same transaction, so rows inserted earlier in this call are
            ' visible. For example, two identical entries in one call make the second count 1,
            ' which ends the call and rolls back the first insert.
            Dim strCheck As String = "SELECT COunt(*) FROm LIMITRELEASEREQUESTS WHERE REQUESTBY=@EntityId AND ClientCode=@ClientCode AND isFreed=0 AND ReqId=@ReqId"
            Using oConn As New SqlConnection(LimitConnectionString)
                oConn.Open()
                ' If any command throws, Commit is never reached. Disposing the uncommitted
                ' transaction rolls back every insert, and the catch reports "Error requesting".
                Using oTran As SqlTransaction = oConn.BeginTransaction()
                For i = 0 To alData.Count - 1
                    ' ArrayList items are typed Object and are converted to LimitRelease here. An
                    ' item of another type throws, and the catch handles it.
                    stREq = alData(i)
                    ' GetUpperBound(0) is inclusive, so an array of length 3 gives p = 0, 1, 2.
                    For p = 0 To stREq.LimitReleaseData.GetUpperBound(0)
                        ' Entries with a blank EntityId are skipped without a check or an insert,
                        ' and they do not affect bVal.
                        If stREq.LimitReleaseData(p).EntityId.Trim <> "" Then
                            Using oCheckCmd As New SqlCommand(strCheck, oConn, oTran)
                                oCheckCmd.Parameters.AddWithValue("@EntityId", stREq.LimitReleaseData(p).EntityId.Trim)
                                oCheckCmd.Parameters.AddWithValue("@ClientCode", stREq.LimitReleaseData(p).ClientCode.Trim)
                                oCheckCmd.Parameters.AddWithValue("@ReqId", stREq.LimitReleaseData(p).iReqId)
                                iVal = CInt(oCheckCmd.ExecuteScalar())
                            End Using
                            ' A pending match ends the whole call with this message at once, and
                            ' later entries are not tried. Rows inserted earlier in this call
                            ' are rolled back with the uncommitted transaction.
                            If iVal > 0 Then
                                stFnRes.bStatus = False
                                stFnRes.Msg = "Previous request not yet cleared"
                                Return stFnRes
                            End If
                            Using oInsertCmd As New SqlCommand(strInsert, oConn, oTran)
                                oInsertCmd.Parameters.AddWithValue("@ReqId", stREq.LimitReleaseData(p).iReqId)
                                oInsertCmd.Parameters.AddWithValue("@EntityId", stREq.LimitReleaseData(p).EntityId.Trim)
                                oInsertCmd.Parameters.AddWithValue("@ClientCode", stREq.LimitReleaseData(p).ClientCode.Trim)
                                oInsertCmd.Parameters.AddWithValue("@BranchCode", stREq.LimitReleaseData(p).BranchCode.Trim)
                                oInsertCmd.Parameters.AddWithValue("@LimitAmount", stREq.LimitReleaseData(p).LimitAmount)
                                oInsertCmd.Parameters.AddWithValue("@BlockedAmount", stREq.LimitReleaseData(p).BlockedAmount)
                                ' bVal is overwritten on each insert, so after the loop it
                                ' reflects only the last insert that ran.
                                bVal = oInsertCmd.ExecuteNonQuery() > 0
                            End Using
                        End If
                    Next p
                Next i
                ' Reached only when no pending match stopped the loop. Commit runs even when every
                ' entry was skipped and nothing was inserted.
                oTran.Commit()
                End Using
            End Using
            ' If every entry had a blank EntityId, bVal stays False and the caller gets "Failed to
            ' submit request", even though the empty transaction committed. With one LimitRelease
            ' holding entries "E1" and a blank one, one insert runs, and the caller gets "Request
            ' submitted".
            If bVal = True Then
                stFnRes.bStatus = True
                stFnRes.Msg = "Request submitted"
            Else
                stFnRes.bStatus = False
                stFnRes.Msg = "Failed to submit request"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            stFnRes.bStatus = False
            stFnRes.Msg = "Error requesting"
        End Try
        Return stFnRes
    End Function

    ''' <summary>
    ''' Lists every pending request across all entities, meaning rows with isFreed=0, without
    ''' waiting on locks. Any non-Nothing table, including an empty one, is returned with bStatus
    ''' True.
    ''' </summary>
    Public Function RELEASELIMITDET() As FuncResponse
        Dim stFnRes As New FuncResponse
        Try
            stFnRes.bStatus = False
            Dim oDB As New clsADO
            Dim strQuery As String = ""
            Dim dtDetails As New DataTable
            strQuery = "SELECT * FROM LIMITRELEASEREQUESTS WITH(NOLOCK) WHERE isFreed=0"
            dtDetails = oDB.GetDataTable(strQuery, LimitConnectionString)
            If Not IsNothing(dtDetails) Then
                stFnRes.bStatus = True
                stFnRes.oRetObject = dtDetails
            Else
                stFnRes.bStatus = False
                stFnRes.Msg = "No data"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            stFnRes.bStatus = False
            stFnRes.Msg = "Error fetching release data"
        End Try
        Return stFnRes
    End Function

    ''' <summary>
    ''' Calls Proc_ReleaseLimits once for each entry with a non-blank EntityId. No transaction is
    ''' opened here, and each call runs independently. An earlier call is not undone when a later
    ''' one fails or throws.
    ''' </summary>
    Public Function RELEASELIMIT(ByVal alData As ArrayList) As FuncResponse
        Dim stFnRes As New FuncResponse
        Try
            stFnRes.bStatus = False
            Dim oDB As New clsADO
            Dim bVal As Boolean = False
            Dim stREq As New LimitRelease
            For i = 0 To alData.Count - 1
                stREq = alData(i)
                For p = 0 To stREq.LimitReleaseData.GetUpperBound(0)
                    If stREq.LimitReleaseData(p).EntityId.Trim <> "" Then
                        ' The command is rebuilt for each entry before its four parameters are
                        ' added. The same clsADO instance is reused throughout the loop.
                        oDB.BuildNewSQLCommand("Proc_ReleaseLimits")
                        oDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@EntityId", stREq.LimitReleaseData(p).EntityId.Trim, ParameterDirection.Input)
                        oDB.AddParameterToSQLCommand(SqlDbType.Int, "@ReqId", stREq.LimitReleaseData(p).iReqId, ParameterDirection.Input)
                        ' @Type comes from iAction on the outer LimitRelease, so every entry in
                        ' one record is processed with the same action.
                        oDB.AddParameterToSQLCommand(SqlDbType.SmallInt, "@Type", stREq.iAction, ParameterDirection.Input)
                        ' The entry's LimitAmount is sent as a Money parameter, and BlockedAmount
                        ' is not passed.
                        oDB.AddParameterToSQLCommand(SqlDbType.Money, "@AMT", stREq.LimitReleaseData(p).LimitAmount, ParameterDirection.Input)
                        bVal = oDB.ExecuteStoredProcedure(LimitConnectionString, Nothing)
                    End If
                Next p
            Next i
            ' bVal holds only the last procedure result. With three entries where the second fails
            ' and the third succeeds, bStatus is True. On success Msg is left unset.
            If bVal = True Then
                stFnRes.bStatus = True
            Else
                stFnRes.bStatus = False
                stFnRes.Msg = "Error releasing requests"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            stFnRes.bStatus = False
            stFnRes.Msg = "Error releasing limit"
        End Try
        Return stFnRes
    End Function

    ''' <summary>
    ''' Forwards the request and the cheque image list unchanged. Both are processed by
    ''' g_oClsUserLimit.SaveLimitRequest.
    ''' </summary>
    Public Function SaveLimitRequest(ByVal stLimitRequest As LimitRequest, ByVal ChequeImageData As ArrayList) As FuncResponse

        Dim stFnRes As New FuncResponse
        Try
            stFnRes = g_oClsUserLimit.SaveLimitRequest(stLimitRequest, ChequeImageData)
        Catch ex As Exception
            ErrorLog(ex)
            stFnRes.bStatus = False
            stFnRes.Msg = "Failed to Process Request"
        End Try
        Return stFnRes

    End Function

    ''' <summary>
    ''' Forwards the client bank lookup request. Exceptions are handled as in the other wrappers.
    ''' </summary>
    Public Function getClientBankDetails(ByVal oReqforClientBankDetails As ReqforClientBankDetails) As FuncResponse
        Dim stFnRes As New FuncResponse
        Try
            stFnRes = g_oClsUserLimit.getClientBankDetails(oReqforClientBankDetails)
        Catch ex As Exception
            ErrorLog(ex)
            stFnRes.bStatus = False
            stFnRes.Msg = "Failed to Process Request"
        End Try
        Return stFnRes
    End Function

    ''' <summary>
    ''' Forwards the prefill request to g_oClsUserLimit.GetLimitData.
    ''' </summary>
    Public Function GetLimitData(ByVal stGetData As Req_LimitReqPreFillData) As FuncResponse

        Dim stFnRes As New FuncResponse
        Try
            stFnRes = g_oClsUserLimit.GetLimitData(stGetData)
        Catch ex As Exception
            ErrorLog(ex)
            stFnRes.bStatus = False
            stFnRes.Msg = "Failed to Process Request"
        End Try
        Return stFnRes
    End Function

    ''' <summary>
    ''' Takes the same Req_LimitReqPreFillData input as GetLimitData but forwards it to
    ''' GETREJBOUNREQ.
    ''' </summary>
    Public Function GETREJBOUNREQ(ByVal stGetData As Req_LimitReqPreFillData) As FuncResponse

        Dim stFnRes As New FuncResponse
        Try
            stFnRes = g_oClsUserLimit.GETREJBOUNREQ(stGetData)
        Catch ex As Exception
            ErrorLog(ex)
            stFnRes.bStatus = False
            stFnRes.Msg = "Failed to Process Request"
        End Try
        Return stFnRes
    End Function

    ''' <summary>
    ''' Despite its name, sBranchCode is a ReqClients4Branch record supplying three fields, each
    ''' trimmed before binding. A Nothing field throws on Trim and yields the catch's response. The
    ''' result messages use the same wording as the branch fetchers.
    ''' </summary>
    Public Function FetchClients4Branch(ByVal sBranchCode As ReqClients4Branch) As FuncResponse
        Try
            Dim stFnRes As New FuncResponse
            stFnRes.bStatus = False

            Dim dt_Clients As System.Data.DataTable
            Dim oCmd As New clsADO
            oCmd.BuildNewSQLCommand(g_SP_Name_Proc_GetClients4Branch)
            oCmd.AddParameterToSQLCommand(Data.SqlDbType.VarChar, "@BranchCode", sBranchCode.BranchCode.Trim, ParameterDirection.Input)
            oCmd.AddParameterToSQLCommand(Data.SqlDbType.VarChar, "@ClientCode", sBranchCode.ClientCode.Trim, ParameterDirection.Input)
            oCmd.AddParameterToSQLCommand(Data.SqlDbType.VarChar, "@BSType", sBranchCode.BSType.Trim, ParameterDirection.Input)
            dt_Clients = oCmd.GetDataTableFromSP(LimitConnectionString)
            If Not IsNothing(dt_Clients) Then
                If dt_Clients.Rows.Count > 0 Then
                    stFnRes.bStatus = True
                    stFnRes.Msg = ""
                    stFnRes.oRetObject = dt_Clients
                Else
                    stFnRes.Msg = "No Branch Details found"
                End If
            Else
                stFnRes.Msg = "Unable to get Branch Details"
            End If

            Return stFnRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Unable to process Branch Request"}
        End Try
    End Function

    ''' <summary>
    ''' Passes Type to the company-bank procedure as a bound parameter. It applies the same
    ''' Nothing/empty/non-empty handling as the branch fetchers.
    ''' </summary>
    Public Function FetchCompanyBankList(ByVal Type As String) As FuncResponse
        Try
            Dim stFnRes As New FuncResponse
            stFnRes.bStatus = False

            Dim dt_Banks As System.Data.DataTable
            Dim oCmd As New clsADO
            oCmd.BuildNewSQLCommand(g_SP_Name_Proc_GetCompBanks)
            oCmd.AddParameterToSQLCommand(Data.SqlDbType.VarChar, "@Type", Type.Trim, ParameterDirection.Input)
            dt_Banks = oCmd.GetDataTableFromSP(LimitConnectionString)
            If Not IsNothing(dt_Banks) Then
                If dt_Banks.Rows.Count > 0 Then
                    stFnRes.bStatus = True
                    stFnRes.Msg = ""
                    stFnRes.oRetObject = dt_Banks
                Else
                    stFnRes.Msg = "No Company Bank Details found"
                End If
            Else
                stFnRes.Msg = "Unable to get Company Bank Details"
            End If

            Return stFnRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Unable to process Branch Request"}
        End Try
    End Function

    Public Function FetchBranchList(ByVal sLogin As String, ByVal sType As String, ByVal sBSType As String) As FuncResponse
        Try
            Dim stFnRes As New FuncResponse
            stFnRes.bStatus = False

            Dim dt_Branch As System.Data.DataTable
            Dim oCmd As New clsADO
            oCmd.BuildNewSQLCommand(g_SP_Name_Proc_GetBranchOfEntity)
            oCmd.AddParameterToSQLCommand(Data.SqlDbType.VarChar, "@LoginCode", sLogin.Trim, ParameterDirection.Input)
            oCmd.AddParameterToSQLCommand(Data.SqlDbType.VarChar, "@Type", sType.Trim, ParameterDirection.Input)
            oCmd.AddParameterToSQLCommand(Data.SqlDbType.VarChar, "@BStype", sBSType.Trim, ParameterDirection.Input)
            dt_Branch = oCmd.GetDataTableFromSP(LimitConnectionString)
            If Not IsNothing(dt_Branch) Then
                If dt_Branch.Rows.Count > 0 Then
                    stFnRes.bStatus = True
                    stFnRes.Msg = ""
                    stFnRes.oRetObject = dt_Branch
                Else
                    stFnRes.Msg = "No Branch Details found"
                End If
            Else
                stFnRes.Msg = "Unable to get Branch Details"
            End If

            Return stFnRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Unable to process Branch Request"}
        End Try
    End Function

    ''' <summary>
    ''' Forwards to g_oClsUserLimit.FetchBankNames4rmMaster with no input.
    ''' </summary>
    Public Function FetchBankNames4rmMaster() As FuncResponse
        Dim stFnRes As New FuncResponse
        Try
            stFnRes = g_oClsUserLimit.FetchBankNames4rmMaster()
        Catch ex As Exception
            ErrorLog(ex)
            stFnRes.bStatus = False
            stFnRes.Msg = "Failed to Process Request"
        End Try
        Return stFnRes
    End Function

    ''' <summary>
    ''' Returns withdrawal requests from the current local day that are neither processed nor
    ''' modified. Success requires at least one row.
    ''' </summary>
    Public Function LoadModProDate() As FuncResponse
        Dim stFnRes As New FuncResponse
        Dim dtDetails As DataTable
        Dim dtFrom, dtTo, dtNow As DateTime
        Dim oDB As clsADO
        Dim strQuery As String
        Try
            stFnRes.bStatus = False
            strQuery = ""
            dtDetails = New DataTable
            oDB = New clsADO
            dtNow = DateTime.Now
            ' The window runs from 13:00:00 to 23:59:59 on today's date. For example, a call made
            ' at 10:15 still searches that afternoon and evening. BETWEEN includes both ends, but
            ' a ReqDate with a fraction of a second past 23:59:59 falls outside.
            dtFrom = New DateTime(dtNow.Year, dtNow.Month, dtNow.Day, 13, 0, 0)
            dtTo = New DateTime(dtNow.Year, dtNow.Month, dtNow.Day, 23, 59, 59)
            ' Each bound is formatted as text with the "dd-MMM-yyyy hh:mm:ss tt" pattern and
            ' parsed back by CDate using the current culture. The result is then passed through
            ' D2N and concatenated into the query text.
            strQuery = "SELECT * FROM WithDrawalRequest WHERE isProcessed='False' AND isModify='False' AND ReqDate BETWEEN " & D2N(CDate(dtFrom.ToString("dd-MMM-yyyy hh:mm:ss tt"))) & " AND " & D2N(CDate(dtTo.ToString("dd-MMM-yyyy hh:mm:ss tt"))) & " "
            dtDetails = oDB.GetDataTable(strQuery, LimitConnectionString)
            If Not IsNothing(dtDetails) AndAlso dtDetails.Rows.Count > 0 Then
                stFnRes.bStatus = True
                stFnRes.oRetObject = dtDetails
            Else
                stFnRes.bStatus = False
                stFnRes.Msg = "No details available"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            stFnRes.bStatus = False
            stFnRes.Msg = "Error fetching details"
        End Try
        Return stFnRes
    End Function

End Class
