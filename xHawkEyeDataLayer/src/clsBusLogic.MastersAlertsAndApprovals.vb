' Wraps a set of SQL Server stored procedures covering holiday and non-stock masters, commodity
' position and margin requests and their approvals, GU trade and RMS actions, alert generation and
' settings, pledge quantities and allocation, and cash M2M and online risk reports. Each method
' creates its own clsADO, builds one procedure command, adds input parameters taken from a request
' structure and runs it against the instance's ConnectionString. The only state the methods share
' is that connection string. Results come back in one of two ways: a FuncResponse carrying
' bStatus, Msg and oRetObject, or a bare DataTable with Nothing on failure. The batch methods
' first bulk copy the caller's rows into a tmp_ table and only then call the procedure, and the GU
' and alert methods first read dbo.fn_SessionID(). Exceptions are passed to ErrorLog and never
' rethrown.
Imports ClassLibrary
Imports System.Data.SqlClient
Imports xHawkEyeStructures


Partial Public Class clsBusLogic
    Inherits clsLimit


    Public Function AMDHolidayMaster(stReq As mdlStructures.ClientMasterRequest) As FuncResponse
        AMDHolidayMaster = New FuncResponse
        Try
            Dim dt As DataTable
            Dim objADO As clsADO
            Dim stUserInfo As mdlStructures.ClientMasterRequest = New mdlStructures.ClientMasterRequest()
            objADO = New clsADO
            objADO.BuildNewSQLCommand("Proc_amdHolidayMaster")

            ' Trim throws if ClientCode or ClientName is Nothing. The exception goes to the Catch
            ' below, so a missing code gives bStatus False and the failure message, and no
            ' database call is made.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ExchCode", stReq.ClientCode.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ExchName", stReq.ClientName.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@seg", stReq.Seg, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@EXchStatus", stReq.Status, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@AmdFlag", stReq.AMDFlag, ParameterDirection.Input)
            dt = objADO.GetDataTableFromSP(Me.ConnectionString)

            ' A Nothing table and an empty table are handled the same way: bStatus is never set
            ' True and Msg reads no data found, so callers cannot tell the two cases apart.
            If Not IsNothing(dt) AndAlso dt.Rows.Count > 0 Then
                AMDHolidayMaster.bStatus = True
                AMDHolidayMaster.oRetObject = dt
            Else
                AMDHolidayMaster.Msg = " No Data found "
            End If
            objADO = Nothing

        Catch ex As Exception
            ' The exception is logged and swallowed. The caller sees only bStatus False and a
            ' fixed message, not the exception text.
            ErrorLog(ex)
            AMDHolidayMaster.bStatus = False
            AMDHolidayMaster.Msg = " Failed to Process Holiday Master Data "
        End Try
    End Function

    ''' <summary>
    ''' Reads the whole non-stock list through a procedure that takes no parameters. Msg tells three
    ''' outcomes apart: rows found (bStatus True, table in oRetObject), an empty table, and no table
    ''' at all.
    ''' </summary>
    Public Function getNonStockData() As FuncResponse
        Dim objADO As clsADO
        getNonStockData = New FuncResponse
        Try
            Dim stDetails As mdlStructures.stClientDetails = New mdlStructures.stClientDetails
            Dim dt As DataTable
            objADO = New clsADO
            objADO.BuildNewSQLCommand("Proc_getNonStockData")
            dt = objADO.GetDataTableFromSP(Me.ConnectionString)
            ' bStatus is set False before the checks, so both non-success branches leave it False
            ' without setting it again.
            getNonStockData.bStatus = False
            If Not IsNothing(dt) Then
                If (dt.Rows.Count >= 1) Then
                    getNonStockData.bStatus = True
                    getNonStockData.Msg = ""
                    getNonStockData.oRetObject = dt
                Else
                    getNonStockData.Msg = " No data found for Non Stock Data "
                End If
            Else
                getNonStockData.Msg = " Unable to get Non Stock Data "
            End If
            objADO = Nothing
            Return getNonStockData
        Catch ex As Exception
            ErrorLog(ex)
            getNonStockData.bStatus = False
            getNonStockData.Msg = " Failed to Process Non Stock Data "
            ' On an exception the function returns Nothing, not the FuncResponse whose fields were
            ' just set. Callers must test the result for Nothing before they read bStatus.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Saves a table of non-stock rows in two steps on one clsADO: a bulk copy into
    ''' tmp_NonStockData, then Proc_amdNonStockData run with no parameters.
    ''' </summary>
    Public Function AMDNonStockUpdation(dt As DataTable, clientCode As String) As FuncResponse
        AMDNonStockUpdation = New FuncResponse
        Try
            Dim objADO As clsADO


            objADO = New clsADO
            ' The bulk copy has to come first. The procedure receives no parameters, so the rows
            ' in dt reach the database only through this staging table.
            objADO.BulkCopy(dt, "tmp_NonStockData", Me.ConnectionString, 300, 500)
            objADO.BuildNewSQLCommand("Proc_amdNonStockData")
            objADO.ExecuteStoredProcedure(ConnectionString, Nothing)
            AMDNonStockUpdation.bStatus = True
            AMDNonStockUpdation.Msg = "Data updated Successfully"

        Catch ex As Exception
            ErrorLog(ex)
            AMDNonStockUpdation.bStatus = False
            ' Msg carries ex.ToString, which includes the exception type and stack trace, rather
            ' than a fixed failure message.
            AMDNonStockUpdation.Msg = ex.ToString
        End Try
    End Function


    ''' <summary>
    ''' Fetches commodity position rows for one client and segment through Proc_DispCommPosn and
    ''' returns the procedure's DataTable as is, which may be empty. ClientCode is sent without
    ''' trimming. The caller gets Nothing only when no table comes back or an exception is caught.
    ''' </summary>
    Public Function GetCommPosnReq(stReq As mdlStructures.ClientDataNEW) As DataTable
        Dim objADO As clsADO
        Dim stResponse As FuncResponse = New FuncResponse
        Try
            Dim stDetails As mdlStructures.stClientDetails = New mdlStructures.stClientDetails
            Dim dt As DataTable
            objADO = New clsADO
            objADO.BuildNewSQLCommand("Proc_DispCommPosn")
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stReq.ClientCode, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@seg", stReq.Segment, ParameterDirection.Input)
            dt = objADO.GetDataTableFromSP(Me.ConnectionString)
            stResponse.bStatus = False
            If Not IsNothing(dt) Then
                If (dt.Rows.Count >= 1) Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = dt
                Else
                    stResponse.Msg = " No data found for Commodity Position "
                End If
            Else
                stResponse.Msg = " Unable to get Commodity Position"
            End If
            objADO = Nothing
            ' The table is returned whatever branch ran above, so an empty table reaches the
            ' caller as an empty table, not as Nothing.
            Return dt
        Catch ex As Exception
            ErrorLog(ex)
            stResponse.bStatus = False
            stResponse.Msg = " Failed to Process Commodity Position"
            Return Nothing
        End Try
    End Function

    Public Function GetCommMarginReq(stReq As mdlStructures.ClientDataNEW) As DataTable
        Dim objADO As clsADO
        Dim stResponse As FuncResponse = New FuncResponse
        Try
            Dim stDetails As mdlStructures.stClientDetails = New mdlStructures.stClientDetails
            Dim dt As DataTable
            objADO = New clsADO
            objADO.BuildNewSQLCommand("Proc_DispCommMargin")
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stReq.ClientCode, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@seg", stReq.Segment, ParameterDirection.Input)
            dt = objADO.GetDataTableFromSP(Me.ConnectionString)
            stResponse.bStatus = False
            If Not IsNothing(dt) Then
                If (dt.Rows.Count >= 1) Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = dt
                Else
                    stResponse.Msg = " No data found for Commodity Margin "
                End If
            Else
                stResponse.Msg = " Unable to get Commodity Margin"
            End If
            objADO = Nothing
            Return dt
        Catch ex As Exception
            ErrorLog(ex)
            stResponse.bStatus = False
            stResponse.Msg = " Failed to Process Commodity Margin"
            Return Nothing
        End Try
    End Function

    Public Function GetCommPosnApprovalReq(stReq As mdlStructures.ClientDataNEW) As DataTable
        Dim objADO As clsADO
        Dim stResponse As FuncResponse = New FuncResponse
        Try
            Dim stDetails As mdlStructures.stClientDetails = New mdlStructures.stClientDetails
            Dim dt As DataTable
            objADO = New clsADO
            objADO.BuildNewSQLCommand("Proc_DispCommPosnApproval")
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stReq.ClientCode, ParameterDirection.Input)
            dt = objADO.GetDataTableFromSP(Me.ConnectionString)
            stResponse.bStatus = False
            If Not IsNothing(dt) Then
                If (dt.Rows.Count >= 1) Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = dt
                Else
                    stResponse.Msg = " No data found for Commodity Position "
                End If
            Else
                stResponse.Msg = " Unable to get Commodity Position"
            End If
            objADO = Nothing
            Return dt
        Catch ex As Exception
            ErrorLog(ex)
            stResponse.bStatus = False
            stResponse.Msg = " Failed to Process Commodity Position"
            Return Nothing
        End Try
    End Function

    Public Function GetCommMarginApprovalReq(stReq As mdlStructures.ClientDataNEW) As DataTable
        Dim objADO As clsADO
        Dim stResponse As FuncResponse = New FuncResponse
        Try
            Dim stDetails As mdlStructures.stClientDetails = New mdlStructures.stClientDetails
            Dim dt As DataTable
            objADO = New clsADO
            objADO.BuildNewSQLCommand("Proc_DispCommMarginApproval")
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stReq.ClientCode, ParameterDirection.Input)
            dt = objADO.GetDataTableFromSP(Me.ConnectionString)
            stResponse.bStatus = False
            If Not IsNothing(dt) Then
                If (dt.Rows.Count >= 1) Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = dt
                Else
                    stResponse.Msg = " No data found for Commodity Margin "
                End If
            Else
                stResponse.Msg = " Unable to get Commodity Margin"
            End If
            objADO = Nothing
            Return dt
        Catch ex As Exception
            ErrorLog(ex)
            stResponse.bStatus = False
            stResponse.Msg = " Failed to Process Commodity Margin"
            Return Nothing
        End Try
    End Function

    Public Function AMDGUTrades(dt As DataTable, ByVal MsgCd As mdlStructures.MessageCodes) As FuncResponse
        AMDGUTrades = New FuncResponse
        Try
            ''get SessionID value
            Dim dtSessionID As DataTable
            Dim objADO As clsADO
            objADO = New clsADO
            ' The scalar function is read as a one-row, one-column table. Its first cell is used
            ' both for the row stamps and for @SessionID.
            dtSessionID = objADO.GetDataTable("Select dbo.fn_SessionID()", Me.ConnectionString)
            ' If the lookup returns no rows, nothing is staged or run. bStatus is never set True
            ' and Msg is never assigned, so the caller gets a response with neither set.
            If Not IsNothing(dtSessionID) AndAlso dtSessionID.Rows.Count > 0 Then

                ''Assign sessionId value to DT
                objADO = New clsADO

                ' IndexOf returns -1 when the column is missing, so the column is added only once.
                ' A SessionID column the caller already supplied is kept, and its values are
                ' overwritten in the loop below.
                If dt.Columns.IndexOf("SessionID") < 0 Then
                    dt.Columns.Add("SessionID", GetType(String))
                End If
                For iCtr = 0 To dt.Rows.Count - 1 Step 1
                    ' Lookup by column name falls back to a case-insensitive match, so "Sessionid"
                    ' reaches the SessionID column. Every row gets the same value. An empty dt
                    ' stages nothing, but the procedure below still runs.
                    dt.Rows(iCtr)("Sessionid") = dtSessionID.Rows(0).Item(0)
                Next
                ' Staging happens before the command is built on the same objADO, so the rows are
                ' in tmp_GuTrades by the time Proc_amdGUTRades executes.
                objADO.BulkCopy(dt, "tmp_GuTrades", Me.ConnectionString, 300, 500)

                ''update table
                objADO.BuildNewSQLCommand("Proc_amdGUTRades")
                objADO.AddParameterToSQLCommand(SqlDbType.Int, "@Flag", MsgCd, ParameterDirection.Input)
                objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@SessionID", dtSessionID.Rows(0).Item(0), ParameterDirection.Input)


                ' The six listed codes run the procedure without reading a result, and oRetObject
                ' stays unset. Any other MsgCd reads the procedure's table into oRetObject. For
                ' example, PickGUTradeHold takes the first branch, and a code outside this list
                ' takes the second.
                If (MsgCd = mdlStructures.MessageCodes.PickGUCancel OrElse MsgCd = mdlStructures.MessageCodes.PickGUTradeApprove OrElse MsgCd = mdlStructures.MessageCodes.PickGUTradeReject OrElse MsgCd = mdlStructures.MessageCodes.PickGUTradeModify OrElse MsgCd = mdlStructures.MessageCodes.PickGUTradeHold OrElse MsgCd = mdlStructures.MessageCodes.PickGUTradeRelease) Then
                    objADO.ExecuteStoredProcedure(Me.ConnectionString, Nothing)
                Else
                    Dim dtData As DataTable = objADO.GetDataTableFromSP(Me.ConnectionString)
                    AMDGUTrades.oRetObject = dtData
                End If

                ' Both branches set the same Msg and bStatus, so bStatus True here only means no
                ' exception was raised.
                AMDGUTrades.Msg = "Trades Status updated"
                AMDGUTrades.bStatus = True
            End If


        Catch ex As Exception
            ErrorLog(ex)
            AMDGUTrades.Msg = ex.ToString
            AMDGUTrades.bStatus = False
        End Try
    End Function

    Public Function AMDGURMS(dt As DataTable, ByVal MsgCd As mdlStructures.MessageCodes) As FuncResponse
        AMDGURMS = New FuncResponse
        Try
            ''get SessionID value
            Dim dtSessionID As DataTable
            Dim objADO As clsADO
            objADO = New clsADO
            dtSessionID = objADO.GetDataTable("Select dbo.fn_SessionID()", Me.ConnectionString)
            ' The session lookup here only decides whether anything runs. Its value is never used;
            ' @SessionID comes from dt instead.
            If Not IsNothing(dtSessionID) AndAlso dtSessionID.Rows.Count > 0 Then
                objADO = New clsADO
                objADO.BulkCopy(dt, "tmp_RMSApprove", Me.ConnectionString, 300, 500)

                ''update table
                objADO.BuildNewSQLCommand("Proc_amdGUTRMS")
                objADO.AddParameterToSQLCommand(SqlDbType.Int, "@Flag", MsgCd, ParameterDirection.Input)
                ' The session id is taken from the first row of the caller's dt, so dt must
                ' already have a SessionID column and at least one row. An empty dt throws here,
                ' after the bulk copy, and ends in the Catch with bStatus False.
                objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@SessionID", dt.Rows(0)("SessionID"), ParameterDirection.Input)

                ' The four RMS action codes only execute the procedure. Every other MsgCd reads
                ' the procedure's table into oRetObject.
                If (MsgCd = mdlStructures.MessageCodes.PickGURMSApprove OrElse MsgCd = mdlStructures.MessageCodes.PickGURMSReject OrElse MsgCd = mdlStructures.MessageCodes.PickGURMSCancel OrElse MsgCd = mdlStructures.MessageCodes.PickGURMSModify) Then
                    objADO.ExecuteStoredProcedure(Me.ConnectionString, Nothing)
                Else
                    Dim dtData As DataTable = objADO.GetDataTableFromSP(Me.ConnectionString)
                    AMDGURMS.oRetObject = dtData
                End If

                AMDGURMS.Msg = "RMS Status updated"
                AMDGURMS.bStatus = True
            End If


        Catch ex As Exception
            ErrorLog(ex)
            AMDGURMS.Msg = ex.ToString
            AMDGURMS.bStatus = False
        End Try
    End Function

    ''' <summary>
    ''' Gets a session id, passes it to Proc_CheckndCreateAlert, and returns the procedure's whole
    ''' DataSet, possibly several tables, in oRetObject. If the session lookup returns no rows,
    ''' nothing runs and bStatus is never set True.
    ''' </summary>
    Public Function CheckndCreateAlert() As FuncResponse
        CheckndCreateAlert = New FuncResponse
        Try
            ''get SessionID value
            Dim dtSessionID As DataTable
            Dim objADO As clsADO
            objADO = New clsADO
            dtSessionID = objADO.GetDataTable("Select dbo.fn_SessionID()", Me.ConnectionString)
            If Not IsNothing(dtSessionID) AndAlso dtSessionID.Rows.Count > 0 Then
                objADO = New clsADO
                objADO.BuildNewSQLCommand("Proc_CheckndCreateAlert")
                objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@SessionID", dtSessionID.Rows(0)(0), ParameterDirection.Input)
                ' The DataSet is stored without checking its tables, so "Alerts Generated" and
                ' bStatus True mean only that the call completed.
                Dim dtData As DataSet = objADO.GetDataSetFromSP(Me.ConnectionString)
                CheckndCreateAlert.oRetObject = dtData
                CheckndCreateAlert.Msg = "Alerts Generated"
                CheckndCreateAlert.bStatus = True
            End If
        Catch ex As Exception
            ErrorLog(ex)
            CheckndCreateAlert.Msg = ex.ToString
            CheckndCreateAlert.bStatus = False
        End Try
    End Function

    ''' <summary>
    ''' Runs Proc_amdAlertSettings with five integer settings (Ticker, Popup, Sound, Email, Seg)
    ''' plus AMDFlag. Unlike AMDHolidayMaster, success needs only a non-Nothing table, so an empty
    ''' result still gives bStatus True.
    ''' </summary>
    Public Function AMDAlertSettings(stReq As mdlStructures.AlertSettings) As FuncResponse
        AMDAlertSettings = New FuncResponse
        Try
            Dim dt As DataTable
            Dim objADO As clsADO
            Dim stUserInfo As mdlStructures.ClientMasterRequest = New mdlStructures.ClientMasterRequest()
            objADO = New clsADO
            objADO.BuildNewSQLCommand("Proc_amdAlertSettings")

            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@Ticker", stReq.Ticker, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@Popup", stReq.Popup, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@Sound", stReq.Sound, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@Email", stReq.Email, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@Seg", stReq.Seg, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@amdFlag", stReq.AMDFlag, ParameterDirection.Input)
            dt = objADO.GetDataTableFromSP(Me.ConnectionString)

            If Not IsNothing(dt) Then
                AMDAlertSettings.bStatus = True
                AMDAlertSettings.oRetObject = dt
            Else
                AMDAlertSettings.Msg = " No Data found "
            End If
            objADO = Nothing

        Catch ex As Exception
            ErrorLog(ex)
            AMDAlertSettings.bStatus = False
            AMDAlertSettings.Msg = " Failed to Process ClientMaster Data "
        End Try
    End Function

    ''' <summary>
    ''' Runs Proc_SavePledgeQty for one login and scrip with three BigInt quantities, and returns
    ''' the procedure's table as is. It returns Nothing on an exception.
    ''' </summary>
    Public Function GetPledgeQty(stReq As mdlStructures.ClientPosnRequest) As DataTable
        Try
            Dim objADO As clsADO
            Dim stResponse As FuncResponse = New FuncResponse

            Dim stDetails As mdlStructures.stClientDetails = New mdlStructures.stClientDetails
            Dim dt As DataTable

            objADO = New clsADO
            objADO.BuildNewSQLCommand("Proc_SavePledgeQty")
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stReq.LoginID, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripName", stReq.ScripName, ParameterDirection.Input)
            ' The three BigInt parameters take stReq.DP, stReq.Filter and stReq.Eth, in that
            ' order. The field names do not match the parameter names, so keep this pairing when
            ' either side changes.
            objADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@Bajaj", stReq.DP, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@Axis", stReq.Filter, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@ICICI", stReq.Eth, ParameterDirection.Input)
            dt = objADO.GetDataTableFromSP(Me.ConnectionString)

            stResponse.bStatus = False
            If Not IsNothing(dt) Then
                If (dt.Rows.Count >= 1) Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = dt
                Else
                    stResponse.Msg = " Pledge New Report Not found "
                End If
            Else
                stResponse.Msg = " Unable to get Pledge New Report "
            End If
            objADO = Nothing
            ' An empty or Nothing table is returned unchanged. Only an exception turns the result
            ' into an explicit Nothing.
            Return dt
        Catch ex As Exception
            ErrorLog(ex)
            Dim stResponse As FuncResponse = New FuncResponse
            stResponse.bStatus = False
            stResponse.Msg = " Failed to Process Pledge New Report Data "
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Runs Proc_PledgeAllocation for one login and returns its table.
    ''' </summary>
    Public Function GetPledgeAllocation(stReq As mdlStructures.ClientPosnRequest) As DataTable
        Try
            Dim objADO As clsADO
            Dim stResponse As FuncResponse = New FuncResponse

            Dim stDetails As mdlStructures.stClientDetails = New mdlStructures.stClientDetails
            Dim dt As DataTable

            objADO = New clsADO
            objADO.BuildNewSQLCommand("Proc_PledgeAllocation")
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID, ParameterDirection.Input)
            ' An empty table is returned as is, so callers should check Rows.Count and not only
            ' test for Nothing.
            dt = objADO.GetDataTableFromSP(Me.ConnectionString)

            stResponse.bStatus = False
            If Not IsNothing(dt) Then
                If (dt.Rows.Count >= 1) Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = dt

                Else
                    stResponse.Msg = "Error in Pledge Allocation"
                End If
            End If
            objADO = Nothing
            Return dt
        Catch ex As Exception
            ' The Catch has no Return statement, so the function's default value, Nothing, reaches
            ' the caller after the error is logged.
            ErrorLog(ex)
            Dim stResponse As FuncResponse = New FuncResponse
            stResponse.bStatus = False
            stResponse.Msg = "Pledge Allocation Failed"
        End Try
    End Function

    ''' <summary>
    ''' Runs PROC_MaalPhodoCashM2M1 for the trimmed LoginID and returns its table, or Nothing when
    ''' no table comes back.
    ''' </summary>
    Public Function GetMaalPhodoCashM2M1Data(stDtDetails As mdlStructures.ClientPosnRequest) As DataTable
        Try
            Dim dt, dtData As DataTable
            Dim objADO As clsADO
            objADO = New clsADO
            dt = New DataTable
            Dim dtExcelData As DataTable
            Dim dtFromDate, strFromDate As String
            Dim dtspec As String = ""
            Dim filenamedate As String
            strFromDate = ""

            objADO.BuildNewSQLCommand("PROC_MaalPhodoCashM2M1")
            ' Trim throws if LoginID is Nothing. That ends in the Catch, so the caller gets
            ' Nothing in the same way as for a database failure.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim, ParameterDirection.Input)
            dtData = objADO.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(dtData) Then

                Return dtData
            Else
                Return Nothing

            End If
        Catch ex As Exception
            ErrorLog(ex)
            Dim stResponse As FuncResponse = New FuncResponse
            stResponse.bStatus = False
            stResponse.Msg = "Failed to Process Cash M2M Data"
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same flow as GetMaalPhodoCashM2M1Data but calls PROC_MaalPhodoCashM2M2. It uses the same
    ''' trimmed LoginID and returns the table or Nothing.
    ''' </summary>
    Public Function GetMaalPhodoCashM2M2Data(stDtDetails As mdlStructures.ClientPosnRequest) As DataTable
        Try
            Dim dt, dtData As DataTable
            Dim objADO As clsADO
            objADO = New clsADO
            dt = New DataTable
            Dim dtExcelData As DataTable
            Dim dtFromDate, strFromDate As String
            Dim dtspec As String = ""
            Dim filenamedate As String
            strFromDate = ""

            objADO.BuildNewSQLCommand("PROC_MaalPhodoCashM2M2")
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim, ParameterDirection.Input)
            dtData = objADO.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(dtData) Then

                Return dtData
            Else
                Return Nothing

            End If
        Catch ex As Exception
            ErrorLog(ex)
            Dim stResponse As FuncResponse = New FuncResponse
            stResponse.bStatus = False
            stResponse.Msg = "Failed to Process Cash M2M Data"
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Runs PROC_OnlineRiskMonitor for a login and a family, taking a JmPosnRequest instead of the
    ''' ClientPosnRequest used by the family-level variant.
    ''' </summary>
    Public Function GetOnlineRiskMonitor(stDtDetails As mdlStructures.JmPosnRequest) As DataTable
        Try
            Dim dt, dtData As DataTable
            Dim objADO As clsADO
            objADO = New clsADO
            dt = New DataTable
            Dim dtExcelData As DataTable
            Dim dtFromDate, strFromDate As String
            Dim dtspec As String = ""
            Dim filenamedate As String
            strFromDate = ""

            objADO.BuildNewSQLCommand("PROC_OnlineRiskMonitor")
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim, ParameterDirection.Input)
            ' Family is trimmed as well, so a Nothing Family throws in the same way as a Nothing
            ' LoginID, and the caller receives Nothing.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Family", stDtDetails.Family.Trim, ParameterDirection.Input)
            dtData = objADO.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(dtData) Then

                Return dtData
            Else
                Return Nothing

            End If
        Catch ex As Exception
            ErrorLog(ex)
            Dim stResponse As FuncResponse = New FuncResponse
            stResponse.bStatus = False
            stResponse.Msg = "Failed to Process Online Risk Report"
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Family-level risk report. It sends only the trimmed LoginID to PROC_OnlineRiskMonitorFamily
    ''' and returns the table, or Nothing when none comes back or an exception is caught.
    ''' </summary>
    Public Function GetOnlineRiskMonitorFamily(stDtDetails As mdlStructures.ClientPosnRequest) As DataTable
        Try
            Dim dt, dtData As DataTable
            Dim objADO As clsADO
            objADO = New clsADO
            dt = New DataTable
            Dim dtExcelData As DataTable
            Dim dtFromDate, strFromDate As String
            Dim dtspec As String = ""
            Dim filenamedate As String
            strFromDate = ""

            objADO.BuildNewSQLCommand("PROC_OnlineRiskMonitorFamily")
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim, ParameterDirection.Input)
            dtData = objADO.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(dtData) Then

                Return dtData
            Else
                Return Nothing

            End If
        Catch ex As Exception
            ErrorLog(ex)
            Dim stResponse As FuncResponse = New FuncResponse
            stResponse.bStatus = False
            stResponse.Msg = "Failed to Process Online Risk Report Family"
            Return Nothing
        End Try
    End Function

End Class
