' Fetches ban-scrip, illiquid-scrip, trade-difference and BSE group-name tables from the database
' and wraps each result in a FuncResponse. Most functions follow one path: a new clsADO handler is
' built for the procedure named by a g_SP_ constant, the trimmed LoginID and any segment or filter
' values are added as input parameters, and GetDataTableFromSP runs it against the inherited
' ConnectionString. GetTradesDifference runs an inline query through GetDataTable instead. Each
' resulting table leads to one of three outcomes: a non-empty table sets bStatus True and goes
' into oRetObject, while an empty table and a Nothing table each leave bStatus False with their
' own message. Exceptions are passed to ErrorLog and become a new failed response instead of being
' rethrown, and because every call builds its own handler, the functions need no particular call
' order.
Option Strict Off
Option Explicit On

Imports ClassLibrary
Imports xHawkEyeStructures
Imports System.Data.SqlClient
Imports System.Runtime.Versioning
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports xHawkEyeStructures.mdlStructures

Partial Public Class clsBusLogic  ' MODULE_NAME = clsBusLogic 
    Inherits clsLimit

    ''' <summary>
    ''' Ban Scrips
    ''' </summary>
    Public Function GetBanScrips(ByVal sSegment As String, stallclReq As ClientPosnRequest) As FuncResponse
        ' GetBanScrips runs the ban-scrip procedure for one segment and one login. The rows are
        ' returned in oRetObject, and bStatus is True only when at least one row comes back.
        ' Callers read Msg to tell an empty result from a failed call.
        Try
            Dim stResponse As New FuncResponse
            ' bStatus starts False, so any path that never reaches the row-count check returns a
            ' failure without another assignment.
            stResponse.bStatus = False
            Dim tbBanScrips As DataTable
            ' The handler is created per call, so a command and its parameters never carry over
            ' between requests. BuildNewSQLCommand has to run before any parameter is added.
            Dim sqlDataHandler As New clsADO
            sqlDataHandler.BuildNewSQLCommand(g_SP_Proc_Banscrips)
            ' Trim is called on both the segment and LoginID. A Nothing value in either raises a
            ' NullReferenceException, and the Catch below turns it into the generic failure
            ' response.
            sqlDataHandler.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", sSegment.Trim, ParameterDirection.Input)
            sqlDataHandler.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stallclReq.LoginID.Trim, ParameterDirection.Input)
            tbBanScrips = sqlDataHandler.GetDataTableFromSP(ConnectionString)

            ' A Nothing table is treated as a data-layer failure, which is kept apart from a
            ' result that simply has zero rows.
            If Not IsNothing(tbBanScrips) Then
                ' Example: one returned row gives bStatus True and an empty Msg. Zero rows keep
                ' bStatus False and change only the message.
                If tbBanScrips.Rows.Count >= 1 Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = tbBanScrips
                Else
                    ' Only "All" and "Trd" get a message here; for any other segment, Msg is not
                    ' assigned. The comparison uses the untrimmed argument, so " All" reaches the
                    ' procedure as "All" but matches neither branch.
                    If sSegment = "All" Then
                        stResponse.Msg = "No Data For Ban Scrips "
                    ElseIf sSegment = "Trd" Then
                        stResponse.Msg = "No Trades From Ban Scrips "
                    End If
                End If
            Else
                stResponse.Msg = "Error to Get Ban Scrips "
            End If

            Return stResponse
        Catch oException As Exception
            ' The exception is logged, not rethrown. A fresh response replaces stResponse, so any
            ' table already fetched is dropped.
            ErrorLog(oException)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For Ban Scrips "}
        End Try
    End Function

    ''' <summary>
    ''' Same flow, parameters and messages as GetBanScrips, but run against the procedure named by
    ''' g_SP_Proc_BanscripsMCXSX.
    ''' </summary>
    Public Function GetBanScripsMCXSX(ByVal sSegment As String, stallclReq As ClientPosnRequest) As FuncResponse
        Try
            Dim stResponse As New FuncResponse
            stResponse.bStatus = False
            Dim tbBanScrips As DataTable
            Dim sqlDataHandler As New clsADO
            sqlDataHandler.BuildNewSQLCommand(g_SP_Proc_BanscripsMCXSX)
            sqlDataHandler.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", sSegment.Trim, ParameterDirection.Input)
            sqlDataHandler.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stallclReq.LoginID.Trim, ParameterDirection.Input)
            tbBanScrips = sqlDataHandler.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(tbBanScrips) Then
                If tbBanScrips.Rows.Count >= 1 Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = tbBanScrips
                Else
                    ' As in GetBanScrips, an empty result for any segment other than exactly "All"
                    ' or "Trd" leaves Msg unassigned.
                    If sSegment = "All" Then
                        stResponse.Msg = "No Data For Ban Scrips "
                    ElseIf sSegment = "Trd" Then
                        stResponse.Msg = "No Trades From Ban Scrips "
                    End If
                End If
            Else
                stResponse.Msg = "Error to Get Ban Scrips "
            End If

            Return stResponse
        Catch oException As Exception
            ErrorLog(oException)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For Ban Scrips "}
        End Try
    End Function

    ''' <summary>
    ''' GetBanScripsTrades takes no segment. Only the trimmed LoginID is sent, and an empty result
    ''' always gets the same fixed message.
    ''' </summary>
    Public Function GetBanScripsTrades(stallclReq As ClientPosnRequest) As FuncResponse
        Try
            Dim stResponse As New FuncResponse
            stResponse.bStatus = False

            Dim tbBanScripsTrades As DataTable
            Dim sqlDataHandler As New clsADO
            sqlDataHandler.BuildNewSQLCommand(g_SP_Proc_BanscripsTrades)
            sqlDataHandler.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stallclReq.LoginID.Trim, ParameterDirection.Input)
            tbBanScripsTrades = sqlDataHandler.GetDataTableFromSP(ConnectionString)

            ' A Nothing table gives the "Error" message, while zero rows give the "No Data"
            ' message. Both keep bStatus False.
            If Not IsNothing(tbBanScripsTrades) Then
                If tbBanScripsTrades.Rows.Count >= 1 Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = tbBanScripsTrades
                Else
                    stResponse.Msg = "No Data For Ban Scrips Trades "
                End If
            Else
                stResponse.Msg = "Error to Get Ban Scrips Trades"
            End If

            Return stResponse
        Catch oException As Exception
            ErrorLog(oException)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For Ban Scrips Trades"}
        End Try
    End Function

    ''' <summary>
    ''' Mirrors GetBanScripsTrades, calling the g_SP_Proc_BanscripsTradesMCXSX procedure with the
    ''' same single LoginID parameter and the same messages.
    ''' </summary>
    Public Function GetMCXSXBanScripsTrades(stallclReq As ClientPosnRequest) As FuncResponse
        Try
            Dim stResponse As New FuncResponse
            stResponse.bStatus = False

            Dim tbBanScripsTrades As DataTable
            Dim sqlDataHandler As New clsADO
            sqlDataHandler.BuildNewSQLCommand(g_SP_Proc_BanscripsTradesMCXSX)
            sqlDataHandler.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stallclReq.LoginID.Trim, ParameterDirection.Input)
            tbBanScripsTrades = sqlDataHandler.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(tbBanScripsTrades) Then
                If tbBanScripsTrades.Rows.Count >= 1 Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = tbBanScripsTrades
                Else
                    stResponse.Msg = "No Data For Ban Scrips Trades "
                End If
            Else
                stResponse.Msg = "Error to Get Ban Scrips Trades"
            End If

            Return stResponse
        Catch oException As Exception
            ErrorLog(oException)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For Ban Scrips Trades"}
        End Try
    End Function

    Public Function BanScripsummary(stallclReq As ClientPosnRequest) As FuncResponse
        Try
            Dim stResponse As New FuncResponse
            stResponse.bStatus = False
            Dim sqlDataHandler As New clsADO
            Dim tbBanScripsuData As DataTable
            Dim sSP As String = ""
            ' The procedure name is copied into sSP before BuildNewSQLCommand, so only this
            ' assignment differs among the summary functions that share this body.
            sSP = g_SP_PROC_Banscripsummary
            sqlDataHandler.BuildNewSQLCommand(sSP)
            sqlDataHandler.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stallclReq.LoginID.Trim, ParameterDirection.Input)
            sqlDataHandler.AddParameterToSQLCommand(SqlDbType.Int, "@Holding", stallclReq.DataWithZero, ParameterDirection.Input)
            ' The empty DataTable created here is replaced by whatever the next line returns, so a
            ' Nothing result still reaches the Nothing branch below.
            tbBanScripsuData = New DataTable
            tbBanScripsuData = sqlDataHandler.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(tbBanScripsuData) Then
                If tbBanScripsuData.Rows.Count >= 1 Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = tbBanScripsuData
                Else
                    stResponse.Msg = " Ban scrips summary  data Not found."
                End If
            Else
                ' Setting False again keeps this branch a failure, matching the value set at the
                ' start.
                stResponse.bStatus = False
                stResponse.Msg = " Unable to Ban scrips summary data"
            End If

            Return stResponse
        Catch oException As Exception
            ' Logged exceptions return a message that begins with "Error". A Nothing table instead
            ' gives the message beginning with "Unable", so the two cases stay distinguishable.
            ErrorLog(oException)
            Return New FuncResponse With {.bStatus = False, .Msg = " Error to Ban scrips summary data"}

        End Try
    End Function

    ''' <summary>
    ''' BanScripProsummary has the same parameters and messages as BanScripsummary; only the
    ''' procedure constant differs. Callers therefore cannot tell the two apart from Msg alone.
    ''' </summary>
    Public Function BanScripProsummary(stallclReq As ClientPosnRequest) As FuncResponse
        Try
            Dim stResponse As New FuncResponse
            stResponse.bStatus = False
            Dim sqlDataHandler As New clsADO
            Dim tbBanScripsuData As DataTable
            Dim sSP As String = ""
            sSP = g_SP_PROC_BanscripProsummary
            sqlDataHandler.BuildNewSQLCommand(sSP)
            sqlDataHandler.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stallclReq.LoginID.Trim, ParameterDirection.Input)
            sqlDataHandler.AddParameterToSQLCommand(SqlDbType.Int, "@Holding", stallclReq.DataWithZero, ParameterDirection.Input)
            tbBanScripsuData = New DataTable
            tbBanScripsuData = sqlDataHandler.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(tbBanScripsuData) Then
                If tbBanScripsuData.Rows.Count >= 1 Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = tbBanScripsuData
                Else
                    stResponse.Msg = " Ban scrips summary  data Not found."
                End If
            Else
                stResponse.bStatus = False
                stResponse.Msg = " Unable to Ban scrips summary data"
            End If

            Return stResponse
        Catch oException As Exception
            ErrorLog(oException)
            Return New FuncResponse With {.bStatus = False, .Msg = " Error to Ban scrips summary data"}

        End Try

    End Function
    Public Function BanCommsummary(stallclReq As ClientPosnRequest) As FuncResponse
        Try
            Dim stResponse As New FuncResponse
            stResponse.bStatus = False
            Dim sqlDataHandler As New clsADO
            Dim tbBanScripsuData As DataTable
            Dim sSP As String = ""
            sSP = g_SP_PROC_BanCommsummary
            sqlDataHandler.BuildNewSQLCommand(sSP)
            sqlDataHandler.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stallclReq.LoginID.Trim, ParameterDirection.Input)
            sqlDataHandler.AddParameterToSQLCommand(SqlDbType.Int, "@Holding", stallclReq.Filter, ParameterDirection.Input)
            ' Here @Segment is an integer parameter, unlike the VarChar @Segment that GetBanScrips
            ' and GetIlliquidScrips send.
            sqlDataHandler.AddParameterToSQLCommand(SqlDbType.Int, "@Segment", stallclReq.Filter1, ParameterDirection.Input)

            tbBanScripsuData = New DataTable
            tbBanScripsuData = sqlDataHandler.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(tbBanScripsuData) Then
                If tbBanScripsuData.Rows.Count >= 1 Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = tbBanScripsuData
                Else
                    stResponse.Msg = " Ban Commodities summary  data Not found."
                End If
            Else
                stResponse.bStatus = False
                stResponse.Msg = " Unable to Ban Commodities summary data"
            End If

            Return stResponse
        Catch oException As Exception
            ErrorLog(oException)
            Return New FuncResponse With {.bStatus = False, .Msg = " Error to Ban Commodities summary data"}

        End Try
    End Function

    Public Function MCXSXBanScripsummary(stallclReq As ClientPosnRequest) As FuncResponse
        Try
            Dim stResponse As New FuncResponse
            stResponse.bStatus = False
            Dim sqlDataHandler As New clsADO
            Dim tbBanScripsuData As DataTable
            Dim sSP As String = ""
            sSP = g_SP_PROC_BanscripsummaryMCXSX
            sqlDataHandler.BuildNewSQLCommand(sSP)
            sqlDataHandler.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stallclReq.LoginID.Trim, ParameterDirection.Input)
            sqlDataHandler.AddParameterToSQLCommand(SqlDbType.Int, "@Holding", stallclReq.DataWithZero, ParameterDirection.Input)
            tbBanScripsuData = New DataTable
            tbBanScripsuData = sqlDataHandler.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(tbBanScripsuData) Then
                If tbBanScripsuData.Rows.Count >= 1 Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = tbBanScripsuData
                Else
                    stResponse.Msg = " Ban scrips summary  data Not found."
                End If
            Else
                stResponse.bStatus = False
                stResponse.Msg = " Unable to Ban scrips summary data"
            End If

            Return stResponse
        Catch oException As Exception
            ErrorLog(oException)
            Return New FuncResponse With {.bStatus = False, .Msg = " Error to Ban scrips summary data"}

        End Try

    End Function


#Region "ILLiquid"
    ''' <summary>
    ''' GetIlliquidScrips maps the segment code to a readable label that is used only in messages.
    ''' The procedure receives the raw trimmed code, not the label.
    ''' </summary>
    Public Function GetIlliquidScrips(ByVal sSegment As String, stallclReq As ClientPosnRequest) As FuncResponse
        ' The label is declared before Try so the Catch block can still use it in its message. An
        ' exception raised before the mapping leaves it empty.
        Dim sScrips As String = ""
        Try
            ' Example: "TN" gives "Traded NSE", so an empty result reads " No Data for Traded NSE
            ' Illiquid Scrips ". A code outside these four, or one with surrounding spaces, leaves
            ' the label empty, and the message then has two spaces where the label would be.
            If sSegment = "TBA" Then
                sScrips = "ALL BSE"
            ElseIf sSegment = "TB" Then
                sScrips = "Traded BSE"
            ElseIf sSegment = "TNA" Then
                sScrips = "ALL NSE"
            ElseIf sSegment = "TN" Then
                sScrips = "Traded NSE"
            End If

            Dim stResponse As New FuncResponse
            stResponse.bStatus = False
            Dim tbBanScrips As DataTable
            Dim sqlDataHandler As New clsADO
            sqlDataHandler.BuildNewSQLCommand(g_SP_Proc_Illiquidscrips)
            ' Only the parameter value is trimmed; the label mapping above compared the untrimmed
            ' argument.
            sqlDataHandler.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", sSegment.Trim, ParameterDirection.Input)
            sqlDataHandler.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stallclReq.LoginID.Trim, ParameterDirection.Input)
            tbBanScrips = sqlDataHandler.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(tbBanScrips) Then
                If tbBanScrips.Rows.Count >= 1 Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = tbBanScrips
                Else
                    ' The label is trimmed when joined, but each label set above already has no
                    ' outer spaces, so the Trim changes nothing for them.
                    stResponse.Msg = " No Data for " & sScrips.Trim & " Illiquid Scrips "
                End If
            Else
                stResponse.Msg = "Failed to Process " & sScrips.Trim & " Illiquid Scrips "
            End If

            Return stResponse
        Catch oException As Exception
            ErrorLog(oException)
            Return New FuncResponse With {.bStatus = False, .Msg = "Unable to process " & sScrips & " Illiquid Scrips "}
        End Try
    End Function

    ''' <summary>
    ''' Same label mapping and messages as GetIlliquidScrips, calling the
    ''' g_SP_Proc_IlliquidscripsMCXSX procedure. The labels still name BSE and NSE on this path.
    ''' </summary>
    Public Function GetIlliquidScripsMCXSX(ByVal sSegment As String, stallclReq As ClientPosnRequest) As FuncResponse
        Dim sScrips As String = ""
        Try
            If sSegment = "TBA" Then
                sScrips = "ALL BSE"
            ElseIf sSegment = "TB" Then
                sScrips = "Traded BSE"
            ElseIf sSegment = "TNA" Then
                sScrips = "ALL NSE"
            ElseIf sSegment = "TN" Then
                sScrips = "Traded NSE"
            End If

            Dim stResponse As New FuncResponse
            stResponse.bStatus = False
            Dim tbBanScrips As DataTable
            Dim sqlDataHandler As New clsADO
            sqlDataHandler.BuildNewSQLCommand(g_SP_Proc_IlliquidscripsMCXSX)
            sqlDataHandler.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", sSegment.Trim, ParameterDirection.Input)
            sqlDataHandler.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stallclReq.LoginID.Trim, ParameterDirection.Input)
            tbBanScrips = sqlDataHandler.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(tbBanScrips) Then
                If tbBanScrips.Rows.Count >= 1 Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = tbBanScrips
                Else
                    stResponse.Msg = " No Data for " & sScrips.Trim & " Illiquid Scrips "
                End If
            Else
                stResponse.Msg = "Failed to Process " & sScrips.Trim & " Illiquid Scrips "
            End If

            Return stResponse
        Catch oException As Exception
            ErrorLog(oException)
            Return New FuncResponse With {.bStatus = False, .Msg = "Unable to process " & sScrips & " Illiquid Scrips "}
        End Try
    End Function

    Public Function GetIlliquidScripsTrades(ByVal sSeg As String, stallclReq As ClientPosnRequest) As FuncResponse
        Try
            Dim stResponse As New FuncResponse
            stResponse.bStatus = False

            Dim tbBanScripsTrades As DataTable
            Dim sqlDataHandler As New clsADO
            sqlDataHandler.BuildNewSQLCommand(g_SP_Proc_IlliquidscripsTrades)
            sqlDataHandler.AddParameterToSQLCommand(SqlDbType.VarChar, "@Seg", sSeg.Trim, ParameterDirection.Input)
            sqlDataHandler.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stallclReq.LoginID.Trim, ParameterDirection.Input)
            tbBanScripsTrades = sqlDataHandler.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(tbBanScripsTrades) Then
                If tbBanScripsTrades.Rows.Count >= 1 Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = tbBanScripsTrades
                Else
                    stResponse.Msg = "No Data For Illiquid Scrips Trades "
                End If
            Else
                stResponse.Msg = "Error to Get Illiquid Scrips Trades"
            End If

            Return stResponse
        Catch oException As Exception
            ErrorLog(oException)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For Illiquid Scrips Trades"}
        End Try
    End Function


    Public Function IlliquidScripsummary(stallclReq As ClientPosnRequest) As FuncResponse
        Try
            Dim stResponse As New FuncResponse
            stResponse.bStatus = False
            Dim sqlDataHandler As New clsADO
            Dim tbBanScripsuData As DataTable
            Dim sSP As String = ""
            sSP = g_SP_Proc_Illiquidscripsummary
            sqlDataHandler.BuildNewSQLCommand(sSP)
            sqlDataHandler.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripCode", stallclReq.ClientCode.Trim, ParameterDirection.Input)
            sqlDataHandler.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stallclReq.LoginID.Trim, ParameterDirection.Input)
            sqlDataHandler.AddParameterToSQLCommand(SqlDbType.Int, "@ExchType", stallclReq.DataWithZero, ParameterDirection.Input)
            tbBanScripsuData = New DataTable
            tbBanScripsuData = sqlDataHandler.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(tbBanScripsuData) Then
                If tbBanScripsuData.Rows.Count >= 1 Then
                    stResponse.bStatus = True
                    stResponse.Msg = ""
                    stResponse.oRetObject = tbBanScripsuData
                Else
                    stResponse.Msg = " Illiquid scrips summary  data Not found."
                End If
            Else
                stResponse.bStatus = False
                stResponse.Msg = " Unable to Illiquid scrips summary data"
            End If

            Return stResponse
        Catch oException As Exception
            ErrorLog(oException)
            Return New FuncResponse With {.bStatus = False, .Msg = " Error to Illiquid scrips summary data"}

        End Try

    End Function
    ''' <summary>
    ''' GetIlliquidScripsummaryDetails sends the same three parameters as IlliquidScripsummary, but
    ''' to the details procedure, and returns its rows under the same three-way outcome.
    ''' </summary>
    Public Function GetIlliquidScripsummaryDetails(ByVal stScripReq As ClientPosnRequest) As FuncResponse
        Try
            Dim tbDetails As DataTable
            Dim sqlDataHandler As New clsADO
            Dim stResp As New FuncResponse


            sqlDataHandler.BuildNewSQLCommand(g_SP_PROC_IlliquidScripSummaryDetails)
            sqlDataHandler.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripCode", stScripReq.ClientCode.Trim, ParameterDirection.Input)
            sqlDataHandler.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stScripReq.LoginID.Trim, ParameterDirection.Input)
            sqlDataHandler.AddParameterToSQLCommand(SqlDbType.Int, "@ExchType", stScripReq.DataWithZero, ParameterDirection.Input)

            tbDetails = sqlDataHandler.GetDataTableFromSP(ConnectionString)

            ' bStatus is set False only after the query runs, not when the response is created.
            ' The outcome is the same, because any exception before this line goes straight to the
            ' Catch.
            stResp.bStatus = False

            If Not IsNothing(tbDetails) Then
                If tbDetails.Rows.Count >= 1 Then
                    stResp.bStatus = True
                    stResp.Msg = ""
                    stResp.oRetObject = tbDetails
                Else
                    stResp.Msg = " No Data found For Illiquid Scrips details. "
                End If
            Else
                stResp.Msg = " Unable to get Illiquid Scrips details."
            End If


            Return stResp
        Catch oExcep As Exception
            ErrorLog(oExcep)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Illiquid Scrips details."}

        End Try
    End Function

#End Region
    ''' <summary>
    ''' GetTradesDifference takes no input and runs a fixed SELECT through GetDataTable instead of a
    ''' stored procedure, so every caller receives the whole TradeDiff table.
    ''' </summary>
    Public Function GetTradesDifference() As FuncResponse
        Try
            Dim stResponse As New FuncResponse
            stResponse.bStatus = False
            Dim tbBanScripsTrades As DataTable
            ' Aliases rename fields (BranchCode to BranchID, TradersAccNo to ClientCode, ScripID
            ' to SymbolSeries, UserID to TerminalID), and ScripCode and ScripCodeNse come back as
            ' empty strings. WITH(NOLOCK) reads without waiting on other sessions' locks, so
            ' uncommitted rows can appear.
            Dim sSQL As String = " SELECT TD.BranchCode BranchID, TD.TradersAccNo ClientCode,'' ScripCode, '' ScripCodeNse, TD.ScripID SymbolSeries, Series,  BuySell, TradeQty, TrdPrice,LastRate, TradeNo, OrderNo, OrderTime, TD.UserID TerminalID FROM TradeDiff TD WITH(NOLOCK)"

            Dim oSql As New clsADO
            ' The query text contains no caller-supplied values, so no parameters are built.
            tbBanScripsTrades = oSql.GetDataTable(sSQL, ConnectionString)
            If Not IsNothing(tbBanScripsTrades) Then
                If tbBanScripsTrades.Rows.Count >= 1 Then
                    stResponse.Msg = ""
                    stResponse.bStatus = True
                    stResponse.oRetObject = tbBanScripsTrades
                Else
                    stResponse.Msg = "No Data found for Trades Difference "
                End If
            Else
                stResponse.Msg = "Unable to process for Trades Difference"
            End If
            Return stResponse
        Catch oException As Exception
            ErrorLog(oException)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Request for Trades Difference"}
        End Try
    End Function

    ''' <summary>
    ''' GetBSEGroupNames calls its procedure with no parameters, so no login or segment is passed
    ''' and each caller gets the same request sent.
    ''' </summary>
    Public Function GetBSEGroupNames() As FuncResponse
        Try
            Dim stResponse As New FuncResponse
            stResponse.bStatus = False
            Dim tbBSEgroups As DataTable
            Dim sqlDataHandler As New clsADO
            sqlDataHandler.BuildNewSQLCommand(g_SP_PROC_GetBSEGroupNames)
            ' Only the procedure built on the line above is run, and its result is sorted into the
            ' same non-empty, empty and Nothing outcomes as the other functions.
            tbBSEgroups = sqlDataHandler.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(tbBSEgroups) Then
                If tbBSEgroups.Rows.Count >= 1 Then
                    stResponse.Msg = ""
                    stResponse.oRetObject = tbBSEgroups
                    stResponse.bStatus = True
                Else
                    stResponse.Msg = "BSE Group Names not found"
                End If
            Else
                stResponse.Msg = "Unable to Get BSE Group Names"
            End If
            Return stResponse
        Catch oException As Exception
            ErrorLog(oException)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For BSE Group Names"}
        End Try
    End Function

End Class  'END CLASS DEFINITION clsBusLogic 
