' Handles DGCX commodity requests arriving as raw bytes on a client socket and streams the replies
' back over that socket. ProcessBytesResDGCX picks a handler from the message code. Each handler
' turns the bytes into a ClientPosnRequest and asks g_oBusLogic for the data. Position replies go
' out in packets of up to 100 rows. The exchange summary goes out as a compressed DataTable split
' into numbered file chunks. Each failure is logged and reported to the client with SendErrorMsg
' under the request's message code.
Imports System.Net.Sockets
Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeStructures
Imports ClassLibrary
Imports ClientServer
Imports ClientServer.mdlCustom

Module mdlReq_DGCX

#Region "MCX/NCDEX/DGCX Requests"


    ''' <summary>
    ''' Returns False only for message codes it does not route. An exception inside a handler is
    ''' logged and still returns True. For the single-client BOD request, ProcessLastTradeTime runs
    ''' after the position packets have been sent.
    ''' </summary>
    Public Function ProcessBytesResDGCX(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes) As Boolean
        Dim bSuccess As Boolean = True
        Try
            Select Case MsgCd
                Case MessageCodes.GC_ClientPosn_BOD_Posn_New_Req
                    ProcessDGCXClientPosnBODNewRequest(BytesRes, SocketID, "DG", MsgCd)
                    ProcessLastTradeTime(BytesRes, SocketID, MsgCd)
                Case MessageCodes.GC_ClientPosn_BOD_All_Posn_req
                    ProcessDGCXALLClientPosnBODPosnNewRequest(BytesRes, SocketID, "DGCX", MsgCd)
                Case MessageCodes.GC_All_Exch_req
                    ProcessDGCXALLEXCHSummary(BytesRes, SocketID, MsgCd)
                Case Else
                    bSuccess = False
            End Select

        Catch ex As Exception
            ErrorLog((ex))
        End Try
        Return bSuccess
    End Function

    ''' <summary>
    ''' Any segment argument other than "DG" leaves the segment read from the request bytes
    ''' unchanged.
    ''' </summary>
    Public Sub ProcessDGCXClientPosnBODNewRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal Msgcd As MessageCodes)
        Try
            Dim oRetStruct As New FuncResponse
            Dim oReq As New mdlStructures.ClientPosnRequest
            oReq = Bytes2Struct(Bytes2Process, oReq.GetType)
            ' The dispatcher passes "DG", so the request always reaches the business layer as
            ' "DGCX". Because of that, the grid line below is written only when a caller passes
            ' "DGCX" directly.
            If segment.Trim = "DG" Then
                oReq.Segment = "DGCX"
            End If
            oRetStruct = g_oBusLogic.GetCommodityClPosnBod(oReq)

            If segment.Trim = "DGCX" Then
                UpdateGrid(SocketID, "DGCX BOD Posn Req For " & oReq.ClientCode.Trim, "", "", "")
            End If

            If oRetStruct.bStatus = True Then
                Dim oCommodityDetails As mdlStructures.stClientDetails
                With oRetStruct
                    oCommodityDetails = .oRetObject
                End With
                Dim bAnyDataPending As Boolean = False
                Dim oClientPosn As New stMCXClientPosnResponse
                ' The packet count is the number of 100-row packets, rounded up. Zero rows gives 0
                ' packets and nothing is sent.
                Dim iPacketsCount As Integer = Math.Ceiling(oCommodityDetails.dtClientData.Rows.Count / 100)
                oClientPosn.Pktcount = iPacketsCount
                ReDim oClientPosn.stMCXBaseData(99)
                oClientPosn.LedgerBal = oCommodityDetails.LedgerBal
                Dim dt As DataTable = oCommodityDetails.dtClientData
                Dim i As Integer = 0
                For k = 0 To dt.Rows.Count - 1
                    ' Slot 99 is filled before the send, so each full packet carries 100 rows.
                    ' Pktcount is decremented before each send and acts as a countdown, with the
                    ' final packet carrying 0. Example with 250 rows: the count starts at 3, and
                    ' the packets go out with 100, 100 and 50 rows and counts 2, 1 and 0.
                    If i = 99 Then
                        bAnyDataPending = False
                        iPacketsCount -= 1
                        oClientPosn.Pktcount = iPacketsCount
                        ConvertDtSttoStruMCX(oClientPosn, dt.Rows(k), i, False)
                        If segment = "DGCX" OrElse segment = "DG" Then
                            SendData2Clients(oClientPosn, MessageCodes.GC_ClientPosn_BOD_Posn_New_Req, SocketID)
                        End If

                        ' ReDim without Preserve gives a fresh, default-filled array. Leftover
                        ' rows from the previous packet therefore never appear in the trailing
                        ' slots of a partial packet.
                        ReDim oClientPosn.stMCXBaseData(99)
                        i = 0
                    Else
                        bAnyDataPending = True
                        ConvertDtSttoStruMCX(oClientPosn, dt.Rows(k), i, False)
                        i += 1
                    End If
                Next
                ' Sends the remaining 1–99 rows. If the row count is an exact multiple of 100, the
                ' flag is False here and no empty packet is sent.
                If bAnyDataPending = True Then
                    iPacketsCount -= 1
                    oClientPosn.Pktcount = iPacketsCount
                    If segment = "DGCX" OrElse segment = "DG" Then
                        SendData2Clients(oClientPosn, MessageCodes.GC_ClientPosn_BOD_Posn_New_Req, SocketID)
                    End If

                End If
            Else
                SendErrorMsg(SocketID, oRetStruct.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog((ex))
            Dim Seg As String = ""
            If segment = "DGCX" OrElse segment = "DG" Then
                Seg = "DGCX"
            End If
            SendErrorMsg(SocketID, "Unable to Process " & Seg & " Client Position With BOD Request", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Same packetising as the single-client handler, but it uses the DGCX response structure. The
    ''' segment is always overwritten with the trimmed argument.
    ''' </summary>
    Public Sub ProcessDGCXALLClientPosnBODPosnNewRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal msgcd As MessageCodes)
        Try
            Dim oRetStruct As New FuncResponse
            Dim oReq As New mdlStructures.ClientPosnRequest
            oReq = Bytes2Struct(Bytes2Process, oReq.GetType)
            oReq.Segment = segment.Trim
            oRetStruct = g_oBusLogic.GetCommodityClPosnBod(oReq)
            If oRetStruct.bStatus = True Then
                Dim oCommodityDetails As mdlStructures.stClientDetails
                With oRetStruct
                    oCommodityDetails = .oRetObject
                End With
                Dim bAnyDataPending As Boolean = False
                Dim oClientPosn As New stDGCXClientPosnResponse
                Dim iPacketsCount As Integer = Math.Ceiling(oCommodityDetails.dtClientData.Rows.Count / 100)
                oClientPosn.Pktcount = iPacketsCount
                ReDim oClientPosn.stDGCXBaseData(99)
                oClientPosn.LedgerBal = oCommodityDetails.LedgerBal
                Dim dt As DataTable = oCommodityDetails.dtClientData
                Dim i As Integer = 0
                For k = 0 To dt.Rows.Count - 1
                    If i = 99 Then
                        bAnyDataPending = False
                        iPacketsCount -= 1
                        oClientPosn.Pktcount = iPacketsCount
                        ConvertDtSttoStruDGCX(oClientPosn, dt.Rows(k), i, False)
                        ' The dispatcher passes "DGCX", so packets are sent. Any other segment
                        ' would query the data but send nothing.
                        If segment = "DGCX" Then
                            SendData2Clients(oClientPosn, MessageCodes.GC_ClientPosn_BOD_All_Posn_req, SocketID)
                        End If

                        ReDim oClientPosn.stDGCXBaseData(99)
                        i = 0
                    Else
                        bAnyDataPending = True
                        ConvertDtSttoStruDGCX(oClientPosn, dt.Rows(k), i, False)
                        i += 1
                    End If
                Next
                If bAnyDataPending = True Then
                    iPacketsCount -= 1
                    oClientPosn.Pktcount = iPacketsCount
                    If segment = "DGCX" Then
                        SendData2Clients(oClientPosn, MessageCodes.GC_ClientPosn_BOD_All_Posn_req, SocketID)
                    End If

                End If
            Else
                SendErrorMsg(SocketID, oRetStruct.Msg, msgcd)
            End If
        Catch ex As Exception
            ErrorLog((ex))
            Dim Seg As String = ""
            If segment = "DG" Then
                Seg = "DG"
            End If
            SendErrorMsg(SocketID, "Unable to Process " & Seg & " All Client Position With BOD Request", msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' The business layer's DataTable is compressed and streamed as FileData chunks with
    ''' consecutive sequence numbers under one fixed file name.
    ''' </summary>
    Public Sub ProcessDGCXALLEXCHSummary(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal msgcd As MessageCodes)
        Try
            Dim oReq As New mdlStructures.ClientPosnRequest
            Dim fio As New clsFileIO
            oReq = Bytes2Struct(Bytes2Process, oReq.GetType)
            Dim dtStr As New DataTable
            dtStr = g_oBusLogic.GetAllDGCXEXCHSegment(oReq)
            Dim by() As Byte = fio.CompressDataTable(dtStr)
            Dim input As Long = by.Length
            Dim ChunkSize As Integer = 9999
            ' In VB, the bound is the upper index, so each buffer holds ChunkSize+1 = 10000 bytes.
            ' The array has input \ 9999 + 1 slots, which is at least the number of 10000-byte
            ' chunks. Example: 25000 bytes gives 3 slots for chunks of 10000, 10000 and 5000.
            Dim arrFileData(input \ ChunkSize) As FileData
            Dim i As Integer = 0 'Represents chunk of file
            'File Data Variables
            Dim ReadSoFar As Long = 0
            ' An empty compressed result skips the loop, so no chunk is sent.
            Do While ReadSoFar < input
                Dim currFileData(ChunkSize) As Byte
                ' The copy always reads from the start of by. NoOfBytes records the real length,
                ' because the last buffer is still 10000 bytes with unused trailing slots.
                Array.Copy(by, currFileData, Math.Min(currFileData.Length, by.Length))
                arrFileData(i).NoOfBytes = Math.Min(currFileData.Length, by.Length)
                ReadSoFar += arrFileData(i).NoOfBytes
                arrFileData(i).SeqNo = i
                arrFileData(i).FileSize = input
                arrFileData(i).FileName = "MyDt1"
                arrFileData(i).FileContent = currFileData
                ' Only the chunk that brings ReadSoFar up to the full length is marked complete.
                ' The receiver can use this flag to know the transfer has finished.
                arrFileData(i).DownloadComplete = (ReadSoFar = input)
                ' by is replaced by ChopOff's result only while more than one buffer's worth
                ' remains. On the last pass it is left as is, and the loop then ends on ReadSoFar.
                If by.Length > currFileData.Length Then
                    by = ClientServer.mdlCommon.ChopOff(by, currFileData.Length)
                End If

                SendData2Clients(arrFileData(i), MessageCodes.GC_All_Exch_req, SocketID)

                i += 1
            Loop
        Catch ex As Exception
            ErrorLog((ex))
            SendErrorMsg(SocketID, "Unable to Process DGCX All Exch Request  Request", msgcd)
        End Try
    End Sub

#End Region

End Module
