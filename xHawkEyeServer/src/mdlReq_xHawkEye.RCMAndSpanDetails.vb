' Serves client requests for RCM trade details, the XM2M report, SPAN file details and scrip-wise
' margins. Each handler decodes the request bytes into a ClientPosnRequest, asks g_oBusLogic for a
' DataTable, and streams the rows back to the requesting socket in blocks of 50 records. Pktcount
' starts at the number of blocks and drops by one before each intermediate send, so the last
' packet sent goes out with Pktcount 0 and tells the client the stream has ended. SPAN details are
' looked up per segment, stored in the shared g_htSPANDetails table keyed by segment, and sent
' only when a nonzero socket is given. Business-layer failures and exceptions are logged and
' answered through SendErrorMsg with the request's message code.
Imports ClientServer.mdlCommon
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports xHawkEyeStructures
Imports xHawkEyeStructures.mdlStructures


Partial Module mdlReq_xHawkEye

    ''' <summary>
    ''' Streams RCM trade rows for one segment to SocketID. Type selects the data in GetRCMData and
    ''' also picks the reply message code when sending. If an exception occurs after some blocks
    ''' have gone out, the client receives those blocks followed by an error message.
    ''' </summary>
    Public Sub ProcessRCMRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Type As Int16, ByVal MsgCd As MessageCodes)
        Dim Request As mdlStructures.ClientPosnRequest
        Dim Response As FuncResponse
        Dim dtRCM As DataTable
        Dim recordCount As Integer
        Dim RCMTrndtls As mdlStructures.TradePositionRes

        Try
            Request = New mdlStructures.ClientPosnRequest
            ' Bytes2Struct fills the request from the raw bytes. The New instance above serves
            ' only to supply the target type.
            Request = Bytes2Struct(Bytes2Process, Request.GetType())
            Response = g_oBusLogic.GetRCMData(Type, Request)
            ' The grid entry is written before the status is checked, so it is logged whether or
            ' not the data call succeeded.
            UpdateGrid(SocketID, "RCM Data Req", "", "", "")

            If Response.bStatus = True Then
                dtRCM = New DataTable
                dtRCM = DirectCast(Response.oRetObject, DataTable)

                RCMTrndtls = New mdlStructures.TradePositionRes
                ' Each packet holds exactly 50 slots (indexes 0 to 49). Unused slots in the final
                ' packet stay at their default values.
                RCMTrndtls.TradePos = New mdlStructures.TradePosition(49) {}
                ' Sets the total number of packets. For example, 120 rows gives Ceiling(2.4) = 3.
                ' With 0 rows the count is 0, but one empty packet is still sent after the loop.
                RCMTrndtls.Pktcount = Math.Ceiling(dtRCM.Rows.Count / 50)

                ' The slot is recordCount Mod 50, so rows 0, 50 and 100 all land in slot 0 of
                ' their own packet.
                For recordCount = 0 To dtRCM.Rows.Count - 1

                    '***************************************************************************************
                    '' For Pointer : 1954
                    '***************************************************************************************
                    RCMTrndtls.TradePos(recordCount Mod 50).ClientCode = dtRCM.Rows(recordCount).Item("ClientCode").ToString

                    ' Name and branch columns are optional in the result table. When a column is
                    ' absent the field is set to an empty string, so no stale value can remain in
                    ' the slot.
                    If (dtRCM.Columns.IndexOf("ClientName") <> -1) Then
                        RCMTrndtls.TradePos(recordCount Mod 50).ClientName = dtRCM.Rows(recordCount).Item("ClientName").ToString
                    Else
                        RCMTrndtls.TradePos(recordCount Mod 50).ClientName = ""
                    End If

                    If (dtRCM.Columns.IndexOf("BranchCode") <> -1) Then
                        RCMTrndtls.TradePos(recordCount Mod 50).Branchcode = dtRCM.Rows(recordCount).Item("BranchCode").ToString
                    Else
                        RCMTrndtls.TradePos(recordCount Mod 50).Branchcode = ""
                    End If

                    If (dtRCM.Columns.IndexOf("BranchName") <> -1) Then
                        RCMTrndtls.TradePos(recordCount Mod 50).BranchName = dtRCM.Rows(recordCount).Item("BranchName").ToString
                    Else
                        RCMTrndtls.TradePos(recordCount Mod 50).BranchName = ""
                    End If

                    ' These columns are read without a presence check. If one is missing, the Item
                    ' lookup throws and the request ends in the generic error reply.
                    RCMTrndtls.TradePos(recordCount Mod 50).SymbolSeries = dtRCM.Rows(recordCount).Item("ScripId").ToString
                    RCMTrndtls.TradePos(recordCount Mod 50).Series = dtRCM.Rows(recordCount).Item("Series").ToString
                    RCMTrndtls.TradePos(recordCount Mod 50).Buysell = dtRCM.Rows(recordCount).Item("Buysell")
                    RCMTrndtls.TradePos(recordCount Mod 50).TradedQty = dtRCM.Rows(recordCount).Item("TradeQty")
                    ' The price is scaled by 100 before packing. For example, a TrdPrice of 152.35
                    ' is sent as 15235.
                    RCMTrndtls.TradePos(recordCount Mod 50).TradePrice = dtRCM.Rows(recordCount).Item("TrdPrice") * 100
                    RCMTrndtls.TradePos(recordCount Mod 50).OrderNo = dtRCM.Rows(recordCount).Item("OrderNo")
                    ' The order time is converted through SecondsFrom1980 rather than being sent
                    ' as a date.
                    RCMTrndtls.TradePos(recordCount Mod 50).Ordertime = SecondsFrom1980(dtRCM.Rows(recordCount).Item("Ordertime"))
                    RCMTrndtls.TradePos(recordCount Mod 50).TradeNo = dtRCM.Rows(recordCount).Item("TradeNo")

                    '***************************************************************************************
                    '' For Pointer : 2835 - Added Terminal ID
                    '***************************************************************************************
                    RCMTrndtls.TradePos(recordCount Mod 50).OrgClCode = dtRCM.Rows(recordCount).Item("OrgClCd").ToString


                    If (dtRCM.Columns.IndexOf("OrgClName") <> -1) Then
                        RCMTrndtls.TradePos(recordCount Mod 50).OrgClientName = dtRCM.Rows(recordCount).Item("OrgClName").ToString
                    Else
                        RCMTrndtls.TradePos(recordCount Mod 50).OrgClientName = ""
                    End If

                    If (dtRCM.Columns.IndexOf("OrgBrCd") <> -1) Then
                        RCMTrndtls.TradePos(recordCount Mod 50).OrgBranchcode = dtRCM.Rows(recordCount).Item("OrgBrCd").ToString
                    Else
                        RCMTrndtls.TradePos(recordCount Mod 50).OrgBranchcode = ""
                    End If

                    If (dtRCM.Columns.IndexOf("OrgBrName") <> -1) Then
                        RCMTrndtls.TradePos(recordCount Mod 50).OrgBranchName = dtRCM.Rows(recordCount).Item("OrgBrName").ToString
                    Else
                        RCMTrndtls.TradePos(recordCount Mod 50).OrgBranchName = ""
                    End If
                    RCMTrndtls.TradePos(recordCount Mod 50).TerminalID = dtRCM.Rows(recordCount).Item("TerminalID")
                    '*************************************************************************************

                    If (recordCount + 1) Mod 50 = 0 Then
                        ' A full block is sent early only if more rows follow. If the 50th record
                        ' of a block is also the last row, as with exactly 50 or 100 rows, the
                        ' block waits for the send after the loop so that it carries Pktcount 0.
                        If recordCount <> dtRCM.Rows.Count - 1 Then
                            ' Worked example with 120 rows: Pktcount goes 3 → 2 at row 49 (sent),
                            ' then 2 → 1 at row 99 (sent). Rows 100 to 119 follow with Pktcount 0.
                            RCMTrndtls.Pktcount -= 1

                            ' Type values 1 to 8 map to one reply code each. Any other Type fills
                            ' the slots but sends nothing.
                            If Type = 1 Then
                                SendData2Clients(RCMTrndtls, MessageCodes.RCMNSECMReply, SocketID)
                                ' A fresh array is created so the next block starts from default
                                ' slots instead of the previous block's records.
                                RCMTrndtls.TradePos = New mdlStructures.TradePosition(49) {}
                            ElseIf Type = 2 Then
                                SendData2Clients(RCMTrndtls, MessageCodes.RCMNSEFOReply, SocketID)
                                RCMTrndtls.TradePos = New mdlStructures.TradePosition(49) {}
                            ElseIf Type = 3 Then
                                SendData2Clients(RCMTrndtls, MessageCodes.RCMBSECashReply, SocketID)
                                RCMTrndtls.TradePos = New mdlStructures.TradePosition(49) {}
                            ElseIf Type = 4 Then
                                SendData2Clients(RCMTrndtls, MessageCodes.RCMNCDEXReply, SocketID)
                                RCMTrndtls.TradePos = New mdlStructures.TradePosition(49) {}
                            ElseIf Type = 5 Then
                                SendData2Clients(RCMTrndtls, MessageCodes.RCMMCXReply, SocketID)
                                RCMTrndtls.TradePos = New mdlStructures.TradePosition(49) {}
                            ElseIf Type = 6 Then
                                SendData2Clients(RCMTrndtls, MessageCodes.RCMBSEFOReply, SocketID)
                                RCMTrndtls.TradePos = New mdlStructures.TradePosition(49) {}
                            ElseIf Type = 7 Then
                                SendData2Clients(RCMTrndtls, MessageCodes.RCMNSXReply, SocketID)
                                RCMTrndtls.TradePos = New mdlStructures.TradePosition(49) {}
                            ElseIf Type = 8 Then
                                SendData2Clients(RCMTrndtls, MessageCodes.RCMMCXSXReply, SocketID)
                                RCMTrndtls.TradePos = New mdlStructures.TradePosition(49) {}
                            End If
                        End If
                    End If
                Next

                ' The last packet is marked with Pktcount 0 no matter how many packets went before
                ' it.
                RCMTrndtls.Pktcount = 0

                If Type = 1 Then
                    SendData2Clients(RCMTrndtls, MessageCodes.RCMNSECMReply, SocketID)
                ElseIf Type = 2 Then
                    SendData2Clients(RCMTrndtls, MessageCodes.RCMNSEFOReply, SocketID)
                ElseIf Type = 3 Then
                    SendData2Clients(RCMTrndtls, MessageCodes.RCMBSECashReply, SocketID)
                ElseIf Type = 4 Then
                    SendData2Clients(RCMTrndtls, MessageCodes.RCMNCDEXReply, SocketID)
                    RCMTrndtls.TradePos = New mdlStructures.TradePosition(49) {}
                ElseIf Type = 5 Then
                    SendData2Clients(RCMTrndtls, MessageCodes.RCMMCXReply, SocketID)
                    RCMTrndtls.TradePos = New mdlStructures.TradePosition(49) {}
                ElseIf Type = 6 Then
                    SendData2Clients(RCMTrndtls, MessageCodes.RCMBSEFOReply, SocketID)
                    RCMTrndtls.TradePos = New mdlStructures.TradePosition(49) {}
                ElseIf Type = 7 Then
                    SendData2Clients(RCMTrndtls, MessageCodes.RCMNSXReply, SocketID)
                    RCMTrndtls.TradePos = New mdlStructures.TradePosition(49) {}
                ElseIf Type = 8 Then
                    SendData2Clients(RCMTrndtls, MessageCodes.RCMMCXSXReply, SocketID)
                    RCMTrndtls.TradePos = New mdlStructures.TradePosition(49) {}
                End If

            Else
                ' Business-layer failures pass their own message back to the client under the
                ' request's code.
                SendErrorMsg(SocketID, Response.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            ' Exceptions are logged, and the client receives a fixed text rather than the
            ' exception detail.
            SendErrorMsg(SocketID, "Unable to Process RCM Trade Request", MsgCd)

        End Try
    End Sub

    ''' <summary>
    ''' Streams XM2M report rows in blocks of 50. The request's message code decides whether replies
    ''' go out as XM2MReportRes or XM2MReportFCRes.
    ''' </summary>
    Public Sub ProcessXM2MReportRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim Request As mdlStructures.ClientPosnRequest
        Dim Response As FuncResponse
        Dim dtM2MSummary As DataTable
        Dim stM2MRes As mdlStructures.stXM2MResponse
        Dim LoopCount As Integer
        Dim RecCount As Integer

        Try
            Request = New mdlStructures.ClientPosnRequest
            Request = Bytes2Struct(Bytes2Process, Request.GetType())
            ' Unlike the RCM request, this call takes no Type, and the grid is not updated here.
            Response = g_oBusLogic.GetXM2MReportData(Request)

            If Response.bStatus = True Then
                dtM2MSummary = New DataTable
                dtM2MSummary = DirectCast(Response.oRetObject, DataTable)

                stM2MRes = New mdlStructures.stXM2MResponse
                stM2MRes.XM2MData = New mdlStructures.stXM2MData(49) {}
                ' Uses the same block counting as the RCM reply: for example, 51 rows gives 2
                ' packets.
                stM2MRes.Pktcount = Math.Ceiling(dtM2MSummary.Rows.Count / 50)

                For LoopCount = 0 To dtM2MSummary.Rows.Count - 1

                    ' RecCount is the slot inside the current 50-record packet.
                    RecCount = LoopCount Mod 50
                    With stM2MRes.XM2MData(RecCount)
                        .BranchID = dtM2MSummary.Rows(LoopCount).Item("BranchID").ToString
                        ' The field names in this block do not always match their source columns
                        ' (Family fills ZoneCode, for example). The pairing the client reads is
                        ' the one written here, not the one the names suggest.
                        .ZoneCode = dtM2MSummary.Rows(LoopCount).Item("Family").ToString
                        .ClientCode = dtM2MSummary.Rows(LoopCount).Item("ClientCode").ToString
                        .ClientName = dtM2MSummary.Rows(LoopCount).Item("ClientName").ToString
                        ' Money amounts are scaled by 100. For example, a LedBal of -2500.5
                        ' becomes -250050.
                        .LedBal = dtM2MSummary.Rows(LoopCount).Item("LedBal") * 100
                        .ChequeRecd = dtM2MSummary.Rows(LoopCount).Item("ChequeRecd") * 100
                        .CashBuyValue = dtM2MSummary.Rows(LoopCount).Item("CashBuyValue") * 100
                        .CashSellValue = dtM2MSummary.Rows(LoopCount).Item("CashSellValue") * 100
                        .CashM2M = dtM2MSummary.Rows(LoopCount).Item("CashM2M") * 100
                        .ShortSell = dtM2MSummary.Rows(LoopCount).Item("ShortSell") * 100
                        .FNOMargin = dtM2MSummary.Rows(LoopCount).Item("FNOMargin") * 100

                        ' Optional columns are skipped when absent. Because each block starts with
                        ' a fresh array, those fields are sent at their default value rather than
                        ' as an empty string.
                        If (dtM2MSummary.Columns.IndexOf("SPANMgn") <> -1) Then
                            .SPANMgn = dtM2MSummary.Rows(LoopCount).Item("SPANMgn") * 100
                        End If
                        If (dtM2MSummary.Columns.IndexOf("ExpMgn") <> -1) Then
                            ' The ExpMgn column fills ShortMargin.
                            .ShortMargin = dtM2MSummary.Rows(LoopCount).Item("ExpMgn") * 100
                        End If

                        .FNOM2M = dtM2MSummary.Rows(LoopCount).Item("FNOM2M") * 100
                        .TotalM2M = dtM2MSummary.Rows(LoopCount).Item("TotalM2M") * 100
                        .OptBSPrem = dtM2MSummary.Rows(LoopCount).Item("OptBuySellPrem") * 100

                        If (dtM2MSummary.Columns.IndexOf("OptLiqValue") <> -1) Then
                            ' The OptLiqValue column fills OptBuySellPrem, while OptBSPrem above
                            ' comes from OptBuySellPrem.
                            .OptBuySellPrem = dtM2MSummary.Rows(LoopCount).Item("OptLiqValue") * 100
                        End If

                        If (dtM2MSummary.Columns.IndexOf("OptionBrokerage") <> -1) Then
                            ' The OptionBrokerage column fills TotalExposure.
                            .TotalExposure = dtM2MSummary.Rows(LoopCount).Item("OptionBrokerage") * 100
                        End If
                        .RealTimeLedBal = dtM2MSummary.Rows(LoopCount).Item("RealTimeLedBal") * 100
                        .Collateral = dtM2MSummary.Rows(LoopCount).Item("Collateral") * 100
                        .LiquidateValue = dtM2MSummary.Rows(LoopCount).Item("LiquidateValue") * 100
                        ' Percentage-style values are scaled by 10000 instead of 100. For example,
                        ' a Cover of 0.125 is sent as 1250.
                        .CoverPerc = dtM2MSummary.Rows(LoopCount).Item("Cover") * 10000

                        If (dtM2MSummary.Columns.IndexOf("ACat") <> -1) Then
                            .ACat = dtM2MSummary.Rows(LoopCount).Item("ACat") * 100
                        End If

                        If (dtM2MSummary.Columns.IndexOf("ACatAHC") <> -1) Then
                            .ACatAHC = dtM2MSummary.Rows(LoopCount).Item("ACatAHC") * 100
                        End If

                        If (dtM2MSummary.Columns.IndexOf("ZCat") <> -1) Then
                            .ZCat = dtM2MSummary.Rows(LoopCount).Item("ZCat") * 100
                        End If

                        If (dtM2MSummary.Columns.IndexOf("Others") <> -1) Then
                            .Others = dtM2MSummary.Rows(LoopCount).Item("Others") * 100
                        End If

                        If (dtM2MSummary.Columns.IndexOf("CollaterAHC") <> -1) Then
                            .CollaterAHC = dtM2MSummary.Rows(LoopCount).Item("CollaterAHC") * 100
                        End If

                        If (dtM2MSummary.Columns.IndexOf("Perc2") <> -1) Then
                            .Perc2 = dtM2MSummary.Rows(LoopCount).Item("Perc2") * 10000
                        End If

                        If (dtM2MSummary.Columns.IndexOf("RealTimeTotalStock") <> -1) Then
                            ' RealTimeTotalStock and Amount are copied without scaling, unlike the
                            ' other amounts.
                            .TotStkValExch = dtM2MSummary.Rows(LoopCount).Item("RealTimeTotalStock")
                        End If

                        If (dtM2MSummary.Columns.IndexOf("Amount") <> -1) Then
                            .Amt = dtM2MSummary.Rows(LoopCount).Item("Amount")
                        End If

                        If (dtM2MSummary.Columns.IndexOf("HoldingValue") <> -1) Then
                            ' HoldingValue is scaled by 100 and placed in BODGHVPerc.
                            .BODGHVPerc = dtM2MSummary.Rows(LoopCount).Item("HoldingValue") * 100
                        End If
                        If dtM2MSummary.Columns.IndexOf("OptM2M") <> -1 Then
                            .OptM2M = dtM2MSummary.Rows(LoopCount).Item("OptM2M") * 100
                        End If

                        If dtM2MSummary.Columns.IndexOf("OptBuyValue") <> -1 Then
                            .OptBuyValue = dtM2MSummary.Rows(LoopCount).Item("OptBuyValue") * 100
                        End If

                        If dtM2MSummary.Columns.IndexOf("OptSellValue") <> -1 Then
                            .OptsellValue = dtM2MSummary.Rows(LoopCount).Item("OptSellValue") * 100
                        End If
                    End With

                    If (LoopCount + 1) Mod 50 = 0 Then
                        ' As in the RCM reply, a full block is held back when it ends on the last
                        ' row, so that it goes out with Pktcount 0.
                        If LoopCount <> dtM2MSummary.Rows.Count - 1 Then
                            stM2MRes.Pktcount -= 1
                            ' Only NewXM2MReportReq gets XM2MReportRes. Every other incoming code
                            ' is answered with XM2MReportFCRes.
                            If Msgcd = MessageCodes.NewXM2MReportReq Then
                                SendData2Clients(stM2MRes, MessageCodes.XM2MReportRes, SocketID)
                            Else
                                SendData2Clients(stM2MRes, MessageCodes.XM2MReportFCRes, SocketID)
                            End If
                            stM2MRes.XM2MData = New mdlStructures.stXM2MData(49) {}
                        End If
                    End If
                Next

                ' The final packet is sent even with zero rows, so the client always receives a
                ' terminating Pktcount 0.
                stM2MRes.Pktcount = 0
                If Msgcd = MessageCodes.NewXM2MReportReq Then
                    SendData2Clients(stM2MRes, MessageCodes.XM2MReportRes, SocketID)
                Else
                    SendData2Clients(stM2MRes, MessageCodes.XM2MReportFCRes, SocketID)
                End If

            Else
                SendErrorMsg(SocketID, Response.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process M2M FNO Summary Request", Msgcd)

        End Try
    End Sub


    ''' <summary>
    ''' Inserts or replaces the cached SPAN file details for a segment in the shared
    ''' g_htSPANDetails.
    ''' </summary>
    Public Sub updateSpanDetails(ByVal UploadFileDt As mdlStructures.stUploadFileDetails, ByVal sSegment As String)

        Try
            ' Checking Contains first avoids the exception Hashtable.Add raises on a duplicate
            ' key, so a repeat upload for the same segment overwrites the old entry.
            If g_htSPANDetails.Contains(sSegment) Then
                g_htSPANDetails(sSegment) = UploadFileDt
            Else
                g_htSPANDetails.Add(sSegment, UploadFileDt)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Returns a new details structure with an empty FileName. It does not read sExch or
    ''' g_htSPANDetails.
    ''' </summary>
    Public Function getSpanDetails(ByVal sExch As String) As mdlStructures.stUploadFileDetails
        getSpanDetails = New mdlStructures.stUploadFileDetails
        Try

            ' An empty FileName is what ProcessSPANFileDisplay treats as a missing entry, which
            ' sends it to the business layer.
            getSpanDetails.FileName = ""

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function


    ''' <summary>
    ''' Looks up the current SPAN file for a segment, stores it through updateSpanDetails, and
    ''' replies with SPANFileDisplayRes. A SocketID of 0 refreshes the stored entry without sending
    ''' anything.
    ''' </summary>
    Public Sub ProcessSPANFileDisplay(ByVal SocketID As Integer, ByVal MsgCd As MessageCodes, ByVal sSegment As String)

        Dim oFuncResponse As New FuncResponse
        Dim stSPANFileDetails As mdlStructures.stUploadFileDetails
        Dim stSPANFileDetail As mdlStructures.stUploadFileDetails

        Try
            stSPANFileDetail = New mdlStructures.stUploadFileDetails

            ' Because getSpanDetails returns an empty FileName, the database branch below is the
            ' path that runs.
            stSPANFileDetail = getSpanDetails(sSegment)

            If stSPANFileDetail.FileName = "" Then

                ' GetSPANFileName is expected to return a DataTable whose first row holds FName
                ' and DataDt.
                oFuncResponse = g_oBusLogic.GetSPANFileName(sSegment)

                If oFuncResponse.bStatus Then
                    Dim dtTemp As New DataTable
                    dtTemp = DirectCast(oFuncResponse.oRetObject, DataTable)
                    stSPANFileDetails = New mdlStructures.stUploadFileDetails

                    ' A null table or one with no rows produces neither a reply nor an error, and
                    ' nothing is cached.
                    If Not IsNothing(dtTemp) AndAlso dtTemp.Rows.Count >= 1 Then

                        stSPANFileDetails.FileName = dtTemp.Rows(0).Item("FName").ToString
                        ' DataDt is converted through SecondsFrom1980 and stored as Expiry.
                        ' SendComplete starts at 0.
                        stSPANFileDetails.Expiry = SecondsFrom1980(dtTemp.Rows(0).Item("DataDt"))
                        stSPANFileDetails.Segment = sSegment.ToString
                        stSPANFileDetails.SendComplete = 0

                        ' The entry is cached before sending, so it is stored even when no socket
                        ' is given.
                        updateSpanDetails(stSPANFileDetails, sSegment)

                        ' Socket 0 means no client is waiting, so the lookup only updates the
                        ' table.
                        If SocketID <> 0 Then
                            SendData2Clients(stSPANFileDetails, MessageCodes.SPANFileDisplayRes, SocketID)
                        Else
                        End If
                    End If

                Else
                    ' A failed business call sends its message back under the incoming code.
                    SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
                End If
            Else
                If SocketID <> 0 Then
                    SendData2Clients(stSPANFileDetail, MessageCodes.SPANFileDisplayRes, SocketID)
                Else
                End If
            End If

        Catch ex As Exception
            ErrorLog(ex)
            ' If the exception came before the business call returned, oFuncResponse is still the
            ' New instance, so its Msg is whatever that default holds.
            SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
        End Try

    End Sub

    Public Sub ProcessLastTradeTime(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
    End Sub

    ''' <summary>
    ''' Streams scrip-wise margin rows in blocks of 50. It uses the same Pktcount countdown as the
    ''' other handlers and always replies with M2MFNOFCRes.
    ''' </summary>
    Public Sub ProcessScripMarginRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim Request As mdlStructures.ClientPosnRequest
        Dim Response As FuncResponse
        Dim dtM2MSummary As DataTable
        Dim stM2MRes As mdlStructures.M2MSummaryRes
        Dim LoopCount As Integer
        Dim RecCount As Integer

        Try
            Request = New mdlStructures.ClientPosnRequest
            Request = Bytes2Struct(Bytes2Process, Request.GetType())
            ' The same ClientPosnRequest layout is decoded as in the other handlers, and only the
            ' business call differs.
            Response = g_oBusLogic.GetScripMargin(Request)

            If Response.bStatus = True Then
                dtM2MSummary = New DataTable
                dtM2MSummary = DirectCast(Response.oRetObject, DataTable)

                stM2MRes = New mdlStructures.M2MSummaryRes
                stM2MRes.M2MCFSummary = New mdlStructures.M2MSummary(49) {}
                ' Uses the same block counting: for example, 100 rows gives 2 packets, and the
                ' second one goes out after the loop with PktCount 0.
                stM2MRes.PktCount = Math.Ceiling(dtM2MSummary.Rows.Count / 50)

                For LoopCount = 0 To dtM2MSummary.Rows.Count - 1

                    RecCount = LoopCount Mod 50
                    With stM2MRes.M2MCFSummary(RecCount)
                        .SymbolSeries = dtM2MSummary.Rows(LoopCount).Item("ScripName").ToString
                        ' Every column here is required, and each margin value is scaled by 100. A
                        ' missing column throws and ends in the generic error reply.
                        .CurrSMgn = dtM2MSummary.Rows(LoopCount).Item("SPANMgn") * 100
                        .CurrEMgn = dtM2MSummary.Rows(LoopCount).Item("ExposureMgn") * 100
                        .SPANHigh = dtM2MSummary.Rows(LoopCount).Item("SPANHigh") * 100
                        .SPANLow = dtM2MSummary.Rows(LoopCount).Item("SPANLow") * 100
                        .ExposureHigh = dtM2MSummary.Rows(LoopCount).Item("ExposureHigh") * 100
                        .ExposureLow = dtM2MSummary.Rows(LoopCount).Item("ExposureLow") * 100
                    End With

                    If (LoopCount + 1) Mod 50 = 0 Then
                        If LoopCount <> dtM2MSummary.Rows.Count - 1 Then
                            stM2MRes.PktCount -= 1
                            ' Intermediate blocks and the final block share one reply code
                            ' regardless of the incoming Msgcd.
                            SendData2Clients(stM2MRes, MessageCodes.M2MFNOFCRes, SocketID)
                            stM2MRes.M2MCFSummary = New mdlStructures.M2MSummary(49) {}
                        End If
                    End If
                Next

                stM2MRes.PktCount = 0
                ' The final packet carries PktCount 0 and is sent even when the table has no rows.
                SendData2Clients(stM2MRes, MessageCodes.M2MFNOFCRes, SocketID)

            Else
                SendErrorMsg(SocketID, Response.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            ' The logged exception is not passed on, and the client receives this fixed text under
            ' the incoming code.
            SendErrorMsg(SocketID, "Unable to Scrip Wise Margin Request", Msgcd)

        End Try
    End Sub

End Module
