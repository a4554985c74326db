' Serves several report requests from client sockets. Each handler asks a business-logic object
' for a DataSet or DataTable, copies its rows into fixed-size arrays in response structs and
' streams them to the requesting socket in packets. Trade, net-position and turnover reports go
' out 100 rows per packet, family/client position reports 30 per packet, and cash collateral data
' 150 per packet. In the Pktcount-based packets the counter counts down and reaches 0 on the final
' packet, while the collateral response marks its end with SendComp and gives the filled count in
' Recs. When the business call reports failure, its message is sent back as an error under the
' request's message code; exceptions are logged first and then reported.
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlStructure
Imports xHawkEyeDataLayer
Partial Public Module mdlReq_ClientPosition
    ''' <summary>
    ''' Builds arbitrage report 6 from the deserialized TradesRequest and streams the TradesData and
    ''' TradesAvgData tables of the returned DataSet; tables with any other name are skipped.
    ''' </summary>
    Public Sub ProcessArbitReport6Request(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim oArbitrageData As New xHawkEyeStructures.mdlStructures.TradesRequest
        Dim oFundresp As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim oArbitrData As New xHawkEyeStructures.mdlStructures.TradesRequest

            ' Bytes2Struct needs a target type; oArbitrData only supplies it, and the result
            ' replaces the instance created above.
            oArbitrageData = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, oArbitrData.GetType)
            oFundresp = g_oBusLogic.GetArbitrageReport6Data(oArbitrageData)
            If oFundresp.bStatus = True Then
                Dim odataSet As DataSet
                odataSet = oFundresp.oRetObject
                Dim i As Integer
                ' Tables are handled in the DataSet's order, so every packet of one table is sent
                ' before the next table starts.
                For i = 0 To odataSet.Tables.Count - 1
                    Dim odtTbl As DataTable
                    odtTbl = odataSet.Tables(i)
                    Select Case odtTbl.TableName
                        Case "TradesData"
                            Dim oTradesData As New stDealerTradeResponse
                            Dim pktcount, iRemaining As Integer
                            ' Number of packets the table needs: 250 rows gives Ceiling(2.5) = 3,
                            ' and an empty table gives 0.
                            pktcount = Math.Ceiling(odtTbl.Rows.Count / 100)
                            oTradesData.stDTradeData = New stDealerTradeData() {}
                            ' Leaves the array with 100 slots, indexes 0 to 99, which is one
                            ' packet.
                            ReDim Preserve oTradesData.stDTradeData(99)
                            For j As Integer = 0 To odtTbl.Rows.Count - 1
                                ' Slot within the current packet; row 137 lands in slot 37.
                                iRemaining = j Mod 100
                                oTradesData.Pktcount = pktcount
                                With oTradesData.stDTradeData(iRemaining)
                                    .DealerID = odtTbl.Rows(j)("DealerID").ToString
                                    .ClientCode = odtTbl.Rows(j)("ClientCode").ToString
                                    .ExchType = odtTbl.Rows(j)("ExchType").ToString
                                    .ScripCode = odtTbl.Rows(j)("ScripCode").ToString
                                    .SymbolSeries = odtTbl.Rows(j)("SymbolSeries").ToString
                                    .Buysell = odtTbl.Rows(j)("BuySell")
                                    .TradedQty = odtTbl.Rows(j)("TradeQty")
                                    ' Price is sent as hundredths, so 101.25 becomes 10125.
                                    .TradePrice = CDbl(odtTbl.Rows(j)("TrdPrice")) * 100
                                    .OrderNo = odtTbl.Rows(j)("OrderNo")
                                    .Ordertime = odtTbl.Rows(j)("OrderTime")
                                    .TradeNo = odtTbl.Rows(j)("TradeNO")
                                    .TerminalID = odtTbl.Rows(j)("TerminalID")
                                End With
                                ' A full packet is sent here only when more rows follow; a packet
                                ' ending on the last row is left to the send after the loop so it
                                ' carries Pktcount 0. For 250 rows this sends at j=99 with 2 and
                                ' j=199 with 1, then the last 50 rows with 0. For 200 rows it
                                ' sends at j=99 with 1, and rows 100 to 199 go out afterwards with
                                ' 0.
                                If (((j + 1) Mod 100) = 0) Then
                                    If j <> odtTbl.Rows.Count - 1 Then
                                        pktcount = pktcount - 1
                                        oTradesData.Pktcount = pktcount
                                        SendData2Clients(oTradesData, MessageCodes.EACH_USER_TRADES_RESP, SocketID)
                                        ' ReDim without Preserve gives a fresh array, so a shorter
                                        ' final packet holds default entries rather than rows from
                                        ' the previous packet.
                                        ReDim oTradesData.stDTradeData(99)
                                    End If
                                End If
                            Next
                            ' The final packet always carries 0, so even an empty table produces
                            ' one packet of 100 default entries.
                            pktcount = 0
                            oTradesData.Pktcount = pktcount
                            SendData2Clients(oTradesData, MessageCodes.EACH_USER_TRADES_RESP, SocketID)
                        ' Same packing and countdown as TradesData, using ArbitrageRep1 and
                        ' CLIENT_TRADES_AVG_DATA.
                        Case "TradesAvgData"
                            Dim oTradesAvgData As New ArbitrageRep1
                            Dim pktcount, iRemaining As Integer
                            pktcount = Math.Ceiling(odtTbl.Rows.Count / 100)
                            oTradesAvgData.ArbitrageRep1Det = New ArbitrageRep1Data() {}
                            ReDim Preserve oTradesAvgData.ArbitrageRep1Det(99)
                            For j As Integer = 0 To odtTbl.Rows.Count - 1
                                iRemaining = j Mod 100
                                oTradesAvgData.Pktcount = pktcount
                                With oTradesAvgData.ArbitrageRep1Det(iRemaining)
                                    .ExchType = odtTbl.Rows(j)("ExchType").ToString
                                    .BuyQty = odtTbl.Rows(j)("BuyQty")
                                    ' CLng rounds the scaled amount to a whole number, so 2500.5
                                    ' is sent as 250050.
                                    .BuyValue = CLng(CDbl(odtTbl.Rows(j)("BuyAmt")) * 100)
                                    .BuyPrice = CLng(CDbl(odtTbl.Rows(j)("BuyAvgPrice")) * 100)
                                    .SellQty = odtTbl.Rows(j)("SellQty")
                                    .SellValue = CLng(CDbl(odtTbl.Rows(j)("SellAmt")) * 100)
                                    .SellPrice = CLng(CDbl(odtTbl.Rows(j)("SellAvgPrice")) * 100)
                                End With
                                If (((j + 1) Mod 100) = 0) Then
                                    If j <> odtTbl.Rows.Count - 1 Then
                                        pktcount = pktcount - 1
                                        oTradesAvgData.Pktcount = pktcount
                                        SendData2Clients(oTradesAvgData, MessageCodes.CLIENT_TRADES_AVG_DATA, SocketID)
                                        ReDim oTradesAvgData.ArbitrageRep1Det(99)
                                    End If
                                End If
                            Next
                            pktcount = 0
                            oTradesAvgData.Pktcount = pktcount
                            SendData2Clients(oTradesAvgData, MessageCodes.CLIENT_TRADES_AVG_DATA, SocketID)

                    End Select
                Next
            Else
                ' The business call failed; its message is returned under the request's own
                ' message code.
                SendErrorMsg(SocketID, oFundresp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            ' If the exception came before the business call, oFundresp is still the freshly
            ' constructed response and its Msg is what that construction left.
            SendErrorMsg(SocketID, oFundresp.Msg, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams the dealer net-position table with the same 100-row packing and Pktcount countdown
    ''' as the arbitrage report.
    ''' </summary>
    Public Sub ProcessDealerNetPosnRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim oFundResp As New FuncResponse
        Try
            oFundResp = g_oBusLogic.GetNetPosnReport()
            If oFundResp.bStatus Then
                Dim oDT As DataTable
                ' oRetObject must be a DataTable here; any other object or Nothing makes this line
                ' or the Rows access below throw, and the catch branch reports the error.
                oDT = oFundResp.oRetObject
                Dim oDNPosnResp As New stDealerNetPosnResponse
                Dim pktcount, iRemaining As Integer
                ' 100 rows gives one packet, 101 rows gives two.
                pktcount = Math.Ceiling(oDT.Rows.Count / 100)
                ReDim oDNPosnResp.stDNPosnData(99)
                For i As Integer = 0 To oDT.Rows.Count - 1
                    iRemaining = i Mod 100
                    oDNPosnResp.Pktcount = pktcount
                    With oDNPosnResp.stDNPosnData(iRemaining)
                        .DealerID = oDT.Rows(i)("DealerID").ToString
                        ' Every figure in this row is sent multiplied by 100.
                        .Expenses = CDbl(oDT.Rows(i)("Expenses")) * 100
                        .Exposure = CDbl(oDT.Rows(i)("Exposure")) * 100
                        .NetProfit = CDbl(oDT.Rows(i)("NetProfit")) * 100
                        .TurnOver = CDbl(oDT.Rows(i)("TurnOver")) * 100
                        .FundUtlize = CDbl(oDT.Rows(i)("FundUtilize")) * 100
                    End With
                    ' Full packets go out only when more rows follow, so the last packet is always
                    ' the one sent after the loop with Pktcount 0.
                    If (((i + 1) Mod 100) = 0) Then
                        If i <> oDT.Rows.Count - 1 Then
                            pktcount = pktcount - 1
                            oDNPosnResp.Pktcount = pktcount
                            SendData2Clients(oDNPosnResp, MessageCodes.DEALER_NETPOSN_RESPONSE, SocketID)
                            ReDim oDNPosnResp.stDNPosnData(99)
                        End If
                    End If
                Next
                ' An empty table still yields one packet of default entries with Pktcount 0.
                pktcount = 0
                oDNPosnResp.Pktcount = pktcount
                SendData2Clients(oDNPosnResp, MessageCodes.DEALER_NETPOSN_RESPONSE, SocketID)
            Else
                SendErrorMsg(SocketID, oFundResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, oFundResp.Msg, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams dealer-wise turnover in 100-row packets with the same countdown as the net-position
    ''' handler.
    ''' </summary>
    Public Sub ProcessDealerWiseTurnoverRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim oFundResp As New FuncResponse
        Try
            oFundResp = g_oBusLogic.GetDealerWiseTurnover()
            If oFundResp.bStatus Then
                Dim oDT As DataTable
                oDT = oFundResp.oRetObject
                Dim oDealerWiseResp As New stDealerWiseTurnoverResponse
                Dim pktcount, iRemaining As Integer
                pktcount = Math.Ceiling(oDT.Rows.Count / 100)
                ReDim oDealerWiseResp.stDealerWiseTurnoverDt(99)
                For i As Integer = 0 To oDT.Rows.Count - 1
                    iRemaining = i Mod 100
                    oDealerWiseResp.PktCount = pktcount
                    With oDealerWiseResp.stDealerWiseTurnoverDt(iRemaining)
                        .DealerID = oDT.Rows(i)("DealerID").ToString
                        ' Each exchange turnover and the total are sent multiplied by 100.
                        .BSECash = CDbl(oDT.Rows(i)("BSECash")) * 100
                        .NSECash = CDbl(oDT.Rows(i)("NSECash")) * 100
                        .NSEFNO = CDbl(oDT.Rows(i)("NSEFNO")) * 100
                        .TotalTurnover = CDbl(oDT.Rows(i)("TotalTurnOver")) * 100
                    End With
                    If (((i + 1) Mod 100) = 0) Then
                        If i <> oDT.Rows.Count - 1 Then
                            pktcount = pktcount - 1
                            oDealerWiseResp.PktCount = pktcount
                            SendData2Clients(oDealerWiseResp, MessageCodes.DEALER_WISE_TURNOVER_RESPONSE, SocketID)
                            ReDim oDealerWiseResp.stDealerWiseTurnoverDt(99)
                        End If
                    End If
                Next
                ' The last packet, full or partial, carries Pktcount 0.
                pktcount = 0
                oDealerWiseResp.PktCount = pktcount
                SendData2Clients(oDealerWiseResp, MessageCodes.DEALER_WISE_TURNOVER_RESPONSE, SocketID)
            Else
                SendErrorMsg(SocketID, oFundResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, oFundResp.Msg, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Sends a client's position rows in 30-row packets. Segment ("CF", "C" or "F") together with
    ''' IsBOD picks one of six message codes; any other Segment sends no data packets.
    ''' </summary>
    Public Sub ProcessFamRepClPositionRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Segment As String,
                                        ByVal IsBOD As Boolean, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim oFamrep As New ClientPosnRequest
        Dim oFundResp As New FuncResponse
        Try
            Dim oDetail As New stClientDetails
            oFamrep = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, oFamrep.GetType)
            ' Both keys are trimmed, so trailing spaces in the request fields do not reach the
            ' lookup.
            oFundResp = g_oBusLogic.getFamRepClPosnData(oFamrep.LoginID.Trim, Segment, IsBOD, oFamrep.ClientCode.Trim)

            If oFundResp.bStatus Then
                oDetail = oFundResp.oRetObject
                Dim bExecute As Boolean = False
                Dim oResp As New stClientPositionResponse
                Dim pktcount As Int32
                ' 65 rows gives Ceiling(2.17) = 3 packets.
                pktcount = Math.Ceiling(oDetail.dtClientData.Rows.Count / 30)
                oResp.Pktcount = pktcount
                oResp.stClientPosnRespData = New stClientPosnData() {}
                ' Leaves 30 slots, indexes 0 to 29.
                ReDim Preserve oResp.stClientPosnRespData(29)
                Dim Count As Integer = 0
                Dim oDt As DataTable
                oDt = oDetail.dtClientData
                For i As Integer = 0 To oDt.Rows.Count - 1
                    ' The 30th row of a packet (Count 29) is converted and the packet is sent at
                    ' once, so here a full packet goes out even when it holds the last row.
                    ' pktcount drops before every send: for 65 rows the sends carry 2, 1 and then
                    ' 0 for the 5-row remainder; for 60 rows they carry 1 and 0 and nothing
                    ' follows.
                    If Count = 29 Then
                        ' Nothing is pending after this send; the next converted row sets bExecute
                        ' again.
                        bExecute = False
                        pktcount = pktcount - 1
                        oResp.Pktcount = pktcount
                        ' ConvertDtSttoStru is given Count, which runs from 0 to 29 within each
                        ' packet.
                        ConvertDtSttoStru(oResp, oDt.Rows(i), Count, False)
                        If IsBOD Then
                            If Segment = "CF" Then
                                SendData2Clients(oResp, MessageCodes.FAMILY_CLIENT_POSITION_REPORT_CF, SocketID)
                            ElseIf Segment = "C" Then
                                SendData2Clients(oResp, MessageCodes.FAMILY_CLIENT_POSITION_REPORT_C, SocketID)
                            ElseIf Segment = "F" Then
                                SendData2Clients(oResp, MessageCodes.FAMILY_CLIENT_POSITION_REPORT_F, SocketID)
                            End If
                        Else
                            If Segment = "CF" Then
                                SendData2Clients(oResp, MessageCodes.CLIENT_POS_CF_RESPONSE, SocketID)
                            ElseIf Segment = "C" Then
                                SendData2Clients(oResp, MessageCodes.CLIENT_POS_C_RESPONSE, SocketID)
                            ElseIf Segment = "F" Then
                                SendData2Clients(oResp, MessageCodes.CLIENT_POS_F_RESPONSE, SocketID)
                            End If
                        End If
                        ' A fresh 30-slot array keeps earlier rows out of a shorter last packet.
                        ReDim oResp.stClientPosnRespData(29)
                        Count = 0
                    Else
                        bExecute = True
                        ConvertDtSttoStru(oResp, oDt.Rows(i), Count, False)
                        Count = Count + 1
                    End If
                Next
                ' Sends the partly filled last packet. bExecute is False when the table is empty
                ' or the row count is an exact multiple of 30, and only the empty case goes to the
                ' ElseIf branch.
                If bExecute Then
                    pktcount = pktcount - 1
                    oResp.Pktcount = pktcount
                    If IsBOD Then
                        If Segment = "CF" Then
                            SendData2Clients(oResp, MessageCodes.FAMILY_CLIENT_POSITION_REPORT_CF, SocketID)
                        ElseIf Segment = "C" Then
                            SendData2Clients(oResp, MessageCodes.FAMILY_CLIENT_POSITION_REPORT_C, SocketID)
                        ElseIf Segment = "F" Then
                            SendData2Clients(oResp, MessageCodes.FAMILY_CLIENT_POSITION_REPORT_F, SocketID)
                        End If
                    Else
                        If Segment = "CF" Then
                            SendData2Clients(oResp, MessageCodes.CLIENT_POS_CF_RESPONSE, SocketID)
                        ElseIf Segment = "C" Then
                            SendData2Clients(oResp, MessageCodes.CLIENT_POS_C_RESPONSE, SocketID)
                        ElseIf Segment = "F" Then
                            SendData2Clients(oResp, MessageCodes.CLIENT_POS_F_RESPONSE, SocketID)
                        End If
                    End If
                ElseIf oDt.Rows.Count = 0 Then
                    SendErrorMsg(SocketID, oFundResp.Msg, MsgCd)
                End If
            Else
                SendErrorMsg(SocketID, oFundResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            ' Unlike the failure branch, an exception reports a fixed text rather than the
            ' business message.
            SendErrorMsg(SocketID, " Failed to Process 'ProcessFamRepClPositionRequest'", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Maps one collateral row into a Collateral_Data. The columns from ClientCode through AHC are
    ''' read unconditionally; the later ones are copied only when the row's table has them, so
    ''' result sets with or without those columns share this mapper. If a conversion throws (CStr on
    ''' DBNull, for example), the error is logged and the struct is returned with only the fields
    ''' set before the failure, and the caller still sends it.
    ''' </summary>
    Private Function PopulateStructfromDr_CashCollateralData(ByVal dr As DataRow) As Collateral_Data
        Dim oTemp As New Collateral_Data
        Try
            oTemp.ClientCode = CStr(dr("ClientCode")).Trim
            oTemp.BSEScripCode = CStr(dr("ScripCode")).Trim
            oTemp.NSEScripCode = CStr(dr("ScripCodeNSE")).Trim
            oTemp.BENQty = dr("BENQty")
            oTemp.IntraDayQty = dr("IntraDayQty")
            oTemp.TotalQty = dr("TotalQty")
            oTemp.DPQty = dr("DPQty")
            ' Rate is sent as whole hundredths, so 245.5 becomes 24550.
            oTemp.LastRate = CLng(CDbl(dr("LastRate")) * 100)
            ' These three values are multiplied by 100 without CLng; conversion to the field type
            ' happens on assignment.
            oTemp.HairCutVal = CDbl(dr("HairCut")) * 100
            oTemp.LiqValue = CDbl(dr("LiqValue")) * 100
            oTemp.AHCVal = CDbl(dr("AHC")) * 100

            ' IndexOf returns -1 for an absent column, so the read is skipped instead of throwing
            ' and cutting the mapping short.
            If dr.Table.Columns.IndexOf("Collateral") <> -1 Then
                ' Collateral and MTM are copied unscaled, unlike the other amounts.
                oTemp.Colletral = dr("Collateral")
            End If

            If dr.Table.Columns.IndexOf("MTM") <> -1 Then
                oTemp.MTM = dr("MTM")
            End If

            If dr.Table.Columns.IndexOf("NetFund") <> -1 Then
                ' Scaled before CLng. 12.34 becomes 1234.
                oTemp.NetFund = CLng(CDbl(dr("NetFund")) * 100)
            End If

            If dr.Table.Columns.IndexOf("ExchVar") <> -1 Then
                oTemp.ExchVar = CLng(CDbl(dr("ExchVar")) * 100)
            End If

            If dr.Table.Columns.IndexOf("ExchVarELM") <> -1 Then
                oTemp.ExchElm = CLng(CDbl(dr("ExchVarELM")) * 100)
            End If

            If dr.Table.Columns.IndexOf("VarNetColl") <> -1 Then
                oTemp.VarNet = CLng(CDbl(dr("VarNetColl")) * 100)
            End If

            If dr.Table.Columns.IndexOf("VarELMColl") <> -1 Then
                oTemp.VarElm = CLng(CDbl(dr("VarELMColl")) * 100)
            End If

            If dr.Table.Columns.IndexOf("NBFCLedger") <> -1 Then
                oTemp.NBFCLedger = CLng(CDbl(dr("NBFCLedger")) * 100)
            End If

            If dr.Table.Columns.IndexOf("NBFCValue") <> -1 Then
                oTemp.NBFCValue = CLng(CDbl(dr("NBFCValue")) * 100)
            End If

            If dr.Table.Columns.IndexOf("NBFCAfterAHC") <> -1 Then
                oTemp.NBFCAferAHC = CLng(CDbl(dr("NBFCAfterAHC")) * 100)
            End If

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
        Return oTemp
    End Function

    ' @Analysing on Cash Collateral Data.
    Public Sub ProcessCashCollateralDataRequest(ByVal BytesRecd() As Byte, ByVal iSocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        ' The deserialized request struct is passed whole to getCollateralData together with "C".
        Dim oTemp As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
        Dim dt As DataTable
        Dim bSource As Int16
        Try
            ' This handler builds its own business-logic object from the connection string instead
            ' of using the shared g_oBusLogic.
            Dim oBL As New xHawkEyeDataLayer.clsBusLogic(mdlCommon.g_sConnStr)

            oTemp = ClientServer.mdlCommon.Bytes2Struct(BytesRecd, oTemp.GetType)
            Dim oFRResp As ClassLibrary.mdlStructure.FuncResponse

            oFRResp = oBL.getCollateralData(oTemp, "C")
            ' dt is taken before bStatus is checked and is only used when the call succeeded.
            dt = oFRResp.oRetObject

            ' Every packet carries an array of exactly 150 entries; Recs says how many of them are
            ' real.
            bSource = 150
            Dim oSendData As New xHawkEyeStructures.mdlStructures.CollateralDataRepsonse
            Dim oCount As Integer
            oSendData.Data = New Collateral_Data(bSource - 1) {}
            oSendData.SendComp = False
            oSendData.Recs = bSource
            If oFRResp.bStatus = True Then
                Dim iTotalRecs As Integer
                ' iTotalRecs works only as a flag: 0 for a missing or empty table, 1 otherwise;
                ' OrElse keeps dt.Rows from being read when dt is Nothing.
                If dt Is Nothing OrElse dt.Rows.Count <= 0 Then
                    iTotalRecs = 0
                Else
                    iTotalRecs = 1
                End If
                If (iTotalRecs <> 0) Then
                    oCount = 0
                    For i As Integer = 0 To dt.Rows.Count - 1
                        Dim dr As DataRow
                        dr = dt.Rows(i)
                        oSendData.Data(oCount) = PopulateStructfromDr_CashCollateralData(dr)
                        oCount = oCount + 1
                        ' A full packet gets SendComp True only if it holds the last row, which
                        ' happens when the row count is an exact multiple of 150. For 320 rows,
                        ' the sends at i=149 and i=299 carry False and the 20-row remainder goes
                        ' out below with Recs 20 and True. For 300 rows, the send at i=299 is
                        ' already final, and oCount 0 skips the trailing send.
                        If oCount = bSource Then
                            oSendData.SendComp = dt.Rows.Count = i + 1
                            SendMsg2Client(iSocketID, ClientServer.mdlCommon.Struct2Bytes(oSendData), MsgCd)
                            oCount = 0
                            ' A new array leaves the slots past Recs in the last packet at default
                            ' values rather than holding earlier rows.
                            oSendData.Data = New Collateral_Data(bSource - 1) {}
                        End If
                    Next
                    If oCount > 0 Then
                        oSendData.SendComp = True
                        oSendData.Recs = oCount
                        SendMsg2Client(iSocketID, ClientServer.mdlCommon.Struct2Bytes(oSendData), MsgCd)
                    End If
                Else
                    ' With no rows, one packet is still sent, marked complete, with the first
                    ' slot's ClientCode blank.
                    oSendData.Data(0).ClientCode = ""
                    oSendData.SendComp = True
                    SendMsg2Client(iSocketID, ClientServer.mdlCommon.Struct2Bytes(oSendData), MsgCd)
                End If
            Else
                SendErrorMsg(iSocketID, oFRResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            ' Exceptions are reported through SendExcepError instead of a business message.
            SendExcepError(MsgCd, iSocketID)
        End Try
    End Sub

End Module
