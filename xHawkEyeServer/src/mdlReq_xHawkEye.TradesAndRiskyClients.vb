' Turns database results into fixed-size wire packets for socket clients. Trade lists, trade book
' and market-wide rows go out five per packet, risky-client lists fifty per packet and client
' reports a hundred per packet. Each Process routine maps the request bytes onto a structure with
' Bytes2Struct, asks g_oBusLogic for a DataTable and sends chunks through SendData2Clients,
' flagging the final chunk so the client knows the reply is done. Risky-client routines share the
' g_slRiskyclientReqHO socket registry: sockets are added on request and removed on unsubscribe,
' and SendRiskyData2HO broadcasts to every registered socket when no socket is named.
Option Strict Off
Option Explicit On

Imports ClassLibrary
Imports xHawkEyeDataLayer
Imports ClientServer
Imports PointerStructures

Imports xHawkEyeStructures.mdlStructures

Partial Module mdlReq_xHawkEye

#Region "Convert Datatable to Structure"

    ''' <summary>
    ''' Copies one position row into the header fields of oRes and into entry iRow of its
    ''' stClientPosnRespData array. oRes is ByRef so the caller sees the filled structure, and the
    ''' array must already be sized past iRow. ClientCode, BranchID, Category and the trade columns
    ''' are read without a column check, so a missing one throws; the exception is only logged, and
    ''' later fields of the entry keep their earlier values.
    ''' </summary>
    Sub ConvertDtSttoStruBSEforho(ByRef oRes As xHawkEyeStructures.mdlStructures.stClientPositionResponse, ByVal DtRow As DataRow, ByVal iRow As Integer, Optional ByVal isBod As Boolean = False)
        Try
            oRes.BranchCode = DtRow("BranchID").ToString
            oRes.ClientCode = CStr(DtRow("ClientCode"))
            oRes.Category = CStr(DtRow("Category"))
            oRes.stClientPosnRespData(iRow).BSEScripCode = CStr(DtRow("ScripCode"))
            If DtRow.Table.Columns.IndexOf("ClientCode") <> -1 Then
                oRes.stClientPosnRespData(iRow).CCode = CStr(DtRow("ClientCode"))
            End If
            If DtRow.Table.Columns.IndexOf("BranchID") <> -1 Then
                oRes.stClientPosnRespData(iRow).BranchCode = DtRow("BranchID").ToString
            End If
            oRes.stClientPosnRespData(iRow).Category = CStr(DtRow("Category"))
            ' TokenNo is set to 0 rather than taken from the row; only the BSE and NSE scrip codes
            ' identify the instrument here.
            oRes.stClientPosnRespData(iRow).TokenNo = 0
            oRes.stClientPosnRespData(iRow).NSEScripCode = CStr(DtRow("ScripCodeNSE"))
            oRes.stClientPosnRespData(iRow).Exchange = CStr(DtRow("Exchange"))
            oRes.stClientPosnRespData(iRow).SymbolSeries = CStr(DtRow("SymbolSeries"))
            oRes.stClientPosnRespData(iRow).BOD = CInt(DtRow("BOD"))
            oRes.stClientPosnRespData(iRow).Rate = Conv2Sng(DtRow("Rate"))
            oRes.stClientPosnRespData(iRow).BuyQty = CLng(DtRow("BuyQty"))
            oRes.stClientPosnRespData(iRow).BuyAvgRate = Conv2Sng(DtRow("BuyAvgRate"))
            oRes.stClientPosnRespData(iRow).SellQty = CLng(DtRow("SellQty"))
            oRes.stClientPosnRespData(iRow).SellAvgRate = Conv2Sng(DtRow("SellAvgRate"))
            oRes.stClientPosnRespData(iRow).LastRate = Conv2Sng(DtRow("LastRate"))
            ' BranchCode is assigned again here through getStrDataIFColExists, so its result
            ' replaces the value set from BranchID a few lines above.
            oRes.stClientPosnRespData(iRow).BranchCode = getStrDataIFColExists(DtRow, "BranchId")

            ' The margin, expiry, strike and option-type fields are filled only when a SpanMgn
            ' column is present. Inside this block ExposureMgn and Inst are read without a column
            ' check, so a table carrying SpanMgn must carry them too. DataTable column names match
            ' without regard to case, which is why SpanMgn and SPANMgn find the same column. A
            ' database null here becomes 0 or an empty string.
            If DtRow.Table.Columns.IndexOf("SpanMgn") <> -1 Then
                If DtRow("SPANMgn") Is DBNull.Value Then
                    oRes.stClientPosnRespData(iRow).SPANMgn = 0
                Else
                    oRes.stClientPosnRespData(iRow).SPANMgn = Conv2Sng(DtRow("SPANMgn"))
                End If


                If DtRow("ExposureMgn") Is DBNull.Value Then
                    oRes.stClientPosnRespData(iRow).ExpMgn = 0
                Else
                    oRes.stClientPosnRespData(iRow).ExpMgn = Conv2Sng(DtRow("ExposureMgn"))
                End If

                ' Expiry falls back to 0 both when the column is absent and when its value is
                ' null; otherwise the date goes through D2N.
                If DtRow.Table.Columns.IndexOf("Expiry") <> -1 Then
                    If DtRow("Expiry") Is DBNull.Value Then
                        oRes.stClientPosnRespData(iRow).Expiry = 0
                    Else
                        oRes.stClientPosnRespData(iRow).Expiry = D2N(CDate(DtRow("Expiry")))
                    End If
                Else
                    oRes.stClientPosnRespData(iRow).Expiry = 0
                End If
                oRes.stClientPosnRespData(iRow).StrikePrice = getNumDataIFColExists(DtRow, "StrikePrice")
                If DtRow("Inst") Is DBNull.Value Then
                    oRes.stClientPosnRespData(iRow).OptType = ""
                Else
                    oRes.stClientPosnRespData(iRow).OptType = CStr(DtRow("Inst"))
                End If
            End If
            ' These optional fields go through the IFColExists helpers instead of direct indexing,
            ' unlike the unconditional reads above.
            oRes.stClientPosnRespData(iRow).NetValue = getDecDataIFColExists(DtRow, "NetValue")
            oRes.stClientPosnRespData(iRow).MACode = getStrDataIFColExists(DtRow, "MACode")
            oRes.stClientPosnRespData(iRow).MAName = getStrDataIFColExists(DtRow, "MAName")
            oRes.stClientPosnRespData(iRow).ProductCode = getStrDataIFColExists(DtRow, "ProductCode")

            ' When the offlinestatus column is absent the field is not touched, so the entry keeps
            ' whatever value it already had; a null stores 0.
            If DtRow.Table.Columns.IndexOf("offlinestatus") <> -1 Then
                If DtRow("offlinestatus") Is DBNull.Value Then
                    oRes.stClientPosnRespData(iRow).offlinestatus = 0
                Else
                    oRes.stClientPosnRespData(iRow).offlinestatus = CShort(DtRow("offlinestatus"))
                End If
            End If

        Catch ex As Exception
            ' Failures are logged and swallowed, so the caller gets no signal that the entry may
            ' be only partly filled.
            ErrorLog(ex)
        End Try
    End Sub

#End Region

#Region "MarketWide 4 Position Limit"

    ''' <summary>
    ''' Process MarketWide Position Limits Request
    ''' </summary>
    ''' <param name="Bytes2Process">Received Bytes for Message code</param>
    ''' <param name="SocketID">Socket ID of client</param>
    Public Sub ProcessMarketWidePosnLimit(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes, ByVal Type As Integer)
        Static slMarketPosn As New ArrayList
        Dim oRes As FuncResponse
        Try
            Dim oRequest As ScripRequest
            Dim alValidPosnData As New ArrayList
            ' Only SymbolSeries of the request is used, to ask the business layer for market-wide
            ' open-interest rows.
            oRequest = Bytes2Struct(Bytes2Process, oRequest.GetType())

            oRes = g_oBusLogic.MarketWide4Scrip(oRequest.SymbolSeries.ToString)
            ' On a failed business call the client gets oRes.Msg under the request's own message
            ' code and no data packets.
            If oRes.bStatus = True Then
                Dim oDt As DataTable = oRes.oRetObject
                Dim stScripRes As New ScripResponse
                ' Rows are sent five per packet. Each row goes into slot iIndex Mod 5; when slot 4
                ' is filled and more rows remain, the packet goes out with SendComplete 0 and a
                ' fresh five-slot array is allocated. Example: 12 rows send packets after rows 4
                ' and 9, then rows 10 and 11 go in the final packet with slots 2 to 4 left at
                ' their defaults.
                ReDim stScripRes.scripFileData(4)
                For iIndex As Integer = 0 To oDt.Rows.Count - 1
                    stScripRes.scripFileData(iIndex Mod 5).SymbolSeries = CStr(oDt.Rows(iIndex)("SymbolSeries"))
                    stScripRes.scripFileData(iIndex Mod 5).OpenInterest = CInt(oDt.Rows(iIndex)("OpenInterest"))
                    If (iIndex + 1) Mod 5 = 0 Then
                        ' When the last row fills slot 4 the loop does not send, so the packet
                        ' after the loop carries it and no extra empty packet follows.
                        If iIndex <> oDt.Rows.Count - 1 Then
                            stScripRes.SendComplete = 0
                            SendData2Clients(stScripRes, MessageCodes.marketWide, SocketID)
                            ReDim stScripRes.scripFileData(4)
                        End If
                    End If
                Next
                ' The closing packet is sent even for an empty table, giving the client one packet
                ' of five default entries with SendComplete 1. Replies use MessageCodes.marketWide
                ' whatever Msgcd was; Msgcd is used only for errors.
                stScripRes.SendComplete = 1
                SendData2Clients(stScripRes, MessageCodes.marketWide, SocketID)
            Else
                SendErrorMsg(SocketID, oRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' An exception midway still sends this error after any packets already sent, so the
            ' client can see data followed by an error and no SendComplete 1 packet.
            SendErrorMsg(SocketID, "Unable to process Scrip Request", Msgcd)
        End Try
    End Sub

#End Region

#Region "Process Trades Request"

    ''' <summary>
    ''' Process Trade Request
    ''' </summary>
    ''' <param name="Bytes2Process">Received Bytes for Message code</param>
    ''' <param name="SocketID">Socket ID of client</param>
    Public Sub ProcessTradeRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes, ByVal Type As Integer)
        Static slClientTrade As New ArrayList
        Dim oRes As FuncResponse
        Try
            Dim oRequest As TradesRequest
            Dim alValidPosnData As New ArrayList
            oRequest = Bytes2Struct(Bytes2Process, oRequest.GetType())
            ' The three Current trade types are answered by GetHistoryClientTrades4Scrip with the
            ' request date, its time part dropped; every other Type calls GetClientTrades4Scrip,
            ' which takes no date.
            If Type = Trades.EquityTradeClientCurrent Or Type = Trades.EquityTradeScripCurrent Or Type = Trades.FnoTradesCurrent Then
                oRes = g_oBusLogic.GetHistoryClientTrades4Scrip(oRequest.ClientCode.ToString, oRequest.SymbolSeries.ToString, Type, oRequest.Datadt.Date)
            Else
                oRes = g_oBusLogic.GetClientTrades4Scrip(oRequest.ClientCode.ToString, oRequest.SymbolSeries.ToString, Type)
            End If


            If oRes.bStatus = True Then
                Dim oDt As DataTable = oRes.oRetObject
                Dim stTradeRes As New TradesResponse
                ReDim stTradeRes.TradeFileData(4)
                ' ClientCode comes from the first row only; with no rows it stays at its default
                ' and the single closing packet is empty.
                If oDt.Rows.Count > 0 Then
                    stTradeRes.ClientCode = CStr(oDt.Rows(0)("ClientCode"))
                End If
                For iIndex As Integer = 0 To oDt.Rows.Count - 1
                    ' ScripCode and ScripName are response-level fields rewritten on each row, so
                    ' every packet carries the values of the last row placed into it; for example
                    ' the packet sent after row 4 shows row 4's scrip.
                    stTradeRes.ScripCode = CStr(oDt.Rows(iIndex)("ScripCode"))
                    stTradeRes.TradeFileData(iIndex Mod 5).Exchange = oDt.Rows(iIndex)("Exchange").ToString
                    stTradeRes.TradeFileData(iIndex Mod 5).BuySell = CByte(oDt.Rows(iIndex)("buysell"))
                    stTradeRes.TradeFileData(iIndex Mod 5).Qty = CInt(oDt.Rows(iIndex)("TradeQty"))
                    stTradeRes.TradeFileData(iIndex Mod 5).Rate = CSng(oDt.Rows(iIndex)("TrdPrice"))
                    stTradeRes.ScripName = oDt.Rows(iIndex)("SymbolSeries").ToString
                    ' A null OrderTime or TradeTime makes CDate throw, which ends the reply with
                    ' the generic error after any packets already sent.
                    stTradeRes.TradeFileData(iIndex Mod 5).OrderTime = SecondsFrom1980(CDate(oDt.Rows(iIndex)("OrderTime")))
                    stTradeRes.TradeFileData(iIndex Mod 5).OrderNo = CLng(oDt.Rows(iIndex)("OrderNo"))
                    stTradeRes.TradeFileData(iIndex Mod 5).TradeNo = CLng(oDt.Rows(iIndex)("TradeNo"))
                    stTradeRes.TradeFileData(iIndex Mod 5).TerminalId = CLng(oDt.Rows(iIndex)("TerminalID"))
                    stTradeRes.TradeFileData(iIndex Mod 5).TradeTime = SecondsFrom1980(CDate(oDt.Rows(iIndex)("TradeTime")))
                    ' Same five-per-packet scheme as the market-wide reply: a full packet goes out
                    ' with SendComplete 0 only while rows remain, and the packet after the loop
                    ' carries SendComplete 1.
                    If (iIndex + 1) Mod 5 = 0 Then
                        If iIndex <> oDt.Rows.Count - 1 Then
                            stTradeRes.SendComplete = 0
                            SendData2Clients(stTradeRes, MessageCodes.clientTrade4Scrip, SocketID)
                            ReDim stTradeRes.TradeFileData(4)
                        End If
                    End If
                Next
                stTradeRes.SendComplete = 1
                SendData2Clients(stTradeRes, MessageCodes.clientTrade4Scrip, SocketID)
            Else
                SendErrorMsg(SocketID, oRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process Trades Request", Msgcd)
        End Try
    End Sub


#End Region

#Region "Process Trade Book Request"

    ''' <summary>
    ''' Process Trade Book Request
    ''' </summary>
    ''' <param name="Bytes2Process">Received Bytes for Message code</param>
    ''' <param name="SocketID">Socket ID of client</param>
    Public Sub ProcessTradeBookRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes, ByVal Type As Integer)
        Static slTradeBook As New ArrayList
        Dim oRes As FuncResponse
        Try
            Dim oRequest As TradesRequest
            Dim alValidPosnData As New ArrayList

            oRequest = Bytes2Struct(Bytes2Process, oRequest.GetType())

            ' The whole request structure is handed to getTradeBookData, whereas the trade request
            ' passes selected fields.
            oRes = g_oBusLogic.getTradeBookData(oRequest)

            If oRes.bStatus = True Then
                Dim oDt As DataTable = oRes.oRetObject
                Dim stTradesRes As New TradesResponse
                ReDim stTradesRes.TradeFileData(4)
                For iIndex As Integer = 0 To oDt.Rows.Count - 1

                    stTradesRes.ScripCode = CStr(oDt.Rows(iIndex)("ScripCode"))
                    ' TradesResponse is reused for trade-book rows: the Exchange slot carries the
                    ' Product column and Qty carries NetQty, while the other trade fields stay at
                    ' their defaults.
                    stTradesRes.TradeFileData(iIndex Mod 5).Exchange = oDt.Rows(iIndex)("Product").ToString
                    stTradesRes.TradeFileData(iIndex Mod 5).Qty = CInt(oDt.Rows(iIndex)("NetQty"))
                    ' Packets of five with SendComplete 0 while rows remain, then a closing packet
                    ' with SendComplete 1, as in the trade reply.
                    If (iIndex + 1) Mod 5 = 0 Then
                        If iIndex <> oDt.Rows.Count - 1 Then
                            stTradesRes.SendComplete = 0
                            SendData2Clients(stTradesRes, MessageCodes.tradeBook, SocketID)
                            ReDim stTradesRes.TradeFileData(4)
                        End If
                    End If
                Next
                stTradesRes.SendComplete = 1
                SendData2Clients(stTradesRes, MessageCodes.tradeBook, SocketID)
            Else
                SendErrorMsg(SocketID, oRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process Trade Book Request", MsgCd)
        End Try
    End Sub

#End Region

#Region "Risky Client"

    ''' <summary>
    ''' Process Risky Client Request
    ''' </summary>
    ''' <param name="SocketID">Socket ID of client</param>
    Sub ProcessRiskyClientRequest(Optional ByVal SocketID As Integer = -1, Optional ByVal MsgCd As MessageCodes = MessageCodes.RiskyClientResHO)
        Try
            ' Registering before sending is needed because SendRiskyData2HO sends nothing, even to
            ' a named socket, while g_slRiskyclientReqHO is empty. A socket already listed is
            ' not added again.
            If SocketID <> -1 AndAlso Not g_slRiskyclientReqHO.Contains(SocketID) Then
                g_slRiskyclientReqHO.Add(SocketID)
            End If
            ' With SocketID -1 these sends reach every registered socket; with a real socket, only
            ' that one. The two lists are sent one after the other, so a client gets two packet
            ' series, each ending in its own isLastPacket 1.
            SendRiskyClientDetails(g_AllRiskyClients(0), MessageCodes.RiskyClientResHO, SocketID)
            SendRiskyClientDetails(g_AllRiskyClients(1), MessageCodes.RiskyOptionClientResHO, SocketID)
        Catch Ex As Exception
            ErrorLog(Ex)
            SendErrorMsg(SocketID, "Unable to process Risky Clients", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Process Risky Client Comm Request
    ''' </summary>
    ''' <param name="SocketID">Socket ID of client</param>
    Sub ProcessRiskyClientRequestComm(Optional ByVal SocketID As Integer = -1, Optional ByVal MsgCd As MessageCodes = MessageCodes.RiskyClientResHO)
        Try
            ' Same registration as ProcessRiskyClientRequest, so both kinds of subscriber share
            ' g_slRiskyclientReqHO, and any broadcast with SocketID -1 reaches all of them.
            If SocketID <> -1 AndAlso Not g_slRiskyclientReqHO.Contains(SocketID) Then
                g_slRiskyclientReqHO.Add(SocketID)
            End If
            ' Entries 2 and 3 of g_AllRiskyClients go out under the two Comm message codes;
            ' entries 0 and 1 are sent by ProcessRiskyClientRequest.
            SendRiskyClientDetails(g_AllRiskyClients(2), MessageCodes.RiskyOptionClientResCommBr, SocketID)
            SendRiskyClientDetails(g_AllRiskyClients(3), MessageCodes.RiskyOptionClientResCommHO, SocketID)
        Catch Ex As Exception
            ErrorLog(Ex)
            SendErrorMsg(SocketID, "Unable to process Risky Clients", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Remove Risky Client Request
    ''' </summary>
    ''' <param name="SocketID">Socket ID of client</param>
    ''' <param name="MsgCd">Message code to be removed</param>
    Sub ProcessRiskyClientRequestRemove(ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            ' Removing a socket that is not registered does nothing. Once removed, the socket is
            ' skipped by broadcasts; if it was the last entry, sends to any named socket are
            ' skipped too, because SendRiskyData2HO needs a non-empty registry.
            If SocketID <> -1 Then
                g_slRiskyclientReqHO.Remove(SocketID)
            End If
        Catch Ex As Exception
            ErrorLog(Ex)
            SendErrorMsg(SocketID, "Unable to process Risky Clients", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Send Risky client details
    ''' </summary>
    ''' <param name="RiskClientArr">Risky Client structure array</param>
    ''' <param name="sMessageCode">Message code to be send</param>
    ''' <param name="SocketID">Client ID to be send</param>
    Public Sub SendRiskyClientDetails(ByVal RiskClientArr As xHawkEyeStructures.mdlStructures.RiskyClientRes, ByVal sMessageCode As xHawkEyeStructures.mdlStructures.MessageCodes, Optional ByVal SocketID As Integer = -1)
        Try
            ' Copies the source list into packets of 50 entries, sent in order, with isLastPacket
            ' 1 only on the packet holding the final entry. A Nothing or empty source list gets
            ' the no-risky-clients error instead of packets.
            Dim oRiskRes As New RiskyClientRes
            Dim bPendingPacket As Boolean
            oRiskRes.isLastPacket = 0
            bPendingPacket = False

            If IsNothing(RiskClientArr.RiskyClientsData) = False Then
                ' GetUpperBound returns -1 for a zero-length array, which takes the error branch.
                If RiskClientArr.RiskyClientsData.GetUpperBound(0) >= 0 Then
                    ReDim oRiskRes.RiskyClientsData(49)
                    For iIndex As Integer = 0 To RiskClientArr.RiskyClientsData.GetUpperBound(0)
                        ' isLastPacket is set before the chunk test so that when the count is an
                        ' exact multiple of 50, the full packet sent inside the loop is already
                        ' marked last. bPendingPacket is then False and no extra packet follows. Example:
                        ' 100 entries send at indexes 49 and 99, and the second packet carries
                        ' isLastPacket 1.
                        If iIndex = RiskClientArr.RiskyClientsData.GetUpperBound(0) Then
                            oRiskRes.isLastPacket = 1
                        End If

                        If (iIndex + 1) Mod 50 = 0 AndAlso iIndex <> 0 Then
                            oRiskRes.RiskyClientsData(iIndex Mod 50) = RiskClientArr.RiskyClientsData(iIndex)
                            ' Sockets present in g_alEntities are skipped: the packets are still
                            ' built but not sent, and no error is reported to them. With SocketID
                            ' -1 this looks up -1 itself.
                            If g_alEntities.IndexOf(SocketID) = -1 Then
                                SendRiskyData2HO(oRiskRes, sMessageCode, SocketID)
                            End If
                            ' Reallocating clears the slots, so a later partial packet holds only
                            ' its own entries, with unused slots at their defaults.
                            ReDim oRiskRes.RiskyClientsData(49)
                            bPendingPacket = False
                        Else
                            bPendingPacket = True
                            oRiskRes.RiskyClientsData(iIndex Mod 50) = RiskClientArr.RiskyClientsData(iIndex)
                        End If
                    Next
                    ' bPendingPacket is True only when the final chunk is partial. Example: 120 entries send
                    ' full packets at indexes 49 and 99, then indexes 100 to 119 go out here with
                    ' isLastPacket 1.
                    If bPendingPacket = True Then
                        oRiskRes.isLastPacket = 1
                        If g_alEntities.IndexOf(SocketID) = -1 Then
                            SendRiskyData2HO(oRiskRes, sMessageCode, SocketID)
                        End If
                    End If
                Else
                    SendErrorMsg(SocketID, " No Risky Clients found.", sMessageCode)
                End If
            Else
                SendErrorMsg(SocketID, " No Risky Clients found.", sMessageCode)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, " Failed to Process 'SendRiskyClientDetails'", sMessageCode)
        End Try
    End Sub

    ''' <summary>
    ''' Send Risky client report details
    ''' </summary>
    ''' <param name="ClientReportArr">Client Report structure array</param>
    ''' <param name="sMessageCode">Message code to be sent</param>
    ''' <param name="SocketID">Socket ID to be sent</param>
    Public Sub SendClientReportDetails(ByVal ClientReportArr As xHawkEyeStructures.mdlStructures.ClientReportRes, ByVal sMessageCode As xHawkEyeStructures.mdlStructures.MessageCodes, Optional ByVal SocketID As Integer = -1)
        Try
            ' Same packing as SendRiskyClientDetails but with 100 entries per packet, sent through
            ' SendClientData2HO. Example: 250 reports give full packets at indexes 99 and 199 and
            ' a final packet of entries 200 to 249 marked last. Exactly 100 reports give one
            ' packet at index 99 that is already marked last.
            Dim oRiskyClientRes As New ClientReportRes
            Dim bPendingPacket As Boolean
            oRiskyClientRes.isLastPacket = 0
            bPendingPacket = False
            If IsNothing(ClientReportArr.ClientReportsData) = False Then
                If ClientReportArr.ClientReportsData.GetUpperBound(0) >= 0 Then
                    ReDim oRiskyClientRes.ClientReportsData(99)
                    For iIndex As Integer = 0 To ClientReportArr.ClientReportsData.GetUpperBound(0)
                        If iIndex = ClientReportArr.ClientReportsData.GetUpperBound(0) Then
                            oRiskyClientRes.isLastPacket = 1
                        End If

                        If (iIndex + 1) Mod 100 = 0 AndAlso iIndex <> 0 Then
                            oRiskyClientRes.ClientReportsData(iIndex Mod 100) = ClientReportArr.ClientReportsData(iIndex)
                            ' Skipped for sockets in g_alEntities, as in SendRiskyClientDetails.
                            If g_alEntities.IndexOf(SocketID) = -1 Then
                                SendClientData2HO(oRiskyClientRes, sMessageCode, SocketID)
                            End If
                            ReDim oRiskyClientRes.ClientReportsData(99)
                            bPendingPacket = False
                        Else
                            bPendingPacket = True
                            oRiskyClientRes.ClientReportsData(iIndex Mod 100) = ClientReportArr.ClientReportsData(iIndex)
                        End If
                    Next
                    If bPendingPacket = True Then
                        oRiskyClientRes.isLastPacket = 1
                        If g_alEntities.IndexOf(SocketID) = -1 Then
                            SendClientData2HO(oRiskyClientRes, sMessageCode, SocketID)
                        End If
                    End If
                Else
                    SendErrorMsg(SocketID, " No Client Reports found.", sMessageCode)
                End If
            Else
                SendErrorMsg(SocketID, " No Client Reports found.", sMessageCode)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, " Failed to Process 'SendClientReportDetails'", sMessageCode)
        End Try
    End Sub

    ''' <summary>
    ''' Delivers one packet either to every socket in g_slRiskyclientReqHO, when iSocketID is -1, or
    ''' to the named socket. Nothing goes out when the registry is Nothing or empty.
    ''' </summary>
    Private Sub SendRiskyData2HO(ByVal oRiskyClientResData As xHawkEyeStructures.mdlStructures.RiskyClientRes, ByVal sMessageCode As xHawkEyeStructures.mdlStructures.MessageCodes, ByVal iSocketID As Integer)
        Try
            Dim iIndex As Integer = 1

            If Not IsNothing(g_slRiskyclientReqHO) AndAlso g_slRiskyclientReqHO.Count >= 1 Then
                If iSocketID = -1 Then
                    For iIndex = 0 To g_slRiskyclientReqHO.Count - 1
                        ' Each broadcast send has its own handler, so a failing socket is logged
                        ' and the remaining sockets still get the packet.
                        Try
                            SendData2Clients(oRiskyClientResData, sMessageCode, g_slRiskyclientReqHO(iIndex))
                        Catch ex As Exception
                            ErrorLog(ex)
                        End Try
                    Next
                Else
                    SendData2Clients(oRiskyClientResData, sMessageCode, iSocketID)
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(iSocketID, " Error sending Risky Clients data.", sMessageCode)
        End Try
    End Sub

#End Region


End Module
