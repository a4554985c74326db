' Answers client margin and SPAN queries. Each handler unpacks the request bytes into a structure,
' asks g_oBusLogic for a DataTable, and streams its rows back on the same socket in fixed-size
' packets. Each packet's PktCount tells the receiver how many packets still follow, so the last
' one carries 0. Most amount and percentage columns are multiplied by 100 before they are packed.
' When the business call reports failure, or anything throws, the caller's message code goes back
' through SendErrorMsg, after any packets already sent.
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports ClientServer.mdlCommon
Imports System.Data.OleDb
Imports PointerStructures.clsAES
Imports xHawkEyeStructures.mdlStructures
Partial Module mdlReq_xHawkEye
    ''' <summary>
    ''' Sends per-client margin rows in packets of 50 M2MSummary entries. Type chooses the reply
    ''' message code, so one routine serves both the scrip-wise and the all-clients views.
    ''' </summary>
    Public Sub ProcessScripClientMarginRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Type As Short, ByVal MsgCd As MessageCodes)
        Try
            Dim tStruct As ClientPosnRequest
            ' A malformed buffer makes this throw, and the Catch block then reports the generic
            ' error text.
            tStruct = Bytes2Struct(Bytes2Process, tStruct.GetType)

            Dim m_oFuncResp As FuncResponse
            m_oFuncResp = g_oBusLogic.GetScripClientMargin(tStruct)
            If (m_oFuncResp.bStatus = True) Then
                Dim m_dtscripwise As New DataTable
                m_dtscripwise = CType(m_oFuncResp.oRetObject, DataTable)
                Dim tRes As New M2MSummaryRes
                tRes.M2MCFSummary = New M2MSummary(49) {}
                ' Starts as the total packet count and is decremented before each intermediate
                ' send. For example, 120 rows give Ceiling(2.4) = 3, and the packets go out with
                ' PktCount 2, 1 and 0.
                tRes.PktCount = Math.Ceiling(m_dtscripwise.Rows.Count / 50)
                Dim arrIndex As Integer
                For i As Integer = 0 To m_dtscripwise.Rows.Count - 1
                    ' The slot wraps every 50 rows, so row 57 lands in slot 7 of the second
                    ' packet.
                    arrIndex = i Mod 50
                    ' The client code travels in the SymbolSeries field of this reply.
                    tRes.M2MCFSummary(arrIndex).SymbolSeries = m_dtscripwise.Rows(i)("ClientCode").ToString
                    ' Values are scaled by 100, so a SPAN margin of 1234.56 is sent as 123456. A
                    ' DBNull cell makes CDbl throw, which ends the whole reply in the Catch block.
                    tRes.M2MCFSummary(arrIndex).CurrSMgn = CDbl(m_dtscripwise.Rows(i)("SPANMgn")) * 100
                    tRes.M2MCFSummary(arrIndex).CurrEMgn = CDbl(m_dtscripwise.Rows(i)("ExposureMgn")) * 100
                    tRes.M2MCFSummary(arrIndex).SPANHigh = CDbl(m_dtscripwise.Rows(i)("SPANHigh")) * 100
                    tRes.M2MCFSummary(arrIndex).SPANLow = CDbl(m_dtscripwise.Rows(i)("SPANLow")) * 100
                    tRes.M2MCFSummary(arrIndex).ExposureHigh = CDbl(m_dtscripwise.Rows(i)("ExposureHigh")) * 100
                    tRes.M2MCFSummary(arrIndex).ExposureLow = CDbl(m_dtscripwise.Rows(i)("ExposureLow")) * 100

                    ' The columns from here on are optional. IndexOf returns -1 when the table
                    ' lacks one, and the field then keeps its default value.
                    If m_dtscripwise.Columns.IndexOf("ClientName") <> -1 Then
                        tRes.M2MCFSummary(arrIndex).Clientname = m_dtscripwise.Rows(i)("ClientName").ToString
                    End If

                    If m_dtscripwise.Columns.IndexOf("LedBal") <> -1 Then
                        ' CLng rounds to the nearest whole number after scaling, so 1234.567
                        ' becomes 123457.
                        tRes.M2MCFSummary(arrIndex).LedBal = CLng(CDbl(m_dtscripwise.Rows(i)("LedBal")) * 100)
                    End If
                    If m_dtscripwise.Columns.IndexOf("Holding") <> -1 Then
                        tRes.M2MCFSummary(arrIndex).BOD = CLng(CDbl(m_dtscripwise.Rows(i)("Holding")) * 100)
                    End If

                    If m_dtscripwise.Columns.IndexOf("NetHolding") <> -1 Then
                        tRes.M2MCFSummary(arrIndex).NetHold = CLng(CDbl(m_dtscripwise.Rows(i)("NetHolding")) * 100)
                    End If

                    If m_dtscripwise.Columns.IndexOf("Utilization %") <> -1 Then
                        ' Unlike the amounts, the utilization percentage is sent unscaled.
                        tRes.M2MCFSummary(arrIndex).Utilperc = CDbl(m_dtscripwise.Rows(i)("Utilization %"))
                    End If

                    If m_dtscripwise.Columns.IndexOf("BODSpan") <> -1 Then
                        tRes.M2MCFSummary(arrIndex).BODSpan = CLng(CDbl(m_dtscripwise.Rows(i)("BODSpan")) * 100)
                    End If

                    If m_dtscripwise.Columns.IndexOf("BODExp") <> -1 Then
                        tRes.M2MCFSummary(arrIndex).BODExp = CLng(CDbl(m_dtscripwise.Rows(i)("BODExp")) * 100)
                    End If

                    If m_dtscripwise.Columns.IndexOf("FD/BG") <> -1 Then
                        tRes.M2MCFSummary(arrIndex).FDBG = CLng(CDbl(m_dtscripwise.Rows(i)("FD/BG")) * 100)
                    End If

                    If m_dtscripwise.Columns.IndexOf("Branch") <> -1 Then
                        tRes.M2MCFSummary(arrIndex).BranchID = CStr(m_dtscripwise.Rows(i)("Branch"))
                    End If

                    If m_dtscripwise.Columns.IndexOf("Partner") <> -1 Then
                        tRes.M2MCFSummary(arrIndex).Partner = CStr(m_dtscripwise.Rows(i)("Partner"))
                    End If

                    If m_dtscripwise.Columns.IndexOf("Region") <> -1 Then
                        tRes.M2MCFSummary(arrIndex).Region = CStr(m_dtscripwise.Rows(i)("Region"))
                    End If

                    If m_dtscripwise.Columns.IndexOf("SebiMTFDebit") <> -1 Then
                        ' Converted directly, with no scaling by 100.
                        tRes.M2MCFSummary(arrIndex).SebiMTFDebit = CLng(m_dtscripwise.Rows(i)("SebiMTFDebit"))
                    End If

                    ' Reached after every 50th row. The send is skipped when that row is also the
                    ' last one, so the final packet always goes out after the loop with PktCount
                    ' 0. With exactly 100 rows, only row 49 triggers a send here.
                    If (i + 1) Mod 50 = 0 Then
                        If i <> m_dtscripwise.Rows.Count - 1 Then
                            tRes.PktCount = tRes.PktCount - 1
                            ' Type 1 replies as ScripWiseClientMargin. Every other value replies
                            ' as AllClientsMargin.
                            If Type = 1 Then
                                SendData2Clients(tRes, MessageCodes.ScripWiseClientMargin, SocketID)
                            Else
                                SendData2Clients(tRes, MessageCodes.AllClientsMargin, SocketID)
                            End If
                            ' Gives the next packet a fresh, default-filled array. Without it, a
                            ' short final packet would still carry rows left over from the
                            ' previous packet in its unused slots.
                            ReDim tRes.M2MCFSummary(49)
                        End If
                    End If
                Next
                ' Always sends one closing packet, even for an empty table. In that case it holds
                ' 50 default entries, and PktCount is already 0.
                tRes.PktCount = 0
                If Type = 1 Then
                    SendData2Clients(tRes, MessageCodes.ScripWiseClientMargin, SocketID)
                Else
                    SendData2Clients(tRes, MessageCodes.AllClientsMargin, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, m_oFuncResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ' Packets sent before the failure are not recalled, so the client can get partial data
            ' followed by this error.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Scrip Wise Client Margin Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends scrip-wise margins for clients in packets of MaxClientWiseSMgnPkt entries. It uses the
    ''' same counting scheme as the method above, with one message code for every packet.
    ''' </summary>
    Public Sub ProcessClientWiseScripMarginRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim tStruct As ClientPosnRequest
            tStruct = Bytes2Struct(Bytes2Process, tStruct.GetType)


            Dim m_oFuncResp As FuncResponse
            m_oFuncResp = g_oBusLogic.GetClientWiseScripMargin(tStruct)
            If (m_oFuncResp.bStatus = True) Then
                Dim m_dtscripwise As New DataTable
                m_dtscripwise = CType(m_oFuncResp.oRetObject, DataTable)
                Dim tRes As New stClientWiseScripMarginResp
                tRes.ClientWiseSMgn = New ClientWiseScripMargin(MaxClientWiseSMgnPkt - 1) {}
                ' For example, if MaxClientWiseSMgnPkt were 40, then 90 rows would give 3 packets
                ' carrying PktCount 2, 1 and 0.
                tRes.PktCount = Math.Ceiling(m_dtscripwise.Rows.Count / MaxClientWiseSMgnPkt)

                Dim arrIndex As Integer
                For i As Integer = 0 To m_dtscripwise.Rows.Count - 1
                    arrIndex = i Mod MaxClientWiseSMgnPkt

                    tRes.ClientWiseSMgn(arrIndex).clientCode = m_dtscripwise.Rows(i)("ClientCode").ToString
                    tRes.ClientWiseSMgn(arrIndex).SPANMgn = CDbl(m_dtscripwise.Rows(i)("SPANMgn")) * 100
                    tRes.ClientWiseSMgn(arrIndex).ExposureMgn = CDbl(m_dtscripwise.Rows(i)("ExposureMgn")) * 100
                    ' The initial margins are scaled by 100 like the current ones.
                    tRes.ClientWiseSMgn(arrIndex).InitExposureMgn = CDbl(m_dtscripwise.Rows(i)("InitExposureMgn")) * 100
                    tRes.ClientWiseSMgn(arrIndex).InitSPANMgn = CDbl(m_dtscripwise.Rows(i)("InitSPANMgn")) * 100
                    ' Here SymbolSeries holds the scrip name, and the client code has its own
                    ' field.
                    tRes.ClientWiseSMgn(arrIndex).SymbolSeries = m_dtscripwise.Rows(i)("ScripName").ToString

                    If (i + 1) Mod MaxClientWiseSMgnPkt = 0 Then
                        If i <> m_dtscripwise.Rows.Count - 1 Then
                            tRes.PktCount = tRes.PktCount - 1
                            SendData2Clients(tRes, MessageCodes.ClientWiseScripMargin, SocketID)
                            ' Clears the slots so that a shorter final packet carries no rows from
                            ' the previous packet.
                            ReDim tRes.ClientWiseSMgn(MaxClientWiseSMgnPkt - 1)
                        End If
                    End If
                Next
                ' The trailing packet is sent unconditionally, so an empty result still produces
                ' one packet with PktCount 0.
                tRes.PktCount = 0
                SendData2Clients(tRes, MessageCodes.ClientWiseScripMargin, SocketID)
            Else
                SendErrorMsg(SocketID, m_oFuncResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Client Wise Scrip Margin Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Streams a client's margin history in packets of 50. Each entry carries the client code, the
    ''' scaled SPAN and exposure margins, and the row's date value.
    ''' </summary>
    Public Sub ProcessClMgnHistoryRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim tStruct As ClientPosnRequest
            tStruct = Bytes2Struct(Bytes2Process, tStruct.GetType)

            Dim m_oFuncResp As FuncResponse
            m_oFuncResp = g_oBusLogic.GetClientMarginHistoryData(tStruct)
            If (m_oFuncResp.bStatus = True) Then
                Dim m_dtscripwise As New DataTable
                m_dtscripwise = CType(m_oFuncResp.oRetObject, DataTable)
                Dim tRes As New M2MSummaryRes
                tRes.M2MCFSummary = New M2MSummary(49) {}

                tRes.PktCount = Math.Ceiling(m_dtscripwise.Rows.Count / 50)

                Dim arrIndex As Integer
                For i As Integer = 0 To m_dtscripwise.Rows.Count - 1
                    arrIndex = i Mod 50
                    tRes.M2MCFSummary(arrIndex).SymbolSeries = m_dtscripwise.Rows(i)("ClientCode").ToString
                    tRes.M2MCFSummary(arrIndex).CurrSMgn = CDbl(m_dtscripwise.Rows(i)("SPANMgn")) * 100
                    tRes.M2MCFSummary(arrIndex).CurrEMgn = CDbl(m_dtscripwise.Rows(i)("ExposureMgn")) * 100
                    ' DataDt is passed through as an integer without scaling. A value outside the
                    ' Long range or a DBNull cell throws and ends the reply.
                    tRes.M2MCFSummary(arrIndex).DataDt = CLng(m_dtscripwise.Rows(i)("DataDt"))

                    If (i + 1) Mod 50 = 0 Then
                        If i <> m_dtscripwise.Rows.Count - 1 Then
                            tRes.PktCount = tRes.PktCount - 1
                            SendData2Clients(tRes, MessageCodes.MgnHistory, SocketID)
                            ReDim tRes.M2MCFSummary(49)
                        End If
                    End If
                Next
                tRes.PktCount = 0
                SendData2Clients(tRes, MessageCodes.MgnHistory, SocketID)
            Else
                SendErrorMsg(SocketID, m_oFuncResp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Client Margin History Request", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Returns margin history details for one client. The request is read as a TradesRequest, and
    ''' only its trimmed ClientCode reaches the business layer. The packets and message code
    ''' otherwise follow the same 50-entry scheme.
    ''' </summary>
    Public Sub ProcessClMgnHistoryDetailsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim tStruct As TradesRequest
            tStruct = Bytes2Struct(Bytes2Process, tStruct.GetType)

            Dim m_oFuncResp As FuncResponse
            ' Trimming removes the padding from the fixed-width code before the lookup.
            m_oFuncResp = g_oBusLogic.GetClMgnHistoryDetails(tStruct.ClientCode.Trim)
            If (m_oFuncResp.bStatus = True) Then
                Dim m_dtscripwise As New DataTable
                m_dtscripwise = CType(m_oFuncResp.oRetObject, DataTable)
                Dim tRes As New M2MSummaryRes
                tRes.M2MCFSummary = New M2MSummary(49) {}

                tRes.PktCount = Math.Ceiling(m_dtscripwise.Rows.Count / 50)

                Dim arrIndex As Integer
                For i As Integer = 0 To m_dtscripwise.Rows.Count - 1
                    arrIndex = i Mod 50
                    tRes.M2MCFSummary(arrIndex).SymbolSeries = m_dtscripwise.Rows(i)("ClientCode").ToString
                    tRes.M2MCFSummary(arrIndex).CurrSMgn = CDbl(m_dtscripwise.Rows(i)("SPANMgn")) * 100
                    tRes.M2MCFSummary(arrIndex).CurrEMgn = CDbl(m_dtscripwise.Rows(i)("ExposureMgn")) * 100
                    tRes.M2MCFSummary(arrIndex).DataDt = CLng(m_dtscripwise.Rows(i)("DataDt"))

                    If (i + 1) Mod 50 = 0 Then
                        If i <> m_dtscripwise.Rows.Count - 1 Then
                            tRes.PktCount = tRes.PktCount - 1
                            SendData2Clients(tRes, MessageCodes.MgnHistoryDetails, SocketID)
                            ReDim tRes.M2MCFSummary(49)
                        End If
                    End If
                Next
                tRes.PktCount = 0
                SendData2Clients(tRes, MessageCodes.MgnHistoryDetails, SocketID)
            Else
                SendErrorMsg(SocketID, m_oFuncResp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' The failure text matches the one used by ProcessClMgnHistoryRequest, so only Msgcd
            ' tells the client which request failed.
            SendErrorMsg(SocketID, "Unable to Client Margin History Request", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the latest SPAN and exposure figures per scrip in packets of MaxLatestSPANPkt entries.
    ''' It differs from the other handlers in that an empty result sends no data packet at all.
    ''' </summary>
    Public Sub ProcessLatestSPAN(ByVal Bytes2Process() As Byte, SocketID As Integer, Msgcd As MessageCodes)
        Try
            Dim tStruct As stExpData
            tStruct = Bytes2Struct(Bytes2Process, tStruct.GetType())

            Dim m_oFuncResp As FuncResponse
            m_oFuncResp = g_oBusLogic.GetLatestSPAN(tStruct)

            If (m_oFuncResp.bStatus = True) Then

                Dim m_dts As New DataTable
                m_dts = CType(m_oFuncResp.oRetObject, DataTable)

                Dim tRes As New stLatestSPANResponse
                tRes.stLatestSPAN = New stLatestSPANData(MaxLatestSPANPkt - 1) {}

                tRes.PktCount = Math.Ceiling(m_dts.Rows.Count / MaxLatestSPANPkt)

                Dim ArrInd As Integer
                For i As Integer = 0 To m_dts.Rows.Count - 1

                    ArrInd = i Mod MaxLatestSPANPkt

                    With tRes.stLatestSPAN(ArrInd)

                        .ScripCodeNSE = m_dts.Rows(i)("ScripName").ToString
                        ' CUInt throws on a negative or fractional-free overflow value, which ends
                        ' the reply through the Catch block.
                        .ExpiryDt = CUInt(m_dts.Rows(i)("Expiry"))

                        ' The lot size is scaled by 100 like the margin figures.
                        .MktLot = CDbl(m_dts.Rows(i)("LotSize")) * 100
                        .SPANMgnPerc = CDbl(m_dts.Rows(i)("SPANMgnPerc")) * 100
                        .ExpMgnPerc = CDbl(m_dts.Rows(i)("ExpMgnPerc")) * 100
                        .TotalMgnPerc = CDbl(m_dts.Rows(i)("TotalMgnPerc")) * 100

                        .SPANMgnByLot = CDbl(m_dts.Rows(i)("SPANMgnByLot")) * 100
                        .ExpMgnByLot = CDbl(m_dts.Rows(i)("ExpMgnByLot")) * 100
                        .TotalMgnByLot = CDbl(m_dts.Rows(i)("TotalMgnByLot")) * 100


                        .SPANMgnByShare = CDbl(m_dts.Rows(i)("SPANMgnByShare")) * 100
                        .ExpMgnByShare = CDbl(m_dts.Rows(i)("ExpMgnByShare")) * 100
                        .TotalMgnByShare = CDbl(m_dts.Rows(i)("TotalMgnByShare")) * 100

                        ' The MarketMovement column feeds MktMovmentPerc, scaled by 100.
                        .MktMovmentPerc = CDbl(m_dts.Rows(i)("MarketMovement")) * 100

                        ' MktRate is optional and stays at its default when the column is absent.
                        ' The additional-exposure columns below are required.
                        If m_dts.Columns.IndexOf("MktRate") <> -1 Then
                            .MktRate = CDbl(m_dts.Rows(i)("MktRate")) * 100
                        End If

                        .AddExpMgnPerc = CDbl(m_dts.Rows(i)("AddExpMgnPerc")) * 100
                        .AddExpMgnByLot = CDbl(m_dts.Rows(i)("AddExpMgnByLot")) * 100
                        .AddExpMgnByShare = CDbl(m_dts.Rows(i)("AddExpMgnByShare")) * 100
                    End With

                    If (i + 1) Mod MaxLatestSPANPkt = 0 Then
                        If i <> m_dts.Rows.Count - 1 Then
                            tRes.PktCount = tRes.PktCount - 1
                            SendData2Clients(tRes, MessageCodes.LatestSPAN, SocketID)
                            ' Resets the array so the final packet carries only its own rows.
                            ReDim tRes.stLatestSPAN(MaxLatestSPANPkt - 1)
                        End If
                    End If

                Next

                ' After the loop, PktCount is 1 whenever rows remain unsent, and 0 only when the
                ' table had no rows. For example, 0 rows means no packet is sent, 1 row means one
                ' packet with PktCount 0, and 2×MaxLatestSPANPkt rows means one packet in the loop
                ' and one here.
                If tRes.PktCount <> 0 Then
                    tRes.PktCount = 0
                    SendData2Clients(tRes, MessageCodes.LatestSPAN, SocketID)
                End If

            Else

                SendErrorMsg(SocketID, m_oFuncResp.Msg, Msgcd)

            End If
        Catch ex As Exception
            ' Any packets already sent stay sent, and this error message follows them.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Latest SPAN Request", Msgcd)
        End Try
    End Sub

End Module
