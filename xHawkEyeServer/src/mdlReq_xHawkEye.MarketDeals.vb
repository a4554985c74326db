' Answers client requests for market reports (investor-category turnover, trading highlights, bulk
' deals, block deals and an NSE/MCX client summary). Each handler asks g_oBusLogic for a DataTable
' and streams its rows back over SocketID in fixed-size packets. Every handler follows the same
' path: call the business layer; if bStatus is False, forward its Msg as an error under the
' request's MsgCd; otherwise copy each row into a slot of a reusable array and send the array each
' time it fills. Pktcount counts down the packets still to come and is 0 on the last one, so the
' client can tell when the stream ends. Any exception is logged and answered with an error message
' instead of data.
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlStructure
Imports ClassLibrary.mdlCommon
Imports ClientServer.mdlCommon

Partial Module mdlReq_xHawkEye


    ''' <summary>
    ''' Streams investor-category turnover (buy, sell and net for client, proprietary and total) in
    ''' packets of ten rows, with every amount multiplied by 100.
    ''' </summary>
    Public Sub ProcessInvestorCategorywiseTurnoverRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)

        Dim stResponse As New FuncResponse
        Try
            stResponse = g_oBusLogic.GetInvestorCategorywiseTurnover
            If stResponse.bStatus = True Then
                ' oRetObject is used as a DataTable here; if it holds anything else, the resulting
                ' exception is handled by the catch below.
                Dim dtbResult As DataTable = stResponse.oRetObject
                Dim ival As Integer
                ' Number of packets, rounded up: 25 rows give Ceiling(2.5) = 3. With no rows this
                ' is 0, and the final send below then carries Pktcount -1 and ten empty slots.
                Dim pcount As Integer = Math.Ceiling(dtbResult.Rows.Count / 10)
                Dim stresponseData As New stInvestorCategorywiseTurnoverResponse
                ' Ten slots, indexes 0 to 9, matching the i Mod 10 slot index used below.
                ReDim stresponseData.stIvsttovrData(9)
                For i As Integer = 0 To dtbResult.Rows.Count - 1

                    ' Row i goes to slot i Mod 10 of the current packet, so row 13 fills slot 3 of
                    ' the second packet.
                    ival = i Mod 10
                    With stresponseData.stIvsttovrData(ival)
                        .TrdDate = dtbResult.Rows(i).Item("TradeDate")
                        ' Amounts are multiplied by 100 before sending, so 12.34 becomes 1234; the
                        ' receiver has to divide by 100.
                        .ClntBuy = CDbl(dtbResult.Rows(i).Item("ClientBuy")) * 100
                        .ClntSell = CDbl(dtbResult.Rows(i).Item("ClientSell")) * 100
                        .ClntNet = CDbl(dtbResult.Rows(i).Item("ClientTotal")) * 100
                        .PrptyBuy = CDbl(dtbResult.Rows(i).Item("ProprietaryBuy")) * 100
                        .PrptySell = CDbl(dtbResult.Rows(i).Item("ProprietarySell")) * 100
                        .PrptyNet = CDbl(dtbResult.Rows(i).Item("ProprietaryTotal")) * 100
                        .TtlBuy = CDbl(dtbResult.Rows(i).Item("TOTALBuy")) * 100
                        .TtlSell = CDbl(dtbResult.Rows(i).Item("TOTALSell")) * 100
                        .TtlNet = CDbl(dtbResult.Rows(i).Item("TOTALTotal")) * 100

                    End With

                    ' A full packet is sent right away only if more rows follow. When the last row
                    ' exactly fills the array, the send after the loop delivers it with Pktcount
                    ' 0, so no empty trailing packet is sent.
                    If ((i + 1) Mod 10 = 0) Then 'Send after 10 packets
                        If (i <> dtbResult.Rows.Count - 1) Then
                            pcount -= 1
                            stresponseData.Pktcount = pcount
                            SendData2Clients(stresponseData, MessageCodes.INVESTOR_CATEGORYWISE_TURNOVER_RESPONSE, SocketID)
                            ' A fresh array of default slots replaces the sent one, so a shorter
                            ' final packet carries no leftover rows from the previous packet in
                            ' its unused slots.
                            ReDim stresponseData.stIvsttovrData(9)
                        End If
                    End If
                Next
                ' Final send. With 25 rows, the packets inside the loop went out with Pktcount 2
                ' and 1, and this one goes out with 0, holding rows 20 to 24 in slots 0 to 4.
                pcount -= 1 'Send the reaming packets
                stresponseData.Pktcount = pcount
                SendData2Clients(stresponseData, MessageCodes.INVESTOR_CATEGORYWISE_TURNOVER_RESPONSE, SocketID)
            Else
                ' The business layer's message goes back under the request's own message code, not
                ' the response code.
                SendErrorMsg(SocketID, stResponse.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            ' If the business call itself threw, stResponse is still the instance created at the
            ' top, so its Msg is whatever that instance holds.
            SendErrorMsg(SocketID, stResponse.Msg, MsgCd)
        End Try

    End Sub
    ''' <summary>
    ''' Streams trading-highlight rows (name, scrip count, shares, turnover, share of turnover) in
    ''' packets of ten, using the same countdown scheme as the turnover handler.
    ''' </summary>
    Public Sub ProcessTradingHighlightsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)

        Dim stResponse As New FuncResponse
        Try
            stResponse = g_oBusLogic.GetTradingHighlights
            If stResponse.bStatus = True Then
                Dim dtbResult As DataTable = stResponse.oRetObject
                Dim ival As Integer
                Dim pcount As Integer = Math.Ceiling(dtbResult.Rows.Count / 10)
                Dim stresponseData As New stTradingHighlightsResponse
                ReDim stresponseData.stCrflsummData(9)
                For i As Integer = 0 To dtbResult.Rows.Count - 1

                    ival = i Mod 10
                    With stresponseData.stCrflsummData(ival)
                        .Name = dtbResult.Rows(i).Item("Details")
                        ' The scrip count is copied as is; only the three figures after it are
                        ' multiplied by 100.
                        .NoofScrips = dtbResult.Rows(i).Item("NoofScrips")
                        .TotalNoofSharesCrore = CDbl(dtbResult.Rows(i).Item("TotalNoofSharesCrore")) * 100
                        .TotalTurnoverCrore = CDbl(dtbResult.Rows(i).Item("TotalTurnovercrore")) * 100
                        .PercenofTotalTurnover = CDbl(dtbResult.Rows(i).Item("PercnofTotalTurnover")) * 100
                    End With

                    ' The same full-packet rule as the turnover handler applies: a full array is
                    ' sent only when more rows remain.
                    If ((i + 1) Mod 10 = 0) Then 'Send after 10 packets
                        If (i <> dtbResult.Rows.Count - 1) Then
                            pcount -= 1
                            stresponseData.Pktcount = pcount
                            SendData2Clients(stresponseData, MessageCodes.TRADING_HIGHLIGHTS_RESPONSE, SocketID)
                            ReDim stresponseData.stCrflsummData(9)
                        End If
                    End If
                Next
                pcount -= 1 'Send the reaming packets
                stresponseData.Pktcount = pcount
                SendData2Clients(stresponseData, MessageCodes.TRADING_HIGHLIGHTS_RESPONSE, SocketID)
            Else
                SendErrorMsg(SocketID, stResponse.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, stResponse.Msg, MsgCd)
        End Try

    End Sub

    ''' <summary>
    ''' Streams bulk-deal rows in packets of 100, so one packet holds ten times as many rows as in
    ''' the handlers above.
    ''' </summary>
    Public Sub ProcessMarketBulkDealsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)

        Dim stResponse As New FuncResponse
        Try
            stResponse = g_oBusLogic.GetMarketBulkDeals
            If stResponse.bStatus = True Then
                Dim dtbResult As DataTable = stResponse.oRetObject
                Dim ival As Integer
                ' For example, 250 rows give Ceiling(2.5) = 3 packets, sent with Pktcount 2, 1 and
                ' 0; the last one holds 50 rows and 50 default slots.
                Dim pcount As Integer = Math.Ceiling(dtbResult.Rows.Count / 100)
                Dim stresponseData As New stMarketBulkDealsResponse
                ReDim stresponseData.stMrBulkDealData(99)
                For i As Integer = 0 To dtbResult.Rows.Count - 1

                    ' The slot index must use the same divisor (100) as the array size and the
                    ' send test, or rows would overwrite each other or fall outside the array.
                    ival = i Mod 100
                    With stresponseData.stMrBulkDealData(ival)
                        .trDate = dtbResult.Rows(i).Item("Date")

                        ' The Exchange column may be absent from the table; IndexOf returns -1 in
                        ' that case, and an empty string is sent instead.
                        If dtbResult.Columns.IndexOf("Exchange") <> -1 Then
                            .Exchange = dtbResult.Rows(i).Item("Exchange")
                        Else
                            .Exchange = ""
                        End If
                        .Symbol = dtbResult.Rows(i).Item("Symbol")
                        .SecurityName = dtbResult.Rows(i).Item("SecurityName")
                        .ClientName = dtbResult.Rows(i).Item("ClientName")
                        .BuySell = dtbResult.Rows(i).Item("BuySell")
                        .QuantityTraded = dtbResult.Rows(i).Item("QuantityTraded")
                        ' Unlike the turnover figures, quantity and trade price are copied without
                        ' the 100 multiplier.
                        .TradePriceperAvg = dtbResult.Rows(i).Item("TradePrice")
                        .Remarks = dtbResult.Rows(i).Item("Remarks")
                    End With

                    If ((i + 1) Mod 100 = 0) Then 'Send after 100 packets
                        If (i <> dtbResult.Rows.Count - 1) Then
                            pcount -= 1
                            stresponseData.Pktcount = pcount
                            SendData2Clients(stresponseData, MessageCodes.MARKET_BULKDEALS_RESPONSE, SocketID)
                            ReDim stresponseData.stMrBulkDealData(99)
                        End If
                    End If
                Next
                pcount -= 1 'Send the reaming packets
                stresponseData.Pktcount = pcount
                SendData2Clients(stresponseData, MessageCodes.MARKET_BULKDEALS_RESPONSE, SocketID)
            Else
                SendErrorMsg(SocketID, stResponse.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, stResponse.Msg, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Block deals reuse the bulk-deal response structure and array size; only the
    ''' MARKET_BLOCKDEALS_RESPONSE message code tells the client which report it is receiving.
    ''' </summary>
    Public Sub ProcessMarketBlockDealsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)

        Dim stResponse As New FuncResponse
        Try
            stResponse = g_oBusLogic.GetMarketBlockDeals
            If stResponse.bStatus = True Then
                Dim dtbResult As DataTable = stResponse.oRetObject
                Dim ival As Integer
                Dim pcount As Integer = Math.Ceiling(dtbResult.Rows.Count / 100)
                Dim stresponseData As New stMarketBulkDealsResponse
                ReDim stresponseData.stMrBulkDealData(99)
                For i As Integer = 0 To dtbResult.Rows.Count - 1

                    ival = i Mod 100
                    ' Remarks is not filled here, so it keeps the default value given by the
                    ' ReDim.
                    With stresponseData.stMrBulkDealData(ival)
                        .trDate = dtbResult.Rows(i).Item("Date")
                        If dtbResult.Columns.IndexOf("Exchange") <> -1 Then
                            .Exchange = dtbResult.Rows(i).Item("Exchange")
                        Else
                            .Exchange = ""
                        End If
                        .Symbol = dtbResult.Rows(i).Item("Symbol")
                        .SecurityName = dtbResult.Rows(i).Item("SecurityName")
                        .ClientName = dtbResult.Rows(i).Item("ClientName")
                        .BuySell = dtbResult.Rows(i).Item("BuySell")
                        .QuantityTraded = dtbResult.Rows(i).Item("QuantityTraded")
                        .TradePriceperAvg = dtbResult.Rows(i).Item("TradePrice")
                    End With

                    If ((i + 1) Mod 100 = 0) Then 'Send after 100 packets
                        If (i <> dtbResult.Rows.Count - 1) Then
                            pcount -= 1
                            stresponseData.Pktcount = pcount
                            SendData2Clients(stresponseData, MessageCodes.MARKET_BLOCKDEALS_RESPONSE, SocketID)
                            ReDim stresponseData.stMrBulkDealData(99)
                        End If
                    End If
                Next
                pcount -= 1 'Send the reaming packets
                stresponseData.Pktcount = pcount
                SendData2Clients(stresponseData, MessageCodes.MARKET_BLOCKDEALS_RESPONSE, SocketID)
            Else
                SendErrorMsg(SocketID, stResponse.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, stResponse.Msg, MsgCd)
        End Try

    End Sub
    ''' <summary>
    ''' Sends a per-client NSE/MCX summary in packets of 150 rows. It is the only handler in this
    ''' module that decodes the request bytes before calling the business layer.
    ''' </summary>
    Public Sub ProcessNSEMCXSummary(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)

        Dim stResponse As New FuncResponse
        Try
            Dim stRequestClntPosn As New stClientPosnRequestNew
            ' The raw bytes are turned into a stClientPosnRequestNew by passing that structure's
            ' type to Bytes2Struct, and the result is handed to GetNSEMCXSummaryDetails.
            stRequestClntPosn = Bytes2Struct(Bytes2Process, stRequestClntPosn.GetType)
            stResponse = g_oBusLogic.GetNSEMCXSummaryDetails(stRequestClntPosn)

            If stResponse.bStatus = True Then
                Dim dtbResult As DataTable = stResponse.oRetObject
                Dim ival As Integer
                ' Packets hold 150 rows here, so the array size (149 upper bound), the Mod 150
                ' index and the send test must all change together.
                Dim pcount As Integer = Math.Ceiling(dtbResult.Rows.Count / 150)
                Dim stresponseData As New stNSEMCXReportResponse
                ReDim stresponseData.stNSEMCXReport(149)
                For i As Integer = 0 To dtbResult.Rows.Count - 1
                    ival = i Mod 150
                    With stresponseData.stNSEMCXReport(ival)
                        ' ToString turns a DBNull branch value into an empty string instead of
                        ' assigning DBNull directly.
                        .BranchID = dtbResult.Rows(i).Item("BranchId").ToString
                        ' Optional columns are read only when the table contains them. When a
                        ' column is absent, the field keeps the default that the ReDim gave the
                        ' slot, and it is not cleared between rows of the same packet.
                        If dtbResult.Columns.IndexOf("BRANCHNAME") <> -1 Then
                            .BranchName = dtbResult.Rows(i).Item("BRANCHNAME").ToString
                        End If
                        .ClientCode = dtbResult.Rows(i).Item("ClientCode")
                        .ClientName = dtbResult.Rows(i).Item("ClientName")
                        ' Money values, margins, percentages and the exposure multiple are all
                        ' multiplied by 100, so a MarginPerc of 12.5 is sent as 1250.
                        .MCXSXDrCr = dtbResult.Rows(i).Item("MCXSXDrCr") * 100
                        .NSESXDrCr = dtbResult.Rows(i).Item("NSESXDrCr") * 100
                        .FinalDrCr = dtbResult.Rows(i).Item("FinalDrCr") * 100
                        .Unclear = dtbResult.Rows(i).Item("Unclear") * 100
                        .CollateralValue = dtbResult.Rows(i).Item("Collateral") * 100
                        .CollateralValueAHC = dtbResult.Rows(i).Item("CollateralAHC") * 100
                        If dtbResult.Columns.IndexOf("CollateralAHCExch") <> -1 Then
                            .CollValAHCExch = dtbResult.Rows(i).Item("CollateralAHCExch") * 100
                        End If
                        .SPANMGN = dtbResult.Rows(i).Item("SPANMgn") * 100
                        .ExpMGN = dtbResult.Rows(i).Item("ExposureMgn") * 100
                        .TotMGN = dtbResult.Rows(i).Item("TotalMgn") * 100
                        .CombinedM2M = dtbResult.Rows(i).Item("CombinedM2M") * 100
                        .MgnShortFall = dtbResult.Rows(i).Item("MgnShortFall") * 100
                        .NetFundAvailable = dtbResult.Rows(i).Item("NetFund") * 100
                        .ExpNoofTimes = dtbResult.Rows(i).Item("ExpNoOfTimes") * 100
                        .M2M = dtbResult.Rows(i).Item("M2MPerC") * 100
                        .MarginPerc = dtbResult.Rows(i).Item("MarginPerc") * 100

                        If dtbResult.Columns.IndexOf("OptLiqVal") <> -1 Then
                            .OptionLiqValue = dtbResult.Rows(i).Item("OptLiqVal") * 100
                        End If
                        If dtbResult.Columns.IndexOf("OptBSPrem") <> -1 Then
                            .OptionBSPremium = dtbResult.Rows(i).Item("OptBSPrem") * 100
                        End If
                        If dtbResult.Columns.IndexOf("FOTOTALMGN") <> -1 Then
                            .FOTOTMGN = dtbResult.Rows(i).Item("FOTOTALMGN") * 100
                        End If
                        If dtbResult.Columns.IndexOf("NETPremium") <> -1 Then
                            .NetPremium = dtbResult.Rows(i).Item("NETPremium") * 100
                        End If
                        If dtbResult.Columns.IndexOf("TLedger") <> -1 Then
                            .TLedger = dtbResult.Rows(i).Item("TLedger") * 100
                        End If
                        If dtbResult.Columns.IndexOf("EPIStock") <> -1 Then
                            .EPIStock = dtbResult.Rows(i).Item("EPIStock") * 100
                        End If
                        If dtbResult.Columns.IndexOf("Remarks") <> -1 Then
                            ' Remarks is converted to a string, which turns DBNull into an empty
                            ' string, and trimmed before it is stored.
                            .Remarks = dtbResult.Rows(i).Item("Remarks").ToString.Trim()
                        End If
                        If dtbResult.Columns.IndexOf("IncDecMgn") <> -1 Then
                            .IncDecMgn = dtbResult.Rows(i).Item("IncDecMgn") * 100
                        End If
                    End With

                    ' The same early-send rule is used with 150 rows: a full array is sent only
                    ' when rows remain after it.
                    If ((i + 1) Mod 150 = 0) Then 'Send after 150 packets
                        If (i <> dtbResult.Rows.Count - 1) Then
                            pcount -= 1
                            stresponseData.PktCount = pcount
                            SendData2Clients(stresponseData, MessageCodes.NSEMCX_SUMMARY_RES, SocketID)
                            ReDim stresponseData.stNSEMCXReport(149)
                        End If
                    End If
                Next
                ' Final packet with Pktcount 0. For 300 rows, the loop sends one packet with
                ' Pktcount 1, and this one carries rows 150 to 299.
                pcount -= 1 'Send the reaming packets
                stresponseData.PktCount = pcount
                SendData2Clients(stresponseData, MessageCodes.NSEMCX_SUMMARY_RES, SocketID)
            Else
                SendErrorMsg(SocketID, stResponse.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, stResponse.Msg, MsgCd)
        End Try
    End Sub

End Module
