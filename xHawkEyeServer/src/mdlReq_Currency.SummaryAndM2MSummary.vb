' Answers three client requests for currency-segment summaries. Each handler decodes the raw
' request bytes into a ClientPosnRequest, asks g_oBusLogic for a DataTable, and streams the rows
' back to the requesting socket in fixed-size packets. Numeric values are converted with CDbl and
' multiplied by 100 before being copied into the response structures, and columns that a table may
' lack are copied only when present. PktCount on each packet holds how many packets are still to
' follow, so the last one always carries 0. A failed lookup or any exception is answered through
' SendErrorMsg under the caller's message code instead.
Imports ClassLibrary.mdlCommon
Imports xHawkEyeServer.mdlServer
Imports xHawkEyeServer.mdlCommon
Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeStructures.enuDataType

Imports ClientServer.mdlCommon
Partial Module mdlReq_Currency

#Region "Summary Process"

    ''' <summary>
    ''' Streams the ledger summary rows back in packets of up to 60 entries, each sent with the
    ''' CU_Currency_Summary code whatever MsgCd the request arrived with.
    ''' </summary>
    Public Sub ProcessCUNSECurrSummaryRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Int32, ByVal segment As String, ByVal MsgCd As MessageCodes)
        Dim oRetVal As New ClassLibrary.mdlStructure.FuncResponse
        Try

            Dim oNSESXSummaryReq As New ClientPosnRequest

            ' The request bytes must match the ClientPosnRequest layout, because Bytes2Struct maps
            ' them onto that type.
            oNSESXSummaryReq = Bytes2Struct(Bytes2Process, oNSESXSummaryReq.GetType)

            ' On success oRetObject is cast to a DataTable below. On failure only Msg is used, and
            ' it is forwarded to the client unchanged.
            oRetVal = g_oBusLogic.GetCurrencySummary(oNSESXSummaryReq)
            Dim oDatatable As New DataTable()
            If oRetVal.bStatus = True Then

                Dim oTable As New DataTable
                Dim Count As Integer

                oTable = CType(oRetVal.oRetObject, DataTable)
                Dim oLedgerSummaryRes As New stClSummaryDataResponse
                ' The array is sized to exactly 60 slots, matching the Mod 60 below, so the index
                ' stays in range for any row count.
                ReDim oLedgerSummaryRes.stSummData(59)
                ' Starts as the total number of packets. For example, 130 rows gives
                ' Ceiling(2.1667), which is 3, and 0 rows gives 0.
                oLedgerSummaryRes.PktCount = Math.Ceiling(oTable.Rows.Count / 60)
                For i As Integer = 0 To oTable.Rows.Count - 1
                    ' Gives the row's slot in the current packet. Rows 60 to 119 reuse slots 0 to
                    ' 59 after the array has been sent and replaced.
                    Count = i Mod 60
                    With oLedgerSummaryRes
                        .stSummData(Count).BranchID = oTable.Rows(i)("BranchId").ToString()
                        .stSummData(Count).BranchName = oTable.Rows(i)("BranchName").ToString()
                        .stSummData(Count).ClientCode = oTable.Rows(i)("ClientCode").ToString()
                        .stSummData(Count).ClientName = oTable.Rows(i)("ClientName").ToString()
                        ' Each amount is scaled by 100 before sending, so 12.34 becomes 1234. A
                        ' DBNull in any required column makes CDbl throw, which ends in the catch
                        ' below after any earlier packets have already gone out.
                        .stSummData(Count).BuyValue = CDbl(oTable.Rows(i)("BuyValue")) * 100
                        .stSummData(Count).SellValue = CDbl(oTable.Rows(i)("SellValue")) * 100
                        .stSummData(Count).LedgerBal = CDbl(oTable.Rows(i)("BOCurrency")) * 100
                        .stSummData(Count).ProfitLoss = CDbl(oTable.Rows(i)("ProfitLoss")) * 100
                        .stSummData(Count).NetTurnOver = CDbl(oTable.Rows(i)("NetTurnOver")) * 100
                        .stSummData(Count).TotalTurnOver = CDbl(oTable.Rows(i)("TotalTurnOver")) * 100
                        .stSummData(Count).NetLedger = CDbl(oTable.Rows(i)("NetLedBal")) * 100
                        ' Optional columns are looked up by name. When a column is absent, the
                        ' field keeps its default zero from the fresh array.
                        If oTable.Columns.IndexOf("SPANMgn") <> -1 Then .stSummData(Count).SPAN = CDbl(oTable.Rows(i)("SPANMgn")) * 100
                        If oTable.Columns.IndexOf("ExposureMgn") <> -1 Then .stSummData(Count).Exposure = CDbl(oTable.Rows(i)("ExposureMgn")) * 100
                        If oTable.Columns.IndexOf("totalMgn") <> -1 Then .stSummData(Count).TotalMgn = CDbl(oTable.Rows(i)("totalMgn")) * 100
                        If oTable.Columns.IndexOf("TDayBal") <> -1 Then .stSummData(Count).CombinedLed = CDbl(oTable.Rows(i)("TDayBal")) * 100

                    End With

                    ' A full packet is sent inside the loop only if more rows follow. When the row
                    ' count is an exact multiple of 60, the last full packet is left to the send
                    ' after the loop, so it gets PktCount 0.
                    If (i + 1) Mod 60 = 0 Then
                        If i <> oTable.Rows.Count - 1 Then
                            ' The count is decremented before sending, so the packet reports the
                            ' number still to come. With 130 rows, the first two packets go out
                            ' with 2 and 1, and the tail of 10 rows goes out with 0.
                            oLedgerSummaryRes.PktCount = oLedgerSummaryRes.PktCount - 1
                            SendData2Clients(oLedgerSummaryRes, MessageCodes.CU_Currency_Summary, SocketID)
                            ' A new zeroed array stops rows from the previous packet showing
                            ' through in the unfilled slots of a short final packet.
                            ReDim oLedgerSummaryRes.stSummData(59)
                        End If
                    End If
                Next
                ' The closing packet is always sent, even for an empty table. In that case it
                ' holds 60 default entries and PktCount 0, so the client still receives an end
                ' marker.
                oLedgerSummaryRes.PktCount = 0
                SendData2Clients(oLedgerSummaryRes, MessageCodes.CU_Currency_Summary, SocketID)
            Else

                ' The business-layer message goes back under the caller's own message code rather
                ' than the summary code.
                SendErrorMsg(SocketID, oRetVal.Msg, MsgCd)
            End If

        Catch ex As Exception
            ' Any exception is logged first, and then the client gets a fixed text in place of the
            ' exception detail.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process NSE-SX Summary Request", MsgCd)
        End Try

    End Sub
    ''' <summary>
    ''' Same packet scheme as the ledger summary, but with 50 entries per packet and the
    ''' CU_Currency_M2M_Summary code. Each row carries the M2M, option premium, obligation and
    ''' margin figures.
    ''' </summary>
    Public Sub ProcessCUCurrM2MSummary(ByVal Bytes2Process() As Byte, ByVal SocketID As Int32, ByVal segment As String, ByVal MsgCd As MessageCodes)
        Dim oRetVal As New ClassLibrary.mdlStructure.FuncResponse

        Try
            Dim oNSESXRequest As New ClientPosnRequest
            oNSESXRequest = Bytes2Struct(Bytes2Process, oNSESXRequest.GetType)

            oRetVal = g_oBusLogic.GetCurrM2MSummary(oNSESXRequest)
            If oRetVal.bStatus = True Then

                Dim oTable As New DataTable
                Dim Count As Integer
                oTable = CType(oRetVal.oRetObject, DataTable)
                Dim oSummaryM2MRes As New stCurrencyM2MSummaryResponse
                ReDim oSummaryM2MRes.M2MSUmmData(49)
                ' For example, 120 rows gives 3 packets holding 50, 50 and 20 rows, sent with
                ' PktCount 2, 1 and 0.
                oSummaryM2MRes.PktCount = Math.Ceiling(oTable.Rows.Count / 50)
                For i As Integer = 0 To oTable.Rows.Count - 1
                    ' The slot index wraps every 50 rows, in step with the 50-slot array and the
                    ' send test below.
                    Count = i Mod 50
                    With oSummaryM2MRes
                        .M2MSUmmData(Count).ClientCode = oTable.Rows(i)("ClientCode").ToString()
                        .M2MSUmmData(Count).ClientName = oTable.Rows(i)("ClientName").ToString()
                        .M2MSUmmData(Count).BranchID = oTable.Rows(i)("Branchid").ToString()
                        .M2MSUmmData(Count).BranchName = oTable.Rows(i)("BranchName").ToString()
                        .M2MSUmmData(Count).CustCode = oTable.Rows(i)("CustCode").ToString()
                        .M2MSUmmData(Count).CULedBal = CDbl(oTable.Rows(i)("CULedBal")) * 100
                        .M2MSUmmData(Count).InitSPANMgn = CDbl(oTable.Rows(i)("InitSPANMgn")) * 100
                        ' The exposure and total margin columns are optional, but the SPAN columns
                        ' and IncDecSPANMgn are read unconditionally, so their absence raises an
                        ' exception.
                        If oTable.Columns.IndexOf("InitExpMgn") <> -1 Then .M2MSUmmData(Count).InitExpMgn = CDbl(oTable.Rows(i)("InitExpMgn")) * 100
                        If oTable.Columns.IndexOf("InitTotMgn") <> -1 Then .M2MSUmmData(Count).InitTotMgn = CDbl(oTable.Rows(i)("InitTotMgn")) * 100
                        .M2MSUmmData(Count).CurrencyM2M = CDbl(oTable.Rows(i)("CurrencyMTM")) * 100
                        .M2MSUmmData(Count).OptBuyPrem = CDbl(oTable.Rows(i)("OptBuyPrem")) * 100
                        .M2MSUmmData(Count).OptSellPrem = CDbl(oTable.Rows(i)("OptSellPrem")) * 100
                        .M2MSUmmData(Count).OptBSPrem = CDbl(oTable.Rows(i)("OptBSPrem")) * 100
                        .M2MSUmmData(Count).DayObligation = CDbl(oTable.Rows(i)("DayObligation")) * 100
                        .M2MSUmmData(Count).TodaysSPANMgn = CDbl(oTable.Rows(i)("TodaysSPANMgn")) * 100
                        If oTable.Columns.IndexOf("TodaysExpMgn") <> -1 Then .M2MSUmmData(Count).TodaysExpMgn = CDbl(oTable.Rows(i)("TodaysExpMgn")) * 100
                        If oTable.Columns.IndexOf("TodaysTotMgn") <> -1 Then .M2MSUmmData(Count).TodaysTotMgn = CDbl(oTable.Rows(i)("TodaysTotMgn")) * 100
                        ' IncDecMargin is filled from the IncDecSPANMgn column.
                        .M2MSUmmData(Count).IncDecMargin = CDbl(oTable.Rows(i)("IncDecSPANMgn")) * 100
                        If oTable.Columns.IndexOf("IncDecExpMargin") <> -1 Then .M2MSUmmData(Count).IncDecExpMargin = CDbl(oTable.Rows(i)("IncDecExpMargin")) * 100
                        If oTable.Columns.IndexOf("IncDecTotMargin") <> -1 Then .M2MSUmmData(Count).IncDecTotMargin = CDbl(oTable.Rows(i)("IncDecTotMargin")) * 100
                        .M2MSUmmData(Count).NetObligation = CDbl(oTable.Rows(i)("NetObligation")) * 100
                        .M2MSUmmData(Count).OptM2M = CDbl(oTable.Rows(i)("OptMTM")) * 100
                        If oTable.Columns.IndexOf("OptLiqValue") <> -1 Then .M2MSUmmData(Count).OptLiqValue = CDbl(oTable.Rows(i)("OptLiqValue")) * 100
                        If oTable.Columns.IndexOf("Collateral") <> -1 Then .M2MSUmmData(Count).Collateral = CDbl(oTable.Rows(i)("Collateral")) * 100
                        ' The percentage columns are also scaled by 100, like the money values.
                        If oTable.Columns.IndexOf("M2MPerc") <> -1 Then .M2MSUmmData(Count).M2MPerc = CDbl(oTable.Rows(i)("M2MPerc")) * 100
                        If oTable.Columns.IndexOf("MgnPerc") <> -1 Then .M2MSUmmData(Count).MgnPerc = CDbl(oTable.Rows(i)("MgnPerc")) * 100
                        If oTable.Columns.IndexOf("TDayBal") <> -1 Then .M2MSUmmData(Count).TDayBal = CDbl(oTable.Rows(i)("TDayBal")) * 100
                        If oTable.Columns.IndexOf("Unclearchq") <> -1 Then .M2MSUmmData(Count).Unclearchq = CDbl(oTable.Rows(i)("Unclearchq")) * 100
                        If oTable.Columns.IndexOf("Shortfall") <> -1 Then .M2MSUmmData(Count).Shortfall = CDbl(oTable.Rows(i)("Shortfall")) * 100
                        If oTable.Columns.IndexOf("CollAHC") <> -1 Then .M2MSUmmData(Count).CollAHC = CDbl(oTable.Rows(i)("CollAHC")) * 100
                        ' Total comes from the LedBal+CollAHC column here. The BSE-SX handler
                        ' reads it from Led+Coll instead.
                        If oTable.Columns.IndexOf("LedBal+CollAHC") <> -1 Then .M2MSUmmData(Count).Total = CDbl(oTable.Rows(i)("LedBal+CollAHC")) * 100
                    End With
                    ' Every 50th row fills the array, and it is flushed only when rows remain
                    ' after it.
                    If (i + 1) Mod 50 = 0 Then
                        If i <> oTable.Rows.Count - 1 Then
                            oSummaryM2MRes.PktCount = oSummaryM2MRes.PktCount - 1
                            SendData2Clients(oSummaryM2MRes, MessageCodes.CU_Currency_M2M_Summary, SocketID)

                            ' Replacing the array clears every slot, including optional fields
                            ' that the next rows may not set.
                            ReDim oSummaryM2MRes.M2MSUmmData(49)
                        End If
                    End If
                Next
                ' Marks the last packet. Any slots it does not use keep their default values.
                oSummaryM2MRes.PktCount = 0
                SendData2Clients(oSummaryM2MRes, MessageCodes.CU_Currency_M2M_Summary, SocketID)
            Else

                SendErrorMsg(SocketID, oRetVal.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to M2M Process NSE-SX Summary Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors ProcessCUCurrM2MSummary field for field, with three differences. It uses
    ''' GetBSESXM2MSummary, reads Total from the Led+Coll column, and replies with the
    ''' BSE_SX_M2M_Summary code.
    ''' </summary>
    Public Sub ProcessBSESXM2MSummary(ByVal Bytes2Process() As Byte, ByVal SocketID As Int32, ByVal segment As String, ByVal MsgCd As MessageCodes)
        Dim oRetVal As New ClassLibrary.mdlStructure.FuncResponse

        Try
            Dim oNSESXRequest As New ClientPosnRequest
            oNSESXRequest = Bytes2Struct(Bytes2Process, oNSESXRequest.GetType)

            ' Only the business call differs. The request is still decoded as a ClientPosnRequest.
            oRetVal = g_oBusLogic.GetBSESXM2MSummary(oNSESXRequest)
            If oRetVal.bStatus = True Then
                Dim oTable As New DataTable
                Dim Count As Integer
                oTable = CType(oRetVal.oRetObject, DataTable)
                Dim oSummaryM2MRes As New stCurrencyM2MSummaryResponse
                ReDim oSummaryM2MRes.M2MSUmmData(49)
                oSummaryM2MRes.PktCount = Math.Ceiling(oTable.Rows.Count / 50)
                For i As Integer = 0 To oTable.Rows.Count - 1
                    Count = i Mod 50
                    With oSummaryM2MRes
                        .M2MSUmmData(Count).ClientCode = oTable.Rows(i)("ClientCode").ToString()
                        .M2MSUmmData(Count).ClientName = oTable.Rows(i)("ClientName").ToString()
                        .M2MSUmmData(Count).BranchID = oTable.Rows(i)("Branchid").ToString()
                        .M2MSUmmData(Count).BranchName = oTable.Rows(i)("BranchName").ToString()
                        .M2MSUmmData(Count).CustCode = oTable.Rows(i)("CustCode").ToString()
                        .M2MSUmmData(Count).CULedBal = CDbl(oTable.Rows(i)("CULedBal")) * 100
                        .M2MSUmmData(Count).InitSPANMgn = CDbl(oTable.Rows(i)("InitSPANMgn")) * 100
                        If oTable.Columns.IndexOf("InitExpMgn") <> -1 Then .M2MSUmmData(Count).InitExpMgn = CDbl(oTable.Rows(i)("InitExpMgn")) * 100
                        If oTable.Columns.IndexOf("InitTotMgn") <> -1 Then .M2MSUmmData(Count).InitTotMgn = CDbl(oTable.Rows(i)("InitTotMgn")) * 100
                        .M2MSUmmData(Count).CurrencyM2M = CDbl(oTable.Rows(i)("CurrencyMTM")) * 100
                        .M2MSUmmData(Count).OptBuyPrem = CDbl(oTable.Rows(i)("OptBuyPrem")) * 100
                        .M2MSUmmData(Count).OptSellPrem = CDbl(oTable.Rows(i)("OptSellPrem")) * 100
                        .M2MSUmmData(Count).OptBSPrem = CDbl(oTable.Rows(i)("OptBSPrem")) * 100
                        .M2MSUmmData(Count).DayObligation = CDbl(oTable.Rows(i)("DayObligation")) * 100
                        .M2MSUmmData(Count).TodaysSPANMgn = CDbl(oTable.Rows(i)("TodaysSPANMgn")) * 100
                        If oTable.Columns.IndexOf("TodaysExpMgn") <> -1 Then .M2MSUmmData(Count).TodaysExpMgn = CDbl(oTable.Rows(i)("TodaysExpMgn")) * 100
                        If oTable.Columns.IndexOf("TodaysTotMgn") <> -1 Then .M2MSUmmData(Count).TodaysTotMgn = CDbl(oTable.Rows(i)("TodaysTotMgn")) * 100
                        .M2MSUmmData(Count).IncDecMargin = CDbl(oTable.Rows(i)("IncDecSPANMgn")) * 100
                        If oTable.Columns.IndexOf("IncDecExpMargin") <> -1 Then .M2MSUmmData(Count).IncDecExpMargin = CDbl(oTable.Rows(i)("IncDecExpMargin")) * 100
                        If oTable.Columns.IndexOf("IncDecTotMargin") <> -1 Then .M2MSUmmData(Count).IncDecTotMargin = CDbl(oTable.Rows(i)("IncDecTotMargin")) * 100
                        .M2MSUmmData(Count).NetObligation = CDbl(oTable.Rows(i)("NetObligation")) * 100
                        .M2MSUmmData(Count).OptM2M = CDbl(oTable.Rows(i)("OptMTM")) * 100
                        If oTable.Columns.IndexOf("OptLiqValue") <> -1 Then .M2MSUmmData(Count).OptLiqValue = CDbl(oTable.Rows(i)("OptLiqValue")) * 100
                        If oTable.Columns.IndexOf("Collateral") <> -1 Then .M2MSUmmData(Count).Collateral = CDbl(oTable.Rows(i)("Collateral")) * 100
                        ' This table names the combined ledger and collateral column Led+Coll, and
                        ' it fills the same Total field.
                        If oTable.Columns.IndexOf("Led+Coll") <> -1 Then .M2MSUmmData(Count).Total = CDbl(oTable.Rows(i)("Led+Coll")) * 100
                        If oTable.Columns.IndexOf("M2MPerc") <> -1 Then .M2MSUmmData(Count).M2MPerc = CDbl(oTable.Rows(i)("M2MPerc")) * 100
                        If oTable.Columns.IndexOf("MgnPerc") <> -1 Then .M2MSUmmData(Count).MgnPerc = CDbl(oTable.Rows(i)("MgnPerc")) * 100
                        If oTable.Columns.IndexOf("TDayBal") <> -1 Then .M2MSUmmData(Count).TDayBal = CDbl(oTable.Rows(i)("TDayBal")) * 100
                        If oTable.Columns.IndexOf("Unclearchq") <> -1 Then .M2MSUmmData(Count).Unclearchq = CDbl(oTable.Rows(i)("Unclearchq")) * 100
                        ' The shortfall column is looked up here under the spelling ShortFall.
                        If oTable.Columns.IndexOf("ShortFall") <> -1 Then .M2MSUmmData(Count).Shortfall = CDbl(oTable.Rows(i)("ShortFall")) * 100
                        If oTable.Columns.IndexOf("CollAHC") <> -1 Then .M2MSUmmData(Count).CollAHC = CDbl(oTable.Rows(i)("CollAHC")) * 100


                    End With
                    ' Flushes each full 50-entry packet except the one holding the final row.
                    If (i + 1) Mod 50 = 0 Then
                        If i <> oTable.Rows.Count - 1 Then
                            oSummaryM2MRes.PktCount = oSummaryM2MRes.PktCount - 1
                            SendData2Clients(oSummaryM2MRes, MessageCodes.BSE_SX_M2M_Summary, SocketID)

                            ReDim oSummaryM2MRes.M2MSUmmData(49)
                        End If
                    End If
                Next
                ' The closing send with PktCount 0 happens for every successful call, including
                ' one that returned no rows.
                oSummaryM2MRes.PktCount = 0
                SendData2Clients(oSummaryM2MRes, MessageCodes.BSE_SX_M2M_Summary, SocketID)

            Else

                SendErrorMsg(SocketID, oRetVal.Msg, MsgCd)
            End If
        Catch ex As Exception
            ' Logged, then answered with a fixed BSE-SX message under the request's MsgCd.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to M2M Process BSE-SX Summary Request", MsgCd)
        End Try
    End Sub

#End Region
End Module
