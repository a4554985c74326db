' Answers client requests for net margin, AZ category and branch obligation data. Each handler
' asks g_oBusLogic for a DataTable and copies its rows into a fixed-size array inside a response
' structure. It sends that array to the requesting socket through SendData2Clients in chunks, one
' chunk per full array. Money values are multiplied by 100 and carried as Long. The last chunk is
' always sent after the row loop with an end marker (Pktcount/PktCount 0 or SendComplete 1), so
' the client knows the stream has ended. A business-layer failure or an exception is reported to
' the same socket through SendErrorMsg.
Imports ClassLibrary
Imports ClientServer
Imports System.Math
Imports xHawkEyeDataLayer
Imports xHawkEyeStructures
Imports PointerStructures
Imports RMS

Partial Module mdlReq_xHawkEye

#Region "Margin Process "

    ''' <summary>
    ''' Sends one client report either to every socket in g_slClientReportReqHO (iSocketID = -1) or
    ''' to the single socket given.
    ''' </summary>
    Private Sub SendClientData2HO(ByVal oClientReportResData As mdlStructures.ClientReportRes, ByVal sMessageCode As mdlStructures.MessageCodes, ByVal iSocketID As Integer)
        Try
            ' The empty-list guard also covers the single-socket case, so nothing is sent to
            ' iSocketID when g_slClientReportReqHO is Nothing or empty.
            If (IsNothing(g_slClientReportReqHO) = False AndAlso g_slClientReportReqHO.Count >= 1) Then
                If iSocketID = -1 Then
                    For iCounter As Integer = 0 To g_slClientReportReqHO.Count - 1
                        ' The per-socket Try lets the broadcast continue to the remaining sockets
                        ' after one send throws; that failure is only logged.
                        Try
                            SendData2Clients(oClientReportResData, sMessageCode, g_slClientReportReqHO.Item(iCounter))
                        Catch ex As Exception
                            ErrorLog(ex)
                        End Try
                    Next
                Else
                    SendData2Clients(oClientReportResData, sMessageCode, iSocketID)
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' In broadcast mode iSocketID is -1, and that is the value this error message is
            ' addressed to.
            SendErrorMsg(iSocketID, " Error sending Client Reports data.", sMessageCode)
        End Try
    End Sub


    ''' <summary>
    ''' Streams the net margin rows for one branch and user type, with 125 rows per packet.
    ''' </summary>
    Public Sub ProcessNetMarginBrWiseRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Dim stNetMarginRequest As New mdlStructures.NetMarginBrWiseRequest
        Try

            stNetMarginRequest = CType(Bytes2Struct(Bytes2Process, stNetMarginRequest.GetType), mdlStructures.NetMarginBrWiseRequest)
            Dim dtRet As New DataTable
            ' Both request fields are converted to strings before they reach the business layer.
            Dim tmpResp As FuncResponse = g_oBusLogic.GetBranchNetMargin(stNetMarginRequest.BrCode.ToString, stNetMarginRequest.UsrType.ToString)
            If tmpResp.bStatus Then
                dtRet = CType(tmpResp.oRetObject, DataTable)
                ' The division is floating point, so Ceiling rounds partial packets up; for
                ' example 300 rows gives 300/125 = 2.4, so 3.
                Dim iPktCount As Integer = CInt(Math.Ceiling(dtRet.Rows.Count / 125))

                Dim stNetMarginResponse As New mdlStructures.NetMarginBrWiseResponse
                ' Slots 0 to 124 give one packet's worth of rows.
                ReDim stNetMarginResponse.NetMarginBrWiseData(0 To 124)
                Dim StIndex As Integer
                For irow As Integer = 0 To dtRet.Rows.Count - 1
                    ' The slot wraps per packet, so row 125 goes to slot 0 of the second packet.
                    StIndex = irow Mod 125
                    With stNetMarginResponse.NetMarginBrWiseData(StIndex)
                        ' Columns read by direct indexing must exist, or the exception path sends
                        ' the error message; optional columns go through the IfColExists helpers.
                        .ClientCode = dtRet.Rows(irow)("ClientCode").ToString()
                        .ClientName = dtRet.Rows(irow)("ClientName").ToString()
                        .ProductCode = getStrDataIFColExists(dtRet.Rows(irow), "ProductCode")
                        .BranchName = getStrDataIFColExists(dtRet.Rows(irow), "BranchID")
                        .RMName = getStrDataIFColExists(dtRet.Rows(irow), "RMNAME")
                        .MACode = dtRet.Rows(irow)("MACode").ToString()
                        .MAName = dtRet.Rows(irow)("MAName").ToString()

                        ' CLng rounds to nearest with ties to even; for example 0.125 becomes
                        ' 12.5, then 12.
                        .FNOPosition = CLng(CDbl(dtRet.Rows(irow)("FNOPosition")) * 100)
                        .FNOMTM = CLng(CDbl(dtRet.Rows(irow)("FNOMTM")) * 100)

                        ' When the column is absent the field keeps the default it got from the
                        ' last ReDim.
                        If (dtRet.Columns.IndexOf("CURRPosition") <> -1) Then .CURRPosition = CLng(CDbl(dtRet.Rows(irow)("CURRPosition")) * 100)

                        If (dtRet.Columns.IndexOf("CURRMTM") <> -1) Then .CURRMTM = CLng(CDbl(dtRet.Rows(irow)("CURRMTM")) * 100)

                        ' ShortMTM, LiqValue and the DP fields are optional columns read through
                        ' the helper before scaling.
                        .ShortMTM = getDecDataIFColExists(dtRet.Rows(irow), "ShortMTM") * 100
                        .ShortSell = CLng(CDbl(dtRet.Rows(irow)("ShortSell")) * 100)
                        .GrossMargin = CLng(CDbl(dtRet.Rows(irow)("GrossMargin")) * 100)
                        .ACat = CLng(CDbl(dtRet.Rows(irow)("ACat")) * 100)
                        ' The ACatAH field is filled from the column named ACatAHC.
                        .ACatAH = CLng(CDbl(dtRet.Rows(irow)("ACatAHC")) * 100)
                        .LedgerBal = CLng(CDbl(dtRet.Rows(irow)("LedgerBal")) * 100)
                        .NetMargin = CLng(CDbl(dtRet.Rows(irow)("NetMargin")) * 100)
                        .ZCat = CLng(CDbl(dtRet.Rows(irow)("ZCat")) * 100)
                        .VCat = CLng(CDbl(dtRet.Rows(irow)("VCat")) * 100)
                        .Released = CLng(CDbl(dtRet.Rows(irow)("Released")) * 100)
                        .ChequesRecd = CLng(CDbl(dtRet.Rows(irow)("ChequesRecd")) * 100)

                        .LiqValue = getDecDataIFColExists(dtRet.Rows(irow), "LiqValue") * 100

                        .DPCallerenA = getDecDataIFColExists(dtRet.Rows(irow), "DPCallerenA") * 100
                        .DPCallerenZ = getDecDataIFColExists(dtRet.Rows(irow), "DPCallerenZ") * 100

                        .DPGlobeA = getDecDataIFColExists(dtRet.Rows(irow), "DPGlobeA") * 100
                        .DPGlobeZ = getDecDataIFColExists(dtRet.Rows(irow), "DPGlobeZ") * 100
                    End With
                    ' A full packet is sent only when more rows follow; the packet holding the
                    ' last row is always sent by the final send below, so it is never sent twice.
                    If (irow + 1) Mod 125 = 0 Then
                        If irow <> dtRet.Rows.Count - 1 Then
                            ' Intermediate packets carry a descending count; for 300 rows the
                            ' packets carry 3, 2 and then 0 on the last packet.
                            stNetMarginResponse.Pktcount = iPktCount
                            iPktCount = iPktCount - 1
                            SendData2Clients(stNetMarginResponse, MessageCodes.NetMarginBranchWise, SocketID)
                            ' Reallocating clears the slots, so a final partial packet has default
                            ' entries after its last row instead of rows left from the previous
                            ' packet.
                            ReDim stNetMarginResponse.NetMarginBrWiseData(0 To 124)
                        End If
                    End If
                Next
                ' This final send happens even with zero rows, giving the client one empty packet
                ' with Pktcount 0.
                stNetMarginResponse.Pktcount = 0
                SendData2Clients(stNetMarginResponse, MessageCodes.NetMarginBranchWise, SocketID)
            Else
                ' The business layer's own message is forwarded with the original request's
                ' message code.
                SendErrorMsg(SocketID, tmpResp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Packets may already have gone out before this error message is sent.
            SendErrorMsg(SocketID, "Unable to Process Branchwise Net Margin Request", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Same chunked stream as the branch-wise handler, but for the whole ClientReq, with 75 rows
    ''' per packet and its own message code.
    ''' </summary>
    Public Sub ProcessNetMarginAllBrWiseRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Dim stclientreq As New mdlStructures.ClientReq
        Try

            stclientreq = CType(Bytes2Struct(Bytes2Process, stclientreq.GetType), mdlStructures.ClientReq)
            Dim dtRet As New DataTable
            Dim tmpResp As FuncResponse = g_oBusLogic.GetAllBranchNetMargin(stclientreq)
            If tmpResp.bStatus Then
                dtRet = CType(tmpResp.oRetObject, DataTable)
                Dim stNetMarginResponse As New mdlStructures.NetMarginAllBrResponse
                ReDim stNetMarginResponse.NetMarginBrWiseData(0 To 74)
                Dim iPktCount As Integer = 0
                Dim iRemainder As Integer
                ' DivRem plus the remainder check is another way to round up; for example 160 rows
                ' gives 2 remainder 10, so 3 packets.
                iPktCount = Math.DivRem(dtRet.Rows.Count, 75, iRemainder)

                If iRemainder >= 1 Then
                    iPktCount = iPktCount + 1
                End If
                Dim index As Integer
                For irow As Integer = 0 To dtRet.Rows.Count - 1
                    index = irow Mod 75
                    With stNetMarginResponse.NetMarginBrWiseData(index)
                        .ClientCode = dtRet.Rows(irow)("ClientCode").ToString()
                        .ClientName = dtRet.Rows(irow)("ClientName").ToString()
                        ' Here BranchId, ProductCode and RMName are read directly, so they are
                        ' required columns, unlike in the branch-wise handler.
                        .BranchName = dtRet.Rows(irow)("BranchId").ToString()
                        .ProductCode = dtRet.Rows(irow)("ProductCode").ToString()
                        .MACode = dtRet.Rows(irow)("MACode").ToString()
                        .MAName = dtRet.Rows(irow)("MAName").ToString()
                        .RMName = dtRet.Rows(irow)("RMName").ToString()
                        .FNOPosition = CLng(CDbl(dtRet.Rows(irow)("FNOPosition")) * 100)
                        .FNOMTM = CLng(CDbl(dtRet.Rows(irow)("FNOMTM")) * 100)
                        ' SHORTMTM, CURRMTM and CURRPosition are optional; when absent they keep
                        ' the default from the last ReDim.
                        If (dtRet.Columns.IndexOf("SHORTMTM") <> -1) Then .ShortMTM = CLng(CDbl(dtRet.Rows(irow)("SHORTMTM")) * 100)
                        .ShortSell = CLng(CDbl(dtRet.Rows(irow)("ShortSell")) * 100)
                        .GrossMargin = CLng(CDbl(dtRet.Rows(irow)("GrossMargin")) * 100)
                        .ACat = CLng(CDbl(dtRet.Rows(irow)("ACat")) * 100)
                        .ACatAH = CLng(CDbl(dtRet.Rows(irow)("ACatAHC")) * 100)
                        .LedgerBal = CLng(CDbl(dtRet.Rows(irow)("LedgerBal")) * 100)
                        .NetMargin = CLng(CDbl(dtRet.Rows(irow)("NetMargin")) * 100)
                        .ZCat = CLng(CDbl(dtRet.Rows(irow)("ZCat")) * 100)
                        .VCat = CLng(CDbl(dtRet.Rows(irow)("VCat")) * 100)
                        .Released = CLng(CDbl(dtRet.Rows(irow)("Released")) * 100)
                        .ChequesRecd = CLng(CDbl(dtRet.Rows(irow)("ChequesRecd")) * 100)
                        .LiqValue = getDecDataIFColExists(dtRet.Rows(irow), "LiqValue") * 100
                        .DPCallerenA = getDecDataIFColExists(dtRet.Rows(irow), "DPCallerenA") * 100
                        .DPCallerenZ = getDecDataIFColExists(dtRet.Rows(irow), "DPCallerenZ") * 100
                        .DPGlobeA = getDecDataIFColExists(dtRet.Rows(irow), "DPGlobeA") * 100
                        .DPGlobeZ = getDecDataIFColExists(dtRet.Rows(irow), "DPGlobeZ") * 100
                        If (dtRet.Columns.IndexOf("CURRMTM") <> -1) Then .CURRMTM = CLng(CDbl(dtRet.Rows(irow)("CURRMTM")) * 100)
                        If (dtRet.Columns.IndexOf("CURRPosition") <> -1) Then .CURRPosition = CLng(CDbl(dtRet.Rows(irow)("CURRPosition")) * 100)
                    End With
                    ' Sends each full packet of 75 only when rows remain, leaving the last packet
                    ' to the send after the loop.
                    If (irow + 1) Mod 75 = 0 Then
                        If irow <> dtRet.Rows.Count - 1 Then
                            stNetMarginResponse.Pktcount = iPktCount
                            iPktCount = iPktCount - 1
                            SendData2Clients(stNetMarginResponse, MessageCodes.NetMarginAllBranchWise, SocketID)
                            ReDim stNetMarginResponse.NetMarginBrWiseData(0 To 74)
                        End If
                    End If
                Next
                ' The end marker is 0 here as well, including the empty-result case.
                stNetMarginResponse.Pktcount = 0
                SendData2Clients(stNetMarginResponse, MessageCodes.NetMarginAllBranchWise, SocketID)
            Else
                SendErrorMsg(SocketID, tmpResp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Branchwise Net Margin Request", Msgcd)
        End Try
    End Sub


#End Region

#Region "AZCat"

    ''' <summary>
    ''' Streams one client's AZ category positions, with 20 records per packet, marking the end
    ''' through SendComplete instead of a count.
    ''' </summary>
    Public Sub ProcessAZCatRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Dim stClientCode As New mdlStructures.AZCatRequest
        Try

            stClientCode = CType(Bytes2Struct(Bytes2Process, stClientCode.GetType), mdlStructures.AZCatRequest)
            Dim tmpResp As FuncResponse = g_oBusLogic.GetAZCat(stClientCode.ClientCode.ToString)
            ' The request is recorded in the grid before the business result is checked, so failed
            ' requests also appear.
            mdlCommon.UpdateGrid(SocketID, "AZ Cat Req For Client: " & stClientCode.ClientCode.ToString, "", "", "")

            If tmpResp.bStatus Then
                Dim dtClientData As DataTable = CType(tmpResp.oRetObject, DataTable)
                'Prepare and send response Data
                Dim stAZCatResponseData As New mdlStructures.AZCatResponse
                ReDim stAZCatResponseData.AZCatData(0 To 19)

                For Index As Integer = 0 To dtClientData.Rows.Count - 1
                    'Every packet carries at most 20 records, as 8KB is the limit
                    With stAZCatResponseData.AZCatData(Index Mod 20)
                        .ClientCode = dtClientData.Rows(Index)("ClientCode").ToString()
                        .ScripCode = dtClientData.Rows(Index)("ScripCode").ToString()
                        ' Column names such as ScripCodeNSe and Exch must match the returned table
                        ' as written.
                        .ScripCodeNSE = dtClientData.Rows(Index)("ScripCodeNSe").ToString()
                        .Exchange = dtClientData.Rows(Index)("Exch").ToString()
                        .AZCat = dtClientData.Rows(Index)("AZCat").ToString()
                        .NetPosn = CLng(CDbl(dtClientData.Rows(Index)("NetPosn")) * 100)

                        .LastRate = CLng(CDbl(dtClientData.Rows(Index)("LastRate")) * 100)

                        ' AZShort comes from the AShort column, and AZLedger from CashPosnAmt.
                        .AZShort = CLng(CDbl(dtClientData.Rows(Index)("AShort")) * 100)
                        .AZLedger = CLng(CDbl(dtClientData.Rows(Index)("CashPosnAmt")) * 100)

                    End With
                    'Now, Send for every 20 Records
                    If (Index + 1) Mod 20 = 0 Then
                        If Index <> dtClientData.Rows.Count - 1 Then
                            ' SendComplete 0 tells the client more packets follow.
                            stAZCatResponseData.SendComplete = 0
                            SendData2Clients(stAZCatResponseData, MessageCodes.AZCatResponse, SocketID)
                            ReDim stAZCatResponseData.AZCatData(0 To 19)
                        End If
                    End If
                Next
                ' The last packet is marked complete with 1, even when it is an empty packet
                ' because the table had no rows.
                stAZCatResponseData.SendComplete = 1
                SendData2Clients(stAZCatResponseData, MessageCodes.AZCatResponse, SocketID)
            Else
                SendErrorMsg(SocketID, tmpResp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process AZCat Request", Msgcd)
        End Try
    End Sub

#End Region

#Region "Branch Obligation"
    ''' <summary>
    ''' Streams per-branch released amounts from getBranchObligationUni, which takes no arguments,
    ''' with 60 branches per packet.
    ''' </summary>
    Public Sub ProcessObligationBranchRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Try

            Dim tmpResp As FuncResponse = g_oBusLogic.getBranchObligationUni()
            If tmpResp.bStatus Then
                Dim dtBrObligationUni As New DataTable
                dtBrObligationUni = CType(tmpResp.oRetObject, DataTable)

                Dim stBrObligUniResp As New mdlStructures.BrObligationRes
                ReDim stBrObligUniResp.BrObligationData(0 To 59)

                Dim iPktIndex As Integer
                For irow As Integer = 0 To dtBrObligationUni.Rows.Count - 1
                    iPktIndex = irow Mod 60
                    ' Only BranchCode and Released are filled in each slot.
                    With stBrObligUniResp.BrObligationData(iPktIndex)
                        .BranchCode = dtBrObligationUni.Rows(irow)("BranchId").ToString()
                        .Released = CLng(CDbl(dtBrObligationUni.Rows(irow)("Released")) * 100)
                    End With
                    ' Same send-when-full-and-more-rows rule as above, using SendComplete 0 and 1
                    ' as markers.
                    If (irow + 1) Mod 60 = 0 Then
                        If irow <> dtBrObligationUni.Rows.Count - 1 Then
                            stBrObligUniResp.SendComplete = 0
                            SendData2Clients(stBrObligUniResp, MessageCodes.BrObligationUni, SocketID)
                            ReDim stBrObligUniResp.BrObligationData(0 To 59)
                        End If
                    End If
                Next
                stBrObligUniResp.SendComplete = 1
                SendData2Clients(stBrObligUniResp, MessageCodes.BrObligationUni, SocketID)
            Else
                SendErrorMsg(SocketID, tmpResp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Branch Obligation Request", Msgcd)
        End Try

    End Sub

    ''' <summary>
    ''' Streams branch obligation totals for the posted ClientPosnRequest, with 60 rows per packet.
    ''' </summary>
    Public Sub ProcessBranchObligationRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Dim clientreq As New mdlStructures.ClientPosnRequest
        Try
            clientreq = CType(Bytes2Struct(Bytes2Process, clientreq.GetType), mdlStructures.ClientPosnRequest)
            Dim tmpResp As FuncResponse = g_oBusLogic.getBranchObligation(clientreq)
            If tmpResp.bStatus Then
                Dim dtBrObligation As New DataTable
                dtBrObligation = CType(tmpResp.oRetObject, DataTable)
                Dim stBrObligresp As New mdlStructures.stBranchObligResponse
                ReDim stBrObligresp.stObligationData(0 To 59)

                ' The count is set before the loop and reduced before each send; for 150 rows it
                ' starts at 3, so the packets carry 2, 1 and then 0.
                stBrObligresp.PktCount = CInt(Math.Ceiling(dtBrObligation.Rows.Count / 60))
                Dim index As Integer
                For irow As Integer = 0 To dtBrObligation.Rows.Count - 1
                    index = irow Mod 60
                    With stBrObligresp.stObligationData(index)
                        .BranchCode = dtBrObligation.Rows(irow)("BranchId").ToString()
                        .BranchName = dtBrObligation.Rows(irow)("BranchName").ToString()
                        ' Quantities are converted straight to Long without the 100 scaling used
                        ' for the value columns.
                        .BuyQty = CLng(dtBrObligation.Rows(irow)("BuyQty"))
                        .BuyValue = CLng(CDbl(dtBrObligation.Rows(irow)("BuyValue")) * 100)
                        .SellQty = CLng(dtBrObligation.Rows(irow)("SellQty"))
                        .SellValue = CLng(CDbl(dtBrObligation.Rows(irow)("SellValue")) * 100)
                        .ObligationValue = CLng(CDbl(dtBrObligation.Rows(irow)("ObligationValue")) * 100)
                    End With
                    If (irow + 1) Mod 60 = 0 Then
                        If irow <> dtBrObligation.Rows.Count - 1 Then
                            stBrObligresp.PktCount = stBrObligresp.PktCount - 1
                            ' The array is sent while full and is reallocated afterwards, so the
                            ' next packet starts with default slots.
                            SendData2Clients(stBrObligresp, MessageCodes.BranchObligation, SocketID)
                            ReDim stBrObligresp.stObligationData(0 To 59)
                        End If

                    End If
                Next
                ' The final packet always carries PktCount 0, whether it is full, partial or
                ' empty.
                stBrObligresp.PktCount = 0
                SendData2Clients(stBrObligresp, MessageCodes.BranchObligation, SocketID)

            Else
                SendErrorMsg(SocketID, tmpResp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Branch Obligation Request", Msgcd)
        End Try
    End Sub

#End Region

End Module
