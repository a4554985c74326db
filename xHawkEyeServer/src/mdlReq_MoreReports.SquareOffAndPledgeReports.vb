' Request handlers for several reports. Each one decodes the incoming bytes into a request
' structure with Bytes2Struct, asks g_oBusLogic for a DataTable, and answers on the same socket in
' one of three ways. The first is a direct SendDt2Client. The second packs rows into fixed-size
' arrays of response structures and sends them as numbered packets. The third compresses the table
' and streams it as FileData chunks. Failures inside each handler go to ErrorLog, and the client
' gets a SendErrorMsg under the request's message code. Shared state is limited to g_oBusLogic
' and, for BOD position requests, the g_slClientsForSummary collection.
Imports ClientServer.mdlCustom
Imports ClientServer.mdlCommon
Imports ClassLibrary
Imports ClassLibrary.mdlStructure
Imports xHawkEyeStructures.mdlStructures

Partial Public Module mdlReq_MoreReports

#Region "Report 3"
    ''' <summary>
    ''' Report 3 summary: only the LoginID of the decoded request reaches Getsp3, and the resulting
    ''' table goes back under the caller's own message code.
    ''' </summary>
    Public Sub Processreport3(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim oClientPosnReq As ClientPosnRequest = New ClientPosnRequest
            Dim oFileIO As New clsFileIO
            oClientPosnReq = CType(Bytes2Struct(Bytes2Process, oClientPosnReq.GetType), ClientPosnRequest)
            Dim oDt As New DataTable
            oDt = g_oBusLogic.Getsp3(oClientPosnReq.LoginID)
            SendDt2Client(SocketID, oDt, MsgCd)
        Catch ex As Exception
            ' The error reply uses the incoming MsgCd, so the client can match the failure to the
            ' request it made.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process  Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the summary, the details call passes the whole decoded request, not just the LoginID,
    ''' to the business layer.
    ''' </summary>
    Public Sub ProcessReport3Details(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim oClientPosnReq As New ClientPosnRequest
            Dim oFileIO As New clsFileIO
            oClientPosnReq = CType(Bytes2Struct(Bytes2Process, oClientPosnReq.GetType), ClientPosnRequest)
            Dim oDt As New DataTable
            oDt = g_oBusLogic.Getsp3details(oClientPosnReq)
            SendDt2Client(SocketID, oDt, MsgCd)
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process  Request", MsgCd)
        End Try
    End Sub
#End Region

#Region "Report 4"
    ''' <summary>
    ''' Report 4 summary passes the full request to Getsp4 and returns the table unchanged under the
    ''' caller's message code.
    ''' </summary>
    Public Sub Processreport4(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim oClientPosnReq1 As New ClientPosnRequest
            Dim oFileIO As New clsFileIO
            oClientPosnReq1 = CType(Bytes2Struct(Bytes2Process, oClientPosnReq1.GetType), ClientPosnRequest)
            Dim oDt As New DataTable
            oDt = g_oBusLogic.Getsp4(oClientPosnReq1)
            SendDt2Client(SocketID, oDt, MsgCd)
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process  Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the report 4 summary, but uses Getsp4Details1.
    ''' </summary>
    Public Sub Processreport4Details1(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim oClientPosnReq1 As New ClientPosnRequest
            Dim oFileIO As New clsFileIO
            oClientPosnReq1 = CType(Bytes2Struct(Bytes2Process, oClientPosnReq1.GetType), ClientPosnRequest)
            Dim oDt As New DataTable
            oDt = g_oBusLogic.Getsp4Details1(oClientPosnReq1)
            SendDt2Client(SocketID, oDt, MsgCd)
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the report 4 position rows as 150-row packets of stClientPositionDataResponse. oRet is
    ''' declared outside the Try so the Catch can still send whatever message the business layer put
    ''' in it.
    ''' </summary>
    Public Sub Processreport4Details2(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim oRet As New FuncResponse
        Try
            Dim oClientPosnReq2 As New ClientPositionDataRequest
            oClientPosnReq2 = CType(Bytes2Struct(Bytes2Process, oClientPosnReq2.GetType), ClientPositionDataRequest)
            Dim sSegment As String = ""

            ' Segment is trimmed and saved before the business call and written back trimmed
            ' afterwards, so the later comparison with "CF" is not affected by surrounding spaces.
            sSegment = oClientPosnReq2.Segment.Trim
            oRet = g_oBusLogic.Getsp4Details2(oClientPosnReq2)
            oClientPosnReq2.Segment = sSegment.Trim
            ' bStatus is not checked here. A Nothing result makes oDt.Rows throw, and the Catch
            ' then reports oRet.Msg.
            Dim oDt As DataTable = CType(oRet.oRetObject, DataTable)
            Dim oClientPosnResp As New stClientPositionDataResponse
            ' The array's upper bound is 149, which gives the 150 slots that every packet carries.
            ReDim oClientPosnResp.stClPosnData(149)
            ' For a BOD request, this socket, the client code and MsgCd are added to
            ' g_slClientsForSummary through AddSocket2Coll.
            If oClientPosnReq2.IsBod = 1 Then
                AddSocket2Coll(g_slClientsForSummary, oClientPosnReq2.ClientCode, SocketID, MsgCd)
            End If

            ' Pktcount starts as the number of packets. With 320 rows, 320/150 = 2.13 rounds up to
            ' 3, and the packets sent carry 2, 1 and 0, the number still to follow. With 0 rows,
            ' it is 0 and only the final empty packet is sent.
            oClientPosnResp.Pktcount = CType(Math.Ceiling(oDt.Rows.Count / 150), Integer)
            For int_Index As Integer = 0 To oDt.Rows.Count - 1
                ' The slot is the row index modulo 150. Rows 0, 150 and 300 all land in slot 0 of
                ' their own packet.
                Dim int_Count As Integer = int_Index Mod 150
                With oClientPosnResp.stClPosnData(int_Count)
                    ' These columns are copied without a DBNull check, unlike the margin columns
                    ' below. A null in any of them throws, and the Catch handles it.
                    .ClientCode = oDt.Rows(int_Index)("ClientCode")
                    .SymbolSeries = oDt.Rows(int_Index)("SymbolSeries")
                    .BOD = oDt.Rows(int_Index)("BOD")
                    .Rate = oDt.Rows(int_Index)("Rate")
                    .BuyQty = oDt.Rows(int_Index)("BuyQty")
                    .SellQty = oDt.Rows(int_Index)("SellQty")
                    .SellValue = oDt.Rows(int_Index)("SellValue")
                    .LastRate = oDt.Rows(int_Index)("LastRate")
                    .NetValue = oDt.Rows(int_Index)("NetValue")

                    ' The margin fields are filled only when the table has the margin column.
                    ' DBNull becomes 0; otherwise the fields keep the structure's default.
                    If Not oDt.Rows(int_Index).Table.Columns.IndexOf("SpanMgn") = -1 Then
                        If oDt.Rows(int_Index)("SPANMgn") Is DBNull.Value Then
                            .SPANMgn = 0
                        Else
                            .SPANMgn = oDt.Rows(int_Index)("SPANMgn")
                        End If
                        If oDt.Rows(int_Index)("ExposureMgn") Is DBNull.Value Then
                            .ExposureMgn = 0
                        Else
                            .ExposureMgn = oDt.Rows(int_Index)("ExposureMgn")
                        End If
                    End If
                End With
                ' After every 150th row the buffer is full. It is flushed only if more rows
                ' follow; a table of exactly 300 rows leaves its second full packet for the final
                ' send.
                If (int_Index + 1) Mod 150 = 0 Then
                    If int_Index <> oDt.Rows.Count - 1 Then
                        ' The decrement runs before the send, so each packet states how many
                        ' packets come after it.
                        oClientPosnResp.Pktcount -= 1
                        ' Both IsBod branches behave the same. For any other IsBod value, a full
                        ' buffer is neither sent nor cleared, and the next rows overwrite its
                        ' slots.
                        If oClientPosnReq2.IsBod = 1 Then
                            ' Only the CF segment sends intermediate packets. For other segments
                            ' the buffer is still cleared, so only the rows after the last
                            ' multiple of 150 reach the client.
                            If oClientPosnReq2.Segment = "CF" Then
                                SendData2Clients(oClientPosnResp, MessageCodes.CF_SP4, SocketID)
                            End If
                            ' ReDim supplies a fresh array. Without it, rows from the previous
                            ' packet would remain in the unused slots of a partly filled last
                            ' packet.
                            ReDim oClientPosnResp.stClPosnData(149)
                        ElseIf oClientPosnReq2.IsBod = 0 Then
                            If oClientPosnReq2.Segment = "CF" Then
                                SendData2Clients(oClientPosnResp, MessageCodes.CF_SP4, SocketID)
                            End If
                            ReDim oClientPosnResp.stClPosnData(149)
                        End If
                    End If
                End If
            Next
            ' The closing packet, with Pktcount 0, always goes out under CF_SP4 whatever the
            ' segment or incoming message code. It holds the leftover rows, or nothing when the
            ' row count is 0.
            oClientPosnResp.Pktcount = 0
            SendData2Clients(oClientPosnResp, MessageCodes.CF_SP4, SocketID)

        Catch ex As Exception
            ErrorLog(ex)
            ' The error text comes from the business layer's response rather than a fixed string.
            SendErrorMsg(SocketID, oRet.Msg, MsgCd)
        End Try
    End Sub
#End Region

#Region "Report V"

    ''' <summary>
    ''' Square-off summary: on success the table goes back under REPORT5 rather than the incoming
    ''' code. On failure the business layer's message goes back under the incoming code.
    ''' </summary>
    Public Sub ProcessSquareOfReport(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim oRet As New FuncResponse
        Try
            Dim oClientPosnReq1 As New ClientPosnRequest
            oClientPosnReq1 = CType(Bytes2Struct(Bytes2Process, oClientPosnReq1.GetType), ClientPosnRequest)
            oRet = g_oBusLogic.GetSquareOfReport(oClientPosnReq1)
            If oRet.bStatus = True Then
                Dim oDt As New DataTable
                oDt = CType(oRet.oRetObject, DataTable)
                SendDt2Client(SocketID, oDt, MessageCodes.REPORT5)
            Else
                SendErrorMsg(SocketID, oRet.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' oRet.Msg holds whatever GetSquareOfReport set, or the default of a new FuncResponse
            ' if the exception came earlier.
            SendErrorMsg(SocketID, oRet.Msg, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Square-off details: compresses the table and streams it in fixed-size FileData chunks under
    ''' REPORT5_detail.
    ''' </summary>
    Public Sub ProcessSquareOfReportDetails(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim oClientPosnReq1 As New ClientPosnRequest
            Dim oFileIO As New clsFileIO
            oClientPosnReq1 = CType(Bytes2Struct(Bytes2Process, oClientPosnReq1.GetType), ClientPosnRequest)
            Dim oDt As New DataTable
            oDt = g_oBusLogic.GetSquareOfReportDetails(oClientPosnReq1.LoginID)
            Dim bytData As Byte()
            bytData = oFileIO.CompressDataTable(oDt)
            Dim int_Length As Long = bytData.Length
            ' ReDim byt(9999) sets an upper bound, so each chunk buffer is 10000 bytes long.
            Const int_ChunkSize As Int16 = 9999
            ' The FileData array gets int_Length \ 9999 + 1 elements. For 25000 bytes that is 2 +
            ' 1 = 3, matching the three chunks of 10000, 10000 and 5000.
            Dim MyDT1(int_Length \ int_ChunkSize) As ClientServer.mdlCustom.FileData
            Dim int_DigCount1 As Integer = 0
            Dim int_SdSize As Long = 0
            ' int_SdSize counts bytes already sent. For 25000 bytes it goes 10000, 20000, 25000,
            ' and the loop then ends.
            Do While int_SdSize < int_Length
                Dim byt() As Byte
                ReDim byt(int_ChunkSize)
                ' Every copy starts at index 0 of bytData. The last chunk copies only the
                ' remaining bytes and leaves the rest of its 10000-byte buffer zeroed, so
                ' NoOfBytes tells the receiver how much is real.
                System.Array.Copy(bytData, byt, Math.Min(byt.Length, bytData.Length))
                MyDT1(int_DigCount1).NoOfBytes = Math.Min(byt.Length, bytData.Length)
                int_SdSize += MyDT1(int_DigCount1).NoOfBytes
                MyDT1(int_DigCount1).SeqNo = int_DigCount1
                ' Every chunk carries the total compressed size and a SeqNo counted from 0, so the
                ' receiver can size its buffer and order the pieces.
                MyDT1(int_DigCount1).FileSize = CType(int_Length, Int32)
                MyDT1(int_DigCount1).FileName = "MyDt1"
                MyDT1(int_DigCount1).FileContent = byt
                ' This is true only for the chunk that brings the sent total up to the full
                ' compressed length.
                MyDT1(int_DigCount1).DownloadComplete = (int_SdSize = int_Length)
                If bytData.Length > byt.Length Then
                    ' Because the copy always reads from index 0, the loop depends on ChopOff
                    ' returning the bytes after the first 10000. The last chunk needs no chop.
                    bytData = ChopOff(bytData, byt.Length)
                End If
                ' Each chunk is sent as soon as it is built, under REPORT5_detail regardless of
                ' the incoming code.
                SendData2Clients(MyDT1(int_DigCount1), MessageCodes.REPORT5_detail, SocketID)
                int_DigCount1 = int_DigCount1 + 1
            Loop
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process SquareOfReport Request", MsgCd)
        End Try
    End Sub
#End Region

#Region "Pledge Report III"

    ''' <summary>
    ''' Pledge report III summary: only the LoginID goes to GetPledgeReport, and the compressed
    ''' table is chunked as in the square-off details, under PLEDGEIII_SP7_Summary.
    ''' </summary>
    Public Sub ProcessPledgeReportIII(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim oClientPosnReq1 As New ClientPosnRequest
            Dim oFileIO As New clsFileIO
            oClientPosnReq1 = CType(Bytes2Struct(Bytes2Process, oClientPosnReq1.GetType), ClientPosnRequest)
            Dim oDt As New DataTable
            oDt = g_oBusLogic.GetPledgeReport(oClientPosnReq1.LoginID)
            Dim bytData As Byte()
            bytData = oFileIO.CompressDataTable(oDt)
            Dim int_Length As Long = bytData.Length
            Const int_ChunkSize As Int16 = 9999
            Dim MyDT1(int_Length \ int_ChunkSize) As ClientServer.mdlCustom.FileData
            Dim int_DigCount1 As Integer = 0
            Dim int_SdSize As Long = 0
            Do While int_SdSize < int_Length
                Dim byt() As Byte
                ReDim byt(int_ChunkSize)
                System.Array.Copy(bytData, byt, Math.Min(byt.Length, bytData.Length))
                MyDT1(int_DigCount1).NoOfBytes = Math.Min(byt.Length, bytData.Length)
                int_SdSize += MyDT1(int_DigCount1).NoOfBytes
                MyDT1(int_DigCount1).SeqNo = int_DigCount1
                MyDT1(int_DigCount1).FileSize = CType(int_Length, Int32)
                MyDT1(int_DigCount1).FileName = "MyDt1"
                MyDT1(int_DigCount1).FileContent = byt
                MyDT1(int_DigCount1).DownloadComplete = (int_SdSize = int_Length)
                If bytData.Length > byt.Length Then bytData = ChopOff(bytData, byt.Length)
                SendData2Clients(MyDT1(int_DigCount1), MessageCodes.PLEDGEIII_SP7_Summary, SocketID)
                int_DigCount1 = int_DigCount1 + 1
            Loop

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Pledge Report III Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Pledge report III details: the full request goes to the business layer, and the compressed
    ''' table is chunked under PLEDGEIII_SP8_Details.
    ''' </summary>
    Public Sub ProcessPledgeReportIIIDetails(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim oClientPosnReq As New ClientPosnRequest
            Dim oFileIO As New clsFileIO
            oClientPosnReq = CType(Bytes2Struct(Bytes2Process, oClientPosnReq.GetType), ClientPosnRequest)
            Dim oDt As New DataTable
            oDt = g_oBusLogic.GetPledgeReportIIIDetails(oClientPosnReq)
            Dim bytData As Byte()
            bytData = oFileIO.CompressDataTable(oDt)
            Dim int_Length As Long = bytData.Length
            Const int_ChunkSize As Int16 = 9999
            Dim MyDT As ClientServer.mdlCustom.FileData() = _
             New ClientServer.mdlCustom.FileData(int_Length \ int_ChunkSize) {}

            Dim int_DigCount As Integer = 0
            Dim int_SdSize As Long = 0
            Do While int_SdSize < int_Length

                Dim byt() As Byte
                ReDim byt(int_ChunkSize)
                System.Array.Copy(bytData, byt, Math.Min(byt.Length, bytData.Length))
                MyDT(int_DigCount).NoOfBytes = Math.Min(byt.Length, bytData.Length)
                int_SdSize += MyDT(int_DigCount).NoOfBytes
                MyDT(int_DigCount).SeqNo = int_DigCount
                MyDT(int_DigCount).FileSize = CType(int_Length, Int32)
                MyDT(int_DigCount).FileName = "MyDt1"
                MyDT(int_DigCount).FileContent = byt
                MyDT(int_DigCount).DownloadComplete = (int_SdSize = int_Length)
                If bytData.Length > byt.Length Then
                    bytData = ChopOff(bytData, byt.Length)
                End If
                SendData2Clients(MyDT(int_DigCount), MessageCodes.PLEDGEIII_SP8_Details, SocketID)
                int_DigCount = int_DigCount + 1
            Loop
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Pledge Report III Details Request", MsgCd)
        End Try
    End Sub
#End Region

#Region "Pledge Report iV"
    ''' <summary>
    ''' Pledge report IV: rows go out in 30-slot packets of stClientPositionResponse under
    ''' PLEDGEIV_SP6_Detail, counted down as in the report 4 details handler.
    ''' </summary>
    Public Sub ProcessPledgeReportIV(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim oRet As New FuncResponse
        Try
            Dim oClientPosnReq1 As New ClientPosnRequest
            oClientPosnReq1 = CType(Bytes2Struct(Bytes2Process, oClientPosnReq1.GetType), ClientPosnRequest)
            oRet = g_oBusLogic.GetPledgeReportIV(oClientPosnReq1.LoginID)
            Dim oDt As New DataTable
            If oRet.bStatus = True Then
                Dim oDtResp As New DataTable
                oDtResp = CType(oRet.oRetObject, DataTable)
                Dim oClientPosnResp As New stClientPositionResponse
                ReDim oClientPosnResp.stClientPosnRespData(29)
                ' With 65 rows, 65/30 = 2.17 rounds up to 3. The packets carry 2, 1 and 0, and the
                ' last one holds rows 60 to 64.
                oClientPosnResp.Pktcount = CType(Math.Ceiling(oDtResp.Rows.Count / 30), Integer)
                For int_Index As Integer = 0 To oDtResp.Rows.Count - 1
                    Dim int_Count As Integer = int_Index Mod 30
                    ' The pledge columns are stored in position fields of the response structure;
                    ' for example, AppColletPool goes to NetValue and ShortfallPer to Expiry. Each
                    ' field is set only if its column exists, otherwise it keeps its default.
                    If oDtResp.Columns.IndexOf("ClientCode") <> -1 Then oClientPosnResp.stClientPosnRespData(int_Count).CCode = oDtResp.Rows(int_Index)("ClientCode")
                    If oDtResp.Columns.IndexOf("ClientName") <> -1 Then oClientPosnResp.stClientPosnRespData(int_Count).ClientName = oDtResp.Rows(int_Index)("ClientName")
                    If oDtResp.Columns.IndexOf("LedBal") <> -1 Then oClientPosnResp.stClientPosnRespData(int_Count).LedBal = oDtResp.Rows(int_Index)("LedBal")
                    If oDtResp.Columns.IndexOf("AppColletPool") <> -1 Then oClientPosnResp.stClientPosnRespData(int_Count).NetValue = oDtResp.Rows(int_Index)("AppColletPool")
                    If oDtResp.Columns.IndexOf("AppCollPer") <> -1 Then oClientPosnResp.stClientPosnRespData(int_Count).NetQty = oDtResp.Rows(int_Index)("AppCollPer")
                    If oDtResp.Columns.IndexOf("LiquidColletPool") <> -1 Then oClientPosnResp.stClientPosnRespData(int_Count).AHCValue = oDtResp.Rows(int_Index)("LiquidColletPool")
                    If oDtResp.Columns.IndexOf("LiquidColletPer") <> -1 Then oClientPosnResp.stClientPosnRespData(int_Count).MktIncDec = oDtResp.Rows(int_Index)("LiquidColletPer")
                    If oDtResp.Columns.IndexOf("IlliquidShares") <> -1 Then oClientPosnResp.stClientPosnRespData(int_Count).SellQty = oDtResp.Rows(int_Index)("IlliquidShares")
                    If oDtResp.Columns.IndexOf("ShortfallinShare") <> -1 Then oClientPosnResp.stClientPosnRespData(int_Count).BuyQty = oDtResp.Rows(int_Index)("ShortfallinShare")
                    If oDtResp.Columns.IndexOf("ShortfallPer") <> -1 Then oClientPosnResp.stClientPosnRespData(int_Count).Expiry = oDtResp.Rows(int_Index)("ShortfallPer")
                    If oDtResp.Columns.IndexOf("ShortfallinChq") <> -1 Then oClientPosnResp.stClientPosnRespData(int_Count).IntraQty = oDtResp.Rows(int_Index)("ShortfallinChq")
                    ' A full 30-row buffer is sent and replaced only when more rows follow. The
                    ' last group always goes in the closing packet.
                    If (int_Index + 1) Mod 30 = 0 Then
                        If int_Index <> oDtResp.Rows.Count - 1 Then
                            oClientPosnResp.Pktcount -= 1
                            SendData2Clients(oClientPosnResp, MessageCodes.PLEDGEIV_SP6_Detail, SocketID)
                            ReDim oClientPosnResp.stClientPosnRespData(29)
                        End If
                    End If
                Next
                ' The closing packet is sent even with no rows, so the client always gets a
                ' Pktcount of 0.
                oClientPosnResp.Pktcount = 0
                SendData2Clients(oClientPosnResp, MessageCodes.PLEDGEIV_SP6_Detail, SocketID)
            Else
                ' A failed status returns the business layer's message under the incoming code,
                ' with no packets sent.
                SendErrorMsg(SocketID, oRet.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Dim sMsgCode As String = ""
            SendErrorMsg(SocketID, "Unable to Process " & sMsgCode & " Pledge Report iV Request", MsgCd)
        End Try
    End Sub
#End Region

#Region "Comm Open Interest"

    ''' <summary>
    ''' Commodity open interest: the full request goes to GetCommOpenInterest, and the compressed
    ''' table streams in 10000-byte chunks under CommOpenInterest.
    ''' </summary>
    Public Sub ProcessCommOpenInterest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim oClientPosnReq As New ClientPosnRequest
            Dim oFileIO As New clsFileIO
            oClientPosnReq = CType(Bytes2Struct(Bytes2Process, oClientPosnReq.GetType), ClientPosnRequest)
            Dim oDt As New DataTable
            oDt = g_oBusLogic.GetCommOpenInterest(oClientPosnReq)
            Dim bytData As Byte()
            bytData = oFileIO.CompressDataTable(oDt)
            Dim int_Length As Long = bytData.Length
            Const int_ChunkSize As Int16 = 9999
            Dim MyDT As ClientServer.mdlCustom.FileData() = _
             New ClientServer.mdlCustom.FileData(int_Length \ int_ChunkSize) {}

            Dim int_DigCount As Integer = 0
            Dim int_SdSize As Long = 0
            Do While int_SdSize < int_Length

                Dim byt() As Byte
                ReDim byt(int_ChunkSize)
                System.Array.Copy(bytData, byt, Math.Min(byt.Length, bytData.Length))
                MyDT(int_DigCount).NoOfBytes = Math.Min(byt.Length, bytData.Length)
                int_SdSize += MyDT(int_DigCount).NoOfBytes
                MyDT(int_DigCount).SeqNo = int_DigCount
                MyDT(int_DigCount).FileSize = CType(int_Length, Int32)
                MyDT(int_DigCount).FileName = "MyDt1"
                MyDT(int_DigCount).FileContent = byt
                MyDT(int_DigCount).DownloadComplete = (int_SdSize = int_Length)
                ' Once the sent bytes are removed, the next copy starts at the first unsent byte.
                ' The final short chunk leaves bytData unchanged.
                If bytData.Length > byt.Length Then bytData = ChopOff(bytData, byt.Length)
                SendData2Clients(MyDT(int_DigCount), MessageCodes.CommOpenInterest, SocketID)
                int_DigCount = int_DigCount + 1
            Loop

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Commodity Open Interest Request", MsgCd)
        End Try
    End Sub

#End Region

End Module
