' Serves six report requests from a socket client: illiquid-scrip trades, the illiquid-scrip
' summary and its details, trades difference, BSE group names and BSE group-wise cash quantities.
' Each handler decodes the request bytes into a ClientPosnRequest where it needs one, asks
' mdlCommon.g_oBusLogic for a FuncResponse, and on success reads the DataTable in oRetObject row
' by row into a fixed-size array inside a response structure. Full arrays go out through
' mdlServer.SendData2Clients as they fill, each with a falling packet count, and one last packet
' with count 0 ends the reply. A failed FuncResponse or a caught exception is answered through
' mdlServer.SendErrorMsg with the request's own message code.
Imports xHawkEyeStructures.mdlStructures
Imports System.Data.SqlClient
Imports ClassLibrary
Imports xHawkEyeDataLayer
Partial Public Module mdlReq_MoreReports

    ''' <summary>
    ''' Streams illiquid-scrip trades for the segment in sSeg, 50 rows per TradePositionRes packet.
    ''' sSeg is trimmed for the business-logic query, but the send steps compare it as given. Only
    ''' an exact "TB" or "TN" produces packets; with any other value the rows are still read and
    ''' nothing is sent.
    ''' </summary>
    Public Sub ProcessIlliquidScripsTradesRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal sSeg As String, Msgcd As MessageCodes)
        Try

            Dim stClntPosReq As New ClientPosnRequest
            ' Bytes2Struct maps the raw request bytes onto the ClientPosnRequest layout; the New
            ' instance only supplies the type and is replaced by the result.
            stClntPosReq = DirectCast(ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, stClntPosReq.GetType), ClientPosnRequest)
            Dim funcres As ClassLibrary.mdlStructure.FuncResponse
            ' The business layer runs the query; bStatus decides between streaming rows and
            ' forwarding funcres.Msg as an error.
            funcres = mdlCommon.g_oBusLogic.GetIlliquidScripsTrades(sSeg.Trim, stClntPosReq)
            If funcres.bStatus = True Then
                Dim tblIlliqScripTrade As New DataTable
                ' oRetObject is cast straight to DataTable, so any other object type throws and
                ' ends in the catch block with the fixed error text.
                tblIlliqScripTrade = CType(funcres.oRetObject, DataTable)
                Dim sttradeIlliquidScripDetails As New TradePositionRes
                ' Fifty slots, indexes 0 to 49, match the Mod 50 below and the Ceiling(rows / 50)
                ' packet count.
                ReDim sttradeIlliquidScripDetails.TradePos(49)
                ' Pktcount starts at the number of packets and is lowered before each full packet
                ' is sent. With 120 rows it starts at Ceiling(2.4) = 3, and the packets carry 2, 1
                ' and then 0.
                sttradeIlliquidScripDetails.Pktcount = Math.Ceiling(tblIlliqScripTrade.Rows.Count / 50)
                Dim rowcount As Integer
                For rowcount = 0 To tblIlliqScripTrade.Rows.Count - 1
                    Dim Counter As Integer
                    ' Counter is the slot inside the current packet: rows 0 to 49 fill slots 0 to
                    ' 49, and row 50 starts again at slot 0 of a freshly ReDim'd array.
                    Counter = rowcount Mod 50

                    ' String columns are read through ToString, so a DBNull arrives as an empty
                    ' string instead of throwing.
                    sttradeIlliquidScripDetails.TradePos(Counter).Branchcode = CType(tblIlliqScripTrade.Rows(rowcount).Item("BranchId").ToString(), String)

                    sttradeIlliquidScripDetails.TradePos(Counter).ClientCode = CType(tblIlliqScripTrade.Rows(rowcount).Item("ClientCode").ToString(), String)
                    sttradeIlliquidScripDetails.TradePos(Counter).ScripCode = CType(tblIlliqScripTrade.Rows(rowcount).Item("ScripCode").ToString(), String)
                    sttradeIlliquidScripDetails.TradePos(Counter).ScripCodeNse = CType(tblIlliqScripTrade.Rows(rowcount).Item("ScripCodeNse").ToString(), String)
                    sttradeIlliquidScripDetails.TradePos(Counter).SymbolSeries = CType(tblIlliqScripTrade.Rows(rowcount).Item("SymbolSeries").ToString(), String)
                    sttradeIlliquidScripDetails.TradePos(Counter).Series = CType(tblIlliqScripTrade.Rows(rowcount).Item("Series").ToString(), String)
                    ' Numeric columns go through CType directly, so a DBNull in Buysell, TradeQty,
                    ' OrderNo, TradeNo or TerminalID throws and ends the reply in the catch block;
                    ' packets already sent stay sent.
                    sttradeIlliquidScripDetails.TradePos(Counter).Buysell = CType(tblIlliqScripTrade.Rows(rowcount).Item("Buysell"), Short)
                    sttradeIlliquidScripDetails.TradePos(Counter).TradedQty = CType(tblIlliqScripTrade.Rows(rowcount).Item("TradeQty"), Long)
                    ' Prices travel as whole hundredths: a TrdPrice of 245.75 becomes 24575. CType
                    ' to Long rounds rather than truncates, so a product of 1234.5 becomes 1234,
                    ' the nearest even value.
                    sttradeIlliquidScripDetails.TradePos(Counter).TradePrice = CType(CDbl(tblIlliqScripTrade.Rows(rowcount).Item("TrdPrice")) * 100, Long)
                    sttradeIlliquidScripDetails.TradePos(Counter).OrderNo = CType(tblIlliqScripTrade.Rows(rowcount).Item("OrderNo"), Long)
                    ' Order time is sent as the number SecondsFrom1980 returns for the Date; a
                    ' DBNull in Ordertime makes the Date cast throw.
                    sttradeIlliquidScripDetails.TradePos(Counter).Ordertime = ClassLibrary.mdlCommon.SecondsFrom1980(CType(tblIlliqScripTrade.Rows(rowcount).Item("Ordertime"), Date))
                    sttradeIlliquidScripDetails.TradePos(Counter).TradeNo = CType(tblIlliqScripTrade.Rows(rowcount).Item("TradeNo"), Long)
                    sttradeIlliquidScripDetails.TradePos(Counter).TerminalID = CType(tblIlliqScripTrade.Rows(rowcount).Item("TerminalID"), Long)

                    ' A packet is full after rows 49, 99, 149 and so on. It is sent here only when
                    ' more rows follow. A full packet holding the last row is left for the closing
                    ' send, so it carries Pktcount 0; exactly 100 rows give packets carrying 1 and
                    ' 0.
                    If ((rowcount + 1) Mod 50 = 0) Then
                        If rowcount <> tblIlliqScripTrade.Rows.Count - 1 Then
                            sttradeIlliquidScripDetails.Pktcount = sttradeIlliquidScripDetails.Pktcount - 1
                            If sSeg = "TB" Then
                                mdlServer.SendData2Clients(sttradeIlliquidScripDetails, MessageCodes.MT_TARDERWISE_POSITION_B, SocketID)
                            ElseIf sSeg = "TN" Then
                                mdlServer.SendData2Clients(sttradeIlliquidScripDetails, MessageCodes.MT_TARDERWISE_POSITION_N, SocketID)
                            End If
                            ' The fresh array clears every slot, so a shorter final packet holds
                            ' default values in its unused slots, not rows from the previous
                            ' packet.
                            ReDim sttradeIlliquidScripDetails.TradePos(49)
                        End If
                    End If
                Next
                ' The closing packet always goes out. For an empty table Ceiling(0 / 50) = 0, and
                ' this packet holds only default entries.
                sttradeIlliquidScripDetails.Pktcount = 0
                If sSeg = "TB" Then
                    mdlServer.SendData2Clients(sttradeIlliquidScripDetails, MessageCodes.MT_TARDERWISE_POSITION_B, SocketID)
                ElseIf sSeg = "TN" Then
                    mdlServer.SendData2Clients(sttradeIlliquidScripDetails, MessageCodes.MT_TARDERWISE_POSITION_N, SocketID)
                End If
            Else
                ' The business layer's own message is forwarded, tagged with the request's code
                ' Msgcd rather than a response code.
                mdlServer.SendErrorMsg(SocketID, funcres.Msg, Msgcd)
            End If

        Catch ex As Exception
            ' The exception is logged and answered with fixed text; packets sent before the
            ' failure are not withdrawn.
            ErrorLog(ex)
            mdlServer.SendErrorMsg(SocketID, "Unable to Process Illquid Scrips Trades Request", Msgcd)
        End Try

    End Sub
    ''' <summary>
    ''' Streams the illiquid-scrip summary, 100 rows per stIlliquidscripsResponse packet, all under
    ''' MT_ILLIQUIDSCRIPSUMMARYRESPONSE; there is no segment argument and only one message code.
    ''' </summary>
    Public Sub ProcessIlliquidScripsummaryRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, Msgcd As MessageCodes)

        Try
            Dim stClntPosReq As New ClientPosnRequest
            stClntPosReq = DirectCast(ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, stClntPosReq.GetType), ClientPosnRequest)
            Dim funcres As ClassLibrary.mdlStructure.FuncResponse
            funcres = mdlCommon.g_oBusLogic.IlliquidScripsummary(stClntPosReq)
            If funcres.bStatus = True Then
                Dim tblIlliqScripSummary As New DataTable
                tblIlliqScripSummary = CType(funcres.oRetObject, DataTable)
                Dim stIlliquidscripdata As New stIlliquidscripsResponse
                ReDim stIlliquidscripdata.stIllScripData(99)
                ' PktCount starts at Ceiling(rows / 100): 250 rows give 3, and the packets carry
                ' 2, 1 and 0, the last holding rows 200 to 249.
                stIlliquidscripdata.PktCount = Math.Ceiling(tblIlliqScripSummary.Rows.Count / 100)
                Dim rowcount As Integer
                For rowcount = 0 To tblIlliqScripSummary.Rows.Count - 1
                    Dim Counter As Integer
                    Counter = rowcount Mod 100
                    With stIlliquidscripdata.stIllScripData(Counter)
                        .ScripCode = CType(tblIlliqScripSummary.Rows(rowcount).Item("ScripCode").ToString(), String)
                        .ScripCodeNse = CType(tblIlliqScripSummary.Rows(rowcount).Item("ScripCodeNSE").ToString(), String)
                        .SymbolSeries = CType(tblIlliqScripSummary.Rows(rowcount).Item("SymbolSeries").ToString(), String)
                        .Series = CType(tblIlliqScripSummary.Rows(rowcount).Item("Series").ToString(), String)
                        ' BOD and Rate are converted to Long without scaling, while the two
                        ' average rates below are scaled to hundredths, so a BuyAvgRate of 10.2
                        ' goes out as 1020.
                        .BOD = CType(tblIlliqScripSummary.Rows(rowcount).Item("BOD"), Long)
                        .Rate = CType(tblIlliqScripSummary.Rows(rowcount).Item("Rate"), Long)
                        .BuyQty = CType(tblIlliqScripSummary.Rows(rowcount).Item("BuyQty"), Long)
                        .BuyAvgRate = CType(CDbl(tblIlliqScripSummary.Rows(rowcount).Item("BuyAvgRate")) * 100, Long)
                        .SellQty = CType(tblIlliqScripSummary.Rows(rowcount).Item("SellQty"), Long)
                        .SellAvgRate = CType(CDbl(tblIlliqScripSummary.Rows(rowcount).Item("SellAvgRate")) * 100, Long)
                        ' The next four columns are optional. Columns.IndexOf returns -1 when the
                        ' table lacks one, and that field then keeps the default from the ReDim,
                        ' so result sets with or without these columns both pass.
                        If tblIlliqScripSummary.Columns.IndexOf("NetQty") <> -1 Then
                            .NetQty = CType(tblIlliqScripSummary.Rows(rowcount).Item("NetQty"), Long)
                        End If
                        If tblIlliqScripSummary.Columns.IndexOf("OurQty") <> -1 Then
                            .OurQty = CType(tblIlliqScripSummary.Rows(rowcount).Item("OurQty"), Long)
                        End If
                        If tblIlliqScripSummary.Columns.IndexOf("ExchQty") <> -1 Then
                            .ExchQty = CType(tblIlliqScripSummary.Rows(rowcount).Item("ExchQty"), Long)
                        End If

                        If tblIlliqScripSummary.Columns.IndexOf("QtyPerC") <> -1 Then
                            ' QtyPerC is scaled by 100 into a Single, so 12.5 goes out as 1250;
                            ' unlike the rates, it keeps any fraction left after scaling.
                            .QtyPerC = CType(CDbl(tblIlliqScripSummary.Rows(rowcount).Item("QtyPerC")) * 100, Single)
                        End If


                    End With
                    ' A full packet of 100 goes out here only when more rows follow; otherwise the
                    ' closing send delivers it with PktCount 0.
                    If (rowcount + 1) Mod 100 = 0 Then
                        If rowcount <> tblIlliqScripSummary.Rows.Count - 1 Then
                            stIlliquidscripdata.PktCount = stIlliquidscripdata.PktCount - 1
                            mdlServer.SendData2Clients(stIlliquidscripdata, MessageCodes.MT_ILLIQUIDSCRIPSUMMARYRESPONSE, SocketID)
                            ReDim stIlliquidscripdata.stIllScripData(99)
                        End If
                    End If
                Next
                ' The closing send runs even for an empty table and ends the client's sequence.
                stIlliquidscripdata.PktCount = 0
                mdlServer.SendData2Clients(stIlliquidscripdata, MessageCodes.MT_ILLIQUIDSCRIPSUMMARYRESPONSE, SocketID)

            Else
                mdlServer.SendErrorMsg(SocketID, funcres.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Logged, then answered with fixed text under the request's code.
            mdlServer.SendErrorMsg(SocketID, "Unable to Process Request for Illiquid Scrips Summary ", Msgcd)
        End Try


    End Sub
    ''' <summary>
    ''' Streams row-level detail behind the illiquid-scrip summary, with branch and client codes and
    ''' a last rate, 100 rows per packet under MT_ILLIQUIDSCRIPSUMMARY_DETAILSRESPONSE.
    ''' </summary>
    Public Sub ProcessIlliquidScripsummaryDetailsRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        ' funcres is created before the Try so the catch block can reuse its Msg. An exception
        ' after a successful call sends that call's message; one raised earlier sends whatever the
        ' new FuncResponse holds.
        Dim funcres As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stClntPosReq As New ClientPosnRequest
            stClntPosReq = DirectCast(ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, stClntPosReq.GetType), ClientPosnRequest)

            funcres = mdlCommon.g_oBusLogic.GetIlliquidScripsummaryDetails(stClntPosReq)
            If funcres.bStatus = True Then
                Dim tblIlliqScripSummary As New DataTable
                tblIlliqScripSummary = CType(funcres.oRetObject, DataTable)
                Dim stIlliquidscripdata As New stIlliquidscripsResponse
                ReDim stIlliquidscripdata.stIllScripData(99)
                stIlliquidscripdata.PktCount = Math.Ceiling(tblIlliqScripSummary.Rows.Count / 100)
                Dim rowcount As Integer
                For rowcount = 0 To tblIlliqScripSummary.Rows.Count - 1
                    Dim Counter As Integer
                    Counter = rowcount Mod 100
                    With stIlliquidscripdata.stIllScripData(Counter)
                        ' These columns are assigned without CType and rely on late-bound
                        ' conversion into the field types. A DBNull in any of them throws, unlike
                        ' the ToString reads used by the summary handler.
                        .BranchID = tblIlliqScripSummary.Rows(rowcount).Item("BranchID")
                        .ClientCode = tblIlliqScripSummary.Rows(rowcount).Item("ClientCode")
                        .ScripCode = tblIlliqScripSummary.Rows(rowcount).Item("ScripCode")
                        .ScripCodeNse = tblIlliqScripSummary.Rows(rowcount).Item("ScripCodeNSE")
                        .SymbolSeries = tblIlliqScripSummary.Rows(rowcount).Item("SymbolSeries")
                        .Series = tblIlliqScripSummary.Rows(rowcount).Item("Series")
                        .BOD = tblIlliqScripSummary.Rows(rowcount).Item("BOD")
                        .Rate = tblIlliqScripSummary.Rows(rowcount).Item("Rate")
                        .BuyQty = tblIlliqScripSummary.Rows(rowcount).Item("BuyQty")
                        .BuyAvgRate = CType(CDbl(tblIlliqScripSummary.Rows(rowcount).Item("BuyAvgRate")) * 100, Long)
                        .SellQty = tblIlliqScripSummary.Rows(rowcount).Item("SellQty")
                        .SellAvgRate = CType(CDbl(tblIlliqScripSummary.Rows(rowcount).Item("SellAvgRate")) * 100, Long)
                        ' LastRate is scaled like the average rates: 98.6 becomes 9860.
                        .LastRate = CType(CDbl(tblIlliqScripSummary.Rows(rowcount).Item("LastRate")) * 100, Long)

                    End With
                    ' Packets flow as in the summary: 230 rows go out as packets carrying 2, 1 and
                    ' 0, the last holding rows 200 to 229.
                    If (rowcount + 1) Mod 100 = 0 Then
                        If rowcount <> tblIlliqScripSummary.Rows.Count - 1 Then
                            stIlliquidscripdata.PktCount = stIlliquidscripdata.PktCount - 1
                            mdlServer.SendData2Clients(stIlliquidscripdata, MessageCodes.MT_ILLIQUIDSCRIPSUMMARY_DETAILSRESPONSE, SocketID)
                            ReDim stIlliquidscripdata.stIllScripData(99)
                        End If
                    End If
                Next
                stIlliquidscripdata.PktCount = 0
                mdlServer.SendData2Clients(stIlliquidscripdata, MessageCodes.MT_ILLIQUIDSCRIPSUMMARY_DETAILSRESPONSE, SocketID)

            Else
                mdlServer.SendErrorMsg(SocketID, funcres.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' The catch sends funcres.Msg rather than fixed text, so the reply depends on how far
            ' the call got before the exception.
            mdlServer.SendErrorMsg(SocketID, funcres.Msg, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams the trades-difference report, 50 rows per TradePositionRes under
    ''' MT_TRADEDIFFERENCWISE_POSITION. Bytes2Process is not read, and GetTradesDifference is called
    ''' with no arguments.
    ''' </summary>
    Public Sub ProcessTradesDifferenceRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, Msgcd As MessageCodes)
        Try
            Dim funcres As ClassLibrary.mdlStructure.FuncResponse
            funcres = mdlCommon.g_oBusLogic.GetTradesDifference()
            If funcres.bStatus = True Then
                Dim tblTrdDifference As New DataTable
                tblTrdDifference = CType(funcres.oRetObject, DataTable)
                Dim sttradedifference As New TradePositionRes
                ReDim sttradedifference.TradePos(49)
                ' With exactly 50 rows this is Ceiling(1) = 1. Row 49 is the last row, so nothing
                ' is sent in the loop, and the single packet carries 0.
                sttradedifference.Pktcount = Math.Ceiling(tblTrdDifference.Rows.Count / 50)
                Dim rowcount As Integer
                For rowcount = 0 To tblTrdDifference.Rows.Count - 1
                    Dim Counter As Integer
                    Counter = rowcount Mod 50
                    ' Branchcode is not filled here and keeps its default; LastRate is filled
                    ' instead, which the illiquid trades handler leaves unset.
                    sttradedifference.TradePos(Counter).ClientCode = CType(tblTrdDifference.Rows(rowcount).Item("ClientCode").ToString(), String)
                    sttradedifference.TradePos(Counter).ScripCode = CType(tblTrdDifference.Rows(rowcount).Item("ScripCode").ToString(), String)
                    sttradedifference.TradePos(Counter).ScripCodeNse = CType(tblTrdDifference.Rows(rowcount).Item("ScripCodeNse").ToString(), String)
                    sttradedifference.TradePos(Counter).SymbolSeries = CType(tblTrdDifference.Rows(rowcount).Item("SymbolSeries").ToString(), String)
                    sttradedifference.TradePos(Counter).Series = CType(tblTrdDifference.Rows(rowcount).Item("Series").ToString(), String)
                    sttradedifference.TradePos(Counter).Buysell = CType(tblTrdDifference.Rows(rowcount).Item("Buysell"), Short)
                    sttradedifference.TradePos(Counter).TradedQty = CType(tblTrdDifference.Rows(rowcount).Item("TradeQty"), Long)
                    sttradedifference.TradePos(Counter).TradePrice = CType(CDbl(tblTrdDifference.Rows(rowcount).Item("TrdPrice")) * 100, Long)
                    ' LastRate is scaled to hundredths alongside TrdPrice, so a trade at 100.25
                    ' against a last rate of 101 sends 10025 and 10100.
                    sttradedifference.TradePos(Counter).LastRate = CType(CDbl(tblTrdDifference.Rows(rowcount).Item("LastRate")) * 100, Long)
                    sttradedifference.TradePos(Counter).OrderNo = CType(tblTrdDifference.Rows(rowcount).Item("OrderNo"), Long)
                    sttradedifference.TradePos(Counter).Ordertime = ClassLibrary.mdlCommon.SecondsFrom1980(CType(tblTrdDifference.Rows(rowcount).Item("Ordertime"), Date))
                    sttradedifference.TradePos(Counter).TradeNo = CType(tblTrdDifference.Rows(rowcount).Item("TradeNo"), Long)
                    sttradedifference.TradePos(Counter).TerminalID = CType(tblTrdDifference.Rows(rowcount).Item("TerminalID"), Long)
                    If ((rowcount + 1) Mod 50 = 0) Then
                        If rowcount <> tblTrdDifference.Rows.Count - 1 Then
                            sttradedifference.Pktcount = sttradedifference.Pktcount - 1
                            mdlServer.SendData2Clients(sttradedifference, MessageCodes.MT_TRADEDIFFERENCWISE_POSITION, SocketID)
                            ReDim sttradedifference.TradePos(49)
                        End If
                    End If
                Next
                sttradedifference.Pktcount = 0
                mdlServer.SendData2Clients(sttradedifference, MessageCodes.MT_TRADEDIFFERENCWISE_POSITION, SocketID)
            Else
                mdlServer.SendErrorMsg(SocketID, funcres.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            mdlServer.SendErrorMsg(SocketID, "Unable to Process Request for Trades Difference ", Msgcd)
        End Try

    End Sub
    ''' <summary>
    ''' Sends BSE group names, 50 per packet, reusing the stExpiryDate structure whose stExpData
    ''' entries carry a BSEGroupName field. The request bytes are not read.
    ''' </summary>
    Public Sub ProcessGetBSEGroupNames(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim funcres As ClassLibrary.mdlStructure.FuncResponse
            funcres = mdlCommon.g_oBusLogic.GetBSEGroupNames()
            If funcres.bStatus = True Then
                Dim tblGroupNames As New DataTable
                tblGroupNames = CType(funcres.oRetObject, DataTable)
                Dim stGrpName As New stExpiryDate
                ReDim stGrpName.stExpData(49)
                stGrpName.PktCount = Math.Ceiling(tblGroupNames.Rows.Count / 50)
                Dim rowcount As Integer
                For rowcount = 0 To tblGroupNames.Rows.Count - 1
                    Dim Counter As Integer
                    Counter = rowcount Mod 50
                    ' GroupName is assigned without conversion; a DBNull throws, and the client
                    ' gets the fixed error text instead of the list.
                    stGrpName.stExpData(Counter).BSEGroupName = tblGroupNames.Rows(rowcount).Item("GroupName")
                    If ((rowcount + 1) Mod 50 = 0) Then
                        If rowcount <> tblGroupNames.Rows.Count - 1 Then
                            stGrpName.PktCount = stGrpName.PktCount - 1
                            mdlServer.SendData2Clients(stGrpName, MessageCodes.MT_getBSEGROUPNAMES_RESPONSE, SocketID)
                            ReDim stGrpName.stExpData(49)
                        End If
                    End If
                Next
                stGrpName.PktCount = 0
                ' One closing packet with PktCount 0 ends the list, also when no groups come back.
                mdlServer.SendData2Clients(stGrpName, MessageCodes.MT_getBSEGROUPNAMES_RESPONSE, SocketID)
            Else
                mdlServer.SendErrorMsg(SocketID, funcres.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            mdlServer.SendErrorMsg(SocketID, "Unable to Process get BSE GroupNames Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams BSE group-wise cash quantities, 200 rows per stScripWiseQtyResponse packet. The
    ''' count lives in the local PktCount and is copied into the structure's Pktcount before each
    ''' send.
    ''' </summary>
    Public Sub ProcessBSEGroupWiseCashQty(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        ' Declared before the Try so the catch block can send its Msg, as in the details handler.
        Dim funcres As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stclntPosReq As New ClientPosnRequest
            stclntPosReq = DirectCast(ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, stclntPosReq.GetType), ClientPosnRequest)

            funcres = mdlCommon.g_oBusLogic.GetBSEGroupWiseCashQty(stclntPosReq)
            If funcres.bStatus = True Then
                Dim tblBSEGroupWiseQty As DataTable
                tblBSEGroupWiseQty = CType(funcres.oRetObject, DataTable)
                Dim stBSECashResponse As New stScripWiseQtyResponse
                Dim PktCount As Integer
                ' Ceiling of rows / 200: 401 rows give 3, and 200 rows give 1 with a single
                ' closing packet.
                PktCount = Math.Ceiling(tblBSEGroupWiseQty.Rows.Count / 200)
                ReDim stBSECashResponse.stScripData(199)
                Dim Rowcount As Integer
                For Rowcount = 0 To tblBSEGroupWiseQty.Rows.Count - 1
                    Dim Count As Integer
                    Count = Rowcount Mod 200
                    With stBSECashResponse.stScripData(Count)
                        .BSEScripCode = tblBSEGroupWiseQty.Rows(Rowcount).Item("ScripCodeBSE")
                        .SymbolSeries = tblBSEGroupWiseQty.Rows(Rowcount).Item("SymbolSeries")
                        .BOD = tblBSEGroupWiseQty.Rows(Rowcount).Item("BOD")
                        ' Rate is scaled to hundredths here, unlike the summary handler. The
                        ' prices come from the BuyAvgPrice and SellAvgPrice columns, so 55.5 goes
                        ' out as 5550.
                        .Rate = CType(CDbl(tblBSEGroupWiseQty.Rows(Rowcount).Item("Rate")) * 100, Long)
                        .BuyQty = tblBSEGroupWiseQty.Rows(Rowcount).Item("BuyQty")
                        .BuyPrice = CType(CDbl(tblBSEGroupWiseQty.Rows(Rowcount).Item("BuyAvgPrice")) * 100, Long)
                        .SellQty = tblBSEGroupWiseQty.Rows(Rowcount).Item("SellQty")
                        .SellPrice = CType(CDbl(tblBSEGroupWiseQty.Rows(Rowcount).Item("SellAvgPrice")) * 100, Long)
                        ' BOD, BuyQty, SellQty and NetQty are assigned without CType, so a DBNull
                        ' in any of them throws into the catch block.
                        .NetQty = tblBSEGroupWiseQty.Rows(Rowcount).Item("NetQty")
                    End With
                    ' Only a full 200-row packet with more rows still to come is sent here. The
                    ' structure's Pktcount is set just before the send, because only the local
                    ' counter is decremented.
                    If (Rowcount + 1) Mod 200 = 0 Then
                        If Rowcount <> tblBSEGroupWiseQty.Rows.Count - 1 Then
                            PktCount = PktCount - 1
                            stBSECashResponse.Pktcount = PktCount
                            mdlServer.SendData2Clients(stBSECashResponse, MessageCodes.MT_getBSEGroupWiseCashQtyResponse, SocketID)
                            ReDim stBSECashResponse.stScripData(199)
                        End If
                    End If
                Next
                ' The final packet always carries 0 to mark the end, even with no rows. For
                ' example, 450 rows give Ceiling(2.25) = 3, and the packets carry
                ' 2, 1, 0.
                PktCount = 0
                stBSECashResponse.Pktcount = PktCount
                mdlServer.SendData2Clients(stBSECashResponse, MessageCodes.MT_getBSEGroupWiseCashQtyResponse, SocketID)
            Else
                mdlServer.SendErrorMsg(SocketID, funcres.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' As in the details handler, the error text comes from funcres rather than a fixed
            ' message.
            mdlServer.SendErrorMsg(SocketID, funcres.Msg, MsgCd)
        End Try
    End Sub

End Module
