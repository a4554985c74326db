' Answers terminal requests for client position data. Each handler turns the received bytes into a
' request structure with Bytes2Struct, asks g_oBusLogic for the matching rows, copies them into
' fixed-size arrays inside a response structure and sends them to the requesting socket with
' SendData2Clients. Single-client data goes out in packets of 150 entries and all-client CRT data
' in packets of 30. Every packet's Pktcount holds how many packets still follow, so the last one
' carries 0. The message code of each packet comes from the segment string and the BOD flag; a
' business-layer failure or an exception is answered with SendErrorMsg under the caller's message
' code.
Imports ClientServer.mdlCommon
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure

Partial Public Module mdlReq_ClientPosition
#Region " Data Transfer "
    ''' <summary>
    ''' Sends one client's positions in packets of up to 150 entries. IsBod 1 selects
    ''' beginning-of-day reply codes and 0 selects transaction codes. If the query returns no rows,
    ''' Pktcount starts at 0, so the final send is skipped and the terminal gets no reply at all.
    ''' </summary>
    Public Sub ProcessClientPositionDataRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim oFuncResp As FuncResponse = Nothing
        Dim sSegment As String = ""

        Try
            Dim oClientPositionDataReq As New ClientPositionDataRequest

            ' Bytes2Struct builds a structure of the request's runtime type from the raw bytes;
            ' the New instance only supplies that type.
            oClientPositionDataReq = CType(Bytes2Struct(Bytes2Process, oClientPositionDataReq.GetType), ClientPositionDataRequest)
            sSegment = ""
            ' The trimmed original segment is kept so it can be put back after the query below
            ' overwrites it.
            sSegment = oClientPositionDataReq.Segment.Trim()

            ' CT and ST requests are queried as CF, so the business layer only receives CF-style
            ' requests for them. The original code is restored right after the call, so replies
            ' still use the CT or ST message codes.
            If oClientPositionDataReq.Segment.Trim = "CT" OrElse oClientPositionDataReq.Segment.Trim = "ST" Then
                oClientPositionDataReq.Segment = "CF"
            End If

            oFuncResp = g_oBusLogic.GetClientPositionData(oClientPositionDataReq)
            ' The segment is restored in trimmed form, so the later exact comparisons with "CF",
            ' "C", "F", "CT" and "ST" still match when the incoming field was padded.
            oClientPositionDataReq.Segment = sSegment.Trim()

            If oFuncResp.bStatus Then
                Dim dtData As DataTable = CType(oFuncResp.oRetObject, DataTable)
                Dim oclientPositionDataResp As New stClientPositionDataResponse
                ' Slots 0 to 149 form one packet. Slots that no row fills in the last packet keep
                ' the structure's default values.
                ReDim oclientPositionDataResp.stClPosnData(149)

                ' A BOD request also registers this socket in g_slClientsForSummary under the
                ' request's client code and message code.
                If oClientPositionDataReq.IsBod = 1 Then
                    AddSocket2Coll(g_slClientsForSummary, oClientPositionDataReq.ClientCode, SocketID, MsgCd)
                End If

                ' Pktcount starts as the total number of packets. For 320 rows, Ceiling(320 / 150)
                ' = Ceiling(2.13) = 3. Each in-loop send decrements it first, so the packets carry
                ' 2, then 1, and the final one carries 0.
                oclientPositionDataResp.Pktcount = Math.Ceiling(dtData.Rows.Count / 150)
                For I As Integer = 0 To dtData.Rows.Count - 1
                    Dim [rem] As Integer
                    [rem] = I Mod 150

                    With oclientPositionDataResp.stClPosnData([rem])
                        .BranchCode = dtData.Rows.Item(I)("BranchID")
                        .ClientCode = dtData.Rows.Item(I)("ClientCode")
                        .Category = dtData.Rows.Item(I)("Category")
                        .BSEScripCode = dtData.Rows.Item(I)("ScripCode")
                        .AZCat = dtData.Rows.Item(I)("AZCat")
                        Dim tokNo As Integer
                        ' TokenNo takes ScripCodeNSE only when that value is numeric, while
                        ' NSEScripCode gets the raw column value in every case.
                        If IsNumeric(CStr(dtData.Rows.Item(I)("ScripCodeNSE"))) Then
                            tokNo = dtData.Rows.Item(I)("ScripCodeNSE")
                        End If
                        .TokenNo = tokNo
                        .NSEScripCode = dtData.Rows.Item(I)("ScripCodeNSE")
                        ' getStrDataIFColExists reads Exchange only when the column exists. The
                        ' check further down assigns the same column again directly when it is
                        ' present.
                        .Exchange = getStrDataIFColExists(dtData.Rows.Item(I), "Exchange")
                        .SymbolSeries = dtData.Rows.Item(I)("SymbolSeries")
                        .Series = dtData.Rows.Item(I)("Series")
                        .BOD = dtData.Rows.Item(I)("BOD")
                        .Rate = dtData.Rows.Item(I)("Rate")
                        .BODValue = dtData.Rows.Item(I)("BODValue")
                        .BuyQty = dtData.Rows.Item(I)("BuyQty")
                        .BuyAvgRate = dtData.Rows.Item(I)("BuyAvgRate")
                        .BuyValue = dtData.Rows.Item(I)("BuyValue")
                        .SellQty = dtData.Rows.Item(I)("SellQty")
                        .SellAvgRate = dtData.Rows.Item(I)("SellAvgRate")
                        .SellValue = dtData.Rows.Item(I)("SellValue")
                        .LastRate = dtData.Rows.Item(I)("LastRate")
                        .NetValue = dtData.Rows.Item(I)("NetValue")

                        If Not dtData.Rows.Item(I).Table.Columns.IndexOf("Exchange") = -1 Then
                            .Exchange = dtData.Rows.Item(I)("Exchange")
                        End If
                        ' Margin, expiry and strike values are read only when the result has a
                        ' SpanMgn column; for other result shapes these fields keep their
                        ' defaults. A null SPANMgn or ExposureMgn becomes 0.0.
                        If Not dtData.Rows.Item(I).Table.Columns.IndexOf("SpanMgn") = -1 Then
                            If dtData.Rows.Item(I)("SPANMgn") Is DBNull.Value Then
                                .SPANMgn = 0.0
                            Else
                                .SPANMgn = dtData.Rows.Item(I)("SPANMgn")
                            End If

                            If dtData.Rows.Item(I)("ExposureMgn") Is DBNull.Value Then
                                .ExposureMgn = 0.0
                            Else
                                .ExposureMgn = dtData.Rows.Item(I)("ExposureMgn")
                            End If

                            ' Expiry is converted with D2N only when the column exists and holds a
                            ' date. A null or non-date value leaves the default.
                            If dtData.Rows.Item(I).Table.Columns.IndexOf("Expiry") = -1 = False AndAlso IsDate(dtData.Rows.Item(I)("Expiry")) Then
                                .Expiry = D2N(dtData.Rows.Item(I)("Expiry"))
                            End If

                            .StrikePrice = getNumDataIFColExists(dtData.Rows.Item(I), "StrikePrice")

                        End If

                    End With

                    ' A full packet is sent after every 150th row unless that row is the last one;
                    ' in that case the send after the loop handles it, so that packet carries
                    ' Pktcount 0. With exactly 300 rows, the packet sent after row 149 carries 1
                    ' and the final packet carries 0.
                    If (I + 1) Mod 150 = 0 Then
                        If I <> dtData.Rows.Count - 1 Then
                            oclientPositionDataResp.Pktcount = oclientPositionDataResp.Pktcount - 1
                            ' The message code combines the BOD flag with the restored segment. A
                            ' segment with no branch here produces no send, but the array is still
                            ' replaced below.
                            If oClientPositionDataReq.IsBod = 1 Then
                                If oClientPositionDataReq.Segment = "CF" Then
                                    'Send Cash Futures BOD
                                    SendData2Clients(oclientPositionDataResp, MessageCodes.MSG_CLIENT_POSITIONDATA_RESP_BOD_CF, SocketID)
                                ElseIf oClientPositionDataReq.Segment = "C" Then
                                    'Send Cash BOD
                                    SendData2Clients(oclientPositionDataResp, MessageCodes.MSG_CLIENT_POSITIONDATA_RESP_BOD_C, SocketID)
                                ElseIf oClientPositionDataReq.Segment = "F" Then
                                    'Send Futures BOD
                                    SendData2Clients(oclientPositionDataResp, MessageCodes.MSG_CLIENT_POSITIONDATA_RESP_BOD_F, SocketID)
                                ElseIf oClientPositionDataReq.Segment = "CT" Then
                                    'Send Cash Trading
                                    SendData2Clients(oclientPositionDataResp, MessageCodes.MSG_CLIENT_POSITIONDATA_RESP_BOD_CT, SocketID)
                                ElseIf oClientPositionDataReq.Segment = "ST" Then
                                    'Send Cash Trading
                                    SendData2Clients(oclientPositionDataResp, MessageCodes.MSG_CLIENT_POSITIONDATA_RESP_BOD_ST, SocketID)
                                End If
                            ElseIf oClientPositionDataReq.IsBod = 0 Then
                                ' Transaction replies have message codes only for CF, C and F.
                                If oClientPositionDataReq.Segment = "CF" Then
                                    'Send Cash Futures Transactions
                                    SendData2Clients(oclientPositionDataResp, MessageCodes.MSG_CLIENT_POSITIONDATA_RESP_TRANS_CF, SocketID)
                                ElseIf oClientPositionDataReq.Segment = "C" Then
                                    'Send Cash Transactions
                                    SendData2Clients(oclientPositionDataResp, MessageCodes.MSG_CLIENT_POSITIONDATA_RESP_TRANS_C, SocketID)
                                ElseIf oClientPositionDataReq.Segment = "F" Then
                                    'Send Futures Transactions
                                    SendData2Clients(oclientPositionDataResp, MessageCodes.MSG_CLIENT_POSITIONDATA_RESP_TRANS_F, SocketID)
                                End If
                            End If
                            ' A new array replaces the sent one, so this packet's rows cannot
                            ' reappear in the unfilled slots of a shorter final packet.
                            ReDim oclientPositionDataResp.stClPosnData(149)
                        End If
                    End If
                Next

                ' For any non-empty table Pktcount is 1 at this point, because the loop has sent
                ' every packet except the last. It is 0 only when there were no rows.
                If oclientPositionDataResp.Pktcount <> 0 Then

                    ' The final packet always carries Pktcount 0, marking the end of the reply.
                    oclientPositionDataResp.Pktcount = 0

                    If oClientPositionDataReq.IsBod = 1 Then
                        If oClientPositionDataReq.Segment = "CF" Then
                            'Send Cash Futures BOD
                            SendData2Clients(oclientPositionDataResp, MessageCodes.MSG_CLIENT_POSITIONDATA_RESP_BOD_CF, SocketID)
                        ElseIf oClientPositionDataReq.Segment = "C" Then
                            'Send Cash BOD
                            SendData2Clients(oclientPositionDataResp, MessageCodes.MSG_CLIENT_POSITIONDATA_RESP_BOD_C, SocketID)
                        ElseIf oClientPositionDataReq.Segment = "F" Then
                            'Send Futures BOD
                            SendData2Clients(oclientPositionDataResp, MessageCodes.MSG_CLIENT_POSITIONDATA_RESP_BOD_F, SocketID)
                        ElseIf oClientPositionDataReq.Segment = "CT" Then
                            'Send Cash Trading
                            SendData2Clients(oclientPositionDataResp, MessageCodes.MSG_CLIENT_POSITIONDATA_RESP_BOD_CT, SocketID)
                        ElseIf oClientPositionDataReq.Segment = "ST" Then
                            'Send Cash Trading
                            SendData2Clients(oclientPositionDataResp, MessageCodes.MSG_CLIENT_POSITIONDATA_RESP_BOD_ST, SocketID)
                        End If
                    ElseIf oClientPositionDataReq.IsBod = 0 Then
                        If oClientPositionDataReq.Segment = "CF" Then
                            'Send Cash Futures Transactions
                            SendData2Clients(oclientPositionDataResp, MessageCodes.MSG_CLIENT_POSITIONDATA_RESP_TRANS_CF, SocketID)
                        ElseIf oClientPositionDataReq.Segment = "C" Then
                            'Send Cash Transactions
                            SendData2Clients(oclientPositionDataResp, MessageCodes.MSG_CLIENT_POSITIONDATA_RESP_TRANS_C, SocketID)
                        ElseIf oClientPositionDataReq.Segment = "F" Then
                            'Send Futures Transactions
                            SendData2Clients(oclientPositionDataResp, MessageCodes.MSG_CLIENT_POSITIONDATA_RESP_TRANS_F, SocketID)
                        End If
                    End If
                End If
            Else
                ' When the business layer reports failure, its message is returned under the
                ' request's own message code.
                SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
            End If

        Catch ex As Exception
            ' Exceptions are logged and then reported to the same socket under the request's
            ' message code.
            ErrorLog(ex)
            SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
        End Try

    End Sub

    ''' <summary>
    ''' Sends all-client CRT positions in packets of 30 rows, filtered by the Allposnfilter the
    ''' terminal sent. The Segment argument, not the filter's field, chooses the message codes, and
    ''' IsBOD is also passed on to ConvertDtSttoStru. BOD replies have codes for CF, C and FQ;
    ''' transaction replies have codes for CF, C, B, N and F.
    ''' </summary>
    Public Sub ProcessAllClientsCRTRequestUni(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Segment As String, ByVal IsBOD As Boolean, ByVal MsgCd As MessageCodes)
        Dim oUpdateRequest As FuncResponse = Nothing
        Try

            Dim oReqCRT As New Allposnfilter
            oReqCRT = CType(Bytes2Struct(Bytes2Process, oReqCRT.GetType), Allposnfilter)

            ' When the request carries an empty segment, it is filled from the caller's Segment
            ' before the query.
            If oReqCRT.Segement = "" Then
                oReqCRT.Segement = Segment
            End If

            ' The business layer receives the whole filter structure.
            oUpdateRequest = g_oBusLogic.getAllClientPositionCFUni(oReqCRT)

            If oUpdateRequest.bStatus Then
                ' On success, oRetObject is a stClientDetails whose dtClientData holds the rows to
                ' send.
                Dim oDtDetails As stClientDetails = DirectCast(oUpdateRequest.oRetObject, stClientDetails)
                Dim IsRemain As Boolean = False
                Dim CRTData As New stClientPositionResponse
                Dim Pktcount As Integer

                ' Pktcount starts as the total number of packets. For 65 rows, Ceiling(65 / 30) =
                ' Ceiling(2.17) = 3.
                Pktcount = Math.Ceiling(oDtDetails.dtClientData.Rows.Count / 30)
                CRTData.Pktcount = Pktcount
                ReDim CRTData.stClientPosnRespData(29)
                Dim dtTable As DataTable = oDtDetails.dtClientData
                ' TransCount is the next free slot (0 to 29) in the packet being built.
                Dim TransCount As Integer = 0


                For i As Integer = 0 To dtTable.Rows.Count - 1
                    ' Once slots 0 to 28 are filled, the current row goes into slot 29 and the
                    ' full packet is sent at once. Tracing 65 rows: rows 29 and 59 trigger sends
                    ' carrying 2 and 1, rows 60 to 64 fill slots 0 to 4, and the send after the
                    ' loop carries 0.
                    If TransCount = 29 Then
                        ' IsRemain marks a partly filled packet that is still waiting. It is
                        ' cleared here because this packet leaves now.
                        IsRemain = False
                        Pktcount = Pktcount - 1
                        CRTData.Pktcount = Pktcount

                        ConvertDtSttoStru(CRTData, dtTable.Rows(i), TransCount, IsBOD)
                        If IsBOD Then
                            If Segment = "CF" Then
                                'Send Cash Futures BOD
                                SendData2Clients(CRTData, MessageCodes.MSG_ALL_CLIENT_POSITIONDATA_RRSP_BOD_CF, SocketID)
                            ElseIf Segment = "C" Then
                                'Send Cash BOD
                                SendData2Clients(CRTData, MessageCodes.MSG_CLIENT_POSITIONDATA_ALL_BOD_C, SocketID)
                            ElseIf Segment = "FQ" Then
                                'Send Cash FQ BOD
                                SendData2Clients(CRTData, MessageCodes.MSG_ALL_CLIENT_POSITIONDATA_RRSP_BOD_FQ_UNI, SocketID)
                            End If
                        Else
                            If Segment = "CF" Then
                                'Send Cash Futures Transactions
                                SendData2Clients(CRTData, MessageCodes.MSG_ALL_CLIENT_POSITIONDATA_RRSP_TRANS_CF, SocketID)
                            ElseIf Segment = "C" Then
                                'Send Cash FQ Transactions
                                SendData2Clients(CRTData, MessageCodes.MSG_ALL_CLIENT_POSITIONDATA_RRSP_TRANS_C, SocketID)
                            ElseIf Segment = "B" Then
                                'Send Cash Broker Transactions
                                SendData2Clients(CRTData, MessageCodes.MSG_ALL_CLIENT_POSITIONDATA_RRSP_TRANS_B, SocketID)
                            ElseIf Segment = "N" Then
                                'Send Cash Transactions
                                SendData2Clients(CRTData, MessageCodes.MSG_ALL_CLIENT_POSITIONDATA_RRSP_TRANS_N, SocketID)
                            ElseIf Segment = "F" Then
                                'Send Futures FQ Transactions
                                SendData2Clients(CRTData, MessageCodes.MSG_ALL_CLIENT_POSITIONDATA_RRSP_TRANS_F, SocketID)
                            End If
                        End If

                        ' A fresh array keeps the sent rows out of the next packet's unfilled
                        ' slots, and filling restarts at slot 0.
                        ReDim CRTData.stClientPosnRespData(29)
                        TransCount = 0
                    Else
                        ' The row goes into slot TransCount, and the counter then moves to the
                        ' next slot.
                        IsRemain = True
                        ConvertDtSttoStru(CRTData, dtTable.Rows(i), TransCount, IsBOD)
                        TransCount = TransCount + 1
                    End If
                Next
                ' With an exact multiple of 30 rows, the last row already went out in a full
                ' packet carrying 0, so IsRemain is false here. With 60 rows, the two sends carry
                ' 1 and 0 and nothing further is sent.
                If IsRemain Then
                    Pktcount = Pktcount - 1
                    CRTData.Pktcount = Pktcount
                    If IsBOD Then
                        If Segment = "CF" Then
                            'Send Cash Futures BOD
                            SendData2Clients(CRTData, MessageCodes.MSG_ALL_CLIENT_POSITIONDATA_RRSP_BOD_CF, SocketID)
                        ElseIf Segment = "C" Then
                            'Send Cash BOD
                            SendData2Clients(CRTData, MessageCodes.MSG_CLIENT_POSITIONDATA_ALL_BOD_C, SocketID)
                        ElseIf Segment = "FQ" Then
                            'Send Cash FQ BOD
                            SendData2Clients(CRTData, MessageCodes.MSG_ALL_CLIENT_POSITIONDATA_RRSP_BOD_FQ_UNI, SocketID)
                        End If
                    Else
                        If Segment = "CF" Then
                            'Send Cash Futures Transactions
                            SendData2Clients(CRTData, MessageCodes.MSG_ALL_CLIENT_POSITIONDATA_RRSP_TRANS_CF, SocketID)
                        ElseIf Segment = "C" Then
                            'Send Cash FQ Transactions
                            SendData2Clients(CRTData, MessageCodes.MSG_ALL_CLIENT_POSITIONDATA_RRSP_TRANS_C, SocketID)
                        ElseIf Segment = "B" Then
                            'Send Cash Broker Transactions
                            SendData2Clients(CRTData, MessageCodes.MSG_ALL_CLIENT_POSITIONDATA_RRSP_TRANS_B, SocketID)
                        ElseIf Segment = "N" Then
                            'Send Cash Transactions
                            SendData2Clients(CRTData, MessageCodes.MSG_ALL_CLIENT_POSITIONDATA_RRSP_TRANS_N, SocketID)
                        ElseIf Segment = "F" Then
                            'Send Futures FQ Transactions
                            SendData2Clients(CRTData, MessageCodes.MSG_ALL_CLIENT_POSITIONDATA_RRSP_TRANS_F, SocketID)
                        End If
                    End If
                ElseIf dtTable.Rows.Count = 0 Then
                    ' Reached only when there are no rows. The terminal then gets the business
                    ' layer's message.
                    SendErrorMsg(SocketID, oUpdateRequest.Msg, MsgCd)
                End If
            Else
                ' When the business layer reports failure, its message goes back under the
                ' request's message code.
                SendErrorMsg(SocketID, oUpdateRequest.Msg, MsgCd)
            End If


        Catch ex As Exception
            ' Exceptions are logged and reported the same way.
            ErrorLog(ex)
            SendErrorMsg(SocketID, oUpdateRequest.Msg, MsgCd)
        End Try
    End Sub


    ''' <summary>
    ''' Uses the same 30-row paging as ProcessAllClientsCRTRequestUni. Here the query takes Segment
    ''' and IsBOD from the caller, an empty string, and the login, client code and scrip name from a
    ''' ClientPosnRequest. Rows are always converted with False as the last argument. BOD replies
    ''' here also have codes for F, FQ and CQ.
    ''' </summary>
    Public Sub ProcessAllClientsCRTRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Segment As String, ByVal IsBOD As Boolean, ByVal MsgCd As MessageCodes)
        Dim oUpdateRequest As FuncResponse
        Try

            Dim oReqCRT As New ClientPosnRequest
            oReqCRT = CType(Bytes2Struct(Bytes2Process, oReqCRT.GetType), ClientPosnRequest)


            ' LoginID, ClientCode and ScripName are trimmed so padding in the request fields never
            ' reaches the query.
            oUpdateRequest = g_oBusLogic.getAllClientPositionCF(Segment, IsBOD, "",
                                                                 oReqCRT.LoginID.Trim(), oReqCRT.ClientCode.Trim(), oReqCRT.ScripName.Trim)

            If oUpdateRequest.bStatus Then
                Dim oDtDetails As stClientDetails = DirectCast(oUpdateRequest.oRetObject, stClientDetails)
                Dim IsRemain As Boolean = False
                Dim CRTData As New stClientPositionResponse
                Dim Pktcount As Integer

                ' Pktcount starts at the total number of packets. Each send decrements it first,
                ' so the last packet sent carries 0.
                Pktcount = Math.Ceiling(oDtDetails.dtClientData.Rows.Count / 30)
                CRTData.Pktcount = Pktcount
                ReDim CRTData.stClientPosnRespData(29)
                Dim dtTable As DataTable = oDtDetails.dtClientData
                Dim TransCount As Integer = 0

                For i As Integer = 0 To dtTable.Rows.Count - 1
                    Dim ModVal As Integer
                    ModVal = i Mod dtTable.Rows.Count
                    ' As in the Uni handler, the 30th row fills slot 29 and the packet is sent
                    ' immediately. TransCount then restarts at 0 for the next packet.
                    If TransCount = 29 Then
                        IsRemain = False
                        Pktcount = Pktcount - 1
                        CRTData.Pktcount = Pktcount

                        ConvertDtSttoStru(CRTData, dtTable.Rows(i), TransCount, False)
                        If IsBOD Then
                            If Segment = "CF" Then
                                'Send Cash Futures BOD
                                SendData2Clients(CRTData, MessageCodes.MSG_CLIENT_POSITIONDATA_ALL_BOD_CF, SocketID)
                            ElseIf Segment = "C" Then
                                'Send Cash BOD
                                SendData2Clients(CRTData, MessageCodes.MSG_CLIENT_POSITIONDATA_ALL_BOD_C, SocketID)
                            ElseIf Segment = "F" Then
                                'Send Futures BOD
                                SendData2Clients(CRTData, MessageCodes.MSG_CLIENT_POSITIONDATA_ALL_BOD_F, SocketID)
                            ElseIf Segment = "FQ" Then
                                'Send Futures BOD
                                SendData2Clients(CRTData, MessageCodes.MSG_CLIENT_POSITIONDATA_ALL_BOD_FQ, SocketID)
                            ElseIf Segment = "CQ" Then
                                'Send Futures BOD
                                SendData2Clients(CRTData, MessageCodes.MSG_CLIENT_POSITIONDATA_ALL_BOD_CQ, SocketID)
                            End If
                        Else
                            If Segment = "CF" Then
                                'Send Cash Futures Transactions
                                SendData2Clients(CRTData, MessageCodes.MSG_CLIENT_POSITIONDATA_ALL_TRANS_CF, SocketID)
                            ElseIf Segment = "C" Then
                                'Send Cash Transactions
                                SendData2Clients(CRTData, MessageCodes.MSG_CLIENT_POSITIONDATA_ALL_TRANS_C, SocketID)
                            ElseIf Segment = "B" Then
                                'Send Cash Broker Transactions
                                SendData2Clients(CRTData, MessageCodes.MSG_CLIENT_POSITIONDATA_ALL_TRANS_B, SocketID)
                            ElseIf Segment = "N" Then
                                'Send Cash Transactions
                                SendData2Clients(CRTData, MessageCodes.MSG_CLIENT_POSITIONDATA_ALL_TRANS_N, SocketID)
                            ElseIf Segment = "F" Then
                                'Send Futures Transactions
                                SendData2Clients(CRTData, MessageCodes.MSG_CLIENT_POSITIONDATA_ALL_TRANS_F, SocketID)
                            End If
                        End If

                        ReDim CRTData.stClientPosnRespData(29)
                        TransCount = 0
                    Else
                        IsRemain = True
                        ConvertDtSttoStru(CRTData, dtTable.Rows(i), TransCount, False)
                        TransCount = TransCount + 1
                    End If

                    ' True only for the last row when it was not already sent in a full packet,
                    ' so the send after the loop runs whenever rows remain. Only an empty table reaches the error branch below.
                    If ((i + 1) Mod dtTable.Rows.Count = 0) AndAlso TransCount <> 0 Then
                        IsRemain = True
                    End If
                Next
                ' A pending partial packet is sent here with Pktcount 0. For an exact multiple of
                ' 30 rows, nothing remains to send.
                If IsRemain Then
                    Pktcount = Pktcount - 1
                    CRTData.Pktcount = Pktcount
                    If IsBOD Then
                        If Segment = "CF" Then
                            'Send Cash Futures BOD
                            SendData2Clients(CRTData, MessageCodes.MSG_CLIENT_POSITIONDATA_ALL_BOD_CF, SocketID)
                        ElseIf Segment = "C" Then
                            'Send Cash BOD
                            SendData2Clients(CRTData, MessageCodes.MSG_CLIENT_POSITIONDATA_ALL_BOD_C, SocketID)
                        ElseIf Segment = "F" Then
                            'Send Futures BOD
                            SendData2Clients(CRTData, MessageCodes.MSG_CLIENT_POSITIONDATA_ALL_BOD_F, SocketID)
                        ElseIf Segment = "FQ" Then
                            'Send Futures BOD
                            SendData2Clients(CRTData, MessageCodes.MSG_CLIENT_POSITIONDATA_ALL_BOD_FQ, SocketID)
                        ElseIf Segment = "CQ" Then
                            'Send Futures BOD
                            SendData2Clients(CRTData, MessageCodes.MSG_CLIENT_POSITIONDATA_ALL_BOD_CQ, SocketID)
                        End If
                    Else
                        If Segment = "CF" Then
                            'Send Cash Futures Transactions
                            SendData2Clients(CRTData, MessageCodes.MSG_CLIENT_POSITIONDATA_ALL_TRANS_CF, SocketID)
                        ElseIf Segment = "C" Then
                            'Send Cash Transactions
                            SendData2Clients(CRTData, MessageCodes.MSG_CLIENT_POSITIONDATA_ALL_TRANS_C, SocketID)
                        ElseIf Segment = "B" Then
                            'Send Cash Broker Transactions
                            SendData2Clients(CRTData, MessageCodes.MSG_CLIENT_POSITIONDATA_ALL_TRANS_B, SocketID)
                        ElseIf Segment = "N" Then
                            'Send Cash Transactions
                            SendData2Clients(CRTData, MessageCodes.MSG_CLIENT_POSITIONDATA_ALL_TRANS_N, SocketID)
                        ElseIf Segment = "F" Then
                            'Send Futures Transactions
                            SendData2Clients(CRTData, MessageCodes.MSG_CLIENT_POSITIONDATA_ALL_TRANS_F, SocketID)
                        End If
                    End If
                ElseIf dtTable.Rows.Count = 0 Then
                    ' With no rows, no packet was sent, so the terminal receives the query's
                    ' message under the request's code.
                    SendErrorMsg(SocketID, oUpdateRequest.Msg, MsgCd)
                End If
            Else
                SendErrorMsg(SocketID, oUpdateRequest.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            ' Unlike the other handlers, this one reports exceptions with a fixed text instead of
            ' the business layer's message.
            SendErrorMsg(SocketID, "Error to Process 'ProcessAllClientsCRTRequest'", MsgCd)
        End Try
    End Sub

#End Region

End Module
