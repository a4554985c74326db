' Runs a set of reports on short positions, market-wide position limits, margin, M2M, shortage and
' consolidated views, and wraps each result in a FuncResponse for the caller. Every method takes
' the same path: create a fresh clsADO, name a stored procedure with BuildNewSQLCommand, add input
' parameters taken from the request, then call GetDataTableFromSP with the ConnectionString
' member. The table is then mapped to one of three outcomes. Rows present give bStatus True with
' the table in oRetObject. An empty table gives bStatus False with a not-found message, and no
' table at all gives bStatus False with an unable-to-get message. Any exception goes to ErrorLog
' and is replaced by a new failed FuncResponse, so the exception itself never reaches the caller.
Imports ClassLibrary.clsADO
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports xHawkEyeStructures.mdlStructures

Partial Public Class clsBusLogic
    Inherits clsLimit

    ''' <summary>
    ''' Runs the procedure named by g_SP_PROC_CombinedCommShort with six filters taken from the
    ''' request and returns its rows in a FuncResponse.
    ''' </summary>
    Public Function GetNakedShortMCXData(ByVal stClPosnReq As ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim tblDetails As DataTable
            Dim objADO As New ClassLibrary.clsADO
            Dim stResponse As FuncResponse = New FuncResponse
            ' The command is built before any parameter is added, and every method in this class
            ' keeps that order.
            objADO.BuildNewSQLCommand(g_SP_PROC_CombinedCommShort)

            ' LoginID is trimmed before it is sent, so a Nothing value throws
            ' NullReferenceException. That exception lands in the Catch and produces the generic
            ' failure response instead of a not-found message.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClPosnReq.LoginID.Trim(), ParameterDirection.Input)
            ' ClientCode is sent as @ScripName, so a caller of this report must put the scrip name
            ' in the ClientCode field, not a client code.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripName", stClPosnReq.ClientCode.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@Expiry", stClPosnReq.Expiry, ParameterDirection.Input)
            ' The request's general-purpose fields are reused here. DataWithZero carries
            ' @ContractType, Filter carries @LongShort and Filter1 carries @Exchange, so what each
            ' field means depends on which report is asked for.
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@ContractType", stClPosnReq.DataWithZero, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@LongShort", stClPosnReq.Filter, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@Exchange", stClPosnReq.Filter1, ParameterDirection.Input)
            ' The result is checked twice below: first for Nothing and then for zero rows. Each
            ' case gets its own message so the caller can tell a failed fetch from an empty one.
            tblDetails = objADO.GetDataTableFromSP(ConnectionString)

            ' Starting at False means only the row-bearing branch can report success.
            stResponse.bStatus = False

            If Not IsNothing(tblDetails) Then
                ' Not Count < 1 is the same test as Count >= 1. For example, a table with 0 rows
                ' falls to the Else branch, while a table with 1 row succeeds.
                If Not tblDetails.Rows.Count < 1 Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    ' oRetObject is set only in this branch. In the other branches it keeps the
                    ' default value of a new FuncResponse.
                    stResponse.oRetObject = tblDetails
                Else
                    stResponse.bStatus = False
                    stResponse.Msg = " Data Not found "
                End If
            Else
                ' This branch is reached when no table came back at all, as distinct from an empty
                ' one. bStatus is still False from the assignment above.
                stResponse.Msg = " Unable to Get Data."
            End If

            ' Assigning to the function name sets the return value, which is returned when
            ' execution leaves the Try block normally.
            GetNakedShortMCXData = stResponse

        Catch ex As Exception
            ErrorLog(ex)
            ' A new response is returned rather than stResponse, so any fields already filled are
            ' dropped and only this failure message reaches the caller.
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process Get Data."}
        End Try
    End Function
    ''' <summary>
    ''' Runs the procedure named by g_SP_PROC_COMMODITYMARGINSHORTREPORT with the login ID as its
    ''' only input, so this report has no scrip, expiry or filter arguments.
    ''' </summary>
    Public Function GetMgnShortFallData(ByVal stClPosnReq As ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim tblDetails As DataTable
            Dim objADO As New ClassLibrary.clsADO
            Dim stResponse As FuncResponse = New FuncResponse
            objADO.BuildNewSQLCommand(g_SP_PROC_COMMODITYMARGINSHORTREPORT)


            ' Only @LoginID is passed. Every other field of the request is ignored for this
            ' report.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClPosnReq.LoginID.Trim(), ParameterDirection.Input)

            tblDetails = objADO.GetDataTableFromSP(ConnectionString)

            stResponse.bStatus = False

            If Not IsNothing(tblDetails) Then
                If Not tblDetails.Rows.Count < 1 Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = tblDetails
                Else
                    stResponse.bStatus = False
                    stResponse.Msg = " Data Not found "
                End If
            Else
                stResponse.Msg = " Unable to Get Data."
            End If

            GetMgnShortFallData = stResponse

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process Get Data."}
        End Try
    End Function
    ''' <summary>
    ''' Sends the same six parameters, from the same request fields, as GetNakedShortMCXData. It
    ''' differs only in the procedure name and in the wording of its messages, so one filled request
    ''' fits both methods.
    ''' </summary>
    Public Function GetCombinedCurrenyShort(ByVal stClPosnReq As ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim tblDetails As DataTable
            Dim objADO As New ClassLibrary.clsADO
            Dim stResponse As FuncResponse = New FuncResponse
            objADO.BuildNewSQLCommand(g_SP_PROC_CombinedCurrShort)

            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClPosnReq.LoginID.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripName", stClPosnReq.ClientCode.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@Expiry", stClPosnReq.Expiry, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@ContractType", stClPosnReq.DataWithZero, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@LongShort", stClPosnReq.Filter, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@Exchange", stClPosnReq.Filter1, ParameterDirection.Input)
            ' The same Nothing, empty and non-empty handling follows as in the methods above.
            tblDetails = objADO.GetDataTableFromSP(ConnectionString)

            stResponse.bStatus = False

            If Not IsNothing(tblDetails) Then
                If Not tblDetails.Rows.Count < 1 Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = tblDetails
                Else
                    stResponse.bStatus = False
                    stResponse.Msg = "Data Not found "
                End If
            Else
                ' The message names the currency short data, so the caller can tell this failure
                ' apart from the commodity one above.
                stResponse.Msg = " Unable to Get Combined Currency Short Data."
            End If

            GetCombinedCurrenyShort = stResponse

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process GetCombined Currency ShortData."}
        End Try
    End Function
    ''' <summary>
    ''' Runs a query that takes only the login ID. Its not-found and failure messages name the
    ''' currency market-wide position data.
    ''' </summary>
    Public Function GetCurrMktWidePosnLimit(ByVal stClPosnReq As ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim tblDetails As DataTable
            Dim objADO As New ClassLibrary.clsADO
            Dim stResponse As FuncResponse = New FuncResponse
            objADO.BuildNewSQLCommand(g_SP_PROC_CurrMktWidePosnLimit)

            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClPosnReq.LoginID.Trim(), ParameterDirection.Input)
            tblDetails = objADO.GetDataTableFromSP(ConnectionString)

            stResponse.bStatus = False

            If Not IsNothing(tblDetails) Then
                If Not tblDetails.Rows.Count < 1 Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = tblDetails
                Else
                    stResponse.bStatus = False
                    ' An empty table reports this specific not-found message rather than the
                    ' generic one used by the first two methods.
                    stResponse.Msg = "Currency Market Wide Position Data Not found "
                End If
            Else
                stResponse.Msg = " Unable to Get Currency Market Wide Position Data."
            End If

            GetCurrMktWidePosnLimit = stResponse

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process Currency Market Wide Position Data."}
        End Try
    End Function

    ''' <summary>
    ''' Same shape as GetCurrMktWidePosnLimit but runs the client-wise procedure. Its exception
    ''' message is identical to that method's, so that message alone does not show which one failed.
    ''' </summary>
    Public Function GetClWiseCurrMktWidePosnLimit(ByVal stClPosnReq As ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim tblDetails As DataTable
            Dim objADO As New ClassLibrary.clsADO
            Dim stResponse As FuncResponse = New FuncResponse
            objADO.BuildNewSQLCommand(g_SP_PROC_ClWiseCurrMktWidePosnLimit)

            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClPosnReq.LoginID.Trim(), ParameterDirection.Input)
            tblDetails = objADO.GetDataTableFromSP(ConnectionString)

            stResponse.bStatus = False

            If Not IsNothing(tblDetails) Then
                If Not tblDetails.Rows.Count < 1 Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = tblDetails
                Else
                    stResponse.bStatus = False
                    stResponse.Msg = "Client Wise Currency Market Wide Position Data Not found "
                End If
            Else
                stResponse.Msg = " Unable to Get Client Wise Currency Market Wide Position Data."
            End If

            GetClWiseCurrMktWidePosnLimit = stResponse

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process Currency Market Wide Position Data."}
        End Try
    End Function

    ''' <summary>
    ''' Takes a ClientPositionDataRequest, the only method here that does, because it reads IsBod
    ''' from the request.
    ''' </summary>
    Public Function GetNakedShortSellData(ByVal stClPosnReq As ClientPositionDataRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim tblDetails As DataTable
            Dim objADO As New ClassLibrary.clsADO
            Dim stResponse As FuncResponse = New FuncResponse
            objADO.BuildNewSQLCommand(g_SP_PROC_NakedShortSell)

            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClPosnReq.LoginID.Trim(), ParameterDirection.Input)
            ' IsBod is sent as a SmallInt @IsBOD alongside the login ID.
            objADO.AddParameterToSQLCommand(SqlDbType.SmallInt, "@IsBOD", stClPosnReq.IsBod, ParameterDirection.Input)
            tblDetails = objADO.GetDataTableFromSP(ConnectionString)

            stResponse.bStatus = False

            If Not IsNothing(tblDetails) Then
                If Not tblDetails.Rows.Count < 1 Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = tblDetails
                Else
                    stResponse.bStatus = False
                    stResponse.Msg = " Naked Short Sell Data Not found "
                End If
            Else
                stResponse.Msg = " Unable to Get Naked Short Sell Data."
            End If

            GetNakedShortSellData = stResponse

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process Get Shortage Report Data."}
        End Try
    End Function

    ''' <summary>
    ''' Runs the FNO report procedure. On an empty table, bStatus is left at the False set when the
    ''' response was created rather than being reassigned.
    ''' </summary>
    Public Function GetLanviraFNOReport(ByVal stSendReq As ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try

            Dim stFRes As New FuncResponse
            stFRes.bStatus = False
            Dim tblFNOReportDetails As DataTable
            Dim objADO As New ClassLibrary.clsADO

            objADO.BuildNewSQLCommand(g_SP_Proc_ALM_FNOReport)
            ' LoginID is sent under the name @BranchCode, so for this report the caller's LoginID
            ' field must hold the value the procedure expects as a branch code.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", stSendReq.LoginID.Trim(), ParameterDirection.Input)

            ' A Nothing result and a zero-row result produce different messages below. Only a
            ' table with at least one row is returned.
            tblFNOReportDetails = objADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(tblFNOReportDetails) Then
                If Not tblFNOReportDetails.Rows.Count < 1 Then
                    stFRes.bStatus = True
                    stFRes.Msg = ""
                    stFRes.oRetObject = tblFNOReportDetails
                Else
                    stFRes.Msg = "No Data For FNO Report"
                End If
            Else
                stFRes.Msg = "Unable to Get Data For FNO Report"
            End If
            GetLanviraFNOReport = stFRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For FNO Report"}
        End Try
    End Function
    ''' <summary>
    ''' Builds the margin report from four request fields. Only a table with at least one row counts
    ''' as success.
    ''' </summary>
    Public Function GetConsortiumMarginReport(ByVal stSendReq As ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try

            Dim stFRes As New FuncResponse
            stFRes.bStatus = False
            Dim tblMgnReportDetails As DataTable
            Dim objADO As New ClassLibrary.clsADO

            objADO.BuildNewSQLCommand(g_SP_Proc_Consortium_MarginReport)

            ' DataWithZero becomes @iRad, ClientCode becomes @sMgnSeg, Series becomes @sMTMPerC
            ' and LoginID becomes @sLoginID. Series is trimmed, so a Nothing value sends the call
            ' into the Catch.
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@iRad", stSendReq.DataWithZero, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@sMgnSeg", stSendReq.ClientCode.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@sMTMPerC", stSendReq.Series.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@sLoginID", stSendReq.LoginID.Trim(), ParameterDirection.Input)

            tblMgnReportDetails = objADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(tblMgnReportDetails) Then
                If Not tblMgnReportDetails.Rows.Count < 1 Then
                    stFRes.bStatus = True
                    stFRes.Msg = ""
                    stFRes.oRetObject = tblMgnReportDetails
                Else
                    ' An empty table leaves bStatus False and returns only this message, with no
                    ' table attached.
                    stFRes.Msg = "No Data For Margin Report"
                End If
            Else
                stFRes.Msg = "Unable to Get Data For Margin Report"
            End If
            GetConsortiumMarginReport = stFRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For Margin Report"}
        End Try
    End Function
    ''' <summary>
    ''' Builds the M2M report from a procedure called with no parameters. Detail rows for a single
    ''' client come from the M2M details method further down, which takes a client code.
    ''' </summary>
    Public Function GetLanviraM2MReport(ByVal stSendReq As ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try

            Dim stFRes As New FuncResponse
            stFRes.bStatus = False
            Dim tblM2MReportDetails As DataTable
            Dim objADO As New ClassLibrary.clsADO

            objADO.BuildNewSQLCommand(g_SP_Proc_ALM_M2MReport)

            ' With no parameters added, the procedure is run exactly as named by
            ' g_SP_Proc_ALM_M2MReport.
            tblM2MReportDetails = objADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(tblM2MReportDetails) Then
                If Not tblM2MReportDetails.Rows.Count < 1 Then
                    stFRes.bStatus = True
                    stFRes.Msg = ""
                    stFRes.oRetObject = tblM2MReportDetails
                Else
                    stFRes.Msg = "No Data For M2M Report"
                End If
            Else
                stFRes.Msg = "Unable to Get Data For M2M Report"
            End If
            GetLanviraM2MReport = stFRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For M2M Report"}
        End Try
    End Function
    ''' <summary>
    ''' Runs the cash FNO procedure with no parameters. The result follows the same three outcomes
    ''' as the other methods: rows, empty or no table.
    ''' </summary>
    Public Function GetLanviraCashFNNOReport() As ClassLibrary.mdlStructure.FuncResponse
        Try

            Dim stFRes As New FuncResponse
            stFRes.bStatus = False
            Dim tblCashFNOReportDetails As DataTable
            Dim objADO As New ClassLibrary.clsADO

            objADO.BuildNewSQLCommand(g_SP_PROC_ALM_CASHFNO)
            tblCashFNOReportDetails = objADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(tblCashFNOReportDetails) Then
                If Not tblCashFNOReportDetails.Rows.Count < 1 Then
                    stFRes.bStatus = True
                    stFRes.Msg = ""
                    stFRes.oRetObject = tblCashFNOReportDetails
                Else
                    stFRes.Msg = "No Data For Cash FNO  Report"
                End If
            Else
                stFRes.Msg = "Unable to Get Data For Cash FNO Report"
            End If
            GetLanviraCashFNNOReport = stFRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For Cash FNO Report"}
        End Try
    End Function
    ''' <summary>
    ''' Same parameterless pattern, using the consolidate procedure. Its messages match the other
    ''' consolidate method below word for word, so a message alone does not say which one ran.
    ''' </summary>
    Public Function GetLanviraConsolidateReport() As ClassLibrary.mdlStructure.FuncResponse
        Try

            Dim stFRes As New FuncResponse
            stFRes.bStatus = False
            Dim tblCashFNOReportDetails As DataTable
            Dim objADO As New ClassLibrary.clsADO

            objADO.BuildNewSQLCommand(g_SP_PROC_ALM_Consolidate)
            tblCashFNOReportDetails = objADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(tblCashFNOReportDetails) Then
                If Not tblCashFNOReportDetails.Rows.Count < 1 Then
                    stFRes.bStatus = True
                    stFRes.Msg = ""
                    stFRes.oRetObject = tblCashFNOReportDetails
                Else
                    stFRes.Msg = "No Data For Consolidate  Report"
                End If
            Else
                stFRes.Msg = "Unable to Get Data For Consolidate Report"
            End If
            GetLanviraConsolidateReport = stFRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For Consolidate Report"}
        End Try
    End Function
    ''' <summary>
    ''' Runs the consolidate procedure that takes five filters, all read from the request argument
    ''' named sCientType.
    ''' </summary>
    Public Function GetConsortiumConsolidateReport(ByVal sCientType As ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try

            Dim stFRes As New FuncResponse
            stFRes.bStatus = False
            Dim tblCashFNOReportDetails As DataTable
            Dim objADO As New ClassLibrary.clsADO

            objADO.BuildNewSQLCommand(g_SP_PROC_Consortium_Consolidate)
            ' bSearchByDate is sent as an Int @TradedToday. @iRad and @sMTMPerC come from
            ' DataWithZero and Series, the same field layout the margin report uses.
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@TradedToday", sCientType.bSearchByDate, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@iRad", sCientType.DataWithZero, ParameterDirection.Input)
            ' ClientCode is sent as @sBranchCode, and like Series and LoginID it is trimmed, so
            ' none of the three may be Nothing.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@sBranchCode", sCientType.ClientCode.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@sMTMPerC", sCientType.Series.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@sLoginID", sCientType.LoginID.Trim(), ParameterDirection.Input)

            tblCashFNOReportDetails = objADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(tblCashFNOReportDetails) Then
                If Not tblCashFNOReportDetails.Rows.Count < 1 Then
                    stFRes.bStatus = True
                    stFRes.Msg = ""
                    stFRes.oRetObject = tblCashFNOReportDetails
                Else
                    stFRes.Msg = "No Data For Consolidate  Report"
                End If
            Else
                stFRes.Msg = "Unable to Get Data For Consolidate Report"
            End If
            GetConsortiumConsolidateReport = stFRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For Consolidate Report"}
        End Try
    End Function
    ''' <summary>
    ''' Runs the FNO shortage procedure with no parameters and returns its rows only if there is at
    ''' least one.
    ''' </summary>
    Public Function GetFNOShortageData() As ClassLibrary.mdlStructure.FuncResponse
        Try

            Dim stFRes As New FuncResponse
            stFRes.bStatus = False
            Dim tblShortage As DataTable
            Dim objADO As New ClassLibrary.clsADO

            objADO.BuildNewSQLCommand(g_SP_PROC_ALM_FNOShortage)
            tblShortage = objADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(tblShortage) Then
                If Not tblShortage.Rows.Count < 1 Then
                    stFRes.bStatus = True
                    stFRes.Msg = ""
                    stFRes.oRetObject = tblShortage
                Else
                    stFRes.Msg = "No Data For FNO Shortage Report"
                End If
            Else
                stFRes.Msg = "Unable to Get Data For FNO Shortage Report"
            End If
            GetFNOShortageData = stFRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For FNO Shortage Report"}
        End Try
    End Function
    ''' <summary>
    ''' Calls the BOD margin procedure with no parameters added and maps the result in the same
    ''' three ways as the other reports.
    ''' </summary>
    Public Function GetLanviraBODMArginReport(ByVal stSendReq As ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try

            Dim stFRes As New FuncResponse
            stFRes.bStatus = False
            Dim tblBODMarginReportDetails As DataTable
            Dim objADO As New ClassLibrary.clsADO

            objADO.BuildNewSQLCommand(g_SP_PROC_ALM_BODMargin)
            tblBODMarginReportDetails = objADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(tblBODMarginReportDetails) Then
                If Not tblBODMarginReportDetails.Rows.Count < 1 Then
                    stFRes.bStatus = True
                    stFRes.Msg = ""
                    stFRes.oRetObject = tblBODMarginReportDetails
                Else
                    ' An empty table leaves bStatus False from its initial assignment and returns
                    ' only this message.
                    stFRes.Msg = "No Data For BOD Margin Report"
                End If
            Else
                stFRes.Msg = "Unable to Get Data For BOD Margin Report"
            End If
            GetLanviraBODMArginReport = stFRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For BOD Margin Report"}
        End Try
    End Function
    ''' <summary>
    ''' Takes a bare client code string rather than a request structure. A Nothing code throws on
    ''' Trim and returns the generic M2M summary failure.
    ''' </summary>
    Public Function GetLanviraM2MReportDetails(ByVal sClientCode As String) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim tblCombinedCurr As DataTable
            Dim objADO As New ClassLibrary.clsADO
            Dim stResponse As FuncResponse = New FuncResponse
            Dim stClientDetails As New stClientDetails
            objADO.BuildNewSQLCommand(g_SP_Proc_ALM_M2MSummary)

            ' The trimmed client code is the only input, so the summary covers one client at a
            ' time.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", sClientCode.Trim(), ParameterDirection.Input)
            tblCombinedCurr = objADO.GetDataTableFromSP(ConnectionString)

            stResponse.bStatus = False

            If Not IsNothing(tblCombinedCurr) Then
                If Not tblCombinedCurr.Rows.Count < 1 Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = tblCombinedCurr
                Else
                    stResponse.Msg = "No Data For M2M Summary Detail"
                End If
            Else
                stResponse.Msg = "Unable to get M2M Summary Detail"
            End If

            GetLanviraM2MReportDetails = stResponse

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process M2M Summary"}
        End Try
    End Function

    ''' <summary>
    ''' Picks one of three procedures from the exchange code and runs it with the same four filter
    ''' parameters. It labels every result message with the chosen segment name.
    ''' </summary>
    Public Function GetEVNOBEXReportData(ByVal stSendReq As stEVNOBEXDataRequest, ByVal sExch As String) As FuncResponse

        ' Declared outside the Try so the Catch can use the segment label in its failure message.
        ' The label holds whatever was set before the exception.
        Dim sLogDetails As String = ""

        Try
            Dim stRes As New FuncResponse
            Dim sSpName As String = ""

            ' sExch is trimmed before each comparison, so " CF " selects the combined procedure.
            ' For example, "F" sets the FNO procedure and the label "NSE FNO".
            If sExch.Trim() = "C" Then
                sSpName = g_SP_Proc_evnobex_CashReport
                sLogDetails = "NSE Cash"
            ElseIf sExch.Trim() = "F" Then
                sSpName = g_SP_Proc_evnobex_FnoReport
                sLogDetails = "NSE FNO"
            ElseIf sExch.Trim() = "CF" Then
                sSpName = g_SP_Proc_evnobex_CombinedReport
                sLogDetails = "Combined"
            End If

            stRes.bStatus = False
            Dim tblCashFNOReportDetails As DataTable
            Dim objADO As New ClassLibrary.clsADO

            objADO.BuildNewSQLCommand(sSpName)

            ' FilterType and TradedToday are sent as Int, and FilterOption and LoginID as trimmed
            ' VarChar. LoginID again stands in for @BranchCode.
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@FilterType", stSendReq.FilterType, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@FilterOption", stSendReq.FilterOption.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", stSendReq.LoginID.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@TradedToday", stSendReq.TradedToday, ParameterDirection.Input)

            ' All three procedures receive the same parameter set, so they must accept the same
            ' four parameter names.
            tblCashFNOReportDetails = objADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(tblCashFNOReportDetails) Then
                If Not tblCashFNOReportDetails.Rows.Count < 1 Then
                    stRes.bStatus = True
                    stRes.Msg = ""
                    stRes.oRetObject = tblCashFNOReportDetails
                Else
                    ' The label is joined into the message. For example, "CF" with zero rows gives
                    ' "No Data For Combined Report".
                    stRes.Msg = "No Data For " & sLogDetails.Trim() & " Report"
                End If
            Else
                stRes.Msg = "Unable to Get " & sLogDetails.Trim() & " Data"
            End If
            GetEVNOBEXReportData = stRes
        Catch ex As Exception
            ErrorLog(ex)
            ' Because sLogDetails lives outside the Try, a failure after the exchange choice still
            ' names the segment. For example, "C" gives "Failed to Process For NSE Cash Report".
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For " & sLogDetails.Trim() & " Report"}
        End Try
    End Function
End Class
