Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports xHawkEyeStructures
Imports PointerStructures
Imports ClientServer.mdlCustom

''' <summary>
''' Handles server-side requests for client masters, general masters, non-stock data and alert and
''' e-mail settings. The five packet collections each buffer the chunks of one kind of uploaded
''' table. m_ClientCodes remembers which client code each socket last named.
''' </summary>
Public Module mdlReq_Masters
    ''' <summary>
    ''' Buffers chunks for SPAN uploads. ProcessNonStockDataUpdation also uses it, so packets of the
    ''' two upload kinds are kept apart only by their FileName.
    ''' </summary>
    Private WithEvents m_objPkts As New ClientServer.clsFilePackets
    Private WithEvents m_objPkts1 As New ClientServer.clsFilePackets
    Private WithEvents m_objPkts2 As New ClientServer.clsFilePackets
    Private WithEvents m_objPkts3 As New ClientServer.clsFilePackets
    Private WithEvents m_objPkts4 As New ClientServer.clsFilePackets
    ''' <summary>
    ''' Holds the client code from the most recent client master request on any socket.
    ''' GetClientCode returns it for sockets that have no entry of their own.
    ''' </summary>
    Public ClientCode As String
    ''' <summary>
    ''' Maps a socket ID to the client code last sent on that socket. It is written in
    ''' ProcessClientMaster and read when a chunked upload completes, so the table is stored against
    ''' the client named on the same connection.
    ''' </summary>
    Private ReadOnly m_ClientCodes As New Dictionary(Of Integer, String)
    ''' <summary>
    ''' Looks up the socket's own code under the lock. It falls back to the shared ClientCode, which
    ''' may belong to another socket or be Nothing if no client master request has been seen yet.
    ''' </summary>
    Private Function GetClientCode(ByVal SocketID As Integer) As String
        ' The lock guards the dictionary against concurrent reads and writes from handlers working
        ' on different sockets.
        SyncLock m_ClientCodes
            Dim code As String = Nothing
            If m_ClientCodes.TryGetValue(SocketID, code) Then Return code
        End SyncLock
        Return ClientCode
    End Function
    ''' <summary>
    ''' Routes a received message to its handler by message code. It returns False only for codes
    ''' this module does not handle, so the caller can try another dispatcher. An exception thrown
    ''' inside a handler is logged here and still yields True.
    ''' </summary>
    Public Function ProcessBytesResMasters(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes) As Boolean
        'Purpose             : Process the received bytes

        Dim Retval As Boolean = True
        Try
            Select Case Msgcd
                Case MessageCodes.eClientMasterReq
                    ProcessClientMaster(BytesRes, SocketID, Msgcd)
                Case MessageCodes.eClientMasterSPAN
                    ProcessClientMasterSPAN(BytesRes, SocketID, Msgcd)
                Case MessageCodes.eClientMasterExposure
                    ProcessClientMasterExposure(BytesRes, SocketID, Msgcd)
                Case MessageCodes.eClientMasterMTM
                    ProcessClientMasterMTM(BytesRes, SocketID, Msgcd)
                Case MessageCodes.eClientMasterPositionLimit
                    ProcessClientMasterPositionLimit(BytesRes, SocketID, Msgcd)
                Case MessageCodes.eAdvClientMasterReq
                    ProcessAdvClientMaster(BytesRes, SocketID, Msgcd)
                Case MessageCodes.eClientMasterCMTMLink
                    ProcessClientMasterCMTMLink(BytesRes, SocketID, Msgcd)
                Case MessageCodes.eNonStockMasterReq
                    ProcessNonStockDataReq(BytesRes, SocketID, Msgcd)
                Case MessageCodes.eNonStockMasterUpdation
                    ProcessNonStockDataUpdation(BytesRes, SocketID, Msgcd)
                Case MessageCodes.eGetEmailSettings
                    ProcessAlertSettings(BytesRes, SocketID, Msgcd)
                ' All three codes share ProcessMaster; the code itself is passed to AMDMaster so
                ' the business layer can tell which master is meant.
                Case MessageCodes.eExchangeMasterReq, MessageCodes.eUnderlyingMaster, _
                     MessageCodes.eExpiryMaster
                    ProcessMaster(BytesRes, SocketID, Msgcd)
                Case MessageCodes.eGetSMTPSettings
                    ProcessEmailSettings(BytesRes, SocketID, Msgcd)
                Case Else
                    Retval = False
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return Retval
    End Function
    ''' <summary>
    ''' Applies a client master add, modify or delete and replies. A successful add or update sends
    ''' back the resulting table. An add also pushes the five related tables (SPAN, Exposure, MTM,
    ''' PositionLimit, CMTMLink) on their own message codes. Any other successful action replies
    ''' with a status message, and a failure replies with the business layer's message.
    ''' </summary>
    Public Sub ProcessClientMaster(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim objFuncResp As New FuncResponse
        Try
            Dim stReq As New ClientMasterRequest
            stReq = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, stReq.GetType)
            ' The client code is recorded before AMDClientMaster runs, so later chunked uploads on
            ' this socket are tied to it even if the master call fails.
            ClientCode = stReq.ClientCode
            SyncLock m_ClientCodes
                m_ClientCodes(SocketID) = stReq.ClientCode
            End SyncLock
            objFuncResp = g_oBusLogic.AMDClientMaster(stReq)
            If objFuncResp.bStatus AndAlso (stReq.AMDFlag = eAMDFlag.Added OrElse stReq.AMDFlag = eAMDFlag.Updated) Then
                Dim dt As New DataTable
                dt = objFuncResp.oRetObject
                SendDt(dt, SocketID, MsgCd)
                If Not stReq.AMDFlag = eAMDFlag.Updated Then
                    SendClientMasterData(stReq, SocketID, "SPAN", MessageCodes.eClientMasterSPAN)
                    SendClientMasterData(stReq, SocketID, "Exposure", MessageCodes.eClientMasterExposure)
                    SendClientMasterData(stReq, SocketID, "MTM", MessageCodes.eClientMasterMTM)
                    SendClientMasterData(stReq, SocketID, "PositionLimit", MessageCodes.eClientMasterPositionLimit)
                    SendClientMasterData(stReq, SocketID, "CMTMLink", MessageCodes.eClientMasterCMTMLink)
                End If
            ElseIf objFuncResp.bStatus AndAlso stReq.AMDFlag <> eAMDFlag.Added Then
                Dim dt As New DataTable
                dt = objFuncResp.oRetObject
                Dim tmpMsg As String = objFuncResp.Msg
                Dim tmpStatus As Integer
                If Not IsNothing(dt) AndAlso dt.Rows.Count > 0 Then
                    tmpStatus = Conv2Int(dt.Rows(0).Item("Status"))
                    tmpMsg = Conv2Str(dt.Rows(0).Item("Msg"))
                End If
                SendErrorMsg(SocketID, tmpMsg, MsgCd)
            Else
                SendErrorMsg(SocketID, objFuncResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' If the exception happened before AMDClientMaster returned, objFuncResp is still the
            ' freshly created instance, so its Msg is whatever FuncResponse defaults to.
            SendErrorMsg(SocketID, objFuncResp.Msg, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Works the same way as ProcessClientMaster for exchange, underlying and expiry masters, but
    ''' sends no related tables after an add.
    ''' </summary>
    Public Sub ProcessMaster(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim objFuncResp As New FuncResponse
        Try
            Dim stReq As New MasterRequest
            stReq = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, stReq.GetType)
            objFuncResp = g_oBusLogic.AMDMaster(stReq, MsgCd)
            If objFuncResp.bStatus AndAlso (stReq.AMDFlag = eAMDFlag.Added OrElse stReq.AMDFlag = eAMDFlag.Updated) Then
                Dim dt As New DataTable
                dt = objFuncResp.oRetObject
                SendDt(dt, SocketID, MsgCd)
            ElseIf objFuncResp.bStatus AndAlso stReq.AMDFlag <> eAMDFlag.Added Then
                Dim dt As New DataTable
                dt = objFuncResp.oRetObject
                Dim tmpMsg As String = objFuncResp.Msg
                Dim tmpStatus As Integer
                If Not IsNothing(dt) AndAlso dt.Rows.Count > 0 Then
                    tmpStatus = Conv2Int(dt.Rows(0).Item("Status"))
                    tmpMsg = Conv2Str(dt.Rows(0).Item("Msg"))
                End If
                SendErrorMsg(SocketID, tmpMsg, MsgCd)
            Else
                SendErrorMsg(SocketID, objFuncResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, objFuncResp.Msg, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Receives one chunk of a compressed SPAN table. Chunks collect in m_objPkts per FileName
    ''' until a chunk flags DownloadComplete. The bytes are then joined, cut to FileSize,
    ''' decompressed and stored for the socket's client code. Only a failed store is reported back.
    ''' </summary>
    Public Sub ProcessClientMasterSPAN(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim udtFileData As New FileData
            udtFileData = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, udtFileData.GetType)
            m_objPkts.Add(udtFileData)
            If udtFileData.DownloadComplete Then
                Dim Bytes() As Byte = m_objPkts.GetAllBytes(udtFileData.FileName, New String() {})
                ' Cutting to FileSize is needed because every chunk carries a full fixed-size
                ' buffer (see SendDt). Without it the trailing padding of the last chunk would
                ' reach DecompressDataTable.
                Bytes = TrimToFileSize(Bytes, udtFileData.FileSize)
                Dim objFileIO As New ClassLibrary.clsFileIO
                Dim dt As DataTable = objFileIO.DecompressDataTable(Bytes)
                Dim objFuncResp As New FuncResponse
                objFuncResp = g_oBusLogic.AMDClientMasterSPAN(dt, GetClientCode(SocketID))
                If Not objFuncResp.bStatus Then SendErrorMsg(SocketID, objFuncResp.Msg, MsgCd)
                ' Clearing the name lets the next upload with the same FileName start from an
                ' empty buffer rather than appending to old chunks.
                m_objPkts.Clear(udtFileData.FileName)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, ex.Message, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Handles the Exposure table with the same chunk, reassemble and store flow as
    ''' ProcessClientMasterSPAN, using its own buffer m_objPkts1.
    ''' </summary>
    Public Sub ProcessClientMasterExposure(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim udtFileData As New FileData
            udtFileData = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, udtFileData.GetType)
            m_objPkts1.Add(udtFileData)
            If udtFileData.DownloadComplete Then
                Dim Bytes() As Byte = m_objPkts1.GetAllBytes(udtFileData.FileName, New String() {})
                Bytes = TrimToFileSize(Bytes, udtFileData.FileSize)
                Dim objFileIO As New ClassLibrary.clsFileIO
                Dim dt As DataTable = objFileIO.DecompressDataTable(Bytes)
                Dim objFuncResp As New FuncResponse
                objFuncResp = g_oBusLogic.AMDClientMasterExposure(dt, GetClientCode(SocketID))
                If Not objFuncResp.bStatus Then SendErrorMsg(SocketID, objFuncResp.Msg, MsgCd)
                m_objPkts1.Clear(udtFileData.FileName)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, ex.Message, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Handles the MTM table with the same flow, buffered in m_objPkts2.
    ''' </summary>
    Public Sub ProcessClientMasterMTM(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim udtFileData As New FileData
            udtFileData = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, udtFileData.GetType)
            m_objPkts2.Add(udtFileData)
            If udtFileData.DownloadComplete Then
                Dim Bytes() As Byte = m_objPkts2.GetAllBytes(udtFileData.FileName, New String() {})
                Bytes = TrimToFileSize(Bytes, udtFileData.FileSize)
                Dim objFileIO As New ClassLibrary.clsFileIO
                Dim dt As DataTable = objFileIO.DecompressDataTable(Bytes)
                Dim objFuncResp As New FuncResponse
                objFuncResp = g_oBusLogic.AMDClientMasterMTM(dt, GetClientCode(SocketID))
                If Not objFuncResp.bStatus Then SendErrorMsg(SocketID, objFuncResp.Msg, MsgCd)
                m_objPkts2.Clear(udtFileData.FileName)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, ex.Message, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Handles the PositionLimit table with the same flow, buffered in m_objPkts3.
    ''' </summary>
    Public Sub ProcessClientMasterPositionLimit(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim udtFileData As New FileData
            udtFileData = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, udtFileData.GetType)
            m_objPkts3.Add(udtFileData)
            If udtFileData.DownloadComplete Then
                Dim Bytes() As Byte = m_objPkts3.GetAllBytes(udtFileData.FileName, New String() {})
                Bytes = TrimToFileSize(Bytes, udtFileData.FileSize)
                Dim objFileIO As New ClassLibrary.clsFileIO
                Dim dt As DataTable = objFileIO.DecompressDataTable(Bytes)
                Dim objFuncResp As New FuncResponse
                objFuncResp = g_oBusLogic.AMDClientMasterPositionLimit(dt, GetClientCode(SocketID))
                If Not objFuncResp.bStatus Then SendErrorMsg(SocketID, objFuncResp.Msg, MsgCd)
                m_objPkts3.Clear(udtFileData.FileName)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, ex.Message, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Handles the CMTMLink table with the same flow, buffered in m_objPkts4.
    ''' </summary>
    Public Sub ProcessClientMasterCMTMLink(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim udtFileData As New FileData
            udtFileData = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, udtFileData.GetType)
            m_objPkts4.Add(udtFileData)
            If udtFileData.DownloadComplete Then
                Dim Bytes() As Byte = m_objPkts4.GetAllBytes(udtFileData.FileName, New String() {})
                Bytes = TrimToFileSize(Bytes, udtFileData.FileSize)
                Dim objFileIO As New ClassLibrary.clsFileIO
                Dim dt As DataTable = objFileIO.DecompressDataTable(Bytes)
                Dim objFuncResp As New FuncResponse
                objFuncResp = g_oBusLogic.AMDClientMasterCMTMLink(dt, GetClientCode(SocketID))
                If Not objFuncResp.bStatus Then SendErrorMsg(SocketID, objFuncResp.Msg, MsgCd)
                m_objPkts4.Clear(udtFileData.FileName)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, ex.Message, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Passes an advanced client master request to the business layer. No reply is sent for either
    ''' success or failure of the call; only an exception produces an error message to the socket.
    ''' </summary>
    Public Sub ProcessAdvClientMaster(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim objFuncResp As New FuncResponse
        Try
            Dim stReq As New AdvClientMasterRequest
            stReq = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, stReq.GetType)
            objFuncResp = g_oBusLogic.AMDClientMasterAdv(stReq)
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, objFuncResp.Msg, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Fetches one related data set for the client in stReq, chosen by the Type string, and sends
    ''' it on MsgCd. When the fetch reports failure, nothing is sent.
    ''' </summary>
    Public Sub SendClientMasterData(ByVal stReq As ClientMasterRequest, ByVal SocketID As Integer, _
                               ByVal Type As String, ByVal MsgCd As MessageCodes)
        Dim objFuncResp As New FuncResponse
        Try
            objFuncResp = g_oBusLogic.getClientMasterData(stReq, Type)
            If objFuncResp.bStatus Then
                Dim dt As New DataTable
                dt = objFuncResp.oRetObject
                SendDt(dt, SocketID, MsgCd)
            Else
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, objFuncResp.Msg, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the whole non-stock data set. The request bytes are not read, so any payload is
    ''' ignored.
    ''' </summary>
    Public Sub ProcessNonStockDataReq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim objFuncResp As New FuncResponse
        Try
            objFuncResp = g_oBusLogic.getNonStockData()
            If objFuncResp.bStatus Then
                Dim dt As New DataTable
                dt = objFuncResp.oRetObject
                SendDt(dt, SocketID, MsgCd)
            Else
                SendErrorMsg(SocketID, objFuncResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, objFuncResp.Msg, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Collects a chunked non-stock table the same way as the client master uploads, but through
    ''' m_objPkts. Once the table is complete it replies with the business layer's message on both
    ''' success and failure. An exception is only logged, with no reply.
    ''' </summary>
    Public Sub ProcessNonStockDataUpdation(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim udtFileData As New FileData
            udtFileData = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, udtFileData.GetType)
            m_objPkts.Add(udtFileData)
            If udtFileData.DownloadComplete Then
                Dim Bytes() As Byte = m_objPkts.GetAllBytes(udtFileData.FileName, New String() {})
                Bytes = TrimToFileSize(Bytes, udtFileData.FileSize)
                Dim objFileIO As New ClassLibrary.clsFileIO
                Dim dt As DataTable = objFileIO.DecompressDataTable(Bytes)
                Dim objFuncResp As New FuncResponse
                objFuncResp = g_oBusLogic.AMDNonStockUpdation(dt, GetClientCode(SocketID))
                If objFuncResp.bStatus Then
                    SendErrorMsg(SocketID, objFuncResp.Msg, MsgCd)
                Else
                    SendErrorMsg(SocketID, objFuncResp.Msg, MsgCd)
                End If
                m_objPkts.Clear(udtFileData.FileName)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Compresses dt and sends it to one socket as a series of FileData packets. Each packet has a
    ''' 10000-byte buffer (b2s(k) has k+1 elements) and a sequence number, the total FileSize, the
    ''' fixed name "MyDt1", and DownloadComplete set on the last packet. For example, 25000
    ''' compressed bytes go out as packets of 10000, 10000 and 5000 used bytes, and only the third
    ''' is flagged complete.
    ''' </summary>
    Private Sub SendDt(ByVal dt As DataTable, ByVal iSocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim objFileIO As New ClassLibrary.clsFileIO
            Dim Bytes() As Byte = objFileIO.CompressDataTable(dt)
            Const k = 9999
            Dim totalBytes As Int64 = Bytes.Length
            ' totalBytes \ k gives the last index, so the array holds one slot per expected
            ' packet. For 25000 bytes it is 25000 \ 9999 = 2, which gives three slots.
            Dim udtFileData(totalBytes \ k) As FileData
            Dim i As Integer = 0
            Dim BytesSent As Int64 = 0
            Do While BytesSent < totalBytes
                Dim b2s(k) As Byte
                ' The copy always starts at index 0 of Bytes. Progress therefore depends on the
                ' ChopOff call below replacing Bytes with what remains after the part just sent.
                Array.Copy(Bytes, b2s, Math.Min(b2s.Length, Bytes.Length))
                ' On the final packet this is the remaining length, not the buffer length. The
                ' unused tail of b2s stays zero, which is why receivers cut the joined bytes to
                ' FileSize.
                udtFileData(i).NoOfBytes = Math.Min(b2s.Length, Bytes.Length)
                BytesSent += udtFileData(i).NoOfBytes
                udtFileData(i).SeqNo = i
                udtFileData(i).FileSize = totalBytes
                udtFileData(i).FileName = "MyDt1"
                udtFileData(i).FileContent = b2s
                ' BytesSent reaches totalBytes exactly on the last packet, because each step adds
                ' what was copied and the final copy takes exactly what is left.
                udtFileData(i).DownloadComplete = (BytesSent = totalBytes)
                If Bytes.Length > b2s.Length Then
                    Bytes = ClientServer.mdlCommon.ChopOff(Bytes, b2s.Length)
                End If
                SendData2Clients(udtFileData(i), MsgCd, iSocketID)
                i = i + 1
            Loop
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the first FileSize bytes of the joined chunks. It throws when FileSize is negative
    ''' or larger than what was received, so a short or corrupt upload fails before decompression. A
    ''' FileSize of 0 yields an empty array.
    ''' </summary>
    Private Function TrimToFileSize(ByVal Bytes() As Byte, ByVal FileSize As Long) As Byte()
        Dim received As Integer = If(Bytes Is Nothing, 0, Bytes.Length)
        If FileSize < 0 OrElse FileSize > received Then
            Throw New System.IO.InvalidDataException("File size does not match the received data.")
        End If
        ReDim Preserve Bytes(CInt(FileSize) - 1)
        Return Bytes
    End Function
    ''' <summary>
    ''' Saves or reads alert settings. For an Added request, the Email, Popup, Sound and Ticker
    ''' values from the first returned row are copied into the request, and the structure is echoed
    ''' to the socket. With no rows it is echoed unchanged. Other flags reply with the first row's
    ''' msG text. No reply is sent when the call succeeds with no table.
    ''' </summary>
    Public Sub ProcessAlertSettings(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim objFuncResp As New FuncResponse
        Try
            Dim stReq As New AlertSettings
            stReq = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, stReq.GetType)
            objFuncResp = g_oBusLogic.AMDAlertSettings(stReq)
            If objFuncResp.bStatus Then
                Dim dt As New DataTable
                dt = objFuncResp.oRetObject
                If Not IsNothing(dt) Then
                    If stReq.AMDFlag = eAMDFlag.Added Then
                        If dt.Rows.Count > 0 Then
                            stReq.Email = Conv2Int(dt.Rows(0).Item("Email"))
                            stReq.Popup = Conv2Int(dt.Rows(0).Item("Popup"))
                            stReq.Sound = Conv2Int(dt.Rows(0).Item("Sound"))
                            stReq.Ticker = Conv2Int(dt.Rows(0).Item("Ticker"))
                        End If
                        SendData2Clients(stReq, MsgCd, SocketID)
                    Else
                        Dim MSG As String
                        ' This branch reads row 0 without checking the row count. Column lookup by
                        ' name in a DataTable is not case sensitive, so "msG" matches a column
                        ' named Msg.
                        MSG = dt.Rows(0).Item("msG").ToString
                        SendErrorMsg(SocketID, MSG, MsgCd)
                    End If
                Else

                End If
            Else
                SendErrorMsg(SocketID, objFuncResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, objFuncResp.Msg, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Works like ProcessAlertSettings for SMTP and e-mail settings. For an Added request, every
    ''' field, including the stored password, is filled from the first returned row and sent back to
    ''' the socket. Other flags reply with the first row's message.
    ''' </summary>
    Public Sub ProcessEmailSettings(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim objFuncResp As New FuncResponse
        Try
            Dim stReq As New EmailSettings
            stReq = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, stReq.GetType)
            objFuncResp = g_oBusLogic.AMDEMailSettings(stReq)
            If objFuncResp.bStatus Then
                Dim dt As New DataTable
                dt = objFuncResp.oRetObject
                If Not IsNothing(dt) Then
                    If stReq.AMDFlag = eAMDFlag.Added Then
                        ' Reassigning the same flag has no effect; the echoed structure keeps
                        ' AMDFlag as Added in either case.
                        stReq.AMDFlag = eAMDFlag.Added
                        If dt.Rows.Count > 0 Then
                            stReq.EmailIDs = Conv2Str(dt.Rows(0).Item("EmailIDs"))
                            stReq.CC = Conv2Str(dt.Rows(0).Item("cc"))
                            stReq.BCC = Conv2Str(dt.Rows(0).Item("BCC"))
                            stReq.SMTPServer = Conv2Str(dt.Rows(0).Item("SMTPServer"))
                            stReq.PORT = Conv2Int(dt.Rows(0).Item("Port"))
                            stReq.SenderID = Conv2Str(dt.Rows(0).Item("SenderID"))
                            stReq.UserName = Conv2Str(dt.Rows(0).Item("UserName"))
                            stReq.Password = Conv2Str(dt.Rows(0).Item("Password"))
                            stReq.DefaultAuth = Conv2Int(dt.Rows(0).Item("DefaultAuth"))
                            stReq.SendSecured = Conv2Int(dt.Rows(0).Item("SendSecured"))
                            stReq.Subject = Conv2Str(dt.Rows(0).Item("Subject"))
                            stReq.content = Conv2Str(dt.Rows(0).Item("content"))
                        End If
                        SendData2Clients(stReq, MsgCd, SocketID)
                    Else
                        Dim MSG As String
                        MSG = dt.Rows(0).Item("msG").ToString
                        SendErrorMsg(SocketID, MSG, MsgCd)
                    End If
                Else

                End If
            Else
                SendErrorMsg(SocketID, objFuncResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, objFuncResp.Msg, MsgCd)
        End Try
    End Sub
End Module
