' Turns three report requests into batches of fixed-size response packets sent back to one client
' socket. Each handler decodes the request bytes into a request structure, asks g_oBusLogic for
' the report, and copies each DataTable row into a slot of a fixed-length array, scaling most
' amounts by 100. Each full batch is sent with a packet counter, and the remaining rows go out in
' one last packet. A failed lookup or any exception is answered with SendErrorMsg under the
' caller's message code. Report IX reuses the report VI response structure but sends it under its
' own message code.
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports ClientServer.mdlCommon
Partial Module mdlReq_MoreReports

    'EVNOBEX Commodity Combined report
  Public Sub ProcessEVNOBEXCombinedCommodityRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
      Try
          Dim oFuncResponse As FuncResponse
          Dim stGetBPTCDataRequest As stEVNOBEXDataRequest
          ' The request structure is rebuilt from the raw bytes using its runtime type, so the
          ' byte layout must match stEVNOBEXDataRequest.
          stGetBPTCDataRequest = Bytes2Struct(Bytes2Process, stGetBPTCDataRequest.GetType)
          oFuncResponse = g_oBusLogic.EVNOBEXCombinedCommodity(stGetBPTCDataRequest)
          ' When bStatus is false, no data packets are sent and the business layer's own message
          ' is passed on to the client.
          If oFuncResponse.bStatus Then
              Dim oEVNOBEXDatatable As DataTable
              oEVNOBEXDatatable = New DataTable
              ' The returned object is used directly as the table, so the DataTable created on the
              ' line before is replaced.
              oEVNOBEXDatatable = oFuncResponse.oRetObject
              Dim BPTCCommodityResponse As stEVNOBEXCombinedCommodityResponse
              Dim PktCnt As Integer

              ' Packet count is the row count divided by the batch size and rounded up. For
              ' example, 320 rows give 3 and 0 rows give 0.
              PktCnt = Math.Ceiling(oEVNOBEXDatatable.Rows.Count / 150)
              ' The array always has 150 slots, whatever the row count, so each packet has the
              ' same fixed layout and unused slots keep default values.
              BPTCCommodityResponse.stEVNOBEXCombinedCommodityData = New stEVNOBEXCombinedCommodity(149) {}
              For I As Integer = 0 To oEVNOBEXDatatable.Rows.Count - 1
                  Dim CurrentRow As Integer = I Mod 150
                  With BPTCCommodityResponse.stEVNOBEXCombinedCommodityData(CurrentRow)
                      ' Text columns are converted with ToString and trimmed, so padded database
                      ' text arrives without surrounding spaces.
                      .ClientCode = oEVNOBEXDatatable.Rows(I).Item("ClientCode").ToString.Trim
                      .ClientName = oEVNOBEXDatatable.Rows(I).Item("ClientName").ToString.Trim
                      .FamilyName = oEVNOBEXDatatable.Rows(I).Item("FamilyName").ToString.Trim
                      .BRANCHNAME = oEVNOBEXDatatable.Rows(I).Item("BRANCHNAME").ToString.Trim
                      ' Amounts are sent multiplied by 100, so a balance of 12.34 travels as 1234.
                      ' CDbl throws on a DBNull value, which lands in the Catch block after any
                      ' packets already sent.
                      .McxLedBal = CDbl(oEVNOBEXDatatable.Rows(I).Item("McxLedBal")) * 100
                      .NcdexLedBal = CDbl(oEVNOBEXDatatable.Rows(I).Item("NcdexLedBal")) * 100
                      .TotalLedBal = CDbl(oEVNOBEXDatatable.Rows(I).Item("TotalLedBal")) * 100
                      .McxPrevMgn = CDbl(oEVNOBEXDatatable.Rows(I).Item("McxPrevMgn")) * 100
                      .McxMgn = CDbl(oEVNOBEXDatatable.Rows(I).Item("McxMgn")) * 100
                      .NcdexPrevMgn = CDbl(oEVNOBEXDatatable.Rows(I).Item("NcdexPrevMgn")) * 100
                      .NcdexMgn = CDbl(oEVNOBEXDatatable.Rows(I).Item("NcdexMgn")) * 100
                      .TotalPrevMargn = CDbl(oEVNOBEXDatatable.Rows(I).Item("TotalPrevMargn")) * 100
                      .TotalMgn = CDbl(oEVNOBEXDatatable.Rows(I).Item("TotalMgn")) * 100
                      .TotalIncDecMgn = CDbl(oEVNOBEXDatatable.Rows(I).Item("TotalIncDecMgn")) * 100
                      .TotalBkd = CDbl(oEVNOBEXDatatable.Rows(I).Item("TotalBkd")) * 100
                      .TotalM2M = CDbl(oEVNOBEXDatatable.Rows(I).Item("TotalM2M")) * 100
                      .TotalBkdM2M = CDbl(oEVNOBEXDatatable.Rows(I).Item("TotalBkdM2M")) * 100
                      .TotalFinLedBal = CDbl(oEVNOBEXDatatable.Rows(I).Item("TotalFinLedBal")) * 100
                      .TotalColl = CDbl(oEVNOBEXDatatable.Rows(I).Item("TotalColl")) * 100
                      ' This column is optional. When the table lacks it, the field keeps its
                      ' default value instead of raising a missing-column error.
                      If oEVNOBEXDatatable.Columns.IndexOf("NCDEXAdditionalMgn") <> -1 Then .NCDEXAdditionalMgn = CDbl(oEVNOBEXDatatable.Rows(I).Item("NCDEXAdditionalMgn")) * 100
                  End With
                  ' A full batch is sent as soon as its 150th row is filled, except when that row
                  ' is the table's last one. In that case the send after the loop handles it, so
                  ' the same batch is never sent twice.
                  If (I + 1) Mod 150 = 0 Then
                      If I <> oEVNOBEXDatatable.Rows.Count - 1 Then
                          ' Earlier packets carry a counter that counts down from the rounded-up
                          ' total. With 450 rows the packets are marked 3, then 2, then 0.
                          BPTCCommodityResponse.PktCount = PktCnt
                          SendData2Clients(BPTCCommodityResponse, MessageCodes.EqBPTCCommodityResponse, SocketID)
                          ' A fresh 150-slot array replaces the one just sent. Without it, a final
                          ' partial batch would still hold rows left over from the previous batch
                          ' in its unused slots.
                          ReDim BPTCCommodityResponse.stEVNOBEXCombinedCommodityData(149)
                          PktCnt = PktCnt - 1
                      End If
                  End If
              Next
              ' After the in-loop sends, the counter has always dropped to 1 whenever there was at
              ' least one row, so the last packet always carries 0. An empty table gives -1 and a
              ' packet made only of default slots.
              PktCnt = PktCnt - 1
              BPTCCommodityResponse.PktCount = PktCnt
              SendData2Clients(BPTCCommodityResponse, MessageCodes.EqBPTCCommodityResponse, SocketID)
          Else
              ' Any failure message from the business layer is returned under the request's own
              ' message code.
              SendErrorMsg(SocketID, oFuncResponse.Msg, Msgcd)
          End If

      Catch ex As Exception
          ' An exception is logged first and then reported to the client with a fixed text.
          ' Packets sent before the failure are not recalled.
          ErrorLog(ex)
          SendErrorMsg(SocketID, "Unable to Process Request for EVNOBEX Commodity Combined ", Msgcd)
      End Try
  End Sub

    'ArbitrageReport-VI
    Public Sub ProcessArbitrageReportVIRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim oFuncResponse As FuncResponse
            Dim stClientPosnRequest As ClientPosnRequest
            ' The request is decoded as a ClientPosnRequest. This is the same request type that
            ' report IX uses.
            stClientPosnRequest = Bytes2Struct(Bytes2Process, stClientPosnRequest.GetType)

            oFuncResponse = g_oBusLogic.ArbitrageReportVI(stClientPosnRequest)
            If oFuncResponse.bStatus Then
                Dim oArbitrageReportDatatable As DataTable
                oArbitrageReportDatatable = New DataTable
                oArbitrageReportDatatable = oFuncResponse.oRetObject

                Dim ArbitrageReportVIResponse As stArbitrageReportVIResponse
                Dim PktCnt As Integer

                ' Rounded-up packet count for 120-row batches. For example, 250 rows give 3.
                PktCnt = Math.Ceiling(oArbitrageReportDatatable.Rows.Count / 120)

                ' A fixed 120-slot array. Slots beyond the last real row stay at default values.
                ArbitrageReportVIResponse.stArbitrageReportVIData = New stArbitrageReportVI(119) {}

                For I As Integer = 0 To oArbitrageReportDatatable.Rows.Count - 1
                    Dim CurrentRow As Integer = I Mod 120
                    With ArbitrageReportVIResponse.stArbitrageReportVIData(CurrentRow)
                        .DealerCode = oArbitrageReportDatatable.Rows(I).Item("DealerCode").ToString.Trim
                        .ScripName = oArbitrageReportDatatable.Rows(I).Item("ScripName").ToString.Trim
                        ' Quantities such as BSEQty, NSEQty and TotalQty are sent unscaled, while
                        ' rates and amounts are multiplied by 100. A BseRate of 101.5, for
                        ' example, becomes 10150.
                        .BSEQty = CDbl(oArbitrageReportDatatable.Rows(I).Item("BSEQty"))
                        .BseRate = CDbl(oArbitrageReportDatatable.Rows(I).Item("BseRate")) * 100
                        .NSEQty = CDbl(oArbitrageReportDatatable.Rows(I).Item("NSEQty"))
                        .NseRate = CDbl(oArbitrageReportDatatable.Rows(I).Item("NseRate")) * 100
                        .TotalQty = CDbl(oArbitrageReportDatatable.Rows(I).Item("TotalQty"))
                        .AvgRate = CDbl(oArbitrageReportDatatable.Rows(I).Item("AvgRate")) * 100

                        .FnoCurr = CDbl(oArbitrageReportDatatable.Rows(I).Item("FnoCurr")) * 100
                        .FnoRate = CDbl(oArbitrageReportDatatable.Rows(I).Item("FnoRate")) * 100

                        .NetPosn = CDbl(oArbitrageReportDatatable.Rows(I).Item("NetPosn")) * 100
                        .FADi = CDbl(oArbitrageReportDatatable.Rows(I).Item("FADi")) * 100
                        .BPS = CDbl(oArbitrageReportDatatable.Rows(I).Item("BPS")) * 100
                        .FNONext = CDbl(oArbitrageReportDatatable.Rows(I).Item("FNONext")) * 100
                        .FNONextRate = CDbl(oArbitrageReportDatatable.Rows(I).Item("FNONextRate")) * 100
                        .RollDif = CDbl(oArbitrageReportDatatable.Rows(I).Item("RollDif")) * 100
                        .RollBps = CDbl(oArbitrageReportDatatable.Rows(I).Item("RollBps")) * 100
                        .NetRoll = CDbl(oArbitrageReportDatatable.Rows(I).Item("NetRoll")) * 100

                        .FnoFar = CDbl(oArbitrageReportDatatable.Rows(I).Item("FnoFar")) * 100
                        .FnoFarRATE = CDbl(oArbitrageReportDatatable.Rows(I).Item("FnoFarRATE")) * 100

                        .Dividend = CDbl(oArbitrageReportDatatable.Rows(I).Item("Dividend")) * 100
                        .Cumm = CDbl(oArbitrageReportDatatable.Rows(I).Item("Cumm")) * 100
                        .Bips = CDbl(oArbitrageReportDatatable.Rows(I).Item("Bips")) * 100
                        ' The NewScrip column is stored in the NewScripName field.
                        .NewScripName = oArbitrageReportDatatable.Rows(I).Item("NewScrip").ToString.Trim


                        ' CorpusPerc, ProfitLoss and BanSecurity are optional columns. Each is
                        ' read only when the table has it, and otherwise the slot keeps its
                        ' default value.
                        If oArbitrageReportDatatable.Columns.IndexOf("CorpusPerc") <> -1 Then .CorpusPerc = CDbl(oArbitrageReportDatatable.Rows(I).Item("CorpusPerc")) * 100

                        If oArbitrageReportDatatable.Columns.IndexOf("ProfitLoss") <> -1 Then .ProfitLoss = CDbl(oArbitrageReportDatatable.Rows(I).Item("ProfitLoss")) * 100

                        ' The table column BanSecurity is stored in the BanSecurities field.
                        If oArbitrageReportDatatable.Columns.IndexOf("BanSecurity") <> -1 Then .BanSecurities = CDbl(oArbitrageReportDatatable.Rows(I).Item("BanSecurity")) * 100

                    End With

                    ' Sends every full 120-row batch except one ending exactly on the last row.
                    ' That batch is sent by the code after the loop.
                    If (I + 1) Mod 120 = 0 Then
                        If I <> oArbitrageReportDatatable.Rows.Count - 1 Then
                            ArbitrageReportVIResponse.PktCount = PktCnt
                            SendData2Clients(ArbitrageReportVIResponse, MessageCodes.EqArbiReportVIResponse, SocketID)
                            ' Reallocating gives the next batch clean default slots, so a short
                            ' last batch carries no rows left over from the previous one.
                            ReDim ArbitrageReportVIResponse.stArbitrageReportVIData(119)
                            PktCnt = PktCnt - 1
                        End If
                    End If
                Next
                ' Final decrement. For any non-empty table, the last packet is sent with PktCount
                ' 0.
                PktCnt = PktCnt - 1
                ArbitrageReportVIResponse.PktCount = PktCnt
                SendData2Clients(ArbitrageReportVIResponse, MessageCodes.EqArbiReportVIResponse, SocketID)
            Else
                ' Errors reported by the business layer are sent back under the incoming message
                ' code.
                SendErrorMsg(SocketID, oFuncResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ' A conversion or lookup failure partway through still ends with an error reply to the
            ' same socket.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Request for ArbitrageReport-VI ", Msgcd)
        End Try
    End Sub


    'ArbitrageReport-IX
    Public Sub ProcessArbitrageReportIXRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim oFuncResponse As FuncResponse
            Dim stClientPosnRequest As ClientPosnRequest
            stClientPosnRequest = Bytes2Struct(Bytes2Process, stClientPosnRequest.GetType)

            ' Only the business call and the mapped columns differ from report VI. Decoding,
            ' batching and error handling follow the same steps.
            oFuncResponse = g_oBusLogic.ArbitrageReportIX(stClientPosnRequest)
            If oFuncResponse.bStatus Then
                Dim oArbitrageReportDatatable As DataTable
                oArbitrageReportDatatable = New DataTable
                oArbitrageReportDatatable = oFuncResponse.oRetObject

                Dim ArbitrageReportVIResponse As stArbitrageReportVIResponse
                Dim PktCnt As Integer

                ' Same 120-row batching. For example, 240 rows give 2 packets, marked 2 and then
                ' 0.
                PktCnt = Math.Ceiling(oArbitrageReportDatatable.Rows.Count / 120)

                ' The report VI array type is reused, so report IX fields such as CashBODQty and
                ' TMPerc must exist in stArbitrageReportVI.
                ArbitrageReportVIResponse.stArbitrageReportVIData = New stArbitrageReportVI(119) {}

                For I As Integer = 0 To oArbitrageReportDatatable.Rows.Count - 1
                    Dim CurrentRow As Integer = I Mod 120
                    With ArbitrageReportVIResponse.stArbitrageReportVIData(CurrentRow)
                        .DealerCode = oArbitrageReportDatatable.Rows(I).Item("DealerCode").ToString.Trim
                        .ScripName = oArbitrageReportDatatable.Rows(I).Item("ScripName").ToString.Trim
                        ' Opening and net quantities are passed through unscaled, like the other
                        ' quantity columns.
                        .CashBODQty = CDbl(oArbitrageReportDatatable.Rows(I).Item("CashBODQty"))
                        .BODFutOpenQty = CDbl(oArbitrageReportDatatable.Rows(I).Item("BODFutOpenQty"))
                        .NetQty = CDbl(oArbitrageReportDatatable.Rows(I).Item("NetQty"))
                        .BSEQty = CDbl(oArbitrageReportDatatable.Rows(I).Item("BSEQty"))
                        .BseRate = CDbl(oArbitrageReportDatatable.Rows(I).Item("BseRate")) * 100
                        .NSEQty = CDbl(oArbitrageReportDatatable.Rows(I).Item("NSEQty"))
                        .NseRate = CDbl(oArbitrageReportDatatable.Rows(I).Item("NseRate")) * 100
                        .TotalQty = CDbl(oArbitrageReportDatatable.Rows(I).Item("TotalQty"))
                        .AvgRate = CDbl(oArbitrageReportDatatable.Rows(I).Item("AvgRate")) * 100
                        .CashQty = CDbl(oArbitrageReportDatatable.Rows(I).Item("CashQty"))
                        ' Exposure, percentage and rate columns are multiplied by 100. For
                        ' example, an MWPLPerc of 45.67 becomes 4567.
                        .CashExp = CDbl(oArbitrageReportDatatable.Rows(I).Item("CashExp")) * 100
                        .FNOExp = CDbl(oArbitrageReportDatatable.Rows(I).Item("FNOExp")) * 100
                        .FutCurrQty = CDbl(oArbitrageReportDatatable.Rows(I).Item("FutCurrQty"))
                        .TotFutQty = CDbl(oArbitrageReportDatatable.Rows(I).Item("TotFutQty"))
                        .CashPayingShort = CDbl(oArbitrageReportDatatable.Rows(I).Item("CashPayingShort")) * 100
                        .FutMktIOOwnQty = CDbl(oArbitrageReportDatatable.Rows(I).Item("FutMktIOOwnQty"))
                        .TMPerc = CDbl(oArbitrageReportDatatable.Rows(I).Item("TMPerc")) * 100
                        .MWPLPerc = CDbl(oArbitrageReportDatatable.Rows(I).Item("MWPLPerc")) * 100
                        .FnoRate = CDbl(oArbitrageReportDatatable.Rows(I).Item("FnoRate")) * 100
                        .NetPosn = CDbl(oArbitrageReportDatatable.Rows(I).Item("NetPosn")) * 100
                        .ProfLoss = CDbl(oArbitrageReportDatatable.Rows(I).Item("ProfLoss")) * 100
                        .FADi = CDbl(oArbitrageReportDatatable.Rows(I).Item("FADi")) * 100
                        .BPS = CDbl(oArbitrageReportDatatable.Rows(I).Item("BPS")) * 100
                        .FNONext = CDbl(oArbitrageReportDatatable.Rows(I).Item("FNONext")) * 100
                        .FNONextRate = CDbl(oArbitrageReportDatatable.Rows(I).Item("FNONextRate")) * 100
                        .RollDif = CDbl(oArbitrageReportDatatable.Rows(I).Item("RollDif")) * 100
                        .RollBps = CDbl(oArbitrageReportDatatable.Rows(I).Item("RollBps")) * 100
                        .NetRoll = CDbl(oArbitrageReportDatatable.Rows(I).Item("NetRoll")) * 100
                        .FnoFar = CDbl(oArbitrageReportDatatable.Rows(I).Item("FnoFar")) * 100
                        .FnoFarRATE = CDbl(oArbitrageReportDatatable.Rows(I).Item("FnoFarRATE")) * 100
                        .Dividend = CDbl(oArbitrageReportDatatable.Rows(I).Item("Dividend")) * 100
                        ' AmountDeposit appears only in report IX and is scaled by 100 like the
                        ' other amounts.
                        .AmountDeposit = CDbl(oArbitrageReportDatatable.Rows(I).Item("AmountDeposit")) * 100
                        .Cumm = CDbl(oArbitrageReportDatatable.Rows(I).Item("Cumm")) * 100
                        .Bips = CDbl(oArbitrageReportDatatable.Rows(I).Item("Bips")) * 100
                        .NewScripName = oArbitrageReportDatatable.Rows(I).Item("NewScrip").ToString.Trim


                        ' These optional columns follow the same presence check as in report VI,
                        ' so their slots stay at default values when the table lacks them.
                        If oArbitrageReportDatatable.Columns.IndexOf("CorpusPerc") <> -1 Then .CorpusPerc = CDbl(oArbitrageReportDatatable.Rows(I).Item("CorpusPerc")) * 100

                        If oArbitrageReportDatatable.Columns.IndexOf("ProfitLoss") <> -1 Then .ProfitLoss = CDbl(oArbitrageReportDatatable.Rows(I).Item("ProfitLoss")) * 100

                        If oArbitrageReportDatatable.Columns.IndexOf("BanSecurity") <> -1 Then .BanSecurities = CDbl(oArbitrageReportDatatable.Rows(I).Item("BanSecurity")) * 100

                    End With

                    ' The batch boundary check skips a send when the 120th row is also the table's
                    ' last row.
                    If (I + 1) Mod 120 = 0 Then
                        If I <> oArbitrageReportDatatable.Rows.Count - 1 Then
                            ArbitrageReportVIResponse.PktCount = PktCnt
                            ' Intermediate batches go out under the report IX message code even
                            ' though the structure is the report VI type.
                            SendData2Clients(ArbitrageReportVIResponse, MessageCodes.EqArbiReportIXResponse, SocketID)
                            ' A fresh array prevents rows from the batch just sent from leaking
                            ' into a short final batch.
                            ReDim ArbitrageReportVIResponse.stArbitrageReportVIData(119)
                            PktCnt = PktCnt - 1
                        End If
                    End If
                Next
                ' The counter reaches 0 here for any non-empty table, and -1 for an empty one.
                PktCnt = PktCnt - 1
                ArbitrageReportVIResponse.PktCount = PktCnt
                SendData2Clients(ArbitrageReportVIResponse, MessageCodes.EqArbiReportIXResponse, SocketID)
            Else
                ' The business layer's failure text is relayed unchanged under the request's
                ' message code.
                SendErrorMsg(SocketID, oFuncResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ' The exception is logged before the client is told the request failed.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Request for ArbitrageReport-IX ", Msgcd)
        End Try
    End Sub

End Module
