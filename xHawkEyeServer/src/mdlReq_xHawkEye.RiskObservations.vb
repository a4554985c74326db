' Answers client report requests on a socket. Each handler decodes the request bytes into a
' ClientPosnRequest, gets a DataTable from g_oBusLogic, and sends the result back to the same
' SocketID. Most handlers compress the table with clsFileIO and stream it as FileData chunks of up
' to 10000 bytes, numbered from SeqNo 0, and only the chunk that completes the byte count is
' flagged DownloadComplete. ProcessRiskHeaders works differently: it sends display names in
' packets of up to 150 stClientPositionData entries, with a countdown in Pktcount. On any
' exception a handler logs it and replies with an error message tagged with the request's own
' message code; handlers keep no state between calls.
Imports ClassLibrary
Imports ClientServer.mdlCustom
Imports ClientServer.mdlCommon
Imports xHawkEyeStructures.mdlStructures

Partial Module mdlReq_xHawkEye
#Region "Public Sub"
    ''' <summary>
    ''' Streams the table from GetTwoThreeLegDtData as chunks named "MTFLive" under
    ''' TwoThreeLegReportResponse. The chunking steps commented here are repeated unchanged in every
    ''' other chunked handler below.
    ''' </summary>
    Public Sub ProcessTwoThreeLegReportRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim PositionReq As New ClientPosnRequest
            Dim oClientServer As New clsFileIO
            ' Bytes2Struct's result replaces the instance created above, so the incoming bytes
            ' must match the ClientPosnRequest layout; a mismatch surfaces as an exception and
            ' takes the error path.
            PositionReq = Bytes2Struct(Bytes2Process, PositionReq.GetType)
            Dim dt As New DataTable
            dt = g_oBusLogic.GetTwoThreeLegDtData(PositionReq)
            Dim ByteArray() As Byte
            ' The client receives these compressed bytes, so FileSize below counts compressed
            ' bytes, not table rows.
            ByteArray = oClientServer.CompressDataTable(dt)

            Dim FileSize As Long = ByteArray.Length ' Total length of a file
            ' NumOfFiles only sizes the Data array, which gets NumOfFiles + 1 slots because VB
            ' array bounds are upper indexes. Chunks are 10000 bytes, so 25000 bytes gives 25000 \
            ' 9999 = 2, three slots, and three chunks actually sent.
            Dim NumOfFiles As Integer = FileSize \ 9999 'Total Number of Files
            Dim Data() As FileData = New FileData(NumOfFiles) {}
            Dim count As Integer = 0
            Dim TotalSum As Long = 0

            ' The loop runs while bytes remain unsent; if the compressed output were empty,
            ' FileSize is 0 and no chunk and no completion flag would be sent.
            Do Until Not TotalSum < FileSize
                ' New Byte(9999) holds 10000 bytes. A fresh buffer each pass gives every FileData
                ' its own content, and in the last chunk the unused tail stays zero, so the client
                ' must rely on NoOfBytes.
                Dim TempBytes() As Byte = New Byte(9999) {}
                Array.Copy(ByteArray, TempBytes, Math.Min(TempBytes.Length, ByteArray.Length))

                ' Full chunks report 10000 and the last reports the remainder: 25000 bytes gives
                ' 10000, 10000 and 5000, with TotalSum reaching 10000, 20000 and 25000.
                Data(count).NoOfBytes = Math.Min(TempBytes.Length, ByteArray.Length)
                TotalSum += Data(count).NoOfBytes
                Data(count).SeqNo = count
                Data(count).FileSize = FileSize
                Data(count).FileName = "MTFLive"
                Data(count).FileContent = TempBytes
                ' True only on the chunk that brings TotalSum to FileSize, which is SeqNo 2 in the
                ' 25000-byte example.
                Data(count).DownloadComplete = (TotalSum = FileSize)
                ' The loop relies on ChopOff leaving the bytes after the first 10000 so the next
                ' Array.Copy starts at the next chunk. Once 10000 or fewer remain, the array is
                ' left as is, and the loop ends because TotalSum has reached FileSize.
                If ByteArray.Length > TempBytes.Length Then
                    ByteArray = ChopOff(ByteArray, TempBytes.Length)
                End If

                ' Each chunk goes out as soon as it is built, in SeqNo order, so the client can
                ' reassemble by appending.
                SendData2Clients(Data(count), MessageCodes.TwoThreeLegReportResponse, SocketID)
                count += 1
            Loop
        Catch ex As Exception
            ' An exception after some chunks were sent leaves the client with a partial download
            ' followed by the error message.
            ErrorLog(ex)
            ' The error reply carries MsgCd from the request rather than the response code used
            ' for data chunks.
            SendErrorMsg(SocketID, "Unable to process MTF Live Report Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Same chunked streaming as ProcessTwoThreeLegReportRequest, fed by GetPledgeVData and
    ''' labelled "PledgeReportV" under PledgeReportVResponse.
    ''' </summary>
    Public Sub ProcessPledgeReportV(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim PositionReq As New ClientPosnRequest
            Dim oClientServer As New clsFileIO
            PositionReq = Bytes2Struct(Bytes2Process, PositionReq.GetType)
            Dim dt As New DataTable
            ' Whatever table GetPledgeVData returns is compressed whole; row count has no effect
            ' on chunking, only compressed size.
            dt = g_oBusLogic.GetPledgeVData(PositionReq)
            Dim ByteArray() As Byte
            ByteArray = oClientServer.CompressDataTable(dt)

            Dim FileSize As Long = ByteArray.Length ' Total length of a file
            Dim NumOfFiles As Integer = FileSize \ 9999 'Total Number of Files
            Dim Data() As FileData = New FileData(NumOfFiles) {}
            Dim count As Integer = 0
            Dim TotalSum As Long = 0

            Do Until Not TotalSum < FileSize
                Dim TempBytes() As Byte = New Byte(9999) {}
                Array.Copy(ByteArray, TempBytes, Math.Min(TempBytes.Length, ByteArray.Length))

                Data(count).NoOfBytes = Math.Min(TempBytes.Length, ByteArray.Length)
                TotalSum += Data(count).NoOfBytes
                Data(count).SeqNo = count
                Data(count).FileSize = FileSize
                Data(count).FileName = "PledgeReportV"
                Data(count).FileContent = TempBytes
                ' The client can treat this flag as the end of the PledgeReportV download.
                Data(count).DownloadComplete = (TotalSum = FileSize)
                If ByteArray.Length > TempBytes.Length Then
                    ByteArray = ChopOff(ByteArray, TempBytes.Length)
                End If

                SendData2Clients(Data(count), MessageCodes.PledgeReportVResponse, SocketID)
                count += 1
            Loop
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process Pledge Report V Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams scrip data for the MCX or NCDEX segment. It uses the same "Commodity Expiry" file
    ''' name and error text as ProcessCommExpiry, so only the CommScripsResponse code tells its
    ''' chunks apart.
    ''' </summary>
    Public Sub ProcessCommScrips(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim PositionReq As New ClientPosnRequest
            Dim oClientServer As New clsFileIO
            PositionReq = Bytes2Struct(Bytes2Process, PositionReq.GetType)
            Dim dt As New DataTable
            ' A Segment other than these two leaves dt as the empty table created above, and that
            ' empty table is still compressed and streamed.
            If PositionReq.Segment = "MCX" Then
                dt = g_oBusLogic.GetMCXScrips(PositionReq)
            ElseIf PositionReq.Segment = "NCDEX" Then
                dt = g_oBusLogic.GetNCDEXScrips(PositionReq)
            End If

            Dim ByteArray() As Byte
            ByteArray = oClientServer.CompressDataTable(dt)

            Dim FileSize As Long = ByteArray.Length ' Total length of a file
            Dim NumOfFiles As Integer = FileSize \ 9999 'Total Number of Files
            Dim Data() As FileData = New FileData(NumOfFiles) {}
            Dim count As Integer = 0
            Dim TotalSum As Long = 0

            Do Until Not TotalSum < FileSize
                Dim TempBytes() As Byte = New Byte(9999) {}
                Array.Copy(ByteArray, TempBytes, Math.Min(TempBytes.Length, ByteArray.Length))

                Data(count).NoOfBytes = Math.Min(TempBytes.Length, ByteArray.Length)
                TotalSum += Data(count).NoOfBytes
                Data(count).SeqNo = count
                Data(count).FileSize = FileSize
                ' This label matches ProcessCommExpiry's chunks; clients must separate the two by
                ' message code.
                Data(count).FileName = "Commodity Expiry"
                Data(count).FileContent = TempBytes
                Data(count).DownloadComplete = (TotalSum = FileSize)
                If ByteArray.Length > TempBytes.Length Then
                    ByteArray = ChopOff(ByteArray, TempBytes.Length)
                End If

                SendData2Clients(Data(count), MessageCodes.CommScripsResponse, SocketID)
                count += 1
            Loop
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process Commodity Expiry Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams expiry data for the MCX or NCDEX segment as "Commodity Expiry" chunks under
    ''' CommExpiryResponse, using the same segment dispatch as ProcessCommScrips.
    ''' </summary>
    Public Sub ProcessCommExpiry(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim PositionReq As New ClientPosnRequest
            Dim oClientServer As New clsFileIO
            PositionReq = Bytes2Struct(Bytes2Process, PositionReq.GetType)
            Dim dt As New DataTable
            ' With any other Segment value, no business-logic call is made and the empty DataTable
            ' goes out.
            If PositionReq.Segment = "MCX" Then
                dt = g_oBusLogic.GetMCXExpiry(PositionReq)
            ElseIf PositionReq.Segment = "NCDEX" Then
                dt = g_oBusLogic.GetNCDEXExpiry(PositionReq)
            End If

            Dim ByteArray() As Byte
            ByteArray = oClientServer.CompressDataTable(dt)

            Dim FileSize As Long = ByteArray.Length ' Total length of a file
            Dim NumOfFiles As Integer = FileSize \ 9999 'Total Number of Files
            Dim Data() As FileData = New FileData(NumOfFiles) {}
            Dim count As Integer = 0
            Dim TotalSum As Long = 0

            Do Until Not TotalSum < FileSize
                Dim TempBytes() As Byte = New Byte(9999) {}
                Array.Copy(ByteArray, TempBytes, Math.Min(TempBytes.Length, ByteArray.Length))

                Data(count).NoOfBytes = Math.Min(TempBytes.Length, ByteArray.Length)
                TotalSum += Data(count).NoOfBytes
                Data(count).SeqNo = count
                Data(count).FileSize = FileSize
                Data(count).FileName = "Commodity Expiry"
                Data(count).FileContent = TempBytes
                Data(count).DownloadComplete = (TotalSum = FileSize)
                If ByteArray.Length > TempBytes.Length Then
                    ByteArray = ChopOff(ByteArray, TempBytes.Length)
                End If

                ' Chunks for this request are tagged CommExpiryResponse, even though the file name
                ' equals the scrips handler's.
                SendData2Clients(Data(count), MessageCodes.CommExpiryResponse, SocketID)
                count += 1
            Loop
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process Commodity Expiry Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Sends display names from GetRiskHeaders uncompressed, in fixed packets of 150 entries,
    ''' instead of chunked compressed bytes.
    ''' </summary>
    Public Sub ProcessRiskHeaders(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        ' Declared outside Try so its status can decide the reply path below.
        Dim Response As New FuncResponse
        Try
            Dim PositionReq As New ClientPosnRequest
            PositionReq = Bytes2Struct(Bytes2Process, PositionReq.GetType)
            Dim dt As New DataTable
            ' The table arrives inside FuncResponse.oRetObject and is only read when bStatus is
            ' true.
            Response = g_oBusLogic.GetRiskHeaders(PositionReq)
            ' When bStatus is false an error message is sent instead of data.
            If Response.bStatus Then
                Dim dtRiskObrv1 As New DataTable
                dtRiskObrv1 = Response.oRetObject
                Dim ClData As New stClientPositionDataResponse
                ' Upper bound 149 gives exactly 150 slots, matching the Mod 150 arithmetic below.
                ClData.stClPosnData = New stClientPositionData(149) {}
                ' Pktcount starts as the number of packets. For 320 rows, Math.Ceiling(320 / 150)
                ' = 3.
                ClData.Pktcount = Math.Ceiling(dtRiskObrv1.Rows.Count / 150)
                For i As Integer = 0 To dtRiskObrv1.Rows.Count - 1
                    ' Slot in the 150-entry array. It restarts at 0 after each send.
                    Dim indx As Integer = i Mod 150
                    ' If the table has no DispName column, every slot keeps its default
                    ' ClientName, but packets are still counted and sent.
                    If dtRiskObrv1.Columns.IndexOf("DispName") <> -1 Then
                        ClData.stClPosnData(indx).ClientName = CStr(dtRiskObrv1.Rows(i).Item("DispName"))
                    End If

                    ' A packet goes out after every 150th row, except when that row is the last.
                    ' For example, 300 rows send once after row 150, and rows 151 to 300 go in the
                    ' final packet, so there is never an empty trailing packet.
                    If (i + 1) Mod 150 = 0 Then
                        If i <> dtRiskObrv1.Rows.Count - 1 Then
                            SendData2Clients(ClData, MessageCodes.RiskHeadersResponse, SocketID)
                            ' A new array instead of reusing the old one keeps names from the
                            ' previous packet out of the slots the next packet leaves unfilled.
                            ClData.stClPosnData = New stClientPositionData(149) {}
                            ' Each intermediate packet is sent before the decrement. With 320
                            ' rows, the packet after row index 149 carries 3 and the one after
                            ' index 299 carries 2.
                            ClData.Pktcount -= 1
                        End If
                    End If
                Next
                ' The final packet always carries Pktcount 0, so the client can use zero as the
                ' end marker. In the 320-row example, it holds rows 300 to 319 in slots 0 to 19.
                ClData.Pktcount = 0
                ' This send happens even for zero rows, in which case a single packet with 150
                ' empty slots and Pktcount 0 goes out.
                SendData2Clients(ClData, MessageCodes.RiskHeadersResponse, SocketID)
            Else
                ' A false bStatus is reported with the same text as an exception, so the client
                ' cannot tell the two apart.
                SendErrorMsg(SocketID, "Unable to process Risk Headers Request", MsgCd)
            End If
        Catch ex As Exception
            ' Failures are logged and, as in the chunked handlers, an error message is sent
            ' to the client.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process Risk Headers Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams the GetRiskObserv1 table as "Risk Observation" chunks under RiskObserv1Response.
    ''' </summary>
    Public Sub ProcessRiskObserv1(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim PositionReq As New ClientPosnRequest
            Dim oClientServer As New clsFileIO
            PositionReq = Bytes2Struct(Bytes2Process, PositionReq.GetType)
            Dim dt As New DataTable
            ' Only the source of the table differs from the other chunked handlers; the chunk
            ' format is identical.
            dt = g_oBusLogic.GetRiskObserv1(PositionReq)
            Dim ByteArray() As Byte
            ByteArray = oClientServer.CompressDataTable(dt)

            Dim FileSize As Long = ByteArray.Length ' Total length of a file
            Dim NumOfFiles As Integer = FileSize \ 9999 'Total Number of Files
            Dim Data() As FileData = New FileData(NumOfFiles) {}
            Dim count As Integer = 0
            Dim TotalSum As Long = 0

            Do Until Not TotalSum < FileSize
                Dim TempBytes() As Byte = New Byte(9999) {}
                Array.Copy(ByteArray, TempBytes, Math.Min(TempBytes.Length, ByteArray.Length))

                Data(count).NoOfBytes = Math.Min(TempBytes.Length, ByteArray.Length)
                TotalSum += Data(count).NoOfBytes
                Data(count).SeqNo = count
                Data(count).FileSize = FileSize
                Data(count).FileName = "Risk Observation"
                Data(count).FileContent = TempBytes
                Data(count).DownloadComplete = (TotalSum = FileSize)
                If ByteArray.Length > TempBytes.Length Then
                    ByteArray = ChopOff(ByteArray, TempBytes.Length)
                End If

                ' ProcessRiskObserv2, 3 and 4 send under this same code and file name, so the
                ' client cannot tell from a chunk which of the four requests produced it.
                SendData2Clients(Data(count), MessageCodes.RiskObserv1Response, SocketID)
                count += 1
            Loop
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process Risk Observation Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Same as ProcessRiskObserv1 but fed by GetRiskObserv2, and replies with RiskObserv1Response
    ''' and "Risk Observation".
    ''' </summary>
    Public Sub ProcessRiskObserv2(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim PositionReq As New ClientPosnRequest
            Dim oClientServer As New clsFileIO
            PositionReq = Bytes2Struct(Bytes2Process, PositionReq.GetType)
            Dim dt As New DataTable
            ' Only this call differs from ProcessRiskObserv1; the request decoding, chunking and
            ' error reply are the same.
            dt = g_oBusLogic.GetRiskObserv2(PositionReq)
            Dim ByteArray() As Byte
            ByteArray = oClientServer.CompressDataTable(dt)

            Dim FileSize As Long = ByteArray.Length ' Total length of a file
            Dim NumOfFiles As Integer = FileSize \ 9999 'Total Number of Files
            Dim Data() As FileData = New FileData(NumOfFiles) {}
            Dim count As Integer = 0
            Dim TotalSum As Long = 0

            Do Until Not TotalSum < FileSize
                Dim TempBytes() As Byte = New Byte(9999) {}
                Array.Copy(ByteArray, TempBytes, Math.Min(TempBytes.Length, ByteArray.Length))

                Data(count).NoOfBytes = Math.Min(TempBytes.Length, ByteArray.Length)
                TotalSum += Data(count).NoOfBytes
                Data(count).SeqNo = count
                Data(count).FileSize = FileSize
                Data(count).FileName = "Risk Observation"
                Data(count).FileContent = TempBytes
                Data(count).DownloadComplete = (TotalSum = FileSize)
                If ByteArray.Length > TempBytes.Length Then
                    ByteArray = ChopOff(ByteArray, TempBytes.Length)
                End If

                ' Tagged RiskObserv1Response, as in ProcessRiskObserv1.
                SendData2Clients(Data(count), MessageCodes.RiskObserv1Response, SocketID)
                count += 1
            Loop
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process Risk Observation Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Same as ProcessRiskObserv1 but fed by GetRiskObserv3; its chunks also go out under
    ''' RiskObserv1Response.
    ''' </summary>
    Public Sub ProcessRiskObserv3(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim PositionReq As New ClientPosnRequest
            Dim oClientServer As New clsFileIO
            PositionReq = Bytes2Struct(Bytes2Process, PositionReq.GetType)
            Dim dt As New DataTable
            ' Only the data source differs from the other risk observation handlers.
            dt = g_oBusLogic.GetRiskObserv3(PositionReq)
            Dim ByteArray() As Byte
            ByteArray = oClientServer.CompressDataTable(dt)

            Dim FileSize As Long = ByteArray.Length ' Total length of a file
            Dim NumOfFiles As Integer = FileSize \ 9999 'Total Number of Files
            Dim Data() As FileData = New FileData(NumOfFiles) {}
            Dim count As Integer = 0
            Dim TotalSum As Long = 0

            Do Until Not TotalSum < FileSize
                Dim TempBytes() As Byte = New Byte(9999) {}
                Array.Copy(ByteArray, TempBytes, Math.Min(TempBytes.Length, ByteArray.Length))

                Data(count).NoOfBytes = Math.Min(TempBytes.Length, ByteArray.Length)
                TotalSum += Data(count).NoOfBytes
                Data(count).SeqNo = count
                Data(count).FileSize = FileSize
                Data(count).FileName = "Risk Observation"
                Data(count).FileContent = TempBytes
                Data(count).DownloadComplete = (TotalSum = FileSize)
                If ByteArray.Length > TempBytes.Length Then
                    ByteArray = ChopOff(ByteArray, TempBytes.Length)
                End If

                ' Shares RiskObserv1Response with the other risk observation handlers, so chunks
                ' from overlapping requests on one socket would carry the same code.
                SendData2Clients(Data(count), MessageCodes.RiskObserv1Response, SocketID)
                count += 1
            Loop
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process Risk Observation Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Same as ProcessRiskObserv1 but fed by GetRiskObserv4; its chunks also go out under
    ''' RiskObserv1Response.
    ''' </summary>
    Public Sub ProcessRiskObserv4(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim PositionReq As New ClientPosnRequest
            Dim oClientServer As New clsFileIO
            PositionReq = Bytes2Struct(Bytes2Process, PositionReq.GetType)
            Dim dt As New DataTable
            ' Only the data source differs from the other risk observation handlers.
            dt = g_oBusLogic.GetRiskObserv4(PositionReq)
            Dim ByteArray() As Byte
            ByteArray = oClientServer.CompressDataTable(dt)

            Dim FileSize As Long = ByteArray.Length ' Total length of a file
            Dim NumOfFiles As Integer = FileSize \ 9999 'Total Number of Files
            Dim Data() As FileData = New FileData(NumOfFiles) {}
            Dim count As Integer = 0
            Dim TotalSum As Long = 0

            Do Until Not TotalSum < FileSize
                Dim TempBytes() As Byte = New Byte(9999) {}
                Array.Copy(ByteArray, TempBytes, Math.Min(TempBytes.Length, ByteArray.Length))

                Data(count).NoOfBytes = Math.Min(TempBytes.Length, ByteArray.Length)
                TotalSum += Data(count).NoOfBytes
                Data(count).SeqNo = count
                Data(count).FileSize = FileSize
                Data(count).FileName = "Risk Observation"
                Data(count).FileContent = TempBytes
                Data(count).DownloadComplete = (TotalSum = FileSize)
                If ByteArray.Length > TempBytes.Length Then
                    ByteArray = ChopOff(ByteArray, TempBytes.Length)
                End If

                ' Tagged RiskObserv1Response, matching the other three risk observation handlers.
                SendData2Clients(Data(count), MessageCodes.RiskObserv1Response, SocketID)
                count += 1
            Loop
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process Risk Observation Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams the table from GetCommodityTurnOver as "Commodity TurnOver" chunks under
    ''' CommodityTurnOverResponse.
    ''' </summary>
    Public Sub ProcessCommodityTurnover(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim PositionReq As New ClientPosnRequest
            Dim oClientServer As New clsFileIO
            PositionReq = Bytes2Struct(Bytes2Process, PositionReq.GetType)
            Dim dt As New DataTable
            ' Unlike the scrips and expiry handlers, there is no segment check here; the whole
            ' request is passed to the business logic.
            dt = g_oBusLogic.GetCommodityTurnOver(PositionReq)
            Dim ByteArray() As Byte
            ByteArray = oClientServer.CompressDataTable(dt)

            Dim FileSize As Long = ByteArray.Length ' Total length of a file
            Dim NumOfFiles As Integer = FileSize \ 9999 'Total Number of Files
            Dim Data() As FileData = New FileData(NumOfFiles) {}
            Dim count As Integer = 0
            Dim TotalSum As Long = 0

            Do Until Not TotalSum < FileSize
                Dim TempBytes() As Byte = New Byte(9999) {}
                Array.Copy(ByteArray, TempBytes, Math.Min(TempBytes.Length, ByteArray.Length))

                Data(count).NoOfBytes = Math.Min(TempBytes.Length, ByteArray.Length)
                TotalSum += Data(count).NoOfBytes
                Data(count).SeqNo = count
                Data(count).FileSize = FileSize
                Data(count).FileName = "Commodity TurnOver"
                Data(count).FileContent = TempBytes
                ' As in every chunked handler, only the last chunk sets this, after TotalSum
                ' equals the compressed length.
                Data(count).DownloadComplete = (TotalSum = FileSize)
                If ByteArray.Length > TempBytes.Length Then
                    ByteArray = ChopOff(ByteArray, TempBytes.Length)
                End If

                SendData2Clients(Data(count), MessageCodes.CommodityTurnOverResponse, SocketID)
                count += 1
            Loop
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process Commodity TurnOver Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams the table from GetCommMTFData as "Commodity MTF" chunks under CommMTFReportResponse,
    ''' using the same chunking as the other handlers.
    ''' </summary>
    Public Sub ProcessCommMTFReport(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim PositionReq As New ClientPosnRequest
            Dim oClientServer As New clsFileIO
            PositionReq = Bytes2Struct(Bytes2Process, PositionReq.GetType)
            Dim dt As New DataTable
            ' The request is passed through without a segment check.
            dt = g_oBusLogic.GetCommMTFData(PositionReq)
            Dim ByteArray() As Byte
            ByteArray = oClientServer.CompressDataTable(dt)

            Dim FileSize As Long = ByteArray.Length ' Total length of a file
            Dim NumOfFiles As Integer = FileSize \ 9999 'Total Number of Files
            Dim Data() As FileData = New FileData(NumOfFiles) {}
            Dim count As Integer = 0
            Dim TotalSum As Long = 0

            Do Until Not TotalSum < FileSize
                Dim TempBytes() As Byte = New Byte(9999) {}
                Array.Copy(ByteArray, TempBytes, Math.Min(TempBytes.Length, ByteArray.Length))

                Data(count).NoOfBytes = Math.Min(TempBytes.Length, ByteArray.Length)
                TotalSum += Data(count).NoOfBytes
                Data(count).SeqNo = count
                Data(count).FileSize = FileSize
                Data(count).FileName = "Commodity MTF"
                Data(count).FileContent = TempBytes
                Data(count).DownloadComplete = (TotalSum = FileSize)
                If ByteArray.Length > TempBytes.Length Then
                    ByteArray = ChopOff(ByteArray, TempBytes.Length)
                End If

                ' Chunks for this request carry CommMTFReportResponse, and any failure replies
                ' under the request's MsgCd instead.
                SendData2Clients(Data(count), MessageCodes.CommMTFReportResponse, SocketID)
                count += 1
            Loop
        Catch ex As Exception
            ErrorLog(ex)
            ' This is the only handler whose error text says "Report" rather than "Request".
            SendErrorMsg(SocketID, "Unable to process Commodity MTF Report", MsgCd)
        End Try
    End Sub
#End Region
End Module
