' Server-side request handlers turn a client's raw request bytes into a structure, ask the global
' business-logic object g_oBusLogic for data, and stream the resulting rows back over the client's
' socket in fixed-size packets. Summary handlers pack 20 rows per packet and position handlers
' pack 30. Each reuses one response structure whose array is re-dimensioned after every send, so
' the next batch starts from empty slots. Each packet carries Pktcount, a countdown from the total
' packet count that is lowered before a send, so the receiver can spot the final packet. If the
' business call fails or any exception occurs, SendErrorMsg is called with the caller's message
' code instead of sending data.
Option Strict Off
Option Explicit On

Imports System.Reflection
Imports System.Data.SqlClient
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary
Imports ClassLibrary.mdlStructure
Imports ClientServer
Imports PointerStructures.RMS
Imports xHawkEyeDataLayer.DataLayer

Partial Module mdlReq_xHawkEye
    ''' <summary>
    ''' Streams opening balance summary rows in 20-row packets coded OpeningBalDataSummaryResponse.
    ''' Pktcount starts at ceiling(rows / 20) and drops by one before each full packet sent inside
    ''' the loop; the final packet is forced to 0. With 45 rows, packets of 20, 20 and 5 go out with
    ''' Pktcount 2, 1, 0. With 40 rows the second full batch is held for the post-loop send, so the
    ''' counts are 1 then 0. With zero rows one empty packet with Pktcount 0 is still sent.
    ''' </summary>
    Public Sub ProcessOpeningBalSummaryRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Int32, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim objResp As FuncResponse
        Dim pReq As stAllSegClientPosnDataRequest
        Dim dtSMSData As DataTable
        Dim stData As stDayEndSMSSummaryResponse
        Dim NoofPkts As Integer
        Try
            pReq = New stAllSegClientPosnDataRequest
            ' Bytes2Struct builds an object of the type of the fresh instance; the instance is
            ' only there to supply that type.
            pReq = Bytes2Struct(Bytes2Process, pReq.GetType)

            objResp = g_oBusLogic.GetOpeningBalSummaryData(pReq)
            If objResp.bStatus = True Then

                dtSMSData = New DataTable
                ' With Option Strict Off this converts oRetObject at run time; if it is not a
                ' DataTable the conversion throws and the Catch replies with an error.
                dtSMSData = objResp.oRetObject

                stData = New stDayEndSMSSummaryResponse
                ReDim stData.stSMSData(19)
                ' Math.Ceiling returns a Double that converts implicitly into Pktcount, e.g. 45 /
                ' 20 = 2.25 gives 3.
                stData.Pktcount = Math.Ceiling(dtSMSData.Rows.Count / 20)

                For ctr As Integer = 0 To dtSMSData.Rows.Count - 1
                    ' Slot within the current packet: rows 0 to 19 use slots 0 to 19, and row 20
                    ' wraps back to slot 0.
                    NoofPkts = ctr Mod 20
                    With stData.stSMSData(NoofPkts)
                        .ClientCode = dtSMSData.Rows(ctr).Item("ClientCode")
                        .ClientData = dtSMSData.Rows(ctr).Item("ClientData")
                        .MsgData = dtSMSData.Rows(ctr).Item("MsgData")
                    End With
                    ' A packet is full after every 20th row; when that row is also the last one,
                    ' sending waits for the post-loop send so the same packet is not sent twice.
                    If (ctr + 1) Mod 20 = 0 Then
                        If ctr <> dtSMSData.Rows.Count - 1 Then
                            stData.Pktcount = stData.Pktcount - 1
                            SendData2Clients(stData, MessageCodes.OpeningBalDataSummaryResponse, SocketID)
                            ' Clearing all 20 slots keeps a trailing partial packet from repeating
                            ' rows of the previous batch in its unused slots.
                            ReDim stData.stSMSData(19)
                        End If
                    End If
                Next
                ' Forced to 0 whatever the countdown says, marking this packet as the last.
                stData.Pktcount = 0
                SendData2Clients(stData, MessageCodes.OpeningBalDataSummaryResponse, SocketID)
            Else
                ' The business layer's own message goes back, tagged with the request's message
                ' code.
                SendErrorMsg(SocketID, objResp.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            ' The client still gets a reply when deserialization, the query or a column lookup
            ' fails mid-stream; packets already sent stay sent.
            SendErrorMsg(SocketID, "Unable to Process Opening Balancy Summary Data Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Copies the three SMS summary columns of one row into a new stSMSSummaryData. A missing
    ''' column or failed conversion is only logged, and the structure comes back with whatever
    ''' fields were set before the failure, so the caller sees no error.
    ''' </summary>
    Private Function PopulateStructfromDr_DayEndSMSSummary(ByVal dr As DataRow) As stSMSSummaryData
        Dim pStSMS As New stSMSSummaryData
        Try
            With dr
                pStSMS.ClientCode = .Item("ClientCode")
                pStSMS.ClientData = .Item("ClientData")
                pStSMS.MsgData = .Item("MsgData")
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return pStSMS
    End Function
    ''' <summary>
    ''' Same 20-row streaming as the opening balance handler, but for day-end SMS summary data coded
    ''' DayEndSMSSummaryResponse. Here the last packet's Pktcount comes from the countdown instead
    ''' of being forced: 45 rows give 2, 1, 0 and 40 rows give 1, 0. With zero rows Count starts at
    ''' 0, and the single empty packet goes out with Pktcount -1.
    ''' </summary>
    Public Sub ProcessDayEndSMSSummaryRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Int32, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim pReq As stAllSegClientPosnDataRequest
        Dim RET As Boolean = False
        Dim objresp As FuncResponse
        Dim dtSMSData As DataTable
        Dim SumryResponse As stDayEndSMSSummaryResponse
        Dim Count As Integer


        Try
            pReq = New stAllSegClientPosnDataRequest
            pReq = Bytes2Struct(Bytes2Process, pReq.GetType)
            objresp = g_oBusLogic.GetDayEndSMSSummaryData(pReq)
            If objresp.bStatus = True Then

                dtSMSData = New DataTable
                dtSMSData = objresp.oRetObject
                SumryResponse = New stDayEndSMSSummaryResponse

                ' Count is the running countdown; Pktcount is copied from it before every send.
                Count = Math.Ceiling(dtSMSData.Rows.Count / 20)

                ReDim SumryResponse.stSMSData(19)
                SumryResponse.Pktcount = Math.Ceiling(dtSMSData.Rows.Count / 20)
                '  populating fields from table into struct

                For i As Integer = 0 To dtSMSData.Rows.Count - 1
                    Dim x As Integer = i Mod 20
                    With SumryResponse.stSMSData(x)
                        .ClientCode = dtSMSData.Rows(i).Item("ClientCode")
                        .ClientData = dtSMSData.Rows(i).Item("ClientData")
                        .MsgData = dtSMSData.Rows(i).Item("MsgData")
                    End With
                    '    filled maxsms packets now send the data from here
                    If (i + 1) Mod 20 = 0 Then
                        '        send it to the client

                        If i <> dtSMSData.Rows.Count - 1 Then
                            ' Lowered before sending, so the first full packet of a 45-row table
                            ' carries 2.
                            Count = Count - 1
                            SumryResponse.Pktcount = Count
                            SendData2Clients(SumryResponse, MessageCodes.DayEndSMSSummaryResponse, SocketID)
                            '            reset the struct so that it will give new values again
                            ReDim SumryResponse.stSMSData(19)
                        End If
                    End If
                Next
                '            after this check if there is any remaining array lets process that with that count also then


                Count = Count - 1
                ' This send always happens, so a last batch that was exactly full and held back in
                ' the loop goes out here.
                SumryResponse.Pktcount = Count
                SendData2Clients(SumryResponse, MessageCodes.DayEndSMSSummaryResponse, SocketID)

            Else
                SendErrorMsg(SocketID, objresp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Day End SMS Summary Data Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Same flow, business call and 20-row packing as ProcessOpeningBalSummaryRequest; only the
    ''' reply code OpeningBalDataSummaryNewResponse differs. The two are separate copies, so a
    ''' change to the packing in one does not reach the other.
    ''' </summary>
    Public Sub ProcessOpeningBalSummaryNewRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Int32, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim objResp As FuncResponse
        Dim pReq As stAllSegClientPosnDataRequest
        Dim dtSMSData As DataTable
        Dim stData As stDayEndSMSSummaryResponse
        Dim NoofPkts As Integer
        Try
            pReq = New stAllSegClientPosnDataRequest
            pReq = Bytes2Struct(Bytes2Process, pReq.GetType)

            objResp = g_oBusLogic.GetOpeningBalSummaryData(pReq)
            If objResp.bStatus = True Then

                dtSMSData = New DataTable
                dtSMSData = objResp.oRetObject

                stData = New stDayEndSMSSummaryResponse
                ReDim stData.stSMSData(19)
                stData.Pktcount = Math.Ceiling(dtSMSData.Rows.Count / 20)

                For ctr As Integer = 0 To dtSMSData.Rows.Count - 1
                    NoofPkts = ctr Mod 20
                    With stData.stSMSData(NoofPkts)
                        .ClientCode = dtSMSData.Rows(ctr).Item("ClientCode")
                        .ClientData = dtSMSData.Rows(ctr).Item("ClientData")
                        .MsgData = dtSMSData.Rows(ctr).Item("MsgData")
                    End With
                    If (ctr + 1) Mod 20 = 0 Then
                        If ctr <> dtSMSData.Rows.Count - 1 Then
                            stData.Pktcount = stData.Pktcount - 1
                            SendData2Clients(stData, MessageCodes.OpeningBalDataSummaryNewResponse, SocketID)
                            ReDim stData.stSMSData(19)
                        End If
                    End If
                Next
                ' The last packet is marked 0, as in the first opening balance handler.
                stData.Pktcount = 0
                SendData2Clients(stData, MessageCodes.OpeningBalDataSummaryNewResponse, SocketID)
            Else
                SendErrorMsg(SocketID, objResp.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Opening Balancy Summary Data Request", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams a client's combined beginning-of-day positions in 30-row packets coded
    ''' ClPosnBODCombinedResp. The business call returns an stClientDetails holding both the rows
    ''' and the ledger balance. LedgerBalance is set once, and since ReDim resets only the row
    ''' array, every packet carries it. With 65 rows three packets go out with Pktcount 2, 1, 0;
    ''' with 60 rows two go out (1, 0); with zero rows nothing is sent.
    ''' </summary>
    Public Sub ProcessCombinedClPosnBODRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Int32, ByVal Msgcd As MessageCodes)
        Dim pReq As ClientPosnRequest
        Dim ConFlag As Boolean
        Dim pResp As New FuncResponse
        Dim dtClientData As DataTable
        Dim oClientDetails As stClientDetails

        Dim NoOfPkts As Integer
        Dim respCount As Integer
        Dim RequiredPkt As stClientPositionResponse
        Try
            pReq = New ClientPosnRequest
            pReq = Bytes2Struct(Bytes2Process, pReq.GetType)

            ' The client code is passed trimmed, so padding in the request field does not reach
            ' the lookup.
            pResp = g_oBusLogic.getCombinedClPosnBOD(pReq.ClientCode.Trim)
            If pResp.bStatus = True Then

                oClientDetails = pResp.oRetObject
                ConFlag = False

                RequiredPkt = New stClientPositionResponse

                NoOfPkts = Math.Ceiling(oClientDetails.dtClientData.Rows.Count / 30)
                RequiredPkt.Pktcount = NoOfPkts
                ReDim RequiredPkt.stClientPosnRespData(29)
                RequiredPkt.LedgerBalance = oClientDetails.LedgerBal

                dtClientData = oClientDetails.dtClientData
                respCount = 0

                For i As Int32 = 0 To dtClientData.Rows.Count - 1
                    ' respCount is the next free slot. Slot 29 is the 30th and last, so this row
                    ' fills it, the full packet is sent and the counter restarts.
                    If respCount = 29 Then
                        ConFlag = False

                        NoOfPkts = NoOfPkts - 1
                        RequiredPkt.Pktcount = NoOfPkts
                        ' ConvertDtSttoStru receives the packet, the row and the target slot
                        ' index; every call in this file passes False as the last argument.
                        ConvertDtSttoStru(RequiredPkt, dtClientData.Rows(i), respCount, False)
                        SendData2Clients(RequiredPkt, MessageCodes.ClPosnBODCombinedResp, SocketID)
                        ReDim RequiredPkt.stClientPosnRespData(29)
                        respCount = 0
                    Else
                        ConFlag = True
                        ConvertDtSttoStru(RequiredPkt, dtClientData.Rows(i), respCount, False)
                        respCount = respCount + 1
                    End If
                Next
                ' ConFlag is True only when rows were added after the last full send, so a row
                ' count that is an exact multiple of 30 sends no extra empty packet.
                If ConFlag = True Then
                    NoOfPkts = NoOfPkts - 1
                    RequiredPkt.Pktcount = NoOfPkts
                    SendData2Clients(RequiredPkt, MessageCodes.ClPosnBODCombinedResp, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, pResp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' pResp starts as a fresh FuncResponse, so if the failure happens before the business
            ' call returns, the message sent is whatever Msg a new FuncResponse holds.
            SendErrorMsg(SocketID, pResp.Msg, Msgcd)

        End Try
    End Sub
    ''' <summary>
    ''' Streams scrip-wise F&amp;O quantities in 30-row packets coded ScripwiseFNOQty, filling each
    ''' slot inline instead of through ConvertDtSttoStru. The segment comes from the caller, not
    ''' from the request bytes, and overwrites the request's Segment before the query. Pktcount
    ''' counts down as in the day-end handler: 65 rows give 2, 1, 0, and an empty table sends one
    ''' empty packet with Pktcount -1.
    ''' </summary>
    Public Sub ProcessCombinedScripFNORequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Int32, ByVal pSegment As String, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim pReq As ClientPosnRequest

        Dim pResp As New FuncResponse
        Dim dtClientData As DataTable
        Dim pRequiredPkt As stClientPositionResponse
        Dim TotalNoofPkt As Integer
        Dim RecordCount As Integer
        Dim lidcount As Integer
        Try
            pReq = New ClientPosnRequest
            pReq = Bytes2Struct(Bytes2Process, pReq.GetType)
            pReq.Segment = pSegment.Trim
            pResp = g_oBusLogic.getFNOScripQty(pReq)
            If pResp.bStatus = True Then
                dtClientData = pResp.oRetObject
                pRequiredPkt = New stClientPositionResponse

                TotalNoofPkt = Math.Ceiling(dtClientData.Rows.Count / 30)
                ReDim pRequiredPkt.stClientPosnRespData(29)

                For i As Integer = 0 To dtClientData.Rows.Count - 1
                    lidcount = i Mod 30
                    ' Set again on every row, so each sent packet holds the current countdown.
                    pRequiredPkt.Pktcount = TotalNoofPkt
                    With pRequiredPkt.stClientPosnRespData(lidcount)
                        ' ToString turns a DBNull into an empty string; the other columns are
                        ' converted directly, and a DBNull there throws into the Catch.
                        .NSEScripCode = dtClientData.Rows(i).Item("ScripCodeNSE").ToString
                        .Expiry = D2N(dtClientData.Rows(i).Item("Expiry"))
                        .Exchange = dtClientData.Rows(i).Item("Inst")
                        .StrikePrice = CType(dtClientData.Rows(i).Item("StrikePrice"), Int64)
                        .SymbolSeries = dtClientData.Rows(i).Item("SymbolSeries")
                        .BOD = CType(dtClientData.Rows(i).Item("BOD"), Int64)
                        ' Prices travel as Int64 hundredths, so a rate of 123.45 becomes 12345.
                        ' CType to Int64 rounds to the nearest whole number (ties to even) instead
                        ' of truncating, so 123.456 becomes 12346.
                        .Rate = CType(CDbl(dtClientData.Rows(i).Item("Rate")) * 100, Int64)
                        .BuyQty = CType(dtClientData.Rows(i).Item("BuyQty"), Int64)
                        .BuyAvgRate = CType(CDbl(dtClientData.Rows(i).Item("BuyAvgRate")) * 100, Int64)
                        .SellQty = CType(dtClientData.Rows(i).Item("SellQty"), Int64)
                        .SellAvgRate = CType(CDbl(dtClientData.Rows(i).Item("SellAvgrate")) * 100, Int64)
                        ' LastRate is optional in the result; when the column is absent the slot
                        ' keeps its default value.
                        If Not dtClientData.Rows(i).Table.Columns.IndexOf("LastRate") = -1 Then
                            .LastRate = CType(CDbl(dtClientData.Rows(i).Item("LastRate")) * 100, Int64)
                        End If
                    End With
                    '    filled maxsms packets now send the data from here
                    If (i + 1) Mod 30 = 0 Then
                        '        send it to the client
                        If i <> dtClientData.Rows.Count - 1 Then
                            ' With 65 rows the first full packet goes out with 2 and the second
                            ' with 1.
                            TotalNoofPkt -= 1
                            pRequiredPkt.Pktcount = TotalNoofPkt
                            SendData2Clients(pRequiredPkt, MessageCodes.ScripwiseFNOQty, SocketID)
                            '            reset the struct so that it will give new values again
                            ReDim pRequiredPkt.stClientPosnRespData(29)
                        End If
                    End If
                Next
                '            after this check if there is any remaining array lets process that with that count also then

                TotalNoofPkt -= 1
                ' Always sent; with 60 rows the held-back second batch goes out here with 0.
                pRequiredPkt.Pktcount = TotalNoofPkt
                SendData2Clients(pRequiredPkt, MessageCodes.ScripwiseFNOQty, SocketID)
            Else
                SendErrorMsg(SocketID, pResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, pResp.Msg, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams cash or F&amp;O scrip quantity details in 30-row packets, using the same
    ''' slot-counter and ConFlag scheme as the combined BOD handler, so an empty result sends
    ''' nothing. Both segments use GetCashScripQtyDetail. Only for "F" are Segment and the cleaned
    ''' Series written into the request first. The reply is coded ScripwiseCASHSampleQty for "C" and
    ''' ScripwiseFNOSampleQty for "F".
    ''' </summary>
    Public Sub ProcessCombinedScripDetailsRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Int32, ByVal pSegment As String, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim pReq As ClientPosnRequest
        Dim ConFlag As Boolean
        Dim pResp As New FuncResponse
        Dim NewSeries As String = ""
        Dim dtClientData As DataTable
        Dim oClientDetails As stClientDetails

        Dim NoOfPkts As Integer
        Dim respCount As Integer
        Dim RequiredPkt As stClientPositionResponse
        Try
            pReq = New ClientPosnRequest
            pReq = Bytes2Struct(Bytes2Process, pReq.GetType)
            NewSeries = String.Empty
            ' All three tests compare the trimmed series with "", so NewSeries holds the trimmed
            ' series when it has content and is empty otherwise.
            If Not (pReq.Series.Trim = "" OrElse pReq.Series.Trim = "" OrElse pReq.Series.Trim = "") Then
                NewSeries = pReq.Series.Trim
            Else
                NewSeries = ""
            End If

            ' The "C" branch is empty, so a cash request keeps the Segment and Series it was
            ' deserialized with.
            If pSegment.Trim = "C" Then
            ElseIf pSegment.Trim = "F" Then
                pReq.Segment = pSegment.Trim
                pReq.Series = NewSeries.Trim
            End If
            pResp = g_oBusLogic.GetCashScripQtyDetail(pReq)
            If pResp.bStatus = True Then
                ' oRetObject must be an stClientDetails here; its row table is read below through
                ' dtClientData.
                oClientDetails = pResp.oRetObject
                ConFlag = False

                RequiredPkt = New stClientPositionResponse

                NoOfPkts = Math.Ceiling(oClientDetails.dtClientData.Rows.Count / 30)
                RequiredPkt.Pktcount = NoOfPkts
                ReDim RequiredPkt.stClientPosnRespData(29)

                dtClientData = oClientDetails.dtClientData
                respCount = 0

                For i As Int32 = 0 To dtClientData.Rows.Count - 1
                    If respCount = 29 Then
                        ConFlag = False

                        NoOfPkts = NoOfPkts - 1
                        RequiredPkt.Pktcount = NoOfPkts
                        ConvertDtSttoStru(RequiredPkt, dtClientData.Rows(i), respCount, False)
                        ' Packets are sent only when the trimmed pSegment is "C" or "F". For any
                        ' other value, the rows are converted but nothing is sent.
                        If pSegment.Trim = "C" Then
                            SendData2Clients(RequiredPkt, MessageCodes.ScripwiseCASHSampleQty, SocketID)
                        ElseIf pSegment.Trim = "F" Then
                            SendData2Clients(RequiredPkt, MessageCodes.ScripwiseFNOSampleQty, SocketID)
                        End If
                        ReDim RequiredPkt.stClientPosnRespData(29)
                        respCount = 0
                    Else
                        ConFlag = True
                        ConvertDtSttoStru(RequiredPkt, dtClientData.Rows(i), respCount, False)
                        respCount = respCount + 1
                    End If
                Next
                ' Same pending-batch check as in the BOD handler; on exact multiples of 30 no
                ' extra packet is sent.
                If ConFlag = True Then
                    NoOfPkts = NoOfPkts - 1
                    RequiredPkt.Pktcount = NoOfPkts
                    If pSegment.Trim = "C" Then
                        SendData2Clients(RequiredPkt, MessageCodes.ScripwiseCASHSampleQty, SocketID)
                    ElseIf pSegment.Trim = "F" Then
                        SendData2Clients(RequiredPkt, MessageCodes.ScripwiseFNOSampleQty, SocketID)
                    End If
                End If
            Else
                SendErrorMsg(SocketID, pResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, pResp.Msg, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Streams scrip analysis rows in 30-row packets coded ReportCOMBAnalysisDtls, with the same
    ''' countdown as the F&amp;O handler. The final packet is always sent and carries -1 when the
    ''' table is empty. The request goes to GetScripAnalysis unchanged, and Pktcount is written only
    ''' just before each send.
    ''' </summary>
    Public Sub ProcessScripAnalysisRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Int32, ByVal pSegment As String, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim pReq As ClientPosnRequest

        Dim pResp As New FuncResponse
        Dim dtClientData As DataTable
        Dim pRequiredPkt As stClientPositionResponse
        Dim TotalNoofPkt As Integer
        Dim RecordCount As Integer
        Dim lidcount As Integer
        Try
            pReq = New ClientPosnRequest
            pReq = Bytes2Struct(Bytes2Process, pReq.GetType)

            pResp = g_oBusLogic.GetScripAnalysis(pReq)
            If pResp.bStatus = True Then
                dtClientData = pResp.oRetObject
                pRequiredPkt = New stClientPositionResponse

                TotalNoofPkt = Math.Ceiling(dtClientData.Rows.Count / 30)
                ReDim pRequiredPkt.stClientPosnRespData(29)

                For i As Integer = 0 To dtClientData.Rows.Count - 1
                    lidcount = i Mod 30
                    With pRequiredPkt.stClientPosnRespData(lidcount)
                        .BSEScripCode = dtClientData.Rows(i).Item("ScripCodeBSE")
                        .NSEScripCode = dtClientData.Rows(i).Item("ScripCodeNSE")
                        .Series = dtClientData.Rows(i).Item("Series")
                        .SymbolSeries = dtClientData.Rows(i).Item("SymbolSeries")
                        ' Several columns go into fields with different names: "BSE" into
                        ' BranchName, "NSE" into ClientName, "ClientCode1" into MACode, and the
                        ' BSE and NSE traded quantities into BuyQty and SellQty. The receiving
                        ' side has to read the fields using this mapping.
                        .BranchName = dtClientData.Rows(i).Item("BSE")
                        .CCode = dtClientData.Rows(i).Item("ClientCode")
                        .BuyQty = dtClientData.Rows(i).Item("TradeQtyBSE")
                        .ClientName = dtClientData.Rows(i).Item("NSE")
                        .MACode = dtClientData.Rows(i).Item("ClientCode1")
                        .SellQty = dtClientData.Rows(i).Item("TradeQtyNSE")
                    End With
                    '    filled maxsms packets now send the data from here
                    If (i + 1) Mod 30 = 0 Then
                        '        send it to the client
                        If i <> dtClientData.Rows.Count - 1 Then
                            TotalNoofPkt -= 1
                            ' Lowered before the send, so 65 rows give 2 and then 1 for the two
                            ' full packets.
                            pRequiredPkt.Pktcount = TotalNoofPkt
                            SendData2Clients(pRequiredPkt, MessageCodes.ReportCOMBAnalysisDtls, SocketID)
                            '            reset the struct so that it will give new values again
                            ReDim pRequiredPkt.stClientPosnRespData(29)
                        End If
                    End If
                Next
                '            after this check if there is any remaining array lets process that with that count also then

                TotalNoofPkt -= 1
                pRequiredPkt.Pktcount = TotalNoofPkt
                ' Closes the sequence with the partial or held-back last batch; with 60 rows it
                ' carries 0.
                SendData2Clients(pRequiredPkt, MessageCodes.ReportCOMBAnalysisDtls, SocketID)
            Else
                SendErrorMsg(SocketID, pResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, pResp.Msg, MsgCd)
        End Try
    End Sub
End Module
