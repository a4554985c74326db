' Fetches risk and position-limit data by running stored procedures through clsADO and wrapping
' each result in a FuncResponse. Most public methods share one shape. They build a command, add
' trimmed parameters and read one DataTable, and set bStatus True only when at least one row came
' back, with Msg telling an empty table apart from a missing one. GetRiskyClients and
' GetClientReports go further: they copy rows into RiskyClientRes or ClientReportRes arrays
' through the private helpers, and hand back a one-slot placeholder when there are no rows. Public
' methods log exceptions with ErrorLog and return a failed response instead of throwing.
Imports ClassLibrary
Imports ClassLibrary.clsDateTime
Imports ClassLibrary.clsException

Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports xHawkEyeStructures.mdlStructures

Partial Public Class clsBusLogic : Inherits clsLimit

#Region "Summary"

    ''' <summary>
    ''' bStatus is True only when the procedure returns at least one row. An empty table and a
    ''' Nothing table give different messages, but both leave oRetObject unset.
    ''' </summary>
    Public Function GetSummaryReport(ByVal RiskPer As Long) As FuncResponse
        Try
            Dim objRet As New FuncResponse, dt As DataTable
            objRet.bStatus = False
            Dim m_oADO As New ClassLibrary.clsADO
            m_oADO.BuildNewSQLCommand(g_SP_Name_Proc_GetSummaryReportNew)
            ' The / operator yields a Double in VB, so the whole percentage reaches the procedure
            ' as a fraction: RiskPer 75 becomes 0.75, and 5 becomes 0.05 rather than the 0 that
            ' integer division would give.
            m_oADO.AddParameterToSQLCommand(SqlDbType.Float, "@RiskPer", RiskPer / 100, ParameterDirection.Input)
            dt = m_oADO.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    objRet.bStatus = True
                    objRet.Msg = ""
                    objRet.oRetObject = dt
                Else
                    objRet.Msg = "No Summary Details found"
                End If
            Else
                objRet.Msg = "Unable to get Summary Details"
            End If
            m_oADO = Nothing
            Return objRet
        Catch ex As Exception
            ' Any exception, including one raised inside clsADO, is logged and replaced by a fresh
            ' failed response, so the caller never receives the exception itself.
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Summary Request"}
        End Try
    End Function

    Public Function GetSummaryReport(ByVal RiskPer As Long, ByVal pBranchCode As String) As FuncResponse
        Try
            Dim objRet As New FuncResponse, dt As DataTable
            objRet.bStatus = False
            Dim m_oADO As New ClassLibrary.clsADO
            If pBranchCode.Trim <> "" Then
                m_oADO.BuildNewSQLCommand(g_SP_Name_Proc_GetSummaryReportRM)
                m_oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@RMCode", pBranchCode.Trim, ParameterDirection.Input)
                ' The RiskPer scaling matches the other branch, so 75 still arrives as 0.75.
                m_oADO.AddParameterToSQLCommand(SqlDbType.Float, "@RiskPer", RiskPer / 100, ParameterDirection.Input)
            Else
                m_oADO.BuildNewSQLCommand(g_SP_Name_Proc_GetSummaryReportNew)
                m_oADO.AddParameterToSQLCommand(SqlDbType.Float, "@RiskPer", RiskPer / 100, ParameterDirection.Input)
            End If
            dt = m_oADO.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    objRet.bStatus = True
                    objRet.Msg = ""
                    objRet.oRetObject = dt
                Else
                    objRet.Msg = "No Summary Details found"
                End If
            Else
                objRet.Msg = "Unable to get Summary Details"
            End If
            m_oADO = Nothing
            Return objRet
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Unable to process Summary Request"}
        End Try
    End Function

#End Region
#Region "Risky Clients RT"

    ''' <summary>
    ''' This version uses the default Equity segment for both the fetch and the row copy. It sets no
    ''' oRetObject when the table is empty or missing, so callers must check bStatus before reading
    ''' it.
    ''' </summary>
    Public Function GetRiskyClientsOld(ByVal sRiskType As String) As FuncResponse
        Dim objRet As New FuncResponse
        objRet.bStatus = False
        Try
            Dim dtClntRTRisk As DataTable = Me.GetRiskyClientsDt(sRiskType)
            If Not IsNothing(dtClntRTRisk) Then
                If dtClntRTRisk.Rows.Count >= 1 Then
                    ' A Nothing result here means the sizing or a row failed, since
                    ' GetRiskyClientDetails returns Nothing only from its catch.
                    Dim oRiskyClntRes As RiskyClientRes = Me.GetRiskyClientDetails(dtClntRTRisk)
                    If Not IsNothing(oRiskyClntRes) Then
                        objRet.bStatus = True
                        objRet.oRetObject = oRiskyClntRes
                    Else
                        objRet.Msg = " Unable to get Risky Clients "
                    End If
                Else
                    objRet.Msg = " No Risky Clients Found"
                End If
            Else
                objRet.Msg = " Unable to get Risky Clients "
            End If
        Catch ex As Exception
            ErrorLog(ex)
            objRet.Msg = " Error to get Risky Clients "
        End Try
        Return objRet
    End Function

    ''' <summary>
    ''' SegType picks the procedure in GetRiskyClientsDt. On a Nothing or empty table, oRetObject
    ''' still carries a placeholder from the parameterless GetRiskyClientDetails, so the caller gets
    ''' an object even when bStatus is False. Only the catch path leaves it unset.
    ''' </summary>
    Public Function GetRiskyClients(ByVal sRiskType As String, Optional ByVal SegType As String = "Equity") As FuncResponse
        Dim objRet As New FuncResponse
        objRet.bStatus = False
        Try
            Dim dtClntRTRisk As DataTable = Me.GetRiskyClientsDt(sRiskType, SegType)
            If Not IsNothing(dtClntRTRisk) Then
                If dtClntRTRisk.Rows.Count >= 1 Then
                    Dim oRiskyClntRes As RiskyClientRes = Me.GetRiskyClientDetails(dtClntRTRisk, SegType)
                    If Not IsNothing(oRiskyClntRes) Then
                        objRet.bStatus = True
                        objRet.oRetObject = oRiskyClntRes
                    Else
                        objRet.Msg = " Unable to get Risky Clients "
                    End If
                Else
                    objRet.Msg = " No Risky Clients Found"
                    ' The placeholder keeps the reply the same shape as a successful one, while
                    ' bStatus stays False so the caller can still tell that no rows came back.
                    Dim oRiskyClntRes As RiskyClientRes = Me.GetRiskyClientDetails()
                    objRet.oRetObject = oRiskyClntRes
                End If
            Else
                objRet.Msg = " Unable to get Risky Clients "
                Dim oRiskyClntRes As RiskyClientRes = Me.GetRiskyClientDetails()
                objRet.oRetObject = oRiskyClntRes
            End If
        Catch ex As Exception
            ErrorLog(ex)
            objRet.Msg = " Error to get Risky Clients "
        End Try
        Return objRet
    End Function

#End Region

#Region "Client Reports"

    ''' <summary>
    ''' Follows the same flow as GetRiskyClients but takes no parameters. It runs one procedure,
    ''' copies rows into ClientReportRes, and returns a one-slot placeholder when the table is empty
    ''' or Nothing.
    ''' </summary>
    Public Function GetClientReports() As FuncResponse
        Dim objRet As New FuncResponse
        objRet.bStatus = False
        Try

            Dim dtClientReports As DataTable = Me.GetClientReportsDt()

            If Not IsNothing(dtClientReports) Then
                If dtClientReports.Rows.Count >= 1 Then
                    ' A row that fails to convert does not make this Nothing, because
                    ' ConvertData2StructureClients logs and swallows its own errors. Only an
                    ' exception outside the per-row conversion yields Nothing here.
                    Dim oClientReportRes As ClientReportRes = Me.GetClientReportDetails(dtClientReports)

                    If Not IsNothing(oClientReportRes) Then
                        objRet.bStatus = True
                        objRet.oRetObject = oClientReportRes
                    Else
                        objRet.Msg = " Unable to get Client Reports"
                    End If
                Else
                    objRet.Msg = " No Client Reports Found"
                    Dim oClientReportRes As ClientReportRes = Me.GetClientReportDetails()
                    objRet.oRetObject = oClientReportRes
                End If
            Else
                objRet.Msg = " Unable to get Client Reports "
                Dim oClientReportRes As ClientReportRes = Me.GetClientReportDetails()
                objRet.oRetObject = oClientReportRes
            End If

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            objRet.Msg = " Error to get Client Reports "

        End Try
        Return objRet
    End Function

#End Region


#Region "Common private routines"

    ''' <summary>
    ''' Runs a risky-clients procedure and returns its table unchanged, or Nothing after logging if
    ''' any step throws. Because of the = comparison, SegType must equal "Equity" exactly to pick
    ''' the equity procedure; every other value goes to the Comm procedure.
    ''' </summary>
    Private Function GetRiskyClientsDt(ByVal sRiskType As String, Optional ByVal SegType As String = "Equity") As DataTable
        Try
            Dim m_oADO As New ClassLibrary.clsADO
            If SegType = "Equity" Then
                m_oADO.BuildNewSQLCommand(g_SP_Name_Proc_GetRiskyClientsNew)
            Else
                m_oADO.BuildNewSQLCommand(g_SP_Name_Proc_GetRiskyClientsNewComm)
            End If
            m_oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@RiskType", sRiskType, ParameterDirection.Input)
            Dim dt As New DataTable
            dt = m_oADO.GetDataTableFromSP(Me.ConnectionString)
            m_oADO = Nothing
            Return dt
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Runs the client-reports procedure with no parameters. If anything throws it logs and returns
    ''' Nothing, which GetClientReports reports as unable to get Client Reports.
    ''' </summary>
    Private Function GetClientReportsDt() As DataTable
        Try
            Dim m_oADO As New ClassLibrary.clsADO
            m_oADO.BuildNewSQLCommand(g_SP_Name_Proc_GetClientReportsNew)
            Dim dt As New DataTable
            dt = m_oADO.GetDataTableFromSP(Me.ConnectionString)
            m_oADO = Nothing
            Return dt
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds a RiskyClientRes with one array slot per row plus one, because ReDim takes an upper
    ''' bound: 3 rows give indices 0 to 3, and slot 3 keeps its default values. Rows are converted
    ''' in order, each into the slot with the same index.
    ''' </summary>
    Private Function GetRiskyClientDetails(ByVal dtClntRTRisk As DataTable, Optional ByVal SegType As String = "Equity") As RiskyClientRes
        Dim oRiskyClntRes As New RiskyClientRes
        oRiskyClntRes.isLastPacket = 0
        Dim bIsLastPacket As Boolean
        bIsLastPacket = False
        Try
            ReDim oRiskyClntRes.RiskyClientsData(dtClntRTRisk.Rows.Count)

            If dtClntRTRisk.Rows.Count > 0 Then
                ' iRowPos stays within 0 to Rows.Count - 1, so it always fits the array sized
                ' above. A failed row is logged inside ConvertData2Structure and rethrown, which
                ' stops the loop.
                For iRowPos As Integer = 0 To dtClntRTRisk.Rows.Count - 1
                    Me.ConvertData2Structure(oRiskyClntRes, dtClntRTRisk.Rows(iRowPos), iRowPos)
                Next
            End If

            Return oRiskyClntRes
        Catch ex As Exception
            ErrorLog(ex)
            ' Nothing is returned if an exception escapes the sizing step or a row. The caller then
            ' reports "Unable to get Risky Clients".
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Mirrors the risky-client builder for client reports, with the same Rows.Count + 1 sizing, so
    ''' 2 rows give slots 0 to 2. ConvertData2StructureClients does not rethrow, so a bad row keeps
    ''' whatever was set before the failure and the loop goes on to the next row.
    ''' </summary>
    Private Function GetClientReportDetails(ByVal dtClientReports As DataTable) As ClientReportRes
        Dim oClientReportRes As New ClientReportRes
        oClientReportRes.isLastPacket = 0
        Dim bIsLastPacket As Boolean
        bIsLastPacket = False
        Try
            ReDim oClientReportRes.ClientReportsData(dtClientReports.Rows.Count)

            If dtClientReports.Rows.Count > 0 Then
                For iRowPos As Integer = 0 To dtClientReports.Rows.Count - 1
                    Me.ConvertData2StructureClients(oClientReportRes, dtClientReports.Rows(iRowPos), iRowPos)
                Next
            End If

            Return oClientReportRes
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Placeholder for the no-data case. ReDim with upper bound 0 makes a one-element array, so
    ''' RiskyClientsData is not Nothing in the reply.
    ''' </summary>
    Private Function GetRiskyClientDetails() As RiskyClientRes
        Dim oRiskyClntRes As New RiskyClientRes
        oRiskyClntRes.isLastPacket = 0
        Dim bIsLastPacket As Boolean
        bIsLastPacket = False
        Try
            ReDim oRiskyClntRes.RiskyClientsData(0)
            Return oRiskyClntRes
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Client-report placeholder: ClientReportsData gets one default element instead of staying
    ''' Nothing.
    ''' </summary>
    Private Function GetClientReportDetails() As ClientReportRes
        Dim oClientReportRes As New ClientReportRes
        oClientReportRes.isLastPacket = 0
        Dim bIsLastPacket As Boolean
        bIsLastPacket = False
        Try
            ReDim oClientReportRes.ClientReportsData(0)
            Return oClientReportRes
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Fills slot iRowPos of RiskyClientsData from one DataRow, so the slot must already exist;
    ''' GetRiskyClientDetails sizes the array before the loop. The result is passed ByRef, so writes
    ''' reach the caller's variable whether RiskyClientRes is a class or a structure. A missing
    ''' column name throws from the row indexer and reaches the same rethrow as a bad value.
    ''' </summary>
    Private Sub ConvertData2Structure(ByRef oRiskyClienttRes As RiskyClientRes, ByVal dtRow As DataRow, ByVal iRowPos As Integer)
        Try
            With oRiskyClienttRes.RiskyClientsData(iRowPos)
                ' Text columns use ToString, so a DBNull value does not throw here, unlike the
                ' CDbl reads below.
                .BranchID = dtRow("BranchCode").ToString
                .ClientName = dtRow("ClientName").ToString
                .ClientCode = dtRow("ClientCode").ToString
                .MACode = dtRow("MACode").ToString
                .MAName = dtRow("MAName").ToString
                ' Each amount is scaled by 100 before it is stored. Example: a LedgerBal of 12.34
                ' becomes 1234. CDbl throws on a DBNull column. The catch below logs the error and
                ' rethrows it, so the caller reports failure rather than a half-filled row.
                .LegderBal = CDbl(dtRow("LedgerBal")) * 100
                .FNOPosition = CDbl(dtRow("FNOPosition")) * 100
                .FNOMTM = CDbl(dtRow("FNOMTM")) * 100
                .ShortMTM = CDbl(dtRow("ShortMTM")) * 100
                .ShortSell = CDbl(dtRow("ShortSell")) * 100
                .GrossMargin = CDbl(dtRow("GrossMargin")) * 100
                .ACat = CDbl(dtRow("ACat")) * 100
                ' The source column is ACatAHC while the field is ACatAH, so renaming either side
                ' must keep this pairing.
                .ACatAH = CDbl(dtRow("ACatAHC")) * 100
                .NetMargin = CDbl(dtRow("NetMargin")) * 100
                .ZCat = CDbl(dtRow("ZCat")) * 100
                .VCat = CDbl(dtRow("VCat")) * 100
                .ChequesRecd = CDbl(dtRow("ChequesRecd")) * 100
                .Released = CDbl(dtRow("Released")) * 100
                .Amount = CDbl(dtRow("amount")) * 100
                ' PerC is scaled the same way as the amounts: 0.25 is stored as 25.
                .RiskPercent = CDbl(dtRow("PerC")) * 100
                .PLiqVal = CDbl(dtRow("PLiqValue")) * 100
                ' These two are read through getDecDataIFColExists rather than by indexing the row
                ' directly, then scaled by 100 like the rest.
                .CallerenA = getDecDataIFColExists(dtRow, "DPCallerenA") * 100
                .CallerenZ = getDecDataIFColExists(dtRow, "DPCallerenZ") * 100
            End With
        Catch ex As Exception
            ErrorLog(ex)
            ' Throw with no argument rethrows the same exception and keeps its stack trace, so
            ' GetRiskyClientDetails logs it a second time and returns Nothing.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Fills slot iRowPos of ClientReportsData from one row. Errors are logged and not rethrown, so
    ''' the calling loop carries on with the next row.
    ''' </summary>
    Private Sub ConvertData2StructureClients(ByRef oClientReportRes As ClientReportRes, ByVal dtRow As DataRow, ByVal iRowPos As Integer)
        Try
            With oClientReportRes.ClientReportsData(iRowPos)
                .Message = dtRow("Message").ToString
                .ClientCode = dtRow("ClientCode").ToString
                ' Percentage takes the column value as it is, with no explicit conversion or
                ' scaling, unlike the amounts in ConvertData2Structure.
                .Percentage = dtRow("Percentage")
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#End Region


#Region "Limit Based Data Fetches"

    ''' <summary>
    ''' Sends sLoginID trimmed and returns the raw table in oRetObject, with bStatus True only for
    ''' at least one row. A Nothing sLoginID throws on Trim and yields the failed response.
    ''' </summary>
    Public Function GetNewClient(ByVal sLoginID As String) As FuncResponse
        Try
            Dim objRet As New FuncResponse, dt As DataTable
            objRet.bStatus = False
            Dim strMsg As String = ""
            Dim m_oADO As New clsADO
            m_oADO.BuildNewSQLCommand(g_SP_PROC_NewClients)
            m_oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@sLoginID", sLoginID.Trim, ParameterDirection.Input)
            dt = m_oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    objRet.Msg = ""
                    objRet.bStatus = True
                    objRet.oRetObject = dt
                Else
                    objRet.Msg = "No Customer Data found "
                End If
            Else
                objRet.Msg = "Unable to process Customer Data"
            End If
            Return objRet
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process New Client Request"}
        End Try
    End Function

    ''' <summary>
    ''' Sends only the trimmed LoginID from the request and returns the procedure's table as it
    ''' comes.
    ''' </summary>
    Public Function GetMarketWidePosnLimitData(ByVal stReq As ClientPosnRequest) As FuncResponse
        Try
            Dim objRet As New FuncResponse, dt As DataTable
            objRet.bStatus = False
            Dim m_oADO As New clsADO
            m_oADO.BuildNewSQLCommand(g_SP_PROC_MarketWidePosition)
            m_oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)
            dt = m_oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    objRet.Msg = ""
                    objRet.bStatus = True
                    objRet.oRetObject = dt
                Else
                    objRet.Msg = "No Market Position Data Found "
                End If
            Else
                objRet.Msg = "Unable to process Market Position Data"
            End If
            Return objRet
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Market Position Data"}
        End Try
    End Function

    ''' <summary>
    ''' Same flow as GetMarketWidePosnLimitData; only the procedure and the messages differ.
    ''' </summary>
    Public Function GetTradingMemberLimitData(ByVal stReq As ClientPosnRequest) As FuncResponse
        Try
            Dim objRet As New FuncResponse, dt As DataTable
            objRet.bStatus = False
            Dim m_oADO As New clsADO
            m_oADO.BuildNewSQLCommand(g_SP_PROC_MWPosnTradingMemberLimit)
            m_oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)
            dt = m_oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    objRet.Msg = ""
                    objRet.bStatus = True
                    objRet.oRetObject = dt
                Else
                    objRet.Msg = "No Market Wide Trading Member Position Limit Data Found "
                End If
            Else
                objRet.Msg = "Unable to Process Market Wide Trading Member Position Limit Data"
            End If
            Return objRet
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Market Wide Trading Member Position  Limit Data"}
        End Try
    End Function

    ''' <summary>
    ''' Client-wise counterpart of the two fetches above, again keyed only by the trimmed LoginID.
    ''' </summary>
    Public Function GetClientWisePosnLimitData(ByVal stReq As ClientPosnRequest) As FuncResponse
        Try
            Dim objRet As New FuncResponse, dt As DataTable
            objRet.bStatus = False
            Dim m_oADO As New clsADO
            m_oADO.BuildNewSQLCommand(g_SP_PROC_MWPosnClientLimit)
            m_oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)
            dt = m_oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    objRet.Msg = ""
                    objRet.bStatus = True
                    objRet.oRetObject = dt
                Else
                    objRet.Msg = "No Client Wise Position Limit Data Found "
                End If
            Else
                objRet.Msg = "Unable to Process Client Wise Position Limit Data"
            End If
            Return objRet
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Client Wise Position  Limit Data"}
        End Try
    End Function

    ''' <summary>
    ''' sReportNo is compared with "I", "II" and "III", each of which selects its own procedure, and
    ''' no parameters are added to the command. The report number is also written into every
    ''' message, so the caller sees which report was asked for.
    ''' </summary>
    Public Function GetTradingMemberData(ByVal sReportNo As String) As FuncResponse
        Try
            Dim sProc As String = ""
            Dim objRet As New FuncResponse, dt As DataTable
            objRet.bStatus = False
            If sReportNo = "I" Then
                sProc = g_SP_PROC_TradingMemberI
            ElseIf sReportNo = "II" Then
                sProc = g_SP_PROC_TradingMemberII
            ElseIf sReportNo = "III" Then
                sProc = g_SP_PROC_TradingMemberIII
            End If
            Dim m_oADO As New clsADO
            m_oADO.BuildNewSQLCommand(sProc)
            dt = m_oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    objRet.Msg = ""
                    objRet.bStatus = True
                    objRet.oRetObject = dt
                Else
                    objRet.Msg = "No Trading Member Report " + sReportNo + " Data Found "
                End If
            Else
                objRet.Msg = "Unable to Process Trading Member Report " + sReportNo + " Data Found "
            End If

            Return objRet
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Trading Member Report " + sReportNo + " Data Found "}
        End Try
    End Function

    Public Function GetCustWiseTOver(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim objRet As New FuncResponse, dt As DataTable
            objRet.bStatus = False
            Dim m_oADO As New clsADO
            m_oADO.BuildNewSQLCommand(g_SP_Proc_CustTOver)
            m_oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, ParameterDirection.Input)
            m_oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", ReqStru.Segment.Trim, ParameterDirection.Input)
            m_oADO.AddParameterToSQLCommand(SqlDbType.SmallInt, "@StrikePriceOpt", ReqStru.DataWithZero, ParameterDirection.Input)
            m_oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", ReqStru.BranchCode.Trim, ParameterDirection.Input)
            dt = m_oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    objRet.bStatus = True
                    objRet.Msg = ""
                    objRet.oRetObject = dt
                Else
                    objRet.Msg = "No Customer Wise Turn Over found"
                End If
            Else
                objRet.Msg = "Unable to get Customer Wise Turn Over"
            End If
            Return objRet
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Customer Wise Turn Over"}
        End Try
    End Function

#End Region

End Class
