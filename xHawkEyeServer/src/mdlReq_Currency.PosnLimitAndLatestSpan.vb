' Answers currency market-wide position limit and latest SPAN margin requests, and fills one
' client's currency position row from a data row. Each Process routine decodes the request bytes
' into a ClientPosnRequest and asks g_oBusLogic for a DataTable. It copies the rows into a
' fixed-size array inside a response structure and streams that structure to the requesting socket
' in packets of 50 or 200 rows, ending with a packet whose PktCount is 0. A failed lookup or any
' exception is answered through SendErrorMsg under the incoming message code. The conversion
' routine writes into a caller-supplied response at a given row index.
Imports ClassLibrary.mdlCommon
Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeServer.mdlServer
Imports ClassLibrary.mdlStructure
Imports ClientServer.mdlCommon
Partial Module mdlReq_Currency

    ''' <summary>
    ''' Sends market-wide position limit rows to one socket in 50-row packets. PktCount starts as
    ''' the packet total and is sent before each decrement. With 120 rows the packets carry counts
    ''' 3, 2 and then 0, holding rows 0-49, 50-99 and 100-119. With exactly 100 rows the second full
    ''' block is not sent inside the loop and goes out as the final packet with count 0. An empty
    ''' table still yields one packet of 50 default entries with count 0.
    ''' </summary>
    Public Sub ProcessCurrMktWidePosnLimitRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        ' oRes is created up front so the catch block can read Msg even when decoding or the
        ' lookup throws before a real response is assigned.
        Dim oRes As FuncResponse = New FuncResponse
        Dim objClientRequest As ClientPosnRequest = New ClientPosnRequest

        Try
            ' The type of the freshly created request tells Bytes2Struct which layout to decode
            ' the bytes into.
            objClientRequest = Bytes2Struct(Bytes2Process, objClientRequest.GetType)


            oRes = g_oBusLogic.GetCurrMktWidePosnLimit(objClientRequest)
            If oRes.bStatus = True Then

                Dim dt As DataTable
                dt = oRes.oRetObject
                Dim oResponse As xHawkEyeStructures.mdlStructures.stMarketPosnResponse
                oResponse = New xHawkEyeStructures.mdlStructures.stMarketPosnResponse
                ' ReDim without Preserve gives a fresh 50-slot array; slots not reached in the
                ' final packet stay at their default values.
                ReDim oResponse.MktPosn(50 - 1)

                ' The division is floating-point, so Ceiling rounds a partial block up: 120 rows
                ' gives 2.4, which becomes 3.
                oResponse.PktCount = Math.Ceiling(dt.Rows.Count / 50)
                Dim i As Integer
                Dim J As Integer


                For i = 0 To dt.Rows.Count - 1
                    ' J is the slot within the current packet, so row 57 lands in slot 7 of the
                    ' second packet.
                    J = i Mod 50
                    oResponse.MktPosn(J).Symbol = dt.Rows(i).Item("Symbol")
                    ' MWPL and TradedValue are multiplied by 100 before storage, so a limit of
                    ' 12.5 is sent as 1250; the other numeric columns are copied unscaled.
                    oResponse.MktPosn(J).MWPL = dt.Rows(i).Item("MWPL") * 100
                    oResponse.MktPosn(J).TradedQty = dt.Rows(i).Item("TradeQty")
                    oResponse.MktPosn(J).MWQty = dt.Rows(i).Item("MWQty")
                    oResponse.MktPosn(J).MWPLPerC = dt.Rows(i).Item("MWPLPerC")
                    oResponse.MktPosn(J).TradedValue = dt.Rows(i).Item("TradeValue") * 100

                    ' A block is flushed only when it is full and more rows follow; the block
                    ' holding the last row is left for the send after the loop.
                    If (i + 1) Mod 50 = 0 Then
                        If i <> (dt.Rows.Count - 1) Then
                            SendData2Clients(oResponse, xHawkEyeStructures.mdlStructures.MessageCodes.MSG_CODE_CURR_MKT_WIDE_POSN_LIMIT_RESPONSE, SocketID)
                            ' Reallocating clears the previous block's entries so none of them
                            ' carry into the next packet.
                            ReDim oResponse.MktPosn(50 - 1)
                            oResponse.PktCount = oResponse.PktCount - 1
                        End If
                    End If
                Next
                ' Count 0 marks the last packet of the response, whatever value the decrements
                ' left.
                oResponse.PktCount = 0
                SendData2Clients(oResponse, xHawkEyeStructures.mdlStructures.MessageCodes.MSG_CODE_CURR_MKT_WIDE_POSN_LIMIT_RESPONSE, SocketID)
            Else
                ' The lookup's own failure message is returned under the incoming message code.
                SendErrorMsg(SocketID, oRes.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            ' Msg comes from whatever oRes last held, which is the initial empty response if the
            ' failure happened during decoding or the lookup. Packets already sent before a
            ' mid-stream failure are not withdrawn.
            SendErrorMsg(SocketID, oRes.Msg, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Client-wise variant of the same 50-row packet stream, fetched through
    ''' GetClWiseCurrMktWidePosnLimit and sent under its own response code. Packet counting, the
    ''' final count-0 packet and error handling match the market-wide routine.
    ''' </summary>
    Public Sub ProcessClWiseCurrMktWidePosnLimitRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim oRes As FuncResponse = New FuncResponse
        Dim objClientRequest As ClientPosnRequest = New ClientPosnRequest

        Try
            objClientRequest = Bytes2Struct(Bytes2Process, objClientRequest.GetType)


            oRes = g_oBusLogic.GetClWiseCurrMktWidePosnLimit(objClientRequest)
            If oRes.bStatus = True Then

                Dim dt As DataTable
                dt = oRes.oRetObject
                Dim oResponse As xHawkEyeStructures.mdlStructures.stMarketPosnResponse
                oResponse = New xHawkEyeStructures.mdlStructures.stMarketPosnResponse
                ReDim oResponse.MktPosn(50 - 1)

                oResponse.PktCount = Math.Ceiling(dt.Rows.Count / 50)
                Dim i As Integer
                Dim J As Integer


                For i = 0 To dt.Rows.Count - 1
                    J = i Mod 50
                    oResponse.MktPosn(J).Symbol = dt.Rows(i).Item("Symbol")
                    oResponse.MktPosn(J).MWPL = dt.Rows(i).Item("MWPL") * 100
                    oResponse.MktPosn(J).TradedQty = dt.Rows(i).Item("TradeQty")
                    ' Here TradeValue is copied without the 100 scaling; in this routine only MWPL
                    ' is scaled.
                    oResponse.MktPosn(J).TradedValue = dt.Rows(i).Item("TradeValue")
                    oResponse.MktPosn(J).MWQty = dt.Rows(i).Item("MWQty")
                    oResponse.MktPosn(J).MWPLPerC = dt.Rows(i).Item("MWPLPerC")

                    If (i + 1) Mod 50 = 0 Then
                        If i <> (dt.Rows.Count - 1) Then
                            SendData2Clients(oResponse, xHawkEyeStructures.mdlStructures.MessageCodes.MSG_CODE_CLIENT_WISE_CURR_MKT_WIDE_POSN_LIMIT_RESPONSE, SocketID)
                            ReDim oResponse.MktPosn(50 - 1)
                            oResponse.PktCount = oResponse.PktCount - 1
                        End If
                    End If
                Next
                oResponse.PktCount = 0
                SendData2Clients(oResponse, xHawkEyeStructures.mdlStructures.MessageCodes.MSG_CODE_CLIENT_WISE_CURR_MKT_WIDE_POSN_LIMIT_RESPONSE, SocketID)
            Else
                SendErrorMsg(SocketID, oRes.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oRes.Msg, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Copies one position row into slot iRow of oRes.stCurrClPosnData and overwrites the header
    ''' BranchCode, ClientCode and Category from the same row, so the header reflects the most
    ''' recently converted row. oRes is ByRef, and iRow must lie within the array the caller
    ''' allocated. Exceptions are logged and swallowed, so fields set before a failure keep their
    ''' new values and later fields stay untouched.
    ''' </summary>
    Public Sub ConvertDtSttoStructNSECurr(ByRef oRes As xHawkEyeStructures.mdlStructures.stCurrencyClientPositionResponse, ByVal DtRow As DataRow, ByVal iRow As Integer, Optional ByVal isBod As Boolean = False)
        Dim Token As Integer
        Try
            ' BranchID, ClientCode, Category, ScripCodeNSE, SymbolSeries, BOD, Rate, BuyQty and
            ' SellQty are read without a column check, so a row lacking any of them throws and
            ' conversion stops at that point.
            oRes.BranchCode = DtRow("BranchID")
            oRes.ClientCode = DtRow("ClientCode")
            oRes.Category = DtRow("Category")

            If DtRow.Table.Columns.IndexOf("ClientCode") <> -1 Then
                oRes.stCurrClPosnData(iRow).ClientCode = DtRow("ClientCode")
            End If
            If DtRow.Table.Columns.IndexOf("BranchID") <> -1 Then
                oRes.stCurrClPosnData(iRow).BranchCode = DtRow("BranchID")
            End If

            oRes.stCurrClPosnData(iRow).Category = DtRow("Category")
            oRes.stCurrClPosnData(iRow).NSEScripCode = DtRow("ScripCodeNSE")
            oRes.stCurrClPosnData(iRow).BSEScripCode = getStrDataIFColExists(DtRow, "ScripCode")

            ' Token stays 0 unless ScripCodeNSE reads as numeric; a non-numeric code leaves
            ' TokenNo at 0 while NSEScripCode keeps the text.
            If IsNumeric(CStr(DtRow("ScripCodeNSE"))) = True Then Token = DtRow("ScripCodeNSE")
            oRes.stCurrClPosnData(iRow).TokenNo = Token

            oRes.stCurrClPosnData(iRow).Exchange = getStrDataIFColExists(DtRow, "Exchange")

            oRes.stCurrClPosnData(iRow).SymbolSeries = DtRow("SymbolSeries")

            oRes.stCurrClPosnData(iRow).BOD = DtRow("BOD")
            oRes.stCurrClPosnData(iRow).Rate = Conv2Sng(DtRow("Rate"))


            oRes.stCurrClPosnData(iRow).BuyQty = DtRow("BuyQty")
            If DtRow.Table.Columns.IndexOf("BuyAvgRate") <> -1 Then
                oRes.stCurrClPosnData(iRow).BuyAvgRate = Conv2Sng(DtRow("BuyAvgRate"))
            End If
            oRes.stCurrClPosnData(iRow).SellQty = DtRow("SellQty")
            If DtRow.Table.Columns.IndexOf("SellAvgRate") <> -1 Then
                oRes.stCurrClPosnData(iRow).SellAvgRate = Conv2Sng(DtRow("SellAvgRate"))
            End If

            If DtRow.Table.Columns.IndexOf("LastRate") <> -1 Then
                oRes.stCurrClPosnData(iRow).LastRate = Conv2Sng(DtRow("LastRate"))
            End If

            ' Presence of a SpanMgn column switches on the whole margin and contract block.
            ' ExposureMgn and Inst are read inside it without a check, so they must exist whenever
            ' SpanMgn does. DBNull margins become 0, and a DBNull Inst becomes an empty OptType.
            If DtRow.Table.Columns.IndexOf("SpanMgn") <> -1 Then
                If DtRow("SPANMgn") Is DBNull.Value Then
                    oRes.stCurrClPosnData(iRow).SPANMgn = 0
                Else
                    oRes.stCurrClPosnData(iRow).SPANMgn = Conv2Sng(DtRow("SPANMgn"))
                End If
                If DtRow("ExposureMgn") Is DBNull.Value Then
                    oRes.stCurrClPosnData(iRow).ExpMgn = 0
                Else
                    oRes.stCurrClPosnData(iRow).ExpMgn = Conv2Sng(DtRow("ExposureMgn"))
                End If

                ' Expiry is set only when the column is present and its value parses as a date,
                ' then converted with D2N; otherwise the slot keeps its prior value.
                If DtRow.Table.Columns.IndexOf("Expiry") <> -1 AndAlso IsDate(DtRow("Expiry")) = True Then
                    oRes.stCurrClPosnData(iRow).Expiry = D2N(CDate(DtRow("Expiry")))
                End If

                oRes.stCurrClPosnData(iRow).StrikePrice = getNumDataIFColExists(DtRow, "StrikePrice")
                If DtRow("Inst") Is DBNull.Value Then
                    oRes.stCurrClPosnData(iRow).OptType = ""
                Else
                    oRes.stCurrClPosnData(iRow).OptType = DtRow("Inst")
                End If
            End If

            oRes.stCurrClPosnData(iRow).BODValue = getDecDataIFColExists(DtRow, "BODValue")
            oRes.stCurrClPosnData(iRow).BuyValue = getDecDataIFColExists(DtRow, "BuyValue")
            oRes.stCurrClPosnData(iRow).SellValue = getDecDataIFColExists(DtRow, "SellValue")
            oRes.stCurrClPosnData(iRow).NetValue = getDecDataIFColExists(DtRow, "NetValue")


            ' Booked can be filled from either the Booked or the BkdPL column.
            If DtRow.Table.Columns.IndexOf("Booked") <> -1 Then
                oRes.stCurrClPosnData(iRow).Booked = getDecDataIFColExists(DtRow, "Booked")
            End If

            If DtRow.Table.Columns.IndexOf("M2M") <> -1 Then
                oRes.stCurrClPosnData(iRow).M2M = getDecDataIFColExists(DtRow, "M2M")
            End If


            ' BkdPL is assigned after Booked, so when both columns exist the BkdPL value wins.
            If DtRow.Table.Columns.IndexOf("BkdPL") <> -1 Then
                oRes.stCurrClPosnData(iRow).Booked = getDecDataIFColExists(DtRow, "BkdPL")
            End If

            If DtRow.Table.Columns.IndexOf("BkdM2M") <> -1 Then
                oRes.stCurrClPosnData(iRow).BookedM2M = getDecDataIFColExists(DtRow, "BkdM2M")
            End If
            If DtRow.Table.Columns.IndexOf("LiqValue") <> -1 Then
                oRes.stCurrClPosnData(iRow).LiqValue = getDecDataIFColExists(DtRow, "LiqValue")
            End If


        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Streams the latest currency SPAN rows in 200-row packets. Unlike the position-limit
    ''' routines, PktCount is decremented before each mid-stream send, so 450 rows go out with
    ''' counts 2, 1 and then 0, holding rows 0-199, 200-399 and 400-449.
    ''' </summary>
    Public Sub ProcessCURRENCYLATESTSPANRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim objClientRequest As ClientPosnRequest = New ClientPosnRequest
        Dim oRes As FuncResponse

        Try
            objClientRequest = Bytes2Struct(Bytes2Process, objClientRequest.GetType)

            oRes = g_oBusLogic.GetCURRENCYLATESTSPAN(objClientRequest)
            If oRes.bStatus = True Then
                Dim dt As New DataTable
                dt = oRes.oRetObject
                Dim oResponse As New xHawkEyeStructures.mdlStructures.stCURRENCYLATESTSPANResponse
                ReDim oResponse.stCURRENCYLATESTSPAN(200 - 1)
                oResponse.PktCount = Math.Ceiling(dt.Rows.Count / 200)
                Dim i As Integer
                Dim Mod200 As Integer
                For i = 0 To dt.Rows.Count - 1

                    Mod200 = i Mod 200
                    ' Text fields are trimmed, and every numeric field is multiplied by 100, so a
                    ' SPAN margin percentage of 3.25 is sent as 325.
                    oResponse.stCURRENCYLATESTSPAN(Mod200).ScripName = dt.Rows(i).Item("ScripName").ToString.Trim
                    oResponse.stCURRENCYLATESTSPAN(Mod200).Exchange = dt.Rows(i).Item("Exch").ToString.Trim
                    oResponse.stCURRENCYLATESTSPAN(Mod200).LotSize = dt.Rows(i).Item("LotSize") * 100
                    oResponse.stCURRENCYLATESTSPAN(Mod200).SPANMgnPerc = dt.Rows(i).Item("SPANMgnPerc") * 100
                    oResponse.stCURRENCYLATESTSPAN(Mod200).SPANMgnByShare = dt.Rows(i).Item("SPANMgnByShare") * 100
                    oResponse.stCURRENCYLATESTSPAN(Mod200).SPANMgnByLot = dt.Rows(i).Item("SPANMgnByLot") * 100
                    oResponse.stCURRENCYLATESTSPAN(Mod200).MarketMovment = dt.Rows(i).Item("MarketMovement") * 100

                    ' A block goes out mid-loop only when it is full and is not the one holding
                    ' the last row; that block waits for the count-0 send.
                    If (i + 1) Mod 200 = 0 Then
                        If i <> (dt.Rows.Count - 1) Then
                            oResponse.PktCount = oResponse.PktCount - 1
                            SendData2Clients(oResponse, MessageCodes.MSG_CODE_CURRENCY_LATEST_SPAN_RESPONSE, SocketID)
                            ReDim oResponse.stCURRENCYLATESTSPAN(200 - 1)
                        End If
                    End If
                Next
                oResponse.PktCount = 0
                SendData2Clients(oResponse, MessageCodes.MSG_CODE_CURRENCY_LATEST_SPAN_RESPONSE, SocketID)
            Else
                SendErrorMsg(SocketID, oRes.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            ' A fixed message is sent here because oRes is never assigned if decoding or the
            ' lookup fails.
            SendErrorMsg(SocketID, "Unable to Process Currency Latest SPAN Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' NSE currency SPAN variant with the same 200-row packing, pre-send decrement and final
    ''' count-0 packet. Each row also carries exposure figures, total margin figures and an optional
    ''' market rate.
    ''' </summary>
    Public Sub ProcessNSECurrencyLatestSpanRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim objClientRequest As ClientPosnRequest = New ClientPosnRequest
        Dim oRes As FuncResponse

        Try
            objClientRequest = Bytes2Struct(Bytes2Process, objClientRequest.GetType)

            oRes = g_oBusLogic.GetNSECurrencyLatestSpan(objClientRequest)
            If oRes.bStatus = True Then
                Dim dt As New DataTable
                dt = oRes.oRetObject
                Dim oResponse As New xHawkEyeStructures.mdlStructures.stNSECurrencyLatestSPANResponse

                ReDim oResponse.stCurrnseSPANdata(200 - 1)
                oResponse.PktCount = Math.Ceiling(dt.Rows.Count / 200)
                Dim i As Integer
                Dim Mod200 As Integer
                For i = 0 To dt.Rows.Count - 1

                    Mod200 = i Mod 200
                    oResponse.stCurrnseSPANdata(Mod200).ScripName = dt.Rows(i).Item("ScripName").ToString
                    ' Expiry is copied unconverted, and ScripName is not trimmed here, unlike in
                    ' the other SPAN routine.
                    oResponse.stCurrnseSPANdata(Mod200).Expiry = dt.Rows(i).Item("Expiry")
                    oResponse.stCurrnseSPANdata(Mod200).LotSize = dt.Rows(i).Item("LotSize") * 100
                    oResponse.stCurrnseSPANdata(Mod200).SPANMgnPerc = dt.Rows(i).Item("SPANMgnPerc") * 100
                    oResponse.stCurrnseSPANdata(Mod200).SpanMgnByLot = dt.Rows(i).Item("SPANMgnByLot") * 100
                    oResponse.stCurrnseSPANdata(Mod200).SPANMgnByShare = dt.Rows(i).Item("SPANMgnByShare") * 100
                    oResponse.stCurrnseSPANdata(Mod200).MarketMovement = dt.Rows(i).Item("MarketMovement") * 100
                    ' MktRate is optional; when the column is absent, every slot's MktRate stays
                    ' at its default from the ReDim.
                    If dt.Columns.IndexOf("MktRate") <> -1 Then
                        oResponse.stCurrnseSPANdata(Mod200).MktRate = dt.Rows(i).Item("MktRate") * 100
                    End If

                    ' Total and exposure figures get the same 100 scaling and are read without a
                    ' column check, so a missing column raises an exception and the fixed error
                    ' message is sent.
                    oResponse.stCurrnseSPANdata(Mod200).TotalMgnBYLot = dt.Rows(i).Item("TotalMgnBYLot") * 100
                    oResponse.stCurrnseSPANdata(Mod200).TotalMgnByShare = dt.Rows(i).Item("TotalMgnByShare") * 100
                    oResponse.stCurrnseSPANdata(Mod200).TotalMgnPerc = dt.Rows(i).Item("TotalMgnPerc") * 100
                    oResponse.stCurrnseSPANdata(Mod200).ExpMgnPerc = dt.Rows(i).Item("ExpMgnPerc") * 100
                    oResponse.stCurrnseSPANdata(Mod200).ExpMgnByShare = dt.Rows(i).Item("ExpMgnByShare") * 100
                    oResponse.stCurrnseSPANdata(Mod200).ExpMgnByLot = dt.Rows(i).Item("ExpMgnByLot") * 100


                    If (i + 1) Mod 200 = 0 Then
                        If i <> (dt.Rows.Count - 1) Then
                            oResponse.PktCount = oResponse.PktCount - 1
                            SendData2Clients(oResponse, MessageCodes.MSG_CODE_NSE_CURRENCY_LATEST_SPAN_RESPONSE, SocketID)
                            ReDim oResponse.stCurrnseSPANdata(200 - 1)
                        End If
                    End If
                Next
                oResponse.PktCount = 0
                SendData2Clients(oResponse, MessageCodes.MSG_CODE_NSE_CURRENCY_LATEST_SPAN_RESPONSE, SocketID)
            Else
                SendErrorMsg(SocketID, oRes.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            ' Any packets sent before the exception have already gone out, so the client can
            ' receive partial data followed by this error.
            SendErrorMsg(SocketID, "Unable to Process Latest NSE-SX SPAN Request", Msgcd)
        End Try
    End Sub

End Module
