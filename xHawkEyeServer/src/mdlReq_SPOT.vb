' Serves SPOT and NCMB report requests. ProcessBytesResSPOT reads a message code and the raw
' request bytes and picks a handler. Each handler turns the bytes into a request struct with
' Bytes2Struct, asks g_oBusLogic for a DataTable, and streams the rows back to the same socket.
' The paged handlers share one scheme: rows fill a fixed-size array of 150, 50, 200 or 60 entries,
' Pktcount starts at the number of packets needed and drops by one for each full packet sent
' early, and the last packet always goes out with Pktcount 0. A failed business call or a caught
' exception ends in SendErrorMsg under the request's own message code, and caught exceptions also
' go to ErrorLog.
Imports ClassLibrary.mdlCommon
Imports System.Net.Sockets
Imports xHawkEyeStructures
Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeStructures.mdlStructSPOT
Imports xHawkEyeStructures.mdlStructMCX
Imports xHawkEyeDataLayer.mdlConstants
Imports ClientServer.mdlCommon


''' <summary>
''' Holds only methods and locals, so nothing is carried from one request to the next.
''' </summary>
Module mdlReq_SPOT

#Region "Process Bytes From Client"
    ''' <summary>
    ''' Returns False only for message codes not listed below. An exception escaping a handler is
    ''' logged, and the result stays True because the code was recognised.
    ''' </summary>
    Public Function ProcessBytesResSPOT(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes) As Boolean
        Dim bAns As Boolean = True
        Try
            Select Case Msgcd
                Case MessageCodes.SPOTCLIENTPOSITIONWITHBODREQUEST
                    ProcessSPOTClientPositionwithBODRequest(BytesRes, SocketID, Msgcd)
                ' The NCMB position code is served by the same SPOT routine, so its data goes out
                ' under the SPOT position response codes. Msgcd still carries the NCMB code, so
                ' any error reply uses that code.
                Case MessageCodes.NCMBCLIENTPOSITIONWITHBODREQUEST
                    ProcessSPOTClientPositionwithBODRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.SPOTSPANFILEDISPLAYREQUEST
                    ' One SPAN display request gets two replies in this order: first the single
                    ' file-details struct, then the paged latest-SPAN rows decoded from the same
                    ' request bytes.
                    ProcessSPOTSPANFileDisplay(SocketID, Msgcd)
                    ProcessSPOTLatestSPANRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.SPOTCLIENTWISETRADEREQUEST
                    ' Both trade codes reach one handler. Whether the reply goes to one client or
                    ' to all is decided by the ClientCode inside the request, not by which of the
                    ' two codes arrived.
                    ProcessSPOTClWiseTradesRequest(BytesRes, SocketID, "SPOT", Msgcd)
                Case MessageCodes.SPOTCLIENTTRADEREQUEST
                    ProcessSPOTClWiseTradesRequest(BytesRes, SocketID, "SPOT", Msgcd)
                Case MessageCodes.SPOTCLIENTWISETERMINALREQUEST
                    ' The literal "SPOT" passed here replaces whatever Segment value the request
                    ' bytes carried.
                    ProcessSPOTClientWiseTerminalRequest(BytesRes, SocketID, "SPOT", Msgcd)
                Case MessageCodes.SPOTTERMINALSUMMARYREQUEST
                    ProcessSPOTTerminalSummayRequest(BytesRes, SocketID, "SPOT", Msgcd)
                Case MessageCodes.SPOTSUMMARYDATAREQUEST
                    ProcessSPOTSummaryRequest(BytesRes, SocketID, "SPOT", Msgcd)
                Case Else
                    bAns = False
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return bAns
    End Function

    ''' <summary>
    ''' Streams BOD position rows in packets of 150. The response code is chosen once from the
    ''' request's ClientCode and is used for every packet of the reply, including the closing one.
    ''' </summary>
    Public Sub ProcessSPOTClientPositionwithBODRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        ' Created before the Try so the Catch block can always read Msg. If the failure comes
        ' before the business call, Msg is whatever a fresh FuncResponse holds.
        Dim oFuncResponse As New ClassLibrary.mdlStructure.FuncResponse

        Try

            Dim oRequest As New ClientPositionDataRequest
            oRequest = Bytes2Struct(Bytes2Process, oRequest.GetType)
            Dim sSeg As String = Nothing

            ' A non-blank ClientCode means a single-client query, which uses the client response
            ' code. A blank one means all clients, which uses the ALL response code.
            If Not oRequest.ClientCode.Trim = "" Then
                sSeg = "Client"
            Else
                sSeg = "All"
            End If
            oFuncResponse = g_oBusLogic.GetSPOTClientPositionwithBOD(oRequest)
            If oFuncResponse.bStatus Then
                Dim oDt As DataTable = CType(oFuncResponse.oRetObject, DataTable)
                Dim packet As New stSPOTClientPositionDataResponse
                ' Slots are filled by position within the packet. Any slots the last packet does
                ' not reach keep default values, and they are sent as they are.
                packet.stClPosnData = New mdlStructSPOT.stSPOTClientPositionData(150 - 1) {}
                ' Example: 320 rows gives Ceiling(2.13) = 3. The packet sent after row 149 carries
                ' 2, the one after row 299 carries 1, and the closing packet with the remaining 20
                ' rows carries 0. An empty table gives 0 and still sends one packet of default
                ' entries.
                packet.Pktcount = Math.Ceiling(oDt.Rows.Count / 150)
                For iRow As Integer = 0 To oDt.Rows.Count - 1
                    ' Row 150 maps to slot 0 of the next packet, row 151 to slot 1, and so on.
                    Dim iPacketRow As Integer = iRow Mod 150
                    With packet.stClPosnData(iPacketRow)
                        .BranchCode = CType(oDt.Rows(iRow)("BranchID"), String)
                        .ClientCode = CType(oDt.Rows(iRow)("ClientCode"), String)
                        .ScripName = CType(oDt.Rows(iRow)("ScripName"), String)
                        .SymbolSeries = CType(oDt.Rows(iRow)("SymbolSeries"), String)
                        .Exchange = CType(oDt.Rows(iRow)("Exchange"), String)
                        .BOD = CType(oDt.Rows(iRow)("BOD"), Integer)
                        .Rate = CSng(oDt.Rows(iRow)("Rate"))
                        .BuyQty = CType(oDt.Rows(iRow)("BuyQty"), Long)
                        .BuyAvgRate = CSng(oDt.Rows(iRow)("BuyAvgRate"))
                        .SellQty = CType(oDt.Rows(iRow)("SellQty"), Long)
                        .SellAvgRate = CSng(oDt.Rows(iRow)("SellAvgRate"))
                        .LastRate = CSng(oDt.Rows(iRow)("LastRate"))
                        .BODValue = CSng(oDt.Rows(iRow)("BODValue"))
                        .BuyValue = CSng(oDt.Rows(iRow)("BuyValue"))
                        .SellValue = CSng(oDt.Rows(iRow)("SellValue"))
                        .NetValue = CSng(oDt.Rows(iRow)("NetValue"))
                        ' The margin and expiry fields are filled only when the table has a
                        ' SpanMgn column. Otherwise they stay at their defaults.
                        If Not oDt.Rows(iRow).Table.Columns.IndexOf("SpanMgn") = -1 Then 'mcx span changes
                            ' A DBNull margin becomes 0, because CSng cannot convert DBNull.
                            If oDt.Rows(iRow)("SPANMgn") Is DBNull.Value Then
                                .SPANMgn = 0
                            Else
                                .SPANMgn = CSng(oDt.Rows(iRow)("SPANMgn"))
                            End If

                            ' Expiry is set only when the column exists and its value reads as a
                            ' date. Otherwise the slot keeps its default Expiry.
                            If (Not oDt.Rows(iRow).Table.Columns.IndexOf("Expiry") = -1 AndAlso IsDate(oDt.Rows(iRow)("Expiry"))) Then
                                .Expiry = D2N(CDate(oDt.Rows(iRow)("Expiry")))
                            End If
                            ' ExposureMgn is read under the SpanMgn check with no column test of
                            ' its own, so any table that carries SpanMgn must also carry
                            ' ExposureMgn.
                            If oDt.Rows(iRow)("ExposureMgn") Is DBNull.Value Then
                                .ExposureMgn = 0
                            Else
                                .ExposureMgn = CSng(oDt.Rows(iRow)("ExposureMgn"))
                            End If
                        End If
                        ' This triggers after every 150th row. On the final row the decrement has
                        ' no lasting effect, because Pktcount is set to 0 before the closing send.
                        If (iRow + 1) Mod 150 = 0 Then
                            packet.Pktcount -= 1
                            If sSeg.Trim = "Client" Then
                                ' A full packet that ends on the last row is not sent here, so the
                                ' reply never ends with an extra empty packet. With exactly 150
                                ' rows, the closing send carries all of them with Pktcount 0.
                                If Not iRow = oDt.Rows.Count - 1 Then
                                    SendData2Clients(packet, mdlStructures.MessageCodes.SPOTCLIENTPOSITIONWITHBODRESPONSE, SocketID)
                                    ' A new array keeps rows of the packet just sent from showing
                                    ' up in unfilled slots of a later packet.
                                    packet.stClPosnData = New mdlStructSPOT.stSPOTClientPositionData(150 - 1) {}
                                End If
                            ElseIf sSeg.Trim = "All" Then
                                If Not iRow = oDt.Rows.Count - 1 Then
                                    SendData2Clients(packet, mdlStructures.MessageCodes.ALLSPOTCLIENTPOSITIONWITHBODRESPONSE, SocketID)
                                    packet.stClPosnData = New mdlStructSPOT.stSPOTClientPositionData(150 - 1) {}
                                End If
                            End If
                        End If
                    End With
                Next
                ' A Pktcount of 0 marks the last packet of the reply, whatever count the loop left
                ' behind.
                packet.Pktcount = 0
                If sSeg.Trim = "Client" Then
                    SendData2Clients(packet, mdlStructures.MessageCodes.SPOTCLIENTPOSITIONWITHBODRESPONSE, SocketID)
                ElseIf sSeg.Trim = "All" Then
                    SendData2Clients(packet, mdlStructures.MessageCodes.ALLSPOTCLIENTPOSITIONWITHBODRESPONSE, SocketID)
                End If
            Else
                ' When the business layer reports failure, its own message goes back under the
                ' request code, and no data packets are sent.
                SendErrorMsg(SocketID, oFuncResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' If the failure happens after the business call, this sends that call's message,
            ' which may be empty when the call itself had succeeded.
            SendErrorMsg(SocketID, oFuncResponse.Msg, Msgcd)
        End Try
    End Sub


    ''' <summary>
    ''' Same layout as the SPOT handler: a full packet that holds the last row is left for the
    ''' final send, so 300 rows give packets marked 1 and 0.
    ''' </summary>
    Public Sub ProcessNCMBClientPositionwithBODRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim oFuncResponse As New ClassLibrary.mdlStructure.FuncResponse

        Try

            Dim oRequest As New ClientPositionDataRequest
            oRequest = Bytes2Struct(Bytes2Process, oRequest.GetType)
            Dim sSeg As String = Nothing

            ' Same single-client or all-clients choice as the SPOT routine, with the test written
            ' the other way round.
            If oRequest.ClientCode.Trim = "" Then
                sSeg = "All"
            Else
                sSeg = "Client"
            End If
            ' Reads NCMB positions, but fills the same SPOT position structs and sends packets of
            ' the same 150-row size.
            oFuncResponse = g_oBusLogic.GetNCMBClientPositionwithBOD(oRequest)
            If oFuncResponse.bStatus Then
                Dim oDt As DataTable = CType(oFuncResponse.oRetObject, DataTable)
                Dim packet As New stSPOTClientPositionDataResponse
                packet.stClPosnData = New mdlStructSPOT.stSPOTClientPositionData(150 - 1) {}
                packet.Pktcount = Math.Ceiling(oDt.Rows.Count / 150)
                For iRow As Integer = 0 To oDt.Rows.Count - 1
                    Dim iPacketRow As Integer = iRow Mod 150
                    With packet.stClPosnData(iPacketRow)
                        .BranchCode = CType(oDt.Rows(iRow)("BranchID"), String)
                        .ClientCode = CType(oDt.Rows(iRow)("ClientCode"), String)
                        .ScripName = CType(oDt.Rows(iRow)("ScripName"), String)
                        .SymbolSeries = CType(oDt.Rows(iRow)("SymbolSeries"), String)
                        .Exchange = CType(oDt.Rows(iRow)("Exchange"), String)
                        .BOD = CType(oDt.Rows(iRow)("BOD"), Integer)
                        .Rate = CSng(oDt.Rows(iRow)("Rate"))
                        .BuyQty = CType(oDt.Rows(iRow)("BuyQty"), Long)
                        .BuyAvgRate = CSng(oDt.Rows(iRow)("BuyAvgRate"))
                        .SellQty = CType(oDt.Rows(iRow)("SellQty"), Long)
                        .SellAvgRate = CSng(oDt.Rows(iRow)("SellAvgRate"))
                        .LastRate = CSng(oDt.Rows(iRow)("LastRate"))
                        .BODValue = CSng(oDt.Rows(iRow)("BODValue"))
                        .BuyValue = CSng(oDt.Rows(iRow)("BuyValue"))
                        .SellValue = CSng(oDt.Rows(iRow)("SellValue"))
                        .NetValue = CSng(oDt.Rows(iRow)("NetValue"))
                        If Not oDt.Rows(iRow).Table.Columns.IndexOf("SpanMgn") = -1 Then 'mcx span changes
                            If oDt.Rows(iRow)("SPANMgn") Is DBNull.Value Then
                                .SPANMgn = 0
                            Else
                                .SPANMgn = CSng(oDt.Rows(iRow)("SPANMgn"))
                            End If

                            If (Not oDt.Rows(iRow).Table.Columns.IndexOf("Expiry") = -1 AndAlso IsDate(oDt.Rows(iRow)("Expiry"))) Then
                                .Expiry = D2N(CDate(oDt.Rows(iRow)("Expiry")))
                            End If
                            If oDt.Rows(iRow)("ExposureMgn") Is DBNull.Value Then
                                .ExposureMgn = 0
                            Else
                                .ExposureMgn = CSng(oDt.Rows(iRow)("ExposureMgn"))
                            End If
                        End If
                        ' Both tests are in one condition here, so Pktcount drops only when a
                        ' packet is actually sent.
                        If (iRow + 1) Mod 150 = 0 AndAlso Not iRow = oDt.Rows.Count - 1 Then
                            packet.Pktcount -= 1
                            If sSeg.Trim = "Client" Then
                                SendData2Clients(packet, mdlStructures.MessageCodes.NCMBCLIENTPOSITIONWITHBODRESPONSE, SocketID)
                            ElseIf sSeg.Trim = "All" Then
                                SendData2Clients(packet, mdlStructures.MessageCodes.ALLNCMBCLIENTPOSITIONWITHBODRESPONSE, SocketID)
                            End If
                            ' The array is replaced after every full packet. A full packet that
                            ' ends on the last row is left for the final send below, marked 0.
                            packet.stClPosnData = New mdlStructSPOT.stSPOTClientPositionData(150 - 1) {}
                        End If
                    End With
                Next
                ' The closing packet is marked 0. For an empty table it carries only default
                ' entries.
                packet.Pktcount = 0
                If sSeg.Trim = "Client" Then
                    SendData2Clients(packet, mdlStructures.MessageCodes.NCMBCLIENTPOSITIONWITHBODRESPONSE, SocketID)
                ElseIf sSeg.Trim = "All" Then
                    SendData2Clients(packet, mdlStructures.MessageCodes.ALLNCMBCLIENTPOSITIONWITHBODRESPONSE, SocketID)
                End If
            Else
                ' Failure from the business layer is passed on as is, under the incoming request
                ' code.
                SendErrorMsg(SocketID, oFuncResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oFuncResponse.Msg, Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Streams trade rows in packets of 50. Prices are turned into scaled integers before sending,
    ''' and the closing packet carries Pktcount 0.
    ''' </summary>
    Private Sub ProcessSPOTClWiseTradesRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal Msgcd As MessageCodes)
        Dim oFuncResponse As New ClassLibrary.mdlStructure.FuncResponse
        Dim oDt As DataTable
        Try
            Dim oRequest As New ClientPosnRequest
            oRequest = Bytes2Struct(Bytes2Process, oRequest.GetType())

            ' The segment comes from the dispatcher and replaces the decoded Segment field before
            ' the query runs.
            oRequest.Segment = segment.Trim
            oDt = New DataTable
            ' The business call is made before sSeg is worked out. sSeg only selects the response
            ' code and does not change the query.
            oFuncResponse = g_oBusLogic.GetCommodityTrades(oRequest)

            Dim sSeg As String = Nothing
            If Not oRequest.ClientCode.Trim = "" Then
                sSeg = "Client"
            Else
                sSeg = "All"
            End If

            If oFuncResponse.bStatus Then
                Dim ResDt As New DataTable
                ResDt = CType(oFuncResponse.oRetObject, DataTable)

                Dim Response As New TradePositionRes
                Response.TradePos = New TradePosition(50 - 1) {}
                ' Example: 120 trades gives Ceiling(2.4) = 3. The packets carry 2, 1 and then 0,
                ' and the last one holds 20 trades.
                Response.Pktcount = CInt(Math.Ceiling(ResDt.Rows.Count / 50))
                For irow As Integer = 0 To ResDt.Rows.Count - 1
                    Dim iPacketRow As Integer = irow Mod 50
                    With Response.TradePos(iPacketRow)
                        ' Text fields are trimmed, and CStr fails on DBNull, so these columns must
                        ' not be null.
                        .Branchcode = CStr(ResDt.Rows(irow)("BranchID")).Trim
                        .ClientCode = CStr(ResDt.Rows(irow)("ClientCode")).Trim
                        .ScripName = CStr(ResDt.Rows(irow)("ScripName")).Trim
                        .SymbolSeries = CStr(ResDt.Rows(irow)("SymbolSeries")).Trim
                        .Series = CStr(ResDt.Rows(irow)("Series")).Trim
                        .Buysell = CShort(ResDt.Rows(irow)("Buysell"))
                        .TradedQty = CLng(ResDt.Rows(irow)("TradeQty"))
                        ' The price goes as hundredths: 101.25 becomes 10125. CLng rounds a half
                        ' to the nearest even number, so 12.345 would not round upward in a
                        ' predictable way.
                        .TradePrice = CLng(CDbl(ResDt.Rows(irow)("TrdPrice")) * 100)
                        .OrderNo = CLng(ResDt.Rows(irow)("OrderNo"))
                        ' Order time is sent as the numeric value from SecondsFrom1980 rather than
                        ' as a date.
                        .Ordertime = SecondsFrom1980(CDate(ResDt.Rows(irow)("Ordertime")))
                        .TradeNo = CLng(ResDt.Rows(irow)("TradeNo"))
                        .TerminalID = CLng(ResDt.Rows(irow)("TerminalID"))
                    End With

                    ' A full packet is sent early only when rows remain after it. The packet
                    ' holding the final row always waits for the closing send.
                    If (irow + 1) Mod 50 = 0 Then
                        If Not irow = ResDt.Rows.Count - 1 Then
                            Response.Pktcount -= 1
                            If sSeg = "Client" Then
                                SendData2Clients(Response, mdlStructures.MessageCodes.SPOTCLIENTTRADERESPONSE, SocketID)
                            ElseIf sSeg = "All" Then
                                SendData2Clients(Response, mdlStructures.MessageCodes.SPOTALLTRADERESPONSE, SocketID)
                            End If
                            ' A fresh array keeps earlier trades out of the unfilled tail of the
                            ' next packet.
                            Response.TradePos = New TradePosition(50 - 1) {}
                        End If
                    End If
                Next
                ' The closing packet is marked 0 and goes under the same client or all code as the
                ' earlier packets.
                Response.Pktcount = 0

                If sSeg = "Client" Then
                    SendData2Clients(Response, mdlStructures.MessageCodes.SPOTCLIENTTRADERESPONSE, SocketID)
                ElseIf sSeg = "All" Then
                    SendData2Clients(Response, mdlStructures.MessageCodes.SPOTALLTRADERESPONSE, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, oFuncResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' On an exception, a fixed text is sent instead of the business message.
            SendErrorMsg(SocketID, "Unable to Process ICEX Trades Request", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the same GetCommodityTerminalSummary query as the terminal summary handler. This one
    ''' fills ClientCode and the money fields, and leaves TerminalID and NoOfClients at default.
    ''' </summary>
    Public Sub ProcessSPOTClientWiseTerminalRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal MsgCd As MessageCodes)
        Dim oFuncResponse As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim oRequest As New ClientPosnRequest
            oRequest = Bytes2Struct(Bytes2Process, oRequest.GetType())
            ' Segment is forced to the dispatcher's value before the query.
            oRequest.Segment = segment.Trim

            oFuncResponse = g_oBusLogic.GetCommodityTerminalSummary(oRequest)
            Dim oDt As New DataTable
            If oFuncResponse.bStatus Then
                Dim ResDt As New DataTable
                ResDt = CType(oFuncResponse.oRetObject, DataTable)

                Dim Response As New TerminalSummaryResponse
                Response.TerminalData = New stTerminalDetails(200 - 1) {}
                ' Packets hold 200 rows. For example, 450 rows gives 3 packets, marked 2, 1 and
                ' then 0.
                Response.PktCount = CInt(Math.Ceiling(ResDt.Rows.Count / 200))

                For irow As Integer = 0 To ResDt.Rows.Count - 1
                    Dim iPacketRow As Integer = irow Mod 200
                    ' ToString turns a DBNull client code into an empty string instead of
                    ' throwing.
                    Response.TerminalData(iPacketRow).ClientCode = ResDt.Rows(irow)("ClientCode").ToString
                    ' Money values go as hundredths in a Long: a BuyValue of 2500.5 becomes
                    ' 250050.
                    Response.TerminalData(iPacketRow).BuyValue = CLng(CDbl(ResDt.Rows(irow)("BuyValue")) * 100)
                    Response.TerminalData(iPacketRow).SellValue = CLng(CDbl(ResDt.Rows(irow)("SellValue")) * 100)
                    Response.TerminalData(iPacketRow).NetTurnOver = CLng(CDbl(ResDt.Rows(irow)("NetTurnOver")) * 100)
                    Response.TerminalData(iPacketRow).TotalTurnOver = CLng(CDbl(ResDt.Rows(irow)("TotalTurnOver")) * 100)
                    Response.TerminalData(iPacketRow).M2M = CLng(CDbl(ResDt.Rows(irow)("M2M")) * 100)

                    ' The same early-send rule as the other paged handlers: a full packet is sent
                    ' here only if it does not end on the last row.
                    If (irow + 1) Mod 200 = 0 Then
                        If Not irow = ResDt.Rows.Count - 1 Then
                            Response.PktCount -= 1
                            SendData2Clients(Response, mdlStructures.MessageCodes.SPOTCLIENTWISETERMINALRESPONSE, SocketID)
                            ' The array is replaced so that unfilled slots of the next packet stay
                            ' at default.
                            Response.TerminalData = New stTerminalDetails(200 - 1) {}
                        End If
                    End If
                Next

                Response.PktCount = 0
                ' There is one response code for every packet, because this reply has no client or
                ' all split.
                SendData2Clients(Response, mdlStructures.MessageCodes.SPOTCLIENTWISETERMINALRESPONSE, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Exception replies use a fixed text under the request code.
            SendErrorMsg(SocketID, "Unable to Process SPOT Terminal Wise Summary Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same query and packet size as the client-wise terminal handler, but fills
    ''' TerminalID and NoOfClients instead of ClientCode.
    ''' </summary>
    Public Sub ProcessSPOTTerminalSummayRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal MsgCd As MessageCodes)
        Dim oFuncResponse As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim oRequest As New ClientPosnRequest
            oRequest = Bytes2Struct(Bytes2Process, oRequest.GetType())
            oRequest.Segment = segment.Trim

            oFuncResponse = g_oBusLogic.GetCommodityTerminalSummary(oRequest)
            Dim oDt As New DataTable
            If oFuncResponse.bStatus Then
                Dim ResDt As New DataTable
                ResDt = CType(oFuncResponse.oRetObject, DataTable)

                Dim Response As New TerminalSummaryResponse
                Response.TerminalData = New stTerminalDetails(200 - 1) {}
                Response.PktCount = CInt(Math.Ceiling(ResDt.Rows.Count / 200))
                For irow As Integer = 0 To ResDt.Rows.Count - 1
                    Dim iPacketRow As Integer = irow Mod 200
                    ' Reads the TerminalId column. A DBNull here makes CLng throw, which ends the
                    ' reply with the error message.
                    Response.TerminalData(iPacketRow).TerminalID = CLng(ResDt.Rows(irow)("TerminalId"))
                    Response.TerminalData(iPacketRow).BuyValue = CLng(CDbl(ResDt.Rows(irow)("BuyValue")) * 100)
                    Response.TerminalData(iPacketRow).SellValue = CLng(CDbl(ResDt.Rows(irow)("SellValue")) * 100)
                    Response.TerminalData(iPacketRow).NetTurnOver = CLng(CDbl(ResDt.Rows(irow)("NetTurnOver")) * 100)
                    Response.TerminalData(iPacketRow).TotalTurnOver = CLng(CDbl(ResDt.Rows(irow)("TotalTurnOver")) * 100)
                    Response.TerminalData(iPacketRow).M2M = CLng(CDbl(ResDt.Rows(irow)("M2M")) * 100)
                    ' NoOfClients is a plain count, so it is not scaled by 100 like the money
                    ' fields.
                    Response.TerminalData(iPacketRow).NoOfClients = CLng(ResDt.Rows(irow)("NoOfClients"))
                    If (irow + 1) Mod 200 = 0 Then
                        If Not irow = ResDt.Rows.Count - 1 Then
                            ' Pktcount counts down the packets still to come after this one, and
                            ' the closing send carries 0.
                            Response.PktCount -= 1
                            SendData2Clients(Response, mdlStructures.MessageCodes.SPOTTERMINALSUMMARYRESPONSE, SocketID)
                            Response.TerminalData = New stTerminalDetails(200 - 1) {}
                        End If
                    End If
                Next

                Response.PktCount = 0
                ' Always sent, even for an empty table. The client then gets a single packet of
                ' default rows marked 0.
                SendData2Clients(Response, mdlStructures.MessageCodes.SPOTTERMINALSUMMARYRESPONSE, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process ICEX Terminal Summary Report Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Streams per-client summary rows in packets of 60. Several optional columns are copied only
    ''' when the query returns them.
    ''' </summary>
    Public Sub ProcessSPOTSummaryRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal MsgCd As MessageCodes)
        Dim oFuncResponse As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim oRequest As New ClientPosnRequest
            oRequest = Bytes2Struct(Bytes2Process, oRequest.GetType())
            oRequest.Segment = segment.Trim

            ' Segment is forced to the dispatcher's value, so the summary query always runs for
            ' SPOT here.
            oFuncResponse = g_oBusLogic.GetCommoditySummary(oRequest)
            Dim oDt As New DataTable
            If oFuncResponse.bStatus Then
                Dim ResDt As New DataTable
                ResDt = CType(oFuncResponse.oRetObject, DataTable)

                Dim Response As New stClSummaryDataResponse
                Response.stSummData = New stClientSummaryData(60 - 1) {}
                ' Example: 130 clients gives Ceiling(2.17) = 3 packets, marked 2, 1 and then 0,
                ' and the last one holds 10 rows.
                Response.PktCount = CInt(Math.Ceiling(ResDt.Rows.Count / 60))

                For irow As Integer = 0 To ResDt.Rows.Count - 1
                    Dim iPacketRow As Integer = irow Mod 60
                    Response.stSummData(iPacketRow).BranchID = ResDt.Rows(irow)("BranchID").ToString
                    Response.stSummData(iPacketRow).ClientCode = ResDt.Rows(irow)("ClientCode").ToString
                    Response.stSummData(iPacketRow).ClientName = ResDt.Rows(irow)("ClientName").ToString
                    Response.stSummData(iPacketRow).BuyValue = CLng(CDbl(ResDt.Rows(irow)("BuyValue")) * 100)
                    Response.stSummData(iPacketRow).SellValue = CLng(CDbl(ResDt.Rows(irow)("SellValue")) * 100)
                    ' LedgerBal is taken from the BOSPOT column and scaled to hundredths like the
                    ' other amounts.
                    Response.stSummData(iPacketRow).LedgerBal = CLng(CDbl(ResDt.Rows(irow)("BOSPOT")) * 100)
                    Response.stSummData(iPacketRow).ProfitLoss = CLng(CDbl(ResDt.Rows(irow)("ProfitLoss")) * 100)
                    Response.stSummData(iPacketRow).NetTurnOver = CLng(CDbl(ResDt.Rows(irow)("NetTurnOver")) * 100)
                    Response.stSummData(iPacketRow).TotalTurnOver = CLng(CDbl(ResDt.Rows(irow)("TotalTurnOver")) * 100)
                    ' Each optional field is set only when its column exists. Because every packet
                    ' starts as a fresh array, a missing column shows as 0, not as a value left
                    ' over from an earlier packet.
                    If Not ResDt.Rows(irow).Table.Columns.IndexOf("NetLedBal") = -1 Then
                        Response.stSummData(iPacketRow).NetLedger = CLng(CDbl(ResDt.Rows(irow)("NetLedBal")) * 100)
                    End If
                    If Not ResDt.Rows(irow).Table.Columns.IndexOf("CollateralValue") = -1 Then
                        Response.stSummData(iPacketRow).CollateralValue = CLng(CDbl(ResDt.Rows(irow)("CollateralValue")) * 100)
                    End If
                    If Not ResDt.Rows(irow).Table.Columns.IndexOf("CollateralValueAHC") = -1 Then
                        Response.stSummData(iPacketRow).CollateralValueAHC = CLng(CDbl(ResDt.Rows(irow)("CollateralValueAHC")) * 100)
                    End If
                    If Not ResDt.Rows(irow).Table.Columns.IndexOf("RiskPerc") = -1 Then
                        ' RiskPerc is also sent times 100, so a value of 12.5 goes out as 1250.
                        Response.stSummData(iPacketRow).RiskPerc = CLng(CDbl(ResDt.Rows(irow)("RiskPerc")) * 100)
                    End If
                    If Not ResDt.Rows(irow).Table.Columns.IndexOf("SafetyCover") = -1 Then
                        Response.stSummData(iPacketRow).SafetyCover = CLng(CDbl(ResDt.Rows(irow)("SafetyCover")) * 100)
                    End If
                    If Not ResDt.Rows(irow).Table.Columns.IndexOf("M2MIntraday") = -1 Then
                        Response.stSummData(iPacketRow).M2MIntraday = CLng(CDbl(ResDt.Rows(irow)("M2MIntraday")) * 100)
                    End If
                    ' A packet is sent early after every 60th row, except when that row is the
                    ' last one.
                    If (irow + 1) Mod 60 = 0 Then
                        If Not irow = ResDt.Rows.Count - 1 Then
                            Response.PktCount -= 1
                            SendData2Clients(Response, mdlStructures.MessageCodes.SPOTSUMMARYDATARESPONSE, SocketID)
                            Response.stSummData = New stClientSummaryData(60 - 1) {}
                        End If
                    End If
                Next

                Response.PktCount = 0
                ' The closing packet is marked 0, and it may hold between 0 and 60 real rows.
                SendData2Clients(Response, mdlStructures.MessageCodes.SPOTSUMMARYDATARESPONSE, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process SPOT Summary Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Streams SPAN margin rows in packets of 200. The request is decoded into a ClientPosnRequest
    ''' and passed on without setting its Segment.
    ''' </summary>
    Public Sub ProcessSPOTLatestSPANRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim oFuncResponse As ClassLibrary.mdlStructure.FuncResponse
        Try

            Dim oRequest As New ClientPosnRequest
            oRequest = Bytes2Struct(Bytes2Process, oRequest.GetType)

            ' The Catch below sends a fixed text, so oFuncResponse is not read there and does not
            ' need to be created up front.
            oFuncResponse = g_oBusLogic.GetSPOTLATESTSPAN(oRequest)

            If oFuncResponse.bStatus Then

                Dim LSPAN As New DataTable
                LSPAN = CType(oFuncResponse.oRetObject, DataTable)

                Dim Response As New stCommodityLatestSPANResponse
                Response.stCommSPANdata = New stCommodityLatestSPANData(200 - 1) {}
                Response.PktCount = CInt(Math.Ceiling(LSPAN.Rows.Count / 200))

                For irow As Integer = 0 To LSPAN.Rows.Count - 1
                    Dim iPacketRow As Integer = irow Mod 200
                    With Response.stCommSPANdata(iPacketRow)
                        .ScripName = LSPAN.Rows(irow)("ScripName").ToString
                        ' Expiry is converted straight from the column with CUInt, not through D2N
                        ' as in the position handlers, so the column must already hold a
                        ' non-negative number.
                        .Expiry = CUInt(LSPAN.Rows(irow)("Expiry"))
                        ' LotSize is scaled by 100 like the margin amounts. A lot size of 10 goes
                        ' out as 1000.
                        .LotSize = CLng(CDbl(LSPAN.Rows(irow)("LotSize")) * 100)
                        .SPANMgnPerc = CLng(CDbl(LSPAN.Rows(irow)("SPANMgnPerc")) * 100)
                        .SPANMgnByLot = CLng(CDbl(LSPAN.Rows(irow)("SPANMgnByLot")) * 100)
                        .SPANMgnByShare = CLng(CDbl(LSPAN.Rows(irow)("SPANMgnByShare")) * 100)
                        ' Market movement goes into an Integer field, so the scaled value must fit
                        ' in Int32 or the conversion throws.
                        .MarketMovment = CInt(CDbl(LSPAN.Rows(irow)("MarketMovement")) * 100)
                        .TenderMgn = CLng(CDbl(LSPAN.Rows(irow)("TenderMgn")) * 100)
                        .DeliveryMgn = CLng(CDbl(LSPAN.Rows(irow)("DeliveryMgn")) * 100)
                    End With

                    ' After every 200th row a packet is sent early, unless that row is the last
                    ' one.
                    If (irow + 1) Mod 200 = 0 Then
                        If Not irow = LSPAN.Rows.Count - 1 Then
                            Response.PktCount -= 1
                            SendData2Clients(Response, mdlStructures.MessageCodes.SPOTLATESTSPANRESPONSE, SocketID)
                            ' A new array keeps earlier rows out of the unfilled slots of the next
                            ' packet.
                            Response.stCommSPANdata = New stCommodityLatestSPANData(200 - 1) {}
                        End If
                    End If
                Next

                Response.PktCount = 0
                ' The closing packet carries Pktcount 0, even when the table is empty.
                SendData2Clients(Response, mdlStructures.MessageCodes.SPOTLATESTSPANRESPONSE, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncResponse.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Latest SPOT SPAN Request", Msgcd)
        End Try
    End Sub

    'Upload File details
    Public Sub ProcessSPOTSPANFileDisplay(ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        ' Sends a single stUploadFileDetails. Each row overwrites FileName and Expiry, so only the
        ' last row's values are sent, and an empty table sends the struct with its defaults.
        Dim oFuncResponse As New ClassLibrary.mdlStructure.FuncResponse
        Try
            oFuncResponse = g_oBusLogic.GetSPOTSPANFileName()
            If oFuncResponse.bStatus Then
                Dim oDt As New DataTable
                oDt = CType(oFuncResponse.oRetObject, DataTable)
                Dim filename As New stUploadFileDetails
                For i As Integer = 0 To oDt.Rows.Count - 1
                    filename.FileName = oDt.Rows(i)("FName").ToString
                    ' DataDt is read with CDate and D2N, so a DBNull or a value that is not a date
                    ' throws and turns the reply into an error message.
                    filename.Expiry = D2N(CDate(oDt.Rows(i)("DataDt")))
                Next
                ' SendComplete is set to 0 before the one and only packet of this reply.
                filename.SendComplete = 0
                SendData2Clients(filename, MessageCodes.SPOTSPANFILEDISPLAYRESPONSE, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' On an exception, the business call's message is sent if that call had already
            ' returned.
            SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
        End Try
    End Sub

#End Region

End Module
