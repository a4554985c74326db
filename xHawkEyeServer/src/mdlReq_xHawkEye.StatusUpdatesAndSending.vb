' Handles client requests by turning each request's bytes into a request structure, asking
' g_oBusLogic for a DataTable or DataSet, and sending the result back to the same socket in
' numbered chunks. Two chunk formats are used: FileData packets of 10000 bytes carrying a FileName
' and a DownloadComplete flag, and ByteData packets of 8000 bytes carrying a SendComp flag. Status
' updates arrive the other way, as FileData packets that are collected in the module-level stores
' m_objPktsGuTrades and m_objPktsGuRMS, keyed by FileName. When the final packet arrives, the
' pieces are joined, trimmed, decompressed and applied, and a refreshed list may then be pushed to
' the client. Every handler catches its own exceptions and logs them, so one bad request does not
' escape to the caller.
Option Strict Off
Option Explicit On

Imports xHawkEyeStructures
Imports xHawkEyeStructures.mdlStructures
Imports ClientServer.mdlCommon
Imports ClientServer.mdlReq_Server
Imports ClientServer.mdlCustom
Imports ClassLibrary.mdlCommon
Imports ClientServer.mdlEncryption
Imports System.Text.Encoding
Imports System.Text
Imports System.IO
Partial Module mdlReq_xHawkEye


    ''' <summary>
    ''' Decodes a ClientDataNEW from the raw bytes and replies with the commodity margin rows, or
    ''' with a "No Data" error when the business layer returns an empty table.
    ''' </summary>
    Public Sub ProcessCommodityMarginReq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim oClientReq As New ClientDataNEW
            Dim oFileIO As New ClassLibrary.clsFileIO

            ' Bytes2Struct is given the runtime type of the freshly created structure, so the
            ' bytes must lay out exactly as a ClientDataNEW.
            oClientReq = CType(Bytes2Struct(Bytes2Process, oClientReq.GetType), ClientDataNEW)
            Dim dt As New DataTable

            dt = g_oBusLogic.GetCommMarginReq(oClientReq)
            ' If the business layer returns Nothing, Rows.Count throws and the Catch only logs it,
            ' so the client gets no reply at all rather than "No Data".
            If dt.Rows.Count >= 1 Then

                SendDt2Client(SocketID, dt, Msgcd)
            Else
                SendErrorMsg(SocketID, "No Data", Msgcd)
            End If

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as ProcessCommodityMarginReq, but asks the business layer for commodity position
    ''' approval rows and answers with the request's own message code.
    ''' </summary>
    Public Sub ProcessCommodityPosnApprovalReq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim oClientReq As New ClientDataNEW
            Dim oFileIO As New ClassLibrary.clsFileIO

            oClientReq = CType(Bytes2Struct(Bytes2Process, oClientReq.GetType), ClientDataNEW)

            Dim dt As New DataTable
            dt = g_oBusLogic.GetCommPosnApprovalReq(oClientReq)

            If dt.Rows.Count >= 1 Then
                SendDt2Client(SocketID, dt, Msgcd)
            Else
                SendErrorMsg(SocketID, "No Data", Msgcd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as ProcessCommodityMarginReq, but for commodity margin approval rows.
    ''' </summary>
    Public Sub ProcessCommodityMarginApprovalReq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim oClientReq As New ClientDataNEW
            Dim oFileIO As New ClassLibrary.clsFileIO

            oClientReq = CType(Bytes2Struct(Bytes2Process, oClientReq.GetType), ClientDataNEW)

            Dim dt As New DataTable
            dt = g_oBusLogic.GetCommMarginApprovalReq(oClientReq)

            If dt.Rows.Count >= 1 Then
                SendDt2Client(SocketID, dt, Msgcd)
            Else
                SendErrorMsg(SocketID, "No Data", Msgcd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Receives one FileData packet of a compressed trade table. It answers nothing until the
    ''' packet flagged DownloadComplete arrives, and then applies the whole table through
    ''' AMDGUTrades.
    ''' </summary>
    Public Sub ProcessTradeGU_StatusUpdate(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim oFileData As New FileData()
            oFileData = Bytes2Struct(Bytes2Process, oFileData.GetType)

            ' Each packet is stored before the completion check, so the final packet's own bytes
            ' are part of what GetAllBytes returns for its FileName.
            m_objPktsGuTrades.Add(oFileData)

            Dim bData() As Byte
            ' Packets without the completion flag are only accumulated, and the sender gets no
            ' acknowledgement for them.
            If oFileData.DownloadComplete Then
                bData = m_objPktsGuTrades.GetAllBytes(oFileData.FileName, New String() {})

                ' The joined buffer may be longer than the real payload, for example when the last
                ' packet carried a full fixed-size buffer, so FileSize must lie between 0 and the
                ' buffer length. Anything else discards the partial upload for this FileName.
                If bData Is Nothing OrElse oFileData.FileSize < 0 OrElse oFileData.FileSize > bData.Length Then
                    m_objPktsGuTrades.Clear(oFileData.FileName)
                    SendErrorMsg(SocketID, "Invalid data size", MsgCd)
                    Exit Sub
                End If
                ' The packets are cleared before anything below can throw, so a resend under
                ' this FileName starts empty.
                m_objPktsGuTrades.Clear(oFileData.FileName)

                ' Trims the joined bytes to the declared payload. For example, three 10000-byte
                ' buffers with FileSize 25000 keep bytes 0 to 24999. A FileSize of 0 gives an
                ' empty array.
                ReDim Preserve bData(0 To oFileData.FileSize - 1)
                Dim oFileIO As New ClassLibrary.clsFileIO
                ' The trimmed bytes must be exactly a table compressed by clsFileIO. Otherwise the
                ' decompression throws, and because the packets were already cleared, the sender
                ' must resend every packet.
                Dim dt1 As DataTable = oFileIO.DecompressDataTable(bData)

                Dim foStat As New ClassLibrary.mdlStructure.FuncResponse
                Dim lCode As Integer = CInt(MsgCd)

                ' AMDGUTrades receives the whole decompressed table together with the message
                ' code, and its FuncResponse carries both the success flag and the text sent back
                ' to the client.
                foStat = g_oBusLogic.AMDGUTrades(dt1, MsgCd)

                ' SendErrorMsg is used for both outcomes here, so the client tells success from
                ' failure only by the message text.
                If foStat.bStatus Then
                    SendErrorMsg(SocketID, foStat.Msg, MsgCd)
                    ' After a successful update, the trade reconciliation handler runs for the
                    ' same socket with a default-valued ClientPosnRequest, so the client receives
                    ' the refreshed reconciliation without asking for it.
                    ProcessTradeReconciliation(Struct2Bytes(New xHawkEyeStructures.mdlStructures.ClientPosnRequest),
                                           SocketID, xHawkEyeStructures.mdlStructures.MessageCodes.TradeReconciliationClient)
                Else
                    SendErrorMsg(SocketID, foStat.Msg, MsgCd)
                End If
            End If

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors ProcessTradeGU_StatusUpdate for RMS updates, using its own packet store
    ''' m_objPktsGuRMS so that uploads of the two kinds never mix, and applying the table through
    ''' AMDGURMS.
    ''' </summary>
    Public Sub ProcessRMSGU_StatusUpdate(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim oFileData As New FileData()
            oFileData = Bytes2Struct(Bytes2Process, oFileData.GetType)

            ' Packets with the same FileName build up in this store until a completing packet or a
            ' size error clears them.
            m_objPktsGuRMS.Add(oFileData)

            Dim bData() As Byte
            If oFileData.DownloadComplete Then
                bData = m_objPktsGuRMS.GetAllBytes(oFileData.FileName, New String() {})

                If bData Is Nothing OrElse oFileData.FileSize < 0 OrElse oFileData.FileSize > bData.Length Then
                    m_objPktsGuRMS.Clear(oFileData.FileName)
                    SendErrorMsg(SocketID, "Invalid data size", MsgCd)
                    Exit Sub
                End If
                ' Cleared before anything below can throw, as in ProcessTradeGU_StatusUpdate.
                m_objPktsGuRMS.Clear(oFileData.FileName)

                ReDim Preserve bData(0 To oFileData.FileSize - 1)
                Dim oFileIO As New ClassLibrary.clsFileIO
                Dim dt1 As DataTable = oFileIO.DecompressDataTable(bData)

                Dim foStat As New ClassLibrary.mdlStructure.FuncResponse
                ' Besides the status, the FuncResponse may carry a trade header table in
                ' oRetObject, which decides what is pushed next.
                foStat = g_oBusLogic.AMDGURMS(dt1, MsgCd)

                If foStat.bStatus Then
                    SendErrorMsg(SocketID, foStat.Msg, MsgCd)
                    ' With Option Strict Off, the object is converted to a DataTable at run time,
                    ' and an object of any other type throws into the Catch after the status
                    ' message has already been sent.
                    Dim tradeHdr As DataTable = foStat.oRetObject
                    If Not IsNothing(tradeHdr) AndAlso tradeHdr.Rows.Count > 0 Then
                        ' A non-empty header table goes out under ParticularTradeHdr2Client, not
                        ' under the request's own code.
                        SendDt2Client(SocketID, tradeHdr, MessageCodes.ParticularTradeHdr2Client)
                    Else
                        ' With no header rows, only these four update codes trigger a refreshed
                        ' trade approval list, requested with a default-valued ClientPosnRequest.
                        ' Other codes end after the status message.
                        If MsgCd = MessageCodes.UpdateTradeStatus2DB OrElse MsgCd = MessageCodes.UpdateGodwnAppstatus2DBRMS OrElse MsgCd = MessageCodes.ApprovePendAdminClient OrElse MsgCd = MessageCodes.RejectPendAdminClient Then
                            ProcessTradesApproval(Struct2Bytes(New xHawkEyeStructures.mdlStructures.ClientPosnRequest),
                                                   SocketID, MessageCodes.TradeApprovalClient)
                        End If
                    End If
                Else
                    SendErrorMsg(SocketID, foStat.Msg, MsgCd)
                End If
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Compresses a table and sends it as FileData packets named "MyDt1", using the same loop that
    ''' the position and MaalPhodo handlers below repeat inline.
    ''' </summary>
    Private Sub SendDt1(ByVal dt As DataTable, ByVal iSocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim oClsFileIO As ClassLibrary.clsFileIO = New ClassLibrary.clsFileIO
            Dim bSendData() As Byte
            bSendData = oClsFileIO.CompressDataTable(dt)
            Dim lDataSize As Long = bSendData.Length
            ' The packet array needs one entry per 10000-byte chunk. Sizing it by lDataSize \ 9999
            ' + 1 always covers that; 25000 bytes gives 3 entries, enough for chunks of 10000,
            ' 10000 and 5000.
            Dim oFileInfo(lDataSize \ 9999) As FileData
            Dim i As Integer = 0
            Dim lSentBytes As Long = 0
            ' A zero-length result skips the loop entirely, so no packet and no completion flag is
            ' sent.
            Do While lSentBytes < lDataSize
                Dim bTemp(0 To 9999) As Byte
                ' The copy always starts at index 0 of bSendData. The loop therefore depends on
                ' ChopOff, further down, to remove the bytes already sent before the next pass.
                Array.Copy(bSendData, bTemp, Math.Min(bTemp.Length, bSendData.Length))
                ' Every FileContent is a full 10000-byte buffer, so NoOfBytes is the only record
                ' of how many bytes in the last packet are real; the receiver trims by FileSize in
                ' the same way.
                oFileInfo(i).NoOfBytes = Math.Min(bTemp.Length, bSendData.Length)
                lSentBytes += oFileInfo(i).NoOfBytes
                oFileInfo(i).SeqNo = i
                oFileInfo(i).FileSize = lDataSize
                oFileInfo(i).FileName = "MyDt1"
                oFileInfo(i).FileContent = bTemp
                ' True only on the pass whose bytes bring the running total to the compressed
                ' size, which marks the final packet.
                oFileInfo(i).DownloadComplete = lSentBytes = lDataSize
                ' On the final pass, 10000 bytes or fewer remain, no chop happens, and lSentBytes
                ' then equals lDataSize, which ends the loop.
                If bSendData.Length > bTemp.Length Then
                    bSendData = ChopOff(bSendData, bTemp.Length)
                End If

                ' Builds a dump of bSendData as it stands after the chop, one decimal byte value
                ' per line.
                Dim testData As New Text.StringBuilder
                If Not IsNothing(bSendData) Then

                    For iCtr As Integer = 0 To bSendData.GetUpperBound(0)
                        testData.AppendLine(bSendData(iCtr).ToString)
                    Next
                End If

                ' Only broadcast trade data is written to Logs\Server.txt, with the message code
                ' and packet index in front of each dump.
                If MsgCd = MessageCodes.BCASTTradeData2Client Then
                    System.IO.File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Logs\Server.txt", MsgCd.ToString & "_" & i.ToString & vbNewLine & testData.ToString & vbNewLine & "------------" & vbNewLine)
                End If
                SendData2Clients(oFileInfo(i), MsgCd, iSocketID)
                i += 1
            Loop

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Serialises a DataTable with dt2bytes and sends it as 8000-byte ByteData packets. A Nothing
    ''' table is answered with "Database Error", and a zero-length result with "Error in
    ''' compression".
    ''' </summary>
    Private Sub SendDt2Client(ByVal iSocketID As Integer, ByVal dt As DataTable, ByVal MsgCd As MessageCodes)
        Try
            Dim m_objFileIO As New ClassLibrary.clsWriteLog(Application.StartupPath & "\logs\LargeDtSend.txt")
            Dim m_sDBPath As String = Application.StartupPath
            If Not dt Is Nothing Then

                Dim objSendRecv As New ClassLibrary.clsSendRecvDT
                Dim bSendData() As Byte
                ' The second argument to dt2bytes is passed as True for every table sent through
                ' this method.
                bSendData = objSendRecv.dt2bytes(dt, True)
                Dim bytesSent As Integer
                If bSendData.Length > 0 Then

                    Dim iTotalNumOfBytes As Integer = bSendData.Length
                    Dim iSequenceNo As Integer = 0
                    Dim arrByteArray As Byte() = bSendData
                    Dim objByteData As New ClassLibrary.mdlCommon.ByteData
                    objByteData.TotalSize = iTotalNumOfBytes
                    bytesSent = 0
                    ' The offset grows by 8000 per pass while the test uses <=. For 20000 bytes
                    ' the passes send 8000, 8000 and 4000 bytes, and the third sets SendComp. For
                    ' exactly 16000 bytes, a third packet with NoOfBytes 0 is sent, and only that
                    ' empty packet carries SendComp.
                    Do While (bytesSent <= bSendData.Length)
                        Dim bData(0 To 7999) As Byte
                        ' Math.Min limits the copy to the bytes left; the rest of the fresh
                        ' 8000-byte buffer stays zero.
                        objByteData.NoOfBytes = Math.Min(bData.Length, (bSendData.Length - bytesSent))
                        Array.Copy(bSendData, bytesSent, bData, 0, objByteData.NoOfBytes)
                        objByteData.SeqNo = iSequenceNo
                        iSequenceNo += 1
                        bytesSent = bytesSent + 8000

                        objByteData.Content = bData
                        ' The same ByteData value is reused across passes, but Struct2Bytes
                        ' serialises it at each send, so every packet goes out with its own SeqNo,
                        ' NoOfBytes and flag.
                        objByteData.SendComp = (bytesSent > bSendData.Length)
                        ' Each packet writes a line with its time, sequence number, buffer length
                        ' and total size to logs\LargeDtSend.txt.
                        m_objFileIO.Add(Now.ToString("HH:mm:ss.ffff") & "|" & objByteData.SeqNo & "," & bData.Length & "," & bSendData.Length)
                        SendMsg2Client(iSocketID, Struct2Bytes(objByteData), MsgCd)
                    Loop
                Else
                    ClassLibrary.mdlCommon.ErrorLog("Error in Compression : " & MsgCd)
                    SendErrorMsg(iSocketID, "Error in compression", MsgCd)
                End If
            Else
                SendErrorMsg(iSocketID, "Database Error", MsgCd)
            End If

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same chunking and flags as SendDt2Client, applied to a whole DataSet serialised with
    ''' ds2bytes; the 8000-byte packets and the empty final packet on exact multiples behave
    ''' identically.
    ''' </summary>
    Private Sub SendDs2Client(ByVal iSocketID As Integer, ByVal ds As DataSet, ByVal MsgCd As MessageCodes)
        Try
            Dim m_objFileIO As New ClassLibrary.clsWriteLog(Application.StartupPath & "\logs\LargeDtSend.txt")
            Dim m_sDBPath As String = Application.StartupPath
            If Not ds Is Nothing Then

                Dim objSendRecv As New ClassLibrary.clsSendRecvDT
                Dim bSendData() As Byte
                bSendData = objSendRecv.ds2bytes(ds)
                Dim bytesSent As Integer
                If bSendData.Length > 0 Then

                    Dim iTotalNumOfBytes As Integer = bSendData.Length
                    Dim iSequenceNo As Integer = 0
                    Dim arrByteArray As Byte() = bSendData
                    Dim objByteData As New ClassLibrary.mdlCommon.ByteData
                    objByteData.TotalSize = iTotalNumOfBytes
                    bytesSent = 0
                    Do While (bytesSent <= bSendData.Length)
                        Dim bData(0 To 7999) As Byte
                        objByteData.NoOfBytes = Math.Min(bData.Length, (bSendData.Length - bytesSent))
                        Array.Copy(bSendData, bytesSent, bData, 0, objByteData.NoOfBytes)
                        objByteData.SeqNo = iSequenceNo
                        iSequenceNo += 1
                        bytesSent = bytesSent + 8000

                        objByteData.Content = bData
                        objByteData.SendComp = (bytesSent > bSendData.Length)
                        m_objFileIO.Add(Now.ToString("HH:mm:ss.ffff") & "|" & objByteData.SeqNo & "," & bData.Length & "," & bSendData.Length)
                        SendMsg2Client(iSocketID, Struct2Bytes(objByteData), MsgCd)
                    Loop
                Else
                    ClassLibrary.mdlCommon.ErrorLog("Error in Compression : " & MsgCd)
                    SendErrorMsg(iSocketID, "Error in compression", MsgCd)
                End If
            Else
                SendErrorMsg(iSocketID, "Database Error", MsgCd)
            End If

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fetches client position data and streams it as compressed FileData packets named "MyDt1".
    ''' The reply always uses ClientPositionData2Client, while the request's MsgCd is used only for
    ''' the error text.
    ''' </summary>
    Public Sub ProcessClientPositionFenlarioRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)

        Try
            Dim oRequest As New xHawkEyeStructures.mdlStructures.ClientPositionDataRequest
            Dim oFileIO As New ClassLibrary.clsFileIO

            oRequest = CType(Bytes2Struct(Bytes2Process, oRequest.GetType), xHawkEyeStructures.mdlStructures.ClientPositionDataRequest)

            Dim dt11 As New DataTable
            dt11 = g_oBusLogic.GetDtClientPositionData(oRequest)
            Dim bSendData() As Byte
            ' A Nothing or failing result makes the compression or the Length read throw, which
            ' lands in the Catch and sends the error message.
            bSendData = oFileIO.CompressDataTable(dt11)
            Dim lDataSize As Long = bSendData.Length

            ' Same sizing rule as SendDt1: lDataSize \ 9999 + 1 entries hold every 10000-byte
            ' chunk.
            Dim oFileInfo(lDataSize \ 9999) As FileData
            Dim i As Integer = 0
            Dim lSentBytes As Long = 0
            Do While lSentBytes < lDataSize
                Dim bTemp(0 To 9999) As Byte
                Array.Copy(bSendData, bTemp, Math.Min(bTemp.Length, bSendData.Length))
                oFileInfo(i).NoOfBytes = Math.Min(bTemp.Length, bSendData.Length)
                lSentBytes += oFileInfo(i).NoOfBytes
                oFileInfo(i).SeqNo = i
                oFileInfo(i).FileSize = lDataSize
                oFileInfo(i).FileName = "MyDt1"
                oFileInfo(i).FileContent = bTemp
                oFileInfo(i).DownloadComplete = lSentBytes = lDataSize
                If bSendData.Length > bTemp.Length Then
                    bSendData = ChopOff(bSendData, bTemp.Length)
                End If

                ' Every packet is sent as soon as it is built, so an exception partway through
                ' follows already-sent packets with an error message on the same socket.
                SendData2Clients(oFileInfo(i), xHawkEyeStructures.mdlStructures.MessageCodes.ClientPositionData2Client, SocketID)
                i += 1
            Loop

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process client position Report Request", MsgCd)
        End Try
    End Sub


    '*************************************************************************************************

    Public Sub ProcessMaalPhodoCashMTM1Request(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)

        ' Same packet loop as the client position handler, but with FileName "MaalPhodo" and the
        ' fixed reply code MaalPhodoCashMTM1S2C; the error reply still uses the request code.
        Try
            Dim oRequest As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            Dim oFileIO As New ClassLibrary.clsFileIO

            oRequest = CType(Bytes2Struct(Bytes2Process, oRequest.GetType), xHawkEyeStructures.mdlStructures.ClientPosnRequest)

            Dim dt11 As New DataTable
            dt11 = g_oBusLogic.GetMaalPhodoCashM2M1Data(oRequest)
            Dim bSendData() As Byte
            bSendData = oFileIO.CompressDataTable(dt11)
            Dim lDataSize As Long = bSendData.Length

            Dim oFileInfo(lDataSize \ 9999) As FileData
            Dim i As Integer = 0
            Dim lSentBytes As Long = 0
            Do While lSentBytes < lDataSize
                Dim bTemp(0 To 9999) As Byte
                Array.Copy(bSendData, bTemp, Math.Min(bTemp.Length, bSendData.Length))
                oFileInfo(i).NoOfBytes = Math.Min(bTemp.Length, bSendData.Length)
                lSentBytes += oFileInfo(i).NoOfBytes
                oFileInfo(i).SeqNo = i
                oFileInfo(i).FileSize = lDataSize
                oFileInfo(i).FileName = "MaalPhodo"
                oFileInfo(i).FileContent = bTemp
                oFileInfo(i).DownloadComplete = lSentBytes = lDataSize
                If bSendData.Length > bTemp.Length Then
                    bSendData = ChopOff(bSendData, bTemp.Length)
                End If
                SendData2Clients(oFileInfo(i), xHawkEyeStructures.mdlStructures.MessageCodes.MaalPhodoCashMTM1S2C, SocketID)
                i += 1
            Loop

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process MaalPhodo Cash M2M Request", MsgCd)
        End Try
    End Sub

    '*************************************************************************************************
    Public Sub ProcessMaalPhodoCashMTM2Request(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)

        ' Identical to the first MaalPhodo handler except for the business call and the reply code
        ' MaalPhodoCashMTM2S2C. Both use the FileName "MaalPhodo".
        Try
            Dim oRequest As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            Dim oFileIO As New ClassLibrary.clsFileIO
            oRequest = CType(Bytes2Struct(Bytes2Process, oRequest.GetType), xHawkEyeStructures.mdlStructures.ClientPosnRequest)
            Dim dt11 As New DataTable
            dt11 = g_oBusLogic.GetMaalPhodoCashM2M2Data(oRequest)
            Dim bSendData() As Byte
            bSendData = oFileIO.CompressDataTable(dt11)
            Dim lDataSize As Long = bSendData.Length
            Dim oFileInfo(lDataSize \ 9999) As FileData
            Dim i As Integer = 0
            Dim lSentBytes As Long = 0
            Do While lSentBytes < lDataSize
                Dim bTemp(0 To 9999) As Byte
                Array.Copy(bSendData, bTemp, Math.Min(bTemp.Length, bSendData.Length))
                oFileInfo(i).NoOfBytes = Math.Min(bTemp.Length, bSendData.Length)
                lSentBytes += oFileInfo(i).NoOfBytes
                oFileInfo(i).SeqNo = i
                oFileInfo(i).FileSize = lDataSize
                oFileInfo(i).FileName = "MaalPhodo"
                oFileInfo(i).FileContent = bTemp
                oFileInfo(i).DownloadComplete = lSentBytes = lDataSize
                If bSendData.Length > bTemp.Length Then
                    bSendData = ChopOff(bSendData, bTemp.Length)
                End If
                SendData2Clients(oFileInfo(i), xHawkEyeStructures.mdlStructures.MessageCodes.MaalPhodoCashMTM2S2C, SocketID)
                i += 1
            Loop
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process MaalPhodo Cash M2M Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Decodes a JmPosnRequest and returns the online risk monitor table through SendDt2Client with
    ''' the request's own code.
    ''' </summary>
    Public Sub ProcessOnlineRiskMonitorRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try

            Dim oClientReq As New JmPosnRequest
            Dim oFileIO As New ClassLibrary.clsFileIO

            oClientReq = CType(Bytes2Struct(Bytes2Process, oClientReq.GetType), JmPosnRequest)

            Dim result As New System.Data.DataTable
            result = g_oBusLogic.GetOnlineRiskMonitor(oClientReq)
            ' There is no row-count check, so an empty table is still serialised and sent, while a
            ' Nothing result gets "Database Error" from SendDt2Client.
            SendDt2Client(SocketID, result, Msgcd)

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Exit Sub
        End Try
    End Sub

    '*************************************************************************************************
    Public Sub ProcessOnlineRiskMonitorFamilyRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        ' Same as ProcessOnlineRiskMonitorRequest, but decodes a ClientPosnRequest and asks for
        ' the family-level risk monitor table. Exceptions are only logged, and the client receives
        ' no error reply.
        Try
            Dim oClientReq As New ClientPosnRequest
            Dim oFileIO As New ClassLibrary.clsFileIO

            oClientReq = CType(Bytes2Struct(Bytes2Process, oClientReq.GetType), ClientPosnRequest)

            Dim result As New System.Data.DataTable
            result = g_oBusLogic.GetOnlineRiskMonitorFamily(oClientReq)
            SendDt2Client(SocketID, result, Msgcd)

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub


End Module
