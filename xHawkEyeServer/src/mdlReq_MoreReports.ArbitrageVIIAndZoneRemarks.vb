' Server-side handlers that each decode one client request from a byte buffer, fetch rows through
' g_oBusLogic or a stored procedure, and answer the socket named by SocketID with SendData2Clients
' or SendErrorMsg. The list handlers copy DataTable rows into a fixed-size array inside a response
' structure and send it each time the array fills. They then re-create the array and send one more
' packet after the loop, with a packet count field the client can use to find the last packet.
' Most numeric amounts travel as doubles multiplied by 100. Every handler catches any exception,
' logs it with ErrorLog and replies with a fixed failure text under the request's message code.
Imports System.Data.SqlClient
Imports ClassLibrary
Imports ClientServer.mdlCommon
Imports xHawkEyeStructures.mdlStructures
Imports System.Net.Sockets
Imports xHawkEyeStructures
Imports xHawkEyeDataLayer
Imports System.Reflection
Imports C1.C1Zip

Public Module mdlReq_MoreReports
    ''' <summary>
    ''' Sends the report in packets of 150 rows under ARBITRAGE_REPORT_VII_RESPONSE, or the
    ''' business-layer message on failure.
    ''' </summary>
    Public Sub ProcessArbitrageReportVIIRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try

            ' The New instance exists only so GetType can tell Bytes2Struct which structure to
            ' build; it is then replaced by the decoded one.
            Dim stClientPosnRequest As New stClientPosnRequestNew
            stClientPosnRequest = Bytes2Struct(Bytes2Process, stClientPosnRequest.GetType)
            Dim retResp As FuncResponse = g_oBusLogic.ArbitrageReportVII(stClientPosnRequest)

            If retResp.bStatus Then
                Dim Dt As New DataTable
                Dt = retResp.oRetObject

                Dim ArbitrageReportVIIDetails As stEVNOBEXCombinedCommodityResponse
                Dim PktcountTotal As Integer
                ' Integer division is avoided by "/" producing a Double, so 320 rows give
                ' Ceiling(2.13) = 3 packets, and 0 rows give 0.
                PktcountTotal = Math.Ceiling(Dt.Rows.Count / 150)
                ' The array always has 150 slots; slots past the last copied row keep their
                ' default values.
                ReDim ArbitrageReportVIIDetails.stEVNOBEXCombinedCommodityData(149)
                For i As Integer = 0 To Dt.Rows.Count - 1
                    Dim index As Integer
                    ' Row i lands in slot i Mod 150, so rows 150 to 299 overwrite slots 0 to 149
                    ' of the refreshed array.
                    index = i Mod 150
                    With ArbitrageReportVIIDetails.stEVNOBEXCombinedCommodityData(index)
                        .ClientCode = Dt.Rows(i)("DealerCode").ToString.Trim
                        .ClientName = Dt.Rows(i)("DealerName").ToString.Trim

                        ' Field names do not match the columns stored in them: quantity columns go
                        ' in unscaled, while value, turnover and profit/loss columns are
                        ' multiplied by 100. A DBNull in any of these columns makes CDbl throw,
                        ' which ends in the catch block.
                        .McxPrevMgn = CDbl(Dt.Rows(i)("NetQty"))
                        .McxMgn = CDbl(Dt.Rows(i)("GrossQty"))
                        .NcdexPrevMgn = CDbl(Dt.Rows(i)("NetValue")) * 100
                        .NcdexMgn = CDbl(Dt.Rows(i)("TurnOver")) * 100
                        .TotalPrevMargn = CDbl(Dt.Rows(i)("ProfitLoss")) * 100
                        .TotalMgn = CDbl(Dt.Rows(i)("NetQtyAllowed"))
                        .TotalIncDecMgn = CDbl(Dt.Rows(i)("GrossQtyAllowed"))
                        .TotalBkd = CDbl(Dt.Rows(i)("NetValueAllowed")) * 100
                        .TotalM2M = CDbl(Dt.Rows(i)("TurnOverAllowed")) * 100
                        .TotalBkdM2M = CDbl(Dt.Rows(i)("ProfitLossAllowed")) * 100

                    End With
                    ' A full block is sent here only when more rows follow; if the last row fills
                    ' the block, that block is left for the send after the loop.
                    If (i + 1) Mod 150 = 0 Then
                        If i <> Dt.Rows.Count - 1 Then
                            ArbitrageReportVIIDetails.PktCount = PktcountTotal
                            Call SendData2Clients(ArbitrageReportVIIDetails, MessageCodes.ARBITRAGE_REPORT_VII_RESPONSE, SocketID)
                            ' Re-creating the array clears the previous block, so the final,
                            ' partly filled packet does not carry old rows in its unused slots.
                            ReDim ArbitrageReportVIIDetails.stEVNOBEXCombinedCommodityData(149)
                            PktcountTotal -= 1
                        End If
                    End If
                Next
                ' Traced for 320 rows, the packets carry PktCount 3, 2 and then 0; for 1 to 150
                ' rows the single packet carries 0, and for 0 rows one empty packet is sent with
                ' -1.
                PktcountTotal -= 1
                ArbitrageReportVIIDetails.PktCount = PktcountTotal
                Call SendData2Clients(ArbitrageReportVIIDetails, MessageCodes.ARBITRAGE_REPORT_VII_RESPONSE, SocketID)
            Else
                ' retResp.Msg is passed through as the client-facing error text.
                SendErrorMsg(SocketID, retResp.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Request for ArbitrageReport-VII ", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Same packet scheme as report VII, but with 200 rows per packet under
    ''' ARBITRAGE_REPORT_VIII_RESPONSE.
    ''' </summary>
    Public Sub ProcessArbitrageReportVIIIRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try

            Dim stClientPosnRequest As New stClientPosnRequestNew
            stClientPosnRequest = Bytes2Struct(Bytes2Process, stClientPosnRequest.GetType)
            Dim retResp As FuncResponse = g_oBusLogic.ArbitrageReportVIII(stClientPosnRequest)

            If retResp.bStatus Then
                Dim Dt As New DataTable
                Dt = retResp.oRetObject

                Dim ArbitrageReportVIIIDetails As stArbitrageReportVIIIResponse
                Dim PktcountTotal As Integer
                ' For example, 450 rows give Ceiling(2.25) = 3 packets.
                PktcountTotal = Math.Ceiling(Dt.Rows.Count / 200)
                ReDim ArbitrageReportVIIIDetails.stArbitrageReportVIIIData(199)
                For i As Integer = 0 To Dt.Rows.Count - 1
                    Dim index As Integer
                    index = i Mod 200
                    With ArbitrageReportVIIIDetails.stArbitrageReportVIIIData(index)
                        .Branch = Dt.Rows(i)("Branch").ToString.Trim
                        .Code = Dt.Rows(i)("Code").ToString.Trim
                        .Clientname = Dt.Rows(i)("ClientName").ToString.Trim
                        ' Numeric columns are copied as text via ToString with no scaling, so a
                        ' DBNull value becomes an empty string instead of raising an error.
                        .BuyQty = Dt.Rows(i)("BuyQty").ToString
                        .BuyValue = Dt.Rows(i)("BuyValue").ToString
                        .FinBalance = Dt.Rows(i)("FinancialBalance").ToString
                        .SellQty = Dt.Rows(i)("SellQty").ToString
                        .SellValue = Dt.Rows(i)("SellValue").ToString
                        .NetQty = Dt.Rows(i)("NetQty").ToString
                        .NetQtyAfterDelta = Dt.Rows(i)("NetQtyAfterDelta").ToString
                        .NetValue = Dt.Rows(i)("NetValue").ToString
                        .MTM = Dt.Rows(i)("MTM").ToString
                        .Expenses = Dt.Rows(i)("Expenses").ToString
                        .Gross = Dt.Rows(i)("Gross").ToString
                        .SpanMGN = Dt.Rows(i)("SpanMGN").ToString
                        .ExposureMGN = Dt.Rows(i)("ExposureMGN").ToString
                        .TotalMGN = Dt.Rows(i)("TotalMGN").ToString

                    End With
                    ' As in report VII, a block completed by the final row is sent only by the
                    ' send after the loop.
                    If (i + 1) Mod 200 = 0 Then
                        If i <> Dt.Rows.Count - 1 Then
                            ArbitrageReportVIIIDetails.PktCount = PktcountTotal
                            Call SendData2Clients(ArbitrageReportVIIIDetails, MessageCodes.ARBITRAGE_REPORT_VIII_RESPONSE, SocketID)
                            ReDim ArbitrageReportVIIIDetails.stArbitrageReportVIIIData(199)
                            PktcountTotal -= 1
                        End If
                    End If
                Next
                ' The final packet always goes out, so an empty result still produces one packet,
                ' with PktCount -1.
                PktcountTotal -= 1
                ArbitrageReportVIIIDetails.PktCount = PktcountTotal
                Call SendData2Clients(ArbitrageReportVIIIDetails, MessageCodes.ARBITRAGE_REPORT_VIII_RESPONSE, SocketID)
            Else
                SendErrorMsg(SocketID, retResp.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Request for ArbitrageReport-VIII ", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Saves one zone remark by passing the decoded fields to the stored procedure
    ''' Proc_ZoneRemarks, then confirms with a text message.
    ''' </summary>
    Public Sub ProcessZoneRemarks(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim ClassMain As New clsADO
            Dim stRcvdData As New stZonalRemarksData
            stRcvdData = Bytes2Struct(Bytes2Process, stRcvdData.GetType)
            ClassMain.BuildNewSQLCommand("Proc_ZoneRemarks")
            ClassMain.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stRcvdData.ClientCode, ParameterDirection.Input)
            ' The client sends the amount multiplied by 100; dividing here stores it in currency
            ' units, and ProcessGetZoneRemarksDetails multiplies by 100 again on the way out.
            ClassMain.AddParameterToSQLCommand(SqlDbType.Money, "@Amount", stRcvdData.Amount / 100, ParameterDirection.Input)
            ClassMain.AddParameterToSQLCommand(SqlDbType.VarChar, "@Remarks", stRcvdData.Remarks, ParameterDirection.Input)
            ClassMain.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stRcvdData.LoginID, ParameterDirection.Input)
            ClassMain.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchID", stRcvdData.BranchID, ParameterDirection.Input)
            Dim dt As DataTable = ClassMain.GetDataTableFromSP(g_sConnStr)
            ' The success text goes through SendErrorMsg with the request's message code, so
            ' success and failure reach the client the same way.
            SendErrorMsg(SocketID, "Zone Remarks Saved Successfully ", Msgcd)
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Failed to Save Zone Remarks Data", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the remarks for one client code in packets of 100 under
    ''' ZONAL_REMARKS_FETCH_RESPONSE.
    ''' </summary>
    Public Sub ProcessGetZoneRemarksDetails(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            ' The whole payload is treated as the client code string, not as a structure.
            Dim Clientcode As String = Byte2String(Bytes2Process)

            Dim retResp As FuncResponse = g_oBusLogic.ZoneRemarks(Clientcode)
            If retResp.bStatus Then
                Dim Dt As New DataTable
                Dt = retResp.oRetObject

                Dim Data As stZonalRemarksResp
                Dim PktcountTotal As Integer
                ' For example, 250 rows give 3 packets carrying PktCount 3, 2 and then 0.
                PktcountTotal = Math.Ceiling(Dt.Rows.Count / 100)
                ReDim Data.stData(99)
                For i As Integer = 0 To Dt.Rows.Count - 1
                    Dim index As Integer
                    index = i Mod 100
                    With Data.stData(index)
                        .ClientCode = Dt.Rows(i)("ClientCode").ToString.Trim
                        .Remarks = Dt.Rows(i)("Remarks").ToString.Trim
                        ' Amount is scaled by 100 to match the scaled form the save handler
                        ' receives.
                        .Amount = CDbl(Dt.Rows(i)("Amount")) * 100
                        .BranchID = Dt.Rows(i)("BranchID").ToString.Trim
                    End With
                    If (i + 1) Mod 100 = 0 Then
                        If i <> Dt.Rows.Count - 1 Then
                            Data.Pktcount = PktcountTotal
                            Call SendData2Clients(Data, MessageCodes.ZONAL_REMARKS_FETCH_RESPONSE, SocketID)
                            ' Clearing the array keeps stale remarks out of the unused slots of
                            ' the next packet.
                            ReDim Data.stData(99)
                            PktcountTotal -= 1
                        End If
                    End If
                Next
                ' With no rows the loop is skipped and one empty packet is still sent, with
                ' Pktcount -1.
                PktcountTotal -= 1
                Data.Pktcount = PktcountTotal
                Call SendData2Clients(Data, MessageCodes.ZONAL_REMARKS_FETCH_RESPONSE, SocketID)
            Else
                SendErrorMsg(SocketID, retResp.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Failed to Retrieve Data", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends one corpus summary structure built from the first row of CorpusData's result; this
    ''' handler does no packet splitting.
    ''' </summary>
    Public Sub SendCorpusDisplay(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim stClientPosnRequest As New ClientPosnRequest
            stClientPosnRequest = Bytes2Struct(Bytes2Process, stClientPosnRequest.GetType)
            Dim retresp As FuncResponse
            retresp = g_oBusLogic.CorpusData(stClientPosnRequest)
            If retresp.bStatus Then
                Dim dt As New DataTable
                dt = retresp.oRetObject
                Dim oStCorpusDt As New stCorpusDt
                ' Only row 0 is read; an empty table makes Rows(0) throw, so the client gets the
                ' catch block's failure text.
                oStCorpusDt.BPS = CDbl(dt.Rows(0).Item("BPS")) * 100
                oStCorpusDt.Corpus = CDbl(dt.Rows(0).Item("Corpus")) * 100
                oStCorpusDt.cummulativeamountdeployed = CDbl(dt.Rows(0).Item("CummuAmtDepld")) * 100
                oStCorpusDt.Dailyamountdeployed = CDbl(dt.Rows(0).Item("Dailyamtdepld")) * 100
                ' All four values are multiplied by 100 before sending, like the other amount
                ' fields in this module.
                SendData2Clients(oStCorpusDt, MessageCodes.CORPUSDISPLAY_RESPONSE, SocketID)
            Else
                SendErrorMsg(SocketID, retresp.Msg, Msgcd)
            End If
        Catch ex As Exception
            SendErrorMsg(SocketID, "Unable to Process Get Client Data", Msgcd)
            ClassLibrary.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends ledger balance history for the segment passed in, choosing one of five response codes
    ''' by the segment name, in packets of 200.
    ''' </summary>
    Public Sub ProcessClientledBalHistoryRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Segment As String, ByVal Msgcd As MessageCodes)
        Try

            Dim stClientPosnRequest As New ClientPosnRequest
            stClientPosnRequest = Bytes2Struct(Bytes2Process, stClientPosnRequest.GetType)
            ' The Segment argument overrides whatever segment was decoded from the request bytes.
            stClientPosnRequest.Segment = Segment.Trim
            Dim retResp As FuncResponse = g_oBusLogic.GetClientledBalHistoryData(stClientPosnRequest)

            If retResp.bStatus Then
                Dim Dt As New DataTable
                Dt = retResp.oRetObject

                Dim clsclBalHis As stClLedBalHistoryResponse
                ReDim clsclBalHis.stLedBalData(199)
                ' Unlike the report handlers, the count is decremented before each mid-loop send,
                ' so 450 rows produce packets carrying 2, 1 and then 0.
                clsclBalHis.Pktcount = Math.Ceiling(Dt.Rows.Count / 200)

                For i As Integer = 0 To Dt.Rows.Count - 1
                    Dim index As Integer
                    index = i Mod 200

                    With clsclBalHis.stLedBalData(index)
                        .ClientCode = Dt.Rows(i)("ClientCode").ToString.Trim
                        ' Each balance column is optional; when the result set lacks it, the field
                        ' keeps its default of zero.
                        If Dt.Columns.IndexOf("BOCash") <> -1 Then
                            .CashLedBal = CDbl(Dt.Rows(i)("BOCash")) * 100
                        End If
                        If Dt.Columns.IndexOf("BOFNO") <> -1 Then
                            .FNOLedBal = CDbl(Dt.Rows(i)("BOFNO")) * 100
                        End If
                        If Dt.Columns.IndexOf("Collateral") <> -1 Then
                            .CollateralLedBal = CDbl(Dt.Rows(i)("Collateral")) * 100
                        End If
                        If Dt.Columns.IndexOf("LedBal") <> -1 Then
                            .TotalLedBal = CDbl(Dt.Rows(i)("LedBal")) * 100
                        End If
                        If Dt.Columns.IndexOf("BOCurrency") <> -1 Then
                            .CurrencyLedBal = CDbl(Dt.Rows(i)("BOCurrency")) * 100
                        End If
                        If Dt.Columns.IndexOf("BOMCXCurr") <> -1 Then
                            .MCXCurrLedBal = CDbl(Dt.Rows(i)("BOMCXCurr")) * 100
                        End If
                        If Dt.Columns.IndexOf("BOMCX") <> -1 Then
                            .MCXLedBal = CDbl(Dt.Rows(i)("BOMCX")) * 100
                        End If
                        If Dt.Columns.IndexOf("BONCDEX") <> -1 Then
                            .NCDEXLedBal = CDbl(Dt.Rows(i)("BONCDEX")) * 100
                        End If

                        ' Datadt is assigned as returned, without conversion or trimming.
                        .Datadt = Dt.Rows(i)("Datadt")
                    End With

                    If ((i + 1) Mod 200 = 0) Then
                        If (i <> Dt.Rows.Count - 1) Then
                            clsclBalHis.Pktcount -= 1
                            ' A segment other than EQ, NSECurr, MCXCurr, MCX or NCDEX matches no
                            ' branch, so no packet is sent and no error is reported.
                            If Segment.Trim = "EQ" Then
                                Call SendData2Clients(clsclBalHis, MessageCodes.CLIENTLEDBAL_HISTORY_RESPONSE, SocketID)
                            ElseIf Segment.Trim = "NSECurr" Then
                                Call SendData2Clients(clsclBalHis, MessageCodes.CLIENTLEDBALCURR_HISTORY_RESPONSE, SocketID)
                            ElseIf Segment.Trim = "MCXCurr" Then
                                Call SendData2Clients(clsclBalHis, MessageCodes.CLIENTLEDBALMCXCURR_HISTORY_RESPONSE, SocketID)
                            ElseIf Segment.Trim = "MCX" Then
                                Call SendData2Clients(clsclBalHis, MessageCodes.CLIENTLEDBALMCX_HISTORY_RESPONSE, SocketID)
                            ElseIf Segment.Trim = "NCDEX" Then
                                Call SendData2Clients(clsclBalHis, MessageCodes.CLIENTLEDBALNCDEX_HISTORY_RESPONSE, SocketID)
                            End If
                            ' The array is re-created only after a mid-loop send, so each packet
                            ' holds just its own 200-row block.
                            ReDim clsclBalHis.stLedBalData(199)
                        End If
                    End If
                Next
                ' The final packet always carries 0, including the single empty packet sent when
                ' there are no rows.
                clsclBalHis.Pktcount = 0
                If Segment.Trim = "EQ" Then
                    Call SendData2Clients(clsclBalHis, MessageCodes.CLIENTLEDBAL_HISTORY_RESPONSE, SocketID)
                ElseIf Segment.Trim = "NSECurr" Then
                    Call SendData2Clients(clsclBalHis, MessageCodes.CLIENTLEDBALCURR_HISTORY_RESPONSE, SocketID)
                ElseIf Segment.Trim = "MCXCurr" Then
                    Call SendData2Clients(clsclBalHis, MessageCodes.CLIENTLEDBALMCXCURR_HISTORY_RESPONSE, SocketID)
                ElseIf Segment.Trim = "MCX" Then
                    Call SendData2Clients(clsclBalHis, MessageCodes.CLIENTLEDBALMCX_HISTORY_RESPONSE, SocketID)
                ElseIf Segment.Trim = "NCDEX" Then
                    Call SendData2Clients(clsclBalHis, MessageCodes.CLIENTLEDBALNCDEX_HISTORY_RESPONSE, SocketID)
                End If
            Else
                ' On failure the business-layer message is sent under the request's own message
                ' code, not a segment-specific one.
                SendErrorMsg(SocketID, retResp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Request for Client Ledger Balance History  ", Msgcd)
        End Try
    End Sub
End Module
