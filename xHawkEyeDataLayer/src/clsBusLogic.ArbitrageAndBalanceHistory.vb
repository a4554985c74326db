' Each public function runs one stored procedure through a new clsADO instance, binds fields from
' its request as input parameters, executes against the inherited ConnectionString, and wraps the
' returned DataTable in a FuncResponse. Outcomes fall into three cases: bStatus True with the
' table in oRetObject when it holds at least one row, bStatus False with a "not found" message for
' an empty table, and bStatus False with an "unable to" message when no table comes back.
' Exceptions raised inside each Try, including a NullReferenceException from calling Trim on an
' unset request field, go to ErrorLog and are replaced by a new failed FuncResponse rather than
' rethrown. The functions share no state with each other beyond the connection string, and
' GetHistoryDates alone chooses its procedure at run time from a segment code.
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient

Imports ClassLibrary.clsADO
Imports ClassLibrary.mdlDatabase
Imports ClassLibrary.mdlStructure
Imports ClassLibrary.mdlCommon
Imports xHawkEyeStructures.mdlStructures

Partial Public Class clsBusLogic
    Inherits clsLimit
    Public Function GetBSEGroupWiseCashQty(ByVal stScripReq As ClientPosnRequest) As FuncResponse
        Try
            Dim oClsAdo As clsADO
            Dim oRetResp As New FuncResponse
            Dim oDt As DataTable
            oClsAdo = New clsADO
            oClsAdo.BuildNewSQLCommand(g_SP_PROC_BSEGroupWiseCashQty)
            ' Both values are trimmed before binding, so " A " and "A" send the same group; a
            ' Series or LoginID left as Nothing makes Trim throw, and the call ends in the Catch
            ' branch.
            oClsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@GrpName", stScripReq.Series.Trim(), ParameterDirection.Input)
            oClsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stScripReq.LoginID.Trim(), ParameterDirection.Input)

            oDt = oClsAdo.GetDataTableFromSP(Me.ConnectionString)
            ' False is the default so that the branch where no table is returned, which only sets
            ' Msg, still reports failure.
            oRetResp.bStatus = False
            If Not IsNothing(oDt) Then
                ' An empty but non-null table counts as "not found", separate from the Nothing
                ' case; bStatus is False in both, so only the message tells a caller which of the
                ' two happened.
                If oDt.Rows.Count >= 1 Then
                    oRetResp.bStatus = True
                    oRetResp.Msg = ""
                    oRetResp.oRetObject = oDt
                Else
                    oRetResp.bStatus = False
                    oRetResp.Msg = " BSE Group Wise Cash Data Not found "
                End If
            Else
                oRetResp.Msg = " Unable to get BSE Group Wise Cash Qty."
            End If
            Return oRetResp
        Catch ex As Exception
            Call ErrorLog(ex)
            ' A new FuncResponse is built here because oRetResp was declared inside the Try block
            ' and is out of scope in Catch; oRetObject is therefore left unset on this path.
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get BSE Group Wise Cash Qty."}
        End Try
    End Function
    ''' <summary>
    ''' Fetches combined commodity data for the EVNOBEX view; TradedToday is bound as an Int while
    ''' LoginID and FilterOption go as trimmed VarChar, so the filter text reaches the procedure
    ''' without surrounding spaces.
    ''' </summary>
    Public Function EVNOBEXCombinedCommodity(ByVal stScripReq As stEVNOBEXDataRequest) As FuncResponse
        Try
            Dim oClsAdo As clsADO
            Dim oRetResp As New FuncResponse
            Dim oDt As DataTable
            ' Failure is set before any work starts, so every path except a non-empty table leaves
            ' bStatus False.
            oRetResp.bStatus = False
            oClsAdo = New clsADO
            oClsAdo.BuildNewSQLCommand(g_SP_PROC_EVNOBEX_CommodityCombined)
            oClsAdo.AddParameterToSQLCommand(SqlDbType.Int, "@TradedToday", stScripReq.TradedToday, ParameterDirection.Input)
            oClsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stScripReq.LoginID.Trim(), ParameterDirection.Input)
            oClsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@FilterOption", stScripReq.FilterOption.Trim(), ParameterDirection.Input)
            oDt = oClsAdo.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(oDt) Then
                If oDt.Rows.Count >= 1 Then
                    oRetResp.bStatus = True
                    oRetResp.Msg = ""
                    oRetResp.oRetObject = oDt
                Else
                    oRetResp.Msg = "No Data For EVNOBEX Commodity Combined"
                End If
            Else
                oRetResp.Msg = "Unable to Get EVNOBEX Commodity Combined"
            End If
            Return oRetResp
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For EVNOBEX Commodity Combined"}
        End Try
    End Function


    Public Function GetBSEGroupWiseCashQtyDetails(ByVal stScripReq As ClientPosnRequest) As FuncResponse
        Try
            Dim oClsAdo As clsADO
            Dim oRetResp As New FuncResponse
            Dim oDt As DataTable
            Dim oClientDetails As New stClientDetails

            oClsAdo = New clsADO
            oClsAdo.BuildNewSQLCommand(g_SP_PROC_BSEGroupWiseCashQtyDetails)
            oClsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripCode", stScripReq.ClientCode.Trim(), ParameterDirection.Input)
            oClsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stScripReq.LoginID.Trim(), ParameterDirection.Input)
            oDt = oClsAdo.GetDataTableFromSP(Me.ConnectionString)
            oRetResp.bStatus = False
            If Not IsNothing(oDt) Then
                If oDt.Rows.Count >= 1 Then
                    oRetResp.bStatus = True
                    oRetResp.Msg = ""
                    oRetResp.oRetObject = oDt

                Else
                    oRetResp.Msg = " BSE Group Wise Client Details Not found."
                End If
            Else
                oRetResp.Msg = " Unable to get BSE Group Wise Client Details."
            End If
            Return oRetResp
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get BSE Group Wise Client Details."}
        End Try
    End Function

    ''' <summary>
    ''' Returns branch-wise ledger balance history filtered by login, segment and data date.
    ''' </summary>
    Public Function GetBranchWiseledBalHistoryData(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim oClsAdo As clsADO
            Dim oRetResp As New FuncResponse
            Dim oDt As DataTable
            oClsAdo = New clsADO
            oClsAdo.BuildNewSQLCommand(g_SP_Proc_ShowBranchWiseLedgerHistory)
            oClsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim(), ParameterDirection.Input)
            oClsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", ReqStru.Segment.Trim(), ParameterDirection.Input)
            ' Expiry carries the data date and is bound as VarChar without the Trim applied to the
            ' other fields, so its text goes to the procedure as supplied.
            oClsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@DataDt", ReqStru.Expiry, ParameterDirection.Input)
            oDt = oClsAdo.GetDataTableFromSP(Me.ConnectionString)

            oRetResp.bStatus = False
            If Not IsNothing(oDt) Then
                If oDt.Rows.Count >= 1 Then
                    oRetResp.Msg = ""
                    oRetResp.bStatus = True
                    oRetResp.oRetObject = oDt
                Else
                    oRetResp.Msg = "Branch Wise Ledger Balance History Data Not Found "
                End If
            Else
                oRetResp.Msg = "Unable to process for Branch Wise Ledger Balance History Data"
            End If
            Return oRetResp
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Request for Branch Wise Ledger Balance History Data"}
        End Try
    End Function


    Public Function GetBranchWiseledBalHistoryDetails(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim oClsAdo As clsADO
            Dim oRetResp As New FuncResponse
            Dim oDt As DataTable
            oRetResp.bStatus = False
            oClsAdo = New clsADO
            oClsAdo.BuildNewSQLCommand(g_SP_Proc_ShowLedgerBranchHistory)
            oClsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", ReqStru.ClientCode.Trim(), ParameterDirection.Input)
            oClsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@DataDt", ReqStru.Expiry, ParameterDirection.Input)
            oClsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim(), ParameterDirection.Input)
            oClsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", ReqStru.Segment.Trim(), ParameterDirection.Input)
            oDt = oClsAdo.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(oDt) Then
                If oDt.Rows.Count >= 1 Then
                    oRetResp.Msg = ""
                    oRetResp.bStatus = True
                    oRetResp.oRetObject = oDt
                Else
                    oRetResp.Msg = "Client Ledger Balance History Data Not Found "
                End If
            Else
                oRetResp.Msg = "Unable to process for Client Ledger Balance History Data"
            End If
            Return oRetResp
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Request for Client Ledger Balance History Data"}
        End Try
    End Function
    ''' <summary>
    ''' Runs the ArbitrageReportVI procedure with no bound parameters and returns its table under
    ''' the same three-outcome rule as the other functions.
    ''' </summary>
    Public Function ArbitrageReportVI(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim oClsAdo As clsADO
            Dim oRetResp As New FuncResponse
            Dim oDt As DataTable
            oRetResp.bStatus = False
            oClsAdo = New clsADO
            oClsAdo.BuildNewSQLCommand(g_SP_Proc_ArbitrageReportVI)
            oDt = oClsAdo.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(oDt) Then
                If oDt.Rows.Count >= 1 Then
                    oRetResp.Msg = ""
                    oRetResp.bStatus = True
                    oRetResp.oRetObject = oDt
                Else
                    oRetResp.Msg = "ArbitrageReport-VI Data Not Found "
                End If
            Else
                oRetResp.Msg = "Unable to process for ArbitrageReport-VI"
            End If
            Return oRetResp
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Request for ArbitrageReport-VI"}
        End Try
    End Function


    ''' <summary>
    ''' Same shape as ArbitrageReportVI but against the IX procedure; its messages name report IX,
    ''' so a caller can tell which report failed.
    ''' </summary>
    Public Function ArbitrageReportIX(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim oClsAdo As clsADO
            Dim oRetResp As New FuncResponse
            Dim oDt As DataTable
            oRetResp.bStatus = False
            oClsAdo = New clsADO
            oClsAdo.BuildNewSQLCommand(g_SP_Proc_ArbitrageReportIX)
            oDt = oClsAdo.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(oDt) Then
                If oDt.Rows.Count >= 1 Then
                    oRetResp.Msg = ""
                    oRetResp.bStatus = True
                    oRetResp.oRetObject = oDt
                Else
                    oRetResp.Msg = "ArbitrageReport-IX Data Not Found "
                End If
            Else
                oRetResp.Msg = "Unable to process for ArbitrageReport-IX"
            End If
            Return oRetResp
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Request for ArbitrageReport-IX"}
        End Try
    End Function

    ''' <summary>
    ''' Takes stClientPosnRequestNew rather than ClientPosnRequest, and the trimmed LoginID is the
    ''' only value the VII procedure receives from it.
    ''' </summary>
    Public Function ArbitrageReportVII(ByVal ReqStru As stClientPosnRequestNew) As FuncResponse
        Try
            Dim oClsAdo As clsADO
            Dim oRetResp As New FuncResponse
            Dim oDt As DataTable
            oRetResp.bStatus = False
            oClsAdo = New clsADO
            oClsAdo.BuildNewSQLCommand(g_SP_Proc_ArbitrageReportVII)
            oClsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim(), ParameterDirection.Input)
            oDt = oClsAdo.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(oDt) Then
                If oDt.Rows.Count >= 1 Then
                    oRetResp.Msg = ""
                    oRetResp.bStatus = True
                    oRetResp.oRetObject = oDt
                Else
                    oRetResp.Msg = "ArbitrageReport-VII Data Not Found "
                End If
            Else
                oRetResp.Msg = "Unable to process for ArbitrageReport-VII"
            End If
            Return oRetResp
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Request for ArbitrageReport-VII"}
        End Try
    End Function

    Public Function ArbitrageReportVIII(ByVal ReqStru As stClientPosnRequestNew) As FuncResponse
        Try
            Dim oClsAdo As clsADO
            Dim oRetResp As New FuncResponse
            Dim oDt As DataTable
            oRetResp.bStatus = False
            oClsAdo = New clsADO
            oClsAdo.BuildNewSQLCommand(g_SP_Proc_ArbitrageReportVIII)
            oClsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim(), ParameterDirection.Input)
            oDt = oClsAdo.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(oDt) Then
                If oDt.Rows.Count >= 1 Then
                    oRetResp.Msg = ""
                    oRetResp.bStatus = True
                    oRetResp.oRetObject = oDt
                Else
                    oRetResp.Msg = "ArbitrageReport-VIII Data Not Found "
                End If
            Else
                oRetResp.Msg = "Unable to process for ArbitrageReport-VIII"
            End If
            Return oRetResp
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Request for ArbitrageReport-VIII"}
        End Try
    End Function

    ''' <summary>
    ''' Fetches zone remarks for a client code passed as a plain string rather than inside a request
    ''' structure.
    ''' </summary>
    Public Function ZoneRemarks(ByVal sCtCode As String) As FuncResponse
        Try
            Dim oClsAdo As clsADO
            Dim oRetResp As New FuncResponse
            Dim oDt As DataTable

            oRetResp.bStatus = False
            oClsAdo = New clsADO
            ' The procedure name is a literal here, unlike the g_SP constants used by the other
            ' functions, so renaming the procedure means editing this string.
            oClsAdo.BuildNewSQLCommand("Proc_GetZoneRemarks")
            ' sCtCode is bound without Trim, so unlike the other functions any surrounding spaces
            ' reach the procedure as given.
            oClsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", sCtCode, ParameterDirection.Input)
            oDt = oClsAdo.GetDataTableFromSP(Me.ConnectionString)

            If Not IsNothing(oDt) Then
                If oDt.Rows.Count >= 1 Then
                    oRetResp.bStatus = True
                    oRetResp.Msg = ""
                    oRetResp.oRetObject = oDt
                Else
                    ' The empty-table case is reported to the caller as a missing client code.
                    oRetResp.Msg = "Client Code does not exists"
                End If
            Else
                oRetResp.Msg = "Unable to get Details"
            End If
            Return oRetResp
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process"}
        End Try
    End Function

    ''' <summary>
    ''' Returns the corpus table from a procedure call with no bound parameters, under the shared
    ''' three-outcome rule.
    ''' </summary>
    Public Function CorpusData(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim oClsAdo As clsADO
            Dim oRetResp As New FuncResponse
            Dim oDt As DataTable
            oRetResp.bStatus = False
            oClsAdo = New clsADO
            oClsAdo.BuildNewSQLCommand(g_SP_Proc_CorpusData)
            oDt = oClsAdo.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(oDt) Then
                If oDt.Rows.Count >= 1 Then
                    oRetResp.Msg = ""
                    oRetResp.bStatus = True
                    oRetResp.oRetObject = oDt
                Else
                    oRetResp.Msg = "Corpus Data Not Found "
                End If
            Else
                oRetResp.Msg = "Unable to process for Corpus Data"
            End If
            Return oRetResp
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Request for ArbitrageReport-VI"}
        End Try
    End Function

    ''' <summary>
    ''' Returns total-securities report details from g_SP_Proc_TotalSecurities, also called with no
    ''' bound parameters.
    ''' </summary>
    Public Function TotalSecuritiesNewReportdetails(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim oClsAdo As clsADO
            Dim oRetResp As New FuncResponse
            Dim oDt As DataTable
            oRetResp.bStatus = False
            oClsAdo = New clsADO
            oClsAdo.BuildNewSQLCommand(g_SP_Proc_TotalSecurities)
            oDt = oClsAdo.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(oDt) Then
                If oDt.Rows.Count >= 1 Then
                    oRetResp.Msg = ""
                    oRetResp.bStatus = True
                    oRetResp.oRetObject = oDt
                Else
                    oRetResp.Msg = "Total Securities Data Not Found "
                End If
            Else
                oRetResp.Msg = "Unable to process for Total Securities"
            End If
            Return oRetResp
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Request for Total Securities"}
        End Try
    End Function

    ''' <summary>
    ''' Returns the available history dates for one segment code; the code selects both the
    ''' procedure (client-position or ledger-balance history dates) and the label spliced into every
    ''' message.
    ''' </summary>
    Public Function GetHistoryDates(ByVal sSearchBy As String) As FuncResponse
        ' msg is declared before Try so the Catch block can still use the label already chosen,
        ' producing for example "Failed to Process For  MCX Client Position  History Dates" if the
        ' query throws after "MCXCL" matched.
        Dim msg As String = ""
        Try
            Dim oRetResp As New FuncResponse
            oRetResp.bStatus = False
            Dim strSP As String = ""
            ' Matching is exact and case-sensitive after Trim: " MCXCL " selects the
            ' client-position procedure with label " MCX Client Position ", but "mcxcl" matches
            ' nothing. "LB", "NSECurrLB", "MCXCurrLB", "MCXLB" and "NCDEXLB" share the ledger
            ' procedure and label, while the codes ending in CL share the client-position
            ' procedure, each except "CL" with a segment-named label.
            If sSearchBy.Trim() = "CL" Then
                strSP = g_SP_Proc_GetClientPosnHistoryDate
                msg = " Client Postion "
            ElseIf sSearchBy.Trim() = "LB" Then
                strSP = g_SP_Proc_GetLedgerBalHistoryDate
                msg = " Ledger Balances "
            ElseIf sSearchBy.Trim() = "NSECurrLB" Then
                strSP = g_SP_Proc_GetLedgerBalHistoryDate
                msg = " Ledger Balances "
            ElseIf sSearchBy.Trim() = "MCXCurrLB" Then
                strSP = g_SP_Proc_GetLedgerBalHistoryDate
                msg = " Ledger Balances "
            ElseIf sSearchBy.Trim() = "MCXLB" Then
                strSP = g_SP_Proc_GetLedgerBalHistoryDate
                msg = " Ledger Balances "
            ElseIf sSearchBy.Trim() = "NCDEXLB" Then
                strSP = g_SP_Proc_GetLedgerBalHistoryDate
                msg = " Ledger Balances "
            ElseIf sSearchBy.Trim() = "NseCurrCL" Then
                strSP = g_SP_Proc_GetClientPosnHistoryDate
                msg = " NSE-SX Client Position "
            ElseIf sSearchBy.Trim() = "MCXCurrCL" Then
                strSP = g_SP_Proc_GetClientPosnHistoryDate
                msg = " MCX-SX Client Position "
            ElseIf sSearchBy.Trim() = "MCXCL" Then
                strSP = g_SP_Proc_GetClientPosnHistoryDate
                msg = " MCX Client Position "
            ElseIf sSearchBy.Trim() = "NCDEXCL" Then
                strSP = g_SP_Proc_GetClientPosnHistoryDate
                msg = " NCDEX Client Position "
            End If


            ' If no code matched, strSP and msg are still empty and the call below runs with an
            ' empty procedure name; non-exception outcomes are then reported with blank labels,
            ' for example "Unable to Get  History Dates ".
            Dim oDTRet As DataTable
            Dim oClsAdo As New clsADO
            oClsAdo.BuildNewSQLCommand(strSP)
            ' The trimmed code itself, not the label, is sent as @Segment, so codes that share a
            ' procedure still reach it with distinct values, such as "MCXLB" versus "NCDEXLB".
            oClsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", sSearchBy.Trim(), ParameterDirection.Input)
            oDTRet = oClsAdo.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(oDTRet) Then
                If oDTRet.Rows.Count >= 1 Then
                    oRetResp.Msg = ""
                    oRetResp.oRetObject = oDTRet
                    oRetResp.bStatus = True
                Else
                    ' With label " Ledger Balances " this yields " Ledger Balances  History Dates
                    ' not found", where the doubled space comes from the label's trailing space.
                    oRetResp.Msg = msg + " History Dates not found"
                End If
            Else
                oRetResp.Msg = "Unable to Get " + msg + " History Dates "
            End If
            Return oRetResp
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = ("Failed to Process For " + msg + " History Dates")}
        End Try
    End Function

    Public Function GetClientledBalHistoryData(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim oClsAdo As clsADO
            Dim oRetResp As New FuncResponse
            Dim oDt As DataTable
            oRetResp.bStatus = False
            oClsAdo = New clsADO
            oClsAdo.BuildNewSQLCommand(g_SP_Proc_ShowLedgerHistory)
            oClsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", ReqStru.ClientCode.Trim(), ParameterDirection.Input)
            oClsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", ReqStru.Segment.Trim(), ParameterDirection.Input)
            oDt = oClsAdo.GetDataTableFromSP(Me.ConnectionString)

            If Not IsNothing(oDt) Then
                If oDt.Rows.Count >= 1 Then
                    oRetResp.Msg = ""
                    oRetResp.bStatus = True
                    oRetResp.oRetObject = oDt
                Else
                    oRetResp.Msg = "Client Ledger Balance History Data Not Found "
                End If
            Else
                oRetResp.Msg = "Unable to process for Client Ledger Balance History Data"
            End If
            Return oRetResp
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Request for Client Ledger Balance History Data"}
        End Try
    End Function

    ''' <summary>
    ''' Returns client position history for one client on one data date and segment, filtered by
    ''' login; ClientCode, Segment and LoginID are trimmed, while Expiry, which carries the date, is
    ''' bound as is.
    ''' </summary>
    Public Function GetClientPosnHistoryData(ByVal stScripReq As ClientPosnRequest) As FuncResponse
        Try
            Dim oClsAdo As clsADO
            Dim oRetResp As New FuncResponse
            Dim oDt As DataTable
            Dim oClientDetails As New stClientDetails
            oClsAdo = New clsADO
            oClsAdo.BuildNewSQLCommand(g_SP_Proc_ShowClientPositionHISTORY)
            oClsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stScripReq.ClientCode.Trim(), ParameterDirection.Input)
            oClsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@DataDt", stScripReq.Expiry, ParameterDirection.Input)
            oClsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stScripReq.Segment.Trim(), ParameterDirection.Input)
            oClsAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stScripReq.LoginID.Trim(), ParameterDirection.Input)
            oDt = oClsAdo.GetDataTableFromSP(Me.ConnectionString)
            ' bStatus is cleared only after the query here, but still before any branch reads it,
            ' so the Nothing branch reports failure just as it does in the functions that clear it
            ' first.
            oRetResp.bStatus = False
            If Not IsNothing(oDt) Then
                If oDt.Rows.Count >= 1 Then
                    oRetResp.bStatus = True
                    oRetResp.Msg = ""
                    oRetResp.oRetObject = oDt
                Else
                    oRetResp.Msg = " Client Position History Data Not found."
                End If
            Else
                oRetResp.Msg = " Unable to get Client Position History Data."
            End If
            Return oRetResp
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Client Position History Data."}
        End Try
    End Function
End Class
