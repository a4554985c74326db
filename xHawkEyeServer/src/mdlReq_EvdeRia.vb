' Serves post-login report and SMS requests. ProcessBytesResEvdeRia picks a handler by message
' code. Each handler turns the raw bytes into a request structure with Bytes2Struct, asks
' g_oBusLogic for a FuncResponse or DataTable, and streams the rows back to the same socket in
' fixed-size packets through SendData2Clients, or in 8000-byte chunks through SendDt2Client.
' Packet counters count down, and the packet sent after the row loop carries a count of zero
' whenever the table has rows. Failures go back through SendErrorMsg. SendSmsBuffers is the only
' state kept between calls: it holds partly received SMS uploads for each socket.
Imports xHawkEyeStructures.mdlStructures
Imports System.Runtime.InteropServices
Imports ClassLibrary
Imports ClientServer
Imports xHawkEyeDataLayer
Imports System.windows.Forms
Imports System.Collections.Generic

''' <summary>
''' Module members are shared process-wide, so SendSmsBuffers is one dictionary used by every
''' connection.
''' </summary>
Module mdlReq_EvdeRia

    Public Property ConnectionString As String

    ''' <summary>
    ''' Reassembly buffers for chunked SEND_SMS uploads, keyed by socket ID. The first chunk from a
    ''' socket creates an entry, and the chunk flagged SendComp removes it. Until that chunk
    ''' arrives, the entry stays in the dictionary. Reads and writes of the dictionary are done
    ''' under SyncLock on the dictionary itself.
    ''' </summary>
    Private ReadOnly SendSmsBuffers As New Dictionary(Of Integer, ClassLibrary.clsSendRecvDT)

#Region "Post Login"

    ''' <summary>
    ''' Returns False only when the code matches none of the listed cases. The handlers catch their
    ''' own exceptions and reply to the client themselves. An exception caught here is only logged,
    ''' and the result stays True.
    ''' </summary>
    Public Function ProcessBytesResEvdeRia(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes) As Boolean
        Dim bRetVal As Boolean = True
        Try
            Select Case Msgcd
                Case MessageCodes.REQ_JM_SCRIP_EQT
                    ProcessJMClScripWiseEqtRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.REQ_JM_SCRIP_EQT_NEW
                    ProcessJMClScripWiseEqtNewRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.REQ_JM_CASH_REPORT
                    ProcessJMCashReportRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.REQ_JM_MARGIN_REPORT_I
                    ProcessJMMarginReportIRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.REQ_JM_CASH_REPORT_NEW
                    ProcessJMCashReportNewRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.REQ_ALL_SEG_SMRY
                    ProcessAllSegmentSummaryRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.DISPLAY_DATA_Sms
                    ProcessDisplayDataSmsRequest(BytesRes, SocketID, 2, Msgcd)
                Case MessageCodes.GET_Sms_Email_Data
                    ProcessSmsEmailDataRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.SEND_SMS
                    ProcessSendsmsRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.STOP_START_SMS
                    ProcessStartStopSMSRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.GET_JOBSTATUS
                    ProcessChkJobStatusRequest(BytesRes, SocketID, Msgcd)
                Case Else
                    bRetVal = False
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return bRetVal
    End Function

    ''' <summary>
    ''' Serializes a table and sends it as a series of ByteData chunks under MsgCd. A null table is
    ''' answered with "Database Error", and an empty byte result with a compression error.
    ''' Exceptions are logged without a reply.
    ''' </summary>
    Private Sub SendDt2Client(ByVal iSocketID As Integer, ByVal dt As DataTable, ByVal MsgCd As MessageCodes)
        Try
            Dim oWriteLogLDT As New ClassLibrary.clsWriteLog(Application.StartupPath & "\logs\LargeDtSend.txt")
            Dim strPath As String = Application.StartupPath
            If dt IsNot Nothing Then

                Dim osrd As New ClassLibrary.clsSendRecvDT
                ' The True argument is passed through to dt2bytes. A zero-length result is treated
                ' below as a compression failure.
                Dim byt() As Byte = osrd.dt2bytes(dt, True)
                If byt.Length > 0 Then
                    Dim i4Len, iSeqNmr, iSrcPtr As Integer
                    i4Len = byt.Length
                    iSeqNmr = 0
                    Dim bd As ByteData
                    ' Every chunk carries the full serialized length in TotalSize. SeqNo numbers
                    ' the chunks from zero.
                    bd.TotalSize = i4Len
                    iSrcPtr = 0

                    ' The condition uses <=, so a length that is an exact multiple of 8000 gets
                    ' one extra chunk. For example, 16000 bytes gives chunks of 8000, 8000 and 0
                    ' bytes, and only the empty one is flagged complete. With 20000 bytes the
                    ' chunks are 8000, 8000 and 4000, and the third ends the loop at pointer
                    ' 24000.
                    While iSrcPtr <= byt.Length
                        ' A new 8000-byte array is made on each pass, so Content is always 8000
                        ' bytes long. Only the first NoOfBytes bytes are data, and the rest of the
                        ' last chunk stays zero.
                        Dim bytDest(7999) As Byte
                        bd.NoOfBytes = Math.Min(bytDest.Length, byt.Length - iSrcPtr)
                        Array.Copy(byt, iSrcPtr, bytDest, 0, bd.NoOfBytes)
                        bd.SeqNo = iSeqNmr
                        iSeqNmr += 1
                        iSrcPtr += 8000
                        bd.Content = bytDest
                        ' True once the pointer has moved past the end, which happens only on the
                        ' final pass of the loop.
                        bd.SendComp = iSrcPtr > byt.Length
                        ' Logs the time, sequence number, buffer size (always 8000) and total
                        ' serialized length of each chunk.
                        oWriteLogLDT.Add(Now.ToString("HH:mm:ss.ffff") & "|" & bd.SeqNo & "," & bytDest.Length & "," & byt.Length)
                        SendMsg2Client(iSocketID, Struct2Bytes(bd), MsgCd)
                    End While

                Else
                    ErrorLog("Error in Compression : " & CInt(MsgCd))
                    SendErrorMsg(iSocketID, "Error in compression", MsgCd)
                End If
            Else
                SendErrorMsg(iSocketID, "Database Error", MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Answers REQ_JM_SCRIP_EQT with rows from GetJMClScripWiseEqtReData, 100 rows per
    ''' stJMClScripWiseEqtResponse packet, each tagged with the same code.
    ''' </summary>
    Public Sub ProcessJMClScripWiseEqtRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim FR As New FuncResponse
        Try
            Dim ClientPosReq As New ClientPosnRequest
            ' The struct returned from the raw bytes replaces the freshly constructed request.
            ClientPosReq = Bytes2Struct(Bytes2Process, ClientPosReq.GetType())

            FR = g_oBusLogic.GetJMClScripWiseEqtReData(ClientPosReq)

            If FR.bStatus Then

                Dim dt As DataTable
                dt = FR.oRetObject
                Dim stJMClScripEqtResponse As New stJMClScripWiseEqtResponse
                ' Number of packets, rounded up: 250 rows give 3 and 200 rows give 2. Math.Ceiling
                ' returns a Double, which is converted implicitly to Integer here.
                Dim PktCnt As Integer = Math.Ceiling(dt.Rows.Count / 100)
                ReDim stJMClScripEqtResponse.stJMClScripData(99)
                For i As Integer = 0 To dt.Rows.Count - 1
                    ' Slot within the current packet. Row 0 and row 100 both go to slot 0.
                    Dim index As Integer = i Mod 100
                    With stJMClScripEqtResponse.stJMClScripData(index)
                        ' Text and quantity columns are assigned without explicit conversion. A
                        ' DBNull in a column read with CDbl or CLng throws, so the catch below
                        ' sends an error after any packets that have already gone out.
                        .CPCode = dt.Rows(i)("CPCode")
                        .ClientCode = dt.Rows(i)("ClientCode")
                        .ClientName = dt.Rows(i)("ClientName")
                        .Region = dt.Rows(i)("Region")
                        .BranchName = dt.Rows(i)("BranchName")
                        .FamilyName = dt.Rows(i)("FamilyName")
                        .SubFamily = dt.Rows(i)("SubFamily")
                        .AllocationBrName = dt.Rows(i)("AllocationBranchName")
                        ' The ISINO column is converted to a Long.
                        .ISIN = CLng(dt.Rows(i)("ISINO"))
                        .ShortName = dt.Rows(i)("ShortName")
                        .BFNetQty = dt.Rows(i)("BFNetQty")
                        ' Amounts are multiplied by 100, so 12.34 is stored as 1234.
                        .HoldValue = CDbl(dt.Rows(i)("HoldValue")) * 100
                        .DayNetQty = dt.Rows(i)("DayNetQty")
                        .DayNetValue = CDbl(dt.Rows(i)("DayNetValue")) * 100
                        .NetQty = dt.Rows(i)("NetQty")
                        .NetValue = CDbl(dt.Rows(i)("NetValue")) * 100
                        .Varmargin = CDbl(dt.Rows(i)("VarMargin")) * 100
                        .LTP = CDbl(dt.Rows(i)("LTP")) * 100
                        .MaxLTP = CDbl(dt.Rows(i)("MaxLTP")) * 100
                        .DayM2M = CDbl(dt.Rows(i)("DayM2M")) * 100
                        .TotalM2M = CDbl(dt.Rows(i)("TotalM2M")) * 100
                        .NetExposure = CDbl(dt.Rows(i)("NetExposure")) * 100
                    End With

                    ' After every 100th row a full packet is sent, except when that row is the
                    ' last one. In that case the loop ends and the send after the loop delivers
                    ' it.
                    If ((i + 1) Mod 100 = 0) Then
                        If (i <> dt.Rows.Count - 1) Then
                            ' The count is stamped before the decrement. With 250 rows the packets
                            ' carry 3, 2 and then 0 from the final send.
                            stJMClScripEqtResponse.Pktcount = PktCnt
                            SendData2Clients(stJMClScripEqtResponse, MessageCodes.REQ_JM_SCRIP_EQT, SocketID)
                            ' A fresh 100-slot array means unused slots in a later packet hold
                            ' default values rather than rows from the previous packet.
                            ReDim stJMClScripEqtResponse.stJMClScripData(99)
                            PktCnt -= 1
                        End If
                    End If
                Next
                ' With at least one row, this leaves PktCnt at zero, marking the last packet. For
                ' example, 200 rows give 2, then 1 after the mid-loop send, then 0. With no rows
                ' it becomes -1, and a packet of 100 default entries is still sent.
                PktCnt -= 1
                stJMClScripEqtResponse.Pktcount = PktCnt
                SendData2Clients(stJMClScripEqtResponse, MessageCodes.REQ_JM_SCRIP_EQT, SocketID)

            Else
                ' The business layer's message is passed to the client under the request's own
                ' code.
                SendErrorMsg(SocketID, FR.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Any packets already sent are not recalled. FR.Msg is whatever the business call
            ' returned, or the default of a new FuncResponse if the failure came earlier.
            SendErrorMsg(SocketID, FR.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Answers margin report requests with rows from GetJMMarginReportIData, 20 rows per
    ''' stJMMarginRepIResponse packet, using the same countdown as the scrip handler.
    ''' </summary>
    Public Sub ProcessJMMarginReportIRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim FR As New FuncResponse
        Try
            Dim ClientPosReq As New ClientPosnRequest
            ClientPosReq = Bytes2Struct(Bytes2Process, ClientPosReq.GetType())

            FR = g_oBusLogic.GetJMMarginReportIData(ClientPosReq)

            If FR.bStatus Then

                Dim dt As DataTable
                dt = FR.oRetObject
                Dim stJMMarginRepIResponse As New stJMMarginRepIResponse
                ' Twenty rows per packet, so 45 rows give 3 packets, counted 3, 2, 0.
                Dim PktCnt As Integer = Math.Ceiling(dt.Rows.Count / 20)
                ReDim stJMMarginRepIResponse.stJMMrgRepIData(19)
                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim index As Integer = i Mod 20
                    With stJMMarginRepIResponse.stJMMrgRepIData(index)
                        .CustCode = dt.Rows(i)("CustCode")
                        .ClientCode = dt.Rows(i)("ClientCode")
                        .ClientName = dt.Rows(i)("ClientName")
                        .BranchName = dt.Rows(i)("BranchName")
                        .LedBal = CDbl(dt.Rows(i)("LedBal")) * 100
                        .FNOColletral = CDbl(dt.Rows(i)("FNOCollateral")) * 100
                        .OP = CDbl(dt.Rows(i)("OP")) * 100
                        .ShortFall = CDbl(dt.Rows(i)("ShortFall")) * 100
                        .SpanShortFall = CDbl(dt.Rows(i)("SpanShortfall")) * 100
                        .LedgerMTM = CDbl(dt.Rows(i)("LedgerMTM")) * 100
                        .SpanIncDec = CDbl(dt.Rows(i)("SpanIncDec")) * 100
                        .InitSpanMgn = CDbl(dt.Rows(i)("InitSpanMgn")) * 100
                        .InitExpMgn = CDbl(dt.Rows(i)("InitExpMgn")) * 100
                        .InitTotalMgn = CDbl(dt.Rows(i)("InitTotalMgn")) * 100
                        .FNOMTM = CDbl(dt.Rows(i)("FNOM2M")) * 100
                        .OptBuyPrem = CDbl(dt.Rows(i)("OptBuyPrem")) * 100
                        .OptSellPrem = CDbl(dt.Rows(i)("OptSellPrem")) * 100
                        .OptBSPrem = CDbl(dt.Rows(i)("OptBSPrem")) * 100
                        .DayObligation = CDbl(dt.Rows(i)("DayObligation")) * 100
                        .CurrSpanMgn = CDbl(dt.Rows(i)("CurrSpanMgn")) * 100
                        .CurrExpMgn = CDbl(dt.Rows(i)("CurrExpMgn")) * 100
                        .CurrTotalMgn = CDbl(dt.Rows(i)("CurrTotalMgn")) * 100
                        .IncDecSpanMgn = CDbl(dt.Rows(i)("IncDecSpanMgn")) * 100
                        .IncDecExpMgn = CDbl(dt.Rows(i)("IncDecExpMgn")) * 100
                        .IncDecTotalMgn = CDbl(dt.Rows(i)("IncDecTotalMgn")) * 100
                        .NetObligation = CDbl(dt.Rows(i)("NetObligation")) * 100

                        ' Optional text columns fall back to an empty string when the table lacks
                        ' them, so tables with and without these columns both serialize.
                        If dt.Columns.IndexOf("Region") <> -1 Then
                            .Region = CStr(dt.Rows(i)("Region"))
                        Else
                            .Region = ""
                        End If

                        ' The Deposit field is filled from the UnclearedCheques column and scaled
                        ' by 100. It is 0 when the column is absent.
                        If dt.Columns.IndexOf("UnclearedCheques") <> -1 Then
                            .Deposit = CDbl(dt.Rows(i)("UnclearedCheques")) * 100
                        Else
                            .Deposit = 0.0
                        End If

                        If dt.Columns.IndexOf("SubBroker") <> -1 Then
                            .SubBroker = CStr(dt.Rows(i)("SubBroker"))
                        Else
                            .SubBroker = ""
                        End If

                        If dt.Columns.IndexOf("RMName") <> -1 Then
                            .RM = CStr(dt.Rows(i)("RMName"))
                        Else
                            .RM = ""
                        End If

                        If dt.Columns.IndexOf("Category") <> -1 Then
                            .Category = CStr(dt.Rows(i)("Category"))
                        Else
                            .Category = ""
                        End If

                        If dt.Columns.IndexOf("Products") <> -1 Then
                            .Products = CStr(dt.Rows(i)("Products"))
                        Else
                            .Products = ""
                        End If

                        ' These optional amounts have no Else branch. When the column is missing,
                        ' the field keeps the default value of the freshly ReDim'd slot.
                        If dt.Columns.IndexOf("OptValLTP") <> -1 Then
                            .OptValLTP = CDbl(dt.Rows(i)("OptValLTP")) * 100
                        End If

                        If dt.Columns.IndexOf("OptM2M") <> -1 Then
                            .OptM2M = CDbl(dt.Rows(i)("OptM2M")) * 100
                        End If

                        If dt.Columns.IndexOf("CollAHCExch") <> -1 Then
                            .CollAHCExch = CDbl(dt.Rows(i)("CollAHCExch")) * 100
                        End If

                        If dt.Columns.IndexOf("CollGrossVal") <> -1 Then
                            .CollGrossVal = CDbl(dt.Rows(i)("CollGrossVal")) * 100
                        End If

                        If dt.Columns.IndexOf("ClientsRemarks") <> -1 Then
                            ' Assigned without conversion or scaling, unlike the neighbouring
                            ' amounts.
                            .ClientsRemarks = (dt.Rows(i)("ClientsRemarks"))
                        End If

                        If dt.Columns.IndexOf("CollAHCPreviousClose") <> -1 Then
                            .CollAHCPreviousClose = CDbl(dt.Rows(i)("CollAHCPreviousClose")) * 100
                        End If

                        If dt.Columns.IndexOf("FundTransfer") <> -1 Then
                            .FundTransfer = CDbl(dt.Rows(i)("FundTransfer")) * 100
                        End If

                        If dt.Columns.IndexOf("UnsettledBills") <> -1 Then
                            .UnsettledBills = CDbl(dt.Rows(i)("UnsettledBills")) * 100
                        End If

                        If dt.Columns.IndexOf("SEBIMTFMargins") <> -1 Then
                            .SEBIMTFMargins = CDbl(dt.Rows(i)("SEBIMTFMargins")) * 100
                        End If

                        If dt.Columns.IndexOf("SEBIMTFCashColateral") <> -1 Then
                            .SEBIMTFCashColateral = CDbl(dt.Rows(i)("SEBIMTFCashColateral")) * 100
                        End If

                    End With
                    If ((i + 1) Mod 20 = 0) Then
                        If (i <> dt.Rows.Count - 1) Then
                            stJMMarginRepIResponse.Pktcount = PktCnt
                            ' The reply is tagged JMMarginReportI when the caller passed that
                            ' code, and REQ_JM_MARGIN_REPORT_I otherwise. The dispatcher above
                            ' only passes the latter.
                            If MsgCd = MessageCodes.JMMarginReportI Then
                                SendData2Clients(stJMMarginRepIResponse, MessageCodes.JMMarginReportI, SocketID)
                            Else
                                SendData2Clients(stJMMarginRepIResponse, MessageCodes.REQ_JM_MARGIN_REPORT_I, SocketID)
                            End If
                            ReDim stJMMarginRepIResponse.stJMMrgRepIData(19)
                            PktCnt -= 1
                        End If
                    End If
                Next
                ' The same decrement as in the scrip handler, so the final packet carries 0 when
                ' rows exist.
                PktCnt -= 1
                stJMMarginRepIResponse.Pktcount = PktCnt
                If MsgCd = MessageCodes.JMMarginReportI Then
                    SendData2Clients(stJMMarginRepIResponse, MessageCodes.JMMarginReportI, SocketID)
                Else
                    SendData2Clients(stJMMarginRepIResponse, MessageCodes.REQ_JM_MARGIN_REPORT_I, SocketID)
                End If

            Else
                SendErrorMsg(SocketID, FR.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, FR.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Answers REQ_JM_CASH_REPORT with rows from GetJMCashReportData. It reuses the
    ''' stJMClScripWiseEqtResponse layout, filling its cash fields (day buy/sell, ledger,
    ''' collateral) in 100-row packets.
    ''' </summary>
    Public Sub ProcessJMCashReportRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim FR As New FuncResponse
        Try
            Dim ClientPosReq As New ClientPosnRequest
            ClientPosReq = Bytes2Struct(Bytes2Process, ClientPosReq.GetType())

            FR = g_oBusLogic.GetJMCashReportData(ClientPosReq)

            If FR.bStatus Then

                Dim dt As DataTable
                dt = FR.oRetObject
                ' This struct type is shared with the scrip report. Fields not set here stay at
                ' their default values in each slot.
                Dim stJMClScripEqtResponse As New stJMClScripWiseEqtResponse
                Dim PktCnt As Integer = Math.Ceiling(dt.Rows.Count / 100)
                ReDim stJMClScripEqtResponse.stJMClScripData(99)
                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim index As Integer = i Mod 100
                    With stJMClScripEqtResponse.stJMClScripData(index)
                        .CPCode = dt.Rows(i)("CPCode")
                        .ClientCode = dt.Rows(i)("ClientCode")
                        .ClientName = dt.Rows(i)("ClientName")
                        .BranchName = dt.Rows(i)("BranchName")
                        .BFNetQty = dt.Rows(i)("BFNetQty")
                        .HoldValue = CDbl(dt.Rows(i)("HoldValue")) * 100
                        .OP = CDbl(dt.Rows(i)("OP")) * 100
                        .ShortFall = CDbl(dt.Rows(i)("ShortFall")) * 100
                        .SpanShortFall = CDbl(dt.Rows(i)("SpanShortfall")) * 100
                        .LedgerMTM = CDbl(dt.Rows(i)("LedgerMTM")) * 100
                        .DayBuyQty = dt.Rows(i)("DayBuyQty")
                        .DayBuyValue = CDbl(dt.Rows(i)("DayBuyValue")) * 100
                        .DaySellQty = dt.Rows(i)("DaySellQty")
                        .DaySellValue = CDbl(dt.Rows(i)("DaySellValue")) * 100
                        .DayNetQty = dt.Rows(i)("DayNetQty")
                        .DayNetValue = CDbl(dt.Rows(i)("DayNetValue")) * 100
                        .NetQty = dt.Rows(i)("NetQty")
                        .NetValue = CDbl(dt.Rows(i)("NetValue")) * 100
                        .Varmargin = CDbl(dt.Rows(i)("VarMargin")) * 100
                        .DayM2M = CDbl(dt.Rows(i)("DayM2M")) * 100
                        .TotalM2M = CDbl(dt.Rows(i)("TotalM2M")) * 100
                        .NetExposure = CDbl(dt.Rows(i)("NetExposure")) * 100
                        ' Ledger and Collateral are scaled by 100 like the other amounts.
                        .Ledger = CDbl(dt.Rows(i)("Ledger")) * 100
                        .Collateral = CDbl(dt.Rows(i)("Collateral")) * 100
                    End With

                    If ((i + 1) Mod 100 = 0) Then
                        If (i <> dt.Rows.Count - 1) Then
                            stJMClScripEqtResponse.Pktcount = PktCnt
                            SendData2Clients(stJMClScripEqtResponse, MessageCodes.REQ_JM_CASH_REPORT, SocketID)
                            ReDim stJMClScripEqtResponse.stJMClScripData(99)
                            PktCnt -= 1
                        End If
                    End If
                Next
                PktCnt -= 1
                stJMClScripEqtResponse.Pktcount = PktCnt
                SendData2Clients(stJMClScripEqtResponse, MessageCodes.REQ_JM_CASH_REPORT, SocketID)

            Else
                SendErrorMsg(SocketID, FR.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, FR.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Same query, field mapping and 100-row packing as ProcessJMClScripWiseEqtRequest. The only
    ''' difference is that every packet is tagged REQ_JM_SCRIP_EQT_NEW.
    ''' </summary>
    Public Sub ProcessJMClScripWiseEqtNewRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim FR As New FuncResponse
        Try
            Dim ClientPosReq As New ClientPosnRequest
            ClientPosReq = Bytes2Struct(Bytes2Process, ClientPosReq.GetType())

            FR = g_oBusLogic.GetJMClScripWiseEqtReData(ClientPosReq)

            If FR.bStatus Then

                Dim dt As DataTable
                dt = FR.oRetObject
                Dim stJMClScripEqtResponse As New stJMClScripWiseEqtResponse
                Dim PktCnt As Integer = Math.Ceiling(dt.Rows.Count / 100)
                ReDim stJMClScripEqtResponse.stJMClScripData(99)
                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim index As Integer = i Mod 100
                    With stJMClScripEqtResponse.stJMClScripData(index)
                        .CPCode = dt.Rows(i)("CPCode")
                        .ClientCode = dt.Rows(i)("ClientCode")
                        .ClientName = dt.Rows(i)("ClientName")
                        .Region = dt.Rows(i)("Region")
                        .BranchName = dt.Rows(i)("BranchName")
                        .FamilyName = dt.Rows(i)("FamilyName")
                        .SubFamily = dt.Rows(i)("SubFamily")
                        .AllocationBrName = dt.Rows(i)("AllocationBranchName")
                        .ISIN = CLng(dt.Rows(i)("ISINO"))
                        .ShortName = dt.Rows(i)("ShortName")
                        .BFNetQty = dt.Rows(i)("BFNetQty")
                        .HoldValue = CDbl(dt.Rows(i)("HoldValue")) * 100
                        .DayNetQty = dt.Rows(i)("DayNetQty")
                        .DayNetValue = CDbl(dt.Rows(i)("DayNetValue")) * 100
                        .NetQty = dt.Rows(i)("NetQty")
                        .NetValue = CDbl(dt.Rows(i)("NetValue")) * 100
                        .Varmargin = CDbl(dt.Rows(i)("VarMargin")) * 100
                        .LTP = CDbl(dt.Rows(i)("LTP")) * 100
                        .MaxLTP = CDbl(dt.Rows(i)("MaxLTP")) * 100
                        .DayM2M = CDbl(dt.Rows(i)("DayM2M")) * 100
                        .TotalM2M = CDbl(dt.Rows(i)("TotalM2M")) * 100
                        .NetExposure = CDbl(dt.Rows(i)("NetExposure")) * 100
                    End With

                    If ((i + 1) Mod 100 = 0) Then
                        If (i <> dt.Rows.Count - 1) Then
                            stJMClScripEqtResponse.Pktcount = PktCnt
                            SendData2Clients(stJMClScripEqtResponse, MessageCodes.REQ_JM_SCRIP_EQT_NEW, SocketID)
                            ReDim stJMClScripEqtResponse.stJMClScripData(99)
                            PktCnt -= 1
                        End If
                    End If
                Next
                PktCnt -= 1
                stJMClScripEqtResponse.Pktcount = PktCnt
                SendData2Clients(stJMClScripEqtResponse, MessageCodes.REQ_JM_SCRIP_EQT_NEW, SocketID)

            Else
                SendErrorMsg(SocketID, FR.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, FR.Msg, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same GetJMCashReportData call and packet layout as ProcessJMCashReportRequest. It
    ''' fills the AHC/BHC margin fields instead of OP, shortfall and ledger MTM, and tags packets
    ''' REQ_JM_CASH_REPORT_NEW.
    ''' </summary>
    Public Sub ProcessJMCashReportNewRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim FR As New FuncResponse
        Try
            Dim ClientPosReq As New ClientPosnRequest
            ClientPosReq = Bytes2Struct(Bytes2Process, ClientPosReq.GetType())

            FR = g_oBusLogic.GetJMCashReportData(ClientPosReq)

            If FR.bStatus Then

                Dim dt As DataTable
                dt = FR.oRetObject
                Dim stJMClScripEqtResponse As New stJMClScripWiseEqtResponse
                Dim PktCnt As Integer = Math.Ceiling(dt.Rows.Count / 100)
                ReDim stJMClScripEqtResponse.stJMClScripData(99)
                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim index As Integer = i Mod 100
                    With stJMClScripEqtResponse.stJMClScripData(index)
                        .CPCode = dt.Rows(i)("CPCode")
                        .ClientCode = dt.Rows(i)("ClientCode")
                        .ClientName = dt.Rows(i)("ClientName")
                        .BranchName = dt.Rows(i)("BranchName")
                        .BFNetQty = dt.Rows(i)("BFNetQty")
                        .HoldValue = CDbl(dt.Rows(i)("HoldValue")) * 100
                        ' Percentages are scaled by 100 like amounts, so 12.5 percent becomes
                        ' 1250.
                        .AHCMargin = CDbl(dt.Rows(i)("AHCMargin")) * 100
                        .BHCMargin = CDbl(dt.Rows(i)("BHCMargin")) * 100
                        .AHCMarginPerc = CDbl(dt.Rows(i)("AHCMarginPerc")) * 100
                        .BHCMarginPerc = CDbl(dt.Rows(i)("BHCMarginPerc")) * 100
                        .DayBuyQty = dt.Rows(i)("DayBuyQty")
                        .DayBuyValue = CDbl(dt.Rows(i)("DayBuyValue")) * 100
                        .DaySellQty = dt.Rows(i)("DaySellQty")
                        .DaySellValue = CDbl(dt.Rows(i)("DaySellValue")) * 100
                        .DayNetQty = dt.Rows(i)("DayNetQty")
                        .DayNetValue = CDbl(dt.Rows(i)("DayNetValue")) * 100
                        .NetQty = dt.Rows(i)("NetQty")
                        .NetValue = CDbl(dt.Rows(i)("NetValue")) * 100
                        .Varmargin = CDbl(dt.Rows(i)("VarMargin")) * 100
                        .DayM2M = CDbl(dt.Rows(i)("DayM2M")) * 100
                        .TotalM2M = CDbl(dt.Rows(i)("TotalM2M")) * 100
                        .NetExposure = CDbl(dt.Rows(i)("NetExposure")) * 100
                        .Ledger = CDbl(dt.Rows(i)("Ledger")) * 100
                        .Collateral = CDbl(dt.Rows(i)("Collateral")) * 100
                    End With

                    If ((i + 1) Mod 100 = 0) Then
                        If (i <> dt.Rows.Count - 1) Then
                            stJMClScripEqtResponse.Pktcount = PktCnt
                            SendData2Clients(stJMClScripEqtResponse, MessageCodes.REQ_JM_CASH_REPORT_NEW, SocketID)
                            ReDim stJMClScripEqtResponse.stJMClScripData(99)
                            PktCnt -= 1
                        End If
                    End If
                Next
                PktCnt -= 1
                stJMClScripEqtResponse.Pktcount = PktCnt
                SendData2Clients(stJMClScripEqtResponse, MessageCodes.REQ_JM_CASH_REPORT_NEW, SocketID)

            Else
                SendErrorMsg(SocketID, FR.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, FR.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Answers REQ_ALL_SEG_SMRY with the all-segment summary, 60 rows per stClSummaryDataResponse
    ''' packet. Unlike the other handlers, its catch sends a fixed message rather than FR.Msg.
    ''' </summary>
    Public Sub ProcessAllSegmentSummaryRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim FR As New FuncResponse
        Dim dtRetTable As DataTable
        Try
            Dim JMAllSegReq As ClientPosnRequest
            ' The request's DataWithZero field is read below to choose which ledger column feeds
            ' LedgerBal.
            JMAllSegReq = Bytes2Struct(Bytes2Process, JMAllSegReq.GetType())

            FR = g_oBusLogic.GetJMAllSegmentSummary(JMAllSegReq)
            dtRetTable = New DataTable

            If FR.bStatus Then
                Dim dt As New DataTable()
                dt = FR.oRetObject
                Dim stClSummaryDataResp As New stClSummaryDataResponse
                ReDim stClSummaryDataResp.stSummData(59)
                ' Stamped with the full packet count before any send. Each mid-loop send goes out
                ' with the current value and then lowers it: 130 rows give 3, 2 and then 0 from
                ' the final send.
                stClSummaryDataResp.PktCount = Math.Ceiling(dt.Rows.Count / 60)
                For iRow As Integer = 0 To dt.Rows.Count - 1
                    Dim index As Integer = iRow Mod 60
                    With stClSummaryDataResp
                        ' BranchId, ClientCode and the unguarded amount columns must exist. A
                        ' missing column throws and leads to the fixed error reply.
                        .stSummData(index).BranchID = dt.Rows(iRow)("BranchId").ToString()
                        If dt.Columns.IndexOf("BranchName") <> -1 Then
                            .stSummData(index).BranchName = dt.Rows(iRow)("BranchName").ToString()
                        Else
                            .stSummData(index).BranchName = ""
                        End If
                        If dt.Columns.IndexOf("ClientName") <> -1 Then
                            .stSummData(index).ClientName = dt.Rows(iRow)("ClientName").ToString()
                        Else
                            .stSummData(index).ClientName = ""
                        End If
                        .stSummData(index).ClientCode = dt.Rows(iRow)("ClientCode").ToString()
                        If dt.Columns.IndexOf("RMName") <> -1 Then
                            .stSummData(index).RM = dt.Rows(iRow)("RMName").ToString()
                        Else
                            .stSummData(index).RM = ""
                        End If
                        If dt.Columns.IndexOf("Region") <> -1 Then
                            .stSummData(index).Region = dt.Rows(iRow)("Region").ToString()
                        Else
                            .stSummData(index).Region = ""
                        End If
                        If dt.Columns.IndexOf("Products") <> -1 Then
                            .stSummData(index).Product = dt.Rows(iRow)("Products").ToString()
                        Else
                            .stSummData(index).Product = ""
                        End If
                        .stSummData(index).BuyValue = CDbl(dt.Rows(iRow)("BuyValue")) * 100
                        .stSummData(index).SellValue = CDbl(dt.Rows(iRow)("SellValue")) * 100

                        ' DataWithZero selects the ledger source: 0 reads BOCurrency, 1 BOMXU, 2
                        ' BOMCX and 3 BONCDEX. Any other value leaves LedgerBal at its default
                        ' value.
                        If JMAllSegReq.DataWithZero = 0 Then
                            .stSummData(index).LedgerBal = CDbl(dt.Rows(iRow)("BOCurrency")) * 100
                        ElseIf JMAllSegReq.DataWithZero = 1 Then
                            .stSummData(index).LedgerBal = CDbl(dt.Rows(iRow)("BOMXU")) * 100
                        ElseIf JMAllSegReq.DataWithZero = 2 Then
                            .stSummData(index).LedgerBal = CDbl(dt.Rows(iRow)("BOMCX")) * 100
                        ElseIf JMAllSegReq.DataWithZero = 3 Then
                            .stSummData(index).LedgerBal = CDbl(dt.Rows(iRow)("BONCDEX")) * 100
                        End If

                        .stSummData(index).ProfitLoss = CDbl(dt.Rows(iRow)("ProfitLoss")) * 100
                        .stSummData(index).NetTurnOver = CDbl(dt.Rows(iRow)("NetTurnOver")) * 100
                        .stSummData(index).TotalTurnOver = CDbl(dt.Rows(iRow)("TotalTurnOver")) * 100

                        ' The summary's field names differ from the column names: NetLedger comes
                        ' from NetLedBal, SPAN from SpanMgn, Exposure from ExposureMgn, ColLedBal
                        ' from Collateral and IncDecMgn from SpanIncDec.
                        .stSummData(index).NetLedger = CDbl(dt.Rows(iRow)("NetLedBal")) * 100
                        .stSummData(index).SPAN = CDbl(dt.Rows(iRow)("SpanMgn")) * 100
                        .stSummData(index).Exposure = CDbl(dt.Rows(iRow)("ExposureMgn")) * 100
                        .stSummData(index).ColLedBal = CDbl(dt.Rows(iRow)("Collateral")) * 100
                        .stSummData(index).IncDecMgn = CDbl(dt.Rows(iRow)("SpanIncDec")) * 100
                        .stSummData(index).Shortfall = CDbl(dt.Rows(iRow)("ShortFall")) * 100
                        .stSummData(index).SpanShortfall = CDbl(dt.Rows(iRow)("SpanShortFall")) * 100
                        .stSummData(index).LedgerMTM = CDbl(dt.Rows(iRow)("LedgerMTM")) * 100
                        .stSummData(index).OP = CDbl(dt.Rows(iRow)("OP")) * 100

                        .stSummData(index).BuyOptPrem = CDbl(dt.Rows(iRow)("BuyOptPrem")) * 100
                        .stSummData(index).SellOptPrem = CDbl(dt.Rows(iRow)("SellOptPrem")) * 100
                        .stSummData(index).BSOptPrem = CDbl(dt.Rows(iRow)("BSOptPrem")) * 100
                        .stSummData(index).OptValLTP = CDbl(dt.Rows(iRow)("OptValLTP")) * 100
                        .stSummData(index).OptM2M = CDbl(dt.Rows(iRow)("OptM2M")) * 100

                        ' When these two columns are absent, the fields keep their default values.
                        ' The deposit below is set to 0 explicitly.
                        If dt.Columns.IndexOf("CollAHCExch") <> -1 Then
                            .stSummData(index).CollAHCExch = CDbl(dt.Rows(iRow)("CollAHCExch")) * 100
                        End If
                        If dt.Columns.IndexOf("CollGrossVal") <> -1 Then
                            .stSummData(index).CollGrossVal = CDbl(dt.Rows(iRow)("CollGrossVal")) * 100
                        End If
                        If dt.Columns.IndexOf("UnclearedCheques") <> -1 Then
                            .stSummData(index).deposit = CDbl(dt.Rows(iRow)("UnclearedCheques")) * 100
                        Else
                            .stSummData(index).deposit = 0.0
                        End If
                    End With

                    ' Sixty rows fill a packet. A full packet that ends on the last row is left
                    ' for the send after the loop.
                    If (iRow + 1) Mod 60 = 0 Then
                        If (iRow <> dt.Rows.Count - 1) Then
                            SendData2Clients(stClSummaryDataResp, MessageCodes.REQ_ALL_SEG_SMRY, SocketID)
                            ReDim stClSummaryDataResp.stSummData(59)
                            stClSummaryDataResp.PktCount = stClSummaryDataResp.PktCount - 1
                        End If
                    End If
                Next

                ' The final packet is always marked 0, even for an empty table, where a packet of
                ' 60 default entries is sent.
                stClSummaryDataResp.PktCount = 0
                SendData2Clients(stClSummaryDataResp, MessageCodes.REQ_ALL_SEG_SMRY, SocketID)
            Else
                SendErrorMsg(SocketID, FR.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Segment Summary Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Answers DISPLAY_DATA_Sms with display names and serial numbers from GetDisplayData. It packs
    ''' them 40 per packet into the stOptionGreekResponse layout, using ClientCode for the name and
    ''' Qty for the number.
    ''' </summary>
    Public Sub ProcessDisplayDataSmsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sType As Integer, ByVal Msgcd As MessageCodes)
        Dim FR As New FuncResponse
        Try
            Dim stEVNOBEXDataReq As New stEVNOBEXDataRequest
            stEVNOBEXDataReq = Bytes2Struct(Bytes2Process, stEVNOBEXDataReq.GetType())

            FR = g_oBusLogic.GetDisplayData(stEVNOBEXDataReq)

            If FR.bStatus Then
                Dim dt As New DataTable
                dt = FR.oRetObject
                Dim stOptionGrRes As New stOptionGreekResponse
                ReDim stOptionGrRes.OptionGreek(39)
                ' Packet count for 40-row packets: 100 rows give 3.
                stOptionGrRes.Pktcount = Math.Ceiling((dt.Rows.Count) / 40)
                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim index As Integer = i Mod 40
                    With stOptionGrRes.OptionGreek(index)
                        ' Display names are trimmed before they go into ClientCode.
                        .ClientCode = dt.Rows(i)("Displayname").ToString().Trim()
                        .Qty = CLng(dt.Rows(i)("SrNo"))
                    End With
                    If (i + 1) Mod 40 = 0 Then
                        If i <> dt.Rows.Count - 1 Then
                            ' Unlike the JM handlers, the count is lowered before sending. With
                            ' 100 rows, the packets therefore carry 2, 1 and then 0.
                            stOptionGrRes.Pktcount = stOptionGrRes.Pktcount - 1
                            SendData2Clients(stOptionGrRes, MessageCodes.DISPLAY_DATA_Sms, SocketID)
                            ReDim stOptionGrRes.OptionGreek(39)
                        End If
                    End If
                Next
                ' The last packet is always marked 0, including the empty-table case.
                stOptionGrRes.Pktcount = 0
                SendData2Clients(stOptionGrRes, MessageCodes.DISPLAY_DATA_Sms, SocketID)

            Else
                SendErrorMsg(SocketID, FR.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, FR.Msg, Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Fetches a table through GetDt and sends it as chunks under GET_Sms_Email_Data. A null result
    ''' becomes a "Database Error" reply inside SendDt2Client.
    ''' </summary>
    Public Sub ProcessSmsEmailDataRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim dtr As DataTable
            Dim clSmsEmail As New ClientPosnRequest
            Dim oFileIO As New ClassLibrary.clsFileIO
            clSmsEmail = Bytes2Struct(Bytes2Process, clSmsEmail.GetType())

            dtr = New DataTable
            ' The new DataTable made on the previous line is replaced by the business layer's
            ' result.
            dtr = g_oBusLogic.GetDt(clSmsEmail)
            SendDt2Client(SocketID, dtr, MessageCodes.GET_Sms_Email_Data)
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Data Request", MsgCd)
        End Try

    End Sub

    ''' <summary>
    ''' Receives a table uploaded in ByteData chunks, reassembles it per socket, and saves it
    ''' through SaveThruXML once the chunk flagged SendComp arrives. Chunks from one socket are
    ''' appended in the order this method is called.
    ''' </summary>
    Public Sub ProcessSendsmsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim FR As New FuncResponse

        Try
            Dim dtr As New DataTable

            dtr.Clear()
            Dim oRXD As ClassLibrary.clsSendRecvDT = Nothing
            Dim byt As New ClassLibrary.mdlCommon.ByteData
            ' Each incoming message is one chunk in the ByteData layout that SendDt2Client also
            ' produces.
            byt = Bytes2Struct(Bytes2Process, byt.GetType())

            ' Getting or creating the buffer and removing it happen in one locked step. A socket's
            ' final chunk therefore takes the buffer out of the dictionary, and the next upload
            ' from that socket starts with a new one.
            SyncLock SendSmsBuffers
                If Not SendSmsBuffers.TryGetValue(SocketID, oRXD) Then
                    oRXD = New ClassLibrary.clsSendRecvDT()
                    SendSmsBuffers(SocketID) = oRXD
                End If
                If byt.SendComp Then
                    SendSmsBuffers.Remove(SocketID)
                End If
            End SyncLock

            ' Appending and rebuilding happen outside the lock, on the buffer this call already
            ' holds. For the final chunk, that buffer has already been removed from the
            ' dictionary.
            oRXD.Add(byt)
            If byt.SendComp Then

                ' GetDT rebuilds the table from all buffered chunks. The True argument is passed
                ' through to it.
                dtr = oRXD.GetDT(True)
                oRXD.Clear()

                ' The table name and the procedure and parameter names must match what the stored
                ' procedure expects.
                dtr.TableName = "SendSMS"
                SaveThruXML(dtr, "Proc_SendSMS", "@SendSMS")
            End If
            ' The "Messages Sent" reply goes out for every chunk, including ones that only add to
            ' the buffer.
            SendErrorMsg(SocketID, "Messages Sent", Msgcd)


        Catch ex As Exception
            ErrorLog(ex)
            ' On an exception, the buffer for the socket stays as it is unless this was the final
            ' chunk, which has already been removed.
            FR.Msg = "Error in sending Sms/Email"
            SendErrorMsg(SocketID, FR.Msg, Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Turns SMS sending on or off through StartStopSms and returns its message to the client.
    ''' </summary>
    Public Sub ProcessStartStopSMSRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim FR As New FuncResponse
        Try
            Dim stEVNOBEXDataReq As New stEVNOBEXDataRequest
            stEVNOBEXDataReq = Bytes2Struct(Bytes2Process, stEVNOBEXDataReq.GetType())

            FR = g_oBusLogic.StartStopSms(stEVNOBEXDataReq)

            ' A reply carrying the business layer's message is sent on success and on a reported
            ' failure alike.
            If FR.bStatus = True Then
                SendErrorMsg(SocketID, FR.Msg, Msgcd)
            Else
                SendErrorMsg(SocketID, FR.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' A fixed text replaces FR.Msg when the request could not be decoded or the business
            ' call threw.
            FR.Msg = "Unable to stop or start sms"
            SendErrorMsg(SocketID, FR.Msg, Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Answers GET_JOBSTATUS with the Enabled column from getJobStatus, 40 values per
    ''' stOptionGreekResponse packet, using the same countdown as the display-data handler.
    ''' </summary>
    Public Sub ProcessChkJobStatusRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim FR As New FuncResponse
        Try
            Dim stEVNOBEXDataReq As New stEVNOBEXDataRequest
            stEVNOBEXDataReq = Bytes2Struct(Bytes2Process, stEVNOBEXDataReq.GetType())

            FR = g_oBusLogic.getJobStatus(stEVNOBEXDataReq)

            If FR.bStatus Then
                Dim dt As New DataTable
                dt = FR.oRetObject
                Dim stOptionGrRes As New stOptionGreekResponse
                ReDim stOptionGrRes.OptionGreek(39)
                stOptionGrRes.Pktcount = Math.Ceiling((dt.Rows.Count) / 40)
                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim index As Integer = i Mod 40
                    With stOptionGrRes.OptionGreek(index)
                        ' The Enabled value goes into the text field ClientCode through implicit
                        ' conversion. A DBNull here throws and leads to the error reply.
                        .ClientCode = dt.Rows(i)("Enabled")
                    End With
                    If (i + 1) Mod 40 = 0 Then
                        If i <> dt.Rows.Count - 1 Then
                            ' The count is lowered before each mid-loop send, so 80 rows give
                            ' packets marked 1 and then 0.
                            stOptionGrRes.Pktcount = stOptionGrRes.Pktcount - 1
                            SendData2Clients(stOptionGrRes, MessageCodes.GET_JOBSTATUS, SocketID)
                            ReDim stOptionGrRes.OptionGreek(39)
                        End If
                    End If
                Next
                ' The final packet is always marked 0, including when the table has no rows.
                stOptionGrRes.Pktcount = 0
                SendData2Clients(stOptionGrRes, MessageCodes.GET_JOBSTATUS, SocketID)
            Else
                SendErrorMsg(SocketID, FR.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, FR.Msg, Msgcd)
        End Try
    End Sub


#End Region

End Module
