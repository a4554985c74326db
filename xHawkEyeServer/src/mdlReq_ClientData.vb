' Routes client-data request codes to their handlers through a chain of group dispatchers covering
' trades, turnover, summaries, terminals, groups, profit and loss, branch summaries and
' miscellaneous client lookups. Each group dispatcher returns True when it recognises the message
' code and has called its handler, and False when the code is not in its group. The public entry
' point tries the groups in a fixed order and stops at the first that claims the code. Most
' handlers receive a short type string that selects a variant of the same report, such as "B",
' "N", "F", "C" or "CF".
Imports ClassLibrary.mdlCommon
Imports xHawkEyeStructures.mdlStructures
Public Module mdlReq_ClientData
    ''' <summary>
    ''' Returns False only when no group dispatcher claims the code, so the caller can pass the
    ''' request to another module. Starting from False is what lets the first dispatcher in the
    ''' chain run at all.
    ''' </summary>
    Public Function ProcessBytesResClientDataMenu(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes) As Boolean
        'Default is False at beginning
        ProcessBytesResClientDataMenu = False
        Try

            ' Each line runs only while the result is still False, so once a group returns True
            ' the remaining dispatchers are skipped. The same message code is never handled twice.
            If ProcessBytesResClientDataMenu = False Then ProcessBytesResClientDataMenu = ProcessBytesResClTradeData(BytesRes, SocketID, Msgcd)
            If ProcessBytesResClientDataMenu = False Then ProcessBytesResClientDataMenu = ProcessBytesResClTOData(BytesRes, SocketID, Msgcd)
            If ProcessBytesResClientDataMenu = False Then ProcessBytesResClientDataMenu = ProcessBytesResClSummaryData(BytesRes, SocketID, Msgcd)
            If ProcessBytesResClientDataMenu = False Then ProcessBytesResClientDataMenu = ProcessBytesResClTerminalData(BytesRes, SocketID, Msgcd)
            If ProcessBytesResClientDataMenu = False Then ProcessBytesResClientDataMenu = ProcessBytesResClGroupData(BytesRes, SocketID, Msgcd)
            If ProcessBytesResClientDataMenu = False Then ProcessBytesResClientDataMenu = ProcessBytesResClProfitLossData(BytesRes, SocketID, Msgcd)
            If ProcessBytesResClientDataMenu = False Then ProcessBytesResClientDataMenu = ProcessBytesResClBrSummaryData(BytesRes, SocketID, Msgcd)
            If ProcessBytesResClientDataMenu = False Then ProcessBytesResClientDataMenu = ProcessBytesResClOtherData(BytesRes, SocketID, Msgcd)
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Trade-list requests all use one handler and differ only in the type string: buy "TB", sell
    ''' "TN", all "TD", and buy/sell exposure "BD".
    ''' </summary>
    Private Function ProcessBytesResClTradeData(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes) As Boolean
        'Default is True at beginning
        ProcessBytesResClTradeData = True
        Try
            'Based on the Request call the related sub/function
            Select Case Msgcd
                Case MessageCodes.ClBuyTrades
                    ProcessCustTradesRequest(BytesRes, SocketID, "TB", Msgcd)
                    ' After the trade list has been processed for the same socket, the last trade
                    ' time is handled from the same request bytes.
                    ProcessLastTradeTime(BytesRes, SocketID, Msgcd)
                Case MessageCodes.ClSellTrades
                    ProcessCustTradesRequest(BytesRes, SocketID, "TN", Msgcd)
                    ProcessLastTradeTime(BytesRes, SocketID, Msgcd)
                Case MessageCodes.ClAllTrades
                    ProcessCustTradesRequest(BytesRes, SocketID, "TD", Msgcd)
                    ProcessLastTradeTime(BytesRes, SocketID, Msgcd)
                Case MessageCodes.ClBSExposureReq
                    ProcessCustTradesRequest(BytesRes, SocketID, "BD", Msgcd)
                    ProcessLastTradeTime(BytesRes, SocketID, Msgcd)
                Case Else
                    'No appropriate message code failed
                    ProcessBytesResClTradeData = False
            End Select
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Function


    ''' <summary>
    ''' Turnover requests share one handler. The code maps buy to "B", sell to "N", F&amp;O to "F",
    ''' cash to "C" and total to "CF".
    ''' </summary>
    Private Function ProcessBytesResClTOData(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes) As Boolean
        'Default is True at beginning
        ProcessBytesResClTOData = True
        Try
            'Based on the Request call the related sub/function
            Select Case Msgcd
                Case MessageCodes.ClBuyTOver
                    ProcessCustTOverRequest(BytesRes, SocketID, "B", Msgcd)
                Case MessageCodes.ClSellTOver
                    ProcessCustTOverRequest(BytesRes, SocketID, "N", Msgcd)
                Case MessageCodes.ClFNOTOver
                    ProcessCustTOverRequest(BytesRes, SocketID, "F", Msgcd)
                Case MessageCodes.ClCashTOver
                    ProcessCustTOverRequest(BytesRes, SocketID, "C", Msgcd)
                Case MessageCodes.ClTotalTOver
                    ProcessCustTOverRequest(BytesRes, SocketID, "CF", Msgcd)
                Case Else
                    'No appropriate message code failed
                    ProcessBytesResClTOData = False
            End Select
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Most summary codes go to ProcessClientSummaryRequest with the same letters as turnover, plus
    ''' "NB" for the top summary and "CFN" for the custom cash and F&amp;O combined summary.
    ''' </summary>
    Private Function ProcessBytesResClSummaryData(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes) As Boolean
        'Default is True at beginning
        ProcessBytesResClSummaryData = True
        Try
            'Based on the Request call the related sub/function
            Select Case Msgcd
                Case MessageCodes.ClBuyTopTenSummary
                    ProcessClientSummaryRequest(BytesRes, SocketID, "B", Msgcd)
                Case MessageCodes.ClSellTopTenSummary
                    ProcessClientSummaryRequest(BytesRes, SocketID, "N", Msgcd)
                Case MessageCodes.ClFNOSummary
                    ProcessClientSummaryRequest(BytesRes, SocketID, "F", Msgcd)
                Case MessageCodes.ClTopSummary
                    ProcessClientSummaryRequest(BytesRes, SocketID, "NB", Msgcd)
                Case MessageCodes.ClCombinedSummary
                    ProcessClientSummaryRequest(BytesRes, SocketID, "CF", Msgcd)
                Case MessageCodes.ClCashFNOCombinedSummaryCustomRequest
                    ProcessClientSummaryRequest(BytesRes, SocketID, "CFN", Msgcd)
                ' This code also passes "NB" but goes to the scrip-wise handler, so the type
                ' string is read together with the handler, not on its own.
                Case MessageCodes.ClScripWiseSummary
                    ProcessScripwiseCashSummaryRequest(BytesRes, SocketID, "NB", Msgcd)
                ' The all-client futures and cash codes use a separate handler that takes "F" and
                ' "C".
                Case MessageCodes.CMAllClientFutures
                    ProcessClientSummaryNewRequest(BytesRes, SocketID, "F", Msgcd)
                Case MessageCodes.CMAllClientCash
                    ProcessClientSummaryNewRequest(BytesRes, SocketID, "C", Msgcd)
                Case Else
                    'No appropriate message code failed
                    ProcessBytesResClSummaryData = False
            End Select
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Codes for terminal summaries go to the terminal summary handler with "B", "N", "NB", "F" or
    ''' "CF". The client-wise terminal codes go to ProcessCLWiseTerminal.
    ''' </summary>
    Private Function ProcessBytesResClTerminalData(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes) As Boolean
        'Default is True at beginning
        ProcessBytesResClTerminalData = True
        Try
            'Based on the Request call the related sub/function
            Select Case Msgcd
                Case MessageCodes.ClTerminalBuySummary
                    ProcessTerminalSummayRequest(BytesRes, SocketID, "B", Msgcd)
                Case MessageCodes.ClTerminalSellSummary
                    ProcessTerminalSummayRequest(BytesRes, SocketID, "N", Msgcd)
                Case MessageCodes.ClTerminalTopSummary
                    ProcessTerminalSummayRequest(BytesRes, SocketID, "NB", Msgcd)
                Case MessageCodes.ClTerminalFNOSummary
                    ProcessTerminalSummayRequest(BytesRes, SocketID, "F", Msgcd)
                Case MessageCodes.ClTerminalCombinedSummary
                    ProcessTerminalSummayRequest(BytesRes, SocketID, "CF", Msgcd)
                ' Only buy, sell and F&O variants exist for the client-wise terminal breakdown.
                Case MessageCodes.ClpProcessCLWiseTerminalBuy
                    ProcessCLWiseTerminal(BytesRes, SocketID, "B", Msgcd)
                Case MessageCodes.ClProcessCLWiseTerminalSell
                    ProcessCLWiseTerminal(BytesRes, SocketID, "N", Msgcd)
                Case MessageCodes.ClProcessCLWiseTerminalFNO
                    ProcessCLWiseTerminal(BytesRes, SocketID, "F", Msgcd)
                Case Else
                    'No appropriate message code failed
                    ProcessBytesResClTerminalData = False
            End Select
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Function


    ''' <summary>
    ''' Group-wise turnover mirrors the client turnover mapping exactly, "B", "N", "F", "C" and
    ''' "CF", but is answered by the group handler.
    ''' </summary>
    Private Function ProcessBytesResClGroupData(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes) As Boolean
        'Default is True at beginning
        ProcessBytesResClGroupData = True
        Try
            'Based on the Request call the related sub/function
            Select Case Msgcd
                Case MessageCodes.GrpBuyTOver
                    ProcessGrpWiseTOver(BytesRes, SocketID, "B", Msgcd)
                Case MessageCodes.GrpSellTOver
                    ProcessGrpWiseTOver(BytesRes, SocketID, "N", Msgcd)
                Case MessageCodes.GrpFNOTOver
                    ProcessGrpWiseTOver(BytesRes, SocketID, "F", Msgcd)
                Case MessageCodes.GrpCashTOver
                    ProcessGrpWiseTOver(BytesRes, SocketID, "C", Msgcd)
                Case MessageCodes.GrpTotalTOver
                    ProcessGrpWiseTOver(BytesRes, SocketID, "CF", Msgcd)
                Case Else
                    'No appropriate message code failed
                    ProcessBytesResClGroupData = False
            End Select
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Function


    ''' <summary>
    ''' Profit and loss codes pass "C" for client-wise, "F" for future-wise and "CF" for the
    ''' combined cash and F&amp;O view.
    ''' </summary>
    Private Function ProcessBytesResClProfitLossData(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes) As Boolean
        'Default is True at beginning
        ProcessBytesResClProfitLossData = True
        Try
            'Based on the Request call the related sub/function
            Select Case Msgcd
                Case MessageCodes.ClClientWiseProfitLoss
                    ProcessCLWiseProfitLossRequest(BytesRes, SocketID, "C", Msgcd)
                Case MessageCodes.ClFutureWiseProfitLoss
                    ProcessCLWiseProfitLossRequest(BytesRes, SocketID, "F", Msgcd)
                Case MessageCodes.ClcashFnfWiseProfitLoss
                    ProcessCLWiseProfitLossRequest(BytesRes, SocketID, "CF", Msgcd)
                Case Else
                    'No appropriate message code failed
                    ProcessBytesResClProfitLossData = False
            End Select
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Function


    ''' <summary>
    ''' Summary and detail codes for clients and F&amp;O each have their own handler, with "C" or
    ''' "F" choosing the segment. The F&amp;O M2M pair uses dedicated handlers that take no type
    ''' string.
    ''' </summary>
    Private Function ProcessBytesResClBrSummaryData(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes) As Boolean
        'Default is True at beginning
        ProcessBytesResClBrSummaryData = True
        Try
            'Based on the Request call the related sub/function
            Select Case Msgcd
                Case MessageCodes.BrWiseClSummary
                    ProcessBrWiseSummaryRequest(BytesRes, SocketID, "C", Msgcd)
                Case MessageCodes.BrWiseClSummaryDetails
                    ProcessBrWiseSummaryDetailsRequest(BytesRes, SocketID, "C", Msgcd)
                Case MessageCodes.BrWiseFnfSummary
                    ProcessBrWiseSummaryRequest(BytesRes, SocketID, "F", Msgcd)
                Case MessageCodes.BrWiseFNFSummaryDetails
                    ProcessBrWiseSummaryDetailsRequest(BytesRes, SocketID, "F", Msgcd)
                ' These handlers receive only the bytes, socket and message code.
                Case MessageCodes.BrWiseFNOM2MSummary
                    ProcessBrWiseFNOM2MSummaryRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.BrWiseFNOM2MSummaryDetails
                    ProcessBrWiseFNOM2MSummaryDetailsRequest(BytesRes, SocketID, Msgcd)
                Case Else
                    'No appropriate message code failed
                    ProcessBytesResClBrSummaryData = False
            End Select
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Function


    ''' <summary>
    ''' These are standalone lookups, each with its own handler and no type string.
    ''' </summary>
    Private Function ProcessBytesResClOtherData(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes) As Boolean
        'Default is True at beginning
        ProcessBytesResClOtherData = True
        Try
            'Based on the Request call the related sub/function
            Select Case Msgcd
                Case MessageCodes.NewClient
                    ProcessNewClientRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.clientdata
                    ProcessClientDataRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.ClientExchSummaryDetails
                    ProcessClientExchSummaryDetailsRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.clientexchsummaryzue
                    ProcessClientExchangeSummaryRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.GetClientBOSegment
                    ProcessGetClientBOSegmentRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.GetClientBOSegmentnbfc
                    ProcessGetClientBOSegmentnbfcRequest(BytesRes, SocketID, Msgcd)
                ' The standard and nbfc back-office detail codes call the same handler. The only
                ' difference between the two calls is the Msgcd argument passed on.
                Case MessageCodes.clientdetailsbox
                    ProcessClientBackOfficeDetailsRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.clientdetailsboxnbfc
                    ProcessClientBackOfficeDetailsRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.ClientDeliveryVsIntradayTurnover
                    ProcessDeliveryIntradayTurnoverRequest(BytesRes, SocketID, Msgcd)
                Case Else
                    'No appropriate message code failed
                    ProcessBytesResClOtherData = False
            End Select
        Catch ex As Exception
            ' An exception from a handler lands here with the result still True, so the chain in
            ' ProcessBytesResClientDataMenu stops and the request counts as handled. The same
            ' holds for every group dispatcher above.
            Call ErrorLog(ex)
        End Try
    End Function


End Module
