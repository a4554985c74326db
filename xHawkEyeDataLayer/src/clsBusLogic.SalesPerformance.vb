' Runs sales-performance and stock-pledge stored procedures and hands each result table back in a
' FuncResponse. Every method builds its own clsADO command, adds input parameters taken from a
' request structure or from plain arguments, and calls GetDataTableFromSP with ConnectionString.
' Most methods set a failure message first, then set bStatus to true, store the table in
' oRetObject and clear the message only when at least one row comes back. Exceptions go to
' ErrorLog and are not rethrown. The methods share no state besides ConnectionString, so they can
' be called in any order.
Imports xHawkEyeDataLayer.mdlCommon
Imports ClassLibrary
Imports xHawkEyeStructures
Imports ClassLibrary.mdlStructure
Imports System.Data.SqlClient
Imports xHawkEyeStructures.mdlStructures
Partial Public Class clsBusLogic
    Inherits clsLimit

#Region "Sales Data - KBT Summary Pedning Grid"

    ''' <summary>
    ''' Runs Proc_CDB_ClientPart with the request's UserID, Filter and Today, all three sent as
    ''' VarChar, and returns the table only when it has rows.
    ''' </summary>
    Public Function GetClientParticipation(ByVal oBrokGridDataReq As xHawkEyeStructures.mdlStructureSalesMisEVNOBEX.DataReqStructNew) As FuncResponse
        Dim oFuncResponse As New FuncResponse
        Dim oADO As clsADO
        ' The failure text is set before the Try and cleared only on success. An empty result, a
        ' null table and a caught exception all reach the caller with bStatus false and this
        ' message.
        oFuncResponse.Msg = "Unable to Process GetCLIENTPARTICIPATION DATA "
        Try
            oADO = New clsADO
            oADO.BuildNewSQLCommand("Proc_CDB_ClientPart")
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@loginid", oBrokGridDataReq.UserID, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Filter", oBrokGridDataReq.Filter, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Today", oBrokGridDataReq.Today, ParameterDirection.Input)

            Dim odt As DataTable = Nothing

            odt = oADO.GetDataTableFromSP(ConnectionString)
            ' A table with zero rows is handled like no table at all: bStatus stays false and
            ' oRetObject stays unset. Callers therefore cannot tell "no data" from "query failed"
            ' by bStatus alone.
            If Not IsNothing(odt) AndAlso odt.Rows.Count >= 1 Then
                oFuncResponse.bStatus = True
                oFuncResponse.oRetObject = odt
                oFuncResponse.Msg = ""
            End If
        Catch ex As Exception
            ' The exception is logged and swallowed. Execution falls through to return the
            ' response, which still holds the preset failure message.
            ErrorLog(ex)
        End Try
        Return oFuncResponse
    End Function

    ''' <summary>
    ''' Runs Proc_CDB_RMBMPER for one RM code, limited to the iFrom–iTo range carried in the
    ''' request.
    ''' </summary>
    Public Function GetRMBMPerform(ByVal oBrokGridDataReq As xHawkEyeStructures.mdlStructureSalesMisEVNOBEX.DataReqStructNew) As FuncResponse

        Dim iFrom, iTo As Integer
        Dim oFuncResponse As New FuncResponse
        Dim oADO As clsADO

        ' iFrom and iTo are copied into Integer locals before the Try block, so an exception
        ' raised while reading or converting them is not caught by this method. The copies are
        ' then sent as BigInt; for example, 0 and 50 arrive as @From 0 and @TO 50.
        iFrom = oBrokGridDataReq.iFrom
        iTo = oBrokGridDataReq.iTo
        oFuncResponse.Msg = "Unable to Process GetRMBMPERFDATA "
        Try
            oADO = New clsADO
            oADO.BuildNewSQLCommand("Proc_CDB_RMBMPER")
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", oBrokGridDataReq.UserID, ParameterDirection.Input)
            ' The RM code is trimmed before it is sent, so " R01 " is passed as "R01". If
            ' StrValue1 is Nothing, the Trim call throws and the catch below turns this into a
            ' failed response.
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@RMCode", oBrokGridDataReq.StrValue1.Trim, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@From", iFrom, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@TO", iTo, ParameterDirection.Input)
            Dim odt As DataTable = Nothing
            odt = oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(odt) AndAlso odt.Rows.Count >= 1 Then
                oFuncResponse.bStatus = True
                oFuncResponse.oRetObject = odt
                oFuncResponse.Msg = ""
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return oFuncResponse
    End Function
    ''' <summary>
    ''' Runs Proc_CDB_DealerData with the login, the iVal2 user-right value and the From/To range.
    ''' </summary>
    Public Function DealerData(ByVal oBrokGridDataReq As xHawkEyeStructures.mdlStructureSalesMisEVNOBEX.DataReqStructNew) As FuncResponse
        Dim iFrom, iTo As Integer
        Dim oFuncResponse As New FuncResponse
        Dim oADO As clsADO
        iFrom = oBrokGridDataReq.iFrom
        iTo = oBrokGridDataReq.iTo
        oFuncResponse.Msg = "Unable to Process GetRMBMPERFDATA "
        Try
            oADO = New clsADO
            oADO.BuildNewSQLCommand("Proc_CDB_DealerData")
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", oBrokGridDataReq.UserID, ParameterDirection.Input)
            ' iVal2 goes to @UserRight as VarChar here, while GetRMPerform sends the same field as
            ' Int.
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@UserRight", oBrokGridDataReq.iVal2, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@From", iFrom, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@TO", iTo, ParameterDirection.Input)
            Dim odt As DataTable = Nothing
            odt = oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(odt) AndAlso odt.Rows.Count >= 1 Then
                oFuncResponse.bStatus = True
                oFuncResponse.oRetObject = odt
                oFuncResponse.Msg = ""
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return oFuncResponse
    End Function
    ''' <summary>
    ''' Same shape as GetRMBMPerform but calls Proc_CDB_BMPER. The RM code is trimmed the same way,
    ''' and the same Nothing rule applies.
    ''' </summary>
    Public Function GetBMPerform(ByVal oBrokGridDataReq As xHawkEyeStructures.mdlStructureSalesMisEVNOBEX.DataReqStructNew) As FuncResponse
        Dim iFrom, iTo As Integer
        Dim oFuncResponse As New FuncResponse
        Dim oADO As clsADO
        iFrom = oBrokGridDataReq.iFrom
        iTo = oBrokGridDataReq.iTo
        oFuncResponse.Msg = "Unable to Process GetBMPERFDATA "
        Try
            oADO = New clsADO
            oADO.BuildNewSQLCommand("Proc_CDB_BMPER")
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", oBrokGridDataReq.UserID, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@RMCode", oBrokGridDataReq.StrValue1.Trim, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@From", iFrom, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@TO", iTo, ParameterDirection.Input)
            Dim odt As DataTable = Nothing
            odt = oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(odt) AndAlso odt.Rows.Count >= 1 Then
                oFuncResponse.bStatus = True
                oFuncResponse.oRetObject = odt
                oFuncResponse.Msg = ""
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return oFuncResponse
    End Function
    ''' <summary>
    ''' Only the login id is passed to Proc_CDB_DEALERPER, so no range or filter from the request
    ''' narrows this result.
    ''' </summary>
    Public Function GetDealerPerform(ByVal oBrokGridDataReq As xHawkEyeStructures.mdlStructureSalesMisEVNOBEX.DataReqStructNew) As FuncResponse
        Dim oFuncResponse As New FuncResponse
        Dim oADO As clsADO
        oFuncResponse.Msg = "Unable to Process getDealerPERDATA "
        Try
            oADO = New clsADO
            oADO.BuildNewSQLCommand("Proc_CDB_DEALERPER")
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", oBrokGridDataReq.UserID, ParameterDirection.Input)
            Dim odt As DataTable = Nothing
            odt = oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(odt) AndAlso odt.Rows.Count >= 1 Then
                oFuncResponse.bStatus = True
                oFuncResponse.oRetObject = odt
                oFuncResponse.Msg = ""
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return oFuncResponse
    End Function
    ''' <summary>
    ''' Runs Proc_CDB_RMPERF with the login, the user right sent as Int, and the From/To range sent
    ''' as BigInt.
    ''' </summary>
    Public Function GetRMPerform(ByVal oBrokGridDataReq As xHawkEyeStructures.mdlStructureSalesMisEVNOBEX.DataReqStructNew) As FuncResponse
        Dim iFrom, iTo As Integer
        Dim oFuncResponse As New FuncResponse
        Dim oADO As clsADO
        iFrom = oBrokGridDataReq.iFrom
        iTo = oBrokGridDataReq.iTo
        oFuncResponse.Msg = "Unable to Process getRMPERDATA "
        Try
            oADO = New clsADO
            oADO.BuildNewSQLCommand("Proc_CDB_RMPERF")
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", oBrokGridDataReq.UserID, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.Int, "@UserRight", oBrokGridDataReq.iVal2, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@From", iFrom, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@TO", iTo, ParameterDirection.Input)
            Dim odt As DataTable = Nothing
            odt = oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(odt) AndAlso odt.Rows.Count >= 1 Then
                oFuncResponse.bStatus = True
                oFuncResponse.oRetObject = odt
                oFuncResponse.Msg = ""
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return oFuncResponse
    End Function
    Public Function GetCommentary(ByVal oBrokGridDataReq As xHawkEyeStructures.mdlStructureSalesMisEVNOBEX.DataReqStructNew) As FuncResponse
        Dim iFrom, iTo As Integer
        Dim oFuncResponse As New FuncResponse
        Dim oADO As clsADO
        iFrom = oBrokGridDataReq.iFrom
        iTo = oBrokGridDataReq.iTo
        oFuncResponse.Msg = "Unable to Process getRMPERDATA "
        Try
            oADO = New clsADO
            oADO.BuildNewSQLCommand("Proc_CDB_Commentary")
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", oBrokGridDataReq.UserID, ParameterDirection.Input)
            Dim odt As DataTable = Nothing
            odt = oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(odt) AndAlso odt.Rows.Count >= 1 Then
                oFuncResponse.bStatus = True
                oFuncResponse.oRetObject = odt
                oFuncResponse.Msg = ""
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return oFuncResponse
    End Function
    Public Function GetWebLink(ByVal oBrokGridDataReq As xHawkEyeStructures.mdlStructureSalesMisEVNOBEX.DataReqStructNew) As FuncResponse
        Dim iFrom, iTo As Integer
        Dim oFuncResponse As New FuncResponse
        Dim oADO As clsADO
        iFrom = oBrokGridDataReq.iFrom
        iTo = oBrokGridDataReq.iTo
        oFuncResponse.Msg = "Unable to Process WebLink "
        Try
            oADO = New clsADO
            oADO.BuildNewSQLCommand("Proc_CDB_WebLink")
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", oBrokGridDataReq.UserID, ParameterDirection.Input)
            Dim odt As DataTable = Nothing
            odt = oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(odt) AndAlso odt.Rows.Count >= 1 Then
                oFuncResponse.bStatus = True
                oFuncResponse.oRetObject = odt
                oFuncResponse.Msg = ""
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return oFuncResponse
    End Function
    Public Function GetSalesPersPerf(ByVal oBrokGridDataReq As xHawkEyeStructures.mdlStructureSalesMisEVNOBEX.DataReqStructNew) As FuncResponse
        Dim oFuncResponse As New FuncResponse
        Dim oADO As clsADO
        oFuncResponse.Msg = "Unable to Process getDealerPERDATA "
        Try
            oADO = New clsADO
            oADO.BuildNewSQLCommand("Proc_CDB_spersperf")
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@loginid", oBrokGridDataReq.UserID, ParameterDirection.Input)
            Dim odt As DataTable = Nothing
            odt = oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(odt) AndAlso odt.Rows.Count >= 1 Then
                oFuncResponse.bStatus = True
                oFuncResponse.oRetObject = odt
                oFuncResponse.Msg = ""
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return oFuncResponse
    End Function
    ''' <summary>
    ''' Runs Proc_CDB_MIS with the login and the From/To range, both bounds typed as BigInt.
    ''' </summary>
    Public Function GetMIS(ByVal oBrokGridDataReq As xHawkEyeStructures.mdlStructureSalesMisEVNOBEX.DataReqStructNew) As FuncResponse
        Dim oFuncResponse As New FuncResponse
        Dim oADO As clsADO
        Dim iFrom, iTo As Integer
        oFuncResponse.Msg = "Unable to Process getDealerPERDATA "
        iFrom = oBrokGridDataReq.iFrom
        iTo = oBrokGridDataReq.iTo
        Try
            oADO = New clsADO
            oADO.BuildNewSQLCommand("Proc_CDB_MIS")
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", oBrokGridDataReq.UserID, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@From", iFrom, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@TO", iTo, ParameterDirection.Input)
            Dim odt As DataTable = Nothing
            odt = oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(odt) AndAlso odt.Rows.Count >= 1 Then
                oFuncResponse.bStatus = True
                oFuncResponse.oRetObject = odt
                oFuncResponse.Msg = ""
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return oFuncResponse
    End Function
    Public Function GetTurnover(ByVal oBrokGridDataReq As xHawkEyeStructures.mdlStructureSalesMisEVNOBEX.DataReqStructNew) As FuncResponse
        Dim oFuncResponse As New FuncResponse
        Dim iFrom, iTo As Integer
        Dim oADO As clsADO
        oFuncResponse.Msg = "Unable to Process getTurnoverDATA "
        iFrom = oBrokGridDataReq.iFrom
        iTo = oBrokGridDataReq.iTo
        Try
            oADO = New clsADO
            oADO.BuildNewSQLCommand("Proc_CDB_Turnover")
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", oBrokGridDataReq.UserID, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@From", iFrom, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@TO", iTo, ParameterDirection.Input)
            Dim odt As DataTable = Nothing
            odt = oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(odt) AndAlso odt.Rows.Count >= 1 Then
                oFuncResponse.bStatus = True
                oFuncResponse.oRetObject = odt
                oFuncResponse.Msg = ""
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return oFuncResponse
    End Function
    ''' <summary>
    ''' Login-only call to Proc_CDB_segwiseper with the usual non-empty check.
    ''' </summary>
    Public Function GetSegwisePerf(ByVal oBrokGridDataReq As xHawkEyeStructures.mdlStructureSalesMisEVNOBEX.DataReqStructNew) As FuncResponse
        Dim oFuncResponse As New FuncResponse
        Dim oADO As clsADO
        oFuncResponse.Msg = "Unable to Process getTurnoverDATA "
        Try
            oADO = New clsADO
            oADO.BuildNewSQLCommand("Proc_CDB_segwiseper")
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", oBrokGridDataReq.UserID, ParameterDirection.Input)
            Dim odt As DataTable = Nothing
            odt = oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(odt) AndAlso odt.Rows.Count >= 1 Then
                oFuncResponse.bStatus = True
                oFuncResponse.oRetObject = odt
                oFuncResponse.Msg = ""
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return oFuncResponse
    End Function
    ''' <summary>
    ''' Takes no input and runs proc_GetExch, returning its rows under the same rule: status true
    ''' only when the table has at least one row.
    ''' </summary>
    Public Function GetExch() As FuncResponse
        Dim oFuncResponse As New FuncResponse
        oFuncResponse.Msg = "Unable to Process Get Exchanges "
        Try
            Dim odt As DataTable = Nothing
            Dim oADO As New clsADO
            oADO.BuildNewSQLCommand("proc_GetExch")
            odt = oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(odt) AndAlso odt.Rows.Count >= 1 Then
                oFuncResponse.bStatus = True
                oFuncResponse.oRetObject = odt
                oFuncResponse.Msg = ""
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return oFuncResponse
    End Function

    ''' <summary>
    ''' Takes its inputs as separate arguments instead of a request structure. In the signature iTo
    ''' comes before iFrom, so positional callers must pass the upper bound first.
    ''' </summary>
    Public Function GetMISData(ByVal sLineage As String, ByVal iTo As Long, ByVal iFrom As Long, ByVal Eth As Int32,
                                   ByVal sUserid As String, ByVal sExch As String, ByVal sSegment As String) As FuncResponse

        Dim oFuncResponse As New FuncResponse
        oFuncResponse.Msg = "Unable to Process GetMISData "
        Try
            Dim oADO As New clsADO
            oADO.BuildNewSQLCommand("Proc_CDB_MISData")
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Lineage", sLineage, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@UserID", sUserid, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@From", iFrom, ParameterDirection.Input)
            ' @TO is declared as VarChar while @From is BigInt, even though both arguments are
            ' Long.
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@TO", iTo, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.Int, "@ETH", Eth, ParameterDirection.Input)
            Dim odt As DataTable = Nothing

            ' The exchange argument only decides whether a segment is sent; sExch itself never
            ' reaches the procedure. When sExch is exactly "All", no @Segment parameter is added
            ' at all. For example, ("NSE", "CM") sends @Segment = "CM", while ("All", "CM") sends
            ' nothing for it.
            If sExch = "All" Then
            Else
                oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", sSegment, ParameterDirection.Input)
            End If


            odt = oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(odt) AndAlso odt.Rows.Count >= 1 Then
                oFuncResponse.bStatus = True
                oFuncResponse.oRetObject = odt
                oFuncResponse.Msg = ""
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return oFuncResponse
    End Function

    Public Function GetClientsTO(ByVal sUserid As String) As FuncResponse
        Dim oFuncResponse As New FuncResponse
        oFuncResponse.Msg = "Unable to Process Client TurnOver "
        Try
            Dim odt As DataTable = Nothing
            Dim oADO As New clsADO
            oADO.BuildNewSQLCommand("Proc_GalvetroDealerWiseTONew")
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LOGINID", sUserid, ParameterDirection.Input)
            odt = oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(odt) AndAlso odt.Rows.Count >= 1 Then
                oFuncResponse.bStatus = True
                oFuncResponse.oRetObject = odt
                oFuncResponse.Msg = ""
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return oFuncResponse
    End Function

    ''' <summary>
    ''' Parameterless overload that runs Proc_DayEndMgnReport with no parameters. It sets none of
    ''' bStatus, Msg or oRetObject, so the caller receives a FuncResponse in its default state.
    ''' </summary>
    Public Function GetClientsTO() As FuncResponse
        Dim oFuncResponse As New FuncResponse
        Try
            Dim sSPName As String = "Proc_DayEndMgnReport"
            Dim odtGetCash As DataTable = Nothing
            Dim oADO As New clsADO
            oADO.BuildNewSQLCommand(sSPName)
            odtGetCash = oADO.GetDataTableFromSP(ConnectionString)

        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return oFuncResponse
    End Function


#End Region
#Region "Get Pledge Report I"

    ''' <summary>
    ''' Runs the pledge procedure named by mdlCommon.g_SP_Proc_GetPledgeReport1. Unlike the sales
    ''' methods, it gives each outcome its own message.
    ''' </summary>
    Public Function GetPledgeReportI(ByVal stSummReq As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As FuncResponse
        Dim strMsg As String = "Pledge"
        Try
            Dim oFuncResponse As New FuncResponse
            oFuncResponse.bStatus = False
            Dim odt As DataTable
            Dim Msg As String = ""
            Dim oADO As clsADO
            oADO = New clsADO

            oADO.BuildNewSQLCommand(mdlCommon.g_SP_Proc_GetPledgeReport1)
            ' LoginID is trimmed but ScripName is sent as given. A Nothing LoginID therefore
            ' throws here and ends in the catch block.
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stSummReq.LoginID.Trim, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@scripname", stSummReq.ScripName, ParameterDirection.Input)
            ' The request's Expiry field supplies @MaxAMt and percent supplies @Perc, both as Int.
            ' Filter is also sent as Int here, unlike the VarChar filter in
            ' GetClientParticipation.
            oADO.AddParameterToSQLCommand(SqlDbType.Int, "@MaxAMt", stSummReq.Expiry, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.Int, "@Perc", stSummReq.percent, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.Int, "@Filter", stSummReq.Filter, ParameterDirection.Input)
            odt = oADO.GetDataTableFromSP(ConnectionString)
            ' Three outcomes follow from strMsg being "Pledge". Rows give bStatus true with an
            ' empty message. An empty table gives "No Pledge Stock Pledge Report I". A null table
            ' gives "Unable to get Pledge Stock Pledge Report I".
            If Not IsNothing(odt) Then
                If odt.Rows.Count >= 1 Then
                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    oFuncResponse.oRetObject = odt
                Else
                    oFuncResponse.Msg = "No " & strMsg.Trim & " Stock Pledge Report I"
                End If
            Else
                oFuncResponse.Msg = "Unable to get " & strMsg.Trim & " Stock Pledge Report I"
            End If

            Return oFuncResponse

        Catch ex As Exception
            ErrorLog(ex)
            ' On an exception a new response is built and returned instead of the partly filled
            ' one, so oRetObject is unset on this path.
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process " & strMsg.Trim & "Stock Pledge Report"}
        End Try

    End Function


    Public Function GetPledgeReportIDetails(ByVal stSummReq As xHawkEyeStructures.mdlStructures.ClientPosnRequest) As FuncResponse

        Try
            Dim odt As DataTable
            Dim oADO As clsADO
            Dim oFuncResponse As New FuncResponse
            oADO = New clsADO
            Dim stClientDetails As New stClientDetails

            oADO.BuildNewSQLCommand(mdlCommon.g_SP_Proc_GetPledgeReport1Details)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stSummReq.LoginID.Trim, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@SymbolSeries", stSummReq.ScripName, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.Int, "@MaxAMt", stSummReq.Expiry, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.Int, "@Perc", stSummReq.percent, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.Int, "@Filter", stSummReq.Filter, ParameterDirection.Input)

            odt = oADO.GetDataTableFromSP(ConnectionString)
            ' bStatus is set to false only after the query returns. It stays false for both the
            ' empty-table and null-table outcomes below.
            oFuncResponse.bStatus = False
            If Not IsNothing(odt) Then
                If odt.Rows.Count >= 1 Then
                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    oFuncResponse.oRetObject = odt
                Else
                    ' An empty table and a null table get different messages, so callers can tell
                    ' "no details" from "no result" even though bStatus is false in both cases.
                    oFuncResponse.Msg = " Stock Pledge Report Details I Not found "
                End If
            Else
                oFuncResponse.Msg = " Unable to get Stock Pledge Report I Details"
            End If
            oADO = Nothing
            Return oFuncResponse

        Catch ex As Exception
            ErrorLog(ex)
            ' Any exception, including one from LoginID.Trim when LoginID is Nothing, ends here
            ' with a fresh failed response and no table.
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Stock Pledge Report I"}
        End Try

    End Function


#End Region


End Class
