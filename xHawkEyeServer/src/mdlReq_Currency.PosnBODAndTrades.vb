' Serves currency-segment requests for beginning-of-day client positions and for customer trades,
' on an NSE-SX path and a BSE-SX path. Each handler decodes the raw request bytes with
' Bytes2Struct and asks g_oBusLogic for a DataTable. It then streams the rows back on SocketID in
' fixed-size packets whose Pktcount counts down, so the last packet sent carries 0. Position
' replies hold up to 150 rows per packet and trade replies up to 50. A failed business response
' returns its Msg under the incoming message code, and any exception is logged and answered with a
' fixed error text under that same code.
Imports ClassLibrary.mdlStructure
Imports ClassLibrary.mdlCommon
Imports ClientServer.mdlCommon
Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeStructures

Partial Module mdlReq_Currency

#Region ""

    ''' <summary>
    ''' Answers a single-client BSE-SX BOD position request with
    ''' FO_DUMMY_BSE_CURR_CLIENT_POSN_RES_WITH_BOD packets, and records the request in the server
    ''' grid.
    ''' </summary>
    Public Sub ProcessBSESXClPosnBODNewRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Try
            Dim objClntPosnRequest As New ClientPositionDataRequest
            Dim objResp As FuncResponse = Nothing

            objClntPosnRequest = Bytes2Struct(Bytes2Process, objClntPosnRequest.GetType)
            objResp = g_oBusLogic.GetBSECurrencyClPosnBod(objClntPosnRequest)
            ' Runs before the status check, so the request shows in the grid even when the lookup
            ' fails.
            UpdateGrid(SocketID, "BSE-SX BOD Posn Req For " & objClntPosnRequest.ClientCode.Trim, "", "", "")
            If objResp.bStatus = True Then
                Dim objClientDtls As New stClientDetails
                objClientDtls = objResp.oRetObject
                Dim isPacketAdded As Boolean = False
                Dim objCurrClnPosn As New stCurrencyClientPositionResponse
                ' Number of 150-row packets, rounded up: 320 rows gives 3 and 300 rows gives 2.
                ' This value is only a starting point, because it is decremented before every
                ' send.
                Dim iPacketCount As Integer = Math.Ceiling(objClientDtls.dtClientData.Rows.Count / 150)
                objCurrClnPosn.Pktcount = iPacketCount
                ' The array has slots 0 to 149, which is 150 rows per packet. icnt is the next
                ' free slot.
                ReDim objCurrClnPosn.stCurrClPosnData(149)
                Dim dt As DataTable = objClientDtls.dtClientData
                Dim icnt As Integer = 0
                For i = 0 To dt.Rows.Count - 1
                    ' The 150th row of a packet is written into slot 149 here, and the full packet
                    ' is sent at once. With 320 rows, row 149 goes out with Pktcount 2 and row 299
                    ' goes out with Pktcount 1. Rows 300 to 319 then fill slots 0 to 19 and are
                    ' left for the final send.
                    If icnt = 149 Then
                        isPacketAdded = False
                        ' The count is decremented before sending, so the packets count down and
                        ' the client can tell when the last one has arrived.
                        iPacketCount = iPacketCount - 1
                        objCurrClnPosn.Pktcount = iPacketCount
                        ConvertDtSttoStructNSECurr(objCurrClnPosn, dt.Rows.Item(i), icnt, False)
                        SendData2Clients(objCurrClnPosn, mdlStructures.MessageCodes.FO_DUMMY_BSE_CURR_CLIENT_POSN_RES_WITH_BOD, SocketID)
                        ' A fresh array keeps rows from the previous packet out of the next one.
                        ' Slots a partial packet never fills stay at their default values.
                        ReDim objCurrClnPosn.stCurrClPosnData(149)
                        icnt = 0
                    Else
                        isPacketAdded = True
                        ConvertDtSttoStructNSECurr(objCurrClnPosn, dt.Rows.Item(i), icnt, False)
                        icnt = icnt + 1
                    End If
                Next
                ' isPacketAdded is true only when rows were added after the last full send. With
                ' exactly 300 rows, row 299 already went out with Pktcount 0, so nothing more is
                ' sent. With zero rows the loop never runs and no reply is sent at all.
                If isPacketAdded Then
                    iPacketCount = iPacketCount - 1
                    objCurrClnPosn.Pktcount = iPacketCount
                    SendData2Clients(objCurrClnPosn, mdlStructures.MessageCodes.FO_DUMMY_BSE_CURR_CLIENT_POSN_RES_WITH_BOD, SocketID)
                End If
            Else
                ' The business layer's own message goes back under the request's message code, not
                ' under the reply code.
                SendErrorMsg(SocketID, objResp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Any exception is logged, and the socket gets a fixed error text, so a failure never
            ' leaves the client without a reply.
            mdlServer.SendErrorMsg(SocketID, "Unable to Process BSE-SX Client Position With BOD Request", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Returns BOD positions for all clients in the given segment as CU_ALL_CLIENT_POSN_BOD
    ''' packets. The packing and countdown are the same as in the single-client BSE-SX handler, but
    ''' no grid entry is written.
    ''' </summary>
    Public Sub ProcessCUAllClientBODPosnRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal msgcd As mdlStructures.MessageCodes)
        Try
            Dim objClntPosnRequest As New ClientPosnRequest
            Dim objResp As FuncResponse = Nothing

            objClntPosnRequest = Bytes2Struct(Bytes2Process, objClntPosnRequest.GetType)
            ' The segment passed by the caller replaces whatever segment the request bytes
            ' carried.
            objClntPosnRequest.Segment = segment.Trim
            objResp = g_oBusLogic.GetCurrencyClPosnBod(objClntPosnRequest)

            If objResp.bStatus = True Then
                Dim objClientDtls As New stClientDetails
                objClientDtls = objResp.oRetObject
                Dim isPacketAdded As Boolean = False
                Dim objCurrClnPosn As New stCurrencyClientPositionResponse
                Dim iPacketCount As Integer = Math.Ceiling(objClientDtls.dtClientData.Rows.Count / 150)
                objCurrClnPosn.Pktcount = iPacketCount
                ReDim objCurrClnPosn.stCurrClPosnData(149)
                Dim dt As DataTable = objClientDtls.dtClientData
                Dim icnt As Integer = 0
                For i = 0 To dt.Rows.Count - 1
                    ' Slot 149 completes a 150-row packet, which is sent immediately with its
                    ' Pktcount already decremented.
                    If icnt = 149 Then
                        isPacketAdded = False
                        iPacketCount = iPacketCount - 1
                        objCurrClnPosn.Pktcount = iPacketCount
                        ConvertDtSttoStructNSECurr(objCurrClnPosn, dt.Rows.Item(i), icnt, False)
                        SendData2Clients(objCurrClnPosn, mdlStructures.MessageCodes.CU_ALL_CLIENT_POSN_BOD, SocketID)
                        ReDim objCurrClnPosn.stCurrClPosnData(149)
                        icnt = 0
                    Else
                        isPacketAdded = True
                        ConvertDtSttoStructNSECurr(objCurrClnPosn, dt.Rows.Item(i), icnt, False)
                        icnt = icnt + 1
                    End If
                Next
                ' Sends the partly filled last packet with Pktcount 0. When the row count is an
                ' exact multiple of 150, the last full packet already carried 0 and this step is
                ' skipped.
                If isPacketAdded Then
                    iPacketCount = iPacketCount - 1
                    objCurrClnPosn.Pktcount = iPacketCount
                    SendData2Clients(objCurrClnPosn, mdlStructures.MessageCodes.CU_ALL_CLIENT_POSN_BOD, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, objResp.Msg, msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            mdlServer.SendErrorMsg(SocketID, "Unable to Process NSE-SX All Client Position With BOD Request", msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Makes the same business call as the single-client BSE-SX handler but replies with
    ''' CU_ALL_CLIENT_POSN_BOD_SXBSE and writes no grid entry. No segment is set on the request.
    ''' </summary>
    Public Sub ProcessBSESXAllClBODPosnRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal msgcd As mdlStructures.MessageCodes)
        Try
            Dim objClntPosnRequest As New ClientPositionDataRequest
            Dim objResp As FuncResponse = Nothing

            objClntPosnRequest = Bytes2Struct(Bytes2Process, objClntPosnRequest.GetType)
            objResp = g_oBusLogic.GetBSECurrencyClPosnBod(objClntPosnRequest)

            If objResp.bStatus = True Then
                Dim objClientDtls As New stClientDetails
                objClientDtls = objResp.oRetObject
                Dim isPacketAdded As Boolean = False
                Dim objCurrClnPosn As New stCurrencyClientPositionResponse
                Dim iPacketCount As Integer = Math.Ceiling(objClientDtls.dtClientData.Rows.Count / 150)
                objCurrClnPosn.Pktcount = iPacketCount
                ReDim objCurrClnPosn.stCurrClPosnData(149)
                Dim dt As DataTable = objClientDtls.dtClientData
                Dim icnt As Integer = 0
                For i = 0 To dt.Rows.Count - 1
                    ' When icnt reaches 149, the current row fills the last slot and the full
                    ' packet is sent.
                    If icnt = 149 Then
                        isPacketAdded = False
                        iPacketCount = iPacketCount - 1
                        objCurrClnPosn.Pktcount = iPacketCount
                        ConvertDtSttoStructNSECurr(objCurrClnPosn, dt.Rows.Item(i), icnt, False)
                        SendData2Clients(objCurrClnPosn, mdlStructures.MessageCodes.CU_ALL_CLIENT_POSN_BOD_SXBSE, SocketID)
                        ReDim objCurrClnPosn.stCurrClPosnData(149)
                        icnt = 0
                    Else
                        isPacketAdded = True
                        ConvertDtSttoStructNSECurr(objCurrClnPosn, dt.Rows.Item(i), icnt, False)
                        icnt = icnt + 1
                    End If
                Next
                ' Only a partial packet left after the loop still needs sending. Zero rows means
                ' no reply packets.
                If isPacketAdded Then
                    iPacketCount = iPacketCount - 1
                    objCurrClnPosn.Pktcount = iPacketCount
                    SendData2Clients(objCurrClnPosn, mdlStructures.MessageCodes.CU_ALL_CLIENT_POSN_BOD_SXBSE, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, objResp.Msg, msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            mdlServer.SendErrorMsg(SocketID, "Unable to Process BSE-SX All Client Position With BOD Request", msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Returns family BOD positions through GetFamCurrencyClPosnBod as
    ''' FAM_CURR_CLIENT_POSN_RES_WITH_BOD packets, using the caller's segment and adding a grid
    ''' entry.
    ''' </summary>
    Public Sub ProcessFamCUClPosnBODRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal Msgcd As mdlStructures.MessageCodes)
        Try
            Dim objClntPosnRequest As New ClientPosnRequest
            Dim objResp As FuncResponse = Nothing

            objClntPosnRequest = Bytes2Struct(Bytes2Process, objClntPosnRequest.GetType)
            objClntPosnRequest.Segment = segment.Trim
            objResp = g_oBusLogic.GetFamCurrencyClPosnBod(objClntPosnRequest)
            ' The grid entry is written whether or not the lookup succeeded.
            UpdateGrid(SocketID, "NSE-SX BOD Posn Req For " & objClntPosnRequest.ClientCode.Trim, "", "", "")
            If objResp.bStatus = True Then
                Dim objClientDtls As New stClientDetails
                objClientDtls = objResp.oRetObject
                Dim isPacketAdded As Boolean = False
                Dim objCurrClnPosn As New stCurrencyClientPositionResponse
                Dim iPacketCount As Integer = Math.Ceiling(objClientDtls.dtClientData.Rows.Count / 150)
                objCurrClnPosn.Pktcount = iPacketCount
                ReDim objCurrClnPosn.stCurrClPosnData(149)
                Dim dt As DataTable = objClientDtls.dtClientData
                Dim icnt As Integer = 0
                For i = 0 To dt.Rows.Count - 1
                    ' Each full packet of 150 rows is sent here, so at most 150 rows are held at
                    ' once.
                    If icnt = 149 Then
                        isPacketAdded = False
                        iPacketCount = iPacketCount - 1
                        objCurrClnPosn.Pktcount = iPacketCount
                        ConvertDtSttoStructNSECurr(objCurrClnPosn, dt.Rows.Item(i), icnt, False)
                        SendData2Clients(objCurrClnPosn, mdlStructures.MessageCodes.FAM_CURR_CLIENT_POSN_RES_WITH_BOD, SocketID)
                        ReDim objCurrClnPosn.stCurrClPosnData(149)
                        icnt = 0
                    Else
                        isPacketAdded = True
                        ConvertDtSttoStructNSECurr(objCurrClnPosn, dt.Rows.Item(i), icnt, False)
                        icnt = icnt + 1
                    End If
                Next
                ' Flushes the remaining partial packet with Pktcount 0.
                If isPacketAdded Then
                    iPacketCount = iPacketCount - 1
                    objCurrClnPosn.Pktcount = iPacketCount
                    SendData2Clients(objCurrClnPosn, mdlStructures.MessageCodes.FAM_CURR_CLIENT_POSN_RES_WITH_BOD, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, objResp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            mdlServer.SendErrorMsg(SocketID, "Unable to Process NSE-SX Client Position With BOD Request", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends a client's currency trades in 50-row TradePositionRes packets under CU_CUST_TRADE_BOD,
    ''' for the segment passed in. It always ends with one packet whose Pktcount is 0.
    ''' </summary>
    Public Sub ProcessCUCustTradesRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal MsgCd As mdlStructures.MessageCodes)
        Try
            Dim objClntPosReq As New ClientPosnRequest
            Dim objResp As FuncResponse = Nothing
            Dim dt As DataTable
            objClntPosReq = Bytes2Struct(Bytes2Process, objClntPosReq.GetType)
            ' The caller's segment overrides the segment in the decoded request.
            objClntPosReq.Segment = segment.Trim
            objResp = g_oBusLogic.GetCurrencyTrades(objClntPosReq)
            dt = New DataTable
            UpdateGrid(SocketID, "Currency Customer Trades Req For " & objClntPosReq.ClientCode.ToString(), "", "", "")
            If objResp.bStatus = True Then
                Dim dt1 As New DataTable
                dt1 = objResp.oRetObject
                Dim sendTradePosRes As New TradePositionRes
                ' The array has 50 slots, 0 to 49, per trade packet.
                ReDim sendTradePosRes.TradePos(49)
                ' Packet count rounded up: 120 trades gives 3.
                sendTradePosRes.Pktcount = Math.Ceiling(dt1.Rows.Count / 50)
                For i As Integer = 0 To dt1.Rows.Count - 1
                    ' The slot is the row index modulo 50, so row 53 lands in slot 3 of the second
                    ' packet.
                    Dim idx As Integer = i Mod 50
                    With sendTradePosRes.TradePos(idx)
                        .Branchcode = dt1.Rows(i).Item("BranchID").ToString()
                        .ScripCodeNse = dt1.Rows(i).Item("ScripCodeNse").ToString()
                        .SymbolSeries = dt1.Rows(i).Item("SymbolSeries").ToString()
                        .Series = dt1.Rows(i).Item("Series").ToString()
                        .Buysell = dt1.Rows(i).Item("Buysell")
                        .TradedQty = dt1.Rows(i).Item("TradeQty")
                        ' The price is scaled by 10000 before sending, so 83.2575 becomes 832575.
                        .TradePrice = CDbl(dt1.Rows(i).Item("TrdPrice")) * 10000
                        .OrderNo = dt1.Rows(i).Item("OrderNo")
                        .Ordertime = SecondsFrom1980(dt1.Rows(i).Item("Ordertime"))
                        .TradeNo = dt1.Rows(i).Item("TradeNo")
                        .TerminalID = dt1.Rows(i).Item("TerminalID")
                    End With
                    ' A packet is full after every 50th row.
                    If (i + 1) Mod 50 = 0 Then
                        ' A full packet is sent early only if more rows follow. With 120 rows,
                        ' packets go out after row 49 with Pktcount 2 and after row 99 with
                        ' Pktcount 1. With exactly 100 rows, row 99 is the last, so it waits for
                        ' the final send.
                        If Not i = (dt1.Rows.Count - 1) Then
                            sendTradePosRes.Pktcount = sendTradePosRes.Pktcount - 1
                            SendData2Clients(sendTradePosRes, mdlStructures.MessageCodes.CU_CUST_TRADE_BOD, SocketID)
                            ' Clears the slots so that a short final packet carries no trades from
                            ' the previous packet.
                            ReDim sendTradePosRes.TradePos(49)
                        End If
                    End If
                Next
                ' The final packet is always sent with Pktcount 0. It carries the remaining rows,
                ' or a full 50 when the count is an exact multiple. With zero trades it is a
                ' single packet of empty slots, so the client still gets a terminator.
                sendTradePosRes.Pktcount = 0
                SendData2Clients(sendTradePosRes, mdlStructures.MessageCodes.CU_CUST_TRADE_BOD, SocketID)
            Else
                ' A failed lookup replies with the business message under the request's code.
                SendErrorMsg(SocketID, objResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            mdlServer.SendErrorMsg(SocketID, "Unable to Process NSE-SX Customer Trades Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Works like the NSE-SX trades handler, but uses GetBSECurrencyTrades and the
    ''' CU_CUST_TRADE_BOD_SXBSE reply code. The request's own segment is left unchanged.
    ''' </summary>
    Public Sub ProcessBSESXTradesRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Try
            Dim objClntPosReq As New ClientPosnRequest
            Dim objResp As FuncResponse = Nothing
            Dim dt As DataTable
            objClntPosReq = Bytes2Struct(Bytes2Process, objClntPosReq.GetType)
            objResp = g_oBusLogic.GetBSECurrencyTrades(objClntPosReq)
            dt = New DataTable
            UpdateGrid(SocketID, "Currency Customer Trades Req For " & objClntPosReq.ClientCode.ToString(), "", "", "")
            If objResp.bStatus = True Then
                Dim dt1 As New DataTable
                dt1 = objResp.oRetObject
                Dim sendTradePosRes As New TradePositionRes
                ReDim sendTradePosRes.TradePos(49)
                sendTradePosRes.Pktcount = Math.Ceiling(dt1.Rows.Count / 50)
                For i As Integer = 0 To dt1.Rows.Count - 1
                    Dim idx As Integer = i Mod 50
                    With sendTradePosRes.TradePos(idx)
                        .Branchcode = dt1.Rows(i).Item("BranchID").ToString()
                        .ScripCodeNse = dt1.Rows(i).Item("ScripCodeNse").ToString()
                        .SymbolSeries = dt1.Rows(i).Item("SymbolSeries").ToString()
                        .Series = dt1.Rows(i).Item("Series").ToString()
                        .Buysell = dt1.Rows(i).Item("Buysell")
                        .TradedQty = dt1.Rows(i).Item("TradeQty")
                        ' The same 10000 price scaling as the NSE-SX trades reply, so clients can
                        ' decode both the same way.
                        .TradePrice = CDbl(dt1.Rows(i).Item("TrdPrice")) * 10000
                        .OrderNo = dt1.Rows(i).Item("OrderNo")
                        .Ordertime = SecondsFrom1980(dt1.Rows(i).Item("Ordertime"))
                        .TradeNo = dt1.Rows(i).Item("TradeNo")
                        .TerminalID = dt1.Rows(i).Item("TerminalID")
                    End With
                    If (i + 1) Mod 50 = 0 Then
                        ' Sends a full 50-row packet only when it is not the last row, leaving the
                        ' last packet to the Pktcount 0 send after the loop.
                        If Not i = (dt1.Rows.Count - 1) Then
                            sendTradePosRes.Pktcount = sendTradePosRes.Pktcount - 1
                            SendData2Clients(sendTradePosRes, mdlStructures.MessageCodes.CU_CUST_TRADE_BOD_SXBSE, SocketID)
                            ReDim sendTradePosRes.TradePos(49)
                        End If
                    End If
                Next
                ' Always ends with a Pktcount 0 packet, even when there are no trades.
                sendTradePosRes.Pktcount = 0
                SendData2Clients(sendTradePosRes, mdlStructures.MessageCodes.CU_CUST_TRADE_BOD_SXBSE, SocketID)
            Else
                SendErrorMsg(SocketID, objResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Any exception, including a missing column or an unconvertible value in a trade row,
            ' ends here with a fixed error text. Packets already sent are not recalled.
            mdlServer.SendErrorMsg(SocketID, "Unable to Process BSE-SX Customer Trades Request", MsgCd)
        End Try
    End Sub

#End Region

End Module
