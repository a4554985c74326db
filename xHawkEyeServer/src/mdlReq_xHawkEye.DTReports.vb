' Answers client report requests from the server side. Each public handler turns the raw request
' bytes into a ClientPosnRequest, asks the shared g_oBusLogic object for the data, and sends the
' reply to the requesting socket. The branch summary reply goes out as fixed 60-row structures.
' Most other reports compress the DataTable and send it as numbered 10000-byte FileData chunks.
' ProcessDTReportRequest and its NEW variant pass the table to SendDt2Client instead. Failures go
' to ErrorLog and are usually answered with SendErrorMsg under the caller's MsgCd, so the client
' gets an error reply rather than nothing.
Imports System.Net.Sockets
Imports ClientServer.mdlCommon
Imports ClientServer.mdlCustom
Imports xHawkEyeDataLayer.mdlDataProcs
Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeStructures

Imports ClassLibrary.mdlStructure
Imports ClassLibrary.mdlCommonFiles
Imports mdlStructures

Imports xHawkEyeStructures.mdlCommon
Imports System.Data.SqlClient
Imports System.Math

Partial Module mdlReq_xHawkEye

#Region "Client Branch Summary"
    ''' <summary>
    ''' Sends the branch-wise summary for a segment in packets of up to 60 rows. Every packet's
    ''' PktCount holds the number of packets still to follow, and the final packet always carries 0,
    ''' so the client can tell when the set is complete.
    ''' </summary>
    Public Sub ProcessBrWiseSummaryRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, _
                                           ByVal sSegment As String, _
                                           ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try

            ' Bytes2Struct returns a fresh object built from the request bytes, so the instance
            ' created here only supplies the target type.
            Dim stReq As New ClientPosnRequest
            stReq = Bytes2Struct(Bytes2Process, stReq.GetType)

            Dim dt As New DataTable
            ' The segment is trimmed for the business call. The reply code below compares the
            ' untrimmed value, so only an exact "C" or "F" gets a data reply.
            Dim oRetStruct As FuncResponse = g_oBusLogic.GetBranchWiseSummary(stReq, sSegment.Trim)

            If oRetStruct.bStatus Then
                Dim oClSumm As New DataTable
                oClSumm = CType(oRetStruct.oRetObject, DataTable)

                Dim stClntSumm As New stClSummaryDataResponse
                ' ReDim without Preserve gives 60 default entries. Slots a short final packet does
                ' not fill stay at their default values.
                ReDim stClntSumm.stSummData(59)
                ' Example: 130 rows gives Ceiling(130 / 60) = 3. The first packet goes out with 2,
                ' the second with 1, and the last (rows 120 to 129 in slots 0 to 9) with 0. With
                ' zero rows, one packet of 60 empty slots is still sent with PktCount 0.
                stClntSumm.PktCount = Ceiling(oClSumm.Rows.Count / 60)

                For rw As Integer = 0 To oClSumm.Rows.Count - 1
                    ' Row rw lands in slot rw Mod 60, so row 61 reuses slot 1 of the freshly
                    ' cleared array.
                    Dim i As Integer = rw Mod 60
                    stClntSumm.stSummData(i).BranchID = oClSumm.Rows(rw)("BranchId").ToString.Trim
                    stClntSumm.stSummData(i).ClientName = oClSumm.Rows(rw)("BranchName").ToString.Trim

                    ' Amounts are scaled by 100 and stored as Long, which keeps two decimal places
                    ' as an integer; 1234.56 becomes 123456. A DBNull in any of these columns
                    ' makes CDbl throw, and the whole request then ends in the catch block.
                    stClntSumm.stSummData(i).BuyValue = CLng(CDbl(oClSumm.Rows(rw)("BuyAmt")) * 100)
                    stClntSumm.stSummData(i).SellValue = CLng(CDbl(oClSumm.Rows(rw)("SellAmt")) * 100)
                    stClntSumm.stSummData(i).LedgerBal = CLng(CDbl(oClSumm.Rows(rw)("LedgerBal")) * 100)
                    stClntSumm.stSummData(i).ProfitLoss = CLng(CDbl(oClSumm.Rows(rw)("ProfitLoss")) * 100)

                    stClntSumm.stSummData(i).NetTurnOver = CLng(CDbl(oClSumm.Rows(rw)("NetAmt")) * 100)
                    stClntSumm.stSummData(i).TotalTurnOver = CLng(CDbl(oClSumm.Rows(rw)("TurnOver")) * 100)

                    stClntSumm.stSummData(i).NetLedger = CLng(CDbl(oClSumm.Rows(rw)("NetLedger")) * 100)
                    ' Client counts are not scaled.
                    stClntSumm.stSummData(i).TotalClients = CLng(oClSumm.Rows(rw)("NoOfClients"))

                    ' A full packet is sent from inside the loop only when more rows follow. With
                    ' exactly 120 rows, row 119 is the last, so its packet waits for the send
                    ' after the loop and gets PktCount 0.
                    If ((rw + 1) Mod 60 = 0) Then
                        If rw <> oClSumm.Rows.Count - 1 Then
                            stClntSumm.PktCount -= 1
                            If sSegment = "C" Then 'Cash
                                SendData2Clients(stClntSumm, MessageCodes.g_k_stBrachwiseSummDataresponse_CM, SocketID)
                            ElseIf sSegment = "F" Then 'F&o
                                SendData2Clients(stClntSumm, MessageCodes.g_k_stBrachwiseSummDataresponse_FO, SocketID)
                            End If
                            ' A new array is allocated so the next packet does not carry rows
                            ' already sent.
                            ReDim stClntSumm.stSummData(59)
                        End If
                    End If
                Next

                ' The remaining partial or full packet is always sent last, marked with PktCount
                ' 0.
                stClntSumm.PktCount = 0
                If sSegment = "C" Then 'Cash
                    SendData2Clients(stClntSumm, MessageCodes.g_k_stBrachwiseSummDataresponse_CM, SocketID)
                ElseIf sSegment = "F" Then 'F&o
                    SendData2Clients(stClntSumm, MessageCodes.g_k_stBrachwiseSummDataresponse_FO, SocketID)
                End If
            Else
                ' A failed business call is reported using the message returned with it.
                SendErrorMsg(SocketID, oRetStruct.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' A failure partway through can follow packets already sent, so the client may receive
            ' some data and then this error.
            SendErrorMsg(SocketID, "Unable to Process Branch Wise Summary Request", MsgCd)
        End Try
    End Sub

#End Region

#Region "DT display report"
    ''' <summary>
    ''' Compresses the DT display table and sends it as a series of FileData chunks named "MyDtDisp"
    ''' under g_k_DT_DispReport. If compression yields no bytes, the loop never runs and nothing is
    ''' sent.
    ''' </summary>
    Public Sub ProcessDTDispReq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim stReq As New ClientPosnRequest
            Dim oFileIO As New clsFileIO

            stReq = Bytes2Struct(Bytes2Process, stReq.GetType)

            Dim dt As New DataTable
            dt = g_oBusLogic.GetDtDispReportData(stReq)
            Dim abyte() As Byte = oFileIO.CompressDataTable(dt)

            Dim ntotal_size As Long = abyte.Length
            ' The array is sized to one more than the byte count divided by 9999. That always
            ' covers the 10000-byte chunks; 25000 bytes gives indexes 0 to 2 for three chunks.
            Dim FileDown(CInt(ntotal_size \ 9999)) As FileData

            Dim nFilePtr As Integer = 0
            Dim nTotalBytesSend As Long = 0
            Dim abytetmp() As Byte

            While nTotalBytesSend < ntotal_size
                ' New Byte(9999) allocates 10000 bytes, so every chunk buffer is 10000 long
                ' whatever the payload size.
                abytetmp = New Byte(9999) {}

                ' The copy always starts at index 0 of abyte. Later chunks therefore depend on
                ' ChopOff leaving the unsent bytes at the front of abyte.
                Array.Copy(abyte, abytetmp, Math.Min(abytetmp.Length, abyte.Length))

                ' The client must use NoOfBytes rather than the buffer length, because the last
                ' chunk's buffer is padded with zeros past this count.
                FileDown(nFilePtr).NoOfBytes = Math.Min(abytetmp.Length, abyte.Length)
                nTotalBytesSend += FileDown(nFilePtr).NoOfBytes

                FileDown(nFilePtr).SeqNo = nFilePtr
                FileDown(nFilePtr).FileSize = ntotal_size
                FileDown(nFilePtr).FileName = "MyDtDisp"
                FileDown(nFilePtr).FileContent = abytetmp

                ' Example: for 25000 bytes the running totals are 10000, 20000 and 25000, so only
                ' the third chunk is flagged complete.
                FileDown(nFilePtr).DownloadComplete = nTotalBytesSend = ntotal_size

                ' ChopOff is skipped on the last chunk, when abyte already fits in one buffer.
                If abyte.Length > abytetmp.Length Then
                    abyte = ChopOff(abyte, abytetmp)
                End If
                SendData2Clients(FileDown(nFilePtr), MessageCodes.g_k_DT_DispReport, SocketID)
                nFilePtr += 1
            End While
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process DT Display Report Request", MsgCd)
        End Try

    End Sub
#End Region

#Region "PMLA display report"
    ''' <summary>
    ''' Sends the PMLA table in the same 10000-byte chunked form as the DT display report, under
    ''' g_k_PMLA_Report. The chunks use the same file name, "MyDtDisp".
    ''' </summary>
    Public Sub ProcessPMLAData(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim stReq As New ClientPosnRequest
            Dim oFileIO As New clsFileIO

            stReq = Bytes2Struct(Bytes2Process, stReq.GetType)

            Dim dt As New DataTable
            dt = g_oBusLogic.GetPMLAData(stReq)
            Dim abyte() As Byte = oFileIO.CompressDataTable(dt)

            Dim ntotal_size As Long = abyte.Length
            Dim FileDown(CInt(ntotal_size \ 9999)) As FileData

            Dim nFilePtr As Integer = 0
            Dim nTotalBytesSend As Long = 0
            Dim abytetmp() As Byte

            While nTotalBytesSend < ntotal_size
                abytetmp = New Byte(9999) {}

                Array.Copy(abyte, abytetmp, Math.Min(abytetmp.Length, abyte.Length))

                FileDown(nFilePtr).NoOfBytes = Math.Min(abytetmp.Length, abyte.Length)
                nTotalBytesSend += FileDown(nFilePtr).NoOfBytes

                FileDown(nFilePtr).SeqNo = nFilePtr
                FileDown(nFilePtr).FileSize = ntotal_size
                FileDown(nFilePtr).FileName = "MyDtDisp"
                FileDown(nFilePtr).FileContent = abytetmp

                FileDown(nFilePtr).DownloadComplete = nTotalBytesSend = ntotal_size

                If abyte.Length > abytetmp.Length Then
                    abyte = ChopOff(abyte, abytetmp)
                End If
                SendData2Clients(FileDown(nFilePtr), MessageCodes.g_k_PMLA_Report, SocketID)
                nFilePtr += 1
            End While
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process PMLA Report Request", MsgCd)
        End Try

    End Sub
#End Region

#Region "DT Report"
    ''' <summary>
    ''' Uses the same chunking as the DT display report. The differences are file name "MyDt1", the
    ''' g_k_DT_Report code, and a ChopOff call that takes the buffer length instead of the buffer.
    ''' </summary>
    Public Sub ProcessDTReportRequest_old(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim stReq As New ClientPosnRequest
            Dim oFileIO As New clsFileIO

            stReq = Bytes2Struct(Bytes2Process, stReq.GetType)

            Dim dt As New DataTable
            dt = g_oBusLogic.GetDtReportData(stReq)
            Dim abyte() As Byte = oFileIO.CompressDataTable(dt)

            Dim ntotal_size As Long = abyte.Length
            Dim FileDown(CInt(ntotal_size \ 9999)) As FileData

            Dim nFilePtr As Integer = 0
            Dim nTotalBytesSend As Long = 0
            Dim abytetmp() As Byte

            While nTotalBytesSend < ntotal_size
                abytetmp = New Byte(9999) {}

                Array.Copy(abyte, abytetmp, Math.Min(abytetmp.Length, abyte.Length))

                FileDown(nFilePtr).NoOfBytes = Math.Min(abytetmp.Length, abyte.Length)
                nTotalBytesSend += FileDown(nFilePtr).NoOfBytes

                FileDown(nFilePtr).SeqNo = nFilePtr
                FileDown(nFilePtr).FileSize = ntotal_size
                FileDown(nFilePtr).FileName = "MyDt1"
                FileDown(nFilePtr).FileContent = abytetmp

                FileDown(nFilePtr).DownloadComplete = nTotalBytesSend = ntotal_size

                If abyte.Length > abytetmp.Length Then
                    abyte = ChopOff(abyte, abytetmp.Length)
                End If
                SendData2Clients(FileDown(nFilePtr), MessageCodes.g_k_DT_Report, SocketID)
                nFilePtr += 1
            End While
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process DT Report Request", MsgCd)
        End Try

    End Sub

    ''' <summary>
    ''' Fetches the DT report table and passes the chunking and sending to SendDt2Client, keeping
    ''' the g_k_DT_Report code.
    ''' </summary>
    Public Sub ProcessDTReportRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim stReq As New ClientPosnRequest
            Dim oFileIO As New clsFileIO

            stReq = Bytes2Struct(Bytes2Process, stReq.GetType)

            Dim dt As New DataTable
            dt = g_oBusLogic.GetDtReportData(stReq)

            SendDt2Client(SocketID, dt, MessageCodes.g_k_DT_Report)

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process DT Report Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same steps as ProcessDTReportRequest and replies with the same message code.
    ''' </summary>
    Public Sub ProcessDTReportRequestNEW(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim stReq As New ClientPosnRequest
            Dim oFileIO As New clsFileIO

            stReq = Bytes2Struct(Bytes2Process, stReq.GetType)

            Dim dt As New DataTable
            dt = g_oBusLogic.GetDtReportData(stReq)

            SendDt2Client(SocketID, dt, MessageCodes.g_k_DT_Report)

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process DT Report Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Serialises a DataTable with dt2bytes and sends it in 8000-byte ByteData packets through
    ''' SendMsg2Client. Every packet is logged to logs\LargeDtSend.txt under the application folder.
    ''' </summary>
    Private Sub SendDt2Client1(ByVal iSocketID As Integer, ByVal dt As DataTable, ByVal MsgCd As MessageCodes)
        Try
            Dim oWriteLog As New clsWriteLog(Application.StartupPath & "\logs\LargeDtSend.txt")
            Dim srcPath As String = Application.StartupPath
            If Not dt Is Nothing Then

                Dim oSendRecvDT As New clsSendRecvDT
                ' The second argument is passed as True. The code treats an empty result as a
                ' compression failure.
                Dim bytDt() As Byte = oSendRecvDT.dt2bytes(dt, True)

                If bytDt.Length > 0 Then
                    Dim NoOfPkts As Integer = bytDt.Length
                    Dim FilePtr As Integer = 0
                    Dim bytSend() As Byte = bytDt
                    Dim stByt As New ClassLibrary.mdlCommon.ByteData
                    ' Despite the variable name, TotalSize carries the total byte count, not a
                    ' packet count.
                    stByt.TotalSize = NoOfPkts

                    Dim Ptr As Integer = 0
                    ' Because the condition uses <=, a length that is an exact multiple of 8000
                    ' produces one extra packet. With 16000 bytes, the third pass has NoOfBytes 0
                    ' and is the one flagged SendComp.
                    While Ptr <= bytDt.Length
                        Dim byt(7999) As Byte
                        ' Example: 20000 bytes gives counts of 8000, 8000 and 4000. After the
                        ' third pass Ptr is 24000, so the loop ends.
                        stByt.NoOfBytes = Math.Min(byt.Length, bytDt.Length - Ptr)

                        Array.Copy(bytDt, Ptr, byt, 0, stByt.NoOfBytes)

                        stByt.SeqNo = FilePtr
                        FilePtr += 1
                        Ptr += 8000
                        stByt.Content = byt
                        ' SendComp becomes true once Ptr has passed the end of the data, which is
                        ' only ever on the final packet.
                        stByt.SendComp = Ptr > bytDt.Length
                        ' Each log line records the time, the sequence number, the buffer size
                        ' (always 8000) and the total length.
                        oWriteLog.Add(Now.ToString("HH:mm:ss.ffff") & "|" & stByt.SeqNo & "," & byt.Length & "," & bytDt.Length)
                        SendMsg2Client(iSocketID, ClientServer.mdlCommon.Struct2Bytes(stByt), MsgCd)
                    End While
                Else
                    ClassLibrary.mdlCommon.ErrorLog("Error in Compression : " & MsgCd)
                    SendErrorMsg(iSocketID, "Error in compression", MsgCd)
                End If
            Else
                ' A Nothing table is reported to the client as a database error.
                SendErrorMsg(iSocketID, "Database Error", MsgCd)
            End If
        Catch ex As Exception
            ' Unlike the public handlers, an exception here is only logged and the client gets no
            ' error message.
            ErrorLog(ex)
        End Try
    End Sub
#End Region

#Region "DT FIle Generate"
    ''' <summary>
    ''' Reads the file-generation settings (name, header flag, save format) from the first returned
    ''' row and sends them as an stDTFileGenerate.
    ''' </summary>
    Public Sub ProcessDTFileGenRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim stReq As New ClientPosnRequest
            Dim oFileIO As New clsFileIO

            stReq = Bytes2Struct(Bytes2Process, stReq.GetType)

            Dim stFIleGen As New stDTFileGenerate
            Dim dt As New DataTable

            dt = g_oBusLogic.GetDtFileGenData(stReq)

            ' With no rows, the structure keeps its default values but is still sent below, so the
            ' client always gets a reply.
            If dt.Rows.Count > 0 Then
                stFIleGen.FileName = dt.Rows(0)("FileN").ToString.Trim
                stFIleGen.IsHeader = CLng(dt.Rows(0)("IsHeader"))
                stFIleGen.FileExt = dt.Rows(0)("SaveFormat").ToString.Trim
            End If
            ' Any further rows in the table are ignored.
            SendData2Clients(stFIleGen, MessageCodes.g_k_stDTFileGenerate, SocketID)
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process DT Report Request", MsgCd)
        End Try
    End Sub
#End Region

#Region "Maal Photo File Request"
    ''' <summary>
    ''' Follows the same steps as ProcessDTFileGenRequest, with the same data call and the same
    ''' g_k_stDTFileGenerate reply code.
    ''' </summary>
    Public Sub ProcessMaalPhodoFileRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim stReq As New ClientPosnRequest
            Dim oFileIO As New clsFileIO

            stReq = Bytes2Struct(Bytes2Process, stReq.GetType)

            Dim stFIleGen As New stDTFileGenerate
            Dim dt As New DataTable

            dt = g_oBusLogic.GetDtFileGenData(stReq)

            If dt.Rows.Count > 0 Then
                stFIleGen.FileName = dt.Rows(0)("FileN").ToString.Trim
                stFIleGen.IsHeader = CLng(dt.Rows(0)("IsHeader"))
                stFIleGen.FileExt = dt.Rows(0)("SaveFormat").ToString.Trim
            End If
            SendData2Clients(stFIleGen, MessageCodes.g_k_stDTFileGenerate, SocketID)
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process DT Report Request", MsgCd)
        End Try
    End Sub
#End Region

#Region "MTF Live report"

    ''' <summary>
    ''' Sends the MTF live table as compressed 10000-byte FileData chunks named "MTFLive" under
    ''' g_k_MTFLIveReport. The chunking works the same way as the DT display report.
    ''' </summary>
    Public Sub ProcessMTFLiveReportRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)

        Try
            Dim stReq As New ClientPosnRequest
            Dim oFileIO As New clsFileIO

            stReq = Bytes2Struct(Bytes2Process, stReq.GetType)

            Dim dt As New DataTable
            dt = g_oBusLogic.GetMTFLiveDtData(stReq)
            Dim abyte() As Byte = oFileIO.CompressDataTable(dt)

            Dim ntotal_size As Long = abyte.Length
            ' This uses the same sizing rule as the other chunked reports: one more slot than the
            ' byte count divided by 9999.
            Dim FileDown(CInt(ntotal_size \ 9999)) As FileData

            Dim nFilePtr As Integer = 0
            Dim nTotalBytesSend As Long = 0
            Dim abytetmp() As Byte

            While nTotalBytesSend < ntotal_size
                abytetmp = New Byte(9999) {}

                Array.Copy(abyte, abytetmp, Math.Min(abytetmp.Length, abyte.Length))

                FileDown(nFilePtr).NoOfBytes = Math.Min(abytetmp.Length, abyte.Length)
                nTotalBytesSend += FileDown(nFilePtr).NoOfBytes

                FileDown(nFilePtr).SeqNo = nFilePtr
                FileDown(nFilePtr).FileSize = ntotal_size
                FileDown(nFilePtr).FileName = "MTFLive"
                FileDown(nFilePtr).FileContent = abytetmp

                FileDown(nFilePtr).DownloadComplete = nTotalBytesSend = ntotal_size

                If abyte.Length > abytetmp.Length Then
                    abyte = ChopOff(abyte, abytetmp.Length)
                End If
                SendData2Clients(FileDown(nFilePtr), MessageCodes.g_k_MTFLIveReport, SocketID)
                nFilePtr += 1
            End While
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process MTF Live Report Request", MsgCd)
        End Try
    End Sub
#End Region

#Region "Trading Without Money"

    ''' <summary>
    ''' Sends the trading-without-money table as compressed 10000-byte chunks named
    ''' "TradingWithoutMoney" under g_k_TWM_Report. The chunk loop works the same way as the MTF
    ''' live report.
    ''' </summary>
    Public Sub ProcessTradingWithoutMoneyRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)

        Try
            Dim stReq As New ClientPosnRequest
            Dim oFileIO As New clsFileIO

            stReq = Bytes2Struct(Bytes2Process, stReq.GetType)

            Dim dt As New DataTable
            dt = g_oBusLogic.GetTradingWithoutMoneyDtData(stReq)
            Dim abyte() As Byte = oFileIO.CompressDataTable(dt)

            Dim ntotal_size As Long = abyte.Length
            Dim FileDown(CInt(ntotal_size \ 9999)) As FileData

            Dim nFilePtr As Integer = 0
            Dim nTotalBytesSend As Long = 0
            Dim abytetmp() As Byte

            While nTotalBytesSend < ntotal_size
                abytetmp = New Byte(9999) {}

                Array.Copy(abyte, abytetmp, Math.Min(abytetmp.Length, abyte.Length))

                FileDown(nFilePtr).NoOfBytes = Math.Min(abytetmp.Length, abyte.Length)
                nTotalBytesSend += FileDown(nFilePtr).NoOfBytes

                FileDown(nFilePtr).SeqNo = nFilePtr
                FileDown(nFilePtr).FileSize = ntotal_size
                FileDown(nFilePtr).FileName = "TradingWithoutMoney"
                FileDown(nFilePtr).FileContent = abytetmp

                FileDown(nFilePtr).DownloadComplete = nTotalBytesSend = ntotal_size

                If abyte.Length > abytetmp.Length Then
                    abyte = ChopOff(abyte, abytetmp.Length)
                End If
                SendData2Clients(FileDown(nFilePtr), MessageCodes.g_k_TWM_Report, SocketID)
                nFilePtr += 1
            End While
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process MTF Live Report Request", MsgCd)
        End Try
    End Sub
#End Region

End Module
