' Answers client requests for commodity margin, back-office and arbitrage reports. Each handler
' unpacks the request bytes with Bytes2Struct and asks g_oBusLogic for a FuncResponse. On success
' it streams the returned DataTable back to the same socket in fixed-size packets. Rows fill a
' reusable array slot by slot, and each full array is sent with its packet count lowered by one,
' so the client can count down to the last packet. A business failure returns its Msg through
' SendErrorMsg under the request's message code, and an exception is logged and also answered with
' an error message.
Imports xHawkEyeStructures
Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeStructures.mdlStructMCX
Imports xHawkEyeDataLayer.mdlEnum
Imports ClassLibrary
Imports ClassLibrary.mdlCommon
Imports ClientServer.mdlCommon
Partial Module mdlReq_MCXNCDEX

#Region " Code Added 28 may 2015"
    ''' <summary>
    ''' Sends the MINEZO commodity margin report in packets of up to 150 rows, in reply to a
    ''' ClientPosnRequest.
    ''' </summary>
    Public Sub ProcessMINEZOCommodityMarginReportRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim oFuncResp As New mdlStructure.FuncResponse
        Dim odtExchgData As New DataTable
        Try
            Dim oReqPkt As mdlStructures.ClientPosnRequest
            ' Bytes2Struct lays the raw bytes onto ClientPosnRequest's layout. oReqPkt supplies
            ' only its type on this line, so its value before the call does not matter.
            oReqPkt = CType(Bytes2Struct(Bytes2Process, oReqPkt.GetType), mdlStructures.ClientPosnRequest)

            ' The handler needs oRetObject to be a DataTable when bStatus is True. The cast below
            ' throws otherwise, and the catch replies with a fixed error.
            oFuncResp = g_oBusLogic.GetMINEZOCommodityMarginReportData(oReqPkt)

            If oFuncResp.bStatus Then
                Dim odt As New DataTable

                odt = CType(oFuncResp.oRetObject, DataTable)
                Dim stMINEZOCommMgnRepPkt As New stMINEZOCommodityMgnReportResponse

                ' The upper bound 149 gives 150 slots, matching the Mod 150 chunking below, so the
                ' two numbers must change together.
                ReDim stMINEZOCommMgnRepPkt.stCommMgnData(149)
                ' Total packets, rounded up: 320 rows give Ceiling(2.13) = 3. With no rows this is
                ' 0, and one packet with empty slots is still sent after the loop.
                stMINEZOCommMgnRepPkt.PktCount = Math.Ceiling(odt.Rows.Count / 150)

                Dim i As Integer
                Dim j As Integer
                For i = 0 To odt.Rows.Count - 1
                    ' j is the slot within the current packet. The 151st row (i = 150) lands in
                    ' slot 0 of the second packet.
                    j = i Mod 150
                    With stMINEZOCommMgnRepPkt.stCommMgnData(j)
                        .BranchID = odt.Rows(i)("BranchId").ToString.Trim
                        .ClientCode = odt.Rows(i)("ClientCode").ToString.Trim
                        ' Amounts and percentages are multiplied by 100 before sending, so 12.34
                        ' goes out as 1234 and the receiver must divide back. A DBNull in any of
                        ' these columns makes CType throw, and the request ends in the catch.
                        .CommLedBal = CType(odt.Rows(i)("LedBal"), Double) * 100
                        .M2M = CType(odt.Rows(i)("M2M"), Double) * 100
                        .NetDeposit = CType(odt.Rows(i)("NetDeposit"), Double) * 100
                        .M2MPerc = CType(odt.Rows(i)("M2MPerc"), Double) * 100
                        .ChequesRecd = CType(odt.Rows(i)("ChequesRecd"), Double) * 100
                        .NetPending = CType(odt.Rows(i)("NetPending"), Double) * 100
                        .PendingM2MPerc = CType(odt.Rows(i)("PendingM2MPerc"), Double) * 100
                        .SPANMgn = CType(odt.Rows(i)("SPANMgn"), Double) * 100
                        .MarginPerc = CType(odt.Rows(i)("MarginPerc"), Double) * 100
                        .ShortMargin = CType(odt.Rows(i)("ShortMargin"), Double) * 100
                        .MarginPercWOPending = CType(odt.Rows(i)("MarginPercWOPending"), Double) * 100

                    End With
                    ' A chunk is full when i + 1 is a multiple of 150. It is sent here only if
                    ' more rows follow. On the last row it is left for the send after the loop, so
                    ' an exact multiple of 150 rows yields no duplicate or empty trailing packet.
                    If ((i + 1) Mod 150 = 0) Then
                        If (i <> odt.Rows.Count - 1) Then
                            ' Lowering the count before sending makes it mean packets still to
                            ' come. With 320 rows the loop sends counts 2 and then 1, and the
                            ' final packet carries 0.
                            stMINEZOCommMgnRepPkt.PktCount -= 1
                            SendData2Clients(stMINEZOCommMgnRepPkt, mdlStructures.MessageCodes.GetMINEZOCommodityMarginRepRes, SocketID)
                            ' A fresh array keeps the previous chunk's rows out of the next
                            ' packet. Without it, the last partial packet would repeat old entries
                            ' in its unused slots.
                            ReDim stMINEZOCommMgnRepPkt.stCommMgnData(149)
                        End If
                    End If
                Next
                ' The last packet holds the remaining rows in its leading slots, followed by
                ' default entries, and its count is forced to 0.
                stMINEZOCommMgnRepPkt.PktCount = 0
                SendData2Clients(stMINEZOCommMgnRepPkt, mdlStructures.MessageCodes.GetMINEZOCommodityMarginRepRes, SocketID)
            Else
                ' The business layer's failure text goes back under the original request code.
                SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process MCX Summary Request", MsgCd)
        End Try
    End Sub
#End Region

#Region "Added on 14 June 2015"
    ''' <summary>
    ''' Builds the combined MCX/NCDEX commodity margin summary in packets of 100 rows, using the
    ''' same count-down scheme as the MINEZO report.
    ''' </summary>
    Public Sub ProcessCONCommodityMarginSummaryRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim oFuncResp As New mdlStructure.FuncResponse
        Dim odtExchgData As New DataTable
        Try
            Dim oReqPkt As mdlStructures.ClientPosnRequest
            ' The request is unpacked the same way as in the margin report, as a
            ' ClientPosnRequest.
            oReqPkt = CType(Bytes2Struct(Bytes2Process, oReqPkt.GetType), mdlStructures.ClientPosnRequest)

            oFuncResp = g_oBusLogic.GetCONCommodityMarginSummaryData(oReqPkt)

            If oFuncResp.bStatus Then
                Dim odt As New DataTable

                odt = CType(oFuncResp.oRetObject, DataTable)
                Dim stCONCommMgnSummRepPkt As New stCONCommodityMarginSummaryResponse

                ReDim stCONCommMgnSummRepPkt.stCommMgnSummData(99)
                stCONCommMgnSummRepPkt.Pktcount = Math.Ceiling(odt.Rows.Count / 100)

                Dim i As Integer
                Dim j As Integer
                For i = 0 To odt.Rows.Count - 1
                    j = i Mod 100
                    With stCONCommMgnSummRepPkt.stCommMgnSummData(j)
                        ' Columns are assigned as returned, relying on implicit conversion to the
                        ' field types. Unlike the MINEZO report, there is no ×100 scaling here.
                        .BranchID = odt.Rows(i)("BranchID")
                        .ClientCode = odt.Rows(i)("ClientCode")
                        .ClientName = odt.Rows(i)("ClientName")
                        .LedBal = odt.Rows(i)("LedBal")
                        .UpdatedLedBal = odt.Rows(i)("UpdatedLedBal")
                        .UnClearChq = odt.Rows(i)("UnClearChq")
                        ' Expense, NetAvailable and NoofTimes are optional. Columns.IndexOf
                        ' returns -1 when the business table lacks the column, and the field then
                        ' keeps its default.
                        If odt.Columns.IndexOf("Expense") <> -1 Then
                            .Expense = odt.Rows(i)("Expense")
                        End If

                        .MCXSPANMgn = odt.Rows(i)("MCXSPANMgn")
                        .NCDEXSPANMgn = odt.Rows(i)("NCDEXSPANMgn")
                        .MCXAddnlMgn = odt.Rows(i)("MCXAddnlMgn")
                        .NCDEXAddnlMgn = odt.Rows(i)("NCDEXAddnlMgn")
                        .TotalMgn = odt.Rows(i)("TotalMgn")
                        .MgnShortFall = odt.Rows(i)("MgnShortFall")
                        .MgnPerc = odt.Rows(i)("MgnPerc")
                        .M2M = odt.Rows(i)("M2M")
                        .M2MPerc = odt.Rows(i)("M2MPerc")
                        If odt.Columns.IndexOf("NetAvailable") <> -1 Then
                            .NetAvailable = odt.Rows(i)("NetAvailable")
                        End If
                        If odt.Columns.IndexOf("NoofTimes") <> -1 Then
                            .NoofTimes = odt.Rows(i)("NoofTimes")

                        End If


                    End With
                    ' Same full-chunk test at 100 rows: 250 rows give counts 2 and 1 in the loop,
                    ' then 0 for the final packet.
                    If ((i + 1) Mod 100 = 0) Then
                        If (i <> odt.Rows.Count - 1) Then
                            stCONCommMgnSummRepPkt.Pktcount -= 1
                            SendData2Clients(stCONCommMgnSummRepPkt, mdlStructures.MessageCodes.GetCONCommodityMarginSummaryRepRes, SocketID)
                            ReDim stCONCommMgnSummRepPkt.stCommMgnSummData(99)
                        End If
                    End If
                Next
                stCONCommMgnSummRepPkt.Pktcount = 0
                SendData2Clients(stCONCommMgnSummRepPkt, mdlStructures.MessageCodes.GetCONCommodityMarginSummaryRepRes, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Commodity Margin Summary Request", MsgCd)
        End Try
    End Sub
#End Region

#Region "Added 20 Jun 2015 "
    ''' <summary>
    ''' Lists a client's back-office exchanges in packets of 50 entries, reusing the stExpiryDate
    ''' structure for the reply.
    ''' </summary>
    Public Sub ProcessGetCommodityClientBOSegmentRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Int32, ByVal MsgCd As MessageCodes)

        Dim oReq As New mdlStructures.ClientPosnRequest
        Dim DataWithZero As Integer

        Try
            DataWithZero = oReq.DataWithZero
            oReq = CType(Bytes2Struct(Bytes2Process, oReq.GetType), mdlStructures.ClientPosnRequest)

            ' GetClientBOSegment receives the unpacked request and returns the exchange rows in
            ' oRetObject.
            Dim oFuncResp As mdlStructure.FuncResponse = g_oBusLogic.GetClientBOSegment(oReq)

            If (oFuncResp.bStatus) Then
                Dim oDt As New DataTable
                oDt = oFuncResp.oRetObject
                Dim stExpDate As New stExpiryDate

                ' The 50 slots here must stay in step with the Mod 50 chunking and the Ceiling
                ' divisor. For example, 120 rows give 3 packets with counts 2, 1 and 0.
                ReDim stExpDate.stExpData(49)

                stExpDate.PktCount = Math.Ceiling(oDt.Rows.Count / 50)

                Dim i As Integer
                Dim j As Integer

                For i = 0 To oDt.Rows.Count - 1
                    j = i Mod 50
                    ' Only the Exchange column is sent, carried in each entry's BSEGroupName
                    ' field.
                    stExpDate.stExpData(j).BSEGroupName = oDt.Rows(i)("Exchange")

                    If (i + 1) Mod 50 = 0 Then
                        If i <> oDt.Rows.Count - 1 Then
                            stExpDate.PktCount -= 1
                            SendData2Clients(stExpDate, mdlStructures.MessageCodes.GetClientBOSegmentPositionResponse, SocketID)
                            ' Reallocating clears the slots so that a short final packet holds
                            ' only its own exchanges.
                            ReDim stExpDate.stExpData(49)
                        End If
                    End If

                Next
                stExpDate.PktCount = 0
                SendData2Clients(stExpDate, mdlStructures.MessageCodes.GetClientBOSegmentPositionResponse, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
                Exit Sub
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Get Client Back office details Request", MsgCd)
        End Try
    End Sub

#End Region

#Region "Added 20 Jun 2015"
    ''' <summary>
    ''' Streams client back-office ledger entries in packets of 100 rows. Unlike the handlers above,
    ''' it keeps the count in a local Pktcount and copies it into the structure just before each
    ''' send.
    ''' </summary>
    Public Sub ProcessCommodityClientBackOffDetailsRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Int32, ByVal MsgCd As MessageCodes)
        Dim oFuncResp As New mdlStructure.FuncResponse
        Try
            Dim oReq As New mdlStructures.ClientPosnRequest
            oReq = CType(Bytes2Struct(Bytes2Process, oReq.GetType), mdlStructures.ClientPosnRequest)
            oFuncResp = g_oBusLogic.GetClientBackOfficeDetails(oReq)

            If (oFuncResp.bStatus) Then

                Dim oDt As DataTable
                Dim Pktcount As Integer
                Dim stClBODetailsRes As stClBODetailsResponse

                oDt = CType(oFuncResp.oRetObject, DataTable)
                ' The structure's data array is sized here to 100 slots, matching the Mod 100
                ' chunking below.
                ReDim stClBODetailsRes.stCLBOData(99)
                ' For 250 rows this is Ceiling(2.5) = 3.
                Pktcount = Math.Ceiling(oDt.Rows.Count / 100)

                Dim i As Integer
                Dim j As Integer
                For i = 0 To oDt.Rows.Count - 1
                    j = i Mod 100
                    With stClBODetailsRes.stCLBOData(j)
                        .ClientCode = oDt.Rows(i)("ClientCode")
                        .LedgerNo = oDt.Rows(i)("LedgerNo")
                        .Filler1 = oDt.Rows(i)("Filler1")
                        .Filler2 = oDt.Rows(i)("Filler2")
                        .Remarks = oDt.Rows(i)("Remarks")
                        .DrCr = oDt.Rows(i)("DrCr")
                        ' Debit, credit and net amounts are scaled by 100, so 12.34 becomes 1234.
                        ' CDbl throws on DBNull, which ends in the catch.
                        .DrAmount = CDbl(oDt.Rows(i)("DrAmount")) * 100
                        .CrAmount = CDbl(oDt.Rows(i)("CrAmount")) * 100
                        .Exchange = oDt.Rows(i)("Exchange")
                        .NetAmount = CDbl(oDt.Rows(i)("NetAmount")) * 100
                        .Datadt = oDt.Rows(i)("Datadt")

                    End With

                    ' A full chunk is sent only when rows remain. With exactly 200 rows, the loop
                    ' sends one packet with count 1 and leaves the second for the final send.
                    If ((i + 1) Mod 100 = 0) Then
                        If (i <> oDt.Rows.Count - 1) Then
                            Pktcount -= 1
                            stClBODetailsRes.Pktcount = Pktcount
                            SendData2Clients(stClBODetailsRes, mdlStructures.MessageCodes.GetClientBODetailsResponse, SocketID)
                            ReDim stClBODetailsRes.stCLBOData(99)
                        End If
                    End If
                Next
                ' The final count is one more decrement rather than a fixed 0. The loop has
                ' already sent Ceiling(n/100) - 1 packets, so this leaves 0 for any non-empty
                ' table and -1 when the table is empty.
                Pktcount -= 1
                stClBODetailsRes.Pktcount = Pktcount
                SendData2Clients(stClBODetailsRes, mdlStructures.MessageCodes.GetClientBODetailsResponse, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' This catch forwards oFuncResp.Msg rather than a fixed text, so the message depends
            ' on how far processing got before the exception.
            SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
        End Try
    End Sub
#End Region

#Region "Added on 01 July 2015"
    ''' <summary>
    ''' Sends the commodity arbitrage report 3 summary in packets of 150 rows under
    ''' GetCommArbitrageRep3Result. Like the back-office handler, it counts down with a local
    ''' pktcount.
    ''' </summary>
    Public Sub ProcessCommArbitReport3Request(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal sRepType As String, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim oFuncResp As New mdlStructure.FuncResponse
        Try
            Dim oReqPkt As mdlStructures.ClientPosnRequest
            oReqPkt = CType(Bytes2Struct(Bytes2Process, oReqPkt.GetType), mdlStructures.ClientPosnRequest)

            oFuncResp = g_oBusLogic.GetCommArbitrageRep3Data(oReqPkt)

            If oFuncResp.bStatus Then
                Dim odt As DataTable
                Dim pktcount As Integer
                Dim StCommArbitrageRep3Result As stArbitrageRep3Response

                odt = CType(oFuncResp.oRetObject, DataTable)
                ' For 320 rows this is 3, and the loop and final send emit counts 2, 1 and 0.
                pktcount = Math.Ceiling(odt.Rows.Count / 150)
                ReDim StCommArbitrageRep3Result.ArbitrageRep3Data(149)

                Dim i, j As Integer
                For i = 0 To odt.Rows.Count - 1
                    j = i Mod 150
                    StCommArbitrageRep3Result.Pktcount = pktcount
                    With StCommArbitrageRep3Result.ArbitrageRep3Data(j)
                        ' The response structure is shared with the detail handler. In this
                        ' summary, the ClientCode column fills DealerID and the dealer name
                        ' travels in SymbolSeries.
                        .DealerID = odt.Rows(i)("ClientCode").ToString
                        .SymbolSeries = odt.Rows(i)("DealerName").ToString
                        .BOD = odt.Rows(i)("BOD")
                        .CurrFNO = odt.Rows(i)("CurrFNO")
                        .NearFNO = odt.Rows(i)("NearFNO")
                        .FarFNO = odt.Rows(i)("FarFNO")
                        .BCashQty = odt.Rows(i)("BSEQty")
                        .NetQty = odt.Rows(i)("NetQty")
                        .Latency = odt.Rows(i)("Latency")
                        ' Margins and expenses are scaled by 100. BOD, the quantity columns and
                        ' Latency are copied unscaled.
                        .MCXMgn = CDbl(odt.Rows(i)("MCXMgn")) * 100
                        .NCDEXMgn = CDbl(odt.Rows(i)("NCDEXMgn")) * 100
                        .TotalExpense = CDbl(odt.Rows(i)("TotalExpense")) * 100
                        .PNLExpense = CDbl(odt.Rows(i)("PNLExpense")) * 100
                        .BKDM2MExpense = CDbl(odt.Rows(i)("BKDM2MExpense")) * 100

                    End With

                    ' Full chunks go out only when more rows follow, which keeps the final send as
                    ' the one carrying the lowest count.
                    If ((i + 1) Mod 150 = 0) Then
                        If (i <> odt.Rows.Count - 1) Then
                            pktcount -= 1
                            StCommArbitrageRep3Result.Pktcount = pktcount
                            SendData2Clients(StCommArbitrageRep3Result, mdlStructures.MessageCodes.GetCommArbitrageRep3Result, SocketID)
                            ReDim StCommArbitrageRep3Result.ArbitrageRep3Data(149)
                        End If
                    End If
                Next
                ' The last count is one further decrement: 0 when rows exist, and -1 for an empty
                ' table.
                pktcount -= 1
                StCommArbitrageRep3Result.Pktcount = pktcount
                SendData2Clients(StCommArbitrageRep3Result, mdlStructures.MessageCodes.GetCommArbitrageRep3Result, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
        End Try
    End Sub
#End Region

#Region "Added on 04 July 2015"
    ''' <summary>
    ''' Returns per-symbol detail for arbitrage report 3. The request is a stDealerIDRequest, the
    ''' reply reuses stArbitrageRep3Response, and packets of 150 rows go out under
    ''' GetCommArbitrageRep3Detail.
    ''' </summary>
    Public Sub ProcessCommArbitReport3DetailRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal sRepType As String, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim oFuncResp As New mdlStructure.FuncResponse
        Try
            Dim oReqPkt As stDealerIDRequest
            ' The incoming bytes must match stDealerIDRequest's layout, since Bytes2Struct maps
            ' them onto that structure.
            oReqPkt = CType(Bytes2Struct(Bytes2Process, oReqPkt.GetType), stDealerIDRequest)

            oFuncResp = g_oBusLogic.GetCommArbitrageRep3Details(oReqPkt)

            If oFuncResp.bStatus Then
                Dim odt As DataTable
                Dim pktcount As Integer
                Dim StCommArbitrageRep3Result As stArbitrageRep3Response

                odt = CType(oFuncResp.oRetObject, DataTable)
                pktcount = Math.Ceiling(odt.Rows.Count / 150)
                ReDim StCommArbitrageRep3Result.ArbitrageRep3Data(149)

                Dim i, j As Integer
                For i = 0 To odt.Rows.Count - 1
                    j = i Mod 150
                    StCommArbitrageRep3Result.Pktcount = pktcount
                    With StCommArbitrageRep3Result.ArbitrageRep3Data(j)
                        .DealerID = odt.Rows(i)("ClientCode").ToString
                        ' Detail rows fill NSEScripCode and a real SymbolSeries, which the summary
                        ' handler leaves at default or fills with the dealer name.
                        .NSEScripCode = odt.Rows(i)("ScripCodeNSE").ToString
                        .SymbolSeries = odt.Rows(i)("SymbolSeries").ToString
                        .BOD = odt.Rows(i)("BOD")
                        .CurrFNO = odt.Rows(i)("CurrFNO")
                        .NearFNO = odt.Rows(i)("NearFNO")
                        .FarFNO = odt.Rows(i)("FarFNO")
                        .BCashQty = odt.Rows(i)("BSEQty")
                        .NetQty = odt.Rows(i)("NetQty")
                        ' Expense, Booked, M2M and BkdM2M are scaled by 100. Latency and the
                        ' quantities are sent as returned.
                        .Expense = CDbl(odt.Rows(i)("Expense")) * 100
                        .Booked = CDbl(odt.Rows(i)("Booked")) * 100
                        .M2M = CDbl(odt.Rows(i)("M2M")) * 100
                        .BkdM2M = CDbl(odt.Rows(i)("BkdM2M")) * 100
                        .Latency = odt.Rows(i)("Latency")
                    End With

                    ' With 300 rows, this sends one packet with count 1, and the remaining 150 go
                    ' out after the loop with count 0.
                    If ((i + 1) Mod 150 = 0) Then
                        If (i <> odt.Rows.Count - 1) Then
                            pktcount -= 1
                            StCommArbitrageRep3Result.Pktcount = pktcount
                            SendData2Clients(StCommArbitrageRep3Result, mdlStructures.MessageCodes.GetCommArbitrageRep3Detail, SocketID)
                            ReDim StCommArbitrageRep3Result.ArbitrageRep3Data(149)
                        End If
                    End If
                Next
                ' As in the summary handler, an empty detail table produces a single packet with
                ' count -1.
                pktcount -= 1
                StCommArbitrageRep3Result.Pktcount = pktcount
                SendData2Clients(StCommArbitrageRep3Result, mdlStructures.MessageCodes.GetCommArbitrageRep3Detail, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
        End Try
    End Sub
#End Region
End Module
