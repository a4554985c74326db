' Partial clsBusLogic code that reads live margin, obligation, trade and report data through
' stored procedures, and writes offline order rows into SQL Server tables. Each reader builds a
' fresh clsADO command, adds its input parameters, fills a DataTable from ConnectionString and
' wraps it in a FuncResponse. bStatus is True only when that table exists and holds at least one
' row. The writers bulk-load a caller's DataTable, and setGenerateFile also runs a procedure after
' the load. Every method catches its own exceptions, passes them to ErrorLog and returns a failure
' response, so no exception reaches the caller.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports ClassLibrary
Imports xHawkEyeStructures

Partial Public Class clsBusLogic
    Inherits clsLimit

    ''' <summary>
    ''' Runs the branch obligation procedure with no parameters and hands back its rows in
    ''' oRetObject.
    ''' </summary>
    Public Function getBranchObligationUni() As FuncResponse
        Try
            ' bStatus starts False so that every path that skips the success branch reports
            ' failure, and only Msg tells the cases apart.
            Dim objResponseStruct As New FuncResponse
            objResponseStruct.bStatus = False

            Dim oDT As DataTable

            Dim objADO As ClassLibrary.clsADO
            objADO = New clsADO

            objADO.BuildNewSQLCommand(g_SP_Name_proc_ObligationBranch)
            oDT = objADO.GetDataTableFromSP(ConnectionString)

            ' A Nothing table and an empty table get different messages ("Unable to get..."
            ' against "No ... found"). Both leave bStatus False and oRetObject unset.
            If IsNothing(oDT) = False Then
                If oDT.Rows.Count >= 1 Then
                    objResponseStruct.Msg = ""
                    objResponseStruct.oRetObject = oDT
                    objResponseStruct.bStatus = True
                Else
                    objResponseStruct.Msg = "No Branch Obligation Details found"
                End If
            Else
                objResponseStruct.Msg = "Unable to get Branch Obligation Details"
            End If

            objADO = Nothing
            Return objResponseStruct

        Catch ex As Exception
            ' Any exception, including one raised while the command is being built, is logged and
            ' replaced by a new failure response carrying a generic message.
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Branch Obligation Request"}
        End Try
    End Function
    ''' <summary>
    ''' Fetches margin rows for one segment. The segment number is the only value sent to the
    ''' procedure.
    ''' </summary>
    Public Function getVarMargin(ReqStruct As VarMargin) As FuncResponse
        Try
            Dim objResponseStruct As New FuncResponse
            objResponseStruct.bStatus = False

            Dim oDT As DataTable

            Dim objADO As ClassLibrary.clsADO
            objADO = New clsADO
            objADO.BuildNewSQLCommand(g_SP_Name_Proc_VarMargin)
            ' @seg is declared SmallInt, so ReqStruct.seg reaches the procedure as a 16-bit
            ' integer.
            objADO.AddParameterToSQLCommand(SqlDbType.SmallInt, "@seg", ReqStruct.seg, ParameterDirection.Input)

            oDT = objADO.GetDataTableFromSP(ConnectionString)

            If IsNothing(oDT) = False Then
                If oDT.Rows.Count >= 1 Then
                    objResponseStruct.Msg = ""
                    objResponseStruct.oRetObject = oDT
                    objResponseStruct.bStatus = True
                Else
                    objResponseStruct.Msg = "No Details found"
                End If
            Else
                objResponseStruct.Msg = "Unable to get  Details"
            End If

            objADO = Nothing
            Return objResponseStruct

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Var Margin Request"}
        End Try
    End Function
    ''' <summary>
    ''' Unlike most readers here, this one names its procedure inline rather than through a g_
    ''' setting, so a rename in the database means editing this call.
    ''' </summary>
    Public Function getMarginDifferenceReport() As FuncResponse
        Try
            Dim objResponseStruct As New FuncResponse
            objResponseStruct.bStatus = False

            Dim oDT As DataTable

            Dim objADO As ClassLibrary.clsADO
            objADO = New clsADO
            objADO.BuildNewSQLCommand("Proc_MarginDiffReport")

            oDT = objADO.GetDataTableFromSP(ConnectionString)

            If IsNothing(oDT) = False Then
                If oDT.Rows.Count >= 1 Then
                    objResponseStruct.Msg = ""
                    objResponseStruct.oRetObject = oDT
                    objResponseStruct.bStatus = True
                Else
                    objResponseStruct.Msg = "No Details found"
                End If
            Else
                objResponseStruct.Msg = "Unable to get  Details"
            End If

            objADO = Nothing
            Return objResponseStruct

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Margin Difference Report"}
        End Try
    End Function
    ''' <summary>
    ''' Fetches live margin rows for one login. Loginid is trimmed before it is sent, so " AB01 " is
    ''' sent as "AB01".
    ''' </summary>
    Public Function getLiveMargin(oClientReq As ClientReq) As FuncResponse
        Try
            Dim objResponseStruct As New FuncResponse
            objResponseStruct.bStatus = False

            Dim dt As DataTable

            Dim sErrMsg As String = ""
            ' The local variable has the same name as its type, so the calls that follow use this
            ' new instance.
            Dim clsADO As New clsADO

            clsADO.BuildNewSQLCommand(g_SP_Name_Proc_LiveMargin)
            ' A Nothing Loginid makes Trim throw. That lands in the Catch, which returns "Failed
            ' to Process Live Margin" rather than one of the no-data messages.
            clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", oClientReq.Loginid.Trim, ParameterDirection.Input)

            dt = clsADO.GetDataTableFromSP(ConnectionString)

            If IsNothing(dt) = False Then
                If dt.Rows.Count >= 1 Then
                    objResponseStruct.bStatus = True
                    objResponseStruct.Msg = ""
                    objResponseStruct.oRetObject = dt
                Else
                    objResponseStruct.Msg = "No Data For  Live Margin"
                End If
            Else
                objResponseStruct.Msg = "Unable to get  Live Margin"
            End If

            Return objResponseStruct
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process   Live Margin"}
        End Try
    End Function
    ''' <summary>
    ''' Same flow as getLiveMargin, but against the inline procedure PROC_LiveMarginMCX and with
    ''' MCX-specific messages.
    ''' </summary>
    Public Function getMCXLiveMargin(oClientReq As ClientReq) As FuncResponse
        Try
            Dim objResponseStruct As New FuncResponse
            objResponseStruct.bStatus = False

            Dim dt As DataTable

            Dim sErrMsg As String = ""
            Dim clsADO As New clsADO

            clsADO.BuildNewSQLCommand("PROC_LiveMarginMCX")
            clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", oClientReq.Loginid.Trim, ParameterDirection.Input)

            dt = clsADO.GetDataTableFromSP(ConnectionString)

            If IsNothing(dt) = False Then
                If dt.Rows.Count >= 1 Then
                    objResponseStruct.bStatus = True
                    objResponseStruct.Msg = ""
                    objResponseStruct.oRetObject = dt
                Else
                    objResponseStruct.Msg = "No Data For MCX Live Margin"
                End If
            Else
                objResponseStruct.Msg = "Unable to get MCX Live Margin"
            End If

            Return objResponseStruct
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process MCX Live Margin"}
        End Try
    End Function
    ''' <summary>
    ''' Same flow as getLiveMargin, but against PROC_LiveMarginNCDEX and with NCDEX-specific
    ''' messages.
    ''' </summary>
    Public Function getNCDEXLiveMargin(oClientReq As ClientReq) As FuncResponse
        Try
            Dim objResponseStruct As New FuncResponse
            objResponseStruct.bStatus = False

            Dim dt As DataTable

            Dim sErrMsg As String = ""
            Dim clsADO As New clsADO

            clsADO.BuildNewSQLCommand("PROC_LiveMarginNCDEX")
            clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", oClientReq.Loginid.Trim, ParameterDirection.Input)

            dt = clsADO.GetDataTableFromSP(ConnectionString)

            If IsNothing(dt) = False Then
                If dt.Rows.Count >= 1 Then
                    objResponseStruct.bStatus = True
                    objResponseStruct.Msg = ""
                    objResponseStruct.oRetObject = dt
                Else
                    objResponseStruct.Msg = "No Data For NCDEX Live Margin"
                End If
            Else
                objResponseStruct.Msg = "Unable to get NCDEX Live Margin"
            End If

            Return objResponseStruct
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process NCDEX Live Margin"}
        End Try
    End Function
    ''' <summary>
    ''' Returns ticker sound rows for one login. No failure path sets Msg, the Catch included, so
    ''' callers can rely only on bStatus and oRetObject.
    ''' </summary>
    Public Function getTickerSound(oClientReq As ClientPosnRequest) As FuncResponse
        Try
            Dim objResponseStruct As New FuncResponse
            objResponseStruct.bStatus = False

            Dim dt As DataTable

            Dim sErrMsg As String = ""
            Dim clsADO As New clsADO

            clsADO.BuildNewSQLCommand(g_PROC_TickerSound)
            clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", oClientReq.LoginID.Trim, ParameterDirection.Input)

            dt = clsADO.GetDataTableFromSP(ConnectionString)

            ' A Nothing table and an empty table both leave the response exactly as it was created
            ' above.
            If IsNothing(dt) = False Then
                If dt.Rows.Count >= 1 Then
                    objResponseStruct.bStatus = True
                    objResponseStruct.Msg = ""
                    objResponseStruct.oRetObject = dt
                End If
            End If

            Return objResponseStruct
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False}
        End Try
    End Function
    ''' <summary>
    ''' Sends both the login and the scrip name, each trimmed. If either is Nothing, Trim throws and
    ''' the result is a failure with no message.
    ''' </summary>
    Public Function getCustomerLastTrade(oClientReq As ClientPosnRequest) As FuncResponse
        Try
            Dim objResponseStruct As New FuncResponse
            objResponseStruct.bStatus = False

            Dim dt As DataTable

            Dim sErrMsg As String = ""
            Dim clsADO As New clsADO

            ' The procedure name comes from the g_PROC_CustomerLastTrade setting, so which
            ' procedure runs is decided outside this method.
            clsADO.BuildNewSQLCommand(g_PROC_CustomerLastTrade)
            clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", oClientReq.LoginID.Trim, ParameterDirection.Input)
            clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripName", oClientReq.ScripName.Trim, ParameterDirection.Input)

            dt = clsADO.GetDataTableFromSP(ConnectionString)

            If IsNothing(dt) = False Then
                If dt.Rows.Count >= 1 Then
                    objResponseStruct.bStatus = True
                    objResponseStruct.Msg = ""
                    objResponseStruct.oRetObject = dt
                End If
            End If

            Return objResponseStruct
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False}
        End Try
    End Function
    ''' <summary>
    ''' Sends four inputs to PROC_AML_Trades and returns its rows. As with the other trade lookups
    ''' here, no message is set when nothing comes back.
    ''' </summary>
    Public Function getCustomerLastTradeAnalysis(oClientReq As ClientPosnRequest) As FuncResponse
        Try
            Dim objResponseStruct As New FuncResponse
            objResponseStruct.bStatus = False

            Dim dt As DataTable

            Dim sErrMsg As String = ""
            Dim clsADO As New clsADO

            clsADO.BuildNewSQLCommand("PROC_AML_Trades")
            clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", oClientReq.LoginID.Trim, ParameterDirection.Input)
            clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", oClientReq.ClientCode.Trim, ParameterDirection.Input)
            ' Filter is sent as Int and Segment is sent without trimming, unlike the two code
            ' values above it. Surrounding spaces in Segment therefore reach the procedure
            ' unchanged.
            clsADO.AddParameterToSQLCommand(SqlDbType.Int, "@Filter", oClientReq.Filter, ParameterDirection.Input)
            clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", oClientReq.Segment, ParameterDirection.Input)

            dt = clsADO.GetDataTableFromSP(ConnectionString)

            If IsNothing(dt) = False Then
                If dt.Rows.Count >= 1 Then
                    objResponseStruct.bStatus = True
                    objResponseStruct.Msg = ""
                    objResponseStruct.oRetObject = dt
                End If
            End If

            Return objResponseStruct
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False}
        End Try
    End Function

    Public Function getScripProDetails(oClientReq As ClientPositionDataRequest) As FuncResponse
        Try
            Dim objResponseStruct As New FuncResponse
            objResponseStruct.bStatus = False

            Dim dt As DataTable

            Dim sErrMsg As String = ""
            Dim clsADO As New clsADO

            clsADO.BuildNewSQLCommand("Proc_getproDetails")
            clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", oClientReq.LoginID.Trim, ParameterDirection.Input)
            ' @Holding is declared Int, so IsBod must be a value the parameter accepts as an
            ' integer. Any conversion failure ends in the Catch with "Failed to Process Pro
            ' Details".
            clsADO.AddParameterToSQLCommand(SqlDbType.Int, "@Holding", oClientReq.IsBod, ParameterDirection.Input)
            ' Filter is trimmed, so a Nothing Filter throws here before the procedure runs.
            clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Symbol", oClientReq.Filter.Trim, ParameterDirection.Input)
            dt = clsADO.GetDataTableFromSP(ConnectionString)

            If IsNothing(dt) = False Then
                If dt.Rows.Count >= 1 Then
                    objResponseStruct.bStatus = True
                    objResponseStruct.Msg = ""
                    objResponseStruct.oRetObject = dt
                Else
                    objResponseStruct.Msg = "No Data For Pro Details"
                End If
            Else
                objResponseStruct.Msg = "Unable to get Pro Details"
            End If

            Return objResponseStruct
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Pro Details"}
        End Try
    End Function
    ''' <summary>
    ''' This bulk-loads the rows of dt into dbo.OfflineOrders. On success the response is returned
    ''' with bStatus True and no Msg or oRetObject set.
    ''' </summary>
    Public Function setOfflineOrders(dt As DataTable) As FuncResponse
        ' Bulk-loads dt into dbo.OfflineOrders through SqlBulkCopy. The clsADO instance created
        ' below plays no part in the copy.
        Try
            Dim objADO As New clsADO
            Dim objServiceResp As New FuncResponse

            ' SqlBulkCopy built from a connection string opens and closes its own connection.
            ' Using disposes it even when WriteToServer throws.
            Using bulkCopy As New Data.SqlClient.SqlBulkCopy(ConnectionString)
                bulkCopy.DestinationTableName = "dbo.OfflineOrders"
                ' Each mapping is source column first and destination second. Once mappings exist,
                ' only the mapped columns of dt are copied and any other columns are ignored.
                ' Every mapped source name must exist in dt, or WriteToServer throws and the Catch
                ' returns failure.
                bulkCopy.ColumnMappings.Add("ClientCode", "ClientCode")
                bulkCopy.ColumnMappings.Add("BranchCode", "BranchCode")
                ' This is the one renamed column: dt's "Exchange" goes into the table's "Exch"
                ' column.
                bulkCopy.ColumnMappings.Add("Exchange", "Exch")
                bulkCopy.ColumnMappings.Add("SymbolSeries", "SymbolSeries")
                bulkCopy.ColumnMappings.Add("BuyQty", "BuyQty")
                bulkCopy.ColumnMappings.Add("BuyAvgRate", "BuyAvgRate")
                bulkCopy.ColumnMappings.Add("SellQty", "SellQty")
                bulkCopy.ColumnMappings.Add("SellAvgRate", "SellAvgRate")
                bulkCopy.ColumnMappings.Add("NetQty", "NetQty")
                bulkCopy.ColumnMappings.Add("NetValue", "NetValue")
                bulkCopy.ColumnMappings.Add("EnteredBy", "EnteredBy")
                bulkCopy.ColumnMappings.Add("EnteredAt", "EnteredAt")
                ' All rows of dt go in one WriteToServer call. A dt with no rows writes nothing
                ' and still reaches the success line below.
                bulkCopy.WriteToServer(dt)
            End Using
            ' Success sets only bStatus; Msg and oRetObject stay at their defaults.
            objServiceResp.bStatus = True
            Return objServiceResp

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process OfflineOrders Save List Request"}
        End Try
    End Function
    ''' <summary>
    ''' Returns the procedure's table directly rather than a FuncResponse. An empty table is passed
    ''' back as it is, with no row-count check.
    ''' </summary>
    Public Function getACTIVECLIENTSDATA() As DataTable
        Try
            Dim objADO As New clsADO
            Dim objServiceResp As DataTable
            objADO.BuildNewSQLCommand("PROC_GETDATAFORACTIVECLIENTS")
            objServiceResp = objADO.GetDataTableFromSP(ConnectionString)
            Return objServiceResp
        Catch ex As Exception
            ErrorLog(ex)
            ' Any exception here is logged and turned into Nothing.
            ' A Nothing table from the procedure comes back the same way, so callers must check
            ' for Nothing and cannot tell the two apart.
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' This bulk-loads the rows of dt into OfflineOrdersmcx. On success the response is returned with
    ''' bStatus True and no Msg or oRetObject set.
    ''' </summary>
    Public Function setOfflineOrdersmcx(dt As DataTable) As FuncResponse
        ' Bulk-loads dt into OfflineOrdersmcx. It expects a different column set from
        ' setOfflineOrders: scrip code, BoD, Rate and LastRate, with no exchange, branch or net
        ' value.
        Try
            Dim objADO As New clsADO
            Dim objServiceResp As New FuncResponse

            Using bulkCopy As New Data.SqlClient.SqlBulkCopy(ConnectionString)
                ' The table name has no schema prefix, so SQL Server resolves it against the
                ' default schema of the connection's login.
                bulkCopy.DestinationTableName = "OfflineOrdersmcx"
                ' Source names are in mixed case and destination names in lower case. A missing
                ' source column in dt makes WriteToServer throw, which the Catch turns into the
                ' failure response.
                bulkCopy.ColumnMappings.Add("ClientCode", "clientcode")
                bulkCopy.ColumnMappings.Add("NseScripCode", "nsescripcode")
                bulkCopy.ColumnMappings.Add("SymbolSeries", "symbolseries")
                bulkCopy.ColumnMappings.Add("BoD", "bod")
                bulkCopy.ColumnMappings.Add("Rate", "rate")
                bulkCopy.ColumnMappings.Add("BuyQty", "buyqty")
                bulkCopy.ColumnMappings.Add("BuyAvgRate", "buyavgrate")
                bulkCopy.ColumnMappings.Add("SellQty", "sellqty")
                bulkCopy.ColumnMappings.Add("NetQty", "netqty")
                bulkCopy.ColumnMappings.Add("SellAvgRate", "sellavgrate")
                bulkCopy.ColumnMappings.Add("LastRate", "lastrate")
                bulkCopy.ColumnMappings.Add("EnteredBy", "enteredby")
                bulkCopy.ColumnMappings.Add("EnteredAt", "enteredat")
                ' No BatchSize or BulkCopyTimeout is set, so SqlBulkCopy defaults apply: the whole
                ' table goes in a single batch, with a 30-second timeout.
                bulkCopy.WriteToServer(dt)
            End Using
            objServiceResp.bStatus = True
            Return objServiceResp

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process OfflineOrders Save List Request"}
        End Try
    End Function
    ''' <summary>
    ''' This loads dt into OfflineOrdersmcx1 and then runs proc_offlineorders. On success the
    ''' response is returned with bStatus True.
    ''' </summary>
    Public Function setGenerateFile(dt As DataTable) As FuncResponse
        ' Loads dt into OfflineOrdersmcx1 through clsADO.BulkCopy, then runs proc_offlineorders.
        ' The Boolean that ExecuteStoredProcedure returns becomes bStatus.
        Try
            Dim objServiceResp As New FuncResponse
            Dim objADO As New clsADO
            ' Removes the "Select" column from the caller's own table, so the caller sees it gone
            ' afterwards. If dt has no such column, Remove throws, and nothing is loaded or run.
            dt.Columns.Remove("Select")
            ' The procedure command is built before the bulk copy but runs only after it, so
            ' proc_offlineorders sees the rows just loaded.
            objADO.BuildNewSQLCommand("proc_offlineorders")
            objADO.BulkCopy(dt, "OfflineOrdersmcx1", ConnectionString, 300, 500)
            ' No Msg is set on this path, so a False result from the procedure comes back without
            ' a message.
            objServiceResp.bStatus = objADO.ExecuteStoredProcedure(ConnectionString, Nothing)
            Return objServiceResp

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process OfflineOrders Save List Request"}
        End Try
    End Function
    ''' <summary>
    ''' Despite the "set" prefix, this only reads: it runs the configured procedure with no
    ''' parameters and returns its rows.
    ''' </summary>
    Public Function setOfflineOrdersHO() As FuncResponse
        Try
            Dim objResponseStruct As New FuncResponse
            objResponseStruct.bStatus = False

            Dim dt As DataTable

            Dim sErrMsg As String = ""
            Dim clsADO As New clsADO

            clsADO.BuildNewSQLCommand(g_SP_Name_Proc_OfflineOrdersHO)
            dt = clsADO.GetDataTableFromSP(ConnectionString)

            If IsNothing(dt) = False Then
                If dt.Rows.Count >= 1 Then
                    objResponseStruct.bStatus = True
                    objResponseStruct.Msg = ""
                    objResponseStruct.oRetObject = dt
                Else
                    objResponseStruct.Msg = "No Data For  OfflineOrders"
                End If
            Else
                objResponseStruct.Msg = "Unable to get  OfflineOrders"
            End If

            Return objResponseStruct
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process   OfflineOrders"}
        End Try
    End Function
    Public Function GetDealerTradesData(ByVal sLoginID As String, ByVal sFilter As Integer) As FuncResponse
        Try
            Dim objResponseStruct As New FuncResponse
            objResponseStruct.bStatus = False
            Dim objADO As New clsADO
            Dim oDT As DataTable
            objADO.BuildNewSQLCommand(g_SP_PROC_AllDealerTradesData)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", sLoginID.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Filter", sFilter, ParameterDirection.Input)
            oDT = objADO.GetDataTableFromSP(ConnectionString)

            ' Uses the same Nothing/empty/rows split as the other readers, with trade-specific
            ' messages.
            If IsNothing(oDT) = False Then
                If oDT.Rows.Count >= 1 Then
                    objResponseStruct.Msg = ""
                    objResponseStruct.bStatus = True
                    objResponseStruct.oRetObject = oDT
                Else
                    objResponseStruct.Msg = "No Trades Data found "
                End If
            Else
                objResponseStruct.Msg = "Unable to process Trades Data"
            End If
            objADO = Nothing
            Return objResponseStruct
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Trades Request"}
        End Try
    End Function
    ''' <summary>
    ''' Sends the login and two Integer values, filter and percent. All three parameters are
    ''' declared VarChar.
    ''' </summary>
    Public Function GetCommRMSReportData(ByVal sLoginID As String, ByVal sFilter As Integer, ByVal sPercent As Integer) As FuncResponse
        Try
            Dim objResponseStruct As New FuncResponse
            objResponseStruct.bStatus = False
            Dim objADO As New clsADO
            Dim oDT As DataTable
            objADO.BuildNewSQLCommand(g_SP_PROC_CommRMSReport)
            ' A Nothing sLoginID throws at Trim, which yields "Failed to Process Commodity RMS
            ' Request".
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", sLoginID.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Filter", sFilter, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Percent", sPercent, ParameterDirection.Input)
            oDT = objADO.GetDataTableFromSP(ConnectionString)

            If IsNothing(oDT) = False Then
                If oDT.Rows.Count >= 1 Then
                    objResponseStruct.Msg = ""
                    objResponseStruct.bStatus = True
                    objResponseStruct.oRetObject = oDT
                Else
                    objResponseStruct.Msg = "No Commodity RMS Data found "
                End If
            Else
                objResponseStruct.Msg = "Unable to process Commodity RMS Data"
            End If
            objADO = Nothing
            Return objResponseStruct
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Commodity RMS Request"}
        End Try
    End Function
    ''' <summary>
    ''' Fetches trades for a branch and type, optionally narrowed to one scrip. Both required
    ''' strings are trimmed, so Nothing in either ends in the Catch.
    ''' </summary>
    Public Function GetTradesData(ByVal sLoginID As String, ByVal sType As String, Optional ByVal scripname As String = Nothing) As FuncResponse
        Try
            Dim objResponseStruct As New FuncResponse
            objResponseStruct.bStatus = False
            Dim objADO As New clsADO
            Dim oDT As DataTable
            objADO.BuildNewSQLCommand(g_SP_PROC_AllTradesData)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", sLoginID.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Type", sType.Trim, ParameterDirection.Input)
            ' When scripname is omitted, @scripname is not sent at all rather than sent as a null.
            ' An empty string is still sent, as an empty value after trimming.
            If scripname IsNot Nothing Then objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@scripname", scripname.Trim, ParameterDirection.Input)
            oDT = objADO.GetDataTableFromSP(ConnectionString)

            If IsNothing(oDT) = False Then
                If oDT.Rows.Count >= 1 Then
                    objResponseStruct.Msg = ""
                    objResponseStruct.bStatus = True
                    objResponseStruct.oRetObject = oDT
                Else
                    objResponseStruct.Msg = "No Trades Data found "
                End If
            Else
                objResponseStruct.Msg = "Unable to process Trades Data"
            End If
            objADO = Nothing
            Return objResponseStruct
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Trades Request"}
        End Try
    End Function
    Public Function GetTradesDataNew(ByVal LoginID As String, ByVal Segment As String, ByVal ScripName As String, ByVal ClientCode As String) As FuncResponse
        Try
            Dim objResponseStruct As New FuncResponse
            objResponseStruct.bStatus = False
            Dim objADO As New clsADO
            Dim oDT As DataTable
            objADO.BuildNewSQLCommand(g_SP_PROC_AllTradesData)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", LoginID.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Type", Segment.Trim, ParameterDirection.Input)
            ' A Nothing ScripName skips @scripname, just as in GetTradesData. ClientCode has no
            ' such guard, so a Nothing ClientCode throws on the next line.
            If ScripName IsNot Nothing Then objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@scripname", ScripName.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", ClientCode.Trim, ParameterDirection.Input)
            oDT = objADO.GetDataTableFromSP(ConnectionString)

            If IsNothing(oDT) = False Then
                If oDT.Rows.Count >= 1 Then
                    objResponseStruct.Msg = ""
                    objResponseStruct.bStatus = True
                    objResponseStruct.oRetObject = oDT
                Else
                    objResponseStruct.Msg = "No Trades Data found "
                End If
            Else
                objResponseStruct.Msg = "Unable to process Trades Data"
            End If
            objADO = Nothing
            Return objResponseStruct
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Trades Request"}
        End Try
    End Function
End Class
