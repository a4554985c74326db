' These handlers turn a client's binary request into a request structure, ask g_oBusLogic for a
' DataTable, and stream the rows back over the socket in fixed-size packets. All four follow the
' same path: Bytes2Struct, the business call, then, when bStatus is set, each row is copied into
' slot (row index Mod packet size) of a reused array. A full packet is sent whenever a block of
' rows fills up and another row follows, and one final packet is always sent after the loop. The
' packet count starts at the ceiling of rows divided by packet size and counts down, so the final
' packet always carries 0. On failure the client gets an error reply under the request's own
' message code, and exceptions are logged first.
Imports ClassLibrary.mdlStructure
Imports xHawkEyeStructures.mdlStructures
Partial Module mdlReq_xHawkEye

    'adding for family wise margin shortfall


#Region "Margin Shortfall"

    ''' <summary>
    ''' Answers with 120 rows per packet under MessageCodes.MarginShortFall whatever Msgcd was
    ''' received; Msgcd is used only for error replies.
    ''' </summary>
    Public Sub ProcessFamilyWiseMarginShortfallRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)

        Try
            Dim obj As Object
            Dim Data As New xHawkEyeStructures.mdlStructures.stClientPosnRequestNew
            ' Bytes2Struct is given the request structure's type so the raw bytes are read in that
            ' layout; the Object it returns is then assigned back into Data.
            obj = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, Data.GetType())
            Data = obj
            Dim RetStruct As FuncResponse
            ' When bStatus is false the business layer's own Msg is passed to the client unchanged
            ' in the Else branch.
            RetStruct = g_oBusLogic.GetFamilyWiseMarginShortfallData(Data)
            If RetStruct.bStatus Then
                Dim oDataTable As New DataTable
                oDataTable = RetStruct.oRetObject
                Dim oFinalResponse As New MarginShortFallResponse

                ' Slots a packet does not fill keep their default values, so a short last packet
                ' still carries 120 entries.
                oFinalResponse.Data = New MarginShortFall_Data(119) {}

                ' Example: 250 rows gives 3. After rows 120 and 240, packets go out with 2 and 1,
                ' and the last 10 rows go out with 0. With 240 rows it gives 2: one packet with 1,
                ' then the final 120 rows with 0, because the second block ends on the last row.
                oFinalResponse.PktCount = Math.Ceiling(oDataTable.Rows.Count / 120)
                Dim PktIndex As Integer

                Dim ii As Integer
                For ii = 0 To oDataTable.Rows.Count - 1
                    ' Row ii lands in slot ii Mod 120, so rows 0 and 120 both use slot 0, each in
                    ' its own packet.
                    PktIndex = ii Mod 120
                    With oFinalResponse.Data(PktIndex)
                        ' Rows with an empty FamilyCode are labelled "No Family" rather than sent
                        ' with a blank code.
                        If oDataTable.Rows(ii)("FamilyCode").ToString() = "" Then
                            .ClientCode = "No Family"
                        Else
                            .ClientCode = oDataTable.Rows(ii)("FamilyCode").ToString()
                        End If
                        ' Amounts are multiplied by 100 before being stored; for example, a
                        ' SpanMgn of 1234.56 becomes 123456. Datadt and MgnShortfallPer are the
                        ' numeric values that are not scaled.
                        .SPANMgn = CDbl(oDataTable.Rows(ii)("SpanMgn")) * 100

                        .OptBuyPrem = CDbl(oDataTable.Rows(ii)("OptBuyPrem")) * 100
                        .TotalSpanMgn = CDbl(oDataTable.Rows(ii)("TotalSpanMgn")) * 100

                        .ExposureMgn = CDbl(oDataTable.Rows(ii)("ExposureMgn")) * 100

                        .SPANRecd = CDbl(oDataTable.Rows(ii)("SPANRecd")) * 100

                        .Datadt = CLng(oDataTable.Rows(ii)("Datadt"))

                        .TotalSPAN = CDbl(oDataTable.Rows(ii)("TotalSPAN")) * 100


                        ' From here on each column is optional: it is read only when the returned
                        ' table has it, and otherwise the slot keeps its default. The columns
                        ' above are required, so a missing or null one throws and ends in the
                        ' Catch branch.
                        If oDataTable.Columns.IndexOf("SPANShortFallBroker") <> -1 Then

                            .SPANShortFallBroker = CDbl(oDataTable.Rows(ii)("SPANShortFallBroker")) * 100

                        End If
                        If oDataTable.Columns.IndexOf("SPANShortFallExch") <> -1 Then

                            .SPANShortFallExch = CDbl(oDataTable.Rows(ii)("SPANShortFallExch")) * 100

                        End If
                        If oDataTable.Columns.IndexOf("DPBHC") <> -1 Then

                            .DPBHC = CDbl(oDataTable.Rows(ii)("DPBHC")) * 100

                        End If
                        If oDataTable.Columns.IndexOf("DPBroker") <> -1 Then

                            .DPBroker = CDbl(oDataTable.Rows(ii)("DPBroker")) * 100

                        End If
                        If oDataTable.Columns.IndexOf("DPExch") <> -1 Then

                            .DPExch = CDbl(oDataTable.Rows(ii)("DPExch")) * 100

                        End If
                        If oDataTable.Columns.IndexOf("COLLBHC") <> -1 Then

                            .COLLBHC = CDbl(oDataTable.Rows(ii)("COLLBHC")) * 100

                        End If
                        If oDataTable.Columns.IndexOf("CollBroker") <> -1 Then

                            .COLLBroker = CDbl(oDataTable.Rows(ii)("CollBroker")) * 100

                        End If
                        If oDataTable.Columns.IndexOf("CollExch") <> -1 Then

                            .COLLExch = CDbl(oDataTable.Rows(ii)("COLLExch")) * 100

                        End If
                        If oDataTable.Columns.IndexOf("TotalExch") <> -1 Then

                            .TotalExch = CDbl(oDataTable.Rows(ii)("TotalExch")) * 100

                        End If
                        If oDataTable.Columns.IndexOf("TotalBroker") <> -1 Then

                            .TotalBroker = CDbl(oDataTable.Rows(ii)("TotalBroker")) * 100

                        End If
                        If oDataTable.Columns.IndexOf("ChequeRecev") <> -1 Then

                            .ChequeRecev = CDbl(oDataTable.Rows(ii)("ChequeRecev")) * 100

                        End If
                        If oDataTable.Columns.IndexOf("POA") <> -1 Then

                            .POA = oDataTable.Rows(ii)("POA").ToString()

                        End If
                        If oDataTable.Columns.IndexOf("BranchCode") <> -1 Then

                            .BranchCode = oDataTable.Rows(ii)("BranchCode").ToString()

                        End If
                        If oDataTable.Columns.IndexOf("FamilyName") <> -1 Then

                            ' The family's name goes into ClientName, pairing with the family code
                            ' placed in ClientCode above.
                            .ClientName = oDataTable.Rows(ii)("FamilyName").ToString()

                        End If
                        If oDataTable.Columns.IndexOf("PenaltyAmt") <> -1 Then

                            .PenaltyAmt = CDbl(oDataTable.Rows(ii)("PenaltyAmt")) * 100

                        End If

                        If oDataTable.Columns.IndexOf("MTM") <> -1 Then

                            .MTM = CDbl(oDataTable.Rows(ii)("MTM")) * 100

                        End If
                        If oDataTable.Columns.IndexOf("MgnShortfallPer") <> -1 Then

                            ' The percentage is stored as read, without the scaling applied to the
                            ' amounts.
                            .MgnShortfallPer = CDbl(oDataTable.Rows(ii)("MgnShortfallPer"))
                        End If
                    End With

                    ' After every 120th row the full packet is sent, unless that row is the last
                    ' one. In that case it is left for the send after the loop, so no empty packet
                    ' follows.
                    If ((ii + 1) Mod 120) = 0 Then
                        If ii <> oDataTable.Rows.Count - 1 Then
                            ' The count is decremented before each send, so the first packet
                            ' carries the total minus one.
                            oFinalResponse.PktCount = oFinalResponse.PktCount - 1
                            SendData2Clients(oFinalResponse, MessageCodes.MarginShortFall, SocketID)
                            ' A fresh array replaces the sent one, so rows from the previous
                            ' packet do not linger in the unfilled slots of the next.
                            oFinalResponse.Data = New MarginShortFall_Data(119) {}
                        End If
                    End If
                Next ii
                ' The final packet always carries 0. For an empty table it is the only packet and
                ' holds only default entries.
                oFinalResponse.PktCount = 0
                SendData2Clients(oFinalResponse, MessageCodes.MarginShortFall, SocketID)
            Else
                SendErrorMsg(SocketID, RetStruct.Msg, Msgcd)
            End If
        Catch ex As Exception
            ' Any exception, including a bad cast from a missing or null required column, is
            ' logged and a fixed message is sent. Packets already sent before the failure stay
            ' sent.
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Family Wise Margin ShortFall Request", Msgcd)
        End Try
    End Sub

#End Region

#Region "Combined Margin Monitor"

    ''' <summary>
    ''' Uses the same packet scheme as the family-wise handler, but with 200 rows per packet under
    ''' MessageCodes.CombMgnMonitorReport and with every column required.
    ''' </summary>
    Public Sub ProcessCombinedMgnMonitorRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)

        Try
            Dim obj As Object
            Dim Data As New xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest
            obj = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, Data.GetType())
            Data = obj
            Dim RetStruct As FuncResponse
            RetStruct = g_oBusLogic.GetCombinedMgnMonitorData(Data)
            If RetStruct.bStatus Then
                Dim oDataTable As New DataTable
                oDataTable = RetStruct.oRetObject
                Dim oFinalResponse As New stCombMgnMonitorResponse
                oFinalResponse.stCombMgnData = New stCombMgnMonitorData(199) {}
                oFinalResponse.PktCount = Math.Ceiling(oDataTable.Rows.Count / 200)
                Dim PktIndex As Integer
                Dim ii As Integer
                For ii = 0 To oDataTable.Rows.Count - 1
                    PktIndex = ii Mod 200
                    With oFinalResponse.stCombMgnData(PktIndex)
                        ' Text columns are trimmed. CStr on a null value throws, so a null here
                        ' turns the whole reply into the generic error.
                        .ClientCode = CStr(oDataTable.Rows(ii)("ClientCode")).Trim
                        .BranchID = CStr(oDataTable.Rows(ii)("BranchID")).Trim
                        .FamilyCode = CStr(oDataTable.Rows(ii)("FamilyCode")).Trim
                        ' Amounts and both utilisation percentages are multiplied by 100; for
                        ' example, a UtilPerc of 87.5 becomes 8750.
                        .LedBal = CDbl(oDataTable.Rows(ii)("LedBal")) * 100
                        .Cash = CDbl(oDataTable.Rows(ii)("Cash")) * 100
                        .NonCash = CDbl(oDataTable.Rows(ii)("NonCash")) * 100
                        .VARMgn = CDbl(oDataTable.Rows(ii)("VARMgn")) * 100
                        .SPANMgn = CDbl(oDataTable.Rows(ii)("SpanMgn")) * 100
                        .ExposureMgn = CDbl(oDataTable.Rows(ii)("ExposureMgn")) * 100
                        .TotalMgn = CDbl(oDataTable.Rows(ii)("TotalMgn")) * 100
                        .DiffMgn = CDbl(oDataTable.Rows(ii)("DiffMgn")) * 100
                        .M2M = CDbl(oDataTable.Rows(ii)("M2M")) * 100
                        .TotalAvailMgn = CDbl(oDataTable.Rows(ii)("TotalAvailMgn")) * 100
                        .UtilPerc = CDbl(oDataTable.Rows(ii)("UtilPerc")) * 100

                        .OptBSPrem = CDbl(oDataTable.Rows(ii)("OptBuySellPrem")) * 100
                        .OptM2M = CDbl(oDataTable.Rows(ii)("OptionM2M")) * 100

                        .M2MUtilPerC = CDbl(oDataTable.Rows(ii)("M2MUtilPerC")) * 100

                        .FamilyName = CStr(oDataTable.Rows(ii)("FamilyName")).Trim
                        .BranchName = CStr(oDataTable.Rows(ii)("BranchName")).Trim
                        .ClientName = CStr(oDataTable.Rows(ii)("ClientName")).Trim
                    End With

                    ' Example: 450 rows gives PktCount 3. Packets go out after rows 200 and 400
                    ' with 2 and 1, and the final 50 rows go out with 0.
                    If ((ii + 1) Mod 200) = 0 Then
                        If ii <> oDataTable.Rows.Count - 1 Then
                            oFinalResponse.PktCount = oFinalResponse.PktCount - 1
                            SendData2Clients(oFinalResponse, MessageCodes.CombMgnMonitorReport, SocketID)
                            ' The array is reallocated so the next packet starts with default
                            ' slots.
                            oFinalResponse.stCombMgnData = New stCombMgnMonitorData(199) {}
                        End If
                    End If
                Next ii
                oFinalResponse.PktCount = 0
                SendData2Clients(oFinalResponse, MessageCodes.CombMgnMonitorReport, SocketID)
            Else
                SendErrorMsg(SocketID, RetStruct.Msg, Msgcd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Combined Margin Monitor Request", Msgcd)
        End Try
    End Sub

#End Region

#Region "Activity Reports"
    ''' <summary>
    ''' Returns client position rows, 150 per packet, under MessageCodes.FO_Clpsn. Unlike the margin
    ''' handlers, values are cast to Single, Integer or Long without being multiplied by 100.
    ''' </summary>
    Public Sub ProcessCombinedMgnMonitorDetailsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim obj As Object
        Dim RetStruct As New FuncResponse
        Try
            Dim Data As New xHawkEyeStructures.mdlStructures.ClientPositionDataRequest
            obj = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, Data.GetType())
            Data = obj
            ' The trimmed segment is kept before the business call and written back into Data
            ' after it.
            Dim lsSegment As String = ""
            lsSegment = Data.Segment.Trim
            RetStruct = g_oBusLogic.GetClientPositionData(Data)
            Data.Segment = lsSegment.Trim
            If RetStruct.bStatus Then
                Dim oDataTable As DataTable
                oDataTable = DirectCast(RetStruct.oRetObject, System.Data.DataTable)
                Dim oFinalResponse As New stClientPositionDataResponse
                oFinalResponse.stClPosnData = New stClientPositionData(149) {}
                ' Example: 300 rows gives 2. One packet goes out with 1 after row 150, and the
                ' last 150 rows follow with 0.
                oFinalResponse.Pktcount = Math.Ceiling(oDataTable.Rows.Count / 150)
                Dim PktIndex As Integer
                Dim ii As Integer
                For ii = 0 To oDataTable.Rows.Count - 1
                    PktIndex = ii Mod 150
                    With oFinalResponse.stClPosnData(PktIndex)
                        .BranchCode = CStr(oDataTable.Rows(ii)("BranchID"))
                        .ClientCode = CStr(oDataTable.Rows(ii)("ClientCode"))
                        .Category = CStr(oDataTable.Rows(ii)("Category"))
                        .BSEScripCode = CStr(oDataTable.Rows(ii)("ScripCode"))
                        .AZCat = CStr(oDataTable.Rows(ii)("AZCat"))
                        ' TokenNo is always sent as 0; no column feeds it.
                        .TokenNo = 0
                        .NSEScripCode = CStr(oDataTable.Rows(ii)("ScripCodeNSE"))
                        ' Exchange is read through getStrDataIFColExists, while every other text
                        ' column here uses a direct CStr that throws on a missing column.
                        .Exchange = getStrDataIFColExists(oDataTable.Rows(ii), "Exchange")
                        .SymbolSeries = CStr(oDataTable.Rows(ii)("SymbolSeries"))
                        .Series = CStr(oDataTable.Rows(ii)("Series"))
                        .BOD = CInt(oDataTable.Rows(ii)("BOD"))
                        .Rate = CSng(oDataTable.Rows(ii)("Rate"))
                        .BODValue = CSng(oDataTable.Rows(ii)("BODValue"))
                        .BuyQty = CLng(oDataTable.Rows(ii)("BuyQty"))
                        .BuyAvgRate = CSng(oDataTable.Rows(ii)("BuyAvgRate"))
                        .BuyValue = CSng(oDataTable.Rows(ii)("BuyValue"))
                        .SellQty = CLng(oDataTable.Rows(ii)("SellQty"))
                        .SellAvgRate = CSng(oDataTable.Rows(ii)("SellAvgRate"))
                        .SellValue = CSng(oDataTable.Rows(ii)("SellValue"))
                        .LastRate = CSng(oDataTable.Rows(ii)("LastRate"))
                        .NetValue = CSng(oDataTable.Rows(ii)("NetValue"))
                        ' The margin pair is read only when the table has a SpanMgn column, and
                        ' ExposureMgn is then expected to exist too. DBNull in either becomes 0
                        ' instead of throwing.
                        If oDataTable.Rows(ii).Table.Columns.IndexOf("SpanMgn") <> -1 Then
                            If oDataTable.Rows(ii)("SPANMgn") Is DBNull.Value Then
                                .SPANMgn = 0
                            Else
                                .SPANMgn = CSng(oDataTable.Rows(ii)("SPANMgn"))
                            End If
                            If oDataTable.Rows(ii)("ExposureMgn") Is DBNull.Value Then
                                .ExposureMgn = 0
                            Else
                                .ExposureMgn = CSng(oDataTable.Rows(ii)("ExposureMgn"))
                            End If
                        End If
                    End With

                    ' Full blocks of 150 are sent here only when more rows follow; otherwise the
                    ' block waits for the final send.
                    If ((ii + 1) Mod 150) = 0 Then
                        If ii <> oDataTable.Rows.Count - 1 Then
                            oFinalResponse.Pktcount = oFinalResponse.Pktcount - 1
                            SendData2Clients(oFinalResponse, MessageCodes.FO_Clpsn, SocketID)
                            oFinalResponse.stClPosnData = New stClientPositionData(149) {}
                        End If
                    End If
                Next ii
                ' The final packet is marked 0 whether it is full, partial or empty.
                oFinalResponse.Pktcount = 0
                SendData2Clients(oFinalResponse, MessageCodes.FO_Clpsn, SocketID)
            Else
                SendErrorMsg(SocketID, RetStruct.Msg, MsgCd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            ' The error reply reuses RetStruct.Msg rather than a fixed text, so its content
            ' depends on how far the method got before the exception.
            SendErrorMsg(SocketID, RetStruct.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Streams market turnover rows, 10 per packet, under MessageCodes.FO_MarketTurnOver. The
    ''' countdown is kept in iNoofPkts and copied onto the response before each send.
    ''' </summary>
    Public Sub ProcessMarketTurnOverRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim obj As Object
        Dim RetStruct As New FuncResponse
        Try
            Dim Data As New xHawkEyeStructures.mdlStructures.stMktStatisicsRequest
            obj = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, Data.GetType())
            Data = obj
            RetStruct = g_oBusLogic.GetMarketTurnOverData(Data)
            If RetStruct.bStatus Then
                Dim oFOClientDT As DataTable
                oFOClientDT = CType(RetStruct.oRetObject, DataTable)
                Dim oFinalResponse As New stMarketTurnOverResponse
                Dim iNoofPkts As Integer
                ' Example: 25 rows gives 3, and packets go out as 2, 1, 0. 20 rows gives 2, and
                ' packets go out as 1, 0. An empty table gives 0, so a single packet is sent with
                ' Pktcount 0.
                iNoofPkts = Math.Ceiling(oFOClientDT.Rows.Count / 10)
                oFinalResponse.stMktTOData = New stMarketTurnOverData(9) {}
                Dim PktIndex As Integer
                Dim ii As Integer
                For ii = 0 To oFOClientDT.Rows.Count - 1
                    PktIndex = ii Mod 10
                    With oFinalResponse.stMktTOData(PktIndex)
                        .InstrumentName = CStr(oFOClientDT.Rows(ii)("InstrumentName"))
                        ' Traded quantity, traded value and the put-call ratio are multiplied by
                        ' 100, while ContractTraded is sent as a whole number unchanged.
                        .TradedQtyInLacs = CDbl(oFOClientDT.Rows(ii)("TradedQtyInLacs")) * 100
                        .ContractTraded = CLng(oFOClientDT.Rows(ii)("ContractTraded"))
                        .TradedvalueInCrs = (CDbl(oFOClientDT.Rows(ii)("TradedvalueInCrs"))) * 100
                        .PCRatio = CDbl(oFOClientDT.Rows(ii)("PCRatio")) * 100
                    End With
                    If ((ii + 1) Mod 10) = 0 Then
                        If ii <> oFOClientDT.Rows.Count - 1 Then
                            ' Each full block that is not the last one lowers the count before it
                            ' goes out.
                            iNoofPkts = iNoofPkts - 1
                            oFinalResponse.Pktcount = iNoofPkts
                            SendData2Clients(oFinalResponse, MessageCodes.FO_MarketTurnOver, SocketID)
                            ' The array is reallocated so leftover instruments do not appear in
                            ' the next packet's unused slots.
                            oFinalResponse.stMktTOData = New stMarketTurnOverData(9) {}
                        End If
                    End If
                Next ii
                ' With c packets the loop sends c minus 1 of them, which leaves iNoofPkts at 1,
                ' and subtracting 1 gives 0. Only an empty table starts at 0, and Math.Max keeps
                ' it from becoming -1.
                iNoofPkts = Math.Max(iNoofPkts - 1, 0)
                oFinalResponse.Pktcount = iNoofPkts
                SendData2Clients(oFinalResponse, MessageCodes.FO_MarketTurnOver, SocketID)
            Else
                SendErrorMsg(SocketID, RetStruct.Msg, MsgCd)
            End If
        Catch ex As Exception
            ' Failures are logged, then the client gets RetStruct.Msg under the request's message
            ' code.
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, RetStruct.Msg, MsgCd)
        End Try

    End Sub

#End Region

End Module
