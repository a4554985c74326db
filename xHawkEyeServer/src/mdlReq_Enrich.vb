' Serves enrich M2M report requests from a client socket by turning the request bytes into a
' ClientPosnRequest, fetching a DataTable from g_oBusLogic, and streaming the rows back in
' packets. Each packet carries a fixed 50-slot stXM2MData array. ProcessBytesResEnrich picks one
' of four handlers by message code: two build the live report and two build the day-end report,
' and the two in each pair differ in the reply message code and, for the live report, in whether
' SubCode and Ageing are copied. Pktcount counts down the packets still to come and is 0 on the
' final packet. Any failure becomes an error message on the same socket under the request's code.
Imports xHawkEyeStructures.mdlStructures
Imports ClientServer
Imports ClassLibrary
Module mdlReq_Enrich

#Region "Server Market Watch"
    ''' <summary>
    ''' Returns True when Msgcd is one of the four enrich codes and False for any other code, so the
    ''' caller can try other modules. An exception here is logged while bRet stays True, but each
    ''' handler also catches its own exceptions.
    ''' </summary>
    Public Function ProcessBytesResEnrich(ByVal BytesRes As Byte(), ByVal SocketID As Integer, ByVal Msgcd As MessageCodes) As Boolean
        Dim bRet As Boolean = True
        Try
            Select Case Msgcd
                Case MessageCodes.ENRICH_M2M_REPORT
                    ProcessEnrichM2MReportRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.ENRICH_M2M_REPORT_MSCVCMD '###BugID-34256###
                    ProcessEnrichM2MReportNewRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.ENRICH_DAY_END_M2M_REPORT
                    ProcessEnrichDayEndM2MReportRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.ENRICH_DAY_END_M2M_REPORT_MSCVCMD '###BugID-34256###
                    ProcessEnrichDayEndM2MReportNewRequest(BytesRes, SocketID, Msgcd)
                Case Else
                    bRet = False
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return bRet
    End Function
#End Region

#Region "Enrich M2M Report"
    ''' <summary>
    ''' Builds the live enrich M2M report, copying every column that the MSCVCMD variant copies plus
    ''' SubCode and the NBFC column into Ageing. Replies always use ENRICH_M2M_REPORT, and errors
    ''' use the Msgcd that was passed in, which is the same code when the call comes through
    ''' ProcessBytesResEnrich.
    ''' </summary>
    Public Sub ProcessEnrichM2MReportRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim stRequest As New ClientPosnRequest
            stRequest = Bytes2Struct(Bytes2Process, stRequest.GetType)
            Dim oFuncRes As FuncResponse = g_oBusLogic.GetEnrichM2MReportData(stRequest)
            ' A False bStatus means the business layer reported a problem, so its Msg goes back to
            ' the client unchanged and no data packet is sent.
            If oFuncRes.bStatus Then
                Dim dtTable As New DataTable
                ' oRetObject is assumed to hold a DataTable on success; any other object makes the
                ' assignment throw, which lands in the Catch.
                dtTable = oFuncRes.oRetObject
                Dim stResponse As New stXM2MResponse
                stResponse.XM2MData = New stXM2MData(49) {}
                ' The starting value is the number of packets needed: 120 rows gives Ceiling(2.4)
                ' = 3, exactly 100 rows gives 2, and 0 rows gives 0.
                stResponse.Pktcount = CInt(Math.Ceiling(dtTable.Rows.Count / 50))
                Dim R As Integer
                For i As Integer = 0 To dtTable.Rows.Count - 1
                    ' R is the slot within the current 50-row packet, so row 0 goes to slot 0, row
                    ' 49 to slot 49, and row 50 wraps back to slot 0 of the next packet.
                    R = (i Mod 50)
                    With stResponse.XM2MData(R)
                        .BranchID = dtTable.Rows(i)("BranchID").ToString()
                        .SubCode = dtTable.Rows(i)("SubCode").ToString()
                        .ClientCode = dtTable.Rows(i)("ClientCode").ToString()
                        .ClientName = dtTable.Rows(i)("ClientName").ToString()
                        ' Each numeric column is multiplied by 100 before it is stored, so a
                        ' ledger balance of 12.34 is sent as 1234. CDbl throws on a DBNull cell,
                        ' which aborts the report in the Catch after any packets already sent.
                        .LedBal = CDbl(dtTable.Rows(i)("LedBal")) * 100
                        .ChequeRecd = CDbl(dtTable.Rows(i)("ChequeRecd")) * 100
                        .CashBuyValue = CDbl(dtTable.Rows(i)("CashBuyValue")) * 100
                        .CashSellValue = CDbl(dtTable.Rows(i)("CashSellValue")) * 100
                        .CashM2M = CDbl(dtTable.Rows(i)("CashM2M")) * 100
                        .ShortSell = CDbl(dtTable.Rows(i)("ShortSell")) * 100
                        .FNOMargin = CDbl(dtTable.Rows(i)("CurrentFNOMgn")) * 100
                        .PrevFNOMgn = CDbl(dtTable.Rows(i)("PrevFNOMgn")) * 100
                        .FNOM2M = CDbl(dtTable.Rows(i)("FNOM2M")) * 100
                        .TotalM2M = CDbl(dtTable.Rows(i)("TotalM2M")) * 100
                        .OptBuySellPrem = CDbl(dtTable.Rows(i)("OptBuySellPrem")) * 100
                        .RealTimeLedBal = CDbl(dtTable.Rows(i)("RealTimeLedBal")) * 100
                        .Collateral = CDbl(dtTable.Rows(i)("Collateral")) * 100
                        .LiquidateValue = CDbl(dtTable.Rows(i)("LiquidateValue")) * 100
                        .CoverPerc = CDbl(dtTable.Rows(i)("Cover")) * 100
                        .BODGHVPerc = CDbl(dtTable.Rows(i)("BODGHVPerc")) * 100
                        .BODTHVPerc = CDbl(dtTable.Rows(i)("BODTHVPerc")) * 100
                        .CurrGHVPerc = CDbl(dtTable.Rows(i)("CurrentGHVPerc")) * 100
                        .CurrTHVPerc = CDbl(dtTable.Rows(i)("CurrentTHVPerc")) * 100
                        .NetCashPosn = CDbl(dtTable.Rows(i)("NetCashPosn")) * 100
                        .IncDecMargin = CDbl(dtTable.Rows(i)("IncDecMargin")) * 100
                        ' The NBFC column is sent in the Ageing field as text.
                        .Ageing = dtTable.Rows(i)("NBFC").ToString()
                        ' True after every 50th row (i = 49, 99, …), when the packet is full and
                        ' must go out before slot 0 is reused.
                        If (i + 1) Mod 50 = 0 Then
                            ' A full packet that also holds the last row is not sent here; the
                            ' send after the loop carries it with Pktcount 0. With 100 rows the
                            ' client receives Pktcount 1 and then 0, not 1, 0 and an empty 0.
                            If Not (i = dtTable.Rows.Count - 1) Then
                                ' The count is decremented before sending, so with 120 rows the
                                ' in-loop packets go out as 2 and 1 and the closing packet goes
                                ' out as 0.
                                stResponse.Pktcount -= 1
                                SendData2Clients(stResponse, MessageCodes.ENRICH_M2M_REPORT, SocketID)
                                ' A new array replaces the one just sent, so a shorter final
                                ' packet has default values in its unused slots and not stale rows
                                ' from the previous packet.
                                stResponse.XM2MData = New stXM2MData(49) {}
                            End If
                        End If
                    End With
                Next
                ' Forced to 0 so the last packet always signals the end of the report. With 0 rows
                ' this sends one packet of 50 empty slots.
                stResponse.Pktcount = 0
                ' This final send always happens on success, so every successful request ends with
                ' exactly one Pktcount 0 packet.
                SendData2Clients(stResponse, MessageCodes.ENRICH_M2M_REPORT, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Any exception, including ones raised while packets are being sent, is logged and
            ' reported with fixed text, so the client may get some data packets followed by this
            ' error.
            SendErrorMsg(SocketID, "Unable to Process M2M Report II Request", Msgcd)
        End Try
    End Sub
#End Region

#Region "Enrich DayEnd M2M Report"
    ''' <summary>
    ''' Builds the day-end report from GetEnrichDayEndM2MReportData using the same packet loop as
    ''' the live report. It leaves out SubCode, CashBuyValue, CashSellValue, NetCashPosn and Ageing,
    ''' so those fields keep their default values in each slot.
    ''' </summary>
    Public Sub ProcessEnrichDayEndM2MReportRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim stRequest As New ClientPosnRequest
            stRequest = Bytes2Struct(Bytes2Process, stRequest.GetType)
            Dim oFuncRes As FuncResponse = g_oBusLogic.GetEnrichDayEndM2MReportData(stRequest)
            If oFuncRes.bStatus Then
                Dim dtTable As New DataTable
                dtTable = oFuncRes.oRetObject
                Dim stResponse As New stXM2MResponse
                stResponse.XM2MData = New stXM2MData(49) {}
                ' For example, 51 day-end rows give Ceiling(1.02) = 2: one full packet sent in the
                ' loop with Pktcount 1, then one row in slot 0 of a final packet with Pktcount 0.
                stResponse.Pktcount = CInt(Math.Ceiling(dtTable.Rows.Count / 50))
                Dim R As Integer
                For i As Integer = 0 To dtTable.Rows.Count - 1
                    R = (i Mod 50)
                    With stResponse.XM2MData(R)
                        .BranchID = dtTable.Rows(i)("BranchID").ToString()
                        .ClientCode = dtTable.Rows(i)("ClientCode").ToString()
                        .ClientName = dtTable.Rows(i)("ClientName").ToString()
                        .LedBal = CDbl(dtTable.Rows(i)("LedBal")) * 100
                        .ChequeRecd = CDbl(dtTable.Rows(i)("ChequeRecd")) * 100
                        .CashM2M = CDbl(dtTable.Rows(i)("CashM2M")) * 100
                        .ShortSell = CDbl(dtTable.Rows(i)("ShortSell")) * 100
                        .FNOMargin = CDbl(dtTable.Rows(i)("CurrentFNOMgn")) * 100
                        .PrevFNOMgn = CDbl(dtTable.Rows(i)("PrevFNOMgn")) * 100
                        .FNOM2M = CDbl(dtTable.Rows(i)("FNOM2M")) * 100
                        .TotalM2M = CDbl(dtTable.Rows(i)("TotalM2M")) * 100
                        .OptBuySellPrem = CDbl(dtTable.Rows(i)("OptBuySellPrem")) * 100
                        .RealTimeLedBal = CDbl(dtTable.Rows(i)("RealTimeLedBal")) * 100
                        .Collateral = CDbl(dtTable.Rows(i)("Collateral")) * 100
                        .LiquidateValue = CDbl(dtTable.Rows(i)("LiquidateValue")) * 100
                        .CoverPerc = CDbl(dtTable.Rows(i)("Cover")) * 100
                        .BODGHVPerc = CDbl(dtTable.Rows(i)("BODGHVPerc")) * 100
                        .BODTHVPerc = CDbl(dtTable.Rows(i)("BODTHVPerc")) * 100
                        .CurrGHVPerc = CDbl(dtTable.Rows(i)("CurrentGHVPerc")) * 100
                        .CurrTHVPerc = CDbl(dtTable.Rows(i)("CurrentTHVPerc")) * 100
                        .IncDecMargin = CDbl(dtTable.Rows(i)("IncDecMargin")) * 100
                        ' The flush rule matches the live report, so the client can read both
                        ' reports with the same end-of-stream logic.
                        If (i + 1) Mod 50 = 0 Then
                            If Not (i = dtTable.Rows.Count - 1) Then
                                stResponse.Pktcount -= 1
                                ' Intermediate packets carry the fixed day-end code, whatever
                                ' Msgcd was passed in.
                                SendData2Clients(stResponse, MessageCodes.ENRICH_DAY_END_M2M_REPORT, SocketID)
                                stResponse.XM2MData = New stXM2MData(49) {}
                            End If
                        End If
                    End With
                Next
                ' The closing packet always carries Pktcount 0, including when the table is empty.
                stResponse.Pktcount = 0
                SendData2Clients(stResponse, MessageCodes.ENRICH_DAY_END_M2M_REPORT, SocketID)
            Else
                ' The business layer's own message is forwarded under the request's code.
                SendErrorMsg(SocketID, oFuncRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' The text here differs from the live handler's, so the client can tell which report
            ' failed.
            SendErrorMsg(SocketID, "Unable to Process Day End M2M Report Request", Msgcd)
        End Try
    End Sub
#End Region
#Region "'###BugID-34256###'"
    ''' <summary>
    ''' Reads the same data as ProcessEnrichM2MReportRequest but skips SubCode and Ageing, and
    ''' replies with ENRICH_M2M_REPORT_MSCVCMD, so clients using that code get the live report
    ''' without those two fields.
    ''' </summary>
    Public Sub ProcessEnrichM2MReportNewRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim stRequest As New ClientPosnRequest
            stRequest = Bytes2Struct(Bytes2Process, stRequest.GetType)
            Dim oFuncRes As FuncResponse = g_oBusLogic.GetEnrichM2MReportData(stRequest)
            If oFuncRes.bStatus Then
                Dim dtTable As New DataTable
                dtTable = oFuncRes.oRetObject
                Dim stResponse As New stXM2MResponse
                stResponse.XM2MData = New stXM2MData(49) {}
                ' This uses the same count-down packet scheme as the other handlers; 50 rows gives
                ' a single packet, sent after the loop with Pktcount 0.
                stResponse.Pktcount = CInt(Math.Ceiling(dtTable.Rows.Count / 50))
                Dim R As Integer
                For i As Integer = 0 To dtTable.Rows.Count - 1
                    R = (i Mod 50)
                    With stResponse.XM2MData(R)
                        .BranchID = dtTable.Rows(i)("BranchID").ToString()
                        .ClientCode = dtTable.Rows(i)("ClientCode").ToString()
                        .ClientName = dtTable.Rows(i)("ClientName").ToString()
                        .LedBal = CDbl(dtTable.Rows(i)("LedBal")) * 100
                        .ChequeRecd = CDbl(dtTable.Rows(i)("ChequeRecd")) * 100
                        .CashBuyValue = CDbl(dtTable.Rows(i)("CashBuyValue")) * 100
                        .CashSellValue = CDbl(dtTable.Rows(i)("CashSellValue")) * 100
                        .CashM2M = CDbl(dtTable.Rows(i)("CashM2M")) * 100
                        .ShortSell = CDbl(dtTable.Rows(i)("ShortSell")) * 100
                        .FNOMargin = CDbl(dtTable.Rows(i)("CurrentFNOMgn")) * 100
                        .PrevFNOMgn = CDbl(dtTable.Rows(i)("PrevFNOMgn")) * 100
                        .FNOM2M = CDbl(dtTable.Rows(i)("FNOM2M")) * 100
                        .TotalM2M = CDbl(dtTable.Rows(i)("TotalM2M")) * 100
                        .OptBuySellPrem = CDbl(dtTable.Rows(i)("OptBuySellPrem")) * 100
                        .RealTimeLedBal = CDbl(dtTable.Rows(i)("RealTimeLedBal")) * 100
                        .Collateral = CDbl(dtTable.Rows(i)("Collateral")) * 100
                        .LiquidateValue = CDbl(dtTable.Rows(i)("LiquidateValue")) * 100
                        .CoverPerc = CDbl(dtTable.Rows(i)("Cover")) * 100
                        .BODGHVPerc = CDbl(dtTable.Rows(i)("BODGHVPerc")) * 100
                        .BODTHVPerc = CDbl(dtTable.Rows(i)("BODTHVPerc")) * 100
                        .CurrGHVPerc = CDbl(dtTable.Rows(i)("CurrentGHVPerc")) * 100
                        .CurrTHVPerc = CDbl(dtTable.Rows(i)("CurrentTHVPerc")) * 100
                        ' NetCashPosn is copied here, as in the original live handler, and unlike
                        ' both day-end handlers.
                        .NetCashPosn = CDbl(dtTable.Rows(i)("NetCashPosn")) * 100
                        .IncDecMargin = CDbl(dtTable.Rows(i)("IncDecMargin")) * 100
                        If (i + 1) Mod 50 = 0 Then
                            If Not (i = dtTable.Rows.Count - 1) Then
                                stResponse.Pktcount -= 1
                                ' Reply packets use the MSCVCMD code, keeping them apart from
                                ' ENRICH_M2M_REPORT replies on the client side.
                                SendData2Clients(stResponse, MessageCodes.ENRICH_M2M_REPORT_MSCVCMD, SocketID)
                                stResponse.XM2MData = New stXM2MData(49) {}
                            End If
                        End If
                    End With
                Next
                stResponse.Pktcount = 0
                ' The final packet also uses the MSCVCMD code; sending it under the other code
                ' would leave a client waiting for Pktcount 0 on this code.
                SendData2Clients(stResponse, MessageCodes.ENRICH_M2M_REPORT_MSCVCMD, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' The failure text is the same as the live handler's, but Msgcd tells the client which
            ' request failed.
            SendErrorMsg(SocketID, "Unable to Process M2M Report II Request", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the same columns as ProcessEnrichDayEndM2MReportRequest from the same source; only
    ''' the reply code, ENRICH_DAY_END_M2M_REPORT_MSCVCMD, differs.
    ''' </summary>
    Public Sub ProcessEnrichDayEndM2MReportNewRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim stRequest As New ClientPosnRequest
            stRequest = Bytes2Struct(Bytes2Process, stRequest.GetType)
            Dim oFuncRes As FuncResponse = g_oBusLogic.GetEnrichDayEndM2MReportData(stRequest)
            If oFuncRes.bStatus Then
                Dim dtTable As New DataTable
                dtTable = oFuncRes.oRetObject
                Dim stResponse As New stXM2MResponse
                stResponse.XM2MData = New stXM2MData(49) {}
                ' For example, 150 rows give 3 packets: Pktcount 2 and 1 sent inside the loop,
                ' then the third full packet sent after the loop with 0.
                stResponse.Pktcount = CInt(Math.Ceiling(dtTable.Rows.Count / 50))
                Dim R As Integer
                For i As Integer = 0 To dtTable.Rows.Count - 1
                    R = (i Mod 50)
                    With stResponse.XM2MData(R)
                        .BranchID = dtTable.Rows(i)("BranchID").ToString()
                        .ClientCode = dtTable.Rows(i)("ClientCode").ToString()
                        .ClientName = dtTable.Rows(i)("ClientName").ToString()
                        .LedBal = CDbl(dtTable.Rows(i)("LedBal")) * 100
                        .ChequeRecd = CDbl(dtTable.Rows(i)("ChequeRecd")) * 100
                        .CashM2M = CDbl(dtTable.Rows(i)("CashM2M")) * 100
                        .ShortSell = CDbl(dtTable.Rows(i)("ShortSell")) * 100
                        .FNOMargin = CDbl(dtTable.Rows(i)("CurrentFNOMgn")) * 100
                        .PrevFNOMgn = CDbl(dtTable.Rows(i)("PrevFNOMgn")) * 100
                        .FNOM2M = CDbl(dtTable.Rows(i)("FNOM2M")) * 100
                        .TotalM2M = CDbl(dtTable.Rows(i)("TotalM2M")) * 100
                        .OptBuySellPrem = CDbl(dtTable.Rows(i)("OptBuySellPrem")) * 100
                        .RealTimeLedBal = CDbl(dtTable.Rows(i)("RealTimeLedBal")) * 100
                        .Collateral = CDbl(dtTable.Rows(i)("Collateral")) * 100
                        .LiquidateValue = CDbl(dtTable.Rows(i)("LiquidateValue")) * 100
                        .CoverPerc = CDbl(dtTable.Rows(i)("Cover")) * 100
                        .BODGHVPerc = CDbl(dtTable.Rows(i)("BODGHVPerc")) * 100
                        .BODTHVPerc = CDbl(dtTable.Rows(i)("BODTHVPerc")) * 100
                        .CurrGHVPerc = CDbl(dtTable.Rows(i)("CurrentGHVPerc")) * 100
                        .CurrTHVPerc = CDbl(dtTable.Rows(i)("CurrentTHVPerc")) * 100
                        .IncDecMargin = CDbl(dtTable.Rows(i)("IncDecMargin")) * 100
                        If (i + 1) Mod 50 = 0 Then
                            If Not (i = dtTable.Rows.Count - 1) Then
                                stResponse.Pktcount -= 1
                                ' Intermediate packets use the day-end MSCVCMD code so they match
                                ' the final packet sent below.
                                SendData2Clients(stResponse, MessageCodes.ENRICH_DAY_END_M2M_REPORT_MSCVCMD, SocketID)
                                stResponse.XM2MData = New stXM2MData(49) {}
                            End If
                        End If
                    End With
                Next
                stResponse.Pktcount = 0
                ' On success this always sends exactly one closing packet under the day-end
                ' MSCVCMD code.
                SendData2Clients(stResponse, MessageCodes.ENRICH_DAY_END_M2M_REPORT_MSCVCMD, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Errors go out under the incoming Msgcd, which is the day-end MSCVCMD code when the
            ' call comes from ProcessBytesResEnrich.
            SendErrorMsg(SocketID, "Unable to Process Day End M2M Report Request", Msgcd)
        End Try
    End Sub
#End Region
End Module
