' Routes "more reports" request messages from clients to their report handlers and streams some of
' the results back. ProcessBytesResMoreRepMenu offers each message code to a chain of private
' dispatchers, and each dispatcher covers one family of codes with a Select Case. The first
' dispatcher that recognises the code runs its handler with the raw request bytes, the socket id
' and the code. The two long/short handlers here turn a business-logic DataTable into numbered
' 50-row packets. SendDt2Client sends a serialized DataTable in 8000-byte chunks. Failures are
' written to the error log and, where the handler can, reported back to the requesting socket.
Imports ClassLibrary
Imports ClientServer
Imports xHawkEyeStructures
Partial Public Module mdlReq_MoreReports

#Region "Request Processing"

    ''' <summary>
    ''' Returns True when one of the dispatchers recognised Msgcd, and False when none did, so the
    ''' caller can try other menus. Each step is guarded by bResult = False, so dispatchers after
    ''' the one that claims the code are never called. If a code appeared in two dispatchers, the
    ''' earlier one in this order would win.
    ''' </summary>
    Public Function ProcessBytesResMoreRepMenu(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes) As Boolean
        Dim bResult As Boolean = False
        Try
            If bResult = False Then bResult = ProcessBytesResMRLongShort(BytesRes, _
                                                      SocketID, Msgcd)
            If bResult = False Then bResult = ProcessBytesResMROurPosnShort(BytesRes, _
                                                      SocketID, Msgcd)
            If bResult = False Then bResult = ProcessBytesResMRCross(BytesRes, _
                                                      SocketID, Msgcd)
            If bResult = False Then bResult = ProcessBytesResMRBan(BytesRes, _
                                                      SocketID, Msgcd)
            If bResult = False Then bResult = ProcessBytesResMRIlliquid(BytesRes, _
                                                      SocketID, Msgcd)
            If bResult = False Then bResult = ProcessBytesResMRHistory(BytesRes, _
                                                      SocketID, Msgcd)
            If bResult = False Then bResult = ProcessBytesResMROI(BytesRes, _
                                                      SocketID, Msgcd)

            ' Pledge and physical-delivery dispatchers are tried last, with the same claim-or-pass
            ' contract as the ones above.
            If bResult = False Then bResult = ProcessBytesResPledge(BytesRes, SocketID, Msgcd)

            If bResult = False Then bResult = ProcessBytesResPhysicalDelivery(BytesRes, SocketID, Msgcd)

        Catch ex As Exception
            ' Each dispatcher catches its own exceptions, so this handler only sees failures in
            ' the chain itself. bResult keeps whatever value it had reached at that point.
            ErrorLog(ex)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Every dispatcher follows this pattern: bResult starts True and only Case Else clears it. An
    ''' exception thrown by a handler is logged here and the function still returns True. The caller
    ''' therefore treats the code as handled and stops the chain instead of offering it to later
    ''' dispatchers.
    ''' </summary>
    Private Function ProcessBytesResMRLongShort(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes) As Boolean
        Dim bResult As Boolean = True
        Try
            Select Case Msgcd
                Case mdlStructures.MessageCodes.ReqClientwise_Futures_Option_Positions '401
                    ' Code 401 builds the client-wise report and code 400 builds the scrip-wise
                    ' one. Both handlers take the same request structure but reply with different
                    ' message codes.
                    ProcessLongShortReport(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ReqScripwise_Futures_Option_Posns '400
                    ProcessLongShortScripReport(BytesRes, SocketID, Msgcd)
                Case Else
                    bResult = False
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return bResult
    End Function

    Private Function ProcessBytesResMROurPosnShort(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes) As Boolean
        Dim bResult As Boolean = True
        Try
            Select Case Msgcd
                Case mdlStructures.MessageCodes.ReqClientwise_Our_Position '402
                    ' Both "our position" codes share one handler. The literal "C" or "F" passed
                    ' with the request is the only thing that separates the two cases.
                    ProcessOurMktPosnRequest(BytesRes, SocketID, "C", Msgcd)
                Case mdlStructures.MessageCodes.ReqScripwise_Our_Position '403
                    ProcessOurMktPosnRequest(BytesRes, SocketID, "F", Msgcd)
                Case Else
                    bResult = False
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return bResult
    End Function

    Private Function ProcessBytesResMRCross(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes) As Boolean
        Dim bResult As Boolean = True
        Try
            Select Case Msgcd
                Case mdlStructures.MessageCodes.ReqclientwiseCross_dealdetails '302
                    ' Cross-deal requests share one handler and are told apart by the literal "CT"
                    ' or "ST".
                    ProcessCrossTradesRequest(BytesRes, SocketID, "CT", Msgcd) '302
                Case mdlStructures.MessageCodes.Client_Sync_Status '498
                    ' Sync-status codes 498 and 499 are handled by mdlReq_ClientPosition, not by
                    ' this module, even though they are routed from here.
                    mdlReq_ClientPosition.ProcessClientPositionDataRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ReqScripwiseCross_dealdetails '303
                    ProcessCrossTradesRequest(BytesRes, SocketID, "ST", Msgcd) '303
                Case mdlStructures.MessageCodes.Scripwise_Cash_Sync_Status '499
                    mdlReq_ClientPosition.ProcessClientPositionDataRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ReqBulkDealDetails '301
                    ProcessbulkDealRequest(BytesRes, SocketID, Msgcd) '301
                Case mdlStructures.MessageCodes.reqstakereport '404
                    ProcessStakeReport(BytesRes, SocketID, Msgcd) '404
                Case mdlStructures.MessageCodes.ReqFirstTradeDetails '406
                    ProcessFirstTradeDetailsRequest(BytesRes, SocketID, Msgcd) '406
                Case mdlStructures.MessageCodes.Trades_Difference_Report '413
                    ProcessTradesDifferenceRequest(BytesRes, SocketID, Msgcd) '413
                Case mdlStructures.MessageCodes.ReqglobalServ '19342
                    ProcessGlobalServRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ReqglobalDetails '19343
                    ProcessGlobalServDetailsRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.reqMeltelorRMS
                    ProcessMeltelorRMSReport(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.reqMeltelorRMSDetails
                    ProcessMeltelorRMSDetails(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ReqDebitClientTrading
                    ProcessDebitClientTrading(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ReqDebitClientTradingDetails
                    ProcessDebitClientTradingDetails(BytesRes, SocketID, Msgcd)
                Case Else
                    bResult = False
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return bResult
    End Function

    Private Function ProcessBytesResMRBan(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes) As Boolean
        Dim bResult As Boolean = True
        Try
            Select Case Msgcd
                Case mdlStructures.MessageCodes.Reqbanscrip_All '408
                    ' Codes 408 and 409 reuse the same ban-scrip handler with the mode literal
                    ' "All" or "Trd". The trades and summary variants have their own handlers.
                    ProcessBanScripsRequest(BytesRes, SocketID, "All", Msgcd) '408
                Case mdlStructures.MessageCodes.Reqbanscrip_BGN_SM '409
                    ProcessBanScripsRequest(BytesRes, SocketID, "Trd", Msgcd) '409
                Case mdlStructures.MessageCodes.Reqbanscrip_BGN_SM_Trds '410
                    ProcessBanScripsTradesRequest(BytesRes, SocketID, Msgcd) '410
                Case mdlStructures.MessageCodes.Reqbanscrip_Summary '411
                    ProcessBanScripsummaryRequest(BytesRes, SocketID, Msgcd) '411
                Case mdlStructures.MessageCodes.ReqBanScripsProSummary '19222
                    ProcessBanscripProSummaryRequest(BytesRes, SocketID, Msgcd)
                Case Else
                    bResult = False
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return bResult
    End Function

    Private Function ProcessBytesResMRIlliquid(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes) As Boolean
        Dim bResult As Boolean = True
        Try
            Select Case Msgcd
                Case mdlStructures.MessageCodes.ReqIlliquidscrip_all
                    ' Four illiquid-scrip codes share one handler and differ only in the mode
                    ' literal "TBA", "TB", "TNA" or "TN".
                    ProcessIlliquidScripsRequest(BytesRes, SocketID, "TBA", Msgcd)
                Case mdlStructures.MessageCodes.ReqIlliquidscrip_BE_Trades
                    ProcessIlliquidScripsRequest(BytesRes, SocketID, "TB", Msgcd)
                Case mdlStructures.MessageCodes.ReqIlliquidscrip_all_NSE
                    ProcessIlliquidScripsRequest(BytesRes, SocketID, "TNA", Msgcd)
                Case mdlStructures.MessageCodes.ReqIlliquidscrip_NSE_Trades
                    ProcessIlliquidScripsRequest(BytesRes, SocketID, "TN", Msgcd)
                Case mdlStructures.MessageCodes.ReqIlliquidscripAll_NSE_MCXSX
                    ' The MCXSX variant goes to mdlReq_MCXSX but reuses the same "TNA" literal as
                    ' the NSE all-scrips case.
                    mdlReq_MCXSX.ProcessIlliquidScripsMCXSXRequest(BytesRes, SocketID, "TNA", Msgcd)
                Case mdlStructures.MessageCodes.ReqIlliquidscrip_BE_Trds
                    ' The trades handlers reuse the "TB" and "TN" literals from the list requests
                    ' above.
                    ProcessIlliquidScripsTradesRequest(BytesRes, SocketID, "TB", Msgcd)
                Case mdlStructures.MessageCodes.ReqIlliquidscrip_NSE_Trds
                    ProcessIlliquidScripsTradesRequest(BytesRes, SocketID, "TN", Msgcd)
                Case mdlStructures.MessageCodes.Reqilliquidscrip_Summary
                    ProcessIlliquidScripsummaryRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ReqIlliquidScripSummaryDetails
                    ProcessIlliquidScripsummaryDetailsRequest(BytesRes, SocketID, Msgcd)
                Case Else
                    bResult = False
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return bResult
    End Function

    Private Function ProcessBytesResMRHistory(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes) As Boolean
        Dim bResult As Boolean = True
        Try
            Select Case Msgcd
                Case mdlStructures.MessageCodes.ReqLBBRHistoryDates
                    ' Three date-list codes share ProcessGetHistoryDatesRequest. The literal "LB",
                    ' "NSECurrLB" or "CL" selects which set of dates is returned.
                    ProcessGetHistoryDatesRequest(BytesRes, SocketID, "LB", Msgcd)
                Case mdlStructures.MessageCodes.ReqNSECurrLBBRHistoryDates
                    ProcessGetHistoryDatesRequest(BytesRes, SocketID, "NSECurrLB", Msgcd)
                Case mdlStructures.MessageCodes.reqLedgerBalanceBrWiseCurrentHistory
                    ' Every history handler in this dispatcher is passed the fixed literal "EQ".
                    ProcessBrWiseledBalHistoryRequest(BytesRes, SocketID, "EQ", Msgcd)
                Case mdlStructures.MessageCodes.reqLedgerBalanceBrWiseCurrentHistoryDetails
                    ProcessBrWiseledBalHistoryDetailsRequest(BytesRes, SocketID, "EQ", Msgcd)
                Case mdlStructures.MessageCodes.ReqLedgerBalanceClientWiseHistory
                    ProcessClientledBalHistoryRequest(BytesRes, SocketID, "EQ", Msgcd)
                Case mdlStructures.MessageCodes.ReqPosnDates
                    ProcessGetHistoryDatesRequest(BytesRes, SocketID, "CL", Msgcd)
                Case mdlStructures.MessageCodes.ReqClientPosnHistory
                    ProcessClientPosnHistoryRequest(BytesRes, SocketID, "EQ", Msgcd)
                Case Else
                    bResult = False
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return bResult
    End Function

    Private Function ProcessBytesResMROI(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes) As Boolean
        Dim bResult As Boolean = True
        Try
            Select Case Msgcd
                ' Open interest, circuit observation and BSE group requests are grouped here. Each
                ' code maps to exactly one handler with no extra argument.
                Case mdlStructures.MessageCodes.ReqScripwiseOpenInterest
                    ProcessScripWiseOpenInterestRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ReqScripwiseOpenInterest_brwise
                    ProcessScripWiseOpenInterestDetailsRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ReqReportFutureOpenInterest
                    ProcessOpenInterestRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ReqCircuitObservation
                    ProcessCircuitObservationRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ReqCircuitObservation_BrWise
                    ProcessCircuitObservationDetailsRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ReqCircuitObservationII
                    ProcessCircuitObservationIIRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ReqCircuitObservationII_Det
                    ProcessCircuitObservationIIDetailsRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ReqCircuitObservationII_Det2
                    ProcessCircuitObservation2DetRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ReqGroupNames
                    ProcessGetBSEGroupNames(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ReqGroupWseCash_Qty
                    ProcessBSEGroupWiseCashQty(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ReqGroupWseCashQtyDet
                    ProcessBSEGroupWiseCashQtyDetailsRequest(BytesRes, SocketID, Msgcd)
                Case Else
                    bResult = False
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return bResult
    End Function

    Private Function ProcessBytesResPledge(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes) As Boolean
        ' Same claim-or-pass contract as the other dispatchers, though the local is spelled
        ' bresult here.
        Dim bresult As Boolean = True
        Try
            Select Case Msgcd
                Case mdlStructures.MessageCodes.ReqPledgeReport
                    ProcessPledgeReportI(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ReqPledgeReportDet
                    ProcessPledgeReportIDetails(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ReqPledgeReportII
                    ProcessPledgeReportII(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ReqPledgeReportIIDet
                    ProcessPledgeReportIIDetails(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ReqPledgeReportIII
                    ProcessPledgeReportIII(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ReqPledgeReportIIIDet
                    ProcessPledgeReportIIIDetails(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ReqPledgeReportIV
                    ProcessPledgeReportIV(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ReqCommodityOpenInterest
                    ProcessCommOpenInterest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ReqJMRiskReport
                    ProcessJMRiskReport(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ReqSecurityMargin
                    ProcessSecurityMargin(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ReqPledge1
                    ProcessPledge1(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ReqPledge1Det
                    ProcessPledge1Details(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ReqPledge2
                    ProcessPledge2(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ReqPledge2Det
                    ProcessPledge2Details(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ReqBranchwiseTurn
                    ProcessBranchwiseTurnover(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ReqReports
                    Processreport3(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ReqReportsDet
                    ProcessReport3Details(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ReqSquareOff
                    ProcessSquareOfReport(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ReqBrWiseclient
                    ProcessBranchwiseClient(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ReqHighDeliviries
                    ' For the high-deliveries request, a span status with Others.SpanResend is
                    ' sent to the same socket before the report is built. The client therefore
                    ' receives that status message ahead of any report data.
                    mdlReq_xHawkEye.SendSpanStatus(SocketID, Others.SpanResend, "")
                    Processreport4(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ReqHighDeliviriesDet1
                    Processreport4Details1(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.ReqHighDeliviriesDet2
                    Processreport4Details2(BytesRes, SocketID, Msgcd)
                Case Else
                    bresult = False
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return bresult
    End Function

    ''' <summary>
    ''' Sends a DataTable to one socket as a sequence of ByteData messages of 8000 bytes each, all
    ''' under the same MsgCd. TotalSize carries the full serialized length, SeqNo counts from 0, and
    ''' SendComp marks the final chunk. A null table is answered with "Database Error", and an empty
    ''' serialization with "Error in compression".
    ''' </summary>
    Private Sub SendDt2Client(ByVal iSocketID As Integer, ByVal dt As DataTable, ByVal MsgCd As mdlStructures.MessageCodes)
        Try
            ' Each call opens a log under the logs folder of the startup path, with one line per
            ' chunk sent.
            Dim oLog As New clsWriteLog(Application.StartupPath & "\logs\LargeDtSend.txt")
            Dim appPath As String = Application.StartupPath
            If Not dt Is Nothing Then
                Dim objSendRecvDT As New clsSendRecvDT
                ' The table is serialized with dt2bytes, passing True. A zero-length result is
                ' treated as a compression failure and produces an error reply rather than chunks.
                Dim Bytes() As Byte = objSendRecvDT.dt2bytes(dt, True)
                If Bytes.Length > 0 Then
                    Dim TotalLen As Integer = Bytes.Length
                    Dim Bytesread As Integer = 0
                    Dim SeqNo As Integer = 0
                    Dim Content() As Byte = Bytes
                    Dim ByteData As New ClassLibrary.mdlCommon.ByteData
                    ByteData.TotalSize = TotalLen
                    ' Because the test is <= and Bytesread grows in steps of 8000, the loop runs
                    ' floor(length/8000)+1 times. For 20000 bytes, the chunks carry 8000, 8000 and
                    ' 4000 bytes. For exactly 16000 bytes, a third chunk with NoOfBytes 0 is sent,
                    ' and only that chunk carries SendComp.
                    While Bytesread <= Bytes.Length
                        ' A fresh 8000-byte buffer is allocated on every pass, so bytes past
                        ' NoOfBytes in the last chunk are zero and not left over from the previous
                        ' chunk.
                        Dim ByteToSend(8000 - 1) As Byte
                        ' NoOfBytes is the count of valid bytes in Content. It is at most 8000, so
                        ' the CShort conversion cannot overflow.
                        ByteData.NoOfBytes = CShort(Math.Min(ByteToSend.Length, Content.Length - Bytesread))
                        Array.Copy(Content, Bytesread, ByteToSend, 0, ByteData.NoOfBytes)
                        ByteData.SeqNo = SeqNo
                        SeqNo += 1
                        ' Bytesread advances by the full chunk size, not by NoOfBytes. That is why
                        ' it ends up past the content length after the short final chunk.
                        Bytesread += 8000
                        ByteData.Content = ByteToSend
                        ' SendComp becomes True only once the cursor has moved beyond the content
                        ' length. In the 20000-byte example, it is set only on the third chunk,
                        ' where Bytesread is 24000.
                        ByteData.SendComp = Bytesread > Content.Length
                        oLog.Add(Now.ToString("HH:mm:ss.ffff") & "|" & ByteData.SeqNo & "," & ByteToSend.Length & "," & Content.Length)
                        ' The same ByteData value is reused across passes. Struct2Bytes serializes
                        ' its current fields each time, so every field must be set before this
                        ' call.
                        SendMsg2Client(iSocketID, Struct2Bytes(ByteData), MsgCd)
                    End While
                Else
                    ErrorLog("Error in Compression : " & MsgCd)
                    SendErrorMsg(iSocketID, "Error in compression", MsgCd)
                End If
            Else
                ' A null table means the data source returned nothing, and the client receives an
                ' error reply instead of an empty stream.
                SendErrorMsg(iSocketID, "Database Error", MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the client-wise futures and options long/short report and sends it in packets of 50
    ''' LongShortData rows. Intermediate packets go out with the ResTemp code, and the last packet
    ''' uses the Res code with PktCount 0. If the business call fails, or anything throws, an error
    ''' message goes back under the request code instead.
    ''' </summary>
    Public Sub ProcessLongShortReport(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Dim udtFuncResponse As New FuncResponse
        Dim udtClientPosnRequest As mdlStructures.ClientPosnRequest

        Try
            ' The request bytes are mapped onto ClientPosnRequest. GetType on the not-yet-assigned
            ' local only supplies the target layout for Bytes2Struct.
            udtClientPosnRequest = CType(Bytes2Struct(Bytes2Process, udtClientPosnRequest.GetType), mdlStructures.ClientPosnRequest)

            ' The business layer returns a FuncResponse. bStatus decides success, and on success
            ' oRetObject holds the report rows as a DataTable.
            udtFuncResponse = g_oBusLogic.GetLongShortReport(udtClientPosnRequest)
            If udtFuncResponse.bStatus Then
                Dim dtLongShort As New DataTable
                dtLongShort = CType(udtFuncResponse.oRetObject, DataTable)
                Dim udtResponseStruct As New mdlStructures.LongShortResponse
                ' Each packet holds exactly 50 slots, indices 0 to 49. Slots that no row fills
                ' keep their default values.
                ReDim udtResponseStruct.LSData(49)
                ' PktCount starts as the number of packets needed. For example, 120 rows give
                ' Ceiling(2.4) = 3 packets, and 0 rows give 0.
                udtResponseStruct.PktCount = CInt(Math.Ceiling(dtLongShort.Rows.Count / 50))
                Dim oSts As mdlStructures.LongShortData()
                Dim k As Integer
                For i As Integer = 0 To dtLongShort.Rows.Count - 1
                    ' k is the slot index inside the current packet. Row 57, for example, goes to
                    ' slot 7 of the second packet.
                    k = i Mod 50
                    With udtResponseStruct
                        ' oSts refers to the same array as LSData, so writes through oSts fill the
                        ' packet. It is reassigned on every row, so after a ReDim it points at the
                        ' new array.
                        oSts = .LSData
                        oSts(k).ClientCode = dtLongShort.Rows(i)("ClientCode").ToString
                        oSts(k).LongFutures = CLng(dtLongShort.Rows(i)("LongFutures"))
                        oSts(k).LongCall = CLng(dtLongShort.Rows(i)("LongCall"))
                        oSts(k).ShortFutures = CLng(dtLongShort.Rows(i)("ShortFutures"))
                        oSts(k).ShortCall = CLng(dtLongShort.Rows(i)("ShortCall"))
                        oSts(k).LongPut = CLng(dtLongShort.Rows(i)("LongPut"))
                        oSts(k).ShortPut = CLng(dtLongShort.Rows(i)("ShortPut"))
                        oSts(k).Net = CLng(dtLongShort.Rows(i)("Net"))

                        ' Amounts are sent as whole numbers scaled by 100, keeping two decimal
                        ' places. For example, 1234.56 becomes 123456, and CLng rounds any further
                        ' fraction.
                        oSts(k).LongFuturesAmt = CLng(CDbl(dtLongShort.Rows(i)("LongFuturesAmt")) * 100)
                        ' The call amounts are read from the columns LongCall1 and ShortCall1.
                        ' This differs from the pattern used by the other amount columns, so
                        ' renaming the query columns must keep these names.
                        oSts(k).LongCallAmt = CLng(CDbl(dtLongShort.Rows(i)("LongCall1")) * 100)
                        oSts(k).ShortFuturesAmt = CLng(CDbl(dtLongShort.Rows(i)("ShortFuturesAmt")) * 100)
                        oSts(k).ShortCallAmt = CLng(CDbl(dtLongShort.Rows(i)("ShortCall1")) * 100)
                        oSts(k).LongPutAmt = CLng(CDbl(dtLongShort.Rows(i)("LongPutAmt")) * 100)
                        oSts(k).ShortPutAmt = CLng(CDbl(dtLongShort.Rows(i)("ShortPutAmt")) * 100)
                        oSts(k).NetAmt = CLng(CDbl(dtLongShort.Rows(i)("NetAmt")) * 100)

                        oSts(k).NoofClients = CInt(dtLongShort.Rows(i)("NoofClients"))

                        ' A packet is full after every 50th row, when (i + 1) Mod 50 is 0.
                        If (i + 1) Mod 50 = 0 Then
                            ' A full packet that also holds the last row is not sent here. It is
                            ' left for the final send with PktCount 0, so no empty trailing packet
                            ' is produced.
                            If i <> dtLongShort.Rows.Count - 1 Then
                                ' PktCount is decremented before each intermediate send, so it
                                ' tells the client how many packets remain, this one included.
                                ' With 120 rows, the two ResTemp packets carry 2 and 1, and the
                                ' final packet carries 0.
                                udtResponseStruct.PktCount = udtResponseStruct.PktCount - 1
                                SendData2Clients(udtResponseStruct, _
                                    MessageCodes.ReqClientwise_Futures_Option_Positions_ResTemp, SocketID)
                                ' A new array replaces the sent one, so the next packet starts
                                ' with all-default slots and no rows from the previous packet.
                                ReDim udtResponseStruct.LSData(49)
                            End If
                        End If
                    End With
                Next i
                ' The final packet always goes out with PktCount 0, even when there were no rows.
                ' In that case it holds 50 default slots.
                udtResponseStruct.PktCount = 0

                SendData2Clients(udtResponseStruct, MessageCodes.ReqClientwise_Futures_Option_Positions_Res, SocketID)
            Else
                ' On failure, the business layer's message is returned under the original request
                ' code.
                SendErrorMsg(SocketID, udtFuncResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)

            ' If the exception happens before the business call returns, udtFuncResponse is still
            ' the freshly constructed value, and its Msg is what the client receives.
            SendErrorMsg(SocketID, udtFuncResponse.Msg, Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Scrip-wise version of the long/short report. It follows the same request, 50-row packet and
    ''' PktCount flow, and replies with the Scripwise ResTemp and Res codes. Rows are keyed by NSE
    ''' scrip code, and no amount fields are filled, so they keep their default values in every
    ''' packet.
    ''' </summary>
    Public Sub ProcessLongShortScripReport(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Dim udtFuncResponse As New FuncResponse
        Dim udtClientPosnRequest As mdlStructures.ClientPosnRequest

        Try
            udtClientPosnRequest = CType(Bytes2Struct(Bytes2Process, udtClientPosnRequest.GetType), mdlStructures.ClientPosnRequest)

            udtFuncResponse = g_oBusLogic.GetLongShortScripReport(udtClientPosnRequest)
            If udtFuncResponse.bStatus Then
                Dim dtLongShort As New DataTable
                dtLongShort = CType(udtFuncResponse.oRetObject, DataTable)
                Dim udtResponseStruct As New mdlStructures.LongShortResponse
                ReDim udtResponseStruct.LSData(49)
                udtResponseStruct.PktCount = CInt(Math.Ceiling(dtLongShort.Rows.Count / 50))
                Dim oSts As mdlStructures.LongShortData()
                Dim k As Integer
                For i As Integer = 0 To dtLongShort.Rows.Count - 1
                    k = i Mod 50
                    With udtResponseStruct
                        oSts = .LSData
                        ' The row key comes from the ScripCodeNse column and is written to
                        ' ScripCodeNSE, while ClientCode stays at its default value.
                        oSts(k).ScripCodeNSE = dtLongShort.Rows(i)("ScripCodeNse").ToString
                        oSts(k).LongFutures = CLng(dtLongShort.Rows(i)("LongFutures"))
                        oSts(k).LongCall = CLng(dtLongShort.Rows(i)("LongCall"))
                        oSts(k).ShortFutures = CLng(dtLongShort.Rows(i)("ShortFutures"))
                        oSts(k).ShortCall = CLng(dtLongShort.Rows(i)("ShortCall"))
                        oSts(k).LongPut = CLng(dtLongShort.Rows(i)("LongPut"))
                        oSts(k).ShortPut = CLng(dtLongShort.Rows(i)("ShortPut"))
                        oSts(k).Net = CLng(dtLongShort.Rows(i)("Net"))

                        ' NoofClients is still filled per scrip, exactly as in the client-wise
                        ' report.
                        oSts(k).NoofClients = CInt(dtLongShort.Rows(i)("NoofClients"))

                        ' The packet boundary, the last-row check and the PktCount countdown
                        ' behave exactly as in ProcessLongShortReport.
                        If (i + 1) Mod 50 = 0 Then
                            If i <> dtLongShort.Rows.Count - 1 Then
                                udtResponseStruct.PktCount = udtResponseStruct.PktCount - 1
                                SendData2Clients(udtResponseStruct, _
                                    MessageCodes.ReqScripwise_Futures_Option_Posns_ResTemp, SocketID)
                                ReDim udtResponseStruct.LSData(49)
                            End If
                        End If
                    End With
                Next i
                ' The remaining rows, or 50 default slots when there are none, always go out in a
                ' final packet with PktCount 0.
                udtResponseStruct.PktCount = 0

                SendData2Clients(udtResponseStruct, MessageCodes.ReqScripwise_Futures_Option_Posns_Res, SocketID)
            Else
                SendErrorMsg(SocketID, udtFuncResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)

            ' As in the client-wise report, the message sent here may come from a FuncResponse
            ' that the business layer never filled.
            SendErrorMsg(SocketID, udtFuncResponse.Msg, Msgcd)
        End Try
    End Sub

#End Region

End Module
