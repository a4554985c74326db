' Handles three commodity summary requests from a client socket. Each handler decodes the raw
' request bytes into a ClientPosnRequest, asks g_oBusLogic for a DataTable, and streams the rows
' back to the same socket as fixed-size arrays of structs: 80 rows per packet in the first handler
' and 150 in the other two. Most numeric columns are multiplied by 100 before packing, and text
' columns are copied with ToString. When packets are sent, each intermediate packet carries a
' Pktcount that counts down, and the closing packet carries 0. A failed business call, or any
' exception, is answered with an error message under the request's own message code.
Option Strict Off
Option Explicit On

Imports PointerStructures.Structures.Pointer_Common
Imports xHawkEyeStructures.mdlStructures
Imports ClientServer.mdlCommon
Imports xHawkEyeStructures.mdlStructMCX
Imports xHawkEyeDataLayer.DataLayer
Imports ClassLibrary.mdlStructure
Imports ClassLibrary.mdlCommon
Imports xHawkEyeStructures

Partial Module mdlReq_MCXNCDEX
    ''' <summary>
    ''' Answers a combined MCX/NCDEX summary request. On success, packets are sent only when
    ''' sSegType trims to "NB". With any other value the rows are still read and packed, but nothing
    ''' is sent and no error message is sent either.
    ''' </summary>
    Public Sub ProcessNseBseCommSummaryRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sSegType As String, ByVal MsgCd As MessageCodes)
        Try
            Dim objResponse As New FuncResponse
            Dim lconfigReq As New ClientPosnRequest
            ' Bytes2Struct rebuilds the request from the received bytes. The New ClientPosnRequest
            ' only supplies the type to decode into.
            lconfigReq = Bytes2Struct(Bytes2Process, lconfigReq.GetType)
            ' bStatus decides the path: either oRetObject is packed as rows, or Msg is relayed as
            ' the error text.
            objResponse = g_oBusLogic.GetNseBseCommSummary(lconfigReq)
            Dim dtTemp As New DataTable
            If objResponse.bStatus Then
                Dim dtResult As New System.Data.DataTable
                ' Option Strict Off lets the Object in oRetObject be assigned to a DataTable
                ' without a cast. If it holds another type, the assignment throws and the Catch
                ' sends the generic error.
                dtResult = objResponse.oRetObject
                Dim nsedata As New stElmeVexCombinedSummaryResponse()
                ' The packet buffer has 80 slots (indices 0 to 79). Each row goes to slot i Mod
                ' 80, so rows after the first packet reuse the slots of a freshly allocated
                ' buffer.
                nsedata.stCombinedSummData = New stElmeVexCombinedSummaryData(79) {}
                ' Pktcount starts at the number of packets needed and counts down. Example: 170
                ' rows gives Ceiling(2.125) = 3. The sends after rows 80 and 160 carry 2 and 1.
                ' The final send carries 0, with rows 161 to 170 in slots 0 to 9 and default
                ' structs in slots 10 to 79.
                nsedata.Pktcount = CInt(Math.Ceiling(dtResult.Rows.Count / 80))
                For i As Integer = 0 To dtResult.Rows.Count - 1
                    ' Slot within the current packet. For example, i = 84 (row 85) lands in slot 4
                    ' of the second packet.
                    Dim s As Integer = i Mod 80

                    ' Columns read without an IndexOf check must exist, because a missing column
                    ' makes Item throw. A DBNull value makes CDbl throw. Both end in the Catch.
                    nsedata.stCombinedSummData(s).BranchID = dtResult.Rows(i).Item("BranchId").ToString()
                    ' BranchName is the only optional column given an explicit fallback. The other
                    ' optional fields below keep the struct's default value when their column is
                    ' absent.
                    If (Not dtResult.Columns.IndexOf("BranchName") = -1) Then nsedata.stCombinedSummData(s).BranchName = dtResult.Rows(i).Item("BranchName").ToString() Else nsedata.stCombinedSummData(s).BranchName = ""
                    nsedata.stCombinedSummData(s).ClientCode = dtResult.Rows(i).Item("ClientCode").ToString()
                    nsedata.stCombinedSummData(s).ClientName = dtResult.Rows(i).Item("ClientName").ToString()
                    ' Amounts are multiplied by 100 before packing, so 1234.56 is sent as 123456.
                    nsedata.stCombinedSummData(s).MCXDrCr = CDbl(dtResult.Rows(i).Item("MCXDrCr")) * 100
                    nsedata.stCombinedSummData(s).NCDEXDrCr = CDbl(dtResult.Rows(i).Item("NCDEXDrCr")) * 100
                    nsedata.stCombinedSummData(s).FinalDrCr = CDbl(dtResult.Rows(i).Item("FinalDrCr")) * 100
                    nsedata.stCombinedSummData(s).UncLear = CDbl(dtResult.Rows(i).Item("UncLear")) * 100
                    nsedata.stCombinedSummData(s).Collateral = CDbl(dtResult.Rows(i).Item("Collateral")) * 100
                    If (Not dtResult.Columns.IndexOf("CollateralAHC") = -1) Then nsedata.stCombinedSummData(s).CollAHC = CDbl(dtResult.Rows(i).Item("CollateralAHC")) * 100
                    nsedata.stCombinedSummData(s).OverallDrCr = CDbl(dtResult.Rows(i).Item("OverallDrCr")) * 100
                    nsedata.stCombinedSummData(s).SPANReq = CDbl(dtResult.Rows(i).Item("SPANReq")) * 100
                    nsedata.stCombinedSummData(s).ExposureReq = CDbl(dtResult.Rows(i).Item("ExposureReq")) * 100
                    nsedata.stCombinedSummData(s).TotalMgnReq = CDbl(dtResult.Rows(i).Item("TotalMgnReq")) * 100
                    nsedata.stCombinedSummData(s).ExpNoOfTimes = CDbl(dtResult.Rows(i).Item("ExpNoOfTimes")) * 100
                    nsedata.stCombinedSummData(s).M2M = CDbl(dtResult.Rows(i).Item("M2M")) * 100
                    nsedata.stCombinedSummData(s).M2MPerC = CDbl(dtResult.Rows(i).Item("M2MPerC")) * 100
                    If (Not dtResult.Columns.IndexOf("MarginPerc") = -1) Then nsedata.stCombinedSummData(s).MarginPerC = CDbl(dtResult.Rows(i).Item("MarginPerc")) * 100
                    If (Not dtResult.Columns.IndexOf("SHORTAGE") = -1) Then nsedata.stCombinedSummData(s).ShortMargin = CDbl(dtResult.Rows(i).Item("SHORTAGE")) * 100
                    If (Not dtResult.Columns.IndexOf("ADDMGN") = -1) Then nsedata.stCombinedSummData(s).ADDMGN = CDbl(dtResult.Rows(i).Item("ADDMGN")) * 100
                    If (Not dtResult.Columns.IndexOf("TenderMGN") = -1) Then nsedata.stCombinedSummData(s).TenderMGN = CDbl(dtResult.Rows(i).Item("TenderMGN")) * 100
                    If (Not dtResult.Columns.IndexOf("SpecialMGN") = -1) Then nsedata.stCombinedSummData(s).SpecialMGN = CDbl(dtResult.Rows(i).Item("SpecialMGN")) * 100
                    nsedata.stCombinedSummData(s).Remarks = dtResult.Rows(i).Item("Remarks").ToString()
                    If (Not dtResult.Columns.IndexOf("MCXMGN") = -1) Then nsedata.stCombinedSummData(s).MCXMgn = CDbl(dtResult.Rows(i).Item("MCXMGN")) * 100
                    If (Not dtResult.Columns.IndexOf("NCDEXMGN") = -1) Then nsedata.stCombinedSummData(s).NCDEXMgn = CDbl(dtResult.Rows(i).Item("NCDEXMGN")) * 100
                    If (Not dtResult.Columns.IndexOf("IncDecMgn") = -1) Then nsedata.stCombinedSummData(s).IncDecMgn = CDbl(dtResult.Rows(i).Item("IncDecMgn")) * 100
                    If (Not dtResult.Columns.IndexOf("MCXTotMgn") = -1) Then nsedata.stCombinedSummData(s).MCXTotMgn = CDbl(dtResult.Rows(i).Item("MCXTotMgn")) * 100
                    If (Not dtResult.Columns.IndexOf("NCDEXTotMgn") = -1) Then nsedata.stCombinedSummData(s).NCDEXTotMgn = CDbl(dtResult.Rows(i).Item("NCDEXTotMgn")) * 100
                    If (Not dtResult.Columns.IndexOf("SHORTAGEEXCLUDINGCOLLATERAL") = -1) Then nsedata.stCombinedSummData(s).ShorExcCollat = CDbl(dtResult.Rows(i).Item("SHORTAGEEXCLUDINGCOLLATERAL")) * 100
                    ' From ChequeReceived onward, the Double fields are copied without the factor
                    ' of 100, unlike the fields above.
                    If (Not dtResult.Columns.IndexOf("ChequeReceived") = -1) Then nsedata.stCombinedSummData(s).ChqRecd = CDbl(dtResult.Rows(i).Item("ChequeReceived"))
                    If (Not dtResult.Columns.IndexOf("MCXMTM") = -1) Then nsedata.stCombinedSummData(s).MCXMTM = CDbl(dtResult.Rows(i).Item("MCXMTM"))
                    If (Not dtResult.Columns.IndexOf("NCDEXMTM") = -1) Then nsedata.stCombinedSummData(s).NCDEXMTM = CDbl(dtResult.Rows(i).Item("NCDEXMTM"))
                    If (Not dtResult.Columns.IndexOf("FinalDrCrColl") = -1) Then nsedata.stCombinedSummData(s).FinalDrCrColl = CDbl(dtResult.Rows(i).Item("FinalDrCrColl"))
                    If (Not dtResult.Columns.IndexOf("FamilyCode") = -1) Then nsedata.stCombinedSummData(s).FamilyCode = dtResult.Rows(i).Item("FamilyCode").ToString()
                    ' These columns go through CLng without scaling. CLng rounds to the nearest
                    ' whole number, with halves going to the even value, so 12.5 becomes 12 and
                    ' 13.5 becomes 14.
                    If (Not dtResult.Columns.IndexOf("OptLiqVal") = -1) Then nsedata.stCombinedSummData(s).OptLiqVal = CLng(dtResult.Rows(i).Item("OptLiqVal"))
                    If (Not dtResult.Columns.IndexOf("BKDPL") = -1) Then nsedata.stCombinedSummData(s).BKDPL = CLng(dtResult.Rows(i).Item("BKDPL"))
                    ' The MTM column fills BKDM2M, which is a different field from M2M, filled
                    ' from the M2M column earlier.
                    If (Not dtResult.Columns.IndexOf("MTM") = -1) Then nsedata.stCombinedSummData(s).BKDM2M = CLng(dtResult.Rows(i).Item("MTM"))
                    If (Not dtResult.Columns.IndexOf("BODOpeningBal") = -1) Then nsedata.stCombinedSummData(s).BODOpeningBal = CLng(dtResult.Rows(i).Item("BODOpeningBal"))
                    If (Not dtResult.Columns.IndexOf("OptBSPrem") = -1) Then nsedata.stCombinedSummData(s).OptBSPrem = CLng(dtResult.Rows(i).Item("OptBSPrem"))
                    If (Not dtResult.Columns.IndexOf("InitSpanMgn") = -1) Then nsedata.stCombinedSummData(s).InitSpnMgn = CLng(dtResult.Rows(i).Item("InitSpanMgn"))
                    If (Not dtResult.Columns.IndexOf("InitExpMgn") = -1) Then nsedata.stCombinedSummData(s).InitExpMgn = CLng(dtResult.Rows(i).Item("InitExpMgn"))
                    If (Not dtResult.Columns.IndexOf("InitTotalMgn") = -1) Then nsedata.stCombinedSummData(s).InitTotMgn = CLng(dtResult.Rows(i).Item("InitTotalMgn"))
                    If (Not dtResult.Columns.IndexOf("OptionLiqVal") = -1) Then nsedata.stCombinedSummData(s).OptionLiqVal = CLng(dtResult.Rows(i).Item("OptionLiqVal"))
                    If (Not dtResult.Columns.IndexOf("OptionBuyPremium") = -1) Then nsedata.stCombinedSummData(s).OptionBuyPrem = CLng(dtResult.Rows(i).Item("OptionBuyPremium"))
                    If (Not dtResult.Columns.IndexOf("OptionSellPremium") = -1) Then nsedata.stCombinedSummData(s).OptionSellPrem = CLng(dtResult.Rows(i).Item("OptionSellPremium"))
                    ' The buffer is full after every 80th row (i = 79, 159, and so on). It is sent
                    ' here only if more rows follow. A buffer that fills exactly on the last row
                    ' is left for the closing send with Pktcount 0.
                    If ((i + 1) Mod 80 = 0) Then
                        If Not (i = (dtResult.Rows.Count - 1)) Then
                            ' The count drops even when sSegType is not "NB" and nothing is
                            ' actually sent.
                            nsedata.Pktcount -= 1
                            If sSegType.Trim = "NB" Then SendData2Clients(nsedata, MessageCodes.SERVERSENDS_NBANGOPTIONSUMMARY, SocketID)
                            ' A fresh array replaces the sent one, so rows from the previous
                            ' packet cannot leak into the next. This also leaves the unused slots
                            ' of the final partial packet at their default values.
                            nsedata.stCombinedSummData = New stElmeVexCombinedSummaryData(79) {}
                        End If
                    End If
                Next i
                ' The closing packet always goes out with Pktcount 0. With zero rows, the loop
                ' never runs and this packet holds only default structs.
                nsedata.Pktcount = 0
                If sSegType.Trim = "NB" Then SendData2Clients(nsedata, MessageCodes.SERVERSENDS_NBANGOPTIONSUMMARY, SocketID)

            Else
                ' The business layer's own message is returned under the original request code.
                SendErrorMsg(SocketID, objResponse.Msg, MsgCd)
            End If
        Catch Excep As Exception
            ' Packets sent before the exception are not withdrawn, so the client can receive part
            ' of the summary followed by this error.
            ErrorLog(Excep)
            SendErrorMsg(SocketID, "Unable to Process Combined Commodity Summary Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same packing scheme as the NB handler, but with 150 rows per packet and a smaller
    ''' record. The reply code depends on sSegType: "NBC" sends the combined summary code and "MNX"
    ''' the mini summary code. Any other value sends nothing on success.
    ''' </summary>
    Public Sub ProcessElmeVexCommoditySummaryRequestII(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sSegType As String, ByVal MsgCd As MessageCodes)
        Try
            Dim objResponse As New FuncResponse
            Dim lconfigReq As New ClientPosnRequest
            lconfigReq = Bytes2Struct(Bytes2Process, lconfigReq.GetType)
            objResponse = g_oBusLogic.GetElmeVexCommoditySummaryII(lconfigReq)
            Dim dtTemp As New DataTable
            If objResponse.bStatus Then
                Dim dtResult As New System.Data.DataTable
                dtResult = objResponse.oRetObject
                Dim nsedata As New stElmeVexCombinedSummaryResponseII()
                nsedata.stCombinedSummData = New stElmeVexCombinedSummaryDataII(149) {}
                ' Example: 300 rows gives Pktcount 2. After row 150 a packet carrying 1 is sent,
                ' and rows 151 to 300 fill the whole final packet, sent with 0.
                nsedata.Pktcount = CInt(Math.Ceiling(dtResult.Rows.Count / 150))
                For i As Integer = 0 To dtResult.Rows.Count - 1
                    Dim s As Integer = i Mod 150
                    ' Every column here is read unconditionally. Each one must exist and be
                    ' non-null, or the Catch replies with the generic error.
                    nsedata.stCombinedSummData(s).BranchID = dtResult.Rows(i).Item("BranchId").ToString()
                    nsedata.stCombinedSummData(s).ClientCode = dtResult.Rows(i).Item("ClientCode").ToString()
                    nsedata.stCombinedSummData(s).ClientName = dtResult.Rows(i).Item("ClientName").ToString()
                    nsedata.stCombinedSummData(s).MCXDrCr = CDbl(dtResult.Rows(i).Item("MCXDrCr")) * 100
                    nsedata.stCombinedSummData(s).UncLear = CDbl(dtResult.Rows(i).Item("UncLear")) * 100
                    nsedata.stCombinedSummData(s).Collateral = CDbl(dtResult.Rows(i).Item("Collateral")) * 100
                    nsedata.stCombinedSummData(s).NSELStock = CDbl(dtResult.Rows(i).Item("NSELStock")) * 100
                    nsedata.stCombinedSummData(s).netAvlb = CDbl(dtResult.Rows(i).Item("netAvlb")) * 100
                    nsedata.stCombinedSummData(s).SpanMgn = CDbl(dtResult.Rows(i).Item("SpanMgn")) * 100
                    nsedata.stCombinedSummData(s).expMgn = CDbl(dtResult.Rows(i).Item("expMgn")) * 100
                    nsedata.stCombinedSummData(s).Shortage = CDbl(dtResult.Rows(i).Item("Shortage")) * 100
                    nsedata.stCombinedSummData(s).ExpAllowed = CDbl(dtResult.Rows(i).Item("ExpAllowed")) * 100
                    nsedata.stCombinedSummData(s).TotalM2m = CDbl(dtResult.Rows(i).Item("TotalM2m")) * 100
                    nsedata.stCombinedSummData(s).M2MPerC = CDbl(dtResult.Rows(i).Item("M2MPerC")) * 100
                    ' The field TotalMgnReq is filled from the column named TotalMgn, not
                    ' TotalMgnReq.
                    nsedata.stCombinedSummData(s).TotalMgnReq = CDbl(dtResult.Rows(i).Item("TotalMgn")) * 100
                    ' An intermediate send happens only when all 150 slots are filled and more
                    ' rows remain.
                    If ((i + 1) Mod 150 = 0) Then
                        If Not (i = (dtResult.Rows.Count - 1)) Then
                            nsedata.Pktcount -= 1
                            If sSegType.Trim = "NBC" Then
                                SendData2Clients(nsedata, MessageCodes.SERVERSENDS_COMBINCOMMODITY_SUMM, SocketID)
                            ElseIf sSegType.Trim = "MNX" Then
                                SendData2Clients(nsedata, MessageCodes.SERVERSENDS_MINICOMMODITY_SUMM, SocketID)
                            End If

                            ' The buffer is reallocated only after a send, so the next packet
                            ' starts from default structs.
                            nsedata.stCombinedSummData = New stElmeVexCombinedSummaryDataII(149) {}
                        End If
                    End If
                Next i
                ' The final packet is sent under the same segment rule as the intermediate ones
                ' and always carries 0.
                nsedata.Pktcount = 0

                If sSegType.Trim = "NBC" Then
                    SendData2Clients(nsedata, MessageCodes.SERVERSENDS_COMBINCOMMODITY_SUMM, SocketID)
                ElseIf sSegType.Trim = "MNX" Then
                    SendData2Clients(nsedata, MessageCodes.SERVERSENDS_MINICOMMODITY_SUMM, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, objResponse.Msg, MsgCd)
            End If
        Catch Excep As Exception
            ErrorLog(Excep)
            SendErrorMsg(SocketID, "Unable to Process Combined Commodity SummaryII Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' An MCX summary handler with no segment check: every packet goes out as
    ''' SERVERSENDS_KNAMCXSUMMARY, with 150 rows per packet and the same PktCount countdown.
    ''' </summary>
    Public Sub ProcessKNAMCXSummaryRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim objResponse As New FuncResponse
            Dim lconfigReq As New ClientPosnRequest
            lconfigReq = Bytes2Struct(Bytes2Process, lconfigReq.GetType)
            objResponse = g_oBusLogic.GetKNAMCXSummary(lconfigReq)
            Dim dtTemp As New DataTable
            If objResponse.bStatus Then
                Dim dtResult As New System.Data.DataTable
                dtResult = objResponse.oRetObject
                Dim MCXdata As New stKNAMCXSummaryResponse()
                MCXdata.stSummaryData = New mdlStructMCX.stSummaryData(149) {}
                MCXdata.PktCount = CInt(Math.Ceiling(dtResult.Rows.Count / 150))
                For i As Integer = 0 To dtResult.Rows.Count - 1
                    Dim s As Integer = i Mod 150
                    MCXdata.stSummaryData(s).BranchID = dtResult.Rows(i).Item("BranchId").ToString()
                    MCXdata.stSummaryData(s).ClientCode = dtResult.Rows(i).Item("ClientCode").ToString()
                    MCXdata.stSummaryData(s).ClientName = dtResult.Rows(i).Item("ClientName").ToString()
                    MCXdata.stSummaryData(s).BuyValue = CDbl(dtResult.Rows(i).Item("BuyValue")) * 100
                    MCXdata.stSummaryData(s).SellValue = CDbl(dtResult.Rows(i).Item("SellValue")) * 100
                    ' Field and column names differ here: LedgerBal comes from BOMCX, and
                    ' NetLedger (below) comes from NetLedBal.
                    MCXdata.stSummaryData(s).LedgerBal = CDbl(dtResult.Rows(i).Item("BOMCX")) * 100
                    MCXdata.stSummaryData(s).ProfitLoss = CDbl(dtResult.Rows(i).Item("ProfitLoss")) * 100
                    MCXdata.stSummaryData(s).NetTurnOver = CDbl(dtResult.Rows(i).Item("NetTurnOver")) * 100
                    MCXdata.stSummaryData(s).TotalTurnOver = CDbl(dtResult.Rows(i).Item("TotalTurnOver")) * 100
                    MCXdata.stSummaryData(s).NetLedger = CDbl(dtResult.Rows(i).Item("NetLedBal")) * 100
                    ' Percentages are scaled by 100 as well, so 12.34 travels as 1234.
                    MCXdata.stSummaryData(s).AvailableBalPerc = CDbl(dtResult.Rows(i).Item("AvailableBalPerc")) * 100
                    MCXdata.stSummaryData(s).SPANMgn = CDbl(dtResult.Rows(i).Item("SPANMgn")) * 100
                    MCXdata.stSummaryData(s).ExpNoOfTimes = CDbl(dtResult.Rows(i).Item("ExpNoOfTimes")) * 100
                    ' Example: 151 rows gives PktCount 2. Row 150 fills the buffer, which is sent
                    ' with 1. Row 151 then sits alone in slot 0 of the final packet, sent with 0.
                    If ((i + 1) Mod 150 = 0) Then
                        If Not (i = (dtResult.Rows.Count - 1)) Then
                            MCXdata.PktCount -= 1
                            SendData2Clients(MCXdata, MessageCodes.SERVERSENDS_KNAMCXSUMMARY, SocketID)
                            MCXdata.stSummaryData = New mdlStructMCX.stSummaryData(149) {}
                        End If
                    End If
                Next i
                MCXdata.PktCount = 0
                ' The closing packet is sent unconditionally, including for an empty table, where
                ' PktCount is already 0 and every slot is default.
                SendData2Clients(MCXdata, MessageCodes.SERVERSENDS_KNAMCXSUMMARY, SocketID)
            Else
                SendErrorMsg(SocketID, objResponse.Msg, MsgCd)
            End If
        Catch Excep As Exception
            ' Any failure, including a missing column or a null value, replies with this fixed
            ' text after any packets already sent.
            ErrorLog(Excep)
            SendErrorMsg(SocketID, "Unable to Process MCX Summary Request", MsgCd)
        End Try
    End Sub

End Module
