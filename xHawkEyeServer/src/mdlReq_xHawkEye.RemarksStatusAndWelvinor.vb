' Handlers here decode a ClientPosnRequest from the received bytes, ask g_oBusLogic for a report,
' and stream the result back to the client on SocketID. Two delivery schemes are used. Risk
' management and the two analysis reports compress a whole DataTable and split it into numbered
' 10000-byte FileData chunks, marking the final one complete. Remarks, pledge and maal phodo
' results are packed row by row into fixed-size structure arrays whose packet count counts down
' and is set to 0 on the final packet. Any exception is logged and answered with an error message
' under the caller's MsgCd.
Option Strict Off
Option Explicit On

Imports ClassLibrary
Imports ClientServer
Imports xHawkEyeStructures.mdlStructures
Partial Friend Module mdlReq_xHawkEye
    ''' <summary>
    ''' Sends the risk management table as compressed chunks under _ID_CLI_GET_RISKMANAGEMENTItem;
    ''' the receiver can rebuild it from SeqNo, NoOfBytes and FileSize and stop at DownloadComplete.
    ''' </summary>
    Public Sub ProcessRiskManagement(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim roClientPosnRequest As New ClientPosnRequest
            Dim oFileIO As New clsFileIO
            roClientPosnRequest = Bytes2Struct(Bytes2Process, roClientPosnRequest.GetType)
            Dim odtSND As New DataTable
            odtSND = g_oBusLogic.GetRiskManagement(roClientPosnRequest)
            ' FileSize and the chunk count come from the compressed length, not from the table's
            ' row count.
            Dim Bytes2Send() As Byte = oFileIO.CompressDataTable(odtSND)
            Dim NoOfPackets2Send As Long = Bytes2Send.Length
            ' The array gets NoOfPackets2Send \ 9999 + 1 slots, which is never fewer than the
            ' number of 10000-byte chunks; for 25000 bytes that is 3 slots for chunks of 10000,
            ' 10000 and 5000. With 0 bytes the loop never runs and nothing is sent.
            Dim stFileData(NoOfPackets2Send \ 9999) As FileData
            Dim iSeqNo As Integer = 0
            Dim lFileSizeCnt As Long = 0
            Do While lFileSizeCnt < NoOfPackets2Send
                ' A fresh 10000-element buffer is allocated each pass, so each stored FileData
                ' keeps its own content and the unused tail of a short final chunk stays zero.
                Dim bFileContent(9999) As Byte
                ' Copies from the front of Bytes2Send; NoOfBytes tells the receiver how many of
                ' the 10000 bytes are real.
                Array.Copy(Bytes2Send, bFileContent, Math.Min(bFileContent.Length, Bytes2Send.Length))
                stFileData(iSeqNo).NoOfBytes = Math.Min(bFileContent.Length, Bytes2Send.Length)
                lFileSizeCnt += stFileData(iSeqNo).NoOfBytes
                stFileData(iSeqNo).SeqNo = iSeqNo
                stFileData(iSeqNo).FileSize = NoOfPackets2Send
                stFileData(iSeqNo).FileName = "Risk Management"
                stFileData(iSeqNo).FileContent = bFileContent
                ' True only for the chunk that brings the running count up to the total, e.g. the
                ' third chunk in the 25000-byte case.
                stFileData(iSeqNo).DownloadComplete = (lFileSizeCnt = NoOfPackets2Send)
                ' The next pass copies from the start of whatever ChopOff returns, so that result
                ' must begin with the unsent bytes. When 10000 or fewer remain no trim is done,
                ' because the count has reached the total and the loop ends.
                If Bytes2Send.Length > bFileContent.Length Then
                    Bytes2Send = ChopOff(Bytes2Send, bFileContent.Length)
                End If
                SendData2Clients(stFileData(iSeqNo), MessageCodes._ID_CLI_GET_RISKMANAGEMENTItem, SocketID)
                iSeqNo += 1
            Loop

        Catch ex As Exception
            ' Chunks sent before the failure are not withdrawn, so the client can see some data
            ' followed by the error.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process Risk Management Report", MsgCd)
        End Try


    End Sub
    ''' <summary>
    ''' Returns client remarks in packets of up to 60 rows under _ID_CLI_GET_CLIENT_REMARKSItem, or
    ''' forwards the business layer's own message when bStatus is false.
    ''' </summary>
    Public Sub ProcessClientRemark(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim roClientPosnRequest As New ClientPosnRequest
            roClientPosnRequest = Bytes2Struct(Bytes2Process, roClientPosnRequest.GetType)
            Dim odtSND As New DataTable
            Dim Response As FuncResponse = g_oBusLogic.GetClientRemarks(roClientPosnRequest)
            If Response.bStatus Then
                Dim odtResult As New DataTable
                odtResult = Response.oRetObject
                Dim oResp As New stNewAgeingDataResponse
                ReDim oResp.stAgeingData(59)
                ' Counts down per packet: with 130 rows it starts at 3, the packets after rows 60
                ' and 120 carry 3 and 2, and the last 10 rows go out with 0. With no rows it is 0
                ' and a single empty packet is sent.
                oResp.PktCount = Math.Ceiling(odtResult.Rows.Count / 60)
                For i As Integer = 0 To odtResult.Rows.Count - 1
                    Dim iLocalCount As Integer = i Mod 60

                    ' Each field is filled only when its column exists, so a missing column leaves
                    ' the default value in that slot.
                    If odtResult.Columns.IndexOf("ClientCode") <> -1 Then oResp.stAgeingData(iLocalCount).ClientCode = odtResult.Rows(i)("ClientCode").ToString.Trim
                    If odtResult.Columns.IndexOf("Name") <> -1 Then oResp.stAgeingData(iLocalCount).Name = odtResult.Rows(i)("Name").ToString.Trim
                    ' Time is read as a Date and converted with D2N; a value that cannot be cast
                    ' to Date raises an exception and ends in the error path.
                    If odtResult.Columns.IndexOf("Time") <> -1 Then oResp.stAgeingData(iLocalCount).Time = D2N(CType(odtResult.Rows(i)("Time"), Date))
                    If odtResult.Columns.IndexOf("Remarks") <> -1 Then oResp.stAgeingData(iLocalCount).Remarks = odtResult.Rows(i)("Remarks").ToString.Trim


                    ' A full block is sent immediately unless it holds the final row. In that case
                    ' the block is left for the send after the loop, so exactly 120 rows produce
                    ' two packets, not three.
                    If ((i + 1) Mod 60) = 0 Then
                        If i <> odtResult.Rows.Count - 1 Then
                            SendData2Clients(oResp, MessageCodes._ID_CLI_GET_CLIENT_REMARKSItem, SocketID)
                            ' ReDim clears every slot, so a partial final block never carries rows
                            ' from the previous packet.
                            ReDim oResp.stAgeingData(59)
                            oResp.PktCount -= 1
                        End If
                    End If
                Next
                ' 0 marks the last packet regardless of how far the countdown got.
                oResp.PktCount = 0
                SendData2Clients(oResp, MessageCodes._ID_CLI_GET_CLIENT_REMARKSItem, SocketID)
            Else
                SendErrorMsg(SocketID, Response.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process Client Remarks Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Returns pledge status in packets of up to 150 rows under _ID_CLI_GET_PLEDGE_STATUS, with the
    ''' same countdown and final 0 packet as the remarks handler.
    ''' </summary>
    Public Sub ProcessPledgeReportStatus(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim Response As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim roClientPosnRequest As New ClientPosnRequest
            roClientPosnRequest = Bytes2Struct(Bytes2Process, roClientPosnRequest.GetType)
            Dim odtSND As New DataTable

            Dim response1 As FuncResponse = g_oBusLogic.GetPledgeStatus(roClientPosnRequest)
            If response1.bStatus Then
                Dim odtResult As New DataTable
                odtResult = response1.oRetObject
                Dim oresp As New stClientPositionDataResponse
                ReDim oresp.stClPosnData(149)
                ' 300 rows give 2 here; the first 150 are sent with 2, the last 150 go out with 0.
                oresp.Pktcount = CInt(Math.Ceiling(odtResult.Rows.Count / 150))
                For i As Integer = 0 To odtResult.Rows.Count - 1
                    Dim iLocalCount As Integer = i Mod 150
                    ' Only the BOD field is filled, taken from a column named Column1 when the
                    ' result has one.
                    If odtResult.Columns.IndexOf("Column1") <> -1 Then oresp.stClPosnData(iLocalCount).BOD = odtResult.Rows(i).Item("Column1")
                    If ((i + 1) Mod 150 = 0) Then
                        If (i <> odtResult.Rows.Count - 1) Then
                            SendData2Clients(oresp, MessageCodes._ID_CLI_GET_PLEDGE_STATUS, SocketID)
                            ReDim oresp.stClPosnData(149)
                            oresp.Pktcount = oresp.Pktcount - 1
                        End If
                    End If
                Next
                oresp.Pktcount = 0
                SendData2Clients(oresp, MessageCodes._ID_CLI_GET_PLEDGE_STATUS, SocketID)
            Else
                ' Unlike the remarks handler, a false bStatus sends a fixed text instead of
                ' response1.Msg.
                SendErrorMsg(SocketID, "Unable to process Pledge Status Request", MsgCd)
            End If

        Catch ex As Exception
            ' Failures here are logged and an error message is sent back, as for a false
            ' bStatus.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process Pledge Status Request", MsgCd)
        End Try

    End Sub
    ''' <summary>
    ''' Same packing as the pledge handler, with data from GetMaalPhodoStatus and packets sent under
    ''' _ID_CLI_GET_MAALPHODO_STATUS.
    ''' </summary>
    Public Sub ProcessMaalPhodoStatus(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim Response As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim roClientPosnRequest As New ClientPosnRequest
            roClientPosnRequest = Bytes2Struct(Bytes2Process, roClientPosnRequest.GetType)
            Dim odtSND As New DataTable

            Dim response1 As FuncResponse = g_oBusLogic.GetMaalPhodoStatus(roClientPosnRequest)
            If response1.bStatus Then
                Dim odtResult As New DataTable
                odtResult = response1.oRetObject
                Dim oresp As New stClientPositionDataResponse
                ReDim oresp.stClPosnData(149)
                oresp.Pktcount = CInt(Math.Ceiling(odtResult.Rows.Count / 150))
                For i As Integer = 0 To odtResult.Rows.Count - 1
                    Dim iLocalCount As Integer = i Mod 150
                    ' Only BOD is filled, from Column1 when present.
                    If odtResult.Columns.IndexOf("Column1") <> -1 Then oresp.stClPosnData(iLocalCount).BOD = odtResult.Rows(i).Item("Column1")
                    If ((i + 1) Mod 150 = 0) Then
                        If (i <> odtResult.Rows.Count - 1) Then
                            SendData2Clients(oresp, MessageCodes._ID_CLI_GET_MAALPHODO_STATUS, SocketID)
                            ReDim oresp.stClPosnData(149)
                            oresp.Pktcount = oresp.Pktcount - 1
                        End If
                    End If
                Next
                oresp.Pktcount = 0
                SendData2Clients(oresp, MessageCodes._ID_CLI_GET_MAALPHODO_STATUS, SocketID)
            Else
                ' A false bStatus gets the same fixed text as a caught exception, so the client
                ' cannot tell the two apart.
                SendErrorMsg(SocketID, "Unable to process Maal Phodo Status Request", MsgCd)
            End If

        Catch ex As Exception
            ' As in the pledge handler, failures are logged and an error message is sent back.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process Maal Phodo Status Request", MsgCd)
        End Try

    End Sub
    ''' <summary>
    ''' Sends the analysis table as compressed 10000-byte chunks under
    ''' _ID_CLI_GET_WELVINORANALYSISItem, using the same chunking rules as the risk management
    ''' handler.
    ''' </summary>
    Public Sub ProcessWelvinorAnalysis(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim roClientPosnRequest As New ClientPosnRequest
            Dim oFileIO As New clsFileIO
            roClientPosnRequest = Bytes2Struct(Bytes2Process, roClientPosnRequest.GetType)
            Dim odtSND As New DataTable
            odtSND = g_oBusLogic.GetWelvinorAnalysis(roClientPosnRequest)
            Dim Bytes2Send() As Byte = oFileIO.CompressDataTable(odtSND)
            Dim NoOfPackets2Send As Long = Bytes2Send.Length
            Dim stFileData(NoOfPackets2Send \ 9999) As FileData
            Dim iSeqNo As Integer = 0
            Dim lFileSizeCnt As Long = 0
            Do While lFileSizeCnt < NoOfPackets2Send
                Dim bFileContent(9999) As Byte
                Array.Copy(Bytes2Send, bFileContent, Math.Min(bFileContent.Length, Bytes2Send.Length))
                stFileData(iSeqNo).NoOfBytes = Math.Min(bFileContent.Length, Bytes2Send.Length)
                lFileSizeCnt += stFileData(iSeqNo).NoOfBytes
                stFileData(iSeqNo).SeqNo = iSeqNo
                stFileData(iSeqNo).FileSize = NoOfPackets2Send
                ' The details handler uses this same FileName, so only the message code separates
                ' the two downloads on the client.
                stFileData(iSeqNo).FileName = "WelvinorAnalysis"
                stFileData(iSeqNo).FileContent = bFileContent
                stFileData(iSeqNo).DownloadComplete = (lFileSizeCnt = NoOfPackets2Send)
                If Bytes2Send.Length > bFileContent.Length Then
                    Bytes2Send = ChopOff(Bytes2Send, bFileContent.Length)
                End If
                SendData2Clients(stFileData(iSeqNo), MessageCodes._ID_CLI_GET_WELVINORANALYSISItem, SocketID)
                iSeqNo += 1
            Loop

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process Analysis Report Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Chunked compressed delivery of the detail table under
    ''' _ID_CLI_GET_WELVINORANALYSIS_DETAILSItem, identical in sizing, trimming and completion flag
    ''' to the summary handler.
    ''' </summary>
    Public Sub ProcessWelvinorAnalysisDetails(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim roClientPosnRequest As New ClientPosnRequest
            Dim oFileIO As New clsFileIO
            roClientPosnRequest = Bytes2Struct(Bytes2Process, roClientPosnRequest.GetType)
            Dim odtSND As New DataTable
            odtSND = g_oBusLogic.GetWelvinorAnalysisDetails(roClientPosnRequest)
            Dim Bytes2Send() As Byte = oFileIO.CompressDataTable(odtSND)
            Dim NoOfPackets2Send As Long = Bytes2Send.Length
            Dim stFileData(NoOfPackets2Send \ 9999) As FileData
            Dim iSeqNo As Integer = 0
            Dim lFileSizeCnt As Long = 0
            Do While lFileSizeCnt < NoOfPackets2Send
                Dim bFileContent(9999) As Byte
                Array.Copy(Bytes2Send, bFileContent, Math.Min(bFileContent.Length, Bytes2Send.Length))
                stFileData(iSeqNo).NoOfBytes = Math.Min(bFileContent.Length, Bytes2Send.Length)
                lFileSizeCnt += stFileData(iSeqNo).NoOfBytes
                stFileData(iSeqNo).SeqNo = iSeqNo
                stFileData(iSeqNo).FileSize = NoOfPackets2Send
                stFileData(iSeqNo).FileName = "WelvinorAnalysis"
                stFileData(iSeqNo).FileContent = bFileContent
                stFileData(iSeqNo).DownloadComplete = (lFileSizeCnt = NoOfPackets2Send)
                If Bytes2Send.Length > bFileContent.Length Then
                    Bytes2Send = ChopOff(Bytes2Send, bFileContent.Length)
                End If
                SendData2Clients(stFileData(iSeqNo), MessageCodes._ID_CLI_GET_WELVINORANALYSIS_DETAILSItem, SocketID)
                iSeqNo += 1
            Loop

        Catch ex As Exception
            ErrorLog(ex)
            ' The error text matches the summary handler's, so MsgCd is the only thing that tells
            ' the client which request failed.
            SendErrorMsg(SocketID, "Unable to process Analysis Report Request", MsgCd)
        End Try
    End Sub
End Module
