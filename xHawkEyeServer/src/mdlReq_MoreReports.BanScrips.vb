' Handles several report requests from socket clients: each handler turns the raw request bytes
' into a ClientPosnRequest, asks g_oBusLogic for a DataTable, and streams the rows back to the
' requesting socket in fixed-size packets. All six handlers share one paging scheme: a reusable
' array of 150, 100 or 50 entries is filled slot by slot, sent whenever it is full and more rows
' follow, and then replaced with a fresh array. PktCount starts as the number of packets needed
' and is decremented before each intermediate send, so it tells the client how many packets are
' still to come, and the last packet goes out with 0. When the business call reports failure, or
' anything throws, the client gets an error message under the message code it sent.
Imports System
Imports System.Data.SqlClient
Imports xHawkEyeStructures.mdlStructures
Imports System.Data
Imports ClientServer.mdlCommon
Imports ClassLibrary
Imports PointerStructures.xHawkEye.Pointers
Imports ClassLibrary.mdlCommon
Partial Public Module mdlReq_MoreReports

#Region "Request Methods.."
    ''' <summary>
    ''' Sends per-client scrip open-interest rows in packets of 150 under REQ_SCRIPWISEOPNINTDTLS,
    ''' whatever MsgCd was passed in; MsgCd is used only for error replies.
    ''' </summary>
    Public Sub ProcessScripWiseOpenInterestDetailsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)

        ' Created before the Try so the Catch block can still read oResp.Msg when the failure
        ' happens before the business call returns.
        Dim oResp As FuncResponse = New FuncResponse
        Try
            Dim oClPosnReq As New ClientPosnRequest
            ' The byte layout is read as a ClientPosnRequest; the instance created above only
            ' supplies the target type.
            oClPosnReq = Bytes2Struct(Bytes2Process, oClPosnReq.GetType())
            oResp = g_oBusLogic.GetScripWiseOpenInterestDetailsData(oClPosnReq)

            If oResp.bStatus Then
                Dim oDt As DataTable = oResp.oRetObject
                Dim oSend As New stClientPositionDataResponse
                Dim _intPtr As Integer

                ' 150 slots, indexed 0 to 149; every packet carries the whole array, so unused
                ' slots go out with default values.
                ReDim oSend.stClPosnData(149)

                ' Worked example: 320 rows gives Ceiling(2.13) = 3; the sends then carry 2, 1 and
                ' finally 0.
                oSend.Pktcount = Math.Ceiling(oDt.Rows.Count / 150)


                For intCnt As Integer = 0 To oDt.Rows.Count - 1
                    ' Slot within the current packet; row 150 lands back in slot 0 of the fresh
                    ' array.
                    _intPtr = intCnt Mod 150

                    With oSend.stClPosnData(_intPtr)
                        .ClientCode = oDt.Rows(intCnt)("ClientCode")
                        .NSEScripCode = oDt.Rows(intCnt)("ScripCodeNSE")
                        .SymbolSeries = oDt.Rows(intCnt)("SymbolSeries")
                        .BOD = oDt.Rows(intCnt)("BOD")
                        .Rate = oDt.Rows(intCnt)("Rate")
                        .BuyQty = oDt.Rows(intCnt)("BuyQty")
                        .BuyAvgRate = oDt.Rows(intCnt)("BuyAvgRate")
                        .SellQty = oDt.Rows(intCnt)("SellQty")
                        .SellAvgRate = oDt.Rows(intCnt)("SellAvgRate")
                        .LastRate = oDt.Rows(intCnt)("LastRate")

                        ' The margin fields are filled only when the result table has the span
                        ' margin column; ExposureMgn is read under the same check, and both are
                        ' otherwise left at their defaults.
                        If oDt.Rows(intCnt).Table.Columns.IndexOf("SpanMgn") <> -1 Then
                            ' A database null margin is sent as 0 rather than assigned, since
                            ' assigning DBNull to the field would throw.
                            If oDt.Rows(intCnt)("SPANMgn") Is Convert.DBNull Then
                                .SPANMgn = 0
                            Else
                                .SPANMgn = oDt.Rows(intCnt)("SPANMgn")
                            End If

                            If oDt.Rows(intCnt)("ExposureMgn") Is Convert.DBNull Then
                                .ExposureMgn = 0
                            Else
                                .ExposureMgn = oDt.Rows(intCnt)("ExposureMgn")
                            End If
                        End If

                    End With

                    ' A packet is sent only after its 150th slot is filled and at least one row
                    ' remains; with exactly 300 rows the count goes 2, 1 at row 149, and rows 150
                    ' to 299 wait for the final send below.
                    If ((intCnt + 1) Mod 150) = 0 Then
                        If intCnt <> oDt.Rows.Count - 1 Then
                            oSend.Pktcount = oSend.Pktcount - 1
                            SendData2Clients(oSend, MessageCodes.REQ_SCRIPWISEOPNINTDTLS, SocketID)
                            ' A fresh array keeps rows from the previous packet out of the
                            ' trailing slots of a short last packet.
                            ReDim oSend.stClPosnData(149)
                        End If
                    End If
                Next

                ' With zero rows the loop is skipped and one empty packet with count 0 is still
                ' sent, so the client receives a terminating packet.
                oSend.Pktcount = 0
                SendData2Clients(oSend, MessageCodes.REQ_SCRIPWISEOPNINTDTLS, SocketID)
            Else
                ' The business layer's own message is passed back under the client's message code.
                SendErrorMsg(SocketID, oResp.Msg, MsgCd)
            End If

        Catch ex As Exception
            ' Exceptions are logged, then reported to the client with whatever message oResp holds
            ' at that point.
            ErrorLog(ex)
            SendErrorMsg(SocketID, oResp.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the ban scrip list in packets of 100; the reply message code depends on sSegment, and
    ''' any value other than "All" or "Trd" means no data packet is sent at all.
    ''' </summary>
    Public Sub ProcessBanScripsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sSegment As String, ByVal Msgcd As MessageCodes)

        Dim oResp As FuncResponse = New FuncResponse

        Try
            Dim oClPosnReq As New ClientPosnRequest
            oClPosnReq = Bytes2Struct(Bytes2Process, oClPosnReq.GetType())
            ' The trimmed segment goes to the business layer, while the code-selection checks
            ' below compare sSegment exactly as passed.
            oResp = g_oBusLogic.GetBanScrips(sSegment.Trim, oClPosnReq)


            If oResp.bStatus Then
                Dim odt As New DataTable
                odt = oResp.oRetObject
                Dim oSend As New stIlliquidscripsResponse
                Dim intPtr As Integer

                ReDim oSend.stIllScripData(99)
                ' For example, 250 rows gives 3; packets carry 2, 1 and then 0 with rows 200 to
                ' 249.
                oSend.PktCount = Math.Ceiling(odt.Rows.Count / 100)

                For intCnt As Integer = 0 To odt.Rows.Count - 1
                    intPtr = intCnt Mod 100

                    With oSend.stIllScripData(intPtr)
                        ' ToString turns a database null into an empty string, and Trim drops
                        ' padding from fixed-width columns.
                        .ScripCode = odt.Rows(intCnt)("ScripCode").ToString.Trim
                        .SymbolSeries = odt.Rows(intCnt)("ScripName").ToString.Trim
                    End With

                    If (intCnt + 1) Mod 100 = 0 Then
                        If intCnt <> odt.Rows.Count - 1 Then
                            oSend.PktCount = oSend.PktCount - 1
                            ' "All" replies under REQ_BANSCRIPS and "Trd" under REQ_BANSCRIPS_TRD;
                            ' the same choice is repeated for the final packet.
                            If sSegment = "All" Then
                                SendData2Clients(oSend, MessageCodes.REQ_BANSCRIPS, SocketID)
                            ElseIf sSegment = "Trd" Then
                                SendData2Clients(oSend, MessageCodes.REQ_BANSCRIPS_TRD, SocketID)
                            End If

                            ReDim oSend.stIllScripData(99)
                        End If
                    End If
                Next

                ' The final packet, possibly partly filled or empty, closes the sequence with
                ' count 0.
                oSend.PktCount = 0
                If sSegment = "All" Then
                    SendData2Clients(oSend, MessageCodes.REQ_BANSCRIPS, SocketID)
                ElseIf sSegment = "Trd" Then
                    SendData2Clients(oSend, MessageCodes.REQ_BANSCRIPS_TRD, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, oResp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oResp.Msg, Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends trades in banned scrips in packets of 50 under REQ_BANSCRIPSTRADES.
    ''' </summary>
    Public Sub ProcessBanScripsTradesRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)

        ' Not created here; the Catch block therefore sends a fixed message instead of reading
        ' oResp.Msg.
        Dim oResp As FuncResponse
        Try
            Dim oClPosnReq As New ClientPosnRequest
            oClPosnReq = Bytes2Struct(Bytes2Process, oClPosnReq.GetType())
            oResp = g_oBusLogic.GetBanScripsTrades(oClPosnReq)


            If oResp.bStatus Then
                Dim odt As New DataTable
                odt = oResp.oRetObject
                Dim oSend As New TradePositionRes
                Dim intPtr As Integer

                ReDim oSend.TradePos(49)
                ' For example, 120 rows gives Ceiling(2.4) = 3 packets of 50, 50 and 20 rows.
                oSend.Pktcount = Math.Ceiling(odt.Rows.Count / 50)

                For intCnt As Integer = 0 To odt.Rows.Count - 1
                    intPtr = intCnt Mod 50
                    ' The text fields go through ToString so a database null becomes an empty
                    ' string instead of throwing.
                    oSend.TradePos(intPtr).Branchcode = odt.Rows(intCnt)("BranchId").ToString
                    oSend.TradePos(intPtr).ClientCode = odt.Rows(intCnt)("ClientCode").ToString
                    oSend.TradePos(intPtr).ScripCode = odt.Rows(intCnt)("ScripCode").ToString
                    oSend.TradePos(intPtr).ScripCodeNse = odt.Rows(intCnt)("ScripCodeNse").ToString
                    oSend.TradePos(intPtr).SymbolSeries = odt.Rows(intCnt)("SymbolSeries").ToString
                    oSend.TradePos(intPtr).Series = odt.Rows(intCnt)("Series").ToString
                    ' These fields are assigned without ToString, so a null or unconvertible value
                    ' throws and ends in the Catch reply.
                    oSend.TradePos(intPtr).Buysell = odt.Rows(intCnt)("Buysell")
                    oSend.TradePos(intPtr).TradedQty = odt.Rows(intCnt)("TradeQty")
                    ' The price is sent multiplied by 100, so 12.35 becomes 1235.
                    oSend.TradePos(intPtr).TradePrice = CDbl(odt.Rows(intCnt)("TrdPrice")) * 100
                    oSend.TradePos(intPtr).OrderNo = odt.Rows(intCnt)("OrderNo")
                    ' The order time is sent as the value SecondsFrom1980 returns for it.
                    oSend.TradePos(intPtr).Ordertime = SecondsFrom1980(odt.Rows(intCnt)("Ordertime"))
                    oSend.TradePos(intPtr).TradeNo = odt.Rows(intCnt)("TradeNo")
                    oSend.TradePos(intPtr).TerminalID = odt.Rows(intCnt)("TerminalID")

                    If ((intCnt + 1) Mod 50) = 0 Then
                        If intCnt <> odt.Rows.Count - 1 Then
                            oSend.Pktcount = oSend.Pktcount - 1
                            SendData2Clients(oSend, MessageCodes.REQ_BANSCRIPSTRADES, SocketID)
                            ReDim oSend.TradePos(49)
                        End If
                    End If
                Next

                oSend.Pktcount = 0
                SendData2Clients(oSend, MessageCodes.REQ_BANSCRIPSTRADES, SocketID)
            Else
                SendErrorMsg(SocketID, oResp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Any exception yields this fixed text rather than a business-layer message.
            SendErrorMsg(SocketID, "Unable to Process Illquid Scrips Trades Request", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends per-client ban scrip position summaries in packets of 100 under REQ_BANSCRIPSUMMARY,
    ''' reusing the ban scrip response structure with more of its fields filled.
    ''' </summary>
    Public Sub ProcessBanScripsummaryRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)

        Dim oResp As New FuncResponse

        Try

            Dim oClPosnReq As New ClientPosnRequest
            oClPosnReq = Bytes2Struct(Bytes2Process, oClPosnReq.GetType())
            oResp = g_oBusLogic.BanScripsummary(oClPosnReq)

            If oResp.bStatus Then
                Dim odt As New DataTable
                odt = oResp.oRetObject
                Dim oSend As New stIlliquidscripsResponse
                Dim intPtr As Integer

                ReDim oSend.stIllScripData(99)
                oSend.PktCount = Math.Ceiling(odt.Rows.Count / 100)

                For intCnt As Integer = 0 To odt.Rows.Count - 1
                    intPtr = intCnt Mod 100

                    With oSend.stIllScripData(intPtr)
                        ' Values are assigned directly, so a database null in any of these columns
                        ' throws and the client receives the fixed error text.
                        .ClientCode = odt.Rows(intCnt)("ClientCode")
                        .ScripCode = odt.Rows(intCnt)("ScripCode")
                        .ScripCodeNse = odt.Rows(intCnt)("ScripCodeNse")
                        .SymbolSeries = odt.Rows(intCnt)("SymbolSeries")
                        .Exch = odt.Rows(intCnt)("Exch")
                        .BOD = odt.Rows(intCnt)("BOD")
                        .BuyQty = odt.Rows(intCnt)("BuyQty")
                        ' Buy and sell prices are multiplied by 100 before sending, so 45.5
                        ' becomes 4550.
                        .BuyAvgRate = CDbl(odt.Rows(intCnt)("BuyPrice")) * 100
                        .SellQty = odt.Rows(intCnt)("SellQty")
                        .SellAvgRate = CDbl(odt.Rows(intCnt)("Sellprice")) * 100
                        .NetQty = odt.Rows(intCnt)("NetQty")
                        ' NetAmt is scaled by 100 and then converted to a whole number, so 10.6
                        ' becomes 1060.
                        .NetAmt = CLng(CDbl(odt.Rows(intCnt)("NetAmt")) * 100)
                        .ExchQty = odt.Rows(intCnt)("ExchQty")
                        ' The percentage is scaled the same way, so 12.5 becomes 1250.
                        .QtyPerC = CDbl(odt.Rows(intCnt)("Perc")) * 100
                        .TerminalID = odt.Rows(intCnt)("TerminalID")
                        ' NetIncDec is optional; when the result has no such column the field
                        ' keeps its default.
                        If odt.Rows(intCnt).Table.Columns.IndexOf("NetIncDec") <> -1 Then
                            .NetIncDec = odt.Rows(intCnt)("NetIncDec")
                        End If
                    End With

                    If ((intCnt + 1) Mod 100) = 0 Then
                        If intCnt <> odt.Rows.Count - 1 Then
                            oSend.PktCount = oSend.PktCount - 1
                            SendData2Clients(oSend, MessageCodes.REQ_BANSCRIPSUMMARY, SocketID)
                            ReDim oSend.stIllScripData(99)
                        End If
                    End If
                Next

                oSend.PktCount = 0

                SendData2Clients(oSend, MessageCodes.REQ_BANSCRIPSUMMARY, SocketID)
            Else
                SendErrorMsg(SocketID, oResp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Failures after the business call produce this fixed message in place of oResp.Msg.
            SendErrorMsg(SocketID, "Unable to Process Request for Trades Difference ", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Same packet layout and scaling as the summary handler above, but per scrip: client code, BSE
    ''' scrip code and symbol are not filled, and replies go under REQ_BANSCRIPSUMMARYPRO.
    ''' </summary>
    Public Sub ProcessBanscripProSummaryRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)

        Dim oResp As FuncResponse

        Try

            Dim oClPosnReq As New ClientPosnRequest
            oClPosnReq = Bytes2Struct(Bytes2Process, oClPosnReq.GetType())
            oResp = g_oBusLogic.BanScripProsummary(oClPosnReq)

            If oResp.bStatus Then
                Dim odt As New DataTable
                odt = oResp.oRetObject
                Dim oSend As New stIlliquidscripsResponse
                Dim intPtr As Integer

                ReDim oSend.stIllScripData(99)
                oSend.PktCount = Math.Ceiling(odt.Rows.Count / 100)

                For intCnt As Integer = 0 To odt.Rows.Count - 1
                    intPtr = intCnt Mod 100

                    With oSend.stIllScripData(intPtr)
                        ' Only the NSE scrip code identifies the row here; the other identifier
                        ' slots keep their defaults.
                        .ScripCodeNse = odt.Rows(intCnt)("ScripCodeNse")
                        .Exch = odt.Rows(intCnt)("Exch")
                        .BOD = odt.Rows(intCnt)("BOD")
                        .BuyQty = odt.Rows(intCnt)("BuyQty")
                        .BuyAvgRate = CDbl(odt.Rows(intCnt)("BuyPrice")) * 100
                        .SellQty = odt.Rows(intCnt)("SellQty")
                        .SellAvgRate = CDbl(odt.Rows(intCnt)("Sellprice")) * 100
                        .NetQty = odt.Rows(intCnt)("NetQty")
                        ' As in the summary, NetAmt is multiplied by 100 before being converted
                        ' to a whole number.
                        .NetAmt = CLng(CDbl(odt.Rows(intCnt)("NetAmt")) * 100)
                        .ExchQty = odt.Rows(intCnt)("ExchQty")
                        .QtyPerC = CDbl(odt.Rows(intCnt)("Perc")) * 100
                        .TerminalID = odt.Rows(intCnt)("TerminalID")
                    End With

                    If ((intCnt + 1) Mod 100) = 0 Then
                        If intCnt <> odt.Rows.Count - 1 Then
                            oSend.PktCount = oSend.PktCount - 1
                            ' Intermediate packets are sent under REQ_BANSCRIPSUMMARYPRO, matching
                            ' the final packet below.
                            SendData2Clients(oSend, MessageCodes.REQ_BANSCRIPSUMMARYPRO, SocketID)
                            ReDim oSend.stIllScripData(99)
                        End If
                    End If
                Next

                oSend.PktCount = 0

                SendData2Clients(oSend, MessageCodes.REQ_BANSCRIPSUMMARYPRO, SocketID)
            Else
                SendErrorMsg(SocketID, oResp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Request for Trades Difference ", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends illiquid scrip lists in packets of 100; the four recognised segment values each map to
    ''' their own reply code, and any other value means no data packet is sent.
    ''' </summary>
    Public Sub ProcessIlliquidScripsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sSegment As String, ByVal Msgcd As MessageCodes)

        Dim oResp As FuncResponse = New FuncResponse

        Try
            Dim oClPosnReq As New ClientPosnRequest
            oClPosnReq = Bytes2Struct(Bytes2Process, oClPosnReq.GetType())
            ' The trimmed segment goes to the business layer; the code choice below uses exact
            ' matches on sSegment.
            oResp = g_oBusLogic.GetIlliquidScrips(sSegment.Trim, oClPosnReq)


            If oResp.bStatus Then
                Dim odt As New DataTable
                odt = oResp.oRetObject
                Dim oSend As New stIlliquidscripsResponse
                Dim intPtr As Integer

                ReDim oSend.stIllScripData(99)
                oSend.PktCount = Math.Ceiling(odt.Rows.Count / 100)

                For intCnt As Integer = 0 To odt.Rows.Count - 1
                    intPtr = intCnt Mod 100

                    With oSend.stIllScripData(intPtr)
                        .ScripCode = odt.Rows(intCnt)("ScripCode").ToString.Trim
                        .SymbolSeries = odt.Rows(intCnt)("ScripName").ToString.Trim
                    End With

                    If (intCnt + 1) Mod 100 = 0 Then
                        If intCnt <> odt.Rows.Count - 1 Then
                            oSend.PktCount = oSend.PktCount - 1
                            ' TBA maps to REQ_ILLIQSCRIPS_AIC, TB to REQ_ILLIQSCRIPS_IC, TNA to
                            ' REQ_ILLIQSCRIPS_AISM and TN to REQ_ILLIQSCRIPS_ISM.
                            If sSegment = "TBA" Then
                                SendData2Clients(oSend, MessageCodes.REQ_ILLIQSCRIPS_AIC, SocketID)
                            ElseIf sSegment = "TB" Then
                                SendData2Clients(oSend, MessageCodes.REQ_ILLIQSCRIPS_IC, SocketID)
                            ElseIf sSegment = "TNA" Then
                                SendData2Clients(oSend, MessageCodes.REQ_ILLIQSCRIPS_AISM, SocketID)
                            ElseIf sSegment = "TN" Then
                                SendData2Clients(oSend, MessageCodes.REQ_ILLIQSCRIPS_ISM, SocketID)
                            End If

                            ReDim oSend.stIllScripData(99)
                        End If
                    End If
                Next

                oSend.PktCount = 0
                ' The same mapping is used for the final packet, so a client sees every packet of
                ' one request under a single code.
                If sSegment = "TBA" Then
                    SendData2Clients(oSend, MessageCodes.REQ_ILLIQSCRIPS_AIC, SocketID)
                ElseIf sSegment = "TB" Then
                    SendData2Clients(oSend, MessageCodes.REQ_ILLIQSCRIPS_IC, SocketID)
                ElseIf sSegment = "TNA" Then
                    SendData2Clients(oSend, MessageCodes.REQ_ILLIQSCRIPS_AISM, SocketID)
                ElseIf sSegment = "TN" Then
                    SendData2Clients(oSend, MessageCodes.REQ_ILLIQSCRIPS_ISM, SocketID)
                End If

            Else
                SendErrorMsg(SocketID, oResp.Msg, Msgcd)

            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oResp.Msg, Msgcd)
        End Try
    End Sub


#End Region

End Module
