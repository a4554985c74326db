Imports System.Data.SqlClient
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports ClientServer.mdlCommon
Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeDataLayer.MSSQLDB
Imports PointerStructures

''' <summary>
''' Answers MCXSX report requests from desk clients. Five dispatcher functions match a message code
''' and pass the raw request bytes, the socket and the code to one report handler; they return False
''' only for codes they do not own. Each handler decodes the bytes with Bytes2Struct, often
''' overwrites a segment, series or type value with one fixed by the dispatcher, and asks the shared
''' g_oBusLogic object for a FuncResponse that carries a DataTable. On success the rows are copied
''' into a fixed-size array inside a response struct. Each full array goes out through
''' SendData2Clients while a packet counter falls toward 0, which marks the last packet, and the
''' array is then re-created empty. A failed query, or an exception caught in the handler, produces
''' a SendErrorMsg reply under the request's own message code.
''' </summary>
Module mdlReq_MCXSX


    ''' <summary>
    ''' Routes client-position message codes to their handlers. False means only that the code is
    ''' not one this function handles. A handled code returns True even when the handler reports an
    ''' error to the desk, because every handler catches its own exceptions.
    ''' </summary>
    Public Function ProcessBytesResClientPositionReportsMCXSX(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes) As Boolean
        ' An exception that escapes a handler, or escapes ProcessLastTradeTime, is logged by the
        ' Catch below and the function still returns True, because only Case Else clears this
        ' flag.
        Dim bReturnValue As Boolean = True
        Try
            Select Case Msgcd
                ' Both position codes make the same two calls. The reply code is chosen inside the
                ' handler from the IsBod field of the decoded request, so the message code only
                ' decides that this path runs.
                Case MessageCodes.MCXSX_4G_BOD_Clients_Pos_Datareq 'cm
                    ProcessClientPositionMCXSXDataRequest(BytesRes, SocketID, Msgcd)
                    ' Runs only after the position handler has returned, that is, after all its
                    ' packets have been handed to SendData2Clients.
                    ProcessLastTradeTime(BytesRes, SocketID, Msgcd)
                ' Handled exactly like the BOD code above. An EOD code whose request bytes carry
                ' IsBod 1 still registers the socket and answers under the BOD reply code.
                Case MessageCodes.MCXSX_4G_EOD_Clients_Pos_Datareq 'cm
                    ProcessClientPositionMCXSXDataRequest(BytesRes, SocketID, Msgcd)
                    ProcessLastTradeTime(BytesRes, SocketID, Msgcd)
                Case MessageCodes.MCXSX_Client_Position_Req_CM
                    ' F and FQ with True are the BOD variants. F with False is the only EOD
                    ' combination, and the only one the handler's EOD branch maps to a reply code.
                    ProcessAllClientsCRTMCXSXRequest(BytesRes, SocketID, "F", True, Msgcd)
                ' FQ with True answers under MCXSX_Client_Position_Res_FNO_CM, the only FQ reply
                ' the multi-segment 30-row handler has.
                Case MessageCodes.MCXSX_Client_Position_Req_FNO_CM
                    ProcessAllClientsCRTMCXSXRequest(BytesRes, SocketID, "FQ", True, Msgcd)
                ' The reply code comes from this FQ and True:
                ' MCXSX_Client_Position_Res_FNO_UniSeg. A non-blank Segement in the request bytes
                ' changes only the query, not the reply code.
                Case MessageCodes.MCXSX_Client_Position_Req_FNO_UNISEGMENT
                    ProcessAllClientsCRTMCXSXRequestUni(BytesRes, SocketID, "FQ", True, Msgcd)
                ' F with False lands in the handler's EOD branch and answers under
                ' MCXSX_Client_Position_EOD_CM.
                Case MessageCodes.MCXSX_Client_Position_Req_EOD_CM
                    ProcessAllClientsCRTMCXSXRequest(BytesRes, SocketID, "F", False, Msgcd)
                ' In the uni-segment handler, F with False answers under
                ' M2M_CL_Posn_Datares_NEG_UNISEG.
                Case MessageCodes.MCXSX_ClientPositionReportRequestUniSegment
                    ProcessAllClientsCRTMCXSXRequestUni(BytesRes, SocketID, "F", False, Msgcd)
                ' The naked short handler takes no segment, and every one of its packets goes
                ' under MCXSX_Req_Naked_Short_Res.
                Case MessageCodes.MCXSX_Req_Naked_Short
                    ProcessNakedShortMCXSXFNORequest(BytesRes, SocketID, Msgcd)
                Case Else
                    bReturnValue = False
            End Select
        Catch ex As Exception
            ' The exception is only logged. No error message reaches the desk from the dispatcher
            ' itself, and the function still returns True.
            ErrorLog(ex)
        End Try
        Return bReturnValue
    End Function

    ''' <summary>
    ''' Routes margin and SPAN message codes. False means the code is not one of these.
    ''' </summary>
    Public Function ProcessBytesResMarginReportsMCXSX(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes) As Boolean
        Dim bReturnValue As Boolean = True
        Try
            Select Case Msgcd
                Case MessageCodes.MCXSX_Span_Statement_Datareq_FNO_EOD
                    ' Type 2 selects the EOD reply code and 3 the BOD one. Both use the same
                    ' business call.
                    ProcessMCXSXFNOM2MSummaryIII(BytesRes, SocketID, 2, Msgcd)
                Case MessageCodes.MCXSX_Span_Statement_Datareq_FNO_BOD
                    ProcessMCXSXFNOM2MSummaryIII(BytesRes, SocketID, 3, Msgcd)
                ' Scrip-wise margin has a single reply code, so no type or segment is passed.
                Case MessageCodes.MCXSX_Req_Scrip_Wise_Margin
                    ProcessScripMarginMCXSXRequest(BytesRes, SocketID, Msgcd)
                ' Type 1 keeps every packet of this reply under MCXSX_Req_Scrip_Client_Margin_Res.
                Case MessageCodes.MCXSX_Req_Scrip_Client_Margin
                    ProcessScripClientMarginMCXSXRequest(BytesRes, SocketID, 1, Msgcd)
                Case MessageCodes.MCXSX_Req_Latest_SPAN
                    ' The status is sent before the SPAN query runs, so the desk gets it even when
                    ' the query fails or returns no rows.
                    SendSpanStatus(SocketID, MessageCodes.FileDetails, "")
                    ' The request bytes reach the SPAN handler unchanged. Only the status call
                    ' above uses the fixed FileDetails code and an empty string.
                    ProcessMCXSXLatestSPAN(BytesRes, SocketID, Msgcd)

                Case Else
                    bReturnValue = False
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return bReturnValue
    End Function
    ''' <summary>
    ''' Routes trade, turnover and scrip-quantity message codes. False means the code is not one of
    ''' these.
    ''' </summary>
    Public Function ProcessBytesResTradesDataReportsMCXSX(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes) As Boolean
        Dim bReturnValue As Boolean = True
        Try
            Select Case Msgcd
                ' TN picks MCXSX_Trades_Datares_CM inside the handler, and BD below picks
                ' MCXSX_Trades_Datares_FNO. The same string is also passed to the business query
                ' as its type.
                Case MessageCodes.MCXSX_Trades_Datareq_CM
                    ProcessMCXSXTradesData(BytesRes, SocketID, "TN", Msgcd)
                Case MessageCodes.MCXSX_Trades_Datareq_FNO
                    ProcessMCXSXTradesData(BytesRes, SocketID, "BD", Msgcd)
                ' N here and F below are written into the request's Segment before the query,
                ' replacing whatever the desk sent. They also pick the CM or derivatives turnover
                ' reply code.
                Case MessageCodes.MCXSX_TurnOverDataRequestCM
                    ProcessTurnOverMCXSXDataRequest(BytesRes, SocketID, "N", Msgcd)
                Case MessageCodes.MCXSX_TurnOverDataRequestDERIVATIVES
                    ProcessTurnOverMCXSXDataRequest(BytesRes, SocketID, "F", Msgcd)
                ' Every packet of this reply goes under MCXSX_All_Cl_Scrip_Wise_Cash_Qty_Res.
                Case MessageCodes.MCXSX_Req_Scrip_Wise_Cash_Qty
                    ProcessAllClScripWiseMCXSXQtyRequest(BytesRes, SocketID, "C", Msgcd)
                ' With C, the uni handler answers under the same cash reply code as the line
                ' above. Its query goes through the uni-segment overload, which receives only the
                ' segment, False and the client code.
                Case MessageCodes.MCXSX_Client_Scrip_Wise_Cash_Request
                    ProcessAllClScripWiseMCXSXQtyRequestUni(BytesRes, SocketID, "C", Msgcd)
                ' FNO scrip-wise quantities take no segment and answer under
                ' MCXSX_Req_ScripWise_FNO_Qty_Res.
                Case MessageCodes.MCXSX_Req_ScripWise_FNO_Qty
                    ProcessScripWiseMCXSXFNOQtyRequest(BytesRes, SocketID, Msgcd)

                ' In the uni handler, any segment other than C answers under
                ' MCXSX_Req_ScripWise_FNO_Qty_Res_Universal, so F lands there.
                Case MessageCodes.MCXSX_Req_ScripWise_FNO_Qty_Universal
                    ProcessAllClScripWiseMCXSXQtyRequestUni(BytesRes, SocketID, "F", Msgcd)

                ' The combined cash handler answers under MCXSX_Req_Combined_Scrip_Qty_CM_Res.
                Case MessageCodes.MCXSX_Req_Combined_Scrip_Qty_CM
                    ProcessCombinedScripMCXSXCashRequest(BytesRes, SocketID, "C", Msgcd)

                ' In the details handler, C leaves the request exactly as the desk sent it and
                ' answers under the derivatives reply code.
                Case MessageCodes.MCXSX_Req_Combined_Scrip_Qty_Derivatives
                    ProcessCombinedScripMCXSXDetailsRequest(BytesRes, SocketID, "C", Msgcd)

                ' F is written into the request's Segment before the combined FNO query.
                Case MessageCodes.MCXSX_Req_Combined_FNO_Qty
                    ProcessCombinedScripMCXSXFNORequest(BytesRes, SocketID, "F", Msgcd)

                ' F forces Segment to F, trims Series, and answers under
                ' MCXSX_Req_Combined_Scrip_Qty_FNO_Res.
                Case MessageCodes.MCXSX_Req_Combined_Scrip_Qty_FNO
                    ProcessCombinedScripMCXSXDetailsRequest(BytesRes, SocketID, "F", Msgcd)

                Case Else
                    bReturnValue = False
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return bReturnValue
    End Function

    ''' <summary>
    ''' Routes customer, terminal, group and branch report codes. False means the code is not one of
    ''' these.
    ''' </summary>
    Public Function ProcessBytesResCleintsDataReportsMCXSX(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes) As Boolean
        Dim bReturnValue As Boolean = True
        Try
            Select Case Msgcd
                ' TN selects the normal trades reply. The last-trade-time call runs only after the
                ' trade handler has returned, that is, after all its packets have been handed to
                ' SendData2Clients.
                Case MessageCodes.MCXSXCustomerTradesRequestNormal
                    ProcessMCXSXCustTradesRequest(BytesRes, SocketID, "TN", Msgcd)
                    ProcessLastTradeTime(BytesRes, SocketID, Msgcd)

                ' TD selects the detail reply, and the business query receives TD as well.
                Case MessageCodes.MCXSXCustomerTradesRequestDetail
                    ProcessMCXSXCustTradesRequest(BytesRes, SocketID, "TD", Msgcd)
                    ProcessLastTradeTime(BytesRes, SocketID, Msgcd)

                ' N here and F below become the request's Segment and pick the CM or FN customer
                ' turnover reply code.
                Case MessageCodes.MCXSX_CUSTOMER_WISE_TURNOVER_CM
                    ProcessMCXSXCustTOverRequest(BytesRes, SocketID, "N", Msgcd)

                Case MessageCodes.MCXSX_CUSTOMER_WISE_TURNOVER_FN
                    ProcessMCXSXCustTOverRequest(BytesRes, SocketID, "F", Msgcd)

                ' This FNO code and the CM code at the end of the Select share
                ' ProcessTMMCXSXTORequest, which reads TMCode and TMName rather than client
                ' columns.
                Case MessageCodes.MCXSX__CUST_WISE_T_OVER_REQ_FNO
                    ProcessTMMCXSXTORequest(BytesRes, SocketID, "F", Msgcd)

                ' N and F select MCXSX_TERMINAL_RES_CM or MCXSX_TERMINAL_SUMM_RES_FNO, and are
                ' also written into the request's Segment.
                Case MessageCodes.MCXSXTerminalSummaryRequestCM
                    ProcessMCXSXTerminalSummayRequest(BytesRes, SocketID, "N", Msgcd)

                Case MessageCodes.MCXSXTerminalSummaryRequestFNO
                    ProcessMCXSXTerminalSummayRequest(BytesRes, SocketID, "F", Msgcd)

                ' The client-wise terminal handler passes the segment to its query as an argument.
                ' N and F pick the CM or FNO reply.
                Case MessageCodes.MCXSXClientWiseTerminalRequestCM
                    ProcessMCXSXCLWiseTerminal(BytesRes, SocketID, "N", Msgcd)

                Case MessageCodes.MCXSXClientWiseTerminalRequestFNO
                    ProcessMCXSXCLWiseTerminal(BytesRes, SocketID, "F", Msgcd)

                ' For group turnover, N and F become the request's Segment and choose the reply
                ' code.
                Case MessageCodes.MCXSX_GROUP_WISE_T_OVER_REQ_CM
                    ProcessGrpWiseMCXSXTOver(BytesRes, SocketID, "N", Msgcd)

                Case MessageCodes.MCXSX_GROUP_WISE_T_OVER_REQ_FNO
                    ProcessGrpWiseMCXSXTOver(BytesRes, SocketID, "F", Msgcd)

                ' The branch summary handler has a reply only for F, and F is what is passed here.
                Case MessageCodes.MCXSX_BR_WISE_SUMMARY_REQ_FNO
                    ProcessBrWiseMCXSXSummaryRequest(BytesRes, SocketID, "F", Msgcd)

                ' The detail handler has reply codes for C and F, but only F is routed to it.
                Case MessageCodes.MCXSX_BR_WISE_SUM_DETAIL_FNO
                    ProcessMCXSXBrWiseSummaryDetailsRequest(BytesRes, SocketID, "F", Msgcd)

                ' N answers under MCXSX_CUST_WISE_T_OVER_RES_CM in ProcessTMMCXSXTORequest.
                Case MessageCodes.MCXSX_CUST_WISE_T_OVER_CM
                    ProcessTMMCXSXTORequest(BytesRes, SocketID, "N", Msgcd)


                Case Else
                    bReturnValue = False
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return bReturnValue
    End Function

    ''' <summary>
    ''' Routes long/short, market position, ban and illiquid scrip codes. False means the code is
    ''' not one of these.
    ''' </summary>
    Public Function ProcessBytesResMoreReportsMCXSX(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes) As Boolean
        Dim bReturnValue As Boolean = True
        Try
            Select Case Msgcd
                ' The per-client long/short report takes no segment and has one reply code.
                Case MessageCodes.MCXSX_Long_Short_Report
                    ProcessMCXSXLongShortReport(BytesRes, SocketID, Msgcd)
                Case MessageCodes.MCXSX_Long_Short_Scrip_Report
                    ProcessMCXSXLongShortScripReport(BytesRes, SocketID, Msgcd)
                ' C answers under MCXSX_OutMarketPosnResCurr. F, and any other type, answers under
                ' MCXSX_OurMarketPositionResponse. The type reaches the query through the Series
                ' field.
                Case MessageCodes.MCXSX_OurMarketPositionRequestCurr
                    ProcessOurMktPosnMCXSXRequest(BytesRes, SocketID, "C", Msgcd)
                Case MessageCodes.MCXSX_OurMarketPositionRequest
                    ProcessOurMktPosnMCXSXRequest(BytesRes, SocketID, "F", Msgcd)
                ' All and Trd both call ProcessBanScripsMCXSXRequest. The string goes to the query
                ' as an argument and also picks between the two FNO reply codes.
                Case MessageCodes.MCXSX_Banscrips_Request_FNO
                    ProcessBanScripsMCXSXRequest(BytesRes, SocketID, "All", Msgcd)
                Case MessageCodes.MCXSX_Trans_Req_FNO
                    ProcessBanScripsMCXSXRequest(BytesRes, SocketID, "Trd", Msgcd)
                ' Ban scrip trades take no segment and answer under
                ' MCXSX_Req_Ban_Scrips_Trades_Res.
                Case MessageCodes.MCXSX_Req_Ban_Scrips_Trad
                    ProcessMCXSXBanScripsTradesRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.MCXSX_Req_Ban_Scripssummary
                    ProcessBanScripsummaryMCXSXRequest(BytesRes, SocketID, Msgcd)
                ' TN answers under MCXSX_CMLiquidityScripsResponseTN. TNA has a reply code in the
                ' handler but is not routed from here.
                Case MessageCodes.MCXSX_CMLiquidityScripsRequest
                    ProcessIlliquidScripsMCXSXRequest(BytesRes, SocketID, "TN", Msgcd)
                Case Else
                    bReturnValue = False
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return bReturnValue
    End Function

    ''' <summary>
    ''' Position report for the client code in the request, sent 150 rows per packet. BOD requests
    ''' register the socket for that client. Data goes out only when the request's segment is F,
    ''' under the BOD or EOD reply code that IsBod selects.
    ''' </summary>
    Public Sub ProcessClientPositionMCXSXDataRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        ' Declared before the Try so the Catch can still send its Msg. If the failure comes before
        ' the business call returns, that Msg is the default of a New FuncResponse.
        Dim oResponse As New FuncResponse
        Try
            Dim oClientPosnDataReq As New ClientPositionDataRequest
            ' Bytes2Struct rebuilds the request from the raw bytes using the struct's type, and
            ' the decoded value replaces the empty instance made on the line above.
            oClientPosnDataReq = Bytes2Struct(Bytes2Process, oClientPosnDataReq.GetType)
            Dim strSegment As String = ""
            strSegment = oClientPosnDataReq.Segment.Trim
            ' The business query asks for segment CF when the desk sends CT or ST. strSegment
            ' keeps the desk's value so it can be put back after the query.
            If oClientPosnDataReq.Segment.Trim = "CT" Or oClientPosnDataReq.Segment.Trim = "ST" Then
                oClientPosnDataReq.Segment = "CF"
            End If

            oResponse = g_oBusLogic.GetClientPositionMCXSXFNOData(oClientPosnDataReq)
            ' Restored before any send test, so the Segment checks below compare against what the
            ' desk asked for, not CF.
            oClientPosnDataReq.Segment = strSegment.Trim
            If oResponse.bStatus = True Then
                ' oRetObject is taken as a DataTable. If the business layer put any other type
                ' there, the conversion throws and the request ends in the Catch.
                Dim dtClPosnData As DataTable = oResponse.oRetObject
                Dim oClPosnDataRes As New stClientPositionDataResponse
                ' ReDim with upper bound 149 gives the 150 slots that one packet carries.
                ReDim oClPosnDataRes.stClPosnData(149)
                ' The registration runs before the row loop and only for BOD requests. It
                ' therefore happens even when the table is empty or the segment gets no packets.
                If oClientPosnDataReq.IsBod = 1 Then
                    AddSocket2Coll(g_slClientsForSummary, oClientPosnDataReq.ClientCode, SocketID, MsgCd)
                End If

                ' 150 rows per packet. "/" is floating division, so 320 rows give 2.13, rounded up
                ' to 3. Pktcount counts the packets still to come, including the current one: mid
                ' packets leave with 2 and 1, and the last with 0.
                oClPosnDataRes.Pktcount = Math.Ceiling(dtClPosnData.Rows.Count / 150)
                For iIndex As Integer = 0 To dtClPosnData.Rows.Count - 1
                    ' Rows 0 to 149 fill slots 0 to 149, and row 150 starts again at slot 0 of the
                    ' next packet. With 320 rows, row 319 lands in slot 19 of the third packet.
                    Dim Index As Integer = iIndex Mod 150
                    With oClPosnDataRes.stClPosnData(Index)
                        ' These columns are read without checks. A missing column throws in the
                        ' DataRow indexer, and a DBNull cannot be converted to a string or number
                        ' field. Either case ends the reply in the Catch, after any packets
                        ' already sent.
                        .BranchCode = dtClPosnData.Rows(iIndex)("BranchID")
                        .ClientCode = dtClPosnData.Rows(iIndex)("ClientCode")
                        .Category = dtClPosnData.Rows(iIndex)("Category")
                        .BSEScripCode = dtClPosnData.Rows(iIndex)("ScripCode")
                        .AZCat = dtClPosnData.Rows(iIndex)("AZCat")
                        Dim iToken As Integer
                        ' The IsNumeric check keeps a non-numeric NSE code from throwing in CType,
                        ' which would abort every packet not yet sent.
                        If IsNumeric(CStr(dtClPosnData.Rows(iIndex)("ScripCodeNSE"))) = True Then iToken = CType(dtClPosnData.Rows(iIndex)("ScripCodeNSE"), Integer)
                        .TokenNo = iToken
                        .NSEScripCode = dtClPosnData.Rows(iIndex)("ScripCodeNSE")
                        .Exchange = getStrDataIFColExists(dtClPosnData.Rows(iIndex), "Exchange")
                        .SymbolSeries = dtClPosnData.Rows(iIndex)("SymbolSeries")
                        .Series = dtClPosnData.Rows(iIndex)("Series")
                        .BOD = dtClPosnData.Rows(iIndex)("BOD")
                        .Rate = dtClPosnData.Rows(iIndex)("Rate")
                        .BODValue = dtClPosnData.Rows(iIndex)("BODValue")
                        .BuyQty = dtClPosnData.Rows(iIndex)("BuyQty")
                        .BuyAvgRate = dtClPosnData.Rows(iIndex)("BuyAvgRate")
                        .BuyValue = dtClPosnData.Rows(iIndex)("BuyValue")
                        .SellQty = dtClPosnData.Rows(iIndex)("SellQty")
                        .SellAvgRate = dtClPosnData.Rows(iIndex)("SellAvgRate")
                        .SellValue = dtClPosnData.Rows(iIndex)("SellValue")
                        .LastRate = dtClPosnData.Rows(iIndex)("LastRate")
                        .NetValue = dtClPosnData.Rows(iIndex)("NetValue")

                        ' Margin, expiry and strike are filled only when the table has a SpanMgn
                        ' column. Without it, those fields keep their defaults.
                        If dtClPosnData.Rows(iIndex).Table.Columns.IndexOf("SpanMgn") <> -1 Then
                            ' DBNull margins are sent as 0. Assigning DBNull to the numeric field
                            ' would throw and end the whole reply in the Catch.
                            If dtClPosnData.Rows(iIndex)("SPANMgn") Is DBNull.Value = True Then
                                .SPANMgn = 0
                            Else
                                .SPANMgn = dtClPosnData.Rows(iIndex)("SPANMgn")
                            End If
                            If dtClPosnData.Rows(iIndex)("ExposureMgn") Is DBNull.Value = True Then
                                .ExposureMgn = 0
                            Else
                                .ExposureMgn = dtClPosnData.Rows(iIndex)("ExposureMgn")
                            End If
                            ' Expiry is set only when the column exists and IsDate accepts its
                            ' value. Otherwise the field keeps its default.
                            If (dtClPosnData.Rows(iIndex).Table.Columns.IndexOf("Expiry") <> -1 AndAlso IsDate(dtClPosnData.Rows(iIndex)("Expiry"))) = True Then .Expiry = D2N(dtClPosnData.Rows(iIndex)("Expiry"))
                            .StrikePrice = getNumDataIFColExists(dtClPosnData.Rows(iIndex), "StrikePrice")
                        End If
                    End With
                    ' A full packet is sent here only when more rows follow. The packet holding
                    ' the very last row is always left for the block after the loop, so that it
                    ' carries Pktcount 0. With exactly 300 rows, row 300 does not send here, and
                    ' the final block sends 150 rows with 0.
                    If (iIndex + 1) Mod 150 = 0 Then
                        If iIndex <> dtClPosnData.Rows.Count - 1 Then
                            oClPosnDataRes.Pktcount -= 1
                            If oClientPosnDataReq.IsBod = 1 Then
                                ' Packets are built for every segment, but only a request whose
                                ' Segment is "F" has them sent. BOD goes under the BOD reply code
                                ' and EOD under the EOD one. An IsBod other than 0 or 1 sends
                                ' nothing.
                                If oClientPosnDataReq.Segment = "F" Then
                                    SendData2Clients(oClPosnDataRes, MessageCodes.MCXSX_4G_BOD_Clients_Pos_DataRes, SocketID)
                                End If
                            ElseIf oClientPosnDataReq.IsBod = 0 Then
                                If oClientPosnDataReq.Segment = "F" Then
                                    SendData2Clients(oClPosnDataRes, MessageCodes.MCXSX_4G_EOD_Clients_Pos_DataRes, SocketID)
                                End If
                            End If
                            ' ReDim without Preserve gives 150 fresh default entries, so a short
                            ' final packet carries no rows from the packet before it.
                            ReDim oClPosnDataRes.stClPosnData(149)
                        End If
                    End If
                Next
                ' For an empty table Pktcount is 0 from the start, so nothing at all is sent. Any
                ' non-empty table reaches here with Pktcount of at least 1.
                If oClPosnDataRes.Pktcount <> 0 Then
                    ' Forcing 0 marks this as the last packet, whatever value the counter had
                    ' reached.
                    oClPosnDataRes.Pktcount = 0
                    If oClientPosnDataReq.IsBod = 1 Then
                        If oClientPosnDataReq.Segment = "F" Then
                            SendData2Clients(oClPosnDataRes, MessageCodes.MCXSX_4G_BOD_Clients_Pos_DataRes, SocketID)
                        End If
                    ElseIf oClientPosnDataReq.IsBod = 0 Then
                        If oClientPosnDataReq.Segment = "F" Then
                            SendData2Clients(oClPosnDataRes, MessageCodes.MCXSX_4G_EOD_Clients_Pos_DataRes, SocketID)
                        End If
                    End If
                End If
            Else
                ' A failed query replies with the business layer's message under the request's own
                ' code, and no data packet is sent.
                SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Packets sent before the exception stay sent, so the desk can receive data followed
            ' by this error.
            SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
        End Try
    End Sub


    ''' <summary>
    ''' Client positions for all clients of a login, sent 30 per packet. Segment and IsBOD from the
    ''' dispatcher choose the reply code, not the request bytes.
    ''' </summary>
    Public Sub ProcessAllClientsCRTMCXSXRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Segment As String, ByVal IsBOD As Boolean, ByVal MsgCd As MessageCodes)
        Try
            ' Declared inside the Try, so it is out of scope in the Catch below. That Catch
            ' therefore has no business message to send.
            Dim oResponse As New FuncResponse
            Dim oClPosDataReq As New ClientPosnRequest
            oClPosDataReq = Bytes2Struct(Bytes2Process, oClPosDataReq.GetType)

            ' The query receives the dispatcher's segment and BOD flag, an empty string, and the
            ' trimmed LoginID and ClientCode from the request. No other request field is passed
            ' on.
            oResponse = g_oBusLogic.getAllClientPositionMCXSXCF(Segment, IsBOD, "", oClPosDataReq.LoginID.Trim, oClPosDataReq.ClientCode.Trim)

            If oResponse.bStatus = True Then
                Dim oClDetails As New stClientDetails
                ' The result is a stClientDetails whose dtClientData holds the rows. The empty
                ' struct made above is replaced by oRetObject.
                oClDetails = oResponse.oRetObject
                Dim blRemainingData As Boolean = False

                Dim oClPosDataRes As New stClientPositionResponse
                ' Math.Ceiling rounds up, so 31 rows give 2 packets and exactly 30 rows give 1.
                Dim Pktcount As Integer = Math.Ceiling(oClDetails.dtClientData.Rows.Count / 30)
                oClPosDataRes.Pktcount = Pktcount
                ' Thirty slots, indexes 0 to 29, one per row.
                ReDim oClPosDataRes.stClientPosnRespData(29)

                Dim dtClientDetails As DataTable = oClDetails.dtClientData
                Dim ClientCntr As Integer = 0
                For iRow As Integer = 0 To dtClientDetails.Rows.Count - 1
                    ' ClientCntr runs from 0 to 29, and a packet is sent when the row landing in
                    ' slot 29 has been placed, so each packet holds 30 rows. With 65 rows,
                    ' Pktcount starts at 3. Packets leave after rows 30 and 60 carrying 2 and 1,
                    ' and the last 5 rows go out after the loop carrying 0.
                    If ClientCntr = 29 Then
                        blRemainingData = False
                        Pktcount -= 1
                        oClPosDataRes.Pktcount = Pktcount
                        ' This handler always passes False to ConvertDtSttoStru, whatever IsBOD
                        ' is. The uni-segment handler passes IsBOD through.
                        ConvertDtSttoStru(oClPosDataRes, dtClientDetails.Rows(iRow), ClientCntr, False)
                        If IsBOD = True Then
                            If Segment = "F" Then
                                SendData2Clients(oClPosDataRes, MessageCodes.MCXSX_Client_Position_Res_CM, SocketID)
                            ElseIf Segment = "FQ" Then
                                SendData2Clients(oClPosDataRes, MessageCodes.MCXSX_Client_Position_Res_FNO_CM, SocketID)
                            End If
                        Else
                            If Segment = "F" Then
                                SendData2Clients(oClPosDataRes, MessageCodes.MCXSX_Client_Position_EOD_CM, SocketID)
                            End If
                        End If
                        ' A fresh array clears the previous packet's rows, so a short last packet
                        ' does not repeat them in its unused slots.
                        ReDim oClPosDataRes.stClientPosnRespData(29)
                        ' Resetting the counter to 0 makes the next row start the next packet at
                        ' slot 0.
                        ClientCntr = 0
                    Else
                        blRemainingData = True
                        ' A row that does not land in slot 29 is placed at the current counter,
                        ' which then moves on. blRemainingData records that rows are waiting to be
                        ' sent.
                        ConvertDtSttoStru(oClPosDataRes, dtClientDetails.Rows(iRow), ClientCntr, False)
                        ClientCntr += 1
                    End If
                Next
                ' blRemainingData is True only when rows were placed after the last send. When the
                ' row count is a multiple of 30, including zero, the last packet already left
                ' inside the loop (with 0 for a non-empty table), and the Else below sends
                ' oResponse.Msg through SendErrorMsg.
                If blRemainingData = True Then
                    ' The leftover rows take the counter down one last time, to 0. For 65 rows it
                    ' starts at 3, the two full packets take it to 1, and this step takes it to 0.
                    Pktcount -= 1
                    oClPosDataRes.Pktcount = Pktcount
                    If IsBOD = True Then
                        If Segment = "F" Then
                            SendData2Clients(oClPosDataRes, MessageCodes.MCXSX_Client_Position_Res_CM, SocketID)
                        ElseIf Segment = "FQ" Then
                            SendData2Clients(oClPosDataRes, MessageCodes.MCXSX_Client_Position_Res_FNO_CM, SocketID)
                        End If
                    Else
                        If Segment = "F" Then
                            SendData2Clients(oClPosDataRes, MessageCodes.MCXSX_Client_Position_EOD_CM, SocketID)
                        End If
                    End If
                Else
                    SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
                End If
            Else
                ' A failed query sends the business layer's message, and no data packet is sent.
                SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' The Catch sends a fixed text rather than oResponse.Msg, so the desk sees the same
            ' message for any exception here.
            SendErrorMsg(SocketID, "Error to Process 'ProcessAllClientsCRTRequest'", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Uni-segment variant of the client position report. Paging and end-of-table behaviour match
    ''' ProcessAllClientsCRTMCXSXRequest.
    ''' </summary>
    Public Sub ProcessAllClientsCRTMCXSXRequestUni(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Segment As String, ByVal IsBOD As Boolean, ByVal MsgCd As MessageCodes)
        Dim oResponse As New FuncResponse
        Try
            Dim oAllposnfilter As New Allposnfilter
            ' The request is decoded as an Allposnfilter, a different layout from
            ' ClientPosnRequest, and the whole struct is passed to the query.
            oAllposnfilter = Bytes2Struct(Bytes2Process, oAllposnfilter.GetType)
            ' A blank Segement from the desk falls back to the dispatcher's segment. A non-blank
            ' one overrides it for the query only; the reply code below follows the dispatcher's
            ' segment, as in ProcessAllClientsCRTRequestUni.
            If oAllposnfilter.Segement = "" Then
                oAllposnfilter.Segement = Segment
            End If
            ' The filter struct itself goes to the query, so every filter field the desk set
            ' reaches it, together with the segment settled above.
            oResponse = g_oBusLogic.getAllClientPositionCFMCXSXUni(oAllposnfilter)

            If oResponse.bStatus = True Then
                Dim oClDetails As New stClientDetails
                oClDetails = oResponse.oRetObject
                Dim blRemainingData As Boolean = False

                Dim oClPosDataRes As New stClientPositionResponse
                ' 30 rows per packet, rounded up: 61 rows give 3 packets holding 30, 30 and 1
                ' rows.
                Dim Pktcount As Integer = Math.Ceiling(oClDetails.dtClientData.Rows.Count / 30)
                oClPosDataRes.Pktcount = Pktcount
                ReDim oClPosDataRes.stClientPosnRespData(29)

                Dim dtClientDetails As DataTable = oClDetails.dtClientData
                Dim ClientCntr As Integer = 0
                For iRow As Integer = 0 To dtClientDetails.Rows.Count - 1
                    If ClientCntr = 29 Then
                        blRemainingData = False
                        Pktcount -= 1
                        oClPosDataRes.Pktcount = Pktcount
                        ' IsBOD is passed through here, so the row conversion sees the same flag
                        ' that chooses the reply code below.
                        ConvertDtSttoStru(oClPosDataRes, dtClientDetails.Rows(iRow), ClientCntr, IsBOD)
                        ' BOD replies exist for CF, C and FQ. EOD replies exist for CF, C, B, N
                        ' and F. Any other segment still runs the query and builds packets, but no
                        ' data packet is sent.
                        If IsBOD = True Then
                            If Segment = "CF" Then
                                SendData2Clients(oClPosDataRes, MessageCodes.CM_Client_Position_BOD_UniSeg_Res, SocketID)
                            ElseIf Segment = "C" Then
                                SendData2Clients(oClPosDataRes, MessageCodes.MCXSX_Client_Pos_Datares_Cust_Wise_Cash_UniSeg, SocketID)
                            ElseIf Segment = "FQ" Then
                                SendData2Clients(oClPosDataRes, MessageCodes.MCXSX_Client_Position_Res_FNO_UniSeg, SocketID)
                            End If
                        Else
                            If Segment = "CF" Then
                                SendData2Clients(oClPosDataRes, MessageCodes.ClientPositionAvg_Datares_CM, SocketID)
                            ElseIf Segment = "C" Then
                                SendData2Clients(oClPosDataRes, MessageCodes.MCXSX_Cl_Pos_DataresNeg_Cash_Us, SocketID)
                            ElseIf Segment = "B" Then
                                SendData2Clients(oClPosDataRes, MessageCodes.M2M_CL_Posn_Datares_NEG_BSEFNO_US, SocketID)
                            ElseIf Segment = "N" Then
                                SendData2Clients(oClPosDataRes, MessageCodes.M2M_CL_Posn_Datares_NEG_NSEFO_UNIS, SocketID)
                            ElseIf Segment = "F" Then
                                SendData2Clients(oClPosDataRes, MessageCodes.M2M_CL_Posn_Datares_NEG_UNISEG, SocketID)
                            End If
                        End If
                        ReDim oClPosDataRes.stClientPosnRespData(29)
                        ClientCntr = 0
                    Else
                        blRemainingData = True
                        ConvertDtSttoStru(oClPosDataRes, dtClientDetails.Rows(iRow), ClientCntr, IsBOD)
                        ClientCntr += 1
                    End If
                Next
                ' Same rule as the other 30-row handlers: when the table is empty, or its size is
                ' a multiple of 30, this falls to the Else and sends oResponse.Msg as an error.
                If blRemainingData = True Then
                    Pktcount -= 1
                    oClPosDataRes.Pktcount = Pktcount
                    If IsBOD = True Then
                        If Segment = "CF" Then
                            SendData2Clients(oClPosDataRes, MessageCodes.CM_Client_Position_BOD_UniSeg_Res, SocketID)
                        ElseIf Segment = "C" Then
                            SendData2Clients(oClPosDataRes, MessageCodes.MCXSX_Client_Pos_Datares_Cust_Wise_Cash_UniSeg, SocketID)
                        ElseIf Segment = "FQ" Then
                            SendData2Clients(oClPosDataRes, MessageCodes.MCXSX_Client_Position_Res_FNO_UniSeg, SocketID)
                        End If
                    Else
                        If Segment = "CF" Then
                            SendData2Clients(oClPosDataRes, MessageCodes.ClientPositionAvg_Datares_CM, SocketID)
                        ElseIf Segment = "C" Then
                            SendData2Clients(oClPosDataRes, MessageCodes.MCXSX_Cl_Pos_DataresNeg_Cash_Us, SocketID)
                        ElseIf Segment = "B" Then
                            SendData2Clients(oClPosDataRes, MessageCodes.M2M_CL_Posn_Datares_NEG_BSEFNO_US, SocketID)
                        ElseIf Segment = "N" Then
                            SendData2Clients(oClPosDataRes, MessageCodes.M2M_CL_Posn_Datares_NEG_NSEFO_UNIS, SocketID)
                        ElseIf Segment = "F" Then
                            SendData2Clients(oClPosDataRes, MessageCodes.M2M_CL_Posn_Datares_NEG_UNISEG, SocketID)
                        End If
                    End If
                Else
                    SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
                End If
            Else
                ' A failed query sends the business layer's message, and no data packet is sent.
                SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' If the failure comes before the business call returns, oResponse is still the New
            ' FuncResponse made at the top. The desk then gets that object's default Msg.
            SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Naked short report, 150 rows per packet. Money fields are sent times 100, as whole
    ''' hundredths; quantities are sent unscaled.
    ''' </summary>
    Public Sub ProcessNakedShortMCXSXFNORequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim oResponse As New FuncResponse
        Try
            Dim oClientPosDataReq As New ClientPosnRequest
            oClientPosDataReq = Bytes2Struct(Bytes2Process, oClientPosDataReq.GetType)
            ' The whole decoded request goes to the naked short query.
            oResponse = g_oBusLogic.GetNakedShortMCXSXFNOData(oClientPosDataReq)
            If oResponse.bStatus = True Then
                Dim dtClientData As DataTable = oResponse.oRetObject
                Dim oShortageReportResponse As New stShortageReportResponse
                ReDim oShortageReportResponse.stShortRepData(149)
                ' 150 rows per packet, rounded up, so 151 rows give 2 packets.
                oShortageReportResponse.Pktcount = Math.Ceiling(dtClientData.Rows.Count / 150)
                For iIndex As Integer = 0 To dtClientData.Rows.Count - 1
                    ' The slot within the current packet. Row 150 goes to slot 0 of the second
                    ' packet.
                    Dim index As Integer = iIndex Mod 150
                    With oShortageReportResponse.stShortRepData(index)
                        ' BranchID and ClientCode are required. A missing column or a DBNull
                        ' throws and ends the reply in the Catch.
                        .BranchCode = dtClientData.Rows(iIndex)("BranchID")
                        ' BranchName and ClientName are optional. Without the column, the slot is
                        ' sent as an empty string.
                        If dtClientData.Columns.IndexOf("BranchName") <> -1 Then
                            .BranchName = dtClientData.Rows(iIndex)("BranchName")
                        Else
                            .BranchName = ""
                        End If
                        .ClientCode = dtClientData.Rows(iIndex)("ClientCode")
                        If dtClientData.Columns.IndexOf("ClientName") <> -1 Then
                            .ClientName = dtClientData.Rows(iIndex)("ClientName")
                        Else
                            .ClientName = ""
                        End If
                        If dtClientData.Columns.IndexOf("LedBal") <> -1 Then
                            ' A ledger balance of 2500.75 goes out as 250075. Without a LedBal
                            ' column the field keeps its default.
                            .LedBal = dtClientData.Rows(iIndex)("LedBal") * 100
                        End If
                        ' TokenNo is always 0 in this report, and the NSE code goes only as text.
                        .TokenNo = 0
                        ' The NSE code, symbol and BOD quantity are required. BOD goes out as
                        ' read, not scaled.
                        .NSEScripCode = dtClientData.Rows(iIndex)("ScripCodeNSE")
                        .SymbolSeries = dtClientData.Rows(iIndex)("SymbolSeries")
                        .BODQty = dtClientData.Rows(iIndex)("BOD")
                        ' Rate, BuyValue, SellValue and LastRate are multiplied by 100, so a rate
                        ' of 345.6 goes out as 34560.
                        .Rate = dtClientData.Rows(iIndex)("Rate") * 100
                        .BuyQty = dtClientData.Rows(iIndex)("BuyQty")
                        ' The averages go through ToString and Double. A DBNull becomes an empty
                        ' string that fails conversion and ends in the Catch, and packets already
                        ' sent stay sent.
                        .BuyAvgRate = CType(dtClientData.Rows(iIndex)("BuyAvgRate").ToString, Double) * 100
                        .BuyValue = dtClientData.Rows(iIndex)("BuyValue") * 100
                        .SellQty = dtClientData.Rows(iIndex)("SellQty")
                        .SellAvgRate = CType(dtClientData.Rows(iIndex)("SellAvgRate").ToString, Double) * 100
                        .SellValue = dtClientData.Rows(iIndex)("SellValue") * 100

                        .LastRate = dtClientData.Rows(iIndex)("LastRate") * 100

                        ' NetQty is required and goes out unscaled, like the other quantities.
                        .NetQty = dtClientData.Rows(iIndex)("NetQty")
                    End With

                    ' A full packet of 150 is sent only when more rows follow. The packet holding
                    ' the last row waits for the send after the loop.
                    If (iIndex + 1) Mod 150 = 0 Then
                        If iIndex <> dtClientData.Rows.Count - 1 Then
                            oShortageReportResponse.Pktcount -= 1
                            ' The counter drops before the send. With 400 rows it starts at 3, so
                            ' the two full packets leave with 2 and 1, and the final 100 rows
                            ' leave with 0.
                            SendData2Clients(oShortageReportResponse, MessageCodes.MCXSX_Req_Naked_Short_Res, SocketID)
                            ' Re-created so that a short last packet carries blank slots, not rows
                            ' from the packet before it.
                            ReDim oShortageReportResponse.stShortRepData(149)
                        End If
                    End If
                Next
                ' The last packet always goes out. An empty table yields one packet with Pktcount
                ' 0 and 150 blank entries.
                oShortageReportResponse.Pktcount = 0
                SendData2Clients(oShortageReportResponse, MessageCodes.MCXSX_Req_Naked_Short_Res, SocketID)
            Else
                ' A failed query sends the business layer's message and no packet.
                SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' If the failure comes before the business call returns, oResponse is still the New
            ' FuncResponse made at the top. The desk then gets that object's default Msg.
            SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
        End Try
    End Sub


    ''' <summary>
    ''' FNO margin summary per client, 50 rows per packet. Money and percentage fields go out times
    ''' 100.
    ''' </summary>
    Public Sub ProcessMCXSXFNOM2MSummaryIII(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Type As Int16, ByVal MsgCd As MessageCodes)
        Try
            Dim oResponse As FuncResponse
            Dim oClientReq As New ClientReq
            ' The request is decoded as ClientReq and handed whole to the summary query.
            oClientReq = Bytes2Struct(Bytes2Process, oClientReq.GetType)
            ' The dispatcher passes only 2 and 3.
            If Type = 2 Or Type = 3 Then
                oResponse = g_oBusLogic.GetMCXSXFNOM2MSummaryIII(oClientReq)
            ElseIf (Type = 4 Or Type = 5) Then
                oResponse = g_oBusLogic.GetFNOBSEM2MSummaryIII(oClientReq)
            End If
            If oResponse.bStatus = True Then
                Dim dt As New DataTable
                dt = oResponse.oRetObject
                Dim oM2MSummaryRes As New M2MSummaryRes
                ' 50 slots per packet.
                ReDim oM2MSummaryRes.M2MCFSummary(49)
                ' 120 rows give 3 packets, which leave with 2, 1 and 0.
                oM2MSummaryRes.PktCount = Math.Ceiling(dt.Rows.Count / 50)
                For iIndex As Integer = 0 To dt.Rows.Count - 1
                    Dim index As Integer = iIndex Mod 50
                    With oM2MSummaryRes.M2MCFSummary(index)
                        ' The three text fields are trimmed. ToString turns a DBNull into an empty
                        ' string, so a null here is sent empty, while a missing column still
                        ' throws.
                        .clientCode = dt.Rows(iIndex)("ClientCode").ToString.Trim
                        ' Several slots carry columns with other names: SymbolSeries holds
                        ' ClientName here. Below, MktLot holds Collateral, OptPosn holds
                        ' OptLiqValue, LedBalColl holds CollateralAHC, PDReq holds M2MPerc, and
                        ' TotalCurrMgn holds MarginPerc. The slot, not its name, decides what the
                        ' desk receives.
                        .SymbolSeries = dt.Rows(iIndex)("ClientName").ToString.Trim
                        .CustCode = dt.Rows(iIndex)("CustCode").ToString.Trim
                        ' These columns are required. A missing column or a DBNull value throws
                        ' and ends in the Catch with the generic message; packets already sent
                        ' stay sent.
                        .LedBal = CType(dt.Rows(iIndex)("LedBalFNO").ToString, Double) * 100
                        .InitSMgn = CType(dt.Rows(iIndex)("InitSPANMgn").ToString, Double) * 100
                        .InitEMgn = CType(dt.Rows(iIndex)("InitExpMgn").ToString, Double) * 100
                        .FNOM2M = CType(dt.Rows(iIndex)("FNOMTM").ToString, Double) * 100
                        .OptBuyPrem = CType(dt.Rows(iIndex)("OptBuyPrem").ToString, Double) * 100
                        .OptSellPrem = CType(dt.Rows(iIndex)("OptSellPrem").ToString, Double) * 100
                        ' Optional columns: when a column is absent its slot keeps its default.
                        If dt.Columns.IndexOf("OptM2M") <> -1 Then
                            .OptM2M = dt.Rows(iIndex)("OptM2M") * 100
                        End If
                        ' my fields start
                        .CurrSMgn = CType(dt.Rows(iIndex)("SPANMgn").ToString, Double) * 100
                        .CurrEMgn = CType(dt.Rows(iIndex)("ExposureMgn").ToString, Double) * 100

                        If dt.Columns.IndexOf("Collateral") <> -1 Then
                            .MktLot = dt.Rows(iIndex)("Collateral") * 100
                        End If
                        If dt.Columns.IndexOf("OptLiqValue") <> -1 Then
                            .OptPosn = dt.Rows(iIndex)("OptLiqValue") * 100
                        End If
                        If dt.Columns.IndexOf("CollateralAHC") <> -1 Then
                            .LedBalColl = dt.Rows(iIndex)("CollateralAHC") * 100
                        End If
                        If dt.Columns.IndexOf("M2MPerc") <> -1 Then
                            ' Percentages go out times 100, so 12.5 becomes 1250.
                            .PDReq = dt.Rows(iIndex)("M2MPerc") * 100
                        End If
                        If dt.Columns.IndexOf("MarginPerc") <> -1 Then
                            .TotalCurrMgn = dt.Rows(iIndex)("MarginPerc") * 100
                        End If
                        If dt.Columns.IndexOf("DayObligation") <> -1 Then
                            ' Day and net obligation keep their own slot names and go out times
                            ' 100 only when their columns are present.
                            .M2MDayObligation = dt.Rows(iIndex)("DayObligation") * 100
                        End If
                        If dt.Columns.IndexOf("NetObligation") <> -1 Then
                            .M2MNetObligation = dt.Rows(iIndex)("NetObligation") * 100
                        End If

                        ' my fields end
                    End With
                    ' Mid packets are sent only when more rows follow, so the final block below
                    ' always carries the last row with PktCount 0.
                    If (iIndex + 1) Mod 50 = 0 Then
                        If iIndex <> dt.Rows.Count - 1 Then
                            oM2MSummaryRes.PktCount -= 1
                            ' The type picks the reply code with the same mapping as the final
                            ' send, so every packet of one request shares a code.
                            If Type = 2 Then
                                SendData2Clients(oM2MSummaryRes, MessageCodes.MCXSX_Span_Statement_Data_Res_FNO_EOD, SocketID)
                            ElseIf Type = 3 Then
                                SendData2Clients(oM2MSummaryRes, MessageCodes.MCXSX_Span_Statement_Data_Res_FNO_BOD, SocketID)
                            ElseIf Type = 4 Then
                                SendData2Clients(oM2MSummaryRes, MessageCodes.CMBS_FNO_M2M_SummaryIIIres, SocketID)
                            ElseIf Type = 5 Then
                                SendData2Clients(oM2MSummaryRes, MessageCodes.M2M_Summary_III_Result_FNO_BSE, SocketID)
                            End If

                            ReDim oM2MSummaryRes.M2MCFSummary(49)
                        End If
                    End If
                Next
                ' The final send runs even for an empty table. That gives one blank packet with
                ' PktCount 0.
                oM2MSummaryRes.PktCount = 0
                If Type = 2 Then
                    SendData2Clients(oM2MSummaryRes, MessageCodes.MCXSX_Span_Statement_Data_Res_FNO_EOD, SocketID)
                ElseIf Type = 3 Then
                    SendData2Clients(oM2MSummaryRes, MessageCodes.MCXSX_Span_Statement_Data_Res_FNO_BOD, SocketID)
                ElseIf Type = 4 Then
                    SendData2Clients(oM2MSummaryRes, MessageCodes.CMBS_FNO_M2M_SummaryIIIres, SocketID)
                ElseIf Type = 5 Then
                    SendData2Clients(oM2MSummaryRes, MessageCodes.M2M_Summary_III_Result_FNO_BSE, SocketID)
                End If
            Else
                ' A failed query sends the business layer's message under the request's code.
                SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Any exception, including a conversion failure partway through the table, ends with
            ' this fixed text after whatever packets have already gone out.
            SendErrorMsg(SocketID, "Unable to  Process FNO M2M Summary Request", MsgCd)
        End Try
    End Sub


    ''' <summary>
    ''' Scrip-wise margins, 50 rows per packet. SymbolSeries carries the scrip name, and the high
    ''' and low figures are scaled by 100 like the current margins.
    ''' </summary>
    Public Sub ProcessScripMarginMCXSXRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim oResponse As FuncResponse
            Dim oClientPosnRequest As New ClientPosnRequest
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)
            ' The whole decoded request is the query's only input.
            oResponse = g_oBusLogic.GetScripMarginMCXSX(oClientPosnRequest)
            If oResponse.bStatus = True Then
                Dim dt As New DataTable
                dt = oResponse.oRetObject
                Dim oM2MSummaryRes As New M2MSummaryRes
                ReDim oM2MSummaryRes.M2MCFSummary(49)
                ' 50 rows per packet, rounded up: 101 rows give 3 packets.
                oM2MSummaryRes.PktCount = Math.Ceiling(dt.Rows.Count / 50)
                For iIndex As Integer = 0 To dt.Rows.Count - 1
                    Dim index As Integer = iIndex Mod 50
                    ' The scrip name goes in SymbolSeries. ToString turns a DBNull into an empty
                    ' string instead of throwing.
                    oM2MSummaryRes.M2MCFSummary(index).SymbolSeries = dt.Rows(iIndex)("ScripName").ToString
                    ' All six margin figures are required and go out times 100, so a SPAN margin
                    ' of 1820.4 becomes 182040. A DBNull becomes an empty string, which fails the
                    ' Double conversion and ends in the Catch.
                    oM2MSummaryRes.M2MCFSummary(index).CurrSMgn = CType(dt.Rows(iIndex)("SPANMgn").ToString, Double) * 100
                    oM2MSummaryRes.M2MCFSummary(index).CurrEMgn = CType(dt.Rows(iIndex)("ExposureMgn").ToString, Double) * 100

                    oM2MSummaryRes.M2MCFSummary(index).SPANHigh = CType(dt.Rows(iIndex)("SPANHigh").ToString, Double) * 100
                    oM2MSummaryRes.M2MCFSummary(index).SPANLow = CType(dt.Rows(iIndex)("SPANLow").ToString, Double) * 100

                    oM2MSummaryRes.M2MCFSummary(index).ExposureHigh = CType(dt.Rows(iIndex)("ExposureHigh").ToString, Double) * 100
                    oM2MSummaryRes.M2MCFSummary(index).ExposureLow = CType(dt.Rows(iIndex)("ExposureLow").ToString, Double) * 100
                    ' my fields end

                    If (iIndex + 1) Mod 50 = 0 Then
                        If iIndex <> dt.Rows.Count - 1 Then
                            oM2MSummaryRes.PktCount -= 1
                            SendData2Clients(oM2MSummaryRes, MessageCodes.MCXSX_Req_Scrip_Wise_Margin_Res, SocketID)
                            ReDim oM2MSummaryRes.M2MCFSummary(49)
                        End If
                    End If
                Next
                ' The closing packet carries 0. An empty table still sends one blank packet with
                ' PktCount 0.
                oM2MSummaryRes.PktCount = 0
                SendData2Clients(oM2MSummaryRes, MessageCodes.MCXSX_Req_Scrip_Wise_Margin_Res, SocketID)
            Else
                SendErrorMsg(SocketID, oResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Fixed text for any exception. Packets already sent stay sent.
            SendErrorMsg(SocketID, "Unable to Scrip Wise Margin Request", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Type 1, the only value the dispatcher passes, answers under the MCXSX reply code. Any other
    ''' value answers under CM_CLientPosnScripWise_Margine_Res. SymbolSeries carries the client
    ''' code.
    ''' </summary>
    Public Sub ProcessScripClientMarginMCXSXRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Type As Int16, ByVal MsgCd As MessageCodes)
        Try
            Dim oResponse As FuncResponse
            Dim oClientPosnRequest As New ClientPosnRequest
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)
            ' The whole decoded request is the query's only input.
            oResponse = g_oBusLogic.GetScripClientMarginMCXSX(oClientPosnRequest)
            If oResponse.bStatus = True Then
                Dim dt As New DataTable
                dt = oResponse.oRetObject
                Dim oM2MSummaryRes As New M2MSummaryRes
                ReDim oM2MSummaryRes.M2MCFSummary(49)
                oM2MSummaryRes.PktCount = Math.Ceiling(dt.Rows.Count / 50)
                For iIndex As Integer = 0 To dt.Rows.Count - 1
                    Dim index As Integer = iIndex Mod 50
                    ' The client code goes in SymbolSeries, the slot that carries the scrip name
                    ' in the scrip-wise margin report.
                    oM2MSummaryRes.M2MCFSummary(index).SymbolSeries = dt.Rows(iIndex)("ClientCode").ToString
                    ' The same six required margin columns as the scrip-wise report, each times
                    ' 100.
                    oM2MSummaryRes.M2MCFSummary(index).CurrSMgn = CType(dt.Rows(iIndex)("SPANMgn").ToString, Double) * 100
                    oM2MSummaryRes.M2MCFSummary(index).CurrEMgn = CType(dt.Rows(iIndex)("ExposureMgn").ToString, Double) * 100

                    oM2MSummaryRes.M2MCFSummary(index).SPANHigh = CType(dt.Rows(iIndex)("SPANHigh").ToString, Double) * 100
                    oM2MSummaryRes.M2MCFSummary(index).SPANLow = CType(dt.Rows(iIndex)("SPANLow").ToString, Double) * 100

                    oM2MSummaryRes.M2MCFSummary(index).ExposureHigh = CType(dt.Rows(iIndex)("ExposureHigh").ToString, Double) * 100
                    oM2MSummaryRes.M2MCFSummary(index).ExposureLow = CType(dt.Rows(iIndex)("ExposureLow").ToString, Double) * 100
                    ' my fields end

                    If (iIndex + 1) Mod 50 = 0 Then
                        If iIndex <> dt.Rows.Count - 1 Then
                            oM2MSummaryRes.PktCount -= 1
                            ' The reply code follows Type on every send, so all packets of one
                            ' request share it.
                            If Type = 1 Then
                                SendData2Clients(oM2MSummaryRes, MessageCodes.MCXSX_Req_Scrip_Client_Margin_Res, SocketID)
                                ReDim oM2MSummaryRes.M2MCFSummary(49)
                            Else
                                SendData2Clients(oM2MSummaryRes, MessageCodes.CM_CLientPosnScripWise_Margine_Res, SocketID)
                                ReDim oM2MSummaryRes.M2MCFSummary(49)
                            End If
                        End If
                    End If
                Next
                ' The closing packet with PktCount 0 is sent even for an empty table.
                oM2MSummaryRes.PktCount = 0
                If Type = 1 Then
                    SendData2Clients(oM2MSummaryRes, MessageCodes.MCXSX_Req_Scrip_Client_Margin_Res, SocketID)
                Else
                    SendData2Clients(oM2MSummaryRes, MessageCodes.CM_CLientPosnScripWise_Margine_Res, SocketID)
                End If

            Else
                SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            ' Fixed text for any exception, after any packets already sent.
            SendErrorMsg(SocketID, "Unable to Scrip Wise Client Margin Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Latest SPAN figures per scrip, 100 rows per packet. Percentages and per-lot or per-share
    ''' amounts go out times 100.
    ''' </summary>
    Public Sub ProcessMCXSXLatestSPAN(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim oResponse As FuncResponse

            ' The request is decoded as stExpData and passed whole to the SPAN query.
            Dim oReq As New stExpData

            oReq = Bytes2Struct(Bytes2Process, oReq.GetType)

            oResponse = g_oBusLogic.GetMCXSXLatestSPAN(oReq)
            If oResponse.bStatus = True Then
                Dim dt As New DataTable
                dt = oResponse.oRetObject
                Dim stLatestSPAN As New stLatestSPANResponse
                ' 100 slots per packet.
                ReDim stLatestSPAN.stLatestSPAN(99)
                ' 250 rows give 3 packets, which leave with 2, 1 and 0.
                stLatestSPAN.PktCount = Math.Ceiling(dt.Rows.Count / 100)
                For iIndex As Integer = 0 To dt.Rows.Count - 1
                    Dim index As Integer = iIndex Mod 100
                    ' ScripCodeNSE carries the ScripName column. ToString sends a DBNull as an
                    ' empty string.
                    stLatestSPAN.stLatestSPAN(index).ScripCodeNSE = dt.Rows(iIndex)("ScripName").ToString
                    ' Expiry is cast straight to UInt32, so the column must already hold a number
                    ' in range. A date value or a negative number throws and ends in the Catch.
                    stLatestSPAN.stLatestSPAN(index).ExpiryDt = CType(dt.Rows(iIndex)("Expiry"), UInt32)
                    ' Lot size is scaled by 100 as well, so a lot of 50 goes out as 5000.
                    stLatestSPAN.stLatestSPAN(index).MktLot = CType(dt.Rows(iIndex)("LotSize").ToString, Double) * 100
                    ' The three percentages, three per-lot amounts and three per-share amounts are
                    ' all required and scaled by 100. A SPAN margin percentage of 9.5 goes out as
                    ' 950.
                    stLatestSPAN.stLatestSPAN(index).SPANMgnPerc = CType(dt.Rows(iIndex)("SPANMgnPerc").ToString, Double) * 100

                    stLatestSPAN.stLatestSPAN(index).ExpMgnPerc = CType(dt.Rows(iIndex)("ExpMgnPerc").ToString, Double) * 100
                    stLatestSPAN.stLatestSPAN(index).TotalMgnPerc = CType(dt.Rows(iIndex)("TotalMgnPerc").ToString, Double) * 100

                    stLatestSPAN.stLatestSPAN(index).SPANMgnByLot = CType(dt.Rows(iIndex)("SPANMgnByLot").ToString, Double) * 100
                    stLatestSPAN.stLatestSPAN(index).ExpMgnByLot = CType(dt.Rows(iIndex)("ExpMgnByLot").ToString, Double) * 100
                    stLatestSPAN.stLatestSPAN(index).TotalMgnByLot = CType(dt.Rows(iIndex)("TotalMgnByLot").ToString, Double) * 100

                    stLatestSPAN.stLatestSPAN(index).SPANMgnByShare = CType(dt.Rows(iIndex)("SPANMgnByShare").ToString, Double) * 100
                    stLatestSPAN.stLatestSPAN(index).ExpMgnByShare = CType(dt.Rows(iIndex)("ExpMgnByShare").ToString, Double) * 100
                    stLatestSPAN.stLatestSPAN(index).TotalMgnByShare = CType(dt.Rows(iIndex)("TotalMgnByShare").ToString, Double) * 100

                    ' MarketMovement goes in MktMovmentPerc, also times 100.
                    stLatestSPAN.stLatestSPAN(index).MktMovmentPerc = CType(dt.Rows(iIndex)("MarketMovement").ToString, Double) * 100
                    ' my fields end

                    If (iIndex + 1) Mod 100 = 0 Then
                        If iIndex <> dt.Rows.Count - 1 Then
                            stLatestSPAN.PktCount -= 1

                            SendData2Clients(stLatestSPAN, MessageCodes.MCXSX_Req_Latest_SPAN_Res, SocketID)
                            ReDim stLatestSPAN.stLatestSPAN(99)
                        End If
                    End If
                Next
                ' Last packet, or a single blank one when the table is empty.
                stLatestSPAN.PktCount = 0
                SendData2Clients(stLatestSPAN, MessageCodes.MCXSX_Req_Latest_SPAN_Res, SocketID)
            Else
                SendErrorMsg(SocketID, oResponse.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            ' Fixed text for any exception, such as an Expiry value outside UInt32.
            SendErrorMsg(SocketID, "Unable to Process Latest SPAN Request", Msgcd)
        End Try
    End Sub

#Region "MCXSX Trades Request - Net/Details"
    ''' <summary>
    ''' Trades for the login, 50 rows per packet. Type "TN" answers under the cash reply code and
    ''' "BD" under the derivatives one. Any other type builds packets that are never sent.
    ''' </summary>
    Public Sub ProcessMCXSXTradesData(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Type As String, ByVal MsgCd As MessageCodes)
        Try
            Dim oResponse As FuncResponse

            Dim oClientPosnRequest As New ClientPosnRequest
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)
            ' Only LoginID from the request filters this query. The other request fields are not
            ' passed on.
            oResponse = g_oBusLogic.GetMCXSXTradesData(oClientPosnRequest.LoginID.Trim, Type)
            If oResponse.bStatus = True Then
                Dim dt As New DataTable
                dt = oResponse.oRetObject
                Dim stTradePositionRes As New TradePositionRes
                ReDim stTradePositionRes.TradePos(49)
                ' 50 rows per packet, rounded up.
                stTradePositionRes.Pktcount = Math.Ceiling(dt.Rows.Count / 50)
                For iIndex As Integer = 0 To dt.Rows.Count - 1
                    Dim index As Integer = iIndex Mod 50
                    ' Branch, client, scrip codes, series and buy/sell come straight from the row.
                    ' A missing column or a DBNull throws and ends in the Catch.
                    stTradePositionRes.TradePos(index).Branchcode = dt.Rows(iIndex)("BranchId")
                    stTradePositionRes.TradePos(index).ClientCode = dt.Rows(iIndex)("ClientCode")
                    stTradePositionRes.TradePos(index).ScripCode = dt.Rows(iIndex)("ScripCode")
                    stTradePositionRes.TradePos(index).ScripCodeNse = dt.Rows(iIndex)("ScripCodeNse")
                    stTradePositionRes.TradePos(index).SymbolSeries = dt.Rows(iIndex)("SymbolSeries")
                    stTradePositionRes.TradePos(index).Series = dt.Rows(iIndex)("Series")
                    stTradePositionRes.TradePos(index).Buysell = dt.Rows(iIndex)("Buysell")

                    ' The quantity goes out unscaled and the price times 100, so 712.35 becomes
                    ' 71235.
                    stTradePositionRes.TradePos(index).TradedQty = dt.Rows(iIndex)("TradeQty")
                    stTradePositionRes.TradePos(index).TradePrice = CType(dt.Rows(iIndex)("TrdPrice").ToString, Double) * 100

                    stTradePositionRes.TradePos(index).OrderNo = dt.Rows(iIndex)("OrderNo")
                    ' Times go through D2N here. The customer-trades and ban-scrip trade reports
                    ' use SecondsFrom1980 for the same fields.
                    stTradePositionRes.TradePos(index).Ordertime = D2N(dt.Rows(iIndex)("Ordertime"))
                    stTradePositionRes.TradePos(index).TradeNo = dt.Rows(iIndex)("TradeNo")
                    stTradePositionRes.TradePos(index).TerminalID = dt.Rows(iIndex)("TerminalID")
                    stTradePositionRes.TradePos(index).BranchName = getStrDataIFColExists(dt.Rows(iIndex), "BranchName")
                    stTradePositionRes.TradePos(index).FamilyName = getStrDataIFColExists(dt.Rows(iIndex), "FamilyName")
                    stTradePositionRes.TradePos(index).ClientName = getStrDataIFColExists(dt.Rows(iIndex), "ClientName")
                    ' Strike is scaled by 100 like the trade price, so 1250.5 goes out as 125050.
                    stTradePositionRes.TradePos(index).StrikePrice = CType(dt.Rows(iIndex)("StrikePrice").ToString, Double) * 100
                    ' A blank Expiry leaves the field at its default.
                    If CStr(dt.Rows(iIndex)("Expiry")) <> "" Then
                        stTradePositionRes.TradePos(index).Expiry = D2N(dt.Rows(iIndex)("Expiry"))
                    End If

                    ' TradeTime is required and goes through D2N, like Ordertime.
                    stTradePositionRes.TradePos(index).TradeTime = D2N(dt.Rows(iIndex)("Tradetime"))
                    stTradePositionRes.TradePos(index).CTCLID = getStrDataIFColExists(dt.Rows(iIndex), "CTCLId")
                    stTradePositionRes.TradePos(index).CPCode = getStrDataIFColExists(dt.Rows(iIndex), "CPCode")
                    stTradePositionRes.TradePos(index).DealerID = getStrDataIFColExists(dt.Rows(iIndex), "DealerID")

                    ' Full packets of 50 are sent only when rows remain after them.
                    If (iIndex + 1) Mod 50 = 0 Then
                        If iIndex <> dt.Rows.Count - 1 Then
                            stTradePositionRes.Pktcount -= 1
                            ' Type is trimmed before the comparison, so a padded TN still picks
                            ' the cash reply.
                            If Type.Trim = "TN" Then
                                SendData2Clients(stTradePositionRes, MessageCodes.MCXSX_Trades_Datares_CM, SocketID)
                            ElseIf Type.Trim = "BD" Then
                                SendData2Clients(stTradePositionRes, MessageCodes.MCXSX_Trades_Datares_FNO, SocketID)
                            End If
                            ReDim stTradePositionRes.TradePos(49)
                        End If
                    End If
                Next
                ' The closing packet carries 0, and it is blank when the table is empty.
                stTradePositionRes.Pktcount = 0
                If Type.Trim = "TN" Then
                    SendData2Clients(stTradePositionRes, MessageCodes.MCXSX_Trades_Datares_CM, SocketID)
                ElseIf Type.Trim = "BD" Then
                    SendData2Clients(stTradePositionRes, MessageCodes.MCXSX_Trades_Datares_FNO, SocketID)
                End If

            Else
                ' A failed query sends the business layer's message and no packet.
                SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Trades Request", MsgCd)
        End Try

    End Sub
#End Region

#Region "TurnOver-Net"
    ''' <summary>
    ''' Net turnover per scrip, 50 rows per packet. The dispatcher's segment overwrites whatever
    ''' Segment the desk sent.
    ''' </summary>
    Public Sub ProcessTurnOverMCXSXDataRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal pSegment As String, ByVal MsgCd As MessageCodes)
        Try
            Dim oResponse As FuncResponse
            Dim oClientPosnRequest As New ClientPosnRequest
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)
            oClientPosnRequest.Segment = pSegment.Trim
            ' The query sees the overwritten Segment together with the rest of the desk's request.
            oResponse = g_oBusLogic.GetTurnOverMCXSXData(oClientPosnRequest)
            If oResponse.bStatus = True Then
                Dim dt As New DataTable
                dt = oResponse.oRetObject
                Dim stTradePositionRes As New TradePositionRes
                ReDim stTradePositionRes.TradePos(49)
                ' 50 rows per packet, rounded up.
                stTradePositionRes.Pktcount = Math.Ceiling(dt.Rows.Count / 50)
                For iIndex As Integer = 0 To dt.Rows.Count - 1
                    Dim index As Integer = iIndex Mod 50


                    ' The code and symbol columns use ToString, so a DBNull is sent as an empty
                    ' string rather than throwing.
                    stTradePositionRes.TradePos(index).ScripCode = dt.Rows(iIndex)("ScripCode").ToString
                    stTradePositionRes.TradePos(index).ScripCodeNse = dt.Rows(iIndex)("ScripCodeNse").ToString
                    stTradePositionRes.TradePos(index).SymbolSeries = dt.Rows(iIndex)("SymbolSeries").ToString
                    ' Buy and sell turnover go out times 100: 52300.5 becomes 5230050.
                    stTradePositionRes.TradePos(index).BuyTurnOver = CType(dt.Rows(iIndex)("BuyTurnOver").ToString, Double) * 100
                    stTradePositionRes.TradePos(index).SellTurnOver = CType(dt.Rows(iIndex)("SellTurnOver").ToString, Double) * 100
                    stTradePositionRes.TradePos(index).BuyQty = dt.Rows(iIndex)("BuyQty")
                    stTradePositionRes.TradePos(index).SellQty = dt.Rows(iIndex)("SellQty")
                    ' Quantities are unscaled. Turnover values go out times 100.
                    stTradePositionRes.TradePos(index).BOD = dt.Rows(iIndex)("BOD")
                    stTradePositionRes.TradePos(index).IntraDayQty = dt.Rows(iIndex)("IntraDayQty")
                    stTradePositionRes.TradePos(index).NetQty = dt.Rows(iIndex)("NetQty")


                    ' Total and net turnover are required and scaled the same way.
                    stTradePositionRes.TradePos(index).TotalTO = CType(dt.Rows(iIndex)("TotalTurnOver").ToString, Double) * 100
                    stTradePositionRes.TradePos(index).NetTO = CType(dt.Rows(iIndex)("NetTurnOver").ToString, Double) * 100
                    stTradePositionRes.TradePos(index).NetTO = CType(dt.Rows(iIndex)("NetTurnOver").ToString, Double) * 100

                    If (iIndex + 1) Mod 50 = 0 Then
                        If iIndex <> dt.Rows.Count - 1 Then
                            stTradePositionRes.Pktcount -= 1
                            ' pSegment is compared untrimmed here, while the request got the
                            ' trimmed value. The dispatcher passes exactly N or F.
                            If pSegment = "N" Then
                                SendData2Clients(stTradePositionRes, MessageCodes.MCXSX_TurnOverDataResponseCM, SocketID)
                            ElseIf pSegment = "F" Then
                                SendData2Clients(stTradePositionRes, MessageCodes.MCXSX_TurnOverDataResponseDERIVATIVES, SocketID)
                            End If
                            ReDim stTradePositionRes.TradePos(49)
                        End If
                    End If
                Next

                ' The closing packet carries 0, and it is blank when the table is empty.
                stTradePositionRes.Pktcount = 0
                If pSegment = "N" Then
                    SendData2Clients(stTradePositionRes, MessageCodes.MCXSX_TurnOverDataResponseCM, SocketID)
                ElseIf pSegment = "F" Then
                    SendData2Clients(stTradePositionRes, MessageCodes.MCXSX_TurnOverDataResponseDERIVATIVES, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process scrip cash TurnOver Request", MsgCd)
        End Try
    End Sub
#End Region

#Region "CM - All client Scrip wise qty"
    ''' <summary>
    ''' Scrip-wise cash quantities for all clients. Uses the same 30-row counter as
    ''' ProcessAllClientsCRTMCXSXRequest.
    ''' </summary>
    Public Sub ProcessAllClScripWiseMCXSXQtyRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal MsgCd As MessageCodes)
        Try
            ' Declared inside the Try, so the Catch below sends a fixed text instead of this
            ' object's Msg.
            Dim oRes As New FuncResponse
            Dim oClReq As New ClientPosnRequest
            oClReq = Bytes2Struct(Bytes2Process, oClReq.GetType)
            ' The whole decoded request is the query's only input.
            oRes = g_oBusLogic.GetAllClScripWiseMCXSXQtyData(oClReq)
            If oRes.bStatus = True Then
                Dim oClDetails As New stClientDetails
                oClDetails = oRes.oRetObject
                Dim blRemainingData As Boolean = False
                Dim oClPosDataRes As New stClientPositionResponse
                ' 30 rows per packet, rounded up: 59 rows give 2.
                Dim Pktcount As Integer = Math.Ceiling(oClDetails.dtClientData.Rows.Count / 30)
                oClPosDataRes.Pktcount = Pktcount
                ReDim oClPosDataRes.stClientPosnRespData(29)

                Dim dtClientDetails As DataTable = oClDetails.dtClientData
                Dim ClientCntr As Integer = 0
                For iRow As Integer = 0 To dtClientDetails.Rows.Count - 1
                    ' Slot 29 is the thirtieth. Placing a row there completes a packet, which is
                    ' sent at once after the counter is lowered.
                    If ClientCntr = 29 Then
                        blRemainingData = False
                        Pktcount -= 1
                        oClPosDataRes.Pktcount = Pktcount
                        ' Each row goes through ConvertDtSttoStru with False, using the running
                        ' counter as the slot index.
                        ConvertDtSttoStru(oClPosDataRes, dtClientDetails.Rows(iRow), ClientCntr, False)
                        SendData2Clients(oClPosDataRes, MessageCodes.MCXSX_All_Cl_Scrip_Wise_Cash_Qty_Res, SocketID)
                        ' A fresh array, so the next packet starts blank.
                        ReDim oClPosDataRes.stClientPosnRespData(29)
                        ClientCntr = 0
                    Else
                        blRemainingData = True
                        ConvertDtSttoStru(oClPosDataRes, dtClientDetails.Rows(iRow), ClientCntr, False)
                        ClientCntr += 1
                    End If
                Next
                ' There is no Else here. An empty table sends nothing at all. A non-empty table
                ' whose size is a multiple of 30 already sent its last packet inside the loop with
                ' Pktcount 0.
                If blRemainingData = True Then
                    ' For 59 rows the full packet left with 1, and the 29 leftover rows leave here
                    ' with 0.
                    Pktcount -= 1
                    oClPosDataRes.Pktcount = Pktcount
                    SendData2Clients(oClPosDataRes, MessageCodes.MCXSX_All_Cl_Scrip_Wise_Cash_Qty_Res, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, oRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Fixed text for any exception, after any packets already sent.
            SendErrorMsg(SocketID, "Unable to process All Client Scrip Wise MCX-SX Cash Qty Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Same packet layout as ProcessAllClScripWiseMCXSXQtyRequest. The query goes through the
    ''' uni-segment overload with only the segment, False and the client code.
    ''' </summary>
    Public Sub ProcessAllClScripWiseMCXSXQtyRequestUni(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal MsgCd As MessageCodes)
        Try
            Dim oRes As New FuncResponse
            Dim oClReq As New ClientPosnRequest
            oClReq = Bytes2Struct(Bytes2Process, oClReq.GetType)
            oRes = g_oBusLogic.getAllClientPositionCFMCXSXUni(segment, False, oClReq.ClientCode.Trim)

            If oRes.bStatus = True Then
                Dim oClDetails As New stClientDetails
                oClDetails = oRes.oRetObject
                Dim blRemainingData As Boolean = False
                Dim oClPosDataRes As New stClientPositionResponse
                ' The same 30-row paging as the cash handler. Pktcount reaches 0 on whichever send
                ' carries the last row.
                Dim Pktcount As Integer = Math.Ceiling(oClDetails.dtClientData.Rows.Count / 30)
                oClPosDataRes.Pktcount = Pktcount
                ReDim oClPosDataRes.stClientPosnRespData(29)

                Dim dtClientDetails As DataTable = oClDetails.dtClientData
                Dim ClientCntr As Integer = 0
                For iRow As Integer = 0 To dtClientDetails.Rows.Count - 1
                    If ClientCntr = 29 Then
                        blRemainingData = False
                        Pktcount -= 1
                        oClPosDataRes.Pktcount = Pktcount
                        ConvertDtSttoStru(oClPosDataRes, dtClientDetails.Rows(iRow), ClientCntr, False)
                        ' "C" answers under MCXSX_All_Cl_Scrip_Wise_Cash_Qty_Res, the cash reply. Every other
                        ' segment answers under the universal FNO reply.
                        If segment = "C" Then
                            SendData2Clients(oClPosDataRes, MessageCodes.MCXSX_All_Cl_Scrip_Wise_Cash_Qty_Res, SocketID)
                        Else
                            SendData2Clients(oClPosDataRes, MessageCodes.MCXSX_Req_ScripWise_FNO_Qty_Res_Universal, SocketID)
                        End If
                        ReDim oClPosDataRes.stClientPosnRespData(29)
                        ClientCntr = 0
                    Else
                        blRemainingData = True
                        ConvertDtSttoStru(oClPosDataRes, dtClientDetails.Rows(iRow), ClientCntr, False)
                        ClientCntr += 1
                    End If
                Next
                ' As in the cash handler, with no Else: an empty table sends no reply from here.
                If blRemainingData = True Then
                    Pktcount -= 1
                    oClPosDataRes.Pktcount = Pktcount
                    If segment = "C" Then
                        SendData2Clients(oClPosDataRes, MessageCodes.MCXSX_All_Cl_Scrip_Wise_Cash_Qty_Res, SocketID)
                    Else
                        SendData2Clients(oClPosDataRes, MessageCodes.MCXSX_Req_ScripWise_FNO_Qty_Res_Universal, SocketID)
                    End If
                End If
            Else
                ' A failed query sends the business layer's message and no packet.
                SendErrorMsg(SocketID, oRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process All Client Scrip Wise Cash Qty Request", MsgCd)
        End Try
    End Sub

#End Region

#Region "Scrip wise FNO Qty Request"
    ''' <summary>
    ''' FNO scrip-wise quantities, 30 rows per packet. End-of-table behaviour matches
    ''' ProcessAllClScripWiseMCXSXQtyRequest.
    ''' </summary>
    Public Sub ProcessScripWiseMCXSXFNOQtyRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim oRes As New FuncResponse

            Dim oClientPosnRequest As New ClientPosnRequest
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)

            ' The decoded request goes whole to the FNO quantity query.
            oRes = g_oBusLogic.getScripWiseMCXSXFNOQty(oClientPosnRequest)

            If oRes.bStatus Then
                Dim oClDetails As New stClientDetails
                oClDetails = oRes.oRetObject
                Dim blRemainingData As Boolean = False
                Dim oClPosDataRes As New stClientPositionResponse
                ' 30 rows per packet, rounded up.
                Dim Pktcount As Integer = Math.Ceiling(oClDetails.dtClientData.Rows.Count / 30)
                oClPosDataRes.Pktcount = Pktcount
                ReDim oClPosDataRes.stClientPosnRespData(29)

                Dim dtClientDetails As DataTable = oClDetails.dtClientData
                Dim ClientCntr As Integer = 0
                For iRow As Integer = 0 To dtClientDetails.Rows.Count - 1
                    If ClientCntr = 29 Then
                        blRemainingData = False
                        Pktcount -= 1
                        oClPosDataRes.Pktcount = Pktcount
                        ConvertDtSttoStru(oClPosDataRes, dtClientDetails.Rows(iRow), ClientCntr, False)
                        ' Every packet, full or last, goes under MCXSX_Req_ScripWise_FNO_Qty_Res.
                        SendData2Clients(oClPosDataRes, MessageCodes.MCXSX_Req_ScripWise_FNO_Qty_Res, SocketID)
                        ReDim oClPosDataRes.stClientPosnRespData(29)
                        ClientCntr = 0
                    Else
                        blRemainingData = True
                        ConvertDtSttoStru(oClPosDataRes, dtClientDetails.Rows(iRow), ClientCntr, False)
                        ClientCntr += 1
                    End If
                Next
                If blRemainingData = True Then
                    Pktcount -= 1
                    oClPosDataRes.Pktcount = Pktcount
                    SendData2Clients(oClPosDataRes, MessageCodes.MCXSX_Req_ScripWise_FNO_Qty_Res, SocketID)
                End If
            Else
                ' A failed query sends the business layer's message and no packet.
                SendErrorMsg(SocketID, oRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process All Client Scrip Wise FNO Qty Request", Msgcd)
        End Try
    End Sub
#End Region

#Region "Scrip wise combined qty"
    ''' <summary>
    ''' Combined cash quantities, 30 rows per packet, filled straight from the table without
    ''' ConvertDtSttoStru.
    ''' </summary>
    Public Sub ProcessCombinedScripMCXSXCashRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal pSegment As String, ByVal MsgCd As MessageCodes)
        ' Declared before the Try so the Catch can send its Msg. Before the query returns, that is
        ' a New FuncResponse's default.
        Dim oRes As New FuncResponse
        Try
            Dim oClientPosnRequest As New ClientPosnRequest
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)
            oRes = g_oBusLogic.GetMCXSXCashScripQty(oClientPosnRequest)
            If oRes.bStatus = True Then
                ' oRetObject is used here as a plain DataTable, not as a stClientDetails.
                Dim dt As DataTable = oRes.oRetObject
                Dim oClDetails As New stClientPositionResponse
                ' Pktcount drops by one before each send. 45 rows go out as 30 rows with 1, then
                ' 15 rows with 0.
                Dim Pktcount As Integer = Math.Ceiling(dt.Rows.Count / 30)
                ' 30 slots per packet.
                ReDim oClDetails.stClientPosnRespData(29)

                For iIndex As Integer = 0 To dt.Rows.Count - 1
                    ' The row index mod 30 gives the slot, so row 30 starts the second packet at
                    ' slot 0.
                    Dim Index As Integer = iIndex Mod 30
                    With oClDetails.stClientPosnRespData(Index)
                        ' Scrip codes, Inst, SymbolSeries, BOD and the quantities come straight
                        ' from the row, unscaled. Exchange carries the Inst column. A missing
                        ' column or a DBNull throws.
                        .BSEScripCode = dt.Rows(iIndex)("ScripCodeBSE")
                        .NSEScripCode = dt.Rows(iIndex)("ScripCodeNSE")
                        .Exchange = dt.Rows(iIndex)("Inst")
                        .SymbolSeries = dt.Rows(iIndex)("SymbolSeries")
                        .BOD = dt.Rows(iIndex)("BOD")
                        ' CLng rounds to the nearest whole hundredth instead of truncating, so a
                        ' rate of 101.237 goes out as 10124.
                        .Rate = CLng(CDbl(dt.Rows(iIndex)("Rate")) * 100)
                        .BuyQty = dt.Rows(iIndex)("BuyQty")
                        ' The average rates are rounded to whole hundredths, like Rate.
                        .BuyAvgRate = CLng(CDbl(dt.Rows(iIndex)("BuyAvgRate")) * 100)
                        .SellQty = dt.Rows(iIndex)("SellQty")
                        .SellAvgRate = CLng(CDbl(dt.Rows(iIndex)("SellAvgRate")) * 100)

                        ' LastRate is optional. Without the column the field keeps its default.
                        If dt.Rows(iIndex).Table.Columns.IndexOf("LastRate") <> -1 Then
                            .LastRate = CLng(CDbl(dt.Rows(iIndex)("LastRate")) * 100)
                        End If
                        ' The send check sits inside the With block, after the row's fields are
                        ' filled, so the thirtieth row is in the packet before it leaves.
                        If (iIndex + 1) Mod 30 = 0 Then
                            If iIndex <> dt.Rows.Count - 1 Then
                                Pktcount -= 1
                                oClDetails.Pktcount = Pktcount
                                SendData2Clients(oClDetails, MessageCodes.MCXSX_Req_Combined_Scrip_Qty_CM_Res, SocketID)
                                ReDim oClDetails.stClientPosnRespData(29)
                            End If
                        End If
                    End With
                Next
                ' This decrement runs even when the loop sent nothing. 45 rows reach 0 here, and
                ' 60 rows (one packet sent with 1) also reach 0. An empty table starts at 0 and
                ' sends one blank packet carrying -1.
                Pktcount -= 1
                oClDetails.Pktcount = Pktcount
                SendData2Clients(oClDetails, MessageCodes.MCXSX_Req_Combined_Scrip_Qty_CM_Res, SocketID)
            Else
                SendErrorMsg(SocketID, oRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' The Catch replies with whatever Msg oRes holds. After a successful query, that is
            ' the business layer's message even though the failure came later.
            SendErrorMsg(SocketID, oRes.Msg, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Combined detail quantities from GetMCXSXCashScripQtyDetail. pSegment "C" answers under the
    ''' derivatives reply code and "F" under the FNO one.
    ''' </summary>
    Public Sub ProcessCombinedScripMCXSXDetailsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal pSegment As String, ByVal MsgCd As MessageCodes)
        Dim oRes As New FuncResponse
        Try
            Dim oClientPosnRequest As New ClientPosnRequest
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)
            ' strSeries holds the trimmed Series, or an empty string when that is blank. It is
            ' used only in the F branch below.
            Dim strSeries As String = String.Empty
            If oClientPosnRequest.Series.Trim = "" Or oClientPosnRequest.Series.Trim = "" Or oClientPosnRequest.Series.Trim = "" Then
                strSeries = ""
            Else

                strSeries = oClientPosnRequest.Series.Trim

            End If

            ' For "C" the request reaches the query exactly as the desk sent it. For "F" the
            ' segment is forced to F and the series is trimmed.
            If pSegment.Trim = "C" Then

            ElseIf pSegment.Trim = "F" Then
                oClientPosnRequest.Segment = pSegment.Trim()

                oClientPosnRequest.Series = strSeries.Trim
            End If


            ' The query sees the request as adjusted above.
            oRes = g_oBusLogic.GetMCXSXCashScripQtyDetail(oClientPosnRequest)
            If oRes.bStatus = True Then
                Dim oClDetails As New stClientDetails
                oClDetails = oRes.oRetObject
                Dim blRemainingData As Boolean = False
                Dim oClPosDataRes As New stClientPositionResponse
                ' The same 30-row paging as the other ConvertDtSttoStru handlers.
                Dim Pktcount As Integer = Math.Ceiling(oClDetails.dtClientData.Rows.Count / 30)
                oClPosDataRes.Pktcount = Pktcount
                ReDim oClPosDataRes.stClientPosnRespData(29)

                Dim dtClientDetails As DataTable = oClDetails.dtClientData
                Dim ClientCntr As Integer = 0
                For iRow As Integer = 0 To dtClientDetails.Rows.Count - 1
                    If ClientCntr = 29 Then
                        blRemainingData = False
                        Pktcount -= 1
                        oClPosDataRes.Pktcount = Pktcount
                        ConvertDtSttoStru(oClPosDataRes, dtClientDetails.Rows(iRow), ClientCntr, False)
                        ' C answers under the derivatives reply code and F under the FNO one. Any
                        ' other segment builds packets that are not sent.
                        If pSegment = "C" Then
                            SendData2Clients(oClPosDataRes, MessageCodes.MCXSX_Req_Combined_Scrip_Qty_Derivatives_Res, SocketID)
                        ElseIf pSegment = "F" Then
                            SendData2Clients(oClPosDataRes, MessageCodes.MCXSX_Req_Combined_Scrip_Qty_FNO_Res, SocketID)
                        End If
                        ReDim oClPosDataRes.stClientPosnRespData(29)
                        ClientCntr = 0
                    Else
                        blRemainingData = True
                        ConvertDtSttoStru(oClPosDataRes, dtClientDetails.Rows(iRow), ClientCntr, False)
                        ClientCntr += 1
                    End If
                Next
                ' There is no Else here, so an empty table sends nothing from this handler.
                If blRemainingData = True Then
                    Pktcount -= 1
                    oClPosDataRes.Pktcount = Pktcount
                    If pSegment = "C" Then
                        SendData2Clients(oClPosDataRes, MessageCodes.MCXSX_Req_Combined_Scrip_Qty_Derivatives_Res, SocketID)
                    ElseIf pSegment = "F" Then
                        SendData2Clients(oClPosDataRes, MessageCodes.MCXSX_Req_Combined_Scrip_Qty_FNO_Res, SocketID)
                    End If
                End If
            Else
                ' A failed query sends the business layer's message and no packet.
                SendErrorMsg(SocketID, oRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' The Catch replies with whatever Msg oRes holds when the failure happens.
            SendErrorMsg(SocketID, oRes.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Combined FNO quantities, 30 rows per packet. The dispatcher's segment replaces the desk's.
    ''' </summary>
    Public Sub ProcessCombinedScripMCXSXFNORequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal pSegment As String, ByVal MsgCd As MessageCodes)
        Dim oRes As New FuncResponse
        Try
            Dim oClientPosnRequest As New ClientPosnRequest
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)
            oClientPosnRequest.Segment = pSegment.Trim
            ' The query receives the desk's request with Segment set by the dispatcher.
            oRes = g_oBusLogic.getMCXSXFNOScripQty(oClientPosnRequest)
            If oRes.bStatus = True Then
                Dim dt As DataTable = oRes.oRetObject
                Dim oClDetails As New stClientPositionResponse
                ' The counter is lowered before each mid send and once more after the loop, as in
                ' the combined cash handler.
                Dim Pktcount As Integer = Math.Ceiling(dt.Rows.Count / 30)
                ReDim oClDetails.stClientPosnRespData(29)

                For iIndex As Integer = 0 To dt.Rows.Count - 1
                    Dim Index As Integer = iIndex Mod 30

                    ' Pktcount is stored on every row, but it only matters at the moment of a
                    ' send.
                    oClDetails.Pktcount = Pktcount
                    With oClDetails.stClientPosnRespData(Index)
                        .NSEScripCode = dt.Rows(iIndex)("ScripCodeNSE").ToString
                        ' Expiry is required and converted through D2N.
                        .Expiry = D2N(dt.Rows(iIndex)("Expiry"))

                        ' Exchange carries the Inst column.
                        .Exchange = dt.Rows(iIndex)("Inst")
                        ' Strike goes through CLng without scaling, unlike the rates. CLng rounds
                        ' half to even, so 1250.5 is sent as 1250.
                        .StrikePrice = CLng(dt.Rows(iIndex)("StrikePrice"))
                        .SymbolSeries = dt.Rows(iIndex)("SymbolSeries")
                        .BOD = dt.Rows(iIndex)("BOD")
                        .Rate = CLng(CDbl(dt.Rows(iIndex)("Rate")) * 100)
                        .BuyQty = dt.Rows(iIndex)("BuyQty")
                        .BuyAvgRate = CLng(CDbl(dt.Rows(iIndex)("BuyAvgRate")) * 100)
                        .SellQty = dt.Rows(iIndex)("SellQty")
                        ' DataTable column lookup by name ignores case when there is no exact
                        ' match, so SellAvgrate finds a SellAvgRate column.
                        .SellAvgRate = CLng(CDbl(dt.Rows(iIndex)("SellAvgrate")) * 100)

                        If dt.Rows(iIndex).Table.Columns.IndexOf("LastRate") <> -1 Then
                            .LastRate = CLng(CDbl(dt.Rows(iIndex)("LastRate")) * 100)
                        End If


                        If (iIndex + 1) Mod 30 = 0 Then
                            If iIndex <> dt.Rows.Count - 1 Then
                                Pktcount -= 1
                                oClDetails.Pktcount = Pktcount
                                SendData2Clients(oClDetails, MessageCodes.MCXSX_Req_Combined_FNO_Qty_Res, SocketID)
                                ReDim oClDetails.stClientPosnRespData(29)
                            End If
                        End If
                    End With
                Next
                ' For 90 rows the counter starts at 3, drops to 2 and 1 at the two mid sends, and
                ' reaches 0 here. An empty table sends one blank packet with -1.
                Pktcount -= 1
                oClDetails.Pktcount = Pktcount
                SendData2Clients(oClDetails, MessageCodes.MCXSX_Req_Combined_FNO_Qty_Res, SocketID)
            Else
                SendErrorMsg(SocketID, oRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oRes.Msg, MsgCd)
        End Try
    End Sub
#End Region

#Region "MCXSX Customer Wise Trades - Net/Details"

    ''' <summary>
    ''' Trades for one client and branch, 50 rows per packet. sType "TN" gives the normal reply and
    ''' "TD" the detail reply.
    ''' </summary>
    Public Sub ProcessMCXSXCustTradesRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sType As String, ByVal MsgCd As MessageCodes)
        Try
            ' The request is decoded as NetMarginBrWiseRequest. Only its trimmed CLCode and BrCode
            ' reach the query, together with sType.
            Dim objreq As New NetMarginBrWiseRequest
            Dim Dtclientbrwise As DataTable

            objreq = Bytes2Struct(Bytes2Process, objreq.GetType)
            Dtclientbrwise = New DataTable

            Dim oResponse As FuncResponse
            oResponse = g_oBusLogic.GetMCXSXCustTradesData(objreq.CLCode.Trim, objreq.BrCode.Trim, sType)

            ' The grid update runs before the status check, so it also happens for failed
            ' requests.
            UpdateGrid(SocketID, "Client Trades Req For " & objreq.BrCode.ToString, "", "", "")
            If oResponse.bStatus = True Then

                Dim dt As New DataTable
                dt = oResponse.oRetObject


                Dim stTradePositionRes As New TradePositionRes
                ReDim stTradePositionRes.TradePos(49)
                ' 50 rows per packet, rounded up.
                stTradePositionRes.Pktcount = Math.Ceiling(dt.Rows.Count / 50)
                For iIndex As Integer = 0 To dt.Rows.Count - 1
                    Dim index As Integer = iIndex Mod 50
                    ' Text columns go through ToString, so a DBNull is sent empty. Buysell and the
                    ' numeric columns below are read directly and throw on DBNull.
                    stTradePositionRes.TradePos(index).Branchcode = dt.Rows(iIndex)("BranchID").ToString
                    stTradePositionRes.TradePos(index).ScripCode = dt.Rows(iIndex)("ScripCode").ToString
                    stTradePositionRes.TradePos(index).ScripCodeNse = dt.Rows(iIndex)("ScripCodeNse").ToString
                    stTradePositionRes.TradePos(index).SymbolSeries = dt.Rows(iIndex)("SymbolSeries").ToString
                    stTradePositionRes.TradePos(index).Series = dt.Rows(iIndex)("Series").ToString
                    stTradePositionRes.TradePos(index).Buysell = dt.Rows(iIndex)("Buysell")
                    stTradePositionRes.TradePos(index).TradedQty = dt.Rows(iIndex)("TradeQty")
                    ' The trade price goes out times 100, so 98.75 becomes 9875.
                    stTradePositionRes.TradePos(index).TradePrice = CType(dt.Rows(iIndex)("TrdPrice").ToString, Double) * 100
                    'I have stopped Average price in MCX-SX
                    stTradePositionRes.TradePos(index).OrderNo = dt.Rows(iIndex)("OrderNo")
                    ' Times here use SecondsFrom1980, not D2N. The trade time is read from the
                    ' TradedTime column.
                    stTradePositionRes.TradePos(index).Ordertime = SecondsFrom1980(dt.Rows(iIndex)("Ordertime"))

                    stTradePositionRes.TradePos(index).TradeNo = dt.Rows(iIndex)("TradeNo")
                    stTradePositionRes.TradePos(index).TerminalID = dt.Rows(iIndex)("TerminalID")
                    stTradePositionRes.TradePos(index).TradeTime = SecondsFrom1980(dt.Rows(iIndex)("TradedTime"))

                    If (iIndex + 1) Mod 50 = 0 Then
                        If iIndex <> dt.Rows.Count - 1 Then
                            stTradePositionRes.Pktcount -= 1
                            ' TN and TD pick the reply code. Any other type builds packets that
                            ' are never sent.
                            If sType = "TN" Then
                                SendData2Clients(stTradePositionRes, MessageCodes.MCXSXCustomerTradesResponseNormal, SocketID)
                            ElseIf sType = "TD" Then
                                SendData2Clients(stTradePositionRes, MessageCodes.MCXSXCustomerTradesResponseDetail, SocketID)
                            End If
                            ReDim stTradePositionRes.TradePos(49)
                        End If
                    End If
                Next
                stTradePositionRes.Pktcount = 0
                If sType = "TN" Then
                    SendData2Clients(stTradePositionRes, MessageCodes.MCXSXCustomerTradesResponseNormal, SocketID)
                ElseIf sType = "TD" Then
                    SendData2Clients(stTradePositionRes, MessageCodes.MCXSXCustomerTradesResponseDetail, SocketID)
                End If

            Else
                ' A failed query sends the business layer's message and no packet.
                SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Customer Trade Request", MsgCd)
        End Try
    End Sub
#End Region

#Region "MCXSX Customer Wise TOver"
    ''' <summary>
    ''' Turnover per customer, 50 rows per packet, carried in trade-row slots. TradedQty holds
    ''' TotalTrades, TradeNo holds the turnover times 100, TradePrice holds the percentage times
    ''' 100, and BranchName holds ZoneCode.
    ''' </summary>
    Public Sub ProcessMCXSXCustTOverRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sSegment As String, ByVal MsgCd As MessageCodes)
        Try

            Dim oClientPosnRequest As New ClientPosnRequest
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)
            ' The dispatcher's N or F replaces the desk's Segment before the query.
            oClientPosnRequest.Segment = sSegment.Trim
            Dim dt As New DataTable

            Dim oResponse As FuncResponse
            oResponse = g_oBusLogic.GetMCXSXCustWiseTOver(oClientPosnRequest)
            If oResponse.bStatus = True Then

                Dim dt1 As New DataTable

                dt1 = oResponse.oRetObject

                Dim stTradePositionRes As New TradePositionRes
                ReDim stTradePositionRes.TradePos(49)
                ' 50 rows per packet, rounded up.
                stTradePositionRes.Pktcount = Math.Ceiling(dt1.Rows.Count / 50)
                For iIndex As Integer = 0 To dt1.Rows.Count - 1
                    Dim index As Integer = iIndex Mod 50
                    ' ClientCode is required, and ToString sends a DBNull as an empty string.
                    stTradePositionRes.TradePos(index).ClientCode = dt1.Rows(iIndex)("ClientCode").ToString
                    If dt1.Columns.IndexOf("ClientName") <> -1 Then
                        stTradePositionRes.TradePos(index).ClientName = dt1.Rows(iIndex)("ClientName").ToString
                    Else
                        stTradePositionRes.TradePos(index).ClientName = ""
                    End If
                    ' When the name, branch or zone column is missing, its slot is sent as an
                    ' empty string.
                    If dt1.Columns.IndexOf("BranchCode") <> -1 Then
                        stTradePositionRes.TradePos(index).Branchcode = dt1.Rows(iIndex)("BranchCode").ToString
                    Else
                        stTradePositionRes.TradePos(index).Branchcode = ""
                    End If
                    If dt1.Columns.IndexOf("ZoneCode") <> -1 Then
                        stTradePositionRes.TradePos(index).BranchName = dt1.Rows(iIndex)("ZoneCode").ToString
                    Else
                        stTradePositionRes.TradePos(index).BranchName = ""
                    End If
                    ' TotalTrades is required and sent unscaled.
                    stTradePositionRes.TradePos(index).TradedQty = dt1.Rows(iIndex)("TotalTrades")
                    ' A turnover of 15000.25 goes out as 1500025, and a PerCen of 12.5 as 1250.
                    stTradePositionRes.TradePos(index).TradeNo = (CType(dt1.Rows(iIndex)("TOver").ToString, Double) * 100)
                    stTradePositionRes.TradePos(index).TradePrice = (CType(dt1.Rows(iIndex)("PerCen").ToString, Double) * 100)

                    If (iIndex + 1) Mod 50 = 0 Then
                        If iIndex <> dt1.Rows.Count - 1 Then
                            stTradePositionRes.Pktcount -= 1
                            ' N picks MCXSX_CUSWISE_T_OVER_RES_CM and F picks
                            ' MCXSX_CUSTOMER_WISE_TURNOVER_RES_FN.
                            If sSegment = "N" Then
                                SendData2Clients(stTradePositionRes, MessageCodes.MCXSX_CUSWISE_T_OVER_RES_CM, SocketID)
                            ElseIf sSegment = "F" Then
                                SendData2Clients(stTradePositionRes, MessageCodes.MCXSX_CUSTOMER_WISE_TURNOVER_RES_FN, SocketID)
                            End If

                            ReDim stTradePositionRes.TradePos(49)
                        End If
                    End If
                Next
                ' The closing packet carries 0, and it is blank when the table is empty.
                stTradePositionRes.Pktcount = 0
                If sSegment = "N" Then
                    SendData2Clients(stTradePositionRes, MessageCodes.MCXSX_CUSWISE_T_OVER_RES_CM, SocketID)
                ElseIf sSegment = "F" Then
                    SendData2Clients(stTradePositionRes, MessageCodes.MCXSX_CUSTOMER_WISE_TURNOVER_RES_FN, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Fixed text for any exception, after any packets already sent.
            SendErrorMsg(SocketID, "Unable to Process Customer Wise TurnOver Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Turnover per trading member. ClientCode carries TMCode and ClientName carries TMName; the
    ''' other slots are as in ProcessMCXSXCustTOverRequest.
    ''' </summary>
    Public Sub ProcessTMMCXSXTORequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sSegment As String, ByVal MsgCd As MessageCodes)
        Try
            Dim oClientPosnRequest As New ClientPosnRequest
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)
            ' Segment is overwritten with the dispatcher's N or F before the query.
            oClientPosnRequest.Segment = sSegment.Trim
            Dim dt As New DataTable
            Dim oResponse As FuncResponse
            oResponse = g_oBusLogic.GetTMMCXSXTOver(oClientPosnRequest)
            If oResponse.bStatus = True Then
                Dim dt1 As New DataTable
                dt1 = oResponse.oRetObject
                Dim stTradePositionRes As New TradePositionRes
                ReDim stTradePositionRes.TradePos(49)
                stTradePositionRes.Pktcount = Math.Ceiling(dt1.Rows.Count / 50)
                For iIndex As Integer = 0 To dt1.Rows.Count - 1
                    Dim index As Integer = iIndex Mod 50
                    ' TMCode is required. A missing column throws and ends in the Catch with the
                    ' fixed text.
                    stTradePositionRes.TradePos(index).ClientCode = dt1.Rows(iIndex)("TMCode").ToString
                    If dt1.Columns.IndexOf("TMName") <> -1 Then
                        stTradePositionRes.TradePos(index).ClientName = dt1.Rows(iIndex)("TMName").ToString
                    Else
                        stTradePositionRes.TradePos(index).ClientName = ""
                    End If
                    ' TotalTrades, TOver and PerCen are required. TOver and PerCen go out times
                    ' 100, so a share of 3.4 becomes 340.
                    stTradePositionRes.TradePos(index).TradedQty = dt1.Rows(iIndex)("TotalTrades")
                    stTradePositionRes.TradePos(index).TradeNo = (CType(dt1.Rows(iIndex)("TOver").ToString, Double) * 100)
                    stTradePositionRes.TradePos(index).TradePrice = (CType(dt1.Rows(iIndex)("PerCen").ToString, Double) * 100)
                    If (iIndex + 1) Mod 50 = 0 Then
                        If iIndex <> dt1.Rows.Count - 1 Then
                            stTradePositionRes.Pktcount -= 1
                            ' N and F choose between the CM and FNO reply codes.
                            If sSegment = "N" Then
                                SendData2Clients(stTradePositionRes, MessageCodes.MCXSX_CUST_WISE_T_OVER_RES_CM, SocketID)
                            ElseIf sSegment = "F" Then
                                SendData2Clients(stTradePositionRes, MessageCodes.MCXSX__CUST_WISE_T_OVER_RES_FNO, SocketID)
                            End If
                            ReDim stTradePositionRes.TradePos(49)
                        End If
                    End If
                Next

                stTradePositionRes.Pktcount = 0
                If sSegment = "N" Then
                    SendData2Clients(stTradePositionRes, MessageCodes.MCXSX_CUST_WISE_T_OVER_RES_CM, SocketID)
                ElseIf sSegment = "F" Then
                    SendData2Clients(stTradePositionRes, MessageCodes.MCXSX__CUST_WISE_T_OVER_RES_FNO, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Fixed text for any exception, after any packets already sent.
            SendErrorMsg(SocketID, "Unable to Process TM TurnOver Request", MsgCd)
        End Try
    End Sub
#End Region

#Region "MCXSX Terminal Summary/ Terminal Wise Client"
    ''' <summary>
    ''' Terminal summary, 200 rows per packet. Exchange carries the Type column. Money fields go out
    ''' times 100 and counts unscaled.
    ''' </summary>
    Public Sub ProcessMCXSXTerminalSummayRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sSegment As String, ByVal MsgCd As MessageCodes)
        Try
            Dim oClientPosnRequest As New ClientPosnRequest
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)
            ' Segment becomes the dispatcher's N or F before the query.
            oClientPosnRequest.Segment = sSegment.Trim
            Dim dt As New DataTable

            Dim oResponse As FuncResponse

            oResponse = g_oBusLogic.GetMCXSXTerminalSummary(oClientPosnRequest)
            If oResponse.bStatus = True Then
                Dim dt1 As New DataTable
                dt1 = oResponse.oRetObject
                Dim stTerminalRes As New TerminalSummaryResponse
                ' 200 slots per packet.
                ReDim stTerminalRes.TerminalData(199)
                ' 450 rows give 3 packets, which leave with 2, 1 and 0.
                stTerminalRes.PktCount = Math.Ceiling(dt1.Rows.Count / 200)
                For iIndex As Integer = 0 To dt1.Rows.Count - 1
                    Dim index As Integer = iIndex Mod 200
                    ' TerminalId, Type, the four values and NoOfClients are required columns. A
                    ' missing one throws.
                    stTerminalRes.TerminalData(index).TerminalID = dt1.Rows(iIndex)("TerminalId")
                    ' NoOfBranches is optional. Without it the field keeps its default.
                    If dt1.Columns.IndexOf("NoOfBranches") <> -1 Then
                        stTerminalRes.TerminalData(index).NoOfBranches = dt1.Rows(iIndex)("NoOfBranches")
                    End If
                    stTerminalRes.TerminalData(index).Exchange = dt1.Rows(iIndex)("Type")
                    ' Buy, sell, net and total values go out times 100.
                    stTerminalRes.TerminalData(index).BuyValue = dt1.Rows(iIndex)("BuyValue") * 100
                    stTerminalRes.TerminalData(index).SellValue = dt1.Rows(iIndex)("SellValue") * 100
                    stTerminalRes.TerminalData(index).NetTurnOver = dt1.Rows(iIndex)("NetTurnOver") * 100
                    stTerminalRes.TerminalData(index).TotalTurnOver = dt1.Rows(iIndex)("TotalTurnOver") * 100

                    ' M2M goes through ToString and Double, so a DBNull fails the conversion and
                    ' ends in the Catch.
                    stTerminalRes.TerminalData(index).M2M = CType(dt1.Rows(iIndex)("M2M").ToString, Double) * 100

                    ' NoOfClients is sent unscaled.
                    stTerminalRes.TerminalData(index).NoOfClients = dt1.Rows(iIndex)("NoOfClients")

                    ' Full packets of 200 are sent only when more rows remain.
                    If (iIndex + 1) Mod 200 = 0 Then
                        If iIndex <> dt1.Rows.Count - 1 Then
                            stTerminalRes.PktCount -= 1
                            ' N and F choose the CM or FNO terminal reply.
                            If sSegment = "N" Then
                                SendData2Clients(stTerminalRes, MessageCodes.MCXSX_TERMINAL_RES_CM, SocketID)
                            ElseIf sSegment = "F" Then
                                SendData2Clients(stTerminalRes, MessageCodes.MCXSX_TERMINAL_SUMM_RES_FNO, SocketID)
                            End If
                            ReDim stTerminalRes.TerminalData(199)
                        End If
                    End If
                Next
                stTerminalRes.PktCount = 0
                If sSegment = "N" Then
                    SendData2Clients(stTerminalRes, MessageCodes.MCXSX_TERMINAL_RES_CM, SocketID)
                ElseIf sSegment = "F" Then
                    SendData2Clients(stTerminalRes, MessageCodes.MCXSX_TERMINAL_SUMM_RES_FNO, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            ' Fixed text for any exception, after any packets already sent.
            SendErrorMsg(SocketID, "Unable to Trade Terminal Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Client-wise terminal report, 200 rows per packet. The segment goes to the business call as
    ''' an argument and is not written into the request struct.
    ''' </summary>
    Public Sub ProcessMCXSXCLWiseTerminal(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sSegment As String, ByVal MsgCd As MessageCodes)
        Try
            Dim oClientPosnRequest As New ClientPosnRequest
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)
            Dim dt As New DataTable
            Dim oResponse As FuncResponse
            oResponse = g_oBusLogic.GetMCXSXCLWiseTerminal(oClientPosnRequest.LoginID.Trim, oClientPosnRequest.ClientCode.Trim, sSegment.Trim)
            Dim dt1 As New DataTable
            If oResponse.bStatus = True Then

                dt1 = oResponse.oRetObject
                Dim stTerminalRes As New TerminalSummaryResponse
                ReDim stTerminalRes.TerminalData(199)
                ' 200 rows per packet, rounded up.
                stTerminalRes.PktCount = Math.Ceiling(dt1.Rows.Count / 200)
                For iIndex As Integer = 0 To dt1.Rows.Count - 1
                    Dim index As Integer = iIndex Mod 200
                    ' ClientCode is required. Branch code, branch name and client name are
                    ' optional and sent empty when their column is absent.
                    stTerminalRes.TerminalData(index).ClientCode = dt1.Rows(iIndex)("ClientCode").ToString
                    If dt1.Columns.IndexOf("BranchCode") <> -1 Then
                        stTerminalRes.TerminalData(index).BranchCode = dt1.Rows(iIndex)("BranchCode").ToString
                    Else
                        stTerminalRes.TerminalData(index).BranchCode = ""
                    End If
                    If dt1.Columns.IndexOf("BranchName") <> -1 Then
                        stTerminalRes.TerminalData(index).BranchName = dt1.Rows(iIndex)("BranchName").ToString
                    Else
                        stTerminalRes.TerminalData(index).BranchName = ""
                    End If
                    If dt1.Columns.IndexOf("ClientName") <> -1 Then
                        stTerminalRes.TerminalData(index).ClientName = dt1.Rows(iIndex)("ClientName").ToString
                    Else
                        stTerminalRes.TerminalData(index).ClientName = ""
                    End If
                    ' The four values go out times 100. This report does not fill Exchange or
                    ' NoOfClients.
                    stTerminalRes.TerminalData(index).BuyValue = dt1.Rows(iIndex)("BuyValue") * 100
                    stTerminalRes.TerminalData(index).SellValue = dt1.Rows(iIndex)("SellValue") * 100
                    stTerminalRes.TerminalData(index).NetTurnOver = dt1.Rows(iIndex)("NetTurnOver") * 100
                    stTerminalRes.TerminalData(index).TotalTurnOver = dt1.Rows(iIndex)("TotalTurnOver") * 100

                    stTerminalRes.TerminalData(index).M2M = CType(dt1.Rows(iIndex)("M2M").ToString, Double) * 100


                    If (iIndex + 1) Mod 200 = 0 Then
                        If iIndex <> dt1.Rows.Count - 1 Then
                            stTerminalRes.PktCount -= 1
                            ' N and F choose the CM or FNO client-wise terminal reply.
                            If sSegment = "N" Then
                                SendData2Clients(stTerminalRes, MessageCodes.MCXSX_CW_Term_DataresCM, SocketID)
                            ElseIf sSegment = "F" Then
                                SendData2Clients(stTerminalRes, MessageCodes.MCXSX_CW_Term_DataresFNO, SocketID)
                            End If
                            ReDim stTerminalRes.TerminalData(199)
                        End If
                    End If
                Next
                stTerminalRes.PktCount = 0
                If sSegment = "N" Then
                    SendData2Clients(stTerminalRes, MessageCodes.MCXSX_CW_Term_DataresCM, SocketID)
                ElseIf sSegment = "F" Then
                    SendData2Clients(stTerminalRes, MessageCodes.MCXSX_CW_Term_DataresFNO, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            ' Fixed text for any exception, after any packets already sent.
            SendErrorMsg(SocketID, "Unable to Get Client Wise Terminal Report", MsgCd)
        End Try
    End Sub
#End Region

#Region "oBusinessLogic.MCXSX Group wise TOver"
    ''' <summary>
    ''' Branch group turnover, 50 rows per packet. Uses the same slots as the customer turnover
    ''' report, plus TotalClients for NoOfClients.
    ''' </summary>
    Public Sub ProcessGrpWiseMCXSXTOver(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sSegment As String, ByVal MsgCd As MessageCodes)
        Try
            Dim oClientPosnRequest As New ClientPosnRequest
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)
            oClientPosnRequest.Segment = sSegment.Trim
            Dim dt As New DataTable
            Dim oResponse As FuncResponse
            ' The query receives the desk's request with Segment overwritten.
            oResponse = g_oBusLogic.GetGrpWiseMCXSXTOver(oClientPosnRequest)
            If oResponse.bStatus = True Then
                Dim dt1 As New DataTable
                dt1 = oResponse.oRetObject
                Dim stTradePositionRes As New TradePositionRes
                ReDim stTradePositionRes.TradePos(49)
                ' 50 rows per packet, rounded up.
                stTradePositionRes.Pktcount = Math.Ceiling(dt1.Rows.Count / 50)
                For iIndex As Integer = 0 To dt1.Rows.Count - 1
                    Dim index As Integer = iIndex Mod 50
                    ' BranchID and BranchName are required and trimmed.
                    stTradePositionRes.TradePos(index).Branchcode = dt1.Rows(iIndex)("BranchID").ToString.Trim
                    stTradePositionRes.TradePos(index).BranchName = dt1.Rows(iIndex)("BranchName").ToString.Trim
                    ' TOver and PerCen go out times 100. TotalTrades and NoOfClients are sent
                    ' unscaled.
                    stTradePositionRes.TradePos(index).TradeNo = (CType(dt1.Rows(iIndex)("TOver").ToString, Double) * 100)
                    stTradePositionRes.TradePos(index).TradePrice = (CType(dt1.Rows(iIndex)("PerCen").ToString, Double) * 100)
                    stTradePositionRes.TradePos(index).TradedQty = dt1.Rows(iIndex)("TotalTrades")
                    stTradePositionRes.TradePos(index).TotalClients = dt1.Rows(iIndex)("NoOfClients")

                    If (iIndex + 1) Mod 50 = 0 Then
                        If iIndex <> dt1.Rows.Count - 1 Then
                            stTradePositionRes.Pktcount -= 1
                            ' N and F choose the CM or FNO group reply code.
                            If sSegment = "N" Then
                                SendData2Clients(stTradePositionRes, MessageCodes.MCXSX_GROUP_WISE_T_OVER_RES_CM, SocketID)
                            ElseIf sSegment = "F" Then
                                SendData2Clients(stTradePositionRes, MessageCodes.MCXSX_GROUP_WISE_T_OVER_RES_FNO, SocketID)
                            End If
                            ReDim stTradePositionRes.TradePos(49)
                        End If
                    End If
                Next
                stTradePositionRes.Pktcount = 0
                If sSegment = "N" Then
                    SendData2Clients(stTradePositionRes, MessageCodes.MCXSX_GROUP_WISE_T_OVER_RES_CM, SocketID)
                ElseIf sSegment = "F" Then
                    SendData2Clients(stTradePositionRes, MessageCodes.MCXSX_GROUP_WISE_T_OVER_RES_FNO, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Fixed text for any exception, after any packets already sent.
            SendErrorMsg(SocketID, "Unable to Process Group Wise TurnOver Request", MsgCd)
        End Try
    End Sub
#End Region

#Region "MCX-SX Branch wise Summary"
    ''' <summary>
    ''' Branch summary, 60 rows per packet. ClientName carries the branch name. Only segment "F",
    ''' the one the dispatcher passes, is sent; any other builds packets that go nowhere.
    ''' </summary>
    Public Sub ProcessBrWiseMCXSXSummaryRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sSegment As String, ByVal MsgCd As MessageCodes)
        Try
            Dim oClientPosnRequest As New ClientPosnRequest
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)
            Dim dt As New DataTable
            Dim oResponse As FuncResponse
            ' The segment goes to the query as an argument. The request's own Segment stays as the
            ' desk sent it.
            oResponse = g_oBusLogic.GetBranchWiseMCXSXSummary(oClientPosnRequest, sSegment.Trim)
            If oResponse.bStatus = True Then
                Dim dt1 As New DataTable
                dt1 = oResponse.oRetObject
                Dim oStClSum As New stClSummaryDataResponse
                ' 60 slots per packet.
                ReDim oStClSum.stSummData(59)
                ' 130 rows give 3 packets, which leave with 2, 1 and 0.
                oStClSum.PktCount = Math.Ceiling(dt1.Rows.Count / 60)
                For iIndex As Integer = 0 To dt1.Rows.Count - 1
                    Dim index As Integer = iIndex Mod 60


                    ' BranchId and BranchName are required and trimmed.
                    oStClSum.stSummData(index).BranchID = dt1.Rows(iIndex)("BranchId").ToString.Trim
                    oStClSum.stSummData(index).ClientName = dt1.Rows(iIndex)("BranchName").ToString.Trim

                    ' Amounts go out times 100, so a buy amount of 1000.5 becomes 100050.
                    oStClSum.stSummData(index).BuyValue = CType(dt1.Rows(iIndex)("BuyAmt").ToString, Double) * 100
                    oStClSum.stSummData(index).SellValue = CType(dt1.Rows(iIndex)("SellAmt").ToString, Double) * 100

                    oStClSum.stSummData(index).LedgerBal = CType(dt1.Rows(iIndex)("LedgerBal").ToString, Double) * 100

                    oStClSum.stSummData(index).ProfitLoss = CType(dt1.Rows(iIndex)("ProfitLoss").ToString, Double) * 100



                    ' NetAmt and TurnOver fill NetTurnOver and TotalTurnOver.
                    oStClSum.stSummData(index).NetTurnOver = CType(dt1.Rows(iIndex)("NetAmt").ToString, Double) * 100
                    oStClSum.stSummData(index).TotalTurnOver = CType(dt1.Rows(iIndex)("TurnOver").ToString, Double) * 100

                    oStClSum.stSummData(index).NetLedger = CType(dt1.Rows(iIndex)("NetLedger").ToString, Double) * 100


                    ' The client count goes out as a whole number, not scaled.
                    oStClSum.stSummData(index).TotalClients = CType(dt1.Rows(iIndex)("NoOfClients").ToString, Long)

                    If (iIndex + 1) Mod 60 = 0 Then
                        If iIndex <> dt1.Rows.Count - 1 Then
                            oStClSum.PktCount -= 1
                            If sSegment = "F" Then SendData2Clients(oStClSum, MessageCodes.MCXSX_BRWise_Summ_RES_FNO, SocketID)
                            ReDim oStClSum.stSummData(59)
                        End If
                    End If
                Next
                ' The last packet, and a blank one when the table is empty.
                oStClSum.PktCount = 0
                If sSegment = "F" Then SendData2Clients(oStClSum, MessageCodes.MCXSX_BRWise_Summ_RES_FNO, SocketID)
            Else
                SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Fixed text for any exception, after any packets already sent.
            SendErrorMsg(SocketID, "Unable to Process Branch Wise Summary Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Branch summary detail per client, 60 rows per packet. "C" and "F" each have a reply code,
    ''' but the dispatcher passes only "F".
    ''' </summary>
    Public Sub ProcessMCXSXBrWiseSummaryDetailsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sSegment As String, ByVal MsgCd As MessageCodes)
        Try
            Dim oClientPosnRequest As New ClientPosnRequest
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)
            ' Segment is overwritten with the dispatcher's value before the query.
            oClientPosnRequest.Segment = sSegment.Trim
            Dim dt As New DataTable
            Dim oResponse As FuncResponse
            oResponse = g_oBusLogic.GetMCXSXBranchWiseSummaryDetail(oClientPosnRequest)
            If oResponse.bStatus = True Then
                Dim dt1 As New DataTable
                dt1 = oResponse.oRetObject
                Dim oStClSum As New stClSummaryDataResponse
                ReDim oStClSum.stSummData(59)
                ' 60 rows per packet, rounded up.
                oStClSum.PktCount = Math.Ceiling(dt1.Rows.Count / 60)
                For iIndex As Integer = 0 To dt1.Rows.Count - 1
                    Dim index As Integer = iIndex Mod 60


                    oStClSum.stSummData(index).BranchID = dt1.Rows(iIndex)("BranchId").ToString.Trim
                    ' Client code, client name and branch name are required here, unlike the
                    ' branch summary above, which reads only branch columns.
                    oStClSum.stSummData(index).ClientCode = dt1.Rows(iIndex)("ClientCode").ToString.Trim
                    oStClSum.stSummData(index).ClientName = dt1.Rows(iIndex)("ClientName").ToString.Trim
                    oStClSum.stSummData(index).BranchName = dt1.Rows(iIndex)("BranchName").ToString.Trim

                    oStClSum.stSummData(index).BuyValue = CType(dt1.Rows(iIndex)("BuyAmt").ToString, Double) * 100
                    oStClSum.stSummData(index).SellValue = CType(dt1.Rows(iIndex)("SellAmt").ToString, Double) * 100

                    oStClSum.stSummData(index).LedgerBal = CType(dt1.Rows(iIndex)("LedgerBal").ToString, Double) * 100
                    ' Holding goes out times 100, like the other amounts.
                    oStClSum.stSummData(index).Holding = CType(dt1.Rows(iIndex)("Holding").ToString, Double) * 100

                    oStClSum.stSummData(index).ProfitLoss = CType(dt1.Rows(iIndex)("ProfitLoss").ToString, Double) * 100



                    oStClSum.stSummData(index).NetTurnOver = CType(dt1.Rows(iIndex)("NetAmt").ToString, Double) * 100
                    oStClSum.stSummData(index).TotalTurnOver = CType(dt1.Rows(iIndex)("TurnOver").ToString, Double) * 100

                    oStClSum.stSummData(index).NetLedger = CType(dt1.Rows(iIndex)("NetLedger").ToString, Double) * 100


                    If (iIndex + 1) Mod 60 = 0 Then
                        If iIndex <> dt1.Rows.Count - 1 Then
                            oStClSum.PktCount -= 1
                            ' sSegment is trimmed before both comparisons, so a padded value still
                            ' matches.
                            If sSegment.Trim = "C" Then
                                SendData2Clients(oStClSum, MessageCodes.MCXSX_BR_WISE_SUM_DETAIL_RES_CM, SocketID)
                            ElseIf sSegment.Trim = "F" Then
                                SendData2Clients(oStClSum, MessageCodes.MCXSX_BR_WISE_SUM_DETAIL_RES_FNO, SocketID)
                            End If

                            ReDim oStClSum.stSummData(59)
                        End If
                    End If
                Next
                oStClSum.PktCount = 0
                If sSegment.Trim = "C" Then
                    SendData2Clients(oStClSum, MessageCodes.MCXSX_BR_WISE_SUM_DETAIL_RES_CM, SocketID)
                ElseIf sSegment.Trim = "F" Then
                    SendData2Clients(oStClSum, MessageCodes.MCXSX_BR_WISE_SUM_DETAIL_RES_FNO, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Fixed text for any exception, after any packets already sent.
            SendErrorMsg(SocketID, "Unable to Process Branch Wise Summary Request", MsgCd)
        End Try
    End Sub
#End Region

#Region "MCX-SX Long-Short Scrip Wise"
    ''' <summary>
    ''' Long/short position per client, 50 rows per packet. Counts are unscaled and amounts go out
    ''' times 100.
    ''' </summary>
    Public Sub ProcessMCXSXLongShortReport(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        ' Declared before the Try so the Catch can send its Msg.
        Dim oResponse As New FuncResponse
        Try
            Dim oClientPosnRequest As New ClientPosnRequest
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)
            ' The whole decoded request is the query's only input.
            oResponse = g_oBusLogic.GetMCXSXLongShortReport(oClientPosnRequest)
            If oResponse.bStatus = True Then
                Dim dt As New DataTable
                dt = oResponse.oRetObject
                Dim stLongShortRes As New LongShortResponse
                ReDim stLongShortRes.LSData(49)
                ' 50 rows per packet, rounded up.
                stLongShortRes.PktCount = Math.Ceiling(dt.Rows.Count / 50)
                For iIndex As Integer = 0 To dt.Rows.Count - 1
                    Dim index As Integer = iIndex Mod 50

                    stLongShortRes.LSData(index).ClientCode = dt.Rows(iIndex)("ClientCode").ToString
                    ' Position counts are assigned as read. A DBNull in any of them throws and
                    ' ends in the Catch.
                    stLongShortRes.LSData(index).LongFutures = dt.Rows(iIndex)("LongFutures")
                    stLongShortRes.LSData(index).LongCall = dt.Rows(iIndex)("LongCall")
                    stLongShortRes.LSData(index).ShortFutures = dt.Rows(iIndex)("ShortFutures")
                    stLongShortRes.LSData(index).ShortCall = dt.Rows(iIndex)("ShortCall")
                    stLongShortRes.LSData(index).LongPut = dt.Rows(iIndex)("LongPut")
                    stLongShortRes.LSData(index).ShortPut = dt.Rows(iIndex)("ShortPut")
                    stLongShortRes.LSData(index).Net = dt.Rows(iIndex)("Net")
                    ' Amounts go out times 100, so 250000 becomes 25000000.
                    stLongShortRes.LSData(index).LongFuturesAmt = CType(dt.Rows(iIndex)("LongFuturesAmt").ToString, Double) * 100

                    ' The long-call amount comes from column LongCall1 and the short-call amount
                    ' from ShortCall1.
                    stLongShortRes.LSData(index).LongCallAmt = CType(dt.Rows(iIndex)("LongCall1").ToString, Double) * 100

                    stLongShortRes.LSData(index).ShortFuturesAmt = CType(dt.Rows(iIndex)("ShortFuturesAmt").ToString, Double) * 100


                    stLongShortRes.LSData(index).ShortCallAmt = CType(dt.Rows(iIndex)("ShortCall1").ToString, Double) * 100

                    stLongShortRes.LSData(index).LongPutAmt = CType(dt.Rows(iIndex)("LongPutAmt").ToString, Double) * 100

                    stLongShortRes.LSData(index).ShortPutAmt = CType(dt.Rows(iIndex)("ShortPutAmt").ToString, Double) * 100

                    stLongShortRes.LSData(index).NetAmt = CType(dt.Rows(iIndex)("NetAmt").ToString, Double) * 100

                    ' Send-ahead rule with 50-row packets: the packet holding the last row waits
                    ' for the final send.
                    If (iIndex + 1) Mod 50 = 0 Then
                        If iIndex <> dt.Rows.Count - 1 Then
                            stLongShortRes.PktCount -= 1
                            SendData2Clients(stLongShortRes, MessageCodes.MCXSX_Long_Short_Report_Res, SocketID)
                            ReDim stLongShortRes.LSData(49)
                        End If
                    End If
                Next
                ' The closing packet carries 0, and it is blank when the table is empty.
                stLongShortRes.PktCount = 0
                SendData2Clients(stLongShortRes, MessageCodes.MCXSX_Long_Short_Report_Res, SocketID)
            Else
                SendErrorMsg(SocketID, oResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' The Catch replies with oResponse.Msg rather than a fixed text.
            SendErrorMsg(SocketID, oResponse.Msg, Msgcd)
        End Try
    End Sub
#End Region

#Region "MCXSX Long-Short Scrip Wise"
    ''' <summary>
    ''' Long/short per scrip, quantities only. The amount slots keep their defaults.
    ''' </summary>
    Public Sub ProcessMCXSXLongShortScripReport(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim oResponse As New FuncResponse
        Try
            Dim oClientPosnRequest As New ClientPosnRequest
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)
            ' The whole decoded request goes to the scrip-wise query.
            oResponse = g_oBusLogic.GetLongShortScripMCXSXReport(oClientPosnRequest)
            If oResponse.bStatus = True Then
                Dim dt As New DataTable
                dt = oResponse.oRetObject
                Dim stLongShortRes As New LongShortResponse
                ReDim stLongShortRes.LSData(49)
                stLongShortRes.PktCount = Math.Ceiling(dt.Rows.Count / 50)
                For iIndex As Integer = 0 To dt.Rows.Count - 1
                    Dim index As Integer = iIndex Mod 50

                    ' Rows are keyed by NSE scrip code instead of client code.
                    stLongShortRes.LSData(index).ScripCodeNSE = dt.Rows(iIndex)("ScripCodeNse").ToString
                    stLongShortRes.LSData(index).LongFutures = dt.Rows(iIndex)("LongFutures")
                    stLongShortRes.LSData(index).LongCall = dt.Rows(iIndex)("LongCall")
                    stLongShortRes.LSData(index).ShortFutures = dt.Rows(iIndex)("ShortFutures")
                    stLongShortRes.LSData(index).ShortCall = dt.Rows(iIndex)("ShortCall")
                    stLongShortRes.LSData(index).LongPut = dt.Rows(iIndex)("LongPut")
                    stLongShortRes.LSData(index).ShortPut = dt.Rows(iIndex)("ShortPut")
                    stLongShortRes.LSData(index).Net = dt.Rows(iIndex)("Net")


                    ' Send-ahead rule with 50-row packets.
                    If (iIndex + 1) Mod 50 = 0 Then
                        If iIndex <> dt.Rows.Count - 1 Then
                            stLongShortRes.PktCount -= 1
                            SendData2Clients(stLongShortRes, MessageCodes.MCXSX_Long_Short_Report_Scrip_Res, SocketID)
                            ReDim stLongShortRes.LSData(49)
                        End If
                    End If
                Next
                stLongShortRes.PktCount = 0
                ' The closing packet carries 0, and it is blank when the table is empty.
                SendData2Clients(stLongShortRes, MessageCodes.MCXSX_Long_Short_Report_Scrip_Res, SocketID)
            Else
                SendErrorMsg(SocketID, oResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' The Catch replies with oResponse.Msg.
            SendErrorMsg(SocketID, oResponse.Msg, Msgcd)
        End Try
    End Sub
#End Region


#Region "oBusinessLogic.MCXSX Our Market Possition CA,CF and Option"
    ''' <summary>
    ''' Our market position, sent in LongShortResponse slots, 50 rows per packet.
    ''' </summary>
    Public Sub ProcessOurMktPosnMCXSXRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sType As String, ByVal MsgCd As MessageCodes)
        Dim oResponse As New FuncResponse
        Try
            Dim oClientPosnRequest As New ClientPosnRequest
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)

            ' The dispatcher's type ("C" or "F") reaches the query in the Series field,
            ' overwriting what the desk sent there.
            oClientPosnRequest.Series = sType.Trim
            ' The query receives the desk's request with Series replaced.
            oResponse = g_oBusLogic.GetOurMktPositionMCXSX(oClientPosnRequest)
            If oResponse.bStatus = True Then
                Dim dt As New DataTable
                dt = oResponse.oRetObject
                Dim stLongShortRes As New LongShortResponse
                ReDim stLongShortRes.LSData(49)
                ' 50 rows per packet, rounded up.
                stLongShortRes.PktCount = Math.Ceiling(dt.Rows.Count / 50)
                For iIndex As Integer = 0 To dt.Rows.Count - 1
                    Dim index As Integer = iIndex Mod 50
                    ' Exchange, NSE code and symbol use ToString, so a DBNull is sent as an empty
                    ' string.
                    stLongShortRes.LSData(index).Exchange = dt.Rows(iIndex)("Exchange").ToString
                    stLongShortRes.LSData(index).ScripCodeNSE = dt.Rows(iIndex)("ScripCodeNSE").ToString
                    stLongShortRes.LSData(index).SymbolSeries = dt.Rows(iIndex)("SymbolSeries").ToString
                    ' Slot mapping: LongCallAmt=Bought, ShortFuturesAmt=Sold, ShortCallAmt=Gross,
                    ' LongPutAmt=Exposure, ShortPutAmt=Booked, NetAmt=M2MPl, LongFuturesAmt=PerCen
                    ' and AtCheck=Atchk, all times 100. ShortPut=OurQty and Net=ExchQty are
                    ' unscaled.
                    stLongShortRes.LSData(index).LongCallAmt = CType(dt.Rows(iIndex)("Bought").ToString, Double) * 100
                    stLongShortRes.LSData(index).ShortFuturesAmt = CType(dt.Rows(iIndex)("Sold").ToString, Double) * 100
                    stLongShortRes.LSData(index).ShortCallAmt = CType(dt.Rows(iIndex)("Gross").ToString, Double) * 100
                    stLongShortRes.LSData(index).LongPutAmt = CType(dt.Rows(iIndex)("Exposure").ToString, Double) * 100
                    stLongShortRes.LSData(index).ShortPutAmt = CType(dt.Rows(iIndex)("Booked").ToString, Double) * 100
                    stLongShortRes.LSData(index).NetAmt = CType(dt.Rows(iIndex)("M2MPl").ToString, Double) * 100
                    stLongShortRes.LSData(index).ShortPut = dt.Rows(iIndex)("OurQty")
                    stLongShortRes.LSData(index).Net = dt.Rows(iIndex)("ExchQty")
                    stLongShortRes.LSData(index).LongFuturesAmt = CType(dt.Rows(iIndex)("PerCen").ToString, Double) * 100
                    stLongShortRes.LSData(index).AtCheck = CType(dt.Rows(iIndex)("Atchk").ToString, Double) * 100

                    If (iIndex + 1) Mod 50 = 0 Then
                        If iIndex <> dt.Rows.Count - 1 Then
                            stLongShortRes.PktCount -= 1
                            ' "C" answers under the currency reply code. Every other type answers
                            ' under the general one.
                            If sType = "C" Then
                                SendData2Clients(stLongShortRes, MessageCodes.MCXSX_OutMarketPosnResCurr, SocketID)
                                ReDim stLongShortRes.LSData(49)
                            Else
                                SendData2Clients(stLongShortRes, MessageCodes.MCXSX_OurMarketPositionResponse, SocketID)
                                ReDim stLongShortRes.LSData(49)
                            End If

                        End If
                    End If
                Next
                ' The last packet carries PktCount 0 and uses the same reply code as the mid
                ' packets.
                stLongShortRes.PktCount = 0
                If sType = "C" Then
                    SendData2Clients(stLongShortRes, MessageCodes.MCXSX_OutMarketPosnResCurr, SocketID)
                Else
                    SendData2Clients(stLongShortRes, MessageCodes.MCXSX_OurMarketPositionResponse, SocketID)
                End If

            Else
                SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' The Catch replies with oResponse.Msg.
            SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
        End Try
    End Sub
#End Region

#Region "MCXSX Ban scrips Trades"
    ''' <summary>
    ''' Trades in ban scrips, 50 rows per packet. Times go through SecondsFrom1980.
    ''' </summary>
    Public Sub ProcessMCXSXBanScripsTradesRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim oResponse As FuncResponse
            Dim oClientPosnRequest As New ClientPosnRequest
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)
            ' The whole decoded request is the query's only input.
            oResponse = g_oBusLogic.GetMCXSXBanScripsTrades(oClientPosnRequest)
            If oResponse.bStatus = True Then
                Dim dt As New DataTable
                dt = oResponse.oRetObject
                Dim stTradePositionRes As New TradePositionRes
                ReDim stTradePositionRes.TradePos(49)
                ' 50 rows per packet, rounded up.
                stTradePositionRes.Pktcount = Math.Ceiling(dt.Rows.Count / 50)
                For iIndex As Integer = 0 To dt.Rows.Count - 1
                    Dim index As Integer = iIndex Mod 50
                    ' The text columns use ToString. Buysell, quantity, order and trade numbers
                    ' and terminal are read directly and throw on DBNull.
                    stTradePositionRes.TradePos(index).Branchcode = dt.Rows(iIndex)("BranchId").ToString
                    stTradePositionRes.TradePos(index).ClientCode = dt.Rows(iIndex)("ClientCode").ToString
                    stTradePositionRes.TradePos(index).ScripCode = dt.Rows(iIndex)("ScripCode").ToString
                    stTradePositionRes.TradePos(index).ScripCodeNse = dt.Rows(iIndex)("ScripCodeNse").ToString
                    stTradePositionRes.TradePos(index).SymbolSeries = dt.Rows(iIndex)("SymbolSeries").ToString
                    stTradePositionRes.TradePos(index).Series = dt.Rows(iIndex)("Series").ToString
                    stTradePositionRes.TradePos(index).Buysell = dt.Rows(iIndex)("Buysell")

                    stTradePositionRes.TradePos(index).TradedQty = dt.Rows(iIndex)("TradeQty")
                    ' The price goes out times 100, so 64.2 becomes 6420.
                    stTradePositionRes.TradePos(index).TradePrice = CType(dt.Rows(iIndex)("TrdPrice").ToString, Double) * 100

                    stTradePositionRes.TradePos(index).OrderNo = dt.Rows(iIndex)("OrderNo")
                    ' Order time goes through SecondsFrom1980, as in the customer-trades report.
                    ' This report does not fill TradeTime.
                    stTradePositionRes.TradePos(index).Ordertime = SecondsFrom1980(dt.Rows(iIndex)("Ordertime"))

                    stTradePositionRes.TradePos(index).TradeNo = dt.Rows(iIndex)("TradeNo")
                    stTradePositionRes.TradePos(index).TerminalID = dt.Rows(iIndex)("TerminalID")

                    ' Send-ahead rule with 50-row packets.
                    If (iIndex + 1) Mod 50 = 0 Then
                        If iIndex <> dt.Rows.Count - 1 Then
                            stTradePositionRes.Pktcount -= 1
                            SendData2Clients(stTradePositionRes, MessageCodes.MCXSX_Req_Ban_Scrips_Trades_Res, SocketID)
                            ReDim stTradePositionRes.TradePos(49)
                        End If
                    End If
                Next
                ' The closing packet carries 0, and it is blank when the table is empty.
                stTradePositionRes.Pktcount = 0
                SendData2Clients(stTradePositionRes, MessageCodes.MCXSX_Req_Ban_Scrips_Trades_Res, SocketID)
            Else
                SendErrorMsg(SocketID, oResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Fixed text for any exception, after any packets already sent.
            SendErrorMsg(SocketID, "Unable to Process Illquid Scrips Trades Request", Msgcd)
        End Try
    End Sub


#End Region

#Region "oBusinessLogic.BSE ILLQUID SCRIPS REQUEST"


    ''' <summary>
    ''' Ban scrip list, 100 rows per packet. "All" and "Trd" pick the reply code; any other value
    ''' builds packets that are never sent.
    ''' </summary>
    Public Sub ProcessBanScripsMCXSXRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sSegment As String, ByVal Msgcd As MessageCodes)
        Dim oResponse As New FuncResponse
        Try
            Dim oClientPosnRequest As New ClientPosnRequest
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)
            ' The segment string goes to the query as its own argument, beside the decoded
            ' request.
            oResponse = g_oBusLogic.GetBanScripsMCXSX(sSegment.Trim, oClientPosnRequest)
            If oResponse.bStatus = True Then
                Dim dt As New DataTable
                dt = oResponse.oRetObject
                Dim oIlliquidscripsData As New stIlliquidscripsResponse
                ' 100 slots per packet.
                ReDim oIlliquidscripsData.stIllScripData(99)
                oIlliquidscripsData.PktCount = Math.Ceiling(dt.Rows.Count / 100)
                For iIndex As Integer = 0 To dt.Rows.Count - 1
                    Dim index As Integer = iIndex Mod 100

                    ' Only the code and name are filled, both trimmed. The name lands in
                    ' SymbolSeries.
                    oIlliquidscripsData.stIllScripData(index).ScripCode = dt.Rows(iIndex)("ScripCode").ToString.Trim
                    oIlliquidscripsData.stIllScripData(index).SymbolSeries = dt.Rows(iIndex)("ScripName").ToString.Trim
                    If (iIndex + 1) Mod 100 = 0 Then
                        If iIndex <> dt.Rows.Count - 1 Then
                            oIlliquidscripsData.PktCount -= 1
                            ' All and Trd choose the reply code. Any other value builds packets
                            ' that are never sent.
                            If sSegment = "All" Then
                                SendData2Clients(oIlliquidscripsData, MessageCodes.MCXSX_Banscrips_Request_Res_FNO, SocketID)
                            ElseIf sSegment = "Trd" Then
                                SendData2Clients(oIlliquidscripsData, MessageCodes.MCXSX_Req_Trans_Res_FNO, SocketID)
                            End If
                            ReDim oIlliquidscripsData.stIllScripData(99)
                        End If
                    End If
                Next
                ' The closing packet carries 0, and it is blank when the table is empty.
                oIlliquidscripsData.PktCount = 0
                If sSegment = "All" Then
                    SendData2Clients(oIlliquidscripsData, MessageCodes.MCXSX_Banscrips_Request_Res_FNO, SocketID)
                ElseIf sSegment = "Trd" Then
                    SendData2Clients(oIlliquidscripsData, MessageCodes.MCXSX_Req_Trans_Res_FNO, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, oResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' The Catch replies with oResponse.Msg.
            SendErrorMsg(SocketID, oResponse.Msg, Msgcd)
        End Try
    End Sub

#End Region

#Region "MCXSX Ban scrips SUMMARY"
    ''' <summary>
    ''' Ban scrip summary per client and scrip, 100 rows per packet. Prices and amounts go out times
    ''' 100 and quantities unscaled.
    ''' </summary>
    Public Sub ProcessBanScripsummaryMCXSXRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim oResponse As FuncResponse
            Dim oClientPosnRequest As New ClientPosnRequest
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)
            ' The whole decoded request goes to the summary query.
            oResponse = g_oBusLogic.MCXSXBanScripsummary(oClientPosnRequest)
            If oResponse.bStatus = True Then
                Dim dt As New DataTable
                dt = oResponse.oRetObject
                Dim oIlliquidscripsData As New stIlliquidscripsResponse
                ReDim oIlliquidscripsData.stIllScripData(99)
                ' 100 rows per packet, rounded up.
                oIlliquidscripsData.PktCount = Math.Ceiling(dt.Rows.Count / 100)
                For iIndex As Integer = 0 To dt.Rows.Count - 1
                    Dim index As Integer = iIndex Mod 100

                    ' Codes, exchange, BOD and terminal are read directly. A DBNull throws and
                    ' ends in the Catch.
                    oIlliquidscripsData.stIllScripData(index).ClientCode = dt.Rows(iIndex)("ClientCode")
                    oIlliquidscripsData.stIllScripData(index).ScripCode = dt.Rows(iIndex)("ScripCode")
                    oIlliquidscripsData.stIllScripData(index).ScripCodeNse = dt.Rows(iIndex)("ScripCodeNse")
                    oIlliquidscripsData.stIllScripData(index).SymbolSeries = dt.Rows(iIndex)("SymbolSeries")
                    oIlliquidscripsData.stIllScripData(index).Exch = dt.Rows(iIndex)("Exch")
                    oIlliquidscripsData.stIllScripData(index).BOD = dt.Rows(iIndex)("BOD")

                    oIlliquidscripsData.stIllScripData(index).BuyQty = dt.Rows(iIndex)("BuyQty")
                    ' BuyPrice is multiplied as read, and Sellprice goes through ToString and
                    ' Double. Both go out times 100.
                    oIlliquidscripsData.stIllScripData(index).BuyAvgRate = dt.Rows(iIndex)("BuyPrice") * 100
                    oIlliquidscripsData.stIllScripData(index).SellQty = dt.Rows(iIndex)("SellQty")
                    oIlliquidscripsData.stIllScripData(index).SellAvgRate = CType(dt.Rows(iIndex)("Sellprice").ToString, Double) * 100
                    oIlliquidscripsData.stIllScripData(index).NetQty = dt.Rows(iIndex)("NetQty")
                    ' NetAmt goes out times 100. NetQty and ExchQty are unscaled.
                    oIlliquidscripsData.stIllScripData(index).NetAmt = dt.Rows(iIndex)("NetAmt") * 100

                    oIlliquidscripsData.stIllScripData(index).ExchQty = dt.Rows(iIndex)("ExchQty")
                    ' The percentage goes out times 100, so 7.25 becomes 725.
                    oIlliquidscripsData.stIllScripData(index).QtyPerC = CType(dt.Rows(iIndex)("Perc").ToString, Double) * 100
                    oIlliquidscripsData.stIllScripData(index).TerminalID = dt.Rows(iIndex)("TerminalID")
                    If (iIndex + 1) Mod 100 = 0 Then
                        If iIndex <> dt.Rows.Count - 1 Then
                            oIlliquidscripsData.PktCount -= 1
                            ' Full packets of 100 are sent only when more rows remain.
                            SendData2Clients(oIlliquidscripsData, MessageCodes.MCXSX_Req_Ban_Scripssummary_Res, SocketID)
                            ReDim oIlliquidscripsData.stIllScripData(99)
                        End If
                    End If
                Next
                oIlliquidscripsData.PktCount = 0
                ' The closing packet carries 0, and it is blank when the table is empty.
                SendData2Clients(oIlliquidscripsData, MessageCodes.MCXSX_Req_Ban_Scripssummary_Res, SocketID)
            Else
                SendErrorMsg(SocketID, oResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Fixed text for any exception, after any packets already sent.
            SendErrorMsg(SocketID, "Unable to Process Request for Trades Difference ", Msgcd)
        End Try
    End Sub


#End Region

#Region "oBusiness Logic MCXSX  Illiquid Scrips Response"

    ''' <summary>
    ''' Illiquid scrip list, 100 rows per packet. The dispatcher passes "TN", and "TNA" has its own
    ''' reply code. Any other value builds packets that are never sent.
    ''' </summary>
    Public Sub ProcessIlliquidScripsMCXSXRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sSegment As String, ByVal Msgcd As MessageCodes)
        Dim oResponse As New FuncResponse
        Try
            Dim oClientPosnRequest As New ClientPosnRequest
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)
            ' The segment string goes to the query as its own argument.
            oResponse = g_oBusLogic.GetIlliquidScripsMCXSX(sSegment.Trim, oClientPosnRequest)

            If oResponse.bStatus Then
                Dim dt As New DataTable
                dt = oResponse.oRetObject
                Dim oIlliquidscripsData As New stIlliquidscripsResponse
                ReDim oIlliquidscripsData.stIllScripData(99)
                ' 100 rows per packet, rounded up.
                oIlliquidscripsData.PktCount = Math.Ceiling(dt.Rows.Count / 100)
                For iIndex As Integer = 0 To dt.Rows.Count - 1
                    Dim index As Integer = iIndex Mod 100

                    ' The code and name are trimmed, and the name goes in SymbolSeries.
                    oIlliquidscripsData.stIllScripData(index).ScripCode = dt.Rows(iIndex)("ScripCode").ToString.Trim
                    oIlliquidscripsData.stIllScripData(index).SymbolSeries = dt.Rows(iIndex)("ScripName").ToString.Trim
                    If (iIndex + 1) Mod 100 = 0 Then
                        If iIndex <> dt.Rows.Count - 1 Then
                            ' The counter drops before each mid send, as in the other reports, so
                            ' the closing packet alone carries 0.
                            oIlliquidscripsData.PktCount = oIlliquidscripsData.PktCount - 1
                            If sSegment = "TNA" Then
                                SendData2Clients(oIlliquidscripsData, MessageCodes.MCXSX_CMLiquidityScripsResponseAll, SocketID)
                            ElseIf sSegment = "TN" Then
                                SendData2Clients(oIlliquidscripsData, MessageCodes.MCXSX_CMLiquidityScripsResponseTN, SocketID)
                            End If
                            ReDim oIlliquidscripsData.stIllScripData(99)
                        End If
                    End If
                Next
                ' The closing packet carries 0, and it is blank when the table is empty.
                oIlliquidscripsData.PktCount = 0
                If sSegment = "TNA" Then
                    SendData2Clients(oIlliquidscripsData, MessageCodes.MCXSX_CMLiquidityScripsResponseAll, SocketID)
                ElseIf sSegment = "TN" Then
                    SendData2Clients(oIlliquidscripsData, MessageCodes.MCXSX_CMLiquidityScripsResponseTN, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, oResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' The Catch replies with oResponse.Msg.
            SendErrorMsg(SocketID, oResponse.Msg, Msgcd)
        End Try
    End Sub

#End Region

End Module
