' Routes each client-position menu request to the handler for its message code. The public entry
' point hands the raw request bytes, socket id and code to a fixed chain of private dispatchers:
' client data, all-client data, arbitrage, dealer, family, then others. The chain stops at the
' first dispatcher that claims the code. Each dispatcher assumes it will handle the code and drops
' to False only in its Case Else, so the final Boolean says whether any group matched. Exceptions
' are logged through ErrorLog and not rethrown, and every handler gets the bytes, socket id and
' code unchanged.
Imports ClassLibrary.mdlCommon

Partial Public Module mdlReq_ClientPosition
    ''' <summary>
    ''' Returns True when one dispatcher in the chain recognised Msgcd, and False when none did. The
    ''' request bytes are not inspected here; only the code decides where they go.
    ''' </summary>
    Public Function ProcessBytesResClientPosnMenu(ByVal BytesRes As Byte(), ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes) As Boolean
        'Used to Process clients Cash and FNO Positions
        'processes requests on the xHawkEye menu

        Dim blnProcessed As Boolean = False

        Try
            ' Order decides which group wins if two ever listed the same code. For example,
            ' DealerNetPosRequest makes the client-data and all-client dispatchers return False,
            ' then arbitrage returns False, then the dealer dispatcher returns True, so family and
            ' others are skipped.
            If blnProcessed = False Then blnProcessed = ProcessBytesResClientData(BytesRes, SocketID, Msgcd)
            If blnProcessed = False Then blnProcessed = ProcessBytesResAllClientData(BytesRes, SocketID, Msgcd)
            If blnProcessed = False Then blnProcessed = ProcessBytesResArbitrage(BytesRes, SocketID, Msgcd)
            If blnProcessed = False Then blnProcessed = ProcessBytesResDealer(BytesRes, SocketID, Msgcd)
            If blnProcessed = False Then blnProcessed = ProcessBytesResFamily(BytesRes, SocketID, Msgcd)
            If blnProcessed = False Then blnProcessed = ProcessBytesResOthers(BytesRes, SocketID, Msgcd)

        Catch ex As Exception
            ' If an exception reaches this level, the value stored by the last completed call is
            ' what gets returned.
            ErrorLog(ex)
        End Try
        Return blnProcessed
    End Function

    ''' <summary>
    ''' Handles single-client position requests. blnProcessed starts True, so a matching Case still
    ''' reports the code as handled even if its handler throws, because the Catch below never resets
    ''' it to False.
    ''' </summary>
    Private Function ProcessBytesResClientData(ByVal BytesRes As Byte(), ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes) As Boolean
        Dim blnProcessed As Boolean = True

        Try
            Select Case Msgcd
                Case xHawkEyeStructures.mdlStructures.MessageCodes.ClientwiseFullPosition
                    ' Only the full-position code sends the SPAN status reply. It goes out on the
                    ' same socket before the position data and the last-trade-time reply, with an
                    ' empty string as its text argument.
                    SendSpanStatus(SocketID, xHawkEyeStructures.mdlStructures.MessageCodes.SPANStatus, "") 'LogOn  Span Status
                    ProcessClientPositionDataRequest(BytesRes, SocketID, Msgcd)
                    ' Most cases here follow the position reply with a last-trade-time reply built
                    ' from the same request bytes and code.
                    ProcessLastTradeTime(BytesRes, SocketID, Msgcd)

                Case xHawkEyeStructures.mdlStructures.MessageCodes.CLPosnTMBOD
                    ProcessTMClientPositionDataRequest(BytesRes, SocketID, Msgcd)
                    ProcessLastTradeTime(BytesRes, SocketID, Msgcd)

                ' The only case in this group that does not call ProcessLastTradeTime afterwards.
                Case xHawkEyeStructures.mdlStructures.MessageCodes.CLPosnBODTMNew
                    ProcessCLPosnBODTMNewRequest(BytesRes, SocketID, Msgcd)

                ' The FNO, currency, cash, commodity report and commodity position codes all share
                ' ProcessClientPositionDataRequest. The handler receives Msgcd unchanged, so only
                ' the code passed through separates these requests.
                Case xHawkEyeStructures.mdlStructures.MessageCodes.ClientwiseFNOPosition
                    ProcessClientPositionDataRequest(BytesRes, SocketID, Msgcd)
                    ProcessLastTradeTime(BytesRes, SocketID, Msgcd)

                Case xHawkEyeStructures.mdlStructures.MessageCodes.ClientwiseCurrencyPosition
                    ProcessClientPositionDataRequest(BytesRes, SocketID, Msgcd)
                    ProcessLastTradeTime(BytesRes, SocketID, Msgcd)

                Case xHawkEyeStructures.mdlStructures.MessageCodes.ClientwiseCashPosition
                    ProcessClientPositionDataRequest(BytesRes, SocketID, Msgcd)
                    ProcessLastTradeTime(BytesRes, SocketID, Msgcd)

                Case xHawkEyeStructures.mdlStructures.MessageCodes.ClientwiseReportCommodity
                    ProcessClientPositionDataRequest(BytesRes, SocketID, Msgcd)
                    ProcessLastTradeTime(BytesRes, SocketID, Msgcd)

                Case xHawkEyeStructures.mdlStructures.MessageCodes.ClientwiseCommodityPosition
                    ProcessClientPositionDataRequest(BytesRes, SocketID, Msgcd)
                    ProcessLastTradeTime(BytesRes, SocketID, Msgcd)

                Case xHawkEyeStructures.mdlStructures.MessageCodes.CRTIIReports
                    ' CRTII has its own handler but still follows it with the last-trade-time
                    ' reply, like the position cases above.
                    ProcessCRTIIRequest(BytesRes, SocketID, Msgcd)
                    ProcessLastTradeTime(BytesRes, SocketID, Msgcd)

                Case Else
                    ' Unrecognised codes return False so that the entry point moves on to the
                    ' all-client dispatcher.
                    blnProcessed = False
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return blnProcessed
    End Function

    ''' <summary>
    ''' Dispatches arbitrage report requests. It follows the same True-until-Case-Else rule, so a
    ''' handler exception still counts as handled. Several handlers also take a report tag string.
    ''' </summary>
    Private Function ProcessBytesResArbitrage(ByVal BytesRes As Byte(), ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes) As Boolean
        Dim blnProcessed As Boolean = True
        Try
            Select Case Msgcd
                Case xHawkEyeStructures.mdlStructures.MessageCodes.CashToFNOCreditPosn
                    ProcessArbitrageCashFNOPosn(BytesRes, SocketID, Msgcd)

                Case xHawkEyeStructures.mdlStructures.MessageCodes.ArbitrageAllSegmentPosition1
                    ProcessArbitrageAllSegmentPosn(BytesRes, SocketID, Msgcd)

                Case xHawkEyeStructures.mdlStructures.MessageCodes.ArbitrageReport1Request
                    ProcessArbitReport1Request(BytesRes, SocketID, Msgcd)

                Case xHawkEyeStructures.mdlStructures.MessageCodes.ArbitReportSectorWiseRequest
                    ProcessArbitReportISectorWiseRequest(BytesRes, SocketID, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.ArbitReport1DetRequest
                    ProcessArbitReport1DetRequest(BytesRes, SocketID, Msgcd)

                Case xHawkEyeStructures.mdlStructures.MessageCodes.ArbitReport3DetRequest
                    ProcessArbitReportISecWiseDetRequest(BytesRes, SocketID, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.ArbitrageReport2Request
                    ProcessArbitReport2Request(BytesRes, SocketID, Msgcd)

                Case xHawkEyeStructures.mdlStructures.MessageCodes.ArbitReport3Request
                    ' ArbitReport3Request and ArbitReport4Request both call
                    ' ProcessArbitReport3Request; the tag argument, "AR3" here and "AR4" below, is
                    ' the only difference between them.
                    ProcessArbitReport3Request(BytesRes, SocketID, "AR3", Msgcd) 'AR3
                Case xHawkEyeStructures.mdlStructures.MessageCodes.ArbitrageClientCurrencyPositionRequest
                    ' The currency and group-wise report 3 variants have their own handlers and
                    ' pass no tag.
                    ProcessArbitCurr3Request(BytesRes, SocketID, Msgcd) 'AR3
                Case xHawkEyeStructures.mdlStructures.MessageCodes.GrpWiseArbitReport3Request 'AR3_Grp
                    ProcessGrpWiseArbitReport3Request(BytesRes, SocketID, Msgcd) 'AR3_Grp

                Case xHawkEyeStructures.mdlStructures.MessageCodes.ArbitReport3DetailRequest
                    ' The report 3 detail and currency detail handlers get the "AR3" tag; the
                    ' group-wise detail handler takes none.
                    ProcessArbitReport3DetailRequest(BytesRes, SocketID, "AR3", Msgcd) 'AR3

                Case xHawkEyeStructures.mdlStructures.MessageCodes.ArbitrageClientCurrencyPositionDetailRequest
                    ProcessArbitCurr3DetailRequest(BytesRes, SocketID, "AR3", Msgcd) 'AR3

                Case xHawkEyeStructures.mdlStructures.MessageCodes.GrpWiseArbitReport3DetailRequest 'AR3_Grp_Det
                    ProcessGrpWiseArbitReport3DetailRequest(BytesRes, SocketID, Msgcd) 'AR3_Grp

                Case xHawkEyeStructures.mdlStructures.MessageCodes.ArbitReport4Request 'AR4
                    ' Same handler as ArbitReport3Request; only the "AR4" tag differs.
                    ProcessArbitReport3Request(BytesRes, SocketID, "AR4", Msgcd) 'AR4

                Case xHawkEyeStructures.mdlStructures.MessageCodes.ArbitReport5Request
                    ProcessArbitReport5Request(BytesRes, SocketID, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.ArbitReport6Request
                    ProcessArbitReport6Request(BytesRes, SocketID, Msgcd)

                Case Else
                    ' Unmatched arbitrage codes fall through to the dealer dispatcher.
                    blnProcessed = False
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return blnProcessed
    End Function

    ''' <summary>
    ''' Dispatches all-client requests. Most CRT codes come in pairs that pass the same segment tag
    ''' and flag: the plain code calls ProcessAllClientsCRTRequest and its AllSeg, CBSE or
    ''' AllSeg-style partner calls the Uni variant. For example, AllClientsCurCrtB passes ("B",
    ''' False) to the plain handler, and AllClientsCurCrtBAllSeg passes the same ("B", False) to
    ''' ProcessAllClientsCRTRequestUni.
    ''' </summary>
    Private Function ProcessBytesResAllClientData(ByVal BytesRes As Byte(), ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes) As Boolean
        Dim blnProcessed As Boolean = True

        Try

            Select Case Msgcd

                Case xHawkEyeStructures.mdlStructures.MessageCodes.AllSegmentClientPosition
                    ProcessAllSegClientPosnRequest(BytesRes, SocketID, Msgcd)

                ' CurAll codes pass True as the flag and CurCrt codes further down pass False; the
                ' tag string is forwarded to the handler as written.
                Case xHawkEyeStructures.mdlStructures.MessageCodes.AllClientsCurAllCrtF
                    ProcessAllClientsCRTRequest(BytesRes, SocketID, "CF", True, Msgcd)

                Case xHawkEyeStructures.mdlStructures.MessageCodes.AllClientsCurAllCrtC
                    ProcessAllClientsCRTRequest(BytesRes, SocketID, "C", True, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.AllClientsCurAllCrtCBSE
                    ProcessAllClientsCRTRequestUni(BytesRes, SocketID, "C", True, Msgcd)

                Case xHawkEyeStructures.mdlStructures.MessageCodes.AllClientsCurAllCrtC2
                    ProcessAllClientsCRTRequest(BytesRes, SocketID, "C2", True, Msgcd)

                Case xHawkEyeStructures.mdlStructures.MessageCodes.AllClientsCurAllCrtFno
                    ProcessAllClientsCRTRequest(BytesRes, SocketID, "F", True, Msgcd)

                Case xHawkEyeStructures.mdlStructures.MessageCodes.AllClientsCurAllCrtFQ
                    ProcessAllClientsCRTRequest(BytesRes, SocketID, "FQ", True, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.AllClientsCurAllCrtFQAllSeg
                    ProcessAllClientsCRTRequestUni(BytesRes, SocketID, "FQ", True, Msgcd)

                Case xHawkEyeStructures.mdlStructures.MessageCodes.AllClientsCurAllCrtC2Fq
                    ' This code passes the tag "CQ".
                    ProcessAllClientsCRTRequest(BytesRes, SocketID, "CQ", True, Msgcd)

                Case xHawkEyeStructures.mdlStructures.MessageCodes.AllClientsCurCrtF
                    ' From here on the CurCrt codes pass False, each with its tag matching the
                    ' CurAll case above it.
                    ProcessAllClientsCRTRequest(BytesRes, SocketID, "CF", False, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.AllClientsCurCrtFAllSeg
                    ProcessAllClientsCRTRequestUni(BytesRes, SocketID, "CF", False, Msgcd)

                Case xHawkEyeStructures.mdlStructures.MessageCodes.AllClientsCurCrtC
                    ProcessAllClientsCRTRequest(BytesRes, SocketID, "C", False, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.AllClientsCurCrtCAllSeg
                    ProcessAllClientsCRTRequestUni(BytesRes, SocketID, "C", False, Msgcd)

                Case xHawkEyeStructures.mdlStructures.MessageCodes.AllClientsCurCrtB
                    ProcessAllClientsCRTRequest(BytesRes, SocketID, "B", False, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.AllClientsCurCrtBAllSeg
                    ProcessAllClientsCRTRequestUni(BytesRes, SocketID, "B", False, Msgcd)

                Case xHawkEyeStructures.mdlStructures.MessageCodes.AllClientsCurCrtN
                    ProcessAllClientsCRTRequest(BytesRes, SocketID, "N", False, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.AllClientsCurCrtNAllSeg
                    ProcessAllClientsCRTRequestUni(BytesRes, SocketID, "N", False, Msgcd)


                Case xHawkEyeStructures.mdlStructures.MessageCodes.AllClientsCurCrtFno
                    ProcessAllClientsCRTRequest(BytesRes, SocketID, "F", False, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.AllClientsCurCrtFnoAllSeg
                    ProcessAllClientsCRTRequestUni(BytesRes, SocketID, "F", False, Msgcd)


                Case xHawkEyeStructures.mdlStructures.MessageCodes.AllClientScripWiseQuantityRequest
                    ' Scrip-wise quantity requests pass "C" to the plain handler and "C" or "F" to
                    ' the Uni variant. ScripWiseFNOQuantityRequest has its own handler and takes
                    ' no tag.
                    ProcessAllClScripWiseQtyRequest(BytesRes, SocketID, "C", Msgcd)

                Case xHawkEyeStructures.mdlStructures.MessageCodes.AllClientScripWiseQtyReqUni
                    ProcessAllClScripWiseQtyRequestUni(BytesRes, SocketID, "C", Msgcd)

                Case xHawkEyeStructures.mdlStructures.MessageCodes.ScripWiseFNOQuantityRequest
                    ProcessScripWiseFNOQtyRequest(BytesRes, SocketID, Msgcd)

                Case xHawkEyeStructures.mdlStructures.MessageCodes.AllClientScripWiseQtyReqUniFNO
                    ProcessAllClScripWiseQtyRequestUni(BytesRes, SocketID, "F", Msgcd)

                Case xHawkEyeStructures.mdlStructures.MessageCodes.VendorWiseClientPosn
                    ' Vendor-wise client position is the last code this group claims; anything
                    ' else falls to the arbitrage dispatcher.
                    ProcessVenClientPosn(BytesRes, SocketID, Msgcd)

                Case Else
                    blnProcessed = False
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return blnProcessed
    End Function

    ''' <summary>
    ''' Dispatches dealer requests. The intraday and term-wise handlers are each shared by three
    ''' codes, which differ only in the tag "C", "F" or "CF".
    ''' </summary>
    Private Function ProcessBytesResDealer(ByVal BytesRes As Byte(), ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes) As Boolean
        Dim blnProcessed As Boolean = True

        Try
            Select Case Msgcd
                Case xHawkEyeStructures.mdlStructures.MessageCodes.DealerNetPosRequest
                    ProcessDealerNetPosnRequest(BytesRes, SocketID, Msgcd)

                Case xHawkEyeStructures.mdlStructures.MessageCodes.DealerwisePositionRequest
                    ProcessDealerWiseTurnoverRequest(BytesRes, SocketID, Msgcd)

                Case xHawkEyeStructures.mdlStructures.MessageCodes.CFClientIntraDayPosition
                    ' The intraday codes and CFClientDealerPositionRequest all share
                    ' ProcessClIntraDealerRequest, so any change there affects all three.
                    ProcessClIntraDealerRequest(BytesRes, SocketID, "C", Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.FOClientIntraDayPosition
                    ProcessClIntraDealerRequest(BytesRes, SocketID, "F", Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.CFClientDealerPositionRequest
                    ProcessClIntraDealerRequest(BytesRes, SocketID, "CF", Msgcd)

                Case xHawkEyeStructures.mdlStructures.MessageCodes.CFTermWiseDealerSummary
                    ' The term-wise summary codes pass the same three tags to
                    ' ProcessTermWiseDealerSummaryRequest.
                    ProcessTermWiseDealerSummaryRequest(BytesRes, SocketID, "C", Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.FOTermWiseDealerSummary
                    ProcessTermWiseDealerSummaryRequest(BytesRes, SocketID, "F", Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.CFTermWiseDealerSummaryAll
                    ProcessTermWiseDealerSummaryRequest(BytesRes, SocketID, "CF", Msgcd)

                Case Else
                    ' Unmatched dealer codes continue to the family dispatcher.
                    blnProcessed = False
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return blnProcessed
    End Function


    ''' <summary>
    ''' Dispatches family-position requests. All six codes call one handler with a tag ("CF", "C" or
    ''' "F") and a flag. The flag is True for the Full codes and False for the others, so
    ''' FamilyClientPositionC becomes ("C", False).
    ''' </summary>
    Private Function ProcessBytesResFamily(ByVal BytesRes As Byte(), ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes) As Boolean
        Dim blnProcessed As Boolean = True

        Try
            Select Case Msgcd
                Case xHawkEyeStructures.mdlStructures.MessageCodes.FamilyClientPositionFullCF
                    ProcessFamRepClPositionRequest(BytesRes, SocketID, "CF", True, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.FamilyClientPositionFullC
                    ProcessFamRepClPositionRequest(BytesRes, SocketID, "C", True, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.FamilyClientPositionFullF
                    ProcessFamRepClPositionRequest(BytesRes, SocketID, "F", True, Msgcd)

                Case xHawkEyeStructures.mdlStructures.MessageCodes.FamilyClientPositionCF
                    ProcessFamRepClPositionRequest(BytesRes, SocketID, "CF", False, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.FamilyClientPositionC
                    ProcessFamRepClPositionRequest(BytesRes, SocketID, "C", False, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.FamilyClientPositionF
                    ProcessFamRepClPositionRequest(BytesRes, SocketID, "F", False, Msgcd)

                Case Else
                    ' Unmatched family codes continue to the last dispatcher.
                    blnProcessed = False
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return blnProcessed
    End Function

    ''' <summary>
    ''' Last group in the chain; it covers premium limits, collateral and naked-short requests. The
    ''' naked-short handlers are called through mdlReq_MoreReports by name.
    ''' </summary>
    Private Function ProcessBytesResOthers(ByVal BytesRes As Byte(), ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes) As Boolean
        Dim blnProcessed As Boolean = True

        Try
            Select Case Msgcd
                Case xHawkEyeStructures.mdlStructures.MessageCodes.ClientPremiumLimitsPosition
                    ProcessOptionPremiumDataRequest(BytesRes, SocketID, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.CashCollateralPosition
                    ProcessCashCollateralDataRequest(BytesRes, SocketID, Msgcd)

                Case xHawkEyeStructures.mdlStructures.MessageCodes.FNOCollateralPosition
                    ProcessFNOCollateralDataRequest(BytesRes, SocketID, Msgcd)

                Case xHawkEyeStructures.mdlStructures.MessageCodes.NakedShortCash
                    mdlReq_MoreReports.ProcessNakedShortCashRequest(BytesRes, SocketID, Msgcd)

                Case xHawkEyeStructures.mdlStructures.MessageCodes.NakedShortFNO
                    mdlReq_MoreReports.ProcessNakedShortFNORequest(BytesRes, SocketID, Msgcd)

                Case Else
                    ' Being last in the chain, False here means no group recognised the code, so
                    ' the entry point returns False for this request.
                    blnProcessed = False
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return blnProcessed
    End Function

End Module
