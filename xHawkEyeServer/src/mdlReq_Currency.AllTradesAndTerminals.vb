' Answers currency report requests from socket clients by turning business-logic query results
' into fixed-size record packets. Each handler decodes a ClientPosnRequest from the raw bytes,
' asks g_oBusLogic for a DataTable, copies each row into a slot of a record array and sends the
' array whenever it fills. Trade handlers use 50-slot TradePositionRes packets, and terminal
' summary handlers use 200-slot TerminalSummaryResponse packets. The packet count goes down as
' intermediate packets are sent, and every reply ends with a packet whose count is 0. A failed
' query or an exception becomes an error message sent under the caller's message code.
Imports ClassLibrary.mdlStructure
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlCommon
Imports ClientServer.mdlCommon


Partial Module mdlReq_Currency


    ''' <summary>
    ''' Handles a BSE currency customer trades request. The decoded request goes unchanged to
    ''' GetBSECurrencyTrades, and each returned row becomes one TradePos record sent under
    ''' BSESXCLTRADE. MsgCd is used only for error replies.
    ''' </summary>
    Public Sub ProcessBSESXAllTradesRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim oReq As ClientPosnRequest = New ClientPosnRequest
            ' Bytes2Struct rebuilds the request from the socket bytes using the structure's type;
            ' the instance created above only supplies that type and is then replaced.
            oReq = Bytes2Struct(Bytes2Process, oReq.GetType)
            Dim oRes As New FuncResponse

            oRes = g_oBusLogic.GetBSECurrencyTrades(oReq)
            Dim Dt As New DataTable
            ' The request is shown on the grid before the result is checked, so it appears there
            ' even when the query fails; no other handler here makes this call.
            UpdateGrid(SocketID, "Currency Customer Trades Req For " & oReq.ClientCode.ToString, "", "", "")

            If oRes.bStatus Then
                Dt = oRes.oRetObject
                Dim odTrades As New TradePositionRes
                ' ReDim gives a fresh array with slots 0 to 49, so each packet's array always has
                ' 50 slots, and slots past the last row keep default values.
                ReDim odTrades.TradePos(49)
                ' Pktcount starts at the number of packets needed. For 120 rows, Ceiling(120 / 50)
                ' is 3; it is decremented before each intermediate send, giving counts 2 and 1,
                ' and the final packet is forced to 0. With no rows it is 0 and the loop never
                ' runs.
                odTrades.Pktcount = Math.Ceiling(Dt.Rows.Count / 50)
                Dim Row As Integer
                Dim ArrayIndex As Integer

                For Row = 0 To Dt.Rows.Count - 1
                    ' Row Mod 50 maps rows 0, 50, 100 and so on back to slot 0, so each packet is
                    ' filled from its first slot; rows 100 to 119 land in slots 0 to 19 of the
                    ' last packet.
                    ArrayIndex = Row Mod 50
                    With odTrades.TradePos(ArrayIndex)
                        .Branchcode = Dt.Rows(Row)("BranchId").ToString
                        .ClientCode = Dt.Rows(Row)("ClientCode").ToString
                        .ScripCodeNse = Dt.Rows(Row)("ScripCodeNse").ToString
                        .SymbolSeries = Dt.Rows(Row)("SymbolSeries").ToString
                        .Series = Dt.Rows(Row)("Series").ToString
                        .Buysell = CShort(Dt.Rows(Row)("Buysell"))
                        .TradedQty = CLng(Dt.Rows(Row)("TradeQty"))
                        ' Prices are scaled before sending, so a trade price of 83.2575 becomes
                        ' 832575. StrikePrice below uses a factor of 100 instead, so the two
                        ' fields are on different scales.
                        .TradePrice = CDbl(Dt.Rows(Row)("TrdPrice")) * 10000
                        .OrderNo = CLng(Dt.Rows(Row)("OrderNo"))
                        ' Order time is encoded with SecondsFrom1980, while Expiry and TradeTime
                        ' use D2N, so the two kinds of time field use different encodings.
                        .Ordertime = SecondsFrom1980(CDate(Dt.Rows(Row)("Ordertime")))
                        .TradeNo = CLng(Dt.Rows(Row)("TradeNo"))
                        .TerminalID = CLng(Dt.Rows(Row)("TerminalID"))
                        .BranchName = getStrDataIFColExists(Dt.Rows(Row), "BranchName")
                        .FamilyName = getStrDataIFColExists(Dt.Rows(Row), "FamilyName")
                        .ClientName = getStrDataIFColExists(Dt.Rows(Row), "ClientName")
                        ' StrikePrice, Expiry and Tradetime are read only when their column
                        ' exists; otherwise the field keeps its default. A DBNull in any column
                        ' converted with CLng, CShort, CDbl or CDate throws, which sends the whole
                        ' request to the error path.
                        If Dt.Columns.IndexOf("StrikePrice") <> -1 Then .StrikePrice = CDbl(Dt.Rows(Row)("StrikePrice")) * 100
                        If Dt.Columns.IndexOf("Expiry") <> -1 Then .Expiry = D2N(CDate(Dt.Rows(Row)("Expiry")))
                        If Dt.Columns.IndexOf("Tradetime") <> -1 Then .TradeTime = D2N(CDate(Dt.Rows(Row)("Tradetime")))
                        .CTCLID = getStrDataIFColExists(Dt.Rows(Row), "CTCLId")
                        .CPCode = getStrDataIFColExists(Dt.Rows(Row), "CPCode")
                        .DealerID = getStrDataIFColExists(Dt.Rows(Row), "DealerID")
                    End With
                    ' A full packet is sent only after its 50th row, and only when more rows
                    ' follow. When the row count is an exact multiple of 50, such as 100, the
                    ' second full packet goes out through the final send with count 0, so no empty
                    ' trailing packet is produced.
                    If (Row + 1) Mod 50 = 0 Then
                        If Not Row = Dt.Rows.Count - 1 Then
                            odTrades.Pktcount = odTrades.Pktcount - 1
                            SendData2Clients(odTrades, MessageCodes.BSESXCLTRADE, SocketID)
                            ReDim odTrades.TradePos(49)
                        End If
                    End If
                Next
                ' The last packet always goes out with Pktcount 0, whether it is full, partly
                ' filled or, for an empty table, holds only default slots.
                odTrades.Pktcount = 0
                SendData2Clients(odTrades, MessageCodes.BSESXCLTRADE, SocketID)
            Else
                SendErrorMsg(SocketID, oRes.Msg, MsgCd)
            End If

        Catch ex As System.Exception
            ' Packets sent before the exception stay sent, and the client then gets this error
            ' message under the request's own MsgCd.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process BSE-SX Customer Trades Request", MsgCd)
        End Try


    End Sub
    ''' <summary>
    ''' Uses the same 50-record streaming as the BSE trade handler, but it queries GetCurrencyTrades
    ''' with the segment supplied by the caller and replies under CUAllClTrades.
    ''' </summary>
    Public Sub ProcessCUAllClTrades(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal msgcd As MessageCodes)
        Try
            Dim oReq As ClientPosnRequest = New ClientPosnRequest
            oReq = Bytes2Struct(Bytes2Process, oReq.GetType)
            Dim oRes As New FuncResponse
            ' The trimmed segment parameter replaces whatever segment arrived in the request
            ' bytes.
            oReq.Segment = segment.Trim

            oRes = g_oBusLogic.GetCurrencyTrades(oReq)

            If oRes.bStatus Then

                Dim Dt As New DataTable
                Dt = oRes.oRetObject

                Dim odTrades As New TradePositionRes
                ReDim odTrades.TradePos(49)
                odTrades.Pktcount = Math.Ceiling(Dt.Rows.Count / 50)
                Dim Row As Integer
                Dim ArrayIndex As Integer

                For Row = 0 To Dt.Rows.Count - 1
                    ArrayIndex = Row Mod 50
                    With odTrades.TradePos(ArrayIndex)
                        .Branchcode = Dt.Rows(Row)("BranchId").ToString
                        .ClientCode = Dt.Rows(Row)("ClientCode").ToString
                        .ScripCodeNse = Dt.Rows(Row)("ScripCodeNse").ToString
                        .SymbolSeries = Dt.Rows(Row)("SymbolSeries").ToString
                        .Series = Dt.Rows(Row)("Series").ToString
                        .Buysell = CShort(Dt.Rows(Row)("Buysell"))
                        .TradedQty = CLng(Dt.Rows(Row)("TradeQty"))
                        .TradePrice = CDbl(Dt.Rows(Row)("TrdPrice")) * 10000
                        .OrderNo = CLng(Dt.Rows(Row)("OrderNo"))
                        .Ordertime = SecondsFrom1980(CDate(Dt.Rows(Row)("Ordertime")))
                        .TradeNo = CLng(Dt.Rows(Row)("TradeNo"))
                        .TerminalID = CLng(Dt.Rows(Row)("TerminalID"))
                        .BranchName = getStrDataIFColExists(Dt.Rows(Row), "BranchName")
                        .FamilyName = getStrDataIFColExists(Dt.Rows(Row), "FamilyName")
                        .ClientName = getStrDataIFColExists(Dt.Rows(Row), "ClientName")
                        If Dt.Columns.IndexOf("StrikePrice") <> -1 Then .StrikePrice = CDbl(Dt.Rows(Row)("StrikePrice")) * 100
                        If Dt.Columns.IndexOf("Expiry") <> -1 Then .Expiry = D2N(CDate(Dt.Rows(Row)("Expiry")))
                        If Dt.Columns.IndexOf("Tradetime") <> -1 Then .TradeTime = D2N(CDate(Dt.Rows(Row)("Tradetime")))
                        .CTCLID = getStrDataIFColExists(Dt.Rows(Row), "CTCLId")
                        .CPCode = getStrDataIFColExists(Dt.Rows(Row), "CPCode")
                        .DealerID = getStrDataIFColExists(Dt.Rows(Row), "DealerID")
                    End With
                    ' For 120 rows, packets are sent at rows 49 and 99 with counts 2 and 1, and
                    ' rows 100 to 119 go out in the final packet with count 0.
                    If (Row + 1) Mod 50 = 0 Then
                        If Not Row = Dt.Rows.Count - 1 Then
                            odTrades.Pktcount = odTrades.Pktcount - 1
                            SendData2Clients(odTrades, MessageCodes.CUAllClTrades, SocketID)
                            ReDim odTrades.TradePos(49)
                        End If
                    End If
                Next
                odTrades.Pktcount = 0
                SendData2Clients(odTrades, MessageCodes.CUAllClTrades, SocketID)
            Else
                SendErrorMsg(SocketID, oRes.Msg, msgcd)
            End If

        Catch ex As System.Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process NSE-SX ALL Trades Request", msgcd)
        End Try


    End Sub
    ''' <summary>
    ''' Streams terminal summaries from GetCurrencyTerminalSummary in 200-record packets under
    ''' CUCLWISETERMINALS, using the same countdown scheme as the trade handlers.
    ''' </summary>
    Public Sub ProcessCUTerminalWiseSummayRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal MsgCd As MessageCodes)
        Try
            Dim oReq As ClientPosnRequest = New ClientPosnRequest
            oReq = Bytes2Struct(Bytes2Process, oReq.GetType)
            Dim oRes As New FuncResponse
            oRes = g_oBusLogic.GetCurrencyTerminalSummary(oReq)
            Dim Dt As New DataTable
            If oRes.bStatus Then
                Dt = oRes.oRetObject

                Dim odTrades As New TerminalSummaryResponse
                ReDim odTrades.TerminalData(199)
                ' With a packet size of 200, 450 rows give Ceiling(2.25) = 3. Packets are sent at
                ' rows 199 and 399 with counts 2 and 1, and a final packet holding 50 rows goes
                ' out with count 0.
                odTrades.PktCount = Math.Ceiling(Dt.Rows.Count / 200)
                Dim Row As Integer
                Dim ArrayIndex As Integer

                For Row = 0 To Dt.Rows.Count - 1
                    ArrayIndex = Row Mod 200
                    With odTrades.TerminalData(ArrayIndex)
                        .TerminalID = CLng(Dt.Rows(Row)("TerminalId"))
                        ' NoOfBranches is optional and is converted to its string form before
                        ' CLng.
                        If Dt.Columns.IndexOf("NoOfBranches") <> -1 Then .NoOfBranches = CLng(CStr(Dt.Rows(Row)("NoOfBranches")))
                        ' Money values are multiplied by 100 before sending, so a buy value of
                        ' 1234.56 is sent as 123456.
                        .BuyValue = CDbl(Dt.Rows(Row)("BuyValue")) * 100
                        .SellValue = CDbl(Dt.Rows(Row)("SellValue")) * 100
                        .M2M = CDbl(Dt.Rows(Row)("M2M")) * 100
                        .NetTurnOver = CDbl(Dt.Rows(Row)("NetTurnOver")) * 100
                        .TotalTurnOver = CDbl(Dt.Rows(Row)("TotalTurnOver")) * 100
                        .NoOfClients = CLng(Dt.Rows(Row)("NoOfClients"))
                    End With
                    If (Row + 1) Mod 200 = 0 Then
                        If Not Row = Dt.Rows.Count - 1 Then
                            odTrades.PktCount = odTrades.PktCount - 1
                            SendData2Clients(odTrades, MessageCodes.CUCLWISETERMINALS, SocketID)
                            ReDim odTrades.TerminalData(199)
                        End If
                    End If
                Next
                odTrades.PktCount = 0
                SendData2Clients(odTrades, MessageCodes.CUCLWISETERMINALS, SocketID)
            Else
                SendErrorMsg(SocketID, oRes.Msg, MsgCd)
            End If

        Catch ex As System.Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process NSE-SX Terminal Summary Report Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Works like the currency terminal summary handler, except that data comes from
    ''' GetBSESXTerminalSummary and replies use BSESXTERMINALSUMMARY.
    ''' </summary>
    Public Sub ProcessBSESXTerminalWiseSummaryRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim oReq As ClientPosnRequest = New ClientPosnRequest
            oReq = Bytes2Struct(Bytes2Process, oReq.GetType)
            Dim oRes As New FuncResponse
            ' A failed query skips the streaming entirely; only the error message under MsgCd is
            ' sent.
            oRes = g_oBusLogic.GetBSESXTerminalSummary(oReq)
            Dim Dt As New DataTable
            If oRes.bStatus Then
                Dt = oRes.oRetObject

                Dim odTrades As New TerminalSummaryResponse
                ReDim odTrades.TerminalData(199)
                odTrades.PktCount = Math.Ceiling(Dt.Rows.Count / 200)
                Dim Row As Integer
                Dim ArrayIndex As Integer

                For Row = 0 To Dt.Rows.Count - 1
                    ArrayIndex = Row Mod 200
                    With odTrades.TerminalData(ArrayIndex)
                        .TerminalID = CLng(Dt.Rows(Row)("TerminalId"))
                        If Dt.Columns.IndexOf("NoOfBranches") <> -1 Then .NoOfBranches = CLng(CStr(Dt.Rows(Row)("NoOfBranches")))
                        .BuyValue = CDbl(Dt.Rows(Row)("BuyValue")) * 100
                        .SellValue = CDbl(Dt.Rows(Row)("SellValue")) * 100
                        .M2M = CDbl(Dt.Rows(Row)("M2M")) * 100
                        .NetTurnOver = CDbl(Dt.Rows(Row)("NetTurnOver")) * 100
                        .TotalTurnOver = CDbl(Dt.Rows(Row)("TotalTurnOver")) * 100
                        .NoOfClients = CLng(Dt.Rows(Row)("NoOfClients"))
                    End With
                    If (Row + 1) Mod 200 = 0 Then
                        If Not Row = Dt.Rows.Count - 1 Then
                            odTrades.PktCount = odTrades.PktCount - 1
                            SendData2Clients(odTrades, MessageCodes.BSESXTERMINALSUMMARY, SocketID)
                            ReDim odTrades.TerminalData(199)
                        End If
                    End If
                Next
                odTrades.PktCount = 0
                SendData2Clients(odTrades, MessageCodes.BSESXTERMINALSUMMARY, SocketID)
            Else
                SendErrorMsg(SocketID, oRes.Msg, MsgCd)
            End If

        Catch ex As System.Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process BSE-SX Terminal Summary Report Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Gives a client-wise view of terminal data. It calls the same GetCurrencyTerminalSummary as
    ''' the terminal summary handler, but fills client fields from each row and replies in
    ''' 200-record packets under CUCLWISETERMINAL.
    ''' </summary>
    Public Sub ProcessCUClWiseTerminalRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal MsgCd As MessageCodes)
        Try
            Dim oReq As ClientPosnRequest = New ClientPosnRequest
            oReq = Bytes2Struct(Bytes2Process, oReq.GetType)
            Dim oRes As New FuncResponse
            oRes = g_oBusLogic.GetCurrencyTerminalSummary(oReq)
            Dim Dt As New DataTable
            If oRes.bStatus Then
                Dt = oRes.oRetObject

                Dim odTrades As New TerminalSummaryResponse
                ReDim odTrades.TerminalData(199)
                odTrades.PktCount = Math.Ceiling(Dt.Rows.Count / 200)
                Dim Row As Integer
                Dim ArrayIndex As Integer

                For Row = 0 To Dt.Rows.Count - 1
                    ArrayIndex = Row Mod 200
                    ' Only the client code, branch code and name, client name and the five money
                    ' values are set here; all other TerminalData fields keep the defaults from
                    ' the ReDim.
                    With odTrades.TerminalData(ArrayIndex)
                        .ClientCode = Dt.Rows(Row)("ClientCode").ToString
                        ' BranchCode, ClientName and BranchName become empty strings when their
                        ' columns are absent, so a missing optional column never throws. The full
                        ' odTrades.TerminalData(ArrayIndex) path writes the same element the With
                        ' block targets.
                        If Dt.Columns.IndexOf("BranchCode") <> -1 Then
                            odTrades.TerminalData(ArrayIndex).BranchCode = Dt.Rows(Row)("BranchCode").ToString()
                        Else
                            odTrades.TerminalData(ArrayIndex).BranchCode = ""
                        End If

                        If Dt.Columns.IndexOf("ClientName") <> -1 Then
                            odTrades.TerminalData(ArrayIndex).ClientName = Dt.Rows(Row)("ClientName").ToString()
                        Else
                            odTrades.TerminalData(ArrayIndex).ClientName = ""
                        End If
                        If Dt.Columns.IndexOf("BranchName") <> -1 Then
                            odTrades.TerminalData(ArrayIndex).BranchName = Dt.Rows(Row)("BranchName").ToString()
                        Else
                            odTrades.TerminalData(ArrayIndex).BranchName = ""
                        End If
                        .BuyValue = CDbl(Dt.Rows(Row)("BuyValue")) * 100
                        .SellValue = CDbl(Dt.Rows(Row)("SellValue")) * 100
                        .M2M = CDbl(Dt.Rows(Row)("M2M")) * 100
                        .NetTurnOver = CDbl(Dt.Rows(Row)("NetTurnOver")) * 100
                        .TotalTurnOver = CDbl(Dt.Rows(Row)("TotalTurnOver")) * 100
                    End With
                    If (Row + 1) Mod 200 = 0 Then
                        If Not Row = Dt.Rows.Count - 1 Then
                            odTrades.PktCount = odTrades.PktCount - 1
                            SendData2Clients(odTrades, MessageCodes.CUCLWISETERMINAL, SocketID)
                            ReDim odTrades.TerminalData(199)
                        End If
                    End If
                Next
                ' The closing packet with PktCount 0 is sent even for an empty table, as in every
                ' handler in this module.
                odTrades.PktCount = 0
                SendData2Clients(odTrades, MessageCodes.CUCLWISETERMINAL, SocketID)
            Else
                SendErrorMsg(SocketID, oRes.Msg, MsgCd)
            End If

        Catch ex As System.Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process NSE-SX Client Wise Terminal Summary Request", MsgCd)
        End Try
    End Sub
End Module
