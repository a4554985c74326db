' Answers client requests for commodity position data. Each public handler turns the received
' bytes into a ClientPosnRequest, asks g_oBusLogic for the data, and sends the rows back to the
' requesting socket. The position-limit and NCDEX position handlers send the rows in packets of
' 100 entries, and the ITM/OTM handler sends a whole table in one call. The packet handlers stamp
' each packet with a Pktcount equal to the number of packets still to follow, so the last packet
' carries 0. Failures from the business layer and any exceptions are answered with an error
' message that uses the caller's message code, and exceptions are also logged.
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlCommon
Imports ClientServer.mdlCommon
Imports xHawkEyeStructures.mdlConstants
Imports xHawkEyeStructures.mdlStructMCX
Imports xHawkEyeStructures.mdlStructNCDEX
Imports ClassLibrary.mdlStructure
Imports ClassLibrary.clsFileIO

Partial Module mdlReq_MCXNCDEX

    ''' <summary>
    ''' Sends contract-wise position limits. One packet structure is reused for every batch.
    ''' Pktcount starts at ceiling(rows/100), drops by one before each full batch is sent inside the
    ''' loop, and is set to 0 for the final send. For 250 rows it starts at 3, goes out as 2 after
    ''' row 99 and as 1 after row 199, and rows 200–249 then go out with 0. With no rows, one packet
    ''' of default entries with Pktcount 0 is still sent.
    ''' </summary>
    Public Sub ProcessCurrPosnLimitContractWiseRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim oClientPosnRequest As New ClientPosnRequest
            Dim oRes As FuncResponse
            oClientPosnRequest = CType(Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType), ClientPosnRequest)
            oRes = g_oBusLogic.CurrGetContractWisePositionLimit(oClientPosnRequest)
            If oRes.bStatus = True Then
                Dim _CommPosnLimitDt As New DataTable
                Dim _Pkt As stCommodityPositionLimitDataResponse
                Dim _PktRow As Integer
                _CommPosnLimitDt = CType(oRes.oRetObject, DataTable)
                _Pkt = New stCommodityPositionLimitDataResponse
                ' ReDim gives 100 default-valued slots, indices 0 to 99, which is the fixed size
                ' of one batch.
                ReDim _Pkt.stPosnLimitData(100 - 1)
                _Pkt.Pktcount = Math.Ceiling(_CommPosnLimitDt.Rows.Count / 100)
                For i = 0 To _CommPosnLimitDt.Rows.Count - 1
                    ' The slot index wraps at 100, so row 137 lands in slot 37 of the second
                    ' packet.
                    _PktRow = i Mod 100
                    With _Pkt.stPosnLimitData(_PktRow)
                        .Exch = _CommPosnLimitDt.Rows(i).Item("Exch").ToString.Trim
                        .ClientCode = _CommPosnLimitDt.Rows(i).Item("ClientCode").ToString.Trim
                        ' ScripName carries the ScripCodeNse column here, trimmed like the other
                        ' text fields.
                        .ScripName = _CommPosnLimitDt.Rows(i).Item("ScripCodeNse").ToString.Trim
                        ' Numbers are sent as Long scaled by 100 to keep two decimals, so a
                        ' LongQtyPerC of 12.34 goes out as 1234. A value that cannot be converted
                        ' raises an exception. The Catch then sends the generic error, which can
                        ' come after earlier packets have already been sent.
                        .LongQty = CLng(_CommPosnLimitDt.Rows(i).Item("LongQty") * 100)
                        .LongQtyPerC = CLng(_CommPosnLimitDt.Rows(i).Item("LongQtyPerC") * 100)
                        .ShortQty = CLng(_CommPosnLimitDt.Rows(i).Item("ShortQty") * 100)
                        .ShortQtyPerC = CLng(_CommPosnLimitDt.Rows(i).Item("ShortQtyPerC") * 100)
                        .QtyAllowed = CLng(_CommPosnLimitDt.Rows(i).Item("QtyAllowed") * 100)
                        .OpenInterest = CLng(_CommPosnLimitDt.Rows(i).Item("OpenInterest") * 100)
                        ' This column is optional. When it is absent, the slot keeps the default
                        ' value it got from the last ReDim.
                        If _CommPosnLimitDt.Columns.IndexOf("OpenInterestPerc") <> -1 Then
                            .OpenInterestPerc = CLng(_CommPosnLimitDt.Rows(i).Item("OpenInterestPerc") * 100)
                        End If
                    End With
                    ' This is true after every hundredth row, that is, just after slot 99 has been
                    ' filled.
                    If (i + 1) Mod 100 = 0 Then
                        ' A batch that ends on the last row is not sent here. The send after the
                        ' loop delivers it with Pktcount 0, so 200 rows give exactly two packets
                        ' and no empty trailing packet.
                        If i <> _CommPosnLimitDt.Rows.Count - 1 Then
                            _Pkt.Pktcount = _Pkt.Pktcount - 1
                            SendData2Clients(_Pkt, MsgCd, SocketID)
                            ' Clearing the batch stops rows from the previous packet from carrying
                            ' over into a shorter final one.
                            ReDim _Pkt.stPosnLimitData(100 - 1)
                        End If
                    End If
                Next
                ' Zero marks the last packet, however many packets were sent before it.
                _Pkt.Pktcount = 0
                SendData2Clients(_Pkt, MsgCd, SocketID)
            Else
                ' When the business layer fails, its own message text is sent back with the
                ' caller's message code.
                SendErrorMsg(SocketID, oRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Position Limit Contract Wise Data Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same batching and Pktcount scheme as the contract-wise handler, but with the
    ''' member-wise query. It also sends Expiry and the raw ScripName column, and it copies text
    ''' fields without trimming them.
    ''' </summary>
    Public Sub ProcessCommTMemberWisePosnLimitRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim oClientPosnRequest As New ClientPosnRequest
            Dim oRes As FuncResponse
            oClientPosnRequest = CType(Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType), ClientPosnRequest)
            oRes = g_oBusLogic.GetTMemberWisePositionLimit(oClientPosnRequest)
            If oRes.bStatus = True Then
                Dim _CommPosnLimitDt As New DataTable
                Dim _Pkt As stCommodityPositionLimitDataResponse
                Dim _PktRow As Integer
                _CommPosnLimitDt = CType(oRes.oRetObject, DataTable)
                _Pkt = New stCommodityPositionLimitDataResponse
                ReDim _Pkt.stPosnLimitData(100 - 1)
                _Pkt.Pktcount = Math.Ceiling(_CommPosnLimitDt.Rows.Count / 100)
                For i = 0 To _CommPosnLimitDt.Rows.Count - 1
                    _PktRow = i Mod 100
                    With _Pkt.stPosnLimitData(_PktRow)
                        .ClientCode = CStr(_CommPosnLimitDt.Rows(i).Item("ClientCode"))
                        .Exch = CStr(_CommPosnLimitDt.Rows(i).Item("Exch"))
                        ' Expiry must convert to a date. If it does not, the exception ends the
                        ' reply with the error message.
                        .Expiry = D2N(CDate(_CommPosnLimitDt.Rows(i).Item("Expiry")))
                        .ScripName = CStr(_CommPosnLimitDt.Rows(i).Item("ScripName"))
                        .LongQty = CLng(_CommPosnLimitDt.Rows(i).Item("LongQty") * 100)
                        .LongQtyPerC = CLng(_CommPosnLimitDt.Rows(i).Item("LongQtyPerC") * 100)
                        .ShortQty = CLng(_CommPosnLimitDt.Rows(i).Item("ShortQty") * 100)
                        .ShortQtyPerC = CLng(_CommPosnLimitDt.Rows(i).Item("ShortQtyPerC") * 100)
                        .QtyAllowed = CLng(_CommPosnLimitDt.Rows(i).Item("QtyAllowed") * 100)
                        .OpenInterest = CLng(_CommPosnLimitDt.Rows(i).Item("OpenInterest") * 100)
                        ' LongOI, ShortOI and OIAllowed are each filled only when the table has
                        ' that column. Like the other numbers, they are scaled by 100.
                        If _CommPosnLimitDt.Columns.IndexOf("LongOI") <> -1 Then
                            .LongOI = CLng(_CommPosnLimitDt.Rows(i).Item("LongOI") * 100)
                        End If
                        If _CommPosnLimitDt.Columns.IndexOf("ShortOI") <> -1 Then
                            .ShortOI = CLng(_CommPosnLimitDt.Rows(i).Item("ShortOI") * 100)
                        End If
                        If _CommPosnLimitDt.Columns.IndexOf("OIAllowed") <> -1 Then
                            .OIAllowed = CLng(_CommPosnLimitDt.Rows(i).Item("OIAllowed") * 100)
                        End If
                    End With
                    If (i + 1) Mod 100 = 0 Then
                        If i <> _CommPosnLimitDt.Rows.Count - 1 Then
                            _Pkt.Pktcount = _Pkt.Pktcount - 1
                            SendData2Clients(_Pkt, MsgCd, SocketID)
                            ReDim _Pkt.stPosnLimitData(100 - 1)
                        End If
                    End If
                Next
                ' A table of exactly 100 rows gives one packet, sent here with Pktcount 0, because
                ' the in-loop send skips the batch that ends on the last row.
                _Pkt.Pktcount = 0
                SendData2Clients(_Pkt, MsgCd, SocketID)
            Else
                SendErrorMsg(SocketID, oRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Member Wise Position Limit Data Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Returns ITM/OTM data as a whole DataTable in one call rather than in fixed 100-entry
    ''' packets.
    ''' </summary>
    Public Sub ProcessCommITMOTMRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim oClientPosnRequest As New ClientPosnRequest
            Dim oFIO As New clsFileIO
            oClientPosnRequest = CType(Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType), ClientPosnRequest)
            Dim dt As New DataTable
            dt = g_oBusLogic.GetCommITMOTM(oClientPosnRequest)

            ' A reply with data uses the fixed CMX_ITM_OTM_RESPONSE code. The "No Data" reply for
            ' an empty table uses the code passed in by the caller.
            If dt.Rows.Count >= 1 Then
                SendDt2Client(SocketID, dt, MessageCodes.CMX_ITM_OTM_RESPONSE)

            Else
                SendErrorMsg(SocketID, "No Data", Msgcd)
            End If
        Catch ex As Exception
            ' On an exception the log records it and the client gets an error message.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process ITM OTM Request", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams one client's NCDEX positions with beginning-of-day values. The segment argument,
    ''' trimmed, replaces whatever segment came in the request bytes. The request is recorded on the
    ''' grid under the client code before the result is checked, so failed requests appear there
    ''' too.
    ''' </summary>
    Public Sub ProcessNCDEXClientPosnBODRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal Msgcd As MessageCodes)
        Dim oRes As New FuncResponse
        Try
            Dim oClientPosnRequest As New ClientPosnRequest
            oClientPosnRequest = CType(Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType), ClientPosnRequest)
            oClientPosnRequest.Segment = Trim(segment)
            oRes = g_oBusLogic.GetCommodityClPosnBod(oClientPosnRequest)
            UpdateGrid(SocketID, "NCDEX BOD Posn Req For " & oClientPosnRequest.ClientCode.Trim, "", "", "")

            If oRes.bStatus = True Then
                Dim clientDetails As stClientDetails = CType(oRes.oRetObject, stClientDetails)
                Dim bPktRem As Boolean = False
                Dim pktRes As New stMCXClientPosnResponse
                ' Pktcount is the number of packets still to follow the current one. For example,
                ' 250 rows give 3, and the three packets go out carrying 2, 1 and 0.
                Dim pktCount As Integer = Math.Ceiling(clientDetails.dtClientData.Rows.Count / 100)
                pktRes.Pktcount = pktCount
                ReDim pktRes.stMCXBaseData(99)
                ' LedgerBal is set only once. The later ReDim replaces only the row array, so
                ' every packet carries the same balance.
                pktRes.LedgerBal = clientDetails.LedgerBal
                Dim dtTemp As DataTable = clientDetails.dtClientData
                Dim iPrice As Integer = 0
                For i = 0 To dtTemp.Rows.Count - 1
                    ' iPrice is the next free slot. When it reaches 99, the current row fills the
                    ' last slot and the full 100-row packet is sent at once. The check runs before
                    ' the row is added, whereas the position-limit handlers check after filling.
                    If iPrice = 99 Then
                        'can move to the packet
                        bPktRem = False
                        pktCount -= 1
                        pktRes.Pktcount = pktCount
                        ConvertDtSttoStruMCX(pktRes, dtTemp.Rows(i), iPrice, False)
                        SendData2Clients(pktRes, MessageCodes.NCDEX_BOD_POSN_RESPONSE, SocketID)
                        ' A fresh array stops rows from the sent packet from appearing in the
                        ' next, possibly shorter, packet.
                        ReDim pktRes.stMCXBaseData(99)
                        iPrice = 0
                    Else
                        'add to the packet
                        bPktRem = True
                        ' Within each batch, rows go into slots 0 to 98. bPktRem records that a
                        ' partial packet has not been sent yet.
                        ConvertDtSttoStruMCX(pktRes, dtTemp.Rows(i), iPrice, False)
                        iPrice += 1
                    End If
                Next

                'send remaining packet whcih has less than 100
                If bPktRem Then
                    ' Only a partial batch reaches this point. With exactly 100 rows, the single
                    ' packet was sent in the loop with Pktcount 0 and bPktRem is False. With no
                    ' rows, nothing is sent at all, unlike the position-limit handlers.
                    pktCount -= 1
                    pktRes.Pktcount = pktCount
                    SendData2Clients(pktRes, MessageCodes.NCDEX_BOD_POSN_RESPONSE, SocketID)
                End If
            Else
                ' Data packets use a fixed response code, but error replies use the code supplied
                ' by the caller.
                SendErrorMsg(SocketID, oRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process NCDEX Client Position With BOD Request", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Follows the same flow as ProcessNCDEXClientPosnBODRequest, including the grid entry and the
    ''' 100-row packets with a countdown Pktcount. Its data packets carry
    ''' NCDEX_BOD_POSN_RESPONSE_NEW.
    ''' </summary>
    Public Sub ProcessNCDEXClientPosnBODNewRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal Msgcd As MessageCodes)
        Dim oRes As New FuncResponse
        Try
            Dim oClientPosnRequest As New ClientPosnRequest
            oClientPosnRequest = CType(Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType), ClientPosnRequest)
            oClientPosnRequest.Segment = Trim(segment)
            oRes = g_oBusLogic.GetCommodityClPosnBod(oClientPosnRequest)
            UpdateGrid(SocketID, "NCDEX BOD Posn Req For " & oClientPosnRequest.ClientCode.Trim, "", "", "")

            If oRes.bStatus = True Then
                Dim clientDetails As stClientDetails = CType(oRes.oRetObject, stClientDetails)
                Dim bPktRem As Boolean = False
                Dim pktRes As New stMCXClientPosnResponse
                Dim pktCount As Integer = Math.Ceiling(clientDetails.dtClientData.Rows.Count / 100)
                pktRes.Pktcount = pktCount
                ReDim pktRes.stMCXBaseData(99)
                pktRes.LedgerBal = clientDetails.LedgerBal
                Dim dtTemp As DataTable = clientDetails.dtClientData
                Dim iPrice As Integer = 0
                For i = 0 To dtTemp.Rows.Count - 1
                    ' The slot check runs before the row is added, so row 99 fills slot 99 and
                    ' that packet goes out at once. For 150 rows this gives one packet with
                    ' Pktcount 1, then 50 rows with Pktcount 0.
                    If iPrice = 99 Then
                        'can move to the packet
                        bPktRem = False
                        pktCount -= 1
                        pktRes.Pktcount = pktCount
                        ConvertDtSttoStruMCX(pktRes, dtTemp.Rows(i), iPrice, False)
                        SendData2Clients(pktRes, MessageCodes.NCDEX_BOD_POSN_RESPONSE_NEW, SocketID)
                        ReDim pktRes.stMCXBaseData(99)
                        iPrice = 0
                    Else
                        'add to the packet
                        bPktRem = True
                        ConvertDtSttoStruMCX(pktRes, dtTemp.Rows(i), iPrice, False)
                        iPrice += 1
                    End If
                Next

                'send remaining packet whcih has less than 100
                If bPktRem Then
                    pktCount -= 1
                    pktRes.Pktcount = pktCount
                    SendData2Clients(pktRes, MessageCodes.NCDEX_BOD_POSN_RESPONSE_NEW, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, oRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process NCDEX Client Position With BOD Request", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same request handling and packet loop as the per-client BOD handlers. It sends with
    ''' NCDEX_ALL_POSN_BOD_RESPONSE and makes no grid entry.
    ''' </summary>
    Public Sub ProcessNCDEXALLClientPosnBODPosnRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal msgcd As MessageCodes)
        Dim oRes As New FuncResponse
        Try
            Dim oClientPosnRequest As New ClientPosnRequest
            oClientPosnRequest = CType(Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType), ClientPosnRequest)
            oClientPosnRequest.Segment = Trim(segment)
            oRes = g_oBusLogic.GetCommodityClPosnBod(oClientPosnRequest)

            If oRes.bStatus = True Then
                Dim clientDetails As stClientDetails = CType(oRes.oRetObject, stClientDetails)
                Dim bPktRem As Boolean = False
                Dim pktRes As New stMCXClientPosnResponse
                Dim pktCount As Integer = Math.Ceiling(clientDetails.dtClientData.Rows.Count / 100)
                pktRes.Pktcount = pktCount
                ReDim pktRes.stMCXBaseData(99)
                pktRes.LedgerBal = clientDetails.LedgerBal
                Dim dtTemp As DataTable = clientDetails.dtClientData
                Dim iPrice As Integer = 0
                For i = 0 To dtTemp.Rows.Count - 1
                    If iPrice = 99 Then
                        'can move to the packet
                        bPktRem = False
                        pktCount -= 1
                        pktRes.Pktcount = pktCount
                        ConvertDtSttoStruMCX(pktRes, dtTemp.Rows(i), iPrice, False)
                        SendData2Clients(pktRes, MessageCodes.NCDEX_ALL_POSN_BOD_RESPONSE, SocketID)
                        ReDim pktRes.stMCXBaseData(99)
                        iPrice = 0
                    Else
                        'add to the packet
                        bPktRem = True
                        ConvertDtSttoStruMCX(pktRes, dtTemp.Rows(i), iPrice, False)
                        iPrice += 1
                    End If
                Next

                'send remaining packet whcih has less than 100
                If bPktRem Then
                    pktCount -= 1
                    pktRes.Pktcount = pktCount
                    SendData2Clients(pktRes, MessageCodes.NCDEX_ALL_POSN_BOD_RESPONSE, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, oRes.Msg, msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process NCDEX All Client Position With BOD Request", msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Fills slot iRow of an NCDEX response from a data row. The header fields BranchCode,
    ''' ClientCode and Category are overwritten on every call, so after a packet is filled they hold
    ''' the last converted row's values. Any error, including an iRow outside the array, is only
    ''' logged. The slot is then left partly filled and the caller is not told.
    ''' </summary>
    Public Sub ConvertDttoStructNCDEX(ByRef oRes As stNCDEXClientPosnResponse, ByVal DtRow As DataRow, ByVal iRow As Integer, Optional ByVal isBod As Boolean = False)
        ' ScripCode is declared inside the Sub, so it starts at 0 on each call. A non-numeric
        ' ScripCodeNSE therefore leaves TokenNo at 0, while NSEScripCode still receives the raw
        ' text.
        Dim ScripCode As Integer
        Try
            oRes.BranchCode = DtRow("BranchID").ToString
            oRes.ClientCode = CStr(DtRow.Item("ClientCode"))
            oRes.Category = CStr(DtRow.Item("Category"))
            If IsNumeric(CStr(DtRow.Item("ScripCodeNSE"))) Then
                ScripCode = CInt(DtRow.Item("ScripCodeNSE"))
            End If
            ' ClientCode and BranchID are copied into the slot only when the table has those
            ' columns.
            If DtRow.Table.Columns.IndexOf("ClientCode") <> -1 Then
                oRes.stNCDEXBaseData(iRow).ClientCode = CStr(DtRow.Item("ClientCode"))
            End If
            If DtRow.Table.Columns.IndexOf("BranchID") <> -1 Then
                oRes.stNCDEXBaseData(iRow).BranchID = DtRow.Item("BranchID").ToString
            End If
            ' Category, SymbolSeries, BOD, Rate, BuyQty, SellQty and LastRate are read without a
            ' column check. A missing column or an unconvertible value raises an exception, and
            ' fields after that point stay unfilled.
            oRes.stNCDEXBaseData(iRow).Category = CStr(DtRow.Item("Category"))
            oRes.stNCDEXBaseData(iRow).TokenNo = ScripCode
            oRes.stNCDEXBaseData(iRow).NSEScripCode = CStr(DtRow.Item("ScripCodeNSE")) 'ScripCode
            oRes.stNCDEXBaseData(iRow).Exchange = getStrDataIFColExists(DtRow, "Exchange")
            oRes.stNCDEXBaseData(iRow).Qtyunit = getStrDataIFColExists(DtRow, "QuantityUnit")
            oRes.stNCDEXBaseData(iRow).Price_Numerator = getNumDataIFColExists(DtRow, "Price_Numerator")
            oRes.stNCDEXBaseData(iRow).Price_Denominator = getNumDataIFColExists(DtRow, "Price_Denominator")
            oRes.stNCDEXBaseData(iRow).SymbolSeries = CStr(DtRow.Item("SymbolSeries"))
            oRes.stNCDEXBaseData(iRow).BOD = CInt(DtRow.Item("BOD"))
            oRes.stNCDEXBaseData(iRow).Rate = CSng(DtRow.Item("Rate"))
            oRes.stNCDEXBaseData(iRow).BuyQty = CLng(DtRow.Item("BuyQty"))
            ' BuyPrice fills both BuyPrice and BuyAvgRate.
            If DtRow.Table.Columns.IndexOf("BuyPrice") <> -1 Then
                oRes.stNCDEXBaseData(iRow).BuyPrice = CSng(DtRow.Item("BuyPrice"))
            End If
            If DtRow.Table.Columns.IndexOf("BuyPrice") <> -1 Then
                oRes.stNCDEXBaseData(iRow).BuyAvgRate = CSng(DtRow.Item("BuyPrice"))
            End If
            oRes.stNCDEXBaseData(iRow).SellQty = CLng(DtRow.Item("SellQty"))
            If DtRow.Table.Columns.IndexOf("SellPrice") <> -1 Then
                oRes.stNCDEXBaseData(iRow).SellPrice = CSng(DtRow.Item("SellPrice"))
            End If
            oRes.stNCDEXBaseData(iRow).LastRate = CSng(DtRow.Item("LastRate"))
            ' Margin, expiry, strike price and option type are filled only when the table has the
            ' SpanMgn column. A DBNull margin becomes 0, and a DBNull Inst becomes an empty
            ' OptType.
            If DtRow.Table.Columns.IndexOf("SpanMgn") <> -1 Then
                If DtRow.Item("SPANMgn") Is DBNull.Value Then
                    oRes.stNCDEXBaseData(iRow).SPANMgn = 0
                Else
                    oRes.stNCDEXBaseData(iRow).SPANMgn = CSng(DtRow.Item("SPANMgn"))
                End If
                ' Expiry is skipped when the value is not a date, so the slot keeps its earlier
                ' value.
                If DtRow.Table.Columns.IndexOf("Expiry") <> -1 AndAlso IsDate(DtRow("Expiry")) Then
                    oRes.stNCDEXBaseData(iRow).Expiry = D2N(CDate(DtRow.Item("Expiry")))
                End If
                oRes.stNCDEXBaseData(iRow).StrikePrice = getNumDataIFColExists(DtRow, "StrikePrice")
                If DtRow.Item("Inst") Is DBNull.Value Then
                    oRes.stNCDEXBaseData(iRow).OptType = ""
                Else
                    oRes.stNCDEXBaseData(iRow).OptType = CStr(DtRow.Item("Inst"))
                End If
            End If
            ' These values are narrowed to Single, and MktLot is narrowed to Long.
            oRes.stNCDEXBaseData(iRow).BODValue = CSng(getDecDataIFColExists(DtRow, "BODValue"))
            oRes.stNCDEXBaseData(iRow).BuyValue = CSng(getDecDataIFColExists(DtRow, "BuyValue"))
            oRes.stNCDEXBaseData(iRow).SellValue = CSng(getDecDataIFColExists(DtRow, "SellValue"))
            oRes.stNCDEXBaseData(iRow).NetValue = CSng(getDecDataIFColExists(DtRow, "NetValue"))
            oRes.stNCDEXBaseData(iRow).MktLot = CLng(getDecDataIFColExists(DtRow, "MktLot"))

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
End Module
