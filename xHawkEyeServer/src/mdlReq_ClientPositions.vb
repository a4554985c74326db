' Answers client requests for arbitrage reports by getting a DataTable from g_oBusLogic and
' streaming its rows back to the requesting socket in fixed-size packets. Every handler follows
' the same path. It may first turn the request bytes into a request structure. It then calls the
' business layer and copies each row into a slot of a preallocated array. The array is sent
' through SendData2Clients after every 100 or 150 rows, and whatever remains is sent after the
' loop. Pktcount counts down as packets go out, so the last packet of a non-empty reply carries 0.
' A failed business call or any exception is answered with SendErrorMsg under the incoming message
' code.
Imports System.Net.Sockets
Imports xHawkEyeStructures
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure

Partial Public Module mdlReq_ClientPosition

    '04 Jan 2015
    Public Sub ProcessArbitReportISecWiseDetRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        ' Replies with the security-wise detail rows in 100-row packets under ArbitrageRepI.
        ' oFuncRes is created before the Try so the Catch block can still read a Msg when the
        ' exception is thrown before the business call returns.
        Dim oFuncRes As New ClassLibrary.mdlStructure.FuncResponse

        Try
            Dim structReq As New mdlStructures.ClientPositionDataRequest

            ' The instance built by New only supplies the target type for Bytes2Struct and is then
            ' replaced by the deserialized request.
            structReq = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, structReq.GetType())
            oFuncRes = g_oBusLogic.GetArbitrageReportISecWiseDetailsData(structReq)

            Dim nLp As Integer
            If oFuncRes.bStatus Then

                Dim oClntPosDT As DataTable
                oClntPosDT = oFuncRes.oRetObject

                'We will just continue sendoff streaming data client This will ensure that client 
                'gets exactly same copy of Whole Object instead of deltas


                Dim structClntPos As New mdlStructures.stArbritage1Details
                Dim intPktNum As Integer
                structClntPos.Data = New stArbritage1DetailsData(99) {}

                ' In VB '/' is floating-point division, so Ceiling rounds a partial batch up. For
                ' example, 250 rows give 3. Each mid-stream send decrements first, so those
                ' packets go out as 2, 1 and then 0 from the final send.
                structClntPos.Pktcount = Math.Ceiling(oClntPosDT.Rows.Count / 100)
                For nLp = 0 To oClntPosDT.Rows.Count - 1
                    ' This is the slot within the current 100-slot batch, not a packet number. For
                    ' example, row 205 lands in slot 5 of the third packet.
                    intPktNum = nLp Mod 100
                    With structClntPos.Data(intPktNum)
                        ' DataRow.Item throws when a column is absent, and a CDbl of DBNull also
                        ' throws. Either jumps to the Catch block, which sends an error after any
                        ' packets already sent, and those are not withdrawn.
                        .BranchCode = oClntPosDT.Rows(nLp).Item("BranchID")
                        .ClientCode = oClntPosDT.Rows(nLp).Item("ClientCode")
                        .Sector = oClntPosDT.Rows(nLp).Item("Sector")
                        .BSEScripCode = oClntPosDT.Rows(nLp).Item("ScripCode")
                        .NSEScripCode = oClntPosDT.Rows(nLp).Item("ScripCodeNSE")
                        .Exchange = getStrDataIFColExists(oClntPosDT.Rows(nLp), "Exchange")

                        .SymbolSeries = oClntPosDT.Rows(nLp).Item("SymbolSeries")
                        .BOD = oClntPosDT.Rows(nLp).Item("BOD")
                        .Rate = oClntPosDT.Rows(nLp).Item("Rate")
                        .BuyQty = oClntPosDT.Rows(nLp).Item("BuyQty")
                        .BuyAvgRate = oClntPosDT.Rows(nLp).Item("BuyAvgRate")
                        .BuyValue = oClntPosDT.Rows(nLp).Item("BuyValue")
                        .SellQty = oClntPosDT.Rows(nLp).Item("SellQty")
                        .SellAvgRate = oClntPosDT.Rows(nLp).Item("SellAvgRate")
                        .SellValue = oClntPosDT.Rows(nLp).Item("SellValue")
                        .NetValue = oClntPosDT.Rows(nLp).Item("NetValue")
                        .LastRate = oClntPosDT.Rows(nLp).Item("LastRate")
                        .SPANMgn = oClntPosDT.Rows(nLp).Item("SpanMgn")
                        .ExposureMgn = oClntPosDT.Rows(nLp).Item("ExpMgn")
                    End With

                    ' A full batch is sent here only when more rows follow, and the after-loop
                    ' send covers the last row. With 200 rows, sending at row 199 as well would
                    ' add an extra packet of default slots.
                    If ((nLp + 1) Mod 100 = 0) Then
                        If (nLp <> oClntPosDT.Rows.Count - 1) Then
                            structClntPos.Pktcount -= 1
                            ' The extra parentheses pass the structure as an expression, so even a
                            ' ByRef parameter in SendData2Clients cannot reassign the local
                            ' variable.
                            SendData2Clients((structClntPos), mdlStructures.MessageCodes.ArbitrageRepI, SocketID)
                            ' A fresh array is allocated instead of reusing the sent one. The next
                            ' batch then writes into new storage, and the unused tail of a short
                            ' final batch stays at default values instead of repeating the
                            ' previous batch's rows.
                            structClntPos.Data = New stArbritage1DetailsData(99) {}
                        End If
                    End If


                Next
                ' Forced to 0 rather than decremented, so the final packet always carries 0. With
                ' an empty table the only packet sent has 0 and all slots at their defaults.
                structClntPos.Pktcount = 0
                SendData2Clients((structClntPos), mdlStructures.MessageCodes.ArbitrageRepI, SocketID)


            Else
                SendErrorMsg(SocketID, oFuncRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' The error text is whatever Msg oFuncRes holds at this point. That is the
            ' default-constructed response when deserialization or the business call threw.
            SendErrorMsg(SocketID, oFuncRes.Msg, MsgCd)
        End Try

    End Sub


    ''' <summary>
    ''' The business call takes no request, so Bytes2Process is never read. Replies go out in
    ''' 100-row packets under ArbitrageR2, with the money columns multiplied by 100 before packing.
    ''' </summary>
    Public Sub ProcessArbitReport2Request(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim oFuncRes As New ClassLibrary.mdlStructure.FuncResponse

        Try
            oFuncRes = g_oBusLogic.GetArbitrageReport2()

            Dim nLp As Integer
            If oFuncRes.bStatus Then

                Dim oClntPosDT As DataTable
                oClntPosDT = oFuncRes.oRetObject

                'We will just continue sendoff streaming data client This will ensure that client 
                'gets exactly same copy of Whole Object instead of deltas

                Dim nPktCnt As Integer
                ' Unlike the first handler, the count lives in a local and is copied into Pktcount
                ' only just before each send.
                nPktCnt = Math.Ceiling(oClntPosDT.Rows.Count / 100)
                Dim structClntPos As New mdlStructures.ArbitrageReport2
                Dim intPktNum As Integer
                structClntPos.ARReport2Data = New mdlStructures.ArbitrageRep2Data(99) {}


                For nLp = 0 To oClntPosDT.Rows.Count - 1
                    intPktNum = nLp Mod 100
                    With structClntPos.ARReport2Data(intPktNum)
                        .ClientName = oClntPosDT.Rows(nLp).Item("ClientName")
                        ' Values are scaled by 100 after conversion to Double. For example, 2.5
                        ' becomes 250.
                        .GrossExpenses = CDbl(oClntPosDT.Rows(nLp).Item("GrossExpenses")) * 100
                        .FundUtil = CDbl(oClntPosDT.Rows(nLp).Item("FundUtil")) * 100
                        .Expenses = CDbl(oClntPosDT.Rows(nLp).Item("Expenses")) * 100
                        .NetProfitLoss = CDbl(oClntPosDT.Rows(nLp).Item("NetProfitLoss")) * 100
                        .LatencyTime = oClntPosDT.Rows(nLp).Item("LatencyTime")
                    End With

                    If ((nLp + 1) Mod 100 = 0) Then
                        If (nLp <> oClntPosDT.Rows.Count - 1) Then
                            nPktCnt = nPktCnt - 1
                            structClntPos.Pktcount = nPktCnt
                            SendData2Clients((structClntPos), mdlStructures.MessageCodes.ArbitrageR2, SocketID)
                            structClntPos.ARReport2Data = New mdlStructures.ArbitrageRep2Data(99) {}
                        End If
                    End If


                Next
                ' One more decrement for the final packet. With 250 rows the sends carry 2, 1 and
                ' 0. With zero rows no send happens in the loop, and the single packet carries -1.
                nPktCnt = nPktCnt - 1
                structClntPos.Pktcount = nPktCnt
                SendData2Clients((structClntPos), mdlStructures.MessageCodes.ArbitrageR2, SocketID)


            Else
                SendErrorMsg(SocketID, oFuncRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oFuncRes.Msg, MsgCd)
        End Try

    End Sub
    ''' <summary>
    ''' sRepType selects both the column mapping and the message code: "AR3" uses ArbitrageR3 and
    ''' "AR4" uses ArbitrageR4. For any other value no slot is filled and nothing is sent, not even
    ''' an error. Packets hold 150 rows.
    ''' </summary>
    Public Sub ProcessArbitReport3Request(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sRepType As String, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim oFuncRes As New ClassLibrary.mdlStructure.FuncResponse

        Try
            Dim structReq As New mdlStructures.ClientPosnRequest

            structReq = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, structReq.GetType())
            oFuncRes = g_oBusLogic.GetArbitrageRep3Data(structReq)

            Dim nLp As Integer
            If oFuncRes.bStatus Then

                Dim oClntPosDT As DataTable
                oClntPosDT = oFuncRes.oRetObject

                'We will just continue sendoff streaming data client This will ensure that client 
                'gets exactly same copy of Whole Object instead of deltas

                Dim nPktCnt As Integer
                ' The batch size here is 150 rows. For example, 400 rows give 3 packets, sent with
                ' counts 2, 1 and 0.
                nPktCnt = Math.Ceiling(oClntPosDT.Rows.Count / 150)
                Dim structClntPos As New mdlStructures.stArbitrageRep3Response
                Dim intPktNum As Integer
                structClntPos.ArbitrageRep3Data = New mdlStructures.stArbitrageRep3Data(149) {}


                For nLp = 0 To oClntPosDT.Rows.Count - 1
                    intPktNum = nLp Mod 150
                    ' This rewrites Pktcount on every row. The value that actually goes out is the
                    ' one set just before each send.
                    structClntPos.Pktcount = nPktCnt
                    If sRepType = "AR3" Then
                        With structClntPos.ArbitrageRep3Data(intPktNum)
                            .DealerID = oClntPosDT.Rows(nLp).Item("ClientCode").ToString()
                            ' Optional columns are checked with Columns.IndexOf so a table without
                            ' them leaves the field at its default instead of throwing.
                            If oClntPosDT.Columns.IndexOf("BOD") <> -1 Then
                                .OpBal = oClntPosDT.Rows(nLp).Item("BOD")
                            End If

                            .CMQty = oClntPosDT.Rows(nLp).Item("CMQTy")
                            .CurrFNO = oClntPosDT.Rows(nLp).Item("CurrFNO")
                            .NearFNO = oClntPosDT.Rows(nLp).Item("NearFNO")
                            .FarFNO = oClntPosDT.Rows(nLp).Item("FarFNO")
                            .BCashQty = oClntPosDT.Rows(nLp).Item("BSEQty")
                            .NetQty = oClntPosDT.Rows(nLp).Item("NetQty")
                            .Latency = oClntPosDT.Rows(nLp).Item("Latency")
                            If oClntPosDT.Columns.IndexOf("CashFundUtilised") <> -1 Then
                                ' Like the other optional AR3 amounts, this is scaled by 100 only
                                ' when the column is present.
                                .CashFundUtilised = CDbl(oClntPosDT.Rows(nLp).Item("CashFundUtilised")) * 100
                            End If
                            If oClntPosDT.Columns.IndexOf("FNOMgn") <> -1 Then
                                .FNOMgn = CDbl(oClntPosDT.Rows(nLp).Item("FNOMgn")) * 100
                            End If
                            If oClntPosDT.Columns.IndexOf("Expense") <> -1 Then
                                .Expense = CDbl(oClntPosDT.Rows(nLp).Item("Expense")) * 100
                            End If
                            If oClntPosDT.Columns.IndexOf("PNLExpense") <> -1 Then
                                .PNLExpense = CDbl(oClntPosDT.Rows(nLp).Item("PNLExpense")) * 100
                            End If
                            If oClntPosDT.Columns.IndexOf("BkdM2MExpense") <> -1 Then
                                .BKDM2MExpense = CDbl(oClntPosDT.Rows(nLp).Item("BkdM2MExpense")) * 100
                            End If

                        End With
                    ElseIf sRepType = "AR4" Then

                        ' The AR4 mapping reads FundUtilization, Expenses and NetPL as they are,
                        ' without the ×100 scaling used for AR3. It does not read BOD or the
                        ' optional AR3 columns. All of its columns are required.
                        With structClntPos.ArbitrageRep3Data(intPktNum)
                            .DealerID = oClntPosDT.Rows(nLp).Item("ClientCode").ToString()
                            .CMQty = oClntPosDT.Rows(nLp).Item("CMQTy")
                            .CurrFNO = oClntPosDT.Rows(nLp).Item("CurrFNO")
                            .NearFNO = oClntPosDT.Rows(nLp).Item("NearFNO")
                            .FarFNO = oClntPosDT.Rows(nLp).Item("FarFNO")
                            .BCashQty = oClntPosDT.Rows(nLp).Item("BSEQty")
                            .NetQty = oClntPosDT.Rows(nLp).Item("NetQty")
                            .Latency = oClntPosDT.Rows(nLp).Item("Latency")
                            .FundUtil = oClntPosDT.Rows(nLp).Item("FundUtilization")
                            .Expenses1 = oClntPosDT.Rows(nLp).Item("Expenses")
                            .NetPL = oClntPosDT.Rows(nLp).Item("NetPL")
                        End With
                    End If

                    ' The same boundary rule as the 100-row handlers, applied at 150. The last
                    ' full batch is left for the after-loop send.
                    If ((nLp + 1) Mod 150 = 0) Then
                        If (nLp <> oClntPosDT.Rows.Count - 1) Then
                            nPktCnt = nPktCnt - 1
                            structClntPos.Pktcount = nPktCnt
                            If sRepType = "AR3" Then
                                ' The message code is chosen again at send time from sRepType,
                                ' matching the mapping used when the slots were filled.
                                SendData2Clients((structClntPos), mdlStructures.MessageCodes.ArbitrageR3, SocketID)
                            ElseIf sRepType = "AR4" Then
                                SendData2Clients((structClntPos), mdlStructures.MessageCodes.ArbitrageR4, SocketID)
                            End If
                            ' A new 150-slot array keeps later rows from overwriting the packet
                            ' just sent and leaves the unused tail of the final batch empty.
                            structClntPos.ArbitrageRep3Data = New mdlStructures.stArbitrageRep3Data(149) {}
                        End If
                    End If
                Next
                ' The final decrement yields 0 for a non-empty table and -1 when the table has no
                ' rows.
                nPktCnt = nPktCnt - 1
                structClntPos.Pktcount = nPktCnt
                If sRepType = "AR3" Then
                    SendData2Clients((structClntPos), mdlStructures.MessageCodes.ArbitrageR3, SocketID)
                ElseIf sRepType = "AR4" Then
                    SendData2Clients((structClntPos), mdlStructures.MessageCodes.ArbitrageR4, SocketID)
                End If

            Else
                SendErrorMsg(SocketID, oFuncRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oFuncRes.Msg, MsgCd)
        End Try

    End Sub
    ''' <summary>
    ''' Uses the same 150-slot response structure as ProcessArbitReport3Request but sends under
    ''' ArbitrageCurr3. Only BOD is optional here. The margin and expense columns are read without
    ''' an IndexOf check, so a missing column ends in the error reply.
    ''' </summary>
    Public Sub ProcessArbitCurr3Request(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim oFuncRes As New ClassLibrary.mdlStructure.FuncResponse

        Try
            Dim structReq As New mdlStructures.ClientPosnRequest

            structReq = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, structReq.GetType())
            oFuncRes = g_oBusLogic.GetArbitrageCurr3Data(structReq)

            Dim nLp As Integer
            If oFuncRes.bStatus Then

                Dim oClntPosDT As DataTable
                oClntPosDT = oFuncRes.oRetObject

                'We will just continue sendoff streaming data client This will ensure that client 
                'gets exactly same copy of Whole Object instead of deltas

                Dim nPktCnt As Integer
                ' 150 rows per packet. For example, 151 rows give 2 packets: one full, then one
                ' holding a single row, sent with counts 1 and 0.
                nPktCnt = Math.Ceiling(oClntPosDT.Rows.Count / 150)
                Dim structClntPos As New mdlStructures.stArbitrageRep3Response
                Dim intPktNum As Integer
                structClntPos.ArbitrageRep3Data = New mdlStructures.stArbitrageRep3Data(149) {}


                For nLp = 0 To oClntPosDT.Rows.Count - 1
                    intPktNum = nLp Mod 150
                    structClntPos.Pktcount = nPktCnt
                    With structClntPos.ArbitrageRep3Data(intPktNum)
                        .DealerID = oClntPosDT.Rows(nLp).Item("ClientCode").ToString()
                        If oClntPosDT.Columns.IndexOf("BOD") <> -1 Then
                            .OpBal = oClntPosDT.Rows(nLp).Item("BOD")
                        End If
                        .CurrFNO = oClntPosDT.Rows(nLp).Item("CurrFNO")
                        .NearFNO = oClntPosDT.Rows(nLp).Item("NearFNO")
                        .FarFNO = oClntPosDT.Rows(nLp).Item("FarFNO")
                        .NetQty = oClntPosDT.Rows(nLp).Item("NetQty")
                        .Latency = oClntPosDT.Rows(nLp).Item("Latency")
                        ' Currency margin and the expense columns are scaled by 100 after CDbl. A
                        ' DBNull in any of them throws and is caught below.
                        .CurrMgn = CDbl(oClntPosDT.Rows(nLp).Item("CurrMgn")) * 100
                        .Expense = CDbl(oClntPosDT.Rows(nLp).Item("Expense")) * 100
                        .PNLExpense = CDbl(oClntPosDT.Rows(nLp).Item("PNLExpense")) * 100
                        .BKDM2MExpense = CDbl(oClntPosDT.Rows(nLp).Item("BkdM2MExpense")) * 100
                    End With

                    If ((nLp + 1) Mod 150 = 0) Then
                        If (nLp <> oClntPosDT.Rows.Count - 1) Then
                            nPktCnt = nPktCnt - 1
                            structClntPos.Pktcount = nPktCnt
                            ' Mid-stream packets go out with the count already decremented, so the
                            ' first of three packets carries 2.
                            SendData2Clients((structClntPos), mdlStructures.MessageCodes.ArbitrageCurr3, SocketID)
                            structClntPos.ArbitrageRep3Data = New mdlStructures.stArbitrageRep3Data(149) {}
                        End If
                    End If
                Next
                nPktCnt = nPktCnt - 1
                structClntPos.Pktcount = nPktCnt
                ' The final send always happens, even for an empty table, where the lone packet
                ' carries -1 and all slots at their defaults.
                SendData2Clients((structClntPos), mdlStructures.MessageCodes.ArbitrageCurr3, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oFuncRes.Msg, MsgCd)
        End Try

    End Sub

    ''' <summary>
    ''' A group-wise version of the AR3 report sent under ArbitrageR5. The table's ClientCode column
    ''' is stored in GroupID rather than DealerID, and only quantity and latency columns are copied.
    ''' </summary>
    Public Sub ProcessGrpWiseArbitReport3Request(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim oFuncRes As New ClassLibrary.mdlStructure.FuncResponse

        Try
            Dim structReq As New mdlStructures.ClientPosnRequest

            structReq = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, structReq.GetType())
            oFuncRes = g_oBusLogic.GetGrpWiseArbitrageRep3Data(structReq)

            Dim nLp As Integer
            If oFuncRes.bStatus Then

                Dim oClntPosDT As DataTable
                oClntPosDT = oFuncRes.oRetObject
                'We will just continue sendoff streaming data client This will ensure that client 
                'gets exactly same copy of Whole Object instead of deltas

                Dim nPktCnt As Integer
                nPktCnt = Math.Ceiling(oClntPosDT.Rows.Count / 150)
                Dim structClntPos As New mdlStructures.stArbitrageRep3Response
                Dim intPktNum As Integer
                structClntPos.ArbitrageRep3Data = New mdlStructures.stArbitrageRep3Data(149) {}


                For nLp = 0 To oClntPosDT.Rows.Count - 1
                    intPktNum = nLp Mod 150
                    structClntPos.Pktcount = nPktCnt
                    With structClntPos.ArbitrageRep3Data(intPktNum)
                        ' ToString turns the code into text. A DBNull here becomes an empty string
                        ' rather than throwing.
                        .GroupID = oClntPosDT.Rows(nLp).Item("ClientCode").ToString()
                        .CMQty = oClntPosDT.Rows(nLp).Item("CMQTy")
                        .CurrFNO = oClntPosDT.Rows(nLp).Item("CurrFNO")
                        .NearFNO = oClntPosDT.Rows(nLp).Item("NearFNO")
                        .FarFNO = oClntPosDT.Rows(nLp).Item("FarFNO")
                        .BCashQty = oClntPosDT.Rows(nLp).Item("BSEQty")
                        .NetQty = oClntPosDT.Rows(nLp).Item("NetQty")
                        .Latency = oClntPosDT.Rows(nLp).Item("Latency")
                    End With

                    ' A batch of 150 is flushed only when more rows remain, so the trailing send
                    ' below never goes out as an extra empty packet.
                    If ((nLp + 1) Mod 150 = 0) Then
                        If (nLp <> oClntPosDT.Rows.Count - 1) Then
                            nPktCnt = nPktCnt - 1
                            structClntPos.Pktcount = nPktCnt
                            SendData2Clients((structClntPos), mdlStructures.MessageCodes.ArbitrageR5, SocketID)
                            structClntPos.ArbitrageRep3Data = New mdlStructures.stArbitrageRep3Data(149) {}
                        End If
                    End If
                Next
                ' The count reaches 0 on the last packet of a non-empty reply.
                nPktCnt = nPktCnt - 1
                structClntPos.Pktcount = nPktCnt
                SendData2Clients((structClntPos), mdlStructures.MessageCodes.ArbitrageR5, SocketID)

            Else
                SendErrorMsg(SocketID, oFuncRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Errors go back under the caller's MsgCd, not ArbitrageR5, so the client sees them
            ' under the code it sent.
            SendErrorMsg(SocketID, oFuncRes.Msg, MsgCd)
        End Try

    End Sub

End Module
