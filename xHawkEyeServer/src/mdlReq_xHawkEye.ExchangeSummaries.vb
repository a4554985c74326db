' Handles four client report requests by turning the request bytes into a request structure,
' asking g_oBusLogic for a DataTable, and streaming its rows back over the client's socket in
' fixed-size packets. Each handler copies rows into a preallocated array of 150, 200 or 100
' entries. It sends the array whenever it fills, starts a new one, and sends the remainder once
' the loop ends. PktCount counts down so that the last packet of a non-empty reply carries 0.
' Amounts and margins are scaled by 100 and rates by 10000, and every failure ends in SendErrorMsg
' under the incoming MsgCd.
Imports ClientServer.mdlCommon
Imports xHawkEyeDataLayer.mdlDataLayer
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports xHawkEyeStructures.mdlStructures

Partial Module mdlReq_xHawkEye

    ''' <summary>
    ''' Replies with one stNSEMCX entry per DataTable row, 150 entries per packet, always under
    ''' MessageCodes.NSEBSESummary; MsgCd is used only for error replies.
    ''' </summary>
    Public Sub ProcessNSEBSESummary(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim stReq As New stClientPosnRequestNew
        ' stResp starts as a new FuncResponse so the Catch block can read its Msg even when the
        ' failure happens before the business call returns.
        Dim stResp As New FuncResponse
        Try

            ' stReq.GetType tells Bytes2Struct which type to build from the raw bytes, which is
            ' why stReq is created before this call.
            stReq = Bytes2Struct(Bytes2Process, stReq.GetType)
            stResp = g_oBusLogic.GetNSEBSESummary(stReq)
            Dim dtProdData As DataTable
            If stResp.bStatus Then
                ' oRetObject is treated as a DataTable here; any other object fails the implicit
                ' conversion and ends in the Catch block.
                dtProdData = stResp.oRetObject

                Dim Response As New stNSEMCXReportResponse
                Dim iPacketCount As Integer
                ' This is the packet count, rounded up: 320 rows give 320/150 = 2.13, so 3
                ' packets, and zero rows give 0.
                iPacketCount = Math.Ceiling(dtProdData.Rows.Count / 150)
                ' A fixed packet has 150 slots (0 to 149); slots left unfilled in the last packet
                ' keep their default values.
                Response.stNSEMCXReport = New stNSEMCX(149) {}
                Dim i As Integer, idx As Integer
                For i = 0 To dtProdData.Rows.Count - 1
                    ' This is the slot within the current packet: rows 0 and 150 both go to slot
                    ' 0, and row 319 goes to slot 19.
                    idx = i Mod 150
                    ' With on the array element writes directly into that slot, so the fields set
                    ' below land in the packet being built.
                    With Response.stNSEMCXReport(idx)
                        ' ToString turns a DBNull into an empty string; columns read without it,
                        ' such as ClientCode, must hold a value that converts to the field type,
                        ' or the cast throws and the client gets an error reply.
                        .BranchID = dtProdData.Rows(i)("BranchId").ToString
                        ' IndexOf returns -1 for an absent column, so a missing optional column
                        ' leaves its field at the default, while indexing a missing required
                        ' column throws.
                        If dtProdData.Columns.IndexOf("BRANCHNAME") <> -1 Then
                            .BranchName = dtProdData.Rows(i)("BRANCHNAME").ToString
                        End If
                        .ClientCode = dtProdData.Rows(i)("ClientCode")
                        .ClientName = dtProdData.Rows(i)("ClientName")
                        ' Amounts are scaled by 100, so 1234.56 is sent as 123456; CDbl on a
                        ' DBNull throws and ends in the Catch block.
                        .BSESXDrCr = CDbl(dtProdData.Rows(i)("BSESXDrCr")) * 100
                        .NSESXDrCr = CDbl(dtProdData.Rows(i)("NSESXDrCr")) * 100
                        .FinalDrCr = CDbl(dtProdData.Rows(i)("FinalDrCr")) * 100
                        .Unclear = CDbl(dtProdData.Rows(i)("Unclear")) * 100
                        .CollateralValue = CDbl(dtProdData.Rows(i)("Collateral")) * 100
                        .CollateralValueAHC = CDbl(dtProdData.Rows(i)("CollateralAHC")) * 100
                        If dtProdData.Columns.IndexOf("CollateralAHCExch") <> -1 Then
                            .CollValAHCExch = CDbl(dtProdData.Rows(i)("CollateralAHCExch")) * 100
                        End If
                        .SPANMGN = CDbl(dtProdData.Rows(i)("SPANMgn")) * 100
                        .ExpMGN = CDbl(dtProdData.Rows(i)("ExposureMgn")) * 100
                        .TotMGN = CDbl(dtProdData.Rows(i)("TotalMgn")) * 100
                        .CombinedM2M = CDbl(dtProdData.Rows(i)("CombinedM2M")) * 100
                        .MgnShortFall = CDbl(dtProdData.Rows(i)("MgnShortFall")) * 100
                        .NetFundAvailable = CDbl(dtProdData.Rows(i)("NetFund")) * 100
                        ' Counts and percentages get the same factor of 100 as the amounts, so 2.5
                        ' is sent as 250.
                        .ExpNoofTimes = CDbl(dtProdData.Rows(i)("ExpNoOfTimes")) * 100
                        .M2M = CDbl(dtProdData.Rows(i)("M2MPerC")) * 100
                        .MarginPerc = CDbl(dtProdData.Rows(i)("MarginPerc")) * 100
                        If dtProdData.Columns.IndexOf("OptLiqVal") <> -1 Then
                            .OptionLiqValue = CDbl(dtProdData.Rows(i)("OptLiqVal")) * 100
                        End If
                        If dtProdData.Columns.IndexOf("OptBSPrem") <> -1 Then
                            .OptionBSPremium = CDbl(dtProdData.Rows(i)("OptBSPrem")) * 100
                        End If
                        If dtProdData.Columns.IndexOf("FOTOTALMGN") <> -1 Then
                            .FOTOTMGN = CDbl(dtProdData.Rows(i)("FOTOTALMGN")) * 100
                        End If
                        If dtProdData.Columns.IndexOf("NETPremium") <> -1 Then
                            .NetPremium = CDbl(dtProdData.Rows(i)("NETPremium")) * 100
                        End If

                        If dtProdData.Columns.IndexOf("TLedger") <> -1 Then
                            .TLedger = CDbl(dtProdData.Rows(i)("TLedger")) * 100
                        End If
                        If dtProdData.Columns.IndexOf("EPIStock") <> -1 Then
                            .EPIStock = CDbl(dtProdData.Rows(i)("EPIStock")) * 100
                        End If
                        If dtProdData.Columns.IndexOf("Remarks") <> -1 Then
                            ' Remarks is the only text field in this handler that is trimmed.
                            .Remarks = dtProdData.Rows(i)("Remarks").ToString.Trim
                        End If

                        If dtProdData.Columns.IndexOf("IncDecMgn") <> -1 Then
                            .IncDecMgn = CDbl(dtProdData.Rows(i)("IncDecMgn")) * 100
                        End If

                        ' The plus sign is part of the column name, which is matched as it stands
                        ' rather than computed; its value fills Total.
                        If dtProdData.Columns.IndexOf("FinalDrCr+CollAHC") <> -1 Then
                            .Total = CDbl(dtProdData.Rows(i)("FinalDrCr+CollAHC")) * 100
                        End If

                        ' This check comes after every field is written, so the 150th row sits
                        ' inside the packet it completes.
                        If (i + 1) Mod 150 = 0 Then
                            ' When the row that fills a packet is also the last row, the send is
                            ' left to the code after the loop, so that packet goes out once with
                            ' PktCount 0 and is not followed by an empty packet.
                            If i <> dtProdData.Rows.Count - 1 Then
                                ' Decrementing before the send makes PktCount the number of
                                ' packets still to come: with 3 packets, the first two carry 2 and
                                ' 1.
                                iPacketCount -= 1
                                Response.PktCount = iPacketCount
                                SendData2Clients(Response, MessageCodes.NSEBSESummary, SocketID)
                                ' A fresh array keeps rows of the packet just sent out of the
                                ' unused slots of the next one.
                                Response.stNSEMCXReport = New stNSEMCX(149) {}
                            End If
                        End If
                    End With
                Next i
                ' The final, possibly partial packet carries 0 when at least one row exists; with
                ' zero rows the counter started at 0, so an all-default array goes out with
                ' PktCount -1.
                iPacketCount -= 1
                Response.PktCount = iPacketCount
                SendData2Clients(Response, MessageCodes.NSEBSESummary, SocketID)
            Else
                ' When bStatus is False, the business layer's Msg goes back under the incoming
                ' MsgCd.
                SendErrorMsg(SocketID, stResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ' Packets already sent stay sent, so the client can receive this error after part of
            ' the data; if the exception came before the business call returned, Msg is whatever
            ' the new FuncResponse held.
            ErrorLog(ex)
            SendErrorMsg(SocketID, stResp.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same packet scheme as ProcessNSEBSESummary, but reads a ClientPosnRequest, packs
    ''' 200 stNSEMCXSummaryDetails entries per packet and sends data under
    ''' MessageCodes.NSEMCXSummaryDetails.
    ''' </summary>
    Public Sub ProcessNSEMCXSummaryDetails(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim stReq As New ClientPosnRequest
        Dim stResp As New FuncResponse
        Try

            stReq = Bytes2Struct(Bytes2Process, stReq.GetType)
            stResp = g_oBusLogic.GetNSEMCXSummaryDetailsResponse(stReq)
            Dim dtProdData As DataTable
            If stResp.bStatus Then
                dtProdData = stResp.oRetObject

                Dim Response As New stNSEMCXSummaryDetailsReportResponse
                Dim iPacketCount As Integer
                ' 320 rows give Ceiling(1.6) = 2 packets; the first is sent after row 199 and
                ' carries PktCount 1.
                iPacketCount = Math.Ceiling(dtProdData.Rows.Count / 200)
                Response.stNSEMCXSummaryDetailsReport = New stNSEMCXSummaryDetails(199) {}
                Dim i As Integer, idx As Integer
                For i = 0 To dtProdData.Rows.Count - 1
                    idx = i Mod 200
                    With Response.stNSEMCXSummaryDetailsReport(idx)
                        .ClientCode = dtProdData.Rows(i)("ClientCode").ToString
                        .ScripName = dtProdData.Rows(i)("ScripCode").ToString 'Scripcode changed to scripName 
                        .SymbolSeries = dtProdData.Rows(i)("SymbolSeries")
                        .Exchange = dtProdData.Rows(i)("Exchange")
                        .BOD = dtProdData.Rows(i)("BOD")
                        ' Prices are scaled by 10000 and CLng rounds to a whole number, so
                        ' 101.23456 gives 1012345.6, which is sent as 1012346.
                        .Rate = CLng(CDbl(dtProdData.Rows(i)("Rate")) * 10000)
                        .BuyQty = dtProdData.Rows(i)("BuyQty")
                        .BuyAvgRate = CLng(CDbl(dtProdData.Rows(i)("BuyAvgRate")) * 10000)
                        .SellQty = dtProdData.Rows(i)("SellQty")
                        .SellAvgRate = CLng(CDbl(dtProdData.Rows(i)("SellAvgRate")) * 10000)

                        If dtProdData.Columns.IndexOf("NetQty") <> -1 Then
                            ' NetQty, M2M, BkdM2M and LiqValue are copied without scaling, unlike
                            ' the margins below.
                            .NetQty = dtProdData.Rows(i)("NetQty")
                        End If
                        If dtProdData.Columns.IndexOf("BkdPL") <> -1 Then
                            ' BkdPL goes through CLng without scaling, so 152.6 becomes 153.
                            .BkdPL = CLng(dtProdData.Rows(i)("BkdPL"))
                        End If
                        If dtProdData.Columns.IndexOf("M2M") <> -1 Then
                            .TotalM2M = dtProdData.Rows(i)("M2M")
                        End If
                        If dtProdData.Columns.IndexOf("BkdM2M") <> -1 Then
                            .TotalBkdM2M = dtProdData.Rows(i)("BkdM2M")
                        End If
                        ' SPANMgn is the only margin column read unconditionally, so a table
                        ' without it throws.
                        .SPANMgn = CDbl(dtProdData.Rows(i)("SPANMgn")) * 100
                        If dtProdData.Columns.IndexOf("ExposureMgn") <> -1 Then
                            .ExpMgn = CDbl(dtProdData.Rows(i)("ExposureMgn")) * 100
                        End If
                        If dtProdData.Columns.IndexOf("TotalMgn") <> -1 Then
                            .TotalMgn = CDbl(dtProdData.Rows(i)("TotalMgn")) * 100
                        End If

                        If dtProdData.Columns.IndexOf("LiqValue") <> -1 Then
                            .LiqValue = dtProdData.Rows(i)("LiqValue")
                        End If

                        If dtProdData.Columns.IndexOf("LTP") <> -1 Then
                            ' LTP uses the price factor of 10000 but without CLng, leaving the
                            ' conversion to the field type implicit.
                            .LTP = CDbl(dtProdData.Rows(i)("LTP")) * 10000
                        End If
                        If dtProdData.Columns.IndexOf("fOtotalMargin") <> -1 Then
                            .fOtotalMargin = CDbl(dtProdData.Rows(i)("fOtotalMargin")) * 100
                        End If
                        If dtProdData.Columns.IndexOf("NetPremium") <> -1 Then
                            .NetPremium = CDbl(dtProdData.Rows(i)("NetPremium")) * 100
                        End If
                        ' This is the same completion check as the summary handler, at 200 rows
                        ' per packet.
                        If (i + 1) Mod 200 = 0 Then
                            If i <> dtProdData.Rows.Count - 1 Then
                                iPacketCount -= 1
                                Response.PktCount = iPacketCount
                                SendData2Clients(Response, MessageCodes.NSEMCXSummaryDetails, SocketID)
                                Response.stNSEMCXSummaryDetailsReport = New stNSEMCXSummaryDetails(199) {}
                            End If
                        End If
                    End With
                Next i
                ' The counter is set to 0 rather than decremented; after a non-empty table it is
                ' already 1 here, so the result is the same, and an empty table yields 0 instead
                ' of -1.
                iPacketCount = 0
                Response.PktCount = iPacketCount
                ' Data packets use the fixed NSEMCXSummaryDetails code, not the incoming MsgCd.
                SendData2Clients(Response, MessageCodes.NSEMCXSummaryDetails, SocketID)
            Else
                SendErrorMsg(SocketID, stResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ' In this handler an exception is logged and the client gets an error message.
            ErrorLog(ex)
            ' The error text is stResp.Msg, which keeps its initial value if
            ' GetNSEMCXSummaryDetailsResponse never returned.
            SendErrorMsg(SocketID, stResp.Msg, MsgCd)
        End Try
    End Sub


    ''' <summary>
    ''' Maps rows exactly as ProcessNSEMCXSummaryDetails does, but takes them from
    ''' GetNSEBSESummaryDetailsResponse and sends them under MessageCodes.NSEBSESummaryDetails in
    ''' the same stNSEMCXSummaryDetailsReportResponse layout.
    ''' </summary>
    Public Sub ProcessNSEBSESummaryDetails(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim stReq As New ClientPosnRequest
        Dim stResp As New FuncResponse
        Try

            stReq = Bytes2Struct(Bytes2Process, stReq.GetType)
            stResp = g_oBusLogic.GetNSEBSESummaryDetailsResponse(stReq)
            Dim dtProdData As DataTable
            If stResp.bStatus Then
                dtProdData = stResp.oRetObject

                Dim Response As New stNSEMCXSummaryDetailsReportResponse
                Dim iPacketCount As Integer
                ' With 200 rows per packet, 400 rows give exactly 2 packets, and row 399 is sent
                ' by the code after the loop.
                iPacketCount = Math.Ceiling(dtProdData.Rows.Count / 200)
                Response.stNSEMCXSummaryDetailsReport = New stNSEMCXSummaryDetails(199) {}
                Dim i As Integer, idx As Integer
                For i = 0 To dtProdData.Rows.Count - 1
                    idx = i Mod 200
                    With Response.stNSEMCXSummaryDetailsReport(idx)

                        .ClientCode = dtProdData.Rows(i)("ClientCode").ToString
                        .ScripName = dtProdData.Rows(i)("ScripCode").ToString 'Scripcode changed to scripName 
                        .SymbolSeries = dtProdData.Rows(i)("SymbolSeries")
                        .Exchange = dtProdData.Rows(i)("Exchange")
                        .BOD = dtProdData.Rows(i)("BOD")
                        ' Rate, BuyAvgRate and SellAvgRate are sent as whole numbers scaled by
                        ' 10000.
                        .Rate = CLng(CDbl(dtProdData.Rows(i)("Rate")) * 10000)
                        .BuyQty = dtProdData.Rows(i)("BuyQty")
                        .BuyAvgRate = CLng(CDbl(dtProdData.Rows(i)("BuyAvgRate")) * 10000)
                        .SellQty = dtProdData.Rows(i)("SellQty")
                        .SellAvgRate = CLng(CDbl(dtProdData.Rows(i)("SellAvgRate")) * 10000)

                        If dtProdData.Columns.IndexOf("NetQty") <> -1 Then
                            .NetQty = dtProdData.Rows(i)("NetQty")
                        End If
                        If dtProdData.Columns.IndexOf("BkdPL") <> -1 Then
                            .BkdPL = CLng(dtProdData.Rows(i)("BkdPL"))
                        End If
                        If dtProdData.Columns.IndexOf("M2M") <> -1 Then
                            .TotalM2M = dtProdData.Rows(i)("M2M")
                        End If
                        If dtProdData.Columns.IndexOf("BkdM2M") <> -1 Then
                            .TotalBkdM2M = dtProdData.Rows(i)("BkdM2M")
                        End If
                        .SPANMgn = CDbl(dtProdData.Rows(i)("SPANMgn")) * 100
                        If dtProdData.Columns.IndexOf("ExposureMgn") <> -1 Then
                            .ExpMgn = CDbl(dtProdData.Rows(i)("ExposureMgn")) * 100
                        End If
                        If dtProdData.Columns.IndexOf("TotalMgn") <> -1 Then
                            .TotalMgn = CDbl(dtProdData.Rows(i)("TotalMgn")) * 100
                        End If

                        If dtProdData.Columns.IndexOf("LiqValue") <> -1 Then
                            .LiqValue = dtProdData.Rows(i)("LiqValue")
                        End If

                        If dtProdData.Columns.IndexOf("LTP") <> -1 Then
                            .LTP = CDbl(dtProdData.Rows(i)("LTP")) * 10000
                        End If

                        If dtProdData.Columns.IndexOf("fOtotalMargin") <> -1 Then
                            .fOtotalMargin = CDbl(dtProdData.Rows(i)("fOtotalMargin")) * 100
                        End If
                        If dtProdData.Columns.IndexOf("NetPremium") <> -1 Then
                            .NetPremium = CDbl(dtProdData.Rows(i)("NetPremium")) * 100
                        End If


                        ' A full packet is sent here only when more rows follow, keeping the last
                        ' one for the final send with PktCount 0.
                        If (i + 1) Mod 200 = 0 Then
                            If i <> dtProdData.Rows.Count - 1 Then
                                iPacketCount -= 1
                                Response.PktCount = iPacketCount
                                SendData2Clients(Response, MessageCodes.NSEBSESummaryDetails, SocketID)
                                Response.stNSEMCXSummaryDetailsReport = New stNSEMCXSummaryDetails(199) {}
                            End If
                        End If
                    End With
                Next i
                ' Forcing 0 means even an empty table reports a single final packet whose slots
                ' are all default.
                iPacketCount = 0
                Response.PktCount = iPacketCount
                ' This packet is sent under NSEBSESummaryDetails even though the row layout
                ' matches the NSEMCX handler.
                SendData2Clients(Response, MessageCodes.NSEBSESummaryDetails, SocketID)
            Else
                SendErrorMsg(SocketID, stResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ' An exception is logged here, and the client gets an error reply for a failed request.
            ErrorLog(ex)
            ' Any packets sent before the exception are not withdrawn; the error reply simply
            ' follows them.
            SendErrorMsg(SocketID, stResp.Msg, MsgCd)
        End Try
    End Sub


    ''' <summary>
    ''' Sends bulk deal rows in packets of 100 stMarketBulkDealData entries under
    ''' MessageCodes.LiveMarketBulkDeals, with the same countdown as ProcessNSEBSESummary, including
    ''' PktCount -1 on an empty table.
    ''' </summary>
    Public Sub ProcessLiveMarketBulkDealsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim stReq As New stClientPosnRequestNew
        Dim stResp As New FuncResponse
        Try

            stReq = Bytes2Struct(Bytes2Process, stReq.GetType)
            stResp = g_oBusLogic.GetLiveMarketBulkDeals(stReq)

            Dim dtProdData As DataTable
            If stResp.bStatus Then
                dtProdData = stResp.oRetObject

                Dim Response As New stMarketBulkDealsResponse
                Dim iPacketCount As Integer
                ' 250 rows give Ceiling(2.5) = 3 packets of 100, 100 and 50 filled slots.
                iPacketCount = Math.Ceiling(dtProdData.Rows.Count / 100)
                Response.stMrBulkDealData = New stMarketBulkDealData(99) {}
                Dim i As Integer, idx As Integer
                For i = 0 To dtProdData.Rows.Count - 1
                    idx = i Mod 100
                    With Response.stMrBulkDealData(idx)
                        ' Date, Symbol, SecurityName, ClientName, BuySell, QuantityTraded,
                        ' TradePrice and Remarks are required; no value in this handler is scaled.
                        .trDate = dtProdData.Rows(i)("Date")
                        ' Exchange, ClientCode and ScripCode get an explicit empty string when
                        ' their column is absent, while the IssdCap and DealValue fields just keep
                        ' their default.
                        If dtProdData.Columns.IndexOf("Exchange") <> -1 Then
                            .Exchange = dtProdData.Rows(i)("Exchange")
                        Else
                            .Exchange = ""
                        End If

                        If dtProdData.Columns.IndexOf("ClientCode") <> -1 Then
                            .ClientCode = dtProdData.Rows(i)("ClientCode")
                        Else
                            .ClientCode = ""
                        End If

                        If dtProdData.Columns.IndexOf("ScripCode") <> -1 Then
                            .ScripCode = dtProdData.Rows(i)("ScripCode")
                        Else
                            .ScripCode = ""
                        End If

                        If dtProdData.Columns.IndexOf("IssdCapBSE") <> -1 Then
                            .IssdCapBSE = dtProdData.Rows(i)("IssdCapBSE")
                        End If
                        If dtProdData.Columns.IndexOf("IssdCapNSE") <> -1 Then
                            .IssdCapNSE = dtProdData.Rows(i)("IssdCapNSE")
                        End If
                        If dtProdData.Columns.IndexOf("DealValue") <> -1 Then
                            .DealValue = dtProdData.Rows(i)("DealValue")
                        End If

                        .Symbol = dtProdData.Rows(i)("Symbol")
                        .SecurityName = dtProdData.Rows(i)("SecurityName")

                        .ClientName = dtProdData.Rows(i)("ClientName")
                        .BuySell = dtProdData.Rows(i)("BuySell")
                        .QuantityTraded = dtProdData.Rows(i)("QuantityTraded")
                        ' The TradePrice column fills TradePriceperAvg as it stands.
                        .TradePriceperAvg = dtProdData.Rows(i)("TradePrice")
                        .Remarks = dtProdData.Rows(i)("Remarks")
                        If (i + 1) Mod 100 = 0 Then
                            ' As in the other handlers, a packet filled by the last row waits for
                            ' the final send.
                            If i <> dtProdData.Rows.Count - 1 Then
                                iPacketCount -= 1
                                Response.Pktcount = iPacketCount
                                SendData2Clients(Response, MessageCodes.LiveMarketBulkDeals, SocketID)
                                ' A new array keeps earlier deals from showing up in the unused
                                ' slots of a partial last packet.
                                Response.stMrBulkDealData = New stMarketBulkDealData(99) {}
                            End If
                        End If
                    End With
                Next i
                ' A decrement here gives 0 after a non-empty table and -1 when no rows came back.
                iPacketCount -= 1
                Response.Pktcount = iPacketCount
                SendData2Clients(Response, MessageCodes.LiveMarketBulkDeals, SocketID)
            Else
                ' When the business layer reports failure, its message is returned under the
                ' request's own code.
                SendErrorMsg(SocketID, stResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' The error reply uses MsgCd, while the data packets above always use
            ' LiveMarketBulkDeals.
            SendErrorMsg(SocketID, stResp.Msg, MsgCd)
        End Try
    End Sub
End Module
