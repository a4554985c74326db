' Answers report requests from client sockets by streaming database rows back in fixed packets.
' Each handler turns the raw request bytes into a request structure with Bytes2Struct, asks
' g_oBusLogic for a DataTable, and copies the rows into a 50-slot array that SendData2Clients
' sends to the same socket. All handlers share one paging scheme. PktCount starts at the number of
' packets needed and counts down as each full packet goes out, and the closing packet carries
' PktCount 0. If the business call fails, its message is returned under the caller's message code,
' and an exception is logged and answered with a fixed text.
Imports System.Net.Sockets
Imports xHawkEyeStructures.mdlStructures
Imports ClientServer.mdlCommon
Imports ClassLibrary.mdlCommon
Imports System.Linq.Expressions
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports ClassLibrary
Imports xHawkEyeDataLayer

Partial Module mdlReq_xHawkEye

    ''' <summary>
    ''' Sends client-wise position limit rows as stTradingMemberLimitResponse packets under
    ''' ClientWisePosLimitRes, whatever Msgcd is. Msgcd is used only to tag error replies.
    ''' </summary>
    Public Sub ProcessClientWisePosnLimitRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim stClientPosReq As New ClientPosnRequest
            ' The new instance only supplies the target type; Bytes2Struct builds a separate
            ' structure from the bytes, and that result replaces it.
            stClientPosReq = CType(Bytes2Struct(Bytes2Process, stClientPosReq.GetType), ClientPosnRequest)
            ' The filter is the whole decoded request structure; the reply socket is the only
            ' other input. On success oRetObject is expected to hold a DataTable.
            Dim FuncRes As FuncResponse = g_oBusLogic.GetClientWisePosnLimitData(stClientPosReq)
            If FuncRes.bStatus Then
                Dim oTMLimitData As New DataTable
                oTMLimitData = CType(FuncRes.oRetObject, DataTable)
                Dim stTradePosReq As New stTradingMemberLimitResponse
                ' ReDim with upper bound 49 gives 50 slots, 0 to 49. The same 50 appears in the
                ' Ceiling division, the Mod and the flush test, so all four must change together.
                ReDim stTradePosReq.stTMLimitData(49)
                ' Worked example: 120 rows give Ceiling(2.4) = 3. The in-loop sends carry 2 and
                ' then 1, and the closing send carries 0. Exactly 100 rows start at 2 and send 1
                ' and then 0. An empty table gives 0, and a single all-default packet is sent.
                stTradePosReq.PktCount = Math.Ceiling(oTMLimitData.Rows.Count / 50)
                Dim Index As Integer
                For i As Integer = 0 To oTMLimitData.Rows.Count - 1
                    ' Row i lands in slot i Mod 50, so rows 0-49, 50-99 and so on reuse slots 0-49
                    ' of successive packets.
                    Index = i Mod 50
                    stTradePosReq.stTMLimitData(Index).TMCode = oTMLimitData.Rows(i).Item("TMCode").ToString.Trim
                    stTradePosReq.stTMLimitData(Index).Symbol = oTMLimitData.Rows(i).Item("SymbolSeries").ToString.Trim
                    ' LimitQty, ActualQty and NPH are assigned without conversion, so the column
                    ' values must convert implicitly to the field types. Otherwise an exception
                    ' ends the loop and the error reply follows.
                    stTradePosReq.stTMLimitData(Index).LimitQty = oTMLimitData.Rows(i).Item("LimitQty")
                    stTradePosReq.stTMLimitData(Index).ActualQty = oTMLimitData.Rows(i).Item("ActualQty")
                    ' Ratio columns are sent scaled by 100; for example 0.125 becomes 12.5.
                    stTradePosReq.stTMLimitData(Index).Percent = CDbl(oTMLimitData.Rows(i).Item("Percentage")) * 100
                    stTradePosReq.stTMLimitData(Index).NPH = oTMLimitData.Rows(i).Item("NPH")
                    stTradePosReq.stTMLimitData(Index).NPHPercent = CDbl(oTMLimitData.Rows(i).Item("NPHPercent")) * 100
                    ' True after rows 49, 99, 149 and so on, when the current packet has just been
                    ' filled.
                    If (i + 1) Mod 50 = 0 Then
                        ' A full packet that also holds the last row is not sent here. The closing
                        ' send after the loop sends it, so it goes out with PktCount 0 instead of
                        ' 1.
                        If i <> oTMLimitData.Rows.Count - 1 Then
                            ' The decrement comes before the send, so each in-loop packet reports
                            ' how many packets still follow it.
                            stTradePosReq.PktCount -= 1
                            SendData2Clients(stTradePosReq, MessageCodes.ClientWisePosLimitRes, SocketID)
                            ' A fresh array replaces the sent one. Without it, a shorter final
                            ' packet would still carry the previous chunk's rows in its unused
                            ' slots.
                            ReDim stTradePosReq.stTMLimitData(49)
                        End If
                    End If
                Next
                ' PktCount 0 marks the closing packet. It holds the remaining rows, which may fill
                ' only some of the 50 slots, or no rows at all when the table is empty.
                stTradePosReq.PktCount = 0
                SendData2Clients(stTradePosReq, MessageCodes.ClientWisePosLimitRes, SocketID)
            Else
                ' The failure text comes from the business layer and is sent under the request's
                ' own message code, not the response code.
                SendErrorMsg(SocketID, FuncRes.Msg, Msgcd)
                Return
            End If
        Catch ex As Exception
            ' An exception after some packets have gone out still produces this error reply, so a
            ' client may receive partial data followed by an error.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Cient Wise Position Limit Data Request", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Streams trade rows for a client code and branch code as TradePositionRes packets. sType
    ''' selects both the business query and the reply code: TB, TN, TD or BD.
    ''' </summary>
    Public Sub ProcessCustTradesRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sType As String, ByVal MsgCd As MessageCodes)
        Try
            Dim stTradesReq As New NetMarginBrWiseRequest
            ' The request is decoded as NetMarginBrWiseRequest; only CLCode and BrCode are used,
            ' both trimmed before the query.
            stTradesReq = CType(Bytes2Struct(Bytes2Process, stTradesReq.GetType), NetMarginBrWiseRequest)
            Dim oCustTradesData As New DataTable
            Dim FuncRes As FuncResponse = g_oBusLogic.GetCustTradesData(stTradesReq.CLCode.Trim, stTradesReq.BrCode.Trim, sType)

            ' Records the request against this socket in the server's display before the query
            ' result is checked, so failed requests are recorded too.
            UpdateGrid(SocketID, "Client Trades Req For " & stTradesReq.BrCode.ToString, "", "", "")
            If FuncRes.bStatus Then
                Dim oCustTrades As New DataTable
                oCustTrades = CType(FuncRes.oRetObject, DataTable)
                Dim stCustomerTrades As New TradePositionRes
                ReDim stCustomerTrades.TradePos(49)
                ' Same countdown as the position-limit handler: Ceiling(rows / 50) packets, the
                ' last one sent with Pktcount 0.
                stCustomerTrades.Pktcount = Math.Ceiling(oCustTrades.Rows.Count / 50)
                Dim iIndex As Integer
                For i As Integer = 0 To oCustTrades.Rows.Count - 1
                    iIndex = i Mod 50
                    stCustomerTrades.TradePos(iIndex).Branchcode = oCustTrades.Rows(i).Item("BranchID").ToString
                    stCustomerTrades.TradePos(iIndex).ScripCode = oCustTrades.Rows(i).Item("ScripCode").ToString
                    stCustomerTrades.TradePos(iIndex).ScripCodeNse = oCustTrades.Rows(i).Item("ScripCodeNse").ToString
                    stCustomerTrades.TradePos(iIndex).SymbolSeries = oCustTrades.Rows(i).Item("SymbolSeries").ToString
                    stCustomerTrades.TradePos(iIndex).Series = oCustTrades.Rows(i).Item("Series").ToString
                    stCustomerTrades.TradePos(iIndex).Buysell = oCustTrades.Rows(i).Item("Buysell")
                    stCustomerTrades.TradePos(iIndex).TradedQty = oCustTrades.Rows(i).Item("TradeQty")
                    ' Trade price is sent multiplied by 100; for example 245.5 becomes 24550.
                    stCustomerTrades.TradePos(iIndex).TradePrice = CDbl(oCustTrades.Rows(i).Item("TrdPrice")) * 100
                    stCustomerTrades.TradePos(iIndex).OrderNo = oCustTrades.Rows(i).Item("OrderNo")
                    ' CDate on a null cell throws, so one row without an order or trade time ends
                    ' the stream with the error reply.
                    stCustomerTrades.TradePos(iIndex).Ordertime = SecondsFrom1980(CDate(oCustTrades.Rows(i).Item("Ordertime")))
                    stCustomerTrades.TradePos(iIndex).TradeNo = oCustTrades.Rows(i).Item("TradeNo")
                    stCustomerTrades.TradePos(iIndex).TerminalID = oCustTrades.Rows(i).Item("TerminalID")
                    stCustomerTrades.TradePos(iIndex).TradeTime = SecondsFrom1980(CDate(oCustTrades.Rows(i).Item("TradedTime")))
                    If (i + 1) Mod 50 = 0 Then
                        If i <> oCustTrades.Rows.Count - 1 Then
                            stCustomerTrades.Pktcount -= 1
                            ' Matching is exact and case-sensitive on sType as passed. Any value
                            ' other than the four listed builds the packets but sends nothing.
                            If sType = "TB" Then
                                SendData2Clients(stCustomerTrades, MessageCodes.TradeRes, SocketID)
                            ElseIf sType = "TN" Then
                                SendData2Clients(stCustomerTrades, MessageCodes.TradeRNRes, SocketID)
                            ElseIf sType = "TD" Then
                                SendData2Clients(stCustomerTrades, MessageCodes.TradeRDRes, SocketID)
                            ElseIf sType = "BD" Then
                                SendData2Clients(stCustomerTrades, MessageCodes.BrWiseTradeRDRes, SocketID)
                            End If
                            ' Clears the slots so stale trades do not reappear in a shorter
                            ' closing packet.
                            ReDim stCustomerTrades.TradePos(49)
                        End If
                    End If
                Next
                ' The closing packet is tagged with the same message code chosen for the in-loop
                ' packets, so the client sees one code for the whole stream.
                stCustomerTrades.Pktcount = 0
                If sType = "TB" Then
                    SendData2Clients(stCustomerTrades, MessageCodes.TradeRes, SocketID)
                ElseIf sType = "TN" Then
                    SendData2Clients(stCustomerTrades, MessageCodes.TradeRNRes, SocketID)
                ElseIf sType = "TD" Then
                    SendData2Clients(stCustomerTrades, MessageCodes.TradeRDRes, SocketID)
                ElseIf sType = "BD" Then
                    SendData2Clients(stCustomerTrades, MessageCodes.BrWiseTradeRDRes, SocketID)
                End If
            Else
                ' The query's failure text goes back under MsgCd; no trade packets are sent.
                SendErrorMsg(SocketID, FuncRes.Msg, MsgCd)
                Return
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Customer Trade Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Streams client-wise turnover rows. The request's Segment field is overwritten with sSegment,
    ''' which also picks the reply code: B, N, C, F or CF.
    ''' </summary>
    Public Sub ProcessCustTOverRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sSegment As String, ByVal MsgCd As MessageCodes)
        Try
            Dim stCustTOverReq As New ClientPosnRequest
            stCustTOverReq = CType(Bytes2Struct(Bytes2Process, stCustTOverReq.GetType), ClientPosnRequest)
            ' Replaces any segment carried in the request bytes, so the business layer sees the
            ' caller's segment, trimmed.
            stCustTOverReq.Segment = sSegment.Trim
            Dim oCustTOverData As New DataTable
            ' The query is chosen by this handler, while the segment only changes the request
            ' contents and the reply code.
            Dim FuncRes As FuncResponse = g_oBusLogic.GetCustWiseTOver(stCustTOverReq)

            If FuncRes.bStatus Then
                Dim oCustTOver As New DataTable
                oCustTOver = CType(FuncRes.oRetObject, DataTable)
                Dim stCustomerTOver As New TradePositionRes
                ReDim stCustomerTOver.TradePos(49)
                stCustomerTOver.Pktcount = Math.Ceiling(oCustTOver.Rows.Count / 50)
                Dim iIndex As Integer
                For i As Integer = 0 To oCustTOver.Rows.Count - 1
                    iIndex = i Mod 50
                    stCustomerTOver.TradePos(iIndex).ClientCode = oCustTOver.Rows(i).Item("ClientCode").ToString
                    ' ClientName, BranchCode and ZoneCode are optional columns. Each is checked by
                    ' name on every row, and an absent column yields an empty string rather than
                    ' an error.
                    If oCustTOver.Columns.IndexOf("ClientName") <> -1 Then
                        stCustomerTOver.TradePos(iIndex).ClientName = oCustTOver.Rows(i).Item("ClientName").ToString
                    Else
                        stCustomerTOver.TradePos(iIndex).ClientName = ""
                    End If
                    If oCustTOver.Columns.IndexOf("BranchCode") <> -1 Then
                        stCustomerTOver.TradePos(iIndex).Branchcode = oCustTOver.Rows(i).Item("BranchCode").ToString
                    Else
                        stCustomerTOver.TradePos(iIndex).Branchcode = ""
                    End If
                    If oCustTOver.Columns.IndexOf("ZoneCode") <> -1 Then
                        ' The ZoneCode column is carried in the BranchName field of the packet.
                        stCustomerTOver.TradePos(iIndex).BranchName = oCustTOver.Rows(i).Item("ZoneCode").ToString
                    Else
                        stCustomerTOver.TradePos(iIndex).BranchName = ""
                    End If
                    ' The trade-position fields are reused for other meanings here: TradedQty
                    ' holds the trade count, TradeNo the turnover times 100, and TradePrice the
                    ' percentage times 100. For example, a TOver of 1500.25 becomes 150025.
                    stCustomerTOver.TradePos(iIndex).TradedQty = oCustTOver.Rows(i).Item("TotalTrades")
                    stCustomerTOver.TradePos(iIndex).TradeNo = CDbl(oCustTOver.Rows(i).Item("TOver")) * 100
                    stCustomerTOver.TradePos(iIndex).TradePrice = CDbl(oCustTOver.Rows(i).Item("PerCen")) * 100
                    If (i + 1) Mod 50 = 0 Then
                        If i <> oCustTOver.Rows.Count - 1 Then
                            stCustomerTOver.Pktcount -= 1
                            ' Comparison uses sSegment untrimmed, while the request got the
                            ' trimmed value. A padded segment is queried but matches no reply
                            ' code, so nothing is sent.
                            If sSegment = "B" Then
                                SendData2Clients(stCustomerTOver, MessageCodes.BrCodewiseTOverRes, SocketID)
                            ElseIf sSegment = "N" Then
                                SendData2Clients(stCustomerTOver, MessageCodes.BrCodeWiseTOverNRes, SocketID)
                            ElseIf sSegment = "C" Then
                                SendData2Clients(stCustomerTOver, MessageCodes.BrWiseTurnOverRes, SocketID)
                            ElseIf sSegment = "F" Then
                                SendData2Clients(stCustomerTOver, MessageCodes.BrWiseTurnOverRes_Fut, SocketID)
                            ElseIf sSegment = "CF" Then
                                SendData2Clients(stCustomerTOver, MessageCodes.BrWiseTurnOverRes_CurrFut, SocketID)
                            End If
                            ReDim stCustomerTOver.TradePos(49)
                        End If
                    End If
                Next
                ' Final packet with Pktcount 0; its unused slots hold the defaults from the last
                ' ReDim.
                stCustomerTOver.Pktcount = 0
                If sSegment = "B" Then
                    SendData2Clients(stCustomerTOver, MessageCodes.BrCodewiseTOverRes, SocketID)
                ElseIf sSegment = "N" Then
                    SendData2Clients(stCustomerTOver, MessageCodes.BrCodeWiseTOverNRes, SocketID)
                ElseIf sSegment = "C" Then
                    SendData2Clients(stCustomerTOver, MessageCodes.BrWiseTurnOverRes, SocketID)
                ElseIf sSegment = "F" Then
                    SendData2Clients(stCustomerTOver, MessageCodes.BrWiseTurnOverRes_Fut, SocketID)
                ElseIf sSegment = "CF" Then
                    SendData2Clients(stCustomerTOver, MessageCodes.BrWiseTurnOverRes_CurrFut, SocketID)
                End If
            Else
                ' On failure no turnover packets are sent, only this message under MsgCd.
                SendErrorMsg(SocketID, FuncRes.Msg, MsgCd)
                Return
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Customer Wise TurnOver Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Streams commodity turnover rows through GetCustWiseCommTOver. The packet layout matches the
    ''' client-wise turnover handler, and the segments are M, N, MN and S.
    ''' </summary>
    Public Sub ProcessCustCommTOverRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sSegment As String, ByVal MsgCd As MessageCodes)
        Try
            Dim stCustTOverReq As New ClientPosnRequest
            stCustTOverReq = CType(Bytes2Struct(Bytes2Process, stCustTOverReq.GetType), ClientPosnRequest)
            stCustTOverReq.Segment = sSegment.Trim
            Dim oCustTOverData As New DataTable
            Dim FuncRes As FuncResponse = g_oBusLogic.GetCustWiseCommTOver(stCustTOverReq)

            If FuncRes.bStatus Then
                Dim oCustTOver As New DataTable
                oCustTOver = CType(FuncRes.oRetObject, DataTable)
                Dim stCustomerTOver As New TradePositionRes
                ReDim stCustomerTOver.TradePos(49)
                stCustomerTOver.Pktcount = Math.Ceiling(oCustTOver.Rows.Count / 50)
                Dim iIndex As Integer
                For i As Integer = 0 To oCustTOver.Rows.Count - 1
                    iIndex = i Mod 50
                    stCustomerTOver.TradePos(iIndex).ClientCode = oCustTOver.Rows(i).Item("ClientCode").ToString
                    ' Unlike the other turnover handlers, absent optional columns have no Else
                    ' branch. Those fields keep the defaults of the freshly dimensioned array
                    ' (Nothing for strings) rather than an empty string.
                    If oCustTOver.Columns.IndexOf("ClientName") <> -1 Then
                        stCustomerTOver.TradePos(iIndex).ClientName = oCustTOver.Rows(i).Item("ClientName").ToString
                    End If
                    If oCustTOver.Columns.IndexOf("BranchCode") <> -1 Then
                        stCustomerTOver.TradePos(iIndex).Branchcode = oCustTOver.Rows(i).Item("BranchCode").ToString
                    End If
                    ' The branch name comes from a BranchName column here, not from ZoneCode.
                    If oCustTOver.Columns.IndexOf("BranchName") <> -1 Then
                        stCustomerTOver.TradePos(iIndex).BranchName = oCustTOver.Rows(i).Item("BranchName").ToString
                    End If
                    stCustomerTOver.TradePos(iIndex).TradedQty = oCustTOver.Rows(i).Item("TotalTrades")
                    ' Same reuse of fields as the other turnover handlers: TradeNo holds turnover
                    ' times 100 and TradePrice holds the percentage times 100.
                    stCustomerTOver.TradePos(iIndex).TradeNo = CDbl(oCustTOver.Rows(i).Item("TOver")) * 100
                    stCustomerTOver.TradePos(iIndex).TradePrice = CDbl(oCustTOver.Rows(i).Item("PerCen")) * 100
                    If (i + 1) Mod 50 = 0 Then
                        If i <> oCustTOver.Rows.Count - 1 Then
                            stCustomerTOver.Pktcount -= 1
                            ' S maps to the strike turnover reply; any other segment outside M, N,
                            ' MN and S sends no packets.
                            If sSegment = "M" Then
                                SendData2Clients(stCustomerTOver, MessageCodes.CustWiseCommTOverRes, SocketID)
                            ElseIf sSegment = "N" Then
                                SendData2Clients(stCustomerTOver, MessageCodes.CustWiseCommNTOverRes, SocketID)
                            ElseIf sSegment = "MN" Then
                                SendData2Clients(stCustomerTOver, MessageCodes.CustWiseCommMNET_TOverRes, SocketID)
                            ElseIf sSegment = "S" Then
                                SendData2Clients(stCustomerTOver, MessageCodes.CustWiseStrikeTOverRes, SocketID)
                            End If
                            ReDim stCustomerTOver.TradePos(49)
                        End If
                    End If
                Next
                ' Closing packet with Pktcount 0, sent under the same segment-chosen reply code.
                stCustomerTOver.Pktcount = 0
                If sSegment = "M" Then
                    SendData2Clients(stCustomerTOver, MessageCodes.CustWiseCommTOverRes, SocketID)
                ElseIf sSegment = "N" Then
                    SendData2Clients(stCustomerTOver, MessageCodes.CustWiseCommNTOverRes, SocketID)
                ElseIf sSegment = "MN" Then
                    SendData2Clients(stCustomerTOver, MessageCodes.CustWiseCommMNET_TOverRes, SocketID)
                ElseIf sSegment = "S" Then
                    SendData2Clients(stCustomerTOver, MessageCodes.CustWiseStrikeTOverRes, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, FuncRes.Msg, MsgCd)
                Return
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Customer Wise TurnOver Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Streams currency turnover rows through GetCustWiseCurrTOver. It follows the same paging as
    ''' the other handlers but recognises only the M, N and MN segments.
    ''' </summary>
    Public Sub ProcessCustCurrTOverRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sSegment As String, ByVal MsgCd As MessageCodes)
        Try
            Dim stCustTOverReq As New ClientPosnRequest
            stCustTOverReq = CType(Bytes2Struct(Bytes2Process, stCustTOverReq.GetType), ClientPosnRequest)
            stCustTOverReq.Segment = sSegment.Trim
            Dim oCustTOverData As New DataTable
            Dim FuncRes As FuncResponse = g_oBusLogic.GetCustWiseCurrTOver(stCustTOverReq)

            If FuncRes.bStatus Then
                Dim oCustTOver As New DataTable
                oCustTOver = CType(FuncRes.oRetObject, DataTable)
                Dim stCustomerTOver As New TradePositionRes
                ReDim stCustomerTOver.TradePos(49)
                stCustomerTOver.Pktcount = Math.Ceiling(oCustTOver.Rows.Count / 50)
                Dim iIndex As Integer
                For i As Integer = 0 To oCustTOver.Rows.Count - 1
                    iIndex = i Mod 50
                    stCustomerTOver.TradePos(iIndex).ClientCode = oCustTOver.Rows(i).Item("ClientCode").ToString
                    ' Missing optional columns are sent as empty strings, matching the client-wise
                    ' turnover handler and not the commodity one.
                    If oCustTOver.Columns.IndexOf("ClientName") <> -1 Then
                        stCustomerTOver.TradePos(iIndex).ClientName = oCustTOver.Rows(i).Item("ClientName").ToString
                    Else
                        stCustomerTOver.TradePos(iIndex).ClientName = ""
                    End If
                    If oCustTOver.Columns.IndexOf("BranchCode") <> -1 Then
                        stCustomerTOver.TradePos(iIndex).Branchcode = oCustTOver.Rows(i).Item("BranchCode").ToString
                    Else
                        stCustomerTOver.TradePos(iIndex).Branchcode = ""
                    End If
                    If oCustTOver.Columns.IndexOf("BranchName") <> -1 Then
                        stCustomerTOver.TradePos(iIndex).BranchName = oCustTOver.Rows(i).Item("BranchName").ToString
                    Else
                        stCustomerTOver.TradePos(iIndex).BranchName = ""
                    End If
                    stCustomerTOver.TradePos(iIndex).TradedQty = oCustTOver.Rows(i).Item("TotalTrades")
                    ' Turnover and percentage are scaled by 100 into the reused TradeNo and
                    ' TradePrice fields; a percentage of 3.75 becomes 375.
                    stCustomerTOver.TradePos(iIndex).TradeNo = CDbl(oCustTOver.Rows(i).Item("TOver")) * 100
                    stCustomerTOver.TradePos(iIndex).TradePrice = CDbl(oCustTOver.Rows(i).Item("PerCen")) * 100
                    If (i + 1) Mod 50 = 0 Then
                        If i <> oCustTOver.Rows.Count - 1 Then
                            stCustomerTOver.Pktcount -= 1
                            ' No S branch exists here, so an S segment is queried and packed but
                            ' never sent.
                            If sSegment = "M" Then
                                SendData2Clients(stCustomerTOver, MessageCodes.CustWiseCurrCommTOverRes, SocketID)
                            ElseIf sSegment = "N" Then
                                SendData2Clients(stCustomerTOver, MessageCodes.CustWiseCurrCommNTOverRes, SocketID)
                            ElseIf sSegment = "MN" Then
                                SendData2Clients(stCustomerTOver, MessageCodes.CustWiseCurrMNET_TOverRes, SocketID)
                            End If
                            ReDim stCustomerTOver.TradePos(49)
                        End If
                    End If
                Next
                ' The closing send marks the end of the stream with Pktcount 0. An empty result
                ' still produces this single packet.
                stCustomerTOver.Pktcount = 0
                If sSegment = "M" Then
                    SendData2Clients(stCustomerTOver, MessageCodes.CustWiseCurrCommTOverRes, SocketID)
                ElseIf sSegment = "N" Then
                    SendData2Clients(stCustomerTOver, MessageCodes.CustWiseCurrCommNTOverRes, SocketID)
                ElseIf sSegment = "MN" Then
                    SendData2Clients(stCustomerTOver, MessageCodes.CustWiseCurrMNET_TOverRes, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, FuncRes.Msg, MsgCd)
                Return
            End If
        Catch ex As Exception
            ' Shares the error text with the other turnover handlers, so the reply does not say
            ' which segment failed.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Customer Wise TurnOver Request", MsgCd)
        End Try
    End Sub


End Module
