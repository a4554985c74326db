' Reads FNO mark-to-market summaries, scrip and client margin figures, margin history, option
' greek data and a daily position listing from SQL Server, and returns each one as a DataTable
' inside a FuncResponse. Nearly every method creates a new clsADO, names a stored procedure held
' in a shared global, adds string parameters that are usually trimmed, and runs the procedure
' against ConnectionString. GetHeaderMsg runs inline SQL text instead. All methods that run a
' query use the same result contract: bStatus becomes True and oRetObject holds the table only
' when at least one row comes back, and otherwise Msg tells a Nothing table apart from an empty
' one. Exceptions raised inside each Try block go to ErrorLog and are replaced by a new failed
' FuncResponse with a fixed message. No method keeps state between calls, so callers can use them
' in any order.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Linq
Imports ClassLibrary.mdlStructure
Imports ClassLibrary.mdlCommon
Imports xHawkEyeStructures
Imports xHawkEyeStructures.mdlStructures
Imports System.Environment
Imports UTIL

Partial Public Class clsBusLogic
    Inherits clsLimit

    ''' <summary>
    ''' Runs the M2M FNO summary procedure with no parameters, so every caller gets the same result
    ''' set. The DataTable is placed unchanged in oRetObject.
    ''' </summary>
    Public Function GetM2MFnoSummary() As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stRespnose As New FuncResponse
            ' Failure is the starting value, and only the branch with at least one row sets it to
            ' True. The Nothing-table and empty-table paths therefore return False with only a
            ' message.
            stRespnose.bStatus = False
            Dim oDT As DataTable = Nothing
            Dim oADO As New ClassLibrary.clsADO
            ' The procedure is named first and any parameters are added afterwards. Every method
            ' here follows that order before GetDataTableFromSP runs the command.
            oADO.BuildNewSQLCommand(g_SP_M2MFnoSummary)

            oDT = oADO.GetDataTableFromSP(ConnectionString)

            ' A Nothing table and a zero-row table get different messages, so a caller can tell a
            ' fetch that failed from one that found nothing. For example, zero rows returns
            ' bStatus False with the "No Data" text, while Nothing returns the "Unable to get"
            ' text.
            If Not IsNothing(oDT) Then
                If oDT.Rows.Count >= 1 Then
                    stRespnose.bStatus = True
                    stRespnose.Msg = ""
                    stRespnose.oRetObject = oDT
                Else
                    stRespnose.Msg = "No Data For M2M FNO Summary"
                End If
            Else
                stRespnose.Msg = "Unable to get M2M FNO Summary"
            End If


            Return stRespnose
        Catch ex As Exception
            ' Any exception in the Try block, including one raised by the procedure call, is
            ' logged and replaced by a new response with bStatus False. The caller never receives
            ' the exception itself, only the fixed message.
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process M2M FNO Summary"}
        End Try
    End Function

    Public Function GetM2MFnoSummaryDetail(pClientCode As String) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim oDT As DataTable
            Dim oADO As ClassLibrary.clsADO
            Dim m_FuncResponse As FuncResponse = New FuncResponse
            oADO = New ClassLibrary.clsADO
            Dim stDetails As stClientDetails = New stClientDetails()
            oADO.BuildNewSQLCommand(g_SP_M2MFnoSummaryDetail)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", pClientCode.Trim(), ParameterDirection.Input)
            oDT = oADO.GetDataTableFromSP(ConnectionString)
            ' Here the failure default is set after the fetch instead of before it. It still runs
            ' before either branch can set success, so the contract is unchanged.
            m_FuncResponse.bStatus = False
            If Not IsNothing(oDT) Then
                If oDT.Rows.Count >= 1 Then
                    m_FuncResponse.bStatus = True
                    m_FuncResponse.Msg = ""
                    m_FuncResponse.oRetObject = oDT
                Else
                    m_FuncResponse.Msg = "No Data For M2M FNO Summary Detail"
                End If
            Else
                m_FuncResponse.Msg = "Unable to get M2M FNO Summary Detail"
            End If
            Return m_FuncResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process M2M FNO Summary"}
        End Try
    End Function

    ''' <summary>
    ''' Runs no procedure and builds no table. It returns a FuncResponse straight from its
    ''' constructor, so bStatus, Msg and oRetObject keep whatever values FuncResponse starts with.
    ''' </summary>
    Public Function GetM2MFnoSummaryAnt() As ClassLibrary.mdlStructure.FuncResponse
        Try

            Dim stRespnose As New FuncResponse


            Return stRespnose
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process M2M FNO Summary"}
        End Try
    End Function


    Public Function GetFNOM2MSummaryIII(ByVal oClientReq As ClientReq) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stRespnose As New FuncResponse
            stRespnose.bStatus = False
            Dim oDT As DataTable = Nothing
            Dim oADO As New ClassLibrary.clsADO
            Dim ssql As String = ""
            oADO.BuildNewSQLCommand(g_SP_Proc_M2MFNOSummaryAnt)
            ' A Nothing Loginid makes Trim throw before any database call. The exception ends in
            ' the Catch and produces the fixed failure message.
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", oClientReq.Loginid.Trim(), ParameterDirection.Input)
            ' Asks the database whether the procedure accepts @filter, using the same connection
            ' string. The call then works whether or not the procedure has that parameter, because
            ' SQL Server rejects an argument that the procedure does not declare.
            Dim IsExists As Boolean = isParameterExists(g_SP_Proc_M2MFNOSummaryAnt, "@filter", ConnectionString)
            If IsExists = True Then
                ' The filter is sent as an Int, so the procedure's @filter must be an integer
                ' type.
                oADO.AddParameterToSQLCommand(SqlDbType.Int, "@filter", oClientReq.filter, ParameterDirection.Input)
            End If
            oDT = oADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(oDT) Then
                If oDT.Rows.Count >= 1 Then
                    stRespnose.bStatus = True
                    stRespnose.Msg = ""
                    stRespnose.oRetObject = oDT
                Else
                    stRespnose.Msg = "No Data For  FNO M2M Summary III"
                End If
            Else
                stRespnose.Msg = "Unable to get  FNO M2M Summary III"
            End If
            Return stRespnose
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process  FNO M2M Summary III"}
        End Try
    End Function
    Public Function GetFNOM2MSummaryVNew(ByVal oClientReq As ClientReq) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stRespnose As New FuncResponse
            stRespnose.bStatus = False
            Dim oDT As DataTable = Nothing
            Dim oADO As New ClassLibrary.clsADO
            Dim ssql As String = ""
            oADO.BuildNewSQLCommand(g_SP_Proc_BNM2MFNOSummaryAnt)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", oClientReq.Loginid.Trim(), ParameterDirection.Input)
            oDT = oADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(oDT) Then
                If oDT.Rows.Count >= 1 Then
                    stRespnose.bStatus = True
                    stRespnose.Msg = ""
                    stRespnose.oRetObject = oDT
                Else
                    stRespnose.Msg = "No Data For  FNO M2M Summary V"
                End If
            Else
                stRespnose.Msg = "Unable to get  FNO M2M Summary V"
            End If
            Return stRespnose
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process  FNO M2M Summary V"}
        End Try
    End Function

    ''' <summary>
    ''' Same flow as GetFNOM2MSummaryIII against the MCXSX summary procedure. Its messages match
    ''' GetFNOM2MSummaryIII word for word, so Msg alone does not show which of the two ran.
    ''' </summary>
    Public Function GetMCXSXFNOM2MSummaryIII(ByVal oClientReq As ClientReq) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stRespnose As New FuncResponse
            stRespnose.bStatus = False
            Dim oDT As DataTable = Nothing
            Dim oADO As New ClassLibrary.clsADO
            Dim ssql As String = ""
            oADO.BuildNewSQLCommand(g_SP_Proc_M2MMCXSXFNOSummaryAnt)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", oClientReq.Loginid.Trim(), ParameterDirection.Input)
            oDT = oADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(oDT) Then
                If oDT.Rows.Count >= 1 Then
                    stRespnose.bStatus = True
                    stRespnose.Msg = ""
                    stRespnose.oRetObject = oDT
                Else
                    stRespnose.Msg = "No Data For  FNO M2M Summary III"
                End If
            Else
                stRespnose.Msg = "Unable to get  FNO M2M Summary III"
            End If
            Return stRespnose
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process  FNO M2M Summary III"}
        End Try
    End Function
    Public Function GetFNOBSEM2MSummaryIII(ByVal oClientReq As ClientReq) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stRespnose As New FuncResponse
            stRespnose.bStatus = False
            Dim oDT As DataTable = Nothing
            Dim oADO As New ClassLibrary.clsADO
            Dim ssql As String = ""
            oADO.BuildNewSQLCommand(g_SP_Proc_M2MBSEFNOSummaryAnt)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", oClientReq.Loginid.Trim(), ParameterDirection.Input)
            oDT = oADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(oDT) Then
                If oDT.Rows.Count >= 1 Then
                    stRespnose.bStatus = True
                    stRespnose.Msg = ""
                    stRespnose.oRetObject = oDT
                Else
                    stRespnose.Msg = "No Data For  FNO M2M Summary III"
                End If
            Else
                stRespnose.Msg = "Unable to get  FNO M2M Summary III"
            End If
            Return stRespnose
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process  FNO M2M Summary III"}
        End Try
    End Function
    ''' <summary>
    ''' Fetches the MTM FNO summary for the trimmed login ID. It uses the same Nothing, empty and
    ''' success branches as the other login-scoped summaries.
    ''' </summary>
    Public Function GetMTMFNOSummary(ByVal oClientReq As ClientReq) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stRespnose As New FuncResponse
            stRespnose.bStatus = False
            Dim oDT As DataTable = Nothing
            Dim oADO As New ClassLibrary.clsADO
            Dim ssql As String = ""
            oADO.BuildNewSQLCommand(g_SP_Proc_MTMFNOSummary)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", oClientReq.Loginid.Trim(), ParameterDirection.Input)
            oDT = oADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(oDT) Then
                If oDT.Rows.Count >= 1 Then
                    stRespnose.bStatus = True
                    stRespnose.Msg = ""
                    stRespnose.oRetObject = oDT
                Else
                    stRespnose.Msg = "No Data For  MTMFNO Summary"
                End If
            Else
                stRespnose.Msg = "Unable to get  MTMFNO Summary"
            End If
            Return stRespnose
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process  MTMFNO Summary"}
        End Try
    End Function


    ''' <summary>
    ''' Runs the Alvomex FNO M2M summary procedure for one login. The messages are the Summary III
    ''' ones, so it reports failures exactly as GetFNOM2MSummaryIII does.
    ''' </summary>
    Public Function GetAlvomexFNOM2MSummaryIII(ByVal oClientReq As ClientReq) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stRespnose As New FuncResponse
            stRespnose.bStatus = False
            Dim oDT As DataTable = Nothing
            Dim oADO As New ClassLibrary.clsADO
            Dim ssql As String = ""
            oADO.BuildNewSQLCommand(g_SP_Proc_AlvomexFNOM2MSummary)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", oClientReq.Loginid.Trim(), ParameterDirection.Input)
            oDT = oADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(oDT) Then
                If oDT.Rows.Count >= 1 Then
                    stRespnose.bStatus = True
                    stRespnose.Msg = ""
                    stRespnose.oRetObject = oDT
                Else
                    stRespnose.Msg = "No Data For  FNO M2M Summary III"
                End If
            Else
                stRespnose.Msg = "Unable to get  FNO M2M Summary III"
            End If
            Return stRespnose
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process  FNO M2M Summary III"}
        End Try
    End Function
    ''' <summary>
    ''' Detail counterpart that takes a client code. It is built like GetM2MFnoSummaryDetail but
    ''' calls g_SP_M2MFnoSummaryAntDetail, and its messages name the Summary II Detail.
    ''' </summary>
    Public Function GetM2MFnoSummaryAntDetail(pClientCode As String) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim oDT As DataTable
            Dim oADO As ClassLibrary.clsADO
            Dim m_FuncResponse As FuncResponse = New FuncResponse
            oADO = New ClassLibrary.clsADO
            Dim stDetails As stClientDetails = New stClientDetails()
            oADO.BuildNewSQLCommand(g_SP_M2MFnoSummaryAntDetail)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", pClientCode.Trim(), ParameterDirection.Input)
            oDT = oADO.GetDataTableFromSP(ConnectionString)
            m_FuncResponse.bStatus = False
            If Not IsNothing(oDT) Then
                If oDT.Rows.Count >= 1 Then
                    m_FuncResponse.bStatus = True
                    m_FuncResponse.Msg = ""
                    m_FuncResponse.oRetObject = oDT
                Else
                    m_FuncResponse.Msg = "No Data For M2M FNO Summary II Detail"
                End If
            Else
                m_FuncResponse.Msg = "Unable to get M2M FNO Summary II Detail"
            End If
            Return m_FuncResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process M2M FNO Summary II Detail"}
        End Try
    End Function
    ''' <summary>
    ''' Lists trade rows from ClientPositionDaily through inline SQL instead of a stored procedure.
    ''' The query text is fixed, so the returned rows do not depend on the Type argument.
    ''' </summary>
    Public Function GetHeaderMsg(ByVal Type As Integer) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stRespnose As New FuncResponse
            stRespnose.bStatus = False
            Dim oDT As DataTable = Nothing
            Dim ssql As String = ""
            ' For rows whose Type is 'TD', the displayed SymbolSeries is built by joining the
            ' symbol, the expiry, the strike price and the series. Convert style 106 renders the
            ' expiry as day, month abbreviation and year, and REPLACE strips its spaces so those
            ' parts run together. All other rows keep SymbolSeries unchanged.
            ssql = "SELECT C.BranchId ,C.ClientCode,ScripCode,ScripCodeNse, CASE WHEN Type='TD' THEN SymbolSeries + ' ' + replace(convert(varchar,Expiry,106),' ','')+' '+convert(varchar,StrikePrice)+' '+Convert(varchar,Series) ELSE SymbolSeries END SymbolSeries, " & _
                    " Series,BuySell,TradeQty,TrdPrice,OrderNo,OrderTime,TradeNo " & _
                    " FROM ClientPositionDaily C WITH(NOLOCK) "
            Dim oADO As New ClassLibrary.clsADO

            ' GetDataTable runs the SQL text directly, so no command is built first and no
            ' parameters are bound. The query has no WHERE clause and reads every row of the
            ' table.
            oDT = oADO.GetDataTable(ssql, ConnectionString)

            If Not IsNothing(oDT) Then
                If oDT.Rows.Count >= 1 Then
                    stRespnose.Msg = ""
                    stRespnose.bStatus = True
                    stRespnose.oRetObject = oDT
                Else
                    stRespnose.Msg = "No Header Data "
                End If
            Else
                stRespnose.Msg = "Unable to process Header Data"
            End If

            Return stRespnose
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process Header Request"}
        End Try
    End Function

    Public Function GetScripMargin(ByVal stReq As ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stRespnose As New FuncResponse
            stRespnose.bStatus = False
            Dim dt As DataTable = Nothing
            Dim oADO As New ClassLibrary.clsADO
            ' The procedure name comes from a shared global, so changing that value redirects this
            ' method and any other code that reads it.
            oADO.BuildNewSQLCommand(g_SP_PROC_ScripWiseMargin)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@sLoginID", stReq.LoginID.Trim(), ParameterDirection.Input)
            dt = oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    stRespnose.Msg = ""
                    stRespnose.oRetObject = dt
                    stRespnose.bStatus = True
                Else
                    stRespnose.Msg = "Scrip Wise Margin not found"
                End If
            Else
                stRespnose.Msg = "Unable to get Scrip Wise Margin Details"
            End If
            Return stRespnose
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process Scrip Wise Margin Request"}
        End Try
    End Function

    Public Function GetScripMarginMCXSX(ByVal stReq As ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stRespnose As New FuncResponse
            stRespnose.bStatus = False
            Dim dt As DataTable = Nothing
            Dim oADO As New ClassLibrary.clsADO
            oADO.BuildNewSQLCommand(g_SP_PROC_ScripWiseMarginMCXSX)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@sLoginID", stReq.LoginID.Trim(), ParameterDirection.Input)
            dt = oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    stRespnose.Msg = ""
                    stRespnose.oRetObject = dt
                    stRespnose.bStatus = True
                Else
                    stRespnose.Msg = "Scrip Wise Margin not found"
                End If
            Else
                stRespnose.Msg = "Unable to get Scrip Wise Margin Details"
            End If
            Return stRespnose
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process Scrip Wise Margin Request"}
        End Try
    End Function
    Public Function GetScripClientMargin(ByVal stReq As ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stRespnose As New FuncResponse
            stRespnose.bStatus = False
            Dim dt As DataTable = Nothing
            Dim oADO As New ClassLibrary.clsADO
            oADO.BuildNewSQLCommand(g_SP_PROC_ScripWiseClientMgn)
            ' Both strings are trimmed, so a Nothing ClientCode or LoginID throws here and returns
            ' the generic failure response.
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@sScripName", stReq.ClientCode.Trim(), ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim(), ParameterDirection.Input)
            dt = oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    stRespnose.Msg = ""
                    stRespnose.oRetObject = dt
                    stRespnose.bStatus = True
                Else
                    stRespnose.Msg = "Scrip Wise Client Margin not found"
                End If
            Else
                stRespnose.Msg = "Unable to get Scrip Wise Client Margin Details"
            End If
            Return stRespnose
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process Scrip Wise Margin Request"}
        End Try
    End Function
    Public Function GetScripClientMarginMCXSX(ByVal stReq As ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stRespnose As New FuncResponse
            stRespnose.bStatus = False
            Dim dt As DataTable = Nothing
            Dim oADO As New ClassLibrary.clsADO
            oADO.BuildNewSQLCommand(g_SP_PROC_MCXSXScripWiseClientMgn)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@sScripName", stReq.ClientCode.Trim(), ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim(), ParameterDirection.Input)
            dt = oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    stRespnose.Msg = ""
                    stRespnose.oRetObject = dt
                    stRespnose.bStatus = True
                Else
                    stRespnose.Msg = "Scrip Wise Client Margin not found"
                End If
            Else
                stRespnose.Msg = "Unable to get Scrip Wise Client Margin Details"
            End If
            Return stRespnose
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process Scrip Wise Margin Request"}
        End Try
    End Function
    Public Function GetClientWiseScripMargin(ByVal stReq As ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stRespnose As New FuncResponse
            stRespnose.bStatus = False
            Dim dt As DataTable = Nothing
            Dim oADO As New ClassLibrary.clsADO
            oADO.BuildNewSQLCommand(g_SP_PROC_ClientWiseScripMargin)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stReq.ClientCode.Trim(), ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim(), ParameterDirection.Input)
            dt = oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    stRespnose.bStatus = True
                    stRespnose.Msg = ""
                    stRespnose.oRetObject = dt
                Else
                    ' The empty and Nothing messages differ in wording, so callers can still
                    ' distinguish the two cases.
                    stRespnose.Msg = "Client Wise Scrip Margin not found"
                End If
            Else
                stRespnose.Msg = "Unable to get Scrip Wise Client Margin Details"
            End If
            Return stRespnose
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process Client Wise Scrip Margin Request"}
        End Try
    End Function
    Public Function GetClientMarginHistoryData(ByVal stReq As ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stRespnose As New FuncResponse
            stRespnose.bStatus = False
            Dim dt As DataTable = Nothing
            Dim oADO As New ClassLibrary.clsADO
            oADO.BuildNewSQLCommand(g_SP_PROC_ClientMgnHistory)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", stReq.LoginID.Trim(), ParameterDirection.Input)

            dt = oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    stRespnose.Msg = ""
                    stRespnose.oRetObject = dt
                    stRespnose.bStatus = True
                Else
                    stRespnose.Msg = "Client Margin History Data not found"
                End If
            Else
                stRespnose.Msg = "Unable to get Client Margin History Data"
            End If
            Return stRespnose
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process Client Margin History Data"}
        End Try
    End Function
    ''' <summary>
    ''' Fetches option greek report data filtered by login, symbol, client, group, user name and a
    ''' show-all flag. The procedure name is copied into sSP before the command is built.
    ''' </summary>
    Public Function GetOptionGreeksData(ByVal stSendReq As stEVNOBEXDataRequest) As ClassLibrary.mdlStructure.FuncResponse
        Dim sPara As String = ""
        Try
            Dim stRespnose As New FuncResponse
            Dim sSP As String = ""
            sSP = g_SP_PROC_OptionGreeks
            stRespnose.bStatus = False

            Dim oDT As DataTable
            Dim oADO As New ClassLibrary.clsADO
            oADO.BuildNewSQLCommand(sSP)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stSendReq.LoginID.Trim(), ParameterDirection.Input)
            ' Only LoginID and SymbolSeries are trimmed, so a Nothing value in either one throws
            ' and ends in the Catch.
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@SymbolSeries", stSendReq.SymbolSeries.Trim(), ParameterDirection.Input)
            ' ClientCode, FilterOption and FilterOption1 are sent untrimmed, so any surrounding
            ' spaces reach the procedure unchanged. FilterOption binds to @Group and FilterOption1
            ' binds to @UserName.
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stSendReq.ClientCode, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Group", stSendReq.FilterOption, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@UserName", stSendReq.FilterOption1, ParameterDirection.Input)
            ' FilterType1 is sent as an Int to @ShowAll, so the procedure receives it as an
            ' integer flag, not text.
            oADO.AddParameterToSQLCommand(SqlDbType.Int, "@ShowAll", stSendReq.FilterType1, ParameterDirection.Input)

            oDT = oADO.GetDataTableFromSP(ConnectionString)
            ' Uses the same result contract as the other methods: at least one row means success,
            ' while zero rows and a Nothing table each return their own message.
            If Not IsNothing(oDT) Then
                If oDT.Rows.Count >= 1 Then
                    stRespnose.bStatus = True
                    stRespnose.Msg = ""
                    stRespnose.oRetObject = oDT
                Else
                    stRespnose.Msg = "No Data For Option Greek Report"
                End If
            Else
                stRespnose.Msg = "Unable to Get Option Greek Data"
            End If

            Return stRespnose
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process For Option Greek Report"}
        End Try
    End Function


End Class
