' Fetches dashboard, client, trade, margin and position data from SQL Server and returns most
' results in a FuncResponse, whose bStatus, Msg and oRetObject carry the outcome, message text and
' payload. The constructor loads one connection string, and every query in the class reuses it.
' Each method creates its own clsADO, builds a stored-procedure command or a literal query, adds
' parameters, and maps a Nothing table, an empty table or a filled one to three outcomes. The CEO
' and RM loaders let iReport choose which procedures run, collect named tables in a DataSet and
' report through ByRef bProcessed. Every method catches its own exceptions.
Imports System.Data.SqlClient
Imports ClassLibrary
Imports xHawkEyeStructures
Imports xHawkEyeStructures.mdlStructures
Public Class ClsDashBoard

    ''' <summary>
    ''' Backing field for the connection string passed to every GetDataTableFromSP and GetDataTable
    ''' call in the class. The constructor fills it, and the public setter can replace it before any
    ''' query runs.
    ''' </summary>
    Private _ConnectionString As String
    Public Property ConnectionString() As String
        Get
            Return _ConnectionString
        End Get
        Set(ByVal value As String)
            _ConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the connection string through clsConnStr from the path held in g_sUDL_FILE_FULLPATH.
    ''' If that throws, the exception goes to ErrorLog and ConnectionString stays Nothing. The
    ''' object is still constructed, so every later query receives that Nothing value.
    ''' </summary>
    Sub New()
        Try
            Dim oclsConnStr As New clsConnStr
            ConnectionString = oclsConnStr.GetConnectionString(g_sUDL_FILE_FULLPATH)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs Proc_RM_ClientDet for one client and login, both trimmed. On rows, the bare DataTable
    ''' goes into oRetObject. A Nothing argument makes Trim throw NullReferenceException, and the
    ''' catch logs it and returns the fixed failure response, so callers never see the exception.
    ''' </summary>
    Public Function FetchClientDetails(ByVal sClientId As String, ByVal sLoginId As String) As FuncResponse
        Try
            Dim oFuncResponse As New FuncResponse
            ' bStatus starts False, so the two failure branches below only have to set Msg.
            oFuncResponse.bStatus = False
            Dim oclsADO As New clsADO
            oclsADO.BuildNewSQLCommand("Proc_RM_ClientDet")
            oclsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", sClientId.Trim, ParameterDirection.Input)
            oclsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", sLoginId.Trim, ParameterDirection.Input)
            Dim oDT As DataTable = oclsADO.GetDataTableFromSP(ConnectionString)
            If Not (IsNothing(oDT)) Then
                ' Not Rows.Count < 1 is the same test as Count >= 1. A table with zero rows falls
                ' to the Else and gets the not-found message, while a Nothing table gets the
                ' unable-to-get message.
                If Not oDT.Rows.Count < 1 Then
                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    oFuncResponse.oRetObject = oDT
                Else
                    oFuncResponse.Msg = "No Client Details found"
                End If
            Else
                oFuncResponse.Msg = "Unable to get Client Details"
            End If
            Return oFuncResponse

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Client Details Request"}
        End Try
    End Function

    Public Function FetchStockDetails(ByVal sClientId As String) As FuncResponse
        Try
            Dim oFuncResponse As New FuncResponse
            oFuncResponse.bStatus = False
            Dim oclsADO As New clsADO
            oclsADO.BuildNewSQLCommand("Proc_RM_StockDet")
            oclsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", sClientId.Trim, ParameterDirection.Input)
            Dim oDT As DataTable = oclsADO.GetDataTableFromSP(ConnectionString)
            If Not (IsNothing(oDT)) Then
                If Not oDT.Rows.Count < 1 Then
                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    oFuncResponse.oRetObject = oDT
                Else
                    oFuncResponse.Msg = "No Stock Details of the Client found"
                End If
            Else
                oFuncResponse.Msg = "Unable to get Stock Details of the Client"
            End If
            Return oFuncResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Error to get Stock Details of the Client"}
        End Try
    End Function

    Public Function FetIntraSummaryReport(ByVal sClientCode As String, ByVal sLoginID As String) As FuncResponse

        Try
            Dim oFuncResponse As New FuncResponse
            oFuncResponse.bStatus = False

            Dim oclsADO As New clsADO
            oclsADO.BuildNewSQLCommand(g_SP_Name_Proc_GetRiskyClientsDB)
            oclsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", sClientCode.Trim, ParameterDirection.Input)
            oclsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", sLoginID.Trim, ParameterDirection.Input)

            Dim oDT As DataTable = oclsADO.GetDataTableFromSP(ConnectionString)
            ' A Nothing table, zero rows and one or more rows give the three outcomes. Only the
            ' last case sets bStatus True and puts the DataTable in oRetObject.
            If Not IsNothing(oDT) Then
                If Not oDT.Rows.Count < 1 Then
                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    oFuncResponse.oRetObject = oDT

                Else
                    oFuncResponse.Msg = "No Intra Details of the Client found"
                End If

            Else
                oFuncResponse.Msg = "Unable to get Intra Details of the Client"
            End If
            Return oFuncResponse

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Intra Details of Client"}
        End Try

    End Function

    ''' <summary>
    ''' Runs Proc_CSSRM_TradeDet for a trimmed client code and login. Count &gt;= 1 here is
    ''' equivalent to the Not Count &lt; 1 test in the Fetch methods. The DataTable is returned as
    ''' the procedure produced it.
    ''' </summary>
    Public Function GetClientTrades(ByVal sClientcode As String, ByVal sLoginID As String) As FuncResponse
        Try
            Dim oFuncResponse As New FuncResponse
            oFuncResponse.bStatus = False

            Dim sCurName As String = ""

            Dim oclsADO As New clsADO
            oclsADO.BuildNewSQLCommand("Proc_CSSRM_TradeDet")
            oclsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", sClientcode.Trim, ParameterDirection.Input)

            oclsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", sLoginID.Trim, ParameterDirection.Input)

            Dim oDT As DataTable = oclsADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(oDT) Then
                If oDT.Rows.Count >= 1 Then
                    oFuncResponse.Msg = ""
                    oFuncResponse.bStatus = True
                    oFuncResponse.oRetObject = oDT
                Else
                    oFuncResponse.Msg = "No Trades Data of the Client found "
                End If
            Else
                oFuncResponse.Msg = "Unable to find Trades Data of the Client"
            End If

            Return oFuncResponse

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Trades Data Request"}
        End Try

    End Function

    ''' <summary>
    ''' Runs Proc_CSSRM_CurrencyTradesDetails with a trimmed segment added to the client and login.
    ''' Its three message texts are the same as those of GetClientTrades and GetCommodityTrades, so
    ''' Msg alone does not show which of these trade calls produced it.
    ''' </summary>
    Public Function GetCommTrades(ByVal sClientcode As String, ByVal sLoginID As String, ByVal sSeg As String) As FuncResponse
        Try
            Dim oFuncResponse As New FuncResponse
            oFuncResponse.bStatus = False

            Dim sCurName As String = ""

            Dim oclsADO As New clsADO
            oclsADO.BuildNewSQLCommand("Proc_CSSRM_CurrencyTradesDetails")
            oclsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", sClientcode.Trim, ParameterDirection.Input)
            oclsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", sLoginID.Trim, ParameterDirection.Input)
            oclsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", sSeg.Trim, ParameterDirection.Input)

            Dim oDT As DataTable = oclsADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(oDT) Then
                If oDT.Rows.Count >= 1 Then
                    oFuncResponse.Msg = ""
                    oFuncResponse.bStatus = True
                    oFuncResponse.oRetObject = oDT
                Else
                    oFuncResponse.Msg = "No Trades Data of the Client found "
                End If
            Else
                oFuncResponse.Msg = "Unable to find Trades Data of the Client"
            End If

            Return oFuncResponse

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Trades Data Request"}
        End Try

    End Function

    ''' <summary>
    ''' Same parameter list and outcome mapping as GetCommTrades, run against
    ''' Proc_CSSRM_CommodityTradesDetails. A change to one procedure's parameters needs the matching
    ''' AddParameterToSQLCommand lines here edited in the same way.
    ''' </summary>
    Public Function GetCommodityTrades(ByVal sClientcode As String, ByVal sLoginID As String, ByVal sSeg As String) As FuncResponse
        Try
            Dim oFuncResponse As New FuncResponse
            oFuncResponse.bStatus = False

            Dim sCurName As String = ""

            Dim oclsADO As New clsADO
            oclsADO.BuildNewSQLCommand("Proc_CSSRM_CommodityTradesDetails")
            oclsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", sClientcode.Trim, ParameterDirection.Input)
            oclsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", sLoginID.Trim, ParameterDirection.Input)
            oclsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", sSeg.Trim, ParameterDirection.Input)

            Dim oDT As DataTable = oclsADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(oDT) Then
                If oDT.Rows.Count >= 1 Then
                    oFuncResponse.Msg = ""
                    oFuncResponse.bStatus = True
                    oFuncResponse.oRetObject = oDT
                Else
                    oFuncResponse.Msg = "No Trades Data of the Client found "
                End If
            Else
                oFuncResponse.Msg = "Unable to find Trades Data of the Client"
            End If

            Return oFuncResponse

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Trades Data Request"}
        End Try

    End Function
    ''' <summary>
    ''' Runs Proc_DB_ClientPositionBod. On rows, the table is wrapped in an stClientDetails as
    ''' dtClientData instead of being placed in oRetObject directly. A caller must therefore cast
    ''' oRetObject to stClientDetails, not to DataTable as it would for the Fetch methods.
    ''' </summary>
    Public Function getClientData(ByVal Reqstru As clsDashBoardStructures.stClientRequest) As FuncResponse

        Try
            Dim oFuncResponse As New FuncResponse
            Dim oClsADO As New clsADO
            Dim stClntDtls As New mdlStructures.stClientDetails
            oClsADO.BuildNewSQLCommand("Proc_DB_ClientPositionBod")

            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", Reqstru.ClientCode.Trim, ParameterDirection.Input)

            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", Reqstru.LoginID.Trim, ParameterDirection.Input)

            ' Maps the report enum to a two-letter @ReportType value; for example,
            ' eDBClientReport.CO sends CO. Any enum value not listed matches no Case and leaves
            ' sTemp empty, so the procedure then receives an empty string.
            Dim sTemp As String = ""
            Select Case Reqstru.iReport
                Case clsDashBoardStructures.frmDashBoard.eDBClientReport.HL
                    sTemp = "HL"
                Case clsDashBoardStructures.frmDashBoard.eDBClientReport.CO
                    sTemp = "CO"
                Case clsDashBoardStructures.frmDashBoard.eDBClientReport.BN
                    sTemp = "BN"
                Case clsDashBoardStructures.frmDashBoard.eDBClientReport.PL
                    sTemp = "PL"
            End Select
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ReportType", sTemp, ParameterDirection.Input)
            Dim dt As DataTable = oClsADO.GetDataTableFromSP(ConnectionString)
            ' bStatus is set False only after the query has run. If anything before this point
            ' throws, the catch builds its own failed response, so the earlier unset state is
            ' never returned.
            oFuncResponse.bStatus = False

            If Not IsNothing(dt) Then
                If (dt.Rows.Count > 0) Then
                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    stClntDtls.dtClientData = dt
                    oFuncResponse.oRetObject = stClntDtls
                Else
                    oFuncResponse.bStatus = False
                    oFuncResponse.Msg = "No  Client position BOD Data found "
                End If
            Else
                oFuncResponse.Msg = " Unable to get  Client position BOD Data Details."
            End If

            Return oFuncResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Error to get  Client position BOD Data."}
        End Try

    End Function
    ''' <summary>
    ''' Reads span and exposure margin per scrip with a literal SELECT run through
    ''' clsADO.GetDataTable rather than a stored procedure. oFuncResponse is declared outside the
    ''' Try, so the single Return at the end serves the success, empty and exception paths alike.
    ''' </summary>
    Public Function GetClientMargin(ByVal sClientCode As String) As FuncResponse
        Dim oFuncResponse As New FuncResponse
        Try

            Dim oClsADO As New clsADO
            ' Single quotes in the trimmed code are doubled so the value stays inside the SQL
            ' string literal; for example, AB'1 becomes 'AB''1'. WITH (NOLOCK) reads without
            ' taking shared locks, so rows still being written by other transactions may appear in
            ' the result.
            Dim sSQL As String = "SELECT ScripName,SpanMgn,ExposureMgn FROM SpanExposureMgn WITH (NOLOCK) WHERE ClientCode ='" & Replace(sClientCode.Trim, "'", "''") & "' "
            Dim oDT As DataTable = oClsADO.GetDataTable(sSQL, ConnectionString)
            If Not IsNothing(oDT) Then
                If (oDT.Rows.Count > 0) Then
                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    oFuncResponse.oRetObject = oDT
                Else
                    oFuncResponse.Msg = "No Margin Detail of the Client found "
                End If
            Else
                oFuncResponse.Msg = "Unable to find Margin Details of the Client"
            End If
        Catch ex As Exception
            oFuncResponse.bStatus = False
            oFuncResponse.Msg = "Error to find Margin Details of the Client"
        End Try
        Return oFuncResponse
    End Function

    ''' <summary>
    ''' Reads BaseCapital from every row of Details, because the query has no WHERE clause. ISNULL
    ''' turns a NULL column into 0, so a row with no capital yields 0 rather than DBNull. The whole
    ''' DataTable is returned, with one row per Details row.
    ''' </summary>
    Public Function GetBaseCap() As FuncResponse
        Dim oFuncResponse As New FuncResponse
        Try
            Dim oClsADO As New clsADO
            Dim sSQL As String = "SELECT ISNULL(BaseCapital,0) BaseCapital  FROM Details WITH (NOLOCK)"
            Dim oDT As DataTable = oClsADO.GetDataTable(sSQL, ConnectionString)
            If Not IsNothing(oDT) Then
                If (oDT.Rows.Count > 0) Then
                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    oFuncResponse.oRetObject = oDT
                Else
                    oFuncResponse.Msg = "BaseCapital not found"
                End If
            Else
                oFuncResponse.Msg = "Unable to get BaseCaptial"
            End If
        Catch ex As Exception
            oFuncResponse.bStatus = False
            oFuncResponse.Msg = "Error to find BaseCapital"
        End Try
        Return oFuncResponse
    End Function
    ''' <summary>
    ''' Same as GetBaseCap, but it reads the BaseCapital table filtered by segment. Quotes in
    ''' sSegment are doubled as in GetClientMargin, but the value is used untrimmed. Zero matching
    ''' rows produce the message BaseCapital not found with bStatus False.
    ''' </summary>
    Public Function GetBaseCapNew(ByVal sSegment As String) As FuncResponse
        Dim oFuncResponse As New FuncResponse
        Try
            Dim oClsADO As New clsADO
            Dim sSQL As String = "SELECT ISNULL(BaseCapital,0) BaseCapital  FROM BaseCapital WITH (NOLOCK) Where Segment = '" & Replace(sSegment, "'", "''") & "'"
            Dim oDT As DataTable = oClsADO.GetDataTable(sSQL, ConnectionString)
            If Not IsNothing(oDT) Then
                If (oDT.Rows.Count > 0) Then
                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    oFuncResponse.oRetObject = oDT
                Else
                    oFuncResponse.Msg = "BaseCapital not found"
                End If
            Else
                oFuncResponse.Msg = "Unable to get BaseCaptial"
            End If
        Catch ex As Exception
            oFuncResponse.bStatus = False
            oFuncResponse.Msg = "Error to find BaseCapital"
        End Try
        Return oFuncResponse
    End Function

    ''' <summary>
    ''' Loads segment-level CEO tiles into one DataSet. An iReport of 0 runs all four blocks, and
    ''' any other value runs only the block whose code matches (1, 33, 2 or 32). One clsADO is
    ''' reused: each block rebuilds its command, then GetDataTbl executes it and adds the table
    ''' under the given name.
    ''' </summary>
    Public Function GetDashBoardCEOLoadDataSeg(ByVal stCDBLoadReq As clsDashBoardStructures.DataReqStruct, ByRef bProcessed As Boolean) As FuncResponse
        Dim oFuncResponse As New FuncResponse
        Try

            oFuncResponse.bStatus = False

            Dim oClsADO As New clsADO
            Dim ds As New DataSet
            ' bProcessed is reset so that it reports True only when some block's code matched,
            ' whatever the query results were.
            bProcessed = False

            If stCDBLoadReq.iReport = 1 Or stCDBLoadReq.iReport = 0 Then
                bProcessed = True
                oClsADO.BuildNewSQLCommand("Proc_CDB_TotalTO")
                ' GetDataTbl returns a new FuncResponse, which replaces oFuncResponse each time.
                ' The final bStatus and Msg therefore describe only the last block that ran, while
                ' ds keeps every table that had rows. For example, with iReport 0, if three blocks
                ' return rows but TotalMgn is empty, the result is bStatus False with Msg Total
                ' Margin not found, and ds holds three tables.
                oFuncResponse = GetDataTbl(oClsADO, ds, "Turnover", "Turnover Details")
            End If
            If stCDBLoadReq.iReport = 33 Or stCDBLoadReq.iReport = 0 Then
                bProcessed = True
                oClsADO.BuildNewSQLCommand("Proc_CDB_TotalTO_OtherSeg")
                oFuncResponse = GetDataTbl(oClsADO, ds, "TurnoverOtherSeg", "Turnover Details(Other Seg)")
            End If
            If stCDBLoadReq.iReport = 2 Or stCDBLoadReq.iReport = 0 Then
                bProcessed = True
                oClsADO.BuildNewSQLCommand("Proc_CDB_ActTraders")
                oFuncResponse = GetDataTbl(oClsADO, ds, "ActiveTraders", "Active traders")
            End If
            If stCDBLoadReq.iReport = 32 Or stCDBLoadReq.iReport = 0 Then
                bProcessed = True
                oClsADO.BuildNewSQLCommand("Proc_CDB_TotSpanExp")
                oFuncResponse = GetDataTbl(oClsADO, ds, "TotalMgn", "Total Margin")
            End If

            ' An iReport that matches no block, such as 5, leaves bProcessed False and returns an
            ' empty DataSet with the initial bStatus False and no message.
            oFuncResponse.oRetObject = ds
            Return oFuncResponse
        Catch ex As Exception
            ErrorLog(ex)
            oFuncResponse.bStatus = False
            oFuncResponse.Msg = "Failed to Process request"
            Return oFuncResponse
        End Try
    End Function

    ''' <summary>
    ''' Turnover runs only for iReport 1 or 0, but the total-margin query runs for every request.
    ''' Unlike the older segment loader, the final status is derived from ds: if any table was
    ''' added, the call counts as a success.
    ''' </summary>
    Public Function GetDashBoardCEOLoadDataSegNew(ByVal stCDBLoadReq As clsDashBoardStructures.DataReqStruct, ByRef bProcessed As Boolean) As FuncResponse
        Dim oFuncResponse As New FuncResponse
        Try

            oFuncResponse.bStatus = False

            Dim oClsADO As New clsADO
            Dim ds As New DataSet
            bProcessed = False

            If stCDBLoadReq.iReport = 1 Or stCDBLoadReq.iReport = 0 Then
                bProcessed = True
                oClsADO.BuildNewSQLCommand("Proc_CDB_TotalTONew")
                oFuncResponse = GetDataTbl(oClsADO, ds, "Turnover", "Turnover Details")
            End If
            ' For iReport 0 the @Segment parameter is TD, sent as Char. Any other iReport sends
            ' StrValue1 trimmed, so a Nothing StrValue1 makes Trim throw here and the catch
            ' returns Failed to Process request.
            oClsADO.BuildNewSQLCommand("Proc_CDB_TotSpanExpNew")
            If stCDBLoadReq.iReport = 0 Then
                oClsADO.AddParameterToSQLCommand(SqlDbType.Char, "@Segment", "TD", ParameterDirection.Input)
            Else
                oClsADO.AddParameterToSQLCommand(SqlDbType.Char, "@Segment", stCDBLoadReq.StrValue1.Trim, ParameterDirection.Input)
            End If

            oFuncResponse = GetDataTbl(oClsADO, ds, "TotalMgn", "Total Margin")
            oFuncResponse.oRetObject = ds
            ' For example, iReport 1 with turnover rows and an empty margin result leaves Msg as
            ' Total Margin not found, from the last GetDataTbl. Because ds still holds the
            ' Turnover table, bStatus and bProcessed both become True.
            If ds.Tables.Count > 0 Then
                bProcessed = True
                oFuncResponse.bStatus = True
            End If

            Return oFuncResponse
        Catch ex As Exception
            ErrorLog(ex)
            oFuncResponse.bStatus = False
            oFuncResponse.Msg = "Failed to Process request"
            Return oFuncResponse
        End Try
    End Function

    ''' <summary>
    ''' Loads scrip-level CEO tiles. iReport 0 runs all four blocks, and a non-zero value runs only
    ''' the blocks whose codes match. Each block rebuilds the command on the shared clsADO and adds
    ''' its table to ds through GetDataTbl.
    ''' </summary>
    Public Function GetDashBoardCEOLoadDataScrip(ByVal stCDBLoadReq As clsDashBoardStructures.DataReqStruct, ByRef bProcessed As Boolean) As FuncResponse
        Dim oFuncResponse As New FuncResponse
        Try

            oFuncResponse.bStatus = False

            Dim oClsADO As New clsADO
            Dim ds As New DataSet
            bProcessed = False


            ' The top-scrips block runs for iReport 0 and for every value from 3 through 10; any
            ' other code skips it.
            If stCDBLoadReq.iReport = 3 Or stCDBLoadReq.iReport = 0 Or stCDBLoadReq.iReport = 5 Or stCDBLoadReq.iReport = 4 Or stCDBLoadReq.iReport = 6 Or stCDBLoadReq.iReport = 7 Or stCDBLoadReq.iReport = 8 Or stCDBLoadReq.iReport = 9 Or stCDBLoadReq.iReport = 10 Then
                bProcessed = True
                Dim sSeg As String = ""
                ' A blank or all-space StrValue1 falls back to segment TN. Otherwise the trimmed
                ' value is sent as Char, and a Nothing StrValue1 throws into the catch.
                If stCDBLoadReq.StrValue1.Trim = "" Or stCDBLoadReq.StrValue1.Trim = "" Then
                    sSeg = "TN"
                Else
                    sSeg = stCDBLoadReq.StrValue1.Trim
                End If
                oClsADO.BuildNewSQLCommand("Proc_CDB_TopScrips")
                oClsADO.AddParameterToSQLCommand(SqlDbType.Char, "@Seg", sSeg, ParameterDirection.Input)
                oFuncResponse = GetDataTbl(oClsADO, ds, "TopScrip", "Top Scrips")
            End If

            ' Codes 25, 27 and 28 each add one more table (TopMgnScripWise, MktPosition and
            ' PositionLot), and only 0 runs all of them together.
            If stCDBLoadReq.iReport = 25 Or stCDBLoadReq.iReport = 0 Then
                bProcessed = True
                oClsADO.BuildNewSQLCommand("Proc_CDB_ScripWiseMgn")
                oFuncResponse = GetDataTbl(oClsADO, ds, "TopMgnScripWise", "Top Margin")
            End If
            If stCDBLoadReq.iReport = 27 Or stCDBLoadReq.iReport = 0 Then
                bProcessed = True
                oClsADO.BuildNewSQLCommand("Proc_CDB_MWPL")
                oFuncResponse = GetDataTbl(oClsADO, ds, "MktPosition", "Market Position")
            End If

            If stCDBLoadReq.iReport = 28 Or stCDBLoadReq.iReport = 0 Then
                bProcessed = True

                oClsADO.BuildNewSQLCommand("Proc_CDBLongShort")
                ' The same StrValue1 that chose the top-scrip segment is sent here as @OpType, and
                ' the TN default does not apply because it lives only in sSeg. @ScripClient is the
                ' fixed text ScripCodeNSE, whereas the client loader sends ClientCode to the same
                ' procedure.
                oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@OpType", stCDBLoadReq.StrValue1.Trim, ParameterDirection.Input)
                oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripClient", "ScripCodeNSE", ParameterDirection.Input)

                oFuncResponse = GetDataTbl(oClsADO, ds, "PositionLot", "Position in Lots")
            End If

            ' As in the segment loader, bStatus and Msg come from the last GetDataTbl that ran,
            ' while ds holds every table that returned rows.
            oFuncResponse.oRetObject = ds
            Return oFuncResponse
        Catch ex As Exception
            ErrorLog(ex)
            oFuncResponse.bStatus = False
            oFuncResponse.Msg = "Failed to Process request"
            Return oFuncResponse
        End Try
    End Function

    Public Function GetDashBoardCEOLoadDataScripNew(ByVal stCDBLoadReq As clsDashBoardStructures.DataReqStruct, ByRef bProcessed As Boolean) As FuncResponse
        Dim btemp As Boolean = True
        Dim oFuncResponse As New FuncResponse
        Try

            oFuncResponse.bStatus = False

            Dim oClsADO As New clsADO
            Dim ds As New DataSet
            bProcessed = False


            Dim sSeg As String = stCDBLoadReq.StrValue1.Trim

            oClsADO.BuildNewSQLCommand("Proc_CDB_TopScripsNew")
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Seg", stCDBLoadReq.StrValue1.Trim, ParameterDirection.Input)
            oFuncResponse = GetDataTbl(oClsADO, ds, "TopScrip", "Top Scrips")


            oClsADO.BuildNewSQLCommand("Proc_CDB_ScripWiseMgnNew")
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Seg", stCDBLoadReq.StrValue1.Trim, ParameterDirection.Input)
            ' Each GetDataTbl replaces oFuncResponse, so the Msg returned is the one from the
            ' market-position step, even when an earlier step found nothing.
            oFuncResponse = GetDataTbl(oClsADO, ds, "TopMgnScripWise", "Top Margin")

            oClsADO.BuildNewSQLCommand("Proc_CDB_MWPLNew")
            oFuncResponse = GetDataTbl(oClsADO, ds, "MktPosition", "Market Position")

            oFuncResponse.oRetObject = ds
            ' btemp stays True throughout, so bProcessed ends up equal to bStatus, which is True
            ' when at least one of the three tables had rows. For example, if only market position
            ' returns rows, both values are still True.
            If ds.Tables.Count > 0 Then
                bProcessed = True
                oFuncResponse.bStatus = True
            End If
            bProcessed = btemp And oFuncResponse.bStatus
            Return oFuncResponse
        Catch ex As Exception
            ErrorLog(ex)
            oFuncResponse.bStatus = False
            oFuncResponse.Msg = "Failed to Process request"
            Return oFuncResponse
        End Try
    End Function

    ''' <summary>
    ''' Runs Proc_RM_TopScripsNew for one segment and wraps the rows in
    ''' stClientDetails.dtClientData, as getClientData does. Calling ToString on a Nothing sSeg
    ''' throws, and the catch turns that into the fixed error response.
    ''' </summary>
    Public Function GetRMDashBoardLoadDataScripNew(ByVal sSeg As String) As FuncResponse

        Try
            Dim oClsADO As New clsADO
            Dim oFuncResp As New FuncResponse
            Dim stClntDtls As New mdlStructures.stClientDetails
            oClsADO.BuildNewSQLCommand("Proc_RM_TopScripsNew")
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Seg", sSeg.ToString.Trim, ParameterDirection.Input)
            Dim dt As DataTable = oClsADO.GetDataTableFromSP(ConnectionString)
            oFuncResp.bStatus = False

            If Not IsNothing(dt) Then
                If (dt.Rows.Count > 0) Then
                    oFuncResp.bStatus = True
                    oFuncResp.Msg = ""
                    stClntDtls.dtClientData = dt
                    oFuncResp.oRetObject = stClntDtls
                Else
                    oFuncResp.bStatus = False
                    oFuncResp.Msg = "Top Debit Clients Data Not found "
                End If
            Else
                oFuncResp.Msg = " Unable to Get Top Debit Clients Data "
            End If

            Return oFuncResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Error to Get Debit Clients Data "}
        End Try
    End Function

    ''' <summary>
    ''' Loads client-level CEO tiles without using GetDataTbl. Each block writes into the same
    ''' oFuncResponse, setting bStatus True when it finds rows and never back to False, while each
    ''' block overwrites Msg. For example, with iReport 0, if the first three tables have rows and
    ''' PositionLotCW is empty, the result is bStatus True with Msg No clientwise Position in Lots
    ''' found.
    ''' </summary>
    Public Function GetDashBoardCEOLoadDataClient(ByVal stCDBLoadReq As clsDashBoardStructures.DataReqStruct, ByRef bProcessed As Boolean) As FuncResponse
        Dim oFuncResponse As New FuncResponse
        Try

            oFuncResponse.bStatus = False

            Dim oClsADO As New clsADO
            Dim ds As New DataSet
            bProcessed = False
            ' Top M2M runs for iReport 12 or 0, and its table is stored as TopM2M.
            If stCDBLoadReq.iReport = 12 Or stCDBLoadReq.iReport = 0 Then
                bProcessed = True
                oClsADO.BuildNewSQLCommand("Proc_CDBProfitLoss")
                Dim dtM2M As DataTable
                ' With a blank StrValue1, @Segment defaults to OA and @IsLoss to 0. Otherwise both
                ' come from the request: StrValue1 trimmed and iVal2.
                If stCDBLoadReq.StrValue1.Trim = "" Or stCDBLoadReq.StrValue1.Trim = "" Then
                    oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", "OA", ParameterDirection.Input)
                    oClsADO.AddParameterToSQLCommand(SqlDbType.Int, "@IsLoss", 0, ParameterDirection.Input)
                Else
                    oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stCDBLoadReq.StrValue1.Trim, ParameterDirection.Input)
                    oClsADO.AddParameterToSQLCommand(SqlDbType.Int, "@IsLoss", stCDBLoadReq.iVal2, ParameterDirection.Input)
                End If

                dtM2M = oClsADO.GetDataTableFromSP(ConnectionString)

                If Not IsNothing(dtM2M) Then
                    If dtM2M.Rows.Count > 0 Then
                        oFuncResponse.bStatus = True
                        oFuncResponse.Msg = ""
                        dtM2M.TableName = "TopM2M"
                        ds.Tables.Add(dtM2M)
                    Else
                        oFuncResponse.Msg = "No Top M2M Details found"
                    End If
                Else
                    oFuncResponse.Msg = "Unable to find Top M2M Details"
                End If

            End If

            ' Client-wise margin runs for iReport 0, 21, 4 and 6 through 10, but not 5. Codes 4
            ' and 6 through 10 also trigger the top-scrips block of GetDashBoardCEOLoadDataScrip.
            If stCDBLoadReq.iReport = 21 Or stCDBLoadReq.iReport = 0 Or stCDBLoadReq.iReport = 4 Or stCDBLoadReq.iReport = 6 Or stCDBLoadReq.iReport = 7 Or stCDBLoadReq.iReport = 9 Or stCDBLoadReq.iReport = 8 Or stCDBLoadReq.iReport = 10 Then
                bProcessed = True
                Dim sSeg As String = ""
                If stCDBLoadReq.StrValue1.Trim = "" Or stCDBLoadReq.StrValue1.Trim = "" Then
                    sSeg = "TD"
                    ' The default stays in sSeg, so the later blocks of this same call still read
                    ' the StrValue1 that the caller passed.
                Else
                    sSeg = stCDBLoadReq.StrValue1.Trim
                End If

                ' The shared clsADO gets a new command here, and only @Seg is added to it; its
                ' value defaults to TD when StrValue1 is blank.
                oClsADO.BuildNewSQLCommand("Proc_CDB_ClientWiseMgn")
                oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Seg", sSeg, ParameterDirection.Input)

                Dim dtMgn As DataTable
                dtMgn = oClsADO.GetDataTableFromSP(ConnectionString)

                If Not IsNothing(dtMgn) Then
                    If dtMgn.Rows.Count > 0 Then
                        oFuncResponse.bStatus = True
                        oFuncResponse.Msg = ""
                        dtMgn.TableName = "TopMgn"
                        ds.Tables.Add(dtMgn)
                    Else
                        oFuncResponse.Msg = "No Top Margin found"
                    End If
                Else
                    oFuncResponse.Msg = "Unable to find Top Margin"
                End If

            End If
            If stCDBLoadReq.iReport = 26 Or stCDBLoadReq.iReport = 0 Then
                bProcessed = True
                Dim sBrCode As String = ""
                sBrCode = stCDBLoadReq.StrValue1.Trim
                oClsADO.BuildNewSQLCommand("Proc_CDBProfitLossBrWise")

                ' @Segment is always OA in this block. StrValue1 only decides whether @IsLoss is 0
                ' (when blank) or iVal2.
                oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", "OA", ParameterDirection.Input)

                Dim dtM2M As DataTable
                If stCDBLoadReq.StrValue1.Trim = "" Or stCDBLoadReq.StrValue1.Trim = "" Then

                    oClsADO.AddParameterToSQLCommand(SqlDbType.Int, "@IsLoss", 0, ParameterDirection.Input)
                Else

                    oClsADO.AddParameterToSQLCommand(SqlDbType.Int, "@IsLoss", stCDBLoadReq.iVal2, ParameterDirection.Input)

                End If
                dtM2M = oClsADO.GetDataTableFromSP(ConnectionString)

                If Not IsNothing(dtM2M) Then
                    If dtM2M.Rows.Count > 0 Then
                        oFuncResponse.bStatus = True
                        oFuncResponse.Msg = ""
                        dtM2M.TableName = "M2MBrWise"
                        ds.Tables.Add(dtM2M)
                    Else
                        oFuncResponse.Msg = "No Top M2M Branchwise details found"
                    End If
                Else
                    oFuncResponse.Msg = "Unable to find Top M2M Branchwise details"
                End If

            End If
            ' This block reads StrValue1 as the caller passed it.
            If stCDBLoadReq.iReport = 31 Or stCDBLoadReq.iReport = 0 Then
                bProcessed = True
                ' This is the same procedure as the PositionLot block in the scrip loader, with
                ' @ScripClient set to ClientCode instead of ScripCodeNSE, and @OpType taken from
                ' StrValue1 trimmed.
                oClsADO.BuildNewSQLCommand("Proc_CDBLongShort")
                oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@OpType", stCDBLoadReq.StrValue1.Trim, ParameterDirection.Input)
                oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripClient", "ClientCode", ParameterDirection.Input)

                Dim dtPosnLotsCW As DataTable
                dtPosnLotsCW = oClsADO.GetDataTableFromSP(ConnectionString)
                If Not IsNothing(dtPosnLotsCW) Then
                    If dtPosnLotsCW.Rows.Count > 0 Then
                        oFuncResponse.bStatus = True
                        oFuncResponse.Msg = ""
                        dtPosnLotsCW.TableName = "PositionLotCW"
                        ds.Tables.Add(dtPosnLotsCW)
                    Else
                        oFuncResponse.Msg = "No clientwise Position in Lots found"
                    End If
                Else
                    oFuncResponse.Msg = "Unable to find clientwise Position in Lots"
                End If

            End If
            ' The DataSet is always returned, even when empty. Its tables are named TopM2M,
            ' TopMgn, M2MBrWise and PositionLotCW, one for each block that ran and found rows.
            oFuncResponse.oRetObject = ds
            Return oFuncResponse
        Catch ex As Exception
            ErrorLog(ex)
            oFuncResponse.bStatus = False
            oFuncResponse.Msg = "Failed to Process request"
            Return oFuncResponse
        End Try
    End Function

    ''' <summary>
    ''' Runs only the client-wise margin query. iReport has a single effect: 0 sends segment TD, and
    ''' any other value sends StrValue1 trimmed.
    ''' </summary>
    Public Function GetDashBoardCEOLoadDataClientNew1(ByVal stCDBLoadReq As clsDashBoardStructures.DataReqStruct, ByRef bProcessed As Boolean) As FuncResponse
        Dim oFuncResponse As New FuncResponse
        Try

            oFuncResponse.bStatus = False

            Dim oClsADO As New clsADO
            Dim ds As New DataSet
            bProcessed = False

            oClsADO.BuildNewSQLCommand("Proc_CDB_ClientWiseMgnNew")

            Dim dtMgn As DataTable

            If stCDBLoadReq.iReport = 0 Then
                oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Seg", "TD", ParameterDirection.Input)
            Else
                oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Seg", stCDBLoadReq.StrValue1.Trim, ParameterDirection.Input)
            End If

            dtMgn = oClsADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(dtMgn) Then
                If dtMgn.Rows.Count > 0 Then
                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    dtMgn.TableName = "TopMgn"
                    ds.Tables.Add(dtMgn)
                Else
                    oFuncResponse.Msg = "No Top Margin found"
                End If
            Else
                oFuncResponse.Msg = "Unable to find Top Margin"
            End If

            oFuncResponse.oRetObject = ds
            ' TopMgn is the only table this method can add, so success here is equivalent to that
            ' query returning rows.
            If ds.Tables.Count > 0 Then
                bProcessed = True
                oFuncResponse.bStatus = True
            End If
            Return oFuncResponse
        Catch ex As Exception
            ErrorLog(ex)
            oFuncResponse.bStatus = False
            oFuncResponse.Msg = "Failed to Process request"
            Return oFuncResponse
        End Try
    End Function
    ''' <summary>
    ''' Same flow as GetDashBoardCEOLoadDataClientNew1, run against Proc_RMCDB_ClientWiseMgnNew. The
    ''' TD default for iReport 0 and the TopMgn table name are the same, so code that consumes
    ''' either result reads it in the same way.
    ''' </summary>
    Public Function GetRMDashBoardLoadDataClientNew1(ByVal stCDBLoadReq As clsDashBoardStructures.DataReqStruct, ByRef bProcessed As Boolean) As FuncResponse
        Dim oFuncResponse As New FuncResponse
        Try

            oFuncResponse.bStatus = False

            Dim oClsADO As New clsADO
            Dim ds As New DataSet
            bProcessed = False

            oClsADO.BuildNewSQLCommand("Proc_RMCDB_ClientWiseMgnNew")

            Dim dtMgn As DataTable

            If stCDBLoadReq.iReport = 0 Then
                oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Seg", "TD", ParameterDirection.Input)
            Else
                oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Seg", stCDBLoadReq.StrValue1.Trim, ParameterDirection.Input)
            End If

            dtMgn = oClsADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(dtMgn) Then
                If dtMgn.Rows.Count > 0 Then
                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    dtMgn.TableName = "TopMgn"
                    ds.Tables.Add(dtMgn)
                Else
                    oFuncResponse.Msg = "No Top Margin found"
                End If
            Else
                oFuncResponse.Msg = "Unable to find Top Margin"
            End If

            oFuncResponse.oRetObject = ds
            If ds.Tables.Count > 0 Then
                bProcessed = True
                oFuncResponse.bStatus = True
            End If
            Return oFuncResponse
        Catch ex As Exception
            ErrorLog(ex)
            oFuncResponse.bStatus = False
            oFuncResponse.Msg = "Failed to Process request"
            Return oFuncResponse
        End Try
    End Function

    Public Function GetDashBoardCEOLoadDataClientNew2(ByVal stCDBLoadReq As clsDashBoardStructures.DataReqStruct, ByRef bProcessed As Boolean) As FuncResponse
        Dim oFuncResponse As New FuncResponse
        Try

            oFuncResponse.bStatus = False

            Dim oClsADO As New clsADO
            Dim ds As New DataSet
            bProcessed = False

            oClsADO.BuildNewSQLCommand("Proc_CDBProfitLossNew")

            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stCDBLoadReq.StrValue1.Trim, ParameterDirection.Input)

            Dim dtM2M As DataTable
            dtM2M = oClsADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(dtM2M) Then
                If dtM2M.Rows.Count > 0 Then
                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    dtM2M.TableName = "TopM2M"
                    ds.Tables.Add(dtM2M)
                Else
                    oFuncResponse.Msg = "No Top M2M Details found"
                End If
            Else
                oFuncResponse.Msg = "Unable to find Top M2M Details"
            End If


            oFuncResponse.oRetObject = ds

            If ds.Tables.Count > 0 Then
                bProcessed = True
                oFuncResponse.bStatus = True
            End If
            Return oFuncResponse
        Catch ex As Exception
            ErrorLog(ex)
            oFuncResponse.bStatus = False
            oFuncResponse.Msg = "Failed to Process request"
            Return oFuncResponse
        End Try
    End Function
    Public Function GetDashBoardCEOLoadDataClientNew3(ByVal stCDBLoadReq As clsDashBoardStructures.DataReqStruct, ByRef bProcessed As Boolean) As FuncResponse
        Dim oFuncResponse As New FuncResponse
        Try

            oFuncResponse.bStatus = False

            Dim oClsADO As New clsADO
            Dim ds As New DataSet
            bProcessed = False

            oClsADO.BuildNewSQLCommand("Proc_CDBProfitLossBrWiseNew")

            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stCDBLoadReq.StrValue1.Trim, ParameterDirection.Input)

            Dim dtM2M As DataTable
            dtM2M = oClsADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(dtM2M) Then
                If dtM2M.Rows.Count > 0 Then
                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    dtM2M.TableName = "M2MBrWise"
                    ds.Tables.Add(dtM2M)
                Else
                    oFuncResponse.Msg = "No Top M2M Branchwise details found"
                End If
            Else
                oFuncResponse.Msg = "Unable to find Top M2M Branchwise details"
            End If

            oFuncResponse.oRetObject = ds
            If ds.Tables.Count > 0 Then
                bProcessed = True
                oFuncResponse.bStatus = True
            End If

            Return oFuncResponse
        Catch ex As Exception
            ErrorLog(ex)
            oFuncResponse.bStatus = False
            oFuncResponse.Msg = "Failed to Process request"
            Return oFuncResponse
        End Try
    End Function

    ''' <summary>
    ''' Runs Proc_CDB_LongShortRatio with no parameters and returns the bare DataTable when it has
    ''' rows. The catch does not call ErrorLog.
    ''' </summary>
    Public Function GetLongShortRatio() As FuncResponse
        Dim oFuncResponse As New FuncResponse
        Try
            Dim oClsADO As New clsADO
            oClsADO.BuildNewSQLCommand("Proc_CDB_LongShortRatio")
            Dim oDT As DataTable = oClsADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(oDT) Then
                If oDT.Rows.Count > 0 Then
                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    oFuncResponse.oRetObject = oDT
                Else
                    oFuncResponse.Msg = "Long short ratio not found"
                End If
            Else
                oFuncResponse.Msg = "Unable to get Long short ratio"
            End If
        Catch ex As Exception
            oFuncResponse.bStatus = False
            oFuncResponse.Msg = "Error to find Long short ratio"
        End Try
        Return oFuncResponse
    End Function
    Public Function GetLongShortRatioNew(ByVal sSegment As String) As FuncResponse
        Dim oFuncResponse As New FuncResponse
        Try
            Dim oClsADO As New clsADO
            oClsADO.BuildNewSQLCommand("Proc_CDB_LongShortRatioNew")
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", sSegment, ParameterDirection.Input)
            Dim oDT As DataTable = oClsADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(oDT) Then
                If oDT.Rows.Count > 0 Then
                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    oFuncResponse.oRetObject = oDT
                Else
                    oFuncResponse.Msg = "Long short ratio not found"
                End If
            Else
                oFuncResponse.Msg = "Unable to get Long short ratio"
            End If
        Catch ex As Exception
            oFuncResponse.bStatus = False
            oFuncResponse.Msg = "Error to find Long short ratio"
        End Try
        Return oFuncResponse
    End Function
    ''' <summary>
    ''' Same shape as GetLongShortRatioNew, run on Proc_CDB_ProClientRatio. It uses the same three
    ''' message texts, so Msg does not show which of the two methods produced it.
    ''' </summary>
    Public Function GetProClientRatio(ByVal sSegment As String) As FuncResponse
        Dim oFuncResponse As New FuncResponse
        Try
            Dim oClsADO As New clsADO
            oClsADO.BuildNewSQLCommand("Proc_CDB_ProClientRatio")
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", sSegment, ParameterDirection.Input)
            Dim oDT As DataTable = oClsADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(oDT) Then
                If oDT.Rows.Count > 0 Then
                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    oFuncResponse.oRetObject = oDT
                Else
                    oFuncResponse.Msg = "Long short ratio not found"
                End If
            Else
                oFuncResponse.Msg = "Unable to get Long short ratio"
            End If
        Catch ex As Exception
            oFuncResponse.bStatus = False
            oFuncResponse.Msg = "Error to find Long short ratio"
        End Try
        Return oFuncResponse
    End Function
    ''' <summary>
    ''' Executes whatever command the caller has already built on oClsADO, using this instance's
    ''' ConnectionString. With rows, the table is renamed to sTbl and added to ds; otherwise ds is
    ''' left untouched and Msg is built from sMsg. For example, with sMsg Top Margin, zero rows give
    ''' Top Margin not found and a Nothing table gives Unable to find Top Margin.
    ''' </summary>
    Private Function GetDataTbl(ByVal oClsADO As clsADO, ByRef ds As DataSet, ByVal sTbl As String, ByVal sMsg As String) As FuncResponse
        Dim oFuncResponse As New FuncResponse
        Try

            Dim oDT As DataTable = oClsADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(oDT) Then
                If oDT.Rows.Count > 0 Then
                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    ' Table names in one DataSet must be unique, so callers pass a different sTbl
                    ' for each call. A repeated name makes Tables.Add throw DuplicateNameException
                    ' after bStatus has already been set True.
                    oDT.TableName = sTbl
                    ds.Tables.Add(oDT)
                Else
                    oFuncResponse.Msg = sMsg & " not found"
                End If
            Else
                oFuncResponse.Msg = "Unable to find " & sMsg
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try


        Return oFuncResponse
    End Function
    ''' <summary>
    ''' Refreshes turnover by running the same Proc_CDB_TotalTONew as the segment loader. It returns
    ''' the bare DataTable in oRetObject rather than a DataSet, so the refresh caller reads a table,
    ''' not Tables(Turnover).
    ''' </summary>
    Public Function GetDashBoardCEORefreshNew(ByVal stCDBLoadReq As clsDashBoardStructures.DataReqStruct) As FuncResponse
        Dim oFuncResponse As New FuncResponse
        Try

            Dim oClsADO As New clsADO
            oClsADO.BuildNewSQLCommand("Proc_CDB_TotalTONew")
            Dim oDT As DataTable = oClsADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(oDT) Then
                If Not oDT.Rows.Count < 1 Then
                    oFuncResponse.Msg = ""
                    oFuncResponse.bStatus = True
                    oFuncResponse.oRetObject = oDT
                Else
                    oFuncResponse.Msg = "No Data"
                End If
            Else
                oFuncResponse.Msg = "Unable to process Data"
            End If
            Return oFuncResponse
        Catch ex As Exception
            ErrorLog(ex)
            oFuncResponse.bStatus = False
            oFuncResponse.Msg = "Failed to Process request"
            Return oFuncResponse
        End Try
    End Function

    Public Function GetScripDashBoard(ByVal stCDBLoadReq As mdlStructures.ClientPosnRequest) As DataTable
        Dim oFuncResponse As New FuncResponse
        Try
            oFuncResponse.bStatus = False
            Dim oClsADO As New clsADO
            Dim ds As New DataSet
            oClsADO.BuildNewSQLCommand("Proc_ScripDashboard")
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Scripname", stCDBLoadReq.ClientCode.Trim, ParameterDirection.Input)
            ' iFromDate goes through CUInt, which throws OverflowException for a negative value,
            ' and then through N2D. The result is formatted as dd-MMM-yyyy H:mm:ss in the current
            ' culture, where H is a 24-hour hour with no leading zero, and sent as VarChar text.
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@date", N2D(CUInt(stCDBLoadReq.iFromDate)).ToString("dd-MMM-yyyy H:mm:ss"), ParameterDirection.Input)
            Dim dtTurnover As DataTable
            dtTurnover = oClsADO.GetDataTableFromSP(ConnectionString)

            oFuncResponse.oRetObject = dtTurnover
            ' If the procedure returns Nothing, reading Rows throws NullReferenceException, and
            ' the catch then returns Nothing to the caller.
            If dtTurnover.Rows.Count > 0 Then
                oFuncResponse.bStatus = True
            End If
            Return dtTurnover
        Catch ex As Exception
            ErrorLog(ex)
            oFuncResponse.bStatus = False
            oFuncResponse.Msg = "Failed to Process request"
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Loads chart data for the scrip named in StrValue1. bProcessed and bStatus become True only
    ''' when there are rows. Msg is not set on success or on an empty table, and a Nothing table
    ''' reaches the catch through the Rows check.
    ''' </summary>
    Public Function GetScripDashBoardChartdata(ByVal stCDBLoadReq As clsDashBoardStructures.DataReqStruct, ByRef bProcessed As Boolean) As FuncResponse
        Dim oFuncResponse As New FuncResponse
        Try
            oFuncResponse.bStatus = False
            Dim oClsADO As New clsADO
            Dim ds As New DataSet
            bProcessed = False
            oClsADO.BuildNewSQLCommand("Proc_ScripDashboardData")
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Scripname", stCDBLoadReq.StrValue1.Trim, ParameterDirection.Input)
            Dim dtTurnover As DataTable
            dtTurnover = oClsADO.GetDataTableFromSP(ConnectionString)

            oFuncResponse.oRetObject = dtTurnover
            If dtTurnover.Rows.Count > 0 Then
                bProcessed = True
                oFuncResponse.bStatus = True
            End If
            Return oFuncResponse
        Catch ex As Exception
            ErrorLog(ex)
            oFuncResponse.bStatus = False
            oFuncResponse.Msg = "Failed to Process request"
            Return oFuncResponse
        End Try
    End Function

    ''' <summary>
    ''' Same flow as GetDashBoardCEORefreshNew, run on Proc_RMDB_TotalTONew and returning the bare
    ''' DataTable when it has rows.
    ''' </summary>
    Public Function GetRMDashBoardCEORefreshNew(ByVal stCDBLoadReq As clsDashBoardStructures.DataReqStruct) As FuncResponse
        Dim oFuncResponse As New FuncResponse
        Try

            Dim oClsADO As New clsADO
            oClsADO.BuildNewSQLCommand("Proc_RMDB_TotalTONew")
            Dim oDT As DataTable = oClsADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(oDT) Then
                If Not oDT.Rows.Count < 1 Then
                    oFuncResponse.Msg = ""
                    oFuncResponse.bStatus = True
                    oFuncResponse.oRetObject = oDT
                Else
                    oFuncResponse.Msg = "No Data"
                End If
            Else
                oFuncResponse.Msg = "Unable to process Data"
            End If
            Return oFuncResponse
        Catch ex As Exception
            ErrorLog(ex)
            oFuncResponse.bStatus = False
            oFuncResponse.Msg = "Failed to Process request"
            Return oFuncResponse
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when Proc_CSS_CheckEntity returns at least one row for the trimmed client
    ''' code and login. A Nothing table, an empty table or any exception, including a Nothing
    ''' ClientCode or LoginID, gives False. The FuncResponse filled along the way is not returned.
    ''' </summary>
    Public Function GetClientRequest(ByVal Reqstru As clsDashBoardStructures.stClientRequest) As Boolean
        Dim oFuncResponse As New FuncResponse

        Try

            Dim oClsADO As New clsADO
            Dim sClientCode As String = ""
            Dim sLoginID As String = ""

            sClientCode = Reqstru.ClientCode.Trim
            sLoginID = Reqstru.LoginID.Trim

            oClsADO.BuildNewSQLCommand("Proc_CSS_CheckEntity")

            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", sClientCode, ParameterDirection.Input)
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", sLoginID, ParameterDirection.Input)

            Dim oConnStr As New clsConnStr
            Dim oDT As DataTable = oClsADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(oDT) Then
                If oDT.Rows.Count > 0 Then
                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    oFuncResponse.oRetObject = oDT
                Else
                    oFuncResponse.Msg = "No Data Is Found"
                    Return False
                End If
            Else
                oFuncResponse.Msg = "Unable to get Client Details"
                Return False
            End If
        Catch ex As Exception
            oFuncResponse.bStatus = False
            oFuncResponse.Msg = "Error to find Client Details"
            Return False
        End Try
        ' This line is reached only through the rows branch, because every other path has already
        ' returned False.
        Return True
    End Function

    ''' <summary>
    ''' Runs Proc_CSS_ClientDetails for the trimmed client code and returns the bare DataTable. It
    ''' uses the same messages as FetchClientDetails, which takes a login as well.
    ''' </summary>
    Public Function GetClientPersonalDetails(ByVal stClientReq As clsDashBoardStructures.stClientRequest) As FuncResponse
        Try
            Dim oFuncResponse As New FuncResponse
            oFuncResponse.bStatus = False
            Dim oClsADO As New clsADO
            oClsADO.BuildNewSQLCommand("Proc_CSS_ClientDetails")
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stClientReq.ClientCode.Trim, ParameterDirection.Input)
            Dim oDT As DataTable = oClsADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(oDT) Then
                If Not oDT.Rows.Count < 1 Then
                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    oFuncResponse.oRetObject = oDT
                Else
                    oFuncResponse.Msg = "No Client Details found"
                End If
            Else
                oFuncResponse.Msg = "Unable to get Client Details"
            End If
            Return oFuncResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Client Details Request"}
        End Try
    End Function

    ''' <summary>
    ''' Runs Proc_CSS_LedBal for a trimmed client code and, on rows, returns the DataTable unchanged
    ''' in oRetObject.
    ''' </summary>
    Public Function GetCSSLedgerBalanceData(ByVal sClientCode As String) As FuncResponse
        Try
            Dim oFuncResponse As New FuncResponse
            oFuncResponse.bStatus = False
            Dim oClsADO As New clsADO
            oClsADO.BuildNewSQLCommand("Proc_CSS_LedBal")
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", sClientCode.Trim, ParameterDirection.Input)
            Dim oDT As DataTable = oClsADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(oDT) Then
                If Not oDT.Rows.Count < 1 Then
                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    oFuncResponse.oRetObject = oDT
                Else
                    oFuncResponse.Msg = "No Intra Details of the Client found"
                End If
            Else
                oFuncResponse.Msg = "Unable to get Intra Details of the Client"
            End If
            Return oFuncResponse

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Intra Details of Client"}
        End Try
    End Function

    ''' <summary>
    ''' Runs Proc_CSS_ClientPositionData with IsBOD sent as SmallInt 1 or 0 and all three strings
    ''' trimmed, so any Nothing string ends in the catch. Rows are wrapped in
    ''' stClientDetails.dtClientData.
    ''' </summary>
    Public Function getClientAllData(ByVal pClientCode As String, ByVal pLoginID As String, ByVal pSegment As String, ByVal IsBOD As Boolean) As FuncResponse

        Try
            Dim oClsADO As New clsADO
            Dim oFuncResp As New FuncResponse
            Dim stClntDtls As New mdlStructures.stClientDetails
            oClsADO.BuildNewSQLCommand("Proc_CSS_ClientPositionData")
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", pClientCode.Trim, ParameterDirection.Input)
            oClsADO.AddParameterToSQLCommand(SqlDbType.SmallInt, "@IsBOD", If(IsBOD, 1, 0), ParameterDirection.Input)
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", pSegment.Trim, ParameterDirection.Input)
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", pLoginID.Trim, ParameterDirection.Input)

            Dim dt As DataTable = oClsADO.GetDataTableFromSP(ConnectionString)
            oFuncResp.bStatus = False

            If Not IsNothing(dt) Then
                If (dt.Rows.Count > 0) Then
                    oFuncResp.bStatus = True
                    oFuncResp.Msg = ""
                    stClntDtls.dtClientData = dt
                    oFuncResp.oRetObject = stClntDtls
                Else
                    oFuncResp.Msg = " Client Position Not found "
                End If
            Else
                oFuncResp.Msg = " Unable to get Client Position Details."
            End If

            Return oFuncResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Client Position details."}
        End Try

    End Function


    ''' <summary>
    ''' Runs Proc_CSS_HoldingPositionData for the trimmed client code and wraps the rows in
    ''' stClientDetails.dtClientData.
    ''' </summary>
    Public Function GetCSSClientHoldingData(ByVal stClientReq As clsDashBoardStructures.stClientRequest) As FuncResponse
        Try
            Dim oFuncResponse As New FuncResponse
            Dim oClsADO As New clsADO
            Dim stClntDtls As New mdlStructures.stClientDetails
            oClsADO.BuildNewSQLCommand("Proc_CSS_HoldingPositionData")

            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stClientReq.ClientCode.Trim, ParameterDirection.Input)

            Dim oDT As DataTable = oClsADO.GetDataTableFromSP(ConnectionString)
            oFuncResponse.bStatus = False

            If Not IsNothing(oDT) Then
                If (oDT.Rows.Count > 0) Then
                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    stClntDtls.dtClientData = oDT
                    oFuncResponse.oRetObject = stClntDtls
                Else
                    oFuncResponse.bStatus = False
                    oFuncResponse.Msg = "Holding Data Not found "
                End If
            Else
                oFuncResponse.Msg = " Unable to Get Holding Data "
            End If


            Return oFuncResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Error to Get Holding Data "}
        End Try
    End Function

    ''' <summary>
    ''' Same as GetCSSClientHoldingData, run on Proc_CSS_RMHoldingPositionData, with the same
    ''' messages and the same stClientDetails wrapping.
    ''' </summary>
    Public Function GetRMCSSClientHoldingData(ByVal stClientReq As clsDashBoardStructures.stClientRequest) As FuncResponse
        Try
            Dim oFuncResponse As New FuncResponse
            Dim oClsADO As New clsADO
            Dim stClntDtls As New mdlStructures.stClientDetails
            oClsADO.BuildNewSQLCommand("Proc_CSS_RMHoldingPositionData")

            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stClientReq.ClientCode.Trim, ParameterDirection.Input)

            Dim oDT As DataTable = oClsADO.GetDataTableFromSP(ConnectionString)
            oFuncResponse.bStatus = False

            If Not IsNothing(oDT) Then
                If (oDT.Rows.Count > 0) Then
                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    stClntDtls.dtClientData = oDT
                    oFuncResponse.oRetObject = stClntDtls
                Else
                    oFuncResponse.bStatus = False
                    oFuncResponse.Msg = "Holding Data Not found "
                End If
            Else
                oFuncResponse.Msg = " Unable to Get Holding Data "
            End If


            Return oFuncResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Error to Get Holding Data "}
        End Try
    End Function
    ''' <summary>
    ''' Runs Proc_BranchWiseData with no parameters and wraps the rows in
    ''' stClientDetails.dtClientData.
    ''' </summary>
    Public Function GetRMBranchWiseData(ByVal stBrWiseData As ClientPosnRequest) As FuncResponse

        Try
            Dim oClsADO As New clsADO
            Dim oFuncResp As New FuncResponse
            Dim stClntDtls As New mdlStructures.stClientDetails
            oClsADO.BuildNewSQLCommand("Proc_BranchWiseData")
            Dim dt As DataTable = oClsADO.GetDataTableFromSP(ConnectionString)
            oFuncResp.bStatus = False

            If Not IsNothing(dt) Then
                If (dt.Rows.Count > 0) Then
                    oFuncResp.bStatus = True
                    oFuncResp.Msg = ""
                    stClntDtls.dtClientData = dt
                    oFuncResp.oRetObject = stClntDtls
                Else
                    oFuncResp.bStatus = False
                    oFuncResp.Msg = "Branch summary Data Not found "
                End If
            Else
                oFuncResp.Msg = " Unable to Get Branch summary Data "
            End If

            Return oFuncResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Error to Get Branch summary Data "}
        End Try

    End Function

    ''' <summary>
    ''' Runs Proc_TopDrClients for the trimmed login and wraps the rows in stClientDetails. A
    ''' Nothing sLoginID throws at ToString and ends in the catch.
    ''' </summary>
    Public Function GetTopDrClients(ByVal sLoginID As String) As FuncResponse

        Try
            Dim oClsADO As New clsADO
            Dim oFuncResp As New FuncResponse
            Dim stClntDtls As New mdlStructures.stClientDetails
            oClsADO.BuildNewSQLCommand("Proc_TopDrClients")
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", sLoginID.ToString.Trim, ParameterDirection.Input)
            Dim dt As DataTable = oClsADO.GetDataTableFromSP(ConnectionString)
            oFuncResp.bStatus = False

            If Not IsNothing(dt) Then
                If (dt.Rows.Count > 0) Then
                    oFuncResp.bStatus = True
                    oFuncResp.Msg = ""
                    stClntDtls.dtClientData = dt
                    oFuncResp.oRetObject = stClntDtls
                Else
                    oFuncResp.bStatus = False
                    oFuncResp.Msg = "Top Debit Clients Data Not found "
                End If
            Else
                oFuncResp.Msg = " Unable to Get Top Debit Clients Data "
            End If

            Return oFuncResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Error to Get Debit Clients Data "}
        End Try

    End Function

    ''' <summary>
    ''' Runs Proc_BanScripDetails for the trimmed login and wraps the rows in
    ''' stClientDetails.dtClientData, in the same way as GetTopDrClients.
    ''' </summary>
    Public Function GetScripSummary(ByVal sLoginID As String) As FuncResponse

        Try
            Dim oClsADO As New clsADO
            Dim oFuncResp As New FuncResponse
            Dim stClntDtls As New mdlStructures.stClientDetails
            oClsADO.BuildNewSQLCommand("Proc_BanScripDetails")
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", sLoginID.ToString.Trim, ParameterDirection.Input)
            Dim dt As DataTable = oClsADO.GetDataTableFromSP(ConnectionString)
            oFuncResp.bStatus = False

            If Not IsNothing(dt) Then
                If (dt.Rows.Count > 0) Then
                    oFuncResp.bStatus = True
                    oFuncResp.Msg = ""
                    stClntDtls.dtClientData = dt
                    oFuncResp.oRetObject = stClntDtls
                Else
                    oFuncResp.bStatus = False
                    oFuncResp.Msg = "Scrip Details Data Not found "
                End If
            Else
                oFuncResp.Msg = " Unable to Get Scrip Details Data "
            End If

            Return oFuncResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Error to Get Scrip Details "}
        End Try

    End Function


    ''' <summary>
    ''' Runs Proc_CSS_GetTradeCount with ClientCode as given, without Trim, and returns the bare
    ''' DataTable when it has rows. The catch does not call ErrorLog.
    ''' </summary>
    Public Function GetTradeCount(ByVal stClientReq As clsDashBoardStructures.stClientRequest) As FuncResponse
        Dim oFuncResponse As New FuncResponse
        Try
            Dim oClsADO As New clsADO
            oClsADO.BuildNewSQLCommand("Proc_CSS_GetTradeCount")
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stClientReq.ClientCode, ParameterDirection.Input)
            Dim oDT As DataTable = oClsADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(oDT) Then
                If oDT.Rows.Count > 0 Then
                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    oFuncResponse.oRetObject = oDT
                Else
                    oFuncResponse.Msg = "No trade found"
                End If
            Else
                oFuncResponse.Msg = "Unable to find trade count"
            End If
        Catch ex As Exception
            oFuncResponse.bStatus = False
            oFuncResponse.Msg = "Error to find trade count"
        End Try
        Return oFuncResponse
    End Function
    ''' <summary>
    ''' Runs Proc_CSS_GetClientMgn with the untrimmed ClientCode. Both failure messages append the
    ''' trimmed code; for example, an empty result for C001 gives Margin not found for client C001.
    ''' </summary>
    Public Function GetClientMgn(ByVal stClientReq As clsDashBoardStructures.stClientRequest) As FuncResponse
        Dim oFuncResponse As New FuncResponse
        Try
            Dim oClsADO As New clsADO
            oClsADO.BuildNewSQLCommand("Proc_CSS_GetClientMgn")
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stClientReq.ClientCode, ParameterDirection.Input)
            Dim oDT As DataTable = oClsADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(oDT) Then
                If oDT.Rows.Count > 0 Then
                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    oFuncResponse.oRetObject = oDT
                Else
                    oFuncResponse.Msg = "Margin not found for client " & stClientReq.ClientCode.Trim
                End If
            Else
                oFuncResponse.Msg = "Unable to find margin for client " & stClientReq.ClientCode.Trim
            End If
        Catch ex As Exception
            oFuncResponse.bStatus = False
            oFuncResponse.Msg = "Error to find client margin"
        End Try
        Return oFuncResponse
    End Function
    ''' <summary>
    ''' Unlike the neighbouring margin and trade-limit calls, this one trims ClientCode before
    ''' sending it to PROC_CSS_GetClientLimitData. The failure messages also append the trimmed
    ''' code.
    ''' </summary>
    Public Function GetLimitDetails(ByVal stClientReq As clsDashBoardStructures.stClientRequest) As FuncResponse
        Dim oFuncResponse As New FuncResponse
        Try
            Dim oClsADO As New clsADO
            oClsADO.BuildNewSQLCommand("PROC_CSS_GetClientLimitData")
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stClientReq.ClientCode.Trim, ParameterDirection.Input)
            Dim oDT As DataTable = oClsADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(oDT) Then
                If oDT.Rows.Count > 0 Then
                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    oFuncResponse.oRetObject = oDT
                Else
                    oFuncResponse.Msg = "Limit Details not found for client " & stClientReq.ClientCode.Trim
                End If
            Else
                oFuncResponse.Msg = "Unable to find Limit Details for client " & stClientReq.ClientCode.Trim
            End If
        Catch ex As Exception
            oFuncResponse.bStatus = False
            oFuncResponse.Msg = "Error to find Limit Details for Client"
        End Try
        Return oFuncResponse
    End Function

    ''' <summary>
    ''' Runs Proc_CSS_CurrTrdLimit with the untrimmed ClientCode. The messages append the trimmed
    ''' code, and the catch does not call ErrorLog.
    ''' </summary>
    Public Function GetClientTrdLimitMgn(ByVal stClientReq As clsDashBoardStructures.stClientRequest) As FuncResponse
        Dim oFuncResponse As New FuncResponse
        Try
            Dim oClsADO As New clsADO
            oClsADO.BuildNewSQLCommand("Proc_CSS_CurrTrdLimit")
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stClientReq.ClientCode, ParameterDirection.Input)
            Dim oDT As DataTable = oClsADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(oDT) Then
                If oDT.Rows.Count > 0 Then
                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    oFuncResponse.oRetObject = oDT
                Else
                    oFuncResponse.Msg = "Trading limit not found for client " & stClientReq.ClientCode.Trim
                End If
            Else
                oFuncResponse.Msg = "Unable to find Trading limit for client " & stClientReq.ClientCode.Trim
            End If
        Catch ex As Exception
            oFuncResponse.bStatus = False
            oFuncResponse.Msg = "Error to find Trading limit"
        End Try
        Return oFuncResponse
    End Function

    ''' <summary>
    ''' Runs Proc_CSS_NakedSell for the trimmed client code and wraps the rows in
    ''' stClientDetails.dtClientData. Any exception is logged and returned as the fixed failure
    ''' response.
    ''' </summary>
    Public Function GetNakedSellData(ByVal stReq As clsDashBoardStructures.stClientRequest) As FuncResponse

        Try
            Dim oClsADO As New clsADO
            Dim oFuncResp As New FuncResponse
            Dim stClntDtls As New mdlStructures.stClientDetails
            oClsADO.BuildNewSQLCommand("Proc_CSS_NakedSell")

            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stReq.ClientCode.Trim, ParameterDirection.Input)

            Dim dt As DataTable = oClsADO.GetDataTableFromSP(ConnectionString)
            oFuncResp.bStatus = False

            If Not IsNothing(dt) Then
                If (dt.Rows.Count > 0) Then
                    oFuncResp.bStatus = True
                    oFuncResp.Msg = ""
                    stClntDtls.dtClientData = dt
                    oFuncResp.oRetObject = stClntDtls
                Else
                    oFuncResp.Msg = " Client Naked Sell Data Not found "
                End If
            Else
                oFuncResp.Msg = " Unable to get Client Naked Sell Data."
            End If
            Return oFuncResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Client Naked Sell Data."}
        End Try

    End Function

    ''' <summary>
    ''' Runs Proc_CSS_NakedSell with the same parameter, wrapping and messages as GetNakedSellData.
    ''' Given the same request, both methods therefore return the same table.
    ''' </summary>
    Public Function GetClientRemarksDet(ByVal stReq As clsDashBoardStructures.stClientRequest) As FuncResponse

        Try
            Dim oClsADO As New clsADO
            Dim oFuncResp As New FuncResponse
            Dim stClntDtls As New mdlStructures.stClientDetails
            oClsADO.BuildNewSQLCommand("Proc_CSS_NakedSell")

            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stReq.ClientCode.Trim, ParameterDirection.Input)

            Dim dt As DataTable = oClsADO.GetDataTableFromSP(ConnectionString)
            oFuncResp.bStatus = False

            If Not IsNothing(dt) Then
                If (dt.Rows.Count > 0) Then
                    oFuncResp.bStatus = True
                    oFuncResp.Msg = ""
                    stClntDtls.dtClientData = dt
                    oFuncResp.oRetObject = stClntDtls
                Else
                    oFuncResp.Msg = " Client Naked Sell Data Not found "
                End If
            Else
                oFuncResp.Msg = " Unable to get Client Naked Sell Data."
            End If


            Return oFuncResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Client Naked Sell Data."}
        End Try

    End Function
End Class
