' Reads dashboard, alert, pledge, online-monitor and OI report tables from stored procedures, and
' saves pledge and reconcile quantities, all through the clsADO helper against ConnectionString.
' Every read method follows the same order: name the procedure, add typed input parameters, then
' run it with GetDataTableFromSP and hand the table straight back. The two save methods walk a
' caller-supplied DataTable and make one stored-procedure call per row, reporting through a
' FuncResponse. Exceptions in any method go to ErrorLog and become either a Nothing table or a
' failure response. Each method builds its own clsADO, so calls share nothing beyond
' ConnectionString.
Imports xHawkEyeStructures
Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeStructures.Custom
Imports ClassLibrary.mdlStructure
Imports ClassLibrary.mdlCommon

Partial Public Class clsBusLogic
    Inherits clsLimit
#Region "Dashboard Combined Reports"
    ''' <summary>
    ''' Runs PROC_Globe_CommodityCLReport1 for the caller's login and filter type and returns the
    ''' table unchanged. The caller tells the outcomes apart from dt alone: Nothing for a missing
    ''' table or a thrown error, a table with zero rows when nothing matched, and rows otherwise.
    ''' </summary>
    Public Function GetCombinedClientLimit(ByVal stReq As ClientPosnRequest) As DataTable
        Try
            Dim dt As DataTable
            Dim ofrResponse As New FuncResponse
            Dim stClientDetails As New stClientDetails
            Dim obj As New ClassLibrary.clsADO
            ' The procedure is named first and its parameters are added after it, the order every
            ' method in this class keeps before executing.
            obj.BuildNewSQLCommand("PROC_Globe_CommodityCLReport1")
            obj.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stReq.LoginID, ParameterDirection.Input)
            ' stReq.Filter goes as an Int. The procedure decides what each filter value selects.
            obj.AddParameterToSQLCommand(SqlDbType.Int, "@FilterType", stReq.Filter, ParameterDirection.Input)
            dt = obj.GetDataTableFromSP(ConnectionString)
            ' The status and message worked out from here on stay in this local response. Only dt
            ' is returned, so a caller checks dt for Nothing and then its Rows.Count.
            ofrResponse.bStatus = False
            If Not IsNothing(dt) Then
                ' One row already counts as found. Zero rows takes the Not found branch, yet the
                ' empty table is still what gets returned.
                If dt.Rows.Count >= 1 Then
                    ofrResponse.bStatus = True
                    ofrResponse.Msg = ""
                    ofrResponse.oRetObject = dt
                Else
                    ofrResponse.Msg = " Client Limit Data Not found "
                End If
            Else
                ofrResponse.Msg = " Unable to get Client Limit Data "
            End If
            obj = Nothing
            ' Reached for both the found and the empty case, so an empty table passes through to
            ' the caller as is.
            Return dt
        Catch ex As Exception
            ' After the exception is logged, the method returns Nothing, the same value a missing
            ' table gives, so callers cannot tell the two apart.
            Call ErrorLog(ex)
            Dim ofrResponse As New FuncResponse
            ofrResponse.bStatus = False
            ofrResponse.Msg = " Failed to Process Client Limit Data "
            Return Nothing
        End Try
    End Function
#End Region
#Region "AMD & Alerts generation"
    ''' <summary>
    ''' Sends one alert definition of sixteen parameters taken from AlertDetails to PROC_AmdAlerts
    ''' and returns whatever table the procedure produces. Nothing means the call threw or no table
    ''' came back.
    ''' </summary>
    Public Function amdAlerts(ByVal stReq As AlertDetails) As DataTable
        Try
            Dim dt As DataTable
            Dim ofrResponse As New FuncResponse
            Dim stClientDetails As New stClientDetails
            Dim obj As New ClassLibrary.clsADO
            obj.BuildNewSQLCommand("PROC_AmdAlerts")
            ' Srno is the only leading key sent as an Int. The text and flag fields that follow
            ' are copied field for field from stReq.
            obj.AddParameterToSQLCommand(SqlDbType.Int, "@Srno", stReq.Srno, ParameterDirection.Input)
            obj.AddParameterToSQLCommand(SqlDbType.VarChar, "@Alert", stReq.Alerts, ParameterDirection.Input)
            obj.AddParameterToSQLCommand(SqlDbType.VarChar, "@Type", stReq.Type, ParameterDirection.Input)
            ' The three percentages are sent as VarChar, so the procedure receives them as text
            ' and does any numeric handling itself.
            obj.AddParameterToSQLCommand(SqlDbType.VarChar, "@BasePerc", stReq.BasePerc, ParameterDirection.Input)
            obj.AddParameterToSQLCommand(SqlDbType.VarChar, "@IncPerc", stReq.IncrementalPerc, ParameterDirection.Input)
            obj.AddParameterToSQLCommand(SqlDbType.VarChar, "@EmailPerc", stReq.EmailPerc, ParameterDirection.Input)
            obj.AddParameterToSQLCommand(SqlDbType.VarChar, "@TickerText", stReq.TickerText, ParameterDirection.Input)
            obj.AddParameterToSQLCommand(SqlDbType.VarChar, "@PopupText", stReq.popupText, ParameterDirection.Input)
            obj.AddParameterToSQLCommand(SqlDbType.VarChar, "@SoundText", stReq.SoundText, ParameterDirection.Input)
            ' stReq.emailText is sent under the name @EmailFile, unlike the other text fields
            ' whose parameter names follow their field names.
            obj.AddParameterToSQLCommand(SqlDbType.VarChar, "@EmailFile", stReq.emailText, ParameterDirection.Input)
            ' Ticker, Popup, Sound and Email go as Int values next to their text fields above.
            ' amdflag and Seg are also sent as Int.
            obj.AddParameterToSQLCommand(SqlDbType.Int, "@Ticker", stReq.Ticker, ParameterDirection.Input)
            obj.AddParameterToSQLCommand(SqlDbType.Int, "@Popup", stReq.Popup, ParameterDirection.Input)
            obj.AddParameterToSQLCommand(SqlDbType.Int, "@Sound", stReq.Sound, ParameterDirection.Input)
            obj.AddParameterToSQLCommand(SqlDbType.Int, "@Email", stReq.Email, ParameterDirection.Input)
            obj.AddParameterToSQLCommand(SqlDbType.Int, "@amdflag", stReq.amdFlag, ParameterDirection.Input)
            obj.AddParameterToSQLCommand(SqlDbType.Int, "@Seg", stReq.seg, ParameterDirection.Input)
            dt = obj.GetDataTableFromSP(ConnectionString)
            ofrResponse.bStatus = False
            If Not IsNothing(dt) Then
                ' A zero-row result still returns the empty table, not Nothing, so callers must
                ' check Rows.Count.
                If dt.Rows.Count >= 1 Then
                    ofrResponse.bStatus = True
                    ofrResponse.Msg = ""
                    ofrResponse.oRetObject = dt
                Else
                    ofrResponse.Msg = " Alerts Generation Not found "
                End If
            Else
                ofrResponse.Msg = " Unable to get Alerts Generation "
            End If
            obj = Nothing
            Return dt
        Catch ex As Exception
            Call ErrorLog(ex)
            Dim ofrResponse As New FuncResponse
            ofrResponse.bStatus = False
            ofrResponse.Msg = " Failed to Process Alerts Generation "
            ' As in the other read methods, a logged exception yields Nothing rather than a
            ' failure response.
            Return Nothing
        End Try
    End Function
#End Region
#Region "Pledge new report"
    ''' <summary>
    ''' Runs Proc_PledgeLowerGrid with only the request's LoginID and returns the table as is. No
    ''' other ClientPosnRequest field is read.
    ''' </summary>
    Public Function GetPledgeReportNew(ByVal stReq As ClientPosnRequest) As DataTable
        Try
            Dim dt As DataTable
            Dim ofrResponse As New FuncResponse
            Dim stClientDetails As New stClientDetails
            Dim obj As New ClassLibrary.clsADO
            obj.BuildNewSQLCommand("Proc_PledgeLowerGrid")
            obj.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stReq.LoginID, ParameterDirection.Input)
            dt = obj.GetDataTableFromSP(ConnectionString)
            ofrResponse.bStatus = False
            If Not IsNothing(dt) Then
                ' A result with one or more rows counts as found. The table is returned either
                ' way, so an empty grid reaches the caller as zero rows.
                If dt.Rows.Count >= 1 Then
                    ofrResponse.bStatus = True
                    ofrResponse.Msg = ""
                    ofrResponse.oRetObject = dt
                Else
                    ofrResponse.Msg = " Pledge New Report Not found "
                End If
            Else
                ofrResponse.Msg = " Unable to get Pledge New Report "
            End If
            obj = Nothing
            Return dt
        Catch ex As Exception
            Call ErrorLog(ex)
            Dim ofrResponse As New FuncResponse
            ofrResponse.bStatus = False
            ofrResponse.Msg = " Failed to Process Pledge New Report Data "
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Runs Proc_GetPledgeScrip for one login and one scrip. It returns the same shapes as
    ''' GetPledgeReportNew: Nothing on a missing table or an error, otherwise the table, possibly
    ''' empty.
    ''' </summary>
    Public Function GetPledgeReportNewDetails(ByVal stReq As ClientPosnRequest) As DataTable
        Try
            Dim dt As DataTable
            Dim ofrResponse As New FuncResponse
            Dim stClientDetails As New stClientDetails
            Dim obj As New ClassLibrary.clsADO
            obj.BuildNewSQLCommand("Proc_GetPledgeScrip")
            obj.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stReq.LoginID, ParameterDirection.Input)
            ' ScripName comes from the same request type as the login, so the caller fills both
            ' fields before calling.
            obj.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripName", stReq.ScripName, ParameterDirection.Input)
            dt = obj.GetDataTableFromSP(ConnectionString)
            ofrResponse.bStatus = False
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    ofrResponse.bStatus = True
                    ofrResponse.Msg = ""
                    ofrResponse.oRetObject = dt
                Else
                    ofrResponse.Msg = " Pledge New Report Not found "
                End If
            Else
                ofrResponse.Msg = " Unable to get Pledge New Report "
            End If
            obj = Nothing
            ' The table goes back unchanged. The messages set above are not seen by the caller.
            Return dt
        Catch ex As Exception
            Call ErrorLog(ex)
            Dim ofrResponse As New FuncResponse
            ofrResponse.bStatus = False
            ofrResponse.Msg = " Failed to Process Pledge New Report Data "
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Saves the per-lender pledge quantities of every row in dt. Only the client types "ACH" and
    ''' "MEH" are handled; any other value makes no call and returns a success whose Msg was never
    ''' assigned. An empty table also returns without calling the procedure, while a Nothing table
    ''' throws inside the Try and yields the failure response.
    ''' </summary>
    Public Function GetPledgeQty(ByVal dt As DataTable, ByVal sClientType As String) As FuncResponse
        ' The response is created before the loop so that the Msg and bStatus set inside it are
        ' what a normal finish returns.
        Try
            Dim ofrResponse As New FuncResponse
            Dim stClientDetails As New stClientDetails
            Dim obj As New ClassLibrary.clsADO

            ' Each row is a separate stored-procedure call. If one call throws, the loop stops,
            ' the rows already sent stay sent, and the method returns the failure response.
            For index = 0 To dt.Rows.Count - 1
                ' The type match is exact and case-sensitive, so "ach" or " ACH" falls through
                ' both branches and saves nothing.
                If sClientType = "ACH" Then
                    obj.BuildNewSQLCommand("Proc_SavePledgeQty")
                    ' Each row must carry a ScripCodeNse column, which is sent as @ScripName. A
                    ' row missing any named column throws, and the Catch below returns the failure
                    ' response.
                    obj.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripName", dt.Rows(index)("ScripCodeNse"), ParameterDirection.Input)
                    ' ACH rows send three lender quantities, Bajaj, Axis and ICICI, as BigInt. The
                    ' values are read straight from the row with no conversion here.
                    obj.AddParameterToSQLCommand(SqlDbType.BigInt, "@Bajaj", dt.Rows(index)("Bajaj"), ParameterDirection.Input)
                    obj.AddParameterToSQLCommand(SqlDbType.BigInt, "@Axis", dt.Rows(index)("Axis"), ParameterDirection.Input)
                    obj.AddParameterToSQLCommand(SqlDbType.BigInt, "@ICICI", dt.Rows(index)("ICICI"), ParameterDirection.Input)
                    ' Nothing is passed as the second argument for every call in this loop, so
                    ' each row runs as its own execution.
                    obj.ExecuteStoredProcedure(ConnectionString, Nothing)
                    ' The message is rewritten on each row with the same text. With 3 rows it ends
                    ' as "3Data Saved", with the count first and no space.
                    ofrResponse.Msg = CStr(dt.Rows.Count) + "Data Saved"
                ElseIf sClientType = "MEH" Then
                    ' MEH uses the same procedure as ACH but a different parameter set, so the
                    ' procedure has to accept either combination.
                    obj.BuildNewSQLCommand("Proc_SavePledgeQty")
                    obj.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripName", dt.Rows(index)("ScripCodeNse"), ParameterDirection.Input)
                    ' MEH rows send four lender quantities, Aditya, Bajaj, HDFC and ILFS, each as
                    ' BigInt.
                    obj.AddParameterToSQLCommand(SqlDbType.BigInt, "@Aditya", dt.Rows(index)("Aditya"), ParameterDirection.Input)
                    obj.AddParameterToSQLCommand(SqlDbType.BigInt, "@Bajaj", dt.Rows(index)("Bajaj"), ParameterDirection.Input)
                    obj.AddParameterToSQLCommand(SqlDbType.BigInt, "@HDFC", dt.Rows(index)("HDFC"), ParameterDirection.Input)
                    obj.AddParameterToSQLCommand(SqlDbType.BigInt, "@ILFS", dt.Rows(index)("ILFS"), ParameterDirection.Input)
                    obj.ExecuteStoredProcedure(ConnectionString, Nothing)
                    ofrResponse.Msg = CStr(dt.Rows.Count) + "Data Saved"
                End If
            Next
            ' Set after the loop whatever the client type was, so success only means no call
            ' threw.
            ofrResponse.bStatus = True

            Return ofrResponse
        Catch ex As Exception
            ' Any exception thrown inside the loop lands here, including a Nothing table or a bad
            ' column name. The response holding the partial Msg is replaced by a new failure
            ' response.
            Call ErrorLog(ex)
            Dim ofrResponse As New FuncResponse
            ofrResponse.bStatus = False
            ofrResponse.Msg = " Failed to Process Pledge New Report Data "
            Return ofrResponse
        End Try
    End Function

    ''' <summary>
    ''' Saves one reconciled pledged quantity per client and scrip row. Each row needs ClientCode,
    ''' ScripCodeNse and PledgedQty columns. An empty table makes no call and leaves Msg unassigned.
    ''' A Nothing table or a failing call is logged and returns a failure response, and rows sent
    ''' before the failure stay sent.
    ''' </summary>
    Public Function GetReconcileQty(ByVal dt As DataTable) As FuncResponse
        Try
            Dim ofrResponse As New FuncResponse
            Dim stClientDetails As New stClientDetails
            Dim obj As New ClassLibrary.clsADO

            ' One Proc_SaveReconcileQty call per row, in row order. A throw on row k stops the
            ' loop, and rows 0 to k-1 stay sent.
            For index = 0 To dt.Rows.Count - 1
                obj.BuildNewSQLCommand("Proc_SaveReconcileQty")
                ' ClientCode and ScripCodeNse together identify the row being reconciled. Both go
                ' as VarChar.
                obj.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", dt.Rows(index)("ClientCode"), ParameterDirection.Input)
                obj.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripName", dt.Rows(index)("ScripCodeNse"), ParameterDirection.Input)
                ' PledgedQty is sent as VarChar under @Qty, unlike the BigInt lender quantities in
                ' GetPledgeQty.
                obj.AddParameterToSQLCommand(SqlDbType.VarChar, "@Qty", dt.Rows(index)("PledgedQty"), ParameterDirection.Input)
                obj.ExecuteStoredProcedure(ConnectionString, Nothing)
                ' Rewritten on each row. For 5 rows the final text is "5Data Saved".
                ofrResponse.Msg = CStr(dt.Rows.Count) + "Data Saved"
            Next
            ' Reached only when every row's call returned without throwing.
            ofrResponse.bStatus = True

            Return ofrResponse
        Catch ex As Exception
            Call ErrorLog(ex)
            Dim ofrResponse As New FuncResponse
            ofrResponse.bStatus = False
            ' The failure text is the same one GetPledgeQty and the pledge reports use, so the
            ' message alone does not show which method failed.
            ofrResponse.Msg = " Failed to Process Pledge New Report Data "
            Return ofrResponse
        End Try
    End Function
#End Region
#Region "OnlineMonitor"
    ''' <summary>
    ''' Runs Proc_OnlineMonitorNEW for one login and exchange segment and returns the table as is,
    ''' with Nothing for a missing table or a thrown error.
    ''' </summary>
    Public Function GetOnlineMonitor(ByVal stReq As ClientPosnRequest, ByVal Seg As ExchSegment) As DataTable
        Try
            Dim dt As DataTable
            Dim ofrResponse As New FuncResponse
            Dim stClientDetails As New stClientDetails
            Dim obj As New ClassLibrary.clsADO
            obj.BuildNewSQLCommand("Proc_OnlineMonitorNEW")
            obj.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stReq.LoginID, ParameterDirection.Input)
            ' The ExchSegment enum is passed with SqlDbType.Int, so its underlying integer value
            ' is what the procedure sees.
            obj.AddParameterToSQLCommand(SqlDbType.Int, "@Seg", Seg, ParameterDirection.Input)
            dt = obj.GetDataTableFromSP(ConnectionString)
            ofrResponse.bStatus = False
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    ofrResponse.bStatus = True
                    ofrResponse.Msg = ""
                    ofrResponse.oRetObject = dt
                Else
                    ' The empty-result message is only the report name. In any case the caller
                    ' receives the empty table, not this text.
                    ofrResponse.Msg = " Online Monitor "
                End If
            Else
                ofrResponse.Msg = " Unable to get Online Monitor "
            End If
            obj = Nothing
            Return dt
        Catch ex As Exception
            ' A failure here is logged and reported as Nothing, the same as a missing table.
            Call ErrorLog(ex)
            Dim ofrResponse As New FuncResponse
            ofrResponse.bStatus = False
            ofrResponse.Msg = " Failed to Process Online Monitor "
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Has the same inputs and result shapes as GetOnlineMonitor but calls the NSE commodity
    ''' procedure. The caller chooses the procedure by choosing the method, while Seg is still
    ''' passed through.
    ''' </summary>
    Public Function GetOnlineMonitor_NSEComm(ByVal stReq As ClientPosnRequest, ByVal Seg As ExchSegment) As DataTable
        Try
            Dim dt As DataTable
            Dim ofrResponse As New FuncResponse
            Dim stClientDetails As New stClientDetails
            Dim obj As New ClassLibrary.clsADO
            obj.BuildNewSQLCommand("Proc_OnlineMonitorNEW_NSEComm")
            obj.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stReq.LoginID, ParameterDirection.Input)
            ' Seg is sent unchanged even though the procedure is already commodity-specific. Any
            ' cross-check between the two is left to the procedure.
            obj.AddParameterToSQLCommand(SqlDbType.Int, "@Seg", Seg, ParameterDirection.Input)
            dt = obj.GetDataTableFromSP(ConnectionString)
            ofrResponse.bStatus = False
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    ofrResponse.bStatus = True
                    ofrResponse.Msg = ""
                    ofrResponse.oRetObject = dt
                Else
                    ofrResponse.Msg = " Online Monitor -NSECommodity"
                End If
            Else
                ofrResponse.Msg = " Unable to get Online Monitor-NSECommodity "
            End If
            obj = Nothing
            Return dt
        Catch ex As Exception
            Call ErrorLog(ex)
            Dim ofrResponse As New FuncResponse
            ofrResponse.bStatus = False
            ofrResponse.Msg = " Failed to Process Online Monitor -NSECommodity"
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The BSE commodity counterpart of GetOnlineMonitor, with identical parameters and return
    ''' behaviour but a different procedure name.
    ''' </summary>
    Public Function GetOnlineMonitor_BSEComm(ByVal stReq As ClientPosnRequest, ByVal Seg As ExchSegment) As DataTable
        Try
            Dim dt As DataTable
            Dim ofrResponse As New FuncResponse
            Dim stClientDetails As New stClientDetails
            Dim obj As New ClassLibrary.clsADO
            obj.BuildNewSQLCommand("Proc_OnlineMonitorNEW_BSEComm")
            obj.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stReq.LoginID, ParameterDirection.Input)
            obj.AddParameterToSQLCommand(SqlDbType.Int, "@Seg", Seg, ParameterDirection.Input)
            dt = obj.GetDataTableFromSP(ConnectionString)
            ofrResponse.bStatus = False
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    ofrResponse.bStatus = True
                    ofrResponse.Msg = ""
                    ofrResponse.oRetObject = dt
                Else
                    ofrResponse.Msg = " Online Monitor -BSECommodity"
                End If
            Else
                ofrResponse.Msg = " Unable to get Online Monitor-BSECommodity "
            End If
            obj = Nothing
            ' Returned whether empty or filled. Only an exception or a missing table gives
            ' Nothing.
            Return dt
        Catch ex As Exception
            Call ErrorLog(ex)
            Dim ofrResponse As New FuncResponse
            ofrResponse.bStatus = False
            ofrResponse.Msg = " Failed to Process Online Monitor -BSECommodity"
            Return Nothing
        End Try
    End Function

#End Region
#Region "OmmOITMOIV"
    Public Function GetOmmOITMOIV(ByVal stReq As ClientPosnRequest, ByVal seg As ExchSegment) As DataTable
        Try
            Dim dt As DataTable
            Dim ofrResponse As New FuncResponse
            Dim stClientDetails As New stClientDetails
            Dim obj As New ClassLibrary.clsADO
            obj.BuildNewSQLCommand("Proc_OmmOITMOIV")
            obj.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stReq.LoginID, ParameterDirection.Input)
            obj.AddParameterToSQLCommand(SqlDbType.Int, "@seg", seg, ParameterDirection.Input)
            dt = obj.GetDataTableFromSP(ConnectionString)
            ofrResponse.bStatus = False
            If Not IsNothing(dt) Then
                ' At least one row counts as found. The empty table still reaches the caller.
                If dt.Rows.Count >= 1 Then
                    ofrResponse.bStatus = True
                    ofrResponse.Msg = ""
                    ofrResponse.oRetObject = dt
                Else
                    ofrResponse.Msg = "Omm OI TM OIV"
                End If
            Else
                ofrResponse.Msg = " Unable to Omm OI TM OIV "
            End If
            obj = Nothing
            Return dt
        Catch ex As Exception
            Call ErrorLog(ex)
            Dim ofrResponse As New FuncResponse
            ofrResponse.bStatus = False
            ofrResponse.Msg = " Failed to Process Omm OI TM OIV "
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' The NSE commodity variant of GetOmmOITMOIV, with the same login and segment inputs and the
    ''' same Nothing-or-table result.
    ''' </summary>
    Public Function GetOmmOITMOIV_NSEComm(ByVal stReq As ClientPosnRequest, ByVal seg As ExchSegment) As DataTable
        Try
            Dim dt As DataTable
            Dim ofrResponse As New FuncResponse
            Dim stClientDetails As New stClientDetails
            Dim obj As New ClassLibrary.clsADO
            obj.BuildNewSQLCommand("Proc_OmmOITMOIV_NSEComm")
            obj.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stReq.LoginID, ParameterDirection.Input)
            obj.AddParameterToSQLCommand(SqlDbType.Int, "@seg", seg, ParameterDirection.Input)
            dt = obj.GetDataTableFromSP(ConnectionString)
            ofrResponse.bStatus = False
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    ofrResponse.bStatus = True
                    ofrResponse.Msg = ""
                    ofrResponse.oRetObject = dt
                Else
                    ofrResponse.Msg = "Omm OI TM OIV_NSEComm"
                End If
            Else
                ofrResponse.Msg = " Unable to Omm OI TM OIV_NSEComm "
            End If
            obj = Nothing
            Return dt
        Catch ex As Exception
            Call ErrorLog(ex)
            Dim ofrResponse As New FuncResponse
            ofrResponse.bStatus = False
            ofrResponse.Msg = " Failed to Process Omm OI TM OIV_NSEComm "
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' The BSE commodity variant of GetOmmOITMOIV, which differs only in the procedure it calls.
    ''' </summary>
    Public Function GetOmmOITMOIV_BSEComm(ByVal stReq As ClientPosnRequest, ByVal seg As ExchSegment) As DataTable
        Try
            Dim dt As DataTable
            Dim ofrResponse As New FuncResponse
            Dim stClientDetails As New stClientDetails
            Dim obj As New ClassLibrary.clsADO
            obj.BuildNewSQLCommand("Proc_OmmOITMOIV_BSEComm")
            obj.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stReq.LoginID, ParameterDirection.Input)
            obj.AddParameterToSQLCommand(SqlDbType.Int, "@seg", seg, ParameterDirection.Input)
            dt = obj.GetDataTableFromSP(ConnectionString)
            ofrResponse.bStatus = False
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    ofrResponse.bStatus = True
                    ofrResponse.Msg = ""
                    ofrResponse.oRetObject = dt
                Else
                    ofrResponse.Msg = "Omm OI TM OIV_BSEComm"
                End If
            Else
                ofrResponse.Msg = " Unable to Omm OI TM OIV_BSEComm "
            End If
            obj = Nothing
            Return dt
        Catch ex As Exception
            ' The exception is logged and Nothing returned, matching every other read method in
            ' this class.
            Call ErrorLog(ex)
            Dim ofrResponse As New FuncResponse
            ofrResponse.bStatus = False
            ofrResponse.Msg = " Failed to Process Omm OI TM OIV_BSEComm "
            Return Nothing
        End Try
    End Function
#End Region
End Class
