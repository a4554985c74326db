' Server-side handlers that answer client report requests on the requesting socket. Each handler
' decodes the request bytes into a ClientPosnRequest and asks g_oBusLogic for the result. Four
' handlers copy a DataTable into fixed-size arrays of response structs, send a packet each time
' the array fills, and always finish with a packet whose Pktcount is zero. One handler only relays
' the message of a processing run, and one compresses a DataTable and sends it as numbered
' 10000-byte file chunks. Every handler logs any exception and answers with SendErrorMsg under the
' request's MsgCd.
Imports xHawkEyeStructures
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlStructure
Imports ClassLibrary
Imports ClientServer
Partial Module mdlReq_xHawkEye

    ''' <summary>
    ''' Streams the client-wise uncovered report to one socket in packets of up to 200 rows, each
    ''' sent as RES_ClientWiseUncoveredReport. If the business call fails, its message goes back to
    ''' the client instead.
    ''' </summary>
    Public Sub ProcessClientWiseUncoveredReport(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer,
                                                ByVal MsgCd As mdlStructures.MessageCodes)
        Dim oFuncResp As New ClassLibrary.mdlStructure.FuncResponse
        Try

            Dim stPstnRqst As New mdlStructures.ClientPosnRequest  'Request Struct
            ' The incoming bytes must have the layout of ClientPosnRequest, because Bytes2Struct
            ' maps them onto that type.
            stPstnRqst = Bytes2Struct(Bytes2Process, stPstnRqst.GetType())

            ' Success is signalled only by bStatus; on success oRetObject is expected to hold the
            ' report DataTable.
            oFuncResp = g_oBusLogic.GetClientWiseUncoveredReport(stPstnRqst)
            Dim ClientdataTable As New DataTable
            If oFuncResp.bStatus = True Then
                Dim ClientWiseUncoveredData As New DataTable
                ' DirectCast fails if oRetObject holds another type. If it is Nothing, the first
                ' Rows access throws. Either way control goes to the Catch below.
                ClientWiseUncoveredData = DirectCast(oFuncResp.oRetObject, Global.System.Data.DataTable)
                Dim stClientWiseUncoveredReportResp As New mdlStructures.stClientWiseUncoveredReportResp
                ' One packet holds exactly 200 slots, and the same 200 is used below for slot
                ' indexing and flushing; change all of them together.
                stClientWiseUncoveredReportResp.stData = New mdlStructures.stClientWiseUncoveredReportData(200 - 1) {}
                ' Pktcount starts as the number of packets needed. For example, 450 rows gives
                ' Ceiling(2.25) = 3, and it is counted down as packets go out.
                stClientWiseUncoveredReportResp.Pktcount = Math.Ceiling(ClientWiseUncoveredData.Rows.Count / 200)
                Dim i As Integer
                Dim iIdx As Integer
                For i = 0 To ClientWiseUncoveredData.Rows.Count - 1
                    ' Row i lands in slot i Mod 200, so row 203 fills slot 3 of the second packet.
                    iIdx = i Mod 200
                    With stClientWiseUncoveredReportResp.stData(iIdx)
                        ' A column the table lacks leaves the field at its default. A DBNull cell
                        ' makes CStr or CDbl throw, which ends the whole report in the Catch.
                        If Not ClientWiseUncoveredData.Columns.IndexOf("BranchID") = -1 Then .BranchID = CStr(ClientWiseUncoveredData.Rows(i)("BranchID"))
                        If Not ClientWiseUncoveredData.Columns.IndexOf("ZoneCode") = -1 Then .ZoneCode = CStr(ClientWiseUncoveredData.Rows(i)("ZoneCode"))
                        If Not ClientWiseUncoveredData.Columns.IndexOf("ClientType") = -1 Then .ClientType = CStr(ClientWiseUncoveredData.Rows(i)("ClientType"))
                        If Not ClientWiseUncoveredData.Columns.IndexOf("ClientCode") = -1 Then .ClientCode = CStr(ClientWiseUncoveredData.Rows(i)("ClientCode"))
                        ' Amounts travel as Long fixed-point with two implied decimals. For
                        ' example, 1234.567 becomes 123456.7, and CLng rounds that to 123457.
                        If Not ClientWiseUncoveredData.Columns.IndexOf("CoverValueBHC") = -1 Then .CoverValueBHC = CLng(CDbl(ClientWiseUncoveredData.Rows(i)("CoverValueBHC")) * 100)
                        If Not ClientWiseUncoveredData.Columns.IndexOf("CoverBHCPerc") = -1 Then .CoverBHCPerc = CLng(CDbl(ClientWiseUncoveredData.Rows(i)("CoverBHCPerc")) * 100)
                        If Not ClientWiseUncoveredData.Columns.IndexOf("CoverAHCPerc") = -1 Then .CoverAHCPerc = CLng(CDbl(ClientWiseUncoveredData.Rows(i)("CoverAHCPerc")) * 100)
                        If Not ClientWiseUncoveredData.Columns.IndexOf("RealTimeLedgerBalance") = -1 Then .RealTimeLedgerBalance = CLng(CDbl(ClientWiseUncoveredData.Rows(i)("RealTimeLedgerBalance")) * 100)
                        If Not ClientWiseUncoveredData.Columns.IndexOf("SpanExpMgnApp") = -1 Then .SpanExpMgnApp = CLng(CDbl(ClientWiseUncoveredData.Rows(i)("SpanExpMgnApp")) * 100)
                        If Not ClientWiseUncoveredData.Columns.IndexOf("Remarks") = -1 Then .Remarks = CStr(ClientWiseUncoveredData.Rows(i)("Remarks"))
                        If Not ClientWiseUncoveredData.Columns.IndexOf("ContactPerson") = -1 Then .ContactPerson = CStr(ClientWiseUncoveredData.Rows(i)("ContactPerson"))
                        If Not ClientWiseUncoveredData.Columns.IndexOf("SBNetBalAmt") = -1 Then .SBNetBalAmt = CLng(CDbl(ClientWiseUncoveredData.Rows(i)("SBNetBalAmt")) * 100)
                        If Not ClientWiseUncoveredData.Columns.IndexOf("Ageing") = -1 Then .Ageing = CStr(ClientWiseUncoveredData.Rows(i)("Ageing"))
                        If Not ClientWiseUncoveredData.Columns.IndexOf("ExpUnderlying") = -1 Then .ExpUnderlying = CLng(CDbl(ClientWiseUncoveredData.Rows(i)("ExpUnderlying")) * 100)
                        If Not ClientWiseUncoveredData.Columns.IndexOf("ZoneRemarks") = -1 Then .ZoneRemarks = CStr(ClientWiseUncoveredData.Rows(i)("ZoneRemarks"))
                        If Not ClientWiseUncoveredData.Columns.IndexOf("RemarksAmt") = -1 Then .RemarksAmt = CLng(CDbl(ClientWiseUncoveredData.Rows(i)("RemarksAmt")) * 100)
                    End With
                    ' A full array is flushed only when more rows follow; the last row's array is
                    ' always left for the send after the loop. With 450 rows, packets go out after
                    ' rows 199 and 399 with Pktcount 2 and 1.
                    If (i + 1) Mod 200 = 0 Then
                        If i <> ClientWiseUncoveredData.Rows.Count - 1 Then
                            stClientWiseUncoveredReportResp.Pktcount -= 1
                            SendData2Clients(stClientWiseUncoveredReportResp, MessageCodes.RES_ClientWiseUncoveredReport, SocketID)
                            ' A fresh array keeps the previous packet's rows out of the next one,
                            ' so unused slots in the final packet stay at default values.
                            stClientWiseUncoveredReportResp.stData = New mdlStructures.stClientWiseUncoveredReportData(200 - 1) {}
                        End If
                    End If
                Next
                ' The final packet always carries Pktcount 0, which marks the end. With zero rows
                ' the loop never runs, so only this packet of 200 empty slots is sent.
                stClientWiseUncoveredReportResp.Pktcount = 0
                SendData2Clients(stClientWiseUncoveredReportResp, MessageCodes.RES_ClientWiseUncoveredReport, SocketID)
            Else
                ' Failure from the business layer is reported with the caller's MsgCd, not the
                ' response code.
                SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Packets already sent before the exception are not recalled; the client receives this
            ' error after them.
            SendErrorMsg(SocketID, "Unable to Process  Client Wise Uncovered Report", MsgCd)
        End Try


    End Sub
    ''' <summary>
    ''' Same packet scheme as the client-wise handler, with 200 rows per packet, but the data comes
    ''' from GetBranchOrZoneWiseUncoveredReport. It fills only the branch/zone subset of
    ''' stClientWiseUncoveredReportData and replies with RES_BranchOrZoneWiseUncoveredReport.
    ''' </summary>
    Public Sub ProcessBranchOrZoneWiseUncoveredReport(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer,
                                                ByVal MsgCd As mdlStructures.MessageCodes)
        Dim oFuncResp As New ClassLibrary.mdlStructure.FuncResponse
        Try

            Dim stPstnRqst As New mdlStructures.ClientPosnRequest  'Request Struct
            ' The request is decoded as the same ClientPosnRequest layout as the client-wise
            ' report.
            stPstnRqst = Bytes2Struct(Bytes2Process, stPstnRqst.GetType())

            oFuncResp = g_oBusLogic.GetBranchOrZoneWiseUncoveredReport(stPstnRqst)
            Dim ClientdataTable As New DataTable
            If oFuncResp.bStatus = True Then
                Dim ClientWiseUncoveredData As New DataTable
                ClientWiseUncoveredData = DirectCast(oFuncResp.oRetObject, Global.System.Data.DataTable)
                Dim stClientWiseUncoveredReportResp As New mdlStructures.stClientWiseUncoveredReportResp
                stClientWiseUncoveredReportResp.stData = New mdlStructures.stClientWiseUncoveredReportData(200 - 1) {}
                ' For example, 400 rows gives Pktcount 2. The packet after row 199 carries 1, and
                ' rows 200 to 399 go out after the loop with 0.
                stClientWiseUncoveredReportResp.Pktcount = Math.Ceiling(ClientWiseUncoveredData.Rows.Count / 200)
                Dim i As Integer
                Dim iIdx As Integer
                For i = 0 To ClientWiseUncoveredData.Rows.Count - 1
                    iIdx = i Mod 200
                    With stClientWiseUncoveredReportResp.stData(iIdx)
                        ' Fields without a matching column keep their defaults, such as
                        ' ClientCode, which this handler never sets.
                        If Not ClientWiseUncoveredData.Columns.IndexOf("BranchID") = -1 Then .BranchID = CStr(ClientWiseUncoveredData.Rows(i)("BranchID"))
                        If Not ClientWiseUncoveredData.Columns.IndexOf("ZoneCode") = -1 Then .ZoneCode = CStr(ClientWiseUncoveredData.Rows(i)("ZoneCode"))
                        ' Amounts and percentages are scaled by 100 into Long, as in the
                        ' client-wise report.
                        If Not ClientWiseUncoveredData.Columns.IndexOf("CoverValueBHC") = -1 Then .CoverValueBHC = CLng(CDbl(ClientWiseUncoveredData.Rows(i)("CoverValueBHC")) * 100)
                        If Not ClientWiseUncoveredData.Columns.IndexOf("CoverBHCPerc") = -1 Then .CoverBHCPerc = CLng(CDbl(ClientWiseUncoveredData.Rows(i)("CoverBHCPerc")) * 100)
                        If Not ClientWiseUncoveredData.Columns.IndexOf("CoverAHCPerc") = -1 Then .CoverAHCPerc = CLng(CDbl(ClientWiseUncoveredData.Rows(i)("CoverAHCPerc")) * 100)
                        If Not ClientWiseUncoveredData.Columns.IndexOf("RealTimeLedgerBalance") = -1 Then .RealTimeLedgerBalance = CLng(CDbl(ClientWiseUncoveredData.Rows(i)("RealTimeLedgerBalance")) * 100)
                        If Not ClientWiseUncoveredData.Columns.IndexOf("SpanExpMgnApp") = -1 Then .SpanExpMgnApp = CLng(CDbl(ClientWiseUncoveredData.Rows(i)("SpanExpMgnApp")) * 100)
                        If Not ClientWiseUncoveredData.Columns.IndexOf("ContactPerson") = -1 Then .ContactPerson = CStr(ClientWiseUncoveredData.Rows(i)("ContactPerson"))
                        If Not ClientWiseUncoveredData.Columns.IndexOf("SBNetBalAmt") = -1 Then .SBNetBalAmt = CLng(CDbl(ClientWiseUncoveredData.Rows(i)("SBNetBalAmt")) * 100)
                        If Not ClientWiseUncoveredData.Columns.IndexOf("ZoneRemarks") = -1 Then .ZoneRemarks = CStr(ClientWiseUncoveredData.Rows(i)("ZoneRemarks"))
                    End With
                    ' Flushes a full array only when more rows follow, so the last rows always go
                    ' out after the loop.
                    If (i + 1) Mod 200 = 0 Then
                        If i <> ClientWiseUncoveredData.Rows.Count - 1 Then
                            stClientWiseUncoveredReportResp.Pktcount -= 1
                            SendData2Clients(stClientWiseUncoveredReportResp, MessageCodes.RES_BranchOrZoneWiseUncoveredReport, SocketID)
                            ' A new array per packet keeps earlier rows from appearing again in
                            ' later packets.
                            stClientWiseUncoveredReportResp.stData = New mdlStructures.stClientWiseUncoveredReportData(200 - 1) {}
                        End If
                    End If
                Next
                ' Pktcount 0 marks the closing packet, which is sent even when the table has no
                ' rows.
                stClientWiseUncoveredReportResp.Pktcount = 0
                SendData2Clients(stClientWiseUncoveredReportResp, MessageCodes.RES_BranchOrZoneWiseUncoveredReport, SocketID)
            Else
                ' The business layer's own message is passed back under the request's MsgCd.
                SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process  Branch Or Zone Wise Uncovered Report", MsgCd)
        End Try


    End Sub
    ''' <summary>
    ''' Streams the branch-wise scrip concentration report in packets of 100 rows of
    ''' stBranchWiseScripConReport, each sent as RES_BranchWiseScripConcentrationReport.
    ''' </summary>
    Public Sub ProcessBranchWiseScripConcentrationReport(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer,
                                               ByVal MsgCd As mdlStructures.MessageCodes)
        Dim oFuncResp As New ClassLibrary.mdlStructure.FuncResponse
        Try

            Dim stPstnRqst As New mdlStructures.ClientPosnRequest  'Request Struct
            ' Decodes the shared ClientPosnRequest layout used by all handlers here.
            stPstnRqst = Bytes2Struct(Bytes2Process, stPstnRqst.GetType())

            oFuncResp = g_oBusLogic.GetBranchWiseScripConcentrationReport(stPstnRqst)
            Dim ClientdataTable As New DataTable
            If oFuncResp.bStatus = True Then
                Dim ClientWiseBranchWiseScripConReport As New DataTable
                ClientWiseBranchWiseScripConReport = DirectCast(oFuncResp.oRetObject, Global.System.Data.DataTable)
                Dim stBranchWiseScripConResp As New mdlStructures.stBranchWiseScripConReportResponse
                ' This report uses 100 slots per packet. The 100 here, in the Mod and in the flush
                ' test must stay equal.
                stBranchWiseScripConResp.stData = New mdlStructures.stBranchWiseScripConReport(100 - 1) {}
                ' For example, 250 rows gives Ceiling(2.5) = 3. Packets go out after rows 99 and
                ' 199 with Pktcount 2 and 1, then rows 200 to 249 go out with 0.
                stBranchWiseScripConResp.Pktcount = Math.Ceiling(ClientWiseBranchWiseScripConReport.Rows.Count / 100)
                Dim i As Integer
                Dim iIdx As Integer
                For i = 0 To ClientWiseBranchWiseScripConReport.Rows.Count - 1
                    ' Row i lands in slot i Mod 100 of the current packet.
                    iIdx = i Mod 100
                    With stBranchWiseScripConResp.stData(iIdx)
                        If Not ClientWiseBranchWiseScripConReport.Columns.IndexOf("BranchCode") = -1 Then .BranchCode = CStr(ClientWiseBranchWiseScripConReport.Rows(i)("BranchCode"))
                        If Not ClientWiseBranchWiseScripConReport.Columns.IndexOf("ZoneCode") = -1 Then .ZoneCode = CStr(ClientWiseBranchWiseScripConReport.Rows(i)("ZoneCode"))
                        If Not ClientWiseBranchWiseScripConReport.Columns.IndexOf("NSEScripCode") = -1 Then .NSEScripCode = CStr(ClientWiseBranchWiseScripConReport.Rows(i)("NSEScripCode"))
                        If Not ClientWiseBranchWiseScripConReport.Columns.IndexOf("Series") = -1 Then .Series = CStr(ClientWiseBranchWiseScripConReport.Rows(i)("Series"))
                        If Not ClientWiseBranchWiseScripConReport.Columns.IndexOf("BSECode") = -1 Then .BSECode = CStr(ClientWiseBranchWiseScripConReport.Rows(i)("BSECode"))
                        If Not ClientWiseBranchWiseScripConReport.Columns.IndexOf("BSEGroup") = -1 Then .BSEGroup = CStr(ClientWiseBranchWiseScripConReport.Rows(i)("BSEGroup"))
                        ' The net buying amount is sent as Long hundredths; for example, 5000.25
                        ' becomes 500025.
                        If Not ClientWiseBranchWiseScripConReport.Columns.IndexOf("NetBuyingBSENSEAmt") = -1 Then .NetBuyingBSENSEAmt = CLng(CDbl(ClientWiseBranchWiseScripConReport.Rows(i)("NetBuyingBSENSEAmt")) * 100)
                    End With
                    ' When the row count is an exact multiple of 100, the last full array is sent
                    ' by the code after the loop, not here.
                    If (i + 1) Mod 100 = 0 Then
                        If i <> ClientWiseBranchWiseScripConReport.Rows.Count - 1 Then
                            stBranchWiseScripConResp.Pktcount -= 1
                            SendData2Clients(stBranchWiseScripConResp, MessageCodes.RES_BranchWiseScripConcentrationReport, SocketID)
                            stBranchWiseScripConResp.stData = New mdlStructures.stBranchWiseScripConReport(100 - 1) {}
                        End If
                    End If
                Next
                ' The end-of-report packet always has Pktcount 0 and is sent even for an empty
                ' table.
                stBranchWiseScripConResp.Pktcount = 0
                SendData2Clients(stBranchWiseScripConResp, MessageCodes.RES_BranchWiseScripConcentrationReport, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Any decode, cast or cell-conversion error lands here after earlier packets have
            ' already been sent.
            SendErrorMsg(SocketID, "Unable to Process  Branch Wise Scrip Concentration Report", MsgCd)
        End Try


    End Sub
    ''' <summary>
    ''' Streams client/scrip concentration rows from GetScripConcentrationReport in packets of 200
    ''' stGlobeClWiseScripWisePortfolioData, replying with RES_ScripClientDetailReport.
    ''' </summary>
    Public Sub ProcessScripConcentrationReport(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer,
                                               ByVal MsgCd As mdlStructures.MessageCodes)
        Dim oFuncResp As New ClassLibrary.mdlStructure.FuncResponse
        Try

            Dim stPstnRqst As New mdlStructures.ClientPosnRequest  'Request Struct
            stPstnRqst = Bytes2Struct(Bytes2Process, stPstnRqst.GetType())

            oFuncResp = g_oBusLogic.GetScripConcentrationReport(stPstnRqst)
            Dim ClientdataTable As New DataTable
            If oFuncResp.bStatus = True Then
                Dim ClientWiseScripWisePortfolio As New DataTable
                ClientWiseScripWisePortfolio = DirectCast(oFuncResp.oRetObject, Global.System.Data.DataTable)
                Dim stGlobeClwisescripwiseportfolioResp As New mdlStructures.stGlobeClwisescripwiseportfolioResponse
                ' This response type names its array Data and its counter PktCount, unlike the
                ' other responses, but the packet protocol is the same.
                stGlobeClwisescripwiseportfolioResp.Data = New mdlStructures.stGlobeClWiseScripWisePortfolioData(200 - 1) {}
                ' For example, 201 rows gives PktCount 2. The first 200 rows go with 1, and the
                ' last row goes with 0.
                stGlobeClwisescripwiseportfolioResp.PktCount = Math.Ceiling(ClientWiseScripWisePortfolio.Rows.Count / 200)
                Dim i As Integer
                Dim iIdx As Integer
                For i = 0 To ClientWiseScripWisePortfolio.Rows.Count - 1
                    ' Slot index within the current 200-row packet.
                    iIdx = i Mod 200
                    With stGlobeClwisescripwiseportfolioResp.Data(iIdx)
                        If Not ClientWiseScripWisePortfolio.Columns.IndexOf("ClientCode") = -1 Then .ClientCode = CStr(ClientWiseScripWisePortfolio.Rows(i)("ClientCode"))
                        If Not ClientWiseScripWisePortfolio.Columns.IndexOf("ClientName") = -1 Then .ClientName = CStr(ClientWiseScripWisePortfolio.Rows(i)("ClientName"))
                        If Not ClientWiseScripWisePortfolio.Columns.IndexOf("Scripname") = -1 Then .ScripName = CStr(ClientWiseScripWisePortfolio.Rows(i)("Scripname"))
                        If Not ClientWiseScripWisePortfolio.Columns.IndexOf("NetLedger") = -1 Then .NetLedger = CLng(CDbl(ClientWiseScripWisePortfolio.Rows(i)("NetLedger")) * 100)
                        ' BOD and HairCut are converted straight to Long without scaling, so CLng
                        ' rounds any fraction to a whole number.
                        If Not ClientWiseScripWisePortfolio.Columns.IndexOf("BOD") = -1 Then .BOD = CLng(ClientWiseScripWisePortfolio.Rows(i)("BOD"))
                        If Not ClientWiseScripWisePortfolio.Columns.IndexOf("LastRate") = -1 Then .LastRate = CLng(CDbl(ClientWiseScripWisePortfolio.Rows(i)("LastRate")) * 100)
                        If Not ClientWiseScripWisePortfolio.Columns.IndexOf("HairCut") = -1 Then .Haircut = CLng(ClientWiseScripWisePortfolio.Rows(i)("HairCut"))
                        If Not ClientWiseScripWisePortfolio.Columns.IndexOf("Scripvalue") = -1 Then .Scripvalue = CLng(CDbl(ClientWiseScripWisePortfolio.Rows(i)("Scripvalue")) * 100)
                        ' This percentage is scaled by 1000, three implied decimals, unlike the
                        ' other fields. For example, 12.3456 becomes 12345.6, and CLng gives
                        ' 12346.
                        If Not ClientWiseScripWisePortfolio.Columns.IndexOf("%NetledgerScripvalue") = -1 Then .perNetledgerScripvalue = CLng(CDbl(ClientWiseScripWisePortfolio.Rows(i)("%NetledgerScripvalue")) * 1000)
                        If Not ClientWiseScripWisePortfolio.Columns.IndexOf("ConcCover") = -1 Then .BOD = CLng(CDbl(ClientWiseScripWisePortfolio.Rows(i)("ConcCover")) * 100)
                        If Not ClientWiseScripWisePortfolio.Columns.IndexOf("OthScripsVal") = -1 Then .OthScripsVal = CLng(CDbl(ClientWiseScripWisePortfolio.Rows(i)("OthScripsVal")) * 100)
                        If Not ClientWiseScripWisePortfolio.Columns.IndexOf("OverallCoverPer") = -1 Then .OverallCoverPer = CLng(CDbl(ClientWiseScripWisePortfolio.Rows(i)("OverallCoverPer")) * 100)
                        If Not ClientWiseScripWisePortfolio.Columns.IndexOf("Risk_ConcPer") = -1 Then .Risk_ConcPer = CLng(CDbl(ClientWiseScripWisePortfolio.Rows(i)("Risk_ConcPer")) * 100)
                        If Not ClientWiseScripWisePortfolio.Columns.IndexOf("LTV") = -1 Then .LTV = CLng(CDbl(ClientWiseScripWisePortfolio.Rows(i)("LTV")) * 100)
                        If Not ClientWiseScripWisePortfolio.Columns.IndexOf("ADBCard") = -1 Then .ADBCard = CLng(CDbl(ClientWiseScripWisePortfolio.Rows(i)("ADBCard")) * 100)
                    End With
                    ' A full packet goes out here only if rows remain. Otherwise it waits for the
                    ' closing send.
                    If (i + 1) Mod 200 = 0 Then
                        If i <> ClientWiseScripWisePortfolio.Rows.Count - 1 Then
                            stGlobeClwisescripwiseportfolioResp.PktCount -= 1
                            SendData2Clients(stGlobeClwisescripwiseportfolioResp, MessageCodes.RES_ScripClientDetailReport, SocketID)
                            ' Replacing the array stops earlier rows from reappearing in later
                            ' packets.
                            stGlobeClwisescripwiseportfolioResp.Data = New mdlStructures.stGlobeClWiseScripWisePortfolioData(200 - 1) {}
                        End If
                    End If
                Next
                ' PktCount 0 tells the receiver this is the last packet, sent even when there are
                ' no rows.
                stGlobeClwisescripwiseportfolioResp.PktCount = 0
                SendData2Clients(stGlobeClwisescripwiseportfolioResp, MessageCodes.RES_ScripClientDetailReport, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process  Branch Wise Scrip Concentration Report", MsgCd)
        End Try


    End Sub
    ''' <summary>
    ''' Runs the scrip concentration processing in the business layer and answers with a message
    ''' only; no data rows are sent.
    ''' </summary>
    Public Sub ProcessProcessScripConcentrationReport(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer,
                                               ByVal MsgCd As mdlStructures.MessageCodes)
        Dim oFuncResp As New ClassLibrary.mdlStructure.FuncResponse
        Try

            Dim stPstnRqst As New mdlStructures.ClientPosnRequest  'Request Struct
            ' The request uses the same ClientPosnRequest layout as the report handlers.
            stPstnRqst = Bytes2Struct(Bytes2Process, stPstnRqst.GetType())

            oFuncResp = g_oBusLogic.ProcessScripConcentrationReport(stPstnRqst)
            Dim dtables As New DataTable
            ' Both outcomes send oFuncResp.Msg through SendErrorMsg under MsgCd, so the client
            ' sees the business layer's text whether bStatus is true or false.
            If oFuncResp.bStatus Then
                SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
            Else
                SendErrorMsg(SocketID, oFuncResp.Msg, MsgCd)
            End If

        Catch ex As Exception
            ' Exceptions from decoding or processing are logged, and the client gets a fixed
            ' message instead.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process  Branch Wise Scrip Concentration Report", MsgCd)
        End Try


    End Sub
    ''' <summary>
    ''' Sends the table from getVenScripConc as a compressed byte stream, split into FileData chunks
    ''' of up to 10000 bytes, each sent as RES_VenScripConcReport.
    ''' </summary>
    Public Sub ProcessVenScripConcReport(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer,
                           ByVal MsgCd As mdlStructures.MessageCodes)
        Dim oFuncResp As New ClassLibrary.mdlStructure.FuncResponse

        Try
            Dim stPstnRqst As New mdlStructures.ClientPosnRequest  'Request Struct

            Dim FileIO As New clsFileIO

            ' Decodes the request into the shared ClientPosnRequest layout before asking the
            ' business layer.
            stPstnRqst = Bytes2Struct(Bytes2Process, stPstnRqst.GetType())
            Dim dtables As DataTable
            dtables = g_oBusLogic.getVenScripConc(stPstnRqst)
            Dim stCompressedBytes() As Byte
            ' The whole table is compressed first, so chunk sizes and FileSize refer to compressed
            ' bytes.
            stCompressedBytes = FileIO.CompressDataTable(dtables)
            Dim lngSize As Long = stCompressedBytes.Length
            ' The array has lngSize \ 9999 + 1 elements, enough for one entry per 10000-byte
            ' chunk. For 25000 bytes it has 3 entries, and 3 chunks are used.
            Dim stFileData(lngSize \ 9999) As ClientServer.mdlCustom.FileData
            Dim i As Integer = 0
            Dim lngUploaded As Long = 0
            Dim stAllBytes() As Byte = stCompressedBytes
            ' The loop ends once the counted bytes reach the compressed length. If that length
            ' were zero, no chunk would be sent.
            Do While lngUploaded < lngSize
                ' Declared inside the loop, so each pass gets a new zero-filled 10000-byte buffer
                ' and every chunk owns its own content array.
                Dim stBuffer(9999) As Byte
                ' Copies from the start of the remaining bytes. The last chunk fills only part of
                ' the buffer, and the rest stays zero.
                Array.Copy(stCompressedBytes, stBuffer, Math.Min(stBuffer.Length, stCompressedBytes.Length))
                ' NoOfBytes tells the receiver how much of FileContent is real data. For 25000
                ' bytes the chunks carry 10000, 10000 and 5000.
                stFileData(i).NoOfBytes = Math.Min(stBuffer.Length, stCompressedBytes.Length)
                lngUploaded += stFileData(i).NoOfBytes
                ' SeqNo counts from 0 so the receiver can order chunks.
                stFileData(i).SeqNo = i
                stFileData(i).FileSize = lngSize
                stFileData(i).FileName = "Scrip Concentration"
                stFileData(i).FileContent = stBuffer
                ' True only on the chunk that brings the running total up to the full compressed
                ' size.
                stFileData(i).DownloadComplete = lngUploaded = lngSize
                ' The next pass copies from the start of whatever ChopOff returns. The last,
                ' shorter chunk needs no chop because the loop ends after it.
                If stCompressedBytes.Length > stBuffer.Length Then stCompressedBytes = ChopOff(stCompressedBytes, stBuffer.Length)
                SendData2Clients(stFileData(i), mdlStructures.MessageCodes.RES_VenScripConcReport, SocketID)
                i += 1
            Loop
        Catch ex As Exception
            ErrorLog(ex)
            ' If an error occurs partway, the chunks already sent stay sent, and this message
            ' follows them.
            SendErrorMsg(SocketID, "Unable to Process  Ven Scrip Concentration Report", MsgCd)
        End Try
    End Sub
End Module
