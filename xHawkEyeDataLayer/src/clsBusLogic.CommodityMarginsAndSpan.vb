' Each method below runs one stored procedure through its own new clsADO instance and hands the
' result back wrapped in a FuncResponse. Every method follows the same steps: name the procedure,
' add input parameters, then call GetDataTableFromSP with this instance's ConnectionString. It
' then picks one of three outcomes. A Nothing table fails with an "Unable to get" message, an
' empty table fails with a "not found" message, and a table with rows succeeds with an empty Msg.
' Any exception is passed to ErrorLog and returned as a failed response, so callers check bStatus
' and Msg instead of catching errors. Callers must cast oRetObject to DataTable, except for the
' two Details methods, which return an stClientDetails.
Imports xHawkEyeDataLayer.mdlCommon
Imports ClassLibrary.mdlStructure
Imports ClassLibrary.mdlCommon
Imports xHawkEyeStructures.mdlStructures
Imports System.Data
Imports xHawkEyeStructures.mdlCommon
Imports UTIL

Partial Public Class clsBusLogic : Inherits clsLimit

    ''' <summary>
    ''' Picks the summary procedure from the trimmed Segment using exact, case-sensitive
    ''' comparisons. For example, " MXU " trims to "MXU" and selects g_SP_Proc_MCXCurrencySummary
    ''' with the label "MCX Currency", while "IPSTA" matches nothing because only "Ipsta" is tested.
    ''' If nothing matches, sprocName and SegMsg both stay empty, and the empty label runs into any
    ''' message built later, such as "No  Client Summary found".
    ''' </summary>
    Public Function GetCommoditySummary(ByVal stSummReq As ClientPosnRequest) As FuncResponse
        ' Declared outside the Try so the Catch block can still name the segment. If an exception
        ' happens before a segment is matched, the failure text has no segment in it. One case is
        ' a Nothing Segment, whose Trim call throws.
        Dim SegMsg As String = ""
        Try
            Dim funcResp As New FuncResponse
            ' Starts as False so every path reports failure except the branch where the table has
            ' rows.
            funcResp.bStatus = False
            Dim dtScripData As DataTable

            Dim sprocName As String = ""
            Dim oclsAdo As New clsADO

            '***Open With Database

            '**Passing Parameters
            If stSummReq.Segment.Trim = "MCX" Then
                ' Each branch sets both the procedure and the display label, so the messages below
                ' always name the segment that was queried.
                sprocName = g_SP_Proc_MCXSummary
                SegMsg = "MCX"
            ElseIf stSummReq.Segment.Trim = "NCDEX" Then
                sprocName = g_SP_Proc_NCDEXSummary
                SegMsg = "NCDEX"
            ElseIf stSummReq.Segment.Trim = "MXU" Then
                sprocName = g_SP_Proc_MCXCurrencySummary
                SegMsg = "MCX Currency"
            ElseIf stSummReq.Segment.Trim = "ICEX" Then
                sprocName = g_SP_Proc_ICEXSummary
                SegMsg = "ICEX"
            ElseIf stSummReq.Segment.Trim = "SPOT" Then
                sprocName = g_SP_Proc_SPOTSummary
                SegMsg = "SPOT"
            ElseIf stSummReq.Segment.Trim = "ACE" Then
                sprocName = g_SP_Proc_ACESummary
                SegMsg = "ACE"

            ElseIf stSummReq.Segment.Trim = "UCX" Then
                sprocName = g_SP_Proc_UCXSummary
                SegMsg = "UCX"

            ElseIf stSummReq.Segment.Trim = "Ipsta" Then
                sprocName = g_SP_Proc_IpstaSummary
                SegMsg = "Ipsta"
            End If

            ' The command is built only after the branch chain, so it uses whichever procedure
            ' name was chosen, or an empty name if none matched.
            oclsAdo.BuildNewSQLCommand(sprocName)
            ' Only the trimmed LoginID is sent; any filtering by user happens inside the
            ' procedure. A Nothing LoginID makes Trim throw, and the Catch turns that into the
            ' "Failed to Process" response.
            oclsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stSummReq.LoginID.Trim, ParameterDirection.Input)

            ' A Nothing result is handled separately from a table with zero rows, which is why the
            ' check below has two levels.
            dtScripData = oclsAdo.GetDataTableFromSP(Me.ConnectionString)

            ' Nothing gives "Unable to get", zero rows give "No … found", and one or more rows
            ' give success with the table in oRetObject.
            If Not IsNothing(dtScripData) Then
                If dtScripData.Rows.Count >= 1 Then
                    funcResp.bStatus = True
                    funcResp.Msg = ""
                    funcResp.oRetObject = dtScripData
                Else
                    ' bStatus stays False here, so an empty result counts as a failure even though
                    ' the query ran.
                    funcResp.Msg = "No " + SegMsg.Trim + " Client Summary found"
                End If
            Else
                funcResp.Msg = "Unable to get " + SegMsg.Trim + " Client Summary"
            End If

            Return funcResp

        Catch ex As Exception
            ' The exception is logged first, then replaced by a fresh failed response, so the
            ' partly filled funcResp is thrown away.
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process " + SegMsg.Trim + " Client Summary"}
        End Try
    End Function
    ''' <summary>
    ''' Same flow as GetCommoditySummary, but with one fixed procedure named by a string literal and
    ''' a second parameter for grouping. The label is fixed at "DGCX", so messages read, for
    ''' example, "No DGCX Client Summary found".
    ''' </summary>
    Public Function GetDGCXCommoditySummary(ByVal stSummReq As ClientPosnRequest) As FuncResponse
        ' Set before the Try, so even an exception thrown at the first statement reports "DGCX" in
        ' the failure text.
        Dim segMsg As String = "DGCX"
        Try
            Dim funcResp As New FuncResponse
            funcResp.bStatus = False
            Dim dtScripData As DataTable

            Dim sprocName As String = ""
            Dim oclsAdo As New clsADO

            '***Open With Database

            '**Passing Parameters
            sprocName = "Proc_DGCXSummary"

            oclsAdo.BuildNewSQLCommand(sprocName)
            oclsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stSummReq.LoginID.Trim, ParameterDirection.Input)
            ' Filter is sent as an Int to @GroupBy; the procedure decides how each value groups
            ' the rows.
            oclsAdo.AddParameterToSQLCommand(SqlDbType.Int, "@GroupBy", stSummReq.Filter, ParameterDirection.Input)
            ' One call sends both parameters in the order they were added above.
            dtScripData = oclsAdo.GetDataTableFromSP(Me.ConnectionString)

            If Not IsNothing(dtScripData) Then
                If dtScripData.Rows.Count >= 1 Then
                    funcResp.bStatus = True
                    funcResp.Msg = ""
                    funcResp.oRetObject = dtScripData
                Else
                    funcResp.Msg = "No " + segMsg.Trim + " Client Summary found"
                End If
            Else
                funcResp.Msg = "Unable to get " + segMsg.Trim + " Client Summary"
            End If

            Return funcResp

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process " + segMsg.Trim + " Client Summary"}
        End Try
    End Function
    ''' <summary>
    ''' Fetches MCX margin shortfall rows for one login; the only input is the trimmed LoginID.
    ''' </summary>
    Public Function GetMCXMarginShortfallData(ByVal stSendReq As ClientPositionDataRequest) As FuncResponse
        Try
            Dim funcResp As New FuncResponse
            funcResp.bStatus = False
            Dim dtMargin As DataTable

            Dim sprocName As String = ""
            Dim oclsAdo As New clsADO

            '***Open With Database

            '**Passing Parameters
            sprocName = g_SP_PROC_MCXMarginShortFall
            oclsAdo.BuildNewSQLCommand(sprocName)

            oclsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stSendReq.LoginID.Trim, ParameterDirection.Input)
            ' A table with rows is the only case where bStatus becomes True; it is set last, after
            ' Msg and oRetObject are filled.
            dtMargin = oclsAdo.GetDataTableFromSP(Me.ConnectionString)

            If Not IsNothing(dtMargin) Then
                If dtMargin.Rows.Count >= 1 Then
                    funcResp.Msg = ""
                    funcResp.oRetObject = dtMargin
                    funcResp.bStatus = True
                Else
                    ' An empty table means the procedure ran but returned no shortfall rows, and
                    ' this is reported as a failure.
                    funcResp.Msg = "MCX Margin ShortFall not found"
                End If
            Else
                funcResp.Msg = "Unable to get MCX Margin ShortFall Details"
            End If

            Return funcResp

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process MCX Margin ShortFall Request"}
        End Try
    End Function
    Public Function GetNCDEXMarginShortfallData(ByVal stSendReq As ClientPositionDataRequest) As FuncResponse
        Try
            Dim funcResp As New FuncResponse
            funcResp.bStatus = False
            Dim dtMargin As DataTable
            Dim sprocName As String = ""
            Dim oclsAdo As New clsADO

            '***Open With Database

            '**Passing Parameters
            sprocName = g_SP_PROC_NCDEXMarginShortFall
            oclsAdo.BuildNewSQLCommand(sprocName)

            oclsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stSendReq.LoginID.Trim, ParameterDirection.Input)
            ' The connection comes from this instance's ConnectionString, as in every method here.
            dtMargin = oclsAdo.GetDataTableFromSP(Me.ConnectionString)

            If Not IsNothing(dtMargin) Then
                If dtMargin.Rows.Count >= 1 Then
                    funcResp.Msg = ""
                    funcResp.oRetObject = dtMargin
                    funcResp.bStatus = True
                Else
                    funcResp.Msg = "NCDEX Margin ShortFall not found"
                End If
            Else
                funcResp.Msg = "Unable to get NCDEX Margin ShortFall Details"
            End If

            Return funcResp

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process NCDEX Margin ShortFall Request"}
        End Try
    End Function
    ''' <summary>
    ''' Fetches the latest MCX SPAN rows. No login is sent, so results depend only on the expiry and
    ''' option values from the request.
    ''' </summary>
    Public Function GetMCXLATESTSPAN(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim funcResp As New FuncResponse
            funcResp.bStatus = False
            Dim dt As DataTable
            Dim sprocName As String = ""
            Dim oclsAdo As New clsADO

            '***Open With Database

            '**Passing Parameters
            sprocName = g_SP_PROC_MCXLatestSPAN
            oclsAdo.BuildNewSQLCommand(sprocName)

            ' Expiry is sent as BigInt, so the request's Expiry must fit in a 64-bit integer in
            ' whatever form the procedure expects.
            oclsAdo.AddParameterToSQLCommand(SqlDbType.BigInt, "@ExpiryDt", ReqStru.Expiry, ParameterDirection.Input)
            ' DataWithZero is sent as the Int @Option; its values are read by the procedure, not
            ' by this code.
            oclsAdo.AddParameterToSQLCommand(SqlDbType.Int, "@Option", ReqStru.DataWithZero, ParameterDirection.Input)
            dt = oclsAdo.GetDataTableFromSP(Me.ConnectionString)

            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    funcResp.Msg = ""
                    funcResp.oRetObject = dt
                    funcResp.bStatus = True
                Else
                    ' Reached when the procedure returns a table with no rows for this expiry and
                    ' option.
                    funcResp.Msg = "MCX LATEST MCX SPAN not found"
                End If
            Else
                funcResp.Msg = "Unable to get LATEST MCX SPAN Details"
            End If

            Return funcResp

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process LATEST MCX SPAN Request"}
        End Try
    End Function
    Public Function GetUCXLATESTSPAN(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim funcResp As New FuncResponse
            funcResp.bStatus = False
            Dim dt As DataTable

            Dim sprocName As String = ""
            Dim oclsAdo As New clsADO

            '***Open With Database

            '**Passing Parameters
            sprocName = g_SP_PROC_UCXLatestSPAN
            oclsAdo.BuildNewSQLCommand(sprocName)

            oclsAdo.AddParameterToSQLCommand(SqlDbType.BigInt, "@ExpiryDt", ReqStru.Expiry, ParameterDirection.Input)
            oclsAdo.AddParameterToSQLCommand(SqlDbType.Int, "@Option", ReqStru.DataWithZero, ParameterDirection.Input)
            ' Nothing and empty results are told apart below, as in the other SPAN methods.
            dt = oclsAdo.GetDataTableFromSP(Me.ConnectionString)

            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    funcResp.Msg = ""
                    funcResp.oRetObject = dt
                    funcResp.bStatus = True
                Else
                    funcResp.Msg = "UCX LATEST SPAN not found"
                End If
            Else
                funcResp.Msg = "Unable to get LATEST UCX SPAN Details"
            End If

            Return funcResp

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process LATEST UCX SPAN Request"}
        End Try
    End Function
    ''' <summary>
    ''' Runs the NSE currency latest-SPAN procedure with the same expiry and option parameters as
    ''' the MCX and UCX methods.
    ''' </summary>
    Public Function GetNSECurrencyLatestSpan(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim funcResp As New FuncResponse
            funcResp.bStatus = False
            Dim dt As DataTable
            Dim sprocName As String = ""
            Dim oclsAdo As New clsADO

            '***Open With Database

            '**Passing Parameters
            sprocName = g_SP_PROC_NSECurrencyLatestSpan
            oclsAdo.BuildNewSQLCommand(sprocName)

            oclsAdo.AddParameterToSQLCommand(SqlDbType.BigInt, "@ExpiryDt", ReqStru.Expiry, ParameterDirection.Input)
            oclsAdo.AddParameterToSQLCommand(SqlDbType.Int, "@Option", ReqStru.DataWithZero, ParameterDirection.Input)

            ' The result table is returned as-is in oRetObject; no rows or columns are changed
            ' here.
            dt = oclsAdo.GetDataTableFromSP(Me.ConnectionString)

            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    funcResp.Msg = ""
                    funcResp.oRetObject = dt
                    funcResp.bStatus = True
                Else
                    funcResp.Msg = "NSE-SX LATEST  SPAN not found"
                End If
            Else
                funcResp.Msg = "Unable to get LATEST NSE-SX SPAN Details"
            End If

            Return funcResp

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process LATEST NSE-SX SPAN Request"}
        End Try
    End Function
    ''' <summary>
    ''' BSE version of GetNSECurrencyLatestSpan; only the procedure constant and the message text
    ''' differ.
    ''' </summary>
    Public Function GetBSECurrencyLatestSpan(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim funcResp As New FuncResponse
            funcResp.bStatus = False
            Dim dt As DataTable
            Dim sprocName As String = ""
            Dim oclsAdo As New clsADO

            '***Open With Database

            '**Passing Parameters
            sprocName = g_SP_PROC_BSECurrencyLatestSpan
            oclsAdo.BuildNewSQLCommand(sprocName)

            oclsAdo.AddParameterToSQLCommand(SqlDbType.BigInt, "@ExpiryDt", ReqStru.Expiry, ParameterDirection.Input)
            oclsAdo.AddParameterToSQLCommand(SqlDbType.Int, "@Option", ReqStru.DataWithZero, ParameterDirection.Input)

            ' Failure messages name BSE-SX, so a caller showing Msg can tell which source failed.
            dt = oclsAdo.GetDataTableFromSP(Me.ConnectionString)

            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    funcResp.Msg = ""
                    funcResp.oRetObject = dt
                    funcResp.bStatus = True
                Else
                    funcResp.Msg = "BSE-SX LATEST  SPAN not found"
                End If
            Else
                funcResp.Msg = "Unable to get LATEST BSE-SX SPAN Details"
            End If

            Return funcResp

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process LATEST BSE-SX SPAN Request"}
        End Try
    End Function
    ''' <summary>
    ''' Same expiry and option parameters as the other SPAN methods, plus an optional segment
    ''' parameter that is added only if the procedure declares it.
    ''' </summary>
    Public Function GetNCDEXLATESTSPAN(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim funcResp As New FuncResponse
            funcResp.bStatus = False
            Dim dt As DataTable
            Dim sprocName As String = ""
            Dim oclsAdo As New clsADO

            '***Open With Database

            '**Passing Parameters
            sprocName = g_SP_PROC_NCDEXLatestSPAN
            oclsAdo.BuildNewSQLCommand(sprocName)

            oclsAdo.AddParameterToSQLCommand(SqlDbType.BigInt, "@ExpiryDt", ReqStru.Expiry, ParameterDirection.Input)
            oclsAdo.AddParameterToSQLCommand(SqlDbType.Int, "@Option", ReqStru.DataWithZero, ParameterDirection.Input)

            ' Asks the database through isParameterExists whether the procedure has an @Seg
            ' parameter before adding it. This lets the call work with the procedure whether or
            ' not it takes @Seg, at the cost of one extra lookup per request.
            If isParameterExists(g_SP_PROC_NCDEXLatestSPAN, "@Seg", ConnectionString) Then
                ' ReqStru.Seg is sent as an Int and only when the check above succeeds; otherwise
                ' the procedure runs with just the two parameters.
                oclsAdo.AddParameterToSQLCommand(SqlDbType.Int, "@seg", ReqStru.Seg, ParameterDirection.Input)
            End If

            dt = oclsAdo.GetDataTableFromSP(Me.ConnectionString)

            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    funcResp.Msg = ""
                    funcResp.oRetObject = dt
                    funcResp.bStatus = True
                Else
                    funcResp.Msg = "NCDEX LATEST SPAN not found"
                End If
            Else
                funcResp.Msg = "Unable to get LATEST NCDEX SPAN Details"
            End If

            Return funcResp

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process LATEST NCDEX SPAN Request"}
        End Try
    End Function
    Public Function GetCURRENCYLATESTSPAN(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim funcResp As New FuncResponse
            funcResp.bStatus = False
            Dim dt As DataTable
            Dim sprocName As String = ""
            Dim oclsAdo As New clsADO

            '***Open With Database

            '**Passing Parameters
            sprocName = g_SP_PROC_CurrencyLatestSPAN
            oclsAdo.BuildNewSQLCommand(sprocName)

            oclsAdo.AddParameterToSQLCommand(SqlDbType.Int, "@Segment", ReqStru.DataWithZero, ParameterDirection.Input)
            ' Because the type is Int here, an Expiry that needs more than 32 bits does not fit
            ' this parameter.
            oclsAdo.AddParameterToSQLCommand(SqlDbType.Int, "@ExpiryDt", ReqStru.Expiry, ParameterDirection.Input)

            dt = oclsAdo.GetDataTableFromSP(Me.ConnectionString)

            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    funcResp.Msg = ""
                    funcResp.oRetObject = dt
                    funcResp.bStatus = True
                Else
                    ' The leading space is part of the message text returned to the caller.
                    funcResp.Msg = " Currency Latest SPAN not found"
                End If
            Else
                funcResp.Msg = "Unable to get Currency Latest SPAN Details"
            End If

            Return funcResp

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Currency Latest SPAN Request"}
        End Try
    End Function
    ''' <summary>
    ''' Fetches consolidated currency margin report rows for one login; as with the shortfall
    ''' methods, the trimmed LoginID is the only input.
    ''' </summary>
    Public Function GetCONCurrencyMarginReportData(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim funcResp As New FuncResponse
            funcResp.bStatus = False
            Dim dt As DataTable
            Dim sprocName As String = ""
            Dim oclsAdo As New clsADO

            '***Open With Database

            '**Passing Parameters
            sprocName = g_SP_PROC_CON_CurrencyMarginReport
            oclsAdo.BuildNewSQLCommand(sprocName)

            oclsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, ParameterDirection.Input)
            ' The call uses the same connection string as the rest of the class, so all these
            ' reports read from one database.
            dt = oclsAdo.GetDataTableFromSP(Me.ConnectionString)

            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    funcResp.Msg = ""
                    funcResp.oRetObject = dt
                    funcResp.bStatus = True
                Else
                    funcResp.Msg = " Currency Margin Data not found"
                End If
            Else
                funcResp.Msg = "Unable to get Currency Margin Data"
            End If

            Return funcResp

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Currency Margin Data Request"}
        End Try
    End Function
    Public Function GetCombinedScripWiseCommodityQty(ByVal stScripReq As ClientPosnRequest) As FuncResponse
        Try
            Dim dtScripBrokerage As DataTable
            Dim oclsAdo As clsADO
            Dim funcResp As New FuncResponse
            Dim sprocName As String = ""

            sprocName = ""
            oclsAdo = New clsADO

            '**Passing Parameter

            sprocName = g_SP_PROC_CommodityScripWiseQty
            oclsAdo.BuildNewSQLCommand(sprocName)

            ' ClientCode is trimmed before it is sent, so padded scrip names still match in the
            ' procedure; a Nothing ClientCode throws and is turned into the failed response.
            oclsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripName", stScripReq.ClientCode.Trim, ParameterDirection.Input)
            oclsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stScripReq.LoginID.Trim, ParameterDirection.Input)
            dtScripBrokerage = oclsAdo.GetDataTableFromSP(Me.ConnectionString)


            ' bStatus is set to False only after the query runs, so its value is fixed by the
            ' checks below and not by any earlier step.
            funcResp.bStatus = False
            If Not IsNothing(dtScripBrokerage) Then
                If dtScripBrokerage.Rows.Count >= 1 Then
                    funcResp.bStatus = True
                    funcResp.Msg = ""
                    funcResp.oRetObject = dtScripBrokerage
                Else
                    funcResp.bStatus = False
                    ' Reached when the procedure returns a table with no rows for this scrip and
                    ' login.
                    funcResp.Msg = " No Commodity Scrip Wise Data Not found "
                End If
            Else
                funcResp.Msg = " Unable to Get Scrip Wise Commodity Qty Data."
            End If


            Return funcResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process Get Scrip Wise Commodity Qty Data."}
        End Try
    End Function
    Public Function GetCombinedScripWiseCurrQty(ByVal stScripReq As ClientPosnRequest) As FuncResponse
        Try
            Dim dtScripBrokerage As DataTable
            Dim oclsAdo As clsADO
            Dim funcResp As New FuncResponse
            Dim sprocName As String = ""

            sprocName = ""
            oclsAdo = New clsADO

            '**Passing Parameter

            sprocName = g_SP_PROC_CurrencyScripWiseQty
            oclsAdo.BuildNewSQLCommand(sprocName)

            oclsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripName", stScripReq.ClientCode.Trim, ParameterDirection.Input)
            oclsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stScripReq.LoginID.Trim, ParameterDirection.Input)
            ' The result goes through the same three-way check: Nothing, empty, or a table with
            ' rows.
            dtScripBrokerage = oclsAdo.GetDataTableFromSP(Me.ConnectionString)


            funcResp.bStatus = False
            If Not IsNothing(dtScripBrokerage) Then
                If dtScripBrokerage.Rows.Count >= 1 Then
                    funcResp.bStatus = True
                    funcResp.Msg = ""
                    funcResp.oRetObject = dtScripBrokerage
                Else
                    funcResp.bStatus = False
                    funcResp.Msg = " No Currency Scrip Wise Data Not found "
                End If
            Else
                funcResp.Msg = " Unable to Get Scrip Wise Currency Qty Data."
            End If


            Return funcResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process Get Scrip Wise Currency Qty Data."}
        End Try
    End Function
    ''' <summary>
    ''' Gets per-scrip currency detail rows filtered by scrip, expiry, login and segment. On success
    ''' it wraps the table in an stClientDetails, so callers must cast oRetObject to that type and
    ''' not to DataTable.
    ''' </summary>
    Public Function GetCombinedScripWiseCurrQtyDetails(ByVal stScripReq As ClientPosnRequest) As FuncResponse
        Try
            Dim dtScripBrokerage As DataTable
            Dim oclsAdo As clsADO
            Dim funcResp As New FuncResponse
            ' Created before the query runs; it is placed in oRetObject only when rows come back,
            ' and is otherwise dropped.
            Dim stScripData As New stClientDetails
            Dim sprocName As String = ""

            sprocName = ""
            oclsAdo = New clsADO

            '**Passing Parameter

            sprocName = g_SP_PROC_CurrencyScripWiseQtyDetails
            oclsAdo.BuildNewSQLCommand(sprocName)

            oclsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripName", stScripReq.ClientCode.Trim, ParameterDirection.Input)
            ' Expiry is sent as VarChar here, unlike the numeric expiry parameters in the SPAN
            ' methods, so its value is turned into text for the procedure.
            oclsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@Expiry", stScripReq.Expiry, ParameterDirection.Input)
            oclsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stScripReq.LoginID.Trim, ParameterDirection.Input)
            ' Segment is trimmed like the other text inputs, so " MCX " and "MCX" reach the
            ' procedure as the same value.
            oclsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stScripReq.Segment.Trim, ParameterDirection.Input)

            dtScripBrokerage = oclsAdo.GetDataTableFromSP(Me.ConnectionString)


            funcResp.bStatus = False
            If Not IsNothing(dtScripBrokerage) Then
                If dtScripBrokerage.Rows.Count >= 1 Then
                    funcResp.bStatus = True
                    funcResp.Msg = ""
                    ' The table goes into the dtClientData field of stClientDetails, which becomes
                    ' the returned object.
                    stScripData.dtClientData = dtScripBrokerage
                    funcResp.oRetObject = stScripData
                Else
                    funcResp.bStatus = False
                    funcResp.Msg = " No Currency Scrip Wise Details Not found "
                End If
            Else
                funcResp.Msg = " Unable to Get Scrip Wise Currency Qty Details "
            End If

            Return funcResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process Get Scrip Wise Currency Qty Details "}
        End Try
    End Function
    ''' <summary>
    ''' Commodity version of GetCombinedScripWiseCurrQtyDetails: the same four parameters, the same
    ''' stClientDetails wrapping on success, and a different procedure constant.
    ''' </summary>
    Public Function GetCombinedScripWiseCommodityQtyDetails(ByVal stScripReq As ClientPosnRequest) As FuncResponse
        Try
            Dim dtScripBrokerage As DataTable
            Dim oclsAdo As clsADO
            Dim funcResp As New FuncResponse
            Dim stScripData As New stClientDetails
            Dim sprocName As String = ""

            sprocName = ""
            oclsAdo = New clsADO

            '**Passing Parameter

            sprocName = g_SP_PROC_CommodityScripWiseQtyDetails
            oclsAdo.BuildNewSQLCommand(sprocName)

            oclsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripName", stScripReq.ClientCode.Trim, ParameterDirection.Input)
            oclsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@Expiry", stScripReq.Expiry, ParameterDirection.Input)
            oclsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stScripReq.LoginID.Trim, ParameterDirection.Input)
            oclsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stScripReq.Segment.Trim, ParameterDirection.Input)

            ' All four parameters are sent in one call; if any of the trimmed fields is Nothing,
            ' the earlier Trim throws and the Catch returns the "Failed to Process" response.
            dtScripBrokerage = oclsAdo.GetDataTableFromSP(Me.ConnectionString)


            funcResp.bStatus = False
            If Not IsNothing(dtScripBrokerage) Then
                If dtScripBrokerage.Rows.Count >= 1 Then
                    funcResp.bStatus = True
                    funcResp.Msg = ""
                    ' Wrapping the table in stClientDetails, instead of returning it directly, is
                    ' what separates these two Details methods from the rest of the class.
                    stScripData.dtClientData = dtScripBrokerage
                    funcResp.oRetObject = stScripData
                Else
                    funcResp.bStatus = False
                    funcResp.Msg = " No Commodity Scrip Wise Details Not found "
                End If
            Else
                funcResp.Msg = " Unable to Get Scrip Wise Commodity Qty Details "
            End If

            Return funcResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process Get Scrip Wise Commodity Qty Details "}
        End Try
    End Function
End Class
