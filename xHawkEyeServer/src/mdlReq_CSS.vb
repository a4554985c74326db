Imports xHawkEyeStructures
Imports ClassLibrary
Imports ClassLibrary.mdlStructure
Imports xHawkEyeDataLayer
Imports ClientServer
Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeStructures.mdlStructNCDEX
Imports xHawkEyeStructures.mdlStructMcx
Imports xHawkEyeStructures.mdlCSS_Structures
Imports xHawkEyeStructures.clsDashBoardStructures

''' <summary>
''' Turns binary client requests arriving on a socket into replies sent back to that same socket.
''' ProcessBytesRes_CSS picks a handler by message code. Each handler decodes the raw bytes again
''' with Bytes2Struct and asks g_oclsDashBoard or g_oBusLogic for a FuncResponse. On success it maps
''' the response's DataTable into a reply structure and sends it with SendData2Clients; on failure
''' it passes the message to SendCSSMsg or SendInfoMsg. Multi-row results are cut into fixed-size
''' packets, marked either by a Pktcount that counts down to 0 on the last packet or by a
''' SendComplete flag. The ConvertDtStto* helpers fill one packet slot per row and rethrow, so the
''' calling handler's catch reports any row failure.
''' </summary>
Public Module mdlReq_CSS

    ''' <summary>
    ''' Routes one decoded message by its code. It returns False only on the Case Else path and True
    ''' for every handled code. An exception caught here is logged and reported to the socket, but
    ''' bRet stays True, so a failed dispatch still counts as handled. Every handler called below
    ''' has its own catch, so this outer one is reached by failures in this method's own steps, such
    ''' as Bytes2Struct or GetClientRequest for the combined client-data request.
    ''' </summary>
    Public Function ProcessBytesRes_CSS(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes) As Boolean
        Dim bRet As Boolean = True
        Try

            Select Case Msgcd
                Case MessageCodes.GET_CSS_ReqClientData
                    Dim USerLoginData As New stClientRequest
                    Dim USerLoginRes As New FuncResponse
                    Dim resreq As String = ""

                    ' The request is decoded here only for the mapping check; each handler below
                    ' decodes the same bytes again for itself.
                    USerLoginData = DirectCast(Bytes2Struct(BytesRes, USerLoginData.GetType), stClientRequest)

                    ' Gate for the combined client view: unless GetClientRequest returns True,
                    ' none of the seven data handlers runs and only the mapping message is sent.
                    If g_oclsDashBoard.GetClientRequest(USerLoginData) = True Then

                        ' Seven replies go out in this fixed order, each under its own reply code:
                        ' holdings, naked-sell positions, margin, personal details, trade counts,
                        ' limits, then ledger balances. Each handler catches and reports its own
                        ' errors, so one failing (for example on an empty margin table) sends an
                        ' error message and the later handlers still run. The Msgcd passed on is
                        ' GET_CSS_ReqClientData, so error replies that carry a code carry this
                        ' one, not a per-handler code.
                        ProcessCSSClientHoldingDataRequest(BytesRes, SocketID, Msgcd)
                        ProcessClientNakedSellDataRequest(BytesRes, SocketID, Msgcd)
                        ProcessCSS_ClientMgnReq(BytesRes, SocketID, Msgcd)
                        ProcessClientPersonalDetailsRequest(BytesRes, SocketID, Msgcd)
                        ProcessCSS_TradesReq(BytesRes, SocketID, Msgcd)
                        ProcessCSS_LimitDetailsReq(BytesRes, SocketID, Msgcd)
                        ProcessLedgerBalancesRequest(BytesRes, SocketID, Msgcd)
                    Else
                        USerLoginRes.Msg = "Client Code  Is Not Mapped Under Your Hierarchy"
                        SendCSSMsg(SocketID, USerLoginRes.Msg)
                    End If

                Case MessageCodes.CSS_HoldingDATA
                    ProcessCSSClientHoldingDataRequest(BytesRes, SocketID, Msgcd)
                ' Both request codes share one handler. The reply code is chosen inside
                ' ProcessClientAllDataReq from the request's Seg field, not from which of these
                ' two codes arrived.
                Case MessageCodes.GET_CLIENTALLDATAREQ
                    ProcessClientAllDataReq(BytesRes, SocketID, Msgcd)
                Case MessageCodes.GET_CSS_CASH_FNO_POSNBOD
                    ProcessClientAllDataReq(BytesRes, SocketID, Msgcd)
                ' Each of these segment strings replaces whatever segment the client put in its
                ' request, because the position handlers overwrite the decoded Segment with the
                ' argument.
                Case MessageCodes.GET_NSESX_CLIENT_POSN_BOD
                    ProcessClientNSESX(BytesRes, SocketID, "NSE-SX", Msgcd)
                Case MessageCodes.GET_MCXSX_CLIENT_POSN_BOD
                    ProcessClientMCXSX(BytesRes, SocketID, "MCX-SX", Msgcd)
                Case MessageCodes.GET_TRADESREQ
                    ProcessClientTradesReq(BytesRes, SocketID, Msgcd)
                ' This code routes to the NCDEX handler. The same GetCommodityClPosnBod fetch
                ' serves the MCX, NSE-SX and MCX-SX paths, which differ only in segment string,
                ' reply structure and packet size.
                Case MessageCodes.GET_CSS_CLIENT_POSN_BOD
                    ProcessNCDEXClientPosnBODRequest(BytesRes, SocketID, "NCDEX", Msgcd)
                Case MessageCodes.GET_MCX_CLIENT_POSN_BOD
                    ProcessMCXClientPosnBODRequest(BytesRes, SocketID, "MCX", Msgcd)
                Case MessageCodes.GET_CSSCLIENTDETAILS
                    ProcessClientDetailsRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.CSS_TRADES_REQ
                    ProcessCSS_TradesReq(BytesRes, SocketID, Msgcd)
                Case MessageCodes.CSS_CLIENTMGN_REQ
                    ProcessCSS_ClientMgnReq(BytesRes, SocketID, Msgcd)
                Case MessageCodes.GET_CSS_NAKEDSELL_DATA
                    ProcessClientNakedSellDataRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.GET_CLIENT_REMARK_DETAILS
                    ProcessclientRemarkDetailsRequest(BytesRes, SocketID, Msgcd)

                ' An unrecognized code sends nothing to the socket and only makes the method
                ' return False.
                Case Else
                    bRet = False
            End Select
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Failed to Process 'ProcessBytesRes_CSS'", Msgcd)
        End Try
        Return bRet
    End Function
    ''' <summary>
    ''' Sends a client's contact and bank fields as one stCSS_ClientDetData under CSS_CLIENTDETAILS.
    ''' It uses the same GetClientPersonalDetails query as ProcessClientPersonalDetailsRequest, but
    ''' fills a different set of fields and replies under a different code.
    ''' </summary>
    Private Sub ProcessClientDetailsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, Msgcd As MessageCodes)

        Dim oClientDetails As New ClientDetails

        Try
            Dim oTradePosnReq As New stClientRequest
            oTradePosnReq = DirectCast(Bytes2Struct(Bytes2Process, oTradePosnReq.GetType), stClientRequest)

            Dim oMsgCodeRes As FuncResponse = g_oclsDashBoard.GetClientPersonalDetails(oTradePosnReq)
            If oMsgCodeRes.bStatus = True Then
                Dim dt As DataTable = New DataTable
                dt = DirectCast(oMsgCodeRes.oRetObject, DataTable)
                Dim stCSSClClientDetails As New stCSS_ClientDetData
                With stCSSClClientDetails

                    ' Only the first row is read, and an empty table makes Rows(0) throw into the
                    ' catch. CStr throws on DBNull, so a null in any of these twelve columns also
                    ' aborts the reply. The ToString reads in ProcessClientPersonalDetailsRequest
                    ' do not fail this way.
                    .ClientCode = CStr(dt.Rows(0)("ClientCode")).Trim
                    .BranchID = CStr(dt.Rows(0)("BranchId")).Trim
                    .FamilyCode = CStr(dt.Rows(0)("FamilyCode")).Trim
                    .EmailId = CStr(dt.Rows(0)("EmailId")).Trim
                    .PanNo = CStr(dt.Rows(0)("PanNo")).Trim
                    .DPId = CStr(dt.Rows(0)("DPId")).Trim
                    .DPCode = CStr(dt.Rows(0)("DPCode")).Trim
                    .MobNo = CStr(dt.Rows(0)("MobileNumber")).Trim
                    .Introducer = CStr(dt.Rows(0)("Introducer")).Trim
                    .ClientName = CStr(dt.Rows(0)("ClientName")).Trim
                    .BankAccNumber = CStr(dt.Rows(0)("BankAccNo")).Trim
                    .BankAccType = CStr(dt.Rows(0)("BankAccType")).Trim
                End With
                SendData2Clients(stCSSClClientDetails, MessageCodes.CSS_CLIENTDETAILS, SocketID)
            Else
                SendCSSMsg(SocketID, oMsgCodeRes.Msg)
            End If
        Catch ex As Exception
            oClientDetails = Nothing
            ErrorLog(ex)
            SendCSSMsg(SocketID, "Failed to Process 'ProcessClientDetailsRequest'", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Sends branch, category, flag and lineage fields of a client as stCSS_ClientDetData under
    ''' CSS_ClientPersonalDetails. This is the details reply sent within the combined
    ''' GET_CSS_ReqClientData response.
    ''' </summary>
    Private Sub ProcessClientPersonalDetailsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim oClientDetails As New ClientDetails
        Try
            Dim otrdPosnReq As New stClientRequest
            otrdPosnReq = DirectCast(Bytes2Struct(Bytes2Process, otrdPosnReq.GetType), stClientRequest)
            Dim oMsgCodeRes As FuncResponse = g_oclsDashBoard.GetClientPersonalDetails(otrdPosnReq)
            If oMsgCodeRes.bStatus = True Then
                Dim dt As New DataTable
                Dim dr As DataRow
                dt = DirectCast(oMsgCodeRes.oRetObject, DataTable)
                ' Only the first row is used, and an empty table throws into the catch. Reading
                ' through ToString turns a DBNull column into an empty string instead of failing,
                ' so missing values arrive as blank fields.
                dr = dt.Rows(0)
                Dim stCSSClClientDetails As New stCSS_ClientDetData
                With stCSSClClientDetails
                    .BranchID = dr("BranchId").ToString.Trim
                    .BranchName = dr("BranchName").ToString.Trim
                    .ClientCode = dr("ClientCode").ToString.Trim
                    .Category = dr("Category").ToString.Trim
                    .IsDP = dr("IsDP").ToString.Trim
                    .POA = dr("POA").ToString.Trim
                    .LAS = dr("LAS").ToString.Trim
                    .FamilyCode = dr("Familycode").ToString.Trim
                    .PanNo = dr("PanNo").ToString.Trim
                    .MobNo = dr("MobileNumber").ToString.Trim
                    .DPId = dr("DPId").ToString.Trim
                    .Lineage = dr("Lineage").ToString.Trim
                    .BackOffCode = dr("BackOfficeCode").ToString.Trim
                End With
                SendData2Clients(stCSSClClientDetails, MessageCodes.CSS_ClientPersonalDetails, SocketID)
            Else
                SendCSSMsg(SocketID, oMsgCodeRes.Msg)
            End If
        Catch ex As Exception
            oClientDetails = Nothing
            ErrorLog(ex)
            SendInfoMsg(SocketID, "Failed to Process 'ProcessClPersonalDetReq'", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Sends a client's cash or FNO positions in packets of 30 stClientPositionResponse entries,
    ''' each packet carrying the ledger balance. The reply code depends on the request's Seg value,
    ''' C or F.
    ''' </summary>
    Private Sub ProcessClientAllDataReq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim oResCollection As New FuncResponse

        Try
            Dim oTradePosnReq As New stClientRequest
            oTradePosnReq = DirectCast(Bytes2Struct(Bytes2Process, oTradePosnReq.GetType), stClientRequest)
            ' Seg, trimmed, decides both what getClientAllData is asked for and which reply code
            ' is used below; it is compared exactly with C and F.
            Dim cashOrFNO As String = oTradePosnReq.Seg.Trim

            oResCollection = g_oclsDashBoard.getClientAllData(oTradePosnReq.ClientCode.Trim, "", cashOrFNO, True)

            ' The activity entry is recorded before the result is checked, so failed lookups
            ' appear too.
            Call UpdateGrid(SocketID, "Cash FNO Posn Req For " & oTradePosnReq.ClientCode.Trim(), "", "", "")

            If oResCollection.bStatus = True Then
                Dim oClDetails As stClientDetails = DirectCast(oResCollection.oRetObject, stClientDetails)
                Dim blnIsDataExists As Boolean = False
                Dim oClPosnRes As New stClientPositionResponse

                Dim iPktRecCnt As Integer

                ' Packet count is the row count divided by 30, rounded up: 65 rows give 3. Each
                ' send first decrements this counter, so the three packets carry 2, 1 and 0, and 0
                ' marks the last.
                iPktRecCnt = CInt(Math.Ceiling(CDbl(oClDetails.dtClientData.Rows.Count) / 30))
                oClPosnRes.Pktcount = iPktRecCnt

                ' ReDim with upper bound 29 allocates 30 slots, all at default values. The same
                ' ReDim after each send clears the previous packet's rows.
                ReDim oClPosnRes.stClientPosnRespData(29)

                oClPosnRes.LedgerBalance = oClDetails.LedgerBal

                Dim dt As DataTable = oClDetails.dtClientData

                Dim imod As Integer = 0
                For i = 0 To dt.Rows.Count - 1
                    ' Slot 29 is the thirtieth row of a packet: it is written and the full packet
                    ' is sent in the same step, then the slot counter restarts at 0. Clearing
                    ' blnIsDataExists means that with an exact multiple of 30 rows (say 60) no
                    ' empty trailing packet follows, because the second full packet already
                    ' carried Pktcount 0.
                    If imod = 29 Then
                        blnIsDataExists = False
                        iPktRecCnt = iPktRecCnt - 1
                        oClPosnRes.Pktcount = iPktRecCnt
                        ConvertDtSttoStru(oClPosnRes, dt.Rows(i), imod)

                        ' With any Seg other than C or F, packets are built and counted but never
                        ' sent, so the client receives no position data.
                        If cashOrFNO = "C" Then
                            SendData2Clients(oClPosnRes, MessageCodes.CSS_CASH_FNO_POSN_CSS, SocketID)
                        ElseIf cashOrFNO = "F" Then
                            SendData2Clients(oClPosnRes, MessageCodes.CASH_FNO_POSNBOD_RES, SocketID)
                        End If

                        ReDim oClPosnRes.stClientPosnRespData(29)
                        imod = 0
                    Else
                        ' Rows for slots 0 to 28 only accumulate here; the flag records that the
                        ' current packet holds rows not yet sent.
                        blnIsDataExists = True
                        ConvertDtSttoStru(oClPosnRes, dt.Rows(i), imod)
                        imod = imod + 1
                    End If
                Next

                ' Sends the partly filled last packet, e.g. rows 60 to 64 of 65 in slots 0 to 4,
                ' with the remaining slots at defaults. With no rows the loop never runs, the flag
                ' stays False, and nothing is sent at all.
                If blnIsDataExists = True Then
                    iPktRecCnt = iPktRecCnt - 1
                    oClPosnRes.Pktcount = iPktRecCnt
                    If cashOrFNO = "C" Then
                        SendData2Clients(oClPosnRes, MessageCodes.CSS_CASH_FNO_POSN_CSS, SocketID)
                    ElseIf cashOrFNO = "F" Then
                        SendData2Clients(oClPosnRes, MessageCodes.CASH_FNO_POSNBOD_RES, SocketID)
                    End If
                End If
            Else
                SendCSSMsg(SocketID, oResCollection.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' The catch forwards oResCollection.Msg. After getClientAllData has returned, that is
            ' the lookup's own message; if decoding failed first, it is the message of the freshly
            ' created FuncResponse.
            SendCSSMsg(SocketID, oResCollection.Msg, Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends one set of ledger balances for the request's client code as a ClientLedBals holding a
    ''' single ClientLedBal, under CSS_LEDGERBALS.
    ''' </summary>
    Private Sub ProcessLedgerBalancesRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim oClientDetails As New ClientDetails
        Try
            Dim otrdPosnReq As New stClientRequest
            otrdPosnReq = DirectCast(Bytes2Struct(Bytes2Process, otrdPosnReq.GetType), stClientRequest)
            Dim oMsgCodeRes As FuncResponse = g_oclsDashBoard.GetCSSLedgerBalanceData(otrdPosnReq.ClientCode)
            If oMsgCodeRes.bStatus = True Then
                Dim dt As New DataTable
                dt = DirectCast(oMsgCodeRes.oRetObject, DataTable)
                Dim stCSSLedBal As New ClientLedBals
                ' New ClientLedBal(0) {} declares upper bound 0, so ClDetails(0) is the only
                ' entry.
                stCSSLedBal.ClDetails = New ClientLedBal(0) {}
                With stCSSLedBal.ClDetails(0)
                    ' Amounts leave the server multiplied by 100: a CurrBal of 1523.75 is sent as
                    ' 152375. All nine columns are scaled the same way and only the first row is
                    ' read. A DBNull in any of them makes CDbl throw into the catch.
                    .LedBal = CDbl(dt.Rows(0)("CurrBal")) * 100
                    .T_4 = CDbl(dt.Rows(0)("T_4")) * 100
                    .T_7 = CDbl(dt.Rows(0)("T_7")) * 100
                    .T_15 = CDbl(dt.Rows(0)("T_15")) * 100
                    .T_30 = CDbl(dt.Rows(0)("T_30")) * 100
                    .Cheques = CDbl(dt.Rows(0)("Cheques")) * 100
                    .Unclr_Cheques = CDbl(dt.Rows(0)("Unclr_Cheques")) * 100
                    .Bncd_Chq_30_days = CDbl(dt.Rows(0)("Bncd_Chq_30_days")) * 100
                    .AdjCurrBal = CDbl(dt.Rows(0)("AdjCurrBal")) * 100
                End With

                stCSSLedBal.SendComplete = 1
                SendData2Clients(stCSSLedBal, MessageCodes.CSS_LEDGERBALS, SocketID)
                stCSSLedBal.ClDetails = New ClientLedBal(0) {}
            Else
                SendCSSMsg(SocketID, oMsgCodeRes.Msg)
            End If
        Catch ex As Exception
            oClientDetails = Nothing
            ErrorLog(ex)
            SendInfoMsg(SocketID, "Failed to Process 'ProcessLedgerBalancesRequest'", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Sends a client's holdings in packets of 100 stCSSData entries under CSS_HoldingDATA. Unlike
    ''' the position handlers, it places rows by i Mod 100 and sends a full packet only when more
    ''' rows follow. It always ends with a packet marked Pktcount 0.
    ''' </summary>
    Private Sub ProcessCSSClientHoldingDataRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim oPulseClPosnRes As ClientDetails = New ClientDetails
        Try
            Dim oTradePosnReq As New stClientRequest
            oTradePosnReq = _
                DirectCast(Bytes2Struct(Bytes2Process, oTradePosnReq.GetType), stClientRequest)
            Dim oCSSClPosnRes As FuncResponse = g_oclsDashBoard.GetCSSClientHoldingData(oTradePosnReq)
            If oCSSClPosnRes.bStatus = True Then
                Dim dt As DataTable = New DataTable
                Dim oClDetails As stClientDetails = _
               DirectCast(oCSSClPosnRes.oRetObject, stClientDetails)
                dt = oClDetails.dtClientData

                Dim stCSSClPosn As New stCSSClPosnDataRespone
                ReDim stCSSClPosn.stCSSData(99)
                Dim imod As Integer
                Dim PktCnt As Integer
                ' The initial count is rows / 100 rounded up; / on two Integers gives a Double in
                ' VB, so Ceiling sees the fraction. For 250 rows the count is 3. The packets sent
                ' after rows 100 and 200 carry 2 and 1. The final packet, set explicitly to 0,
                ' holds rows 200 to 249 in slots 0 to 49.
                PktCnt = CInt((Math.Ceiling(dt.Rows.Count / 100)))
                stCSSClPosn.Pktcount = PktCnt
                For i = 0 To dt.Rows.Count - 1
                    Dim ii As Integer
                    ' ii is the slot within the current packet: row 205 goes to slot 5.
                    ii = i Mod 100
                    With stCSSClPosn.stCSSData(ii)
                        .Category = CStr(dt.Rows(i)("AZCat")).Trim
                        .BSEScripCode = CStr(dt.Rows(i)("ScripCode")).Trim
                        .SymbolSeries = CStr(dt.Rows(i)("SymbolSeries")).Trim
                        .DPQty = CInt(dt.Rows(i)("DP"))
                        .BENQty = CInt(dt.Rows(i)("BEN"))
                        .CollQty = CInt(dt.Rows(i)("COLL"))
                        ' Rate, total value, haircut and after-haircut value are sent times 100,
                        ' so a rate of 412.5 goes out as 41250. The three quantities go out
                        ' unscaled as Integer, and CInt throws on a DBNull quantity.
                        .Rate = CDbl(dt.Rows(i)("Rate")) * 100
                        .TotalValue = CDbl(dt.Rows(i)("TotalValue")) * 100
                        .HairCut = CDbl(dt.Rows(i)("HairCut")) * 100
                        .TotalValueAHC = CDbl(dt.Rows(i)("TotalValueAHC")) * 100
                    End With

                    ' A full packet is sent here only if rows remain after it. When the count is
                    ' an exact multiple of 100, the last full packet is left for the final send
                    ' below, which stamps it 0, so no empty packet follows a full one.
                    If (i + 1) Mod 100 = 0 Then
                        If i <> dt.Rows.Count - 1 Then
                            stCSSClPosn.Pktcount = stCSSClPosn.Pktcount - 1
                            SendData2Clients(stCSSClPosn, MessageCodes.CSS_HoldingDATA, SocketID)
                            ReDim stCSSClPosn.stCSSData(99)
                        End If
                    End If
                Next

                ' Runs also for an empty table; the client then gets one packet of 100 default
                ' entries with Pktcount 0. Slots past the last row keep the defaults from the most
                ' recent ReDim.
                stCSSClPosn.Pktcount = 0
                SendData2Clients(stCSSClPosn, MessageCodes.CSS_HoldingDATA, SocketID)

            Else
                SendCSSMsg(SocketID, oCSSClPosnRes.Msg)
            End If

        Catch ex As Exception
            oPulseClPosnRes = Nothing
            ErrorLog(ex)
            SendCSSMsg(SocketID, "Failed to Process to get Holding Data", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends a client's trades in packets of 50 TradePos entries under GET_TRADESRES. It uses the
    ''' same scheme as the holdings handler: full packets are sent only when more rows follow, and
    ''' the final packet is always sent with 0.
    ''' </summary>
    Private Sub ProcessClientTradesReq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim otrdPosnReq As New stClientRequest
            otrdPosnReq = DirectCast(Bytes2Struct(Bytes2Process, otrdPosnReq.GetType), stClientRequest)
            Dim oMsgCodeRes As FuncResponse = g_oclsDashBoard.GetClientTrades(otrdPosnReq.ClientCode.Trim, otrdPosnReq.LoginID.Trim)
            If oMsgCodeRes.bStatus = True Then
                Dim dt As New DataTable
                dt = DirectCast(oMsgCodeRes.oRetObject, DataTable)
                Dim oTradePosn As New TradePositionRes
                ReDim oTradePosn.TradePos(49)
                Dim imod As Integer
                ' For example, 120 trades give a count of 3. Packets go out after rows 50 and 100
                ' carrying 2 and 1, and the final packet holds rows 100 to 119 with Pktcount 0.
                oTradePosn.Pktcount = CInt(Math.Ceiling(dt.Rows.Count / 50))
                For i = 0 To dt.Rows.Count - 1
                    imod = i Mod 50
                    oTradePosn.TradePos(imod).Branchcode = dt.Rows(i)("BranchId").ToString
                    oTradePosn.TradePos(imod).ClientCode = dt.Rows(i)("ClientCode").ToString
                    oTradePosn.TradePos(imod).ScripCode = dt.Rows(i)("ScripCode").ToString
                    oTradePosn.TradePos(imod).ScripCodeNse = dt.Rows(i)("ScripCodeNse").ToString
                    oTradePosn.TradePos(imod).SymbolSeries = dt.Rows(i)("SymbolSeries").ToString
                    oTradePosn.TradePos(imod).Series = dt.Rows(i)("Series").ToString
                    oTradePosn.TradePos(imod).Buysell = CShort(dt.Rows(i)("Buysell"))
                    oTradePosn.TradePos(imod).TradedQty = CLng(dt.Rows(i)("TradeQty"))
                    ' Trade price is scaled by 100 like the other amounts; quantity, trade number
                    ' and terminal ID go out unscaled.
                    oTradePosn.TradePos(imod).TradePrice = CDbl(dt.Rows(i)("TrdPrice")) * 100
                    oTradePosn.TradePos(imod).ICEXOrderNo = CStr(dt.Rows(i)("OrderNo"))
                    ' Order time is converted by SecondsFrom1980 into a number for the wire
                    ' structure. CDate throws on a DBNull or non-date value, which ends the reply
                    ' in the catch after any packets already sent.
                    oTradePosn.TradePos(imod).Ordertime = ClassLibrary.mdlCommon.SecondsFrom1980(CDate(dt.Rows(i)("Ordertime")))
                    oTradePosn.TradePos(imod).TradeNo = CLng(dt.Rows(i)("TradeNo"))
                    oTradePosn.TradePos(imod).TerminalID = CLng(dt.Rows(i)("TerminalID"))
                    If (i + 1) Mod 50 = 0 Then
                        If i <> dt.Rows.Count - 1 Then
                            oTradePosn.Pktcount = oTradePosn.Pktcount - 1
                            SendData2Clients(oTradePosn, MessageCodes.GET_TRADESRES, SocketID)
                            ReDim oTradePosn.TradePos(49)
                        End If
                    End If
                Next

                oTradePosn.Pktcount = 0
                SendData2Clients(oTradePosn, MessageCodes.GET_TRADESRES, SocketID)

            Else
                SendCSSMsg(SocketID, oMsgCodeRes.Msg)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendCSSMsg(SocketID, "Unable to Process client Trades Request", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Sends per-segment trade counts as key/value pairs, 200 per packet, under CSS_TRADES_REQ.
    ''' Instead of a countdown, intermediate packets carry SendComplete 0 and the last packet
    ''' carries 1.
    ''' </summary>
    Private Sub ProcessCSS_TradesReq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim otrdPosnReq As New stClientRequest
            otrdPosnReq = DirectCast(Bytes2Struct(Bytes2Process, otrdPosnReq.GetType), stClientRequest)
            Dim oResposnse As FuncResponse = g_oclsDashBoard.GetTradeCount(otrdPosnReq)
            If oResposnse.bStatus = True Then
                Dim dt As DataTable = CType(oResposnse.oRetObject, DataTable)
                Dim Limit As New KeyValues
                ReDim Limit.Data(199)
                Dim imod As Integer
                For i = 0 To dt.Rows.Count - 1
                    ' For 450 rows, packets go out after rows 200 and 400 with SendComplete 0, and
                    ' the last one holds 50 rows with SendComplete 1.
                    imod = i Mod 200
                    With Limit.Data(imod)
                        .Key = dt.Rows(i)("Seg").ToString
                        .Value = CSng(dt.Rows(i)("Trades"))
                    End With

                    If (i + 1) Mod 200 = 0 Then
                        If i <> dt.Rows.Count - 1 Then
                            Limit.SendComplete = 0
                            SendData2Clients(Limit, MessageCodes.CSS_TRADES_REQ, SocketID)
                            ReDim Limit.Data(199)
                        End If
                    End If
                Next
                ' Runs even for an empty table, so the client always receives one packet flagged
                ' complete.
                Limit.SendComplete = 1
                SendData2Clients(Limit, MessageCodes.CSS_TRADES_REQ, SocketID)
            Else
                SendCSSMsg(SocketID, oResposnse.Msg)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendInfoMsg(SocketID, "Failed to Process 'ProcessCSS_TradesReq'", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Sends the initial and current SPAN and exposure margins from the first row as one Margin
    ''' structure under CSS_CLIENTMGN_REQ.
    ''' </summary>
    Private Sub ProcessCSS_ClientMgnReq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim otrdPosnReq As New stClientRequest
            otrdPosnReq = DirectCast(Bytes2Struct(Bytes2Process, otrdPosnReq.GetType), stClientRequest)
            Dim oResposnse As FuncResponse = g_oclsDashBoard.GetClientMgn(otrdPosnReq)
            If oResposnse.bStatus = True Then
                Dim dt As DataTable = New DataTable
                dt = CType(oResposnse.oRetObject, DataTable)
                Dim stMargin As New Margin
                With stMargin
                    ' Each margin is read as Double, scaled by 100 and stored as Single: 25000.5
                    ' becomes 2500050. Single keeps about seven significant digits, so larger
                    ' amounts are rounded in their last digits.
                    .InitSpan = CSng(CDbl(dt.Rows(0)("InitSPANMgn")) * 100)
                    .InitExp = CSng(CDbl(dt.Rows(0)("InitExpMgn")) * 100)
                    .CurrSpan = CSng(CDbl(dt.Rows(0)("SpanMgn")) * 100)
                    .CurrExp = CSng(CDbl(dt.Rows(0)("ExposureMgn")) * 100)
                End With
                SendData2Clients(stMargin, MessageCodes.CSS_CLIENTMGN_REQ, SocketID)
            Else
                SendCSSMsg(SocketID, oResposnse.Msg)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendInfoMsg(SocketID, "Error to Process Client Margin request", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Sends equity and commodity limits, deposits, manager code and limit status from the first
    ''' row as one stLimitDetails under CSS_LimitDetails.
    ''' </summary>
    Private Sub ProcessCSS_LimitDetailsReq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim otrdPosnReq As New stClientRequest
            otrdPosnReq = DirectCast(Bytes2Struct(Bytes2Process, otrdPosnReq.GetType), stClientRequest)
            Dim oResposnse As FuncResponse = g_oclsDashBoard.GetLimitDetails(otrdPosnReq)
            If oResposnse.bStatus = True Then
                Dim dt As DataTable = New DataTable
                dt = CType(oResposnse.oRetObject, DataTable)
                Dim stLimitData As New stLimitDetails
                With stLimitData
                    .EquityMgn = CSng(CDbl(dt.Rows(0)("Equity")) * 100)
                    .CommodityMgn = CSng(CDbl(dt.Rows(0)("Commodity")) * 100)
                    .Deposit = CSng(CDbl(dt.Rows(0)("Deposit")) * 100)
                    .DepositComm = CSng(CDbl(dt.Rows(0)("DepositComm")) * 100)
                    ' CStr throws on DBNull, so a null manager code or limit status ends in the
                    ' catch and no limits are sent.
                    .ManagerCode = CStr(dt.Rows(0)("ManagerCode"))
                    .LimitStatus = CStr(dt.Rows(0)("LimitStatus"))
                End With
                SendData2Clients(stLimitData, MessageCodes.CSS_LimitDetails, SocketID)
            Else
                SendCSSMsg(SocketID, oResposnse.Msg)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendInfoMsg(SocketID, "Error to Process Limit Details request", Msgcd)
        End Try
    End Sub

    Private Sub ProcessCSS_ClientTrdLimitReq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
    End Sub
    ''' <summary>
    ''' Sends a client's NCDEX BOD positions in packets of 150 stNCDEXBaseData entries under
    ''' GET_CSS_CLIENT_POSN_BOD. It uses the same fill-then-send-on-last-slot countdown as
    ''' ProcessClientAllDataReq.
    ''' </summary>
    Public Sub ProcessNCDEXClientPosnBODRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, Msgcd As MessageCodes)


        Dim oResCollection As New FuncResponse

        Try
            Dim oTradePosnReq As New ClientPosnRequest
            oTradePosnReq = DirectCast(Bytes2Struct(Bytes2Process, oTradePosnReq.GetType), ClientPosnRequest)
            ' The segment argument replaces the decoded Segment before the request goes to
            ' GetCommodityClPosnBod. The MCX, NSE-SX and MCX-SX handlers make the same call with
            ' their own segment strings.
            oTradePosnReq.Segment = segment.Trim
            oResCollection = g_oBusLogic.GetCommodityClPosnBod(oTradePosnReq)

            Call UpdateGrid(SocketID, "NCDEX BOD Posn Req For " & oTradePosnReq.ClientCode.Trim(), "", "", "")

            If oResCollection.bStatus = True Then
                Dim oClDetails As stClientDetails = DirectCast(oResCollection.oRetObject, stClientDetails)
                Dim blnIsDataExists As Boolean = False
                Dim oNCDEXPosnRes As New stNCDEXClientPosnResponse

                Dim iPktRecCnt As Integer

                ' 150 rows per packet: 320 rows give 3 packets. They are sent with Pktcount 2
                ' after row 150, 1 after row 300, and 0 for the last 20 rows.
                iPktRecCnt = CInt(Math.Ceiling(CDbl(oClDetails.dtClientData.Rows.Count) / 150))
                oNCDEXPosnRes.Pktcount = iPktRecCnt

                ReDim oNCDEXPosnRes.stNCDEXBaseData(149)
                oNCDEXPosnRes.LedgerBal = oClDetails.LedgerBal
                Dim dt As DataTable = oClDetails.dtClientData

                Dim imod As Integer = 0
                For i = 0 To dt.Rows.Count - 1
                    ' Slot 149 completes a packet of 150 rows, which goes out at once. The flag is
                    ' cleared so that an exact multiple of 150 rows sends no empty extra packet.
                    If imod = 149 Then
                        blnIsDataExists = False
                        iPktRecCnt = iPktRecCnt - 1
                        oNCDEXPosnRes.Pktcount = iPktRecCnt
                        ConvertDttoStructNCDEX(oNCDEXPosnRes, dt.Rows(i), imod)
                        SendData2Clients(oNCDEXPosnRes, MessageCodes.GET_CSS_CLIENT_POSN_BOD, SocketID)

                        ReDim oNCDEXPosnRes.stNCDEXBaseData(149)
                        imod = 0
                    Else
                        blnIsDataExists = True
                        ConvertDttoStructNCDEX(oNCDEXPosnRes, dt.Rows(i), imod)
                        imod = imod + 1
                    End If
                Next

                ' Only a partly filled packet can remain here; with no rows nothing is sent at
                ' all.
                If blnIsDataExists = True Then
                    iPktRecCnt = iPktRecCnt - 1
                    oNCDEXPosnRes.Pktcount = iPktRecCnt
                    SendData2Clients(oNCDEXPosnRes, MessageCodes.GET_CSS_CLIENT_POSN_BOD, SocketID)
                End If
            Else
                SendCSSMsg(SocketID, oResCollection.Msg)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendCSSMsg(SocketID, "Error to Process NCDEX Client Position BOD request", Msgcd)
        End Try

    End Sub
    ''' <summary>
    ''' Sends NSE-SX BOD positions in packets of 30 stClientPositionResponse entries under
    ''' GET_NSESX_CLIENT_POSN_BOD. Rows are filled by ConvertDtSttoStruNSESX, with the same
    ''' countdown as ProcessClientAllDataReq.
    ''' </summary>
    Public Sub ProcessClientNSESX(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, Msgcd As MessageCodes)

        Dim oResCollection As New FuncResponse
        Try
            Dim oTradePosnReq As New ClientPosnRequest
            oTradePosnReq = DirectCast(Bytes2Struct(Bytes2Process, oTradePosnReq.GetType), ClientPosnRequest)
            oTradePosnReq.Segment = segment.Trim
            oResCollection = g_oBusLogic.GetCommodityClPosnBod(oTradePosnReq)
            Call UpdateGrid(SocketID, "NSE-SX BOD Posn Req For " & oTradePosnReq.ClientCode.Trim(), "", "", "")
            If oResCollection.bStatus = True Then
                Dim oClDetails As stClientDetails = DirectCast(oResCollection.oRetObject, stClientDetails)
                Dim blnIsDataExists As Boolean = False
                Dim oClPosnRes As New stClientPositionResponse
                Dim iPktRecCnt As Integer

                ' 31 rows give 2 packets: the first carries 30 rows with Pktcount 1, the second
                ' one row with Pktcount 0.
                iPktRecCnt = CInt(Math.Ceiling(CDbl(oClDetails.dtClientData.Rows.Count) / 30))
                oClPosnRes.Pktcount = iPktRecCnt
                ReDim oClPosnRes.stClientPosnRespData(29)
                oClPosnRes.LedgerBalance = oClDetails.LedgerBal

                Dim dt As DataTable = oClDetails.dtClientData

                Dim imod As Integer = 0
                For i = 0 To dt.Rows.Count - 1
                    If imod = 29 Then
                        blnIsDataExists = False
                        iPktRecCnt = iPktRecCnt - 1
                        oClPosnRes.Pktcount = iPktRecCnt
                        ConvertDtSttoStruNSESX(oClPosnRes, dt.Rows(i), imod)

                        SendData2Clients(oClPosnRes, MessageCodes.GET_NSESX_CLIENT_POSN_BOD, SocketID)

                        ReDim oClPosnRes.stClientPosnRespData(29)
                        imod = 0
                    Else
                        blnIsDataExists = True
                        ConvertDtSttoStruNSESX(oClPosnRes, dt.Rows(i), imod)
                        imod = imod + 1
                    End If
                Next

                If blnIsDataExists = True Then
                    iPktRecCnt = iPktRecCnt - 1
                    oClPosnRes.Pktcount = iPktRecCnt
                    SendData2Clients(oClPosnRes, MessageCodes.GET_NSESX_CLIENT_POSN_BOD, SocketID)
                End If
            Else
                SendCSSMsg(SocketID, oResCollection.Msg)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendCSSMsg(SocketID, "Error to Process NSE-SX Client Position BOD request", Msgcd)
        End Try

    End Sub
    ''' <summary>
    ''' Same flow as ProcessClientNSESX, but rows are converted with ConvertDtSttoStruMCXSX and
    ''' replies go under GET_MCXSX_CLIENT_POSN_BOD.
    ''' </summary>
    Public Sub ProcessClientMCXSX(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, Msgcd As MessageCodes)

        Dim oResCollection As New FuncResponse
        Try
            Dim oTradePosnReq As New ClientPosnRequest
            oTradePosnReq = DirectCast(Bytes2Struct(Bytes2Process, oTradePosnReq.GetType), ClientPosnRequest)
            oTradePosnReq.Segment = segment.Trim
            oResCollection = g_oBusLogic.GetCommodityClPosnBod(oTradePosnReq)
            Call UpdateGrid(SocketID, "MCX-SX BOD Posn Req For " & oTradePosnReq.ClientCode.Trim(), "", "", "")
            If oResCollection.bStatus = True Then
                Dim oClDetails As stClientDetails = DirectCast(oResCollection.oRetObject, stClientDetails)
                Dim blnIsDataExists As Boolean = False
                Dim oClPosnRes As New stClientPositionResponse
                Dim iPktRecCnt As Integer

                iPktRecCnt = CInt(Math.Ceiling(CDbl(oClDetails.dtClientData.Rows.Count) / 30))
                oClPosnRes.Pktcount = iPktRecCnt
                ReDim oClPosnRes.stClientPosnRespData(29)
                oClPosnRes.LedgerBalance = oClDetails.LedgerBal

                Dim dt As DataTable = oClDetails.dtClientData

                Dim imod As Integer = 0
                For i = 0 To dt.Rows.Count - 1
                    If imod = 29 Then
                        blnIsDataExists = False
                        iPktRecCnt = iPktRecCnt - 1
                        oClPosnRes.Pktcount = iPktRecCnt
                        ConvertDtSttoStruMCXSX(oClPosnRes, dt.Rows(i), imod)

                        SendData2Clients(oClPosnRes, MessageCodes.GET_MCXSX_CLIENT_POSN_BOD, SocketID)

                        ReDim oClPosnRes.stClientPosnRespData(29)
                        imod = 0
                    Else
                        blnIsDataExists = True
                        ConvertDtSttoStruMCXSX(oClPosnRes, dt.Rows(i), imod)
                        imod = imod + 1
                    End If
                Next

                If blnIsDataExists = True Then
                    iPktRecCnt = iPktRecCnt - 1
                    oClPosnRes.Pktcount = iPktRecCnt
                    SendData2Clients(oClPosnRes, MessageCodes.GET_MCXSX_CLIENT_POSN_BOD, SocketID)
                End If
            Else
                SendCSSMsg(SocketID, oResCollection.Msg)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendCSSMsg(SocketID, "Error to Process NSE-SX Client Position BOD request", Msgcd)
        End Try

    End Sub
    ''' <summary>
    ''' Sends MCX BOD positions in packets of 100 stMCXBaseData entries under
    ''' GET_MCX_CLIENT_POSN_BOD. It follows the same countdown as the NCDEX handler with a smaller
    ''' packet.
    ''' </summary>
    Public Sub ProcessMCXClientPosnBODRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal Msgcd As MessageCodes)

        Dim oResCollection As New FuncResponse

        Try
            Dim oClientPosnReq As New ClientPosnRequest
            oClientPosnReq = DirectCast(Bytes2Struct(Bytes2Process, oClientPosnReq.GetType), ClientPosnRequest)
            oClientPosnReq.Segment = segment.Trim
            oResCollection = g_oBusLogic.GetCommodityClPosnBod(oClientPosnReq)
            Call UpdateGrid(SocketID, "MCX BOD Posn Req For " & oClientPosnReq.ClientCode.Trim(), "", "", "")
            If oResCollection.bStatus = True Then
                Dim oClDetails As stClientDetails = DirectCast(oResCollection.oRetObject, stClientDetails)
                Dim blnIsDataExists As Boolean = False
                Dim oMCXPosnRes As New stMCXClientPosnResponse

                Dim iPktRecCnt As Integer

                ' 100 rows per packet: 250 rows give 3 packets, marked 2, 1 and 0.
                iPktRecCnt = CInt(Math.Ceiling(CDbl(oClDetails.dtClientData.Rows.Count) / 100))
                oMCXPosnRes.Pktcount = iPktRecCnt

                ReDim oMCXPosnRes.stMCXBaseData(99)
                oMCXPosnRes.LedgerBal = oClDetails.LedgerBal
                Dim dt As DataTable = oClDetails.dtClientData

                Dim imod As Integer = 0
                For i = 0 To dt.Rows.Count - 1
                    If imod = 99 Then
                        blnIsDataExists = False
                        iPktRecCnt = iPktRecCnt - 1
                        oMCXPosnRes.Pktcount = iPktRecCnt
                        ConvertDtSttoStruMCX(oMCXPosnRes, dt.Rows(i), imod)
                        SendData2Clients(oMCXPosnRes, MessageCodes.GET_MCX_CLIENT_POSN_BOD, SocketID)

                        ReDim oMCXPosnRes.stMCXBaseData(99)
                        imod = 0
                    Else
                        blnIsDataExists = True
                        ConvertDtSttoStruMCX(oMCXPosnRes, dt.Rows(i), imod)
                        imod = imod + 1
                    End If
                Next

                If blnIsDataExists = True Then
                    iPktRecCnt = iPktRecCnt - 1
                    oMCXPosnRes.Pktcount = iPktRecCnt
                    SendData2Clients(oMCXPosnRes, MessageCodes.GET_MCX_CLIENT_POSN_BOD, SocketID)
                End If
            Else
                SendCSSMsg(SocketID, oResCollection.Msg)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendCSSMsg(SocketID, "Unable to Process MCX Client Position With BOD Request", Msgcd)
        End Try

    End Sub
    ''' <summary>
    ''' Sends naked-sell positions in packets of 30 under GET_CSS_NAKEDSELL_DATA, filled by the same
    ''' ConvertDtSttoStru used for cash and FNO positions. It is also the second reply of the
    ''' combined client-data request.
    ''' </summary>
    Private Sub ProcessClientNakedSellDataRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, Msgcd As MessageCodes)
        Dim oResCollection As New FuncResponse

        Try
            Dim oTradePosnReq As New stClientRequest
            oTradePosnReq = DirectCast(Bytes2Struct(Bytes2Process, oTradePosnReq.GetType), stClientRequest)
            ' GetNakedSellData receives the whole decoded request and returns an stClientDetails
            ' whose table and ledger balance fill the packets.
            oResCollection = g_oclsDashBoard.GetNakedSellData(oTradePosnReq)
            If oResCollection.bStatus = True Then
                Dim oClDetails As stClientDetails = DirectCast(oResCollection.oRetObject, stClientDetails)
                Dim blnIsDataExists As Boolean = False
                Dim oClPosnRes As New stClientPositionResponse

                Dim iPktRecCnt As Integer

                iPktRecCnt = CInt(Math.Ceiling(CDbl(oClDetails.dtClientData.Rows.Count) / 30))
                oClPosnRes.Pktcount = iPktRecCnt

                ReDim oClPosnRes.stClientPosnRespData(29)
                oClPosnRes.LedgerBalance = oClDetails.LedgerBal
                Dim dt As DataTable = oClDetails.dtClientData

                Dim imod As Integer = 0
                For i = 0 To dt.Rows.Count - 1
                    If imod = 29 Then
                        blnIsDataExists = False
                        iPktRecCnt = iPktRecCnt - 1
                        oClPosnRes.Pktcount = iPktRecCnt
                        ConvertDtSttoStru(oClPosnRes, dt.Rows(i), imod)
                        SendData2Clients(oClPosnRes, MessageCodes.GET_CSS_NAKEDSELL_DATA, SocketID)

                        ReDim oClPosnRes.stClientPosnRespData(29)
                        imod = 0
                    Else
                        blnIsDataExists = True
                        ConvertDtSttoStru(oClPosnRes, dt.Rows(i), imod)
                        imod = imod + 1
                    End If
                Next

                If blnIsDataExists = True Then
                    iPktRecCnt = iPktRecCnt - 1
                    oClPosnRes.Pktcount = iPktRecCnt
                    SendData2Clients(oClPosnRes, MessageCodes.GET_CSS_NAKEDSELL_DATA, SocketID)
                End If
            Else
                ' Passing Msgcd here sets the error's MsgCd field, which several other handlers
                ' leave unset on this path.
                SendCSSMsg(SocketID, oResCollection.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendCSSMsg(SocketID, oResCollection.Msg, Msgcd)
        End Try

    End Sub
    ''' <summary>
    ''' Sends the segment and amount from the first row of the client's remark details as one
    ''' stClientRemarkDetails under GET_CLIENT_REMARK_DETAILS.
    ''' </summary>
    Private Sub ProcessclientRemarkDetailsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, Msgcd As MessageCodes)
        Dim oResCollection As New FuncResponse
        Try
            Dim oTradePosnReq As New stClientRequest
            oTradePosnReq = DirectCast(Bytes2Struct(Bytes2Process, oTradePosnReq.GetType), stClientRequest)
            oResCollection = g_oclsDashBoard.GetClientRemarksDet(oTradePosnReq)

            If oResCollection.bStatus = True Then
                Dim dt As DataTable = New DataTable
                dt = DirectCast(oResCollection.oRetObject, DataTable)
                Dim oClDetails As New stClientRemarkDetails
                ' ToString turns DBNull values into empty strings. An empty table throws on
                ' Rows(0), and the catch then sends the lookup's message.
                oClDetails.Segment = dt.Rows(0)("Segment").ToString
                oClDetails.Amount = dt.Rows(0)("Amount").ToString
                SendData2Clients(oClDetails, MessageCodes.GET_CLIENT_REMARK_DETAILS, SocketID)
            Else
                SendCSSMsg(SocketID, oResCollection.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendCSSMsg(SocketID, oResCollection.Msg, Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Wraps a text in an ErrorMessage and sends it under CSSMsg, so every failure reported this
    ''' way reaches the client under that one reply code. The request code, when given, goes in the
    ''' MsgCd field. Errors while sending are only logged and not passed on.
    ''' </summary>
    Private Sub SendCSSMsg(ByVal SocketID As Integer, ByVal Msg As String, Optional ByVal MsgCd As MessageCodes = Nothing)
        Try
            Dim ErrMsg As New ErrorMessage
            ' A message that is empty or Nothing is replaced by generic text; VB string comparison
            ' treats Nothing as equal to an empty string.
            If Msg <> "" Then
                ErrMsg.ErrorMessage = Msg
            Else
                ErrMsg.ErrorMessage = "Unable to Process your Request."
            End If
            ' Nothing for an enum parameter is its zero value, so MsgCd is copied only when a
            ' nonzero code was passed. A code whose value is 0 behaves as if none was given.
            If MsgCd <> Nothing Then
                ErrMsg.MsgCd = MsgCd
            End If
            SendData2Clients(ErrMsg, MessageCodes.CSSMsg, SocketID)
            UpdateLogFile("Information Msg Sent to " & CStr(SocketID))
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Fills slot iRow of a position packet from one DataRow. Required columns are read directly
    ''' and throw when missing; optional ones are first checked with Columns.IndexOf. Exceptions are
    ''' logged and rethrown to the calling handler.
    ''' </summary>
    Private Sub ConvertDtSttoStru(ByRef oRes As stClientPositionResponse, ByVal DtRow As DataRow, ByVal iRow As Integer, Optional ByVal isBod As Boolean = False)
        Dim iTokenNo As Integer
        Try
            ' The packet header's branch and client code are overwritten by every row, so a sent
            ' packet's header holds the last row written into it.
            oRes.BranchCode = DtRow("BranchID")
            oRes.ClientCode = DtRow("ClientCode")
            oRes.stClientPosnRespData(iRow).BSEScripCode = (CStr(DtRow("ScripCode")))

            ' TokenNo is the NSE scrip code when that is numeric. Otherwise iTokenNo keeps its
            ' initial 0 for this call, while NSEScripCode still carries the raw text.
            If IsNumeric(CStr(DtRow("ScripCodeNSE"))) = True Then
                iTokenNo = CInt(ClassLibrary.mdlCommon.Conv2Int(DtRow("ScripCodeNSE")))
            End If

            ' DataTable column name lookups are not case sensitive, so ClientCode here and
            ' CLIENTCODE in the other converters find the same column.
            If DtRow.Table.Columns.IndexOf("ClientCode") <> -1 Then
                oRes.stClientPosnRespData(iRow).CCode = CStr(DtRow("ClientCode"))
            End If


            If DtRow.Table.Columns.IndexOf("BranchID") <> -1 Then
                oRes.stClientPosnRespData(iRow).BranchCode = DtRow("BranchID").ToString
            End If

            ' AZCat, BOD, BuyQty, SellQty, LastRate and the scrip columns are read without a
            ' column check. CInt and CLng also throw on DBNull, so a missing column or a null
            ' quantity aborts the reply.
            oRes.stClientPosnRespData(iRow).Category = CStr(DtRow("AZCat"))

            oRes.stClientPosnRespData(iRow).TokenNo = iTokenNo
            oRes.stClientPosnRespData(iRow).NSEScripCode = (CStr(DtRow("ScripCodeNSE")))
            oRes.stClientPosnRespData(iRow).SymbolSeries = (CStr(DtRow("SymbolSeries")))
            oRes.stClientPosnRespData(iRow).BOD = CInt(DtRow("BOD"))
            oRes.stClientPosnRespData(iRow).Rate = ClassLibrary.mdlCommon.Conv2Sng(DtRow("Rate"))
            oRes.stClientPosnRespData(iRow).BuyQty = CLng(DtRow("BuyQty"))

            If DtRow.Table.Columns.IndexOf("Haircut") <> -1 Then
                oRes.stClientPosnRespData(iRow).Haircut = ClassLibrary.mdlCommon.Conv2Sng(DtRow("Haircut"))
            End If

            If DtRow.Table.Columns.IndexOf("BuyAvgRate") <> -1 Then
                oRes.stClientPosnRespData(iRow).BuyAvgRate = ClassLibrary.mdlCommon.Conv2Sng(DtRow("BuyAvgRate"))
            End If
            oRes.stClientPosnRespData(iRow).SellQty = CLng(DtRow("SellQty"))

            If DtRow.Table.Columns.IndexOf("SellAvgRate") <> -1 Then
                oRes.stClientPosnRespData(iRow).SellAvgRate = ClassLibrary.mdlCommon.Conv2Sng(DtRow("SellAvgRate"))
            End If
            oRes.stClientPosnRespData(iRow).LastRate = ClassLibrary.mdlCommon.Conv2Sng(DtRow("LastRate"))

            ' This overwrites the BranchID value set a few lines above, so the slot finally
            ' carries the getStrDataIFColExists result.
            oRes.stClientPosnRespData(iRow).BranchCode = mdlCommon.getStrDataIFColExists(DtRow, "BranchId")

            ' SPAN, exposure, expiry, strike and option-type fields are filled only when the table
            ' has a SpanMgn column; otherwise they keep the defaults from the last ReDim. Inside
            ' this block ExposureMgn and Series are read without their own checks, so they must
            ' exist whenever SpanMgn does.
            If DtRow.Table.Columns.IndexOf("SpanMgn") <> -1 Then

                ' A DBNull margin is sent as 0 instead of failing the conversion.
                If DtRow("SPANMgn") Is DBNull.Value Then
                    oRes.stClientPosnRespData(iRow).SPANMgn = 0
                Else
                    oRes.stClientPosnRespData(iRow).SPANMgn =
                   ClassLibrary.mdlCommon.Conv2Sng(DtRow("SPANMgn"))
                End If

                If DtRow("ExposureMgn") Is DBNull.Value Then
                    oRes.stClientPosnRespData(iRow).ExpMgn = 0
                Else
                    oRes.stClientPosnRespData(iRow).ExpMgn =
                   ClassLibrary.mdlCommon.Conv2Sng(DtRow("ExposureMgn"))
                End If

                ' AndAlso prevents DtRow("Expiry") from being read when the column is absent. IIf
                ' evaluates both branches, but both are plain constants. A non-date value leaves
                ' Expiry at its default.
                Dim ExpiryDate As Integer = CInt(
                 IIf(DtRow.Table.Columns.IndexOf("Expiry") <> -1 AndAlso IsDate(DtRow("Expiry")) = True, 1, 0))

                If ExpiryDate <> 0 Then
                    oRes.stClientPosnRespData(iRow).Expiry =
                     CInt(ClassLibrary.mdlCommon.D2N(CDate((DtRow("Expiry")))))
                End If
                ' The strike price comes through getNumDataIFColExists, unlike the CDbl read
                ' behind a column check in ConvertDtSttoStruNSESX.
                oRes.stClientPosnRespData(iRow).StrikePrice = mdlCommon.getNumDataIFColExists(DtRow, "StrikePrice")

                If DtRow("Series") Is DBNull.Value Then
                    oRes.stClientPosnRespData(iRow).OptType = ""
                Else
                    oRes.stClientPosnRespData(iRow).OptType = (CStr(DtRow("Series")))
                End If
            End If


            ' The four value totals are read for every row, outside the margin block, through
            ' getDecDataIFColExists and narrowed to Single.
            oRes.stClientPosnRespData(iRow).BODValue = Convert.ToSingle(mdlCommon.getDecDataIFColExists(DtRow, "BODValue"))
            oRes.stClientPosnRespData(iRow).BuyValue = Convert.ToSingle(mdlCommon.getDecDataIFColExists(DtRow, "BuyValue"))
            oRes.stClientPosnRespData(iRow).SellValue = Convert.ToSingle(mdlCommon.getDecDataIFColExists(DtRow, "SellValue"))
            oRes.stClientPosnRespData(iRow).NetValue = Convert.ToSingle(mdlCommon.getDecDataIFColExists(DtRow, "NetValue"))
        Catch ex As Exception
            ErrorLog(ex)
            ' Rethrowing hands the error to the handler's catch and stops its loop. Packets sent
            ' before the failing row stay sent, but the remaining ones, including the one marked 0
            ' or complete, never go out.
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Row converter for NSE-SX positions. Compared with ConvertDtSttoStru, ScripCode and AZCat are
    ''' optional, Series is checked before it is read, and the strike price is read with CDbl only
    ''' when a STRIKEPRICE column exists.
    ''' </summary>
    Private Sub ConvertDtSttoStruNSESX(ByRef oRes As stClientPositionResponse, ByVal DtRow As DataRow, ByVal iRow As Integer, Optional ByVal isBod As Boolean = False)
        Dim iTokenNo As Integer
        Try
            oRes.BranchCode = DtRow("BRANCHID")
            oRes.ClientCode = DtRow("CLIENTCODE")
            If DtRow.Table.Columns.IndexOf("ScripCode") <> -1 Then
                oRes.stClientPosnRespData(iRow).BSEScripCode = (CStr(DtRow("ScripCode")))
            End If

            If IsNumeric(CStr(DtRow("ScripCodeNSE"))) = True Then
                iTokenNo = CInt(ClassLibrary.mdlCommon.Conv2Int(DtRow("ScripCodeNSE")))
            End If

            If DtRow.Table.Columns.IndexOf("ClientCode") <> -1 Then
                oRes.stClientPosnRespData(iRow).CCode = CStr(DtRow("ClientCode"))
            End If

            If DtRow.Table.Columns.IndexOf("BranchID") <> -1 Then
                oRes.stClientPosnRespData(iRow).BranchCode = DtRow("BranchID").ToString
            End If
            If DtRow.Table.Columns.IndexOf("AZCat") <> -1 Then
                oRes.stClientPosnRespData(iRow).Category = (CStr(DtRow("AZCat")))
            End If

            oRes.stClientPosnRespData(iRow).TokenNo = iTokenNo
            oRes.stClientPosnRespData(iRow).NSEScripCode = (CStr(DtRow("ScripCodeNSE")))
            oRes.stClientPosnRespData(iRow).SymbolSeries = (CStr(DtRow("SymbolSeries")))
            oRes.stClientPosnRespData(iRow).BOD = CInt(DtRow("BOD"))
            oRes.stClientPosnRespData(iRow).Rate = ClassLibrary.mdlCommon.Conv2Sng(DtRow("RATE"))
            oRes.stClientPosnRespData(iRow).BuyQty = CLng(DtRow("BUYQTY"))

            If DtRow.Table.Columns.IndexOf("Haircut") <> -1 Then
                oRes.stClientPosnRespData(iRow).Haircut = ClassLibrary.mdlCommon.Conv2Sng(DtRow("Haircut"))
            End If

            If DtRow.Table.Columns.IndexOf("BUYAVGRATE") <> -1 Then
                oRes.stClientPosnRespData(iRow).BuyAvgRate = ClassLibrary.mdlCommon.Conv2Sng(DtRow("BUYAVGRATE"))
            End If
            oRes.stClientPosnRespData(iRow).SellQty = CLng(DtRow("SELLQTY"))

            If DtRow.Table.Columns.IndexOf("SELLAVGRATE") <> -1 Then
                oRes.stClientPosnRespData(iRow).SellAvgRate = ClassLibrary.mdlCommon.Conv2Sng(DtRow("SELLAVGRATE"))
            End If
            oRes.stClientPosnRespData(iRow).LastRate = ClassLibrary.mdlCommon.Conv2Sng(DtRow("LASTRATE"))
            oRes.stClientPosnRespData(iRow).BranchCode = mdlCommon.getStrDataIFColExists(DtRow, "BranchId")
            If DtRow.Table.Columns.IndexOf("SPANMGN") <> -1 Then

                If DtRow("SPANMGN") Is DBNull.Value Then
                    oRes.stClientPosnRespData(iRow).SPANMgn = 0
                Else
                    oRes.stClientPosnRespData(iRow).SPANMgn =
                   ClassLibrary.mdlCommon.Conv2Sng(DtRow("SPANMGN"))
                End If

                If DtRow("EXPOSUREMGN") Is DBNull.Value Then
                    oRes.stClientPosnRespData(iRow).ExpMgn = 0
                Else
                    oRes.stClientPosnRespData(iRow).ExpMgn =
                   ClassLibrary.mdlCommon.Conv2Sng(DtRow("EXPOSUREMGN"))
                End If

                Dim ExpiryDate As Integer = CInt(
                 IIf(DtRow.Table.Columns.IndexOf("EXPIRY") <> -1 AndAlso IsDate(DtRow("EXPIRY")) = True, 1, 0))

                If ExpiryDate <> 0 Then
                    oRes.stClientPosnRespData(iRow).Expiry =
                     ClassLibrary.mdlCommon.D2N(CDate((DtRow("EXPIRY"))))
                End If
                ' CDbl throws on a DBNull strike price even when the column exists.
                If DtRow.Table.Columns.IndexOf("STRIKEPRICE") <> -1 Then
                    oRes.stClientPosnRespData(iRow).StrikePrice = CDbl(DtRow("STRIKEPRICE"))
                End If
                ' A present Series column still goes through CStr, so a DBNull value throws; only
                ' a missing column gives an empty option type.
                If DtRow.Table.Columns.IndexOf("Series") <> -1 Then
                    oRes.stClientPosnRespData(iRow).OptType = (CStr(DtRow("Series")))
                Else
                    oRes.stClientPosnRespData(iRow).OptType = ""
                End If

            End If


            oRes.stClientPosnRespData(iRow).BODValue = Convert.ToSingle(mdlCommon.getDecDataIFColExists(DtRow, "BODValue"))
            oRes.stClientPosnRespData(iRow).BuyValue = Convert.ToSingle(mdlCommon.getDecDataIFColExists(DtRow, "BuyValue"))
            oRes.stClientPosnRespData(iRow).SellValue = Convert.ToSingle(mdlCommon.getDecDataIFColExists(DtRow, "SellValue"))
            oRes.stClientPosnRespData(iRow).NetValue = Convert.ToSingle(mdlCommon.getDecDataIFColExists(DtRow, "NetValue"))
        Catch ex As Exception
            ErrorLog(ex)
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Row converter for MCX-SX positions. It matches ConvertDtSttoStruNSESX except that the buy
    ''' and sell average rates come from the BUYPRICE and SELLPRICE columns, and the strike price
    ''' goes through getNumDataIFColExists.
    ''' </summary>
    Private Sub ConvertDtSttoStruMCXSX(ByRef oRes As stClientPositionResponse, ByVal DtRow As DataRow, ByVal iRow As Integer, Optional ByVal isBod As Boolean = False)
        Dim iTokenNo As Integer
        Try
            oRes.BranchCode = DtRow("BRANCHID")
            oRes.ClientCode = DtRow("CLIENTCODE")
            If DtRow.Table.Columns.IndexOf("ScripCode") <> -1 Then
                oRes.stClientPosnRespData(iRow).BSEScripCode = (CStr(DtRow("ScripCode")))
            End If

            If IsNumeric(CStr(DtRow("ScripCodeNSE"))) = True Then
                iTokenNo = CInt(ClassLibrary.mdlCommon.Conv2Int(DtRow("ScripCodeNSE")))
            End If

            If DtRow.Table.Columns.IndexOf("ClientCode") <> -1 Then
                oRes.stClientPosnRespData(iRow).CCode = CStr(DtRow("ClientCode"))
            End If

            If DtRow.Table.Columns.IndexOf("BranchID") <> -1 Then
                oRes.stClientPosnRespData(iRow).BranchCode = DtRow("BranchID").ToString
            End If
            If DtRow.Table.Columns.IndexOf("AZCat") <> -1 Then
                oRes.stClientPosnRespData(iRow).Category = (CStr(DtRow("AZCat")))
            End If

            oRes.stClientPosnRespData(iRow).TokenNo = iTokenNo
            oRes.stClientPosnRespData(iRow).NSEScripCode = (CStr(DtRow("ScripCodeNSE")))
            oRes.stClientPosnRespData(iRow).SymbolSeries = (CStr(DtRow("SymbolSeries")))
            oRes.stClientPosnRespData(iRow).BOD = CInt(DtRow("BOD"))
            oRes.stClientPosnRespData(iRow).Rate = ClassLibrary.mdlCommon.Conv2Sng(DtRow("RATE"))
            oRes.stClientPosnRespData(iRow).BuyQty = CLng(DtRow("BUYQTY"))

            If DtRow.Table.Columns.IndexOf("Haircut") <> -1 Then
                oRes.stClientPosnRespData(iRow).Haircut = ClassLibrary.mdlCommon.Conv2Sng(DtRow("Haircut"))
            End If

            If DtRow.Table.Columns.IndexOf("BUYPRICE") <> -1 Then
                oRes.stClientPosnRespData(iRow).BuyAvgRate = ClassLibrary.mdlCommon.Conv2Sng(DtRow("BUYPRICE"))
            End If
            oRes.stClientPosnRespData(iRow).SellQty = CLng(DtRow("SELLQTY"))

            If DtRow.Table.Columns.IndexOf("SELLPRICE") <> -1 Then
                oRes.stClientPosnRespData(iRow).SellAvgRate = ClassLibrary.mdlCommon.Conv2Sng(DtRow("SELLPRICE"))
            End If
            oRes.stClientPosnRespData(iRow).LastRate = ClassLibrary.mdlCommon.Conv2Sng(DtRow("LASTRATE"))
            oRes.stClientPosnRespData(iRow).BranchCode = mdlCommon.getStrDataIFColExists(DtRow, "BranchId")
            If DtRow.Table.Columns.IndexOf("SPANMGN") <> -1 Then

                If DtRow("SPANMGN") Is DBNull.Value Then
                    oRes.stClientPosnRespData(iRow).SPANMgn = 0
                Else
                    oRes.stClientPosnRespData(iRow).SPANMgn =
                   ClassLibrary.mdlCommon.Conv2Sng(DtRow("SPANMGN"))
                End If

                If DtRow("EXPOSUREMGN") Is DBNull.Value Then
                    oRes.stClientPosnRespData(iRow).ExpMgn = 0
                Else
                    oRes.stClientPosnRespData(iRow).ExpMgn =
                   ClassLibrary.mdlCommon.Conv2Sng(DtRow("EXPOSUREMGN"))
                End If

                Dim ExpiryDate As Integer = CInt(
                 IIf(DtRow.Table.Columns.IndexOf("EXPIRY") <> -1 AndAlso IsDate(DtRow("EXPIRY")) = True, 1, 0))

                If ExpiryDate <> 0 Then
                    oRes.stClientPosnRespData(iRow).Expiry =
                     ClassLibrary.mdlCommon.D2N(CDate((DtRow("EXPIRY"))))
                End If
                oRes.stClientPosnRespData(iRow).StrikePrice = mdlCommon.getNumDataIFColExists(DtRow, "STRIKEPRICE")

                If DtRow.Table.Columns.IndexOf("Series") <> -1 Then
                    oRes.stClientPosnRespData(iRow).OptType = (CStr(DtRow("Series")))
                Else
                    oRes.stClientPosnRespData(iRow).OptType = ""
                End If

            End If


            oRes.stClientPosnRespData(iRow).BODValue = Convert.ToSingle(mdlCommon.getDecDataIFColExists(DtRow, "BODValue"))
            oRes.stClientPosnRespData(iRow).BuyValue = Convert.ToSingle(mdlCommon.getDecDataIFColExists(DtRow, "BuyValue"))
            oRes.stClientPosnRespData(iRow).SellValue = Convert.ToSingle(mdlCommon.getDecDataIFColExists(DtRow, "SellValue"))
            oRes.stClientPosnRespData(iRow).NetValue = Convert.ToSingle(mdlCommon.getDecDataIFColExists(DtRow, "NetValue"))
        Catch ex As Exception
            ErrorLog(ex)
            Throw
        End Try
    End Sub
End Module
