' Runs the report and utility queries of the partial clsBusLogic class. Each method builds a
' stored procedure call or SQL text on a new clsADO, runs it against the inherited
' ConnectionString, and wraps the outcome in a FuncResponse. The read methods share one shape: a
' non-null DataTable with at least one row sets bStatus True and goes into oRetObject; an empty
' table gives bStatus False with a not-found message; a null table gives an unable-to-get message.
' UpdateRemarks and SavePaymentReq report the Boolean from ExecuteStoredProcedure. Exceptions
' inside the Try blocks go to ErrorLog and come back as a failed FuncResponse, so callers must
' check bStatus and Msg rather than catch anything.
Imports ClassLibrary
Imports ClassLibrary.mdlStructure
Imports ClassLibrary.mdlCommon
Imports xHawkEyeStructures
Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeStructures.clsUtilityStructures

Partial Public Class clsBusLogic
    Inherits clsLimit

    ''' <summary>
    ''' Returns the currency arbitrage summary from g_SP_Proc_ArbitrageCurr3 as a DataTable in
    ''' oRetObject, filtered only by the view flag taken from the request.
    ''' </summary>
    Public Function GetArbitrageCurr3Data(ByVal stClientData As ClientPosnRequest) As FuncResponse

        Dim sSql As String = ""
        Try

            Dim oDataTable As DataTable
            Dim oAdo As clsADO
            Dim oFuncRes As New FuncResponse

            oAdo = New clsADO()
            oAdo.BuildNewSQLCommand(g_SP_Proc_ArbitrageCurr3)
            ' DataWithZero is sent as the VarChar @iView parameter. The procedure decides how the
            ' view flag changes the rows; this method passes it through unchanged.
            oAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@iView", stClientData.DataWithZero, ParameterDirection.Input)
            oDataTable = oAdo.GetDataTableFromSP(ConnectionString)
            ' bStatus starts False, so the null-table branch, which sets only Msg, still reports
            ' failure without assigning the status again.
            oFuncRes.bStatus = False
            If Not IsNothing(oDataTable) Then
                ' At least one row counts as success. For example, a table with 0 rows takes the
                ' Else branch, and a table with 1 or more rows is returned whole.
                If oDataTable.Rows.Count >= 1 Then
                    oFuncRes.bStatus = True
                    oFuncRes.Msg = ""
                    oFuncRes.oRetObject = oDataTable
                Else
                    oFuncRes.bStatus = False
                    oFuncRes.Msg = " No Arbitrage Currency Summary Data Not found "
                End If
            Else
                oFuncRes.Msg = " Unable to get Currency Report Summary Data."
            End If
            Return oFuncRes

        Catch ex As Exception
            ErrorLog(ex)
            ' A new FuncResponse is returned rather than oFuncRes, so no partly filled result from
            ' the Try block reaches the caller.
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Arbitrage Currency Summary Data."}
        End Try

    End Function

    Public Function GetGrpWiseArbitrageRep3Data(ByVal stClientData As ClientPosnRequest) As FuncResponse

        Dim sSql As String = ""
        Try

            Dim oDataTable As DataTable
            Dim oAdo As clsADO
            Dim oFuncRes As New FuncResponse

            oAdo = New clsADO()
            oAdo.BuildNewSQLCommand(g_SP_Proc_GrpWise_Globe_Basic)
            oAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@iView", stClientData.DataWithZero, ParameterDirection.Input)
            oDataTable = oAdo.GetDataTableFromSP(ConnectionString)
            oFuncRes.bStatus = False
            If Not IsNothing(oDataTable) Then
                If oDataTable.Rows.Count >= 1 Then
                    oFuncRes.bStatus = True
                    oFuncRes.Msg = ""
                    oFuncRes.oRetObject = oDataTable
                Else
                    oFuncRes.bStatus = False
                    oFuncRes.Msg = " No Arbitrage Report Summary Data Not found "
                End If
            Else
                oFuncRes.Msg = " Unable to get Arbitrage Report Summary Data."
            End If
            Return oFuncRes

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Arbitrage Report Summary Data."}
        End Try

    End Function

    ''' <summary>
    ''' Returns arbitrage report rows for one dealer from g_SP_Proc_Globe_Summary, sending both the
    ''' dealer id and the view flag.
    ''' </summary>
    Public Function GetArbitrageRep3Details(ByVal stDealerData As stDealerIDRequest) As FuncResponse

        Try

            Dim oDataTable As DataTable
            Dim oAdo As clsADO
            Dim oFuncRes As New FuncResponse

            oAdo = New clsADO()
            oAdo.BuildNewSQLCommand(g_SP_Proc_Globe_Summary)
            ' DealerID is trimmed before it is sent, so padded ids such as " D01 " match as "D01".
            ' A Nothing DealerID makes Trim throw, which lands in the Catch block as a failed
            ' response.
            oAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@DealerID", stDealerData.DealerID.Trim(), ParameterDirection.Input)
            oAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@iView", stDealerData.DataWithZero, ParameterDirection.Input)
            oDataTable = oAdo.GetDataTableFromSP(ConnectionString)
            oFuncRes.bStatus = False
            If Not IsNothing(oDataTable) Then
                If oDataTable.Rows.Count >= 1 Then
                    oFuncRes.bStatus = True
                    oFuncRes.Msg = ""
                    oFuncRes.oRetObject = oDataTable
                Else
                    oFuncRes.bStatus = False
                    oFuncRes.Msg = " No Arbitrage Report Client Data Not found "
                End If
            Else
                oFuncRes.Msg = " Unable to get Arbitrage Report Client Data."
            End If
            Return oFuncRes

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Arbitrage Report Client Data."}
        End Try

    End Function

    ''' <summary>
    ''' Dealer-level counterpart of GetArbitrageCurr3Data. It calls g_SP_Proc_ArbitrageCurr3Details
    ''' with the trimmed dealer id and the view flag, and returns the rows in oRetObject.
    ''' </summary>
    Public Function GetArbitrageCurr3Details(ByVal stDealerData As stDealerIDRequest) As FuncResponse

        Try

            Dim oDataTable As DataTable
            Dim oAdo As clsADO
            Dim oFuncRes As New FuncResponse

            oAdo = New clsADO()
            oAdo.BuildNewSQLCommand(g_SP_Proc_ArbitrageCurr3Details)
            oAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@DealerID", stDealerData.DealerID.Trim(), ParameterDirection.Input)
            oAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@iView", stDealerData.DataWithZero, ParameterDirection.Input)
            oDataTable = oAdo.GetDataTableFromSP(ConnectionString)
            oFuncRes.bStatus = False
            If Not IsNothing(oDataTable) Then
                If oDataTable.Rows.Count >= 1 Then
                    oFuncRes.bStatus = True
                    oFuncRes.Msg = ""
                    oFuncRes.oRetObject = oDataTable
                Else
                    oFuncRes.bStatus = False
                    oFuncRes.Msg = " No Arbitrage Currency Report Client Data Not found "
                End If
            Else
                oFuncRes.Msg = " Unable to get Currency Arbitrage Report Client Data."
            End If
            Return oFuncRes

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Arbitrage Currency Report Client Data."}
        End Try

    End Function

    ''' <summary>
    ''' Dealer-level counterpart of GetGrpWiseArbitrageRep3Data. It calls
    ''' g_SP_Proc_GrpWiseGlobe_Summary and reuses the client-data messages of
    ''' GetArbitrageRep3Details.
    ''' </summary>
    Public Function GetGrpWiseArbitrageRep3Details(ByVal stDealerData As stDealerIDRequest) As FuncResponse

        Try

            Dim oDataTable As DataTable
            Dim oAdo As clsADO
            Dim oFuncRes As New FuncResponse

            oAdo = New clsADO()
            oAdo.BuildNewSQLCommand(g_SP_Proc_GrpWiseGlobe_Summary)
            oAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@DealerID", stDealerData.DealerID.Trim(), ParameterDirection.Input)
            oAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@iView", stDealerData.DataWithZero, ParameterDirection.Input)
            oDataTable = oAdo.GetDataTableFromSP(ConnectionString)
            oFuncRes.bStatus = False
            If Not IsNothing(oDataTable) Then
                If oDataTable.Rows.Count >= 1 Then
                    oFuncRes.bStatus = True
                    oFuncRes.Msg = ""
                    oFuncRes.oRetObject = oDataTable
                Else
                    oFuncRes.bStatus = False
                    oFuncRes.Msg = " No Arbitrage Report Client Data Not found "
                End If
            Else
                oFuncRes.Msg = " Unable to get Arbitrage Report Client Data."
            End If
            Return oFuncRes

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Arbitrage Report Client Data."}
        End Try

    End Function
    ''' <summary>
    ''' Runs two procedures for one dealer and symbol series, trade details and then average trade
    ''' details, and collects the non-empty results into a single DataSet under the names TradesData
    ''' and TradesAvgData.
    ''' </summary>
    Public Function GetArbitrageReport6Data(ByVal stClientData As TradesRequest) As FuncResponse

        Dim sSql As String = ""
        Try

            Dim oDataTable As DataTable
            Dim oDAvgDT As DataTable
            Dim oAdo As clsADO
            Dim oFuncRes As New FuncResponse
            Dim oDS As New DataSet
            oAdo = New clsADO()
            oAdo.BuildNewSQLCommand(g_SP_PROC_DealerWiseTradeDetails)
            ' The request's ClientCode is sent as @DealerID without trimming, unlike the
            ' dealer-detail methods above.
            oAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@DealerID", stClientData.ClientCode, ParameterDirection.Input)
            oAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@SymbolSeries", stClientData.SymbolSeries, ParameterDirection.Input)
            oDataTable = oAdo.GetDataTableFromSP(ConnectionString)
            oFuncRes.bStatus = False
            If Not IsNothing(oDataTable) Then
                If oDataTable.Rows.Count >= 1 Then
                    oFuncRes.bStatus = True
                    oFuncRes.Msg = ""
                    ' Tables are named before they are added so callers can look them up by name
                    ' in the DataSet instead of by position.
                    oDataTable.TableName = "TradesData"
                    oDS.Tables.Add(oDataTable)
                Else
                    oFuncRes.bStatus = False
                    oFuncRes.Msg = " No Arbitrage Trades Data Not found "
                End If
            Else
                oFuncRes.Msg = " Unable to get Arbitrage Trades Data."
            End If
            ' A second command is built on the same clsADO instance, with the same two parameter
            ' values, for the averages procedure.
            oAdo.BuildNewSQLCommand(g_SP_PROC_DealerWiseAvgTradeDetails)
            oAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@DealerID", stClientData.ClientCode, ParameterDirection.Input)
            oAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@SymbolSeries", stClientData.SymbolSeries, ParameterDirection.Input)
            oDAvgDT = oAdo.GetDataTableFromSP(ConnectionString)
            ' bStatus is reset here, so the final bStatus and Msg reflect only the averages query.
            ' For example, trades found but no averages gives bStatus False while the DataSet
            ' still holds TradesData.
            oFuncRes.bStatus = False
            If Not IsNothing(oDAvgDT) Then
                If oDAvgDT.Rows.Count >= 1 Then
                    oFuncRes.bStatus = True
                    oFuncRes.Msg = ""
                    oDAvgDT.TableName = "TradesAvgData"
                    oDS.Tables.Add(oDAvgDT)
                Else
                    oFuncRes.bStatus = False
                    oFuncRes.Msg = " No Arbitrage Trades Avg Data Not found "
                End If
            Else
                oFuncRes.Msg = " Unable to get Arbitrage Avg Trades Data."
            End If
            ' The DataSet is attached on every non-exception path, so it may hold zero, one or two
            ' tables depending on which queries returned rows.
            oFuncRes.oRetObject = oDS
            Return oFuncRes

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Arbitrage Trades Data."}
        End Try

    End Function
    ''' <summary>
    ''' Returns the dealer-wise net position report from g_SP_PROC_DealerWiseNetPositionReport. It
    ''' takes no parameters, so each call asks for the same unfiltered report.
    ''' </summary>
    Public Function GetNetPosnReport() As FuncResponse

        Try

            Dim oDataTable As DataTable
            Dim oAdo As clsADO
            Dim oFuncRes As New FuncResponse

            oAdo = New clsADO()
            oAdo.BuildNewSQLCommand(g_SP_PROC_DealerWiseNetPositionReport)
            oDataTable = oAdo.GetDataTableFromSP(ConnectionString)
            oFuncRes.bStatus = False
            If Not IsNothing(oDataTable) Then
                If oDataTable.Rows.Count >= 1 Then
                    oFuncRes.bStatus = True
                    oFuncRes.Msg = ""
                    oFuncRes.oRetObject = oDataTable
                Else
                    oFuncRes.bStatus = False
                    oFuncRes.Msg = " No Arbitrage Report Client Data Not found "
                End If
            Else
                oFuncRes.Msg = " Unable to get Arbitrage Report Client Data."
            End If
            Return oFuncRes

        Catch ex As Exception
            ErrorLog(ex)
            ' The exception message refers to trades data even though this method reads the net
            ' position report.
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Arbitrage Trades Data."}
        End Try

    End Function

    ''' <summary>
    ''' Returns dealer-wise turnover from g_SP_PROC_DealerWiseTurnOver. No parameters are sent, and
    ''' the usual row-count check decides bStatus.
    ''' </summary>
    Public Function GetDealerWiseTurnover() As FuncResponse

        Try

            Dim oDataTable As DataTable
            Dim oAdo As clsADO
            Dim oFuncRes As New FuncResponse

            oAdo = New clsADO()
            oAdo.BuildNewSQLCommand(g_SP_PROC_DealerWiseTurnOver)
            oDataTable = oAdo.GetDataTableFromSP(ConnectionString)
            oFuncRes.bStatus = False
            If Not IsNothing(oDataTable) Then
                If oDataTable.Rows.Count >= 1 Then
                    oFuncRes.bStatus = True
                    oFuncRes.Msg = ""
                    oFuncRes.oRetObject = oDataTable
                Else
                    oFuncRes.bStatus = False
                    oFuncRes.Msg = " No Dealer Wise Turnover Data Not found "
                End If
            Else
                oFuncRes.Msg = " Unable to get Dealer Wise Turnover Data."
            End If
            Return oFuncRes

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Dealer Wise Turnover Data."}
        End Try

    End Function

    ''' <summary>
    ''' Saves remarks for a client through g_SP_PROC_UpdateRemarks. Msg stays unset on the normal
    ''' path, so callers should read only bStatus unless an exception occurred.
    ''' </summary>
    Public Function UpdateRemarks(ByVal stReq As stUpdateRemarksRequest) As FuncResponse

        Try

            Dim oAdo As clsADO
            Dim oFuncRes As New FuncResponse
            oAdo = New clsADO()
            oAdo.BuildNewSQLCommand(g_SP_PROC_UpdateRemarks)
            ' All three values are trimmed. A Nothing ClientCode, Remarks or LoginID makes Trim
            ' throw, and the Catch block returns "Failed to Update Remarks." instead.
            oAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stReq.ClientCode.Trim(), ParameterDirection.Input)
            oAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@Remarks", stReq.Remarks.Trim(), ParameterDirection.Input)
            oAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim(), ParameterDirection.Input)
            ' bStatus is whatever ExecuteStoredProcedure returns, so a procedure that runs without
            ' error but changes no rows is still reported as clsADO decides.
            oFuncRes.bStatus = oAdo.ExecuteStoredProcedure(ConnectionString)
            Return oFuncRes

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Update Remarks."}
        End Try

    End Function

    ''' <summary>
    ''' Returns bill details from g_SP_PROC_BillDetails for the requesting login and one bill.
    ''' </summary>
    Public Function GetBillDetails(ReqStru As ClientPosnRequest) As FuncResponse

        Try
            Dim oFuncRes As New FuncResponse
            oFuncRes.bStatus = False
            Dim sSql As String = ""
            Dim oADO As New clsADO
            sSql = g_SP_PROC_BillDetails
            oADO.BuildNewSQLCommand(sSql)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, ParameterDirection.Input)
            ' The request's ClientCode field carries the bill number here and is sent as @BillNo.
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BillNo", ReqStru.ClientCode.Trim, ParameterDirection.Input)
            Dim oDT As DataTable = oADO.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(oDT) Then
                If oDT.Rows.Count >= 1 Then
                    oFuncRes.bStatus = True
                    oFuncRes.Msg = ""
                    oFuncRes.oRetObject = oDT
                Else
                    oFuncRes.Msg = "No Client Bill Details found"
                End If

            Else
                oFuncRes.Msg = "Unable to get Bill Details "
            End If
            Return oFuncRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Bill Details "}
        End Try
    End Function
    ''' <summary>
    ''' Sends an exchange and a mode flag to Proc_StartStopSMS, which is named by a literal rather
    ''' than a shared constant.
    ''' </summary>
    Public Function StartStopSms(ByVal stSendReq As stEVNOBEXDataRequest) As FuncResponse
        ' The function name is used as the result variable. The Catch block edits this same
        ' object, and VB returns it at End Function without an explicit Return.
        StartStopSms = New FuncResponse
        Try
            Dim objAdo As New clsADO
            objAdo.BuildNewSQLCommand("Proc_StartStopSMS")
            objAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@Exchange", stSendReq.SymbolSeries.Trim, ParameterDirection.Input)
            ' Mode is passed as @Flag without trimming. The procedure gives the flag its start or
            ' stop meaning.
            objAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@Flag", stSendReq.Mode, ParameterDirection.Input)
            ' The Boolean from ExecuteStoredProcedure is not read, so "DONE" and True are reported
            ' whenever no exception is raised.
            objAdo.ExecuteStoredProcedure(Me.ConnectionString)
            StartStopSms.Msg = "DONE"
            StartStopSms.bStatus = True
        Catch ex As Exception
            ErrorLog(ex)
            StartStopSms.bStatus = False
            StartStopSms.Msg = "Unable to stop Sms/Email"
        End Try
    End Function
    Public Function getJobStatus(ByVal stSendReq As stEVNOBEXDataRequest) As FuncResponse
        Dim SQL As String = ""
        Try
            Dim objres As New FuncResponse
            objres.bStatus = False
            Dim ADO As New clsADO
            ADO.BuildNewSQLCommand("Proc_CheckJobStatus")
            ADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Exchange", stSendReq.SymbolSeries.Trim, ParameterDirection.Input)
            Dim oDT As DataTable = ADO.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(oDT) Then
                If oDT.Rows.Count >= 1 Then
                    objres.bStatus = True
                    objres.Msg = ""
                    objres.oRetObject = oDT
                Else
                    objres.Msg = "No Data found"
                End If

            Else
                objres.Msg = "Unable to get  Data"
            End If
            Return objres
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Data"}
        End Try
    End Function

    ''' <summary>
    ''' Returns the day-end report from Proc_DayEndReport for the given login id, with the usual
    ''' success, empty and null handling.
    ''' </summary>
    Public Function GetDEMReport(ByVal stSmryRptReq As ClientReq) As FuncResponse
        Dim SQL As String = ""
        Try
            Dim objres As New FuncResponse
            objres.bStatus = False
            SQL = ""
            If stSmryRptReq.Loginid = "" Then
                SQL = "SELECT M.*,MACode,MAName,BRANCHID,RMName,RMCode " _
                    & " ,dbo.GetProductName(CM.ProductCode) ProductCode " _
                    & " from Margin M WITH(NOLOCK)" _
                    & " INNER JOIN CUSTOMERMASTER CM WITH(NOLOCK) ON m.ClientCode =CM.ClientCode AND CM.businesstype='E'"
            Else
                SQL = "SELECT M.*,MACode,MAName,BRANCHID,RMName,RMCode " _
                    & " ,dbo.GetProductName(CM.ProductCode) ProductCode " _
                    & " from Margin M WITH(NOLOCK)" _
                    & "INNER JOIN CUSTOMERMASTER CM WITH(NOLOCK) ON m.ClientCode =CM.ClientCode " _
                    & " INNER JOIN EntityMaster E WITH(NOLOCK) ON E.EntityID=M.ClientCode AND CM.businesstype='E' " _
                    & " WHERE E.Lineage LIKE '%\" + stSmryRptReq.Loginid + "\%'   "
            End If

            Dim ADO As New clsADO
            With ADO
                .BuildNewSQLCommand("Proc_DayEndReport")
                ' Loginid is sent as given, untrimmed. How an empty value is treated is left to
                ' Proc_DayEndReport.
                .AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", stSmryRptReq.Loginid, ParameterDirection.Input)
            End With
            Dim oDT As DataTable = ADO.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(oDT) Then
                If oDT.Rows.Count >= 1 Then
                    objres.Msg = ""
                    objres.bStatus = True
                    objres.oRetObject = oDT
                Else
                    objres.Msg = "No DayENdMrg Data found "
                End If
            Else
                objres.Msg = "Unable to process DayENdMrg Data"
            End If
            Return objres
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Unable to process DayENdMrg Request"}
        End Try
    End Function

    ''' <summary>
    ''' Despite its name, it returns the PUId and PUType pairs from PaymentUtilityMaster, the
    ''' payment utility types a caller can pick from before calling SavePaymentReq.
    ''' </summary>
    Public Function GetLoginIDDetails() As FuncResponse
        GetLoginIDDetails = New FuncResponse
        Try
            GetLoginIDDetails.bStatus = False
            Dim objado As New clsADO
            Dim SQL As String = " SELECT PUId,PUType FROM PaymentUtilityMaster WITH (NOLOCK)"

            ' GetDataTable runs plain SQL text rather than a stored procedure. The query is fixed,
            ' so no parameters are needed.
            Dim odt As DataTable = objado.GetDataTable(SQL, Me.ConnectionString)
            If Not IsNothing(odt) Then
                If odt.Rows.Count >= 1 Then
                    GetLoginIDDetails.bStatus = True
                    GetLoginIDDetails.Msg = ""
                    GetLoginIDDetails.oRetObject = odt
                Else
                    GetLoginIDDetails.Msg = "No Payment Utility Type found"
                End If
            Else
                GetLoginIDDetails.Msg = "Unable to get Payment Utility Type "
            End If
        Catch ex As Exception
            ErrorLog(ex)
            GetLoginIDDetails.bStatus = False
            GetLoginIDDetails.Msg = "Failed to Process Request"
        End Try
    End Function

    ''' <summary>
    ''' Inserts a payment request through Proc_Util_SavePayReq. Its PUId is expected to be one of
    ''' the types listed by GetLoginIDDetails.
    ''' </summary>
    Public Function SavePaymentReq(stPayUtilStruct As PaymentUtility) As FuncResponse
        SavePaymentReq = New FuncResponse
        Try
            Dim objAdo As New clsADO
            objAdo.BuildNewSQLCommand("Proc_Util_SavePayReq")
            objAdo.AddParameterToSQLCommand(SqlDbType.BigInt, "@PUId", stPayUtilStruct.iPUId, ParameterDirection.Input)
            objAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@PartyName", stPayUtilStruct.PartyName.Trim, ParameterDirection.Input)
            ' PUAmount goes in as Money, and iPUId and DtOfPayment go in as BigInt, so the payment
            ' date travels as a number rather than a date type.
            objAdo.AddParameterToSQLCommand(SqlDbType.Money, "@PUAmount", stPayUtilStruct.PUAmount, ParameterDirection.Input)
            objAdo.AddParameterToSQLCommand(SqlDbType.BigInt, "@DtOfPayment", stPayUtilStruct.DtOfPayment, ParameterDirection.Input)
            ' PartyName and ReqBy are trimmed, so a Nothing value for either throws and ends in
            ' the Catch block with "Failed to Process request".
            objAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@ReqBy", stPayUtilStruct.ReqBy.Trim, ParameterDirection.Input)
            SavePaymentReq.bStatus = objAdo.ExecuteStoredProcedure(Me.ConnectionString)
            ' The message follows the returned Boolean, giving the caller a ready text for both
            ' outcomes without a further query.
            If SavePaymentReq.bStatus Then
                SavePaymentReq.Msg = "Payment Request Saved Successfully"
            Else
                SavePaymentReq.Msg = "Failed to save Payment Request"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SavePaymentReq.bStatus = False
            SavePaymentReq.Msg = "Failed to Process request"
        End Try
    End Function

    ''' <summary>
    ''' Lists payment requests with StatusId 0, joined to their type names. When isHO is 0 the list
    ''' is limited to requests whose ReqBy matches the branch id; any other isHO value returns all
    ''' of them.
    ''' </summary>
    Public Function GetRequests(ByVal sBranchId As String, ByVal isHO As Byte) As FuncResponse
        Dim sSql As String = ""
        GetRequests = New FuncResponse
        Try
            GetRequests.bStatus = False
            Dim objado As New clsADO
            ' The inner join drops any transaction whose PUId has no matching row in
            ' PaymentUtilityMaster.
            sSql = " SELECT PT.PUSrNo,PM.PUtype,PT.PartyName,PT.PUAmount,PT.DtOfPayment,PT.ReqBy " _
                & " FROM PaymentUtilityTransaction PT WITH (NOLOCK)" _
                & " INNER JOIN PaymentUtilityMaster PM " _
                & " ON PT.PUId=PM.PUId" _
                & " WHERE PT.StatusId=0"
            If isHO = 0 Then
                ' The branch id is trimmed and its single quotes are doubled so it stays one SQL
                ' string literal. For example, AB'C becomes 'AB''C'. With isHO 0 a Nothing branch
                ' id throws at Trim and is caught.
                sSql = sSql & " AND ReqBy='" & sBranchId.Trim.Replace("'", "''") & "' "
            End If
            ' Rows are ordered by UpdatedOn descending, so the most recently updated request comes
            ' first.
            sSql = sSql & " ORDER BY UpdatedOn" _
                & " DESC"
            Dim odt As DataTable = objado.GetDataTable(sSql, Me.ConnectionString)
            If Not IsNothing(odt) Then
                If odt.Rows.Count >= 1 Then
                    GetRequests.bStatus = True
                    GetRequests.Msg = ""
                    GetRequests.oRetObject = odt
                Else
                    GetRequests.Msg = "No Request found"
                End If
            Else
                GetRequests.Msg = "Unable to get Payment Requests"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            GetRequests.bStatus = False
            GetRequests.Msg = "Failed to Process Request"
        End Try
    End Function


End Class
