' Serves several report requests from socket clients. Each handler turns the raw request bytes
' into a ClientPosnRequest, asks g_oBusLogic for a DataTable, and streams the result back on the
' same SocketID. The holding, CO, BO and ticker-sound handlers copy rows into fixed-size arrays of
' response structs. They send one packet per full batch and then a closing packet whose PktCount
' is 0. The position conversion and customer trade handlers instead turn the whole table into
' bytes with CompressDataTable and send it as numbered 10000-byte FileData chunks, flagging the
' last one. Failures are logged and, except in the ticker-sound handler, answered with
' SendErrorMsg under the request's own message code.
Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeStructures.mdlStructMCX
Imports ClassLibrary.mdlStructure
Imports xHawkEyeStructures

Imports ClientServer

Partial Module mdlReq_xHawkEye


    ''' <summary>
    ''' Sends the holding report in packets of 50 stRelClientData entries. PktCount starts at the
    ''' ceiling of rows/50 and drops by one after each intermediate send, and the closing packet
    ''' always carries 0. For 120 rows the client sees PktCount 3, 2 and then 0, and the last packet
    ''' holds rows 100 to 119 with slots 20 to 49 left at default values.
    ''' </summary>
    Public Sub ProcessWelvinorHoldingReportRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim oPosnReq As ClientPosnRequest = New ClientPosnRequest
            ' The New instance only supplies the target type; Bytes2Struct's result replaces it.
            oPosnReq = Bytes2Struct(Bytes2Process, oPosnReq.GetType)
            Dim dtRetTable As New DataTable
            ' ClientType from gblVar is passed along with the request. bStatus decides between
            ' streaming oRetObject as a DataTable and returning Msg as an error.
            Dim g_objFuncRes As FuncResponse = g_oBusLogic.GetWelvinorHoldingReportData(oPosnReq, gblVar.ClientType)
            If g_objFuncRes.bStatus Then
                Dim dtPosn As New DataTable : dtPosn = g_objFuncRes.oRetObject
                Dim oPosnData As stRelDataResponse
                oPosnData.stRelData = New stRelClientData(49) {}
                ' Math.Ceiling returns a Double that is narrowed into PktCount. An empty table
                ' gives 0, so the loop is skipped and a single empty packet with PktCount 0 is
                ' sent.
                oPosnData.PktCount = Math.Ceiling(dtPosn.Rows.Count / 50)
                For iLoopCnt As Integer = 0 To dtPosn.Rows.Count - 1
                    ' Slot inside the current packet: row index 57 lands in slot 7 of the second
                    ' packet.
                    Dim iPktsCntr As Integer = iLoopCnt Mod 50
                    ' String columns go through ToString and Trim, so a DBNull becomes an empty
                    ' string rather than an error, unlike the CDbl columns.
                    oPosnData.stRelData(iPktsCntr).ClientCode = dtPosn.Rows(iLoopCnt).Item("ClientCode").ToString.Trim
                    oPosnData.stRelData(iPktsCntr).ClientName = dtPosn.Rows(iLoopCnt).Item("ClientName").ToString.Trim
                    oPosnData.stRelData(iPktsCntr).ScripName = dtPosn.Rows(iLoopCnt).Item("ScripName").ToString.Trim
                    oPosnData.stRelData(iPktsCntr).NSESymbol = dtPosn.Rows(iLoopCnt).Item("NSESymbol").ToString.Trim
                    oPosnData.stRelData(iPktsCntr).ScripCode = dtPosn.Rows(iLoopCnt).Item("ScripCode").ToString.Trim
                    oPosnData.stRelData(iPktsCntr).Series = dtPosn.Rows(iLoopCnt).Item("Series").ToString.Trim
                    oPosnData.stRelData(iPktsCntr).xToken = dtPosn.Rows(iLoopCnt).Item("xToken").ToString.Trim
                    ' BODTotal and TotalQty are sent unscaled, while the amount and ratio fields
                    ' below are multiplied by 100, so an LTP of 123.45 goes out as about 12345. A
                    ' DBNull in any CDbl column throws InvalidCastException, which lands in the
                    ' Catch.
                    oPosnData.stRelData(iPktsCntr).BODTotal = CDbl(dtPosn.Rows(iLoopCnt).Item("BODTotal"))
                    oPosnData.stRelData(iPktsCntr).TotalQty = CDbl(dtPosn.Rows(iLoopCnt).Item("TotalQty"))
                    oPosnData.stRelData(iPktsCntr).LTP = CDbl(dtPosn.Rows(iLoopCnt).Item("LTP")) * 100
                    oPosnData.stRelData(iPktsCntr).TDayOpenBuy = CDbl(dtPosn.Rows(iLoopCnt).Item("TDayOpenBuy")) * 100
                    oPosnData.stRelData(iPktsCntr).TDaySell = CDbl(dtPosn.Rows(iLoopCnt).Item("TDaySell")) * 100
                    oPosnData.stRelData(iPktsCntr).Haircut = CDbl(dtPosn.Rows(iLoopCnt).Item("Haircut")) * 100
                    oPosnData.stRelData(iPktsCntr).GrossStockValue = CDbl(dtPosn.Rows(iLoopCnt).Item("GrossStockValue")) * 100
                    oPosnData.stRelData(iPktsCntr).GrossStockValueAHC = CDbl(dtPosn.Rows(iLoopCnt).Item("GrossStockValueAHC")) * 100
                    oPosnData.stRelData(iPktsCntr).GrossStockValueTR = CDbl(dtPosn.Rows(iLoopCnt).Item("GrossStockValueTR")) * 100
                    oPosnData.stRelData(iPktsCntr).GrossStockValueAHCTR = CDbl(dtPosn.Rows(iLoopCnt).Item("GrossStockValueAHCTR")) * 100

                    oPosnData.stRelData(iPktsCntr).LedgerDebit = CDbl(dtPosn.Rows(iLoopCnt).Item("LedgerDebit")) * 100
                    oPosnData.stRelData(iPktsCntr).SebiMTFDebit = CDbl(dtPosn.Rows(iLoopCnt).Item("SebiMTFDebit")) * 100

                    oPosnData.stRelData(iPktsCntr).Branch = dtPosn.Rows(iLoopCnt).Item("Branch").ToString.Trim
                    oPosnData.stRelData(iPktsCntr).Partner = dtPosn.Rows(iLoopCnt).Item("Partner").ToString.Trim
                    oPosnData.stRelData(iPktsCntr).Region = dtPosn.Rows(iLoopCnt).Item("Region").ToString.Trim

                    oPosnData.stRelData(iPktsCntr).LTV = CDbl(dtPosn.Rows(iLoopCnt).Item("LTV")) * 100
                    oPosnData.stRelData(iPktsCntr).ScriptConcentration = CDbl(dtPosn.Rows(iLoopCnt).Item("ScriptConcentration")) * 100

                    oPosnData.stRelData(iPktsCntr).VarNetColl = CDbl(dtPosn.Rows(iLoopCnt).Item("VarNetColl")) * 100
                    oPosnData.stRelData(iPktsCntr).VarELMNetColl = CDbl(dtPosn.Rows(iLoopCnt).Item("VarELMNetColl")) * 100

                    oPosnData.stRelData(iPktsCntr).RFLLoan = CDbl(dtPosn.Rows(iLoopCnt).Item("RFLLoan")) * 100
                    ' A full batch is sent here only when more rows follow. When the row count is
                    ' an exact multiple of 50, the last full batch is left for the closing send
                    ' below, so 100 rows produce exactly two packets (PktCount 2, then 0) and
                    ' never an extra empty one.
                    If (iLoopCnt + 1) Mod 50 = 0 Then
                        If iLoopCnt <> dtPosn.Rows.Count - 1 Then
                            SendData2Clients(oPosnData, MessageCodes.GETWELVINORHOLDINGREPORTDATARESPONSE, SocketID)
                            ' A fresh array keeps entries from the previous batch out of a shorter
                            ' final batch.
                            oPosnData.stRelData = New stRelClientData(49) {}
                            oPosnData.PktCount -= 1
                        End If
                    End If
                Next
                ' The closing packet is marked with 0 however many packets came before, so a
                ' receiver can treat 0 as the end of the stream.
                oPosnData.PktCount = 0
                SendData2Clients(oPosnData, MessageCodes.GETWELVINORHOLDINGREPORTDATARESPONSE, SocketID)
            Else
                ' Business-logic failures are reported under the incoming MsgCd, not the response
                ' code used for data packets.
                SendErrorMsg(SocketID, g_objFuncRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            ' Any exception, including a failed cast while packing, is answered with this fixed
            ' text under MsgCd. Packets already sent before the failure stay sent.
            SendErrorMsg(SocketID, "Unable to process Welvinor Holding Report Request", MsgCd)
        End Try

    End Sub

    ''' <summary>
    ''' Sends the CO report with the same 50-per-packet scheme and PktCount sequence as the holding
    ''' report, on the CO response code. Its column set adds NetBuyPosition, ShortSellQty, Zone,
    ''' Family, RMCode and ISIN and leaves out TDaySell and the later amount columns.
    ''' </summary>
    Public Sub ProcessWelvinorCOReportRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim oPosnReq As ClientPosnRequest = New ClientPosnRequest
            oPosnReq = Bytes2Struct(Bytes2Process, oPosnReq.GetType)
            Dim dtRetTable As New DataTable
            Dim g_objFuncRes As FuncResponse = g_oBusLogic.GetWelvinorCOReportData(oPosnReq, gblVar.ClientType)
            If g_objFuncRes.bStatus Then
                Dim dtPosn As New DataTable : dtPosn = g_objFuncRes.oRetObject
                Dim oPosnData As stRelDataResponse
                oPosnData.stRelData = New stRelClientData(49) {}
                oPosnData.PktCount = Math.Ceiling(dtPosn.Rows.Count / 50)
                For iLoopCnt As Integer = 0 To dtPosn.Rows.Count - 1
                    Dim iPktsCntr As Integer = iLoopCnt Mod 50
                    oPosnData.stRelData(iPktsCntr).ClientCode = dtPosn.Rows(iLoopCnt).Item("ClientCode").ToString.Trim
                    oPosnData.stRelData(iPktsCntr).ClientName = dtPosn.Rows(iLoopCnt).Item("ClientName").ToString.Trim
                    oPosnData.stRelData(iPktsCntr).ScripName = dtPosn.Rows(iLoopCnt).Item("ScripName").ToString.Trim
                    oPosnData.stRelData(iPktsCntr).BODTotal = CDbl(dtPosn.Rows(iLoopCnt).Item("BODTotal"))
                    oPosnData.stRelData(iPktsCntr).TotalQty = CDbl(dtPosn.Rows(iLoopCnt).Item("TotalQty"))
                    oPosnData.stRelData(iPktsCntr).LTP = CDbl(dtPosn.Rows(iLoopCnt).Item("LTP")) * 100
                    ' Table column NetBuyPosition fills struct field NetBuyPosn. Like
                    ' ShortSellQty, BODTotal and TotalQty, it is copied without the factor of 100.
                    oPosnData.stRelData(iPktsCntr).NetBuyPosn = CDbl(dtPosn.Rows(iLoopCnt).Item("NetBuyPosition"))
                    oPosnData.stRelData(iPktsCntr).ShortSellQty = CDbl(dtPosn.Rows(iLoopCnt).Item("ShortSellQty"))
                    oPosnData.stRelData(iPktsCntr).TDayOpenBuy = CDbl(dtPosn.Rows(iLoopCnt).Item("TDayOpenBuy")) * 100
                    oPosnData.stRelData(iPktsCntr).Haircut = CDbl(dtPosn.Rows(iLoopCnt).Item("Haircut")) * 100
                    oPosnData.stRelData(iPktsCntr).GrossStockValue = CDbl(dtPosn.Rows(iLoopCnt).Item("GrossStockValue")) * 100
                    oPosnData.stRelData(iPktsCntr).GrossStockValueAHC = CDbl(dtPosn.Rows(iLoopCnt).Item("GrossStockValueAHC")) * 100
                    oPosnData.stRelData(iPktsCntr).NSESymbol = dtPosn.Rows(iLoopCnt).Item("NSESymbol").ToString.Trim
                    oPosnData.stRelData(iPktsCntr).ScripCode = dtPosn.Rows(iLoopCnt).Item("ScripCode").ToString.Trim
                    oPosnData.stRelData(iPktsCntr).Series = dtPosn.Rows(iLoopCnt).Item("Series").ToString.Trim
                    oPosnData.stRelData(iPktsCntr).xToken = dtPosn.Rows(iLoopCnt).Item("xToken").ToString.Trim

                    oPosnData.stRelData(iPktsCntr).Region = dtPosn.Rows(iLoopCnt).Item("Region").ToString.Trim
                    oPosnData.stRelData(iPktsCntr).Zone = dtPosn.Rows(iLoopCnt).Item("Zone").ToString.Trim
                    oPosnData.stRelData(iPktsCntr).Family = dtPosn.Rows(iLoopCnt).Item("Family").ToString.Trim
                    oPosnData.stRelData(iPktsCntr).RMCode = dtPosn.Rows(iLoopCnt).Item("RMCode").ToString.Trim
                    ' Table column ISIN fills struct field ISINno.
                    oPosnData.stRelData(iPktsCntr).ISINno = dtPosn.Rows(iLoopCnt).Item("ISIN").ToString.Trim

                    ' Same flush rule as the holding report: intermediate sends happen only when
                    ' rows remain.
                    If (iLoopCnt + 1) Mod 50 = 0 Then
                        If iLoopCnt <> dtPosn.Rows.Count - 1 Then
                            SendData2Clients(oPosnData, MessageCodes.GETWELVINORCOREPORTDATARESPONSE, SocketID)
                            oPosnData.stRelData = New stRelClientData(49) {}
                            oPosnData.PktCount -= 1
                        End If
                    End If
                Next
                oPosnData.PktCount = 0
                SendData2Clients(oPosnData, MessageCodes.GETWELVINORCOREPORTDATARESPONSE, SocketID)
            Else
                SendErrorMsg(SocketID, g_objFuncRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process Welvinor Co Report Request", MsgCd)
        End Try

    End Sub

    ''' <summary>
    ''' Sends the BO report with the same packing and PktCount sequence, but it tolerates the
    ''' table's shape. Each field is copied only if its column exists, so a missing column leaves
    ''' that field at its default instead of throwing.
    ''' </summary>
    Public Sub ProcessWelvinorBOReportRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try

            Dim oPosnReq As ClientPosnRequest = New ClientPosnRequest
            oPosnReq = Bytes2Struct(Bytes2Process, oPosnReq.GetType)
            Dim dtRetTable As New DataTable
            Dim g_objFuncRes As FuncResponse = g_oBusLogic.GetWelvinorBOReportData(oPosnReq, gblVar.ClientType)
            If g_objFuncRes.bStatus Then
                Dim dtPosn As New DataTable : dtPosn = g_objFuncRes.oRetObject
                Dim oPosnData As stRelDataResponse
                oPosnData.stRelData = New stRelClientData(49) {}
                oPosnData.PktCount = Math.Ceiling(dtPosn.Rows.Count / 50)
                For iLoopCnt As Integer = 0 To dtPosn.Rows.Count - 1
                    Dim iPktsCntr As Integer = iLoopCnt Mod 50
                    ' The ClientCode column must exist, because this lookup runs before any
                    ' IndexOf check and a missing column throws into the Catch. A row whose
                    ' ClientCode is blank still uses up a slot, which keeps its default values. So
                    ' 50 rows with 3 blank codes still form one full packet with 3 empty entries.
                    If dtPosn.Rows(iLoopCnt).Item("ClientCode").ToString.Trim <> "" Then
                        If dtPosn.Columns.IndexOf("ClientCode") <> -1 Then oPosnData.stRelData(iPktsCntr).ClientCode = dtPosn.Rows(iLoopCnt).Item("ClientCode").ToString.Trim
                        If dtPosn.Columns.IndexOf("ClientName") <> -1 Then oPosnData.stRelData(iPktsCntr).ClientName = dtPosn.Rows(iLoopCnt).Item("ClientName").ToString.Trim
                        If dtPosn.Columns.IndexOf("ScripName") <> -1 Then oPosnData.stRelData(iPktsCntr).ScripName = dtPosn.Rows(iLoopCnt).Item("ScripName").ToString.Trim
                        If dtPosn.Columns.IndexOf("BODTotal") <> -1 Then oPosnData.stRelData(iPktsCntr).BODTotal = CDbl(dtPosn.Rows(iLoopCnt).Item("BODTotal"))
                        If dtPosn.Columns.IndexOf("TotalQty") <> -1 Then oPosnData.stRelData(iPktsCntr).TotalQty = CDbl(dtPosn.Rows(iLoopCnt).Item("TotalQty"))
                        If dtPosn.Columns.IndexOf("LTP") <> -1 Then oPosnData.stRelData(iPktsCntr).LTP = CDbl(dtPosn.Rows(iLoopCnt).Item("LTP")) * 100
                        If dtPosn.Columns.IndexOf("TDayOpenBuy") <> -1 Then oPosnData.stRelData(iPktsCntr).TDayOpenBuy = CDbl(dtPosn.Rows(iLoopCnt).Item("TDayOpenBuy")) * 100
                        If dtPosn.Columns.IndexOf("TDaySell") <> -1 Then oPosnData.stRelData(iPktsCntr).TDaySell = CDbl(dtPosn.Rows(iLoopCnt).Item("TDaySell")) * 100
                        If dtPosn.Columns.IndexOf("Haircut") <> -1 Then oPosnData.stRelData(iPktsCntr).Haircut = CDbl(dtPosn.Rows(iLoopCnt).Item("Haircut")) * 100
                        If dtPosn.Columns.IndexOf("GrossStockValue") <> -1 Then oPosnData.stRelData(iPktsCntr).GrossStockValue = CDbl(dtPosn.Rows(iLoopCnt).Item("GrossStockValue")) * 100
                        If dtPosn.Columns.IndexOf("GrossStockValueAHC") <> -1 Then oPosnData.stRelData(iPktsCntr).GrossStockValueAHC = CDbl(dtPosn.Rows(iLoopCnt).Item("GrossStockValueAHC")) * 100
                        If dtPosn.Columns.IndexOf("NSESymbol") <> -1 Then oPosnData.stRelData(iPktsCntr).NSESymbol = dtPosn.Rows(iLoopCnt).Item("NSESymbol").ToString.Trim
                        If dtPosn.Columns.IndexOf("ScripCode") <> -1 Then oPosnData.stRelData(iPktsCntr).ScripCode = dtPosn.Rows(iLoopCnt).Item("ScripCode").ToString.Trim
                        If dtPosn.Columns.IndexOf("Series") <> -1 Then oPosnData.stRelData(iPktsCntr).Series = dtPosn.Rows(iLoopCnt).Item("Series").ToString.Trim
                        If dtPosn.Columns.IndexOf("xToken") <> -1 Then oPosnData.stRelData(iPktsCntr).xToken = dtPosn.Rows(iLoopCnt).Item("xToken").ToString.Trim

                        If dtPosn.Columns.IndexOf("Region") <> -1 Then oPosnData.stRelData(iPktsCntr).Region = dtPosn.Rows(iLoopCnt).Item("Region").ToString.Trim
                        If dtPosn.Columns.IndexOf("Zone") <> -1 Then oPosnData.stRelData(iPktsCntr).Zone = dtPosn.Rows(iLoopCnt).Item("Zone").ToString.Trim
                        If dtPosn.Columns.IndexOf("Family") <> -1 Then oPosnData.stRelData(iPktsCntr).Family = dtPosn.Rows(iLoopCnt).Item("Family").ToString.Trim
                        If dtPosn.Columns.IndexOf("RMCode") <> -1 Then oPosnData.stRelData(iPktsCntr).RMCode = dtPosn.Rows(iLoopCnt).Item("RMCode").ToString.Trim
                        If dtPosn.Columns.IndexOf("ISIN") <> -1 Then oPosnData.stRelData(iPktsCntr).ISINno = dtPosn.Rows(iLoopCnt).Item("ISIN").ToString.Trim
                    End If

                    ' Runs for every row, blank or not, so packet boundaries follow row positions
                    ' in the table rather than the number of filled entries.
                    If (iLoopCnt + 1) Mod 50 = 0 Then
                        If iLoopCnt <> dtPosn.Rows.Count - 1 Then
                            SendData2Clients(oPosnData, MessageCodes.GETWELVINORBOREPORTDATARESPONSE, SocketID)
                            oPosnData.stRelData = New stRelClientData(49) {}
                            oPosnData.PktCount -= 1
                        End If
                    End If
                Next
                oPosnData.PktCount = 0
                SendData2Clients(oPosnData, MessageCodes.GETWELVINORBOREPORTDATARESPONSE, SocketID)
            Else
                SendErrorMsg(SocketID, g_objFuncRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process Welvinor Bo Report Request", MsgCd)
        End Try

    End Sub

    ''' <summary>
    ''' Sends the position conversion report. The whole table is turned into bytes by
    ''' CompressDataTable and sent as a series of FileData chunks on one response code, so the
    ''' client must reassemble the chunks by SeqNo up to FileSize.
    ''' </summary>
    Public Sub ProcessWelvinorPositionConversionReportRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim oPosnReq As ClientPosnRequest = New ClientPosnRequest
            Dim fsObj As New ClassLibrary.clsFileIO
            oPosnReq = Bytes2Struct(Bytes2Process, oPosnReq.GetType)
            Dim dtRetTable As New DataTable
            ' This business call returns the table directly rather than a FuncResponse, so there
            ' is no status or message to forward. A Nothing result would throw on Rows and reach
            ' the Catch.
            dtRetTable = g_oBusLogic.GetWelvinorPositionConversionreportData(oPosnReq)
            ' At least one row is needed here. An empty table is answered with "No
            ' Data", as in the customer-trade handler.
            If dtRetTable.Rows.Count > 0 Then

                Dim l_bteArr() As Byte = fsObj.CompressDataTable(dtRetTable)
                Dim l_FileSize As Long = l_bteArr.Length
                ' The bound FileSize \ 9999 gives one slot more than the quotient. For 25000 bytes
                ' the bound is 2, so there are three slots for chunks of 10000, 10000 and 5000
                ' bytes.
                Dim l_oFileArr(CInt(l_FileSize \ 9999)) As mdlCustom.FileData
                Dim l_SeqNo As Integer = 0
                Dim l_NoOfBytes2Send As Long = 0

                ' The loop advances only through NoOfBytes being added to l_NoOfBytes2Send on each
                ' pass. If the byte array were empty, the loop would not run and nothing would be
                ' sent.
                Do While l_NoOfBytes2Send < l_FileSize
                    ' Bound 9999 gives a 10000-byte buffer. It is recreated on each pass, so every
                    ' chunk owns its own FileContent array.
                    Dim l_TempArr(9999) As Byte
                    ' Copies the next part from the start of l_bteArr, which ChopOff shortens
                    ' after each pass. A short final part leaves the rest of the buffer as zeros,
                    ' and NoOfBytes tells the client how many bytes are real.
                    Array.Copy(l_bteArr, l_TempArr, System.Math.Min(l_TempArr.Length, l_bteArr.Length))

                    l_oFileArr(l_SeqNo).NoOfBytes = System.Math.Min(l_TempArr.Length, l_bteArr.Length)
                    l_NoOfBytes2Send += l_oFileArr(l_SeqNo).NoOfBytes

                    l_oFileArr(l_SeqNo).SeqNo = l_SeqNo
                    l_oFileArr(l_SeqNo).FileSize = l_FileSize
                    ' Every chunk carries the fixed name MyDt1 and the total FileSize, not its own
                    ' size.
                    l_oFileArr(l_SeqNo).FileName = "MyDt1"
                    l_oFileArr(l_SeqNo).FileContent = l_TempArr

                    ' True only for the chunk that brings the running total to FileSize; for 25000
                    ' bytes, only SeqNo 2.
                    l_oFileArr(l_SeqNo).DownloadComplete = (l_NoOfBytes2Send = l_FileSize)
                    ' Trims only when more than a full chunk remains. On the last pass the array
                    ' is left as it is, and the loop ends because the total has reached FileSize.
                    If l_bteArr.Length > l_TempArr.Length Then l_bteArr = ClientServer.mdlCommon.ChopOff(l_bteArr, l_TempArr.Length)
                    SendData2Clients(l_oFileArr(l_SeqNo), MessageCodes.GETWELVINORPOSITIONCONVERSIONREPORTDATARESPONSE, SocketID)
                    l_SeqNo += 1

                Loop
            Else
                ' Uses the request's own MsgCd, and Exit Sub leaves before any chunk is built.
                SendErrorMsg(SocketID, "No Data", MsgCd)
                Exit Sub
            End If


        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process Welvinor Position Conversion Report Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the Active column into the ScripName field of 200-entry stCommodityLatestSPANData
    ''' packets. Unlike the report handlers, it decrements PktCount before each intermediate send,
    ''' so 450 rows produce PktCount 2, 1 and then 0. Neither a failed status nor an exception sends
    ''' anything back to the client.
    ''' </summary>
    Public Sub ProcessTickersoundRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim oReq As ClientPosnRequest = New ClientPosnRequest
            oReq = Bytes2Struct(Bytes2Process, oReq.GetType)
            Dim ofr As FuncResponse = g_oBusLogic.getTickerSound(oReq)
            If ofr.bStatus = True Then
                Dim dtSPANData As New DataTable : dtSPANData = ofr.oRetObject
                Dim oSPANData As stCommodityLatestSPANResponse
                oSPANData.stCommSPANdata = New stCommodityLatestSPANData(199) {}
                oSPANData.PktCount = Math.Ceiling(dtSPANData.Rows.Count / 200)
                For l_IDx As Integer = 0 To dtSPANData.Rows.Count - 1
                    Dim iPktsCntr As Integer = l_IDx Mod 200
                    ' Active is assigned to ScripName through implicit conversion. A DBNull here
                    ' throws into the Catch, which only logs.
                    oSPANData.stCommSPANdata(iPktsCntr).ScripName = dtSPANData.Rows(l_IDx).Item("Active")

                    ' Same rule as the reports, with batches of 200: an intermediate send happens
                    ' only when more rows follow.
                    If ((l_IDx + 1) Mod 200 = 0) Then
                        If l_IDx <> dtSPANData.Rows.Count - 1 Then
                            oSPANData.PktCount -= 1
                            SendData2Clients(oSPANData, MessageCodes.GETTICKERSOUNDRESPONSE, SocketID)
                            oSPANData.stCommSPANdata = New stCommodityLatestSPANData(199) {}
                        End If
                    End If
                Next
                oSPANData.PktCount = 0
                SendData2Clients(oSPANData, MessageCodes.GETTICKERSOUNDRESPONSE, SocketID)

            Else
                ' On a failed status the client gets neither data nor an error message.
                Exit Sub
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends customer trades with the same byte conversion and 10000-byte chunking as the position
    ''' conversion handler, on the customer trade response code. The business call returns the
    ''' DataTable directly.
    ''' </summary>
    Public Sub ProcessCustomerTradeRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)

        Try

            Dim oPosnReq As ClientPosnRequest = New ClientPosnRequest
            Dim fsObj As New ClassLibrary.clsFileIO
            oPosnReq = Bytes2Struct(Bytes2Process, oPosnReq.GetType)
            Dim dtRetTable As New DataTable

            dtRetTable = g_oBusLogic.GetCustomerTrade(oPosnReq)

            ' One row is enough here. An empty table is answered with "No Data".
            If dtRetTable.Rows.Count >= 1 Then

                Dim l_bteArr() As Byte = fsObj.CompressDataTable(dtRetTable)
                Dim l_FileSize As Long = l_bteArr.Length
                ' Same sizing as the position conversion handler: FileSize \ 9999 plus one slot,
                ' enough for every chunk the loop produces.
                Dim l_oFileArr(CInt(l_FileSize \ 9999)) As mdlCustom.FileData
                Dim l_SeqNo As Integer = 0
                Dim l_NoOfBytes2Send As Long = 0

                Do While l_NoOfBytes2Send < l_FileSize
                    Dim l_TempArr(9999) As Byte
                    Array.Copy(l_bteArr, l_TempArr, System.Math.Min(l_TempArr.Length, l_bteArr.Length))

                    l_oFileArr(l_SeqNo).NoOfBytes = System.Math.Min(l_TempArr.Length, l_bteArr.Length)
                    l_NoOfBytes2Send += l_oFileArr(l_SeqNo).NoOfBytes

                    l_oFileArr(l_SeqNo).SeqNo = l_SeqNo
                    l_oFileArr(l_SeqNo).FileSize = l_FileSize
                    l_oFileArr(l_SeqNo).FileName = "MyDt1"
                    l_oFileArr(l_SeqNo).FileContent = l_TempArr

                    l_oFileArr(l_SeqNo).DownloadComplete = (l_NoOfBytes2Send = l_FileSize)
                    ' Chunks after the first rely on ChopOff returning the unsent remainder at the
                    ' front of the array, because the copy above always starts at index 0.
                    If l_bteArr.Length > l_TempArr.Length Then l_bteArr = ClientServer.mdlCommon.ChopOff(l_bteArr, l_TempArr.Length)

                    ' Each chunk is sent as soon as it is built. SeqNo starts at 0 and rises by
                    ' one per chunk.
                    SendData2Clients(l_oFileArr(l_SeqNo), MessageCodes.GETCUSTOMERTRADEDATARESPONSE, SocketID)
                    l_SeqNo += 1

                Loop
            Else
                SendErrorMsg(SocketID, "No Data", Msgcd)
                Exit Sub
            End If

        Catch ex As Exception
            ' Errors are logged and reported to the client.
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process Customer Trade Request", Msgcd)

        End Try

    End Sub

End Module
