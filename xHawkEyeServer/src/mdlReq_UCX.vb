' Handles UCX commodity report requests on the server. ProcessBytesResUCX routes an incoming
' message code to one handler. Each handler unpacks the request bytes into a ClientPosnRequest and
' asks the shared business-logic object g_oBusLogic for a DataTable. It then streams the rows back
' to the requesting socket in fixed-size packets under a reply message code. Each packet carries a
' Pktcount that counts down, and the last packet sent carries zero. Most money, price and
' percentage values are multiplied by 100 (one price path by 10000) before packing, and business
' failures or exceptions go back to the same socket through SendErrorMsg.
Option Explicit On

Imports xHawkEyeStructures.mdlStructures
Imports ClientServer.mdlCommon
Imports ClassLibrary.mdlCommon
Imports xHawkEyeDataLayer.BusLogic.clsBusLogic
Imports xHawkEyeStructures
Imports xHawkEyeStructures.mdlStructFO
Imports xHawkEyeStructures.mdlStructMCX
Imports xHawkEyeServer.mdlServer
Imports xHawkEyeServer.mdlServerResponse
Imports xHawkEyeServer.mdlCommon

''' <summary>
''' The module declares no fields of its own; handlers share only g_oBusLogic and the socket
''' identified by SocketID, so each request is served start to finish inside one call.
''' </summary>
Module mdlReq_UCX

    ''' <summary>
    ''' Returns False only when MsgCd matches none of the listed cases. If a handler or
    ''' ProcessLastTradeTime throws, the exception is logged and the function still returns True,
    ''' because only the Case Else branch clears the flag.
    ''' </summary>
    Public Function ProcessBytesResUCX(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes) As Boolean
        Dim bRet As Boolean = True
        Try
            Select Case MsgCd
                ' ProcessLastTradeTime runs only after the position handler has finished its
                ' sends, and it gets the same raw request bytes.
                Case MessageCodes.UCXCLIENTPOSNBOD_MSG 'Server Add this message code 
                    ProcessUCXClientPosnBODNewRequest(BytesRes, SocketID, "UCX", MsgCd)
                    mdlReq_xHawkEye.ProcessLastTradeTime(BytesRes, SocketID, MsgCd)
                ' Unlike the single-client position request above, the all-client request is not
                ' followed by a ProcessLastTradeTime call.
                Case MessageCodes.UCXALLCLIENTPOSNBOD_MSG 'Server Add this message code 
                    ProcessUCXALLClientPosnBODPosnNewRequest(BytesRes, SocketID, "UCX", MsgCd)
                Case MessageCodes.UCXCLIENTWISETRADES_MSG 'Server Add this message code 
                    ProcessUCXClientWiseTradesRequest(BytesRes, SocketID, "UCX", MsgCd)
                    mdlReq_xHawkEye.ProcessLastTradeTime(BytesRes, SocketID, MsgCd)
                ' The literal "UCX" passed here selects the times-10000 price scaling inside
                ' ProcessUCXAllClientsTrades.
                Case MessageCodes.ALLCLIENTSTRADES_UCX_MSG
                    ProcessUCXAllClientsTrades(BytesRes, SocketID, "UCX", MsgCd)
                Case MessageCodes.UCXCLIENTWISETERMINAL_MSG 'Server Add this message code 
                    ProcessUCXClientWiseTerminalRequest(BytesRes, SocketID, "UCX", MsgCd)
                Case MessageCodes.UCXTERMINALWISESUMMARY_MSG 'Server Add this message code 
                    ProcessUCXTerminalWiseSummayRequest(BytesRes, SocketID, "UCX", MsgCd)
                Case MessageCodes.UCXSUMMARY_MSG
                    ProcessUCXSummaryRequest(BytesRes, SocketID, "UCX", MsgCd)
                ' mdlReq_MCXNCDEX handles the SPAN file display first, then the latest SPAN table
                ' is sent under the same UCX_SPAN_REQ_MSG code.
                Case MessageCodes.UCX_SPAN_REQ_MSG
                    mdlReq_MCXNCDEX.ProcessUCXSPANFileDisplay(SocketID, MsgCd)
                    ProcessUCXLATESTSPANRequest(BytesRes, SocketID, MsgCd)
                ' This handler and the one below take no segment argument, so the request's
                ' Segment field stays as the client sent it.
                Case MessageCodes.REQUEST_CLWISETO_MSG_UCX
                    ProcessUCXClwiseTORequest(BytesRes, SocketID, MsgCd) 'Server Add this message code 
                Case MessageCodes.REQUEST_OURMKTPOSN_MSG_UCX
                    ProcessOurMktPosnUCXRequest(BytesRes, SocketID, MsgCd) 'Server Add this message code 
                ' Any code not listed is left for the caller to handle, signalled by returning
                ' False.
                Case Else
                    bRet = False

            End Select

        Catch ex As Exception
            ' Nothing is sent to the client from here; each handler already reports its own
            ' failures to the socket.
            ErrorLog(ex)

        End Try

        Return bRet
    End Function

    ''' <summary>
    ''' Sends one client's BOD position rows in packets of 100 under UCXCLIENTPOSNBOD_MSG.
    ''' ConvertDtSttoStruMCX writes each row into the packet slot given by i.
    ''' </summary>
    Public Sub ProcessUCXClientPosnBODNewRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim FuncRes As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim oReq As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            ' Bytes2Struct builds the structure from the raw request bytes. The instance created
            ' on the line above only supplies the target type and is then replaced.
            oReq = Bytes2Struct(Bytes2Process, oReq.GetType())
            ' Segment comes from the dispatcher argument, not from the client bytes, so the
            ' business layer always sees the trimmed caller value.
            oReq.Segment = segment.Trim

            FuncRes = g_oBusLogic.GetCommodityClPosnBod(oReq)
            ' The grid log is written before the status check, so failed requests are logged as
            ' well.
            If segment.Trim = "UCX" Then UpdateGrid(SocketID, "UCX BOD Posn Req For " & oReq.ClientCode.Trim, "", "", "")
            If FuncRes.bStatus = True Then
                Dim oRet As New xHawkEyeStructures.mdlStructures.stClientDetails
                oRet = CType(FuncRes.oRetObject, xHawkEyeStructures.mdlStructures.stClientDetails)
                Dim bHasData As Boolean = False
                Dim oRes As New xHawkEyeStructures.mdlStructMCX.stMCXClientPosnResponse
                ' Ceiling of rows divided by 100 is the packet total; for example, 250 rows give
                ' 3. With zero rows Cnt is 0, the loop never runs, bHasData stays False, and the
                ' socket gets neither data nor an error.
                Dim Cnt As Integer = Math.Ceiling(oRet.dtClientData.Rows.Count / 100)
                oRes.Pktcount = Cnt
                ' Bounds 0 to 99 give 100 slots. Slots past the last row in the final packet keep
                ' their default values.
                oRes.stMCXBaseData = New xHawkEyeStructures.mdlStructMCX.stMCXClPosnData(99) {}
                ' LedgerBal is set once, and oRes is reused for every packet, so every packet
                ' repeats the same ledger balance.
                oRes.LedgerBal = oRet.LedgerBal

                Dim dt As DataTable
                dt = oRet.dtClientData
                Dim i As Integer = 0
                ' i counts the slots already filled in the current packet. The else branch fills
                ' slots 0 to 98, and the i = 99 branch fills the last slot and sends the packet.
                For x As Integer = 0 To dt.Rows.Count - 1
                    ' Reaching 99 means slots 0 to 98 are already filled, so this row completes a
                    ' 100-row packet.
                    If i = 99 Then
                        bHasData = False
                        ' The count drops before each send. For 250 rows the packets carry 2 (rows
                        ' 0-99), then 1 (rows 100-199), then 0 (rows 200-249) from the tail send
                        ' below.
                        Cnt = Cnt - 1
                        oRes.Pktcount = Cnt
                        ConvertDtSttoStruMCX(oRes, dt.Rows(x), i, False)
                        If segment = "UCX" Then
                            SendData2Clients(oRes, MessageCodes.UCXCLIENTPOSNBOD_MSG, SocketID)
                        End If
                        ' A fresh array keeps rows from the packet just sent out of the next one.
                        oRes.stMCXBaseData = New xHawkEyeStructures.mdlStructMCX.stMCXClPosnData(99) {}
                        i = 0
                    Else
                        bHasData = True
                        ConvertDtSttoStruMCX(oRes, dt.Rows(x), i, False)
                        i += 1
                    End If
                Next

                ' bHasData is True only if rows were added after the last full packet. With
                ' exactly 200 rows the second full packet already left with Pktcount 0, so nothing
                ' more is sent.
                If bHasData = True Then
                    Cnt = Cnt - 1
                    oRes.Pktcount = Cnt
                    If segment = "UCX" Then
                        SendData2Clients(oRes, MessageCodes.UCXCLIENTPOSNBOD_MSG, SocketID)
                    End If
                End If
            Else
                ' The business layer's own message goes back under the request's message code.
                SendErrorMsg(SocketID, FuncRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' strSeg is "UCX" only when segment is exactly "UCX". For any other segment the error
            ' text simply omits the prefix.
            Dim strSeg As String = ""
            If segment = "UCX" Then strSeg = "UCX"
            SendErrorMsg(SocketID, "Unable to Process " & strSeg & " Client Position With BOD Request", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Packs and sends results the same way as the single-client BOD handler, using the same
    ''' GetCommodityClPosnBod call, but replies under UCXALLCLIENTPOSNBOD_MSG. It writes no grid log
    ''' line.
    ''' </summary>
    Public Sub ProcessUCXALLClientPosnBODPosnNewRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim FuncRes As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim oReq As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            oReq = Bytes2Struct(Bytes2Process, oReq.GetType())
            oReq.Segment = segment.Trim

            FuncRes = g_oBusLogic.GetCommodityClPosnBod(oReq)
            If FuncRes.bStatus = True Then
                Dim oRet As New xHawkEyeStructures.mdlStructures.stClientDetails
                oRet = CType(FuncRes.oRetObject, xHawkEyeStructures.mdlStructures.stClientDetails)
                Dim bHasData As Boolean = False
                Dim oRes As New xHawkEyeStructures.mdlStructMCX.stMCXClientPosnResponse
                ' Same packet arithmetic as the single-client handler: 100 rows per packet,
                ' counting down to 0, and nothing at all is sent when the table is empty.
                Dim Cnt As Integer = Math.Ceiling(oRet.dtClientData.Rows.Count / 100)
                oRes.Pktcount = Cnt
                oRes.stMCXBaseData = New xHawkEyeStructures.mdlStructMCX.stMCXClPosnData(99) {}
                oRes.LedgerBal = oRet.LedgerBal

                Dim dt As DataTable
                dt = oRet.dtClientData
                Dim i As Integer = 0
                For x As Integer = 0 To dt.Rows.Count - 1
                    ' The row that lands in slot 99 completes the packet, and the packet is sent
                    ' at once.
                    If i = 99 Then
                        bHasData = False
                        Cnt = Cnt - 1
                        oRes.Pktcount = Cnt
                        ConvertDtSttoStruMCX(oRes, dt.Rows(x), i, False)
                        If segment = "UCX" Then
                            SendData2Clients(oRes, MessageCodes.UCXALLCLIENTPOSNBOD_MSG, SocketID)
                        End If
                        oRes.stMCXBaseData = New xHawkEyeStructures.mdlStructMCX.stMCXClPosnData(99) {}
                        i = 0
                    Else
                        bHasData = True
                        ConvertDtSttoStruMCX(oRes, dt.Rows(x), i, False)
                        i += 1
                    End If
                Next

                ' Sends the partial last packet; an exact multiple of 100 rows has already
                ' finished at zero inside the loop.
                If bHasData = True Then
                    Cnt = Cnt - 1
                    oRes.Pktcount = Cnt
                    If segment = "UCX" Then
                        SendData2Clients(oRes, MessageCodes.UCXALLCLIENTPOSNBOD_MSG, SocketID)
                    End If
                End If
            Else
                SendErrorMsg(SocketID, FuncRes.Msg, msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Dim strSeg As String = ""
            If segment = "UCX" Then strSeg = "UCX"
            SendErrorMsg(SocketID, "Unable to Process " & strSeg & " All Client Position With BOD Request", msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends one client's trades in packets of 50 under UCXCLIENTWISETRADES_MSG. Unlike the BOD
    ''' handlers, this one always ends with a send carrying Pktcount 0.
    ''' </summary>
    Public Sub ProcessUCXClientWiseTradesRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim FuncRes As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim oReq As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            oReq = Bytes2Struct(Bytes2Process, oReq.GetType())
            oReq.Segment = segment.Trim
            Dim dt As New DataTable
            FuncRes = g_oBusLogic.GetUCXClwiseTrades(oReq)
            ' Logged unconditionally, before the business result is checked.
            UpdateGrid(SocketID, "UCX Customer Trades Req For " & oReq.ClientCode.Trim, "", "", "")
            If FuncRes.bStatus = True Then
                Dim dtFO As New DataTable
                dtFO = CType(FuncRes.oRetObject, Data.DataTable)
                Dim oRes As New xHawkEyeStructures.mdlStructures.TradePositionRes
                ' Bounds 0 to 49 give 50 slots per packet.
                oRes.TradePos = New xHawkEyeStructures.mdlStructures.TradePosition(49) {}
                ' The result is a Double assigned to the packet's count field; for example, 120
                ' rows give 3.
                oRes.Pktcount = Math.Ceiling(dtFO.Rows.Count / 50)

                For i As Integer = 0 To dtFO.Rows.Count - 1
                    ' a is the row's slot inside the current packet; row 73 lands in slot 23 of
                    ' the second packet.
                    Dim a As Integer = i Mod 50
                    oRes.TradePos(a).Branchcode = dtFO.Rows(i).Item("BranchID").ToString
                    oRes.TradePos(a).ScripCodeNse = dtFO.Rows(i).Item("ScripCodeNse").ToString
                    oRes.TradePos(a).SymbolSeries = dtFO.Rows(i).Item("SymbolSeries").ToString
                    oRes.TradePos(a).Series = dtFO.Rows(i).Item("Series").ToString
                    oRes.TradePos(a).Buysell = dtFO.Rows(i).Item("Buysell")
                    oRes.TradePos(a).TradedQty = dtFO.Rows(i).Item("TradeQty")
                    ' Trade price is multiplied by 100, so 1234.56 is packed as 123456.
                    oRes.TradePos(a).TradePrice = CDbl(dtFO.Rows(i).Item("TrdPrice")) * 100
                    oRes.TradePos(a).OrderNo = dtFO.Rows(i).Item("OrderNo")
                    ' Order time is converted by SecondsFrom1980 before packing.
                    oRes.TradePos(a).Ordertime = SecondsFrom1980(dtFO.Rows(i).Item("Ordertime"))
                    oRes.TradePos(a).TradeNo = dtFO.Rows(i).Item("TradeNo")
                    oRes.TradePos(a).TerminalID = dtFO.Rows(i).Item("TerminalID")
                    ' Slot 49 has just been filled. The send is skipped when this is the table's
                    ' last row, so the closing send below carries that packet with Pktcount 0. For
                    ' 100 rows, one packet goes with 1 and the final one with 0.
                    If (i + 1) Mod 50 = 0 Then
                        If i <> dtFO.Rows.Count - 1 Then
                            oRes.Pktcount = oRes.Pktcount - 1
                            SendData2Clients(oRes, MessageCodes.UCXCLIENTWISETRADES_MSG, SocketID)
                            oRes.TradePos = New xHawkEyeStructures.mdlStructures.TradePosition(49) {}
                        End If
                    End If
                Next
                ' This send always happens. With zero rows the client still gets one packet with
                ' Pktcount 0 and all slots at their defaults.
                oRes.Pktcount = 0
                SendData2Clients(oRes, MessageCodes.UCXCLIENTWISETRADES_MSG, SocketID)
            Else
                ' A failed business call gets an error reply and no trade packets.
                SendErrorMsg(SocketID, FuncRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process UCX Client Wise Trades Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends trades for all clients in packets of 50 under ALLCLIENTSTRADES_UCX_MSG, including
    ''' several optional columns. It reads the same GetUCXClwiseTrades result as the single-client
    ''' handler, plus ClientCode and Expiry.
    ''' </summary>
    Public Sub ProcessUCXAllClientsTrades(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim FuncRes As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim oReq As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            oReq = Bytes2Struct(Bytes2Process, oReq.GetType())
            oReq.Segment = segment.Trim

            FuncRes = g_oBusLogic.GetUCXClwiseTrades(oReq)
            If FuncRes.bStatus = True Then
                Dim dtFO As New DataTable
                dtFO = CType(FuncRes.oRetObject, Data.DataTable)
                Dim oRes As New xHawkEyeStructures.mdlStructures.TradePositionRes
                oRes.TradePos = New xHawkEyeStructures.mdlStructures.TradePosition(49) {}
                ' For example, 130 rows give 3 packets holding 50, 50 and 30 rows, with counts 2,
                ' 1 and 0.
                oRes.Pktcount = Math.Ceiling(dtFO.Rows.Count / 50)

                For i As Integer = 0 To dtFO.Rows.Count - 1
                    Dim a As Integer = i Mod 50
                    oRes.TradePos(a).Branchcode = dtFO.Rows(i).Item("BranchId").ToString
                    oRes.TradePos(a).ClientCode = dtFO.Rows(i).Item("ClientCode").ToString
                    oRes.TradePos(a).ScripCodeNse = dtFO.Rows(i).Item("ScripCodeNse").ToString
                    oRes.TradePos(a).SymbolSeries = dtFO.Rows(i).Item("SymbolSeries").ToString
                    oRes.TradePos(a).Series = dtFO.Rows(i).Item("Series").ToString
                    oRes.TradePos(a).Buysell = dtFO.Rows(i).Item("Buysell")
                    oRes.TradePos(a).TradedQty = dtFO.Rows(i).Item("TradeQty")
                    ' For segment "UCX" (the only value the dispatcher passes), a price of 52.5 is
                    ' packed as 525000. Other segments use times 100 and give 5250.
                    If segment = "UCX" Then
                        oRes.TradePos(a).TradePrice = CDbl(dtFO.Rows(i).Item("TrdPrice")) * 10000
                    Else
                        oRes.TradePos(a).TradePrice = CDbl(dtFO.Rows(i).Item("TrdPrice")) * 100
                    End If
                    oRes.TradePos(a).OrderNo = dtFO.Rows(i).Item("OrderNo")
                    oRes.TradePos(a).Ordertime = SecondsFrom1980(dtFO.Rows(i).Item("Ordertime"))
                    oRes.TradePos(a).TradeNo = dtFO.Rows(i).Item("TradeNo")
                    oRes.TradePos(a).TerminalID = dtFO.Rows(i).Item("TerminalID")
                    ' Expiry is converted by SecondsFrom1980, the same as order time.
                    oRes.TradePos(a).Expiry = SecondsFrom1980(dtFO.Rows(i).Item("Expiry"))
                    ' When the DealerID column is absent, the field keeps its default from the
                    ' freshly allocated array.
                    If dtFO.Columns.IndexOf("DealerID") <> -1 Then
                        oRes.TradePos(a).DealerID = dtFO.Rows(i).Item("DealerID")
                    End If
                    ' These string fields are read through getStrDataIFColExists rather than the
                    ' row indexer, which would throw on a missing column.
                    oRes.TradePos(a).BranchName = getStrDataIFColExists(dtFO.Rows(i), "BranchName")
                    oRes.TradePos(a).FamilyName = getStrDataIFColExists(dtFO.Rows(i), "FamilyName")
                    oRes.TradePos(a).ClientName = getStrDataIFColExists(dtFO.Rows(i), "ClientName")
                    If dtFO.Columns.IndexOf("StrikePrice") <> -1 Then
                        ' Strike price is scaled by 100 only when the column is present; otherwise
                        ' it stays at its default.
                        oRes.TradePos(a).StrikePrice = CDbl(dtFO.Rows(i).Item("StrikePrice")) * 100
                    End If
                    If dtFO.Columns.IndexOf("Tradetime") <> -1 Then
                        ' Trade time is converted with D2N, not SecondsFrom1980 like order time
                        ' and expiry.
                        oRes.TradePos(a).TradeTime = D2N(dtFO.Rows(i).Item("Tradetime"))
                    End If
                    oRes.TradePos(a).CTCLID = getStrDataIFColExists(dtFO.Rows(i), "CTCLId")
                    oRes.TradePos(a).CPCode = getStrDataIFColExists(dtFO.Rows(i), "CPCode")
                    ' Same boundary rule as the other 50-row handlers: a full packet is sent at
                    ' once unless it holds the table's last row.
                    If (i + 1) Mod 50 = 0 Then
                        If i <> dtFO.Rows.Count - 1 Then
                            oRes.Pktcount = oRes.Pktcount - 1
                            SendData2Clients(oRes, MessageCodes.ALLCLIENTSTRADES_UCX_MSG, SocketID)
                            oRes.TradePos = New xHawkEyeStructures.mdlStructures.TradePosition(49) {}
                        End If
                    End If
                Next
                ' The final send always carries Pktcount 0, whether it holds a partial packet, the
                ' last full one, or nothing.
                oRes.Pktcount = 0
                SendData2Clients(oRes, MessageCodes.ALLCLIENTSTRADES_UCX_MSG, SocketID)
            Else
                SendErrorMsg(SocketID, FuncRes.Msg, msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process UCX ALL Trades Request", msgcd)
        End Try
    End Sub


    ''' <summary>
    ''' Sends client-wise terminal summaries in packets of 200 under UCXCLIENTWISETERMINAL_MSG.
    ''' Every send is gated on segment being exactly "UCX".
    ''' </summary>
    Public Sub ProcessUCXClientWiseTerminalRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim FuncRes As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim oReq As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            oReq = Bytes2Struct(Bytes2Process, oReq.GetType())
            oReq.Segment = segment.Trim

            FuncRes = g_oBusLogic.GetCommodityTerminalSummary(oReq)
            Dim dt As New DataTable
            If FuncRes.bStatus = True Then
                Dim dtSumm As New DataTable
                dtSumm = CType(FuncRes.oRetObject, Data.DataTable)
                Dim oRes As New xHawkEyeStructures.mdlStructures.TerminalSummaryResponse
                oRes.TerminalData = New xHawkEyeStructures.mdlStructures.stTerminalDetails(199) {}
                ' For example, 450 rows give 3 packets of 200, 200 and 50 rows, with counts 2, 1
                ' and 0.
                oRes.PktCount = CInt(Math.Ceiling((dtSumm.Rows.Count / 200)))
                For x As Integer = 0 To dtSumm.Rows.Count - 1
                    Dim order As Integer = x Mod 200
                    oRes.TerminalData(order).ClientCode = dtSumm.Rows(x)("ClientCode").ToString()
                    ' Missing optional columns are set to an empty string explicitly, not left at
                    ' the default.
                    If dtSumm.Columns.IndexOf("BranchCode") <> -1 Then
                        oRes.TerminalData(order).BranchCode = dtSumm.Rows(x)("BranchCode").ToString()
                    Else
                        oRes.TerminalData(order).BranchCode = ""
                    End If
                    If dtSumm.Columns.IndexOf("BranchName") <> -1 Then
                        oRes.TerminalData(order).BranchName = dtSumm.Rows(x)("BranchName").ToString()
                    Else
                        oRes.TerminalData(order).BranchName = ""
                    End If
                    If dtSumm.Columns.IndexOf("ClientName") <> -1 Then
                        oRes.TerminalData(order).ClientName = dtSumm.Rows(x)("ClientName").ToString()
                    Else
                        oRes.TerminalData(order).ClientName = ""
                    End If
                    ' BuyValue, SellValue, NetTurnOver, TotalTurnOver and M2M are required. A
                    ' missing column makes the row indexer throw, which goes to the catch after
                    ' any earlier packets have already been sent.
                    oRes.TerminalData(order).BuyValue = CDbl(dtSumm.Rows(x)("BuyValue")) * 100
                    oRes.TerminalData(order).SellValue = CDbl(dtSumm.Rows(x)("SellValue")) * 100
                    oRes.TerminalData(order).NetTurnOver = CDbl(dtSumm.Rows(x)("NetTurnOver")) * 100
                    oRes.TerminalData(order).TotalTurnOver = CDbl(dtSumm.Rows(x)("TotalTurnOver")) * 100
                    oRes.TerminalData(order).M2M = CDbl(dtSumm.Rows(x)("M2M")) * 100
                    ' Slot 199 completes a packet, which is sent at once unless it holds the
                    ' table's last row.
                    If (x + 1) Mod 200 = 0 Then
                        If x <> dtSumm.Rows.Count - 1 Then
                            oRes.PktCount = oRes.PktCount - 1
                            ' For any segment other than "UCX" the rows are built but never sent,
                            ' and there is no error reply either.
                            If segment = "UCX" Then
                                SendData2Clients(oRes, MessageCodes.UCXCLIENTWISETERMINAL_MSG, SocketID)
                            End If
                            oRes.TerminalData = New xHawkEyeStructures.mdlStructures.stTerminalDetails(199) {}
                        End If
                    End If
                Next
                ' The closing packet always carries PktCount 0, and it is sent even for an empty
                ' table when segment is "UCX".
                oRes.PktCount = 0
                If segment = "UCX" Then
                    SendData2Clients(oRes, MessageCodes.UCXCLIENTWISETERMINAL_MSG, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, FuncRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Dim strSeg As String = ""
            If segment = "UCX" Then strSeg = "UCX"
            SendErrorMsg(SocketID, "Unable to Process " & strSeg & " Client Wise Terminal Summary Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends terminal-wise summaries in packets of 200 under UCXTERMINALWISESUMMARY_MSG. It uses
    ''' the same GetCommodityTerminalSummary call as the client-wise handler but reads TerminalId,
    ''' NoOfClients and NoOfBranches.
    ''' </summary>
    Public Sub ProcessUCXTerminalWiseSummayRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim FuncRes As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim oReq As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            oReq = Bytes2Struct(Bytes2Process, oReq.GetType())
            oReq.Segment = segment.Trim

            FuncRes = g_oBusLogic.GetCommodityTerminalSummary(oReq)
            Dim dt As New DataTable
            If FuncRes.bStatus = True Then
                Dim dtSumm As New DataTable
                dtSumm = CType(FuncRes.oRetObject, Data.DataTable)
                Dim oRes As New xHawkEyeStructures.mdlStructures.TerminalSummaryResponse
                oRes.TerminalData = New xHawkEyeStructures.mdlStructures.stTerminalDetails(199) {}
                ' Same slicing as the client-wise terminal handler: 200 rows per packet, counting
                ' down to 0.
                oRes.PktCount = CInt(Math.Ceiling((dtSumm.Rows.Count / 200)))
                For x As Integer = 0 To dtSumm.Rows.Count - 1
                    Dim order As Integer = x Mod 200
                    ' TerminalId and NoOfClients are assigned straight from the cell and rely on
                    ' implicit conversion. A missing column throws and ends in the catch.
                    oRes.TerminalData(order).TerminalID = dtSumm.Rows(x)("TerminalId")
                    ' When the NoOfBranches column is absent, the field keeps its default.
                    If dtSumm.Columns.IndexOf("NoOfBranches") <> -1 Then
                        oRes.TerminalData(order).NoOfBranches = dtSumm.Rows(x)("NoOfBranches")
                    End If

                    oRes.TerminalData(order).BuyValue = CDbl(dtSumm.Rows(x)("BuyValue")) * 100
                    oRes.TerminalData(order).SellValue = CDbl(dtSumm.Rows(x)("SellValue")) * 100
                    oRes.TerminalData(order).NetTurnOver = CDbl(dtSumm.Rows(x)("NetTurnOver")) * 100
                    oRes.TerminalData(order).TotalTurnOver = CDbl(dtSumm.Rows(x)("TotalTurnOver")) * 100
                    oRes.TerminalData(order).M2M = CDbl(dtSumm.Rows(x)("M2M")) * 100
                    oRes.TerminalData(order).NoOfClients = dtSumm.Rows(x)("NoOfClients")
                    ' Slot 199 completes a packet. As elsewhere, the table's last row is left for
                    ' the closing send.
                    If (x + 1) Mod 200 = 0 Then
                        If x <> dtSumm.Rows.Count - 1 Then
                            oRes.PktCount = oRes.PktCount - 1
                            If segment = "UCX" Then
                                SendData2Clients(oRes, MessageCodes.UCXTERMINALWISESUMMARY_MSG, SocketID)
                            End If
                            oRes.TerminalData = New xHawkEyeStructures.mdlStructures.stTerminalDetails(199) {}
                        End If
                    End If
                Next
                ' The closing send is gated on segment in the same way as the sends inside the
                ' loop.
                oRes.PktCount = 0
                If segment = "UCX" Then
                    SendData2Clients(oRes, MessageCodes.UCXTERMINALWISESUMMARY_MSG, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, FuncRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Dim strSeg As String = ""
            If segment = "UCX" Then strSeg = "UCX"
            SendErrorMsg(SocketID, "Unable to Process " & strSeg & " Terminal Summary Report Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends client summaries in packets of 60 under UCXSUMMARY_MSG, using GetCommoditySummary.
    ''' </summary>
    Public Sub ProcessUCXSummaryRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim FuncRes As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim oReq As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            oReq = Bytes2Struct(Bytes2Process, oReq.GetType())
            oReq.Segment = segment.Trim

            FuncRes = g_oBusLogic.GetCommoditySummary(oReq)
            Dim dt As New DataTable
            If FuncRes.bStatus = True Then
                Dim dtSumm As New DataTable
                dtSumm = CType(FuncRes.oRetObject, Data.DataTable)
                Dim oRes As New xHawkEyeStructures.mdlStructures.stClSummaryDataResponse
                oRes.stSummData = New xHawkEyeStructures.mdlStructures.stClientSummaryData(59) {}
                ' For example, 130 rows give 3 packets of 60, 60 and 10 rows, with counts 2, 1 and
                ' 0.
                oRes.PktCount = CInt(Math.Ceiling((dtSumm.Rows.Count / 60)))
                For x As Integer = 0 To dtSumm.Rows.Count - 1
                    Dim order As Integer = x Mod 60
                    oRes.stSummData(order).BranchID = dtSumm.Rows(x).Item("BranchId").ToString
                    oRes.stSummData(order).ClientCode = dtSumm.Rows(x).Item("ClientCode").ToString
                    oRes.stSummData(order).ClientName = dtSumm.Rows(x).Item("ClientName").ToString
                    oRes.stSummData(order).BuyValue = CDbl(dtSumm.Rows(x)("BuyValue")) * 100
                    oRes.stSummData(order).SellValue = CDbl(dtSumm.Rows(x)("SellValue")) * 100
                    ' LedgerBal is read from the BOMCX column, not a column named LedgerBal.
                    oRes.stSummData(order).LedgerBal = CDbl(dtSumm.Rows(x)("BOMCX")) * 100
                    oRes.stSummData(order).ProfitLoss = CDbl(dtSumm.Rows(x)("ProfitLoss")) * 100
                    oRes.stSummData(order).NetTurnOver = CDbl(dtSumm.Rows(x)("NetTurnOver")) * 100
                    oRes.stSummData(order).TotalTurnOver = CDbl(dtSumm.Rows(x)("TotalTurnOver")) * 100
                    ' NetLedger is read from NetLedBal, SPAN from SpanMgn, and Exposure from
                    ' ExposureMgn. All of these columns are required.
                    oRes.stSummData(order).NetLedger = CDbl(dtSumm.Rows(x)("NetLedBal")) * 100
                    oRes.stSummData(order).SPAN = CDbl(dtSumm.Rows(x)("SpanMgn")) * 100
                    oRes.stSummData(order).Exposure = CDbl(dtSumm.Rows(x)("ExposureMgn")) * 100
                    ' The four margin columns are optional, and each stays at its default when
                    ' absent.
                    If dtSumm.Columns.IndexOf("TotalMgn") <> -1 Then
                        oRes.stSummData(order).TotalMgn = CDbl(dtSumm.Rows(x)("TotalMgn")) * 100
                    End If
                    If dtSumm.Columns.IndexOf("ADDMGN") <> -1 Then
                        oRes.stSummData(order).ADDMGN = CDbl(dtSumm.Rows(x)("ADDMGN")) * 100
                    End If
                    If dtSumm.Columns.IndexOf("TenderMGN") <> -1 Then
                        oRes.stSummData(order).TenderMGN = CDbl(dtSumm.Rows(x)("TenderMGN")) * 100
                    End If
                    If dtSumm.Columns.IndexOf("SpecialMGN") <> -1 Then
                        oRes.stSummData(order).SpecialMGN = CDbl(dtSumm.Rows(x)("SpecialMGN")) * 100
                    End If
                    ' Slot 59 completes a packet, which is sent at once unless it holds the last
                    ' row.
                    If (x + 1) Mod 60 = 0 Then
                        If x <> dtSumm.Rows.Count - 1 Then
                            oRes.PktCount = oRes.PktCount - 1
                            SendData2Clients(oRes, MessageCodes.UCXSUMMARY_MSG, SocketID)
                            oRes.stSummData = New xHawkEyeStructures.mdlStructures.stClientSummaryData(59) {}
                        End If
                    End If
                Next
                ' The final send always carries PktCount 0, even for an empty table.
                oRes.PktCount = 0
                SendData2Clients(oRes, MessageCodes.UCXSUMMARY_MSG, SocketID)
            Else
                SendErrorMsg(SocketID, FuncRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Dim strSeg As String = ""
            If segment = "UCX" Then strSeg = "UCX"
            SendErrorMsg(SocketID, "Unable to Process " & strSeg & " Summary Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the latest SPAN margin table in packets of 200 under UCX_SPAN_REQ_MSG. Unlike the
    ''' segment-taking handlers, it leaves oReq.Segment as decoded from the client bytes.
    ''' </summary>
    Public Sub ProcessUCXLATESTSPANRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim FuncRes As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim oReq As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            oReq = Bytes2Struct(Bytes2Process, oReq.GetType())

            FuncRes = g_oBusLogic.GetUCXLATESTSPAN(oReq)
            If FuncRes.bStatus = True Then
                Dim dtSpan As New DataTable
                dtSpan = CType(FuncRes.oRetObject, Data.DataTable)
                Dim oRes As New xHawkEyeStructures.mdlStructMCX.stCommodityLatestSPANResponse
                oRes.stCommSPANdata = New xHawkEyeStructures.mdlStructMCX.stCommodityLatestSPANData(199) {}
                ' For example, 401 rows give 3 packets of 200, 200 and 1 rows.
                oRes.PktCount = CInt(Math.Ceiling((dtSpan.Rows.Count / 200)))
                For x As Integer = 0 To dtSpan.Rows.Count - 1
                    Dim order As Integer = x Mod 200
                    ' The With target is evaluated once per row, so every field below is written
                    ' into this slot of the current packet array.
                    With oRes.stCommSPANdata(order)
                        .ScripName = dtSpan.Rows(x)("ScripName").ToString()
                        ' Expiry is converted with CUInt as stored, with no SecondsFrom1980 step.
                        ' A negative value or one above UInteger.MaxValue throws OverflowException
                        ' and ends in the catch.
                        .Expiry = CUInt(dtSpan.Rows(x)("Expiry"))
                        ' MarketMovement, LotSize, SPANMgnPerc and SPANMgnByLot are required and
                        ' scaled by 100; for example, a lot size of 10 is packed as 1000.
                        .MarketMovment = CDbl(dtSpan.Rows(x)("MarketMovement")) * 100
                        .LotSize = CDbl(dtSpan.Rows(x)("LotSize")) * 100
                        .SPANMgnPerc = CDbl(dtSpan.Rows(x)("SPANMgnPerc")) * 100
                        ' Each optional lookup matches the column name exactly as written. A table
                        ' whose column name differs leaves that field at its default without any
                        ' error.
                        If dtSpan.Columns.IndexOf("TenderMgnPerc") <> -1 Then
                            .TenderMgn = CDbl(dtSpan.Rows(x)("TenderMgnPerc")) * 100
                        End If
                        If dtSpan.Columns.IndexOf("TotalMgnPerc") <> -1 Then
                            .TotalMgnPerc = CDbl(dtSpan.Rows(x)("TotalMgnPerc")) * 100
                        End If
                        If dtSpan.Columns.IndexOf("additionalLongMgn") <> -1 Then
                            .AdditionalLongMgn = CDbl(dtSpan.Rows(x)("additionalLongMgn")) * 100
                        End If
                        If dtSpan.Columns.IndexOf("additionaalShortMgn") <> -1 Then
                            .AdditionalShortMgn = CDbl(dtSpan.Rows(x)("additionaalShortMgn")) * 100
                        End If
                        If dtSpan.Columns.IndexOf("SpecialLongMgn") <> -1 Then
                            .SpecialLongMgn = CDbl(dtSpan.Rows(x)("SpecialLongMgn")) * 100
                        End If
                        If dtSpan.Columns.IndexOf("SpecialShortMgn") <> -1 Then
                            .SpecialShortMgn = CDbl(dtSpan.Rows(x)("SpecialShortMgn")) * 100
                        End If
                        .SPANMgnByLot = CDbl(dtSpan.Rows(x)("SPANMgnByLot")) * 100
                        If dtSpan.Columns.IndexOf("TenderMgnByLot") <> -1 Then
                            .TenderMgnByLot = CDbl(dtSpan.Rows(x)("TenderMgnByLot")) * 100
                        End If
                        If dtSpan.Columns.IndexOf("AdditionalLongMGNLot") <> -1 Then
                            .AdditionalLongMgnByLot = CDbl(dtSpan.Rows(x)("AdditionalLongMGNLot")) * 100
                        End If
                        If dtSpan.Columns.IndexOf("AdditionalShortMGNLot") <> -1 Then
                            .AdditionalShortMgnByLot = CDbl(dtSpan.Rows(x)("AdditionalShortMGNLot")) * 100
                        End If
                        If dtSpan.Columns.IndexOf("SpecialLongMGNLot") <> -1 Then
                            .SpecialLongMgnByLot = CDbl(dtSpan.Rows(x)("SpecialLongMGNLot")) * 100
                        End If
                        If dtSpan.Columns.IndexOf("SpecialShortMGNLot") <> -1 Then
                            .SpecialShortMgnByLot = CDbl(dtSpan.Rows(x)("SpecialShortMGNLot")) * 100
                        End If
                        If dtSpan.Columns.IndexOf("TotLongMgnPerLot") <> -1 Then
                            .TotalLongMgnByLot = CDbl(dtSpan.Rows(x)("TotLongMgnPerLot")) * 100
                        End If
                        If dtSpan.Columns.IndexOf("TotShortMgnPerLot") <> -1 Then
                            .TotalShortMgnByLot = CDbl(dtSpan.Rows(x)("TotShortMgnPerLot")) * 100
                        End If

                        ' The send happens after every field of slot 199 has been written. The
                        ' replaced array takes effect for the next row's With target.
                        If (x + 1) Mod 200 = 0 Then
                            If x <> dtSpan.Rows.Count - 1 Then
                                oRes.PktCount = oRes.PktCount - 1
                                SendData2Clients(oRes, MessageCodes.UCX_SPAN_REQ_MSG, SocketID)
                                oRes.stCommSPANdata = New xHawkEyeStructures.mdlStructMCX.stCommodityLatestSPANData(199) {}
                            End If
                        End If
                    End With
                Next
                ' The closing packet always carries PktCount 0.
                oRes.PktCount = 0
                SendData2Clients(oRes, MessageCodes.UCX_SPAN_REQ_MSG, SocketID)
            Else
                SendErrorMsg(SocketID, FuncRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Latest UCX SPAN Request", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends client-wise turnover rows in packets of 50 under REQUEST_CLWISETO_MSG_UCX, reusing the
    ''' trade packet structure.
    ''' </summary>
    Public Sub ProcessUCXClwiseTORequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim FuncRes As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim oReq As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            oReq = Bytes2Struct(Bytes2Process, oReq.GetType())

            Dim dt As New DataTable
            FuncRes = g_oBusLogic.GetUCXClwiseTO(oReq)
            If FuncRes.bStatus = True Then
                Dim dtFO As New DataTable
                dtFO = CType(FuncRes.oRetObject, Data.DataTable)
                Dim oRes As New xHawkEyeStructures.mdlStructures.TradePositionRes
                oRes.TradePos = New xHawkEyeStructures.mdlStructures.TradePosition(49) {}
                ' For example, 75 rows give 2 packets of 50 and 25 rows, with counts 1 and 0.
                oRes.Pktcount = Math.Ceiling(dtFO.Rows.Count / 50)
                For i As Integer = 0 To dtFO.Rows.Count - 1
                    Dim a As Integer = i Mod 50
                    oRes.TradePos(a).ClientCode = dtFO.Rows(i).Item("ClientCode").ToString
                    ' Missing optional columns leave the field at its default. The terminal
                    ' handler instead sets an empty string.
                    If dtFO.Columns.IndexOf("ClientName") <> -1 Then
                        oRes.TradePos(a).ClientName = dtFO.Rows(i).Item("ClientName").ToString
                    End If
                    If dtFO.Columns.IndexOf("BranchCode") <> -1 Then
                        oRes.TradePos(a).Branchcode = dtFO.Rows(i).Item("BranchCode").ToString
                    End If
                    If dtFO.Columns.IndexOf("BranchName") <> -1 Then
                        oRes.TradePos(a).BranchName = dtFO.Rows(i).Item("BranchName").ToString
                    End If


                    ' Trade fields carry turnover data: TradedQty holds TotalTrades, TradeNo holds
                    ' TOver times 100, and TradePrice holds PerCen times 100. A receiver must
                    ' decode with the same mapping; for example, PerCen 12.5 arrives as 1250.
                    oRes.TradePos(a).TradedQty = dtFO.Rows(i).Item("TotalTrades")
                    oRes.TradePos(a).TradeNo = CDbl(dtFO.Rows(i).Item("TOver")) * 100
                    oRes.TradePos(a).TradePrice = CDbl(dtFO.Rows(i).Item("PerCen")) * 100

                    ' Slot 49 completes a packet, which is sent at once unless it holds the last
                    ' row.
                    If (i + 1) Mod 50 = 0 Then
                        If i <> dtFO.Rows.Count - 1 Then
                            oRes.Pktcount = oRes.Pktcount - 1
                            SendData2Clients(oRes, MessageCodes.REQUEST_CLWISETO_MSG_UCX, SocketID)
                            oRes.TradePos = New xHawkEyeStructures.mdlStructures.TradePosition(49) {}
                        End If
                    End If
                Next
                ' The final send always carries Pktcount 0 and goes out even when the table is
                ' empty.
                oRes.Pktcount = 0
                SendData2Clients(oRes, MessageCodes.REQUEST_CLWISETO_MSG_UCX, SocketID)
            Else
                SendErrorMsg(SocketID, FuncRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process UCX Client Wise TurnOver Request", MsgCd)
        End Try
    End Sub


    ''' <summary>
    ''' Sends own-versus-exchange market position rows in packets of 50 under
    ''' REQUEST_OURMKTPOSN_MSG_UCX, reusing the LongShortData structure.
    ''' </summary>
    Public Sub ProcessOurMktPosnUCXRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim FuncRes As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim oReq As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            oReq = Bytes2Struct(Bytes2Process, oReq.GetType())

            FuncRes = g_oBusLogic.GetOurMktPositionUCX(oReq)
            If FuncRes.bStatus = True Then
                Dim dtSpan As New DataTable
                dtSpan = CType(FuncRes.oRetObject, Data.DataTable)
                Dim oRes As New xHawkEyeStructures.mdlStructures.LongShortResponse
                oRes.LSData = New xHawkEyeStructures.mdlStructures.LongShortData(49) {}
                ' For example, 50 rows give 1 packet, sent only by the closing send with PktCount
                ' 0.
                oRes.PktCount = CInt(Math.Ceiling((dtSpan.Rows.Count / 50)))
                For x As Integer = 0 To dtSpan.Rows.Count - 1
                    Dim order As Integer = x Mod 50
                    With oRes.LSData(order)
                        .Exchange = dtSpan.Rows(x)("Exchange").ToString()
                        .ScripCodeNSE = dtSpan.Rows(x)("ScripCode").ToString()
                        .SymbolSeries = dtSpan.Rows(x)("SymbolSeries").ToString()
                        ' Fields are reused across meanings. LongCallAmt holds Bought,
                        ' ShortFuturesAmt holds Sold, ShortCallAmt holds Gross, LongPutAmt holds
                        ' Exposure, ShortPutAmt holds Booked, NetAmt holds M2MPl and
                        ' LongFuturesAmt holds PerCen, each times 100.
                        .LongCallAmt = CDbl(dtSpan.Rows(x)("Bought")) * 100
                        .ShortFuturesAmt = CDbl(dtSpan.Rows(x)("Sold")) * 100
                        .ShortCallAmt = CDbl(dtSpan.Rows(x)("Gross")) * 100
                        .LongPutAmt = CDbl(dtSpan.Rows(x)("Exposure")) * 100
                        .ShortPutAmt = CDbl(dtSpan.Rows(x)("Booked")) * 100
                        .NetAmt = CDbl(dtSpan.Rows(x)("M2MPl")) * 100
                        ' The two quantity columns are assigned without scaling: ShortPut holds
                        ' OurQty and Net holds ExchQty.
                        .ShortPut = dtSpan.Rows(x)("OurQty")
                        .Net = dtSpan.Rows(x)("ExchQty")
                        .LongFuturesAmt = CDbl(dtSpan.Rows(x)("PerCen")) * 100
                        .AtCheck = CDbl(dtSpan.Rows(x)("Atchk")) * 100
                        ' Slot 49 completes a packet, which is sent at once unless it holds the
                        ' table's last row.
                        If (x + 1) Mod 50 = 0 Then
                            If x <> dtSpan.Rows.Count - 1 Then
                                oRes.PktCount = oRes.PktCount - 1
                                SendData2Clients(oRes, MessageCodes.REQUEST_OURMKTPOSN_MSG_UCX, SocketID)
                                oRes.LSData = New xHawkEyeStructures.mdlStructures.LongShortData(49) {}
                            End If
                        End If

                    End With
                Next
                ' The closing packet always carries PktCount 0, including the case of an empty
                ' table.
                oRes.PktCount = 0
                SendData2Clients(oRes, MessageCodes.REQUEST_OURMKTPOSN_MSG_UCX, SocketID)
            Else
                SendErrorMsg(SocketID, FuncRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process UCX Our Market Position Request", MsgCd)
        End Try
    End Sub

End Module
