' Four request handlers turn a raw socket request into a request structure and ask the shared
' g_oBusLogic object for a DataTable. They stream its rows back to the same socket in fixed-size
' packets: 150 rows for collateral, 200 for option premium and 50 for cash holding. Each handler
' fills one reusable array slot by slot at index i Mod size, and sends and reallocates the array
' only when it is full and rows remain. The final, possibly partial packet is sent after the loop.
' Pktcount counts down so that the last packet always carries 0 when rows exist. A failed status
' or an exception sends an error message back under the request's own message code.
Imports ClassLibrary.mdlStructure
Imports ClassLibrary.mdlCommon
Imports xHawkEyeStructures.mdlStructures
Imports ClientServer.mdlCommon

Partial Public Module mdlReq_ClientPosition
    ''' <summary>
    ''' Handles a cash collateral request and replies with CashCollDataReply packets of 150 rows
    ''' each. Example with 310 rows: pktCount starts at Ceiling(310/150)=3, packets go out with
    ''' Pktcount 2, 1 and 0, and the last one holds 10 real rows followed by 140 default entries.
    ''' </summary>
    Public Sub ProcessCashCollateralDetailRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        ' Declared outside the Try so the Catch can still read response.Msg. If the exception
        ' happens before the business call returns, Msg is whatever a freshly constructed
        ' FuncResponse holds.
        Dim response As New FuncResponse
        Try
            Dim oStPortFoliio As New stClientPosnRequestNew
            ' The New instance only supplies the target type for decoding, and Bytes2Struct's
            ' result replaces it.
            oStPortFoliio = Bytes2Struct(Bytes2Process, oStPortFoliio.GetType)
            response = g_oBusLogic.getCollateralDetails(oStPortFoliio)

            If response.bStatus Then
                Dim dt As DataTable = response.oRetObject
                Dim dtCollateralData As New CollateralDataRepsonse
                ' Math.Ceiling gives the number of packets. With zero rows this is 0, the loop
                ' never runs, and one all-default packet is still sent with Pktcount -1.
                Dim pktCount As Integer = Math.Ceiling(dt.Rows.Count / 150)
                ' ReDim without Preserve gives a zeroed array, so slots not written for this
                ' packet go out as default values rather than leftovers from the previous packet.
                ReDim dtCollateralData.Data(149)

                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim n As Integer = i Mod 150
                    With dtCollateralData.Data(n)
                        ' CStr and CLng throw on a DBNull cell. The Catch then reports an error,
                        ' but packets already sent for earlier rows are not recalled.
                        .ClientCode = CStr(dt.Rows(i).Item("ClientCode")).Trim
                        .BSEScripCode = CStr(dt.Rows(i).Item("BSEScripCode")).Trim
                        .NSEScripCode = CStr(dt.Rows(i).Item("NSEScripCode")).Trim
                        .BENQty = CLng(dt.Rows(i).Item("BENQty"))
                        .Colletral = CLng(dt.Rows(i).Item("Collateral"))
                        .IntraDayQty = CLng(dt.Rows(i).Item("IntraDayQty"))
                        .DPQty = CLng(dt.Rows(i).Item("DPQty"))
                        .TotalQty = CLng(dt.Rows(i).Item("TotalQty"))

                        .NetBenQty = CLng(dt.Rows(i).Item("NetBENQty"))
                        .CollatQty = CLng(dt.Rows(i).Item("CollatQty"))
                        .NBFCQty = CLng(dt.Rows(i).Item("NBFCQty"))
                        .MTFQty = CLng(dt.Rows(i).Item("MTFQty"))
                        ' Prices are sent as hundredths rounded by CLng, which rounds half to
                        ' even, e.g. 123.456 becomes 12345.6 and then 12346.
                        .LastRate = CLng(CDbl(dt.Rows(i).Item("LastRate")) * 100)
                        ' Unlike LastRate, this result is not passed through CLng, so its rounding
                        ' or truncation depends on the declared type of HairCutVal.
                        .HairCutVal = CDbl(dt.Rows(i).Item("HairCut")) * 100
                        .LiqValue = CDbl(dt.Rows(i).Item("LiqValueBen")) * 100
                        .AHCVal = CDbl(dt.Rows(i).Item("AHCBen")) * 100

                        ' These collateral, NBFC, holding and MTF values are not multiplied by
                        ' 100, so they reach the client in whole units. LiqValueNBFC is not even
                        ' rounded, so a client cannot assume one scale for every field.
                        .LiqValueCollat = CLng(CDbl(dt.Rows(i).Item("LiqValueCollat")))
                        .AHCCollat = CLng(CDbl(dt.Rows(i).Item("AHCCollat")))
                        .LiqValueNBFC = CDbl(dt.Rows(i).Item("NBFCLiqValue"))
                        .NBFCAHCCollat = CLng(CDbl(dt.Rows(i).Item("NBFCAHCColl")))
                        .TotalHolding = CLng(CDbl(dt.Rows(i).Item("TotalHolding")))
                        .TotalHoldingAHC = CLng(CDbl(dt.Rows(i).Item("TotalHoldingAHC")))
                        .MTFHolding = CLng(CDbl(dt.Rows(i).Item("MTFHolding")))
                        .MTFHoldingAHC = CLng(CDbl(dt.Rows(i).Item("MTFHoldingAHC")))

                    End With
                    ' This fires after every 150th row, but only when more rows follow. A full
                    ' final packet is left to the send after the loop, so no trailing empty packet
                    ' is produced.
                    If ((i + 1) Mod 150 = 0) Then
                        If i <> dt.Rows.Count - 1 Then
                            pktCount = pktCount - 1
                            dtCollateralData.Pktcount = pktCount
                            SendData2Clients(dtCollateralData, MessageCodes.CashCollDataReply, SocketID)
                            ReDim dtCollateralData.Data(149)
                        End If
                    End If
                Next
                ' The decrement after the loop sets 0 on the last packet whenever at least one row
                ' existed, matching the countdown from the in-loop sends.
                pktCount = pktCount - 1
                dtCollateralData.Pktcount = pktCount
                SendData2Clients(dtCollateralData, MessageCodes.CashCollDataReply, SocketID)
            Else
                ' The error goes back under the incoming message code, not under
                ' CashCollDataReply.
                SendErrorMsg(SocketID, response.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, response.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Serves option premium rows for one client and login, 200 per packet. The reply code echoes
    ''' OptionFOPositionReply when that was the incoming code and is OptionFOPostionUpdate for any
    ''' other incoming code, so one handler serves both the initial load and updates.
    ''' </summary>
    Public Sub ProcessOptionPremiumDataRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim response As New FuncResponse
        Try
            Dim oStPortFoliio As New ClientPosnRequest
            oStPortFoliio = Bytes2Struct(Bytes2Process, oStPortFoliio.GetType)
            ' Trim is called on both strings, so a Nothing ClientCode or LoginID in the decoded
            ' structure would throw and go to the Catch.
            response = g_oBusLogic.getOptionPremData(oStPortFoliio.ClientCode.Trim, oStPortFoliio.LoginID.Trim)

            If response.bStatus Then
                Dim dt As DataTable = response.oRetObject
                Dim dtOption As New stOptionPremium

                Dim pktCount As Integer = Math.Ceiling(dt.Rows.Count / 200)
                ReDim dtOption.stOptionDt(199)

                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim n As Integer = i Mod 200
                    With dtOption.stOptionDt(n)
                        ' These two values are assigned without conversion and rely on implicit
                        ' late-bound conversion to the field types.
                        .NSEScripCode = dt.Rows(i).Item("ScripCodeNSE")
                        .SymbolSeries = dt.Rows(i).Item("SymbolSeries")
                        .BOD = CLng(dt.Rows(i).Item("BOD"))
                        ' Rate is scaled by 100 but not passed through CLng, unlike the price
                        ' fields that follow.
                        .Rate = CDbl(dt.Rows(i).Item("Rate")) * 100
                        .LastRate = CLng(CDbl(dt.Rows(i).Item("LastRate")) * 100)
                        .SpotPrice = CLng(CDbl(dt.Rows(i).Item("SpotPrice")) * 100)
                        .BuyQty = CLng(dt.Rows(i).Item("BuyQty"))
                        .BuyPrice = CLng(CDbl(dt.Rows(i).Item("BuyPrice")) * 100)
                        .BuyValue = CLng(CDbl(dt.Rows(i).Item("BuyValue")) * 100)
                        .SellQty = CLng(dt.Rows(i).Item("SellQty"))
                        .SellPrice = CLng(CDbl(dt.Rows(i).Item("SellPrice")) * 100)
                        .SellValue = CLng(CDbl(dt.Rows(i).Item("SellValue")) * 100)
                        .NetQty = CLng(dt.Rows(i).Item("NetQty"))
                        .TotalValue = CLng(CDbl(dt.Rows(i).Item("TotalValue")) * 100)
                        .OptBuySell = CLng(CDbl(dt.Rows(i).Item("OptBuySell")) * 100)
                        .OptionM2M = CLng(CDbl(dt.Rows(i).Item("OptionM2M")) * 100)
                        ' Expiry is optional: when the column is absent, IndexOf returns -1 and
                        ' the field keeps the default left by ReDim.
                        If dt.Columns.IndexOf("Expiry") <> -1 Then
                            .Expiry = dt.Rows(i).Item("Expiry")
                        End If
                    End With
                    ' After each block of 200 rows, when more rows remain, the full buffer is sent
                    ' and replaced. Example: 400 rows send one packet with Pktcount 1 here, and
                    ' the second, full packet goes out after the loop with 0.
                    If ((i + 1) Mod 200 = 0) Then
                        If i <> dt.Rows.Count - 1 Then
                            pktCount = pktCount - 1
                            dtOption.Pktcount = pktCount
                            ' The same code selection is repeated for the final packet below. Both
                            ' places must change together, or the pages of one response will carry
                            ' different codes.
                            If Msgcd = MessageCodes.OptionFOPositionReply Then
                                SendData2Clients(dtOption, MessageCodes.OptionFOPositionReply, SocketID)
                            Else
                                SendData2Clients(dtOption, MessageCodes.OptionFOPostionUpdate, SocketID)
                            End If
                            ReDim dtOption.stOptionDt(199)
                        End If
                    End If

                Next

                pktCount = pktCount - 1
                dtOption.Pktcount = pktCount
                If Msgcd = MessageCodes.OptionFOPositionReply Then
                    SendData2Clients(dtOption, MessageCodes.OptionFOPositionReply, SocketID)
                Else
                    SendData2Clients(dtOption, MessageCodes.OptionFOPostionUpdate, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, response.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, response.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Sends cash holding detail in packets of 50 rows under CashHoldingDetailReply. Many columns
    ''' are optional, so the same handler works with tables that have or lack the EPI, exchange
    ''' haircut and delivery-stock figures.
    ''' </summary>
    Public Sub ProcessCashHoldingDetailRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim response As New FuncResponse
        Try
            Dim oStPortFoliio As New stClientPosnRequestNew
            oStPortFoliio = Bytes2Struct(Bytes2Process, oStPortFoliio.GetType)
            response = g_oBusLogic.getCashHoldingDetails(oStPortFoliio)
            ' Created before the status check but used only on success.
            Dim dtCashHoldingDetail As New stCashHoldingDetail

            If response.bStatus Then
                Dim dtHoldingDetail As DataTable = response.oRetObject
                ' Example: 120 rows give Ceiling(120/50)=3, so packets carry Pktcount 2, 1 and 0,
                ' and the last holds 20 rows.
                Dim pktCount As Integer = Math.Ceiling(dtHoldingDetail.Rows.Count / 50)
                ReDim dtCashHoldingDetail.stCashHoldingData(49)
                For i As Integer = 0 To dtHoldingDetail.Rows.Count - 1
                    Dim n As Integer = i Mod 50
                    With dtCashHoldingDetail.stCashHoldingData(n)
                        .BSEScripCode = CStr(dtHoldingDetail.Rows(i).Item("BSEScripCode")).Trim
                        .NSESymbol = CStr(dtHoldingDetail.Rows(i).Item("NSESymbol")).Trim
                        .BENQty = CLng(dtHoldingDetail.Rows(i).Item("BENQty"))
                        .CollateralQty = CLng(dtHoldingDetail.Rows(i).Item("CollateralQty"))
                        .DPQTY = CLng(dtHoldingDetail.Rows(i).Item("DPQTY"))
                        .OBNQty = CLng(dtHoldingDetail.Rows(i).Item("OBNQty"))
                        .NBFCQty = CLng(dtHoldingDetail.Rows(i).Item("NBFCQty"))

                        .IntraDayQty = CLng(dtHoldingDetail.Rows(i).Item("IntraDayQty"))
                        .NetQty = CLng(dtHoldingDetail.Rows(i).Item("NetQty"))

                        .NetBenQty = CLng(dtHoldingDetail.Rows(i).Item("NetBenQty"))
                        .NetCollateralQty = CLng(dtHoldingDetail.Rows(i).Item("NetCollateralQty"))
                        .NetDPQty = CLng(dtHoldingDetail.Rows(i).Item("NetDPQty"))
                        .NetOBNQty = CLng(dtHoldingDetail.Rows(i).Item("NetOBNQty"))
                        .NetNBFCQty = CLng(dtHoldingDetail.Rows(i).Item("NetNBFCQty"))

                        ' Every value from LastRate onward is multiplied by 100 without CLng, so
                        ' the declared field types decide how the fractions are kept.
                        .LastRate = CDbl(dtHoldingDetail.Rows(i).Item("LastRate")) * 100
                        ' Assigned without conversion and relies on an implicit cast from the cell
                        ' value.
                        .Category = dtHoldingDetail.Rows(i).Item("Category")

                        .HairCutVal = CDbl(dtHoldingDetail.Rows(i).Item("HairCutVal")) * 100
                        .LiqValueBEN = CDbl(dtHoldingDetail.Rows(i).Item("LiqValueBEN")) * 100
                        .AHCBEN = CDbl(dtHoldingDetail.Rows(i).Item("AHCBEN")) * 100

                        .LiqValueCollateral = CDbl(dtHoldingDetail.Rows(i).Item("LiqValueCollateral")) * 100
                        .AHCCollateral = CDbl(dtHoldingDetail.Rows(i).Item("AHCCollateral")) * 100
                        .LiqValueDP = CDbl(dtHoldingDetail.Rows(i).Item("LiqValueDP")) * 100
                        .AHCDP = CDbl(dtHoldingDetail.Rows(i).Item("AHCDP")) * 100

                        .LiqValueOBN = CDbl(dtHoldingDetail.Rows(i).Item("LiqValueOBN")) * 100
                        .AHCOBN = CDbl(dtHoldingDetail.Rows(i).Item("AHCOBN")) * 100
                        .LiqValNBFC = CDbl(dtHoldingDetail.Rows(i).Item("LiqValNBFC")) * 100
                        .AHCNBFC = CDbl(dtHoldingDetail.Rows(i).Item("AHCNBFC")) * 100

                        ' Each optional column is tested by name. A missing column leaves zero in
                        ' that field, and the client cannot tell this apart from a real zero.
                        If dtHoldingDetail.Columns.IndexOf("EPIQty") <> -1 Then
                            ' EPIQty and NetEPIQty are quantities, yet they are scaled by 100 like
                            ' the value fields, unlike the other quantities, which are sent as
                            ' plain CLng.
                            .EPIQty = CDbl(dtHoldingDetail.Rows(i).Item("EPIQty")) * 100
                        End If
                        If dtHoldingDetail.Columns.IndexOf("NetEPIQty") <> -1 Then
                            .NetEPIQty = CDbl(dtHoldingDetail.Rows(i).Item("NetEPIQty")) * 100
                        End If
                        If dtHoldingDetail.Columns.IndexOf("ExchHairCut") <> -1 Then
                            .ExchHairCut = CDbl(dtHoldingDetail.Rows(i).Item("ExchHairCut")) * 100
                        End If
                        If dtHoldingDetail.Columns.IndexOf("ExchAHCBEN") <> -1 Then
                            .ExchAHCBEN = CDbl(dtHoldingDetail.Rows(i).Item("ExchAHCBEN")) * 100
                        End If
                        If dtHoldingDetail.Columns.IndexOf("ExchAHCDP") <> -1 Then
                            .ExchAHCDP = CDbl(dtHoldingDetail.Rows(i).Item("ExchAHCDP")) * 100
                        End If
                        If dtHoldingDetail.Columns.IndexOf("ExchAHCOBN") <> -1 Then
                            .ExchAHCOBN = CDbl(dtHoldingDetail.Rows(i).Item("ExchAHCOBN")) * 100
                        End If
                        If dtHoldingDetail.Columns.IndexOf("ExchAHCNBFC") <> -1 Then
                            .ExchAHCNBFC = CDbl(dtHoldingDetail.Rows(i).Item("ExchAHCNBFC")) * 100
                        End If
                        If dtHoldingDetail.Columns.IndexOf("LiqValEPI") <> -1 Then
                            .LiqValEPI = CDbl(dtHoldingDetail.Rows(i).Item("LiqValEPI")) * 100
                        End If
                        If dtHoldingDetail.Columns.IndexOf("AHCEPI") <> -1 Then
                            .AHCEPI = CDbl(dtHoldingDetail.Rows(i).Item("AHCEPI")) * 100
                        End If
                        If dtHoldingDetail.Columns.IndexOf("ExchAHCEPI") <> -1 Then
                            .ExchAHCEPI = CDbl(dtHoldingDetail.Rows(i).Item("ExchAHCEPI")) * 100
                        End If
                        If dtHoldingDetail.Columns.IndexOf("ExchAHCColl") <> -1 Then
                            .ExchAHCColl = CDbl(dtHoldingDetail.Rows(i).Item("ExchAHCColl")) * 100
                        End If

                        If dtHoldingDetail.Columns.IndexOf("DeliveryStock") <> -1 Then
                            .DeliveryStock = CDbl(dtHoldingDetail.Rows(i).Item("DeliveryStock")) * 100
                        End If

                    End With
                    ' The buffer is flushed every 50 rows while rows remain, and the last batch is
                    ' sent after the loop.
                    If ((i + 1) Mod 50 = 0) Then
                        If i <> dtHoldingDetail.Rows.Count - 1 Then
                            pktCount = pktCount - 1
                            dtCashHoldingDetail.Pktcount = pktCount
                            SendData2Clients(dtCashHoldingDetail, MessageCodes.CashHoldingDetailReply, SocketID)
                            ReDim dtCashHoldingDetail.stCashHoldingData(49)
                        End If
                    End If
                Next
                pktCount = pktCount - 1
                dtCashHoldingDetail.Pktcount = pktCount
                SendData2Clients(dtCashHoldingDetail, MessageCodes.CashHoldingDetailReply, SocketID)
            Else
                SendErrorMsg(SocketID, response.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, response.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Returns F&amp;O collateral rows, fetched with the "F" argument, 150 per packet in the same
    ''' CollateralDataRepsonse structure as the cash collateral reply. Only identity, quantity,
    ''' rate, haircut, liquidation value and AHC are filled, and every other field stays at its
    ''' default.
    ''' </summary>
    Public Sub ProcessFNOCollateralDataRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim response As New FuncResponse
        Try
            Dim oStPortFoliio As New ClientPosnRequest
            oStPortFoliio = Bytes2Struct(Bytes2Process, oStPortFoliio.GetType)
            ' The "F" argument selects the F&O data set. Its columns are named ScripCode,
            ' ScripCodeNSE, LiqValue and AHC rather than the names used by the cash collateral
            ' query.
            response = g_oBusLogic.getCollateralData(oStPortFoliio, "F")

            If response.bStatus Then
                Dim dt As DataTable = response.oRetObject
                Dim dtCollateralData As New CollateralDataRepsonse
                Dim pktCount As Integer = Math.Ceiling(dt.Rows.Count / 150)
                ReDim dtCollateralData.Data(149)

                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim n As Integer = i Mod 150
                    With dtCollateralData.Data(n)
                        .ClientCode = CStr(dt.Rows(i).Item("ClientCode")).Trim
                        ' ScripCode fills the BSEScripCode field here, so both collateral replies
                        ' expose the code under one field name.
                        .BSEScripCode = CStr(dt.Rows(i).Item("ScripCode")).Trim
                        .NSEScripCode = CStr(dt.Rows(i).Item("ScripCodeNSE")).Trim
                        .TotalQty = CLng(dt.Rows(i).Item("TotalQty"))
                        .LastRate = CLng(CDbl(dt.Rows(i).Item("LastRate")) * 100)
                        .HairCutVal = CDbl(dt.Rows(i).Item("HairCut")) * 100
                        .LiqValue = CDbl(dt.Rows(i).Item("LiqValue")) * 100
                        .AHCVal = CDbl(dt.Rows(i).Item("AHC")) * 100
                    End With
                    If ((i + 1) Mod 150 = 0) Then
                        If i <> dt.Rows.Count - 1 Then
                            pktCount = pktCount - 1
                            dtCollateralData.Pktcount = pktCount
                            ' FNOCollDataReply is echoed for an initial request, and any other
                            ' incoming code gets FNOCollUpdateReply.
                            If Msgcd = MessageCodes.FNOCollDataReply Then
                                SendData2Clients(dtCollateralData, MessageCodes.FNOCollDataReply, SocketID)
                            Else
                                SendData2Clients(dtCollateralData, MessageCodes.FNOCollUpdateReply, SocketID)
                            End If
                            ReDim dtCollateralData.Data(149)
                        End If
                    End If
                Next
                pktCount = pktCount - 1
                dtCollateralData.Pktcount = pktCount

                ' This must use the same code choice as the in-loop send, so that every page of
                ' one response shares a code.
                If Msgcd = MessageCodes.FNOCollDataReply Then
                    SendData2Clients(dtCollateralData, MessageCodes.FNOCollDataReply, SocketID)
                Else
                    SendData2Clients(dtCollateralData, MessageCodes.FNOCollUpdateReply, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, response.Msg, Msgcd)
            End If
        Catch ex As Exception
            ' An exception after some packets were sent still produces an error message, so the
            ' client may see partial data followed by an error.
            ErrorLog(ex)
            SendErrorMsg(SocketID, response.Msg, Msgcd)
        End Try
    End Sub


End Module
