' Handles four client position and summary requests for the MCX/NCDEX commodity and currency
' segments. Each handler turns the incoming bytes into a ClientPosnRequest, asks g_oBusLogic for
' the data, and streams the resulting rows back to the requesting socket as a series of fixed-size
' packets. Each packet carries a Pktcount that counts down so the client can tell how many packets
' still follow; it reaches zero on the final packet whenever there is at least one row. Rows are
' copied into a preallocated array per packet, and decimal amounts are scaled to integers. When
' the business call reports failure, or any step throws, the client receives an error message
' under the request's own message code instead.
Imports ClassLibrary
Imports ClassLibrary.mdlStructure
Imports ClassLibrary.mdlCommon
Imports ClientServer.mdlCommon
Imports xHawkEyeStructures
Imports xHawkEyeStructures.mdlStructMCX
Imports xHawkEyeStructures.mdlStructures
Imports System.Reflection
Imports PointerStructures
Imports System.Data.SqlClient
Partial Module mdlReq_MCXNCDEX

    ''' <summary>
    ''' Sends combined scrip-wise currency quantities under MCX_COMBINED_SCRIP_POS in packets of up
    ''' to 100 rows. Pktcount starts at the packet total and is decremented just before each send,
    ''' so for 250 rows it starts at 3 and the packets go out carrying 2, 1 and 0.
    ''' </summary>
    Public Sub ProcessCombinedScripCurrencyQtyRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim stResponse As New mdlStructure.FuncResponse
        Try
            Dim stReq As New ClientPosnRequest
            ' Bytes2Struct maps the raw request bytes onto the ClientPosnRequest layout. The New
            ' instance is needed only to supply its type and is replaced by the result.
            stReq = CType(Bytes2Struct(Bytes2Process, stReq.GetType), ClientPosnRequest)

            stResponse = g_oBusLogic.GetCombinedScripWiseCurrQty(stReq)

            If stResponse.bStatus = True Then
                Dim dtData As DataTable = stResponse.oRetObject
                Dim stMCXComSumRes As New stMCXClientPosnResponse
                Dim iPackets As Integer
                ' Ceiling rounds up so that a partial last block still counts: 201 rows give 3
                ' packets. With zero rows this is 0, the loop is skipped, and the single send
                ' after it goes out empty with Pktcount -1.
                iPackets = Math.Ceiling(dtData.Rows.Count / 100)
                ' ReDim(99) gives 100 default slots. In a final partial packet the unused slots
                ' stay at their defaults, as do optional fields whose columns are absent.
                ReDim stMCXComSumRes.stMCXBaseData(99)
                For l = 0 To dtData.Rows.Count - 1
                    ' Slot within the current packet: row 0 and row 100 both land in slot 0.
                    Dim rIdx As Integer = l Mod 100
                    ' This is refreshed on every row, but the value that reaches the client is the
                    ' one set just before each send.
                    stMCXComSumRes.Pktcount = iPackets
                    With stMCXComSumRes.stMCXBaseData(rIdx)
                        .NSEScripCode = dtData.Rows(l)("ScripName").ToString
                        .Expiry = D2N(dtData.Rows(l)("Expiry"))
                        .SymbolSeries = dtData.Rows(l)("SymbolSeries")
                        .BOD = CLng(dtData.Rows(l)("BOD"))
                        ' Prices go on the wire as fixed-point values with four implied decimals.
                        ' A Rate of 12.34567 becomes 123456.7, which CLng rounds to 123457 before
                        ' it is stored as a Double. Values outside the Long range make CLng throw
                        ' OverflowException, which lands in the Catch.
                        .Rate = CDbl(CLng(CDbl(dtData.Rows(l)("Rate")) * 10000))
                        .BuyQty = CLng(dtData.Rows(l)("BuyQty"))
                        .BuyAvgRate = CDbl(CLng(CDbl(dtData.Rows(l)("BuyAvgRate")) * 10000))
                        .SellQty = CLng(dtData.Rows(l)("SellQty"))
                        .SellAvgRate = CDbl(CLng(CDbl(dtData.Rows(l)("SellAvgRate")) * 10000))
                        ' Optional columns are read only when the table has them, so one handler
                        ' serves result sets both with and without these fields.
                        If dtData.Columns.IndexOf("Booked") <> -1 Then
                            ' Booked and M2M use the same four-decimal scaling but are narrowed to
                            ' Single, which holds only about seven significant digits.
                            .Booked = CSng(CLng(CDbl(dtData.Rows(l)("Booked")) * 10000))
                        End If
                        If dtData.Columns.IndexOf("M2M") <> -1 Then
                            .M2M = CSng(CLng(CDbl(dtData.Rows(l)("M2M")) * 10000))
                        End If
                        If dtData.Columns.IndexOf("LastRate") <> -1 Then
                            .LastRate = CDbl(CLng(CDbl(dtData.Rows(l)("LastRate")) * 10000))
                        End If
                        If dtData.Columns.IndexOf("Exchange") <> -1 Then
                            .Exchange = dtData.Rows(l)("Exchange")
                        End If
                    End With
                    ' A full block of 100 has just been filled. It is sent here only when more
                    ' rows follow; if this was the last row, the block is left for the send after
                    ' the loop.
                    If (l + 1) Mod 100 = 0 Then
                        If l <> dtData.Rows.Count - 1 Then
                            iPackets -= 1
                            stMCXComSumRes.Pktcount = iPackets
                            SendData2Clients(stMCXComSumRes, MessageCodes.MCX_COMBINED_SCRIP_POS, SocketID)
                            ' A fresh array for each packet keeps values from the previous block
                            ' out of the slots that the next block does not fill.
                            ReDim stMCXComSumRes.stMCXBaseData(99)
                        End If
                    End If
                Next
                ' Final send for the last block, whether full or partial. After the decrement,
                ' Pktcount is 0 when there was at least one row.
                iPackets -= 1
                stMCXComSumRes.Pktcount = iPackets
                SendData2Clients(stMCXComSumRes, MessageCodes.MCX_COMBINED_SCRIP_POS, SocketID)
            Else
                ' Business-layer failures are reported under the caller's message code, not the
                ' position message code.
                SendErrorMsg(SocketID, stResponse.Msg, MsgCd)
                Exit Sub
            End If

        Catch ex As Exception
            ErrorLog(ex)
            ' stResponse.Msg is whatever was last assigned: the business layer's message if the
            ' exception came after that call, otherwise the Msg of the freshly created
            ' FuncResponse.
            SendErrorMsg(SocketID, stResponse.Msg, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Sends combined scrip-wise commodity quantity details under MCX_COMBINED_COMMODITY_POS, 100
    ''' rows per packet. Unlike the Mod-based batching above, it tracks the slot in rowIndex and
    ''' sends as soon as slot 99 is filled, so with zero rows nothing at all is sent.
    ''' </summary>
    Public Sub ProcessCombinedScripCommodityQtyDetailsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim stResponse As New mdlStructure.FuncResponse
        Try
            Dim stReq As New ClientPosnRequest
            stReq = CType(Bytes2Struct(Bytes2Process, stReq.GetType), ClientPosnRequest)

            stResponse = g_oBusLogic.GetCombinedScripWiseCommodityQtyDetails(stReq)

            If stResponse.bStatus = True Then
                Dim stData As stClientDetails = stResponse.oRetObject
                Dim bIsPending As Boolean = False
                Dim stResp As New stMCXClientPosnResponse
                Dim nPackets As Integer
                ' The packet total is computed up front: 250 rows give 3, and the sends carry
                ' Pktcount 2, 1 and 0.
                nPackets = CInt(Math.Ceiling(stData.dtClientData.Rows.Count / 100))
                ReDim stResp.stMCXBaseData(99)
                stResp.Pktcount = nPackets

                Dim dtTable As DataTable = stData.dtClientData
                Dim rowIndex As Integer = 0
                For l = 0 To dtTable.Rows.Count - 1
                    ' Slot 99 holds the hundredth row of the block, so this row is converted into
                    ' it and the full packet is sent at once. Tracing 200 rows: row 99 goes out
                    ' with Pktcount 1 and row 199 with 0, leaving nothing pending.
                    If rowIndex = 99 Then
                        ' Cleared because the block being sent holds every row converted so far;
                        ' only a later row sets it again.
                        bIsPending = False
                        nPackets -= 1
                        stResp.Pktcount = nPackets
                        ' The row is handed to ConvertDtSttoStruMCX together with its slot index
                        ' within the current packet.
                        ConvertDtSttoStruMCX(stResp, dtTable.Rows(l), rowIndex, False)
                        SendData2Clients(stResp, MessageCodes.MCX_COMBINED_COMMODITY_POS, SocketID)
                        ' A fresh array keeps the next packet from carrying rows of the one just
                        ' sent.
                        ReDim stResp.stMCXBaseData(99)
                        rowIndex = 0
                    Else
                        bIsPending = True
                        ConvertDtSttoStruMCX(stResp, dtTable.Rows(l), rowIndex, False)
                        rowIndex += 1
                    End If
                Next
                ' A partial block remains, for example rows 200 to 249 of 250, and is sent with
                ' Pktcount decremented to 0.
                If bIsPending = True Then
                    nPackets -= 1
                    stResp.Pktcount = nPackets
                    SendData2Clients(stResp, MessageCodes.MCX_COMBINED_COMMODITY_POS, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, stResponse.Msg, MsgCd)
                Exit Sub
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, stResponse.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same batching as the commodity details handler, but is fed from the currency
    ''' details call and sends under MCX_COMBINED_CURRENCY_POS. Any change to the packet logic needs
    ''' to be mirrored in both handlers.
    ''' </summary>
    Public Sub ProcessCombinedScripCurrencyQtyDetailsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim stResponse As New mdlStructure.FuncResponse
        Try
            Dim stReq As New ClientPosnRequest
            stReq = CType(Bytes2Struct(Bytes2Process, stReq.GetType), ClientPosnRequest)

            stResponse = g_oBusLogic.GetCombinedScripWiseCurrQtyDetails(stReq)

            If stResponse.bStatus = True Then
                Dim stData As stClientDetails = stResponse.oRetObject
                Dim bIsPending As Boolean = False
                Dim stResp As New stMCXClientPosnResponse
                Dim nPackets As Integer
                nPackets = CInt(Math.Ceiling(stData.dtClientData.Rows.Count / 100))
                ReDim stResp.stMCXBaseData(99)
                stResp.Pktcount = nPackets

                Dim dtTable As DataTable = stData.dtClientData
                Dim rowIndex As Integer = 0
                For l = 0 To dtTable.Rows.Count - 1
                    ' Hundredth row of the block: fill slot 99, send immediately, and restart at
                    ' slot 0.
                    If rowIndex = 99 Then
                        bIsPending = False
                        nPackets -= 1
                        stResp.Pktcount = nPackets
                        ConvertDtSttoStruMCX(stResp, dtTable.Rows(l), rowIndex, False)
                        SendData2Clients(stResp, MessageCodes.MCX_COMBINED_CURRENCY_POS, SocketID)
                        ReDim stResp.stMCXBaseData(99)
                        rowIndex = 0
                    Else
                        bIsPending = True
                        ConvertDtSttoStruMCX(stResp, dtTable.Rows(l), rowIndex, False)
                        rowIndex += 1
                    End If
                Next
                ' Only rows converted after the last full send remain. When the row count is an
                ' exact multiple of 100, including zero, no extra packet goes out.
                If bIsPending = True Then
                    nPackets -= 1
                    stResp.Pktcount = nPackets
                    SendData2Clients(stResp, MessageCodes.MCX_COMBINED_CURRENCY_POS, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, stResponse.Msg, MsgCd)
                Exit Sub
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, stResponse.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the combined client summary in packets of 80 rows and picks the message code from the
    ''' trimmed sSegType. NBC sends ELMEVEX_COMMODITY_COMBINED_SUMMARY and MNX sends
    ''' MNX_COMBINED_SUMMARY. Any other value turns every send into a no-op, with no error reply.
    ''' </summary>
    Public Sub ProcessElmeVexCommoditySummaryRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sSegType As String, ByVal MsgCd As MessageCodes)
        Dim stResponse As New mdlStructure.FuncResponse
        Try
            Dim dtData As DataTable
            Dim stReq As New ClientPosnRequest
            stReq = CType(Bytes2Struct(Bytes2Process, stReq.GetType), ClientPosnRequest)

            stResponse = g_oBusLogic.GetElmeVexCommoditySummary(stReq)

            dtData = New DataTable
            If stResponse.bStatus = True Then
                Dim dtSummaryData As New DataTable
                dtSummaryData = stResponse.oRetObject

                Dim stCombinedSummResp As New stElmeVexCombinedSummaryResponse
                ReDim stCombinedSummResp.stCombinedSummData(79)
                ' For 170 rows this is 3; the sends inside the loop carry 2 and 1, and the final
                ' one is forced to 0. With zero rows, a single empty packet is sent with Pktcount
                ' 0.
                stCombinedSummResp.Pktcount = CInt(Math.Ceiling(dtSummaryData.Rows.Count / 80))
                For l = 0 To dtSummaryData.Rows.Count - 1
                    ' Slot within the current 80-row packet: row 80 lands back in slot 0.
                    Dim rowIndex As Integer = l Mod 80
                    With stCombinedSummResp.stCombinedSummData(rowIndex)
                        ' Required columns are read without a check. A missing one makes the
                        ' DataRow indexer throw, and the request ends in the Catch with the
                        ' generic error text.
                        .BranchID = dtSummaryData.Rows(l)("BranchId").ToString
                        ' When the column is absent, BranchName is set to an empty string rather
                        ' than left at the slot's default.
                        If dtSummaryData.Columns.IndexOf("BranchName") <> -1 Then
                            .BranchName = dtSummaryData.Rows(l)("BranchName").ToString
                        Else
                            .BranchName = ""
                        End If
                        .ClientCode = dtSummaryData.Rows(l)("ClientCode").ToString
                        .ClientName = dtSummaryData.Rows(l)("ClientName").ToString
                        ' Money amounts carry two implied decimals: 1234.567 becomes 123456.7,
                        ' which CLng rounds to 123457. A DBNull value makes CDbl throw, ending in
                        ' the Catch.
                        .MCXDrCr = CLng(CDbl(dtSummaryData.Rows(l)("MCXDrCr")) * 100)
                        .NCDEXDrCr = CLng(CDbl(dtSummaryData.Rows(l)("NCDEXDrCr")) * 100)
                        .FinalDrCr = CLng(CDbl(dtSummaryData.Rows(l)("FinalDrCr")) * 100)
                        .UncLear = CLng(CDbl(dtSummaryData.Rows(l)("UncLear")) * 100)
                        .Collateral = CLng(CDbl(dtSummaryData.Rows(l)("Collateral")) * 100)
                        If dtSummaryData.Columns.IndexOf("CollateralAHC") <> -1 Then
                            .CollAHC = CLng(CDbl(dtSummaryData.Rows(l)("CollateralAHC")) * 100)
                        End If
                        .OverallDrCr = CLng(CDbl(dtSummaryData.Rows(l)("OverallDrCr")) * 100)
                        .SPANReq = CLng(CDbl(dtSummaryData.Rows(l)("SPANReq")) * 100)
                        .ExposureReq = CLng(CDbl(dtSummaryData.Rows(l)("ExposureReq")) * 100)
                        .TotalMgnReq = CLng(CDbl(dtSummaryData.Rows(l)("TotalMgnReq")) * 100)
                        .ExpNoOfTimes = CLng(CDbl(dtSummaryData.Rows(l)("ExpNoOfTimes")) * 100)
                        .M2M = CLng(CDbl(dtSummaryData.Rows(l)("M2M")) * 100)
                        .M2MPerC = CLng(CDbl(dtSummaryData.Rows(l)("M2MPerC")) * 100)
                        If dtSummaryData.Columns.IndexOf("MarginPerc") <> -1 Then
                            .MarginPerC = CLng(CDbl(dtSummaryData.Rows(l)("MarginPerc")) * 100)
                        End If
                        If dtSummaryData.Columns.IndexOf("SHORTAGE") <> -1 Then
                            .ShortMargin = CLng(CDbl(dtSummaryData.Rows(l)("SHORTAGE")) * 100)
                        End If

                        If dtSummaryData.Columns.IndexOf("ADDMGN") <> -1 Then
                            .ADDMGN = CLng(CDbl(dtSummaryData.Rows(l)("ADDMGN")) * 100)
                        End If
                        If dtSummaryData.Columns.IndexOf("TenderMGN") <> -1 Then
                            .TenderMGN = CLng(CDbl(dtSummaryData.Rows(l)("TenderMGN")) * 100)
                        End If
                        If dtSummaryData.Columns.IndexOf("SpecialMGN") <> -1 Then
                            .SpecialMGN = CLng(CDbl(dtSummaryData.Rows(l)("SpecialMGN")) * 100)
                        End If
                        .Remarks = dtSummaryData.Rows(l)("Remarks").ToString
                        If dtSummaryData.Columns.IndexOf("MCXMGN") <> -1 Then
                            .MCXMgn = CLng(CDbl(dtSummaryData.Rows(l)("MCXMGN")) * 100)
                        End If
                        If dtSummaryData.Columns.IndexOf("NCDEXMGN") <> -1 Then
                            .NCDEXMgn = CLng(CDbl(dtSummaryData.Rows(l)("NCDEXMGN")) * 100)
                        End If
                        If dtSummaryData.Columns.IndexOf("IncDecMgn") <> -1 Then
                            .IncDecMgn = CLng(CDbl(dtSummaryData.Rows(l)("IncDecMgn")) * 100)
                        End If
                        If dtSummaryData.Columns.IndexOf("MCXTotMgn") <> -1 Then
                            .MCXTotMgn = CLng(CDbl(dtSummaryData.Rows(l)("MCXTotMgn")) * 100)
                        End If
                        If dtSummaryData.Columns.IndexOf("NCDEXTotMgn") <> -1 Then
                            .NCDEXTotMgn = CLng(CDbl(dtSummaryData.Rows(l)("NCDEXTotMgn")) * 100)
                        End If
                        If dtSummaryData.Columns.IndexOf("SHORTAGEEXCLUDINGCOLLATERAL") <> -1 Then
                            .ShorExcCollat = CLng(CDbl(dtSummaryData.Rows(l)("SHORTAGEEXCLUDINGCOLLATERAL")) * 100)
                        End If
                        If dtSummaryData.Columns.IndexOf("ChequeReceived") <> -1 Then
                            ' These optional amounts are converted without the factor of 100, so
                            ' any fraction is rounded away rather than kept as two decimals.
                            .ChqRecd = CLng(CDbl(dtSummaryData.Rows(l)("ChequeReceived")))
                        End If
                        If dtSummaryData.Columns.IndexOf("MCXMTM") <> -1 Then
                            .MCXMTM = CLng(CDbl(dtSummaryData.Rows(l)("MCXMTM")))
                        End If
                        If dtSummaryData.Columns.IndexOf("NCDEXMTM") <> -1 Then
                            .NCDEXMTM = CLng(CDbl(dtSummaryData.Rows(l)("NCDEXMTM")))
                        End If

                        If dtSummaryData.Columns.IndexOf("FinalDrCrColl") <> -1 Then
                            .FinalDrCrColl = CLng(CDbl(dtSummaryData.Rows(l)("FinalDrCrColl")))
                        End If

                        If dtSummaryData.Columns.IndexOf("FamilyCode") <> -1 Then
                            .FamilyCode = dtSummaryData.Rows(l)("FamilyCode").ToString
                        End If

                        If dtSummaryData.Columns.IndexOf("OptLiqVal") <> -1 Then
                            .OptLiqVal = CLng(dtSummaryData.Rows(l)("OptLiqVal"))
                        End If
                        If dtSummaryData.Columns.IndexOf("BKDPL") <> -1 Then
                            .BKDPL = CLng(dtSummaryData.Rows(l)("BKDPL"))
                        End If
                        If dtSummaryData.Columns.IndexOf("MTM") <> -1 Then
                            ' The MTM column feeds BKDM2M, which is separate from the required M2M
                            ' column above.
                            .BKDM2M = CLng(dtSummaryData.Rows(l)("MTM"))
                        End If
                        If dtSummaryData.Columns.IndexOf("BODOpeningBal") <> -1 Then
                            .BODOpeningBal = CLng(dtSummaryData.Rows(l)("BODOpeningBal"))
                        End If
                        If dtSummaryData.Columns.IndexOf("OptBSPrem") <> -1 Then
                            .OptBSPrem = CLng(dtSummaryData.Rows(l)("OptBSPrem"))
                        End If

                        If dtSummaryData.Columns.IndexOf("InitSpanMgn") <> -1 Then
                            .InitSpnMgn = CLng(dtSummaryData.Rows(l)("InitSpanMgn"))
                        End If
                        If dtSummaryData.Columns.IndexOf("InitExpMgn") <> -1 Then
                            .InitExpMgn = CLng(dtSummaryData.Rows(l)("InitExpMgn"))
                        End If
                        If dtSummaryData.Columns.IndexOf("InitTotalMgn") <> -1 Then
                            .InitTotMgn = CLng(dtSummaryData.Rows(l)("InitTotalMgn"))
                        End If

                        If dtSummaryData.Columns.IndexOf("OptionLiqVal") <> -1 Then
                            .OptionLiqVal = CLng(dtSummaryData.Rows(l)("OptionLiqVal"))
                        End If
                        If dtSummaryData.Columns.IndexOf("OptionBuyPremium") <> -1 Then
                            .OptionBuyPrem = CLng(dtSummaryData.Rows(l)("OptionBuyPremium"))
                        End If
                        If dtSummaryData.Columns.IndexOf("OptionSellPremium") <> -1 Then
                            .OptionSellPrem = CLng(dtSummaryData.Rows(l)("OptionSellPremium"))
                        End If

                    End With
                    ' After every 80th row the full block is sent, unless that row was the last
                    ' one; in that case the block is left for the send after the loop.
                    If (l + 1) Mod 80 = 0 Then
                        If l <> dtSummaryData.Rows.Count - 1 Then
                            stCombinedSummResp.Pktcount -= 1
                            If sSegType.Trim = "NBC" Then
                                SendData2Clients(stCombinedSummResp, MessageCodes.ELMEVEX_COMMODITY_COMBINED_SUMMARY, SocketID)
                            ElseIf sSegType.Trim = "MNX" Then
                                SendData2Clients(stCombinedSummResp, MessageCodes.MNX_COMBINED_SUMMARY, SocketID)
                            End If
                            ReDim stCombinedSummResp.stCombinedSummData(79)
                        End If
                    End If
                Next
                ' The closing packet is marked 0 explicitly, so a terminating packet is sent even
                ' when the rows fill the last block exactly.
                stCombinedSummResp.Pktcount = 0
                If sSegType.Trim = "NBC" Then
                    SendData2Clients(stCombinedSummResp, MessageCodes.ELMEVEX_COMMODITY_COMBINED_SUMMARY, SocketID)
                ElseIf sSegType.Trim = "MNX" Then
                    SendData2Clients(stCombinedSummResp, MessageCodes.MNX_COMBINED_SUMMARY, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, stResponse.Msg, MsgCd)
                Exit Sub
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Unlike the other handlers, an exception here returns a fixed message rather than
            ' stResponse.Msg.
            SendErrorMsg(SocketID, "Unable to Process Combined Commodity Summary Request", MsgCd)
        End Try
    End Sub
End Module
