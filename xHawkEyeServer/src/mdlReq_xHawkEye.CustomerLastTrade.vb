' Request handlers that each decode a ClientPosnRequest from the received bytes, ask g_oBusLogic
' for the matching data and reply on the same SocketID through mdlServer. Results go back in one
' of three ways. The param and ledger-balance-date handlers compress the DataTable and stream it
' as numbered FileData chunks. The last-trade and client-summary handlers copy rows into
' fixed-size struct arrays and send them in packets whose PktCount counts down to a final packet
' marked 0. The PMLA handler passes its table to SendDt2Client. Every handler catches and logs
' exceptions, but only the client summary handler also sends an error reply when one occurs.
Imports ClassLibrary.mdlStructure
Imports ClassLibrary.mdlCommon
Imports xHawkEyeStructures.mdlStructures
Imports ClientServer.mdlCommon
Imports System.Reflection
Imports ClientServer.mdlCustom
Imports xHawkEyeDataLayer
Imports xHawkEyeStructures.mdlStructures.clsBusinessDataDictionary

Partial Module mdlReq_xHawkEye

    ''' <summary>
    ''' Streams the parameter table to the client as compressed FileData chunks under
    ''' _ParmiterRequestResponse.
    ''' </summary>
    Public Sub ProcessParamRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim SearchCriteria As New ClientPosnRequest
            Dim oClsFileIO As New ClassLibrary.clsFileIO
            ' Bytes2Struct rebuilds the request struct from the raw packet, using the struct's
            ' runtime type as the layout.
            SearchCriteria = Bytes2Struct(Bytes2Process, SearchCriteria.GetType)
            Dim dt As New DataTable
            dt = g_oBusLogic.GetParamRequest(SearchCriteria)

            Dim mybytes As Byte()
            ' An empty table sends nothing at all, not even a "No Data" error, so the client gets
            ' no reply in that case.
            If dt.Rows.Count >= 1 Then
                mybytes = oClsFileIO.CompressDataTable(dt)
                Dim tots As Long = mybytes.Length
                ' Declaring the upper bound tots \ 9999 gives tots \ 9999 + 1 slots, which is
                ' never fewer than the number of 10000-byte chunks; 25000 bytes gives 3 slots for
                ' chunks of 10000, 10000 and 5000.
                Dim oManyFiles(tots \ 9999) As FileData
                Dim seq As Int32 = 0
                Dim PmtReadsofar As Long = 0
                Dim myfile As Byte() = mybytes
                Do While PmtReadsofar < tots
                    ' bytes(9999) has 10000 elements, so each chunk carries at most 10000 bytes; a
                    ' new buffer per pass keeps each sent chunk's content separate.
                    Dim bytes(9999) As Byte
                    ' Copies from the start of the remaining data, so on the last chunk the bytes
                    ' past the copied count stay zero and only NoOfBytes tells the client how many
                    ' are real.
                    Array.Copy(mybytes, bytes, Math.Min(bytes.Length, mybytes.Length))
                    oManyFiles(seq).NoOfBytes = Math.Min(bytes.Length, mybytes.Length)
                    PmtReadsofar += oManyFiles(seq).NoOfBytes
                    oManyFiles(seq).SeqNo = seq
                    oManyFiles(seq).FileSize = tots
                    oManyFiles(seq).FileName = "MyDt1"
                    oManyFiles(seq).FileContent = bytes
                    ' True only on the chunk whose byte count brings the running total up to the
                    ' compressed size, which marks the final piece.
                    oManyFiles(seq).DownloadComplete = PmtReadsofar = tots
                    ' The loop relies on ChopOff leaving the unsent remainder at the front of
                    ' mybytes for the next copy; the last, shorter chunk needs no trimming.
                    If mybytes.Length > bytes.Length Then
                        mybytes = ChopOff(mybytes, bytes.Length)
                    End If
                    ' Each chunk is sent as soon as it is filled, in SeqNo order starting at 0.
                    mdlServer.SendData2Clients(oManyFiles(seq), xHawkEyeStructures.mdlStructures.MessageCodes._ParmiterRequestResponse, SocketID)
                    seq = seq + 1
                Loop
            Else
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same chunked, compressed transfer as ProcessParamRequest, but for the ledger balance date
    ''' table and under _ledgerBaldateCrypts.
    ''' </summary>
    Public Sub ProcessLedgerBalDate(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim SearchCriteria As New ClientPosnRequest
            Dim oClsFileIO As New ClassLibrary.clsFileIO
            SearchCriteria = Bytes2Struct(Bytes2Process, SearchCriteria.GetType)
            Dim dt As New DataTable
            dt = g_oBusLogic.GetLedgerBalDate(SearchCriteria)
            If dt.Rows.Count >= 1 Then
                Dim mybytes As Byte()
                mybytes = oClsFileIO.CompressDataTable(dt)
                Dim tots As Long = mybytes.Length
                Dim oManyFiles(tots \ 9999) As FileData
                Dim seq As Int32 = 0
                Dim PmtReadsofar As Long = 0
                Dim myfile As Byte() = mybytes
                Do While PmtReadsofar < tots
                    Dim bytes(9999) As Byte
                    Array.Copy(mybytes, bytes, Math.Min(bytes.Length, mybytes.Length))
                    oManyFiles(seq).NoOfBytes = Math.Min(bytes.Length, mybytes.Length)
                    PmtReadsofar += oManyFiles(seq).NoOfBytes
                    oManyFiles(seq).SeqNo = seq
                    oManyFiles(seq).FileSize = tots
                    oManyFiles(seq).FileName = "MyDt1"
                    oManyFiles(seq).FileContent = bytes
                    oManyFiles(seq).DownloadComplete = PmtReadsofar = tots
                    If mybytes.Length > bytes.Length Then
                        mybytes = ChopOff(mybytes, bytes.Length)
                    End If
                    mdlServer.SendData2Clients(oManyFiles(seq), xHawkEyeStructures.mdlStructures.MessageCodes._ledgerBaldateCrypts, SocketID)
                    seq = seq + 1
                Loop
            Else
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends customer last-trade dates in packets of 200 rows under _CustomerLastTrade, or a "No
    ''' Data" error when the business call fails.
    ''' </summary>
    Public Sub ProcessCustomerLastTradeRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim oSearchCriteria As New ClientPosnRequest
            oSearchCriteria = Bytes2Struct(Bytes2Process, oSearchCriteria.GetType)
            Dim oResponse As FuncResponse
            oResponse = g_oBusLogic.getCustomerLastTrade(oSearchCriteria)
            Dim oResponseDt As DataTable
            If oResponse.bStatus = True Then
                oResponseDt = New DataTable
                oResponseDt = CType(oResponse.oRetObject, DataTable)
                Dim dtClSummary As New stCustomerLastTrade

                ' The packet array always has 200 slots; slots past the rows filled in keep
                ' default values.
                dtClSummary.stCustomerLastTradeData = New stCustomerLastTradeData(199) {}

                ' Starts at the total packet count. 450 rows give 3, and the packets go out with
                ' 2, 1 and finally 0, so PktCount tells the client how many packets still follow.
                dtClSummary.PktCount = CInt(Math.Ceiling(oResponseDt.Rows.Count / 200))
                Dim iStartRow As Integer
                Dim iLastRow As Integer
                iStartRow = 0
                iLastRow = oResponseDt.Rows.Count - 1
                Dim iRemIntValue As Integer
                For i As Integer = iStartRow To iLastRow
                    iRemIntValue = i Mod 200
                    ' Row i goes to slot i Mod 200, so row 205 lands in slot 5 of the second
                    ' packet. The table's column names differ from the struct fields they fill.
                    With dtClSummary.stCustomerLastTradeData(iRemIntValue)
                        .ClientCode = (oResponseDt.Rows(i)("Clientcode"))
                        .NCashDT = (oResponseDt.Rows(i)("NCashDT"))
                        .BcashDT = (oResponseDt.Rows(i)("BcashDT"))
                        .NFODT = (oResponseDt.Rows(i)("NFnoDt"))
                        .MCXDT = (oResponseDt.Rows(i)("MComDt"))
                        .NCDEXDT = (oResponseDt.Rows(i)("NComDt"))
                        .NSECUR = (oResponseDt.Rows(i)("NCurDt"))
                        .BSECUR = (oResponseDt.Rows(i)("MCurDt"))
                        .BSEFNO = (oResponseDt.Rows(i)("BFNODt"))
                    End With
                    ' A full packet is sent inside the loop only when more rows follow; when the
                    ' row count is an exact multiple of 200, the last full packet is left to the
                    ' send after the loop.
                    If ((i + 1) Mod 200) = 0 Then
                        If i <> oResponseDt.Rows.Count - 1 Then
                            dtClSummary.PktCount -= 1
                            mdlServer.SendData2Clients(dtClSummary, xHawkEyeStructures.mdlStructures.MessageCodes._CustomerLastTrade, SocketID)
                            ' ReDim without Preserve gives a fresh array, so a short final packet
                            ' does not carry rows from the previous packet.
                            ReDim dtClSummary.stCustomerLastTradeData(199)
                        End If
                    End If
                Next i
                ' The closing packet always goes out with PktCount 0, even when bStatus is true
                ' and there are no rows, in which case it holds only empty slots.
                dtClSummary.PktCount = 0
                mdlServer.SendData2Clients(dtClSummary, MessageCodes._CustomerLastTrade, SocketID)
            Else
                ' The error is sent under the request's own message code, not the reply code.
                mdlServer.SendErrorMsg(SocketID, "No Data", Msgcd)
            End If
        Catch ex As Exception
            ' The exception is only logged, so the client receives no reply.
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the PMLA report table through SendDt2Client under _PMLAData, or "No Data" when the
    ''' table is empty.
    ''' </summary>
    Public Sub ProcessPMLAReport(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim SearchCriteria As New ClientPosnRequest
            Dim oClsFileIO As New ClassLibrary.clsFileIO
            SearchCriteria = Bytes2Struct(Bytes2Process, SearchCriteria.GetType)
            Dim dt As New DataTable
            dt = g_oBusLogic.GetPMLAReport(SearchCriteria)
            If dt.Rows.Count >= 1 Then
                SendDt2Client(SocketID, dt, MessageCodes._PMLAData)
            Else
                mdlServer.SendErrorMsg(SocketID, "No Data", Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same 200-row packet and PktCount countdown as ProcessCustomerLastTradeRequest, but
    ''' fills the segment, last trade, days-since and colour fields and replies under
    ''' _CustomerLastTradeAnalysis.
    ''' </summary>
    Public Sub ProcessCustomerLastTradeAnalysis(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim oSearchCriteria As New ClientPosnRequest
            oSearchCriteria = Bytes2Struct(Bytes2Process, oSearchCriteria.GetType)
            Dim oResponse As FuncResponse
            oResponse = g_oBusLogic.getCustomerLastTradeAnalysis(oSearchCriteria)
            Dim oResponseDt As DataTable
            If oResponse.bStatus = True Then
                oResponseDt = New DataTable
                oResponseDt = CType(oResponse.oRetObject, DataTable)
                Dim dtClSummary As New stCustomerLastTrade

                dtClSummary.stCustomerLastTradeData = New stCustomerLastTradeData(199) {}

                dtClSummary.PktCount = CInt(Math.Ceiling(oResponseDt.Rows.Count / 200))
                Dim iStartRow As Integer
                Dim iLastRow As Integer
                iStartRow = 0
                iLastRow = oResponseDt.Rows.Count - 1
                Dim iRemIntValue As Integer
                For i As Integer = iStartRow To iLastRow
                    iRemIntValue = i Mod 200
                    With dtClSummary.stCustomerLastTradeData(iRemIntValue)
                        .ClientCode = (oResponseDt.Rows(i)("Clientcode"))
                        .Segment = (oResponseDt.Rows(i)("Segment"))
                        .LastTrade = (oResponseDt.Rows(i)("LastTrade"))
                        .DaysSinceLastTrade = (oResponseDt.Rows(i)("DaysSinceLastTrade"))
                        .Color = (oResponseDt.Rows(i)("Color"))
                    End With
                    ' As in the last-trade handler, the in-loop send is skipped on the final row,
                    ' so the send after the loop always delivers the closing packet with PktCount
                    ' 0.
                    If ((i + 1) Mod 200) = 0 Then
                        If i <> oResponseDt.Rows.Count - 1 Then
                            dtClSummary.PktCount -= 1
                            mdlServer.SendData2Clients(dtClSummary, xHawkEyeStructures.mdlStructures.MessageCodes._CustomerLastTradeAnalysis, SocketID)
                            ReDim dtClSummary.stCustomerLastTradeData(199)
                        End If
                    End If
                Next i
                dtClSummary.PktCount = 0
                mdlServer.SendData2Clients(dtClSummary, MessageCodes._CustomerLastTradeAnalysis, SocketID)
            Else
                mdlServer.SendErrorMsg(SocketID, "No Data", Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends client summary rows in packets of 60. seg "F" replies under _ClientSummaryNew and "C"
    ''' under _ClientSummaryCurrency; any other value builds the packets but sends nothing.
    ''' </summary>
    Public Sub ProcessClientSummaryNewRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal seg As String, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim SearchCriteria As New ClientPosnRequest

            SearchCriteria = Bytes2Struct(Bytes2Process, SearchCriteria.GetType)
            Dim GetClSummaData As FuncResponse

            Dim dtClientData As New DataTable
            ' gblVar.ClientType is passed along with the request, so the rows returned also depend
            ' on that global setting.
            GetClSummaData = g_oBusLogic.GetClientSummaryNew(SearchCriteria, gblVar.ClientType)
            If GetClSummaData.bStatus = True Then
                Dim dtClSummaryData As DataTable
                dtClSummaryData = New DataTable
                dtClSummaryData = CType(GetClSummaData.oRetObject, DataTable)
                Dim oClSummaryData As New stClSummaryDataResponse
                oClSummaryData.stSummData = New stClientSummaryData(59) {}
                ' 130 rows give 3, for packets of 60, 60 and 10.
                oClSummaryData.PktCount = CInt(Math.Ceiling(dtClSummaryData.Rows.Count / 60))
                Dim iStartRow As Integer
                Dim iLastRow As Integer
                iStartRow = 0
                iLastRow = dtClSummaryData.Rows.Count - 1
                Dim iRemIntValue As Integer
                For i As Integer = iStartRow To iLastRow
                    iRemIntValue = i Mod 60
                    With dtClSummaryData
                        ' Each field is set only if its column exists in the returned table, so a
                        ' missing column leaves that field at its default instead of throwing.
                        If .Columns.IndexOf("CPCode") <> -1 Then oClSummaryData.stSummData(iRemIntValue).BranchID = .Rows(i)("CPCode").ToString.Trim
                        If .Columns.IndexOf("BranchName") <> -1 Then oClSummaryData.stSummData(iRemIntValue).BranchName = .Rows(i)("BranchName").ToString.Trim
                        If .Columns.IndexOf("ClientCode") <> -1 Then oClSummaryData.stSummData(iRemIntValue).ClientCode = .Rows(i)("ClientCode").ToString.Trim
                        ' Amounts are multiplied by 100 before packing, so a ledger balance of
                        ' 12.34 is sent as 1234. Several columns fill struct fields with different
                        ' names, such as DayMTM into ProfitLoss.
                        If .Columns.IndexOf("LedgerBal") <> -1 Then oClSummaryData.stSummData(iRemIntValue).LedgerBal = CDbl(.Rows(i)("LedgerBal")) * 100
                        If .Columns.IndexOf("NetLedger") <> -1 Then oClSummaryData.stSummData(iRemIntValue).NetLedger = CDbl(.Rows(i)("NetLedger")) * 100
                        If .Columns.IndexOf("Holding") <> -1 Then oClSummaryData.stSummData(iRemIntValue).Holding = CDbl(.Rows(i)("Holding")) * 100
                        If .Columns.IndexOf("DayNetValue") <> -1 Then oClSummaryData.stSummData(iRemIntValue).NetSummPerc = CDbl(.Rows(i)("DayNetValue")) * 100
                        If .Columns.IndexOf("NetOnlineValue") <> -1 Then oClSummaryData.stSummData(iRemIntValue).FNOGrossExpo = CDbl(.Rows(i)("NetOnlineValue")) * 100
                        If .Columns.IndexOf("DayBuyValue") <> -1 Then oClSummaryData.stSummData(iRemIntValue).BuyValue = CDbl(.Rows(i)("DayBuyValue")) * 100
                        If .Columns.IndexOf("DaySellValue") <> -1 Then oClSummaryData.stSummData(iRemIntValue).SellValue = CDbl(.Rows(i)("DaySellValue")) * 100
                        If .Columns.IndexOf("DayMTM") <> -1 Then oClSummaryData.stSummData(iRemIntValue).ProfitLoss = CDbl(.Rows(i)("DayMTM")) * 100
                        If .Columns.IndexOf("TotalMTM") <> -1 Then oClSummaryData.stSummData(iRemIntValue).NetTurnOver = CDbl(.Rows(i)("TotalMTM")) * 100
                        If .Columns.IndexOf("NetValue") <> -1 Then oClSummaryData.stSummData(iRemIntValue).TotalTurnOver = CDbl(.Rows(i)("NetValue")) * 100
                        If .Columns.IndexOf("DayBookedMTM") <> -1 Then oClSummaryData.stSummData(iRemIntValue).AHCMargin = CDbl(.Rows(i)("DayBookedMTM")) * 100
                        If .Columns.IndexOf("DayUnBookedMTM") <> -1 Then oClSummaryData.stSummData(iRemIntValue).AHCMarginPerc = CDbl(.Rows(i)("DayUnBookedMTM")) * 100
                        If .Columns.IndexOf("BookedMTM") <> -1 Then oClSummaryData.stSummData(iRemIntValue).BHCMargin = CDbl(.Rows(i)("BookedMTM")) * 100
                        If .Columns.IndexOf("UnBookedMTM") <> -1 Then oClSummaryData.stSummData(iRemIntValue).BHCMarginPerc = CDbl(.Rows(i)("UnBookedMTM")) * 100
                        If .Columns.IndexOf("Collateral") <> -1 Then oClSummaryData.stSummData(iRemIntValue).CollateralValueAHC = CDbl(.Rows(i)("Collateral")) * 100
                        If .Columns.IndexOf("ClientName") <> -1 Then oClSummaryData.stSummData(iRemIntValue).ClientName = .Rows(i)("ClientName").ToString.Trim
                        If .Columns.IndexOf("ClientGroup") <> -1 Then oClSummaryData.stSummData(iRemIntValue).ClientGroup = .Rows(i)("ClientGroup").ToString.Trim
                    End With

                    ' Same rule as the last-trade handlers: a full packet of 60 goes out here only
                    ' if more rows follow.
                    If ((i + 1) Mod 60) = 0 Then
                        If i <> dtClSummaryData.Rows.Count - 1 Then
                            If seg = "F" Then
                                mdlServer.SendData2Clients(oClSummaryData, MessageCodes._ClientSummaryNew, SocketID)
                            ElseIf seg = "C" Then
                                mdlServer.SendData2Clients(oClSummaryData, MessageCodes._ClientSummaryCurrency, SocketID)
                            End If
                            ReDim oClSummaryData.stSummData(59)
                            ' Unlike the last-trade handlers, the count is lowered after the send,
                            ' so 130 rows produce packets marked 3, 2 and then 0.
                            oClSummaryData.PktCount -= 1
                        End If
                    End If
                Next i
                ' The final packet, holding the last one to 60 rows, is always marked 0 and goes
                ' out on the same seg-based message code.
                oClSummaryData.PktCount = 0
                If seg = "F" Then
                    mdlServer.SendData2Clients(oClSummaryData, MessageCodes._ClientSummaryNew, SocketID)
                ElseIf seg = "C" Then
                    mdlServer.SendData2Clients(oClSummaryData, MessageCodes._ClientSummaryCurrency, SocketID)
                End If

            Else
                ' On failure the business layer's own message is passed back to the client under
                ' the request code.
                mdlServer.SendErrorMsg(SocketID, GetClSummaData.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' This handler, unlike the others, also tells the client about the exception.
            mdlServer.SendErrorMsg(SocketID, "Unable to process Client Summary Request", MsgCd)
        End Try
    End Sub

End Module
