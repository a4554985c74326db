' Runs report queries for the business-logic class. Each method builds one stored-procedure
' command through clsADO, binds values taken from a request object or from plain arguments, and
' runs it against ConnectionString to get a DataTable. Every method wraps the result in a
' FuncResponse, and sets bStatus True with oRetObject holding the table only when the table exists
' and has at least one row. The earlier methods write separate messages for an empty table, a
' missing table and an exception. The later ones preset one failure message that stays in place in
' all three cases. No state is shared between calls: each method creates its own clsADO, and
' exceptions go to ErrorLog and are not rethrown.
Imports ClassLibrary
Imports ClassLibrary.mdlStructure
Imports ClassLibrary.mdlCommon
Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeStructures.mdlStructureSynergy
Imports xHawkEyeStructures.mdlStructureSynergyMkt
Imports xHawkEyeStructures.mdlStructureDisclosure
Imports xHawkEyeStructures.mdlStructureSalesMis
Imports xHawkEyeStructures.mdlStructureSalesMisEVNOBEX

Partial Public Class clsBusLogic
    Inherits clsLimit

    ''' <summary>
    ''' Returns MCX trades for the login, filtered by DataWithZero. That value is also turned into a
    ''' word for the messages: 0 gives Rejected, 1 Cancelled, 2 Modified, and any other value leaves
    ''' the word empty. For example, DataWithZero = 1 with an empty result yields bStatus False and
    ''' Msg " Cancelled Trades Data Not found ".
    ''' </summary>
    Public Function GetMCXRCMTrds(ByVal stSummReq As ClientPosnRequest) As FuncResponse

        Try

            Dim objResp As New FuncResponse
            Dim dtData As DataTable
            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand(g_SP_PROC_MCXRCMTradesData)
            ' LoginID is trimmed before binding, so a Nothing LoginID throws here and ends in the
            ' Catch branch.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stSummReq.LoginID.Trim, ParameterDirection.Input)
            ' The same DataWithZero value drives both the procedure's @Filter and the label chosen
            ' below, so changing the numbering means changing both.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Filter", stSummReq.DataWithZero, ParameterDirection.Input)

            dtData = objADO.GetDataTableFromSP(ConnectionString)

            Dim sMessageStr As String = ""

            ' These are three separate Ifs rather than ElseIf, but the tested values are distinct,
            ' so at most one label is set.
            If (stSummReq.DataWithZero = 0) Then
                sMessageStr = " Rejected"
            End If
            If (stSummReq.DataWithZero = 1) Then
                sMessageStr = " Cancelled"
            End If
            If (stSummReq.DataWithZero = 2) Then
                sMessageStr = " Modified"
            End If

            ' Starting from False means the Nothing-table branch needs no status assignment of its
            ' own.
            objResp.bStatus = False
            If Not IsNothing(dtData) Then

                If dtData.Rows.Count >= 1 Then
                    objResp.bStatus = True
                    objResp.Msg = ""
                    objResp.oRetObject = dtData
                Else
                    objResp.bStatus = False
                    objResp.Msg = sMessageStr & " Trades Data Not found "
                End If

            Else
                ' A Nothing table gets different wording from an empty one, so the message tells a
                ' failed fetch apart from a fetch with no rows. With DataWithZero = 0 this reads "
                ' Unable to get Rejected Trades Data.", and with 5 it reads " Unable to get Trades
                ' Data.".
                objResp.Msg = " Unable to get" & sMessageStr & " Trades Data."
            End If

            Return objResp
        Catch ex As Exception
            ErrorLog(ex)
            ' The label is rebuilt here because sMessageStr, declared inside Try, is out of scope
            ' in Catch. The failure text still names the requested trade state, for example "
            ' Failed to Process get Modified Trades Data." for 2.
            Dim bResp As New FuncResponse()
            Dim sMessageStr As String = ""
            If (stSummReq.DataWithZero = 0) Then
                sMessageStr = " Rejected"
            End If
            If (stSummReq.DataWithZero = 1) Then
                sMessageStr = " Cancelled"
            End If
            If (stSummReq.DataWithZero = 2) Then
                sMessageStr = " Modified"
            End If
            bResp.bStatus = False
            bResp.Msg = " Failed to Process get" & sMessageStr & " Trades Data."
            Return bResp
        End Try

    End Function

    ''' <summary>
    ''' Mirrors GetMCXRCMTrds step for step and differs only in the NCDEX stored procedure it runs.
    ''' The same DataWithZero labels and messages apply, so a change to one method usually needs the
    ''' same change in the other.
    ''' </summary>
    Public Function GetNCDEXRCMTrds(ByVal stSummReq As ClientPosnRequest) As FuncResponse

        Try

            Dim objResp As New FuncResponse
            Dim dtData As DataTable
            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand(g_SP_PROC_NCDEXRCMTradesData)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stSummReq.LoginID.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Filter", stSummReq.DataWithZero, ParameterDirection.Input)

            dtData = objADO.GetDataTableFromSP(ConnectionString)
            Dim sMessageStr As String = ""

            If (stSummReq.DataWithZero = 0) Then
                sMessageStr = " Rejected"
            End If
            If (stSummReq.DataWithZero = 1) Then
                sMessageStr = " Cancelled"
            End If
            If (stSummReq.DataWithZero = 2) Then
                sMessageStr = " Modified"
            End If
            objResp.bStatus = False
            If Not IsNothing(dtData) Then

                If dtData.Rows.Count >= 1 Then
                    objResp.bStatus = True
                    objResp.Msg = ""
                    objResp.oRetObject = dtData
                Else
                    objResp.bStatus = False
                    objResp.Msg = sMessageStr & " Trades Data Not found "
                End If

            Else
                objResp.Msg = " Unable to get" & sMessageStr & " Trades Data."
            End If

            Return objResp
        Catch ex As Exception
            ErrorLog(ex)
            ' The label is rebuilt for the same scope reason as in the MCX method, keeping the
            ' failure text tied to the requested trade state.
            Dim bResp As New FuncResponse()
            Dim sMessageStr As String = ""
            If (stSummReq.DataWithZero = 0) Then
                sMessageStr = " Rejected"
            End If
            If (stSummReq.DataWithZero = 1) Then
                sMessageStr = " Cancelled"
            End If
            If (stSummReq.DataWithZero = 2) Then
                sMessageStr = " Modified"
            End If
            bResp.bStatus = False
            bResp.Msg = " Failed to Process get" & sMessageStr & " Trades Data."
            Return bResp
        End Try

    End Function


    Public Function GetTMClientPositionData(ByVal stClPosnReq As ClientPositionDataRequest) As FuncResponse

        Try
            Dim bResp As New FuncResponse
            Dim dtData As DataTable
            Dim objADO As New clsADO
            If stClPosnReq.Segment = "EQ" Then
                objADO.BuildNewSQLCommand(g_SP_Proc_ClientPositionDataTM)
            ElseIf stClPosnReq.Segment = "CO" Then
                objADO.BuildNewSQLCommand(g_SP_Proc_ClientPositionDataCommTM)
            ElseIf stClPosnReq.Segment = "CU" Then
                objADO.BuildNewSQLCommand(g_SP_Proc_ClientPositionDataCurrTM)
            End If
            ' ClientCode, Segment and LoginID are all trimmed, so a Nothing value in any of them
            ' throws and ends in the generic failure response.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stClPosnReq.ClientCode.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stClPosnReq.Segment.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClPosnReq.LoginID.Trim, ParameterDirection.Input)

            dtData = objADO.GetDataTableFromSP(ConnectionString)

            bResp.bStatus = False
            If Not IsNothing(dtData) Then

                If dtData.Rows.Count >= 1 Then
                    bResp.bStatus = True
                    bResp.Msg = ""
                    bResp.oRetObject = dtData
                Else
                    bResp.bStatus = False
                    ' An empty table and a Nothing table get different messages, so the caller can
                    ' tell "no rows" from "fetch failed".
                    bResp.Msg = " Client Position Data Not found "
                End If

            Else
                bResp.Msg = " Unable to Get Client Position Data."
            End If
            objADO = Nothing
            Return bResp
        Catch ex As Exception
            ErrorLog(ex)
            Dim bResp As New FuncResponse()
            bResp.bStatus = False
            bResp.Msg = " Failed to Process Get Client Position Data."
            Return bResp
        End Try

    End Function

    ''' <summary>
    ''' Always runs the equity position procedure, named here as a literal string, and ignores
    ''' whatever segment the caller sent. The parameters are the same three as in
    ''' GetTMClientPositionData, with LoginID bound first.
    ''' </summary>
    Public Function GetCLPosnTMData(ByVal stClPosnReq As ClientPositionDataRequest) As FuncResponse
        Try
            Dim bResp As New FuncResponse
            Dim dtData As DataTable
            Dim objADO As New clsADO
            ' Overwriting the request field makes the @Segment value bound below always EQ.
            stClPosnReq.Segment = "EQ"
            objADO.BuildNewSQLCommand("Proc_ClientPositionDataTM")
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClPosnReq.LoginID.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stClPosnReq.ClientCode.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stClPosnReq.Segment.Trim, ParameterDirection.Input)

            dtData = objADO.GetDataTableFromSP(ConnectionString)

            bResp.bStatus = False
            If Not IsNothing(dtData) Then

                If dtData.Rows.Count >= 1 Then
                    bResp.bStatus = True
                    bResp.Msg = ""
                    bResp.oRetObject = dtData
                Else
                    bResp.bStatus = False
                    bResp.Msg = " Client Position TM Data Not found "
                End If

            Else
                bResp.Msg = " Unable to Get Client Position TM Data."
            End If
            objADO = Nothing
            Return bResp
        Catch ex As Exception
            ErrorLog(ex)
            Dim bResp As New FuncResponse()
            bResp.bStatus = False
            bResp.Msg = " Failed to Process Get Client Position TM Data."
            Return bResp
        End Try

    End Function
    ''' <summary>
    ''' Runs the symbol-wise net position procedure with only the trimmed login. Status is set False
    ''' up front, so both the empty branch and the Nothing branch leave it False and only set Msg.
    ''' </summary>
    Public Function GetNetPositionSymbolWise(ByVal stReq As stClientPosnRequestNew) As FuncResponse
        Try
            Dim bResp As New FuncResponse
            bResp.bStatus = False
            Dim dtData As DataTable
            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand(g_SP_PROC_NetPositionSymbolWise)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)
            dtData = objADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dtData) Then
                If dtData.Rows.Count >= 1 Then
                    bResp.bStatus = True
                    bResp.Msg = ""
                    bResp.oRetObject = dtData
                Else
                    bResp.Msg = "Commodity Risk Report Data Not found"
                End If
            Else
                bResp.Msg = "Unable to get Net Position Symbol Wise Report Details."
            End If
            Return bResp
        Catch ex As Exception
            ErrorLog(ex)
            Dim bResp As New FuncResponse()
            bResp.bStatus = False
            bResp.Msg = "Failed to Process Get Commodity Risk Report details"
            Return bResp
        End Try
    End Function

#Region "Activity Profile"

    ''' <summary>
    ''' Sends the trimmed login plus three integers from the request, Filter, percent and Filter1,
    ''' each bound as Int. The method passes them through unchanged and does no range checking of
    ''' its own.
    ''' </summary>
    Public Function EquityRMSGalroria(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim objResp As New FuncResponse
            Dim dtData As DataTable
            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand(g_SP_Proc_PELVODOR_EQRMSReport)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@Filter", ReqStru.Filter, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@Percent", ReqStru.percent, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@Filter1", ReqStru.Filter1, ParameterDirection.Input)
            dtData = objADO.GetDataTableFromSP(ConnectionString)
            objResp.bStatus = False
            If Not IsNothing(dtData) Then
                If dtData.Rows.Count >= 1 Then
                    objResp.bStatus = True
                    objResp.Msg = ""
                    objResp.oRetObject = dtData
                Else
                    objResp.bStatus = False
                    objResp.Msg = "Equity RMS  Data not found "
                End If
            Else
                objResp.Msg = " Unable to get Equity RMS Data "
            End If
            Return objResp
        Catch ex As Exception
            ErrorLog(ex)
            ' The failure response is built inline with an object initializer and carries the same
            ' False status as the other failure branches.
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process Equity RMS Data "}
        End Try
    End Function

#End Region

#Region "PELVODOR Intraday Snapshot"

    ''' <summary>
    ''' Uses the preset-message pattern. Msg holds a failure text before the Try, and only a
    ''' non-empty table replaces it with an empty string. So an empty table, a Nothing table and an
    ''' exception all return bStatus False with that same text. UserID is bound untrimmed.
    ''' </summary>
    Public Function GetIntradaySnapShot(ByVal oBrokGridDataReq As DataReqStructNew) As FuncResponse

        Dim objResp As New FuncResponse
        objResp.Msg = "Unable to Process GetBrokDataDateWise "

        Try

            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand("Proc_CDB_Intraday")
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", oBrokGridDataReq.UserID, ParameterDirection.Input)
            Dim dtData As DataTable = objADO.GetDataTableFromSP(ConnectionString)
            ' The negated OrElse reads as "table exists and has rows". Short-circuiting keeps
            ' Rows.Count from being read on a Nothing table.
            If Not (IsNothing(dtData) OrElse dtData.Rows.Count < 1) Then
                objResp.bStatus = True
                objResp.oRetObject = dtData
                objResp.Msg = ""
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
        ' Returning after the Try gives a single exit, so the preset message reaches the caller in
        ' every failure case.
        Return objResp

    End Function


#End Region


#Region "Synergy Jobbers"

    Public Function GetJobbersDetails(ByVal oBrokGridDataReq As SynDataReqStructNew) As FuncResponse

        Dim objResp As New FuncResponse
        objResp.Msg = "Unable to Process Jobbers Details "

        Try

            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand("Proc_JobDetails")
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", oBrokGridDataReq.UserID, ParameterDirection.Input)
            Dim dtData As DataTable = objADO.GetDataTableFromSP(ConnectionString)
            If Not (IsNothing(dtData) OrElse dtData.Rows.Count < 1) Then
                objResp.bStatus = True
                objResp.oRetObject = dtData
                objResp.Msg = ""
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return objResp

    End Function


    ''' <summary>
    ''' Same as GetJobbersDetails except for the scrip-wise margin procedure. It uses the same
    ''' failure text, so Msg alone does not show which of the two calls failed.
    ''' </summary>
    Public Function GetScripwiseMgnJobbersDetails(ByVal oBrokGridDataReq As SynDataReqStructNew) As FuncResponse

        Dim objResp As New FuncResponse
        objResp.Msg = "Unable to Process Jobbers Details "

        Try

            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand("Proc_ScripwiseMgnJobDetails")
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", oBrokGridDataReq.UserID, ParameterDirection.Input)
            Dim dtData As DataTable = objADO.GetDataTableFromSP(ConnectionString)
            If Not (IsNothing(dtData) OrElse dtData.Rows.Count < 1) Then
                objResp.bStatus = True
                objResp.oRetObject = dtData
                objResp.Msg = ""
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return objResp

    End Function


#End Region


#Region "BuyPayOut/SellPayIn"

    ''' <summary>
    ''' Sends the login and ScripPerc to the scrip movement procedure, with the same preset-failure
    ''' pattern as above.
    ''' </summary>
    Public Function GetScripMovementReq(ByVal oBrokGridDataReq As DataReqStructNew) As FuncResponse

        Dim objResp As New FuncResponse
        objResp.Msg = "Unable to Process GetScripMovement "
        ' The copy happens outside the Try, so anything it throws is not handled by this method's
        ' Catch and goes to the caller.
        Dim iScripPerc As Int32 = oBrokGridDataReq.ScripPerc

        Try

            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand("Proc_CDB_ScripMovmentReq")
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", oBrokGridDataReq.UserID, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripPerc", iScripPerc, ParameterDirection.Input)
            Dim dtData As DataTable = objADO.GetDataTableFromSP(ConnectionString)
            If Not (IsNothing(dtData) OrElse dtData.Rows.Count < 1) Then
                objResp.bStatus = True
                objResp.oRetObject = dtData
                objResp.Msg = ""
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return objResp

    End Function

#End Region

#Region "BuyPayOut/SellPayIn segment WISE"

    ''' <summary>
    ''' Sends the login and the scrip name held in StrValue1 to the segment-wise scrip movement
    ''' procedure. An empty or Nothing table and an exception all leave the preset message in place.
    ''' </summary>
    Public Function GetScripMovementReqSeg(ByVal oBrokGridDataReq As DataReqStructNew) As FuncResponse

        Dim objResp As New FuncResponse
        objResp.Msg = "Unable to Process GetScripMovement "
        Dim iScripPerc As Int32 = oBrokGridDataReq.ScripPerc

        Try

            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand("Proc_CDB_ScripMovmentReqSeg")
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", oBrokGridDataReq.UserID, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripName", oBrokGridDataReq.StrValue1, ParameterDirection.Input)
            Dim dtData As DataTable = objADO.GetDataTableFromSP(ConnectionString)
            If Not (IsNothing(dtData) OrElse dtData.Rows.Count < 1) Then
                objResp.bStatus = True
                objResp.oRetObject = dtData
                objResp.Msg = ""
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return objResp

    End Function

#End Region

#Region "Sales MIS Graph"


    ''' <summary>
    ''' Sends a range taken from iFrom and iTo, copied into Int32 locals before the Try, to the
    ''' range MIS procedure along with the login. The method does not check that iFrom is at most
    ''' iTo.
    ''' </summary>
    Public Function GetMISTurnoverReq(ByVal oBrokGridDataReq As DataReqStructNew) As FuncResponse

        Dim objResp As New FuncResponse
        objResp.Msg = "Unable to Process MIS "

        Dim iFrom As Int32 = oBrokGridDataReq.iFrom
        Dim iTo As Int32 = oBrokGridDataReq.iTo

        Try

            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand("Proc_CDB_RangeMIS")
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", oBrokGridDataReq.UserID, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@From", iFrom, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@TO", iTo, ParameterDirection.Input)

            Dim dtData As DataTable = objADO.GetDataTableFromSP(ConnectionString)
            If Not (IsNothing(dtData) OrElse dtData.Rows.Count < 1) Then
                objResp.bStatus = True
                objResp.oRetObject = dtData
                objResp.Msg = ""
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return objResp

    End Function
    ''' <summary>
    ''' Fetches data for the login with the exchange-related failure text. GetSalesMissEG below also
    ''' sends an Exch value, and its failure text mentions segments.
    ''' </summary>
    Public Function GetSalesMisExch(ByVal oBrokGridDataReq As BrokGridDataReq) As FuncResponse

        Dim objResp As New FuncResponse
        objResp.Msg = "Unable to Process Get Exchanges "

        Try

            Dim objADO As New clsADO

            objADO.BuildNewSQLCommand("proc_GetSalesMisExch")
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", oBrokGridDataReq.UserID, ParameterDirection.Input)

            Dim dtData As DataTable = objADO.GetDataTableFromSP(ConnectionString)
            If Not (IsNothing(dtData) OrElse dtData.Rows.Count < 1) Then
                objResp.bStatus = True
                objResp.oRetObject = dtData
                objResp.Msg = ""
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return objResp

    End Function

    Public Function GetSalesMissEG(ByVal oBrokGridDataReq As BrokGridDataReq) As FuncResponse

        Dim objResp As New FuncResponse
        objResp.Msg = "Unable to Process Get Segments "

        Try

            Dim objADO As New clsADO

            objADO.BuildNewSQLCommand("proc_GetSalesMisseg")
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", oBrokGridDataReq.UserID, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Exch", oBrokGridDataReq.Exch, ParameterDirection.Input)

            Dim dtData As DataTable = objADO.GetDataTableFromSP(ConnectionString)
            If Not (IsNothing(dtData) OrElse dtData.Rows.Count < 1) Then
                objResp.bStatus = True
                objResp.oRetObject = dtData
                objResp.Msg = ""
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return objResp

    End Function

    ''' <summary>
    ''' Takes plain arguments instead of a request structure. The parameter order puts iTo before
    ''' iFrom, and both are Long bound as BigInt, so swapped arguments at a call site compile
    ''' without complaint.
    ''' </summary>
    Public Function GetRMPerfData( _
                                    ByVal sLineage As String, _
                                    ByVal iTo As Long, _
                                    ByVal iFrom As Long, _
                                    ByVal Eth As Integer, _
                                    ByVal sUserID As String _
                                ) As FuncResponse

        Dim objResp As New FuncResponse
        objResp.Msg = "Unable to Process GetRMPerf "

        Try

            Dim dtData As DataTable

            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand("Proc_MISSummary2")
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Lineage", sLineage, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@To", iTo, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@From", iFrom, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@UserID", sUserID, ParameterDirection.Input)
            ' The empty Then branch means an Eth of 0 leaves @ETH out of the command, so no value
            ' is sent for it. Any other value, for example 2, is bound as an Int.
            If Eth = 0 Then
            Else
                objADO.AddParameterToSQLCommand(SqlDbType.Int, "@ETH", Eth, ParameterDirection.Input)
            End If

            dtData = objADO.GetDataTableFromSP(ConnectionString)

            If Not (IsNothing(dtData) OrElse dtData.Rows.Count < 1) Then

                objResp.bStatus = True
                objResp.oRetObject = dtData
                objResp.Msg = ""

            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return objResp

    End Function

#Region "ccddbb "

    ''' <summary>
    ''' Same shape as GetMISTurnoverReq, with the same login and From/To parameters taken from iFrom
    ''' and iTo. It runs the range turnover procedure and keeps a turnover-specific failure text.
    ''' </summary>
    Public Function GetTurnoverReq(ByVal oBrokGridDataReq As DataReqStructNew) As FuncResponse

        Dim objResp As New FuncResponse
        objResp.Msg = "Unable to Process Turnover "

        Dim iFrom As Int32 = oBrokGridDataReq.iFrom
        Dim iTo As Int32 = oBrokGridDataReq.iTo
        Try

            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand("Proc_CDB_RangeTurnover")
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", oBrokGridDataReq.UserID, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@From", iFrom, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@TO", iTo, ParameterDirection.Input)

            Dim dtData As DataTable = objADO.GetDataTableFromSP(ConnectionString)
            If Not (IsNothing(dtData) OrElse dtData.Rows.Count < 1) Then
                objResp.bStatus = True
                objResp.oRetObject = dtData
                objResp.Msg = ""
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return objResp

    End Function

#End Region

#End Region

End Class
