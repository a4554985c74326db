' Routes Alvomex report and cheque requests by message code, and answers each one on the socket it
' came from. Every report handler follows the same path. It deserializes a ClientPosnRequest, asks
' g_oBusLogic for a FuncResponse whose oRetObject holds a DataTable, and copies the rows into a
' fixed-length array of row structs. Whenever the array fills and more rows remain, it sends that
' array as a packet with a decremented Pktcount. It always finishes with a packet whose Pktcount
' is zero, which marks the end of the stream. A failed lookup or a caught exception is answered
' through SendErrorMsg under the incoming code. Saving a cheque is also gated by a time-of-day
' window.
Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeServer.mdlReq_Alvomex
Imports xHawkEyeServer.mdlServer
Imports xHawkEyeServer.mdlCommon
Imports ClientServer.mdlCommon
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure

Module mdlReq_Alvomex

    ''' <summary>
    ''' Returns False only when Msgcd matches none of the handled codes, which lets the caller see
    ''' the request was not handled here. A handled code returns True even if its handler failed,
    ''' because each handler reports its own errors to the client.
    ''' </summary>
    Public Function ProcessBytesResAlvomex(ByVal BytesRes As Byte(), ByVal SocketID As Integer, ByVal Msgcd As MessageCodes) As Boolean
        Dim bOK As Boolean = True
        Try
            Select Case Msgcd
                Case MessageCodes.ALVOMEXSENDCOMBM2MREPORTREQUEST
                    ProcessAlvomexCombinedM2MReportRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.ALVOMEXSENDCOMBM2MREPORTNEWREQUEST
                    ProcessAlvomexCombinedM2MReportNewRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.SENDGROSSMARGINREQUEST
                    ProcessAllSegmentGrossMarginRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.ALVOMEXSENDM2MREPORTIIIREQUEST
                    ProcessAlvomexM2MReportIIIRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.ALVOMEXSENDM2MREPORTIIINEWREQUEST
                    ProcessAlvomexM2MReportIIINewRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.GETCHEQUEREQUEST
                    ProcessChequeDetailsRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.SAVECHEQUEREQUEST
                    ProcessSaveChequeDetailsRequest(BytesRes, SocketID, Msgcd)
                ' Unknown codes are neither logged nor answered here; the False result is the only
                ' signal.
                Case Else
                    bOK = False
            End Select
        Catch ex As Exception
            ' Only exceptions that escape a handler reach this point, for example one raised while
            ' sending an error reply. bOK stays True, so a handled code still returns True after
            ' logging.
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
        Return bOK
    End Function

    ''' <summary>
    ''' Sends the combined M2M report in packets of up to 200 rows under
    ''' ALVOMEXSENDCOMBM2MREPORTREQUEST. A failed lookup or an exception gets an error reply
    ''' instead.
    ''' </summary>
    Public Sub ProcessAlvomexCombinedM2MReportRequest(ByVal Bytes2Process() As Byte, SocketId As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim oClientPosnRequest As New ClientPosnRequest
            ' The instance created on the line above only supplies the target type for
            ' Bytes2Struct; its result replaces it.
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)

            Dim Func As New FuncResponse
            ' On success oRetObject is assigned straight to a DataTable. Any other payload would
            ' throw here and fall into the catch below, which sends a generic error reply.
            Func = g_oBusLogic.GetAlvomexCombinedM2MReportData(oClientPosnRequest)
            If Func.bStatus Then
                Dim dtTable As New DataTable
                dtTable = Func.oRetObject
                Dim oAlvomexM2MResponse As New stAlvomexCombinedM2MReportResponse
                ' Upper bound 199 gives 200 slots, matching the Mod 200 slot index and packet
                ' boundary below.
                oAlvomexM2MResponse.stAlvomexCombM2MDt = New stAlvomexCombM2MData(199) {}
                ' Starting count is the number of packets the rows need, for example 450 rows /
                ' 200 = 2.25, rounded up to 3. An empty table gives 0, so the loop is skipped and
                ' a single packet of 200 default entries with Pktcount 0 goes out.
                oAlvomexM2MResponse.Pktcount = Math.Ceiling(dtTable.Rows.Count / 200)
                Dim i, j As Integer
                For i = 0 To dtTable.Rows.Count - 1
                    ' Slot within the current packet: row 0 goes to slot 0, row 199 to slot 199,
                    ' and row 200 wraps back to slot 0 of the next packet.
                    j = i Mod 200
                    With oAlvomexM2MResponse.stAlvomexCombM2MDt(j)
                        .ClientCode = dtTable.Rows(i).Item("ClientCode")
                        .BranchID = dtTable.Rows(i).Item("BranchID")
                        .CashLedBal = dtTable.Rows(i).Item("CashLedBal")
                        .ShortSell = dtTable.Rows(i).Item("ShortSell")
                        .FNOLedBal = dtTable.Rows(i).Item("FNOLedBal")
                        .FNOMargin = dtTable.Rows(i).Item("FNOMargin")
                        .NetValue = dtTable.Rows(i).Item("NetValue")
                        .M2M = dtTable.Rows(i).Item("M2M")
                        .CoverPercOnM2M = dtTable.Rows(i).Item("CoverPercOnM2M")
                        .CoverPercFNOMargin = dtTable.Rows(i).Item("CoverPercFNOMargin")
                    End With
                    ' Fires after every 200th row. For 450 rows, intermediate packets go out at i
                    ' = 199 with Pktcount 2 and at i = 399 with Pktcount 1. Rows 400 to 449 then
                    ' go out in the final packet with Pktcount 0.
                    If (i + 1) Mod 200 = 0 Then
                        ' Skipped when the full packet also holds the last row. For exactly 400
                        ' rows, only i = 199 sends here and rows 200 to 399 leave in the final
                        ' send below, so no packet is sent twice.
                        If i <> dtTable.Rows.Count - 1 Then
                            oAlvomexM2MResponse.Pktcount -= 1
                            SendData2Clients(oAlvomexM2MResponse, MessageCodes.ALVOMEXSENDCOMBM2MREPORTREQUEST, SocketId)
                            ' A fresh array is needed here. Without it, slots past the last row of
                            ' the final packet would still hold rows already sent in the previous
                            ' packet.
                            oAlvomexM2MResponse.stAlvomexCombM2MDt = New stAlvomexCombM2MData(199) {}
                        End If
                    End If
                Next
                ' Forced to zero whatever the countdown reached, so the last packet always carries
                ' the end marker.
                oAlvomexM2MResponse.Pktcount = 0
                SendData2Clients(oAlvomexM2MResponse, MessageCodes.ALVOMEXSENDCOMBM2MREPORTREQUEST, SocketId)
            Else
                ' The error reply uses the incoming Msgcd, while data packets use a hard-coded
                ' code. The two are equal whenever this handler is reached through
                ' ProcessBytesResAlvomex.
                SendErrorMsg(SocketId, Func.Msg, Msgcd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketId, "Unable to Process Combined M2M Report Request", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams the M2M report III in packets of up to 180 rows under
    ''' ALVOMEXSENDM2MREPORTIIIREQUEST. It uses the same countdown and end-marker scheme as the
    ''' combined report. Beyond the fixed fields, it copies an optional set of fields only when the
    ''' DataTable has the matching columns.
    ''' </summary>
    Public Sub ProcessAlvomexM2MReportIIIRequest(ByVal Bytes2Process() As Byte, SocketId As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim oClientPosnRequest As New ClientPosnRequest
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)

            Dim Func As New FuncResponse
            Func = g_oBusLogic.GetAlvomexM2MReportIIIData(oClientPosnRequest)
            If Func.bStatus Then
                Dim dtTable As New DataTable
                dtTable = Func.oRetObject
                Dim ostBelviroM2MReportIIIResponse As New stBelviroM2MReportIIIResponse
                ' Upper bound 179 gives 180 slots, consistent with the Mod 180 index and boundary
                ' checks.
                ostBelviroM2MReportIIIResponse.stBelviroM2MData = New stBelviroM2MData(179) {}
                ' For example, 400 rows / 180 = 2.22, which rounds up to 3 packets.
                ostBelviroM2MReportIIIResponse.Pktcount = Math.Ceiling(dtTable.Rows.Count / 180)
                Dim i, j As Integer
                For i = 0 To dtTable.Rows.Count - 1
                    j = i Mod 180
                    With ostBelviroM2MReportIIIResponse.stBelviroM2MData(j)
                        .ClientCode = dtTable.Rows(i).Item("ClientCode")
                        .BranchID = dtTable.Rows(i).Item("BranchID")
                        .ClientName = dtTable.Rows(i).Item("ClientName")
                        .LedBal = dtTable.Rows(i).Item("LedBal")
                        .ChequeRecd = dtTable.Rows(i).Item("ChequeRecd")
                        .CashBuyValue = dtTable.Rows(i).Item("CashBuyValue")
                        .CashSellValue = dtTable.Rows(i).Item("CashSellValue")
                        .CashM2M = dtTable.Rows(i).Item("CashM2M")
                        .ShortSell = dtTable.Rows(i).Item("ShortSell")
                        .FNOM2M = dtTable.Rows(i).Item("FNOM2M")
                        .FNOMargin = dtTable.Rows(i).Item("FNOMargin")
                        .TotalM2M = dtTable.Rows(i).Item("TotalM2M")
                        ' Column and field names differ here: OptBuySellPrem goes to OptBSPrem,
                        ' and further down Cover goes to CoverPerc.
                        .OptBSPrem = dtTable.Rows(i).Item("OptBuySellPrem")
                        .RealTimeLedBal = dtTable.Rows(i).Item("RealTimeLedBal")
                        .Collateral = dtTable.Rows(i).Item("Collateral")
                        .LiquidateValue = dtTable.Rows(i).Item("LiquidateValue")
                        .CoverPerc = dtTable.Rows(i).Item("Cover")
                        .CurrencyM2M = dtTable.Rows(i).Item("CurrencyM2M")
                        .CurrencyMargin = dtTable.Rows(i).Item("CurrencyMargin")
                        .MarginPerc = dtTable.Rows(i).Item("MarginPerc")
                        .FamilyCode = dtTable.Rows(i).Item("FamilyCode")
                        .SubBroker = dtTable.Rows(i).Item("SubBroker")
                        ' Each optional column is tested for presence on every row. A missing
                        ' column leaves its field at the struct default instead of throwing on the
                        ' Item lookup.
                        If dtTable.Columns.IndexOf("MCXSXMargin") <> -1 Then
                            .MCXSXMargin = dtTable.Rows(i).Item("MCXSXMargin")
                        End If
                        If dtTable.Columns.IndexOf("MCXSXM2M") <> -1 Then
                            .MCXSXM2M = dtTable.Rows(i).Item("MCXSXM2M")
                        End If
                        If dtTable.Columns.IndexOf("MCXCOMMMGN") <> -1 Then
                            .MCXCOMMMGN = dtTable.Rows(i).Item("MCXCOMMMGN")
                        End If
                        If dtTable.Columns.IndexOf("MCXCOMMM2M") <> -1 Then
                            .MCXCOMMM2M = dtTable.Rows(i).Item("MCXCOMMM2M")
                        End If
                        If dtTable.Columns.IndexOf("NCDEXCOMMMGN") <> -1 Then
                            .NCDEXCOMMMGN = dtTable.Rows(i).Item("NCDEXCOMMMGN")
                        End If
                        If dtTable.Columns.IndexOf("NCDEXCOMMM2M") <> -1 Then
                            .NCDEXCOMMM2M = dtTable.Rows(i).Item("NCDEXCOMMM2M")
                        End If
                        If dtTable.Columns.IndexOf("TotalMargin") <> -1 Then
                            ' This and the other CDbl fields are multiplied by 100 before sending,
                            ' so a TotalMargin of 12.5 goes out as 1250. The MCX, NCDEX and
                            ' CombAlert fields above are copied unscaled.
                            .TotalMargin = CDbl(dtTable.Rows(i).Item("TotalMargin")) * 100
                        End If
                        If dtTable.Columns.IndexOf("CombLedBal") <> -1 Then
                            .CombLedBal = CDbl(dtTable.Rows(i).Item("CombLedBal")) * 100
                        End If
                        If dtTable.Columns.IndexOf("CombNOofTime") <> -1 Then
                            .CombNOofTime = CDbl(dtTable.Rows(i).Item("CombNOofTime")) * 100
                        End If
                        If dtTable.Columns.IndexOf("CombAlert") <> -1 Then
                            .CombAlert = dtTable.Rows(i).Item("CombAlert")
                        End If
                        If dtTable.Columns.IndexOf("NBFCLedger") <> -1 Then
                            .NBFCLedger = CDbl(dtTable.Rows(i).Item("NBFCLedger")) * 100
                        End If
                        If dtTable.Columns.IndexOf("NBFCValue") <> -1 Then
                            .NBFCValue = CDbl(dtTable.Rows(i).Item("NBFCValue")) * 100
                        End If
                        If dtTable.Columns.IndexOf("NBFCAfterAHC") <> -1 Then
                            .NBFCAfterAHC = CDbl(dtTable.Rows(i).Item("NBFCAfterAHC")) * 100
                        End If
                        If dtTable.Columns.IndexOf("DPAHC") <> -1 Then
                            .DPAHC = CDbl(dtTable.Rows(i).Item("DPAHC")) * 100
                        End If
                        If dtTable.Columns.IndexOf("BenAHC") <> -1 Then
                            .BenAHC = CDbl(dtTable.Rows(i).Item("BenAHC")) * 100
                        End If
                        ' The column name contains parentheses and a plus sign and is matched
                        ' literally. It fills DPBenAHC, also scaled by 100.
                        If dtTable.Columns.IndexOf("(DP+Ben)AHC") <> -1 Then
                            .DPBenAHC = CDbl(dtTable.Rows(i).Item("(DP+Ben)AHC")) * 100
                        End If
                    End With
                    ' For 400 rows, packets go out at i = 179 with Pktcount 2 and at i = 359 with
                    ' Pktcount 1. Rows 360 to 399 fill slots 0 to 39 of the final packet, and
                    ' slots 40 to 179 stay default.
                    If (i + 1) Mod 180 = 0 Then
                        If i <> dtTable.Rows.Count - 1 Then
                            ostBelviroM2MReportIIIResponse.Pktcount -= 1
                            SendData2Clients(ostBelviroM2MReportIIIResponse, MessageCodes.ALVOMEXSENDM2MREPORTIIIREQUEST, SocketId)
                            ' Reallocated so the final partial packet does not repeat rows from
                            ' the previous one in its unused slots.
                            ostBelviroM2MReportIIIResponse.stBelviroM2MData = New stBelviroM2MData(179) {}
                        End If
                    End If
                Next
                ' Zero marks the last packet regardless of the countdown value.
                ostBelviroM2MReportIIIResponse.Pktcount = 0
                SendData2Clients(ostBelviroM2MReportIIIResponse, MessageCodes.ALVOMEXSENDM2MREPORTIIIREQUEST, SocketId)
            Else
                SendErrorMsg(SocketId, Func.Msg, Msgcd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketId, "Unable to Process M2M Report III Request", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Same data source, packet size and fields as ProcessAlvomexCombinedM2MReportRequest. Only
    ''' the message code on outgoing packets differs.
    ''' </summary>
    Public Sub ProcessAlvomexCombinedM2MReportNewRequest(ByVal Bytes2Process() As Byte, SocketId As Integer, ByVal Msgcd As MessageCodes)
        ' Each packet goes out under ALVOMEXSENDCOMBM2MREPORTNEWREQUEST, but error replies use the
        ' incoming Msgcd.
        Try
            Dim oClientPosnRequest As New ClientPosnRequest
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)

            Dim Func As New FuncResponse
            Func = g_oBusLogic.GetAlvomexCombinedM2MReportData(oClientPosnRequest)
            If Func.bStatus Then
                Dim dtTable As New DataTable
                dtTable = Func.oRetObject
                Dim oAlvomexM2MResponse As New stAlvomexCombinedM2MReportResponse
                oAlvomexM2MResponse.stAlvomexCombM2MDt = New stAlvomexCombM2MData(199) {}
                ' Packet count and boundary handling are the same as in the original combined
                ' handler. For example, 201 rows give 2 packets: one full packet sent at i = 199
                ' with Pktcount 1, then row 200 alone in the final packet with Pktcount 0.
                oAlvomexM2MResponse.Pktcount = Math.Ceiling(dtTable.Rows.Count / 200)
                Dim i, j As Integer
                For i = 0 To dtTable.Rows.Count - 1
                    j = i Mod 200
                    With oAlvomexM2MResponse.stAlvomexCombM2MDt(j)
                        .ClientCode = dtTable.Rows(i).Item("ClientCode")
                        .BranchID = dtTable.Rows(i).Item("BranchID")
                        .CashLedBal = dtTable.Rows(i).Item("CashLedBal")
                        .ShortSell = dtTable.Rows(i).Item("ShortSell")
                        .FNOLedBal = dtTable.Rows(i).Item("FNOLedBal")
                        .FNOMargin = dtTable.Rows(i).Item("FNOMargin")
                        .NetValue = dtTable.Rows(i).Item("NetValue")
                        .M2M = dtTable.Rows(i).Item("M2M")
                        .CoverPercOnM2M = dtTable.Rows(i).Item("CoverPercOnM2M")
                        .CoverPercFNOMargin = dtTable.Rows(i).Item("CoverPercFNOMargin")
                    End With
                    If (i + 1) Mod 200 = 0 Then
                        If i <> dtTable.Rows.Count - 1 Then
                            oAlvomexM2MResponse.Pktcount -= 1
                            SendData2Clients(oAlvomexM2MResponse, MessageCodes.ALVOMEXSENDCOMBM2MREPORTNEWREQUEST, SocketId)
                            oAlvomexM2MResponse.stAlvomexCombM2MDt = New stAlvomexCombM2MData(199) {}
                        End If
                    End If
                Next
                oAlvomexM2MResponse.Pktcount = 0
                SendData2Clients(oAlvomexM2MResponse, MessageCodes.ALVOMEXSENDCOMBM2MREPORTNEWREQUEST, SocketId)
            Else
                SendErrorMsg(SocketId, Func.Msg, Msgcd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketId, "Unable to Process Combined M2M Report Request", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Streams per-segment capital and margin figures from GetGrossMarginData in packets of up to
    ''' 200 rows under SENDGROSSMARGINREQUEST. It uses the same countdown and zero-terminated packet
    ''' scheme as the combined M2M report.
    ''' </summary>
    Public Sub ProcessAllSegmentGrossMarginRequest(ByVal Bytes2Process() As Byte, SocketId As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim oClientPosnRequest As New ClientPosnRequest
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)

            Dim Func As New FuncResponse
            Func = g_oBusLogic.GetGrossMarginData(oClientPosnRequest)
            If Func.bStatus Then
                Dim dtTable As New DataTable
                dtTable = Func.oRetObject
                Dim ostAlvomexGrossMargin As New stAlvomexGrossMargin
                ostAlvomexGrossMargin.stAlvomexGrossMarginDt = New stAlvomexGrossMargindata(199) {}
                ' A typical segment list is far below 200 rows, so this is usually 1. The loop
                ' then never sends, and the single packet leaves in the final send with Pktcount
                ' 0.
                ostAlvomexGrossMargin.Pktcount = Math.Ceiling(dtTable.Rows.Count / 200)
                Dim i, j As Integer
                For i = 0 To dtTable.Rows.Count - 1
                    j = i Mod 200
                    With ostAlvomexGrossMargin.stAlvomexGrossMarginDt(j)
                        .Segment = dtTable.Rows(i).Item("Segment")
                        .Capital = dtTable.Rows(i).Item("Capital")
                        .Margin = dtTable.Rows(i).Item("Margin")
                        ' The source column is named GrossExpperc while the struct field is
                        ' GrossExposurePer. A rename on either side must keep this mapping.
                        .GrossExposurePer = dtTable.Rows(i).Item("GrossExpperc")
                    End With
                    If (i + 1) Mod 200 = 0 Then
                        If i <> dtTable.Rows.Count - 1 Then
                            ostAlvomexGrossMargin.Pktcount -= 1
                            SendData2Clients(ostAlvomexGrossMargin, MessageCodes.SENDGROSSMARGINREQUEST, SocketId)
                            ' Fresh array so a shorter final packet carries defaults, not earlier
                            ' segments, in its unused slots.
                            ostAlvomexGrossMargin.stAlvomexGrossMarginDt = New stAlvomexGrossMargindata(199) {}
                        End If
                    End If
                Next
                ostAlvomexGrossMargin.Pktcount = 0
                SendData2Clients(ostAlvomexGrossMargin, MessageCodes.SENDGROSSMARGINREQUEST, SocketId)
            Else
                SendErrorMsg(SocketId, Func.Msg, Msgcd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketId, "Unable to Process Gross Margin Request", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Same data source and packet layout as ProcessAlvomexM2MReportIIIRequest. The optional MCX,
    ''' NCDEX, combined, NBFC and AHC fields are never filled, so they go out as defaults. Packets
    ''' carry ALVOMEXSENDM2MREPORTIIINEWREQUEST.
    ''' </summary>
    Public Sub ProcessAlvomexM2MReportIIINewRequest(ByVal Bytes2Process() As Byte, SocketId As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim oClientPosnRequest As New ClientPosnRequest
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)

            Dim Func As New FuncResponse
            ' Uses the same business call as the original report III handler. Optional columns the
            ' table may contain are simply not read here.
            Func = g_oBusLogic.GetAlvomexM2MReportIIIData(oClientPosnRequest)
            If Func.bStatus Then
                Dim dtTable As New DataTable
                dtTable = Func.oRetObject
                Dim ostBelviroM2MReportIIIResponse As New stBelviroM2MReportIIIResponse
                ostBelviroM2MReportIIIResponse.stBelviroM2MData = New stBelviroM2MData(179) {}
                ' 180 rows per packet. For example, exactly 180 rows give Pktcount 1; the boundary
                ' at i = 179 is also the last row, so only the final send goes out, carrying
                ' Pktcount 0.
                ostBelviroM2MReportIIIResponse.Pktcount = Math.Ceiling(dtTable.Rows.Count / 180)
                Dim i, j As Integer
                For i = 0 To dtTable.Rows.Count - 1
                    j = i Mod 180
                    With ostBelviroM2MReportIIIResponse.stBelviroM2MData(j)
                        .ClientCode = dtTable.Rows(i).Item("ClientCode")
                        .BranchID = dtTable.Rows(i).Item("BranchID")
                        .ClientName = dtTable.Rows(i).Item("ClientName")
                        .LedBal = dtTable.Rows(i).Item("LedBal")
                        .ChequeRecd = dtTable.Rows(i).Item("ChequeRecd")
                        .CashBuyValue = dtTable.Rows(i).Item("CashBuyValue")
                        .CashSellValue = dtTable.Rows(i).Item("CashSellValue")
                        .CashM2M = dtTable.Rows(i).Item("CashM2M")
                        .ShortSell = dtTable.Rows(i).Item("ShortSell")
                        .FNOM2M = dtTable.Rows(i).Item("FNOM2M")
                        .FNOMargin = dtTable.Rows(i).Item("FNOMargin")
                        .TotalM2M = dtTable.Rows(i).Item("TotalM2M")
                        .OptBSPrem = dtTable.Rows(i).Item("OptBuySellPrem")
                        .RealTimeLedBal = dtTable.Rows(i).Item("RealTimeLedBal")
                        .Collateral = dtTable.Rows(i).Item("Collateral")
                        .LiquidateValue = dtTable.Rows(i).Item("LiquidateValue")
                        .CoverPerc = dtTable.Rows(i).Item("Cover")
                        .CurrencyM2M = dtTable.Rows(i).Item("CurrencyM2M")
                        .CurrencyMargin = dtTable.Rows(i).Item("CurrencyMargin")
                        .MarginPerc = dtTable.Rows(i).Item("MarginPerc")
                        .FamilyCode = dtTable.Rows(i).Item("FamilyCode")
                        .SubBroker = dtTable.Rows(i).Item("SubBroker")
                    End With
                    If (i + 1) Mod 180 = 0 Then
                        If i <> dtTable.Rows.Count - 1 Then
                            ostBelviroM2MReportIIIResponse.Pktcount -= 1
                            SendData2Clients(ostBelviroM2MReportIIIResponse, MessageCodes.ALVOMEXSENDM2MREPORTIIINEWREQUEST, SocketId)
                            ' Reallocation keeps rows from the packet just sent from reappearing
                            ' in the final partial packet.
                            ostBelviroM2MReportIIIResponse.stBelviroM2MData = New stBelviroM2MData(179) {}
                        End If
                    End If
                Next
                ostBelviroM2MReportIIIResponse.Pktcount = 0
                SendData2Clients(ostBelviroM2MReportIIIResponse, MessageCodes.ALVOMEXSENDM2MREPORTIIINEWREQUEST, SocketId)
            Else
                SendErrorMsg(SocketId, Func.Msg, Msgcd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketId, "Unable to Process M2M Report III Request", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams cheque details in packets of up to 120 entries under GETCHEQUEREQUEST. The incoming
    ''' bytes are deserialized into the same MarginShortFallReply type used for the response, and
    ''' that struct is passed to GetCheque as the query.
    ''' </summary>
    Public Sub ProcessChequeDetailsRequest(ByVal Bytes2Process() As Byte, SocketId As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim oMarginshortfallReply As New MarginShortFallReply
            oMarginshortfallReply = Bytes2Struct(Bytes2Process, oMarginshortfallReply.GetType)

            Dim Func As New FuncResponse
            Func = g_oBusLogic.GetCheque(oMarginshortfallReply)
            If Func.bStatus Then
                Dim oCheque_Details As New DataTable
                oCheque_Details = Func.oRetObject
                Dim oResponse As New MarginShortFallReply
                ' Upper bound 119 gives 120 slots, matching the Mod 120 index and boundary below.
                oResponse.Data = New MarginShortFallReply_Data(119) {}
                ' For example, 250 cheque rows / 120 = 2.08, which rounds up to 3 packets.
                oResponse.PktCount = Math.Ceiling(oCheque_Details.Rows.Count / 120)
                Dim i, j As Integer
                For i = 0 To oCheque_Details.Rows.Count - 1
                    j = i Mod 120
                    ' Rows with an empty ClientCode are skipped, and DBNull.ToString yields an
                    ' empty string, so null codes are skipped too. A skipped row still uses up its
                    ' slot j, leaving a default entry at that position in the packet.
                    If oCheque_Details.Rows(i).Item("ClientCode").ToString <> "" Then
                        With oResponse.Data(j)
                            .ClientCode = oCheque_Details.Rows(i).Item("ClientCode").ToString
                            ' Only chqamount is converted with CDbl, and chqno is assigned as is.
                            ' chqdate, Nameofbank and REMARK go through ToString, so null values
                            ' there become empty strings.
                            .chqamount = CDbl(oCheque_Details.Rows(i).Item("chqamount"))
                            .chqno = oCheque_Details.Rows(i).Item("chqno")
                            .chqdate = oCheque_Details.Rows(i).Item("chqdate").ToString
                            .Nameofbank = oCheque_Details.Rows(i).Item("Nameofbank").ToString
                            .Remarks = oCheque_Details.Rows(i).Item("REMARK").ToString
                        End With
                    End If
                    ' Packet boundaries follow row positions, not filled entries, so skipped rows
                    ' do not shift later rows into earlier packets.
                    If (i + 1) Mod 120 = 0 Then
                        If i <> oCheque_Details.Rows.Count - 1 Then
                            oResponse.PktCount -= 1
                            SendData2Clients(oResponse, MessageCodes.GETCHEQUEREQUEST, SocketId)
                            oResponse.Data = New MarginShortFallReply_Data(119) {}
                        End If
                    End If
                Next
                ' Zero marks the final packet, which holds the remaining rows followed by default
                ' entries.
                oResponse.PktCount = 0
                SendData2Clients(oResponse, MessageCodes.GETCHEQUEREQUEST, SocketId)
            Else
                SendErrorMsg(SocketId, Func.Msg, Msgcd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketId, "Unable to Process Cheque Details Request", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Saves one cheque entry received as a MarginShortFallReply_Data struct, but only during the
    ''' allowed time window. On success it replies with a struct carrying just a confirmation
    ''' message.
    ''' </summary>
    Public Sub ProcessSaveChequeDetailsRequest(ByVal Bytes2Process() As Byte, SocketId As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim oSavecheque As New MarginShortFallReply_Data
            oSavecheque = Bytes2Struct(Bytes2Process, oSavecheque.GetType)
            Dim currenttm As DateTime
            ' The current time is cut to hours and minutes and parsed back, giving a time-of-day
            ' value. Both sides of the comparison below are parsed from time-only strings, so
            ' their date parts match and only clock time is compared.
            currenttm = CDate(DateTime.Now.ToString("HH:mm"))
            ' Both bounds are inclusive at minute precision: 9:00 and 12:00 pass, and because
            ' seconds are dropped, 12:00:59 still passes, while 8:59 and 12:01 are rejected.
            If currenttm < CDate("9:00 AM") OrElse currenttm > CDate("12:00 PM") Then
                SendErrorMsg(SocketId, "You can enter Cheque Details between 9 AM to 12 PM", Msgcd)
                ' A rejected request returns before the business layer is called, so nothing is
                ' saved outside the window.
                Exit Sub
            End If
            Dim Func As New FuncResponse
            Func = g_oBusLogic.SaveChequedetails(oSavecheque)
            If Func.bStatus Then
                ' The confirmation is a fresh struct with only LONG_NAME set. It is serialized
                ' directly and sent once via SendMsg2Client, not through the packetized
                ' SendData2Clients path.
                Dim oCheque_details As New MarginShortFallReply_Data
                oCheque_details.LONG_NAME = "Record saved Successfully"
                SendMsg2Client(SocketId, Struct2Bytes(oCheque_details), MessageCodes.SAVECHEQUEREQUEST)
            Else
                ' Save failures pass the business layer's own message back to the client under the
                ' incoming code.
                SendErrorMsg(SocketId, Func.Msg, Msgcd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            ' Shares its error text with the cheque lookup handler, so the client cannot tell a
            ' failed save from a failed lookup by this message alone.
            SendErrorMsg(SocketId, "Unable to Process Cheque Details Request", Msgcd)
        End Try
    End Sub

End Module
