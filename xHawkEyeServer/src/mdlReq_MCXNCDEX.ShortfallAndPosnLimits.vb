' Answers four MCX/NCDEX report requests from socket clients: naked short positions, commodity
' margin shortfall, client-wise position limits and contract-wise position limits. Each handler
' reads a ClientPosnRequest from the raw bytes, asks g_oBusLogic for a DataTable and copies its
' rows into a fixed array of 150 or 100 entries inside a response structure. Each array is sent
' through SendData2Clients as it fills, with Pktcount counting down. The last packet always goes
' out with Pktcount 0, so the receiver can tell the stream has ended. A failed lookup or an
' exception is reported to the same socket through SendErrorMsg with the incoming message code.
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlCommon
Imports ClientServer.mdlCommon
Imports xHawkEyeStructures

Partial Module mdlReq_MCXNCDEX


    ''' <summary>
    ''' Sends the naked short report in packets of up to 150 rows. For 400 rows, Pktcount starts at
    ''' Ceiling(400/150) = 3, and the client receives packets carrying 2, 1 and finally 0.
    ''' </summary>
    Public Sub ProcessNakedShortMCXRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        ' Created before the Try so the Catch block can still read Msg when the failure comes
        ' before the business call returns.
        Dim FunResponse As New ClassLibrary.mdlStructure.FuncResponse
        Try

            ' The instance exists so GetType can tell Bytes2Struct which structure to build. Its
            ' contents are replaced by that call's result.
            Dim oPosnReq As New ClientPosnRequest
            oPosnReq = Bytes2Struct(Bytes2Process, oPosnReq.GetType)
            ' The result carries bStatus and Msg, and on success a DataTable in oRetObject.
            FunResponse = g_oBusLogic.GetNakedShortMCXData(oPosnReq)

            If FunResponse.bStatus Then
                ' oRetObject must hold a DataTable when bStatus is True. Any other type makes this
                ' assignment throw, and the Catch path answers with an error message.
                Dim dtGetNakedShrortMCX As DataTable = FunResponse.oRetObject
                Dim CPLData As New stShortageReportCommResponse
                Dim stCPLData As stShortageReportCommData()
                Dim arrIdx As Integer

                ' The array always holds 150 slots. Slots not written in the current packet are
                ' sent with default values, so a short final packet carries trailing empty
                ' entries.
                ReDim CPLData.stShortRepCommData(149)
                ' Ceiling of a Double division. With zero rows this gives 0 and the loop is
                ' skipped, but one packet with Pktcount 0 and all-default entries is still sent.
                CPLData.Pktcount = Math.Ceiling(dtGetNakedShrortMCX.Rows.Count / 150)
                For intRowCnt As Integer = 0 To dtGetNakedShrortMCX.Rows.Count - 1
                    ' Slot within the current packet: row 152 lands in slot 2 of the second
                    ' packet.
                    arrIdx = intRowCnt Mod 150
                    ' Re-read on every row because the ReDim after each send replaces the array;
                    ' an old reference would write later rows into an array already sent. Arrays
                    ' are reference types, so writing through this local fills the response's own
                    ' array.
                    stCPLData = CPLData.stShortRepCommData
                    With stCPLData(arrIdx)
                        .BranchCode = dtGetNakedShrortMCX.Rows(intRowCnt)("BranchID")
                        .ClientCode = dtGetNakedShrortMCX.Rows(intRowCnt)("ClientCode")
                        ' Optional columns are tested with IndexOf, which returns -1 when a column
                        ' is absent, so tables without them still work. Skipped fields keep their
                        ' defaults.
                        If dtGetNakedShrortMCX.Columns.IndexOf("ClientName") <> -1 Then
                            .ClientName = dtGetNakedShrortMCX.Rows(intRowCnt)("ClientName")
                        End If
                        .ScripCode = dtGetNakedShrortMCX.Rows(intRowCnt)("ScripCode")
                        .SymbolSeries = dtGetNakedShrortMCX.Rows(intRowCnt)("SymbolSeries")

                        If dtGetNakedShrortMCX.Columns.IndexOf("Exchange") <> -1 Then
                            .Exchange = dtGetNakedShrortMCX.Rows(intRowCnt)("Exchange")
                        Else
                            ' Exchange alone is set to an empty string rather than left at its
                            ' default when its column is missing.
                            .Exchange = ""
                        End If

                        ' Required columns are read without checks. A missing column or a DBNull
                        ' value throws, and the Catch then sends an error after any packets
                        ' already delivered.
                        .BODQty = dtGetNakedShrortMCX.Rows(intRowCnt)("BOD")
                        ' Rates and money values go on the wire scaled by 100, so a rate of 123.45
                        ' becomes 12345.
                        .Rate = CDbl(dtGetNakedShrortMCX.Rows(intRowCnt)("Rate")) * 100
                        .BuyQty = dtGetNakedShrortMCX.Rows(intRowCnt)("BuyQty")
                        .BuyAvgRate = CDbl(dtGetNakedShrortMCX.Rows(intRowCnt)("BuyAvgRate")) * 100
                        .BuyValue = CDbl(dtGetNakedShrortMCX.Rows(intRowCnt)("BuyValue")) * 100
                        .SellQty = dtGetNakedShrortMCX.Rows(intRowCnt)("SellQty")
                        .SellAvgRate = CDbl(dtGetNakedShrortMCX.Rows(intRowCnt)("SellAvgRate")) * 100
                        .SellValue = CDbl(dtGetNakedShrortMCX.Rows(intRowCnt)("SellValue")) * 100
                        .LastRate = CDbl(dtGetNakedShrortMCX.Rows(intRowCnt)("LastRate")) * 100
                        .NetQty = dtGetNakedShrortMCX.Rows(intRowCnt)("NetQty")
                        .AllowQty = dtGetNakedShrortMCX.Rows(intRowCnt)("AllowQty")
                        If dtGetNakedShrortMCX.Columns.IndexOf("NetValue") <> -1 Then
                            .LiqValue = CDbl(dtGetNakedShrortMCX.Rows(intRowCnt)("NetValue")) * 100
                        End If
                        If dtGetNakedShrortMCX.Columns.IndexOf("PDE") <> -1 Then
                            .PriceDE = CLng(dtGetNakedShrortMCX.Rows(intRowCnt)("PDE"))
                        End If
                        If dtGetNakedShrortMCX.Columns.IndexOf("GND") <> -1 Then
                            .GeneralDE = CLng(dtGetNakedShrortMCX.Rows(intRowCnt)("GND"))
                        End If
                        If dtGetNakedShrortMCX.Columns.IndexOf("MktLot") <> -1 Then
                            .MktLot = CLng(dtGetNakedShrortMCX.Rows(intRowCnt)("MktLot"))
                        End If

                        If dtGetNakedShrortMCX.Columns.IndexOf("SPANMgn") <> -1 Then
                            ' CLng rounds the scaled value to the nearest whole number, ties to
                            ' even: 1234.567 becomes 123456.7 and then 123457.
                            .SPANMgn = CLng(CDbl(dtGetNakedShrortMCX.Rows(intRowCnt)("SPANMgn")) * 100)
                        End If

                        If dtGetNakedShrortMCX.Columns.IndexOf("ExpMgn") <> -1 Then
                            .ExpMgn = CLng(CDbl(dtGetNakedShrortMCX.Rows(intRowCnt)("ExpMgn")) * 100)
                        End If

                        If dtGetNakedShrortMCX.Columns.IndexOf("TendMgn") <> -1 Then
                            .TenderMGN = CLng(CDbl(dtGetNakedShrortMCX.Rows(intRowCnt)("TendMgn")) * 100)
                        End If
                        If dtGetNakedShrortMCX.Columns.IndexOf("AddMgn") <> -1 Then
                            .ADDMGN = CLng(CDbl(dtGetNakedShrortMCX.Rows(intRowCnt)("AddMgn")) * 100)
                        End If
                        If dtGetNakedShrortMCX.Columns.IndexOf("SpecialMgn") <> -1 Then
                            .SpecialMGN = CLng(CDbl(dtGetNakedShrortMCX.Rows(intRowCnt)("SpecialMgn")) * 100)
                        End If

                        If dtGetNakedShrortMCX.Columns.IndexOf("clientcategory") <> -1 Then
                            .ClientCat = dtGetNakedShrortMCX.Rows(intRowCnt)("clientcategory")
                        End If

                    End With

                    ' True when the row just written filled slot 149, that is, after the 150th,
                    ' 300th, 450th row and so on.
                    If (intRowCnt + 1) Mod 150 = 0 Then
                        ' A packet that also holds the last row is not sent here; the send after
                        ' the loop delivers it with Pktcount 0. Exactly 300 rows therefore give
                        ' packets carrying 1 and then 0, with no trailing empty packet.
                        If intRowCnt = dtGetNakedShrortMCX.Rows.Count - 1 Then

                        Else
                            ' Decremented before sending, so each intermediate packet carries the
                            ' number of packets still to follow.
                            CPLData.Pktcount = CPLData.Pktcount - 1
                            SendData2Clients(CPLData, MessageCodes.MCX_NCDEX_NAKED_SHORT_RESP, SocketID)
                            ' A fresh array keeps rows from the previous packet out of the
                            ' unfilled slots of the next one.
                            ReDim CPLData.stShortRepCommData(149)

                        End If
                    End If
                Next
                ' Zero marks the final packet whatever it holds, including the empty case and a
                ' packet filled to exactly 150 rows.
                CPLData.Pktcount = 0
                SendData2Clients(CPLData, MessageCodes.MCX_NCDEX_NAKED_SHORT_RESP, SocketID)

            Else
                ' Error replies use the request's own message code, while data packets use the
                ' fixed response code MCX_NCDEX_NAKED_SHORT_RESP.
                SendErrorMsg(SocketID, FunResponse.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            ' Msg here is whatever the business call returned, or the message of the empty
            ' response created at the start if the failure came earlier.
            SendErrorMsg(SocketID, FunResponse.Msg, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Applies the same packet scheme to the margin shortfall report: 150 rows per packet, a
    ''' countdown Pktcount and a final packet with 0, all sent under Req_MCX_NCDEX_MGN_SHORTFALL.
    ''' </summary>
    Public Sub ProcessCommMgnShortFallRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim FunResponse As New ClassLibrary.mdlStructure.FuncResponse
        Try

            Dim oPosnReq As New ClientPosnRequest
            oPosnReq = Bytes2Struct(Bytes2Process, oPosnReq.GetType)
            ' Uses the same request structure as the naked short handler but a different business
            ' call.
            FunResponse = g_oBusLogic.GetMgnShortFallData(oPosnReq)

            If FunResponse.bStatus Then
                Dim dtGetCommMgnShortFall As DataTable = FunResponse.oRetObject
                Dim CMgnShData As New stCommMarginShortfall
                Dim stCPLData As stCommMarginShortfallData()
                Dim arrIdx As Integer

                ReDim CMgnShData.stCommMgnShortfallData(149)
                ' Same count rule: 151 rows give Pktcount 2, so the packets carry 1 and then 0.
                CMgnShData.Pktcount = Math.Ceiling(dtGetCommMgnShortFall.Rows.Count / 150)
                For intRowCnt As Integer = 0 To dtGetCommMgnShortFall.Rows.Count - 1
                    arrIdx = intRowCnt Mod 150
                    ' Re-read each row for the same reason as in the naked short loop, since the
                    ' ReDim after a send swaps the array.
                    stCPLData = CMgnShData.stCommMgnShortfallData
                    With stCPLData(arrIdx)
                        .ClientCode = dtGetCommMgnShortFall.Rows(intRowCnt)("ClientCode")
                        .BranchCode = dtGetCommMgnShortFall.Rows(intRowCnt)("BranchID")
                        ' ClientName is the only optional column in this report. Every other
                        ' column must be present, or the row throws.
                        If dtGetCommMgnShortFall.Columns.IndexOf("ClientName") <> -1 Then
                            .ClientName = dtGetCommMgnShortFall.Rows(intRowCnt)("ClientName")
                        End If
                        ' All amounts are scaled by 100. MCX and NCDEX figures stay in separate
                        ' fields, and the totals are taken from the table as given, not summed
                        ' here.
                        .T1LedMCX = CDbl(dtGetCommMgnShortFall.Rows(intRowCnt)("MCXTDAY")) * 100
                        .T1LedNCDEX = CDbl(dtGetCommMgnShortFall.Rows(intRowCnt)("NCDEXTDAY")) * 100
                        .CurrLedMCX = CDbl(dtGetCommMgnShortFall.Rows(intRowCnt)("MCXCL")) * 100
                        .CurrLedNCDEX = CDbl(dtGetCommMgnShortFall.Rows(intRowCnt)("NCDEXCL")) * 100
                        .InitMgnMCX = CDbl(dtGetCommMgnShortFall.Rows(intRowCnt)("SPANMGNMCX")) * 100
                        .InitMgnNCDEX = CDbl(dtGetCommMgnShortFall.Rows(intRowCnt)("SPANMGNNCDEX")) * 100
                        .OthersMgnMCX = CDbl(dtGetCommMgnShortFall.Rows(intRowCnt)("EXPMGNMCX")) * 100
                        .OthersMgnNCDEX = CDbl(dtGetCommMgnShortFall.Rows(intRowCnt)("EXPMGNNCDEX")) * 100
                        .TotalMgn = CDbl(dtGetCommMgnShortFall.Rows(intRowCnt)("TOTALMGN")) * 100
                        .CollMgnMCX = CDbl(dtGetCommMgnShortFall.Rows(intRowCnt)("COLLATERALMCX")) * 100
                        .CollMgnNCDEX = CDbl(dtGetCommMgnShortFall.Rows(intRowCnt)("COLLATERALNCDEX")) * 100
                        .TotColl = CDbl(dtGetCommMgnShortFall.Rows(intRowCnt)("TOTALCOLLATERAL")) * 100

                        .MCXMTM = CDbl(dtGetCommMgnShortFall.Rows(intRowCnt)("MCXMTM")) * 100
                        .NCDEXMTM = CDbl(dtGetCommMgnShortFall.Rows(intRowCnt)("NCDEXMTM")) * 100
                        .TotMTM = CDbl(dtGetCommMgnShortFall.Rows(intRowCnt)("TOTALMTM")) * 100
                        .MgnShortfallMCX = CDbl(dtGetCommMgnShortFall.Rows(intRowCnt)("MGNSHORTFALLMCX")) * 100
                        .MgnShortfallNCDEX = CDbl(dtGetCommMgnShortFall.Rows(intRowCnt)("MGNSHORTFALLNCDEX")) * 100
                    End With

                    ' Same full-packet test as the naked short loop. A batch that ends on the last
                    ' row is left for the send after the loop.
                    If (intRowCnt + 1) Mod 150 = 0 Then
                        If intRowCnt = dtGetCommMgnShortFall.Rows.Count - 1 Then

                        Else
                            CMgnShData.Pktcount = CMgnShData.Pktcount - 1
                            SendData2Clients(CMgnShData, MessageCodes.Req_MCX_NCDEX_MGN_SHORTFALL, SocketID)
                            ReDim CMgnShData.stCommMgnShortfallData(149)
                        End If
                    End If
                Next
                ' Final packet, always sent with Pktcount 0, even when no rows were returned.
                CMgnShData.Pktcount = 0
                SendData2Clients(CMgnShData, MessageCodes.Req_MCX_NCDEX_MGN_SHORTFALL, SocketID)
            Else
                ' The business layer's own message is passed back when it reports failure.
                SendErrorMsg(SocketID, FunResponse.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            ' FunResponse was created at the start, so Msg is readable here even when the
            ' exception came from Bytes2Struct.
            SendErrorMsg(SocketID, FunResponse.Msg, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the client-wise position limit report in packets of 100 rows. Unlike the two handlers
    ''' above, its Catch sends a fixed text instead of FunResponse.Msg.
    ''' </summary>
    Public Sub ProcessPositionLimitClientWiseRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        ' Not created up front, so the Catch path does not read it and sends its own message
        ' instead.
        Dim FunResponse As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim oPosnReq As New ClientPosnRequest
            oPosnReq = Bytes2Struct(Bytes2Process, oPosnReq.GetType)
            FunResponse = g_oBusLogic.GetClientWisePositionLimit(oPosnReq)
            If FunResponse.bStatus Then


                Dim dtClientWisePositionLimitData As New DataTable
                dtClientWisePositionLimitData = FunResponse.oRetObject
                Dim ClientPosnLimitData As New mdlStructMCX.stCommodityPositionLimitDataResponse
                Dim stPosnLimitData As mdlStructMCX.stCommodityPositionLimitData()

                Dim arrIdx As Integer
                ' 100 slots per packet here, against 150 in the commodity reports.
                ReDim ClientPosnLimitData.stPosnLimitData(99)
                ' 250 rows give Pktcount 3, and the packets carry 2, 1 and 0.
                ClientPosnLimitData.Pktcount = Math.Ceiling(dtClientWisePositionLimitData.Rows.Count / 100)
                For intRowCnt As Integer = 0 To dtClientWisePositionLimitData.Rows.Count - 1
                    arrIdx = intRowCnt Mod 100
                    stPosnLimitData = ClientPosnLimitData.stPosnLimitData
                    With stPosnLimitData(arrIdx)

                        ' Text columns are trimmed. ToString turns a DBNull into an empty string
                        ' first, so these three assignments do not fail on null values.
                        .Exch = dtClientWisePositionLimitData.Rows(intRowCnt)("Exch").ToString.Trim
                        .ClientCode = dtClientWisePositionLimitData.Rows(intRowCnt)("ClientCode").ToString.Trim
                        .ScripName = dtClientWisePositionLimitData.Rows(intRowCnt)("ScripName").ToString.Trim
                        ' Expiry is passed through D2N rather than assigned directly.
                        .Expiry = D2N(dtClientWisePositionLimitData.Rows(intRowCnt)("Expiry"))

                        ' The table's NetPosnQty feeds LongQty, and Percentage feeds LongQtyPerC.
                        ' Quantities and percentages are scaled by 100 like the money fields, so
                        ' 12.5 percent becomes 1250.
                        .LongQty = CDbl(dtClientWisePositionLimitData.Rows(intRowCnt)("NetPosnQty")) * 100
                        .QtyAllowed = CDbl(dtClientWisePositionLimitData.Rows(intRowCnt)("QtyAllowed")) * 100
                        .LongQtyPerC = CDbl(dtClientWisePositionLimitData.Rows(intRowCnt)("Percentage")) * 100
                        .OpenInterest = CDbl(dtClientWisePositionLimitData.Rows(intRowCnt)("OpenInterest")) * 100

                        ' Open-interest percentage and allowance are optional; an absent column
                        ' leaves the field at the default from the ReDim.
                        If dtClientWisePositionLimitData.Columns.IndexOf("OpenInterestPerc") <> -1 Then
                            .OpenInterestPerc = CDbl(dtClientWisePositionLimitData.Rows(intRowCnt)("OpenInterestPerc")) * 100
                        End If

                        If dtClientWisePositionLimitData.Columns.IndexOf("OIAllowed") <> -1 Then
                            .OIAllowed = CDbl(dtClientWisePositionLimitData.Rows(intRowCnt)("OIAllowed")) * 100
                        End If
                    End With

                    ' The 100-slot version of the full-packet test, with the same last-row
                    ' exception.
                    If (intRowCnt + 1) Mod 100 = 0 Then
                        If intRowCnt = dtClientWisePositionLimitData.Rows.Count - 1 Then
                        Else
                            ClientPosnLimitData.Pktcount = ClientPosnLimitData.Pktcount - 1
                            SendData2Clients(ClientPosnLimitData, MessageCodes.Req_MCXNCDEX_CLNPOSNLIMIT, SocketID)
                            ReDim ClientPosnLimitData.stPosnLimitData(99)
                        End If
                    End If
                Next
                ' Zero marks the end of the client-wise stream.
                ClientPosnLimitData.Pktcount = 0
                SendData2Clients(ClientPosnLimitData, MessageCodes.Req_MCXNCDEX_CLNPOSNLIMIT, SocketID)
            Else
                SendErrorMsg(SocketID, FunResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' A fixed message is used because FunResponse may never have been assigned when the
            ' exception occurred.
            SendErrorMsg(SocketID, "Unable to Process Position Limit Client Wise Data Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Contract-wise limits reuse the client-wise response structure and packet scheme. They fill
    ''' long, short and net fields and leave Expiry unset.
    ''' </summary>
    Public Sub ProcessPositionLimitContractWiseRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim FunResponse As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim oPosnReq As New ClientPosnRequest
            oPosnReq = Bytes2Struct(Bytes2Process, oPosnReq.GetType)
            ' Same request structure, different business call; the reply code is
            ' Req_MCXNCDEX_CONTRACTPOSNLIMIT.
            FunResponse = g_oBusLogic.GetContractWisePositionLimit(oPosnReq)
            If FunResponse.bStatus Then


                Dim dtContractWisePositionLimitData As New DataTable
                dtContractWisePositionLimitData = FunResponse.oRetObject
                Dim ContractPosnLimitDataResponse As New mdlStructMCX.stCommodityPositionLimitDataResponse
                Dim stPosnLimitData As mdlStructMCX.stCommodityPositionLimitData()

                Dim arrIdx As Integer
                ReDim ContractPosnLimitDataResponse.stPosnLimitData(99)
                ' Same Ceiling count over 100-row packets as the client-wise handler.
                ContractPosnLimitDataResponse.Pktcount = Math.Ceiling(dtContractWisePositionLimitData.Rows.Count / 100)
                For intRowCnt As Integer = 0 To dtContractWisePositionLimitData.Rows.Count - 1
                    arrIdx = intRowCnt Mod 100
                    stPosnLimitData = ContractPosnLimitDataResponse.stPosnLimitData
                    With stPosnLimitData(arrIdx)

                        .Exch = dtContractWisePositionLimitData.Rows(intRowCnt)("Exch").ToString.Trim
                        .ClientCode = dtContractWisePositionLimitData.Rows(intRowCnt)("ClientCode").ToString.Trim
                        ' In this report, ScripName is filled from the ScripCodeNse column.
                        .ScripName = dtContractWisePositionLimitData.Rows(intRowCnt)("ScripCodeNse").ToString.Trim

                        ' Long and short sides each require a quantity and a percentage column.
                        ' Their matching Avail fields are optional.
                        .LongQty = CDbl(dtContractWisePositionLimitData.Rows(intRowCnt)("LongQty")) * 100
                        .LongQtyPerC = CDbl(dtContractWisePositionLimitData.Rows(intRowCnt)("LongQtyPerC")) * 100
                        If dtContractWisePositionLimitData.Columns.IndexOf("LongAvail") <> -1 Then
                            .LongAvail = CDbl(dtContractWisePositionLimitData.Rows(intRowCnt)("LongAvail")) * 100
                        End If
                        .ShortQty = CDbl(dtContractWisePositionLimitData.Rows(intRowCnt)("ShortQty")) * 100
                        .ShortQtyPerC = CDbl(dtContractWisePositionLimitData.Rows(intRowCnt)("ShortQtyPerC")) * 100
                        If dtContractWisePositionLimitData.Columns.IndexOf("ShortAvail") <> -1 Then
                            .ShortAvail = CDbl(dtContractWisePositionLimitData.Rows(intRowCnt)("ShortAvail")) * 100
                        End If
                        ' All three net fields are optional and each is checked on its own, so a
                        ' table may supply any subset of them.
                        If dtContractWisePositionLimitData.Columns.IndexOf("NetQty") <> -1 Then
                            .NetQty = CDbl(dtContractWisePositionLimitData.Rows(intRowCnt)("NetQty")) * 100
                        End If
                        If dtContractWisePositionLimitData.Columns.IndexOf("NetQtyPerc") <> -1 Then
                            .NetQtyPerc = CDbl(dtContractWisePositionLimitData.Rows(intRowCnt)("NetQtyPerc")) * 100
                        End If
                        If dtContractWisePositionLimitData.Columns.IndexOf("NetAvail") <> -1 Then
                            .NetAvail = CDbl(dtContractWisePositionLimitData.Rows(intRowCnt)("NetAvail")) * 100
                        End If
                        .QtyAllowed = CDbl(dtContractWisePositionLimitData.Rows(intRowCnt)("QtyAllowed")) * 100
                        .OpenInterest = CDbl(dtContractWisePositionLimitData.Rows(intRowCnt)("OpenInterest")) * 100

                        ' Long and short open interest and the OI allowance are optional, while
                        ' OpenInterest itself is required.
                        If dtContractWisePositionLimitData.Columns.IndexOf("LongOI") <> -1 Then
                            .LongOI = CDbl(dtContractWisePositionLimitData.Rows(intRowCnt)("LongOI")) * 100
                        End If
                        If dtContractWisePositionLimitData.Columns.IndexOf("ShortOI") <> -1 Then
                            .ShortOI = CDbl(dtContractWisePositionLimitData.Rows(intRowCnt)("ShortOI")) * 100
                        End If
                        If dtContractWisePositionLimitData.Columns.IndexOf("OIAllowed") <> -1 Then
                            .OIAllowed = CDbl(dtContractWisePositionLimitData.Rows(intRowCnt)("OIAllowed")) * 100
                        End If
                    End With
                    ' Full-packet test for 100 slots. Sending is deferred when the packet ends on
                    ' the last row.
                    If (intRowCnt + 1) Mod 100 = 0 Then
                        If intRowCnt = dtContractWisePositionLimitData.Rows.Count - 1 Then
                        Else
                            ContractPosnLimitDataResponse.Pktcount = ContractPosnLimitDataResponse.Pktcount - 1
                            SendData2Clients(ContractPosnLimitDataResponse, MessageCodes.Req_MCXNCDEX_CONTRACTPOSNLIMIT, SocketID)
                            ReDim ContractPosnLimitDataResponse.stPosnLimitData(99)
                        End If
                    End If
                Next
                ' Final packet with Pktcount 0, holding the remaining rows or none.
                ContractPosnLimitDataResponse.Pktcount = 0
                SendData2Clients(ContractPosnLimitDataResponse, MessageCodes.Req_MCXNCDEX_CONTRACTPOSNLIMIT, SocketID)
            Else
                SendErrorMsg(SocketID, FunResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' A fixed message here too, matching the client-wise handler's failure path.
            SendErrorMsg(SocketID, "Unable to Process Position Limit Contract Wise Data Request", MsgCd)
        End Try
    End Sub

End Module
