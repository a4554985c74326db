Option Strict Off
Option Explicit On

Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlCommon
Imports ClientServer.mdlCommon
Imports System.Management

Partial Module mdlReq_xHawkEye
    Public Sub ProcessPledgeHistoricalData(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim oClientPosnRequest As New ClientPosnRequest
            Dim dtPledgeHistoricalData As New DataTable
            Dim oFileIO As New ClassLibrary.clsFileIO
            Dim oStructure = CType(Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType), ClientPosnRequest)
            dtPledgeHistoricalData = g_oBusLogic.GetPledgeHistory(oStructure)
            If dtPledgeHistoricalData.Rows.Count >= 1 Then
                Dim CompressBytes() As Byte = oFileIO.CompressDataTable(dtPledgeHistoricalData)
                Dim orgfilesize As Long = CompressBytes.Length
                Dim arrFile(orgfilesize \ 9999) As ClientServer.mdlCustom.FileData
                Dim filecount As Integer = 0
                Dim TotalNoOfBytes As Long = 0
                Dim filebytes() As Byte
                While TotalNoOfBytes < orgfilesize
                    ReDim filebytes(9999)
                    Array.Copy(CompressBytes, filebytes, Math.Min(filebytes.Length, CompressBytes.Length))
                    arrFile(filecount).NoOfBytes = Math.Min(filebytes.Length, CompressBytes.Length)
                    TotalNoOfBytes += arrFile(filecount).NoOfBytes
                    arrFile(filecount).SeqNo = filecount
                    arrFile(filecount).FileSize = orgfilesize
                    arrFile(filecount).FileName = "MyDt1"
                    arrFile(filecount).FileContent = filebytes
                    arrFile(filecount).DownloadComplete = TotalNoOfBytes = orgfilesize

                    If CompressBytes.Length > filebytes.Length Then
                        CompressBytes = ChopOff(CompressBytes, filebytes.Length)
                    End If
                    SendData2Clients(arrFile(filecount), MessageCodes.CmpresssStru, SocketID)
                    filecount += 1
                End While
            Else
                SendErrorMsg(SocketID, "No Data", Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Public Sub ProcessPledgeHistDates(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim oClientPosnRequest As New ClientPosnRequest
            Dim dtPledgeHistoricalData As New DataTable
            Dim oFileIO As New ClassLibrary.clsFileIO
            Dim oStructure = CType(Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType), ClientPosnRequest)
            dtPledgeHistoricalData = g_oBusLogic.GetPledgeHistDates(oStructure)
            If dtPledgeHistoricalData.Rows.Count >= 1 Then
                Dim CompressBytes() As Byte = oFileIO.CompressDataTable(dtPledgeHistoricalData)
                Dim orgfilesize As Long = CompressBytes.Length
                Dim arrFile(orgfilesize \ 9999) As ClientServer.mdlCustom.FileData
                Dim filecount As Integer = 0
                Dim TotalNoOfBytes As Long = 0
                Dim filebytes() As Byte
                While TotalNoOfBytes < orgfilesize
                    ReDim filebytes(9999)
                    Array.Copy(CompressBytes, filebytes, Math.Min(filebytes.Length, CompressBytes.Length))
                    arrFile(filecount).NoOfBytes = Math.Min(filebytes.Length, CompressBytes.Length)
                    TotalNoOfBytes += arrFile(filecount).NoOfBytes
                    arrFile(filecount).SeqNo = filecount
                    arrFile(filecount).FileSize = orgfilesize
                    arrFile(filecount).FileName = "MyDt1"
                    arrFile(filecount).FileContent = filebytes
                    arrFile(filecount).DownloadComplete = TotalNoOfBytes = orgfilesize

                    If CompressBytes.Length > filebytes.Length Then
                        CompressBytes = ChopOff(CompressBytes, filebytes.Length)
                    End If
                    SendData2Clients(arrFile(filecount), MessageCodes.MTFTOExp, SocketID)
                    filecount += 1
                End While
            Else
                SendErrorMsg(SocketID, "No Data", Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


    Public Sub ProcessOnlineRiskMonitorDetailsrequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim oReq As New JmPosnRequest
            Dim dtTable As New DataTable
            Dim oFileIO As New ClassLibrary.clsFileIO
            Dim oStructure = CType(Bytes2Struct(Bytes2Process, oReq.GetType), JmPosnRequest)
            Dim ErrCode As Integer = 0
            Dim oGroup = g_oBusLogic.GetOnlineRiskMonitorDetails(oStructure)
            If oGroup.bStatus Then
                Dim oClientData = DirectCast(oGroup.oRetObject, stClientDetails)
                Dim Status As Boolean = False
                Dim stresponse As New stClientPositionResponse
                Dim pktCount As Int32 = Math.Ceiling(oClientData.dtClientData.Rows.Count / 30)
                stresponse.Pktcount = pktCount
                ReDim stresponse.stClientPosnRespData(29)
                Dim dt As DataTable = oClientData.dtClientData
                Dim rowCount As Integer = 0
                For i As Integer = 0 To dt.Rows.Count - 1
                    If rowCount = 29 Then
                        Status = False
                        pktCount = pktCount - 1
                        stresponse.Pktcount = pktCount
                        Call ConvertDtSttoStru1(stresponse, dt.Rows(i), rowCount, False)
                        SendData2Clients(stresponse, MessageCodes.OnlineDataResp, SocketID)
                        ReDim stresponse.stClientPosnRespData(29)
                        rowCount = 0
                    Else
                        Status = True
                        Call ConvertDtSttoStru1(stresponse, dt.Rows(i), rowCount, False)
                        rowCount = rowCount + 1
                    End If
                Next
                If Status = True Then
                    pktCount = pktCount - 1
                    stresponse.Pktcount = pktCount
                    SendData2Clients(stresponse, MessageCodes.OnlineDataResp, SocketID)
                ElseIf dt.Rows.Count = 0 Then
                    SendErrorMsg(SocketID, oGroup.Msg, Msgcd)
                End If
            Else
                SendErrorMsg(SocketID, oGroup.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

End Module
