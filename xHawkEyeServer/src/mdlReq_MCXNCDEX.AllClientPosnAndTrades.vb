' Handles commodity-segment client requests that arrive on a socket. Each Process routine turns
' the raw request bytes into a request structure with Bytes2Struct and asks g_oBusLogic for a
' table of positions, trades or combined figures. It then streams the rows back to the same
' SocketID in fixed-size packets through SendData2Clients: position reports go out 100 rows per
' packet, trades 50 and the intraday combined report 150. Each packet sent carries a count of
' packets still to come, which is 0 on the last one, so the client can tell when a report is
' complete. A failed business call ends in SendErrorMsg with the caller's message code, and an
' exception is logged with ErrorLog before the same reply.
Imports ClientServer.mdlCommon
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports xHawkEyeDataLayer.mdlXHawkEyeDL
Imports PointerStructures
Imports xHawkEyeStructures.mdlStructMCX
Imports xHawkEyeStructures.mdlStructNCDEX
Imports xHawkEyeStructures.mdlStructNSEFO

Partial Module mdlReq_MCXNCDEX

    ''' <summary>
    ''' Serves the offline all-client BOD position report. Rows from GetCommodityClPosnBodoffline
    ''' are packed 100 per stMCXClientPosnResponse, and each packet carries the ledger balance and a
    ''' Pktcount of packets still to follow. Packets are sent only when segment is "MCX". An empty
    ''' table sends nothing at all, not even an empty packet.
    ''' </summary>
    Public Sub ProcessMCXALLClientPosnBODPosnNewRequestoffline(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal msgcd As MessageCodes)
        Try
            Dim objRequest As New ClientPosnRequest
            ' Bytes2Struct maps the raw bytes onto a ClientPosnRequest; the New instance only
            ' supplies the target type.
            objRequest = CType(Bytes2Struct(Bytes2Process, objRequest.GetType()), ClientPosnRequest)
            ' The request gets the trimmed segment, while the send checks further down test
            ' segment as it was passed in.
            objRequest.Segment = segment.Trim
            Dim oResponse As FuncResponse
            oResponse = g_oBusLogic.GetCommodityClPosnBodoffline(objRequest)

            ''***** Code to Send Limited 100 Clients Per Packet 20Dec'2014
            If oResponse.bStatus Then
                ' oRetObject must hold a stClientDetails on success; any other type fails the
                ' CType and lands in the Catch.
                Dim objClientData As stClientDetails = CType(oResponse.oRetObject, stClientDetails)
                Dim bnextPkt As Boolean = False
                Dim objStructClPosn_MCX As stMCXClientPosnResponse
                ' Worked example: 250 rows gives Ceiling(2.5) = 3 packets. The counter is
                ' decremented before each send, so the packets carry 2, 1 and 0.
                Dim Pktcnt As Integer = CInt(Math.Ceiling(objClientData.dtClientData.Rows.Count / 100)) '' For Sending Limited Clients
                objStructClPosn_MCX.Pktcount = Pktcnt
                ' Fixed 100-slot buffer indexed by j. Slots that a packet doesn't fill keep their
                ' default values.
                objStructClPosn_MCX.stMCXBaseData = New stMCXClPosnData(100 - 1) {}
                objStructClPosn_MCX.LedgerBal = objClientData.LedgerBal
                Dim Dt As DataTable
                Dim j As Integer
                Dt = objClientData.dtClientData
                j = 0

                For i As Integer = 0 To Dt.Rows.Count - 1
                    ' Slot 99 is the last in the buffer, so this row is written there and the full
                    ' packet goes out at once. The buffer is then replaced and j restarted, and
                    ' bnextPkt is cleared because nothing is pending.
                    If j = 99 Then
                        bnextPkt = False
                        Pktcnt -= 1
                        objStructClPosn_MCX.Pktcount = Pktcnt
                        ConvertDtSttoStruMCXoffline(objStructClPosn_MCX, Dt.Rows(i), j, False)
                        If segment = "MCX" Then
                            SendData2Clients(objStructClPosn_MCX, MessageCodes.MCX_CLIENTPOSNBOD_RES_OFFLINE, SocketID)
                        End If

                        objStructClPosn_MCX.stMCXBaseData = New stMCXClPosnData(100 - 1) {}
                        j = 0
                    Else
                        ' bnextPkt marks that the buffer holds rows that have not been sent yet.
                        bnextPkt = True
                        ConvertDtSttoStruMCXoffline(objStructClPosn_MCX, Dt.Rows(i), j, False)
                        j += 1
                    End If
                Next
                ' Flushes a partial last packet, for example rows 200 to 249 of a 250-row table in
                ' slots 0 to 49 with Pktcount 0. When the row count is an exact multiple of 100,
                ' the loop has already sent the last packet and this step is skipped.
                If bnextPkt Then
                    Pktcnt -= 1
                    objStructClPosn_MCX.Pktcount = Pktcnt
                    If segment = "MCX" Then
                        SendData2Clients(objStructClPosn_MCX, MessageCodes.MCX_CLIENTPOSNBOD_RES_OFFLINE, SocketID)
                    End If
                End If
            Else
                ' Business-layer failure: its message is passed to the client under the request's
                ' own message code.
                SendErrorMsg(SocketID, oResponse.Msg, msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' The label is filled only for "MCX", so any other segment gets a message with an
            ' empty segment name.
            Dim preSegment As String = ""
            If segment = "MCX" Then
                preSegment = "MCX"
            End If
            SendErrorMsg(SocketID, "Unable to Process " & preSegment & " All Client Position With BOD Request", msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the all-segment combined report with the same 100-rows-per-packet paging as the BOD
    ''' position routine. Rows are packed into stAllSegmentCombinedResponse by
    ''' ConvertDtSttoStruAllseg, with no ledger balance and no segment test, so every packet is sent
    ''' under Get_All_Segments_Combined.
    ''' </summary>
    Public Sub ProcessAllSegCombinedReportRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal msgcd As MessageCodes)
        Try
            Dim objRequest As New ClientPosnRequest
            objRequest = CType(Bytes2Struct(Bytes2Process, objRequest.GetType()), ClientPosnRequest)
            Dim oResponse As FuncResponse
            oResponse = g_oBusLogic.GetAllSegmentCombined(objRequest)

            ''***** Code to Send Limited 100 Clients Per Packet 20Dec'2014
            If oResponse.bStatus Then
                Dim objClientData As stClientDetails = CType(oResponse.oRetObject, stClientDetails)
                Dim bnextPkt As Boolean = False
                Dim objStruct As stAllSegmentCombinedResponse
                Dim Pktcnt As Integer = CInt(Math.Ceiling(objClientData.dtClientData.Rows.Count / 100)) '' For Sending Limited Clients
                objStruct.PktCount = Pktcnt
                objStruct.ostAllSegmentCombData = New stAllSegmentCombinedData(100 - 1) {}
                Dim Dt As DataTable
                Dim j As Integer
                Dt = objClientData.dtClientData
                j = 0
                For i As Integer = 0 To Dt.Rows.Count - 1
                    ' The row that lands in slot 99 completes the packet, which is sent with the
                    ' decremented count before a fresh buffer is allocated.
                    If j = 99 Then
                        bnextPkt = False
                        Pktcnt -= 1
                        objStruct.PktCount = Pktcnt
                        ConvertDtSttoStruAllseg(objStruct, Dt.Rows(i), j, False)
                        SendData2Clients(objStruct, MessageCodes.Get_All_Segments_Combined, SocketID)
                        objStruct.ostAllSegmentCombData = New stAllSegmentCombinedData(100 - 1) {}
                        j = 0
                    Else
                        bnextPkt = True
                        ConvertDtSttoStruAllseg(objStruct, Dt.Rows(i), j, False)
                        j += 1
                    End If
                Next
                ' Sends the leftover rows when the table size is not a multiple of 100; this last
                ' packet always carries a count of 0.
                If bnextPkt Then
                    Pktcnt -= 1
                    objStruct.PktCount = Pktcnt
                    SendData2Clients(objStruct, MessageCodes.Get_All_Segments_Combined, SocketID)
                End If

            Else
                SendErrorMsg(SocketID, oResponse.Msg, msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process  All Segment Combined Report", msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Online NCDEX BOD position report, reusing the MCX response structure and
    ''' ConvertDtSttoStruMCX. Paging matches the offline MCX routine. Packets go out under
    ''' NCDEX_CLIENTPOSNBOD_RES only when segment is "NCDEX", and the exception message names no
    ''' segment.
    ''' </summary>
    Public Sub ProcessNCDEXALLClientPosnBODPosnNewRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal msgcd As MessageCodes)
        Try
            Dim objRequest As New ClientPosnRequest
            objRequest = CType(Bytes2Struct(Bytes2Process, objRequest.GetType()), ClientPosnRequest)
            Dim oResponse As FuncResponse
            objRequest.Segment = segment.Trim
            oResponse = g_oBusLogic.GetCommodityClPosnBod(objRequest)


            ''***** Code to Send Limited 100 Clients Per Packet 20Dec'2014
            If oResponse.bStatus Then
                Dim objClientData As stClientDetails = CType(oResponse.oRetObject, stClientDetails)
                Dim bnextPkt As Boolean = False
                Dim objStructClPosn_MCX As stMCXClientPosnResponse
                Dim Pktcnt As Integer = CInt(Math.Ceiling(objClientData.dtClientData.Rows.Count / 100)) '' For Sending Limited Clients
                objStructClPosn_MCX.Pktcount = Pktcnt
                objStructClPosn_MCX.stMCXBaseData = New stMCXClPosnData(100 - 1) {}
                objStructClPosn_MCX.LedgerBal = objClientData.LedgerBal
                Dim Dt As DataTable
                Dim j As Integer
                Dt = objClientData.dtClientData
                j = 0
                For i As Integer = 0 To Dt.Rows.Count - 1
                    ' A full packet of 100 rows is sent here, and the next row starts again at
                    ' slot 0 of a new buffer.
                    If j = 99 Then
                        bnextPkt = False
                        Pktcnt -= 1
                        objStructClPosn_MCX.Pktcount = Pktcnt
                        ConvertDtSttoStruMCX(objStructClPosn_MCX, Dt.Rows(i), j, False)
                        If segment = "NCDEX" Then
                            SendData2Clients(objStructClPosn_MCX, MessageCodes.NCDEX_CLIENTPOSNBOD_RES, SocketID)
                        End If
                        objStructClPosn_MCX.stMCXBaseData = New stMCXClPosnData(100 - 1) {}
                        j = 0
                    Else
                        bnextPkt = True
                        ConvertDtSttoStruMCX(objStructClPosn_MCX, Dt.Rows(i), j, False)
                        j += 1
                    End If
                Next
                If bnextPkt Then
                    Pktcnt -= 1
                    objStructClPosn_MCX.Pktcount = Pktcnt
                    If segment = "NCDEX" Then
                        SendData2Clients(objStructClPosn_MCX, MessageCodes.NCDEX_CLIENTPOSNBOD_RES, SocketID)
                    End If
                End If
            Else
                SendErrorMsg(SocketID, oResponse.Msg, msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process  All Client Position With BOD Request", msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Per-client BOD position request served from GetFamCommodityClPosnBod. It first records the
    ''' request against the socket through UpdateGrid, then pages the rows 100 per packet. The
    ''' segment picks the message code: MCX_CLIENT_CLPOSNBOD_RES for "MCX" and
    ''' MCXCUR_CLIENT_CLPOSNBOD_RES for "MXU". Any other segment sends nothing.
    ''' </summary>
    Public Sub ProcessFamMCXClientPosnBODRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal Msgcd As MessageCodes)
        Try
            Dim objRequest As New ClientPosnRequest
            objRequest = CType(Bytes2Struct(Bytes2Process, objRequest.GetType()), ClientPosnRequest)
            Dim oResponse As FuncResponse
            objRequest.Segment = segment.Trim
            oResponse = g_oBusLogic.GetFamCommodityClPosnBod(objRequest)
            ' The grid entry is written before the status is checked, so failed requests are
            ' recorded too; segments other than MCX and MXU write no entry.
            If segment.Trim = "MCX" Then
                UpdateGrid(SocketID, "MCX BOD Posn Req For " & objRequest.ClientCode.Trim, "", "", "")
            ElseIf segment.Trim = "MXU" Then
                UpdateGrid(SocketID, "MCX-SX BOD Posn Req For " & objRequest.ClientCode.Trim, "", "", "")
            End If
            If oResponse.bStatus Then
                Dim objClientData As stClientDetails = CType(oResponse.oRetObject, stClientDetails)
                Dim bnextPkt As Boolean = False
                Dim objStructClPosn_MCX As stMCXClientPosnResponse
                Dim Pktcnt As Integer = CInt(Math.Ceiling(objClientData.dtClientData.Rows.Count / 100)) '' For Sending Limited Clients
                objStructClPosn_MCX.Pktcount = Pktcnt
                objStructClPosn_MCX.stMCXBaseData = New stMCXClPosnData(100 - 1) {}
                objStructClPosn_MCX.LedgerBal = objClientData.LedgerBal
                Dim Dt As DataTable
                Dim j As Integer
                Dt = objClientData.dtClientData
                j = 0
                For i As Integer = 0 To Dt.Rows.Count - 1
                    If j = 99 Then
                        bnextPkt = False
                        Pktcnt -= 1
                        objStructClPosn_MCX.Pktcount = Pktcnt
                        ConvertDtSttoStruMCX(objStructClPosn_MCX, Dt.Rows(i), j, False)
                        ' The same segment-to-code mapping is repeated for the trailing packet
                        ' below, and the two must stay in step.
                        If segment = "MCX" Then
                            SendData2Clients(objStructClPosn_MCX, MessageCodes.MCX_CLIENT_CLPOSNBOD_RES, SocketID)
                        Else
                            If segment = "MXU" Then
                                SendData2Clients(objStructClPosn_MCX, MessageCodes.MCXCUR_CLIENT_CLPOSNBOD_RES, SocketID)
                            End If
                        End If
                        objStructClPosn_MCX.stMCXBaseData = New stMCXClPosnData(100 - 1) {}
                        j = 0
                    Else
                        bnextPkt = True
                        ConvertDtSttoStruMCX(objStructClPosn_MCX, Dt.Rows(i), j, False)
                        j += 1
                    End If
                Next
                If bnextPkt Then
                    Pktcnt -= 1
                    objStructClPosn_MCX.Pktcount = Pktcnt
                    If segment = "MCX" Then
                        SendData2Clients(objStructClPosn_MCX, MessageCodes.MCX_CLIENT_CLPOSNBOD_RES, SocketID)
                    Else
                        If segment = "MXU" Then
                            SendData2Clients(objStructClPosn_MCX, MessageCodes.MCXCUR_CLIENT_CLPOSNBOD_RES, SocketID)
                        End If
                    End If
                End If
            Else
                SendErrorMsg(SocketID, oResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Dim preSegment As String = ""
            If segment = "MCX" Then
                preSegment = "MCX"
            ElseIf segment = "MXU" Then
                ' MXU is named MCX Currency in the message shown to the user.
                preSegment = "MCX Currency"
            End If
            SendErrorMsg(SocketID, "Unable to Process " & preSegment & " Client Position With BOD Request", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Customer trades for MCX, NCDEX or MXU from GetCommodityTrades, sent 50 trades per
    ''' TradePositionRes. Unlike the position routines, the last packet is sent after the loop with
    ''' Pktcount 0 in every case, so an empty table still yields one empty packet for a recognised
    ''' segment.
    ''' </summary>
    Public Sub ProcessMCXClientTradesRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal MsgCd As MessageCodes)
        Try
            Dim objRequest As New ClientPosnRequest
            objRequest = CType(Bytes2Struct(Bytes2Process, objRequest.GetType()), ClientPosnRequest)
            objRequest.Segment = segment.Trim
            Dim oResponse As FuncResponse
            Dim ods As DataTable = New DataTable
            oResponse = g_oBusLogic.GetCommodityTrades(objRequest)
            If segment = "MCX" Then
                UpdateGrid(SocketID, "MCX Customer Trades Req For " & objRequest.ClientCode.Trim, "", "", "")
            ElseIf segment = "NCDEX" Then
                UpdateGrid(SocketID, "NCDEX Customer Trades Req For " & objRequest.ClientCode.Trim, "", "", "")
            ElseIf segment = "MXU" Then
                UpdateGrid(SocketID, "MCX Currecny Customer Trades Req For " & objRequest.ClientCode.Trim, "", "", "")
            End If
            If oResponse.bStatus Then
                Dim odt As DataTable = New DataTable
                odt = oResponse.oRetObject
                Dim ostTradePosReponse As New TradePositionRes
                ostTradePosReponse.TradePos = New TradePosition(50 - 1) {}
                ' Ceiling of rows divided by 50: 120 rows gives 3 packets, sent with counts 2, 1
                ' and 0.
                ostTradePosReponse.Pktcount = Math.Ceiling(odt.Rows.Count / 50)
                For x As Integer = 0 To odt.Rows.Count - 1
                    ' Slot within the current packet; for example, row 73 lands in slot 23 of the
                    ' second packet.
                    Dim ic As Integer = x Mod 50
                    ostTradePosReponse.TradePos(ic).Branchcode = odt.Rows(x).Item("BranchID").ToString
                    ostTradePosReponse.TradePos(ic).ScripCodeNse = odt.Rows(x).Item("ScripCodeNse").ToString
                    ostTradePosReponse.TradePos(ic).SymbolSeries = odt.Rows(x).Item("SymbolSeries").ToString
                    ostTradePosReponse.TradePos(ic).Series = odt.Rows(x).Item("Series").ToString
                    ostTradePosReponse.TradePos(ic).Buysell = CType(odt.Rows(x).Item("Buysell"), Short)
                    ostTradePosReponse.TradePos(ic).TradedQty = CLng(odt.Rows(x).Item("TradeQty"))
                    ' The price is scaled by 100 and rounded to a whole number by CLng, so
                    ' 1234.567 becomes 123457.
                    ostTradePosReponse.TradePos(ic).TradePrice = CLng(CDbl(odt.Rows(x).Item("TrdPrice")) * 100)
                    ostTradePosReponse.TradePos(ic).Ordrno = odt.Rows(x).Item("OrderNo").ToString
                    ostTradePosReponse.TradePos(ic).Ordertime = SecondsFrom1980(CType(odt.Rows(x).Item("Ordertime"), Date))
                    ostTradePosReponse.TradePos(ic).Trdeno = odt.Rows(x).Item("TradeNo").ToString
                    ostTradePosReponse.TradePos(ic).TerminalID = CType(odt.Rows(x).Item("TerminalID"), Long)
                    ' A full packet is sent here only if more rows follow. When the 50th row of a
                    ' packet is also the table's last row, the send is left to the final step,
                    ' which sets Pktcount to 0. With exactly 100 rows the count drops from 2 to 1
                    ' here, then the second full packet goes out with 0.
                    If ((x + 1) Mod 50) = 0 Then
                        If x <> odt.Rows.Count - 1 Then ''we should not decrement the last packet by 1
                            ostTradePosReponse.Pktcount -= 1
                            If segment = "MCX" Then
                                SendData2Clients(ostTradePosReponse, MessageCodes.Recieved_Customer_Trade_Position_MCX, SocketID)
                            ElseIf segment = "NCDEX" Then
                                SendData2Clients(ostTradePosReponse, MessageCodes.Recieved_Customer_Trade_Position_NCDEX, SocketID)
                            ElseIf segment = "MXU" Then
                                SendData2Clients(ostTradePosReponse, MessageCodes.Recieved_Customer_Trade_Position_MCXCUR, SocketID)
                            End If
                            ' A fresh buffer, so the next packet carries no trades from the
                            ' previous one.
                            ostTradePosReponse.TradePos = New TradePosition(50 - 1) {}
                        End If
                    End If
                Next x
                ' The final packet is always marked 0 and holds whatever rows the last buffer
                ' received; it is sent even when the loop saw no rows.
                ostTradePosReponse.Pktcount = 0
                If segment = "MCX" Then
                    SendData2Clients(ostTradePosReponse, MessageCodes.Recieved_Customer_Trade_Position_MCX, SocketID)
                ElseIf segment = "NCDEX" Then
                    SendData2Clients(ostTradePosReponse, MessageCodes.Recieved_Customer_Trade_Position_NCDEX, SocketID)
                ElseIf segment = "MXU" Then
                    SendData2Clients(ostTradePosReponse, MessageCodes.Recieved_Customer_Trade_Position_MCXCUR, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Dim preSegment As String = ""
            If segment = "MCX" Then
                preSegment = "MCX"
            ElseIf segment = "NCDEX" Then
                preSegment = "NCDEX"
            ElseIf segment = "MXU" Then
                preSegment = "MCX Currency"
            End If
            SendErrorMsg(SocketID, "Unable to Process " & preSegment & " Customer Trades Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Commodity intraday combined positions for a dealer request, paged 150 rows per
    ''' stCLCommIntradayCombined. It follows the same rule as the trades routine: full packets in
    ''' the middle of the table go out with a decremented count. The last packet, possibly empty, is
    ''' always sent with Pktcount 0.
    ''' </summary>
    Public Sub ProcessCommClientIntradayCombinedRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim objGetReq As New stDealerIDRequest
            objGetReq = CType(Bytes2Struct(Bytes2Process, objGetReq.GetType), stDealerIDRequest)
            Dim oResponse As FuncResponse
            Dim oRetData As DataTable

            oResponse = g_oBusLogic.GetCLCommIntradayCombined(objGetReq)
            If oResponse.bStatus Then
                oRetData = New DataTable
                oRetData = CType(oResponse.oRetObject, DataTable)

                Dim osResp As New stCLCommIntradayCombined
                osResp.stClientPosnRespData = New stCLCommIntradayCombinedData(150 - 1) {}
                osResp.Pktcount = Math.Ceiling(oRetData.Rows.Count / 150)

                For i As Integer = 0 To oRetData.Rows.Count - 1
                    Dim iIndex As Integer = i Mod 150

                    With osResp.stClientPosnRespData(iIndex)

                        ' Column names differ from field names in places: Exch feeds Exchange, LTP
                        ' feeds LastRate and Token feeds TokenNo.
                        .BranchCode = oRetData.Rows(i)("BranchCode").ToString
                        .ClientCode = oRetData.Rows(i)("ClientCode").ToString
                        .Category = oRetData.Rows(i)("Category").ToString
                        .Exchange = oRetData.Rows(i)("Exch").ToString
                        .CommCode = oRetData.Rows(i)("CommCode").ToString
                        .SymbolSeries = oRetData.Rows(i)("SymbolSeries").ToString
                        .BuyQty = oRetData.Rows(i)("BuyQty")
                        .BuyPrice = oRetData.Rows(i)("BuyPrice")
                        .SellQty = oRetData.Rows(i)("SellQty")
                        .SellPrice = oRetData.Rows(i)("SellPrice")
                        .NetQty = oRetData.Rows(i)("NetQty")
                        .LastRate = oRetData.Rows(i)("LTP")
                        .LiqValue = oRetData.Rows(i)("LiqValue")
                        .BkdPL = oRetData.Rows(i)("BkdPL")
                        .M2M = oRetData.Rows(i)("M2M")
                        .BkdM2M = oRetData.Rows(i)("BkdM2M")
                        .SPANMgn = oRetData.Rows(i)("SPANMgn")
                        .ExpMgn = oRetData.Rows(i)("ExpMgn")
                        .Totmgn = oRetData.Rows(i)("TotMgn")
                        .TokenNo = oRetData.Rows(i)("Token")

                    End With

                    ' With 300 rows the count starts at 2 and drops to 1 when row 149 fills the
                    ' first packet. Row 299 is the last row, so the second packet is left for the
                    ' final send with 0.
                    If ((i + 1) Mod 150) = 0 Then
                        If i <> oRetData.Rows.Count - 1 Then
                            osResp.Pktcount -= 1
                            SendData2Clients(osResp, MessageCodes.Recieved_Commodity_Client_Intraday_Combined_Position, SocketID)
                            osResp.stClientPosnRespData = New stCLCommIntradayCombinedData(150 - 1) {}
                        End If
                    End If

                Next

                ' Marks the last packet, whether it is full, partial or empty.
                osResp.Pktcount = 0
                SendData2Clients(osResp, MessageCodes.Recieved_Commodity_Client_Intraday_Combined_Position, SocketID)
            Else
                SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
            End If

        Catch ex As Exception
            ' Packets already sent stay sent, so a failure partway through leaves the client with
            ' a partial report followed by this error.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process ", MsgCd)
        End Try
    End Sub

End Module
