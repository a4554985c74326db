' Routes Globe report requests received on a client socket to one handler per report and streams
' each report back to that socket. The dispatcher switches on the message code; each handler
' decodes the request bytes with Bytes2Struct, asks the shared g_oBusLogic object for a DataTable,
' and copies its rows into a fixed-size array inside a response structure. The array is sent in
' packets whose count field tells the client how many packets still follow, ending with a packet
' whose count is 0. Most handlers share that scheme; the stress point, user-id turnover and
' max-margin handlers set the count before decrementing it, and the client-wise scrip-wise
' portfolio handler uses a completion flag and a record count instead. A failed business call or
' an exception is reported back on the same socket with the request's message code.
Imports xHawkEyeStructures.mdlStructures
Imports ClientServer
Imports ClassLibrary.mdlStructure

''' <summary>
''' Holds no fields of its own; every member reads from g_oBusLogic and writes to the socket given
''' by its caller, so calls for different sockets do not share data here.
''' </summary>
Module mdlReq_Globe

    ''' <summary>
    ''' Returns False only when the message code matches none of the cases below; every listed code
    ''' returns True even when its handler reports an error to the client, because each handler
    ''' wraps its work in its own Try/Catch.
    ''' </summary>
    Public Function ProcessBytesResGlobe(ByVal BytesRes As Byte(), ByVal SocketID As Integer, ByVal Msgcd As MessageCodes) As Boolean
        Dim bStat As Boolean = True

        Try
            ' Msgcd is passed on to every handler so that error replies carry the code the client
            ' sent, and so that a handler serving two codes can pick the matching reply code.
            Select Case Msgcd
                Case MessageCodes.RequestGlobeM2MReportData
                    'Globe M2M Report.
                    ProcessGlobeM2MReportRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.REQ_GLOBE_COMBINEDSUMM_DATA
                    'Combined Summary.
                    ProcessGlobeCombinedSummaryRequest(BytesRes, SocketID, Msgcd)
                ' The old and NEW combined-summary codes go to separate handlers that build
                ' identical packets from the same business call and differ only in the reply code
                ' they send.
                Case MessageCodes.REQ_GLOBE_COMBINEDSUMM_DATA_NEW
                    'Combined Summary.
                    ProcessGlobeCombinedSummaryNewRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.Req_Globe_EXCH_DEBT_CHECK_DATA_NEW
                    'Exchange Debit Check Data.
                    ProcessGlobeExchDebtChkDataNewRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.Req_Globe_EXCH_DEBT_CHECK_DATA
                    'Exchange Debit Check Data.
                    ProcessGlobeExchDebtChkDataRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.REQ_GLOBE_CL_WISE_OBL_DETAILS
                    'Client Wise Obligation Details.
                    ProcessGlobeClWiseOblDetailsRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.REQ_GLOBE_CL_WISE_OBL_DETAILS_NEW
                    'Client Wise Obligation Details.
                    ProcessGlobeClWiseOblDetailsNewRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.REQ_GLOBE_CL_LEDGER_SUMMARY
                    'Client Ledger Summary.
                    ProcessGlobeClLedgerSummaryRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.REQ_GLOBE_CL_LEDGER_SUMMARY_NEW
                    'Client Ledger Summary.
                    ProcessGlobeClLedgerSummaryNewRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.REQ_GLOBE_STOCK_PAYOUT_REPORT
                    'Stock Payout Report
                    ProcessGlobeStockPayoutRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.REQ_GLOBE_CURRENCY_M2M_SUMMARY
                    'Currency M2M Summary
                    ProcessGlobeCurrencyM2MSummaryRequest(BytesRes, SocketID, Msgcd)
                ' Both currency M2M codes reach the same handler, which chooses between the two
                ' reply codes by checking whether Msgcd equals the old code.
                Case MessageCodes.REQ_GLOBE_CURRENCY_M2M_SUMMARY_NEW
                    'Currency M2M Summary
                    ProcessGlobeCurrencyM2MSummaryRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.Req_GlobeExchangeWiseMarginReport
                    'Exchnage Wise Margin Report
                    ProcessGlobeExchangeWiseMarginReportRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.Req_SmsReport
                    ProcessGlobeSMSRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.Req_GLOBE_ClWiseScripWisePortfolio
                    ProcessGLOBEClWiseScripWisePortFolioRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.REQ_TMREPORT_DATA ' TM Report
                    ProcessTMReportRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.Req_ClWiseScripWisePortfolio
                    ProcessClWiseScripWisePortFolioRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.Req_GlobeM2MReportData_New ' Globe New Report
                    ProcessGlobeM2MReportNewRequest(BytesRes, SocketID, Msgcd)
                ' The segment letter passed here is written into the request's Segment field
                ' before the business call and also selects which turnover reply code the handler
                ' sends back, so the letter and the code must stay paired.
                Case MessageCodes.Req_TMTurnOver_Bse ' Globe BSE TM turn over Request
                    ProcessTMTurnOverRequest(BytesRes, SocketID, "B", Msgcd)
                Case MessageCodes.Req_TMTurnOver_NSE ' Globe NSE TM turn over Request
                    ProcessTMTurnOverRequest(BytesRes, SocketID, "N", Msgcd)
                Case MessageCodes.Req_TMTurnOver_NSEFO ' Globe NSEFO TM turn over Request
                    ProcessTMTurnOverRequest(BytesRes, SocketID, "F", Msgcd)
                Case MessageCodes.REQ_TMTURNOVER_COMM ' Globe Comm TM turn over Request
                    ProcessTMTurnOverRequest(BytesRes, SocketID, "C", Msgcd)
                Case MessageCodes.REQ_TMTURNOVER_COMMFO ' Globe Comm FO TM turn over Request
                    ProcessTMTurnOverRequest(BytesRes, SocketID, "CF", Msgcd)
                ' The letters N and M are reused by the currency and commodity turnover handlers;
                ' what a letter means depends on which handler receives it, and each handler maps
                ' it back to its own reply codes.
                Case MessageCodes.REQ_TMTURNOVER_CURRN ' Globe NSECURRN TM turn over Request
                    ProcessTMCurrTORequest(BytesRes, SocketID, "N", Msgcd)
                Case MessageCodes.REQ_TMTURNOVER_CURRM ' Globe MCDX TM turn over Request
                    ProcessTMCurrTORequest(BytesRes, SocketID, "M", Msgcd)
                Case MessageCodes.REQ_TMCOMMTURNOVER_MCDX ' Globe MCDX Customer Commodity Turn Over Request
                    ProcessTMCommTORequest(BytesRes, SocketID, "M", Msgcd)
                Case MessageCodes.REQ_TMCOMMTURNOVER_NSECOMM ' Globe NSECOMM Customer Commodity Turn Over Request
                    ProcessTMCommTORequest(BytesRes, SocketID, "N", Msgcd)
                Case MessageCodes.REQ_STRESSPOINTREPORT ' Globe Stress Point Report Request
                    ProcessStressPointRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.Req_userIdWiseTo ' Globe UserId wise Turn Over Request
                    ProcessGlobeUserIdwiseTORequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.Req_MaxMgnUtiData ' Globe Max Margin Utilization Request
                    ProcessGlobeMaxMgnUtilizationRequest(BytesRes, SocketID, Msgcd)
                ' An unknown code sends nothing to the client; the False return is the only sign
                ' that the request was not handled here.
                Case Else
                    bStat = False
            End Select

        Catch ex As Exception
            ' Only exceptions raised by the dispatch itself reach this Catch, since handler
            ' exceptions are caught inside the handlers; the client then gets a generic text with
            ' the original code.
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, "Error to Process 'ProcessBytesResGlobe'", Msgcd)
        End Try

        Return bStat
    End Function

    ''' <summary>
    ''' Builds the Globe M2M report: rows from GlobeM2MReportData are packed 100 per packet into
    ''' stGlobeM2MDataRepsonse and sent with the RequestGlobeM2MReportData code. Several other
    ''' handlers here copy this packet loop, changing only the row size, structure and columns.
    ''' </summary>
    Public Sub ProcessGlobeM2MReportRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim ClientIDRequest As ClientPosnRequest
        ' Created before the Try so the Catch can read AbstResp.Msg even when the exception
        ' happens before the business call has returned.
        Dim AbstResp As New FuncResponse

        Try
            ClientIDRequest = New ClientPosnRequest
            ' The New on the previous line only gives GetType a value to read; the decoded
            ' structure returned by Bytes2Struct replaces it.
            ClientIDRequest = CType(Bytes2Struct(Bytes2Process, ClientIDRequest.GetType), ClientPosnRequest)

            ' The business layer reports success in bStatus, an error text in Msg and the result
            ' in oRetObject, which this handler expects to be a DataTable.
            AbstResp = g_oBusLogic.GlobeM2MReportData(ClientIDRequest)

            If AbstResp.bStatus = True Then
                Dim Dt As New DataTable

                ' The empty table created on the previous line is discarded; the cast fails into
                ' the Catch if oRetObject is not a DataTable.
                Dt = CType(AbstResp.oRetObject, DataTable)

                Dim stM2MData As stGlobeM2MDataRepsonse
                stM2MData = New stGlobeM2MDataRepsonse
                ' ReDim without Preserve allocates 100 fresh default-valued slots, indices 0 to
                ' 99, which is the fixed row capacity of one packet.
                ReDim stM2MData.GlobeM2MData(99)
                ' Total packets needed, rounded up: 250 rows give Ceiling(2.5) = 3, and 0 rows
                ' give 0. Each packet sent inside the loop lowers this by one first.
                stM2MData.Pktcount = CInt(Math.Ceiling(Dt.Rows.Count / 100))
                Dim Len As Integer
                For i As Integer = 0 To Dt.Rows.Count - 1
                    ' Slot within the current packet: row 0 and row 100 both land in slot 0, row
                    ' 249 in slot 49.
                    Len = i Mod 100
                    With stM2MData.GlobeM2MData(Len)
                        ' CStr throws on a DBNull column value, which sends the request to the
                        ' Catch after any earlier packets have already been sent.
                        .BranchID = CStr(Dt.Rows(i)("BranchID")).Trim()
                        .ClientCode = CStr(Dt.Rows(i)("ClientCode")).Trim()
                        ' Stop only pauses when a debugger is attached; otherwise the row is still
                        ' packed and sent with an empty client code.
                        If .ClientCode.Trim = "" Then
                            If System.Diagnostics.Debugger.IsAttached Then Stop
                        End If
                        .ClientName = CStr(Dt.Rows(i)("ClientName")).Trim()
                        ' Amounts are scaled by 100 before packing, so a deposit of 1234.56 is
                        ' sent as 123456; the client has to divide by 100 to get the amount back.
                        .Deposit = (CDbl(Dt.Rows(i)("Deposit")) * 100)
                        .TotalM2M = (CDbl(Dt.Rows(i)("MTM")) * 100)
                        .M2MPerC = (CDbl(Dt.Rows(i)("MTMPerc")) * 100)
                        .FNOMargin = (CDbl(Dt.Rows(i)("FNOMargin")) * 100)

                        ' Optional columns are read only when the table has them; when a column is
                        ' missing the field keeps the default value it got from the latest ReDim
                        ' rather than a value from an earlier row.
                        If Dt.Columns.IndexOf("CDSMargin") <> -1 Then
                            .CDSMargin = (CDbl(Dt.Rows(i)("CDSMargin")) * 100)
                        End If
                        If Dt.Columns.IndexOf("TotalMargin") <> -1 Then
                            .TotalMargin = (CDbl(Dt.Rows(i)("TotalMargin")) * 100)
                        End If
                        .FNOUtilisationPerc = (CDbl(Dt.Rows(i)("FNOUtilisationPerc")) * 100)
                        .MarginPerc = (CDbl(Dt.Rows(i)("MarginPerc")) * 100)
                        .CurrLedBal = (CDbl(Dt.Rows(i)("CurrLedBal")) * 100)
                        .NetOpitionRisk = (CDbl(Dt.Rows(i)("NetOpitionRisk")) * 100)
                        .ApprovedStkMgnPerc = (CDbl(Dt.Rows(i)("ApprovedStkMgnPerc")) * 100)
                        .ApprovedStock = (CDbl(Dt.Rows(i)("ApprovedStock")) * 100)
                        .CurrTotalStock = (CDbl(Dt.Rows(i)("CurrTotalStock")) * 100)
                        .ChequeRecd = (CDbl(Dt.Rows(i)("ChequeRecd")) * 100)
                        .NetFund = (CDbl(Dt.Rows(i)("NetFund")) * 100)
                        .Remarks = CStr(Dt.Rows(i)("Remarks")).Trim()


                        If Dt.Columns.IndexOf("ComNetFund") <> -1 Then
                            .ComNetFund = (CDbl(Dt.Rows(i)("ComNetFund")) * 100)
                        End If
                        If Dt.Columns.IndexOf("CurNetFund") <> -1 Then
                            .CurNetFund = (CDbl(Dt.Rows(i)("CurNetFund")) * 100)
                        End If
                        If Dt.Columns.IndexOf("NetFundBOD") <> -1 Then
                            ' The NetFundBOD column is stored in FundsOnPositionRequired, so the
                            ' field and column names differ.
                            .FundsOnPositionRequired = (CDbl(Dt.Rows(i)("NetFundBOD")) * 100)
                        End If
                        If Dt.Columns.IndexOf("Expenses") <> -1 Then
                            .Expenses = (CDbl(Dt.Rows(i)("Expenses")) * 100)
                        End If


                    End With
                    ' True after every 100th row, when the current packet's slots are all filled
                    ' (i = 99, 199, ...).
                    If (i + 1) Mod 100 = 0 Then
                        ' A full packet that also holds the table's last row is not sent here; it
                        ' is left for the send after the loop so that the final packet always goes
                        ' out with a count of 0.
                        If i <> Dt.Rows.Count - 1 Then
                            ' Decrementing before sending makes the sent value the number of
                            ' packets still to follow: with 250 rows the count starts at 3, the
                            ' packets at rows 99 and 199 go out with 2 and 1, and rows 200 to 249
                            ' follow with 0.
                            stM2MData.Pktcount = stM2MData.Pktcount - 1
                            SendData2Clients(stM2MData, xHawkEyeStructures.mdlStructures.MessageCodes.RequestGlobeM2MReportData, SocketID)
                            ' Clears the array so that a shorter final packet carries default
                            ' values in its unused slots instead of rows from the previous packet.
                            ReDim stM2MData.GlobeM2MData(99)
                        End If
                    End If
                Next
                ' Zero marks the last packet. With an empty table the loop never runs and the
                ' client still gets this one packet, holding 100 default slots, as the end of the
                ' report.
                stM2MData.Pktcount = 0
                SendData2Clients(stM2MData, xHawkEyeStructures.mdlStructures.MessageCodes.RequestGlobeM2MReportData, SocketID)
            Else
                ' A failed business call sends AbstResp.Msg to the client with the request's code,
                ' and nothing else is sent.
                SendErrorMsg(SocketID, AbstResp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            ' Packets already sent before an exception stay sent, so the client may receive part
            ' of the report followed by this error message.
            SendErrorMsg(SocketID, AbstResp.Msg, Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the combined summary report from GlobeCombinedSummaryData, 200 rows per packet, using
    ''' the same count-down packet scheme as ProcessGlobeM2MReportRequest and the
    ''' REQ_GLOBE_COMBINEDSUMM_DATA reply code.
    ''' </summary>
    Public Sub ProcessGlobeCombinedSummaryRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim ClientIDRequest As ClientPosnRequest
        Dim AbstResp As New FuncResponse

        Try
            ClientIDRequest = New ClientPosnRequest
            ClientIDRequest = CType(Bytes2Struct(Bytes2Process, ClientIDRequest.GetType), ClientPosnRequest)

            AbstResp = g_oBusLogic.GlobeCombinedSummaryData(ClientIDRequest)

            If AbstResp.bStatus = True Then
                Dim Dt As New DataTable

                Dt = CType(AbstResp.oRetObject, DataTable)

                Dim stCmbSummData As stGlobeCombinedSummaryRes
                stCmbSummData = New stGlobeCombinedSummaryRes
                ReDim stCmbSummData.stCombSummData(199)
                ' With 450 rows the count starts at Ceiling(2.25) = 3; packets go out after rows
                ' 199 and 399 with 2 and 1, and rows 400 to 449 go last with 0.
                stCmbSummData.Pktcount = CInt(Math.Ceiling(Dt.Rows.Count / 200))
                Dim Len As Integer
                For i As Integer = 0 To Dt.Rows.Count - 1
                    Len = i Mod 200
                    With stCmbSummData.stCombSummData(Len)
                        ' The BranchName column is stored in the BranchID field. ToString turns a
                        ' DBNull text column into an empty string, so unlike CStr these text
                        ' fields do not throw on null values.
                        .BranchID = Dt.Rows(i)("BranchName").ToString().Trim()
                        .ClientCode = Dt.Rows(i)("ClientCode").ToString().Trim()
                        .ClientName = Dt.Rows(i)("ClientName").ToString().Trim()
                        ' CDbl still throws on DBNull, so a null amount in any of these columns
                        ' ends the stream with an error message.
                        .LedBal = (CDbl(Dt.Rows(i)("LedBal")) * 100)
                        .Holding = (CDbl(Dt.Rows(i)("Holding")) * 100)
                        .HoldingAHC = (CDbl(Dt.Rows(i)("HoldingAHC")) * 100)
                        .BuyValue = (CDbl(Dt.Rows(i)("BuyValue")) * 100)
                        .SellValue = (CDbl(Dt.Rows(i)("SellValue")) * 100)
                        .TotalMargin = (CDbl(Dt.Rows(i)("TotalMargin")) * 100)
                        .BkdM2M = (CDbl(Dt.Rows(i)("BkdM2M")) * 100)
                        .OptPremium = (CDbl(Dt.Rows(i)("OptionPremium")) * 100)
                        .ShortSell = (CDbl(Dt.Rows(i)("ShortSell")) * 100)
                        .NetLedBal = (CDbl(Dt.Rows(i)("NetLedBal")) * 100)
                        .UtilizationPerc = (CDbl(Dt.Rows(i)("UtilPerc")) * 100)
                    End With
                    If (i + 1) Mod 200 = 0 Then
                        If i <> Dt.Rows.Count - 1 Then
                            stCmbSummData.Pktcount = stCmbSummData.Pktcount - 1
                            SendData2Clients(stCmbSummData, xHawkEyeStructures.mdlStructures.MessageCodes.REQ_GLOBE_COMBINEDSUMM_DATA, SocketID)
                            ReDim stCmbSummData.stCombSummData(199)
                        End If
                    End If
                Next
                stCmbSummData.Pktcount = 0
                SendData2Clients(stCmbSummData, xHawkEyeStructures.mdlStructures.MessageCodes.REQ_GLOBE_COMBINEDSUMM_DATA, SocketID)
            Else
                SendErrorMsg(SocketID, AbstResp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, AbstResp.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Same business call, column mapping and 200-row packets as
    ''' ProcessGlobeCombinedSummaryRequest; only the reply code differs, so a change to the column
    ''' mapping has to be made in both handlers.
    ''' </summary>
    Public Sub ProcessGlobeCombinedSummaryNewRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim ClientIDRequest As ClientPosnRequest
        Dim AbstResp As New FuncResponse

        Try
            ClientIDRequest = New ClientPosnRequest
            ClientIDRequest = CType(Bytes2Struct(Bytes2Process, ClientIDRequest.GetType), ClientPosnRequest)

            AbstResp = g_oBusLogic.GlobeCombinedSummaryData(ClientIDRequest)

            If AbstResp.bStatus = True Then
                Dim Dt As New DataTable

                Dt = CType(AbstResp.oRetObject, DataTable)

                Dim stCmbSummData As stGlobeCombinedSummaryRes
                stCmbSummData = New stGlobeCombinedSummaryRes
                ReDim stCmbSummData.stCombSummData(199)
                stCmbSummData.Pktcount = CInt(Math.Ceiling(Dt.Rows.Count / 200))
                Dim Len As Integer
                For i As Integer = 0 To Dt.Rows.Count - 1
                    Len = i Mod 200
                    With stCmbSummData.stCombSummData(Len)
                        .BranchID = Dt.Rows(i)("BranchName").ToString().Trim()
                        .ClientCode = Dt.Rows(i)("ClientCode").ToString().Trim()
                        .ClientName = Dt.Rows(i)("ClientName").ToString().Trim()
                        .LedBal = (CDbl(Dt.Rows(i)("LedBal")) * 100)
                        .Holding = (CDbl(Dt.Rows(i)("Holding")) * 100)
                        .HoldingAHC = (CDbl(Dt.Rows(i)("HoldingAHC")) * 100)
                        .BuyValue = (CDbl(Dt.Rows(i)("BuyValue")) * 100)
                        .SellValue = (CDbl(Dt.Rows(i)("SellValue")) * 100)
                        .TotalMargin = (CDbl(Dt.Rows(i)("TotalMargin")) * 100)
                        .BkdM2M = (CDbl(Dt.Rows(i)("BkdM2M")) * 100)
                        .OptPremium = (CDbl(Dt.Rows(i)("OptionPremium")) * 100)
                        .ShortSell = (CDbl(Dt.Rows(i)("ShortSell")) * 100)
                        .NetLedBal = (CDbl(Dt.Rows(i)("NetLedBal")) * 100)
                        .UtilizationPerc = (CDbl(Dt.Rows(i)("UtilPerc")) * 100)
                    End With
                    If (i + 1) Mod 200 = 0 Then
                        If i <> Dt.Rows.Count - 1 Then
                            stCmbSummData.Pktcount = stCmbSummData.Pktcount - 1
                            SendData2Clients(stCmbSummData, xHawkEyeStructures.mdlStructures.MessageCodes.REQ_GLOBE_COMBINEDSUMM_DATA_NEW, SocketID)
                            ReDim stCmbSummData.stCombSummData(199)
                        End If
                    End If
                Next
                stCmbSummData.Pktcount = 0
                SendData2Clients(stCmbSummData, xHawkEyeStructures.mdlStructures.MessageCodes.REQ_GLOBE_COMBINEDSUMM_DATA_NEW, SocketID)
            Else
                SendErrorMsg(SocketID, AbstResp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, AbstResp.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the exchange-wise margin report from GlobeExchangeWiseMarginData in
    ''' stGlobeExchangeWiseMarginRes packets of 200 rows, with the same count-down scheme and the
    ''' Req_GlobeExchangeWiseMarginReport reply code.
    ''' </summary>
    Public Sub ProcessGlobeExchangeWiseMarginReportRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim ClientIDRequest As ClientPosnRequest
        Dim AbstResp As New FuncResponse

        Try
            ClientIDRequest = New ClientPosnRequest
            ClientIDRequest = CType(Bytes2Struct(Bytes2Process, ClientIDRequest.GetType), ClientPosnRequest)

            AbstResp = g_oBusLogic.GlobeExchangeWiseMarginData(ClientIDRequest)

            If AbstResp.bStatus = True Then
                Dim Dt As New DataTable

                Dt = CType(AbstResp.oRetObject, DataTable)

                Dim stExchangeWiseMarginRes As stGlobeExchangeWiseMarginRes
                stExchangeWiseMarginRes = New stGlobeExchangeWiseMarginRes
                ReDim stExchangeWiseMarginRes.ExchangeWiseMarginData(199)
                stExchangeWiseMarginRes.Pktcount = CInt(Math.Ceiling(Dt.Rows.Count / 200))
                Dim Len As Integer
                For i As Integer = 0 To Dt.Rows.Count - 1
                    Len = i Mod 200
                    With stExchangeWiseMarginRes.ExchangeWiseMarginData(Len)
                        ' ClientCode is the only text field; every column below is required, is
                        ' read with CDbl and is scaled by 100, so a missing column throws and a
                        ' null value throws.
                        .ClientCode = Dt.Rows(i)("ClientCode").ToString().Trim()
                        .EqDeposit = (CDbl(Dt.Rows(i)("EqDeposit")) * 100)
                        .BSEBuySell = (CDbl(Dt.Rows(i)("BSEBuySell")) * 100)
                        .NSEBuySell = (CDbl(Dt.Rows(i)("NSEBuySell")) * 100)
                        .PrevFNOMgn = (CDbl(Dt.Rows(i)("PrevFNOMgn")) * 100)
                        .CurrFNOMgn = (CDbl(Dt.Rows(i)("CurrFNOMgn")) * 100)
                        .EqM2M = (CDbl(Dt.Rows(i)("EqM2M")) * 100)
                        .CurrencyDeposit = (CDbl(Dt.Rows(i)("CurrencyDeposit")) * 100)
                        .PrevNSEMgnCurrency = (CDbl(Dt.Rows(i)("PrevNSEMgnCurrency")) * 100)
                        .CurrNSEMgnCurrency = (CDbl(Dt.Rows(i)("CurrNSEMgnCurrency")) * 100)
                        .PrevMCXCurrencyMgn = (CDbl(Dt.Rows(i)("PrevMCXCurrencyMgn")) * 100)
                        .CurrMCXCurrencyMgn = (CDbl(Dt.Rows(i)("CurrMCXCurrencyMgn")) * 100)
                        .MCXCurrencyM2M = (CDbl(Dt.Rows(i)("MCXCurrencyM2M")) * 100)
                        .CommDeposit = (CDbl(Dt.Rows(i)("CommDeposit")) * 100)
                        .PrevMCXMgn = (CDbl(Dt.Rows(i)("PrevMCXMgn")) * 100)
                        .CurrMCXMgn = (CDbl(Dt.Rows(i)("CurrMCXMgn")) * 100)
                        .PrevNCDEXMgn = (CDbl(Dt.Rows(i)("PrevNCDEXMgn")) * 100)
                        .CurrNCDEXMgn = (CDbl(Dt.Rows(i)("CurrNCDEXMgn")) * 100)
                        .PrevICEXMgn = (CDbl(Dt.Rows(i)("PrevICEXMgn")) * 100)
                        .CurrICEXMgn = (CDbl(Dt.Rows(i)("CurrICEXMgn")) * 100)
                        .CombCommodityM2M = (CDbl(Dt.Rows(i)("CombCommodityM2M")) * 100)
                        ' The column name TotalDeposite must match the spelling in the business
                        ' layer's result set exactly, or the lookup throws.
                        .TotalDeposite = (CDbl(Dt.Rows(i)("TotalDeposite")) * 100)
                        .TotalMgn = (CDbl(Dt.Rows(i)("TotalMgn")) * 100)
                        .TotalBuySell = (CDbl(Dt.Rows(i)("TotalBuySell")) * 100)
                        .TotalM2M = (CDbl(Dt.Rows(i)("TotalM2M")) * 100)
                    End With
                    If (i + 1) Mod 200 = 0 Then
                        If i <> Dt.Rows.Count - 1 Then
                            stExchangeWiseMarginRes.Pktcount = stExchangeWiseMarginRes.Pktcount - 1
                            SendData2Clients(stExchangeWiseMarginRes, xHawkEyeStructures.mdlStructures.MessageCodes.Req_GlobeExchangeWiseMarginReport, SocketID)
                            ReDim stExchangeWiseMarginRes.ExchangeWiseMarginData(199)
                        End If
                    End If
                Next
                stExchangeWiseMarginRes.Pktcount = 0
                SendData2Clients(stExchangeWiseMarginRes, xHawkEyeStructures.mdlStructures.MessageCodes.Req_GlobeExchangeWiseMarginReport, SocketID)
            Else
                SendErrorMsg(SocketID, AbstResp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, AbstResp.Msg, Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the SMS report from GlobeSmsReportData: five fields per row, 200 rows per stSmsreport
    ''' packet, sent with the Req_SmsReport code under the count-down scheme.
    ''' </summary>
    Public Sub ProcessGlobeSMSRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim ClientIDRequest As ClientPosnRequest
        Dim AbstResp As New FuncResponse

        Try
            ClientIDRequest = New ClientPosnRequest
            ClientIDRequest = CType(Bytes2Struct(Bytes2Process, ClientIDRequest.GetType), ClientPosnRequest)

            AbstResp = g_oBusLogic.GlobeSmsReportData(ClientIDRequest)

            If AbstResp.bStatus = True Then
                Dim Dt As New DataTable

                Dt = CType(AbstResp.oRetObject, DataTable)

                Dim stSmsReport As stSmsreport
                stSmsReport = New stSmsreport
                ReDim stSmsReport.SmsreportData(199)
                stSmsReport.Pktcount = CInt(Math.Ceiling(Dt.Rows.Count / 200))
                Dim Len As Integer
                For i As Integer = 0 To Dt.Rows.Count - 1
                    Len = i Mod 200
                    With stSmsReport.SmsreportData(Len)
                        .ClientCode = Dt.Rows(i)("ClientCode").ToString().Trim()
                        .Segment = Dt.Rows(i)("Segment").ToString().Trim()
                        ' BuySell and both increment columns are amounts scaled by 100; ClientCode
                        ' and Segment go out as trimmed text.
                        .BuySell = (CDbl(Dt.Rows(i)("BuySell")) * 100)
                        .MarginIncrement = (CDbl(Dt.Rows(i)("MarginIncrement")) * 100)
                        .LossIncrement = (CDbl(Dt.Rows(i)("LossIncrement")) * 100)
                    End With
                    If (i + 1) Mod 200 = 0 Then
                        If i <> Dt.Rows.Count - 1 Then
                            stSmsReport.Pktcount = stSmsReport.Pktcount - 1
                            SendData2Clients(stSmsReport, xHawkEyeStructures.mdlStructures.MessageCodes.Req_SmsReport, SocketID)
                            ReDim stSmsReport.SmsreportData(199)
                        End If
                    End If
                Next
                stSmsReport.Pktcount = 0
                SendData2Clients(stSmsReport, xHawkEyeStructures.mdlStructures.MessageCodes.Req_SmsReport, SocketID)
            Else
                SendErrorMsg(SocketID, AbstResp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, AbstResp.Msg, Msgcd)
        End Try
    End Sub


    ''' <summary>
    ''' Builds the exchange debit check report by reusing stGlobeCombinedSummaryRes, 200 rows per
    ''' packet: DebitAmount goes in NetLedBal, BCashTurnOver in BuyValue, NCashTurnOver in SellValue
    ''' and Netobligation in TotalMargin, so the client must read those fields under their report
    ''' meanings.
    ''' </summary>
    Public Sub ProcessGlobeExchDebtChkDataRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim ClientIDRequest As ClientPosnRequest
        ' No instance is created here, and the Catch below sends a fixed text rather than
        ' AbstResp.Msg.
        Dim AbstResp As FuncResponse

        Try
            ClientIDRequest = New ClientPosnRequest
            ClientIDRequest = CType(Bytes2Struct(Bytes2Process, ClientIDRequest.GetType), ClientPosnRequest)

            AbstResp = g_oBusLogic.GlobeExchDebtChkData(ClientIDRequest)

            If AbstResp.bStatus = True Then
                Dim Dt As New DataTable

                Dt = CType(AbstResp.oRetObject, DataTable)

                Dim stExchDbtChkM2MData As stGlobeCombinedSummaryRes
                stExchDbtChkM2MData = New stGlobeCombinedSummaryRes
                ReDim stExchDbtChkM2MData.stCombSummData(199)
                stExchDbtChkM2MData.Pktcount = CInt(Math.Ceiling(Dt.Rows.Count / 200))
                Dim Len As Integer
                For i As Integer = 0 To Dt.Rows.Count - 1
                    Len = i Mod 200
                    With stExchDbtChkM2MData.stCombSummData(Len)
                        ' Unlike the other handlers, ClientCode is not trimmed, so any padding
                        ' from the data source reaches the client.
                        .ClientCode = Dt.Rows(i)("ClientCode").ToString()
                        .NetLedBal = (CDbl(Dt.Rows(i)("DebitAmount")) * 100)
                        .BuyValue = (CDbl(Dt.Rows(i)("BCashTurnOver")) * 100)
                        .SellValue = (CDbl(Dt.Rows(i)("NCashTurnOver")) * 100)
                        .TotalMargin = (CDbl(Dt.Rows(i)("Netobligation")) * 100)
                        ' ClearedNotCleared is converted to Short without scaling; a value outside
                        ' the Short range or a null throws into the Catch.
                        .ClearedNotCleared = CType(Dt.Rows(i)("ClearedNotCleared"), Short)
                    End With
                    If (i + 1) Mod 200 = 0 Then
                        If i <> Dt.Rows.Count - 1 Then
                            stExchDbtChkM2MData.Pktcount = stExchDbtChkM2MData.Pktcount - 1
                            SendData2Clients(stExchDbtChkM2MData, xHawkEyeStructures.mdlStructures.MessageCodes.Req_Globe_EXCH_DEBT_CHECK_DATA, SocketID)
                            ReDim stExchDbtChkM2MData.stCombSummData(199)
                        End If
                    End If
                Next
                stExchDbtChkM2MData.Pktcount = 0
                SendData2Clients(stExchDbtChkM2MData, xHawkEyeStructures.mdlStructures.MessageCodes.Req_Globe_EXCH_DEBT_CHECK_DATA, SocketID)
            Else
                SendErrorMsg(SocketID, AbstResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Exchange Debit Check Data Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Same business call, mapping and packet scheme as ProcessGlobeExchDebtChkDataRequest; only
    ''' the reply code differs.
    ''' </summary>
    Public Sub ProcessGlobeExchDebtChkDataNewRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim ClientIDRequest As ClientPosnRequest
        Dim AbstResp As FuncResponse

        Try
            ClientIDRequest = New ClientPosnRequest
            ClientIDRequest = CType(Bytes2Struct(Bytes2Process, ClientIDRequest.GetType), ClientPosnRequest)

            AbstResp = g_oBusLogic.GlobeExchDebtChkData(ClientIDRequest)

            If AbstResp.bStatus = True Then
                Dim Dt As New DataTable

                Dt = CType(AbstResp.oRetObject, DataTable)

                Dim stExchDbtChkM2MData As stGlobeCombinedSummaryRes
                stExchDbtChkM2MData = New stGlobeCombinedSummaryRes
                ReDim stExchDbtChkM2MData.stCombSummData(199)
                stExchDbtChkM2MData.Pktcount = CInt(Math.Ceiling(Dt.Rows.Count / 200))
                Dim Len As Integer
                For i As Integer = 0 To Dt.Rows.Count - 1
                    Len = i Mod 200
                    With stExchDbtChkM2MData.stCombSummData(Len)
                        .ClientCode = Dt.Rows(i)("ClientCode").ToString()
                        .NetLedBal = (CDbl(Dt.Rows(i)("DebitAmount")) * 100)
                        .BuyValue = (CDbl(Dt.Rows(i)("BCashTurnOver")) * 100)
                        .SellValue = (CDbl(Dt.Rows(i)("NCashTurnOver")) * 100)
                        .TotalMargin = (CDbl(Dt.Rows(i)("Netobligation")) * 100)
                        .ClearedNotCleared = CType(Dt.Rows(i)("ClearedNotCleared"), Short)
                    End With
                    If (i + 1) Mod 200 = 0 Then
                        If i <> Dt.Rows.Count - 1 Then
                            stExchDbtChkM2MData.Pktcount = stExchDbtChkM2MData.Pktcount - 1
                            SendData2Clients(stExchDbtChkM2MData, xHawkEyeStructures.mdlStructures.MessageCodes.Req_Globe_EXCH_DEBT_CHECK_DATA_NEW, SocketID)
                            ReDim stExchDbtChkM2MData.stCombSummData(199)
                        End If
                    End If
                Next
                stExchDbtChkM2MData.Pktcount = 0
                SendData2Clients(stExchDbtChkM2MData, xHawkEyeStructures.mdlStructures.MessageCodes.Req_Globe_EXCH_DEBT_CHECK_DATA_NEW, SocketID)
            Else
                SendErrorMsg(SocketID, AbstResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Exchange Debit Check Data Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Builds client-wise obligation details in stGlobeM2MDataRepsonse packets of 100 rows:
    ''' CurrTotalMargin goes in FNOMargin, PreviousTotalMargin in PrevMargin, M2M in TotalM2M and
    ''' NetObligation in CurrTotalStock, so field names do not match the columns they carry.
    ''' </summary>
    Public Sub ProcessGlobeClWiseOblDetailsRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim ClientIDRequest As ClientPosnRequest
        Dim AbstResp As New FuncResponse

        Try
            ClientIDRequest = New ClientPosnRequest
            ClientIDRequest = CType(Bytes2Struct(Bytes2Process, ClientIDRequest.GetType), ClientPosnRequest)

            AbstResp = g_oBusLogic.GlobeClWiseOblDetails(ClientIDRequest)

            If AbstResp.bStatus = True Then
                Dim Dt As New DataTable

                Dt = CType(AbstResp.oRetObject, DataTable)

                Dim stM2MData As stGlobeM2MDataRepsonse
                stM2MData = New stGlobeM2MDataRepsonse
                ReDim stM2MData.GlobeM2MData(99)
                stM2MData.Pktcount = CInt(Math.Ceiling(Dt.Rows.Count / 100))
                Dim Len As Integer
                For i As Integer = 0 To Dt.Rows.Count - 1
                    Len = i Mod 100
                    With stM2MData.GlobeM2MData(Len)
                        .ClientCode = Dt.Rows(i)("ClientCode").ToString().Trim()
                        .Deposit = (CDbl(Dt.Rows(i)("Deposit")) * 100)
                        .NetCashBSVal = (CDbl(Dt.Rows(i)("NetCashBSVal")) * 100)
                        ' These fields reuse M2M report slots for obligation figures; all values
                        ' are scaled by 100 like the other amounts.
                        .FNOMargin = (CDbl(Dt.Rows(i)("CurrTotalMargin")) * 100)
                        .PrevMargin = (CDbl(Dt.Rows(i)("PreviousTotalMargin")) * 100)
                        .NetIncDecMargin = (CDbl(Dt.Rows(i)("NetIncDecMargin")) * 100)
                        .TotalM2M = (CDbl(Dt.Rows(i)("M2M")) * 100)
                        .CurrTotalStock = (CDbl(Dt.Rows(i)("NetObligation")) * 100)
                    End With
                    If (i + 1) Mod 100 = 0 Then
                        If i <> Dt.Rows.Count - 1 Then
                            stM2MData.Pktcount = stM2MData.Pktcount - 1
                            SendData2Clients(stM2MData, xHawkEyeStructures.mdlStructures.MessageCodes.REQ_GLOBE_CL_WISE_OBL_DETAILS, SocketID)
                            ReDim stM2MData.GlobeM2MData(99)
                        End If
                    End If
                Next
                stM2MData.Pktcount = 0
                SendData2Clients(stM2MData, xHawkEyeStructures.mdlStructures.MessageCodes.REQ_GLOBE_CL_WISE_OBL_DETAILS, SocketID)
            Else
                SendErrorMsg(SocketID, AbstResp.Msg, Msgcd)
            End If

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, AbstResp.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Calls the same GlobeClWiseOblDetails as the older handler but reads a smaller set of
    ''' columns: FNOMargin comes from its own column and CurrTotalStock from TotalObligation, with
    ''' no previous margin, change or M2M values. The rest of each slot stays at its default.
    ''' </summary>
    Public Sub ProcessGlobeClWiseOblDetailsNewRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim ClientIDRequest As ClientPosnRequest
        Dim AbstResp As New FuncResponse

        Try
            ClientIDRequest = New ClientPosnRequest
            ClientIDRequest = CType(Bytes2Struct(Bytes2Process, ClientIDRequest.GetType), ClientPosnRequest)

            AbstResp = g_oBusLogic.GlobeClWiseOblDetails(ClientIDRequest)

            If AbstResp.bStatus = True Then
                Dim Dt As New DataTable

                Dt = CType(AbstResp.oRetObject, DataTable)

                Dim stM2MData As stGlobeM2MDataRepsonse
                stM2MData = New stGlobeM2MDataRepsonse
                ReDim stM2MData.GlobeM2MData(99)
                stM2MData.Pktcount = CInt(Math.Ceiling(Dt.Rows.Count / 100))
                Dim Len As Integer
                For i As Integer = 0 To Dt.Rows.Count - 1
                    Len = i Mod 100
                    With stM2MData.GlobeM2MData(Len)
                        .ClientCode = Dt.Rows(i)("ClientCode").ToString().Trim()
                        .Deposit = (CDbl(Dt.Rows(i)("Deposit")) * 100)
                        .NetCashBSVal = (CDbl(Dt.Rows(i)("NetCashBSVal")) * 100)
                        .FNOMargin = (CDbl(Dt.Rows(i)("FNOMargin")) * 100)
                        ' TotalObligation is expected here instead of NetObligation; if the result
                        ' set has only one of them, one of the two obligation handlers will throw.
                        .CurrTotalStock = (CDbl(Dt.Rows(i)("TotalObligation")) * 100)
                    End With
                    If (i + 1) Mod 100 = 0 Then
                        If i <> Dt.Rows.Count - 1 Then
                            stM2MData.Pktcount = stM2MData.Pktcount - 1
                            SendData2Clients(stM2MData, xHawkEyeStructures.mdlStructures.MessageCodes.REQ_GLOBE_CL_WISE_OBL_DETAILS_NEW, SocketID)
                            ReDim stM2MData.GlobeM2MData(99)
                        End If
                    End If
                Next
                stM2MData.Pktcount = 0
                SendData2Clients(stM2MData, xHawkEyeStructures.mdlStructures.MessageCodes.REQ_GLOBE_CL_WISE_OBL_DETAILS_NEW, SocketID)
            Else
                SendErrorMsg(SocketID, AbstResp.Msg, Msgcd)
            End If

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, AbstResp.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the client ledger summary in stGlobeM2MDataRepsonse packets of 100 rows, mapping
    ''' ledger columns into M2M fields and sending them with REQ_GLOBE_CL_LEDGER_SUMMARY under the
    ''' count-down scheme.
    ''' </summary>
    Public Sub ProcessGlobeClLedgerSummaryRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim ClientIDRequest As ClientPosnRequest
        Dim AbstResp As New FuncResponse

        Try
            ClientIDRequest = New ClientPosnRequest
            ClientIDRequest = CType(Bytes2Struct(Bytes2Process, ClientIDRequest.GetType), ClientPosnRequest)

            AbstResp = g_oBusLogic.GlobeClLedgerSummary(ClientIDRequest)

            If AbstResp.bStatus = True Then
                Dim Dt As New DataTable

                Dt = CType(AbstResp.oRetObject, DataTable)

                Dim stM2MData As stGlobeM2MDataRepsonse
                stM2MData = New stGlobeM2MDataRepsonse
                ReDim stM2MData.GlobeM2MData(99)
                stM2MData.Pktcount = CInt(Math.Ceiling(Dt.Rows.Count / 100))
                Dim Len As Integer
                For i As Integer = 0 To Dt.Rows.Count - 1
                    Len = i Mod 100
                    With stM2MData.GlobeM2MData(Len)
                        .ClientCode = Dt.Rows(i)("ClientCode").ToString().Trim()
                        .ClientName = Dt.Rows(i)("ClientName").ToString().Trim()
                        ' Mapping: LedBal goes in CurrLedBal, BODValue in CurrTotalStock,
                        ' LiquidateValue in NetCashBSVal and DiffVal in Deposit; the two
                        ' percentage columns follow in M2MPerC and MarginPerc, all scaled by 100.
                        .CurrLedBal = (CDbl(Dt.Rows(i)("LedBal")) * 100)
                        .CurrTotalStock = (CDbl(Dt.Rows(i)("BODValue")) * 100)
                        .NetCashBSVal = (CDbl(Dt.Rows(i)("LiquidateValue")) * 100)
                        .Deposit = (CDbl(Dt.Rows(i)("DiffVal")) * 100)
                        .M2MPerC = (CDbl(Dt.Rows(i)("CLPercOnBODval")) * 100)
                        .MarginPerc = (CDbl(Dt.Rows(i)("CLPercOnLiqVal")) * 100)
                    End With
                    If (i + 1) Mod 100 = 0 Then
                        If i <> Dt.Rows.Count - 1 Then
                            stM2MData.Pktcount = stM2MData.Pktcount - 1
                            SendData2Clients(stM2MData, xHawkEyeStructures.mdlStructures.MessageCodes.REQ_GLOBE_CL_LEDGER_SUMMARY, SocketID)
                            ReDim stM2MData.GlobeM2MData(99)
                        End If
                    End If
                Next
                stM2MData.Pktcount = 0
                SendData2Clients(stM2MData, xHawkEyeStructures.mdlStructures.MessageCodes.REQ_GLOBE_CL_LEDGER_SUMMARY, SocketID)
            Else
                SendErrorMsg(SocketID, AbstResp.Msg, Msgcd)
            End If

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, AbstResp.Msg, Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Same business call, mapping and packet scheme as ProcessGlobeClLedgerSummaryRequest; only
    ''' the reply code differs.
    ''' </summary>
    Public Sub ProcessGlobeClLedgerSummaryNewRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim ClientIDRequest As ClientPosnRequest
        Dim AbstResp As New FuncResponse

        Try
            ClientIDRequest = New ClientPosnRequest
            ClientIDRequest = CType(Bytes2Struct(Bytes2Process, ClientIDRequest.GetType), ClientPosnRequest)

            AbstResp = g_oBusLogic.GlobeClLedgerSummary(ClientIDRequest)

            If AbstResp.bStatus = True Then
                Dim Dt As New DataTable

                Dt = CType(AbstResp.oRetObject, DataTable)

                Dim stM2MData As stGlobeM2MDataRepsonse
                stM2MData = New stGlobeM2MDataRepsonse
                ReDim stM2MData.GlobeM2MData(99)
                stM2MData.Pktcount = CInt(Math.Ceiling(Dt.Rows.Count / 100))
                Dim Len As Integer
                For i As Integer = 0 To Dt.Rows.Count - 1
                    Len = i Mod 100
                    With stM2MData.GlobeM2MData(Len)
                        .ClientCode = Dt.Rows(i)("ClientCode").ToString().Trim()
                        .ClientName = Dt.Rows(i)("ClientName").ToString().Trim()
                        .CurrLedBal = (CDbl(Dt.Rows(i)("LedBal")) * 100)
                        .CurrTotalStock = (CDbl(Dt.Rows(i)("BODValue")) * 100)
                        .NetCashBSVal = (CDbl(Dt.Rows(i)("LiquidateValue")) * 100)
                        .Deposit = (CDbl(Dt.Rows(i)("DiffVal")) * 100)
                        .M2MPerC = (CDbl(Dt.Rows(i)("CLPercOnBODval")) * 100)
                        .MarginPerc = (CDbl(Dt.Rows(i)("CLPercOnLiqVal")) * 100)
                    End With
                    If (i + 1) Mod 100 = 0 Then
                        If i <> Dt.Rows.Count - 1 Then
                            stM2MData.Pktcount = stM2MData.Pktcount - 1
                            SendData2Clients(stM2MData, xHawkEyeStructures.mdlStructures.MessageCodes.REQ_GLOBE_CL_LEDGER_SUMMARY_NEW, SocketID)
                            ReDim stM2MData.GlobeM2MData(99)
                        End If
                    End If
                Next
                stM2MData.Pktcount = 0
                SendData2Clients(stM2MData, xHawkEyeStructures.mdlStructures.MessageCodes.REQ_GLOBE_CL_LEDGER_SUMMARY_NEW, SocketID)
            Else
                SendErrorMsg(SocketID, AbstResp.Msg, Msgcd)
            End If

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, AbstResp.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the stock payout report in stGlobeM2MDataRepsonse packets of 100 rows from
    ''' GlobeStockPayoutReportData, filling the approved and non-approved stock fields and sending
    ''' them with REQ_GLOBE_STOCK_PAYOUT_REPORT.
    ''' </summary>
    Public Sub ProcessGlobeStockPayoutRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim ClientIDRequest As ClientPosnRequest
        Dim AbstResp As New FuncResponse

        Try
            ClientIDRequest = New ClientPosnRequest
            ClientIDRequest = CType(Bytes2Struct(Bytes2Process, ClientIDRequest.GetType), ClientPosnRequest)

            AbstResp = g_oBusLogic.GlobeStockPayoutReportData(ClientIDRequest)

            If AbstResp.bStatus = True Then
                Dim Dt As New DataTable

                Dt = CType(AbstResp.oRetObject, DataTable)

                Dim stM2MData As stGlobeM2MDataRepsonse
                stM2MData = New stGlobeM2MDataRepsonse
                ReDim stM2MData.GlobeM2MData(99)
                stM2MData.Pktcount = CInt(Math.Ceiling(Dt.Rows.Count / 100))
                Dim Len As Integer
                For i As Integer = 0 To Dt.Rows.Count - 1
                    Len = i Mod 100
                    With stM2MData.GlobeM2MData(Len)
                        .ClientCode = Dt.Rows(i)("ClientCode").ToString().Trim()
                        .ClientName = Dt.Rows(i)("ClientName").ToString().Trim()
                        .CurrLedBal = (CDbl(Dt.Rows(i)("CurrLedBal")) * 100)
                        .ApprovedStock = (CDbl(Dt.Rows(i)("ApprovedStock")) * 100)
                        .NonApprovedStock = (CDbl(Dt.Rows(i)("NonApprovedStock")) * 100)
                        ' The MarginPercApprovedStk column feeds ApprovedStkMgnPerc; scaled by 100
                        ' like the amounts, so a 12.5 percent margin is sent as 1250.
                        .ApprovedStkMgnPerc = (CDbl(Dt.Rows(i)("MarginPercApprovedStk")) * 100)
                        .ApprovedStockReq = (CDbl(Dt.Rows(i)("ApprovedStockReq")) * 100)
                        .ApprovedStockRelease = (CDbl(Dt.Rows(i)("ApprovedStockRelease")) * 100)
                        .NonApprovedStockRelease = (CDbl(Dt.Rows(i)("NonApprovedStockRelease")) * 100)
                    End With
                    If (i + 1) Mod 100 = 0 Then
                        If i <> Dt.Rows.Count - 1 Then
                            stM2MData.Pktcount = stM2MData.Pktcount - 1
                            SendData2Clients(stM2MData, xHawkEyeStructures.mdlStructures.MessageCodes.REQ_GLOBE_STOCK_PAYOUT_REPORT, SocketID)
                            ReDim stM2MData.GlobeM2MData(99)
                        End If
                    End If
                Next
                stM2MData.Pktcount = 0
                SendData2Clients(stM2MData, xHawkEyeStructures.mdlStructures.MessageCodes.REQ_GLOBE_STOCK_PAYOUT_REPORT, SocketID)
            Else
                SendErrorMsg(SocketID, AbstResp.Msg, Msgcd)
            End If

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, AbstResp.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Serves both currency M2M summary codes with stGlobeCurrM2MDataRepsonse packets of 200 rows
    ''' under the count-down scheme; only the reply code depends on which code arrived.
    ''' </summary>
    Public Sub ProcessGlobeCurrencyM2MSummaryRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim ClientIDRequest As ClientPosnRequest
        Dim AbstResp As New FuncResponse

        Try
            ClientIDRequest = New ClientPosnRequest
            ClientIDRequest = CType(Bytes2Struct(Bytes2Process, ClientIDRequest.GetType), ClientPosnRequest)

            AbstResp = g_oBusLogic.GlobeCurrencyM2MSummaryData(ClientIDRequest)

            If AbstResp.bStatus = True Then
                Dim Dt As New DataTable

                Dt = CType(AbstResp.oRetObject, DataTable)

                Dim stCurrM2MrResp As stGlobeCurrM2MDataRepsonse
                stCurrM2MrResp = New stGlobeCurrM2MDataRepsonse
                ReDim stCurrM2MrResp.stCurrM2MData(199)
                stCurrM2MrResp.Pktcount = CInt(Math.Ceiling(Dt.Rows.Count / 200))
                Dim Len As Integer
                For i As Integer = 0 To Dt.Rows.Count - 1
                    Len = i Mod 200
                    With stCurrM2MrResp.stCurrM2MData(Len)
                        .ClientCode = Dt.Rows(i)("ClientCode").ToString().Trim()
                        .ClientName = Dt.Rows(i)("ClientName").ToString().Trim()
                        .BranchID = Dt.Rows(i)("BranchID").ToString().Trim()
                        .Deposit = (CDbl(Dt.Rows(i)("Deposit")) * 100)
                        .TotalM2M = (CDbl(Dt.Rows(i)("TotalM2M")) * 100)
                        ' The source column is M2MPerC while the field is M2MPerc; a DataTable
                        ' column lookup by name ignores case unless the table is set to be
                        ' case-sensitive.
                        .M2MPerc = (CDbl(Dt.Rows(i)("M2MPerC")) * 100)
                        .TotalMargin = (CDbl(Dt.Rows(i)("TotalMargin")) * 100)
                        .MarginPerc = (CDbl(Dt.Rows(i)("MarginPerc")) * 100)
                    End With
                    If (i + 1) Mod 200 = 0 Then
                        If i <> Dt.Rows.Count - 1 Then
                            stCurrM2MrResp.Pktcount = stCurrM2MrResp.Pktcount - 1
                            ' Any Msgcd other than the old code is answered with the NEW code,
                            ' which covers the only other code the dispatcher sends here.
                            If Msgcd = MessageCodes.REQ_GLOBE_CURRENCY_M2M_SUMMARY Then
                                SendData2Clients(stCurrM2MrResp, xHawkEyeStructures.mdlStructures.MessageCodes.REQ_GLOBE_CURRENCY_M2M_SUMMARY, SocketID)
                            Else
                                SendData2Clients(stCurrM2MrResp, xHawkEyeStructures.mdlStructures.MessageCodes.REQ_GLOBE_CURRENCY_M2M_SUMMARY_NEW, SocketID)
                            End If
                            ReDim stCurrM2MrResp.stCurrM2MData(199)
                        End If
                    End If
                Next
                stCurrM2MrResp.Pktcount = 0
                If Msgcd = MessageCodes.REQ_GLOBE_CURRENCY_M2M_SUMMARY Then
                    SendData2Clients(stCurrM2MrResp, xHawkEyeStructures.mdlStructures.MessageCodes.REQ_GLOBE_CURRENCY_M2M_SUMMARY, SocketID)
                Else
                    SendData2Clients(stCurrM2MrResp, xHawkEyeStructures.mdlStructures.MessageCodes.REQ_GLOBE_CURRENCY_M2M_SUMMARY_NEW, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, AbstResp.Msg, Msgcd)
            End If

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, AbstResp.Msg, Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the Globe client-wise scrip-wise portfolio in stGlobeClwisescripwiseportfolioResponse
    ''' packets of 200 rows, using PktCount with the same count-down scheme as the other handlers
    ''' and the Req_GLOBE_ClWiseScripWisePortfolio reply code.
    ''' </summary>
    Public Sub ProcessGLOBEClWiseScripWisePortFolioRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim ClientIDRequest As ClientPosnRequest
        Dim AbstResp As FuncResponse

        Try
            ClientIDRequest = New ClientPosnRequest
            ClientIDRequest = CType(Bytes2Struct(Bytes2Process, ClientIDRequest.GetType), ClientPosnRequest)

            AbstResp = g_oBusLogic.GetGlClWiseScripWisePortfolioData(ClientIDRequest)

            If AbstResp.bStatus = True Then
                Dim Dt As New DataTable

                Dt = CType(AbstResp.oRetObject, DataTable)

                Dim stClWiseScripWisePortfolio As stGlobeClwisescripwiseportfolioResponse
                stClWiseScripWisePortfolio = New stGlobeClwisescripwiseportfolioResponse
                ReDim stClWiseScripWisePortfolio.Data(199)
                stClWiseScripWisePortfolio.PktCount = CInt(Math.Ceiling(Dt.Rows.Count / 200))
                Dim Len As Integer
                For i As Integer = 0 To Dt.Rows.Count - 1
                    Len = i Mod 200
                    With stClWiseScripWisePortfolio.Data(Len)
                        ' Text columns are copied with CStr and are not trimmed, and CStr throws
                        ' on a DBNull value.
                        .ClientCode = CStr(Dt.Rows(i)("ClientCode"))
                        .BranchID = CStr(Dt.Rows(i)("BranchID"))
                        .ClientName = CStr(Dt.Rows(i)("ClientName"))
                        .ScripName = CStr(Dt.Rows(i)("ScripName"))
                        ' Amounts here are converted to Single and not scaled by 100, unlike the
                        ' other reports, so 1234.56 is sent as 1234.56 at single precision and
                        ' NetQty as a Long.
                        .CurrLedBal = CSng(Dt.Rows(i)("CurrLedBal"))
                        .NetQty = CLng(Dt.Rows(i)("NetQty"))
                        .LiqValue = CSng(Dt.Rows(i)("LiqValue"))
                        .TotalStockVal = CSng(Dt.Rows(i)("TotalStockVal"))
                        .StockPerC = CSng(Dt.Rows(i)("StockPerC"))
                        .DebtPerC = CSng(Dt.Rows(i)("DebtPerC"))
                        ' Scripcode is optional; when the column is missing the field keeps its
                        ' default from the latest ReDim.
                        If Dt.Columns.IndexOf("Scripcode") <> -1 Then
                            .Scripcode = CStr(Dt.Rows(i)("Scripcode"))
                        End If

                    End With
                    If (i + 1) Mod 200 = 0 Then
                        If i <> Dt.Rows.Count - 1 Then
                            stClWiseScripWisePortfolio.PktCount = stClWiseScripWisePortfolio.PktCount - 1
                            SendData2Clients(stClWiseScripWisePortfolio, xHawkEyeStructures.mdlStructures.MessageCodes.Req_GLOBE_ClWiseScripWisePortfolio, SocketID)
                            ReDim stClWiseScripWisePortfolio.Data(199)
                        End If
                    End If
                Next
                stClWiseScripWisePortfolio.PktCount = 0
                SendData2Clients(stClWiseScripWisePortfolio, xHawkEyeStructures.mdlStructures.MessageCodes.Req_GLOBE_ClWiseScripWisePortfolio, SocketID)
            Else
                SendErrorMsg(SocketID, AbstResp.Msg, Msgcd)
            End If

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            ' The Catch sends a fixed text rather than the business layer's message.
            SendErrorMsg(SocketID, "Unable to Process ClientWise ScripWise Port Folio Request", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the TM report from TMReportData in stGlobeM2MDataRepsonse packets of 100 rows with
    ''' the REQ_TMREPORT_DATA code, using the M2M report's columns except that CurrTotalStock takes
    ''' NetFundBOD and no optional columns are read.
    ''' </summary>
    Public Sub ProcessTMReportRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim ClientIDRequest As ClientPosnRequest
        Dim AbstResp As New FuncResponse

        Try
            ClientIDRequest = New ClientPosnRequest
            ClientIDRequest = CType(Bytes2Struct(Bytes2Process, ClientIDRequest.GetType), ClientPosnRequest)

            AbstResp = g_oBusLogic.TMReportData(ClientIDRequest)

            If AbstResp.bStatus = True Then
                Dim Dt As New DataTable

                Dt = CType(AbstResp.oRetObject, DataTable)

                Dim stM2MData As stGlobeM2MDataRepsonse
                stM2MData = New stGlobeM2MDataRepsonse
                ReDim stM2MData.GlobeM2MData(99)
                stM2MData.Pktcount = CInt(Math.Ceiling(Dt.Rows.Count / 100))
                Dim Len As Integer
                For i As Integer = 0 To Dt.Rows.Count - 1
                    Len = i Mod 100
                    With stM2MData.GlobeM2MData(Len)
                        .BranchID = CStr(Dt.Rows(i)("BranchID")).Trim()
                        .ClientCode = CStr(Dt.Rows(i)("ClientCode")).Trim()
                        .ClientName = CStr(Dt.Rows(i)("ClientName")).Trim()
                        .Deposit = (CDbl(Dt.Rows(i)("Deposit")) * 100)
                        .TotalM2M = (CDbl(Dt.Rows(i)("MTM")) * 100)
                        .M2MPerC = (CDbl(Dt.Rows(i)("MTMPerc")) * 100)
                        .FNOMargin = (CDbl(Dt.Rows(i)("FNOMargin")) * 100)
                        .FNOUtilisationPerc = (CDbl(Dt.Rows(i)("FNOUtilisationPerc")) * 100)
                        .MarginPerc = (CDbl(Dt.Rows(i)("MarginPerc")) * 100)
                        .CurrLedBal = (CDbl(Dt.Rows(i)("CurrLedBal")) * 100)
                        .NetOpitionRisk = (CDbl(Dt.Rows(i)("NetOpitionRisk")) * 100)
                        .ApprovedStkMgnPerc = (CDbl(Dt.Rows(i)("ApprovedStkMgnPerc")) * 100)
                        .ApprovedStock = (CDbl(Dt.Rows(i)("ApprovedStock")) * 100)
                        ' CurrTotalStock carries NetFundBOD here, while
                        ' ProcessGlobeM2MReportRequest puts NetFundBOD into
                        ' FundsOnPositionRequired and fills CurrTotalStock from its own column.
                        .CurrTotalStock = (CDbl(Dt.Rows(i)("NetFundBOD")) * 100)
                        .ChequeRecd = (CDbl(Dt.Rows(i)("ChequeRecd")) * 100)
                        .NetFund = (CDbl(Dt.Rows(i)("NetFund")) * 100)
                        .Remarks = CStr(Dt.Rows(i)("Remarks")).Trim()
                    End With
                    If (i + 1) Mod 100 = 0 Then
                        If i <> Dt.Rows.Count - 1 Then
                            stM2MData.Pktcount = stM2MData.Pktcount - 1
                            SendData2Clients(stM2MData, xHawkEyeStructures.mdlStructures.MessageCodes.REQ_TMREPORT_DATA, SocketID)
                            ReDim stM2MData.GlobeM2MData(99)
                        End If
                    End If
                Next
                stM2MData.Pktcount = 0
                SendData2Clients(stM2MData, xHawkEyeStructures.mdlStructures.MessageCodes.REQ_TMREPORT_DATA, SocketID)
            Else
                SendErrorMsg(SocketID, AbstResp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, AbstResp.Msg, Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Converts one DataRow into a stGlobeClWiseScripWisePortfolioData. Ten columns are required;
    ''' the others are copied only when the row's table has them. An exception is logged and the
    ''' partly filled structure is still returned, so fields set before the failing column keep
    ''' their values, later ones stay at their defaults, and the caller packs that row as usual.
    ''' </summary>
    Private Function PopulateStructfromDr_ClWiseScripWisePortFolio(ByVal dr As DataRow) As xHawkEyeStructures.mdlStructures.stGlobeClWiseScripWisePortfolioData
        Dim stTempClWiseScripWisePortFolio As New xHawkEyeStructures.mdlStructures.stGlobeClWiseScripWisePortfolioData
        Try
            With stTempClWiseScripWisePortFolio
                .ClientCode = CStr(dr("ClientCode"))
                .BranchID = CStr(dr("BranchID"))
                .ClientName = CStr(dr("ClientName"))
                .ScripName = CStr(dr("ScripName"))
                ' Like the Globe portfolio handler, amounts are converted to Single without the
                ' 100 scaling used by the other reports.
                .CurrLedBal = CSng(dr("CurrLedBal"))
                .NetQty = CLng(dr("NetQty"))
                .LiqValue = CSng(dr("LiqValue"))
                .TotalStockVal = CSng(dr("TotalStockVal"))
                .StockPerC = CSng(dr("StockPerC"))
                .DebtPerC = CSng(dr("DebtPerC"))
                ' Each optional column is checked on the row's own table, so one helper serves
                ' result sets with or without the extended portfolio columns.
                If dr.Table.Columns.IndexOf("MktMovementPerc") <> -1 Then
                    .MktMovementPerc = CSng(dr("MktMovementPerc"))
                End If
                If dr.Table.Columns.IndexOf("BuyValue") <> -1 Then
                    .BuyValue = CSng(dr("BuyValue"))
                End If
                If dr.Table.Columns.IndexOf("SellValue") <> -1 Then
                    .SellValue = CSng(dr("SellValue"))
                End If
                If dr.Table.Columns.IndexOf("LedBal") <> -1 Then
                    .LedBal = CSng(dr("LedBal"))
                End If
                If dr.Table.Columns.IndexOf("SafetyCover") <> -1 Then
                    .SafetyCover = CSng(dr("SafetyCover"))
                End If
                If dr.Table.Columns.IndexOf("RiskPerc") <> -1 Then
                    .RiskPerc = CSng(dr("RiskPerc"))
                End If
                If dr.Table.Columns.IndexOf("ChequeRec") <> -1 Then
                    .ChequeRec = CSng(dr("ChequeRec"))
                End If
                If dr.Table.Columns.IndexOf("BOD") <> -1 Then
                    ' BOD is read as a Long, unlike the Single amounts around it.
                    .BOD = CLng(dr("BOD"))
                End If
                If dr.Table.Columns.IndexOf("BODLedBal") <> -1 Then
                    .BODLedBal = CSng(dr("BODLedBal"))
                End If
                If dr.Table.Columns.IndexOf("NetLiqValue") <> -1 Then
                    .NetLiqValue = CSng(dr("NetLiqValue"))
                End If
            End With
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
        Return stTempClWiseScripWisePortFolio
    End Function
    ''' <summary>
    ''' Sends the client-wise scrip-wise portfolio with a different framing from the other handlers:
    ''' packets of 200 records carry SendComp, which marks the last packet, and Recs, the number of
    ''' filled records, and they are written with SendMsg2Client and Struct2Bytes using the
    ''' request's own code.
    ''' </summary>
    Public Sub ProcessClWiseScripWisePortFolioRequest(ByVal BytesRecd() As Byte, ByVal iSocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim ClWiseScripWisePortFolioReq As New xHawkEyeStructures.mdlStructures.stClientPosnRequestNew
        Dim abfResponse As New ClassLibrary.mdlStructure.FuncResponse
        Dim dt As DataTable
        Dim stMsgs As xHawkEyeStructures.mdlStructures.stGlobeClwisescripwiseportfolioResponse
        Dim sFixMsg As Short
        Dim iMsgSend As Integer
        Dim dr As DataRow
        Dim i As Integer
        Try
            ' This request is decoded into stClientPosnRequestNew rather than the
            ' ClientPosnRequest used by every other handler in the module, so the client must send
            ' the newer layout for this code.
            ClWiseScripWisePortFolioReq = CType(Bytes2Struct(BytesRecd, ClWiseScripWisePortFolioReq.GetType), xHawkEyeStructures.mdlStructures.stClientPosnRequestNew)
            abfResponse = mdlCommon.g_oBusLogic.GetClWiseScripWisePortfolioData(ClWiseScripWisePortFolioReq)
            ' The cast happens before bStatus is checked; on a failed call dt is not used and
            ' SendDBError replies instead.
            dt = CType(abfResponse.oRetObject, DataTable)
            sFixMsg = 200
            stMsgs = New xHawkEyeStructures.mdlStructures.stGlobeClwisescripwiseportfolioResponse
            ' sFixMsg - 1 gives indices 0 to 199, so one packet holds exactly sFixMsg records.
            ReDim stMsgs.Data(sFixMsg - 1)
            stMsgs.SendComp = False
            ' Recs stays at 200 for every full packet and is lowered only for a short final
            ' packet.
            stMsgs.Recs = sFixMsg
            Dim iCount As Integer
            If abfResponse.bStatus = True Then
                ' A missing table and a table with no rows are treated the same way: both take the
                ' single empty-reply branch below.
                If dt Is Nothing OrElse dt.Rows.Count <= 0 Then
                    iCount = 0
                Else
                    iCount = 1
                End If
                ' The Integer is converted to Boolean here, so 1 takes the data branch and 0 the
                ' empty-reply branch.
                If iCount Then
                    iMsgSend = 0
                    For i = 0 To dt.Rows.Count - 1
                        dr = dt.Rows(i)
                        ' Each row goes through the helper, so a bad value in one row is logged
                        ' there and that row is still packed rather than ending the stream.
                        stMsgs.Data(iMsgSend) = PopulateStructfromDr_ClWiseScripWisePortFolio(dr)
                        iMsgSend = iMsgSend + 1
                        ' A full packet is sent as soon as its 200th record is filled, and the
                        ' count restarts at 0 for the next packet.
                        If iMsgSend = sFixMsg Then
                            ' SendComp is True only when this full packet also holds the table's
                            ' last row: with 400 rows the second packet is flagged complete and
                            ' nothing follows, while with 450 rows both full packets go out with
                            ' False.
                            stMsgs.SendComp = (dt.Rows.Count = (i + 1))
                            SendMsg2Client(iSocketID, Struct2Bytes(stMsgs), MsgCd)
                            iMsgSend = 0
                            ' A fresh array keeps records of the previous packet out of the unused
                            ' slots of a short final packet.
                            ReDim stMsgs.Data(sFixMsg - 1)
                        End If
                    Next
                    ' Sends the leftover records: with 450 rows this third packet has Recs = 50
                    ' and SendComp = True, and its slots from 50 onward hold default values.
                    If iMsgSend > 0 Then
                        stMsgs.SendComp = True
                        stMsgs.Recs = CShort(iMsgSend)
                        SendMsg2Client(iSocketID, Struct2Bytes(stMsgs), MsgCd)
                    End If
                Else
                    ' With no rows the client receives one packet flagged complete whose first
                    ' record has an empty client code.
                    With stMsgs.Data(0)
                        .ClientCode = "" 'NIL FOR THIS DAY.
                    End With
                    stMsgs.SendComp = True
                    SendMsg2Client(iSocketID, Struct2Bytes(stMsgs), MsgCd)
                End If
            Else
                ' A failed business call is answered with SendDBError instead of the business
                ' layer's message text.
                SendDBError(MsgCd, iSocketID)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            ' Exceptions use SendExcepError; records already sent before the failure are not
            ' recalled.
            SendExcepError(MsgCd, iSocketID)
        End Try
    End Sub

    ''' <summary>
    ''' Calls the same GlobeM2MReportData as ProcessGlobeM2MReportRequest and packs 100 rows per
    ''' packet under the count-down scheme, but reads only ComNetFund and CurNetFund as optional
    ''' columns, never fills CDSMargin, TotalMargin, FundsOnPositionRequired or Expenses, and
    ''' replies with Req_GlobeM2MReportData_New.
    ''' </summary>
    Public Sub ProcessGlobeM2MReportNewRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim ClientIDRequest As ClientPosnRequest
        Dim AbstResp As New FuncResponse

        Try
            ClientIDRequest = New ClientPosnRequest
            ClientIDRequest = CType(Bytes2Struct(Bytes2Process, ClientIDRequest.GetType), ClientPosnRequest)

            AbstResp = g_oBusLogic.GlobeM2MReportData(ClientIDRequest)

            If AbstResp.bStatus = True Then
                Dim Dt As New DataTable

                Dt = CType(AbstResp.oRetObject, DataTable)

                Dim stM2MData As stGlobeM2MDataRepsonse
                stM2MData = New stGlobeM2MDataRepsonse
                ReDim stM2MData.GlobeM2MData(99)
                stM2MData.Pktcount = CInt(Math.Ceiling(Dt.Rows.Count / 100))
                Dim Len As Integer
                For i As Integer = 0 To Dt.Rows.Count - 1
                    Len = i Mod 100
                    With stM2MData.GlobeM2MData(Len)
                        .BranchID = CStr(Dt.Rows(i)("BranchID")).Trim()
                        .ClientCode = CStr(Dt.Rows(i)("ClientCode")).Trim()
                        .ClientName = CStr(Dt.Rows(i)("ClientName")).Trim()
                        .Deposit = (CDbl(Dt.Rows(i)("Deposit")) * 100)
                        .TotalM2M = (CDbl(Dt.Rows(i)("MTM")) * 100)
                        .M2MPerC = (CDbl(Dt.Rows(i)("MTMPerc")) * 100)
                        .FNOMargin = (CDbl(Dt.Rows(i)("FNOMargin")) * 100)
                        .FNOUtilisationPerc = (CDbl(Dt.Rows(i)("FNOUtilisationPerc")) * 100)
                        .MarginPerc = (CDbl(Dt.Rows(i)("MarginPerc")) * 100)
                        .CurrLedBal = (CDbl(Dt.Rows(i)("CurrLedBal")) * 100)
                        .NetOpitionRisk = (CDbl(Dt.Rows(i)("NetOpitionRisk")) * 100)
                        .ApprovedStkMgnPerc = (CDbl(Dt.Rows(i)("ApprovedStkMgnPerc")) * 100)
                        .ApprovedStock = (CDbl(Dt.Rows(i)("ApprovedStock")) * 100)
                        .CurrTotalStock = (CDbl(Dt.Rows(i)("CurrTotalStock")) * 100)
                        .ChequeRecd = (CDbl(Dt.Rows(i)("ChequeRecd")) * 100)
                        .NetFund = (CDbl(Dt.Rows(i)("NetFund")) * 100)
                        .Remarks = CStr(Dt.Rows(i)("Remarks")).Trim()
                        If Dt.Columns.IndexOf("ComNetFund") <> -1 Then
                            .ComNetFund = (CDbl(Dt.Rows(i)("ComNetFund")) * 100)
                        End If
                        If Dt.Columns.IndexOf("CurNetFund") <> -1 Then
                            .CurNetFund = (CDbl(Dt.Rows(i)("CurNetFund")) * 100)
                        End If

                    End With
                    If (i + 1) Mod 100 = 0 Then
                        If i <> Dt.Rows.Count - 1 Then
                            stM2MData.Pktcount = stM2MData.Pktcount - 1
                            SendData2Clients(stM2MData, xHawkEyeStructures.mdlStructures.MessageCodes.Req_GlobeM2MReportData_New, SocketID)
                            ReDim stM2MData.GlobeM2MData(99)
                        End If
                    End If
                Next
                stM2MData.Pktcount = 0
                SendData2Clients(stM2MData, xHawkEyeStructures.mdlStructures.MessageCodes.Req_GlobeM2MReportData_New, SocketID)
            Else
                SendErrorMsg(SocketID, AbstResp.Msg, Msgcd)
            End If

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, AbstResp.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Builds TM turnover for the BSE, NSE, NSE F&amp;O, commodity and commodity F&amp;O segments
    ''' in TradePositionRes packets of 50 rows. ClientCode carries TMCode, ClientName carries
    ''' TMName, TradedQty carries TotalTrades, TradeNo carries turnover times 100 and TradePrice
    ''' carries the percentage times 100.
    ''' </summary>
    Public Sub ProcessTMTurnOverRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal sSegment As String, ByVal MsgCd As MessageCodes)
        Dim PositionRequest As ClientPosnRequest
        Dim AtPosnData As DataTable
        Dim BbResponse As FuncResponse
        Dim dt As DataTable
        Dim stTradePosRes As TradePositionRes
        Dim iCount As Integer
        Try
            PositionRequest = New ClientPosnRequest
            PositionRequest = CType(Bytes2Struct(Bytes2Process, PositionRequest.GetType), ClientPosnRequest)

            ' The segment comes from the dispatcher and overwrites whatever Segment value the
            ' client put in the request, so GetTMTOver always sees the dispatcher's letter.
            PositionRequest.Segment = sSegment.Trim()
            AtPosnData = New DataTable
            BbResponse = g_oBusLogic.GetTMTOver(PositionRequest)
            If BbResponse.bStatus = True Then

                dt = New DataTable
                dt = CType(BbResponse.oRetObject, DataTable)

                stTradePosRes = New TradePositionRes
                ReDim stTradePosRes.TradePos(49)
                ' 50 rows per packet: 120 rows give a count of 3, and the packets go out after
                ' rows 49 and 99 with 2 and 1, then rows 100 to 119 with 0.
                stTradePosRes.Pktcount = CInt(Math.Ceiling(dt.Rows.Count / 50))

                For i As Integer = 0 To dt.Rows.Count - 1
                    iCount = i Mod 50
                    stTradePosRes.TradePos(iCount).ClientCode = dt.Rows(i)("TMCode").ToString()
                    ' When the result set has no TMName column the name is set to an empty string,
                    ' so the client receives an empty name.
                    If dt.Columns.IndexOf("TMName") <> -1 Then
                        stTradePosRes.TradePos(iCount).ClientName = dt.Rows(i)("TMName").ToString()
                    Else
                        stTradePosRes.TradePos(iCount).ClientName = ""
                    End If
                    stTradePosRes.TradePos(iCount).TradedQty = CLng(dt.Rows(i)("TotalTrades"))
                    ' A turnover of 2500000.75 is sent as 250000075, and a 3.5 percent share as
                    ' 350 in TradePrice.
                    stTradePosRes.TradePos(iCount).TradeNo = CDbl(dt.Rows(i)("TOver")) * 100
                    stTradePosRes.TradePos(iCount).TradePrice = CDbl(dt.Rows(i)("PerCen")) * 100

                    If (i + 1) Mod 50 = 0 Then
                        If i <> dt.Rows.Count - 1 Then
                            stTradePosRes.Pktcount = stTradePosRes.Pktcount - 1
                            ' The reply code is chosen from the segment letter; the dispatcher
                            ' passes only the five letters handled here, and a letter outside them
                            ' would send no packet at all.
                            If sSegment = "B" Then
                                SendData2Clients(stTradePosRes, xHawkEyeStructures.mdlStructures.MessageCodes.Req_TMTurnOver_Bse, SocketID)
                            ElseIf sSegment = "N" Then
                                SendData2Clients(stTradePosRes, xHawkEyeStructures.mdlStructures.MessageCodes.Req_TMTurnOver_NSE, SocketID)
                            ElseIf sSegment = "C" Then
                                SendData2Clients(stTradePosRes, xHawkEyeStructures.mdlStructures.MessageCodes.REQ_TMTURNOVER_COMM, SocketID)
                            ElseIf sSegment = "F" Then
                                SendData2Clients(stTradePosRes, xHawkEyeStructures.mdlStructures.MessageCodes.Req_TMTurnOver_NSEFO, SocketID)
                            ElseIf sSegment = "CF" Then
                                SendData2Clients(stTradePosRes, xHawkEyeStructures.mdlStructures.MessageCodes.REQ_TMTURNOVER_COMMFO, SocketID)
                            End If
                            ReDim stTradePosRes.TradePos(49)
                        End If
                    End If
                Next
                ' The final packet carries 0 and goes out under the same segment-to-code mapping
                ' as the packets sent inside the loop.
                stTradePosRes.Pktcount = 0
                If sSegment = "B" Then
                    SendData2Clients(stTradePosRes, xHawkEyeStructures.mdlStructures.MessageCodes.Req_TMTurnOver_Bse, SocketID)
                ElseIf sSegment = "N" Then
                    SendData2Clients(stTradePosRes, xHawkEyeStructures.mdlStructures.MessageCodes.Req_TMTurnOver_NSE, SocketID)
                ElseIf sSegment = "C" Then
                    SendData2Clients(stTradePosRes, xHawkEyeStructures.mdlStructures.MessageCodes.REQ_TMTURNOVER_COMM, SocketID)
                ElseIf sSegment = "F" Then
                    SendData2Clients(stTradePosRes, xHawkEyeStructures.mdlStructures.MessageCodes.Req_TMTurnOver_NSEFO, SocketID)
                ElseIf sSegment = "CF" Then
                    SendData2Clients(stTradePosRes, xHawkEyeStructures.mdlStructures.MessageCodes.REQ_TMTURNOVER_COMMFO, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, BbResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process  TM TurnOver Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Same packet layout, 50-row packets and count-down scheme as ProcessTMTurnOverRequest, but
    ''' for currency turnover through GetTMNSECurrTO; M selects the REQ_TMTURNOVER_CURRM code and N
    ''' selects REQ_TMTURNOVER_CURRN.
    ''' </summary>
    Public Sub ProcessTMCurrTORequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal sSegment As String, ByVal MsgCd As MessageCodes)
        Dim PositionRequest As ClientPosnRequest
        Dim AtPosnData As DataTable
        Dim BbResponse As FuncResponse
        Dim dt As DataTable
        Dim stTradePosRes As TradePositionRes
        Dim iCount As Integer
        Try
            PositionRequest = New ClientPosnRequest
            PositionRequest = CType(Bytes2Struct(Bytes2Process, PositionRequest.GetType), ClientPosnRequest)

            ' Overwrites the client's Segment with the dispatcher's letter before the business
            ' call, as in the equity turnover handler.
            PositionRequest.Segment = sSegment.Trim()
            AtPosnData = New DataTable
            BbResponse = g_oBusLogic.GetTMNSECurrTO(PositionRequest)
            If BbResponse.bStatus = True Then

                dt = New DataTable
                dt = CType(BbResponse.oRetObject, DataTable)

                stTradePosRes = New TradePositionRes
                ReDim stTradePosRes.TradePos(49)
                stTradePosRes.Pktcount = CInt(Math.Ceiling(dt.Rows.Count / 50))

                For i As Integer = 0 To dt.Rows.Count - 1
                    iCount = i Mod 50
                    stTradePosRes.TradePos(iCount).ClientCode = dt.Rows(i)("TMCode").ToString()
                    If dt.Columns.IndexOf("TMName") <> -1 Then
                        stTradePosRes.TradePos(iCount).ClientName = dt.Rows(i)("TMName").ToString()
                    Else
                        stTradePosRes.TradePos(iCount).ClientName = ""
                    End If
                    stTradePosRes.TradePos(iCount).TradedQty = CLng(dt.Rows(i)("TotalTrades"))
                    stTradePosRes.TradePos(iCount).TradeNo = CDbl(dt.Rows(i)("TOver")) * 100
                    stTradePosRes.TradePos(iCount).TradePrice = CDbl(dt.Rows(i)("PerCen")) * 100

                    If (i + 1) Mod 50 = 0 Then
                        If i <> dt.Rows.Count - 1 Then
                            stTradePosRes.Pktcount = stTradePosRes.Pktcount - 1
                            ' Only M and N have a reply code here; the dispatcher passes no other
                            ' letter to this handler.
                            If sSegment = "M" Then
                                SendData2Clients(stTradePosRes, xHawkEyeStructures.mdlStructures.MessageCodes.REQ_TMTURNOVER_CURRM, SocketID)
                            ElseIf sSegment = "N" Then
                                SendData2Clients(stTradePosRes, xHawkEyeStructures.mdlStructures.MessageCodes.REQ_TMTURNOVER_CURRN, SocketID)
                            End If
                            ReDim stTradePosRes.TradePos(49)
                        End If
                    End If
                Next
                stTradePosRes.Pktcount = 0
                If sSegment = "M" Then
                    SendData2Clients(stTradePosRes, xHawkEyeStructures.mdlStructures.MessageCodes.REQ_TMTURNOVER_CURRM, SocketID)
                ElseIf sSegment = "N" Then
                    SendData2Clients(stTradePosRes, xHawkEyeStructures.mdlStructures.MessageCodes.REQ_TMTURNOVER_CURRN, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, BbResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process TM TurnOver Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Customer commodity turnover through GetCustTMCommTOver with the same 50-row layout; M maps
    ''' to REQ_TMCOMMTURNOVER_MCDX and N to REQ_TMCOMMTURNOVER_NSECOMM.
    ''' </summary>
    Public Sub ProcessTMCommTORequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal sSegment As String, ByVal MsgCd As MessageCodes)
        Dim PositionRequest As ClientPosnRequest
        Dim AtPosnData As DataTable
        Dim BbResponse As FuncResponse
        Dim dt As DataTable
        Dim stTradePosRes As TradePositionRes
        Dim iCount As Integer
        Try
            PositionRequest = New ClientPosnRequest
            PositionRequest = CType(Bytes2Struct(Bytes2Process, PositionRequest.GetType), ClientPosnRequest)

            PositionRequest.Segment = sSegment.Trim()
            AtPosnData = New DataTable
            BbResponse = g_oBusLogic.GetCustTMCommTOver(PositionRequest)
            If BbResponse.bStatus = True Then

                dt = New DataTable
                dt = CType(BbResponse.oRetObject, DataTable)

                stTradePosRes = New TradePositionRes
                ReDim stTradePosRes.TradePos(49)
                stTradePosRes.Pktcount = CInt(Math.Ceiling(dt.Rows.Count / 50))

                For i As Integer = 0 To dt.Rows.Count - 1
                    iCount = i Mod 50
                    stTradePosRes.TradePos(iCount).ClientCode = dt.Rows(i)("TMCode").ToString()
                    ' Without a TMName column, ClientName is left at the default it got from the
                    ' latest ReDim rather than being set to an empty string as the other turnover
                    ' handlers do.
                    If dt.Columns.IndexOf("TMName") <> -1 Then
                        stTradePosRes.TradePos(iCount).ClientName = dt.Rows(i)("TMName").ToString()
                    End If
                    stTradePosRes.TradePos(iCount).TradedQty = CLng(dt.Rows(i)("TotalTrades"))
                    stTradePosRes.TradePos(iCount).TradeNo = CDbl(dt.Rows(i)("TOver")) * 100
                    stTradePosRes.TradePos(iCount).TradePrice = CDbl(dt.Rows(i)("PerCen")) * 100

                    If (i + 1) Mod 50 = 0 Then
                        If i <> dt.Rows.Count - 1 Then
                            stTradePosRes.Pktcount = stTradePosRes.Pktcount - 1
                            If sSegment = "M" Then
                                SendData2Clients(stTradePosRes, xHawkEyeStructures.mdlStructures.MessageCodes.REQ_TMCOMMTURNOVER_MCDX, SocketID)
                            ElseIf sSegment = "N" Then
                                SendData2Clients(stTradePosRes, xHawkEyeStructures.mdlStructures.MessageCodes.REQ_TMCOMMTURNOVER_NSECOMM, SocketID)
                            End If
                            ReDim stTradePosRes.TradePos(49)
                        End If
                    End If
                Next
                stTradePosRes.Pktcount = 0
                If sSegment = "M" Then
                    SendData2Clients(stTradePosRes, xHawkEyeStructures.mdlStructures.MessageCodes.REQ_TMCOMMTURNOVER_MCDX, SocketID)
                ElseIf sSegment = "N" Then
                    SendData2Clients(stTradePosRes, xHawkEyeStructures.mdlStructures.MessageCodes.REQ_TMCOMMTURNOVER_NSECOMM, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, BbResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process TM TurnOver Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the stress point report in stJMMarginRepIResponse packets of 20 rows. Unlike the
    ''' handlers above, the packet count is kept in a local, written into the structure before each
    ''' send and decremented after it.
    ''' </summary>
    Public Sub ProcessStressPointRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim ClientIDRequest As ClientPosnRequest
        Dim AbstResp As FuncResponse
        AbstResp = New FuncResponse

        Try
            ClientIDRequest = New ClientPosnRequest
            ClientIDRequest = CType(Bytes2Struct(Bytes2Process, ClientIDRequest.GetType), ClientPosnRequest)

            AbstResp = g_oBusLogic.GetStressPointReportData(ClientIDRequest)

            If AbstResp.bStatus = True Then
                Dim dt As DataTable
                Dim iPktCount As Integer
                dt = CType(AbstResp.oRetObject, DataTable)

                Dim stMrgRep As New stJMMarginRepIResponse

                ' 20 rows per packet: 45 rows give Ceiling(2.25) = 3.
                iPktCount = CInt(Math.Ceiling(dt.Rows.Count / 20))
                ReDim stMrgRep.stJMMrgRepIData(19)
                Dim iLen As Integer
                For i As Integer = 0 To dt.Rows.Count - 1
                    iLen = i Mod 20
                    With stMrgRep.stJMMrgRepIData(iLen)
                        ' All text columns use CStr, so a DBNull in any of them throws and ends
                        ' the stream with an error message.
                        .BranchName = CStr(dt.Rows(i)("BranchName"))
                        .ClientCode = CStr(dt.Rows(i)("ClientCode"))
                        .ClientName = CStr(dt.Rows(i)("ClientName"))
                        .Deposit = CDbl(dt.Rows(i)("Deposit")) * 100
                        .FNOMTM = CDbl(dt.Rows(i)("FutMTM")) * 100
                        .OptBSPrem = CDbl(dt.Rows(i)("OptBSPrem")) * 100
                        ' OptBuyPrem carries the OptLiqVal column and OptSellPrem carries NetFund,
                        ' so the field names do not describe what the client receives.
                        .OptBuyPrem = CDbl(dt.Rows(i)("OptLiqVal")) * 100
                        .OptSellPrem = CDbl(dt.Rows(i)("NetFund")) * 100
                        ' The four bull/bear values are sent as text without scaling, while
                        ' StressPt is converted to a Long.
                        .BullBearRat = CStr(dt.Rows(i)("BullBearRat"))
                        .BullBearQty = CStr(dt.Rows(i)("BullBearQty"))
                        .BullBearV = CStr(dt.Rows(i)("BullBearV"))
                        .BullBearValue = CStr(dt.Rows(i)("BullBearVal"))
                        .StressPt = CLng(dt.Rows(i)("StressPt"))
                        .InitSpanMgn = CDbl(dt.Rows(i)("SpanMgn")) * 100

                    End With
                    If (i + 1) Mod 20 = 0 Then
                        If i <> dt.Rows.Count - 1 Then
                            ' The count is written before it is lowered: with 45 rows the packets
                            ' after rows 19 and 39 go out with 3 and 2, and the closing step below
                            ' brings the final packet to 0.
                            stMrgRep.Pktcount = iPktCount
                            SendData2Clients(stMrgRep, xHawkEyeStructures.mdlStructures.MessageCodes.REQ_STRESSPOINTREPORT, SocketID)
                            ReDim stMrgRep.stJMMrgRepIData(19)
                            iPktCount = iPktCount - 1
                        End If
                    End If
                Next
                ' At this point one packet is always left over for any non-empty table, so this
                ' closing decrement sets the count to 0 for the last packet. An empty table is
                ' already at 0.
                If iPktCount > 0 Then iPktCount = iPktCount - 1
                stMrgRep.Pktcount = iPktCount
                SendData2Clients(stMrgRep, xHawkEyeStructures.mdlStructures.MessageCodes.REQ_STRESSPOINTREPORT, SocketID)
            Else
                SendErrorMsg(SocketID, AbstResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, AbstResp.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Builds user-id-wise turnover limits in stGlobeUseIDTOResponse packets of 120 rows, using the
    ''' same set-then-decrement count as ProcessStressPointRequest and the Req_userIdWiseTo reply
    ''' code.
    ''' </summary>
    Public Sub ProcessGlobeUserIdwiseTORequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim ClientIDRequest As ClientPosnRequest
        Dim AbstResp As FuncResponse
        AbstResp = New FuncResponse

        Try
            ClientIDRequest = New ClientPosnRequest
            ClientIDRequest = CType(Bytes2Struct(Bytes2Process, ClientIDRequest.GetType), ClientPosnRequest)

            AbstResp = g_oBusLogic.GetGlobeUserIdwiseTOData(ClientIDRequest)

            If AbstResp.bStatus = True Then
                Dim dt As DataTable
                Dim iPktCount As Integer
                dt = CType(AbstResp.oRetObject, DataTable)

                Dim stMrgRep As New stGlobeUseIDTOResponse

                iPktCount = CInt(Math.Ceiling(dt.Rows.Count / 120))
                ReDim stMrgRep.stGlobeUseIDData(119)
                Dim iLen As Integer
                For i As Integer = 0 To dt.Rows.Count - 1
                    iLen = i Mod 120
                    With stMrgRep.stGlobeUseIDData(iLen)
                        .Segment = CStr(dt.Rows(i)("Segment"))
                        .UserID = CStr(dt.Rows(i)("UserID"))
                        ' Limits, used limits and aged percentages for buy and sell are all scaled
                        ' by 100; Segment and UserID are copied as text with CStr.
                        .BuyLimit = CDbl(dt.Rows(i)("BuyLimit")) * 100
                        .BuyUsedLimit = CDbl(dt.Rows(i)("BuyUsedLimit")) * 100
                        .BuyAgedPerc = CDbl(dt.Rows(i)("BuyAgedPerc")) * 100
                        .SellLimit = CDbl(dt.Rows(i)("SellLimit")) * 100
                        .SellUsedLimit = CDbl(dt.Rows(i)("SellUsedLimit")) * 100
                        .SellAgedPerc = CDbl(dt.Rows(i)("SellAgedPerc")) * 100
                    End With
                    If (i + 1) Mod 120 = 0 Then
                        If i <> dt.Rows.Count - 1 Then
                            ' With 130 rows the count starts at 2, the packet after row 119 goes
                            ' out with 2, and the local drops to 1.
                            stMrgRep.Pktcount = iPktCount
                            SendData2Clients(stMrgRep, xHawkEyeStructures.mdlStructures.MessageCodes.Req_userIdWiseTo, SocketID)
                            ReDim stMrgRep.stGlobeUseIDData(119)
                            iPktCount = iPktCount - 1
                        End If
                    End If
                Next
                ' For a non-empty table one packet is still pending here, so this decrement brings
                ' the count to 0 for it: 130 rows go from 1 to 0, and 120 rows, never decremented
                ' in the loop, go from 1 to 0.
                iPktCount = iPktCount - 1
                stMrgRep.Pktcount = iPktCount
                SendData2Clients(stMrgRep, xHawkEyeStructures.mdlStructures.MessageCodes.Req_userIdWiseTo, SocketID)
            Else
                SendErrorMsg(SocketID, AbstResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, AbstResp.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the max margin utilization report in stGlobeMaxMgnUtiResponse packets of 120 rows,
    ''' with the same set-then-decrement count as the user-id turnover handler and the
    ''' Req_MaxMgnUtiData reply code.
    ''' </summary>
    Public Sub ProcessGlobeMaxMgnUtilizationRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim ClientIDRequest As ClientPosnRequest
        Dim AbstResp As FuncResponse
        AbstResp = New FuncResponse

        Try
            ClientIDRequest = New ClientPosnRequest
            ClientIDRequest = CType(Bytes2Struct(Bytes2Process, ClientIDRequest.GetType), ClientPosnRequest)

            AbstResp = g_oBusLogic.GetGlobeMaxMgnUtilizationData(ClientIDRequest)

            If AbstResp.bStatus = True Then
                Dim dt As DataTable
                Dim iPktCount As Integer
                dt = CType(AbstResp.oRetObject, DataTable)

                Dim stMrgRep As New stGlobeMaxMgnUtiResponse

                iPktCount = CInt(Math.Ceiling(dt.Rows.Count / 120))
                ' The array member is named stGlobeUseIDData here too, but it belongs to
                ' stGlobeMaxMgnUtiResponse and holds margin records, not user-id records.
                ReDim stMrgRep.stGlobeUseIDData(119)
                Dim iLen As Integer
                For i As Integer = 0 To dt.Rows.Count - 1
                    iLen = i Mod 120
                    With stMrgRep.stGlobeUseIDData(iLen)
                        .Membercode = CStr(dt.Rows(i)("MemberCode"))
                        ' Segment is optional; a missing column gives an empty string rather than
                        ' the default left by ReDim.
                        If dt.Columns.IndexOf("Segment") <> -1 Then
                            .Segment = CStr(dt.Rows(i)("Segment"))
                        Else
                            .Segment = ""
                        End If
                        .Limit = CDbl(dt.Rows(i)("Limit")) * 100
                        .Span = CDbl(dt.Rows(i)("Span")) * 100
                        .Exposure = CDbl(dt.Rows(i)("Exposure")) * 100
                        .SpanPerc = CDbl(dt.Rows(i)("SpanPerc")) * 100
                        ' CDate converts the Time column to a Date; a DBNull or unparsable value
                        ' throws into the Catch.
                        .Time = CDate(dt.Rows(i)("Time"))
                        .SpanHigh = CDbl(dt.Rows(i)("SpanHigh")) * 100
                        .ExpHigh = CDbl(dt.Rows(i)("ExpHigh")) * 100
                        ' TotSpanExpHigh is copied only when the column exists and otherwise stays
                        ' at its default from the latest ReDim.
                        If dt.Columns.IndexOf("TotSpanExpHigh") <> -1 Then
                            .TotSpanExpHigh = CDbl(dt.Rows(i)("TotSpanExpHigh")) * 100
                        End If
                    End With
                    If (i + 1) Mod 120 = 0 Then
                        If i <> dt.Rows.Count - 1 Then
                            stMrgRep.Pktcount = iPktCount
                            SendData2Clients(stMrgRep, xHawkEyeStructures.mdlStructures.MessageCodes.Req_MaxMgnUtiData, SocketID)
                            ReDim stMrgRep.stGlobeUseIDData(119)
                            iPktCount = iPktCount - 1
                        End If
                    End If
                Next
                ' As in the user-id turnover handler, this brings the count for the last pending
                ' packet of a non-empty table down to 0 before the final send.
                iPktCount = iPktCount - 1
                stMrgRep.Pktcount = iPktCount
                SendData2Clients(stMrgRep, xHawkEyeStructures.mdlStructures.MessageCodes.Req_MaxMgnUtiData, SocketID)
            Else
                SendErrorMsg(SocketID, AbstResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, AbstResp.Msg, MsgCd)
        End Try
    End Sub
End Module
