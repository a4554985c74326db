' Serves two report requests by turning business-layer DataTables into fixed-size structure arrays
' and streaming them to one client socket. ProcessBytesResMYRepMenu hands the message code to
' ProcessBytesResGalroria, which handles only the equity RMS code and returns False for any other.
' ProcessFNOM2MSummaryVnew is called directly, with a type selector. Each report unpacks the
' request bytes, calls g_oBusLogic, and copies each row into the next slot of a reused array. A
' packet is sent whenever the array fills and more rows remain, and most numeric columns are
' multiplied by 100. The last packet is always sent with PktCount 0, even when there are no rows.
Imports ClassLibrary
Imports xHawkEyeStructures.mdlStructures
Imports ClientServer
Imports PointerStructures
Imports xHawkEyeDataLayer

Public Module mdlReq_mYReports


    ''' <summary>
    ''' Any exception raised during dispatch is logged here, and the function then returns its
    ''' default value of False.
    ''' </summary>
    Public Function ProcessBytesResMYRepMenu(ByVal BytesRes() As Byte, ByVal SocketID As Integer, _
                                       ByVal Msgcd As MessageCodes) As Boolean
        Try
            Return ProcessBytesResGalroria(BytesRes, SocketID, Msgcd)

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns True whenever the code is recognized, even if the report itself failed, because
    ''' ProcessEquityRMSReport catches its own exceptions and reports them to the client.
    ''' </summary>
    Private Function ProcessBytesResGalroria(ByVal BytesRes() As Byte, ByVal SocketID As Integer, _
                                           ByVal Msgcd As MessageCodes) As Boolean
        Dim b As Boolean = True
        Try
            Select Case Msgcd
                Case MessageCodes.MSG_CODE_EQRMS_REQ
                    ProcessEquityRMSReport(BytesRes, SocketID, Msgcd)

                Case Else
                    b = False

            End Select

        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return b
    End Function


    ''' <summary>
    ''' Builds the equity RMS report from the business layer's DataTable and streams it to SocketID
    ''' in packets of up to 100 rows. On a failed response or any exception, the client gets an
    ''' error message under the request's message code, possibly after some packets have already
    ''' been sent.
    ''' </summary>
    Public Sub ProcessEquityRMSReport(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim m_FuncResponse As New FuncResponse
        Try
            Dim oReqRepPwd As New ClientPosnRequest
            ' The request bytes are unpacked into a ClientPosnRequest, so their layout has to
            ' match that structure.
            oReqRepPwd = Bytes2Struct(Bytes2Process, oReqRepPwd.GetType)
            m_FuncResponse = g_oBusLogic.EquityRMSGalroria(oReqRepPwd)
            If m_FuncResponse.bStatus Then
                Dim dt As New DataTable
                ' oRetObject is expected to hold a DataTable when bStatus is True; otherwise the
                ' cast throws and control goes to the catch.
                dt = CType(m_FuncResponse.oRetObject, DataTable)

                Dim InnerVar As Integer
                Dim stNCMBtrdReport As New stEquityRMSResponse
                ' The array always has 100 slots, so a partly filled packet also sends its unused
                ' trailing slots with default values.
                stNCMBtrdReport.EquityRMSData = New stEquityRMSData(99) {}
                ' PktCount starts at the total number of packets; for 250 rows that is
                ' Ceiling(2.5) = 3.
                stNCMBtrdReport.PktCount = CInt(Math.Ceiling(dt.Rows.Count / 100))

                For i As Integer = 0 To dt.Rows.Count - 1
                    ' Row i goes into slot i Mod 100, so rows 100 to 199 fill slots 0 to 99 of a
                    ' fresh array.
                    InnerVar = i Mod 100
                    With stNCMBtrdReport.EquityRMSData(InnerVar)
                        .ClientCode = dt.Rows(i).Item("ClientCode").ToString.Trim
                        .ClientName = dt.Rows(i).Item("ClientName").ToString.Trim
                        .BranchCode = dt.Rows(i).Item("BranchCode").ToString.Trim
                        .FamilyCode = dt.Rows(i).Item("FamilyCode").ToString.Trim
                        .GroupCode = dt.Rows(i).Item("GroupCode").ToString.Trim
                        ' Amounts are scaled by 100 before sending, so 1234.56 becomes 123456.
                        ' CDbl throws on a DBNull cell, which ends the whole report through the
                        ' catch.
                        .LEDGERBALANCE = CDbl(dt.Rows(i).Item("LedgerBalance")) * 100
                        .CHEQUERECD = CDbl(dt.Rows(i).Item("ChequeRec")) * 100
                        .HOLDAPP = CDbl(dt.Rows(i).Item("HoldApp")) * 100
                        .HOLDAPP_AHC = CDbl(dt.Rows(i).Item("holdAppAHC")) * 100
                        .HOLDUNAPP = CDbl(dt.Rows(i).Item("HoldUNApp")) * 100
                        .EQBUY = CDbl(dt.Rows(i).Item("EQBuy")) * 100
                        .EQSELL = CDbl(dt.Rows(i).Item("EQSell")) * 100
                        .EQSHORTSELL = CDbl(dt.Rows(i).Item("EQShortSell")) * 100
                        .MARGINFO = CDbl(dt.Rows(i).Item("MarginFO")) * 100
                        .MARGINCURRENCY = CDbl(dt.Rows(i).Item("MarginCurrency")) * 100
                        .M2MCASH = CDbl(dt.Rows(i).Item("M2MCash")) * 100
                        .M2MFO = CDbl(dt.Rows(i).Item("M2MFO")) * 100
                        .M2MCURRENCY = CDbl(dt.Rows(i).Item("M2MCurrency")) * 100
                        .OPTBUYPREM = CDbl(dt.Rows(i).Item("OptBuyPrem")) * 100
                        .OPTSELLPREM = CDbl(dt.Rows(i).Item("OptSellPrem")) * 100

                        .D7ABV = CDbl(dt.Rows(i).Item("D7ABV")) * 100
                        .D8ABV = CDbl(dt.Rows(i).Item("D8ABV")) * 100
                        .D9ABV = CDbl(dt.Rows(i).Item("D9ABV")) * 100
                        .D10ABV = CDbl(dt.Rows(i).Item("D10ABV")) * 100
                        .D15ABV = CDbl(dt.Rows(i).Item("D15ABV")) * 100
                        .D30ABV = CDbl(dt.Rows(i).Item("D30ABV")) * 100
                        .D45ABV = CDbl(dt.Rows(i).Item("D45ABV")) * 100
                        .D75ABV = CDbl(dt.Rows(i).Item("D75ABV")) * 100

                        .DEBIT = CDbl(dt.Rows(i).Item("Debit")) * 100
                        .RISKPERC = CDbl(dt.Rows(i).Item("RiskPerc")) * 100
                        .SHORTFALL = CDbl(dt.Rows(i).Item("ShortFall")) * 100
                        .MARGINSHORTFALL = CDbl(dt.Rows(i).Item("MarginShortFall")) * 100
                        ' ColorFlag is read from the FO column and is not scaled.
                        .ColorFlag = CShort(dt.Rows(i).Item("FO"))

                        ' These two columns are optional; when one is missing, its field keeps the
                        ' default value from the fresh array.
                        If dt.Columns.IndexOf("AppPercentage") <> -1 Then
                            .apppercentage = CDbl(dt.Rows(i).Item("AppPercentage")) * 100
                        End If

                        If dt.Columns.IndexOf("UnAppPercentage") <> -1 Then
                            .unapppercentage = CDbl(dt.Rows(i).Item("UnAppPercentage")) * 100
                        End If

                    End With
                    ' A full packet is sent only if more rows follow. With 250 rows, sends happen
                    ' at i = 99 (PktCount 2) and at i = 199 (PktCount 1). With exactly 200 rows,
                    ' the send at i = 199 is skipped, so the final send below carries those rows.
                    If (i + 1) Mod 100 = 0 Then
                        If i <> dt.Rows.Count - 1 Then
                            stNCMBtrdReport.PktCount = stNCMBtrdReport.PktCount - 1
                            SendData2Clients(stNCMBtrdReport, MessageCodes.MSG_CODE_EQRMS_REQ, SocketID)
                            stNCMBtrdReport.EquityRMSData = New stEquityRMSData(99) {}
                        End If
                    End If
                Next
                ' The final packet always goes out with PktCount 0. It carries the leftover rows
                ' or, for an empty table, an all-default array.
                stNCMBtrdReport.PktCount = 0
                SendData2Clients(stNCMBtrdReport, MessageCodes.MSG_CODE_EQRMS_REQ, SocketID)


            Else
                SendErrorMsg(SocketID, m_FuncResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ' m_FuncResponse holds the business-layer message if the failure came after that call;
            ' otherwise it holds the message of the newly constructed response.
            ErrorLog(ex)
            SendErrorMsg(SocketID, m_FuncResponse.Msg, Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same streaming scheme as ProcessEquityRMSReport, but with 50 rows per packet and
    ''' many optional columns. Type chooses the business call: 2 or 3 use GetFNOM2MSummaryIII, and 4
    ''' or 5 use GetFNOBSEM2MSummaryIII. Any other Type returns without replying to the client.
    ''' </summary>
    Public Sub ProcessFNOM2MSummaryVnew(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Type As Short, ByVal MsgCd As MessageCodes)
        Dim m_FuncResponse As FuncResponse
        Try
            Dim m_oClientReq As New ClientReq()
            m_oClientReq = CType(Bytes2Struct(Bytes2Process, m_oClientReq.GetType), ClientReq)

            If Type = 2 Or Type = 3 Then
                m_FuncResponse = g_oBusLogic.GetFNOM2MSummaryIII(m_oClientReq)
            ElseIf Type = 4 Or Type = 5 Then
                m_FuncResponse = g_oBusLogic.GetFNOBSEM2MSummaryIII(m_oClientReq)
            Else
                Exit Sub
            End If
            ' When bStatus is False, the business layer's own message is sent back under the
            ' caller's message code.
            If m_FuncResponse.bStatus Then
                Dim dt As New DataTable
                dt = CType(m_FuncResponse.oRetObject, DataTable)

                Dim InnerVar As Integer
                Dim stNCMBtrdReport As New M2MSummaryRes
                stNCMBtrdReport.M2MCFSummary = New M2MSummary(49) {}
                ' For 120 rows, PktCount starts at Ceiling(2.4) = 3. The sends at i = 49 and i =
                ' 99 carry 2 and 1, and the final 20 rows go out with 0.
                stNCMBtrdReport.PktCount = CInt(Math.Ceiling(dt.Rows.Count / 50))

                For i As Integer = 0 To dt.Rows.Count - 1
                    InnerVar = i Mod 50
                    With stNCMBtrdReport.M2MCFSummary(InnerVar)
                        .clientCode = dt.Rows(i).Item("ClientCode").ToString.Trim
                        .Clientname = dt.Rows(i).Item("ClientName").ToString.Trim
                        .CustCode = dt.Rows(i).Item("CustCode").ToString.Trim
                        .LedBal = CDbl(dt.Rows(i).Item("LedBalFNO")) * 100
                        .InitSMgn = CDbl(dt.Rows(i).Item("InitSPANMgn")) * 100
                        .InitEMgn = CDbl(dt.Rows(i).Item("InitExpMgn")) * 100
                        .FNOM2M = CDbl(dt.Rows(i).Item("FNOMTM")) * 100
                        .OptBuyPrem = CDbl(dt.Rows(i).Item("OptBuyPrem")) * 100
                        .OptSellPrem = CDbl(dt.Rows(i).Item("OptSellPrem")) * 100

                        ' When both OptBSPrem and OptM2M exist, OptM2M wins because it is written
                        ' second.
                        If dt.Columns.IndexOf("OptBSPrem") <> -1 Then
                            .OptM2M = CDbl(dt.Rows(i).Item("OptBSPrem")) * 100
                        End If

                        If dt.Columns.IndexOf("OptM2M") <> -1 Then
                            .OptM2M = CDbl(dt.Rows(i).Item("OptM2M")) * 100
                        End If

                        .CurrSMgn = CDbl(dt.Rows(i).Item("SPANMgn")) * 100
                        .CurrEMgn = CDbl(dt.Rows(i).Item("ExposureMgn")) * 100
                        ' Optional columns are looked up by name on every row, and an absent
                        ' column leaves its field at the default. Several columns land in
                        ' differently named fields, such as Collateral into MktLot and M2MPerc
                        ' into PDReq.
                        If dt.Columns.IndexOf("Collateral") <> -1 Then
                            .MktLot = CDbl(dt.Rows(i).Item("Collateral")) * 100
                        End If


                        If dt.Columns.IndexOf("OptLiqValue") <> -1 Then
                            .OptPosn = CDbl(dt.Rows(i).Item("OptLiqValue")) * 100
                        End If

                        If dt.Columns.IndexOf("CollateralAHC") <> -1 Then
                            .LedBalColl = CDbl(dt.Rows(i).Item("CollateralAHC")) * 100
                        End If

                        If dt.Columns.IndexOf("M2MPerc") <> -1 Then
                            .PDReq = CDbl(dt.Rows(i).Item("M2MPerc")) * 100
                        End If

                        If dt.Columns.IndexOf("MarginPerc") <> -1 Then
                            .TotalCurrMgn = CDbl(dt.Rows(i).Item("MarginPerc")) * 100
                        End If
                        If dt.Columns.IndexOf("DayObligation") <> -1 Then
                            .M2MDayObligation = CDbl(dt.Rows(i).Item("DayObligation")) * 100
                        End If
                        If dt.Columns.IndexOf("NetObligation") <> -1 Then
                            .M2MNetObligation = CDbl(dt.Rows(i).Item("NetObligation")) * 100
                        End If
                        If dt.Columns.IndexOf("TDayBal") <> -1 Then
                            .CombinedLed = CDbl(dt.Rows(i).Item("TDayBal")) * 100
                        End If
                        If dt.Columns.IndexOf("NETM2M") <> -1 Then
                            .NETM2M = CDbl(dt.Rows(i).Item("NETM2M")) * 100
                        End If

                        If dt.Columns.IndexOf("StockValue") <> -1 Then
                            ' StockValue is the only column that goes through Conv2Dbl, and it is
                            ' not multiplied by 100.
                            .StockValue = Conv2Dbl(dt.Rows(i).Item("StockValue"))
                        End If

                        If dt.Columns.IndexOf("bansc") <> -1 Then
                            .bansc = CShort(dt.Rows(i).Item("bansc"))
                        End If

                        ' Unlike most optional fields, nearexpiry is set explicitly to 0 when its
                        ' column is absent.
                        If dt.Columns.IndexOf("nearexpiry") <> -1 Then
                            .nearexpiry = CShort(dt.Rows(i).Item("nearexpiry"))
                        Else
                            .nearexpiry = 0
                        End If

                        ' When this column is absent, the field is set to Int64.MaxValue instead
                        ' of zero, so a missing column can be told apart from a real zero.
                        If dt.Columns.IndexOf("IncDecSpanMgn") <> -1 Then
                            .IncDecSpanMgn = CDbl(dt.Rows(i).Item("IncDecSpanMgn")) * 100
                        Else
                            .IncDecSpanMgn = Int64.MaxValue
                        End If
                        If dt.Columns.IndexOf("IncDecExpMgn") <> -1 Then
                            .IncDecExpMgn = CDbl(dt.Rows(i).Item("IncDecExpMgn")) * 100
                        Else
                            .IncDecExpMgn = Int64.MaxValue
                        End If
                        If dt.Columns.IndexOf("IncDecTotalMgn") <> -1 Then
                            .IncDecTotalMgn = CDbl(dt.Rows(i).Item("IncDecTotalMgn")) * 100
                        Else
                            .IncDecTotalMgn = Int64.MaxValue
                        End If

                        If dt.Columns.IndexOf("shortmargin") <> -1 Then
                            .shortmargin = CDbl(dt.Rows(i).Item("shortmargin")) * 100
                        End If

                        If dt.Columns.IndexOf("FamilyCode") <> -1 Then
                            .FamilyCode = dt.Rows(i).Item("FamilyCode").ToString.Trim
                        End If

                        If dt.Columns.IndexOf("BranchCode") <> -1 Then
                            .BranchCode = dt.Rows(i).Item("BranchCode").ToString.Trim
                        End If

                        If dt.Columns.IndexOf("RMName") <> -1 Then
                            .RMName = dt.Rows(i).Item("RMName").ToString.Trim
                        End If

                        If dt.Columns.IndexOf("ChequeReceived") <> -1 Then
                            .ChequeReceived = CDbl(dt.Rows(i).Item("ChequeReceived")) * 100
                        End If

                        If dt.Columns.IndexOf("CollateralBod") <> -1 Then
                            .CollateralBOD = CDbl(dt.Rows(i).Item("CollateralBod")) * 100
                        End If

                        If dt.Columns.IndexOf("BranchName") <> -1 Then
                            .BranchName = dt.Rows(i).Item("BranchName").ToString.Trim
                        End If

                        If dt.Columns.IndexOf("MTM") <> -1 Then
                            .MTM = CDbl(dt.Rows(i).Item("MTM")) * 100
                        End If
                        If dt.Columns.IndexOf("Risk") <> -1 Then
                            .Risk = CDbl(dt.Rows(i).Item("Risk")) * 100
                        End If
                        If dt.Columns.IndexOf("Utilization") <> -1 Then
                            .Utilization = CDbl(dt.Rows(i).Item("Utilization")) * 100
                        End If
                        If dt.Columns.IndexOf("TotalFunds") <> -1 Then
                            .TotalFunds = CDbl(dt.Rows(i).Item("TotalFunds")) * 100
                        End If
                        ' Follows the same send rule as the equity report: a packet goes out at
                        ' every 50th row unless that row is the last one.
                        If (i + 1) Mod 50 = 0 Then
                            If i <> dt.Rows.Count - 1 Then
                                stNCMBtrdReport.PktCount = stNCMBtrdReport.PktCount - 1
                                SendData2Clients(stNCMBtrdReport, MessageCodes.MSG_CODE_FNOM2MSUMMARY, SocketID)
                                stNCMBtrdReport.M2MCFSummary = New M2MSummary(49) {}
                            End If
                        End If
                    End With
                Next
                ' The final packet carries PktCount 0 and is sent even for an empty table.
                stNCMBtrdReport.PktCount = 0
                SendData2Clients(stNCMBtrdReport, MessageCodes.MSG_CODE_FNOM2MSUMMARY, SocketID)


            Else
                SendErrorMsg(SocketID, m_FuncResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Unlike the equity report, the catch here sends a fixed error text rather than the
            ' business-layer message.
            SendErrorMsg(SocketID, "Unable to  Process FNO M2M Summary V New Request", MsgCd)
        End Try
    End Sub

End Module
