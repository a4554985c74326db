' Serves three commodity report requests (all trades, terminal summary and client-wise terminal
' summary) for the MCX, NCDEX and MXU segments. Each handler decodes a ClientPosnRequest from the
' raw bytes and overwrites its Segment with the caller's segment. It then asks g_oBusLogic for a
' DataTable and streams the rows to the socket as fixed-size array packets through
' SendData2Clients. PktCount counts down on each intermediate packet and is forced to 0 on the
' last one, so the receiver can tell when the stream ends. Business-layer failures and exceptions
' both go back through SendErrorMsg with the caller's message code.
Imports Connection
Imports xHawkEyeDataLayer
Imports PointerStructures
Imports xHawkEyeStructures
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlStructure
Imports ClassLibrary.mdlCommon
Imports xHawkEyeDataLayer.mdlStructures
Imports ClientServer
Imports System.Runtime.Serialization.Formatters.Binary

Partial Module mdlReq_MCXNCDEX
    ''' <summary>
    ''' Streams every trade row for the segment in packets of 50 TradePosition entries; the message
    ''' code is picked from segment, and a segment other than MCX, NCDEX or MXU gets no packets at
    ''' all on the success path.
    ''' </summary>
    Public Sub ProcessMCXAllClientsTrades(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal msgcd As MessageCodes)
        Dim resp As New ClassLibrary.mdlStructure.FuncResponse
        Dim ClientPositionReq As xHawkEyeStructures.mdlStructures.ClientPosnRequest
        Dim dt As DataTable

        Try
            ' The instance made here only supplies its type to Bytes2Struct, whose result replaces
            ' it on the next line.
            ClientPositionReq = New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            ClientPositionReq = CType(Bytes2Struct(Bytes2Process, ClientPositionReq.GetType), xHawkEyeStructures.mdlStructures.ClientPosnRequest)

            ' Set after decoding so the segment chosen by the dispatcher wins over whatever the
            ' request bytes held; Trim drops padding from the passed string.
            ClientPositionReq.Segment = segment.Trim

            ' On success oRetObject carries the trades DataTable; on failure only resp.Msg is
            ' used.
            resp = g_oBusLogic.GetCommodityTrades(ClientPositionReq)
            If resp.bStatus = True Then
                dt = New DataTable
                dt = CType(resp.oRetObject, DataTable)
                Dim obj As New xHawkEyeStructures.mdlStructures.TradePositionRes
                obj.TradePos = New xHawkEyeStructures.mdlStructures.TradePosition(49) {}
                ' Starting count is the number of packets, e.g. 120 rows gives Ceiling(2.4) = 3;
                ' an empty table gives 0.
                obj.Pktcount = Math.Ceiling(dt.Rows.Count / 50)

                For row As Integer = 0 To dt.Rows.Count - 1
                    ' Slot within the current packet; rows 0, 50 and 100 all land in slot 0 of
                    ' successive packets.
                    Dim ind As Integer = row Mod 50

                    obj.TradePos(ind).Branchcode = dt.Rows(row).Item("BranchId").ToString
                    obj.TradePos(ind).ClientCode = dt.Rows(row).Item("ClientCode").ToString
                    obj.TradePos(ind).ScripCodeNse = dt.Rows(row).Item("ScripCodeNse").ToString
                    obj.TradePos(ind).SymbolSeries = dt.Rows(row).Item("SymbolSeries").ToString
                    obj.TradePos(ind).Series = dt.Rows(row).Item("Series").ToString
                    obj.TradePos(ind).Buysell = dt.Rows(row).Item("Buysell")
                    obj.TradePos(ind).TradedQty = dt.Rows(row).Item("TradeQty")
                    ' MXU prices are scaled by 10000 and the others by 100 to fit the integer wire
                    ' field, e.g. 82.5 becomes 825000 for MXU and 8250 for MCX.
                    If segment = "MXU" Then
                        obj.TradePos(ind).TradePrice = CDbl(dt.Rows(row).Item("TrdPrice")) * 10000
                    Else
                        obj.TradePos(ind).TradePrice = CDbl(dt.Rows(row).Item("TrdPrice")) * 100
                    End If
                    obj.TradePos(ind).Ordrno = dt.Rows(row).Item("OrderNo").ToString
                    ' Order time and expiry are sent as SecondsFrom1980 values rather than dates;
                    ' a DBNull here makes CDate throw and the whole request falls to the catch
                    ' block.
                    obj.TradePos(ind).Ordertime = SecondsFrom1980(CDate(dt.Rows(row).Item("Ordertime")))
                    obj.TradePos(ind).Trdeno = dt.Rows(row).Item("TradeNo").ToString
                    obj.TradePos(ind).TerminalID = dt.Rows(row).Item("TerminalID")
                    obj.TradePos(ind).Expiry = SecondsFrom1980(CDate(dt.Rows(row).Item("Expiry")))
                    ' DealerID, StrikePrice and Tradetime are only filled when the column exists;
                    ' otherwise the slot keeps the default of its freshly allocated array.
                    If dt.Columns.IndexOf("DealerID") <> -1 Then
                        obj.TradePos(ind).DealerID = dt.Rows(row).Item("DealerID")
                    End If

                    ' These text fields go through getStrDataIFColExists instead of direct Item
                    ' access.
                    obj.TradePos(ind).BranchName = getStrDataIFColExists(dt.Rows(row), "BranchName")
                    obj.TradePos(ind).FamilyName = getStrDataIFColExists(dt.Rows(row), "FamilyName")
                    obj.TradePos(ind).ClientName = getStrDataIFColExists(dt.Rows(row), "ClientName")

                    If dt.Columns.IndexOf("StrikePrice") <> -1 Then
                        obj.TradePos(ind).StrikePrice = CDbl(dt.Rows(row).Item("StrikePrice")) * 100
                    End If

                    If dt.Columns.IndexOf("Tradetime") <> -1 Then
                        ' Trade time uses D2N, a different conversion from the SecondsFrom1980
                        ' used for order time and expiry.
                        obj.TradePos(ind).TradeTime = D2N(CDate(dt.Rows(row).Item("Tradetime")))
                    End If

                    obj.TradePos(ind).CTCLID = getStrDataIFColExists(dt.Rows(row), "CTCLId")
                    obj.TradePos(ind).CPCode = getStrDataIFColExists(dt.Rows(row), "CPCode")

                    ' A full packet is flushed only when more rows follow, so with 120 rows row 49
                    ' sends PktCount 2 and row 99 sends PktCount 1; with exactly 100 rows row 99
                    ' is the last row and its full packet is left for the final send.
                    If (row + 1) Mod 50 = 0 Then
                        If row <> dt.Rows.Count - 1 Then
                            obj.Pktcount = obj.Pktcount - 1
                            If segment = "MCX" Then
                                SendData2Clients(obj, MessageCodes.MCXAllClTrades, SocketID)
                            ElseIf segment = "NCDEX" Then
                                SendData2Clients(obj, MessageCodes.NCDEXAllClTrades, SocketID)
                            ElseIf segment = "MXU" Then
                                SendData2Clients(obj, MessageCodes.MCXCurrencyAllTrades, SocketID)
                            End If
                            ' A new array makes sure the trailing unused slots of the last,
                            ' partial packet hold defaults rather than rows already sent.
                            obj.TradePos = New xHawkEyeStructures.mdlStructures.TradePosition(49) {}
                        End If
                    End If
                Next

                ' The last packet always carries 0 and is always sent, even for an empty table,
                ' where it holds 50 default entries; with 120 rows it holds rows 100 to 119 in
                ' slots 0 to 19.
                obj.Pktcount = 0
                If segment = "MCX" Then
                    SendData2Clients(obj, MessageCodes.MCXAllClTrades, SocketID)
                ElseIf segment = "NCDEX" Then
                    SendData2Clients(obj, MessageCodes.NCDEXAllClTrades, SocketID)
                ElseIf segment = "MXU" Then
                    SendData2Clients(obj, MessageCodes.MCXCurrencyAllTrades, SocketID)
                End If
            Else
                ' The business layer's own message is returned under the request's message code.
                SendErrorMsg(SocketID, resp.Msg, msgcd)
            End If
        Catch ex As Exception
            ' The segment code is mapped to a display label for the error text, with MXU shown as
            ' MCX Currency and any other value leaving the label empty.
            ErrorLog(ex)
            Dim segmnt As String = ""

            If segment = "MCX" Then
                segmnt = "MCX"
            ElseIf segment = "NCDEX" Then
                segmnt = "NCDEX"
            ElseIf segment = "MXU" Then
                segmnt = "MCX Currency"
            End If

            SendErrorMsg(SocketID, "Unable to Process " & segmnt & " ALL Trades Request", msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Same packet protocol as the trades handler but with 200 stTerminalDetails per packet, keyed
    ''' by terminal, using data from GetCommodityTerminalSummary.
    ''' </summary>
    Public Sub ProcessMCXTerminalWiseSummayRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal MsgCd As MessageCodes)
        Dim resp As New ClassLibrary.mdlStructure.FuncResponse
        Dim dt As DataTable
        Dim ClientTermWiseSummaryReq As xHawkEyeStructures.mdlStructures.ClientPosnRequest

        Try
            ClientTermWiseSummaryReq = New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            ClientTermWiseSummaryReq = CType(Bytes2Struct(Bytes2Process, ClientTermWiseSummaryReq.GetType), xHawkEyeStructures.mdlStructures.ClientPosnRequest)

            ClientTermWiseSummaryReq.Segment = segment.Trim

            resp = g_oBusLogic.GetCommodityTerminalSummary(ClientTermWiseSummaryReq)
            dt = New DataTable

            If resp.bStatus = True Then
                Dim TerminalWiseSummary As New DataTable
                TerminalWiseSummary = CType(resp.oRetObject, DataTable)

                Dim obj As New xHawkEyeStructures.mdlStructures.TerminalSummaryResponse
                obj.TerminalData = New xHawkEyeStructures.mdlStructures.stTerminalDetails(199) {}
                ' E.g. 450 terminals gives Ceiling(2.25) = 3 packets: rows 199 and 399 send
                ' PktCount 2 and 1, and the final send with 0 carries rows 400 to 449.
                obj.PktCount = Math.Ceiling(TerminalWiseSummary.Rows.Count / 200)

                For row As Integer = 0 To TerminalWiseSummary.Rows.Count - 1
                    Dim ind As Integer = row Mod 200

                    obj.TerminalData(ind).TerminalID = TerminalWiseSummary.Rows(row).Item("TerminalId")

                    ' NoOfBranches is optional; when absent the slot keeps its default.
                    If TerminalWiseSummary.Columns.IndexOf("NoOfBranches") <> -1 Then
                        obj.TerminalData(ind).NoOfBranches = TerminalWiseSummary.Rows(row).Item("NoOfBranches")
                    End If

                    ' All money values are scaled by 100 with no per-segment difference, unlike
                    ' trade prices; a DBNull in any of these columns makes CDbl throw into the
                    ' catch block.
                    obj.TerminalData(ind).BuyValue = CDbl(TerminalWiseSummary.Rows(row).Item("BuyValue")) * 100
                    obj.TerminalData(ind).SellValue = CDbl(TerminalWiseSummary.Rows(row).Item("SellValue")) * 100
                    obj.TerminalData(ind).NetTurnOver = CDbl(TerminalWiseSummary.Rows(row).Item("NetTurnOver")) * 100
                    obj.TerminalData(ind).TotalTurnOver = CDbl(TerminalWiseSummary.Rows(row).Item("TotalTurnOver")) * 100
                    obj.TerminalData(ind).M2M = CDbl(TerminalWiseSummary.Rows(row).Item("M2M")) * 100
                    ' NoOfClients is sent unscaled as a whole count.
                    obj.TerminalData(ind).NoOfClients = CLng(TerminalWiseSummary.Rows(row).Item("NoOfClients"))

                    ' Intermediate flush only when rows remain, matching the trades handler, so a
                    ' multiple of 200 rows never produces an empty trailing packet.
                    If (row + 1) Mod 200 = 0 Then
                        If row <> TerminalWiseSummary.Rows.Count - 1 Then
                            obj.PktCount = obj.PktCount - 1
                            If segment = "MCX" Then
                                SendData2Clients(obj, MessageCodes.MCXTerminalWiseSummary, SocketID)
                            ElseIf segment = "NCDEX" Then
                                SendData2Clients(obj, MessageCodes.NCDEXTerminalWiseSummary, SocketID)
                            ElseIf segment = "MXU" Then
                                SendData2Clients(obj, MessageCodes.MCXCurrencyTerminalSummary, SocketID)
                            End If
                            obj.TerminalData = New xHawkEyeStructures.mdlStructures.stTerminalDetails(199) {}
                        End If
                    End If
                Next

                ' Final packet, sent even when the table is empty.
                obj.PktCount = 0
                If segment = "MCX" Then
                    SendData2Clients(obj, MessageCodes.MCXTerminalWiseSummary, SocketID)
                ElseIf segment = "NCDEX" Then
                    SendData2Clients(obj, MessageCodes.NCDEXTerminalWiseSummary, SocketID)
                ElseIf segment = "MXU" Then
                    SendData2Clients(obj, MessageCodes.MCXCurrencyTerminalSummary, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, resp.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            Dim segmnt As String = ""

            If segment = "MCX" Then
                segmnt = "MCX"
            ElseIf segment = "NCDEX" Then
                segmnt = "NCDEX"
            ElseIf segment = "MXU" Then
                segmnt = "MCX Currency"
            End If

            ' Error text names the report and uses the same segment label mapping as the other
            ' handlers.
            SendErrorMsg(SocketID, "Unable to Process " & segmnt & " Terminal Summary Report Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Calls the same GetCommodityTerminalSummary query as the terminal summary handler, but fills
    ''' client-keyed fields and sends under the client-wise message codes.
    ''' </summary>
    Public Sub ProcessMCXClientWiseTerminalRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal MsgCd As MessageCodes)
        Dim resp As New ClassLibrary.mdlStructure.FuncResponse
        Dim dt As DataTable
        Dim ClientTermWiseSummaryReq As xHawkEyeStructures.mdlStructures.ClientPosnRequest

        Try
            ClientTermWiseSummaryReq = New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            ClientTermWiseSummaryReq = CType(Bytes2Struct(Bytes2Process, ClientTermWiseSummaryReq.GetType), xHawkEyeStructures.mdlStructures.ClientPosnRequest)

            ClientTermWiseSummaryReq.Segment = segment.Trim

            resp = g_oBusLogic.GetCommodityTerminalSummary(ClientTermWiseSummaryReq)
            dt = New DataTable

            If resp.bStatus = True Then
                Dim TerminalWiseSummary As New DataTable
                TerminalWiseSummary = CType(resp.oRetObject, DataTable)

                Dim obj As New xHawkEyeStructures.mdlStructures.TerminalSummaryResponse
                obj.TerminalData = New xHawkEyeStructures.mdlStructures.stTerminalDetails(199) {}
                obj.PktCount = Math.Ceiling(TerminalWiseSummary.Rows.Count / 200)

                For row As Integer = 0 To TerminalWiseSummary.Rows.Count - 1
                    Dim ind As Integer = row Mod 200

                    ' ClientCode is required; a missing column throws into the catch block.
                    obj.TerminalData(ind).ClientCode = TerminalWiseSummary.Rows(row).Item("ClientCode").ToString

                    ' Branch code, branch name and client name are optional and set to an empty
                    ' string explicitly when their column is absent, rather than left at the
                    ' default.
                    If TerminalWiseSummary.Columns.IndexOf("BranchCode") <> -1 Then
                        obj.TerminalData(ind).BranchCode = TerminalWiseSummary.Rows(row).Item("BranchCode").ToString
                    Else
                        obj.TerminalData(ind).BranchCode = ""
                    End If

                    If TerminalWiseSummary.Columns.IndexOf("BranchName") <> -1 Then
                        obj.TerminalData(ind).BranchName = TerminalWiseSummary.Rows(row).Item("BranchName").ToString
                    Else
                        obj.TerminalData(ind).BranchName = ""
                    End If

                    If TerminalWiseSummary.Columns.IndexOf("ClientName") <> -1 Then
                        obj.TerminalData(ind).ClientName = TerminalWiseSummary.Rows(row).Item("ClientName").ToString
                    Else
                        obj.TerminalData(ind).ClientName = ""
                    End If

                    ' Money values are scaled by 100, as in the terminal summary; no client count
                    ' is sent here.
                    obj.TerminalData(ind).BuyValue = CDbl(TerminalWiseSummary.Rows(row).Item("BuyValue")) * 100
                    obj.TerminalData(ind).SellValue = CDbl(TerminalWiseSummary.Rows(row).Item("SellValue")) * 100
                    obj.TerminalData(ind).NetTurnOver = CDbl(TerminalWiseSummary.Rows(row).Item("NetTurnOver")) * 100
                    obj.TerminalData(ind).TotalTurnOver = CDbl(TerminalWiseSummary.Rows(row).Item("TotalTurnOver")) * 100
                    obj.TerminalData(ind).M2M = CDbl(TerminalWiseSummary.Rows(row).Item("M2M")) * 100

                    ' Same flush rule: a full packet of 200 is sent with a decremented PktCount
                    ' only when more rows follow.
                    If (row + 1) Mod 200 = 0 Then
                        If row <> TerminalWiseSummary.Rows.Count - 1 Then
                            obj.PktCount = obj.PktCount - 1
                            If segment = "MCX" Then
                                SendData2Clients(obj, MessageCodes.MCXClWiseTerminalWiseSummary, SocketID)
                            ElseIf segment = "NCDEX" Then
                                SendData2Clients(obj, MessageCodes.NCDEXClWiseTerminalWiseSummary, SocketID)
                            ElseIf segment = "MXU" Then
                                SendData2Clients(obj, MessageCodes.MCXCurrencyClWiseTerminalSummary, SocketID)
                            End If
                            obj.TerminalData = New xHawkEyeStructures.mdlStructures.stTerminalDetails(199) {}
                        End If
                    End If
                Next

                ' The closing packet carries PktCount 0 and any remaining rows, or 200 default
                ' entries when there were no rows.
                obj.PktCount = 0
                If segment = "MCX" Then
                    SendData2Clients(obj, MessageCodes.MCXClWiseTerminalWiseSummary, SocketID)
                ElseIf segment = "NCDEX" Then
                    SendData2Clients(obj, MessageCodes.NCDEXClWiseTerminalWiseSummary, SocketID)
                ElseIf segment = "MXU" Then
                    SendData2Clients(obj, MessageCodes.MCXCurrencyClWiseTerminalSummary, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, resp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Dim segmnt As String = ""

            If segment = "MCX" Then
                segmnt = "MCX"
            ElseIf segment = "NCDEX" Then
                segmnt = "NCDEX"
            ElseIf segment = "MXU" Then
                segmnt = "MCX Currency"
            End If

            ' The error text names the client-wise terminal summary with the mapped segment label.
            SendErrorMsg(SocketID, "Unable to Process " & segmnt & " Client Wise Terminal Summary Request", MsgCd)
        End Try
    End Sub
End Module
