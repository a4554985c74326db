' Serves client socket requests for commodity M2M summaries (DGCX and NCDEX), RCM trade lists (MCX
' and NCDEX) and a commodity M2M report. Each handler decodes the request bytes with Bytes2Struct
' and asks g_oBusLogic for a DataTable. It then streams the rows back to the socket in fixed-size
' packets. All five handlers page the same way: a fresh array per packet, a packet count that
' starts at the total and drops before each intermediate send, and a last send with the count set
' to 0. Data goes out under a fixed response code, while failures go back through SendErrorMsg
' under the request's own message code.
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports ClientServer.mdlCommon
Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeDataLayer.clsConfig
Imports xHawkEyeStructures.mdlStructMCX
Partial Module mdlReq_MCXNCDEX

    ''' <summary>
    ''' Packs DGCX M2M summary rows 50 per packet. Columns read without an IndexOf check
    ''' (ClientCode, LedBal, the margin, M2M and obligation columns) must exist and convert with
    ''' CSng. A missing column or a DBNull value raises, which ends the loop and sends the fixed
    ''' DGCX error text; any packets already sent stay sent.
    ''' </summary>
    Sub ProcessCommDGCXM2MSummary(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim FResp As FuncResponse = Nothing
            Dim PositionReq As New stClientPosnRequestNew
            PositionReq = Bytes2Struct(Bytes2Process, PositionReq.GetType())
            FResp = g_oBusLogic.GetCommDGCXM2MSummary(PositionReq)
            If FResp.bStatus Then
                Dim dt As New DataTable
                dt = FResp.oRetObject

                Dim Datares As New stCommM2MSummaryResponse
                ' Slots 0..49 hold one packet, and a row's slot is cnt Mod 50.
                ReDim Datares.M2MSUmmData(49)
                ' PktCount starts at the packet total, e.g. 120 rows give Ceiling(2.4) = 3.
                Datares.PktCount = Math.Ceiling(dt.Rows.Count / 50)
                For cnt As Integer = 0 To dt.Rows.Count - 1
                    Dim iRemainder As Integer = cnt Mod 50
                    With Datares.M2MSUmmData(iRemainder)
                        .ClientCode = dt.Rows(cnt)("ClientCode").ToString
                        ' Optional text columns are copied only when the table has them; otherwise
                        ' the field keeps its default value.
                        If dt.Columns.IndexOf("BranchName") <> -1 Then .BranchName = dt.Rows(cnt)("BranchName").ToString
                        If dt.Columns.IndexOf("ClientName") <> -1 Then .ClientName = dt.Rows(cnt)("ClientName").ToString
                        If dt.Columns.IndexOf("CustCode") <> -1 Then .CustCode = dt.Rows(cnt)("CustCode").ToString
                        .COLedBal = CSng(dt.Rows(cnt)("LedBal"))
                        .InitSPANMgn = CSng(dt.Rows(cnt)("InitSPANMgn"))
                        .InitExpMgn = CSng(dt.Rows(cnt)("InitExpMgn"))
                        .InitTotMgn = CSng(dt.Rows(cnt)("InitTotMgn"))
                        .CommodityM2M = CSng(dt.Rows(cnt)("CommodityMTM"))
                        If dt.Columns.IndexOf("OptBuyPrem") <> -1 Then .OptBuyPrem = CSng(dt.Rows(cnt)("OptBuyPrem"))
                        If dt.Columns.IndexOf("OptSellPrem") <> -1 Then .OptSellPrem = CSng(dt.Rows(cnt)("OptSellPrem"))
                        If dt.Columns.IndexOf("OptBSPrem") <> -1 Then .OptBSPrem = CSng(dt.Rows(cnt)("OptBSPrem"))
                        .DayObligation = CSng(dt.Rows(cnt)("DayObligation"))
                        .TodaysSPANMgn = CSng(dt.Rows(cnt)("TodaysSPANMgn"))
                        .TodaysExpMgn = CSng(dt.Rows(cnt)("TodaysExpMgn"))
                        .TodaysTotMgn = CSng(dt.Rows(cnt)("TodaysTotMgn"))
                        .IncDecMargin = CSng(dt.Rows(cnt)("IncDecSPANMgn"))
                        .IncDecExpMargin = CSng(dt.Rows(cnt)("IncDecExpMargin"))
                        .IncDecTotMargin = CSng(dt.Rows(cnt)("IncDecTotMargin"))
                        .NetObligation = CSng(dt.Rows(cnt)("NetObligation"))
                        If dt.Columns.IndexOf("ClientName") <> -1 AndAlso dt.Rows(cnt)("ClientName").ToString <> "" Then .ClientName = dt.Rows(cnt)("ClientName")
                        ' BranchCode is set to "" when the column is absent rather than left at
                        ' its default.
                        If dt.Columns.IndexOf("BranchCode") <> -1 Then
                            .BranchCode = dt.Rows(cnt)("BranchCode")
                        Else
                            .BranchCode = ""
                        End If
                        If dt.Columns.IndexOf("CTTChrgs") <> -1 Then .CTCChrgs = dt.Rows(cnt)("CTTChrgs")
                        If dt.Columns.IndexOf("TransactionChrgs") <> -1 Then .TrnsctnChrgs = dt.Rows(cnt)("TransactionChrgs")
                    End With
                    ' After every 50th row a full packet goes out, unless that row is the last
                    ' one, in which case the final send below carries it. With 120 rows, sends
                    ' happen after cnt 49 (PktCount 2) and cnt 99 (PktCount 1), then the final
                    ' send holds rows 100..119 in slots 0..19.
                    If (cnt + 1) Mod 50 = 0 Then
                        If cnt <> dt.Rows.Count - 1 Then
                            Datares.PktCount = Datares.PktCount - 1
                            SendData2Clients(Datares, MessageCodes.M2M_SUMMARY_DGCX_RES, SocketID)
                            ' ReDim gives a fresh, default-filled array, so a short final packet
                            ' never repeats rows from the previous packet in its unused slots.
                            ReDim Datares.M2MSUmmData(49)
                        End If
                    End If
                Next cnt
                ' The last packet is marked with PktCount 0 whatever the count reached. An empty
                ' table still yields one packet with PktCount 0 and only default entries.
                Datares.PktCount = 0
                SendData2Clients(Datares, MessageCodes.M2M_SUMMARY_DGCX_RES, SocketID)
            Else
                ' A business-layer failure passes its own message back under the request's code,
                ' not the response code.
                SendErrorMsg(SocketID, FResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process DGCX Commodity Summary Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same 50-row paging as the DGCX handler, but NCDEX rows also take an optional
    ''' BranchId and skip the charges and BranchCode columns. Replies go out as
    ''' M2M_SUMMARY_NCDEX_RES, and exceptions send the fixed NCDEX error text.
    ''' </summary>
    Sub ProcessCommNCDEXM2MSummary(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim FResp As FuncResponse = Nothing
            Dim PositionReq As New stClientPosnRequestNew
            PositionReq = Bytes2Struct(Bytes2Process, PositionReq.GetType())
            FResp = g_oBusLogic.GetCommNCDEXM2MSummary(PositionReq)
            If FResp.bStatus Then
                Dim dt As New DataTable
                dt = FResp.oRetObject

                Dim Datares As New stCommM2MSummaryResponse
                ReDim Datares.M2MSUmmData(49)
                Datares.PktCount = Math.Ceiling(dt.Rows.Count / 50)
                For cnt As Integer = 0 To dt.Rows.Count - 1
                    Dim iRemainder As Integer = cnt Mod 50
                    With Datares.M2MSUmmData(iRemainder)
                        .ClientCode = dt.Rows(cnt)("ClientCode").ToString
                        If dt.Columns.IndexOf("BranchName") <> -1 Then .BranchName = dt.Rows(cnt)("BranchName").ToString
                        If dt.Columns.IndexOf("BranchId") <> -1 Then .BranchID = dt.Rows(cnt)("BranchId").ToString
                        If dt.Columns.IndexOf("ClientName") <> -1 Then .ClientName = dt.Rows(cnt)("ClientName").ToString
                        If dt.Columns.IndexOf("CustCode") <> -1 Then .CustCode = dt.Rows(cnt)("CustCode").ToString
                        .COLedBal = CSng(dt.Rows(cnt)("LedBal"))
                        .InitSPANMgn = CSng(dt.Rows(cnt)("InitSPANMgn"))
                        .InitExpMgn = CSng(dt.Rows(cnt)("InitExpMgn"))
                        .InitTotMgn = CSng(dt.Rows(cnt)("InitTotMgn"))
                        .CommodityM2M = CSng(dt.Rows(cnt)("CommodityMTM"))
                        If dt.Columns.IndexOf("OptBuyPrem") <> -1 Then .OptBuyPrem = CSng(dt.Rows(cnt)("OptBuyPrem"))
                        If dt.Columns.IndexOf("OptSellPrem") <> -1 Then .OptSellPrem = CSng(dt.Rows(cnt)("OptSellPrem"))
                        If dt.Columns.IndexOf("OptBSPrem") <> -1 Then .OptBSPrem = CSng(dt.Rows(cnt)("OptBSPrem"))
                        .DayObligation = CSng(dt.Rows(cnt)("DayObligation"))
                        .TodaysSPANMgn = CSng(dt.Rows(cnt)("TodaysSPANMgn"))
                        .TodaysExpMgn = CSng(dt.Rows(cnt)("TodaysExpMgn"))
                        .TodaysTotMgn = CSng(dt.Rows(cnt)("TodaysTotMgn"))
                        .IncDecMargin = CSng(dt.Rows(cnt)("IncDecSPANMgn"))
                        .IncDecExpMargin = CSng(dt.Rows(cnt)("IncDecExpMargin"))
                        .IncDecTotMargin = CSng(dt.Rows(cnt)("IncDecTotMargin"))
                        .NetObligation = CSng(dt.Rows(cnt)("NetObligation"))
                    End With
                    ' Intermediate sends happen on each 50-row boundary except when that row is
                    ' the table's last, so exactly 100 rows give one intermediate packet and a
                    ' full final packet with PktCount 0.
                    If (cnt + 1) Mod 50 = 0 Then
                        If cnt <> dt.Rows.Count - 1 Then
                            Datares.PktCount = Datares.PktCount - 1
                            SendData2Clients(Datares, MessageCodes.M2M_SUMMARY_NCDEX_RES, SocketID)
                            ReDim Datares.M2MSUmmData(49)
                        End If
                    End If
                Next cnt
                Datares.PktCount = 0
                SendData2Clients(Datares, MessageCodes.M2M_SUMMARY_NCDEX_RES, SocketID)
            Else
                SendErrorMsg(SocketID, FResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process NCDEX Commodity Summary Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams MCX RCM trade rows as TradePos entries, 50 per packet, with the same Pktcount
    ''' countdown and a final 0. FResp is declared before Try, which puts it in scope for the Catch
    ''' block.
    ''' </summary>
    Sub ProcessMCXRCMRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim FResp As FuncResponse = Nothing
        Try
            Dim PositionReq As New ClientPosnRequest
            PositionReq = Bytes2Struct(Bytes2Process, PositionReq.GetType())
            FResp = g_oBusLogic.GetMCXRCMTrds(PositionReq)
            If FResp.bStatus Then
                Dim dt As New DataTable
                dt = FResp.oRetObject

                Dim Datares As New TradePositionRes
                ReDim Datares.TradePos(49)
                Datares.Pktcount = Math.Ceiling(dt.Rows.Count / 50)
                For cnt As Integer = 0 To dt.Rows.Count - 1
                    Dim iRemainder As Integer = cnt Mod 50
                    With Datares.TradePos(iRemainder)
                        ' ClientCode, ScripID, Series, Buysell, TradeQty, OrderNo, TradeNo and
                        ' TerminalID are read without IndexOf checks, so the table must carry them
                        ' or the request ends in the Catch.
                        .ClientCode = dt.Rows(cnt)("ClientCode")
                        ' The optional name and branch columns fall back to "" when absent, so
                        ' these fields are set explicitly for every row.
                        If dt.Columns.IndexOf("ClientName") <> -1 Then .ClientName = dt.Rows(cnt)("ClientName").ToString Else .ClientName = ""
                        If dt.Columns.IndexOf("BranchCode") <> -1 Then .Branchcode = dt.Rows(cnt)("BranchCode").ToString Else .Branchcode = ""
                        If dt.Columns.IndexOf("BranchName") <> -1 Then .BranchName = dt.Rows(cnt)("BranchName").ToString Else .BranchName = ""
                        .SymbolSeries = dt.Rows(cnt)("ScripID")
                        .Series = dt.Rows(cnt)("Series")
                        .Buysell = dt.Rows(cnt)("Buysell")
                        .TradedQty = dt.Rows(cnt)("TradeQty")
                        ' Price is scaled to hundredths, e.g. a TrdPrice of 123.45 becomes 12345.
                        .TradePrice = CDbl(dt.Rows(cnt)("TrdPrice")) * 100
                        .OrderNo = dt.Rows(cnt)("OrderNo")
                        ' Order time is converted by SecondsFrom1980 before packing.
                        .Ordertime = SecondsFrom1980(dt.Rows(cnt)("OrderTime"))
                        .TradeNo = dt.Rows(cnt)("TradeNo")
                        ' CStr raises on a DBNull OrgClCd, which sends the request to the Catch;
                        ' otherwise the code is trimmed of surrounding spaces.
                        .OrgClCode = CStr(dt.Rows(cnt)("OrgClCd")).Trim
                        If dt.Columns.IndexOf("OrgClName") <> -1 Then .OrgClientName = dt.Rows(cnt)("OrgClName").ToString Else .OrgClientName = ""
                        If dt.Columns.IndexOf("OrgBrCd") <> -1 Then .OrgBranchcode = dt.Rows(cnt)("OrgBrCd").ToString Else .OrgBranchcode = ""
                        If dt.Columns.IndexOf("OrgBrName") <> -1 Then .OrgBranchName = dt.Rows(cnt)("OrgBrName").ToString Else .OrgBranchName = ""
                        .TerminalID = dt.Rows(cnt)("TerminalID")
                    End With
                    If (cnt + 1) Mod 50 = 0 Then
                        If cnt <> dt.Rows.Count - 1 Then
                            Datares.Pktcount = Datares.Pktcount - 1
                            SendData2Clients(Datares, MessageCodes.RES_MCX_RCMTRADES, SocketID)
                            ' A fresh array per packet keeps earlier trades out of the unused
                            ' slots of the last packet.
                            ReDim Datares.TradePos(49)
                        End If
                    End If
                Next cnt
                ' PktCount 0 marks the end of the stream, including the single packet sent for an
                ' empty table.
                Datares.Pktcount = 0
                SendData2Clients(Datares, MessageCodes.RES_MCX_RCMTRADES, SocketID)
            Else
                SendErrorMsg(SocketID, FResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, FResp.Msg, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Matches the MCX RCM handler row for row, differing only in the GetNCDEXRCMTrds call and the
    ''' RES_NCDEX_RCMTRADES reply code.
    ''' </summary>
    Sub ProcessNCDEXRCMRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim FResp As FuncResponse = Nothing
        Try
            Dim PositionReq As New ClientPosnRequest
            PositionReq = Bytes2Struct(Bytes2Process, PositionReq.GetType())
            FResp = g_oBusLogic.GetNCDEXRCMTrds(PositionReq)
            If FResp.bStatus Then
                Dim dt As New DataTable
                dt = FResp.oRetObject

                Dim Datares As New TradePositionRes
                ReDim Datares.TradePos(49)
                Datares.Pktcount = Math.Ceiling(dt.Rows.Count / 50)
                For cnt As Integer = 0 To dt.Rows.Count - 1
                    Dim iRemainder As Integer = cnt Mod 50
                    With Datares.TradePos(iRemainder)
                        .ClientCode = dt.Rows(cnt)("ClientCode")
                        If dt.Columns.IndexOf("ClientName") <> -1 Then .ClientName = dt.Rows(cnt)("ClientName").ToString Else .ClientName = ""
                        If dt.Columns.IndexOf("BranchCode") <> -1 Then .Branchcode = dt.Rows(cnt)("BranchCode").ToString Else .Branchcode = ""
                        If dt.Columns.IndexOf("BranchName") <> -1 Then .BranchName = dt.Rows(cnt)("BranchName").ToString Else .BranchName = ""
                        .SymbolSeries = dt.Rows(cnt)("ScripID")
                        .Series = dt.Rows(cnt)("Series")
                        .Buysell = dt.Rows(cnt)("Buysell")
                        .TradedQty = dt.Rows(cnt)("TradeQty")
                        ' Same hundredths scaling as the MCX handler, e.g. 87.5 becomes 8750.
                        .TradePrice = CDbl(dt.Rows(cnt)("TrdPrice")) * 100
                        .OrderNo = dt.Rows(cnt)("OrderNo")
                        .Ordertime = SecondsFrom1980(dt.Rows(cnt)("OrderTime"))
                        .TradeNo = dt.Rows(cnt)("TradeNo")
                        .OrgClCode = CStr(dt.Rows(cnt)("OrgClCd")).Trim
                        If dt.Columns.IndexOf("OrgClName") <> -1 Then .OrgClientName = dt.Rows(cnt)("OrgClName").ToString Else .OrgClientName = ""
                        If dt.Columns.IndexOf("OrgBrCd") <> -1 Then .OrgBranchcode = dt.Rows(cnt)("OrgBrCd").ToString Else .OrgBranchcode = ""
                        If dt.Columns.IndexOf("OrgBrName") <> -1 Then .OrgBranchName = dt.Rows(cnt)("OrgBrName").ToString Else .OrgBranchName = ""
                        .TerminalID = dt.Rows(cnt)("TerminalID")
                    End With
                    If (cnt + 1) Mod 50 = 0 Then
                        If cnt <> dt.Rows.Count - 1 Then
                            Datares.Pktcount = Datares.Pktcount - 1
                            SendData2Clients(Datares, MessageCodes.RES_NCDEX_RCMTRADES, SocketID)
                            ReDim Datares.TradePos(49)
                        End If
                    End If
                Next cnt
                ' The final packet, full or partial, always goes out with Pktcount 0.
                Datares.Pktcount = 0
                SendData2Clients(Datares, MessageCodes.RES_NCDEX_RCMTRADES, SocketID)
            Else
                SendErrorMsg(SocketID, FResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, FResp.Msg, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Packs the commodity M2M report 150 rows per packet into CommodityM2MData and sends it as
    ''' RES_MTMCOMM_REPORT_MCX, with the same Pktcount countdown and final 0.
    ''' </summary>
    Sub ProcessCommodityTMReportRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim FResp As FuncResponse = Nothing
        Try
            Dim PositionReq As New ClientPosnRequest
            PositionReq = Bytes2Struct(Bytes2Process, PositionReq.GetType())
            FResp = g_oBusLogic.GetCommodityTMReportData(PositionReq)
            If FResp.bStatus Then
                Dim dt As New DataTable
                dt = FResp.oRetObject

                Dim Datares As New stCommodityM2MDataRepsonse
                ReDim Datares.CommodityM2MData(149)
                ' E.g. 320 rows give Ceiling(2.133) = 3 packets: sends after cnt 149 (Pktcount 2)
                ' and cnt 299 (Pktcount 1), then a final packet with rows 300..319 in slots 0..19
                ' and Pktcount 0.
                Datares.Pktcount = Math.Ceiling(dt.Rows.Count / 150)
                For cnt As Integer = 0 To dt.Rows.Count - 1
                    Dim iRemainder As Integer = cnt Mod 150
                    With Datares.CommodityM2MData(iRemainder)
                        ' None of these columns is checked with IndexOf, so each must exist. The
                        ' text fields are trimmed of surrounding spaces.
                        .BranchID = dt.Rows(cnt)("BranchID").ToString.Trim
                        .ClientCode = dt.Rows(cnt)("ClientCode").ToString.Trim
                        .ClientName = dt.Rows(cnt)("ClientName").ToString.Trim
                        ' Amounts and percentages are multiplied by 100, e.g. a Deposit of 2500.5
                        ' becomes 250050 and an MTMPerc of 12.34 becomes 1234. A DBNull value
                        ' makes CDbl raise and ends the request in the Catch.
                        .Deposit = CDbl(dt.Rows(cnt)("Deposit")) * 100
                        .TotalM2M = CDbl(dt.Rows(cnt)("MTM")) * 100
                        .M2MPerC = CDbl(dt.Rows(cnt)("MTMPerc")) * 100
                        .TotalMargin = CDbl(dt.Rows(cnt)("TotalMargin")) * 100
                        .MarginPerc = CDbl(dt.Rows(cnt)("MarginPerc")) * 100
                        .ChequeRecd = CDbl(dt.Rows(cnt)("ChequeRecd")) * 100
                    End With
                    ' The boundary test uses 150 here, matching the array size and the packet
                    ' count divisor; all three must change together.
                    If (cnt + 1) Mod 150 = 0 Then
                        If cnt <> dt.Rows.Count - 1 Then
                            Datares.Pktcount = Datares.Pktcount - 1
                            SendData2Clients(Datares, MessageCodes.RES_MTMCOMM_REPORT_MCX, SocketID)
                            ' Reallocating clears the previous 150 entries before the next packet
                            ' fills from slot 0.
                            ReDim Datares.CommodityM2MData(149)
                        End If
                    End If
                Next cnt
                Datares.Pktcount = 0
                SendData2Clients(Datares, MessageCodes.RES_MTMCOMM_REPORT_MCX, SocketID)
            Else
                SendErrorMsg(SocketID, FResp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, FResp.Msg, Msgcd)
        End Try
    End Sub
End Module
