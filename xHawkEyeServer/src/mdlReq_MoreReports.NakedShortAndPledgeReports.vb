' Serves five report requests from socket clients: naked-short positions for cash and for F&O, two
' pledge summaries and a pledge detail view. Each handler decodes the raw request bytes into a
' request structure with Bytes2Struct and asks the shared g_oBusLogic object for a FuncResponse.
' On success it copies the returned DataTable rows into a fixed-size array inside a response
' structure. Full arrays are sent with SendData2Clients as they fill, with Pktcount counting down,
' and a closing packet with Pktcount 0 ends the reply. When bStatus is false, or a step throws,
' the client instead gets SendErrorMsg under the request's message code.
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlStructure
Imports ClientServer.mdlCommon
Imports ClassLibrary.mdlCommon

Partial Public Module mdlReq_MoreReports
#Region "NakedShortageReport"
    ''' <summary>
    ''' Rows are batched 150 per packet into stShortRepData. Pktcount starts at the total number of
    ''' packets and is decremented before each full packet goes out, so the client sees a descending
    ''' count ending at 0. For 320 rows, Ceiling(320/150) is 3: the packet after row index 149
    ''' carries 2, the one after index 299 carries 1, and the last 20 rows go with 0.
    ''' </summary>
    Public Sub ProcessNakedShortCashRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim oFuncRet As New FuncResponse
        Try
            Dim objClientPositionRequest As New ClientPositionDataRequest

            ' Bytes2Struct needs the target type, so a new instance supplies it through GetType
            ' before being replaced by the decoded structure.
            objClientPositionRequest = CType(Bytes2Struct(Bytes2Process, objClientPositionRequest.GetType), ClientPositionDataRequest)
            ' oFuncRet is assigned here, so if a later step throws, the catch block can still
            ' report the business layer's Msg.
            oFuncRet = g_oBusLogic.GetNakedShortCashData(objClientPositionRequest)

            If oFuncRet.bStatus Then
                ' oRetObject is treated as a DataTable whenever bStatus is true; an object of
                ' another type makes this implicit conversion throw, and the catch block reports
                ' an error.
                Dim oDT As DataTable = oFuncRet.oRetObject

                Dim stSoratge As New stShortageReportResponse
                stSoratge.stShortRepData = New stShortageReportData(149) {}
                ' Ceiling of the division: 150 rows give 1 and 151 give 2. An empty table gives 0,
                ' the loop is skipped, and only the closing packet with an all-default array is
                ' sent.
                stSoratge.Pktcount = Math.Ceiling(oDT.Rows.Count / 150)
                Dim Pos As Integer
                Dim i As Integer = 0
                For i = 0 To oDT.Rows.Count - 1
                    ' Pos is the row's slot within the current packet; row 150 lands back in slot
                    ' 0 of a freshly reallocated array.
                    Pos = i Mod 150
                    With stSoratge.stShortRepData(Pos)
                        ' BranchID, ClientCode, ScripCode, ScripCodeNSE, SymbolSeries, BOD, Rate,
                        ' the buy and sell columns, LastRate, BSE, NSE and NetQty are read without
                        ' a column check. A result set missing any of them, or holding DBNull
                        ' where CDbl, CLng, CInt or CStr is applied, throws and ends the reply
                        ' with an error message.
                        .BranchCode = oDT.Rows(i)("BranchID")

                        ' The name columns are optional; when absent, the field is set explicitly
                        ' to an empty string rather than left at the element's default.
                        If oDT.Columns.IndexOf("BranchName") <> -1 Then
                            .BranchName = oDT.Rows(i)("BranchName")
                        Else
                            .BranchName = ""
                        End If

                        .ClientCode = oDT.Rows(i)("ClientCode")

                        If oDT.Columns.IndexOf("ClientName") <> -1 Then
                            .ClientName = oDT.Rows(i)("ClientName")
                        Else
                            .ClientName = ""
                        End If

                        ' Optional numeric columns such as LedBal are skipped when absent, leaving
                        ' the element's default value. Money and rate values are multiplied by 100
                        ' before sending, so a Rate of 123.45 goes out as 12345.
                        If oDT.Columns.IndexOf("LedBal") <> -1 Then
                            .LedBal = (CDbl(oDT.Rows(i)("LedBal")) * 100)
                        End If

                        .BSEScripCode = oDT.Rows(i)("ScripCode")
                        ' TokenNo is sent as 0 for every row of this report.
                        .TokenNo = 0
                        .NSEScripCode = oDT.Rows(i)("ScripCodeNSE")
                        .SymbolSeries = oDT.Rows(i)("SymbolSeries")
                        ' Quantities are converted with CInt or CLng and are not scaled, unlike
                        ' the rate and value fields.
                        .BODQty = CInt(oDT.Rows(i)("BOD"))
                        .Rate = (CDbl(oDT.Rows(i)("Rate")) * 100)
                        .BuyQty = CLng(oDT.Rows(i)("BuyQty"))
                        .BuyAvgRate = (CDbl(oDT.Rows(i)("BuyAvgRate")) * 100)
                        .BuyValue = (CDbl(oDT.Rows(i)("BuyValue")) * 100)
                        .SellQty = CLng(oDT.Rows(i)("SellQty"))
                        .SellAvgRate = (CDbl(oDT.Rows(i)("SellAvgRate")) * 100)
                        .SellValue = (CDbl(oDT.Rows(i)("SellValue")) * 100)
                        .LastRate = (CDbl(oDT.Rows(i)("LastRate")) * 100)

                        ' BSE and NSE are copied as strings; CStr on a DBNull cell throws rather
                        ' than yielding an empty string.
                        .BSE = CStr(oDT.Rows(i)("BSE"))
                        .NSE = CStr(oDT.Rows(i)("NSE"))

                        .NetQty = CLng(oDT.Rows(i)("NetQty"))

                        ' Perc, CircuitLimit and FNOAvlb are each guarded, so the handler works
                        ' whether or not the business layer returns them.
                        If oDT.Columns.IndexOf("Perc") <> -1 Then
                            .Perc = CDbl(oDT.Rows(i)("Perc")) * 100
                        End If

                        If oDT.Columns.IndexOf("CircuitLimit") <> -1 Then
                            .CircuitLmt = CDbl(oDT.Rows(i)("CircuitLimit")) * 100
                        End If

                        If oDT.Columns.IndexOf("FNOAvlb") <> -1 Then
                            .FNOAvlb = oDT.Rows(i)("FNOAvlb")
                        End If

                        ' A packet is flushed when the 150th slot fills, except on the very last
                        ' row. That batch is left for the closing send below, so the final packet,
                        ' not a mid-stream one, carries Pktcount 0. With exactly 300 rows, the
                        ' flush at index 149 carries 1, and rows 150 to 299 go in the closing
                        ' packet.
                        If (i + 1) Mod 150 = 0 Then
                            If Not i = oDT.Rows.Count - 1 Then
                                stSoratge.Pktcount -= 1
                                SendData2Clients(stSoratge, MessageCodes.REPLY_USER_NAKED_SHORTAGE_CSH, SocketID)
                                ' ReDim without Preserve replaces the array with 150 default
                                ' elements, so a shorter final batch carries no rows left over
                                ' from the previous packet. Its unused trailing slots stay at
                                ' their defaults.
                                ReDim stSoratge.stShortRepData(149)
                            End If
                        End If

                    End With
                Next
                ' Setting 0 here marks the end of the reply whatever the countdown reached; the
                ' array holds the rows of the last batch.
                stSoratge.Pktcount = 0
                SendData2Clients(stSoratge, MessageCodes.REPLY_USER_NAKED_SHORTAGE_CSH, SocketID)

            Else
                ' A failed business call sends its Msg back under the request's own message code,
                ' not the reply code.
                SendErrorMsg(SocketID, oFuncRet.Msg, MsgCd)
            End If
        Catch ex As Exception
            ' Packets flushed before an exception are already sent, so a client may receive some
            ' data followed by the error. The error text is oFuncRet.Msg, which is what the
            ' business call returned, or what a new FuncResponse holds if the failure came before
            ' that call.
            ErrorLog(ex)
            SendErrorMsg(SocketID, oFuncRet.Msg, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same batching as the cash handler, but decodes a ClientPosnRequest, calls
    ''' GetNakedShortFNOData and replies with REPLY_USER_NAKED_SHORTAGE_FNO. It never sets the BSE
    ''' scrip code, the BSE and NSE flags, Perc, CircuitLmt or FNOAvlb, so those fields stay at
    ''' their defaults.
    ''' </summary>
    Public Sub ProcessNakedShortFNORequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim oFuncRet As New FuncResponse
        Try
            Dim objClientPositionRequest As New ClientPosnRequest

            objClientPositionRequest = CType(Bytes2Struct(Bytes2Process, objClientPositionRequest.GetType), ClientPosnRequest)
            oFuncRet = g_oBusLogic.GetNakedShortFNOData(objClientPositionRequest)

            If oFuncRet.bStatus Then
                Dim oDT As DataTable = oFuncRet.oRetObject

                Dim stSoratge As New stShortageReportResponse
                stSoratge.stShortRepData = New stShortageReportData(149) {}
                stSoratge.Pktcount = Math.Ceiling(oDT.Rows.Count / 150)
                Dim Pos As Integer
                Dim i As Integer = 0
                For i = 0 To oDT.Rows.Count - 1
                    Pos = i Mod 150
                    With stSoratge.stShortRepData(Pos)
                        .BranchCode = oDT.Rows(i)("BranchID")

                        If oDT.Columns.IndexOf("BranchName") <> -1 Then
                            .BranchName = oDT.Rows(i)("BranchName")
                        Else
                            .BranchName = ""
                        End If

                        .ClientCode = oDT.Rows(i)("ClientCode")

                        If oDT.Columns.IndexOf("ClientName") <> -1 Then
                            .ClientName = oDT.Rows(i)("ClientName")
                        Else
                            .ClientName = ""
                        End If

                        If oDT.Columns.IndexOf("LedBal") <> -1 Then
                            .LedBal = (CDbl(oDT.Rows(i)("LedBal")) * 100)
                        End If

                        .TokenNo = 0
                        .NSEScripCode = oDT.Rows(i)("ScripCodeNSE")
                        .SymbolSeries = oDT.Rows(i)("SymbolSeries")
                        .BODQty = CInt(oDT.Rows(i)("BOD"))
                        .Rate = (CDbl(oDT.Rows(i)("Rate")) * 100)
                        .BuyQty = CLng(oDT.Rows(i)("BuyQty"))
                        .BuyAvgRate = (CDbl(oDT.Rows(i)("BuyAvgRate")) * 100)
                        .BuyValue = (CDbl(oDT.Rows(i)("BuyValue")) * 100)
                        .SellQty = CLng(oDT.Rows(i)("SellQty"))
                        .SellAvgRate = (CDbl(oDT.Rows(i)("SellAvgRate")) * 100)
                        .SellValue = (CDbl(oDT.Rows(i)("SellValue")) * 100)
                        .LastRate = (CDbl(oDT.Rows(i)("LastRate")) * 100)

                        .NetQty = CLng(oDT.Rows(i)("NetQty"))

                        ' Countdown example: 151 rows give a Pktcount of 2. The flush at index 149
                        ' carries 1, and the single row at index 150 is sent alone in the closing
                        ' packet with 0.
                        If (i + 1) Mod 150 = 0 Then
                            If Not i = oDT.Rows.Count - 1 Then
                                stSoratge.Pktcount -= 1
                                SendData2Clients(stSoratge, MessageCodes.REPLY_USER_NAKED_SHORTAGE_FNO, SocketID)
                                ReDim stSoratge.stShortRepData(149)
                            End If
                        End If
                    End With
                Next
                stSoratge.Pktcount = 0
                SendData2Clients(stSoratge, MessageCodes.REPLY_USER_NAKED_SHORTAGE_FNO, SocketID)

            Else
                SendErrorMsg(SocketID, oFuncRet.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oFuncRet.Msg, MsgCd)
        End Try
    End Sub
#End Region

#Region "Pledge Summary Code"
    ''' <summary>
    ''' Pledge summary rows are reshaped into the shared client-position structure, 30 rows per
    ''' packet. Every column is optional, and some values travel in fields with other names: ISIN
    ''' goes in BranchName and PledgingQty in MktIncDec.
    ''' </summary>
    Public Sub ProcessPledgeReportI(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim oFuncRet As New FuncResponse
        Dim oDT As DataTable
        Dim strFilterName As String
        Try
            Dim objClientPositionRequest As New ClientPosnRequest

            objClientPositionRequest = CType(Bytes2Struct(Bytes2Process, objClientPositionRequest.GetType), ClientPosnRequest)

            '******************* Get Pledge Report *******************
            oFuncRet = g_oBusLogic.GetPledgeReportI(objClientPositionRequest)

            '*********************************************************

            oDT = New DataTable

            If oFuncRet.bStatus Then
                Dim oPledgeReport = New DataTable
                oPledgeReport = oFuncRet.oRetObject

                Dim stClientPositionResponse As New stClientPositionResponse
                stClientPositionResponse.stClientPosnRespData = New stClientPosnData(29) {}


                ' With 30-row packets, 61 rows give a Pktcount of 3. The flushes after index 29
                ' and index 59 carry 2 and 1, and the one remaining row closes the reply with 0.
                stClientPositionResponse.Pktcount = Math.Ceiling(oPledgeReport.Rows.Count / 30)

                Dim Pos As Integer
                Dim i As Integer = 0
                For i = 0 To oPledgeReport.Rows.Count - 1
                    Pos = i Mod 30

                    If (oPledgeReport.Columns.IndexOf("BSECODE") <> -1) Then
                        stClientPositionResponse.stClientPosnRespData(Pos).BSEScripCode = CStr(oPledgeReport.Rows(i)("BSECODE"))
                    End If

                    If (oPledgeReport.Columns.IndexOf("NSECODE") <> -1) Then
                        stClientPositionResponse.stClientPosnRespData(Pos).NSEScripCode = CStr(oPledgeReport.Rows(i)("NSECODE"))
                    End If

                    If (oPledgeReport.Columns.IndexOf("SymbolSeries") <> -1) Then
                        stClientPositionResponse.stClientPosnRespData(Pos).SymbolSeries = CStr(oPledgeReport.Rows(i)("SymbolSeries"))
                    End If

                    If (oPledgeReport.Columns.IndexOf("NetQty") <> -1) Then
                        ' NetQty is scaled by 100 here along with Rate and LiqValue, so 25 shares
                        ' are sent as 2500.
                        stClientPositionResponse.stClientPosnRespData(Pos).NetQty = CDbl(oPledgeReport.Rows(i)("NetQty")) * 100
                    End If

                    If (oPledgeReport.Columns.IndexOf("Rate") <> -1) Then
                        stClientPositionResponse.stClientPosnRespData(Pos).Rate = CDbl(oPledgeReport.Rows(i)("Rate")) * 100
                    End If

                    If (oPledgeReport.Columns.IndexOf("LiqValue") <> -1) Then
                        stClientPositionResponse.stClientPosnRespData(Pos).LiqVal = CDbl(oPledgeReport.Rows(i)("LiqValue")) * 100
                    End If

                    If (oPledgeReport.Columns.IndexOf("ISIN") <> -1) Then
                        stClientPositionResponse.stClientPosnRespData(Pos).BranchName = CStr(oPledgeReport.Rows(i)("ISIN"))
                    End If

                    If (oPledgeReport.Columns.IndexOf("PledgingQty") <> -1) Then
                        ' PledgingQty goes through CLng unscaled, which rounds any fractional part
                        ' to the nearest whole number, with halves going to even.
                        stClientPositionResponse.stClientPosnRespData(Pos).MktIncDec = CLng(oPledgeReport.Rows(i)("PledgingQty"))
                    End If

                    If (i + 1) Mod 30 = 0 Then
                        If (Not i = oPledgeReport.Rows.Count - 1) Then
                            stClientPositionResponse.Pktcount -= 1
                            SendData2Clients(stClientPositionResponse, MessageCodes.REPLY_USER_PLEDGESUMMARYI, SocketID)
                            ' Reallocation clears all 30 slots, so a partial final batch has
                            ' default values in its unused slots.
                            ReDim stClientPositionResponse.stClientPosnRespData(29)
                        End If
                    End If
                Next

                stClientPositionResponse.Pktcount = 0
                SendData2Clients(stClientPositionResponse, MessageCodes.REPLY_USER_PLEDGESUMMARYI, SocketID)

            Else
                SendErrorMsg(SocketID, oFuncRet.Msg, MsgCd)
            End If
        Catch ex As Exception
            ' The catch block replies with fixed text built around strFilterName rather than the
            ' business message, so every failure on this path gives the same wording.
            ErrorLog(ex)
            strFilterName = ""
            SendErrorMsg(SocketID, "Unable to Process " & strFilterName & " Summary Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Detail view for pledging, sent in 30-row packets under REPLY_USER_PLEDGESUMMARYII. Within
    ''' the shared position structure, PledgingAmt goes to MktIncDec, PledgingQty to AHCValue, DP to
    ''' MACode and Pool to Category.
    ''' </summary>
    Public Sub ProcessPledgeReportIDetails(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim oFuncRet As New FuncResponse
        Try
            Dim objClientPositionRequest As New ClientPosnRequest

            ' The decoded Object is assigned without CType, which relies on the implicit narrowing
            ' conversion allowed under Option Strict Off.
            objClientPositionRequest = Bytes2Struct(Bytes2Process, objClientPositionRequest.GetType)

            oFuncRet = g_oBusLogic.GetPledgeReportIDetails(objClientPositionRequest)

            ' The request is recorded through UpdateGrid before the status check, so it is logged
            ' whether or not the report succeeds.
            UpdateGrid(SocketID, "Cash Fno Posn Req For " & objClientPositionRequest.ClientCode.Trim, "", "", "")

            If oFuncRet.bStatus Then
                Dim mypledgeDT = New DataTable
                mypledgeDT = oFuncRet.oRetObject

                Dim stClientPositionResponse As New stClientPositionResponse
                stClientPositionResponse.stClientPosnRespData = New stClientPosnData(29) {}
                stClientPositionResponse.Pktcount = Math.Ceiling(mypledgeDT.Rows.Count / 30)
                Dim j As Integer = 0
                Dim i As Integer = 0

                For i = 0 To mypledgeDT.Rows.Count - 1

                    j = i Mod 30

                    If (mypledgeDT.Columns.IndexOf("ClientName") <> -1) Then
                        ' Calling ToString first turns a DBNull name into an empty string, so a
                        ' missing name does not throw; the other string columns use CStr alone and
                        ' would throw.
                        stClientPositionResponse.stClientPosnRespData(j).ClientName = CStr(mypledgeDT.Rows(i)("ClientName").ToString)
                    End If

                    If (mypledgeDT.Columns.IndexOf("ClientCode") <> -1) Then
                        stClientPositionResponse.stClientPosnRespData(j).CCode = CStr(mypledgeDT.Rows(i)("ClientCode"))
                    End If

                    If (mypledgeDT.Columns.IndexOf("SymbolSeries") <> -1) Then
                        stClientPositionResponse.stClientPosnRespData(j).SymbolSeries = CStr(mypledgeDT.Rows(i)("SymbolSeries"))
                    End If


                    If (mypledgeDT.Columns.IndexOf("LedBal") <> -1) Then
                        ' Values in this report are not multiplied by 100. LedBal and LiqValue go
                        ' through CLng, so 1234.56 is sent as 1235.
                        stClientPositionResponse.stClientPosnRespData(j).Ledger = CLng(mypledgeDT.Rows(i)("LedBal"))
                    End If

                    If (mypledgeDT.Columns.IndexOf("BOD") <> -1) Then
                        ' BOD, BuyQty and SellQty are assigned without explicit conversion and
                        ' rely on implicit conversion to the field types.
                        stClientPositionResponse.stClientPosnRespData(j).BOD = mypledgeDT.Rows(i)("BOD")
                    End If

                    If (mypledgeDT.Columns.IndexOf("BuyQty") <> -1) Then
                        stClientPositionResponse.stClientPosnRespData(j).BuyQty = mypledgeDT.Rows(i)("BuyQty")
                    End If

                    If (mypledgeDT.Columns.IndexOf("SellQty") <> -1) Then
                        stClientPositionResponse.stClientPosnRespData(j).SellQty = mypledgeDT.Rows(i)("SellQty")
                    End If

                    If (mypledgeDT.Columns.IndexOf("NetQty") <> -1) Then
                        stClientPositionResponse.stClientPosnRespData(j).NetQty = CLng(mypledgeDT.Rows(i)("NetQty"))
                    End If

                    If (mypledgeDT.Columns.IndexOf("LiqValue") <> -1) Then
                        stClientPositionResponse.stClientPosnRespData(j).LiqValue = CLng(mypledgeDT.Rows(i)("LiqValue"))
                    End If

                    If (mypledgeDT.Columns.IndexOf("PledgingAmt") <> -1) Then
                        stClientPositionResponse.stClientPosnRespData(j).MktIncDec = CLng(mypledgeDT.Rows(i)("PledgingAmt"))
                    End If

                    If (mypledgeDT.Columns.IndexOf("PledgingQty") <> -1) Then
                        stClientPositionResponse.stClientPosnRespData(j).AHCValue = CLng(mypledgeDT.Rows(i)("PledgingQty"))
                    End If

                    If (mypledgeDT.Columns.IndexOf("DP") <> -1) Then
                        stClientPositionResponse.stClientPosnRespData(j).MACode = CStr(mypledgeDT.Rows(i)("DP"))
                    End If

                    If (mypledgeDT.Columns.IndexOf("Pool") <> -1) Then
                        stClientPositionResponse.stClientPosnRespData(j).Category = CStr(mypledgeDT.Rows(i)("Pool"))
                    End If

                    If (i + 1) Mod 30 = 0 Then
                        If (Not i = mypledgeDT.Rows.Count - 1) Then
                            stClientPositionResponse.Pktcount -= 1
                            SendData2Clients(stClientPositionResponse, MessageCodes.REPLY_USER_PLEDGESUMMARYII, SocketID)
                            ReDim stClientPositionResponse.stClientPosnRespData(29)
                        End If
                    End If
                Next
                stClientPositionResponse.Pktcount = 0
                SendData2Clients(stClientPositionResponse, MessageCodes.REPLY_USER_PLEDGESUMMARYII, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncRet.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oFuncRet.Msg, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Client-level pledge summary, sent as REPLY_USER_PLEDGE_SUMMARY_III in 30-row packets. The
    ''' business call takes individual request fields instead of the whole structure, with an empty
    ''' string as the first argument and False as the last. LedBal, PledgingAmt and PledgingValue
    ''' are scaled by 100 into Ledger, NetValue and AHCValue.
    ''' </summary>
    Public Sub ProcessPledgeReportII(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim oFuncRet As New FuncResponse
        Dim oDT As DataTable
        Dim strFilterName As String
        Try
            Dim objClientPositionRequest As New ClientPosnRequest

            objClientPositionRequest = CType(Bytes2Struct(Bytes2Process, objClientPositionRequest.GetType), ClientPosnRequest)

            '******************* Get Pledge Report *******************
            oFuncRet = g_oBusLogic.GetPledgeReportII("", objClientPositionRequest.LoginID, objClientPositionRequest.Expiry,
                                                  objClientPositionRequest.percent, objClientPositionRequest.Filter, False)

            '*********************************************************

            oDT = New DataTable

            If oFuncRet.bStatus Then
                Dim oPledgeReport = New DataTable
                oPledgeReport = oFuncRet.oRetObject

                Dim stClientPositionResponse As New stClientPositionResponse
                stClientPositionResponse.stClientPosnRespData = New stClientPosnData(29) {}

                stClientPositionResponse.Pktcount = Math.Ceiling(oPledgeReport.Rows.Count / 30)

                Dim Pos As Integer
                Dim i As Integer = 0
                For i = 0 To oPledgeReport.Rows.Count - 1
                    Pos = i Mod 30

                    If (oPledgeReport.Columns.IndexOf("ClientCode") <> -1) Then
                        stClientPositionResponse.stClientPosnRespData(Pos).CCode = CStr(oPledgeReport.Rows(i)("ClientCode"))
                    End If

                    If (oPledgeReport.Columns.IndexOf("ClientName") <> -1) Then
                        stClientPositionResponse.stClientPosnRespData(Pos).ClientName = CStr(oPledgeReport.Rows(i)("ClientName"))
                    End If

                    If (oPledgeReport.Columns.IndexOf("LedBal") <> -1) Then
                        stClientPositionResponse.stClientPosnRespData(Pos).Ledger = CDbl(oPledgeReport.Rows(i)("LedBal")) * 100
                    End If

                    If (oPledgeReport.Columns.IndexOf("PledgingAmt") <> -1) Then
                        stClientPositionResponse.stClientPosnRespData(Pos).NetValue = CDbl(oPledgeReport.Rows(i)("PledgingAmt")) * 100
                    End If

                    If (oPledgeReport.Columns.IndexOf("NetDaySell") <> -1) Then
                        ' NetDaySell is converted with CDbl but not scaled, so 15 is sent as 15,
                        ' while a ledger balance of 15 goes out as 1500.
                        stClientPositionResponse.stClientPosnRespData(Pos).NetQty = CDbl(oPledgeReport.Rows(i)("NetDaySell"))
                    End If

                    If (oPledgeReport.Columns.IndexOf("PledgingValue") <> -1) Then
                        stClientPositionResponse.stClientPosnRespData(Pos).AHCValue = CDbl(oPledgeReport.Rows(i)("PledgingValue")) * 100
                    End If

                    ' A full 30-row batch is sent now unless it holds the last row; in that case
                    ' the closing Pktcount 0 packet delivers it.
                    If (i + 1) Mod 30 = 0 Then
                        If (Not i = oPledgeReport.Rows.Count - 1) Then
                            stClientPositionResponse.Pktcount -= 1
                            SendData2Clients(stClientPositionResponse, MessageCodes.REPLY_USER_PLEDGE_SUMMARY_III, SocketID)
                            ReDim stClientPositionResponse.stClientPosnRespData(29)
                        End If
                    End If
                Next

                stClientPositionResponse.Pktcount = 0
                SendData2Clients(stClientPositionResponse, MessageCodes.REPLY_USER_PLEDGE_SUMMARY_III, SocketID)

            Else
                SendErrorMsg(SocketID, oFuncRet.Msg, MsgCd)
            End If
        Catch ex As Exception
            ' As in ProcessPledgeReportI, the error reply uses fixed text rather than
            ' oFuncRet.Msg.
            ErrorLog(ex)
            strFilterName = ""
            SendErrorMsg(SocketID, "Unable to Process " & strFilterName & " Summary Request", MsgCd)
        End Try
    End Sub
#End Region

End Module
