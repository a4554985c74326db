' Serves client position requests for the MCX commodity and MCX currency (MXU) segments, plus a
' dealer-wise combined request. Each handler turns the raw request bytes into a request structure,
' asks g_oBusLogic for the data, and streams the rows back to the socket in packets of up to 100
' rows. Every handler keeps the same order: decode, fetch, optionally log a line to the server
' grid, then send either data packets or an error message tagged with the caller's message code.
' Packets carry a countdown in Pktcount so the receiver can tell when the last one has arrived. An
' empty result sends nothing at all, and exceptions are logged and answered with a generic error.
Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeStructures.mdlStructMCX

Imports ClientServer.mdlCommon
Imports ClassLibrary.mdlCommon
Imports ClientServer

Partial Module mdlReq_MCXNCDEX

    ''' <summary>
    ''' Handles a single-client position-with-BOD request. The segment argument, not anything
    ''' decoded from the bytes, sets both the segment sent to the business layer and the reply code.
    ''' Only MCX and MXU produce packets; any other value still converts every row but falls through
    ''' each send branch.
    ''' </summary>
    Public Sub ProcessMCXClientPosnBODRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Int32, ByVal segment As String, ByVal Msgcd As MessageCodes)
        Dim oFResp As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim oRequest As New ClientPosnRequest
            ' Bytes2Struct builds a new structure from the bytes; the instance created above only
            ' supplies the target type and is then replaced.
            oRequest = Bytes2Struct(Bytes2Process, oRequest.GetType())
            ' Whatever segment arrived in the bytes is overwritten with the trimmed caller segment
            ' before the lookup.
            oRequest.Segment = segment.Trim
            oFResp = g_oBusLogic.GetCommodityClPosnBod(oRequest)

            ' The grid line is written whether or not the lookup succeeded, but it is skipped if
            ' decoding or the lookup threw.
            If segment.Trim = "MCX" Then
                UpdateGrid(SocketID, "MCX BOD Posn Req For " + oRequest.ClientCode.Trim, , , "")
            ElseIf segment.Trim = "MXU" Then
                UpdateGrid(SocketID, "MCX-SX BOD Posn Req For " + oRequest.ClientCode.Trim, , , "")
            End If

            ' On success oRetObject is expected to hold a stClientDetails with a DataTable of
            ' positions and a ledger balance; an object of another type fails the assignment and
            ' ends in the Catch.
            If oFResp.bStatus = True Then
                Dim oclientDetails As New stClientDetails
                oclientDetails = oFResp.oRetObject
                Dim IsPartialPkt As Boolean = False
                Dim oResp As New stMCXClientPosnResponse
                ' The / operator divides as Double, so Ceiling rounds up: 250 rows give 3 packets,
                ' 200 give 2, and 0 rows give 0. With 0 rows the loop never runs and no reply of
                ' any kind is sent.
                Dim PktsCount As Int32 = Math.Ceiling(oclientDetails.dtClientData.Rows.Count / 100)
                oResp.Pktcount = PktsCount
                ' Each packet has 100 slots, indices 0 to 99, which matches the divisor of 100
                ' used for the packet count.
                ReDim oResp.stMCXBaseData(99)
                ' The ledger balance is set once and travels in every packet, because only the row
                ' array is reset between sends.
                oResp.LedgerBal = oclientDetails.LedgerBal
                Dim dt As Data.DataTable = oclientDetails.dtClientData
                Dim i As Int32 = 0
                ' i is the next free slot in the current packet and j is the row. A packet goes
                ' out as soon as slot 99 is filled, so each full packet holds exactly 100 rows.
                For j As Int32 = 0 To dt.Rows.Count - 1
                    ' Slot 99 is the last one: the row is written there and the packet is sent at
                    ' once, so i never reaches 100.
                    If i = 99 Then
                        IsPartialPkt = False
                        ' Pktcount is the number of packets still to come after this one. Tracing
                        ' 250 rows: the packet ending at row 99 carries 2, the one ending at row
                        ' 199 carries 1, and the final 50-row packet carries 0.
                        PktsCount = PktsCount - 1
                        oResp.Pktcount = PktsCount
                        ' The row is written before the send so that slot 99 is included;
                        ' ConvertDtSttoStruMCX is passed the packet, the row and the slot index i.
                        ConvertDtSttoStruMCX(oResp, dt.Rows(j), i, False)

                        If segment = "MCX" Then
                            SendData2Clients(oResp, MessageCodes.MCXClPosnwithBOD, SocketID)
                        ElseIf segment = "MXU" Then
                            SendData2Clients(oResp, MessageCodes.MCXCurrencyClPosnWithBOD, SocketID)
                        End If

                        ' ReDim without Preserve gives a fresh array of default entries, so a
                        ' final partial packet does not repeat rows from the previous full packet
                        ' in its unused slots.
                        ReDim oResp.stMCXBaseData(99)
                        i = 0
                    Else
                        ' Set whenever a row goes into a slot below 99, so it stays True only if
                        ' rows remain after the last full packet. With exactly 200 rows it ends
                        ' False and no extra packet is sent.
                        IsPartialPkt = True
                        ConvertDtSttoStruMCX(oResp, dt.Rows(j), i, False)
                        i = i + 1
                    End If
                Next
                ' The leftover packet holds rows in slots 0 to i-1, and by the countdown above it
                ' always carries Pktcount 0, marking it as the last.
                If IsPartialPkt = True Then ' Send Pending Packet

                    PktsCount = PktsCount - 1
                    oResp.Pktcount = PktsCount

                    If segment = "MCX" Then
                        SendData2Clients(oResp, MessageCodes.MCXClPosnwithBOD, SocketID)
                    ElseIf segment = "MXU" Then
                        SendData2Clients(oResp, MessageCodes.MCXCurrencyClPosnWithBOD, SocketID)
                    End If

                End If
            Else
                ' Business-layer failures are reported with their own message under the request's
                ' message code, not under the reply codes used for data.
                SendErrorMsg(SocketID, oFResp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ' For a segment other than MCX or MXU, temp stays empty, so the message has a double
            ' space where the segment name would be.
            ErrorLog(ex)
            Dim temp As String = ""
            If segment = "MCX" Then
                temp = "MCX"
            ElseIf segment = "MXU" Then
                temp = "MCX Currency"
            End If
            SendErrorMsg(SocketID, "Unable to Process " + temp + " Client Position With BOD Request", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Dealer-wise combined variant. The business layer returns a bare DataTable, so LedgerBal
    ''' keeps its default, no grid line is written and no segment is involved. The packet layout and
    ''' countdown match the client handler.
    ''' </summary>
    Public Sub ProcessDealerwiseClCombinedRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Int32, ByVal MsgCd As MessageCodes)

        Dim oFResp As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim oRequest As New stDealerIDRequest
            oRequest = Bytes2Struct(Bytes2Process, oRequest.GetType())
            oFResp = g_oBusLogic.GetDealerWiseIntradayCombined(oRequest)
            If oFResp.bStatus = True Then
                Dim dt As New DataTable
                dt = oFResp.oRetObject
                Dim IsPartialPkt As Boolean = False
                Dim oResp As New stMCXClientPosnResponse
                ' Same rounding as the client handler: 101 rows give 2 packets, sent with Pktcount
                ' 1 and then 0.
                Dim PktsCount As Int32 = Math.Ceiling(dt.Rows.Count / 100)
                oResp.Pktcount = PktsCount
                ReDim oResp.stMCXBaseData(99)
                Dim i As Int32 = 0
                For j As Int32 = 0 To dt.Rows.Count - 1
                    If i = 99 Then
                        IsPartialPkt = False
                        PktsCount = PktsCount - 1
                        oResp.Pktcount = PktsCount
                        ConvertDtSttoStruMCX(oResp, dt.Rows(j), i, False)
                        ' Every packet for this request uses one fixed reply code.
                        SendData2Clients(oResp, MessageCodes.DealerwiseClCombined, SocketID)
                        ReDim oResp.stMCXBaseData(99)
                        i = 0
                    Else
                        IsPartialPkt = True
                        ConvertDtSttoStruMCX(oResp, dt.Rows(j), i, False)
                        i = i + 1
                    End If
                Next
                If IsPartialPkt = True Then ' Send Pending Packet

                    PktsCount = PktsCount - 1
                    oResp.Pktcount = PktsCount
                    SendData2Clients(oResp, MessageCodes.DealerwiseClCombined, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, oFResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' The generic message does not name the request that failed.
            SendErrorMsg(SocketID, "Unable to Process ", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow and the same business call as ProcessMCXClientPosnBODRequest. Only the reply codes
    ''' chosen for MCX and MXU differ.
    ''' </summary>
    Public Sub ProcessMCXClientPosnBODNewRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Int32, ByVal segment As String, ByVal Msgcd As MessageCodes)
        Dim oFResp As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim oRequest As New ClientPosnRequest
            oRequest = Bytes2Struct(Bytes2Process, oRequest.GetType())
            oRequest.Segment = segment.Trim
            oFResp = g_oBusLogic.GetCommodityClPosnBod(oRequest)

            If segment.Trim = "MCX" Then
                UpdateGrid(SocketID, "MCX BOD Posn Req For " + oRequest.ClientCode.Trim, , , "")
            ElseIf segment.Trim = "MXU" Then
                UpdateGrid(SocketID, "MCX-SX BOD Posn Req For " + oRequest.ClientCode.Trim, , , "")
            End If

            If oFResp.bStatus = True Then
                Dim oclientDetails As New stClientDetails
                oclientDetails = oFResp.oRetObject
                Dim IsPartialPkt As Boolean = False
                Dim oResp As New stMCXClientPosnResponse
                Dim PktsCount As Int32 = Math.Ceiling(oclientDetails.dtClientData.Rows.Count / 100)
                oResp.Pktcount = PktsCount
                ReDim oResp.stMCXBaseData(99)
                oResp.LedgerBal = oclientDetails.LedgerBal
                Dim dt As Data.DataTable = oclientDetails.dtClientData
                Dim i As Int32 = 0
                For j As Int32 = 0 To dt.Rows.Count - 1
                    If i = 99 Then
                        IsPartialPkt = False
                        PktsCount = PktsCount - 1
                        oResp.Pktcount = PktsCount
                        ConvertDtSttoStruMCX(oResp, dt.Rows(j), i, False)

                        ' Reply codes here come from the New family; the grid text and error text
                        ' are the same as in the older handler.
                        If segment = "MCX" Then
                            SendData2Clients(oResp, MessageCodes.MCXClPosnWithBODNew, SocketID)
                        ElseIf segment = "MXU" Then
                            SendData2Clients(oResp, MessageCodes.MCXSXClPosnWithBODNew, SocketID)
                        End If

                        ReDim oResp.stMCXBaseData(99)
                        i = 0
                    Else
                        IsPartialPkt = True
                        ConvertDtSttoStruMCX(oResp, dt.Rows(j), i, False)
                        i = i + 1
                    End If
                Next
                If IsPartialPkt = True Then ' Send Pending Packet

                    PktsCount = PktsCount - 1
                    oResp.Pktcount = PktsCount

                    If segment = "MCX" Then
                        SendData2Clients(oResp, MessageCodes.MCXClPosnWithBODNew, SocketID)
                    ElseIf segment = "MXU" Then
                        SendData2Clients(oResp, MessageCodes.MCXSXClPosnWithBODNew, SocketID)
                    End If

                End If
            Else
                SendErrorMsg(SocketID, oFResp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Dim temp As String = ""
            If segment = "MCX" Then
                temp = "MCX"
            ElseIf segment = "MXU" Then
                temp = "MCX Currency"
            End If
            SendErrorMsg(SocketID, "Unable to Process " + temp + " Client Position With BOD Request", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Branch-wise variant. The segment is still passed to the lookup, but the grid text, reply
    ''' code and error text are fixed to MCX.
    ''' </summary>
    Public Sub ProcessMCXBRClientPosnBODNewRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Int32, ByVal segment As String, ByVal Msgcd As MessageCodes)
        Dim oFResp As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim oRequest As New ClientPosnRequest
            oRequest = Bytes2Struct(Bytes2Process, oRequest.GetType())
            oRequest.Segment = segment.Trim
            oFResp = g_oBusLogic.GetCommodityClPosnBod(oRequest)
            ' Written before the status check, so failed lookups still show in the grid.
            UpdateGrid(SocketID, "MCX Branch wise BOD Posn Req For " + oRequest.ClientCode.Trim, , , "")


            If oFResp.bStatus = True Then
                Dim oclientDetails As New stClientDetails
                oclientDetails = oFResp.oRetObject
                Dim IsPartialPkt As Boolean = False
                Dim oResp As New stMCXClientPosnResponse
                Dim PktsCount As Int32 = Math.Ceiling(oclientDetails.dtClientData.Rows.Count / 100)
                oResp.Pktcount = PktsCount
                ReDim oResp.stMCXBaseData(99)
                oResp.LedgerBal = oclientDetails.LedgerBal
                Dim dt As Data.DataTable = oclientDetails.dtClientData
                Dim i As Int32 = 0
                For j As Int32 = 0 To dt.Rows.Count - 1
                    If i = 99 Then
                        IsPartialPkt = False
                        PktsCount = PktsCount - 1
                        oResp.Pktcount = PktsCount
                        ConvertDtSttoStruMCX(oResp, dt.Rows(j), i, False)
                        ' There is no segment test here, so packets are sent for any segment value
                        ' that yields a successful lookup.
                        SendData2Clients(oResp, MessageCodes.MCXBRClPosnWithBODNew, SocketID)
                        ReDim oResp.stMCXBaseData(99)
                        i = 0
                    Else
                        IsPartialPkt = True
                        ConvertDtSttoStruMCX(oResp, dt.Rows(j), i, False)
                        i = i + 1
                    End If
                Next
                If IsPartialPkt = True Then ' Send Pending Packet

                    PktsCount = PktsCount - 1
                    oResp.Pktcount = PktsCount
                    SendData2Clients(oResp, MessageCodes.MCXBRClPosnWithBODNew, SocketID)

                End If
            Else
                SendErrorMsg(SocketID, oFResp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Dim temp As String = ""
            temp = "MCX"
            SendErrorMsg(SocketID, "Unable to Process " + temp + " Branch wise Position With BOD Request", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' All-client variant. It uses the same decoding and business call but writes no grid line; MCX
    ''' and MXU map to their own all-client reply codes.
    ''' </summary>
    Public Sub ProcessMCXALLClientPosnBODPosnRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Int32, ByVal segment As String, ByVal msgcd As MessageCodes)
        Dim oFResp As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim oRequest As New ClientPosnRequest
            oRequest = Bytes2Struct(Bytes2Process, oRequest.GetType())
            oRequest.Segment = segment.Trim
            oFResp = g_oBusLogic.GetCommodityClPosnBod(oRequest)
            If oFResp.bStatus = True Then
                Dim oclientDetails As New stClientDetails
                oclientDetails = oFResp.oRetObject
                Dim IsPartialPkt As Boolean = False
                Dim oResp As New stMCXClientPosnResponse
                Dim PktsCount As Int32 = Math.Ceiling(oclientDetails.dtClientData.Rows.Count / 100)
                oResp.Pktcount = PktsCount
                ReDim oResp.stMCXBaseData(99)
                oResp.LedgerBal = oclientDetails.LedgerBal
                Dim dt As Data.DataTable = oclientDetails.dtClientData
                Dim i As Int32 = 0
                For j As Int32 = 0 To dt.Rows.Count - 1
                    If i = 99 Then
                        IsPartialPkt = False
                        PktsCount = PktsCount - 1
                        oResp.Pktcount = PktsCount
                        ConvertDtSttoStruMCX(oResp, dt.Rows(j), i, False)

                        ' As in the single-client handler, a segment other than MCX or MXU gets no
                        ' packets and no error reply.
                        If segment = "MCX" Then
                            SendData2Clients(oResp, MessageCodes.MCXAllClBODPosn, SocketID)
                        ElseIf segment = "MXU" Then
                            SendData2Clients(oResp, MessageCodes.MCXCurrencyAllClBODPosn, SocketID)
                        End If


                        ReDim oResp.stMCXBaseData(99)
                        i = 0
                    Else
                        IsPartialPkt = True
                        ConvertDtSttoStruMCX(oResp, dt.Rows(j), i, False)
                        i = i + 1
                    End If
                Next
                If IsPartialPkt = True Then ' Send Pending Packet

                    PktsCount = PktsCount - 1
                    oResp.Pktcount = PktsCount

                    If segment = "MCX" Then
                        SendData2Clients(oResp, MessageCodes.MCXAllClBODPosn, SocketID)
                    ElseIf segment = "MXU" Then
                        SendData2Clients(oResp, MessageCodes.MCXCurrencyAllClBODPosn, SocketID)
                    End If
                End If
            Else
                SendErrorMsg(SocketID, oFResp.Msg, msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Dim temp As String = ""
            If segment = "MCX" Then
                temp = "MCX"
            ElseIf segment = "MXU" Then
                temp = "MCX Currency"
            End If
            SendErrorMsg(SocketID, "Unable to Process " + temp + " All Client Position With BOD Request", msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Like the all-client handler, except that only MCX sends. For MXU or any other segment the
    ''' rows are fetched and converted, yet nothing is sent and no error is returned.
    ''' </summary>
    Public Sub ProcessMCXALLClientPosnBODPosnNewRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Int32, ByVal segment As String, ByVal msgcd As MessageCodes)
        Dim oFResp As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim oRequest As New ClientPosnRequest
            oRequest = Bytes2Struct(Bytes2Process, oRequest.GetType())
            oRequest.Segment = segment.Trim
            oFResp = g_oBusLogic.GetCommodityClPosnBod(oRequest)
            If oFResp.bStatus = True Then
                Dim oclientDetails As New stClientDetails
                oclientDetails = oFResp.oRetObject
                Dim IsPartialPkt As Boolean = False
                Dim oResp As New stMCXClientPosnResponse
                Dim PktsCount As Int32 = Math.Ceiling(oclientDetails.dtClientData.Rows.Count / 100)
                oResp.Pktcount = PktsCount
                ReDim oResp.stMCXBaseData(99)
                oResp.LedgerBal = oclientDetails.LedgerBal
                Dim dt As Data.DataTable = oclientDetails.dtClientData
                Dim i As Int32 = 0
                For j As Int32 = 0 To dt.Rows.Count - 1
                    If i = 99 Then
                        IsPartialPkt = False
                        PktsCount = PktsCount - 1
                        oResp.Pktcount = PktsCount
                        ConvertDtSttoStruMCX(oResp, dt.Rows(j), i, False)

                        If segment = "MCX" Then
                            ' Both full and leftover packets use the same MCXAllPosnNew code.
                            SendData2Clients(oResp, MessageCodes.MCXAllPosnNew, SocketID)
                        End If


                        ReDim oResp.stMCXBaseData(99)
                        i = 0
                    Else
                        IsPartialPkt = True
                        ConvertDtSttoStruMCX(oResp, dt.Rows(j), i, False)
                        i = i + 1
                    End If
                Next
                If IsPartialPkt = True Then ' Send Pending Packet

                    PktsCount = PktsCount - 1
                    oResp.Pktcount = PktsCount

                    If segment = "MCX" Then
                        SendData2Clients(oResp, MessageCodes.MCXAllPosnNew, SocketID)
                    End If
                End If
            Else
                SendErrorMsg(SocketID, oFResp.Msg, msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Dim temp As String = ""
            ' Only MCX gets a name in the error text; every other segment leaves temp empty.
            If segment = "MCX" Then
                temp = "MCX"
            End If
            SendErrorMsg(SocketID, "Unable to Process " + temp + " All Client Position With BOD Request", msgcd)
        End Try
    End Sub
End Module
