Imports ClassLibrary
Imports ClassLibrary.mdlStructure
Imports xHawkEyeStructures
Imports xHawkEyeStructures.mdlStructures
Imports UTIL
Imports System.Data.SqlClient

Public Class clsUser


#Region "Variables"
    ''' <summary>
    ''' Backing field for ConnectionString; it is read by the helpers, by clsADO calls and by
    ''' GetChequeImage, so it holds one database for the whole instance.
    ''' </summary>
    Private _ConnectionString As String
#End Region

#Region "Properties"
    Public Property ConnectionString() As String
        Get
            Return _ConnectionString
        End Get
        Set(ByVal value As String)
            _ConnectionString = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Checks a client login through a stored procedure and turns the first result row into a
    ''' ClientLoginResponse; it returns Nothing when the procedure gives no table, no rows, or when
    ''' anything throws, so callers must test for Nothing before reading Success.
    ''' </summary>
    Public Function ValidateUser(ByVal oClientLoginRequest As ClientLoginRequest, ByVal connStr As String) As ClientLoginResponse
        Dim bStatus As Boolean
        Try
            bStatus = False
            Dim oClientADO As New clsADO
            Dim oClientLoginResponse As New ClientLoginResponse
            With oClientADO
                ' The procedure name comes from the shared g_SP_Name_Proc_CheckLogin constant, and
                ' the eight input parameters below are added in the order the procedure call is
                ' built.
                .BuildNewSQLCommand(g_SP_Name_Proc_CheckLogin)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "LoginID", oClientLoginRequest.ClientCode, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "Password", oClientLoginRequest.Password, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "MachineID", oClientLoginRequest.MachineID, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "ITs_IP", oClientLoginRequest.LocalIP, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "ServerIP", oClientLoginRequest.PublicIP, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "ClientIP", oClientLoginRequest.LocalIP, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "MACADD", oClientLoginRequest.MachineID, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "HDNo", oClientLoginRequest.HDSerialNumber, ParameterDirection.Input)

                ' Uses the connStr argument rather than the ConnectionString property, so this
                ' method works even when the property was never set.
                Dim dtRetTable As DataTable = .GetDataTableFromSP(connStr)

                If Not IsNothing(dtRetTable) Then
                    ' Only row 0 is read; further rows, if the procedure returns them, are
                    ' ignored.
                    If dtRetTable.Rows.Count >= 1 Then
                        oClientLoginResponse.isIDBound = dtRetTable.Rows(0)("IsIDBound")
                        ' A non-empty Msg column selects SessionAlreadyBigin and an empty one
                        ' selects RequestProcessedAndSuccessfull; for example Msg "" gives the
                        ' success code while any text gives the session code.
                        If dtRetTable.Rows(0)("Msg").ToString <> "" Then
                            oClientLoginResponse.Success = mdlStructures.Enum_SuccessCode.SessionAlreadyBigin
                        Else
                            oClientLoginResponse.Success = mdlStructures.Enum_SuccessCode.RequestProcessedAndSuccessfull
                        End If
                        ' Msg is copied as returned in both cases, so the caller sees the
                        ' database's text alongside the chosen code.
                        oClientLoginResponse.Msg = dtRetTable.Rows(0)("Msg")
                        ValidateUser = oClientLoginResponse
                        Exit Function
                    End If
                End If
            End With

        Catch ex As Exception
            ErrorLog(ex)
        End Try
        ' Reached when the table is Nothing, has zero rows, or an exception was logged; the early
        ' Exit Function above is the only path that returns a response.
        Return Nothing
    End Function

    ''' <summary>
    ''' Lists requests whose current transaction row carries status 8, the same code BUStatus writes
    ''' for rows marked "BOUNCED"; returns the joined rows in oRetObject or a "No bounced cheques"
    ''' message.
    ''' </summary>
    Public Function FetchBouncedCheques() As FuncResponse
        FetchBouncedCheques = New FuncResponse
        Try
            FetchBouncedCheques.bStatus = False

            Dim oADO As New clsADO
            Dim dtResult As New DataTable
            Dim sQry As String

            ' Joins each request to its payment details and to those transaction rows whose
            ' UpdatedOn equals the latest UpdatedOn for that ReqId; the Status=8 test inside the
            ' subquery refers to the outer row LT, so outer rows without status 8 get an empty
            ' subquery and drop out.
            sQry = "SELECT * FROM LimitRequest LR WITH(NOLOCK) " & vbCrLf & _
            " INNER JOIN LimitRequestPaymentDetails LP ON LP.ReqId=LR.ReqId " & vbCrLf & _
            " INNER JOIN LimitRequestTransaction LT ON LT.ReqId=LR.ReqId AND LT.UpdatedON IN " & vbCrLf & _
            " ( SELECT MAX(UpdatedOn) FROM LimitRequestTransaction LTI WHERE LTI.ReqId=LT.ReqId AND LT.Status=8)"
            dtResult = oADO.GetDataTable(sQry, Me.ConnectionString)
            ' bStatus is True only when at least one row came back; a zero-row result is reported
            ' as a message, not as an error.
            If dtResult.Rows.Count > 0 And Not IsNothing(dtResult) Then
                FetchBouncedCheques.bStatus = True
                FetchBouncedCheques.oRetObject = dtResult
            Else
                FetchBouncedCheques.bStatus = False
                FetchBouncedCheques.Msg = "No bounced cheques"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            FetchBouncedCheques.bStatus = False
            FetchBouncedCheques.Msg = "Error fetching bounced cheque details"
        End Try
    End Function

    ''' <summary>
    ''' Applies a bulk status file to limit requests: for each listed row with an UpdatedBy value it
    ''' appends a transaction row whose status depends on StatusFile and writes the row's remark
    ''' into the payment details, logging the run as Started, then Success or Failed.
    ''' </summary>
    Public Function BUStatus(ByVal alData As ArrayList) As FuncResponse
        BUStatus = New FuncResponse
        Try
            BUStatus.bStatus = False
            Dim oADO As New clsADO
            Dim oLimitUpdate As New clsLimit.BUBranchRequest
            Dim sQry As String
            Dim i, j, sSrno As Integer
            Dim dAmount As Double
            Dim tQry, sErrQry As String
            Dim iStatus As Boolean
            Dim bFailed As Boolean
            ' The Started entry is written before any row is processed, so a later exception still
            ' leaves a matching Failed entry from the Catch block.
            CreateUploadLog("Limit Status Updation Accounts", "Limit", Me.ConnectionString, "Started")
            For i = 0 To (alData.Count - 1)
                oLimitUpdate = CType(alData(i), clsLimit.BUBranchRequest)
                For j = 0 To oLimitUpdate.BUploadDet.GetUpperBound(0)
                    ' Rows with a blank UpdatedBy are skipped entirely: no lookup, no transaction
                    ' row and no remark update.
                    If oLimitUpdate.BUploadDet(j).UpdatedBy.ToString.Trim <> "" Then
                        tQry = ""
                        sErrQry = ""
                        ' Srno is the highest Srno in LimitRequest for this ReqId and dAmount is
                        ' the requested amount from the payment details; both are inlined into the
                        ' insert text below rather than bound as parameters.
                        sSrno = CType(ScalarSql("SELECT MAX(Srno) FROM LimitRequest WHERE ReqId=@p0", oLimitUpdate.BUploadDet(j).LimitId), Integer)
                        dAmount = CType(ScalarSql("SELECT ReqAmt FROM LimitRequestPaymentDetails WHERE ReqId=@p0", oLimitUpdate.BUploadDet(j).LimitId), Double)
                        ' StatusFile is matched case-insensitively after trimming: "UPDATED"
                        ' writes status 7, "BOUNCED" status 8 and "REJECTED" status 9, for example
                        ' " bounced " becomes "BOUNCED" and writes 8.
                        If oLimitUpdate.BUploadDet(j).StatusFile.ToUpper.Trim = "UPDATED" Then
                            ' The insert has no column list, so the eight values must follow the
                            ' column order of LimitRequestTransaction; @p0 is the LimitId and @p1
                            ' the trimmed UpdatedBy.
                            sErrQry = " INSERT INTO LimitRequestTransaction VALUES(" & sSrno & ",@p0,7," & dAmount & ",@p1,dbo.dton(GetDate()),'X',0)"
                            tQry = "UPDATE LimitRequestPaymentDetails SET Remarks=@p1 WHERE ReqId=@p0 "

                        ElseIf oLimitUpdate.BUploadDet(j).StatusFile.ToUpper.Trim = "BOUNCED" Then
                            sErrQry = " INSERT INTO LimitRequestTransaction VALUES(" & sSrno & ",@p0,8," & dAmount & ",@p1,dbo.dton(GetDate()),'X',0)"
                            tQry = "UPDATE LimitRequestPaymentDetails SET Remarks=@p1 WHERE ReqId=@p0 "

                        ElseIf oLimitUpdate.BUploadDet(j).StatusFile.ToUpper.Trim = "REJECTED" Then
                            sErrQry = " INSERT INTO LimitRequestTransaction VALUES(" & sSrno & ",@p0,9," & dAmount & ",@p1,dbo.dton(GetDate()),'X',0)"
                            tQry = "UPDATE LimitRequestPaymentDetails SET Remarks=@p1 WHERE ReqId=@p0 "

                        End If
                        ' When StatusFile matches none of the three values sErrQry stays empty,
                        ' the command cannot run, RunSql logs the error and returns False, and
                        ' that row counts as a failure.
                        iStatus = RunSql(sErrQry, oLimitUpdate.BUploadDet(j).LimitId, oLimitUpdate.BUploadDet(j).UpdatedBy.Trim)
                        ' bFailed remembers a failed insert from any earlier row, because iStatus
                        ' is overwritten on every processed row.
                        If Not iStatus Then bFailed = True
                        ' The remark update's result is not checked, so a failure here does not
                        ' affect bStatus.
                        RunSql(tQry, oLimitUpdate.BUploadDet(j).LimitId, oLimitUpdate.BUploadDet(j).Remark.Trim)
                    End If
                Next
            Next
            ' Success needs the last insert to have succeeded and no earlier one to have failed;
            ' with no processed rows iStatus stays False and the run is logged as Failed.
            If iStatus = True And Not bFailed Then
                BUStatus.bStatus = True
                CreateUploadLog("Limit Status Updation Accounts", "Limit", Me.ConnectionString, "Success")
            Else
                CreateUploadLog("Limit Status Updation Accounts", "Limit", Me.ConnectionString, "Failed")
            End If
        Catch ex As Exception
            ErrorLog(ex)
            BUStatus.bStatus = False
            BUStatus.Msg = "Error rejecting request"
            ' Any exception, for example from a non-numeric lookup result, marks the whole run
            ' Failed even though rows processed before it stay written.
            CreateUploadLog("Limit Status Updation Accounts", "Limit", Me.ConnectionString, "Failed")
        End Try
    End Function

    ''' <summary>
    ''' Same processing as BUStatus, with the same 7, 8 and 9 status mapping and success rule; only
    ''' the upload log label differs, so changes to one usually belong in both.
    ''' </summary>
    Public Function BUBouncedChqStatus(ByVal alData As ArrayList) As FuncResponse
        BUBouncedChqStatus = New FuncResponse
        Try
            BUBouncedChqStatus.bStatus = False
            Dim oADO As New clsADO
            Dim oLimitUpdate As New clsLimit.BUBranchRequest
            Dim sQry As String
            Dim i, j, sSrno As Integer
            Dim dAmount As Double
            Dim tQry, sErrQry As String
            Dim iStatus As Boolean
            Dim bFailed As Boolean
            ' Logged under its own label so bounced-cheque runs can be told apart from general
            ' limit status runs in the upload log.
            CreateUploadLog("Bounced cheques status updation", "Limit", Me.ConnectionString, "Started")
            For i = 0 To (alData.Count - 1)
                oLimitUpdate = CType(alData(i), clsLimit.BUBranchRequest)
                For j = 0 To oLimitUpdate.BUploadDet.GetUpperBound(0)
                    If oLimitUpdate.BUploadDet(j).UpdatedBy.ToString.Trim <> "" Then
                        tQry = ""
                        sErrQry = ""
                        sSrno = CType(ScalarSql("SELECT MAX(Srno) FROM LimitRequest WHERE ReqId=@p0", oLimitUpdate.BUploadDet(j).LimitId), Integer)
                        dAmount = CType(ScalarSql("SELECT ReqAmt FROM LimitRequestPaymentDetails WHERE ReqId=@p0", oLimitUpdate.BUploadDet(j).LimitId), Double)
                        If oLimitUpdate.BUploadDet(j).StatusFile.ToUpper.Trim = "UPDATED" Then
                            sErrQry = " INSERT INTO LimitRequestTransaction VALUES(" & sSrno & ",@p0,7," & dAmount & ",@p1,dbo.dton(GetDate()),'X',0)"
                            tQry = "UPDATE LimitRequestPaymentDetails SET Remarks=@p1 WHERE ReqId=@p0 "

                        ElseIf oLimitUpdate.BUploadDet(j).StatusFile.ToUpper.Trim = "BOUNCED" Then
                            sErrQry = " INSERT INTO LimitRequestTransaction VALUES(" & sSrno & ",@p0,8," & dAmount & ",@p1,dbo.dton(GetDate()),'X',0)"
                            tQry = "UPDATE LimitRequestPaymentDetails SET Remarks=@p1 WHERE ReqId=@p0 "

                        ElseIf oLimitUpdate.BUploadDet(j).StatusFile.ToUpper.Trim = "REJECTED" Then
                            sErrQry = " INSERT INTO LimitRequestTransaction VALUES(" & sSrno & ",@p0,9," & dAmount & ",@p1,dbo.dton(GetDate()),'X',0)"
                            tQry = "UPDATE LimitRequestPaymentDetails SET Remarks=@p1 WHERE ReqId=@p0 "

                        End If
                        iStatus = RunSql(sErrQry, oLimitUpdate.BUploadDet(j).LimitId, oLimitUpdate.BUploadDet(j).UpdatedBy.Trim)
                        ' As in BUStatus, bFailed keeps an earlier failure that a later successful
                        ' insert would otherwise hide.
                        If Not iStatus Then bFailed = True
                        RunSql(tQry, oLimitUpdate.BUploadDet(j).LimitId, oLimitUpdate.BUploadDet(j).Remark.Trim)
                    End If
                Next
            Next
            If iStatus = True And Not bFailed Then
                BUBouncedChqStatus.bStatus = True
                CreateUploadLog("Bounced cheques status updation", "Limit", Me.ConnectionString, "Success")
            Else
                CreateUploadLog("Bounced cheques status updation", "Limit", Me.ConnectionString, "Failed")
            End If
        Catch ex As Exception
            ErrorLog(ex)
            BUBouncedChqStatus.bStatus = False
            BUBouncedChqStatus.Msg = "Error rejecting request"
            CreateUploadLog("Bounced cheques status updation", "Limit", Me.ConnectionString, "Failed")
        End Try
    End Function

    ''' <summary>
    ''' Loads entity limit amounts: for each ArrayList entry it collects non-blank EntityId and
    ''' Amount pairs into a DataTable, bulk copies them into EntityLimitsUpload and then runs
    ''' Proc_EntityLimitsUploadUploadNew, so the procedure runs once per entry.
    ''' </summary>
    Public Function BULIMIT(ByVal alData As ArrayList) As FuncResponse
        BULIMIT = New FuncResponse
        Try
            BULIMIT.bStatus = False
            Dim oADO As New clsADO
            Dim oLimitUpdate As New clsLimit.Limits
            Dim oRow As DataRow
            Dim blnSuccess As Boolean
            Dim i, j As Integer
            Dim oDataTable As DataTable
            ' The two columns are untyped, so values are stored as strings until BulkCopy maps
            ' them into the EntityLimitsUpload table.
            oDataTable = New DataTable
            oDataTable.Columns.Add("EntityId")
            oDataTable.Columns.Add("Amount")
            CreateUploadLog("Entity Limits", "Limit", Me.ConnectionString, "Started")
            For i = 0 To (alData.Count - 1)
                oLimitUpdate = CType(alData(i), clsLimit.Limits)
                For j = 0 To oLimitUpdate.LimitData.GetUpperBound(0)
                    ' Blank EntityId rows are left out of the copy; the trimmed id is what reaches
                    ' the table.
                    If oLimitUpdate.LimitData(j).EntityId.ToString.Trim <> "" Then
                        oRow = oDataTable.NewRow
                        oRow("EntityId") = oLimitUpdate.LimitData(j).EntityId.Trim
                        oRow("Amount") = oLimitUpdate.LimitData(j).Amount
                        oDataTable.Rows.Add(oRow)
                    End If
                Next
                ' Copies the rows gathered for this entry only; the last two arguments are passed
                ' to BulkCopy as they stand.
                oADO.BulkCopy(oDataTable, "EntityLimitsUpload", Me.ConnectionString, 300, 500)
                ' Clearing the rows after the copy keeps the next entry from sending these rows a
                ' second time.
                oDataTable.Rows.Clear()
                ' The command is rebuilt on each pass because the same clsADO instance is reused
                ' across loop iterations.
                oADO.BuildNewSQLCommand("Proc_EntityLimitsUploadUploadNew")
                blnSuccess = oADO.ExecuteStoredProcedure(Me.ConnectionString, Nothing)
            Next
            ' Only the procedure result from the last entry decides success; with an empty
            ' ArrayList blnSuccess stays False and the run is logged as Failed.
            If blnSuccess = True Then
                BULIMIT.bStatus = True
                CreateUploadLog("Entity Limits", "Limit", Me.ConnectionString, "Success")
            Else
                CreateUploadLog("Entity Limits", "Limit", Me.ConnectionString, "Failed")
            End If
        Catch ex As Exception
            ErrorLog(ex)
            BULIMIT.bStatus = False
            BULIMIT.Msg = "Error updating limits"
            CreateUploadLog("Entity Limits", "Limit", Me.ConnectionString, "Failed")
        End Try
    End Function

    ''' <summary>
    ''' Replaces the DP extra charges table: it empties DPExtraCharges, inserts one row per
    ''' non-blank entity and copies the same amount into MorningLiquidation for that client code.
    ''' </summary>
    Public Function BUDPExChg(ByVal alData As ArrayList) As FuncResponse
        BUDPExChg = New FuncResponse
        Try
            BUDPExChg.bStatus = False
            Dim oADO As New clsADO
            Dim oLimitUpdate As New clsLimit.Limits
            Dim sQry As String
            Dim i, j As Integer
            Dim sDPcharqry, sMrnlqry As String
            Dim iStatus As Boolean
            ' The truncate runs before the Started log entry and before any row is read, so the
            ' table is left empty if the loop later throws.
            sQry = "TRUNCATE TABLE DPExtraCharges"
            oADO.ExecuteNonQuery(sQry, Me.ConnectionString)
            CreateUploadLog("DP extra charges", "Limit", Me.ConnectionString, "Started")
            For i = 0 To (alData.Count - 1)
                oLimitUpdate = CType(alData(i), clsLimit.Limits)
                For j = 0 To oLimitUpdate.LimitData.GetUpperBound(0)
                    If oLimitUpdate.LimitData(j).EntityId.ToString.Trim <> "" Then
                        sDPcharqry = Nothing
                        ' @p0 is the trimmed EntityId and @p1 the amount; the following UPDATE
                        ' uses the same two values, with the amount as @p1 and the client code as
                        ' @p0.
                        sDPcharqry = "INSERT INTO DPExtraCharges (ClientCode,Total) VALUES(@p0,@p1)"
                        sMrnlqry = "UPDATE MorningLiquidation  SET DPExtraCharges=@p1 WHERE ClientCode=@p0"

                        iStatus = RunSql(sDPcharqry, oLimitUpdate.LimitData(j).EntityId.Trim, oLimitUpdate.LimitData(j).Amount)
                        ' The MorningLiquidation update's result is ignored; a client code with no
                        ' matching row simply updates nothing.
                        RunSql(sMrnlqry, oLimitUpdate.LimitData(j).EntityId.Trim, oLimitUpdate.LimitData(j).Amount)
                    End If
                Next

            Next
            ' Success is taken from the last insert only; earlier failed inserts are logged by
            ' RunSql but do not change the outcome.
            If iStatus = True Then
                BUDPExChg.bStatus = True
                CreateUploadLog("DP extra charges", "Limit", Me.ConnectionString, "Success")
            Else
                CreateUploadLog("DP extra charges", "Limit", Me.ConnectionString, "Failed")
            End If
        Catch ex As Exception
            ErrorLog(ex)
            BUDPExChg.bStatus = False
            BUDPExChg.Msg = "Error updating data"
            CreateUploadLog("DP extra charges", "Limit", Me.ConnectionString, "Failed")
        End Try
    End Function

    ''' <summary>
    ''' Replaces the commodities ledger balances: it empties CommoditiesLED, inserts code, name and
    ''' balance per non-blank entity, mirrors the balance into MorningLiquidation, and then runs
    ''' Proc_CommLedUploadNew once after all rows.
    ''' </summary>
    Public Function UploadCMLED(ByVal alData As ArrayList) As FuncResponse
        UploadCMLED = New FuncResponse
        Try
            UploadCMLED.bStatus = False
            Dim oADO As New clsADO
            Dim oLimitUpdate As New clsLimit.Limits
            Dim sQry As String
            Dim i, j As Integer
            Dim sleqry, sMrnlqry As String
            Dim iStatus As Boolean
            ' Like BUDPExChg, the truncate happens before any new data is validated, so a failed
            ' upload leaves the table empty.
            sQry = "TRUNCATE TABLE CommoditiesLED"
            oADO.ExecuteNonQuery(sQry, Me.ConnectionString)
            CreateUploadLog("Commodities ledger balance", "Limit", Me.ConnectionString, "Started")
            For i = 0 To (alData.Count - 1)
                oLimitUpdate = CType(alData(i), clsLimit.Limits)
                For j = 0 To oLimitUpdate.LimitData.GetUpperBound(0)
                    If oLimitUpdate.LimitData(j).EntityId.ToString.Trim <> "" Then
                        sleqry = Nothing
                        sMrnlqry = ""
                        sleqry = "INSERT INTO CommoditiesLED (ClientCode,ClientName,LedBal) VALUES(@p0,@p1,@p2)"
                        sMrnlqry = "UPDATE MorningLiquidation SET ComdtyLEDBAl=@p1 WHERE ClientCode=@p0 "

                        ' EntityName is trimmed here, so a Nothing name throws and ends the whole
                        ' upload through the Catch block.
                        iStatus = RunSql(sleqry, oLimitUpdate.LimitData(j).EntityId.Trim, oLimitUpdate.LimitData(j).EntityName.Trim, oLimitUpdate.LimitData(j).Amount)
                        RunSql(sMrnlqry, oLimitUpdate.LimitData(j).EntityId.Trim, oLimitUpdate.LimitData(j).Amount)
                    End If
                Next
            Next
            ' The procedure name is sent through ExecuteNonQuery as the command text, after every
            ' row has been inserted, so it sees the complete new table.
            oADO.ExecuteNonQuery("Proc_CommLedUploadNew", Me.ConnectionString)
            If iStatus = True Then
                UploadCMLED.bStatus = True
                CreateUploadLog("Commodities ledger balance", "Limit", Me.ConnectionString, "Success")
            Else
                CreateUploadLog("Commodities ledger balance", "Limit", Me.ConnectionString, "Failed")
            End If
        Catch ex As Exception
            ErrorLog(ex)
            UploadCMLED.bStatus = False
            UploadCMLED.Msg = "Error updating data"
            CreateUploadLog("Commodities ledger balance", "Limit", Me.ConnectionString, "Failed")
        End Try
    End Function

    ''' <summary>
    ''' Approves limit requests per approver: for each LimitApproval it sums the amounts being
    ''' approved, adds what the approver already approved, compares with the approver's total entity
    ''' limit, and only then appends a status 2 transaction row per request.
    ''' </summary>
    Public Function LimitApproval(ByVal alApp As ArrayList) As FuncResponse
        LimitApproval = New FuncResponse
        Try

            Dim dCurReq, dSegLimit As Double
            Dim oDatNow As Date = Date.Now
            Dim dTodayStart, dTodayEnd As Date
            dTodayStart = New Date(oDatNow.Year, oDatNow.Month, oDatNow.Day, 0, 0, 0)
            dTodayEnd = New Date(oDatNow.Year, oDatNow.Month, oDatNow.Day, 23, 59, 59)
            Dim iResult As Boolean
            Dim oADO As New clsADO
            Dim sQry As String = ""
            Dim i, j As Integer
            Dim oLimitApproval As New clsLimit.LimitApproval

            For i = 0 To alApp.Count - 1

                oLimitApproval = CType(alApp.Item(i), clsLimit.LimitApproval)
                ' bStatus is reset at the start of each entry, so the final value depends on the
                ' last entry processed.
                LimitApproval.bStatus = False
                dCurReq = 0

                ' Rows with ReqID 0 are placeholders and add nothing; for example amounts 10000
                ' and 20000 on real rows give dCurReq 30000.
                For j = 0 To oLimitApproval.LimitApprovalArray.GetUpperBound(0)
                    If oLimitApproval.LimitApprovalArray(j).ReqID <> 0 Then
                        dCurReq = dCurReq + oLimitApproval.LimitApprovalArray(j).AppAmt
                    End If
                Next
                Dim sqry1, sqry2 As String
                sqry1 = ""
                Dim dt As New DataTable
                ' Proc_LimitDetailsDisp must return at least two rows; the value at row index 1,
                ' column index 1 is read as the amount this approver has already approved.
                oADO.BuildNewSQLCommand("Proc_LimitDetailsDisp")
                oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@EntityId", oLimitApproval.ApprovedBy.Trim, ParameterDirection.Input)
                dt = oADO.GetDataTableFromSP(Me.ConnectionString)
                Dim dAppLimit As Double = dt.Rows(1)(1)
                ' ISNULL makes an approver with no EntityLimits rows get 0, so any positive
                ' request then exceeds the limit.
                sqry2 = "SELECT isnull(SUM(Amount),0) FROM EntityLimits WITH(NOLOCK) WHERE EntityId=@p0"
                Dim dMaxLimit As Double = ScalarSql(sqry2, oLimitApproval.ApprovedBy.Trim)
                ' With dCurReq 30000, dAppLimit 50000 and dMaxLimit 75000, dTotal is 80000, which
                ' exceeds the limit and stops the method with the message below.
                Dim dTotal As Double = dCurReq + dAppLimit

                If dTotal > dMaxLimit Then
                    LimitApproval.bStatus = False
                    LimitApproval.Msg = "Limit Exceded cannot approve Max Limit available= Rs. " & dMaxLimit & " you have already approved Rs. " & dAppLimit
                    ' Exit Function stops at the first entry over its limit; transaction rows
                    ' already written for earlier entries in alApp stay in place.
                    Exit Function
                End If

                For j = 0 To oLimitApproval.LimitApprovalArray.GetUpperBound(0)
                    If oLimitApproval.LimitApprovalArray(j).ReqID <> 0 Then
                        ' The transaction is stamped with the request's highest Srno, looked up
                        ' per ReqId.
                        Dim sSrno As Integer = CType(ScalarSql("SELECT MAX(Srno) FROM LimitRequest WHERE ReqId=@p0", oLimitApproval.LimitApprovalArray(j).ReqID), Integer)
                        ' Status 2 is written with the approved amount, the approver, the
                        ' SecondsFrom1980 value for now and the re-request flag, using an explicit
                        ' column list unlike the bulk upload inserts.
                        sQry = "INSERT INTO LimitRequestTransaction  (SrNo,ReqId,Status,Amt,UpdatedBy,UpdatedOn,TypeofUser,iReRequested) " & "VALUES(" & sSrno & ",@p0,2,@p1,@p2," & SecondsFrom1980(Date.Now) _
                                         & ",'X',@p3)"
                        ' iReRequested is converted to Integer before binding so the parameter is
                        ' sent as a number.
                        iResult = RunSql(sQry, oLimitApproval.LimitApprovalArray(j).ReqID, oLimitApproval.LimitApprovalArray(j).AppAmt, oLimitApproval.ApprovedBy.Trim, CType(oLimitApproval.LimitApprovalArray(j).iReRequested, Integer))
                    End If
                Next
            Next
            ' Only the last insert's result sets bStatus; with no non-zero ReqID rows iResult
            ' stays False.
            If iResult = True Then
                LimitApproval.bStatus = True
            End If
        Catch ex As Exception
            ErrorLog(ex)
            LimitApproval.bStatus = False
            LimitApproval.Msg = "Error approving request"
        End Try
    End Function

    ''' <summary>
    ''' Marks checked requests by appending a status 5 transaction row for each row whose Checked
    ''' field is not blank, using the approved amount and approver.
    ''' </summary>
    Public Function LimitUpdateRMS(ByVal alApp As ArrayList) As FuncResponse
        LimitUpdateRMS = New FuncResponse
        Try
            LimitUpdateRMS.bStatus = False
            Dim iResult As Boolean
            Dim oADO As New clsADO
            Dim sQry As String = ""
            Dim i, j As Integer

            Dim oLimitApproval As New clsLimit.LimitApproval

            For i = 0 To (alApp.Count - 1)
                oLimitApproval = CType(alApp(i), clsLimit.LimitApproval)

                For j = 0 To oLimitApproval.LimitApprovalArray.GetUpperBound(0)
                    ' The empty Then branch skips rows whose trimmed Checked value is blank; any
                    ' other text counts as checked.
                    If oLimitApproval.LimitApprovalArray(j).Checked.Trim = "" Then
                    Else
                        Dim sSrno As Integer
                        Dim str4Srno As String = "SELECT MAX(Srno) FROM LimitRequest WHERE ReqId=@p0"
                        sSrno = CType(ScalarSql(str4Srno, oLimitApproval.LimitApprovalArray(j).ReqID), Integer)
                        ' The column list leaves out TypeofUser and iReRequested, so those columns
                        ' take whatever the table supplies for omitted columns.
                        sQry = "INSERT INTO LimitRequestTransaction  (SrNo,ReqId,Status,Amt,UpdatedBy,UpdatedOn) " & _
                               "VALUES(" & sSrno & ",@p0,5,@p1,@p2," & SecondsFrom1980(Date.Now) & ")"
                        iResult = RunSql(sQry, oLimitApproval.LimitApprovalArray(j).ReqID, oLimitApproval.LimitApprovalArray(j).AppAmt, oLimitApproval.ApprovedBy.Trim)

                    End If
                Next
            Next
            ' The success message depends on the last checked row's insert only.
            If iResult = True Then
                LimitUpdateRMS.bStatus = True
                LimitUpdateRMS.Msg = "Cheques updated successfully"
            Else
                LimitUpdateRMS.bStatus = False
                LimitUpdateRMS.Msg = "failed to update Cheques "
            End If
        Catch ex As Exception
            ErrorLog(ex)
            LimitUpdateRMS.bStatus = False
            LimitUpdateRMS.Msg = "Error updating cheques"
        End Try
    End Function

    ''' <summary>
    ''' Applies accounts edits to limit requests: each row with a non-zero ReqID gets its request
    ''' and payment details overwritten from the supplied values, and transaction rows are appended
    ''' according to bVerified and Status.
    ''' </summary>
    Public Function LimitUpdateAcc(ByVal alData As ArrayList) As FuncResponse
        LimitUpdateAcc = New FuncResponse
        Try
            LimitUpdateAcc.bStatus = False
            Dim iResult As Boolean
            Dim oADO As New clsADO
            Dim sQry, sQryLim, sQryPayMode As String

            sQry = ""
            sQryLim = ""
            sQryPayMode = ""

            Dim i, j As Integer
            Dim oRefreshDataResponse As New clsLimit.RefreshDataResponse

            For i = 0 To (alData.Count - 1)
                oRefreshDataResponse = CType(alData(i), clsLimit.RefreshDataResponse)
                For j = 0 To oRefreshDataResponse.LmRequest.GetUpperBound(0)
                    If oRefreshDataResponse.LmRequest(j).ReqID <> 0 Then
                        Dim sSrno As Integer
                        ' The Srno lookup happens once per row and is reused for both the
                        ' verification and the status transaction below.
                        sSrno = CType(ScalarSql("SELECT MAX(Srno) FROM LimitRequest WHERE ReqId=@p0", oRefreshDataResponse.LmRequest(j).ReqID), Integer)
                        ' A verified row gets a status 17 transaction first, whatever its Status,
                        ' so an "UPDATED" verified row ends with both a 17 and a 7 row.
                        If oRefreshDataResponse.LmRequest(j).bVerified = True Then

                            sQryPayMode = "INSERT INTO LimitRequestTransaction VALUES(" & sSrno & ",@p0,17,@p1,@p2,dbo.dton(GetDate()),'X',0)"
                            iResult = RunSql(sQryPayMode, oRefreshDataResponse.LmRequest(j).ReqID, oRefreshDataResponse.LmRequest(j).APPAMT, oRefreshDataResponse.APPCODE.Trim)
                        End If

                        ' Status is compared after trimming but without changing case, so
                        ' "Updated" falls through to the final Else branch.
                        If oRefreshDataResponse.LmRequest(j).Status.Trim = "UPDATED" Then
                            'BLOCK FOR UPDATED CHEQUES
                            sQry = "UPDATE LimitRequest SET BranchID=@p0,CustomerID= @p1, ClientName=@p2, Segment=@p3, ProductType=@p4  WHERE ReqId = @p5"
                            RunSql(sQry, oRefreshDataResponse.LmRequest(j).BranchID.Trim, oRefreshDataResponse.LmRequest(j).CustId.Trim, _
                                        oRefreshDataResponse.LmRequest(j).ClientName.Trim, oRefreshDataResponse.LmRequest(j).Segment.Trim, _
                                        oRefreshDataResponse.LmRequest(j).ProdType.Trim, oRefreshDataResponse.LmRequest(j).ReqID)

                            sQryLim = "UPDATE LimitRequestPaymentDetails SET ReqAmt=@p0, ClientBankAccNo=@p1, Client_Bank_Name=@p2, ChqRefNo=@p3, MicrNo=@p4, Comp_Bank_AcNo=@p5, Comp_Bank_Name=@p6, Remarks=@p7  WHERE ReqId = @p8"
                            RunSql(sQryLim, oRefreshDataResponse.LmRequest(j).ReqAmt, oRefreshDataResponse.LmRequest(j).BankAccNo.Trim, _
                                        oRefreshDataResponse.LmRequest(j).BankName.Trim, oRefreshDataResponse.LmRequest(j).ChqRefNo.Trim, _
                                        oRefreshDataResponse.LmRequest(j).MicrNo.Trim, oRefreshDataResponse.LmRequest(j).CompanyBankAccNo.Trim, _
                                        oRefreshDataResponse.LmRequest(j).CompanyBankName.Trim, oRefreshDataResponse.LmRequest(j).Remark.Trim, _
                                        oRefreshDataResponse.LmRequest(j).ReqID)

                            ' In the UPDATED, BOUNCED and REJECTED branches iResult comes from
                            ' this status insert, not from the two updates before it.
                            sQryPayMode = "INSERT INTO LimitRequestTransaction VALUES(" & sSrno & ",@p0,7,@p1,@p2,dbo.dton(GetDate()),'X',0)"
                            iResult = RunSql(sQryPayMode, oRefreshDataResponse.LmRequest(j).ReqID, oRefreshDataResponse.LmRequest(j).APPAMT, oRefreshDataResponse.APPCODE.Trim)

                        ElseIf oRefreshDataResponse.LmRequest(j).Status.Trim = "BOUNCED" Then
                            'BLOCk FOR BOUNCED CHEQUES
                            sQry = "UPDATE LimitRequest SET BranchID=@p0,CustomerID= @p1, ClientName=@p2, Segment=@p3, ProductType=@p4  WHERE ReqId = @p5"
                            RunSql(sQry, oRefreshDataResponse.LmRequest(j).BranchID.Trim, oRefreshDataResponse.LmRequest(j).CustId.Trim, _
                            oRefreshDataResponse.LmRequest(j).ClientName.Trim, oRefreshDataResponse.LmRequest(j).Segment.Trim, _
                            oRefreshDataResponse.LmRequest(j).ProdType.Trim, oRefreshDataResponse.LmRequest(j).ReqID)

                            sQryLim = "UPDATE LimitRequestPaymentDetails SET ReqAmt=@p0, ClientBankAccNo=@p1, Client_Bank_Name=@p2, ChqRefNo=@p3, MicrNo=@p4, Comp_Bank_AcNo=@p5, Comp_Bank_Name=@p6, Remarks=@p7  WHERE ReqId = @p8"
                            RunSql(sQryLim, oRefreshDataResponse.LmRequest(j).ReqAmt, oRefreshDataResponse.LmRequest(j).BankAccNo.Trim, _
                                                    oRefreshDataResponse.LmRequest(j).BankName.Trim, oRefreshDataResponse.LmRequest(j).ChqRefNo.Trim, _
                                                    oRefreshDataResponse.LmRequest(j).MicrNo.Trim, oRefreshDataResponse.LmRequest(j).CompanyBankAccNo.Trim, _
                                                    oRefreshDataResponse.LmRequest(j).CompanyBankName.Trim, oRefreshDataResponse.LmRequest(j).Remark.Trim, _
                                                    oRefreshDataResponse.LmRequest(j).ReqID)

                            sQryPayMode = "INSERT INTO LimitRequestTransaction VALUES(" & sSrno & ",@p0,8,@p1,@p2,dbo.dton(GetDate()),'X',0)"
                            iResult = RunSql(sQryPayMode, oRefreshDataResponse.LmRequest(j).ReqID, oRefreshDataResponse.LmRequest(j).APPAMT, oRefreshDataResponse.APPCODE.Trim)

                        ElseIf oRefreshDataResponse.LmRequest(j).Status.Trim = "REJECTED" Then
                            'BLOCk FOR REJECTED CHEQUES
                            sQry = "UPDATE LimitRequest SET BranchID=@p0,CustomerID= @p1, ClientName=@p2, Segment=@p3, ProductType=@p4  WHERE ReqId = @p5"
                            RunSql(sQry, oRefreshDataResponse.LmRequest(j).BranchID.Trim, oRefreshDataResponse.LmRequest(j).CustId.Trim, _
                            oRefreshDataResponse.LmRequest(j).ClientName.Trim, oRefreshDataResponse.LmRequest(j).Segment.Trim, _
                            oRefreshDataResponse.LmRequest(j).ProdType.Trim, oRefreshDataResponse.LmRequest(j).ReqID)

                            sQryLim = "UPDATE LimitRequestPaymentDetails SET ReqAmt=@p0, ClientBankAccNo=@p1, Client_Bank_Name=@p2, ChqRefNo=@p3, MicrNo=@p4, Comp_Bank_AcNo=@p5, Comp_Bank_Name=@p6, Remarks=@p7  WHERE ReqId = @p8"
                            RunSql(sQryLim, oRefreshDataResponse.LmRequest(j).ReqAmt, oRefreshDataResponse.LmRequest(j).BankAccNo.Trim, _
                                        oRefreshDataResponse.LmRequest(j).BankName.Trim, oRefreshDataResponse.LmRequest(j).ChqRefNo.Trim, _
                                        oRefreshDataResponse.LmRequest(j).MicrNo.Trim, oRefreshDataResponse.LmRequest(j).CompanyBankAccNo.Trim, _
                                        oRefreshDataResponse.LmRequest(j).CompanyBankName.Trim, oRefreshDataResponse.LmRequest(j).Remark.Trim, _
                                        oRefreshDataResponse.LmRequest(j).ReqID)

                            sQryPayMode = "INSERT INTO LimitRequestTransaction VALUES(" & sSrno & ",@p0,9,@p1,@p2,dbo.dton(GetDate()),'X',0)"
                            iResult = RunSql(sQryPayMode, oRefreshDataResponse.LmRequest(j).ReqID, oRefreshDataResponse.LmRequest(j).APPAMT, oRefreshDataResponse.APPCODE.Trim)

                        ElseIf oRefreshDataResponse.LmRequest(j).bVerified = True And oRefreshDataResponse.LmRequest(j).Status.Trim = "IN PROCESS" Then
                            'BLOCK FOR INPROCESS CHEQUES WHICH ARE VERIFIED 
                            sQry = "UPDATE LimitRequest SET BranchID=@p0,CustomerID= @p1, ClientName=@p2, Segment=@p3, ProductType=@p4  WHERE ReqId = @p5"
                            RunSql(sQry, oRefreshDataResponse.LmRequest(j).BranchID.Trim, oRefreshDataResponse.LmRequest(j).CustId.Trim, _
                                        oRefreshDataResponse.LmRequest(j).ClientName.Trim, oRefreshDataResponse.LmRequest(j).Segment.Trim, _
                                        oRefreshDataResponse.LmRequest(j).ProdType.Trim, oRefreshDataResponse.LmRequest(j).ReqID)

                            ' This branch is reached only for verified rows whose Status is "IN
                            ' PROCESS"; it writes no status transaction beyond the 17 added above.
                            sQryLim = "UPDATE LimitRequestPaymentDetails SET ReqAmt=@p0, ClientBankAccNo=@p1, Client_Bank_Name=@p2, ChqRefNo=@p3, MicrNo=@p4, Comp_Bank_AcNo=@p5, Comp_Bank_Name=@p6, Remarks=@p7  WHERE ReqId = @p8"


                            ' Here iResult comes from the payment details update.
                            iResult = RunSql(sQryLim, oRefreshDataResponse.LmRequest(j).ReqAmt, oRefreshDataResponse.LmRequest(j).BankAccNo.Trim, _
                                        oRefreshDataResponse.LmRequest(j).BankName.Trim, oRefreshDataResponse.LmRequest(j).ChqRefNo.Trim, _
                                        oRefreshDataResponse.LmRequest(j).MicrNo.Trim, oRefreshDataResponse.LmRequest(j).CompanyBankAccNo.Trim, _
                                        oRefreshDataResponse.LmRequest(j).CompanyBankName.Trim, oRefreshDataResponse.LmRequest(j).Remark.Trim, _
                                        oRefreshDataResponse.LmRequest(j).ReqID)

                        Else
                            'UPDATE DETAILS FOR ALL OTHER CHEQUES
                            sQry = "UPDATE LimitRequest SET BranchID=@p0,CustomerID= @p1, ClientName=@p2, Segment=@p3, ProductType=@p4  WHERE ReqId = @p5"
                            RunSql(sQry, oRefreshDataResponse.LmRequest(j).BranchID.Trim, oRefreshDataResponse.LmRequest(j).CustId.Trim, _
                                        oRefreshDataResponse.LmRequest(j).ClientName.Trim, oRefreshDataResponse.LmRequest(j).Segment.Trim, _
                                        oRefreshDataResponse.LmRequest(j).ProdType.Trim, oRefreshDataResponse.LmRequest(j).ReqID)

                            sQryLim = "UPDATE LimitRequestPaymentDetails SET ReqAmt=@p0, ClientBankAccNo=@p1, Client_Bank_Name=@p2, ChqRefNo=@p3, MicrNo=@p4, Comp_Bank_AcNo=@p5, Comp_Bank_Name=@p6, Remarks=@p7  WHERE ReqId = @p8"

                            ' Unverified "IN PROCESS" rows and rows with any other Status land
                            ' here and get their details updated without a status transaction.
                            iResult = RunSql(sQryLim, oRefreshDataResponse.LmRequest(j).ReqAmt, oRefreshDataResponse.LmRequest(j).BankAccNo.Trim, _
                                        oRefreshDataResponse.LmRequest(j).BankName.Trim, oRefreshDataResponse.LmRequest(j).ChqRefNo.Trim, _
                                        oRefreshDataResponse.LmRequest(j).MicrNo.Trim, oRefreshDataResponse.LmRequest(j).CompanyBankAccNo.Trim, _
                                        oRefreshDataResponse.LmRequest(j).CompanyBankName.Trim, oRefreshDataResponse.LmRequest(j).Remark.Trim, _
                                        oRefreshDataResponse.LmRequest(j).ReqID)

                        End If
                    End If
                Next
            Next
            ' The outcome reflects the last processed row only; with no non-zero ReqID rows
            ' iResult stays False and "Failed to update Cheques" is reported.
            If iResult = True Then
                LimitUpdateAcc.bStatus = True
                LimitUpdateAcc.Msg = "Cheques Updated"
            Else
                LimitUpdateAcc.bStatus = False
                LimitUpdateAcc.Msg = "Failed to update Cheques"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            LimitUpdateAcc.bStatus = False
            LimitUpdateAcc.Msg = "Error updating cheques"
        End Try
    End Function
    ''' <summary>
    ''' Reads the stored cheque image bytes for one request and returns them in oRetObject; a
    ''' missing row or a NULL image gives bStatus False with no message.
    ''' </summary>
    Public Function GetChequeImage(ByVal iReqID As Integer) As FuncResponse
        Dim ChequeImage As Byte()
        GetChequeImage = New FuncResponse
        Try
            Dim cn As New SqlConnection(Me.ConnectionString)
            ' iReqID is an Integer, so the ReqID value in the text is always digits.
            Dim command As New SqlCommand("SELECT ChqImg FROM ChequeImageDetails WITH(NOLOCK) WHERE ReqID = " & iReqID, cn)
            cn.Open()
            ' CloseConnection makes closing the reader also close cn, so the explicit cn.Close
            ' below is a second close on the same connection.
            Dim reader As SqlDataReader = command.ExecuteReader(CommandBehavior.CloseConnection)
            If reader.HasRows Then
                ' Only the first matching row is read; more rows for the same ReqID would be
                ' ignored.
                reader.Read()
                If IsDBNull(reader("ChqImg")) Then
                    ChequeImage = Nothing
                Else
                    ChequeImage = reader("ChqImg")
                End If
            Else
                ChequeImage = Nothing
            End If
            reader.Close()
            cn.Close()
            ' An empty but non-NULL image still counts as found, since only Nothing is tested.
            If Not ChequeImage Is Nothing Then
                GetChequeImage.bStatus = True
                GetChequeImage.oRetObject = ChequeImage
            Else
                GetChequeImage.bStatus = False
            End If
        Catch ex As Exception
            ErrorLog(ex)
            GetChequeImage.bStatus = False
            GetChequeImage.Msg = "Error in getting Cheque Image"
        End Try
    End Function

    ''' <summary>
    ''' Writes the supplied status id, approver and reason onto each request with a non-zero ReqID;
    ''' bStatus reflects only the last update.
    ''' </summary>
    Public Function LimitRejection(ByVal stLimitApproval As clsLimit.LimitApproval) As FuncResponse
        LimitRejection = New FuncResponse
        Try
            LimitRejection.bStatus = False
            Dim iResult As Boolean
            Dim oADO As New clsADO
            Dim i As Integer
            Dim sQry As String
            For i = 0 To stLimitApproval.LimitApprovalArray.GetUpperBound(0)
                If stLimitApproval.LimitApprovalArray(i).ReqID <> 0 Then
                    ' Approved receives the trimmed StatusID text, so the caller decides which
                    ' status value a rejection stores.
                    sQry = "UPDATE LimitRequest SET Approved=@p0,ApprovedBy=@p1,Remark=@p2 WHERE ReqId=@p3"
                    iResult = RunSql(sQry, stLimitApproval.LimitApprovalArray(i).StatusID.Trim, stLimitApproval.ApprovedBy.Trim, stLimitApproval.LimitApprovalArray(i).Reason.Trim, stLimitApproval.LimitApprovalArray(i).ReqID)
                End If
            Next
            If iResult = True Then
                LimitRejection.bStatus = True
            End If
        Catch ex As Exception
            ErrorLog(ex)
            LimitRejection.bStatus = False
            LimitRejection.Msg = "Error rejecting request"
        End Try
    End Function
    ''' <summary>
    ''' Appends a status 6 transaction row for each request with a non-zero ReqID, recording the
    ''' modified amount AmtMod and the approver.
    ''' </summary>
    Public Function RMSUnCheck(ByVal stLimitApproval As clsLimit.LimitApproval) As FuncResponse
        RMSUnCheck = New FuncResponse
        Try
            RMSUnCheck.bStatus = False

            Dim iResult As Boolean
            Dim iSrno As Integer
            Dim oADO As New clsADO
            Dim sQry As String = ""
            Dim i As Integer


            iSrno = 0
            For i = 0 To stLimitApproval.LimitApprovalArray.GetUpperBound(0)
                If stLimitApproval.LimitApprovalArray(i).ReqID <> 0 Then
                    Dim sSrno As Integer
                    Dim str4Srno As String = "SELECT MAX(Srno) FROM LimitRequest WHERE ReqId=@p0"
                    sSrno = CType(ScalarSql(str4Srno, stLimitApproval.LimitApprovalArray(i).ReqID), Integer)
                    ' The row is stamped with the request's highest Srno and the SecondsFrom1980
                    ' value for the current time.
                    sQry = "INSERT INTO LimitRequestTransaction  (SrNo,ReqId,Status,Amt,UpdatedBy,UpdatedOn) " & "VALUES(" & sSrno & ",@p0,6,@p1,@p2," & SecondsFrom1980(Date.Now) & ")"
                    iResult = RunSql(sQry, stLimitApproval.LimitApprovalArray(i).ReqID, stLimitApproval.LimitApprovalArray(i).AmtMod, stLimitApproval.ApprovedBy.Trim)
                End If
            Next
            If iResult = True Then
                RMSUnCheck.bStatus = True
            End If
        Catch ex As Exception
            ErrorLog(ex)
            RMSUnCheck.bStatus = False
            RMSUnCheck.Msg = "Error updating request"
        End Try
    End Function


    Public Function ACCReject(ByVal stLimitApproval As clsLimit.LimitApproval) As FuncResponse
        ACCReject = New FuncResponse
        Try
            ACCReject.bStatus = False
            Dim iResult As Boolean
            Dim oADO As New clsADO
            Dim i As Integer
            Dim sQry As String
            For i = 0 To stLimitApproval.LimitApprovalArray.GetUpperBound(0)
                If stLimitApproval.LimitApprovalArray(i).ReqID <> 0 Then
                    sQry = "UPDATE LimitRequest SET Approved=@p0,ApprovedBy=@p1,Remark=@p2,HORemark=@p3 WHERE ReqId=@p4"
                    iResult = RunSql(sQry, stLimitApproval.LimitApprovalArray(i).StatusID.Trim, stLimitApproval.ApprovedBy.Trim, stLimitApproval.LimitApprovalArray(i).Reason.Trim, stLimitApproval.LimitApprovalArray(i).HORemark.Trim, stLimitApproval.LimitApprovalArray(i).ReqID)

                End If
            Next
            If iResult = True Then
                ACCReject.bStatus = True
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ACCReject.bStatus = False
            ACCReject.Msg = "Error rejecting request"
        End Try
    End Function

    Public Function ViewLimitRequest(ByVal stViewLimitRequest As clsLimit.SearchLimitRequest) As FuncResponse

        ViewLimitRequest = New FuncResponse
        Try
            ViewLimitRequest.bStatus = False
            Dim oADO As New clsADO
            Dim dtLimit4App As New DataTable
            With oADO
                .BuildNewSQLCommand("Proc_GetLimits4Approval")
                .AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stViewLimitRequest.LoginID.Trim, ParameterDirection.Input)
                dtLimit4App = .GetDataTableFromSP(Me.ConnectionString)
            End With
            ' A zero-row table is reported as "No Records to display" with bStatus False.
            If dtLimit4App.Rows.Count > 0 Then
                ViewLimitRequest.bStatus = True
                ViewLimitRequest.oRetObject = dtLimit4App
            Else
                ViewLimitRequest.bStatus = False
                ViewLimitRequest.Msg = "No Records to display"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ViewLimitRequest.bStatus = False
            ViewLimitRequest.Msg = "Error fetching limit requests from database"
        End Try
    End Function

    ''' <summary>
    ''' Returns the distinct bank names from CompanyBankMaster, aliased to the column BankName for
    ''' the caller.
    ''' </summary>
    Public Function FetchCmpBankNames() As FuncResponse

        FetchCmpBankNames = New FuncResponse
        Try
            FetchCmpBankNames.bStatus = False
            Dim oADO As New clsADO
            Dim dtBankName As New DataTable
            Dim sQry As String
            sQry = "SELECT DISTINCT ([Bank Name]) BankName FROM CompanyBankMaster WITH(NOLOCK) "
            dtBankName = oADO.GetDataTable(sQry, Me.ConnectionString)
            If dtBankName.Rows.Count > 0 Then
                FetchCmpBankNames.bStatus = True
                FetchCmpBankNames.oRetObject = dtBankName
            Else
                FetchCmpBankNames.bStatus = False
                FetchCmpBankNames.Msg = "No details for bank names"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            FetchCmpBankNames.bStatus = False
            FetchCmpBankNames.Msg = "Error retreiving company bank names"
        End Try

    End Function

    ''' <summary>
    ''' Lists requests with their cheque images for customers under the login's entity, limited to
    ''' requests that LimitRequestList shows with Status 1.
    ''' </summary>
    Public Function GetCheques4Update(ByVal stGetCheques As clsLimit.SearchLimitRequest) As FuncResponse
        GetCheques4Update = New FuncResponse
        Try
            GetCheques4Update.bStatus = False
            Dim oADO As New clsADO
            Dim dtCheques As New DataTable
            Dim sQry As String
            ' The entity is found by EntityId or BackOfficeLogin matching the login, and customers
            ' are picked when their Lineage contains that id between backslashes; the inner
            ' subquery must yield one value for the LIKE pattern to be built.
            sQry = "SELECT * FROM LimitRequest WITH(NOLOCK) INNER JOIN ChequeImageDetails WITH(NOLOCK) ON LimitRequest.ReqId=ChequeImageDetails.ReqId  WHERE LimitRequest.CustomerId IN (SELECT EntityId FROM EntityMaster WHERE Lineage Like '%\' + (SELECT Distinct(EntityId) FROM EntityMaster WHERE BackOfficeLogin='%\' + @p0 + '\%' OR EntityId=@p0) + '\%') AND LimitRequest.ReqId IN (SELECT ReqId FROM LimitRequestList WHERE Status=1)"
            dtCheques = QuerySql(sQry, stGetCheques.LoginID.Trim)
            ' A Nothing result from QuerySql after a logged error is reported the same way as an
            ' empty table.
            If Not IsNothing(dtCheques) AndAlso dtCheques.Rows.Count > 0 Then
                GetCheques4Update.bStatus = True
                GetCheques4Update.oRetObject = dtCheques
            Else
                GetCheques4Update.bStatus = False
                GetCheques4Update.Msg = "No records to display"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            GetCheques4Update.bStatus = False
            GetCheques4Update.Msg = "Error retreiving cheques for update"
        End Try
    End Function


    ''' <summary>
    ''' Registers a new limit request: it rejects a cheque, net transfer or DD number already in
    ''' use, then inserts the request, its payment details and an opening status 1 transaction, and
    ''' finally stores the cheque image if one was supplied.
    ''' </summary>
    Public Function SaveLimitRequest(ByVal stLimitRequest As clsLimit.LimitRequest, ByVal ChequeImageData As ArrayList) As FuncResponse
        SaveLimitRequest = New FuncResponse
        Dim sQry As String = ""
        Dim sQry0 As String = ""
        Try

            Dim dtDuplicateCheq As DataTable
            Dim oADO As clsADO
            Dim sDupChqQry As String
            Dim output As FuncResponse

            SaveLimitRequest.bStatus = False

            oADO = New clsADO
            sDupChqQry = ""
            Dim oDupParams As Object() = New Object() {}

            ' Cheque and net transfer share one duplicate rule keyed on client bank account and
            ' reference number; DD uses bank name, customer and DD number.
            If stLimitRequest.PaymentOption.Trim.ToUpper = "CHEQUE" Or stLimitRequest.PaymentOption.Trim.ToUpper = "NET TRANSFER" Then
                oDupParams = New Object() {stLimitRequest.BankAccNo.Trim, stLimitRequest.ChqRefNo.Trim}
                ' A prior request counts as a duplicate when its latest transaction, ignoring
                ' status 17 rows, is not status 11, 9 or 17; reference number "0" is excluded from
                ' the check.
                sDupChqQry = "SELECT ChqRefNo,MicrNo FROM LimitRequest LR INNER JOIN  LimitRequestPaymentDetails LP " & vbCrLf & _
                        " ON LR.ReqID = LP.ReqID  INNER JOIN LimitRequestTransaction LRTOUT ON LRTOUT.REQID=LR.REQID " & vbCrLf & _
                        " WHERE ClientBankAccNo=@p0 " & vbCrLf & _
                        " AND  ChqRefNo=@p1 AND ChqRefNo<>'0'" & vbCrLf & _
                        " AND UPDATEDON = ( " & vbCrLf & _
                        " SELECT MAX(UPDATEDON) FROM LimitRequestTransaction LRTIN WITH(NOLOCK) " & vbCrLf & _
                        " WHERE LRTIN.REQID = LRTOUT.REQID AND STATUS NOT IN(17) )" & vbCrLf & _
                        " AND STATUS NOT IN (11,9,17) " & vbCrLf
            ElseIf stLimitRequest.PaymentOption.Trim.ToUpper = "DD" Then
                oDupParams = New Object() {stLimitRequest.BankName.Trim, stLimitRequest.CustId.Trim, stLimitRequest.ChqRefNo.Trim}
                sDupChqQry = "SELECT ChqRefNo FROM LimitRequest LR INNER JOIN LimitRequestPaymentDetails LP ON LR.reqId=LP.reqId " & vbCrLf & _
                        " INNER JOIN LimitRequestTransaction LRTOUT ON LRTOUT.REQID=LR.REQID " & vbCrLf & _
                        " WHERE Client_Bank_Name=@p0 " & vbCrLf & _
                        " AND CustomerID=@p1 AND  " & vbCrLf & _
                        " ChqRefNo=@p2 AND ChqRefNo<>'0' AND paymentmode='DD'" & vbCrLf & _
                        " AND UPDATEDON = ( " & vbCrLf & _
                        " SELECT MAX(UPDATEDON) FROM LimitRequestTransaction LRTIN WITH(NOLOCK) " & vbCrLf & _
                        " WHERE LRTIN.REQID = LRTOUT.REQID AND STATUS NOT IN(17)) " & vbCrLf & _
                        " AND STATUS NOT IN (11,9,17) " & vbCrLf
            End If

            dtDuplicateCheq = New DataTable
            dtDuplicateCheq = QuerySql(sDupChqQry, oDupParams)

            ' A duplicate stops the save before anything is written.
            If dtDuplicateCheq.Rows.Count > 0 Then
                SaveLimitRequest.bStatus = False
                SaveLimitRequest.Msg = "ChqNo/RefNo/DDNo invalid"
            Else
                ' The new ReqId is the current maximum plus one, starting at 1 on an empty table;
                ' for example a maximum of 120 gives 121.
                Dim iReqId As Integer = CType(oADO.ExecuteScalarQuery("SELECT ISNULL(MAX(ReqId),0)+1 FROM LimitRequest WITH(nolock)", Me.ConnectionString), Integer)
                sQry = "INSERT INTO LIMITREQUEST  (REqId,segment,ProductType,BranchId,CustomerId,ReqDateTime ,ClientName,RequestedBy,isDeleted)  VALUES(" & iReqId & ",@p0,@p1,@p2,@p3," & SecondsFrom1980(Date.Now) & ",@p4,@p5,'false')"
                SaveLimitRequest.bStatus = RunSql(sQry, stLimitRequest.Segment.Trim, stLimitRequest.ProdType.Trim, stLimitRequest.BranchID.Trim, stLimitRequest.CustId.Trim, stLimitRequest.ClientName.Trim, stLimitRequest.RequestedBy.Trim)

                ' Srno is the highest Srno in the whole LimitRequest table after the insert, and
                ' it is reused for the payment details and transaction rows.
                Dim iSrno As Integer = CType(oADO.ExecuteScalarQuery("SELECT MAX(Srno) FROM LimitRequest WITH(nolock)", Me.ConnectionString), Integer)
                ' The deposit date and cheque date go through SecondsFrom1980 and are inlined,
                ' while the other values bind to @p0 through @p10 in order.
                sQry = "INSERT INTO LimitRequestPaymentDetails  (SrNo,REqId,Comp_Bank_Name,Comp_Bank_ACNo,PaymentMode,IsNewAc, Client_Bank_Name,ClientBankAccNo,DepositDate,MICRNO,ChqRefNo,Remarks,Chq_Date,ReqAmt,DepositMode)  VALUES(" & iSrno & "," & iReqId & ",@p0,@p1,@p2,@p3,@p4,@p5," & SecondsFrom1980(stLimitRequest.ReqDate) & ", @p6,@p7,@p8," & SecondsFrom1980(stLimitRequest.ChqDate) & ",@p9,@p10)"
                ' The MICR number is stored with a leading space. Each insert's result is combined
                ' with And, so one failed insert leaves bStatus False while the later inserts
                ' still run.
                SaveLimitRequest.bStatus = RunSql(sQry, stLimitRequest.CompanyBankName.Trim, stLimitRequest.CompanyBankAccNo.Trim, stLimitRequest.PaymentOption.Trim, CStr(stLimitRequest.bIsNew), stLimitRequest.BankName.Trim, stLimitRequest.BankAccNo.Trim, " " & stLimitRequest.MicrNo.Trim, stLimitRequest.ChqRefNo.Trim, stLimitRequest.Remark.Trim, stLimitRequest.ReqAmt, stLimitRequest.Mode.Trim) And SaveLimitRequest.bStatus

                ' The opening transaction row uses status 1 with the requested amount and
                ' requester.
                sQry0 = "INSERT INTO LimitRequestTransaction  (SrNo,ReqId,Status,Amt,UpdatedBy,UpdatedOn) " & "VALUES(" & iSrno & "," & iReqId & ",1,@p0,@p1," & SecondsFrom1980(Date.Now) & ")"
                SaveLimitRequest.bStatus = RunSql(sQry0, stLimitRequest.ReqAmt, stLimitRequest.RequestedBy.Trim) And SaveLimitRequest.bStatus

                ' The image is saved only when every earlier insert succeeded, and its result
                ' replaces bStatus.
                If SaveLimitRequest.bStatus And Not IsNothing(ChequeImageData) Then
                    output = AddChequeImage(ChequeImageData, iReqId)
                    SaveLimitRequest.bStatus = output.bStatus
                End If
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SaveLimitRequest.bStatus = False
            SaveLimitRequest.Msg = "Failed to Register Request"
        End Try
    End Function

    ''' <summary>
    ''' Wraps SaveImage2DB in a FuncResponse; a False result carries no message, and only an
    ''' exception sets Msg.
    ''' </summary>
    Public Function AddChequeImage(ByVal ChequeImage As ArrayList, ByVal lReqID As Long) As FuncResponse
        AddChequeImage = New FuncResponse
        Try
            AddChequeImage.bStatus = False
            If SaveImage2DB(ChequeImage, lReqID) Then
                AddChequeImage.bStatus = True
            Else
                AddChequeImage.bStatus = False
            End If
        Catch ex As Exception
            ErrorLog(ex)
            AddChequeImage.bStatus = False
            AddChequeImage.Msg = "Error saving cheque image"
        End Try
    End Function

    ''' <summary>
    ''' Joins the ordered ChequeImage chunks into one byte array and passes it to Proc_ChqImage for
    ''' the request; returns the procedure's success flag or False on error.
    ''' </summary>
    Private Function SaveImage2DB(ByVal ChequeImage As ArrayList, ByVal lReqID As Long) As Boolean
        Try
            Dim iTotalLength As Integer
            Dim iStatus As Boolean
            Dim bytImageData() As Byte = Nothing
            Dim i, iImgContentLen As Integer
            Dim oChequeImage As clsLimit.ChequeImage

            For i = 0 To (ChequeImage.Count - 1)

                oChequeImage = CType(ChequeImage(i), clsLimit.ChequeImage)
                iImgContentLen = oChequeImage.DataRange

                ' Chunks with DataRange 0 are skipped. For example sizes 4000 and 1500 grow the
                ' array to 4000 and then 5500, and the second chunk is copied at offset 4000.
                If iImgContentLen > 0 Then
                    iTotalLength += iImgContentLen
                    ReDim Preserve bytImageData(iTotalLength - 1)
                    ' Only the first DataRange bytes of ImageData are copied, so a chunk buffer
                    ' may be larger than its content.
                    Array.Copy(oChequeImage.ImageData, 0, bytImageData, (iTotalLength - iImgContentLen), oChequeImage.DataRange)
                End If
            Next
            If Not IsNothing(ChequeImage) Then
                Dim oADO As New clsADO
                oADO.BuildNewSQLCommand("Proc_ChqImage")
                oADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@ReqId", lReqID, ParameterDirection.Input)
                ' The joined bytes are sent as an Image parameter together with the request id as
                ' a BigInt.
                oADO.AddParameterToSQLCommand(SqlDbType.Image, "@Image", bytImageData, ParameterDirection.Input)
                iStatus = oADO.ExecuteStoredProcedure(Me.ConnectionString, Nothing)
            Else
                iStatus = True
            End If
            SaveImage2DB = iStatus
        Catch ex As Exception
            ErrorLog(ex)
            SaveImage2DB = False
        End Try
    End Function

    ''' <summary>
    ''' Returns the procedure's customer bank table for a client code and BSTYPE; bStatus is True
    ''' whenever the call does not throw, even if no rows come back.
    ''' </summary>
    Public Function getClientBankDetails(ByVal oReqforClientBankDetails As clsLimit.ReqforClientBankDetails) As FuncResponse
        getClientBankDetails = New FuncResponse
        Try
            getClientBankDetails.bStatus = False
            Dim oADO As New clsADO

            With oADO
                .BuildNewSQLCommand("Proc_GetCustomerBanks")
                .AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", oReqforClientBankDetails.ClientCode, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "@BSTYPE", oReqforClientBankDetails.BSType, ParameterDirection.Input)
            End With
            Dim dtCliBnkDl As DataTable = oADO.GetDataTableFromSP(Me.ConnectionString)
            getClientBankDetails.bStatus = True
            getClientBankDetails.oRetObject = dtCliBnkDl
        Catch ex As Exception
            ErrorLog(ex)
            getClientBankDetails.bStatus = False
            getClientBankDetails.Msg = "Failed to Customer Bank"
        End Try
    End Function

    ''' <summary>
    ''' Fetches limit rows for a login and branch through Proc_GetLimits4Approval; an empty table
    ''' gives "No records to display".
    ''' </summary>
    Public Function GetLimitData(ByVal stGetData As clsLimit.Req_LimitReqPreFillData) As FuncResponse
        GetLimitData = New FuncResponse
        Try
            GetLimitData.bStatus = False
            Dim dtLimit2BUpdated As New DataTable
            Dim oADO As New clsADO
            With oADO
                .BuildNewSQLCommand("Proc_GetLimits4Approval")
                .AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stGetData.LoginID.Trim, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchId", stGetData.BranchID.Trim, ParameterDirection.Input)
                dtLimit2BUpdated = .GetDataTableFromSP(Me.ConnectionString)
            End With
            If dtLimit2BUpdated.Rows.Count > 0 Then
                GetLimitData.bStatus = True
                GetLimitData.oRetObject = dtLimit2BUpdated
            Else
                GetLimitData.bStatus = False
                GetLimitData.Msg = "No records to display"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            GetLimitData.bStatus = False
            GetLimitData.Msg = "Error retrieveing limit data"
        End Try
    End Function


    ''' <summary>
    ''' Fetches requests from Proc_GETREJBOUNREQ for a login and branch, following the same empty
    ''' and error handling as GetLimitData.
    ''' </summary>
    Public Function GETREJBOUNREQ(ByVal stGetData As clsLimit.Req_LimitReqPreFillData) As FuncResponse
        GETREJBOUNREQ = New FuncResponse
        Try
            GETREJBOUNREQ.bStatus = False
            Dim dtLimit2BUpdated As New DataTable
            Dim oADO As New clsADO
            With oADO
                .BuildNewSQLCommand("Proc_GETREJBOUNREQ")
                .AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stGetData.LoginID.Trim, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchId", stGetData.BranchID.Trim, ParameterDirection.Input)
                dtLimit2BUpdated = .GetDataTableFromSP(Me.ConnectionString)
            End With
            If dtLimit2BUpdated.Rows.Count > 0 Then
                GETREJBOUNREQ.bStatus = True
                GETREJBOUNREQ.oRetObject = dtLimit2BUpdated
            Else
                GETREJBOUNREQ.bStatus = False
                GETREJBOUNREQ.Msg = "No records to display"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            GETREJBOUNREQ.bStatus = False
            GETREJBOUNREQ.Msg = "Error retrieveing limit data"
        End Try
    End Function
    ''' <summary>
    ''' Returns every BankName from BankMaster; on error Msg carries the full exception text rather
    ''' than a fixed message.
    ''' </summary>
    Public Function FetchBankNames4rmMaster() As FuncResponse

        FetchBankNames4rmMaster = New FuncResponse
        Try
            FetchBankNames4rmMaster.bStatus = False
            Dim oADO As New clsADO
            Dim dtBankName As New DataTable
            Dim sQry As String
            sQry = "SELECT BankName FROM BankMaster WITH(NOLOCK)"
            dtBankName = oADO.GetDataTable(sQry, Me.ConnectionString)
            If dtBankName.Rows.Count > 0 Then
                FetchBankNames4rmMaster.bStatus = True
                FetchBankNames4rmMaster.oRetObject = dtBankName
            Else
                FetchBankNames4rmMaster.bStatus = False
                FetchBankNames4rmMaster.Msg = "No details available in BankMaster"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            FetchBankNames4rmMaster.bStatus = False
            FetchBankNames4rmMaster.Msg = ex.ToString.Trim
        End Try

    End Function

    ''' <summary>
    ''' Returns the whole BrokerBankDetails table; like FetchBankNames4rmMaster it puts the
    ''' exception text in Msg on error.
    ''' </summary>
    Public Function GetBrokerBankAccDetails() As FuncResponse
        GetBrokerBankAccDetails = New FuncResponse

        Try
            GetBrokerBankAccDetails.bStatus = False
            Dim oADO As New clsADO
            Dim dtBankAcc As New DataTable
            Dim sQry As String
            sQry = "SELECT * FROM BrokerBankDetails WITH(NOLOCK)"
            dtBankAcc = oADO.GetDataTable(sQry, Me.ConnectionString)
            If dtBankAcc.Rows.Count > 0 Then
                GetBrokerBankAccDetails.bStatus = True
                GetBrokerBankAccDetails.oRetObject = dtBankAcc
            Else
                GetBrokerBankAccDetails.bStatus = False
                GetBrokerBankAccDetails.Msg = "No details available in Broker BankMaster "
            End If
        Catch ex As Exception
            ErrorLog(ex)
            GetBrokerBankAccDetails.bStatus = False
            GetBrokerBankAccDetails.Msg = ex.ToString.Trim
        End Try
    End Function

    ''' <summary>
    ''' Fetches payout records for a login; when the procedure yields no table, bStatus stays False
    ''' and Msg is left unset.
    ''' </summary>
    Public Function GetWithDrawalRecords(ByVal stBranchID As clsLimit.BranchIDRequest) As FuncResponse
        GetWithDrawalRecords = New FuncResponse
        Try
            GetWithDrawalRecords.bStatus = False
            Dim dtWithDrawalRecords As New DataTable
            Dim oADO As New clsADO
            Dim sQry As String = ""
            With oADO
                .BuildNewSQLCommand("Proc_GetWithDrawalRecords")
                .AddParameterToSQLCommand(SqlDbType.VarChar, "@LOGINID", stBranchID.LoginID.Trim, ParameterDirection.Input)
                dtWithDrawalRecords = .GetDataTableFromSP(Me.ConnectionString)
            End With
            If Not IsNothing(dtWithDrawalRecords) Then
                If dtWithDrawalRecords.Rows.Count > 0 Then
                    GetWithDrawalRecords.bStatus = True
                    GetWithDrawalRecords.oRetObject = dtWithDrawalRecords
                Else
                    GetWithDrawalRecords.bStatus = False
                    GetWithDrawalRecords.Msg = "No Records to display"
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
            GetWithDrawalRecords.bStatus = False
            GetWithDrawalRecords.Msg = "Error retrieving data for Payout"
        End Try
    End Function

    ''' <summary>
    ''' Registers a payout request: it enforces one unprocessed request per client and segment per
    ''' 13:00-to-13:00 window, picks a process date, asks Proc_chkUniqueReq to validate, and inserts
    ''' the request with status "IN PROCESS".
    ''' </summary>
    Public Function SaveWithDrawal(ByVal stSaveWithDrawal As clsLimit.SaveWithDrawal) As FuncResponse
        SaveWithDrawal = New FuncResponse
        Try
            SaveWithDrawal.bStatus = False
            Dim oADO As New clsADO
            Dim iSrno As Integer = 1
            Dim sCurTime As Date = Date.Now.ToString("dd-MMM-yyyy hh:mm:ss tt")
            Dim sCurrTime As Date = sCurTime.TimeOfDay.ToString

            Dim dMinYest, dActProcDate, dMax, dMin As Date
            Dim sCountQry As String = ""
            Dim dtResult As New DataTable


            ' The window runs from 13:00 yesterday (dMinYest) to 13:00 today (dMax); dActProcDate
            ' is today's 13:00 cut-off.
            dMin = Date.Now
            dMinYest = New Date(dMin.Year, dMin.Month, dMin.Day, 13, 0, 0).AddDays(-1)
            dMax = New Date(dMin.Year, dMin.Month, dMin.Day, 13, 0, 0)
            dActProcDate = New Date(Date.Now.Year, Date.Now.Month, Date.Now.Day, 13, 0, 0)


            ' Before 13:00 it counts unprocessed requests whose request and process dates both
            ' fall in the window; after 13:00 it counts those in the window whose process date is
            ' later than today's 13:00.
            If Date.Now < dActProcDate Then
                'Query for same day count 
                sCountQry = "SELECT * FROM WithDrawalRequest WHERE CustomerID=@p0 AND Segment=@p1 AND ReqDate BETWEEN " & SecondsFrom1980(dMinYest) & " AND " & SecondsFrom1980(dMax) & " AND isProcessed='False' AND ProcessDate BETWEEN " & SecondsFrom1980(dMinYest) & " AND " & SecondsFrom1980(dMax) & " "

            ElseIf Date.Now > dActProcDate Then
                'Query for Next day count
                sCountQry = "SELECT * FROM WithDrawalRequest WHERE CustomerID=@p0 AND Segment=@p1 AND ReqDate BETWEEN " & SecondsFrom1980(dMinYest) & " AND " & SecondsFrom1980(dMax) & " AND isProcessed='False' AND ProcessDate > " & SecondsFrom1980(dMax) & " "

            End If

            ' Any matching row means a pending request already exists for this client and segment,
            ' so the new one is refused.
            dtResult = QuerySql(sCountQry, stSaveWithDrawal.CustId.Trim, stSaveWithDrawal.Segment.Trim)
            If dtResult.Rows.Count > 0 Then
                SaveWithDrawal.bStatus = False
                SaveWithDrawal.Msg = "Payout can be requested only once in a day for the same Client and same Segment"
                Exit Function
            End If

            Dim dProcessDate As Date
            ' Before the cut-off the caller's ReqDate becomes the process date; after it the next
            ' working day comes from GetProcessDate.
            If sCurrTime < CType("13:00:00 PM", Date) Then
                dProcessDate = stSaveWithDrawal.ReqDate
            ElseIf sCurrTime > CType("13:00:00 PM", Date) Then
                dProcessDate = GetProcessDate()
                ' Compares with the string form of an unset Date, which GetProcessDate returns
                ' when the procedure reports no working day or fails.
                If dProcessDate.ToString = "01/01/0001 12:00:00 AM" Then
                    SaveWithDrawal.bStatus = False
                    SaveWithDrawal.Msg = "List of holidays missing. Request rejected."
                    Exit Function
                End If
            End If

            ' Proc_chkUniqueReq gets the untrimmed client code and segment with the process date
            ' in SecondsFrom1980 form.
            oADO.BuildNewSQLCommand("Proc_chkUniqueReq")
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stSaveWithDrawal.CustId, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@segment", stSaveWithDrawal.Segment, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@ProcessDate", SecondsFrom1980(dProcessDate), ParameterDirection.Input)


            Dim dtChk As DataTable = oADO.GetDataTableFromSP(Me.ConnectionString)

            ' The procedure's first row supplies both Status and Msg; a False status ends the
            ' method with the procedure's message, and no row at all is reported as a validation
            ' error.
            If Not IsNothing(dtChk) AndAlso dtChk.Rows.Count >= 1 Then
                SaveWithDrawal.bStatus = CType(dtChk.Rows(0)("Status"), Boolean)
                SaveWithDrawal.Msg = dtChk.Rows(0)("Msg")
                If SaveWithDrawal.bStatus = False Then
                    Exit Function
                End If
            Else
                SaveWithDrawal.bStatus = False
                SaveWithDrawal.Msg = " Error in validating payout request"
                Exit Function
            End If


            ' The request time and process date are inlined, and the twelve other values bind to
            ' @p0 through @p11 in the order of the column list.
            Dim sSql As String = "INSERT INTO WithDrawalRequest (LedBal,WithDrawalAmount,BranchId,CustomerId,PaymentOption,BankName,BankAccNo,ReqDate,Remark,Status,ClientName,RequestedBy,ProcessDate,Segment,NetMargin) " & _
                                 "Values(@p0,@p1,@p2," & _
                                 "@p3,@p4," & _
                                 "@p5,@p6," & _
                                 SecondsFrom1980(Now) & ",@p7,'IN PROCESS" & "',@p8," & _
                                "@p9," & SecondsFrom1980(dProcessDate) & ",@p10,@p11)"


            SaveWithDrawal.bStatus = RunSql(sSql, stSaveWithDrawal.LedBal, stSaveWithDrawal.WithDrawalAmount, stSaveWithDrawal.BranchID.Trim, _
                                 stSaveWithDrawal.CustId.Trim, stSaveWithDrawal.PaymentOption.Trim, _
                                 stSaveWithDrawal.BankName.Trim, stSaveWithDrawal.BankAccNo.Trim, _
                                 stSaveWithDrawal.Remark.Trim, stSaveWithDrawal.ClientName.Trim, _
                                 stSaveWithDrawal.RequestedBy.Trim, stSaveWithDrawal.Segment.Trim, stSaveWithDrawal.NetMgn)

            ' The reply message depends on the time of day as well: after the cut-off the client
            ' is told the request runs the next working day.
            If SaveWithDrawal.bStatus Then
                If sCurrTime > CType("13:00:00 PM", Date) Then
                    SaveWithDrawal.Msg = "This request will be processed the next working day"
                Else
                    SaveWithDrawal.Msg = "Request for payout registered"
                End If
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SaveWithDrawal.bStatus = False
            SaveWithDrawal.Msg = "Error saving Payout request"
        End Try
    End Function

    ''' <summary>
    ''' Overwrites an existing payout request's details by ReqId and stores the SecondsFrom1980
    ''' value of the last requisition time.
    ''' </summary>
    Public Function UpdateWithDrawal(ByVal stUpdateWithDrawal As clsLimit.SaveWithDrawal) As FuncResponse
        UpdateWithDrawal = New FuncResponse
        Try
            UpdateWithDrawal.bStatus = False
            Dim oADO As New clsADO
            ' TimeofLastRequisition is written as a quoted literal, while the other fields bind as
            ' @p0 to @p10 in SET order with ReqId last.
            Dim sUpdateSql As String = "UPDATE WITHDRAWALREQUEST " & _
                                        "SET Segment=@p0,BranchID=@p1,CustomerId=@p2,Paymentoption=@p3,BankAccNo=@p4,BankName=@p5,Remark=@p6,LedBal=@p7" & _
                                        ",WithDrawalAmount=@p8,ClientName=@p9,TimeofLastRequisition='" & SecondsFrom1980(stUpdateWithDrawal.LasReqTime) & "'" & _
                                        " WHERE ReqId=@p10"
            UpdateWithDrawal.bStatus = RunSql(sUpdateSql, stUpdateWithDrawal.Segment.Trim, stUpdateWithDrawal.BranchID.Trim, stUpdateWithDrawal.CustId.Trim, _
                                        stUpdateWithDrawal.PaymentOption.Trim, stUpdateWithDrawal.BankAccNo.Trim, stUpdateWithDrawal.BankName.Trim, _
                                        stUpdateWithDrawal.Remark.Trim, stUpdateWithDrawal.LedBal, stUpdateWithDrawal.WithDrawalAmount, _
                                        stUpdateWithDrawal.ClientName.Trim, stUpdateWithDrawal.ReqID)
            If UpdateWithDrawal.bStatus Then
                UpdateWithDrawal.Msg = "Payout updated successfully"
            Else
                UpdateWithDrawal.Msg = "failed to update Payout"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            UpdateWithDrawal.bStatus = False
            UpdateWithDrawal.Msg = "Error saving payout request"
        End Try
    End Function

    ''' <summary>
    ''' Asks FindNextWrkingDay for the next working day after today and returns it, or the default
    ''' Date when the procedure reports isDateFound false.
    ''' </summary>
    Public Function GetProcessDate() As Date
        Try
            Dim oADO As clsADO
            oADO = New clsADO
            oADO.BuildNewSQLCommand("FindNextWrkingDay")
            ' The date is sent as "dd-MMM-yyyy" text into a DateTime parameter, so only the day
            ' part reaches the procedure.
            oADO.AddParameterToSQLCommand(SqlDbType.DateTime, "@CurrDate", Date.Now.ToString("dd-MMM-yyyy"), ParameterDirection.Input)
            Dim dt As New DataTable
            dt = oADO.GetDataTableFromSP(Me.ConnectionString)
            Dim oReqDate As Date
            If Not IsNothing(dt) Then

                ' Row 0 must exist; an empty table throws here and is handled by the Catch block.
                If dt.Rows(0)("isDateFound") Then
                    oReqDate = CDate(dt.Rows(0)("Date"))
                Else
                    oReqDate = Nothing
                End If
            End If
            Return oReqDate
        Catch ex As Exception
            ' After a logged exception the function falls through and returns the default Date,
            ' which SaveWithDrawal treats as missing holiday data.
            ErrorLog(ex)
        End Try

    End Function

    Private Function CreateCommand(ByVal sSql As String, ByVal cn As SqlConnection, ByVal oValues() As Object) As SqlCommand
        Dim cmd As New SqlCommand(sSql, cn)
        For k As Integer = 0 To oValues.Length - 1
            ' A Nothing value is bound as DBNull; for example RunSql(q, "A", Nothing) binds @p0 =
            ' "A" and @p1 = NULL.
            cmd.Parameters.AddWithValue("@p" & k, If(oValues(k), DBNull.Value))
        Next
        Return cmd
    End Function

    ''' <summary>
    ''' Runs a statement on its own connection and returns True if it completes or False after
    ''' logging the error; affected-row counts are not checked, so an UPDATE matching nothing still
    ''' returns True.
    ''' </summary>
    Private Function RunSql(ByVal sSql As String, ByVal ParamArray oValues() As Object) As Boolean
        Try
            Using cn As New SqlConnection(Me.ConnectionString)
                Using cmd As SqlCommand = CreateCommand(sSql, cn, oValues)
                    cn.Open()
                    cmd.ExecuteNonQuery()
                End Using
            End Using
            Return True
        Catch ex As Exception
            ErrorLog(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the first column of the first row, or Nothing after logging an error; callers' CType
    ''' turns Nothing into 0 for numeric targets.
    ''' </summary>
    Private Function ScalarSql(ByVal sSql As String, ByVal ParamArray oValues() As Object) As Object
        Try
            Using cn As New SqlConnection(Me.ConnectionString)
                Using cmd As SqlCommand = CreateCommand(sSql, cn, oValues)
                    cn.Open()
                    Return cmd.ExecuteScalar()
                End Using
            End Using
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Fills and returns a DataTable for the query, or Nothing after logging an error; the adapter
    ''' opens and closes the connection itself.
    ''' </summary>
    Private Function QuerySql(ByVal sSql As String, ByVal ParamArray oValues() As Object) As DataTable
        Try
            Using cn As New SqlConnection(Me.ConnectionString)
                Using cmd As SqlCommand = CreateCommand(sSql, cn, oValues)
                    Dim dt As New DataTable
                    Using da As New SqlDataAdapter(cmd)
                        da.Fill(dt)
                    End Using
                    Return dt
                End Using
            End Using
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function

End Class
