' Handles currency-segment client requests: combined cross-trade positions, NSE and MCX SXRCM
' trades, the currency TM/M2M report, and the MCX and NSE M2M summaries. Each handler uses
' Bytes2Struct to turn the received bytes into a ClientPosnRequest and asks g_oBusLogic for the
' data. It then copies the returned rows into a fixed-size array inside a response structure and
' sends that array to the socket with SendData2Clients, one packet per full array. Pktcount counts
' down as packets go out, so the packet carrying 0 is the last one. Two batching styles are used:
' a Counter/bFlag loop that sends nothing for an empty result, and an index-modulo loop that
' always sends a closing packet, even an empty one. A failed business call or any exception ends
' in SendErrorMsg with the caller's message code, and exceptions are first logged with ErrorLog.
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports xHawkEyeStructures.mdlStructures
Imports ClientServer.mdlCommon
Imports System.Math
Imports xHawkEyeDataLayer.clsLayer
Imports System.Threading.Thread
Imports xHawkEyeStructures
Imports ClientServer.mdlStructures
Imports AutoDownload.clsAutoDownload

Partial Module mdlReq_Currency

    ''' <summary>
    ''' Packs the combined position rows 150 to a packet. sType picks the exchange code: "CurrCt"
    ''' (after trimming) sends NSE codes and any other value sends MCX codes. The ledger balance is
    ''' set once and goes out in every packet, because only the row array is reset between sends.
    ''' </summary>
    Public Sub ProcessCurrCombinedCrossTradesClPositionRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sType As String, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        ' This function process the Client Position Request And sends the data to respective client
        Dim FnRes As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim ClRequest As xHawkEyeStructures.mdlStructures.ClientPosnRequest

            ' The structure's runtime type tells Bytes2Struct which layout to read the bytes into.
            ClRequest = Bytes2Struct(Bytes2Process, ClRequest.GetType)
            FnRes = g_oBusLogic.GetCurrCombinedClPositionData(ClRequest)
            ' The grid entry is written before the status check, so the request is logged whether
            ' or not data came back.
            UpdateGrid(SocketID, "Combined Currency Client Position BOD Request For " & ClRequest.ClientCode.Trim, "", "", "")
            If FnRes.bStatus = True Then  ' Got the Data
                Dim ClDetails As xHawkEyeStructures.mdlStructures.stClientDetails = FnRes.oRetObject
                Dim bFlag As Boolean = False
                Dim PositionResp As New xHawkEyeStructures.mdlStructures.stCurrencyClientPositionResponse

                ' This is the number of packets needed at 150 rows each. For example, 160 rows
                ' gives Ceiling(1.07) = 2. The value is decremented before each send, so the final
                ' packet carries 0.
                Dim Pkts As Integer = Ceiling(ClDetails.dtClientData.Rows.Count / 150)
                PositionResp.Pktcount = Pkts
                ' An upper bound of 149 gives 150 slots, matching the divisor above.
                ReDim PositionResp.stCurrClPosnData(149)
                PositionResp.LedgerBalance = ClDetails.LedgerBal

                Dim dtClPosn As DataTable = ClDetails.dtClientData

                Dim Counter As Integer = 0

                Dim iRowCount As Integer
                For iRowCount = 0 To dtClPosn.Rows.Count - 1
                    ' Counter values 0 to 148 fill slots in the Else branch. When Counter reaches
                    ' 149, the current row goes into the last slot and the full packet is sent.
                    ' With 160 rows, row index 149 triggers the first send with Pktcount 1, and
                    ' the remaining 10 rows wait for the send after the loop.
                    If Counter = 149 Then
                        bFlag = False
                        Pkts = Pkts - 1
                        PositionResp.Pktcount = Pkts
                        ConvertDtSttoStructNSECurr(PositionResp, dtClPosn.Rows(iRowCount), Counter, False)
                        If sType.Trim = "CurrCt" Then
                            SendData2Clients(PositionResp, xHawkEyeStructures.mdlStructures.MessageCodes.NSECurrCLPOSNCmbdCTBODDATA, SocketID)
                        Else
                            SendData2Clients(PositionResp, xHawkEyeStructures.mdlStructures.MessageCodes.MCXCurrCLPOSNCmbdCTBODDATA, SocketID)
                        End If
                        ' A fresh array keeps rows from the packet just sent out of the next,
                        ' partially filled one.
                        ReDim PositionResp.stCurrClPosnData(149)
                        Counter = 0
                    Else
                        ' bFlag records that the array holds rows not yet sent.
                        bFlag = True

                        ConvertDtSttoStructNSECurr(PositionResp, dtClPosn.Rows(iRowCount), Counter, False)

                        Counter = Counter + 1
                    End If

                Next

                ' Sends the trailing partial packet. When the row count is an exact multiple of
                ' 150, the last send already happened inside the loop and bFlag is False. With no
                ' rows at all, nothing is sent, not even an empty packet.
                If bFlag = True Then
                    Pkts = Pkts - 1
                    PositionResp.Pktcount = Pkts

                    If sType.Trim = "CurrCt" Then
                        SendData2Clients(PositionResp, xHawkEyeStructures.mdlStructures.MessageCodes.NSECurrCLPOSNCmbdCTBODDATA, SocketID)
                    Else
                        SendData2Clients(PositionResp, xHawkEyeStructures.mdlStructures.MessageCodes.MCXCurrCLPOSNCmbdCTBODDATA, SocketID)
                    End If
                End If

            Else
                SendErrorMsg(SocketID, FnRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ' The client gets a fixed text here instead of FnRes.Msg.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Combined Currency Cross Trades Client Position With BOD Request", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Sends NSE SXRCM trade rows 50 to a packet under NSECurrSXRCM. Unlike the Counter style, a
    ''' last packet with Pktcount 0 is always sent, so an empty result still produces one packet
    ''' whose slots are all empty.
    ''' </summary>
    Public Sub ProcessNSESXRCMRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim FnRes As New FuncResponse
        Try
            Dim ClRequest As New mdlStructures.ClientPosnRequest
            ClRequest = Bytes2Struct(Bytes2Process, ClRequest.GetType)
            FnRes = g_oBusLogic.GetNSESXRCMTrds(ClRequest)
            If FnRes.bStatus = True Then
                Dim DTDetails As New DataTable
                DTDetails = FnRes.oRetObject
                Dim o As New mdlStructures.TradePositionRes
                ' 50 slots per packet, matching the divisor and modulo below.
                ReDim o.TradePos(49)
                ' For example, 120 rows gives 3. The sends inside the loop carry 2 and 1, and the
                ' closing send carries 0.
                o.Pktcount = Ceiling(DTDetails.Rows.Count / 50)
                For i = 0 To DTDetails.Rows.Count - 1
                    ' This is the slot within the current packet; rows 0, 50 and 100 each land in
                    ' slot 0 of their own packet.
                    Dim iRow As Integer = i Mod 50
                    With o.TradePos(iRow)
                        .ClientCode = DTDetails.Rows(i).Item("ClientCode")
                        ' The name and branch columns are optional and default to an empty string
                        ' when absent. Columns read without a check must exist, because a missing
                        ' one makes the row lookup raise and the Catch sends the error.
                        If DTDetails.Columns.IndexOf("ClientName") <> -1 Then
                            .ClientName = DTDetails.Rows(i).Item("ClientName").ToString
                        Else
                            .ClientName = ""
                        End If
                        If DTDetails.Columns.IndexOf("BranchCode") <> -1 Then
                            .Branchcode = DTDetails.Rows(i).Item("BranchCode").ToString
                        Else
                            .Branchcode = ""
                        End If
                        If DTDetails.Columns.IndexOf("BranchName") <> -1 Then
                            .BranchName = DTDetails.Rows(i).Item("BranchName").ToString
                        Else
                            .BranchName = ""
                        End If
                        .SymbolSeries = DTDetails.Rows(i).Item("ScripID")
                        .Series = DTDetails.Rows(i).Item("Series")
                        .Buysell = DTDetails.Rows(i).Item("Buysell")
                        .TradedQty = DTDetails.Rows(i).Item("TradeQty")
                        ' Price is multiplied by 100 before being stored, so 82.75 goes out as
                        ' 8275.
                        .TradePrice = CDbl(DTDetails.Rows(i).Item("TrdPrice")) * 100
                        .OrderNo = DTDetails.Rows(i).Item("OrderNo")
                        ' Order time is passed through SecondsFrom1980 rather than sent as the raw
                        ' column value.
                        .Ordertime = SecondsFrom1980(DTDetails.Rows(i).Item("OrderTime"))
                        .TradeNo = DTDetails.Rows(i).Item("TradeNo")
                        .OrgClCode = DTDetails.Rows(i).Item("OrgClCd").ToString.Trim
                        If DTDetails.Columns.IndexOf("OrgClName") <> -1 Then
                            .OrgClientName = DTDetails.Rows(i).Item("OrgClName").ToString
                        Else
                            .OrgClientName = ""
                        End If
                        If DTDetails.Columns.IndexOf("OrgBrCd") <> -1 Then
                            .OrgBranchcode = DTDetails.Rows(i).Item("OrgBrCd").ToString
                        Else
                            .OrgBranchcode = ""
                        End If
                        If DTDetails.Columns.IndexOf("OrgBrName") <> -1 Then
                            .OrgBranchName = DTDetails.Rows(i).Item("OrgBrName").ToString
                        Else
                            .OrgBranchName = ""
                        End If
                        .TerminalID = DTDetails.Rows(i).Item("TerminalID")

                    End With

                    ' After every 50th row the packet is full. It is sent here only if more rows
                    ' follow; otherwise the closing send after the loop delivers it. With exactly
                    ' 100 rows, row 49 sends Pktcount 1, and row 99 is left for the final send
                    ' with 0.
                    If ((i + 1) Mod 50) = 0 Then
                        If i <> DTDetails.Rows.Count - 1 Then
                            o.Pktcount = o.Pktcount - 1
                            SendData2Clients(o, xHawkEyeStructures.mdlStructures.MessageCodes.NSECurrSXRCM, SocketID)
                            ' A fresh array stops rows of the sent packet from reappearing in the
                            ' next one.
                            ReDim o.TradePos(49)
                        End If
                    End If
                Next
                ' Forced to 0 so the closing packet is always marked last, whatever the countdown
                ' reached. Slots past the last row keep their default values.
                o.Pktcount = 0
                SendData2Clients(o, xHawkEyeStructures.mdlStructures.MessageCodes.NSECurrSXRCM, SocketID)
            Else
                SendErrorMsg(SocketID, FnRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' The reply here uses whatever message FnRes holds at the moment of the failure.
            SendErrorMsg(SocketID, FnRes.Msg, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as the NSE SXRCM handler, but GetMCXSXRCMTrds is the source and MCXCurrSXRCM is
    ''' the message code for every packet, including the closing one.
    ''' </summary>
    Public Sub ProcessMCXSXRCMRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim FnRes As New FuncResponse
        Try
            Dim ClRequest As New mdlStructures.ClientPosnRequest
            ClRequest = Bytes2Struct(Bytes2Process, ClRequest.GetType)
            FnRes = g_oBusLogic.GetMCXSXRCMTrds(ClRequest)
            If FnRes.bStatus = True Then
                Dim DTDetails As New DataTable
                DTDetails = FnRes.oRetObject
                Dim o As New mdlStructures.TradePositionRes
                ReDim o.TradePos(49)
                o.Pktcount = Ceiling(DTDetails.Rows.Count / 50)
                For i = 0 To DTDetails.Rows.Count - 1
                    Dim iRow As Integer = i Mod 50
                    With o.TradePos(iRow)
                        ' Same required and optional columns as the NSE handler; a missing
                        ' required column ends in the Catch.
                        .ClientCode = DTDetails.Rows(i).Item("ClientCode")
                        If DTDetails.Columns.IndexOf("ClientName") <> -1 Then
                            .ClientName = DTDetails.Rows(i).Item("ClientName").ToString
                        Else
                            .ClientName = ""
                        End If
                        If DTDetails.Columns.IndexOf("BranchCode") <> -1 Then
                            .Branchcode = DTDetails.Rows(i).Item("BranchCode").ToString
                        Else
                            .Branchcode = ""
                        End If
                        If DTDetails.Columns.IndexOf("BranchName") <> -1 Then
                            .BranchName = DTDetails.Rows(i).Item("BranchName").ToString
                        Else
                            .BranchName = ""
                        End If
                        .SymbolSeries = DTDetails.Rows(i).Item("ScripID")
                        .Series = DTDetails.Rows(i).Item("Series")
                        .Buysell = DTDetails.Rows(i).Item("Buysell")
                        .TradedQty = DTDetails.Rows(i).Item("TradeQty")
                        ' Scaled by 100 as in the NSE handler.
                        .TradePrice = CDbl(DTDetails.Rows(i).Item("TrdPrice")) * 100
                        .OrderNo = DTDetails.Rows(i).Item("OrderNo")
                        .Ordertime = SecondsFrom1980(DTDetails.Rows(i).Item("OrderTime"))
                        .TradeNo = DTDetails.Rows(i).Item("TradeNo")
                        .OrgClCode = DTDetails.Rows(i).Item("OrgClCd").ToString.Trim
                        If DTDetails.Columns.IndexOf("OrgClName") <> -1 Then
                            .OrgClientName = DTDetails.Rows(i).Item("OrgClName").ToString
                        Else
                            .OrgClientName = ""
                        End If
                        If DTDetails.Columns.IndexOf("OrgBrCd") <> -1 Then
                            .OrgBranchcode = DTDetails.Rows(i).Item("OrgBrCd").ToString
                        Else
                            .OrgBranchcode = ""
                        End If
                        If DTDetails.Columns.IndexOf("OrgBrName") <> -1 Then
                            .OrgBranchName = DTDetails.Rows(i).Item("OrgBrName").ToString
                        Else
                            .OrgBranchName = ""
                        End If
                        .TerminalID = DTDetails.Rows(i).Item("TerminalID")

                    End With

                    ' Full packets go out here only when more rows follow; the last rows always go
                    ' in the closing send below.
                    If ((i + 1) Mod 50) = 0 Then
                        If i <> DTDetails.Rows.Count - 1 Then
                            o.Pktcount = o.Pktcount - 1
                            SendData2Clients(o, xHawkEyeStructures.mdlStructures.MessageCodes.MCXCurrSXRCM, SocketID)
                            ReDim o.TradePos(49)
                        End If
                    End If
                Next
                ' A Pktcount of 0 marks this always-sent packet as the last.
                o.Pktcount = 0
                SendData2Clients(o, xHawkEyeStructures.mdlStructures.MessageCodes.MCXCurrSXRCM, SocketID)
            Else
                SendErrorMsg(SocketID, FnRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, FnRes.Msg, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams the currency TM report as stCurrencyM2MDataRepsonse packets of 200 rows under
    ''' CURRENCYM2MREPORT. It uses the same index-modulo batching and always-sent closing packet as
    ''' the SXRCM handlers.
    ''' </summary>
    Public Sub ProcessCurrencyTMReportRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim FnRes As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim ClRequest As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            ClRequest = Bytes2Struct(Bytes2Process, ClRequest.GetType)

            FnRes = g_oBusLogic.GetCurrencyTMReportData(ClRequest)

            If FnRes.bStatus = True Then
                Dim DTDetails As New DataTable
                DTDetails = FnRes.oRetObject
                Dim o As New mdlStructures.stCurrencyM2MDataRepsonse
                ReDim o.CurrencyM2MData(199)
                ' For example, 450 rows gives 3 packets: two full ones carrying 2 and 1, then 50
                ' rows carrying 0.
                o.Pktcount = Ceiling(DTDetails.Rows.Count / 200)
                For i = 0 To DTDetails.Rows.Count - 1
                    ' Slot within the current 200-row packet.
                    Dim iRow As Integer = i Mod 200
                    With o.CurrencyM2MData(iRow)
                        .BranchID = DTDetails.Rows(i).Item("BranchID").ToString.Trim
                        .ClientCode = DTDetails.Rows(i).Item("ClientCode").ToString.Trim
                        .ClientName = DTDetails.Rows(i).Item("ClientName").ToString.Trim
                        ' Every amount and percentage is multiplied by 100 before sending, so a
                        ' deposit of 1500.5 goes out as 150050. CDbl on a null column value
                        ' raises, and the whole request ends in the error reply.
                        .Deposit = CDbl(DTDetails.Rows(i).Item("Deposit")) * 100
                        .TotalM2M = CDbl(DTDetails.Rows(i).Item("MTM")) * 100
                        .M2MPerC = CDbl(DTDetails.Rows(i).Item("MTMPerc")) * 100
                        .TotalMargin = CDbl(DTDetails.Rows(i).Item("TotalMargin")) * 100
                        .MarginPerc = CDbl(DTDetails.Rows(i).Item("MarginPerc")) * 100
                        .ChequeRecd = CDbl(DTDetails.Rows(i).Item("ChequeRecd")) * 100
                        .NetFund = CDbl(DTDetails.Rows(i).Item("NetFund")) * 100
                        ' NetFundBOD is optional. Without it, EqNetFundMgn is never assigned and
                        ' keeps the default value of the freshly dimensioned slot.
                        If DTDetails.Columns.IndexOf("NetFundBOD") <> -1 Then
                            .EqNetFundMgn = CDbl(DTDetails.Rows(i).Item("NetFundBOD")) * 100
                        End If
                    End With

                    ' A full 200-row packet is sent only when more rows follow; otherwise the
                    ' closing send delivers it.
                    If ((i + 1) Mod 200) = 0 Then
                        If i <> DTDetails.Rows.Count - 1 Then
                            o.Pktcount = o.Pktcount - 1
                            SendData2Clients(o, xHawkEyeStructures.mdlStructures.MessageCodes.CURRENCYM2MREPORT, SocketID)
                            ReDim o.CurrencyM2MData(199)
                        End If
                    End If
                Next
                ' Forced to 0 so the closing packet is always marked last, even when the table was
                ' empty.
                o.Pktcount = 0
                SendData2Clients(o, xHawkEyeStructures.mdlStructures.MessageCodes.CURRENCYM2MREPORT, SocketID)
            Else
                SendErrorMsg(SocketID, FnRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, FnRes.Msg, Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the MCX currency client position rows 30 to a packet under CURRENCYCLM2MBODDATA. It
    ''' uses the same Counter/bFlag batching as the combined cross-trade handler, so an empty result
    ''' sends nothing.
    ''' </summary>
    Public Sub ProcessCUMCXCurrM2MSummaryDetails(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        ' This function process the Client Position Request And sends the data to respective client
        Dim FnRes As New FuncResponse
        Try
            Dim ClRequest As xHawkEyeStructures.mdlStructures.ClientPosnRequest
            ClRequest = Bytes2Struct(Bytes2Process, ClRequest.GetType)
            ' Only the trimmed client code and login ID are passed on, not the whole request.
            FnRes = g_oBusLogic.getClientPositionMCXCUrr(ClRequest.ClientCode.Trim, ClRequest.LoginID.Trim)
            UpdateGrid(SocketID, "Client Position Request for " & ClRequest.ClientCode.Trim, "", "", "")
            If FnRes.bStatus = True Then  ' Got the Data
                Dim ClDetails As xHawkEyeStructures.mdlStructures.stClientDetails = FnRes.oRetObject
                Dim bFlag As Boolean = False
                Dim PositionResp As New xHawkEyeStructures.mdlStructures.stClientPositionResponse

                ' For example, 65 rows gives 3 packets. Full packets go out at row indexes 29 and
                ' 59 carrying 2 and 1, then 5 rows go out after the loop carrying 0.
                Dim Pkts As Integer = Ceiling(ClDetails.dtClientData.Rows.Count / 30)
                PositionResp.Pktcount = Pkts
                ' 30 slots, matching the divisor of 30 above.
                ReDim PositionResp.stClientPosnRespData(29)
                PositionResp.LedgerBalance = ClDetails.LedgerBal

                Dim dtClPosn As DataTable = ClDetails.dtClientData

                Dim Counter As Integer = 0

                Dim iRowCount As Integer
                For iRowCount = 0 To dtClPosn.Rows.Count - 1
                    ' Slot 29 is the 30th slot, so the row is written before the send and the
                    ' packet goes out full.
                    If Counter = 29 Then
                        bFlag = False
                        Pkts = Pkts - 1
                        PositionResp.Pktcount = Pkts
                        ' Row conversion is shared with mdlReq_xHawkEye, so the slots use the
                        ' general stClientPositionResponse layout.
                        mdlReq_xHawkEye.ConvertDtSttoStru(PositionResp, dtClPosn.Rows(iRowCount), Counter, False)
                        SendData2Clients(PositionResp, xHawkEyeStructures.mdlStructures.MessageCodes.CURRENCYCLM2MBODDATA, SocketID)

                        ' A fresh array keeps sent rows out of the next packet.
                        ReDim PositionResp.stClientPosnRespData(29)
                        Counter = 0
                    Else
                        bFlag = True

                        mdlReq_xHawkEye.ConvertDtSttoStru(PositionResp, dtClPosn.Rows(iRowCount), Counter, False)

                        Counter = Counter + 1
                    End If

                Next

                ' Sends the trailing partial packet. An exact multiple of 30 rows leaves bFlag
                ' False and needs no extra send.
                If bFlag = True Then
                    Pkts = Pkts - 1
                    PositionResp.Pktcount = Pkts
                    SendData2Clients(PositionResp, xHawkEyeStructures.mdlStructures.MessageCodes.CURRENCYCLM2MBODDATA, SocketID)
                End If

            Else
                SendErrorMsg(SocketID, FnRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, FnRes.Msg, MsgCd)
        End Try


    End Sub

    ''' <summary>
    ''' Same flow as the MCX summary handler, but getClientPositionNSECUrr is the source and every
    ''' packet goes out under CURRENCYCLNSEM2MBODDATA.
    ''' </summary>
    Public Sub ProcessCUNSECurrM2MSummaryDetails(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        ' This function process the Client Position Request And sends the data to respective client
        Dim FnRes As New FuncResponse
        Try
            Dim ClRequest As xHawkEyeStructures.mdlStructures.ClientPosnRequest
            ClRequest = Bytes2Struct(Bytes2Process, ClRequest.GetType)
            ' Only the trimmed client code and login ID reach the business layer.
            FnRes = g_oBusLogic.getClientPositionNSECUrr(ClRequest.ClientCode.Trim, ClRequest.LoginID.Trim)
            UpdateGrid(SocketID, "Client Position Request for " & ClRequest.ClientCode.Trim, "", "", "")
            If FnRes.bStatus = True Then  ' Got the Data
                Dim ClDetails As xHawkEyeStructures.mdlStructures.stClientDetails = FnRes.oRetObject
                Dim bFlag As Boolean = False
                Dim PositionResp As New xHawkEyeStructures.mdlStructures.stClientPositionResponse

                ' For example, 30 rows gives 1 packet, sent inside the loop at row index 29 with
                ' Pktcount 0.
                Dim Pkts As Integer = Ceiling(ClDetails.dtClientData.Rows.Count / 30)
                PositionResp.Pktcount = Pkts
                ReDim PositionResp.stClientPosnRespData(29)
                PositionResp.LedgerBalance = ClDetails.LedgerBal

                Dim dtClPosn As DataTable = ClDetails.dtClientData

                Dim Counter As Integer = 0

                Dim iRowCount As Integer
                For iRowCount = 0 To dtClPosn.Rows.Count - 1
                    ' When Counter reaches 29, the current row fills the last of the 30 slots and
                    ' the packet is sent.
                    If Counter = 29 Then
                        bFlag = False
                        Pkts = Pkts - 1
                        PositionResp.Pktcount = Pkts
                        mdlReq_xHawkEye.ConvertDtSttoStru(PositionResp, dtClPosn.Rows(iRowCount), Counter, False)
                        SendData2Clients(PositionResp, xHawkEyeStructures.mdlStructures.MessageCodes.CURRENCYCLNSEM2MBODDATA, SocketID)
                        ReDim PositionResp.stClientPosnRespData(29)
                        Counter = 0
                    Else
                        bFlag = True

                        mdlReq_xHawkEye.ConvertDtSttoStru(PositionResp, dtClPosn.Rows(iRowCount), Counter, False)

                        Counter = Counter + 1
                    End If

                Next

                ' Sends any rows left after the last full packet. With no rows, nothing is sent.
                If bFlag = True Then
                    Pkts = Pkts - 1
                    PositionResp.Pktcount = Pkts
                    SendData2Clients(PositionResp, xHawkEyeStructures.mdlStructures.MessageCodes.CURRENCYCLNSEM2MBODDATA, SocketID)
                End If

            Else
                SendErrorMsg(SocketID, FnRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' The error reply carries FnRes.Msg as it stands when the exception occurs.
            SendErrorMsg(SocketID, FnRes.Msg, MsgCd)
        End Try

    End Sub

End Module
