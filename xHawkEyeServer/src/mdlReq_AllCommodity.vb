' Serves the combined-commodity and Ipsta request codes. ProcessBytesResAllCommodity routes each
' incoming message by its code to one of the handlers below. Each handler decodes the raw bytes
' into a request structure with Bytes2Struct and asks the shared business-logic object
' mdlCommon.g_oBusLogic for the data. It then streams the resulting rows back to the same socket
' as fixed-size packets through SendData2Clients. Pktcount in each packet counts down so the
' client can tell how many are still coming, and the last packet sent carries 0. Failures are
' reported to the socket with SendErrorMsg under the request's own code.
Imports ClassLibrary
Imports ClientServer
Imports xHawkEyeStructures
Imports xHawkEyeStructures.mdlStructMCX
Imports xHawkEyeStructures.clsBoodt
Imports ClassLibrary.mdlStructure

Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeStructures.PointerStruc

Module mdlReq_AllCommodity

    ''' <summary>
    ''' Returns False only when no case matches the code. If a handler throws, the exception is
    ''' logged here and the result stays True, because bSuccess is set to False only in Case Else.
    ''' </summary>
    Public Function ProcessBytesResAllCommodity(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes) As Boolean
        Dim bSuccess As Boolean = True

        Try


            ' The string passed with each call is a segment tag that the handler checks before
            ' sending. The All-commodity summary sends only for "AllC", and the Ipsta handlers
            ' send only for "Ipsta".
            Select Case MsgCd

                Case MessageCodes.All_CommoditySummary 'Combined MCX NCDEX 'xAll
                    ProcessAllCommoditySummaryRequest(BytesRes, SocketID, "AllC", MsgCd)

                Case MessageCodes.MCXCR_NCDEXDR_Summary 'MCX NCDEX Combined 'xAll
                    ProcessCombinedClientPositionRequest(BytesRes, SocketID, "MNX", MsgCd)

                Case MessageCodes.ALLCommodity_Risk_Report 'GetRisk Management Report 'xAll
                    ProcessAllCommodityRiskReport(BytesRes, SocketID, MsgCd)

                Case MessageCodes.Ipsta_CL_Posn_3IN1
                    ProcessIpstaClientPositionDataRequest(BytesRes, SocketID, "Ipsta", MsgCd)

                Case MessageCodes.Ipsta_CL_Posn_BOD_3IN1
                    ProcessIpstaALLClPosnBODPosnReq(BytesRes, SocketID, "Ipsta", MsgCd)
                Case MessageCodes.Ipsta_Summary_3IN1
                    ProcessIpstaSummaryRequest(BytesRes, SocketID, "Ipsta", MsgCd)
                Case Else
                    bSuccess = False
            End Select

        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return bSuccess
    End Function

#Region "Request_MessageCodes_CombinedSegment.vb"

    ''' <summary>
    ''' MessageFormat is 
    ''' Client_Code found set send information 
    ''' </summary>
    ''' <param name="Bytes2Process"></param>
    ''' <remarks></remarks>
    Public Sub ProcessAllCommoditySummaryRequest(ByVal Bytes2Process() As Byte, _
                                      ByVal SocketID As Integer, ByVal sSegType As String, ByVal MsgCd As MessageCodes)
        Dim ExRes As FuncResponse = Nothing
        ExRes = New FuncResponse()
        Dim oPktReq As ClientPosnRequest
        Try
            ' The variable's type is read only to tell Bytes2Struct which layout to decode the
            ' bytes into.
            oPktReq = CType(Bytes2Struct(Bytes2Process, oPktReq.GetType()), ClientPosnRequest)

            ' On success oRetObject holds the summary DataTable. On failure bStatus is False and
            ' Msg is relayed to the client as an error.
            ExRes = mdlCommon.g_oBusLogic.GetAllCommoditySummary(oPktReq)

            Dim dtResponse As DataTable = New DataTable()

            If ExRes.bStatus Then
                Dim dtSummary As DataTable = New DataTable()
                dtSummary = ExRes.oRetObject

                Dim stSummResponse As stElmeVexCombinedSummaryResponse
                stSummResponse = New stElmeVexCombinedSummaryResponse()
                ' One packet holds 80 rows, indices 0 to 79.
                ReDim stSummResponse.stCombinedSummData(79)

                ' Pktcount starts as the number of packets, rounded up. For 170 rows it is 3; the
                ' full packets go out with 2 and 1, and the final packet of 10 rows goes out with
                ' 0. An empty table gives 0, and one empty packet is still sent.
                stSummResponse.Pktcount = Math.Ceiling(dtSummary.Rows.Count / 80)

                For iCount As Integer = 0 To dtSummary.Rows.Count - 1
                    ' The slot within the current packet. Row 85, for example, lands in slot 5 of
                    ' the second packet.
                    Dim iDataRow As Integer = iCount Mod 80

                    With stSummResponse.stCombinedSummData(iDataRow)
                        .BranchID = dtSummary.Rows(iCount)("BranchId").ToString()
                        .ClientCode = dtSummary.Rows(iCount)("ClientCode").ToString()
                        .ClientName = dtSummary.Rows(iCount)("ClientName").ToString()
                        ' Money and ratio columns are scaled by 100 before packing. A value of
                        ' 12.34 is sent as 1234. A DBNull or non-numeric cell makes CDbl throw,
                        ' which ends the stream through the Catch.
                        .MCXDrCr = (CDbl(dtSummary.Rows(iCount)("MCXDrCr")) * 100)
                        .NCDEXDrCr = CDbl(dtSummary.Rows(iCount)("NCDEXDrCr")) * 100
                        .ACEDrCr = CDbl(dtSummary.Rows(iCount)("ACEDrCr")) * 100
                        .FinalDrCr = CDbl(dtSummary.Rows(iCount)("FinalDrCr")) * 100
                        .UncLear = CDbl(dtSummary.Rows(iCount)("UncLear")) * 100
                        .Collateral = CDbl(dtSummary.Rows(iCount)("Collateral")) * 100
                        .OverallDrCr = CDbl(dtSummary.Rows(iCount)("OverallDrCr")) * 100
                        .SPANReq = CDbl(dtSummary.Rows(iCount)("SPANReq")) * 100
                        .ExposureReq = CDbl(dtSummary.Rows(iCount)("ExposureReq")) * 100
                        .TotalMgnReq = CDbl(dtSummary.Rows(iCount)("TotalMgnReq")) * 100
                        .ExpNoOfTimes = CDbl(dtSummary.Rows(iCount)("ExpNoOfTimes")) * 100
                        .M2M = CDbl(dtSummary.Rows(iCount)("M2M")) * 100
                        .M2MPerC = CDbl(dtSummary.Rows(iCount)("M2MPerC")) * 100
                        ' These columns are optional in the business result. When one is missing,
                        ' the field keeps the default value the array was created with.
                        If dtSummary.Columns.IndexOf("MarginPerc") <> -1 Then
                            .MarginPerC = CDbl(dtSummary.Rows(iCount)("MarginPerc")) * 100
                        End If


                        If dtSummary.Columns.IndexOf("SHORTAGE") <> -1 Then
                            .ShortMargin = CDbl(dtSummary.Rows(iCount)("SHORTAGE")) * 100
                        End If
                        If dtSummary.Columns.IndexOf("ADDMGN") <> -1 Then
                            .ADDMGN = CDbl(dtSummary.Rows(iCount)("ADDMGN")) * 100
                        End If
                        If dtSummary.Columns.IndexOf("TenderMGN") <> -1 Then
                            .TenderMGN = CDbl(dtSummary.Rows(iCount)("TenderMGN")) * 100
                        End If
                        If dtSummary.Columns.IndexOf("SpecialMGN") <> -1 Then
                            .SpecialMGN = CDbl(dtSummary.Rows(iCount)("SpecialMGN")) * 100
                        End If
                        ' Remarks is read unconditionally, so the result table must contain this
                        ' column.
                        .Remarks = dtSummary.Rows(iCount)("Remarks").ToString()

                    End With
                    ' A packet is full after every 80th row. It is sent here only if more rows
                    ' follow; a full packet that ends the table is left for the final send so that
                    ' it goes out with Pktcount 0.
                    If (iCount + 1) Mod 80 = 0 Then
                        If iCount <> dtSummary.Rows.Count - 1 Then
                            stSummResponse.Pktcount = stSummResponse.Pktcount - 1

                            If sSegType.Trim = "AllC" Then
                                SendData2Clients(stSummResponse, MessageCodes.All_CommoditySummary, SocketID)

                            End If
                            ' A fresh array replaces the sent one, so slots beyond the next
                            ' packet's rows hold defaults instead of rows from the previous
                            ' packet.
                            ReDim stSummResponse.stCombinedSummData(79) 'Added on 24/11/2008
                        End If
                    End If
                Next

                ' The last packet, full or partial, always goes out with Pktcount 0. The client
                ' can use that value to detect the end of the stream.
                stSummResponse.Pktcount = 0

                If sSegType.Trim = "AllC" Then
                    SendData2Clients(stSummResponse, MessageCodes.All_CommoditySummary, SocketID)

                End If
            Else
                SendErrorMsg(SocketID, ExRes.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            ' If the failure happens mid-loop, packets already sent stay sent, and the client
            ' receives this error after them.
            SendErrorMsg(SocketID, "Unable to Process Combined Commodity Summary Request", MsgCd)

        End Try

    End Sub

    Public Sub ProcessAllCommodityRiskReport(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim ExRes As FuncResponse = Nothing
        ExRes = New FuncResponse()

        Dim oPktReq As stClientPosnRequestNew
        Try
            ' The risk report is decoded into stClientPosnRequestNew, not the ClientPosnRequest
            ' used by the other handlers.
            oPktReq = CType(Bytes2Struct(Bytes2Process, oPktReq.GetType()), stClientPosnRequestNew)

            ExRes = mdlCommon.g_oBusLogic.GetAllCommodityRiskReport(oPktReq)

            If ExRes.bStatus Then
                Dim dtXMis As DataTable = New DataTable()
                dtXMis = ExRes.oRetObject

                Dim stxmis As stXM2MResponse
                stxmis = New stXM2MResponse()
                ' Risk packets hold 50 rows, indices 0 to 49.
                ReDim stxmis.XM2MData(49)

                ' Same countdown as the summary packets. For 120 rows it starts at 3, full packets
                ' go out with 2 and 1, and the final 20 rows go out with 0.
                stxmis.Pktcount = Math.Ceiling(dtXMis.Rows.Count / 50)

                For iCount As Integer = 0 To dtXMis.Rows.Count - 1
                    Dim iDataRow As Integer = iCount Mod 50

                    With stxmis.XM2MData(iDataRow)
                        .ZoneCode = dtXMis.Rows(iCount)("ZoneCode").ToString()
                        .BranchID = dtXMis.Rows(iCount)("BranchID").ToString()
                        .BranchName = dtXMis.Rows(iCount)("BranchName").ToString()
                        .ClientCode = dtXMis.Rows(iCount)("ClientCode").ToString()
                        .ClientName = dtXMis.Rows(iCount)("ClientName").ToString()
                        ' Columns are mapped onto fields whose names differ from the column names.
                        ' For example, MCXMargin goes to FNOMargin, NCDEXMargin to PrevFNOMgn,
                        ' TotalMargin to ShortMargin, MCXMTM to CMTM, NCDEXMTM to FMTM, and
                        ' LedgerAfterMTM to RealTimeLedBal. Each value is scaled by 100.
                        .LedBal = CDbl(dtXMis.Rows(iCount)("LedgerWOSPNMGN")) * 100
                        .UnclearCheques = CDbl(dtXMis.Rows(iCount)("UnclearCheques")) * 100
                        .FNOMargin = CDbl(dtXMis.Rows(iCount)("MCXMargin")) * 100
                        .PrevFNOMgn = CDbl(dtXMis.Rows(iCount)("NCDEXMargin")) * 100
                        .ACEMgn = CDbl(dtXMis.Rows(iCount)("ACEMargin")) * 100
                        .ShortMargin = CDbl(dtXMis.Rows(iCount)("TotalMargin")) * 100
                        .CMTM = CDbl(dtXMis.Rows(iCount)("MCXMTM")) * 100
                        .FMTM = CDbl(dtXMis.Rows(iCount)("NCDEXMTM")) * 100
                        .ACEM2M = CDbl(dtXMis.Rows(iCount)("ACEMTM")) * 100
                        .TotalM2M = CDbl(dtXMis.Rows(iCount)("TotalMTM")) * 100
                        .RealTimeLedBal = CDbl(dtXMis.Rows(iCount)("LedgerAfterMTM")) * 100
                        .CoverPerc = CDbl(dtXMis.Rows(iCount)("MTMPerc")) * 100
                        .Perc2 = CDbl(dtXMis.Rows(iCount)("MarginPerc")) * 100
                        ' MgnShortfall and Collateral are filled only when the result table has
                        ' those columns.
                        If dtXMis.Columns.IndexOf("MgnShortfall") <> -1 Then
                            .TotalShortMgn = CDbl(dtXMis.Rows(iCount)("MgnShortfall")) * 100
                        End If
                        If dtXMis.Columns.IndexOf("Collateral") <> -1 Then
                            .Collateral = CDbl(dtXMis.Rows(iCount)("Collateral")) * 100
                        End If

                    End With

                    ' Every 50th row completes a packet, which is sent only if rows remain.
                    ' Otherwise it waits for the final send below.
                    If (iCount + 1) Mod 50 = 0 Then
                        If iCount <> dtXMis.Rows.Count - 1 Then
                            stxmis.Pktcount = stxmis.Pktcount - 1
                            SendData2Clients(stxmis, MessageCodes.ALLCommodity_Risk_Report, SocketID)
                            ReDim stxmis.XM2MData(49) 'Added on 24/11/2008
                        End If
                    End If
                Next

                ' The final packet is sent even when the table is empty, in which case it holds
                ' only defaults.
                stxmis.Pktcount = 0
                SendData2Clients(stxmis, MessageCodes.ALLCommodity_Risk_Report, SocketID)

            Else
                SendErrorMsg(SocketID, ExRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process All Commodity Risk Report Request", Msgcd)
        End Try
    End Sub

#End Region

#Region "Request_MessageCodes_IPSTA_Segment.vb" '19255,19256,19257 

    ''' <summary>
    ''' Fetching the record for the requested Client_Code and setting the values
    ''' </summary>
    ''' <param name="Bytes2Process"></param>
    Public Sub ProcessIpstaClientPositionDataRequest(ByVal Bytes2Process() As Byte, _
                                        ByVal SocketID As Integer, ByVal segment As String, ByVal Msgcd As MessageCodes)
        Dim ExRes As FuncResponse = Nothing
        ExRes = New FuncResponse()

        Dim oPktReq As ClientPosnRequest
        Try
            ' The segment tag is written into the request before the business call, so the
            ' business layer receives "Ipsta" together with the decoded client fields.
            oPktReq = CType(ClientServer.Bytes2Struct(Bytes2Process, oPktReq.GetType()), ClientPosnRequest)
            oPktReq.Segment = segment.Trim
            ' The result is a stClientDetails carrying the position rows in dtClientData and a
            ' single LedgerBal.
            ExRes = mdlCommon.g_oBusLogic.GetCommodityClPosnBod(oPktReq)

            If ExRes.bStatus Then
                Dim stCltDetails As stClientDetails = ExRes.oRetObject

                Dim bIsPartialData As Boolean = False
                Dim PosnResponse As stMCXClientPosnResponse

                ' Position packets hold 100 rows. iPacketCount is decremented before every send,
                ' including the trailing partial one, so the last packet carries 0. For 250 rows
                ' the sends carry 2, 1 and 0.
                Dim iPacketCount As Integer = Math.Ceiling(stCltDetails.dtClientData.Rows.Count / 100)


                PosnResponse.Pktcount = iPacketCount
                ReDim PosnResponse.stMCXBaseData(99)
                ' LedgerBal is set once. Only the row array is replaced between packets, so every
                ' packet repeats the same ledger balance.
                PosnResponse.LedgerBal = stCltDetails.LedgerBal

                Dim dtClientData As DataTable = stCltDetails.dtClientData
                Dim iRecordCount As Integer = 0
                For iCount As Integer = 0 To dtClientData.Rows.Count - 1

                    ' iRecordCount is the next free slot. At 99, the current row fills the last
                    ' slot and the packet is sent at once, unlike the summary handlers, which hold
                    ' back a full final packet. With exactly 200 rows, the second full packet is
                    ' sent here with 0 and nothing follows.
                    If iRecordCount = 99 Then
                        bIsPartialData = False

                        iPacketCount -= 1
                        PosnResponse.Pktcount = iPacketCount

                        ' ConvertDtSttoStruMCX is given the row and its slot index. It is called
                        ' before the send so that the 100th row is part of this packet.
                        ConvertDtSttoStruMCX(PosnResponse, dtClientData.Rows(iCount), iRecordCount, False)

                        If segment = "Ipsta" Then
                            SendData2Clients(PosnResponse, MessageCodes.Ipsta_CL_Posn_3IN1, SocketID)

                        End If
                        ' The array is replaced after sending so that the next packet does not
                        ' carry over rows from this one.
                        ReDim PosnResponse.stMCXBaseData(99) 'Added on 24/11/2008

                        iRecordCount = 0
                    Else
                        ' bIsPartialData marks that rows are waiting in an unsent packet. It
                        ' resets to False whenever a full packet has just gone out.
                        bIsPartialData = True
                        ConvertDtSttoStruMCX(PosnResponse, dtClientData.Rows(iCount), iRecordCount, False)
                        iRecordCount += 1
                    End If

                Next

                ' Only leftover rows trigger this send. An empty table therefore produces no
                ' packet at all, unlike the summary replies.
                If bIsPartialData Then
                    iPacketCount -= 1
                    PosnResponse.Pktcount = iPacketCount
                    If segment = "Ipsta" Then
                        SendData2Clients(PosnResponse, MessageCodes.Ipsta_CL_Posn_3IN1, SocketID)
                    End If

                End If

            Else
                SendErrorMsg(SocketID, ExRes.Msg, Msgcd)
            End If
        Catch ex As Exception

            ErrorLog(ex)
            Dim sMessage As String = ""
            ' Only the "Ipsta" tag is named in the message. Any other tag leaves a double space in
            ' the text.
            If segment = "Ipsta" Then
                sMessage = "Ipsta"
            End If
            SendErrorMsg(SocketID, "Unable to Process " + sMessage + " All Client Position With BOD Request", Msgcd)
        End Try

    End Sub


    ''' <summary>
    ''' Starting of ALLCL BODPosn Request
    ''' Fetching the record for the requested Client_Code and setting the values
    ''' </summary>
    ''' <param name="Bytes2Process"></param>
    Public Sub ProcessIpstaALLClPosnBODPosnReq(ByVal Bytes2Process() As Byte, _
                                    ByVal SocketID As Integer, ByVal segment As String, ByVal msgcd As MessageCodes)

        Dim ExRes As FuncResponse = Nothing
        ExRes = New FuncResponse()
        Dim oPktReq As ClientPosnRequest
        Try
            oPktReq = CType(ClientServer.Bytes2Struct(Bytes2Process, oPktReq.GetType()), ClientPosnRequest)
            oPktReq.Segment = segment.Trim
            ' Uses the same business call, packing and countdown as
            ' ProcessIpstaClientPositionDataRequest. The two differ only in the message code put
            ' on the packets.
            ExRes = mdlCommon.g_oBusLogic.GetCommodityClPosnBod(oPktReq)

            If ExRes.bStatus Then
                Dim stCltDetails As stClientDetails = ExRes.oRetObject

                Dim bIsPartialData As Boolean = False
                Dim PosnResponse As stMCXClientPosnResponse

                Dim iPacketCount As Integer = Math.Ceiling(stCltDetails.dtClientData.Rows.Count / 100)


                PosnResponse.Pktcount = iPacketCount
                ReDim PosnResponse.stMCXBaseData(99)
                PosnResponse.LedgerBal = stCltDetails.LedgerBal

                Dim dtClientData As DataTable = stCltDetails.dtClientData
                Dim iRecordCount As Integer = 0
                For iCount As Integer = 0 To dtClientData.Rows.Count - 1

                    ' A packet is sent when slot 99 is filled, in the same way as the position
                    ' handler above.
                    If iRecordCount = 99 Then
                        bIsPartialData = False

                        iPacketCount -= 1
                        PosnResponse.Pktcount = iPacketCount

                        ConvertDtSttoStruMCX(PosnResponse, dtClientData.Rows(iCount), iRecordCount, False)
                        If segment = "Ipsta" Then
                            SendData2Clients(PosnResponse, MessageCodes.Ipsta_CL_Posn_BOD_3IN1, SocketID)
                        End If
                        ReDim PosnResponse.stMCXBaseData(99) 'Added on 24/11/2008

                        iRecordCount = 0
                    Else
                        bIsPartialData = True
                        ConvertDtSttoStruMCX(PosnResponse, dtClientData.Rows(iCount), iRecordCount, False)
                        iRecordCount += 1
                    End If

                Next

                ' Sends the trailing partial packet, if any, with the countdown already reduced to
                ' 0.
                If bIsPartialData Then
                    iPacketCount -= 1
                    PosnResponse.Pktcount = iPacketCount
                    If segment = "Ipsta" Then
                        SendData2Clients(PosnResponse, MessageCodes.Ipsta_CL_Posn_BOD_3IN1, SocketID)
                    End If
                End If

            Else
                SendErrorMsg(SocketID, ExRes.Msg, msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Dim sMessage As String = ""
            If segment = "Ipsta" Then
                sMessage = "Ipsta"
            End If
            SendErrorMsg(SocketID, "Unable to Process " + sMessage + " All Client Position With BOD Request", msgcd)
        End Try
        '' Code End for ALLCL BODPosn Request
    End Sub


    ''' <summary>
    ''' Setting the values in the Structure and sending the values to the client
    ''' </summary>
    ''' <param name="Bytes2Process"></param>
    ''' <param name="SocketID"></param>
    Public Sub ProcessIpstaSummaryRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, _
                                    ByVal MsgCd As MessageCodes)
        Dim ExRes As FuncResponse = Nothing
        ExRes = New FuncResponse()

        Dim oPktReq As ClientPosnRequest

        Try
            oPktReq = CType(Bytes2Struct(Bytes2Process, oPktReq.GetType()), ClientPosnRequest)


            ' The tag is set on the request so that GetCommoditySummary receives the segment along
            ' with the client fields.
            oPktReq.Segment = segment.Trim
            ExRes = mdlCommon.g_oBusLogic.GetCommoditySummary(oPktReq)
            Dim dtResponse As DataTable = New DataTable()
            If ExRes.bStatus Then

                Dim dtSummary As DataTable = New DataTable()
                dtSummary = ExRes.oRetObject
                Dim stSummResponse As stClSummaryDataResponse
                stSummResponse = New stClSummaryDataResponse()
                ' Summary packets hold 60 rows, indices 0 to 59.
                ReDim stSummResponse.stSummData(59)

                ' For 130 rows PktCount starts at 3, full packets go out with 2 and 1, and the
                ' last 10 rows go out with 0.
                stSummResponse.PktCount = Math.Ceiling(dtSummary.Rows.Count / 60)

                For iCount As Integer = 0 To dtSummary.Rows.Count - 1
                    Dim iDataRow As Integer = iCount Mod 60
                    With stSummResponse.stSummData(iDataRow)
                        .BranchID = dtSummary.Rows(iCount)("BranchId").ToString()
                        .BranchName = dtSummary.Rows(iCount)("BranchName").ToString()
                        .ClientCode = dtSummary.Rows(iCount)("ClientCode").ToString()
                        .ClientName = dtSummary.Rows(iCount)("ClientName").ToString()
                        .BuyValue = CDbl(dtSummary.Rows(iCount)("BuyValue")) * 100
                        .SellValue = CDbl(dtSummary.Rows(iCount)("SellValue")) * 100
                        ' LedgerBal is taken from the BOMCX column only for the "Ipsta" tag. For
                        ' any other tag the field stays at its default.
                        If segment = "Ipsta" Then
                            .LedgerBal = CDbl(dtSummary.Rows(iCount)("BOMCX")) * 100
                        End If
                        .ProfitLoss = CDbl(dtSummary.Rows(iCount)("ProfitLoss")) * 100
                        .NetTurnOver = CDbl(dtSummary.Rows(iCount)("NetTurnOver")) * 100
                        .TotalTurnOver = CDbl(dtSummary.Rows(iCount)("TotalTurnOver")) * 100
                        .NetLedger = CDbl(dtSummary.Rows(iCount)("NetLedBal")) * 100
                        .SPAN = CDbl(dtSummary.Rows(iCount)("SpanMgn")) * 100
                        .Exposure = CDbl(dtSummary.Rows(iCount)("ExposureMgn")) * 100
                        If dtSummary.Columns.IndexOf("TotalMgn") <> -1 Then
                            .TotalMgn = CDbl(dtSummary.Rows(iCount)("TotalMgn")) * 100
                        End If
                        If dtSummary.Columns.IndexOf("ADDMGN") <> -1 Then
                            .ADDMGN = CDbl(dtSummary.Rows(iCount)("ADDMGN")) * 100
                        End If
                        If dtSummary.Columns.IndexOf("TenderMGN") <> -1 Then
                            .TenderMGN = CDbl(dtSummary.Rows(iCount)("TenderMGN")) * 100
                        End If
                        If dtSummary.Columns.IndexOf("SpecialMGN") <> -1 Then
                            .SpecialMGN = CDbl(dtSummary.Rows(iCount)("SpecialMGN")) * 100
                        End If
                        ' TDayBal, when present, is sent in the CombinedLed field. Like the other
                        ' optional margin columns, it keeps its default when absent.
                        If dtSummary.Columns.IndexOf("TDayBal") <> -1 Then
                            .CombinedLed = CDbl(dtSummary.Rows(iCount)("TDayBal")) * 100
                        End If
                    End With


                    ' A packet is full after every 60th row. It is sent here only when more rows
                    ' follow, so a full last packet still leaves with PktCount 0.
                    If (iCount + 1) Mod 60 = 0 Then
                        If iCount <> dtSummary.Rows.Count - 1 Then
                            stSummResponse.PktCount = stSummResponse.PktCount - 1
                            If segment = "Ipsta" Then
                                SendData2Clients(stSummResponse, MessageCodes.Ipsta_Summary_3IN1, SocketID)
                            End If
                            ReDim stSummResponse.stSummData(59) 'Added on 24/11/2008
                        End If
                    End If


                Next

                ' The final packet is sent even for an empty result. It then holds 60 default
                ' entries and PktCount 0.
                stSummResponse.PktCount = 0
                If segment = "Ipsta" Then
                    SendData2Clients(stSummResponse, MessageCodes.Ipsta_Summary_3IN1, SocketID)
                End If

            Else
                SendErrorMsg(SocketID, ExRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Dim sMessage As String = ""
            If segment = "Ipsta" Then
                sMessage = "Ipsta"
            End If
            ' Rows already streamed before the failure are not withdrawn. The client gets this
            ' error after them under the original request code.
            SendErrorMsg(SocketID, "Unable to Process " + sMessage + " Summary Request", MsgCd)
        End Try
    End Sub

#End Region

End Module
