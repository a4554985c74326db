' Serves client turnover, trade and position-limit queries: each public handler decodes the
' request bytes into a ClientPosnRequest with Bytes2Struct, asks g_oBusLogic for a DataTable, and
' streams its rows back over SocketID in packets of 50. All handlers share one paging scheme. The
' packet's count field starts at the ceiling of rows/50 and is decremented before each full
' intermediate packet is sent. It is set to 0 on the final packet, so a receiver can treat 0 as
' end of data. A failed business call returns its own message under the request's message code,
' while any exception is logged and answered with a fixed error text.
Imports System.Collections.Concurrent
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports ClientServer.mdlCommon
Imports xHawkEyeDataLayer
Imports xHawkEyeStructures.mdlStructures

Partial Module mdlReq_xHawkEye
    ''' <summary>
    ''' Handles the per-scrip turnover request for one segment. pSegment, trimmed, replaces whatever
    ''' segment the request bytes carried before the business call, and it also chooses the reply
    ''' code the packets are sent under.
    ''' </summary>
    Public Sub ProcessTurnOverDataRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal pSegment As String, ByVal MsgCd As MessageCodes)
        Try
            Dim objPosnBytes As ClientPosnRequest
            ' The uninitialised structure variable is used only for its type, which tells
            ' Bytes2Struct what layout to read from the bytes.
            objPosnBytes = Bytes2Struct(Bytes2Process, objPosnBytes.GetType())
            objPosnBytes.Segment = pSegment.Trim

            Dim objMwResponse As FuncResponse = g_oBusLogic.GetTurnOverData(objPosnBytes)
            If objMwResponse.bStatus Then
                Dim dtScripCashTO As New DataTable
                ' On success oRetObject is taken to be a DataTable, and the New DataTable above is
                ' discarded. If oRetObject holds anything else, the conversion throws and the
                ' catch block sends the generic error.
                dtScripCashTO = objMwResponse.oRetObject

                Dim sttradeposn As New TradePositionRes
                ' Fifty slots (indexes 0 to 49) per packet; row i always lands in slot i Mod 50.
                ReDim sttradeposn.TradePos(49)
                ' Packet count example: 120 rows gives Ceiling(2.4) = 3. After the sends at rows
                ' 49 and 99 it has dropped to 2 and then 1, and the closing packet carries 0. An
                ' empty table gives 0, and only the closing packet is sent.
                sttradeposn.Pktcount = Math.Ceiling(dtScripCashTO.Rows.Count / 50)
                Dim iCount As Integer
                ' A DBNull or non-numeric value in a numeric column makes CDbl or CLng throw. That
                ' abandons the remaining rows and jumps to the catch block, possibly after some
                ' packets have already gone out.
                For i = 0 To dtScripCashTO.Rows.Count - 1
                    iCount = i Mod 50
                    sttradeposn.TradePos(iCount).ScripCode = dtScripCashTO.Rows(i)("ScripCode").ToString()
                    sttradeposn.TradePos(iCount).ScripCodeNse = dtScripCashTO.Rows(i)("ScripCodeNse").ToString()
                    sttradeposn.TradePos(iCount).SymbolSeries = dtScripCashTO.Rows(i)("SymbolSeries").ToString()
                    ' Money values are multiplied by 100 before packing, so a turnover of 1234.56
                    ' is sent as 123456.
                    sttradeposn.TradePos(iCount).BuyTurnOver = CDbl(dtScripCashTO.Rows(i)("BuyTurnOver")) * 100
                    sttradeposn.TradePos(iCount).SellTurnOver = CDbl(dtScripCashTO.Rows(i)("SellTurnOver")) * 100
                    sttradeposn.TradePos(iCount).BuyQty = CLng(dtScripCashTO.Rows(i)("BuyQty"))
                    sttradeposn.TradePos(iCount).SellQty = CLng(dtScripCashTO.Rows(i)("SellQty"))
                    sttradeposn.TradePos(iCount).BOD = CLng(dtScripCashTO.Rows(i)("BOD"))
                    sttradeposn.TradePos(iCount).IntraDayQty = CLng(dtScripCashTO.Rows(i)("IntraDayQty"))
                    sttradeposn.TradePos(iCount).NetQty = CLng(dtScripCashTO.Rows(i)("NetQty"))
                    sttradeposn.TradePos(iCount).TotalTO = CDbl(dtScripCashTO.Rows(i)("TotalTurnOver")) * 100

                    sttradeposn.TradePos(iCount).NetTO = CDbl(dtScripCashTO.Rows(i)("NetTurnOver")) * 100

                    sttradeposn.TradePos(iCount).NetTO = CDbl(dtScripCashTO.Rows(i)("NetTurnOver")) * 100

                    ' A packet is flushed after every 50th row unless that row is the last one. A
                    ' row count that is an exact multiple of 50 therefore leaves its final full
                    ' batch for the closing send: 100 rows sends one packet with count 1, then one
                    ' with count 0.
                    If (i + 1) Mod 50 = 0 Then
                        If i <> (dtScripCashTO.Rows.Count - 1) Then
                            sttradeposn.Pktcount -= 1
                            ' Only these four segment values map to a reply code; any other value
                            ' fills the packet but sends nothing.
                            If pSegment = "B" Then
                                mdlServer.SendData2Clients(sttradeposn, MessageCodes.TotalBSECashTO, SocketID)
                            ElseIf pSegment = "N" Then
                                mdlServer.SendData2Clients(sttradeposn, MessageCodes.TotalNSECashTO, SocketID)
                            ElseIf pSegment = "NB" Then
                                mdlServer.SendData2Clients(sttradeposn, MessageCodes.OverallCashTO, SocketID)
                            ElseIf pSegment = "F" Then
                                mdlServer.SendData2Clients(sttradeposn, MessageCodes.TotalNSEFNOTO, SocketID)
                            End If
                            ' A fresh array is needed because the next batch may be shorter than
                            ' 50. Reusing the old one would leave the previous batch's rows in the
                            ' unused slots of the last packet.
                            ReDim sttradeposn.TradePos(49)
                        End If
                    End If
                Next

                ' Count 0 marks the last packet. It holds the remaining 1 to 50 rows or, for an
                ' empty result, only default entries.
                sttradeposn.Pktcount = 0
                If pSegment = "B" Then
                    mdlServer.SendData2Clients(sttradeposn, MessageCodes.TotalBSECashTO, SocketID)
                ElseIf pSegment = "N" Then
                    mdlServer.SendData2Clients(sttradeposn, MessageCodes.TotalNSECashTO, SocketID)
                ElseIf pSegment = "NB" Then
                    mdlServer.SendData2Clients(sttradeposn, MessageCodes.OverallCashTO, SocketID)
                ElseIf pSegment = "F" Then
                    mdlServer.SendData2Clients(sttradeposn, MessageCodes.TotalNSEFNOTO, SocketID)
                End If

            Else
                ' The business layer's own message is returned under the request's message code
                ' rather than under a turnover reply code.
                mdlServer.SendErrorMsg(SocketID, objMwResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ' Logging happens before the reply, so the exception is recorded even if sending the
            ' error message also fails.
            ClassLibrary.mdlCommon.ErrorLog(ex)
            mdlServer.SendErrorMsg(SocketID, "Unable to Process scrip cash TurnOver Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a per-symbol comparison across BSE cash, NSE cash and NSE F&amp;O by reusing
    ''' TradePositionRes fields under different meanings. The decoded request goes to the business
    ''' call unchanged, and every packet is sent as ScripWiseCombinedTO.
    ''' </summary>
    Public Sub ProcessScripWiseCombTODataRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim objPosnBytes As ClientPosnRequest
            objPosnBytes = Bytes2Struct(Bytes2Process, objPosnBytes.GetType())

            Dim objMwResponse As FuncResponse = g_oBusLogic.GetScripWiseTurnOverData(objPosnBytes)
            If objMwResponse.bStatus Then
                Dim dtScripCashTO As New DataTable
                dtScripCashTO = objMwResponse.oRetObject

                Dim sttradeposn As New TradePositionRes
                ReDim sttradeposn.TradePos(49)
                sttradeposn.Pktcount = Math.Ceiling(dtScripCashTO.Rows.Count / 50)
                Dim iCount As Integer
                For i = 0 To dtScripCashTO.Rows.Count - 1
                    iCount = i Mod 50
                    sttradeposn.TradePos(iCount).SymbolSeries = dtScripCashTO.Rows(i)("SymbolSeries").ToString()
                    sttradeposn.TradePos(iCount).BOD = CLng(dtScripCashTO.Rows(i)("BSECashQty")) 'bsecashQty
                    sttradeposn.TradePos(iCount).BuyQty = CLng(dtScripCashTO.Rows(i)("NSECashQty")) 'nsecashQty
                    sttradeposn.TradePos(iCount).SellQty = CLng(dtScripCashTO.Rows(i)("NSEFNOQty")) 'Fnoqty
                    sttradeposn.TradePos(iCount).IntraDayQty = CLng(dtScripCashTO.Rows(i)("TotalQty")) 'Totalqty

                    ' Turnovers also use borrowed fields: BuyTurnOver holds BSE cash, SellTurnOver
                    ' holds NSE cash and NetTO holds NSE F&O turnover, each times 100.
                    sttradeposn.TradePos(iCount).BuyTurnOver = CDbl(dtScripCashTO.Rows(i)("BSECashTurnOver")) * 100
                    sttradeposn.TradePos(iCount).SellTurnOver = CDbl(dtScripCashTO.Rows(i)("NSECashTurnOver")) * 100
                    sttradeposn.TradePos(iCount).NetTO = CDbl(dtScripCashTO.Rows(i)("NSEFNOTurnOver")) * 100
                    sttradeposn.TradePos(iCount).TotalTO = CDbl(dtScripCashTO.Rows(i)("TotalTurnOver")) * 100

                    ' The MTM columns are optional in the result. When a column is absent, its
                    ' field keeps the default value of the freshly allocated array.
                    If dtScripCashTO.Columns.IndexOf("BseCashMTM") <> -1 Then sttradeposn.TradePos(iCount).BsecashMTM = CDbl(dtScripCashTO.Rows(i)("BseCashMTM")) * 100
                    If dtScripCashTO.Columns.IndexOf("NseCashMTM") <> -1 Then sttradeposn.TradePos(iCount).NseCashMTM = CDbl(dtScripCashTO.Rows(i)("NseCashMTM")) * 100
                    If dtScripCashTO.Columns.IndexOf("NseFnoMTM") <> -1 Then sttradeposn.TradePos(iCount).NseFnoMTM = CDbl(dtScripCashTO.Rows(i)("NseFnoMTM")) * 100

                    ' ChkBox carries the OptBSPrem value times 100, but only when that column
                    ' exists.
                    If dtScripCashTO.Columns.IndexOf("OptBSPrem") <> -1 Then sttradeposn.TradePos(iCount).ChkBox = CDbl(dtScripCashTO.Rows(i)("OptBSPrem")) * 100

                    If (i + 1) Mod 50 = 0 Then
                        If i <> (dtScripCashTO.Rows.Count - 1) Then
                            sttradeposn.Pktcount -= 1
                            ' Intermediate full packet; the count was already lowered, so it tells
                            ' the receiver how many packets still follow.
                            mdlServer.SendData2Clients(sttradeposn, MessageCodes.ScripWiseCombinedTO, SocketID)

                            ReDim sttradeposn.TradePos(49)
                        End If
                    End If
                Next

                sttradeposn.Pktcount = 0
                ' Closing packet, sent even when the table is empty.
                mdlServer.SendData2Clients(sttradeposn, MessageCodes.ScripWiseCombinedTO, SocketID)
            Else
                mdlServer.SendErrorMsg(SocketID, objMwResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            mdlServer.SendErrorMsg(SocketID, "Unable to Process Scrip Wise Combined TurnOver Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Returns one row per segment with overall turnover in repurposed fields. ScripCode holds the
    ''' segment name, TradePrice the turnover times 100, TradeNo the trade count, and TerminalID the
    ''' LastTradeTime value converted with CLng.
    ''' </summary>
    Public Sub ProcessTotalTurnOverRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim objPosnBytes As ClientPosnRequest
            objPosnBytes = Bytes2Struct(Bytes2Process, objPosnBytes.GetType())

            Dim objMwResponse As FuncResponse = g_oBusLogic.GetTotalTurnOver(objPosnBytes)
            If objMwResponse.bStatus Then
                Dim dtTotalTurnOver As New DataTable
                dtTotalTurnOver = objMwResponse.oRetObject

                Dim sttradeposn As New TradePositionRes
                ReDim sttradeposn.TradePos(49)
                sttradeposn.Pktcount = Math.Ceiling(dtTotalTurnOver.Rows.Count / 50)
                Dim iCount As Integer
                For i = 0 To dtTotalTurnOver.Rows.Count - 1
                    iCount = i Mod 50
                    sttradeposn.TradePos(iCount).ScripCode = dtTotalTurnOver.Rows(i)("Segment").ToString()
                    sttradeposn.TradePos(iCount).TradePrice = CDbl(dtTotalTurnOver.Rows(i)("TotalTurnOver")) * 100
                    sttradeposn.TradePos(iCount).TradeNo = CLng(dtTotalTurnOver.Rows(i)("TotalTrades"))
                    ' LastTradeTime must already be numeric or numeric text, because CLng is
                    ' applied to it directly.
                    sttradeposn.TradePos(iCount).TerminalID = CLng(dtTotalTurnOver.Rows(i)("LastTradeTime"))

                    If (i + 1) Mod 50 = 0 Then
                        If i <> (dtTotalTurnOver.Rows.Count - 1) Then
                            sttradeposn.Pktcount -= 1
                            mdlServer.SendData2Clients(sttradeposn, MessageCodes.TotalTurnover, SocketID)
                            ReDim sttradeposn.TradePos(49)
                        End If
                    End If
                Next

                sttradeposn.Pktcount = 0
                ' Final packet with count 0 carries the last 1 to 50 segment rows.
                mdlServer.SendData2Clients(sttradeposn, MessageCodes.TotalTurnover, SocketID)
            Else
                mdlServer.SendErrorMsg(SocketID, objMwResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            mdlServer.SendErrorMsg(SocketID, "Unable to Process Total TurnOver Request", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Lists trades for the requesting login that carry no PAN. Only LoginID from the decoded
    ''' request reaches the business call.
    ''' </summary>
    Public Sub ProcessTradesWTPANNoRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim objPosnBytes As ClientPosnRequest
            objPosnBytes = Bytes2Struct(Bytes2Process, objPosnBytes.GetType())

            Dim objMwResponse As FuncResponse = g_oBusLogic.GetTradesWTPANNo(objPosnBytes.LoginID)
            If objMwResponse.bStatus Then
                Dim dtTradeWithoutPAN As New DataTable
                dtTradeWithoutPAN = objMwResponse.oRetObject

                Dim sttradeposn As New TradePositionRes
                ReDim sttradeposn.TradePos(49)
                sttradeposn.Pktcount = Math.Ceiling(dtTradeWithoutPAN.Rows.Count / 50)
                Dim iCount As Integer
                For i = 0 To dtTradeWithoutPAN.Rows.Count - 1
                    iCount = i Mod 50
                    sttradeposn.TradePos(iCount).Branchcode = dtTradeWithoutPAN.Rows(i)("BranchId").ToString()
                    sttradeposn.TradePos(iCount).ClientCode = dtTradeWithoutPAN.Rows(i)("ClientCode").ToString()
                    sttradeposn.TradePos(iCount).ScripCode = dtTradeWithoutPAN.Rows(i)("ScripCode").ToString()
                    sttradeposn.TradePos(iCount).ScripCodeNse = dtTradeWithoutPAN.Rows(i)("ScripCodeNse").ToString()
                    sttradeposn.TradePos(iCount).SymbolSeries = dtTradeWithoutPAN.Rows(i)("SymbolSeries").ToString()
                    sttradeposn.TradePos(iCount).Series = dtTradeWithoutPAN.Rows(i)("Series").ToString()
                    ' Buysell is narrowed with CShort, so a value outside the Short range throws.
                    sttradeposn.TradePos(iCount).Buysell = CShort(dtTradeWithoutPAN.Rows(i)("Buysell"))
                    sttradeposn.TradePos(iCount).TradedQty = CLng(dtTradeWithoutPAN.Rows(i)("TradeQty"))
                    ' Trade price is scaled by 100, e.g. 245.05 is sent as 24505.
                    sttradeposn.TradePos(iCount).TradePrice = CDbl(dtTradeWithoutPAN.Rows(i)("TrdPrice")) * 100
                    sttradeposn.TradePos(iCount).OrderNo = CLng(dtTradeWithoutPAN.Rows(i)("OrderNo"))
                    ' Order time is converted from a date with SecondsFrom1980. A value that CDate
                    ' cannot convert throws into the catch block.
                    sttradeposn.TradePos(iCount).Ordertime = SecondsFrom1980(CDate(dtTradeWithoutPAN.Rows(i)("Ordertime")))
                    sttradeposn.TradePos(iCount).TradeNo = CLng(dtTradeWithoutPAN.Rows(i)("TradeNo"))
                    sttradeposn.TradePos(iCount).TerminalID = CLng(dtTradeWithoutPAN.Rows(i)("TerminalID"))

                    If (i + 1) Mod 50 = 0 Then
                        If i <> (dtTradeWithoutPAN.Rows.Count - 1) Then
                            sttradeposn.Pktcount -= 1
                            mdlServer.SendData2Clients(sttradeposn, MessageCodes.TradesWTPANNo, SocketID)
                            ReDim sttradeposn.TradePos(49)
                        End If
                    End If
                Next
                sttradeposn.Pktcount = 0
                ' End-of-data packet; the receiver sees count 0 here regardless of how many
                ' batches preceded it.
                mdlServer.SendData2Clients(sttradeposn, MessageCodes.TradesWTPANNo, SocketID)
            Else
                mdlServer.SendErrorMsg(SocketID, objMwResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            mdlServer.SendErrorMsg(SocketID, "Unable to Process Trades Without PAN No. Request", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends market-wide position limit rows in stMarketPosnResponse packets, whose array is
    ''' MktPosn and whose counter is PktCount, using the same 50-row paging.
    ''' </summary>
    Public Sub ProcessMarketWidePosnLimitRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim objPosnBytes As ClientPosnRequest
            objPosnBytes = Bytes2Struct(Bytes2Process, objPosnBytes.GetType())

            Dim objMwResponse As FuncResponse = g_oBusLogic.GetMarketWidePosnLimitData(objPosnBytes)
            If objMwResponse.bStatus Then
                Dim dtMarketPosn As New DataTable
                dtMarketPosn = objMwResponse.oRetObject

                Dim stMktPosnLimitData As New stMarketPosnResponse
                ReDim stMktPosnLimitData.MktPosn(49)
                stMktPosnLimitData.PktCount = Math.Ceiling(dtMarketPosn.Rows.Count / 50)
                Dim iCount As Integer

                For i = 0 To dtMarketPosn.Rows.Count - 1
                    iCount = i Mod 50
                    ' Symbols are trimmed, so padding stored with the value is not sent.
                    stMktPosnLimitData.MktPosn(iCount).Symbol = dtMarketPosn.Rows(i)("Symbol").ToString.Trim
                    stMktPosnLimitData.MktPosn(iCount).TradedQty = CLng(dtMarketPosn.Rows(i)("TradeQty"))
                    stMktPosnLimitData.MktPosn(iCount).TradedValue = CDbl(dtMarketPosn.Rows(i)("TradeValue")) * 100
                    stMktPosnLimitData.MktPosn(iCount).MWPL = CLng(dtMarketPosn.Rows(i)("MWPL"))
                    ' MWPLPerC goes out times 100, e.g. 87.5 becomes 8750.
                    stMktPosnLimitData.MktPosn(iCount).MWPLPerC = CDbl(dtMarketPosn.Rows(i)("MWPLPerC")) * 100
                    If (i + 1) Mod 50 = 0 Then
                        If i <> (dtMarketPosn.Rows.Count - 1) Then
                            stMktPosnLimitData.PktCount -= 1
                            mdlServer.SendData2Clients(stMktPosnLimitData, MessageCodes.MarketWidePosnLimit, SocketID)

                            ' A new 50-slot MktPosn array keeps stale rows from the previous batch
                            ' out of a shorter final packet.
                            ReDim stMktPosnLimitData.MktPosn(49)
                        End If
                    End If
                Next
                stMktPosnLimitData.PktCount = 0
                ' Closing packet with PktCount 0, also sent for an empty result.
                mdlServer.SendData2Clients(stMktPosnLimitData, MessageCodes.MarketWidePosnLimit, SocketID)
            Else
                mdlServer.SendErrorMsg(SocketID, objMwResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            mdlServer.SendErrorMsg(SocketID, "Unable to Process Market Position Data Request", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the same paging to trading-member limits. Each row carries an unprefixed limit set
    ''' (LimitQty, ActualQty, Percent) and an FO-prefixed set, with both percentages scaled by 100.
    ''' </summary>
    Public Sub ProcessTradingMemberLimitRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim objPosnBytes As ClientPosnRequest
            objPosnBytes = Bytes2Struct(Bytes2Process, objPosnBytes.GetType())

            Dim objMwResponse As FuncResponse = g_oBusLogic.GetTradingMemberLimitData(objPosnBytes)
            If objMwResponse.bStatus Then
                Dim dtMarketPosn As New DataTable
                dtMarketPosn = objMwResponse.oRetObject

                Dim stTMlimitData As New stTradingMemberLimitResponse
                ReDim stTMlimitData.stTMLimitData(49)
                stTMlimitData.PktCount = Math.Ceiling(dtMarketPosn.Rows.Count / 50)
                Dim iCount As Integer

                For i = 0 To dtMarketPosn.Rows.Count - 1
                    iCount = i Mod 50
                    stTMlimitData.stTMLimitData(iCount).Symbol = dtMarketPosn.Rows(i)("Symbol").ToString.Trim
                    stTMlimitData.stTMLimitData(iCount).LimitQty = CLng(dtMarketPosn.Rows(i)("LimitQty"))
                    stTMlimitData.stTMLimitData(iCount).ActualQty = CLng(dtMarketPosn.Rows(i)("ActualQty"))
                    ' The PerC column is read into Percent and scaled, so 12.34 is sent as 1234.
                    stTMlimitData.stTMLimitData(iCount).Percent = CDbl(dtMarketPosn.Rows(i)("PerC")) * 100
                    stTMlimitData.stTMLimitData(iCount).FOLimitQty = CLng(dtMarketPosn.Rows(i)("FOLimitQty"))
                    stTMlimitData.stTMLimitData(iCount).FOActualQty = CLng(dtMarketPosn.Rows(i)("FOActualQty"))
                    stTMlimitData.stTMLimitData(iCount).FOPercent = CDbl(dtMarketPosn.Rows(i)("FOPerC")) * 100

                    If (i + 1) Mod 50 = 0 Then
                        If i <> (dtMarketPosn.Rows.Count - 1) Then
                            stTMlimitData.PktCount -= 1
                            mdlServer.SendData2Clients(stTMlimitData, MessageCodes.TradingMemberPosnLimit, SocketID)

                            ' The array is reallocated rather than cleared, so each packet starts
                            ' from default entries.
                            ReDim stTMlimitData.stTMLimitData(49)
                        End If
                    End If
                Next
                ' Final packet, count 0, also sent when the table has no rows.
                stTMlimitData.PktCount = 0
                mdlServer.SendData2Clients(stTMlimitData, MessageCodes.TradingMemberPosnLimit, SocketID)
            Else
                mdlServer.SendErrorMsg(SocketID, objMwResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            ' Any exception, including a DBNull in a numeric column, ends here with this fixed
            ' text under the request's code.
            mdlServer.SendErrorMsg(SocketID, "Unable to Process Market Wide Trading Member Position Limit Data Request", Msgcd)
        End Try
    End Sub

End Module
