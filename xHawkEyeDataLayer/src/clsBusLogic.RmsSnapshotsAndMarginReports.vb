' Wraps stored procedures that return report and snapshot tables, with one public function per
' procedure, and each function returns a FuncResponse. Each function creates its own clsADO,
' builds a command from a procedure-name constant, binds fields of the request structure as input
' parameters, and then runs it against ConnectionString to get a DataTable. The table goes back in
' oRetObject only when it has at least one row. An empty table, a missing table and an exception
' each give bStatus False with a different Msg, and exceptions go to ErrorLog first. No function
' keeps state between calls beyond reading ConnectionString.
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports xHawkEyeStructures.mdlStructures

Partial Public Class clsBusLogic
    Inherits clsLimit

    Public Function GetTradedBanCommReport(ByVal stSendReq As stEVNOBEXDataRequest) As FuncResponse
        Dim Mths As String = ""
        Try
            Dim Resp As New FuncResponse
            Dim sql_Qry As String = ""
            sql_Qry = g_SP_Proc_TradedBanComm
            ' bStatus starts False, so any path that does not reach a table with rows returns
            ' failure; only the row check below sets it True.
            Resp.bStatus = False

            Dim oDataTable As DataTable
            Dim oADO As New ClassLibrary.clsADO
            oADO.BuildNewSQLCommand(sql_Qry)
            ' Calling Trim on a LoginID of Nothing throws a NullReferenceException. The Catch
            ' turns that into the generic failure response, so no call is made with a missing
            ' login.
            oADO.AddParameterToSQLCommand(System.Data.SqlDbType.VarChar, "@LoginId", stSendReq.LoginID.Trim, Data.ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(System.Data.SqlDbType.Int, "@Segment", stSendReq.FilterType, Data.ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(System.Data.SqlDbType.Int, "@IsTraded", stSendReq.TradedToday, Data.ParameterDirection.Input)
            ' Every function here follows the same order: BuildNewSQLCommand, then the parameters,
            ' then GetDataTableFromSP with ConnectionString. Each call uses a new clsADO, so no
            ' command is shared between reports.
            oDataTable = oADO.GetDataTableFromSP(ConnectionString)

            ' Three outcomes are separated here. Nothing from GetDataTableFromSP gives the "Unable
            ' to Get" message, a table with zero rows gives the "No Data" message, and one or more
            ' rows returns the table. bStatus is False in the first two cases, so only Msg tells
            ' them apart.
            If Not IsNothing(oDataTable) Then
                If oDataTable.Rows.Count >= 1 Then
                    Resp.bStatus = True
                    ' Msg is cleared on success, so an empty Msg goes with bStatus True in every
                    ' function of this class.
                    Resp.Msg = ""
                    Resp.oRetObject = oDataTable
                Else
                    Resp.Msg = "No Data For Traded Ban Commodities Risk Report"
                End If
            Else
                Resp.Msg = "Unable to Get Traded Ban Commodities Risk Data"
            End If

            Return Resp
        Catch ex As Exception
            ' The exception is logged and then replaced by a new response. The caller never
            ' receives the exception, only bStatus False and a fixed message.
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For Traded Ban Commodities Risk Report"}
        End Try
    End Function

    ''' <summary>
    ''' Fetches the MCX report through g_SP_PROC_EVNOBEX_MCXReport. It passes TradedToday and
    ''' FilterType as Int values, then the trimmed FilterOption and the trimmed LoginID as VarChar
    ''' values.
    ''' </summary>
    Public Function GetBPTMCXData(ByVal stSendReq As stEVNOBEXDataRequest) As FuncResponse
        Try
            Dim objRes As New FuncResponse
            objRes.bStatus = False

            Dim oDataTable As DataTable
            Dim oADO As New ClassLibrary.clsADO
            oADO.BuildNewSQLCommand(g_SP_PROC_EVNOBEX_MCXReport)
            oADO.AddParameterToSQLCommand(System.Data.SqlDbType.Int, "@TradedToday", stSendReq.TradedToday, Data.ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(System.Data.SqlDbType.Int, "@FilterType", stSendReq.FilterType, Data.ParameterDirection.Input)
            ' FilterOption is trimmed like LoginID, so a Nothing FilterOption also ends in the
            ' Catch. An empty string is sent as an empty VarChar, not left out.
            oADO.AddParameterToSQLCommand(System.Data.SqlDbType.VarChar, "@FilterOption", stSendReq.FilterOption.Trim, Data.ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(System.Data.SqlDbType.VarChar, "@LoginID", stSendReq.LoginID.Trim, Data.ParameterDirection.Input)
            oDataTable = oADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(oDataTable) Then
                If oDataTable.Rows.Count >= 1 Then
                    objRes.bStatus = True
                    objRes.Msg = ""
                    objRes.oRetObject = oDataTable
                Else
                    objRes.Msg = "No Data For MCX Report"
                End If
            Else
                objRes.Msg = "Unable to Get MCX Data"
            End If

            Return objRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For MCX Report"}
        End Try
    End Function

    ''' <summary>
    ''' Sends only the trimmed LoginID to g_SP_PROC_Ven_MarginShortfall. GetMarginShortfallData
    ''' below has the same shape and margin shortfall messages but calls
    ''' g_SP_Proc_MarginShortfallNew, so the function the caller picks decides which procedure runs.
    ''' </summary>
    Public Function GetVenMarginData(ByVal stSendReq As stEVNOBEXDataRequest) As FuncResponse
        Try
            Dim objRes As New FuncResponse
            objRes.bStatus = False

            Dim oDataTable As DataTable
            Dim oADO As New ClassLibrary.clsADO
            oADO.BuildNewSQLCommand(g_SP_PROC_Ven_MarginShortfall)
            oADO.AddParameterToSQLCommand(System.Data.SqlDbType.VarChar, "@LoginID", stSendReq.LoginID.Trim, Data.ParameterDirection.Input)
            oDataTable = oADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(oDataTable) Then
                If oDataTable.Rows.Count >= 1 Then
                    objRes.bStatus = True
                    objRes.Msg = ""
                    objRes.oRetObject = oDataTable
                Else
                    objRes.Msg = "No Data For Margin Shortfall Report"
                End If
            Else
                objRes.Msg = "Unable to Get Margin Shortfall Data"
            End If

            Return objRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For Margin Shortfall Report"}
        End Try
    End Function
    Public Function GetMarginShortfallData(ByVal stSendReq As stEVNOBEXDataRequest) As FuncResponse
        Try
            Dim objRes As New FuncResponse
            objRes.bStatus = False

            Dim oDataTable As DataTable
            Dim oADO As New ClassLibrary.clsADO
            ' Uses the same single @LoginID binding as GetVenMarginData. Only the procedure
            ' constant and the spacing inside the messages differ.
            oADO.BuildNewSQLCommand(g_SP_Proc_MarginShortfallNew)
            oADO.AddParameterToSQLCommand(System.Data.SqlDbType.VarChar, "@LoginID", stSendReq.LoginID.Trim, Data.ParameterDirection.Input)
            oDataTable = oADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(oDataTable) Then
                If oDataTable.Rows.Count >= 1 Then
                    objRes.bStatus = True
                    objRes.Msg = ""
                    objRes.oRetObject = oDataTable
                Else
                    objRes.Msg = "No Data For Margin ShortfallReport"
                End If
            Else
                objRes.Msg = "Unable to Get  Margin Shortfall  Data"
            End If

            Return objRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For  Margin Shortfall  Report"}
        End Try
    End Function

    ''' <summary>
    ''' Returns the rows of g_SP_Proc_MappedEntityID for the trimmed LoginID. No other field of the
    ''' request is read, although the messages refer to a Mapped EntityID report.
    ''' </summary>
    Public Function GetMappedClientsData(ByVal stSendReq As stEVNOBEXDataRequest) As FuncResponse
        Try
            Dim objRes As New FuncResponse
            objRes.bStatus = False

            Dim oDataTable As DataTable
            Dim oADO As New ClassLibrary.clsADO
            oADO.BuildNewSQLCommand(g_SP_Proc_MappedEntityID)
            oADO.AddParameterToSQLCommand(System.Data.SqlDbType.VarChar, "@LoginID", stSendReq.LoginID.Trim, Data.ParameterDirection.Input)
            oDataTable = oADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(oDataTable) Then
                If oDataTable.Rows.Count >= 1 Then
                    objRes.bStatus = True
                    objRes.Msg = ""
                    objRes.oRetObject = oDataTable
                Else
                    objRes.Msg = "No Data For Mapped EntityID Report"
                End If
            Else
                objRes.Msg = "Unable to Get  Mapped EntityID  Data"
            End If

            Return objRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For  Mapped EntityID  Report"}
        End Try
    End Function

    ''' <summary>
    ''' Mirrors GetBPTMCXData parameter for parameter, with the same names, types and order, but
    ''' runs g_SP_PROC_EVNOBEX_NCDEXReport.
    ''' </summary>
    Public Function GetBPTNCDEXData(ByVal stSendReq As stEVNOBEXDataRequest) As FuncResponse
        Try
            Dim objRes As New FuncResponse
            objRes.bStatus = False

            Dim oDataTable As DataTable
            Dim oADO As New ClassLibrary.clsADO
            oADO.BuildNewSQLCommand(g_SP_PROC_EVNOBEX_NCDEXReport)
            oADO.AddParameterToSQLCommand(System.Data.SqlDbType.Int, "@TradedToday", stSendReq.TradedToday, Data.ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(System.Data.SqlDbType.Int, "@FilterType", stSendReq.FilterType, Data.ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(System.Data.SqlDbType.VarChar, "@FilterOption", stSendReq.FilterOption.Trim, Data.ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(System.Data.SqlDbType.VarChar, "@LoginID", stSendReq.LoginID.Trim, Data.ParameterDirection.Input)
            oDataTable = oADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(oDataTable) Then
                If oDataTable.Rows.Count >= 1 Then
                    objRes.bStatus = True
                    objRes.Msg = ""
                    objRes.oRetObject = oDataTable
                Else
                    objRes.Msg = "No Data For NCDEX Report"
                End If
            Else
                objRes.Msg = "Unable to Get NCDEX Data"
            End If

            Return objRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For NCDEX Report"}
        End Try
    End Function
    Public Function GetCurrencyCombinedReport(ByVal stSendReq As stEVNOBEXDataRequest) As FuncResponse
        Try
            Dim objRes As New FuncResponse
            objRes.bStatus = False

            Dim oDataTable As DataTable
            Dim oADO As New ClassLibrary.clsADO
            oADO.BuildNewSQLCommand(g_SP_PROC_CurrencyCombinedReport)
            oADO.AddParameterToSQLCommand(System.Data.SqlDbType.Int, "@TRDTODAY", stSendReq.TradedToday, Data.ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(System.Data.SqlDbType.VarChar, "@LoginID", stSendReq.LoginID.Trim, Data.ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(System.Data.SqlDbType.VarChar, "@FilterOption", stSendReq.FilterOption.Trim, Data.ParameterDirection.Input)
            oDataTable = oADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(oDataTable) Then
                If oDataTable.Rows.Count >= 1 Then
                    objRes.bStatus = True
                    objRes.Msg = ""
                    objRes.oRetObject = oDataTable
                Else
                    objRes.Msg = "No Data For Currency Combined Report"
                End If
            Else
                objRes.Msg = "Unable to Get Currency Combined Data"
            End If

            Return objRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For Currency Combined Report"}
        End Try
    End Function
    ''' <summary>
    ''' Takes a ClientPosnRequest rather than the EVNOBEX request used by the exchange reports, and
    ''' reads only its LoginID.
    ''' </summary>
    Public Function GetMINEZOCombinedConsolidateReport(ByVal stSendReq As ClientPosnRequest) As FuncResponse
        Try
            Dim objRes As New FuncResponse
            objRes.bStatus = False

            Dim oDataTable As DataTable
            Dim oADO As New ClassLibrary.clsADO
            oADO.BuildNewSQLCommand(g_SP_Proc_CombinedConsolidate)
            ' The trimmed LoginID is bound under the name @BranchCode, so the procedure receives
            ' the login identifier as its branch code argument.
            oADO.AddParameterToSQLCommand(System.Data.SqlDbType.VarChar, "@BranchCode", stSendReq.LoginID.Trim, Data.ParameterDirection.Input)
            oDataTable = oADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(oDataTable) Then
                If oDataTable.Rows.Count >= 1 Then
                    objRes.bStatus = True
                    objRes.Msg = ""
                    objRes.oRetObject = oDataTable
                Else
                    objRes.Msg = "No Data For combined Consolidate  Report"
                End If
            Else
                objRes.Msg = "Unable to Get Data For combined Consolidate Report"
            End If
            Return objRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For combined Consolidate Report"}
        End Try
    End Function

    ''' <summary>
    ''' Takes a ClientPosnRequest but binds only its trimmed LoginID to
    ''' g_SP_Proc_MINEZO_ShortMargin. ClientCode and the other fields are not sent.
    ''' </summary>
    Public Function GetMINEZOShortMarginReport(ByVal stSendReq As ClientPosnRequest) As FuncResponse
        Try
            Dim objRes As New FuncResponse
            objRes.bStatus = False

            Dim oDataTable As DataTable
            Dim oADO As New ClassLibrary.clsADO
            oADO.BuildNewSQLCommand(g_SP_Proc_MINEZO_ShortMargin)
            oADO.AddParameterToSQLCommand(System.Data.SqlDbType.VarChar, "@LoginID", stSendReq.LoginID.Trim, Data.ParameterDirection.Input)
            oDataTable = oADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(oDataTable) Then
                If oDataTable.Rows.Count >= 1 Then
                    objRes.bStatus = True
                    objRes.Msg = ""
                    objRes.oRetObject = oDataTable
                Else
                    objRes.Msg = "No Data For Short Mgn  Report"
                End If
            Else
                objRes.Msg = "Unable to Get Data For Short Mgn Report"
            End If

            Return objRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For Short Mgn Report"}
        End Try
    End Function
    Public Function GetKNAM2MSummaryReport(ByVal stSendReq As ClientPosnRequest) As FuncResponse
        Try
            Dim objRes As New FuncResponse
            objRes.bStatus = False

            Dim oDataTable As DataTable
            Dim oADO As New ClassLibrary.clsADO
            oADO.BuildNewSQLCommand(g_SP_PROC_MINEZO_M2MSummaryReport)
            oADO.AddParameterToSQLCommand(System.Data.SqlDbType.VarChar, "@LoginID", stSendReq.LoginID.Trim, Data.ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(System.Data.SqlDbType.VarChar, "@ClientCode", stSendReq.ClientCode.Trim, Data.ParameterDirection.Input)
            ' A TinyInt holds 0 to 255, so DataWithZero has to fit that range to bind as @ShowAll.
            ' GetContractWisePositionLimit sends the same field as a SmallInt.
            oADO.AddParameterToSQLCommand(System.Data.SqlDbType.TinyInt, "@ShowAll", stSendReq.DataWithZero, Data.ParameterDirection.Input)
            ' Series is trimmed here, so a Series of Nothing throws and ends in the Catch.
            ' GetKNARMSSnapShotData, by contrast, accepts a Series of Nothing.
            oADO.AddParameterToSQLCommand(System.Data.SqlDbType.VarChar, "@UpdatedMgnAvail", stSendReq.Series.Trim, Data.ParameterDirection.Input)
            oDataTable = oADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(oDataTable) Then
                If oDataTable.Rows.Count >= 1 Then
                    objRes.bStatus = True
                    objRes.Msg = ""
                    objRes.oRetObject = oDataTable
                Else
                    objRes.Msg = "No Data For M2M Summary  Report"
                End If
            Else
                objRes.Msg = "Unable to Get Data For M2M Summary Report"
            End If
            Return objRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For M2M Summary Report"}
        End Try
    End Function
    Public Function GetKNARMSSnapShotData(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim objRes As New FuncResponse
            Dim oADO As New ClassLibrary.clsADO

            oADO.BuildNewSQLCommand(g_SP_PROC_MINEZO_RMSSnapshot)
            oADO.AddParameterToSQLCommand(System.Data.SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, Data.ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(System.Data.SqlDbType.VarChar, "@ClientCode", ReqStru.ClientCode.Trim, Data.ParameterDirection.Input)
            ' The filter parameter is added only when Series is not empty; otherwise the procedure
            ' runs without that argument. In Visual Basic a Nothing string compares equal to "",
            ' so Nothing also skips it. Series is not trimmed, so a value of spaces counts as
            ' non-empty and is sent as-is.
            If ReqStru.Series <> "" Then oADO.AddParameterToSQLCommand(System.Data.SqlDbType.VarChar, "@LiqValFilter", ReqStru.Series, Data.ParameterDirection.Input)

            Dim oDataTable As DataTable = oADO.GetDataTableFromSP(ConnectionString)

            ' bStatus is set after the procedure call rather than before it. The result is the
            ' same because nothing reads bStatus before this point.
            objRes.bStatus = False

            If Not IsNothing(oDataTable) Then
                If oDataTable.Rows.Count >= 1 Then
                    objRes.bStatus = True
                    objRes.Msg = ""
                    objRes.oRetObject = oDataTable
                Else
                    objRes.bStatus = False
                    objRes.Msg = "RMS Snap Shot Data not found "
                End If
            Else
                ' The messages in this and the following functions have leading or trailing
                ' spaces. A caller that compares Msg text must match those spaces exactly.
                objRes.Msg = " Unable to get RMS Snap Shot Data "
            End If

            Return objRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get RMS Snap Shot Data "}
        End Try
    End Function
    ''' <summary>
    ''' Uses the same LoginID and ClientCode binding as GetKNARMSSnapShotData, against
    ''' g_SP_PROC_CommRMSSnapshot. There is no optional filter, so Series is ignored.
    ''' </summary>
    Public Function GetCommRMSSnapShotData(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim objRes As New FuncResponse
            Dim oADO As New ClassLibrary.clsADO

            oADO.BuildNewSQLCommand(g_SP_PROC_CommRMSSnapshot)
            oADO.AddParameterToSQLCommand(System.Data.SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, Data.ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(System.Data.SqlDbType.VarChar, "@ClientCode", ReqStru.ClientCode.Trim, Data.ParameterDirection.Input)
            Dim oDataTable As DataTable = oADO.GetDataTableFromSP(ConnectionString)

            objRes.bStatus = False

            If Not IsNothing(oDataTable) Then
                If oDataTable.Rows.Count >= 1 Then
                    objRes.bStatus = True
                    objRes.Msg = ""
                    objRes.oRetObject = oDataTable
                Else
                    objRes.bStatus = False
                    objRes.Msg = "Commodity RMS Snap Shot Data not found "
                End If
            Else
                objRes.Msg = " Unable to get Commodity RMS Snap Shot Data "
            End If

            Return objRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Commodity RMS Snap Shot Data "}
        End Try
    End Function
    ''' <summary>
    ''' Unlike the other functions it binds no LoginID; the trimmed ClientCode is the only input to
    ''' g_SP_PROC_FistData. Its messages match those of GetMobileFistData, so a logged Msg alone
    ''' does not show which of the two ran.
    ''' </summary>
    Public Function GetFistData(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim objRes As New FuncResponse
            Dim oADO As New ClassLibrary.clsADO

            oADO.BuildNewSQLCommand(g_SP_PROC_FistData)
            oADO.AddParameterToSQLCommand(System.Data.SqlDbType.VarChar, "@ClientCode", ReqStru.ClientCode.Trim, Data.ParameterDirection.Input)
            Dim oDataTable As DataTable = oADO.GetDataTableFromSP(ConnectionString)

            objRes.bStatus = False

            If Not IsNothing(oDataTable) Then
                If oDataTable.Rows.Count >= 1 Then
                    objRes.bStatus = True
                    objRes.Msg = ""
                    objRes.oRetObject = oDataTable
                Else
                    objRes.bStatus = False
                    objRes.Msg = "Mobile Fist Data not found "
                End If
            Else
                objRes.Msg = " Unable to get Mobile Fist Data "
            End If

            Return objRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Mobile Fist Data "}
        End Try

    End Function

    Public Function GetMobileFistData(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim objRes As New FuncResponse
            Dim oADO As New ClassLibrary.clsADO
            oADO.BuildNewSQLCommand(g_SP_PROC_FistDataDateWise)
            ' CUInt throws an OverflowException for a negative value or one above
            ' UInteger.MaxValue, and that exception lands in the Catch. The pattern writes a
            ' two-digit day, an abbreviated month name, a four-digit year, and a 24-hour time with
            ' no leading zero on the hour. Because no format provider is given, the month name
            ' follows the current thread culture.
            oADO.AddParameterToSQLCommand(System.Data.SqlDbType.VarChar, "@FromDate", N2D(CUInt(ReqStru.iFromDate)).ToString("dd-MMM-yyyy H:mm:ss"), Data.ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(System.Data.SqlDbType.VarChar, "@ToDate", N2D(CUInt(ReqStru.iToDate)).ToString("dd-MMM-yyyy H:mm:ss"), Data.ParameterDirection.Input)
            Dim oDataTable As DataTable = oADO.GetDataTableFromSP(ConnectionString)

            objRes.bStatus = False

            If Not IsNothing(oDataTable) Then
                If oDataTable.Rows.Count >= 1 Then
                    objRes.bStatus = True
                    objRes.Msg = ""
                    objRes.oRetObject = oDataTable
                Else
                    objRes.bStatus = False
                    objRes.Msg = "Mobile Fist Data not found "
                End If
            Else
                objRes.Msg = " Unable to get Mobile Fist Data "
            End If

            Return objRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Mobile Fist Data "}
        End Try
    End Function

    ''' <summary>
    ''' Returns commodity client-wise position limits from g_SP_Proc_CommodityClientWisePosnLimit
    ''' using only the trimmed LoginID. No client code is sent, so the rows returned depend on the
    ''' login alone.
    ''' </summary>
    Public Function GetClientWisePositionLimit(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim objRes As New FuncResponse
            Dim oADO As New ClassLibrary.clsADO

            oADO.BuildNewSQLCommand(g_SP_Proc_CommodityClientWisePosnLimit)
            oADO.AddParameterToSQLCommand(System.Data.SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, Data.ParameterDirection.Input)
            Dim oDataTable As DataTable = oADO.GetDataTableFromSP(ConnectionString)

            objRes.bStatus = False

            If Not IsNothing(oDataTable) Then
                If oDataTable.Rows.Count >= 1 Then
                    objRes.bStatus = True
                    objRes.Msg = ""
                    objRes.oRetObject = oDataTable
                Else
                    objRes.bStatus = False
                    objRes.Msg = "Client Wise Position Limit Data not found "
                End If
            Else
                objRes.Msg = " Unable to get Client Wise Position Limit Data "
            End If

            Return objRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Client Wise Position Limit Data "}
        End Try
    End Function

    Public Function GetContractWisePositionLimit(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim objRes As New FuncResponse
            Dim oADO As New ClassLibrary.clsADO

            oADO.BuildNewSQLCommand(g_SP_Proc_CommodityContractWisePosnLimit)
            oADO.AddParameterToSQLCommand(System.Data.SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, Data.ParameterDirection.Input)
            ' A SmallInt spans -32768 to 32767, which is wider than the TinyInt used for the same
            ' field in GetKNAM2MSummaryReport. A value that binds here, such as 300 or -1, would
            ' not fit that TinyInt.
            oADO.AddParameterToSQLCommand(System.Data.SqlDbType.SmallInt, "@ClientMember", ReqStru.DataWithZero, Data.ParameterDirection.Input)
            Dim oDataTable As DataTable = oADO.GetDataTableFromSP(ConnectionString)

            objRes.bStatus = False

            If Not IsNothing(oDataTable) Then
                If oDataTable.Rows.Count >= 1 Then
                    objRes.bStatus = True
                    objRes.Msg = ""
                    objRes.oRetObject = oDataTable
                Else
                    objRes.bStatus = False
                    objRes.Msg = "Contract Wise Position Limit Data not found "
                End If
            Else
                objRes.Msg = " Unable to get Contract Wise Position Limit Data "
            End If

            Return objRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Contract Wise Position Limit Data "}
        End Try
    End Function
End Class
