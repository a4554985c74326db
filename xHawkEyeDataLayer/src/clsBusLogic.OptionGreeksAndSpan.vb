' Fetches report and margin data. Each public function fills a clsADO command, either a named
' stored procedure with parameters copied from a request structure or an inline SELECT, and
' returns the resulting DataTable wrapped in a FuncResponse. Most functions share one result rule:
' bStatus starts False and becomes True only when a table with at least one row comes back.
' Otherwise Msg tells an empty result apart from a Nothing result. Any exception is passed to
' ErrorLog and replaced by a new failed FuncResponse rather than rethrown, while
' GetActualMarginCalc and GetLastRateCalc report success whenever the procedure call returns.
Option Strict Off
Imports System.Data.SqlClient
Imports ClassLibrary.mdlCommon
Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeDataLayer.mdlLimitStructures
Imports ClassLibrary

Partial Public Class clsBusLogic
    Inherits clsLimit
#Region "Public Functions(Option Greek)"

    ''' <summary>
    ''' returns the Option Greek data
    ''' </summary>
    Public Function GetOptionGreekData(stSendReq As xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest) As ClassLibrary.mdlStructure.FuncResponse
        Dim sFunName As String = ""
        Try
            With Me
                Dim stRetResponces As New ClassLibrary.mdlStructure.FuncResponse
                Dim strQry As String = ""

                ' The procedure name comes from a shared setting, and GetRiskManagerData and
                ' GetRiskViewerData name the same procedure, so changing it here affects all three
                ' reports.
                strQry = g_SP_PROC_OptionGreeks
                ' Starting as failed means every path that does not reach the row check with data
                ' hands back bStatus False without further work.
                stRetResponces.bStatus = False
                Dim DTData As DataTable
                ' Each call creates its own clsADO, so the command and parameters built below
                ' belong to this call only.
                Dim oADO As New ClassLibrary.clsADO
                oADO.BuildNewSQLCommand(strQry)
                ' Only LoginID and SymbolSeries are trimmed; if either is Nothing, Trim raises an
                ' exception that the Catch turns into the failure response instead of running the
                ' query.
                oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stSendReq.LoginID.Trim, ParameterDirection.Input)
                oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@SymbolSeries", stSendReq.SymbolSeries.Trim, ParameterDirection.Input)
                oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stSendReq.ClientCode, ParameterDirection.Input)
                ' @Group is filled from FilterOption, @UserName from FilterOption1 and @ShowAll
                ' from FilterType1 as an Int, so callers must load those generic request fields
                ' with these meanings.
                oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Group", stSendReq.FilterOption, ParameterDirection.Input)
                oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@UserName", stSendReq.FilterOption1, ParameterDirection.Input)
                oADO.AddParameterToSQLCommand(SqlDbType.Int, "@ShowAll", stSendReq.FilterType1, ParameterDirection.Input)
                DTData = oADO.GetDataTableFromSP(Me.ConnectionString)
                ' Three outcomes: Nothing gives the Unable message, and zero rows gives the No
                ' Data message. One or more rows sets bStatus True, clears Msg and places the
                ' table itself in oRetObject.
                If Not IsNothing(DTData) Then
                    If Not DTData.Rows.Count < 1 Then
                        stRetResponces.bStatus = True
                        stRetResponces.Msg = ""
                        stRetResponces.oRetObject = DTData
                    Else
                        'No Data
                        stRetResponces.Msg = "No Data For Option Greek Report"
                    End If
                Else
                    'Not Pocessed
                    stRetResponces.Msg = "Unable to Get Option Greek Data"
                End If
                Return stRetResponces
            End With
        Catch ex As Exception
            ' The partly built response is dropped; the caller gets a new one with bStatus False
            ' and a fixed message, and the exception detail goes only to ErrorLog.
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process For Option Greek Report"}
        End Try
    End Function
#End Region

#Region "Public Functions(Risk Manager)"
    ''' <summary>
    ''' returns the Option Greek data
    ''' </summary>
    Public Function GetRiskManagerData(stSendReq As xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest) As ClassLibrary.mdlStructure.FuncResponse
        Dim sFunName As String = ""
        Try
            With Me
                Dim stRetResponces As New ClassLibrary.mdlStructure.FuncResponse
                Dim strQry As String = ""

                strQry = g_SP_PROC_OptionGreeks
                stRetResponces.bStatus = False
                Dim DTData As DataTable
                Dim oADO As New ClassLibrary.clsADO
                oADO.BuildNewSQLCommand(strQry)
                DTData = oADO.GetDataTableFromSP(Me.ConnectionString)
                ' Result checking and every message match GetOptionGreekData word for word, so a
                ' caller cannot tell the two reports apart by Msg.
                If Not IsNothing(DTData) Then
                    If Not DTData.Rows.Count < 1 Then
                        stRetResponces.bStatus = True
                        stRetResponces.Msg = ""
                        stRetResponces.oRetObject = DTData
                    Else
                        'No Data
                        stRetResponces.Msg = "No Data For Option Greek Report"
                    End If
                Else
                    'Not Pocessed
                    stRetResponces.Msg = "Unable to Get Option Greek Data"
                End If
                Return stRetResponces
            End With
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process For Option Greek Report"}
        End Try
    End Function
#End Region

#Region "Public Functions(Risk Viewer)"
    ''' <summary>
    ''' returns the Option Greek data
    ''' </summary>
    Public Function GetRiskViewerData(stSendReq As xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest) As ClassLibrary.mdlStructure.FuncResponse
        Dim sFunName As String = ""
        Try
            With Me
                Dim stRetResponces As New ClassLibrary.mdlStructure.FuncResponse
                Dim strQry As String = ""

                strQry = g_SP_PROC_OptionGreeks
                stRetResponces.bStatus = False
                Dim DTData As DataTable
                Dim oADO As New ClassLibrary.clsADO
                oADO.BuildNewSQLCommand(strQry)
                ' Runs the same Option Greek procedure as GetOptionGreekData and sends the same
                ' first five inputs, trimmed the same way.
                oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stSendReq.LoginID.Trim, ParameterDirection.Input)
                oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@SymbolSeries", stSendReq.SymbolSeries.Trim, ParameterDirection.Input)
                oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stSendReq.ClientCode, ParameterDirection.Input)
                oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Group", stSendReq.FilterOption, ParameterDirection.Input)
                oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@UserName", stSendReq.FilterOption1, ParameterDirection.Input)
                ' Four extra inputs follow. @Maturity comes from FilterType, @Volatity from
                ' TradedToday and @Return from Mode, all as Int, and @SpotPrice comes from Amt as
                ' Float; @ShowAll is still FilterType1.
                oADO.AddParameterToSQLCommand(SqlDbType.Int, "@Maturity", stSendReq.FilterType, ParameterDirection.Input)
                oADO.AddParameterToSQLCommand(SqlDbType.Int, "@Volatity", stSendReq.TradedToday, ParameterDirection.Input)
                oADO.AddParameterToSQLCommand(SqlDbType.Int, "@Return", stSendReq.Mode, ParameterDirection.Input)
                oADO.AddParameterToSQLCommand(SqlDbType.Int, "@ShowAll", stSendReq.FilterType1, ParameterDirection.Input)
                oADO.AddParameterToSQLCommand(SqlDbType.Float, "@SpotPrice", stSendReq.Amt, ParameterDirection.Input)
                DTData = oADO.GetDataTableFromSP(Me.ConnectionString)
                ' Same three-way check and Option Greek messages as the two functions above; an
                ' exception yields the same failure text too.
                If Not IsNothing(DTData) Then
                    If Not DTData.Rows.Count < 1 Then
                        stRetResponces.bStatus = True
                        stRetResponces.Msg = ""
                        stRetResponces.oRetObject = DTData
                    Else
                        'No Data
                        stRetResponces.Msg = "No Data For Option Greek Report"
                    End If
                Else
                    'Not Pocessed
                    stRetResponces.Msg = "Unable to Get Option Greek Data"
                End If
                Return stRetResponces
            End With
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process For Option Greek Report"}
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Runs g_SP_PROC_AddGreekPosn and returns the table it produces; success means at least one
    ''' row came back, not merely that the procedure completed.
    ''' </summary>
    Public Function AddposnData(stSendReq As xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest) As ClassLibrary.mdlStructure.FuncResponse
        Dim sFunName As String = ""
        Try
            With Me
                Dim stRetResponces As New ClassLibrary.mdlStructure.FuncResponse
                Dim strQry As String = ""

                strQry = g_SP_PROC_AddGreekPosn
                stRetResponces.bStatus = False
                Dim DTData As DataTable
                Dim oADO As New ClassLibrary.clsADO
                oADO.BuildNewSQLCommand(strQry)
                oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stSendReq.LoginID.Trim, ParameterDirection.Input)
                oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@SymbolSeries", stSendReq.SymbolSeries.Trim, ParameterDirection.Input)
                ' The request's filter fields carry the option details here: FilterType goes out
                ' as the Int @Strikerate and FilterOption1 as @Cptype.
                oADO.AddParameterToSQLCommand(SqlDbType.Int, "@Strikerate", stSendReq.FilterType, ParameterDirection.Input)
                oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Cptype", stSendReq.FilterOption1, ParameterDirection.Input)
                DTData = oADO.GetDataTableFromSP(Me.ConnectionString)
                ' Empty and Nothing results produce generic messages rather than report-specific
                ' ones, so the caller has to know which call it made.
                If Not IsNothing(DTData) Then
                    If Not DTData.Rows.Count < 1 Then
                        stRetResponces.bStatus = True
                        stRetResponces.Msg = ""
                        stRetResponces.oRetObject = DTData
                    Else
                        'No Data
                        stRetResponces.Msg = "No Data "
                    End If
                Else
                    'Not Pocessed
                    stRetResponces.Msg = "Unable to Get Data"
                End If
                Return stRetResponces
            End With
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Dat"}
        End Try
    End Function

    ''' <summary>
    ''' Returns the table from g_SP_PROC_StockFutureData through the shared three-way check; its
    ''' Stock Future messages are reused verbatim by GetGreekStockFutureData and GetGreekUserData.
    ''' </summary>
    Public Function GetStockFutureData(stSendReq As xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest) As ClassLibrary.mdlStructure.FuncResponse
        Dim sFunName As String = ""
        Try
            With Me
                Dim stRetResponces As New ClassLibrary.mdlStructure.FuncResponse
                Dim strQry As String = ""

                strQry = g_SP_PROC_StockFutureData
                stRetResponces.bStatus = False
                Dim DTData As DataTable
                Dim oADO As New ClassLibrary.clsADO
                ' No parameters are added before execution, so the procedure's result does not
                ' depend on stSendReq.
                oADO.BuildNewSQLCommand(strQry)
                DTData = oADO.GetDataTableFromSP(Me.ConnectionString)
                If Not IsNothing(DTData) Then
                    If Not DTData.Rows.Count < 1 Then
                        stRetResponces.bStatus = True
                        stRetResponces.Msg = ""
                        stRetResponces.oRetObject = DTData
                    Else
                        'No Data
                        stRetResponces.Msg = "No Data For Stock Future "
                    End If
                Else
                    'Not Pocessed
                    stRetResponces.Msg = "Unable to Get Stock Future "
                End If
                Return stRetResponces
            End With
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process For Stock Future "}
        End Try
    End Function

    ''' <summary>
    ''' Takes the separate stGreekRequest structure rather than stEVNOBEXDataRequest.
    ''' </summary>
    Public Function GetGreekStockFutureData(stSendReq As xHawkEyeStructures.mdlStructures.stGreekRequest) As ClassLibrary.mdlStructure.FuncResponse
        Dim sFunName As String = ""
        Try
            With Me
                Dim stRetResponces As New ClassLibrary.mdlStructure.FuncResponse
                Dim strQry As String = ""

                strQry = g_SP_PROC_GreekStockFutureData
                stRetResponces.bStatus = False
                Dim DTData As DataTable
                Dim oADO As New ClassLibrary.clsADO
                oADO.BuildNewSQLCommand(strQry)
                ' NSESymbol and SymbolSeries are both trimmed before becoming @NSESymbol and
                ' @SymbolSeries, so a Nothing in either goes to the Catch rather than to the
                ' database.
                oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@NSESymbol", stSendReq.NSESymbol.Trim, ParameterDirection.Input)
                oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@SymbolSeries", stSendReq.SymbolSeries.Trim, ParameterDirection.Input)
                DTData = oADO.GetDataTableFromSP(Me.ConnectionString)
                If Not IsNothing(DTData) Then
                    If Not DTData.Rows.Count < 1 Then
                        stRetResponces.bStatus = True
                        stRetResponces.Msg = ""
                        stRetResponces.oRetObject = DTData
                    Else
                        'No Data
                        stRetResponces.Msg = "No Data For Stock Future "
                    End If
                Else
                    'Not Pocessed
                    stRetResponces.Msg = "Unable to Get Stock Future "
                End If
                Return stRetResponces
            End With
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process For Stock Future "}
        End Try
    End Function

    Public Function GetGreekUserData(stSendReq As xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest) As ClassLibrary.mdlStructure.FuncResponse
        Dim sFunName As String = ""
        Try
            With Me
                Dim stRetResponces As New ClassLibrary.mdlStructure.FuncResponse
                Dim strQry As String = ""

                ' Calls g_SP_PROC_OptionGreeksUser without parameters; its empty and failure
                ' messages speak of Stock Future, so Msg alone does not show which function
                ' produced it.
                strQry = g_SP_PROC_OptionGreeksUser
                stRetResponces.bStatus = False
                Dim DTData As DataTable
                Dim oADO As New ClassLibrary.clsADO
                oADO.BuildNewSQLCommand(strQry)
                DTData = oADO.GetDataTableFromSP(Me.ConnectionString)
                If Not IsNothing(DTData) Then
                    If Not DTData.Rows.Count < 1 Then
                        stRetResponces.bStatus = True
                        stRetResponces.Msg = ""
                        stRetResponces.oRetObject = DTData
                    Else
                        'No Data
                        stRetResponces.Msg = "No Data For Stock Future "
                    End If
                Else
                    'Not Pocessed
                    stRetResponces.Msg = "Unable to Get Stock Future "
                End If
                Return stRetResponces
            End With
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process For Stock Future "}
        End Try
    End Function

    Public Function GetDisplayData(stSendReq As xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest) As ClassLibrary.mdlStructure.FuncResponse
        Dim sFunName As String = ""
        Try
            With Me
                Dim stRetResponces As New ClassLibrary.mdlStructure.FuncResponse
                Dim strQry As String = ""

                ' Inline SELECT limited to rows with isActive=1. WITH (NOLOCK) reads without
                ' taking shared locks, so rows from uncommitted transactions can appear in the
                ' result.
                strQry = "SELECT * FROM DisplayDataSMS WITH (NOLOCK) WHERE isActive=1"
                stRetResponces.bStatus = False
                Dim DTData As DataTable
                Dim oADO As New ClassLibrary.clsADO
                oADO.BuildNewSQLCommand(strQry)
                ' The table comes from GetDataTable with the query text and connection string,
                ' unlike the stored-procedure path the functions above use.
                DTData = oADO.GetDataTable(strQry, Me.ConnectionString)
                If Not IsNothing(DTData) Then
                    If Not DTData.Rows.Count < 1 Then
                        stRetResponces.bStatus = True
                        stRetResponces.Msg = ""
                        stRetResponces.oRetObject = DTData
                    Else
                        'No Data
                        stRetResponces.Msg = "No Data "
                    End If
                Else
                    'Not Pocessed
                    stRetResponces.Msg = "Unable to Get Data"
                End If
                Return stRetResponces
            End With
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Data"}
        End Try
    End Function

    ''' <summary>
    ''' Returns one row per client and DataDt with SPANHigh and ExposureHigh summed, newest date
    ''' first, for a single client code.
    ''' </summary>
    Public Function GetClMgnHistoryDetails(ByVal sClientCode As String) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stRetResponces As New ClassLibrary.mdlStructure.FuncResponse
            stRetResponces.bStatus = False
            Dim DTData As DataTable
            Dim oADO As New clsADO
            ' Doubling each single quote keeps the value inside the SQL literal, so AB'1 is sent
            ' as AB''1. HAVING drops any date where either sum is zero: sums of 500 and 0 are left
            ' out, while 500 and 20 are kept.
            Dim sQry As String = "SELECT ClientCode,SUM(SPANHigh) SPANMgn, SUM(ExposureHigh) ExposureMgn , dbo.dton(DataDt) DataDt FROM SpanExposureMgnHistory WITH(NOLOCK) Where ClientCode= '" & sClientCode.Trim.Replace("'", "''") & "' GROUP BY ClientCode,DataDt HAVING SUM(SpanHigh) <> 0 AND SUM(ExposureHigh) <> 0 ORDER BY DataDt DESC"
            DTData = oADO.GetDataTable(sQry, ConnectionString)
            ' An empty result, meaning no dates with both sums non-zero, is reported as failure
            ' with the not found message, distinct from a Nothing table.
            If Not IsNothing(DTData) Then
                If Not DTData.Rows.Count < 1 Then
                    stRetResponces.Msg = ""
                    stRetResponces.oRetObject = DTData
                    stRetResponces.bStatus = True
                Else
                    stRetResponces.Msg = "Client Margin History Data not found"
                End If
            Else
                stRetResponces.Msg = "Unable to get Client Margin History Data"
            End If
            Return stRetResponces
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Client Margin History Data"}
        End Try
    End Function
    Public Function GetLatestSPAN(ByVal stSpanExpiry As stExpData) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stRetResponces As New ClassLibrary.mdlStructure.FuncResponse
            stRetResponces.bStatus = False
            Dim DTData As DataTable
            Dim oADO As New clsADO
            oADO.BuildNewSQLCommand(g_SP_PROC_LatestSPAN)
            oADO.AddParameterToSQLCommand(SqlDbType.Int, "@Expirydt", stSpanExpiry.ExpiryDt, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.Int, "@Option", stSpanExpiry.Filter, ParameterDirection.Input)
            DTData = oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(DTData) Then
                If Not DTData.Rows.Count < 1 Then
                    stRetResponces.Msg = ""
                    stRetResponces.oRetObject = DTData
                    stRetResponces.bStatus = True
                Else
                    stRetResponces.Msg = "Latest SPAN not found"
                End If
            Else
                stRetResponces.Msg = "Unable to get Latest SPAN Details"
            End If
            Return stRetResponces
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Latest SPAN Request"}
        End Try
    End Function
    ''' <summary>
    ''' Same inputs and checks as GetLatestSPAN but runs g_SP_PROC_BSEFNOLatestSPAN. Its empty and
    ''' Nothing messages name BSE FNO, while its exception message is shared with the other SPAN
    ''' functions.
    ''' </summary>
    Public Function GetBSEFNOLatestSPAN(ByVal stSpanExpiry As stExpData) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stRetResponces As New ClassLibrary.mdlStructure.FuncResponse
            stRetResponces.bStatus = False
            Dim DTData As DataTable
            Dim oADO As New clsADO
            oADO.BuildNewSQLCommand(g_SP_PROC_BSEFNOLatestSPAN)
            oADO.AddParameterToSQLCommand(SqlDbType.Int, "@Expirydt", stSpanExpiry.ExpiryDt, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.Int, "@Option", stSpanExpiry.Filter, ParameterDirection.Input)
            DTData = oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(DTData) Then
                If Not DTData.Rows.Count < 1 Then
                    stRetResponces.Msg = ""
                    stRetResponces.oRetObject = DTData
                    stRetResponces.bStatus = True
                Else
                    stRetResponces.Msg = "BSE FNO Latest SPAN not found"
                End If
            Else
                stRetResponces.Msg = "Unable to get BSE FNO Latest SPAN Details"
            End If
            Return stRetResponces
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Latest SPAN Request"}
        End Try
    End Function
    ''' <summary>
    ''' Identical to GetLatestSPAN except that it runs g_SP_PROC_LatestSPANMCXSX. Every message
    ''' matches GetLatestSPAN word for word, so only the calling code knows which source answered.
    ''' </summary>
    Public Function GetMCXSXLatestSPAN(ByVal stSpanExpiry As stExpData) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stRetResponces As New ClassLibrary.mdlStructure.FuncResponse
            stRetResponces.bStatus = False
            Dim DTData As DataTable
            Dim oADO As New clsADO
            oADO.BuildNewSQLCommand(g_SP_PROC_LatestSPANMCXSX)
            oADO.AddParameterToSQLCommand(SqlDbType.Int, "@Expirydt", stSpanExpiry.ExpiryDt, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.Int, "@Option", stSpanExpiry.Filter, ParameterDirection.Input)
            DTData = oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(DTData) Then
                If Not DTData.Rows.Count < 1 Then
                    stRetResponces.Msg = ""
                    stRetResponces.oRetObject = DTData
                    stRetResponces.bStatus = True
                Else
                    stRetResponces.Msg = "Latest SPAN not found"
                End If
            Else
                stRetResponces.Msg = "Unable to get Latest SPAN Details"
            End If
            Return stRetResponces
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Latest SPAN Request"}
        End Try
    End Function

    ''' <summary>
    ''' Parameterless lookup through g_SP_PROC_MarginCalculatorScrip; an empty list counts as
    ''' failure with Scrip Margin not found rather than as an empty success.
    ''' </summary>
    Public Function GetMarginScrip() As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stRetResponces As New ClassLibrary.mdlStructure.FuncResponse
            stRetResponces.bStatus = False
            Dim DTData As DataTable
            Dim oADO As New clsADO
            oADO.BuildNewSQLCommand(g_SP_PROC_MarginCalculatorScrip)
            DTData = oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(DTData) Then
                If Not DTData.Rows.Count < 1 Then
                    stRetResponces.Msg = ""
                    stRetResponces.oRetObject = DTData
                    stRetResponces.bStatus = True
                Else
                    stRetResponces.Msg = "Scrip Margin not found"
                End If
            Else
                stRetResponces.Msg = "Unable to get Scrip Margin Details"
            End If
            Return stRetResponces
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Scrip Margin Request"}
        End Try
    End Function

    ''' <summary>
    ''' Same shape as GetMarginScrip but runs g_SP_PROC_MarginCalculatorExpiry, with Scrip Expiry
    ''' messages.
    ''' </summary>
    Public Function GetMarginExpiry() As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stRetResponces As New ClassLibrary.mdlStructure.FuncResponse
            stRetResponces.bStatus = False
            Dim DTData As DataTable
            Dim oADO As New clsADO
            oADO.BuildNewSQLCommand(g_SP_PROC_MarginCalculatorExpiry)
            DTData = oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(DTData) Then
                If Not DTData.Rows.Count < 1 Then
                    stRetResponces.Msg = ""
                    stRetResponces.oRetObject = DTData
                    stRetResponces.bStatus = True
                Else
                    stRetResponces.Msg = "Scrip Expiry not found"
                End If
            Else
                stRetResponces.Msg = "Unable to get Scrip Expiry Details"
            End If
            Return stRetResponces
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Scrip Expiry Request"}
        End Try
    End Function

    ''' <summary>
    ''' Returns the distinct strike rates listed in ScripMaster for one scrip name, for use
    ''' alongside the margin scrip and expiry lookups.
    ''' </summary>
    Public Function GetScripStrikePrice(ByVal sScripName As String) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stRetResponces As New ClassLibrary.mdlStructure.FuncResponse
            stRetResponces.bStatus = False
            Dim DTData As DataTable
            Dim oADO As New clsADO
            ' The name is trimmed and its quotes doubled before concatenation, as in
            ' GetClMgnHistoryDetails. Rows are filtered by ExchType and Cptype, and ORDER BY 1
            ' sorts ascending on the only selected column.
            Dim sQry As String = "SELECT distinct StrikeRate FROM ScripMaster WITH(NOLOCK) WHERE Name='" & sScripName.Trim.Replace("'", "''") & "' AND ExchType='D' AND Cptype<>'' ORDER BY 1"
            DTData = oADO.GetDataTable(sQry, ConnectionString)
            If Not IsNothing(DTData) Then
                If Not DTData.Rows.Count < 1 Then
                    stRetResponces.Msg = ""
                    stRetResponces.oRetObject = DTData
                    stRetResponces.bStatus = True
                Else
                    stRetResponces.Msg = "Scrip Strike Price not found"
                End If
            Else
                stRetResponces.Msg = "Unable to get Scrip Strike Price Details"
            End If
            Return stRetResponces
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Scrip Strike Price Request "}
        End Try
    End Function

    Public Function GetActualMarginCalc(ByVal sClientCode As String) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stRetResponces As New ClassLibrary.mdlStructure.FuncResponse
            stRetResponces.bStatus = False
            Dim DTData As DataTable
            Dim oADO As New clsADO
            oADO.BuildNewSQLCommand(g_SP_PROC_GetActualMarginCalc)
            ' ClientCode is trimmed here, so a Nothing code ends in the Catch; GetOptionGreekData
            ' passes its ClientCode untrimmed.
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", sClientCode.Trim, ParameterDirection.Input)
            DTData = oADO.GetDataTableFromSP(ConnectionString)
            ' No Nothing or row-count check runs here: bStatus is True and Msg empty whenever the
            ' procedure call returns, so oRetObject may hold Nothing or an empty table and callers
            ' must test it themselves.
            stRetResponces.Msg = ""
            stRetResponces.oRetObject = DTData
            stRetResponces.bStatus = True
            Return stRetResponces
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Margin Calc New Request "}
        End Try
    End Function

    Public Function GetLastRateCalc(ByVal sExpiry As Long, ByVal sInstrument As String, ByVal sScripName As String) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stRetResponces As New ClassLibrary.mdlStructure.FuncResponse
            stRetResponces.bStatus = False
            Dim DTData As DataTable
            Dim oADO As New clsADO
            oADO.BuildNewSQLCommand(g_SP_PROC_GetLastRate)
            oADO.AddParameterToSQLCommand(SqlDbType.Int, "@Expiry", sExpiry, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Instrument", sInstrument.Trim, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripName", sScripName.Trim, ParameterDirection.Input)
            DTData = oADO.GetDataTableFromSP(ConnectionString)
            ' Success follows the GetActualMarginCalc rule: any completed call is reported as
            ' success whatever the table holds. The Catch reuses that function's Margin Calc
            ' failure text, so the two failures cannot be told apart by Msg.
            stRetResponces.Msg = ""
            stRetResponces.oRetObject = DTData
            stRetResponces.bStatus = True
            Return stRetResponces
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Margin Calc New Request "}
        End Try
    End Function

End Class
