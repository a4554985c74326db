' Serves three tabular risk reports and two compressed detail downloads to one client socket, each
' starting from a ClientPosnRequest decoded from the raw request bytes. The three report handlers
' take a DataTable from g_oBusLogic, copy each row into a 50-slot stJMRiskReportDataResponse and
' send one packet per 50 rows. Pktcount falls with each packet and is 0 on the final one, so the
' client can tell when the report is complete. The two detail handlers compress the DataTable and
' stream it as FileData chunks of 10000 bytes, with DownloadComplete set on the last chunk. Every
' handler reports a failure through SendErrorMsg using the caller's MsgCd.
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary
Imports ClassLibrary.mdlStructure
Imports ClassLibrary.mdlCommon

Partial Public Module mdlReq_MoreReports

    ''' <summary>
    ''' Sends the report for the requesting login in packets of up to 50 rows. Only LoginID from the
    ''' request is used.
    ''' </summary>
    Public Sub ProcessJMRiskReport(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim stPosn As New ClientPosnRequest
            Dim Response As New FuncResponse

            ' The request bytes are laid over a ClientPosnRequest, so the client must send that
            ' exact structure layout.
            stPosn = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, stPosn.GetType)
            Response = g_oBusLogic.GetJMRiskReport(stPosn.LoginID)

            Dim MyDT1 As New DataTable
            If Response.bStatus = True Then
                Dim MyDt As New DataTable

                ' On success oRetObject is used as a DataTable. Its rows become the report body.
                MyDt = Response.oRetObject

                Dim stJMRiskResponse As New stJMRiskReportDataResponse
                ' Indices 0 to 49 give 50 row slots per packet, which matches the divisor and
                ' modulus of 50 used below.
                ReDim stJMRiskResponse.stJMRiskData(49)

                ' Pktcount starts at the number of packets needed. For 120 rows that is
                ' Ceiling(2.4) = 3. It is reduced before each send, so the packets carry 2, 1 and
                ' then 0.
                stJMRiskResponse.Pktcount = Math.Ceiling(MyDt.Rows.Count / 50)
                Dim SeqNo As Integer
                Dim Modulo As Integer
                For SeqNo = 0 To MyDt.Rows.Count - 1
                    ' Row 0 goes into slot 0 and row 49 into slot 49. Row 50 wraps back to slot 0
                    ' of a fresh array.
                    Modulo = SeqNo Mod 50
                    ' Each column is copied only if the table has it. A missing column leaves the
                    ' slot's field at its default.
                    If (MyDt.Columns.IndexOf("ClientCode") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).ClientCode = MyDt.Rows(SeqNo)("ClientCode")
                    If (MyDt.Columns.IndexOf("ClientName") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).ClientName = MyDt.Rows(SeqNo)("ClientName")
                    If (MyDt.Columns.IndexOf("Branch") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).Branch = MyDt.Rows(SeqNo)("Branch")
                    If (MyDt.Columns.IndexOf("RMName") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).RMName = MyDt.Rows(SeqNo)("RMName")
                    If (MyDt.Columns.IndexOf("Product/Category") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).ProCat = MyDt.Rows(SeqNo)("Product/Category")
                    If (MyDt.Columns.IndexOf("RMSCategory") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).RMSCategory = MyDt.Rows(SeqNo)("RMSCategory")
                    ' Numeric columns go through CDbl and are multiplied by 100, so 12.34 is sent
                    ' as 1234. A DBNull in any of these columns makes CDbl throw, and the request
                    ' ends in the Catch below.
                    If (MyDt.Columns.IndexOf("GROSSNewPerc") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).GROSSNewPerc = CDbl(MyDt.Rows(SeqNo)("GROSSNewPerc")) * 100
                    If (MyDt.Columns.IndexOf("VarNewPerc") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).VarNewPerc = CDbl(MyDt.Rows(SeqNo)("VarNewPerc")) * 100
                    If (MyDt.Columns.IndexOf("MTMPerc") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).MTMPerc = CDbl(MyDt.Rows(SeqNo)("MTMPerc")) * 100
                    If (MyDt.Columns.IndexOf("SPANErosion") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).SPANErosion = CDbl(MyDt.Rows(SeqNo)("SPANErosion")) * 100
                    If (MyDt.Columns.IndexOf("BookedPL") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).BookedPL = CDbl(MyDt.Rows(SeqNo)("BookedPL")) * 100
                    If (MyDt.Columns.IndexOf("NETPREMIUM") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).NETPREMIUM = CDbl(MyDt.Rows(SeqNo)("NETPREMIUM")) * 100
                    If (MyDt.Columns.IndexOf("NOV") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).NOV = CDbl(MyDt.Rows(SeqNo)("NOV")) * 100
                    If (MyDt.Columns.IndexOf("TDayShortSell") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).TDayShortSell = CDbl(MyDt.Rows(SeqNo)("TDayShortSell")) * 100
                    If (MyDt.Columns.IndexOf("NetBuySell") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).NetBuySell = CDbl(MyDt.Rows(SeqNo)("NetBuySell")) * 100
                    If (MyDt.Columns.IndexOf("INTRADAY") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).INTRADAY = CDbl(MyDt.Rows(SeqNo)("INTRADAY")) * 100
                    If (MyDt.Columns.IndexOf("SPAN") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).SPAN = CDbl(MyDt.Rows(SeqNo)("SPAN")) * 100
                    If (MyDt.Columns.IndexOf("Exposure") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).Exposure = CDbl(MyDt.Rows(SeqNo)("Exposure")) * 100
                    If (MyDt.Columns.IndexOf("Ledger") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).Ledger = CDbl(MyDt.Rows(SeqNo)("Ledger")) * 100
                    If (MyDt.Columns.IndexOf("MTFLEDGER") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).MTFLEDGER = CDbl(MyDt.Rows(SeqNo)("MTFLEDGER")) * 100
                    If (MyDt.Columns.IndexOf("PAYIN") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).PAYIN = CDbl(MyDt.Rows(SeqNo)("PAYIN")) * 100
                    If (MyDt.Columns.IndexOf("GROSS") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).GROSS = CDbl(MyDt.Rows(SeqNo)("GROSS")) * 100
                    If (MyDt.Columns.IndexOf("NETVAR") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).NETVAR = CDbl(MyDt.Rows(SeqNo)("NETVAR")) * 100
                    If (MyDt.Columns.IndexOf("NETJM") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).NETJM = CDbl(MyDt.Rows(SeqNo)("NETJM")) * 100
                    If (MyDt.Columns.IndexOf("GROSS_Available") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).GROSS_Available = CDbl(MyDt.Rows(SeqNo)("GROSS_Available")) * 100
                    If (MyDt.Columns.IndexOf("VAR_Available") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).VAR_Available = CDbl(MyDt.Rows(SeqNo)("VAR_Available")) * 100
                    If (MyDt.Columns.IndexOf("JM_Available") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).JM_Available = CDbl(MyDt.Rows(SeqNo)("JM_Available")) * 100
                    If (MyDt.Columns.IndexOf("JMA") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).JMA = CDbl(MyDt.Rows(SeqNo)("JMA")) * 100
                    If (MyDt.Columns.IndexOf("GROUP1") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).GROUP1 = CDbl(MyDt.Rows(SeqNo)("GROUP1")) * 100
                    If (MyDt.Columns.IndexOf("OTHERS") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).OTHERS = CDbl(MyDt.Rows(SeqNo)("OTHERS")) * 100
                    If (MyDt.Columns.IndexOf("GROSSPerc") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).GROSSPerc = CDbl(MyDt.Rows(SeqNo)("GROSSPerc")) * 100
                    If (MyDt.Columns.IndexOf("VARPerc") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).VARPerc = CDbl(MyDt.Rows(SeqNo)("VARPerc")) * 100
                    If (MyDt.Columns.IndexOf("JMPerc") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).JMPerc = CDbl(MyDt.Rows(SeqNo)("JMPerc")) * 100
                    If (MyDt.Columns.IndexOf("MTMLosses") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).MTMLosses = CDbl(MyDt.Rows(SeqNo)("MTMLosses")) * 100
                    If (MyDt.Columns.IndexOf("SPANShortfall") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).SpanShortfall = CDbl(MyDt.Rows(SeqNo)("SPANShortfall")) * 100
                    If (MyDt.Columns.IndexOf("Unclearedchques") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).Unclearedchques = CDbl(MyDt.Rows(SeqNo)("Unclearedchques")) * 100
                    ' Text columns such as remarks and colour are copied as they are, without
                    ' scaling.
                    If (MyDt.Columns.IndexOf("ClientRemarks") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).ClientRemarks = MyDt.Rows(SeqNo)("ClientRemarks")
                    If (MyDt.Columns.IndexOf("Color") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).Color = MyDt.Rows(SeqNo)("Color")


                    ' True after slot 49 is filled, which means a full packet of 50 rows is ready.
                    If (SeqNo + 1) Mod 50 = 0 Then
                        ' If the full packet is also the last row, it is left for the final send
                        ' so it goes out with Pktcount 0. For exactly 100 rows, Pktcount goes 2, 1
                        ' (sent), then 0 (sent).
                        If SeqNo = MyDt.Rows.Count - 1 Then Continue For
                        ' Pktcount now holds how many packets will follow this one.
                        stJMRiskResponse.Pktcount = stJMRiskResponse.Pktcount - 1
                        SendData2Clients(stJMRiskResponse, MessageCodes.JMRiskReport, SocketID)
                        ' A fresh array clears the slots, so a shorter final packet doesn't repeat
                        ' rows from the one before. Unused trailing slots keep their default
                        ' values.
                        ReDim stJMRiskResponse.stJMRiskData(49)
                    End If
                Next SeqNo

                ' The last packet always goes out with Pktcount 0. With zero rows this is the only
                ' packet, and all its slots are empty.
                stJMRiskResponse.Pktcount = 0
                SendData2Clients(stJMRiskResponse, MessageCodes.JMRiskReport, SocketID)
            Else
                ' Business-logic failures send its own message back, tagged with the incoming
                ' MsgCd and not with the report's data code.
                SendErrorMsg(SocketID, Response.Msg, MsgCd)
            End If

        Catch ex As Exception
            ' Packets already sent stay sent, so after a mid-report exception the client gets part
            ' of the report followed by this error.
            ErrorLog(ex)
            Dim strError As String = ""
            SendErrorMsg(SocketID, "Unable to Process PELTEFEN Risk Report Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Applies the same 50-row packet and Pktcount scheme to the global surveillance data. It
    ''' reuses the stJMRiskReportDataResponse structure but fills a different set of its fields.
    ''' </summary>
    Public Sub ProcessGlobalServRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim stPosn As New ClientPosnRequest
            Dim Response As New FuncResponse

            stPosn = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, stPosn.GetType)
            Response = g_oBusLogic.GetGlobalSurvData(stPosn.LoginID)

            Dim MyDT1 As New DataTable
            If Response.bStatus = True Then
                Dim MyDt As New DataTable

                MyDt = Response.oRetObject

                Dim stJMRiskResponse As New stJMRiskReportDataResponse
                ReDim stJMRiskResponse.stJMRiskData(49)

                stJMRiskResponse.Pktcount = Math.Ceiling(MyDt.Rows.Count / 50)
                Dim SeqNo As Integer
                Dim Modulo As Integer
                For SeqNo = 0 To MyDt.Rows.Count - 1
                    Modulo = SeqNo Mod 50
                    If (MyDt.Columns.IndexOf("ISIN") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).ISIN = MyDt.Rows(SeqNo)("ISIN")
                    If (MyDt.Columns.IndexOf("ScripName") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).ScripName = MyDt.Rows(SeqNo)("ScripName")
                    ' Client count and member concentration are copied unscaled. The other numeric
                    ' columns here are multiplied by 100.
                    If (MyDt.Columns.IndexOf("NoOfClients") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).NoofClients = MyDt.Rows(SeqNo)("NoOfClients")
                    If (MyDt.Columns.IndexOf("Qty_Lacs") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).Qty_Lacs = CDbl(MyDt.Rows(SeqNo)("Qty_Lacs")) * 100
                    If (MyDt.Columns.IndexOf("StockVal_Cr") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).Stockval_CR = CDbl(MyDt.Rows(SeqNo)("StockVal_Cr")) * 100
                    If (MyDt.Columns.IndexOf("ScripConcentration_Member") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).ScripConcent_Mem = MyDt.Rows(SeqNo)("ScripConcentration_Member")
                    If (MyDt.Columns.IndexOf("Concentration@Client_Top5_CR") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).ConcentClient_Top5CR = CDbl(MyDt.Rows(SeqNo)("Concentration@Client_Top5_CR")) * 100
                    If (MyDt.Columns.IndexOf("ScripConcentration_Top5") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).Scripconcent_Top5 = CDbl(MyDt.Rows(SeqNo)("ScripConcentration_Top5")) * 100
                    If (MyDt.Columns.IndexOf("Concentration@Client_Top5") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).ConcentClient_Top5 = CDbl(MyDt.Rows(SeqNo)("Concentration@Client_Top5")) * 100
                    ' The table's BranchId column goes into the structure's Branch field.
                    If (MyDt.Columns.IndexOf("BranchId") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).Branch = MyDt.Rows(SeqNo)("BranchId")
                    If (MyDt.Columns.IndexOf("ClientsInBranch") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).ClientInBranch = CDbl(MyDt.Rows(SeqNo)("ClientsInBranch")) * 100
                    If (MyDt.Columns.IndexOf("OSDebit_1Lac") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).OSDebit_1Lac = CDbl(MyDt.Rows(SeqNo)("OSDebit_1Lac")) * 100


                    If (SeqNo + 1) Mod 50 = 0 Then
                        If SeqNo = MyDt.Rows.Count - 1 Then Continue For
                        stJMRiskResponse.Pktcount = stJMRiskResponse.Pktcount - 1
                        ' Data packets carry MessageCodes.GlobalServ whatever MsgCd was received.
                        SendData2Clients(stJMRiskResponse, MessageCodes.GlobalServ, SocketID)
                        ReDim stJMRiskResponse.stJMRiskData(49)
                    End If
                Next SeqNo

                stJMRiskResponse.Pktcount = 0
                SendData2Clients(stJMRiskResponse, MessageCodes.GlobalServ, SocketID)
            Else
                SendErrorMsg(SocketID, Response.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process Global surveillance Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same packet scheme as the handlers above, with only ClientCode and Value copied per
    ''' row, both unscaled.
    ''' </summary>
    Public Sub ProcessMeltelorRMSReport(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim stPosn As New ClientPosnRequest
            Dim Response As New FuncResponse

            stPosn = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, stPosn.GetType)
            Response = g_oBusLogic.GetMeltelorRMSData(stPosn.LoginID)

            Dim MyDT1 As New DataTable
            If Response.bStatus = True Then
                Dim MyDt As New DataTable

                MyDt = Response.oRetObject

                Dim stJMRiskResponse As New stJMRiskReportDataResponse
                ReDim stJMRiskResponse.stJMRiskData(49)

                stJMRiskResponse.Pktcount = Math.Ceiling(MyDt.Rows.Count / 50)
                Dim SeqNo As Integer
                Dim Modulo As Integer
                For SeqNo = 0 To MyDt.Rows.Count - 1
                    Modulo = SeqNo Mod 50
                    If (MyDt.Columns.IndexOf("ClientCode") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).ClientCode = MyDt.Rows(SeqNo)("ClientCode")
                    If (MyDt.Columns.IndexOf("Value") <> -1) Then stJMRiskResponse.stJMRiskData(Modulo).Value = MyDt.Rows(SeqNo)("Value")

                    If (SeqNo + 1) Mod 50 = 0 Then
                        If SeqNo = MyDt.Rows.Count - 1 Then Continue For
                        stJMRiskResponse.Pktcount = stJMRiskResponse.Pktcount - 1
                        SendData2Clients(stJMRiskResponse, MessageCodes.MeltelorRMSReport, SocketID)
                        ReDim stJMRiskResponse.stJMRiskData(49)
                    End If
                Next SeqNo

                stJMRiskResponse.Pktcount = 0
                SendData2Clients(stJMRiskResponse, MessageCodes.MeltelorRMSReport, SocketID)
            Else
                SendErrorMsg(SocketID, Response.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process Meltelor RMS Report Request", MsgCd)
        End Try

    End Sub
    ''' <summary>
    ''' Streams the details table as a compressed byte stream in 10000-byte FileData chunks. The
    ''' client rebuilds the stream using SeqNo and NoOfBytes.
    ''' </summary>
    Public Sub ProcessMeltelorRMSDetails(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim stPosn As New ClientPosnRequest
            Dim clsFileIO As New clsFileIO

            stPosn = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, stPosn.GetType)

            Dim MyDT1 As New DataTable
            ' The whole request structure is passed on, and the table comes back directly with no
            ' status check. Any failure here surfaces only as an exception.
            MyDT1 = g_oBusLogic.GetMeltelorRMSDetails(stPosn)

            Dim FileBytes() As Byte
            ' The table is compressed first, so FileSize and every byte count below refer to
            ' compressed bytes.
            FileBytes = clsFileIO.CompressDataTable(MyDT1)
            Dim lngFileSize As Long
            lngFileSize = FileBytes.Length

            ' The array has FileSize \ 9999 + 1 elements, which is enough for chunks of 10000. For
            ' 25000 bytes, 25000 \ 9999 = 2 gives three elements, and three chunks are needed. If
            ' the compressed data is empty, the loop never runs and nothing is sent.
            Dim SendData(lngFileSize \ 9999) As ClientServer.mdlCustom.FileData
            Dim SeqNo As Integer
            Dim lngBytesSent As Long

            Do While lngBytesSent < lngFileSize
                ' Declared inside the loop, so each pass gets a new zeroed buffer. Each SendData
                ' element keeps its own content.
                Dim FileContent(9999) As Byte

                ' Copies from index 0 of whatever is left in FileBytes, taking at most one
                ' buffer's worth.
                Array.Copy(FileBytes, FileContent, Math.Min(FileContent.Length, FileBytes.Length))

                ' The last chunk's buffer is still 10000 bytes long with zero padding. NoOfBytes
                ' tells the receiver how many of those bytes are real.
                SendData(SeqNo).NoOfBytes = Math.Min(FileContent.Length, FileBytes.Length)
                lngBytesSent = lngBytesSent + SendData(SeqNo).NoOfBytes
                SendData(SeqNo).SeqNo = SeqNo
                SendData(SeqNo).FileSize = lngFileSize
                SendData(SeqNo).FileName = "Meltelor RMS"
                SendData(SeqNo).FileContent = FileContent
                ' For 25000 bytes the running totals are 10000, 20000 and 25000, so only the third
                ' chunk, holding 5000 bytes, is marked complete. That is also when the loop
                ' condition fails.
                SendData(SeqNo).DownloadComplete = (lngBytesSent = lngFileSize)

                ' Because each pass copies from index 0, the loop moves forward only through this
                ' step, which drops the bytes just sent. On the last chunk nothing is dropped, and
                ' the loop ends on the byte count instead.
                If FileBytes.Length > FileContent.Length Then FileBytes = ClientServer.mdlCommon.ChopOff(FileBytes, FileContent.Length)

                ' Each chunk is sent as soon as it is built rather than after the whole array is
                ' filled.
                SendData2Clients(SendData(SeqNo), MessageCodes.MeltelorRMSDetails, SocketID)
                SeqNo = SeqNo + 1
            Loop

        Catch ex As Exception
            ' Chunks already sent are not withdrawn. The error follows them on the same socket.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process Meltelor RMS Details Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Same chunking as ProcessMeltelorRMSDetails, under code 19343.
    ''' </summary>
    Public Sub ProcessGlobalServDetailsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim stPosn As New ClientPosnRequest
            Dim clsFileIO As New clsFileIO

            stPosn = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, stPosn.GetType)

            Dim MyDT1 As New DataTable
            ' Apart from this data source, the label and the message code, the steps match the
            ' Meltelor details handler.
            MyDT1 = g_oBusLogic.GetGlobalSurvDetails(stPosn)

            Dim FileBytes() As Byte
            FileBytes = clsFileIO.CompressDataTable(MyDT1)
            Dim lngFileSize As Long
            lngFileSize = FileBytes.Length

            Dim SendData(lngFileSize \ 9999) As ClientServer.mdlCustom.FileData
            Dim SeqNo As Integer
            Dim lngBytesSent As Long

            Do While lngBytesSent < lngFileSize
                Dim FileContent(9999) As Byte

                Array.Copy(FileBytes, FileContent, Math.Min(FileContent.Length, FileBytes.Length))

                SendData(SeqNo).NoOfBytes = Math.Min(FileContent.Length, FileBytes.Length)
                lngBytesSent = lngBytesSent + SendData(SeqNo).NoOfBytes
                SendData(SeqNo).SeqNo = SeqNo
                SendData(SeqNo).FileSize = lngFileSize
                ' This label is sent in every chunk of the global surveillance download.
                SendData(SeqNo).FileName = "MyDt1"
                SendData(SeqNo).FileContent = FileContent
                SendData(SeqNo).DownloadComplete = (lngBytesSent = lngFileSize)

                If FileBytes.Length > FileContent.Length Then FileBytes = ClientServer.mdlCommon.ChopOff(FileBytes, FileContent.Length)

                ' Every chunk carries MessageCodes.GlobalServDetails. The incoming MsgCd is used
                ' only for errors.
                SendData2Clients(SendData(SeqNo), MessageCodes.GlobalServDetails, SocketID)
                SeqNo = SeqNo + 1
            Loop

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process Global surveillance Details Request", MsgCd)
        End Try

    End Sub
End Module
