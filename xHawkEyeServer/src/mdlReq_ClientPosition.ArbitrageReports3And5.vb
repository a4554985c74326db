' Serves four arbitrage report requests. Each handler decodes the request bytes into a dealer-ID
' structure and asks the shared g_oBusLogic object for a DataTable. It then streams the rows back
' on the same socket as stArbitrageRep3Response packets of up to 150 entries, with fractional
' amounts multiplied by 100 and stored as Long. Pktcount counts down across the packets and is 0
' on the last one, which marks the end of the report. A failed business call, or any exception, is
' answered with SendErrorMsg under the caller's message code.
Imports System.Data.SqlClient
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary
Imports ClientServer.mdlCommon
Imports C1.C1Zip
Partial Public Module mdlReq_ClientPosition


    ''' <summary>
    ''' Builds report 3 for the requested dealer from GetArbitrageRep3Details and replies with
    ''' WsDlPositionArbitrageDetailsRep3. Some columns are read without an IndexOf check
    ''' (ClientCode, ScripCodeNSE, SymbolSeries, CMQty, the three FNO columns, BSEQty and NetQty),
    ''' so they must exist. A missing column or a DBNull value throws and ends in an error reply. If
    ''' that happens past row 150, earlier packets have already gone out.
    ''' </summary>
    Public Sub ProcessArbitReport3DetailRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Int32, ByVal sRepType As String, ByVal MsgCd As MessageCodes)
        ' Created before the Try so the Catch can still read Msg when decoding or the business
        ' call throws; in that case Msg is whatever a new FuncResponse holds.
        Dim oFuncResponse As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim oDealer As New stDealerIDRequest
            ' Bytes2Struct lays the raw request bytes onto the stDealerIDRequest layout; the New
            ' instance above only supplies the target type.
            oDealer = CType(ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, oDealer.GetType), stDealerIDRequest)

            oFuncResponse = g_oBusLogic.GetArbitrageRep3Details(oDealer)

            If oFuncResponse.bStatus Then
                Dim sTable As DataTable = oFuncResponse.oRetObject
                Dim oArbitDetails As New stArbitrageRep3Response
                ' Number of packets, rounded up: 320 rows gives 320/150 = 2.13, so 3. The /
                ' operator divides as Double, which is why Ceiling works, and the result converts
                ' implicitly to Int32. With no rows it is 0, the loop is skipped, and one packet
                ' of default entries goes out with Pktcount -1.
                Dim ProcessCount As Int32 = Math.Ceiling(sTable.Rows.Count / 150)
                ' Fixed 150-slot buffer; slots the last batch does not fill keep default values,
                ' so every packet carries 150 entries.
                ReDim oArbitDetails.ArbitrageRep3Data(150 - 1)
                For iCount As Int32 = 0 To sTable.Rows.Count - 1
                    ' Slot of this row inside the current packet; row 150 wraps back to slot 0
                    ' after the previous packet was sent and the buffer replaced.
                    Dim Index As Int32 = iCount Mod 150
                    oArbitDetails.Pktcount = ProcessCount
                    With oArbitDetails.ArbitrageRep3Data(Index)
                        .DealerID = sTable.Rows(iCount)("ClientCode").ToString
                        .NSEScripCode = sTable.Rows(iCount)("ScripCodeNSE").ToString
                        .SymbolSeries = sTable.Rows(iCount)("SymbolSeries").ToString
                        ' Columns.IndexOf returns -1 for an absent column, so optional columns are
                        ' read only when the result set has them; otherwise the field keeps its
                        ' default.
                        If sTable.Columns.IndexOf("OpBal") <> -1 Then
                            .OpBal = CType(sTable.Rows(iCount)("OpBal"), Long)
                        End If
                        .CMQty = CType(sTable.Rows(iCount)("CMQty"), Long)
                        .CurrFNO = CType(sTable.Rows(iCount)("CurrFNO"), Long)
                        .NearFNO = CType(sTable.Rows(iCount)("NearFNO"), Long)
                        .FarFNO = CType(sTable.Rows(iCount)("FarFNO"), Long)
                        .BCashQty = CType(sTable.Rows(iCount)("BSEQty"), Long)
                        .NetQty = CType(sTable.Rows(iCount)("NetQty"), Long)
                        If sTable.Columns.IndexOf("CurrExpense") <> -1 Then
                            ' Amounts travel as hundredths in a Long: 12.5 becomes 1250. CType to
                            ' Long rounds to the nearest whole number instead of truncating, so a
                            ' product such as 1249.9999 from floating-point error still yields
                            ' 1250.
                            .CurrExpense = CType(CType(sTable.Rows(iCount)("CurrExpense"), Double) * 100, Long)
                        End If

                        If sTable.Columns.IndexOf("PNL") <> -1 Then
                            .PNL = CType(CType(sTable.Rows(iCount)("PNL"), Double) * 100, Long)
                        End If

                        If sTable.Columns.IndexOf("PNLExpense") <> -1 Then
                            .PNLExpense = CType(CType(sTable.Rows(iCount)("PNLExpense"), Double) * 100, Long)
                        End If

                        If sTable.Columns.IndexOf("Booked") <> -1 Then
                            .Booked = CType(CType(sTable.Rows(iCount)("Booked"), Double) * 100, Long)
                        End If
                        If sTable.Columns.IndexOf("M2M") <> -1 Then
                            .M2M = CType(CType(sTable.Rows(iCount)("M2M"), Double) * 100, Long)
                        End If

                        If sTable.Columns.IndexOf("BkdM2M") <> -1 Then
                            .BkdM2M = CType(CType(sTable.Rows(iCount)("BkdM2M"), Double) * 100, Long)
                        End If
                        If sTable.Columns.IndexOf("BKDM2MExpenses") <> -1 Then
                            .BKDM2MExpense = CType(CType(sTable.Rows(iCount)("BKDM2MExpenses"), Double) * 100, Long)
                        End If


                        If sTable.Columns.IndexOf("Latency") <> -1 Then
                            .Latency = CType(sTable.Rows(iCount)("Latency"), Long)
                        End If
                        If sTable.Columns.IndexOf("FundUtilization") <> -1 Then
                            .FundUtil = CType(sTable.Rows(iCount)("FundUtilization"), Long)
                        End If

                    End With

                    ' A packet is full after every 150th row. The last-row check matters when the
                    ' table size is an exact multiple of 150. Without it, that final batch would
                    ' be sent here and then again after the loop. Instead it is left for the send
                    ' below, so it carries Pktcount 0.
                    If (iCount + 1) Mod 150 = 0 Then
                        If iCount <> sTable.Rows.Count - 1 Then
                            ' Countdown: with 320 rows, ProcessCount starts at 3, and the packets
                            ' go out with Pktcount 2, then 1, then 0 after the loop.
                            ProcessCount = ProcessCount - 1
                            oArbitDetails.Pktcount = ProcessCount
                            SendData2Clients(oArbitDetails, MessageCodes.WsDlPositionArbitrageDetailsRep3, SocketID)
                            ' ReDim without Preserve allocates a fresh, default-filled array. Rows
                            ' from the previous packet therefore never carry into the next one,
                            ' and the array just handed to SendData2Clients is not overwritten.
                            ReDim oArbitDetails.ArbitrageRep3Data(150 - 1)
                        End If
                    End If

                Next
                ' Sends the last, possibly partial, batch; for any non-empty table ProcessCount
                ' reaches 0 here.
                ProcessCount = ProcessCount - 1
                oArbitDetails.Pktcount = ProcessCount
                SendData2Clients(oArbitDetails, MessageCodes.WsDlPositionArbitrageDetailsRep3, SocketID)
            Else
                ' The business layer reported failure; its Msg is relayed under the request's own
                ' code, not the report's reply code.
                SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ' Lands here for decode or business-layer exceptions, and for conversion errors: a
            ' missing column, or a DBNull or non-numeric value in a CType.
            ErrorLog(ex)
            SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Currency variant of report 3. It uses the same batching, takes its data from
    ''' GetArbitrageCurr3Details and replies with WsDlCurrencyArbitrageDetailsRep3. CMQty and
    ''' BCashQty are never filled and stay at their defaults. Only OpBal and FundUtilization are
    ''' optional; the expense, PNL, M2M and Latency columns must be present.
    ''' </summary>
    Public Sub ProcessArbitCurr3DetailRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Int32, ByVal sRepType As String, ByVal MsgCd As MessageCodes)
        Dim oFuncResponse As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim oDealer As New stDealerIDRequest
            oDealer = CType(ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, oDealer.GetType), stDealerIDRequest)

            oFuncResponse = g_oBusLogic.GetArbitrageCurr3Details(oDealer)

            If oFuncResponse.bStatus Then
                Dim sTable As DataTable = oFuncResponse.oRetObject
                Dim oArbitDetails As New stArbitrageRep3Response
                Dim ProcessCount As Int32 = Math.Ceiling(sTable.Rows.Count / 150)
                ReDim oArbitDetails.ArbitrageRep3Data(150 - 1)
                For iCount As Int32 = 0 To sTable.Rows.Count - 1
                    Dim Index As Int32 = iCount Mod 150
                    oArbitDetails.Pktcount = ProcessCount
                    With oArbitDetails.ArbitrageRep3Data(Index)
                        .DealerID = sTable.Rows(iCount)("ClientCode").ToString
                        .NSEScripCode = sTable.Rows(iCount)("ScripCodeNSE").ToString
                        .SymbolSeries = sTable.Rows(iCount)("SymbolSeries").ToString
                        If sTable.Columns.IndexOf("OpBal") <> -1 Then
                            .OpBal = CType(sTable.Rows(iCount)("OpBal"), Long)
                        End If

                        .CurrFNO = CType(sTable.Rows(iCount)("CurrFNO"), Long)
                        .NearFNO = CType(sTable.Rows(iCount)("NearFNO"), Long)
                        .FarFNO = CType(sTable.Rows(iCount)("FarFNO"), Long)
                        .NetQty = CType(sTable.Rows(iCount)("NetQty"), Long)
                        ' Read unconditionally here, unlike report 3, and scaled to hundredths the
                        ' same way.
                        .CurrExpense = CType(CType(sTable.Rows(iCount)("CurrExpense"), Double) * 100, Long)

                        .PNL = CType(CType(sTable.Rows(iCount)("PNL"), Double) * 100, Long)
                        .PNLExpense = CType(CType(sTable.Rows(iCount)("PNLExpense"), Double) * 100, Long)
                        .Booked = CType(CType(sTable.Rows(iCount)("Booked"), Double) * 100, Long)

                        .M2M = CType(CType(sTable.Rows(iCount)("M2M"), Double) * 100, Long)
                        .BkdM2M = CType(CType(sTable.Rows(iCount)("BkdM2M"), Double) * 100, Long)
                        .BKDM2MExpense = CType(CType(sTable.Rows(iCount)("BKDM2MExpenses"), Double) * 100, Long)

                        .Latency = CType(sTable.Rows(iCount)("Latency"), Long)
                        If sTable.Columns.IndexOf("FundUtilization") <> -1 Then
                            .FundUtil = CType(sTable.Rows(iCount)("FundUtilization"), Long)
                        End If
                    End With

                    ' Same full-packet rule as report 3, including the hold-back of an exact final
                    ' batch for the send after the loop.
                    If (iCount + 1) Mod 150 = 0 Then
                        If iCount <> sTable.Rows.Count - 1 Then
                            ProcessCount = ProcessCount - 1
                            oArbitDetails.Pktcount = ProcessCount
                            SendData2Clients(oArbitDetails, MessageCodes.WsDlCurrencyArbitrageDetailsRep3, SocketID)
                            ReDim oArbitDetails.ArbitrageRep3Data(150 - 1)
                        End If
                    End If

                Next
                ' Final packet, with Pktcount 0 for a non-empty table.
                ProcessCount = ProcessCount - 1
                oArbitDetails.Pktcount = ProcessCount
                SendData2Clients(oArbitDetails, MessageCodes.WsDlCurrencyArbitrageDetailsRep3, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Group-wise report 3. ClientCode fills GroupID instead of DealerID, the data comes from
    ''' GetGrpWiseArbitrageRep3Details, and replies use WsDlGrpPositionArbitrageDetailsRep3. No
    ''' column is optional, so any missing column ends in an error reply.
    ''' </summary>
    Public Sub ProcessGrpWiseArbitReport3DetailRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Int32, ByVal MsgCd As MessageCodes)
        Dim oFuncResponse As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim oDealer As New stDealerIDRequest
            oDealer = CType(ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, oDealer.GetType), stDealerIDRequest)

            oFuncResponse = g_oBusLogic.GetGrpWiseArbitrageRep3Details(oDealer)

            If oFuncResponse.bStatus Then
                Dim sTable As DataTable = oFuncResponse.oRetObject
                Dim oArbitDetails As New stArbitrageRep3Response
                Dim ProcessCount As Int32 = Math.Ceiling(sTable.Rows.Count / 150)
                ReDim oArbitDetails.ArbitrageRep3Data(150 - 1)
                For iCount As Int32 = 0 To sTable.Rows.Count - 1
                    Dim Index As Int32 = iCount Mod 150
                    oArbitDetails.Pktcount = ProcessCount
                    With oArbitDetails.ArbitrageRep3Data(Index)
                        .GroupID = sTable.Rows(iCount)("ClientCode").ToString
                        .NSEScripCode = sTable.Rows(iCount)("ScripCodeNSE").ToString
                        .SymbolSeries = sTable.Rows(iCount)("SymbolSeries").ToString
                        ' A DataRow lookup by name falls back to a case-insensitive match, so
                        ' "CMQTy" finds a CMQty column.
                        .CMQty = CType(sTable.Rows(iCount)("CMQTy"), Long)
                        .CurrFNO = CType(sTable.Rows(iCount)("CurrFNO"), Long)
                        .NearFNO = CType(sTable.Rows(iCount)("NearFNO"), Long)
                        .FarFNO = CType(sTable.Rows(iCount)("FarFNO"), Long)
                        .BCashQty = CType(sTable.Rows(iCount)("BSEQty"), Long)
                        .NetQty = CType(sTable.Rows(iCount)("NetQty"), Long)
                        ' Scaled to hundredths and rounded to Long like the other amounts.
                        .BCashExpenses = CType(CType(sTable.Rows(iCount)("BCashExpenses"), Double) * 100, Long)
                        .NCashExpenses = CType(CType(sTable.Rows(iCount)("NCashExpenses"), Double) * 100, Long)
                        .Booked = CType(CType(sTable.Rows(iCount)("Booked"), Double) * 100, Long)
                        .M2M = CType(CType(sTable.Rows(iCount)("M2M"), Double) * 100, Long)
                        .BkdM2M = CType(CType(sTable.Rows(iCount)("BkdM2M"), Double) * 100, Long)
                        .Latency = CType(sTable.Rows(iCount)("Latency"), Long)

                    End With

                    ' Packets are cut every 150 rows; an exact final batch waits for the send
                    ' after the loop.
                    If (iCount + 1) Mod 150 = 0 Then
                        If iCount <> sTable.Rows.Count - 1 Then
                            ProcessCount = ProcessCount - 1
                            oArbitDetails.Pktcount = ProcessCount
                            SendData2Clients(oArbitDetails, MessageCodes.WsDlGrpPositionArbitrageDetailsRep3, SocketID)
                            ReDim oArbitDetails.ArbitrageRep3Data(150 - 1)
                        End If
                    End If

                Next
                ' Last batch; Pktcount reaches 0 here unless the table was empty.
                ProcessCount = ProcessCount - 1
                oArbitDetails.Pktcount = ProcessCount
                SendData2Clients(oArbitDetails, MessageCodes.WsDlGrpPositionArbitrageDetailsRep3, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
        End Try
    End Sub


    ''' <summary>
    ''' Report 5 reads the same GetArbitrageRep3Details result as report 3. It fills the TCCM, TCFO,
    ''' STT, STAMP and Expenses fields and replies with WsDlDateWiseArbitrageDetail. Every column it
    ''' reads is required.
    ''' </summary>
    Public Sub ProcessArbitReport5Request(ByVal Bytes2Process() As Byte, ByVal SocketID As Int32, ByVal MsgCd As MessageCodes)
        Dim oFuncResponse As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim oDealer As New stDealerIDRequest
            oDealer = CType(ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, oDealer.GetType), stDealerIDRequest)

            oFuncResponse = g_oBusLogic.GetArbitrageRep3Details(oDealer)

            If oFuncResponse.bStatus Then
                Dim sTable As DataTable = oFuncResponse.oRetObject
                Dim oArbitDetails As New stArbitrageRep3Response
                Dim ProcessCount As Int32 = Math.Ceiling(sTable.Rows.Count / 150)
                ReDim oArbitDetails.ArbitrageRep3Data(150 - 1)
                For iCount As Int32 = 0 To sTable.Rows.Count - 1
                    Dim Index As Int32 = iCount Mod 150
                    oArbitDetails.Pktcount = ProcessCount
                    With oArbitDetails.ArbitrageRep3Data(Index)
                        .DealerID = sTable.Rows(iCount)("ClientCode").ToString
                        .NSEScripCode = sTable.Rows(iCount)("ScripCodeNSE").ToString
                        .SymbolSeries = sTable.Rows(iCount)("SymbolSeries").ToString
                        ' Unlike report 3, OpBal is read as Double and multiplied by 100 here. The
                        ' Double product converts implicitly on assignment to the field's type.
                        .OpBal = CType(sTable.Rows(iCount)("OPBal"), Double) * 100
                        .CMQty = CType(sTable.Rows(iCount)("CMQTy"), Long)
                        .CurrFNO = CType(sTable.Rows(iCount)("CurrFNO"), Long)
                        .NearFNO = CType(sTable.Rows(iCount)("NearFNO"), Long)
                        .FarFNO = CType(sTable.Rows(iCount)("FarFNO"), Long)
                        .BCashQty = CType(sTable.Rows(iCount)("BSEQty"), Long)
                        .NetQty = CType(sTable.Rows(iCount)("NetQty"), Long)
                        .TCCM = CType(CType(sTable.Rows(iCount)("TCCM"), Double) * 100, Long)
                        .TCFO = CType(CType(sTable.Rows(iCount)("TCFO"), Double) * 100, Long)
                        .STTCM = CType(CType(sTable.Rows(iCount)("STTCM"), Double) * 100, Long)
                        .STTFO = CType(CType(sTable.Rows(iCount)("STTFO"), Double) * 100, Long)
                        .STTDEL = CType(CType(sTable.Rows(iCount)("STTDEL"), Double) * 100, Long)
                        .STAMP = CType(CType(sTable.Rows(iCount)("STAMP"), Double) * 100, Long)
                        .Expenses = CType(CType(sTable.Rows(iCount)("Expenses"), Double) * 100, Long)
                        .Booked = CType(CType(sTable.Rows(iCount)("Booked"), Double) * 100, Long)
                        .M2M = CType(CType(sTable.Rows(iCount)("M2M"), Double) * 100, Long)
                        .BkdM2M = CType(CType(sTable.Rows(iCount)("BkdM2M"), Double) * 100, Long)
                        .Latency = CType(sTable.Rows(iCount)("Latency"), Long)

                    End With

                    ' Same countdown as report 3; a table of exactly 300 rows sends one packet
                    ' here with Pktcount 1, and the second after the loop.
                    If (iCount + 1) Mod 150 = 0 Then
                        If iCount <> sTable.Rows.Count - 1 Then
                            ProcessCount = ProcessCount - 1
                            oArbitDetails.Pktcount = ProcessCount
                            SendData2Clients(oArbitDetails, MessageCodes.WsDlDateWiseArbitrageDetail, SocketID)
                            ReDim oArbitDetails.ArbitrageRep3Data(150 - 1)
                        End If
                    End If

                Next
                ' Closing packet; the client sees Pktcount 0 for a non-empty table.
                ProcessCount = ProcessCount - 1
                oArbitDetails.Pktcount = ProcessCount
                SendData2Clients(oArbitDetails, MessageCodes.WsDlDateWiseArbitrageDetail, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' If the exception arose while building packets, Msg comes from the business call that
            ' had succeeded, and some packets may already have been sent.
            SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
        End Try
    End Sub

End Module
