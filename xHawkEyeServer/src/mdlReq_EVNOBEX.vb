Imports ClassLibrary.mdlCommon
Imports ClientServer.mdlCommon
Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeStructures.clsAppConst
''' <summary>
''' Answers report requests from a socket client. ProcessBytesResEVNOBEX routes each message code to
''' a handler. The handler converts the request bytes into a request structure, runs one query
''' through the business layer and streams the rows back in fixed-size packets. Most handlers share
''' one framing: rows fill an array of 40, 50 or 120 slots at index Mod size, each full packet goes
''' out with a Pktcount that counts down, and a final packet always carries Pktcount 0.
''' ProcessMarginShortfallNewRequest frames its stream with Recs and SendComp instead, and fills its
''' entries through PopulateStructfromDr_MarginShortfall. Failures are logged with ErrorLog and
''' reported as error messages on the same socket.
''' </summary>
Module mdlReq_EVNOBEX
    ''' <summary>
    ''' Routes one received message by its code. Every handler gets the same byte buffer, socket and
    ''' code. The handlers that take an sType argument are always given 3 here, which is the value
    ''' the cash handler needs before it sends anything. The result is set by assigning to the
    ''' function name and is returned when the function ends.
    ''' </summary>
    Public Function ProcessBytesResEVNOBEX(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes) As Boolean
        ' Every recognised code returns True; only an unknown code returns False. Each handler
        ' catches its own exceptions, so a report that failed inside its handler still returns
        ' True here. The value also stays True when the Catch below runs.
        ProcessBytesResEVNOBEX = True
        Try
            Select Case Msgcd
                Case MessageCodes.REQ_EVNOBEX_NSEFNO
                    ProcessEVNOBEXNseFNODataRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.REQ_EVNOBEX_NSECASH
                    ' The 3 passed here is what lets ProcessEVNOBEXNseCashDataRequest send its
                    ' packets.
                    ProcessEVNOBEXNseCashDataRequest(BytesRes, SocketID, 3, Msgcd)
                Case MessageCodes.REQ_EVNOBEX_CURRENCY
                    ' Unlike most handlers, the currency report sends a fixed text from its Catch
                    ' rather than the business layer's message.
                    ProcessCurrencyCombinedReport(BytesRes, SocketID, Msgcd)
                Case MessageCodes.REQ_EVNOBEX_NSECOMBINED
                    ProcessEVNOBEXNseCombinedDataRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.REQ_EVNOBEX_MCX
                    ProcessBPTMCXDataRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.REQ_VEN_MARGIN_SHORTFALL
                    ProcessVenMarginShortfallRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.REQ_EVNOBEX_MAPPED_CLIENTS
                    ' The mapped clients handler answers in the MCX response layout, with only
                    ' EntityID filled.
                    ProcessMappedClientsRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.REQ_MARGIN_SHORTFALL_NEW
                    ' This code goes to ProcessMarginShortfallNewRequest, which frames with Recs
                    ' and SendComp. ProcessMarginShortfallNewRequest1, which counts down like the
                    ' other handlers, is not reached from here.
                    ProcessMarginShortfallNewRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.REQ_EVNOBEX_NCDEX
                    ProcessBPTNCDEXDataRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.REQ_EVNOBEX_POSDET
                    ProcessEVNOBEXPosnDetailsRequest(BytesRes, SocketID, 3, Msgcd)
                Case MessageCodes.REQ_EVNOBEX_SETTLEMENT
                    ProcessEVNOBEXTradedClientDetailsRequest(BytesRes, SocketID, 3, Msgcd)
                Case MessageCodes.REQ_EVNOBEX_RMS_REPORT
                    ProcessBPTRMSReportRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.REQ_EVNOBEX_DEALER
                    ProcessDealerMasterRequest(BytesRes, SocketID, 3, Msgcd)
                Case MessageCodes.REQ_EVNOBEX_SALESPERSON
                    ProcessSalesPersonMasterRequest(BytesRes, SocketID, 3, Msgcd)
                Case Else
                    ' An unknown code sends nothing to the socket. The caller only sees False and
                    ' must decide what to tell the client.
                    ProcessBytesResEVNOBEX = False
            End Select
        Catch ex As Exception
            ' Only exceptions raised by the dispatch itself land here. Errors inside a handler are
            ' logged and reported to the socket by that handler.
            ErrorLog(ex)
            ' The error goes out under the received code, so the client can match it to its
            ' request.
            SendErrorMsg(SocketID, "Failed to Process 'ProcessBytesResEVNOBEX'", Msgcd)
        End Try
    End Function
    ''' <summary>
    ''' Streams the "F" variant of the shared report to one socket. Each row becomes an entry in a
    ''' 40-slot NFNOSegment array, and packets are tagged REQ_EVNOBEX_NSEFNO. Most handlers below
    ''' copy this skeleton and differ only in the query, the entry fields, the packet size and the
    ''' message code.
    ''' </summary>
    Public Sub ProcessEVNOBEXNseFNODataRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim DataRes As New ClassLibrary.mdlStructure.FuncResponse
        Dim sRequest As New stEVNOBEXDataRequest
        Dim Data As DataTable
        Dim sResponse As stNFNOSegResponse
        Dim index As Integer
        Dim PktNo As Integer
        Try
            ' An exception while converting the buffer reaches the Catch before any packet is
            ' built, so the socket gets only an error message.
            sRequest = CType(Bytes2Struct(Bytes2Process, sRequest.GetType()), stEVNOBEXDataRequest)
            ' "F" picks the variant of the shared report query. The Cash and Combined handlers
            ' make the same call with "C" and "CF".
            DataRes = g_oBusLogic.GetEVNOBEXReportData(sRequest, "F")
            ' When the query fails, no data packet is sent. The socket receives only the business
            ' layer's message through SendErrorMsg.
            If DataRes.bStatus = True Then
                ' A result object that is not a DataTable makes CType throw. A Nothing result
                ' leaves Data as Nothing, and the Rows access just below then throws. Either way
                ' the Catch runs and no packet is sent.
                Data = CType(DataRes.oRetObject, DataTable)
                sResponse = New stNFNOSegResponse
                ' Each packet holds 40 entries (bounds 0 to 39). This bound, the Mod 40 slot
                ' index, the Mod 40 flush test and the Ceiling divisor must stay equal. Otherwise
                ' rows are overwritten or skipped, or the countdown no longer ends at the right
                ' packet.
                ReDim sResponse.NFNOSegment(39)
                ' Pktcount starts at the number of packets needed, ceil(rows / 40). It is lowered
                ' by one before each full packet sent inside the loop, so it counts down, and the
                ' last packet always goes out with 0. Example: 95 rows give ceil(2.375) = 3, so
                ' rows 1-40 go out with 2, rows 41-80 with 1 and rows 81-95 with 0. With 80 rows
                ' the count starts at 2, rows 1-40 go out with 1 and rows 41-80 go out as the
                ' final packet with 0. With no rows the count is 0, the loop never runs, and one
                ' packet of default entries is sent with 0.
                sResponse.Pktcount = Math.Ceiling(Data.Rows.Count / 40)
                For index = 0 To Data.Rows.Count - 1
                    ' This is the slot within the current packet; e.g. index 40 (row 41) lands in
                    ' slot 0 of the second packet.
                    PktNo = index Mod 40
                    ' All writes inside this block go to slot PktNo of the packet being filled, so
                    ' the same 40 slots are reused for every packet.
                    With sResponse.NFNOSegment(PktNo)
                        ' Columns are read by name, and a name missing from the result makes the
                        ' row indexer throw ArgumentException, which ends the report in the Catch.
                        ' FamilyCode is filled from the FamilyName column here.
                        .BranchName = Data.Rows(index)("BranchName").ToString.Trim
                        .FamilyCode = Data.Rows(index)("FamilyName").ToString.Trim
                        .ClientCode = Data.Rows(index)("ClientCode").ToString.Trim
                        .ClientName = Data.Rows(index)("ClientName").ToString.Trim
                        ' Amounts are sent multiplied by 100, e.g. a ledger of 1234.56 goes out as
                        ' 123456. CDbl throws on a DBNull cell, so one null amount ends the report
                        ' in the Catch, and packets already sent stay sent. ToString on DBNull
                        ' gives an empty string, so null text columns do not throw.
                        .FNOLedBal = CDbl(Data.Rows(index)("Ledger")) * 100
                        .CollValue = CDbl(Data.Rows(index)("CollValue")) * 100
                        .Expenses = CDbl(Data.Rows(index)("Expenses")) * 100
                        .Exposure = CDbl(Data.Rows(index)("Exposure")) * 100
                        ' This field and its column have different names; FinalCashReq is filled
                        ' from NPA.
                        .FinalCashReq = CDbl(Data.Rows(index)("NPA")) * 100
                        .FinalCollReq = CDbl(Data.Rows(index)("FinalCollReq")) * 100
                        .FinalLedgerBal = CDbl(Data.Rows(index)("FinalLedgerBal")) * 100
                        .FNObkdPL = CDbl(Data.Rows(index)("FNOBooked")) * 100
                        .FNOM2M = CDbl(Data.Rows(index)("FNOM2M")) * 100
                        .FNOM2MbkdPL = CDbl(Data.Rows(index)("FNOM2MBkdPL")) * 100
                        .IncrDecMargin = CDbl(Data.Rows(index)("IncrDecMargin")) * 100
                        .OptionM2M = CDbl(Data.Rows(index)("OptionM2M")) * 100
                        .pExposure = CDbl(Data.Rows(index)("PExposure")) * 100
                        .PremiumDrCr = CDbl(Data.Rows(index)("PremiumDrCr")) * 100
                        .Pspan = CDbl(Data.Rows(index)("PSpan")) * 100
                        .pTotalreq = CDbl(Data.Rows(index)("PTotalReq")) * 100
                        .ReqCash = CDbl(Data.Rows(index)("ReqCash")) * 100
                        .ReqColl = CDbl(Data.Rows(index)("ReqColl")) * 100
                        .Span = CDbl(Data.Rows(index)("Span")) * 100
                        .TotalReq = CDbl(Data.Rows(index)("totalReq")) * 100
                        ' Category is text, so a null cell becomes an empty string rather than an
                        ' error.
                        .Category = Data.Rows(index)("Category").ToString.Trim
                    End With
                    If (index + 1) Mod 40 = 0 Then
                        ' A block that ends on the last row is not sent here. It goes out through
                        ' the send after the loop, with Pktcount 0. Without this check, a row
                        ' count that is an exact multiple of 40 would send its last block here and
                        ' then an empty packet after the loop, so two packets would carry Pktcount
                        ' 0.
                        If index <> Data.Rows.Count - 1 Then
                            sResponse.Pktcount -= 1
                            ' Data packets carry the fixed REQ_EVNOBEX_NSEFNO code, while error
                            ' messages use the Msgcd argument. Through the dispatcher the two are
                            ' equal.
                            SendData2Clients(sResponse, MessageCodes.REQ_EVNOBEX_NSEFNO, SocketID)
                            ' ReDim without Preserve gives a fresh array of default entries. Rows
                            ' from the packet just sent therefore cannot show up in the unused
                            ' slots of a shorter final packet.
                            ReDim sResponse.NFNOSegment(39)
                        End If
                    End If
                Next
                ' This marks the end of the stream whatever the countdown reached. The array still
                ' holds the rows after the last full packet sent in the loop, from 1 to 40 of
                ' them, or only default entries when there were no rows.
                sResponse.Pktcount = 0
                ' This send runs even when the loop sent nothing, so every successful query yields
                ' at least one packet. A client can therefore rely on seeing Pktcount 0.
                SendData2Clients(sResponse, MessageCodes.REQ_EVNOBEX_NSEFNO, SocketID)
            Else
                ' The text sent is whatever Msg the business layer put in its failed response.
                SendErrorMsg(SocketID, DataRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' DataRes was created with New, so it is not Nothing here even when the exception came
            ' from Bytes2Struct before the fetch. Msg then holds whatever a new FuncResponse
            ' starts with.
            SendErrorMsg(SocketID, DataRes.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams the "C" variant of the shared report in the same 40-entry countdown packets as the
    ''' F&amp;O handler, tagged REQ_EVNOBEX_NSECASH. The sType argument decides whether packets are
    ''' actually sent.
    ''' </summary>
    Public Sub ProcessEVNOBEXNseCashDataRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sType As Integer, ByVal Msgcd As MessageCodes)
        Dim DataRes As New ClassLibrary.mdlStructure.FuncResponse
        Dim sRequest As New stEVNOBEXDataRequest
        Dim Data As DataTable
        Dim sResponse As stNFNOSegResponse
        Dim index As Integer
        Dim PktNo As Integer
        Try
            sRequest = CType(Bytes2Struct(Bytes2Process, sRequest.GetType()), stEVNOBEXDataRequest)
            ' Same request structure and query method as the F&O and Combined handlers. Only the
            ' variant letter changes which rows and columns come back.
            DataRes = g_oBusLogic.GetEVNOBEXReportData(sRequest, "C")
            If DataRes.bStatus = True Then
                Data = CType(DataRes.oRetObject, DataTable)
                sResponse = New stNFNOSegResponse
                ReDim sResponse.NFNOSegment(39)
                ' Dividing with / gives a Double, so Math.Ceiling rounds partial blocks up. With
                ' integer division \ a partial last block would not be counted: 95 rows would give
                ' 2 instead of 3.
                sResponse.Pktcount = Math.Ceiling(Data.Rows.Count / 40)
                For index = 0 To Data.Rows.Count - 1
                    PktNo = index Mod 40
                    With sResponse.NFNOSegment(PktNo)

                        .BranchName = Data.Rows(index)("BranchName").ToString.Trim
                        .FamilyCode = Data.Rows(index)("FamilyName").ToString.Trim
                        .ClientCode = Data.Rows(index)("ClientCode").ToString.Trim
                        .ClientName = Data.Rows(index)("ClientName").ToString.Trim
                        ' Cash columns have their own names, so LedBal fills CashLedBal here,
                        ' while the F&O handler fills FNOLedBal from Ledger.
                        .CashLedBal = CDbl(Data.Rows(index)("LedBal")) * 100
                        .Holding = CDbl(Data.Rows(index)("Holding")) * 100
                        .Expenses = CDbl(Data.Rows(index)("Expenses")) * 100
                        ' Exposure is filled from TodayExposure in this report.
                        .Exposure = CDbl(Data.Rows(index)("TodayExposure")) * 100
                        .FinalLedgerBal = CDbl(Data.Rows(index)("FinalLedBal")) * 100
                        ' IncrDecMargin comes from the IncrementalMargin column, and PRisk and
                        ' ActRisk below come from ProjectedRisk and ActualRisk.
                        .IncrDecMargin = CDbl(Data.Rows(index)("IncrementalMargin")) * 100
                        .PRisk = CDbl(Data.Rows(index)("ProjectedRisk")) * 100
                        .ActRisk = CDbl(Data.Rows(index)("ActualRisk")) * 100
                        ' Span and TotalReq carry PMargin and TotalMargin in this report.
                        .Span = CDbl(Data.Rows(index)("PMargin")) * 100
                        .TotalReq = CDbl(Data.Rows(index)("TotalMargin")) * 100
                        .Category = Data.Rows(index)("Category").ToString.Trim

                    End With
                    If (index + 1) Mod 40 = 0 Then
                        If index <> Data.Rows.Count - 1 Then
                            sResponse.Pktcount -= 1
                            ' Packets reach the socket only when sType is 3, and the dispatcher
                            ' always passes 3. With any other value the rows are still built and
                            ' the countdown still runs, but nothing is sent.
                            If sType = 3 Then
                                ' The cash stream uses its own REQ_EVNOBEX_NSECASH tag regardless
                                ' of the Msgcd received.
                                SendData2Clients(sResponse, MessageCodes.REQ_EVNOBEX_NSECASH, SocketID)
                            End If
                            ReDim sResponse.NFNOSegment(39)
                        End If
                    End If
                Next
                sResponse.Pktcount = 0
                If sType = 3 Then
                    SendData2Clients(sResponse, MessageCodes.REQ_EVNOBEX_NSECASH, SocketID)
                End If
            Else
                ' A failed query is reported even when sType is not 3. Only data packets depend on
                ' sType.
                SendErrorMsg(SocketID, DataRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, DataRes.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams the "CF" variant, which merges cash and F&amp;O figures, in 40-entry countdown
    ''' packets tagged REQ_EVNOBEX_NSECOMBINED. Some columns are optional and are checked with
    ''' IndexOf before they are read.
    ''' </summary>
    Public Sub ProcessEVNOBEXNseCombinedDataRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim DataRes As New ClassLibrary.mdlStructure.FuncResponse
        Dim sRequest As New stEVNOBEXDataRequest
        Dim Data As DataTable
        Dim sResponse As stNFNOSegResponse
        Dim index As Integer
        Dim PktNo As Integer
        Try
            sRequest = CType(Bytes2Struct(Bytes2Process, sRequest.GetType()), stEVNOBEXDataRequest)
            ' The "CF" result has a wider column set than "F" or "C", so more fields of the shared
            ' layout are filled here.
            DataRes = g_oBusLogic.GetEVNOBEXReportData(sRequest, "CF")
            If DataRes.bStatus = True Then
                Data = CType(DataRes.oRetObject, DataTable)
                sResponse = New stNFNOSegResponse
                ReDim sResponse.NFNOSegment(39)
                sResponse.Pktcount = Math.Ceiling(Data.Rows.Count / 40)
                For index = 0 To Data.Rows.Count - 1
                    PktNo = index Mod 40
                    With sResponse.NFNOSegment(PktNo)

                        ' BranchName, ClientCode, ClientName, Category and all unchecked numeric
                        ' columns must be present in the "CF" result.
                        .BranchName = Data.Rows(index)("BranchName").ToString.Trim
                        ' Columns checked with IndexOf may be absent from the result; when one is
                        ' missing, its field keeps its default. Columns read without the check
                        ' must exist, or the read throws and the Catch ends the report.
                        If Data.Columns.IndexOf("BranchCode") <> -1 Then .BranchCode = Data.Rows(index)("BranchCode").ToString.Trim
                        If Data.Columns.IndexOf("GroupCode") <> -1 Then .GroupCode = Data.Rows(index)("GroupCode").ToString.Trim
                        If Data.Columns.IndexOf("RMCode") <> -1 Then .RMCode = Data.Rows(index)("RMCode").ToString.Trim
                        ' FamilyCode is filled from a FamilyCode column here, while the F&O and
                        ' Cash reports fill it from FamilyName.
                        If Data.Columns.IndexOf("FamilyCode") <> -1 Then .FamilyCode = Data.Rows(index)("FamilyCode").ToString.Trim
                        .ClientCode = Data.Rows(index)("ClientCode").ToString.Trim
                        .ClientName = Data.Rows(index)("ClientName").ToString.Trim
                        .Category = Data.Rows(index)("Category").ToString.Trim
                        ' The cash and F&O ledgers go into separate fields, and the total goes
                        ' into Ledger below from TotalLedBal.
                        .CashLedBal = CDbl(Data.Rows(index)("CashLedBal")) * 100
                        .FNOLedBal = CDbl(Data.Rows(index)("FNOLedBal")) * 100
                        .Ledger = CDbl(Data.Rows(index)("TotalLedBal")) * 100
                        .CashHolding = CDbl(Data.Rows(index)("CashHolding")) * 100
                        ' CollValue carries the Collateral column, and Holding below carries
                        ' TotalHolding.
                        .CollValue = CDbl(Data.Rows(index)("Collateral")) * 100
                        .Holding = CDbl(Data.Rows(index)("TotalHolding")) * 100
                        ' In this report several fields of the shared layout carry columns with
                        ' other names. FNObkdPL carries CurrCashExposure, pTotalreq
                        ' TotalCurrExposure, FNOM2MbkdPL AvailableMgn and ReqColl CollectionValue.
                        ' Below, pExposure carries DeliverySellVal when that column is present.
                        .FNObkdPL = CDbl(Data.Rows(index)("CurrCashExposure")) * 100
                        .FNOM2M = CDbl(Data.Rows(index)("FNOM2M")) * 100
                        .pTotalreq = CDbl(Data.Rows(index)("TotalCurrExposure")) * 100
                        ' Span and Exposure carry the currency SPAN and exposure margins in this
                        ' report.
                        .Span = CDbl(Data.Rows(index)("CurrSpanMgn")) * 100
                        .Exposure = CDbl(Data.Rows(index)("CurrExposureMgn")) * 100
                        .TotalReq = CDbl(Data.Rows(index)("TotalMgn")) * 100
                        .PremiumDrCr = CDbl(Data.Rows(index)("PremiumDrCr")) * 100
                        .OptionM2M = CDbl(Data.Rows(index)("OptionM2M")) * 100
                        .Expenses = CDbl(Data.Rows(index)("Expenses")) * 100
                        .FinalLedgerBal = CDbl(Data.Rows(index)("FinalLedBal")) * 100
                        .ActRisk = CDbl(Data.Rows(index)("ActualRisk")) * 100
                        .PRisk = CDbl(Data.Rows(index)("ProjectedRisk")) * 100
                        .ReqColl = CDbl(Data.Rows(index)("CollectionValue")) * 100
                        ' UnClrChq, BODRMSLmt and DPHolding are required here and appear in none
                        ' of the other NFNO reports in this module.
                        .UnClrChq = CDbl(Data.Rows(index)("UnclearChq")) * 100
                        .BODRMSLmt = CDbl(Data.Rows(index)("BODRMSLmt")) * 100
                        .DPHolding = CDbl(Data.Rows(index)("DPHolding")) * 100
                        .IncrDecMargin = CDbl(Data.Rows(index)("IncrDecMargin")) * 100
                        .FNOM2MbkdPL = CDbl(Data.Rows(index)("AvailableMgn")) * 100
                        ' The IndexOf checks guard only against a missing column. A column that
                        ' exists but holds DBNull in some row still makes CDbl throw and ends the
                        ' report.
                        If Data.Columns.IndexOf("DeliverySellVal") <> -1 Then .pExposure = CDbl(Data.Rows(index)("DeliverySellVal")) * 100
                        If Data.Columns.IndexOf("CashMTM") <> -1 Then .CashMTM = CDbl(Data.Rows(index)("CashMTM")) * 100
                        If Data.Columns.IndexOf("Adjst") <> -1 Then .Adjst = CDbl(Data.Rows(index)("Adjst")) * 100
                        If Data.Columns.IndexOf("NBFCLedger") <> -1 Then .NBFCLedger = CDbl(Data.Rows(index)("NBFCLedger")) * 100
                        If Data.Columns.IndexOf("NBFCCollateral") <> -1 Then .NBFCColl = CDbl(Data.Rows(index)("NBFCCollateral")) * 100
                        If Data.Columns.IndexOf("DebitGreater5Days") <> -1 Then .GreaterDebit = CDbl(Data.Rows(index)("DebitGreater5Days")) * 100
                        If Data.Columns.IndexOf("TotalHoldingAHC") <> -1 Then .TotHoldingAHC = CDbl(Data.Rows(index)("TotalHoldingAHC")) * 100
                        If Data.Columns.IndexOf("MTFLedger") <> -1 Then .MTFLedger = CDbl(Data.Rows(index)("MTFLedger")) * 100
                        If Data.Columns.IndexOf("MTFHolding") <> -1 Then .MTFHolding = CDbl(Data.Rows(index)("MTFHolding")) * 100
                        If Data.Columns.IndexOf("MTFHoldingAHC") <> -1 Then .MTFHoldingAHC = CDbl(Data.Rows(index)("MTFHoldingAHC")) * 100

                    End With
                    If (index + 1) Mod 40 = 0 Then
                        If index <> Data.Rows.Count - 1 Then
                            sResponse.Pktcount -= 1
                            ' Full packets go out with the REQ_EVNOBEX_NSECOMBINED tag, and each
                            ' one is followed by a fresh 40-slot array.
                            SendData2Clients(sResponse, MessageCodes.REQ_EVNOBEX_NSECOMBINED, SocketID)
                            ReDim sResponse.NFNOSegment(39)
                        End If
                    End If
                Next
                sResponse.Pktcount = 0
                SendData2Clients(sResponse, MessageCodes.REQ_EVNOBEX_NSECOMBINED, SocketID)
            Else
                SendErrorMsg(SocketID, DataRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, DataRes.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams the result of GetVenMarginData in 50-entry packets of stVenMarginSortfallResponse,
    ''' tagged REQ_VEN_MARGIN_SHORTFALL. It uses the same countdown as the NFNO reports.
    ''' </summary>
    Public Sub ProcessVenMarginShortfallRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim DataRes As New ClassLibrary.mdlStructure.FuncResponse
        Dim sRequest As New stEVNOBEXDataRequest
        Dim Data As DataTable
        Dim sResponse As stVenMarginSortfallResponse
        Dim index As Integer
        Dim PktNo As Integer
        Try
            sRequest = CType(Bytes2Struct(Bytes2Process, sRequest.GetType()), stEVNOBEXDataRequest)
            ' The request structure is the same stEVNOBEXDataRequest as the report handlers, but
            ' it is sent to a different business method.
            DataRes = g_oBusLogic.GetVenMarginData(sRequest)
            If DataRes.bStatus = True Then
                Data = CType(DataRes.oRetObject, DataTable)
                sResponse = New stVenMarginSortfallResponse
                ' This report packs 50 entries per packet; the bound, the Mod 50 tests and the
                ' Ceiling divisor must match. The countdown works as in the 40-row reports: 120
                ' rows go out as 50 (Pktcount 2), 50 (1) and 20 (0).
                ReDim sResponse.VenMarginSortfall(49)

                sResponse.Pktcount = Math.Ceiling(Data.Rows.Count / 50)
                For index = 0 To Data.Rows.Count - 1
                    PktNo = index Mod 50
                    With sResponse.VenMarginSortfall(PktNo)

                        ' Every column in this report is read without an IndexOf check, so each
                        ' one must be present in the result.
                        .ClientCode = Data.Rows(index)("ClientCode").ToString.Trim
                        .ClientName = Data.Rows(index)("ClientName").ToString.Trim
                        .BranchCode = Data.Rows(index)("BranchCode").ToString.Trim
                        .CashLedBal = CDbl(Data.Rows(index)("CashLedBal")) * 100
                        .StockReceivable = CDbl(Data.Rows(index)("StockReceivable")) * 100
                        .NetCMBal = CDbl(Data.Rows(index)("NetCMBal")) * 100
                        .FNOLedBal = CDbl(Data.Rows(index)("FNOLedBal")) * 100
                        .CollaterAHC = CDbl(Data.Rows(index)("CollaterAHC")) * 100
                        ' PayReceiv is filled from the PayReceived column, and NetOptValueBS below
                        ' from NetOptValue.
                        .PayReceiv = CDbl(Data.Rows(index)("PayReceived")) * 100
                        .DPAHC = CDbl(Data.Rows(index)("DPAHC")) * 100
                        .IncDecMargin = CDbl(Data.Rows(index)("IncDecMargin")) * 100
                        .NetOptValueBS = CDbl(Data.Rows(index)("NetOptValue")) * 100
                        .NetObligation = CDbl(Data.Rows(index)("NetObligation")) * 100
                        .CurrExpMgn = CDbl(Data.Rows(index)("CurrExpMgn")) * 100
                        .CurrSpanMgn = CDbl(Data.Rows(index)("CurrSpanMgn")) * 100
                        .MgnAvailable = CDbl(Data.Rows(index)("MgnAvailable")) * 100
                        ' ShortFall and PenaltyAmt are multiplied by 100 like every other amount
                        ' here. For example, 250.5 is sent as 25050.
                        .ShortFall = CDbl(Data.Rows(index)("ShortFall")) * 100
                        .PenaltyAmt = CDbl(Data.Rows(index)("PenaltyAmt")) * 100

                    End With
                    If (index + 1) Mod 50 = 0 Then
                        If index <> Data.Rows.Count - 1 Then
                            sResponse.Pktcount -= 1
                            ' With 50 rows exactly, index 49 is the last row, so this send is
                            ' skipped. The single block goes out once, after the loop, with
                            ' Pktcount 0.
                            SendData2Clients(sResponse, MessageCodes.REQ_VEN_MARGIN_SHORTFALL, SocketID)
                            ReDim sResponse.VenMarginSortfall(49)
                        End If
                    End If
                Next
                sResponse.Pktcount = 0
                SendData2Clients(sResponse, MessageCodes.REQ_VEN_MARGIN_SHORTFALL, SocketID)
            Else
                SendErrorMsg(SocketID, DataRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, DataRes.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams the result of GetBPTMCXData in 50-entry stMCXRepResponse packets tagged
    ''' REQ_EVNOBEX_MCX, with the countdown framing.
    ''' </summary>
    Public Sub ProcessBPTMCXDataRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim DataRes As New ClassLibrary.mdlStructure.FuncResponse
        Dim sRequest As New stEVNOBEXDataRequest
        Dim Data As DataTable
        Dim sResponse As stMCXRepResponse
        Dim index As Integer
        Dim PktNo As Integer
        Try
            sRequest = CType(Bytes2Struct(Bytes2Process, sRequest.GetType()), stEVNOBEXDataRequest)
            DataRes = g_oBusLogic.GetBPTMCXData(sRequest)
            If DataRes.bStatus = True Then
                Data = CType(DataRes.oRetObject, DataTable)
                sResponse = New stMCXRepResponse
                ReDim sResponse.MCXRepData(49)

                ' Example: 130 rows give ceil(2.6) = 3, sent as 50 rows (Pktcount 2), 50 rows (1)
                ' and 30 rows (0).
                sResponse.Pktcount = Math.Ceiling(Data.Rows.Count / 50)
                For index = 0 To Data.Rows.Count - 1
                    PktNo = index Mod 50
                    With sResponse.MCXRepData(PktNo)

                        .BranchName = Data.Rows(index)("BranchName").ToString.Trim
                        .FamilyName = Data.Rows(index)("FamilyName").ToString.Trim
                        .ClientCode = Data.Rows(index)("ClientCode").ToString.Trim
                        .ClientName = Data.Rows(index)("ClientName").ToString.Trim
                        .MCXLedBal = CDbl(Data.Rows(index)("MCXLedBal")) * 100
                        .PrevMCXSPANMgn = CDbl(Data.Rows(index)("PrevMCXSPANMgn")) * 100
                        ' The field TodaysMCXExpMgn is filled from the TodaysMCXSPANMgn column.
                        .TodaysMCXExpMgn = CDbl(Data.Rows(index)("TodaysMCXSPANMgn")) * 100
                        .IncDecMargin = CDbl(Data.Rows(index)("IncDecMargin")) * 100
                        .MCXBooked = CDbl(Data.Rows(index)("MCXBooked")) * 100
                        .MCXM2M = CDbl(Data.Rows(index)("MCXM2M")) * 100
                        .MCXBkdM2M = CDbl(Data.Rows(index)("MCXBkdM2M")) * 100
                        .FinalLedBal = CDbl(Data.Rows(index)("FinalLedBal")) * 100
                        .FinalCollReq = CDbl(Data.Rows(index)("FinalCollReq")) * 100
                    End With
                    If (index + 1) Mod 50 = 0 Then
                        If index <> Data.Rows.Count - 1 Then
                            sResponse.Pktcount -= 1
                            If sResponse.Pktcount = 0 Then Stop
                            ' Full MCX packets carry the fixed REQ_EVNOBEX_MCX tag.
                            SendData2Clients(sResponse, MessageCodes.REQ_EVNOBEX_MCX, SocketID)
                            ReDim sResponse.MCXRepData(49)
                        End If
                    End If
                Next
                sResponse.Pktcount = 0
                SendData2Clients(sResponse, MessageCodes.REQ_EVNOBEX_MCX, SocketID)
            Else
                SendErrorMsg(SocketID, DataRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, DataRes.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams the list of entity IDs from GetMappedClientsData in 50-entry packets tagged
    ''' REQ_EVNOBEX_MAPPED_CLIENTS, using the countdown framing.
    ''' </summary>
    Public Sub ProcessMappedClientsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim DataRes As New ClassLibrary.mdlStructure.FuncResponse
        Dim sRequest As New stEVNOBEXDataRequest
        Dim Data As DataTable
        Dim sResponse As stMCXRepResponse
        Dim index As Integer
        Dim PktNo As Integer
        Try
            sRequest = CType(Bytes2Struct(Bytes2Process, sRequest.GetType()), stEVNOBEXDataRequest)
            ' Same request structure as the other reports. Only the business method differs.
            DataRes = g_oBusLogic.GetMappedClientsData(sRequest)
            If DataRes.bStatus = True Then
                Data = CType(DataRes.oRetObject, DataTable)
                sResponse = New stMCXRepResponse
                ' This report reuses the MCX response layout. Only EntityID is filled, and every
                ' other field of each entry stays at its default.
                ReDim sResponse.MCXRepData(49)

                sResponse.Pktcount = Math.Ceiling(Data.Rows.Count / 50)
                For index = 0 To Data.Rows.Count - 1
                    PktNo = index Mod 50
                    With sResponse.MCXRepData(PktNo)

                        ' EntityID is the only column read, and through ToString a null cell
                        ' becomes an empty string. A row can therefore fail here only when the
                        ' column itself is missing.
                        .EntityID = Data.Rows(index)("EntityID").ToString.Trim
                    End With
                    If (index + 1) Mod 50 = 0 Then
                        If index <> Data.Rows.Count - 1 Then
                            sResponse.Pktcount -= 1
                            ' The MCX layout is sent under the mapped-clients code, so the
                            ' receiver must choose its decoding by the message code.
                            SendData2Clients(sResponse, MessageCodes.REQ_EVNOBEX_MAPPED_CLIENTS, SocketID)
                            ReDim sResponse.MCXRepData(49)
                        End If
                    End If
                Next
                sResponse.Pktcount = 0
                SendData2Clients(sResponse, MessageCodes.REQ_EVNOBEX_MAPPED_CLIENTS, SocketID)
            Else
                SendErrorMsg(SocketID, DataRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, DataRes.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Builds margin shortfall packets of 120 entries with the same Pktcount countdown as the other
    ''' reports. Fields are filled inline here, not through PopulateStructfromDr_MarginShortfall.
    ''' </summary>
    Public Sub ProcessMarginShortfallNewRequest1(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        ' DataRes is not created with New here. The Catch sends a fixed text and never reads it.
        Dim DataRes As ClassLibrary.mdlStructure.FuncResponse
        ' This handler reads a ClientPositionDataRequest, not the stEVNOBEXDataRequest used by the
        ' report handlers, so the client must send that layout for this code.
        Dim sRequest As New ClientPositionDataRequest
        Dim Data As DataTable
        Dim sResponse As MarginShortFallResponse
        Dim index As Integer
        Dim PktNo As Integer
        Try
            sRequest = CType(Bytes2Struct(Bytes2Process, sRequest.GetType()), ClientPositionDataRequest)
            ' The query runs through the shared g_oBusLogic, whereas
            ' ProcessMarginShortfallNewRequest builds its own business object for the same query.
            DataRes = g_oBusLogic.GetMarginShortfallData(sRequest)
            If DataRes.bStatus = True Then
                Data = CType(DataRes.oRetObject, DataTable)
                sResponse = New MarginShortFallResponse
                ' The array must be sized before the loop, because every row is written to slot
                ' index Mod 120.
                ReDim sResponse.Data(119)
                ' 120 entries per packet. Example: 300 rows give ceil(2.5) = 3, sent as 120
                ' (Pktcount 2), 120 (1) and 60 (0).
                sResponse.PktCount = Math.Ceiling(Data.Rows.Count / 120)
                ' This loop does not read CurrenyExposure, CPIAmt or the NBFC columns that
                ' PopulateStructfromDr_MarginShortfall reads. Those fields stay at their defaults
                ' in packets built here.
                For index = 0 To Data.Rows.Count - 1
                    PktNo = index Mod 120
                    With sResponse.Data(PktNo)
                        ' ClientCode and the other text fields in this handler are not trimmed,
                        ' unlike the report handlers above.
                        .ClientCode = Data.Rows(index)("ClientCode").ToString
                        .SPANMgn = CDbl(Data.Rows(index)("SpanMgn")) * 100
                        .OptBuyPrem = CDbl(Data.Rows(index)("OptBuyPrem")) * 100
                        .TotalSpanMgn = CDbl(Data.Rows(index)("TotalSpanMgn")) * 100
                        .ExposureMgn = CDbl(Data.Rows(index)("ExposureMgn")) * 100
                        .SPANRecd = CDbl(Data.Rows(index)("SPANRecd")) * 100
                        .TotalSPAN = CDbl(Data.Rows(index)("TotalSPAN")) * 100
                        ' From here on every column is optional. A present column with a DBNull
                        ' cell still makes CDbl throw and ends the stream in the Catch.
                        If Data.Columns.IndexOf("SPANShortFallBroker") <> -1 Then .SPANShortFallBroker = CDbl(Data.Rows(index)("SPANShortFallBroker")) * 100
                        If Data.Columns.IndexOf("SPANShortFallExch") <> -1 Then .SPANShortFallExch = CDbl(Data.Rows(index)("SPANShortFallExch")) * 100
                        If Data.Columns.IndexOf("DPBroker") <> -1 Then .DPBroker = CDbl(Data.Rows(index)("DPBroker")) * 100
                        If Data.Columns.IndexOf("DPExch") <> -1 Then .DPExch = CDbl(Data.Rows(index)("DPExch")) * 100
                        If Data.Columns.IndexOf("CollBroker") <> -1 Then .COLLBroker = CDbl(Data.Rows(index)("CollBroker")) * 100
                        ' Column lookup by name in a DataTable is case-insensitive. The check on
                        ' "CollExch" and the read of "COLLExch" therefore find the same column.
                        If Data.Columns.IndexOf("CollExch") <> -1 Then .COLLExch = CDbl(Data.Rows(index)("COLLExch")) * 100
                        If Data.Columns.IndexOf("TotalExch") <> -1 Then .TotalExch = CDbl(Data.Rows(index)("TotalExch")) * 100
                        If Data.Columns.IndexOf("TotalBroker") <> -1 Then .TotalBroker = CDbl(Data.Rows(index)("TotalBroker")) * 100
                        If Data.Columns.IndexOf("ChequeRecev") <> -1 Then .ChequeRecev = CDbl(Data.Rows(index)("ChequeRecev")) * 100
                        If Data.Columns.IndexOf("POA") <> -1 Then .POA = Data.Rows(index)("POA").ToString
                        If Data.Columns.IndexOf("BranchCode") <> -1 Then .BranchCode = Data.Rows(index)("BranchCode").ToString
                        If Data.Columns.IndexOf("ClientName") <> -1 Then .ClientName = Data.Rows(index)("ClientName").ToString
                        If Data.Columns.IndexOf("PenaltyAmt") <> -1 Then .PenaltyAmt = CDbl(Data.Rows(index)("PenaltyAmt")) * 100
                        If Data.Columns.IndexOf("MTM") <> -1 Then .MTM = CDbl(Data.Rows(index)("MTM")) * 100
                        ' The percentage is sent as it is, not multiplied by 100 like the amounts
                        ' around it.
                        If Data.Columns.IndexOf("MgnShortfallPer") <> -1 Then .MgnShortfallPer = CDbl(Data.Rows(index)("MgnShortfallPer"))
                        ' DPAHC is filled from the T1Ledger column.
                        If Data.Columns.IndexOf("T1Ledger") <> -1 Then .DPAHC = CDbl(Data.Rows(index)("T1Ledger")) * 100
                        If Data.Columns.IndexOf("IncDecMargin") <> -1 Then .IncDecMgn = CDbl(Data.Rows(index)("IncDecMargin")) * 100
                        ' The column name CurrenySpan is matched exactly as written here, and
                        ' CurrPrem below is filled from Premium.
                        If Data.Columns.IndexOf("CurrenySpan") <> -1 Then .CurrSpanMgn = CDbl(Data.Rows(index)("CurrenySpan")) * 100

                        If Data.Columns.IndexOf("Premium") <> -1 Then .CurrPrem = CDbl(Data.Rows(index)("Premium")) * 100
                        If Data.Columns.IndexOf("LedBalCurrency") <> -1 Then .LedBalCurrency = CDbl(Data.Rows(index)("LedBalCurrency")) * 100
                        If Data.Columns.IndexOf("CurrencyMTM") <> -1 Then .CurrencyMTM = CDbl(Data.Rows(index)("CurrencyMTM")) * 100
                        If Data.Columns.IndexOf("NetPremium") <> -1 Then .NetPremium = CDbl(Data.Rows(index)("NetPremium")) * 100
                        If Data.Columns.IndexOf("EPIStock") <> -1 Then .EPIStock = CDbl(Data.Rows(index)("EPIStock")) * 100
                        If Data.Columns.IndexOf("Remarks") <> -1 Then .Remarks = Data.Rows(index)("Remarks").ToString
                        ' This value goes through Conv2Dbl and is sent without the factor of 100
                        ' applied to the other amounts in the row.
                        If Data.Columns.IndexOf("OPTLIQUIDVALUE") <> -1 Then .OPTLIQUIDVALUE = Conv2Dbl(Data.Rows(index)("OPTLIQUIDVALUE"))
                    End With
                    If (index + 1) Mod 120 = 0 Then
                        If index <> Data.Rows.Count - 1 Then
                            sResponse.PktCount -= 1
                            ' Data packets use the fixed REQ_MARGIN_SHORTFALL_NEW code, the same
                            ' code the dispatcher routes to ProcessMarginShortfallNewRequest.
                            SendData2Clients(sResponse, MessageCodes.REQ_MARGIN_SHORTFALL_NEW, SocketID)
                            ReDim sResponse.Data(119)
                        End If
                    End If
                Next
                sResponse.PktCount = 0
                SendData2Clients(sResponse, MessageCodes.REQ_MARGIN_SHORTFALL_NEW, SocketID)
            Else
                ' DataRes has been assigned by the query before this branch runs, so its Msg can
                ' be read here.
                SendErrorMsg(SocketID, DataRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Margin ShortFall Request", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Maps one margin shortfall row to a packet entry. Only the first seven columns are read
    ''' unconditionally; every other column is read only when the table has it. If any read throws,
    ''' the error is logged and the entry comes back filled up to that column, with the rest at
    ''' defaults.
    ''' </summary>
    Private Function PopulateStructfromDr_MarginShortfall(ByVal dr As DataRow) As MarginShortFall_Data
        ' Starting from a new instance means every field not reached below keeps its default
        ' value.
        PopulateStructfromDr_MarginShortfall = New MarginShortFall_Data
        Try
            ' The With block writes straight into the value the function returns, so each
            ' assignment that succeeds before an exception stays in the result.
            With PopulateStructfromDr_MarginShortfall
                ' These seven columns are read without a check. A missing one or a DBNull amount
                ' stops the mapping at that point.
                .ClientCode = dr("ClientCode").ToString
                .SPANMgn = CDbl(dr("SpanMgn")) * 100
                .OptBuyPrem = CDbl(dr("OptBuyPrem")) * 100
                .TotalSpanMgn = CDbl(dr("TotalSpanMgn")) * 100
                .ExposureMgn = CDbl(dr("ExposureMgn")) * 100
                .SPANRecd = CDbl(dr("SPANRecd")) * 100
                .TotalSPAN = CDbl(dr("TotalSPAN")) * 100

                If dr.Table.Columns.IndexOf("SPANShortFallBroker") <> -1 Then .SPANShortFallBroker = CDbl(dr("SPANShortFallBroker")) * 100
                If dr.Table.Columns.IndexOf("SPANShortFallExch") <> -1 Then .SPANShortFallExch = CDbl(dr("SPANShortFallExch")) * 100
                If dr.Table.Columns.IndexOf("DPBroker") <> -1 Then .DPBroker = CDbl(dr("DPBroker")) * 100
                If dr.Table.Columns.IndexOf("DPExch") <> -1 Then .DPExch = CDbl(dr("DPExch")) * 100
                If dr.Table.Columns.IndexOf("CollBroker") <> -1 Then .COLLBroker = CDbl(dr("CollBroker")) * 100
                If dr.Table.Columns.IndexOf("CollExch") <> -1 Then .COLLExch = CDbl(dr("COLLExch")) * 100
                If dr.Table.Columns.IndexOf("TotalExch") <> -1 Then .TotalExch = CDbl(dr("TotalExch")) * 100
                If dr.Table.Columns.IndexOf("TotalBroker") <> -1 Then .TotalBroker = CDbl(dr("TotalBroker")) * 100
                If dr.Table.Columns.IndexOf("ChequeRecev") <> -1 Then .ChequeRecev = CDbl(dr("ChequeRecev")) * 100
                If dr.Table.Columns.IndexOf("POA") <> -1 Then .POA = dr("POA").ToString
                If dr.Table.Columns.IndexOf("BranchCode") <> -1 Then .BranchCode = dr("BranchCode").ToString
                If dr.Table.Columns.IndexOf("ClientName") <> -1 Then .ClientName = dr("ClientName").ToString
                If dr.Table.Columns.IndexOf("PenaltyAmt") <> -1 Then .PenaltyAmt = CDbl(dr("PenaltyAmt")) * 100
                If dr.Table.Columns.IndexOf("MTM") <> -1 Then .MTM = CDbl(dr("MTM")) * 100
                ' As in the inline version, the percentage is not multiplied by 100.
                If dr.Table.Columns.IndexOf("MgnShortfallPer") <> -1 Then .MgnShortfallPer = CDbl(dr("MgnShortfallPer"))
                If dr.Table.Columns.IndexOf("T1Ledger") <> -1 Then .DPAHC = CDbl(dr("T1Ledger")) * 100
                If dr.Table.Columns.IndexOf("IncDecMargin") <> -1 Then .IncDecMgn = CDbl(dr("IncDecMargin")) * 100
                If dr.Table.Columns.IndexOf("CurrenySpan") <> -1 Then .CurrSpanMgn = CDbl(dr("CurrenySpan")) * 100
                ' CurrExpmgn is filled from CurrenyExposure, a column the inline loop in
                ' ProcessMarginShortfallNewRequest1 does not read.
                If dr.Table.Columns.IndexOf("CurrenyExposure") <> -1 Then .CurrExpmgn = CDbl(dr("CurrenyExposure")) * 100

                If dr.Table.Columns.IndexOf("Premium") <> -1 Then .CurrPrem = CDbl(dr("Premium")) * 100
                If dr.Table.Columns.IndexOf("LedBalCurrency") <> -1 Then .LedBalCurrency = CDbl(dr("LedBalCurrency")) * 100
                If dr.Table.Columns.IndexOf("CurrencyMTM") <> -1 Then .CurrencyMTM = CDbl(dr("CurrencyMTM")) * 100
                If dr.Table.Columns.IndexOf("NetPremium") <> -1 Then .NetPremium = CDbl(dr("NetPremium")) * 100
                If dr.Table.Columns.IndexOf("EPIStock") <> -1 Then .EPIStock = CDbl(dr("EPIStock")) * 100
                If dr.Table.Columns.IndexOf("Remarks") <> -1 Then .Remarks = dr("Remarks").ToString
                ' Conv2Dbl is used here instead of CDbl, and the value is not multiplied by 100.
                If dr.Table.Columns.IndexOf("OPTLIQUIDVALUE") <> -1 Then .OPTLIQUIDVALUE = Conv2Dbl(dr("OPTLIQUIDVALUE"))
                ' CPIAmt and the three NBFC amounts below are read only by this helper, so only
                ' the Recs/SendComp stream carries them.
                If dr.Table.Columns.IndexOf("CPIAmt") <> -1 Then .CPIAmt = CDbl(dr("CPIAmt")) * 100

                If dr.Table.Columns.IndexOf("NBFCLedger") <> -1 Then .NBFCLedger = CDbl(dr("NBFCLedger")) * 100
                ' NBFCValue and NBFCAfterAHC are amounts multiplied by 100, like NBFCLedger above.
                If dr.Table.Columns.IndexOf("NBFCValue") <> -1 Then .NBFCValue = CDbl(dr("NBFCValue")) * 100
                If dr.Table.Columns.IndexOf("NBFCAfterAHC") <> -1 Then .NBFCAfterAHC = CDbl(dr("NBFCAfterAHC")) * 100

            End With

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' This margin shortfall stream uses its own framing. Each packet carries Recs (entries in use)
    ''' and SendComp (last packet) instead of a countdown. It queries through a business-logic
    ''' object built from g_sConnStr, not the shared g_oBusLogic. A failed query is reported with
    ''' SendDBError and an exception with SendExcepError, not SendErrorMsg.
    ''' </summary>
    Public Sub ProcessMarginShortfallNewRequest(ByVal BytesRecd() As Byte, ByVal iSocketID As Integer, ByVal MsgCd As MessageCodes)

        Try

            ' A new business object is built for each request from the global connection string,
            ' so this stream does not use g_oBusLogic.
            Dim oBusLogic As New xHawkEyeDataLayer.clsBusLogic(g_sConnStr)

            Dim objMrgnReq As New ClientPositionDataRequest
            ' A buffer that does not convert throws here, and the Catch reports it with
            ' SendExcepError before anything is sent.
            objMrgnReq = CType(Bytes2Struct(BytesRecd, objMrgnReq.GetType()), ClientPositionDataRequest)

            ' The business layer's failure text in frResp.Msg is not sent to the client. A failed
            ' query produces only SendDBError below.
            Dim frResp As ClassLibrary.mdlStructure.FuncResponse = oBusLogic.GetMarginShortfallData(objMrgnReq)
            ' The cast runs before bStatus is checked. A Nothing result object casts to Nothing
            ' without error, and the Nothing check below covers it when the query succeeded.
            Dim dt As DataTable = CType(frResp.oRetObject, DataTable)

            ' Packet size, array bound and the full-packet test all derive from this one value, so
            ' changing it keeps them consistent.
            Dim miMrgnRecPerPkt As Short = 120
            Dim objMrgnShortFallResp As New MarginShortFallResponse
            ReDim objMrgnShortFallResp.Data(miMrgnRecPerPkt - 1)
            ' SendComp stays False for every full packet that does not end on the last row.
            objMrgnShortFallResp.SendComp = False
            ' Recs stays at 120 for every full packet. It is lowered only for the final partial
            ' packet.
            objMrgnShortFallResp.Recs = miMrgnRecPerPkt

            If frResp.bStatus Then

                ' AndAlso stops evaluating at the Nothing check, so Rows is never read on a
                ' missing table.
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then

                    ' mCntr is the next free slot in the packet being filled. It rises from 0 to
                    ' 120 and is reset after each send, instead of using iIndex Mod 120.
                    Dim mCntr As Integer = 0
                    Dim iIndex As Integer
                    Dim oDr As DataRow

                    For iIndex = 0 To dt.Rows.Count - 1

                        oDr = dt.Rows(iIndex)

                        ' PopulateStructfromDr_MarginShortfall handles its own exceptions. A row
                        ' with a bad cell is therefore still placed in the packet, partly filled,
                        ' and the stream carries on.
                        objMrgnShortFallResp.Data(mCntr) = PopulateStructfromDr_MarginShortfall(oDr)
                        ' After this increment, mCntr equals the number of slots filled in the
                        ' current packet.
                        mCntr += 1

                        If mCntr = miMrgnRecPerPkt Then
                            ' A full packet is flagged complete only when it ends on the last row.
                            ' Example: 250 rows send 120 (False), 120 (False), then 10 with Recs
                            ' 10 (True). 240 rows send 120 (False) and 120 (True), and mCntr is
                            ' back at 0, so no trailing packet follows.
                            objMrgnShortFallResp.SendComp = dt.Rows.Count = iIndex + 1
                            ' The structure is serialised with Struct2Bytes and sent with
                            ' SendMsg2Client under the received MsgCd, not through
                            ' SendData2Clients with a fixed code as the other handlers do.
                            SendMsg2Client(iSocketID, Struct2Bytes(objMrgnShortFallResp), MsgCd)
                            ' Resetting the counter makes the next row start a new packet at slot
                            ' 0.
                            mCntr = 0
                            ' Fresh default entries here mean the final partial packet carries
                            ' nothing from the previous packet beyond its Recs count.
                            ReDim objMrgnShortFallResp.Data(miMrgnRecPerPkt - 1)
                        End If

                    Next


                    'Sending Last schedule or Balance schedule
                    If mCntr > 0 Then
                        ' The leftover packet is always the last one, so it is marked complete
                        ' here.
                        objMrgnShortFallResp.SendComp = True
                        ' Recs tells the receiver how many leading entries are real. The slots
                        ' after Recs hold default values from the last ReDim.
                        objMrgnShortFallResp.Recs = mCntr
                        ' This send runs only when the row count is not a multiple of 120.
                        ' Otherwise the last full packet has already gone out with SendComp True.
                        SendMsg2Client(iSocketID, Struct2Bytes(objMrgnShortFallResp), MsgCd)
                    End If

                Else
                    ' With no rows, or no table at all, a single packet flagged complete goes out.
                    ' Its first ClientCode is empty and every other entry is at its default.
                    objMrgnShortFallResp.Data(0).ClientCode = ""
                    objMrgnShortFallResp.SendComp = True
                    SendMsg2Client(iSocketID, Struct2Bytes(objMrgnShortFallResp), MsgCd)
                End If

            Else
                ' A failed query sends a database error through SendDBError, with no packet of
                ' data.
                SendDBError(MsgCd, iSocketID)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            ' Any exception reaches here, including one after some packets with SendComp False
            ' have already gone out. The client then gets an exception error instead of a
            ' completed stream.
            SendExcepError(MsgCd, iSocketID)
        End Try

    End Sub
    ''' <summary>
    ''' Streams the result of GetBPTNCDEXData in 50-entry stNCDEXRepResponse packets tagged
    ''' REQ_EVNOBEX_NCDEX, with the countdown framing. It mirrors the MCX handler with NCDEX
    ''' columns.
    ''' </summary>
    Public Sub ProcessBPTNCDEXDataRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim DataRes As New ClassLibrary.mdlStructure.FuncResponse
        Dim sRequest As New stEVNOBEXDataRequest
        Dim Data As DataTable
        Dim sResponse As stNCDEXRepResponse
        Dim index As Integer
        Dim PktNo As Integer
        Try
            sRequest = CType(Bytes2Struct(Bytes2Process, sRequest.GetType()), stEVNOBEXDataRequest)
            DataRes = g_oBusLogic.GetBPTNCDEXData(sRequest)
            If DataRes.bStatus = True Then
                Data = CType(DataRes.oRetObject, DataTable)
                sResponse = New stNCDEXRepResponse
                ReDim sResponse.NCDEXRepData(49)

                ' Example: 49 rows give ceil(0.98) = 1, so the loop never sends, and one packet
                ' with 49 entries goes out with Pktcount 0.
                sResponse.Pktcount = Math.Ceiling(Data.Rows.Count / 50)
                For index = 0 To Data.Rows.Count - 1
                    PktNo = index Mod 50
                    With sResponse.NCDEXRepData(PktNo)

                        .BranchName = Data.Rows(index)("BranchName").ToString.Trim
                        .FamilyName = Data.Rows(index)("FamilyName").ToString.Trim
                        .ClientCode = Data.Rows(index)("ClientCode").ToString.Trim
                        .ClientName = Data.Rows(index)("ClientName").ToString.Trim
                        .NCDEXLedBal = CDbl(Data.Rows(index)("NCDEXLedBal")) * 100
                        .PrevNCDEXSPANMgn = CDbl(Data.Rows(index)("PrevNCDEXSPANMgn")) * 100
                        ' The field TodaysNCDEXExpMgn is filled from the TodaysNCDEXSPANMgn
                        ' column, matching the MCX handler.
                        .TodaysNCDEXExpMgn = CDbl(Data.Rows(index)("TodaysNCDEXSPANMgn")) * 100
                        .IncDecMargin = CDbl(Data.Rows(index)("IncDecMargin")) * 100
                        .NCDEXBooked = CDbl(Data.Rows(index)("NCDEXBooked")) * 100
                        .NCDEXM2M = CDbl(Data.Rows(index)("NCDEXM2M")) * 100
                        .NCDEXBkdM2M = CDbl(Data.Rows(index)("NCDEXBkdM2M")) * 100
                        .FinalLedBal = CDbl(Data.Rows(index)("FinalLedBal")) * 100
                        .FinalCollReq = CDbl(Data.Rows(index)("FinalCollReq")) * 100
                    End With
                    If (index + 1) Mod 50 = 0 Then
                        If index <> Data.Rows.Count - 1 Then
                            sResponse.Pktcount -= 1
                            ' Full packets carry the fixed REQ_EVNOBEX_NCDEX tag.
                            SendData2Clients(sResponse, MessageCodes.REQ_EVNOBEX_NCDEX, SocketID)
                            ReDim sResponse.NCDEXRepData(49)
                        End If
                    End If
                Next
                sResponse.Pktcount = 0
                SendData2Clients(sResponse, MessageCodes.REQ_EVNOBEX_NCDEX, SocketID)
            Else
                SendErrorMsg(SocketID, DataRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, DataRes.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams the result of GetCurrencyCombinedReport in 50-entry stCurrencyCombinedResponse
    ''' packets tagged REQ_EVNOBEX_CURRENCY, with the countdown framing. Every column is optional.
    ''' </summary>
    Public Sub ProcessCurrencyCombinedReport(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim DtRes As New ClassLibrary.mdlStructure.FuncResponse, dt As New DataTable
        Dim sRequest As New stEVNOBEXDataRequest
        Try
            sRequest = CType(Bytes2Struct(Bytes2Process, sRequest.GetType()), stEVNOBEXDataRequest)
            ' The business layer's Msg is sent only when the query fails. Exceptions get the fixed
            ' text in the Catch.
            DtRes = g_oBusLogic.GetCurrencyCombinedReport(sRequest)
            If DtRes.bStatus = True Then
                ' The cast runs only after bStatus is True, so a failed query never reaches it.
                Dim Data As DataTable = CType(DtRes.oRetObject, DataTable)
                Dim mCurrCmndData As New stCurrencyCombinedResponse
                ReDim mCurrCmndData.CurrCmndData(49)
                ' Same countdown framing as the other reports, with 50 entries per packet.
                mCurrCmndData.Pktcount = Math.Ceiling(Data.Rows.Count / 50)
                ' indx and PktNo play the roles that index and PktNo play in the other handlers.
                Dim indx, PktNo As Integer
                For indx = 0 To Data.Rows.Count - 1
                    PktNo = indx Mod 50
                    With mCurrCmndData.CurrCmndData(PktNo)
                        ' Every column in this report is optional, and a missing one leaves the
                        ' field at its default. CStr throws on a DBNull cell, unlike the ToString
                        ' reads in the other reports. A null code or name therefore ends the
                        ' report in the Catch.
                        If Data.Columns.IndexOf("BranchCode") <> -1 Then .BranchCode = CStr(Data.Rows(indx)("BranchCode"))
                        If Data.Columns.IndexOf("ClientCode") <> -1 Then .ClientCode = CStr(Data.Rows(indx)("ClientCode"))
                        If Data.Columns.IndexOf("ClientName") <> -1 Then .ClientName = CStr(Data.Rows(indx)("ClientName"))
                        ' As elsewhere, the IndexOf test covers only a missing column. A DBNull in
                        ' a present numeric column still throws from CDbl.
                        If Data.Columns.IndexOf("MCXSXLedBal") <> -1 Then .MCXSXLedBal = CDbl(Data.Rows(indx)("MCXSXLedBal")) * 100
                        If Data.Columns.IndexOf("NSESXLedBal") <> -1 Then .NSESXLedBal = CDbl(Data.Rows(indx)("NSESXLedBal")) * 100
                        If Data.Columns.IndexOf("TotalledBal") <> -1 Then .TotalledBal = CDbl(Data.Rows(indx)("TotalledBal")) * 100
                        If Data.Columns.IndexOf("MCXSXPrevMgn") <> -1 Then .MCXSXPrevMgn = CDbl(Data.Rows(indx)("MCXSXPrevMgn")) * 100
                        If Data.Columns.IndexOf("MCXSXTodaysMgn") <> -1 Then .MCXSXTodaysMgn = CDbl(Data.Rows(indx)("MCXSXTodaysMgn")) * 100
                        If Data.Columns.IndexOf("NSESXPrevMgn") <> -1 Then .NSESXPrevMgn = CDbl(Data.Rows(indx)("NSESXPrevMgn")) * 100
                        If Data.Columns.IndexOf("NSESXTodaysMgn") <> -1 Then .NSESXTodaysMgn = CDbl(Data.Rows(indx)("NSESXTodaysMgn")) * 100
                        If Data.Columns.IndexOf("PrevTotalMgn") <> -1 Then .PrevTotalMgn = CDbl(Data.Rows(indx)("PrevTotalMgn")) * 100
                        If Data.Columns.IndexOf("TodaysTotalMgn") <> -1 Then .TodaysTotalMgn = CDbl(Data.Rows(indx)("TodaysTotalMgn")) * 100
                        If Data.Columns.IndexOf("TotalIncDecMgn") <> -1 Then .TotalIncDecMgn = CDbl(Data.Rows(indx)("TotalIncDecMgn")) * 100
                        If Data.Columns.IndexOf("OptBuyPremum") <> -1 Then .OptBuyPremum = CDbl(Data.Rows(indx)("OptBuyPremum")) * 100
                        If Data.Columns.IndexOf("OptSellPremum") <> -1 Then .OptSellPremum = CDbl(Data.Rows(indx)("OptSellPremum")) * 100
                        If Data.Columns.IndexOf("OptBSPremum") <> -1 Then .OptBSPremum = CDbl(Data.Rows(indx)("OptBSPremum")) * 100
                        ' OptionLiquidValue is multiplied by 100 in this report, unlike
                        ' OPTLIQUIDVALUE in the margin shortfall entries.
                        If Data.Columns.IndexOf("OptionLiquidValue") <> -1 Then .OptionLiquidValue = CDbl(Data.Rows(indx)("OptionLiquidValue")) * 100

                        If Data.Columns.IndexOf("TotalBkd") <> -1 Then .TotalBkd = CDbl(Data.Rows(indx)("TotalBkd")) * 100
                        If Data.Columns.IndexOf("TotalM2M") <> -1 Then .TotalM2M = CDbl(Data.Rows(indx)("TotalM2M")) * 100
                        If Data.Columns.IndexOf("TotalBkdM2M") <> -1 Then .TotalBkdM2M = CDbl(Data.Rows(indx)("TotalBkdM2M")) * 100
                        If Data.Columns.IndexOf("TotFinLedBal") <> -1 Then .TotFinLedBal = CDbl(Data.Rows(indx)("TotFinLedBal")) * 100
                        If Data.Columns.IndexOf("TotalColl") <> -1 Then .TotalColl = CDbl(Data.Rows(indx)("TotalColl")) * 100
                    End With
                    If (indx + 1) Mod 50 = 0 Then
                        If indx <> Data.Rows.Count - 1 Then
                            mCurrCmndData.Pktcount -= 1
                            ' Full packets carry the fixed REQ_EVNOBEX_CURRENCY tag, while errors
                            ' use the received MsgCd.
                            SendData2Clients(mCurrCmndData, MessageCodes.REQ_EVNOBEX_CURRENCY, SocketID)
                            ReDim mCurrCmndData.CurrCmndData(49)
                        End If
                    End If
                Next indx
                mCurrCmndData.Pktcount = 0 'all data sent
                SendData2Clients(mCurrCmndData, MessageCodes.REQ_EVNOBEX_CURRENCY, SocketID)
            Else
                SendErrorMsg(SocketID, DtRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' The Catch sends a fixed text, so the message does not depend on how far DtRes got.
            SendErrorMsg(SocketID, "Unable to Process All Segment M2M Report", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams position rows from GetEVNOBEXPosnDetails in 40-entry NFNOSegment packets tagged
    ''' REQ_EVNOBEX_POSDET, with the countdown framing.
    ''' </summary>
    Public Sub ProcessEVNOBEXPosnDetailsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sType As Integer, ByVal Msgcd As MessageCodes)
        Dim DataRes As New ClassLibrary.mdlStructure.FuncResponse
        Dim sRequest As New stEVNOBEXDataRequest
        Dim Data As DataTable
        Dim sResponse As stNFNOSegResponse
        Dim index As Integer
        Dim PktNo As Integer
        Try
            sRequest = CType(Bytes2Struct(Bytes2Process, sRequest.GetType()), stEVNOBEXDataRequest)
            ' This report has its own business method rather than a variant letter of
            ' GetEVNOBEXReportData.
            DataRes = g_oBusLogic.GetEVNOBEXPosnDetails(sRequest)
            If DataRes.bStatus = True Then
                Data = CType(DataRes.oRetObject, DataTable)
                sResponse = New stNFNOSegResponse
                ReDim sResponse.NFNOSegment(39)
                sResponse.Pktcount = Math.Ceiling(Data.Rows.Count / 40)
                For index = 0 To Data.Rows.Count - 1
                    PktNo = index Mod 40
                    With sResponse.NFNOSegment(PktNo)
                        ' Only ClientCode, ScripName, Position and MobileNo are read. Every other
                        ' field of each entry stays at its default.
                        .ClientCode = Data.Rows(index)("ClientCode").ToString.Trim
                        ' The shared stNFNOSegResponse layout is reused for positions; ClientName
                        ' carries the scrip name.
                        .ClientName = Data.Rows(index)("ScripName").ToString.Trim
                        ' Position is multiplied by 100 like the amounts in other reports, so a
                        ' position of 75 is sent as 7500.
                        .Position = CDbl(Data.Rows(index)("Position")) * 100
                        .MobileNo = CDbl(Data.Rows(index)("MobileNo")) * 100
                    End With
                    If (index + 1) Mod 40 = 0 Then
                        If index <> Data.Rows.Count - 1 Then
                            sResponse.Pktcount -= 1
                            ' Full packets carry the fixed REQ_EVNOBEX_POSDET tag.
                            SendData2Clients(sResponse, MessageCodes.REQ_EVNOBEX_POSDET, SocketID)
                            ReDim sResponse.NFNOSegment(39)
                        End If
                    End If
                Next
                sResponse.Pktcount = 0
                SendData2Clients(sResponse, MessageCodes.REQ_EVNOBEX_POSDET, SocketID)
            Else
                SendErrorMsg(SocketID, DataRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, DataRes.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams the RMS report from GetBPTRMsReport in 40-entry stBPTRMSReport packets tagged
    ''' REQ_EVNOBEX_RMS_REPORT, with the countdown framing.
    ''' </summary>
    Public Sub ProcessBPTRMSReportRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim DataRes As New ClassLibrary.mdlStructure.FuncResponse
        Dim sRequest As New stEVNOBEXDataRequest
        Dim Data As DataTable
        Dim sResponse As stBPTRMSReport
        Dim index As Integer
        Dim PktNo As Integer
        Try
            sRequest = CType(Bytes2Struct(Bytes2Process, sRequest.GetType()), stEVNOBEXDataRequest)
            ' The request uses the same structure as the other reports. The business method
            ' selects the RMS columns.
            DataRes = g_oBusLogic.GetBPTRMsReport(sRequest)
            If DataRes.bStatus = True Then
                Data = CType(DataRes.oRetObject, DataTable)
                sResponse = New stBPTRMSReport
                ReDim sResponse.NFNOSegment(39)
                ' The RMS report uses 40 entries per packet with the same countdown framing. Its
                ' bound, Mod tests and Ceiling divisor must stay equal.
                sResponse.Pktcount = Math.Ceiling(Data.Rows.Count / 40)
                For index = 0 To Data.Rows.Count - 1
                    PktNo = index Mod 40
                    With sResponse.NFNOSegment(PktNo)

                        ' Six text columns are required here. A null cell becomes an empty string,
                        ' but a missing column ends the report.
                        .BranchName = Data.Rows(index)("BranchName").ToString.Trim
                        .AccCode = Data.Rows(index)("AccCode").ToString.Trim
                        .AccName = Data.Rows(index)("AccName").ToString.Trim
                        .FamilyName = Data.Rows(index)("FamilyName").ToString.Trim
                        .GroupCode = Data.Rows(index)("GroupCode").ToString.Trim
                        .RMCode = Data.Rows(index)("RMCode").ToString.Trim
                        ' The numeric fields come in four groups (equity, commodity, currency and
                        ' total), each with actual risk, projected risk, collection, margin and
                        ' pay-in/out. All of them are required and multiplied by 100.
                        .EqActualRisk = CDbl(Data.Rows(index)("EqActualRisk")) * 100
                        .EqProjectedRisk = CDbl(Data.Rows(index)("EqProjectedRisk")) * 100
                        .EqCollection = CDbl(Data.Rows(index)("EqCollection")) * 100
                        .EqMargin = CDbl(Data.Rows(index)("EqMargin")) * 100
                        .EqPayinout = CDbl(Data.Rows(index)("EqPayinout")) * 100
                        .CommActualRisk = CDbl(Data.Rows(index)("CommActualRisk")) * 100
                        .CommProjectedRisk = CDbl(Data.Rows(index)("CommProjectedRisk")) * 100
                        .CommCollection = CDbl(Data.Rows(index)("CommCollection")) * 100
                        .CommMargin = CDbl(Data.Rows(index)("CommMargin")) * 100
                        .CommPayinout = CDbl(Data.Rows(index)("CommPayinout")) * 100
                        .CurrActualRisk = CDbl(Data.Rows(index)("CurrActualRisk")) * 100
                        .CurrProjectedRisk = CDbl(Data.Rows(index)("CurrProjectedRisk")) * 100
                        .CurrCollection = CDbl(Data.Rows(index)("CurrCollection")) * 100
                        .CurrMargin = CDbl(Data.Rows(index)("CurrMargin")) * 100
                        .CurrPayinout = CDbl(Data.Rows(index)("CurrPayinout")) * 100
                        .TotActualRisk = CDbl(Data.Rows(index)("TotActualRisk")) * 100
                        .TotProjectedRisk = CDbl(Data.Rows(index)("TotProjectedRisk")) * 100
                        .TotCollection = CDbl(Data.Rows(index)("TotCollection")) * 100
                        .TotMargin = CDbl(Data.Rows(index)("TotMargin")) * 100
                        .TotPayinout = CDbl(Data.Rows(index)("TotPayinout")) * 100
                        ' DPHolding and Adjst are the only optional columns in this report.
                        If Data.Columns.IndexOf("DPHolding") <> -1 Then .DPHolding = CDbl(Data.Rows(index)("DPHolding")) * 100
                        If Data.Columns.IndexOf("Adjst") <> -1 Then .Adjst = CDbl(Data.Rows(index)("Adjst")) * 100

                    End With
                    If (index + 1) Mod 40 = 0 Then
                        If index <> Data.Rows.Count - 1 Then
                            sResponse.Pktcount -= 1
                            ' Full packets carry the fixed REQ_EVNOBEX_RMS_REPORT tag.
                            SendData2Clients(sResponse, MessageCodes.REQ_EVNOBEX_RMS_REPORT, SocketID)
                            ReDim sResponse.NFNOSegment(39)
                        End If
                    End If
                Next
                sResponse.Pktcount = 0
                SendData2Clients(sResponse, MessageCodes.REQ_EVNOBEX_RMS_REPORT, SocketID)
            Else
                SendErrorMsg(SocketID, DataRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, DataRes.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams traded-client rows from GetEVNOBEXTradedClientDetails in 40-entry NFNOSegment
    ''' packets tagged REQ_EVNOBEX_SETTLEMENT, with the countdown framing.
    ''' </summary>
    Public Sub ProcessEVNOBEXTradedClientDetailsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sType As Integer, ByVal Msgcd As MessageCodes)
        Dim DataRes As New ClassLibrary.mdlStructure.FuncResponse
        Dim sRequest As New stEVNOBEXDataRequest
        Dim Data As DataTable
        Dim sResponse As stNFNOSegResponse
        Dim index As Integer
        Dim PktNo As Integer
        Try
            sRequest = CType(Bytes2Struct(Bytes2Process, sRequest.GetType()), stEVNOBEXDataRequest)
            ' The settlement code is answered from the traded-client query. Only three columns per
            ' row are used.
            DataRes = g_oBusLogic.GetEVNOBEXTradedClientDetails(sRequest)
            If DataRes.bStatus = True Then
                Data = CType(DataRes.oRetObject, DataTable)
                sResponse = New stNFNOSegResponse
                ReDim sResponse.NFNOSegment(39)
                sResponse.Pktcount = Math.Ceiling(Data.Rows.Count / 40)
                For index = 0 To Data.Rows.Count - 1
                    PktNo = index Mod 40
                    With sResponse.NFNOSegment(PktNo)
                        ' ClientCode, ClientName and Traded are required. All numeric fields of
                        ' each entry stay at their defaults.
                        .ClientCode = Data.Rows(index)("ClientCode").ToString.Trim
                        .ClientName = Data.Rows(index)("ClientName").ToString.Trim
                        ' Category carries the Traded column in this report.
                        .Category = Data.Rows(index)("Traded").ToString.Trim
                    End With
                    If (index + 1) Mod 40 = 0 Then
                        If index <> Data.Rows.Count - 1 Then
                            sResponse.Pktcount -= 1
                            ' Full packets carry the fixed REQ_EVNOBEX_SETTLEMENT tag.
                            SendData2Clients(sResponse, MessageCodes.REQ_EVNOBEX_SETTLEMENT, SocketID)
                            ReDim sResponse.NFNOSegment(39)
                        End If
                    End If
                Next
                sResponse.Pktcount = 0
                SendData2Clients(sResponse, MessageCodes.REQ_EVNOBEX_SETTLEMENT, SocketID)
            Else
                SendErrorMsg(SocketID, DataRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, DataRes.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams dealer rows from GetDealerMasterDetails in 50-entry stEVNOBEXDealerMaster packets
    ''' tagged REQ_EVNOBEX_DEALER, with the countdown framing.
    ''' </summary>
    Public Sub ProcessDealerMasterRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sType As Integer, ByVal Msgcd As MessageCodes)
        Dim DataRes As New ClassLibrary.mdlStructure.FuncResponse
        Dim sRequest As New stEVNOBEXDataRequest
        Dim Data As DataTable
        Dim sResponse As stEVNOBEXDealerMaster
        Dim index As Integer
        Dim PktNo As Integer
        Try
            sRequest = CType(Bytes2Struct(Bytes2Process, sRequest.GetType()), stEVNOBEXDataRequest)
            ' The result must contain DealerId and DealerName columns. A missing one ends the list
            ' in the Catch.
            DataRes = g_oBusLogic.GetDealerMasterDetails(sRequest)
            If DataRes.bStatus = True Then
                Data = CType(DataRes.oRetObject, DataTable)
                sResponse = New stEVNOBEXDealerMaster
                ReDim sResponse.Data(49)

                ' Dealer and sales-person lists go out 50 entries per packet, with the same
                ' countdown ending at Pktcount 0.
                sResponse.Pktcount = Math.Ceiling(Data.Rows.Count / 50)
                For index = 0 To Data.Rows.Count - 1
                    PktNo = index Mod 50
                    With sResponse.Data(PktNo)
                        ' The column is requested as "DealerId". The case-insensitive lookup also
                        ' finds a column named DealerID.
                        .DealerID = Data.Rows(index)("DealerId").ToString.Trim
                        .DealerName = Data.Rows(index)("DealerName").ToString.Trim

                    End With
                    If (index + 1) Mod 50 = 0 Then
                        If index <> Data.Rows.Count - 1 Then
                            sResponse.Pktcount -= 1
                            ' Full packets carry the fixed REQ_EVNOBEX_DEALER tag.
                            SendData2Clients(sResponse, MessageCodes.REQ_EVNOBEX_DEALER, SocketID)
                            ReDim sResponse.Data(49)
                        End If
                    End If
                Next
                sResponse.Pktcount = 0
                SendData2Clients(sResponse, MessageCodes.REQ_EVNOBEX_DEALER, SocketID)
            Else
                SendErrorMsg(SocketID, DataRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, DataRes.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams sales-person rows from GetSalesPersonMasterDetails in the dealer layout, 50 entries
    ''' per packet, tagged REQ_EVNOBEX_SALESPERSON.
    ''' </summary>
    Public Sub ProcessSalesPersonMasterRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sType As Integer, ByVal Msgcd As MessageCodes)
        Dim DataRes As New ClassLibrary.mdlStructure.FuncResponse
        Dim sRequest As New stEVNOBEXDataRequest
        Dim Data As DataTable
        Dim sResponse As stEVNOBEXDealerMaster
        Dim index As Integer
        Dim PktNo As Integer
        Try
            sRequest = CType(Bytes2Struct(Bytes2Process, sRequest.GetType()), stEVNOBEXDataRequest)
            ' The sales-person result must also expose DealerId and DealerName columns, because
            ' the same field reads are used.
            DataRes = g_oBusLogic.GetSalesPersonMasterDetails(sRequest)
            If DataRes.bStatus = True Then
                Data = CType(DataRes.oRetObject, DataTable)
                sResponse = New stEVNOBEXDealerMaster
                ReDim sResponse.Data(49)

                sResponse.Pktcount = Math.Ceiling(Data.Rows.Count / 50)
                For index = 0 To Data.Rows.Count - 1
                    PktNo = index Mod 50
                    With sResponse.Data(PktNo)
                        ' Sales-person IDs and names are carried in the DealerID and DealerName
                        ' fields, so the receiver tells the two lists apart only by message code.
                        .DealerID = Data.Rows(index)("DealerId").ToString.Trim
                        .DealerName = Data.Rows(index)("DealerName").ToString.Trim

                    End With
                    If (index + 1) Mod 50 = 0 Then
                        If index <> Data.Rows.Count - 1 Then
                            sResponse.Pktcount -= 1
                            ' Full packets carry the fixed REQ_EVNOBEX_SALESPERSON tag.
                            SendData2Clients(sResponse, MessageCodes.REQ_EVNOBEX_SALESPERSON, SocketID)
                            ReDim sResponse.Data(49)
                        End If
                    End If
                Next
                sResponse.Pktcount = 0
                ' As in every countdown handler, this final send marks the end of the list, even
                ' when the query returned no rows.
                SendData2Clients(sResponse, MessageCodes.REQ_EVNOBEX_SALESPERSON, SocketID)
            Else
                SendErrorMsg(SocketID, DataRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, DataRes.Msg, Msgcd)
        End Try
    End Sub

End Module
