' Serves several report requests from clients. Each handler turns the received bytes into a
' request structure, asks g_oBusLogic for the data and sends the result back on the same socket.
' The two debit-trading handlers compress a DataTable and stream it in numbered 10000-byte chunks,
' and security margin hands a whole DataTable to SendDt2Client. The physical-delivery handlers
' send fixed-size row arrays with a packet counter that counts down on each packet.
' ProcessBytesResPhysicalDelivery routes the two physical-delivery codes to their handlers, and
' any failure is logged and reported to the requesting socket.
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.clsCommonFunctions
Imports ClassLibrary.mdlConstants
Imports ClassLibrary.mdlStructure
Imports ClientServer.mdlCommon
Partial Public Module mdlReq_MoreReports

    ''' <summary>
    ''' Compresses the debit client trading table and sends it as FileData chunks under
    ''' REQ_DEBIT_CLIENT_TRADING_REPORT_RES. SeqNo, FileSize and DownloadComplete let the client put
    ''' the chunks back together, and the error reply goes out under the incoming MsgCd.
    ''' </summary>
    Public Sub ProcessDebitClientTrading(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim objCPR As New ClientPosnRequest
            Dim objFileIo As New ClassLibrary.clsFileIO
            ' objCPR is created only to supply the structure type that Bytes2Struct decodes into.
            Dim objCPRRes As ClientPosnRequest = Bytes2Struct(Bytes2Process, objCPR.GetType)
            Dim dtData As New DataTable
            dtData = g_oBusLogic.GetProcessDebitClientTrading(objCPRRes)
            Dim bytData() As Byte = objFileIo.CompressDataTable(dtData)
            Dim lngFileSize As Long = bytData.Length
            ' The array has lngFileSize \ 9999 + 1 slots. For 25000 bytes that gives 3 slots,
            ' matching the chunks of 10000, 10000 and 5000 bytes.
            Dim objFileData() As ClientServer.mdlCustom.FileData = New ClientServer.mdlCustom.FileData(CInt(lngFileSize \ 9999)) {}
            Dim intSeq As Integer = 0
            Dim lngSent As Long = 0
            ' If the compressed length is zero, the loop never runs and no chunk is sent.
            Do While lngSent < lngFileSize
                ' bytChunk(9999) holds 10000 bytes. A new buffer on each pass keeps every
                ' FileData's content separate, and the last chunk's unused tail stays zero, so
                ' NoOfBytes gives its real length.
                Dim bytChunk(9999) As Byte
                ' Each pass copies from the start of bytData. Progress therefore relies on ChopOff
                ' returning the bytes that follow the chunk just sent.
                Array.Copy(bytData, bytChunk, Math.Min(bytChunk.Length, bytData.Length))
                objFileData(intSeq).NoOfBytes = CShort(Math.Min(bytChunk.Length, bytData.Length))
                lngSent = lngSent + objFileData(intSeq).NoOfBytes
                objFileData(intSeq).SeqNo = intSeq
                objFileData(intSeq).FileSize = CInt(lngFileSize)
                objFileData(intSeq).FileName = "MyDt1"
                objFileData(intSeq).FileContent = bytChunk
                ' Set only on the chunk that brings lngSent up to lngFileSize, which is the last
                ' one.
                objFileData(intSeq).DownloadComplete = (lngSent = lngFileSize)
                ' This is skipped once the remainder fits in one chunk, because the loop ends
                ' after that chunk is sent.
                If bytData.Length > bytChunk.Length Then bytData = ChopOff(bytData, bytChunk.Length)
                SendData2Clients(objFileData(intSeq), MessageCodes.REQ_DEBIT_CLIENT_TRADING_REPORT_RES, SocketID)
                intSeq = intSeq + 1
            Loop
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process Debit Client Trading Report Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Works the same way as ProcessDebitClientTrading but uses the details query and replies with
    ''' REQ_DEBIT_CLIENT_TRADING_DETAILS_RES.
    ''' </summary>
    Public Sub ProcessDebitClientTradingDetails(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim objCPR As New ClientPosnRequest
            Dim objFileIo As New ClassLibrary.clsFileIO
            Dim objCPRRes As ClientPosnRequest = Bytes2Struct(Bytes2Process, objCPR.GetType)
            Dim dtData As New DataTable
            dtData = g_oBusLogic.GetProcessDebitClientTradingDetails(objCPRRes)
            Dim bytData() As Byte = objFileIo.CompressDataTable(dtData)
            Dim lngFileSize As Long = bytData.Length
            Dim objFileData() As ClientServer.mdlCustom.FileData = New ClientServer.mdlCustom.FileData(CInt(lngFileSize \ 9999)) {}
            Dim intSeq As Integer = 0
            Dim lngSent As Long = 0
            Do While lngSent < lngFileSize
                Dim bytChunk(9999) As Byte
                Array.Copy(bytData, bytChunk, Math.Min(bytChunk.Length, bytData.Length))
                objFileData(intSeq).NoOfBytes = CShort(Math.Min(bytChunk.Length, bytData.Length))
                lngSent = lngSent + objFileData(intSeq).NoOfBytes
                objFileData(intSeq).SeqNo = intSeq
                objFileData(intSeq).FileSize = CInt(lngFileSize)
                objFileData(intSeq).FileName = "MyDt1"
                objFileData(intSeq).FileContent = bytChunk
                objFileData(intSeq).DownloadComplete = (lngSent = lngFileSize)
                If bytData.Length > bytChunk.Length Then bytData = ChopOff(bytData, bytChunk.Length)
                SendData2Clients(objFileData(intSeq), MessageCodes.REQ_DEBIT_CLIENT_TRADING_DETAILS_RES, SocketID)
                intSeq = intSeq + 1
            Loop
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process Debit Client Trading Details Request", MsgCd)
        End Try
    End Sub

#Region "SecurityMargin"
    Public Sub ProcessSecurityMargin(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim objCPR As New ClientPosnRequest
            Dim objFileIO As New ClassLibrary.clsFileIO

            Dim objCPRRes As ClientPosnRequest = Bytes2Struct(Bytes2Process, objCPR.GetType)
            Dim DtPledge As New DataTable
            DtPledge = g_oBusLogic.GetSecurityMargin(objCPRRes)
            ' Unlike the debit handlers, the reply goes out under the incoming MsgCd and
            ' SendDt2Client does the serialising.
            SendDt2Client(SocketID, DtPledge, MsgCd)
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process Pledge Report New Request", MsgCd)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Returns False only for message codes outside the two listed. An exception leaves the result
    ''' True, and each handler catches its own errors anyway.
    ''' </summary>
    Private Function ProcessBytesResPhysicalDelivery(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes) As Boolean
        Dim blnResult As Boolean = True
        Try
            Select Case Msgcd

                Case MessageCodes.REQ_PHYSICAL_DELIVERY_RES
                    ProcessPhysicalDelivery(BytesRes, SocketID, Msgcd)

                Case MessageCodes.REQ_PHYSICAL_DELIVERY_DTLS_RES
                    ProcessPhysicalDeliveryDetails(BytesRes, SocketID, Msgcd)

                Case Else
                    blnResult = False

            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return blnResult
    End Function

    ''' <summary>
    ''' Sends the physical delivery rows in pages of 50 M2MSummary entries. PktCount falls by one on
    ''' each full page, and the final packet always carries 0.
    ''' </summary>
    Public Sub ProcessPhysicalDelivery(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim objReq As New ClientReq
            Dim objRes As FuncResponse
            Dim objTmpDt As DataTable
            Dim objRetRes As M2MSummaryRes

            Dim objClientReq As ClientReq = Bytes2Struct(Bytes2Process, objReq.GetType)
            objRes = g_oBusLogic.GetPhysicalDelivery(objClientReq)
            If (objRes.bStatus = True) Then
                objTmpDt = New DataTable
                objTmpDt = objRes.oRetObject
                objRetRes = New M2MSummaryRes
                Dim indx As Integer

                objRetRes.M2MCFSummary = New M2MSummary(49) {}
                ' With 120 rows this starts at 3. Pages go out with 2 (rows 0-49) and 1 (rows
                ' 50-99), then rows 100-119 follow in the final packet with 0. With zero rows, one
                ' empty packet with 0 is sent.
                objRetRes.PktCount = Math.Ceiling(objTmpDt.Rows.Count / 50)
                For i As Integer = 0 To objTmpDt.Rows.Count - 1
                    indx = i Mod 50

                    With objRetRes.M2MCFSummary(indx)
                        ' Columns are stored by position into M2MSummary fields whose names do not
                        ' describe them. The client must read each field by this same mapping.
                        .clientCode = objTmpDt.Rows(i).Item("ClientCode").ToString.Trim
                        .BranchCode = objTmpDt.Rows(i).Item("BranchCode").ToString.Trim
                        .BranchName = objTmpDt.Rows(i).Item("BranchName").ToString.Trim
                        .SymbolSeries = objTmpDt.Rows(i).Item("SymbolSeries").ToString.Trim
                        .Partner = objTmpDt.Rows(i).Item("Instrument").ToString.Trim
                        .Region = objTmpDt.Rows(i).Item("Strikeprice").ToString.Trim
                        ' CLng and CDbl throw on DBNull or non-numeric cells. That sends the whole
                        ' request to the Catch, and any pages already sent stay sent.
                        .BOD = CLng(objTmpDt.Rows(i).Item("Qty"))
                        .LastRate = CDbl(objTmpDt.Rows(i).Item("SettlementPrice")) * 100 'Rate in Granual
                        .NetHold = CLng(objTmpDt.Rows(i).Item("DeliveryQtyScripWise"))
                        .SPANHigh = CDbl(objTmpDt.Rows(i).Item("DeliveryValueScripWise")) * 100
                        .TotalFunds = CLng(objTmpDt.Rows(i).Item("DeliveryQtyClientWise"))
                        .SPANLow = CDbl(objTmpDt.Rows(i).Item("DeliveryValueClientWise")) * 100

                        .current = CDbl(objTmpDt.Rows(i).Item("Risk")) * 100
                        .Utilperc = CDbl(objTmpDt.Rows(i).Item("Risk1")) * 100
                        .Clientname = objTmpDt.Rows(i).Item("Remarks").ToString.Trim
                        .InitSMgn = CDbl(objTmpDt.Rows(i).Item("DeliveryMargin")) * 100

                        .FamilyCode = objTmpDt.Rows(i).Item("Product").ToString.Trim
                        .Risk = CLng(objTmpDt.Rows(i).Item("DeliveryQtyUnderlyingScripWise"))
                        .FNOPosn = CDbl(objTmpDt.Rows(i).Item("DeliveryValueUnderlyingScripWise")) * 100

                    End With
                    ' A full page that holds the last row is not sent here. It goes out as the
                    ' final packet with PktCount 0, so for 100 rows the counts are 1 then 0.
                    If ((i + 1) Mod 50 = 0) Then
                        If (i <> objTmpDt.Rows.Count - 1) Then
                            objRetRes.PktCount = objRetRes.PktCount - 1
                            SendData2Clients(objRetRes, MessageCodes.REQ_PHYSICAL_DELIVERY_RES, SocketID)
                            ' A fresh array stops rows from the previous page showing in the
                            ' unused slots of the next one.
                            objRetRes.M2MCFSummary = New M2MSummary(49) {}
                        End If
                    End If
                Next i
                objRetRes.PktCount = 0
                SendData2Clients(objRetRes, MessageCodes.REQ_PHYSICAL_DELIVERY_RES, SocketID)
            Else
                SendErrorMsg(SocketID, objRes.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to M2M FNO Summary Detail Request", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the client's physical delivery rows in packets of 30 stClientPosnData entries.
    ''' LedgerBalance is set once and repeats in every packet, because objMsg is reused.
    ''' </summary>
    Public Sub ProcessPhysicalDeliveryDetails(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        ' Declared outside Try, before the request is parsed.
        Dim objResult As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim objCPR As New ClientPosnRequest
            Dim objCPRRes As ClientPosnRequest = Bytes2Struct(Bytes2Process, objCPR.GetType)
            objResult = g_oBusLogic.PhysicalDeliveryDetails(objCPRRes.ClientCode.Trim, objCPRRes.LoginID.Trim) 'load from busniess global
            ' Logs the request to the grid before the result status is checked, so failed lookups
            ' are logged too.
            UpdateGrid(SocketID, "Cash Fno Posn Req For " & objCPRRes.ClientCode.Trim, "", "", "")
            Dim objDt As DataTable

            Dim Res As stClientDetails
            If (objResult.bStatus = True) Then
                Dim Snd As Boolean
                Dim objMsg As stClientPositionResponse
                Dim cntr As Integer

                Res = objResult.oRetObject

                Snd = False
                objMsg = New stClientPositionResponse
                ' Starts at the number of packets. Each send lowers it first, so the last packet
                ' carries 0 whenever the row count is not zero.
                cntr = Math.Ceiling(Res.dtClientData.Rows.Count / 30)
                objMsg.Pktcount = cntr
                objMsg.stClientPosnRespData = New stClientPosnData(29) {}
                objMsg.LedgerBalance = Res.LedgerBal
                objDt = Res.dtClientData
                Dim Indx As Integer = 0
                For i As Integer = 0 To objDt.Rows.Count - 1
                    ' Slot 29 is filled and the packet sent at once. With 60 rows, packets go out
                    ' at rows 29 and 59 with counts 1 and 0, and Snd stays False, so no trailing
                    ' packet follows.
                    If Indx = 29 Then
                        Snd = False
                        cntr = cntr - 1
                        objMsg.Pktcount = cntr
                        ConvertDtSttoStru(objMsg, objDt.Rows(i), Indx, False)
                        SendData2Clients(objMsg, MessageCodes.REQ_PHYSICAL_DELIVERY_DTLS_RES, SocketID)
                        objMsg.stClientPosnRespData = New stClientPosnData(29) {}
                        Indx = 0
                    Else
                        Snd = True
                        ConvertDtSttoStru(objMsg, objDt.Rows(i), Indx, False)
                        Indx = Indx + 1
                    End If
                Next
                ' Sends the partial last packet. With 70 rows, rows 60-69 sit in slots 0-9 and go
                ' out with count 0, and with zero rows nothing is sent.
                If Snd = True Then
                    cntr = cntr - 1
                    objMsg.Pktcount = cntr
                    SendData2Clients(objMsg, MessageCodes.REQ_PHYSICAL_DELIVERY_DTLS_RES, SocketID)
                End If
            Else
                ' On a failed lookup, the business layer's own message goes back under the
                ' incoming code.
                SendErrorMsg(SocketID, objResult.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process Physical Delivery Details Request", MsgCd)
        End Try
    End Sub

End Module
