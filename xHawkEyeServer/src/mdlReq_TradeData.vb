' Routes an incoming request to the routine that builds and sends its reply, chosen by its message
' code. ProcessBytesResTradeMenu tries a chain of category dispatchers in turn. Each dispatcher
' runs its handler and reports True when its Select Case knows the code, and False otherwise. Most
' handlers live in mdlReq_xHawkEye. The three trading-member handlers here fetch a table through
' mdlCommon.g_oBusLogic and send it to the requesting socket in packets of 100 slots, with
' PktCount counting down to 0 on the last packet.
Imports ClassLibrary
Imports xHawkEyeStructures
Imports C1.Win.C1FlexGrid
Public Module mdlReq_TradeData
    ''' <summary>
    ''' Returns True as soon as one category dispatcher claims the code. The dispatchers after it
    ''' are then skipped, so if a code ever appeared in two dispatchers the earlier one would handle
    ''' it. False means no dispatcher in this module matched.
    ''' </summary>
    Public Function ProcessBytesResTradeMenu(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes) As Boolean
        Dim ReturnValue As Boolean = False
        Try
            If ReturnValue = False Then
                ReturnValue = ProcessBytesResTradesData(BytesRes, SocketID, Msgcd)
            End If
            If ReturnValue = False Then
                ReturnValue = ProcessBytesResTOData(BytesRes, SocketID, Msgcd)
            End If
            If ReturnValue = False Then
                ReturnValue = ProcessBytesResPosnData(BytesRes, SocketID, Msgcd)
            End If
            If ReturnValue = False Then
                ReturnValue = ProcessBytesResRCMData(BytesRes, SocketID, Msgcd)
            End If
            If ReturnValue = False Then
                ReturnValue = ProcessBytesResTradingMemData(BytesRes, SocketID, Msgcd)
            End If
            If ReturnValue = False Then
                ReturnValue = ProcessBytesResTradesOtherData(BytesRes, SocketID, Msgcd)
            End If
        Catch ex As Exception
            ' Each dispatcher catches its own exceptions, so this only logs failures raised by the
            ' chain itself. The method then returns whatever ReturnValue held at that point.
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Trade-board codes share ProcessTradesData and differ only in the two-letter tag passed
    ''' through. Dealer, RMS-report, SLBM and new-board codes each go to their own handler.
    ''' </summary>
    Private Function ProcessBytesResTradesData(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes) As Boolean
        ' Starts as True, so any matched Case counts as handled even if its handler throws and is
        ' logged below. Only Case Else clears it, which lets the caller move on to the next
        ' dispatcher.
        Dim ReturnValue As Boolean = True
        Try
            Select Case Msgcd
                Case mdlStructures.MessageCodes.mcReqTradeBoard
                    mdlReq_xHawkEye.ProcessTradesData(BytesRes, SocketID, "TB", Msgcd)
                Case mdlStructures.MessageCodes.mcReqTradeNBoard
                    mdlReq_xHawkEye.ProcessTradesData(BytesRes, SocketID, "TN", Msgcd)
                Case mdlStructures.MessageCodes.mcReqTradeDelvBoard
                    mdlReq_xHawkEye.ProcessTradesData(BytesRes, SocketID, "TD", Msgcd)
                Case mdlStructures.MessageCodes.mcReqDealerTradesData
                    mdlReq_xHawkEye.ProcessDealerTradesData(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.mcReqCommRMSReportData
                    mdlReq_xHawkEye.ProcessCommRMSReportData(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.mcReqDealerTradesUpdate
                    mdlReq_xHawkEye.ProcessDealerTradesUpdateData(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.mcReqDealerTradesUpdateNew
                    mdlReq_xHawkEye.ProcessDealerTradesUpdateDataNew(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.mcReqTradeBlkDealBoard
                    mdlReq_xHawkEye.ProcessTradesData(BytesRes, SocketID, "BD", Msgcd)
                Case mdlStructures.MessageCodes.mcReqSLBMTradeBoard
                    mdlReq_xHawkEye.ProcessSLBMTradesData(BytesRes, SocketID, "TL", Msgcd)
                Case mdlStructures.MessageCodes.mcReqNew_TradeBoard
                    mdlReq_xHawkEye.ProcessTradesDataNew(BytesRes, SocketID, Msgcd)
                Case Else
                    ReturnValue = False
            End Select
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Turnover codes mostly share ProcessTurnOverDataRequest, and the string tag passed selects
    ''' the variant. The contract and total-turnover codes have dedicated handlers.
    ''' </summary>
    Private Function ProcessBytesResTOData(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes) As Boolean
        Dim ReturnValue As Boolean = True
        Try
            Select Case Msgcd
                Case mdlStructures.MessageCodes.mcReqTurnOverData_CASH
                    mdlReq_xHawkEye.ProcessTurnOverDataRequest(BytesRes, SocketID, "B", Msgcd)
                Case mdlStructures.MessageCodes.mcReqTurnOverData_FNO
                    mdlReq_xHawkEye.ProcessTurnOverDataRequest(BytesRes, SocketID, "N", Msgcd)
                Case mdlStructures.MessageCodes.mcReqTurnOverData_Currency
                    mdlReq_xHawkEye.ProcessTurnOverDataRequest(BytesRes, SocketID, "F", Msgcd)
                Case mdlStructures.MessageCodes.mcReqTurnOverData_NSEBSE
                    mdlReq_xHawkEye.ProcessTurnOverDataRequest(BytesRes, SocketID, "NB", Msgcd)
                Case mdlStructures.MessageCodes.mcReqTurnOverData_Cash_Contract
                    mdlReq_xHawkEye.ProcessScripWiseCombTODataRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.mcReqTotalTOData
                    mdlReq_xHawkEye.ProcessTotalTurnOverRequest(BytesRes, SocketID, Msgcd)
                Case Else
                    ReturnValue = False
            End Select
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Position-limit codes each map to their own handler, with no extra selector.
    ''' </summary>
    Private Function ProcessBytesResPosnData(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes) As Boolean
        Dim ReturnValue As Boolean = True
        Try
            Select Case Msgcd
                Case mdlStructures.MessageCodes.mcReqPosnLimitMarketWide_CombQty
                    mdlReq_xHawkEye.ProcessMarketWidePosnLimitRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.mcReqPosnLimitTradingMember_CombQty
                    mdlReq_xHawkEye.ProcessTradingMemberLimitRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.mcReqPosnLimitClientWise_CombQty
                    mdlReq_xHawkEye.ProcessClientWisePosnLimitRequest(BytesRes, SocketID, Msgcd)
                Case Else
                    ReturnValue = False
            End Select
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
        Return ReturnValue
    End Function
    ''' <summary>
    ''' All RCM codes go to one handler and are told apart by the integer 1 to 8. These numbers must
    ''' stay in step with what ProcessRCMRequest expects for each code.
    ''' </summary>
    Private Function ProcessBytesResRCMData(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes) As Boolean
        Dim ReturnValue As Boolean = True
        Try
            Select Case Msgcd
                Case mdlStructures.MessageCodes.mcReqRcmData_TmNetTO
                    mdlReq_xHawkEye.ProcessRCMRequest(BytesRes, SocketID, 1, Msgcd)
                Case mdlStructures.MessageCodes.mcReqRcmData_TmSellCrshBc
                    mdlReq_xHawkEye.ProcessRCMRequest(BytesRes, SocketID, 2, Msgcd)
                Case mdlStructures.MessageCodes.mcReqRcmData_TmSellCrshNse
                    mdlReq_xHawkEye.ProcessRCMRequest(BytesRes, SocketID, 3, Msgcd)
                Case mdlStructures.MessageCodes.mcReqRcmData_TmSellCrshNsf
                    mdlReq_xHawkEye.ProcessRCMRequest(BytesRes, SocketID, 4, Msgcd)
                Case mdlStructures.MessageCodes.mcReqRcmData_TmBuyCrshBc
                    mdlReq_xHawkEye.ProcessRCMRequest(BytesRes, SocketID, 5, Msgcd)
                Case mdlStructures.MessageCodes.mcReqRcmData_TmBuyCrshNse
                    mdlReq_xHawkEye.ProcessRCMRequest(BytesRes, SocketID, 6, Msgcd)
                Case mdlStructures.MessageCodes.mcReqRcmData_TmBuyCrshNsf
                    mdlReq_xHawkEye.ProcessRCMRequest(BytesRes, SocketID, 7, Msgcd)
                Case mdlStructures.MessageCodes.mcReqRcmData_TmCurrencyData
                    mdlReq_xHawkEye.ProcessRCMRequest(BytesRes, SocketID, 8, Msgcd)
                Case Else
                    ReturnValue = False
            End Select
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
        Return ReturnValue
    End Function
    ''' <summary>
    ''' The only dispatcher whose handlers are defined in this module rather than in
    ''' mdlReq_xHawkEye.
    ''' </summary>
    Private Function ProcessBytesResTradingMemData(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes) As Boolean
        Dim ReturnValue As Boolean = True
        Try
            Select Case Msgcd
                Case mdlStructures.MessageCodes.mcReqTradingMemberIData
                    ProcessTradingMemberIRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.mcReqTradingMemberIIData
                    ProcessTradingMemberIIRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.mcReqTradingMemberIIIData
                    ProcessTradingMemberIIIRequest(BytesRes, SocketID, Msgcd)
                Case Else
                    ReturnValue = False
            End Select
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Last link in the chain, so a code that falls through here makes ProcessBytesResTradeMenu
    ''' return False.
    ''' </summary>
    Private Function ProcessBytesResTradesOtherData(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes) As Boolean
        Dim ReturnValue As Boolean = True
        Try
            Select Case Msgcd
                Case mdlStructures.MessageCodes.mcReqTradeWTPANNo
                    mdlReq_xHawkEye.ProcessTradesWTPANNoRequest(BytesRes, SocketID, Msgcd)
                Case Else
                    ReturnValue = False
            End Select
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Fetches category "I" trading-member rows and streams them to the socket as packets of up to
    ''' 100 rows under mcReqTradingMemberIData. Failures are reported back using the incoming Msgcd.
    ''' </summary>
    Public Sub ProcessTradingMemberIRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Try
            ' A False bStatus means no table is read, and the business layer's own Msg is relayed
            ' to the client instead.
            Dim funcRes As FuncResponse = mdlCommon.g_oBusLogic.GetTradingMemberData("I")
            If funcRes.bStatus Then
                Dim dtTemp As New DataTable
                dtTemp = funcRes.oRetObject
                Dim stTrdMemberRes As New mdlStructures.stTradingMemberReponse
                ' Bounds 0 to 99 give exactly 100 slots, matching the Mod 100 slot index used
                ' below.
                stTrdMemberRes.stTrdMemberDt = New stTradingMemberData(99) {}
                ' The / operator divides as Double, so partial packets round up. For example, 250
                ' rows gives Ceiling(2.5) = 3, and the packets go out with counts 2, 1 and 0. With
                ' exactly 200 rows the start value is 2, giving 1 and then 0. With zero rows a
                ' single packet of empty slots is sent with 0.
                stTrdMemberRes.PktCount = Math.Ceiling(dtTemp.Rows.Count / 100)
                Dim J As Integer
                For i As Integer = 0 To dtTemp.Rows.Count - 1
                    ' Slot within the current packet: rows 0 to 99 fill slots 0 to 99, then row
                    ' 100 starts again at slot 0.
                    J = i Mod 100
                    With stTrdMemberRes.stTrdMemberDt(J)
                        .TMCode = dtTemp.Rows(i)("TMCode").ToString.Trim
                        .TMName = dtTemp.Rows(i)("TMName").ToString.Trim
                        ' The column names differ from the fields they fill. Buy figures go into
                        ' the BSECash fields, sell figures into the NSECash fields, and
                        ' NetObligation into TotalTurnOver, so the client must read this message
                        ' under that mapping. Monetary values are multiplied by 100, so 12.34
                        ' becomes 1234. Cell values are converted without a DBNull check, so a
                        ' null cell throws and ends in the Catch.
                        .BSECashQty = dtTemp.Rows(i)("BuyQty")
                        .BSECashTurnOver = CDbl(dtTemp.Rows(i)("BuyValue")) * 100
                        .NSECashQty = dtTemp.Rows(i)("SellQty")
                        .NSECashTurnOver = CDbl(dtTemp.Rows(i)("SellValue")) * 100
                        .TotalTurnOver = CDbl(dtTemp.Rows(i)("NetObligation")) * 100
                    End With
                    ' True after slot 99 is written, which means the packet is full.
                    If (i + 1) Mod 100 = 0 Then
                        ' A full packet that holds the final row is not sent here. It falls
                        ' through to the send after the loop, so it carries PktCount 0 rather than
                        ' a count above zero.
                        If Not i = dtTemp.Rows.Count - 1 Then
                            ' Decrementing before sending means the first of three packets goes
                            ' out with 2. The count reaches 0 only on the packet sent after the
                            ' loop.
                            stTrdMemberRes.PktCount = stTrdMemberRes.PktCount - 1
                            mdlServer.SendData2Clients(stTrdMemberRes, mdlStructures.MessageCodes.mcReqTradingMemberIData, SocketID)
                            ' A fresh array means the next packet never carries leftover rows. In
                            ' the last partial packet, the slots past the final row keep their
                            ' default values.
                            stTrdMemberRes.stTrdMemberDt = New stTradingMemberData(99) {}
                        End If
                    End If
                Next
                ' The closing packet is always sent with 0, even when it holds a full 100 rows or
                ' none at all.
                stTrdMemberRes.PktCount = 0
                mdlServer.SendData2Clients(stTrdMemberRes, mdlStructures.MessageCodes.mcReqTradingMemberIData, SocketID)
            Else
                mdlServer.SendErrorMsg(SocketID, funcRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            ' Packets already sent before the exception stay sent. The client can therefore
            ' receive part of the data followed by this error.
            mdlServer.SendErrorMsg(SocketID, "Unable to Process TradingMember I Data Request", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Same packet scheme and countdown as ProcessTradingMemberIRequest, but it uses category "II",
    ''' mcReqTradingMemberIIData and a different column mapping.
    ''' </summary>
    Public Sub ProcessTradingMemberIIRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Try
            Dim funcRes As FuncResponse = mdlCommon.g_oBusLogic.GetTradingMemberData("II")
            If funcRes.bStatus Then
                Dim dtTemp As New DataTable
                dtTemp = funcRes.oRetObject
                Dim stTrdMemberRes As New mdlStructures.stTradingMemberReponse
                stTrdMemberRes.stTrdMemberDt = New stTradingMemberData(99) {}
                stTrdMemberRes.PktCount = Math.Ceiling(dtTemp.Rows.Count / 100)
                Dim J As Integer
                For i As Integer = 0 To dtTemp.Rows.Count - 1
                    J = i Mod 100
                    With stTrdMemberRes.stTrdMemberDt(J)
                        .TMCode = dtTemp.Rows(i)("TMCode").ToString.Trim
                        .TMName = dtTemp.Rows(i)("TMName").ToString.Trim
                        ' Client and PRO values land in the BSE and NSE cash turnover fields,
                        ' ClientPerc in NSEFNOTurnOver and PROPerc in TotalTurnOver. The
                        ' percentages are also scaled by 100, so 45.5 becomes 4550.
                        .BSECashTurnOver = CDbl(dtTemp.Rows(i)("CLientValue")) * 100
                        .NSECashTurnOver = CDbl(dtTemp.Rows(i)("PROValue")) * 100
                        .NSEFNOTurnOver = CDbl(dtTemp.Rows(i)("ClientPerc")) * 100
                        .TotalTurnOver = CDbl(dtTemp.Rows(i)("PROPerc")) * 100
                    End With
                    ' Only full packets that are not the last one are sent inside the loop. The
                    ' remainder goes out with PktCount 0 below.
                    If (i + 1) Mod 100 = 0 Then
                        If Not i = dtTemp.Rows.Count - 1 Then
                            stTrdMemberRes.PktCount = stTrdMemberRes.PktCount - 1
                            mdlServer.SendData2Clients(stTrdMemberRes, mdlStructures.MessageCodes.mcReqTradingMemberIIData, SocketID)
                            stTrdMemberRes.stTrdMemberDt = New stTradingMemberData(99) {}
                        End If
                    End If
                Next
                stTrdMemberRes.PktCount = 0
                mdlServer.SendData2Clients(stTrdMemberRes, mdlStructures.MessageCodes.mcReqTradingMemberIIData, SocketID)
            Else
                mdlServer.SendErrorMsg(SocketID, funcRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            ' The generic text replaces any exception detail. Packets sent earlier are not
            ' recalled.
            mdlServer.SendErrorMsg(SocketID, "Unable to Process TradingMember II Data Request", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Same packet scheme as the other two trading-member handlers, for category "III" under
    ''' mcReqTradingMemberIIIData. Here each column name matches the field it fills, and both
    ''' quantity and turnover fields are set.
    ''' </summary>
    Public Sub ProcessTradingMemberIIIRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Try
            Dim funcRes As FuncResponse = mdlCommon.g_oBusLogic.GetTradingMemberData("III")
            If funcRes.bStatus Then
                Dim dtTemp As New DataTable
                dtTemp = funcRes.oRetObject
                Dim stTrdMemberRes As New mdlStructures.stTradingMemberReponse
                stTrdMemberRes.stTrdMemberDt = New stTradingMemberData(99) {}
                stTrdMemberRes.PktCount = Math.Ceiling(dtTemp.Rows.Count / 100)
                Dim J As Integer
                For i As Integer = 0 To dtTemp.Rows.Count - 1
                    J = i Mod 100
                    With stTrdMemberRes.stTrdMemberDt(J)
                        .TMCode = dtTemp.Rows(i)("TMCode").ToString.Trim
                        .TMName = dtTemp.Rows(i)("TMName").ToString.Trim
                        ' Quantities are assigned straight from the Object cell through VB's
                        ' implicit conversion and are not scaled. Only the turnover fields below
                        ' are multiplied by 100.
                        .BSECashQty = dtTemp.Rows(i)("BSECashQty")
                        .NSECashQty = dtTemp.Rows(i)("NSECashQty")
                        .NSEFNOQty = dtTemp.Rows(i)("NSEFNOQty")
                        .TotalQty = dtTemp.Rows(i)("TotalQty")
                        .BSECashTurnOver = CDbl(dtTemp.Rows(i)("BSECashTurnOver")) * 100
                        .NSECashTurnOver = CDbl(dtTemp.Rows(i)("NSECashTurnOver")) * 100
                        .NSEFNOTurnOver = CDbl(dtTemp.Rows(i)("NSEFNOTurnOver")) * 100
                        .TotalTurnOver = CDbl(dtTemp.Rows(i)("TotalTurnOver")) * 100
                    End With
                    ' With 100 rows, index 99 is both a packet boundary and the last row. The
                    ' inner test therefore skips sending here, and the single packet goes out
                    ' below with PktCount 0.
                    If (i + 1) Mod 100 = 0 Then
                        If Not i = dtTemp.Rows.Count - 1 Then
                            stTrdMemberRes.PktCount = stTrdMemberRes.PktCount - 1
                            mdlServer.SendData2Clients(stTrdMemberRes, mdlStructures.MessageCodes.mcReqTradingMemberIIIData, SocketID)
                            stTrdMemberRes.stTrdMemberDt = New stTradingMemberData(99) {}
                        End If
                    End If
                Next
                ' Ends the countdown, so the client receives a final packet with 0 whether or not
                ' the loop sent any earlier packets.
                stTrdMemberRes.PktCount = 0
                mdlServer.SendData2Clients(stTrdMemberRes, mdlStructures.MessageCodes.mcReqTradingMemberIIIData, SocketID)
            Else
                mdlServer.SendErrorMsg(SocketID, funcRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            ' Logged first, then the client is told the request failed under the Msgcd it sent.
            mdlServer.SendErrorMsg(SocketID, "Unable to Process TradingMember III Data Request", Msgcd)
        End Try
    End Sub
End Module
