' Answers client position requests that arrive on a socket. Each handler converts the request
' bytes into a ClientPositionDataRequest, asks g_oBusLogic for a DataTable of positions, copies
' each row into a fixed-size array of position records, and streams that array back to the same
' socket in packets. The two stClientPositionDataResponse handlers pack 150 rows per packet and
' the stMCXClientPosnResponse handler packs 100. Each packet's Pktcount holds how many packets
' still follow, so the packet carrying 0 is the last. A failed business call or any caught
' exception is answered through SendErrorMsg instead of data.
Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeStructures.mdlStructMCX
Imports xHawkEyeStructures.mdlStructures.MessageCodes
Imports System.Math
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure.FuncResponse
Imports ClientServer.mdlCommon
Imports xHawkEyeDataLayer.clsDatabaseFunc
Partial Module mdlReq_xHawkEye


    ''' <summary>
    ''' Serves GetTMClientPositionData rows as stClientPositionDataResponse packets. The request's
    ''' Segment picks the reply code: "EQ" gives TMClientPosition and "CU" gives TMFOCPosition. For
    ''' any other Segment value no packet is sent.
    ''' </summary>
    Public Sub ProcessTMClientPositionDataRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Int32, _
                                               ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        ' Created before the Try so the Catch block can still read Msg from it. If the failure
        ' happens before the business call returns, Msg is whatever a new FuncResponse holds.
        Dim oResponse As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim oRequest As New ClientPositionDataRequest
            ' Bytes2Struct converts the received bytes into a structure of the request's type, so
            ' Bytes2Process must match the ClientPositionDataRequest layout.
            oRequest = Bytes2Struct(Bytes2Process, oRequest.GetType)
            oResponse = g_oBusLogic.GetTMClientPositionData(oRequest)
            If oResponse.bStatus Then
                ' oRetObject is used as a DataTable whenever bStatus is true.
                Dim oDt As DataTable = oResponse.oRetObject

                Dim oResponseToSend As New stClientPositionDataResponse
                ' The array always has 150 slots, matching the Mod 150 arithmetic below. A final
                ' packet with fewer rows still carries 150 slots, and the unused ones hold default
                ' values.
                ReDim oResponseToSend.stClPosnData(149)
                ' Pktcount starts at the number of packets needed, rounded up: 320 rows give
                ' Ceiling(2.13) = 3. With zero rows it is 0, the loop never runs, the check after
                ' the loop fails, and nothing at all is sent to the client.
                oResponseToSend.Pktcount = Ceiling(oDt.Rows.Count / 150)
                For i1 As Integer = 0 To oDt.Rows.Count - 1
                    ' Slot within the current packet: row 0 goes to slot 0, row 149 to slot 149,
                    ' and row 150 back to slot 0 of the next packet.
                    Dim lPack As Integer = i1 Mod 150
                    With oResponseToSend.stClPosnData(lPack)
                        .BranchCode = oDt.Rows(i1).Item("BranchID")
                        .ClientCode = oDt.Rows(i1).Item("ClientCode")
                        .Category = oDt.Rows(i1).Item("Category")
                        .BSEScripCode = oDt.Rows(i1).Item("ScripCode")

                        .AZCat = oDt.Rows(i1).Item("AZCat")
                        ' TokenNo is always sent as 0 from this handler.
                        .TokenNo = 0
                        .NSEScripCode = oDt.Rows(i1).Item("ScripCodeNSE")
                        ' Exchange is read through getStrDataIFColExists with the row and column
                        ' name. The direct Item reads around it throw if their column is missing,
                        ' which ends in the Catch block.
                        .Exchange = getStrDataIFColExists(oDt.Rows(i1), "Exchange")
                        .SymbolSeries = oDt.Rows(i1).Item("SymbolSeries")
                        .Series = oDt.Rows(i1).Item("Series")

                        .BOD = oDt.Rows(i1).Item("BOD")
                        .Rate = oDt.Rows(i1).Item("Rate")
                        .BODValue = oDt.Rows(i1).Item("BODValue")

                        .BuyQty = oDt.Rows(i1).Item("BuyQty")
                        .BuyAvgRate = oDt.Rows(i1).Item("BuyAvgRate")
                        .BuyValue = oDt.Rows(i1).Item("BuyValue")

                        .SellQty = oDt.Rows(i1).Item("SellQty")
                        .SellAvgRate = oDt.Rows(i1).Item("SellAvgRate")
                        .SellValue = oDt.Rows(i1).Item("SellValue")

                        ' The price is scaled by 100 before sending, so a LastRate of 12.5 goes
                        ' out as 1250. The other rates in the record are sent unscaled.
                        .LastRate = CSng(oDt.Rows(i1).Item("LastRate")) * 100 ' as required by client - 23 Jul 2012

                        .NetValue = oDt.Rows(i1).Item("NetValue")

                        ' Margins, expiry and strike are filled only when the table has a SpanMgn
                        ' column. When it does, ExposureMgn must also be present because it is
                        ' read directly. Records from tables without SpanMgn keep the default
                        ' values of these fields.
                        If oDt.Rows(i1).Table.Columns.IndexOf("SpanMgn") <> -1 Then ' future fields
                            ' A null SPAN margin is sent as 0, because converting DBNull into the
                            ' numeric field would throw.
                            If oDt.Rows(i1).Item("SPANMgn") Is DBNull.Value Then
                                .SPANMgn = 0
                            Else
                                .SPANMgn = oDt.Rows(i1).Item("SPANMgn")
                            End If

                            If oDt.Rows(i1).Item("ExposureMgn") Is DBNull.Value Then
                                .ExposureMgn = 0
                            Else
                                .ExposureMgn = oDt.Rows(i1).Item("ExposureMgn")
                            End If

                            ' Expiry is converted by D2N only when the column exists and the value
                            ' passes IsDate. A null or non-date value leaves the slot's Expiry at
                            ' its default.
                            If oDt.Rows(i1).Table.Columns.IndexOf("Expiry") <> -1 _
                            AndAlso IsDate(oDt.Rows(i1).Item("Expiry")) Then
                                .Expiry = D2N(oDt.Rows(i1).Item("Expiry"))
                            End If
                            .StrikePrice = getNumDataIFColExists(oDt.Rows(i1), "StrikePrice")
                        End If

                        ' A packet is full after every 150th row (i1 = 149, 299, ...). It is sent
                        ' here only if more rows follow. When the full packet ends on the last
                        ' row, the block after the loop sends it so that it goes out with Pktcount
                        ' 0.
                        If (i1 + 1) Mod 150 = 0 Then
                            If i1 <> oDt.Rows.Count - 1 Then
                                ' Decremented before sending, so each packet carries the count of
                                ' packets still to come. With 320 rows the packets carry 2, 1 and
                                ' then 0.
                                oResponseToSend.Pktcount = oResponseToSend.Pktcount - 1
                                If oRequest.Segment = "EQ" Then
                                    SendData2Clients(oResponseToSend, xHawkEyeStructures.mdlStructures.MessageCodes.TMClientPosition, SocketID)
                                ElseIf oRequest.Segment = "CU" Then
                                    SendData2Clients(oResponseToSend, xHawkEyeStructures.mdlStructures.MessageCodes.TMFOCPosition, SocketID)
                                End If
                                ' A fresh array replaces the sent one, so rows from the previous
                                ' packet never remain in the unused slots of a shorter final
                                ' packet.
                                ReDim oResponseToSend.stClPosnData(149)
                            End If
                        End If
                    End With
                Next
                ' Sends the last, possibly partial, packet with Pktcount forced to 0. For any
                ' non-empty table the countdown stands at 1 here, so the test fails only for an
                ' empty table. Example: 300 rows start at 2, the send at i1 = 149 leaves 1, and
                ' rows 150 to 299 go out here.
                If oResponseToSend.Pktcount <> 0 Then
                    ' Possiblities of Not reaching a breaking point
                    oResponseToSend.Pktcount = 0
                    If oRequest.Segment = "EQ" Then
                        SendData2Clients(oResponseToSend, xHawkEyeStructures.mdlStructures.MessageCodes.TMClientPosition, SocketID)
                    ElseIf oRequest.Segment = "CU" Then
                        SendData2Clients(oResponseToSend, xHawkEyeStructures.mdlStructures.MessageCodes.TMFOCPosition, SocketID)
                    End If
                End If
            Else
                ' The business layer's failure message is returned under the request's own message
                ' code, not the reply codes used for data.
                SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
            End If

        Catch ex As Exception
            ' The exception is logged and the client still gets an error reply, even if some data
            ' packets were sent before the failure.
            ErrorLog(ex)
            SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same packing and countdown as ProcessTMClientPositionDataRequest, with three
    ''' differences. Rows come from GetCLPosnTMData, each record also carries DealerID, and every
    ''' packet is sent as CLPosnBODTMNew whatever the request's Segment.
    ''' </summary>
    Public Sub ProcessCLPosnBODTMNewRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Int32, _
                                               ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim oResponse As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim oRequest As New ClientPositionDataRequest
            oRequest = Bytes2Struct(Bytes2Process, oRequest.GetType)
            oResponse = g_oBusLogic.GetCLPosnTMData(oRequest)
            If oResponse.bStatus Then
                Dim oDt As DataTable = oResponse.oRetObject

                Dim oResponseToSend As New stClientPositionDataResponse
                ReDim oResponseToSend.stClPosnData(149)
                oResponseToSend.Pktcount = Ceiling(oDt.Rows.Count / 150)
                For i1 As Integer = 0 To oDt.Rows.Count - 1
                    Dim lPack As Integer = i1 Mod 150
                    With oResponseToSend.stClPosnData(lPack)
                        ' DealerID is read directly, so the GetCLPosnTMData table must contain
                        ' this column; otherwise the read throws and the client gets an error
                        ' reply.
                        .DealerID = oDt.Rows(i1).Item("DealerID")
                        .BranchCode = oDt.Rows(i1).Item("BranchID")
                        .ClientCode = oDt.Rows(i1).Item("ClientCode")
                        .Category = oDt.Rows(i1).Item("Category")
                        .BSEScripCode = oDt.Rows(i1).Item("ScripCode")

                        .AZCat = oDt.Rows(i1).Item("AZCat")
                        .TokenNo = 0
                        .NSEScripCode = oDt.Rows(i1).Item("ScripCodeNSE")
                        .Exchange = getStrDataIFColExists(oDt.Rows(i1), "Exchange")
                        .SymbolSeries = oDt.Rows(i1).Item("SymbolSeries")
                        .Series = oDt.Rows(i1).Item("Series")

                        .BOD = oDt.Rows(i1).Item("BOD")
                        .Rate = oDt.Rows(i1).Item("Rate")
                        .BODValue = oDt.Rows(i1).Item("BODValue")

                        .BuyQty = oDt.Rows(i1).Item("BuyQty")
                        .BuyAvgRate = oDt.Rows(i1).Item("BuyAvgRate")
                        .BuyValue = oDt.Rows(i1).Item("BuyValue")

                        .SellQty = oDt.Rows(i1).Item("SellQty")
                        .SellAvgRate = oDt.Rows(i1).Item("SellAvgRate")
                        .SellValue = oDt.Rows(i1).Item("SellValue")

                        .LastRate = CSng(oDt.Rows(i1).Item("LastRate")) * 100 ' as required by client - 23 Jul 2012

                        .NetValue = oDt.Rows(i1).Item("NetValue")

                        If oDt.Rows(i1).Table.Columns.IndexOf("SpanMgn") <> -1 Then ' future fields
                            If oDt.Rows(i1).Item("SPANMgn") Is DBNull.Value Then
                                .SPANMgn = 0
                            Else
                                .SPANMgn = oDt.Rows(i1).Item("SPANMgn")
                            End If

                            If oDt.Rows(i1).Item("ExposureMgn") Is DBNull.Value Then
                                .ExposureMgn = 0
                            Else
                                .ExposureMgn = oDt.Rows(i1).Item("ExposureMgn")
                            End If

                            If oDt.Rows(i1).Table.Columns.IndexOf("Expiry") <> -1 _
                            AndAlso IsDate(oDt.Rows(i1).Item("Expiry")) Then
                                .Expiry = D2N(oDt.Rows(i1).Item("Expiry"))
                            End If
                            .StrikePrice = getNumDataIFColExists(oDt.Rows(i1), "StrikePrice")
                        End If

                        ' Same break rule as the first handler: 150 rows per packet. A packet
                        ' ending on the last row is left for the send after the loop.
                        If (i1 + 1) Mod 150 = 0 Then
                            If i1 <> oDt.Rows.Count - 1 Then
                                oResponseToSend.Pktcount = oResponseToSend.Pktcount - 1
                                'ModifySyBOD data (sending client branch BODvalue)
                                SendData2Clients(oResponseToSend, xHawkEyeStructures.mdlStructures.MessageCodes.CLPosnBODTMNew, SocketID)
                                ReDim oResponseToSend.stClPosnData(149)
                            End If
                        End If
                    End With
                Next
                ' Sends the final packet with Pktcount 0. For an empty table Pktcount is already 0
                ' and nothing is sent.
                If oResponseToSend.Pktcount <> 0 Then
                    ' Possiblities of Not reaching a breaking point
                    oResponseToSend.Pktcount = 0
                    'ModifySyBOD data (sending client branch BODvalue)
                    SendData2Clients(oResponseToSend, xHawkEyeStructures.mdlStructures.MessageCodes.CLPosnBODTMNew, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Serves the same GetTMClientPositionData result as ProcessTMClientPositionDataRequest, but in
    ''' the stMCXClientPosnResponse layout. Packets hold 100 records, each record carries more
    ''' instrument details, and every packet is sent as MCXCommClientPosition without checking
    ''' Segment.
    ''' </summary>
    Public Sub ProcessTMCommClientPositionDataRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Int32, _
                                              ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim oResponse As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim oRequest As New ClientPositionDataRequest
            oRequest = Bytes2Struct(Bytes2Process, oRequest.GetType)
            oResponse = g_oBusLogic.GetTMClientPositionData(oRequest)
            If oResponse.bStatus Then
                Dim oDt As DataTable = oResponse.oRetObject

                Dim oResponseToSend As New stMCXClientPosnResponse
                ReDim oResponseToSend.stMCXBaseData(99)
                ' Packet count for 100-row packets: 250 rows give Ceiling(2.5) = 3, and the
                ' packets carry Pktcount 2, 1 and 0.
                oResponseToSend.Pktcount = Ceiling(oDt.Rows.Count / 100)
                For i1 As Integer = 0 To oDt.Rows.Count - 1
                    Dim lPack As Integer = i1 Mod 100
                    With oResponseToSend.stMCXBaseData(lPack)
                        ' Every row overwrites BranchCode and ClientCode on the packet header.
                        ' Each packet therefore goes out with the values of the last row packed
                        ' into it, for example row 99 for the first packet.
                        oResponseToSend.BranchCode = oDt.Rows(i1).Item("BranchID").ToString()
                        oResponseToSend.ClientCode = oDt.Rows(i1).Item("ClientCode")
                        .Category = oDt.Rows(i1).Item("Category")

                        ' The per-record ClientCode and BranchID are set only when their columns
                        ' exist. BranchID is turned into a string with ToString.
                        If Not oDt.Columns.IndexOf("ClientCode") = -1 Then
                            .ClientCode = oDt.Rows(i1).Item("ClientCode")
                        End If

                        If Not oDt.Columns.IndexOf("BranchID") = -1 Then
                            .BranchID = oDt.Rows(i1).Item("BranchID").ToString()
                        End If

                        .Category = oDt.Rows(i1).Item("Category")

                        .TokenNo = 0
                        .NSEScripCode = oDt.Rows(i1).Item("ScripCodeNSE")
                        .Exchange = mdlCommon.getStrDataIFColExists(oDt.Rows(i1), "Exchange")
                        .SymbolSeries = oDt.Rows(i1).Item("SymbolSeries")

                        .BOD = oDt.Rows(i1).Item("BOD")
                        ' Rate is passed through Conv2Sng instead of being assigned straight from
                        ' the row as in the other handlers.
                        .Rate = ClassLibrary.mdlCommon.Conv2Sng(oDt.Rows(i1).Item("Rate"))

                        .BuyQty = oDt.Rows(i1).Item("BuyQty")
                        ' The average rates are read only when their columns exist; otherwise the
                        ' slot keeps its default.
                        If Not oDt.Columns.IndexOf("BuyAvgRate") = -1 Then
                            .BuyAvgRate = ClassLibrary.mdlCommon.Conv2Sng(oDt.Rows(i1).Item("BuyAvgRate"))
                        End If

                        .SellQty = oDt.Rows(i1).Item("SellQty")
                        If Not oDt.Columns.IndexOf("SellAvgRate") = -1 Then
                            .SellAvgRate = ClassLibrary.mdlCommon.Conv2Sng(oDt.Rows(i1).Item("SellAvgRate"))
                        End If

                        ' Unlike the other two handlers, LastRate is not multiplied by 100 here.
                        .LastRate = ClassLibrary.mdlCommon.Conv2Sng(oDt.Rows(i1).Item("LastRate"))

                        ' These instrument details are read through helpers given the row and
                        ' column name rather than by direct Item access. No column check guards
                        ' them here.
                        .Price_Numerator = getNumDataIFColExists(oDt.Rows(i1), "Price_Numerator")
                        .Price_Denominator = getNumDataIFColExists(oDt.Rows(i1), "Price_Denominator")
                        .General_Numerator = getNumDataIFColExists(oDt.Rows(i1), "General_Numerator")
                        .General_Denominator = getNumDataIFColExists(oDt.Rows(i1), "General_Denominator")
                        .PriceUnit = mdlCommon.getStrDataIFColExists(oDt.Rows(i1), "PriceUnit")
                        .Qtyunit = mdlCommon.getStrDataIFColExists(oDt.Rows(i1), "QuantityUnit")
                        .DelvUnit = mdlCommon.getStrDataIFColExists(oDt.Rows(i1), "DelvUnit")
                        If Not oDt.Columns.IndexOf("Multiplier") = -1 Then
                            .Multiplier = ClassLibrary.mdlCommon.Conv2Sng(oDt.Rows(i1).Item("Multiplier"))
                        End If

                        ' The SpanMgn column again gates margins, expiry, strike and option type.
                        ' Inside this block ExposureMgn and Inst are read directly and must exist.
                        If Not oDt.Columns.IndexOf("SpanMgn") = -1 Then

                            If oDt.Rows(i1).Item("SPANMgn") Is DBNull.Value Then
                                .SPANMgn = 0
                            Else
                                .SPANMgn = oDt.Rows(i1).Item("SPANMgn")
                            End If

                            If oDt.Rows(i1).Item("ExposureMgn") Is DBNull.Value Then
                                .ExpMgn = 0
                            Else
                                .ExpMgn = ClassLibrary.mdlCommon.Conv2Sng(oDt.Rows(i1).Item("ExposureMgn"))
                            End If

                            If oDt.Columns.IndexOf("Expiry") <> -1 _
                               AndAlso IsDate(oDt.Rows(i1).Item("Expiry")) Then
                                .Expiry = D2N(oDt.Rows(i1).Item("Expiry"))
                            End If

                            .StrikePrice = getNumDataIFColExists(oDt.Rows(i1), "StrikePrice")

                            ' A null Inst becomes an empty OptType string.
                            If oDt.Rows(i1).Item("Inst") Is DBNull.Value Then
                                .OptType = ""
                            Else
                                .OptType = oDt.Rows(i1).Item("Inst")
                            End If

                        End If

                        ' The results of getDecDataIFColExists are converted with CType to Single,
                        ' so these values keep only Single precision. LiqValue below is kept as
                        ' Double and MktLot as Int64.
                        .BODValue = CType(mdlCommon.getDecDataIFColExists(oDt.Rows(i1), "BODValue"), Single)

                        .BuyValue = CType(mdlCommon.getDecDataIFColExists(oDt.Rows(i1), "BuyValue"), Single)

                        .SellValue = CType(mdlCommon.getDecDataIFColExists(oDt.Rows(i1), "SellValue"), Single)

                        .NetValue = CType(mdlCommon.getDecDataIFColExists(oDt.Rows(i1), "NetValue"), Single)
                        .MktLot = CType(mdlCommon.getNumDataIFColExists(oDt.Rows(i1), "MktLot"), System.Int64)

                        ' Booked, M2M and LiqValue are filled only when their columns exist;
                        ' otherwise they stay at the slot's default.
                        If Not oDt.Columns.IndexOf("Booked") = -1 Then
                            .Booked = CType(mdlCommon.getDecDataIFColExists(oDt.Rows(i1), "Booked"), Single)
                        End If

                        If Not oDt.Columns.IndexOf("M2M") = -1 Then
                            .M2M = CType(mdlCommon.getDecDataIFColExists(oDt.Rows(i1), "M2M"), Single)
                        End If

                        If Not oDt.Columns.IndexOf("LiqValue") = -1 Then
                            .LiqValue = CType(mdlCommon.getDecDataIFColExists(oDt.Rows(i1), "LiqValue"), Double)
                        End If

                        ' Breaks every 100 rows (i1 = 99, 199, ...) and sends only when more rows
                        ' follow, as in the other handlers.
                        If (i1 + 1) Mod 100 = 0 Then
                            If i1 <> oDt.Rows.Count - 1 Then
                                oResponseToSend.Pktcount = oResponseToSend.Pktcount - 1
                                SendData2Clients(oResponseToSend, xHawkEyeStructures.mdlStructures.MessageCodes.MCXCommClientPosition, SocketID)
                                ' Only the record array is reset. The header's BranchCode and
                                ' ClientCode are overwritten by the next row anyway.
                                ReDim oResponseToSend.stMCXBaseData(99)
                            End If
                        End If
                    End With

                Next
                ' Sends the final packet with Pktcount 0, carrying the remaining rows and the
                ' header values of the last row. It is skipped only for an empty table.
                If oResponseToSend.Pktcount <> 0 Then
                    ' Possiblities of Not reaching a breaking point
                    oResponseToSend.Pktcount = 0
                    SendData2Clients(oResponseToSend, xHawkEyeStructures.mdlStructures.MessageCodes.MCXCommClientPosition, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
            End If

        Catch ex As Exception
            ' Logs the exception and answers with an error under the request's message code, as
            ' the other handlers do.
            ErrorLog(ex)
            SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
        End Try
    End Sub

End Module
