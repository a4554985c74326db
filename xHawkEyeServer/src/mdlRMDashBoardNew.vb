' Routes dashboard requests that arrive on a socket to handlers. Each handler decodes the request
' bytes into a request structure, asks the shared business-logic object for a DataTable, and
' streams its rows back to the same socket as fixed-size packets. ProcessBytesResRMDeshBoardNew is
' the entry point. Some message codes fan out to several handlers, so one request can produce
' several separate reply streams, each under its own message code. Every streaming handler counts
' down Pktcount per packet and ends with a packet whose Pktcount is 0, even when the table has no
' rows. The exchange and segment handlers share the module-level table g_dtExch.
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports ClientServer.mdlCommon
Imports xHawkEyeStructures
Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeStructures.mdlStructureSalesMisEVNOBEX
Imports xHawkEyeDataLayer
Module mdlRMDashBoardNew
    ''' <summary>
    ''' Shared by ProcessGetSalesMisExchData and ProcessGetSalesMisSegData. Each call replaces it
    ''' with the latest business-layer result, so it holds whichever of the two lists was fetched
    ''' last.
    ''' </summary>
    Public g_dtExch As New DataTable
    ''' <summary>
    ''' Dispatches one decoded message to its handler(s), passing the raw bytes on unchanged so each
    ''' handler can parse its own request structure. Returns False only for a code this module does
    ''' not handle, so the caller can try other dispatchers.
    ''' </summary>
    Public Function ProcessBytesResRMDeshBoardNew(ByVal BytesRes As Byte(), ByVal SocketID As Integer, ByVal Msgcd As MessageCodes) As Boolean
        ' Starts at True, so a recognised code still reports True if its handler throws; the
        ' exception is only logged.
        ProcessBytesResRMDeshBoardNew = True

        Try
            ' Several branches pass a fixed message code rather than Msgcd. The handlers use it
            ' only in error replies, because success packets carry codes hard-wired inside each
            ' handler.
            Select Case Msgcd
                Case MessageCodes.GetIntradaySnapShot
                    IntradaySnapShot(BytesRes, SocketID, MessageCodes.GetIntradaySnapShot)
                Case MessageCodes.GetScripMovement
                    ProcessScripMovementReq(BytesRes, SocketID, MessageCodes.GetScripMovement)
                Case MessageCodes.GetMISTurnoverReq
                    ProcessMISTurnoverReq(BytesRes, SocketID, MessageCodes.GetMISTurnoverReq)
                Case MessageCodes.GetSalesMisExchange
                    ProcessGetSalesMisExchData(BytesRes, SocketID, MessageCodes.GetSalesMisExchange)
                Case MessageCodes.GetSalesMisSegment
                    ProcessGetSalesMisSegData(BytesRes, SocketID, MessageCodes.GetSalesMisSegment)
                Case MessageCodes.GetBrokGridData
                    ProcessMISData(BytesRes, SocketID, MessageCodes.GetBrokGridData)
                Case MessageCodes.GETSCRIPMOVEMENTREQSEG
                    ProcessScripMovementReqSeg(BytesRes, SocketID, MessageCodes.GETSCRIPMOVEMENTREQSEG)
                Case MessageCodes.GETRMBMPERF
                    ProcessRMBMPerf(BytesRes, SocketID, MessageCodes.GETRMBMPERF)
                    ' One GETRMBMPERF request yields two streams. The first is sent under
                    ' GETRMBMPERF, the second under GETBMPERF, and the client sees them in this
                    ' order.
                    ProcessBMPerf(BytesRes, SocketID, MessageCodes.GETRMBMPERF)
                Case MessageCodes.GETCLIPARTICIPATION
                    ProcessCliParticipation(BytesRes, SocketID, MessageCodes.GETCLIPARTICIPATION)
                Case MessageCodes.GetDealerData
                    ProcessDealerData(BytesRes, SocketID, MessageCodes.GetDealerData)
                ' Unknown codes are left for other code to handle; nothing is sent to the socket
                ' here.
                Case Else
                    ProcessBytesResRMDeshBoardNew = False
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Builds the whole intraday dashboard from one request. The same bytes are decoded eight
    ''' times, once per section, and each section is streamed under its own message code in the
    ''' order listed.
    ''' </summary>
    Public Function IntradaySnapShot(ByVal Bytes2Process() As Byte, ByVal iSocketId As Integer, ByVal MsgCd As mdlStructures.MessageCodes) As Boolean
        Try
            ' Each call below has its own Try/Catch that logs and sends an error message. A
            ' failing section therefore does not stop the sections after it, and the client may
            ' get a mix of data streams and error replies.
            ProcessIntradaySnapShot(Bytes2Process, iSocketId, mdlStructures.MessageCodes.GETINTRADAYSNAPSHOT)
            ProcessCommentary(Bytes2Process, iSocketId, mdlStructures.MessageCodes.GETCOMMENTARY)
            ProcessWebLink(Bytes2Process, iSocketId, mdlStructures.MessageCodes.GETWEBLINK)
            ProcessScripMovementReq(Bytes2Process, iSocketId, mdlStructures.MessageCodes.GETSCRIPMOVEMENTREQ)
            ProcessMISBPT(Bytes2Process, iSocketId, mdlStructures.MessageCodes.GETMISBPT)
            ProcessTurnoverEvnobex(Bytes2Process, iSocketId, mdlStructures.MessageCodes.GETTURNOVERBPT)
            ProcessSegWisePerf(Bytes2Process, iSocketId, mdlStructures.MessageCodes.GETSEGWISEPERF)
            ProcessRMPerf(Bytes2Process, iSocketId, mdlStructures.MessageCodes.GETRMPERF)

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Answers one request with two streams, the MIS group rows followed by the turnover rows. Both
    ''' handlers decode the same request bytes independently.
    ''' </summary>
    Public Sub ProcessMISTurnoverReq(ByVal Bytes2Process() As Byte, ByVal iSocketId As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Try
            ' ProcessMISReq sends its data under GetMISTurnoverReq. The GetMIS code passed here
            ' shows up only in its error replies.
            ProcessMISReq(Bytes2Process, iSocketId, mdlStructures.MessageCodes.GetMIS)
            ' Runs even if the MIS stream failed, because ProcessMISReq catches its own
            ' exceptions.
            ProcessTurnoverReq(Bytes2Process, iSocketId, mdlStructures.MessageCodes.GetTurnover)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Streams per-segment client counts, turnover split and funds/margin in packets of up to 100
    ''' rows. This is the same packing scheme used by most handlers below.
    ''' </summary>
    Private Sub ProcessIntradaySnapShot(ByVal Bytes2Process() As Byte, ByVal iSocketId As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim stDataReq As New DataReqStructNew
        Try
            ' Bytes2Struct fills a fresh request structure from the raw bytes. The New instance
            ' above only supplies the type.
            stDataReq = Bytes2Struct(Bytes2Process, stDataReq.GetType)
            ' Overwrites whatever the client sent in StrValue1. The label then goes to the
            ' business layer in the request and is reused in the "No Data Found" reply.
            stDataReq.StrValue1 = "Intraday Snap Shot"
            Dim RetStruct As FuncResponse = g_oBusLogic.GetIntradaySnapShot(stDataReq)
            ' A false status means no table is streamed, only a single error message under the
            ' caller's MsgCd.
            If RetStruct.bStatus = True Then
                Dim dtData As New DataTable
                dtData = CType(RetStruct.oRetObject, DataTable)
                Dim stDataResponse As New stCDBDataResponseNew
                Dim i As Integer
                ' Allocates 100 default-valued slots, indexed 0 to 99. Slots not filled by rows
                ' are still sent as default entries.
                ReDim stDataResponse.stRespData(99)
                ' Pktcount starts as the number of packets needed. For example, 250 rows give
                ' Ceiling(2.5) = 3, and 0 rows give 0.
                stDataResponse.Pktcount = Math.Ceiling(dtData.Rows.Count / 100)
                For i = 0 To dtData.Rows.Count - 1
                    ' Slot within the current packet. Row 250 lands in slot 50 of the third
                    ' packet.
                    Dim j As Integer = Math.Truncate(i Mod 100)
                    Dim dr As DataRow = dtData.Rows(i)
                    With stDataResponse.stRespData(j)
                        .Segment = dr("Segment")
                        .TotalClients = dr("Totalclients")
                        .TradedClients = dr("ClientsTraded")
                        ' Scales Activation by 100 before sending, so 0.35 is sent as 35. The
                        ' remaining assignments rely on implicit conversion from the DataRow
                        ' Object values to the field types.
                        .ActLevPer = dr("Activation") * 100
                        .Intraday = dr("Intraday")
                        .Delivery = dr("Delivery")
                        .funds = CSng(dr("Funds"))
                        .Margin = CSng(dr("Margin"))
                        ' True after every 100th row (i = 99, 199, ...). The i <> 0 test never
                        ' changes the outcome, because i + 1 is a multiple of 100 only when i is
                        ' at least 99.
                        If ((i + 1) Mod 100) = 0 AndAlso (i <> 0) Then
                            ' A full packet is flushed here only if more rows follow. A full last
                            ' packet is left for the send after the loop, so it goes out with
                            ' Pktcount 0.
                            If i <> dtData.Rows.Count - 1 Then
                                ' Decremented before sending, so each packet carries the number of
                                ' packets still to come. With 250 rows the packets carry 2, 1 and
                                ' then 0.
                                stDataResponse.Pktcount -= 1
                                SendData2Clients(stDataResponse, MessageCodes.GETINTRADAYSNAPSHOT, iSocketId)
                                ' Replaces the array with fresh default slots, so leftover rows
                                ' from the previous packet are not resent in a partly filled final
                                ' packet.
                                ReDim stDataResponse.stRespData(99)
                            End If
                        End If

                    End With
                Next
                ' Forces 0 on the last packet whatever the countdown reached, marking the end of
                ' the stream. With 0 rows this lone packet holds only default slots.
                stDataResponse.Pktcount = 0
                SendData2Clients(stDataResponse, MessageCodes.GETINTRADAYSNAPSHOT, iSocketId)
            Else
                ' Only failures reported by the business layer end up here; exceptions go to the
                ' Catch below.
                SendErrorMsg(iSocketId, "No Data Found For " & stDataReq.StrValue1, MsgCd)
            End If
        Catch ex As Exception
            ' If an exception happens mid-loop, earlier packets have already been sent, so the
            ' client can get a partial stream followed by this error message.
            ErrorLog(ex)
            SendErrorMsg(iSocketId, "Unable to  Process ProcessIntraday values", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams scrip-wise quantity, rate and value rows in 100-row packets. It is called directly
    ''' for GetScripMovement and from IntradaySnapShot, but its packets are always tagged
    ''' GetScripMovement.
    ''' </summary>
    Public Sub ProcessScripMovementReq(ByVal Bytes2Process() As Byte, ByVal iSocketId As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim stDataReq As New DataReqStructNew
        Try
            stDataReq = Bytes2Struct(Bytes2Process, stDataReq.GetType)
            Dim RetStruct As FuncResponse = g_oBusLogic.GetScripMovementReq(stDataReq)
            If RetStruct.bStatus = True Then
                Dim dtData As New DataTable
                dtData = CType(RetStruct.oRetObject, DataTable)
                Dim stDataResponse As New stCDBDataResponseNew
                Dim i As Integer
                ReDim stDataResponse.stRespData(99)
                ' Same countdown as the other handlers: 100 rows give 1, and that single packet is
                ' sent after the loop with Pktcount 0.
                stDataResponse.Pktcount = Math.Ceiling(dtData.Rows.Count / 100)
                For i = 0 To dtData.Rows.Count - 1
                    Dim j As Integer = Math.Truncate(i Mod 100)
                    Dim dr As DataRow = dtData.Rows(i)
                    With stDataResponse.stRespData(j)
                        ' Column names are matched without regard to case by DataRow, so
                        ' "scripname" and "scripCode" must exist in the returned table, or the
                        ' lookup throws into the Catch.
                        .scripName = dr("scripname")
                        .scripcode = dr("scripCode")
                        .Qty = dr("QTY")
                        .Rate = dr("Rate")
                        .Value = dr("Value")
                        If ((i + 1) Mod 100) = 0 AndAlso (i <> 0) Then
                            If i <> dtData.Rows.Count - 1 Then
                                stDataResponse.Pktcount -= 1
                                SendData2Clients(stDataResponse, MessageCodes.GetScripMovement, iSocketId)
                                ReDim stDataResponse.stRespData(99)
                            End If
                        End If

                    End With
                Next
                stDataResponse.Pktcount = 0
                SendData2Clients(stDataResponse, MessageCodes.GetScripMovement, iSocketId)
            Else
                ' The error text reports the request's ScripPerc value rather than a fixed label.
                SendErrorMsg(iSocketId, "No Data Found For " & stDataReq.ScripPerc, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(iSocketId, "Unable to  Process ProcessScripMovement", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Segment-level counterpart of ProcessScripMovementReq with the same packing. It does not fill
    ''' Rate, so that field keeps its default in each slot.
    ''' </summary>
    Public Sub ProcessScripMovementReqSeg(ByVal Bytes2Process() As Byte, ByVal iSocketId As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim stDataReq As New DataReqStructNew
        Try
            stDataReq = Bytes2Struct(Bytes2Process, stDataReq.GetType)
            Dim RetStruct As FuncResponse = g_oBusLogic.GetScripMovementReqSeg(stDataReq)
            If RetStruct.bStatus = True Then
                Dim dtData As New DataTable
                dtData = CType(RetStruct.oRetObject, DataTable)
                Dim stDataResponse As New stCDBDataResponseNew
                Dim i As Integer
                ReDim stDataResponse.stRespData(99)
                stDataResponse.Pktcount = Math.Ceiling(dtData.Rows.Count / 100)
                For i = 0 To dtData.Rows.Count - 1
                    Dim j As Integer = Math.Truncate(i Mod 100)
                    Dim dr As DataRow = dtData.Rows(i)
                    With stDataResponse.stRespData(j)
                        .scripName = dr("scripname")
                        .scripcode = dr("scripCode")
                        .Qty = dr("QTY")
                        ' Value is copied as returned. No scaling is applied in this handler.
                        .Value = dr("Value")
                        If ((i + 1) Mod 100) = 0 AndAlso (i <> 0) Then
                            If i <> dtData.Rows.Count - 1 Then
                                stDataResponse.Pktcount -= 1
                                SendData2Clients(stDataResponse, MessageCodes.GETSCRIPMOVEMENTREQSEG, iSocketId)
                                ReDim stDataResponse.stRespData(99)
                            End If
                        End If

                    End With
                Next
                stDataResponse.Pktcount = 0
                SendData2Clients(stDataResponse, MessageCodes.GETSCRIPMOVEMENTREQSEG, iSocketId)
            Else
                SendErrorMsg(iSocketId, "No Data Found For " & stDataReq.ScripPerc, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(iSocketId, "Unable to  Process ProcessScripMovement", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams MIS group rows (AUM, revenue per client, activation level) for the GetMISTurnoverReq
    ''' combined request.
    ''' </summary>
    Private Sub ProcessMISReq(ByVal Bytes2Process() As Byte, ByVal iSocketId As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim stDataReq As New DataReqStructNew
        Try
            stDataReq = Bytes2Struct(Bytes2Process, stDataReq.GetType)
            ' Uses the business-layer call named for the combined MIS/turnover request, with the
            ' request exactly as the client sent it.
            Dim RetStruct As FuncResponse = g_oBusLogic.GetMISTurnoverReq(stDataReq)
            If RetStruct.bStatus = True Then
                Dim dtData As New DataTable
                dtData = CType(RetStruct.oRetObject, DataTable)
                Dim stDataResponse As New stCDBDataResponseNew
                Dim i As Integer
                ReDim stDataResponse.stRespData(99)
                stDataResponse.Pktcount = Math.Ceiling(dtData.Rows.Count / 100)
                For i = 0 To dtData.Rows.Count - 1
                    Dim j As Integer = Math.Truncate(i Mod 100)
                    Dim dr As DataRow = dtData.Rows(i)
                    With stDataResponse.stRespData(j)
                        .Group = dr("Group")
                        .AvgAum = dr("AvgAum")
                        .AvgRevPerClient = dr("AvgRevPerClient")
                        ' Divides by 100 here, whereas the intraday handlers multiply. A stored 35
                        ' is sent as 0.35.
                        .ActLevPer = dr("ActLevPer") / 100
                        ' The Level column is carried in the Value field of the response slot.
                        .Value = dr("Level")
                        If ((i + 1) Mod 100) = 0 AndAlso (i <> 0) Then
                            If i <> dtData.Rows.Count - 1 Then
                                stDataResponse.Pktcount -= 1
                                ' Packets are tagged GetMISTurnoverReq, not the MsgCd passed in
                                ' (GetMIS), which is used only in error replies.
                                SendData2Clients(stDataResponse, MessageCodes.GetMISTurnoverReq, iSocketId)
                                ReDim stDataResponse.stRespData(99)
                            End If
                        End If

                    End With
                Next
                stDataResponse.Pktcount = 0
                SendData2Clients(stDataResponse, MessageCodes.GetMISTurnoverReq, iSocketId)
            Else
                ' The error text reports the numeric iReport from the request.
                SendErrorMsg(iSocketId, "No Data Found For " & stDataReq.iReport, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(iSocketId, "Unable to  Process ProcessScripMovement", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Sends the list of exchange names in packets of 10 slots, reading from and replacing the
    ''' shared g_dtExch.
    ''' </summary>
    Sub ProcessGetSalesMisExchData(ByVal Bytes2Process() As Byte, ByVal iSocketId As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Try
            Dim stDataReq As New mdlStructureSalesMis.BrokGridDataReq
            stDataReq = Bytes2Struct(Bytes2Process, stDataReq.GetType)
            Dim RetStruct As FuncResponse = g_oBusLogic.GetSalesMisExch(stDataReq)
            ' The status flag is not consulted. The returned object is cast straight to a
            ' DataTable, and any failure in the cast or the loop lands in the Catch below.
            g_dtExch = CType(RetStruct.oRetObject, DataTable)
            Dim stGetExchType As New mdlStructureSalesMis.GetExchange
            ' These packets hold 10 slots, indexed 0 to 9, not the 100 used elsewhere.
            ReDim stGetExchType.stGetExchData(9)
            ' For example, 23 exchanges give Ceiling(2.3) = 3 packets: rows 0 to 9, rows 10 to 19,
            ' and a final packet with rows 20 to 22 in slots 0 to 2.
            stGetExchType.PktCount = CInt(Math.Ceiling(g_dtExch.Rows.Count / 10))
            For intCnt = 0 To g_dtExch.Rows.Count - 1
                Dim j As Integer = System.Math.Truncate(intCnt Mod 10)
                Dim dr As DataRow = g_dtExch.Rows(intCnt)
                With stGetExchType.stGetExchData(j)
                    ' Only the exchange name is sent. All other fields of the slot keep their
                    ' defaults.
                    .Exchange = dr("Exch")
                End With
                ' Flushes after every 10th row, unless that row is the last, in which case the
                ' send after the loop delivers it with PktCount 0.
                If ((intCnt + 1) Mod (10) = 0 AndAlso intCnt <> 0) Then
                    If intCnt <> g_dtExch.Rows.Count - 1 Then
                        stGetExchType.PktCount -= 1
                        SendData2Clients(stGetExchType, MessageCodes.GetSalesMisExchange, iSocketId)
                        ReDim stGetExchType.stGetExchData(9)
                    End If
                End If
            Next
            ' Closes the stream. When the table is empty this is the only packet, holding 10 empty
            ' slots.
            stGetExchType.PktCount = 0
            SendData2Clients(stGetExchType, MessageCodes.GetSalesMisExchange, iSocketId)
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(iSocketId, "Unable to Get Exchanges", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Same 10-slot list stream as ProcessGetSalesMisExchData, but for segments. It also overwrites
    ''' g_dtExch.
    ''' </summary>
    Sub ProcessGetSalesMisSegData(ByVal Bytes2Process() As Byte, ByVal iSocketId As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Try
            Dim stDataReq As New mdlStructureSalesMis.BrokGridDataReq
            stDataReq = Bytes2Struct(Bytes2Process, stDataReq.GetType)
            Dim RetStruct As FuncResponse = g_oBusLogic.GetSalesMissEG(stDataReq)
            ' Replaces the exchange list a previous call may have left in g_dtExch.
            g_dtExch = CType(RetStruct.oRetObject, DataTable)
            Dim stGetExchType As New mdlStructureSalesMis.GetExchange
            ReDim stGetExchType.stGetExchData(9)
            stGetExchType.PktCount = CInt(Math.Ceiling(g_dtExch.Rows.Count / 10))
            For intCnt = 0 To g_dtExch.Rows.Count - 1
                Dim j As Integer = System.Math.Truncate(intCnt Mod 10)
                Dim dr As DataRow = g_dtExch.Rows(intCnt)
                With stGetExchType.stGetExchData(j)
                    ' Segment names reuse the Exchange field of the GetExchange structure, so the
                    ' client reads them from the same field as exchange names.
                    .Exchange = dr("Segment")
                End With
                If ((intCnt + 1) Mod (10) = 0 AndAlso intCnt <> 0) Then
                    If intCnt <> g_dtExch.Rows.Count - 1 Then
                        stGetExchType.PktCount -= 1
                        SendData2Clients(stGetExchType, MessageCodes.GetSalesMisSegment, iSocketId)
                        ReDim stGetExchType.stGetExchData(9)
                    End If
                End If
            Next
            stGetExchType.PktCount = 0
            SendData2Clients(stGetExchType, MessageCodes.GetSalesMisSegment, iSocketId)
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(iSocketId, "Unable to Get Exchanges", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams the brokerage grid for a lineage and range, 100 rows per packet, using a
    ''' BrokGridDataReq request instead of DataReqStructNew.
    ''' </summary>
    Public Sub ProcessMISData(ByVal Bytes2Process() As Byte, ByVal iSocketId As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim stDataReq As New mdlStructureSalesMis.BrokGridDataReq
        Try
            stDataReq = Bytes2Struct(Bytes2Process, stDataReq.GetType)
            ' Arguments are passed by position, with iTo ahead of iFrom. Lineage is trimmed first,
            ' and a Nothing Lineage would throw into the Catch.
            Dim RetStruct As FuncResponse = g_oBusLogic.GetMISData(stDataReq.Lineage.Trim, stDataReq.iTo, stDataReq.iFrom, stDataReq.Eth, stDataReq.UserID, stDataReq.Exch, stDataReq.Designation)
            If RetStruct.bStatus Then
                Dim dtData As New DataTable
                dtData = CType(RetStruct.oRetObject, DataTable)
                Dim stBrokGridData As New mdlStructureSalesMis.BrokGridData
                ' This structure's array is named Data and is packed exactly like stRespData in
                ' the other handlers.
                ReDim stBrokGridData.Data(99)
                stBrokGridData.PktCount = Math.Ceiling(dtData.Rows.Count / 100)
                For intCnt As Integer = 0 To dtData.Rows.Count - 1
                    Dim j As Integer = System.Math.Truncate(intCnt Mod 100)
                    Dim dr As DataRow = dtData.Rows(intCnt)
                    With stBrokGridData.Data(j)
                        ' Explicit CType conversions here mean a DBNull or non-numeric cell throws
                        ' InvalidCastException. That ends the stream early and sends the error
                        ' message.
                        .EntityID = CType(dr("Group"), String)
                        .EntityName = CType(dr("ClientName"), String)
                        ' Converts AvgAum to Long and AvgRev to Double. Group becomes the EntityID
                        ' and Level the Designation text.
                        .TOVer = CType(dr("AvgAum"), Long)
                        .Brokerage = CType(dr("AvgRev"), Double)
                        .ActLevPer = CType(dr("ActLevPer"), Single)
                        .Designation = CStr(dr("Level"))
                    End With
                    ' Flush rule as in the other handlers: rows 99, 199, ... close a packet unless
                    ' they are the last row.
                    If ((intCnt + 1) Mod (100) = 0 AndAlso intCnt <> 0) Then
                        If intCnt <> dtData.Rows.Count - 1 Then
                            stBrokGridData.PktCount -= 1
                            SendData2Clients(stBrokGridData, MessageCodes.GetBrokGridData, iSocketId)
                            ReDim stBrokGridData.Data(99)
                        End If
                    End If
                Next
                stBrokGridData.PktCount = 0
                SendData2Clients(stBrokGridData, MessageCodes.GetBrokGridData, iSocketId)
            Else
                ' Lineage is trimmed again for the message, so surrounding spaces from the request
                ' never appear in the text.
                SendErrorMsg(iSocketId, "No Data Found For " & stDataReq.Lineage.Trim, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(iSocketId, "Unable to  Process BrokGridData", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Turnover stream for ProcessMISTurnoverReq. It reads DeliveryTO and IntradayTO, not the
    ''' Delivery and Intraday columns used by ProcessTurnoverEvnobex.
    ''' </summary>
    Private Sub ProcessTurnoverReq(ByVal Bytes2Process() As Byte, ByVal iSocketId As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        ' Packed in 100-row packets tagged GetTurnover. Only three fields per slot are filled; the
        ' rest keep their defaults.
        Dim stDataReq As New DataReqStructNew
        Try
            stDataReq = Bytes2Struct(Bytes2Process, stDataReq.GetType)
            Dim RetStruct As FuncResponse = g_oBusLogic.GetTurnoverReq(stDataReq)
            If RetStruct.bStatus = True Then
                Dim dtData As New DataTable
                dtData = CType(RetStruct.oRetObject, DataTable)
                Dim stDataResponse As New stCDBDataResponseNew
                Dim i As Integer
                ReDim stDataResponse.stRespData(99)
                stDataResponse.Pktcount = Math.Ceiling(dtData.Rows.Count / 100)
                For i = 0 To dtData.Rows.Count - 1
                    Dim j As Integer = Math.Truncate(i Mod 100)
                    Dim dr As DataRow = dtData.Rows(i)
                    With stDataResponse.stRespData(j)
                        ' Reads TotalClients here; ProcessTurnoverEvnobex reads the TOTCLIENTS
                        ' column instead.
                        .TotalClients = dr("TotalClients")
                        .Delivery = dr("DeliveryTO")
                        .Intraday = dr("IntradayTO")
                        If ((i + 1) Mod 100) = 0 AndAlso (i <> 0) Then
                            If i <> dtData.Rows.Count - 1 Then
                                stDataResponse.Pktcount -= 1
                                SendData2Clients(stDataResponse, MessageCodes.GetTurnover, iSocketId)
                                ReDim stDataResponse.stRespData(99)
                            End If
                        End If

                    End With
                Next
                stDataResponse.Pktcount = 0
                SendData2Clients(stDataResponse, MessageCodes.GetTurnover, iSocketId)
            Else
                SendErrorMsg(iSocketId, "No Data Found For " & stDataReq.iReport, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(iSocketId, "Unable to  Process ProcessMIS Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams client-participation rows (scrip, call levels and status) in 100-row packets.
    ''' StrValue1 is replaced with a label before the business call.
    ''' </summary>
    Private Sub ProcessCliParticipation(ByVal Bytes2Process() As Byte, ByVal iSocketId As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim stDataReq As New DataReqStructNew
        Try
            stDataReq = Bytes2Struct(Bytes2Process, stDataReq.GetType)
            ' The label is sent to the business layer and reused in the "No Data Found" message.
            stDataReq.StrValue1 = "Client ParticiPation"
            Dim RetStruct As FuncResponse = g_oBusLogic.GetClientParticipation(stDataReq)
            If RetStruct.bStatus = True Then
                Dim dtData As New DataTable
                dtData = CType(RetStruct.oRetObject, DataTable)
                Dim stDataResponse As New stCDBDataResponseNew
                Dim i As Integer
                ReDim stDataResponse.stRespData(99)
                stDataResponse.Pktcount = Math.Ceiling(dtData.Rows.Count / 100)
                For i = 0 To dtData.Rows.Count - 1
                    Dim j As Integer = Math.Truncate(i Mod 100)
                    Dim dr As DataRow = dtData.Rows(i)
                    With stDataResponse.stRespData(j)
                        .scripName = dr("scripname")
                        .scripcode = dr("scripCode")
                        ' Most fields are assigned through implicit conversion from the row's
                        ' Object values, so a cell that cannot convert to the field type throws
                        ' into the Catch.
                        .TotalClients = dr("TotalClients")
                        .Qty = dr("QTY")
                        .Value = dr("Value")
                        .Segment = dr("Segment")
                        ' The Mode column is carried in the Group field.
                        .Group = dr("Mode")
                        ' The BuySell column is carried in the SpersonName field, so the client
                        ' reads buy/sell from there.
                        .SpersonName = dr("BuySell")
                        .LTP = dr("LTP")
                        .EntityPrice = dr("EntityPrice")
                        .StopLoss = dr("StopLoss")
                        .Target = dr("Target")
                        .Status = dr("Status")
                        ' Datadt fills CallTime, converted implicitly to that field's type.
                        .CallTime = dr("Datadt")
                        If ((i + 1) Mod 100) = 0 AndAlso (i <> 0) Then
                            If i <> dtData.Rows.Count - 1 Then
                                stDataResponse.Pktcount -= 1
                                SendData2Clients(stDataResponse, MessageCodes.GETCLIPARTICIPATION, iSocketId)
                                ReDim stDataResponse.stRespData(99)
                            End If
                        End If

                    End With
                Next
                stDataResponse.Pktcount = 0
                SendData2Clients(stDataResponse, MessageCodes.GETCLIPARTICIPATION, iSocketId)
            Else
                SendErrorMsg(iSocketId, "No Data Found For " & stDataReq.StrValue1, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(iSocketId, "Unable to  Process ProcessClientParticipationt", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' First of the two streams for GETRMBMPERF: dealer target versus actual brokerage, 100 rows
    ''' per packet.
    ''' </summary>
    Private Sub ProcessRMBMPerf(ByVal Bytes2Process() As Byte, ByVal iSocketId As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim stDataReq As New DataReqStructNew
        Try
            stDataReq = Bytes2Struct(Bytes2Process, stDataReq.GetType)
            Dim RetStruct As FuncResponse = g_oBusLogic.GetRMBMPerform(stDataReq)
            If RetStruct.bStatus = True Then
                Dim dtData As New DataTable
                dtData = CType(RetStruct.oRetObject, DataTable)
                Dim stDataResponse As New stCDBDataResponseNew
                Dim i As Integer
                ReDim stDataResponse.stRespData(99)
                stDataResponse.Pktcount = Math.Ceiling(dtData.Rows.Count / 100)
                For i = 0 To dtData.Rows.Count - 1
                    Dim j As Integer = Math.Truncate(i Mod 100)
                    Dim dr As DataRow = dtData.Rows(i)
                    With stDataResponse.stRespData(j)
                        .DealerName = dr("DealerName")
                        .TgtBrok = dr("TGTBROK")
                        .ActBrok = dr("ACTBROK")
                        ' BROKDEV is multiplied by 100 before sending, so 0.12 becomes 12.
                        .BROKDEV = dr("BROKDEV") * 100

                        If ((i + 1) Mod 100) = 0 AndAlso (i <> 0) Then
                            If i <> dtData.Rows.Count - 1 Then
                                stDataResponse.Pktcount -= 1
                                SendData2Clients(stDataResponse, MessageCodes.GETRMBMPERF, iSocketId)
                                ReDim stDataResponse.stRespData(99)
                            End If
                        End If

                    End With
                Next
                stDataResponse.Pktcount = 0
                SendData2Clients(stDataResponse, MessageCodes.GETRMBMPERF, iSocketId)
            Else
                SendErrorMsg(iSocketId, "No Data Found For " & stDataReq.StrValue1, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(iSocketId, "Unable to  Process ProcessClientParticipationt", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Same row mapping as ProcessRMBMPerf, including the ×100 on BROKDEV, but fetched through
    ''' DealerData and tagged GetDealerData.
    ''' </summary>
    Private Sub ProcessDealerData(ByVal Bytes2Process() As Byte, ByVal iSocketId As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim stDataReq As New DataReqStructNew
        Try
            stDataReq = Bytes2Struct(Bytes2Process, stDataReq.GetType)
            ' The request is passed as decoded; StrValue1 is not overwritten, so the error text
            ' shows whatever the client sent.
            Dim RetStruct As FuncResponse = g_oBusLogic.DealerData(stDataReq)
            If RetStruct.bStatus = True Then
                Dim dtData As New DataTable
                dtData = CType(RetStruct.oRetObject, DataTable)
                Dim stDataResponse As New stCDBDataResponseNew
                Dim i As Integer
                ReDim stDataResponse.stRespData(99)
                stDataResponse.Pktcount = Math.Ceiling(dtData.Rows.Count / 100)
                For i = 0 To dtData.Rows.Count - 1
                    Dim j As Integer = Math.Truncate(i Mod 100)
                    Dim dr As DataRow = dtData.Rows(i)
                    With stDataResponse.stRespData(j)
                        .DealerName = dr("DealerName")
                        .TgtBrok = dr("TGTBROK")
                        .ActBrok = dr("ACTBROK")
                        ' Scaled by 100 as in ProcessRMBMPerf; ProcessDealerPERF copies the same
                        ' column unscaled.
                        .BROKDEV = dr("BROKDEV") * 100

                        If ((i + 1) Mod 100) = 0 AndAlso (i <> 0) Then
                            If i <> dtData.Rows.Count - 1 Then
                                stDataResponse.Pktcount -= 1
                                SendData2Clients(stDataResponse, MessageCodes.GetDealerData, iSocketId)
                                ReDim stDataResponse.stRespData(99)
                            End If
                        End If

                    End With
                Next
                stDataResponse.Pktcount = 0
                SendData2Clients(stDataResponse, MessageCodes.GetDealerData, iSocketId)
            Else
                SendErrorMsg(iSocketId, "No Data Found For " & stDataReq.StrValue1, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(iSocketId, "Unable to  Process Daeler Data", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Second stream for GETRMBMPERF: salesperson target versus actual acquisitions, tagged
    ''' GETBMPERF.
    ''' </summary>
    Private Sub ProcessBMPerf(ByVal Bytes2Process() As Byte, ByVal iSocketId As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim stDataReq As New DataReqStructNew
        Try
            stDataReq = Bytes2Struct(Bytes2Process, stDataReq.GetType)
            Dim RetStruct As FuncResponse = g_oBusLogic.GetBMPerform(stDataReq)
            If RetStruct.bStatus = True Then
                Dim dtData As New DataTable
                dtData = CType(RetStruct.oRetObject, DataTable)
                Dim stDataResponse As New stCDBDataResponseNew
                Dim i As Integer
                ReDim stDataResponse.stRespData(99)
                stDataResponse.Pktcount = Math.Ceiling(dtData.Rows.Count / 100)
                For i = 0 To dtData.Rows.Count - 1
                    Dim j As Integer = Math.Truncate(i Mod 100)
                    Dim dr As DataRow = dtData.Rows(i)
                    With stDataResponse.stRespData(j)
                        ' SPerson fills SpersonName; the acquisition target and actual are copied
                        ' as returned.
                        .SpersonName = dr("SPerson")
                        .TgtAqs = dr("TGTAqs")
                        .ActAqs = dr("ACTAqs")
                        ' ACTDEV is multiplied by 100, so 0.5 is sent as 50.
                        .ACTDEV = dr("ACTDEV") * 100

                        If ((i + 1) Mod 100) = 0 AndAlso (i <> 0) Then
                            If i <> dtData.Rows.Count - 1 Then
                                stDataResponse.Pktcount -= 1
                                ' Tagged GETBMPERF, not the GETRMBMPERF it was dispatched under,
                                ' so the client can tell this stream from ProcessRMBMPerf's.
                                SendData2Clients(stDataResponse, MessageCodes.GETBMPERF, iSocketId)
                                ReDim stDataResponse.stRespData(99)
                            End If
                        End If

                    End With
                Next
                stDataResponse.Pktcount = 0
                SendData2Clients(stDataResponse, MessageCodes.GETBMPERF, iSocketId)
            Else
                SendErrorMsg(iSocketId, "No Data Found For " & stDataReq.StrValue1, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(iSocketId, "Unable to  Process ProcessClientParticipationt", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Dealer performance stream with the same four fields as ProcessRMBMPerf, labelled
    ''' "Dealerperformance" and tagged GETRMPERF.
    ''' </summary>
    Private Sub ProcessDealerPERF(ByVal Bytes2Process() As Byte, ByVal iSocketId As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim stDataReq As New DataReqStructNew
        Try
            stDataReq = Bytes2Struct(Bytes2Process, stDataReq.GetType)
            ' The label goes to the business layer and into the "No Data Found" reply.
            stDataReq.StrValue1 = "Dealerperformance"
            Dim RetStruct As FuncResponse = g_oBusLogic.GetDealerPerform(stDataReq)
            If RetStruct.bStatus = True Then
                Dim dtData As New DataTable
                dtData = CType(RetStruct.oRetObject, DataTable)
                Dim stDataResponse As New stCDBDataResponseNew
                Dim i As Integer
                ReDim stDataResponse.stRespData(99)
                stDataResponse.Pktcount = Math.Ceiling(dtData.Rows.Count / 100)
                For i = 0 To dtData.Rows.Count - 1
                    Dim j As Integer = Math.Truncate(i Mod 100)
                    Dim dr As DataRow = dtData.Rows(i)
                    With stDataResponse.stRespData(j)
                        .DealerName = dr("DealerName")
                        .TgtBrok = dr("TGTBROK")
                        .ActBrok = dr("ACTBROK")
                        ' BROKDEV is copied without the ×100 that ProcessRMBMPerf and
                        ' ProcessDealerData apply.
                        .BROKDEV = dr("BROKDEV")

                        If ((i + 1) Mod 100) = 0 AndAlso (i <> 0) Then
                            If i <> dtData.Rows.Count - 1 Then
                                stDataResponse.Pktcount -= 1
                                ' Uses GETRMPERF, the same code as ProcessRMPerf, so both streams
                                ' look alike to the client.
                                SendData2Clients(stDataResponse, MessageCodes.GETRMPERF, iSocketId)
                                ReDim stDataResponse.stRespData(99)
                            End If
                        End If

                    End With
                Next
                stDataResponse.Pktcount = 0
                SendData2Clients(stDataResponse, MessageCodes.GETRMPERF, iSocketId)
            Else
                SendErrorMsg(iSocketId, "No Data Found For " & stDataReq.StrValue1, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(iSocketId, "Unable to  Process ProcessClientParticipationt", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' RM performance stream for IntradaySnapShot, combining brokerage and acquisition targets and
    ''' actuals in 100-row packets.
    ''' </summary>
    Private Sub ProcessRMPerf(ByVal Bytes2Process() As Byte, ByVal iSocketId As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim stDataReq As New DataReqStructNew
        Try
            stDataReq = Bytes2Struct(Bytes2Process, stDataReq.GetType)
            stDataReq.StrValue1 = "RMperformance"
            Dim RetStruct As FuncResponse = g_oBusLogic.GetRMPerform(stDataReq)
            If RetStruct.bStatus = True Then
                Dim dtData As New DataTable
                dtData = CType(RetStruct.oRetObject, DataTable)
                Dim stDataResponse As New stCDBDataResponseNew
                Dim i As Integer
                ReDim stDataResponse.stRespData(99)
                stDataResponse.Pktcount = Math.Ceiling(dtData.Rows.Count / 100)
                For i = 0 To dtData.Rows.Count - 1
                    Dim j As Integer = Math.Truncate(i Mod 100)
                    Dim dr As DataRow = dtData.Rows(i)
                    With stDataResponse.stRespData(j)
                        ' DealerID, not a name column, fills DealerName and is converted to text
                        ' with CStr.
                        .DealerName = CStr(dr("DealerID"))
                        .TgtBrok = dr("TGTBROK")
                        .ActBrok = dr("ACTBROK")
                        ' Both deviation columns are scaled by 100: BROKDEV here and ACTDEV below,
                        ' so 0.08 becomes 8.
                        .BROKDEV = dr("BROKDEV") * 100
                        .TgtAqs = dr("TgtAqs")
                        .ActAqs = dr("ActAqs")
                        ' With BROKDEV above, both deviations reach the client on the same ×100
                        ' scale.
                        .ACTDEV = dr("ACTDEV") * 100


                        If ((i + 1) Mod 100) = 0 AndAlso (i <> 0) Then
                            If i <> dtData.Rows.Count - 1 Then
                                stDataResponse.Pktcount -= 1
                                SendData2Clients(stDataResponse, MessageCodes.GETRMPERF, iSocketId)
                                ReDim stDataResponse.stRespData(99)
                            End If
                        End If

                    End With
                Next
                stDataResponse.Pktcount = 0
                SendData2Clients(stDataResponse, MessageCodes.GETRMPERF, iSocketId)
            Else
                SendErrorMsg(iSocketId, "No Data Found For " & stDataReq.StrValue1, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(iSocketId, "Unable to  Process RM Performance", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams commentary text in packets of 80 slots using stCommentaryNew rather than the
    ''' 100-slot response structure.
    ''' </summary>
    Private Sub ProcessCommentary(ByVal Bytes2Process() As Byte, ByVal iSocketId As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim stDataReq As New DataReqStructNew
        Try
            stDataReq = Bytes2Struct(Bytes2Process, stDataReq.GetType)
            stDataReq.StrValue1 = "Commentary"
            Dim RetStruct As FuncResponse = g_oBusLogic.GetCommentary(stDataReq)
            If RetStruct.bStatus = True Then
                Dim dtData As New DataTable
                dtData = CType(RetStruct.oRetObject, DataTable)
                Dim stDataResponse As New stCommentaryNew
                Dim i As Integer
                ' 80 slots, indexed 0 to 79. The packet count below uses the same divisor.
                ReDim stDataResponse.stRespData(79)
                ' For example, 170 comments give Ceiling(2.125) = 3 packets. Rows 79 and 159
                ' trigger the first two sends, and rows 160 to 169 go in the final packet.
                stDataResponse.Pktcount = Math.Ceiling(dtData.Rows.Count / 80)
                For i = 0 To dtData.Rows.Count - 1
                    Dim j As Integer = Math.Truncate(i Mod 80)
                    Dim dr As DataRow = dtData.Rows(i)
                    With stDataResponse.stRespData(j)
                        ' CStr on a DBNull cell throws, ending the stream in the Catch. Otherwise
                        ' each value is trimmed of surrounding spaces.
                        .Comment = CStr(dr("CommTex")).Trim
                        .EnteredBy = CStr(dr("EnteredBy")).Trim
                        .EnteredAt = CStr(dr("EnteredAt")).Trim
                        If ((i + 1) Mod 80) = 0 AndAlso (i <> 0) Then
                            If i <> dtData.Rows.Count - 1 Then
                                stDataResponse.Pktcount -= 1
                                SendData2Clients(stDataResponse, MessageCodes.GETCOMMENTARY, iSocketId)
                                ReDim stDataResponse.stRespData(79)
                            End If
                        End If

                    End With
                Next
                stDataResponse.Pktcount = 0
                SendData2Clients(stDataResponse, MessageCodes.GETCOMMENTARY, iSocketId)
            Else
                SendErrorMsg(iSocketId, "No Data Found For " & stDataReq.StrValue1, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(iSocketId, "Unable to  Process Commentary", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams web links, reusing the 80-slot commentary structure and packing.
    ''' </summary>
    Private Sub ProcessWebLink(ByVal Bytes2Process() As Byte, ByVal iSocketId As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim stDataReq As New DataReqStructNew
        Try
            stDataReq = Bytes2Struct(Bytes2Process, stDataReq.GetType)
            stDataReq.StrValue1 = "WebLink"
            Dim RetStruct As FuncResponse = g_oBusLogic.GetWebLink(stDataReq)
            If RetStruct.bStatus = True Then
                Dim dtData As New DataTable
                dtData = CType(RetStruct.oRetObject, DataTable)
                Dim stDataResponse As New stCommentaryNew
                Dim i As Integer
                ReDim stDataResponse.stRespData(79)
                stDataResponse.Pktcount = Math.Ceiling(dtData.Rows.Count / 80)
                For i = 0 To dtData.Rows.Count - 1
                    Dim j As Integer = Math.Truncate(i Mod 80)
                    Dim dr As DataRow = dtData.Rows(i)
                    With stDataResponse.stRespData(j)
                        ' The link text goes in LinkName and the link itself in the Comment field,
                        ' both trimmed.
                        .LinkName = CStr(dr("LinkName")).Trim
                        ' The link is carried in Comment, so the client reads it from the same
                        ' field as commentary text.
                        .Comment = CStr(dr("Link")).Trim
                        If ((i + 1) Mod 80) = 0 AndAlso (i <> 0) Then
                            If i <> dtData.Rows.Count - 1 Then
                                stDataResponse.Pktcount -= 1
                                SendData2Clients(stDataResponse, MessageCodes.GETWEBLINK, iSocketId)
                                ReDim stDataResponse.stRespData(79)
                            End If
                        End If

                    End With
                Next
                stDataResponse.Pktcount = 0
                SendData2Clients(stDataResponse, MessageCodes.GETWEBLINK, iSocketId)
            Else
                SendErrorMsg(iSocketId, "No Data Found For " & stDataReq.StrValue1, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(iSocketId, "Unable to  Process Commentary", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Salesperson performance stream in 100-row packets, tagged GETSALESPERSONPERF, after
    ''' labelling the request "SalesPerformance".
    ''' </summary>
    Private Sub ProcessSalesPersonPERF(ByVal Bytes2Process() As Byte, ByVal iSocketId As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim stDataReq As New DataReqStructNew
        Try
            stDataReq = Bytes2Struct(Bytes2Process, stDataReq.GetType)
            stDataReq.StrValue1 = "SalesPerformance"
            Dim RetStruct As FuncResponse = g_oBusLogic.GetSalesPersPerf(stDataReq)
            If RetStruct.bStatus = True Then
                Dim dtData As New DataTable
                dtData = CType(RetStruct.oRetObject, DataTable)
                Dim stDataResponse As New stCDBDataResponseNew
                Dim i As Integer
                ReDim stDataResponse.stRespData(99)
                stDataResponse.Pktcount = Math.Ceiling(dtData.Rows.Count / 100)
                For i = 0 To dtData.Rows.Count - 1
                    Dim j As Integer = Math.Truncate(i Mod 100)
                    Dim dr As DataRow = dtData.Rows(i)
                    With stDataResponse.stRespData(j)
                        ' Besides targets and actuals, this handler also sends AvgAum.
                        .SpersonName = dr("SPerson")
                        .TgtAqs = dr("TgtAqs")
                        .ActAqs = dr("ActAqs")
                        .AvgAum = dr("AvgAum")
                        ' ACTDEV is copied as returned, without the ×100 used in ProcessBMPerf and
                        ' ProcessRMPerf.
                        .ACTDEV = dr("ACTDEV")
                        If ((i + 1) Mod 100) = 0 AndAlso (i <> 0) Then
                            If i <> dtData.Rows.Count - 1 Then
                                stDataResponse.Pktcount -= 1
                                ' Each full packet is flushed under GETSALESPERSONPERF while more
                                ' rows remain.
                                SendData2Clients(stDataResponse, MessageCodes.GETSALESPERSONPERF, iSocketId)
                                ReDim stDataResponse.stRespData(99)
                            End If
                        End If

                    End With
                Next
                stDataResponse.Pktcount = 0
                SendData2Clients(stDataResponse, MessageCodes.GETSALESPERSONPERF, iSocketId)
            Else
                ' Unlike most labelled handlers, the error text shows iReport rather than the
                ' "SalesPerformance" label.
                SendErrorMsg(iSocketId, "No Data Found For " & stDataReq.iReport, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(iSocketId, "Unable to  Process SalesPersonPerformance", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' MIS group stream for IntradaySnapShot, with explicit conversions and percentage scaling,
    ''' tagged GETMISBPT.
    ''' </summary>
    Private Sub ProcessMISBPT(ByVal Bytes2Process() As Byte, ByVal iSocketId As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim stDataReq As New DataReqStructNew
        Try
            stDataReq = Bytes2Struct(Bytes2Process, stDataReq.GetType)
            stDataReq.StrValue1 = "MIS"
            Dim RetStruct As FuncResponse = g_oBusLogic.GetMIS(stDataReq)
            If RetStruct.bStatus = True Then
                Dim dtData As New DataTable
                dtData = CType(RetStruct.oRetObject, DataTable)
                Dim stDataResponse As New stCDBDataResponseNew
                Dim i As Integer
                ReDim stDataResponse.stRespData(99)
                stDataResponse.Pktcount = Math.Ceiling(dtData.Rows.Count / 100)
                For i = 0 To dtData.Rows.Count - 1
                    Dim j As Integer = Math.Truncate(i Mod 100)
                    Dim dr As DataRow = dtData.Rows(i)
                    With stDataResponse.stRespData(j)
                        .Group = CStr(dr("Group"))
                        .AvgAum = CSng(dr("AvgAum"))
                        ' CInt rounds AvgRev to the nearest integer, with halves going to the even
                        ' integer: 2.5 becomes 2 and 3.5 becomes 4.
                        .AvgRevPerClient = CInt(dr("AvgRev"))
                        ' Scaled up by 100 here, whereas ProcessMISReq divides the same-named
                        ' column by 100.
                        .ActLevPer = dr("ActLevPer") * 100
                        ' Level is converted to Single and then scaled, so 0.42 is sent as 42 in
                        ' the Value field.
                        .Value = CSng(dr("Level")) * 100
                        .ClientTrades = dr("ClientTrades")
                        If ((i + 1) Mod 100) = 0 AndAlso (i <> 0) Then
                            If i <> dtData.Rows.Count - 1 Then
                                stDataResponse.Pktcount -= 1
                                SendData2Clients(stDataResponse, MessageCodes.GETMISBPT, iSocketId)
                                ReDim stDataResponse.stRespData(99)
                            End If
                        End If

                    End With
                Next
                stDataResponse.Pktcount = 0
                SendData2Clients(stDataResponse, MessageCodes.GETMISBPT, iSocketId)
            Else
                SendErrorMsg(iSocketId, "No Data Found For " & stDataReq.StrValue1, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(iSocketId, "Unable to  Process MISDATA", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Turnover stream for IntradaySnapShot, tagged GETTURNOVERBPT, with the request labelled
    ''' "Turnover".
    ''' </summary>
    Private Sub ProcessTurnoverEvnobex(ByVal Bytes2Process() As Byte, ByVal iSocketId As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim stDataReq As New DataReqStructNew
        Try
            stDataReq = Bytes2Struct(Bytes2Process, stDataReq.GetType)
            stDataReq.StrValue1 = "Turnover"
            Dim RetStruct As FuncResponse = g_oBusLogic.GetTurnover(stDataReq)
            If RetStruct.bStatus = True Then
                Dim dtData As New DataTable
                dtData = CType(RetStruct.oRetObject, DataTable)
                Dim stDataResponse As New stCDBDataResponseNew
                Dim i As Integer
                ReDim stDataResponse.stRespData(99)
                stDataResponse.Pktcount = Math.Ceiling(dtData.Rows.Count / 100)
                For i = 0 To dtData.Rows.Count - 1
                    Dim j As Integer = Math.Truncate(i Mod 100)
                    Dim dr As DataRow = dtData.Rows(i)
                    With stDataResponse.stRespData(j)
                        ' The total comes from TOTCLIENTS here, not the TotalClients column read
                        ' by ProcessTurnoverReq.
                        .TotalClients = dr("TOTCLIENTS")
                        .Delivery = dr("Delivery")
                        .Intraday = dr("Intraday")
                        If ((i + 1) Mod 100) = 0 AndAlso (i <> 0) Then
                            If i <> dtData.Rows.Count - 1 Then
                                stDataResponse.Pktcount -= 1
                                SendData2Clients(stDataResponse, MessageCodes.GETTURNOVERBPT, iSocketId)
                                ReDim stDataResponse.stRespData(99)
                            End If
                        End If

                    End With
                Next
                stDataResponse.Pktcount = 0
                SendData2Clients(stDataResponse, MessageCodes.GETTURNOVERBPT, iSocketId)
            Else
                SendErrorMsg(iSocketId, "No Data Found For " & stDataReq.iReport, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(iSocketId, "Unable to  Process TurnoverDATA", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Segment-wise performance stream for IntradaySnapShot in 100-row packets, tagged
    ''' GETSEGWISEPERF.
    ''' </summary>
    Private Sub ProcessSegWisePerf(ByVal Bytes2Process() As Byte, ByVal iSocketId As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim stDataReq As New DataReqStructNew
        Try
            stDataReq = Bytes2Struct(Bytes2Process, stDataReq.GetType)
            stDataReq.StrValue1 = "SegWise Performance"
            Dim RetStruct As FuncResponse = g_oBusLogic.GetSegwisePerf(stDataReq)
            If RetStruct.bStatus = True Then
                Dim dtData As New DataTable
                dtData = CType(RetStruct.oRetObject, DataTable)
                Dim stDataResponse As New stCDBDataResponseNew
                Dim i As Integer
                ReDim stDataResponse.stRespData(99)
                stDataResponse.Pktcount = Math.Ceiling(dtData.Rows.Count / 100)
                For i = 0 To dtData.Rows.Count - 1
                    Dim j As Integer = Math.Truncate(i Mod 100)
                    Dim dr As DataRow = dtData.Rows(i)
                    With stDataResponse.stRespData(j)
                        .Segment = dr("Segment")
                        .TotalClients = dr("TotalClients")
                        ' The AUMPERCl column fills AUMPERCLIENT. Column lookup ignores case, but
                        ' the column must exist in the table.
                        .AUMPERCLIENT = dr("AUMPERCl")
                        ' The activation level is scaled by 100, so 0.2 is sent as 20. ARPC is
                        ' copied unscaled.
                        .ActLevPer = dr("ActLevPer") * 100
                        .ARPC = dr("ARPC")
                        If ((i + 1) Mod 100) = 0 AndAlso (i <> 0) Then
                            If i <> dtData.Rows.Count - 1 Then
                                stDataResponse.Pktcount -= 1
                                SendData2Clients(stDataResponse, MessageCodes.GETSEGWISEPERF, iSocketId)
                                ReDim stDataResponse.stRespData(99)
                            End If
                        End If

                    End With
                Next
                stDataResponse.Pktcount = 0
                SendData2Clients(stDataResponse, MessageCodes.GETSEGWISEPERF, iSocketId)
            Else
                SendErrorMsg(iSocketId, "No Data Found For " & stDataReq.StrValue1, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(iSocketId, "Unable to  Process SEGWISEDATA", MsgCd)
        End Try
    End Sub

End Module
