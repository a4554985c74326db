' Serves client socket requests for margin and MTM reports, anti-money-laundering data, online and
' scrip margin data, client positions, trade reconciliation, and trade approval and rejection.
' Each handler turns the raw request bytes into a request structure with Bytes2Struct, gets a
' DataTable or FuncResponse from g_oBusLogic, and replies on SocketID. There are two reply styles.
' One fills fixed 50-slot structure arrays and sends them with a falling packet count, ending with
' a packet whose count is 0. The other compresses the whole table with clsFileIO and streams it as
' numbered 10000-byte FileData chunks, with a completion flag on the last chunk. Trade rejection
' keeps incoming packets in a static buffer across calls until one packet marks the transfer
' complete.
Imports System.Net.Sockets
Imports System.Net.Mail
Imports Microsoft.Office.Interop
Imports System.Data.SqlClient

Partial Module mdlReq_xHawkEye
    ''' <summary>
    ''' Sends the M2M report as stXM2MResponse packets of up to 50 rows each. Pktcount counts down
    ''' as full packets go out, and a last packet with Pktcount 0 tells the client the transfer is
    ''' finished.
    ''' </summary>
    Public Sub ProcessNewMTMReport(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, _
                                          ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try

            Dim oCliPosnReq As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            ' Bytes2Struct returns the decoded request as an Object shaped by the given type, so
            ' the placeholder instance only supplies that type.
            oCliPosnReq = Bytes2Struct(Bytes2Process, oCliPosnReq.GetType())
            Dim oClientMarginMisDt As New DataTable
            Dim frMoM As FuncResponse = g_oBusLogic.GetNewM2MReport(oCliPosnReq)
            If frMoM.bStatus = True Then
                Dim oDtMoM As New DataTable
                oDtMoM = CType(frMoM.oRetObject, DataTable)
                Dim MoMResp As New xHawkEyeStructures.mdlStructures.stXM2MResponse
                ' Upper bound 49 gives exactly 50 slots, and row i is written to slot i Mod 50.
                MoMResp.XM2MData = New xHawkEyeStructures.mdlStructures.stXM2MData(49) {}
                ' Number of packets the rows need, for example 120 rows gives Ceiling(2.4) = 3 and
                ' exactly 100 rows gives 2. An empty table gives 0, so the loop is skipped and
                ' only the final all-default packet is sent.
                MoMResp.Pktcount = CInt(Math.Ceiling(oDtMoM.Rows.Count / 50))
                Dim j As Integer
                For i As Integer = 0 To oDtMoM.Rows.Count - 1
                    j = i Mod 50
                    With MoMResp.XM2MData(j)
                        ' Each field is filled only when its column is present. A missing column
                        ' leaves the field at its default value instead of throwing on the row
                        ' lookup.
                        If oDtMoM.Columns.IndexOf("AccountCode") <> -1 Then .ClientCode = oDtMoM.Rows(i)("AccountCode")
                        If oDtMoM.Columns.IndexOf("CpCode") <> -1 Then .CPCode = oDtMoM.Rows(i)("CpCode")
                        If oDtMoM.Columns.IndexOf("AccountName") <> -1 Then .AccName = oDtMoM.Rows(i)("AccountName")
                        If oDtMoM.Columns.IndexOf("Region") <> -1 Then .Region = oDtMoM.Rows(i)("Region")
                        If oDtMoM.Columns.IndexOf("BranchName") <> -1 Then .BranchName = oDtMoM.Rows(i)("BranchName")
                        If oDtMoM.Columns.IndexOf("FamilyName") <> -1 Then .Family = oDtMoM.Rows(i)("FamilyName")
                        If oDtMoM.Columns.IndexOf("SubFamily") <> -1 Then .SubCode = oDtMoM.Rows(i)("SubFamily")
                        If oDtMoM.Columns.IndexOf("Ledger") <> -1 Then .LedBal = oDtMoM.Rows(i)("Ledger")
                        If oDtMoM.Columns.IndexOf("AddLimit") <> -1 Then .AddLimit = oDtMoM.Rows(i)("AddLimit")
                        If oDtMoM.Columns.IndexOf("Collateral") <> -1 Then .Collateral = oDtMoM.Rows(i)("Collateral")
                        If oDtMoM.Columns.IndexOf("Span") <> -1 Then .Spnmgn = oDtMoM.Rows(i)("Span")
                        If oDtMoM.Columns.IndexOf("Exposure") <> -1 Then .Expmgn = oDtMoM.Rows(i)("Exposure")
                        If oDtMoM.Columns.IndexOf("TotalReq") <> -1 Then .TotalReq = oDtMoM.Rows(i)("TotalReq")
                        If oDtMoM.Columns.IndexOf("FutureMTM") <> -1 Then .FMTM = oDtMoM.Rows(i)("FutureMTM")
                        If oDtMoM.Columns.IndexOf("OptMTMonLtp") <> -1 Then .OptMTM = oDtMoM.Rows(i)("OptMTMonLtp")
                        If oDtMoM.Columns.IndexOf("OptValuePlusPrem") <> -1 Then .OptBSPrem = oDtMoM.Rows(i)("OptValuePlusPrem")
                        If oDtMoM.Columns.IndexOf("PremtoRecv") <> -1 Then .PremToRec = oDtMoM.Rows(i)("PremtoRecv")
                        If oDtMoM.Columns.IndexOf("PremtoPay") <> -1 Then .PremToPay = oDtMoM.Rows(i)("PremtoPay")
                        If oDtMoM.Columns.IndexOf("PSpan") <> -1 Then .PSpan = oDtMoM.Rows(i)("PSpan")
                        If oDtMoM.Columns.IndexOf("PExposure") <> -1 Then .PExposure = oDtMoM.Rows(i)("PExposure")
                        If oDtMoM.Columns.IndexOf("PTotalReq") <> -1 Then .PTotalReq = oDtMoM.Rows(i)("PTotalReq")
                        If oDtMoM.Columns.IndexOf("IncDec") <> -1 Then .IncDecMargin = oDtMoM.Rows(i)("IncDec")
                        If oDtMoM.Columns.IndexOf("DayNetvalue") <> -1 Then .OptLiqVal = oDtMoM.Rows(i)("DayNetvalue")
                        If oDtMoM.Columns.IndexOf("NetValue") <> -1 Then .LiquidateValue = oDtMoM.Rows(i)("NetValue")
                        If oDtMoM.Columns.IndexOf("Cashmargin") <> -1 Then .CashBuyValue = oDtMoM.Rows(i)("Cashmargin")
                        If oDtMoM.Columns.IndexOf("Splmargin") <> -1 Then .SMgn = oDtMoM.Rows(i)("Splmargin")
                        If oDtMoM.Columns.IndexOf("CashMTM") <> -1 Then .CMTM = oDtMoM.Rows(i)("CashMTM")
                        If oDtMoM.Columns.IndexOf("HoldValue") <> -1 Then .BODGHVPerc = oDtMoM.Rows(i)("HoldValue")
                        If oDtMoM.Columns.IndexOf("HoldMTM") <> -1 Then .TodaysCURRMTM = oDtMoM.Rows(i)("HoldMTM")
                        If oDtMoM.Columns.IndexOf("FOTurnOver") <> -1 Then .TurnOver = oDtMoM.Rows(i)("FOTurnOver")
                        If oDtMoM.Columns.IndexOf("CashTurnOver") <> -1 Then .CTurnover = oDtMoM.Rows(i)("CashTurnOver")
                        If oDtMoM.Columns.IndexOf("Shortfall") <> -1 Then .ShortSell = oDtMoM.Rows(i)("Shortfall")
                        If oDtMoM.Columns.IndexOf("Naked") <> -1 Then .Naked = oDtMoM.Rows(i)("Naked")
                        If oDtMoM.Columns.IndexOf("CashPerc") <> -1 Then .cashperc = oDtMoM.Rows(i)("CashPerc")
                        If oDtMoM.Columns.IndexOf("ViolPerc") <> -1 Then .CoverPerc = oDtMoM.Rows(i)("Violperc")
                        If oDtMoM.Columns.IndexOf("MTMPerc") <> -1 Then .Perc2 = oDtMoM.Rows(i)("MTMPerc")
                        If oDtMoM.Columns.IndexOf("TotalStock") <> -1 Then .StockValue = oDtMoM.Rows(i)("TotalStock")
                        ' A full packet is flushed after every 50th row, unless that row is the
                        ' last one; the last row is always sent by the send after the loop. Trace
                        ' for 120 rows: the packet is sent with Pktcount 3 at i = 49 and with 2 at
                        ' i = 99, then rows 100 to 119 go out with Pktcount 0.
                        If (i + 1) Mod 50 = 0 Then
                            If i <> oDtMoM.Rows.Count - 1 Then
                                SendData2Clients(MoMResp, MessageCodes.XM2M_RESP_CLIENT, SocketID)
                                ' ReDim replaces the array with 50 default slots. Because of this,
                                ' a short final packet carries defaults in its unused slots and
                                ' not rows from the packet before.
                                ReDim MoMResp.XM2MData(49)
                                ' The count is decremented after sending here, so the first packet
                                ' carries the full Ceiling value.
                                MoMResp.Pktcount = MoMResp.Pktcount - 1
                            End If
                        End If

                    End With
                Next
                ' Zero marks the final packet whatever the count has reached, including when the
                ' table is empty.
                MoMResp.Pktcount = 0
                SendData2Clients(MoMResp, MessageCodes.XM2M_RESP_CLIENT, SocketID)
            Else
                ' Sends the business layer's own failure message back under the request's message
                ' code.
                SendErrorMsg(SocketID, frMoM.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Any exception, including a bad cast or a failed column conversion, is logged, and
            ' the client gets a generic error.
            SendErrorMsg(SocketID, "Unable to process Client Summary Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Sends anti-money-laundering rows in 50-slot stRelData packets, with the same countdown and
    ''' final zero-count packet as the M2M report.
    ''' </summary>
    Public Sub ProcessAntimoneyLaunderingRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, _
                                           ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim ClientPosnRequest As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            ClientPosnRequest = Bytes2Struct(Bytes2Process, ClientPosnRequest.GetType())
            Dim ClientPosnDT As New DataTable
            ' The configured gblVar.ClientType is passed along with the decoded request to select
            ' the data.
            Dim frRes As FuncResponse = g_oBusLogic.GetAntimoneyLaundering(ClientPosnRequest, gblVar.ClientType)
            If frRes.bStatus = True Then
                Dim ClientRelInfo As New DataTable
                ClientRelInfo = CType(frRes.oRetObject, DataTable)
                Dim RelDataResponse As New xHawkEyeStructures.mdlStructures.stRelDataResponse
                ReDim RelDataResponse.stRelData(49)
                RelDataResponse.PktCount = CInt(Math.Ceiling(ClientRelInfo.Rows.Count / 50))
                Dim j As Integer
                For i As Integer = 0 To ClientRelInfo.Rows.Count - 1
                    j = i Mod 50
                    ' Text columns are trimmed before being stored, while numeric columns are
                    ' assigned as returned.
                    If ClientRelInfo.Columns.IndexOf("DataDt") <> -1 Then RelDataResponse.stRelData(j).DataDt = ClientRelInfo.Rows(i)("DataDt").ToString().Trim()
                    If ClientRelInfo.Columns.IndexOf("ScripCode") <> -1 Then RelDataResponse.stRelData(j).ScripCode = ClientRelInfo.Rows(i)("ScripCode").ToString().Trim()
                    If ClientRelInfo.Columns.IndexOf("ExchQty") <> -1 Then RelDataResponse.stRelData(j).ExchQty = ClientRelInfo.Rows(i)("ExchQty")
                    If ClientRelInfo.Columns.IndexOf("Volume") <> -1 Then RelDataResponse.stRelData(j).Volume = ClientRelInfo.Rows(i)("Volume")
                    If ClientRelInfo.Columns.IndexOf("Percentage") <> -1 Then RelDataResponse.stRelData(j).Perc = ClientRelInfo.Rows(i)("Percentage")

                    If (i + 1) Mod 50 = 0 Then
                        If i <> ClientRelInfo.Rows.Count - 1 Then
                            ' Unlike the M2M handler, the count is decremented before sending. For
                            ' 120 rows (Ceiling = 3) the packets carry 2, then 1, then the final
                            ' 0.
                            RelDataResponse.PktCount = RelDataResponse.PktCount - 1
                            SendData2Clients(RelDataResponse, MessageCodes.RES_ANTIM_LAUN, SocketID)
                            ReDim RelDataResponse.stRelData(49)
                        End If
                    End If
                Next
                RelDataResponse.PktCount = 0
                SendData2Clients(RelDataResponse, MessageCodes.RES_ANTIM_LAUN, SocketID)
            Else
                ' On failure the client always gets "No Data", and frRes.Msg is not forwarded.
                SendErrorMsg(SocketID, "No Data", MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process Antimoney Laundering Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams the online margin table to the client as compressed FileData chunks under
    ''' RES_ON_MR_MON. An empty result sends nothing back.
    ''' </summary>
    Public Sub ProcessOnlineMarginMonitoring(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim ClientPosnRequest As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            Dim FileIO As New clsFileIO
            ClientPosnRequest = Bytes2Struct(Bytes2Process, ClientPosnRequest.GetType())
            Dim StockMarginDetDT As New DataTable
            ' This business call returns the DataTable directly, so success is judged only by the
            ' row count below.
            StockMarginDetDT = g_oBusLogic.GetOnlineMrgin(ClientPosnRequest)
            If StockMarginDetDT.Rows.Count >= 1 Then
                Dim ByteData() As Byte
                ' The whole table is compressed into one byte array before chunking, so FileSize
                ' is the compressed length.
                ByteData = FileIO.CompressDataTable(StockMarginDetDT)
                Dim FileSize As Long
                FileSize = ByteData.Length
                Dim FileData() As FileData = Nothing
                ' Gives FileSize \ 9999 + 1 slots, which is at least one per 10000-byte chunk. For
                ' example, 25000 bytes gives 3 slots for chunks of 10000, 10000 and 5000.
                ReDim FileData(FileSize \ 9999)
                Dim seq As Integer = 0
                Dim tmpnsBytes As Long = 0
                Dim OrigBytes() As Byte = ByteData
                Do While tmpnsBytes < FileSize
                    ' A fresh 10000-byte buffer is needed on each pass because it is stored in
                    ' FileContent and must not be overwritten by the next chunk.
                    Dim tmpBytes(9999) As Byte
                    Array.Copy(ByteData, tmpBytes, Math.Min(tmpBytes.Length, ByteData.Length))
                    ' The last chunk is usually shorter than the buffer, so the client must use
                    ' NoOfBytes and ignore the zero padding. In the 25000-byte example the third
                    ' chunk has NoOfBytes = 5000.
                    FileData(seq).NoOfBytes = Math.Min(tmpBytes.Length, ByteData.Length)
                    tmpnsBytes = tmpnsBytes + FileData(seq).NoOfBytes
                    ' SeqNo starts at 0 and lets the client reassemble chunks in order. Every
                    ' chunk repeats the total FileSize and the same fixed FileName.
                    FileData(seq).SeqNo = seq
                    FileData(seq).FileSize = CInt(FileSize)
                    FileData(seq).FileName = "MyDt1"
                    FileData(seq).FileContent = tmpBytes
                    ' True only on the chunk that brings the running total to FileSize, which is
                    ' the signal for the client to decompress.
                    FileData(seq).DownloadComplete = (tmpnsBytes = FileSize)
                    ' Each later pass copies from the start of ByteData, so after this call the
                    ' next unsent bytes must be at its front. On the last chunk no chop is needed,
                    ' because the loop ends once tmpnsBytes equals FileSize.
                    If ByteData.Length > tmpBytes.Length Then ByteData = ChopOff(ByteData, tmpBytes.Length)
                    SendData2Clients(FileData(seq), MessageCodes.RES_ON_MR_MON, SocketID)
                    seq = seq + 1
                Loop
            Else
            End If
        Catch ex As Exception
            ' Errors are only logged, so the client gets no error reply from this handler.
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same compressed-chunk streaming as the online margin handler, using scrip margin data and
    ''' RES_SCP_MR_CLIENT. An empty table again sends nothing.
    ''' </summary>
    Public Sub ProcessScripMarginClient(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim ClientPosnRequest As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            Dim FileIO As New clsFileIO
            ClientPosnRequest = Bytes2Struct(Bytes2Process, ClientPosnRequest.GetType())
            Dim StockMarginDetDT As New DataTable
            StockMarginDetDT = g_oBusLogic.GetScripMarginClient(ClientPosnRequest)
            If StockMarginDetDT.Rows.Count >= 1 Then
                Dim ByteData() As Byte
                ByteData = FileIO.CompressDataTable(StockMarginDetDT)
                Dim FileSize As Long
                FileSize = ByteData.Length
                Dim FileData() As FileData = Nothing
                ReDim FileData(FileSize \ 9999)
                Dim seq As Integer = 0
                Dim tmpnsBytes As Long = 0
                Dim OrigBytes() As Byte = ByteData
                Do While tmpnsBytes < FileSize
                    Dim tmpBytes(9999) As Byte
                    Array.Copy(ByteData, tmpBytes, Math.Min(tmpBytes.Length, ByteData.Length))
                    FileData(seq).NoOfBytes = Math.Min(tmpBytes.Length, ByteData.Length)
                    tmpnsBytes = tmpnsBytes + FileData(seq).NoOfBytes
                    FileData(seq).SeqNo = seq
                    FileData(seq).FileSize = CInt(FileSize)
                    FileData(seq).FileName = "MyDt1"
                    FileData(seq).FileContent = tmpBytes
                    FileData(seq).DownloadComplete = (tmpnsBytes = FileSize)
                    If ByteData.Length > tmpBytes.Length Then ByteData = ChopOff(ByteData, tmpBytes.Length)
                    SendData2Clients(FileData(seq), MessageCodes.RES_SCP_MR_CLIENT, SocketID)
                    seq = seq + 1
                Loop
            Else
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same compressed-chunk streaming again, for client positions under RES_CLIENT_POSITION.
    ''' </summary>
    Public Sub ProcessClientPosition(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim ClientPosnRequest As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            Dim FileIO As New clsFileIO
            ClientPosnRequest = Bytes2Struct(Bytes2Process, ClientPosnRequest.GetType())
            Dim StockMarginDetDT As New DataTable
            StockMarginDetDT = g_oBusLogic.GetClientPosition(ClientPosnRequest)
            If StockMarginDetDT.Rows.Count >= 1 Then
                Dim ByteData() As Byte
                ByteData = FileIO.CompressDataTable(StockMarginDetDT)
                Dim FileSize As Long
                FileSize = ByteData.Length
                Dim FileData() As FileData = Nothing
                ReDim FileData(FileSize \ 9999)
                Dim seq As Integer = 0
                Dim tmpnsBytes As Long = 0
                Dim OrigBytes() As Byte = ByteData
                Do While tmpnsBytes < FileSize
                    Dim tmpBytes(9999) As Byte
                    Array.Copy(ByteData, tmpBytes, Math.Min(tmpBytes.Length, ByteData.Length))
                    FileData(seq).NoOfBytes = Math.Min(tmpBytes.Length, ByteData.Length)
                    tmpnsBytes = tmpnsBytes + FileData(seq).NoOfBytes
                    FileData(seq).SeqNo = seq
                    FileData(seq).FileSize = CInt(FileSize)
                    FileData(seq).FileName = "MyDt1"
                    FileData(seq).FileContent = tmpBytes
                    FileData(seq).DownloadComplete = (tmpnsBytes = FileSize)
                    If ByteData.Length > tmpBytes.Length Then ByteData = ChopOff(ByteData, tmpBytes.Length)
                    SendData2Clients(FileData(seq), MessageCodes.RES_CLIENT_POSITION, SocketID)
                    seq = seq + 1
                Loop
            Else
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the reconciliation query twice with one request. The first result goes back under the
    ''' caller's code, and the second, with Filter1 set to 1, goes back under RES_RECONCILE1.
    ''' </summary>
    Public Sub ProcessTradeReconciliation(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, _
                                     ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim ClientPosnRequest As New ClientDataNEW
            Dim FileIO As New clsFileIO
            ' The request is decoded as ClientDataNEW, not ClientPosnRequest, so the sender must
            ' use that layout.
            ClientPosnRequest = Bytes2Struct(Bytes2Process, ClientPosnRequest.GetType())
            Dim TradesApprovalDT As New DataTable
            TradesApprovalDT = g_oBusLogic.GetReconcileTrades(ClientPosnRequest)
            ' Treats a Nothing result the same as an empty one and answers "No Data".
            If IsNothing(TradesApprovalDT) = False AndAlso TradesApprovalDT.Rows.Count >= 1 Then
                SendDt2Client(SocketID, TradesApprovalDT, Msgcd)
            Else
                SendErrorMsg(SocketID, "No Data", Msgcd)
            End If
            ' Changing Filter1 on the same decoded request selects the second data set. All other
            ' request fields stay the same.
            ClientPosnRequest.Filter1 = 1
            TradesApprovalDT = g_oBusLogic.GetReconcileTrades(ClientPosnRequest)
            If TradesApprovalDT.Rows.Count >= 1 Then
                SendDt2Client(SocketID, TradesApprovalDT, MessageCodes.RES_RECONCILE1)
            Else
                ' A missing second set also reports under the original Msgcd, so the client may
                ' receive two "No Data" replies with the same code.
                SendErrorMsg(SocketID, "No Data", Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the trade approval table through SendDt2Client. GetTradesApproval takes no
    ''' arguments, so the decoded request does not affect the result.
    ''' </summary>
    Public Sub ProcessTradesApproval(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, _
                                     ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim ClientPosnRequest As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            Dim FileIO As New clsFileIO
            ClientPosnRequest = Bytes2Struct(Bytes2Process, ClientPosnRequest.GetType())
            Dim TradesApprovalDT As New DataTable
            Dim frTradeApp As New FuncResponse
            frTradeApp = g_oBusLogic.GetTradesApproval()
            ' The business layer's own message is passed on when the call fails. An empty but
            ' successful result is answered with "No Data".
            If frTradeApp.bStatus = True Then
                TradesApprovalDT = CType(frTradeApp.oRetObject, DataTable)
                If TradesApprovalDT.Rows.Count >= 1 Then
                    SendDt2Client(SocketID, TradesApprovalDT, Msgcd)
                Else
                    SendErrorMsg(SocketID, "No Data", Msgcd)
                End If
            Else
                SendErrorMsg(SocketID, frTradeApp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Erro occured", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Collects a DataTable sent by the client over one or more ByteData packets, then hands the
    ''' rebuilt table to GetTradesRejection.
    ''' </summary>
    Public Sub ProcessTradesRejection(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, _
                                      ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim ClientPosnRequest As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            Dim TradesApprovalDT As New DataTable
            TradesApprovalDT.Clear()
            ' A Static local keeps one buffer alive across every call to this method, whatever the
            ' SocketID. This is how packets from separate calls build up into one table.
            Static oclsSendRecvDT As New clsSendRecvDT
            Dim CliDtPkt As ByteData = Bytes2Struct(Bytes2Process, CliDtPkt.GetType())
            oclsSendRecvDT.Add(CliDtPkt)
            ' Only the packet flagged SendComp triggers the rebuild. Earlier packets are just
            ' added to the buffer.
            If CliDtPkt.SendComp = True Then
                ' The table is rebuilt from every packet collected since the last Clear.
                TradesApprovalDT = oclsSendRecvDT.GetDT(True)
                ' Clearing straight after the rebuild lets the next transfer start from an empty
                ' buffer.
                oclsSendRecvDT.Clear()
                Dim rowCounter As Long = 0
                Dim frRes As FuncResponse = g_oBusLogic.GetTradesRejection(TradesApprovalDT)
            End If
        Catch ex As Exception
            ' On an exception the buffer is not cleared, so packets already added stay there for
            ' the next call.
            ErrorLog(ex)
        End Try
    End Sub
End Module
