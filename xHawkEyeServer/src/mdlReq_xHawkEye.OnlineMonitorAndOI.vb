' Answers client report requests on the server. Each handler turns the incoming bytes into a
' request structure with Bytes2Struct, asks the shared g_oBusLogic object for a DataTable, and
' replies on the same SocketID. Most handlers send the table whole with SendDt2Client. The four
' combined OI and limit handlers instead compress the table and stream it as numbered FileData
' chunks of up to 10000 bytes, under a dedicated output message code. Where a handler checks for
' rows, an empty result is answered through SendErrorMsg under the request's own code. Any
' exception is only passed to ErrorLog, so the client gets no reply to that request.
Imports System.Data
Imports ClassLibrary.mdlCommon
Imports xHawkEyeStructures
Imports ClassLibrary
Imports xHawkEyeStructures.mdlStructures
Imports ClientServer.mdlCommon
Imports xHawkEyeStructures.Enums
Imports xHawkEyeDataLayer
Imports xHawkEyeStructures.xHawkEyeConn
Imports xHawkEyeStructures.Custom
Imports PointerConnection
Imports PointerStructures
Imports ClientServer.mdlServer
Imports ClientServer.mdlCustom
Imports AutoDownload.mdlAutoDownload

Partial Module mdlReq_xHawkEye
    ''' <summary>
    ''' Sends the NBFC report as returned, with no row check, so an empty table is handed to
    ''' SendDt2Client unchanged.
    ''' </summary>
    Public Sub ProcessNBFCReport(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim oClntPosn As ClientPosnRequest = New ClientPosnRequest
            Dim objFileIO As clsFileIO = New clsFileIO
            ' The fresh instance only supplies the target type for Bytes2Struct; the deserialized
            ' result then replaces it. Every handler below follows this same pattern.
            oClntPosn = Bytes2Struct(Bytes2Process, oClntPosn.GetType)
            Dim oDataTable As DataTable = New DataTable
            oDataTable = g_oBusLogic.GetNBFCReport(oClntPosn)
            SendDt2Client(SocketID, oDataTable, Msgcd)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#Region "TMOIV CombinedRequest"
    ''' <summary>
    ''' Builds the combined TMOIV table, compresses it with clsFileIO.CompressDataTable and sends it
    ''' in pieces. Each FileData carries a 0-based SeqNo, the total compressed FileSize and a
    ''' DownloadComplete flag, so the receiver can reassemble the pieces and knows when to stop.
    ''' </summary>
    Public Sub ProcessCombinedTMOIVRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim oClntPosn As ClientPosnRequest = New ClientPosnRequest
            Dim objFileIO As clsFileIO = New clsFileIO
            oClntPosn = Bytes2Struct(Bytes2Process, oClntPosn.GetType)
            Dim oDataTable As DataTable = New DataTable
            oDataTable = g_oBusLogic.GetCombinedTMOIV(oClntPosn)

            ' Rows is read without a Nothing check. If GetCombinedTMOIV returns Nothing, the
            ' resulting exception goes to the Catch block and the client receives no reply, not
            ' even "No Data".
            If oDataTable.Rows.Count >= 1 Then

                Dim bytarrDtSnd As Byte() = objFileIO.CompressDataTable(oDataTable)
                Dim lngSize As Long = bytarrDtSnd.Length
                ' The upper bound is inclusive, giving lngSize \ 9999 + 1 slots, one per chunk.
                ' For example, 25000 compressed bytes gives bound 2, which is three slots for the
                ' three chunks of 10000, 10000 and 5000 bytes.
                Dim FileArray1(lngSize \ 9999) As FileData
                Dim intSeq As Integer = 0

                Dim lngBytesSent As Long = 0
                Dim bytarrSource As Byte() = bytarrDtSnd

                While lngBytesSent < lngSize

                    ' New Byte(9999) holds 10000 bytes because the VB bound is inclusive. Every
                    ' chunk therefore carries a full 10000-byte buffer, and the last one is
                    ' zero-padded past its real data.
                    Dim bytarrPart As Byte() = New Byte(9999) {}
                    Array.Copy(bytarrDtSnd, bytarrPart, Math.Min(bytarrPart.Length, bytarrDtSnd.Length))

                    ' Min gives 10000 for a full chunk and the remaining length for the last.
                    ' NoOfBytes is the only field that tells the receiver how much of FileContent
                    ' is real.
                    FileArray1(intSeq).NoOfBytes = Math.Min(bytarrPart.Length, bytarrDtSnd.Length)
                    lngBytesSent += FileArray1(intSeq).NoOfBytes

                    FileArray1(intSeq).SeqNo = intSeq
                    FileArray1(intSeq).FileSize = lngSize
                    FileArray1(intSeq).FileName = "MyDt1"
                    FileArray1(intSeq).FileContent = bytarrPart
                    ' This is true only on the chunk that brings lngBytesSent up to lngSize, which
                    ' is also the point where the While condition ends the loop.
                    FileArray1(intSeq).DownloadComplete = (lngBytesSent = lngSize)

                    ' Each pass copies from the start of bytarrDtSnd, so the next chunk is taken
                    ' from the array that ChopOff returns here. The call is skipped on the final
                    ' chunk, when nothing follows it.
                    If bytarrDtSnd.Length > bytarrPart.Length Then
                        bytarrDtSnd = ChopOff(bytarrDtSnd, bytarrPart.Length)
                    End If

                    ' Chunks go out under TMOIV_CombinedOutput3 rather than Msgcd, so the client
                    ' must listen for that code. Only the "No Data" reply below uses the request's
                    ' own code.
                    SendData2Clients(FileArray1(intSeq), MessageCodes.TMOIV_CombinedOutput3, SocketID)

                    intSeq += 1
                End While
            Else
                SendErrorMsg(SocketID, "No Data", Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub
#End Region

#Region "ClientOIV CombinedRequest"

    ''' <summary>
    ''' Streams the combined client OIV table using the same compress-and-chunk scheme as
    ''' ProcessCombinedTMOIVRequest, with 10000-byte pieces and a zero-padded last chunk.
    ''' </summary>
    Public Sub ProcessCombinedClientOIVRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim oClntPosn As ClientPosnRequest = New ClientPosnRequest
            Dim objFileIO As clsFileIO = New clsFileIO
            oClntPosn = Bytes2Struct(Bytes2Process, oClntPosn.GetType)
            Dim oDataTable As DataTable = New DataTable
            oDataTable = g_oBusLogic.GetCombinedClientOIV(oClntPosn)

            ' A Nothing table from GetCombinedClientOIV raises an exception here. It is logged,
            ' and no reply is sent.
            If oDataTable.Rows.Count >= 1 Then

                Dim bytarrDtSnd As Byte() = objFileIO.CompressDataTable(oDataTable)
                Dim lngSize As Long = bytarrDtSnd.Length
                Dim FileArray1(lngSize \ 9999) As FileData
                Dim intSeq As Integer = 0

                Dim lngBytesSent As Long = 0
                Dim bytarrSource As Byte() = bytarrDtSnd

                While lngBytesSent < lngSize

                    Dim bytarrPart As Byte() = New Byte(9999) {}
                    Array.Copy(bytarrDtSnd, bytarrPart, Math.Min(bytarrPart.Length, bytarrDtSnd.Length))

                    FileArray1(intSeq).NoOfBytes = Math.Min(bytarrPart.Length, bytarrDtSnd.Length)
                    lngBytesSent += FileArray1(intSeq).NoOfBytes

                    FileArray1(intSeq).SeqNo = intSeq
                    FileArray1(intSeq).FileSize = lngSize
                    FileArray1(intSeq).FileName = "MyDt1"
                    FileArray1(intSeq).FileContent = bytarrPart
                    FileArray1(intSeq).DownloadComplete = (lngBytesSent = lngSize)

                    If bytarrDtSnd.Length > bytarrPart.Length Then
                        bytarrDtSnd = ChopOff(bytarrDtSnd, bytarrPart.Length)
                    End If

                    ' The data chunks use ClientOIV_CombinedOutput3. The empty-result reply keeps
                    ' Msgcd.
                    SendData2Clients(FileArray1(intSeq), MessageCodes.ClientOIV_CombinedOutput3, SocketID)

                    intSeq += 1
                End While
            Else
                SendErrorMsg(SocketID, "No Data", Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub
#End Region

#Region "TMLimit CombinedRequest"

    ''' <summary>
    ''' Streams the combined TM limit table in 10000-byte FileData chunks, exactly as the TMOIV
    ''' handler does.
    ''' </summary>
    Public Sub ProcessCombinedTMLimitRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim oClntPosn As ClientPosnRequest = New ClientPosnRequest
            Dim objFileIO As clsFileIO = New clsFileIO
            oClntPosn = Bytes2Struct(Bytes2Process, oClntPosn.GetType)
            Dim oDataTable As DataTable = New DataTable
            oDataTable = g_oBusLogic.GetCombinedTMLimit(oClntPosn)

            If oDataTable.Rows.Count >= 1 Then

                Dim bytarrDtSnd As Byte() = objFileIO.CompressDataTable(oDataTable)
                Dim lngSize As Long = bytarrDtSnd.Length
                ' The bound is lngSize \ 9999, so a 9999-byte table gets two slots while needing
                ' only one chunk.
                Dim FileArray1(lngSize \ 9999) As FileData
                Dim intSeq As Integer = 0

                Dim lngBytesSent As Long = 0
                Dim bytarrSource As Byte() = bytarrDtSnd

                While lngBytesSent < lngSize

                    Dim bytarrPart As Byte() = New Byte(9999) {}
                    Array.Copy(bytarrDtSnd, bytarrPart, Math.Min(bytarrPart.Length, bytarrDtSnd.Length))

                    FileArray1(intSeq).NoOfBytes = Math.Min(bytarrPart.Length, bytarrDtSnd.Length)
                    lngBytesSent += FileArray1(intSeq).NoOfBytes

                    FileArray1(intSeq).SeqNo = intSeq
                    FileArray1(intSeq).FileSize = lngSize
                    FileArray1(intSeq).FileName = "MyDt1"
                    FileArray1(intSeq).FileContent = bytarrPart
                    FileArray1(intSeq).DownloadComplete = (lngBytesSent = lngSize)

                    If bytarrDtSnd.Length > bytarrPart.Length Then
                        bytarrDtSnd = ChopOff(bytarrDtSnd, bytarrPart.Length)
                    End If

                    ' Chunks are tagged TMLIMIT_CombinedOutput3. An empty table is answered under
                    ' Msgcd instead.
                    SendData2Clients(FileArray1(intSeq), MessageCodes.TMLIMIT_CombinedOutput3, SocketID)

                    intSeq += 1
                End While
            Else
                SendErrorMsg(SocketID, "No Data", Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
#End Region

#Region "ClientLimit CombinedRequest"

    ''' <summary>
    ''' Streams the combined client limit table with the same chunking. Only the business-layer call
    ''' and the output code differ from the other combined handlers.
    ''' </summary>
    Public Sub ProcessCombinedClientLimitRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim oClntPosn As ClientPosnRequest = New ClientPosnRequest
            Dim objFileIO As clsFileIO = New clsFileIO
            oClntPosn = Bytes2Struct(Bytes2Process, oClntPosn.GetType)
            Dim oDataTable As DataTable = New DataTable
            oDataTable = g_oBusLogic.GetCombinedClientLimit(oClntPosn)

            If oDataTable.Rows.Count >= 1 Then

                Dim bytarrDtSnd As Byte() = objFileIO.CompressDataTable(oDataTable)
                Dim lngSize As Long = bytarrDtSnd.Length
                Dim FileArray1(lngSize \ 9999) As FileData
                Dim intSeq As Integer = 0

                Dim lngBytesSent As Long = 0
                Dim bytarrSource As Byte() = bytarrDtSnd

                While lngBytesSent < lngSize

                    Dim bytarrPart As Byte() = New Byte(9999) {}
                    Array.Copy(bytarrDtSnd, bytarrPart, Math.Min(bytarrPart.Length, bytarrDtSnd.Length))

                    FileArray1(intSeq).NoOfBytes = Math.Min(bytarrPart.Length, bytarrDtSnd.Length)
                    lngBytesSent += FileArray1(intSeq).NoOfBytes

                    FileArray1(intSeq).SeqNo = intSeq
                    FileArray1(intSeq).FileSize = lngSize
                    FileArray1(intSeq).FileName = "MyDt1"
                    FileArray1(intSeq).FileContent = bytarrPart
                    FileArray1(intSeq).DownloadComplete = (lngBytesSent = lngSize)

                    If bytarrDtSnd.Length > bytarrPart.Length Then
                        bytarrDtSnd = ChopOff(bytarrDtSnd, bytarrPart.Length)
                    End If

                    ' Chunks are tagged CLIENTLIMIT_CombinedOutput3, while "No Data" goes back
                    ' under Msgcd.
                    SendData2Clients(FileArray1(intSeq), MessageCodes.CLIENTLIMIT_CombinedOutput3, SocketID)

                    intSeq += 1
                End While
            Else
                SendErrorMsg(SocketID, "No Data", Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Handles alert requests that arrive as an AlertDetails structure. The amdFlag in the request
    ''' decides whether the result is returned as data or as a message.
    ''' </summary>
    Public Sub ProcessAmdAlerts(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim oClntPosn As AlertDetails = New AlertDetails
            Dim objFileIO As clsFileIO = New clsFileIO
            oClntPosn = Bytes2Struct(Bytes2Process, oClntPosn.GetType)
            Dim oDataTable As DataTable = New DataTable
            oDataTable = g_oBusLogic.amdAlerts(oClntPosn)
            ' AndAlso stops before Rows when the table is Nothing, so a missing table gets "No
            ' Data Found" rather than an exception.
            If Not IsNothing(oDataTable) AndAlso oDataTable.Rows.Count >= 1 Then
                ' For the Levis and IPO flags the whole table is sent back as data.
                If oClntPosn.amdFlag = eAMDFlag.Levis Or oClntPosn.amdFlag = eAMDFlag.IPO Then
                    SendDt2Client(SocketID, oDataTable, Msgcd)
                Else
                    ' For any other flag, the table is read as a status result. Only the "Msg"
                    ' column of the first row is sent, as message text. This throws, and is then
                    ' logged, if the table has no "Msg" column.
                    SendErrorMsg(SocketID, oDataTable.Rows(0)("Msg").ToString, Msgcd)
                End If
            Else
                SendErrorMsg(SocketID, "No Data Found", Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Passes the caller's Seg straight to the business layer. Both a Nothing table and an empty
    ''' one produce "No Data".
    ''' </summary>
    Public Sub ProcessOnlineMonitor(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes, ByVal Seg As ExchSegment)
        Try
            Dim oClntPosn As ClientPosnRequest = New ClientPosnRequest
            Dim objFileIO As clsFileIO = New clsFileIO
            oClntPosn = Bytes2Struct(Bytes2Process, oClntPosn.GetType)
            Dim oDataTable As DataTable = New DataTable
            oDataTable = g_oBusLogic.GetOnlineMonitor(oClntPosn, Seg)
            If Not IsNothing(oDataTable) AndAlso oDataTable.Rows.Count >= 1 Then
                SendDt2Client(SocketID, oDataTable, Msgcd)
            Else
                SendErrorMsg(SocketID, "No Data", Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' This is the NSE commodity variant of ProcessOnlineMonitor, with the same Nothing and empty
    ''' handling.
    ''' </summary>
    Public Sub ProcessOnlineMonitor_NSEComm(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes, ByVal Seg As ExchSegment)
        Try
            Dim oClntPosn As ClientPosnRequest = New ClientPosnRequest
            Dim objFileIO As clsFileIO = New clsFileIO
            oClntPosn = Bytes2Struct(Bytes2Process, oClntPosn.GetType)
            Dim oDataTable As DataTable = New DataTable
            oDataTable = g_oBusLogic.GetOnlineMonitor_NSEComm(oClntPosn, Seg)
            If Not IsNothing(oDataTable) AndAlso oDataTable.Rows.Count >= 1 Then
                SendDt2Client(SocketID, oDataTable, Msgcd)
            Else
                SendErrorMsg(SocketID, "No Data", Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' This is the BSE commodity variant of ProcessOnlineMonitor, with the same Nothing and empty
    ''' handling.
    ''' </summary>
    Public Sub ProcessOnlineMonitor_BSEComm(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes, ByVal Seg As ExchSegment)
        Try
            Dim oClntPosn As ClientPosnRequest = New ClientPosnRequest
            Dim objFileIO As clsFileIO = New clsFileIO
            oClntPosn = Bytes2Struct(Bytes2Process, oClntPosn.GetType)
            Dim oDataTable As DataTable = New DataTable
            oDataTable = g_oBusLogic.GetOnlineMonitor_BSEComm(oClntPosn, Seg)
            If Not IsNothing(oDataTable) AndAlso oDataTable.Rows.Count >= 1 Then
                SendDt2Client(SocketID, oDataTable, Msgcd)
            Else
                SendErrorMsg(SocketID, "No Data", Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the OI TMOIV table for the given Seg. A Nothing or empty result is answered with "No
    ''' Data".
    ''' </summary>
    Public Sub ProcessOmmOITMOIV(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes, ByVal Seg As ExchSegment)
        Try
            Dim oClntPosn As ClientPosnRequest = New ClientPosnRequest
            Dim objFileIO As clsFileIO = New clsFileIO
            oClntPosn = Bytes2Struct(Bytes2Process, oClntPosn.GetType)
            Dim oDataTable As DataTable = New DataTable
            oDataTable = g_oBusLogic.GetOmmOITMOIV(oClntPosn, Seg)
            If Not IsNothing(oDataTable) AndAlso oDataTable.Rows.Count >= 1 Then
                SendDt2Client(SocketID, oDataTable, Msgcd)
            Else
                SendErrorMsg(SocketID, "No Data", Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub ProcessOmmOITMOIV_NSEComm(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes, ByVal Seg As ExchSegment)

        Try
            Dim oClntPosn As ClientPosnRequest = New ClientPosnRequest
            Dim objFileIO As clsFileIO = New clsFileIO
            oClntPosn = Bytes2Struct(Bytes2Process, oClntPosn.GetType)
            Dim oDataTable As DataTable = New DataTable
            oDataTable = g_oBusLogic.GetOmmOITMOIV_NSEComm(oClntPosn, Seg)
            ' Unlike ProcessOmmOITMOIV, this handler has no IsNothing guard. A Nothing table
            ' throws here, and the client gets no reply.
            If oDataTable.Rows.Count >= 1 Then
                SendDt2Client(SocketID, oDataTable, Msgcd)
            Else
                SendErrorMsg(SocketID, "No Data", Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Public Sub ProcessOmmOITMOIV_BSEComm(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes, ByVal Seg As ExchSegment)

        Try
            Dim oClntPosn As ClientPosnRequest = New ClientPosnRequest
            Dim objFileIO As clsFileIO = New clsFileIO
            oClntPosn = Bytes2Struct(Bytes2Process, oClntPosn.GetType)
            Dim oDataTable As DataTable = New DataTable
            oDataTable = g_oBusLogic.GetOmmOITMOIV_BSEComm(oClntPosn, Seg)
            ' There is no IsNothing guard here either, so a Nothing table from
            ' GetOmmOITMOIV_BSEComm ends in ErrorLog with no reply.
            If oDataTable.Rows.Count >= 1 Then
                SendDt2Client(SocketID, oDataTable, Msgcd)
            Else
                SendErrorMsg(SocketID, "No Data", Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns client-wise OI for Seg. This is the only handler in the file whose empty reply also
    ''' carries a segment.
    ''' </summary>
    Public Sub ProcessOmmOIClientWise(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes, ByVal Seg As ExchSegment)
        Try
            Dim oClntPosn As ClientPosnRequest = New ClientPosnRequest
            Dim objFileIO As clsFileIO = New clsFileIO
            oClntPosn = Bytes2Struct(Bytes2Process, oClntPosn.GetType)
            Dim oDataTable As DataTable = New DataTable
            oDataTable = g_oBusLogic.GetOmmOIClientWise(oClntPosn, Seg)
            If Not IsNothing(oDataTable) AndAlso oDataTable.Rows.Count >= 1 Then
                SendDt2Client(SocketID, oDataTable, Msgcd)
            Else
                ' The segment sent with the error comes from the deserialized request
                ' (oClntPosn.Seg), not from the Seg parameter used for the query.
                SendErrorMsg(SocketID, "No Data", Msgcd, oClntPosn.Seg)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends whatever GetOmmOIClientWise_NSEComm returns, with no Nothing or row check. Any "No
    ''' Data" case is left to SendDt2Client or to the client.
    ''' </summary>
    Public Sub ProcessOmmOIClientWise_NSEComm(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes, ByVal Seg As ExchSegment)
        Try
            Dim oClntPosn As ClientPosnRequest = New ClientPosnRequest
            Dim objFileIO As clsFileIO = New clsFileIO
            oClntPosn = Bytes2Struct(Bytes2Process, oClntPosn.GetType)
            Dim oDataTable As DataTable = New DataTable
            oDataTable = g_oBusLogic.GetOmmOIClientWise_NSEComm(oClntPosn, Seg)
            SendDt2Client(SocketID, oDataTable, Msgcd)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the BSE commodity client-wise table unconditionally, in the same way as the NSE
    ''' commodity variant.
    ''' </summary>
    Public Sub ProcessOmmOIClientWise_BSEComm(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes, ByVal Seg As ExchSegment)
        Try
            Dim oClntPosn As ClientPosnRequest = New ClientPosnRequest
            Dim objFileIO As clsFileIO = New clsFileIO
            oClntPosn = Bytes2Struct(Bytes2Process, oClntPosn.GetType)
            Dim oDataTable As DataTable = New DataTable
            oDataTable = g_oBusLogic.GetOmmOIClientWise_BSEComm(oClntPosn, Seg)
            SendDt2Client(SocketID, oDataTable, Msgcd)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The request is deserialized as ClientDataNEW rather than ClientPosnRequest, so the sender
    ''' must use that layout.
    ''' </summary>
    Public Sub ProcessCommodityPosnReq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim oClntPosn As ClientDataNEW = New ClientDataNEW
            Dim objFileIO As clsFileIO = New clsFileIO
            oClntPosn = Bytes2Struct(Bytes2Process, oClntPosn.GetType)
            Dim oDataTable As DataTable = New DataTable
            oDataTable = g_oBusLogic.GetCommPosnReq(oClntPosn)
            ' There is no Nothing guard, so a Nothing table from GetCommPosnReq is only logged.
            If oDataTable.Rows.Count >= 1 Then
                SendDt2Client(SocketID, oDataTable, Msgcd)
            Else
                ' The error reply carries the Segment field from the request, so the client can
                ' match it to the segment it asked for.
                SendErrorMsg(SocketID, "No Data", Msgcd, oClntPosn.Segment)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

End Module
