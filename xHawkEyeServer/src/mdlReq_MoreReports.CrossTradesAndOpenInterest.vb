' Serves report requests that arrive over a client socket: commodity and currency cross trades,
' stake, first trades and scrip-wise open interest. Each handler gets a DataTable from
' g_oBusLogic, decoding the request bytes into a ClientPosnRequest first where it needs one. It
' copies the rows into a fixed-size array inside a response structure and streams full arrays with
' SendData2Clients. PktCount counts down from packet to packet, and the closing packet is always
' sent with PktCount 0. If the business call reports failure or anything throws, the handler logs
' the error and answers with SendErrorMsg using the caller's message code.
Imports xHawkEyeStructures.mdlStructures
Imports ClientServer.mdlCommon
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports xHawkEyeServer.mdlServer
Imports xHawkEyeStructures


Partial Public Module mdlReq_MoreReports
    ''' <summary>
    ''' Sends commodity cross trades in packets of three rows. sType chooses the reply code:
    ''' "CommCT" replies as EMSG_CM_CROSS_TRADE and "CommST" as EMSG_CM_SUBSCRIBED_CROSS_TRADE. Any
    ''' other value sends no data packet at all.
    ''' </summary>
    Public Sub ProcessCommCrossTradesRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sType As String, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim oCredentials As New ClientPosnRequest
            ' The raw request bytes are mapped onto the ClientPosnRequest layout. A malformed
            ' buffer throws here and ends up in the catch block.
            oCredentials = Bytes2Struct(Bytes2Process, oCredentials.GetType)
            ' The trimmed sType is passed to the business layer through Series, so one query
            ' method can serve both report kinds.
            oCredentials.Series = sType.Trim

            Dim oResMAIN As FuncResponse = g_oBusLogic.GetCommCrossTradesData(oCredentials)

            If oResMAIN.bStatus Then
                Dim dt As New DataTable
                ' The business layer hands back its table as oRetObject, which is cast to a
                ' DataTable here.
                dt = CType(oResMAIN.oRetObject, DataTable)

                Dim i As Integer
                Dim oData2Send As CrossTradeResponse
                ' Makes room for three rows, indexes 0 to 2. This is the packet size that the
                ' modulo arithmetic below depends on.
                ReDim oData2Send.CrossTradeData(2)
                ' This is the starting countdown. With 7 rows it is Ceiling(7/3) = 3, and with 0
                ' rows it is 0, so an empty table still produces one closing packet.
                oData2Send.PktCount = Math.Ceiling(dt.Rows.Count / 3)
                For j As Integer = 0 To dt.Rows.Count - 1
                    ' i cycles 0,1,2,0,... so each group of three rows fills slots 0 to 2 of the
                    ' current array.
                    i = j Mod 3
                    With oData2Send.CrossTradeData(i)
                        .BranchID = dt.Rows(j)("BranchId")
                        .ClientCode = dt.Rows(j)("Clientcode")
                        .ClientName = dt.Rows(j)("ClientName")

                        .Exchange = dt.Rows(j)("Exchange")
                        .ScripCode = dt.Rows(j)("ScripCode")
                        .ScripCodeNSE = dt.Rows(j)("ScripCodeNSE")

                        .ScripName = dt.Rows(j)("SymbolSeries")

                        .BuySell = dt.Rows(j)("BuySell")
                        .TrdQty = dt.Rows(j)("TradeQty")
                        .TrdRate = dt.Rows(j)("TrdPrice")

                        .OrderNo = dt.Rows(j)("OrderNo")
                        .TradeNo = dt.Rows(j)("TradeNo")

                        ' TradeTime, OrderTime and OOrderTime pass through D2N before they are
                        ' stored in the structure.
                        .TradeTime = D2N(dt.Rows(j)("TradeTime"))

                        .OrderTime = D2N(dt.Rows(j)("OrderTime"))

                        .OBranchID = dt.Rows(j)("OBranchId")
                        .OClientCode = dt.Rows(j)("OClientcode")
                        .OClientName = dt.Rows(j)("OClientName")

                        .OOrderNo = dt.Rows(j)("OOrderNo")

                        .OOrderTime = D2N(dt.Rows(j)("OOrderTime"))
                        .TerminalID = dt.Rows(j)("TerminalID")
                        .OTerminalID = dt.Rows(j)("OTerminalID")


                        ' These columns are present only in some result sets. When one is missing,
                        ' the field keeps the default of the fresh array slot.
                        If dt.Columns.IndexOf("BSEGroup") <> -1 Then .BSEGroup = dt.Rows(j)("BSEGroup")
                        If dt.Columns.IndexOf("ExchQty") <> -1 Then .ExchQty = dt.Rows(j)("ExchQty")
                        ' The column value is multiplied by 100 before it is stored. A Percentage
                        ' of 2.5 becomes 250.
                        .Percentage = CDbl(dt.Rows(j)("Percentage")) * 100
                    End With
                    ' Fires after every third row. The row that ends the table is held back, so it
                    ' goes out in the closing packet carrying PktCount 0.
                    If (j + 1) Mod 3 = 0 Then
                        If Not j = dt.Rows.Count - 1 Then
                            ' The count is lowered before the send. For 7 rows the packets carry
                            ' 2, 1, and then 0 from the final send.
                            oData2Send.PktCount = oData2Send.PktCount - 1
                            If sType.Trim = "CommCT" Then
                                SendData2Clients(oData2Send, xHawkEyeStructures.mdlStructures.MessageCodes.EMSG_CM_CROSS_TRADE, SocketID)
                            ElseIf sType.Trim = "CommST" Then
                                SendData2Clients(oData2Send, xHawkEyeStructures.mdlStructures.MessageCodes.EMSG_CM_SUBSCRIBED_CROSS_TRADE, SocketID)
                            End If
                            ' Allocates a new zeroed array so that a short final chunk does not
                            ' carry rows left over from the previous packet. For 7 rows the
                            ' closing packet holds row 6 in slot 0 and empty slots 1 and 2.
                            ReDim oData2Send.CrossTradeData(2)
                        End If
                    End If
                Next
                ' The closing packet is always sent with 0, whether it holds one, two or three
                ' rows, or none when the table was empty.
                oData2Send.PktCount = 0
                If sType.Trim = "CommCT" Then
                    SendData2Clients(oData2Send, xHawkEyeStructures.mdlStructures.MessageCodes.EMSG_CM_CROSS_TRADE, SocketID)
                ElseIf sType.Trim = "CommST" Then
                    SendData2Clients(oData2Send, xHawkEyeStructures.mdlStructures.MessageCodes.EMSG_CM_SUBSCRIBED_CROSS_TRADE, SocketID)
                End If
            Else
                ' Passes the business layer's own failure message back under the caller's message
                ' code.
                SendErrorMsg(SocketID, oResMAIN.Msg, MsgCd)
            End If
        Catch err As Exception
            ErrorLog(err)
            ' Sends a fixed text, so the client never sees the exception detail; that detail goes
            ' only to ErrorLog.
            SendErrorMsg(SocketID, "Unable to process Comm Cross Trades request data", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Same three-row countdown streaming as the commodity handler, driven by
    ''' GetCurrCrossTradesData. "CurrCT" and "CurrST" select EMSG_CURR_CM_CROSS_TRADE and
    ''' EMSG_CURR_CM_SUBSCRIBED_CROSS_TRADE, and other sType values send nothing. Unlike the
    ''' commodity handler it does not fill TradeTime or OOrderTime, so those fields keep their
    ''' defaults.
    ''' </summary>
    Public Sub ProcessCurrCrossTradesRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sType As String, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim oCredentials As New ClientPosnRequest
            oCredentials = Bytes2Struct(Bytes2Process, oCredentials.GetType)
            ' Series carries the trimmed sType into the currency query, the same way the commodity
            ' handler does.
            oCredentials.Series = sType.Trim

            Dim oResMAIN As FuncResponse = g_oBusLogic.GetCurrCrossTradesData(oCredentials)

            If oResMAIN.bStatus Then
                Dim dt As New DataTable
                dt = CType(oResMAIN.oRetObject, DataTable)

                Dim i As Integer
                Dim oData2Send As CrossTradeResponse
                ReDim oData2Send.CrossTradeData(2)
                ' Uses the same countdown as the commodity handler. For example, 6 rows give 2,
                ' then 1 after rows 0 to 2, then 0 for the final packet holding rows 3 to 5.
                oData2Send.PktCount = Math.Ceiling(dt.Rows.Count / 3)
                For j As Integer = 0 To dt.Rows.Count - 1
                    i = j Mod 3
                    With oData2Send.CrossTradeData(i)
                        .BranchID = dt.Rows(j)("BranchId")
                        .ClientCode = dt.Rows(j)("Clientcode")
                        .ClientName = dt.Rows(j)("ClientName")

                        .Exchange = dt.Rows(j)("Exchange")
                        .ScripCode = dt.Rows(j)("ScripCode")
                        .ScripCodeNSE = dt.Rows(j)("ScripCodeNSE")

                        .ScripName = dt.Rows(j)("SymbolSeries")

                        .BuySell = dt.Rows(j)("BuySell")
                        .TrdQty = dt.Rows(j)("TradeQty")
                        .TrdRate = dt.Rows(j)("TrdPrice")

                        .OrderNo = dt.Rows(j)("OrderNo")
                        .TradeNo = dt.Rows(j)("TradeNo")

                        ' OrderTime goes through D2N here, while TradeTime and OOrderTime are
                        ' never read from the table.
                        .OrderTime = D2N(dt.Rows(j)("OrderTime"))

                        .OBranchID = dt.Rows(j)("OBranchId")
                        .OClientCode = dt.Rows(j)("OClientcode")
                        .OClientName = dt.Rows(j)("OClientName")

                        .OOrderNo = dt.Rows(j)("OOrderNo")
                        .TerminalID = dt.Rows(j)("TerminalID")
                        .OTerminalID = dt.Rows(j)("OTerminalID")


                        ' Optional columns are copied only when the table has them. Otherwise the
                        ' field keeps the default of the new slot.
                        If dt.Columns.IndexOf("BSEGroup") <> -1 Then .BSEGroup = dt.Rows(j)("BSEGroup")
                        If dt.Columns.IndexOf("ExchQty") <> -1 Then .ExchQty = dt.Rows(j)("ExchQty")
                        ' Scaled by 100 in the same way as the commodity handler, so 0.75 becomes
                        ' 75.
                        .Percentage = CDbl(dt.Rows(j)("Percentage")) * 100
                    End With
                    If (j + 1) Mod 3 = 0 Then
                        ' A full chunk that ends exactly on the last row is not sent here. The
                        ' final send outside the loop delivers it with PktCount 0.
                        If Not j = dt.Rows.Count - 1 Then
                            oData2Send.PktCount = oData2Send.PktCount - 1
                            If sType.Trim = "CurrCT" Then
                                SendData2Clients(oData2Send, xHawkEyeStructures.mdlStructures.MessageCodes.EMSG_CURR_CM_CROSS_TRADE, SocketID)
                            ElseIf sType.Trim = "CurrST" Then
                                SendData2Clients(oData2Send, xHawkEyeStructures.mdlStructures.MessageCodes.EMSG_CURR_CM_SUBSCRIBED_CROSS_TRADE, SocketID)
                            End If
                            ' A fresh array keeps the rows of earlier packets out of a partial
                            ' last packet.
                            ReDim oData2Send.CrossTradeData(2)
                        End If
                    End If
                Next


                ' The closing packet, possibly only partly filled, is marked with 0.
                oData2Send.PktCount = 0
                If sType.Trim = "CurrCT" Then
                    SendData2Clients(oData2Send, xHawkEyeStructures.mdlStructures.MessageCodes.EMSG_CURR_CM_CROSS_TRADE, SocketID)
                ElseIf sType.Trim = "CurrST" Then
                    SendData2Clients(oData2Send, xHawkEyeStructures.mdlStructures.MessageCodes.EMSG_CURR_CM_SUBSCRIBED_CROSS_TRADE, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, oResMAIN.Msg, MsgCd)
            End If
        Catch err As Exception
            ErrorLog(err)
            SendErrorMsg(SocketID, "Unable to process Curr Cross Trades request data", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams the stake report in packets of 50 BulkDealResponse rows, always under
    ''' EMSG_STAKE_REPORT, using the same countdown scheme as the cross-trade handlers.
    ''' </summary>
    Public Sub ProcessStakeReport(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        ' Declared outside the Try so the catch block can still read its Msg. If the failure
        ' happens before GetStakeData returns, that Msg is just the default of a new FuncResponse.
        Dim oRes As New FuncResponse
        Try
            Dim oCredentials As New ClientPosnRequest
            oCredentials = Bytes2Struct(Bytes2Process, oCredentials.GetType)

            oRes = g_oBusLogic.GetStakeData(oCredentials)

            If oRes.bStatus Then
                Dim oStakeDt As New DataTable
                oStakeDt = CType(oRes.oRetObject, DataTable)
                Dim oStakeRes As New BulkDealResponse
                ReDim oStakeRes.BulkDealData(49)
                ' With 120 rows the countdown starts at Ceiling(120/50) = 3. The packets then
                ' carry 2, 1 and 0, the last one holding rows 100 to 119 in slots 0 to 19.
                oStakeRes.PktCount = Math.Ceiling(oStakeDt.Rows.Count / 50)
                Dim m As Integer
                For k As Integer = 0 To oStakeDt.Rows.Count - 1
                    m = k Mod 50
                    With oStakeRes.BulkDealData(m)
                        ' Text columns go through ToString.Trim, so DBNull becomes an empty string
                        ' instead of throwing.
                        .ClientCode = oStakeDt.Rows(k)("ClientCode").ToString.Trim
                        .BranchID = oStakeDt.Rows(k)("BranchID").ToString.Trim
                        .BranchName = oStakeDt.Rows(k)("BranchName").ToString.Trim
                        .Exchange = oStakeDt.Rows(k)("Exchange").ToString.Trim
                        .ScripCode = oStakeDt.Rows(k)("ScripCode").ToString.Trim
                        .ScripCodeNSE = oStakeDt.Rows(k)("ScripCodeNSE").ToString.Trim
                        .TrdQty = oStakeDt.Rows(k)("OurQty")
                        .ExchQty = oStakeDt.Rows(k)("ExchQty")
                        ' PerCen is converted to Single but not scaled, unlike the cross-trade
                        ' Percentage.
                        .Percentage = CSng(oStakeDt.Rows(k)("PerCen"))
                        .BseGroup = oStakeDt.Rows(k)("BSEGroup").ToString

                        ' LastRate, TradeValueOnLTP, LedBal and ImpactCost are each copied only if
                        ' the result set contains that column.
                        If oStakeDt.Columns.IndexOf("LastRate") <> -1 Then .LastRate = oStakeDt.Rows(k)("LastRate")
                        If oStakeDt.Columns.IndexOf("TradeValueOnLTP") <> -1 Then .TradeValueOnLTP = oStakeDt.Rows(k)("TradeValueOnLTP")
                        If oStakeDt.Columns.IndexOf("LedBal") <> -1 Then .LedBal = oStakeDt.Rows(k)("LedBal")
                        If oStakeDt.Columns.IndexOf("ImpactCost") <> -1 Then .ImpactCost = oStakeDt.Rows(k)("ImpactCost")

                    End With
                    ' Sends after every 50th row unless that row is the last one, which the
                    ' closing packet carries instead.
                    If (k + 1) Mod 50 = 0 Then
                        If Not k = oStakeDt.Rows.Count - 1 Then
                            oStakeRes.PktCount = oStakeRes.PktCount - 1
                            SendData2Clients(oStakeRes, xHawkEyeStructures.mdlStructures.MessageCodes.EMSG_STAKE_REPORT, SocketID)
                            ' A new zeroed array stops rows of the previous packet from showing up
                            ' in the final partial one.
                            ReDim oStakeRes.BulkDealData(49)
                        End If
                    End If
                Next k
                ' The final send always happens and always carries 0, even for an empty table.
                oStakeRes.PktCount = 0
                SendData2Clients(oStakeRes, xHawkEyeStructures.mdlStructures.MessageCodes.EMSG_STAKE_REPORT, SocketID)
            Else
                SendErrorMsg(SocketID, oRes.Msg, Msgcd)
            End If
        Catch err As Exception
            ErrorLog(err)
            ' Replies with oRes.Msg instead of a fixed text, so the reply holds whatever message
            ' the business call set before the failure.
            SendErrorMsg(SocketID, oRes.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams first-trade rows in packets of 50 TradePositionRes entries under EMSG_FIRST_TRADE.
    ''' It takes no request fields and asks GetFirstTradeData with no arguments.
    ''' </summary>
    Public Sub ProcessFirstTradeDetailsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim oRes As New FuncResponse
        Try
            oRes = g_oBusLogic.GetFirstTradeData()

            If oRes.bStatus Then
                Dim oFirstTradeDt As New DataTable
                oFirstTradeDt = CType(oRes.oRetObject, DataTable)
                Dim oFirstTrade As New TradePositionRes
                ReDim oFirstTrade.TradePos(49)
                ' This is the starting countdown. For 50 rows it is 1, but the only packet is the
                ' final one, sent with 0.
                oFirstTrade.Pktcount = Math.Ceiling(oFirstTradeDt.Rows.Count / 50)
                Dim i As Integer
                For j As Integer = 0 To oFirstTradeDt.Rows.Count - 1
                    i = j Mod 50
                    With oFirstTrade.TradePos(i)
                        .ClientCode = oFirstTradeDt.Rows(j)("ClientCode").ToString
                        ' ScripName is filled from the Exchange column of the result set.
                        .ScripName = oFirstTradeDt.Rows(j)("Exchange").ToString
                        .ScripCodeNse = oFirstTradeDt.Rows(j)("ScripCodeNSE").ToString.Trim
                        .Series = oFirstTradeDt.Rows(j)("Series").ToString.Trim
                        .TradedQty = oFirstTradeDt.Rows(j)("TradeQty")
                        .TradeNo = oFirstTradeDt.Rows(j)("TradeNo")
                        .OrderNo = oFirstTradeDt.Rows(j)("OrderNo")
                        ' The DataDt column, passed through D2N, is what fills Ordertime.
                        .Ordertime = D2N(oFirstTradeDt.Rows(j)("DataDt"))
                        ' CLng throws on a DBNull TerminalID, which sends the whole request to the
                        ' catch block.
                        .TerminalID = CLng(oFirstTradeDt.Rows(j)("TerminalID"))
                    End With
                    If (j + 1) Mod 50 = 0 Then
                        ' The 50th row of a table with exactly 50 rows is held for the closing
                        ' packet instead of being sent here.
                        If Not j = oFirstTradeDt.Rows.Count - 1 Then
                            oFirstTrade.Pktcount = oFirstTrade.Pktcount - 1
                            SendData2Clients(oFirstTrade, xHawkEyeStructures.mdlStructures.MessageCodes.EMSG_FIRST_TRADE, SocketID)
                            ' Resets the buffer so the next packet starts from empty slots.
                            ReDim oFirstTrade.TradePos(49)
                        End If
                    End If
                Next j
                ' Marks the last packet, which may hold anywhere from 0 to 50 rows.
                oFirstTrade.Pktcount = 0
                SendData2Clients(oFirstTrade, xHawkEyeStructures.mdlStructures.MessageCodes.EMSG_FIRST_TRADE, SocketID)
            Else
                SendErrorMsg(SocketID, oRes.Msg, Msgcd)
            End If
        Catch err As Exception
            ErrorLog(err)
            SendErrorMsg(SocketID, oRes.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams scrip-wise open interest in packets of 100 entries under
    ''' EMSG_SCRIPWISE_OPN_INETREST. The request bytes are decoded and passed to
    ''' GetScripWiseOpenInterestData.
    ''' </summary>
    Public Sub ProcessScripWiseOpenInterestRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim oRes As New FuncResponse
        Try
            Dim oCredentials As New ClientPosnRequest
            oCredentials = Bytes2Struct(Bytes2Process, oCredentials.GetType)

            oRes = g_oBusLogic.GetScripWiseOpenInterestData(oCredentials)

            If oRes.bStatus Then
                Dim oScripOpnIntResDT As New DataTable
                oScripOpnIntResDT = CType(oRes.oRetObject, DataTable)
                Dim oScripOpnIntRes As New stScripWiseOpnIntersetResponse
                ReDim oScripOpnIntRes.stScripWiseOpnInt(99)
                ' With 250 rows the countdown starts at 3. The packets carry 2 and 1, then 0 for
                ' rows 200 to 249.
                oScripOpnIntRes.PktCount = Math.Ceiling(oScripOpnIntResDT.Rows.Count / 100)
                Dim i As Integer
                For k As Integer = 0 To oScripOpnIntResDT.Rows.Count - 1
                    i = k Mod 100
                    With oScripOpnIntRes.stScripWiseOpnInt(i)
                        ' CStr throws on DBNull, so a null code or symbol aborts the request and
                        ' the client receives the error reply.
                        .NSEScripCode = CStr(oScripOpnIntResDT.Rows(k)("NSEScripCode")).Trim
                        .SymbolSeries = CStr(oScripOpnIntResDT.Rows(k)("SymbolSeries")).Trim
                        ' Every numeric value here is multiplied by 100 before it is stored. A
                        ' BrokerOI of 12.5 becomes 1250.
                        .BrokerOI = CDbl(oScripOpnIntResDT.Rows(k)("BrokerOI")) * 100

                        ' PreviousOI, CurrentOI, INCDEC, OIPERC, LTP and ChgPerc are each optional
                        ' and are scaled by 100 only when present. Missing ones stay at the slot
                        ' default.
                        If oScripOpnIntResDT.Columns.IndexOf("PreviousOI") <> -1 Then .PreviousOI = CDbl(oScripOpnIntResDT.Rows(k)("PreviousOI")) * 100
                        If oScripOpnIntResDT.Columns.IndexOf("CurrentOI") <> -1 Then .CurrentOI = CDbl(oScripOpnIntResDT.Rows(k)("CurrentOI")) * 100
                        If oScripOpnIntResDT.Columns.IndexOf("INCDEC") <> -1 Then .IncDec = CDbl(oScripOpnIntResDT.Rows(k)("INCDEC")) * 100
                        If oScripOpnIntResDT.Columns.IndexOf("OIPERC") <> -1 Then .OIPerc = CDbl(oScripOpnIntResDT.Rows(k)("OIPERC")) * 100
                        If oScripOpnIntResDT.Columns.IndexOf("LTP") <> -1 Then .LTP = CDbl(oScripOpnIntResDT.Rows(k)("LTP")) * 100
                        If oScripOpnIntResDT.Columns.IndexOf("ChgPerc") <> -1 Then .ChgPerc = CDbl(oScripOpnIntResDT.Rows(k)("ChgPerc")) * 100

                    End With
                    If (k + 1) Mod 100 = 0 Then
                        ' The row that ends the table is never sent here. It goes out with the
                        ' closing packet.
                        If Not k = oScripOpnIntResDT.Rows.Count - 1 Then
                            oScripOpnIntRes.PktCount = oScripOpnIntRes.PktCount - 1
                            SendData2Clients(oScripOpnIntRes, xHawkEyeStructures.mdlStructures.MessageCodes.EMSG_SCRIPWISE_OPN_INETREST, SocketID)
                            ' A new array of 100 slots keeps stale rows out of the final packet.
                            ReDim oScripOpnIntRes.stScripWiseOpnInt(99)
                        End If
                    End If
                Next k
                ' The closing packet always carries 0, including when the table was empty.
                oScripOpnIntRes.PktCount = 0
                SendData2Clients(oScripOpnIntRes, xHawkEyeStructures.mdlStructures.MessageCodes.EMSG_SCRIPWISE_OPN_INETREST, SocketID)
            Else
                SendErrorMsg(SocketID, oRes.Msg, Msgcd)
            End If
        Catch err As Exception
            ErrorLog(err)
            ' Answers with the Msg of oRes, which is either the business layer's message or the
            ' default of a new FuncResponse.
            SendErrorMsg(SocketID, oRes.Msg, Msgcd)
        End Try
    End Sub
End Module
