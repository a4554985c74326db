' Answers client requests for currency SPAN data, SPAN file names, currency margin reports and
' combined client positions by turning a business-logic DataTable into fixed-size response
' structures sent back on the requesting socket. Each handler that takes bytes first decodes them
' into a ClientPosnRequest and then calls the shared g_oBusLogic object. A failed FuncResponse has
' its Msg forwarded through SendErrorMsg with the caller's message code. Row replies are cut into
' packets of 200 rows (150 for client positions) whose PktCount counts down, so the last packet
' carries 0. Every handler catches exceptions, logs them with ErrorLog and answers with an error
' message instead of data.
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlCurrCalculation
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlStructure
Imports ClientServer.mdlCommon


Partial Module mdlReq_Currency

#Region "Currency Latest Span Request Display"
    ''' <summary>
    ''' Streams the BSE currency latest-SPAN rows to one client as one or more CurrBSELatestSpan
    ''' packets, each holding up to 200 rows, and always ends with a packet whose PktCount is 0.
    ''' </summary>
    Public Sub ProcessBSECurrencyLatestSpanRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim oClientLatestSpanRequest As New ClientPosnRequest
            Dim oFuncResponse As FuncResponse
            Dim i As Integer
            ' The raw request bytes are mapped onto the ClientPosnRequest layout, so the sender
            ' must use that same structure layout.
            oClientLatestSpanRequest = Bytes2Struct(Bytes2Process, oClientLatestSpanRequest.GetType)
            oFuncResponse = g_oBusLogic.GetBSECurrencyLatestSpan(oClientLatestSpanRequest)
            If oFuncResponse.bStatus = True Then
                Dim dtLatestSPANData As New DataTable
                dtLatestSPANData = oFuncResponse.oRetObject
                Dim stLatestSPANRes As New stNSECurrencyLatestSPANResponse
                stLatestSPANRes.stCurrnseSPANdata = New stNSECurrencyLatestSPANData(199) {}
                ' Starts as the number of packets needed. For example, 450 rows give Ceiling(2.25)
                ' = 3, and 400 rows give 2.
                stLatestSPANRes.PktCount = CInt(Math.Ceiling(dtLatestSPANData.Rows.Count / 200))
                For i = 0 To dtLatestSPANData.Rows.Count - 1
                    ' Row i lands in slot i Mod 200 of the current packet, so rows 0, 200 and 400
                    ' all use slot 0 of their own packets.
                    Dim RowNo As Integer = i Mod 200
                    With stLatestSPANRes.stCurrnseSPANdata(RowNo)
                        .ScripName = dtLatestSPANData.Rows(i)("ScripName").ToString()
                        ' Expiry is copied as stored, with 0 for DBNull, and is the only numeric
                        ' field here that is not multiplied by 100.
                        .Expiry = IIf(IsDBNull(dtLatestSPANData.Rows(i)("Expiry")), 0, dtLatestSPANData.Rows(i)("Expiry"))
                        ' Each numeric column falls back to 0 when DBNull and is multiplied by 100
                        ' before it goes into the packet. For example, 12.5 is sent as 1250. A
                        ' missing column name raises an exception, which the Catch turns into an
                        ' error reply.
                        .LotSize = IIf(IsDBNull(dtLatestSPANData.Rows(i)("LotSize")), 0, dtLatestSPANData.Rows(i)("LotSize")) * 100
                        .SPANMgnPerc = IIf(IsDBNull(dtLatestSPANData.Rows(i)("SPANMgnPerc")), 0, dtLatestSPANData.Rows(i)("SPANMgnPerc")) * 100
                        .SpanMgnByLot = IIf(IsDBNull(dtLatestSPANData.Rows(i)("SPANMgnByLot")), 0, dtLatestSPANData.Rows(i)("SPANMgnByLot")) * 100
                        .SPANMgnByShare = IIf(IsDBNull(dtLatestSPANData.Rows(i)("SPANMgnByShare")), 0, dtLatestSPANData.Rows(i)("SPANMgnByShare")) * 100
                        .MarketMovement = IIf(IsDBNull(dtLatestSPANData.Rows(i)("MarketMovement")), 0, dtLatestSPANData.Rows(i)("MarketMovement")) * 100
                        ' MktRate is the only optional column here. When the table lacks it, the
                        ' slot keeps its default value instead of throwing.
                        If dtLatestSPANData.Columns.IndexOf("MktRate") <> -1 Then
                            .MktRate = IIf(IsDBNull(dtLatestSPANData.Rows(i)("MktRate")), 0, dtLatestSPANData.Rows(i)("MktRate")) * 100
                        End If
                        .TotalMgnBYLot = IIf(IsDBNull(dtLatestSPANData.Rows(i)("TotalMgnBYLot")), 0, dtLatestSPANData.Rows(i)("TotalMgnBYLot")) * 100
                        .TotalMgnByShare = IIf(IsDBNull(dtLatestSPANData.Rows(i)("TotalMgnByShare")), 0, dtLatestSPANData.Rows(i)("TotalMgnByShare")) * 100
                        .TotalMgnPerc = IIf(IsDBNull(dtLatestSPANData.Rows(i)("TotalMgnPerc")), 0, dtLatestSPANData.Rows(i)("TotalMgnPerc")) * 100
                        .ExpMgnPerc = IIf(IsDBNull(dtLatestSPANData.Rows(i)("ExpMgnPerc")), 0, dtLatestSPANData.Rows(i)("ExpMgnPerc")) * 100
                        .ExpMgnByShare = IIf(IsDBNull(dtLatestSPANData.Rows(i)("ExpMgnByShare")), 0, dtLatestSPANData.Rows(i)("ExpMgnByShare")) * 100
                        .ExpMgnByLot = IIf(IsDBNull(dtLatestSPANData.Rows(i)("ExpMgnByLot")), 0, dtLatestSPANData.Rows(i)("ExpMgnByLot")) * 100
                    End With
                    ' A full packet is sent after every 200th row, unless that row is the last
                    ' one, which the final send after the loop covers. For 450 rows, sends happen
                    ' at i = 199 with PktCount 2 and at i = 399 with PktCount 1, and the last 50
                    ' rows go out with PktCount 0.
                    If (i + 1) Mod 200 = 0 Then
                        If Not i = dtLatestSPANData.Rows.Count - 1 Then
                            stLatestSPANRes.PktCount = stLatestSPANRes.PktCount - 1
                            SendData2Clients(stLatestSPANRes, MessageCodes.CurrBSELatestSpan, SocketID)
                            ' A fresh array is needed after each send so that a short final packet
                            ' does not carry rows left over from the previous packet in its unused
                            ' slots.
                            stLatestSPANRes.stCurrnseSPANdata = New stNSECurrencyLatestSPANData(199) {}
                        End If
                    End If
                Next
                ' PktCount 0 marks the final packet. With no rows at all, this still sends one
                ' packet with an empty array and PktCount 0.
                stLatestSPANRes.PktCount = 0
                SendData2Clients(stLatestSPANRes, MessageCodes.CurrBSELatestSpan, SocketID)
            Else
                ' The business layer's own message goes back under the caller's message code
                ' rather than the reply code.
                SendErrorMsg(SocketID, oFuncResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ' Any failure, including a missing column or a bad cast from the table, ends up here.
            ' Packets already sent are not recalled.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Latest NSE-SX SPAN Request", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Same 200-row packing, scaling by 100 and countdown as the BSE handler, but it uses MCX data
    ''' from GetMCXCURRENCYLATESTSPAN and replies with CurrMCXLatestSpan.
    ''' </summary>
    Public Sub ProcessMCXCurrencyLatestSpanRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim oClientLatestSpanRequest As New ClientPosnRequest
            Dim oFuncResponse As FuncResponse
            Dim i As Integer
            oClientLatestSpanRequest = Bytes2Struct(Bytes2Process, oClientLatestSpanRequest.GetType)
            oFuncResponse = g_oBusLogic.GetMCXCURRENCYLATESTSPAN(oClientLatestSpanRequest)
            If oFuncResponse.bStatus = True Then
                Dim dtLatestSPANData As New DataTable
                dtLatestSPANData = oFuncResponse.oRetObject
                Dim stLatestSPANRes As New stNSECurrencyLatestSPANResponse
                stLatestSPANRes.stCurrnseSPANdata = New stNSECurrencyLatestSPANData(199) {}
                ' For example, 200 rows give PktCount 1. Row 199 is the last row, so no send
                ' happens inside the loop, and the single packet leaves after the loop with
                ' PktCount 0.
                stLatestSPANRes.PktCount = CInt(Math.Ceiling(dtLatestSPANData.Rows.Count / 200))
                For i = 0 To dtLatestSPANData.Rows.Count - 1
                    Dim RowNo As Integer = i Mod 200
                    ' The slot index restarts at 0 every 200 rows, matching the 200-element array
                    ' allocated for each packet.
                    With stLatestSPANRes.stCurrnseSPANdata(RowNo)
                        .ScripName = dtLatestSPANData.Rows(i)("ScripName").ToString()
                        .Expiry = IIf(IsDBNull(dtLatestSPANData.Rows(i)("Expiry")), 0, dtLatestSPANData.Rows(i)("Expiry"))
                        .LotSize = IIf(IsDBNull(dtLatestSPANData.Rows(i)("LotSize")), 0, dtLatestSPANData.Rows(i)("LotSize")) * 100
                        .SPANMgnPerc = IIf(IsDBNull(dtLatestSPANData.Rows(i)("SPANMgnPerc")), 0, dtLatestSPANData.Rows(i)("SPANMgnPerc")) * 100
                        .SpanMgnByLot = IIf(IsDBNull(dtLatestSPANData.Rows(i)("SPANMgnByLot")), 0, dtLatestSPANData.Rows(i)("SPANMgnByLot")) * 100
                        .SPANMgnByShare = IIf(IsDBNull(dtLatestSPANData.Rows(i)("SPANMgnByShare")), 0, dtLatestSPANData.Rows(i)("SPANMgnByShare")) * 100
                        .MarketMovement = IIf(IsDBNull(dtLatestSPANData.Rows(i)("MarketMovement")), 0, dtLatestSPANData.Rows(i)("MarketMovement")) * 100
                        ' An absent MktRate column leaves the field at its default instead of
                        ' raising an error.
                        If dtLatestSPANData.Columns.IndexOf("MktRate") <> -1 Then
                            .MktRate = IIf(IsDBNull(dtLatestSPANData.Rows(i)("MktRate")), 0, dtLatestSPANData.Rows(i)("MktRate")) * 100
                        End If
                        .TotalMgnBYLot = IIf(IsDBNull(dtLatestSPANData.Rows(i)("TotalMgnBYLot")), 0, dtLatestSPANData.Rows(i)("TotalMgnBYLot")) * 100
                        .TotalMgnByShare = IIf(IsDBNull(dtLatestSPANData.Rows(i)("TotalMgnByShare")), 0, dtLatestSPANData.Rows(i)("TotalMgnByShare")) * 100
                        .TotalMgnPerc = IIf(IsDBNull(dtLatestSPANData.Rows(i)("TotalMgnPerc")), 0, dtLatestSPANData.Rows(i)("TotalMgnPerc")) * 100
                        .ExpMgnPerc = IIf(IsDBNull(dtLatestSPANData.Rows(i)("ExpMgnPerc")), 0, dtLatestSPANData.Rows(i)("ExpMgnPerc")) * 100
                        .ExpMgnByShare = IIf(IsDBNull(dtLatestSPANData.Rows(i)("ExpMgnByShare")), 0, dtLatestSPANData.Rows(i)("ExpMgnByShare")) * 100
                        .ExpMgnByLot = IIf(IsDBNull(dtLatestSPANData.Rows(i)("ExpMgnByLot")), 0, dtLatestSPANData.Rows(i)("ExpMgnByLot")) * 100
                    End With
                    ' The in-loop send is skipped on the last row so that the final packet is
                    ' always the one sent below with PktCount 0.
                    If (i + 1) Mod 200 = 0 Then
                        If Not i = dtLatestSPANData.Rows.Count - 1 Then
                            stLatestSPANRes.PktCount = stLatestSPANRes.PktCount - 1
                            SendData2Clients(stLatestSPANRes, MessageCodes.CurrMCXLatestSpan, SocketID)
                            stLatestSPANRes.stCurrnseSPANdata = New stNSECurrencyLatestSPANData(199) {}
                        End If
                    End If
                Next
                ' This send always happens, even for an empty table, so the client always receives
                ' an ending packet.
                stLatestSPANRes.PktCount = 0
                SendData2Clients(stLatestSPANRes, MessageCodes.CurrMCXLatestSpan, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Latest MCX-SX SPAN Request", Msgcd)
        End Try
    End Sub
#End Region

#Region "Currency Latest Span Request Upload"
    ''' <summary>
    ''' Sends the client a single FillNSECurrLatestSpan packet with a file name and its DataDt value
    ''' taken from the NSE currency SPAN file table.
    ''' </summary>
    Public Sub ProcessNSECurrencyLatestSpanFileDisplay(ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        ' Declared before the Try so the Catch block can still read its Msg. If the business call
        ' itself threw, this is still the initial New object.
        Dim oFuncResponse As New FuncResponse
        Try
            oFuncResponse = g_oBusLogic.GetNSECURRSPANFileName()
            If oFuncResponse.bStatus = True Then
                Dim dtLatestSpanFileName As New DataTable
                dtLatestSpanFileName = oFuncResponse.oRetObject
                Dim stUpload As New stUploadFileDetails
                Dim i As Integer
                ' Each row overwrites the same structure, so only the last row's FName and DataDt
                ' are sent. With no rows, the structure goes out with default values.
                For i = 0 To dtLatestSpanFileName.Rows.Count - 1
                    stUpload.FileName = dtLatestSpanFileName.Rows(i)("FName").ToString()
                    ' DataDt is converted through D2N before it is stored in the Expiry field.
                    stUpload.Expiry = D2N(dtLatestSpanFileName.Rows(i)("DataDt"))
                Next
                ' SendComplete is always 0 here, and exactly one packet is sent whatever the row
                ' count.
                stUpload.SendComplete = 0
                SendData2Clients(stUpload, MessageCodes.FillNSECurrLatestSpan, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' The error text comes from oFuncResponse, not from the exception, so it is whatever
            ' Msg the last assigned response holds.
            SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Same single-packet behavior as the NSE version, reading GetBSECURRSPANFileName and replying
    ''' with FillBSECurrLatestSpan.
    ''' </summary>
    Public Sub ProcessBSECurrencyLatestSpanFileDisplay(ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim oFuncResponse As New FuncResponse
        Try
            oFuncResponse = g_oBusLogic.GetBSECURRSPANFileName()
            If oFuncResponse.bStatus = True Then
                Dim dtLatestSpanFileName As New DataTable
                dtLatestSpanFileName = oFuncResponse.oRetObject
                Dim stUpload As New stUploadFileDetails
                Dim i As Integer
                ' As in the NSE version, the last row wins because every iteration overwrites
                ' FileName and Expiry.
                For i = 0 To dtLatestSpanFileName.Rows.Count - 1
                    stUpload.FileName = dtLatestSpanFileName.Rows(i)("FName").ToString()
                    stUpload.Expiry = D2N(dtLatestSpanFileName.Rows(i)("DataDt"))
                Next
                stUpload.SendComplete = 0
                SendData2Clients(stUpload, MessageCodes.FillBSECurrLatestSpan, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Same single-packet behavior as the NSE version, reading GetMCXCURRSPANFileName and replying
    ''' with FillMCXCurrLatestSpan.
    ''' </summary>
    Public Sub ProcessMCXCurrencySPANFileDisplay(ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim oFuncResponse As New FuncResponse
        Try
            oFuncResponse = g_oBusLogic.GetMCXCURRSPANFileName()
            If oFuncResponse.bStatus = True Then
                Dim dtLatestSpanFileName As New DataTable
                dtLatestSpanFileName = oFuncResponse.oRetObject
                Dim stUpload As New stUploadFileDetails
                Dim i As Integer
                ' Only the final row's values survive the loop and reach the client.
                For i = 0 To dtLatestSpanFileName.Rows.Count - 1
                    stUpload.FileName = dtLatestSpanFileName.Rows(i)("FName").ToString()
                    stUpload.Expiry = D2N(dtLatestSpanFileName.Rows(i)("DataDt"))
                Next
                stUpload.SendComplete = 0
                SendData2Clients(stUpload, MessageCodes.FillMCXCurrLatestSpan, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
        End Try
    End Sub
#End Region

#Region "Margin Report Currency"
    ''' <summary>
    ''' Streams the currency margin report for the request's filters as CONCurrencyMarginReport
    ''' packets of up to 200 clients, using the same countdown as the SPAN handlers and ending with
    ''' PktCount 0.
    ''' </summary>
    Public Sub ProcessCONCurrencyMarginReportRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim oClientPosnRequest As New ClientPosnRequest
            Dim oFuncResponse As FuncResponse
            Dim i As Integer
            ' The request is decoded with the same ClientPosnRequest layout that the position
            ' requests use.
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)
            oFuncResponse = g_oBusLogic.GetCONCurrencyMarginReportData(oClientPosnRequest)
            If oFuncResponse.bStatus = True Then
                Dim dtMarginReportData As New DataTable
                dtMarginReportData = oFuncResponse.oRetObject
                Dim stMarginReportRes As New stCurrencyMarginReportResponse
                stMarginReportRes.stCurrencyMarginReport = New stCurrencyMarginReportData(199) {}
                ' For example, 201 rows give PktCount 2. Row 199 is sent with PktCount 1, and row
                ' 200 goes alone with PktCount 0 after the loop.
                stMarginReportRes.PktCount = CInt(Math.Ceiling(dtMarginReportData.Rows.Count / 200))
                For i = 0 To dtMarginReportData.Rows.Count - 1
                    Dim RowNo As Integer = i Mod 200
                    With stMarginReportRes.stCurrencyMarginReport(RowNo)
                        ' BranchID, ClientCode and ClientName are assigned directly, with none of
                        ' the DBNull fallback that the numeric fields get.
                        .BranchID = dtMarginReportData.Rows(i)("BranchID")
                        .ClientCode = dtMarginReportData.Rows(i)("ClientCode")
                        .ClientName = dtMarginReportData.Rows(i)("ClientName")
                        ' Money and percentage columns become 0 when DBNull and are multiplied by
                        ' 100. For example, a ledger balance of -1500.75 is sent as -150075.
                        .LedBal = IIf(IsDBNull(dtMarginReportData.Rows(i)("LedBal")), 0, dtMarginReportData.Rows(i)("LedBal")) * 100
                        .UpdatedLedBal = IIf(IsDBNull(dtMarginReportData.Rows(i)("UpdatedLedBal")), 0, dtMarginReportData.Rows(i)("UpdatedLedBal")) * 100
                        .UnClearChq = IIf(IsDBNull(dtMarginReportData.Rows(i)("UnClearChq")), 0, dtMarginReportData.Rows(i)("UnClearChq")) * 100
                        ' Collateral and CollateralAHC are optional columns. When they are absent,
                        ' the fields keep their defaults.
                        If dtMarginReportData.Columns.IndexOf("Collateral") <> -1 Then
                            .Collateral = IIf(IsDBNull(dtMarginReportData.Rows(i)("Collateral")), 0, dtMarginReportData.Rows(i)("Collateral")) * 100
                        End If
                        If dtMarginReportData.Columns.IndexOf("CollateralAHC") <> -1 Then
                            .CollateralAHC = IIf(IsDBNull(dtMarginReportData.Rows(i)("CollateralAHC")), 0, dtMarginReportData.Rows(i)("CollateralAHC")) * 100
                        End If
                        .SPANMgn = IIf(IsDBNull(dtMarginReportData.Rows(i)("SPANMgn")), 0, dtMarginReportData.Rows(i)("SPANMgn")) * 100
                        .ExpMgn = IIf(IsDBNull(dtMarginReportData.Rows(i)("ExpMgn")), 0, dtMarginReportData.Rows(i)("ExpMgn")) * 100
                        .TotalMgn = IIf(IsDBNull(dtMarginReportData.Rows(i)("TotalMgn")), 0, dtMarginReportData.Rows(i)("TotalMgn")) * 100
                        .MgnShortFall = IIf(IsDBNull(dtMarginReportData.Rows(i)("MgnShortFall")), 0, dtMarginReportData.Rows(i)("MgnShortFall")) * 100
                        .MgnPerc = IIf(IsDBNull(dtMarginReportData.Rows(i)("MgnPerc")), 0, dtMarginReportData.Rows(i)("MgnPerc")) * 100
                        .M2M = IIf(IsDBNull(dtMarginReportData.Rows(i)("M2M")), 0, dtMarginReportData.Rows(i)("M2M")) * 100
                        .M2MPerc = IIf(IsDBNull(dtMarginReportData.Rows(i)("M2MPerc")), 0, dtMarginReportData.Rows(i)("M2MPerc")) * 100
                    End With
                    ' Mid-stream packets are sent only after a 200th row that is not the last row,
                    ' each with PktCount lowered by one first.
                    If (i + 1) Mod 200 = 0 Then
                        If Not i = dtMarginReportData.Rows.Count - 1 Then
                            stMarginReportRes.PktCount = stMarginReportRes.PktCount - 1
                            SendData2Clients(stMarginReportRes, MessageCodes.CONCurrencyMarginReport, SocketID)
                            ' Reallocating the array clears the previous packet's rows before the
                            ' next 200 are filled.
                            stMarginReportRes.stCurrencyMarginReport = New stCurrencyMarginReportData(199) {}
                        End If
                    End If
                Next
                ' The closing packet is always sent with PktCount 0, including for an empty
                ' report.
                stMarginReportRes.PktCount = 0
                SendData2Clients(stMarginReportRes, MessageCodes.CONCurrencyMarginReport, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Currency Margin Report Request", MsgCd)
        End Try
    End Sub
#End Region

#Region "Combined Currency Client Position With BOD Request"
    'Combined
    Public Sub ProcessCurrCombinedClPositionRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        ' Sends the combined currency positions of one client in packets of 150 rows under
        ' CurrClientPositionWithBOD, with every packet carrying the same LedgerBalance.
        Try
            Dim oClientPosnRequest As New ClientPosnRequest
            Dim oFuncResponse As New FuncResponse
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType)
            oFuncResponse = g_oBusLogic.GetCurrCombinedClPositionData(oClientPosnRequest)
            ' The request is recorded in the grid before the business result is checked, so failed
            ' requests are listed too.
            UpdateGrid(SocketID, "Combined Currency Client Position BOD Request For " + oClientPosnRequest.ClientCode.Trim(), "", "", "")
            If oFuncResponse.bStatus Then
                Dim oClientDetails As stClientDetails = oFuncResponse.oRetObject
                Dim PendingData As Boolean = False
                Dim stClPosnData As New stCurrencyClientPositionResponse
                Dim pktCount As Integer = CInt(Math.Ceiling(oClientDetails.dtClientData.Rows.Count / 150)) ' Donot change the value 150 . this is defined all the size od structeru
                stClPosnData.Pktcount = pktCount
                stClPosnData.stCurrClPosnData = New stCurrencyClientPosnData(149) {}
                ' LedgerBalance is set once, and because the structure is reused it travels in
                ' every packet.
                stClPosnData.LedgerBalance = oClientDetails.LedgerBal
                Dim dtData As DataTable = oClientDetails.dtClientData
                ' k is the next free slot in the current 150-row array, running from 0 to 149.
                Dim k As Integer = 0
                For i As Integer = 0 To dtData.Rows.Count - 1
                    ' Slot 149 is the last one, so the row that fills it triggers the send. For
                    ' 300 rows, rows 149 and 299 trigger sends with Pktcount 1 and then 0, and
                    ' nothing remains pending.
                    If k = 149 Then
                        ' The packet is sent immediately, so nothing is left waiting unless later
                        ' rows arrive.
                        PendingData = False
                        pktCount -= 1
                        stClPosnData.Pktcount = pktCount
                        ' The row is written into slot 149 before sending, so every full packet
                        ' holds exactly 150 rows.
                        ConvertDtSttoStructNSECurr(stClPosnData, dtData.Rows(i), k, False)
                        SendData2Clients(stClPosnData, MessageCodes.CurrClientPositionWithBOD, SocketID)
                        stClPosnData.stCurrClPosnData = New stCurrencyClientPosnData(149) {}
                        k = 0
                    Else
                        PendingData = True
                        ' The current row is converted into slot k of the packet being built.
                        ConvertDtSttoStructNSECurr(stClPosnData, dtData.Rows(i), k, False)
                        k += 1
                    End If
                Next
                ' Covers a partial last packet. For 160 rows, row 149 is sent with Pktcount 1, and
                ' rows 150 to 159 go here with Pktcount 0. With no rows, PendingData stays False
                ' and nothing is sent at all.
                If PendingData Then
                    pktCount -= 1
                    stClPosnData.Pktcount = pktCount
                    SendData2Clients(stClPosnData, MessageCodes.CurrClientPositionWithBOD, SocketID)
                End If
            Else
                ' A failed business call sends only the error message, and no position packet is
                ' sent.
                SendErrorMsg(SocketID, oFuncResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Combined Currency Client Position With BOD Request", Msgcd)
        End Try
    End Sub
#End Region

End Module
