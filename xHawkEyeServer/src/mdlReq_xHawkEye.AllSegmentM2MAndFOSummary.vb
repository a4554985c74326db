' Serves two report requests from socket clients. Each handler decodes the request bytes into a
' ClientPosnRequest, asks the business layer for a DataTable, copies the rows into fixed-size
' packet structures and sends them back in batches. The all-segment M2M handler fills batches of
' 30 through PopulateStructfromDr_AllSegmentM2M and marks the last packet with SendComp. The FO
' summary handler fills batches of 200 inline and counts Pktcount down to 0 on the last packet.
' Amount columns are multiplied by 100 before they are stored, and failures are logged and
' answered with an error message on the same socket.
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports ClientServer.mdlCommon
Imports xHawkEyeStructures.mdlStructures

Partial Module mdlReq_xHawkEye

    ''' <summary>
    ''' Builds one report record from a row and copies only the columns that the row's table has, so
    ''' a missing column leaves its field at the default. Each numeric column goes through CDbl and
    ''' is multiplied by 100, so 12.34 becomes 1234. Text columns and coverPerc are copied without
    ''' scaling.
    ''' </summary>
    Private Function PopulateStructfromDr_AllSegmentM2M(ByVal dr As DataRow) As AllSegmentM2MReport_Data
        Dim oAllSegmentM2M As New AllSegmentM2MReport_Data
        Try
            If dr.Table.Columns.IndexOf("BranchID") <> -1 Then oAllSegmentM2M.BranchID = dr("BranchID")
            If dr.Table.Columns.IndexOf("ClientCode") <> -1 Then oAllSegmentM2M.ClientCode = dr("ClientCode")
            If dr.Table.Columns.IndexOf("ClientName") <> -1 Then oAllSegmentM2M.ClientName = dr("ClientName")
            If dr.Table.Columns.IndexOf("FamilyCode") <> -1 Then oAllSegmentM2M.FamilyCode = dr("FamilyCode")
            If dr.Table.Columns.IndexOf("LedBalEquity") <> -1 Then oAllSegmentM2M.LedBalEquity = CDbl(dr("LedBalEquity")) * 100
            If dr.Table.Columns.IndexOf("LedBalComTrade") <> -1 Then oAllSegmentM2M.LedBalComTrade = CDbl(dr("LedBalComTrade")) * 100
            If dr.Table.Columns.IndexOf("LedBalCurrency") <> -1 Then oAllSegmentM2M.LedBalCurrency = CDbl(dr("LedBalCurrency")) * 100
            If dr.Table.Columns.IndexOf("LedBalCombined") <> -1 Then oAllSegmentM2M.LedBalCombined = CDbl(dr("LedBalCombined")) * 100
            If dr.Table.Columns.IndexOf("FNOPL") <> -1 Then oAllSegmentM2M.FNOPL = CDbl(dr("FNOPL")) * 100
            If dr.Table.Columns.IndexOf("COMMPL") <> -1 Then oAllSegmentM2M.COMMPL = CDbl(dr("COMMPL")) * 100
            If dr.Table.Columns.IndexOf("CurrPL") <> -1 Then oAllSegmentM2M.CurrPL = CDbl(dr("CurrPL")) * 100
            If dr.Table.Columns.IndexOf("MarginFNO") <> -1 Then oAllSegmentM2M.MarginFNO = CDbl(dr("MarginFNO")) * 100
            If dr.Table.Columns.IndexOf("MarginCOMM") <> -1 Then oAllSegmentM2M.MarginCOMM = CDbl(dr("MarginCOMM")) * 100
            If dr.Table.Columns.IndexOf("MarginCURR") <> -1 Then oAllSegmentM2M.MarginCURR = CDbl(dr("MarginCURR")) * 100
            If dr.Table.Columns.IndexOf("ChequeRecd") <> -1 Then oAllSegmentM2M.ChequeRecd = CDbl(dr("ChequeRecd")) * 100
            If dr.Table.Columns.IndexOf("RealtimeLedBalEquity") <> -1 Then oAllSegmentM2M.RealtimeLedBalEquity = CDbl(dr("RealtimeLedBalEquity")) * 100
            If dr.Table.Columns.IndexOf("RealTimeLedComm") <> -1 Then oAllSegmentM2M.RealTimeLedComm = CDbl(dr("RealTimeLedComm")) * 100
            If dr.Table.Columns.IndexOf("RealTimeCurr") <> -1 Then oAllSegmentM2M.RealTimeCurr = CDbl(dr("RealTimeCurr")) * 100
            If dr.Table.Columns.IndexOf("RealTimeCombined") <> -1 Then oAllSegmentM2M.RealTimeCombined = CDbl(dr("RealTimeCombined")) * 100
            If dr.Table.Columns.IndexOf("TotalM2M") <> -1 Then oAllSegmentM2M.TotalM2M = CDbl(dr("TotalM2M")) * 100
            If dr.Table.Columns.IndexOf("OptLiqVal") <> -1 Then oAllSegmentM2M.OptLiqVal = CDbl(dr("OptLiqVal")) * 100
            If dr.Table.Columns.IndexOf("OptBuySellPrem") <> -1 Then oAllSegmentM2M.OptBuySellPrem = CDbl(dr("OptBuySellPrem")) * 100
            If dr.Table.Columns.IndexOf("LiquidateValue") <> -1 Then oAllSegmentM2M.LiquidateValue = CDbl(dr("LiquidateValue")) * 100
            If dr.Table.Columns.IndexOf("coverPerc") <> -1 Then oAllSegmentM2M.coverPerc = dr("coverPerc")
            If dr.Table.Columns.IndexOf("CashM2M") <> -1 Then oAllSegmentM2M.CashM2M = CDbl(dr("CashM2M")) * 100
            If dr.Table.Columns.IndexOf("NetBuy") <> -1 Then oAllSegmentM2M.NetBuy = CDbl(dr("NetBuy")) * 100
            If dr.Table.Columns.IndexOf("ShortSell") <> -1 Then oAllSegmentM2M.ShortSell = CDbl(dr("ShortSell")) * 100
            If dr.Table.Columns.IndexOf("ACategory") <> -1 Then oAllSegmentM2M.ACategory = CDbl(dr("ACategory")) * 100
            If dr.Table.Columns.IndexOf("Zcategory") <> -1 Then oAllSegmentM2M.Zcategory = CDbl(dr("Zcategory")) * 100
            If dr.Table.Columns.IndexOf("CashBuyValue") <> -1 Then oAllSegmentM2M.CashBuyValue = CDbl(dr("CashBuyValue")) * 100
            If dr.Table.Columns.IndexOf("CashSellValue") <> -1 Then oAllSegmentM2M.CashSellValue = CDbl(dr("CashSellValue")) * 100
            If dr.Table.Columns.IndexOf("OptionBrokerage") <> -1 Then oAllSegmentM2M.OptionBrokerage = CDbl(dr("OptionBrokerage")) * 100
            If dr.Table.Columns.IndexOf("Collateral") <> -1 Then oAllSegmentM2M.Collateral = CDbl(dr("Collateral")) * 100
            If dr.Table.Columns.IndexOf("NetBal") <> -1 Then oAllSegmentM2M.NetBal = CDbl(dr("NetBal")) * 100
            If dr.Table.Columns.IndexOf("ACategoryAHC") <> -1 Then oAllSegmentM2M.ACategoryAHC = CDbl(dr("ACategoryAHC")) * 100
            If dr.Table.Columns.IndexOf("OptMTM") <> -1 Then oAllSegmentM2M.OptMTM = CDbl(dr("OptMTM")) * 100
            If dr.Table.Columns.IndexOf("CollatAHC") <> -1 Then oAllSegmentM2M.CollatAHC = CDbl(dr("CollatAHC")) * 100
            If dr.Table.Columns.IndexOf("Perc2") <> -1 Then oAllSegmentM2M.Perc2 = CDbl(dr("Perc2")) * 100
            ' The source column is SBDeposite, but it fills the SBDepo field.
            If dr.Table.Columns.IndexOf("SBDeposite") <> -1 Then oAllSegmentM2M.SBDepo = CDbl(dr("SBDeposite")) * 100
            If dr.Table.Columns.IndexOf("SecurityAmt") <> -1 Then oAllSegmentM2M.SecurityAmt = CDbl(dr("SecurityAmt")) * 100
            If dr.Table.Columns.IndexOf("Remarks") <> -1 Then oAllSegmentM2M.Remarks = dr("Remarks")
            If dr.Table.Columns.IndexOf("EmailId") <> -1 Then oAllSegmentM2M.EmailID = dr("EmailId")
            If dr.Table.Columns.IndexOf("MobileNo") <> -1 Then oAllSegmentM2M.MobileNo = dr("MobileNo")
            If dr.Table.Columns.IndexOf("HoldingSold") <> -1 Then oAllSegmentM2M.HoldingSold = CDbl(dr("HoldingSold")) * 100
            If dr.Table.Columns.IndexOf("TotalM2MExclLed") <> -1 Then oAllSegmentM2M.TotalM2MExclLed = CDbl(dr("TotalM2MExclLed")) * 100
            If dr.Table.Columns.IndexOf("RemeshireCode") <> -1 Then oAllSegmentM2M.RemeshireCode = dr("RemeshireCode")
            If dr.Table.Columns.IndexOf("Others") <> -1 Then oAllSegmentM2M.Others = CDbl(dr("Others")) * 100
            If dr.Table.Columns.IndexOf("MarginIncDec") <> -1 Then oAllSegmentM2M.MarginIncDec = CDbl(dr("MarginIncDec")) * 100
            If dr.Table.Columns.IndexOf("MTFBalance") <> -1 Then oAllSegmentM2M.MTFBalance = CDbl(dr("MTFBalance")) * 100
            If dr.Table.Columns.IndexOf("Reserved") <> -1 Then oAllSegmentM2M.Reserved = CDbl(dr("Reserved")) * 100
            If dr.Table.Columns.IndexOf("Reserved1") <> -1 Then oAllSegmentM2M.Reserved1 = CDbl(dr("Reserved1")) * 100

        Catch ex As Exception
            ' A value that cannot be converted, such as DBNull in a scaled column, throws and is
            ' logged here. The exception is passed on to the caller.
            ErrorLog(ex)
            Throw


        End Try
        Return oAllSegmentM2M
    End Function
    Public Sub ProcessAllsegmentM2MReport(ByVal BytesRecd() As Byte, ByVal iSocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            ' A new business-layer object is built for each request from g_sConnStr, whereas
            ' ProcessFOSummary uses the shared g_oBusLogic.
            Dim oBusLogic As New xHawkEyeDataLayer.clsBusLogic(g_sConnStr)
            Dim oClientPositionRequest As New ClientPosnRequest
            oClientPositionRequest = CType(Bytes2Struct(BytesRecd, oClientPositionRequest.GetType), ClientPosnRequest)
            Dim oResponse As FuncResponse = oBusLogic.GetAllsegmentM2M(oClientPositionRequest)
            Dim oDTautopayout As DataTable = oResponse.oRetObject
            ' Sets the batch size. Each packet carries up to 30 records, and Recs stays 30 for
            ' every full packet; only a final partial packet sets it lower.
            Dim iCounter As Short = 30
            Dim oAllSegmentM2MReport As AllSegmentM2MReport
            Dim iIdx As Integer = 0
            oAllSegmentM2MReport = New AllSegmentM2MReport()
            ' Data must hold exactly iCounter slots before any row is written, because rows are
            ' placed by iIdx from 0 to 29.
            ReDim oAllSegmentM2MReport.Data(iCounter - 1)
            oAllSegmentM2MReport.SendComp = False
            oAllSegmentM2MReport.Recs = iCounter
            Dim oRow As DataRow
            If oResponse.bStatus = True Then
                If (Not oDTautopayout Is Nothing) AndAlso oDTautopayout.Rows.Count > 0 Then
                    iIdx = 0
                    For iRow As Integer = 0 To oDTautopayout.Rows.Count - 1
                        oRow = oDTautopayout.Rows(iRow)
                        oAllSegmentM2MReport.Data(iIdx) = PopulateStructfromDr_AllSegmentM2M(oRow)
                        iIdx = iIdx + 1
                        If iIdx = iCounter Then
                            ' A full batch is the last one only when this row ends the table. With
                            ' 60 rows, the second packet goes out with SendComp True and no
                            ' remainder packet follows. With 65 rows, both full packets go out
                            ' with SendComp False.
                            oAllSegmentM2MReport.SendComp = (oDTautopayout.Rows.Count = (iRow + 1))
                            SendMsg2Client(iSocketID, Struct2Bytes(oAllSegmentM2MReport), MsgCd)
                            iIdx = 0
                            ' Reallocating gives a fresh array of defaults, so a shorter final
                            ' batch does not carry records left over from the previous packet.
                            ReDim oAllSegmentM2MReport.Data(iCounter - 1)
                        End If
                    Next
                    ' Sends the remainder. With 65 rows iIdx ends at 5, so this packet has Recs 5
                    ' and SendComp True, and slots 5 to 29 hold defaults.
                    If iIdx > 0 Then
                        oAllSegmentM2MReport.SendComp = True
                        oAllSegmentM2MReport.Recs = iIdx
                        SendMsg2Client(iSocketID, Struct2Bytes(oAllSegmentM2MReport), MsgCd)
                    End If
                Else
                    ' With no rows, one packet is still sent, so the client receives a completed
                    ' reply: the first slot has an empty ClientCode and SendComp is True. Recs
                    ' keeps its initial value here.
                    With oAllSegmentM2MReport.Data(0)
                        .ClientCode = ""
                    End With
                    oAllSegmentM2MReport.SendComp = True
                    SendMsg2Client(iSocketID, Struct2Bytes(oAllSegmentM2MReport), MsgCd)
                End If
            Else
                ' When bStatus is False the data layer failed, and the client gets a database
                ' error under the request's message code.
                SendDBError(MsgCd, iSocketID)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            ' Failures in decoding, in the query or in PopulateStructfromDr_AllSegmentM2M, which
            ' rethrows, end here. Packets that were already sent are not withdrawn.
            SendExcepError(MsgCd, iSocketID)
        End Try
    End Sub
    Public Sub ProcessFOSummary(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim oResp As New FuncResponse
        Try
            Dim oClntPosnReq As New ClientPosnRequest
            oClntPosnReq = CType(Bytes2Struct(Bytes2Process, oClntPosnReq.GetType), ClientPosnRequest)
            ' Uses the shared g_oBusLogic instance instead of creating one per request.
            oResp = g_oBusLogic.GetFOSummary(oClntPosnReq)
            Dim oDt As New DataTable

            If oResp.bStatus Then
                Dim oDTFOsmry As New DataTable
                oDTFOsmry = CType(oResp.oRetObject, DataTable)
                Dim oFOsmry As New stFOSummary
                ' Each packet carries 200 slots, and row i goes into slot i Mod 200.
                ReDim oFOsmry.stFOSmryData(199)
                ' Pktcount starts at the number of packets needed. It is decremented before each
                ' intermediate send and set to 0 for the last one. With 450 rows it starts at 3,
                ' and the packets go out as 2, 1 and then 0.
                oFOsmry.Pktcount = Math.Ceiling(oDTFOsmry.Rows.Count / 200)
                Dim _r As Integer
                For i As Integer = 0 To oDTFOsmry.Rows.Count - 1
                    _r = i Mod 200
                    With oFOsmry.stFOSmryData(_r)
                        If (oDTFOsmry.Columns.IndexOf("ClientCode") <> -1) Then .ClientCode = oDTFOsmry.Rows(i)("ClientCode")
                        ' Each present column is multiplied by 100 like the M2M amounts, working
                        ' on the cell's Object value.
                        If (oDTFOsmry.Columns.IndexOf("LedBal") <> -1) Then .LedBal = oDTFOsmry.Rows(i)("LedBal") * 100
                        If (oDTFOsmry.Columns.IndexOf("FNOM2M") <> -1) Then .FNOM2M = oDTFOsmry.Rows(i)("FNOM2M") * 100
                        If (oDTFOsmry.Columns.IndexOf("OptionObligation") <> -1) Then .OptionObligation = oDTFOsmry.Rows(i)("OptionObligation") * 100
                        If (oDTFOsmry.Columns.IndexOf("FNOOptionObligation") <> -1) Then .FNOOptionObligation = oDTFOsmry.Rows(i)("FNOOptionObligation") * 100
                        If (oDTFOsmry.Columns.IndexOf("NetObligation") <> -1) Then .NetObligation = oDTFOsmry.Rows(i)("NetObligation") * 100
                        If (oDTFOsmry.Columns.IndexOf("Perc") <> -1) Then .Perc = oDTFOsmry.Rows(i)("Perc") * 100
                        If (oDTFOsmry.Columns.IndexOf("OptionLiquidValue") <> -1) Then .OptionLiquidValue = oDTFOsmry.Rows(i)("OptionLiquidValue") * 100
                        If (oDTFOsmry.Columns.IndexOf("OptionBSPremium") <> -1) Then .OptionBSPremium = oDTFOsmry.Rows(i)("OptionBSPremium") * 100
                        If (oDTFOsmry.Columns.IndexOf("OptionBuyPremium") <> -1) Then .OptionBuyPremium = oDTFOsmry.Rows(i)("OptionBuyPremium") * 100
                        If (oDTFOsmry.Columns.IndexOf("OptionSellPremium") <> -1) Then .OptionSellPremium = oDTFOsmry.Rows(i)("OptionSellPremium") * 100
                        If (oDTFOsmry.Columns.IndexOf("CurrSpanMgn") <> -1) Then .CurrSpanMgn = oDTFOsmry.Rows(i)("CurrSpanMgn") * 100
                        If (oDTFOsmry.Columns.IndexOf("CurrExpMgn") <> -1) Then .CurrExpMgn = oDTFOsmry.Rows(i)("CurrExpMgn") * 100
                    End With
                    If ((i + 1) Mod 200 = 0) Then
                        ' A page that ends exactly on the last row is not sent here; the send
                        ' after the loop delivers it with Pktcount 0. For example, 400 rows go out
                        ' as 1 and then 0.
                        If (i <> oDTFOsmry.Rows.Count - 1) Then
                            oFOsmry.Pktcount -= 1
                            SendData2Clients(oFOsmry, MessageCodes.FOSummary, SocketID)
                            ' A fresh array of defaults keeps rows from the page just sent out of
                            ' the next packet.
                            ReDim oFOsmry.stFOSmryData(199)
                        End If
                    End If
                Next
                oFOsmry.Pktcount = 0
                ' The final packet is always sent, even with no rows, and its unused slots hold
                ' defaults. Data packets use MessageCodes.FOSummary, while the error replies below
                ' use the caller's MsgCd.
                SendData2Clients(oFOsmry, MessageCodes.FOSummary, SocketID)
            Else
                ' When the query fails, the data layer's own message is returned to the client.
                SendErrorMsg(SocketID, oResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Any exception, including one partway through paging, gets this fixed message after
            ' earlier packets have gone out.
            SendErrorMsg(SocketID, "Unable to Process FO Summary Report", MsgCd)
        End Try
    End Sub
End Module
