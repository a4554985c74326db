' Serves dashboard requests from clients. Each handler decodes the request bytes into a structure,
' fetches the data through g_oclsDashBoard or g_oBusLogic, and streams the result back to the
' requesting socket in fixed-size array packets. A CEO dashboard request is split across five
' worker threads; each parses the same bytes and sends its own tables under separate message
' codes, so their replies can reach the client interleaved in any order. List replies mark their
' last packet with a Pktcount that counts down to 0 or with a SendComplete flag of 1, and money
' amounts are multiplied by 100 before packing. Failures are written to the error log, and most
' handlers also send the client an info or RM message.
Imports ClassLibrary
Imports ClientServer
Imports xHawkEyeServer.mdlReq_xHawkEye
Imports xHawkEyeStructures.clsDashBoardStructures
Imports xHawkEyeStructures.mdlStructures
Imports System.Threading

Module mdlReq_DashBoard
    Private Delegate Sub dg_Send2Clients(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)

    ''' <summary>
    ''' Bundles the three request arguments into one value, because a thread started through
    ''' Thread.Start(Object) receives a single argument. Each Start call boxes its own copy of the
    ''' structure. The Bytes2Process array inside is shared by reference across all five workers,
    ''' and they only read it.
    ''' </summary>
    Structure StDataReceived
        Dim Bytes2Process As Byte()
        Dim SocketID As Integer
        Dim Msgcd As MessageCodes
    End Structure

   
    ''' <summary>
    ''' Dispatcher for dashboard message codes. It returns True when the code is one this module
    ''' handles and False otherwise, so the caller can fall through to another handler. Only
    ''' msgReqDashBCEO is dispatched here. The result is set to True before the Try, so a failure
    ''' while handling a recognised code still returns True, after it has been logged and reported.
    ''' </summary>
    Public Function ProcessBytesResDashBoard(ByVal BytesRes As Byte(), ByVal SocketID As Integer, ByVal Msgcd As MessageCodes) As Boolean
        ProcessBytesResDashBoard = True
        Try
            Select Case Msgcd
                Case MessageCodes.msgReqDashBCEO
                    Call ProcessDashBoardCEOLoadReq(BytesRes, SocketID, Msgcd)
                Case Else
                    Return False
            End Select
        Catch ex As Exception
            ErrorLog(ex)
            ' The error reply carries the original Msgcd along with the text, so it is tied to the
            ' request that failed.
            SendErrorMsg(SocketID, "Failed to Process 'ProcessBytesResDashBoard'", Msgcd)
        End Try
    End Function

    ''' <summary>
    ''' Fans one CEO dashboard request out to five threads and returns as soon as they are started,
    ''' without joining them. Each worker decodes the request, runs its own fetch and sends its own
    ''' packets, so this method never sees their results. The Catch only covers creating and
    ''' starting the threads. Failures inside a worker are handled in that worker.
    ''' </summary>
    Private Sub ProcessDashBoardCEOLoadReq(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)

        Dim stClientDet As New ClientDetails
        Dim FResp As New FuncResponse
        Dim StDataReceived As New StDataReceived
        Try
            StDataReceived.Bytes2Process = Bytes2Process
            StDataReceived.SocketID = SocketID
            StDataReceived.Msgcd = Msgcd

            ' The variable names do not follow the target methods: thHtoL runs
            ' Send2Clients_SegWise and thLtoH runs Send2Clients_ScripWise. Keep this in mind when
            ' changing priorities or start order.
            Dim thHtoL As New Threading.Thread(AddressOf Send2Clients_SegWise)
            Dim thLtoH As New Threading.Thread(AddressOf Send2Clients_ScripWise)
            Dim thClient As New Threading.Thread(AddressOf Send2Clients_ClientWise)
            Dim thBaseCapital As New Threading.Thread(AddressOf Send2Clients_BaseCapital)
            Dim thLongSortRatio As New Threading.Thread(AddressOf Send2Clients_LSRatio)

            ' Only the client-wise worker gets Highest priority. Priority is a scheduling hint to
            ' the operating system and does not order the sends, so packets from the other workers
            ' can still reach the socket before the client-wise ones.
            thClient.Priority = ThreadPriority.Highest : thLtoH.Priority = ThreadPriority.Normal : thHtoL.Priority = ThreadPriority.Normal : thBaseCapital.Priority = ThreadPriority.Normal : thLongSortRatio.Priority = ThreadPriority.Normal

            ' These are foreground threads, because IsBackground is left at its default. Each one
            ' keeps running to the end of its method even after this method and its caller have
            ' returned.
            thClient.Start(StDataReceived) : thHtoL.Start(StDataReceived) : thLtoH.Start(StDataReceived) : thBaseCapital.Start(StDataReceived) : thLongSortRatio.Start(StDataReceived)

        Catch ex As Exception
            ' This path is reached only if creating or starting a thread throws. Any worker
            ' already started keeps running and may still send data after this generic message.
            Call SendInfoMsg(SocketID, "Failed to retrieve data", Msgcd) : stClientDet = Nothing
            ErrorLog(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Worker for segment-level CEO figures. It fetches a DataSet through
    ''' GetDashBoardCEOLoadDataSeg and handles each table by its name. Turnover, TurnoverOtherSeg
    ''' and ActiveTraders go out as 100-row stCDBDataResponse streams, and TotalMgn goes out as a
    ''' single stCDBData. Tables with any other name are skipped. Exceptions are only logged, so the
    ''' client gets nothing from this worker when one occurs.
    ''' </summary>
    Public Sub Send2Clients_SegWise(ByVal obj As Object)
        Try
            ' The boxed StDataReceived is unboxed back to a structure. A different argument type
            ' throws InvalidCastException, which the Catch below only logs.
            Dim StDataReceived As StDataReceived = obj
            Dim BytesRes As Byte() = StDataReceived.Bytes2Process
            Dim SocketID As Integer = StDataReceived.SocketID
            Dim Msgcd As MessageCodes = StDataReceived.Msgcd

            Dim stClientDet As New ClientDetails
            Dim FResp As New FuncResponse
            Dim DataReq As New DataReqStruct
            ' Each worker decodes the shared request bytes itself, so each thread has its own
            ' DataReqStruct and no parsed state is shared between threads.
            DataReq = Bytes2Struct(BytesRes, DataReq.GetType)

            Dim bHtoL As Boolean
            ' bHtoL is handed to the fetch and is examined only when bStatus comes back False. It
            ' decides whether this worker reports FResp.Msg to the client.
            FResp = g_oclsDashBoard.GetDashBoardCEOLoadDataSeg(DataReq, bHtoL)

            ' On success oRetObject is treated as a DataSet. Tables are sent in the DataSet's
            ' order, one stream per table.
            If FResp.bStatus = True Then
                Dim objDs As DataSet = FResp.oRetObject
                For i As Integer = 0 To objDs.Tables.Count - 1
                    Dim dtTemp As DataTable = objDs.Tables(i)
                    Select Case dtTemp.TableName
                        Case "Turnover"
                            Dim structCEo As New stCDBDataResponse
                            ' ReDim (99) gives 100 slots, numbered 0 to 99. Rows fill them in
                            ' order, and any slot left unfilled in the final packet keeps its
                            ' default value.
                            ReDim structCEo.stRespData(99)
                            ' Pktcount counts down as full packets go out, and the last packet
                            ' always carries 0. With 250 rows it starts at 3, the two full packets
                            ' carry 2 and 1, and the 50-row tail carries 0. With exactly 200 rows
                            ' the first full packet carries 1 and the second is left for the last
                            ' send with 0. With no rows only that empty packet is sent.
                            structCEo.Pktcount = Math.Ceiling(dtTemp.Rows.Count / 100)
                            'Step1 : Reading First data from the datarow

                            For j As Integer = 0 To dtTemp.Rows.Count - 1
                                ' j Mod 100 returns to slot 0 on the row right after each flush,
                                ' which keeps the slot number aligned with the flush test below.
                                ' For example, row 150 lands in slot 50 of the second packet.
                                Dim index As Integer = j Mod 100

                                With structCEo.stRespData(index)
                                    .Segment = dtTemp.Rows(j).Item("Segment").ToString
                                    ' TurnOver is scaled by 100, so 1234.56 is packed as 123456.
                                    ' The TotalClients field is filled from the TotalTrades
                                    ' column.
                                    .TurnOver = CDbl(dtTemp.Rows(j).Item("TurnOver")) * 100
                                    .TotalClients = CType(dtTemp.Rows(j).Item("TotalTrades"), Int64)
                                End With
                                ' A full packet is sent here only if more rows follow. When the
                                ' 100th row of a block is also the table's last row, that packet
                                ' is left for the unconditional send after the loop.
                                If (j + 1) Mod 100 = 0 AndAlso j <> dtTemp.Rows.Count - 1 Then
                                    structCEo.Pktcount = structCEo.Pktcount - 1
                                    Call SendData2Clients(structCEo, MessageCodes.msgResDashBCEOTurnover, SocketID)
                                    ' Each send is followed by a fresh array, so a short final
                                    ' packet holds empty slots after its last row instead of
                                    ' leftover rows from the previous packet.
                                    ReDim structCEo.stRespData(99)
                                End If
                            Next
                            ' This send runs even when the table has no rows. In that case the
                            ' client receives exactly one packet, with Pktcount 0 and all slots
                            ' empty.
                            structCEo.Pktcount = 0
                            Call SendData2Clients(structCEo, MessageCodes.msgResDashBCEOTurnover, SocketID)

                        ' Same layout and countdown as Turnover. Only the message code differs,
                        ' msgResDashBCEOTurnoverOthSeg, so the client can keep the two turnover
                        ' streams apart.
                        Case "TurnoverOtherSeg"
                            Dim structCEo As New stCDBDataResponse
                            ReDim structCEo.stRespData(99)
                            structCEo.Pktcount = Math.Ceiling(dtTemp.Rows.Count / 100)
                            'Step1 : Reading First data from the datarow
                            For j As Integer = 0 To dtTemp.Rows.Count - 1
                                Dim index As Integer = j Mod 100

                                With structCEo.stRespData(index)
                                    .Segment = dtTemp.Rows(j).Item("Segment").ToString
                                    .TurnOver = CDbl(dtTemp.Rows(j).Item("TurnOver")) * 100
                                    .TotalClients = CType(dtTemp.Rows(j).Item("TotalTrades"), Int64)
                                End With
                                If (j + 1) Mod 100 = 0 AndAlso j <> dtTemp.Rows.Count - 1 Then
                                    structCEo.Pktcount = structCEo.Pktcount - 1
                                    Call SendData2Clients(structCEo, MessageCodes.msgResDashBCEOTurnoverOthSeg, SocketID)
                                    ReDim structCEo.stRespData(99)
                                End If
                            Next
                            structCEo.Pktcount = 0
                            Call SendData2Clients(structCEo, MessageCodes.msgResDashBCEOTurnoverOthSeg, SocketID)

                        ' Only Segment and TotalClients (from TotalTrades) are filled. TurnOver
                        ' stays at its default of zero in every slot of this stream.
                        Case "ActiveTraders"
                            Dim structCEo As New stCDBDataResponse
                            ReDim structCEo.stRespData(99)
                            structCEo.Pktcount = Math.Ceiling(dtTemp.Rows.Count / 100)
                            'Step1 : Reading First data from the datarow
                            For j As Integer = 0 To dtTemp.Rows.Count - 1
                                Dim index As Integer = j Mod 100

                                With structCEo.stRespData(index)
                                    .Segment = dtTemp.Rows(j).Item("Segment").ToString
                                    .TotalClients = CType(dtTemp.Rows(j).Item("TotalTrades"), Int64)
                                End With
                                If (j + 1) Mod 100 = 0 AndAlso j <> dtTemp.Rows.Count - 1 Then
                                    structCEo.Pktcount = structCEo.Pktcount - 1
                                    Call SendData2Clients(structCEo, MessageCodes.msgResDashBCEOActiveTraders, SocketID)
                                    ReDim structCEo.stRespData(99)
                                End If
                            Next
                            structCEo.Pktcount = 0
                            Call SendData2Clients(structCEo, MessageCodes.msgResDashBCEOActiveTraders, SocketID)

                        ' TotalMgn is read from the first row only. An empty table makes Rows(0)
                        ' throw, which aborts this worker and drops any tables still to come in
                        ' the DataSet, leaving only an error log entry.
                        Case "TotalMgn"
                            Dim structData As New stCDBData

                            ' Each of the four margin figures is scaled by 100. A DBNull in any of
                            ' these columns makes CDbl throw, and the whole worker stops.
                            structData.SPANMgn = CDbl(dtTemp.Rows(0).Item("SpanMgn")) * 100
                            structData.ExposureMgn = CDbl(dtTemp.Rows(0).Item("ExposureMgn")) * 100
                            structData.InitSPANMgn = CDbl(dtTemp.Rows(0).Item("initSpanMgn")) * 100
                            structData.InitExposureMgn = CDbl(dtTemp.Rows(0).Item("initExpMgn")) * 100

                            ' This is the only single-structure reply in this worker. It goes out
                            ' under msgResDashBCEOCTGNTrades rather than one of the turnover
                            ' codes.
                            Call SendData2Clients(structData, MessageCodes.msgResDashBCEOCTGNTrades, SocketID)
                    End Select

                Next
            Else
                ' A failed fetch is reported only when bHtoL is True after the call. Otherwise
                ' this worker fails silently, because the fetch message is not forwarded.
                If bHtoL = True Then
                    Call SendInfoMsg(SocketID, FResp.Msg)
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Worker for scrip-level CEO figures. It handles the TopScrip, TopMgnScripWise, MktPosition
    ''' and PositionLot tables, each as a 100-row stCDBDataResponse stream with a countdown
    ''' Pktcount. For TopScrip and PositionLot, the request's StrValue1 chooses the message code,
    ''' and for PositionLot it also chooses which count column is read. Unknown table names are
    ''' skipped, and exceptions are only logged.
    ''' </summary>
    Public Sub Send2Clients_ScripWise(ByVal obj As Object)
        Try
            Dim StDataReceived As StDataReceived = obj
            Dim BytesRes As Byte() = StDataReceived.Bytes2Process
            Dim SocketID As Integer = StDataReceived.SocketID
            Dim Msgcd As MessageCodes = StDataReceived.Msgcd

            Dim stClientDet As New ClientDetails
            Dim FResp As New FuncResponse
            Dim DataReq As New DataReqStruct
            DataReq = Bytes2Struct(BytesRes, DataReq.GetType)

            ' bHtoL starts False here, so it reads True afterwards only if the fetch itself sets
            ' it.
            Dim bHtoL As Boolean = False
            FResp = g_oclsDashBoard.GetDashBoardCEOLoadDataScrip(DataReq, bHtoL)

            If FResp.bStatus = True Then
                Dim objDs As DataSet = FResp.oRetObject
                For i As Integer = 0 To objDs.Tables.Count - 1
                    Dim dtTemp As DataTable = objDs.Tables(i)
                    Select Case dtTemp.TableName
                        Case "TopScrip"
                            Dim structCEo As New stCDBDataResponse
                            ReDim structCEo.stRespData(99)
                            structCEo.Pktcount = Math.Ceiling(dtTemp.Rows.Count / 100)
                            'Step1 : Reading First data from the datarow
                            For j As Integer = 0 To dtTemp.Rows.Count - 1
                                Dim index As Integer = j Mod 100
                                With structCEo.stRespData(index)
                                    .Name = CType(dtTemp.Rows(j).Item("ScripName"), String)
                                    ' A value of -1 in TurnOver or NoOfClients means the field is
                                    ' not filled, so it stays zero in the fresh array. For
                                    ' example, a row with TurnOver -1 and NoOfClients 12 is sent
                                    ' with TurnOver 0 and TotalClients 12.
                                    If CDbl(dtTemp.Rows(j).Item("TurnOver")) <> -1 Then .TurnOver = CDbl(dtTemp.Rows(j).Item("TurnOver")) * 100
                                    If CDbl(dtTemp.Rows(j).Item("NoOfClients")) <> -1 Then .TotalClients = CType(dtTemp.Rows(j).Item("NoOfClients"), Int64)
                                End With
                                If (j + 1) Mod 100 = 0 AndAlso j <> dtTemp.Rows.Count - 1 Then
                                    structCEo.Pktcount = structCEo.Pktcount - 1

                                    ' StrValue1 is trimmed before matching. "TB" selects
                                    ' msgResDashBCEOScripTB, "TD" selects msgResDashBCEOScripTD,
                                    ' and anything else, including blank, selects
                                    ' msgResDashBCEOScrip.
                                    Select Case DataReq.StrValue1.Trim
                                        Case "TB"
                                            Call SendData2Clients(structCEo, MessageCodes.msgResDashBCEOScripTB, SocketID)
                                        Case "TD"
                                            Call SendData2Clients(structCEo, MessageCodes.msgResDashBCEOScripTD, SocketID)
                                        Case Else
                                            Call SendData2Clients(structCEo, MessageCodes.msgResDashBCEOScrip, SocketID)
                                    End Select
                                    ReDim structCEo.stRespData(99)
                                End If
                            Next

                            structCEo.Pktcount = 0
                            ' The final packet repeats the same StrValue1 mapping, so every packet
                            ' of one TopScrip stream carries the same message code.
                            Select Case DataReq.StrValue1.Trim
                                Case "TB"
                                    Call SendData2Clients(structCEo, MessageCodes.msgResDashBCEOScripTB, SocketID)
                                Case "TD"
                                    Call SendData2Clients(structCEo, MessageCodes.msgResDashBCEOScripTD, SocketID)
                                Case Else
                                    Call SendData2Clients(structCEo, MessageCodes.msgResDashBCEOScrip, SocketID)
                            End Select

                        ' Uses the same columns and the same -1 rule as TopScrip, but always goes
                        ' out under msgResDashBCEOTopMgnScripWise.
                        Case "TopMgnScripWise"
                            Dim structCEo As New stCDBDataResponse
                            ReDim structCEo.stRespData(99)
                            structCEo.Pktcount = Math.Ceiling(dtTemp.Rows.Count / 100)
                            'Step1 : Reading First data from the datarow
                            For j As Integer = 0 To dtTemp.Rows.Count - 1
                                Dim index As Integer = j Mod 100
                                With structCEo.stRespData(index)
                                    .Name = CType(dtTemp.Rows(j).Item("ScripName"), String)
                                    If CDbl(dtTemp.Rows(j).Item("TurnOver")) <> -1 Then .TurnOver = CDbl(dtTemp.Rows(j).Item("TurnOver")) * 100
                                    If CDbl(dtTemp.Rows(j).Item("NoOfClients")) <> -1 Then .TotalClients = CType(dtTemp.Rows(j).Item("NoOfClients"), Int64)
                                End With
                                If (j + 1) Mod 100 = 0 AndAlso j <> dtTemp.Rows.Count - 1 Then
                                    structCEo.Pktcount = structCEo.Pktcount - 1
                                    Call SendData2Clients(structCEo, MessageCodes.msgResDashBCEOTopMgnScripWise, SocketID)
                                    ReDim structCEo.stRespData(99)
                                End If
                            Next

                            structCEo.Pktcount = 0
                            Call SendData2Clients(structCEo, MessageCodes.msgResDashBCEOTopMgnScripWise, SocketID)

                        ' Symbol is trimmed. Position is packed into Percent as a Single without
                        ' the ×100 scaling applied to amounts.
                        Case "MktPosition"
                            Dim structCEo As New stCDBDataResponse
                            ReDim structCEo.stRespData(99)
                            structCEo.Pktcount = Math.Ceiling(dtTemp.Rows.Count / 100)
                            'Step1 : Reading First data from the datarow
                            For j As Integer = 0 To dtTemp.Rows.Count - 1
                                Dim index As Integer = j Mod 100
                                With structCEo.stRespData(index)
                                    .Name = CType(dtTemp.Rows(j).Item("Symbol"), String).Trim
                                    .Percent = CSng(dtTemp.Rows(j).Item("Position"))
                                End With
                                If (j + 1) Mod 100 = 0 AndAlso j <> dtTemp.Rows.Count - 1 Then
                                    structCEo.Pktcount = structCEo.Pktcount - 1
                                    Call SendData2Clients(structCEo, MessageCodes.msgResDashBExpMktPositionOthSeg, SocketID)
                                    ReDim structCEo.stRespData(99)
                                End If
                            Next
                            structCEo.Pktcount = 0
                            Call SendData2Clients(structCEo, MessageCodes.msgResDashBExpMktPositionOthSeg, SocketID)

                        ' StrValue1 picks both the source column and the message code. FS, OCL,
                        ' OCS, OPL, OPS, NL and NS each read the column of the same name, and any
                        ' other value reads FL under msgResDashPositionLot. Every branch takes
                        ' Name from ScripCodeNse and puts the count in TotalClients.
                        Case "PositionLot"
                            Select Case DataReq.StrValue1.Trim
                                Case "FS" 'fresh sales ScripCodeNse
                                    Dim structCEo As New stCDBDataResponse
                                    ReDim structCEo.stRespData(99)
                                    structCEo.Pktcount = Math.Ceiling(dtTemp.Rows.Count / 100)
                                    'Step1 : Reading First data from the datarow
                                    For j As Integer = 0 To dtTemp.Rows.Count - 1
                                        Dim index As Integer = j Mod 100
                                        With structCEo.stRespData(index)
                                            ' ToString turns a DBNull code into an empty string,
                                            ' whereas the Int64 conversion on the next line throws
                                            ' on DBNull.
                                            .Name = dtTemp.Rows(j).Item("ScripCodeNse").ToString   'scripCodeNse
                                            .TotalClients = CType(dtTemp.Rows(j).Item("FS"), Int64)
                                        End With
                                        If (j + 1) Mod 100 = 0 AndAlso j <> dtTemp.Rows.Count - 1 Then
                                            structCEo.Pktcount = structCEo.Pktcount - 1
                                            Call SendData2Clients(structCEo, MessageCodes.msgResDashBPositionLotFS, SocketID)
                                            ReDim structCEo.stRespData(99)
                                        End If
                                    Next
                                    structCEo.Pktcount = 0
                                    Call SendData2Clients(structCEo, MessageCodes.msgResDashBPositionLotFS, SocketID)

                                ' OCL rows go out under msgResDashBEPositionLotOpenCoverLot, whose
                                ' name is spelled differently from the other lot codes.
                                Case "OCL" 'Open Cover lot ScripCodeNse
                                    Dim structCEo As New stCDBDataResponse
                                    ReDim structCEo.stRespData(99)
                                    structCEo.Pktcount = Math.Ceiling(dtTemp.Rows.Count / 100)
                                    'Step1 : Reading First data from the datarow
                                    For j As Integer = 0 To dtTemp.Rows.Count - 1
                                        Dim index As Integer = j Mod 100
                                        With structCEo.stRespData(index)
                                            .Name = dtTemp.Rows(j).Item("ScripCodeNse").ToString   'scripCodeNse
                                            .TotalClients = CType(dtTemp.Rows(j).Item("OCL"), Int64)
                                        End With
                                        If (j + 1) Mod 100 = 0 AndAlso j <> dtTemp.Rows.Count - 1 Then
                                            structCEo.Pktcount = structCEo.Pktcount - 1
                                            Call SendData2Clients(structCEo, MessageCodes.msgResDashBEPositionLotOpenCoverLot, SocketID)
                                            ReDim structCEo.stRespData(99)
                                        End If
                                    Next
                                    structCEo.Pktcount = 0
                                    Call SendData2Clients(structCEo, MessageCodes.msgResDashBEPositionLotOpenCoverLot, SocketID)

                                ' OCS uses its own code, msgResDashBPositionOCS. Only the column
                                ' name and the code change from the FS branch.
                                Case "OCS" 'Open Cover Short
                                    Dim structCEo As New stCDBDataResponse
                                    ReDim structCEo.stRespData(99)
                                    structCEo.Pktcount = Math.Ceiling(dtTemp.Rows.Count / 100)
                                    'Step1 : Reading First data from the datarow
                                    For j As Integer = 0 To dtTemp.Rows.Count - 1
                                        Dim index As Integer = j Mod 100
                                        With structCEo.stRespData(index)
                                            .Name = dtTemp.Rows(j).Item("ScripCodeNse").ToString   'scripCodeNse
                                            .TotalClients = CType(dtTemp.Rows(j).Item("OCS"), Int64)
                                        End With
                                        If (j + 1) Mod 100 = 0 AndAlso j <> dtTemp.Rows.Count - 1 Then
                                            structCEo.Pktcount = structCEo.Pktcount - 1
                                            Call SendData2Clients(structCEo, MessageCodes.msgResDashBPositionOCS, SocketID)
                                            ReDim structCEo.stRespData(99)
                                        End If
                                    Next
                                    structCEo.Pktcount = 0
                                    Call SendData2Clients(structCEo, MessageCodes.msgResDashBPositionOCS, SocketID)

                                ' OPL and OPS use the msgResDashPositionLot... family of codes,
                                ' which has no "B" in the prefix.
                                Case "OPL" 'Open Partial lot
                                    Dim structCEo As New stCDBDataResponse
                                    ReDim structCEo.stRespData(99)
                                    structCEo.Pktcount = Math.Ceiling(dtTemp.Rows.Count / 100)
                                    'Step1 : Reading First data from the datarow
                                    For j As Integer = 0 To dtTemp.Rows.Count - 1
                                        Dim index As Integer = j Mod 100
                                        With structCEo.stRespData(index)
                                            .Name = dtTemp.Rows(j).Item("ScripCodeNse").ToString   'scripCodeNse
                                            .TotalClients = CType(dtTemp.Rows(j).Item("OPL"), Int64)
                                        End With
                                        If (j + 1) Mod 100 = 0 AndAlso j <> dtTemp.Rows.Count - 1 Then
                                            structCEo.Pktcount = structCEo.Pktcount - 1
                                            Call SendData2Clients(structCEo, MessageCodes.msgResDashPositionLotOpenPartialLot, SocketID)
                                            ReDim structCEo.stRespData(99)
                                        End If
                                    Next
                                    structCEo.Pktcount = 0
                                    Call SendData2Clients(structCEo, MessageCodes.msgResDashPositionLotOpenPartialLot, SocketID)

                                Case "OPS" 'Open partial Short
                                    Dim structCEo As New stCDBDataResponse
                                    ReDim structCEo.stRespData(99)
                                    structCEo.Pktcount = Math.Ceiling(dtTemp.Rows.Count / 100)
                                    'Step1 : Reading First data from the datarow
                                    For j As Integer = 0 To dtTemp.Rows.Count - 1
                                        Dim index As Integer = j Mod 100
                                        With structCEo.stRespData(index)
                                            .Name = dtTemp.Rows(j).Item("ScripCodeNse").ToString   'scripCodeNse
                                            .TotalClients = CType(dtTemp.Rows(j).Item("OPS"), Int64)
                                        End With
                                        If (j + 1) Mod 100 = 0 AndAlso j <> dtTemp.Rows.Count - 1 Then
                                            structCEo.Pktcount = structCEo.Pktcount - 1
                                            Call SendData2Clients(structCEo, MessageCodes.msgResDashPositionLotOpenPartialShort, SocketID)
                                            ReDim structCEo.stRespData(99)
                                        End If
                                    Next
                                    structCEo.Pktcount = 0
                                    Call SendData2Clients(structCEo, MessageCodes.msgResDashPositionLotOpenPartialShort, SocketID)

                                ' NL and NS share the market-position family of codes,
                                ' msgResDashBExpMktPosition..., with MktPosition's OthSeg stream.
                                Case "NL"
                                    Dim structCEo As New stCDBDataResponse
                                    ReDim structCEo.stRespData(99)
                                    structCEo.Pktcount = Math.Ceiling(dtTemp.Rows.Count / 100)
                                    'Step1 : Reading First data from the datarow
                                    For j As Integer = 0 To dtTemp.Rows.Count - 1
                                        Dim index As Integer = j Mod 100
                                        With structCEo.stRespData(index)
                                            .Name = dtTemp.Rows(j).Item("ScripCodeNse").ToString   'scripCodeNse
                                            .TotalClients = CType(dtTemp.Rows(j).Item("NL"), Int64)
                                        End With
                                        If (j + 1) Mod 100 = 0 AndAlso j <> dtTemp.Rows.Count - 1 Then
                                            structCEo.Pktcount = structCEo.Pktcount - 1
                                            Call SendData2Clients(structCEo, MessageCodes.msgResDashBExpMktPositionNL, SocketID)
                                            ReDim structCEo.stRespData(99)
                                        End If
                                    Next
                                    structCEo.Pktcount = 0
                                    Call SendData2Clients(structCEo, MessageCodes.msgResDashBExpMktPositionNL, SocketID)

                                Case "NS"
                                    Dim structCEo As New stCDBDataResponse
                                    ReDim structCEo.stRespData(99)
                                    structCEo.Pktcount = Math.Ceiling(dtTemp.Rows.Count / 100)
                                    'Step1 : Reading First data from the datarow
                                    For j As Integer = 0 To dtTemp.Rows.Count - 1
                                        Dim index As Integer = j Mod 100
                                        With structCEo.stRespData(index)
                                            .Name = dtTemp.Rows(j).Item("ScripCodeNse").ToString   'scripCodeNse
                                            .TotalClients = CType(dtTemp.Rows(j).Item("NS"), Int64)
                                        End With
                                        If (j + 1) Mod 100 = 0 AndAlso j <> dtTemp.Rows.Count - 1 Then
                                            structCEo.Pktcount = structCEo.Pktcount - 1
                                            Call SendData2Clients(structCEo, MessageCodes.msgResDashBExpMktPositionNS, SocketID)
                                            ReDim structCEo.stRespData(99)
                                        End If
                                    Next
                                    structCEo.Pktcount = 0
                                    Call SendData2Clients(structCEo, MessageCodes.msgResDashBExpMktPositionNS, SocketID)

                                ' A blank or unrecognised StrValue1 falls here and reads the FL
                                ' column. A table without an FL column then throws on the first
                                ' row, and the exception is only logged.
                                Case Else
                                    Dim structCEo As New stCDBDataResponse
                                    ReDim structCEo.stRespData(99)
                                    structCEo.Pktcount = Math.Ceiling(dtTemp.Rows.Count / 100)
                                    'Step1 : Reading First data from the datarow
                                    For j As Integer = 0 To dtTemp.Rows.Count - 1
                                        Dim index As Integer = j Mod 100
                                        With structCEo.stRespData(index)
                                            .Name = dtTemp.Rows(j).Item("ScripCodeNse").ToString   'scripCodeNse
                                            .TotalClients = CType(dtTemp.Rows(j).Item("FL"), Int64)
                                        End With
                                        If (j + 1) Mod 100 = 0 AndAlso j <> dtTemp.Rows.Count - 1 Then
                                            structCEo.Pktcount = structCEo.Pktcount - 1
                                            Call SendData2Clients(structCEo, MessageCodes.msgResDashPositionLot, SocketID)
                                            ReDim structCEo.stRespData(99)
                                        End If
                                    Next
                                    structCEo.Pktcount = 0
                                    Call SendData2Clients(structCEo, MessageCodes.msgResDashPositionLot, SocketID)
                            End Select
                    End Select
                Next
            Else
                ' As in the segment worker, a failed fetch is reported only when bHtoL is True
                ' after the call.
                If bHtoL = True Then
                    Call SendInfoMsg(SocketID, FResp.Msg)
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Worker for client-level CEO figures, handling the TopM2M, TopMgn, M2MBrWise and
    ''' PositionLotCW tables. The request's iVal2 chooses between the M2M and commission codes, and
    ''' StrValue1 chooses the segment or position variant. This worker's thread is the one started
    ''' at Highest priority. Exceptions are only logged.
    ''' </summary>
    Public Sub Send2Clients_ClientWise(ByVal obj As Object)
        Try
            Dim StDataReceived As StDataReceived = obj
            Dim BytesRes As Byte() = StDataReceived.Bytes2Process
            Dim SocketID As Integer = StDataReceived.SocketID
            Dim Msgcd As MessageCodes = StDataReceived.Msgcd

            Dim stClientDet As New ClientDetails
            Dim FResp As New FuncResponse
            Dim DataReq As New DataReqStruct
            DataReq = Bytes2Struct(BytesRes, DataReq.GetType)

            Dim bHtoL As Boolean = False
            FResp = g_oclsDashBoard.GetDashBoardCEOLoadDataClient(DataReq, bHtoL)

            If FResp.bStatus = True Then
                Dim objDs As DataSet = FResp.oRetObject
                For i As Integer = 0 To objDs.Tables.Count - 1
                    Dim dtTemp As DataTable = objDs.Tables(i)
                    Select Case dtTemp.TableName
                        Case "TopM2M"
                            Dim structCEo As New stCDBDataResponse
                            ReDim structCEo.stRespData(99)
                            ' TopM2M counts its packets in blocks of 50 and flushes every 50 rows.
                            ' For example, 120 rows give Pktcount 3, and the packets carry 2, 1
                            ' and 0.
                            structCEo.Pktcount = Math.Ceiling(dtTemp.Rows.Count / 50)
                            'Step1 : Reading First data from the datarow
                            For j As Integer = 0 To dtTemp.Rows.Count - 1
                                Dim index As Integer = j Mod 100
                                With structCEo.stRespData(index)
                                    ' The client code is trimmed, and M2M is scaled by 100, so
                                    ' -45.5 is packed as -4550.
                                    .ClientCode = CType(dtTemp.Rows(j).Item("ClientCode"), String).Trim
                                    .M2M = CDbl(dtTemp.Rows(j).Item("M2M")) * 100
                                End With
                                If (j + 1) Mod 50 = 0 AndAlso j <> dtTemp.Rows.Count - 1 Then
                                    structCEo.Pktcount = structCEo.Pktcount - 1

                                    ' iVal2 0 selects the M2M codes and 1 selects the commission
                                    ' codes. With any other iVal2 value, no TopM2M packet is sent
                                    ' at all, intermediate or final.
                                    If DataReq.iVal2 = 0 Then 'M2M
                                        ' Trimmed StrValue1 "NC", "BC" and "NF" select the
                                        ' per-segment codes. Anything else falls to the general
                                        ' client code.
                                        Select Case DataReq.StrValue1.Trim
                                            Case "NC"
                                                Call SendData2Clients(structCEo, MessageCodes.msgResDashBCEOClientNCL, SocketID)
                                            Case "BC"
                                                Call SendData2Clients(structCEo, MessageCodes.msgResDashBCEOClientBCL, SocketID)
                                            Case "NF"
                                                Call SendData2Clients(structCEo, MessageCodes.msgResDashBCEOClientNFL, SocketID)
                                            Case Else '"CL"
                                                Call SendData2Clients(structCEo, MessageCodes.msgResDashBCEOClient, SocketID)
                                        End Select
                                    ElseIf DataReq.iVal2 = 1 Then 'Commission
                                        Select Case DataReq.StrValue1.Trim
                                            Case "NC"
                                                Call SendData2Clients(structCEo, MessageCodes.msgResDashBCEOCommClientNCL, SocketID)
                                            Case "BC"
                                                Call SendData2Clients(structCEo, MessageCodes.msgResDashBCEOCommClientBCL, SocketID)
                                            Case "NF"
                                                Call SendData2Clients(structCEo, MessageCodes.msgResDashBCEOCommClientNFL, SocketID)
                                            Case Else '"CL"
                                                Call SendData2Clients(structCEo, MessageCodes.msgResDashBCEOCommClient, SocketID)
                                        End Select
                                    End If

                                    ReDim structCEo.stRespData(99)
                                End If
                            Next

                            structCEo.Pktcount = 0
                            ' The final packet repeats the iVal2 and StrValue1 choice, so an
                            ' unmatched iVal2 means the client never receives the Pktcount 0
                            ' packet for this table.
                            If DataReq.iVal2 = 0 Then 'M2M
                                Select Case DataReq.StrValue1.Trim
                                    Case "NC"
                                        Call SendData2Clients(structCEo, MessageCodes.msgResDashBCEOClientNCL, SocketID)
                                    Case "BC"
                                        Call SendData2Clients(structCEo, MessageCodes.msgResDashBCEOClientBCL, SocketID)
                                    Case "NF"
                                        Call SendData2Clients(structCEo, MessageCodes.msgResDashBCEOClientNFL, SocketID)
                                    Case Else '"CL"
                                        Call SendData2Clients(structCEo, MessageCodes.msgResDashBCEOClient, SocketID)
                                End Select
                            ElseIf DataReq.iVal2 = 1 Then 'Commission
                                Select Case DataReq.StrValue1.Trim
                                    Case "NC"
                                        Call SendData2Clients(structCEo, MessageCodes.msgResDashBCEOCommClientNCL, SocketID)
                                    Case "BC"
                                        Call SendData2Clients(structCEo, MessageCodes.msgResDashBCEOCommClientBCL, SocketID)
                                    Case "NF"
                                        Call SendData2Clients(structCEo, MessageCodes.msgResDashBCEOCommClientNFL, SocketID)
                                    Case Else '"CL"
                                        Call SendData2Clients(structCEo, MessageCodes.msgResDashBCEOCommClient, SocketID)
                                End Select
                            End If

                        ' Both TotalMgn and M2M are scaled by 100. StrValue1 "CU" selects
                        ' msgResDashBCEOClientMarginUsedCU, and every other value selects
                        ' msgResDashBCEOClientMarginUsed.
                        Case "TopMgn"
                            Dim structCEo As New stCDBDataResponse
                            ReDim structCEo.stRespData(99)
                            structCEo.Pktcount = Math.Ceiling(dtTemp.Rows.Count / 100)
                            'Step1 : Reading First data from the datarow
                            For j As Integer = 0 To dtTemp.Rows.Count - 1
                                Dim index As Integer = j Mod 100
                                With structCEo.stRespData(index)
                                    ' CType to String throws on a DBNull client code. DataTable
                                    ' column lookup by name ignores case, so "Clientcode" matches
                                    ' a ClientCode column.
                                    .ClientCode = CType(dtTemp.Rows(j).Item("Clientcode"), String)
                                    .TotalMgn = CDbl(dtTemp.Rows(j).Item("TotalMgn")) * 100
                                    .M2M = CDbl(dtTemp.Rows(j).Item("M2M")) * 100
                                End With
                                If (j + 1) Mod 100 = 0 AndAlso j <> dtTemp.Rows.Count - 1 Then
                                    structCEo.Pktcount = structCEo.Pktcount - 1
                                    Select Case DataReq.StrValue1.Trim
                                        Case "CU"
                                            Call SendData2Clients(structCEo, MessageCodes.msgResDashBCEOClientMarginUsedCU, SocketID)
                                        Case Else '"TC"
                                            Call SendData2Clients(structCEo, MessageCodes.msgResDashBCEOClientMarginUsed, SocketID)
                                    End Select
                                    ReDim structCEo.stRespData(99)
                                End If
                            Next

                            structCEo.Pktcount = 0
                            Select Case DataReq.StrValue1.Trim
                                Case "CU"
                                    Call SendData2Clients(structCEo, MessageCodes.msgResDashBCEOClientMarginUsedCU, SocketID)
                                Case Else '"TC"
                                    Call SendData2Clients(structCEo, MessageCodes.msgResDashBCEOClientMarginUsed, SocketID)
                            End Select

                        ' Branch rows carry BranchId, BranchName, M2M×100 and TurnOver×100. Only
                        ' iVal2 values 0 and 1 send packets; any other value sends nothing for
                        ' this table.
                        Case "M2MBrWise"
                            Dim structCEo As New stCDBDataResponse
                            ReDim structCEo.stRespData(99)
                            structCEo.Pktcount = Math.Ceiling(dtTemp.Rows.Count / 100)
                            'Step1 : Reading First data from the datarow
                            For j As Integer = 0 To dtTemp.Rows.Count - 1
                                Dim index As Integer = j Mod 100
                                ' Direct CType to String here throws on DBNull, unlike the
                                ' ToString reads used elsewhere in this file.
                                structCEo.stRespData(index).Branchcode = CType(dtTemp.Rows(j).Item("BranchId"), String)
                                structCEo.stRespData(index).Name = CType(dtTemp.Rows(j).Item("BranchName"), String)
                                structCEo.stRespData(index).M2M = CDbl(dtTemp.Rows(j).Item("M2M")) * 100
                                structCEo.stRespData(index).TurnOver = CDbl(dtTemp.Rows(j).Item("TurnOver")) * 100
                                If (j + 1) Mod 100 = 0 AndAlso j <> dtTemp.Rows.Count - 1 Then
                                    structCEo.Pktcount = structCEo.Pktcount - 1
                                    Select Case DataReq.iVal2 'MsgCode dont match so iVal2 is used 
                                        Case 0 'Net Client exposure
                                            Call SendData2Clients(structCEo, MessageCodes.msgResDashBExpM2MBrWise, SocketID)
                                        Case 1 'Commision
                                            Call SendData2Clients(structCEo, MessageCodes.msgResDashBExpM2MBrWiseComm, SocketID)
                                    End Select
                                    ReDim structCEo.stRespData(99)
                                End If
                            Next

                            structCEo.Pktcount = 0
                            Select Case DataReq.iVal2 'MsgCode dont match so iVal2 is used 
                                Case 0 'Net Client exposure
                                    Call SendData2Clients(structCEo, MessageCodes.msgResDashBExpM2MBrWise, SocketID)
                                Case 1 'Commision
                                    Call SendData2Clients(structCEo, MessageCodes.msgResDashBExpM2MBrWiseComm, SocketID)
                            End Select

                        ' Mirrors the scrip-wise PositionLot table, but keyed by client code and
                        ' sent under the client-wise message codes. StrValue1 again picks both the
                        ' column and the code.
                        Case "PositionLotCW"
                            Select Case DataReq.StrValue1.Trim
                                Case "FS" 'fresh sales
                                    Dim structCEo As New stCDBDataResponse
                                    ReDim structCEo.stRespData(99)
                                    structCEo.Pktcount = Math.Ceiling(dtTemp.Rows.Count / 100)
                                    'Step1 : Reading First data from the datarow
                                    For j As Integer = 0 To dtTemp.Rows.Count - 1
                                        Dim index As Integer = j Mod 100
                                        With structCEo.stRespData(index)
                                            .ClientCode = CType(dtTemp.Rows(j).Item("Clientcode"), String)
                                            .TotalClients = CType(dtTemp.Rows(j).Item("FS"), Int64)
                                        End With
                                        If (j + 1) Mod 100 = 0 AndAlso j <> dtTemp.Rows.Count - 1 Then
                                            structCEo.Pktcount = structCEo.Pktcount - 1
                                            Call SendData2Clients(structCEo, MessageCodes.msgResDashBClientsWisePositionLotFS, SocketID)
                                            ReDim structCEo.stRespData(99)
                                        End If
                                    Next
                                    structCEo.Pktcount = 0
                                    Call SendData2Clients(structCEo, MessageCodes.msgResDashBClientsWisePositionLotFS, SocketID)

                                ' Only the source column, OCL, and the message code differ from
                                ' the FS branch above.
                                Case "OCL" 'Open Cover lot
                                    Dim structCEo As New stCDBDataResponse
                                    ReDim structCEo.stRespData(99)
                                    structCEo.Pktcount = Math.Ceiling(dtTemp.Rows.Count / 100)
                                    'Step1 : Reading First data from the datarow
                                    For j As Integer = 0 To dtTemp.Rows.Count - 1
                                        Dim index As Integer = j Mod 100
                                        With structCEo.stRespData(index)
                                            .ClientCode = CType(dtTemp.Rows(j).Item("Clientcode"), String)
                                            .TotalClients = CType(dtTemp.Rows(j).Item("OCL"), Int64)
                                        End With
                                        If (j + 1) Mod 100 = 0 AndAlso j <> dtTemp.Rows.Count - 1 Then
                                            structCEo.Pktcount = structCEo.Pktcount - 1
                                            Call SendData2Clients(structCEo, MessageCodes.msgResDashBClientsWisePositionLotOpenCoverLot, SocketID)
                                            ReDim structCEo.stRespData(99)
                                        End If
                                    Next
                                    structCEo.Pktcount = 0
                                    Call SendData2Clients(structCEo, MessageCodes.msgResDashBClientsWisePositionLotOpenCoverLot, SocketID)

                                Case "OCS" 'Open Cover Short
                                    Dim structCEo As New stCDBDataResponse
                                    ReDim structCEo.stRespData(99)
                                    structCEo.Pktcount = Math.Ceiling(dtTemp.Rows.Count / 100)
                                    'Step1 : Reading First data from the datarow
                                    For j As Integer = 0 To dtTemp.Rows.Count - 1
                                        Dim index As Integer = j Mod 100
                                        With structCEo.stRespData(index)
                                            .ClientCode = CType(dtTemp.Rows(j).Item("Clientcode"), String)
                                            .TotalClients = CType(dtTemp.Rows(j).Item("OCS"), Int64)
                                        End With
                                        If (j + 1) Mod 100 = 0 AndAlso j <> dtTemp.Rows.Count - 1 Then
                                            structCEo.Pktcount = structCEo.Pktcount - 1
                                            Call SendData2Clients(structCEo, MessageCodes.msgResDashBClientPositionOCS, SocketID)
                                            ReDim structCEo.stRespData(99)
                                        End If
                                    Next
                                    structCEo.Pktcount = 0
                                    Call SendData2Clients(structCEo, MessageCodes.msgResDashBClientPositionOCS, SocketID)

                                ' OPL and OPS here use the msgResDashClientsWisePosition... codes,
                                ' which have no "B" in the prefix.
                                Case "OPL" 'Open Partial lot
                                    Dim structCEo As New stCDBDataResponse
                                    ReDim structCEo.stRespData(99)
                                    structCEo.Pktcount = Math.Ceiling(dtTemp.Rows.Count / 100)
                                    'Step1 : Reading First data from the datarow
                                    For j As Integer = 0 To dtTemp.Rows.Count - 1
                                        Dim index As Integer = j Mod 100
                                        With structCEo.stRespData(index)
                                            .ClientCode = CType(dtTemp.Rows(j).Item("Clientcode"), String)
                                            .TotalClients = CType(dtTemp.Rows(j).Item("OPL"), Int64)
                                        End With
                                        If (j + 1) Mod 100 = 0 AndAlso j <> dtTemp.Rows.Count - 1 Then
                                            structCEo.Pktcount = structCEo.Pktcount - 1
                                            Call SendData2Clients(structCEo, MessageCodes.msgResDashClientsWisePositionOpenPartialLot, SocketID)
                                            ReDim structCEo.stRespData(99)
                                        End If
                                    Next
                                    structCEo.Pktcount = 0
                                    Call SendData2Clients(structCEo, MessageCodes.msgResDashClientsWisePositionOpenPartialLot, SocketID)

                                Case "OPS" 'Open partial Short
                                    Dim structCEo As New stCDBDataResponse
                                    ReDim structCEo.stRespData(99)
                                    structCEo.Pktcount = Math.Ceiling(dtTemp.Rows.Count / 100)
                                    'Step1 : Reading First data from the datarow
                                    For j As Integer = 0 To dtTemp.Rows.Count - 1
                                        Dim index As Integer = j Mod 100
                                        With structCEo.stRespData(index)
                                            .ClientCode = CType(dtTemp.Rows(j).Item("Clientcode"), String)
                                            .TotalClients = CType(dtTemp.Rows(j).Item("OPS"), Int64)
                                        End With
                                        If (j + 1) Mod 100 = 0 AndAlso j <> dtTemp.Rows.Count - 1 Then
                                            structCEo.Pktcount = structCEo.Pktcount - 1
                                            Call SendData2Clients(structCEo, MessageCodes.msgResDashClientsWisePositionOpenPartialShort, SocketID)
                                            ReDim structCEo.stRespData(99)
                                        End If
                                    Next
                                    structCEo.Pktcount = 0
                                    Call SendData2Clients(structCEo, MessageCodes.msgResDashClientsWisePositionOpenPartialShort, SocketID)

                                ' NL and NS use msgResDashBClientWisePosition..., spelled
                                ' ClientWise rather than the ClientsWise used by the FS and OCL
                                ' codes.
                                Case "NL"
                                    Dim structCEo As New stCDBDataResponse
                                    ReDim structCEo.stRespData(99)
                                    structCEo.Pktcount = Math.Ceiling(dtTemp.Rows.Count / 100)
                                    'Step1 : Reading First data from the datarow
                                    For j As Integer = 0 To dtTemp.Rows.Count - 1
                                        Dim index As Integer = j Mod 100
                                        With structCEo.stRespData(index)
                                            .ClientCode = CType(dtTemp.Rows(j).Item("Clientcode"), String)
                                            .TotalClients = CType(dtTemp.Rows(j).Item("NL"), Int64)
                                        End With
                                        If (j + 1) Mod 100 = 0 AndAlso j <> dtTemp.Rows.Count - 1 Then
                                            structCEo.Pktcount = structCEo.Pktcount - 1
                                            Call SendData2Clients(structCEo, MessageCodes.msgResDashBClientWisePositionNL, SocketID)
                                            ReDim structCEo.stRespData(99)
                                        End If
                                    Next
                                    structCEo.Pktcount = 0
                                    Call SendData2Clients(structCEo, MessageCodes.msgResDashBClientWisePositionNL, SocketID)

                                Case "NS"
                                    Dim structCEo As New stCDBDataResponse
                                    ReDim structCEo.stRespData(99)
                                    structCEo.Pktcount = Math.Ceiling(dtTemp.Rows.Count / 100)
                                    'Step1 : Reading First data from the datarow
                                    For j As Integer = 0 To dtTemp.Rows.Count - 1
                                        Dim index As Integer = j Mod 100
                                        With structCEo.stRespData(index)
                                            .ClientCode = CType(dtTemp.Rows(j).Item("Clientcode"), String)
                                            .TotalClients = CType(dtTemp.Rows(j).Item("NS"), Int64)
                                        End With
                                        If (j + 1) Mod 100 = 0 AndAlso j <> dtTemp.Rows.Count - 1 Then
                                            structCEo.Pktcount = structCEo.Pktcount - 1
                                            Call SendData2Clients(structCEo, MessageCodes.msgResDashBClientWisePositionNS, SocketID)
                                            ReDim structCEo.stRespData(99)
                                        End If
                                    Next
                                    structCEo.Pktcount = 0
                                    Call SendData2Clients(structCEo, MessageCodes.msgResDashBClientWisePositionNS, SocketID)

                                Case Else
                                    Dim structCEo As New stCDBDataResponse
                                    ReDim structCEo.stRespData(99)
                                    structCEo.Pktcount = Math.Ceiling(dtTemp.Rows.Count / 100)
                                    'Step1 : Reading First data from the datarow
                                    For j As Integer = 0 To dtTemp.Rows.Count - 1
                                        Dim index As Integer = j Mod 100
                                        ' In this fallback branch, ClientCode is read with
                                        ' ToString, so a DBNull code becomes an empty string
                                        ' instead of throwing. FL is still converted with CType
                                        ' and throws on DBNull.
                                        structCEo.stRespData(index).ClientCode = dtTemp.Rows(j).Item("Clientcode").ToString
                                        structCEo.stRespData(index).TotalClients = CType(dtTemp.Rows(j).Item("FL"), Int64)

                                        If (j + 1) Mod 100 = 0 AndAlso j <> dtTemp.Rows.Count - 1 Then
                                            structCEo.Pktcount = structCEo.Pktcount - 1
                                            Call SendData2Clients(structCEo, MessageCodes.msgResDashBPositionLotClientsWise, SocketID)
                                            ReDim structCEo.stRespData(99)
                                        End If
                                    Next
                                    structCEo.Pktcount = 0
                                    Call SendData2Clients(structCEo, MessageCodes.msgResDashBPositionLotClientsWise, SocketID)
                            End Select
                    End Select
                Next
            Else
                If bHtoL = True Then
                    Call SendInfoMsg(SocketID, FResp.Msg)
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the base capital figure, but only when the request's iReport is 0. For any other value
    ''' this thread ends without sending anything. Unlike the list workers, a failed fetch is always
    ''' reported with FResp.Msg.
    ''' </summary>
    Public Sub Send2Clients_BaseCapital(ByVal obj As Object)
        Try
            Dim StDataReceived As StDataReceived = obj
            Dim BytesRes As Byte() = StDataReceived.Bytes2Process
            Dim SocketID As Integer = StDataReceived.SocketID
            Dim Msgcd As MessageCodes = StDataReceived.Msgcd

            Dim DataReq As New DataReqStruct
            DataReq = Bytes2Struct(BytesRes, DataReq.GetType)

            If DataReq.iReport = 0 Then

                Dim FResp As FuncResponse = g_oclsDashBoard.GetBaseCap
                If FResp.bStatus = True Then
                    Dim dtTemp As New DataTable
                    ' Here oRetObject is used as a single DataTable, not the DataSet the list
                    ' workers expect. The New DataTable on the line above is replaced at once.
                    dtTemp = FResp.oRetObject

                    Dim structCEo As New BaseCapital

                    Dim index As Integer = 0
                    ' Only the first row is read, and the value is packed as a Single without ×100
                    ' scaling. An empty table throws, and the exception is only logged, so the
                    ' client gets no reply.
                    structCEo.BaseCapitalVal = CSng(dtTemp.Rows(index).Item("BaseCapital"))

                    Call SendData2Clients(structCEo, MessageCodes.msgResDashBBaseCapital, SocketID)

                Else
                    SendInfoMsg(SocketID, FResp.Msg)
                End If

            End If


        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the long/short ratio figures, under the same iReport = 0 gate and failure reporting as
    ''' the base capital worker.
    ''' </summary>
    Public Sub Send2Clients_LSRatio(ByVal obj As Object)
        Try
            Dim StDataReceived As StDataReceived = obj
            Dim BytesRes As Byte() = StDataReceived.Bytes2Process
            Dim SocketID As Integer = StDataReceived.SocketID
            Dim Msgcd As MessageCodes = StDataReceived.Msgcd

            Dim DataReq As New DataReqStruct
            DataReq = Bytes2Struct(BytesRes, DataReq.GetType)

            If DataReq.iReport = 0 Then

                Dim FResp As FuncResponse = g_oclsDashBoard.GetLongShortRatio
                If FResp.bStatus = True Then
                    Dim dtTemp As New DataTable
                    dtTemp = FResp.oRetObject

                    Dim structCEo As New LongShortRatio

                    Dim index As Integer = 0
                    ' Long and Short are packed as unscaled Singles. Only FNOM2M is multiplied by
                    ' 100.
                    structCEo.sngLong = CSng(dtTemp.Rows(index).Item("Long"))
                    structCEo.sngShort = CSng(dtTemp.Rows(index).Item("Short"))
                    structCEo.sngFNOM2M = CSng(dtTemp.Rows(index).Item("FNOM2M")) * 100

                    Call SendData2Clients(structCEo, MessageCodes.msgResDashBLSRatio, SocketID)

                Else
                    SendInfoMsg(SocketID, FResp.Msg)
                End If

            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Streams a client's stock details in 100-row StockDetResponse packets. Intermediate packets
    ''' carry SendComplete 0 and the last one carries 1. The client code is passed to
    ''' FetchStockDetails without trimming, unlike the other client requests here. Errors are logged
    ''' and reported with an info message that carries the request's Msgcd.
    ''' </summary>
    Private Sub ProcessStockDetailsRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim ClRequest As stClientRequest = Nothing
            ' ClRequest is a structure, so Nothing gives a default instance, and its GetType
            ' supplies the target type for Bytes2Struct.
            ClRequest = CType(Bytes2Struct(Bytes2Process, ClRequest.GetType), stClientRequest)

            Dim fResp As FuncResponse = g_oclsDashBoard.FetchStockDetails(ClRequest.ClientCode)
            If fResp.bStatus = True Then
                Dim dtRes As New DataTable
                dtRes = fResp.oRetObject


                If True Then
                    Dim structStkDet As New StockDetResponse
                    ReDim structStkDet.StkDetails(99)

                    Dim index As Integer = 0
                    For inlp As Integer = 0 To dtRes.Rows.Count - 1

                        ' The slot is reset with inlp Mod 100, in step with the (inlp + 1) Mod 100
                        ' flush below.
                        index = inlp Mod 100

                        With structStkDet.StkDetails(index)
                            .ScripName = dtRes.Rows(inlp).Item("ScripName").ToString
                            .ScripID = dtRes.Rows(inlp).Item("SCode").ToString

                            ' All six quantity columns are converted to Int64, and a DBNull in any
                            ' of them throws. Text columns use ToString and tolerate DBNull.
                            .CultShr = CType(dtRes.Rows(inlp).Item("CultShr"), Int64)
                            .Gratis = CType(dtRes.Rows(inlp).Item("Gratis"), Int64)
                            .CorpAct = CType(dtRes.Rows(inlp).Item("CorpAct"), Int64)
                            .PayoutShort = CType(dtRes.Rows(inlp).Item("PayOutShort"), Int64)
                            .DPCalleren = CType(dtRes.Rows(inlp).Item("DPCalleren"), Int64)
                            .DPGlobe = CType(dtRes.Rows(inlp).Item("DPGlobe"), Int64)

                            .Category = dtRes.Rows(inlp).Item("AorZCat").ToString

                            ' LastRate is scaled by 100, so 512.35 becomes 51235.
                            .LastRate = CDbl(dtRes.Rows(inlp).Item("LastRate")) * 100
                        End With

                        ' A full packet is flushed only if rows remain. For example, 200 rows send
                        ' rows 0 to 99 with SendComplete 0, and rows 100 to 199 then go out in the
                        ' final send with SendComplete 1.
                        If (inlp + 1) Mod 100 = 0 Then
                            If inlp <> dtRes.Rows.Count - 1 Then
                                structStkDet.SendComplete = 0
                                Call SendData2Clients(structStkDet, MessageCodes.msgStockDet, SocketID)
                                ReDim structStkDet.StkDetails(99)
                            End If
                        End If
                    Next

                    ' The closing packet is sent even for an empty table, as one packet with
                    ' SendComplete 1 and all slots empty.
                    structStkDet.SendComplete = 1
                    Call SendData2Clients(structStkDet, MessageCodes.msgStockDet, SocketID)
                End If
            Else
                Call SendInfoMsg(SocketID, fResp.Msg)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Call SendInfoMsg(SocketID, "Failed to Process Stock Details of the Client", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Returns a client's details in a ClientDetResponse with a single slot. The fetch takes the
    ''' trimmed client code and login ID, and replies or failures go through SendRMMsg.
    ''' </summary>
    Private Sub ProcessClientDetailsRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)

        Dim stClientDet As New ClientDetails
        Try
            Dim ClRequest As stClientRequest = Nothing
            ClRequest = CType(Bytes2Struct(Bytes2Process, ClRequest.GetType), stClientRequest)


            Dim fResp As FuncResponse = g_oclsDashBoard.FetchClientDetails(ClRequest.ClientCode.Trim, ClRequest.LoginID.Trim)
            If fResp.bStatus = True Then
                Dim dtRes As New DataTable
                dtRes = fResp.oRetObject


                If True Then
                    Dim structStkDet As New ClientDetResponse
                    ReDim structStkDet.ClDetails(0)

                    Dim index As Integer = 0
                    For inlp As Integer = 0 To dtRes.Rows.Count - 1

                        ' inlp Mod 1 is 0 for every row, and all fields are read from Rows(0).
                        ' Each pass therefore writes the first row's values into the only slot.
                        index = inlp Mod 1

                        With structStkDet.ClDetails(index)
                            .BranchName = dtRes.Rows(0).Item("BranchId").ToString.Trim
                            .ClientCode = dtRes.Rows(0).Item("ClientCode").ToString.Trim
                            .ClientName = dtRes.Rows(0).Item("ClientName").ToString.Trim
                            .Category = dtRes.Rows(0).Item("Category").ToString.Trim
                            .ProductName() = dtRes.Rows(0).Item("ProductName").ToString.Trim
                            .DPId = dtRes.Rows(0).Item("DPId").ToString.Trim
                            .POA = dtRes.Rows(0).Item("POA").ToString.Trim
                            .LAS = dtRes.Rows(0).Item("LAS").ToString.Trim
                            .PanNo = dtRes.Rows(0).Item("PanNo").ToString.Trim
                            .EmailId = dtRes.Rows(0).Item("EmailId").ToString.Trim
                            .RMName = dtRes.Rows(0).Item("RMName").ToString.Trim
                            .RMCode = dtRes.Rows(0).Item("RMCode").ToString.Trim
                            .MACode = dtRes.Rows(0).Item("MACode").ToString.Trim
                            .MAName = dtRes.Rows(0).Item("MAName").ToString.Trim
                        End With

                        If (inlp + 1) Mod 100 = 0 Then
                            If inlp <> dtRes.Rows.Count - 1 Then
                                structStkDet.SendComplete = 0
                                Call SendData2Clients(structStkDet, MessageCodes.msgClientDet, SocketID)
                                ReDim structStkDet.ClDetails(0)
                            End If
                        End If
                    Next

                    ' The closing send carries SendComplete 1. With no rows returned, the single
                    ' slot is sent with its default values.
                    structStkDet.SendComplete = 1
                    Call SendData2Clients(structStkDet, MessageCodes.msgClientDet, SocketID)
                End If
            Else
                ' No message code is passed here, so SendRMMsg leaves the reply's MsgCd at its
                ' default.
                Call SendRMMsg(SocketID, fResp.Msg)
            End If
        Catch ex As Exception
            stClientDet = Nothing
            ErrorLog(ex)
            Call SendRMMsg(SocketID, "Failed to Process Client Details Request ", Msgcd)
        End Try

    End Sub

    ''' <summary>
    ''' Sends a client's cash or F&amp;O positions in packets of 30 rows, with a Pktcount that
    ''' counts down and the ledger balance attached. The trimmed Seg chooses the message code: "F"
    ''' gives msgResFNOPosn, and "C" or any other value gives msgResCashPosn. UpdateGrid records the
    ''' request before the fetch result is checked.
    ''' </summary>
    Public Sub ProcessDBClientRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim fResp As New FuncResponse
        Dim Seg As String
        Try

            Dim ClRequest As stClientRequest = Nothing
            ClRequest = CType(Bytes2Struct(Bytes2Process, ClRequest.GetType), stClientRequest)

            Seg = ClRequest.Seg.Trim
            ' The last argument, True, is passed as given. The result's oRetObject is used as a
            ' stClientDetails holding both the rows and the ledger balance.
            fResp = g_oBusLogic.getClientPositionCF(ClRequest.ClientCode.Trim, ClRequest.LoginID.Trim, Seg, True)

            UpdateGrid(SocketID, "Cash FNO Posn Req For " & ClRequest.ClientCode.Trim, ClRequest.LoginID.Trim, "", "")

            If fResp.bStatus = True Then
                Dim stClientDetails As stClientDetails = CType(fResp.oRetObject, stClientDetails)
                Dim IsRecWithinSamePkt As Boolean = False
                Dim stClientPosnResponse As New stClientPositionResponse
                Dim PktCount As Integer = 0
                Dim DtClDetails As DataTable = Nothing

                ' The countdown starts at the number of 30-row packets. For example, 31 rows give
                ' PktCount 2.
                PktCount = Math.Ceiling(stClientDetails.dtClientData.Rows.Count / 30)
                stClientPosnResponse.Pktcount = PktCount
                ReDim stClientPosnResponse.stClientPosnRespData(29)
                ' The ledger balance is set once. Because the same structure is resent, every
                ' packet of the stream carries it.
                stClientPosnResponse.LedgerBalance = stClientDetails.LedgerBal

                DtClDetails = stClientDetails.dtClientData

                Dim PositionCount As Integer = 0
                For i As Integer = 0 To DtClDetails.Rows.Count - 1
                    ' The 30th row of a block arrives with PositionCount 29. It is written into
                    ' slot 29 before the send, so a full packet holds 30 rows. For example, with
                    ' 31 rows, row 29 goes out with Pktcount 1, and row 30 starts a new packet at
                    ' slot 0.
                    If PositionCount = 29 Then
                        IsRecWithinSamePkt = False
                        PktCount -= 1
                        stClientPosnResponse.Pktcount = PktCount
                        ' ConvertDtSttoStru fills slot PositionCount of the response from one
                        ' DataRow.
                        Call ConvertDtSttoStru(stClientPosnResponse, DtClDetails.Rows(i), PositionCount, False)
                        If Seg = "C" Then
                            Call SendData2Clients(stClientPosnResponse, MessageCodes.msgResCashPosn, SocketID)
                        ElseIf Seg = "F" Then
                            Call SendData2Clients(stClientPosnResponse, MessageCodes.msgResFNOPosn, SocketID)
                        Else
                            Call SendData2Clients(stClientPosnResponse, MessageCodes.msgResCashPosn, SocketID)
                        End If
                        ' A fresh array is created after each send so the next packet does not
                        ' carry the previous packet's rows.
                        ReDim stClientPosnResponse.stClientPosnRespData(29)
                        PositionCount = 0
                    Else
                        IsRecWithinSamePkt = True
                        Call ConvertDtSttoStru(stClientPosnResponse, DtClDetails.Rows(i), PositionCount, False)
                        PositionCount += 1

                    End If
                Next

                ' A final send happens only when the last row went into a packet that was not yet
                ' full. With 60 rows, row 59 fills the second packet and sends it with Pktcount 0,
                ' so no extra send follows. With no rows at all, the client receives no packet.
                If IsRecWithinSamePkt = True Then
                    PktCount -= 1
                    stClientPosnResponse.Pktcount = PktCount
                    If Seg = "C" Then
                        Call SendData2Clients(stClientPosnResponse, MessageCodes.msgResCashPosn, SocketID)
                    ElseIf Seg = "F" Then
                        Call SendData2Clients(stClientPosnResponse, MessageCodes.msgResFNOPosn, SocketID)
                    Else
                        Call SendData2Clients(stClientPosnResponse, MessageCodes.msgResCashPosn, SocketID)
                    End If
                End If
            Else
                Call SendRMMsg(SocketID, fResp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' If the failure happened before the fetch, fResp is still the empty New FuncResponse.
            ' SendRMMsg then replaces the blank message with its default text.
            Call SendRMMsg(SocketID, fResp.Msg, Msgcd)
        End Try

    End Sub

    ''' <summary>
    ''' Sends one intraday summary record built from the first row of FetchIntraSummaryReport. Each
    ''' numeric column that is Nothing or DBNull is sent as 0, and each string column as an empty
    ''' string. An empty result makes Rows(0) throw, so the client gets the failure text with the
    ''' request's Msgcd.
    ''' </summary>
    Private Sub ProcessIntraSummaryRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)

        Dim stClientDet As New ClientDetails
        Try
            Dim ClRequest As stClientRequest = Nothing
            ClRequest = CType(Bytes2Struct(Bytes2Process, ClRequest.GetType), stClientRequest)


            Dim fResp As FuncResponse = g_oclsDashBoard.FetIntraSummaryReport(ClRequest.ClientCode.Trim, ClRequest.LoginID.Trim)
            If fResp.bStatus = True Then
                Dim dtRes As New DataTable
                dtRes = fResp.oRetObject

                If True Then
                    Dim structStkDet As New ClientIntraDetResponse
                    ReDim structStkDet.ClDetails(0)

                    Dim index As Integer = 0
                    With structStkDet.ClDetails(index)
                        ' Numeric figures are scaled by 100 after the null checks. For example, a
                        ' LedgerBal of 2500.75 is packed as 250075, and a DBNull LedgerBal is
                        ' packed as 0.
                        If IsNothing(dtRes.Rows(0).Item("LedgerBal")) = False AndAlso IsDBNull(dtRes.Rows(0).Item("LedgerBal")) = False Then
                            .LedBal = CDbl(dtRes.Rows(0).Item("LedgerBal")) * 100
                        Else
                            .LedBal = 0
                        End If

                        If IsNothing(dtRes.Rows(0).Item("FNOPosition")) = False AndAlso IsDBNull(dtRes.Rows(0).Item("FNOPosition")) = False Then
                            .FNOPos = CDbl(dtRes.Rows(0).Item("FNOPosition")) * 100
                        Else
                            .FNOPos = 0
                        End If

                        If IsNothing(dtRes.Rows(0).Item("FNOMTM")) = False AndAlso IsDBNull(dtRes.Rows(0).Item("FNOMTM")) = False Then
                            .FNOM2M = CDbl(dtRes.Rows(0).Item("FNOMTM")) * 100
                        Else
                            .FNOM2M = 0
                        End If

                        If IsNothing(dtRes.Rows(0).Item("ShortSell")) = False AndAlso IsDBNull(dtRes.Rows(0).Item("ShortSell")) = False Then
                            .ShortBal = CDbl(dtRes.Rows(0).Item("ShortSell")) * 100
                        Else
                            .ShortBal = 0
                        End If

                        If IsNothing(dtRes.Rows(0).Item("GrossMargin")) = False AndAlso IsDBNull(dtRes.Rows(0).Item("GrossMargin")) = False Then
                            .GrossMargin = CDbl(dtRes.Rows(0).Item("GrossMargin")) * 100
                        Else
                            .GrossMargin = 0
                        End If

                        If IsNothing(dtRes.Rows(0).Item("ACat")) = False AndAlso IsDBNull(dtRes.Rows(0).Item("ACat")) = False Then
                            .ACat = CDbl(dtRes.Rows(0).Item("ACat")) * 100
                        Else
                            .ACat = 0
                        End If

                        If IsNothing(dtRes.Rows(0).Item("ACatAHC")) = False AndAlso IsDBNull(dtRes.Rows(0).Item("ACatAHC")) = False Then
                            .ACatAHC = CDbl(dtRes.Rows(0).Item("ACatAHC")) * 100
                        Else
                            .ACatAHC = 0
                        End If

                        If IsNothing(dtRes.Rows(0).Item("NetMargin")) = False AndAlso IsDBNull(dtRes.Rows(0).Item("NetMargin")) = False Then
                            .NetMargin = CDbl(dtRes.Rows(0).Item("NetMargin")) * 100
                        Else
                            .NetMargin = 0
                        End If

                        If IsNothing(dtRes.Rows(0).Item("ZCat")) = False AndAlso IsDBNull(dtRes.Rows(0).Item("ZCat")) = False Then
                            .ZCat = CDbl(dtRes.Rows(0).Item("ZCat")) * 100
                        Else
                            .ZCat = 0
                        End If

                        If IsNothing(dtRes.Rows(0).Item("VCat")) = False AndAlso IsDBNull(dtRes.Rows(0).Item("VCat")) = False Then
                            .VCat = CDbl(dtRes.Rows(0).Item("VCat")) * 100
                        Else
                            .VCat = 0
                        End If

                        If IsNothing(dtRes.Rows(0).Item("Released")) = False AndAlso IsDBNull(dtRes.Rows(0).Item("Released")) = False Then
                            .Released = CDbl(dtRes.Rows(0).Item("Released")) * 100
                        Else
                            .Released = 0
                        End If

                        If IsNothing(dtRes.Rows(0).Item("LiquidatedValue")) = False AndAlso IsDBNull(dtRes.Rows(0).Item("LiquidatedValue")) = False Then
                            .LiquidateValue = CDbl(dtRes.Rows(0).Item("LiquidatedValue")) * 100
                        Else
                            .LiquidateValue = 0
                        End If

                        If IsNothing(dtRes.Rows(0).Item("PerC")) = False AndAlso IsDBNull(dtRes.Rows(0).Item("PerC")) = False Then
                            .PerC = CDbl(dtRes.Rows(0).Item("PerC")) * 100
                        Else
                            .PerC = 0
                        End If


                        ' The string fields RiskType and Lineage are copied as text and are not
                        ' scaled.
                        If IsNothing(dtRes.Rows(0).Item("RiskType")) = False AndAlso IsDBNull(dtRes.Rows(0).Item("RiskType")) = False Then
                            .RiskType = dtRes.Rows(0).Item("RiskType").ToString
                        Else
                            .RiskType = ""
                        End If

                        If IsNothing(dtRes.Rows(0).Item("Lineage")) = False AndAlso IsDBNull(dtRes.Rows(0).Item("Lineage")) = False Then
                            .Lineage = dtRes.Rows(0).Item("Lineage").ToString
                        Else
                            .Lineage = ""
                        End If

                    End With

                    ' The summary always fits in one packet, so it goes out directly with
                    ' SendComplete 1.
                    structStkDet.SendComplete = 1
                    Call SendData2Clients(structStkDet, MessageCodes.msgIntraDetRes, SocketID)
                    ReDim structStkDet.ClDetails(0)
                End If
            Else
                Call SendInfoMsg(SocketID, fResp.Msg)
            End If
        Catch ex As Exception
            stClientDet = Nothing
            ErrorLog(ex)
            Call SendInfoMsg(SocketID, "Failed to Process IntraDay Summary Request ", Msgcd)
        End Try

    End Sub

    ''' <summary>
    ''' Streams the rows of getClientData for the whole request in 30-row ClientDBBODResponse
    ''' packets, with SendComplete 0 on intermediate packets and 1 on the last. iReport chooses the
    ''' message code: CO has its own code, and HL, BN and PL share msgResDashBNCLient. Any other
    ''' iReport sends nothing at all.
    ''' </summary>
    Private Sub ProcessClientDataReq(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)


        Dim stClientDet As New ClientDetails
        Try
            Dim ClRequest As stClientRequest = Nothing
            ClRequest = CType(Bytes2Struct(Bytes2Process, ClRequest.GetType), stClientRequest)

            Dim sMsgCode As String = ""


            Dim fResp As FuncResponse = g_oclsDashBoard.getClientData(ClRequest)
            If fResp.bStatus = True Then
                Dim dtRes As New DataTable
                Dim StDashBoardDet As New stClientDetails
                StDashBoardDet = fResp.oRetObject
                dtRes = StDashBoardDet.dtClientData

                Dim structSendbod As New ClientDBBODResponse
                ReDim structSendbod.RealTimeClientData(29)
                Dim index As Integer = 0

                With structSendbod
                    For inlp As Integer = 0 To dtRes.Rows.Count - 1
                        ' iCnt is reset with inlp Mod 30, in step with the 30-row flush test
                        ' below.
                        Dim iCnt As Integer = inlp Mod 30
                        With structSendbod.RealTimeClientData(iCnt)
                            .BSEScripCode = dtRes.Rows(inlp).Item("ScripCode").ToString
                            .SymbolSeries = dtRes.Rows(inlp).Item("SymbolSeries").ToString
                            ' Columns map to differently named fields: DP to BOD, BEN to BuyQty
                            ' and COLL to SellQty. The values are assigned without explicit
                            ' conversion.
                            .BOD = dtRes.Rows(inlp).Item("DP")
                            .BuyQty = dtRes.Rows(inlp).Item("BEN")
                            .SellQty = dtRes.Rows(inlp).Item("COLL")
                            .Rate = dtRes.Rows(inlp).Item("Rate")
                            ' TotalValueAHC is optional. IndexOf returns -1 when the column is
                            ' absent, and TotValAHC then stays at its default.
                            If dtRes.Columns.IndexOf("TotalValueAHC") <> -1 Then .TotValAHC = dtRes.Rows(inlp).Item("TotalValueAHC")
                        End With

                        ' With 60 rows, rows 0 to 29 go out with SendComplete 0, and rows 30 to 59
                        ' are left for the closing send with SendComplete 1.
                        If (inlp + 1) Mod 30 = 0 Then
                            If inlp <> dtRes.Rows.Count - 1 Then
                                structSendbod.SendComplete = 0
                                ' iReport is compared with the enum members' GetHashCode values.
                                ' Only HL, CO, BN and PL produce a send.
                                Select Case ClRequest.iReport
                                    Case frmDashBoard.eDBClientReport.HL.GetHashCode
                                        sMsgCode = "HL"
                                        Call SendData2Clients(structSendbod, MessageCodes.msgResDashBNCLient, SocketID)
                                    Case frmDashBoard.eDBClientReport.CO.GetHashCode
                                        sMsgCode = "CO"
                                        Call SendData2Clients(structSendbod, MessageCodes.msgResDashBCORankingClientWise, SocketID)
                                    Case frmDashBoard.eDBClientReport.BN.GetHashCode
                                        sMsgCode = "BN"
                                        Call SendData2Clients(structSendbod, MessageCodes.msgResDashBNCLient, SocketID)
                                    Case frmDashBoard.eDBClientReport.PL.GetHashCode
                                        sMsgCode = "PL"
                                        Call SendData2Clients(structSendbod, MessageCodes.msgResDashBNCLient, SocketID)
                                End Select
                                ReDim structSendbod.RealTimeClientData(29)
                            End If
                        End If
                    Next


                    structSendbod.SendComplete = 1
                    Select Case ClRequest.iReport
                        Case frmDashBoard.eDBClientReport.HL.GetHashCode
                            sMsgCode = "HL"
                            Call SendData2Clients(structSendbod, MessageCodes.msgResDashBNCLient, SocketID)
                        Case frmDashBoard.eDBClientReport.CO.GetHashCode
                            sMsgCode = "CO"
                            Call SendData2Clients(structSendbod, MessageCodes.msgResDashBCORankingClientWise, SocketID)
                        Case frmDashBoard.eDBClientReport.BN.GetHashCode
                            sMsgCode = "BN"
                            Call SendData2Clients(structSendbod, MessageCodes.msgResDashBNCLient, SocketID)
                        Case frmDashBoard.eDBClientReport.PL.GetHashCode
                            sMsgCode = "PL"
                            Call SendData2Clients(structSendbod, MessageCodes.msgResDashBNCLient, SocketID)
                    End Select
                End With
            Else
                Call SendRMMsg(SocketID, fResp.Msg)
            End If
        Catch ex As Exception
            stClientDet = Nothing
            ErrorLog(ex)
            ' This failure text names ProcessBytesResDashBoard, but it is sent with this request's
            ' Msgcd.
            Call SendRMMsg(SocketID, "Failed to Process 'ProcessBytesResDashBoard'", Msgcd)
        End Try

    End Sub

    ''' <summary>
    ''' Streams a client's trades in 50-row TradePositionRes packets with a countdown Pktcount
    ''' ending at 0. The fetch uses the trimmed client code and login ID. Failures are reported
    ''' through SendRMMsg.
    ''' </summary>
    Public Sub ProcessClientTradesReq(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)

        Try
            Dim ClRequest As stClientRequest = Nothing
            ClRequest = CType(Bytes2Struct(Bytes2Process, ClRequest.GetType), stClientRequest)

            Dim fResp As FuncResponse = g_oclsDashBoard.GetClientTrades(ClRequest.ClientCode.Trim, ClRequest.LoginID.Trim)

            If fResp.bStatus = True Then
                Dim dtRes As New DataTable
                dtRes = fResp.oRetObject

                Dim stClTrdRes As New TradePositionRes
                ReDim stClTrdRes.TradePos(49)

                ' For example, 120 trades give Pktcount 3, and the packets carry 2, 1 and 0.
                stClTrdRes.Pktcount = Math.Ceiling(dtRes.Rows.Count / 50)
                Dim index As Integer = 0

                For j As Integer = 0 To dtRes.Rows.Count - 1
                    index = j Mod 50

                    With stClTrdRes.TradePos(index)
                        .Branchcode = CType(dtRes.Rows(j).Item("BranchId").ToString, String)
                        .ClientCode = CType(dtRes.Rows(j).Item("ClientCode").ToString, String)
                        .ScripCode = dtRes.Rows(j).Item("ScripCode").ToString
                        .ScripCodeNse = dtRes.Rows(j).Item("ScripCodeNse").ToString
                        .SymbolSeries = dtRes.Rows(j).Item("SymbolSeries").ToString
                        .Series = dtRes.Rows(j).Item("Series").ToString
                        .Buysell = CShort(dtRes.Rows(j).Item("Buysell"))
                        .TradedQty = CLng(dtRes.Rows(j).Item("TradeQty"))
                        ' The trade price is scaled by 100. Quantity, order number, trade number
                        ' and terminal ID are converted to Long, so a DBNull in any of them
                        ' throws.
                        .TradePrice = CDbl(dtRes.Rows(j).Item("TrdPrice")) * 100
                        .OrderNo = CLng(dtRes.Rows(j).Item("OrderNo"))

                        ' The order time is converted with CDate and then passed through
                        ' SecondsFrom1980 before packing.
                        .Ordertime = SecondsFrom1980(CDate(dtRes.Rows(j).Item("Ordertime")))
                        .TradeNo = CLng(dtRes.Rows(j).Item("TradeNo"))
                        .TerminalID = CLng(dtRes.Rows(j).Item("TerminalID"))
                    End With

                    ' A full block is flushed only if more rows follow. With exactly 100 trades,
                    ' the first packet carries 1 and the second is left for the closing send with
                    ' 0.
                    If (j + 1) Mod 50 = 0 Then
                        If Not (j = dtRes.Rows.Count - 1) Then
                            stClTrdRes.Pktcount = stClTrdRes.Pktcount - 1
                            Call SendData2Clients(stClTrdRes, MessageCodes.msgResDashClientTrades, SocketID)
                            ReDim stClTrdRes.TradePos(49)
                        End If
                    End If
                Next
                stClTrdRes.Pktcount = 0
                Call SendData2Clients(stClTrdRes, MessageCodes.msgResDashClientTrades, SocketID)
            Else
                Call SendRMMsg(SocketID, fResp.Msg)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Call SendRMMsg(SocketID, "Unable to Process client Trades Request", Msgcd)
        End Try

    End Sub

    ''' <summary>
    ''' Sends a client's per-scrip margins in 50-row packets, reusing the TradePositionRes layout.
    ''' The client code is trimmed before the fetch, and failures go through SendRMMsg.
    ''' </summary>
    Public Sub ProcessClientMgnData(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim ClRequest As stClientRequest = Nothing
            ClRequest = CType(Bytes2Struct(Bytes2Process, ClRequest.GetType), stClientRequest)

            Dim fResp As FuncResponse = g_oclsDashBoard.GetClientMargin(ClRequest.ClientCode.Trim)
            If fResp.bStatus = True Then
                Dim dtRes As New DataTable
                dtRes = fResp.oRetObject

                Dim stClTrdRes As New TradePositionRes
                ReDim stClTrdRes.TradePos(49)

                stClTrdRes.Pktcount = Math.Ceiling(dtRes.Rows.Count / 50)
                Dim index As Integer = 0

                For j As Integer = 0 To dtRes.Rows.Count - 1
                    index = j Mod 50

                    With stClTrdRes.TradePos(index)
                        .ScripName = dtRes.Rows(j).Item("ScripName").ToString
                        ' The trade fields carry margin figures here: TradePrice holds SpanMgn×100
                        ' and TradeNo holds ExposureMgn×100. For example, a SpanMgn of 1500.5 is
                        ' sent in TradePrice as 150050.
                        .TradePrice = CDbl(dtRes.Rows(j).Item("SpanMgn")) * 100
                        .TradeNo = CDbl(dtRes.Rows(j).Item("ExposureMgn")) * 100
                    End With

                    ' As in the trades stream, a full packet holding the last row is left for the
                    ' final send, so exactly 100 rows give packets carrying 1 and 0.
                    If (j + 1) Mod 50 = 0 AndAlso j <> dtRes.Rows.Count - 1 Then
                        stClTrdRes.Pktcount = stClTrdRes.Pktcount - 1
                        Call SendData2Clients(stClTrdRes, MessageCodes.msgResDashClientMgn, SocketID)
                        ReDim stClTrdRes.TradePos(49)
                    End If
                Next
                ' The closing packet is sent even when there are no rows, as one empty packet with
                ' Pktcount 0.
                stClTrdRes.Pktcount = 0
                Call SendData2Clients(stClTrdRes, MessageCodes.msgResDashClientMgn, SocketID)
            Else
                Call SendRMMsg(SocketID, fResp.Msg)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Call SendRMMsg(SocketID, "Unable to Process Margin Details", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends an ErrorMessage to the socket under msgResDashBRMMsg and notes it in the log file.
    ''' Exceptions are only logged. In VB, a Nothing message also compares equal to "", so both
    ''' blank and Nothing text fall back to the default sentence.
    ''' </summary>
    Private Sub SendRMMsg(ByVal SocketID As Integer, ByVal Msg As String, Optional ByVal MsgCd As MessageCodes = 0)
        Try
            Dim stErrMsg As New ErrorMessage
            If Msg <> "" Then
                stErrMsg.ErrorMessage = Msg
            Else
                stErrMsg.ErrorMessage = "Unable to Process your Request."
            End If
            ' MsgCd defaults to 0, which means no code is given. In that case the field in the
            ' reply is left at its default.
            If MsgCd <> 0 Then stErrMsg.MsgCd = MsgCd
            Call SendData2Clients(stErrMsg, MessageCodes.msgResDashBRMMsg, SocketID)
            UpdateLogFile("Information Msg Sent to " & CStr(SocketID))
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

End Module
