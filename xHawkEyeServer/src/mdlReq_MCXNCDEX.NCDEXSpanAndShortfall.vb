' Answers client socket requests for NCDEX SPAN margin rates, NCDEX margin shortfall, a percentage
' value and an MCX commodity M2M summary. Each handler deserializes the request bytes, asks
' g_oBusLogic for a DataTable and sends the rows back on the same socket. Table replies are split
' into fixed-size packets of 200, 120 or 50 rows. Their PktCount counts down the packets still to
' come and is 0 on the last one. The latest-SPAN handler calls the file-display handler first, so
' the client receives the source file details before the rate rows. A failure from the business
' layer, or any exception, ends in SendErrorMsg with the request's own message code.
#Region " Imports "

Imports System.Math
Imports ClassLibrary.mdlStructure
Imports xHawkEyeDataLayer
Imports ClassLibrary.mdlCommon
Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeStructures.mdlStructNCDEX
Imports ClientServer.mdlCommon

#End Region

Partial Module mdlReq_MCXNCDEX

#Region " Latest NCDEx SPAN "

    ''' <summary>
    ''' Deserializes the request, sends the SPAN file details, then fetches the latest SPAN rows.
    ''' For the three codes tested below with a non-empty table, the whole DataTable goes out in one
    ''' SendDt2Client call under the incoming code. Every other case takes the packet path under
    ''' NCDEXLATESTSPAN.
    ''' </summary>
    Public Sub ProcessNCDEXLATESTSPANRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim ReqStru As ClientPosnRequest = New ClientPosnRequest()
            ReqStru = CType(Bytes2Struct(Bytes2Process, ReqStru.GetType), ClientPosnRequest)
            ' Runs before the data query and catches its own errors. A failure finding the file
            ' name therefore sends an error, but the rate rows are still fetched and sent.
            Call ProcessNCDEXSPANFileDisplay(ReqStru, SocketID, Msgcd)
            Dim xRes As FuncResponse = g_oBusLogic.GetNCDEXLATESTSPAN(ReqStru)
            If xRes.bStatus = True Then
                Dim oDT As New DataTable
                oDT = xRes.oRetObject

                ' Chooses the whole-table reply (1) over the packet reply (0). It stays 0 for an
                ' empty table, so an empty result sends a single empty packet with PktCount 0.
                Dim bRet As Integer = 0

                If Not IsNothing(oDT) AndAlso oDT.Rows.Count > 0 Then
                    ' Only these three codes ask for the DataTable form; any other code is
                    ' answered with fixed-size packets.
                    If Msgcd = MessageCodes.NCDEXLATESTSPAN_DT OrElse Msgcd = MessageCodes.SpecificNCDEX_FileIndex_Reviude Then
                        bRet = 1
                    ElseIf Msgcd = MessageCodes.NCDEX_FileIndex_Reviude Then
                        bRet = 1
                    End If
                End If

                If bRet = 1 Then
                    Call SendDt2Client(SocketID, oDT, Msgcd)
                Else

                    Dim oClientData As New stNCDEXLATESTSPANResponse
                    ' Fixed array of 200 slots; each row fills slot I Mod 200, so row 205 lands in
                    ' slot 5 of the second packet.
                    oClientData.stNCDEXLATESTSPAN = New stNCDEXLATESTSPANData(199) {}
                    ' Number of packets this reply needs, counted down as each full packet goes
                    ' out. For example, 450 rows give Ceiling(2.25) = 3, sent as 2, then 1, then
                    ' 0.
                    oClientData.PktCount = Math.Ceiling(oDT.Rows.Count / 200)
                    Dim iMarker As Integer
                    For I As Integer = 0 To oDT.Rows.Count - 1
                        ''Send Data In Packet of 200
                        iMarker = I Mod 200
                        With oClientData.stNCDEXLATESTSPAN(iMarker)
                            ' ScripName, Expiry, MarketMovement, LotSize, SPANMgnPerc and
                            ' SPANMgnByLot are read without a column check, so a table lacking one
                            ' of them throws into the catch. The other columns are optional and
                            ' leave their fields at the default when absent.
                            .ScripName = oDT.Rows(I)("ScripName").ToString
                            .Expiry = CUInt(oDT.Rows(I)("Expiry"))
                            ' Each numeric value is multiplied by 100 before sending, so a value
                            ' of 12.34 goes out as 1234 and the client must divide by 100.
                            .MarketMovment = CDbl(oDT.Rows(I)("MarketMovement")) * 100
                            If oDT.Columns.IndexOf("MktRate") <> -1 Then .MktRate = CDbl(oDT.Rows(I)("MktRate")) * 100
                            .LotSize = CDbl(oDT.Rows(I)("LotSize")) * 100
                            .SPANMgnPerc = CDbl(oDT.Rows(I)("SPANMgnPerc")) * 100
                            If oDT.Columns.IndexOf("TenderMgnPerc") <> -1 Then .TenderMgn = CDbl(oDT.Rows(I)("TenderMgnPerc")) * 100
                            If oDT.Columns.IndexOf("TotalMgnPerc") <> -1 Then .TotalMgnPerc = CDbl(oDT.Rows(I)("TotalMgnPerc")) * 100
                            If oDT.Columns.IndexOf("additionalLongMgn") <> -1 Then .AdditionalLongMgn = CDbl(oDT.Rows(I)("additionalLongMgn")) * 100
                            If oDT.Columns.IndexOf("additionaalShortMgn") <> -1 Then .AdditionalShortMgn = CDbl(oDT.Rows(I)("additionaalShortMgn")) * 100
                            If oDT.Columns.IndexOf("SpecialLongMgn") <> -1 Then .SpecialLongMgn = CDbl(oDT.Rows(I)("SpecialLongMgn")) * 100
                            If oDT.Columns.IndexOf("SpecialShortMgn") <> -1 Then .SpecialShortMgn = CDbl(oDT.Rows(I)("SpecialShortMgn")) * 100
                            .SPANMgnByLot = CDbl(oDT.Rows(I)("SPANMgnByLot")) * 100
                            If oDT.Columns.IndexOf("TenderMgnByLot") <> -1 Then .TenderMgnByLot = CDbl(oDT.Rows(I)("TenderMgnByLot")) * 100
                            If oDT.Columns.IndexOf("AdditionalLongMGNLot") <> -1 Then .AdditionalLongMgnByLot = CDbl(oDT.Rows(I)("AdditionalLongMGNLot")) * 100
                            If oDT.Columns.IndexOf("AdditionalShortMGNLot") <> -1 Then .AdditionalShortMgnByLot = CDbl(oDT.Rows(I)("AdditionalShortMGNLot")) * 100
                            If oDT.Columns.IndexOf("SpecialLongMGNLot") <> -1 Then .SpecialLongMgnByLot = CDbl(oDT.Rows(I)("SpecialLongMGNLot")) * 100
                            If oDT.Columns.IndexOf("SpecialShortMGNLot") <> -1 Then .SpecialShortMgnByLot = CDbl(oDT.Rows(I)("SpecialShortMGNLot")) * 100
                            If oDT.Columns.IndexOf("TotLongMgnPerLot") <> -1 Then .TotalLongMgnByLot = CDbl(oDT.Rows(I)("TotLongMgnPerLot")) * 100
                            If oDT.Columns.IndexOf("TotShortMgnPerLot") <> -1 Then .TotalShortMgnByLot = CDbl(oDT.Rows(I)("TotShortMgnPerLot")) * 100
                            If oDT.Columns.IndexOf("ELMMgnPerc") <> -1 Then .ExposureMgnPerc = CDbl(oDT.Rows(I)("ELMMgnPerc")) * 100
                            If oDT.Columns.IndexOf("DeliveryMgn") <> -1 Then .DeliveryMgn = CDbl(oDT.Rows(I)("DeliveryMgn")) * 100
                            If oDT.Columns.IndexOf("Change") <> -1 Then .Change = CDbl(oDT.Rows(I)("Change")) * 100
                            If oDT.Columns.IndexOf("ELM") <> -1 Then .ELM = CDbl(oDT.Rows(I)("ELM")) * 100
                            If oDT.Columns.IndexOf("AddPreExpMgn") <> -1 Then .AddPreExpMgn = CDbl(oDT.Rows(I)("AddPreExpMgn")) * 100
                            If oDT.Columns.IndexOf("SPANMgnPerLot") <> -1 Then .SPANMgnPerLot = CDbl(oDT.Rows(I)("SPANMgnPerLot")) * 100
                            If oDT.Columns.IndexOf("ELMMgnPerLot") <> -1 Then .ELMMgnPerLot = CDbl(oDT.Rows(I)("ELMMgnPerLot")) * 100
                            If oDT.Columns.IndexOf("AddPreExpMgLot") <> -1 Then .AddPreExpMgLot = CDbl(oDT.Rows(I)("AddPreExpMgLot")) * 100
                            ' A packet is flushed when its 200th slot is filled, unless that row
                            ' is the last one; in that case the packet waits for the final send
                            ' with PktCount 0. With exactly 400 rows, the first packet goes at I =
                            ' 199 with PktCount 1 and the second after the loop with 0.
                            If ((I + 1) Mod 200) = 0 Then
                                If I <> oDT.Rows.Count - 1 Then
                                    oClientData.PktCount = oClientData.PktCount - 1
                                    SendData2Clients(oClientData, MessageCodes.NCDEXLATESTSPAN, SocketID)
                                    ' A fresh array keeps slots the next packet never reaches
                                    ' empty instead of holding earlier rows. With 450 rows the
                                    ' last packet carries rows 400 to 449 in slots 0 to 49 and
                                    ' blank slots after them.
                                    oClientData.stNCDEXLATESTSPAN = New stNCDEXLATESTSPANData(199) {}
                                End If
                            End If
                        End With
                    Next
                    ' 0 marks the final packet for the client, whatever the countdown reached. It
                    ' is sent even when that packet is only partly filled.
                    oClientData.PktCount = 0
                    SendData2Clients(oClientData, MessageCodes.NCDEXLATESTSPAN, SocketID)
                End If

            Else
                ' A business-layer failure is reported with its own message under the incoming
                ' code, and no data packet is sent.
                SendErrorMsg(SocketID, xRes.Msg, Msgcd)
            End If

        Catch ex As Exception
            Call ErrorLog(ex)
            ' Packets already sent before the exception stay sent; the client then receives this
            ' error after them.
            SendErrorMsg(SocketID, "Unable to Process Latest NCDEX SPAN Request", Msgcd)
        End Try

    End Sub

    ''' <summary>
    ''' Sends one stUploadFileDetails carrying the request's Seg plus a file name and expiry, under
    ''' NCDEX_FileIndex_Reviude_Specific, with SendComplete 0.
    ''' </summary>
    Public Sub ProcessNCDEXSPANFileDisplay(ByVal ReqStru As xHawkEyeStructures.mdlStructures.ClientPosnRequest, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim xRes As FuncResponse = New FuncResponse()
        Try
            xRes = g_oBusLogic.GetNCDEXSPANFileName(ReqStru)
            If xRes.bStatus = True Then
                Dim oDT As New DataTable
                oDT = xRes.oRetObject
                Dim oFilName As New xHawkEyeStructures.mdlStructures.stUploadFileDetails
                oFilName.Seg = ReqStru.Seg
                ' Each row overwrites FileName and Expiry, so only the last row's values reach the
                ' client. With no rows both fields keep their defaults, and the message is still
                ' sent.
                For IntI As Integer = 0 To oDT.Rows.Count - 1
                    oFilName.FileName = oDT.Rows(IntI)("FName").ToString
                    oFilName.Expiry = D2N(oDT.Rows(IntI)("DataDt"))
                Next
                oFilName.SendComplete = 0
                SendData2Clients(oFilName, MessageCodes.NCDEX_FileIndex_Reviude_Specific, SocketID)
            Else
                SendErrorMsg(SocketID, xRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            Call ErrorLog(ex)
            ' Reuses xRes.Msg. That holds the business layer's text if the call returned before
            ' the exception, or the value of the freshly created FuncResponse if the call itself
            ' threw.
            SendErrorMsg(SocketID, xRes.Msg, MsgCd)
        End Try
    End Sub

#End Region

#Region " MarginShortFallData "

    ''' <summary>
    ''' Same flow as the SPAN packet path, but with 120-row packets under MarginShortFallData and no
    ''' whole-table option. An empty result still sends one packet with PktCount 0.
    ''' </summary>
    Public Sub ProcessNCDEXMarginShortfallRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim ReqStru As ClientPositionDataRequest = New ClientPositionDataRequest()
            ReqStru = CType(Bytes2Struct(Bytes2Process, ReqStru.GetType), ClientPositionDataRequest)
            Dim xRes As FuncResponse = g_oBusLogic.GetNCDEXMarginShortfallData(ReqStru)
            If xRes.bStatus = True Then
                Dim oDT As New DataTable
                oDT = xRes.oRetObject

                Dim oClientData As New MarginShortFallResponse
                oClientData.Data = New MarginShortFall_Data(119) {}
                oClientData.PktCount = Math.Ceiling(oDT.Rows.Count / 120)
                Dim iMarker As Integer
                For IntI As Integer = 0 To oDT.Rows.Count - 1
                    ''Send Data In Packet of 120
                    iMarker = IntI Mod 120
                    With oClientData.Data(iMarker)
                        .ClientCode = oDT.Rows(IntI)("ClientCode").ToString
                        ' Only this field is converted explicitly with CLng, which rounds the
                        ' scaled value to a whole number with ties going to even. The other fields
                        ' receive the scaled Double directly.
                        .SPANMgn = CLng(CDbl(oDT.Rows(IntI)("SpanMgn")) * 100)
                        .OptBuyPrem = CDbl(oDT.Rows(IntI)("OptBuyPrem")) * 100
                        .TotalSpanMgn = CDbl(oDT.Rows(IntI)("TotalSpanMgn")) * 100
                        .ExposureMgn = CDbl(oDT.Rows(IntI)("ExposureMgn")) * 100
                        .SPANRecd = CDbl(oDT.Rows(IntI)("SPANRecd")) * 100
                        .SPANShortFall = CDbl(oDT.Rows(IntI)("SPANShortFall")) * 100
                        ' Datadt is copied as the raw cell object with no conversion. Every column
                        ' here is required, so a missing column or a DBNull in a converted column
                        ' throws into the catch.
                        .Datadt = oDT.Rows(IntI)("Datadt")
                        .TotalSPAN = CDbl(oDT.Rows(IntI)("TotalSPAN")) * 100
                        ' With 240 rows, the packet filled at IntI = 119 goes out with PktCount 1.
                        ' The one filled at IntI = 239 is held back because that is the last row,
                        ' and it is sent after the loop with 0.
                        If ((IntI + 1) Mod 120) = 0 Then
                            If IntI <> oDT.Rows.Count - 1 Then
                                oClientData.PktCount = oClientData.PktCount - 1
                                SendData2Clients(oClientData, MessageCodes.MarginShortFallData, SocketID)
                                oClientData.Data = New MarginShortFall_Data(119) {}
                            End If
                        End If
                    End With
                Next
                oClientData.PktCount = 0
                SendData2Clients(oClientData, MessageCodes.MarginShortFallData, SocketID)
            Else
                SendErrorMsg(SocketID, xRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            Call ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process NCDEX Margin ShortFall Request", Msgcd)
        End Try
    End Sub

#End Region

#Region "Send Percentage"

    ''' <summary>
    ''' Sends the first row's FType value to the client as FileName under NSEFOPercentage. If the
    ''' table is empty or Nothing, nothing is sent at all, not even an error.
    ''' </summary>
    Public Sub SendPercentage(ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim xRes As FuncResponse = New FuncResponse()
        Try
            Dim oFileDet As New xHawkEyeStructures.mdlStructures.stUploadFileDetails
            xRes = g_oBusLogic.GetPercentage()
            If xRes.bStatus = True Then
                Dim oDt As New DataTable
                oDt = xRes.oRetObject
                Dim oData As New xHawkEyeStructures.mdlStructures.stUploadFileDetails
                If IsNothing(oDt) = False AndAlso oDt.Rows.Count >= 1 Then
                    oData.FileName = oDt.Rows(0)("FType").ToString
                    oData.SendComplete = 0
                    SendData2Clients(oData, MessageCodes.NSEFOPercentage, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, xRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            Call ErrorLog(ex)
            SendErrorMsg(SocketID, xRes.Msg, MsgCd)
        End Try
    End Sub

#End Region

#Region "Commodity M2M Summary"

    ''' <summary>
    ''' Deserializes a stClientPosnRequestNew rather than the request types above. It sends the M2M
    ''' summary in 50-row packets under CommM2MSummary, using the same PktCount countdown that ends
    ''' at 0.
    ''' </summary>
    Public Sub ProcessCommMCXM2MSummary(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim xRes As FuncResponse = New FuncResponse()
        Try
            Dim ReqStruM2MSUmm As New xHawkEyeStructures.mdlStructures.stClientPosnRequestNew
            ReqStruM2MSUmm = CType(Bytes2Struct(Bytes2Process, ReqStruM2MSUmm.GetType), xHawkEyeStructures.mdlStructures.stClientPosnRequestNew)
            xRes = g_oBusLogic.GetCommMCXM2MSummary(ReqStruM2MSUmm)
            If xRes.bStatus = True Then
                Dim oDt As New DataTable
                oDt = DirectCast(xRes.oRetObject, DataTable)
                Dim oClientData As New xHawkEyeStructures.mdlStructures.stCommM2MSummaryResponse
                oClientData.M2MSUmmData = New xHawkEyeStructures.mdlStructures.stCommM2MSummary(49) {}
                oClientData.PktCount = Math.Ceiling(oDt.Rows.Count / 50)
                Dim Marker As Integer
                For I As Integer = 0 To oDt.Rows.Count - 1
                    'Send Data In Packet Of 50
                    Marker = I Mod 50
                    With oClientData.M2MSUmmData(Marker)
                        .ClientCode = oDt.Rows(I)("ClientCode").ToString()

                        If Not oDt.Columns.IndexOf("BranchName") = -1 Then .BranchName = oDt.Rows(I)("BranchName").ToString()
                        If Not oDt.Columns.IndexOf("ClientName") = -1 Then .ClientName = oDt.Rows(I)("ClientName").ToString()
                        If Not oDt.Columns.IndexOf("CustCode") = -1 Then .CustCode = oDt.Rows(I)("CustCode").ToString()

                        ' Values here are converted with CSng and sent unscaled, unlike the NCDEX
                        ' handlers that multiply by 100; only CoverPerc uses CDbl.
                        .COLedBal = CSng(oDt.Rows(I)("LedBal"))
                        .InitSPANMgn = CSng(oDt.Rows(I)("InitSPANMgn"))
                        .InitExpMgn = CSng(oDt.Rows(I)("InitExpMgn"))
                        .InitTotMgn = CSng(oDt.Rows(I)("InitTotMgn"))
                        .CommodityM2M = CSng(oDt.Rows(I)("CommodityMTM"))
                        If Not oDt.Columns.IndexOf("OptBuyPrem") = -1 Then .OptBuyPrem = CSng(oDt.Rows(I)("OptBuyPrem"))
                        If Not oDt.Columns.IndexOf("OptSellPrem") = -1 Then .OptSellPrem = CSng(oDt.Rows(I)("OptSellPrem"))
                        If Not oDt.Columns.IndexOf("OptBSPrem") = -1 Then .OptBSPrem = CSng(oDt.Rows(I)("OptBSPrem"))
                        .DayObligation = CSng(oDt.Rows(I)("DayObligation"))
                        .TodaysSPANMgn = CSng(oDt.Rows(I)("TodaysSPANMgn"))
                        .TodaysExpMgn = CSng(oDt.Rows(I)("TodaysExpMgn"))
                        .TodaysTotMgn = CSng(oDt.Rows(I)("TodaysTotMgn"))
                        .IncDecMargin = CSng(oDt.Rows(I)("IncDecSPANMgn"))
                        .IncDecExpMargin = CSng(oDt.Rows(I)("IncDecExpMargin"))
                        .IncDecTotMargin = CSng(oDt.Rows(I)("IncDecTotMargin"))
                        .NetObligation = CSng(oDt.Rows(I)("NetObligation"))
                        ' Replaces the ClientName set above only when the cell text is not empty,
                        ' so an empty cell keeps the earlier value.
                        If Not oDt.Columns.IndexOf("ClientName") = -1 AndAlso oDt.Rows(I)("ClientName").ToString() <> "" Then .ClientName = CStr(oDt.Rows(I)("ClientName"))
                        ' BranchCode is the only optional field set explicitly when its column is
                        ' missing. Other missing optional columns keep the default of the newly
                        ' allocated slot.
                        If Not oDt.Columns.IndexOf("BranchCode") = -1 Then .BranchCode = CStr(oDt.Rows(I)("BranchCode")) Else .BranchCode = ""
                        ' The CTTChrgs column feeds the CTCChrgs field.
                        If Not oDt.Columns.IndexOf("CTTChrgs") = -1 Then .CTCChrgs = CSng(oDt.Rows(I)("CTTChrgs"))
                        If Not oDt.Columns.IndexOf("TransactionChrgs") = -1 Then .TrnsctnChrgs = CSng(oDt.Rows(I)("TransactionChrgs"))
                        If Not oDt.Columns.IndexOf("FamilyCode") = -1 Then .FamilyCode = CStr(oDt.Rows(I)("FamilyCode"))
                        If Not oDt.Columns.IndexOf("ChequeAmount") = -1 Then .ChqAmt = CSng(oDt.Rows(I)("ChequeAmount"))
                        If Not oDt.Columns.IndexOf("CoverPerc") = -1 Then .CoverPerc = CDbl(oDt.Rows(I)("CoverPerc"))
                        ' Same flush rule with 50-row packets. For example, 120 rows give PktCount
                        ' 3: packets go out at I = 49 and I = 99 with 2 and 1, and the last 20
                        ' rows after the loop with 0.
                        If ((I + 1) Mod 50) = 0 Then
                            If I <> oDt.Rows.Count - 1 Then
                                oClientData.PktCount = oClientData.PktCount - 1
                                SendData2Clients(oClientData, MessageCodes.CommM2MSummary, SocketID)
                                oClientData.M2MSUmmData = New xHawkEyeStructures.mdlStructures.stCommM2MSummary(49) {}
                            End If
                        End If
                    End With
                Next
                oClientData.PktCount = 0
                SendData2Clients(oClientData, MessageCodes.CommM2MSummary, SocketID)
            Else
                SendErrorMsg(SocketID, xRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            Call ErrorLog(ex)
            ' Any failed conversion, such as CSng or CStr on a null cell, aborts the rest of the
            ' reply and sends this message after any packets already sent.
            SendErrorMsg(SocketID, "Unable to Process MCX Commodity Summary Request", MsgCd)
        End Try
    End Sub

#End Region

End Module
