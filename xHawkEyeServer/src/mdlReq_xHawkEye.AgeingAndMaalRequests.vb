Imports xHawkEyeStructures
Imports ClassLibrary
Imports ClientServer

Partial Module mdlReq_xHawkEye

    ''' <summary>
    ''' Gets the Combine Margin 2 Report data from DB and sends it to the client
    ''' </summary>
    ''' <param name="Bytes2Process">Contains the requested Exchange, Segment, Date from the client in BYTES format</param>
    ''' <param name="SocketID">SocketID of the client (to send back the data)</param>
    ''' <param name="MsgCd">Message Code of the request</param>
    ''' <remarks></remarks>
    Public Sub ProcessCombineMargin2Request(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            'Retrieve the Request Parameters from the client
            Dim objRequest As New ClientPosnRequest

            'Get the parameters from the Client request
            objRequest = Bytes2Struct(Bytes2Process, objRequest.GetType)

            'Declare a DataTable
            Dim dt As New DataTable()

            'Get the data from the stored procedure
            Dim objRet As FuncResponse = g_oBusLogic.GetCombineMargin(objRequest, gblVar.ClientType)

            'Check if there was any issue in retrieving the data
            If objRet.bStatus = True Then

                'Convert the Returned Object to DataTable
                Dim dtMarginData As New DataTable
                ' Throws if the returned object is not a DataTable; the Catch below turns that
                ' into an error message to the client.
                dtMarginData = DirectCast(objRet.oRetObject, DataTable)

                'Declare the Response structure
                Dim stResp As New stCombineMarginDataResponse
                stResp.stMarginData = New stCombineMarginData(59) {}
                ' Number of 60-row batches, rounded up; e.g. 150 rows give 3 and 0 rows give 0. It
                ' is lowered after each intermediate send, so the client sees 3, then 2, and the
                ' last packet goes with 0.
                stResp.PktCount = Math.Ceiling(dtMarginData.Rows.Count / 60)

                'Convert DataTable to Structures
                Dim intI As Integer
                Dim intCount As Integer
                ' Each row lands in slot intI Mod 60 of the current batch; e.g. row 125 goes to
                ' slot 5 of the third batch.
                For intI = 0 To dtMarginData.Rows.Count - 1
                    intCount = intI Mod 60
                    ' A column missing from the result leaves the field at its default value
                    ' instead of failing; the check runs again for every row.
                    If (dtMarginData.Columns.IndexOf("ClientCode") <> -1) Then
                        stResp.stMarginData(intCount).ClientCode = dtMarginData.Rows(intI)("ClientCode").ToString.Trim
                    End If

                    If (dtMarginData.Columns.IndexOf("ClientName") <> -1) Then
                        stResp.stMarginData(intCount).ClientName = dtMarginData.Rows(intI)("ClientName").ToString.Trim
                    End If

                    ' CDbl throws on a DBNull value, so a null in any numeric column ends the
                    ' report in the Catch below, after any earlier batches have already gone out.
                    If (dtMarginData.Columns.IndexOf("AvlNetMargin") <> -1) Then
                        ' Amount columns are sent multiplied by 100, e.g. 1234.56 goes out as
                        ' 123456. RealizedMTM, UnRealizedMTM and M2M% are sent unscaled, so a new
                        ' column has to follow whichever convention the receiver uses for it.
                        stResp.stMarginData(intCount).AvlNetMargin = CDbl(dtMarginData.Rows(intI)("AvlNetMargin")) * 100
                    End If

                    If (dtMarginData.Columns.IndexOf("MarginReq") <> -1) Then
                        stResp.stMarginData(intCount).MarginReq = CDbl(dtMarginData.Rows(intI)("MarginReq")) * 100
                    End If

                    If (dtMarginData.Columns.IndexOf("NetMargin") <> -1) Then
                        stResp.stMarginData(intCount).NetMargin = CDbl(dtMarginData.Rows(intI)("NetMargin")) * 100
                    End If

                    If (dtMarginData.Columns.IndexOf("Ledger") <> -1) Then
                        stResp.stMarginData(intCount).Ledger = CDbl(dtMarginData.Rows(intI)("Ledger")) * 100
                    End If

                    If (dtMarginData.Columns.IndexOf("AdHoc") <> -1) Then
                        stResp.stMarginData(intCount).AdHoc = CDbl(dtMarginData.Rows(intI)("AdHoc")) * 100
                    End If

                    If (dtMarginData.Columns.IndexOf("PayIn") <> -1) Then
                        stResp.stMarginData(intCount).PayIn = CDbl(dtMarginData.Rows(intI)("PayIn")) * 100
                    End If

                    If (dtMarginData.Columns.IndexOf("SettleCheque") <> -1) Then
                        stResp.stMarginData(intCount).SettleCheque = CDbl(dtMarginData.Rows(intI)("SettleCheque")) * 100
                    End If

                    If (dtMarginData.Columns.IndexOf("NetDayBuySell") <> -1) Then
                        stResp.stMarginData(intCount).NetDayBuySell = CDbl(dtMarginData.Rows(intI)("NetDayBuySell")) * 100
                    End If

                    If (dtMarginData.Columns.IndexOf("NetPremium") <> -1) Then
                        stResp.stMarginData(intCount).NetPremium = CDbl(dtMarginData.Rows(intI)("NetPremium")) * 100
                    End If

                    If (dtMarginData.Columns.IndexOf("RealizedMTM") <> -1) Then
                        ' Not multiplied by 100, unlike the margin amounts around it.
                        stResp.stMarginData(intCount).RealizedMTM = CDbl(dtMarginData.Rows(intI)("RealizedMTM"))
                    End If

                    If (dtMarginData.Columns.IndexOf("UnRealizedMTM") <> -1) Then
                        stResp.stMarginData(intCount).UnRealizedMTM = CDbl(dtMarginData.Rows(intI)("UnRealizedMTM"))
                    End If

                    If (dtMarginData.Columns.IndexOf("GrossColl") <> -1) Then
                        stResp.stMarginData(intCount).GrossColl = CDbl(dtMarginData.Rows(intI)("GrossColl")) * 100
                    End If

                    If (dtMarginData.Columns.IndexOf("NetColl") <> -1) Then
                        stResp.stMarginData(intCount).NetColl = CDbl(dtMarginData.Rows(intI)("NetColl")) * 100
                    End If

                    If (dtMarginData.Columns.IndexOf("ApprovedStk") <> -1) Then
                        stResp.stMarginData(intCount).ApprovedStk = CDbl(dtMarginData.Rows(intI)("ApprovedStk")) * 100
                    End If

                    If (dtMarginData.Columns.IndexOf("MarginTDayShortSell") <> -1) Then
                        stResp.stMarginData(intCount).MarginTDayShortSell = CDbl(dtMarginData.Rows(intI)("MarginTDayShortSell")) * 100
                    End If

                    If (dtMarginData.Columns.IndexOf("MarginBlockedCashMIS") <> -1) Then
                        stResp.stMarginData(intCount).MarginBlockedCashMIS = CDbl(dtMarginData.Rows(intI)("MarginBlockedCashMIS")) * 100
                    End If

                    If (dtMarginData.Columns.IndexOf("MarginBlockedCO") <> -1) Then
                        stResp.stMarginData(intCount).MarginBlockedCO = CDbl(dtMarginData.Rows(intI)("MarginBlockedCO")) * 100
                    End If

                    If (dtMarginData.Columns.IndexOf("FUTUREMARGIN") <> -1) Then
                        stResp.stMarginData(intCount).FUTUREMARGIN = CDbl(dtMarginData.Rows(intI)("FUTUREMARGIN")) * 100
                    End If

                    If (dtMarginData.Columns.IndexOf("NOV") <> -1) Then
                        stResp.stMarginData(intCount).NOV = CDbl(dtMarginData.Rows(intI)("NOV")) * 100
                    End If

                    If (dtMarginData.Columns.IndexOf("RMSCategory") <> -1) Then
                        stResp.stMarginData(intCount).RMSCategory = dtMarginData.Rows(intI)("RMSCategory").ToString.Trim
                    End If

                    If (dtMarginData.Columns.IndexOf("Region") <> -1) Then
                        stResp.stMarginData(intCount).Region = dtMarginData.Rows(intI)("Region").ToString.Trim
                    End If

                    If (dtMarginData.Columns.IndexOf("Branch") <> -1) Then
                        stResp.stMarginData(intCount).Branch = dtMarginData.Rows(intI)("Branch").ToString.Trim
                    End If

                    If (dtMarginData.Columns.IndexOf("Franchisee") <> -1) Then
                        stResp.stMarginData(intCount).Franchisee = dtMarginData.Rows(intI)("Franchisee").ToString.Trim
                    End If

                    If (dtMarginData.Columns.IndexOf("M2M%") <> -1) Then
                        ' Sent as stored, without the x100 scaling.
                        stResp.stMarginData(intCount).M2MPerc = CDbl(dtMarginData.Rows(intI)("M2M%"))
                    End If


                    If (dtMarginData.Columns.IndexOf("SebiMTFDebit") <> -1) Then
                        stResp.stMarginData(intCount).SebiMTFDebit = CDbl(dtMarginData.Rows(intI)("SebiMTFDebit")) * 100
                    End If

                    If (dtMarginData.Columns.IndexOf("SpanErosion") <> -1) Then
                        stResp.stMarginData(intCount).SpanErosion = CDbl(dtMarginData.Rows(intI)("SpanErosion")) * 100
                    End If

                    If (dtMarginData.Columns.IndexOf("MISCurrMargin") <> -1) Then
                        stResp.stMarginData(intCount).MISCurrMargin = CDbl(dtMarginData.Rows(intI)("MISCurrMargin")) * 100
                    End If

                    If (dtMarginData.Columns.IndexOf("NRMLCurrMargin") <> -1) Then
                        stResp.stMarginData(intCount).NRMLCurrMargin = CDbl(dtMarginData.Rows(intI)("NRMLCurrMargin")) * 100
                    End If

                    If (dtMarginData.Columns.IndexOf("CurrMTM") <> -1) Then
                        stResp.stMarginData(intCount).CurrMTM = CDbl(dtMarginData.Rows(intI)("CurrMTM")) * 100
                    End If


                    'Send the Data in Packets of 60 records
                    If (intI + 1) Mod 60 = 0 Then
                        'If the records are more than 400, don't send the entire data in one go, Client application hangs
                        If intI <> dtMarginData.Rows.Count - 1 Then
                            ' Sent only for a full batch that does not end on the last row, so
                            ' when the row count is an exact multiple of 60 the final full batch
                            ' is left for the send after the loop, which carries PktCount 0.
                            SendData2Clients(stResp, MessageCodes.Res_CombineMargin2Report, SocketID)
                            'Reset the structures
                            ReDim stResp.stMarginData(59)

                            ' Counts down the batches still to come; the array was just
                            ' reallocated, so no values from the previous batch carry over.
                            stResp.PktCount -= 1
                        End If
                    End If
                Next

                'Send data to the client
                stResp.PktCount = 0
                ' Sent even for an empty table, with PktCount 0 so the client can tell it is the
                ' end. Slots past the last real row hold default values; e.g. 150 rows leave slots
                ' 30 to 59 of this batch empty.
                SendData2Clients(stResp, MessageCodes.Res_CombineMargin2Report, SocketID)
            Else
                ' A failed lookup sends only the message from the business layer, under the
                ' request's message code.
                SendErrorMsg(SocketID, objRet.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Batches sent before the exception are not taken back; the client receives them
            ' followed by this error.
            SendErrorMsg(SocketID, "Unable to process Combine Margin 2 Report Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Gets the NEW AGEING Report data from DB and sends it to the client
    ''' </summary>
    ''' <param name="Bytes2Process">Contains the requested Exchange, Segment, Date from the client in BYTES format</param>
    ''' <param name="SocketID">SocketID of the client (to send back the data)</param>
    ''' <param name="MsgCd">Message Code of the request</param>
    ''' <remarks></remarks>
    Public Sub ProcessAgeingNewReportRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        ' The report goes as one compressed byte stream, cut into 10000-byte packets numbered from
        ' 0, with DownloadComplete set only on the last one.
        Try
            'Retrieve the Request Parameters from the client
            Dim objRequest As New ClientPosnRequest

            'File handling class
            Dim objFileIO As New ClassLibrary.clsFileIO

            'Get the parameters from the Client request
            objRequest = Bytes2Struct(Bytes2Process, objRequest.GetType)

            'Declare a DataTable
            Dim dt As New DataTable()

            ' Any other Segment value leaves dt as the empty table declared above, which is still
            ' compressed and sent.
            If objRequest.Segment = "Scrip" Then
                'Get the data from the stored procedure
                dt = g_oBusLogic.GetAgeingData(objRequest)
            ElseIf objRequest.Segment = "Ledger" Then
                'Get the data from the stored procedure
                dt = g_oBusLogic.GetAgeingLedger(objRequest)
            End If

            ' If the compressed content is empty the loop below never runs and no packet, not even
            ' a completion one, is sent.
            Dim FileContent() As Byte = objFileIO.CompressDataTable(dt)

            'Total size of the t
            Dim lngTotalRecords As Long = FileContent.Length

            'Break the FileContent into several bytes of 10000 each and send them to the client
            Dim FilePkts() As FileData = New FileData(lngTotalRecords \ 9999) {}

            'Counter of the PacketNo
            Dim intPktCntr As Integer = 0

            'Counter to keep track of number of bytes sent to client
            Dim lngByteCntr As Long = 0

            'Send the entire content
            While lngByteCntr < lngTotalRecords
                ' The packet array has lngTotalRecords \ 9999 + 1 slots, never fewer than the
                ' number of 10000-byte chunks; e.g. 25000 bytes give 3 slots and packets of 10000,
                ' 10000 and 5000 bytes with SeqNo 0 to 2.
                Dim a() As Byte = New Byte(9999) {}
                ' The last chunk is usually shorter than the buffer; the unused tail stays zero,
                ' and NoOfBytes tells the receiver how many bytes are real.
                Array.Copy(FileContent, a, Math.Min(a.Length, FileContent.Length))

                ' Real length of this chunk, at most 10000; the running total below depends on it
                ' to end the loop.
                FilePkts(intPktCntr).NoOfBytes = Math.Min(a.Length, FileContent.Length)
                lngByteCntr += FilePkts(intPktCntr).NoOfBytes
                FilePkts(intPktCntr).SeqNo = intPktCntr
                FilePkts(intPktCntr).FileSize = lngTotalRecords
                FilePkts(intPktCntr).FileName = "AGEING"
                FilePkts(intPktCntr).FileContent = a
                ' True only for the packet that brings the running count up to the full size.
                FilePkts(intPktCntr).DownloadComplete = (lngByteCntr = lngTotalRecords)

                ' Once 10000 bytes or fewer remain nothing is cut off; the loop ends because
                ' lngByteCntr then equals the total.
                If FileContent.Length > a.Length Then
                    'If total data is more than 10000 bytes, drop the part already sent
                    FileContent = ChopOff(FileContent, a.Length)
                End If
                'Send the structure 
                SendData2Clients(FilePkts(intPktCntr), MessageCodes.Res_NewAgeingReport, SocketID)
                ' Packet numbers start at 0 and rise by one per chunk.
                intPktCntr += 1
            End While
        Catch ex As Exception
            ' Packets already sent stay sent; the error message follows them.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process New AGEING Report Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Gets the New AGEING Report data from DB and sends it to the client
    ''' </summary>
    ''' <param name="Bytes2Process">Contains the requested Exchange, Segment, Date from the client in BYTES format</param>
    ''' <param name="SocketID">SocketID of the client (to send back the data)</param>
    ''' <param name="MsgCd">Message Code of the request</param>
    ''' <remarks></remarks>
    Public Sub ProcessAgeingNewReport1Request(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            'Retrieve the Request Parameters from the client
            Dim objRequest As New ClientPosnRequest

            'Get the parameters from the Client request
            objRequest = Bytes2Struct(Bytes2Process, objRequest.GetType)

            'Declare a DataTable
            Dim dt As New DataTable()

            'Get the data from the stored procedure
            Dim objRet As FuncResponse = g_oBusLogic.GetAgeingTradesData(objRequest)

            'Check if there was any issue in retrieving the data
            If objRet.bStatus = True Then

                'Convert the Returned Object to DataTable
                Dim dtMarginData As New DataTable
                ' Throws if the returned object is not a DataTable; the Catch below reports it to
                ' the client.
                dtMarginData = DirectCast(objRet.oRetObject, DataTable)

                'Declare the Response structure
                Dim stResp As New stNewAgeingDataResponse
                stResp.stAgeingData = New stNewAgeingData(59) {}
                ' Same batching rule as the Combine Margin 2 report: batches of 60 rounded up,
                ' counted down per intermediate send, final send with 0.
                stResp.PktCount = Math.Ceiling(dtMarginData.Rows.Count / 60)

                'Convert DataTable to Structures
                Dim intI As Integer
                Dim intCount As Integer
                For intI = 0 To dtMarginData.Rows.Count - 1
                    intCount = intI Mod 60
                    If (dtMarginData.Columns.IndexOf("ClientCode") <> -1) Then
                        stResp.stAgeingData(intCount).ClientCode = dtMarginData.Rows(intI)("ClientCode").ToString.Trim
                    End If

                    If (dtMarginData.Columns.IndexOf("ScripCode") <> -1) Then
                        stResp.stAgeingData(intCount).ScripCode = dtMarginData.Rows(intI)("ScripCode").ToString.Trim
                    End If

                    If (dtMarginData.Columns.IndexOf("Name") <> -1) Then
                        stResp.stAgeingData(intCount).Name = dtMarginData.Rows(intI)("Name").ToString.Trim
                    End If

                    If (dtMarginData.Columns.IndexOf("DataDt") <> -1) Then
                        stResp.stAgeingData(intCount).DataDt = dtMarginData.Rows(intI)("DataDt").ToString.Trim
                    End If

                    If (dtMarginData.Columns.IndexOf("Buy") <> -1) Then
                        ' Ageing quantities are sent as stored, with no x100 scaling; a DBNull
                        ' here throws and ends the report.
                        stResp.stAgeingData(intCount).Buy = CDbl(dtMarginData.Rows(intI)("Buy"))
                    End If

                    If (dtMarginData.Columns.IndexOf("Sell") <> -1) Then
                        stResp.stAgeingData(intCount).Sell = CDbl(dtMarginData.Rows(intI)("Sell"))
                    End If

                    If (dtMarginData.Columns.IndexOf("Net") <> -1) Then
                        stResp.stAgeingData(intCount).Net = CDbl(dtMarginData.Rows(intI)("Net"))
                    End If

                    If (dtMarginData.Columns.IndexOf("Segment") <> -1) Then
                        stResp.stAgeingData(intCount).Segment = dtMarginData.Rows(intI)("Segment").ToString.Trim
                    End If

                    'Send the Data in Packets of 60 records
                    If (intI + 1) Mod 60 = 0 Then
                        'If the records are more than 400, don't send the entire data in one go, Client application hangs
                        If intI <> dtMarginData.Rows.Count - 1 Then
                            ' Only full batches that do not end on the last row go here; the
                            ' remaining rows, or a final full batch, go in the send after the
                            ' loop.
                            SendData2Clients(stResp, MessageCodes.Res_NewAgeingReport1, SocketID)
                            'Reset the structures
                            ReDim stResp.stAgeingData(59)

                            stResp.PktCount -= 1
                        End If
                    End If
                Next

                'Send data to the client
                stResp.PktCount = 0
                ' Sent even when no rows came back, with PktCount 0 marking the end.
                SendData2Clients(stResp, MessageCodes.Res_NewAgeingReport1, SocketID)
            Else
                SendErrorMsg(SocketID, objRet.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process New AGEING Report Request", MsgCd)
        End Try
    End Sub


    ''' <summary>
    ''' Gets the Maal Dt data from DB and sends it to the client
    ''' </summary>
    ''' <param name="Bytes2Process">Contains the requested Exchange, Segment, Date from the client in BYTES format</param>
    ''' <param name="SocketID">SocketID of the client (to send back the data)</param>
    ''' <param name="MsgCd">Message Code of the request</param>
    ''' <remarks></remarks>
    Public Sub ProcessMaalDTRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        ' Same chunking as the Ageing report; only the data source, file name and message code
        ' differ.
        Try
            'Retrieve the Request Parameters from the client
            Dim objRequest As New ClientPosnRequest

            'File handling class From Shared Library
            Dim objFileIO As New ClassLibrary.clsFileIO
            'Get the parameters from the Client request
            objRequest = Bytes2Struct(Bytes2Process, objRequest.GetType)

            'Declare a DataTable
            Dim dt As New DataTable()

            ''Get the data from the stored procedure
            dt = g_oBusLogic.GetMaalDtFileData(objRequest)

            ''Compress the data
            Dim FileContent() As Byte = objFileIO.CompressDataTable(dt)

            'Total size of the t
            Dim lngTotalRecords As Long = FileContent.Length

            'Break the FileContent into several bytes of 10000 each and send them to the client
            Dim FilePkts() As FileData = New FileData(lngTotalRecords \ 9999) {}

            'Counter of the PacketNo
            Dim intPktCntr As Integer = 0

            'Counter to keep track of number of bytes sent to client
            Dim lngByteCntr As Long = 0

            'Send the entire content
            While lngByteCntr < lngTotalRecords
                Dim a() As Byte = New Byte(9999) {}
                Array.Copy(FileContent, a, Math.Min(a.Length, FileContent.Length))

                FilePkts(intPktCntr).NoOfBytes = Math.Min(a.Length, FileContent.Length)
                lngByteCntr += FilePkts(intPktCntr).NoOfBytes
                FilePkts(intPktCntr).SeqNo = intPktCntr
                FilePkts(intPktCntr).FileSize = lngTotalRecords
                ' The two M2M reports use the same file name; the message code is what tells these
                ' packets apart.
                FilePkts(intPktCntr).FileName = "MaalPhodo"
                FilePkts(intPktCntr).FileContent = a
                FilePkts(intPktCntr).DownloadComplete = (lngByteCntr = lngTotalRecords)

                If FileContent.Length > a.Length Then
                    'If total data is more than 10000 bytes, drop the part already sent
                    FileContent = ChopOff(FileContent, a.Length)
                End If
                'Send the structure 
                SendData2Clients(FilePkts(intPktCntr), MessageCodes.Req_FilePhodo_FetchMaalDTRequest, SocketID)
                intPktCntr += 1
            End While
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process New MaalPhodo M2M Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Gets the Maal M2M data from DB and sends it to the client
    ''' </summary>
    ''' <param name="Bytes2Process">Contains the requested Exchange, Segment, Date from the client in BYTES format</param>
    ''' <param name="SocketID">SocketID of the client (to send back the data)</param>
    ''' <param name="MsgCd">Message Code of the request</param>
    ''' <remarks></remarks>
    Public Sub ProcessMaalM2MRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        ' Same chunking as ProcessMaalDTRequest, with data from GetMaalPhodoM2MData and packets
        ' under Req_MaalPhodoM2MRequest.
        Try
            'Retrieve the Request Parameters from the client
            Dim objRequest As New ClientPosnRequest

            'File handling class From Shared Library
            Dim objFileIO As New ClassLibrary.clsFileIO
            'Get the parameters from the Client request
            objRequest = Bytes2Struct(Bytes2Process, objRequest.GetType)

            'Declare a DataTable
            Dim dt As New DataTable()


            'Get the data from the stored procedure
            dt = g_oBusLogic.GetMaalPhodoM2MData(objRequest)
            'Compress the data
            Dim FileContent() As Byte = objFileIO.CompressDataTable(dt)

            'Total size of the t
            Dim lngTotalRecords As Long = FileContent.Length

            'Break the FileContent into several bytes of 10000 each and send them to the client
            Dim FilePkts() As FileData = New FileData(lngTotalRecords \ 9999) {}

            'Counter of the PacketNo
            Dim intPktCntr As Integer = 0

            'Counter to keep track of number of bytes sent to client
            Dim lngByteCntr As Long = 0

            'Send the entire content
            While lngByteCntr < lngTotalRecords
                Dim a() As Byte = New Byte(9999) {}
                Array.Copy(FileContent, a, Math.Min(a.Length, FileContent.Length))

                FilePkts(intPktCntr).NoOfBytes = Math.Min(a.Length, FileContent.Length)
                lngByteCntr += FilePkts(intPktCntr).NoOfBytes
                FilePkts(intPktCntr).SeqNo = intPktCntr
                FilePkts(intPktCntr).FileSize = lngTotalRecords
                FilePkts(intPktCntr).FileName = "MaalPhodo"
                FilePkts(intPktCntr).FileContent = a
                FilePkts(intPktCntr).DownloadComplete = (lngByteCntr = lngTotalRecords)

                If FileContent.Length > a.Length Then
                    'If total data is more than 10000 bytes, drop the part already sent
                    FileContent = ChopOff(FileContent, a.Length)
                End If
                'Send the structure 
                SendData2Clients(FilePkts(intPktCntr), MessageCodes.Req_MaalPhodoM2MRequest, SocketID)
                intPktCntr += 1
            End While
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process New MaalPhodo M2M Report Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Same as ProcessMaalM2MRequest except that the data come from GetMaalPhodoM2M1Data and go out
    ''' under Req_MaalPhodoM2M1Request.
    ''' </summary>
    Public Sub ProcessMaalM2M1Request(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            'Retrieve the Request Parameters from the client
            Dim objRequest As New ClientPosnRequest

            'File handling class From Shared Library
            Dim objFileIO As New ClassLibrary.clsFileIO
            'Get the parameters from the Client request
            objRequest = Bytes2Struct(Bytes2Process, objRequest.GetType)

            'Declare a DataTable
            Dim dt As New DataTable()


            'Get the data from the stored procedure
            dt = g_oBusLogic.GetMaalPhodoM2M1Data(objRequest)
            'Compress the data
            Dim FileContent() As Byte = objFileIO.CompressDataTable(dt)

            'Total size of the t
            Dim lngTotalRecords As Long = FileContent.Length

            'Break the FileContent into several bytes of 10000 each and send them to the client
            Dim FilePkts() As FileData = New FileData(lngTotalRecords \ 9999) {}

            'Counter of the PacketNo
            Dim intPktCntr As Integer = 0

            'Counter to keep track of number of bytes sent to client
            Dim lngByteCntr As Long = 0

            'Send the entire content
            While lngByteCntr < lngTotalRecords
                Dim a() As Byte = New Byte(9999) {}
                Array.Copy(FileContent, a, Math.Min(a.Length, FileContent.Length))

                FilePkts(intPktCntr).NoOfBytes = Math.Min(a.Length, FileContent.Length)
                lngByteCntr += FilePkts(intPktCntr).NoOfBytes
                FilePkts(intPktCntr).SeqNo = intPktCntr
                FilePkts(intPktCntr).FileSize = lngTotalRecords
                FilePkts(intPktCntr).FileName = "MaalPhodo"
                FilePkts(intPktCntr).FileContent = a
                FilePkts(intPktCntr).DownloadComplete = (lngByteCntr = lngTotalRecords)

                If FileContent.Length > a.Length Then
                    'If total data is more than 10000 bytes, drop the part already sent
                    FileContent = ChopOff(FileContent, a.Length)
                End If
                'Send the structure 
                SendData2Clients(FilePkts(intPktCntr), MessageCodes.Req_MaalPhodoM2M1Request, SocketID)
                intPktCntr += 1
            End While
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process New MaalPhodo M2M Report Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Gets the Maal ReverseData data from DB and sends it to the client
    ''' </summary>
    ''' <param name="Bytes2Process">Contains the requested Exchange, Segment, Date from the client in BYTES format</param>
    ''' <param name="SocketID">SocketID of the client (to send back the data)</param>
    ''' <param name="MsgCd">Message Code of the request</param>
    ''' <remarks></remarks>
    Public Sub ProcessMaalReverseRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        ' Same chunking as the other Maal reports; the packets carry file name "MyDt1" and message
        ' code Req_ReverseData.
        Try
            'Retrieve the Request Parameters from the client
            Dim objRequest As New ClientPosnRequest

            Dim objFileIO As New ClassLibrary.clsFileIO()
            'Get the parameters from the Client request
            objRequest = Bytes2Struct(Bytes2Process, objRequest.GetType)

            'Declare a DataTable
            Dim dt As New DataTable()

            ''Get the data from the stored procedure
            dt = g_oBusLogic.GetReverseData(objRequest)

            ''Compress the data
            Dim FileContent() As Byte = objFileIO.CompressDataTable(dt)

            'Total size of the t
            Dim lngTotalRecords As Long = FileContent.Length

            'Break the FileContent into several bytes of 10000 each and send them to the client
            Dim FilePkts() As FileData = New FileData(lngTotalRecords \ 9999) {}

            'Counter of the PacketNo
            Dim intPktCntr As Integer = 0

            'Counter to keep track of number of bytes sent to client
            Dim lngByteCntr As Long = 0

            'Send the entire content
            While lngByteCntr < lngTotalRecords
                Dim a() As Byte = New Byte(9999) {}
                Array.Copy(FileContent, a, Math.Min(a.Length, FileContent.Length))

                FilePkts(intPktCntr).NoOfBytes = Math.Min(a.Length, FileContent.Length)
                lngByteCntr += FilePkts(intPktCntr).NoOfBytes
                FilePkts(intPktCntr).SeqNo = intPktCntr
                FilePkts(intPktCntr).FileSize = lngTotalRecords
                FilePkts(intPktCntr).FileName = "MyDt1"
                FilePkts(intPktCntr).FileContent = a
                FilePkts(intPktCntr).DownloadComplete = (lngByteCntr = lngTotalRecords)

                If FileContent.Length > a.Length Then
                    'If total data is more than 10000 bytes, drop the part already sent
                    FileContent = ChopOff(FileContent, a.Length)
                End If
                'Send the structure 
                SendData2Clients(FilePkts(intPktCntr), MessageCodes.Req_ReverseData, SocketID)
                intPktCntr += 1
            End While
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process MaalPhodo Reverse Request", MsgCd)
        End Try
    End Sub

End Module
