' Serves currency summary and turnover requests arriving on a client socket. Every handler decodes
' the raw bytes into a request structure with Bytes2Struct, asks the shared g_oBusLogic object for
' data, and on failure replies through SendErrorMsg with the caller's message code. Successful
' results come back as DataTables that are split into fixed-size packet arrays and streamed with
' SendData2Clients. Each packet carries a countdown, so the client can tell the last one by its
' count of 0.
Imports ClassLibrary.mdlCommon
Imports ClientServer.mdlCommon
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlStructure
Imports xHawkEyeStructures
Imports xHawkEyeDataLayer
Imports PointerStructures
Imports C1.C1Zip
Imports System.Reflection

Partial Module mdlReq_Currency

#Region "processxm2mMsg"

    ''' <summary>
    ''' Streams a client's position rows in packets of 30 slots (indexes 0 to 29), each tagged
    ''' BSE_CLIENT_SUMMARY_INFO_RESPONSE2 and carrying the ledger balance. Pktcount on every sent
    ''' packet is the number of packets still to follow.
    ''' </summary>
    Public Sub ProcessBSESXM2MSummaryDetails(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim oFRResp As New FuncResponse
        Try
            Dim oFeedRequestpkt As New ClientPosnRequest
            oFeedRequestpkt = Bytes2Struct(Bytes2Process, oFeedRequestpkt.GetType())
            ' Client code and login ID are trimmed because fixed-width structure fields are
            ' padded. The grid update is made whether or not the lookup succeeded.
            oFRResp = g_oBusLogic.getClientPositionBSECUrr(oFeedRequestpkt.ClientCode.Trim(), oFeedRequestpkt.LoginID.Trim())
            UpdateGrid(SocketID, "Client Position Request for " & oFeedRequestpkt.ClientCode.Trim(), "", "", "")
            If oFRResp.bStatus Then
                Dim stClientDetails As stClientDetails = oFRResp.oRetObject
                Dim stRows As Boolean = False
                Dim stClientPosresp As New stClientPositionResponse
                ' Total packets is the row count over 30 rounded up. For example, 31 rows gives 2
                ' and 30 rows gives 1.
                Dim iPktCount As Int32 = Math.Ceiling(stClientDetails.dtClientData.Rows.Count / 30)
                stClientPosresp.Pktcount = iPktCount
                ReDim stClientPosresp.stClientPosnRespData(29)
                stClientPosresp.LedgerBalance = stClientDetails.LedgerBal
                Dim dt As DataTable = stClientDetails.dtClientData
                Dim k As Int32 = 0
                For i = 0 To dt.Rows.Count - 1
                    ' Slot 29 is the last slot, so the row that lands there fills the packet. That
                    ' packet is then sent at once rather than storing the row and moving on.
                    If k = 29 Then
                        ' Clearing stRows marks that nothing is pending, so an exact multiple of
                        ' 30 rows sends no trailing empty packet. For example, 30 rows are all
                        ' sent here with Pktcount 0.
                        stRows = False
                        iPktCount -= 1
                        stClientPosresp.Pktcount = iPktCount
                        ConvertDtSttoStru(stClientPosresp, dt.Rows(i), k, False)
                        SendData2Clients(stClientPosresp, MessageCodes.BSE_CLIENT_SUMMARY_INFO_RESPONSE2, SocketID)
                        ' A fresh array keeps rows from the packet just sent out of the unused
                        ' slots of the next packet.
                        ReDim stClientPosresp.stClientPosnRespData(29)
                        k = 0
                    Else
                        stRows = True
                        ConvertDtSttoStru(stClientPosresp, dt.Rows(i), k, False)
                        k += 1
                    End If
                Next
                ' This sends the partly filled final packet. For example, with 31 rows the first
                ' packet goes with Pktcount 1, and row 30 sits alone here and goes with 0. With no
                ' rows, stRows stays False and the client gets no packet at all.
                If stRows = True Then
                    iPktCount -= 1
                    stClientPosresp.Pktcount = iPktCount
                    SendData2Clients(stClientPosresp, MessageCodes.BSE_CLIENT_SUMMARY_INFO_RESPONSE2, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, oFRResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' The error reply reuses whatever message oFRResp holds. If the exception happened
            ' before the business call returned, that is the message of the newly created
            ' response.
            SendErrorMsg(SocketID, oFRResp.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends branch-level totals in packets of 60 rows under CURR_BRWISE_SUMMARY. The branch name
    ''' is carried in the ClientName field.
    ''' </summary>
    Public Sub ProcessCurrBrWiseSummaryRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim oReqPacket As New ClientPosnRequest
            oReqPacket = Bytes2Struct(Bytes2Process, oReqPacket.GetType())
            Dim dt As New DataTable
            Dim oFRResp As FuncResponse = g_oBusLogic.GetCurrBranchWiseSummary(oReqPacket)
            If oFRResp.bStatus Then
                Dim dtSummData As New DataTable
                dtSummData = CType(oFRResp.oRetObject, DataTable)
                Dim oSummDataRes As New stClSummaryDataResponse
                ReDim oSummDataRes.stSummData(59)
                ' The starting count is the row count over 60 rounded up, and it drops by one
                ' before each intermediate send.
                oSummDataRes.PktCount = Math.Ceiling(dtSummData.Rows.Count / 60)
                For iRow As Int32 = 0 To dtSummData.Rows.Count - 1
                    ' The slot is the row number modulo 60, so row 60 goes back to slot 0 of the
                    ' next packet.
                    Dim iSummDataIndx As Int32 = iRow Mod 60
                    oSummDataRes.stSummData(iSummDataIndx).BranchID = dtSummData.Rows(iRow)("BranchId").ToString.Trim
                    oSummDataRes.stSummData(iSummDataIndx).ClientName = dtSummData.Rows(iRow)("BranchName").ToString.Trim
                    ' Money values are scaled by 100 before packing, so the client receives
                    ' hundredths.
                    oSummDataRes.stSummData(iSummDataIndx).BuyValue = CType(dtSummData.Rows(iRow)("BuyValue"), Double) * 100
                    oSummDataRes.stSummData(iSummDataIndx).SellValue = CType(dtSummData.Rows(iRow)("SellValue"), Double) * 100
                    oSummDataRes.stSummData(iSummDataIndx).LedgerBal = CType(dtSummData.Rows(iRow)("LedgerBal"), Double) * 100
                    oSummDataRes.stSummData(iSummDataIndx).ProfitLoss = CType(dtSummData.Rows(iRow)("ProfitLoss"), Double) * 100
                    oSummDataRes.stSummData(iSummDataIndx).NetTurnOver = CType(dtSummData.Rows(iRow)("NetAmt"), Double) * 100
                    oSummDataRes.stSummData(iSummDataIndx).TotalTurnOver = CType(dtSummData.Rows(iRow)("TurnOver"), Double) * 100
                    oSummDataRes.stSummData(iSummDataIndx).NetLedger = CType(dtSummData.Rows(iRow)("NetLedger"), Double) * 100
                    oSummDataRes.stSummData(iSummDataIndx).TotalClients = CType(dtSummData.Rows(iRow)("NoOfClients"), Int64)
                    If (iRow + 1) Mod 60 = 0 Then
                        ' A full packet that holds the last row is not sent here. It is left for
                        ' the final send below, so it goes out with count 0. For example, 120 rows
                        ' give one packet with count 1 and a final one with 0.
                        If Not (iRow = dtSummData.Rows.Count - 1) Then
                            oSummDataRes.PktCount = oSummDataRes.PktCount - 1
                            SendData2Clients(oSummDataRes, MessageCodes.CURR_BRWISE_SUMMARY, SocketID)
                            ReDim oSummDataRes.stSummData(59)
                        End If
                    End If
                Next
                ' The last packet is always sent with count 0, even when the table is empty. In
                ' that case the client gets one packet of default slots.
                oSummDataRes.PktCount = 0
                SendData2Clients(oSummDataRes, MessageCodes.CURR_BRWISE_SUMMARY, SocketID)
            Else
                SendErrorMsg(SocketID, oFRResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Currency Process Branch Wise Summary Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Same packet and countdown scheme as the branch summary, but the request is decoded as
    ''' stDealerIDRequest and replies use CURR_DEALER_DETAILS. Each slot adds client code, client
    ''' name, branch name and holding, and drops the client count.
    ''' </summary>
    Public Sub ProcesscurrBrWiseSummaryDetailsRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim oReqPacket As New stDealerIDRequest
            oReqPacket = Bytes2Struct(Bytes2Process, oReqPacket.GetType())
            Dim dt As New DataTable
            Dim oFRResp As FuncResponse = g_oBusLogic.GetCurrBranchWiseSummaryDetails(oReqPacket)
            If oFRResp.bStatus Then
                Dim dtSummData As New DataTable
                dtSummData = CType(oFRResp.oRetObject, DataTable)
                Dim oSummDataRes As New stClSummaryDataResponse
                ReDim oSummDataRes.stSummData(59)
                oSummDataRes.PktCount = Math.Ceiling(dtSummData.Rows.Count / 60)
                For iRow As Int32 = 0 To dtSummData.Rows.Count - 1
                    Dim iSummDataIndx As Int32 = iRow Mod 60
                    oSummDataRes.stSummData(iSummDataIndx).BranchID = dtSummData.Rows(iRow)("BranchId").ToString.Trim
                    oSummDataRes.stSummData(iSummDataIndx).ClientCode = dtSummData.Rows(iRow)("ClientCode").ToString.Trim
                    oSummDataRes.stSummData(iSummDataIndx).ClientName = dtSummData.Rows(iRow)("ClientName").ToString.Trim
                    oSummDataRes.stSummData(iSummDataIndx).BranchName = dtSummData.Rows(iRow)("BranchName").ToString.Trim()
                    oSummDataRes.stSummData(iSummDataIndx).BuyValue = CType(dtSummData.Rows(iRow)("BuyValue"), Double) * 100
                    oSummDataRes.stSummData(iSummDataIndx).SellValue = CType(dtSummData.Rows(iRow)("SellValue"), Double) * 100
                    oSummDataRes.stSummData(iSummDataIndx).LedgerBal = CType(dtSummData.Rows(iRow)("LedgerBal"), Double) * 100
                    oSummDataRes.stSummData(iSummDataIndx).Holding = CType(dtSummData.Rows(iRow)("Holding"), Double) * 100
                    oSummDataRes.stSummData(iSummDataIndx).ProfitLoss = CType(dtSummData.Rows(iRow)("ProfitLoss"), Double) * 100
                    oSummDataRes.stSummData(iSummDataIndx).NetTurnOver = CType(dtSummData.Rows(iRow)("NetAmt"), Double) * 100
                    oSummDataRes.stSummData(iSummDataIndx).TotalTurnOver = CType(dtSummData.Rows(iRow)("TurnOver"), Double) * 100
                    oSummDataRes.stSummData(iSummDataIndx).NetLedger = CType(dtSummData.Rows(iRow)("NetLedger"), Double) * 100
                    If (iRow + 1) Mod 60 = 0 Then
                        If Not (iRow = dtSummData.Rows.Count - 1) Then
                            oSummDataRes.PktCount = oSummDataRes.PktCount - 1
                            SendData2Clients(oSummDataRes, MessageCodes.CURR_DEALER_DETAILS, SocketID)
                            ReDim oSummDataRes.stSummData(59)
                        End If
                    End If
                Next
                oSummDataRes.PktCount = 0
                SendData2Clients(oSummDataRes, MessageCodes.CURR_DEALER_DETAILS, SocketID)
            Else
                SendErrorMsg(SocketID, oFRResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Currency Branch Wise Summary Detail  Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Sends turnover per segment in packets of 50 rows under CURR_TURNOVER, reusing the
    ''' trade-position structure. The count runs down to 0 on the last packet as in the summary
    ''' handlers.
    ''' </summary>
    Public Sub ProcessCurrTurnOverRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim ReqPkt As New ClientPosnRequest
            Dim oFRResp As FuncResponse
            ReqPkt = Bytes2Struct(Bytes2Process, ReqPkt.GetType())
            oFRResp = g_oBusLogic.GetCurrTurnOver(ReqPkt)
            If oFRResp.bStatus Then
                Dim dt As New DataTable
                dt = CType(oFRResp.oRetObject, DataTable)
                Dim oTradePosRes As New TradePositionRes
                ReDim oTradePosRes.TradePos(49)
                oTradePosRes.Pktcount = Math.Ceiling(dt.Rows.Count / 50)
                For i = 0 To dt.Rows.Count - 1
                    Dim iIndex As Int32 = i Mod 50
                    ' The fields are reused for other data. Segment goes into ScripCode, scaled
                    ' turnover into TradePrice and the trade count into TradeNo.
                    oTradePosRes.TradePos(iIndex).ScripCode = dt.Rows(i)("Segment").ToString()
                    oTradePosRes.TradePos(iIndex).TradePrice = CType(dt.Rows(i)("TotalTurnOver"), Double) * 100
                    oTradePosRes.TradePos(iIndex).TradeNo = CType(dt.Rows(i)("TotalTrades"), Int64)
                    ' The LastTradeTime column must convert to Int64. A value that cannot convert
                    ' throws, and the catch block then sends the fixed error text.
                    oTradePosRes.TradePos(iIndex).TerminalID = CType(dt.Rows(i)("LastTradeTime"), Int64)
                    If (i + 1) Mod 50 = 0 Then
                        If Not (i = dt.Rows.Count - 1) Then
                            oTradePosRes.Pktcount -= 1
                            SendData2Clients(oTradePosRes, MessageCodes.CURR_TURNOVER, SocketID)
                            ReDim oTradePosRes.TradePos(49)
                        End If
                    End If
                Next
                ' Zeroing here also covers an empty table, which still yields one packet with
                ' count 0.
                oTradePosRes.Pktcount = 0
                SendData2Clients(oTradePosRes, MessageCodes.CURR_TURNOVER, SocketID)
            Else
                SendErrorMsg(SocketID, oFRResp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Currency TurnOver Request", Msgcd)
        End Try
    End Sub

#End Region
End Module
