' Answers four report requests from clients. Each handler turns the received bytes into a request
' structure and asks g_oBusLogic for a DataTable. It copies the rows into a fixed-size array
' inside a response structure and sends that structure over the client's socket in pages.
' Company-wise positions and derivative pay-in/pay-out pages hold 200 rows, while exchange-wise
' pay-in/pay-out and commodity positions hold 50. Pktcount starts at the number of pages and
' counts down with each intermediate page, and the closing page always goes out with Pktcount 0 to
' mark the end of the reply. A business-logic failure or an exception produces an error message
' tagged with the incoming MsgCd.
Option Strict Off
Option Explicit On
Imports xHawkEyeStructures.mdlStructures
Imports PointerStructures
Imports ClassLibrary.mdlStructure
Imports ClassLibrary.mdlCommon
Partial Module mdlReq_xHawkEye


    ''' <summary>
    ''' processes company wise position request
    ''' </summary>
    ''' <param name="Bytes2Process"></param>
    ''' <remarks></remarks>
    Public Sub ProcessCompanyWisePositionRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim udtClientPosnRequest As New ClientPosnRequest
            ' Bytes2Struct fills a structure of the given type from the raw bytes and the result
            ' is assigned back, so the New instance above only supplies the type.
            udtClientPosnRequest = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, udtClientPosnRequest.GetType)
            Dim typFuncResponse As New FuncResponse
            ' Success is read from bStatus. On success oRetObject carries the DataTable, otherwise
            ' Msg carries the text that is passed on to the client.
            typFuncResponse = g_oBusLogic.GetCompanyWisePosition(udtClientPosnRequest)
            Dim dtbCWisePosition As New DataTable
            If typFuncResponse.bStatus = True Then

                Dim dtCWisePosition As New DataTable
                Dim stCWisePositionResp As stCompanyWisePositionResponse
                dtCWisePosition = DirectCast(typFuncResponse.oRetObject, DataTable)
                stCWisePositionResp = New stCompanyWisePositionResponse
                ' Indices 0 to 199 give exactly 200 slots, matching the page size used in the Mod
                ' tests below.
                stCWisePositionResp.CompanyWisePosition = New stCompanyWisePositionData(199) {}
                ' The / operator divides as Double, so Ceiling rounds a partial page up: 450 rows
                ' give 2.25, hence 3 pages.
                stCWisePositionResp.Pktcount = Math.Ceiling(dtCWisePosition.Rows.Count / 200)
                With dtCWisePosition
                    For i As Integer = 0 To dtCWisePosition.Rows.Count - 1
                        ' Slot within the current page, so row 205 lands in slot 5 of the second
                        ' page.
                        Dim k As Integer = (i Mod 200)
                        With stCWisePositionResp.CompanyWisePosition(k)
                            ' Columns are read by the positional names Column1 to Column13 and
                            ' converted implicitly under Option Strict Off. A DBNull or
                            ' unconvertible value throws and ends in the Catch below.
                            .ScripCode = dtCWisePosition.Rows(i)("Column1")
                            .ScripCodeNSE = dtCWisePosition.Rows(i)("Column2")
                            .DP1Qty = dtCWisePosition.Rows(i)("Column3")
                            .Rate1 = dtCWisePosition.Rows(i)("Column4")
                            .Value1 = dtCWisePosition.Rows(i)("Column5")
                            .DP2Qty = dtCWisePosition.Rows(i)("Column6")
                            .Rate2 = dtCWisePosition.Rows(i)("Column7")
                            .Value2 = dtCWisePosition.Rows(i)("Column8")
                            .DP3Qty = dtCWisePosition.Rows(i)("Column9")
                            .Rate3 = dtCWisePosition.Rows(i)("Column10")
                            .Value3 = dtCWisePosition.Rows(i)("Column11")
                            .TotalDP = dtCWisePosition.Rows(i)("Column12")
                            .TotalValue = dtCWisePosition.Rows(i)("Column13")
                        End With
                        ' A page is full after every 200th row. For 450 rows, at i=199 Pktcount
                        ' drops from 3 to 2 and page one is sent. At i=399 it drops to 1 and page
                        ' two is sent, and the last 50 rows go out in the final send with 0.
                        If ((i + 1) Mod 200) = 0 Then
                            ' A page that fills on the very last row is not sent here, so the
                            ' final send below carries it. With 400 rows the pages go out as 1 and
                            ' then 0, without an extra empty page.
                            If Not i = dtCWisePosition.Rows.Count - 1 Then
                                stCWisePositionResp.Pktcount = stCWisePositionResp.Pktcount - 1
                                SendData2Clients(stCWisePositionResp, MessageCodes.MSG_COMPANY_WISE_POSITION_RESPONSE, SocketID)
                                ' A fresh array is needed because the final page may be partial,
                                ' and reusing the old one would leave rows of the previous page in
                                ' its unused slots.
                                stCWisePositionResp.CompanyWisePosition = New stCompanyWisePositionData(199) {}
                            End If
                        End If
                    Next
                End With
                ' Zero tells the client this is the last page. For an empty table the loop never
                ' runs, so a single page of 200 default entries is sent with Pktcount 0.
                stCWisePositionResp.Pktcount = 0
                SendData2Clients(stCWisePositionResp, MessageCodes.MSG_COMPANY_WISE_POSITION_RESPONSE, SocketID)
            Else
                ' The error reply uses MsgCd, the code of the incoming request, rather than the
                ' response code used for data pages.
                SendErrorMsg(SocketID, typFuncResponse.Msg, MsgCd)
            End If

        Catch Ex As Exception
            ' Pages already sent before the exception stay sent, so the client can receive some
            ' data pages followed by this error instead of a page with Pktcount 0.
            ErrorLog(Ex)
            SendErrorMsg(SocketID, "Unable to Process Company Wise Position  Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' processes exchange wise pay in pay out request
    ''' </summary>
    ''' <param name="Bytes2Process"></param>
    ''' <remarks></remarks>
    Public Sub ProcessExchangeWisePayInPayout(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim udtClientPosnRequest As New ClientPosnRequest
            ' Same request layout as the company-wise handler; only the business call, page size
            ' and row fields differ.
            udtClientPosnRequest = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, udtClientPosnRequest.GetType)
            Dim typFuncResponse As New FuncResponse
            typFuncResponse = g_oBusLogic.GetExchangeWisePayInPayout(udtClientPosnRequest)
            Dim dtExchWisePayIn As New DataTable
            If typFuncResponse.bStatus = True Then

                Dim dtExchWisePayInPayout As New DataTable
                Dim stExchWisePayInPayoutResp As stExchangeWisePayInPayOutResponse
                dtExchWisePayInPayout = DirectCast(typFuncResponse.oRetObject, DataTable)
                stExchWisePayInPayoutResp = New stExchangeWisePayInPayOutResponse
                stExchWisePayInPayoutResp.stExchangeWisePayInPayOut = New stExchangeWisePayInPayoutData(49) {}
                ' Pages of 50 here: 120 rows give Ceiling(2.4) = 3, sent with Pktcount 2, then 1,
                ' then 0 for the last 20 rows.
                stExchWisePayInPayoutResp.Pktcount = Math.Ceiling(dtExchWisePayInPayout.Rows.Count / 50)
                With dtExchWisePayInPayout
                    For i As Integer = 0 To dtExchWisePayInPayout.Rows.Count - 1
                        Dim k As Integer = (i Mod 50)
                        With stExchWisePayInPayoutResp.stExchangeWisePayInPayOut(k)
                            ' Source columns are named here, and several struct fields take
                            ' differently named columns, such as BuyValue into Buy and T2TTotal
                            ' into TotalT2T.
                            .Exchange = dtExchWisePayInPayout.Rows(i)("Exchange")
                            .Buy = dtExchWisePayInPayout.Rows(i)("BuyValue")
                            .Sell = dtExchWisePayInPayout.Rows(i)("SellValue")
                            .Total = dtExchWisePayInPayout.Rows(i)("Total")
                            .T2TBuy = dtExchWisePayInPayout.Rows(i)("T2TBuy")
                            .T2TSell = dtExchWisePayInPayout.Rows(i)("T2TSell")
                            .TotalT2T = dtExchWisePayInPayout.Rows(i)("T2TTotal")

                            .NetValue = dtExchWisePayInPayout.Rows(i)("NetValue")
                            .EarlyPayIn = dtExchWisePayInPayout.Rows(i)("EarlyPayIn")
                        End With
                        ' A page is full after every 50th row; the countdown and the last-row
                        ' check work as in the company-wise handler.
                        If ((i + 1) Mod 50) = 0 Then
                            If Not i = dtExchWisePayInPayout.Rows.Count - 1 Then
                                stExchWisePayInPayoutResp.Pktcount = stExchWisePayInPayoutResp.Pktcount - 1
                                SendData2Clients(stExchWisePayInPayoutResp, MessageCodes.MSG_EXCH_WISE_PAYIN_PAYOUT_RESPONSE, SocketID)
                                ' Replaced so a shorter final page does not repeat rows from the
                                ' page just sent.
                                stExchWisePayInPayoutResp.stExchangeWisePayInPayOut = New stExchangeWisePayInPayoutData(49) {}
                            End If
                        End If
                    Next
                End With
                ' Marks the closing page, which holds whatever rows remain after the last full
                ' page.
                stExchWisePayInPayoutResp.Pktcount = 0
                SendData2Clients(stExchWisePayInPayoutResp, MessageCodes.MSG_EXCH_WISE_PAYIN_PAYOUT_RESPONSE, SocketID)
            Else
                SendErrorMsg(SocketID, typFuncResponse.Msg, MsgCd)
            End If

        Catch Ex As Exception
            ErrorLog(Ex)
            SendErrorMsg(SocketID, "Unable to Process Exchange Wise PayIn PayOut", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' processes hq comm position request
    ''' </summary>
    ''' <param name="Bytes2Process"></param>
    ''' <param name="MsgCd"></param>
    ''' <remarks></remarks>
    Public Sub ProcessCommPositionDetails(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim udtClientPosnRequest As New stClientPosnRequestNew
            ' This request is read into stClientPosnRequestNew, a different structure from the
            ' ClientPosnRequest used by the other three handlers, so the client must send that
            ' structure's byte layout.
            udtClientPosnRequest = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, udtClientPosnRequest.GetType)
            Dim typFuncResponse As New FuncResponse
            typFuncResponse = g_oBusLogic.CommPositionDetails(udtClientPosnRequest)
            Dim dtCommPositionDetails As New DataTable
            If typFuncResponse.bStatus = True Then

                Dim dtCommPosition As New DataTable
                Dim stCommPositionResp As stCommPosnDetailsResponse
                dtCommPosition = DirectCast(typFuncResponse.oRetObject, DataTable)
                stCommPositionResp = New stCommPosnDetailsResponse
                stCommPositionResp.stCommPosnDetails = New stCommPosnDetailsData(49) {}
                ' Pages of 50, so 50 rows give one page that is sent only by the final send, with
                ' Pktcount 0.
                stCommPositionResp.Pktcount = Math.Ceiling(dtCommPosition.Rows.Count / 50)
                With dtCommPosition
                    For i As Integer = 0 To dtCommPosition.Rows.Count - 1
                        Dim k As Integer = (i Mod 50)
                        With stCommPositionResp.stCommPosnDetails(k)
                            .Exchange = dtCommPosition.Rows(i)("Exchange")
                            .ScripName = dtCommPosition.Rows(i)("ScripName")
                            .Expiry = dtCommPosition.Rows(i)("Expiry")
                            .BOD = dtCommPosition.Rows(i)("BOD")
                            ' Rate fields are converted with CDbl and scaled by 100, so a rate of
                            ' 12.34 becomes 1234 before being stored. BOD, quantities and MktLot
                            ' are copied unscaled.
                            .Rate = CDbl(dtCommPosition.Rows(i)("Rate")) * 100
                            .BuyQty = dtCommPosition.Rows(i)("BuyQty")
                            .BuyAvgRate = CDbl(dtCommPosition.Rows(i)("BuyAvgRate")) * 100
                            .SellQty = dtCommPosition.Rows(i)("SellQty")
                            .SellAvgRate = CDbl(dtCommPosition.Rows(i)("SellAvgRate")) * 100
                            .NetQty = dtCommPosition.Rows(i)("NetQty")
                            .LastRate = CDbl(dtCommPosition.Rows(i)("lastRate")) * 100
                            .MktLot = dtCommPosition.Rows(i)("MktLot")
                        End With
                        ' A page is full after every 50th row; full pages other than the last go
                        ' out with the decremented Pktcount.
                        If ((i + 1) Mod 50) = 0 Then
                            If Not i = dtCommPosition.Rows.Count - 1 Then
                                stCommPositionResp.Pktcount = stCommPositionResp.Pktcount - 1
                                SendData2Clients(stCommPositionResp, MessageCodes.MSG_HQ_COMM_POSITION_RESPONSE, SocketID)
                                ' Fresh array so the unused slots of a partial final page stay at
                                ' their defaults.
                                stCommPositionResp.stCommPosnDetails = New stCommPosnDetailsData(49) {}
                            End If
                        End If
                    Next
                End With
                ' Zero marks the end of the commodity position reply.
                stCommPositionResp.Pktcount = 0
                SendData2Clients(stCommPositionResp, MessageCodes.MSG_HQ_COMM_POSITION_RESPONSE, SocketID)
            Else
                SendErrorMsg(SocketID, typFuncResponse.Msg, MsgCd)
            End If

        Catch Ex As Exception
            ErrorLog(Ex)
            SendErrorMsg(SocketID, "Unable to Process Commodity Position Details", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' processes exchange wise pay in pay out derivative segment request
    ''' </summary>
    ''' <param name="Bytes2Process"></param>
    ''' <remarks></remarks>
    Public Sub ProcessExchangeWisePayInPayOutDerivativeSegment(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim udtClientPosnRequest As New ClientPosnRequest
            udtClientPosnRequest = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, udtClientPosnRequest.GetType)
            Dim typFuncResponse As New FuncResponse
            typFuncResponse = g_oBusLogic.GetExchangeWisePayInPayoutDerivativeSegment(udtClientPosnRequest)
            Dim dtExchWisePayIn As New DataTable
            If typFuncResponse.bStatus = True Then

                Dim dtExchWisePayInPayout As New DataTable
                Dim stExchWisePayInPayoutResp As stExchangeWisePayInPayoutDerivativeSegmentResponse
                dtExchWisePayInPayout = DirectCast(typFuncResponse.oRetObject, DataTable)
                stExchWisePayInPayoutResp = New stExchangeWisePayInPayoutDerivativeSegmentResponse
                ' Derivative pages go back to 200 slots, and Pktcount below divides by 200 to
                ' match.
                stExchWisePayInPayoutResp.stExchangeWisePayInPayoutDerivativeSegment = New stExchangeWisePayInPayoutDerivativeSegmentData(199) {}
                stExchWisePayInPayoutResp.Pktcount = Math.Ceiling(dtExchWisePayInPayout.Rows.Count / 200)
                With dtExchWisePayInPayout
                    For i As Integer = 0 To dtExchWisePayInPayout.Rows.Count - 1
                        Dim k As Integer = (i Mod 200)
                        With stExchWisePayInPayoutResp.stExchangeWisePayInPayoutDerivativeSegment(k)
                            .Segment = dtExchWisePayInPayout.Rows(i)("Segment")
                            ' CLng rounds to the nearest whole number, with halves going to the
                            ' even neighbour, so 2.5 becomes 2 and 3.5 becomes 4. Fractions of the
                            ' margin, M2M, premium and pay-in/out amounts are dropped before
                            ' sending.
                            .SpanMgn = CLng(dtExchWisePayInPayout.Rows(i)("SpanMGN"))
                            .ExposureMgn = CLng(dtExchWisePayInPayout.Rows(i)("ExposureMGN"))
                            .TotalMgn = CLng(dtExchWisePayInPayout.Rows(i)("TotalMGN"))
                            .M2M = CLng(dtExchWisePayInPayout.Rows(i)("M2M"))
                            .OptionPremium = CLng(dtExchWisePayInPayout.Rows(i)("OptionPremium"))
                            .PayInOut = CLng(dtExchWisePayInPayout.Rows(i)("PayInPayOut"))
                        End With
                        ' Every 200th row completes a page; pages that end before the last row are
                        ' sent here with the countdown value.
                        If ((i + 1) Mod 200) = 0 Then
                            If Not i = dtExchWisePayInPayout.Rows.Count - 1 Then
                                stExchWisePayInPayoutResp.Pktcount = stExchWisePayInPayoutResp.Pktcount - 1
                                SendData2Clients(stExchWisePayInPayoutResp, MessageCodes.MSG_EXCH_WISE_PAYIN_PAYOUT_DER_RESPONSE, SocketID)
                                ' Cleared so the final partial page carries only its own segments.
                                stExchWisePayInPayoutResp.stExchangeWisePayInPayoutDerivativeSegment = New stExchangeWisePayInPayoutDerivativeSegmentData(199) {}
                            End If
                        End If
                    Next
                End With
                ' Zero marks the closing page of the derivative reply.
                stExchWisePayInPayoutResp.Pktcount = 0
                SendData2Clients(stExchWisePayInPayoutResp, MessageCodes.MSG_EXCH_WISE_PAYIN_PAYOUT_DER_RESPONSE, SocketID)
            Else
                SendErrorMsg(SocketID, typFuncResponse.Msg, MsgCd)
            End If

        Catch Ex As Exception
            ErrorLog(Ex)
            ' Uses the same message text as the exchange-wise handler, so the two failures differ
            ' only in the MsgCd sent with them.
            SendErrorMsg(SocketID, "Unable to Process Exchange Wise PayIn PayOut", MsgCd)
        End Try
    End Sub
End Module
