' Answers client position and summary requests for several market segments. Each handler decodes
' the request bytes into a ClientPosnRequest, asks g_oBusLogic for that client and login's rows,
' and streams them back to SocketID through mdlServer.SendData2Clients in fixed-size packets.
' Position handlers pack 30 rows per stClientPositionResponse and also note the request with
' UpdateGrid; the DGCX summary packs 60 rows per stClSummaryDataResponse. In both, a packet
' counter starts at the number of packets and is lowered before each send, so the last packet sent
' carries 0. A failed lookup or an exception is answered with SendErrorMsg under the caller's
' message code, and exceptions are also passed to ErrorLog.
Imports System.Net.Mail
Imports ClassLibrary.mdlStructure
Imports ClassLibrary.mdlCommon
Imports ClientServer.mdlCommon
Imports xHawkEyeDataLayer.xHawkEye_DataLayer_MD
Imports xHawkEyeServer.mdlServer
Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeDataLayer.xHawkEye_BusinessLogic_MD

Partial Module mdlReq_xHawkEye

#Region "Process CRT Request"

    ''' <summary>
    ''' Serves position requests for segments M, F, S1 and S2, each with its own reply code. For any
    ''' other Segment value, or when IsBOD is False, rows are packed but no packet is sent from
    ''' here.
    ''' </summary>
    Public Sub ProcessCRTRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Segment As String, ByVal IsBOD As Boolean, ByVal MsgCd As MessageCodes) 'Added on 25-Jun-2009, To Process The Positn Request
        Dim oFuncResponse As New FuncResponse
        Try
            Dim oClientPosnRequest As New ClientPosnRequest
            ' Bytes2Struct yields the request layout from the raw bytes; ClientCode and LoginID
            ' are trimmed before the lookup.
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)

            ' Segment and IsBOD are passed through to the lookup as given.
            oFuncResponse = g_oBusLogic.getClientPositionCF(oClientPosnRequest.ClientCode.Trim, oClientPosnRequest.LoginID.Trim, Segment, IsBOD)
            ' The grid entry is written whether or not the lookup succeeded.
            UpdateGrid(SocketID, "Cash Fno Posn Req For " & oClientPosnRequest.ClientCode.Trim, "", "", "")
            If (oFuncResponse.bStatus) Then
                Dim oClientdetail As New stClientDetails
                ' On success oRetObject is expected to hold a stClientDetails; anything that
                ' cannot be converted throws here and the Catch answers with an error.
                oClientdetail = oFuncResponse.oRetObject

                Dim bIsDataFound As Boolean = False
                Dim PosSegDetails As New stClientPositionResponse
                ' Packets hold 30 rows, so the count is rows/30 rounded up: 65 rows give
                ' Math.Ceiling(2.17) = 3 packets, and 0 rows give 0 packets with nothing sent.
                Dim OpenPosncount As Integer = Math.Ceiling((oClientdetail.dtClientData.Rows.Count / 30))
                PosSegDetails.Pktcount = OpenPosncount
                ' ReDim makes a fresh 30-slot array (indexes 0 to 29) with default values, so
                ' slots a short last packet does not fill stay at defaults.
                ReDim PosSegDetails.stClientPosnRespData(29)
                ' LedgerBalance is set once and travels on every packet of this reply.
                PosSegDetails.LedgerBalance = oClientdetail.LedgerBal
                With oClientdetail.dtClientData
                    ' c is the next free slot in the current packet.
                    Dim c As Integer = 0
                    For j As Integer = 0 To .Rows.Count - 1
                        ' When 29 slots are already filled, this row takes slot 29 and completes a
                        ' packet of 30, which is sent and replaced; c returns to 0 so the next row
                        ' starts a new packet. Tracing 65 rows: rows 0 to 29 go out with Pktcount
                        ' 2, rows 30 to 59 with Pktcount 1, and rows 60 to 64 wait for the send
                        ' after the loop.
                        If (c = 29) Then
                            ' Cleared so the send after the loop does not repeat a packet that has
                            ' just gone out; with exactly 60 rows the flag is still False when the
                            ' loop ends.
                            bIsDataFound = False
                            ' Lowered before each send, so Pktcount tells the client how many
                            ' packets are still to come after this one.
                            OpenPosncount = OpenPosncount - 1
                            PosSegDetails.Pktcount = OpenPosncount
                            ConvertDtSttoStru(PosSegDetails, .Rows(j), c, False)

                            If IsBOD Then
                                If Segment = "M" Then
                                    mdlServer.SendData2Clients(PosSegDetails, MessageCodes.SP_CR_TR_Req, SocketID)
                                ElseIf Segment = "F" Then
                                    mdlServer.SendData2Clients(PosSegDetails, MessageCodes.SP_CR_TR_ReqFNO, SocketID)
                                ElseIf Segment = "S1" Then
                                    mdlServer.SendData2Clients(PosSegDetails, MessageCodes.SP_CR_TR_ReqCURR, SocketID)
                                ElseIf Segment = "S2" Then
                                    mdlServer.SendData2Clients(PosSegDetails, MessageCodes.SP_CR_TR_ReqCURRMcx, SocketID)
                                End If
                            End If
                            ' A new array keeps rows of the packet just sent from showing up in
                            ' the next one.
                            ReDim PosSegDetails.stClientPosnRespData(29)
                            c = 0
                        Else
                            ' True means the current packet holds rows not yet sent.
                            bIsDataFound = True
                            ConvertDtSttoStru(PosSegDetails, .Rows(j), c, False)
                            c = c + 1
                        End If

                    Next
                    ' Sends the partial last packet with Pktcount 0; in the 65-row trace it
                    ' carries rows 60 to 64 in slots 0 to 4.
                    If (bIsDataFound) Then
                        OpenPosncount = OpenPosncount - 1
                        PosSegDetails.Pktcount = OpenPosncount
                        If IsBOD Then
                            If Segment = "M" Then
                                mdlServer.SendData2Clients(PosSegDetails, MessageCodes.SP_CR_TR_Req, SocketID)
                            ElseIf Segment = "F" Then
                                mdlServer.SendData2Clients(PosSegDetails, MessageCodes.SP_CR_TR_ReqFNO, SocketID)
                            ElseIf Segment = "S1" Then
                                mdlServer.SendData2Clients(PosSegDetails, MessageCodes.SP_CR_TR_ReqCURR, SocketID)
                            ElseIf Segment = "S2" Then
                                mdlServer.SendData2Clients(PosSegDetails, MessageCodes.SP_CR_TR_ReqCURRMcx, SocketID)
                            End If
                        End If
                    End If
                End With
            Else
                ' The business layer's message is relayed to the client under the caller's message
                ' code.
                SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' The message sent is whatever oFuncResponse held when the exception occurred; a throw
            ' after some packets have gone out leaves the client with those packets followed by
            ' this error.
            SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
        End Try
    End Sub


#End Region

#Region "Process DGCX"
    ''' <summary>
    ''' Builds the DGCX summary for a client and login and streams it in packets of 60 rows under
    ''' SP_RE_DGCX_Summary. Unlike the position handlers, it sends a closing packet even for an
    ''' empty table and makes no UpdateGrid call.
    ''' </summary>
    Public Sub ProcessDGCXSummary(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim oFuncResponse As New FuncResponse
        Try
            Dim oClientPosnRequest As New ClientPosnRequest
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)

            ' The lookup receives only ClientCode and LoginID; there is no segment or IsBOD here.
            oFuncResponse = g_oBusLogic.getDGCXDETAILS(oClientPosnRequest.ClientCode.Trim, oClientPosnRequest.LoginID.Trim)
            Dim dt As New DataTable
            ' A failed lookup is answered with an error under the message code passed in.
            If oFuncResponse.bStatus Then
                Dim oClientSummaryTable As New DataTable
                oClientSummaryTable = oFuncResponse.oRetObject

                Dim oClientSummaryData As New stClSummaryDataResponse
                ' Each packet has 60 slots (0 to 59), and ReDim sets them all to default values.
                ReDim oClientSummaryData.stSummData(59)
                ' 130 rows give Math.Ceiling(2.17) = 3. The counter is lowered before each full
                ' packet, and the last packet is forced to 0.
                oClientSummaryData.PktCount = Math.Ceiling(oClientSummaryTable.Rows.Count / 60)
                Dim b As Integer
                For i As Integer = 0 To oClientSummaryTable.Rows.Count - 1
                    ' b maps row i to its slot in the current packet: row 75 goes to slot 15 of
                    ' the second packet.
                    b = i Mod 60
                    oClientSummaryData.stSummData(b).BranchID = oClientSummaryTable.Rows(i).Item("BranchId").ToString
                    oClientSummaryData.stSummData(b).BranchName = oClientSummaryTable.Rows(i).Item("BranchName").ToString
                    oClientSummaryData.stSummData(b).ClientCode = oClientSummaryTable.Rows(i).Item("ClientCode").ToString
                    oClientSummaryData.stSummData(b).ClientName = oClientSummaryTable.Rows(i).Item("ClientName").ToString
                    ' Money columns are scaled by 100 before packing, so 12.34 becomes 1234. CDbl
                    ' throws on a DBNull cell, and the whole reply then falls to the Catch.
                    oClientSummaryData.stSummData(b).BuyValue = (CDbl(oClientSummaryTable.Rows(i).Item("BuyValue")) * 100)

                    oClientSummaryData.stSummData(b).SellValue = (CDbl(oClientSummaryTable.Rows(i).Item("SellValue")) * 100)
                    oClientSummaryData.stSummData(b).LedgerBal = (CDbl(oClientSummaryTable.Rows(i).Item("BONCDEX")) * 100)
                    oClientSummaryData.stSummData(b).ProfitLoss = (CDbl(oClientSummaryTable.Rows(i).Item("ProfitLoss")) * 100)
                    oClientSummaryData.stSummData(b).NetTurnOver = (CDbl(oClientSummaryTable.Rows(i).Item("NetTurnOver")) * 100)
                    oClientSummaryData.stSummData(b).TotalTurnOver = (CDbl(oClientSummaryTable.Rows(i).Item("TotalTurnOver")) * 100)
                    oClientSummaryData.stSummData(b).NetLedger = (CDbl(oClientSummaryTable.Rows(i).Item("NetLedBal")) * 100)
                    oClientSummaryData.stSummData(b).SPAN = (CDbl(oClientSummaryTable.Rows(i).Item("SpanMgn")) * 100)
                    oClientSummaryData.stSummData(b).Exposure = (CDbl(oClientSummaryTable.Rows(i).Item("ExposureMgn")) * 100)

                    ' Optional columns are read only when the table has them; if a column is
                    ' missing, the slot's field keeps its default instead of Item throwing.
                    If oClientSummaryTable.Columns.IndexOf("TotalMgn") <> -1 Then
                        oClientSummaryData.stSummData(b).TotalMgn = (CDbl(oClientSummaryTable.Rows(i).Item("TotalMgn")) * 100)
                    End If

                    'EXtra Fields
                    If oClientSummaryTable.Columns.IndexOf("ADDMGN") <> -1 Then
                        oClientSummaryData.stSummData(b).ADDMGN = (CDbl(oClientSummaryTable.Rows(i).Item("ADDMGN")) * 100)
                    End If
                    If oClientSummaryTable.Columns.IndexOf("TenderMGN") <> -1 Then
                        oClientSummaryData.stSummData(b).TenderMGN = (CDbl(oClientSummaryTable.Rows(i).Item("TenderMGN")) * 100)
                    End If

                    If oClientSummaryTable.Columns.IndexOf("SpecialMGN") <> -1 Then
                        oClientSummaryData.stSummData(b).SpecialMGN = (CDbl(oClientSummaryTable.Rows(i).Item("SpecialMGN")) * 100)
                    End If
                    If oClientSummaryTable.Columns.IndexOf("TDayBal") <> -1 Then
                        oClientSummaryData.stSummData(b).CombinedLed = (CDbl(oClientSummaryTable.Rows(i).Item("TDayBal")) * 100)
                    End If
                    If oClientSummaryTable.Columns.IndexOf("BuyQty") <> -1 Then
                        ' Quantity, holding and rate columns are copied without scaling. BuyQty
                        ' and SellQty fill the BuyOptPrem and SellOptPrem fields.
                        oClientSummaryData.stSummData(b).BuyOptPrem = (CDbl(oClientSummaryTable.Rows(i).Item("BuyQty")))
                    End If
                    If oClientSummaryTable.Columns.IndexOf("SellQty") <> -1 Then
                        oClientSummaryData.stSummData(b).SellOptPrem = (CDbl(oClientSummaryTable.Rows(i).Item("SellQty")))
                    End If
                    If oClientSummaryTable.Columns.IndexOf("Bod") <> -1 Then
                        oClientSummaryData.stSummData(b).Holding = (CDbl(oClientSummaryTable.Rows(i).Item("Bod")))
                    End If
                    If oClientSummaryTable.Columns.IndexOf("scripcodense") <> -1 Then
                        ' CStr on a DBNull cell throws, which ends the reply in the Catch.
                        oClientSummaryData.stSummData(b).ScripCodeNse = CStr(oClientSummaryTable.Rows(i).Item("scripcodense"))
                    End If
                    If oClientSummaryTable.Columns.IndexOf("Rate") <> -1 Then
                        oClientSummaryData.stSummData(b).Rate = (CDbl(oClientSummaryTable.Rows(i).Item("Rate")))
                    End If
                    If oClientSummaryTable.Columns.IndexOf("LastRate") <> -1 Then
                        oClientSummaryData.stSummData(b).LastRate = (CDbl(oClientSummaryTable.Rows(i).Item("LastRate")))
                    End If

                    'EXtra Fields
                    If ((i + 1) Mod 60 = 0) Then
                        ' A full packet is held back when it ends the table, so the closing send
                        ' below delivers it with PktCount 0. With 120 rows, the packet ending at i
                        ' = 59 goes out with PktCount 1, and the one ending at i = 119 is left to
                        ' the closing send.
                        If i <> oClientSummaryTable.Rows.Count - 1 Then

                            oClientSummaryData.PktCount = oClientSummaryData.PktCount - 1
                            mdlServer.SendData2Clients(oClientSummaryData, MessageCodes.SP_RE_DGCX_Summary, SocketID)

                            ' A fresh array keeps the next packet's unused slots at default values
                            ' rather than the previous packet's rows.
                            ReDim oClientSummaryData.stSummData(59)
                        End If
                    End If
                Next

                ' The closing packet always carries 0, whatever the counter reached; for 130 rows
                ' it holds rows 120 to 129 in slots 0 to 9. For an empty table it is the only
                ' packet, with all 60 slots at default values.
                oClientSummaryData.PktCount = 0
                mdlServer.SendData2Clients(oClientSummaryData, MessageCodes.SP_RE_DGCX_Summary, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
            End If

        Catch ex As Exception
            ' An exception is logged, and an error goes back to the socket.
            ErrorLog(ex)
            ' A fixed text is sent here rather than oFuncResponse.Msg.
            SendErrorMsg(SocketID, "Unable to Process DGCX Summary", MsgCd)
        End Try
    End Sub
#End Region


#Region "Process MCXSX"
    ''' <summary>
    ''' Uses the same 30-row packing as ProcessCRTRequest over getClientPositionCFMCXSX. Packets are
    ''' sent under SP_CR_TR_ReqMCXSX only for Segment S1 with IsBOD True; other combinations pack
    ''' rows without sending them.
    ''' </summary>
    Public Sub ProcessCRTMCXSXRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Segment As String, ByVal IsBOD As Boolean, ByVal MsgCd As MessageCodes) 'Added on 25-Jun-2009, To Process The Positn Request
        Dim oFuncResponse As New FuncResponse
        Try
            Dim oClientPosnRequest As New ClientPosnRequest
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)

            oFuncResponse = g_oBusLogic.getClientPositionCFMCXSX(oClientPosnRequest.ClientCode.Trim, oClientPosnRequest.LoginID.Trim, Segment, IsBOD)
            ' The grid text matches the one in ProcessCRTRequest, so grid entries from the two
            ' handlers look alike.
            UpdateGrid(SocketID, "Cash Fno Posn Req For " & oClientPosnRequest.ClientCode.Trim, "", "", "")
            If (oFuncResponse.bStatus) Then
                Dim oClientdetail As New stClientDetails
                oClientdetail = oFuncResponse.oRetObject

                Dim bIsDataFound As Boolean = False
                Dim PosSegDetails As New stClientPositionResponse
                ' As before, 65 rows give 3 packets, numbered 2, 1 and 0 as they go out.
                Dim OpenPosncount As Integer = Math.Ceiling((oClientdetail.dtClientData.Rows.Count / 30))
                PosSegDetails.Pktcount = OpenPosncount
                ReDim PosSegDetails.stClientPosnRespData(29)
                PosSegDetails.LedgerBalance = oClientdetail.LedgerBal
                With oClientdetail.dtClientData
                    Dim c As Integer = 0
                    For j As Integer = 0 To .Rows.Count - 1
                        ' The 30th row of a packet fills slot 29, which triggers the send and
                        ' resets c.
                        If (c = 29) Then
                            bIsDataFound = False
                            OpenPosncount = OpenPosncount - 1
                            PosSegDetails.Pktcount = OpenPosncount
                            ConvertDtSttoStru(PosSegDetails, .Rows(j), c, False)

                            If IsBOD Then
                                If Segment = "S1" Then
                                    mdlServer.SendData2Clients(PosSegDetails, MessageCodes.SP_CR_TR_ReqMCXSX, SocketID)
                                End If
                            End If
                            ReDim PosSegDetails.stClientPosnRespData(29)
                            c = 0
                        Else
                            bIsDataFound = True
                            ConvertDtSttoStru(PosSegDetails, .Rows(j), c, False)
                            c = c + 1
                        End If

                    Next
                    ' Flushes a last packet of fewer than 30 rows with Pktcount 0; when the row
                    ' count is a multiple of 30, the send inside the loop already delivered it.
                    If (bIsDataFound) Then
                        OpenPosncount = OpenPosncount - 1
                        PosSegDetails.Pktcount = OpenPosncount
                        If IsBOD Then
                            If Segment = "S1" Then
                                mdlServer.SendData2Clients(PosSegDetails, MessageCodes.SP_CR_TR_ReqMCXSX, SocketID)
                            End If
                        End If
                    End If
                End With
            Else
                SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Reports the lookup's message, as in ProcessCRTRequest.
            SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
        End Try
    End Sub

#End Region

#Region "Process MCX Commodity"
    ''' <summary>
    ''' Handles MCX commodity positions with the same 30-row countdown. Every packet is sent under
    ''' SP_CR_TR_ReqMcxComm whatever Segment or IsBOD hold; those two only reach the lookup.
    ''' </summary>
    Public Sub ProcessCRTMCXCommRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Segment As String, ByVal IsBOD As Boolean, ByVal MsgCd As MessageCodes) 'Added on 25-Jun-2009, To Process The Positn Request
        Dim oFuncResponse As New FuncResponse
        Try
            Dim oClientPosnRequest As New ClientPosnRequest
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)

            oFuncResponse = g_oBusLogic.getClientPositionMCXComm(oClientPosnRequest.ClientCode.Trim, oClientPosnRequest.LoginID.Trim, Segment, IsBOD)
            UpdateGrid(SocketID, "MCX Commodity Posn Req For " & oClientPosnRequest.ClientCode.Trim, "", "", "")
            If (oFuncResponse.bStatus) Then
                Dim oClientdetail As New stClientDetails
                oClientdetail = oFuncResponse.oRetObject

                Dim bIsDataFound As Boolean = False
                Dim PosSegDetails As New stClientPositionResponse
                ' For exactly 30 rows this is 1: the send inside the loop at the 30th row carries
                ' Pktcount 0, and no flush follows.
                Dim OpenPosncount As Integer = Math.Ceiling((oClientdetail.dtClientData.Rows.Count / 30))
                PosSegDetails.Pktcount = OpenPosncount
                ReDim PosSegDetails.stClientPosnRespData(29)
                PosSegDetails.LedgerBalance = oClientdetail.LedgerBal
                With oClientdetail.dtClientData
                    Dim c As Integer = 0
                    For j As Integer = 0 To .Rows.Count - 1
                        If (c = 29) Then
                            bIsDataFound = False
                            OpenPosncount = OpenPosncount - 1
                            PosSegDetails.Pktcount = OpenPosncount
                            ConvertDtSttoStru(PosSegDetails, .Rows(j), c, False)
                            ' Sent with no IsBOD or Segment check, unlike the two handlers above.
                            mdlServer.SendData2Clients(PosSegDetails, MessageCodes.SP_CR_TR_ReqMcxComm, SocketID)
                            ReDim PosSegDetails.stClientPosnRespData(29)
                            c = 0
                        Else
                            bIsDataFound = True
                            ConvertDtSttoStru(PosSegDetails, .Rows(j), c, False)
                            c = c + 1
                        End If

                    Next
                    ' Only a trailing partial packet remains to be sent here.
                    If (bIsDataFound) Then
                        OpenPosncount = OpenPosncount - 1
                        PosSegDetails.Pktcount = OpenPosncount
                        mdlServer.SendData2Clients(PosSegDetails, MessageCodes.SP_CR_TR_ReqMcxComm, SocketID)
                    End If
                End With
            Else
                SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Reports the lookup's message; packets already sent are not withdrawn.
            SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
        End Try
    End Sub

#End Region

#Region "Process NSE Currency"
    ''' <summary>
    ''' Handles NSE currency positions. The lookup receives only client and login, and packets of 30
    ''' rows go out under SP_CR_TR_ReqNSECurr.
    ''' </summary>
    Public Sub ProcessCRTNSECurrRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Segment As String, ByVal IsBOD As Boolean, ByVal MsgCd As MessageCodes) 'Added on 25-Jun-2009, To Process The Positn Request
        Dim oFuncResponse As New FuncResponse
        Try
            Dim oClientPosnRequest As New ClientPosnRequest
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)

            oFuncResponse = g_oBusLogic.getClientPositionNSECUrr(oClientPosnRequest.ClientCode.Trim, oClientPosnRequest.LoginID.Trim)
            UpdateGrid(SocketID, "NSE Currency Posn Req For " & oClientPosnRequest.ClientCode.Trim, "", "", "")
            If (oFuncResponse.bStatus) Then
                Dim oClientdetail As New stClientDetails
                oClientdetail = oFuncResponse.oRetObject

                Dim bIsDataFound As Boolean = False
                Dim PosSegDetails As New stClientPositionResponse
                ' 31 rows give 2 packets: 30 rows with Pktcount 1, then one row with Pktcount 0.
                Dim OpenPosncount As Integer = Math.Ceiling((oClientdetail.dtClientData.Rows.Count / 30))
                PosSegDetails.Pktcount = OpenPosncount
                ReDim PosSegDetails.stClientPosnRespData(29)
                PosSegDetails.LedgerBalance = oClientdetail.LedgerBal
                With oClientdetail.dtClientData
                    Dim c As Integer = 0
                    For j As Integer = 0 To .Rows.Count - 1
                        If (c = 29) Then
                            bIsDataFound = False
                            OpenPosncount = OpenPosncount - 1
                            PosSegDetails.Pktcount = OpenPosncount
                            ConvertDtSttoStru(PosSegDetails, .Rows(j), c, False)
                            ' Each full packet is sent as soon as its 30th row is placed.
                            mdlServer.SendData2Clients(PosSegDetails, MessageCodes.SP_CR_TR_ReqNSECurr, SocketID)
                            ReDim PosSegDetails.stClientPosnRespData(29)
                            c = 0
                        Else
                            bIsDataFound = True
                            ConvertDtSttoStru(PosSegDetails, .Rows(j), c, False)
                            c = c + 1
                        End If

                    Next
                    ' Sends any rows left over after the last full packet.
                    If (bIsDataFound) Then
                        OpenPosncount = OpenPosncount - 1
                        PosSegDetails.Pktcount = OpenPosncount
                        mdlServer.SendData2Clients(PosSegDetails, MessageCodes.SP_CR_TR_ReqNSECurr, SocketID)
                    End If
                End With
            Else
                SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Reports the lookup's message under the caller's code.
            SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
        End Try
    End Sub
#End Region

#Region "Process MCX Currency"
    ''' <summary>
    ''' Handles MCX currency positions the same way as the NSE currency handler, using
    ''' getClientPositionMCXCUrr and SP_CR_TR_ReqMCXCUrr.
    ''' </summary>
    Public Sub ProcessCRTMCXCurrRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Segment As String, ByVal IsBOD As Boolean, ByVal MsgCd As MessageCodes) 'Added on 25-Jun-2009, To Process The Positn Request
        Dim oFuncResponse As New FuncResponse
        Try
            Dim oClientPosnRequest As New ClientPosnRequest
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)

            oFuncResponse = g_oBusLogic.getClientPositionMCXCUrr(oClientPosnRequest.ClientCode.Trim, oClientPosnRequest.LoginID.Trim)
            UpdateGrid(SocketID, "MCX Currency Posn Req For " & oClientPosnRequest.ClientCode.Trim, "", "", "")
            If (oFuncResponse.bStatus) Then
                Dim oClientdetail As New stClientDetails
                oClientdetail = oFuncResponse.oRetObject

                Dim bIsDataFound As Boolean = False
                Dim PosSegDetails As New stClientPositionResponse
                ' 0 rows give 0 packets and no reply at all, not even an empty packet.
                Dim OpenPosncount As Integer = Math.Ceiling((oClientdetail.dtClientData.Rows.Count / 30))
                PosSegDetails.Pktcount = OpenPosncount
                ReDim PosSegDetails.stClientPosnRespData(29)
                PosSegDetails.LedgerBalance = oClientdetail.LedgerBal
                With oClientdetail.dtClientData
                    Dim c As Integer = 0
                    For j As Integer = 0 To .Rows.Count - 1
                        If (c = 29) Then
                            bIsDataFound = False
                            OpenPosncount = OpenPosncount - 1
                            PosSegDetails.Pktcount = OpenPosncount
                            ConvertDtSttoStru(PosSegDetails, .Rows(j), c, False)
                            ' Each full packet goes out at once under the MCX currency code.
                            mdlServer.SendData2Clients(PosSegDetails, MessageCodes.SP_CR_TR_ReqMCXCUrr, SocketID)
                            ReDim PosSegDetails.stClientPosnRespData(29)
                            c = 0
                        Else
                            bIsDataFound = True
                            ConvertDtSttoStru(PosSegDetails, .Rows(j), c, False)
                            c = c + 1
                        End If

                    Next
                    ' Sends the trailing partial packet, if any, with Pktcount 0.
                    If (bIsDataFound) Then
                        OpenPosncount = OpenPosncount - 1
                        PosSegDetails.Pktcount = OpenPosncount
                        mdlServer.SendData2Clients(PosSegDetails, MessageCodes.SP_CR_TR_ReqMCXCUrr, SocketID)
                    End If
                End With
            Else
                SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Reports the lookup's message after logging the exception.
            SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
        End Try
    End Sub

#End Region


End Module
