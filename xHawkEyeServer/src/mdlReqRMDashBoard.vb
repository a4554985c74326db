Imports ClassLibrary
Imports ClientServer
Imports xHawkEyeStructures
Imports xHawkEyeStructures.mdlStructures

''' <summary>
''' Serves risk-manager dashboard requests. A dispatcher picks handlers by message code, each
''' handler decodes the incoming byte buffer into a request structure and asks the global
''' g_oclsDashBoard object for data, and the resulting DataTable rows are streamed back to the
''' requesting socket in fixed-size packets. Every table-streaming routine follows the same pattern:
''' it fills a 100- or 60-slot array, sends the array when it is full and more rows remain, then
''' sends the remainder with its packet count set to 0 to mark the end. Failures are logged and
''' reported to the client as an error packet through SendCSSMsg. The summary request fans out to
''' five handlers, and one of them hands its work to a separate high-priority thread through the
''' StDataReceived structure.
''' </summary>
Module mdlReqRMDashBoard
    ''' <summary>
    ''' Returns False only for message codes it does not recognise. An exception thrown here, for
    ''' example while decoding a request, is logged and still yields True, so True means the code
    ''' was recognised rather than answered.
    ''' </summary>
    Public Function ProcessBytesResRMDashBoardNew(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes) As Boolean
        Dim bIsMsgHandled As Boolean = True
        Try
            Select Case Msgcd
                Case MessageCodes.MsgCd_RMDashBoard
                    ' ProcessRMDashBoard decodes the buffer itself, so no request structure is
                    ' prepared here.
                    ProcessRMDashBoard(BytesRes, SocketID, Msgcd)
                Case MessageCodes.MsgCd_RMDBAssetDetailReq
                    Dim stClientReq As New clsDashBoardStructures.stClientRequest
                    ' The same byte buffer is read through several layouts across this module:
                    ' stClientRequest here, and DataReqStruct or ClientPosnRequest inside the
                    ' handlers.
                    stClientReq = CType(Bytes2Struct(BytesRes, stClientReq.GetType()), clsDashBoardStructures.stClientRequest)
                    ProcessRMHoldingDataRequest(BytesRes, SocketID, Msgcd, stClientReq)
                Case MessageCodes.MsgCd_RMCLSummData
                    Dim stClientReq As New clsDashBoardStructures.stClientRequest
                    stClientReq = CType(Bytes2Struct(BytesRes, stClientReq.GetType()), clsDashBoardStructures.stClientRequest)
                    ' One summary request produces replies under five different message codes.
                    ' Each handler catches its own exceptions, so a failure in one does not stop
                    ' the later ones. ProcessRMDBM2MReq only launches a thread, so its packets may
                    ' arrive after the ban-scrip packets even though it is called first.
                    ProcessEntityBranchSummaryRequest(BytesRes, SocketID, Msgcd)
                    ProcessRMDBGaugeReq(BytesRes, SocketID, Msgcd, stClientReq)
                    ProcessEntityTopCrClientsRequest(BytesRes, SocketID, Msgcd, stClientReq)
                    ProcessRMDBM2MReq(BytesRes, SocketID, Msgcd)
                    ProcessEntityBanScripRequest(BytesRes, SocketID, Msgcd, stClientReq)
                Case Else
                    ' Unrecognised codes return False without sending anything to the client.
                    bIsMsgHandled = False
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return bIsMsgHandled
    End Function

    ''' <summary>
    ''' Decodes a DataReqStruct, fetches a DataTable of per-segment figures and streams it under
    ''' MsgCd_RMDashBoard in packets of 100 rows.
    ''' </summary>
    Private Sub ProcessRMDashBoard(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim DataReq As New clsDashBoardStructures.DataReqStruct
            DataReq = CType(Bytes2Struct(Bytes2Process, DataReq.GetType()), clsDashBoardStructures.DataReqStruct)
            Dim oFuncResp As FuncResponse = g_oclsDashBoard.GetRMDashBoardCEORefreshNew(DataReq)
            If oFuncResp.bStatus Then
                Dim dt As New DataTable
                dt = oFuncResp.oRetObject
                Dim stPacketToSend As New clsDashBoardStructures.stCDBDataResponse
                ' ReDim without Preserve creates a fresh 100-slot array. Unused slots in the last
                ' packet therefore carry default values, and rows from the previous packet never
                ' leak into it.
                ReDim stPacketToSend.stRespData(99)
                ' Pktcount starts at the total packet count and is decremented before each
                ' intermediate send, so each packet carries the number of packets still to come.
                ' With 250 rows, Ceiling(2.5)=3: rows 0-99 go out with 2, rows 100-199 with 1, and
                ' rows 200-249 with 0. With 200 rows, the second full block is not sent inside the
                ' loop because row 199 is the last, so it goes out as the final packet with 0.
                stPacketToSend.Pktcount = Math.Ceiling(dt.Rows.Count / 100)
                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim iCounter As Integer
                    ' The slot index wraps every 100 rows; for example, row 137 lands in slot 37
                    ' of the second packet.
                    iCounter = i Mod 100
                    With stPacketToSend.stRespData(iCounter)
                        ' ToString turns a database NULL into an empty string, whereas the CStr
                        ' calls used in the other handlers throw on NULL.
                        .Segment = dt.Rows(i)("Segment").ToString
                        ' Money columns are sent as Long values scaled by 100, which is fixed
                        ' point with two decimals: a TurnOver of 2.5 becomes 250. CLng rounds half
                        ' to even and throws OverflowException if the scaled value exceeds the
                        ' Long range; the catch below reports that to the client.
                        .TurnOver = CLng(dt.Rows(i)("TurnOver") * 100)
                        ' Columns assigned without an explicit conversion rely on implicit
                        ' conversion to the field's type, and a NULL value there throws.
                        .TotalTrades = dt.Rows(i)("TotalTrades")
                        .TradedClients = dt.Rows(i)("TradedClients")
                        .TotalClients = dt.Rows(i)("ActiveClients")
                        .sngLong = dt.Rows(i)("Long")
                        .sngShort = dt.Rows(i)("Short")
                        .sngLong = dt.Rows(i)("Long")
                        .M2M = CLng(dt.Rows(i)("M2MCrore") * 100)
                        .sngPayInOut = CLng(dt.Rows(i)("PayInOut") * 100)
                        .sngCLIPRO = CInt(dt.Rows(i)("Client"))
                        .Intraday = CLng(dt.Rows(i)("Intraday") * 100)
                        .Delivery = CLng(dt.Rows(i)("Delivery") * 100)
                    End With
                    ' A block is sent only when it is full and more rows follow. The final block,
                    ' full or partial, is always sent after the loop.
                    If (i + 1) Mod 100 = 0 Then
                        If i <> dt.Rows.Count - 1 Then
                            stPacketToSend.Pktcount -= 1
                            SendData2Clients(stPacketToSend, MessageCodes.MsgCd_RMDashBoard, SocketID)
                            ReDim stPacketToSend.stRespData(99)
                        End If
                    End If
                Next
                ' An empty table still produces one packet, with Pktcount 0 and every slot at its
                ' default, so the client always receives a terminating packet.
                stPacketToSend.Pktcount = 0
                SendData2Clients(stPacketToSend, MessageCodes.MsgCd_RMDashBoard, SocketID)
            Else
                ' On this path the error packet carries no originating code, unlike the catch path
                ' below, which passes Msgcd.
                SendCSSMsg(SocketID, oFuncResp.Msg)
            End If
        Catch ex As Exception
            ' Packets already sent before an exception stay sent, and the client then receives the
            ' error packet after them.
            ErrorLog(ex)
            SendCSSMsg(SocketID, "Failed to Process to get Dashboard Data", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Streams client holding rows for the decoded stClientRequest in packets of 100 under
    ''' MsgCd_RMDBAssetDetailReq.
    ''' </summary>
    Private Sub ProcessRMHoldingDataRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes, ByVal stClientReq As clsDashBoardStructures.stClientRequest)
        Dim stCDds As New clsDashBoardStructures.ClientDetails
        Try
            Dim oFuncResp As FuncResponse = g_oclsDashBoard.GetRMCSSClientHoldingData(stClientReq)
            If oFuncResp.bStatus Then
                Dim dt As New DataTable
                ' oRetObject is converted to stClientDetails, and its dtClientData supplies the
                ' rows; a different object type throws into the catch block.
                Dim stNetPosn As stClientDetails = oFuncResp.oRetObject
                dt = stNetPosn.dtClientData
                Dim stPacketToSend As New clsDashBoardStructures.stCSSClPosnDataRespone
                ReDim stPacketToSend.stCSSData(99)
                Dim iPacket As Integer = Math.Ceiling(dt.Rows.Count / 100)
                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim iArrCount As Integer = i Mod 100
                    With stPacketToSend.stCSSData(iArrCount)
                        ' CStr throws on a NULL column, so a NULL in any of these text columns
                        ' ends the stream through the catch block. Trim strips surrounding spaces
                        ' before the values go into the packet.
                        .ClientCode = CStr(dt.Rows(i)("ClientCode")).Trim
                        .Category = CStr(dt.Rows(i)("AZCat")).Trim
                        .BSEScripCode = CStr(dt.Rows(i)("ScripCode")).Trim
                        .SymbolSeries = CStr(dt.Rows(i)("SymbolSeries")).Trim
                        .DPQty = CInt(dt.Rows(i)("DP"))
                        .BENQty = CInt(dt.Rows(i)("BEN"))
                        .CollQty = CInt(dt.Rows(i)("COLL"))
                        ' Rate, both values and HairCut use the same two-decimal Long scaling as
                        ' the dashboard packet.
                        .Rate = CLng(dt.Rows(i)("Rate") * 100)
                        .TotalValue = CLng(dt.Rows(i)("TotalValue") * 100)
                        .HairCut = CLng(dt.Rows(i)("HairCut") * 100)
                        .TotalValueAHC = CLng(dt.Rows(i)("TotalValueAHC") * 100)
                    End With
                    If (i + 1) Mod 100 = 0 Then
                        If i <> dt.Rows.Count - 1 Then
                            stPacketToSend.Pktcount -= 1
                            SendData2Clients(stPacketToSend, MessageCodes.MsgCd_RMDBAssetDetailReq, SocketID)
                            ReDim stPacketToSend.stCSSData(99)
                        End If
                    End If
                Next
                ' The last packet always goes out with Pktcount 0, which is what marks the end of
                ' the stream.
                stPacketToSend.Pktcount = 0
                SendData2Clients(stPacketToSend, MessageCodes.MsgCd_RMDBAssetDetailReq, SocketID)
            Else
                SendCSSMsg(SocketID, oFuncResp.Msg)
            End If
        Catch ex As Exception
            stCDds = Nothing
            ErrorLog(ex)
            SendCSSMsg(SocketID, "Failed to Process to get Holding Data", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Bundles a request's bytes, socket and code into one value, so a handler can be started by
    ''' Thread.Start, whose ParameterizedThreadStart target takes a single Object.
    ''' </summary>
    Structure StDataReceived
        Public Bytes2Process() As Byte
        Public SocketID As Integer
        Public Msgcd As MessageCodes
    End Structure
    ''' <summary>
    ''' Thread-style entry point for the segment-wise load. It unboxes the StDataReceived, decodes a
    ''' DataReqStruct, and walks the returned DataSet table by table, choosing the reply code by
    ''' table name. Tables with other names are ignored.
    ''' </summary>
    Public Sub Send2Clients_RMSegWise(ByVal obj As Object)
        Dim bResult As Boolean
        Try
            Dim stDataReceived As StDataReceived = CType(obj, StDataReceived)
            Dim Bytes2Process() As Byte = stDataReceived.Bytes2Process
            Dim SocketID As Integer = stDataReceived.SocketID
            Dim Msgcd As MessageCodes = stDataReceived.Msgcd
            Dim stCDas As New clsDashBoardStructures.ClientDetails
            Dim oFuncResp As New FuncResponse
            Dim DataReq As New clsDashBoardStructures.DataReqStruct
            DataReq = CType(Bytes2Struct(Bytes2Process, DataReq.GetType()), clsDashBoardStructures.DataReqStruct)
            ' bResult is passed along with the request. A failed response is reported to the
            ' client only when bResult is True after this call; otherwise the request ends without
            ' any reply.
            oFuncResp = g_oclsDashBoard.GetDashBoardCEOLoadDataSegNew(DataReq, bResult)
            If oFuncResp.bStatus Then
                ' CType throws if oRetObject is not a DataSet, and the outer catch only logs that.
                Dim ds As DataSet = CType(oFuncResp.oRetObject, DataSet)
                For i As Integer = 0 To ds.Tables.Count - 1
                    Dim dt As DataTable = ds.Tables(i)
                    Select Case dt.TableName
                        ' Each table gets its own stCDBDataResponse and counter, so streams for
                        ' different tables never share a buffer. They go out one table after
                        ' another, in the DataSet's order.
                        Case "Turnover"
                            Dim stPacketToSend As New clsDashBoardStructures.stCDBDataResponse
                            ReDim stPacketToSend.stRespData(99)
                            stPacketToSend.Pktcount = Math.Ceiling(dt.Rows.Count / 100)
                            For j As Integer = 0 To dt.Rows.Count - 1
                                Dim iCounter As Integer
                                iCounter = j Mod 100
                                With stPacketToSend.stRespData(iCounter)
                                    .Segment = dt.Rows(j)("Segment").ToString
                                    .TurnOver = CLng(dt.Rows(j)("TurnOver") * 100)
                                    .TotalTrades = dt.Rows(j)("TotalTrades")
                                    .TotalClients = dt.Rows(j)("ActiveClients")
                                    .sngLong = dt.Rows(j)("Long")
                                    .sngShort = dt.Rows(j)("Short")
                                    .sngLong = dt.Rows(j)("Long")
                                    .M2M = dt.Rows(j)("M2MCrore")
                                    .sngPayInOut = dt.Rows(j)("PayInOut")
                                    .sngCLIPRO = CInt(dt.Rows(j)("Client"))
                                End With
                                If (j + 1) Mod 100 = 0 AndAlso j <> dt.Rows.Count - 1 Then
                                    stPacketToSend.Pktcount -= 1
                                    SendData2Clients(stPacketToSend, MessageCodes.MsgCd_RMSegWiseTurnover, SocketID)
                                    ReDim stPacketToSend.stRespData(99)
                                End If
                            Next
                            stPacketToSend.Pktcount = 0
                            SendData2Clients(stPacketToSend, MessageCodes.MsgCd_RMSegWiseTurnover, SocketID)
                        ' Only Segment, TurnOver and TotalClients are filled for this table; the
                        ' other fields stay at their defaults.
                        Case "TurnoverOtherSeg"
                            Dim stPacketToSend As New clsDashBoardStructures.stCDBDataResponse
                            ReDim stPacketToSend.stRespData(99)
                            stPacketToSend.Pktcount = Math.Ceiling(dt.Rows.Count / 100)
                            For j As Integer = 0 To dt.Rows.Count - 1
                                Dim iCounter As Integer
                                iCounter = j Mod 100
                                With stPacketToSend.stRespData(iCounter)
                                    .Segment = dt.Rows(j)("Segment").ToString
                                    .TurnOver = CLng(dt.Rows(j)("TurnOver") * 100)
                                    .TotalClients = dt.Rows(j)("TotalTrades")
                                End With
                                If (j + 1) Mod 100 = 0 AndAlso j <> dt.Rows.Count - 1 Then
                                    stPacketToSend.Pktcount -= 1
                                    SendData2Clients(stPacketToSend, MessageCodes.MsgCd_RMSegWiseTurnoverOtherSeg, SocketID)
                                    ReDim stPacketToSend.stRespData(99)
                                End If
                            Next
                            stPacketToSend.Pktcount = 0
                            SendData2Clients(stPacketToSend, MessageCodes.MsgCd_RMSegWiseTurnoverOtherSeg, SocketID)
                        Case "ActiveTraders"
                            Dim stPacketToSend As New clsDashBoardStructures.stCDBDataResponse
                            ReDim stPacketToSend.stRespData(99)
                            stPacketToSend.Pktcount = Math.Ceiling(dt.Rows.Count / 100)
                            For j As Integer = 0 To dt.Rows.Count - 1
                                Dim iCounter As Integer
                                iCounter = j Mod 100
                                With stPacketToSend.stRespData(iCounter)
                                    ' Only Segment and TotalClients are filled here.
                                    .Segment = dt.Rows(j)("Segment").ToString
                                    .TotalClients = dt.Rows(j)("TotalTrades")
                                End With
                                If (j + 1) Mod 100 = 0 AndAlso j <> dt.Rows.Count - 1 Then
                                    stPacketToSend.Pktcount -= 1
                                    SendData2Clients(stPacketToSend, MessageCodes.MsgCd_RMSegWiseActiveTraders, SocketID)
                                    ReDim stPacketToSend.stRespData(99)
                                End If
                            Next
                            stPacketToSend.Pktcount = 0
                            SendData2Clients(stPacketToSend, MessageCodes.MsgCd_RMSegWiseActiveTraders, SocketID)
                        ' Margin totals are a single row, sent as one stCDBData packet without
                        ' paging. Only row 0 is read, so an empty table throws; the outer catch
                        ' logs it, and any tables after it in the DataSet are not sent.
                        Case "TotalMgn"
                            Dim stPacketToSend As New clsDashBoardStructures.stCDBData
                            stPacketToSend.SPANMgn = CLng(dt.Rows(0)("SpanMgn") * 100)
                            stPacketToSend.ExposureMgn = CLng(dt.Rows(0)("ExposureMgn") * 100)
                            stPacketToSend.InitSPANMgn = CLng(dt.Rows(0)("initSpanMgn") * 100)
                            stPacketToSend.InitExposureMgn = CLng(dt.Rows(0)("initExpMgn") * 100)
                            SendData2Clients(stPacketToSend, MessageCodes.MsgCd_RMSegWiseTotMargin, SocketID)
                    End Select
                Next
            ElseIf bResult Then
                SendInfoMsg(SocketID, oFuncResp.Msg)
            End If
        Catch ex As Exception
            ' Runs apart from the request dispatcher, so an exception here is only logged and the
            ' client receives no error packet.
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Builds an ErrorMessage packet and sends it under MsgCd_Error. A null or empty Msg gets a
    ''' generic text, since VB string comparison treats Nothing as an empty string.
    ''' </summary>
    Private Sub SendCSSMsg(ByVal SocketID As Integer, ByVal Msg As String, Optional ByVal MsgCd As MessageCodes = Nothing)
        Try
            Dim stErr As New ErrorMessage
            If Msg <> "" Then
                stErr.ErrorMessage = Msg
            Else
                stErr.ErrorMessage = "Unable to Process your Request."
            End If
            ' Nothing for an enum parameter is its zero value, so the originating code is copied
            ' only when it is non-zero. Callers that omit it leave stErr.MsgCd at its default.
            If MsgCd <> Nothing Then
                stErr.MsgCd = MsgCd
            End If
            SendData2Clients(stErr, MessageCodes.MsgCd_Error, SocketID)
            UpdateLogFile("Information Msg Sent to " & SocketID)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Decodes the buffer as a ClientPosnRequest rather than the stClientRequest the dispatcher
    ''' built. It streams branch-wise summary rows in packets of 60 under MsgCd_RMCLSummData, the
    ''' same code as the request.
    ''' </summary>
    Private Sub ProcessEntityBranchSummaryRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim stReq As New ClientPosnRequest
        Dim stCDds As New stClientDetails
        Dim oFuncResp As New ClassLibrary.FuncResponse
        Try
            stReq = CType(Bytes2Struct(Bytes2Process, stReq.GetType()), ClientPosnRequest)
            oFuncResp = g_oclsDashBoard.GetRMBranchWiseData(stReq)
            If oFuncResp.bStatus Then
                Dim dt As New DataTable
                Dim stNetPosn As stClientDetails = oFuncResp.oRetObject
                dt = stNetPosn.dtClientData
                Dim stPacketToSend As New stClSummaryDataResponse
                ReDim stPacketToSend.stSummData(59)
                Dim iPacket As Integer = Math.Ceiling(dt.Rows.Count / 60)
                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim iArrCount As Integer = i Mod 60
                    With stPacketToSend.stSummData(iArrCount)
                        .BranchID = CStr(dt.Rows(i)("EntityId")).Trim
                        .ClientName = CStr(dt.Rows(i)("EntityName")).Trim
                        ' Each numeric column is multiplied by 100 and assigned through implicit
                        ' conversion to the field type, not through CLng.
                        .LedgerBal = dt.Rows(i)("LedgerBal") * 100
                        .Holding = dt.Rows(i)("HoldingValue") * 100
                        .BuyValue = dt.Rows(i)("BuyValue") * 100
                        .SellValue = dt.Rows(i)("SellValue") * 100
                        .NetTurnOver = dt.Rows(i)("NetTO") * 100
                        .TotalTurnOver = dt.Rows(i)("TotalTO") * 100
                        .M2MIntraday = dt.Rows(i)("MTM") * 100
                        .NetLedger = dt.Rows(i)("NetLedger") * 100
                        .NoOfClients = dt.Rows(i)("NoOfClients") * 100
                    End With
                    ' Blocks hold 60 rows here. With 130 rows, rows 0-59 and 60-119 go out inside
                    ' the loop, and rows 120-129 follow as the final packet.
                    If (i + 1) Mod 60 = 0 Then
                        If i <> dt.Rows.Count - 1 Then
                            stPacketToSend.PktCount -= 1
                            SendData2Clients(stPacketToSend, MessageCodes.MsgCd_RMCLSummData, SocketID)
                            ReDim stPacketToSend.stSummData(59)
                        End If

                    End If
                Next
                ' Whatever PktCount reached in the loop, the final packet is forced to 0 to close
                ' the stream.
                stPacketToSend.PktCount = 0
                SendData2Clients(stPacketToSend, MessageCodes.MsgCd_RMCLSummData, SocketID)
            Else
                SendCSSMsg(SocketID, oFuncResp.Msg)
            End If
        Catch ex As Exception
            oFuncResp = Nothing
            stCDds = Nothing
            ErrorLog(ex)
            SendCSSMsg(SocketID, "Failed to Process to get Branch Wise Summary ", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams the debit-amount list fetched for the requester's LoginID in packets of 60 under
    ''' MsgCd_RMTopDebClientReq. It reuses the summary structure with only ClientCode and DrAmt
    ''' filled.
    ''' </summary>
    Private Sub ProcessEntityTopCrClientsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes, ByVal stClientReq As clsDashBoardStructures.stClientRequest)
        Dim oFuncResp As New ClassLibrary.FuncResponse
        Try
            ' LoginID comes from the stClientRequest the dispatcher decoded from the same buffer.
            oFuncResp = g_oclsDashBoard.GetTopDrClients(stClientReq.LoginID)
            If oFuncResp.bStatus Then
                Dim dt As New DataTable
                Dim stNetPosn As stClientDetails = oFuncResp.oRetObject
                dt = stNetPosn.dtClientData
                Dim stPacketToSend As New stClSummaryDataResponse
                ReDim stPacketToSend.stSummData(59)
                Dim iPacket As Integer = Math.Ceiling(dt.Rows.Count / 60)
                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim iArrCount As Integer = i Mod 60
                    With stPacketToSend.stSummData(iArrCount)
                        .ClientCode = CStr(dt.Rows(i)("ClientCode")).Trim
                        .DrAmt = dt.Rows(i)("DebitAmt")
                    End With
                    If (i + 1) Mod 60 = 0 Then
                        If i <> dt.Rows.Count - 1 Then
                            stPacketToSend.PktCount -= 1
                            SendData2Clients(stPacketToSend, MessageCodes.MsgCd_RMTopDebClientReq, SocketID)
                            ReDim stPacketToSend.stSummData(59)
                        End If

                    End If
                Next
                stPacketToSend.PktCount = 0
                SendData2Clients(stPacketToSend, MessageCodes.MsgCd_RMTopDebClientReq, SocketID)
            Else
                SendCSSMsg(SocketID, oFuncResp.Msg)
            End If
        Catch ex As Exception
            oFuncResp = Nothing
            ErrorLog(ex)
            SendCSSMsg(SocketID, "Failed to Process to get Top Debit Clients ", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams the scrip summary for the requester's LoginID in packets of 60 under
    ''' MsgCd_RMBanScripReq. The Scrip column travels in the BranchName field of the reused summary
    ''' structure.
    ''' </summary>
    Private Sub ProcessEntityBanScripRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes, ByVal stClientReq As clsDashBoardStructures.stClientRequest)
        Dim oFuncResp As New ClassLibrary.FuncResponse
        Try
            oFuncResp = g_oclsDashBoard.GetScripSummary(stClientReq.LoginID)
            If oFuncResp.bStatus Then
                Dim dt As New DataTable
                Dim stNetPosn As stClientDetails = oFuncResp.oRetObject
                dt = stNetPosn.dtClientData
                Dim stPacketToSend As New stClSummaryDataResponse
                ReDim stPacketToSend.stSummData(59)
                Dim iPacket As Integer = Math.Ceiling(dt.Rows.Count / 60)
                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim iArrCount As Integer = i Mod 60
                    With stPacketToSend.stSummData(iArrCount)
                        .ClientCode = CStr(dt.Rows(i)("ClientCode")).Trim
                        .BranchName = CStr(dt.Rows(i)("Scrip")).Trim
                    End With
                    If (i + 1) Mod 60 = 0 Then
                        If i <> dt.Rows.Count - 1 Then
                            stPacketToSend.PktCount -= 1
                            SendData2Clients(stPacketToSend, MessageCodes.MsgCd_RMBanScripReq, SocketID)
                            ReDim stPacketToSend.stSummData(59)
                        End If

                    End If
                Next
                stPacketToSend.PktCount = 0
                SendData2Clients(stPacketToSend, MessageCodes.MsgCd_RMBanScripReq, SocketID)
            Else
                SendCSSMsg(SocketID, oFuncResp.Msg)
            End If
        Catch ex As Exception
            oFuncResp = Nothing
            ErrorLog(ex)
            SendCSSMsg(SocketID, "Failed to Process to get Top Debit Clients ", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Fetches scrip-level turnover and client counts for the segment in stClientReq.Seg and
    ''' streams them in packets of 100 under MsgCd_RMDBGauge.
    ''' </summary>
    Private Sub ProcessRMDBGaugeReq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes, ByVal stClientReq As clsDashBoardStructures.stClientRequest)
        Dim bResult As Boolean
        Dim stCDas As New clsDashBoardStructures.ClientDetails
        Dim oFuncResp As New FuncResponse
        Try
            Dim DataReq As New clsDashBoardStructures.DataReqStruct
            DataReq = CType(Bytes2Struct(Bytes2Process, DataReq.GetType()), clsDashBoardStructures.DataReqStruct)
            Dim strSegment As String
            strSegment = stClientReq.Seg
            bResult = False
            oFuncResp = g_oclsDashBoard.GetRMDashBoardLoadDataScripNew(stClientReq.Seg)
            If oFuncResp.bStatus Then
                Dim stNetPosn As stClientDetails = oFuncResp.oRetObject
                Dim dt As DataTable = stNetPosn.dtClientData
                Dim stPacketToSend As New clsDashBoardStructures.stCDBDataResponse
                ReDim stPacketToSend.stRespData(99)
                stPacketToSend.Pktcount = Math.Ceiling(dt.Rows.Count / 100)
                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim iCounter As Integer
                    iCounter = i Mod 100
                    With stPacketToSend.stRespData(iCounter)
                        ' CStr throws if ScripName is NULL, which ends the stream through the
                        ' catch block after any packets already sent.
                        .Name = CStr(dt.Rows(i)("ScripName"))
                        .TurnOver = CLng(dt.Rows(i)("TurnOver") * 100)
                        .TotalClients = dt.Rows(i)("NoOfClients")
                    End With
                    If (i + 1) Mod 100 = 0 Then
                        If i <> dt.Rows.Count - 1 Then
                            stPacketToSend.Pktcount -= 1
                            SendData2Clients(stPacketToSend, MessageCodes.MsgCd_RMDBGauge, SocketID)
                            ReDim stPacketToSend.stRespData(99)
                        End If

                    End If
                Next
                stPacketToSend.Pktcount = 0
                SendData2Clients(stPacketToSend, MessageCodes.MsgCd_RMDBGauge, SocketID)
            Else
                SendCSSMsg(SocketID, oFuncResp.Msg)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendCSSMsg(SocketID, "Failed to Process to get Gauge Data", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Hands the M2M work to a new thread and returns at once, so the dispatcher continues with the
    ''' ban-scrip handler while this data is still being fetched.
    ''' </summary>
    Private Sub ProcessRMDBM2MReq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim stCDds As New clsDashBoardStructures.ClientDetails
        Dim oFuncResp As New ClassLibrary.FuncResponse
        Try
            Dim stReqData As StDataReceived
            ' Start boxes a copy of the structure, but Bytes2Process is an array reference. The
            ' thread therefore reads the same byte array the dispatcher received, not a copy of
            ' it.
            stReqData.Bytes2Process = Bytes2Process
            stReqData.SocketID = SocketID
            stReqData.Msgcd = Msgcd
            Dim oWNUsrDetl As New System.Threading.Thread(AddressOf Send2Clients_RMClientWiseNew)
            ' Priority affects only thread scheduling; it does not order this thread's replies
            ' relative to packets sent from the dispatcher's thread.
            oWNUsrDetl.Priority = Threading.ThreadPriority.Highest
            oWNUsrDetl.Start(stReqData)
        Catch ex As Exception
            ' Only failures to create or start the thread land here. Errors inside the thread are
            ' logged by Send2Clients_RMClientWiseNew, and nothing is sent to the client for them.
            SendInfoMsg(SocketID, "Failed to retrieve data", Msgcd)
            stCDds = Nothing
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Thread body started by ProcessRMDBM2MReq. It decodes a DataReqStruct, loads a DataSet, and
    ''' streams only the table named TopMgn under MsgCd_RMDBM2M; other tables are skipped.
    ''' </summary>
    Public Sub Send2Clients_RMClientWiseNew(ByVal obj As Object)
        Dim bResult As Boolean
        Try
            Dim stDataReceived As StDataReceived = CType(obj, StDataReceived)
            Dim Bytes2Process() As Byte = stDataReceived.Bytes2Process
            Dim SocketID As Integer = stDataReceived.SocketID
            Dim Msgcd As MessageCodes = stDataReceived.Msgcd
            Dim stCDas As New clsDashBoardStructures.ClientDetails
            Dim oFuncResp As New FuncResponse
            Dim DataReq As New clsDashBoardStructures.DataReqStruct
            DataReq = CType(Bytes2Struct(Bytes2Process, DataReq.GetType()), clsDashBoardStructures.DataReqStruct)
            ' As with the segment-wise loader, a failed load is reported only when bResult is True
            ' after this call.
            oFuncResp = g_oclsDashBoard.GetRMDashBoardLoadDataClientNew1(DataReq, bResult)
            If oFuncResp.bStatus Then
                Dim ds As DataSet = CType(oFuncResp.oRetObject, DataSet)
                For j As Integer = 0 To ds.Tables.Count - 1
                    Dim dt As DataTable = ds.Tables(j)
                    Select Case dt.TableName
                        Case "TopMgn"
                            Dim stPacketToSend As New clsDashBoardStructures.stCDBDataResponse
                            ReDim stPacketToSend.stRespData(99)
                            stPacketToSend.Pktcount = Math.Ceiling(dt.Rows.Count / 100)
                            For i As Integer = 0 To dt.Rows.Count - 1
                                Dim iCounter As Integer
                                iCounter = i Mod 100
                                With stPacketToSend.stRespData(iCounter)
                                    .Name = CStr(dt.Rows(i)("ScripName"))
                                    ' Margin, M2M and ledger use the two-decimal Long scaling,
                                    ' while Name carries the ScripName column as text.
                                    .TotalMgn = CLng(dt.Rows(i)("TotalMgn") * 100)
                                    .M2M = CLng(dt.Rows(i)("M2M") * 100)
                                    .Ledger = CLng(dt.Rows(i)("Ledger") * 100)
                                End With
                                If (i + 1) Mod 100 = 0 Then
                                    If i <> dt.Rows.Count - 1 Then
                                        stPacketToSend.Pktcount -= 1
                                        SendData2Clients(stPacketToSend, MessageCodes.MsgCd_RMDBM2M, SocketID)
                                        ReDim stPacketToSend.stRespData(99)
                                    End If

                                End If

                            Next
                            stPacketToSend.Pktcount = 0
                            SendData2Clients(stPacketToSend, MessageCodes.MsgCd_RMDBM2M, SocketID)
                    End Select
                Next
            ElseIf bResult Then
                SendInfoMsg(SocketID, oFuncResp.Msg)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
End Module
