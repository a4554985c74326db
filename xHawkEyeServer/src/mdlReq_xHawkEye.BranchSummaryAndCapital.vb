' Handles four report requests from connected clients. Each handler decodes the request bytes into
' a request structure, asks the shared business-logic object g_oBusLogic for a DataTable, copies
' its rows into the fixed-size array of a response structure, and sends that structure over the
' client's socket in packets. All four handlers page the same way: PktCount starts at the number
' of packets needed, is decremented before each full intermediate packet is sent, and is set to
' zero on the final packet, so every packet carries how many packets remain after it. A failed
' business-logic result or any exception ends in SendErrorMsg with the request's message code.
Imports ClassLibrary
Imports xHawkEyeDataLayer
Imports ClientServer
Imports xHawkEyeStructures
Imports xHawkEyeStructures.mdlStructures


Partial Module mdlReq_xHawkEye

    ''' <summary>
    ''' Sends the branch summary in packets of 60 rows. Depth is passed to the business logic and
    ''' also picks the response code: 1 gives the branch-wise code and 2 the BO-wise code. For any
    ''' other Depth the data is still fetched, but nothing is sent to the client.
    ''' </summary>
    Public Sub ProcessBranchWiseSummaryRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Depth As Int16, ByVal Msgcd As MessageCodes)

        Dim oClntPosnRequest As New ClientPosnRequest
        Dim RetResponse As New FuncResponse
        ' If the business logic returns Nothing, reading bStatus below throws, and the catch block
        ' sends the generic failure message.
        RetResponse = Nothing
        Try
            ' The raw bytes are decoded into a structure of ClientPosnRequest's runtime type and
            ' then assigned back to the typed variable.
            oClntPosnRequest = Bytes2Struct(Bytes2Process, oClntPosnRequest.GetType)
            RetResponse = g_oBusLogic.GetEntityWiseBranchSummary(oClntPosnRequest, Depth)

            If RetResponse.bStatus = True Then
                Dim oBranchSummary As DataTable = New DataTable
                oBranchSummary = RetResponse.oRetObject
                Dim oClntSumm As New stClSummaryDataResponse

                ' ReDim without Preserve creates a new 60-slot array (indices 0 to 59) of default
                ' values, so a short final packet has empty slots after its last row.
                ReDim oClntSumm.stSummData(59)

                ' The "/" operator divides as floating point, so Ceiling rounds up partial
                ' packets. For example, 130 rows give Ceiling(2.17) = 3 and 120 rows give exactly
                ' 2. An empty table gives 0, so a single packet with all slots empty is still sent
                ' after the loop.
                oClntSumm.PktCount = Math.Ceiling((oBranchSummary.Rows.Count) / 60)
                Dim i, Pos As Integer
                For i = 0 To oBranchSummary.Rows.Count - 1
                    ' Row i goes into slot i Mod 60, so rows 60 to 119 reuse slots 0 to 59 after
                    ' the previous packet has been sent.
                    Pos = i Mod 60
                    oClntSumm.stSummData(Pos).BranchID = oBranchSummary.Rows(i)("BranchId").ToString.Trim
                    oClntSumm.stSummData(Pos).BranchName = oBranchSummary.Rows(i)("BranchName").ToString.Trim
                    ' Amounts are multiplied by 100 before packing, so 1234.56 becomes 123456. A
                    ' DBNull column makes this throw, and the client is sent an error message.
                    oClntSumm.stSummData(Pos).BuyValue = oBranchSummary.Rows(i)("BuyAmt") * 100
                    oClntSumm.stSummData(Pos).SellValue = oBranchSummary.Rows(i)("SellAmt") * 100
                    oClntSumm.stSummData(Pos).LedgerBal = oBranchSummary.Rows(i)("LedgerBal") * 100
                    oClntSumm.stSummData(Pos).Holding = oBranchSummary.Rows(i)("Holding") * 100
                    oClntSumm.stSummData(Pos).ProfitLoss = oBranchSummary.Rows(i)("ProfitLoss") * 100
                    oClntSumm.stSummData(Pos).NetTurnOver = oBranchSummary.Rows(i)("NetAmt") * 100
                    oClntSumm.stSummData(Pos).TotalTurnOver = oBranchSummary.Rows(i)("TurnOver") * 100
                    oClntSumm.stSummData(Pos).NetLedger = oBranchSummary.Rows(i)("NetLedger") * 100

                    ' A packet is sent from inside the loop only when it is full and more rows
                    ' follow. With 130 rows, packets go out at i=59 (PktCount 2) and at i=119
                    ' (PktCount 1), and rows 120 to 129 go out after the loop with PktCount 0.
                    ' With exactly 120 rows, i=119 is the last row, so that full packet is left
                    ' for the final send.
                    If (i + 1) Mod 60 = 0 Then
                        If Not (i = oBranchSummary.Rows.Count - 1) Then
                            oClntSumm.PktCount -= 1
                            If Depth = 1 Then
                                SendData2Clients(oClntSumm, MessageCodes.RES_xHE_Branchwise_Smry, SocketID)
                            ElseIf Depth = 2 Then
                                SendData2Clients(oClntSumm, MessageCodes.RES_xHE_BOWise_Smry, SocketID)
                            End If
                            ' The array is replaced after each send, so the next packet starts
                            ' from default slots rather than the rows just sent.
                            ReDim oClntSumm.stSummData(59)
                        End If
                    End If
                Next
                ' The final packet is always marked with zero, which tells the receiver the
                ' sequence has ended.
                oClntSumm.PktCount = 0
                If Depth = 1 Then
                    SendData2Clients(oClntSumm, MessageCodes.RES_xHE_Branchwise_Smry, SocketID)
                ElseIf Depth = 2 Then
                    SendData2Clients(oClntSumm, MessageCodes.RES_xHE_BOWise_Smry, SocketID)
                End If
            Else
                ' The business layer's own message is forwarded under the message code of the
                ' original request.
                SendErrorMsg(SocketID, RetResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Any exception, including a row with an unexpected or DBNull column value, sends this
            ' fixed text instead of partial results. Packets that were already sent are not
            ' recalled.
            SendErrorMsg(SocketID, "Failed to process Branch Summary Report", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Returns a row-filter expression that selects rows for one login. By default it matches that
    ''' login inside the BackofficeLogin path or as the EntityId. A mapped filter stored in
    ''' g_htClientMappedEntityDetails under the upper-cased login replaces this default when one
    ''' exists.
    ''' </summary>
    Private Function getLineageQry(ByVal sLoginId As String) As String

        ' Single quotes are doubled so the login cannot end the quoted literal early. For example,
        ' O'Neil becomes O''Neil. A Nothing login is treated as an empty string here.
        Dim sSafeLoginId As String = If(sLoginId, "").Replace("'", "''")
        ' The backslashes around the login limit the LIKE match to a whole path segment. With
        ' login AB, a value such as X\AB\Y matches, but X\ABC\Y does not.
        getLineageQry = "BackofficeLogin Like '%\" & sSafeLoginId & "\%' OR Entityid='" & sSafeLoginId & "'"
        Try
            ' The lookup uses the original sLoginId, not the escaped copy. A Nothing login
            ' therefore throws here, the error is logged, and the default filter built above is
            ' returned.
            If g_htClientMappedEntityDetails.Contains(sLoginId.ToString.ToUpper()) = True Then
                getLineageQry = g_htClientMappedEntityDetails(sLoginId.ToString.ToUpper())
            End If
            Dim fIO As New clsFileIO
            ' Each computed filter is written to logs\lineage.txt under the application folder. A
            ' failure here is only logged and does not change the value that is returned.
            fIO.WriteToFile(Application.StartupPath & "\logs\lineage.txt", getLineageQry & vbCrLf, False)
            fIO = Nothing
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Sends the commodity margin report in packets of 100 rows, using the same PktCount countdown
    ''' as the branch summary. Unlike the other reports, its amounts are copied without being
    ''' multiplied by 100.
    ''' </summary>
    Public Sub ProcessMargin_CommRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)

        Dim oClntPosnRequest As New ClientPosnRequest
        Dim RetResponse As New FuncResponse
        RetResponse = Nothing
        Try
            oClntPosnRequest = Bytes2Struct(Bytes2Process, oClntPosnRequest.GetType)
            RetResponse = g_oBusLogic.getMargin_CommRequest(oClntPosnRequest)

            If RetResponse.bStatus = True Then
                Dim oMargin_Comm As DataTable = New DataTable
                oMargin_Comm = RetResponse.oRetObject
                Dim oMargin_CommData As New stMargin_CommDataResponse
                ' Slots 0 to 99 hold one 100-row packet.
                ReDim oMargin_CommData.oMargin_CommData(99)

                ' For example, 250 rows give Ceiling(2.5) = 3 packets. They are sent with PktCount
                ' 2, then 1, then 0.
                oMargin_CommData.PktCount = Math.Ceiling((oMargin_Comm.Rows.Count) / 100)
                Dim i, Pos As Integer
                For i = 0 To oMargin_Comm.Rows.Count - 1
                    Pos = i Mod 100
                    oMargin_CommData.oMargin_CommData(Pos).BranchID = oMargin_Comm.Rows(i)("BranchId").ToString.Trim
                    oMargin_CommData.oMargin_CommData(Pos).ClientCode = oMargin_Comm.Rows(i)("ClientCode").ToString.Trim
                    oMargin_CommData.oMargin_CommData(Pos).ClientName = oMargin_Comm.Rows(i)("ClientName").ToString.Trim
                    oMargin_CommData.oMargin_CommData(Pos).MACODE = oMargin_Comm.Rows(i)("MACODE").ToString.Trim
                    oMargin_CommData.oMargin_CommData(Pos).MaName = oMargin_Comm.Rows(i)("MANAME").ToString.Trim
                    ' Numeric columns are converted to the field types by assignment. A DBNull
                    ' value throws, which lands in the catch block.
                    oMargin_CommData.oMargin_CommData(Pos).LedCombined = oMargin_Comm.Rows(i)("Ledger")
                    oMargin_CommData.oMargin_CommData(Pos).UnClearChq = oMargin_Comm.Rows(i)("UnclearChq")
                    oMargin_CommData.oMargin_CommData(Pos).ADDITIONAL_NCDEX_MARGIN = oMargin_Comm.Rows(i)("AdditionalNCDEXMgn")
                    oMargin_CommData.oMargin_CommData(Pos).ADDITIONAL_MCX_MARGIN = oMargin_Comm.Rows(i)("AdditionalMCXMgn")
                    oMargin_CommData.oMargin_CommData(Pos).MARGIN_NCDEX = oMargin_Comm.Rows(i)("MarginNCDEX")
                    oMargin_CommData.oMargin_CommData(Pos).MARGIN_MCX = oMargin_Comm.Rows(i)("MarginMCX")
                    oMargin_CommData.oMargin_CommData(Pos).StockBHCut = oMargin_Comm.Rows(i)("StockBHC")
                    oMargin_CommData.oMargin_CommData(Pos).StockAHCut = oMargin_Comm.Rows(i)("StockAHC")
                    oMargin_CommData.oMargin_CommData(Pos).NET_AVAILABLE_MARGIN = oMargin_Comm.Rows(i)("NETAVailMGN")
                    oMargin_CommData.oMargin_CommData(Pos).Perc = oMargin_Comm.Rows(i)("PER")
                    oMargin_CommData.oMargin_CommData(Pos).ClientType = oMargin_Comm.Rows(i)("ClientType").ToString.Trim
                    oMargin_CommData.oMargin_CommData(Pos).RMName = oMargin_Comm.Rows(i)("RMName").ToString.Trim

                    ' The M2M columns are optional in the returned table. When one is absent, its
                    ' field keeps the default value from the freshly created array.
                    If Not oMargin_Comm.Columns.IndexOf("M2MMCX") = -1 Then
                        oMargin_CommData.oMargin_CommData(Pos).M2MMCX = oMargin_Comm.Rows(i)("M2MMCX")
                    End If
                    If Not oMargin_Comm.Columns.IndexOf("M2MNCDEX") = -1 Then
                        oMargin_CommData.oMargin_CommData(Pos).M2MNCDEX = oMargin_Comm.Rows(i)("M2MNCDEX")
                    End If

                    oMargin_CommData.oMargin_CommData(Pos).TOTALMARGIN = oMargin_Comm.Rows(i)("TOTALMARGIN")

                    ' This sends a full packet of 100 rows only when more rows follow. The last
                    ' rows, including an exactly full final packet, are sent after the loop.
                    If (i + 1) Mod 100 = 0 Then
                        If Not (i = oMargin_Comm.Rows.Count - 1) Then
                            oMargin_CommData.PktCount -= 1
                            SendData2Clients(oMargin_CommData, MessageCodes.RES_xHE_Margin_Comm, SocketID)
                            ReDim oMargin_CommData.oMargin_CommData(99)
                        End If
                    End If
                Next
                ' The last packet always carries PktCount 0, even when it holds no rows.
                oMargin_CommData.PktCount = 0
                SendData2Clients(oMargin_CommData, MessageCodes.RES_xHE_Margin_Comm, SocketID)
            Else
                SendErrorMsg(SocketID, RetResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Failed to process Comm Margin Report", Msgcd)
        End Try
    End Sub


    ''' <summary>
    ''' Sends the currency F&amp;O margin shortfall report in packets of 100 rows. It uses the same
    ''' countdown scheme and the same scaling by 100 as the branch summary.
    ''' </summary>
    Public Sub ProcessMarginShortFallCurrFO(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)

        Dim oClntPosnRequest As New ClientPosnRequest
        Dim RetResponse As New FuncResponse
        RetResponse = Nothing
        Try
            oClntPosnRequest = Bytes2Struct(Bytes2Process, oClntPosnRequest.GetType)
            RetResponse = g_oBusLogic.getMarginShortFallCurrFO(oClntPosnRequest)

            If RetResponse.bStatus = True Then
                Dim oMargin_ShortFallCURRFO As DataTable = New DataTable
                oMargin_ShortFallCURRFO = RetResponse.oRetObject
                Dim oMargin_ShortFallCURRFOData As New stMargin_ShortFallCURRFO
                ReDim oMargin_ShortFallCURRFOData.oMargin_ShortFallCURRFOData(99)

                oMargin_ShortFallCURRFOData.PktCount = Math.Ceiling((oMargin_ShortFallCURRFO.Rows.Count) / 100)
                Dim i, Pos As Integer
                For i = 0 To oMargin_ShortFallCURRFO.Rows.Count - 1
                    Pos = i Mod 100
                    oMargin_ShortFallCURRFOData.oMargin_ShortFallCURRFOData(Pos).BranchID = oMargin_ShortFallCURRFO.Rows(i)("BranchId").ToString.Trim
                    oMargin_ShortFallCURRFOData.oMargin_ShortFallCURRFOData(Pos).ClientCode = oMargin_ShortFallCURRFO.Rows(i)("ClientCode").ToString.Trim
                    oMargin_ShortFallCURRFOData.oMargin_ShortFallCURRFOData(Pos).ClientName = oMargin_ShortFallCURRFO.Rows(i)("ClientName").ToString.Trim
                    ' BranchName, RmName and ONOFFLINE may be missing from the result. When a
                    ' column is absent, its field is set to an empty string instead of being read.
                    If Not oMargin_ShortFallCURRFO.Columns.IndexOf("BranchName") = -1 Then
                        oMargin_ShortFallCURRFOData.oMargin_ShortFallCURRFOData(Pos).BranchName = oMargin_ShortFallCURRFO.Rows(i)("BranchName").ToString.Trim
                    Else
                        oMargin_ShortFallCURRFOData.oMargin_ShortFallCURRFOData(Pos).BranchName = ""
                    End If

                    If Not oMargin_ShortFallCURRFO.Columns.IndexOf("RmName") = -1 Then
                        oMargin_ShortFallCURRFOData.oMargin_ShortFallCURRFOData(Pos).RmName = oMargin_ShortFallCURRFO.Rows(i)("RmName").ToString.Trim
                    Else
                        oMargin_ShortFallCURRFOData.oMargin_ShortFallCURRFOData(Pos).RmName = ""
                    End If
                    If Not oMargin_ShortFallCURRFO.Columns.IndexOf("ONOFFLINE") = -1 Then
                        oMargin_ShortFallCURRFOData.oMargin_ShortFallCURRFOData(Pos).ONOFFLine = oMargin_ShortFallCURRFO.Rows(i)("ONOFFLINE").ToString.Trim
                    Else
                        oMargin_ShortFallCURRFOData.oMargin_ShortFallCURRFOData(Pos).ONOFFLine = ""
                    End If

                    ' Every numeric field, percentages included, is multiplied by 100. For
                    ' example, a SPANPER of 12.5 is sent as 1250.
                    oMargin_ShortFallCURRFOData.oMargin_ShortFallCURRFOData(Pos).LEDGER = oMargin_ShortFallCURRFO.Rows(i)("Ledger") * 100
                    oMargin_ShortFallCURRFOData.oMargin_ShortFallCURRFOData(Pos).DAYLEDGER = oMargin_ShortFallCURRFO.Rows(i)("DAYLEDGER") * 100
                    oMargin_ShortFallCURRFOData.oMargin_ShortFallCURRFOData(Pos).CONFIRMCOLLTRAL = oMargin_ShortFallCURRFO.Rows(i)("CONFIRMCOLLTRAL") * 100
                    oMargin_ShortFallCURRFOData.oMargin_ShortFallCURRFOData(Pos).CURRENCYTOTALMARGIN = oMargin_ShortFallCURRFO.Rows(i)("CURRENCYTOTALMARGIN") * 100
                    oMargin_ShortFallCURRFOData.oMargin_ShortFallCURRFOData(Pos).CURRENCYMTMLOSS = oMargin_ShortFallCURRFO.Rows(i)("CURRENCYMTMLOSS") * 100
                    oMargin_ShortFallCURRFOData.oMargin_ShortFallCURRFOData(Pos).FUTUREMARGIN = oMargin_ShortFallCURRFO.Rows(i)("FUTUREMARGIN") * 100
                    oMargin_ShortFallCURRFOData.oMargin_ShortFallCURRFOData(Pos).PREMIUMRECEIVED = oMargin_ShortFallCURRFO.Rows(i)("PREMIUMRECEIVED") * 100
                    oMargin_ShortFallCURRFOData.oMargin_ShortFallCURRFOData(Pos).PREMIUMPAID = oMargin_ShortFallCURRFO.Rows(i)("PREMIUMPAID") * 100
                    oMargin_ShortFallCURRFOData.oMargin_ShortFallCURRFOData(Pos).FUTUREMTMLOSS = oMargin_ShortFallCURRFO.Rows(i)("FUTUREMTMLOSS") * 100

                    oMargin_ShortFallCURRFOData.oMargin_ShortFallCURRFOData(Pos).OPTIONMTMLOSS = oMargin_ShortFallCURRFO.Rows(i)("OPTIONMTMLOSS") * 100

                    oMargin_ShortFallCURRFOData.oMargin_ShortFallCURRFOData(Pos).MARGINSHORTAGE = oMargin_ShortFallCURRFO.Rows(i)("MARGINSHORTAGE") * 100
                    oMargin_ShortFallCURRFOData.oMargin_ShortFallCURRFOData(Pos).DAYMARGINSHORTAGE = oMargin_ShortFallCURRFO.Rows(i)("DAYMARGINSHORTAGE") * 100

                    oMargin_ShortFallCURRFOData.oMargin_ShortFallCURRFOData(Pos).SPANPER = oMargin_ShortFallCURRFO.Rows(i)("SPANPER") * 100

                    oMargin_ShortFallCURRFOData.oMargin_ShortFallCURRFOData(Pos).MTMPER = oMargin_ShortFallCURRFO.Rows(i)("MTMPER") * 100


                    oMargin_ShortFallCURRFOData.oMargin_ShortFallCURRFOData(Pos).FOExposureMgn = oMargin_ShortFallCURRFO.Rows(i)("FOExposureMgn") * 100

                    oMargin_ShortFallCURRFOData.oMargin_ShortFallCURRFOData(Pos).MarginShrotfallMTMLoss = oMargin_ShortFallCURRFO.Rows(i)("MarginShrotfallMTMLoss") * 100

                    ' A packet is sent inside the loop only after 100 rows and only if more rows
                    ' remain. The remainder goes out after the loop.
                    If (i + 1) Mod 100 = 0 Then
                        If Not (i = oMargin_ShortFallCURRFO.Rows.Count - 1) Then
                            oMargin_ShortFallCURRFOData.PktCount -= 1
                            SendData2Clients(oMargin_ShortFallCURRFOData, MessageCodes.RES_xHE_Margin_ShortFallCURRFO, SocketID)
                            ReDim oMargin_ShortFallCURRFOData.oMargin_ShortFallCURRFOData(99)
                        End If
                    End If
                Next
                ' The closing packet is sent with zero so the receiver knows the sequence has
                ' ended. For an empty result, this is the only packet sent.
                oMargin_ShortFallCURRFOData.PktCount = 0
                SendData2Clients(oMargin_ShortFallCURRFOData, MessageCodes.RES_xHE_Margin_ShortFallCURRFO, SocketID)
            Else
                SendErrorMsg(SocketID, RetResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Failed to process MarginShortFallCurrFO Report", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends capital management figures in packets of 50 rows. The request is decoded as
    ''' stClientPosnRequestNew rather than ClientPosnRequest. Values are copied without scaling.
    ''' </summary>
    Public Sub ProcessCapitalManagementRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim oCommM2MRequest As New stClientPosnRequestNew
        Dim oCommM2MResponse As New FuncResponse
        oCommM2MResponse = Nothing
        Try
            oCommM2MRequest = Bytes2Struct(Bytes2Process, oCommM2MRequest.GetType)

            oCommM2MResponse = g_oBusLogic.GetCapitalManagement(oCommM2MRequest)
            If oCommM2MResponse.bStatus = True Then

                Dim oCommM2MResp As DataTable = New DataTable
                oCommM2MResp = oCommM2MResponse.oRetObject
                Dim oCommM2MSummResp As New stCommM2MSummaryResponse
                ' Slots 0 to 49 hold one packet.
                ReDim oCommM2MSummResp.M2MSUmmData(49)
                ' For example, 101 rows give Ceiling(2.02) = 3 packets: rows 0 to 49 with PktCount
                ' 2, rows 50 to 99 with PktCount 1, and row 100 alone with PktCount 0.
                oCommM2MSummResp.PktCount = Math.Ceiling((oCommM2MResp.Rows.Count) / 50)

                Dim i, Pos As Integer
                For i = 0 To oCommM2MResp.Rows.Count - 1
                    Pos = i Mod 50

                    ' The mapping between columns and fields exists only in the assignments below,
                    ' and the field names do not match the columns. For example, EffectiveCapital
                    ' goes into COLedBal and AvailableMarginPercent goes into OptBSPrem. Any
                    ' change must keep column order and field positions in step.
                    With oCommM2MSummResp.M2MSUmmData(Pos)
                        .COLedBal = oCommM2MResp.Rows(i)("EffectiveCapital")
                        .CommodityM2M = oCommM2MResp.Rows(i)("MinimumLiquidNetWorth")
                        .OptBuyPrem = oCommM2MResp.Rows(i)("NetBuyPremium")
                        .OptSellPrem = oCommM2MResp.Rows(i)("AmountAvailableforMargin")
                        .Collateral = oCommM2MResp.Rows(i)("Collateral")
                        .DayObligation = oCommM2MResp.Rows(i)("Ledger")
                        .OptM2M = oCommM2MResp.Rows(i)("ClientValue")
                        .InitSPANMgn = oCommM2MResp.Rows(i)("TurnOver")
                        .InitExpMgn = oCommM2MResp.Rows(i)("SpanLimit")
                        .InitTotMgn = oCommM2MResp.Rows(i)("Span")
                        .TodaysSPANMgn = oCommM2MResp.Rows(i)("SpanPercent")
                        .TodaysExpMgn = oCommM2MResp.Rows(i)("ExposureLimit")
                        .TodaysTotMgn = oCommM2MResp.Rows(i)("Exposure")
                        .IncDecMargin = oCommM2MResp.Rows(i)("ExposurePercent")
                        .IncDecExpMargin = oCommM2MResp.Rows(i)("TotalMargin")
                        .IncDecTotMargin = oCommM2MResp.Rows(i)("TotalMarginPercent")
                        .NetObligation = oCommM2MResp.Rows(i)("AvailableMargin")
                        .OptBSPrem = oCommM2MResp.Rows(i)("AvailableMarginPercent")
                    End With

                    ' This sends each full 50-row packet except one that ends on the last row.
                    ' That packet is left for the final send.
                    If (i + 1) Mod 50 = 0 Then
                        If Not (i = oCommM2MResp.Rows.Count - 1) Then
                            oCommM2MSummResp.PktCount -= 1
                            SendData2Clients(oCommM2MSummResp, MessageCodes.RES_xHE_CapitalManagement_Data, SocketID)
                            ReDim oCommM2MSummResp.M2MSUmmData(49)
                        End If
                    End If

                Next
                ' The final packet is marked with zero so the receiver knows it is the last.
                oCommM2MSummResp.PktCount = 0
                SendData2Clients(oCommM2MSummResp, MessageCodes.RES_xHE_CapitalManagement_Data, SocketID)
            Else
                SendErrorMsg(SocketID, oCommM2MResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' An exception anywhere above, including a DBNull column value, sends this fixed
            ' message under the request's code.
            SendErrorMsg(SocketID, "Unable to Process Capital Management Request", MsgCd)
        End Try
    End Sub

End Module
