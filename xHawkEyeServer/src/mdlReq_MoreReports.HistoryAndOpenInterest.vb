' Four request handlers send history and open-interest reports to a socket client. Each one asks
' g_oBusLogic for a DataTable, copies its rows into a fixed-size array inside a response
' structure, and streams those arrays through SendData2Clients in packets. PktCount starts as the
' number of packets the rows need and drops by one before each full packet is sent, so a packet's
' count says how many more will follow and the last one always carries 0. A segment or search
' string picks the response message code, while a failed business call or any exception sends
' SendErrorMsg under the incoming code. Option Strict Off lets Object cells be assigned straight
' into typed fields.
Option Strict Off
Option Explicit On

Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports ClientServer.mdlCommon


Partial Public Module mdlReq_MoreReports

    ''' <summary>
    ''' Sends branch-wise ledger balance history in packets of 200 rows, with the message code
    ''' chosen by the trimmed Segment.
    ''' </summary>
    Public Sub ProcessBrWiseledBalHistoryDetailsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Segment As String, ByVal Msgcd As MessageCodes)
        Try
            Dim ClientPosReq As New ClientPosnRequest
            ' Bytes2Struct fills the request from the raw bytes, and its result replaces the new
            ' instance, which only supplies the target type.
            ClientPosReq = Bytes2Struct(Bytes2Process, ClientPosReq.GetType)
            ' The Segment parameter overrides whatever the payload held, so the business query
            ' always uses the segment this handler was called for.
            ClientPosReq.Segment = Segment.Trim
            Dim oResult As FuncResponse = g_oBusLogic.GetBranchWiseledBalHistoryDetails(ClientPosReq)
            If oResult.bStatus Then
                Dim dt As DataTable
                dt = New DataTable
                dt = CType(oResult.oRetObject, DataTable)
                Dim stResp As stClLedBalHistoryResponse
                ' The array always holds 200 entries whatever the row count, so slots past the
                ' last row in the final packet keep default values.
                stResp.stLedBalData = New stClLedBalHistoryData(199) {}
                ' With 0 rows this gives 0, the loop never runs, and one all-default packet is
                ' still sent with 0 below; 400 rows give 2.
                stResp.Pktcount = CInt(Math.Ceiling(dt.Rows.Count / 200))

                For iRow As Integer = 0 To dt.Rows.Count - 1
                    ' The slot index wraps every 200 rows, so row 201 (iRow 200) lands in slot 0
                    ' of the next packet.
                    Dim i As Integer = iRow Mod 200
                    With stResp.stLedBalData(i)
                        .BranchCode = dt.Rows(iRow)("BranchCode").ToString.Trim
                        .ClientCode = dt.Rows(iRow)("ClientCode").ToString.Trim
                        ' These balance columns are optional, and a missing one leaves the field
                        ' at its default; present values are scaled by 100 to carry two implied
                        ' decimals, e.g. 1523.75 becomes 152375, while a DBNull cell makes CDbl
                        ' throw and ends the request in the Catch.
                        If dt.Columns.IndexOf("CashLedBal") <> -1 Then
                            .CashLedBal = CDbl(dt.Rows(iRow)("CashLedBal")) * 100
                        End If
                        If dt.Columns.IndexOf("FNOLedBal") <> -1 Then
                            .FNOLedBal = CDbl(dt.Rows(iRow)("FNOLedBal")) * 100
                        End If
                        If dt.Columns.IndexOf("Collateral") <> -1 Then
                            .CollateralLedBal = CDbl(dt.Rows(iRow)("Collateral")) * 100
                        End If
                        If dt.Columns.IndexOf("TotalLedBal") <> -1 Then
                            .TotalLedBal = CDbl(dt.Rows(iRow)("TotalLedBal")) * 100
                        End If
                        If dt.Columns.IndexOf("CurrencyLedBal") <> -1 Then
                            .CurrencyLedBal = CDbl(dt.Rows(iRow)("CurrencyLedBal")) * 100
                        End If
                        If dt.Columns.IndexOf("MCXCurrLedBal") <> -1 Then
                            .MCXCurrLedBal = CDbl(dt.Rows(iRow)("MCXCurrLedBal")) * 100
                        End If
                        If dt.Columns.IndexOf("MCXLedBal") <> -1 Then
                            .MCXLedBal = CDbl(dt.Rows(iRow)("MCXLedBal")) * 100
                        End If
                        If dt.Columns.IndexOf("NCDEXLedBal") <> -1 Then
                            .NCDEXLedBal = CDbl(dt.Rows(iRow)("NCDEXLedBal")) * 100
                        End If
                        ' BranchCode, ClientCode and DataDt are required, so if one is missing the
                        ' request fails with the generic error, possibly after earlier packets
                        ' were already sent.
                        .Datadt = dt.Rows(iRow)("DataDt")

                        ' A packet is sent early only when slot 199 is filled and more rows
                        ' follow. With 400 rows, iRow 199 sends with PktCount 1, but iRow 399 is
                        ' the last row, so its full array is left for the final send and goes out
                        ' with 0.
                        If (iRow + 1) Mod 200 = 0 Then
                            If iRow <> dt.Rows.Count - 1 Then
                                stResp.Pktcount = stResp.Pktcount - 1
                                ' The segment comparison is exact and case-sensitive, and a value
                                ' matching none of the five branches sends nothing, neither data
                                ' nor an error.
                                If Segment.Trim = "EQ" Then
                                    SendData2Clients(stResp, MessageCodes.Resp_BranchWiseRelCLLedBal_EQ, SocketID)
                                ElseIf Segment.Trim = "NSECurr" Then
                                    SendData2Clients(stResp, MessageCodes.Resp_BranchWiseRelCLLedBal_NSECurr, SocketID)
                                ElseIf Segment.Trim = "MCXCurr" Then
                                    SendData2Clients(stResp, MessageCodes.Resp_BranchWiseRelCLLedBal_MCXCurr, SocketID)
                                ElseIf Segment.Trim = "MCX" Then
                                    SendData2Clients(stResp, MessageCodes.Resp_BranchWiseRelCLLedBal_MCX, SocketID)
                                ElseIf Segment.Trim = "NCDEX" Then
                                    SendData2Clients(stResp, MessageCodes.Resp_BranchWiseRelCLLedBal_NCDEX, SocketID)
                                End If
                                ' A fresh array keeps rows from the packet just sent out of the
                                ' unused slots of a later, partly filled packet.
                                stResp.stLedBalData = New stClLedBalHistoryData(199) {}
                            End If
                        End If
                    End With
                Next
                ' The final packet is always sent, even for an empty table, so the client always
                ' receives a 0-count terminator.
                stResp.Pktcount = 0
                If Segment.Trim = "EQ" Then
                    SendData2Clients(stResp, MessageCodes.Resp_BranchWiseRelCLLedBal_EQ, SocketID)
                ElseIf Segment.Trim = "NSECurr" Then
                    SendData2Clients(stResp, MessageCodes.Resp_BranchWiseRelCLLedBal_NSECurr, SocketID)
                ElseIf Segment.Trim = "MCXCurr" Then
                    SendData2Clients(stResp, MessageCodes.Resp_BranchWiseRelCLLedBal_MCXCurr, SocketID)
                ElseIf Segment.Trim = "MCX" Then
                    SendData2Clients(stResp, MessageCodes.Resp_BranchWiseRelCLLedBal_MCX, SocketID)
                ElseIf Segment.Trim = "NCDEX" Then
                    SendData2Clients(stResp, MessageCodes.Resp_BranchWiseRelCLLedBal_NCDEX, SocketID)
                End If
            Else
                ' A business failure forwards its own message under the request's message code.
                SendErrorMsg(SocketID, oResult.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Request for Branch Wise Ledger Balance History  Details ", Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the list of available history dates for sSearchBy in packets of 50, putting each
    ''' Datadt value in the ExpiryDt field; the request bytes are not read.
    ''' </summary>
    Public Sub ProcessGetHistoryDatesRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sSearchBy As String, ByVal MsgCd As MessageCodes)
        Try

            Dim oResult As FuncResponse = g_oBusLogic.GetHistoryDates(sSearchBy)
            If oResult.bStatus Then
                Dim dt As DataTable
                dt = New DataTable
                dt = CType(oResult.oRetObject, DataTable)
                Dim stResp As stExpiryDate
                stResp.stExpData = New stExpData(49) {}
                ' For example, 120 dates give 3: packets go out after rows 50 and 100 with counts
                ' 2 and 1, and the last 20 dates go out with 0.
                stResp.PktCount = CInt(Math.Ceiling(dt.Rows.Count / 50))
                For iRow As Integer = 0 To dt.Rows.Count - 1
                    Dim i As Integer = iRow Mod 50
                    stResp.stExpData(i).ExpiryDt = dt.Rows(iRow)("Datadt")

                    If (iRow + 1) Mod 50 = 0 Then
                        If iRow <> dt.Rows.Count - 1 Then
                            stResp.PktCount = stResp.PktCount - 1
                            ' Search values ending in CL map to EOD codes and those ending in LB
                            ' to exchange LB codes, with bare "CL" and "LB" meaning NSE. Mixed
                            ' casings such as "NseCurrCL" and "NSECurrLB" must match exactly, and
                            ' an unmatched value sends nothing.
                            If sSearchBy.Trim = "CL" Then
                                SendData2Clients(stResp, MessageCodes.Resp_NSEEOD, SocketID)
                            ElseIf sSearchBy.Trim = "LB" Then
                                SendData2Clients(stResp, MessageCodes.Resp_NSEExchLB, SocketID)
                            ElseIf sSearchBy.Trim = "NSECurrLB" Then
                                SendData2Clients(stResp, MessageCodes.Resp_NSECurrExchLB, SocketID)
                            ElseIf sSearchBy.Trim = "MCXCurrLB" Then
                                SendData2Clients(stResp, MessageCodes.Resp_MCXCurrExchLB, SocketID)
                            ElseIf sSearchBy.Trim = "MCXLB" Then
                                SendData2Clients(stResp, MessageCodes.Resp_MCXExchLB, SocketID)
                            ElseIf sSearchBy.Trim = "NCDEXLB" Then
                                SendData2Clients(stResp, MessageCodes.Resp_NCDEXExchLB, SocketID)
                            ElseIf sSearchBy.Trim = "NseCurrCL" Then
                                SendData2Clients(stResp, MessageCodes.Resp_NseCurrEOD, SocketID)
                            ElseIf sSearchBy.Trim = "MCXCurrCL" Then
                                SendData2Clients(stResp, MessageCodes.Resp_MCXCurrEOD, SocketID)
                            ElseIf sSearchBy.Trim = "MCXCL" Then
                                SendData2Clients(stResp, MessageCodes.Resp_MCXEOD, SocketID)
                            ElseIf sSearchBy.Trim = "NCDEXCL" Then
                                SendData2Clients(stResp, MessageCodes.Resp_NCDEXEOD, SocketID)
                            End If
                            ' The array is reset so the final partial packet does not repeat dates
                            ' from this one in its trailing slots.
                            stResp.stExpData = New stExpData(49) {}
                        End If
                    End If
                Next
                stResp.PktCount = 0
                If sSearchBy.Trim = "CL" Then
                    SendData2Clients(stResp, MessageCodes.Resp_NSEEOD, SocketID)
                ElseIf sSearchBy.Trim = "LB" Then
                    SendData2Clients(stResp, MessageCodes.Resp_NSEExchLB, SocketID)
                ElseIf sSearchBy.Trim = "NSECurrLB" Then
                    SendData2Clients(stResp, MessageCodes.Resp_NSECurrExchLB, SocketID)
                ElseIf sSearchBy.Trim = "MCXCurrLB" Then
                    SendData2Clients(stResp, MessageCodes.Resp_MCXCurrExchLB, SocketID)
                ElseIf sSearchBy.Trim = "MCXLB" Then
                    SendData2Clients(stResp, MessageCodes.Resp_MCXExchLB, SocketID)
                ElseIf sSearchBy.Trim = "NCDEXLB" Then
                    SendData2Clients(stResp, MessageCodes.Resp_NCDEXExchLB, SocketID)
                ElseIf sSearchBy.Trim = "NseCurrCL" Then
                    SendData2Clients(stResp, MessageCodes.Resp_NseCurrEOD, SocketID)
                ElseIf sSearchBy.Trim = "MCXCurrCL" Then
                    SendData2Clients(stResp, MessageCodes.Resp_MCXCurrEOD, SocketID)
                ElseIf sSearchBy.Trim = "MCXCL" Then
                    SendData2Clients(stResp, MessageCodes.Resp_MCXEOD, SocketID)
                ElseIf sSearchBy.Trim = "NCDEXCL" Then
                    SendData2Clients(stResp, MessageCodes.Resp_NCDEXEOD, SocketID)
                End If

            Else
                SendErrorMsg(SocketID, oResult.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process get Client Postion History Dates Request", MsgCd)
        End Try

    End Sub

    ''' <summary>
    ''' Sends client position history scrip by scrip, 200 rows per packet, keeping the remaining
    ''' count in a local PktCount that is copied into stResp.Pktcount before each send.
    ''' </summary>
    Public Sub ProcessClientPosnHistoryRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Segment As String, ByVal MsgCd As MessageCodes)
        ' oResult is declared outside Try so the Catch can send its Msg; an exception raised
        ' before the business call returns leaves it as this newly constructed instance.
        Dim oResult As New FuncResponse
        Try

            Dim ClientPosReq As New ClientPosnRequest
            ClientPosReq = Bytes2Struct(Bytes2Process, ClientPosReq.GetType)
            ClientPosReq.Segment = Segment.Trim
            oResult = g_oBusLogic.GetClientPosnHistoryData(ClientPosReq)
            If oResult.bStatus Then
                Dim dt As DataTable
                dt = CType(oResult.oRetObject, DataTable)
                Dim PktCount As Integer
                Dim stResp As New stScripWiseQtyResponse
                PktCount = CInt(Math.Ceiling(dt.Rows.Count / 200))
                stResp.stScripData = New stScripWiseQtyData(199) {}
                For iRow As Integer = 0 To dt.Rows.Count - 1
                    Dim i As Integer = iRow Mod 200
                    With stResp.stScripData(i)
                        ' ClientCode, BranchID, ScripCodeNSE and SymbolSeries are required, since
                        ' CStr throws on DBNull and a missing column throws too; only ScripCode is
                        ' optional.
                        .ClientCode = CStr(dt.Rows(iRow)("ClientCode")).Trim
                        .BranchCode = CStr(dt.Rows(iRow)("BranchID")).Trim
                        If dt.Columns.IndexOf("ScripCode") <> -1 Then
                            .BSEScripCode = CStr(dt.Rows(iRow)("ScripCode"))
                        End If
                        .NSEScripCode = CStr(dt.Rows(iRow)("ScripCodeNSE")).Trim
                        .SymbolSeries = CStr(dt.Rows(iRow)("SymbolSeries")).Trim
                        .BOD = dt.Rows(iRow)("BOD")
                        ' Prices and rates are scaled by 10000 and values by 100, and CLng rounds
                        ' to the nearest integer, so BuyPrice 245.5 becomes 2455000 and BuyValue
                        ' 1234.567 becomes 123457.
                        .Rate = CLng(CDbl(dt.Rows(iRow)("Rate")) * 10000)
                        .BODValue = CLng(CDbl(dt.Rows(iRow)("BODValue")) * 100)

                        ' Quantities go through unscaled, converted from Object at runtime under
                        ' Option Strict Off.
                        .BuyQty = dt.Rows(iRow)("BuyQty")
                        .BuyPrice = CLng(CDbl(dt.Rows(iRow)("BuyPrice")) * 10000)
                        .BuyValue = CLng(CDbl(dt.Rows(iRow)("BuyValue")) * 100)
                        .SellQty = dt.Rows(iRow)("SellQty")
                        .SellPrice = CLng(CDbl(dt.Rows(iRow)("SellPrice")) * 10000)
                        .SellValue = CLng(CDbl(dt.Rows(iRow)("SellValue")) * 100)
                        .NetQty = dt.Rows(iRow)("NetQty")
                        .NetValue = CLng(CDbl(dt.Rows(iRow)("NetValue")) * 100)

                        If (iRow + 1) Mod 200 = 0 Then
                            If iRow <> dt.Rows.Count - 1 Then
                                PktCount = PktCount - 1
                                stResp.Pktcount = PktCount
                                ' This handler matches "NseCurr" rather than the "NSECurr" used
                                ' for ledger balances, and MCX maps to the _OTHER code, so callers
                                ' must pass exactly these strings.
                                If Segment.Trim = "EQ" Then
                                    SendData2Clients(stResp, MessageCodes.Resp_ScripWiseDailyRateHistory_EQ, SocketID)
                                ElseIf Segment.Trim = "NseCurr" Then
                                    SendData2Clients(stResp, MessageCodes.Resp_ScripWiseDailyRateHistory_Curr, SocketID)
                                ElseIf Segment.Trim = "MCXCurr" Then
                                    SendData2Clients(stResp, MessageCodes.Resp_ScripWiseDailyRateHistory_MCXCurr, SocketID)
                                ElseIf Segment.Trim = "MCX" Then
                                    SendData2Clients(stResp, MessageCodes.Resp_ScripWiseDailyRateHistory_OTHER, SocketID)
                                ElseIf Segment.Trim = "NCDEX" Then
                                    SendData2Clients(stResp, MessageCodes.Resp_ScripWiseDailyRateHistory_NCDEX, SocketID)
                                End If
                                stResp.stScripData = New stScripWiseQtyData(199) {}
                            End If
                        End If
                    End With
                Next
                ' The final packet always carries 0, so in the 450-row case it goes out
                ' with 0 after the counts 2 and 1.
                PktCount = 0
                stResp.Pktcount = PktCount
                If Segment.Trim = "EQ" Then
                    SendData2Clients(stResp, MessageCodes.Resp_ScripWiseDailyRateHistory_EQ, SocketID)
                ElseIf Segment.Trim = "NseCurr" Then
                    SendData2Clients(stResp, MessageCodes.Resp_ScripWiseDailyRateHistory_Curr, SocketID)
                ElseIf Segment.Trim = "MCXCurr" Then
                    SendData2Clients(stResp, MessageCodes.Resp_ScripWiseDailyRateHistory_MCXCurr, SocketID)
                ElseIf Segment.Trim = "MCX" Then
                    SendData2Clients(stResp, MessageCodes.Resp_ScripWiseDailyRateHistory_OTHER, SocketID)
                ElseIf Segment.Trim = "NCDEX" Then
                    SendData2Clients(stResp, MessageCodes.Resp_ScripWiseDailyRateHistory_NCDEX, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, oResult.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oResult.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends open interest per symbol in packets of 100 rows under a single message code; the
    ''' request bytes are not used.
    ''' </summary>
    Public Sub ProcessOpenInterestRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim oResult As FuncResponse = g_oBusLogic.GetOpenInterestData
            If oResult.bStatus Then
                Dim dt As New DataTable
                dt = CType(oResult.oRetObject, DataTable)
                Dim stResp As New stOpenInterestResponse
                stResp.stOIData = New stOpenInterestData(99) {}
                ' For example, 250 rows give 3: packets go out after rows 100 and 200 with counts
                ' 2 and 1, and the last 50 rows go out with 0.
                stResp.PktCount = CInt(Math.Ceiling(dt.Rows.Count / 100))
                For iRow As Integer = 0 To dt.Rows.Count - 1
                    Dim i As Integer = iRow Mod 100
                    With stResp.stOIData(i)
                        .SymbolSeries = dt.Rows(iRow)("Symbol").ToString.Trim
                        ' Symbol and CurrentOI are required, while the other three columns are
                        ' optional and default to 0. All four are scaled by 100, so a DiffPercent
                        ' of -3.25 is sent as -325.
                        .CurrentOI = CDbl(dt.Rows(iRow)("CurrentOI")) * 100
                        If dt.Columns.IndexOf("PreviousOI") <> -1 Then
                            .PreviousOI = CDbl(dt.Rows(iRow)("PreviousOI")) * 100
                        End If
                        If dt.Columns.IndexOf("IncDecOI") <> -1 Then
                            .IncDecOI = CDbl(dt.Rows(iRow)("IncDecOI")) * 100
                        End If
                        If dt.Columns.IndexOf("DiffPercent") <> -1 Then
                            .DiffPercent = CDbl(dt.Rows(iRow)("DiffPercent")) * 100
                        End If
                    End With

                    If (iRow + 1) Mod 100 = 0 Then
                        If iRow <> dt.Rows.Count - 1 Then
                            stResp.PktCount = stResp.PktCount - 1
                            SendData2Clients(stResp, MessageCodes.Resp_OpenInterest, SocketID)
                            ' The array is reset so leftover symbols from this packet cannot
                            ' appear in the final packet's unused slots.
                            stResp.stOIData = New stOpenInterestData(99) {}
                        End If
                    End If
                Next
                stResp.PktCount = 0
                SendData2Clients(stResp, MessageCodes.Resp_OpenInterest, SocketID)
            Else
                SendErrorMsg(SocketID, oResult.Msg, Msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            ' An exception logs the error and sends a generic message, but any packets already
            ' sent are not withdrawn.
            SendErrorMsg(SocketID, "Unable to Process Request for Open Interest ", Msgcd)
        End Try

    End Sub

End Module
