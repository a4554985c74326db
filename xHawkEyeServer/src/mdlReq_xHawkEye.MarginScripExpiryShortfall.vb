' Answers five margin-related client requests. Each handler decodes the request bytes if it needs
' them, asks g_oBusLogic for a DataTable, copies its rows into a fixed-size array inside a
' response structure, and streams that structure back to the requesting socket in packets. All
' handlers page the same way: PktCount starts at the number of packets the rows need and drops by
' one before each full packet sent mid-stream, and the closing packet carries PktCount 0 to mark
' the end. A failed business call forwards its own message through SendErrorMsg, and an exception
' is logged and answered with a fixed error text under the request's message code.
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports ClientServer.mdlCommon
Imports xHawkEyeServer.mdlServer
Imports xHawkEyeStructures.mdlStructures

Partial Module mdlReq_xHawkEye


#Region " Process BSE FNO Latest SPAN Request "

    ''' <summary>
    ''' Returns the latest BSE FNO SPAN figures for the criteria in the stExpData request, 100 rows
    ''' per packet, under BSE_FNO_Latest_SPAN_Res_Msdf.
    ''' </summary>
    Public Sub ProcessBSEFNOLatestSPAN(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try

            Dim _stData As New stExpData
            ' Bytes2Struct rebuilds the request structure from the raw bytes. The New instance
            ' above only supplies the target type.
            _stData = CType(Bytes2Struct(Bytes2Process, _stData.GetType), stExpData)

            Dim _FuncRes As FuncResponse = g_oBusLogic.GetBSEFNOLatestSPAN(_stData)

            If _FuncRes.bStatus Then

                Dim result As New DataTable
                result = CType(_FuncRes.oRetObject, DataTable)

                Dim stResData As New stLatestSPANResponse
                Dim iCntr As Integer
                ' The packet always carries 100 slots. Slots not filled in the current batch keep
                ' the default values from this ReDim.
                ReDim stResData.stLatestSPAN(99)

                ' Counts the packets needed, rounding up. For example, 250 rows give Ceiling(2.5)
                ' = 3, so the client sees PktCount 2, then 1, then 0.
                stResData.PktCount = Math.Ceiling(result.Rows.Count / 100)

                For index As Integer = 0 To result.Rows.Count - 1 Step 1
                    ' Maps the row to its slot in the current packet. Row 205 lands in slot 5 of
                    ' the third packet.
                    iCntr = index Mod 100

                    With stResData.stLatestSPAN(iCntr)
                        .ScripCodeNSE = result.Rows(index)("ScripName").ToString
                        .ExpiryDt = result.Rows(index)("Expiry")
                        ' Numeric values are multiplied by 100 before they are stored, so 12.34
                        ' becomes 1234.
                        .MktLot = result.Rows(index)("LotSize") * 100
                        .SPANMgnPerc = result.Rows(index)("SPANMgnPerc") * 100
                        .ExpMgnPerc = result.Rows(index)("ExpMgnPerc") * 100
                        .TotalMgnPerc = result.Rows(index)("TotalMgnPerc") * 100
                        .SPANMgnByLot = result.Rows(index)("SPANMgnByLot") * 100
                        .ExpMgnByLot = result.Rows(index)("ExpMgnByLot") * 100
                        .TotalMgnByLot = result.Rows(index)("TotalMgnByLot") * 100
                        .SPANMgnByShare = result.Rows(index)("SPANMgnByShare") * 100
                        .ExpMgnByShare = result.Rows(index)("ExpMgnByShare") * 100
                        .TotalMgnByShare = result.Rows(index)("TotalMgnByShare") * 100
                        .MktMovmentPerc = result.Rows(index)("MarketMovement") * 100
                    End With

                    ' A packet is full after every 100th row. It is only sent here if more rows
                    ' follow, so a full final batch is left for the closing send below.
                    If (index + 1) Mod 100 = 0 Then
                        If index <> result.Rows.Count - 1 Then
                            ' The count is lowered before the send, so the first of 3 packets goes
                            ' out with PktCount 2.
                            stResData.PktCount = stResData.PktCount - 1
                            SendData2Clients(stResData, xHawkEyeStructures.mdlStructures.MessageCodes.BSE_FNO_Latest_SPAN_Res_Msdf, SocketID)
                            ReDim stResData.stLatestSPAN(99)
                        End If
                    End If
                Next

                '/ Send remaining data from the buffer
                stResData.PktCount = 0 'End of Rec
                ' This closing send also covers the edge cases. With zero rows, a single empty
                ' packet goes out. With exactly 200 rows, the second full batch goes out here with
                ' PktCount 0.
                SendData2Clients(stResData, xHawkEyeStructures.mdlStructures.MessageCodes.BSE_FNO_Latest_SPAN_Res_Msdf, SocketID)

            Else
                ' The business layer's failure message goes back under the request's own message
                ' code.
                SendErrorMsg(SocketID, _FuncRes.Msg, Msgcd)
            End If

        Catch ex As Exception
            ' Any exception, including a bad cast or a missing column, is logged and reported to
            ' the client with a fixed text.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process BSE FNO Latest SPAN Request", Msgcd)
        End Try
    End Sub

#End Region

#Region "Process Margin Scrip Request"
    ''' <summary>
    ''' Streams scrip names and lot sizes from GetMarginScrip in packets of 50 under
    ''' Margin_Scrip_Response_Msdf. The request bytes are not decoded.
    ''' </summary>
    Public Sub ProcessMarginScrip(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try

            Dim _FuncRes As FuncResponse = g_oBusLogic.GetMarginScrip()

            If _FuncRes.bStatus Then

                Dim result As New DataTable
                result = CType(_FuncRes.oRetObject, DataTable)

                Dim stResData As New M2MSummaryRes
                Dim iCntr As Integer
                ReDim stResData.M2MCFSummary(49)

                ' For example, 120 rows give Ceiling(2.4) = 3 packets. Rows 100 to 119 fill slots
                ' 0 to 19 of the closing packet.
                stResData.PktCount = Math.Ceiling(result.Rows.Count / 50)

                For index As Integer = 0 To result.Rows.Count - 1 Step 1
                    iCntr = index Mod 50

                    stResData.M2MCFSummary(iCntr).SymbolSeries = result.Rows(index)("ScripName").ToString
                    ' LotSize is stored as it comes, without the factor of 100 used for amounts
                    ' elsewhere in this module.
                    stResData.M2MCFSummary(iCntr).MktLot = result.Rows(index)("LotSize")

                    ' Full packets go out mid-stream only when rows remain after them, the same
                    ' rule as the SPAN handler.
                    If (index + 1) Mod 50 = 0 Then
                        If index <> result.Rows.Count - 1 Then
                            stResData.PktCount = stResData.PktCount - 1
                            SendData2Clients(stResData, xHawkEyeStructures.mdlStructures.MessageCodes.Margin_Scrip_Response_Msdf, SocketID)
                            ReDim stResData.M2MCFSummary(49)
                        End If
                    End If
                Next


                '/ Send remaining data from the buffer
                stResData.PktCount = 0 'End of Rec
                SendData2Clients(stResData, xHawkEyeStructures.mdlStructures.MessageCodes.Margin_Scrip_Response_Msdf, SocketID)

            Else
                SendErrorMsg(SocketID, _FuncRes.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Margin Scrip Request", Msgcd)
        End Try
    End Sub

#End Region

#Region "Process Margin Expiry Request"
    ''' <summary>
    ''' Sends expiry values in packets of 50. The segment argument picks the message code: "M" uses
    ''' Margin_Ex_Response_Msdf and "F" uses Finc_Ex_Response_Msdf. Any other segment sends nothing,
    ''' not even the closing packet.
    ''' </summary>
    Public Sub ProcessMarginExpiry(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal MsgCd As MessageCodes)
        Try

            Dim _FuncRes As FuncResponse = g_oBusLogic.GetMarginExpiry()

            If _FuncRes.bStatus Then

                Dim result As New DataTable
                result = CType(_FuncRes.oRetObject, DataTable)

                Dim stResData As New M2MSummaryRes
                Dim iCntr As Integer
                ReDim stResData.M2MCFSummary(49)

                stResData.PktCount = Math.Ceiling(result.Rows.Count / 50)

                For index As Integer = 0 To result.Rows.Count - 1 Step 1
                    iCntr = index Mod 50

                    ' Each expiry value travels in the MktLot slot of the shared M2MSummaryRes
                    ' layout.
                    stResData.M2MCFSummary(iCntr).MktLot = result.Rows(index)("Expiry")

                    If (index + 1) Mod 50 = 0 Then
                        If index <> result.Rows.Count - 1 Then
                            ' The segment test is repeated for every mid-stream packet and again
                            ' for the closing one, so all packets of one reply carry the same
                            ' message code.
                            stResData.PktCount = stResData.PktCount - 1

                            'Sending Margin & Financial Data Response
                            If segment = "M" Then
                                SendData2Clients(stResData, xHawkEyeStructures.mdlStructures.MessageCodes.Margin_Ex_Response_Msdf, SocketID)
                            ElseIf segment = "F" Then
                                SendData2Clients(stResData, xHawkEyeStructures.mdlStructures.MessageCodes.Finc_Ex_Response_Msdf, SocketID)
                            End If

                            ' Clearing the array keeps a short final batch from carrying values
                            ' left over from the previous packet.
                            ReDim stResData.M2MCFSummary(49)
                        End If
                    End If
                Next

                '/ Send remaining data from the buffer
                stResData.PktCount = 0 'End of Rec

                'Sending Margin & Financial Data
                If segment = "M" Then
                    SendData2Clients(stResData, xHawkEyeStructures.mdlStructures.MessageCodes.Margin_Ex_Response_Msdf, SocketID)
                ElseIf segment = "F" Then
                    SendData2Clients(stResData, xHawkEyeStructures.mdlStructures.MessageCodes.Finc_Ex_Response_Msdf, SocketID)
                End If

            Else
                SendErrorMsg(SocketID, _FuncRes.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Margin Expiry Request", MsgCd)
        End Try
    End Sub
#End Region

#Region "Process Margin Strike Price Request"
    ''' <summary>
    ''' Returns the strike prices for one scrip in packets of 50 under Strk_Pr_Response_Msdf.
    ''' </summary>
    Public Sub ProcessMarginStPrice(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try

            Dim _stData As New ClientPosnRequest
            _stData = CType(Bytes2Struct(Bytes2Process, _stData.GetType), ClientPosnRequest)

            ' Only the ClientCode field of the decoded request is passed on, and it is used as the
            ' lookup key for strike prices.
            Dim _FuncRes As FuncResponse = g_oBusLogic.GetScripStrikePrice(_stData.ClientCode)

            If _FuncRes.bStatus Then

                Dim result As New DataTable
                result = CType(_FuncRes.oRetObject, DataTable)

                Dim stResData As New M2MSummaryRes
                Dim iCntr As Integer
                ReDim stResData.M2MCFSummary(49)

                stResData.PktCount = Math.Ceiling(result.Rows.Count / 50)

                For index As Integer = 0 To result.Rows.Count - 1 Step 1
                    iCntr = index Mod 50

                    ' The strike rate is scaled by 100 and carried in the MktLot slot. For
                    ' example, a strike of 1050.5 is sent as 105050.
                    stResData.M2MCFSummary(iCntr).MktLot = result.Rows(index)("StrikeRate") * 100

                    If (index + 1) Mod 50 = 0 Then
                        ' When the row count is an exact multiple of 50, the last full batch skips
                        ' this branch and goes out as the closing packet with PktCount 0.
                        If index <> result.Rows.Count - 1 Then
                            stResData.PktCount = stResData.PktCount - 1
                            SendData2Clients(stResData, xHawkEyeStructures.mdlStructures.MessageCodes.Strk_Pr_Response_Msdf, SocketID)
                            ReDim stResData.M2MCFSummary(49)
                        End If
                    End If
                Next


                '/ Send remaining data from the buffer
                stResData.PktCount = 0 'End of Rec
                SendData2Clients(stResData, xHawkEyeStructures.mdlStructures.MessageCodes.Strk_Pr_Response_Msdf, SocketID)

            Else
                SendErrorMsg(SocketID, _FuncRes.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Margin Strike Price Request", Msgcd)
        End Try
    End Sub

#End Region

#Region "Process Margin ShortFall Request"

    ''' <summary>
    ''' Streams per-client margin shortfall rows in packets of 120 under
    ''' MarginShortFall_Response_Msdf. The criteria come from a ClientPositionDataRequest.
    ''' </summary>
    Public Sub ProcessMarginShortfallRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try

            Dim _stData As New ClientPositionDataRequest
            _stData = CType(Bytes2Struct(Bytes2Process, _stData.GetType), ClientPositionDataRequest)

            Dim _funcRes As FuncResponse = g_oBusLogic.GetMarginShortfallData(_stData)

            If _funcRes.bStatus Then

                Dim dtMarginShortfall As New DataTable
                dtMarginShortfall = CType(_funcRes.oRetObject, DataTable)

                Dim stResData As New MarginShortFallResponse
                Dim iCntr As Integer
                ' Each packet holds 120 client records. Unused slots in the closing packet stay at
                ' their defaults.
                ReDim stResData.Data(119)

                ' For example, 300 rows give Ceiling(2.5) = 3 packets: two full packets with
                ' PktCount 2 and 1, then 60 records with PktCount 0.
                stResData.PktCount = Math.Ceiling(dtMarginShortfall.Rows.Count / 120)


                For index As Integer = 0 To dtMarginShortfall.Rows.Count - 1 Step 1
                    iCntr = index Mod 120

                    With stResData.Data(iCntr)
                        ' These columns are read on every row, so a result set without any of them
                        ' raises an exception and ends in the generic error reply.
                        .ClientCode = dtMarginShortfall.Rows(index)("ClientCode").ToString
                        .SPANMgn = dtMarginShortfall.Rows(index)("SpanMgn") * 100
                        .OptBuyPrem = dtMarginShortfall.Rows(index)("OptBuyPrem") * 100
                        .TotalSpanMgn = dtMarginShortfall.Rows(index)("TotalSpanMgn") * 100
                        .ExposureMgn = dtMarginShortfall.Rows(index)("ExposureMgn") * 100
                        .SPANRecd = dtMarginShortfall.Rows(index)("SPANRecd") * 100
                        ' Datadt is copied without scaling, unlike the amounts around it.
                        .Datadt = dtMarginShortfall.Rows(index)("Datadt")
                        .TotalSPAN = dtMarginShortfall.Rows(index)("TotalSPAN") * 100


                        ' The columns from here on are optional. A field whose column is absent
                        ' keeps the default from the last ReDim, so the handler accepts result
                        ' sets with different column layouts.
                        If dtMarginShortfall.Columns.IndexOf("SPANShortFallBroker") <> -1 Then .SPANShortFallBroker = dtMarginShortfall.Rows(index)("SPANShortFallBroker") * 100
                        If dtMarginShortfall.Columns.IndexOf("SPANShortFallExch") <> -1 Then .SPANShortFallExch = dtMarginShortfall.Rows(index)("SPANShortFallExch") * 100
                        If dtMarginShortfall.Columns.IndexOf("DPBHC") <> -1 Then .DPBHC = dtMarginShortfall.Rows(index)("DPBHC") * 100
                        If dtMarginShortfall.Columns.IndexOf("DPBroker") <> -1 Then .DPBroker = dtMarginShortfall.Rows(index)("DPBroker") * 100
                        If dtMarginShortfall.Columns.IndexOf("DPExch") <> -1 Then .DPExch = dtMarginShortfall.Rows(index)("DPExch") * 100
                        If dtMarginShortfall.Columns.IndexOf("COLLBHC") <> -1 Then .COLLBHC = dtMarginShortfall.Rows(index)("COLLBHC") * 100
                        If dtMarginShortfall.Columns.IndexOf("CollBroker") <> -1 Then .COLLBroker = dtMarginShortfall.Rows(index)("CollBroker") * 100
                        If dtMarginShortfall.Columns.IndexOf("COLLExch") <> -1 Then .COLLExch = dtMarginShortfall.Rows(index)("COLLExch") * 100
                        If dtMarginShortfall.Columns.IndexOf("TotalExch") <> -1 Then .TotalExch = dtMarginShortfall.Rows(index)("TotalExch") * 100
                        If dtMarginShortfall.Columns.IndexOf("TotalBroker") <> -1 Then .TotalBroker = dtMarginShortfall.Rows(index)("TotalBroker") * 100
                        If dtMarginShortfall.Columns.IndexOf("ChequeRecev") <> -1 Then .ChequeRecev = dtMarginShortfall.Rows(index)("ChequeRecev") * 100
                        ' POA, BranchCode and ClientName are text fields and are copied as strings
                        ' without scaling.
                        If dtMarginShortfall.Columns.IndexOf("POA") <> -1 Then .POA = dtMarginShortfall.Rows(index)("POA").ToString
                        If dtMarginShortfall.Columns.IndexOf("BranchCode") <> -1 Then .BranchCode = dtMarginShortfall.Rows(index)("BranchCode").ToString
                        If dtMarginShortfall.Columns.IndexOf("ClientName") <> -1 Then .ClientName = dtMarginShortfall.Rows(index)("ClientName").ToString
                        If dtMarginShortfall.Columns.IndexOf("PenaltyAmt") <> -1 Then .PenaltyAmt = dtMarginShortfall.Rows(index)("PenaltyAmt") * 100
                        If dtMarginShortfall.Columns.IndexOf("MTM") <> -1 Then .MTM = dtMarginShortfall.Rows(index)("MTM") * 100
                        ' MgnShortfallPer is copied as it comes, not multiplied by 100.
                        If dtMarginShortfall.Columns.IndexOf("MgnShortfallPer") <> -1 Then .MgnShortfallPer = dtMarginShortfall.Rows(index)("MgnShortfallPer")
                        If dtMarginShortfall.Columns.IndexOf("CurrencySpan") <> -1 Then .MTM = dtMarginShortfall.Rows(index)("CurrencySpan") * 100
                        If dtMarginShortfall.Columns.IndexOf("Premium") <> -1 Then .MgnShortfallPer = dtMarginShortfall.Rows(index)("Premium")

                    End With


                    ' A packet is full after every 120th row, and it is sent here only if rows
                    ' remain.
                    If (index + 1) Mod 120 = 0 Then
                        If index <> dtMarginShortfall.Rows.Count - 1 Then
                            stResData.PktCount = stResData.PktCount - 1
                            SendData2Clients(stResData, xHawkEyeStructures.mdlStructures.MessageCodes.MarginShortFall_Response_Msdf, SocketID)
                            ' Clearing the array before the next batch matters for the optional
                            ' fields, which are written only when their column exists.
                            ReDim stResData.Data(119)
                        End If
                    End If
                Next

                '/ Send remaining data from the buffer
                stResData.PktCount = 0 'End of Rec
                ' The closing packet carries PktCount 0. It goes out even when there are no rows,
                ' so the client always receives an end marker.
                SendData2Clients(stResData, xHawkEyeStructures.mdlStructures.MessageCodes.MarginShortFall_Response_Msdf, SocketID)

            Else
                SendErrorMsg(SocketID, _funcRes.Msg, Msgcd)
            End If

        Catch ex As Exception
            ' The client gets a fixed error text under the request's message code, while the
            ' exception detail stays in the log.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Margin ShortFall Request", Msgcd)
        End Try
    End Sub

#End Region

End Module
