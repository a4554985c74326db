' Serves market-trend and circuit-filter requests from socket clients. Each handler decodes the
' request bytes into a statistics request struct, asks the shared g_oBusLogic object for a
' DataTable, and copies its rows into a fixed-size array inside a response struct. Full arrays go
' out as separate packets through SendData2Clients, and each packet's Pktcount tells the client
' how many packets are still to come. If the lookup fails or any step throws, SendErrorMsg replies
' on the same socket.
Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeDataLayer
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports PointerStructures
Imports ClientServer
Imports xHawkEyeServer.mdlLog

Partial Module mdlReq_xHawkEye

#Region "Trends"
    ''' <summary>
    ''' Streams derivative trend rows to the client in packets of 100 entries, with the last packet
    ''' carrying Pktcount 0.
    ''' </summary>
    Public Sub ProcessDerivativesTrendsRequest(Bytes2Process() As Byte, SocketID As Integer, MsgCd As MessageCodes)
        ' Created before the Try so the Catch block can still read Msg. If the exception happens
        ' before the business call returns, that Msg comes from this fresh instance.
        Dim oFuncResp As New FuncResponse
        Try
            Dim stDeriTrendsReq As New stMktStatisicsRequest
            ' Bytes2Struct returns a general object built from the struct's runtime type, and the
            ' assignment converts it back to the request type.
            stDeriTrendsReq = Bytes2Struct(Bytes2Process, stDeriTrendsReq.GetType)
            oFuncResp = g_oBusLogic.GetDerivativeTrendsData(stDeriTrendsReq)
            If oFuncResp.bStatus Then
                Dim odt As DataTable = CType(oFuncResp.oRetObject, DataTable)
                Dim stResponse As New stDerivativesTrendsResponse
                ' VB's / operator divides as floating point, so Ceiling rounds any partial chunk
                ' up: 250 rows give Ceiling(2.5) = 3 packets. With 0 rows this is 0.
                Dim totPktCnt As Integer = Math.Ceiling(odt.Rows.Count / 100)

                ' The packet array always has 100 slots. A final packet with fewer rows leaves the
                ' remaining slots at their default values.
                ReDim stResponse.stDerTrendsData(99)

                For i = 0 To odt.Rows.Count - 1
                    ' Maps row i to its slot in the current packet. For example, row 137 lands in
                    ' slot 37 of the second packet.
                    Dim index As Integer = i Mod 100

                    With stResponse.stDerTrendsData(index)
                        .InstrumentName = odt.Rows(i)("InstrumentName")
                        .ScripName = odt.Rows(i)("ScripName")
                        .Description = odt.Rows(i)("Description")
                        .Expiry = odt.Rows(i)("Expiry")

                        ' OptType is copied only when the table has that column. Otherwise the
                        ' field keeps the default from the fresh array.
                        If Not odt.Rows(i).Table.Columns.IndexOf("OptType") = -1 Then .OptType = odt.Rows(i)("OptType")

                        ' Prices, open interest and the underlying value are multiplied by 100
                        ' before they are stored. ChangePerc and ChangeOIPerc are stored unscaled.
                        .StrikeRate = CDbl(odt.Rows(i)("StrikeRate")) * 100
                        .LastRate = CDbl(odt.Rows(i)("LastRate")) * 100
                        .PreviousOI = CDbl(odt.Rows(i)("PreviousOI")) * 100
                        .CurrentOI = CDbl(odt.Rows(i)("CurrentOI")) * 100
                        .ChangePerc = odt.Rows(i)("ChangePerc")
                        .ChangeOIPerc = CDbl(odt.Rows(i)("ChangeOIPerc"))
                        .UnderlyingValue = CDbl(odt.Rows(i)("UnderLyingvalue")) * 100

                        If Not odt.Rows(i).Table.Columns.IndexOf("Volume") = -1 Then .Volume = odt.Rows(i)("Volume")
                        If Not odt.Rows(i).Table.Columns.IndexOf("PrevVolume") = -1 Then .PrevVol = odt.Rows(i)("PrevVolume")
                        If Not odt.Rows(i).Table.Columns.IndexOf("VolumePerc") = -1 Then .VolumePerc = CDbl(odt.Rows(i)("VolumePerc")) * 100
                    End With

                    ' Sends as soon as slot 99 is filled. The check on the last row skips this
                    ' send when the row count is an exact multiple of 100, so the send after the
                    ' loop handles that chunk and it isn't sent twice.
                    If (i + 1) Mod 100 = 0 Then
                        If i <> odt.Rows.Count - 1 Then
                            ' Pktcount is the number of packets still to follow. With 250 rows the
                            ' packets carry 2, 1 and then 0.
                            totPktCnt -= 1
                            stResponse.Pktcount = totPktCnt
                            SendData2Clients(stResponse, MessageCodes.DerivativesTrends, SocketID)
                            ' A new default-filled array is needed here. Without it, the unused
                            ' slots of a short final packet would still hold rows from the
                            ' previous packet.
                            ReDim stResponse.stDerTrendsData(99)
                        End If
                    End If
                Next

                ' This always sends the last, possibly partial, chunk. With no rows, totPktCnt
                ' drops from 0 to -1, and one packet of 100 default entries goes out with Pktcount
                ' -1.
                totPktCnt -= 1
                stResponse.Pktcount = totPktCnt
                SendData2Clients(stResponse, MessageCodes.DerivativesTrends, SocketID)

            Else
                ' The error reply uses the incoming message code, while data packets use the fixed
                ' DerivativesTrends code.
                SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Packets that were already sent before the exception stay sent. The client receives
            ' this error after them.
            SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same 100-row packet scheme as the derivatives handler, but fills stock entries
    ''' under the UnusualVolumeStocks code.
    ''' </summary>
    Public Sub ProcessUnusualVolumeStocksRequest(Bytes2Process() As Byte, SocketID As Integer, MsgCd As MessageCodes)
        Dim oFuncResp As New FuncResponse
        Try
            Dim stStockTrendsReq As New stMktStatisicsRequest
            stStockTrendsReq = Bytes2Struct(Bytes2Process, stStockTrendsReq.GetType)
            oFuncResp = g_oBusLogic.GetUnusualVolumeStocksData(stStockTrendsReq)
            If oFuncResp.bStatus Then
                Dim odt As DataTable = CType(oFuncResp.oRetObject, DataTable)
                Dim stResponse As New stStocksTrendsResponse
                Dim totPktCnt As Integer = Math.Ceiling(odt.Rows.Count / 100)

                ReDim stResponse.stStockData(99)

                For i = 0 To odt.Rows.Count - 1
                    Dim index As Integer = i Mod 100

                    With stResponse.stStockData(index)
                        .ScripCode = odt.Rows(i)("ScripCode")
                        .ScripName = odt.Rows(i)("ScripName")
                        .GroupSeries = odt.Rows(i)("GroupSeries")
                        .Volume = CDbl(odt.Rows(i)("Volume")) * 100
                        .PrevVolume = CDbl(odt.Rows(i)("PrevVolume")) * 100
                        .LastRate = CDbl(odt.Rows(i)("LastRate")) * 100
                        .PreviousClose = CDbl(odt.Rows(i)("PreviousClose")) * 100
                        .OpenRate = CDbl(odt.Rows(i)("OpenRate")) * 100
                        .High = CDbl(odt.Rows(i)("High")) * 100
                        .Low = CDbl(odt.Rows(i)("Low")) * 100
                        ' The VolumePerc value, scaled by 100, is stored in the Trades field. It
                        ' is copied only when the column exists, and Trades keeps its default
                        ' otherwise.
                        If Not odt.Columns.IndexOf("VolumePerc") = -1 Then .Trades = CDbl(odt.Rows(i)("VolumePerc")) * 100
                        If Not odt.Columns.IndexOf("ChangePerc") = -1 Then .ChangePerc = odt.Rows(i)("ChangePerc")
                    End With

                    If (i + 1) Mod 100 = 0 Then
                        If i <> odt.Rows.Count - 1 Then
                            totPktCnt -= 1
                            stResponse.Pktcount = totPktCnt
                            SendData2Clients(stResponse, MessageCodes.UnusualVolumeStocks, SocketID)
                            ReDim stResponse.stStockData(99)
                        End If
                    End If
                Next

                totPktCnt -= 1
                stResponse.Pktcount = totPktCnt
                SendData2Clients(stResponse, MessageCodes.UnusualVolumeStocks, SocketID)

            Else
                SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same 100-row packet scheme, carrying last rate, 52-week range, day high/low and the
    ''' unscaled ChangePerc under the StockTrends code.
    ''' </summary>
    Public Sub ProcessStockTrendsRequest(Bytes2Process() As Byte, SocketID As Integer, MsgCd As MessageCodes)
        Dim oFuncResp As New FuncResponse
        Try
            Dim stStockTrendsReq As New stMktStatisicsRequest
            stStockTrendsReq = Bytes2Struct(Bytes2Process, stStockTrendsReq.GetType)
            oFuncResp = g_oBusLogic.GetStockTrendsData(stStockTrendsReq)
            If oFuncResp.bStatus Then
                Dim odt As DataTable = CType(oFuncResp.oRetObject, DataTable)
                Dim stResponse As New stStocksTrendsResponse
                Dim totPktCnt As Integer = Math.Ceiling(odt.Rows.Count / 100)

                ReDim stResponse.stStockData(99)

                For i = 0 To odt.Rows.Count - 1
                    Dim index As Integer = i Mod 100

                    With stResponse.stStockData(index)
                        .ScripCode = odt.Rows(i)("ScripCode")
                        .ScripName = odt.Rows(i)("ScripName")
                        .GroupSeries = odt.Rows(i)("GroupSeries")
                        .LastRate = CDbl(odt.Rows(i)("LastRate")) * 100

                        ' High52Week and High are read unconditionally, so if either column is
                        ' missing the Catch path runs. Low52Week and Low are copied only when
                        ' present.
                        .High52Wk = CDbl(odt.Rows(i)("High52Week")) * 100
                        If Not odt.Rows(i).Table.Columns.IndexOf("Low52Week") = -1 Then .Low52Wk = CDbl(odt.Rows(i)("Low52Week")) * 100
                        If Not odt.Rows(i).Table.Columns.IndexOf("Low") = -1 Then .Low = CDbl(odt.Rows(i)("Low")) * 100
                        .High = CDbl(odt.Rows(i)("High")) * 100

                        .ChangePerc = odt.Rows(i)("ChangePerc")
                    End With

                    If (i + 1) Mod 100 = 0 Then
                        If i <> odt.Rows.Count - 1 Then
                            totPktCnt -= 1
                            stResponse.Pktcount = totPktCnt
                            SendData2Clients(stResponse, MessageCodes.StockTrends, SocketID)
                            ReDim stResponse.stStockData(99)
                        End If
                    End If
                Next

                totPktCnt -= 1
                stResponse.Pktcount = totPktCnt
                SendData2Clients(stResponse, MessageCodes.StockTrends, SocketID)

            Else
                SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same 100-row packet scheme, carrying the day's full price set, trades and volume
    ''' under the StockHighLow code.
    ''' </summary>
    Public Sub ProcessStockHighLowRequest(Bytes2Process() As Byte, SocketID As Integer, MsgCd As MessageCodes)
        Dim oFuncResp As New FuncResponse
        Try
            Dim stStockTrendsReq As New stMktStatisicsRequest
            stStockTrendsReq = Bytes2Struct(Bytes2Process, stStockTrendsReq.GetType)
            oFuncResp = g_oBusLogic.GetStocksHighLowData(stStockTrendsReq)
            If oFuncResp.bStatus Then
                Dim odt As DataTable = CType(oFuncResp.oRetObject, DataTable)
                Dim stResponse As New stStocksTrendsResponse
                Dim totPktCnt As Integer = Math.Ceiling(odt.Rows.Count / 100)

                ReDim stResponse.stStockData(99)

                For i = 0 To odt.Rows.Count - 1
                    Dim index As Integer = i Mod 100

                    With stResponse.stStockData(index)
                        .ScripCode = odt.Rows(i)("ScripCode")
                        .ScripName = odt.Rows(i)("ScripName")
                        .GroupSeries = odt.Rows(i)("GroupSeries")
                        .LastRate = CDbl(odt.Rows(i)("LastRate")) * 100
                        .PreviousClose = CDbl(odt.Rows(i)("PreviousClose")) * 100
                        .OpenRate = CDbl(odt.Rows(i)("OpenRate")) * 100
                        .CloseRate = CDbl(odt.Rows(i)("CloseRate")) * 100
                        .High = CDbl(odt.Rows(i)("High")) * 100
                        .Low = CDbl(odt.Rows(i)("Low")) * 100
                        ' Trades is copied without the ×100 scaling applied to the price and
                        ' volume columns.
                        .Trades = (odt.Rows(i)("Trades"))
                        .Volume = CDbl(odt.Rows(i)("Volume")) * 100
                        ' The ValueInLacs column, scaled by 100, is placed in the PrevVolume
                        ' field. This handler has no other use for PrevVolume.
                        .PrevVolume = CDbl(odt.Rows(i)("ValueInLacs")) * 100
                    End With

                    If (i + 1) Mod 100 = 0 Then
                        If i <> odt.Rows.Count - 1 Then
                            totPktCnt -= 1
                            stResponse.Pktcount = totPktCnt
                            SendData2Clients(stResponse, MessageCodes.StockHighLow, SocketID)
                            ReDim stResponse.stStockData(99)
                        End If
                    End If
                Next

                totPktCnt -= 1
                stResponse.Pktcount = totPktCnt
                SendData2Clients(stResponse, MessageCodes.StockHighLow, SocketID)

            Else
                SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same 100-row packet scheme, filling the gainer/loser array with LTP and Changed
    ''' scaled by 100.
    ''' </summary>
    Public Sub ProcessMarketGainersLosersRequest(Bytes2Process() As Byte, SocketID As Integer, MsgCd As MessageCodes)
        Dim oFuncResp As New FuncResponse
        Try
            Dim stStockTrendsReq As New stMktStatisicsRequest
            stStockTrendsReq = Bytes2Struct(Bytes2Process, stStockTrendsReq.GetType)
            oFuncResp = g_oBusLogic.GetMarketGainersLosers(stStockTrendsReq)
            If oFuncResp.bStatus Then
                Dim odt As DataTable = CType(oFuncResp.oRetObject, DataTable)
                Dim stResponse As New stMarketGainerLosersResponse
                Dim totPktCnt As Integer = Math.Ceiling(odt.Rows.Count / 100)

                ReDim stResponse.stMrGLData(99)

                For i = 0 To odt.Rows.Count - 1
                    Dim index As Integer = i Mod 100

                    With stResponse.stMrGLData(index)
                        .ScripCode = odt.Rows(i)("ScripCode")
                        .Company = odt.Rows(i)("Company")
                        .Group = odt.Rows(i)("Grp")
                        .LTP = CDbl(odt.Rows(i)("LTP")) * 100
                        .Changed = CDbl(odt.Rows(i)("Changed")) * 100
                        ' ChangedPercent is assigned as read, with no CDbl and no scaling.
                        .ChangedPercent = odt.Rows(i)("ChangedPercent")
                    End With

                    If (i + 1) Mod 100 = 0 Then
                        If i <> odt.Rows.Count - 1 Then
                            totPktCnt -= 1
                            stResponse.Pktcount = totPktCnt
                            SendData2Clients(stResponse, MessageCodes.MarketGainersLosers, SocketID)
                            ReDim stResponse.stMrGLData(99)
                        End If
                    End If
                Next

                totPktCnt -= 1
                stResponse.Pktcount = totPktCnt
                SendData2Clients(stResponse, MessageCodes.MarketGainersLosers, SocketID)

            Else
                SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
        End Try
    End Sub


#End Region

#Region "Circuit Filter"

    ''' <summary>
    ''' The request bytes are never decoded here. The summary takes no parameters, and its rows go
    ''' out in packets of 10 instead of 100.
    ''' </summary>
    Public Sub ProcessCircuitFilterSummaryRequest(Bytes2Process() As Byte, SocketID As Integer, MsgCd As MessageCodes)
        Dim oFuncResp As New FuncResponse
        Try
            oFuncResp = g_oBusLogic.GetCircuitFilterSummary()
            If oFuncResp.bStatus Then
                Dim odt As DataTable = CType(oFuncResp.oRetObject, DataTable)
                Dim stResponse As New stCircuitFilterSummaryResponse
                ' The chunk size is 10, so for example 25 rows give Ceiling(2.5) = 3 packets, with
                ' Pktcount 2, 1 and 0.
                Dim totPktCnt As Integer = Math.Ceiling(odt.Rows.Count / 10)

                ReDim stResponse.stCrflsummData(9)

                For i = 0 To odt.Rows.Count - 1
                    Dim index As Integer = i Mod 10

                    With stResponse.stCrflsummData(index)
                        .ScripGroup = odt.Rows(i)("ScripGroup")
                        ' The circuit counts and Total are not multiplied by 100, unlike the rate
                        ' fields in the trend handlers. LowerCircuit relies on implicit
                        ' conversion.
                        .UpperCircuit = CDbl(odt.Rows(i)("UpperCircuit"))
                        .LowerCircuit = odt.Rows(i)("LowerCircuit")
                        .Total = CDbl(odt.Rows(i)("Total"))
                    End With

                    ' Sends when slot 9 is full, unless that row is also the last row, which is
                    ' left to the final send.
                    If (i + 1) Mod 10 = 0 Then
                        If i <> odt.Rows.Count - 1 Then
                            totPktCnt -= 1
                            stResponse.Pktcount = totPktCnt
                            SendData2Clients(stResponse, MessageCodes.CircuitFilterSummary, SocketID)
                            ReDim stResponse.stCrflsummData(9)
                        End If
                    End If
                Next

                ' The final send happens even when the table is empty, in which case the packet
                ' holds 10 default entries and Pktcount -1.
                totPktCnt -= 1
                stResponse.Pktcount = totPktCnt
                SendData2Clients(stResponse, MessageCodes.CircuitFilterSummary, SocketID)

            Else
                SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
        End Try
    End Sub
#End Region

End Module
