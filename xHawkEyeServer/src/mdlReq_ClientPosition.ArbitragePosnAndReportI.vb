' Serves client requests for arbitrage positions and arbitrage reports. Each handler decodes the
' request bytes where it needs them and asks the shared g_oBusLogic object for a DataTable. It
' copies each row into a fixed-size array of records and streams the records back to the
' requesting socket in one or more packets. Each packet carries a Pktcount that counts down toward
' the final packet, so the client knows when the reply is complete. A failed business call or any
' exception is answered through SendErrorMsg under the caller's message code instead of data, and
' exceptions are also passed to ErrorLog.
Imports System.Net.Sockets
Imports xHawkEyeServer.Server
Imports xHawkEyeServer.mdlServer
Imports xHawkEyeStructures.mdlStructures
Imports ClientServer.mdlCommon
Imports ClassLibrary.mdlStructure
Imports ClassLibrary.mdlCommon

Partial Public Module mdlReq_ClientPosition

#Region "ProcessArbitrage"
    ''' <summary>
    ''' Sends one client's cash/FNO arbitrage position in packets of 30 records. For example, 65
    ''' rows give Pktcount values 2, 1 and 0: rows 0 to 29, rows 30 to 59, then rows 60 to 64 in
    ''' slots 0 to 4, with the remaining slots left at their default values.
    ''' </summary>
    Public Sub ProcessArbitrageCashFNOPosn(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim oRetData As New FuncResponse
        Try
            Dim oReq As New ClientPosnRequest

            ' The client code from the decoded request is trimmed before the lookup, so trailing
            ' padding from a fixed-width field does not affect the query.
            oReq = Bytes2Struct(Bytes2Process, oReq.GetType)
            oRetData = g_oBusLogic.GetArbitrageCashFNOPosn(oReq.ClientCode.Trim)
            If oRetData.bStatus Then
                Dim dtArbitrageCashFNOPosn As DataTable = DirectCast(oRetData.oRetObject, DataTable)
                Dim StArbitrageCashFNOPosn As New stClientPositionResponse
                ' Math.Ceiling returns a Double, which is narrowed here to Integer. For example,
                ' 65 / 30 = 2.17 becomes 3 packets. An empty table gives 0.
                Dim PktCount As Integer = Math.Ceiling(dtArbitrageCashFNOPosn.Rows.Count / 30)

                ' The array size of 30, the divisor above and the Mod 30 checks below must stay
                ' equal, or rows would overwrite one another or packets would be cut short.
                StArbitrageCashFNOPosn.stClientPosnRespData = New stClientPosnData(29) {}

                For i As Integer = 0 To dtArbitrageCashFNOPosn.Rows.Count - 1
                    ' This is the row's slot within the packet currently being filled. Row 31, for
                    ' example, goes into slot 1 of the second packet.
                    Dim StIndex As Integer = i Mod 30
                    With StArbitrageCashFNOPosn.stClientPosnRespData(StIndex)
                        .SymbolSeries = CStr(dtArbitrageCashFNOPosn.Rows(i)("ScripCodeNse"))
                        .BuyQty = CLng(dtArbitrageCashFNOPosn.Rows(i)("BuyQty"))
                        ' Prices are sent as whole hundredths. For example, 101.25 becomes 10125,
                        ' and CLng rounds any finer fraction to the nearest unit.
                        .BuyAvgRate = CLng(CDbl(dtArbitrageCashFNOPosn.Rows(i)("BuyPrice")) * 100)
                        .SellQty = CLng(dtArbitrageCashFNOPosn.Rows(i)("SellQty"))
                        .SellAvgRate = CLng(CDbl(dtArbitrageCashFNOPosn.Rows(i)("SellPrice")) * 100)
                    End With

                    ' This is true just after slot 29 is filled, which means the buffer is full.
                    If ((i + 1) Mod 30 = 0) Then
                        ' A full buffer that holds the last row is not sent here. The send after
                        ' the loop sends it with Pktcount 0, so it does not go out twice. With 60
                        ' rows, PktCount starts at 2, row 29 sends 1, row 59 is skipped, and the
                        ' final send carries 0.
                        If i = dtArbitrageCashFNOPosn.Rows.Count - 1 Then Continue For
                        PktCount -= 1
                        StArbitrageCashFNOPosn.Pktcount = PktCount
                        Call SendData2Clients(StArbitrageCashFNOPosn, MessageCodes.ArbCashFNOPosnRes, SocketID)
                        ' ReDim without Preserve creates a fresh array of defaults. This keeps a
                        ' shorter final packet from carrying rows left over from the previous
                        ' packet.
                        ReDim StArbitrageCashFNOPosn.stClientPosnRespData(29)
                    End If
                Next

                ' This final send always happens. With an empty table, PktCount drops from 0 to -1
                ' and a single packet of default records is sent.
                PktCount -= 1
                StArbitrageCashFNOPosn.Pktcount = PktCount
                Call SendData2Clients(StArbitrageCashFNOPosn, MessageCodes.ArbCashFNOPosnRes, SocketID)
            Else
                ' Msgcd is used only for error replies. Successful packets always use
                ' ArbCashFNOPosnRes.
                Call SendErrorMsg(SocketID, oRetData.Msg, Msgcd)
            End If
        Catch ex As Exception
            Call ErrorLog(ex)
            ' oRetData.Msg holds the message of the last assigned response. If the exception
            ' happens after a successful business call, that message comes from the successful
            ' response.
            Call SendErrorMsg(SocketID, oRetData.Msg, Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the all-segment arbitrage position for every client, with no filter taken from the
    ''' request bytes. Records are sent 100 per packet using the same countdown as the cash/FNO
    ''' handler.
    ''' </summary>
    Public Sub ProcessArbitrageAllSegmentPosn(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim oRetData As New FuncResponse
        Try
            oRetData = g_oBusLogic.GetArbitrageAllSegmentPosn()
            If oRetData.bStatus Then
                Dim dtArbitrageAllSegmentPosn As DataTable = DirectCast(oRetData.oRetObject, DataTable)
                Dim StArbitrageAllSegmentPosn As New stAllSegmentPosnRepsonse
                ' For example, 250 rows give 3 packets with Pktcount 2, 1 and 0, and the last
                ' packet holds 50 filled records.
                Dim PktCount As Integer = Math.Ceiling(dtArbitrageAllSegmentPosn.Rows.Count / 100)

                StArbitrageAllSegmentPosn.stAllSegPosnRespData = New stAllSegmentPosnResponseData(99) {}

                For i As Integer = 0 To dtArbitrageAllSegmentPosn.Rows.Count - 1
                    Dim StIndex As Integer = i Mod 100
                    With StArbitrageAllSegmentPosn.stAllSegPosnRespData(StIndex)
                        .ClientCode = CStr(dtArbitrageAllSegmentPosn.Rows(i)("ClientCode"))
                        .BSEScripCode = CStr(dtArbitrageAllSegmentPosn.Rows(i)("ScripCode"))
                        .NSEScripCode = CStr(dtArbitrageAllSegmentPosn.Rows(i)("ScripCodeNSE"))
                        .SymbolSeries = CStr(dtArbitrageAllSegmentPosn.Rows(i)("SymbolSeries"))
                        .BOD = CLng(dtArbitrageAllSegmentPosn.Rows(i)("BOD"))
                        .BCashQty = CLng(dtArbitrageAllSegmentPosn.Rows(i)("BCashQty"))
                        ' Only the three average prices are scaled by 100. BOD, the quantities and
                        ' NETQTY are sent as whole numbers without scaling.
                        .BCashAvgPrice = CLng(CDbl(dtArbitrageAllSegmentPosn.Rows(i)("BCashAvgPrice")) * 100)
                        .NCashQty = CLng(dtArbitrageAllSegmentPosn.Rows(i)("NCashQty"))
                        .NCashAvgPrice = CLng(CDbl(dtArbitrageAllSegmentPosn.Rows(i)("NCashAvgPrice")) * 100)
                        .NFNOQty = CLng(dtArbitrageAllSegmentPosn.Rows(i)("NFNOQty"))
                        .NFNOAvgPrice = CLng(CDbl(dtArbitrageAllSegmentPosn.Rows(i)("NFNOAvgPrice")) * 100)
                        .NETPosnQty = CLng(dtArbitrageAllSegmentPosn.Rows(i)("NETQTY"))
                    End With

                    If ((i + 1) Mod 100 = 0) Then
                        ' As in the 30-record handler, a full final buffer is left for the send
                        ' after the loop, so every row is sent exactly once.
                        If i = dtArbitrageAllSegmentPosn.Rows.Count - 1 Then Continue For
                        PktCount -= 1
                        StArbitrageAllSegmentPosn.Pktcount = PktCount
                        Call SendData2Clients(StArbitrageAllSegmentPosn, MessageCodes.ArbAllSegmentPosnRes, SocketID)
                        ' A fresh array is needed so the trailing slots of a partial final packet
                        ' are empty rather than stale.
                        ReDim StArbitrageAllSegmentPosn.stAllSegPosnRespData(99)
                    End If
                Next

                ' An empty result still produces one packet, with Pktcount -1 and all-default
                ' records.
                PktCount -= 1
                StArbitrageAllSegmentPosn.Pktcount = PktCount
                Call SendData2Clients(StArbitrageAllSegmentPosn, MessageCodes.ArbAllSegmentPosnRes, SocketID)
            Else
                Call SendErrorMsg(SocketID, oRetData.Msg, Msgcd)
            End If
        Catch ex As Exception
            Call ErrorLog(ex)
            Call SendErrorMsg(SocketID, oRetData.Msg, Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends arbitrage report 1 for the decoded request in packets of 100. The whole request
    ''' structure is passed to the business layer rather than only the client code.
    ''' </summary>
    Public Sub ProcessArbitReport1Request(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim oRetData As New FuncResponse
        Try
            Dim oReq As New ClientPosnRequest

            oReq = Bytes2Struct(Bytes2Process, oReq.GetType)
            oRetData = g_oBusLogic.GetArbitrageReport1(oReq)
            If oRetData.bStatus Then
                Dim dtArbitReport1 As DataTable = DirectCast(oRetData.oRetObject, DataTable)
                Dim StArbitReport1 As New ArbitrageRep1
                Dim PktCount As Integer = Math.Ceiling(dtArbitReport1.Rows.Count / 100)

                StArbitReport1.ArbitrageRep1Det = New ArbitrageRep1Data(99) {}

                For i As Integer = 0 To dtArbitReport1.Rows.Count - 1
                    Dim StIndex As Integer = i Mod 100
                    With StArbitReport1.ArbitrageRep1Det(StIndex)

                        .DealerID = CStr(dtArbitReport1.Rows(i)("DealerID"))
                        .ClientCode = CStr(dtArbitReport1.Rows(i)("Clientcode"))
                        .DealerName = CStr(dtArbitReport1.Rows(i)("DealerName"))
                        .BOD = CLng(dtArbitReport1.Rows(i)("BOD"))
                        ' Rate is rounded to a whole Long without scaling. Buy and sell prices are
                        ' scaled by 100, and the value, booked and M2M fields are passed through
                        ' as Double.
                        .Rate = CLng(dtArbitReport1.Rows(i)("Rate"))
                        .BuyQty = CLng(dtArbitReport1.Rows(i)("BuyQty"))
                        .BuyPrice = CLng(CDbl(dtArbitReport1.Rows(i)("BuyPrice")) * 100)
                        .BuyValue = CDbl(dtArbitReport1.Rows(i)("Buyvalue"))
                        .SellQty = CLng(dtArbitReport1.Rows(i)("SellQty"))
                        .SellPrice = CLng(CDbl(dtArbitReport1.Rows(i)("SellPrice")) * 100)
                        .SellValue = CDbl(dtArbitReport1.Rows(i)("Sellvalue"))
                        .NetPosn = CLng(dtArbitReport1.Rows(i)("NetPosn"))
                        .Booked = CDbl(dtArbitReport1.Rows(i)("Booked"))
                        .M2M = CDbl(dtArbitReport1.Rows(i)("M2M"))
                        .BookedM2m = CDbl(dtArbitReport1.Rows(i)("BkdM2M"))
                        ' The remaining fields are filled only when the result table has the
                        ' matching column. Otherwise the slot keeps its default value from the
                        ' freshly allocated array, so a client sees zero rather than an error.
                        If dtArbitReport1.Columns.Contains("Liqvalue") = True Then .LiqValue = CDbl(dtArbitReport1.Rows(i)("Liqvalue"))
                        If dtArbitReport1.Columns.Contains("Turnover") = True Then .Turnover = CDbl(dtArbitReport1.Rows(i)("Turnover"))
                        If dtArbitReport1.Columns.Contains("NetValue") = True Then .Netvalue = CDbl(dtArbitReport1.Rows(i)("NetValue"))
                        ' These optional figures are rounded to whole numbers by CLng, without the
                        ' ×100 scaling used for prices.
                        If dtArbitReport1.Columns.Contains("BODNetValue") = True Then .BodNetVal = CLng(dtArbitReport1.Rows(i)("BODNetValue"))
                        If dtArbitReport1.Columns.Contains("DaysNetValue") = True Then .DaysNetVal = CLng(dtArbitReport1.Rows(i)("DaysNetValue"))
                        If dtArbitReport1.Columns.Contains("IncDecTotalmgn") = True Then .IncDecTotalMgn = CLng(dtArbitReport1.Rows(i)("IncDecTotalmgn"))
                        If dtArbitReport1.Columns.Contains("IncDecSpanMgn") = True Then .IncDecSpanMgn = CLng(dtArbitReport1.Rows(i)("IncDecSpanMgn"))
                        If dtArbitReport1.Columns.Contains("IncDecExeMgn") = True Then .IncDecExpMgn = CLng(dtArbitReport1.Rows(i)("IncDecExeMgn"))
                        If dtArbitReport1.Columns.Contains("ChangedLTP") = True Then .ChangedLTP = CLng(dtArbitReport1.Rows(i)("ChangedLTP"))
                        If dtArbitReport1.Columns.Contains("ChangedMTM") = True Then .ChangedMTM = CLng(dtArbitReport1.Rows(i)("ChangedMTM"))
                    End With

                    ' The same full-buffer and countdown handling applies as in the position
                    ' handlers.
                    If ((i + 1) Mod 100 = 0) Then
                        If i = dtArbitReport1.Rows.Count - 1 Then Continue For
                        PktCount -= 1
                        StArbitReport1.Pktcount = PktCount
                        Call SendData2Clients(StArbitReport1, MessageCodes.ArbitReport1, SocketID)
                        ReDim StArbitReport1.ArbitrageRep1Det(99)
                    End If
                Next

                ' The last or only packet goes out with the counter decremented once more. With an
                ' empty table this gives -1.
                PktCount -= 1
                StArbitReport1.Pktcount = PktCount
                Call SendData2Clients(StArbitReport1, MessageCodes.ArbitReport1, SocketID)
            Else
                Call SendErrorMsg(SocketID, oRetData.Msg, MsgCd)
            End If
        Catch ex As Exception
            Call ErrorLog(ex)
            Call SendErrorMsg(SocketID, oRetData.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the sector-wise version of report 1. The request bytes are ignored and Nothing is
    ''' passed as the business-layer argument. The ArbitrageRep1 records are reused with Sector
    ''' filled in, while dealer fields and the optional report-1 columns are left at their defaults.
    ''' </summary>
    Public Sub ProcessArbitReportISectorWiseRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim oRetData As New FuncResponse
        Try

            oRetData = g_oBusLogic.GetArbitrageReportISecWise(Nothing)
            If oRetData.bStatus Then
                Dim dtArbitReport1 As DataTable = DirectCast(oRetData.oRetObject, DataTable)
                Dim StArbitReport1 As New ArbitrageRep1
                Dim PktCount As Integer = Math.Ceiling(dtArbitReport1.Rows.Count / 100)

                StArbitReport1.ArbitrageRep1Det = New ArbitrageRep1Data(99) {}

                For i As Integer = 0 To dtArbitReport1.Rows.Count - 1
                    Dim StIndex As Integer = i Mod 100
                    With StArbitReport1.ArbitrageRep1Det(StIndex)

                        .ClientCode = CStr(dtArbitReport1.Rows(i)("Clientcode"))
                        .Sector = CStr(dtArbitReport1.Rows(i)("Sector"))
                        .BOD = CLng(dtArbitReport1.Rows(i)("BOD"))
                        .Rate = CLng(dtArbitReport1.Rows(i)("Rate"))
                        .BuyQty = CLng(dtArbitReport1.Rows(i)("BuyQty"))
                        ' The prices follow the same ×100 hundredths convention as report 1, so
                        ' the client can decode both replies the same way.
                        .BuyPrice = CLng(CDbl(dtArbitReport1.Rows(i)("BuyPrice")) * 100)
                        .BuyValue = CDbl(dtArbitReport1.Rows(i)("Buyvalue"))
                        .SellQty = CLng(dtArbitReport1.Rows(i)("SellQty"))
                        .SellPrice = CLng(CDbl(dtArbitReport1.Rows(i)("SellPrice")) * 100)
                        .SellValue = CDbl(dtArbitReport1.Rows(i)("Sellvalue"))
                        .NetPosn = CLng(dtArbitReport1.Rows(i)("NetPosn"))
                        .Booked = CDbl(dtArbitReport1.Rows(i)("Booked"))
                        .M2M = CDbl(dtArbitReport1.Rows(i)("M2M"))
                        .BookedM2m = CDbl(dtArbitReport1.Rows(i)("BkdM2M"))
                    End With

                    If ((i + 1) Mod 100 = 0) Then
                        If i = dtArbitReport1.Rows.Count - 1 Then Continue For
                        PktCount -= 1
                        StArbitReport1.Pktcount = PktCount
                        ' Packets are sent under ArbitReport1_SectorWise so the client can tell
                        ' them apart from plain report-1 packets, even though both use the same
                        ' structure.
                        Call SendData2Clients(StArbitReport1, MessageCodes.ArbitReport1_SectorWise, SocketID)
                        ReDim StArbitReport1.ArbitrageRep1Det(99)
                    End If
                Next

                ' The closing packet follows the same rule, so an empty result arrives as one
                ' packet with Pktcount -1.
                PktCount -= 1
                StArbitReport1.Pktcount = PktCount
                Call SendData2Clients(StArbitReport1, MessageCodes.ArbitReport1_SectorWise, SocketID)
            Else
                Call SendErrorMsg(SocketID, oRetData.Msg, MsgCd)
            End If
        Catch ex As Exception
            Call ErrorLog(ex)
            Call SendErrorMsg(SocketID, oRetData.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the per-scrip details behind report 1 in packets of 100. Here the countdown is kept
    ''' directly in the structure's Pktcount field, and numeric values are sent as Single without
    ''' ×100 scaling.
    ''' </summary>
    Public Sub ProcessArbitReport1DetRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim oRetData As New FuncResponse
        Try
            Dim oReq As New ArbitrageDataRequest

            oReq = Bytes2Struct(Bytes2Process, oReq.GetType)
            oRetData = g_oBusLogic.GetArbitrageReport1DetailsData(oReq)
            If oRetData.bStatus Then
                Dim dtArbitReport1Det As DataTable = DirectCast(oRetData.oRetObject, DataTable)
                Dim StArbitReport1Det As New stArbritage1Details
                StArbitReport1Det.Data = New stArbritage1DetailsData(99) {}
                ' The starting count uses the same rounding-up as the other handlers. For example,
                ' 150 rows start at 2.
                StArbitReport1Det.Pktcount = Math.Ceiling(dtArbitReport1Det.Rows.Count / 100)

                For i As Integer = 0 To dtArbitReport1Det.Rows.Count - 1
                    Dim nIndex As Integer = i Mod 100
                    With StArbitReport1Det.Data(nIndex)
                        .BranchCode = CStr(dtArbitReport1Det.Rows(i)("BranchID"))
                        .ClientCode = CStr(dtArbitReport1Det.Rows(i)("ClientCode"))
                        .BSEScripCode = CStr(dtArbitReport1Det.Rows(i)("ScripCode"))
                        .NSEScripCode = CStr(dtArbitReport1Det.Rows(i)("ScripCodeNSE"))
                        ' This sets Exchange from the optional Exchange column. If an EXCH column
                        ' is also present, it overwrites this value further down, so EXCH takes
                        ' precedence.
                        .Exchange = mdlCommon.getStrDataIFColExists(dtArbitReport1Det.Rows(i), "Exchange")
                        .SymbolSeries = CStr(dtArbitReport1Det.Rows(i)("SymbolSeries"))
                        ' BOD is converted with CInt here, which limits it to the Integer range,
                        ' while the other handlers use CLng.
                        .BOD = CInt(dtArbitReport1Det.Rows(i)("BOD"))
                        .Rate = CSng(dtArbitReport1Det.Rows(i)("Rate"))
                        .BuyQty = CLng(dtArbitReport1Det.Rows(i)("BuyQty"))
                        .BuyAvgRate = CSng(dtArbitReport1Det.Rows(i)("BuyAvgRate"))
                        .BuyValue = CSng(dtArbitReport1Det.Rows(i)("BuyValue"))
                        .SellQty = CLng(dtArbitReport1Det.Rows(i)("SellQty"))
                        .SellAvgRate = CSng(dtArbitReport1Det.Rows(i)("SellAvgRate"))
                        .SellValue = CSng(dtArbitReport1Det.Rows(i)("SellValue"))
                        .NetValue = CSng(dtArbitReport1Det.Rows(i)("NetValue"))
                        .LastRate = CSng(dtArbitReport1Det.Rows(i)("LastRate"))
                        .SPANMgn = CSng(dtArbitReport1Det.Rows(i)("SpanMgn"))
                        .ExposureMgn = CSng(dtArbitReport1Det.Rows(i)("ExpMgn"))
                        ' IndexOf returning something other than -1 is the same check as
                        ' Columns.Contains. When a column is absent, the field keeps the default
                        ' from the new array.
                        If dtArbitReport1Det.Columns.IndexOf("Booked") <> -1 Then .Booked = CSng(dtArbitReport1Det.Rows(i)("Booked"))
                        If dtArbitReport1Det.Columns.IndexOf("M2M") <> -1 Then .M2M = CSng(dtArbitReport1Det.Rows(i)("M2M"))
                        If dtArbitReport1Det.Columns.IndexOf("EXCH") <> -1 Then .Exchange = CStr(dtArbitReport1Det.Rows(i)("EXCH"))
                        If dtArbitReport1Det.Columns.IndexOf("NSEVAR") <> -1 Then .Nsevar = CLng(dtArbitReport1Det.Rows(i)("NSEVAR"))
                        If dtArbitReport1Det.Columns.IndexOf("BSEVAR") <> -1 Then .Bsevar = CLng(dtArbitReport1Det.Rows(i)("BSEVAR"))
                    End With

                    If (i + 1) Mod 100 = 0 Then
                        If i = dtArbitReport1Det.Rows.Count - 1 Then Continue For
                        ' Each full packet that is not the last is sent with one fewer remaining.
                        ' For example, 150 rows send the first packet with Pktcount 1.
                        StArbitReport1Det.Pktcount = StArbitReport1Det.Pktcount - 1
                        Call SendData2Clients(StArbitReport1Det, MessageCodes.ArbitReport1Det, SocketID)
                        ReDim StArbitReport1Det.Data(99)
                    End If
                Next

                ' The final packet is set to 0 outright instead of being decremented, so an empty
                ' table gives one all-default packet with Pktcount 0 rather than -1.
                StArbitReport1Det.Pktcount = 0
                Call SendData2Clients(StArbitReport1Det, MessageCodes.ArbitReport1Det, SocketID)
            Else
                Call SendErrorMsg(SocketID, oRetData.Msg, MsgCd)
            End If
        Catch ex As Exception
            Call ErrorLog(ex)
            ' The error reply uses the caller's MsgCd, as in every other handler in this module.
            Call SendErrorMsg(SocketID, oRetData.Msg, MsgCd)
        End Try
    End Sub

#End Region

End Module
