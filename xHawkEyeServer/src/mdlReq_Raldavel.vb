' Answers the Raldavel group of client report requests. A dispatcher picks a handler by message
' code, and each handler converts the raw request bytes into a request structure with
' Bytes2Struct, gets a DataTable from g_oBusLogic and replies on the same socket. The three option
' FNO M2M handlers and the real-time risk handler copy rows into fixed-size record arrays and
' stream them as packets of 150 or 100 records, with a packet count that counts down to 0 on the
' last packet. The NBFC and position handlers pass the whole table to SendDt2Client instead, which
' serializes it and sends it in 8000-byte chunks with sequence numbers and a completion flag.
' Exceptions are logged with ErrorLog; the array-based handlers also send an error message to the
' client.
Imports ClassLibrary
Imports xHawkEyeStructures
Imports ClientServer
Imports xHawkEyeDataLayer

Module mdlReq_Raldavel

    ''' <summary>
    ''' Routes one decoded request to its handler by message code. The return value only says
    ''' whether the code was recognised: handlers catch and report their own failures, so a failed
    ''' report still returns True.
    ''' </summary>
    Public Function ProcessBytesResRaldavel(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes) As Boolean
        ' Stays True unless the Case Else branch runs, so an exception caught below still returns
        ' True.
        Dim bstatus As Boolean = True
        Try
            Select Case Msgcd
                Case mdlStructures.MessageCodes.RALDAVEL_OPTION_FNO_M2M
                    ProcessRaldavelOptionFNOM2MRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.RALDAVEL_OPTION_FNO_M2M_New
                    ProcessRaldavelOptionFNOM2MNewRequest(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.RALDAVEL_OPTION_FNO_M2M_NEW1
                    ProcessRaldavelOptionFNOM2MNew1Request(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.RALDAVEL_REAL_TIME_RISK
                    ProcessVellemexRealTimeRisk(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.RALDAVEL_NBFC_REPORT
                    ' One NBFC request produces two replies on the same socket. The upper part
                    ' goes out first under RALDAVEL_NBFC_REPORT, then the lower part under
                    ' RALDAVEL_NBFC_REPORT_LOWER.
                    ProcessRaldavelNBFCReportupper(BytesRes, SocketID, Msgcd)
                    ProcessRaldavelNBFCReportlower(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.RALDAVEL_FNO_POSITION_UPPER_REPORT, mdlStructures.MessageCodes.RALDAVEL_CMC_POSITION_UPPER_REPORT, mdlStructures.MessageCodes.RALDAVEL_CMT_POSITION_UPPER_REPORT, mdlStructures.MessageCodes.RALDAVEL_COMM_POSITION_UPPER_REPORT
                    ProcessPML(BytesRes, SocketID, Msgcd)
                Case mdlStructures.MessageCodes.RALDAVEL_POSITIONS_LOWER_REPORT
                    ProcessPMLAlower(BytesRes, SocketID, Msgcd)
                Case Else
                    ' Unknown codes are not answered on the socket; the caller only learns of them
                    ' through the False result.
                    bstatus = False
            End Select
        Catch ex As Exception
            ' Reached only for exceptions a handler does not catch itself, and nothing is sent to
            ' the client from here.
            ErrorLog(ex)
        End Try
        Return bstatus
    End Function

    ''' <summary>
    ''' Builds the option FNO M2M report from GetRaldavelOptionFNOM2MData and streams it in packets
    ''' of up to 150 records under RALDAVEL_OPTION_FNO_M2M. The reply code is fixed, whatever Msgcd
    ''' came in.
    ''' </summary>
    Public Sub ProcessRaldavelOptionFNOM2MRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Try
            Dim FRes As ClassLibrary.mdlStructure.FuncResponse
            Dim oClientPosn As New mdlStructures.ClientPosnRequest
            oClientPosn = DirectCast(Bytes2Struct(Bytes2Process, oClientPosn.GetType), mdlStructures.ClientPosnRequest)
            FRes = g_oBusLogic.GetRaldavelOptionFNOM2MData(oClientPosn)
            If FRes.bStatus Then
                Dim dt As New DataTable
                dt = DirectCast(FRes.oRetObject, DataTable)
                Dim Response As New mdlStructures.stRaldavelOptionM2MResponse
                ' The record array always has 150 slots, so a partly filled packet still carries
                ' default values in its unused slots.
                Response.stRaldavelOptionM2MDt = New mdlStructures.stRaldavelOptionM2MData(149) {}
                ' Number of packets to send, e.g. 320 rows gives Ceiling(2.13) = 3. The loop
                ' decrements it before each full packet, so the packets carry 2, 1 and then 0.
                Response.PktCount = Math.Ceiling(dt.Rows.Count / 150)
                Dim _PktCnt As Integer
                For i As Integer = 0 To dt.Rows.Count - 1
                    ' Slot within the current packet: row 150 goes to slot 0 of the second packet.
                    _PktCnt = i Mod 150
                    With Response.stRaldavelOptionM2MDt(_PktCnt)

                        ' Each row value is converted straight into the record field. A value that
                        ' cannot be converted throws into the Catch below, and any packets already
                        ' sent stay sent.
                        .ClientCode = dt.Rows(i).Item("ClientCode")
                        .BranchID = dt.Rows(i).Item("BranchID")
                        .BranchName = dt.Rows(i).Item("BranchName")
                        .RMName = dt.Rows(i).Item("RMName")
                        .LedBal = dt.Rows(i).Item("LedBal")
                        .StockVal = dt.Rows(i).Item("StockValue")
                        .FNOM2M = dt.Rows(i).Item("FNOM2M")
                        .PremiumDr = dt.Rows(i).Item("PremiumDr")
                        .PremiumCr = dt.Rows(i).Item("PremiumCr")
                        .OptM2M = dt.Rows(i).Item("OptM2M")
                        .NetWorth = dt.Rows(i).Item("NetWorth")
                        .CurrSpanMgn = dt.Rows(i).Item("CurrSpanMgn")
                        .CurrExpMgn = dt.Rows(i).Item("CurrExpMgn")
                        .TotalMgn = dt.Rows(i).Item("TotalMgn")
                        .IncDecMgn = dt.Rows(i).Item("IncDecMgn")
                    End With
                    ' A packet is full after every 150th row (i = 149, 299, ...).
                    If (i + 1) Mod 150 = 0 Then
                        ' A full packet that ends on the last row is not sent here; the final send
                        ' after the loop sends it with PktCount 0. With exactly 300 rows, the
                        ' packets carry 1 and then 0.
                        If i <> (dt.Rows.Count - 1) Then
                            Response.PktCount -= 1
                            SendData2Clients(Response, mdlStructures.MessageCodes.RALDAVEL_OPTION_FNO_M2M, SocketID)
                            ' A fresh array keeps rows from the packet just sent out of the next
                            ' one.
                            Response.stRaldavelOptionM2MDt = New mdlStructures.stRaldavelOptionM2MData(149) {}
                        End If
                    End If
                Next

                ' The last packet always carries 0, even with no rows. With zero rows the loop
                ' does not run and one packet of 150 empty records is sent.
                Response.PktCount = 0
                SendData2Clients(Response, mdlStructures.MessageCodes.RALDAVEL_OPTION_FNO_M2M, SocketID)
            Else
                ' The business layer's own message is sent back under the incoming code.
                SendErrorMsg(SocketID, FRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ' Errors here also reach the client as a fixed message under the request's code.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Option FNO M2M Report Request", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the real-time risk report from GetRealTimeRiskReport and streams it under
    ''' RALDAVEL_REAL_TIME_RISK in packets of 100 records. The countdown works as in the option FNO
    ''' M2M handler, e.g. 250 rows send packets carrying 2, 1 and 0.
    ''' </summary>
    Public Sub ProcessVellemexRealTimeRisk(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As mdlStructures.MessageCodes)

        Try

            Dim oClientPositionData As New mdlStructures.ClientPositionDataRequest
            oClientPositionData = DirectCast(Bytes2Struct(Bytes2Process, oClientPositionData.GetType), mdlStructures.ClientPositionDataRequest)
            Dim FRes As ClassLibrary.mdlStructure.FuncResponse

            FRes = g_oBusLogic.GetRealTimeRiskReport(oClientPositionData)

            If FRes.bStatus Then
                Dim dt As New DataTable
                dt = DirectCast(FRes.oRetObject, DataTable)
                Dim stSRealTime As New mdlStructures.stRealTimeRiskDataResponse
                ' 100 slots per packet; the slot and flush checks below must use the same size.
                stSRealTime.stSRealTime = New mdlStructures.stRealTimeRiskData(99) {}
                stSRealTime.Pktcount = Math.Ceiling(dt.Rows.Count / 100)
                Dim _PktCnt As Integer
                For i As Integer = 0 To dt.Rows.Count - 1
                    _PktCnt = i Mod 100
                    With stSRealTime.stSRealTime(_PktCnt)
                        ' The text fields are trimmed before they are stored; the numeric fields
                        ' are copied as they come.
                        .ClientCode = CStr(dt.Rows(i).Item("ClientCode")).Trim()
                        .ClientName = CStr(dt.Rows(i).Item("ClientName")).Trim()
                        .BranchName = CStr(dt.Rows(i).Item("BranchName")).Trim()
                        .BODHolding = dt.Rows(i).Item("BODHolding")
                        .BODLedger = dt.Rows(i).Item("BODLedger")
                        .NetLedgerBal = dt.Rows(i).Item("NetLedgerBal")
                        .NetHoldingValExDemat = dt.Rows(i).Item("NetHoldingValExDemat")
                        .DematHolding = dt.Rows(i).Item("DematHolding")
                        .FNOMargin = dt.Rows(i).Item("FNOMargin")
                        .NetFundShortage = dt.Rows(i).Item("NetFundShortage")
                        .RiskCoverageValue = dt.Rows(i).Item("RiskCoverageValue")
                        .RiskCoverPer = dt.Rows(i).Item("RiskCoverPer")
                        ' The two approved-stock columns may be absent from the table. In that
                        ' case the fields are set to 0 rather than throwing.
                        If (dt.Columns.IndexOf("ApprovedNetHoldingValue") <> -1) Then
                            .AprvdNetholdingVal = dt.Rows(i).Item("ApprovedNetHoldingValue")
                        Else
                            .AprvdNetholdingVal = 0
                        End If

                        If (dt.Columns.IndexOf("RiskCoverPerOnApprovedStock") <> -1) Then
                            .RiskCoverPerOnAprvdStk = dt.Rows(i).Item("RiskCoverPerOnApprovedStock")
                        Else
                            .RiskCoverPerOnAprvdStk = 0
                        End If
                    End With
                    ' Flushes after rows 99, 199, ... unless that row is the last one, which goes
                    ' out in the final send instead.
                    If (i + 1) Mod 100 = 0 Then
                        If i <> (dt.Rows.Count - 1) Then
                            stSRealTime.Pktcount -= 1
                            SendData2Clients(stSRealTime, mdlStructures.MessageCodes.RALDAVEL_REAL_TIME_RISK, SocketID)
                            stSRealTime.stSRealTime = New mdlStructures.stRealTimeRiskData(99) {}
                        End If
                    End If
                Next

                ' A Pktcount of 0 marks the final packet, which holds the remaining 1 to 100 rows,
                ' or none if the table was empty.
                stSRealTime.Pktcount = 0
                SendData2Clients(stSRealTime, mdlStructures.MessageCodes.RALDAVEL_REAL_TIME_RISK, SocketID)
            Else
                SendErrorMsg(SocketID, FRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Vellemex Real Time Risk", MsgCd)
        End Try

    End Sub

    ''' <summary>
    ''' Uses the same 150-record packet scheme as ProcessRaldavelOptionFNOM2MRequest, but with the
    ''' wider column set and the RALDAVEL_OPTION_FNO_M2M_New reply code.
    ''' </summary>
    Public Sub ProcessRaldavelOptionFNOM2MNewRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        ' Same flow as ProcessRaldavelOptionFNOM2MRequest, but it reads the FNO, forex, MCX and
        ' NCDEX columns from GetRaldavelOptionFNOM2MNewData.
        Try
            Dim FRes As ClassLibrary.mdlStructure.FuncResponse
            Dim oClientPosn As New mdlStructures.ClientPosnRequest
            oClientPosn = DirectCast(Bytes2Struct(Bytes2Process, oClientPosn.GetType), mdlStructures.ClientPosnRequest)
            FRes = g_oBusLogic.GetRaldavelOptionFNOM2MNewData(oClientPosn)
            If FRes.bStatus Then
                Dim dt As New DataTable
                dt = DirectCast(FRes.oRetObject, DataTable)
                Dim Response As New mdlStructures.stRaldavelOptionM2MResponse
                Response.stRaldavelOptionM2MDt = New mdlStructures.stRaldavelOptionM2MData(149) {}
                Response.PktCount = Math.Ceiling(dt.Rows.Count / 150)
                Dim _PktCnt As Integer
                For i As Integer = 0 To dt.Rows.Count - 1
                    _PktCnt = i Mod 150
                    With Response.stRaldavelOptionM2MDt(_PktCnt)

                        .ClientCode = dt.Rows(i).Item("ClientCode")
                        .BranchID = dt.Rows(i).Item("BranchID")
                        .BranchName = dt.Rows(i).Item("BranchName")
                        .RMName = dt.Rows(i).Item("RMName")
                        .LedBal = dt.Rows(i).Item("LedBal")
                        .StockVal = dt.Rows(i).Item("StockValue")
                        .NetWorth = dt.Rows(i).Item("NetWorth")
                        .FNOM2M = dt.Rows(i).Item("FNOM2M")
                        .FNOOptM2M = dt.Rows(i).Item("FNOOptM2M")
                        .FNOSpanMgn = dt.Rows(i).Item("FNOSpanMgn")
                        .FNOExpMgn = dt.Rows(i).Item("FNOExpMgn")
                        .TotalMgn = dt.Rows(i).Item("TotalMgn")
                        .IncDecMgn = dt.Rows(i).Item("IncDecMgn")
                        .PremiumDr = dt.Rows(i).Item("PremiumDr")
                        .PremiumCr = dt.Rows(i).Item("PremiumCr")
                        ' OptM2M is filled from the FXM2M column here, not from an OptM2M column.
                        .OptM2M = dt.Rows(i).Item("FXM2M")
                        .ForexOptM2M = dt.Rows(i).Item("ForexOptM2M")
                        .ForexPremDr = dt.Rows(i).Item("ForexPremDr")
                        .ForexPremCr = dt.Rows(i).Item("ForexPremCr")
                        .CurrSpanMgn = dt.Rows(i).Item("CurrSpanMgn")
                        .CurrExpMgn = dt.Rows(i).Item("CurrExpMgn")
                        .ForexTotMgn = dt.Rows(i).Item("ForexTotMgn")
                        .MCXM2M = dt.Rows(i).Item("MCXM2M")
                        .NCDEXM2M = dt.Rows(i).Item("NCDEXM2M")
                        .MCXOptMTM = dt.Rows(i).Item("MCXOptMTM")
                        .NCDEXOptMTM = dt.Rows(i).Item("NCDEXOptMTM")
                        .MCXOptBuyPremium = dt.Rows(i).Item("MCXOptBuyPremium")
                        .MCXOptSellPremium = dt.Rows(i).Item("MCXOptSellPremium")
                        .NCDEXOptBuyPremium = dt.Rows(i).Item("NCDEXOptBuyPremium")
                        .NCDEXOptSellPremium = dt.Rows(i).Item("NCDEXOptSellPremium")
                        .SpanMgnMCX = dt.Rows(i).Item("SpanMgnMCX")
                        .ExposureMgnMCX = dt.Rows(i).Item("ExposureMgnMCX")
                        .TotmgnMCX = dt.Rows(i).Item("TotmgnMCX")
                        .SpanmgnNCDEX = dt.Rows(i).Item("SpanmgnNCDEX")
                        .ExposuremgnNCDEX = dt.Rows(i).Item("ExposuremgnNCDEX")
                        .TotmgnNCDEX = dt.Rows(i).Item("TotmgnNCDEX")
                        .TendMgn = dt.Rows(i).Item("TendMgn")
                        .AddMgn = dt.Rows(i).Item("AddMgn")
                        .SpecialMgn = dt.Rows(i).Item("SpecialMgn")
                        ' AddExpMgn is optional. When the column is missing, the field keeps the
                        ' default of the freshly allocated array.
                        If (dt.Columns.IndexOf("AddExpMgn") <> -1) Then
                            .AddExpMgn = dt.Rows(i).Item("AddExpMgn")
                        End If
                    End With
                    If (i + 1) Mod 150 = 0 Then
                        If i <> (dt.Rows.Count - 1) Then
                            Response.PktCount -= 1
                            SendData2Clients(Response, mdlStructures.MessageCodes.RALDAVEL_OPTION_FNO_M2M_New, SocketID)
                            Response.stRaldavelOptionM2MDt = New mdlStructures.stRaldavelOptionM2MData(149) {}
                        End If
                    End If
                Next

                Response.PktCount = 0
                SendData2Clients(Response, mdlStructures.MessageCodes.RALDAVEL_OPTION_FNO_M2M_New, SocketID)
            Else
                SendErrorMsg(SocketID, FRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Option FNO M2M Report Request", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Same layout and packet scheme as the New handler. Only the data source and the
    ''' RALDAVEL_OPTION_FNO_M2M_NEW1 reply code differ.
    ''' </summary>
    Public Sub ProcessRaldavelOptionFNOM2MNew1Request(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Try
            Dim FRes As ClassLibrary.mdlStructure.FuncResponse
            Dim oClientPosn As New mdlStructures.ClientPosnRequest
            oClientPosn = DirectCast(Bytes2Struct(Bytes2Process, oClientPosn.GetType), mdlStructures.ClientPosnRequest)
            ' Only this data source differs from the New handler; the column-to-field mapping
            ' below matches it.
            FRes = g_oBusLogic.GetRaldavelOptionFNOM2MNew1Data(oClientPosn)
            If FRes.bStatus Then
                Dim dt As New DataTable
                dt = DirectCast(FRes.oRetObject, DataTable)
                Dim Response As New mdlStructures.stRaldavelOptionM2MResponse
                Response.stRaldavelOptionM2MDt = New mdlStructures.stRaldavelOptionM2MData(149) {}
                Response.PktCount = Math.Ceiling(dt.Rows.Count / 150)
                Dim _PktCnt As Integer
                For i As Integer = 0 To dt.Rows.Count - 1
                    _PktCnt = i Mod 150
                    With Response.stRaldavelOptionM2MDt(_PktCnt)

                        .ClientCode = dt.Rows(i).Item("ClientCode")
                        .BranchID = dt.Rows(i).Item("BranchID")
                        .BranchName = dt.Rows(i).Item("BranchName")
                        .RMName = dt.Rows(i).Item("RMName")
                        .LedBal = dt.Rows(i).Item("LedBal")
                        .StockVal = dt.Rows(i).Item("StockValue")
                        .NetWorth = dt.Rows(i).Item("NetWorth")
                        .FNOM2M = dt.Rows(i).Item("FNOM2M")
                        .FNOOptM2M = dt.Rows(i).Item("FNOOptM2M")
                        .FNOSpanMgn = dt.Rows(i).Item("FNOSpanMgn")
                        .FNOExpMgn = dt.Rows(i).Item("FNOExpMgn")
                        .TotalMgn = dt.Rows(i).Item("TotalMgn")
                        .IncDecMgn = dt.Rows(i).Item("IncDecMgn")
                        .PremiumDr = dt.Rows(i).Item("PremiumDr")
                        .PremiumCr = dt.Rows(i).Item("PremiumCr")
                        ' As in the New handler, OptM2M takes the FXM2M column.
                        .OptM2M = dt.Rows(i).Item("FXM2M")
                        .ForexOptM2M = dt.Rows(i).Item("ForexOptM2M")
                        .ForexPremDr = dt.Rows(i).Item("ForexPremDr")
                        .ForexPremCr = dt.Rows(i).Item("ForexPremCr")
                        .CurrSpanMgn = dt.Rows(i).Item("CurrSpanMgn")
                        .CurrExpMgn = dt.Rows(i).Item("CurrExpMgn")
                        .ForexTotMgn = dt.Rows(i).Item("ForexTotMgn")
                        .MCXM2M = dt.Rows(i).Item("MCXM2M")
                        .NCDEXM2M = dt.Rows(i).Item("NCDEXM2M")
                        .MCXOptMTM = dt.Rows(i).Item("MCXOptMTM")
                        .NCDEXOptMTM = dt.Rows(i).Item("NCDEXOptMTM")
                        .MCXOptBuyPremium = dt.Rows(i).Item("MCXOptBuyPremium")
                        .MCXOptSellPremium = dt.Rows(i).Item("MCXOptSellPremium")
                        .NCDEXOptBuyPremium = dt.Rows(i).Item("NCDEXOptBuyPremium")
                        .NCDEXOptSellPremium = dt.Rows(i).Item("NCDEXOptSellPremium")
                        .SpanMgnMCX = dt.Rows(i).Item("SpanMgnMCX")
                        .ExposureMgnMCX = dt.Rows(i).Item("ExposureMgnMCX")
                        .TotmgnMCX = dt.Rows(i).Item("TotmgnMCX")
                        .SpanmgnNCDEX = dt.Rows(i).Item("SpanmgnNCDEX")
                        .ExposuremgnNCDEX = dt.Rows(i).Item("ExposuremgnNCDEX")
                        .TotmgnNCDEX = dt.Rows(i).Item("TotmgnNCDEX")
                        .TendMgn = dt.Rows(i).Item("TendMgn")
                        .AddMgn = dt.Rows(i).Item("AddMgn")
                        .SpecialMgn = dt.Rows(i).Item("SpecialMgn")
                        ' A missing AddExpMgn column leaves the field at its default value.
                        If (dt.Columns.IndexOf("AddExpMgn") <> -1) Then
                            .AddExpMgn = dt.Rows(i).Item("AddExpMgn")
                        End If
                    End With
                    If (i + 1) Mod 150 = 0 Then
                        If i <> (dt.Rows.Count - 1) Then
                            Response.PktCount -= 1
                            SendData2Clients(Response, mdlStructures.MessageCodes.RALDAVEL_OPTION_FNO_M2M_NEW1, SocketID)
                            Response.stRaldavelOptionM2MDt = New mdlStructures.stRaldavelOptionM2MData(149) {}
                        End If
                    End If
                Next

                Response.PktCount = 0
                SendData2Clients(Response, mdlStructures.MessageCodes.RALDAVEL_OPTION_FNO_M2M_NEW1, SocketID)
            Else
                SendErrorMsg(SocketID, FRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Option FNO M2M Report Request", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Fetches the upper NBFC table and sends it whole through SendDt2Client, so it is chunked by
    ''' bytes rather than split into record packets.
    ''' </summary>
    Public Sub ProcessRaldavelNBFCReportupper(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)

        Try
            Dim dt As DataTable
            Dim oFIO As New ClassLibrary.clsFileIO
            Dim NBFCUpperRequest As New mdlStructures.ClientPosnRequest
            NBFCUpperRequest = DirectCast(Bytes2Struct(Bytes2Process, NBFCUpperRequest.GetType), mdlStructures.ClientPosnRequest)
            dt = New DataTable
            ' The result is used directly: the row count check below only tells an empty table
            ' apart from one with data.
            dt = g_oBusLogic.GetRaldavelNBFCReportUpper(NBFCUpperRequest)
            ' Both replies use the fixed RALDAVEL_NBFC_REPORT code, not Msgcd.
            If dt.Rows.Count >= 1 Then
                SendDt2Client(SocketID, dt, mdlStructures.MessageCodes.RALDAVEL_NBFC_REPORT)
            Else
                SendErrorMsg(SocketID, "No Data", mdlStructures.MessageCodes.RALDAVEL_NBFC_REPORT)
            End If
        Catch ex As Exception
            ' Failures here are only logged; no error reply is sent, unlike the M2M handlers.
            ErrorLog(ex)
        End Try

    End Sub
    ''' <summary>
    ''' This runs right after the upper part for the same request. Its replies use
    ''' RALDAVEL_NBFC_REPORT_LOWER so the client can tell the two tables apart.
    ''' </summary>
    Public Sub ProcessRaldavelNBFCReportlower(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)

        Try
            Dim dt As DataTable
            Dim oFIO As New ClassLibrary.clsFileIO
            Dim NBFCLowerRequest As New mdlStructures.ClientPosnRequest
            NBFCLowerRequest = DirectCast(Bytes2Struct(Bytes2Process, NBFCLowerRequest.GetType), mdlStructures.ClientPosnRequest)
            dt = New DataTable
            ' Same flow as the upper part, but with GetRaldavelNBFCReportLower.
            dt = g_oBusLogic.GetRaldavelNBFCReportLower(NBFCLowerRequest)
            If dt.Rows.Count >= 1 Then
                SendDt2Client(SocketID, dt, mdlStructures.MessageCodes.RALDAVEL_NBFC_REPORT_LOWER)
            Else
                SendErrorMsg(SocketID, "No Data", mdlStructures.MessageCodes.RALDAVEL_NBFC_REPORT_LOWER)
            End If
        Catch ex As Exception
            ' Only logged, so the client may get the upper reply without a lower one.
            ErrorLog(ex)
        End Try

    End Sub
    'Added for PML A Report
    Public Sub ProcessPML(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)

        ' Serves all four position upper report codes. Msgcd is passed to GetPMLA and also used as
        ' the reply code, so each request is answered under its own code.
        Try
            Dim dt As DataTable
            Dim oFIO As New ClassLibrary.clsFileIO
            Dim PMLARequest As New mdlStructures.PMLASTR
            ' The request layout here is PMLASTR, unlike the ClientPosnRequest that the other
            ' handlers use.
            PMLARequest = DirectCast(Bytes2Struct(Bytes2Process, PMLARequest.GetType), mdlStructures.PMLASTR)
            dt = New DataTable
            dt = g_oBusLogic.GetPMLA(PMLARequest, Msgcd)

            ' A Nothing result is treated like an empty table, so both send "No Data" instead of
            ' throwing.
            If Not IsNothing(dt) AndAlso dt.Rows.Count >= 1 Then
                SendDt2Client(SocketID, dt, Msgcd)
            Else
                SendErrorMsg(SocketID, "No Data", Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Replies always go out under RALDAVEL_POSITIONS_LOWER_REPORT, whatever code came in.
    ''' </summary>
    Public Sub ProcessPMLAlower(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)

        Try
            Dim dt As DataTable
            Dim oFIO As New ClassLibrary.clsFileIO
            Dim PMLALower As New mdlStructures.ClientPosnRequest
            PMLALower = DirectCast(Bytes2Struct(Bytes2Process, PMLALower.GetType), mdlStructures.ClientPosnRequest)
            dt = New DataTable
            ' The lower position table takes a ClientPosnRequest and no message code, unlike
            ' GetPMLA.
            dt = g_oBusLogic.GetPMLALower(PMLALower)
            If dt.Rows.Count >= 1 Then
                SendDt2Client(SocketID, dt, mdlStructures.MessageCodes.RALDAVEL_POSITIONS_LOWER_REPORT)
            Else
                SendErrorMsg(SocketID, "No Data", mdlStructures.MessageCodes.RALDAVEL_POSITIONS_LOWER_REPORT)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Serializes a DataTable with clsSendRecvDT.dt2bytes and sends the bytes as ByteData chunks of
    ''' 8000 bytes. Each chunk carries the total size, its byte count, a sequence number from 0 and
    ''' a completion flag.
    ''' </summary>
    Private Sub SendDt2Client(ByVal iSocketID As Integer, ByVal dt As DataTable, ByVal MsgCd As mdlStructures.MessageCodes)
        Try
            ' Each chunk sent is logged to logs\LargeDtSend.txt under the application's startup
            ' folder.
            Dim oWriteLog As New ClassLibrary.clsWriteLog(Application.StartupPath & "\logs\LargeDtSend.txt")
            Dim sMsg As String = Application.StartupPath
            If Not dt Is Nothing Then
                Dim oSendRecvDT As New ClassLibrary.clsSendRecvDT
                ' The True argument is passed as given; an empty result is reported below as a
                ' compression error.
                Dim bResArr() As Byte = oSendRecvDT.dt2bytes(DirectCast(dt, DataTable), True)

                If bResArr.Length > 0 Then

                    Dim iTotSize As Integer = bResArr.Length, iSeqNo As Integer = 0
                    Dim ii As Integer = 0

                    Dim bDataArr() As Byte = bResArr

                    Dim bADataArr() As Byte
                    Dim BData As New ClassLibrary.mdlCommon.ByteData
                    ' TotalSize is the full serialized length, and it is the same in every chunk.
                    BData.TotalSize = iTotSize

                    ' Uses <= rather than <. For a 20000-byte table, chunks start at 0, 8000 and
                    ' 16000 (8000, 8000 and 4000 bytes) and only the last sets SendComp. For
                    ' exactly 16000 bytes, a third chunk with NoOfBytes 0 is sent to carry
                    ' SendComp.
                    Do While ii <= bResArr.Length

                        ' A new 8000-byte buffer for every chunk, so Content is always 8000 bytes
                        ' and only the first NoOfBytes of them are data.
                        ReDim bADataArr(7999)
                        ' At most 8000, so the value fits in a Short.
                        BData.NoOfBytes = CShort(Math.Min(bADataArr.Length, bResArr.Length - ii))
                        Array.Copy(bDataArr, ii, bADataArr, 0, BData.NoOfBytes)
                        BData.SeqNo = iSeqNo
                        iSeqNo = iSeqNo + 1
                        ' The offset moves on before SendComp is computed, so the flag tests the
                        ' position after this chunk.
                        ii = ii + 8000
                        BData.Content = (bADataArr)
                        ' True only once the next offset is past the end of the data, which marks
                        ' this as the last chunk.
                        BData.SendComp = ii > bResArr.Length
                        ' Writes the time, sequence number, buffer size (always 8000) and total
                        ' length.
                        oWriteLog.Add(Now.ToString("HH:mm:ss.ffff") & "|" & BData.SeqNo & "," & bADataArr.Length & "," & bResArr.Length)
                        ' Every chunk goes out under the same message code, and ordering relies on
                        ' SeqNo.
                        SendMsg2Client(iSocketID, Struct2Bytes(BData), MsgCd)

                    Loop

                Else
                    ' Logs the message code as a number next to the error text.
                    ClassLibrary.mdlCommon.ErrorLog("Error in Compression : " & CStr(CUInt(MsgCd)))
                    SendErrorMsg(iSocketID, "Error in compression", MsgCd)
                End If
            Else
                ' Reached only if a caller passes Nothing. ProcessPML checks for Nothing before
                ' calling, and the other callers would throw on Rows.Count first.
                SendErrorMsg(iSocketID, "Database Error", MsgCd)
            End If

        Catch ex As Exception
            ' An exception partway through leaves the chunks already sent without a final SendComp
            ' chunk, and the client gets no error message.
            ErrorLog(ex)
        End Try
    End Sub

End Module
