' Serves six report requests: the dispatcher sends each message code to its own handler. Each
' handler fetches a DataTable from the shared g_oBusLogic object, copies every row into a
' fixed-size array of records and streams the array back to the requesting socket in batches. All
' handlers use the same protocol: a batch goes out each time the array fills, Pktcount counts down
' the batches still to follow, and a last batch with Pktcount zero is sent even for an empty
' table. Three handlers decode a ClientPosnRequest from the incoming bytes and the other three
' ignore the bytes. A handler that fails logs the error and answers on the same socket with an
' error message.
Imports ClientServer.mdlCommon
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports xHawkEyeStructures.mdlStructures

Module mdlReq_Lanvira
    ''' <summary>
    ''' Returns True whenever the code is one of the six handled here, whether or not the handler
    ''' succeeded, because each handler reports its own failures to the client. Only an unrecognised
    ''' code yields False.
    ''' </summary>
    Public Function ProcessBytesResALM(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes) As Boolean
        Dim bProcessed As Boolean = True
        Try
            Select Case Msgcd
                Case MessageCodes.INT_ReqLanviraFNO
                    ProcessAlmFNORequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.INT_ReqLanviraM2M
                    ProcessAlmM2MRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.INT_ReqLanviraBODMargin
                    ProcessAlmBODMarginRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.INT_ReqLanviraCashFNO
                    ProcessAlmCashFNORequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.INT_ReqLanviraConsolidate
                    ProcessAlmConsolidateRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.INT_ReqLanviraShortage
                    ProcessAlmFNOShortageRequest(BytesRes, SocketID, Msgcd)
                Case Else
                    bProcessed = False
            End Select
        Catch ex As Exception
            ' An exception that escapes a handler is logged and reported under the incoming code.
            ' bProcessed stays True in that case, because the code was recognised before the
            ' failure.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Failed to Process 'ProcessBytesResALM'", Msgcd)
        End Try
        Return bProcessed
    End Function


    ''' <summary>
    ''' Decodes the request, asks the business layer for the FNO report and streams it in batches of
    ''' 50 stAlmData records. It is the only handler here that uses 50 rather than 100.
    ''' </summary>
    Public Sub ProcessAlmFNORequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim por As New FuncResponse
        Try
            Dim oRequest As New ClientPosnRequest
            ' The fresh instance only supplies its runtime type for Bytes2Struct. The decoded
            ' structure then replaces it and is passed on to the report call unchanged.
            oRequest = Bytes2Struct(Bytes2Process, oRequest.GetType)
            por = g_oBusLogic.GetLanviraFNOReport(oRequest)
            ' oRetObject is treated as a DataTable only on success. On failure por.Msg carries the
            ' text sent back, tagged with the request's Seg.
            If por.bStatus Then
                Dim dt As New DataTable
                dt = por.oRetObject
                Dim sbrRes As New stAlmResponse
                ' Indexes 0 to 49 make a 50-slot batch. Slots that the final batch does not reach
                ' keep their default values.
                sbrRes.AllData = New stAlmData(49) {}
                ' Pktcount starts at the total number of batches, rounded up, and is decremented
                ' before each intermediate send, so each packet carries how many packets still
                ' follow. For 120 rows it starts at 3, the packets sent at i=49 and i=99 carry 2
                ' and 1, and the remaining 20 rows go out with 0.
                sbrRes.Pktcount = Math.Ceiling(dt.Rows.Count / 50)
                For i As Integer = 0 To dt.Rows.Count - 1
                    ' Rows are sent in table order: row i lands in batch i \ 50 at slot i Mod 50,
                    ' so row 73 is slot 23 of the second batch.
                    Dim Row As Integer = i Mod 50
                    With sbrRes.AllData(Row)
                        ' Each direct Item lookup throws if its column is missing, and CDbl throws
                        ' on a DBNull value. Either one aborts the report in the Catch, after any
                        ' full batches have already been sent.
                        .ClientCode = dt.Rows(i).Item("ClientCode").ToString.Trim
                        .BranchName = dt.Rows(i).Item("BranchName").ToString.Trim
                        .CustType = dt.Rows(i).Item("ID").ToString.Trim
                        ' Numeric values are multiplied by 100 before sending, so 12.34 travels as
                        ' 1234 and restoring a value means dividing by 100.
                        .UpdatedLedBal = CDbl(dt.Rows(i).Item("UpdatedLedgerBalance")) * 100
                        .FNOLedBal = CDbl(dt.Rows(i).Item("LedBalFNO")) * 100
                        .Collateral = CDbl(dt.Rows(i).Item("Collateral")) * 100
                        .BPLM2M = CDbl(dt.Rows(i).Item("BPLM2M")) * 100
                        .FNOM2M = CDbl(dt.Rows(i).Item("FNOM2M")) * 100
                        .CurrM2M = CDbl(dt.Rows(i).Item("CURRM2M")) * 100
                        .CashM2M = CDbl(dt.Rows(i).Item("CashM2M")) * 100
                        .NetM2M = CDbl(dt.Rows(i).Item("NetM2M")) * 100
                        .OptBuyPrem = CDbl(dt.Rows(i).Item("OptBuyPrem")) * 100
                        .OptSellPrem = CDbl(dt.Rows(i).Item("OptSellPrem")) * 100
                        .OptBrok = CDbl(dt.Rows(i).Item("Optbrok")) * 100
                        .TotalPrem = CDbl(dt.Rows(i).Item("OptPrem")) * 100
                        .PrevSPANMgn = CDbl(dt.Rows(i).Item("PrevSpnMgn")) * 100
                        .PrevExpMgn = CDbl(dt.Rows(i).Item("PrevExMgn")) * 100
                        .CurrSPANMgn = CDbl(dt.Rows(i).Item("CurrSpnMg")) * 100
                        .CurrEXPMgn = CDbl(dt.Rows(i).Item("CurrExpMgn")) * 100
                        .PrevSPANMgnCURR = CDbl(dt.Rows(i).Item("PrevSPANMgnCURR")) * 100
                        .PrevExpMgnCURR = CDbl(dt.Rows(i).Item("PrevExpMgnCURR")) * 100
                        .CurrSPANMgnCurr = CDbl(dt.Rows(i).Item("CurrSpnMgnCurr")) * 100
                        .CurrEXPMgnCurr = CDbl(dt.Rows(i).Item("CurrExpMgnCurr")) * 100
                        .RMName = dt.Rows(i).Item("RMName").ToString.Trim
                        .Remarks = dt.Rows(i).Item("Remarks").ToString.Trim
                        .OptionValue = CDbl(dt.Rows(i).Item("OptionValue")) * 100
                        .M2MPercent = CDbl(dt.Rows(i).Item("M2MPerc")) * 100
                        .FNOShortage1 = CDbl(dt.Rows(i).Item("FNOShortage")) * 100
                        ' Unlike the columns above, FNOShortagePerc and POA are read through
                        ' helpers that take the whole row and the column name instead of indexing
                        ' the row directly.
                        .FNOM2MPercent1 = Convert.ToDouble(getDecDataIFColExists(dt.Rows(i), "FNOShortagePerc")) * 100
                        ' This assignment comes after the one from the ID column, so CustType ends
                        ' up holding the POA value.
                        .CustType = getStrDataIFColExists(dt.Rows(i), "POA")
                    End With
                    ' A batch is full after every 50th row, and it is sent here only when more
                    ' rows follow. A full last batch is therefore left for the send after the loop
                    ' and goes out with Pktcount 0. With exactly 100 rows the packets carry 1 and
                    ' then 0, and no empty trailing packet is sent.
                    If (i + 1) Mod 50 = 0 Then
                        If i <> dt.rows.count - 1 Then
                            sbrRes.Pktcount = sbrRes.Pktcount - 1
                            SendData2Clients(sbrRes, MessageCodes.INT_ReqLanviraFNO, SocketID)
                            ' A new array is needed so that rows from the previous batch do not
                            ' show up in the unused slots of the next one.
                            sbrRes.AllData = New stAlmData(49) {}
                        End If
                    End If
                Next
                ' This send runs even with no rows. An empty table gives Pktcount 0 from the
                ' ceiling, skips the loop and sends one batch of default records with Pktcount 0,
                ' so every successful report ends with a Pktcount 0 packet.
                sbrRes.Pktcount = 0
                SendData2Clients(sbrRes, MessageCodes.INT_ReqLanviraFNO, SocketID)
            Else
                SendErrorMsg(SocketID, por.Msg, Msgcd, oRequest.Seg)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' por.Msg here is whatever the response held when the failure happened, which is the
            ' freshly created response if decoding or the report call threw. Seg is not passed
            ' because oRequest is declared inside the Try block and is out of scope here.
            SendErrorMsg(SocketID, por.Msg, Msgcd)
        End Try
    End Sub


    ''' <summary>
    ''' Uses the same request decoding and streaming protocol as the FNO handler, but with batches
    ''' of 100 stAlmM2MData records. For example, 250 rows give Pktcount 3 and packets carrying 2, 1
    ''' and 0, the last holding 50 rows.
    ''' </summary>
    Public Sub ProcessAlmM2MRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim por As New FuncResponse
        Try
            Dim oRequest As New ClientPosnRequest
            oRequest = Bytes2Struct(Bytes2Process, oRequest.GetType)
            por = g_oBusLogic.GetLanviraM2MReport(oRequest)
            If por.bStatus Then
                Dim dt As New DataTable
                dt = por.oRetObject
                Dim SBRRes As New stAlmM2MResponse
                SBRRes.AlmM2MData = New stAlmM2MData(99) {}
                SBRRes.Pktcount = Math.Ceiling(dt.Rows.Count / 100)
                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim Row As Integer = i Mod 100
                    With SBRRes.AlmM2MData(Row)
                        .ClientCode = dt.Rows(i).Item("ClientCode").ToString.Trim
                        .ClientName = dt.Rows(i).Item("ClientName").ToString.Trim
                        .BranchName = dt.Rows(i).Item("BranchName").ToString.Trim
                        .GrossLedBal = CDbl(dt.Rows(i).Item("GrossLedgerBal")) * 100
                        .ACat = CDbl(dt.Rows(i).Item("ACat")) * 100
                        .CurrSPANMgn = CDbl(dt.Rows(i).Item("CurrentFNOSPAN")) * 100
                        .CurrEXPMgn = CDbl(dt.Rows(i).Item("CurrentFNOExposure")) * 100
                        .NetM2M = CDbl(dt.Rows(i).Item("NETMTM")) * 100
                        .FNOM2M = CDbl(dt.Rows(i).Item("FNOMTM")) * 100
                        .CashM2M = CDbl(dt.Rows(i).Item("CashMTM")) * 100
                        .OptPrem = CDbl(dt.Rows(i).Item("OptPrem")) * 100
                        .OptionBrok = CDbl(dt.Rows(i).Item("OptBrok")) * 100
                        ' The currency SPAN and currency exposure margin columns are stored in the
                        ' ShortSell and GrossBalance fields, and the ShortSell column goes to
                        ' ShortSelling below. In this message those fields carry currency margins,
                        ' not the values their names suggest.
                        .ShortSell = CDbl(dt.Rows(i).Item("CurrCurrencySPANMgn")) * 100
                        .GrossBalance = CDbl(dt.Rows(i).Item("CurrCurrencyEXPMgn")) * 100
                        .TotMgnFNO = CDbl(dt.Rows(i).Item("TotMgnFNO")) * 100
                        .ShortSelling = CDbl(dt.Rows(i).Item("ShortSell")) * 100
                        .NetFundMgn = CDbl(dt.Rows(i).Item("NetFundMargin")) * 100
                        .ACatAHC = CDbl(dt.Rows(i).Item("ACatAHC")) * 100
                        .NetMgnCatA = CDbl(dt.Rows(i).Item("NetMarginCatA")) * 100
                        .NetMgnPerCatA = CDbl(dt.Rows(i).Item("MarginPercentACat")) * 100
                        .ZCat = CDbl(dt.Rows(i).Item("ZCat")) * 100
                        .TotStockVal = CDbl(dt.Rows(i).Item("TotalStockValuation")) * 100
                        .NetMarginAZCat = CDbl(dt.Rows(i).Item("NetMarginAZCat")) * 100
                        .MarginPercentAZCat = CDbl(dt.Rows(i).Item("MarginPercentAZCat")) * 100
                        ' FundsClearing is filled from the ChequesRecd column.
                        .FundsClearing = CDbl(dt.Rows(i).Item("ChequesRecd")) * 100
                        .PayoutShortACat = CDbl(dt.Rows(i).Item("PayoutShortACat")) * 100
                        .PayoutShortACatAHC = CDbl(dt.Rows(i).Item("PayoutShortACatAHC")) * 100
                        .CorpActACat = CDbl(dt.Rows(i).Item("CorpActACat")) * 100
                        .CorpActACatAHC = CDbl(dt.Rows(i).Item("CorpActACatAHC")) * 100
                        .FundsReqFor50 = CDbl(dt.Rows(i).Item("FundsReqFor50")) * 100
                        .StockReqFor50ACat = CDbl(dt.Rows(i).Item("StockReqFor50ACat")) * 100
                        .StockReqFor50ZCat = CDbl(dt.Rows(i).Item("StockReqFor50ZCat")) * 100
                        .FutureMarginreleased = CDbl(dt.Rows(i).Item("FutureMarginreleased")) * 100
                        .RMName = dt.Rows(i).Item("RMName").ToString.Trim
                        .Remarks = dt.Rows(i).Item("Remarks").ToString.Trim
                        .OptionValue = CDbl(dt.Rows(i).Item("OptionValue")) * 100
                        .OptionPerCent = CDbl(dt.Rows(i).Item("OptionPer")) * 100
                    End With
                    ' Uses the same intermediate-send rule as the FNO handler, with 100 in place
                    ' of 50, so a full final batch waits for the Pktcount 0 send after the loop.
                    If (i + 1) Mod 100 = 0 Then
                        If i <> dt.rows.count - 1 Then
                            SBRRes.Pktcount = SBRRes.Pktcount - 1
                            SendData2Clients(SBRRes, MessageCodes.INT_ReqLanviraM2M, SocketID)
                            SBRRes.AlmM2MData = New stAlmM2MData(99) {}
                        End If
                    End If
                Next
                SBRRes.Pktcount = 0
                SendData2Clients(SBRRes, MessageCodes.INT_ReqLanviraM2M, SocketID)
            Else
                SendErrorMsg(SocketID, por.Msg, Msgcd, oRequest.Seg)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, por.Msg, Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Reuses the M2M response structure and the batch size of 100 for the BOD margin report,
    ''' filling a different subset of fields. Fields not assigned here stay at their defaults in
    ''' every record.
    ''' </summary>
    Public Sub ProcessAlmBODMarginRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim por As New FuncResponse
        Try
            Dim oRequest As New ClientPosnRequest
            oRequest = Bytes2Struct(Bytes2Process, oRequest.GetType)
            por = g_oBusLogic.GetLanviraBODMArginReport(oRequest)
            If por.bStatus Then
                Dim dt As New DataTable
                dt = por.oRetObject
                Dim SBRRes As New stAlmM2MResponse
                SBRRes.AlmM2MData = New stAlmM2MData(99) {}
                SBRRes.Pktcount = Math.Ceiling(dt.Rows.Count / 100)
                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim Row As Integer = i Mod 100
                    With SBRRes.AlmM2MData(Row)
                        .ClientCode = dt.Rows(i).Item("ClientCode").ToString.Trim
                        .ClientName = dt.Rows(i).Item("ClientName").ToString.Trim
                        .BranchID = dt.Rows(i).Item("BranchId").ToString.Trim
                        .LedBal = CDbl(dt.Rows(i).Item("LedBal")) * 100
                        .Cheque = CDbl(dt.Rows(i).Item("Cheque")) * 100
                        .FNOMargin = CDbl(dt.Rows(i).Item("FNOMargin")) * 100
                        .ShortSell = CDbl(dt.Rows(i).Item("ShortSell")) * 100
                        .GrossBalance = CDbl(dt.Rows(i).Item("GrossBalance")) * 100
                        .ACat = CDbl(dt.Rows(i).Item("ACat")) * 100
                        .ACatAHC = CDbl(dt.Rows(i).Item("ACatAHC")) * 100
                        .NetMargin = CDbl(dt.Rows(i).Item("NetMargin")) * 100
                        .MarginPerc = CDbl(dt.Rows(i).Item("MarginPerc")) * 100
                        .ZCat = CDbl(dt.Rows(i).Item("ZCat")) * 100
                        .OptionDrCr = CDbl(dt.Rows(i).Item("OptionDrCr")) * 100
                        .LiquidateValue = CDbl(dt.Rows(i).Item("LiquidateValue")) * 100
                        .SPANMargin = CDbl(dt.Rows(i).Item("SPANMargin")) * 100
                        .OnlineClients = CDbl(dt.Rows(i).Item("OnlineClients")) * 100
                    End With
                    If (i + 1) Mod 100 = 0 Then
                        If i <> dt.rows.count - 1 Then
                            SBRRes.Pktcount = SBRRes.Pktcount - 1
                            SendData2Clients(SBRRes, MessageCodes.INT_ReqLanviraBODMargin, SocketID)
                            SBRRes.AlmM2MData = New stAlmM2MData(99) {}
                        End If
                    End If
                Next
                SBRRes.Pktcount = 0
                SendData2Clients(SBRRes, MessageCodes.INT_ReqLanviraBODMargin, SocketID)
            Else
                ' On failure the request's Seg is sent with the error, as in the other two
                ' handlers that decode a request.
                SendErrorMsg(SocketID, por.Msg, Msgcd, oRequest.Seg)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, por.Msg, Msgcd)
        End Try
    End Sub


    ''' <summary>
    ''' Does not decode Bytes2Process because the report call takes no request, so the incoming
    ''' bytes have no effect on the result. Output uses the M2M structure in batches of 100 under
    ''' INT_ReqLanviraCashFNO.
    ''' </summary>
    Public Sub ProcessAlmCashFNORequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim por As New FuncResponse
        Try
            por = mdlCommon.g_oBusLogic.GetLanviraCashFNNOReport
            If por.bStatus Then
                Dim dt As New DataTable
                dt = por.oRetObject
                Dim SBRRes As New stAlmM2MResponse
                SBRRes.AlmM2MData = New stAlmM2MData(99) {}
                SBRRes.Pktcount = Math.Ceiling(dt.Rows.Count / 100)
                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim Row As Integer = i Mod 100
                    With SBRRes.AlmM2MData(Row)
                        .ClientCode = dt.Rows(i).Item("ClientCode").ToString.Trim
                        .ClientName = dt.Rows(i).Item("ClientName").ToString.Trim
                        .LedBal = CDbl(dt.Rows(i).Item("LedBal")) * 100
                        .Cheque = CDbl(dt.Rows(i).Item("Cheque")) * 100
                        .DayLedger = CDbl(dt.Rows(i).Item("DayLedger")) * 100
                        .Collateral = CDbl(dt.Rows(i).Item("Collateral")) * 100
                        .NetBuy = CDbl(dt.Rows(i).Item("NetBuy")) * 100
                        .NetSell = CDbl(dt.Rows(i).Item("NetSell")) * 100
                        .ShortSell = CDbl(dt.Rows(i).Item("ShortSell")) * 100
                        .NetBuySell = CDbl(dt.Rows(i).Item("NetBuySell")) * 100
                        .OptionDrCr = CDbl(dt.Rows(i).Item("OptionDrCr")) * 100
                        .TotalSpan = CDbl(dt.Rows(i).Item("TotalSpan")) * 100
                        .TotalExposure = CDbl(dt.Rows(i).Item("TotalExposure")) * 100
                        .TotalMgn = CDbl(dt.Rows(i).Item("TotalMgn")) * 100
                        .CashM2M = CDbl(dt.Rows(i).Item("CashM2M")) * 100
                        .FNOM2M = CDbl(dt.Rows(i).Item("FNOM2M")) * 100
                        .TotalM2M = CDbl(dt.Rows(i).Item("TotalM2M")) * 100
                        .M2MPerC = CDbl(dt.Rows(i).Item("M2MPerC")) * 100
                        .Shortage = CDbl(dt.Rows(i).Item("Shortage")) * 100
                    End With
                    If (i + 1) Mod 100 = 0 Then
                        If i <> dt.rows.count - 1 Then
                            SBRRes.Pktcount = SBRRes.Pktcount - 1
                            SendData2Clients(SBRRes, MessageCodes.INT_ReqLanviraCashFNO, SocketID)
                            SBRRes.AlmM2MData = New stAlmM2MData(99) {}
                        End If
                    End If
                Next
                SBRRes.Pktcount = 0
                SendData2Clients(SBRRes, MessageCodes.INT_ReqLanviraCashFNO, SocketID)
            Else
                ' No Seg is available here because no request was decoded, so the error goes out
                ' with only the message and the code.
                SendErrorMsg(SocketID, por.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, por.Msg, Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Like the Cash FNO handler, this one ignores the incoming bytes and streams a report built
    ''' without parameters, in batches of 100.
    ''' </summary>
    Public Sub ProcessAlmConsolidateRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim por As New FuncResponse
        Try
            por = mdlCommon.g_oBusLogic.GetLanviraConsolidateReport
            If por.bStatus Then
                Dim dt As New DataTable
                dt = por.oRetObject
                Dim SBRRes As New stAlmM2MResponse
                SBRRes.AlmM2MData = New stAlmM2MData(99) {}
                SBRRes.Pktcount = Math.Ceiling(dt.Rows.Count / 100)
                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim Row As Integer = i Mod 100
                    With SBRRes.AlmM2MData(Row)
                        .ClientCode = dt.Rows(i).Item("ClientCode").ToString.Trim
                        .BranchID = dt.Rows(i).Item("BranchID").ToString.Trim
                        ' Columns are renamed on the way: BODLedger fills LedBal, UpdatedLedger
                        ' fills DayLedger and OptM2MPerC fills OptionPerCent.
                        .LedBal = CDbl(dt.Rows(i).Item("BODLedger")) * 100
                        .DayLedger = CDbl(dt.Rows(i).Item("UpdatedLedger")) * 100
                        .CashM2M = CDbl(dt.Rows(i).Item("CashM2M")) * 100
                        .FNOM2M = CDbl(dt.Rows(i).Item("FNOM2M")) * 100
                        .CurrM2M = CDbl(dt.Rows(i).Item("CURRM2M")) * 100
                        .Collateral = CDbl(dt.Rows(i).Item("Collateral")) * 100
                        .OptionDrCr = CDbl(dt.Rows(i).Item("OptionDrCr")) * 100
                        .M2MPerC = CDbl(dt.Rows(i).Item("M2MPerC")) * 100
                        .ZCat = CDbl(dt.Rows(i).Item("ZCat")) * 100
                        .OptionValue = CDbl(dt.Rows(i).Item("OptionValue")) * 100
                        .OptionPerCent = CDbl(dt.Rows(i).Item("OptM2MPerC")) * 100
                    End With
                    ' Uses the same batching rule as the other handlers: intermediate packets go
                    ' out only when more rows follow.
                    If (i + 1) Mod 100 = 0 Then
                        If i <> dt.rows.count - 1 Then
                            SBRRes.Pktcount = SBRRes.Pktcount - 1
                            SendData2Clients(SBRRes, MessageCodes.INT_ReqLanviraConsolidate, SocketID)
                            SBRRes.AlmM2MData = New stAlmM2MData(99) {}
                        End If
                    End If
                Next
                SBRRes.Pktcount = 0
                SendData2Clients(SBRRes, MessageCodes.INT_ReqLanviraConsolidate, SocketID)
            Else
                SendErrorMsg(SocketID, por.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, por.Msg, Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Streams the FNO shortage data in batches of 100 under INT_ReqLanviraShortage. Like the two
    ''' handlers above, it ignores the incoming bytes.
    ''' </summary>
    Public Sub ProcessAlmFNOShortageRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim por As New FuncResponse
        Try
            por = g_oBusLogic.GetFNOShortageData
            If por.bStatus Then
                Dim dt As New DataTable
                dt = por.oRetObject
                Dim SBRRes As New stAlmM2MResponse
                SBRRes.AlmM2MData = New stAlmM2MData(99) {}

                SBRRes.Pktcount = Math.Ceiling(dt.Rows.Count / 100)
                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim Row As Integer = i Mod 100
                    With SBRRes.AlmM2MData(Row)
                        .ClientCode = dt.Rows(i).Item("ClientCode").ToString.Trim
                        .BranchID = dt.Rows(i).Item("BranchID").ToString.Trim
                        .CustType = dt.Rows(i).Item("CustType").ToString.Trim
                        .LedBal = CDbl(dt.Rows(i).Item("BODLedger")) * 100
                        .DayLedger = CDbl(dt.Rows(i).Item("UpdatedLedger")) * 100
                        .CashM2M = CDbl(dt.Rows(i).Item("CashM2M")) * 100
                        .FNOM2M = CDbl(dt.Rows(i).Item("FNOM2M")) * 100
                        .Collateral = CDbl(dt.Rows(i).Item("Collateral")) * 100
                        .OptionDrCr = CDbl(dt.Rows(i).Item("OptionDrCr")) * 100
                        .TotalSpan = CDbl(dt.Rows(i).Item("TotalSPAN")) * 100
                        .TotalExposure = CDbl(dt.Rows(i).Item("TotalExposure")) * 100
                        .TotalMgn = CDbl(dt.Rows(i).Item("TotalMgn")) * 100
                        ' The two shortage columns are carried in ShortSell and ShortSelling, and
                        ' ChequesRecd is carried in FundsClearing, so a reader of this message
                        ' takes those values from these fields.
                        .ShortSell = CDbl(dt.Rows(i).Item("FNOShortageS")) * 100
                        .ShortSelling = CDbl(dt.Rows(i).Item("FNOShortageSE")) * 100
                        .FundsClearing = CDbl(dt.Rows(i).Item("ChequesRecd")) * 100
                        .MarginPerc = CDbl(dt.Rows(i).Item("MarginPerc")) * 100
                        .RMName = dt.Rows(i).Item("RMName").ToString.Trim
                    End With
                    If (i + 1) Mod 100 = 0 Then
                        If i <> dt.rows.count - 1 Then
                            SBRRes.Pktcount = SBRRes.Pktcount - 1
                            SendData2Clients(SBRRes, MessageCodes.INT_ReqLanviraShortage, SocketID)
                            SBRRes.AlmM2MData = New stAlmM2MData(99) {}
                        End If
                    End If
                Next
                ' As in every handler, the closing packet with Pktcount 0 goes out even when the
                ' table is empty.
                SBRRes.Pktcount = 0
                SendData2Clients(SBRRes, MessageCodes.INT_ReqLanviraShortage, SocketID)
            Else
                SendErrorMsg(SocketID, por.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, por.Msg, Msgcd)
        End Try
    End Sub

End Module
