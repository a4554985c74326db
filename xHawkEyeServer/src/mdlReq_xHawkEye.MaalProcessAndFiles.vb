' Serves a family of client requests over sockets: each handler turns the received bytes into a
' ClientPosnRequest with Bytes2Struct, passes it to a method of g_oBusLogic, and replies to the
' same SocketID. The report and file handlers compress the returned DataTable or DataSet with
' clsFileIO and stream it as a sequence of FileData chunks of up to 10000 bytes, numbered by
' SeqNo, with DownloadComplete set on the last one. The three process handlers reply with a single
' status text instead. On an exception a handler logs it through ErrorLog and sends a text through
' SendErrorMsg under the incoming MsgCd, while data chunks go out under a message code fixed in
' each handler.
Option Strict On

Imports xHawkEyeStructures.mdlStructures

Imports ClassLibrary.mdlStructure
Imports ClientServer.mdlNetwork
Imports ClientServer.mdlCustom
Imports ClientServer.mdlCommon

Partial Module mdlReq_xHawkEye
#Region "Maal Locator"
    ''' <summary>
    ''' Streams the compressed result of GetReverseData to the requesting socket. The chunking loop
    ''' here is repeated unchanged in every data handler below, where only the business call, the
    ''' compress method, FileName and reply code differ, so a change to the chunk layout has to be
    ''' made in each of them.
    ''' </summary>
    Sub ProcessMaalReverse1Request(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try

            Dim oMaalPhodoData As New ClientPosnRequest
            Dim oFileIO As New ClassLibrary.clsFileIO
            ' Bytes2Struct hands back an Object; DirectCast restores the structure type, which
            ' Option Strict On requires, and the New instance above only serves to supply GetType.
            oMaalPhodoData = DirectCast(Bytes2Struct(Bytes2Process, oMaalPhodoData.GetType), ClientPosnRequest)
            Dim DtT7 As New DataTable
            ' The DataTable created by New above is discarded; the handler works with whatever
            ' GetReverseData returns.
            DtT7 = g_oBusLogic.GetReverseData(oMaalPhodoData)
            Dim ZBuffer() As Byte
            ' The whole table is compressed into one in-memory buffer before any chunk is sent, so
            ' memory use grows with the full result.
            ZBuffer = oFileIO.CompressDataTable(DtT7)
            ' Taken before ZBuffer is shortened, so it stays the total compressed length; every
            ' chunk carries it so the receiver knows the full size.
            Dim FileSize As Long = ZBuffer.Length
            ' Gives FileSize \ 9999 + 1 slots, never fewer than the number of 10000-byte chunks;
            ' for 25000 bytes that is 3 slots for chunks of 10000, 10000 and 5000.
            Dim oFileData(CInt(FileSize \ 9999)) As FileData
            Dim FileNo As Integer
            Dim BytesSent, BytesToSend As Long
            BytesSent = 0
            ' With an empty buffer FileSize is 0, the loop does not run, and the client receives
            ' neither a chunk nor an error message.
            Do While (BytesSent < FileSize)
                ' VB array bounds are inclusive, so this holds 10000 bytes; a fresh array each
                ' pass keeps the one already stored in the previous FileData from being
                ' overwritten.
                Dim FileContent(9999) As Byte
                ' Copies from index 0 every time; progress through the data comes from ZBuffer
                ' being replaced by ChopOff further down, not from an offset.
                Array.Copy(ZBuffer, FileContent, Math.Min(FileContent.Length, ZBuffer.Length))
                ' Valid byte count of this chunk, at most 10000, which fits in a Short; the last
                ' chunk of a 25000-byte buffer gets 5000, and the rest of its FileContent stays
                ' zero.
                oFileData(FileNo).NoOfBytes = CShort(Math.Min(FileContent.Length, ZBuffer.Length))
                BytesSent += oFileData(FileNo).NoOfBytes
                oFileData(FileNo).SeqNo = FileNo
                oFileData(FileNo).FileSize = CInt(FileSize)
                oFileData(FileNo).FileName = "MyDt1"
                oFileData(FileNo).FileContent = FileContent
                ' True only for the chunk whose count brings BytesSent up to FileSize; in the
                ' 25000-byte example that is SeqNo 2.
                oFileData(FileNo).DownloadComplete = (BytesSent = FileSize)
                ' ZBuffer is cut by FileContent.Length only while more than one chunk remains; on
                ' the last chunk it is left as is, and the loop ends because BytesSent has reached
                ' FileSize.
                If ZBuffer.Length > FileContent.Length Then
                    ZBuffer = ChopOff(ZBuffer, FileContent.Length)
                End If
                ' Chunks go out under this fixed reply code rather than MsgCd, one send per pass,
                ' in SeqNo order on the same socket.
                SendData2Clients(oFileData(FileNo), MessageCodes.GetMaalReverse1Request, SocketID)
                FileNo += 1
            Loop
        Catch ex As Exception
            ' An exception partway through the loop leaves the chunks already sent in place,
            ' followed by this error text under MsgCd.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process New MaalPhodo Report Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Same data source and chunking as ProcessMaalReverse1Request, including FileName MyDt1; the
    ''' only difference is that chunks are sent under GetMaalReverse2Request.
    ''' </summary>
    Sub ProcessMaalReverse2Request(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try

            Dim oMaalPhodoData As New ClientPosnRequest
            Dim oFileIO As New ClassLibrary.clsFileIO
            oMaalPhodoData = DirectCast(Bytes2Struct(Bytes2Process, oMaalPhodoData.GetType), ClientPosnRequest)
            Dim DtT7 As New DataTable
            DtT7 = g_oBusLogic.GetReverseData(oMaalPhodoData)
            Dim ZBuffer() As Byte
            ZBuffer = oFileIO.CompressDataTable(DtT7)
            Dim FileSize As Long = ZBuffer.Length
            Dim oFileData(CInt(FileSize \ 9999)) As FileData
            Dim FileNo As Integer
            Dim BytesSent, BytesToSend As Long
            BytesSent = 0
            Do While (BytesSent < FileSize)
                Dim FileContent(9999) As Byte
                Array.Copy(ZBuffer, FileContent, Math.Min(FileContent.Length, ZBuffer.Length))
                oFileData(FileNo).NoOfBytes = CShort(Math.Min(FileContent.Length, ZBuffer.Length))
                BytesSent += oFileData(FileNo).NoOfBytes
                oFileData(FileNo).SeqNo = FileNo
                oFileData(FileNo).FileSize = CInt(FileSize)
                oFileData(FileNo).FileName = "MyDt1"
                oFileData(FileNo).FileContent = FileContent
                oFileData(FileNo).DownloadComplete = (BytesSent = FileSize)
                If ZBuffer.Length > FileContent.Length Then
                    ZBuffer = ChopOff(ZBuffer, FileContent.Length)
                End If
                ' This reply code is the one thing that separates this handler's output from
                ' ProcessMaalReverse1Request's.
                SendData2Clients(oFileData(FileNo), MessageCodes.GetMaalReverse2Request, SocketID)
                FileNo += 1
            Loop
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process New MaalPhodo Report Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Runs process 1 through GetMaalProc1Data and answers with one status text instead of data;
    ''' bStatus of the returned FuncResponse picks the text.
    ''' </summary>
    Sub ProcessMaalProc1Request(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try

            Dim oMaalPhodoData As New ClientPosnRequest
            Dim oResponse As New ClassLibrary.mdlStructure.FuncResponse
            oMaalPhodoData = DirectCast(Bytes2Struct(Bytes2Process, oMaalPhodoData.GetType), ClientPosnRequest)
            oResponse = g_oBusLogic.GetMaalProc1Data(oMaalPhodoData)
            ' Both outcomes, success included, are sent through SendErrorMsg under MsgCd, so the
            ' client tells them apart only by the text.
            If oResponse.bStatus = True Then
                SendErrorMsg(SocketID, "Process1 completed", MsgCd)
            Else
                SendErrorMsg(SocketID, "Error in Process1", MsgCd)
            End If

        Catch ex As Exception
            ' An exception is logged and, like the report requests, a message goes back to the
            ' client.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Error in Process1", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Same shape as ProcessMaalProc1Request, for process 2. An exception is logged and reported.
    ''' </summary>
    Sub ProcessMaalProc2Request(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try

            Dim oMaalPhodoData As New ClientPosnRequest
            Dim oResponse As New ClassLibrary.mdlStructure.FuncResponse
            oMaalPhodoData = DirectCast(Bytes2Struct(Bytes2Process, oMaalPhodoData.GetType), ClientPosnRequest)
            oResponse = g_oBusLogic.GetMaalProc2Data(oMaalPhodoData)
            If oResponse.bStatus = True Then
                SendErrorMsg(SocketID, "Process2 completed", MsgCd)
            Else
                SendErrorMsg(SocketID, "Error in Process2", MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Error in Process2", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Same shape as ProcessMaalProc1Request, for process 3. An exception is logged and reported.
    ''' </summary>
    Sub ProcessMaalProc3Request(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try

            Dim oMaalPhodoData As New ClientPosnRequest
            Dim oResponse As New ClassLibrary.mdlStructure.FuncResponse
            oMaalPhodoData = DirectCast(Bytes2Struct(Bytes2Process, oMaalPhodoData.GetType), ClientPosnRequest)
            oResponse = g_oBusLogic.GetMaalProc3Data(oMaalPhodoData)
            If oResponse.bStatus = True Then
                SendErrorMsg(SocketID, "Process3 completed", MsgCd)
            Else
                SendErrorMsg(SocketID, "Error in Process3", MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Error in Process3", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams the compressed table from GetMaalValData with the shared chunking loop, labelled
    ''' MaalPhodo and sent under GetMaalValRequest.
    ''' </summary>
    Sub ProcessMaalValRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try

            Dim oMaalPhodoData As New ClientPosnRequest
            Dim oFileIO As New ClassLibrary.clsFileIO
            oMaalPhodoData = DirectCast(Bytes2Struct(Bytes2Process, oMaalPhodoData.GetType), ClientPosnRequest)
            Dim DtT7 As New DataTable
            DtT7 = g_oBusLogic.GetMaalValData(oMaalPhodoData)
            Dim ZBuffer() As Byte
            ZBuffer = oFileIO.CompressDataTable(DtT7)
            Dim FileSize As Long = ZBuffer.Length
            Dim oFileData(CInt(FileSize \ 9999)) As FileData
            Dim FileNo As Integer
            Dim BytesSent, BytesToSend As Long
            BytesSent = 0
            Do While (BytesSent < FileSize)
                Dim FileContent(9999) As Byte
                Array.Copy(ZBuffer, FileContent, Math.Min(FileContent.Length, ZBuffer.Length))
                oFileData(FileNo).NoOfBytes = CShort(Math.Min(FileContent.Length, ZBuffer.Length))
                BytesSent += oFileData(FileNo).NoOfBytes
                oFileData(FileNo).SeqNo = FileNo
                oFileData(FileNo).FileSize = CInt(FileSize)
                oFileData(FileNo).FileName = "MaalPhodo"
                oFileData(FileNo).FileContent = FileContent
                oFileData(FileNo).DownloadComplete = (BytesSent = FileSize)
                If ZBuffer.Length > FileContent.Length Then
                    ZBuffer = ChopOff(ZBuffer, FileContent.Length)
                End If
                SendData2Clients(oFileData(FileNo), MessageCodes.GetMaalValRequest, SocketID)
                FileNo += 1
            Loop
        Catch ex As Exception
            ErrorLog(ex)
            ' The error goes out under the incoming MsgCd, while successful chunks use
            ' GetMaalValRequest.
            SendErrorMsg(SocketID, "Unable to process New MaalPhodo Analysis Val Report Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Same as ProcessMaalValRequest, but with data from GetMaalVal1Data and reply code
    ''' GetMaalVal1Request.
    ''' </summary>
    Sub ProcessMaalVal1Request(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try

            Dim oMaalPhodoData As New ClientPosnRequest
            Dim oFileIO As New ClassLibrary.clsFileIO
            oMaalPhodoData = DirectCast(Bytes2Struct(Bytes2Process, oMaalPhodoData.GetType), ClientPosnRequest)
            Dim DtT7 As New DataTable
            DtT7 = g_oBusLogic.GetMaalVal1Data(oMaalPhodoData)
            Dim ZBuffer() As Byte
            ZBuffer = oFileIO.CompressDataTable(DtT7)
            Dim FileSize As Long = ZBuffer.Length
            Dim oFileData(CInt(FileSize \ 9999)) As FileData
            Dim FileNo As Integer
            Dim BytesSent, BytesToSend As Long
            BytesSent = 0
            Do While (BytesSent < FileSize)
                Dim FileContent(9999) As Byte
                Array.Copy(ZBuffer, FileContent, Math.Min(FileContent.Length, ZBuffer.Length))
                oFileData(FileNo).NoOfBytes = CShort(Math.Min(FileContent.Length, ZBuffer.Length))
                BytesSent += oFileData(FileNo).NoOfBytes
                oFileData(FileNo).SeqNo = FileNo
                oFileData(FileNo).FileSize = CInt(FileSize)
                oFileData(FileNo).FileName = "MaalPhodo"
                oFileData(FileNo).FileContent = FileContent
                oFileData(FileNo).DownloadComplete = (BytesSent = FileSize)
                If ZBuffer.Length > FileContent.Length Then
                    ZBuffer = ChopOff(ZBuffer, FileContent.Length)
                End If
                SendData2Clients(oFileData(FileNo), MessageCodes.GetMaalVal1Request, SocketID)
                FileNo += 1
            Loop
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process New MaalPhodo Analysis Val1 Report Request", MsgCd)
        End Try
    End Sub


    ''' <summary>
    ''' Streams the table from getMaalClientData under GetMaalFileRequest, using the same chunking
    ''' loop and the MaalPhodo label.
    ''' </summary>
    Sub ProcessMaalFileRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        ' Declared outside the Try so the Catch can read its Msg. The Try never sets it; the
        ' Catch fills it before sending.
        Dim oResponse As New FuncResponse
        Try

            Dim oMaalPhodoData As New ClientPosnRequest
            Dim oFileIO As New ClassLibrary.clsFileIO
            oMaalPhodoData = DirectCast(Bytes2Struct(Bytes2Process, oMaalPhodoData.GetType), ClientPosnRequest)
            Dim DtT7 As New DataTable
            DtT7 = g_oBusLogic.getMaalClientData(oMaalPhodoData)
            Dim ZBuffer() As Byte
            ZBuffer = oFileIO.CompressDataTable(DtT7)
            Dim FileSize As Long = ZBuffer.Length
            Dim oFileData(CInt(FileSize \ 9999)) As FileData
            Dim FileNo As Integer
            Dim BytesSent, BytesToSend As Long
            BytesSent = 0
            Do While (BytesSent < FileSize)
                Dim FileContent(9999) As Byte
                Array.Copy(ZBuffer, FileContent, Math.Min(FileContent.Length, ZBuffer.Length))
                oFileData(FileNo).NoOfBytes = CShort(Math.Min(FileContent.Length, ZBuffer.Length))
                BytesSent += oFileData(FileNo).NoOfBytes
                oFileData(FileNo).SeqNo = FileNo
                oFileData(FileNo).FileSize = CInt(FileSize)
                oFileData(FileNo).FileName = "MaalPhodo"
                oFileData(FileNo).FileContent = FileContent
                oFileData(FileNo).DownloadComplete = (BytesSent = FileSize)
                If ZBuffer.Length > FileContent.Length Then
                    ZBuffer = ChopOff(ZBuffer, FileContent.Length)
                End If
                SendData2Clients(oFileData(FileNo), MessageCodes.GetMaalFileRequest, SocketID)
                FileNo += 1
            Loop
        Catch ex As Exception
            ErrorLog(ex)
            oResponse.Msg = "Unable to process New MaalPhodo Client Report Request"
            SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Same as ProcessMaalFileRequest, but with getMaalClientData1 and reply code
    ''' GetMaalFileRequest1; the error text is identical, so the client separates the two failures
    ''' only by MsgCd.
    ''' </summary>
    Sub ProcessMaalFileRequest1(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim oResponse As New FuncResponse
        Try

            Dim oMaalPhodoData As New ClientPosnRequest
            Dim oFileIO As New ClassLibrary.clsFileIO
            oMaalPhodoData = DirectCast(Bytes2Struct(Bytes2Process, oMaalPhodoData.GetType), ClientPosnRequest)
            Dim DtT7 As New DataTable
            DtT7 = g_oBusLogic.getMaalClientData1(oMaalPhodoData)
            Dim ZBuffer() As Byte
            ZBuffer = oFileIO.CompressDataTable(DtT7)
            Dim FileSize As Long = ZBuffer.Length
            Dim oFileData(CInt(FileSize \ 9999)) As FileData
            Dim FileNo As Integer
            Dim BytesSent, BytesToSend As Long
            BytesSent = 0
            Do While (BytesSent < FileSize)
                Dim FileContent(9999) As Byte
                Array.Copy(ZBuffer, FileContent, Math.Min(FileContent.Length, ZBuffer.Length))
                oFileData(FileNo).NoOfBytes = CShort(Math.Min(FileContent.Length, ZBuffer.Length))
                BytesSent += oFileData(FileNo).NoOfBytes
                oFileData(FileNo).SeqNo = FileNo
                oFileData(FileNo).FileSize = CInt(FileSize)
                oFileData(FileNo).FileName = "MaalPhodo"
                oFileData(FileNo).FileContent = FileContent
                oFileData(FileNo).DownloadComplete = (BytesSent = FileSize)
                If ZBuffer.Length > FileContent.Length Then
                    ZBuffer = ChopOff(ZBuffer, FileContent.Length)
                End If
                SendData2Clients(oFileData(FileNo), MessageCodes.GetMaalFileRequest1, SocketID)
                FileNo += 1
            Loop
        Catch ex As Exception
            ErrorLog(ex)
            oResponse.Msg = "Unable to process New MaalPhodo Client Report Request"
            SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Streams a DataSet from getMaalPhodoFileData rather than a single table, labelled T7, under
    ''' GetMaalPhodoFileDetails.
    ''' </summary>
    Sub ProcessMaalPhodoFile(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim oResponse As New FuncResponse
        Try

            Dim oMTMFIleData As New ClientPosnRequest
            Dim oFileIO As New ClassLibrary.clsFileIO
            oMTMFIleData = DirectCast(Bytes2Struct(Bytes2Process, oMTMFIleData.GetType), ClientPosnRequest)
            Dim DsT7 As New DataSet
            DsT7 = g_oBusLogic.getMaalPhodoFileData(oMTMFIleData)
            Dim ZBuffer() As Byte
            ' The DataSet handlers differ from the table handlers only in this compress call; the
            ' resulting buffer is split into chunks the same way.
            ZBuffer = oFileIO.CompressDataSet(DsT7)
            Dim FileSize As Long = ZBuffer.Length
            Dim oFileData(CInt(FileSize \ 9999)) As FileData
            Dim FileNo As Integer
            Dim BytesSent, BytesToSend As Long
            BytesSent = 0
            Do While (BytesSent < FileSize)
                Dim FileContent(9999) As Byte
                Array.Copy(ZBuffer, FileContent, Math.Min(FileContent.Length, ZBuffer.Length))
                oFileData(FileNo).NoOfBytes = CShort(Math.Min(FileContent.Length, ZBuffer.Length))
                BytesSent += oFileData(FileNo).NoOfBytes
                oFileData(FileNo).SeqNo = FileNo
                oFileData(FileNo).FileSize = CInt(FileSize)
                oFileData(FileNo).FileName = "T7"
                oFileData(FileNo).FileContent = FileContent
                oFileData(FileNo).DownloadComplete = (BytesSent = FileSize)
                If ZBuffer.Length > FileContent.Length Then
                    ZBuffer = ChopOff(ZBuffer, FileContent.Length)
                End If
                SendData2Clients(oFileData(FileNo), MessageCodes.GetMaalPhodoFileDetails, SocketID)
                FileNo += 1
            Loop
        Catch ex As Exception
            ErrorLog(ex)
            ' Same as in ProcessMaalFileRequest: the text is set on oResponse before sending.
            oResponse.Msg = "Unable to process MaalPhodo File Request"
            SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
        End Try
    End Sub


    ''' <summary>
    ''' Streams the DataSet from getDownldMTMFileData, labelled MTM, under DownloadMTMFiles.
    ''' </summary>
    Sub ProcessDownloadMTMFiles(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim oResponse As New FuncResponse
        Try

            Dim oMTMFIleData As New ClientPosnRequest
            Dim oFileIO As New ClassLibrary.clsFileIO
            oMTMFIleData = DirectCast(Bytes2Struct(Bytes2Process, oMTMFIleData.GetType), ClientPosnRequest)
            Dim DsT7 As New DataSet
            DsT7 = g_oBusLogic.getDownldMTMFileData(oMTMFIleData)
            Dim ZBuffer() As Byte
            ZBuffer = oFileIO.CompressDataSet(DsT7)
            Dim FileSize As Long = ZBuffer.Length
            Dim oFileData(CInt(FileSize \ 9999)) As FileData
            Dim FileNo As Integer
            Dim BytesSent, BytesToSend As Long
            BytesSent = 0
            Do While (BytesSent < FileSize)
                Dim FileContent(9999) As Byte
                Array.Copy(ZBuffer, FileContent, Math.Min(FileContent.Length, ZBuffer.Length))
                oFileData(FileNo).NoOfBytes = CShort(Math.Min(FileContent.Length, ZBuffer.Length))
                BytesSent += oFileData(FileNo).NoOfBytes
                oFileData(FileNo).SeqNo = FileNo
                oFileData(FileNo).FileSize = CInt(FileSize)
                oFileData(FileNo).FileName = "MTM"
                oFileData(FileNo).FileContent = FileContent
                oFileData(FileNo).DownloadComplete = (BytesSent = FileSize)
                If ZBuffer.Length > FileContent.Length Then
                    ZBuffer = ChopOff(ZBuffer, FileContent.Length)
                End If
                SendData2Clients(oFileData(FileNo), MessageCodes.DownloadMTMFiles, SocketID)
                FileNo += 1
            Loop
        Catch ex As Exception
            ErrorLog(ex)
            ' Text is set on oResponse and then sent, in the same way as the other file handlers.
            oResponse.Msg = "Unable to process MTM File Download Request"
            SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Streams the DataSet from getDownldReverseFileData, labelled Reverse, under
    ''' DownloadReverseFiles; its source differs from the GetReverseData call used by the two
    ''' Reverse report handlers above.
    ''' </summary>
    Sub ProcessDownloadReverseFiles(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim oResponse As New FuncResponse
        Try

            Dim oMTMFIleData As New ClientPosnRequest
            Dim oFileIO As New ClassLibrary.clsFileIO
            oMTMFIleData = DirectCast(Bytes2Struct(Bytes2Process, oMTMFIleData.GetType), ClientPosnRequest)
            Dim DsT7 As New DataSet
            DsT7 = g_oBusLogic.getDownldReverseFileData(oMTMFIleData)
            Dim ZBuffer() As Byte
            ZBuffer = oFileIO.CompressDataSet(DsT7)
            Dim FileSize As Long = ZBuffer.Length
            Dim oFileData(CInt(FileSize \ 9999)) As FileData
            Dim FileNo As Integer
            Dim BytesSent, BytesToSend As Long
            BytesSent = 0
            Do While (BytesSent < FileSize)
                Dim FileContent(9999) As Byte
                Array.Copy(ZBuffer, FileContent, Math.Min(FileContent.Length, ZBuffer.Length))
                oFileData(FileNo).NoOfBytes = CShort(Math.Min(FileContent.Length, ZBuffer.Length))
                BytesSent += oFileData(FileNo).NoOfBytes
                oFileData(FileNo).SeqNo = FileNo
                oFileData(FileNo).FileSize = CInt(FileSize)
                oFileData(FileNo).FileName = "Reverse"
                oFileData(FileNo).FileContent = FileContent
                oFileData(FileNo).DownloadComplete = (BytesSent = FileSize)
                If ZBuffer.Length > FileContent.Length Then
                    ZBuffer = ChopOff(ZBuffer, FileContent.Length)
                End If
                ' Each chunk, including the short final one, is sent as a full 10000-byte
                ' FileContent, and the receiver relies on NoOfBytes to know how much of it is
                ' data.
                SendData2Clients(oFileData(FileNo), MessageCodes.DownloadReverseFiles, SocketID)
                FileNo += 1
            Loop
        Catch ex As Exception
            ErrorLog(ex)
            oResponse.Msg = "Unable to process Reverse File Download Request"
            SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
        End Try
    End Sub

#End Region
End Module
