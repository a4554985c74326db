' Serves report requests by decoding a request byte buffer into a ClientPosnRequest, asking
' g_oBusLogic for a DataTable and streaming its rows back to the requesting socket in fixed-size
' pages. Each method writes a row into the slot at its row index modulo the page size. When a page
' fills and more rows remain, the method sends it and allocates a new array, so a short final page
' has default slots and not leftovers from the page before. Pktcount counts down so the client can
' spot the last packet, which is sent after the loop. A failed business call or any exception is
' reported through SendErrorMsg with the request's message code.
Imports System.Data.SqlClient
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports ClientServer.mdlCommon
Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeStructures.mdlStructMCX

Partial Public Module mdlReq_MoreReports

    ''' <summary>
    ''' Sends BSE group-wise cash quantity rows in pages of 200 under the fixed code
    ''' CAPITALISED_B_RATE; MsgCd is used only for error replies.
    ''' </summary>
    Public Sub ProcessBSEGroupWiseCashQtyDetailsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)

        Dim BSECashGrpWiseQty As New FuncResponse
        Dim BSEGroupWiseCashQtyDetails As DataTable
        Dim oClientPosnRequest As New ClientPosnRequest
        Dim oScripQtyData As stScripWiseQtyData()
        Dim oScripQtyResponse As stScripWiseQtyResponse
        Dim iCount As Integer
        Dim lMaxPkts As Integer
        Dim iBand As Integer
        Try

            ' Bytes2Struct maps the raw request bytes onto a ClientPosnRequest, so the buffer must
            ' match that structure's layout.
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType())

            BSECashGrpWiseQty = g_oBusLogic.GetBSEGroupWiseCashQtyDetails(oClientPosnRequest)

            ' The DataTable is read only when the business call reports success; otherwise its
            ' message goes back to the client as an error.
            If BSECashGrpWiseQty.bStatus = True Then
                BSEGroupWiseCashQtyDetails = CType(BSECashGrpWiseQty.oRetObject, DataTable)

                oScripQtyResponse = New stScripWiseQtyResponse

                ' Number of pages needed, e.g. 450 rows / 200 = 2.25, which rounds up to 3.
                lMaxPkts = Math.Ceiling(BSEGroupWiseCashQtyDetails.Rows.Count / 200)

                oScripQtyResponse.stScripData = New stScripWiseQtyData(200 - 1) {}
                For iCount = 0 To BSEGroupWiseCashQtyDetails.Rows.Count - 1
                    ' Row 0 goes to slot 0 and row 200 to slot 0 of the next page, so iBand is the
                    ' position within the current page.
                    iBand = iCount Mod 200
                    With oScripQtyResponse.stScripData(iBand)
                        ' CType of a DBNull to String throws, so a null in any of these text
                        ' columns ends in the Catch block, possibly after earlier pages were
                        ' already sent.
                        .ClientCode = CType(BSEGroupWiseCashQtyDetails.Rows(iCount).Item("ClientCode"), String).Trim
                        .BranchCode = CType(BSEGroupWiseCashQtyDetails.Rows(iCount).Item("BranchID"), String).Trim
                        .BSEScripCode = CType(BSEGroupWiseCashQtyDetails.Rows(iCount).Item("ScripCode"), String).Trim
                        .SymbolSeries = CType(BSEGroupWiseCashQtyDetails.Rows(iCount).Item("SymbolSeries"), String).Trim
                        .BOD = CType(BSEGroupWiseCashQtyDetails.Rows(iCount).Item("BOD"), Long)
                        ' Prices go out as whole hundredths: 123.456 * 100 = 12345.6, and CLng
                        ' rounds that to 12346 (exact halves round to the nearest even number).
                        .Rate = CLng(CType(BSEGroupWiseCashQtyDetails.Rows(iCount).Item("Rate"), Double) * 100)
                        .BuyQty = CType(BSEGroupWiseCashQtyDetails.Rows(iCount).Item("BuyQty"), Long)
                        .BuyPrice = CLng(CType(BSEGroupWiseCashQtyDetails.Rows(iCount).Item("BuyAvgPrice"), Double) * 100)
                        .SellQty = CType(BSEGroupWiseCashQtyDetails.Rows(iCount).Item("SellQty"), Long)
                        .SellPrice = CLng(CType(BSEGroupWiseCashQtyDetails.Rows(iCount).Item("SellAvgPrice"), Double) * 100)
                        .LastRate = CLng(CType(BSEGroupWiseCashQtyDetails.Rows(iCount).Item("LastRate"), Double) * 100)
                        .NetQty = CType(BSEGroupWiseCashQtyDetails.Rows(iCount).Item("NetQty"), Long)
                    End With
                    ' True after every 200th row, when the current page is full.
                    If (((iCount + 1) Mod 200) = 0) Then
                        ' A full page that holds the last row is left for the send after the loop;
                        ' without this check, exactly 400 rows would send the second page twice.
                        If (iCount <> BSEGroupWiseCashQtyDetails.Rows.Count - 1) Then
                            ' Pktcount is set to the number of packets still to come after this
                            ' one.
                            lMaxPkts -= 1
                            oScripQtyResponse.Pktcount = lMaxPkts
                            SendData2Clients(oScripQtyResponse, MessageCodes.CAPITALISED_B_RATE, SocketID)
                            ' A fresh array keeps this page's rows out of the trailing slots of a
                            ' shorter later page.
                            oScripQtyResponse.stScripData = New stScripWiseQtyData(200 - 1) {}
                        End If
                    End If
                Next

                ' Trace for 450 rows: the loop sends Pktcount 2 and 1, and this final send carries
                ' 0 with 50 filled slots. With no rows, lMaxPkts starts at 0, so this sends a
                ' single empty page with Pktcount -1.
                lMaxPkts -= 1
                oScripQtyResponse.Pktcount = lMaxPkts
                SendData2Clients(oScripQtyResponse, MessageCodes.CAPITALISED_B_RATE, SocketID)
            Else
                SendErrorMsg(SocketID, BSECashGrpWiseQty.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Reports whatever Msg the response holds at this point: the initial empty
            ' FuncResponse if the business call itself threw, or the returned one if a later step
            ' failed.
            SendErrorMsg(SocketID, BSECashGrpWiseQty.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends branch-wise ledger balance history in pages of 200. Segment picks both the data the
    ''' business layer returns and the message code each page goes out with.
    ''' </summary>
    Public Sub ProcessBrWiseledBalHistoryRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Segment As String, ByVal Msgcd As MessageCodes)
        Dim oBrwiseFunRes As FuncResponse
        Dim odt As DataTable
        Dim oClientPosnRequest As New ClientPosnRequest
        Dim oData() As stClLedBalHistoryData
        Dim oLedBalresponse As stClLedBalHistoryResponse
        Dim iCount As Integer
        Dim lMaxPkts As Integer
        Dim iBand As Integer

        Try
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType())
            ' The trimmed segment is copied into the request so the business layer can select that
            ' segment's balances.
            oClientPosnRequest.Segment = Segment.Trim

            oBrwiseFunRes = g_oBusLogic.GetBranchWiseledBalHistoryData(oClientPosnRequest)
            If oBrwiseFunRes.bStatus = True Then
                odt = New DataTable
                odt = CType(oBrwiseFunRes.oRetObject, DataTable)
                oLedBalresponse = New stClLedBalHistoryResponse

                oLedBalresponse.stLedBalData = New stClLedBalHistoryData(200 - 1) {}

                lMaxPkts = Math.Ceiling(odt.Rows.Count / 200)
                ' Pktcount starts at the total page count and is lowered before each page sent
                ' inside the loop.
                oLedBalresponse.Pktcount = lMaxPkts

                For iCount = 0 To odt.Rows.Count - 1
                    iBand = iCount Mod 200
                    With oLedBalresponse.stLedBalData(iBand)
                        .BranchCode = odt.Rows(iCount).Item("BranchCode").ToString.Trim

                        ' Each balance column is optional. A column the DataTable lacks leaves
                        ' that field at its default, so one loop serves every segment's column
                        ' set.
                        If (odt.Columns.IndexOf("CashLedBal") <> -1) Then
                            .CashLedBal = CType(odt.Rows(iCount).Item("CashLedBal"), Double) * 100
                        End If

                        If (odt.Columns.IndexOf("FNOLedBal") <> -1) Then
                            .FNOLedBal = CType(odt.Rows(iCount).Item("FNOLedBal"), Double) * 100
                        End If
                        If (odt.Columns.IndexOf("Collateral") <> -1) Then
                            .CollateralLedBal = CType(odt.Rows(iCount).Item("Collateral"), Double) * 100
                        End If
                        If (odt.Columns.IndexOf("TotalLedBal") <> -1) Then
                            .TotalLedBal = CType(odt.Rows(iCount).Item("TotalLedBal"), Double) * 100
                        End If
                        If (odt.Columns.IndexOf("CurrencyLedBal") <> -1) Then
                            .CurrencyLedBal = CType(odt.Rows(iCount).Item("CurrencyLedBal"), Double) * 100
                        End If
                        If (odt.Columns.IndexOf("MCXCurrLedBal") <> -1) Then
                            .MCXCurrLedBal = CType(odt.Rows(iCount).Item("MCXCurrLedBal"), Double) * 100
                        End If
                        If (odt.Columns.IndexOf("MCXLedBal") <> -1) Then
                            .MCXLedBal = CType(odt.Rows(iCount).Item("MCXLedBal"), Double) * 100
                        End If
                        If (odt.Columns.IndexOf("NCDEXLedBal") <> -1) Then
                            .NCDEXLedBal = CType(odt.Rows(iCount).Item("NCDEXLedBal"), Double) * 100
                        End If
                    End With

                    ' Same page-boundary rule as the cash quantity report: send a full page only
                    ' when rows remain after it.
                    If (((iCount + 1) Mod 200) = 0) Then
                        If (iCount <> odt.Rows.Count - 1) Then
                            ' For 450 rows, Pktcount goes 3 → 2 before the first send and 2 → 1
                            ' before the second.
                            oLedBalresponse.Pktcount -= 1

                            ' Segments are matched exactly after trimming and with case. A segment
                            ' outside these five sends no page at all, here or after the loop, and
                            ' raises no error.
                            If Segment.Trim = "EQ" Then
                                SendData2Clients(oLedBalresponse, MessageCodes.BRANCHWISE_LEDBAL_DTL, SocketID)
                            ElseIf Segment.Trim = "NSECurr" Then
                                SendData2Clients(oLedBalresponse, MessageCodes.BRANCH_LED_BALANCE_NSECURR, SocketID)
                            ElseIf Segment.Trim = "MCXCurr" Then
                                SendData2Clients(oLedBalresponse, MessageCodes.BRANCH_LED_BALANCE_MCXCURR, SocketID)
                            ElseIf Segment.Trim = "MCX" Then
                                SendData2Clients(oLedBalresponse, MessageCodes.BRANCH_LED_BALANCE_MCX, SocketID)
                            ElseIf Segment.Trim = "NCDEX" Then
                                SendData2Clients(oLedBalresponse, MessageCodes.BRANCH_LED_BALANCE_NCDEX, SocketID)
                            End If

                            ' A fresh array stops a shorter final page from carrying rows of this
                            ' page.
                            oLedBalresponse.stLedBalData = New stClLedBalHistoryData(200 - 1) {}
                        End If
                    End If
                Next

                ' The last page is marked with 0 directly rather than by a further decrement, so
                ' an empty result still sends one empty page with 0.
                oLedBalresponse.Pktcount = 0

                If Segment.Trim = "EQ" Then
                    SendData2Clients(oLedBalresponse, MessageCodes.BRANCHWISE_LEDBAL_DTL, SocketID)
                ElseIf Segment.Trim = "NSECurr" Then
                    SendData2Clients(oLedBalresponse, MessageCodes.BRANCH_LED_BALANCE_NSECURR, SocketID)
                ElseIf Segment.Trim = "MCXCurr" Then
                    SendData2Clients(oLedBalresponse, MessageCodes.BRANCH_LED_BALANCE_MCXCURR, SocketID)
                ElseIf Segment.Trim = "MCX" Then
                    SendData2Clients(oLedBalresponse, MessageCodes.BRANCH_LED_BALANCE_MCX, SocketID)
                ElseIf Segment.Trim = "NCDEX" Then
                    SendData2Clients(oLedBalresponse, MessageCodes.BRANCH_LED_BALANCE_NCDEX, SocketID)
                End If

            Else
                SendErrorMsg(SocketID, oBrwiseFunRes.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            ' Any page already sent stays sent, so the client can get data followed by this error.
            SendErrorMsg(SocketID, "Unable to Process Request for Branch Wise Ledger Balance History  ", Msgcd)
        End Try

    End Sub

    ''' <summary>
    ''' Sends Total Securities report rows in pages of 150 under TOTAL_SECURITIES.
    ''' </summary>
    Public Sub ProcessTotalSecuritiesNewRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim oTotalsecuritesnewFunRes As FuncResponse
        Dim odt As DataTable
        Dim oClientPosnRequest As New ClientPosnRequest
        Dim oData() As stTotalsecurites
        Dim oTotalsecresponse As stTotalsecuritesResponse
        Dim iCount As Integer
        Dim lMaxPkts As Integer
        Dim iBand As Integer

        Try
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType())

            oTotalsecuritesnewFunRes = g_oBusLogic.TotalSecuritiesNewReportdetails(oClientPosnRequest)
            If oTotalsecuritesnewFunRes.bStatus = True Then
                odt = New DataTable
                odt = CType(oTotalsecuritesnewFunRes.oRetObject, DataTable)
                oTotalsecresponse = New stTotalsecuritesResponse

                ' Total page count, e.g. 450 rows / 150 = 3.
                lMaxPkts = Math.Ceiling(odt.Rows.Count / 150)

                oTotalsecresponse.stTotalsecuritesData = New stTotalsecurites(150 - 1) {}

                For iCount = 0 To odt.Rows.Count - 1
                    iBand = iCount Mod 150
                    With oTotalsecresponse.stTotalsecuritesData(iBand)
                        ' TerminalID, ExpiryDt and StrikePrice are converted without scaling. Most
                        ' of the other numeric columns below, NetQty included, are multiplied by
                        ' 100.
                        .TerminalID = CType(odt.Rows(iCount).Item("TerminalID"), Long)
                        ' Instrument is the only optional column here and falls back to an empty
                        ' string. A missing required column makes Item throw into the Catch block.
                        If (odt.Columns.IndexOf("Instrument") <> -1) Then
                            .Instrument = odt.Rows(iCount).Item("Instrument").ToString.Trim
                        Else
                            .Instrument = ""
                        End If
                        .ExpiryDt = CType(odt.Rows(iCount).Item("ExpiryDt"), Long)
                        ' ToString turns a DBNull into an empty string, so nulls in these text
                        ' columns do not throw.
                        .Symbol = odt.Rows(iCount).Item("Symbol").ToString.Trim
                        .OptionType = odt.Rows(iCount).Item("OptionType").ToString.Trim
                        .StrikePrice = CType(odt.Rows(iCount).Item("StrikePrice"), Long)
                        .TradedBuyValue = CType(odt.Rows(iCount).Item("TradedBuyValue"), Double) * 100
                        .TradedSellValue = CType(odt.Rows(iCount).Item("TradedSellValue"), Double) * 100
                        .NetQty = CType(odt.Rows(iCount).Item("NetQty"), Double) * 100
                        .M2M = CType(odt.Rows(iCount).Item("M2M"), Double) * 100
                        .STT = CType(odt.Rows(iCount).Item("STT"), Double) * 100
                        .NPL = CType(odt.Rows(iCount).Item("NPL"), Double) * 100
                        .TerminalAlias = odt.Rows(iCount).Item("TerminalAlias").ToString.Trim
                        .CONS = CType(odt.Rows(iCount).Item("Constant"), Double) * 100
                        .Exchange = odt.Rows(iCount).Item("Exchange").ToString.Trim
                        .BranchCode = odt.Rows(iCount).Item("Branchcode").ToString.Trim
                        .ABSM2M = CType(odt.Rows(iCount).Item("ABSM2M"), Double) * 100
                        .STT123 = CType(odt.Rows(iCount).Item("STT123"), Double) * 100
                        .DealerCode = odt.Rows(iCount).Item("DealerCode").ToString.Trim
                        .OpenBuyValue = CType(odt.Rows(iCount).Item("OpenBuyValue"), Double) * 100
                        .OpenSellValue = CType(odt.Rows(iCount).Item("OpenSellValue"), Double) * 100
                        .RegionCode = odt.Rows(iCount).Item("RegionCode").ToString.Trim
                        .TradedSell = CType(odt.Rows(iCount).Item("TradedSell"), Double) * 100
                        .M2MPremium = CType(odt.Rows(iCount).Item("M2MPremium"), Double) * 100
                        .TOT = CType(odt.Rows(iCount).Item("Total"), Double) * 100
                    End With
                    ' Here Pktcount is set from lMaxPkts before the decrement. For 450 rows the
                    ' packets carry 3, 2 and then 0; for 300 rows they carry 2 and then 0.
                    If (((iCount + 1) Mod 150) = 0) Then
                        If (iCount <> odt.Rows.Count - 1) Then
                            oTotalsecresponse.PktCount = lMaxPkts
                            SendData2Clients(oTotalsecresponse, MessageCodes.TOTAL_SECURITIES, SocketID)
                            ' The new array keeps the final, shorter page from repeating rows of
                            ' the page just sent.
                            oTotalsecresponse.stTotalsecuritesData = New stTotalsecurites(150 - 1) {}
                            lMaxPkts -= 1
                        End If
                    End If
                Next

                ' The final page gets 0 for any non-empty result. With no rows, lMaxPkts goes from
                ' 0 to -1 and one empty page is sent with that value.
                lMaxPkts -= 1
                oTotalsecresponse.PktCount = lMaxPkts
                SendData2Clients(oTotalsecresponse, MessageCodes.TOTAL_SECURITIES, SocketID)

            Else
                SendErrorMsg(SocketID, oTotalsecuritesnewFunRes.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            ' Pages sent before the failure are not taken back.
            SendErrorMsg(SocketID, "Unable to Process Request for Total Securities New Reportdetails ", Msgcd)
        End Try

    End Sub

    ''' <summary>
    ''' Sends client-wise currency position limit rows in pages of 100 under
    ''' CURRENCY_POSN_LIMIT_GET_PREVDATA.
    ''' </summary>
    Public Sub ProcessCurrClientWisePosnLimitRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)

        Dim oFuncReponse As FuncResponse
        Dim odt As DataTable
        Dim oClientPosnRequest As New ClientPosnRequest
        Dim stData() As stCommodityPositionLimitData
        Dim stResponse As stCommodityPositionLimitDataResponse
        Dim iCount As Integer
        Dim lMaxPkts As Integer
        Dim iBand As Integer

        Try
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType())

            oFuncReponse = g_oBusLogic.CurrGetClientWisePositionLimit(oClientPosnRequest)
            If oFuncReponse.bStatus = True Then
                odt = New DataTable
                odt = CType(oFuncReponse.oRetObject, DataTable)
                stResponse = New stCommodityPositionLimitDataResponse

                stResponse.stPosnLimitData = New stCommodityPositionLimitData(100 - 1) {}

                lMaxPkts = Math.Ceiling(odt.Rows.Count / 100)
                ' Pktcount counts down from the page count. For 250 rows the loop sends 2 and then
                ' 1, and the final send carries 0.
                stResponse.Pktcount = lMaxPkts
                For iCount = 0 To odt.Rows.Count - 1
                    iBand = iCount Mod 100
                    With stResponse.stPosnLimitData(iBand)

                        .Exch = odt.Rows(iCount).Item("Exch").ToString.Trim

                        .ClientCode = odt.Rows(iCount).Item("ClientCode").ToString.Trim
                        .ScripName = odt.Rows(iCount).Item("ScripName").ToString.Trim
                        ' NetPosnQty fills LongQty and Percentage fills LongQtyPerC, each scaled
                        ' by 100 (12.5% becomes 1250).
                        .LongQty = CType(odt.Rows(iCount).Item("NetPosnQty"), Double) * 100
                        .QtyAllowed = CType(odt.Rows(iCount).Item("QtyAllowed"), Double) * 100
                        .LongQtyPerC = CType(odt.Rows(iCount).Item("Percentage"), Double) * 100
                        .OpenInterest = CType(odt.Rows(iCount).Item("OpenInterest"), Double) * 100

                        ' OpenInterestPerc is optional; without the column the field keeps its
                        ' default.
                        If (odt.Columns.IndexOf("OpenInterestPerc") <> -1) Then
                            .OpenInterestPerc = CType(odt.Rows(iCount).Item("OpenInterestPerc"), Double) * 100
                        End If
                    End With
                    ' A full page is sent here only if more rows follow; a full last page is left
                    ' to the send after the loop.
                    If (((iCount + 1) Mod 100) = 0) Then
                        If (iCount <> odt.Rows.Count - 1) Then
                            stResponse.Pktcount -= 1

                            SendData2Clients(stResponse, MessageCodes.CURRENCY_POSN_LIMIT_GET_PREVDATA, SocketID)
                            ' Fresh array per page so unused slots of the last page stay at their
                            ' defaults.
                            stResponse.stPosnLimitData = New stCommodityPositionLimitData(100 - 1) {}
                        End If
                    End If
                Next
                ' The final page is always marked 0, even when the result has no rows.
                stResponse.Pktcount = 0
                SendData2Clients(stResponse, MessageCodes.CURRENCY_POSN_LIMIT_GET_PREVDATA, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncReponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Position Limit Client Wise Data Request", MsgCd)
        End Try

    End Sub
    ''' <summary>
    ''' Sends member-wise currency position limit rows in pages of 100 under
    ''' CURRENCY_MEMBER_POSTLIMIT_PREVDATA. Paging and Pktcount behave as in the client-wise method.
    ''' </summary>
    Public Sub ProcessCurrMemberWisePosnLimitRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)

        Dim oFuncReponse As FuncResponse
        Dim odt As DataTable
        Dim oClientPosnRequest As New ClientPosnRequest
        Dim stData() As stCommodityPositionLimitData
        Dim stResponse As stCommodityPositionLimitDataResponse
        Dim iCount As Integer
        Dim lMaxPkts As Integer
        Dim iBand As Integer

        Try
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType())

            oFuncReponse = g_oBusLogic.CurrGetTMemberWisePositionLimit(oClientPosnRequest)
            If oFuncReponse.bStatus = True Then
                odt = New DataTable
                odt = CType(oFuncReponse.oRetObject, DataTable)
                stResponse = New stCommodityPositionLimitDataResponse

                stResponse.stPosnLimitData = New stCommodityPositionLimitData(100 - 1) {}

                lMaxPkts = Math.Ceiling(odt.Rows.Count / 100)
                stResponse.Pktcount = lMaxPkts
                For iCount = 0 To odt.Rows.Count - 1

                    iBand = iCount Mod 100
                    With stResponse.stPosnLimitData(iBand)
                        ' Unlike the client-wise method, these text values are not trimmed. A
                        ' DBNull here throws instead of becoming an empty string.
                        .ClientCode = CType(odt.Rows(iCount).Item("ClientCode"), String)
                        .Exch = CType(odt.Rows(iCount).Item("Exch"), String)
                        .ScripName = CType(odt.Rows(iCount).Item("ScripName"), String)
                        .LongQty = CType(odt.Rows(iCount).Item("NetPosnQty"), Double) * 100
                        .LongQtyPerC = CType(odt.Rows(iCount).Item("Percentage"), Double) * 100
                        .QtyAllowed = CType(odt.Rows(iCount).Item("QtyAllowed"), Double) * 100
                        .OpenInterest = CType(odt.Rows(iCount).Item("OpenInterest"), Double) * 100

                        If (odt.Columns.IndexOf("OpenInterestPerc") <> -1) Then
                            .OpenInterestPerc = CType(odt.Rows(iCount).Item("OpenInterestPerc"), Double) * 100
                        End If
                    End With
                    ' Sends the full page only when rows remain, so exactly 200 rows give one page
                    ' with Pktcount 1 and a final one with 0.
                    If (((iCount + 1) Mod 100) = 0) Then
                        If (iCount <> odt.Rows.Count - 1) Then
                            stResponse.Pktcount -= 1
                            SendData2Clients(stResponse, MessageCodes.CURRENCY_MEMBER_POSTLIMIT_PREVDATA, SocketID)
                            stResponse.stPosnLimitData = New stCommodityPositionLimitData(100 - 1) {}
                        End If
                    End If
                Next
                ' The last packet always carries 0, including the single empty page sent for an
                ' empty result.
                stResponse.Pktcount = 0
                SendData2Clients(stResponse, MessageCodes.CURRENCY_MEMBER_POSTLIMIT_PREVDATA, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncReponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Member Wise Position Limit Data Request", MsgCd)
        End Try

    End Sub

End Module
