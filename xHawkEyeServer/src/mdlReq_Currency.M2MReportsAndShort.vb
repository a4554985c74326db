' Turns binary currency report requests from a client socket into paged table replies. Each
' handler decodes the request bytes into a ClientPosnRequest and asks the shared g_oBusLogic
' object for a DataTable. It copies each row into a fixed-size array inside a response structure
' and sends the array whenever it fills. The count field counts down from the number of pages, and
' the final packet always goes out with zero, so a client can stop reading there. If the business
' call reports failure or an exception is raised, an error message goes to the same socket under
' the request's message code instead.
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlStructure
Imports ClientServer
Imports xHawkEyeDataLayer
Imports ClassLibrary
Partial Module mdlReq_Currency
    ''' <summary>
    ''' Pages the M2M summary 50 entries at a time. Replies always carry CurrencyM2MSummary; MsgCd
    ''' is used only for error replies.
    ''' </summary>
    Public Sub ProcessCUMCXCurrM2MSummary(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim Response As New FuncResponse
        Try
            Dim stClientPositionReq As New ClientPosnRequest
            ' Bytes2Struct returns a new object that replaces the instance created above, which
            ' only supplies the target type.
            stClientPositionReq = Bytes2Struct(Bytes2Process, stClientPositionReq.GetType)
            Response = g_oBusLogic.GetMCXCurrM2MSummary(stClientPositionReq)
            If Response.bStatus = True Then
                Dim dtData As New DataTable
                dtData = Response.oRetObject
                Dim RepsonsePkt As New stCurrencyM2MSummaryResponse
                ' The array must hold exactly 50 entries to match the cnt Mod 50 slot index and
                ' the page checks below.
                ReDim RepsonsePkt.M2MSUmmData(49)
                ' The starting count is the number of pages needed: 120 rows gives Ceiling(2.4) =
                ' 3. With 0 rows it is 0, the loop is skipped and a single packet of default
                ' entries is still sent at the end.
                RepsonsePkt.PktCount = Math.Ceiling(dtData.Rows.Count / 50)
                For cnt As Integer = 0 To dtData.Rows.Count - 1
                    ' Slot within the current page; for example, row 57 lands in slot 7 of the
                    ' second page.
                    Dim i As Integer = cnt Mod 50
                    With RepsonsePkt.M2MSUmmData(i)
                        .ClientCode = dtData.Rows(cnt)("ClientCode").ToString
                        .BranchID = dtData.Rows(cnt)("BranchID").ToString
                        .BranchName = dtData.Rows(cnt)("BranchName").ToString
                        .ClientName = dtData.Rows(cnt)("ClientName").ToString
                        .CustCode = dtData.Rows(cnt)("CustCode").ToString
                        ' Amounts are multiplied by 100 before sending, so 12.34 goes out as 1234.
                        .CULedBal = dtData.Rows(cnt)("CULedBal") * 100
                        .InitSPANMgn = dtData.Rows(cnt)("InitSPANMgn") * 100
                        ' This column and the others guarded by IndexOf may be absent from the
                        ' table; when IndexOf returns -1 the field keeps the default value from
                        ' the freshly dimensioned array.
                        If dtData.Columns.IndexOf("InitExpMgn") <> -1 Then .InitExpMgn = dtData.Rows(cnt)("InitExpMgn") * 100
                        If dtData.Columns.IndexOf("InitTotMgn") <> -1 Then .InitTotMgn = dtData.Rows(cnt)("InitTotMgn") * 100
                        .CurrencyM2M = dtData.Rows(cnt)("CurrencyMTM") * 100
                        .OptBuyPrem = dtData.Rows(cnt)("OptBuyPrem") * 100
                        .OptSellPrem = dtData.Rows(cnt)("OptSellPrem") * 100
                        .OptBSPrem = dtData.Rows(cnt)("OptBSPrem") * 100
                        .DayObligation = dtData.Rows(cnt)("DayObligation") * 100
                        .TodaysSPANMgn = dtData.Rows(cnt)("TodaysSPANMgn") * 100
                        If dtData.Columns.IndexOf("TodaysExpMgn") <> -1 Then .TodaysExpMgn = dtData.Rows(cnt)("TodaysExpMgn") * 100
                        If dtData.Columns.IndexOf("TodaysTotMgn") <> -1 Then .TodaysTotMgn = dtData.Rows(cnt)("TodaysTotMgn") * 100
                        ' Column and field names differ in places: IncDecSPANMgn feeds
                        ' IncDecMargin, CurrencyMTM feeds CurrencyM2M and OptMTM feeds OptM2M.
                        .IncDecMargin = dtData.Rows(cnt)("IncDecSPANMgn") * 100
                        If dtData.Columns.IndexOf("IncDecExpMargin") <> -1 Then .IncDecExpMargin = dtData.Rows(cnt)("IncDecExpMargin") * 100
                        If dtData.Columns.IndexOf("IncDecTotMargin") <> -1 Then .IncDecTotMargin = dtData.Rows(cnt)("IncDecTotMargin") * 100
                        .NetObligation = dtData.Rows(cnt)("NetObligation") * 100
                        .OptM2M = dtData.Rows(cnt)("OptMTM") * 100
                        If dtData.Columns.IndexOf("OptLiqValue") <> -1 Then .OptLiqValue = dtData.Rows(cnt)("OptLiqValue") * 100
                        If dtData.Columns.IndexOf("Collateral") <> -1 Then .Collateral = dtData.Rows(cnt)("Collateral") * 100
                        If dtData.Columns.IndexOf("M2MPerc") <> -1 Then .M2MPerc = dtData.Rows(cnt)("M2MPerc") * 100
                        If dtData.Columns.IndexOf("MgnPerc") <> -1 Then .MgnPerc = dtData.Rows(cnt)("MgnPerc") * 100
                        If dtData.Columns.IndexOf("TDayBal") <> -1 Then .TDayBal = dtData.Rows(cnt)("TDayBal") * 100
                        If dtData.Columns.IndexOf("UnclearChq") <> -1 Then .Unclearchq = dtData.Rows(cnt)("UnclearChq") * 100
                    End With
                    ' A page is full after every 50th row. With 120 rows, the count drops to 2 and
                    ' is sent after row 49, then drops to 1 and is sent after row 99. The last 20
                    ' rows go out in the closing packet with count 0.
                    If (cnt + 1) Mod 50 = 0 Then
                        ' When the last row exactly fills a page, as with 100 rows, the page is
                        ' not sent here. Leaving the loop lets the closing send deliver it with
                        ' count 0, so no empty trailing packet follows.
                        If cnt = dtData.Rows.Count - 1 Then Exit For

                        RepsonsePkt.PktCount = RepsonsePkt.PktCount - 1
                        SendData2Clients(RepsonsePkt, MessageCodes.CurrencyM2MSummary, SocketID)
                        ' ReDim without Preserve gives a new array of default entries, so the
                        ' unused slots of a short final page carry nothing from the previous page.
                        ReDim RepsonsePkt.M2MSUmmData(49)
                    End If

                Next
                ' The closing packet is always marked 0, whatever the countdown reached; on a
                ' partial page, slots past the last row stay at defaults.
                RepsonsePkt.PktCount = 0
                SendData2Clients(RepsonsePkt, MessageCodes.CurrencyM2MSummary, SocketID)
            Else
                ' The business layer's own failure message is passed back to the requester.
                SendErrorMsg(SocketID, Response.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            ' This handler sends fixed text on an exception, while the other handlers send
            ' Response.Msg.
            SendErrorMsg(SocketID, "Unable to M2M Process MCX-SX Summary Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Same paging scheme with 200-entry pages; replies carry MCXCurrM2Msummary whatever Msgcd was.
    ''' </summary>
    Public Sub ProcessCurrencyM2MReportRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim Response As New FuncResponse
        Try
            Dim stClientPositionReq As New ClientPosnRequest
            stClientPositionReq = Bytes2Struct(Bytes2Process, stClientPositionReq.GetType)
            Response = g_oBusLogic.GetCurrencyM2MReportData(stClientPositionReq)
            If Response.bStatus = True Then
                Dim dtData As New DataTable
                dtData = Response.oRetObject
                Dim RepsonsePkt As New stCurrencyM2MDataRepsonse
                ' The 200 here must agree with the 200 used in the count, the slot index and the
                ' page-full check.
                ReDim RepsonsePkt.CurrencyM2MData(199)
                RepsonsePkt.Pktcount = Math.Ceiling(dtData.Rows.Count / 200)
                For cnt As Integer = 0 To dtData.Rows.Count - 1
                    Dim i As Integer = cnt Mod 200
                    With RepsonsePkt.CurrencyM2MData(i)
                        ' Text columns are trimmed here, unlike in the summary handler.
                        .BranchID = dtData.Rows(cnt)("BranchID").ToString.Trim
                        .ClientCode = dtData.Rows(cnt)("ClientCode").ToString.Trim
                        .ClientName = dtData.Rows(cnt)("ClientName").ToString.Trim
                        ' Money and percentage columns are scaled by 100, so a MarginPerc of 7.5
                        ' is sent as 750.
                        .Deposit = dtData.Rows(cnt)("Deposit") * 100
                        .TotalM2M = dtData.Rows(cnt)("MTM") * 100
                        .M2MPerC = dtData.Rows(cnt)("MTMPerc") * 100
                        .TotalMargin = dtData.Rows(cnt)("TotalMargin") * 100
                        .MarginPerc = dtData.Rows(cnt)("MarginPerc") * 100
                        .ChequeRecd = dtData.Rows(cnt)("ChequeRecd") * 100
                        .NetFund = dtData.Rows(cnt)("NetFund") * 100
                        ' Optional columns; when a column is absent, its field stays at the array
                        ' default.
                        If dtData.Columns.IndexOf("EqNetFundMgn") <> -1 Then .EqNetFundMgn = dtData.Rows(cnt)("EqNetFundMgn") * 100
                        If dtData.Columns.IndexOf("ComNetFund") <> -1 Then .ComNetFund = dtData.Rows(cnt)("ComNetFund") * 100
                    End With
                    If (cnt + 1) Mod 200 = 0 Then
                        ' A last row that exactly fills a page is left for the closing zero-count
                        ' send.
                        If cnt = dtData.Rows.Count - 1 Then Exit For
                        RepsonsePkt.Pktcount = RepsonsePkt.Pktcount - 1
                        SendData2Clients(RepsonsePkt, MessageCodes.MCXCurrM2Msummary, SocketID)
                        ReDim RepsonsePkt.CurrencyM2MData(199)
                    End If
                Next
                RepsonsePkt.Pktcount = 0
                SendData2Clients(RepsonsePkt, MessageCodes.MCXCurrM2Msummary, SocketID)
            Else
                SendErrorMsg(SocketID, Response.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Response.Msg holds the business-logic message only if GetCurrencyM2MReportData
            ' returned before the exception. Otherwise it holds whatever New FuncResponse set.
            SendErrorMsg(SocketID, Response.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Identical to ProcessCurrencyM2MReportRequest step for step, except that replies carry
    ''' CurrencyM2MDataNew.
    ''' </summary>
    Public Sub ProcessCurrencyM2MReportNewRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim Response As New FuncResponse
        Try
            Dim stClientPositionReq As New ClientPosnRequest
            stClientPositionReq = Bytes2Struct(Bytes2Process, stClientPositionReq.GetType)
            Response = g_oBusLogic.GetCurrencyM2MReportData(stClientPositionReq)
            If Response.bStatus = True Then
                Dim dtData As New DataTable
                dtData = Response.oRetObject
                Dim RepsonsePkt As New stCurrencyM2MDataRepsonse
                ReDim RepsonsePkt.CurrencyM2MData(199)
                ' With 450 rows this starts at Ceiling(2.25) = 3, and clients see counts 2, 1 and
                ' 0.
                RepsonsePkt.Pktcount = Math.Ceiling(dtData.Rows.Count / 200)
                For cnt As Integer = 0 To dtData.Rows.Count - 1
                    Dim i As Integer = cnt Mod 200
                    With RepsonsePkt.CurrencyM2MData(i)
                        .BranchID = dtData.Rows(cnt)("BranchID").ToString.Trim
                        .ClientCode = dtData.Rows(cnt)("ClientCode").ToString.Trim
                        .ClientName = dtData.Rows(cnt)("ClientName").ToString.Trim
                        .Deposit = dtData.Rows(cnt)("Deposit") * 100
                        .TotalM2M = dtData.Rows(cnt)("MTM") * 100
                        .M2MPerC = dtData.Rows(cnt)("MTMPerc") * 100
                        .TotalMargin = dtData.Rows(cnt)("TotalMargin") * 100
                        .MarginPerc = dtData.Rows(cnt)("MarginPerc") * 100
                        .ChequeRecd = dtData.Rows(cnt)("ChequeRecd") * 100
                        .NetFund = dtData.Rows(cnt)("NetFund") * 100
                        If dtData.Columns.IndexOf("EqNetFundMgn") <> -1 Then .EqNetFundMgn = dtData.Rows(cnt)("EqNetFundMgn") * 100
                        If dtData.Columns.IndexOf("ComNetFund") <> -1 Then .ComNetFund = dtData.Rows(cnt)("ComNetFund") * 100
                    End With
                    If (cnt + 1) Mod 200 = 0 Then
                        ' When the row count is a multiple of 200, the last full page goes out as
                        ' the zero-count packet instead of here.
                        If cnt = dtData.Rows.Count - 1 Then Exit For
                        RepsonsePkt.Pktcount = RepsonsePkt.Pktcount - 1
                        SendData2Clients(RepsonsePkt, MessageCodes.CurrencyM2MDataNew, SocketID)
                        ReDim RepsonsePkt.CurrencyM2MData(199)
                    End If
                Next
                RepsonsePkt.Pktcount = 0
                SendData2Clients(RepsonsePkt, MessageCodes.CurrencyM2MDataNew, SocketID)
            Else
                SendErrorMsg(SocketID, Response.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' As in the other handlers, the error text depends on whether the business call had
            ' returned.
            SendErrorMsg(SocketID, Response.Msg, Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Pages the combined currency shortage rows 200 at a time; replies carry CommCurrOpenPos.
    ''' </summary>
    Public Sub ProcessCombinedCurrenyShortRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim Response As New FuncResponse
        Try
            Dim stClientPositionReq As New ClientPosnRequest
            stClientPositionReq = Bytes2Struct(Bytes2Process, stClientPositionReq.GetType)
            Response = g_oBusLogic.GetCombinedCurrenyShort(stClientPositionReq)
            If Response.bStatus = True Then
                ' The returned object is assigned straight to a DataTable, so a result of another
                ' type raises an exception and leads to the error reply.
                Dim dtData As DataTable = Response.oRetObject
                Dim RepsonsePkt As New stShortageReportCurrResponse
                Dim iTokenNo As Integer
                ReDim RepsonsePkt.stShortRepCurrData(199)
                RepsonsePkt.Pktcount = Math.Ceiling(dtData.Rows.Count / 200)
                For cnt As Integer = 0 To dtData.Rows.Count - 1
                    Dim i As Integer = cnt Mod 200
                    With RepsonsePkt.stShortRepCurrData(i)
                        ' These fields are assigned the raw cell values, relying on implicit
                        ' conversion to the field types.
                        .BranchCode = dtData.Rows(cnt)("BranchID")
                        .ClientCode = dtData.Rows(cnt)("ClientCode")
                        ' TokenNo is the numeric form of ScripCode, or 0 when the code is not
                        ' numeric. For example, "500" gives 500, while ScripCode below keeps the
                        ' raw value.
                        If IsNumeric(dtData.Rows(cnt)("ScripCode")) Then iTokenNo = CInt(dtData.Rows(cnt)("ScripCode")) Else iTokenNo = 0
                        .TokenNo = iTokenNo
                        .ScripCode = dtData.Rows(cnt)("ScripCode")
                        .SymbolSeries = dtData.Rows(cnt)("SymbolSeries")
                        .Exchange = dtData.Rows(cnt)("Exchange")
                        ' Quantities, rates and values here are sent unscaled; only the optional
                        ' columns below are multiplied by 100.
                        .BODQty = dtData.Rows(cnt)("BOD")
                        .Rate = dtData.Rows(cnt)("Rate")
                        .BuyQty = dtData.Rows(cnt)("BuyQty")
                        .BuyAvgRate = dtData.Rows(cnt)("BuyAvgRate")
                        .BuyValue = dtData.Rows(cnt)("BuyValue")
                        .SellQty = dtData.Rows(cnt)("SellQty")
                        .SellAvgRate = dtData.Rows(cnt)("SellAvgRate")
                        .SellValue = dtData.Rows(cnt)("SellValue")
                        .LastRate = dtData.Rows(cnt)("LastRate")
                        .NetQty = dtData.Rows(cnt)("NetQty")
                        ' Optional money columns are scaled by 100 only when present; Booked feeds
                        ' BkdPL and M2M feeds MTMPL.
                        If dtData.Columns.IndexOf("LiqValue") <> -1 Then .LiqValue = dtData.Rows(cnt)("LiqValue") * 100
                        If dtData.Columns.IndexOf("Booked") <> -1 Then .BkdPL = dtData.Rows(cnt)("Booked") * 100
                        If dtData.Columns.IndexOf("M2M") <> -1 Then .MTMPL = dtData.Rows(cnt)("M2M") * 100
                        If dtData.Columns.IndexOf("BookedM2M") <> -1 Then .BkdMTM = dtData.Rows(cnt)("BookedM2M") * 100
                        If dtData.Columns.IndexOf("NetValue") <> -1 Then .NetValue = dtData.Rows(cnt)("NetValue") * 100
                        If dtData.Columns.IndexOf("SpanMgn") <> -1 Then .SPANMgn = dtData.Rows(cnt)("SpanMgn") * 100
                        If dtData.Columns.IndexOf("ExpMgn") <> -1 Then .ExpMgn = dtData.Rows(cnt)("ExpMgn") * 100

                    End With
                    ' A page is sent after every 200th row, with the count decremented before each
                    ' send.
                    If (cnt + 1) Mod 200 = 0 Then
                        ' A last row that fills a page exactly is left for the closing zero-count
                        ' send.
                        If cnt = dtData.Rows.Count - 1 Then Exit For
                        RepsonsePkt.Pktcount = RepsonsePkt.Pktcount - 1
                        SendData2Clients(RepsonsePkt, MessageCodes.CommCurrOpenPos, SocketID)
                        ReDim RepsonsePkt.stShortRepCurrData(199)
                    End If
                Next
                ' The closing packet carries the remaining rows, or none, with count 0.
                RepsonsePkt.Pktcount = 0
                SendData2Clients(RepsonsePkt, MessageCodes.CommCurrOpenPos, SocketID)
            Else
                SendErrorMsg(SocketID, Response.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Response.Msg is meaningful only if GetCombinedCurrenyShort returned before the
            ' failure.
            SendErrorMsg(SocketID, Response.Msg, MsgCd)
        End Try
    End Sub

End Module
