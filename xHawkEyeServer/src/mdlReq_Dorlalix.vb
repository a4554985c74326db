Imports ClassLibrary

''' <summary>
''' Request handlers for one family of socket messages. Most handlers follow the same path: decode
''' the raw request bytes into a request structure, ask g_oBusLogic for a DataTable, copy its rows
''' into a fixed-size array inside a response structure, and send the rows back to the requesting
''' socket as a run of packets whose Pktcount counts down to 0. Amounts are usually scaled by 100
''' into whole numbers. The dual-report handlers work differently: they share a subscriber
''' DataTable, a timer and a string flag, and send compressed tables in 10000-byte file chunks.
''' </summary>
Public Module mdlReq_Dorlalix
    ''' <summary>
    ''' Dispatches one message to its handler by message code. It returns True for every code listed
    ''' below and False for any other code; nothing is sent for an unknown code. The handler sends
    ''' its own reply, so the return value only says whether the code was recognised.
    ''' </summary>
    Public Function ProcessBytesResDorlalix(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes) As Boolean
        ' Set to True before the Select so that every matched Case reaches the Return with True;
        ' only Case Else changes it. If a handler lets an exception escape to the Catch below, the
        ' function ends with this True still in place, because the Catch does not reset it.
        ProcessBytesResDorlalix = True
        Try
            Select Case Msgcd
                Case xHawkEyeStructures.mdlStructures.MessageCodes.DORLALIX_SUMM_REQNEW
                    ' The summary request and its NEW variant run the same processing and differ
                    ' only in the message code on the reply.
                    ProcessDorlalixSummaryNewRequest(BytesRes, SocketID, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.DORLALIX_SUMM_REQ
                    ProcessDorlalixSummaryRequest(BytesRes, SocketID, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.DORLALIX_FNOM2M_REQ
                    ProcessDorlalixFNOM2MSummary(BytesRes, SocketID, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.DORLALIX_FNOM2MNEW_REQ
                    ProcessDorlalixFNOM2MSummaryNew(BytesRes, SocketID, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.DORLALIX_COMBINED_REP_REQ
                    ProcessVENCombinedReportRequest(BytesRes, SocketID, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.DORLALIX_COMBINED_REP_II_REQ
                    ProcessVENCombinedReportIIRequest(BytesRes, SocketID, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.NAKED_SHORTSELL_REQ
                    ProcessNakedShortSellRequest(BytesRes, SocketID, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.VEN_NAKED_SHORTSELL_SMS_REQ
                    ProcessVenNakedShortSellSMSRequest(BytesRes, SocketID, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.COMMODITY_COMBIND_M2M_REQ
                    ProcessCommodityCombinedM2MRequest(BytesRes, SocketID, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.KYN_FNOM2M_REQ
                    ProcessKYNFNOM2MSummary(BytesRes, SocketID, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.KYN_FNOM2MNEW_REQ
                    ProcessFNOM2MSummaryNew(BytesRes, SocketID, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.EVNOBEX_FINANCIAL_OBLIGATION_REQ
                    ' All seven EVNOBEX report handlers in this block take an extra integer
                    ' argument, and the dispatcher passes the literal 3 to each of them.
                    ProcessFinancialObligationRequest(BytesRes, SocketID, 3, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.EVNOBEX_BILL_DETAILS_REQ
                    ProcessBillDetailsRequest(BytesRes, SocketID, 3, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.EVNOBEX_SECURITY_OBLIGATION_REQ
                    ProcessSecurityObligationRequest(BytesRes, SocketID, 3, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.EVNOBEX_NBFC_RISK_REPORT_REQ
                    ProcessNBFCRiskReportRequest(BytesRes, SocketID, 3, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.EVNOBEX_ALLSEG_BRANCHTO_REQ
                    ProcessAllSegBranchWiseTORequest(BytesRes, SocketID, 3, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.EVNOBEX_GALVETRO_REPORT_REQ
                    ProcessGalvetroReportRequest(BytesRes, SocketID, 3, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.EVNOBEX_GALVETRO_DEALERWISE_REPORT_REQ
                    ProcessGalvetroDealerwiseReportRequest(BytesRes, SocketID, 3, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.EVNOBEX_NAKED_SHORTSELL_REQ
                    ' This code goes to ProcessNakedSellRequest, not to
                    ' ProcessNakedShortSellRequest. The two handlers decode different request
                    ' structures, read different columns and reply under different message codes.
                    ProcessNakedSellRequest(BytesRes, SocketID, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.DORLALIX_DUAL_REQ
                    ' Dual-report requests either carry a command (reset, resetdb, interval=) or
                    ' register the sender in the shared subscriber table; no data table is
                    ' returned from this call.
                    ProcessDorlalixDualReqRequest(BytesRes, SocketID, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.DORLALIX_DUE_REPORT_UPDATE
                    ' This code removes the sender's rows from the dual-report subscriber table
                    ' and sends no reply.
                    VenDueReportClientCount(BytesRes, SocketID, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.DORLALIX_INST_REQ
                    ' This code saves SMS settings through the business layer and replies only
                    ' with a "SAVED" message when that succeeds.
                    VenDueReportSMSreq(BytesRes, SocketID, Msgcd)
                Case Else
                    ' Unrecognised codes fall through here; no error message is sent to the socket
                    ' in this case.
                    ProcessBytesResDorlalix = False
            End Select
            Return ProcessBytesResDorlalix

        Catch ex As Exception
            ' This point is reached only when a handler lets an exception escape its own Catch.
            ' The error text is fixed, and the error is tagged with the incoming message code.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Error to Process 'ProcessBytesResDorlalix'", Msgcd)
        End Try
    End Function
    ''' <summary>
    ''' Answers DORLALIX_SUMM_REQ. It decodes a ClientPosnRequest, gets the summary table from
    ''' DorlalixSummaryData, and streams the rows back in packets of up to 200 stVenSummData
    ''' entries. Every amount is sent as a Long in hundredths, so a LedBal of 1234.56 travels as
    ''' 123456.
    ''' </summary>
    Public Sub ProcessDorlalixSummaryRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        ' Declared and created before the Try so that the Catch can still read Msg. If decoding
        ' fails before the business call, the Catch sends whatever Msg this freshly created
        ' instance holds.
        Dim objFuncResponse As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim mRequestData As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            ' Bytes2Struct is given the request type through a default instance, because GetType
            ' needs a value; its Object result is then cast back to ClientPosnRequest.
            mRequestData = CType(ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, mRequestData.GetType), xHawkEyeStructures.mdlStructures.ClientPosnRequest)
            ' The business layer decides what rows the table holds; this handler only reshapes
            ' them, so filtering and sorting changes belong there, not here.
            objFuncResponse = g_oBusLogic.DorlalixSummaryData(mRequestData)
            ' When bStatus is False, the business layer's Msg is relayed as the error text, and no
            ' data packet is sent at all.
            If objFuncResponse.bStatus = True Then
                Dim dt As New DataTable
                ' A True bStatus is taken to mean oRetObject holds a DataTable; anything else
                ' makes CType throw, and the Catch sends an error instead.
                dt = CType(objFuncResponse.oRetObject, DataTable)
                ' Result Table to Stucture
                Dim mRepData As New xHawkEyeStructures.mdlStructures.stVenSummResponse
                Dim i As Integer
                ' Creates 200 default slots, which is the largest number of rows one packet can
                ' carry. The ReDim after each full packet recreates the array at this same size.
                mRepData.SummData = New xHawkEyeStructures.mdlStructures.stVenSummData(199) {}
                ' Pktcount starts at the number of packets needed. For example, 450 rows gives
                ' Ceiling(2.25) = 3; the count is decremented before each mid-loop send, so the
                ' packets carry 2, 1 and finally 0. An empty table gives 0, the loop body never
                ' runs, and only the final send happens.
                mRepData.Pktcount = CInt(Math.Ceiling(dt.Rows.Count / 200))
                For i = 0 To dt.Rows.Count - 1
                    ' This is the slot within the current packet: rows 0 to 199 use slots 0 to
                    ' 199, row 200 returns to slot 0 of the next packet, and so on.
                    Dim n As Integer = i Mod 200
                    With mRepData.SummData(n)
                        ' ToString.Trim turns a DBNull text value into an empty string instead of
                        ' throwing, so null names or codes still produce a row.
                        .BranchID = dt.Rows(i).Item("BranchName").ToString.Trim
                        .ClientCode = dt.Rows(i).Item("ClientCode").ToString.Trim
                        .ClientName = dt.Rows(i).Item("ClientName").ToString.Trim
                        ' Numeric columns go through CDbl, which throws on DBNull, so one null
                        ' amount anywhere aborts the whole reply and sends the Catch's error
                        ' instead. CLng rounds the product to the nearest whole hundredth, with
                        ' halves going to the even number.
                        .LedBal = CLng(CDbl(dt.Rows(i).Item("LedBal")) * 100)
                        .Holding = CLng(CDbl(dt.Rows(i).Item("Holding")) * 100)
                        .PrevMgn = CLng(CDbl(dt.Rows(i).Item("PrevMargin")) * 100)
                        .FNOM2M = CLng(CDbl(dt.Rows(i).Item("FNOM2M")) * 100)
                        .NetPremium = CLng(CDbl(dt.Rows(i).Item("NetPremium")) * 100)
                        .DayObligation = CLng(CDbl(dt.Rows(i).Item("DayObligation")) * 100)
                        .CurrMgn = CLng(CDbl(dt.Rows(i).Item("CurrMargin")) * 100)
                        .IncDecMargin = CLng(CDbl(dt.Rows(i).Item("IncDecMargin")) * 100)
                        .FNOObligation = CLng(CDbl(dt.Rows(i).Item("FNOObligation")) * 100)
                        .FNOTurnover = CLng(CDbl(dt.Rows(i).Item("FNOTurnover")) * 100)
                        .FNOExposure = CLng(CDbl(dt.Rows(i).Item("FNOExposure")) * 100)
                        .OptionMTM = CLng(CDbl(dt.Rows(i).Item("OptionM2M")) * 100)
                        .CashBuyValue = CLng(CDbl(dt.Rows(i).Item("CashBuyValue")) * 100)
                        .CashSellValue = CLng(CDbl(dt.Rows(i).Item("CashSellValue")) * 100)
                        ' The column name NeckedSellvalue must match the data source's spelling
                        ' exactly; DataRow.Item throws ArgumentException for an unknown column
                        ' name.
                        .NeckedSellValue = CLng(CDbl(dt.Rows(i).Item("NeckedSellvalue")) * 100)
                        .IntradayMTM = CLng(CDbl(dt.Rows(i).Item("IntradayM2M")) * 100)
                        .CashM2MObligation = CLng(CDbl(dt.Rows(i).Item("CashM2MObligation")) * 100)
                        .NetHoldingValue = CLng(CDbl(dt.Rows(i).Item("NetHoldingValue")) * 100)
                        .NetObligation = CLng(CDbl(dt.Rows(i).Item("NetObligation")) * 100)
                        .CoveredUncovered = CLng(CDbl(dt.Rows(i).Item("CoveredUncovered")) * 100)
                    End With
                    ' A packet is full after every 200th row. If that row is also the table's last
                    ' row, the loop exits and the send after the loop carries it with Pktcount 0.
                    ' So an exact multiple such as 400 rows produces two packets, marked 1 and 0,
                    ' with no empty third packet.
                    If (i + 1) Mod 200 = 0 Then
                        If i = dt.Rows.Count - 1 Then Exit For
                        ' The count is decremented before the send, so a mid-loop packet never
                        ' carries 0; only the final packet does. The ReDim that follows gives the
                        ' next packet fresh default slots, so rows from this packet cannot
                        ' reappear in a later, partly filled one.
                        mRepData.Pktcount -= 1
                        SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.DORLALIX_SUMM_REQ, SocketID)
                        'Initialize for next (Client Details)
                        ReDim mRepData.SummData(199)
                    End If
                Next
                ' The final packet is always sent, even when the table is empty, and always with
                ' Pktcount 0, which ends the reply. Slots after the last row keep the default
                ' values from the initial array or the latest ReDim; nothing here sends a row
                ' count.
                mRepData.Pktcount = 0
                SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.DORLALIX_SUMM_REQ, SocketID)
            Else
                SendErrorMsg(SocketID, objFuncResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' This uses the business layer's Msg, so a failure during row conversion reports that
            ' Msg text rather than a description of the conversion error.
            SendErrorMsg(SocketID, objFuncResponse.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Answers DORLALIX_SUMM_REQNEW. It uses the same business call (DorlalixSummaryData), the same
    ''' columns and the same 200-row packets as ProcessDorlalixSummaryRequest. The only difference
    ''' is the message code attached at both send points, so a change to the column mapping has to
    ''' be made in both handlers.
    ''' </summary>
    Public Sub ProcessDorlalixSummaryNewRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim objFuncResponse As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim mRequestData As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            mRequestData = CType(ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, mRequestData.GetType), xHawkEyeStructures.mdlStructures.ClientPosnRequest)
            objFuncResponse = g_oBusLogic.DorlalixSummaryData(mRequestData)
            If objFuncResponse.bStatus = True Then
                Dim dt As New DataTable
                dt = CType(objFuncResponse.oRetObject, DataTable)
                ' Result Table to Stucture
                Dim mRepData As New xHawkEyeStructures.mdlStructures.stVenSummResponse
                Dim i As Integer
                mRepData.SummData = New xHawkEyeStructures.mdlStructures.stVenSummData(199) {}
                ' For exactly 200 rows, Pktcount is 1. Row 199 fills the packet, but it is the
                ' last row, so the loop exits and one packet goes out with Pktcount 0.
                mRepData.Pktcount = CInt(Math.Ceiling(dt.Rows.Count / 200))
                For i = 0 To dt.Rows.Count - 1
                    Dim n As Integer = i Mod 200
                    With mRepData.SummData(n)
                        .BranchID = dt.Rows(i).Item("BranchName").ToString.Trim
                        .ClientCode = dt.Rows(i).Item("ClientCode").ToString.Trim
                        .ClientName = dt.Rows(i).Item("ClientName").ToString.Trim
                        ' Same ×100 scaling as the other summary handler. A negative balance such
                        ' as -52.30 becomes -5230.
                        .LedBal = CLng(CDbl(dt.Rows(i).Item("LedBal")) * 100)
                        .Holding = CLng(CDbl(dt.Rows(i).Item("Holding")) * 100)
                        .PrevMgn = CLng(CDbl(dt.Rows(i).Item("PrevMargin")) * 100)
                        .FNOM2M = CLng(CDbl(dt.Rows(i).Item("FNOM2M")) * 100)
                        .NetPremium = CLng(CDbl(dt.Rows(i).Item("NetPremium")) * 100)
                        .DayObligation = CLng(CDbl(dt.Rows(i).Item("DayObligation")) * 100)
                        .CurrMgn = CLng(CDbl(dt.Rows(i).Item("CurrMargin")) * 100)
                        .IncDecMargin = CLng(CDbl(dt.Rows(i).Item("IncDecMargin")) * 100)
                        .FNOObligation = CLng(CDbl(dt.Rows(i).Item("FNOObligation")) * 100)
                        .FNOTurnover = CLng(CDbl(dt.Rows(i).Item("FNOTurnover")) * 100)
                        .FNOExposure = CLng(CDbl(dt.Rows(i).Item("FNOExposure")) * 100)
                        .OptionMTM = CLng(CDbl(dt.Rows(i).Item("OptionM2M")) * 100)
                        .CashBuyValue = CLng(CDbl(dt.Rows(i).Item("CashBuyValue")) * 100)
                        .CashSellValue = CLng(CDbl(dt.Rows(i).Item("CashSellValue")) * 100)
                        .NeckedSellValue = CLng(CDbl(dt.Rows(i).Item("NeckedSellvalue")) * 100)
                        .IntradayMTM = CLng(CDbl(dt.Rows(i).Item("IntradayM2M")) * 100)
                        .CashM2MObligation = CLng(CDbl(dt.Rows(i).Item("CashM2MObligation")) * 100)
                        .NetHoldingValue = CLng(CDbl(dt.Rows(i).Item("NetHoldingValue")) * 100)
                        .NetObligation = CLng(CDbl(dt.Rows(i).Item("NetObligation")) * 100)
                        .CoveredUncovered = CLng(CDbl(dt.Rows(i).Item("CoveredUncovered")) * 100)
                    End With
                    ' The same packet boundary rule applies: 200, 400, 600 rows each end without
                    ' an empty trailing packet.
                    If (i + 1) Mod 200 = 0 Then
                        If i = dt.Rows.Count - 1 Then Exit For
                        mRepData.Pktcount -= 1
                        ' The reply code is fixed to DORLALIX_SUMM_REQNEW here and in the final
                        ' send, regardless of the incoming Msgcd.
                        SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.DORLALIX_SUMM_REQNEW, SocketID)
                        'Initialize for next (Client Details)
                        ReDim mRepData.SummData(199)
                    End If
                Next
                mRepData.Pktcount = 0
                ' The last packet is sent with count 0 under the same NEW code, so all packets of
                ' one reply share one code.
                SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.DORLALIX_SUMM_REQNEW, SocketID)
            Else
                SendErrorMsg(SocketID, objFuncResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' As in the other summary handler, the Catch relays objFuncResponse.Msg rather than a
            ' fixed text.
            SendErrorMsg(SocketID, objFuncResponse.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Answers DORLALIX_FNOM2M_REQ. Rows from GetDorlalixFNOM2MSummaryData go into stVenM2MData
    ''' slots, 200 per packet, with amounts scaled ×100. Here objFuncResponse is declared inside the
    ''' Try, so the Catch cannot read it and sends a fixed text instead.
    ''' </summary>
    Public Sub ProcessDorlalixFNOM2MSummary(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim mRequestData As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            ' The request structure is the same ClientPosnRequest used by the summary handlers.
            mRequestData = CType(ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, mRequestData.GetType), xHawkEyeStructures.mdlStructures.ClientPosnRequest)
            Dim objFuncResponse As ClassLibrary.mdlStructure.FuncResponse = g_oBusLogic.GetDorlalixFNOM2MSummaryData(mRequestData)
            If objFuncResponse.bStatus Then

                Dim dt As New DataTable
                dt = CType(objFuncResponse.oRetObject, DataTable)
                Dim mRepData As New xHawkEyeStructures.mdlStructures.stVenFNOM2MSummaryResponse
                Dim i As Integer
                ' ReDim on the field plays the same role as the New array in the summary handlers:
                ' it creates 200 default slots before the first row.
                ReDim mRepData.stVenM2MData(199)
                ' For example, 201 rows gives Ceiling(1.005) = 2. Row 199 completes the first
                ' packet, which is sent with 1. Row 200 lands in slot 0 of the final packet, which
                ' is sent with 0, and slots 1 to 199 stay default.
                mRepData.Pktcount = CInt(Math.Ceiling(dt.Rows.Count / 200))
                For i = 0 To dt.Rows.Count - 1
                    Dim n As Integer = i Mod 200
                    With mRepData.stVenM2MData(n)
                        .ClientCode = dt.Rows(i).Item("ClientCode").ToString.Trim
                        .FamilyCode = dt.Rows(i).Item("FamilyCode").ToString.Trim
                        .SubBranchCode = dt.Rows(i).Item("SubBranchCode").ToString.Trim
                        .ClientName = dt.Rows(i).Item("ClientName").ToString.Trim
                        ' LedBalFNO and the margin columns below are all required; a missing
                        ' column or a DBNull in any of them ends in the Catch's fixed error text.
                        .LedBalFNO = CLng(CDbl(dt.Rows(i).Item("LedBalFNO")) * 100)
                        .ChequesRecd = CLng(CDbl(dt.Rows(i).Item("ChequesRecd")) * 100)
                        .CashCr = CLng(CDbl(dt.Rows(i).Item("CashCr")) * 100)
                        .InitSPANMgn = CLng(CDbl(dt.Rows(i).Item("InitSPANMgn")) * 100)
                        .InitExposureMgn = CLng(CDbl(dt.Rows(i).Item("InitExposureMgn")) * 100)
                        .InitTotalMgn = CLng(CDbl(dt.Rows(i).Item("InitTotalMgn")) * 100)
                        .FNOM2M = CLng(CDbl(dt.Rows(i).Item("FNOM2M")) * 100)
                        .OptBuyPrem = CLng(CDbl(dt.Rows(i).Item("OptBuyPrem")) * 100)
                        .OptSellPrem = CLng(CDbl(dt.Rows(i).Item("OptSellPrem")) * 100)
                        .OptBSPrem = CLng(CDbl(dt.Rows(i).Item("OptBSPrem")) * 100)
                        .DayObligation = CLng(CDbl(dt.Rows(i).Item("DayObligation")) * 100)
                        .TodaysSPANMgn = CLng(CDbl(dt.Rows(i).Item("TodaysSPANMgn")) * 100)
                        .TodaysExposureMgn = CLng(CDbl(dt.Rows(i).Item("TodaysExposureMgn")) * 100)
                        .TodaysTotalMgn = CLng(CDbl(dt.Rows(i).Item("TodaysTotalMgn")) * 100)
                        .IncDecSPANMgn = CLng(CDbl(dt.Rows(i).Item("IncDecSPANMgn")) * 100)
                        .IncDecExposureMgn = CLng(CDbl(dt.Rows(i).Item("IncDecExposureMgn")) * 100)
                        .IncDecTotalMgn = CLng(CDbl(dt.Rows(i).Item("IncDecTotalMgn")) * 100)
                        .NetObligation = CLng(CDbl(dt.Rows(i).Item("NetObligation")) * 100)
                        .OptLiquidateVal = CLng(CDbl(dt.Rows(i).Item("OptLiquidateVal")) * 100)
                        ' Flag is the only value here read through getStrDataIFColExists instead
                        ' of Item; its result is converted with ToString and trimmed.
                        .Flag = getStrDataIFColExists(dt.Rows(i), "Flag").ToString.Trim
                        ' OptM2M is filled by this handler but not by
                        ' ProcessDorlalixFNOM2MSummaryNew, which otherwise uses the same
                        ' structure.
                        .OptM2M = CLng(CDbl(dt.Rows(i).Item("OptM2M")) * 100)
                    End With
                    If (i + 1) Mod 200 = 0 Then
                        If i = dt.Rows.Count - 1 Then Exit For
                        mRepData.Pktcount -= 1
                        ' Mid-loop packets carry DORLALIX_FNOM2M_REQ with the decremented count.
                        SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.DORLALIX_FNOM2M_REQ, SocketID)
                        'Initialize for next (Client Details)
                        ReDim mRepData.stVenM2MData(199)
                    End If
                Next
                mRepData.Pktcount = 0
                ' The final packet also carries DORLALIX_FNOM2M_REQ, with Pktcount 0.
                SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.DORLALIX_FNOM2M_REQ, SocketID)
            Else
                SendErrorMsg(SocketID, objFuncResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Fixed text: the business Msg is not in scope here, since objFuncResponse was
            ' declared inside the Try.
            SendErrorMsg(SocketID, "Unable to Process FNO M2M Summary Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Answers KYN_FNOM2M_REQ. Rows from GetKNAFNOM2MSummaryData go into stKYNM2MData, 200 per
    ''' packet. Compared with the Dorlalix FNO layout, this one drops the initial, change-in and
    ''' obligation margin columns, and adds FOShortage, Risk, NetFund, Remark, M2Mper and four
    ''' optional commodity and currency columns.
    ''' </summary>
    Public Sub ProcessKYNFNOM2MSummary(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim mRequestData As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            mRequestData = CType(ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, mRequestData.GetType), xHawkEyeStructures.mdlStructures.ClientPosnRequest)
            Dim objFuncResponse As ClassLibrary.mdlStructure.FuncResponse = g_oBusLogic.GetKNAFNOM2MSummaryData(mRequestData)
            If objFuncResponse.bStatus Then

                Dim dt As New DataTable
                dt = CType(objFuncResponse.oRetObject, DataTable)
                Dim mRepData As New xHawkEyeStructures.mdlStructures.stKYNFNOM2MSummaryResponse
                Dim i As Integer
                ReDim mRepData.stKYNM2MData(199)
                ' The packet count uses the same 200-row rule, e.g. 1 row gives 1 packet with
                ' Pktcount 0.
                mRepData.Pktcount = CInt(Math.Ceiling(dt.Rows.Count / 200))
                For i = 0 To dt.Rows.Count - 1
                    Dim n As Integer = i Mod 200
                    With mRepData.stKYNM2MData(n)
                        .ClientCode = dt.Rows(i).Item("ClientCode").ToString.Trim
                        .FamilyCode = dt.Rows(i).Item("FamilyCode").ToString.Trim
                        .SubBranchCode = dt.Rows(i).Item("SubBranchCode").ToString.Trim
                        .ClientName = dt.Rows(i).Item("ClientName").ToString.Trim
                        ' Every amount, including ChequesRecd, is sent as hundredths: 5000 becomes
                        ' 500000.
                        .ChequesRecd = CLng(CDbl(dt.Rows(i).Item("ChequesRecd")) * 100)
                        .FNOM2M = CLng(CDbl(dt.Rows(i).Item("FNOM2M")) * 100)
                        .OptBuyPrem = CLng(CDbl(dt.Rows(i).Item("OptBuyPrem")) * 100)
                        .OptSellPrem = CLng(CDbl(dt.Rows(i).Item("OptSellPrem")) * 100)
                        .OptBSPrem = CLng(CDbl(dt.Rows(i).Item("OptBSPrem")) * 100)
                        .TodaysSPANMgn = CLng(CDbl(dt.Rows(i).Item("TodaysSPANMgn")) * 100)
                        .TodaysExposureMgn = CLng(CDbl(dt.Rows(i).Item("TodaysExposureMgn")) * 100)
                        .TodaysTotalMgn = CLng(CDbl(dt.Rows(i).Item("TodaysTotalMgn")) * 100)
                        .OptLiquidateVal = CLng(CDbl(dt.Rows(i).Item("OptLiquidateVal")) * 100)
                        .OptM2M = CLng(CDbl(dt.Rows(i).Item("OptM2M")) * 100)
                        .OptBuyPrem = CLng(CDbl(dt.Rows(i).Item("OptBuyPrem")) * 100)
                        .OptSellPrem = CLng(CDbl(dt.Rows(i).Item("OptSellPrem")) * 100)
                        .FOShortage = CLng(CDbl(dt.Rows(i).Item("FOShortage")) * 100)
                        .Risk = CLng(CDbl(dt.Rows(i).Item("Risk")) * 100)
                        .NetFund = CLng(CDbl(dt.Rows(i).Item("NetFund")) * 100)
                        ' Remark is free text; ToString.Trim keeps a DBNull remark from aborting
                        ' the row.
                        .Remark = dt.Rows(i).Item("Remark").ToString.Trim
                        ' The column is M2Mperc while the field is M2Mper. Percentages are scaled
                        ' like money, so 12.5 percent travels as 1250.
                        .M2Mper = CLng(CDbl(dt.Rows(i).Item("M2Mperc")) * 100)
                        ' These four columns are read only when the table has them: IndexOf
                        ' returns -1 for a missing name, whereas Item would throw. When absent,
                        ' the fields keep the default they got from the ReDim.
                        If dt.Columns.IndexOf("CommodityMgn") <> -1 Then .CommodityMgn = CLng(CDbl(dt.Rows(i).Item("CommodityMgn")) * 100)
                        If dt.Columns.IndexOf("CommodityM2M") <> -1 Then .CommodityM2M = CLng(CDbl(dt.Rows(i).Item("CommodityM2M")) * 100)
                        If dt.Columns.IndexOf("CurrencyMgn") <> -1 Then .CurrencyMgn = CLng(CDbl(dt.Rows(i).Item("CurrencyMgn")) * 100)
                        If dt.Columns.IndexOf("CurrencyM2M") <> -1 Then .CurrencyM2M = CLng(CDbl(dt.Rows(i).Item("CurrencyM2M")) * 100)
                    End With
                    If (i + 1) Mod 200 = 0 Then
                        If i = dt.Rows.Count - 1 Then Exit For
                        mRepData.Pktcount -= 1
                        ' Mid-loop packets use KYN_FNOM2M_REQ with the decremented count.
                        SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.KYN_FNOM2M_REQ, SocketID)
                        'Initialize for next (Client Details)
                        ReDim mRepData.stKYNM2MData(199)
                    End If
                Next
                mRepData.Pktcount = 0
                ' The final packet goes out with Pktcount 0, including for an empty table.
                SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.KYN_FNOM2M_REQ, SocketID)
            Else
                SendErrorMsg(SocketID, objFuncResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process FNO M2M Summary Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Answers DORLALIX_COMBINED_REP_REQ. It uses GetDorlalixCombinedReportData and the
    ''' stVENCombinedReportResponse layout, 100 rows per packet, with every numeric value scaled
    ''' ×100.
    ''' </summary>
    Public Sub ProcessVENCombinedReportRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim mRequestData As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            mRequestData = CType(ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, mRequestData.GetType), xHawkEyeStructures.mdlStructures.ClientPosnRequest)
            Dim objFuncResponse As ClassLibrary.mdlStructure.FuncResponse = g_oBusLogic.GetDorlalixCombinedReportData(mRequestData)
            If objFuncResponse.bStatus Then

                Dim dt As New DataTable
                dt = CType(objFuncResponse.oRetObject, DataTable)
                Dim mRepData As New xHawkEyeStructures.mdlStructures.stVENCombinedReportResponse
                Dim i As Integer
                ' 100 default slots per packet, half the size used by the summary handlers.
                ReDim mRepData.stCombData(99)
                ' For example, 250 rows gives Ceiling(2.5) = 3. Packets go out after rows 99 and
                ' 199 with counts 2 and 1, and the last 50 rows travel in the final packet with 0.
                mRepData.Pktcount = CInt(Math.Ceiling(dt.Rows.Count / 100))
                For i = 0 To dt.Rows.Count - 1
                    ' Slot index within the 100-row packet: row 137 goes into slot 37 of the
                    ' second packet.
                    Dim n As Integer = i Mod 100
                    With mRepData.stCombData(n)
                        .ClientCode = dt.Rows(i).Item("ClientCode").ToString.Trim
                        ' Several column names differ from the field names: LedBal goes to
                        ' LedgerBal, OptLiqValue to OptionLiqValue, and CoverPerC to
                        ' CoveredUncovered. A renamed column in the data source means changing the
                        ' string here, not the field.
                        .LedgerBal = CLng(CDbl(dt.Rows(i).Item("LedBal")) * 100)
                        .CashLedgerBal = CLng(CDbl(dt.Rows(i).Item("CashLedBal")) * 100)
                        .FNOLedgerBal = CLng(CDbl(dt.Rows(i).Item("FNOLedBal")) * 100)
                        .OptionLiqValue = CLng(CDbl(dt.Rows(i).Item("OptLiqValue")) * 100)
                        .Holding = CLng(CDbl(dt.Rows(i).Item("Holding")) * 100)
                        .CashBuy = CLng(CDbl(dt.Rows(i).Item("CashBuy")) * 100)
                        .CashSell = CLng(CDbl(dt.Rows(i).Item("CashSell")) * 100)
                        .NetCash = CLng(CDbl(dt.Rows(i).Item("NetCash")) * 100)
                        .NetFNO = CLng(CDbl(dt.Rows(i).Item("NetFNO")) * 100)
                        .NakedSell = CLng(CDbl(dt.Rows(i).Item("NakedSell")) * 100)
                        .NetHolding = CLng(CDbl(dt.Rows(i).Item("NetHolding")) * 100)
                        .NetBalance = CLng(CDbl(dt.Rows(i).Item("NetBalance")) * 100)
                        .BkdM2M = CLng(CDbl(dt.Rows(i).Item("BkdM2M")) * 100)
                        ' The cover percentages are scaled like money, so 75.25 percent becomes
                        ' 7525.
                        .CashCoverPerC = CLng(CDbl(dt.Rows(i).Item("CashCoverPerC")) * 100)
                        .FNOCoverPerC = CLng(CDbl(dt.Rows(i).Item("FNOCoverPerC")) * 100)
                        .CoveredUncovered = CLng(CDbl(dt.Rows(i).Item("CoverPerC")) * 100)
                        .ChequeRecd = CLng(CDbl(dt.Rows(i).Item("ChequeRecd")) * 100)
                    End With
                    ' Here a packet boundary falls after every 100th row, with the same rule that
                    ' a full last packet ends the loop instead of producing an empty one.
                    If (i + 1) Mod 100 = 0 Then
                        If i = dt.Rows.Count - 1 Then Exit For
                        mRepData.Pktcount -= 1
                        SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.DORLALIX_COMBINED_REP_REQ, SocketID)
                        'Initialize for next (Client Details)
                        ReDim mRepData.stCombData(99)
                    End If
                Next
                mRepData.Pktcount = 0
                ' Pktcount 0 marks the end of the combined-report reply.
                SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.DORLALIX_COMBINED_REP_REQ, SocketID)
            Else
                SendErrorMsg(SocketID, objFuncResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Fixed error text; the business message is not in scope in this Catch.
            SendErrorMsg(SocketID, "Unable to Process Combined Report Data Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Answers DORLALIX_FNOM2MNEW_REQ. It uses the same business call
    ''' (GetDorlalixFNOM2MSummaryData) and the same stVenM2MData layout as
    ''' ProcessDorlalixFNOM2MSummary, but never fills FamilyCode, SubBranchCode or OptM2M, so those
    ''' keep their defaults in every slot. Replies use DORLALIX_FNOM2MNEW_REQ.
    ''' </summary>
    Public Sub ProcessDorlalixFNOM2MSummaryNew(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim mRequestData As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            mRequestData = CType(ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, mRequestData.GetType), xHawkEyeStructures.mdlStructures.ClientPosnRequest)
            Dim objFuncResponse As ClassLibrary.mdlStructure.FuncResponse = g_oBusLogic.GetDorlalixFNOM2MSummaryData(mRequestData)
            If objFuncResponse.bStatus Then

                Dim dt As New DataTable
                dt = CType(objFuncResponse.oRetObject, DataTable)
                Dim mRepData As New xHawkEyeStructures.mdlStructures.stVenFNOM2MSummaryResponse
                Dim i As Integer
                ReDim mRepData.stVenM2MData(199)
                ' Same 200-row packet sizing as the other FNO M2M handler.
                mRepData.Pktcount = CInt(Math.Ceiling(dt.Rows.Count / 200))
                For i = 0 To dt.Rows.Count - 1
                    Dim n As Integer = i Mod 200
                    With mRepData.stVenM2MData(n)
                        ' FamilyCode and SubBranchCode are skipped here even though the same
                        ' business call is used.
                        .ClientCode = dt.Rows(i).Item("ClientCode").ToString.Trim
                        .ClientName = dt.Rows(i).Item("ClientName").ToString.Trim
                        .LedBalFNO = CLng(CDbl(dt.Rows(i).Item("LedBalFNO")) * 100)
                        .ChequesRecd = CLng(CDbl(dt.Rows(i).Item("ChequesRecd")) * 100)
                        .CashCr = CLng(CDbl(dt.Rows(i).Item("CashCr")) * 100)
                        .InitSPANMgn = CLng(CDbl(dt.Rows(i).Item("InitSPANMgn")) * 100)
                        .InitExposureMgn = CLng(CDbl(dt.Rows(i).Item("InitExposureMgn")) * 100)
                        .InitTotalMgn = CLng(CDbl(dt.Rows(i).Item("InitTotalMgn")) * 100)
                        .FNOM2M = CLng(CDbl(dt.Rows(i).Item("FNOM2M")) * 100)
                        .OptBuyPrem = CLng(CDbl(dt.Rows(i).Item("OptBuyPrem")) * 100)
                        .OptSellPrem = CLng(CDbl(dt.Rows(i).Item("OptSellPrem")) * 100)
                        .OptBSPrem = CLng(CDbl(dt.Rows(i).Item("OptBSPrem")) * 100)
                        .DayObligation = CLng(CDbl(dt.Rows(i).Item("DayObligation")) * 100)
                        .TodaysSPANMgn = CLng(CDbl(dt.Rows(i).Item("TodaysSPANMgn")) * 100)
                        .TodaysExposureMgn = CLng(CDbl(dt.Rows(i).Item("TodaysExposureMgn")) * 100)
                        .TodaysTotalMgn = CLng(CDbl(dt.Rows(i).Item("TodaysTotalMgn")) * 100)
                        .IncDecSPANMgn = CLng(CDbl(dt.Rows(i).Item("IncDecSPANMgn")) * 100)
                        .IncDecExposureMgn = CLng(CDbl(dt.Rows(i).Item("IncDecExposureMgn")) * 100)
                        .IncDecTotalMgn = CLng(CDbl(dt.Rows(i).Item("IncDecTotalMgn")) * 100)
                        .NetObligation = CLng(CDbl(dt.Rows(i).Item("NetObligation")) * 100)
                        .OptLiquidateVal = CLng(CDbl(dt.Rows(i).Item("OptLiquidateVal")) * 100)
                        ' As in the other FNO handler, Flag comes through getStrDataIFColExists
                        ' and ends the field list; there is no OptM2M assignment after it.
                        .Flag = getStrDataIFColExists(dt.Rows(i), "Flag").ToString.Trim
                    End With
                    If (i + 1) Mod 200 = 0 Then
                        If i = dt.Rows.Count - 1 Then Exit For
                        mRepData.Pktcount -= 1
                        ' Mid-loop packets go out under the NEW reply code.
                        SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.DORLALIX_FNOM2MNEW_REQ, SocketID)
                        'Initialize for next (Client Details)
                        ReDim mRepData.stVenM2MData(199)
                    End If
                Next
                mRepData.Pktcount = 0
                ' The final packet carries Pktcount 0 under DORLALIX_FNOM2MNEW_REQ.
                SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.DORLALIX_FNOM2MNEW_REQ, SocketID)
            Else
                SendErrorMsg(SocketID, objFuncResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process FNO M2M Summary Request", MsgCd)
        End Try

    End Sub
    ''' <summary>
    ''' Answers combined report II. It uses GetDorlalixCombinedReportIIData and
    ''' stVENCombinedReportIIResponse, with only 30 rows per packet. Beyond the required columns,
    ''' many optional CDS, commodity and stock columns are read when present. The reply code is
    ''' chosen from the incoming MsgCd.
    ''' </summary>
    Public Sub ProcessVENCombinedReportIIRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim mRequestData As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            mRequestData = CType(ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, mRequestData.GetType), xHawkEyeStructures.mdlStructures.ClientPosnRequest)
            Dim objFuncResponse As ClassLibrary.mdlStructure.FuncResponse = g_oBusLogic.GetDorlalixCombinedReportIIData(mRequestData)
            If objFuncResponse.bStatus Then

                Dim dt As New DataTable
                dt = CType(objFuncResponse.oRetObject, DataTable)
                Dim mRepData As New xHawkEyeStructures.mdlStructures.stVENCombinedReportIIResponse
                Dim i As Integer
                ' 30 default slots per packet.
                ReDim mRepData.stCombIIData(29)
                ' For example, 65 rows gives Ceiling(2.1667) = 3. Packets go out after rows 29 and
                ' 59 with counts 2 and 1, and rows 60 to 64 travel in the final packet with 0,
                ' leaving slots 5 to 29 default.
                mRepData.Pktcount = CInt(Math.Ceiling(dt.Rows.Count / 30))
                For i = 0 To dt.Rows.Count - 1
                    Dim n As Integer = i Mod 30
                    With mRepData.stCombIIData(n)
                        .ClientCode = dt.Rows(i).Item("ClientCode").ToString.Trim
                        ' Column names here are the short forms CashLedBal, FNOLedBal and LedBal;
                        ' the II New handler reads the long forms instead.
                        .CashLedgerBal = CLng(CDbl(dt.Rows(i).Item("CashLedBal")) * 100)
                        .FNOLedgerBal = CLng(CDbl(dt.Rows(i).Item("FNOLedBal")) * 100)
                        .InitTotalMgn = CLng(CDbl(dt.Rows(i).Item("InitTotalMgn")) * 100)
                        .IncDecTotalMgn = CLng(CDbl(dt.Rows(i).Item("IncDecTotalMgn")) * 100)
                        .LedgerBal = CLng(CDbl(dt.Rows(i).Item("LedBal")) * 100)
                        .ChequeRecd = CLng(CDbl(dt.Rows(i).Item("ChequeRecd")) * 100)
                        .Holding = CLng(CDbl(dt.Rows(i).Item("Holding")) * 100)
                        .CashBuy = CLng(CDbl(dt.Rows(i).Item("CashBuy")) * 100)
                        .CashSell = CLng(CDbl(dt.Rows(i).Item("CashSell")) * 100)
                        .NetCash = CLng(CDbl(dt.Rows(i).Item("NetCash")) * 100)
                        .DayObligation = CLng(CDbl(dt.Rows(i).Item("DayObligation")) * 100)
                        .OptionLiqValue = CLng(CDbl(dt.Rows(i).Item("OptLiqValue")) * 100)
                        .NakedSell = CLng(CDbl(dt.Rows(i).Item("NakedSell")) * 100)
                        .NetHolding = CLng(CDbl(dt.Rows(i).Item("NetHolding")) * 100)
                        ' The column NetAvailBalance feeds the field spelled NetAvalBalance.
                        .NetAvalBalance = CLng(CDbl(dt.Rows(i).Item("NetAvailBalance")) * 100)
                        .CovDebtAmt = CLng(CDbl(dt.Rows(i).Item("CovDebtAmt")) * 100)
                        ' The debt cover percentage comes from the column CoverPerC, scaled ×100.
                        .CovDebtPerc = CLng(CDbl(dt.Rows(i).Item("CoverPerC")) * 100)
                        .CurrTotalMgn = CLng(CDbl(dt.Rows(i).Item("CurrTotalMgn")) * 100)
                        .EODCum = CLng(CDbl(dt.Rows(i).Item("EODCum")) * 100)
                        .EODFNO = CLng(CDbl(dt.Rows(i).Item("EODFNO")) * 100)
                        ' The group column is read as GROUPID; DataColumnCollection lookups by
                        ' name ignore case, so a column named GroupID also matches.
                        .GroupID = dt.Rows(i).Item("GROUPID").ToString.Trim
                        ' VDate is converted from the DisplayDate column by Conv2Date, not from a
                        ' column called VDate.
                        .VDate = ClassLibrary.mdlCommon.Conv2Date(dt.Rows(i).Item("DisplayDate"))
                        .ExcessBalance = CLng(CDbl(dt.Rows(i).Item("ExcessBalance")) * 100)
                        ' DPHolding is optional; when absent it keeps the default from the ReDim.
                        If dt.Columns.IndexOf("DPHolding") <> -1 Then .DPHolding = CLng(CDbl(dt.Rows(i).Item("DPHolding")) * 100)
                        ' When the Flag column exists, its value is converted with CType to
                        ' Boolean, which throws on DBNull. When the column is missing, Flag is set
                        ' to False explicitly.
                        If dt.Columns.IndexOf("Flag") <> -1 Then .Flag = CType(dt.Rows(i).Item("Flag"), Boolean) Else .Flag = False
                        ' NetDayOSObligation and ShortageAmount are converted straight to Long
                        ' without the ×100 used for the other amounts. A value of 1500.75
                        ' therefore becomes 1501 whole units rather than 150075 hundredths.
                        If dt.Columns.IndexOf("NetDayOSObligation") <> -1 Then .NetDayOSObligation = CType(dt.Rows(i).Item("NetDayOSObligation"), Long) Else .NetDayOSObligation = 0
                        If dt.Columns.IndexOf("ShortageAmount") <> -1 Then .ShortageAmount = CType(dt.Rows(i).Item("ShortageAmount"), Long) Else .ShortageAmount = 0
                        ' Remarks uses CType to String, which throws on DBNull, unlike the
                        ' ToString.Trim used for GROUPID; a missing column gives an empty string.
                        If dt.Columns.IndexOf("Remarks") <> -1 Then .Remarks = CType(dt.Rows(i).Item("Remarks"), String) Else .Remarks = ""
                        ' The CDS columns below are optional and scaled ×100 when present.
                        If dt.Columns.IndexOf("InitTotalMgncds") <> -1 Then .InitTotalMgncds = CLng(CDbl(dt.Rows(i).Item("InitTotalMgncds")) * 100)
                        If dt.Columns.IndexOf("ExcessBalanceCDS") <> -1 Then .ExcessBalanceCDS = CLng(CDbl(dt.Rows(i).Item("ExcessBalanceCDS")) * 100)
                        If dt.Columns.IndexOf("DayObligationcds") <> -1 Then .DayObligationcds = CLng(CDbl(dt.Rows(i).Item("DayObligationcds")) * 100)
                        If dt.Columns.IndexOf("OptLiqValueCDS") <> -1 Then .OptLiqValueCDS = CLng(CDbl(dt.Rows(i).Item("OptLiqValueCDS")) * 100)
                        If dt.Columns.IndexOf("CDSLedBal") <> -1 Then .CDSLedBal = CLng(CDbl(dt.Rows(i).Item("CDSLedBal")) * 100)
                        If dt.Columns.IndexOf("CDSTotalCurrMgn") <> -1 Then .CDSTotalCurrMgn = CLng(CDbl(dt.Rows(i).Item("CDSTotalCurrMgn")) * 100)
                        ' Stock value columns map to shorter field names: FundedStockValue to
                        ' FundedStock, and CollateralStockValue to CollStock.
                        If dt.Columns.IndexOf("FundedStockValue") <> -1 Then .FundedStock = CLng(CDbl(dt.Rows(i).Item("FundedStockValue")) * 100)
                        If dt.Columns.IndexOf("CollateralStockValue") <> -1 Then .CollStock = CLng(CDbl(dt.Rows(i).Item("CollateralStockValue")) * 100)
                        ' These two permission columns are carried as trimmed text, not converted
                        ' to numbers or Booleans.
                        If dt.Columns.IndexOf("AllowMarginTrading") <> -1 Then .AllowMarginTrading = dt.Rows(i).Item("AllowMarginTrading").ToString.Trim
                        If dt.Columns.IndexOf("AllowIntraDeliveryOrders") <> -1 Then .AllowIntraDelOrder = dt.Rows(i).Item("AllowIntraDeliveryOrders").ToString.Trim
                        ' The commodity columns are optional, scaled ×100, and left at their
                        ' default when absent.
                        If dt.Columns.IndexOf("CommLedbal") <> -1 Then .CommLedbal = CLng(CDbl(dt.Rows(i).Item("CommLedbal")) * 100)
                        If dt.Columns.IndexOf("Commdayobl") <> -1 Then .Commdayobl = CLng(CDbl(dt.Rows(i).Item("Commdayobl")) * 100)
                        If dt.Columns.IndexOf("Comminitialmrg") <> -1 Then .Comminitialmrg = CLng(CDbl(dt.Rows(i).Item("Comminitialmrg")) * 100)
                        If dt.Columns.IndexOf("CommtotalCurrmrg") <> -1 Then .CommtotalCurrmrg = CLng(CDbl(dt.Rows(i).Item("CommtotalCurrmrg")) * 100)
                        If dt.Columns.IndexOf("Commoptionliqvalue") <> -1 Then .Commoptionliqvalue = CLng(CDbl(dt.Rows(i).Item("Commoptionliqvalue")) * 100)
                    End With
                    If (i + 1) Mod 30 = 0 Then
                        If i = dt.Rows.Count - 1 Then Exit For
                        mRepData.Pktcount -= 1
                        ' The reply code mirrors the request: DORLALIX_SPD_COMBINED_REP_II_REQ_NEW
                        ' when the caller passes that code, otherwise
                        ' DORLALIX_COMBINED_REP_II_REQ. When reached through
                        ' ProcessBytesResDorlalix, MsgCd is DORLALIX_COMBINED_REP_II_REQ, so the
                        ' second branch runs.
                        If MsgCd = xHawkEyeStructures.mdlStructures.MessageCodes.DORLALIX_SPD_COMBINED_REP_II_REQ_NEW Then
                            SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.DORLALIX_SPD_COMBINED_REP_II_REQ_NEW, SocketID)
                        Else
                            SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.DORLALIX_COMBINED_REP_II_REQ, SocketID)
                        End If

                        'Initialize for next (Client Details)
                        ReDim mRepData.stCombIIData(29)
                    End If
                Next
                mRepData.Pktcount = 0
                ' The final packet makes the same choice as the mid-loop sends, so all packets of
                ' one reply go out under one code.
                If MsgCd = xHawkEyeStructures.mdlStructures.MessageCodes.DORLALIX_SPD_COMBINED_REP_II_REQ_NEW Then
                    SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.DORLALIX_SPD_COMBINED_REP_II_REQ_NEW, SocketID)
                Else
                    SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.DORLALIX_COMBINED_REP_II_REQ, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, objFuncResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Fixed error text, tagged with the incoming MsgCd rather than the chosen reply code.
            SendErrorMsg(SocketID, "Unable to Process Combined Report II Data Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Combined report II built from GetDorlalixCombinedReportIINewData. It uses the same response
    ''' structure, 30-row packets and reply-code choice as ProcessVENCombinedReportIIRequest, but
    ''' reads columns named like the fields (CashLedgerBal, LedgerBal, OptionLiqValue,
    ''' NetAvalBalance, CovDebtPerc, GroupID, VDate). The only optional column is Flag, so
    ''' DPHolding, the CDS, commodity and stock fields, NetDayOSObligation, ShortageAmount and
    ''' Remarks keep their defaults.
    ''' </summary>
    Public Sub ProcessVENCombinedReportIINewRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim mRequestData As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            mRequestData = CType(ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, mRequestData.GetType), xHawkEyeStructures.mdlStructures.ClientPosnRequest)
            Dim objFuncResponse As ClassLibrary.mdlStructure.FuncResponse = g_oBusLogic.GetDorlalixCombinedReportIINewData(mRequestData)
            If objFuncResponse.bStatus Then

                Dim dt As New DataTable
                dt = CType(objFuncResponse.oRetObject, DataTable)
                Dim mRepData As New xHawkEyeStructures.mdlStructures.stVENCombinedReportIIResponse
                Dim i As Integer
                ReDim mRepData.stCombIIData(29)
                ' With 30 rows per packet, 90 rows make exactly 3 packets, marked 2, 1 and 0.
                mRepData.Pktcount = CInt(Math.Ceiling(dt.Rows.Count / 30))
                For i = 0 To dt.Rows.Count - 1
                    Dim n As Integer = i Mod 30
                    With mRepData.stCombIIData(n)
                        .ClientCode = dt.Rows(i).Item("ClientCode").ToString.Trim
                        .CashLedgerBal = CLng(CDbl(dt.Rows(i).Item("CashLedgerBal")) * 100)
                        .FNOLedgerBal = CLng(CDbl(dt.Rows(i).Item("FNOLedgerBal")) * 100)
                        .InitTotalMgn = CLng(CDbl(dt.Rows(i).Item("InitTotalMgn")) * 100)
                        .IncDecTotalMgn = CLng(CDbl(dt.Rows(i).Item("IncDecTotalMgn")) * 100)
                        .LedgerBal = CLng(CDbl(dt.Rows(i).Item("LedgerBal")) * 100)
                        .ChequeRecd = CLng(CDbl(dt.Rows(i).Item("ChequeRecd")) * 100)
                        .Holding = CLng(CDbl(dt.Rows(i).Item("Holding")) * 100)
                        .CashBuy = CLng(CDbl(dt.Rows(i).Item("CashBuy")) * 100)
                        .CashSell = CLng(CDbl(dt.Rows(i).Item("CashSell")) * 100)
                        .NetCash = CLng(CDbl(dt.Rows(i).Item("NetCash")) * 100)
                        .DayObligation = CLng(CDbl(dt.Rows(i).Item("DayObligation")) * 100)
                        .OptionLiqValue = CLng(CDbl(dt.Rows(i).Item("OptionLiqValue")) * 100)
                        .NakedSell = CLng(CDbl(dt.Rows(i).Item("NakedSell")) * 100)
                        .NetHolding = CLng(CDbl(dt.Rows(i).Item("NetHolding")) * 100)
                        .NetAvalBalance = CLng(CDbl(dt.Rows(i).Item("NetAvalBalance")) * 100)
                        .CovDebtAmt = CLng(CDbl(dt.Rows(i).Item("CovDebtAmt")) * 100)
                        .CovDebtPerc = CLng(CDbl(dt.Rows(i).Item("CovDebtPerc")) * 100)
                        .CurrTotalMgn = CLng(CDbl(dt.Rows(i).Item("CurrTotalMgn")) * 100)
                        .EODCum = CLng(CDbl(dt.Rows(i).Item("EODCum")) * 100)
                        .EODFNO = CLng(CDbl(dt.Rows(i).Item("EODFNO")) * 100)
                        .GroupID = dt.Rows(i).Item("GroupID").ToString.Trim
                        ' Here the date comes from a column named VDate, where the other handler
                        ' reads DisplayDate.
                        .VDate = ClassLibrary.mdlCommon.Conv2Date(dt.Rows(i).Item("VDate"))
                        ' ExcessBalance is the last required column; all of the above throw
                        ' ArgumentException if the table lacks them.
                        .ExcessBalance = CLng(CDbl(dt.Rows(i).Item("ExcessBalance")) * 100)
                        ' The same Flag rule as the other II handler: CType to Boolean when
                        ' present, False when absent.
                        If dt.Columns.IndexOf("Flag") <> -1 Then
                            .Flag = CType(dt.Rows(i).Item("Flag"), Boolean)
                        Else
                            .Flag = False
                        End If
                    End With
                    If (i + 1) Mod 30 = 0 Then
                        If i = dt.Rows.Count - 1 Then Exit For
                        mRepData.Pktcount -= 1
                        ' The reply code follows MsgCd exactly as in
                        ' ProcessVENCombinedReportIIRequest.
                        If MsgCd = xHawkEyeStructures.mdlStructures.MessageCodes.DORLALIX_SPD_COMBINED_REP_II_REQ_NEW Then
                            SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.DORLALIX_SPD_COMBINED_REP_II_REQ_NEW, SocketID)
                        Else
                            SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.DORLALIX_COMBINED_REP_II_REQ, SocketID)
                        End If

                        'Initialize for next (Client Details)
                        ReDim mRepData.stCombIIData(29)
                    End If
                Next
                mRepData.Pktcount = 0
                ' The final packet is sent under the same code as any mid-loop packets of this
                ' reply.
                If MsgCd = xHawkEyeStructures.mdlStructures.MessageCodes.DORLALIX_SPD_COMBINED_REP_II_REQ_NEW Then
                    SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.DORLALIX_SPD_COMBINED_REP_II_REQ_NEW, SocketID)
                Else
                    SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.DORLALIX_COMBINED_REP_II_REQ, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, objFuncResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Combined Report II Data Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Answers NAKED_SHORTSELL_REQ. It decodes a ClientPositionDataRequest, which is a different
    ''' structure from the ClientPosnRequest used by most handlers here, and gets rows from
    ''' GetNakedShortSellData. Rows go into stShortRepData, 150 per packet.
    ''' </summary>
    Public Sub ProcessNakedShortSellRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim objFuncResponse As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim mRequestData As New xHawkEyeStructures.mdlStructures.ClientPositionDataRequest
            mRequestData = CType(ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, mRequestData.GetType), xHawkEyeStructures.mdlStructures.ClientPositionDataRequest)
            objFuncResponse = g_oBusLogic.GetNakedShortSellData(mRequestData)
            If objFuncResponse.bStatus = True Then
                Dim dt As DataTable = CType(objFuncResponse.oRetObject, DataTable)
                ' Result Table to Stucture
                Dim mRepData As New xHawkEyeStructures.mdlStructures.stShortageReportResponse
                Dim i As Integer
                ' 150 default slots per packet.
                ReDim mRepData.stShortRepData(149)
                ' For example, 300 rows gives Ceiling(2) = 2. Row 149 ends the first packet, sent
                ' with 1, and row 299 is the last, so the loop exits and the final packet goes out
                ' with 0.
                mRepData.Pktcount = CInt(Math.Ceiling(dt.Rows.Count / 150))
                For i = 0 To dt.Rows.Count - 1
                    Dim n As Integer = i Mod 150
                    With mRepData.stShortRepData(n)
                        ' dt.Rows(i)!BranchID is shorthand for Item("BranchID"). The resulting
                        ' Object is assigned to the field through an implicit conversion to the
                        ' field's type.
                        .BranchCode = dt.Rows(i)!BranchID
                        .ClientCode = dt.Rows(i)!ClientCode
                        .BSEScripCode = dt.Rows(i)!ScripCode
                        ' TokenNo is not read from the table; every row carries 0.
                        .TokenNo = 0
                        .NSEScripCode = dt.Rows(i)!ScripCodeNSE
                        .SymbolSeries = dt.Rows(i)!SymbolSeries
                        ' Quantities (BOD, BuyQty, SellQty, NetQty) are converted as they are,
                        ' while the rate and value columns are multiplied by 100.
                        .BODQty = CType(dt.Rows(i)!BOD, Integer)
                        ' A rate of 245.35 goes out as 24535 in hundredths.
                        .Rate = CDbl(dt.Rows(i)!Rate) * 100
                        .BuyQty = CType(dt.Rows(i)!BuyQty, Long)
                        .BuyAvgRate = CDbl(dt.Rows(i)!BuyAvgRate) * 100
                        .BuyValue = CDbl(dt.Rows(i)!BuyValue) * 100
                        .SellQty = CType(dt.Rows(i)!SellQty, Long)
                        .SellAvgRate = CDbl(dt.Rows(i)!SellAvgRate) * 100
                        .SellValue = CDbl(dt.Rows(i)!SellValue) * 100
                        .LastRate = CDbl(dt.Rows(i)!LastRate) * 100
                        ' The BSE and NSE columns are converted with CType to String, which throws
                        ' on DBNull.
                        .BSE = CType(dt.Rows(i)!BSE, String)
                        .NSE = CType(dt.Rows(i)!NSE, String)
                        .NetQty = CType(dt.Rows(i)!NetQty, Long)
                        ' Exchange is optional; when the column is absent the field keeps its
                        ' default from the ReDim.
                        If dt.Columns.IndexOf("Exchange") <> -1 Then
                            .Exchange = CType(dt.Rows(i)!Exchange, String)
                        End If
                    End With
                    If (i + 1) Mod 150 = 0 Then
                        If i = dt.Rows.Count - 1 Then Exit For
                        mRepData.Pktcount -= 1
                        ' Mid-loop packets are sent under NAKED_SHORTSELL_REQ.
                        SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.NAKED_SHORTSELL_REQ, SocketID)
                        'Initialize for next (Client Details)
                        ReDim mRepData.stShortRepData(149)
                    End If
                Next
                mRepData.Pktcount = 0
                ' The final packet carries Pktcount 0 under NAKED_SHORTSELL_REQ.
                SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.NAKED_SHORTSELL_REQ, SocketID)
            Else
                SendErrorMsg(SocketID, objFuncResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Catch relays objFuncResponse.Msg, which is the business layer's message if the
            ' failure happened after that call.
            SendErrorMsg(SocketID, objFuncResponse.Msg, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Answers VEN_NAKED_SHORTSELL_SMS_REQ. It decodes an stAllSegClientPosnDataRequest, gets rows
    ''' from GetVenSMSSummaryData, and sends three text columns per row, 20 rows per packet.
    ''' objFuncResponse is declared without New, but the Catch sends a fixed text and never reads
    ''' it.
    ''' </summary>
    Public Sub ProcessVenNakedShortSellSMSRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim objFuncResponse As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim mRequestData As New xHawkEyeStructures.mdlStructures.stAllSegClientPosnDataRequest
            mRequestData = CType(ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, mRequestData.GetType), xHawkEyeStructures.mdlStructures.stAllSegClientPosnDataRequest)
            objFuncResponse = g_oBusLogic.GetVenSMSSummaryData(mRequestData)
            If objFuncResponse.bStatus = True Then
                Dim dt As New DataTable
                dt = CType(objFuncResponse.oRetObject, DataTable)
                ' Result Table to Stucture
                Dim mRepData As New xHawkEyeStructures.mdlStructures.stDayEndSMSSummaryResponse
                Dim i As Integer
                ' 20 slots, the smallest packet size in this module.
                ReDim mRepData.stSMSData(19)
                ' For example, 45 rows gives Ceiling(2.25) = 3. Packets go out after rows 19 and
                ' 39 with counts 2 and 1, and the last 5 rows travel with 0.
                mRepData.Pktcount = CInt(Math.Ceiling(dt.Rows.Count / 20))
                For i = 0 To dt.Rows.Count - 1
                    Dim n As Integer = i Mod 20
                    With mRepData.stSMSData(n)
                        ' All three columns use CType to String, which throws on DBNull, so a null
                        ' ClientCode, ClientData or MsgData aborts the reply into the Catch.
                        .ClientCode = CType(dt.Rows(i).Item("ClientCode"), String)
                        .ClientData = CType(dt.Rows(i).Item("ClientData"), String)
                        .MsgData = CType(dt.Rows(i).Item("MsgData"), String)
                    End With
                    If (i + 1) Mod 20 = 0 Then
                        If i = dt.Rows.Count - 1 Then Exit For
                        mRepData.Pktcount -= 1
                        ' Mid-loop packets are sent under VEN_NAKED_SHORTSELL_SMS_REQ.
                        SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.VEN_NAKED_SHORTSELL_SMS_REQ, SocketID)
                        'Initialize for next (Client Details)
                        ReDim mRepData.stSMSData(19)
                    End If
                Next
                mRepData.Pktcount = 0
                ' The final packet, with Pktcount 0, is sent even when no SMS rows exist.
                SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.VEN_NAKED_SHORTSELL_SMS_REQ, SocketID)
            Else
                SendErrorMsg(SocketID, objFuncResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process  SMS Summary Data Request", MsgCd)
        End Try

    End Sub
    ''' <summary>
    ''' Answers COMMODITY_COMBIND_M2M_REQ. It gets rows from CommodityCombinedM2MData and fills the
    ''' stCommodityM2MDataRepsonse structure from mdlStructMCX, 150 rows per packet. Deposit, margin
    ''' and M2M amounts are scaled ×100; several session and turnover columns are optional.
    ''' </summary>
    Public Sub ProcessCommodityCombinedM2MRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim objFuncResponse As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim mRequestData As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            mRequestData = CType(ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, mRequestData.GetType), xHawkEyeStructures.mdlStructures.ClientPosnRequest)
            objFuncResponse = g_oBusLogic.CommodityCombinedM2MData(mRequestData)
            If objFuncResponse.bStatus = True Then
                Dim dt As New DataTable
                dt = CType(objFuncResponse.oRetObject, DataTable)
                ' Result Table to Stucture
                Dim mRepData As New xHawkEyeStructures.mdlStructMCX.stCommodityM2MDataRepsonse
                Dim i As Integer
                ReDim mRepData.CommodityM2MData(149)
                ' Same 150-row rule as the short-sell replies; 151 rows give 2 packets, the second
                ' holding one row.
                mRepData.Pktcount = CInt(Math.Ceiling(dt.Rows.Count / 150))
                For i = 0 To dt.Rows.Count - 1
                    Dim n As Integer = i Mod 150
                    With mRepData.CommodityM2MData(n)
                        ' BranchID and BranchName are read only when present, so the same handler
                        ' serves tables with or without branch columns.
                        If dt.Columns.IndexOf("BranchID") <> -1 Then
                            .BranchID = dt.Rows(i).Item("BranchID").ToString.Trim
                        End If
                        If dt.Columns.IndexOf("BranchName") <> -1 Then
                            .BranchName = dt.Rows(i).Item("BranchName").ToString.Trim
                        End If
                        .ClientCode = dt.Rows(i).Item("ClientCode").ToString.Trim
                        .ClientName = dt.Rows(i).Item("ClientName").ToString.Trim
                        .Deposit = CLng(CDbl(dt.Rows(i).Item("Deposit")) * 100)
                        .AddSubDeposit = CLng(CDbl(dt.Rows(i).Item("AddSubDeposit")) * 100)
                        .NetDeposit = CLng(CDbl(dt.Rows(i).Item("NetDeposit")) * 100)
                        .M2M = CLng(CDbl(dt.Rows(i).Item("M2M")) * 100)
                        ' Percentages such as M2MPerC and MgnToNetDepositPerc are scaled ×100 like
                        ' the amounts: 8.5 becomes 850.
                        .M2MPerC = CLng(CDbl(dt.Rows(i).Item("M2MPerC")) * 100)
                        .BookedPL = CLng(CDbl(dt.Rows(i).Item("BookedPL")) * 100)
                        .TotalMargin = CLng(CDbl(dt.Rows(i).Item("TotalMargin")) * 100)
                        .RealTimeLedBal = CLng(CDbl(dt.Rows(i).Item("RealTimeLedBal")) * 100)
                        .MgnToNetDepositPerc = CLng(CDbl(dt.Rows(i).Item("MgnToNetDepositPerc")) * 100)
                        ' ClientMb and BranchMb are converted without ×100, so they travel as
                        ' whole numbers, with any fraction rounded away by CLng.
                        .MbClient = CLng(CDbl(dt.Rows(i).Item("ClientMb")))
                        .MbBranch = CLng(CDbl(dt.Rows(i).Item("BranchMb")))
                        ' Email and product type are required text columns; ToString.Trim
                        ' tolerates DBNull.
                        .ClientEmailid = dt.Rows(i).Item("ClientEmailid").ToString.Trim
                        .ProductType = dt.Rows(i).Item("ProductType").ToString.Trim
                        ' These turnover and session columns are optional and scaled ×100 when
                        ' present.
                        If dt.Columns.IndexOf("TotMgnUtiMCX") <> -1 Then .TotMgnUtiMCX = CLng(CDbl(dt.Rows(i).Item("TotMgnUtiMCX")) * 100)
                        If dt.Columns.IndexOf("TotMgnUtiNCDEX") <> -1 Then .TotMgnUtiNCDEX = CLng(CDbl(dt.Rows(i).Item("TotMgnUtiNCDEX")) * 100)
                        If dt.Columns.IndexOf("Charges") <> -1 Then .Charges = CLng(CDbl(dt.Rows(i).Item("Charges")) * 100)
                        If dt.Columns.IndexOf("TotalTO") <> -1 Then .TotalTO = CLng(CDbl(dt.Rows(i).Item("TotalTO")) * 100)
                        If dt.Columns.IndexOf("Upto5") <> -1 Then .Upto5 = CLng(CDbl(dt.Rows(i).Item("Upto5")) * 100)
                        ' The TillEOD column feeds the field named After5, and Upto9PM feeds
                        ' Upto9, so column and field names do not line up here.
                        If dt.Columns.IndexOf("TillEOD") <> -1 Then .After5 = CLng(CDbl(dt.Rows(i).Item("TillEOD")) * 100)
                        If dt.Columns.IndexOf("TotSession") <> -1 Then .TotSession = CLng(CDbl(dt.Rows(i).Item("TotSession")) * 100)
                        If dt.Columns.IndexOf("Upto9PM") <> -1 Then .Upto9 = CLng(CDbl(dt.Rows(i).Item("Upto9PM")) * 100)
                        ' OptMTM is converted with CType to Long and is not scaled, unlike the
                        ' other amounts in this row.
                        If dt.Columns.IndexOf("OptMTM") <> -1 Then .OptMTM = CType(dt.Rows(i).Item("OptMTM"), Long)
                    End With
                    If (i + 1) Mod 150 = 0 Then
                        If i = dt.Rows.Count - 1 Then Exit For
                        mRepData.Pktcount -= 1
                        ' Mid-loop packets are sent under COMMODITY_COMBIND_M2M_REQ.
                        SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.COMMODITY_COMBIND_M2M_REQ, SocketID)
                        'Initialize for next (Client Details)
                        ReDim mRepData.CommodityM2MData(149)
                    End If
                Next
                mRepData.Pktcount = 0
                ' The final packet carries Pktcount 0.
                SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.COMMODITY_COMBIND_M2M_REQ, SocketID)
            Else
                SendErrorMsg(SocketID, objFuncResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, objFuncResponse.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Answers KYN_FNOM2MNEW_REQ. It uses exactly the same field mapping,
    ''' stKYNFNOM2MSummaryResponse layout and 200-row packets as ProcessKYNFNOM2MSummary. Rows come
    ''' instead from GetFNOM2MSummaryNewData, and the reply code is KYN_FNOM2MNEW_REQ.
    ''' </summary>
    Public Sub ProcessFNOM2MSummaryNew(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim mRequestData As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            mRequestData = CType(ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, mRequestData.GetType), xHawkEyeStructures.mdlStructures.ClientPosnRequest)
            Dim objFuncResponse As ClassLibrary.mdlStructure.FuncResponse = g_oBusLogic.GetFNOM2MSummaryNewData(mRequestData)
            If objFuncResponse.bStatus Then

                Dim dt As New DataTable
                dt = CType(objFuncResponse.oRetObject, DataTable)
                Dim mRepData As New xHawkEyeStructures.mdlStructures.stKYNFNOM2MSummaryResponse
                Dim i As Integer
                ReDim mRepData.stKYNM2MData(199)
                ' For example, 600 rows gives 3 packets; row 599 is the last, so the third packet
                ' is the final send with 0.
                mRepData.Pktcount = CInt(Math.Ceiling(dt.Rows.Count / 200))
                For i = 0 To dt.Rows.Count - 1
                    Dim n As Integer = i Mod 200
                    With mRepData.stKYNM2MData(n)
                        .ClientCode = dt.Rows(i).Item("ClientCode").ToString.Trim
                        .FamilyCode = dt.Rows(i).Item("FamilyCode").ToString.Trim
                        .SubBranchCode = dt.Rows(i).Item("SubBranchCode").ToString.Trim
                        .ClientName = dt.Rows(i).Item("ClientName").ToString.Trim
                        .ChequesRecd = CLng(CDbl(dt.Rows(i).Item("ChequesRecd")) * 100)
                        .FNOM2M = CLng(CDbl(dt.Rows(i).Item("FNOM2M")) * 100)
                        .OptBuyPrem = CLng(CDbl(dt.Rows(i).Item("OptBuyPrem")) * 100)
                        .OptSellPrem = CLng(CDbl(dt.Rows(i).Item("OptSellPrem")) * 100)
                        .OptBSPrem = CLng(CDbl(dt.Rows(i).Item("OptBSPrem")) * 100)
                        .TodaysSPANMgn = CLng(CDbl(dt.Rows(i).Item("TodaysSPANMgn")) * 100)
                        .TodaysExposureMgn = CLng(CDbl(dt.Rows(i).Item("TodaysExposureMgn")) * 100)
                        .TodaysTotalMgn = CLng(CDbl(dt.Rows(i).Item("TodaysTotalMgn")) * 100)
                        .OptLiquidateVal = CLng(CDbl(dt.Rows(i).Item("OptLiquidateVal")) * 100)
                        .OptM2M = CLng(CDbl(dt.Rows(i).Item("OptM2M")) * 100)
                        .OptBuyPrem = CLng(CDbl(dt.Rows(i).Item("OptBuyPrem")) * 100)
                        .OptSellPrem = CLng(CDbl(dt.Rows(i).Item("OptSellPrem")) * 100)
                        .FOShortage = CLng(CDbl(dt.Rows(i).Item("FOShortage")) * 100)
                        .Risk = CLng(CDbl(dt.Rows(i).Item("Risk")) * 100)
                        .NetFund = CLng(CDbl(dt.Rows(i).Item("NetFund")) * 100)
                        .Remark = dt.Rows(i).Item("Remark").ToString.Trim
                        ' As in the KYN handler, the column M2Mperc feeds M2Mper, scaled ×100.
                        .M2Mper = CLng(CDbl(dt.Rows(i).Item("M2Mperc")) * 100)
                        ' The optional commodity and currency columns are handled the same way as
                        ' in ProcessKYNFNOM2MSummary.
                        If dt.Columns.IndexOf("CommodityMgn") <> -1 Then .CommodityMgn = CLng(CDbl(dt.Rows(i).Item("CommodityMgn")) * 100)
                        If dt.Columns.IndexOf("CommodityM2M") <> -1 Then .CommodityM2M = CLng(CDbl(dt.Rows(i).Item("CommodityM2M")) * 100)
                        If dt.Columns.IndexOf("CurrencyMgn") <> -1 Then .CurrencyMgn = CLng(CDbl(dt.Rows(i).Item("CurrencyMgn")) * 100)
                        If dt.Columns.IndexOf("CurrencyM2M") <> -1 Then .CurrencyM2M = CLng(CDbl(dt.Rows(i).Item("CurrencyM2M")) * 100)
                    End With
                    If (i + 1) Mod 200 = 0 Then
                        If i = dt.Rows.Count - 1 Then Exit For
                        mRepData.Pktcount -= 1
                        ' Mid-loop packets are sent under KYN_FNOM2MNEW_REQ.
                        SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.KYN_FNOM2MNEW_REQ, SocketID)
                        'Initialize for next (Client Details)
                        ReDim mRepData.stKYNM2MData(199)
                    End If
                Next
                mRepData.Pktcount = 0
                ' The final packet carries Pktcount 0 under the NEW code.
                SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.KYN_FNOM2MNEW_REQ, SocketID)
            Else
                SendErrorMsg(SocketID, objFuncResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process GalroFen FNO M2M Summary New Request", MsgCd)
        End Try
    End Sub

    'Dorlalix Reqs
    Public Sub ProcessFinancialObligationRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sType As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        ' Answers EVNOBEX_FINANCIAL_OBLIGATION_REQ. It decodes an stEVNOBEXDataRequest, gets rows
        ' from GetFinancialObligation and fills stNFNOSegResponse, 40 rows per packet. That
        ' 40-slot segment layout is reused by several EVNOBEX handlers, so its field names do not
        ' describe these columns: AccBalTDay goes into CashMTM, NetObligation into CashVol, and
        ' BOMPull into TotVol.
        Dim objFuncResponse As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim mRequestData As New xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest
            mRequestData = CType(ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, mRequestData.GetType), xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest)
            objFuncResponse = g_oBusLogic.GetFinancialObligation(mRequestData)
            If objFuncResponse.bStatus = True Then
                Dim dt As DataTable = CType(objFuncResponse.oRetObject, DataTable)
                ' Result Table to Stucture
                Dim mRepData As New xHawkEyeStructures.mdlStructures.stNFNOSegResponse
                Dim i As Integer
                ' 40 default slots per packet, shared by the financial, bill, security and NBFC
                ' handlers.
                ReDim mRepData.NFNOSegment(39)
                ' For example, 100 rows gives Ceiling(2.5) = 3. Packets go out after rows 39 and
                ' 79 with counts 2 and 1, and rows 80 to 99 travel with 0.
                mRepData.Pktcount = CInt(Math.Ceiling(dt.Rows.Count / 40))
                For i = 0 To dt.Rows.Count - 1
                    Dim n As Integer = i Mod 40
                    With mRepData.NFNOSegment(n)
                        ' The bang form reads ClientCode; ToString.Trim keeps a DBNull code from
                        ' throwing.
                        .ClientCode = dt.Rows(i)!ClientCode.ToString.Trim
                        ' Each value is converted with CType to Double and multiplied by 100. The
                        ' product is assigned through whatever conversion the field's type
                        ' requires, and a DBNull value throws.
                        .CashMTM = CType(dt.Rows(i).Item("AccBalTDay"), Double) * 100
                        .FNOMTM = CType(dt.Rows(i).Item("AccBalT1Day"), Double) * 100
                        .CurrMTM = CType(dt.Rows(i).Item("TDayTrxObli"), Double) * 100
                        .CashTrxObli = CType(dt.Rows(i).Item("TDayCashTrxObli"), Double) * 100
                        .FNOTrxObli = CType(dt.Rows(i).Item("TDayFNOTrxObli"), Double) * 100
                        .TotMTM = CType(dt.Rows(i).Item("ShortSalesLTP"), Double) * 100
                        ' The NetObligation column ends up in the field named CashVol.
                        .CashVol = CType(dt.Rows(i).Item("NetObligation"), Double) * 100
                        .FNOVol = CType(dt.Rows(i).Item("FundBlockReceipt"), Double) * 100
                        .CurrVol = CType(dt.Rows(i).Item("BOMPush"), Double) * 100
                        .TotVol = CType(dt.Rows(i).Item("BOMPull"), Double) * 100
                    End With
                    If (i + 1) Mod 40 = 0 Then
                        If i = dt.Rows.Count - 1 Then Exit For
                        mRepData.Pktcount -= 1
                        ' Mid-loop packets are sent under EVNOBEX_FINANCIAL_OBLIGATION_REQ.
                        SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.EVNOBEX_FINANCIAL_OBLIGATION_REQ, SocketID)
                        'Initialize for next (Client Details)
                        ReDim mRepData.NFNOSegment(39)
                    End If
                Next
                mRepData.Pktcount = 0
                ' The final packet carries Pktcount 0.
                SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.EVNOBEX_FINANCIAL_OBLIGATION_REQ, SocketID)
            Else
                SendErrorMsg(SocketID, objFuncResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, objFuncResponse.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Answers EVNOBEX_BILL_DETAILS_REQ with rows from GetBillDetails, packed into the same 40-slot
    ''' NFNOSegment array. TradeDate and ContractNo travel as text in FamilyCode and BranchName. The
    ''' charge columns from BuyVal to BillVal are spread over the numeric fields, each scaled ×100.
    ''' </summary>
    Public Sub ProcessBillDetailsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sType As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim objFuncResponse As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim mRequestData As New xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest
            mRequestData = CType(ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, mRequestData.GetType), xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest)
            objFuncResponse = g_oBusLogic.GetBillDetails(mRequestData)
            If objFuncResponse.bStatus = True Then
                Dim dt As DataTable = CType(objFuncResponse.oRetObject, DataTable)
                ' Result Table to Stucture
                Dim mRepData As New xHawkEyeStructures.mdlStructures.stNFNOSegResponse
                Dim i As Integer
                ReDim mRepData.NFNOSegment(39)
                ' For example, 40 rows makes one packet, because row 39 is both full and last.
                mRepData.Pktcount = CInt(Math.Ceiling(dt.Rows.Count / 40))
                For i = 0 To dt.Rows.Count - 1
                    Dim n As Integer = i Mod 40
                    With mRepData.NFNOSegment(n)
                        ' The trade date is sent as trimmed text in FamilyCode, not as a date
                        ' value.
                        .FamilyCode = dt.Rows(i)!TradeDate.ToString.Trim
                        .BranchName = dt.Rows(i)!ContractNo.ToString.Trim
                        .ClientCode = dt.Rows(i)!ClientCode.ToString.Trim
                        .ClientName = dt.Rows(i)!ClientName.ToString.Trim
                        .CashMTM = CType(dt.Rows(i).Item("BuyVal"), Double) * 100
                        .FNOMTM = CType(dt.Rows(i).Item("SellVal"), Double) * 100
                        .CurrMTM = CType(dt.Rows(i).Item("STT"), Double) * 100
                        .TotMTM = CType(dt.Rows(i).Item("SEBIFees"), Double) * 100
                        .CashVol = CType(dt.Rows(i).Item("SerTax"), Double) * 100
                        .FNOVol = CType(dt.Rows(i).Item("OtherCharges"), Double) * 100
                        .CurrVol = CType(dt.Rows(i).Item("DematCharges"), Double) * 100
                        .TotVol = CType(dt.Rows(i).Item("AuctionCharges"), Double) * 100
                        ' StampDuty, TOC, RoundOff and BillVal fill the span and exposure fields
                        ' Pspan, pExposure, pTotalreq and Span.
                        .Pspan = CType(dt.Rows(i).Item("StampDuty"), Double) * 100
                        .pExposure = CType(dt.Rows(i).Item("TOC"), Double) * 100
                        .pTotalreq = CType(dt.Rows(i).Item("RoundOff"), Double) * 100
                        .Span = CType(dt.Rows(i).Item("BillVal"), Double) * 100
                    End With
                    If (i + 1) Mod 40 = 0 Then
                        If i = dt.Rows.Count - 1 Then Exit For
                        mRepData.Pktcount -= 1
                        ' Mid-loop packets are sent under EVNOBEX_BILL_DETAILS_REQ.
                        SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.EVNOBEX_BILL_DETAILS_REQ, SocketID)
                        'Initialize for next (Client Details)
                        ReDim mRepData.NFNOSegment(39)
                    End If
                Next
                mRepData.Pktcount = 0
                ' The final packet carries Pktcount 0.
                SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.EVNOBEX_BILL_DETAILS_REQ, SocketID)
            Else
                SendErrorMsg(SocketID, objFuncResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, objFuncResponse.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Answers EVNOBEX_SECURITY_OBLIGATION_REQ with rows from GetSecurityObligation. The rows are
    ''' per scrip rather than per client, so Scrip is stored in ClientCode. Quantities are sent
    ''' unscaled, and the pull and transfer quantities have dedicated fields.
    ''' </summary>
    Public Sub ProcessSecurityObligationRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sType As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim objFuncResponse As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim mRequestData As New xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest
            mRequestData = CType(ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, mRequestData.GetType), xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest)
            objFuncResponse = g_oBusLogic.GetSecurityObligation(mRequestData)
            If objFuncResponse.bStatus = True Then
                Dim dt As DataTable = CType(objFuncResponse.oRetObject, DataTable)
                ' Result Table to Stucture
                Dim mRepData As New xHawkEyeStructures.mdlStructures.stNFNOSegResponse
                Dim i As Integer
                ReDim mRepData.NFNOSegment(39)
                ' Same 40-row packets as the other EVNOBEX reports.
                mRepData.Pktcount = CInt(Math.Ceiling(dt.Rows.Count / 40))
                For i = 0 To dt.Rows.Count - 1
                    Dim n As Integer = i Mod 40
                    With mRepData.NFNOSegment(n)
                        ' The scrip identifier travels in ClientCode.
                        .ClientCode = dt.Rows(i)!Scrip.ToString.Trim
                        ' These are quantities, so there is no ×100: 250 shares are sent as 250.
                        .CashMTM = CType(dt.Rows(i).Item("VBQty"), Double)
                        .FNOMTM = CType(dt.Rows(i).Item("SetlQty"), Double)
                        .CurrMTM = CType(dt.Rows(i).Item("SRQty"), Double)
                        .TotMTM = CType(dt.Rows(i).Item("BlockQty"), Double)
                        .CashVol = CType(dt.Rows(i).Item("TotQty"), Double)
                        .FNOVol = CType(dt.Rows(i).Item("TDayGrossQtyBSE"), Double)
                        .CurrVol = CType(dt.Rows(i).Item("TDayGrossQtyNSE"), Double)
                        .TotVol = CType(dt.Rows(i).Item("BSENetSellQty"), Double)
                        .Pspan = CType(dt.Rows(i).Item("NSENetSellQty"), Double)
                        ' The pull and transfer quantities use fields named after their columns.
                        .QtyToPullBOMToVSL = CType(dt.Rows(i).Item("QtyToPullBOMToVSL"), Double)
                        .BSEPullQty = CType(dt.Rows(i).Item("BSEPullQty"), Double)
                        .NSEPullQty = CType(dt.Rows(i).Item("NSEPullQty"), Double)
                        .QtytotranfNSEPoolVB = CType(dt.Rows(i).Item("QtytotranfNSEPoolVB"), Double)
                        .QtytotranfBSEPoolVB = CType(dt.Rows(i).Item("QtytotranfBSEPoolVB"), Double)
                    End With
                    If (i + 1) Mod 40 = 0 Then
                        If i = dt.Rows.Count - 1 Then Exit For
                        mRepData.Pktcount -= 1
                        ' Mid-loop packets are sent under EVNOBEX_SECURITY_OBLIGATION_REQ.
                        SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.EVNOBEX_SECURITY_OBLIGATION_REQ, SocketID)
                        'Initialize for next (Client Details)
                        ReDim mRepData.NFNOSegment(39)
                    End If
                Next
                mRepData.Pktcount = 0
                ' The final packet carries Pktcount 0.
                SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.EVNOBEX_SECURITY_OBLIGATION_REQ, SocketID)
            Else
                SendErrorMsg(SocketID, objFuncResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, objFuncResponse.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Answers EVNOBEX_NBFC_RISK_REPORT_REQ with rows from GetNBFCRiskReport. Eighteen required
    ''' columns are spread over the generic segment fields, each ×100. Ten optional columns use
    ''' dedicated fields and are scaled with CLng.
    ''' </summary>
    Public Sub ProcessNBFCRiskReportRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sType As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim objFuncResponse As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim mRequestData As New xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest
            mRequestData = CType(ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, mRequestData.GetType), xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest)
            objFuncResponse = g_oBusLogic.GetNBFCRiskReport(mRequestData)
            If objFuncResponse.bStatus = True Then
                Dim dt As DataTable = CType(objFuncResponse.oRetObject, DataTable)
                ' Result Table to Stucture
                Dim mRepData As New xHawkEyeStructures.mdlStructures.stNFNOSegResponse
                Dim i As Integer
                ReDim mRepData.NFNOSegment(39)
                ' 40 rows per packet, e.g. 41 rows give 2 packets, the second holding one row.
                mRepData.Pktcount = CInt(Math.Ceiling(dt.Rows.Count / 40))
                For i = 0 To dt.Rows.Count - 1
                    Dim n As Integer = i Mod 40
                    With mRepData.NFNOSegment(n)
                        .ClientCode = dt.Rows(i).Item("ClientCode").ToString.Trim
                        .ClientName = dt.Rows(i).Item("ClientName").ToString.Trim
                        ' LoanLim lands in CashMTM, and the ledger columns follow into FNOMTM,
                        ' CurrMTM and TotMTM.
                        .CashMTM = CType(dt.Rows(i).Item("LoanLim"), Double) * 100
                        .FNOMTM = CType(dt.Rows(i).Item("FCHLed"), Double) * 100
                        .CurrMTM = CType(dt.Rows(i).Item("FCSLLed"), Double) * 100
                        .TotMTM = CType(dt.Rows(i).Item("CombinedLed"), Double) * 100
                        .CashVol = CType(dt.Rows(i).Item("FCHHoldValue"), Double) * 100
                        .FNOVol = CType(dt.Rows(i).Item("GrossHolding"), Double) * 100
                        .CurrVol = CType(dt.Rows(i).Item("AfterHCVal"), Double) * 100
                        .TotVol = CType(dt.Rows(i).Item("MarginSafety"), Double) * 100
                        .Pspan = CType(dt.Rows(i).Item("Shortage"), Double) * 100
                        .pExposure = CType(dt.Rows(i).Item("Funding"), Double) * 100
                        .pTotalreq = CType(dt.Rows(i).Item("TodayBuying"), Double) * 100
                        .Exposure = CType(dt.Rows(i).Item("TodaySelling"), Double) * 100
                        .TotalReq = CType(dt.Rows(i).Item("ShortSell"), Double) * 100
                        .PremiumDrCr = CType(dt.Rows(i).Item("SafetyCover"), Double) * 100
                        .OptionM2M = CType(dt.Rows(i).Item("SafetyCoverAHC"), Double) * 100
                        ' The cover percentages are scaled ×100, so 110.5 percent becomes 11050.
                        .Expenses = CType(dt.Rows(i).Item("CoverPerc"), Double) * 100
                        .IncrDecMargin = CType(dt.Rows(i).Item("CoverPercAHC"), Double) * 100
                        ' The optional columns are read only when present; absent ones keep the
                        ' default from the ReDim.
                        If dt.Columns.IndexOf("ChequeRec") <> -1 Then .ChequeRec = CLng(CDbl(dt.Rows(i).Item("ChequeRec")) * 100)
                        If dt.Columns.IndexOf("FNOSpanMgn") <> -1 Then .FNOSpanMgn = CLng(CDbl(dt.Rows(i).Item("FNOSpanMgn")) * 100)
                        If dt.Columns.IndexOf("FNOExpMgn") <> -1 Then .FNOExpMgn = CLng(CDbl(dt.Rows(i).Item("FNOExpMgn")) * 100)
                        If dt.Columns.IndexOf("FNONetPrem") <> -1 Then .FNONetPrem = CLng(CDbl(dt.Rows(i).Item("FNONetPrem")) * 100)
                        If dt.Columns.IndexOf("OptVal") <> -1 Then .OptVal = CLng(CDbl(dt.Rows(i).Item("OptVal")) * 100)
                        If dt.Columns.IndexOf("CurrNetPrem") <> -1 Then .CurrNetPrem = CLng(CDbl(dt.Rows(i).Item("CurrNetPrem")) * 100)
                        If dt.Columns.IndexOf("CurrOptVal") <> -1 Then .CurrOptVal = CLng(CDbl(dt.Rows(i).Item("CurrOptVal")) * 100)
                        If dt.Columns.IndexOf("CurrTotMgn") <> -1 Then .CurrTotMgn = CLng(CDbl(dt.Rows(i).Item("CurrTotMgn")) * 100)
                        ' The TotMTM column goes into TotMTM1, because the TotMTM field already
                        ' carries CombinedLed above.
                        If dt.Columns.IndexOf("TotMTM") <> -1 Then .TotMTM1 = CLng(CDbl(dt.Rows(i).Item("TotMTM")) * 100)
                        If dt.Columns.IndexOf("IncDecMgn") <> -1 Then .IncDecMgn = CLng(CDbl(dt.Rows(i).Item("IncDecMgn")) * 100)
                    End With
                    If (i + 1) Mod 40 = 0 Then
                        If i = dt.Rows.Count - 1 Then Exit For
                        mRepData.Pktcount -= 1
                        ' Mid-loop packets are sent under EVNOBEX_NBFC_RISK_REPORT_REQ.
                        SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.EVNOBEX_NBFC_RISK_REPORT_REQ, SocketID)
                        'Initialize for next (Client Details)
                        ReDim mRepData.NFNOSegment(39)
                    End If
                Next
                mRepData.Pktcount = 0
                ' The final packet carries Pktcount 0.
                SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.EVNOBEX_NBFC_RISK_REPORT_REQ, SocketID)
            Else
                SendErrorMsg(SocketID, objFuncResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, objFuncResponse.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Answers EVNOBEX_ALLSEG_BRANCHTO_REQ with one row per branch from GetAllSegBranchWiseTO, 200
    ''' per packet, in stAllSegmentBranchwiseTO.Data. Only BranchID and BranchName are required;
    ''' each segment turnover column is optional.
    ''' </summary>
    Public Sub ProcessAllSegBranchWiseTORequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sType As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim objFuncResponse As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim mRequestData As New xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest
            mRequestData = CType(ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, mRequestData.GetType), xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest)
            objFuncResponse = g_oBusLogic.GetAllSegBranchWiseTO(mRequestData)
            If objFuncResponse.bStatus = True Then
                Dim dt As DataTable = CType(objFuncResponse.oRetObject, DataTable)
                ' Result Table to Stucture
                Dim mRepData As New xHawkEyeStructures.mdlStructures.stAllSegmentBranchwiseTO
                Dim i As Integer
                ReDim mRepData.Data(199)
                ' For example, 37 branches gives 1 packet with Pktcount 0.
                mRepData.Pktcount = CInt(Math.Ceiling(dt.Rows.Count / 200))
                For i = 0 To dt.Rows.Count - 1
                    Dim n As Integer = i Mod 200
                    With mRepData.Data(n)
                        .BranchID = dt.Rows(i).Item("BranchID").ToString.Trim
                        .BranchName = dt.Rows(i).Item("BranchName").ToString.Trim
                        ' NoOfClients is a count, converted without ×100.
                        If dt.Columns.IndexOf("NoOfClients") <> -1 Then .NoOfClients = CLng(CDbl(dt.Rows(i).Item("NoOfClients")))
                        ' Turnover columns are scaled ×100 when present, so 1500000.25 becomes
                        ' 150000025.
                        If dt.Columns.IndexOf("CashNSEBSE") <> -1 Then .CashNSEBSE = CLng(CDbl(dt.Rows(i).Item("CashNSEBSE")) * 100)
                        If dt.Columns.IndexOf("NSEFO") <> -1 Then .NSEFO = CLng(CDbl(dt.Rows(i).Item("NSEFO")) * 100)
                        If dt.Columns.IndexOf("CurrNSEMCX") <> -1 Then .CurrNSEMCX = CLng(CDbl(dt.Rows(i).Item("CurrNSEMCX")) * 100)
                        If dt.Columns.IndexOf("CommMCXNCDEX") <> -1 Then .CommMCXNCDEX = CLng(CDbl(dt.Rows(i).Item("CommMCXNCDEX")) * 100)
                        If dt.Columns.IndexOf("Spot") <> -1 Then .Spot = CLng(CDbl(dt.Rows(i).Item("Spot")) * 100)
                        If dt.Columns.IndexOf("Total") <> -1 Then .Total = CLng(CDbl(dt.Rows(i).Item("Total")) * 100)
                    End With
                    If (i + 1) Mod 200 = 0 Then
                        If i = dt.Rows.Count - 1 Then Exit For
                        mRepData.Pktcount -= 1
                        ' Mid-loop packets are sent under EVNOBEX_ALLSEG_BRANCHTO_REQ.
                        SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.EVNOBEX_ALLSEG_BRANCHTO_REQ, SocketID)
                        'Initialize for next (Client Details)
                        ReDim mRepData.Data(199)
                    End If
                Next
                mRepData.Pktcount = 0
                ' The final packet carries Pktcount 0.
                SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.EVNOBEX_ALLSEG_BRANCHTO_REQ, SocketID)
            Else
                SendErrorMsg(SocketID, objFuncResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, objFuncResponse.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Answers EVNOBEX_GALVETRO_DEALERWISE_REPORT_REQ with rows from GetGalvetroDealerwiseReport,
    ''' 50 per packet, in stGalvetroResponse. Dealer data is stored in client-named fields: DealerID
    ''' in ClientCode, DealerName in ClientName, BranchId in AddlChar1, Type in AddlChar2 and State
    ''' in ClientLocation.
    ''' </summary>
    Public Sub ProcessGalvetroDealerwiseReportRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sType As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim objFuncResponse As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim mRequestData As New xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest
            mRequestData = CType(ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, mRequestData.GetType), xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest)
            objFuncResponse = g_oBusLogic.GetGalvetroDealerwiseReport(mRequestData)
            If objFuncResponse.bStatus = True Then
                Dim dt As DataTable = CType(objFuncResponse.oRetObject, DataTable)
                ' Result Table to Stucture
                Dim mRepData As New xHawkEyeStructures.mdlStructures.stGalvetroResponse
                Dim i As Integer
                ReDim mRepData.GalvetroResp(49)
                ' For example, 120 rows gives Ceiling(2.4) = 3. Packets go out after rows 49 and
                ' 99 with counts 2 and 1, and the last 20 rows travel with 0.
                mRepData.Pktcount = CInt(Math.Ceiling(dt.Rows.Count / 50))
                For i = 0 To dt.Rows.Count - 1
                    Dim n As Integer = i Mod 50
                    With mRepData.GalvetroResp(n)
                        .ClientCode = dt.Rows(i).Item("DealerID").ToString.Trim
                        .ClientName = dt.Rows(i).Item("DealerName").ToString.Trim
                        .AddlChar1 = dt.Rows(i).Item("BranchId").ToString.Trim
                        .AddlChar2 = dt.Rows(i).Item("Type").ToString.Trim
                        .ClientLocation = dt.Rows(i).Item("State").ToString.Trim
                        ' The turnover and ratio columns (DWBW, BWSW, SWTot) are all scaled ×100.
                        .DealerTO = CType(dt.Rows(i).Item("DealerTO"), Double) * 100
                        .DWBW = CType(dt.Rows(i).Item("DWBW"), Double) * 100
                        .BranchTO = CType(dt.Rows(i).Item("BranchTO"), Double) * 100
                        .BWSW = CType(dt.Rows(i).Item("BWSW"), Double) * 100
                        .StateTO = CType(dt.Rows(i).Item("StateTO"), Double) * 100
                        .SWTot = CType(dt.Rows(i).Item("SWTot"), Double) * 100
                        .TotTO = CType(dt.Rows(i).Item("TotTO"), Double) * 100
                    End With
                    If (i + 1) Mod 50 = 0 Then
                        If i = dt.Rows.Count - 1 Then Exit For
                        mRepData.Pktcount -= 1
                        ' Mid-loop packets are sent under EVNOBEX_GALVETRO_DEALERWISE_REPORT_REQ.
                        SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.EVNOBEX_GALVETRO_DEALERWISE_REPORT_REQ, SocketID)
                        'Initialize for next (Client Details)
                        ReDim mRepData.GalvetroResp(49)
                    End If
                Next
                mRepData.Pktcount = 0
                ' The final packet carries Pktcount 0.
                SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.EVNOBEX_GALVETRO_DEALERWISE_REPORT_REQ, SocketID)
            Else
                SendErrorMsg(SocketID, objFuncResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, objFuncResponse.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Answers EVNOBEX_GALVETRO_REPORT_REQ with rows from GetGalvetroReport, 50 per packet. Nearly
    ''' every column is required: a missing one makes Item throw ArgumentException, and a null
    ''' numeric one makes CType throw, both ending in the Catch with the business Msg.
    ''' </summary>
    Public Sub ProcessGalvetroReportRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sType As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim objFuncResponse As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim mRequestData As New xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest
            mRequestData = CType(ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, mRequestData.GetType), xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest)
            objFuncResponse = g_oBusLogic.GetGalvetroReport(mRequestData)
            If objFuncResponse.bStatus = True Then
                Dim dt As DataTable = CType(objFuncResponse.oRetObject, DataTable)
                ' Result Table to Stucture
                Dim mRepData As New xHawkEyeStructures.mdlStructures.stGalvetroResponse
                Dim i As Integer
                ReDim mRepData.GalvetroResp(49)
                ' Same 50-row sizing as the dealerwise report, which shares stGalvetroResponse.
                mRepData.Pktcount = CInt(Math.Ceiling(dt.Rows.Count / 50))
                For i = 0 To dt.Rows.Count - 1
                    Dim n As Integer = i Mod 50
                    With mRepData.GalvetroResp(n)
                        .ClientName = dt.Rows(i).Item("ClientName").ToString.Trim
                        .ClientCode = dt.Rows(i).Item("ClientCode").ToString.Trim
                        .ClientLocation = dt.Rows(i).Item("ClientLocation").ToString.Trim
                        ' Exposure, margin, ledger and limit columns are all converted to Double
                        ' and scaled ×100.
                        .DervExpTot = CType(dt.Rows(i).Item("DervExpTot"), Double) * 100
                        .DervExpNCDEX = CType(dt.Rows(i).Item("DervExpNCDEX"), Double) * 100
                        .DervExpMCX = CType(dt.Rows(i).Item("DervExpMCX"), Double) * 100
                        .CurrDervExpTot = CType(dt.Rows(i).Item("CurrDervExpTot"), Double) * 100
                        .CurrDervExpNCDEX = CType(dt.Rows(i).Item("CurrDervExpNCDEX"), Double) * 100
                        .CurrDervExpMCX = CType(dt.Rows(i).Item("CurrDervExpMCX"), Double) * 100
                        .InitMgnReversal = CType(dt.Rows(i).Item("InitMgnReversal"), Double) * 100
                        .ExpMgnReversal = CType(dt.Rows(i).Item("ExpMgnReversal"), Double) * 100
                        .AddMgnReversal = CType(dt.Rows(i).Item("AddMgnReversal"), Double) * 100
                        .SpreadMargin = CType(dt.Rows(i).Item("SpreadMargin"), Double) * 100
                        .CurrTotMargin = CType(dt.Rows(i).Item("CurrTotMargin"), Double) * 100
                        .CurrNCDEXMargin = CType(dt.Rows(i).Item("CurrNCDEXMargin"), Double) * 100
                        .CurrMCXMargin = CType(dt.Rows(i).Item("CurrMCXMargin"), Double) * 100
                        .Ledger = CType(dt.Rows(i).Item("Ledger"), Double) * 100
                        .NetLedgerMTM = CType(dt.Rows(i).Item("NetLedgerMTM"), Double) * 100
                        .SecurityB = CType(dt.Rows(i).Item("SecurityB"), Double) * 100
                        .OtherMgn = CType(dt.Rows(i).Item("OtherMgn"), Double) * 100
                        .MutualFund = CType(dt.Rows(i).Item("MutualFund"), Double) * 100
                        .PledgeStock = CType(dt.Rows(i).Item("PledgeStock"), Double) * 100
                        .NLV = CType(dt.Rows(i).Item("NLV"), Double) * 100
                        ' MarginPerc is scaled too, so 35.75 percent becomes 3575.
                        .MarginPerc = CType(dt.Rows(i).Item("MarginPerc"), Double) * 100
                        .UnclearCheques = CType(dt.Rows(i).Item("UnclearCheques"), Double) * 100
                        .CurrMTM = CType(dt.Rows(i).Item("CurrMTM"), Double) * 100
                        .AddMgnCPRS = CType(dt.Rows(i).Item("AddMgnCPRS"), Double) * 100
                        .AddExp = CType(dt.Rows(i).Item("AddExp"), Double) * 100
                        .RevisedMgn = CType(dt.Rows(i).Item("RevisedMgn"), Double) * 100
                        .RevisedExp = CType(dt.Rows(i).Item("RevisedExp"), Double) * 100
                        .RevisedMgnPerc = CType(dt.Rows(i).Item("RevisedMgnPerc"), Double) * 100
                        .ShortFall = CType(dt.Rows(i).Item("ShortFall"), Double) * 100
                        ' Remarks is converted with ToString first, so DBNull becomes an empty
                        ' string instead of throwing.
                        .Remarks = CType(dt.Rows(i).Item("Remarks").ToString, String)
                        .K2xLimit = CType(dt.Rows(i).Item("K2xLimit"), Double) * 100
                        .K3xLimit = CType(dt.Rows(i).Item("K3xLimit"), Double) * 100
                        .K10Exp = CType(dt.Rows(i).Item("K10Exp"), Double) * 100
                        ' The K2xClients and K3xClients columns are scaled ×100 like the amounts.
                        .K2xClients = CType(dt.Rows(i).Item("K2xClients"), Double) * 100
                        .K3xClients = CType(dt.Rows(i).Item("K3xClients"), Double) * 100
                        .SumExchMgn = CType(dt.Rows(i).Item("SumExchMgn"), Double) * 100
                        .AddlNum1 = CType(dt.Rows(i).Item("AddlNum1"), Double) * 100
                        .AddlNum2 = CType(dt.Rows(i).Item("AddlNum2"), Double) * 100
                        ' The column is read as Addlnum3; DataColumnCollection lookups by name
                        ' ignore case, so AddlNum3 also matches.
                        .AddlNum3 = CType(dt.Rows(i).Item("Addlnum3"), Double) * 100
                        ' The AddlChar text columns are trimmed; ToString keeps DBNull from
                        ' throwing.
                        .AddlChar1 = dt.Rows(i)!AddlChar1.ToString.Trim()
                        .AddlChar2 = dt.Rows(i)!AddlChar2.ToString.Trim()
                        .AddlChar3 = dt.Rows(i)!AddlChar3.ToString.Trim()
                    End With
                    If (i + 1) Mod 50 = 0 Then
                        If i = dt.Rows.Count - 1 Then Exit For
                        mRepData.Pktcount -= 1
                        ' Mid-loop packets are sent under EVNOBEX_GALVETRO_REPORT_REQ.
                        SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.EVNOBEX_GALVETRO_REPORT_REQ, SocketID)
                        'Initialize for next (Client Details)
                        ReDim mRepData.GalvetroResp(49)
                    End If
                Next
                mRepData.Pktcount = 0
                ' The final packet carries Pktcount 0.
                SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.EVNOBEX_GALVETRO_REPORT_REQ, SocketID)
            Else
                SendErrorMsg(SocketID, objFuncResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, objFuncResponse.Msg, Msgcd)
        End Try
    End Sub

    'naked sell
    Public Sub ProcessNakedSellRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        ' Answers EVNOBEX_NAKED_SHORTSELL_REQ. It decodes a ClientPosnRequest, gets rows from
        ' GetNakedSellData, and uses the same stShortageReportResponse and 150-slot array as
        ' ProcessNakedShortSellRequest. It reads a different column set, applies no ×100 scaling
        ' anywhere, and replies under EVNOBEX_NAKED_SHORTSELL_REQ.
        Dim objFuncResponse As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim mRequestData As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            mRequestData = CType(ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, mRequestData.GetType), xHawkEyeStructures.mdlStructures.ClientPosnRequest)
            objFuncResponse = g_oBusLogic.GetNakedSellData(mRequestData)
            If objFuncResponse.bStatus = True Then
                Dim dt As DataTable = CType(objFuncResponse.oRetObject, DataTable)
                ' Result Table to Stucture
                Dim mRepData As New xHawkEyeStructures.mdlStructures.stShortageReportResponse
                Dim i As Integer
                ReDim mRepData.stShortRepData(149)
                ' Same 150-row rule: 150 rows make a single packet with Pktcount 0.
                mRepData.Pktcount = CInt(Math.Ceiling(dt.Rows.Count / 150))
                For i = 0 To dt.Rows.Count - 1
                    Dim n As Integer = i Mod 150
                    With mRepData.stShortRepData(n)
                        ' Every text column here uses CType to String, which throws on DBNull.
                        .BranchCode = CType(dt.Rows(i).Item("BranchID"), String)
                        .ClientCode = CType(dt.Rows(i).Item("ClientCode"), String)
                        .BSEScripCode = CType(dt.Rows(i).Item("ScripCode"), String)
                        .NSEScripCode = CType(dt.Rows(i).Item("ScripCodeNSE"), String)
                        .BODQty = CType(dt.Rows(i).Item("BOD"), Integer)
                        ' The NSE buy and sell quantities go into BuyQty and SellQty.
                        .BuyQty = CType(dt.Rows(i).Item("NSE_BUYQTY"), Long)
                        .SellQty = CType(dt.Rows(i).Item("NSE_SELLQTY"), Long)
                        ' The BSE buy and sell quantity columns are stored unscaled in SellAvgRate
                        ' and SellValue.
                        .SellAvgRate = CDbl(dt.Rows(i).Item("BSE_BUYQTY"))
                        .SellValue = CDbl(dt.Rows(i).Item("BSE_SELLQTY"))
                        .LastRate = CDbl(dt.Rows(i).Item("LastRate"))
                        ' The two intraday net quantity columns are carried as text in BranchName
                        ' and ClientName.
                        .BranchName = CType(dt.Rows(i).Item("NSE_INT_NETQTY"), String)
                        .ClientName = CType(dt.Rows(i).Item("BSE_INT_NETQTY"), String)
                        ' The combined NSE and BSE net quantity feeds NetQty.
                        .NetQty = CType(dt.Rows(i).Item("NSE_BSE_NETQTY"), Long)
                        ' The LiqdValue column is converted with CType to Long, which rounds any
                        ' fraction away.
                        .LiqValue = CType(dt.Rows(i).Item("LiqdValue"), Long)
                    End With
                    If (i + 1) Mod 150 = 0 Then
                        If i = dt.Rows.Count - 1 Then Exit For
                        mRepData.Pktcount -= 1
                        ' Mid-loop packets are sent under EVNOBEX_NAKED_SHORTSELL_REQ.
                        SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.EVNOBEX_NAKED_SHORTSELL_REQ, SocketID)
                        'Initialize for next (Client Details)
                        ReDim mRepData.stShortRepData(149)
                    End If
                Next
                mRepData.Pktcount = 0
                ' The final packet carries Pktcount 0.
                SendData2Clients(mRepData, xHawkEyeStructures.mdlStructures.MessageCodes.EVNOBEX_NAKED_SHORTSELL_REQ, SocketID)
            Else
                SendErrorMsg(SocketID, objFuncResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, objFuncResponse.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one dual-report reply for an explicit set of options: the percentage, login, amount
    ''' and on/off filter all come from the caller, not from the request bytes. The table from
    ''' GetDorlalixDualReqUpper is compressed once with CompressDataTable and sent as numbered
    ''' FileData chunks under DORLALIX_DUAL_PUBLISH_RESP.
    ''' </summary>
    Public Sub ProcessDorlalixDualReqRequestupper(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes, ByVal perc As String, ByVal LoginId As String, ByVal amount As Integer, ByVal onofffilter As Integer)
        Dim S10MBFileIO As New clsFileIO
        Dim objFuncResponse As New ClassLibrary.mdlStructure.FuncResponse

        Try
            Dim mRequestData As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            ' The request bytes are still decoded and handed to the business call alongside the
            ' explicit parameters.
            mRequestData = CType(ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, mRequestData.GetType), xHawkEyeStructures.mdlStructures.ClientPosnRequest)
            objFuncResponse = g_oBusLogic.GetDorlalixDualReqUpper(mRequestData, perc, LoginId, amount, onofffilter)
            If objFuncResponse.bStatus = True Then
                Dim dt As New DataTable
                dt = CType(objFuncResponse.oRetObject, DataTable)
                ' The whole table is compressed once, up front; the chunks below are slices of
                ' that single buffer.
                Dim FullCompressedData() As Byte = S10MBFileIO.CompressDataTable(dt)
                Dim iTotalToBeSent As Long = FullCompressedData.Length
                ' The upper bound is the compressed length \ 9999. For 25000 bytes that is 2,
                ' giving three slots for the three chunks of 10000, 10000 and 5000 bytes.
                ' Ceiling(n / 10000) never exceeds n \ 9999 + 1, so the array always has a slot
                ' for every chunk.
                Dim filData(iTotalToBeSent \ 9999) As ClientServer.mdlCustom.FileData
                Dim uTotalSent As Long = 0
                Dim iCounter As Int32 = 0
                ' The loop runs until the running total equals the compressed length. A
                ' zero-length buffer would send nothing.
                Do While uTotalSent < iTotalToBeSent
                    ' A fresh 10000-byte buffer is made on each pass, so the last, shorter chunk
                    ' is zero-padded after NoOfBytes.
                    Dim BytesToBeSent(9999) As Byte
                    ' The copy always starts at index 0 of FullCompressedData, so progress depends
                    ' on the ChopOff call below replacing that buffer before the next pass. For
                    ' 25000 bytes the copied lengths are 10000, 10000, then Min(10000, what
                    ' remains).
                    Array.Copy(FullCompressedData, BytesToBeSent, Math.Min(BytesToBeSent.Length, FullCompressedData.Length))
                    filData(iCounter).NoOfBytes = Math.Min(BytesToBeSent.Length, FullCompressedData.Length)
                    uTotalSent += filData(iCounter).NoOfBytes
                    ' SeqNo numbers the chunks from 0, and every chunk repeats the full compressed
                    ' FileSize.
                    filData(iCounter).SeqNo = iCounter
                    filData(iCounter).FileSize = iTotalToBeSent
                    ' FileName carries the dual-report timer interval in seconds as text: an
                    ' Interval of 30000 gives "30", and 2500 gives "2.5".
                    filData(iCounter).FileName = (tDorlalixDualRepUsers.Interval / 1000).ToString
                    filData(iCounter).FileContent = BytesToBeSent
                    ' DownloadComplete becomes True only on the chunk where the running total
                    ' reaches the size; for 25000 bytes that is SeqNo 2.
                    filData(iCounter).DownloadComplete = (uTotalSent = iTotalToBeSent)
                    ' The buffer is cut only while more than one chunk's worth remains. On the
                    ' last pass it is left unchanged, and the loop stops because uTotalSent now
                    ' equals the length.
                    If FullCompressedData.Length > BytesToBeSent.Length Then
                        FullCompressedData = ClientServer.mdlCommon.ChopOff(FullCompressedData, BytesToBeSent)
                    End If
                    SendData2Clients(filData(iCounter), xHawkEyeStructures.mdlStructures.MessageCodes.DORLALIX_DUAL_PUBLISH_RESP, SocketID)

                    iCounter += 1
                Loop
            Else
                ' On failure, a reply goes out only when oRetObject is Nothing. That reply is a
                ' single FileData with the default NoOfBytes, 10000 zero bytes and
                ' DownloadComplete True. If oRetObject holds a table, nothing is sent.
                Dim dtError As New DataTable
                dtError = CType(objFuncResponse.oRetObject, DataTable)
                If dtError Is Nothing Then
                    Dim filData(0) As ClientServer.mdlCustom.FileData
                    Dim uTotalSent As Long = 0
                    Dim iCounter As Int32 = 0
                    Dim BytesToBeSent(9999) As Byte
                    uTotalSent += filData(iCounter).NoOfBytes
                    filData(iCounter).SeqNo = iCounter
                    filData(iCounter).FileName = (tDorlalixDualRepUsers.Interval / 1000).ToString
                    filData(iCounter).FileContent = BytesToBeSent
                    filData(iCounter).DownloadComplete = True

                    SendData2Clients(filData(iCounter), xHawkEyeStructures.mdlStructures.MessageCodes.DORLALIX_DUAL_PUBLISH_RESP, SocketID)
                End If
            End If
        Catch ex As Exception
            ' Exceptions are only logged; unlike the report handlers above, no error message is
            ' sent to the socket.
            ErrorLog(ex)

        End Try
    End Sub
    ''' <summary>
    ''' Entry point for DORLALIX_DUAL_REQ. The decoded ScripName doubles as a command. Text
    ''' containing "resetdb" stops the timer, clears the subscribers and resets the database;
    ''' "reset" does the same without the database; "interval=" stores a new timer period. Any other
    ''' request registers or updates the sender's row, keyed by LoginID, in
    ''' g_slClientsdorlalixdualreport. g_dorlalixtimetrue holds "True" or "False" as text to record
    ''' whether this code has started the timer.
    ''' </summary>
    Public Sub ProcessDorlalixDualReqRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        ' This stays 0 unless an existing row with the same LoginID is updated; 0 means a new row
        ' must be appended.
        Dim filterAdded As Int32
        ' S10MBFileIO and objFuncResponse are created up front like in the other dual-report
        ' handlers.
        Dim S10MBFileIO As New clsFileIO
        Dim objFuncResponse As New ClassLibrary.mdlStructure.FuncResponse

        Try
            ' This inner Try keeps a failure in command handling or timer start-up from stopping
            ' the subscription steps below: the error is logged and processing continues.
            Try
                Dim mNewRequestData As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
                mNewRequestData = CType(ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, mNewRequestData.GetType), xHawkEyeStructures.mdlStructures.ClientPosnRequest)
                ' "resetdb" must be tested before "reset", because any text containing "resetdb"
                ' also contains "reset"; in the other order, ResetDB would never run. Matching
                ' ignores case and position, so " ResetDB now " also matches.
                If mNewRequestData.ScripName.ToLower.Trim.Contains("resetdb") = True Then
                    tDorlalixDualRepUsers.Stop()
                    ' Clearing the rows drops every subscriber at once, not just the sender.
                    g_slClientsdorlalixdualreport.Rows.Clear()
                    g_oBusLogic.ResetDB()
                    ' The confirmation is sent under SPL_ERROR, the message type this module uses
                    ' for plain status text.
                    SendErrorMsg(SocketID, "DB Reset close the report", xHawkEyeStructures.mdlStructures.MessageCodes.SPL_ERROR)
                    ' The flag goes back to "False" so that the next ordinary request starts the
                    ' timer again from the stored interval.
                    g_dorlalixtimetrue = "False"
                    Return
                ElseIf mNewRequestData.ScripName.ToLower.Trim.Contains("reset") = True Then
                    tDorlalixDualRepUsers.Stop()
                    g_slClientsdorlalixdualreport.Rows.Clear()
                    SendErrorMsg(SocketID, "Clients Reset", xHawkEyeStructures.mdlStructures.MessageCodes.SPL_ERROR)
                    g_dorlalixtimetrue = "False"
                    Return
                Else
                    ' The timer is started only while the flag is "False", and only when the
                    ' config holds a non-empty dorlalixdualreport value. A value of "60000" sets
                    ' Interval to 60000 and records it in g_dorlalixtimefordualreport. A
                    ' non-numeric value makes CType throw; the inner Catch logs it, and the timer
                    ' and flag stay as they were.
                    If g_dorlalixtimetrue = "False" Then
                        If (g_oUserINFO.ReadValue("dorlalixdualreport") <> "") Then
                            Dim combirpttime As Int32
                            combirpttime = CType(g_oUserINFO.ReadValue("dorlalixdualreport"), Int32)
                            tDorlalixDualRepUsers.Interval = combirpttime
                            g_dorlalixtimefordualreport = combirpttime
                            tDorlalixDualRepUsers.Start()
                            g_dorlalixtimetrue = "True"
                        End If
                    End If
                End If
            Catch ex As Exception
                ErrorLog(ex)
            End Try

            ' The same bytes are decoded a second time; this copy drives the interval command and
            ' the subscription update.
            Dim mRequestData As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            mRequestData = CType(ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, mRequestData.GetType), xHawkEyeStructures.mdlStructures.ClientPosnRequest)
            ' The containment test lower-cases the text, and Replace with CompareMethod.Text also
            ' ignores case, so "Interval=5000" yields "5000". Anything else in the text is kept:
            ' "x interval=5" leaves "x 5", TryParse fails, and "Invalid interval" is returned
            ' without saving.
            If mRequestData.ScripName.ToLower.Trim.Contains("interval=") = True Then

                Dim strinterval1 As String = Strings.Replace(mRequestData.ScripName.Trim, "interval=", "", 1, -1, CompareMethod.Text).Trim
                Dim iParsedInterval As Integer
                If Not Integer.TryParse(strinterval1, iParsedInterval) Then
                    SendErrorMsg(SocketID, "Invalid interval", xHawkEyeStructures.mdlStructures.MessageCodes.SPL_ERROR)
                    Return
                End If
                ' The new value is saved to the same dorlalixdualreport setting that the timer
                ' start-up above reads, so later starts use it.
                With g_oUserINFO
                    .WriteValue("dorlalixdualreport", strinterval1)
                    .SaveToFile(bisEncrypted)
                End With
                ' Which routine runs depends on whether the timer is currently enabled. Both paths
                ' confirm with the interval in seconds, e.g. 5000 gives "Interval reset to 5 Sec".
                ' Interval requests never register a subscriber.
                If tDorlalixDualRepUsers.Enabled = True Then
                    rundorlalixdualreporttimmer()
                Else
                    rundorlalixdualreporttimmer1()
                    SendErrorMsg(SocketID, "Interval reset to " & CDbl(strinterval1) / 1000 & " Sec", xHawkEyeStructures.mdlStructures.MessageCodes.SPL_ERROR)
                    Return
                End If
                SendErrorMsg(SocketID, "Interval reset to " & CDbl(strinterval1) / 1000 & " Sec", xHawkEyeStructures.mdlStructures.MessageCodes.SPL_ERROR)
                Return
            End If
            Try
                ' The columns are added on demand. On every later call the first Add throws
                ' because the name already exists, and the empty Catch skips the rest. Columns.Add
                ' with only a name creates a String column, so even SocketID is stored as text.
                g_slClientsdorlalixdualreport.Columns.Add("SocketID")
                g_slClientsdorlalixdualreport.Columns.Add("Percentage")
                g_slClientsdorlalixdualreport.Columns.Add("Filter")
                g_slClientsdorlalixdualreport.Columns.Add("LoginID")
                g_slClientsdorlalixdualreport.Columns.Add("Filter1")
                g_slClientsdorlalixdualreport.Columns.Add("Amount")
                g_slClientsdorlalixdualreport.Columns.Add("ONOFFFILTER")
            Catch ex As Exception
            End Try
            ' count1 is the row count before any append, which is also the index a newly appended
            ' row will get.
            Dim count1 As Int32 = g_slClientsdorlalixdualreport.Rows.Count

            If g_slClientsdorlalixdualreport.Rows.Count > 0 Then
                For i = 0 To g_slClientsdorlalixdualreport.Rows.Count - 1
                    ' Rows are matched on LoginID compared as text. The first match is updated and
                    ' Exit For stops the scan, so only one row per login is changed.
                    If g_slClientsdorlalixdualreport.Rows(i)("LoginID").ToString = mRequestData.LoginID Then
                        g_slClientsdorlalixdualreport.Rows(i)("SocketID") = SocketID
                        ' The trimmed ScripName is kept as the percentage option, DataWithZero as
                        ' the amount and Eth as the on/off filter; Filter1 is cleared.
                        g_slClientsdorlalixdualreport.Rows(i)("Percentage") = mRequestData.ScripName.Trim
                        g_slClientsdorlalixdualreport.Rows(i)("Filter") = mRequestData.Filter
                        g_slClientsdorlalixdualreport.Rows(i)("LoginID") = mRequestData.LoginID
                        g_slClientsdorlalixdualreport.Rows(i)("Filter1") = ""
                        g_slClientsdorlalixdualreport.Rows(i)("Amount") = mRequestData.DataWithZero
                        g_slClientsdorlalixdualreport.Rows(i)("ONOFFFILTER") = mRequestData.Eth
                        ' If the timer flag is still "False" at this point, one of two timer
                        ' routines runs. When the timer is not enabled, the handler returns right
                        ' after rundorlalixdualreporttimmer1 and skips dorlalixdualsmsbtnupdate.
                        If g_dorlalixtimetrue = "False" Then
                            If tDorlalixDualRepUsers.Enabled = True Then
                                rundorlalixdualreporttimmer()
                            Else
                                rundorlalixdualreporttimmer1()
                                Return
                            End If
                        End If

                        filterAdded = 1
                        Exit For
                    End If
                Next

                ' With no matching login, a new row is appended. Rows.Add(count1) first puts
                ' count1 into the SocketID column, and the next line overwrites it. With 3
                ' existing rows, the new row is at index 3.
                If filterAdded <> 1 Then
                    g_slClientsdorlalixdualreport.Rows.Add(count1)
                    g_slClientsdorlalixdualreport.Rows(count1)("SocketID") = SocketID
                    g_slClientsdorlalixdualreport.Rows(count1)("Percentage") = mRequestData.ScripName.Trim
                    g_slClientsdorlalixdualreport.Rows(count1)("Filter") = mRequestData.Filter
                    g_slClientsdorlalixdualreport.Rows(count1)("LoginID") = mRequestData.LoginID
                    g_slClientsdorlalixdualreport.Rows(count1)("Filter1") = ""
                    g_slClientsdorlalixdualreport.Rows(count1)("Amount") = mRequestData.DataWithZero
                    g_slClientsdorlalixdualreport.Rows(count1)("ONOFFFILTER") = mRequestData.Eth
                End If
            ElseIf g_slClientsdorlalixdualreport.Rows.Count = 0 Then
                g_slClientsdorlalixdualreport.Rows.Add(count1)
                g_slClientsdorlalixdualreport.Rows(count1)("SocketID") = SocketID
                g_slClientsdorlalixdualreport.Rows(count1)("Percentage") = mRequestData.ScripName.Trim
                g_slClientsdorlalixdualreport.Rows(count1)("Filter") = mRequestData.Filter
                g_slClientsdorlalixdualreport.Rows(count1)("LoginID") = mRequestData.LoginID
                g_slClientsdorlalixdualreport.Rows(count1)("Filter1") = ""
                g_slClientsdorlalixdualreport.Rows(count1)("Amount") = mRequestData.DataWithZero
                g_slClientsdorlalixdualreport.Rows(count1)("ONOFFFILTER") = mRequestData.Eth
            End If
            ' This runs after every register or update that did not return early.
            dorlalixdualsmsbtnupdate()

        Catch ex As Exception
            ' Outer failures are only logged; the sender gets no reply.
            ErrorLog(ex)

        End Try
    End Sub
    ''' <summary>
    ''' Timer-side variant of the dual report. It does not decode Bytes2Process; instead it passes
    ''' an empty ClientPosnRequest plus the caller's percentage, login, amount and filter to
    ''' GetDorlalixDualReqthread. It uses the same 10000-byte chunking as
    ''' ProcessDorlalixDualReqRequestupper, but the file name is fixed text and chunks go out under
    ''' DORLALIX_DUAL_REQ. On failure nothing is sent.
    ''' </summary>
    Public Sub ProcessDorlalixDualReqRequestthread(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes, ByVal perc As String, ByVal LoginId As String, ByVal amount As Integer, ByVal onofffilter As Integer)
        Dim S10MBFileIO As New clsFileIO
        Dim objFuncResponse As New ClassLibrary.mdlStructure.FuncResponse

        Try
            Dim mRequestData As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            ' The request structure is a default instance, so the business call receives only the
            ' explicit parameters as meaningful input.
            objFuncResponse = g_oBusLogic.GetDorlalixDualReqthread(mRequestData, perc, LoginId, amount, onofffilter)
            If objFuncResponse.bStatus = True Then
                Dim dt As New DataTable
                dt = CType(objFuncResponse.oRetObject, DataTable)
                Dim FullCompressedData() As Byte = S10MBFileIO.CompressDataTable(dt)
                Dim iTotalToBeSent As Long = FullCompressedData.Length
                ' Same array sizing as the upper variant: the compressed length \ 9999 plus one
                ' slot.
                Dim filData(iTotalToBeSent \ 9999) As ClientServer.mdlCustom.FileData
                Dim uTotalSent As Long = 0
                Dim iCounter As Int32 = 0
                Do While uTotalSent < iTotalToBeSent
                    Dim BytesToBeSent(9999) As Byte
                    Array.Copy(FullCompressedData, BytesToBeSent, Math.Min(BytesToBeSent.Length, FullCompressedData.Length))
                    filData(iCounter).NoOfBytes = Math.Min(BytesToBeSent.Length, FullCompressedData.Length)
                    uTotalSent += filData(iCounter).NoOfBytes
                    filData(iCounter).SeqNo = iCounter
                    filData(iCounter).FileSize = iTotalToBeSent
                    ' The file name here is a fixed label instead of the interval text used by the
                    ' upper variant.
                    filData(iCounter).FileName = "Dorlalixdualreport4"
                    filData(iCounter).FileContent = BytesToBeSent
                    filData(iCounter).DownloadComplete = (uTotalSent = iTotalToBeSent)
                    If FullCompressedData.Length > BytesToBeSent.Length Then
                        FullCompressedData = ClientServer.mdlCommon.ChopOff(FullCompressedData, BytesToBeSent)
                    End If
                    ' Each chunk goes out under DORLALIX_DUAL_REQ, not DORLALIX_DUAL_PUBLISH_RESP.
                    SendData2Clients(filData(iCounter), xHawkEyeStructures.mdlStructures.MessageCodes.DORLALIX_DUAL_REQ, SocketID)
                    iCounter += 1
                Loop
            Else
            End If
        Catch ex As Exception
            ErrorLog(ex)

        End Try
    End Sub
    ''' <summary>
    ''' Unsubscribes a login: every row in the dual-report table whose LoginID matches the request
    ''' is removed. No reply is sent, and the timer is left running.
    ''' </summary>
    Public Sub VenDueReportClientCount(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim mRequestData As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            mRequestData = CType(ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, mRequestData.GetType), xHawkEyeStructures.mdlStructures.ClientPosnRequest)

            If g_slClientsdorlalixdualreport.Rows.Count > 0 Then
                ' The loop runs backwards so that RemoveAt cannot shift rows not yet visited; a
                ' forward loop would skip the row after each removal. If rows 1 and 2 both match,
                ' row 2 is removed first, then row 1.
                For i = g_slClientsdorlalixdualreport.Rows.Count - 1 To 0 Step -1
                    If g_slClientsdorlalixdualreport.Rows(i)("LoginID").ToString = mRequestData.LoginID Then
                        g_slClientsdorlalixdualreport.Rows(i)("Filter1") = "no"
                        g_slClientsdorlalixdualreport.Rows.RemoveAt(i)
                    End If
                Next

            End If

        Catch ex As Exception
            ErrorLog(ex)

        End Try
    End Sub
    ''' <summary>
    ''' Saves SMS settings through setDorlalixDualReqsms. On True it replies "SAVED" under
    ''' SPL_ERROR, refreshes through dorlalixdualsmsbtnupdate and reloads the timer interval from
    ''' config. On False nothing is sent.
    ''' </summary>
    Public Sub VenDueReportSMSreq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim objFuncResponse As ClassLibrary.mdlStructure.FuncResponse
        Try

            Dim mRequestData As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            mRequestData = CType(ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, mRequestData.GetType), xHawkEyeStructures.mdlStructures.ClientPosnRequest)


            ' This response object is created but the outcome comes only from the Boolean returned
            ' by setDorlalixDualReqsms.
            objFuncResponse = New ClassLibrary.mdlStructure.FuncResponse

            If g_oBusLogic.setDorlalixDualReqsms(mRequestData) = True Then
                SendErrorMsg(SocketID, "SAVED", xHawkEyeStructures.mdlStructures.MessageCodes.SPL_ERROR)
                dorlalixdualsmsbtnupdate()
                ' The timer period is re-read from the stored dorlalixdualreport value. An empty
                ' or non-numeric value makes CInt throw; that error is only logged, and "SAVED"
                ' has already been sent.
                tDorlalixDualRepUsers.Interval = CInt(g_oUserINFO.ReadValue("dorlalixdualreport"))
            End If

        Catch ex As Exception
            ErrorLog(ex)

        End Try
    End Sub

End Module
