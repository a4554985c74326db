' Runs turnover, client-summary and terminal-summary queries against stored procedures and wraps
' each result in a FuncResponse for the caller. Every public function follows one pattern. It
' creates a fresh clsADO, names the procedure held in a g_SP_ field, adds request fields as input
' parameters, reads a DataTable using the shared ConnectionString, and maps the outcome onto
' bStatus, Msg and oRetObject. Each call owns its own clsADO and response, so no state is kept
' between calls and the functions can be called in any order. Exceptions never leave these
' functions; they are logged and turned into a failed response.
Imports System.Data
Imports System.Data.SqlClient
Imports ClassLibrary
Imports UTIL
Imports xHawkEyeStructures
Imports xHawkEyeStructures.mdlStructures

Partial Public Class clsBusLogic
    Inherits clsLimit
    ''' <summary>
    ''' Fetches the TM turnover table for the login, segment, strike-price option and branch in the
    ''' request. The response succeeds only when the procedure returns at least one row. Three rows
    ''' give bStatus True, an empty Msg and the table in oRetObject. Zero rows give bStatus False
    ''' with the "No TM Turn Over found" message.
    ''' </summary>
    Public Function GetTMTOver(ReqStru As mdlStructures.ClientPosnRequest) As mdlStructure.FuncResponse
        Try

            Dim stFunc As New mdlStructure.FuncResponse
            ' Starting at False lets both failure branches below return without touching bStatus;
            ' only the row-found branch sets it to True.
            stFunc.bStatus = False
            Dim dt As DataTable
            Dim ado As New ClassLibrary.clsADO

            ' The command must be built before any parameter is added, because
            ' AddParameterToSQLCommand attaches parameters to the command created here.
            ado.BuildNewSQLCommand(g_SP_Proc_TMTOver)

            ' Trim is called on the field directly, so a Nothing LoginID or Segment raises
            ' NullReferenceException. The Catch below turns that into the "Failed to Process"
            ' response.
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim(), ParameterDirection.Input)
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", ReqStru.Segment.Trim(), ParameterDirection.Input)
            ' DataWithZero is sent as a SmallInt, so its value has to lie within -32768 to 32767
            ' for the parameter to be accepted.
            ado.AddParameterToSQLCommand(SqlDbType.SmallInt, "@StrikePriceOpt", ReqStru.DataWithZero, ParameterDirection.Input)
            ' BranchCode is not trimmed here, unlike LoginID and Segment, so any surrounding
            ' spaces reach the procedure as typed and a Nothing value raises no exception on this
            ' line.
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", ReqStru.BranchCode, ParameterDirection.Input)
            ' Every function in this class part reads this same ConnectionString, so changing it
            ' redirects all of these queries together.
            dt = ado.GetDataTableFromSP(ConnectionString)

            ' A Nothing table and an empty table are reported differently: Nothing gives the
            ' "Unable to get" message, and an empty table gives the "No ... found" message.
            ' Callers can tell the two apart only by Msg, since bStatus is False in both.
            If Not IsNothing(dt) Then
                ' A single row is enough for success; there is no upper limit, and the whole table
                ' is handed back as one object without paging.
                If dt.Rows.Count >= 1 Then
                    stFunc.bStatus = True
                    stFunc.Msg = ""
                    stFunc.oRetObject = dt
                Else
                    ' oRetObject stays unset on this path, so callers should read it only when
                    ' bStatus is True.
                    stFunc.Msg = "No TM Turn Over found"
                End If
            Else
                stFunc.Msg = "Unable to get TM Turn Over"
            End If
            Return stFunc
        Catch ex As Exception
            ' Logging happens before the response is built, so the exception detail is kept in the
            ' log even though the caller receives only a fixed message.
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            ' A new response is returned rather than stFunc, because stFunc is declared inside the
            ' Try and is out of scope here. The caller gets bStatus False, a fixed message and no
            ' table.
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process TM Turn Over"}
        End Try
    End Function
    ''' <summary>
    ''' Fetches customer-wise MCXSX turnover using login, segment and strike-price option only.
    ''' Unlike GetTMTOver, no branch code is sent, so the request's BranchCode has no effect here.
    ''' </summary>
    Public Function GetMCXSXCustWiseTOver(ReqStru As mdlStructures.ClientPosnRequest) As mdlStructure.FuncResponse
        Try

            Dim stFunc As New mdlStructure.FuncResponse
            stFunc.bStatus = False
            Dim dt As DataTable
            Dim ado As New ClassLibrary.clsADO

            ' Only the procedure name differs from GetTMMCXSXTOver below; the parameter list and
            ' response handling are the same.
            ado.BuildNewSQLCommand(g_SP_Proc_CustTOverMCXSX)

            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim(), ParameterDirection.Input)
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", ReqStru.Segment.Trim(), ParameterDirection.Input)
            ado.AddParameterToSQLCommand(SqlDbType.SmallInt, "@StrikePriceOpt", ReqStru.DataWithZero, ParameterDirection.Input)
            dt = ado.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    stFunc.bStatus = True
                    stFunc.Msg = ""
                    stFunc.oRetObject = dt
                Else
                    stFunc.Msg = "No Customer Wise Turn Over found"
                End If
            Else
                stFunc.Msg = "Unable to get Customer Wise Turn Over"
            End If
            Return stFunc
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Customer Wise Turn Over"}
        End Try
    End Function
    ''' <summary>
    ''' Fetches TM turnover for MCXSX with login, segment and strike-price option. Its Msg texts are
    ''' the customer-wise ones, identical word for word to GetMCXSXCustWiseTOver, so a caller cannot
    ''' tell from Msg alone which of the two produced a response.
    ''' </summary>
    Public Function GetTMMCXSXTOver(ReqStru As mdlStructures.ClientPosnRequest) As mdlStructure.FuncResponse
        Try

            Dim stFunc As New mdlStructure.FuncResponse
            stFunc.bStatus = False
            Dim dt As DataTable
            Dim ado As New ClassLibrary.clsADO

            ado.BuildNewSQLCommand(g_SP_Proc_TMTOverMCXSX)

            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim(), ParameterDirection.Input)
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", ReqStru.Segment.Trim(), ParameterDirection.Input)
            ado.AddParameterToSQLCommand(SqlDbType.SmallInt, "@StrikePriceOpt", ReqStru.DataWithZero, ParameterDirection.Input)
            dt = ado.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    stFunc.bStatus = True
                    stFunc.Msg = ""
                    stFunc.oRetObject = dt
                Else
                    stFunc.Msg = "No Customer Wise Turn Over found"
                End If
            Else
                stFunc.Msg = "Unable to get Customer Wise Turn Over"
            End If
            Return stFunc
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Customer Wise Turn Over"}
        End Try
    End Function
    ''' <summary>
    ''' Fetches customer-wise currency turnover, filtered by login, segment, strike value and
    ''' trimmed branch code.
    ''' </summary>
    Public Function GetCustWiseCurrTOver(ReqStru As mdlStructures.ClientPosnRequest) As mdlStructure.FuncResponse
        Try

            Dim stFunc As New mdlStructure.FuncResponse
            stFunc.bStatus = False
            Dim dt As DataTable
            Dim ado As New ClassLibrary.clsADO

            ado.BuildNewSQLCommand(g_SP_Proc_CustTOverCurrency)

            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim(), ParameterDirection.Input)
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", ReqStru.Segment.Trim(), ParameterDirection.Input)
            ' The parameter is named @StrikePrice here, not @StrikePriceOpt as in the turnover
            ' functions above. SqlClient matches stored-procedure parameters by name, so the name
            ' must follow this procedure's own declaration.
            ado.AddParameterToSQLCommand(SqlDbType.SmallInt, "@StrikePrice", ReqStru.DataWithZero, ParameterDirection.Input)
            ' BranchCode is trimmed in this function, so a Nothing branch code throws here and
            ' ends in the Catch, whereas GetTMTOver passes it untouched.
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", ReqStru.BranchCode.Trim(), ParameterDirection.Input)
            dt = ado.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    stFunc.bStatus = True
                    stFunc.Msg = ""
                    stFunc.oRetObject = dt
                Else
                    stFunc.Msg = "No Customer Wise Turn Over found"
                End If
            Else
                stFunc.Msg = "Unable to get Customer Wise Turn Over"
            End If
            Return stFunc
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Customer Wise Turn Over"}
        End Try
    End Function
    ''' <summary>
    ''' Fetches TM currency turnover by login, segment and strike value, sending no branch code. It
    ''' reports with the same TM messages as GetTMTOver.
    ''' </summary>
    Public Function GetTMNSECurrTO(ReqStru As mdlStructures.ClientPosnRequest) As mdlStructure.FuncResponse
        Try

            Dim stFunc As New mdlStructure.FuncResponse
            stFunc.bStatus = False
            Dim dt As DataTable
            Dim ado As New ClassLibrary.clsADO

            ado.BuildNewSQLCommand(g_SP_Proc_TMTOverCurrency)

            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim(), ParameterDirection.Input)
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", ReqStru.Segment.Trim(), ParameterDirection.Input)
            ' Uses the @StrikePrice name like GetCustWiseCurrTOver, since both call currency
            ' procedures.
            ado.AddParameterToSQLCommand(SqlDbType.SmallInt, "@StrikePrice", ReqStru.DataWithZero, ParameterDirection.Input)
            dt = ado.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    stFunc.bStatus = True
                    stFunc.Msg = ""
                    stFunc.oRetObject = dt
                Else
                    stFunc.Msg = "No TM Turn Over found"
                End If
            Else
                stFunc.Msg = "Unable to get TM Turn Over"
            End If
            Return stFunc
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process TM Turn Over"}
        End Try
    End Function
    ''' <summary>
    ''' Fetches customer-wise commodity turnover by login, segment and trimmed branch code. No
    ''' strike-price value is sent, so DataWithZero in the request is ignored.
    ''' </summary>
    Public Function GetCustWiseCommTOver(ReqStru As mdlStructures.ClientPosnRequest) As mdlStructure.FuncResponse
        Try

            Dim stFunc As New mdlStructure.FuncResponse
            stFunc.bStatus = False
            Dim dt As DataTable
            Dim ado As New ClassLibrary.clsADO

            ado.BuildNewSQLCommand(g_SP_Proc_CustTOverCommodity)

            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim(), ParameterDirection.Input)
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", ReqStru.Segment.Trim(), ParameterDirection.Input)
            ' As in GetCustWiseCurrTOver, trimming means the request must carry a non-Nothing
            ' BranchCode, or the call falls into the Catch.
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", ReqStru.BranchCode.Trim(), ParameterDirection.Input)
            dt = ado.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    stFunc.bStatus = True
                    stFunc.Msg = ""
                    stFunc.oRetObject = dt
                Else
                    stFunc.Msg = "No Customer Wise Turn Over found"
                End If
            Else
                stFunc.Msg = "Unable to get Customer Wise Turn Over"
            End If
            Return stFunc
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Customer Wise Turn Over"}
        End Try
    End Function
    ''' <summary>
    ''' Fetches UCX client-wise turnover with the login as the only filter. Every other field of the
    ''' request, including Segment, is ignored and may be left unset.
    ''' </summary>
    Public Function GetUCXClwiseTO(ReqStru As mdlStructures.ClientPosnRequest) As mdlStructure.FuncResponse
        Try

            Dim stFunc As New mdlStructure.FuncResponse
            stFunc.bStatus = False
            Dim dt As DataTable
            Dim ado As New ClassLibrary.clsADO

            ado.BuildNewSQLCommand(g_SP_Proc_UCXClwiseTO)
            ' With just this one parameter, a Nothing Segment cannot cause an exception here,
            ' unlike the other functions that trim Segment.
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim(), ParameterDirection.Input)
            dt = ado.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    stFunc.bStatus = True
                    stFunc.Msg = ""
                    stFunc.oRetObject = dt
                Else
                    stFunc.Msg = "No UCX Client Wise Turn Over found"
                End If
            Else
                stFunc.Msg = "Unable to get UCX Client Wise Turn Over"
            End If
            Return stFunc
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process UCX Client Wise Turn Over"}
        End Try
    End Function
    ''' <summary>
    ''' Fetches TM commodity turnover by login and segment only; branch code and strike value are
    ''' not sent.
    ''' </summary>
    Public Function GetCustTMCommTOver(ReqStru As mdlStructures.ClientPosnRequest) As mdlStructure.FuncResponse
        Try

            Dim stFunc As New mdlStructure.FuncResponse
            stFunc.bStatus = False
            Dim dt As DataTable
            Dim ado As New ClassLibrary.clsADO

            ado.BuildNewSQLCommand(g_SP_Proc_TMTOverCommodity)

            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim(), ParameterDirection.Input)
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", ReqStru.Segment.Trim(), ParameterDirection.Input)
            dt = ado.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    stFunc.bStatus = True
                    stFunc.Msg = ""
                    stFunc.oRetObject = dt
                Else
                    stFunc.Msg = "No TM Turn Over found"
                End If
            Else
                stFunc.Msg = "Unable to get TM Turn Over"
            End If
            Return stFunc
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            ' This failure message differs in wording from the "Failed to Process" messages
            ' elsewhere, so callers matching on Msg text need this exact string.
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to TM Wise Turn Over"}
        End Try
    End Function

    ''' <summary>
    ''' Fetches group-wise turnover using login, segment and strike-price option. The Msg texts it
    ''' returns refer to branch-wise turnover and match GetBranchWiseTOver word for word.
    ''' </summary>
    Public Function GetGrpWiseTOver(stReq As mdlStructures.ClientPosnRequest) As mdlStructure.FuncResponse
        Try
            Dim stFunc As New mdlStructure.FuncResponse
            stFunc.bStatus = False
            Dim dt As DataTable
            Dim ado As New ClassLibrary.clsADO

            ado.BuildNewSQLCommand(g_SP_Proc_GroupWiseTOver)

            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim(), ParameterDirection.Input)
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stReq.Segment.Trim(), ParameterDirection.Input)
            ' Same SmallInt strike-price option as the turnover functions above; it must lie
            ' within -32768 to 32767.
            ado.AddParameterToSQLCommand(SqlDbType.SmallInt, "@StrikePriceOpt", stReq.DataWithZero, ParameterDirection.Input)
            dt = ado.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    stFunc.bStatus = True
                    stFunc.Msg = ""
                    stFunc.oRetObject = dt
                Else
                    ' GetGrpWiseMCXSXTOver and GetBranchWiseTOver use the same wording, so Msg
                    ' alone does not identify which of the three returned an empty table.
                    stFunc.Msg = "No Branch Wise Turn Over found"
                End If
            Else
                stFunc.Msg = "Unable to get Branch Wise Turn Over"
            End If
            Return stFunc
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Branch Wise Turn Over"}
        End Try
    End Function
    ''' <summary>
    ''' MCXSX counterpart of GetGrpWiseTOver: it sends the same three parameters and returns the
    ''' same responses, differing only in the procedure name.
    ''' </summary>
    Public Function GetGrpWiseMCXSXTOver(stReq As mdlStructures.ClientPosnRequest) As mdlStructure.FuncResponse
        Try
            Dim stFunc As New mdlStructure.FuncResponse
            stFunc.bStatus = False
            Dim dt As DataTable
            Dim ado As New ClassLibrary.clsADO

            ado.BuildNewSQLCommand(g_SP_Proc_GroupWiseTOverMCXSX)

            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim(), ParameterDirection.Input)
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stReq.Segment.Trim(), ParameterDirection.Input)
            ado.AddParameterToSQLCommand(SqlDbType.SmallInt, "@StrikePriceOpt", stReq.DataWithZero, ParameterDirection.Input)
            dt = ado.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    stFunc.bStatus = True
                    stFunc.Msg = ""
                    stFunc.oRetObject = dt
                Else
                    stFunc.Msg = "No Branch Wise Turn Over found"
                End If
            Else
                stFunc.Msg = "Unable to get Branch Wise Turn Over"
            End If
            Return stFunc
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Branch Wise Turn Over"}
        End Try
    End Function

    ''' <summary>
    ''' Fetches branch-wise turnover by login and segment; unlike the group-wise versions, no
    ''' strike-price option is sent.
    ''' </summary>
    Public Function GetBranchWiseTOver(stReq As mdlStructures.ClientPosnRequest) As mdlStructure.FuncResponse
        Try
            Dim stFunc As New mdlStructure.FuncResponse
            stFunc.bStatus = False
            Dim dt As DataTable
            Dim ado As New ClassLibrary.clsADO

            ado.BuildNewSQLCommand(g_SP_Proc_BranchWiseTOver)

            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim(), ParameterDirection.Input)
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stReq.Segment.Trim(), ParameterDirection.Input)
            dt = ado.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    stFunc.bStatus = True
                    stFunc.Msg = ""
                    stFunc.oRetObject = dt
                Else
                    stFunc.Msg = "No Branch Wise Turn Over found"
                End If
            Else
                stFunc.Msg = "Unable to get Branch Wise Turn Over"
            End If
            Return stFunc
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Branch Wise Turn Over"}
        End Try
    End Function

    ''' <summary>
    ''' Fetches the cash client summary, choosing one of three procedures from sClientType and
    ''' filtering by the request's Series and LoginID.
    ''' </summary>
    Public Function GetClientSummary(ReqStru As mdlStructures.ClientPosnRequest, sClientType As String) As mdlStructure.FuncResponse
        Try
            Dim stFunc As New mdlStructure.FuncResponse
            stFunc.bStatus = False
            Dim dt As DataTable
            Dim ado As New ClassLibrary.clsADO
            ' The choice is a plain string comparison: "UNI" selects the UNI procedure, "JMF"
            ' selects the JM one, and any other value, including an empty string or Nothing, falls
            ' to the default procedure.
            If (sClientType = "UNI") Then
                ado.BuildNewSQLCommand(g_SP_PROC_CashClientSummaryUNI)
            ElseIf (sClientType = "JMF") Then
                ado.BuildNewSQLCommand(g_SP_PROC_CashClientSummaryJM)
            Else
                ' Because Else catches every unmatched type, a misspelled sClientType gets the
                ' default summary rather than an error.
                ado.BuildNewSQLCommand(g_SP_PROC_CashClientSummary)

            End If


            ' @Segment is filled from Series, not Segment, so callers must put the segment value
            ' in Series for this function.
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", ReqStru.Series.Trim(), ParameterDirection.Input)
            ' @BranchCode is filled from LoginID, so the login field carries the branch code here;
            ' the request's BranchCode field is not read.
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", ReqStru.LoginID.Trim(), ParameterDirection.Input)
            dt = ado.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    stFunc.bStatus = True
                    stFunc.Msg = ""
                    stFunc.oRetObject = dt
                Else
                    stFunc.Msg = "No Client Summary found"
                End If
            Else
                stFunc.Msg = "Unable to get Client Summary"
            End If
            Return stFunc
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Client Summary"}
        End Try
    End Function
    Public Function GetScripwiseCashSummary(ReqStru As mdlStructures.ClientPosnRequest, sClientType As String) As mdlStructure.FuncResponse
        Try
            Dim stFunc As New mdlStructure.FuncResponse
            stFunc.bStatus = False
            Dim dt As DataTable
            Dim ado As New ClassLibrary.clsADO

            ado.BuildNewSQLCommand(g_SP_PROC_ScripwiseCashSummary)

            ' ScripName is trimmed like the other fields, so it must not be Nothing, or the call
            ' ends in the Catch with "Failed to Process Client Summary".
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripName", ReqStru.ScripName.Trim(), ParameterDirection.Input)
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", ReqStru.Series.Trim(), ParameterDirection.Input)
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", ReqStru.LoginID.Trim(), ParameterDirection.Input)
            dt = ado.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    stFunc.bStatus = True
                    stFunc.Msg = ""
                    stFunc.oRetObject = dt
                Else
                    stFunc.Msg = "No Client Summary found"
                End If
            Else
                stFunc.Msg = "Unable to get Client Summary"
            End If
            Return stFunc
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Client Summary"}
        End Try
    End Function
    ''' <summary>
    ''' Fetches the terminal summary for a segment and login, adding Segment before LoginID, the
    ''' reverse of the order used by the turnover functions.
    ''' </summary>
    Public Function GetTerminalSummary(ReqStru As mdlStructures.ClientPosnRequest) As mdlStructure.FuncResponse
        Try
            Dim stFunc As New mdlStructure.FuncResponse
            stFunc.bStatus = False
            Dim dt As DataTable

            Dim ado As New ClassLibrary.clsADO

            ' The command is built from this local rather than from the g_SP_ field directly, so
            ' changing the target procedure means changing this assignment.
            Dim strProc As String = ""
            strProc = g_SP_PROC_TerminalSummary

            ado.BuildNewSQLCommand(strProc)
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", ReqStru.Segment.Trim(), ParameterDirection.Input)
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim(), ParameterDirection.Input)
            dt = ado.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    stFunc.bStatus = True
                    stFunc.Msg = ""
                    stFunc.oRetObject = dt
                Else
                    stFunc.Msg = "No Terminal Summary found"
                End If
            Else
                stFunc.Msg = "Unable to get Terminal Summary"
            End If
            Return stFunc
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Terminal Summary"}
        End Try
    End Function
    ''' <summary>
    ''' MCXSX counterpart of GetTerminalSummary: it uses the same two parameters and messages, and
    ''' only the procedure differs.
    ''' </summary>
    Public Function GetMCXSXTerminalSummary(ReqStru As mdlStructures.ClientPosnRequest) As mdlStructure.FuncResponse
        Try
            Dim stFunc As New mdlStructure.FuncResponse
            stFunc.bStatus = False
            Dim dt As DataTable

            Dim ado As New ClassLibrary.clsADO

            Dim strProc As String = ""
            ' Same local-variable pattern as GetTerminalSummary; BuildNewSQLCommand receives
            ' strProc, not the g_SP_ field itself.
            strProc = g_SP_PROC_TerminalSummaryMCXSX

            ado.BuildNewSQLCommand(strProc)
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", ReqStru.Segment.Trim(), ParameterDirection.Input)
            ado.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim(), ParameterDirection.Input)
            dt = ado.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    stFunc.bStatus = True
                    stFunc.Msg = ""
                    stFunc.oRetObject = dt
                Else
                    stFunc.Msg = "No Terminal Summary found"
                End If
            Else
                stFunc.Msg = "Unable to get Terminal Summary"
            End If
            Return stFunc
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Terminal Summary"}
        End Try
    End Function

End Class
