Imports xHawkEyeStructures
Imports ClientServer
Imports ClassLibrary
Module mdlReq_DashBoardNew
    Private Delegate Sub dg_Send2Clients(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
    ''' <summary>
    ''' Handles all the requests related to the Dashboard
    ''' </summary>
    Public Function ProcessBytesResDashBoardNew(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes) As Boolean
        ' Stays True whenever the code is recognised, even if the handler then fails. Handlers
        ' catch their own exceptions and report to the client themselves, so False only means that
        ' no case matched.
        Dim bProcessed As Boolean = True
        Try
            Select Case Msgcd
                Case mdlStructures.MessageCodes.DASHBOARD_CEO_LOAD_DATA
                    ProcessDashBoardCEOLoadReq(BytesRes, SocketID, Msgcd)
                ' The same request bytes are parsed three times as stClientRequest, one per
                ' handler. The handlers run one after another on this thread, so the stock,
                ' position and summary replies go out in that order, and a slow first query delays
                ' the other two.
                Case mdlStructures.MessageCodes.INTRA_DASHBOARD_LOAD_DATA_GRID
                    ProcessStockDetailsRequest(BytesRes, SocketID, Msgcd)
                    ProcessDBClientRequest(BytesRes, SocketID, Msgcd)
                    ProcessIntraSummaryRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.CLIENT_TRADES_REQ
                    ProcessClientTradesReq(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.COMM_TradeBook_TRADES_REQ
                    ProcessCommTradesReq(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.COMM_OpenPosion_TRADES_REQ
                    ProcessTradesReq(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.CLIENTDATA_REQ
                    ProcessClientDataReq(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.INTRA_DASHBOARD_CLIENT_REQ
                    ProcessDBClientRequest(BytesRes, SocketID, Msgcd)
                ' This code is answered by ProcessRTCurrRequest, which replies only when the
                ' segment is "U" and sends its packets under INTRA_DASHBOARD_REALTIME_COMM_REQ.
                Case mdlStructures.MessageCodes.INTRA_DASHBOARD_REALTIME_COMM_REQ
                    ProcessRTCurrRequest(BytesRes, SocketID, Msgcd)
                ' This code is answered by ProcessRTCommRequest, which replies only when the
                ' segment is "O" and sends its packets under INTRA_DASHBOARD_REALTIME_REQ.
                Case mdlStructures.MessageCodes.INTRA_DASHBOARD_REALTIME_REQ
                    ProcessRTCommRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.CLIENT_MGN_REQ
                    ProcessClientMgnData(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.CLIENT_SUMMARY_REQ
                    ProcessIntraSummaryRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.CLIENT_DETAILS_REQ_FOR_DB
                    ProcessClientDetailsRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.CLIENTDBBOD_REQ
                    ProcessClientDataReq(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.REFRESH_CEO_BOARD
                    ProcessTurnOverRefreshReq(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.SCRIP_DASHBOARD_REQ
                    ProcessScripDashboardRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.SCRIP_DASHBOARD_DETAILS_REQ
                    ProcessScripDashboardDetailsRequest(BytesRes, SocketID, Msgcd)
                ' Unknown codes get no reply from this module; the False result is the only sign
                ' of that to the caller.
                Case Else
                    bProcessed = False
            End Select
        Catch ex As Exception
            ' Reached only for exceptions a handler did not catch itself; bProcessed is still True
            ' in that case.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Failed to Process 'ProcessBytesResDashBoard'", Msgcd)
        End Try
        Return bProcessed
    End Function
    Public Sub ProcessScripDashboardRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Try
            Dim st_ClientReq As New mdlStructures.ClientPosnRequest
            Dim oclsFileIO As New clsFileIO
            st_ClientReq = DirectCast(Bytes2Struct(Bytes2Process, st_ClientReq.GetType), mdlStructures.ClientPosnRequest)
            Dim dtDashRes As New DataTable
            dtDashRes = g_oclsDashBoard.GetScripDashBoard(st_ClientReq)
            Dim OutputBytes() As Byte = oclsFileIO.CompressDataTable(dtDashRes)
            Dim intFileSize As Long = OutputBytes.Length
            ' One slot per chunk: the size \ 9999 + 1 entries always covers the chunk count,
            ' because every full chunk is 10000 bytes. For example, 25000 bytes give 3 slots and
            ' chunks of 10000, 10000 and 5000.
            Dim stFile(CInt(intFileSize \ 9999)) As FileData
            Dim intCount As Integer = 0
            Dim intSent As Long = 0
            Do While intSent < intFileSize
                Dim lnBuffer(9999) As Byte
                Array.Copy(OutputBytes, lnBuffer, Math.Min(lnBuffer.Length, OutputBytes.Length))
                stFile(intCount).NoOfBytes = Math.Min(lnBuffer.Length, OutputBytes.Length)
                intSent += stFile(intCount).NoOfBytes
                stFile(intCount).SeqNo = intCount
                stFile(intCount).FileSize = intFileSize
                stFile(intCount).FileName = "MyDt1"
                stFile(intCount).FileContent = lnBuffer
                stFile(intCount).DownloadComplete = intSent = intFileSize
                If OutputBytes.Length > lnBuffer.Length Then OutputBytes = ChopOff(OutputBytes, lnBuffer.Length)
                SendData2Clients(stFile(intCount), mdlStructures.MessageCodes.SCRIP_DASHBOARD_REQ, SocketID)
                intCount += 1
            Loop
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Scrip Dashboard Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Bundles the three handler arguments so a request can travel as the single Object a
    ''' parameterized thread start accepts. Being a structure, it is boxed separately on each Start.
    ''' Each thread therefore gets its own copy of SocketID and Msgcd, but all copies point at the
    ''' same byte array.
    ''' </summary>
    Public Structure StDataReceived
        Dim Bytes2Process() As Byte
        Dim SocketID As Integer
        Dim Msgcd As mdlStructures.MessageCodes
    End Structure
    Public Sub ProcessScripDashboardDetailsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim st_clientReq As New clsDashBoardStructures.ClientDetails
        Dim oFuncResp As New mdlStructure.FuncResponse
        Try
            Dim st_DataRecd As StDataReceived
            st_DataRecd.Bytes2Process = Bytes2Process
            st_DataRecd.SocketID = SocketID
            st_DataRecd.Msgcd = MsgCd

            Dim st_DataReq As New clsDashBoardStructures.DataReqStruct
            st_DataReq = DirectCast(Bytes2Struct(Bytes2Process, st_DataReq.GetType), clsDashBoardStructures.DataReqStruct)

            '' Get the data for the Combination chart
            Dim bHavingData As Boolean = False
            ' bHavingData is passed in but not read afterwards; any failed status is reported to
            ' the client.
            Dim oResp As mdlStructure.FuncResponse = g_oclsDashBoard.GetScripDashBoardChartdata(st_DataReq, bHavingData)
            If oResp.bStatus Then

                '' Get the DataTable
                Dim dt_Data As DataTable = DirectCast(oResp.oRetObject, DataTable)
                Dim st_RespData As New clsDashBoardStructures.stCDBDataResponse

                ' Initializing Pktcount i.e no of packets which is going to be sent to the 
                ' client and for each packet we are sending that packet no In Pktcount
                st_RespData.Pktcount = Math.Ceiling(dt_Data.Rows.Count / 100)

                '' Initializing Data Packet Array which is going to be sent to the client
                ReDim st_RespData.stRespData(99)

                ' Pktcount counts down from the number of 100-row chunks. With 250 rows it starts
                ' at 3: the packet after row 100 carries 2, the packet after row 200 carries 1,
                ' and the trailing packet with rows 200 to 249 carries 0. An empty table still
                ' sends one packet of default slots, carrying 0.
                For intRNo As Integer = 0 To dt_Data.Rows.Count - 1

                    '' Dividing the Symbol Wise data into chunks of 100 records
                    Dim intRowNo As Integer = intRNo Mod 100

                    ' The general dashboard record is reused here: ExchQty travels in
                    ' TotalClients, BrokerQty in AmtInWords and DayNo in ClientCode. The receiver
                    ' has to read these values under those field names.
                    With st_RespData.stRespData(intRowNo)
                        '' Assigning the Values to the RelevantColumns" in st_RespTurnOver.stRespData
                        .TotalClients = dt_Data.Rows(intRNo).Item("ExchQty")
                        .AmtInWords = dt_Data.Rows(intRNo).Item("BrokerQty")
                        .ClientCode = dt_Data.Rows(intRNo).Item("DayNo")
                    End With

                    '' For Every 100 rows we will Send the data to the Client
                    If (intRNo + 1) Mod 100 = 0 AndAlso intRNo <> dt_Data.Rows.Count - 1 Then

                        ' Decremented before the send, so the first full chunk already carries one
                        ' less than the chunk count.
                        st_RespData.Pktcount -= 1

                        '' Sending the Content Data to the Client
                        SendData2Clients(st_RespData, mdlStructures.MessageCodes.SCRIP_DASHBOARD_DETAILS_REQ, SocketID)

                        '' Re initializing the Data Packet Array which is going to be sent to the Client
                        ReDim st_RespData.stRespData(99)

                    End If
                Next
                '' Sending the Content Data to the Client
                st_RespData.Pktcount = 0
                ' A full chunk holding the last row is left to this packet, so exactly 200 rows
                ' give packets carrying 1 and 0.
                SendData2Clients(st_RespData, mdlStructures.MessageCodes.SCRIP_DASHBOARD_DETAILS_REQ, SocketID)
            Else
                ' The failure text goes back under this request's own code, not under INFORMATION
                ' as in the CEO board senders.
                SendErrorMsg(SocketID, oResp.Msg, mdlStructures.MessageCodes.SCRIP_DASHBOARD_DETAILS_REQ)
            End If

        Catch ex As Exception
            ' An exception is only logged, so the client gets no reply for this request.
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Process Dash Board CEOLoad Request
    ''' </summary>
    Private Sub ProcessDashBoardCEOLoadReq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        ' Starts six worker threads that each parse the same request and send one part of the CEO
        ' board, then returns without waiting for any of them. Packets from different threads can
        ' reach the client in any order relative to each other. The priorities set below affect
        ' scheduling only, not the order of delivery.
        Dim st_clientReq As New clsDashBoardStructures.ClientDetails
        Dim oFuncResp As New mdlStructure.FuncResponse
        Try
            Dim st_DataRecd As StDataReceived
            st_DataRecd.Bytes2Process = Bytes2Process
            st_DataRecd.SocketID = SocketID
            st_DataRecd.Msgcd = Msgcd
            '''Segment wise data
            Dim thBaseCapital As New Threading.Thread(AddressOf Send2Clients_BaseCapital)
            ' None of these threads sets IsBackground, so they are foreground threads and a query
            ' still running keeps the process alive until it finishes.
            Dim thSegWise As New Threading.Thread(AddressOf Send2Clients_SegWise)
            Dim thScripWise As New Threading.Thread(AddressOf Send2Clients_ScripWise)
            Dim thClientWise As New Threading.Thread(AddressOf Send2Clients_ClientWiseNew)
            Dim thLSRatio As New Threading.Thread(AddressOf Send2Clients_LSRatio)
            Dim thPrClRatio As New Threading.Thread(AddressOf Send2Clients_PrClRatio)
            thClientWise.Priority = Threading.ThreadPriority.Highest
            thScripWise.Priority = Threading.ThreadPriority.Normal
            thSegWise.Priority = Threading.ThreadPriority.Lowest
            thBaseCapital.Priority = Threading.ThreadPriority.Highest
            thLSRatio.Priority = Threading.ThreadPriority.Normal
            ' Each Start boxes its own copy of st_DataRecd, so later changes to the local
            ' structure would not reach a thread already started.
            thClientWise.Start(st_DataRecd)
            thSegWise.Start(st_DataRecd)
            thScripWise.Start(st_DataRecd)
            thBaseCapital.Start(st_DataRecd)
            thLSRatio.Start(st_DataRecd)
            thPrClRatio.Start(st_DataRecd)

        Catch ex As Exception
            ' Only failures while creating or starting the threads land here. Errors inside a
            ' thread are caught and logged in that thread and never reach this handler or the
            ' client's error path.
            SendInfoMsg(SocketID, "Failed to retrieve data", Msgcd)
            st_clientReq = Nothing
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sends segment-level figures from the tables of GetDashBoardCEOLoadDataSegNew, chosen by
    ''' table name: Turnover, TurnoverOtherSeg, ActiveTraders and TotalMgn, each under its own
    ''' message code. Tables with any other name are skipped, and the packets follow the table order
    ''' of the DataSet.
    ''' </summary>
    Public Sub Send2Clients_SegWise(ByVal obj As Object)
        Try
            Dim st_DataRecd As StDataReceived = DirectCast(obj, StDataReceived)
            Dim Bytes2Process() As Byte = st_DataRecd.Bytes2Process
            Dim SocketID As Integer = st_DataRecd.SocketID
            Dim Msgcd As mdlStructures.MessageCodes = st_DataRecd.Msgcd
            Dim st_clientReq As New clsDashBoardStructures.ClientDetails
            Dim oFuncResp As New mdlStructure.FuncResponse
            Dim st_DataReq As New clsDashBoardStructures.DataReqStruct
            st_DataReq = DirectCast(Bytes2Struct(Bytes2Process, st_DataReq.GetType), clsDashBoardStructures.DataReqStruct)
            Dim bHavingData As Boolean
            ' On a failed status the client hears about it only if bHavingData comes back True;
            ' otherwise this part of the board stays silent.
            oFuncResp = g_oclsDashBoard.GetDashBoardCEOLoadDataSegNew(st_DataReq, bHavingData)

            If oFuncResp.bStatus Then
                '' Set the response Variables
                Dim oDS_Ret As DataSet = DirectCast(oFuncResp.oRetObject, DataSet)
                '' First Datatable is for Turnover in Segment wise

                For intDtNo As Integer = 0 To oDS_Ret.Tables.Count - 1
                    ' Every table reuses the same variable name, whatever it holds; the case below
                    ' decides how its columns are read.
                    Dim oDt_RetTurnOver As DataTable = oDS_Ret.Tables(intDtNo)
                    Select Case oDt_RetTurnOver.TableName
                        Case "Turnover"
                            '' Assigning the Values to the Structures 
                            '' To send the Data to the Client
                            '"F&O Tover"
                            Dim st_RespTurnOver As New clsDashBoardStructures.stCDBDataResponse
                            ' stRespData(99) gives 100 slots, and ReDim without Preserve throws
                            ' the sent chunk away. In the trailing packet, the slots past the last
                            ' row therefore hold default values rather than rows from the previous
                            ' chunk, and the receiver has to tell used slots from empty ones.
                            ReDim st_RespTurnOver.stRespData(99) '' Creating Segment wise Packet

                            '' Size of the st_RespTurnOver.stRespData is 100 
                            '' That means it can have only 100 Scrip wise records
                            '' so there are chances of having more than 100 records for a particular column
                            '' Solution for this If there are more than 100 records, we will divide them as a chunks of 100 records 
                            '' And will send them to the Client 

                            '' Initializing Pktcount i.e no of packets which is going to be sent to the 
                            '' client and for each packet we are sending that packet no In Pktcount
                            st_RespTurnOver.Pktcount = Math.Ceiling(oDt_RetTurnOver.Rows.Count / 100)
                            ' Each row goes to slot row Mod 100, and a packet leaves after every
                            ' hundredth row. Rows 0 to 99 fill the first packet, and row 100
                            ' starts the next one again at slot 0.
                            For intRNo As Integer = 0 To oDt_RetTurnOver.Rows.Count - 1

                                '' Dividing the Symbol Wise data into chunks of 100 records
                                '' In each chunk we are calculating the Columns(Turnover,TotalTrades,ActiveClients,Long,Short,M2M etc.)
                                Dim intRowNo As Integer = intRNo Mod 100

                                With st_RespTurnOver.stRespData(intRowNo)
                                    '' Assigning the Values to the RelevantColumns" in st_RespTurnOver.stRespData
                                    .Segment = oDt_RetTurnOver.Rows(intRNo).Item("Segment").ToString
                                    ' Money goes out as an integer count of hundredths. Math.Round
                                    ' without a mode rounds halves to even, so 0.125 becomes 12.5
                                    ' and then 12, not 13.
                                    .TurnOver = Math.Round(CDbl(oDt_RetTurnOver.Rows(intRNo).Item("TurnOver")) * 100)
                                    .TotalTrades = oDt_RetTurnOver.Rows(intRNo).Item("TotalTrades")
                                    .TotalClients = oDt_RetTurnOver.Rows(intRNo).Item("ActiveClients")
                                    .sngLong = oDt_RetTurnOver.Rows(intRNo).Item("Long")
                                    .sngShort = oDt_RetTurnOver.Rows(intRNo).Item("Short")
                                    .sngLong = oDt_RetTurnOver.Rows(intRNo).Item("Long")
                                    .M2M = Math.Round(CDbl(oDt_RetTurnOver.Rows(intRNo).Item("M2MCrore")) * 100)
                                    .sngPayInOut = Math.Round(CDbl(oDt_RetTurnOver.Rows(intRNo).Item("PayInOut")) * 100)
                                    ' CInt on the Client column also rounds halves to even and
                                    ' throws on DBNull. That exception ends this thread's loop
                                    ' through the catch below, so the later tables of the DataSet
                                    ' are not sent.
                                    .sngCLIPRO = CInt(oDt_RetTurnOver.Rows(intRNo).Item("Client"))
                                End With

                                '' For Every 100 rows we will Send the data to the Client
                                If (intRNo + 1) Mod 100 = 0 AndAlso intRNo <> oDt_RetTurnOver.Rows.Count - 1 Then

                                    ' Uses the same countdown as the other 100-row senders, so a
                                    ' full chunk carries the number of chunks still counted, and
                                    ' the final packet is forced to 0.
                                    st_RespTurnOver.Pktcount -= 1

                                    '' Sending the Content Data to the Client
                                    SendData2Clients(st_RespTurnOver, mdlStructures.MessageCodes.REFRESH_CEO_BOARD, SocketID)

                                    '' Re initializing the Data Packet Array which is going to be sent to the Client
                                    ReDim st_RespTurnOver.stRespData(99)

                                End If
                            Next

                            '' Sending the Content Data to the Client
                            st_RespTurnOver.Pktcount = 0
                            ' With an exact multiple of 100 rows, the last full chunk goes out
                            ' here with 0. An empty table sends just this packet with default slots.
                            SendData2Clients(st_RespTurnOver, mdlStructures.MessageCodes.REFRESH_CEO_BOARD, SocketID)

                            '====================================================================================================

                        Case "TurnoverOtherSeg"
                            '' Here Nx,BSX,Valuex,Ax,Tx,Z,etc. Segmant Turn over will br sent to the Client
                            '' Assigning the Values to the Structures 
                            '' To send the Data to the Client
                            '"MCX OTHERS Segment TurnOver"
                            Dim st_RespTurnOtherSeg As New clsDashBoardStructures.stCDBDataResponse
                            ' Turnover for the other segments goes under REFRESH_CEO_BOARD_ILX and
                            ' fills only Segment, TurnOver and TotalClients.
                            ReDim st_RespTurnOtherSeg.stRespData(99) '' Creating Segment wise Packet

                            '' Initializing Pktcount i.e no of packets which is going to be sent to the 
                            '' client and for each packet we are sending that packet no In Pktcount
                            st_RespTurnOtherSeg.Pktcount = Math.Ceiling(oDt_RetTurnOver.Rows.Count / 100)
                            For intRNo As Integer = 0 To oDt_RetTurnOver.Rows.Count - 1

                                '' Dividing the Symbol Wise data into chunks of 100 records
                                '' In each chunk we are calculating the Columns(Turnover,TotalTrades,ActiveClients,Long,Short,M2M etc.)
                                Dim intRowNo As Integer = intRNo Mod 100

                                With st_RespTurnOtherSeg.stRespData(intRowNo)
                                    '' Assigning the Values to the RelevantColumns" in st_RespTurnOver.stRespData
                                    .Segment = oDt_RetTurnOver.Rows(intRNo).Item("Segment").ToString
                                    .TurnOver = Math.Round(CDbl(oDt_RetTurnOver.Rows(intRNo).Item("TurnOver")) * 100)
                                    ' The TotalTrades column is carried in the TotalClients field
                                    ' here.
                                    .TotalClients = oDt_RetTurnOver.Rows(intRNo).Item("TotalTrades")

                                End With

                                '' For Every 100 rows we will Send the data to the Client
                                If (intRNo + 1) Mod 100 = 0 AndAlso intRNo <> oDt_RetTurnOver.Rows.Count - 1 Then

                                    st_RespTurnOtherSeg.Pktcount -= 1

                                    '' Sending the Content Data to the Client
                                    SendData2Clients(st_RespTurnOtherSeg, mdlStructures.MessageCodes.REFRESH_CEO_BOARD_ILX, SocketID)

                                    '' Re initializing the Data Packet Array which is going to be sent to the Client
                                    ReDim st_RespTurnOtherSeg.stRespData(99)

                                End If
                            Next

                            '' Sending the Content Data to the Client
                            st_RespTurnOtherSeg.Pktcount = 0
                            SendData2Clients(st_RespTurnOtherSeg, mdlStructures.MessageCodes.REFRESH_CEO_BOARD_ILX, SocketID)


                            '====================================================================================================

                        Case "ActiveTraders"
                            '' Here Active Traders count for Nx,BSEX,Valuex,Ax,Tx,Z,etc. Segments will be sent to the client
                            '"Active Clients"
                            Dim st_RtrsCnt As New clsDashBoardStructures.stCDBDataResponse
                            ReDim st_RtrsCnt.stRespData(99) '' Creating Segmentwise packet

                            '' Size of the st_RespTurnOver.stRespData is 100 
                            '' That means it can have only 100 Scrip wise records
                            '' so there are chances of having more than 100 records for a particular column
                            '' Solution for this If there are more than 100 records, we will divide them as a chunks of 100 records 
                            '' And will send them to the Client 

                            '' Initializing Pktcount i.e no of packets which is going to be sent to the 
                            '' client and for each packet we are sending that packet no In Pktcount
                            st_RtrsCnt.Pktcount = Math.Ceiling(oDt_RetTurnOver.Rows.Count / 100)

                            '' Will calculate the active traders of every Segment and will send to the client
                            For intRNo As Integer = 0 To oDt_RetTurnOver.Rows.Count - 1

                                '' Dividing the ActiveTraders data into chunks of 100 records
                                Dim intRowNo As Integer = intRNo Mod 100

                                ' Active-trader counts also come from the TotalTrades column and
                                ' travel in TotalClients; only Segment and TotalClients are set in
                                ' each slot.
                                With st_RtrsCnt.stRespData(intRowNo)
                                    .Segment = oDt_RetTurnOver.Rows(intRNo).Item("Segment").ToString
                                    .TotalClients = oDt_RetTurnOver.Rows(intRNo).Item("TotalTrades")
                                End With

                                If (intRNo + 1) Mod 100 = 0 AndAlso intRNo <> oDt_RetTurnOver.Rows.Count - 1 Then

                                    '' Decrement Pktcount Value by 1 for Every Packet
                                    st_RtrsCnt.Pktcount -= 1

                                    '' Sending the Content Data to the Client
                                    SendData2Clients(st_RtrsCnt, mdlStructures.MessageCodes.INTRA_ACTIVETRADER_COUNT, SocketID)

                                    '' Re initializing the Data Packet Array which is going to be sent to the Client
                                    ReDim st_RtrsCnt.stRespData(99)

                                End If

                            Next

                            '' Sending the Content Data to the Client
                            st_RtrsCnt.Pktcount = 0
                            SendData2Clients(st_RtrsCnt, mdlStructures.MessageCodes.INTRA_ACTIVETRADER_COUNT, SocketID)

                            '====================================================================================================

                        Case "TotalMgn"
                            '' Margin For deposit(Span, Exposure, deposit_Span, deposit_exposure ) will send TotalMgn to the client
                            '"TotalMgn"
                            ' to send Total Margin to the client
                            Dim st_TotalMgn As New clsDashBoardStructures.stCDBData
                            ' Only the first row is read, so this table needs at least one row. An
                            ' empty table throws, and the remaining tables of the DataSet are then
                            ' not sent.
                            With st_TotalMgn
                                ' A DBNull in any of these five columns makes CDbl throw, with the
                                ' same result. BasePerc is scaled like the money fields, so 12.5
                                ' goes out as 1250.
                                .SPANMgn = Math.Round(CDbl(oDt_RetTurnOver.Rows(0).Item("SpanMgn")) * 100)
                                .ExposureMgn = Math.Round(CDbl(oDt_RetTurnOver.Rows(0).Item("ExposureMgn")) * 100)
                                .InitSPANMgn = Math.Round(CDbl(oDt_RetTurnOver.Rows(0).Item("initSpanMgn")) * 100)
                                .InitExposureMgn = Math.Round(CDbl(oDt_RetTurnOver.Rows(0).Item("initExpMgn")) * 100)
                                .BasePerc = Math.Round(CDbl(oDt_RetTurnOver.Rows(0).Item("BASEPERC")) * 100)
                                ' Only AmtInWords is checked for null; a null there leaves Name at
                                ' its default instead of failing.
                                If Not IsDBNull(oDt_RetTurnOver.Rows(0).Item("AmtInWords")) Then
                                    .Name = oDt_RetTurnOver.Rows(0).Item("AmtInWords")
                                End If
                            End With

                            ' Sent once as a single stCDBData, with no packet count or end marker.
                            SendData2Clients(st_TotalMgn, mdlStructures.MessageCodes.SEG_WISE_TOTAL_MGN, SocketID)

                            '====================================================================================================


                    End Select
                Next
            Else
                If bHavingData Then
                    SendInfoMsg(SocketID, oFuncResp.Msg, mdlStructures.MessageCodes.INFORMATION)
                End If
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try


    End Sub
    ''' <summary>
    ''' Sends scrip-level tables from GetDashBoardCEOLoadDataScripNew: TopScrip, TopMgnScripWise,
    ''' MktPosition and PositionLot. StrValue1 picks the message code for TopScrip and which column
    ''' of PositionLot is sent.
    ''' </summary>
    Public Sub Send2Clients_ScripWise(ByVal obj As Object)
        Try
            Dim st_DataRecd As StDataReceived = DirectCast(obj, StDataReceived)
            Dim Bytes2Process() As Byte = st_DataRecd.Bytes2Process
            Dim SocketID As Integer = st_DataRecd.SocketID
            Dim Msgcd As mdlStructures.MessageCodes = st_DataRecd.Msgcd
            Dim st_clientReq As New clsDashBoardStructures.ClientDetails
            Dim oFuncResp As New mdlStructure.FuncResponse
            Dim st_DataReq As New clsDashBoardStructures.DataReqStruct
            st_DataReq = DirectCast(Bytes2Struct(Bytes2Process, st_DataReq.GetType), clsDashBoardStructures.DataReqStruct)
            Dim bHavingData As Boolean = False
            oFuncResp = g_oclsDashBoard.GetDashBoardCEOLoadDataScripNew(st_DataReq, bHavingData)

            If oFuncResp.bStatus Then
                '' Set the response Variables
                Dim oDS_Ret As DataSet = DirectCast(oFuncResp.oRetObject, DataSet)
                '' First Datatable is for Turnover in Segment wise

                For intDtNo As Integer = 0 To oDS_Ret.Tables.Count - 1
                    Dim oDt_RetTurnOver As DataTable = oDS_Ret.Tables(intDtNo)

                    ' Tables whose name matches no case are passed over without any packet.
                    Select Case oDt_RetTurnOver.TableName

                        '''SWB and its charts(SegmentWise the oDt_TopScrip and FL,FS,NL,NS,OCL,OCS,OPL,OPS,PL COmmodities details are sent to the client
                        Case "TopScrip"
                            ' To send the Top records of the client
                            ' db Postion db TopScrip
                            Dim st_TopScrip As New clsDashBoardStructures.stCDBDataResponse
                            ReDim st_TopScrip.stRespData(99)

                            ' Initializing Pktcount i.e no of packets which is going to be sent to the 
                            ' client and for each packet we are sending that packet no In Pktcount
                            st_TopScrip.Pktcount = Math.Ceiling(oDt_RetTurnOver.Rows.Count / 100)
                            For intRNo As Integer = 0 To oDt_RetTurnOver.Rows.Count - 1
                                '' Dividing the Symbol Wise data into chunks of 100 records
                                '' In each chunk we are calculating the Columns(Turnover,TotalTrades,ActiveClients,Long,Short,M2M etc.)
                                Dim intRowNo As Integer = intRNo Mod 100

                                With st_TopScrip.stRespData(intRowNo)
                                    ' CStr on ScripName and the assignment from AmtInWords both
                                    ' throw on DBNull. One null ends the loop for this table and
                                    ' for all later tables.
                                    .Name = CStr(oDt_RetTurnOver.Rows(intRNo).Item("ScripName"))
                                    .TurnOver = Math.Round(CDbl(oDt_RetTurnOver.Rows(intRNo).Item("TurnOver")) * 100)
                                    .TotalClients = oDt_RetTurnOver.Rows(intRNo).Item("NoOfClients")
                                    .AmtInWords = oDt_RetTurnOver.Rows(intRNo).Item("AmtInWords")
                                End With

                                '' For Every 100 rows we will Send the data to the Client
                                If (intRNo + 1) Mod 100 = 0 AndAlso intRNo <> oDt_RetTurnOver.Rows.Count - 1 Then
                                    st_TopScrip.Pktcount -= 1

                                    ' "TB" sends under SCRIP_WISE_Turnover and "TD" under
                                    ' SCRIP_WISE_Turnover_TD. Any other value, including blank,
                                    ' sends under REFRESH_CEO_BOARD_SCRIP.
                                    Select Case st_DataReq.StrValue1.Trim()

                                        '' In the TurnOver
                                        Case "TB" : SendData2Clients(st_TopScrip, mdlStructures.MessageCodes.SCRIP_WISE_Turnover, SocketID)
                                        Case "TD" : SendData2Clients(st_TopScrip, mdlStructures.MessageCodes.SCRIP_WISE_Turnover_TD, SocketID)
                                        Case Else
                                            '' If not found Will send data to the Client Intially
                                            SendData2Clients(st_TopScrip, mdlStructures.MessageCodes.REFRESH_CEO_BOARD_SCRIP, SocketID)
                                    End Select
                                    '' Re initializing the Data Packet Array which is going to be sent to the Client
                                    ReDim st_TopScrip.stRespData(99)
                                End If
                            Next
                            '' Sending the Content Data to the Client
                            st_TopScrip.Pktcount = 0

                            ''''Sends data according to the selected choice
                            Select Case st_DataReq.StrValue1.Trim()

                                '' In the TurnOver
                                Case "TB" : SendData2Clients(st_TopScrip, mdlStructures.MessageCodes.SCRIP_WISE_Turnover, SocketID)
                                ' Must mirror the choice made for the full chunks above, or one
                                ' reply would be split across two message codes.
                                Case "TD" : SendData2Clients(st_TopScrip, mdlStructures.MessageCodes.SCRIP_WISE_Turnover_TD, SocketID)
                                Case Else
                                    '' If not found Will send data to the Client Intially
                                    SendData2Clients(st_TopScrip, mdlStructures.MessageCodes.REFRESH_CEO_BOARD_SCRIP, SocketID)
                            End Select

                            '====================================================================================================
                            ''' In M2M by clicking on M2m all the top ten Mtm scrips are sent to the Client
                            '' It will fill the Combo chart
                            'db  TopMgnScripWise
                        Case "TopMgnScripWise"
                            '"Scrip Wise Top M2M"
                            ' to send Top Mgn records to the Client 
                            Dim st_TopMgnScripWise As New clsDashBoardStructures.stCDBDataResponse
                            ReDim st_TopMgnScripWise.stRespData(99)

                            ' Initializing Pktcount i.e no of packets which is going to be sent to the 
                            ' client and for each packet we are sending that packet no In Pktcount
                            st_TopMgnScripWise.Pktcount = Math.Ceiling(oDt_RetTurnOver.Rows.Count / 100)

                            For intRNo As Integer = 0 To oDt_RetTurnOver.Rows.Count - 1
                                '' Dividing the Symbol Wise data into chunks of 100 records
                                '' In each chunk we are calculating the Columns(Turnover,TotalTrades,ActiveClients,Long,Short,M2M etc.)
                                Dim intRowNo As Integer = intRNo Mod 100

                                With st_TopMgnScripWise.stRespData(intRowNo)
                                    .Name = CStr(oDt_RetTurnOver.Rows(intRNo).Item("ScripName"))
                                    ' TotalMgn is sent in hundredths; NoOfClients goes out as
                                    ' stored.
                                    .TotalMgn = Math.Round(CDbl(oDt_RetTurnOver.Rows(intRNo).Item("TotalMgn")) * 100)
                                    .TotalClients = oDt_RetTurnOver.Rows(intRNo).Item("NoOfClients")
                                End With


                                '' For Every 100 rows we will Send the data to the Client
                                If (intRNo + 1) Mod 100 = 0 AndAlso intRNo <> oDt_RetTurnOver.Rows.Count - 1 Then
                                    st_TopMgnScripWise.Pktcount -= 1

                                    '' Sending the Content Data to the Client
                                    SendData2Clients(st_TopMgnScripWise, mdlStructures.MessageCodes.SCRIP_WISE_BOTTOM_CHART, SocketID)

                                    '' Re initializing the Data Packet Array which is going to be sent to the Client
                                    ReDim st_TopMgnScripWise.stRespData(99)
                                End If
                            Next

                            '' Sending the Content Data to the Client
                            st_TopMgnScripWise.Pktcount = 0
                            SendData2Clients(st_TopMgnScripWise, mdlStructures.MessageCodes.SCRIP_WISE_BOTTOM_CHART, SocketID)

                            '====================================================================================================

                            '' Here MktPosition Percentage values are sent to the Client
                            '''db MktPosition
                            '"Market Position"
                        Case "MktPosition"
                            'On clicking of any segment MCX/NX/BX/NLX/NCDEX" 
                            'for the Percentage of all the positions for respective segment

                            'to send Toatal Position records to the Client 
                            Dim st_TotPosn As New clsDashBoardStructures.stCDBDataResponse
                            ReDim st_TotPosn.stRespData(99)

                            ' Initializing Pktcount i.e no of packets which is going to be sent to the 
                            ' client and for each packet we are sending that packet no In Pktcount
                            st_TotPosn.Pktcount = Math.Ceiling(oDt_RetTurnOver.Rows.Count / 100)

                            For intRNo As Integer = 0 To oDt_RetTurnOver.Rows.Count - 1
                                '' Dividing the Symbol Wise data into chunks of 100 records
                                '' In each chunk we are calculating the Columns(Turnover,TotalTrades,ActiveClients,Long,Short,M2M etc.)
                                Dim intRowNo As Integer = intRNo Mod 100

                                With st_TotPosn.stRespData(intRowNo)
                                    .Name = CStr(oDt_RetTurnOver.Rows(intRNo).Item("Symbol")).Trim()
                                    ' Percent is sent as a Single as stored, not multiplied by 100
                                    ' like the money fields. Name is trimmed of padding.
                                    .Percent = CSng(oDt_RetTurnOver.Rows(intRNo).Item("Position"))
                                End With


                                '' For Every 100 rows we will Send the data to the Client
                                If (intRNo + 1) Mod 100 = 0 AndAlso intRNo <> oDt_RetTurnOver.Rows.Count - 1 Then
                                    st_TotPosn.Pktcount -= 1

                                    '' Sending the Content Data to the Client
                                    SendData2Clients(st_TotPosn, mdlStructures.MessageCodes.SCRIP_WISE_TOTAL_POSITION, SocketID)

                                    '' Re initializing the Data Packet Array which is going to be sent to the Client
                                    ReDim st_TotPosn.stRespData(99)
                                End If
                            Next

                            '' Sending the Content Data to the Client
                            st_TotPosn.Pktcount = 0
                            SendData2Clients(st_TotPosn, mdlStructures.MessageCodes.SCRIP_WISE_TOTAL_POSITION, SocketID)

                            '====================================================================================================

                            '''opl 
                            ''' Here OCS is Open Contract Sell(Sold it Initially but pending to Buy), OCL is Open contract Long(Bought it Initially but pending to Sell)
                            '''OPL is Open position Long(Bought it Initially but pending to Sell it), OPS is Open Position Short(Sold Initially but Pending to Buy it)
                            '' FL is Filled Long(Bought Completely), FS is Filled Short(Sold Completely), NL is Nil Long, NS is Nil Short(No positions are left)
                        Case "PositionLot"
                            ' StrValue1 picks one position column to send for every scrip. FS,
                            ' OCL, OCS, OPL, OPS, NL and NS each have their own message code. Any
                            ' other value, including blank, sends the FL column under
                            ' SCRIP_GRAPH_FILL_LONG. The rows are the same in every case; only the
                            ' column read changes.
                            Select Case st_DataReq.StrValue1.Trim()

                                '' FS-Filled Shorts(Sold all the commodities of this segment)
                                Case "FS"
                                    '''db PositionLot
                                    '"Commodity FS"

                                    Dim st_FS As New clsDashBoardStructures.stCDBDataResponse
                                    ReDim st_FS.stRespData(99)

                                    ' Initializing Pktcount i.e no of packets which is going to be sent to the 
                                    ' client and for each packet we are sending that packet no In Pktcount
                                    st_FS.Pktcount = Math.Ceiling(oDt_RetTurnOver.Rows.Count / 100)

                                    '' Total No of FS(FilledShorts) records are sent to the ClientM
                                    For intRNo As Integer = 0 To oDt_RetTurnOver.Rows.Count - 1

                                        '' Dividing the Symbolic data into chunks of 100 records
                                        '' In each chunk we are calculating the Columns(Turnover,TotalTrades,ActiveClients,Long,Short,M2M etc.)
                                        Dim intRowNo As Integer = intRNo Mod 100

                                        ' Name carries ScripCodeNse, and TotalClients carries the
                                        ' count from the chosen column.
                                        With st_FS.stRespData(intRowNo)
                                            .Name = oDt_RetTurnOver.Rows(intRNo).Item("ScripCodeNse").ToString
                                            .TotalClients = oDt_RetTurnOver.Rows(intRNo).Item("FS")
                                        End With


                                        '' For Every 100 rows we will Send the data to the Client
                                        If (intRNo + 1) Mod 100 = 0 AndAlso intRNo <> oDt_RetTurnOver.Rows.Count - 1 Then
                                            st_FS.Pktcount -= 1

                                            SendData2Clients(st_FS, mdlStructures.MessageCodes.SCRIP_GRAPH_TOTAL_FS, SocketID)

                                            '' Re initializing the Data Packet Array which is going to be sent to the Client
                                            ReDim st_FS.stRespData(99)
                                        End If
                                    Next

                                    '' Sending the Content Data to the Client
                                    st_FS.Pktcount = 0
                                    SendData2Clients(st_FS, mdlStructures.MessageCodes.SCRIP_GRAPH_TOTAL_FS, SocketID)

                                    '====================================================================================================

                                    '' OCL- Open Contract Long(Bought Initially, yet to be Sell)
                                Case "OCL"
                                    '''db PositionLot
                                    '"Commodity OCL"
                                    Dim st_OCL As New clsDashBoardStructures.stCDBDataResponse
                                    ReDim st_OCL.stRespData(99)

                                    '' Initializing Pktcount i.e no of packets which is going to be sent to the 
                                    '' client and for each packet we are sending that packet no In Pktcount
                                    st_OCL.Pktcount = Math.Ceiling(oDt_RetTurnOver.Rows.Count / 100)
                                    '' Total No of OCL(Open Contract Long) records are sent to the Client
                                    For intRNo As Integer = 0 To oDt_RetTurnOver.Rows.Count - 1

                                        ' Dividing the Symbolic Data into chunks of 100 records
                                        '' In each chunk we are calculating the Columns(Turnover,TotalTrades,ActiveClients,Long,Short,M2M etc.)
                                        Dim intRowNo As Integer = intRNo Mod 100

                                        With st_OCL.stRespData(intRowNo)
                                            .Name = oDt_RetTurnOver.Rows(intRNo).Item("ScripCodeNse").ToString
                                            .TotalClients = oDt_RetTurnOver.Rows(intRNo).Item("OCL")
                                        End With


                                        '' For Every 100 rows we will Send the data to the Client
                                        If (intRNo + 1) Mod 100 = 0 AndAlso intRNo <> oDt_RetTurnOver.Rows.Count - 1 Then
                                            st_OCL.Pktcount -= 1
                                            SendData2Clients(st_OCL, mdlStructures.MessageCodes.SCRIP_GRAPH_TOTAL_OCL, SocketID)

                                            '' Re initializing the Data Packet Array which is going to be sent to the Client
                                            ReDim st_OCL.stRespData(99)
                                        End If
                                    Next

                                    '' Sending the Content Data to the Client
                                    st_OCL.Pktcount = 0
                                    SendData2Clients(st_OCL, mdlStructures.MessageCodes.SCRIP_GRAPH_TOTAL_OCL, SocketID)

                                    '====================================================================================================

                                    '' OCS- Open Contract Shorts(Sold initially, yet to be Buy)
                                Case "OCS"
                                    '''db PositionLot
                                    '"Commodity OCS"
                                    'OCS Send
                                    Dim st_OCS As New clsDashBoardStructures.stCDBDataResponse
                                    ReDim st_OCS.stRespData(99)

                                    '' Initializing Pktcount i.e no of packets which is going to be sent to the 
                                    '' client and for each packet we are sending that packet no In Pktcount
                                    st_OCS.Pktcount = Math.Ceiling(oDt_RetTurnOver.Rows.Count / 100)

                                    '' Total No of OCS(Open Contract Shorts) records are sent to the Client
                                    For intRNo As Integer = 0 To oDt_RetTurnOver.Rows.Count - 1

                                        ' Dividing the Symbolic Data into chunks of 100 records
                                        '' In each chunk we are calculating the Columns(Turnover,TotalTrades,ActiveClients,Long,Short,M2M etc.)
                                        Dim intRowNo As Integer = intRNo Mod 100

                                        With st_OCS.stRespData(intRowNo)
                                            .Name = oDt_RetTurnOver.Rows(intRNo).Item("ScripCodeNse").ToString
                                            .TotalClients = oDt_RetTurnOver.Rows(intRNo).Item("OCS")
                                        End With

                                        '' For Every 100 rows we will Send the data to the Client
                                        If (intRNo + 1) Mod 100 = 0 AndAlso intRNo <> oDt_RetTurnOver.Rows.Count - 1 Then
                                            st_OCS.Pktcount -= 1
                                            SendData2Clients(st_OCS, mdlStructures.MessageCodes.SCRIP_GRAPH_TOTAL_OCS, SocketID)

                                            '' Re initializing the Data Packet Array which is going to be sent to the Client
                                            ReDim st_OCS.stRespData(99)
                                        End If
                                    Next

                                    '' Sending the Content Data to the Client
                                    st_OCS.Pktcount = 0
                                    SendData2Clients(st_OCS, mdlStructures.MessageCodes.SCRIP_GRAPH_TOTAL_OCS, SocketID)

                                    '====================================================================================================

                                    '' OPL- Open Position Long, Same like OCL
                                Case "OPL"
                                    '''db PositionLot
                                    '"Commodity OPL"
                                    Dim st_OPL As New clsDashBoardStructures.stCDBDataResponse
                                    ReDim st_OPL.stRespData(99)

                                    '' Initializing Pktcount i.e no of packets which is going to be sent to the 
                                    '' client and for each packet we are sending that packet no In Pktcount
                                    st_OPL.Pktcount = Math.Ceiling(oDt_RetTurnOver.Rows.Count / 100)

                                    '' Total No of OPL(Open Position Shorts) records are sent to the Client
                                    For intRNo As Integer = 0 To oDt_RetTurnOver.Rows.Count - 1

                                        ' Dividing the Symbolic Data into chunks of 100 records
                                        '' In each chunk we are calculating the Columns(Turnover,TotalTrades,ActiveClients,Long,Short,M2M etc.)
                                        Dim intRowNo As Integer = intRNo Mod 100

                                        With st_OPL.stRespData(intRowNo)
                                            .Name = oDt_RetTurnOver.Rows(intRNo).Item("ScripCodeNse").ToString
                                            .TotalClients = oDt_RetTurnOver.Rows(intRNo).Item("OPL")
                                        End With

                                        '' For Every 100 rows we will Send the data to the Client
                                        If (intRNo + 1) Mod 100 = 0 AndAlso intRNo <> oDt_RetTurnOver.Rows.Count - 1 Then
                                            st_OPL.Pktcount -= 1
                                            SendData2Clients(st_OPL, mdlStructures.MessageCodes.SCRIP_GRAPH_TOTAL_OPL, SocketID)

                                            '' Re initializing the Data Packet Array which is going to be sent to the Client
                                            ReDim st_OPL.stRespData(99)
                                        End If

                                    Next

                                    '' Sending the Content Data to the Client
                                    st_OPL.Pktcount = 0
                                    SendData2Clients(st_OPL, mdlStructures.MessageCodes.SCRIP_GRAPH_TOTAL_OPL, SocketID)

                                    '====================================================================================================

                                    '' OPS- Open Position Short, Same like OCS
                                Case "OPS"
                                    '''db PositionLot
                                    '"Commodity OPS"
                                    Dim st_OPS As New clsDashBoardStructures.stCDBDataResponse
                                    ReDim st_OPS.stRespData(99)

                                    '' Initializing Pktcount i.e no of packets which is going to be sent to the 
                                    '' client and for each packet we are sending that packet no In Pktcount
                                    st_OPS.Pktcount = Math.Ceiling(oDt_RetTurnOver.Rows.Count / 100)

                                    '' Total No of OCL(Open Position Shorts) records are sent to the Client
                                    For intRNo As Integer = 0 To oDt_RetTurnOver.Rows.Count - 1

                                        '' Dividing the Symbolic Data into chunks of 100 records
                                        '' In each chunk we are calculating the Columns(Turnover,TotalTrades,ActiveClients,Long,Short,M2M etc.)
                                        Dim intRowNo As Integer = intRNo Mod 100

                                        With st_OPS.stRespData(intRowNo)
                                            .Name = oDt_RetTurnOver.Rows(intRNo).Item("ScripCodeNse").ToString
                                            .TotalClients = oDt_RetTurnOver.Rows(intRNo).Item("OPS")
                                        End With

                                        '' For Every 100 rows we will Send the data to the Client
                                        If (intRNo + 1) Mod 100 = 0 AndAlso intRNo <> oDt_RetTurnOver.Rows.Count - 1 Then
                                            st_OPS.Pktcount -= 1
                                            SendData2Clients(st_OPS, mdlStructures.MessageCodes.SCRIP_GRAPH_TOTAL_OPS, SocketID)

                                            '' Re initializing the Data Packet Array which is going to be sent to the Client
                                            ReDim st_OPS.stRespData(99)
                                        End If

                                    Next

                                    '' Sending the Content Data to the Client
                                    st_OPS.Pktcount = 0
                                    SendData2Clients(st_OPS, mdlStructures.MessageCodes.SCRIP_GRAPH_TOTAL_OPS, SocketID)

                                    '====================================================================================================

                                    '' NL- Nil in long(It will be like unknown position yet)
                                Case "NL"
                                    '''db PositionLot
                                    '"Commodity NL"
                                    Dim st_NL As New clsDashBoardStructures.stCDBDataResponse
                                    ReDim st_NL.stRespData(99)

                                    '' Initializing Pktcount i.e no of packets which is going to be sent to the 
                                    '' client and for each packet we are sending that packet no In Pktcount
                                    st_NL.Pktcount = Math.Ceiling(oDt_RetTurnOver.Rows.Count / 100)

                                    '' Total No of NL(Nil Long) records are sent to the Client
                                    For intRNo As Integer = 0 To oDt_RetTurnOver.Rows.Count - 1

                                        ' Dividing the Symbolic Data into chunks of 100 records
                                        '' In each chunk we are calculating the Columns(Turnover,TotalTrades,ActiveClients,Long,Short,M2M etc.)
                                        Dim intRowNo As Integer = intRNo Mod 100

                                        With st_NL.stRespData(intRowNo)
                                            .Name = oDt_RetTurnOver.Rows(intRNo).Item("ScripCodeNse").ToString
                                            .TotalClients = oDt_RetTurnOver.Rows(intRNo).Item("NL")
                                        End With

                                        '' For Every 100 rows we will Send the data to the Client
                                        If (intRNo + 1) Mod 100 = 0 AndAlso intRNo <> oDt_RetTurnOver.Rows.Count - 1 Then
                                            st_NL.Pktcount -= 1
                                            SendData2Clients(st_NL, mdlStructures.MessageCodes.SCRIP_GRAPH_TOTAL_NL, SocketID)

                                            '' Re initializing the Data Packet Array which is going to be sent to the Client
                                            ReDim st_NL.stRespData(99)
                                        End If
                                    Next

                                    '' Sending the Content Data to the Client
                                    st_NL.Pktcount = 0
                                    SendData2Clients(st_NL, mdlStructures.MessageCodes.SCRIP_GRAPH_TOTAL_NL, SocketID)

                                    '====================================================================================================

                                    '' NS- Nil in Shorts(It will be like unknown position yet)
                                Case "NS"
                                    '''db PositionLot
                                    '"Commodity NS"
                                    Dim st_NS As New clsDashBoardStructures.stCDBDataResponse
                                    ReDim st_NS.stRespData(99)

                                    '' Initializing Pktcount i.e no of packets which is going to be sent to the 
                                    '' client and for each packet we are sending that packet no In Pktcount
                                    st_NS.Pktcount = Math.Ceiling(oDt_RetTurnOver.Rows.Count / 100)

                                    '' Total No of NS(Nil Shorts) records are sent to the Client
                                    For intRNo As Integer = 0 To oDt_RetTurnOver.Rows.Count - 1

                                        ' Dividing the Symbolic Data into chunks of 100 records
                                        '' In each chunk we are calculating the Columns(Turnover,TotalTrades,ActiveClients,Long,Short,M2M etc.)
                                        Dim intRowNo As Integer = intRNo Mod 100

                                        With st_NS.stRespData(intRowNo)
                                            .Name = oDt_RetTurnOver.Rows(intRNo).Item("ScripCodeNse").ToString
                                            .TotalClients = oDt_RetTurnOver.Rows(intRNo).Item("NS")
                                        End With

                                        '' For Every 100 rows we will Send the data to the Client
                                        If (intRNo + 1) Mod 100 = 0 AndAlso intRNo <> oDt_RetTurnOver.Rows.Count - 1 Then
                                            st_NS.Pktcount -= 1
                                            SendData2Clients(st_NS, mdlStructures.MessageCodes.SCRIP_GRAPH_TOTAL_NS, SocketID)

                                            '' Re initializing the Data Packet Array which is going to be sent to the Client
                                            ReDim st_NS.stRespData(99)
                                        End If
                                    Next

                                    '' Sending the Content Data to the Client
                                    st_NS.Pktcount = 0
                                    SendData2Clients(st_NS, mdlStructures.MessageCodes.SCRIP_GRAPH_TOTAL_NS, SocketID)

                                    '====================================================================================================


                                Case Else

                                    '' Filled Long-in this all commodities of this segment are bought completely
                                    '''db PositionLot
                                    '"Commodity FL"
                                    Dim st_FL As New clsDashBoardStructures.stCDBDataResponse
                                    ReDim st_FL.stRespData(99)

                                    '' Initializing Pktcount i.e no of packets which is going to be sent to the 
                                    '' client and for each packet we are sending that packet no In Pktcount
                                    st_FL.Pktcount = Math.Ceiling(oDt_RetTurnOver.Rows.Count / 100)

                                    '' Total No of FL(Filled Long) records are sent to the Client
                                    For intRNo As Integer = 0 To oDt_RetTurnOver.Rows.Count - 1

                                        ' Dividing the Symbolic Data into chunks of 100 records
                                        '' In each chunk we are calculating the Columns(Turnover,TotalTrades,ActiveClients,Long,Short,M2M etc.)
                                        Dim intRowNo As Integer = intRNo Mod 100

                                        With st_FL.stRespData(intRowNo)
                                            .Name = oDt_RetTurnOver.Rows(intRNo).Item("ScripCodeNse").ToString
                                            .TotalClients = oDt_RetTurnOver.Rows(intRNo).Item("FL")
                                        End With

                                        '' For Every 100 rows we will Send the data to the Client
                                        If (intRNo + 1) Mod 100 = 0 AndAlso intRNo <> oDt_RetTurnOver.Rows.Count - 1 Then
                                            st_FL.Pktcount -= 1
                                            SendData2Clients(st_FL, mdlStructures.MessageCodes.SCRIP_GRAPH_FILL_LONG, SocketID)

                                            '' Re initializing the Data Packet Array which is going to be sent to the Client
                                            ReDim st_FL.stRespData(99)
                                        End If
                                    Next

                                    '' Sending the Content Data to the Client
                                    st_FL.Pktcount = 0
                                    SendData2Clients(st_FL, mdlStructures.MessageCodes.SCRIP_GRAPH_FILL_LONG, SocketID)

                            End Select

                            '====================================================================================================


                    End Select
                Next
            Else
                If bHavingData Then
                    SendInfoMsg(SocketID, oFuncResp.Msg, mdlStructures.MessageCodes.INFORMATION)
                End If
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Runs three queries in turn and sends each result: top margin clients, top M2M profit and
    ''' loss, and branch or market maker M2M. A failed status in one stage does not stop the next
    ''' stage. An exception in any stage skips the stages after it.
    ''' </summary>
    Public Sub Send2Clients_ClientWiseNew(ByVal obj As Object)
        Try
            Dim st_DataRecd As StDataReceived = DirectCast(obj, StDataReceived)
            Dim Bytes2Process() As Byte = st_DataRecd.Bytes2Process
            Dim SocketID As Integer = st_DataRecd.SocketID
            Dim Msgcd As mdlStructures.MessageCodes = st_DataRecd.Msgcd
            Dim st_clientReq As New clsDashBoardStructures.ClientDetails
            Dim oFuncResp As New mdlStructure.FuncResponse
            Dim st_DataReq As New clsDashBoardStructures.DataReqStruct
            st_DataReq = DirectCast(Bytes2Struct(Bytes2Process, st_DataReq.GetType), clsDashBoardStructures.DataReqStruct)
            Dim bHavingData As Boolean = False
            ' bHavingData is set to False only before this first call; the later calls pass the
            ' same variable again.
            oFuncResp = g_oclsDashBoard.GetDashBoardCEOLoadDataClientNew1(st_DataReq, bHavingData)

            If oFuncResp.bStatus Then
                '' Set the response Variables
                Dim oDS_Ret As DataSet = DirectCast(oFuncResp.oRetObject, DataSet)
                '' First Datatable is for Turnover in Segment wise

                For intDtNo As Integer = 0 To oDS_Ret.Tables.Count - 1
                    Dim oDt_RetTurnOver As DataTable = oDS_Ret.Tables(intDtNo)
                    Select Case oDt_RetTurnOver.TableName

                        '' Both Client wise top Mtm and M2M Sends to the Client
                        Case "TopMgn"

                            '"Client Wise Top Mtm"
                            ' to send Top Mgn records to the Client 
                            Dim st_TopMgn As New clsDashBoardStructures.stCDBDataResponse
                            ReDim st_TopMgn.stRespData(99)

                            '' Initializing Pktcount i.e no of packets which is going to be sent to the 
                            '' client and for each packet we are sending that packet no In Pktcount
                            st_TopMgn.Pktcount = Math.Ceiling(oDt_RetTurnOver.Rows.Count / 100)

                            For intRNo As Integer = 0 To oDt_RetTurnOver.Rows.Count - 1
                                '' Dividing the Symbol Wise data into chunks of 100 records
                                '' In each chunk we are calculating the Columns(Turnover,TotalTrades,ActiveClients,Long,Short,M2M etc.)
                                Dim intRowNo As Integer = intRNo Mod 100

                                '' Assigning TopMgn values 
                                With st_TopMgn.stRespData(intRowNo)
                                    .ClientCode = CStr(oDt_RetTurnOver.Rows(intRNo).Item("Clientcode"))
                                    .TotalMgn = Math.Round(CDbl(oDt_RetTurnOver.Rows(intRNo).Item("TotalMgn")) * 100)
                                    .M2M = Math.Round(CDbl(oDt_RetTurnOver.Rows(intRNo).Item("M2M")) * 100)
                                End With


                                '' For Every 100 rows we will Send the data to the Client
                                If (intRNo + 1) Mod 100 = 0 AndAlso intRNo <> oDt_RetTurnOver.Rows.Count - 1 Then
                                    st_TopMgn.Pktcount -= 1

                                    ' "CU" sends under INTRA_TopTenMGN_CU and any other value
                                    ' under INTRA_TopTenMGN; the trailing packet below repeats the
                                    ' same choice.
                                    Select Case st_DataReq.StrValue1.Trim()
                                        Case "CU" : SendData2Clients(st_TopMgn, mdlStructures.MessageCodes.INTRA_TopTenMGN_CU, SocketID)
                                        Case Else : SendData2Clients(st_TopMgn, mdlStructures.MessageCodes.INTRA_TopTenMGN, SocketID)
                                    End Select

                                    '' Re initializing the Data Packet Array which is going to be sent to the Client
                                    ReDim st_TopMgn.stRespData(99)

                                End If
                            Next

                            '' Sending the Content Data to the Client
                            st_TopMgn.Pktcount = 0
                            Select Case st_DataReq.StrValue1.Trim()
                                Case "CU" : SendData2Clients(st_TopMgn, mdlStructures.MessageCodes.INTRA_TopTenMGN_CU, SocketID)
                                Case Else : SendData2Clients(st_TopMgn, mdlStructures.MessageCodes.INTRA_TopTenMGN, SocketID)
                            End Select

                            '====================================================================================================


                    End Select
                Next
            Else
                If bHavingData Then
                    SendInfoMsg(SocketID, oFuncResp.Msg, mdlStructures.MessageCodes.INFORMATION)
                End If
            End If

            ' Runs whether or not the first query succeeded.
            oFuncResp = g_oclsDashBoard.GetDashBoardCEOLoadDataClientNew2(st_DataReq, bHavingData)

            If oFuncResp.bStatus Then
                '' Set the response Variables
                Dim oDS_Ret As DataSet = DirectCast(oFuncResp.oRetObject, DataSet)
                '' First Datatable is for Turnover in Segment wise

                For intDtNo As Integer = 0 To oDS_Ret.Tables.Count - 1
                    Dim oDt_RetTurnOver As DataTable = oDS_Ret.Tables(intDtNo)
                    Select Case oDt_RetTurnOver.TableName

                        '' Total M2M profit By client, and it will be shown 
                        Case "TopM2M"
                            '"Top M2M Profit/Loss"

                            ' to send Top M2M Profit records to the Client
                            Dim st_TopM2MProfit As New clsDashBoardStructures.stCDBDataResponse
                            ReDim st_TopM2MProfit.stRespData(99)

                            '' Initializing Pktcount i.e no of packets which is going to be sent to the 
                            '' client and for each packet we are sending that packet no In Pktcount
                            st_TopM2MProfit.Pktcount = Math.Ceiling(oDt_RetTurnOver.Rows.Count / 50)

                            For intRNo As Integer = 0 To oDt_RetTurnOver.Rows.Count - 1
                                '' Dividing the Symbol Wise data into chunks of 50 records
                                '' In each chunk we are calculating the Columns(Turnover,TotalTrades,ActiveClients,Long,Short,M2M etc.)
                                Dim intRowNo As Integer = intRNo Mod 50

                                ' Each row holds a profit entry and a loss entry side by side:
                                ' ClientCode with M2M from Profit, and ClientCode2 with M2MLoss
                                ' from Loss. Both amounts are in hundredths and both codes are
                                ' trimmed.
                                With st_TopM2MProfit.stRespData(intRowNo)
                                    .ClientCode = CStr(oDt_RetTurnOver.Rows(intRNo).Item("ClientCode1")).Trim()

                                    .M2M = Math.Round(CDbl(oDt_RetTurnOver.Rows(intRNo).Item("Profit")) * 100)

                                    .ClientCode2 = CStr(oDt_RetTurnOver.Rows(intRNo).Item("ClientCode2")).Trim()

                                    .M2MLoss = Math.Round(CDbl(oDt_RetTurnOver.Rows(intRNo).Item("Loss")) * 100)
                                End With


                                '' For Every 50 rows we will Send the data to the Client
                                If (intRNo + 1) Mod 50 = 0 AndAlso intRNo <> oDt_RetTurnOver.Rows.Count - 1 Then
                                    st_TopM2MProfit.Pktcount -= 1

                                    SendData2Clients(st_TopM2MProfit, mdlStructures.MessageCodes.INTRA_TopTenM2M, SocketID)

                                    '' Re initializing the Data Packet Array which is going to be sent to the Client
                                    ReDim st_TopM2MProfit.stRespData(99)
                                End If
                            Next

                            '' Sending the Content Data to the Client
                            st_TopM2MProfit.Pktcount = 0
                            SendData2Clients(st_TopM2MProfit, mdlStructures.MessageCodes.INTRA_TopTenM2M, SocketID)

                            '====================================================================================================

                    End Select
                Next
            Else
                If bHavingData Then
                    SendInfoMsg(SocketID, oFuncResp.Msg, mdlStructures.MessageCodes.INFORMATION)
                End If
            End If

            oFuncResp = g_oclsDashBoard.GetDashBoardCEOLoadDataClientNew3(st_DataReq, bHavingData)

            If oFuncResp.bStatus Then
                '' Set the response Variables

                Dim oDS_Ret As DataSet = DirectCast(oFuncResp.oRetObject, DataSet)
                '' First Datatable is for Turnover in Segment wise

                For intDtNo As Integer = 0 To oDS_Ret.Tables.Count - 1
                    Dim oDt_RetTurnOver As DataTable = oDS_Ret.Tables(intDtNo)
                    Select Case oDt_RetTurnOver.TableName

                        '' Both Branch and MktMakers gets the data in this table
                        Case "M2MBrWise"

                            '"Branch Wise Top M2M"
                            ' to send Top M2M Profit records to the Client
                            Dim st_M2M As New clsDashBoardStructures.stCDBDataResponse
                            ReDim st_M2M.stRespData(99)

                            '' Initializing Pktcount i.e no of packets which is going to be sent to the 
                            '' client and for each packet we are sending that packet no In Pktcount
                            '' Only For Branch -Turnover1 and Turnover2
                            st_M2M.Pktcount = Math.Ceiling(oDt_RetTurnOver.Rows.Count / 100)

                            ' Columns are checked row by row with IndexOf, which returns -1 for a
                            ' missing column. A field whose column is absent keeps its default
                            ' value, so a table of either shape can go through the same loop.
                            For intRNo As Integer = 0 To oDt_RetTurnOver.Rows.Count - 1
                                '' Dividing the Symbol Wise data into chunks of 100 records
                                '' In each chunk we are calculating the Columns(Turnover,TotalTrades,ActiveClients,Long,Short,M2M etc.)
                                Dim intRowNo As Integer = intRNo Mod 100

                                '' Assigning M2Mbrwise structures
                                With st_M2M.stRespData(intRowNo)
                                    '' Only For MktMakers
                                    If Not oDt_RetTurnOver.Columns.IndexOf("BranchId1") = -1 _
                                    Then .Branchcode = CStr(oDt_RetTurnOver.Rows(intRNo).Item("BranchId1"))

                                    '' Only For MktMakers
                                    If Not oDt_RetTurnOver.Columns.IndexOf("BranchId2") = -1 _
                                    Then .ClientCode = CStr(oDt_RetTurnOver.Rows(intRNo).Item("BranchId2"))

                                    '' Only For MktMakers
                                    If Not oDt_RetTurnOver.Columns.IndexOf("Profit") = -1 _
                                    Then .M2M = Math.Round(CDbl(oDt_RetTurnOver.Rows(intRNo).Item("Profit")) * 100)

                                    '' Only For MktMakers
                                    If Not oDt_RetTurnOver.Columns.IndexOf("Loss") = -1 _
                                    Then .M2MLoss = Math.Round(CDbl(oDt_RetTurnOver.Rows(intRNo).Item("Loss")) * 100)

                                    '' Only For Branch
                                    If Not oDt_RetTurnOver.Columns.IndexOf("TurnOver1") = -1 _
                                    Then .TurnOver = Math.Round(CDbl(oDt_RetTurnOver.Rows(intRNo).Item("TurnOver1")) * 100)

                                    '' Only For Branch
                                    If Not oDt_RetTurnOver.Columns.IndexOf("TurnOver2") = -1 _
                                    Then .TurnOver2 = Math.Round(CDbl(oDt_RetTurnOver.Rows(intRNo).Item("TurnOver2")) * 100)

                                End With


                                '' For Every 100 rows we will Send the data to the Client
                                If (intRNo + 1) Mod 100 = 0 AndAlso intRNo <> oDt_RetTurnOver.Rows.Count - 1 Then
                                    st_M2M.Pktcount -= 1

                                    '' Here Branch M2m detail contains the turn over1 and Turn Over2
                                    '' Branch names and turn overs in turnover2 and turnover1
                                    '' The second i.e Market Makers contains the client data with loss
                                    '' Client code and M2M and ClientCode2 and M2MLoss
                                    '' iVal2- 0 for Branch and 1 for MarketMakers, As only 2 sub options are available here
                                    '''The sub branch option
                                    Select Case st_DataReq.iVal2
                                        ' iVal2 values other than 0 and 1 match no case, so no
                                        ' packet is sent at all, not even the trailing one.
                                        Case 0 : SendData2Clients(st_M2M, mdlStructures.MessageCodes.INTRA_M2M_BRANCHWISE, SocketID)
                                        Case 1 : SendData2Clients(st_M2M, mdlStructures.MessageCodes.INTRA_M2M_MKTMAKER, SocketID)
                                    End Select
                                    '' Re initializing the Data Packet Array which is going to be sent to the Client
                                    ReDim st_M2M.stRespData(99)

                                End If
                            Next

                            '' Sending the Content Data to the Client
                            st_M2M.Pktcount = 0
                            '''Sub Branch also
                            Select Case st_DataReq.iVal2
                                Case 0 : SendData2Clients(st_M2M, mdlStructures.MessageCodes.INTRA_M2M_BRANCHWISE, SocketID)
                                Case 1 : SendData2Clients(st_M2M, mdlStructures.MessageCodes.INTRA_M2M_MKTMAKER, SocketID)
                            End Select

                            '====================================================================================================

                    End Select
                Next
            Else
                If bHavingData Then
                    SendInfoMsg(SocketID, oFuncResp.Msg, mdlStructures.MessageCodes.INFORMATION)
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Sends the base capital for the segment in StrValue1 as one BaseCapital record under
    ''' BASE_CAP_REQ. A failed status always produces an info message, unlike the table-driven
    ''' senders, which check bHavingData.
    ''' </summary>
    Public Sub Send2Clients_BaseCapital(ByVal obj As Object)
        Try
            Dim st_DataRecd As StDataReceived = DirectCast(obj, StDataReceived)
            Dim Bytes2Process() As Byte = st_DataRecd.Bytes2Process
            Dim SocketID As Integer = st_DataRecd.SocketID
            Dim Msgcd As mdlStructures.MessageCodes = st_DataRecd.Msgcd
            Dim st_DataReq As New clsDashBoardStructures.DataReqStruct
            st_DataReq = DirectCast(Bytes2Struct(Bytes2Process, st_DataReq.GetType), clsDashBoardStructures.DataReqStruct)
            Dim StrVal1 As String = st_DataReq.StrValue1.Trim()
            Dim oFuncResp As mdlStructure.FuncResponse = g_oclsDashBoard.GetBaseCapNew(StrVal1)
            If oFuncResp.bStatus Then
                Dim dtBaseCap As New DataTable
                dtBaseCap = DirectCast(oFuncResp.oRetObject, DataTable)
                Dim stBaseCap As New clsDashBoardStructures.BaseCapital()
                ' Reads only the first row. An empty table or a DBNull value throws, which is
                ' logged and leaves the client without this figure.
                stBaseCap.BaseCapitalVal = CSng(dtBaseCap.Rows(0).Item("BaseCapital"))

                SendData2Clients(stBaseCap, mdlStructures.MessageCodes.BASE_CAP_REQ, SocketID)
            Else
                SendInfoMsg(SocketID, oFuncResp.Msg, mdlStructures.MessageCodes.INFORMATION)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sends the Long and Short values of the first row as Singles under LONGSHORTRATIO, not
    ''' scaled. An empty table throws and is only logged.
    ''' </summary>
    Public Sub Send2Clients_LSRatio(ByVal obj As Object)
        Try
            Dim st_DataRecd As StDataReceived = DirectCast(obj, StDataReceived)
            Dim Bytes2Process() As Byte = st_DataRecd.Bytes2Process
            Dim SocketID As Integer = st_DataRecd.SocketID
            Dim Msgcd As mdlStructures.MessageCodes = st_DataRecd.Msgcd
            Dim st_DataReq As New clsDashBoardStructures.DataReqStruct
            st_DataReq = DirectCast(Bytes2Struct(Bytes2Process, st_DataReq.GetType), clsDashBoardStructures.DataReqStruct)
            Dim StrVal1 As String = st_DataReq.StrValue1.Trim()
            Dim oFuncResp As mdlStructure.FuncResponse = g_oclsDashBoard.GetLongShortRatioNew(StrVal1)
            If oFuncResp.bStatus Then
                Dim dtLongShortRatio As New DataTable
                dtLongShortRatio = DirectCast(oFuncResp.oRetObject, DataTable)
                Dim stLongShortRatio As New clsDashBoardStructures.LongShortRatio()
                stLongShortRatio.sngLong = CSng(dtLongShortRatio.Rows(0).Item("Long"))
                stLongShortRatio.sngShort = CSng(dtLongShortRatio.Rows(0).Item("Short"))
                SendData2Clients(stLongShortRatio, mdlStructures.MessageCodes.LONGSHORTRATIO, SocketID)
            Else
                SendInfoMsg(SocketID, oFuncResp.Msg, mdlStructures.MessageCodes.INFORMATION)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sends the PROP and Client values of the first row as Singles under INTRA_PROP_CLIENT_REQ,
    ''' not scaled. An empty table throws and is only logged.
    ''' </summary>
    Public Sub Send2Clients_PrClRatio(ByVal obj As Object)
        Try
            Dim st_DataRecd As StDataReceived = DirectCast(obj, StDataReceived)
            Dim Bytes2Process() As Byte = st_DataRecd.Bytes2Process
            Dim SocketID As Integer = st_DataRecd.SocketID
            Dim Msgcd As mdlStructures.MessageCodes = st_DataRecd.Msgcd
            Dim st_DataReq As New clsDashBoardStructures.DataReqStruct
            st_DataReq = DirectCast(Bytes2Struct(Bytes2Process, st_DataReq.GetType), clsDashBoardStructures.DataReqStruct)
            Dim StrVal1 As String = st_DataReq.StrValue1.Trim()
            Dim oFuncResp As mdlStructure.FuncResponse = g_oclsDashBoard.GetProClientRatio(StrVal1)
            If oFuncResp.bStatus Then
                Dim dtProRatio As New DataTable
                dtProRatio = DirectCast(oFuncResp.oRetObject, DataTable)
                Dim stProRatio As New clsDashBoardStructures.ProClientRatio()
                stProRatio.sngPro = CSng(dtProRatio.Rows(0).Item("PROP"))
                stProRatio.sngClient = CSng(dtProRatio.Rows(0).Item("Client"))

                SendData2Clients(stProRatio, mdlStructures.MessageCodes.INTRA_PROP_CLIENT_REQ, SocketID)

            Else
                SendInfoMsg(SocketID, oFuncResp.Msg, mdlStructures.MessageCodes.INFORMATION)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Refreshes the segment turnover grid under REFRESH_CEO_BOARD, with the same 100-row countdown
    ''' as the load. A failed status sends nothing and an exception is only logged, so the client
    ''' gets no reply in either case.
    ''' </summary>
    Private Sub ProcessTurnOverRefreshReq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Try
            Dim st_DataReq As New clsDashBoardStructures.DataReqStruct
            st_DataReq = DirectCast(Bytes2Struct(Bytes2Process, st_DataReq.GetType), clsDashBoardStructures.DataReqStruct)
            Dim oFuncResp As mdlStructure.FuncResponse = g_oclsDashBoard.GetDashBoardCEORefreshNew(st_DataReq)

            If oFuncResp.bStatus Then

                '' Get the DataTable
                Dim dt_Data As New DataTable
                dt_Data = DirectCast(oFuncResp.oRetObject, DataTable)

                '' Initializing Data Packet Array which is going to be sent to the client
                Dim st_TurnOver As New clsDashBoardStructures.stCDBDataResponse
                ReDim st_TurnOver.stRespData(99)
                ' Initializing Pktcount i.e no of packets which is going to be sent to the 
                ' client and for each packet we are sending that packet no In Pktcount
                st_TurnOver.Pktcount = Math.Ceiling(dt_Data.Rows.Count / 100)

                For intRNo As Integer = 0 To dt_Data.Rows.Count - 1

                    '' Dividing the Symbol Wise data into chunks of 100 records
                    '' In each chunk we are calculating the Columns(Turnover,TotalTrades,ActiveClients,Long,Short,M2M etc.)
                    Dim intRowNo As Integer = intRNo Mod 100
                    With st_TurnOver.stRespData(intRowNo)
                        '' Assigning the Values to the RelevantColumns" in st_RespTurnOver.stRespData
                        .Segment = dt_Data.Rows(intRNo).Item("Segment").ToString
                        ' TurnOver, M2MCrore and PayInOut are sent as rounded hundredths. The
                        ' three words columns go as text, and DBNull becomes an empty string
                        ' through ToString.
                        .TurnOver = Math.Round(CDbl(dt_Data.Rows(intRNo).Item("TurnOver")) * 100)
                        .TotalTrades = dt_Data.Rows(intRNo).Item("TotalTrades")
                        .TotalClients = dt_Data.Rows(intRNo).Item("ActiveClients")
                        .sngLong = dt_Data.Rows(intRNo).Item("Long")
                        .sngShort = dt_Data.Rows(intRNo).Item("Short")
                        .sngLong = dt_Data.Rows(intRNo).Item("Long")
                        .M2M = Math.Round(CDbl(dt_Data.Rows(intRNo).Item("M2MCrore")) * 100)
                        .sngPayInOut = Math.Round(CDbl(dt_Data.Rows(intRNo).Item("PayInOut")) * 100)
                        .sngCLIPRO = CInt(dt_Data.Rows(intRNo).Item("Client"))
                        .TurnOverWords = dt_Data.Rows(intRNo).Item("TurnOverWords").ToString
                        .M2MWords = dt_Data.Rows(intRNo).Item("M2MWords").ToString
                        .PayInPayOutWords = dt_Data.Rows(intRNo).Item("PayInOutWords").ToString
                    End With
                    '' For Every 100 rows we will Send the data to the Client
                    If (intRNo + 1) Mod (100) = 0 AndAlso intRNo <> dt_Data.Rows.Count - 1 Then
                        st_TurnOver.Pktcount -= 1
                        '' Sending the Content Data to the Client
                        SendData2Clients(st_TurnOver, mdlStructures.MessageCodes.REFRESH_CEO_BOARD, SocketID)
                        '' Re initializing the Data Packet Array which is going to be sent to the Client
                        ReDim st_TurnOver.stRespData(99)
                    End If
                Next
                '' Sending the Content Data to the Client
                st_TurnOver.Pktcount = 0
                SendData2Clients(st_TurnOver, mdlStructures.MessageCodes.REFRESH_CEO_BOARD, SocketID)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sends the client's stock holdings in 100-record packets under INTRA_STOCKS_REQUEST. The end
    ''' of the series is marked by SendComplete 1, not by a packet count.
    ''' </summary>
    Private Sub ProcessStockDetailsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Try
            Dim st_clientReq As New clsDashBoardStructures.stClientRequest
            st_clientReq = DirectCast(Bytes2Struct(Bytes2Process, st_clientReq.GetType), clsDashBoardStructures.stClientRequest)
            Dim oFuncResp As mdlStructure.FuncResponse = g_oclsDashBoard.FetchStockDetails(st_clientReq.ClientCode)

            If oFuncResp.bStatus Then
                Dim StockDetails As New DataTable
                StockDetails = DirectCast(oFuncResp.oRetObject, DataTable)
                Dim st_StkDetRes As New clsDashBoardStructures.StockDetResponse
                ReDim st_StkDetRes.StkDetails(99)
                For intIndex As Integer = 0 To StockDetails.Rows.Count - 1

                    Dim Index As Integer = intIndex Mod 100
                    With st_StkDetRes.StkDetails(Index)
                        .ScripName = StockDetails.Rows(intIndex)("ScripName").ToString
                        .ScripID = StockDetails.Rows(intIndex)("SCode").ToString
                        .CultShr = StockDetails.Rows(intIndex)("CultShr")
                        .Gratis = StockDetails.Rows(intIndex)("Gratis")
                        .CorpAct = StockDetails.Rows(intIndex)("CorpAct")
                        .PayoutShort = StockDetails.Rows(intIndex)("PayOutShort")
                        .DPCalleren = StockDetails.Rows(intIndex)("DPCalleren")
                        .DPGlobe = StockDetails.Rows(intIndex)("DPGlobe")
                        .Category = StockDetails.Rows(intIndex)("AorZCat").ToString
                        ' LastRate is sent in hundredths; the share counts go as stored and throw
                        ' on DBNull.
                        .LastRate = Math.Round(CDbl(StockDetails.Rows(intIndex)("LastRate")) * 100)
                    End With
                    '' As Of Now Only Sending 100 Records
                    If (intIndex + 1) Mod 100 = 0 Then
                        '' if Not Last Record
                        If Not intIndex = StockDetails.Rows.Count - 1 Then
                            ' A full chunk that ends on the last row is held back for the final
                            ' packet. So 200 rows give exactly two packets, SendComplete 0 then 1,
                            ' with no empty trailer. An empty table sends one packet of default
                            ' slots with SendComplete 1.
                            st_StkDetRes.SendComplete = 0
                            SendData2Clients(st_StkDetRes, mdlStructures.MessageCodes.INTRA_STOCKS_REQUEST, SocketID)
                            ReDim st_StkDetRes.StkDetails(99)
                        End If
                    End If
                Next
                st_StkDetRes.SendComplete = 1
                SendData2Clients(st_StkDetRes, mdlStructures.MessageCodes.INTRA_STOCKS_REQUEST, SocketID)
            Else
                SendInfoMsg(SocketID, oFuncResp.Msg, mdlStructures.MessageCodes.INFORMATION)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendInfoMsg(SocketID, "Failed to Process Stock Details of the Client", Msgcd)
        End Try

    End Sub
    ''' <summary>
    ''' Sends one client's static details under INTRA_CLIENT_DETAILS_REQ. The response holds a
    ''' single slot and only row 0 is read. Failures are reported with SendRMMsg rather than
    ''' SendInfoMsg.
    ''' </summary>
    Private Sub ProcessClientDetailsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Dim st_ClDetails As New clsDashBoardStructures.ClientDetails
        Try
            Dim st_clientReq As New clsDashBoardStructures.stClientRequest
            st_clientReq = DirectCast(Bytes2Struct(Bytes2Process, st_clientReq.GetType), clsDashBoardStructures.stClientRequest)
            Dim oFuncResp As mdlStructure.FuncResponse = g_oclsDashBoard.FetchClientDetails(st_clientReq.ClientCode.Trim(), st_clientReq.LoginID.Trim())

            If oFuncResp.bStatus Then
                Dim ClientDetails As New DataTable
                ClientDetails = DirectCast(oFuncResp.oRetObject, DataTable)
                Dim st_ClDetRes As New clsDashBoardStructures.ClientDetResponse
                ReDim st_ClDetRes.ClDetails(0)
                For intIndex As Integer = 0 To ClientDetails.Rows.Count - 1

                    Dim Index As Integer = intIndex Mod 1
                    With st_ClDetRes.ClDetails(Index)
                        ' ToString turns DBNull into an empty string, so null columns arrive blank
                        ' instead of failing.
                        .BranchName = ClientDetails.Rows(0)("BranchId").ToString.Trim()
                        .ClientCode = ClientDetails.Rows(0)("ClientCode").ToString.Trim()
                        .ClientName = ClientDetails.Rows(0)("ClientName").ToString.Trim()
                        .Category = ClientDetails.Rows(0)("Category").ToString.Trim()
                        .ProductName = ClientDetails.Rows(0)("ProductName").ToString.Trim()
                        .DPId = ClientDetails.Rows(0)("DPId").ToString.Trim()
                        .POA = ClientDetails.Rows(0)("POA").ToString.Trim()
                        .LAS = ClientDetails.Rows(0)("LAS").ToString.Trim()
                        .PanNo = ClientDetails.Rows(0)("PanNo").ToString.Trim()
                        .EmailId = ClientDetails.Rows(0)("EmailId").ToString.Trim()
                        .RMName = ClientDetails.Rows(0)("RMName").ToString.Trim()
                        .RMCode = ClientDetails.Rows(0)("RMCode").ToString.Trim()
                        .MACode = ClientDetails.Rows(0)("MACode").ToString.Trim()
                        .MAName = ClientDetails.Rows(0)("MAName").ToString.Trim()
                    End With

                    '' As Of Now Only Sending 1 Records
                    If (intIndex + 1) Mod 100 = 0 Then
                        '' if Not Last Record
                        If Not intIndex = ClientDetails.Rows.Count - 1 Then
                            st_ClDetRes.SendComplete = 0
                            SendData2Clients(st_ClDetRes, mdlStructures.MessageCodes.INTRA_CLIENT_DETAILS_REQ, SocketID)
                            ReDim st_ClDetRes.ClDetails(0)
                        End If
                    End If
                Next
                ' An empty table skips the loop, and this packet then carries one default slot
                ' with SendComplete 1.
                st_ClDetRes.SendComplete = 1
                SendData2Clients(st_ClDetRes, mdlStructures.MessageCodes.INTRA_CLIENT_DETAILS_REQ, SocketID)

            Else
                SendRMMsg(SocketID, oFuncResp.Msg, mdlStructures.MessageCodes.INFORMATION)
            End If

        Catch ex As Exception
            st_ClDetails = Nothing
            ErrorLog(ex)
            SendRMMsg(SocketID, "Failed to Process Client Details Request ", Msgcd)
        End Try

    End Sub
    ''New DashBoard
    Public Sub ProcessDBClientRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        ' Declared before the Try so the catch can still send its Msg. If the exception comes
        ' before the data call, Msg is whatever a new FuncResponse holds. SendRMMsg then sends its
        ' default text if that is Nothing or empty.
        Dim oFuncResp As New mdlStructure.FuncResponse
        Try
            Dim st_clientReq As New clsDashBoardStructures.stClientRequest
            st_clientReq = DirectCast(Bytes2Struct(Bytes2Process, st_clientReq.GetType), clsDashBoardStructures.stClientRequest)
            '' sending the Reporting category userin Posn Request
            Dim ReportType As String = st_clientReq.Seg.Trim()
            oFuncResp = g_oBusLogic.getClientPositionCF(st_clientReq.ClientCode.Trim(), st_clientReq.LoginID.Trim(), ReportType, True)

            ' Logged on the server grid before the status is checked, so failed requests show
            ' there too.
            UpdateGrid(SocketID, "Cash FNO Posn Req For " & st_clientReq.ClientCode.Trim(), "", "", "")
            If oFuncResp.bStatus Then
                Dim st_ClientDetails As mdlStructures.stClientDetails = DirectCast(oFuncResp.oRetObject, mdlStructures.stClientDetails)
                Dim bDataObtained As Boolean = False
                Dim ds_CF As New mdlStructures.stClientPositionResponse
                ' Pktcnt starts at the number of 30-row packets and is decremented before each
                ' send, so the last packet carries 0. For example, 65 rows give 3: rows 0 to 29 go
                ' with 2, rows 30 to 59 with 1 and rows 60 to 64 with 0.
                Dim Pktcnt As Integer = Math.Ceiling((st_ClientDetails.dtClientData.Rows.Count / 30))
                ds_CF.Pktcount = Pktcnt
                ReDim ds_CF.stClientPosnRespData(29)
                ' LedgerBalance is set once and rides along in every packet, because ReDim only
                ' replaces the record array.
                ds_CF.LedgerBalance = st_ClientDetails.LedgerBal
                Dim dt_Client As DataTable = st_ClientDetails.dtClientData
                Dim Count As Integer = 0

                For Index As Integer = 0 To dt_Client.Rows.Count - 1

                    ' Count is the slot this row goes into. At slot 29 the row completes the
                    ' packet, which is sent at once, and the count restarts at 0 for the next row.
                    If Count = (30 - 1) Then
                        bDataObtained = False
                        Pktcnt -= 1
                        ds_CF.Pktcount = Pktcnt
                        ConvertDtSttoStru(ds_CF, dt_Client.Rows.Item(Index), Count, False)
                        If ReportType = "C" Then
                            SendData2Clients(ds_CF, mdlStructures.MessageCodes.DBClientLedger, SocketID)
                        ElseIf ReportType = "F" Then
                            SendData2Clients(ds_CF, mdlStructures.MessageCodes.DBClient, SocketID)
                        Else
                            SendData2Clients(ds_CF, mdlStructures.MessageCodes.DBClientLedger, SocketID)
                        End If
                        ReDim ds_CF.stClientPosnRespData(29)
                        Count = 0
                    Else
                        ' bDataObtained marks rows that sit in a packet not yet sent; every send
                        ' clears it.
                        bDataObtained = True
                        ConvertDtSttoStru(ds_CF, dt_Client.Rows.Item(Index), Count, False)
                        Count += 1
                    End If
                Next
                ' With an exact multiple of 30 rows nothing is waiting, so no extra packet
                ' follows. With no rows at all the client receives nothing, not even a packet
                ' carrying 0.
                If bDataObtained Then
                    Pktcnt -= 1
                    ds_CF.Pktcount = Pktcnt
                    If ReportType = "C" Then
                        SendData2Clients(ds_CF, mdlStructures.MessageCodes.DBClientLedger, SocketID)
                    ElseIf ReportType = "F" Then
                        SendData2Clients(ds_CF, mdlStructures.MessageCodes.DBClient, SocketID)
                    Else
                        SendData2Clients(ds_CF, mdlStructures.MessageCodes.DBClientLedger, SocketID)
                    End If
                End If
            Else
                SendRMMsg(SocketID, oFuncResp.Msg, Msgcd)
            End If


        Catch ex As Exception
            ErrorLog(ex)
            ' Msg here may come from a call that succeeded or may be unset; SendRMMsg substitutes
            ' its default text when it is empty.
            SendRMMsg(SocketID, oFuncResp.Msg, Msgcd)
        End Try

    End Sub
    ''Realtime CURR
    Public Sub ProcessRTCurrRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        ' Same 30-record paging as ProcessDBClientRequest, but slots are filled by
        ' ConvertDtSttoStruRTCurr. Packets go out only when Seg is "U"; any other value runs the
        ' query and sends nothing.
        Dim oFuncResp As New mdlStructure.FuncResponse
        Try
            Dim st_clientReq As New clsDashBoardStructures.stClientRequest
            st_clientReq = DirectCast(Bytes2Struct(Bytes2Process, st_clientReq.GetType), clsDashBoardStructures.stClientRequest)
            '' sending the Reporting category userin Posn Request
            Dim ReportType As String = st_clientReq.Seg.Trim()
            oFuncResp = g_oBusLogic.getRTCurr(st_clientReq.ClientCode.Trim(), st_clientReq.LoginID.Trim(), ReportType, True)

            UpdateGrid(SocketID, "Cash FNO Posn Req For " & st_clientReq.ClientCode.Trim(), "", "", "")
            If oFuncResp.bStatus Then
                Dim st_ClientDetails As mdlStructures.stClientDetails = DirectCast(oFuncResp.oRetObject, mdlStructures.stClientDetails)
                Dim bDataObtained As Boolean = False
                Dim ds_CF As New mdlStructures.stClientPositionResponse
                Dim Pktcnt As Integer = Math.Ceiling((st_ClientDetails.dtClientData.Rows.Count / 30))
                ds_CF.Pktcount = Pktcnt
                ReDim ds_CF.stClientPosnRespData(29)
                ds_CF.LedgerBalance = st_ClientDetails.LedgerBal
                Dim dt_Client As DataTable = st_ClientDetails.dtClientData
                Dim Count As Integer = 0

                For Index As Integer = 0 To dt_Client.Rows.Count - 1

                    If Count = (30 - 1) Then
                        bDataObtained = False
                        Pktcnt -= 1
                        ds_CF.Pktcount = Pktcnt
                        ConvertDtSttoStruRTCurr(ds_CF, dt_Client.Rows.Item(Index), Count, False)
                        If ReportType = "U" Then
                            SendData2Clients(ds_CF, mdlStructures.MessageCodes.INTRA_DASHBOARD_REALTIME_COMM_REQ, SocketID)
                        End If
                        ReDim ds_CF.stClientPosnRespData(29)
                        Count = 0
                    Else
                        bDataObtained = True
                        ConvertDtSttoStruRTCurr(ds_CF, dt_Client.Rows.Item(Index), Count, False)
                        Count += 1
                    End If
                Next
                If bDataObtained Then
                    Pktcnt -= 1
                    ds_CF.Pktcount = Pktcnt
                    If ReportType = "U" Then
                        SendData2Clients(ds_CF, mdlStructures.MessageCodes.INTRA_DASHBOARD_REALTIME_COMM_REQ, SocketID)
                    End If
                End If
            Else
                SendRMMsg(SocketID, oFuncResp.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendRMMsg(SocketID, oFuncResp.Msg, Msgcd)
        End Try

    End Sub
    ''realtime COMMD
    Public Sub ProcessRTCommRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        ' Same 30-record paging, filled by ConvertDtSttoStru. Packets go out only when Seg is "O";
        ' any other value runs the query and sends nothing.
        Dim oFuncResp As New mdlStructure.FuncResponse
        Try
            Dim st_clientReq As New clsDashBoardStructures.stClientRequest
            st_clientReq = DirectCast(Bytes2Struct(Bytes2Process, st_clientReq.GetType), clsDashBoardStructures.stClientRequest)
            '' sending the Reporting category userin Posn Request
            Dim ReportType As String = st_clientReq.Seg.Trim()
            oFuncResp = g_oBusLogic.getRTComm(st_clientReq.ClientCode.Trim(), st_clientReq.LoginID.Trim(), ReportType, True)

            UpdateGrid(SocketID, "Cash FNO Posn Req For " & st_clientReq.ClientCode.Trim(), "", "", "")
            If oFuncResp.bStatus Then
                Dim st_ClientDetails As mdlStructures.stClientDetails = DirectCast(oFuncResp.oRetObject, mdlStructures.stClientDetails)
                Dim bDataObtained As Boolean = False
                Dim ds_CF As New mdlStructures.stClientPositionResponse
                Dim Pktcnt As Integer = Math.Ceiling((st_ClientDetails.dtClientData.Rows.Count / 30))
                ds_CF.Pktcount = Pktcnt
                ReDim ds_CF.stClientPosnRespData(29)
                ds_CF.LedgerBalance = st_ClientDetails.LedgerBal
                Dim dt_Client As DataTable = st_ClientDetails.dtClientData
                Dim Count As Integer = 0

                For Index As Integer = 0 To dt_Client.Rows.Count - 1

                    If Count = (30 - 1) Then
                        bDataObtained = False
                        Pktcnt -= 1
                        ds_CF.Pktcount = Pktcnt
                        ConvertDtSttoStru(ds_CF, dt_Client.Rows.Item(Index), Count, False)
                        If ReportType = "O" Then
                            SendData2Clients(ds_CF, mdlStructures.MessageCodes.INTRA_DASHBOARD_REALTIME_REQ, SocketID)
                        End If
                        ReDim ds_CF.stClientPosnRespData(29)
                        Count = 0
                    Else
                        bDataObtained = True
                        ConvertDtSttoStru(ds_CF, dt_Client.Rows.Item(Index), Count, False)
                        Count += 1
                    End If
                Next
                If bDataObtained Then
                    Pktcnt -= 1
                    ds_CF.Pktcount = Pktcnt
                    If ReportType = "O" Then
                        SendData2Clients(ds_CF, mdlStructures.MessageCodes.INTRA_DASHBOARD_REALTIME_REQ, SocketID)
                    End If
                End If
            Else
                SendRMMsg(SocketID, oFuncResp.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendRMMsg(SocketID, oFuncResp.Msg, Msgcd)
        End Try

    End Sub
    ''' <summary>
    ''' Sends one summary record under INTRA_DASHBOARD_SUMMARY_REQ with SendComplete 1. Only row 0
    ''' is read. An empty table throws, and the catch sends the failure message under the request's
    ''' code.
    ''' </summary>
    Private Sub ProcessIntraSummaryRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Dim st_ClDetails As New clsDashBoardStructures.ClientDetails
        Dim oFuncResp As mdlStructure.FuncResponse
        Try
            Dim st_clientReq As New clsDashBoardStructures.stClientRequest
            st_clientReq = DirectCast(Bytes2Struct(Bytes2Process, st_clientReq.GetType), clsDashBoardStructures.stClientRequest)
            oFuncResp = g_oclsDashBoard.FetIntraSummaryReport(st_clientReq.ClientCode.Trim(), st_clientReq.LoginID.Trim())

            If oFuncResp.bStatus Then
                Dim dt_IntraSummary As New DataTable
                dt_IntraSummary = DirectCast(oFuncResp.oRetObject, DataTable)
                Dim st_ClDetRes As New clsDashBoardStructures.ClientIntraDetResponse
                ReDim st_ClDetRes.ClDetails(0)
                With st_ClDetRes.ClDetails(0)


                    ' Each amount falls back to 0 when the value is Nothing or DBNull and is
                    ' otherwise multiplied by 100, so 12.5 becomes 1250. A column missing from the
                    ' table is not covered by this check: the lookup itself throws.
                    If (IsNothing(dt_IntraSummary.Rows(0)("LedgerBal")) OrElse IsDBNull(dt_IntraSummary.Rows(0)("LedgerBal"))) Then
                        .LedBal = 0
                    Else
                        .LedBal = CDbl(dt_IntraSummary.Rows(0)("LedgerBal")) * 100
                    End If

                    If (IsNothing(dt_IntraSummary.Rows(0)("FNOPosition")) OrElse IsDBNull(dt_IntraSummary.Rows(0)("FNOPosition"))) Then
                        .FNOPos = 0
                    Else
                        .FNOPos = CDbl(dt_IntraSummary.Rows(0)("FNOPosition")) * 100
                    End If

                    If (IsNothing(dt_IntraSummary.Rows(0)("FNOMTM")) OrElse IsDBNull(dt_IntraSummary.Rows(0)("FNOMTM"))) Then
                        .FNOM2M = 0
                    Else
                        .FNOM2M = CDbl(dt_IntraSummary.Rows(0)("FNOMTM")) * 100
                    End If

                    If (IsNothing(dt_IntraSummary.Rows(0)("ShortSell")) OrElse IsDBNull(dt_IntraSummary.Rows(0)("ShortSell"))) Then
                        .ShortBal = 0
                    Else
                        .ShortBal = CDbl(dt_IntraSummary.Rows(0)("ShortSell")) * 100
                    End If

                    If (IsNothing(dt_IntraSummary.Rows(0)("GrossMargin")) OrElse IsDBNull(dt_IntraSummary.Rows(0)("GrossMargin"))) Then
                        .GrossMargin = 0
                    Else
                        .GrossMargin = CDbl(dt_IntraSummary.Rows(0)("GrossMargin")) * 100
                    End If

                    If (IsNothing(dt_IntraSummary.Rows(0)("ACat")) OrElse IsDBNull(dt_IntraSummary.Rows(0)("ACat"))) Then
                        .ACat = 0
                    Else
                        .ACat = CDbl(dt_IntraSummary.Rows(0)("ACat")) * 100
                    End If

                    If (IsNothing(dt_IntraSummary.Rows(0)("ACatAHC")) OrElse IsDBNull(dt_IntraSummary.Rows(0)("ACatAHC"))) Then
                        .ACatAHC = 0
                    Else
                        .ACatAHC = CDbl(dt_IntraSummary.Rows(0)("ACatAHC")) * 100
                    End If

                    If (IsNothing(dt_IntraSummary.Rows(0)("NetMargin")) OrElse IsDBNull(dt_IntraSummary.Rows(0)("NetMargin"))) Then
                        .NetMargin = 0
                    Else
                        .NetMargin = CDbl(dt_IntraSummary.Rows(0)("NetMargin")) * 100
                    End If

                    If (IsNothing(dt_IntraSummary.Rows(0)("ZCat")) OrElse IsDBNull(dt_IntraSummary.Rows(0)("ZCat"))) Then
                        .ZCat = 0
                    Else
                        .ZCat = CDbl(dt_IntraSummary.Rows(0)("ZCat")) * 100
                    End If

                    If (IsNothing(dt_IntraSummary.Rows(0)("VCat")) OrElse IsDBNull(dt_IntraSummary.Rows(0)("VCat"))) Then
                        .VCat = 0
                    Else
                        .VCat = CDbl(dt_IntraSummary.Rows(0)("VCat")) * 100
                    End If
                    If (IsNothing(dt_IntraSummary.Rows(0)("Released")) OrElse IsDBNull(dt_IntraSummary.Rows(0)("Released"))) Then
                        .Released = 0
                    Else
                        .Released = CDbl(dt_IntraSummary.Rows(0)("Released")) * 100
                    End If
                    If (IsNothing(dt_IntraSummary.Rows(0)("LiquidatedValue")) OrElse IsDBNull(dt_IntraSummary.Rows(0)("LiquidatedValue"))) Then
                        .LiquidateValue = 0
                    Else
                        .LiquidateValue = CDbl(dt_IntraSummary.Rows(0)("LiquidatedValue")) * 100
                    End If

                    If (IsNothing(dt_IntraSummary.Rows(0)("PerC")) OrElse IsDBNull(dt_IntraSummary.Rows(0)("PerC"))) Then
                        .PerC = 0
                    Else
                        .PerC = CDbl(dt_IntraSummary.Rows(0)("PerC")) * 100
                    End If
                    ' Text fields fall back to an empty string instead of 0.
                    If (IsNothing(dt_IntraSummary.Rows(0)("RiskType")) OrElse IsDBNull(dt_IntraSummary.Rows(0)("RiskType"))) Then
                        .RiskType = ""
                    Else
                        .RiskType = dt_IntraSummary.Rows(0)("RiskType").ToString
                    End If
                    If (IsNothing(dt_IntraSummary.Rows(0)("Lineage")) OrElse IsDBNull(dt_IntraSummary.Rows(0)("Lineage"))) Then
                        .Lineage = ""
                    Else
                        .Lineage = dt_IntraSummary.Rows(0)("Lineage").ToString
                    End If
                    st_ClDetRes.SendComplete = 1
                    SendData2Clients(st_ClDetRes, mdlStructures.MessageCodes.INTRA_DASHBOARD_SUMMARY_REQ, SocketID)

                    ReDim st_ClDetRes.ClDetails(0)

                End With
            Else
                SendInfoMsg(SocketID, oFuncResp.Msg, mdlStructures.MessageCodes.INFORMATION)
            End If
        Catch ex As Exception
            st_ClDetails = Nothing
            ErrorLog(ex)
            SendInfoMsg(SocketID, "Failed to Process IntraDay Summary Request ", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Sends a client's holdings in 30-record packets, ending with SendComplete 1. iReport 3 goes
    ''' under CLIENTDBBOD_RES, and 2, 4 and 5 under CLIENTDATA_RES. Any other value sends nothing,
    ''' not even the final packet.
    ''' </summary>
    Private Sub ProcessClientDataReq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Dim oFuncResp As mdlStructure.FuncResponse
        Dim st_ClientDetails As New clsDashBoardStructures.ClientDetails
        Try
            Dim st_clientReq As New clsDashBoardStructures.stClientRequest
            Dim str As String = String.Empty
            st_clientReq = DirectCast(Bytes2Struct(Bytes2Process, st_clientReq.GetType), clsDashBoardStructures.stClientRequest)
            oFuncResp = g_oclsDashBoard.getClientData(st_clientReq)
            If oFuncResp.bStatus Then
                Dim dtClientData As New DataTable
                Dim st_ClientDBBOD_Res As New clsDashBoardStructures.ClientDBBODResponse
                Dim st_clientData As mdlStructures.stClientDetails = DirectCast(oFuncResp.oRetObject, mdlStructures.stClientDetails)
                dtClientData = st_clientData.dtClientData
                ' A fresh array of 30 default slots; it is replaced after every full chunk sent.
                st_ClientDBBOD_Res.RealTimeClientData = New mdlStructures.stClientPosnData(29) {}
                For intIndex As Integer = 0 To dtClientData.Rows.Count - 1
                    Dim ind As Integer = intIndex Mod 30
                    With st_ClientDBBOD_Res.RealTimeClientData(ind)
                        .BSEScripCode = dtClientData.Rows.Item(intIndex).Item("ScripCode").ToString
                        .SymbolSeries = dtClientData.Rows.Item(intIndex).Item("SymbolSeries").ToString
                        ' The DP, BEN and COLL columns travel in BOD, BuyQty and SellQty, so the
                        ' receiver reads them under those field names.
                        .BOD = dtClientData.Rows.Item(intIndex).Item("DP")
                        .BuyQty = dtClientData.Rows.Item(intIndex).Item("BEN")
                        .SellQty = dtClientData.Rows.Item(intIndex).Item("COLL")
                        .Rate = dtClientData.Rows.Item(intIndex).Item("Rate")
                        ' Optional columns are looked up first. An absent AZCat becomes an empty
                        ' string, and other absent columns leave the slot's default value.
                        If Not dtClientData.Columns.IndexOf("AZCat") = -1 _
                        Then .AZCat = dtClientData.Rows.Item(intIndex).Item("AZCat").ToString() Else .AZCat = ""

                        If Not dtClientData.Columns.IndexOf("Haircut") = -1 _
                        Then .Haircut = dtClientData.Rows.Item(intIndex).Item("Haircut")

                        If Not dtClientData.Columns.IndexOf("TotalValue") = -1 _
                        Then .NetValue = dtClientData.Rows.Item(intIndex).Item("TotalValue")

                        If Not dtClientData.Columns.IndexOf("TotalValueAHC") = -1 _
                        Then .TotValAHC = dtClientData.Rows.Item(intIndex).Item("TotalValueAHC")

                        If Not dtClientData.Columns.IndexOf("IntraQty") = -1 _
                        Then .IntraQty = dtClientData.Rows.Item(intIndex).Item("IntraQty")

                        If Not dtClientData.Columns.IndexOf("NBFCQty") = -1 _
                        Then .NBFCQty = dtClientData.Rows.Item(intIndex).Item("NBFCQty")


                        ' Only NetQty is scaled to hundredths in this record; the other quantities
                        ' go as stored.
                        If Not dtClientData.Columns.IndexOf("NetQty") = -1 _
                        Then .NetQty = Math.Round(CDbl(dtClientData.Rows.Item(intIndex).Item("NetQty")) * 100)


                    End With


                    If (intIndex + 1) Mod (30) = 0 Then
                        ' As in the stock handler, a chunk that ends on the last row waits for the
                        ' final packet, so there is never an empty trailing packet.
                        If Not intIndex = dtClientData.Rows.Count - 1 Then
                            st_ClientDBBOD_Res.SendComplete = 0

                            Select Case st_clientReq.iReport
                                Case 2 ' HL
                                    str = "HL"
                                    SendData2Clients(st_ClientDBBOD_Res, mdlStructures.MessageCodes.CLIENTDATA_RES, SocketID)
                                Case 3 ' CO
                                    str = "CO"
                                    SendData2Clients(st_ClientDBBOD_Res, mdlStructures.MessageCodes.CLIENTDBBOD_RES, SocketID)
                                Case 4 ' BN
                                    str = "BN"
                                    SendData2Clients(st_ClientDBBOD_Res, mdlStructures.MessageCodes.CLIENTDATA_RES, SocketID)
                                Case 5 ' PL
                                    str = "PL"
                                    SendData2Clients(st_ClientDBBOD_Res, mdlStructures.MessageCodes.CLIENTDATA_RES, SocketID)
                            End Select

                            ReDim st_ClientDBBOD_Res.RealTimeClientData(29)
                        End If
                    End If
                Next
                st_ClientDBBOD_Res.SendComplete = 1
                ' Must mirror the codes chosen above so every packet of one reply shares a code.
                Select Case st_clientReq.iReport
                    Case 2 ' HL
                        str = "HL"
                        SendData2Clients(st_ClientDBBOD_Res, mdlStructures.MessageCodes.CLIENTDATA_RES, SocketID)
                    Case 3 ' CO
                        str = "CO"
                        SendData2Clients(st_ClientDBBOD_Res, mdlStructures.MessageCodes.CLIENTDBBOD_RES, SocketID)
                    Case 4 ' BN
                        str = "BN"
                        SendData2Clients(st_ClientDBBOD_Res, mdlStructures.MessageCodes.CLIENTDATA_RES, SocketID)
                    Case 5 ' PL
                        str = "PL"
                        SendData2Clients(st_ClientDBBOD_Res, mdlStructures.MessageCodes.CLIENTDATA_RES, SocketID)
                End Select
            Else
                SendRMMsg(SocketID, oFuncResp.Msg, mdlStructures.MessageCodes.INFORMATION)
            End If

        Catch ex As Exception
            st_ClientDetails = Nothing
            ErrorLog(ex)
            SendRMMsg(SocketID, "Failed to Process 'ProcessBytesResDashBoard'", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Sends a client's trades in 50-record packets under CLIENT_TradeBook_TRADES_REQ. Pktcount
    ''' counts down, and the final packet carries 0. With 120 rows it starts at 3: rows 0 to 49
    ''' carry 2, rows 50 to 99 carry 1 and rows 100 to 119 carry 0.
    ''' </summary>
    Public Sub ProcessClientTradesReq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Try
            Dim st_ClientReq As New clsDashBoardStructures.stClientRequest
            st_ClientReq = DirectCast(Bytes2Struct(Bytes2Process, st_ClientReq.GetType), clsDashBoardStructures.stClientRequest)
            Dim oFuncResp As mdlStructure.FuncResponse = g_oclsDashBoard.GetClientTrades(st_ClientReq.ClientCode.Trim(), st_ClientReq.LoginID.Trim())
            If oFuncResp.bStatus Then
                Dim dtTradingDet As New DataTable
                dtTradingDet = DirectCast(oFuncResp.oRetObject, DataTable)
                Dim st_ClientTrades As New mdlStructures.TradePositionRes
                ReDim st_ClientTrades.TradePos(49)
                st_ClientTrades.Pktcount = Math.Ceiling(dtTradingDet.Rows.Count / 50)
                For intIndex As Integer = 0 To dtTradingDet.Rows.Count - 1
                    Dim ind As Integer = intIndex Mod 50
                    With st_ClientTrades.TradePos(ind)
                        .Branchcode = dtTradingDet.Rows.Item(intIndex).Item("BranchId").ToString()
                        .ClientCode = dtTradingDet.Rows.Item(intIndex).Item("ClientCode").ToString()
                        .ScripCode = dtTradingDet.Rows.Item(intIndex).Item("ScripCode").ToString()
                        .ScripCodeNse = dtTradingDet.Rows.Item(intIndex).Item("ScripCodeNse").ToString()
                        .SymbolSeries = dtTradingDet.Rows.Item(intIndex).Item("SymbolSeries").ToString()
                        .Series = dtTradingDet.Rows.Item(intIndex).Item("Series").ToString
                        ' CShort and CLng throw on DBNull, so one null numeric field fails the
                        ' whole request with the trades error message. TradePrice goes out in
                        ' hundredths.
                        .Buysell = CShort(dtTradingDet.Rows.Item(intIndex).Item("Buysell"))
                        .TradedQty = CLng(dtTradingDet.Rows.Item(intIndex).Item("TradeQty"))
                        .TradePrice = Math.Round(CDbl(dtTradingDet.Rows.Item(intIndex).Item("TrdPrice")) * 100)
                        .OrderNo = CLng(dtTradingDet.Rows.Item(intIndex).Item("OrderNo"))
                        .Ordertime = SecondsFrom1980(CDate(dtTradingDet.Rows.Item(intIndex).Item("Ordertime")))
                        .TradeNo = CLng(dtTradingDet.Rows.Item(intIndex).Item("TradeNo"))
                        .TerminalID = CLng(dtTradingDet.Rows.Item(intIndex).Item("TerminalID"))
                    End With
                    If (intIndex + 1) Mod 50 = 0 Then
                        ' With exactly 100 rows, the second full chunk is left for the final
                        ' packet, so the client sees 1 then 0 and never an empty packet.
                        If Not intIndex = dtTradingDet.Rows.Count - 1 Then
                            st_ClientTrades.Pktcount -= 1
                            SendData2Clients(st_ClientTrades, mdlStructures.MessageCodes.CLIENT_TradeBook_TRADES_REQ, SocketID)
                            ReDim st_ClientTrades.TradePos(49)
                        End If
                    End If
                Next
                st_ClientTrades.Pktcount = 0
                SendData2Clients(st_ClientTrades, mdlStructures.MessageCodes.CLIENT_TradeBook_TRADES_REQ, SocketID)

            Else
                SendRMMsg(SocketID, oFuncResp.Msg, mdlStructures.MessageCodes.INFORMATION)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendRMMsg(SocketID, "Unable to Process client Trades Request", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Sends commodity trades in the same 50-record countdown, with the Exchange column carried in
    ''' ICEXOrderNo. Seg "U" sends under COMM_TradeBook_TRADES_REQ; any other value sends under
    ''' COMM_OpenPosion_TRADES_REQ.
    ''' </summary>
    Public Sub ProcessCommTradesReq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Try
            Dim st_clientReq As New clsDashBoardStructures.stClientRequest
            st_clientReq = DirectCast(Bytes2Struct(Bytes2Process, st_clientReq.GetType), clsDashBoardStructures.stClientRequest)
            Dim ReportType As String = st_clientReq.Seg.Trim()
            Dim oFuncResp As mdlStructure.FuncResponse = g_oclsDashBoard.GetCommTrades(st_clientReq.ClientCode.Trim(), st_clientReq.LoginID.Trim(), st_clientReq.Seg.Trim())
            If oFuncResp.bStatus Then
                Dim dtTradingDet As New DataTable
                dtTradingDet = DirectCast(oFuncResp.oRetObject, DataTable)
                Dim st_ClientTrades As New mdlStructures.TradePositionRes
                ReDim st_ClientTrades.TradePos(49)
                st_ClientTrades.Pktcount = Math.Ceiling(dtTradingDet.Rows.Count / 50)
                For intIndex As Integer = 0 To dtTradingDet.Rows.Count - 1
                    Dim ind As Integer = intIndex Mod 50
                    With st_ClientTrades.TradePos(ind)

                        .Branchcode = dtTradingDet.Rows.Item(intIndex).Item("BranchId").ToString()
                        .ClientCode = dtTradingDet.Rows.Item(intIndex).Item("ClientCode").ToString()
                        .ScripCode = dtTradingDet.Rows.Item(intIndex).Item("ScripCode").ToString()
                        .ScripCodeNse = dtTradingDet.Rows.Item(intIndex).Item("ScripCodeNse").ToString()
                        .SymbolSeries = dtTradingDet.Rows.Item(intIndex).Item("SymbolSeries").ToString()
                        .Series = dtTradingDet.Rows.Item(intIndex).Item("Series").ToString
                        .Buysell = CShort(dtTradingDet.Rows.Item(intIndex).Item("Buysell"))
                        .TradedQty = CLng(dtTradingDet.Rows.Item(intIndex).Item("TradeQty"))
                        .TradePrice = Math.Round(CDbl(dtTradingDet.Rows.Item(intIndex).Item("TrdPrice")) * 100)
                        .OrderNo = CLng(dtTradingDet.Rows.Item(intIndex).Item("OrderNo"))
                        .Ordertime = SecondsFrom1980(CDate(dtTradingDet.Rows.Item(intIndex).Item("Ordertime")))
                        .TradeNo = CLng(dtTradingDet.Rows.Item(intIndex).Item("TradeNo"))
                        .TerminalID = CLng(dtTradingDet.Rows.Item(intIndex).Item("TerminalID"))
                        .ICEXOrderNo = dtTradingDet.Rows.Item(intIndex).Item("Exchange").ToString
                    End With
                    If (intIndex + 1) Mod 50 = 0 Then
                        If Not intIndex = dtTradingDet.Rows.Count - 1 Then
                            st_ClientTrades.Pktcount -= 1
                            If ReportType = "U" Then
                                SendData2Clients(st_ClientTrades, mdlStructures.MessageCodes.COMM_TradeBook_TRADES_REQ, SocketID)
                            Else
                                SendData2Clients(st_ClientTrades, mdlStructures.MessageCodes.COMM_OpenPosion_TRADES_REQ, SocketID)
                            End If

                            ReDim st_ClientTrades.TradePos(49)
                        End If
                    End If
                Next
                st_ClientTrades.Pktcount = 0
                If ReportType = "U" Then
                    SendData2Clients(st_ClientTrades, mdlStructures.MessageCodes.COMM_TradeBook_TRADES_REQ, SocketID)
                Else
                    SendData2Clients(st_ClientTrades, mdlStructures.MessageCodes.COMM_OpenPosion_TRADES_REQ, SocketID)
                End If
            Else
                SendRMMsg(SocketID, oFuncResp.Msg, mdlStructures.MessageCodes.INFORMATION)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendRMMsg(SocketID, "Unable to Process client Trades Request", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Same paging as the commodity trade book, but packets go out only when Seg is "O"; other
    ''' values run the query and send nothing.
    ''' </summary>
    Public Sub ProcessTradesReq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Try
            Dim st_clientReq As New clsDashBoardStructures.stClientRequest
            st_clientReq = DirectCast(Bytes2Struct(Bytes2Process, st_clientReq.GetType), clsDashBoardStructures.stClientRequest)
            Dim ReportType As String = st_clientReq.Seg.Trim()
            Dim oFuncResp As mdlStructure.FuncResponse = g_oclsDashBoard.GetCommodityTrades(st_clientReq.ClientCode.Trim(), st_clientReq.LoginID.Trim(), st_clientReq.Seg.Trim())
            If oFuncResp.bStatus Then
                Dim dtTradingDet As New DataTable
                dtTradingDet = DirectCast(oFuncResp.oRetObject, DataTable)
                Dim st_ClientTrades As New mdlStructures.TradePositionRes
                ReDim st_ClientTrades.TradePos(49)
                st_ClientTrades.Pktcount = Math.Ceiling(dtTradingDet.Rows.Count / 50)
                For intIndex As Integer = 0 To dtTradingDet.Rows.Count - 1
                    Dim ind As Integer = intIndex Mod 50
                    With st_ClientTrades.TradePos(ind)
                        .Branchcode = dtTradingDet.Rows.Item(intIndex).Item("BranchId").ToString()
                        .ClientCode = dtTradingDet.Rows.Item(intIndex).Item("ClientCode").ToString()
                        .ScripCode = dtTradingDet.Rows.Item(intIndex).Item("ScripCode").ToString()
                        .ScripCodeNse = dtTradingDet.Rows.Item(intIndex).Item("ScripCodeNse").ToString()
                        .SymbolSeries = dtTradingDet.Rows.Item(intIndex).Item("SymbolSeries").ToString()
                        .Series = dtTradingDet.Rows.Item(intIndex).Item("Series").ToString
                        .Buysell = CShort(dtTradingDet.Rows.Item(intIndex).Item("Buysell"))
                        .TradedQty = CLng(dtTradingDet.Rows.Item(intIndex).Item("TradeQty"))
                        .TradePrice = Math.Round(CDbl(dtTradingDet.Rows.Item(intIndex).Item("TrdPrice")) * 100)
                        .OrderNo = CLng(dtTradingDet.Rows.Item(intIndex).Item("OrderNo"))
                        .Ordertime = SecondsFrom1980(CDate(dtTradingDet.Rows.Item(intIndex).Item("Ordertime")))
                        .TradeNo = CLng(dtTradingDet.Rows.Item(intIndex).Item("TradeNo"))
                        .TerminalID = CLng(dtTradingDet.Rows.Item(intIndex).Item("TerminalID"))
                        .ICEXOrderNo = dtTradingDet.Rows.Item(intIndex).Item("Exchange").ToString
                    End With
                    If (intIndex + 1) Mod 50 = 0 Then
                        If Not intIndex = dtTradingDet.Rows.Count - 1 Then
                            st_ClientTrades.Pktcount -= 1
                            If ReportType = "O" Then
                                SendData2Clients(st_ClientTrades, mdlStructures.MessageCodes.COMM_OpenPosion_TRADES_REQ, SocketID)
                            End If

                            ReDim st_ClientTrades.TradePos(49)
                        End If
                    End If
                Next
                st_ClientTrades.Pktcount = 0
                If ReportType = "O" Then
                    SendData2Clients(st_ClientTrades, mdlStructures.MessageCodes.COMM_OpenPosion_TRADES_REQ, SocketID)
                End If
            Else
                SendRMMsg(SocketID, oFuncResp.Msg, mdlStructures.MessageCodes.INFORMATION)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendRMMsg(SocketID, "Unable to Process client Trades Request", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Per-scrip margins reuse the trade record: TradePrice holds the SPAN margin and TradeNo the
    ''' exposure margin, both in hundredths, sent under CLIENT_MGN_DATA.
    ''' </summary>
    Public Sub ProcessClientMgnData(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Try
            Dim st_clientReq As New clsDashBoardStructures.stClientRequest
            st_clientReq = DirectCast(Bytes2Struct(Bytes2Process, st_clientReq.GetType), clsDashBoardStructures.stClientRequest)
            Dim oFuncResp As mdlStructure.FuncResponse = g_oclsDashBoard.GetClientMargin(st_clientReq.ClientCode.Trim())

            If oFuncResp.bStatus Then
                Dim dtClientMgn As New DataTable
                dtClientMgn = DirectCast(oFuncResp.oRetObject, DataTable)
                Dim st_ClientTrades As New mdlStructures.TradePositionRes
                ReDim st_ClientTrades.TradePos(49)
                st_ClientTrades.Pktcount = Math.Ceiling(dtClientMgn.Rows.Count / 50)
                For intIndex As Integer = 0 To dtClientMgn.Rows.Count - 1
                    Dim ind As Integer = intIndex Mod 50
                    With st_ClientTrades.TradePos(ind)
                        .ScripName = dtClientMgn.Rows.Item(intIndex).Item("ScripName").ToString()
                        .TradePrice = Math.Round(CDbl(dtClientMgn.Rows.Item(intIndex).Item("SpanMgn")) * 100)
                        .TradeNo = Math.Round(CDbl(dtClientMgn.Rows.Item(intIndex).Item("ExposureMgn")) * 100)
                    End With

                    ' As in the trade handlers, a full chunk holding the last row is left for the
                    ' final send, so exactly 100 rows give packets carrying 1 and 0.
                    If (intIndex + 1) Mod 50 = 0 AndAlso intIndex <> dtClientMgn.Rows.Count - 1 Then
                        st_ClientTrades.Pktcount -= 1
                        SendData2Clients(st_ClientTrades, mdlStructures.MessageCodes.CLIENT_MGN_DATA, SocketID)
                        ReDim st_ClientTrades.TradePos(49)
                    End If
                Next
                st_ClientTrades.Pktcount = 0
                SendData2Clients(st_ClientTrades, mdlStructures.MessageCodes.CLIENT_MGN_DATA, SocketID)
            Else
                SendRMMsg(SocketID, oFuncResp.Msg, mdlStructures.MessageCodes.INFORMATION)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendRMMsg(SocketID, "Unable to Process Margin Details", Msgcd)
        End Try
    End Sub
#Region "Error Handling Functions"
    ''' <summary>
    ''' Sends a message under RM_SHOW_MESSAGE. An empty Msg, or one that is Nothing, is replaced by
    ''' a fixed text, since Nothing compares equal to "" in Visual Basic. An MsgCd of 0 leaves the
    ''' message's own code unset; any other value is copied into it.
    ''' </summary>
    Private Sub SendRMMsg(ByVal SocketID As Integer, ByVal Msg As String, Optional ByVal MsgCd As mdlStructures.MessageCodes = 0)
        Try
            Dim msgEr As New mdlStructures.ErrorMessage
            If Not Msg = "" Then
                msgEr.ErrorMessage = Msg
            Else
                msgEr.ErrorMessage = "Unable to Process your Request."
            End If
            If Not MsgCd = 0 Then msgEr.MsgCd = MsgCd
            SendData2Clients(msgEr, mdlStructures.MessageCodes.RM_SHOW_MESSAGE, SocketID)
            ' Logged only after the send returns, so a failed send is logged through the catch
            ' instead.
            UpdateLogFile("Information Msg Sent to " & SocketID)
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

#End Region

End Module
