Imports ClassLibrary
Imports ClassLibrary.clsADO
Imports System.Data.SqlClient
Imports xHawkEyeStructures
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Partial Public Class clsBusLogic
    Inherits clsLimit

    ''' <summary>
    ''' Runs one stored procedure for the request's segment, client code and login, and wraps any
    ''' non-empty result table in a stClientDetails placed in oRetObject. bStatus is True only when
    ''' at least one row came back. An empty table and a Nothing table each give their own message,
    ''' and any exception is logged through ErrorLog and turned into a failure response instead of
    ''' reaching the caller.
    ''' </summary>
    Public Function GetAllClScripWiseQtyData(ByVal stClientPosn As ClientPosnRequest) As FuncResponse
        Try
            Dim rsData As DataTable
            Dim objADO As ClassLibrary.clsADO
            Dim objFuncResponse As FuncResponse = Nothing
            objFuncResponse = New FuncResponse
            objADO = New ClassLibrary.clsADO
            Dim stClientDetails As New stClientDetails
            ' Every parameter below is added after BuildNewSQLCommand, because parameters attach
            ' to the command that call creates for this procedure name.
            objADO.BuildNewSQLCommand(g_SP_Proc_AllClientPositionIntCFQTY)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stClientPosn.Segment.Trim, ParameterDirection.Input)
            ' The request's ClientCode is what is sent as @ScripName, so callers put the scrip
            ' name into the ClientCode field of the request.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripName", stClientPosn.ClientCode.Trim, ParameterDirection.Input)
            ' Segment, ClientCode and LoginID are trimmed without a check, so a Nothing in any of
            ' them throws inside the Try and ends in the generic failure response.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClientPosn.LoginID.Trim, ParameterDirection.Input)
            ' A Nothing result and a table with zero rows are handled separately below, so callers
            ' can tell a failed call from a query that matched nothing.
            rsData = objADO.GetDataTableFromSP(ConnectionString)


            ' The flag starts as False so that only the branch that finds rows turns it to True;
            ' every other path keeps the failure value.
            objFuncResponse.bStatus = False
            If Not IsNothing(rsData) Then
                ' A single row is enough for success; no check is made on the columns, so callers
                ' must know the shape the procedure returns.
                If rsData.Rows.Count >= 1 Then
                    objFuncResponse.bStatus = True
                    objFuncResponse.Msg = ""
                    stClientDetails.dtClientData = rsData
                    ' Callers read the table through stClientDetails.dtClientData here, not as a
                    ' bare DataTable in oRetObject as the trade and margin methods below return
                    ' it.
                    objFuncResponse.oRetObject = stClientDetails
                Else
                    objFuncResponse.Msg = " Scrip Wise Data Not found "
                End If
            Else
                objFuncResponse.Msg = " Unable to get Scrip Wise Data."
            End If
            objADO = Nothing
            Return objFuncResponse
        Catch ex As Exception
            ErrorLog(ex)
            ' The response built here has no oRetObject, so callers must check bStatus before they
            ' cast the returned object.
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Scrip Wise details."}
        End Try
    End Function

    ''' <summary>
    ''' Works like GetAllClScripWiseQtyData, with the same three parameters, the same
    ''' stClientDetails wrapping and the same messages, but calls the procedure held in
    ''' g_SP_Proc_AllClientPositionIntCFQTYMCXSX.
    ''' </summary>
    Public Function GetAllClScripWiseMCXSXQtyData(ByVal stClientPosn As ClientPosnRequest) As FuncResponse
        Try
            Dim rsData As DataTable
            Dim objADO As ClassLibrary.clsADO
            Dim objFuncResponse As FuncResponse = Nothing
            objFuncResponse = New FuncResponse
            objADO = New ClassLibrary.clsADO
            Dim stClientDetails As New stClientDetails
            objADO.BuildNewSQLCommand(g_SP_Proc_AllClientPositionIntCFQTYMCXSX)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stClientPosn.Segment.Trim, ParameterDirection.Input)
            ' As in the method above, ClientCode is sent as @ScripName.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripName", stClientPosn.ClientCode.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClientPosn.LoginID.Trim, ParameterDirection.Input)
            rsData = objADO.GetDataTableFromSP(ConnectionString)


            objFuncResponse.bStatus = False
            If Not IsNothing(rsData) Then
                If rsData.Rows.Count >= 1 Then
                    objFuncResponse.bStatus = True
                    objFuncResponse.Msg = ""
                    stClientDetails.dtClientData = rsData
                    objFuncResponse.oRetObject = stClientDetails
                Else
                    objFuncResponse.Msg = " Scrip Wise Data Not found "
                End If
            Else
                objFuncResponse.Msg = " Unable to get Scrip Wise Data."
            End If
            objADO = Nothing
            Return objFuncResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Scrip Wise details."}
        End Try
    End Function

    ''' <summary>
    ''' Builds two SQL text fragments, a series, strike and expiry filter and a login-based join
    ''' with its opening WHERE, and hands both as plain string parameters to the procedure in
    ''' g_SP_Proc_ScripWiseFNOQty. The procedure decides how the fragments are used. Rows come back
    ''' wrapped in stClientDetails as in the quantity methods above.
    ''' </summary>
    Public Function getScripWiseFNOQty(ByVal ostClientPosn As ClientPosnRequest) As FuncResponse
        Try
            Dim rsData As DataTable
            Dim objADO As ClassLibrary.clsADO
            Dim objFuncResponse As FuncResponse = Nothing
            Dim stClientDetails As stClientDetails = Nothing
            objFuncResponse = New FuncResponse
            stClientDetails = New stClientDetails
            objADO = New ClassLibrary.clsADO
            ' The four branches below cover each mix of a zero or non-zero Expiry and StrikePrice;
            ' a zero value means that filter is left out of the fragment.
            Dim WhrClause As String = ""
            If ostClientPosn.Expiry = 0 And ostClientPosn.StrikePrice = 0 Then
                ' IIf returns Object, hence the ToString call. An empty or blank Series turns into
                ' the pattern %, so LIKE matches every series. Single quotes are doubled so they
                ' stay inside the literal; for example Series O'X gives C.Series LIKE'O''X'.
                WhrClause = " C.Series LIKE'" & IIf(ostClientPosn.Series.Trim = "", "%", ostClientPosn.Series.Trim.Replace("'", "''")).ToString & "' "
            ElseIf ostClientPosn.Expiry = 0 And ostClientPosn.StrikePrice <> 0 Then
                ' The strike price is joined unquoted, as a number; for example Series EQ with
                ' StrikePrice 2500 gives C.Series Like'EQ' and StrikePrice= 2500.
                WhrClause = " C.Series Like'" & IIf(ostClientPosn.Series.Trim = "", "%", ostClientPosn.Series.Trim.Replace("'", "''")).ToString & "' and StrikePrice= " & ostClientPosn.StrikePrice & ""
            ElseIf ostClientPosn.Expiry <> 0 And ostClientPosn.StrikePrice = 0 Then
                ' The expiry is passed through SecondsFrom1980ToDt and its string form is put in
                ' single quotes for comparison with C.Expiry.
                WhrClause = " C.Series Like'" & IIf(ostClientPosn.Series.Trim = "", "%", ostClientPosn.Series.Trim.Replace("'", "''")).ToString & "'  and C.Expiry= '" & SecondsFrom1980ToDt(ostClientPosn.Expiry) & "'"
            Else
                ' Both filters apply here, with the strike price first and then the quoted expiry,
                ' each joined by and.
                WhrClause = " C.Series Like'" & IIf(ostClientPosn.Series.Trim = "", "%", ostClientPosn.Series.Trim.Replace("'", "''")).ToString & "' and  StrikePrice= " & ostClientPosn.StrikePrice & " and C.Expiry= '" & SecondsFrom1980ToDt(ostClientPosn.Expiry) & "' "
            End If

            ' sJoin holds either a join to EntityMaster with a parent filter or just the WHERE
            ' keyword, and in both cases it ends ready for the filter in WhrClause.
            Dim sJoin = ""
            ' A blank or space-only LoginID leaves out the EntityMaster join, so rows are not
            ' limited by the login's entity hierarchy.
            If ostClientPosn.LoginID.Trim <> "" Then
                sJoin = " INNER JOIN EntityMaster E  WITH(NOLOCK) ON E.EntityID=C.ClientCode "
                ' The login is matched as a substring bounded by backslashes, so for login abc the
                ' pattern is '%\abc\%' and only backofficelogin values holding \abc\ are matched.
                ' The fragment ends with AND so that the series filter can follow it.
                sJoin = sJoin & " WHERE ParentID in ( SELECT EntityID FROM EntityMaster WITH(NOLOCK) WHERE backofficelogin LIKE '%\" & ostClientPosn.LoginID.Trim.Replace("'", "''") & "\%') AND "
            Else
                sJoin = " WHERE "
            End If
            objADO.BuildNewSQLCommand(g_SP_Proc_ScripWiseFNOQty)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@SN", ostClientPosn.ClientCode.Trim, ParameterDirection.Input)
            ' Both fragments are trimmed before sending, so the leading space of WhrClause and the
            ' trailing space after AND or WHERE are dropped.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@whrClause", WhrClause.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@JOINSQL", sJoin.Trim, ParameterDirection.Input)
            ' Unlike getScripWiseMCXSXFNOQty, this call also sends the trimmed login as its own
            ' @LoginId parameter.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", ostClientPosn.LoginID.Trim, ParameterDirection.Input)
            rsData = objADO.GetDataTableFromSP(ConnectionString)

            ' From here on the result handling matches the quantity methods, with messages about
            ' scrips and client positions.
            objFuncResponse.bStatus = False
            If Not IsNothing(rsData) Then
                If rsData.Rows.Count >= 1 Then
                    objFuncResponse.bStatus = True
                    objFuncResponse.Msg = ""
                    stClientDetails.dtClientData = rsData
                    objFuncResponse.oRetObject = stClientDetails
                Else
                    objFuncResponse.bStatus = False
                    objFuncResponse.Msg = " Scrip Not found "
                End If
            Else
                objFuncResponse.bStatus = False
                objFuncResponse.Msg = " Unable to get Client Position Details."
            End If
            objADO = Nothing
            Return objFuncResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Client Position details."}
        End Try
    End Function

    ''' <summary>
    ''' Builds the same WhrClause and sJoin fragments as getScripWiseFNOQty, from the same rules and
    ''' with the same quote doubling and % default, and sends them to the procedure in
    ''' g_SP_Proc_ScripWiseFNOQtyMCXSX. It wraps the rows in stClientDetails the same way.
    ''' </summary>
    Public Function getScripWiseMCXSXFNOQty(ByVal ostClientPosn As ClientPosnRequest) As FuncResponse
        Try
            Dim rsData As DataTable
            Dim objADO As ClassLibrary.clsADO
            Dim objFuncResponse As FuncResponse = Nothing
            Dim stClientDetails As stClientDetails = Nothing
            objFuncResponse = New FuncResponse
            stClientDetails = New stClientDetails
            objADO = New ClassLibrary.clsADO
            Dim WhrClause As String = ""
            If ostClientPosn.Expiry = 0 And ostClientPosn.StrikePrice = 0 Then
                WhrClause = " C.Series LIKE'" & IIf(ostClientPosn.Series.Trim = "", "%", ostClientPosn.Series.Trim.Replace("'", "''")).ToString & "' "
            ElseIf ostClientPosn.Expiry = 0 And ostClientPosn.StrikePrice <> 0 Then
                WhrClause = " C.Series Like'" & IIf(ostClientPosn.Series.Trim = "", "%", ostClientPosn.Series.Trim.Replace("'", "''")).ToString & "' and StrikePrice= " & ostClientPosn.StrikePrice & ""
            ElseIf ostClientPosn.Expiry <> 0 And ostClientPosn.StrikePrice = 0 Then
                WhrClause = " C.Series Like'" & IIf(ostClientPosn.Series.Trim = "", "%", ostClientPosn.Series.Trim.Replace("'", "''")).ToString & "'  and C.Expiry= '" & SecondsFrom1980ToDt(ostClientPosn.Expiry) & "'"
            Else
                WhrClause = " C.Series Like'" & IIf(ostClientPosn.Series.Trim = "", "%", ostClientPosn.Series.Trim.Replace("'", "''")).ToString & "' and  StrikePrice= " & ostClientPosn.StrikePrice & " and C.Expiry= '" & SecondsFrom1980ToDt(ostClientPosn.Expiry) & "' "
            End If

            Dim sJoin = ""
            ' The login still picks between the EntityMaster join and a plain WHERE, even though
            ' the login itself is not sent as a separate parameter below.
            If ostClientPosn.LoginID.Trim <> "" Then
                sJoin = " INNER JOIN EntityMaster E  WITH(NOLOCK) ON E.EntityID=C.ClientCode "
                sJoin = sJoin & " WHERE ParentID in ( SELECT EntityID FROM EntityMaster WITH(NOLOCK) WHERE backofficelogin LIKE '%\" & ostClientPosn.LoginID.Trim.Replace("'", "''") & "\%') AND "
            Else
                sJoin = " WHERE "
            End If
            objADO.BuildNewSQLCommand(g_SP_Proc_ScripWiseFNOQtyMCXSX)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@SN", ostClientPosn.ClientCode.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@whrClause", WhrClause.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@JOINSQL", sJoin.Trim, ParameterDirection.Input)
            ' Only @SN, @whrClause and @JOINSQL are sent, so any filtering by login happens only
            ' through the join fragment.
            rsData = objADO.GetDataTableFromSP(ConnectionString)

            objFuncResponse.bStatus = False
            If Not IsNothing(rsData) Then
                If rsData.Rows.Count >= 1 Then
                    objFuncResponse.bStatus = True
                    objFuncResponse.Msg = ""
                    stClientDetails.dtClientData = rsData
                    objFuncResponse.oRetObject = stClientDetails
                Else
                    objFuncResponse.bStatus = False
                    objFuncResponse.Msg = " Scrip Not found "
                End If
            Else
                objFuncResponse.bStatus = False
                objFuncResponse.Msg = " Unable to get Client Position Details."
            End If
            objADO = Nothing
            Return objFuncResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Client Position details."}
        End Try
    End Function

    ''' <summary>
    ''' Fetches the trades one client made in one symbol-series through
    ''' g_SP_Name_Proc_ClientScripWiseDetails. Type is passed through to the procedure unchanged. On
    ''' success the raw DataTable itself is the oRetObject.
    ''' </summary>
    Public Function GetClientTrades4Scrip(ByVal pClientCode As String,
                                          ByVal pSymbolSeries As String, ByVal Type As Integer) As FuncResponse
        Try
            Dim oFuncResp As New FuncResponse
            Dim rsData As DataTable
            oFuncResp.bStatus = False
            Dim objADO As New ClassLibrary.clsADO
            objADO.BuildNewSQLCommand(g_SP_Name_Proc_ClientScripWiseDetails)
            ' pClientCode and pSymbolSeries are trimmed without a check, so Nothing in either
            ' throws and ends in the catch-block failure response.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", pClientCode.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@SymbolSeries", pSymbolSeries.Trim, ParameterDirection.Input)
            ' @PrevLedgerBal is registered as an Int output parameter starting at 0; this method
            ' never reads it back, and only the returned table reaches the caller.
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@PrevLedgerBal", 0, ParameterDirection.Output)
            ' The Integer Type is sent with a VarChar parameter type, so the procedure gets its
            ' text form, such as 1 for Type 1.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Type", Type, ParameterDirection.Input)
            rsData = objADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(rsData) Then
                If rsData.Rows.Count >= 1 Then
                    oFuncResp.bStatus = True
                    oFuncResp.Msg = ""
                    ' The table is returned directly, not inside stClientDetails, so callers cast
                    ' oRetObject to DataTable.
                    oFuncResp.oRetObject = rsData
                Else
                    oFuncResp.bStatus = False
                    oFuncResp.Msg = " No trades exists"
                End If
            Else
                oFuncResp.Msg = "Unable to get the Trade Request"
                oFuncResp.bStatus = False
            End If
            objADO = Nothing
            Return oFuncResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.Msg = "Failed to Process the Trade Request", .bStatus = False}
        End Try
    End Function

    ''' <summary>
    ''' Loads the trade book for one client through the procedure named by the literal
    ''' Proc_TradesBookData, not through a shared procedure-name variable. It returns the table in
    ''' oRetObject when there are rows.
    ''' </summary>
    Public Function getTradeBookData(ByVal stTradeBook As TradesRequest) As FuncResponse
        Try
            Dim oFuncResp As New FuncResponse
            Dim rsData As DataTable
            oFuncResp.bStatus = False
            Dim objADO As New ClassLibrary.clsADO
            objADO.BuildNewSQLCommand("Proc_TradesBookData")
            ' Only the trimmed ClientCode of the request is used; no other field of TradesRequest
            ' reaches the procedure.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stTradeBook.ClientCode.Trim, ParameterDirection.Input)
            rsData = objADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(rsData) Then
                If rsData.Rows.Count >= 1 Then
                    oFuncResp.bStatus = True
                    oFuncResp.Msg = ""
                    oFuncResp.oRetObject = rsData
                Else
                    oFuncResp.bStatus = False
                    oFuncResp.Msg = "No Trades Data Exists"
                End If
            Else
                oFuncResp.Msg = "Unable To Process Trade Book Request"
                oFuncResp.bStatus = False
            End If
            objADO = Nothing
            Return oFuncResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.Msg = "Failed to Process the Trade Book Request", .bStatus = False}
        End Try
    End Function

    ''' <summary>
    ''' Gets market-wide details for one symbol-series through g_SP_Name_Proc_MktWiseScripDetails.
    ''' It has no client or login filter, and the raw table is returned on success.
    ''' </summary>
    Public Function MarketWide4Scrip(ByVal pSymbolSeries As String) As FuncResponse
        Try
            Dim oFuncResp As New FuncResponse
            Dim rsData As DataTable
            oFuncResp.bStatus = False
            Dim objADO As New ClassLibrary.clsADO
            objADO.BuildNewSQLCommand(g_SP_Name_Proc_MktWiseScripDetails)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@SymbolSeries", pSymbolSeries.Trim, ParameterDirection.Input)
            rsData = objADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(rsData) Then
                If rsData.Rows.Count >= 1 Then
                    oFuncResp.bStatus = True
                    oFuncResp.Msg = ""
                    oFuncResp.oRetObject = rsData
                Else
                    oFuncResp.bStatus = False
                    oFuncResp.Msg = " No Scrip exists"
                End If
            Else
                oFuncResp.Msg = "Unable to get the Scrip Request"
                oFuncResp.bStatus = False
            End If
            objADO = Nothing
            Return oFuncResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.Msg = "Failed to Process the SCrip Request", .bStatus = False}
        End Try
    End Function

    Public Function GetHistoryClientTrades4Scrip(ByVal pClientCode As String,
                                          ByVal pSymbolSeries As String, ByVal Type As Integer, ByVal Datadt As Date) As FuncResponse
        Try
            Dim oFuncResp As New FuncResponse
            Dim rsData As DataTable
            oFuncResp.bStatus = False
            Dim objADO As New ClassLibrary.clsADO
            objADO.BuildNewSQLCommand(g_SP_Name_Proc_ClientScripHistoryWiseDetails)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", pClientCode.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@SymbolSeries", pSymbolSeries.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@PrevLedgerBal", 0, ParameterDirection.Output)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Type", Type, ParameterDirection.Input)
            ' Datadt goes as a typed DateTime parameter, not as text, so no date string formatting
            ' is involved.
            objADO.AddParameterToSQLCommand(SqlDbType.DateTime, "@DataDt", Datadt, ParameterDirection.Input)
            rsData = objADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(rsData) Then
                If rsData.Rows.Count >= 1 Then
                    oFuncResp.bStatus = True
                    oFuncResp.Msg = ""
                    oFuncResp.oRetObject = rsData
                Else
                    oFuncResp.bStatus = False
                    oFuncResp.Msg = " No trades exists"
                End If
            Else
                oFuncResp.Msg = "Unable to get the Trade Request"
                oFuncResp.bStatus = False
            End If
            objADO = Nothing
            Return oFuncResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.Msg = "Failed to Process the Trade Request", .bStatus = False}
        End Try
    End Function

    ''' <summary>
    ''' Picks one of two net margin procedures by whether a user code is given, runs it for the
    ''' branch and returns the raw table. On success Msg is never assigned, so it keeps whatever
    ''' value a new FuncResponse starts with.
    ''' </summary>
    Public Function GetBranchNetMargin(ByVal pBranchCode As String, ByVal pUserCode As String) As FuncResponse
        Try
            Dim oFuncResp As New FuncResponse
            oFuncResp.bStatus = False
            Dim objADO As New ClassLibrary.clsADO
            ' A blank or space-only user code chooses the procedure that takes only the branch
            ' code. A Nothing user code throws at Trim and ends in the catch-block failure
            ' response.
            If pUserCode.Trim <> "" Then
                objADO.BuildNewSQLCommand(g_SP_Proc_NetMarginTempRMNEW)
                objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BrCode", pBranchCode.Trim, ParameterDirection.Input)
                ' Only the user-code procedure gets @UserCode; the branch-only procedure below is
                ' sent a single parameter.
                objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@UserCode", pUserCode.Trim, ParameterDirection.Input)
            Else
                objADO.BuildNewSQLCommand(g_SP_Proc_NetMarginTemp)
                objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BrCode", pBranchCode.Trim, ParameterDirection.Input)
            End If

            Dim rsData = New DataTable
            ' The empty DataTable created on the line above is replaced by the procedure result,
            ' so the Nothing check below still sees a failed call.
            rsData = objADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(rsData) Then
                If rsData.Rows.Count >= 1 Then
                    oFuncResp.bStatus = True
                    oFuncResp.oRetObject = rsData
                Else
                    oFuncResp.Msg = " No Branch Net Margin data found"
                End If
            Else
                oFuncResp.Msg = " Unable to process Branch Net Margin Request"
            End If
            objADO = Nothing
            Return oFuncResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Branch Net Margin Request"}
        End Try
    End Function

    ''' <summary>
    ''' Runs one of two all-clients procedures, chosen by whether the request carries a Loginid, and
    ''' returns the raw table for the branch net margin view.
    ''' </summary>
    Public Function GetAllBranchNetMargin(ByVal stNetMarginBrReq As ClientReq) As FuncResponse
        Try
            Dim oFuncResp As New FuncResponse
            oFuncResp.bStatus = False
            Dim objADO As New ClassLibrary.clsADO
            ' This is an exact comparison without Trim, so a login made only of spaces takes the
            ' procedure that uses a login. In Visual Basic a Nothing string equals "", so a
            ' missing Loginid takes the plain procedure.
            If stNetMarginBrReq.Loginid = "" Then
                objADO.BuildNewSQLCommand(g_SP_Name_Proc_AllClients)
            Else
                objADO.BuildNewSQLCommand(g_SP_Name_Proc_AllClientsRM)
                ' Loginid is sent untrimmed as @USERCODE, unlike most other methods in this class,
                ' which trim their strings.
                objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@USERCODE", stNetMarginBrReq.Loginid, ParameterDirection.Input)
            End If

            Dim rsData = New DataTable
            rsData = objADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(rsData) Then
                If rsData.Rows.Count >= 1 Then
                    oFuncResp.bStatus = True
                    oFuncResp.oRetObject = rsData
                Else
                    oFuncResp.Msg = " No Branch Net Margin data found"
                End If
            Else
                oFuncResp.Msg = " Unable to process All Branch Net Margin Request"
            End If
            objADO = Nothing
            Return oFuncResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process All Branch Net Margin Request"}
        End Try
    End Function


    ''' <summary>
    ''' Fetches the category details for one client through g_SP_Name_proc_NetPositionAZCat and
    ''' returns the raw table when any row is found.
    ''' </summary>
    Public Function GetAZCat(ByVal pClientCode As String) As FuncResponse
        Try
            Dim OFuncResp As New FuncResponse
            OFuncResp.bStatus = False
            Dim ObjAdo As New clsADO
            ObjAdo.BuildNewSQLCommand(g_SP_Name_proc_NetPositionAZCat)
            ' The client code is sent as it is, without Trim, so surrounding spaces reach the
            ' procedure unchanged.
            ObjAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", pClientCode, ParameterDirection.Input)
            Dim rsData As DataTable
            rsData = ObjAdo.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(rsData) Then
                If rsData.Rows.Count >= 1 Then
                    OFuncResp.Msg = ""
                    OFuncResp.oRetObject = rsData
                    OFuncResp.bStatus = True
                Else
                    OFuncResp.Msg = "No AZCategory Details found"
                End If
            Else
                OFuncResp.Msg = "Unable to get AZCategory Details"
            End If
            ObjAdo = Nothing
            Return OFuncResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process AZCategory Request"}
        End Try
    End Function

    ''' <summary>
    ''' Gets branch obligation rows through g_SP_PROC_BranchObligationNew and returns them as a raw
    ''' table in oRetObject.
    ''' </summary>
    Public Function getBranchObligation(ByVal ReqStruct As ClientPosnRequest) As FuncResponse
        Try
            Dim OFuncResp As New FuncResponse
            OFuncResp.bStatus = False
            Dim ObjAdo As New clsADO
            ObjAdo.BuildNewSQLCommand(g_SP_PROC_BranchObligationNew)
            ' The request's LoginID, trimmed, is the value sent as @BranchCode, so callers put the
            ' branch code in the LoginID field.
            ObjAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", ReqStruct.LoginID.Trim, ParameterDirection.Input)
            Dim rsData As DataTable
            rsData = ObjAdo.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(rsData) Then
                If rsData.Rows.Count >= 1 Then
                    OFuncResp.Msg = ""
                    ' oRetObject is set before bStatus, but both are set in the same branch, so a
                    ' caller never sees one without the other.
                    OFuncResp.oRetObject = rsData
                    OFuncResp.bStatus = True
                Else
                    OFuncResp.Msg = "No Branch Obligation Details found"
                End If
            Else
                OFuncResp.Msg = "Unable to get Branch Obligation Details"
            End If
            ObjAdo = Nothing
            Return OFuncResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Branch Obligation Request"}
        End Try
    End Function
End Class
