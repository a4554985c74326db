' Turns client report requests into series of fixed-size binary reply packets sent back to the
' requesting socket. Each handler deserializes the request bytes into a ClientPosnRequest with
' Bytes2Struct, asks g_oBusLogic for a DataTable, and copies its rows into a preallocated array of
' reply records. Whenever the array fills and rows remain, it calls SendData2Clients, then sends
' one final packet after the loop. Every packet carries a Pktcount that drops by one per packet,
' so the receiver can tell the last packet of a series. Failed business calls and exceptions are
' answered through SendErrorMsg on the same socket, and exceptions are also logged with ErrorLog.
Option Strict Off
Option Explicit On

Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeDataLayer
Imports ClassLibrary.mdlStructure
Imports ClassLibrary.mdlCommon
Imports ClientServer.mdlCommon
Imports System.Data.SqlClient
Partial Module mdlReq_xHawkEye

    ''' <summary>
    ''' Sends per-scrip exchange detail rows in packets of up to 150 records, always under
    ''' CLIENT_EXCH_DETAILS whatever MsgCd was, while errors are reported under MsgCd.
    ''' </summary>
    Public Sub ProcessClientExchSummaryDetailsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim oBranchRequest As New ClientPosnRequest
            ' The instance created above only supplies the target type. Bytes2Struct builds the
            ' populated request from the raw bytes.
            oBranchRequest = Bytes2Struct(Bytes2Process, oBranchRequest.GetType())
            Dim oFuncResp As FuncResponse = g_oBusLogic.GetClientExchangeSummaryDetails(oBranchRequest)
            If oFuncResp.bStatus Then
                Dim oDT As New DataTable
                oDT = oFuncResp.oRetObject
                Dim oClientExchSummaryDetailsResp As New stClientExchSummaryDetailsResponse
                ' The array is sized to exactly 150 slots (0 to 149), matching the divisor used
                ' for the packet count and the slot index below.
                ReDim oClientExchSummaryDetailsResp.stClExchData(149)
                ' Pktcount starts at the number of packets this series will need, for example 320
                ' rows gives Ceiling(2.13) = 3, and zero rows gives 0.
                oClientExchSummaryDetailsResp.Pktcount = Math.Ceiling(oDT.Rows.Count / 150)
                For iCount As Integer = 0 To oDT.Rows.Count - 1
                    ' Rows wrap into slots 0 to 149, so row 150 reuses slot 0 of the next packet.
                    Dim iRowid As Integer = iCount Mod 150
                    With oClientExchSummaryDetailsResp.stClExchData(iRowid)
                        .BranchID = oDT.Rows(iCount)("BranchId")
                        .ClientCode = oDT.Rows(iCount)("ClientCode")
                        .BSEScripCode = oDT.Rows(iCount)("ScripCode")
                        .NSEScripCode = oDT.Rows(iCount)("ScripCodeNSE")
                        .SymbolSeries = oDT.Rows(iCount)("SymbolSeries")
                        .Exch = oDT.Rows(iCount)("Exchange")
                        .BuyQty = oDT.Rows(iCount)("BuyQty")
                        .BuyAvgRate = oDT.Rows(iCount)("BuyAvgRate")
                        .SellQty = oDT.Rows(iCount)("SellQty")
                        .SellAvgRate = oDT.Rows(iCount)("SellAvgRate")
                        .LastRate = oDT.Rows(iCount)("LastRate")
                        .SPANMgn = oDT.Rows(iCount)("SPANMgn")
                        .ExposureMgn = oDT.Rows(iCount)("ExposureMgn")

                    End With
                    ' A packet goes out only when slot 149 has just been filled and more rows
                    ' follow. When the table ends exactly on a full array, the send after the loop
                    ' handles it instead, so no empty packet is added.
                    If (iCount + 1) Mod 150 = 0 Then
                        If iCount <> oDT.Rows.Count - 1 Then
                            ' The count is lowered before sending. With 320 rows the packets carry
                            ' 2, 1 and then 0 from the final send.
                            oClientExchSummaryDetailsResp.Pktcount = oClientExchSummaryDetailsResp.Pktcount - 1
                            SendData2Clients(oClientExchSummaryDetailsResp, MessageCodes.CLIENT_EXCH_DETAILS, SocketID)
                            ' A fresh array gives the next packet default records, so a short
                            ' final packet does not repeat rows left over from the previous one.
                            ReDim oClientExchSummaryDetailsResp.stClExchData(149)
                        End If
                    End If
                Next
                ' The last packet, including the single empty packet sent when there are no rows,
                ' is always marked 0 so the receiver knows the series is complete.
                oClientExchSummaryDetailsResp.Pktcount = 0
                SendData2Clients(oClientExchSummaryDetailsResp, MessageCodes.CLIENT_EXCH_DETAILS, SocketID)
            Else
                ' The business layer's own message is passed back, while the catch block below
                ' uses a fixed text.
                SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Client Exchange Summary Details Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Sends one summary row per client with flags for each exchange segment, in packets of up to
    ''' 150 records under CLIENT_EXCH_SUMMARY. It uses the same countdown scheme as the detail
    ''' handler above.
    ''' </summary>
    Public Sub ProcessClientExchangeSummaryRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim oBranchRequest As New ClientPosnRequest
            oBranchRequest = Bytes2Struct(Bytes2Process, oBranchRequest.GetType())
            Dim oFuncResp As FuncResponse = g_oBusLogic.GetClientExchangeSummary(oBranchRequest)
            If oFuncResp.bStatus Then
                Dim oDT As New DataTable
                oDT = oFuncResp.oRetObject
                Dim oClientExchSummaryResp As New stClientExchSummaryResponse
                ReDim oClientExchSummaryResp.stClExchata(149)
                ' Example: 300 rows gives 2, so packets carry 1 and then 0, because row 299 is the
                ' last row and skips the in-loop send.
                oClientExchSummaryResp.Pktcount = Math.Ceiling(oDT.Rows.Count / 150)
                For iCount As Integer = 0 To oDT.Rows.Count - 1
                    Dim iRowid As Integer = iCount Mod 150
                    With oClientExchSummaryResp.stClExchata(iRowid)
                        .BranchID = oDT.Rows(iCount)("BranchID")
                        .ClientCode = oDT.Rows(iCount)("ClientCode")
                        .ClientName = oDT.Rows(iCount)("ClientName")
                        .bBSECash = oDT.Rows(iCount)("BCash")
                        .bBSEFNO = oDT.Rows(iCount)("BFNO")
                        .bNSECash = oDT.Rows(iCount)("NCash")
                        .bNSEFNO = oDT.Rows(iCount)("NFNO")
                        ' Segment columns from here on are copied only when the result set
                        ' contains them. IndexOf returns -1 for an absent column, and the matching
                        ' field then keeps its default value.
                        If oDT.Columns.IndexOf("MCX") <> -1 Then
                            .MCX = oDT.Rows(iCount)("MCX")
                        End If
                        If oDT.Columns.IndexOf("NCDEX") <> -1 Then
                            .NCDEX = oDT.Rows(iCount)("NCDEX")
                        End If
                        If oDT.Columns.IndexOf("ICEX") <> -1 Then
                            .ICEX = oDT.Rows(iCount)("ICEX")
                        End If
                        If oDT.Columns.IndexOf("NSEL") <> -1 Then
                            .NSEL = oDT.Rows(iCount)("NSEL")
                        End If
                        If oDT.Columns.IndexOf("NSECurr") <> -1 Then
                            .NSECurr = oDT.Rows(iCount)("NSECurr")
                        End If
                        If oDT.Columns.IndexOf("MCXCurr") <> -1 Then
                            .MCXCurr = oDT.Rows(iCount)("MCXCurr")
                        End If
                        If oDT.Columns.IndexOf("USECurr") <> -1 Then
                            .USECurr = oDT.Rows(iCount)("USECurr")
                        End If
                        If oDT.Columns.IndexOf("NSESX") <> -1 Then
                            .NSESX = oDT.Rows(iCount)("NSESX")
                        End If
                        If oDT.Columns.IndexOf("MCXSX") <> -1 Then
                            .MCXSX = oDT.Rows(iCount)("MCXSX")
                        End If

                    End With
                    ' Same full-array test as the detail handler, so the final partial or
                    ' exact-multiple batch always goes out after the loop.
                    If (iCount + 1) Mod 150 = 0 Then
                        If iCount <> oDT.Rows.Count - 1 Then
                            oClientExchSummaryResp.Pktcount = oClientExchSummaryResp.Pktcount - 1
                            SendData2Clients(oClientExchSummaryResp, MessageCodes.CLIENT_EXCH_SUMMARY, SocketID)
                            ReDim oClientExchSummaryResp.stClExchata(149)

                        End If
                    End If
                Next
                ' A Pktcount of 0 marks the final packet, even when the table had no rows.
                oClientExchSummaryResp.Pktcount = 0
                SendData2Clients(oClientExchSummaryResp, MessageCodes.CLIENT_EXCH_SUMMARY, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Client Exhange Summary Request", MsgCd)
        End Try

    End Sub

    ''' <summary>
    ''' Lists the segment names available to a client, reusing the stExpiryDate layout with only
    ''' BSEGroupName filled from the Exchange column, in packets of 50 records.
    ''' </summary>
    Public Sub ProcessGetClientBOSegmentRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim oExpScrips As New ClientPosnRequest
            oExpScrips = Bytes2Struct(Bytes2Process, oExpScrips.GetType())
            Dim oFuncResp As FuncResponse = g_oBusLogic.GetClientBOSegment(oExpScrips)
            If oFuncResp.bStatus Then
                Dim oDT As New DataTable
                oDT = oFuncResp.oRetObject
                Dim oExpiryDt As New stExpiryDate
                ReDim oExpiryDt.stExpData(49)
                ' Uses 50 as the divisor here, matching the 50-slot array above. For example, 120
                ' rows gives 3 packets carrying 2, 1 and 0.
                oExpiryDt.PktCount = Math.Ceiling(oDT.Rows.Count / 50)
                For iCount As Integer = 0 To oDT.Rows.Count - 1
                    Dim iRowid As Integer = iCount Mod 50
                    With oExpiryDt.stExpData(iRowid)
                        .BSEGroupName = oDT.Rows(iCount)("Exchange")
                    End With
                    ' Sends in the middle of the loop only after slot 49 fills and more rows
                    ' remain.
                    If (iCount + 1) Mod 50 = 0 Then
                        If iCount <> oDT.Rows.Count - 1 Then
                            oExpiryDt.PktCount = oExpiryDt.PktCount - 1
                            SendData2Clients(oExpiryDt, MessageCodes.GET_CLIENT_BO_SEGMENT, SocketID)
                            ReDim oExpiryDt.stExpData(49)
                        End If
                    End If
                Next
                oExpiryDt.PktCount = 0
                SendData2Clients(oExpiryDt, MessageCodes.GET_CLIENT_BO_SEGMENT, SocketID)
            Else
                ' A business failure is reported under GET_CLIENT_BO_SEGMENT, but an exception is
                ' reported under the caller's MsgCd.
                SendErrorMsg(SocketID, oFuncResp.Msg, MessageCodes.GET_CLIENT_BO_SEGMENT)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process get Ledger BO Segment Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Performs the same GetClientBOSegment lookup and 50-record packing as the previous handler.
    ''' Replies and business errors are tagged GET_CLIENT_BO_SEGMENT_NBFC, so the client can match
    ''' them to this request type.
    ''' </summary>
    Public Sub ProcessGetClientBOSegmentnbfcRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim oExpScrips As New ClientPosnRequest
            oExpScrips = Bytes2Struct(Bytes2Process, oExpScrips.GetType())
            Dim oFuncResp As FuncResponse = g_oBusLogic.GetClientBOSegment(oExpScrips)
            If oFuncResp.bStatus Then
                Dim oDT As New DataTable
                oDT = oFuncResp.oRetObject
                Dim oExpiryDt As New stExpiryDate
                ReDim oExpiryDt.stExpData(49)
                ' For example, 50 rows gives 1, so no packet is sent in the loop and the single
                ' final packet carries 0.
                oExpiryDt.PktCount = Math.Ceiling(oDT.Rows.Count / 50)
                For iCount As Integer = 0 To oDT.Rows.Count - 1
                    Dim iRowid As Integer = iCount Mod 50
                    With oExpiryDt.stExpData(iRowid)
                        .BSEGroupName = oDT.Rows(iCount)("Exchange")
                    End With
                    If (iCount + 1) Mod 50 = 0 Then
                        If iCount <> oDT.Rows.Count - 1 Then
                            oExpiryDt.PktCount = oExpiryDt.PktCount - 1
                            SendData2Clients(oExpiryDt, MessageCodes.GET_CLIENT_BO_SEGMENT_NBFC, SocketID)
                            ReDim oExpiryDt.stExpData(49)
                        End If
                    End If
                Next
                oExpiryDt.PktCount = 0
                SendData2Clients(oExpiryDt, MessageCodes.GET_CLIENT_BO_SEGMENT_NBFC, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncResp.Msg, MessageCodes.GET_CLIENT_BO_SEGMENT_NBFC)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process get Ledger BO Segment Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends ledger rows in packets of 100 records. The reply code is chosen by the request's
    ''' DataWithZero value: 0 gives CLIENT_LEDGER and 2 gives CLIENT_LEDGER_NBFC. Any other value
    ''' sends no data and no business-error reply.
    ''' </summary>
    Public Sub ProcessClientBackOfficeDetailsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        ' Declared outside the Try so the catch block can reuse its Msg. If Bytes2Struct or the
        ' business call throws, that is the message held by this newly constructed response.
        Dim oFuncResp As New FuncResponse
        Try

            Dim oExpScrips As New ClientPosnRequest
            oExpScrips = Bytes2Struct(Bytes2Process, oExpScrips.GetType())
            oFuncResp = g_oBusLogic.GetClientBackOfficeDetails(oExpScrips)
            If oFuncResp.bStatus Then
                Dim oDT As DataTable = oFuncResp.oRetObject
                Dim oLedgerData As New stClBODetailsResponse
                ' The countdown lives in a local here and is copied into Pktcount just before each
                ' send.
                Dim iPktCount As Integer = Math.Ceiling(oDT.Rows.Count / 100)
                ReDim oLedgerData.stCLBOData(99)
                For iCount As Integer = 0 To oDT.Rows.Count - 1
                    Dim iRowid As Integer = iCount Mod 100
                    With oLedgerData.stCLBOData(iRowid)
                        .ClientCode = oDT.Rows(iCount)("ClientCode")
                        .LedgerNo = oDT.Rows(iCount)("LedgerNo")
                        .Filler1 = oDT.Rows(iCount)("Filler1")
                        .Filler2 = oDT.Rows(iCount)("Filler2")
                        .Remarks = oDT.Rows(iCount)("Remarks")
                        .DrCr = oDT.Rows(iCount)("DrCr")
                        ' Amounts are scaled by 100 before sending. For example, 12.34 is sent as
                        ' 1234, and a null in any of these columns makes CDbl throw and ends in
                        ' the catch block.
                        .DrAmount = CDbl(oDT.Rows(iCount)("DrAmount")) * 100
                        .CrAmount = CDbl(oDT.Rows(iCount)("CrAmount")) * 100
                        .Exchange = oDT.Rows(iCount)("Exchange")
                        .NetAmount = CDbl(oDT.Rows(iCount)("NetAmount")) * 100
                        .Datadt = oDT.Rows(iCount)("Datadt")
                        ' The full-packet test runs inside the With block, after the current row
                        ' has filled its slot, so slot 99 is populated before the send.
                        If (iCount + 1) Mod 100 = 0 Then
                            If iCount <> oDT.Rows.Count - 1 Then
                                iPktCount = iPktCount - 1
                                oLedgerData.Pktcount = iPktCount

                                ' The same DataWithZero switch as the final send and the error
                                ' path. Keep all three in step when adding a value.
                                If oExpScrips.DataWithZero = 0 Then
                                    SendData2Clients(oLedgerData, MessageCodes.CLIENT_LEDGER, SocketID)
                                ElseIf oExpScrips.DataWithZero = 2 Then
                                    SendData2Clients(oLedgerData, MessageCodes.CLIENT_LEDGER_NBFC, SocketID)
                                End If

                                ReDim oLedgerData.stCLBOData(99)

                            End If
                        End If

                    End With
                Next
                ' The final count is always one less than what remains. For example, 250 rows
                ' gives 3, then 2 and 1 in the loop, and 0 here. With no rows the count starts at
                ' 0, so the single packet carries -1.
                iPktCount = iPktCount - 1
                oLedgerData.Pktcount = iPktCount
                If oExpScrips.DataWithZero = 0 Then
                    SendData2Clients(oLedgerData, MessageCodes.CLIENT_LEDGER, SocketID)
                ElseIf oExpScrips.DataWithZero = 2 Then
                    SendData2Clients(oLedgerData, MessageCodes.CLIENT_LEDGER_NBFC, SocketID)
                End If

            Else
                ' Business errors use the same DataWithZero-based message code as the data
                ' packets, not MsgCd.
                If oExpScrips.DataWithZero = 0 Then
                    SendErrorMsg(SocketID, oFuncResp.Msg, MessageCodes.CLIENT_LEDGER)
                ElseIf oExpScrips.DataWithZero = 2 Then
                    SendErrorMsg(SocketID, oFuncResp.Msg, MessageCodes.CLIENT_LEDGER_NBFC)
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Unlike the handlers above, the exception reply reuses whatever message oFuncResp
            ' currently holds instead of a fixed text.
            SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends delivery and intraday turnover rows per client or branch in packets of 200 records,
    ''' always under DELIVERY_TURNOVER_REPORT.
    ''' </summary>
    Public Sub ProcessDeliveryIntradayTurnoverRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim oFuncResp As New FuncResponse
        Try

            Dim oExpScrips As New ClientPosnRequest
            oExpScrips = Bytes2Struct(Bytes2Process, oExpScrips.GetType())
            oFuncResp = g_oBusLogic.GetDeliveryIntradayTurnoverData(oExpScrips)
            If oFuncResp.bStatus Then
                Dim oDT As DataTable = oFuncResp.oRetObject
                Dim oDelIntradayTurnOverData As New stDeliveryTurnoverReportResponse
                ' For example, 450 rows gives 3, and the packets carry 2, 1 and then 0 from the
                ' send after the loop.
                Dim iPktCount As Integer = Math.Ceiling(oDT.Rows.Count / 200)
                ReDim oDelIntradayTurnOverData.stDeliveryTurnoverReprotDt(199)
                For iCount As Integer = 0 To oDT.Rows.Count - 1
                    Dim iRowid As Integer = iCount Mod 200
                    With oDelIntradayTurnOverData.stDeliveryTurnoverReprotDt(iRowid)
                        ' Every column except Intraday is optional. It is copied only when
                        ' present, so the result set decides which fields the client receives.
                        If (oDT.Columns.IndexOf("ClientCode") <> -1) Then
                            .ClientCode = oDT.Rows(iCount)("ClientCode")
                        End If
                        If oDT.Columns.IndexOf("BranchID") <> -1 Then
                            .BranchCode = oDT.Rows(iCount)("BranchID")
                        End If

                        If oDT.Columns.IndexOf("BranchName") <> -1 Then
                            .BranchName = oDT.Rows(iCount)("BranchName")
                        End If

                        If oDT.Columns.IndexOf("Delivery") <> -1 Then
                            .Delivary = oDT.Rows(iCount)("Delivery")
                        End If
                        ' Intraday is read unconditionally, so a result set without this column
                        ' throws and goes to the catch block.
                        .IntraDayQty = oDT.Rows(iCount)("Intraday")
                        If oDT.Columns.IndexOf("NSEIntraday") <> -1 Then
                            .NSEIntraDayQty = oDT.Rows(iCount)("NSEIntraday")
                        End If
                        If oDT.Columns.IndexOf("BSEIntraday") <> -1 Then
                            .BSEIntraDayQty = oDT.Rows(iCount)("BSEIntraday")
                        End If
                        If oDT.Columns.IndexOf("NSEDelivery") <> -1 Then
                            .NSEDelivary = oDT.Rows(iCount)("NSEDelivery")
                        End If
                        If oDT.Columns.IndexOf("BSEDelivery") <> -1 Then
                            .BSEDelivary = oDT.Rows(iCount)("BSEDelivery")
                        End If


                        ' Slot 199 is the last slot in the array, so this sends a full packet only
                        ' when more rows remain.
                        If (iCount + 1) Mod 200 = 0 Then
                            If iCount <> oDT.Rows.Count - 1 Then
                                iPktCount = iPktCount - 1
                                oDelIntradayTurnOverData.Pktcount = iPktCount
                                SendData2Clients(oDelIntradayTurnOverData, MessageCodes.DELIVERY_TURNOVER_REPORT, SocketID)
                                ReDim oDelIntradayTurnOverData.stDeliveryTurnoverReprotDt(199)

                            End If
                        End If

                    End With
                Next
                ' As in the ledger handler, the final packet carries one less than the remaining
                ' count, which gives -1 when the table is empty.
                iPktCount = iPktCount - 1
                oDelIntradayTurnOverData.Pktcount = iPktCount
                SendData2Clients(oDelIntradayTurnOverData, MessageCodes.DELIVERY_TURNOVER_REPORT, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Reports with oFuncResp's current message, as in the ledger handler, under the
            ' caller's MsgCd.
            SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
        End Try
    End Sub

End Module
