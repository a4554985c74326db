' Answers client report requests that arrive as raw bytes on a socket. Each handler decodes the
' bytes into a ClientPosnRequest, asks g_oBusLogic for a DataTable, and streams the result back to
' the same SocketID through SendData2Clients. The first three handlers compress the whole table
' and send it as a numbered series of FileData chunks of up to 10000 bytes. The last three pack
' rows into fixed-size structure arrays and send one packet per 60 or 200 rows, with PktCount
' telling the client how many packets still follow. Failures are logged with ErrorLog and answered
' through SendErrorMsg under the request's own message code.
Option Strict Off
Option Explicit On

Imports System.Data
Imports System.Data.OleDb
Imports xHawkEyeStructures
Imports xHawkEyeDataLayer
Imports ClientServer.mdlCommon
Imports ClientServer.mdlCustom
Imports ClassLibrary.clsFileIO
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure

Partial Module mdlReq_xHawkEye

    ''' <summary>
    ''' Sends the Maal client analysis table as a compressed file in chunks. The client can rebuild
    ''' it from SeqNo order and FileSize, and stops when a chunk has DownloadComplete set.
    ''' </summary>
    Public Sub ProcessMaalAnalysisRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim oResponse As FuncResponse = Nothing
        Dim oClientPosnRequest As mdlStructures.ClientPosnRequest = Nothing

        Try
            oClientPosnRequest = New mdlStructures.ClientPosnRequest

            Dim oFileIO As New ClassLibrary.clsFileIO

            Dim raw As Object
            ' If Bytes2Struct yields Nothing, the freshly created empty request is kept, so the
            ' business call still runs with default request fields.
            raw = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)
            oClientPosnRequest = IIf(raw Is Nothing, oClientPosnRequest, raw)

            Dim dt As DataTable
            dt = New DataTable

            dt = g_oBusLogic.getMaalClientAnalysisData(oClientPosnRequest)

            Dim byZip() As Byte = oFileIO.CompressDataTable(dt)
            Dim nBytesToCopy As Long = byZip.Length

            ' The upper bound is n \ 9999, so the array holds n \ 9999 + 1 slots. That is never
            ' fewer than the ceil(n / 10000) chunks the loop fills. For 25000 bytes: 25000 \ 9999
            ' = 2, giving slots 0 to 2 for three chunks.
            Dim oFileData(CInt(nBytesToCopy \ 9999)) As FileData

            Dim iSeqNo As Integer = 0
            Dim bytCopied As Long = 0


            Do While bytCopied < nBytesToCopy
                ' The upper bound 9999 gives 10000 elements. A new buffer each pass means every
                ' sent FileData holds its own array. In the final chunk, the bytes past NoOfBytes
                ' stay zero.
                Dim bytTemp(9999) As Byte

                ' Each pass copies from the start of byZip. Moving forward through the data
                ' therefore depends on ChopOff shortening byZip by the 10000 bytes just copied.
                Array.Copy(byZip, bytTemp, Math.Min(bytTemp.Length, byZip.Length))

                ' Tracing 25000 bytes: the chunks carry 10000, 10000 and 5000 bytes. At most 10000
                ' fits easily in a Short.
                oFileData(iSeqNo).NoOfBytes = CShort(Math.Min(bytTemp.Length, byZip.Length))
                bytCopied += oFileData(iSeqNo).NoOfBytes
                oFileData(iSeqNo).SeqNo = iSeqNo
                oFileData(iSeqNo).FileSize = CInt(nBytesToCopy)
                oFileData(iSeqNo).FileName = "MaalPhodo"
                oFileData(iSeqNo).FileContent = bytTemp
                ' Becomes true only on the chunk that brings bytCopied up to the full compressed
                ' length. For 25000 bytes that is chunk 2. If the compressed buffer were empty,
                ' the loop would not run and nothing would be sent.
                oFileData(iSeqNo).DownloadComplete = (bytCopied = nBytesToCopy)

                ' On the last chunk byZip is no longer than the buffer, so it is left as is and
                ' the loop ends on the bytCopied test.
                If byZip.Length > bytTemp.Length Then
                    byZip = ChopOff(byZip, bytTemp.Length)
                End If

                ' Chunks go out as soon as each is built. If a later step throws, the client has
                ' already received the earlier chunks, followed by an error message.
                SendData2Clients(oFileData(iSeqNo), mdlStructures.MessageCodes.C_MAAL_ANALYSIS_RESPONSE, SocketID)
                iSeqNo += 1

            Loop
            Exit Sub

        Catch ex As Exception
            ' The error goes back under MsgCd, the code of the incoming request, rather than the
            ' response code used for the chunks.
            ErrorLog(ex)
            Call SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
        End Try
    End Sub
    Public Sub ProcessUnPledgeReportIRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim oResponse As FuncResponse = Nothing
        Dim oClientPosnRequest As mdlStructures.ClientPosnRequest = Nothing

        Try
            oClientPosnRequest = New mdlStructures.ClientPosnRequest

            Dim oFileIO As New ClassLibrary.clsFileIO

            Dim raw As Object
            raw = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)
            oClientPosnRequest = IIf(raw Is Nothing, oClientPosnRequest, raw)

            Dim dt As DataTable
            dt = New DataTable

            dt = g_oBusLogic.getUnPledgeReportI(oClientPosnRequest)

            Dim byZip() As Byte = oFileIO.CompressDataTable(dt)
            Dim nBytesToCopy As Long = byZip.Length

            Dim oFileData(CInt(nBytesToCopy \ 9999)) As FileData

            Dim iSeqNo As Integer = 0
            Dim bytCopied As Long = 0


            Do While bytCopied < nBytesToCopy
                Dim bytTemp(9999) As Byte

                Array.Copy(byZip, bytTemp, Math.Min(bytTemp.Length, byZip.Length))

                oFileData(iSeqNo).NoOfBytes = CShort(Math.Min(bytTemp.Length, byZip.Length))
                bytCopied += oFileData(iSeqNo).NoOfBytes
                oFileData(iSeqNo).SeqNo = iSeqNo
                oFileData(iSeqNo).FileSize = CInt(nBytesToCopy)
                oFileData(iSeqNo).FileName = "UnPledgeI"
                oFileData(iSeqNo).FileContent = bytTemp
                oFileData(iSeqNo).DownloadComplete = (bytCopied = nBytesToCopy)

                If byZip.Length > bytTemp.Length Then
                    byZip = ChopOff(byZip, bytTemp.Length)
                End If

                SendData2Clients(oFileData(iSeqNo), mdlStructures.MessageCodes.C_UNPLEDGE_REPORT_I_RESPONSE, SocketID)
                iSeqNo += 1

            Loop
            Exit Sub

        Catch ex As Exception
            ErrorLog(ex)
            Call SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Same chunked transfer again. The table comes from getUnPledgeReportIDetails, and each chunk
    ''' is named "UnPledgeI Details" and sent with its own response code.
    ''' </summary>
    Public Sub ProcessUnPledgeReportDetails(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim oResponse As FuncResponse = Nothing
        Dim oClientPosnRequest As mdlStructures.ClientPosnRequest = Nothing

        Try
            oClientPosnRequest = New mdlStructures.ClientPosnRequest

            Dim oFileIO As New ClassLibrary.clsFileIO

            Dim raw As Object
            raw = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)
            oClientPosnRequest = IIf(raw Is Nothing, oClientPosnRequest, raw)

            Dim dt As DataTable
            dt = New DataTable

            dt = g_oBusLogic.getUnPledgeReportIDetails(oClientPosnRequest)

            Dim byZip() As Byte = oFileIO.CompressDataTable(dt)
            Dim nBytesToCopy As Long = byZip.Length

            Dim oFileData(CInt(nBytesToCopy \ 9999)) As FileData

            Dim iSeqNo As Integer = 0
            Dim bytCopied As Long = 0


            Do While bytCopied < nBytesToCopy
                Dim bytTemp(9999) As Byte

                Array.Copy(byZip, bytTemp, Math.Min(bytTemp.Length, byZip.Length))

                oFileData(iSeqNo).NoOfBytes = CShort(Math.Min(bytTemp.Length, byZip.Length))
                bytCopied += oFileData(iSeqNo).NoOfBytes
                oFileData(iSeqNo).SeqNo = iSeqNo
                oFileData(iSeqNo).FileSize = CInt(nBytesToCopy)
                oFileData(iSeqNo).FileName = "UnPledgeI Details"
                oFileData(iSeqNo).FileContent = bytTemp
                oFileData(iSeqNo).DownloadComplete = (bytCopied = nBytesToCopy)

                If byZip.Length > bytTemp.Length Then
                    byZip = ChopOff(byZip, bytTemp.Length)
                End If

                SendData2Clients(oFileData(iSeqNo), mdlStructures.MessageCodes.C_UNPLEDGE_REPORT_I_DETAILS_RESPONSE, SocketID)
                iSeqNo += 1

            Loop
            Exit Sub

        Catch ex As Exception
            ErrorLog(ex)
            Call SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Sends branch-wise summary rows in packets of 60 structures. The response code is picked from
    ''' sSegment, and the segment is also written into the request before the business call.
    ''' </summary>
    Public Sub ProcessBrWiseSummaryDetailsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sSegment As String, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim oClientPosnRequest As mdlStructures.ClientPosnRequest = Nothing


        Dim oDT As DataTable
        Dim oFuncRes As FuncResponse

        Try
            oClientPosnRequest = New mdlStructures.ClientPosnRequest
            Dim raw As Object
            raw = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)
            oClientPosnRequest = IIf(raw Is Nothing, oClientPosnRequest, raw)
            ' The segment passed in by the caller overrides any Segment value decoded from the
            ' client bytes.
            oClientPosnRequest.Segment = sSegment.Trim
            oDT = New DataTable
            ' The business layer reports success in bStatus. On success, oRetObject is expected to
            ' hold the DataTable that is cast below.
            oFuncRes = g_oBusLogic.GetBranchWiseSummaryDetail(oClientPosnRequest)

            If oFuncRes.bStatus Then


                Dim oSummaryData As New DataTable

                oSummaryData = CType(oFuncRes.oRetObject, DataTable)

                Dim oGroupResponse As New mdlStructures.stClSummaryDataResponse
                ReDim oGroupResponse.stSummData(59)
                ' PktCount starts as the total packet count and is lowered before each mid-stream
                ' send, so each packet carries how many packets follow it. For 130 rows: start at
                ' 3, then send with 2 after row 59 and with 1 after row 119. The final packet is
                ' sent with 0.
                oGroupResponse.PktCount = CInt(Math.Ceiling(oSummaryData.Rows.Count / 60))

                For iPkt As Integer = 0 To oSummaryData.Rows.Count - 1

                    ' Rows map to slots 0 to 59, and the slot index wraps back to 0 after each
                    ' full packet is sent.
                    Dim iIndex As Integer = iPkt Mod 60

                    With oGroupResponse.stSummData(iIndex)

                        .BranchID = oSummaryData.Rows(iPkt)("BranchId").ToString.Trim()
                        .ClientCode = oSummaryData.Rows(iPkt)("ClientCode").ToString.Trim()
                        .ClientName = oSummaryData.Rows(iPkt)("ClientName").ToString.Trim()
                        .BranchName = oSummaryData.Rows(iPkt)("BranchName").ToString.Trim()
                        ' Amounts are sent as whole hundredths. For example, 1234.567 becomes
                        ' 123456.7, which CLng rounds to 123457. A DBNull value in any of these
                        ' columns makes CDbl throw, which ends up in the Catch block.
                        .BuyValue = CLng(CDbl(oSummaryData.Rows(iPkt)("BuyAmt")) * 100)
                        .SellValue = CLng(CDbl(oSummaryData.Rows(iPkt)("SellAmt")) * 100)
                        .LedgerBal = CLng(CDbl(oSummaryData.Rows(iPkt)("LedgerBal")) * 100)
                        .Holding = CLng(CDbl(oSummaryData.Rows(iPkt)("Holding")) * 100)
                        .ProfitLoss = CLng(CDbl(oSummaryData.Rows(iPkt)("ProfitLoss")) * 100)
                        .NetTurnOver = CLng(CDbl(oSummaryData.Rows(iPkt)("NetAmt")) * 100)
                        .TotalTurnOver = CLng(CDbl(oSummaryData.Rows(iPkt)("TurnOver")) * 100)
                        .NetLedger = CLng(CDbl(oSummaryData.Rows(iPkt)("NetLedger")) * 100)
                    End With

                    ' A packet is sent here only when it is full and more rows follow. When the
                    ' row count is an exact multiple of 60, the last full packet is left for the
                    ' send after the loop, so it goes out with PktCount 0.
                    If ((iPkt + 1) Mod 60) = 0 Then

                        If iPkt <> oSummaryData.Rows.Count - 1 Then
                            oGroupResponse.PktCount -= 1
                            ' Only segments "C" and "F" have response codes. For any other segment
                            ' no packet is sent, and no error is sent either.
                            If sSegment.Trim = "C" Then
                                SendData2Clients(oGroupResponse, mdlStructures.MessageCodes.C_BRANCH_WISE_SUMMARY_RESPONSE_C, SocketID)

                            ElseIf sSegment.Trim = "F" Then
                                SendData2Clients(oGroupResponse, mdlStructures.MessageCodes.C_BRANCH_WISE_SUMMARY_RESPONSE_F, SocketID)

                            End If

                            ' ReDim without Preserve gives a cleared array. In a final partial
                            ' packet, the slots past the last row therefore hold default values.
                            ReDim oGroupResponse.stSummData(59)

                        End If

                    End If

                Next


                ' The closing packet always goes out, even with zero rows, where it carries 60
                ' empty slots. PktCount 0 marks it as the last packet.
                oGroupResponse.PktCount = 0
                If sSegment.Trim = "C" Then
                    SendData2Clients(oGroupResponse, mdlStructures.MessageCodes.C_BRANCH_WISE_SUMMARY_RESPONSE_C, SocketID)

                ElseIf sSegment.Trim = "F" Then
                    SendData2Clients(oGroupResponse, mdlStructures.MessageCodes.C_BRANCH_WISE_SUMMARY_RESPONSE_F, SocketID)

                End If
            Else
                ' The business layer's own failure message is returned to the client.
                Call SendErrorMsg(SocketID, oFuncRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' If earlier packets were already sent, this message follows them.
            Call SendErrorMsg(SocketID, "Unable to Process Branch Wise Summary Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Sends branch-level FNO M2M summary rows in packets of 200 structures. It uses the same
    ''' PktCount countdown and closing packet as the branch summary handler, but has a single
    ''' response code and no segment handling.
    ''' </summary>
    Public Sub ProcessBrWiseFNOM2MSummaryRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim oClientPosnRequest As mdlStructures.ClientPosnRequest = Nothing


        Dim oFuncRes As FuncResponse

        Try
            oClientPosnRequest = New mdlStructures.ClientPosnRequest
            Dim raw As Object
            raw = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)
            oClientPosnRequest = IIf(raw Is Nothing, oClientPosnRequest, raw)
            oFuncRes = g_oBusLogic.GetBrWiseFNOM2MSummary(oClientPosnRequest)

            If oFuncRes.bStatus Then


                Dim oSummaryData As New DataTable

                oSummaryData = CType(oFuncRes.oRetObject, DataTable)

                Dim oGroupResponse As New mdlStructures.stBrFNOM2MSummaryResponse
                ReDim oGroupResponse.BrM2MSummary(199)
                ' For 450 rows this starts at 3. Packets go out after rows 199 and 399 with
                ' PktCount 2 and 1, and the last 50 rows follow with 0.
                oGroupResponse.PktCount = CInt(Math.Ceiling(oSummaryData.Rows.Count / 200))

                For iPkt As Integer = 0 To oSummaryData.Rows.Count - 1

                    Dim iIndex As Integer = iPkt Mod 200

                    With oGroupResponse.BrM2MSummary(iIndex)

                        .BranchID = oSummaryData.Rows(iPkt)("BranchID").ToString
                        .BranchName = oSummaryData.Rows(iPkt)("BranchName").ToString
                        ' Each margin, premium and obligation column is scaled by 100 and rounded
                        ' to a whole number before sending.
                        .LedBal = CLng(CDbl(oSummaryData.Rows(iPkt)("LedBalFNO")) * 100)
                        .InitSPANMgn = CLng(CDbl(oSummaryData.Rows(iPkt)("InitSPANMgn")) * 100)
                        .InitExpMgn = CLng(CDbl(oSummaryData.Rows(iPkt)("InitExpMgn")) * 100)
                        .TotalInitMgn = CLng(CDbl(oSummaryData.Rows(iPkt)("TotalInitMgn")) * 100)
                        .FNOM2M = CLng(CDbl(oSummaryData.Rows(iPkt)("FNOMTM")) * 100)
                        .OptBuyPrem = CLng(CDbl(oSummaryData.Rows(iPkt)("OptBuyPrem")) * 100)
                        .OptSellPrem = CLng(CDbl(oSummaryData.Rows(iPkt)("OptSellPrem")) * 100)
                        .OptBSPrem = CLng(CDbl(oSummaryData.Rows(iPkt)("OptBSPrem")) * 100)
                        .OptM2M = CLng(CDbl(oSummaryData.Rows(iPkt)("OptMTM")) * 100)
                        .Obligation = CLng(CDbl(oSummaryData.Rows(iPkt)("Obligation")) * 100)
                        .CurrSPANMgn = CLng(CDbl(oSummaryData.Rows(iPkt)("CurrSPANMgn")) * 100)
                        .CurrExpMgn = CLng(CDbl(oSummaryData.Rows(iPkt)("CurrExpMgn")) * 100)
                        .TotalCurrMgn = CLng(CDbl(oSummaryData.Rows(iPkt)("TotalCurrMgn")) * 100)
                        .IncDecSPANMargin = CLng(CDbl(oSummaryData.Rows(iPkt)("IncDecSPANMgn")) * 100)
                        .IncDecExpMargin = CLng(CDbl(oSummaryData.Rows(iPkt)("IncDecExpMgn")) * 100)
                        .TotalIncDecMargin = CLng(CDbl(oSummaryData.Rows(iPkt)("TotalIncDecMgn")) * 100)
                        .NetObligation = CLng(CDbl(oSummaryData.Rows(iPkt)("NetObligation")) * 100)
                        ' StockValue is read only when the result table has that column. Otherwise
                        ' the slot keeps its default. Unlike the other amounts, it is passed
                        ' through Conv2Dbl without the 100 scaling.
                        If Not oSummaryData.Columns.IndexOf("StockValue") = -1 Then
                            .StockValue = Conv2Dbl(oSummaryData.Rows(iPkt)("StockValue"))
                        End If
                    End With

                    ' A full 200-row packet is sent here only when more rows follow. An exact
                    ' multiple of 200 leaves the last full packet to the closing send.
                    If ((iPkt + 1) Mod 200) = 0 Then

                        If iPkt <> oSummaryData.Rows.Count - 1 Then
                            oGroupResponse.PktCount -= 1
                            SendData2Clients(oGroupResponse, mdlStructures.MessageCodes.C_BR_FNOM2MSUMMARY_RESPONSE, SocketID)
                            ' A cleared array for the next packet keeps stale rows out of a
                            ' shorter final packet.
                            ReDim oGroupResponse.BrM2MSummary(199)

                        End If

                    End If

                Next

                ' Always sent, including when the table has no rows, so the client always receives
                ' a packet with PktCount 0.
                oGroupResponse.PktCount = 0
                SendData2Clients(oGroupResponse, mdlStructures.MessageCodes.C_BR_FNOM2MSUMMARY_RESPONSE, SocketID)

            Else
                Call SendErrorMsg(SocketID, oFuncRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Call SendErrorMsg(SocketID, "Unable to Process Branch Wise FNO M2M Summary Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Client-level version of the FNO M2M summary. It adds client code and name to each structure,
    ''' sends on the details response code, and has no StockValue column check.
    ''' </summary>
    Public Sub ProcessBrWiseFNOM2MSummaryDetailsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim oClientPosnRequest As mdlStructures.ClientPosnRequest = Nothing


        Dim oFuncRes As FuncResponse

        Try
            oClientPosnRequest = New mdlStructures.ClientPosnRequest
            Dim raw As Object
            raw = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)
            oClientPosnRequest = IIf(raw Is Nothing, oClientPosnRequest, raw)
            oFuncRes = g_oBusLogic.GetBrWiseFNOM2MSummaryDetails(oClientPosnRequest)

            If oFuncRes.bStatus Then


                Dim oSummaryData As New DataTable

                oSummaryData = CType(oFuncRes.oRetObject, DataTable)

                Dim oGroupResponse As New mdlStructures.stBrFNOM2MSummaryResponse
                ReDim oGroupResponse.BrM2MSummary(199)
                oGroupResponse.PktCount = CInt(Math.Ceiling(oSummaryData.Rows.Count / 200))

                For iPkt As Integer = 0 To oSummaryData.Rows.Count - 1

                    Dim iIndex As Integer = iPkt Mod 200

                    With oGroupResponse.BrM2MSummary(iIndex)

                        ' Text fields are trimmed here, unlike in the branch-level handler, which
                        ' sends BranchID and BranchName untrimmed.
                        .BranchID = oSummaryData.Rows(iPkt)("BranchId").ToString.Trim()
                        .ClientCode = oSummaryData.Rows(iPkt)("ClientCode").ToString.Trim()
                        .ClientName = oSummaryData.Rows(iPkt)("ClientName").ToString.Trim()
                        .BranchName = oSummaryData.Rows(iPkt)("BranchName").ToString.Trim()
                        .LedBal = CLng(CDbl(oSummaryData.Rows(iPkt)("LedBalFNO")) * 100)
                        .InitSPANMgn = CLng(CDbl(oSummaryData.Rows(iPkt)("InitSPANMgn")) * 100)
                        .InitExpMgn = CLng(CDbl(oSummaryData.Rows(iPkt)("InitExpMgn")) * 100)
                        .TotalInitMgn = CLng(CDbl(oSummaryData.Rows(iPkt)("TotalInitMgn")) * 100)
                        .FNOM2M = CLng(CDbl(oSummaryData.Rows(iPkt)("FNOMTM")) * 100)
                        .OptBuyPrem = CLng(CDbl(oSummaryData.Rows(iPkt)("OptBuyPrem")) * 100)
                        .OptSellPrem = CLng(CDbl(oSummaryData.Rows(iPkt)("OptSellPrem")) * 100)
                        .OptBSPrem = CLng(CDbl(oSummaryData.Rows(iPkt)("OptBSPrem")) * 100)
                        .OptM2M = CLng(CDbl(oSummaryData.Rows(iPkt)("OptMTM")) * 100)
                        .Obligation = CLng(CDbl(oSummaryData.Rows(iPkt)("Obligation")) * 100)
                        .CurrSPANMgn = CLng(CDbl(oSummaryData.Rows(iPkt)("CurrSPANMgn")) * 100)
                        .CurrExpMgn = CLng(CDbl(oSummaryData.Rows(iPkt)("CurrExpMgn")) * 100)
                        .TotalCurrMgn = CLng(CDbl(oSummaryData.Rows(iPkt)("TotalCurrMgn")) * 100)
                        .IncDecSPANMargin = CLng(CDbl(oSummaryData.Rows(iPkt)("IncDecSPANMgn")) * 100)
                        .IncDecExpMargin = CLng(CDbl(oSummaryData.Rows(iPkt)("IncDecExpMgn")) * 100)
                        .TotalIncDecMargin = CLng(CDbl(oSummaryData.Rows(iPkt)("TotalIncDecMgn")) * 100)
                        .NetObligation = CLng(CDbl(oSummaryData.Rows(iPkt)("NetObligation")) * 100)

                    End With

                    ' Same batching rule as the branch-level handler: send mid-stream only when a
                    ' 200-row packet is full and it is not the last row.
                    If ((iPkt + 1) Mod 200) = 0 Then

                        If iPkt <> oSummaryData.Rows.Count - 1 Then
                            oGroupResponse.PktCount -= 1
                            SendData2Clients(oGroupResponse, mdlStructures.MessageCodes.C_BR_FNOM2MSUMMARY_DETAILS_RESPONSE, SocketID)

                            ReDim oGroupResponse.BrM2MSummary(199)

                        End If

                    End If

                Next

                ' The closing packet with PktCount 0 marks the end of the stream for the client.
                oGroupResponse.PktCount = 0
                SendData2Clients(oGroupResponse, mdlStructures.MessageCodes.C_BR_FNOM2MSUMMARY_DETAILS_RESPONSE, SocketID)

            Else
                Call SendErrorMsg(SocketID, oFuncRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Call SendErrorMsg(SocketID, "Unable to Process Branch Wise FNO M2M Summary Details Request", MsgCd)
        End Try
    End Sub
End Module
