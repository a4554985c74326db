Imports System.Math
Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeServer.mdlServer
Imports ClientServer.mdlCommon
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure

Partial Module mdlReq_xHawkEye

#Region "Terminal Summary"
    ''' <summary>
    ''' Builds the terminal summary report for one segment and streams it to the requesting socket
    ''' in pages of 200 rows, each page a TerminalSummaryResponse. If the business layer reports
    ''' failure, or anything throws, the socket gets a single error message instead.
    ''' </summary>
    Public Sub ProcessTerminalSummayRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sSegment As String, ByVal MsgCd As MessageCodes)
        Try
            Dim stTerminalReq As New ClientPosnRequest
            ' The raw request bytes are mapped onto a ClientPosnRequest. The segment from the
            ' request body is then overwritten by the sSegment argument, so the caller's segment
            ' always wins.
            stTerminalReq = Bytes2Struct(Bytes2Process, stTerminalReq.GetType())
            stTerminalReq.Segment = sSegment.Trim()

            Dim dtTerminal As New DataTable
            ' GetTerminalSummary receives the whole request struct. On success, oRetObject is
            ' treated as a DataTable with one row per terminal.
            Dim retExpoPosn As FuncResponse = g_oBusLogic.GetTerminalSummary(stTerminalReq)
            If retExpoPosn.bStatus = True Then
                Dim dtTerminal1 As New DataTable
                dtTerminal1 = retExpoPosn.oRetObject
                Dim TerminalRes As New TerminalSummaryResponse
                ' A fixed 200-slot array is allocated. Every packet carries all 200 entries,
                ' whether or not each slot holds a row.
                ReDim TerminalRes.TerminalData(199)
                ' PktCount starts at the total number of pages and counts down as pages go out.
                ' For example, 450 rows gives Ceiling(2.25) = 3.
                TerminalRes.PktCount = Ceiling(dtTerminal1.Rows.Count / 200)

                For i As Integer = 0 To dtTerminal1.Rows.Count - 1
                    ' PS is the row's slot inside the current page. Row 205, for example, lands in
                    ' slot 5 of the second page.
                    Dim PS As Integer = i Mod 200

                    With TerminalRes.TerminalData(PS)
                        .TerminalID = dtTerminal1.Rows(i).Item("TerminalId")

                        ' NNFCode, NoOfBranches, SpanMgn and ExpMgn are copied only when the
                        ' result set has those columns. Otherwise the entry keeps its default
                        ' value, so different queries can feed this same method.
                        If dtTerminal1.Columns.IndexOf("NNFCode") <> -1 Then
                            .NNFCode = dtTerminal1.Rows(i).Item("NNFCode")
                        End If

                        If dtTerminal1.Columns.IndexOf("NoOfBranches") <> -1 Then
                            .NoOfBranches = dtTerminal1.Rows(i).Item("NoOfBranches")
                        End If
                        .Exchange = dtTerminal1.Rows(i).Item("Type")
                        ' Money values are scaled by 100, so 12.34 becomes 1234, and the field
                        ' types decide any further rounding. CDbl throws on a DBNull cell, which
                        ' drops the request into the Catch block.
                        .BuyValue = CDbl(dtTerminal1.Rows(i).Item("BuyValue")) * 100
                        .SellValue = CDbl(dtTerminal1.Rows(i).Item("SellValue")) * 100
                        .NetTurnOver = CDbl(dtTerminal1.Rows(i).Item("NetTurnOver")) * 100
                        .TotalTurnOver = CDbl(dtTerminal1.Rows(i).Item("TotalTurnOver")) * 100
                        .M2M = CDbl(dtTerminal1.Rows(i).Item("M2M")) * 100
                        .NoOfClients = dtTerminal1.Rows(i).Item("NoOfClients")
                        If dtTerminal1.Columns.IndexOf("SpanMgn") <> -1 Then
                            .spanmgn = dtTerminal1.Rows(i).Item("SpanMgn")
                        End If
                        If dtTerminal1.Columns.IndexOf("ExpMgn") <> -1 Then
                            .expmgn = dtTerminal1.Rows(i).Item("ExpMgn")
                        End If
                    End With

                    ' This is true on the last row of each full page: i = 199, 399 and so on.
                    If (i + 1) Mod 200 = 0 Then
                        ' A full page that ends on the last row is not sent here. It is left for
                        ' the final send below, so it goes out with PktCount 0. With exactly 400
                        ' rows, page one is sent here and page two is sent below.
                        If i <> dtTerminal1.Rows.Count - 1 Then
                            ' The count is decremented before sending. With 450 rows, the first
                            ' two packets carry 2 and 1, and the last carries 0.
                            TerminalRes.PktCount = TerminalRes.PktCount - 1
                            If sSegment = "B" Then
                                SendData2Clients(TerminalRes, MessageCodes.CSHTRPT, SocketID)
                            ElseIf sSegment = "N" Then
                                SendData2Clients(TerminalRes, MessageCodes.CSHTRPN, SocketID)
                            ElseIf sSegment = "NB" Then
                                SendData2Clients(TerminalRes, MessageCodes.CSHTRPNB, SocketID)
                            ElseIf sSegment = "F" Then
                                SendData2Clients(TerminalRes, MessageCodes.CSHTRPF, SocketID)
                            ElseIf sSegment = "CF" Then
                                SendData2Clients(TerminalRes, MessageCodes.CSHTRPCF, SocketID)
                            End If
                            ' A fresh array is made so that slots a shorter final page never
                            ' reaches stay at default values. Otherwise they would still hold rows
                            ' from the page before.
                            ReDim TerminalRes.TerminalData(199)

                        End If
                    End If
                Next
                ' PktCount 0 marks the closing packet. With zero rows, this is the only packet
                ' sent, and all 200 of its entries are default values.
                TerminalRes.PktCount = 0
                ' The segment code picks the reply message code. A segment matching none of these
                ' codes sends nothing, neither here nor in the loop above.
                If sSegment = "B" Then
                    SendData2Clients(TerminalRes, MessageCodes.CSHTRPT, SocketID)
                ElseIf sSegment = "N" Then
                    SendData2Clients(TerminalRes, MessageCodes.CSHTRPN, SocketID)
                ElseIf sSegment = "NB" Then
                    SendData2Clients(TerminalRes, MessageCodes.CSHTRPNB, SocketID)
                ElseIf sSegment = "F" Then
                    SendData2Clients(TerminalRes, MessageCodes.CSHTRPF, SocketID)
                ElseIf sSegment = "CF" Then
                    SendData2Clients(TerminalRes, MessageCodes.CSHTRPCF, SocketID)
                End If

            Else
                ' The business layer's own message goes back under the caller's message code.
                SendErrorMsg(SocketID, retExpoPosn.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Any exception is logged. The client then gets a fixed text, and any pages already
            ' sent are not recalled.
            SendErrorMsg(SocketID, "Unable to Trade Terminal Request", MsgCd)
        End Try
    End Sub


#End Region

    ''' <summary>
    ''' Streams the client-wise terminal report in the same 200-row paging scheme as the terminal
    ''' summary. Here the login ID, client code and segment are passed to the business layer as
    ''' separate trimmed strings.
    ''' </summary>
    Public Sub ProcessCLWiseTerminal(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sSegment As String, _
                                     ByVal MsgCd As MessageCodes)
        Try
            Dim stLTerminalReq As New ClientPosnRequest
            stLTerminalReq = Bytes2Struct(Bytes2Process, stLTerminalReq.GetType())

            ' The trimmed segment is used for the query. The reply-code comparisons further down
            ' use sSegment exactly as it was passed in.
            Dim retExpoPosn As FuncResponse = g_oBusLogic.GetCLWiseTerminal(stLTerminalReq.LoginID.Trim(), stLTerminalReq.ClientCode.Trim(), sSegment.Trim())
            Dim dtCLTerminal As New DataTable
            If retExpoPosn.bStatus = True Then
                Dim dtCLterminal1 As New DataTable
                dtCLterminal1 = retExpoPosn.oRetObject
                Dim TerminalRes As New TerminalSummaryResponse
                ReDim TerminalRes.TerminalData(199)
                TerminalRes.PktCount = Ceiling(dtCLterminal1.Rows.Count / 200)

                For i As Integer = 0 To dtCLterminal1.Rows.Count - 1
                    Dim PS As Integer = i Mod 200

                    With TerminalRes.TerminalData(PS)
                        .ClientCode = dtCLterminal1.Rows(i).Item("ClientCode").ToString()

                        ' When a text column is missing, the field is set to an empty string
                        ' rather than left at its default value.
                        If dtCLterminal1.Columns.IndexOf("BranchCode") <> -1 Then
                            .BranchCode = dtCLterminal1.Rows(i).Item("BranchCode").ToString()
                        Else
                            .BranchCode = ""
                        End If

                        If dtCLterminal1.Columns.IndexOf("BranchName") <> -1 Then
                            .BranchName = dtCLterminal1.Rows(i).Item("BranchName").ToString()
                        Else
                            .BranchName = ""
                        End If

                        If dtCLterminal1.Columns.IndexOf("ClientName") <> -1 Then
                            .ClientName = dtCLterminal1.Rows(i).Item("ClientName").ToString()
                        Else
                            .ClientName = ""
                        End If

                        ' Each value is scaled by 100 as in the terminal summary. Any DBNull in
                        ' these five columns makes CDbl throw and sends the fixed error text.
                        .BuyValue = CDbl(dtCLterminal1.Rows(i).Item("BuyValue")) * 100
                        .SellValue = CDbl(dtCLterminal1.Rows(i).Item("SellValue")) * 100
                        .NetTurnOver = CDbl(dtCLterminal1.Rows(i).Item("NetTurnOver")) * 100
                        .TotalTurnOver = CDbl(dtCLterminal1.Rows(i).Item("TotalTurnOver")) * 100
                        .M2M = CDbl(dtCLterminal1.Rows(i).Item("M2M")) * 100

                    End With
                    ' This follows the same page-flush rule as the summary: pages that fill up
                    ' before the last row are sent at once with a decremented count.
                    If (i + 1) Mod 200 = 0 Then
                        If i <> dtCLterminal1.Rows.Count - 1 Then
                            TerminalRes.PktCount = TerminalRes.PktCount - 1
                            ' Only B, N and F have reply codes here. Any other segment produces no
                            ' packets.
                            If sSegment = "B" Then
                                SendData2Clients(TerminalRes, MessageCodes.CLTERMT, SocketID)
                            ElseIf sSegment = "N" Then
                                SendData2Clients(TerminalRes, MessageCodes.CLTERMN, SocketID)
                            ElseIf sSegment = "F" Then
                                SendData2Clients(TerminalRes, MessageCodes.CLTERMF, SocketID)
                            End If
                            ReDim TerminalRes.TerminalData(199)
                        End If
                    End If
                Next

                ' The closing packet carries PktCount 0. It holds the final, possibly partial,
                ' page, or an all-default page when there are no rows.
                TerminalRes.PktCount = 0
                If sSegment = "B" Then
                    SendData2Clients(TerminalRes, MessageCodes.CLTERMT, SocketID)
                ElseIf sSegment = "N" Then
                    SendData2Clients(TerminalRes, MessageCodes.CLTERMN, SocketID)
                ElseIf sSegment = "F" Then
                    SendData2Clients(TerminalRes, MessageCodes.CLTERMF, SocketID)
                End If
            Else
                ' A failed lookup sends the business layer's message instead of any data packets.
                SendErrorMsg(SocketID, retExpoPosn.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Get Client Wise Terminal Report", MsgCd)
        End Try

    End Sub

#Region "New Client Request"
    ''' <summary>
    ''' Streams the list of new clients for a login in 50-entry NewClientRes packets. It uses the
    ''' countdown PktCount scheme and always sends on NEWCLNTCODE.
    ''' </summary>
    Public Sub ProcessNewClientRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim stClientreq As New ClientPosnRequest
            stClientreq = Bytes2Struct(Bytes2Process, stClientreq.GetType())
            Dim retNewClntreq As FuncResponse = g_oBusLogic.GetNewClient(stClientreq.LoginID.Trim())
            If retNewClntreq.bStatus = True Then
                Dim dtNewClntreq As New DataTable
                dtNewClntreq = retNewClntreq.oRetObject
                Dim NewClntReq As New NewClientRes
                ReDim NewClntReq.NewClnt(49)
                ' The page size here is 50, so 120 rows gives Ceiling(2.4) = 3 packets: two with
                ' 30 slots of data in the last one.
                NewClntReq.PktCount = Ceiling(dtNewClntreq.Rows.Count / 50)

                For i As Integer = 0 To dtNewClntreq.Rows.Count - 1
                    Dim PS As Integer = i Mod 50


                    NewClntReq.NewClnt(PS).ClientCode = dtNewClntreq.Rows(i).Item("ClientCode").ToString().Trim()
                    NewClntReq.NewClnt(PS).ClientName = dtNewClntreq.Rows(i).Item("ClientName").ToString().Trim()

                    ' A DBNull cell is not Nothing, so it takes the Else branch, where DBNull's
                    ' ToString still yields an empty string.
                    If IsNothing(dtNewClntreq.Rows(i).Item("DealerID")) Then
                        NewClntReq.NewClnt(PS).DealerID = ""
                    Else
                        NewClntReq.NewClnt(PS).DealerID = dtNewClntreq.Rows(i).Item("DealerID").ToString().Trim()
                    End If

                    ' Full pages of 50 go out here unless the page ends on the last row. That last
                    ' page is left for the final send.
                    If (i + 1) Mod 50 = 0 Then
                        If i <> dtNewClntreq.Rows.Count - 1 Then
                            NewClntReq.PktCount = NewClntReq.PktCount - 1
                            SendData2Clients(NewClntReq, MessageCodes.NEWCLNTCODE, SocketID)
                            ReDim NewClntReq.NewClnt(49)
                        End If
                    End If
                Next
                ' The final packet always goes out, carrying PktCount 0. It can be empty when the
                ' query returned no rows.
                NewClntReq.PktCount = 0
                SendData2Clients(NewClntReq, MessageCodes.NEWCLNTCODE, SocketID)
            Else
                SendErrorMsg(SocketID, retNewClntreq.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process New Client Request", Msgcd)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Streams client-wise profit and loss for one segment in 50-entry TradePositionRes packets.
    ''' The Booked, M2M and Total columns are carried in the BuyQty, SellQty and TradedQty fields.
    ''' </summary>
    Public Sub ProcessCLWiseProfitLossRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sSegment As String, _
                                              ByVal MsgCd As MessageCodes)

        Try
            Dim stCLProfitLossReq As New ClientPosnRequest
            stCLProfitLossReq = Bytes2Struct(Bytes2Process, stCLProfitLossReq.GetType())
            ' As in the terminal summary, the argument segment replaces whatever segment the
            ' request bytes held, before the request struct is sent to the business layer.
            stCLProfitLossReq.Segment = sSegment.Trim()

            Dim retCLProfitLoss As FuncResponse = g_oBusLogic.GetCLWiseProfitLoss(stCLProfitLossReq)
            Dim dtTerminal1 As New DataTable
            If retCLProfitLoss.bStatus = True Then
                Dim dtTerminal2 As New DataTable
                dtTerminal2 = retCLProfitLoss.oRetObject
                Dim TermProfitLoss As New TradePositionRes
                ReDim TermProfitLoss.TradePos(49)
                ' The starting packet count is the number of 50-row pages. For example, 101 rows
                ' gives 3.
                TermProfitLoss.Pktcount = Ceiling(dtTerminal2.Rows.Count / 50)

                For i As Integer = 0 To dtTerminal2.Rows.Count - 1
                    Dim PS As Integer = i Mod 50
                    TermProfitLoss.TradePos(PS).ClientCode = dtTerminal2.Rows(i).Item("ClientCode").ToString().Trim()
                    TermProfitLoss.TradePos(PS).ClientName = dtTerminal2.Rows(i).Item("ClientName").ToString().Trim()
                    TermProfitLoss.TradePos(PS).Branchcode = dtTerminal2.Rows(i).Item("BranchID").ToString().Trim()
                    TermProfitLoss.TradePos(PS).BranchName = dtTerminal2.Rows(i).Item("BranchName").ToString().Trim()
                    ' Each amount is multiplied by 100, so Booked 5.5 is sent as 550 in BuyQty.
                    TermProfitLoss.TradePos(PS).BuyQty = CDbl(dtTerminal2.Rows(i).Item("Booked")) * 100
                    TermProfitLoss.TradePos(PS).SellQty = CDbl(dtTerminal2.Rows(i).Item("M2M")) * 100
                    TermProfitLoss.TradePos(PS).TradedQty = CDbl(dtTerminal2.Rows(i).Item("Total")) * 100

                    ' Pages that fill up before the last row are sent here with the decremented
                    ' count. The rest wait for the closing send.
                    If (i + 1) Mod 50 = 0 Then
                        If i <> dtTerminal2.Rows.Count - 1 Then
                            TermProfitLoss.Pktcount = TermProfitLoss.Pktcount - 1
                            ' This method recognises the segments C, F and CF. Others, including B
                            ' and N, produce no packets.
                            If sSegment = "C" Then
                                SendData2Clients(TermProfitLoss, MessageCodes.CLWISEPLC, SocketID)
                            ElseIf sSegment = "F" Then
                                SendData2Clients(TermProfitLoss, MessageCodes.CLWISEPLF, SocketID)
                            ElseIf sSegment = "CF" Then
                                SendData2Clients(TermProfitLoss, MessageCodes.CLWISEPLCF, SocketID)
                            End If


                            ReDim TermProfitLoss.TradePos(49)

                        End If
                    End If
                Next
                ' PktCount 0 tells the receiver this is the last packet of the profit and loss
                ' stream.
                TermProfitLoss.Pktcount = 0

                If sSegment = "C" Then
                    SendData2Clients(TermProfitLoss, MessageCodes.CLWISEPLC, SocketID)

                ElseIf sSegment = "F" Then
                    SendData2Clients(TermProfitLoss, MessageCodes.CLWISEPLF, SocketID)
                ElseIf sSegment = "CF" Then
                    SendData2Clients(TermProfitLoss, MessageCodes.CLWISEPLCF, SocketID)
                End If

            Else
                SendErrorMsg(SocketID, retCLProfitLoss.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Get Client Wise Terminal Report", MsgCd)
        End Try

    End Sub
    ''' <summary>
    ''' Sends the client codes returned by GetClientData in 50-entry BulkDealResponse packets on
    ''' GETDATACLIENT. Only ClientCode is filled in each entry.
    ''' </summary>
    Public Sub ProcessClientDataRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        ' The response is declared outside the Try so the Catch block can send its Msg. If the
        ' failure came before GetClientData returned, that Msg is whatever the new FuncResponse
        ' holds.
        Dim retClntdata As New FuncResponse
        Try
            Dim stResponse As New ClientPosnRequest
            stResponse = Bytes2Struct(Bytes2Process, stResponse.GetType)
            retClntdata = g_oBusLogic.GetClientData(stResponse)
            If retClntdata.bStatus = True Then
                Dim dtClntdata As New DataTable
                dtClntdata = retClntdata.oRetObject
                Dim bulkdealdata As New BulkDealResponse
                ReDim bulkdealdata.BulkDealData(49)
                ' This is the same countdown scheme as the other reports: the count starts at the
                ' number of 50-row pages and is 0 on the closing packet.
                bulkdealdata.PktCount = Ceiling(dtClntdata.Rows.Count / 50)
                For i As Integer = 0 To dtClntdata.Rows.Count - 1
                    Dim PS As Integer = i Mod 50
                    With bulkdealdata.BulkDealData(PS)
                        ' Only ClientCode is set. All other fields of each BulkDealData entry keep
                        ' their default values.
                        .ClientCode = dtClntdata.Rows(i).Item("ClientCode").ToString()
                    End With
                    If (i + 1) Mod 50 = 0 Then
                        If i <> dtClntdata.Rows.Count - 1 Then
                            bulkdealdata.PktCount = bulkdealdata.PktCount - 1
                            ' Intermediate pages go out as soon as they hold 50 codes, provided
                            ' more rows follow.
                            SendData2Clients(bulkdealdata, MessageCodes.GETDATACLIENT, SocketID)
                            ReDim bulkdealdata.BulkDealData(49)
                        End If
                    End If
                Next
                ' The closing packet is always sent. When no client codes were returned, it holds
                ' 50 empty entries with PktCount 0.
                bulkdealdata.PktCount = 0
                SendData2Clients(bulkdealdata, MessageCodes.GETDATACLIENT, SocketID)
            Else
                SendErrorMsg(SocketID, retClntdata.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' The error path reuses the business-layer message rather than a fixed text.
            SendErrorMsg(SocketID, retClntdata.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Mirrors ProcessClientDataRequest, but takes its codes from GetMappedData and replies on
    ''' GETMAPDATACLIENT.
    ''' </summary>
    Public Sub ProcessMappedDataRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim retClntdata As New FuncResponse
        Try
            Dim stResponse As New ClientPosnRequest
            stResponse = Bytes2Struct(Bytes2Process, stResponse.GetType)
            ' The whole request struct is passed through. The selection is decided by the business
            ' layer, not by this method.
            retClntdata = g_oBusLogic.GetMappedData(stResponse)
            If retClntdata.bStatus = True Then
                Dim dtClntdata As New DataTable
                dtClntdata = retClntdata.oRetObject
                Dim bulkdealdata As New BulkDealResponse
                ReDim bulkdealdata.BulkDealData(49)
                bulkdealdata.PktCount = Ceiling(dtClntdata.Rows.Count / 50)
                For i As Integer = 0 To dtClntdata.Rows.Count - 1
                    Dim PS As Integer = i Mod 50
                    With bulkdealdata.BulkDealData(PS)
                        .ClientCode = dtClntdata.Rows(i).Item("ClientCode").ToString()
                    End With
                    If (i + 1) Mod 50 = 0 Then
                        If i <> dtClntdata.Rows.Count - 1 Then
                            bulkdealdata.PktCount = bulkdealdata.PktCount - 1
                            ' Each full page is sent with the count already decremented. With 130
                            ' rows, for example, the packets carry 2, 1 and then 0.
                            SendData2Clients(bulkdealdata, MessageCodes.GETMAPDATACLIENT, SocketID)
                            ReDim bulkdealdata.BulkDealData(49)
                        End If
                    End If
                Next
                ' The final partial or empty page is closed with PktCount 0 on the same message
                ' code.
                bulkdealdata.PktCount = 0
                SendData2Clients(bulkdealdata, MessageCodes.GETMAPDATACLIENT, SocketID)
            Else
                SendErrorMsg(SocketID, retClntdata.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, retClntdata.Msg, Msgcd)
        End Try
    End Sub


End Module
