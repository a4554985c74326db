' Answers three report requests from socket clients: group-wise turnover, branch-wise turnover and
' client summary. Each handler turns the raw request bytes into a ClientPosnRequest and asks
' g_oBusLogic for a DataTable. It then copies the rows into fixed-size record arrays and streams
' them to the requesting socket through SendData2Clients, using a message code chosen from the
' segment string. Every batch except the last is sent when its array fills, and a final packet
' with a zero packet count always closes the stream. A failed lookup or any exception is answered
' with SendErrorMsg under the caller's MsgCd.
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary
Imports PointerStructures
Imports ClientServer.mdlCommon
Imports System.Net.Sockets

Partial Module mdlReq_xHawkEye


    ''' <summary>
    ''' Sends the group turnover rows in packets of 50 TradePosition records. With 120 rows,
    ''' Pktcount starts at ceil(120/50)=3, and the packets go out with counts 2, 1 and then 0. The
    ''' last packet holds rows 100 to 119, and its slots 20 to 49 keep their default values.
    ''' </summary>
    Public Sub ProcessGrpWiseTOver(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sSegment As String, ByVal MsgCd As MessageCodes)
        Dim oReq As ClientPosnRequest
        Dim dtRem As DataTable
        Try
            oReq = New ClientPosnRequest
            ' The fresh instance is only there to supply the Type that Bytes2Struct deserializes
            ' into, and the returned object replaces it.
            oReq = Bytes2Struct(Bytes2Process, oReq.GetType)
            ' The segment from the dispatcher overrides whatever segment came in the request
            ' bytes, after trimming.
            oReq.Segment = sSegment.Trim
            dtRem = New DataTable
            ' On success, oRetObject is expected to be a DataTable with the BranchID, BranchName,
            ' TOver, PerCen, TotalTrades and NoOfClients columns. A missing column, or a DBNull
            ' passed to CDbl, throws and ends in the generic error reply.
            Dim oFuncResp As FuncResponse = g_oBusLogic.GetGrpWiseTOver(oReq)
            If oFuncResp.bStatus Then
                Dim dtTmp As New DataTable
                dtTmp = oFuncResp.oRetObject
                Dim oSendData As New TradePositionRes
                ' Holds one packet of 50 records, indices 0 to 49, and is replaced with a new
                ' array after each send so the next batch starts from default values.
                oSendData.TradePos = New TradePosition(49) {}
                ' With zero rows this is 0, the loop is skipped, and one packet with an empty,
                ' default-filled array is still sent below.
                oSendData.Pktcount = Math.Ceiling(dtTmp.Rows.Count / 50)
                Dim IdX As Integer = 0
                With oSendData
                    For i As Integer = 0 To dtTmp.Rows.Count - 1
                        ' Maps the row number onto a slot in the current packet, so rows 0, 50 and
                        ' 100 all land in slot 0.
                        IdX = i Mod 50
                        .TradePos(IdX).Branchcode = dtTmp.Rows(i)("BranchID").ToString.Trim
                        .TradePos(IdX).BranchName = dtTmp.Rows(i)("BranchName").ToString.Trim
                        ' The turnover and the percentage travel in the TradeNo and TradePrice
                        ' fields multiplied by 100, so a turnover of 12.34 is sent as 1234. The
                        ' receiver has to divide by 100.
                        .TradePos(IdX).TradeNo = CDbl(dtTmp.Rows(i)("TOver")) * 100
                        .TradePos(IdX).TradePrice = CDbl(dtTmp.Rows(i)("PerCen")) * 100
                        ' The trade count and the client count are assigned without scaling.
                        .TradePos(IdX).TradedQty = dtTmp.Rows(i)("TotalTrades")
                        .TradePos(IdX).TotalClients = dtTmp.Rows(i)("NoOfClients")
                        ' True once a packet is full, at i = 49, 99, 149 and so on.
                        If (i + 1) Mod 50 = 0 Then
                            ' A full packet that also holds the last row is not sent here; the
                            ' send after the loop covers it. So exactly 100 rows give two packets,
                            ' not two packets plus an empty one.
                            If i <> dtTmp.Rows.Count - 1 Then
                                ' Decremented before sending, so each intermediate packet carries
                                ' the number of packets still to follow.
                                .Pktcount -= 1
                                ' The segment is compared exactly as passed, without trimming. A
                                ' value matching none of these branches sends nothing, and no
                                ' error reply goes out.
                                If sSegment = "B" Then
                                    SendData2Clients(oSendData, MessageCodes.GRPWISE_TURNOVER, SocketID)
                                ElseIf sSegment = "N" Then
                                    SendData2Clients(oSendData, MessageCodes.GRPWISE_TURNOVER_NSE, SocketID)
                                ElseIf sSegment = "C" Then
                                    SendData2Clients(oSendData, MessageCodes.GRPWISE_TURNOVER_NSE_CUR, SocketID)
                                ElseIf sSegment = "F" Then
                                    SendData2Clients(oSendData, MessageCodes.GRPWISE_TURNOVER_NSE_DER, SocketID)
                                ElseIf sSegment = "CF" Then
                                    SendData2Clients(oSendData, MessageCodes.GRPWISE_TURNOVER_NSE_CUR_DER, SocketID)
                                ElseIf sSegment = "BWMCX" Then
                                    SendData2Clients(oSendData, MessageCodes.GRPWISE_TURNOVER_MCX, SocketID)
                                End If
                                ' A new array is needed because the sent structure may still refer
                                ' to the old one.
                                .TradePos = New TradePosition(49) {}
                            End If
                        End If
                    Next

                    ' A count of zero marks the final packet of the stream, whatever the starting
                    ' count was.
                    .Pktcount = 0
                    ' The final send uses the same segment-to-message-code mapping as the
                    ' intermediate sends. Unmatched segments again produce no reply at all.
                    If sSegment = "B" Then
                        SendData2Clients(oSendData, MessageCodes.GRPWISE_TURNOVER, SocketID)
                    ElseIf sSegment = "N" Then
                        SendData2Clients(oSendData, MessageCodes.GRPWISE_TURNOVER_NSE, SocketID)
                    ElseIf sSegment = "C" Then
                        SendData2Clients(oSendData, MessageCodes.GRPWISE_TURNOVER_NSE_CUR, SocketID)
                    ElseIf sSegment = "F" Then
                        SendData2Clients(oSendData, MessageCodes.GRPWISE_TURNOVER_NSE_DER, SocketID)
                    ElseIf sSegment = "CF" Then
                        SendData2Clients(oSendData, MessageCodes.GRPWISE_TURNOVER_NSE_CUR_DER, SocketID)
                    ElseIf sSegment = "BWMCX" Then
                        SendData2Clients(oSendData, MessageCodes.GRPWISE_TURNOVER_MCX, SocketID)
                    End If
                End With
            Else
                ' A business-layer failure is reported with its own message text, under the
                ' message code the request arrived with.
                SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ' Any exception, including one raised after some packets were already sent, is logged
            ' and answered with a fixed error text.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Group Wise TurnOver Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Same 50-record packet streaming as the group handler, filled from GetBranchWiseTOver. Here
    ''' the branch code is read from the BranchCode column, and only the segments M, N and MN
    ''' produce output.
    ''' </summary>
    Public Sub ProcessBranchWiseTOver(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sSegment As String, ByVal MsgCd As MessageCodes)
        Dim oReq As ClientPosnRequest
        Dim dtRem As DataTable
        Try
            oReq = New ClientPosnRequest
            oReq = Bytes2Struct(Bytes2Process, oReq.GetType)
            oReq.Segment = sSegment.Trim
            dtRem = New DataTable
            Dim oFuncResp As FuncResponse = g_oBusLogic.GetBranchWiseTOver(oReq)
            If oFuncResp.bStatus Then
                Dim dtTmp As New DataTable
                dtTmp = oFuncResp.oRetObject
                Dim oSendData As New TradePositionRes
                oSendData.TradePos = New TradePosition(49) {}
                ' Counting works as in the group handler: 75 rows give a starting count of 2, and
                ' packets sent with counts 1 and then 0.
                oSendData.Pktcount = Math.Ceiling(dtTmp.Rows.Count / 50)
                Dim IdX As Integer = 0
                With oSendData
                    For i As Integer = 0 To dtTmp.Rows.Count - 1
                        IdX = i Mod 50
                        ' The column here is BranchCode, unlike BranchID in the group report. Both
                        ' land in the same Branchcode field.
                        .TradePos(IdX).Branchcode = dtTmp.Rows(i)("BranchCode").ToString.Trim
                        .TradePos(IdX).BranchName = dtTmp.Rows(i)("BranchName").ToString.Trim
                        .TradePos(IdX).TradeNo = CDbl(dtTmp.Rows(i)("TOver")) * 100
                        .TradePos(IdX).TradePrice = CDbl(dtTmp.Rows(i)("PerCen")) * 100
                        .TradePos(IdX).TradedQty = dtTmp.Rows(i)("TotalTrades")
                        ' NoOfClients is optional in this result set. When it is absent,
                        ' TotalClients keeps its default.
                        If dtTmp.Columns.IndexOf("NoOfClients") <> -1 Then .TradePos(IdX).TotalClients = dtTmp.Rows(i)("NoOfClients")
                        If (i + 1) Mod 50 = 0 Then
                            If i <> dtTmp.Rows.Count - 1 Then
                                .Pktcount -= 1
                                ' Segment M is sent under the group-wise MCX turnover message
                                ' code, while N and MN use branch-wise codes.
                                If sSegment = "M" Then
                                    SendData2Clients(oSendData, MessageCodes.GRPWISE_TURNOVER_MCX, SocketID)
                                ElseIf sSegment = "N" Then
                                    SendData2Clients(oSendData, MessageCodes.BRANCHWISE_TURNOVER_NSE, SocketID)
                                ElseIf sSegment = "MN" Then
                                    SendData2Clients(oSendData, MessageCodes.BRANCHWISE_TURNOVER_MCXNSE, SocketID)
                                End If
                                .TradePos = New TradePosition(49) {}
                            End If
                        End If
                    Next
                    ' Marks the closing packet, which carries rows from the last partial or full
                    ' batch.
                    .Pktcount = 0
                    If sSegment = "M" Then
                        SendData2Clients(oSendData, MessageCodes.GRPWISE_TURNOVER_MCX, SocketID)
                    ElseIf sSegment = "N" Then
                        SendData2Clients(oSendData, MessageCodes.BRANCHWISE_TURNOVER_NSE, SocketID)
                    ElseIf sSegment = "MN" Then
                        SendData2Clients(oSendData, MessageCodes.BRANCHWISE_TURNOVER_MCXNSE, SocketID)
                    End If
                End With
            Else
                SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Branch Wise  TurnOver Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Streams client summary rows in packets of 60 stClientSummaryData records. Unlike the
    ''' turnover handlers, it does not copy sSegment into the request, and it passes
    ''' gblVar.ClientType to the business layer. The packet count is decremented after each send, so
    ''' 130 rows start at 3 and go out with counts 3, 2 and then 0.
    ''' </summary>
    Public Sub ProcessClientSummaryRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sSegment As String, ByVal MsgCd As MessageCodes)
        Dim oReq As ClientPosnRequest
        Dim dtRem As DataTable
        Try
            oReq = New ClientPosnRequest
            ' The request segment is left as it was deserialized. sSegment only selects which
            ' columns to read and which message code to use.
            oReq = Bytes2Struct(Bytes2Process, oReq.GetType)
            dtRem = New DataTable
            ' The business layer receives the global client type, which also decides below whether
            ' the LAB-only columns are read.
            Dim oFuncResp As FuncResponse = g_oBusLogic.GetClientSummary(oReq, gblVar.ClientType)

            If oFuncResp.bStatus Then
                Dim dtTmp As New DataTable
                dtTmp = oFuncResp.oRetObject
                Dim oSendData As New stClSummaryDataResponse
                ' Sizes the packet to 60 records, indices 0 to 59.
                ReDim oSendData.stSummData(59)
                ' For example, 61 rows give 2: one full packet and a final packet holding one
                ' record.
                oSendData.PktCount = Math.Ceiling(dtTmp.Rows.Count / 60)
                Dim idX As Integer = 0
                With oSendData
                    For i As Integer = 0 To dtTmp.Rows.Count - 1
                        idX = i Mod 60
                        .stSummData(idX).BranchID = dtTmp.Rows(i)("BranchId").ToString.Trim
                        .stSummData(idX).BranchName = dtTmp.Rows(i)("BranchName").ToString.Trim
                        .stSummData(idX).ClientCode = dtTmp.Rows(i)("ClientCode").ToString.Trim
                        .stSummData(idX).ClientName = dtTmp.Rows(i)("ClientName").ToString.Trim
                        ' Every monetary and percentage column in this block is required and is
                        ' multiplied by 100. A value of -5.5 is therefore sent as -550.
                        .stSummData(idX).BuyValue = CDbl(dtTmp.Rows(i)("BuyAmt")) * 100
                        .stSummData(idX).SellValue = CDbl(dtTmp.Rows(i)("SellAmt")) * 100
                        .stSummData(idX).LedgerBal = CDbl(dtTmp.Rows(i)("LedgerBal")) * 100
                        .stSummData(idX).Holding = CDbl(dtTmp.Rows(i)("Holding")) * 100
                        .stSummData(idX).ProfitLoss = CDbl(dtTmp.Rows(i)("ProfitLoss")) * 100
                        .stSummData(idX).NetTurnOver = CDbl(dtTmp.Rows(i)("NetAmt")) * 100
                        .stSummData(idX).TotalTurnOver = CDbl(dtTmp.Rows(i)("TurnOver")) * 100
                        .stSummData(idX).NetLedger = CDbl(dtTmp.Rows(i)("NetLedger")) * 100
                        .stSummData(idX).NetSummPerc = CDbl(dtTmp.Rows(i)("NetSummPerc")) * 100
                        .stSummData(idX).SPAN = CDbl(dtTmp.Rows(i)("SPAN")) * 100
                        .stSummData(idX).Exposure = CDbl(dtTmp.Rows(i)("Exposure")) * 100
                        .stSummData(idX).FNOGrossExpo = CDbl(dtTmp.Rows(i)("FNOGrossExpo")) * 100

                        ' Columns from here on are read only if the result set contains them, so
                        ' different queries can return different column sets. Absent fields keep
                        ' their default values.
                        If dtTmp.Columns.IndexOf("AHCMargin") <> -1 Then .stSummData(idX).AHCMargin = CDbl(dtTmp.Rows(i)("AHCMargin")) * 100
                        If dtTmp.Columns.IndexOf("AHCMarginPerc") <> -1 Then .stSummData(idX).AHCMarginPerc = CDbl(dtTmp.Rows(i)("AHCMarginPerc")) * 100
                        If dtTmp.Columns.IndexOf("BHCMargin") <> -1 Then .stSummData(idX).BHCMargin = CDbl(dtTmp.Rows(i)("BHCMargin")) * 100
                        If dtTmp.Columns.IndexOf("BHCMarginPerc") <> -1 Then .stSummData(idX).BHCMarginPerc = CDbl(dtTmp.Rows(i)("BHCMarginPerc")) * 100
                        If dtTmp.Columns.IndexOf("AHCMarginPercNew") <> -1 Then .stSummData(idX).AHCMarginPercNew = CDbl(dtTmp.Rows(i)("AHCMarginPercNew")) * 100
                        If dtTmp.Columns.IndexOf("BHCMarginPercNew") <> -1 Then .stSummData(idX).BHCMarginPercNew = CDbl(dtTmp.Rows(i)("BHCMarginPercNew")) * 100

                        If dtTmp.Columns.IndexOf("Risk Coverage %") <> -1 Then .stSummData(idX).RiskCoverageperc = CDbl(dtTmp.Rows(i)("Risk Coverage %")) * 100
                        ' These MTM, holding and mezzanine fields are copied without the factor of
                        ' 100, unlike the scaled fields around them.
                        If dtTmp.Columns.IndexOf("CashHoldingMTM") <> -1 Then .stSummData(idX).CashHoldingMTM = dtTmp.Rows(i)("CashHoldingMTM")
                        If dtTmp.Columns.IndexOf("CashIntradayMTM") <> -1 Then .stSummData(idX).CashIntradayMTM = dtTmp.Rows(i)("CashIntradayMTM")
                        If dtTmp.Columns.IndexOf("AtoEBHC") <> -1 Then .stSummData(idX).AtoEBHC = dtTmp.Rows(i)("AtoEBHC")
                        If dtTmp.Columns.IndexOf("FtoHBHC") <> -1 Then .stSummData(idX).FtoHBHC = dtTmp.Rows(i)("FtoHBHC")
                        If dtTmp.Columns.IndexOf("ZBHC") <> -1 Then .stSummData(idX).ZBHC = dtTmp.Rows(i)("ZBHC")
                        If dtTmp.Columns.IndexOf("MezzaninePer") <> -1 Then .stSummData(idX).MezzaninePer = dtTmp.Rows(i)("MezzaninePer")
                        If dtTmp.Columns.IndexOf("BodHolding") <> -1 Then .stSummData(idX).BodHolding = CDbl(dtTmp.Rows(i)("BodHolding")) * 100
                        If dtTmp.Columns.IndexOf("ShortSell") <> -1 Then .stSummData(idX).ShortSell = CDbl(dtTmp.Rows(i)("ShortSell")) * 100
                        If dtTmp.Columns.IndexOf("MTM") <> -1 Then .stSummData(idX).MTM = CDbl(dtTmp.Rows(i)("MTM")) * 100
                        If dtTmp.Columns.IndexOf("CFS") <> -1 Then .stSummData(idX).CFS = CDbl(dtTmp.Rows(i)("CFS")) * 100
                        If dtTmp.Columns.IndexOf("OptionPremium") <> -1 Then .stSummData(idX).OptionPremium = CDbl(dtTmp.Rows(i)("OptionPremium")) * 100
                        If dtTmp.Columns.IndexOf("CollAHC") <> -1 Then .stSummData(idX).CollateralValueAHC = CDbl(dtTmp.Rows(i)("CollAHC")) * 100
                        If dtTmp.Columns.IndexOf("Remarks") <> -1 Then .stSummData(idX).Remarks = dtTmp.Rows(i)("Remarks")
                        ' CoveredUnCovered is read without a column check, so it must exist
                        ' whenever the segment is NB and the client type is VEN.
                        If sSegment = "NB" AndAlso gblVar.ClientType = "VEN" Then .stSummData(idX).CoveredUnCovered = CDbl(dtTmp.Rows(i)("CoveredUnCovered")) * 100
                        ' For CFN, RM, Region and Product are required columns, while the four
                        ' shortfall and MTM figures are optional.
                        If sSegment = "CFN" Then
                            .stSummData(idX).RM = dtTmp.Rows(i)("RM").ToString.Trim
                            .stSummData(idX).Region = dtTmp.Rows(i)("Region").ToString.Trim
                            .stSummData(idX).Product = dtTmp.Rows(i)("Product").ToString.Trim
                            If dtTmp.Columns.IndexOf("OP") <> -1 Then .stSummData(idX).OP = CDbl(dtTmp.Rows(i)("OP")) * 100
                            If dtTmp.Columns.IndexOf("ShortFall") <> -1 Then .stSummData(idX).Shortfall = CDbl(dtTmp.Rows(i)("ShortFall")) * 100
                            If dtTmp.Columns.IndexOf("SpanShortfall") <> -1 Then .stSummData(idX).SpanShortfall = CDbl(dtTmp.Rows(i)("SpanShortfall")) * 100
                            If dtTmp.Columns.IndexOf("LedgerMTM") <> -1 Then .stSummData(idX).LedgerMTM = CDbl(dtTmp.Rows(i)("LedgerMTM")) * 100
                        End If
                        ' LAB client types require the ColLedBal, BenHolding and StkInTransit
                        ' columns. If one is missing, the request throws and gets the generic
                        ' error reply.
                        If gblVar.ClientType = "LAB" Then
                            .stSummData(idX).ColLedBal = CDbl(dtTmp.Rows(i)("ColLedBal")) * 100
                            .stSummData(idX).BenHolding = CDbl(dtTmp.Rows(i)("BenHolding")) * 100
                            .stSummData(idX).StockInTransit = CDbl(dtTmp.Rows(i)("StkInTransit")) * 100
                        End If
                        ' True at i = 59, 119 and so on. A packet that ends on the last row is
                        ' left for the send after the loop.
                        If (i + 1) Mod 60 = 0 Then
                            If i <> dtTmp.Rows.Count - 1 Then
                                If sSegment = "B" Then
                                    SendData2Clients(oSendData, MessageCodes.CLIENT_SUMMARY, SocketID)
                                ElseIf sSegment = "N" Then
                                    SendData2Clients(oSendData, MessageCodes.CLIENTSUMM_NSE, SocketID)
                                ElseIf sSegment = "NB" Then
                                    SendData2Clients(oSendData, MessageCodes.CLIENTSUMM_NSEB, SocketID)
                                ElseIf sSegment = "F" Then
                                    SendData2Clients(oSendData, MessageCodes.CLIENTSUMM_NSE_DER, SocketID)
                                ElseIf sSegment = "CF" Then
                                    SendData2Clients(oSendData, MessageCodes.CLIENTSUMM_NSE_CUR_DER, SocketID)
                                ElseIf sSegment = "CFN" Then
                                    SendData2Clients(oSendData, MessageCodes.CLISUMM_NSE_CUR_DER_NEW, SocketID)
                                End If
                                ' A new array for the next batch, so records from the previous
                                ' packet do not carry over into unused slots.
                                .stSummData = New stClientSummaryData(59) {}
                                ' Decremented after the send, so the first packet carries the full
                                ' starting count.
                                .PktCount -= 1
                            End If
                        End If
                    Next
                    ' A count of zero tells the receiver that this is the last packet. Segments
                    ' outside the six handled values send nothing.
                    .PktCount = 0
                    If sSegment = "B" Then
                        SendData2Clients(oSendData, MessageCodes.CLIENT_SUMMARY, SocketID)
                    ElseIf sSegment = "N" Then
                        SendData2Clients(oSendData, MessageCodes.CLIENTSUMM_NSE, SocketID)
                    ElseIf sSegment = "NB" Then
                        SendData2Clients(oSendData, MessageCodes.CLIENTSUMM_NSEB, SocketID)
                    ElseIf sSegment = "F" Then
                        SendData2Clients(oSendData, MessageCodes.CLIENTSUMM_NSE_DER, SocketID)
                    ElseIf sSegment = "CF" Then
                        SendData2Clients(oSendData, MessageCodes.CLIENTSUMM_NSE_CUR_DER, SocketID)
                    ElseIf sSegment = "CFN" Then
                        SendData2Clients(oSendData, MessageCodes.CLISUMM_NSE_CUR_DER_NEW, SocketID)
                    End If
                End With
            Else
                ' The business layer's message is passed straight back to the client.
                SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ' Packets already sent before the exception stay sent, and the client then receives
            ' this fixed error text.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process Client Summary Request", MsgCd)
        End Try
    End Sub

End Module
