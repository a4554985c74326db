' Serves socket requests for risk summary reports and trade listings, and collects multi-packet
' maal fodo requests. Each report handler turns the raw bytes into a request structure with
' Bytes2Struct and asks g_oBusLogic for a DataTable. It then streams the rows back to the same
' socket in fixed-size arrays: 150 rows per summary packet and 50 per trade packet. On each
' intermediate packet, Pktcount counts down the packets still to come, and the closing packet
' always carries 0, so a 0 marks the end of a reply. Failures are logged with ErrorLog and
' reported through SendErrorMsg under the request's own message code, while the maal fodo handler
' buffers packets per socket across calls until the last one arrives.
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlCommon
Partial Module mdlReq_xHawkEye

    ''' <summary>
    ''' Replies to a summary report request for the requested RiskPer with SummaryRes packets of up
    ''' to 150 rows each.
    ''' </summary>
    Public Sub ProcessSummaryReport(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim stfResponse As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stSummaryReportRequest As New SummaryReportRequest
            ' Bytes2Struct fills a structure of the given type from the received bytes, so the
            ' request layout must match SummaryReportRequest.
            stSummaryReportRequest = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, stSummaryReportRequest.GetType)

            stfResponse = g_oBusLogic.GetSummaryReport(stSummaryReportRequest.RiskPer)
            If stfResponse.bStatus = True Then
                Dim dt As New DataTable
                dt = stfResponse.oRetObject
                Dim stSummaryReportResponse As New SummaryReportResponse
                ' ReDim to 149 gives 150 slots, numbered 0 to 149; slots not filled by a row keep
                ' their default values when the packet is sent.
                ReDim stSummaryReportResponse.SummaryData(149)
                ' Worked example: 320 rows give Ceiling(2.133) = 3 packets; 300 rows give exactly
                ' 2.
                stSummaryReportResponse.Pktcount = Math.Ceiling(dt.Rows.Count / 150)
                Dim lngOffset, i As Integer
                For i = 0 To dt.Rows.Count - 1
                    ' The slot wraps every 150 rows, so row 150 goes back into slot 0 of a fresh
                    ' array.
                    lngOffset = i Mod 150
                    With stSummaryReportResponse.SummaryData(lngOffset)
                        .BrCode = dt.Rows(i)("BranchCode").ToString
                        .ClientCode = dt.Rows(i)("ClientCode").ToString
                        .ClientName = dt.Rows(i)("ClientName").ToString
                        .MACode = dt.Rows(i)("MACode").ToString
                        .MAName = dt.Rows(i)("MAName").ToString
                        ' Amounts are multiplied by 100 so two decimal places travel in the packet
                        ' fields; CDbl fails on a DBNull value, which jumps to the Catch after any
                        ' packets already sent.
                        .LedgerBal = CDbl(dt.Rows(i)("LedgerBal")) * 100
                        .FNOPosition = (CDbl(dt.Rows(i)("FNOPosition")) * 100)
                        .FNOMTM = (CDbl(dt.Rows(i)("FNOMTM")) * 100)
                        .ShortSell = CDbl(dt.Rows(i)("ShortSell")) * 100
                        .GrossMargin = CDbl(dt.Rows(i)("GrossMargin")) * 100
                        .ACat = CDbl(dt.Rows(i)("ACat")) * 100
                        .ACatAH = CDbl(dt.Rows(i)("ACatAHC")) * 100
                        .NetMargin = CDbl(dt.Rows(i)("NetMargin")) * 100
                        .ZCat = CDbl(dt.Rows(i)("ZCat")) * 100
                        .VCat = CDbl(dt.Rows(i)("VCat")) * 100
                        .ChequesRecd = CDbl(dt.Rows(i)("ChequesRecd")) * 100
                        .Released = CDbl(dt.Rows(i)("Released")) * 100
                        .Amount = (CDbl(dt.Rows(i)("Amount")) * 100)
                        .PerC = (CDbl(dt.Rows(i)("PerC")) * 100)
                        ' The DP columns go through getDecDataIFColExists rather than direct
                        ' column indexing like the fields above.
                        .DPA = getDecDataIFColExists(dt.Rows(i), "DPCallerenA") * 100
                        .DPZ = getDecDataIFColExists(dt.Rows(i), "DPCallerenZ") * 100
                        .DPGlobeA = getDecDataIFColExists(dt.Rows(i), "DPGlobeA") * 100
                        .DPGlobeZ = getDecDataIFColExists(dt.Rows(i), "DPGlobeZ") * 100
                    End With

                    ' A full packet is sent only if more rows follow. With 320 rows, packets go
                    ' out at i = 149 (Pktcount 2) and i = 299 (Pktcount 1), and rows 300 to 319 go
                    ' in the final packet. With exactly 300 rows, i = 299 is the last row, so that
                    ' full packet is left for the final send instead.
                    If (i + 1) Mod 150 = 0 Then
                        If i <> dt.Rows.Count - 1 Then
                            stSummaryReportResponse.Pktcount = stSummaryReportResponse.Pktcount - 1
                            SendData2Clients(stSummaryReportResponse, MessageCodes.SummaryRes, SocketID)
                            ' ReDim without Preserve clears the array, so a short final packet
                            ' does not repeat rows from the previous packet.
                            ReDim stSummaryReportResponse.SummaryData(149)
                        End If
                    End If
                Next
                ' The final packet is always sent with Pktcount 0; with zero rows it is the only
                ' packet and holds an array of default entries.
                stSummaryReportResponse.Pktcount = 0
                SendData2Clients(stSummaryReportResponse, MessageCodes.SummaryRes, SocketID)
            Else
                ' A failed business call passes its own message back to the client.
                SendErrorMsg(SocketID, stfResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' If the failure comes before GetSummaryReport returns, Msg comes from the empty
            ' FuncResponse created at the top of the method.
            SendErrorMsg(SocketID, stfResponse.Msg, Msgcd)
        End Try

    End Sub
    ''' <summary>
    ''' Works like ProcessSummaryReport but also filters by RMCode, replies with SummaryResPerPer
    ''' and fills ProductCode, ShortMTM and LiquidatedValue.
    ''' </summary>
    Public Sub ProcessSummaryReportPer(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim stfResponse As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stSummaryReportRequest As New SummaryReportRequest
            stSummaryReportRequest = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, stSummaryReportRequest.GetType)

            ' RMCode is converted with ToString before it is passed as the second filter argument.
            stfResponse = g_oBusLogic.GetSummaryReport(stSummaryReportRequest.RiskPer, stSummaryReportRequest.RMCode.ToString)
            If stfResponse.bStatus = True Then
                Dim dt As New DataTable
                dt = stfResponse.oRetObject
                Dim stSummaryReportResponse As New SummaryReportResponse
                ReDim stSummaryReportResponse.SummaryData(149)
                stSummaryReportResponse.Pktcount = Math.Ceiling(dt.Rows.Count / 150)
                Dim lngOffset, i As Integer
                For i = 0 To dt.Rows.Count - 1
                    lngOffset = i Mod 150
                    With stSummaryReportResponse.SummaryData(lngOffset)
                        .BrCode = dt.Rows(i)("BranchCode").ToString
                        .ClientCode = dt.Rows(i)("ClientCode").ToString
                        .ClientName = dt.Rows(i)("ClientName").ToString
                        .MACode = dt.Rows(i)("MACode").ToString
                        .MAName = dt.Rows(i)("MAName").ToString
                        .ProductCode = dt.Rows(i)("ProductCode").ToString
                        .LedgerBal = CDbl(dt.Rows(i)("LedgerBal")) * 100
                        .FNOPosition = (CDbl(dt.Rows(i)("FNOPosition")) * 100)
                        ' IndexOf returns -1 for an absent column; the field then keeps the
                        ' default left by the ReDim instead of raising an error.
                        If dt.Columns.IndexOf("FNOMTM") <> -1 Then .FNOMTM = (CDbl(dt.Rows(i)("FNOMTM")) * 100)
                        If dt.Columns.IndexOf("ShortMTM") <> -1 Then .ShortMTM = (CDbl(dt.Rows(i)("ShortMTM")) * 100)
                        .ShortSell = CDbl(dt.Rows(i)("ShortSell")) * 100
                        .GrossMargin = CDbl(dt.Rows(i)("GrossMargin")) * 100
                        .ACat = CDbl(dt.Rows(i)("ACat")) * 100
                        .ACatAH = CDbl(dt.Rows(i)("ACatAHC")) * 100
                        .NetMargin = CDbl(dt.Rows(i)("NetMargin")) * 100
                        .ZCat = CDbl(dt.Rows(i)("ZCat")) * 100
                        .VCat = CDbl(dt.Rows(i)("VCat")) * 100
                        .ChequesRecd = CDbl(dt.Rows(i)("ChequesRecd")) * 100
                        .Released = CDbl(dt.Rows(i)("Released")) * 100
                        .Amount = CDbl(dt.Rows(i)("Amount")) * 100
                        .PerC = CDbl(dt.Rows(i)("PerC")) * 100
                        .DPGlobeZ = getDecDataIFColExists(dt.Rows(i), "DPGlobeZ") * 100
                        .DPA = getDecDataIFColExists(dt.Rows(i), "DPCallerenA") * 100
                        .DPZ = getDecDataIFColExists(dt.Rows(i), "DPCallerenZ") * 100
                        .DPGlobeA = getDecDataIFColExists(dt.Rows(i), "DPGlobeA") * 100
                        .DPGlobeZ = getDecDataIFColExists(dt.Rows(i), "DPGlobeZ") * 100
                        If dt.Columns.IndexOf("LiqValue") <> -1 Then .LiquidatedValue = (CDbl(dt.Rows(i)("LiqValue")) * 100)
                    End With

                    ' The packet sequence and Pktcount countdown are the same as in
                    ' ProcessSummaryReport, using 150 rows per packet.
                    If (i + 1) Mod 150 = 0 Then
                        If i <> dt.Rows.Count - 1 Then
                            stSummaryReportResponse.Pktcount = stSummaryReportResponse.Pktcount - 1
                            SendData2Clients(stSummaryReportResponse, MessageCodes.SummaryResPerPer, SocketID)
                            ReDim stSummaryReportResponse.SummaryData(149)
                        End If
                    End If
                Next
                stSummaryReportResponse.Pktcount = 0
                SendData2Clients(stSummaryReportResponse, MessageCodes.SummaryResPerPer, SocketID)
            Else
                SendErrorMsg(SocketID, stfResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Any exception sends a fixed text rather than a business message.
            SendErrorMsg(SocketID, "Unable to process request", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Collects the packets of one maal fodo request from a socket and processes them together once
    ''' the packet flagged as last arrives.
    ''' </summary>
    Public Sub ProcessMaalFodoRequest(ByVal Bytes2Process() As Byte, ByVal iSocketID As Integer, ByVal MsgCd As MessageCodes)
        ' The Static list survives between calls. It is keyed by socket ID, and each value is an
        ' ArrayList of MaalFodoRequest structures in the order they arrived.
        Static arrSocketReq As New SortedList
        Try
            Dim stMaalFodoRequest As New MaalFodoRequest
            stMaalFodoRequest = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, stMaalFodoRequest.GetType)
            ' The first packet from a socket creates its list; later packets are appended to the
            ' existing one.
            If arrSocketReq.IndexOfKey(iSocketID) = -1 Then
                Dim arrMaalFodoReq As New ArrayList
                arrMaalFodoReq.Add(stMaalFodoRequest)
                arrSocketReq.Add(iSocketID, arrMaalFodoReq)
            Else
                Dim arrMaalFodoReq As ArrayList
                arrMaalFodoReq = arrSocketReq(iSocketID)
                arrMaalFodoReq.Add(stMaalFodoRequest)
                arrSocketReq(iSocketID) = arrMaalFodoReq
            End If
            ' Example: packets flagged 0, 0, 1 lead to one call to GetMaalPhodo4ReqClients with a
            ' list of three requests. Removing the entry afterwards lets the same socket start a
            ' new request.
            If stMaalFodoRequest.isLastPacket = 1 Then
                mdlMaalPhodo.GetMaalPhodo4ReqClients(arrSocketReq(iSocketID), iSocketID, "", 0, MessageCodes.MaalFodoRequest)
                arrSocketReq.Remove(iSocketID)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Dropping the partial buffer stops later packets from this socket from joining an
            ' incomplete set.
            arrSocketReq.Remove(iSocketID)
            SendErrorMsg(iSocketID, "Error in ProcessMaalFodoRequest", MsgCd)
        End Try

    End Sub
    ''' <summary>
    ''' Replies with a trade listing for the login and scrip, 50 rows per packet. Type chooses both
    ''' the data requested and the reply message code.
    ''' </summary>
    Public Sub ProcessTradesData(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Type As String, ByVal MsgCd As MessageCodes)
        Dim stfResp As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim stClientPosnRequest As New ClientPosnRequest
            stClientPosnRequest = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, stClientPosnRequest.GetType)

            ' LoginID is trimmed before the lookup, while ScripName is passed as received.
            stfResp = g_oBusLogic.GetTradesData(stClientPosnRequest.LoginID.Trim, Type, stClientPosnRequest.ScripName)
            If stfResp.bStatus = True Then
                Dim dt As New DataTable
                dt = stfResp.oRetObject
                Dim stTradePostnRes As New TradePositionRes
                ' ReDim to 49 gives 50 slots per packet, numbered 0 to 49.
                ReDim stTradePostnRes.TradePos(49)
                stTradePostnRes.Pktcount = Math.Ceiling(dt.Rows.Count / 50)
                Dim lngOffset, i As Integer
                For i = 0 To dt.Rows.Count - 1
                    lngOffset = i Mod 50
                    With stTradePostnRes.TradePos(lngOffset)
                        ' String fields go through getStrDataIFColExists. The columns indexed
                        ' directly below must exist, or the request ends in the Catch.
                        .Branchcode = getStrDataIFColExists(dt.Rows(i), "BranchId")
                        .ClientCode = getStrDataIFColExists(dt.Rows(i), "ClientCode")
                        .ScripCode = getStrDataIFColExists(dt.Rows(i), "ScripCode")
                        .ScripCodeNse = getStrDataIFColExists(dt.Rows(i), "ScripCodeNse")
                        .SymbolSeries = getStrDataIFColExists(dt.Rows(i), "SymbolSeries")
                        .Series = getStrDataIFColExists(dt.Rows(i), "Series")
                        .Buysell = dt.Rows(i)("Buysell")
                        .TradedQty = dt.Rows(i)("TradeQty")
                        ' Prices are scaled by 100 like the summary amounts.
                        .TradePrice = CDbl(dt.Rows(i)("TrdPrice")) * 100
                        .OrderNo = dt.Rows(i)("OrderNo")
                        .Ordertime = D2N(dt.Rows(i)("Ordertime"))
                        .TradeNo = dt.Rows(i)("TradeNo")
                        .TerminalID = dt.Rows(i)("TerminalID")
                        .BranchName = getStrDataIFColExists(dt.Rows(i), "BranchName")
                        .FamilyName = getStrDataIFColExists(dt.Rows(i), "FamilyName")
                        .ClientName = getStrDataIFColExists(dt.Rows(i), "ClientName")
                        .StrikePrice = CDbl(dt.Rows(i)("StrikePrice")) * 100
                        ' Expiry is converted only when its text is non-empty; otherwise it keeps
                        ' the default left by the ReDim.
                        If CStr(dt.Rows(i)("Expiry")) <> "" Then .Expiry = D2N(dt.Rows(i)("Expiry"))
                        .GroupCode = getStrDataIFColExists(dt.Rows(i), "GroupCode")
                        .TradeTime = D2N(dt.Rows(i)("Tradetime"))
                        .CTCLID = getStrDataIFColExists(dt.Rows(i), "CTCLId")
                        .CPCode = getStrDataIFColExists(dt.Rows(i), "CPCode")
                        .DealerID = getStrDataIFColExists(dt.Rows(i), "DealerID")
                        ' Each optional classification column is copied only when the table has
                        ' it.
                        If dt.Columns.IndexOf("Product") <> -1 Then .Product = dt.Rows(i)("Product")
                        If dt.Columns.IndexOf("ClientCategory") <> -1 Then .ClientCategory = dt.Rows(i)("ClientCategory")
                        If dt.Columns.IndexOf("ClientRMSCategory") <> -1 Then .ClientRMSCategory = dt.Rows(i)("ClientRMSCategory")
                        If dt.Columns.IndexOf("ClientStatus") <> -1 Then .ClientStatus = dt.Rows(i)("ClientStatus")
                        If dt.Columns.IndexOf("Region") <> -1 Then .Region = dt.Rows(i)("Region")
                        If dt.Columns.IndexOf("Branch") <> -1 Then .Branch = dt.Rows(i)("Branch")
                        If dt.Columns.IndexOf("Franchise") <> -1 Then .Franchise = dt.Rows(i)("Franchise")
                    End With

                    ' Same countdown as the summary reports: with 120 rows, Pktcount starts at 3,
                    ' packets go out at i = 49 and i = 99, and 20 rows remain for the final
                    ' packet.
                    If (i + 1) Mod 50 = 0 Then
                        If i <> dt.Rows.Count - 1 Then
                            stTradePostnRes.Pktcount = stTradePostnRes.Pktcount - 1
                            ' Only TB, TN, TD, BD and TBI are mapped to a message code after
                            ' trimming. Any other Type sends neither these packets nor the final
                            ' one.
                            If Type.Trim = "TB" Then
                                SendData2Clients(stTradePostnRes, MessageCodes.TradesBuySell, SocketID)
                            ElseIf Type.Trim = "TN" Then
                                SendData2Clients(stTradePostnRes, MessageCodes.TradesNet, SocketID)
                            ElseIf Type.Trim = "TD" Then
                                SendData2Clients(stTradePostnRes, MessageCodes.TradesDetail, SocketID)
                            ElseIf Type.Trim = "BD" Then
                                SendData2Clients(stTradePostnRes, MessageCodes.BOSummaryTrades, SocketID)
                            ElseIf Type.Trim = "TBI" Then
                                SendData2Clients(stTradePostnRes, MessageCodes.TradesBuySellInst, SocketID)
                            End If

                            ' The array is cleared so leftover rows do not appear in a short final
                            ' packet.
                            ReDim stTradePostnRes.TradePos(49)
                        End If
                    End If
                Next
                ' The closing packet carries Pktcount 0 and any remaining rows; with no rows it is
                ' still sent for a recognised Type.
                stTradePostnRes.Pktcount = 0
                If Type.Trim = "TB" Then
                    SendData2Clients(stTradePostnRes, MessageCodes.TradesBuySell, SocketID)
                ElseIf Type.Trim = "TN" Then
                    SendData2Clients(stTradePostnRes, MessageCodes.TradesNet, SocketID)
                ElseIf Type.Trim = "TD" Then
                    SendData2Clients(stTradePostnRes, MessageCodes.TradesDetail, SocketID)
                ElseIf Type.Trim = "BD" Then
                    SendData2Clients(stTradePostnRes, MessageCodes.BOSummaryTrades, SocketID)
                ElseIf Type.Trim = "TBI" Then
                    SendData2Clients(stTradePostnRes, MessageCodes.TradesBuySellInst, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, stfResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Trades Request", MsgCd)
        End Try
    End Sub

End Module
