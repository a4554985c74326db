' Runs one stored procedure per call to fetch branch-wise commodity and currency summaries, client
' position data and arbitrage reports, and wraps each result in a FuncResponse. Every public
' function creates its own clsADO and names the procedure through a g_SP_ constant. It then adds
' input parameters taken from its arguments or request structure, calls GetDataTableFromSP against
' ConnectionString, and maps the outcome to bStatus, Msg and oRetObject. The functions share no
' state apart from ConnectionString and the inherited ErrorLog, so they can be called in any
' order. Callers must know the result shape: the three position functions return an
' stClientDetails holding the table, and the rest return the DataTable itself.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports ClassLibrary
Imports ClassLibrary.mdlStructure
Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeDataLayer.clsDatabaseConnection


Partial Public Class clsBusLogic
    Inherits clsLimit

#Region "    Public Functions    "
    ''' <summary>
    ''' Gets the commodity branch-wise summary for one segment and login. A non-empty table comes
    ''' back in oRetObject, an empty table gives a "not found" message, and a Nothing table gives an
    ''' "unable" message; bStatus is True only in the first case.
    ''' </summary>
    Public Function GetCommBranchWiseSummary(ByVal stClientData As ClientPosnRequest) As FuncResponse
        Dim sTempSQL As String = ""
        Try
            Dim dtGetRecordData As DataTable
            Dim adoFetchData As clsADO
            Dim fnResponse As New FuncResponse
            adoFetchData = New clsADO


            ' Segment and LoginID are trimmed before binding. If either field is Nothing, the Trim
            ' call throws, and the Catch below turns that into the generic failure response.
            adoFetchData.BuildNewSQLCommand(g_SP_PROC_CommBranchWiseSummary)
            adoFetchData.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stClientData.Segment.Trim, ParameterDirection.Input)
            adoFetchData.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClientData.LoginID.Trim, ParameterDirection.Input)

            dtGetRecordData = adoFetchData.GetDataTableFromSP(ConnectionString)

            ' bStatus is set to False before any branch, so the path where the table is Nothing
            ' returns False without depending on how FuncResponse defaults its fields.
            fnResponse.bStatus = False

            If (Not IsNothing(dtGetRecordData)) Then
                ' Success needs at least one row. For example, a procedure that returns a table
                ' with 0 rows gives bStatus False, the "Data Not found" message and no oRetObject,
                ' while a 3-row table gives bStatus True, an empty Msg and that same table.
                If (dtGetRecordData.Rows.Count >= 1) Then
                    fnResponse.bStatus = True
                    fnResponse.Msg = ""
                    fnResponse.oRetObject = dtGetRecordData
                Else
                    fnResponse.bStatus = False
                    fnResponse.Msg = "Comm Branch Wise  Summary Data Not found "
                End If
            Else
                ' This branch is kept apart from the empty-table case so callers can tell "no
                ' rows" from "no table at all" by Msg alone. bStatus stays False from the earlier
                ' assignment.
                fnResponse.Msg = " Unable to get Comm Branch Wise  Summary Data ."
            End If
            Return fnResponse
        Catch ex As Exception
            ' Any exception in building, binding or running the command is logged through
            ' ErrorLog. A new FuncResponse is returned, so nothing set on fnResponse before the
            ' failure reaches the caller.
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process Comm Branch Wise  Summary Data."}
        End Try
    End Function
    ''' <summary>
    ''' Currency counterpart of GetCommBranchWiseSummary that calls a different procedure. It also
    ''' passes the request's Filter, and its result mapping is the same.
    ''' </summary>
    Public Function GetCurrBranchWiseSummary(ByVal stClientData As ClientPosnRequest) As FuncResponse
        Dim sTempSQL As String = ""
        Try
            Dim dtGetRecordData As DataTable
            Dim adoFetchData As clsADO
            Dim fnResponse As New FuncResponse
            adoFetchData = New clsADO


            adoFetchData.BuildNewSQLCommand(g_SP_PROC_CurrBranchWiseSummary)
            adoFetchData.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stClientData.Segment.Trim, ParameterDirection.Input)
            adoFetchData.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClientData.LoginID.Trim, ParameterDirection.Input)
            ' Filter is bound as Int exactly as given, with no trimming or range check; whatever
            ' values the procedure accepts for it apply.
            adoFetchData.AddParameterToSQLCommand(SqlDbType.Int, "@Filter", stClientData.Filter, ParameterDirection.Input)

            dtGetRecordData = adoFetchData.GetDataTableFromSP(ConnectionString)

            fnResponse.bStatus = False

            If (Not IsNothing(dtGetRecordData)) Then
                If (dtGetRecordData.Rows.Count >= 1) Then
                    fnResponse.bStatus = True
                    fnResponse.Msg = ""
                    fnResponse.oRetObject = dtGetRecordData
                Else
                    fnResponse.bStatus = False
                    fnResponse.Msg = "Currency Branch Wise  Summary Data Not found "
                End If
            Else
                fnResponse.Msg = " Unable to get Currency Branch Wise  Summary Data ."
            End If
            Return fnResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process Comm Branch Wise  Summary Data."}
        End Try
    End Function

    ''' <summary>
    ''' Gets the commodity branch-wise summary details for one code within a segment. The request
    ''' type is stDealerIDRequest, and its result handling matches the summary functions.
    ''' </summary>
    Public Function GetCommBranchWiseSummaryDetails(ByVal stClientData As stDealerIDRequest) As FuncResponse
        Dim sTempSQL As String = ""
        Try
            Dim dtGetRecordData As DataTable
            Dim adoFetchData As clsADO
            Dim fnResponse As New FuncResponse
            adoFetchData = New clsADO


            adoFetchData.BuildNewSQLCommand(g_SP_PROC_CommBranchWiseSummaryDetail)
            adoFetchData.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stClientData.Segment.Trim, ParameterDirection.Input)
            ' The DealerID field of the request is what fills @ClientCode, so callers must put the
            ' code they want detailed into DealerID.
            adoFetchData.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stClientData.DealerID.Trim, ParameterDirection.Input)
            adoFetchData.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClientData.LoginID.Trim, ParameterDirection.Input)
            dtGetRecordData = adoFetchData.GetDataTableFromSP(ConnectionString)

            fnResponse.bStatus = False

            If (Not IsNothing(dtGetRecordData)) Then
                If (dtGetRecordData.Rows.Count >= 1) Then
                    fnResponse.bStatus = True
                    fnResponse.Msg = ""
                    fnResponse.oRetObject = dtGetRecordData
                Else
                    fnResponse.bStatus = False
                    fnResponse.Msg = "Comm Branch Wise  Summary  Details Data Not found "
                End If
            Else
                fnResponse.Msg = " Unable to get Comm Branch Wise  Summary  Details Data."
            End If
            Return fnResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process Comm Branch Wise  Summary  Details Data."}
        End Try

    End Function
    Public Function GetCurrBranchWiseSummaryDetails(ByVal stClientData As stDealerIDRequest) As FuncResponse
        Dim sTempSQL As String = ""
        Try
            Dim dtGetRecordData As DataTable
            Dim adoFetchData As clsADO
            Dim fnResponse As New FuncResponse
            adoFetchData = New clsADO


            adoFetchData.BuildNewSQLCommand(g_SP_PROC_CurrBranchWiseSummaryDetail)
            adoFetchData.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stClientData.Segment.Trim, ParameterDirection.Input)
            adoFetchData.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stClientData.DealerID.Trim, ParameterDirection.Input)
            adoFetchData.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClientData.LoginID.Trim, ParameterDirection.Input)
            ' @Filter here comes from DataWithZero, not from a Filter field as in
            ' GetCurrBranchWiseSummary.
            adoFetchData.AddParameterToSQLCommand(SqlDbType.Int, "@Filter", stClientData.DataWithZero, ParameterDirection.Input)

            dtGetRecordData = adoFetchData.GetDataTableFromSP(ConnectionString)

            fnResponse.bStatus = False

            If (Not IsNothing(dtGetRecordData)) Then
                If (dtGetRecordData.Rows.Count >= 1) Then
                    fnResponse.bStatus = True
                    fnResponse.Msg = ""
                    fnResponse.oRetObject = dtGetRecordData
                Else
                    fnResponse.bStatus = False
                    fnResponse.Msg = "Currency Branch Wise  Summary  Details Data Not found "
                End If
            Else
                fnResponse.Msg = " Unable to get Currency Branch Wise  Summary  Details Data."
            End If
            Return fnResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process Currency Branch Wise  Summary  Details Data."}
        End Try

    End Function

    ''' <summary>
    ''' Gets position rows for one client, segment, login and scrip from plain string arguments.
    ''' Unlike the summary functions, it places the table inside an stClientDetails before returning
    ''' it.
    ''' </summary>
    Public Function getClientFNOQTYPosition(ByVal sClientCode As String, ByVal sLoginID As String, ByVal sSegment As String, ByVal sScripname As String) As FuncResponse
        Try
            Dim dtGetRecordData As DataTable
            Dim adoFetchData As clsADO
            Dim fnResponse As New FuncResponse
            adoFetchData = New clsADO
            ' The stClientDetails is created up front but is filled and returned only when rows
            ' exist; on every other path oRetObject is left unset.
            Dim st As New stClientDetails

            adoFetchData.BuildNewSQLCommand(g_SP_Proc_ClientPositionData)
            adoFetchData.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", sClientCode.Trim, ParameterDirection.Input)
            ' @ISBod is always sent as 1 from this function, so callers cannot choose another
            ' value through it.
            adoFetchData.AddParameterToSQLCommand(SqlDbType.SmallInt, "@ISBod", 1, ParameterDirection.Input)
            adoFetchData.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", sSegment.Trim, ParameterDirection.Input)
            adoFetchData.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", sLoginID.Trim, ParameterDirection.Input)
            ' Each string argument is trimmed. A Nothing argument throws and ends in the "Failed
            ' to Process" response instead of reaching the procedure.
            adoFetchData.AddParameterToSQLCommand(SqlDbType.VarChar, "@Scripname", sScripname.Trim, ParameterDirection.Input)
            dtGetRecordData = adoFetchData.GetDataTableFromSP(ConnectionString)

            fnResponse.bStatus = False

            If (Not IsNothing(dtGetRecordData)) Then
                If (dtGetRecordData.Rows.Count >= 1) Then
                    fnResponse.bStatus = True
                    fnResponse.Msg = ""
                    ' Callers must cast oRetObject to stClientDetails and read dtClientData,
                    ' whereas the branch and arbitrage functions hand back the DataTable directly.
                    st.dtClientData = dtGetRecordData
                    fnResponse.oRetObject = st
                Else
                    ' The not-found branch sets no status itself and relies on the False assigned
                    ' above.
                    fnResponse.Msg = " No Client Position Details found "
                End If
            Else
                fnResponse.Msg = " Unable to get Client Position Details."
            End If
            Return fnResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Client Position details."}
        End Try
    End Function
    Public Function getClientMCXSXFNOQTYPosition(ByVal sClientCode As String, ByVal sLoginID As String, ByVal sSegment As String) As FuncResponse
        Try
            Dim dtGetRecordData As DataTable
            Dim adoFetchData As clsADO
            Dim fnResponse As New FuncResponse
            adoFetchData = New clsADO
            Dim st As New stClientDetails

            adoFetchData.BuildNewSQLCommand(g_SP_Proc_ClientPositionDataMCXSX)
            adoFetchData.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", sClientCode.Trim, ParameterDirection.Input)
            adoFetchData.AddParameterToSQLCommand(SqlDbType.SmallInt, "@ISBod", 1, ParameterDirection.Input)
            adoFetchData.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", sSegment.Trim, ParameterDirection.Input)
            adoFetchData.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", sLoginID.Trim, ParameterDirection.Input)
            dtGetRecordData = adoFetchData.GetDataTableFromSP(ConnectionString)

            fnResponse.bStatus = False

            If (Not IsNothing(dtGetRecordData)) Then
                If (dtGetRecordData.Rows.Count >= 1) Then
                    fnResponse.bStatus = True
                    fnResponse.Msg = ""
                    st.dtClientData = dtGetRecordData
                    fnResponse.oRetObject = st
                Else
                    fnResponse.Msg = " No Client Position Details found "
                End If
            Else
                fnResponse.Msg = " Unable to get Client Position Details."
            End If
            Return fnResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Client Position details."}
        End Try
    End Function
    ''' <summary>
    ''' Gets combined currency position data for one client and login. The table is returned inside
    ''' stClientDetails, as in the other position functions.
    ''' </summary>
    Public Function GetCurrCombinedClPositionData(stReq As ClientPosnRequest) As FuncResponse
        Dim sTempSQL As String = ""
        Try
            Dim dtGetRecordData As DataTable
            Dim adoFetchData As clsADO
            Dim fnResponse As New FuncResponse
            adoFetchData = New clsADO
            Dim st As New stClientDetails
            Dim pSPName As String = ""

            ' The procedure name goes through the local pSPName, but it is always this one
            ' constant, so only one procedure is ever called here.
            pSPName = g_SP_PROC_CurrCombinedClPosn

            adoFetchData.BuildNewSQLCommand(pSPName)
            ' Only ClientCode and LoginID are read from the request; its Segment and other fields
            ' are not sent.
            adoFetchData.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stReq.ClientCode.Trim, ParameterDirection.Input)
            adoFetchData.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)
            dtGetRecordData = adoFetchData.GetDataTableFromSP(ConnectionString)


            fnResponse.bStatus = False

            If (Not IsNothing(dtGetRecordData)) Then
                If (dtGetRecordData.Rows.Count >= 1) Then
                    fnResponse.bStatus = True
                    fnResponse.Msg = ""
                    st.dtClientData = dtGetRecordData
                    fnResponse.oRetObject = st
                Else
                    fnResponse.Msg = "Currency Commbined Client Position Data With BOD Not found "
                End If
            Else
                fnResponse.Msg = " Unable to get Currency Commbined Client Position Details."
            End If
            Return fnResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Currency Commbined Client Position details."}
        End Try
    End Function
    ''' <summary>
    ''' Gets the cash and F&amp;O arbitrage positions for one client code, its only input. Although
    ''' an stClientDetails is created, the result is the bare DataTable in oRetObject.
    ''' </summary>
    Public Function GetArbitrageCashFNOPosn(ByVal pClientCode As String) As FuncResponse
        Try
            Dim dtGetRecordData As DataTable
            Dim adoFetchData As clsADO
            Dim fnResponse As New FuncResponse
            adoFetchData = New clsADO
            Dim st As New stClientDetails
            Dim sSPName As String = ""

            sSPName = g_SP_Proc_ArbitrageCashFNOPosn

            adoFetchData.BuildNewSQLCommand(sSPName)
            ' The client code is trimmed, so a Nothing argument throws and is reported through the
            ' Catch.
            adoFetchData.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", pClientCode.Trim, ParameterDirection.Input)
            dtGetRecordData = adoFetchData.GetDataTableFromSP(ConnectionString)

            fnResponse.bStatus = False

            If (Not IsNothing(dtGetRecordData)) Then
                If (dtGetRecordData.Rows.Count >= 1) Then
                    fnResponse.bStatus = True
                    fnResponse.Msg = ""
                    fnResponse.oRetObject = dtGetRecordData
                Else
                    fnResponse.bStatus = False
                    fnResponse.Msg = " Cash FNO Data not Found."
                End If
            Else
                fnResponse.Msg = " Unable to get Client's Cash FNO Data."
            End If
            Return fnResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Client's Cash FNO Data."}
        End Try
    End Function
    ''' <summary>
    ''' Calls its procedure with no parameters at all, so every call asks for the same result set.
    ''' Rows come back as a bare DataTable under the usual rows/empty/Nothing mapping.
    ''' </summary>
    Public Function GetArbitrageAllSegmentPosn() As FuncResponse
        Try
            Dim dtGetRecordData As DataTable
            Dim adoFetchData As clsADO
            Dim fnResponse As New FuncResponse
            adoFetchData = New clsADO

            adoFetchData.BuildNewSQLCommand(g_SP_Proc_ArbitrageAllSegmentPosition)
            dtGetRecordData = adoFetchData.GetDataTableFromSP(ConnectionString)

            fnResponse.bStatus = False

            If (Not IsNothing(dtGetRecordData)) Then
                If (dtGetRecordData.Rows.Count >= 1) Then
                    fnResponse.bStatus = True
                    fnResponse.Msg = ""
                    fnResponse.oRetObject = dtGetRecordData
                Else
                    fnResponse.bStatus = False
                    fnResponse.Msg = "Segment wise Position Data not Found."
                End If
            Else
                fnResponse.Msg = " Unable to get Client's Cash FNO Data."
            End If
            Return fnResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Client's Cash FNO Data."}
        End Try
    End Function
    Public Function GetArbitrageReport1(stReq As ClientPosnRequest) As FuncResponse
        Try
            Dim dtGetRecordData As DataTable
            Dim adoFetchData As clsADO
            Dim fnResponse As New FuncResponse
            adoFetchData = New clsADO
            Dim st As New stClientDetails

            adoFetchData.BuildNewSQLCommand(g_SP_Proc_ArbitrageReportI)
            ' Segment and DealerID are bound without Trim, unlike most of this file, so any
            ' surrounding spaces in them reach the procedure unchanged. A Nothing value does not
            ' throw here.
            adoFetchData.AddParameterToSQLCommand(SqlDbType.VarChar, "@Seg", stReq.Segment, ParameterDirection.Input)
            adoFetchData.AddParameterToSQLCommand(SqlDbType.VarChar, "@DealerId", stReq.DealerID, ParameterDirection.Input)
            ' The request's Filter field is what fills @Perc, bound as Int.
            adoFetchData.AddParameterToSQLCommand(SqlDbType.Int, "@Perc", stReq.Filter, ParameterDirection.Input)
            dtGetRecordData = adoFetchData.GetDataTableFromSP(ConnectionString)

            fnResponse.bStatus = False

            If (Not IsNothing(dtGetRecordData)) Then
                If (dtGetRecordData.Rows.Count >= 1) Then
                    fnResponse.bStatus = True
                    fnResponse.Msg = ""
                    fnResponse.oRetObject = dtGetRecordData
                Else
                    fnResponse.bStatus = False
                    fnResponse.Msg = "No Data Found For ArbitRage Report I."
                End If
            Else
                fnResponse.Msg = " Unable to get Data For ArbitRage Report I."
            End If
            Return fnResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Error to get Data For ArbitRage Report I."}
        End Try
    End Function
    ''' <summary>
    ''' Gets the sector-wise Arbitrage Report I. The only parameter is a sector value, and the bare
    ''' DataTable is returned.
    ''' </summary>
    Public Function GetArbitrageReportISecWise(ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim dtGetRecordData As DataTable
            Dim adoFetchData As clsADO
            Dim fnResponse As New FuncResponse
            adoFetchData = New clsADO
            Dim st As New stClientDetails

            adoFetchData.BuildNewSQLCommand(g_SP_Proc_ArbitrageReportISecWise)
            ' DataWithZero is bound as SmallInt under @Sector. Any value outside the SmallInt
            ' range is left to ADO.NET to reject, and such a failure ends in the Catch response.
            adoFetchData.AddParameterToSQLCommand(SqlDbType.SmallInt, "@Sector", ReqStru.DataWithZero, ParameterDirection.Input)
            dtGetRecordData = adoFetchData.GetDataTableFromSP(ConnectionString)

            fnResponse.bStatus = False

            If (Not IsNothing(dtGetRecordData)) Then
                If (dtGetRecordData.Rows.Count >= 1) Then
                    fnResponse.bStatus = True
                    fnResponse.Msg = ""
                    fnResponse.oRetObject = dtGetRecordData
                Else
                    fnResponse.bStatus = False
                    fnResponse.Msg = "No Data Found For ArbitRage SectorWise Report."
                End If
            Else
                fnResponse.Msg = " Unable to get Data For ArbitRage SectorWise Report."
            End If
            Return fnResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Error to get Data For ArbitRage SectorWise Report."}
        End Try
    End Function

    Public Function GetArbitrageReport1DetailsData(st As ArbitrageDataRequest) As FuncResponse
        Try
            Dim dtGetRecordData As DataTable
            Dim adoFetchData As clsADO
            Dim fnResponse As New FuncResponse
            adoFetchData = New clsADO
            Dim stResult As New stClientDetails

            adoFetchData.BuildNewSQLCommand(g_SP_Proc_ArbitrageReportIDetails)
            adoFetchData.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", st.ClientCode.Trim, ParameterDirection.Input)
            adoFetchData.AddParameterToSQLCommand(SqlDbType.VarChar, "@DealerID", st.DealerId.Trim, ParameterDirection.Input)
            ' isParameterExists is a separate call made before the main procedure runs. It gets
            ' the same procedure name and connection string, and its answer decides whether @Seg
            ' is bound. An exception from it also lands in the Catch below.
            Dim bExistingParameter As Boolean = isParameterExists(g_SP_Proc_ArbitrageReportIDetails, "@Seg", ConnectionString)
            If bExistingParameter Then
                ' Segment is bound untrimmed here, while ClientCode and DealerId above are
                ' trimmed.
                adoFetchData.AddParameterToSQLCommand(SqlDbType.VarChar, "@Seg", st.Segment, ParameterDirection.Input)
            End If
            dtGetRecordData = adoFetchData.GetDataTableFromSP(ConnectionString)

            fnResponse.bStatus = False

            If (Not IsNothing(dtGetRecordData)) Then
                If (dtGetRecordData.Rows.Count >= 1) Then
                    fnResponse.bStatus = True
                    fnResponse.Msg = ""
                    fnResponse.oRetObject = dtGetRecordData
                Else
                    fnResponse.bStatus = False
                    fnResponse.Msg = "No Data Found For ArbitRage Report I details ."
                End If
            Else
                fnResponse.Msg = " Unable to get Data For ArbitRage Report I details ."
            End If
            Return fnResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Error to get Data For ArbitRage Report I details ."}
        End Try
    End Function
    Public Function GetArbitrageReportISecWiseDetailsData(st As ClientPositionDataRequest) As FuncResponse
        Try
            Dim dtGetRecordData As DataTable
            Dim adoFetchData As clsADO
            Dim fnResponse As New FuncResponse
            adoFetchData = New clsADO
            Dim stResult As New stClientDetails

            adoFetchData.BuildNewSQLCommand(g_SP_Proc_ArbitrageReportISecWiseDetails)
            adoFetchData.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", st.ClientCode.Trim, ParameterDirection.Input)
            ' The value bound to @Sector is read from the request's LoginID field and trimmed, so
            ' callers must put the sector into LoginID when building the
            ' ClientPositionDataRequest.
            adoFetchData.AddParameterToSQLCommand(SqlDbType.VarChar, "@Sector", st.LoginID.Trim, ParameterDirection.Input)
            dtGetRecordData = adoFetchData.GetDataTableFromSP(ConnectionString)

            fnResponse.bStatus = False

            If (Not IsNothing(dtGetRecordData)) Then
                If (dtGetRecordData.Rows.Count >= 1) Then
                    fnResponse.bStatus = True
                    fnResponse.Msg = ""
                    fnResponse.oRetObject = dtGetRecordData
                Else
                    fnResponse.bStatus = False
                    fnResponse.Msg = "No Data Found For ArbitRage Report I  SectorWise details ."
                End If
            Else
                fnResponse.Msg = " Unable to get Data For ArbitRage Report I SectorWise details ."
            End If
            Return fnResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Error to get Data For ArbitRage Report I SectorWise details ."}
        End Try
    End Function
    ''' <summary>
    ''' Gets Arbitrage Report II with no parameters and returns the bare DataTable under the usual
    ''' rows/empty/Nothing mapping.
    ''' </summary>
    Public Function GetArbitrageReport2() As FuncResponse
        Try
            Dim dtGetRecordData As DataTable
            Dim adoFetchData As clsADO
            Dim fnResponse As New FuncResponse
            adoFetchData = New clsADO
            Dim st As New stClientDetails

            adoFetchData.BuildNewSQLCommand(g_SP_PROC_ArbitrageReport2)
            dtGetRecordData = adoFetchData.GetDataTableFromSP(ConnectionString)

            fnResponse.bStatus = False

            If (Not IsNothing(dtGetRecordData)) Then
                If (dtGetRecordData.Rows.Count >= 1) Then
                    fnResponse.bStatus = True
                    fnResponse.Msg = ""
                    fnResponse.oRetObject = dtGetRecordData
                Else
                    fnResponse.bStatus = False
                    fnResponse.Msg = "No Data Found For ArbitRage Report II."
                End If
            Else
                fnResponse.Msg = " Unable to get Data For ArbitRage Report II."
            End If
            Return fnResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Error to get Data For ArbitRage Report II."}
        End Try
    End Function
    ''' <summary>
    ''' Gets the arbitrage report summary by calling g_SP_Proc_Globe_Basic with a single view
    ''' selector. The bare DataTable is returned.
    ''' </summary>
    Public Function GetArbitrageRep3Data(ByVal stClientData As ClientPosnRequest) As FuncResponse
        Dim sTempSQL As String = ""
        Try
            Dim dtGetRecordData As DataTable
            Dim adoFetchData As clsADO
            Dim fnResponse As New FuncResponse
            adoFetchData = New clsADO


            adoFetchData.BuildNewSQLCommand(g_SP_Proc_Globe_Basic)
            ' DataWithZero is bound here with VarChar type, whereas other functions in this file
            ' bind that field as Int or SmallInt, so its value reaches @iView as a string
            ' parameter.
            adoFetchData.AddParameterToSQLCommand(SqlDbType.VarChar, "@iView", stClientData.DataWithZero, ParameterDirection.Input)
            dtGetRecordData = adoFetchData.GetDataTableFromSP(ConnectionString)

            fnResponse.bStatus = False

            If (Not IsNothing(dtGetRecordData)) Then
                If (dtGetRecordData.Rows.Count >= 1) Then
                    fnResponse.bStatus = True
                    fnResponse.Msg = ""
                    fnResponse.oRetObject = dtGetRecordData
                Else
                    fnResponse.bStatus = False
                    ' Rows.Count of 0 lands here, with bStatus False and no table returned. A
                    ' Nothing result takes the else branch with the "Unable" message instead.
                    fnResponse.Msg = " No Arbitrage Report Summary Data Not found "
                End If
            Else
                fnResponse.Msg = " Unable to get Arbitrage Report Summary Data."
            End If
            Return fnResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Arbitrage Report Summary Data."}
        End Try
    End Function

#End Region

End Class
