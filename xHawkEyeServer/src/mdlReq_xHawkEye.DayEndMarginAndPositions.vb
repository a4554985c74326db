' Answers three kinds of client request over a socket: a day-end margin report, trade or turnover
' totals per segment, and client positions. Each handler gets a DataTable from g_oBusLogic, copies
' its rows into a fixed-size array inside a response structure, and calls
' mdlServer.SendData2Clients each time that array fills. Pktcount counts down as packets go out,
' and the closing packet carries 0, so the client can keep reading until it sees 0. A failed
' business call, or any exception raised while converting rows, ends in mdlServer.SendErrorMsg
' using the request's own message code.
Option Explicit On
Option Strict On
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports xHawkEyeDataLayer
Imports ClientServer.mdlCommon
Imports ClientServer.mdlFunctions
Imports xHawkEyeStructures
Imports PointerStructures
Partial Module mdlReq_xHawkEye
    '    Purpose     :   This procedure will Process the "DEM" i.e Day End MarginReport Request.
    Public Sub ProcessDayEndMgnReportRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        ' Rows are converted with CDbl and similar casts, which throw on DBNull. One null value
        ' therefore sends the whole request to the Catch. Any packets already sent stay sent.
        Try


            ' The new instance only supplies the target type to Bytes2Struct. The deserialized
            ' request then replaces it.
            Dim oSummaryReq As mdlStructures.ClientReq = New mdlStructures.ClientReq
            oSummaryReq = CType(ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, oSummaryReq.GetType), mdlStructures.ClientReq)
            Dim oResponse As FuncResponse = g_oBusLogic.GetDEMReport(oSummaryReq)

            If oResponse.bStatus Then

                Dim dt As New DataTable
                dt = CType(oResponse.oRetObject, DataTable)
                Dim oRes As New mdlStructures.SummaryReportResponse
                oRes.SummaryData = New mdlStructures.SummaryData(149) {}
                ' This is the total number of packets, rounded up. For example, 320 rows gives
                ' Ceiling(2.13) = 3, and the packets go out with Pktcount 2, 1 and 0. For 300 rows
                ' it is 2, and the packets carry 1 and 0.
                oRes.Pktcount = CInt(Math.Ceiling(dt.Rows.Count / 150))
                For k = 0 To dt.Rows.Count - 1
                    ' Slot within the current 150-entry packet. Row 150 goes back to slot 0 of a
                    ' fresh array.
                    Dim jk As Integer = k Mod 150
                    With oRes.SummaryData(jk)

                        .BrCode = dt.Rows(k)("BranchCode").ToString
                        .ClientCode = dt.Rows(k)("ClientCode").ToString
                        .MACode = dt.Rows(k)("MACode").ToString
                        .MAName = dt.Rows(k)("MAName").ToString
                        .ProductCode = dt.Rows(k)("ProductCode").ToString
                        .RMName = dt.Rows(k)("RMName").ToString
                        ' Money columns are scaled by 100 and rounded to a whole Long. A ledger
                        ' balance of 1234.56 is sent as 123456, and the client must divide by 100.
                        .LedgerBal = CLng(CDbl(dt.Rows(k)("LedBal")) * 100)
                        .FNOPosition = CLng(CDbl(dt.Rows(k)("FNO")) * 100)
                        .FNOMTM = CLng(CDbl(dt.Rows(k)("FNOMTM")) * 100)
                        .ShortSell = CLng(CDbl(dt.Rows(k)("Short")) * 100)
                        .GrossMargin = CLng(CDbl(dt.Rows(k)("GrossMargin")) * 100)
                        .ACat = CLng(CDbl(dt.Rows(k)("ACat")) * 100)
                        .ACatAH = CLng(CDbl(dt.Rows(k)("ACatAHC")) * 100)
                        .NetMargin = CLng(CDbl(dt.Rows(k)("NetMargin")) * 100)
                        .ZCat = CLng(CDbl(dt.Rows(k)("ZCat")) * 100)
                        .VCat = CLng(CDbl(dt.Rows(k)("XCat")) * 100)
                        .ChequesRecd = CLng(CDbl(dt.Rows(k)("Cheques")) * 100)
                        .LiquidatedValue = CLng(CDbl(dt.Rows(k)("LiquidateValue")) * 100)

                        ' These four values are read through mdlCommon.getDecDataIFColExists
                        ' rather than by indexing the row directly. They are scaled by 100 like
                        ' the columns above.
                        .DPA = Convert.ToInt64(mdlCommon.getDecDataIFColExists(dt.Rows(k), "DPCallerenA") * 100)
                        .DPZ = Convert.ToInt64(mdlCommon.getDecDataIFColExists(dt.Rows(k), "DPCallerenZ") * 100)
                        .DPGlobeA = Convert.ToInt64(mdlCommon.getDecDataIFColExists(dt.Rows(k), "DPGlobeA") * 100)
                        .DPGlobeZ = Convert.ToInt64(mdlCommon.getDecDataIFColExists(dt.Rows(k), "DPGlobeZ") * 100)
                    End With

                    ' A full packet is sent here only when more rows follow. When the table ends
                    ' exactly on a 150 boundary, that last full array is left for the closing send
                    ' below, so it goes out with Pktcount 0.
                    If (k + 1) Mod 150 = 0 Then
                        If k <> dt.Rows.Count - 1 Then
                            oRes.Pktcount = oRes.Pktcount - 1
                            mdlServer.SendData2Clients(oRes, mdlStructures.MessageCodes._SUMMARYDATAEOD, SocketID)
                            ' A fresh array is needed so the next packet starts empty. Otherwise a
                            ' short final packet would still carry rows from the previous one in
                            ' its unused slots.
                            oRes.SummaryData = New mdlStructures.SummaryData(149) {}
                        End If
                    End If

                Next
                ' The closing packet is always sent, even for an empty table. In that case it
                ' holds 150 default entries and Pktcount 0, which tells the client nothing more
                ' follows.
                oRes.Pktcount = 0
                mdlServer.SendData2Clients(oRes, mdlStructures.MessageCodes._SUMMARYDATAEOD, SocketID)

            Else

                ' The caller's message code is used only for error replies. Successful data always
                ' goes out as _SUMMARYDATAEOD.
                mdlServer.SendErrorMsg(SocketID, oResponse.Msg, Msgcd)

            End If
        Catch ex As Exception
            ErrorLog(ex)
            mdlServer.SendErrorMsg(SocketID, "Failed to Process 'ProcessDayEndMgnReportRequest'", Msgcd)
        End Try
    End Sub

    ' This function will process the TotalTrades Data Request.
    Public Sub ProcessTotalTrades(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal [Type] As Short, ByVal MsgCd As mdlStructures.MessageCodes)
        Try
            ' Type chooses both the query and the reply code. The value 1 is answered as
            ' TotalTrades, and any other value as TotalTurnover.
            Dim oResponse As FuncResponse = g_oBusLogic.GetTotalTrades([Type])
            If oResponse.bStatus = True Then
                Dim dt As New DataTable
                dt = CType(oResponse.oRetObject, DataTable)
                Dim TradePosRes As New mdlStructures.TradePositionRes
                TradePosRes.TradePos = New mdlStructures.TradePosition(49) {}
                ' Same scheme as the margin report, but with 50 rows per packet. For example, 120
                ' rows gives 3 packets, sent with Pktcount 2, 1 and 0.
                TradePosRes.Pktcount = CInt(Math.Ceiling(dt.Rows.Count / 50))
                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim intIndex As Integer = i Mod 50
                    ' Each row holds the Segment name in ScripCode and the total, scaled by 100,
                    ' in TradePrice.
                    TradePosRes.TradePos(intIndex).ScripCode = dt.Rows(i)("Segment").ToString
                    TradePosRes.TradePos(intIndex).TradePrice = CLng(CDbl(dt.Rows(i)("Total")) * 100)
                    ' A full 50-row packet is sent only if rows remain. The last batch is always
                    ' left for the Pktcount 0 send after the loop.
                    If (i + 1) Mod 50 = 0 Then
                        If i <> dt.Rows.Count - 1 Then
                            TradePosRes.Pktcount = TradePosRes.Pktcount - 1
                            If [Type] = 1 Then
                                mdlServer.SendData2Clients(TradePosRes, mdlStructures.MessageCodes.TotalTrades, SocketID)
                                TradePosRes.TradePos = New mdlStructures.TradePosition(49) {}
                            Else
                                mdlServer.SendData2Clients(TradePosRes, mdlStructures.MessageCodes.TotalTurnover, SocketID)
                                TradePosRes.TradePos = New mdlStructures.TradePosition(49) {}
                            End If
                        End If
                    End If
                Next
                ' The last packet is sent with the same Type-based code as the intermediate ones,
                ' so the client receives the whole series under one code.
                TradePosRes.Pktcount = 0
                If [Type] = 1 Then
                    mdlServer.SendData2Clients(TradePosRes, mdlStructures.MessageCodes.TotalTrades, SocketID)
                Else
                    mdlServer.SendData2Clients(TradePosRes, mdlStructures.MessageCodes.TotalTurnover, SocketID)
                End If
            Else
                mdlServer.SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            mdlServer.SendErrorMsg(SocketID, "Unable to Process scrip cash TurnOver Request", MsgCd)
        End Try
    End Sub

    Public Sub ProcessNewClientPositionDataRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim oClientPosDataResponse As New FuncResponse

        Try

            Dim oDayTradeDataResponse As New mdlStructures.stClientPositionDataResponse
            Dim oPosDataReq As mdlStructures.ClientPositionDataRequest = New mdlStructures.ClientPositionDataRequest
            oPosDataReq = CType(ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, oPosDataReq.GetType), mdlStructures.ClientPositionDataRequest)
            ' The trimmed Segment is saved before the business call and written back after it.
            ' This ensures the comparisons with "CF", "C" and "F" below see the trimmed value,
            ' whatever the request held before.
            Dim stSegmentforDT As String = ""
            stSegmentforDT = oPosDataReq.Segment.Trim
            oClientPosDataResponse = g_oBusLogic.GetClientPositionData(oPosDataReq)
            oPosDataReq.Segment = stSegmentforDT.Trim
            If oClientPosDataResponse.bStatus Then

                Dim dt As DataTable = CType(oClientPosDataResponse.oRetObject, DataTable)
                oDayTradeDataResponse.stClPosnData = New mdlStructures.stClientPositionData(149) {}

                ' Only beginning-of-day requests (IsBod = 1) pass the socket, client code and
                ' message code to AddSocket2Coll with g_slClientsForSummary. This happens before
                ' any row is read.
                If oPosDataReq.IsBod = 1 Then

                    AddSocket2Coll(g_slClientsForSummary, oPosDataReq.ClientCode, SocketID, MsgCd)
                End If
                ' 150 rows per packet. For example, 151 rows gives 2 packets, sent with Pktcount 1
                ' and 0; the second holds a single row.
                oDayTradeDataResponse.Pktcount = CInt(Math.Ceiling(dt.Rows.Count / 150))
                For k = 0 To dt.Rows.Count - 1
                    Dim jk As Integer = k Mod 150
                    With oDayTradeDataResponse.stClPosnData(jk)
                        ' Required columns use CStr, CInt, CLng and CSng directly, so a missing
                        ' column or a DBNull value ends in the error reply.
                        .BranchCode = CStr(dt.Rows(k)("BranchID"))
                        .ClientCode = CStr(dt.Rows(k)("ClientCode"))
                        .Category = CStr(dt.Rows(k)("Category"))
                        .BSEScripCode = CStr(dt.Rows(k)("ScripCode"))
                        .AZCat = CStr(dt.Rows(k)("AZCat"))
                        ' The token number is not taken from the data; it is always sent as 0.
                        .TokenNo = 0
                        .NSEScripCode = CStr(dt.Rows(k)("ScripCodeNSE"))
                        .Exchange = mdlCommon.getStrDataIFColExists(dt.Rows(k), "Exchange")
                        .SymbolSeries = CStr(dt.Rows(k)("SymbolSeries"))
                        ' Series is optional. When the column is absent, the field keeps its
                        ' default.
                        If dt.Columns.IndexOf("Series") <> -1 Then
                            .Series = CStr(dt.Rows(k)("Series"))
                        End If
                        .BOD = CInt(dt.Rows(k)("BOD"))
                        .Rate = CSng(dt.Rows(k)("Rate"))
                        .BODValue = CSng(dt.Rows(k)("BODValue"))
                        .BuyQty = CLng(dt.Rows(k)("BuyQty"))
                        .BuyAvgRate = CSng(dt.Rows(k)("BuyAvgRate"))
                        .BuyValue = CSng(dt.Rows(k)("BuyValue"))
                        .SellQty = CLng(dt.Rows(k)("SellQty"))
                        .SellAvgRate = CSng(dt.Rows(k)("SellAvgRate"))
                        .SellValue = CSng(dt.Rows(k)("SellValue"))
                        .LastRate = CSng(dt.Rows(k)("LastRate"))
                        .NetValue = CSng(dt.Rows(k)("NetValue"))

                        ' Margins, expiry, strike price, client name and day net quantity are
                        ' filled only when the table has a SpanMgn column. A null margin or null
                        ' day net quantity becomes 0.
                        If dt.Rows(k).Table.Columns.IndexOf("SpanMgn") <> -1 Then
                            If dt.Rows(k)("SPANMgn") Is DBNull.Value Then
                                .SPANMgn = 0
                            Else
                                .SPANMgn = CSng(dt.Rows(k)("SPANMgn"))
                            End If

                            If dt.Rows(k)("ExposureMgn") Is DBNull.Value Then
                                .ExposureMgn = 0.0
                            Else
                                .ExposureMgn = CSng(dt.Rows(k)("ExposureMgn"))
                            End If
                            ' Expiry is set only when the value parses as a date. It is converted
                            ' with D2N; otherwise it keeps its default.
                            If dt.Rows(k).Table.Columns.IndexOf("Expiry") <> -1 AndAlso IsDate(dt.Rows(k)("Expiry")) Then
                                .Expiry = D2N(CDate(dt.Rows(k)("Expiry")))
                            End If
                            ' The strike price arrives in hundredths and is scaled down here, the
                            ' opposite of the ×100 used elsewhere. For example, 250050 becomes
                            ' 2500.5.
                            .StrikePrice = CSng(mdlCommon.getNumDataIFColExistsDBL(dt.Rows(k), "StrikePrice") / 100)

                            If dt.Rows(k).Table.Columns.IndexOf("ClientName") <> -1 Then
                                .ClientName = CStr(dt.Rows(k)("ClientName"))
                            End If
                            If dt.Rows(k).Table.Columns.IndexOf("DayNetQty") <> -1 Then
                                If dt.Rows(k)("DayNetQty") Is DBNull.Value Then
                                    .DayNetQty = 0
                                Else
                                    .DayNetQty = CInt(dt.Rows(k)("DayNetQty"))
                                End If
                            End If
                        End If
                    End With
                    ' A full packet is sent mid-loop only when rows remain, leaving the last batch
                    ' for the closing Pktcount 0 send.
                    If (k + 1) Mod 150 = 0 Then
                        If k <> dt.Rows.Count - 1 Then
                            oDayTradeDataResponse.Pktcount = oDayTradeDataResponse.Pktcount - 1
                            ' The reply code depends on both IsBod and Segment. IsBod 1 selects
                            ' the RES codes and IsBod 0 the EOD codes, while CF, C and F select
                            ' the day-trade, cash or common F variant. Any other combination sends
                            ' nothing for this packet.
                            If oPosDataReq.IsBod = 1 Then
                                If oPosDataReq.Segment = "CF" Then
                                    mdlServer.SendData2Clients(oDayTradeDataResponse, mdlStructures.MessageCodes._NEWCLIENTDAYTRADEDATARES, SocketID)
                                ElseIf oPosDataReq.Segment = "C" Then
                                    mdlServer.SendData2Clients(oDayTradeDataResponse, mdlStructures.MessageCodes._NEWCLIENTCASHPOSNDATARES, SocketID)
                                ElseIf oPosDataReq.Segment = "F" Then
                                    mdlServer.SendData2Clients(oDayTradeDataResponse, mdlStructures.MessageCodes._NEWCLIENTCOMMONPOSNFDATARES, SocketID)
                                End If
                            ElseIf oPosDataReq.IsBod = 0 Then
                                If oPosDataReq.Segment = "CF" Then
                                    mdlServer.SendData2Clients(oDayTradeDataResponse, mdlStructures.MessageCodes._NEWCLIENTDAYTRADEDATAEOD, SocketID)
                                ElseIf oPosDataReq.Segment = "C" Then
                                    mdlServer.SendData2Clients(oDayTradeDataResponse, mdlStructures.MessageCodes._NEWCLIENTCASHPOSNDATAEOD, SocketID)
                                ElseIf oPosDataReq.Segment = "F" Then
                                    mdlServer.SendData2Clients(oDayTradeDataResponse, mdlStructures.MessageCodes._NEWCLIENTCOMMONPOSNFDATAEOD, SocketID)
                                End If
                            End If

                            oDayTradeDataResponse.stClPosnData = New mdlStructures.stClientPositionData(149) {}
                        End If
                    End If

                Next
                ' The closing packet follows the same IsBod and Segment selection. If no
                ' combination matches, the client gets neither data nor an end marker.
                oDayTradeDataResponse.Pktcount = 0

                If oPosDataReq.IsBod = 1 Then
                    If oPosDataReq.Segment = "CF" Then
                        mdlServer.SendData2Clients(oDayTradeDataResponse, mdlStructures.MessageCodes._NEWCLIENTDAYTRADEDATARES, SocketID)
                    ElseIf oPosDataReq.Segment = "C" Then
                        mdlServer.SendData2Clients(oDayTradeDataResponse, mdlStructures.MessageCodes._NEWCLIENTCASHPOSNDATARES, SocketID)
                    ElseIf oPosDataReq.Segment = "F" Then
                        mdlServer.SendData2Clients(oDayTradeDataResponse, mdlStructures.MessageCodes._NEWCLIENTCOMMONPOSNFDATARES, SocketID)
                    End If
                ElseIf oPosDataReq.IsBod = 0 Then
                    If oPosDataReq.Segment = "CF" Then
                        mdlServer.SendData2Clients(oDayTradeDataResponse, mdlStructures.MessageCodes._NEWCLIENTDAYTRADEDATAEOD, SocketID)
                    ElseIf oPosDataReq.Segment = "C" Then
                        mdlServer.SendData2Clients(oDayTradeDataResponse, mdlStructures.MessageCodes._NEWCLIENTCASHPOSNDATAEOD, SocketID)
                    ElseIf oPosDataReq.Segment = "F" Then
                        mdlServer.SendData2Clients(oDayTradeDataResponse, mdlStructures.MessageCodes._NEWCLIENTCOMMONPOSNFDATAEOD, SocketID)
                    End If
                End If

            Else
                mdlServer.SendErrorMsg(SocketID, oClientPosDataResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ' The full exception is logged on the server before the client is told the request
            ' failed.
            ErrorLog(ex)
            ' The error reply carries a fixed text rather than the business response's message.
            mdlServer.SendErrorMsg(SocketID, "Unable to Process Client Position Data Request", MsgCd)
        End Try
    End Sub

End Module
