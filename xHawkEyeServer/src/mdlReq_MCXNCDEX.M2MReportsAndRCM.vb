' Answers client requests for commodity reports by fetching a DataTable from g_oBusLogic and
' streaming its rows back to the requesting socket as fixed-size structure packets. Each handler
' decodes the request bytes into a ClientPosnRequest (except the delivery-list handler), calls one
' business-logic method, and on success splits the rows into packets of 100, 150 or 50 slots.
' Every packet carries Pktcount, which is decremented before each send, so the client sees a
' countdown that ends at 0 on the last packet. On a failed status or an exception, an error reply
' is sent with the caller's message code instead.
Option Explicit On

Imports xHawkEyeStructures.mdlStructures
Imports System.Data.SqlClient
Imports xHawkEyeStructures
Imports ClassLibrary
Imports ClassLibrary.mdlStructure
Imports ClientServer

Partial Module mdlReq_MCXNCDEX

   ''' <summary>
   ''' Builds the NSE/BSE commodity summary in packets of 100 rows, but sends them only when the
   ''' segment argument trims to "NB"; for other segments the rows are still walked and nothing goes
   ''' out.
   ''' </summary>
   Public Sub ProcessNseBseCommSummaryDetailsRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal segment As String, ByVal Msgcd As MessageCodes)

      Dim stRequest As ClientPosnRequest
      Dim stClData As stClientDetails
      Dim stResp As New FuncResponse

      Try

         'Convert bytes into structure
         Dim oNsecmnSummReq As New ClientPosnRequest
         stRequest = Bytes2Struct(Bytes2Process, oNsecmnSummReq.GetType)
         ' The segment comes from the parameter, not from the decoded bytes, so the business call
         ' sees the caller's segment.
         stRequest.Segment = segment.Trim
         stResp = g_oBusLogic.GetNseBseCommSummaryDetails(stRequest)
         ' The grid is updated before the status check, so failed requests are shown too.
         UpdateGrid(SocketID, "Nse  Bse Comm Summary " & stRequest.ClientCode.Trim, "", "", "")
         'if response is true send data
         If stResp.bStatus = True Then

            stClData = stResp.oRetObject

            Dim bPartialPacket As Boolean = False
            Dim stNseBsecommSumm As New stMCXClientPosnResponse
            ' Integer division would lose the last partial packet, hence Ceiling: 250 rows give 3,
            ' 200 rows give 2, and 0 rows give 0, in which case the loop never runs and nothing is
            ' sent.
            Dim TotPkts As Integer = Math.Ceiling(stClData.dtClientData.Rows.Count / 100)
            stNseBsecommSumm.Pktcount = TotPkts
            ' Array bounds 0..99 give 100 slots per packet.
            ReDim stNseBsecommSumm.stMCXBaseData(99)
            stNseBsecommSumm.LedgerBal = stClData.LedgerBal
            With stClData.dtClientData
                Dim pktno As Integer = 0
                For Rowno = 0 To .Rows.Count - 1
                    ' Slot 99 is the last one, so this row completes the packet, which is sent at
                    ' once. With 250 rows, rows 99 and 199 trigger sends with Pktcount 2 and 1,
                    ' and rows 200..249 form the partial tail.
                    If pktno = 99 Then
                        ' Cleared so that a row count that is an exact multiple of 100 does not
                        ' send an extra packet after the loop.
                        bPartialPacket = False
                        TotPkts -= 1
                        stNseBsecommSumm.Pktcount = TotPkts
                        ConvertDtSttoStruMCX(stNseBsecommSumm, .Rows(Rowno), pktno, False)
                        If segment.Trim = "NB" Then SendData2Clients(stNseBsecommSumm, MessageCodes.MCX_NSE_BSECOMMSUMM_DATA, SocketID)
                        ' Re-allocating blanks every slot, so a shorter final packet does not
                        ' carry rows left over from the previous one.
                        ReDim stNseBsecommSumm.stMCXBaseData(99)
                        pktno = 0
                    Else
                        bPartialPacket = True
                        ConvertDtSttoStruMCX(stNseBsecommSumm, .Rows(Rowno), pktno, False)
                        pktno += 1
                    End If
                Next
                ' True only if the last row went into an unfilled packet. With 250 rows TotPkts
                ' drops from 1 to 0 here, so the tail packet goes out with Pktcount 0.
                If bPartialPacket = True Then
                    TotPkts -= 1
                    stNseBsecommSumm.Pktcount = TotPkts
                    If segment.Trim = "NB" Then SendData2Clients(stNseBsecommSumm, MessageCodes.MCX_NSE_BSECOMMSUMM_DATA, SocketID)
                End If
            End With

         Else
            'if not send error msg
            SendErrorMsg(SocketID, stResp.Msg, Msgcd)
         End If

      Catch ex As Exception
         ErrorLog(ex)
         Dim Segstr As String = ""
         ' The error text always names "NB", whatever segment was requested.
         Segstr = "NB"
         SendErrorMsg(SocketID, "Unable to Process " + Segstr + " Nse Bse Comm Summary Details", Msgcd)
      End Try
   End Sub

   'Commodity M2M report
   Public Sub ProcessGlobeCommodityM2MReportRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
      ' Commodity M2M report sent in packets of 150 rows under MCX_COMMODITY_M2M_DATA.
      Dim stRequest As ClientPosnRequest
      Dim stResp As New FuncResponse

      Try

         Dim omdlGlobe As New ClientPosnRequest
         stRequest = Bytes2Struct(Bytes2Process, omdlGlobe.GetType)
         stResp = g_oBusLogic.GetGlobeCommodityM2MReportData(stRequest)
         If stResp.bStatus = True Then
            Dim dtGlobe As New DataTable
            dtGlobe = stResp.oRetObject
            Dim stGlobe As New stCommodityM2MDataRepsonse
            ReDim stGlobe.CommodityM2MData(149)
            ' For example, 301 rows give 3 packets; 300 rows give 2.
            stGlobe.Pktcount = Math.Ceiling(dtGlobe.Rows.Count / 150)
            For Index = 0 To dtGlobe.Rows.Count - 1
               ' Slot inside the current packet; row 150 wraps back to slot 0 once the first
               ' packet has been sent and cleared.
               Dim RowNo As Integer = Index Mod 150
               With stGlobe.CommodityM2MData(RowNo)
                  .BranchID = dtGlobe.Rows(Index)("BranchID").ToString.Trim
                  .ClientCode = dtGlobe.Rows(Index)("ClientCode").ToString.Trim
                  .ClientName = dtGlobe.Rows(Index)("ClientName").ToString.Trim
                  ' Money and percentage values are sent multiplied by 100.
                  .Deposit = CDbl(dtGlobe.Rows(Index)("Deposit")) * 100
                  .TotalM2M = CDbl(dtGlobe.Rows(Index)("MTM")) * 100
                  .M2MPerC = CDbl(dtGlobe.Rows(Index)("MTMPerc")) * 100
                  .TotalMargin = CDbl(dtGlobe.Rows(Index)("TotalMargin")) * 100
                  .MarginPerc = CDbl(dtGlobe.Rows(Index)("MarginPerc")) * 100
                  .ChequeRecd = CDbl(dtGlobe.Rows(Index)("ChequeRecd")) * 100
                  'net fund added
                  If dtGlobe.Columns.IndexOf("NetFund") <> -1 Then
                     .NetFund = CDbl(dtGlobe.Rows(Index)("NetFund")) * 100
                  End If
                  If dtGlobe.Columns.IndexOf("EqNetFund") <> -1 Then
                     .EqNetFund = CDbl(dtGlobe.Rows(Index)("EqNetFund")) * 100
                  End If
                  If dtGlobe.Columns.IndexOf("CurNetFund") <> -1 Then
                     .CurNetFund = CDbl(dtGlobe.Rows(Index)("CurNetFund")) * 100
                  End If

               End With
               ' A full packet is sent inside the loop only if more rows follow. If the full
               ' packet holds the last row, it is left for the final send after the loop, so it
               ' can go out with Pktcount 0.
               If (Index + 1) Mod 150 = 0 Then
                  'If CurretIndex remainder is =0 then send pkt count -   and if Index is not =     
                  If Index <> dtGlobe.Rows.Count - 1 Then
                     ' With 301 rows, the sends at rows 149 and 299 carry 2 and 1.
                     stGlobe.Pktcount -= 1
                     'send data
                     SendData2Clients(stGlobe, MessageCodes.MCX_COMMODITY_M2M_DATA, SocketID)
                     'now reset the Max len of structure
                     ReDim stGlobe.CommodityM2MData(149)
                  End If
               End If
            Next
            ' The final packet is always sent with Pktcount 0, even for an empty table, so the
            ' client always receives a terminating packet. Unused slots in it are blank.
            stGlobe.Pktcount = 0
            SendData2Clients(stGlobe, MessageCodes.MCX_COMMODITY_M2M_DATA, SocketID)
         Else
            SendErrorMsg(SocketID, stResp.Msg, Msgcd)
         End If
      Catch ex As Exception
         ErrorLog(ex)
         ' The error reply reuses stResp.Msg, i.e. whatever the response held when the exception
         ' occurred.
         SendErrorMsg(SocketID, stResp.Msg, Msgcd)
      End Try

   End Sub

   'Commodity M2M report
   Public Sub ProcessCommodityM2MReportNewRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
      ' Same business call and packing as the Globe report above; only the reply message code,
      ' MCX_COMMODITY_M2M_NEW_DATA, differs.
      Dim stRequest As ClientPosnRequest
      Dim stResp As New FuncResponse

      Try

         Dim omdlGlobe As New ClientPosnRequest
         stRequest = Bytes2Struct(Bytes2Process, omdlGlobe.GetType)
         stResp = g_oBusLogic.GetGlobeCommodityM2MReportData(stRequest)
         If stResp.bStatus = True Then
            Dim dtGlobe As New DataTable
            dtGlobe = stResp.oRetObject
            Dim stGlobe As New stCommodityM2MDataRepsonse
            ReDim stGlobe.CommodityM2MData(149)
            stGlobe.Pktcount = Math.Ceiling(dtGlobe.Rows.Count / 150)
            For Index = 0 To dtGlobe.Rows.Count - 1
               Dim RowNo As Integer = Index Mod 150
               With stGlobe.CommodityM2MData(RowNo)
                  .BranchID = dtGlobe.Rows(Index)("BranchID").ToString.Trim
                  .ClientCode = dtGlobe.Rows(Index)("ClientCode").ToString.Trim
                  .ClientName = dtGlobe.Rows(Index)("ClientName").ToString.Trim
                  .Deposit = CDbl(dtGlobe.Rows(Index)("Deposit")) * 100
                  .TotalM2M = CDbl(dtGlobe.Rows(Index)("MTM")) * 100
                  .M2MPerC = CDbl(dtGlobe.Rows(Index)("MTMPerc")) * 100
                  .TotalMargin = CDbl(dtGlobe.Rows(Index)("TotalMargin")) * 100
                  .MarginPerc = CDbl(dtGlobe.Rows(Index)("MarginPerc")) * 100
                  .ChequeRecd = CDbl(dtGlobe.Rows(Index)("ChequeRecd")) * 100
                  'net fund added
                  If dtGlobe.Columns.IndexOf("NetFund") <> -1 Then
                     .NetFund = CDbl(dtGlobe.Rows(Index)("NetFund")) * 100
                  End If
                  If dtGlobe.Columns.IndexOf("EqNetFund") <> -1 Then
                     .EqNetFund = CDbl(dtGlobe.Rows(Index)("EqNetFund")) * 100
                  End If
                  If dtGlobe.Columns.IndexOf("CurNetFund") <> -1 Then
                     .CurNetFund = CDbl(dtGlobe.Rows(Index)("CurNetFund")) * 100
                  End If

               End With
               If (Index + 1) Mod 150 = 0 Then
                  'If CurretIndex remainder is =0 then send pkt count -   and if Index is not =     
                  If Index <> dtGlobe.Rows.Count - 1 Then
                     stGlobe.Pktcount -= 1
                     'send data
                     SendData2Clients(stGlobe, MessageCodes.MCX_COMMODITY_M2M_NEW_DATA, SocketID)
                     'now reset the Max len of structure
                     ReDim stGlobe.CommodityM2MData(149)
                  End If
               End If
            Next
            stGlobe.Pktcount = 0
            SendData2Clients(stGlobe, MessageCodes.MCX_COMMODITY_M2M_NEW_DATA, SocketID)
         Else
            SendErrorMsg(SocketID, stResp.Msg, Msgcd)
         End If
      Catch ex As Exception
         ErrorLog(ex)
         SendErrorMsg(SocketID, stResp.Msg, Msgcd)
      End Try

   End Sub

   ''' <summary>
   ''' The NCDEX delivery intention list needs no request fields, so the bytes are not decoded. Rows
   ''' go out 150 per packet with the same countdown as the M2M reports.
   ''' </summary>
   Public Sub ProcessNCDEXDeliveryIntentionListRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)

      Dim stResp As New FuncResponse

      Try

         stResp = g_oBusLogic.GetNCDEXDeliveryList()
         If stResp.bStatus = True Then
            Dim dtNCDEXDeliveryList As New DataTable
            dtNCDEXDeliveryList = stResp.oRetObject
            Dim stNCDEXDeliveryList As New stNCDEXDeliveryListResponse
            ReDim stNCDEXDeliveryList.stNCDEXDeliv(149)
            stNCDEXDeliveryList.Pktcount = Math.Ceiling(dtNCDEXDeliveryList.Rows.Count / 150)
            For Index = 0 To dtNCDEXDeliveryList.Rows.Count - 1
               Dim RowNo As Integer = Index Mod 150
               With stNCDEXDeliveryList.stNCDEXDeliv(RowNo)
                  ' Column values are assigned without explicit conversion and rely on implicit
                  ' conversion to the field types.
                  .ScripCode = dtNCDEXDeliveryList.Rows(Index)("ScripCode")
                  .ScripName = dtNCDEXDeliveryList.Rows(Index)("ScripName")
                  .TypeOfContract = dtNCDEXDeliveryList.Rows(Index)("TypeOfContract")
                  .Expiry = dtNCDEXDeliveryList.Rows(Index)("Expiry")
                  .IntentionStartDt = dtNCDEXDeliveryList.Rows(Index)("IntentionStartDt")
                  .IntentionEndDt = dtNCDEXDeliveryList.Rows(Index)("IntentionEndDt")
               End With
               ' As in the M2M report, a full packet is sent early only when rows remain, and the
               ' last packet is always sent after the loop with Pktcount 0.
               If (Index + 1) Mod 150 = 0 Then
                  'If CurretIndex remainder is =0 then send pkt count -   and if Index is not =     
                  If Index <> dtNCDEXDeliveryList.Rows.Count - 1 Then
                     stNCDEXDeliveryList.Pktcount -= 1
                     'send data
                     SendData2Clients(stNCDEXDeliveryList, MessageCodes.MCX_NCDEX_DELIVERY_INTENTION_LIST, SocketID)
                     'now reset the Max len of structure
                     ReDim stNCDEXDeliveryList.stNCDEXDeliv(149)
                  End If
               End If
            Next
            stNCDEXDeliveryList.Pktcount = 0
            SendData2Clients(stNCDEXDeliveryList, MessageCodes.MCX_NCDEX_DELIVERY_INTENTION_LIST, SocketID)
         Else
            SendErrorMsg(SocketID, stResp.Msg, Msgcd)
         End If
      Catch ex As Exception
         ErrorLog(ex)
         SendErrorMsg(SocketID, stResp.Msg, Msgcd)
      End Try
   End Sub


   ''' <summary>
   ''' Sends commodity RCM trades in packets of 50. Type selects the reply code: 9 for NCDEX and 10
   ''' for NSE. Any other value still runs the query and the loop but sends no data.
   ''' </summary>
   Public Sub ProcessCommRCMRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Type As Int16, ByVal MsgCd As MessageCodes)
      Dim stRequest As ClientPosnRequest
      Dim stResp As New FuncResponse

      Try

         Dim omdlRCM As New ClientPosnRequest
         stRequest = Bytes2Struct(Bytes2Process, omdlRCM.GetType)
         ' Type is passed to the business call as well as being used to choose the reply code.
         stResp = g_oBusLogic.GetCommRCMTrds(Type, stRequest)
         If stResp.bStatus = True Then
            Dim dtRCM As New DataTable
            dtRCM = stResp.oRetObject
            Dim stRCMCommData As New TradePositionRes
            ReDim stRCMCommData.TradePos(49)
            ' For example, 120 trades give 3 packets, sent with Pktcount 2, then 1, then 0.
            stRCMCommData.Pktcount = Math.Ceiling(dtRCM.Rows.Count / 50)
            For Index = 0 To dtRCM.Rows.Count - 1
               Dim RowNo As Integer = Index Mod 50
               With stRCMCommData.TradePos(RowNo)
                  ' The client code field is filled from the DealerID column, not a client column.
                  .ClientCode = dtRCM.Rows(Index)("DealerID")
                  .SymbolSeries = dtRCM.Rows(Index)("SymbolSeries")
                  .Series = dtRCM.Rows(Index)("Series")
                  .Buysell = dtRCM.Rows(Index)("Buysell")
                  .TradedQty = dtRCM.Rows(Index)("TradeQty")
                  ' Price is scaled by 100 like the M2M amounts.
                  .TradePrice = CDbl(dtRCM.Rows(Index)("TrdPrice")) * 100
                  .OrderNo = dtRCM.Rows(Index)("OrderNo")
                  ' The order time is converted with ClassLibrary.mdlCommon.SecondsFrom1980 before
                  ' packing.
                  .Ordertime = ClassLibrary.mdlCommon.SecondsFrom1980(dtRCM.Rows(Index)("OrderTime"))
                  .TradeNo = dtRCM.Rows(Index)("TradeNo")
                  ' CStr before Trim turns the column into a string; OrgClCd is the only column
                  ' here trimmed.
                  .OrgClCode = CStr(dtRCM.Rows(Index)("OrgClCd")).Trim
                  .TerminalID = dtRCM.Rows(Index)("TerminalID")
               End With
               If (Index + 1) Mod 50 = 0 Then
                  'If CurretIndex remainder is =0 then send pkt count -   and if Index is not =     
                  If Index <> dtRCM.Rows.Count - 1 Then
                     stRCMCommData.Pktcount -= 1
                     'send data
                     If Type = 9 Then
                        SendData2Clients(stRCMCommData, MessageCodes.COMMODITY_NCDEX_RCM_TRADES, SocketID)
                     ElseIf Type = 10 Then
                        SendData2Clients(stRCMCommData, MessageCodes.COMMODITY_NSE_RCM_TRADES, SocketID)
                     End If
                     'now reset the Max len of structure
                     ReDim stRCMCommData.TradePos(49)
                  End If
               End If
            Next
            ' The final packet is sent with Pktcount 0 even when the table is empty, as long as
            ' Type is 9 or 10.
            stRCMCommData.Pktcount = 0
            If Type = 9 Then
               SendData2Clients(stRCMCommData, MessageCodes.COMMODITY_NCDEX_RCM_TRADES, SocketID)
            ElseIf Type = 10 Then
               SendData2Clients(stRCMCommData, MessageCodes.COMMODITY_NSE_RCM_TRADES, SocketID)
            End If
         Else
            SendErrorMsg(SocketID, stResp.Msg, MsgCd)
         End If
      Catch ex As Exception
         ErrorLog(ex)
         SendErrorMsg(SocketID, stResp.Msg, MsgCd)
      End Try
   End Sub


End Module
