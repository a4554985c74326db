' Wraps a set of market-report stored procedures in FuncResponse results: client position history,
' open interest, circuit observation, client position, scrip-wise open interest, turnover,
' derivative trends, auto-save time and unusual volume stocks. Every method follows one path. It
' creates its own clsADO, names a procedure, adds any input parameters from the request structure,
' fetches a DataTable with ConnectionString, and then maps the outcome. A table with at least one
' row gives bStatus True, an empty Msg and the table in oRetObject. An empty table or no table
' gives bStatus False with a message, and an exception is logged through ErrorLog and turned into
' a False response. No command object is shared between methods, so calls need no particular
' order.
Imports ClassLibrary
Imports xHawkEyeStructures

Partial Public Class clsBusLogic
    Inherits clsLimit

    Public Function GetMCXClientPosnHistoryData(ByVal stScripReq As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim odt As DataTable
            Dim OClpost As ClassLibrary.clsADO
            ' Response starts as Nothing and is filled field by field below. Msg and oRetObject
            ' are set only on the branch that reaches them.
            Dim Response As ClassLibrary.mdlStructure.FuncResponse = Nothing
            Dim stClientDetails As xHawkEyeStructures.mdlStructures.stClientDetails = Nothing
            OClpost = New ClassLibrary.clsADO
            OClpost.BuildNewSQLCommand(mdlCommon.g_SP_Proc_ShowMCXClientPositionHISTORY)
            ' ClientCode and LoginID are trimmed before sending. If either is Nothing, Trim
            ' throws, control jumps to the Catch block and the caller gets the generic failure
            ' response instead of a "not found" one.
            OClpost.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stScripReq.ClientCode.Trim(), ParameterDirection.Input)
            OClpost.AddParameterToSQLCommand(SqlDbType.VarChar, "@DataDt", stScripReq.Expiry, ParameterDirection.Input)
            OClpost.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stScripReq.LoginID.Trim(), ParameterDirection.Input)
            ' A Nothing result and a table with no rows are told apart below, so the caller can
            ' tell "no table came back" from "no matching data".
            odt = OClpost.GetDataTableFromSP(ConnectionString)
            ' bStatus is forced False first, so both failure branches only need to set Msg. Only
            ' the row-count check switches it to True.
            Response.bStatus = False
            If Not IsNothing(odt) Then
                ' Example: a table with 0 rows gives bStatus False and the "Not found" message. A
                ' table with 1 or more rows is returned whole in oRetObject with an empty Msg.
                If odt.Rows.Count >= 1 Then
                    Response.bStatus = True
                    Response.Msg = ""
                    Response.oRetObject = odt
                Else
                    Response.Msg = " Client Position History Data Not found."
                End If
            Else
                Response.Msg = " Unable to get Client Position History Data."
            End If
            Return Response
        Catch ex As Exception
            ' Any exception thrown inside the Try is logged and replaced by a fresh response,
            ' including one from clsADO or from a Trim on Nothing. Callers never see the exception
            ' itself, only bStatus False and this message.
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Client Position History Data."}
        End Try
    End Function

    ' ------------------------------------------------106---------------------------------------------
    Public Function GetNCDEXClientPosnHistoryData(ByVal stScripReq As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim odt As DataTable
            Dim OClpost As ClassLibrary.clsADO
            Dim Response As ClassLibrary.mdlStructure.FuncResponse = Nothing
            Dim stClientDetails As xHawkEyeStructures.mdlStructures.stClientDetails = Nothing
            OClpost = New ClassLibrary.clsADO
            ' Runs the same procedure constant with the same three parameters and the same
            ' messages as GetMCXClientPosnHistoryData. For an identical request, both methods
            ' return identical results.
            OClpost.BuildNewSQLCommand(mdlCommon.g_SP_Proc_ShowMCXClientPositionHISTORY)
            OClpost.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stScripReq.ClientCode.Trim(), ParameterDirection.Input)
            OClpost.AddParameterToSQLCommand(SqlDbType.VarChar, "@DataDt", stScripReq.Expiry, ParameterDirection.Input)
            OClpost.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stScripReq.LoginID.Trim(), ParameterDirection.Input)
            odt = OClpost.GetDataTableFromSP(ConnectionString)
            ' Same three-way outcome as the MCX method: no table, empty table, or populated table.
            Response.bStatus = False
            If Not IsNothing(odt) Then
                If odt.Rows.Count >= 1 Then
                    Response.bStatus = True
                    Response.Msg = ""
                    Response.oRetObject = odt
                Else
                    Response.Msg = " Client Position History Data Not found."
                End If
            Else
                Response.Msg = " Unable to get Client Position History Data."
            End If
            Return Response
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Client Position History Data."}
        End Try
    End Function

    ' ----------------------------------------------116--------------------------------
    Public Function GetOpenInterestData() As ClassLibrary.mdlStructure.FuncResponse
        ' Takes no request data. The open interest procedure runs with no parameters, so the
        ' result depends only on the database state at the time of the call.
        Try
            Dim Response As ClassLibrary.mdlStructure.FuncResponse = Nothing
            Response.bStatus = False
            Dim OCLpost As New ClassLibrary.clsADO
            Dim dtOpeninterest As DataTable
            OCLpost.BuildNewSQLCommand(mdlCommon.g_SP_Proc_OpenInterest)
            dtOpeninterest = OCLpost.GetDataTableFromSP(ConnectionString)
            ' These messages have no leading space, unlike most others in this class. Callers that
            ' compare Msg text must match each method's exact string.
            If Not IsNothing(dtOpeninterest) Then
                If dtOpeninterest.Rows.Count >= 1 Then
                    Response.Msg = ""
                    Response.bStatus = True
                    Response.oRetObject = dtOpeninterest
                Else
                    Response.Msg = "No Data found for Open Interest "
                End If
            Else
                Response.Msg = "Unable to process for Open Interest"
            End If
            Return Response
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Request for Open Interest"}
        End Try
    End Function

    '-------------------------------- 2355 Open Interest Analysis --------------------------------------------
    Public Function GetOpenInterestAnalysisData(ByVal stSendReq As xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest) As ClassLibrary.mdlStructure.FuncResponse
        Dim strSql As String = ""
        Try
            Dim Response As ClassLibrary.mdlStructure.FuncResponse = Nothing
            Dim SpVar As String = ""
            ' The procedure name is copied into SpVar first. Passing SpVar to BuildNewSQLCommand
            ' behaves the same as passing the constant directly.
            SpVar = mdlCommon.g_SP_PROC_OpenInterestAnalysis
            Response.bStatus = False
            Dim osqlCommand As New ClassLibrary.clsADO
            osqlCommand.BuildNewSQLCommand(SpVar)
            ' Both LoginID and SymbolSeries are trimmed. If either is Nothing, the resulting
            ' exception is caught and reported with the "Failed to Process" message.
            osqlCommand.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stSendReq.LoginID.Trim(), ParameterDirection.Input)
            osqlCommand.AddParameterToSQLCommand(SqlDbType.VarChar, "@SymbolSeries", stSendReq.SymbolSeries.Trim(), ParameterDirection.Input)
            Dim odt As DataTable = osqlCommand.GetDataTableFromSP(ConnectionString)
            ' A populated table goes back whole. An empty one gives the "No Data" message and a
            ' missing one gives the "Unable" message, both with bStatus still False.
            If Not IsNothing(odt) Then
                If odt.Rows.Count >= 1 Then
                    Response.bStatus = True
                    Response.Msg = ""
                    Response.oRetObject = odt
                Else
                    Response.Msg = "No Data For Open Interest Report"
                End If
            Else
                Response.Msg = "Unable to Get Open Interest Data"
            End If
            Return Response
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process For Open Interest Report"}
        End Try
    End Function
    ' ------------------------------------------- circuit observation  Analysis ------------------------------------------

    Public Function GetCircuitObservationData(ByVal stScripReq As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim odt As DataTable
            Dim OClient As ClassLibrary.clsADO
            Dim Response As ClassLibrary.mdlStructure.FuncResponse = Nothing
            OClient = New ClassLibrary.clsADO
            OClient.BuildNewSQLCommand(mdlCommon.g_SP_PROC_CirCuit)
            ' Sends five Int parameters, with request fields mapped to procedure names as they
            ' stand: DataWithZero to @Myscrips, Filter to @BSE, iFromDate to @NSE, Filter1 to
            ' @Filter1 and percent to @percent. No string field is trimmed here, so this method
            ' has no Trim call that could throw.
            OClient.AddParameterToSQLCommand(SqlDbType.Int, "@Myscrips", stScripReq.DataWithZero, ParameterDirection.Input)
            OClient.AddParameterToSQLCommand(SqlDbType.Int, "@BSE", stScripReq.Filter, ParameterDirection.Input)
            OClient.AddParameterToSQLCommand(SqlDbType.Int, "@NSE", stScripReq.iFromDate, ParameterDirection.Input)
            OClient.AddParameterToSQLCommand(SqlDbType.Int, "@Filter1", stScripReq.Filter1, ParameterDirection.Input)
            OClient.AddParameterToSQLCommand(SqlDbType.Int, "@percent", stScripReq.percent, ParameterDirection.Input)
            odt = OClient.GetDataTableFromSP(ConnectionString)
            ' bStatus is set False after the table is fetched. The empty-table branch sets it
            ' False again, so every path but the populated one reports failure.
            Response.bStatus = False
            If Not IsNothing(odt) Then
                If odt.Rows.Count >= 1 Then
                    Response.bStatus = True
                    Response.Msg = ""
                    Response.oRetObject = odt
                Else
                    Response.bStatus = False
                    Response.Msg = " Circuit Observation Data Not found"
                End If
            Else
                Response.Msg = " Unable to get Circuit Observation Data"
            End If
            Return Response
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Circuit Observation Data"}
        End Try
    End Function

    ''' <summary>
    ''' Returns the summary circuit observation II rows for a login, filtered by iPriceBy,
    ''' CirCuitPerC, iLongShort and iHolding, all sent as Int. GetCircuitObservationIIDetails takes
    ''' the same request structure and the same filter fields, plus NSEScripCode.
    ''' </summary>
    Public Function GetCircuitObservationIIData(ByVal stCirObvII As xHawkEyeStructures.mdlStructures.stCircuitObservRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim odt As DataTable
            Dim OClient As ClassLibrary.clsADO
            Dim Response As ClassLibrary.mdlStructure.FuncResponse = Nothing
            OClient = New ClassLibrary.clsADO
            OClient.BuildNewSQLCommand(mdlCommon.g_SP_PROC_CirCuitObservationII)
            OClient.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stCirObvII.LoginID.Trim(), ParameterDirection.Input)
            OClient.AddParameterToSQLCommand(SqlDbType.Int, "@CircuitPerCBy", stCirObvII.iPriceBy, ParameterDirection.Input)
            ' Here @CirCuitPerC is sent as Int, while GetCircuitObservationIIDetails sends the
            ' same field as VarChar text. The two procedures therefore receive the same value in
            ' different SQL types.
            OClient.AddParameterToSQLCommand(SqlDbType.Int, "@CirCuitPerC", stCirObvII.CirCuitPerC, ParameterDirection.Input)
            OClient.AddParameterToSQLCommand(SqlDbType.Int, "@LongShort", stCirObvII.iLongShort, ParameterDirection.Input)
            OClient.AddParameterToSQLCommand(SqlDbType.Int, "@Holding", stCirObvII.iHolding, ParameterDirection.Input)
            odt = OClient.GetDataTableFromSP(ConnectionString)
            Response.bStatus = False
            ' The messages here are the same strings the details method uses. Msg alone does not
            ' tell a caller which of the two calls produced it.
            If Not IsNothing(odt) Then
                If odt.Rows.Count >= 1 Then
                    Response.bStatus = True
                    Response.Msg = ""
                    Response.oRetObject = odt
                Else
                    Response.bStatus = False
                    Response.Msg = " Circuit Observation II Data Not found"
                End If
            Else
                Response.Msg = " Unable to get Circuit Observation II Data"
            End If
            Return Response
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Circuit Observation II Data"}
        End Try
    End Function

    ''' <summary>
    ''' Returns detailed circuit observation II rows for one NSE scrip code, using the same filter
    ''' fields as GetCircuitObservationIIData. LoginID and NSEScripCode are trimmed, so a Nothing
    ''' value in either ends in the failure response.
    ''' </summary>
    Public Function GetCircuitObservationIIDetails(ByVal stCirObvII As xHawkEyeStructures.mdlStructures.stCircuitObservRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim odt As DataTable
            Dim OClient As ClassLibrary.clsADO
            Dim Response As ClassLibrary.mdlStructure.FuncResponse = Nothing
            OClient = New ClassLibrary.clsADO
            OClient.BuildNewSQLCommand(mdlCommon.g_SP_PROC_CirCuitObservationIIDetails)
            OClient.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stCirObvII.LoginID.Trim(), ParameterDirection.Input)
            OClient.AddParameterToSQLCommand(SqlDbType.VarChar, "@NSEScripCode", stCirObvII.NSEScripCode.Trim(), ParameterDirection.Input)
            ' CirCuitPerC is converted with CStr before it goes out as VarChar; for example, a
            ' value of 5 becomes "5". If the field holds a fraction, CStr formats it with the
            ' current culture, so the decimal separator depends on the machine's settings.
            OClient.AddParameterToSQLCommand(SqlDbType.VarChar, "@CirCuitPerC", CStr(stCirObvII.CirCuitPerC).Trim(), ParameterDirection.Input)
            OClient.AddParameterToSQLCommand(SqlDbType.Int, "@CircuitPerCBy", stCirObvII.iPriceBy, ParameterDirection.Input)
            OClient.AddParameterToSQLCommand(SqlDbType.Int, "@Holding", stCirObvII.iHolding, ParameterDirection.Input)
            OClient.AddParameterToSQLCommand(SqlDbType.Int, "@LongShort", stCirObvII.iLongShort, ParameterDirection.Input)
            ' The table is fetched only after all six parameters are attached. The outcome mapping
            ' below is the same as in the summary method.
            odt = OClient.GetDataTableFromSP(ConnectionString)
            Response.bStatus = False
            If Not IsNothing(odt) Then
                If odt.Rows.Count >= 1 Then
                    Response.bStatus = True
                    Response.Msg = ""
                    Response.oRetObject = odt
                Else
                    Response.bStatus = False
                    Response.Msg = " Circuit Observation II Data Not found"
                End If
            Else
                Response.Msg = " Unable to get Circuit Observation II Data"
            End If
            Return Response
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Circuit Observation II Data"}
        End Try
    End Function

    '------------------------------------------619-------- Dorlalix Client Position ---------------------------------------------------
    Public Function GetVenClientPosnData(ByVal stReq As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim odt As DataTable
            Dim OClpostV As ClassLibrary.clsADO
            Dim Response As ClassLibrary.mdlStructure.FuncResponse = Nothing
            OClpostV = New ClassLibrary.clsADO
            ' The procedure name is a literal string here rather than an mdlCommon constant.
            ' Renaming the procedure means editing this line.
            OClpostV.BuildNewSQLCommand("Proc_DorlalixClientPosition")
            OClpostV.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim(), ParameterDirection.Input)
            ' Only LoginID is trimmed. ClientCode and Series pass through as given, so surrounding
            ' spaces reach the procedure, and a Nothing value in them triggers no Trim exception.
            OClpostV.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stReq.ClientCode, ParameterDirection.Input)
            ' The request's Series field is what the procedure receives as @Seg.
            OClpostV.AddParameterToSQLCommand(SqlDbType.VarChar, "@Seg", stReq.Series, ParameterDirection.Input)
            odt = OClpostV.GetDataTableFromSP(ConnectionString)
            Response.bStatus = False
            ' Same outcome mapping as the other methods, with Dorlalix-specific messages.
            If Not IsNothing(odt) Then
                If odt.Rows.Count >= 1 Then
                    Response.bStatus = True
                    Response.Msg = ""
                    Response.oRetObject = odt
                Else
                    Response.bStatus = False
                    Response.Msg = " Dorlalix Client Position Data Not found"
                End If
            Else
                Response.Msg = " Unable to get Dorlalix Client Position Data"
            End If
            Return Response
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Dorlalix Client Position Data"}
        End Try
    End Function

    ' ------------------------------------------------- 626 Scrip Wise Open Interest start --------------------------------------

    Public Function GetScripWiseOpenInterestData(ByVal ReqStru As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim Response As ClassLibrary.mdlStructure.FuncResponse = Nothing
            ' bStatus is set False before any database work. It stays False on every path except a
            ' table with at least one row.
            Response.bStatus = False
            Dim OCLpost As New ClassLibrary.clsADO
            Dim dtScripWiseOpen As DataTable
            OCLpost.BuildNewSQLCommand(mdlCommon.g_SP_PROC_ScripWiseopenInterest)
            OCLpost.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim(), ParameterDirection.Input)
            ' Expiry goes out as BigInt here, while the history methods send the same Expiry field
            ' as VarChar @DataDt.
            OCLpost.AddParameterToSQLCommand(SqlDbType.BigInt, "@Expiry", ReqStru.Expiry, ParameterDirection.Input)
            OCLpost.AddParameterToSQLCommand(SqlDbType.Int, "@ContractType", ReqStru.DataWithZero, ParameterDirection.Input)
            ' DataWithZero is sent as @ContractType, and bSearchByDate as the Bit @ShowAll, where
            ' True becomes 1 and False becomes 0.
            OCLpost.AddParameterToSQLCommand(SqlDbType.Bit, "@ShowAll", ReqStru.bSearchByDate, ParameterDirection.Input)
            dtScripWiseOpen = OCLpost.GetDataTableFromSP(ConnectionString)
            ' The messages here have no leading space, matching GetOpenInterestData rather than
            ' the position methods.
            If Not IsNothing(dtScripWiseOpen) Then
                If dtScripWiseOpen.Rows.Count >= 1 Then
                    Response.bStatus = True
                    Response.Msg = ""
                    Response.oRetObject = dtScripWiseOpen
                Else
                    Response.Msg = "No Data For Scrip Wise Open Interest"
                End If
            Else
                Response.Msg = "Error to Get Scrip Wise Open Interest"
            End If
            Return Response
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process For Scrip Wise Open Interest"}
        End Try
    End Function

    ''' <summary>
    ''' Returns the per-scrip breakdown for one ScripName, using the same LoginID, Expiry,
    ''' ContractType and ShowAll mapping as GetScripWiseOpenInterestData. ScripName is trimmed, so
    ''' it must not be Nothing or the generic failure response comes back.
    ''' </summary>
    Public Function GetScripWiseOpenInterestDetailsData(ByVal ReqStru As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim odtScripWiseOpen As DataTable
            Dim OCLpost As ClassLibrary.clsADO
            Dim Response As ClassLibrary.mdlStructure.FuncResponse = Nothing
            OCLpost = New ClassLibrary.clsADO
            OCLpost.BuildNewSQLCommand(mdlCommon.g_SP_PROC_ScripWiseopenInterestDetails)
            OCLpost.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripName", ReqStru.ScripName.Trim(), ParameterDirection.Input)
            OCLpost.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim(), ParameterDirection.Input)
            OCLpost.AddParameterToSQLCommand(SqlDbType.BigInt, "@Expiry", ReqStru.Expiry, ParameterDirection.Input)
            OCLpost.AddParameterToSQLCommand(SqlDbType.Int, "@ContractType", ReqStru.DataWithZero, ParameterDirection.Input)
            OCLpost.AddParameterToSQLCommand(SqlDbType.Bit, "@ShowAll", ReqStru.bSearchByDate, ParameterDirection.Input)
            odtScripWiseOpen = OCLpost.GetDataTableFromSP(ConnectionString)
            ' bStatus is reset after the fetch. An empty table sets it False again, so only a
            ' populated table returns True.
            Response.bStatus = False
            If Not IsNothing(odtScripWiseOpen) Then
                If odtScripWiseOpen.Rows.Count >= 1 Then
                    Response.bStatus = True
                    Response.Msg = ""
                    Response.oRetObject = odtScripWiseOpen
                Else
                    Response.bStatus = False
                    Response.Msg = " No Scrip Wise Data Not found "
                End If
            Else
                Response.Msg = " Unable to Get Scrip Wise Data "
            End If
            Return Response
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process For Scrip Wise Open Interest Details"}
        End Try
    End Function

    '------------------------------------------- 627 Market turnOver Statistics Start-----------------------------------------------
    Public Function GetMarketTurnOverData(ByVal stClBODReq As xHawkEyeStructures.mdlStructures.stMktStatisicsRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim odtBOD As DataTable
            Dim OClClient As ClassLibrary.clsADO
            Dim Response As ClassLibrary.mdlStructure.FuncResponse = Nothing
            OClClient = New ClassLibrary.clsADO
            OClClient.BuildNewSQLCommand(mdlCommon.g_SP_PROC_MarketTurnOver)
            ' @LoginId is filled from InstrumentName, and iTrends goes out as the VarChar @Filter.
            ' The request structure is shared with the derivative trends and unusual volume
            ' methods, which send these fields under other parameter names.
            OClClient.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stClBODReq.InstrumentName.Trim(), ParameterDirection.Input)
            ' iTrends is declared VarChar here but TinyInt in GetDerivativeTrendsData, so the same
            ' number travels as text to one procedure and as a one-byte integer to the other.
            OClClient.AddParameterToSQLCommand(SqlDbType.VarChar, "@Filter", stClBODReq.iTrends, ParameterDirection.Input)
            odtBOD = OClClient.GetDataTableFromSP(ConnectionString)
            Response.bStatus = False
            ' A populated table is returned as-is in oRetObject. Otherwise Msg separates an empty
            ' result from a missing table.
            If Not IsNothing(odtBOD) Then
                If odtBOD.Rows.Count >= 1 Then
                    Response.bStatus = True
                    Response.Msg = ""
                    Response.oRetObject = odtBOD
                Else
                    Response.bStatus = False
                    Response.Msg = " Market TurnOver Data Not found"
                End If
            Else
                Response.Msg = " Unable to get Market TurnOver Data"
            End If
            Return Response
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Market TurnOver Data"}
        End Try
    End Function

    '-------------------------------------- 629 Derivative Trends Start ------------------------------------------
    Public Function GetDerivativeTrendsData(ByVal StMktReq As xHawkEyeStructures.mdlStructures.stMktStatisicsRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim odt As DataTable
            Dim OCLDerivativeTrend As ClassLibrary.clsADO
            Dim Response As ClassLibrary.mdlStructure.FuncResponse = Nothing
            OCLDerivativeTrend = New ClassLibrary.clsADO
            OCLDerivativeTrend.BuildNewSQLCommand(mdlCommon.g_SP_PROC_DerivativesTrends)
            ' InstrumentName is trimmed and sent as @Instrument. The request's iExpiry goes out as
            ' BigInt @Expiry.
            OCLDerivativeTrend.AddParameterToSQLCommand(SqlDbType.VarChar, "@Instrument", StMktReq.InstrumentName.Trim(), ParameterDirection.Input)
            OCLDerivativeTrend.AddParameterToSQLCommand(SqlDbType.BigInt, "@Expiry", StMktReq.iExpiry, ParameterDirection.Input)
            ' SQL Server TinyInt holds 0 to 255. An iTrends value outside that range cannot be
            ' stored in @Trends and fails when the command runs, ending in one of the failure
            ' responses.
            OCLDerivativeTrend.AddParameterToSQLCommand(SqlDbType.TinyInt, "@Trends", StMktReq.iTrends, ParameterDirection.Input)
            ' iNoOfRecords is passed through unchanged; how many rows come back is decided by the
            ' procedure.
            OCLDerivativeTrend.AddParameterToSQLCommand(SqlDbType.Int, "@NoOfRecords", StMktReq.iNoOfRecords, ParameterDirection.Input)
            odt = OCLDerivativeTrend.GetDataTableFromSP(ConnectionString)
            Response.bStatus = False
            If Not IsNothing(odt) Then
                If odt.Rows.Count >= 1 Then
                    Response.bStatus = True
                    Response.Msg = ""
                    Response.oRetObject = odt
                Else
                    Response.bStatus = False
                    Response.Msg = " Derivative Trends Data Not found"
                End If
            Else
                Response.Msg = " Unable to get Derivative Trends Data"
            End If
            Return Response
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Derivative Trends Data"}
        End Try
    End Function

    ''' <summary>
    ''' Fetches the auto-save time rows through a procedure that takes no parameters, mapping the
    ''' outcome the same way as the other methods in this class.
    ''' </summary>
    Public Function GetAutoSaveTimeData(ByVal StAutoSaveTime As xHawkEyeStructures.mdlStructures.GetAuoSaveTime) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim odt As DataTable
            Dim OCLAutoSave As ClassLibrary.clsADO
            Dim Response As ClassLibrary.mdlStructure.FuncResponse = Nothing
            OCLAutoSave = New ClassLibrary.clsADO
            OCLAutoSave.BuildNewSQLCommand(mdlCommon.g_SP_PROC_AutoSaveTime)
            odt = OCLAutoSave.GetDataTableFromSP(ConnectionString)
            Response.bStatus = False
            ' Any number of rows counts as success, and the whole table is handed back for the
            ' caller to read.
            If Not IsNothing(odt) Then
                If odt.Rows.Count >= 1 Then
                    Response.bStatus = True
                    Response.Msg = ""
                    Response.oRetObject = odt
                Else
                    Response.bStatus = False
                    Response.Msg = " Auto save time Data Not found"
                End If
            Else
                Response.Msg = " Unable to get auto save time Trends Data"
            End If
            Return Response
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process get auto save time Data"}
        End Try
    End Function

    '--------------------------------------- 631 Unusual Volume Stocks ------------------------------

    Public Function GetUnusualVolumeStocksData(ByVal StMktReq As xHawkEyeStructures.mdlStructures.stMktStatisicsRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim odt As DataTable
            Dim OCLUnusVoul As ClassLibrary.clsADO
            Dim Response As ClassLibrary.mdlStructure.FuncResponse = Nothing
            OCLUnusVoul = New ClassLibrary.clsADO
            OCLUnusVoul.BuildNewSQLCommand(mdlCommon.g_SP_PROC_UnusualVolumeStocks)
            ' Exchange and InstrumentName are trimmed. InstrumentName goes out as @GrpSeries and
            ' iExpiry as the BigInt @Volume, so callers must put the value meant for @Volume in
            ' iExpiry.
            OCLUnusVoul.AddParameterToSQLCommand(SqlDbType.VarChar, "@Exchange", StMktReq.Exchange.Trim(), ParameterDirection.Input)
            OCLUnusVoul.AddParameterToSQLCommand(SqlDbType.VarChar, "@GrpSeries", StMktReq.InstrumentName.Trim(), ParameterDirection.Input)
            OCLUnusVoul.AddParameterToSQLCommand(SqlDbType.BigInt, "@Volume", StMktReq.iExpiry, ParameterDirection.Input)
            ' iNoOfRecords is sent as Int @NoOfRecords, just as in GetDerivativeTrendsData, which
            ' reads the same request structure.
            OCLUnusVoul.AddParameterToSQLCommand(SqlDbType.Int, "@NoOfRecords", StMktReq.iNoOfRecords, ParameterDirection.Input)
            odt = OCLUnusVoul.GetDataTableFromSP(ConnectionString)
            Response.bStatus = False
            If Not IsNothing(odt) Then
                If odt.Rows.Count >= 1 Then
                    Response.bStatus = True
                    Response.Msg = ""
                    Response.oRetObject = odt
                Else
                    Response.bStatus = False
                    Response.Msg = " Unusual Volume Stocks Data Not found"
                End If
            Else
                Response.Msg = " Unable to get Unusual Volume Stocks Data"
            End If
            ' As in every method here, oRetObject holds the DataTable returned by the procedure,
            ' unchanged, and is left unset on both failure branches.
            Return Response
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Unusual Volume Stocks Data"}
        End Try
    End Function

End Class
