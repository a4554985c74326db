' Answers client requests for commodity client summaries and MCX SPAN margin data. Each handler
' unpacks a ClientPosnRequest from the raw request bytes, asks g_oBusLogic for a DataTable, and
' copies the rows into the fixed-size array of a response structure, mostly multiplying amounts by
' 100. Full arrays are sent to the requesting socket through SendData2Clients. PktCount counts
' down with each packet, so the final packet always carries PktCount 0. When the business call
' reports failure, its message goes back through SendErrorMsg with the caller's message code. Any
' exception is logged and answered with a generic error message instead.
Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeStructures.mdlStructMCX
Imports ClientServer.mdlCommon
Imports ClassLibrary.mdlCommon

Partial Module mdlReq_MCXNCDEX

#Region "MCX/NCDEX Client Summary Response"
    ''' <summary>
    ''' The segment argument picks both the ledger-balance column and the reply message code. Only
    ''' "MCX", "NCDEX" and "MXU" are recognised, and they are compared exactly as passed, untrimmed.
    ''' </summary>
    Public Sub ProcessMCXSummaryRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal MsgCd As MessageCodes)
        Try
            Dim oClientInfo As New ClientPosnRequest
            Dim oResult As New ClassLibrary.mdlStructure.FuncResponse
            oClientInfo = Bytes2Struct(Bytes2Process, oClientInfo.GetType())
            oClientInfo.Segment = segment.Trim()
            oResult = g_oBusLogic.GetCommoditySummary(oClientInfo)
            Dim dt As New DataTable
            If oResult.bStatus Then
                Dim oDT As New DataTable
                oDT = oResult.oRetObject
                Dim PrevRow As Integer
                Dim oStruct As New stClSummaryDataResponse
                ' The array has 60 slots, indices 0 to 59, and this matches the divisor of 60 used
                ' for PktCount and the slot index.
                ReDim oStruct.stSummData(59)
                ' The starting count is the number of packets needed. For example, 130 rows gives
                ' Ceiling(2.1667) = 3, and 0 rows gives 0.
                oStruct.PktCount = Math.Ceiling(oDT.Rows.Count / 60)
                For rCtr As Integer = 0 To oDT.Rows.Count - 1
                    ' The slot index wraps every 60 rows, so row 60 lands in slot 0 again after
                    ' the previous full packet has been sent and the array re-created.
                    PrevRow = rCtr Mod 60
                    oStruct.stSummData(PrevRow).BranchID = oDT.Rows(rCtr).Item("BranchId").ToString
                    oStruct.stSummData(PrevRow).BranchName = oDT.Rows(rCtr).Item("BranchName").ToString
                    oStruct.stSummData(PrevRow).ClientCode = oDT.Rows(rCtr).Item("ClientCode").ToString
                    oStruct.stSummData(PrevRow).ClientName = oDT.Rows(rCtr).Item("ClientName").ToString
                    oStruct.stSummData(PrevRow).Family = oDT.Rows(rCtr).Item("Family").ToString
                    oStruct.stSummData(PrevRow).SubFamily = oDT.Rows(rCtr).Item("SubFamily").ToString
                    ' Amounts are sent multiplied by 100, so 1234.56 becomes 123456. CDbl on a
                    ' DBNull cell throws, which drops to the Catch block after any earlier packets
                    ' have already been sent.
                    oStruct.stSummData(PrevRow).BuyValue = CDbl(oDT.Rows(rCtr).Item("BuyValue")) * 100
                    oStruct.stSummData(PrevRow).SellValue = CDbl(oDT.Rows(rCtr).Item("SellValue")) * 100

                    ' Only the segment's own opening-balance column is read. For any other segment
                    ' value, LedgerBal keeps its default.
                    If (segment = "MCX") Then
                        oStruct.stSummData(PrevRow).LedgerBal = CDbl(oDT.Rows(rCtr).Item("BOMCX")) * 100
                    ElseIf (segment = "NCDEX") Then
                        oStruct.stSummData(PrevRow).LedgerBal = CDbl(oDT.Rows(rCtr).Item("BONCDEX")) * 100
                    ElseIf (segment = "MXU") Then
                        oStruct.stSummData(PrevRow).LedgerBal = CDbl(oDT.Rows(rCtr).Item("BOMXU")) * 100
                    End If


                    oStruct.stSummData(PrevRow).ProfitLoss = CDbl(oDT.Rows(rCtr).Item("ProfitLoss")) * 100
                    oStruct.stSummData(PrevRow).NetTurnOver = CDbl(oDT.Rows(rCtr).Item("NetTurnOver")) * 100
                    oStruct.stSummData(PrevRow).TotalTurnOver = CDbl(oDT.Rows(rCtr).Item("TotalTurnOver")) * 100
                    oStruct.stSummData(PrevRow).NetLedger = CDbl(oDT.Rows(rCtr).Item("NetLedBal")) * 100
                    oStruct.stSummData(PrevRow).SPAN = CDbl(oDT.Rows(rCtr).Item("SpanMgn")) * 100
                    oStruct.stSummData(PrevRow).Exposure = CDbl(oDT.Rows(rCtr).Item("ExposureMgn")) * 100
                    ' Each of these optional columns is copied only when the table has it.
                    ' Otherwise the field keeps the default it got when the array was last
                    ' ReDim'd.
                    If oDT.Columns.IndexOf("TotalMgn") <> -1 Then oStruct.stSummData(PrevRow).TotalMgn = CDbl(oDT.Rows(rCtr).Item("TotalMgn")) * 100
                    If oDT.Columns.IndexOf("ADDMGN") <> -1 Then oStruct.stSummData(PrevRow).ADDMGN = CDbl(oDT.Rows(rCtr).Item("ADDMGN")) * 100
                    If oDT.Columns.IndexOf("TenderMGN") <> -1 Then oStruct.stSummData(PrevRow).TenderMGN = CDbl(oDT.Rows(rCtr).Item("TenderMGN")) * 100
                    If oDT.Columns.IndexOf("SpecialMGN") <> -1 Then oStruct.stSummData(PrevRow).SpecialMGN = CDbl(oDT.Rows(rCtr).Item("SpecialMGN")) * 100
                    If oDT.Columns.IndexOf("TDayBal") <> -1 Then oStruct.stSummData(PrevRow).CombinedLed = CDbl(oDT.Rows(rCtr).Item("TDayBal")) * 100
                    If oDT.Columns.IndexOf("Inc/Dec MGN") <> -1 Then oStruct.stSummData(PrevRow).IncDec = CDbl(oDT.Rows(rCtr).Item("Inc/Dec MGN")) * 100
                    If oDT.Columns.IndexOf("MgnShortfall") <> -1 Then oStruct.stSummData(PrevRow).SpanShortfall = CDbl(oDT.Rows(rCtr).Item("MgnShortfall")) * 100

                    ' A packet is flushed right after slot 59 is filled, unless that row is the
                    ' table's last one, which is left for the final send below. With 130 rows,
                    ' packets go out after rows 59 and 119 with PktCount 2 and 1, and rows 120 to
                    ' 129 go in the final packet.
                    If ((rCtr + 1) Mod 60) = 0 Then
                        If Not (rCtr = oDT.Rows.Count - 1) Then
                            ' The count is decremented before sending, so the first full packet of
                            ' three carries 2, not 3.
                            oStruct.PktCount = oStruct.PktCount - 1
                            If segment = "MCX" Then
                                SendData2Clients(oStruct, MessageCodes.MCXSummary611, SocketID)
                            ElseIf segment = "NCDEX" Then
                                SendData2Clients(oStruct, MessageCodes.NCDEXSummary618, SocketID)
                            ElseIf segment = "MXU" Then
                                SendData2Clients(oStruct, MessageCodes.MXUSummary627, SocketID)
                            End If

                            ' ReDim without Preserve gives a fresh array of default structures.
                            ' This stops values from the previous packet from leaking into slots
                            ' the next rows do not fill.
                            ReDim oStruct.stSummData(59)
                        End If
                    End If
                Next
                ' The final packet is sent whatever the row count. With 0 rows it carries 60
                ' default slots, and in any case the slots past the last row stay default. If the
                ' segment matches none of the three names, nothing is sent at all.
                oStruct.PktCount = 0
                If segment = "MCX" Then
                    SendData2Clients(oStruct, MessageCodes.MCXSummary611, SocketID)
                ElseIf segment = "NCDEX" Then
                    SendData2Clients(oStruct, MessageCodes.NCDEXSummary618, SocketID)
                ElseIf segment = "MXU" Then
                    SendData2Clients(oStruct, MessageCodes.MXUSummary627, SocketID)
                End If

            Else
                ' The failure message from the business layer is passed through unchanged, with
                ' the message code the caller supplied.
                SendErrorMsg(SocketID, oResult.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' The segment label only changes the error text: MXU is shown as "MCX Currency", and
            ' an unrecognised segment leaves the name blank.
            Dim Segmentss As String = ""
            If segment = "MCX" Then
                Segmentss = "MCX"
            ElseIf segment = "NCDEX" Then
                Segmentss = "NCDEX"
            ElseIf segment = "MXU" Then
                Segmentss = "MCX Currency"
            End If
            SendErrorMsg(SocketID, "Unable to Process " & Segmentss & " Summary Request", MsgCd)
        End Try
    End Sub
#End Region

#Region "DGCX Client Summary Response"
    ''' <summary>
    ''' Uses the same 60-row paging and countdown as the MCX/NCDEX handler. Here, though, every
    ''' packet uses the single DGCX reply code whatever the segment, and no Family or SubFamily is
    ''' filled.
    ''' </summary>
    Public Sub ProcessDGCXSummaryRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal MsgCd As MessageCodes)
        Try
            Dim oClientInfo As New ClientPosnRequest
            Dim oResult As New ClassLibrary.mdlStructure.FuncResponse
            oClientInfo = Bytes2Struct(Bytes2Process, oClientInfo.GetType())
            oClientInfo.Segment = segment.Trim()
            oResult = g_oBusLogic.GetDGCXCommoditySummary(oClientInfo)
            Dim dt As New DataTable
            If oResult.bStatus Then
                Dim oDT As New DataTable
                oDT = oResult.oRetObject
                Dim PrevRow As Integer
                Dim oStruct As New stClSummaryDataResponse
                ReDim oStruct.stSummData(59)
                oStruct.PktCount = Math.Ceiling(oDT.Rows.Count / 60)
                For rCtr As Integer = 0 To oDT.Rows.Count - 1
                    PrevRow = rCtr Mod 60
                    oStruct.stSummData(PrevRow).BranchID = oDT.Rows(rCtr).Item("BranchId").ToString
                    oStruct.stSummData(PrevRow).BranchName = oDT.Rows(rCtr).Item("BranchName").ToString
                    oStruct.stSummData(PrevRow).ClientCode = oDT.Rows(rCtr).Item("ClientCode").ToString
                    oStruct.stSummData(PrevRow).ClientName = oDT.Rows(rCtr).Item("ClientName").ToString
                    oStruct.stSummData(PrevRow).BuyValue = CDbl(oDT.Rows(rCtr).Item("BuyValue")) * 100
                    oStruct.stSummData(PrevRow).SellValue = CDbl(oDT.Rows(rCtr).Item("SellValue")) * 100
                    ' The ledger balance is always read from the BONCDEX column here, whatever
                    ' segment was passed.
                    oStruct.stSummData(PrevRow).LedgerBal = CDbl(oDT.Rows(rCtr).Item("BONCDEX")) * 100
                    oStruct.stSummData(PrevRow).ProfitLoss = CDbl(oDT.Rows(rCtr).Item("ProfitLoss")) * 100
                    oStruct.stSummData(PrevRow).NetTurnOver = CDbl(oDT.Rows(rCtr).Item("NetTurnOver")) * 100
                    oStruct.stSummData(PrevRow).TotalTurnOver = CDbl(oDT.Rows(rCtr).Item("TotalTurnOver")) * 100
                    oStruct.stSummData(PrevRow).NetLedger = CDbl(oDT.Rows(rCtr).Item("NetLedBal")) * 100
                    oStruct.stSummData(PrevRow).SPAN = CDbl(oDT.Rows(rCtr).Item("SpanMgn")) * 100
                    oStruct.stSummData(PrevRow).Exposure = CDbl(oDT.Rows(rCtr).Item("ExposureMgn")) * 100
                    If oDT.Columns.IndexOf("TotalMgn") <> -1 Then oStruct.stSummData(PrevRow).TotalMgn = CDbl(oDT.Rows(rCtr).Item("TotalMgn")) * 100
                    If oDT.Columns.IndexOf("ADDMGN") <> -1 Then oStruct.stSummData(PrevRow).ADDMGN = CDbl(oDT.Rows(rCtr).Item("ADDMGN")) * 100
                    If oDT.Columns.IndexOf("TenderMGN") <> -1 Then oStruct.stSummData(PrevRow).TenderMGN = CDbl(oDT.Rows(rCtr).Item("TenderMGN")) * 100
                    If oDT.Columns.IndexOf("SpecialMGN") <> -1 Then oStruct.stSummData(PrevRow).SpecialMGN = CDbl(oDT.Rows(rCtr).Item("SpecialMGN")) * 100
                    If oDT.Columns.IndexOf("TDayBal") <> -1 Then oStruct.stSummData(PrevRow).CombinedLed = CDbl(oDT.Rows(rCtr).Item("TDayBal")) * 100
                    ' These four optional columns are copied as plain doubles without the ×100
                    ' scaling applied to the other amounts. A BuyQty of 5 is therefore sent as 5.
                    If oDT.Columns.IndexOf("BuyQty") <> -1 Then oStruct.stSummData(PrevRow).BuyOptPrem = CDbl(oDT.Rows(rCtr).Item("BuyQty"))
                    If oDT.Columns.IndexOf("SellQty") <> -1 Then oStruct.stSummData(PrevRow).SellOptPrem = CDbl(oDT.Rows(rCtr).Item("SellQty"))
                    If oDT.Columns.IndexOf("Bod") <> -1 Then oStruct.stSummData(PrevRow).Holding = CDbl(oDT.Rows(rCtr).Item("Bod"))
                    If oDT.Columns.IndexOf("BalanceMargin") <> -1 Then oStruct.stSummData(PrevRow).BHCMargin = CDbl(oDT.Rows(rCtr).Item("BalanceMargin"))

                    ' The flush rule is the same as above: after every 60th row, unless it is the
                    ' last row. With 120 rows, one packet goes out after row 59 with PktCount 1,
                    ' and the second full packet is the final send with PktCount 0.
                    If ((rCtr + 1) Mod 60) = 0 Then
                        If Not (rCtr = oDT.Rows.Count - 1) Then
                            oStruct.PktCount = oStruct.PktCount - 1
                            SendData2Clients(oStruct, MessageCodes.DGCXSummary19231, SocketID)
                            ReDim oStruct.stSummData(59)
                        End If
                    End If
                Next
                ' The final send happens even for an empty table, giving one packet of default
                ' slots with PktCount 0.
                oStruct.PktCount = 0
                SendData2Clients(oStruct, MessageCodes.DGCXSummary19231, SocketID)
            Else
                SendErrorMsg(SocketID, oResult.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' The error text always names DGCX, independent of the segment argument.
            Dim Segmentss As String = "DGCX"
            SendErrorMsg(SocketID, "Unable to Process " & Segmentss & " Summary Request", MsgCd)
        End Try
    End Sub
#End Region

#Region "MCX Latest SPAN Request"
    ''' <summary>
    ''' Pages SPAN rows 200 per packet using the same countdown scheme. Here the request's Segment
    ''' is left as decoded from the bytes rather than overwritten.
    ''' </summary>
    Public Sub ProcessMCXLATESTSPANRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim oClientInfo As New ClientPosnRequest
            Dim oResult As New ClassLibrary.mdlStructure.FuncResponse
            oClientInfo = Bytes2Struct(Bytes2Process, oClientInfo.GetType())
            oResult = g_oBusLogic.GetMCXLATESTSPAN(oClientInfo)
            If oResult.bStatus Then
                Dim oDT As New DataTable
                oDT = oResult.oRetObject
                Dim PrevRow As Integer
                Dim oStruct As New stCommodityLatestSPANResponse
                ' The array has 200 slots, indices 0 to 199, matching the 200 used for the packet
                ' count and the slot index.
                ReDim oStruct.stCommSPANdata(199)
                ' 450 rows gives Ceiling(2.25) = 3, so the packets carry PktCount 2, 1 and then 0.
                oStruct.PktCount = Math.Ceiling(oDT.Rows.Count / 200)
                For rCtr As Integer = 0 To oDT.Rows.Count - 1
                    PrevRow = rCtr Mod 200
                    ' Writing through With on an array element assigns the element in place, so
                    ' the fields land in the packet array itself.
                    With oStruct.stCommSPANdata(PrevRow)
                        .ScripName = oDT.Rows(rCtr).Item("ScripName").ToString
                        ' CUInt throws an OverflowException for negative or fractional-overflowing
                        ' values, and the Catch block then ends the request.
                        .Expiry = CUInt(oDT.Rows(rCtr).Item("Expiry"))
                        .MarketMovment = CDbl(oDT.Rows(rCtr).Item("MarketMovement")) * 100
                        If oDT.Columns.IndexOf("MktRate") <> -1 Then .MktRate = CDbl(oDT.Rows(rCtr).Item("MktRate")) * 100
                        ' LotSize is scaled by 100 like the money and percentage fields, so a lot
                        ' of 10 is sent as 1000.
                        .LotSize = CDbl(oDT.Rows(rCtr).Item("LotSize")) * 100
                        .SPANMgnPerc = CDbl(oDT.Rows(rCtr).Item("SPANMgnPerc")) * 100
                        If oDT.Columns.IndexOf("TenderMgnPerc") <> -1 Then .TenderMgn = CDbl(oDT.Rows(rCtr).Item("TenderMgnPerc")) * 100
                        If oDT.Columns.IndexOf("TotalMgnPerc") <> -1 Then .TotalMgnPerc = CDbl(oDT.Rows(rCtr).Item("TotalMgnPerc")) * 100
                        If oDT.Columns.IndexOf("additionalLongMgn") <> -1 Then .AdditionalLongMgn = CDbl(oDT.Rows(rCtr).Item("additionalLongMgn")) * 100
                        ' The column name is matched exactly as spelled here. A table whose column
                        ' is spelled differently leaves AdditionalShortMgn at its default.
                        If oDT.Columns.IndexOf("additionaalShortMgn") <> -1 Then .AdditionalShortMgn = CDbl(oDT.Rows(rCtr).Item("additionaalShortMgn")) * 100
                        If oDT.Columns.IndexOf("SpecialLongMgn") <> -1 Then .SpecialLongMgn = CDbl(oDT.Rows(rCtr).Item("SpecialLongMgn")) * 100
                        If oDT.Columns.IndexOf("SpecialShortMgn") <> -1 Then .SpecialShortMgn = CDbl(oDT.Rows(rCtr).Item("SpecialShortMgn")) * 100
                        .SPANMgnByLot = CDbl(oDT.Rows(rCtr).Item("SPANMgnByLot")) * 100
                        If oDT.Columns.IndexOf("TenderMgnByLot") <> -1 Then .TenderMgnByLot = CDbl(oDT.Rows(rCtr).Item("TenderMgnByLot")) * 100
                        If oDT.Columns.IndexOf("AdditionalLongMGNLot") <> -1 Then .AdditionalLongMgnByLot = CDbl(oDT.Rows(rCtr).Item("AdditionalLongMGNLot")) * 100
                        If oDT.Columns.IndexOf("AdditionalShortMGNLot") <> -1 Then .AdditionalShortMgnByLot = CDbl(oDT.Rows(rCtr).Item("AdditionalShortMGNLot")) * 100
                        If oDT.Columns.IndexOf("SpecialLongMGNLot") <> -1 Then .SpecialLongMgnByLot = CDbl(oDT.Rows(rCtr).Item("SpecialLongMGNLot")) * 100
                        If oDT.Columns.IndexOf("SpecialShortMGNLot") <> -1 Then .SpecialShortMgnByLot = CDbl(oDT.Rows(rCtr).Item("SpecialShortMGNLot")) * 100
                        If oDT.Columns.IndexOf("TotLongMgnPerLot") <> -1 Then .TotalLongMgnByLot = CDbl(oDT.Rows(rCtr).Item("TotLongMgnPerLot")) * 100
                        If oDT.Columns.IndexOf("TotShortMgnPerLot") <> -1 Then .TotalShortMgnByLot = CDbl(oDT.Rows(rCtr).Item("TotShortMgnPerLot")) * 100
                        If oDT.Columns.IndexOf("ELMLongMgn") <> -1 Then .ELMLongMgn = CDbl(oDT.Rows(rCtr).Item("ELMLongMgn")) * 100
                        If oDT.Columns.IndexOf("ELMShortMgn") <> -1 Then .ELMShortMgn = CDbl(oDT.Rows(rCtr).Item("ELMShortMgn")) * 100
                        If oDT.Columns.IndexOf("DeliveryMgn") <> -1 Then .DeliveryMgn = CDbl(oDT.Rows(rCtr).Item("DeliveryMgn")) * 100
                        If oDT.Columns.IndexOf("ELMLongMgnPerc") <> -1 Then .ELMLongMgnPerc = CDbl(oDT.Rows(rCtr).Item("ELMLongMgnPerc")) * 100
                        If oDT.Columns.IndexOf("ELMShortMgnPerc") <> -1 Then .ELMShortMgnPerc = CDbl(oDT.Rows(rCtr).Item("ELMShortMgnPerc")) * 100
                    End With
                    ' After every 200th row a packet is sent, unless that row is the last, which
                    ' is left for the final send.
                    If ((rCtr + 1) Mod 200) = 0 Then
                        If Not (rCtr = oDT.Rows.Count - 1) Then
                            oStruct.PktCount = oStruct.PktCount - 1
                            SendData2Clients(oStruct, MessageCodes.MCXLatestSPAN657, SocketID)
                            ' The array is re-created empty so that a short last packet carries
                            ' only default structures past its final row.
                            ReDim oStruct.stCommSPANdata(199)
                        End If
                    End If
                Next
                ' The final packet always carries PktCount 0 and is sent even when the table has
                ' no rows.
                oStruct.PktCount = 0
                SendData2Clients(oStruct, MessageCodes.MCXLatestSPAN657, SocketID)
            Else
                SendErrorMsg(SocketID, oResult.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Latest MCX SPAN Request", Msgcd)
        End Try
    End Sub
#End Region

#Region "MCX SPAN File Name Send"
    ''' <summary>
    ''' Sends one file-details structure, not a paged array. The request carries no body, so no
    ''' bytes are decoded.
    ''' </summary>
    Public Sub ProcessMCXSPANFileDisplay(ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        ' This is declared outside Try.
        Dim oResult As New ClassLibrary.mdlStructure.FuncResponse
        Try
            oResult = g_oBusLogic.GetMCXSPANFileName()
            If oResult.bStatus Then
                Dim oDT As New DataTable
                oDT = oResult.oRetObject
                Dim oStruct As New stUploadFileDetails
                ' Each pass overwrites the same fields, so only the last row's file name and data
                ' date are sent. With no rows, the structure goes out with default values.
                For rCtr As Integer = 0 To oDT.Rows.Count - 1
                    oStruct.FileName = oDT.Rows(rCtr).Item("FName").ToString
                    ' DataDt must convert with CDate. A DBNull or non-date value throws and is
                    ' answered with the error message below.
                    oStruct.Expiry = D2N(CDate(oDT.Rows(rCtr).Item("DataDt")))
                Next
                ' SendComplete is always 0 because the whole reply fits in this single structure.
                oStruct.SendComplete = 0
                SendData2Clients(oStruct, MessageCodes.MCXSPANFileDisplay659, SocketID)
            Else
                SendErrorMsg(SocketID, oResult.Msg, MsgCd)
            End If
        Catch ex As Exception
            ' The exception is logged before the generic error is sent, so the client never sees
            ' the exception details.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process MCX SPAN File Name Request", MsgCd)
        End Try
    End Sub
#End Region

End Module
