Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports ClassLibrary
Imports xHawkEyeStructures.mdlStructures

''' <summary>
''' The commodity and currency requests of the client program (mdlReq_MCXNCDEX, mdlReq_ACE, mdlReq_AllCommodity, mdlReq_UCX,
''' mdlReq_SPOT, mdlReq_ICEX, mdlReq_DGCX, mdlReq_MCXSX, mdlReq_Currency, mdlReq_CDEq) over a real socket, answered by the
''' procedures of db/230_requests_commodity.sql from the rows put in once: client CMX01's MCX trades through the MCX trade
''' import (a buy of 100 GOLD at 60000 and a sell of 40 at 60500 on terminal 101), its BOD of 10 at 59000, the MCX SPAN file's
''' GOLD (lot 10, close 61000, SPAN 50000 a lot) and 1 % exposure, a ledger credit of 200000; and on every other segment a
''' buy of 100 at 50 and a sell of 40 at 55 on terminal 201, with a close of 61 and a SPAN of 7.25 a unit. So MCX nets 70
''' with an M2M of 100000 and a SPAN margin of 350000; another segment nets 60 (worth 3660) with an M2M of 860, a SPAN
''' margin of 435 and a turnover of 7200.
''' </summary>
Public Class CommodityRequestTests
    Private Shared ReadOnly m_oLock As New Object
    Private Shared m_bSeeded As Boolean

    ''' <summary>Symbol of each segment's contract other than MCX's GOLD (ExchSegment numbers).</summary>
    Private Shared ReadOnly m_aSymbols As String(,) = {{"3", "USDINR"}, {"5", "EURINR"}, {"6", "GUARSEED"}, {"7", "DIAMOND"},
        {"9", "COTTON"}, {"10", "NSELGOLD"}, {"12", "CRUDEUCX"}, {"14", "SXFUT"}, {"15", "DGGOLD"}, {"16", "GBPINR"}, {"20", "IPOIL"}}

    Friend Shared Sub Seed()
        SyncLock m_oLock
            If m_bSeeded Then Return
            Dim sConn As String = DatabaseTests.ConnStr()
            DatabaseTests.Exec("DELETE FROM Trades WHERE ClientCode = 'CMX01'")
            DatabaseTests.Exec("DELETE FROM ClientPositionDaily WHERE ClientCode = 'CMX01'")
            DatabaseTests.Exec("DELETE FROM CUSTOMERMASTER WHERE ClientCode = 'CMX01'")
            DatabaseTests.Exec("DELETE FROM Ledger WHERE ClientCode = 'CMX01'")
            DatabaseTests.Exec("INSERT INTO CUSTOMERMASTER (ClientCode, ClientName, BranchID, GroupCode, FamilyCode, DealerCode) VALUES ('CMX01', 'Commodity One', 'BR01', 'A', 'FMX1', 'DLR1')")
            DatabaseTests.Exec("INSERT INTO Ledger (ClientCode, Exchange, Segment, VoucherDate, Amount, DrCr) VALUES ('CMX01', 'MCX', 'COMMODITY', GETDATE(), 200000, 'C')")
            ' CMX02 of branch BR02 holds a BOD position in USDINR and has not traded today.
            DatabaseTests.Exec("DELETE FROM ClientPositionDaily WHERE ClientCode = 'CMX02'", "DELETE FROM CUSTOMERMASTER WHERE ClientCode = 'CMX02'",
                "INSERT INTO CUSTOMERMASTER (ClientCode, ClientName, BranchID, GroupCode, FamilyCode, DealerCode) VALUES ('CMX02', 'Commodity Two', 'BR02', 'A', 'FMX2', 'DLR2')",
                "INSERT INTO ClientPositionDaily (ClientCode, Seg, Exch, ExchType, ScripCode, ScripCodeNse, Series, Expiry, NetQty, Rate) VALUES ('CMX02', 3, 'M', 'M', '1003', 'USDINR', 'FUT', 1486252800, 5, 60)",
                "INSERT INTO ClientPositionDaily (ClientCode, Seg, Exch, ExchType, ScripCode, ScripCodeNse, Series, Expiry, NetQty, Rate) VALUES ('CMX02', 14, 'M', 'M', '1114', 'SXOTHER', 'FUT', 1488672000, 5, 60)")
            ' The MCX trade file: 37 comma separated fields, the scrip in field 4, the client in 19, the time in 24.
            Dim iExpiry As Integer = CInt((New Date(2027, 2, 5) - #1/1/1980#).TotalSeconds)
            Dim sTime As String = Format(Now, "dd MMM yyyy")
            Dim sFile As String = Path.Combine(Path.GetTempPath(), "mcx_" & Guid.NewGuid.ToString("N") & ".txt")
            File.WriteAllText(sFile, McxLine("9001", "1", "100", "60000", sTime & " 10:00:00", "501") & vbCrLf &
                                     McxLine("9002", "2", "40", "60500", sTime & " 10:30:00", "502") & vbCrLf)
            xHawkEyeServer.mdlCommon.g_sConnStr = sConn
            xSPAN.mdlCommon.g_sSpanConnStr = sConn
            If xHawkEyeServer.mdlCommon.gblVar.ClientType Is Nothing Then xHawkEyeServer.mdlCommon.gblVar.ClientType = "STD"
            Dim bAutoSpan As Boolean = xHawkEyeServer.mdlCommon.g_bisAutoSpanRunning
            Try
                xHawkEyeServer.mdlCommon.g_iMXLinesRead = 0
                xHawkEyeServer.mdlCommon.g_bisAutoSpanRunning = True
                Dim oRead As New xHawkEyeServer.clsReadTrdFile("", 0)
                oRead.UploadType = xHawkEyeServer.eUploadType.MCX
                oRead.FileName = sFile
                oRead.ReadTrdFile(Nothing)
            Finally
                xHawkEyeServer.mdlCommon.g_bisAutoSpanRunning = bAutoSpan
                File.Delete(sFile)
            End Try
            DatabaseTests.Exec("INSERT INTO ClientPositionDaily (ClientCode, Seg, Exch, ExchType, ScripCode, ScripCodeNse, Series, Expiry, NetQty, Rate) " &
                 "VALUES ('CMX01', 4, 'M', 'M', 'GOLD', 'GOLD', '', " & iExpiry & ", 10, 59000)")
            DatabaseTests.Exec("DELETE FROM SPANMCX WHERE ScripName = 'GOLD'")
            DatabaseTests.Exec("INSERT INTO SPANMCX (ScripName, LotSize, ClosePrice, SPANMgnPerLot, ExpMgnPerLot, Expirydt) VALUES ('GOLD', 10, 61000, 50000, 0, '20270205')")
            DatabaseTests.Exec("DELETE FROM UploadFileName WHERE FName = 'cmx_span.xml'")
            For Each sType As String In {"SPANMCX", "SPANNCDEX", "SPANICEX", "SPANACE", "SPANSPOT", "SPANNSECurr", "SPANBSECurr"}
                DatabaseTests.Exec("INSERT INTO UploadFileName (FType, FName, DataDt) VALUES ('" & sType & "', 'cmx_span.xml', GETDATE())")
            Next
            DatabaseTests.Exec("DELETE FROM ExposureMarginMCX WHERE ScripName = 'GOLD'")
            DatabaseTests.Exec("INSERT INTO ExposureMarginMCX (ScripName, ExposureMgn) VALUES ('GOLD', 1)")
            For i As Integer = 0 To m_aSymbols.GetLength(0) - 1
                Dim sSeg As String = m_aSymbols(i, 0)
                Dim sSym As String = m_aSymbols(i, 1)
                For Each sSide As String In {"B,100,50,8001", "S,40,55,8002"}
                    Dim a() As String = sSide.Split(","c)
                    DatabaseTests.Exec("INSERT INTO Trades (Seg, Exch, ExchType, TradeDate, TradeTime, ClientCode, BranchID, ScripCode, Symbol, Series, Expiry, " &
                         "BuySell, Qty, Rate, Value, TradeNo, OrderNo, TerminalID) VALUES (" & sSeg & ", 'M', 'M', GETDATE(), GETDATE(), 'CMX01', 'BR01', '" &
                         (1000 + CInt(sSeg)) & "', '" & sSym & "', 'FUT', " & iExpiry & ", '" & a(0) & "', " & a(1) & ", " & a(2) & ", " & CInt(a(1)) * CInt(a(2)) & ", '" &
                         a(3) & sSeg & "', '" & a(3) & "', '201')")
                Next
                DatabaseTests.Exec("DELETE FROM SPANNEW WHERE ScripName = '" & sSym & "'")
                DatabaseTests.Exec("INSERT INTO SPANNEW (ScripName, LotSize, ClosePrice, SPANMgnPerLot, ExpMgnPerLot, Expirydt, Seg) VALUES ('" & sSym & "', 1, 61, 7.25, 0, '20270205', " & sSeg & ")")
            Next
            ' A cash buy of 73 SXCASH at 51, which the MCX-SX cash scrip-wise request reads.
            DatabaseTests.Exec("INSERT INTO Trades (Seg, Exch, ExchType, TradeDate, TradeTime, ClientCode, BranchID, ScripCode, Symbol, Series, BuySell, Qty, Rate, Value, TradeNo, OrderNo, TerminalID) " &
                 "VALUES (0, 'N', 'C', GETDATE(), GETDATE(), 'CMX01', 'BR01', '1099', 'SXCASH', 'EQ', 'B', 73, 51, 3723, '80010', '8001', '201')")
            m_bSeeded = True
        End SyncLock
    End Sub

    Private Shared Function McxLine(ByVal sTradeNo As String, ByVal sBuySell As String, ByVal sQty As String, ByVal sRate As String,
                                    ByVal sTime As String, ByVal sOrderNo As String) As String
        Dim a(36) As String
        For i As Integer = 0 To 36 : a(i) = "" : Next
        a(0) = sTradeNo : a(3) = "FUTCOM" : a(4) = "GOLD" : a(5) = "05FEB2027" : a(7) = "0" : a(13) = "101"
        a(15) = sBuySell : a(16) = sQty : a(17) = sRate : a(19) = "CMX01" : a(24) = sTime : a(26) = sOrderNo
        Return String.Join(",", a)
    End Function

    ''' <summary>
    ''' The request of login CLIENT1 (a head-office login) for client sClient ("" every client): "P" a ClientPosnRequest,
    ''' "D" a ClientPositionDataRequest, "N" a stClientPosnRequestNew, "E" a stEVNOBEXDataRequest; "F" a ClientPosnRequest
    ''' with Filter 1; "X" with Filter 1, Filter1 1 and the Expiry of the seeded trades (5 Feb 2027); "B" a stDealerIDRequest for branch sClient in NSE currency (3).
    ''' </summary>
    Friend Shared Function Request(ByVal sKind As String, ByVal sClient As String) As Byte()
        If sKind = "B" Then
            Dim stDlr As New stDealerIDRequest
            stDlr.LoginID = "CLIENT1" : stDlr.DealerID = sClient : stDlr.BranchCode = "" : stDlr.Segment = "3"
            Return ClientServer.mdlCommon.Struct2Bytes(stDlr)
        End If
        If sKind = "N" Then
            Dim stNew As New stClientPosnRequestNew
            stNew.LoginID = "CLIENT1" : stNew.ClientCode = sClient : stNew.Segment = ""
            Return ClientServer.mdlCommon.Struct2Bytes(stNew)
        End If
        If sKind = "E" Then
            Dim stEv As New stEVNOBEXDataRequest
            stEv.LoginID = "CLIENT1" : stEv.ClientCode = sClient : stEv.Segment = "" : stEv.SymbolSeries = "" : stEv.FilterOption = "" : stEv.FilterOption1 = ""
            Return ClientServer.mdlCommon.Struct2Bytes(stEv)
        End If
        If sKind = "D" Then
            Dim stData As New ClientPositionDataRequest
            stData.LoginID = "CLIENT1" : stData.ClientCode = sClient : stData.Segment = "" : stData.Filter = ""
            Return ClientServer.mdlCommon.Struct2Bytes(stData)
        End If
        Dim stReq As New ClientPosnRequest
        stReq.DealerID = "" : stReq.LoginID = "CLIENT1" : stReq.ClientCode = sClient : stReq.ScripName = "" : stReq.MktIncDec = ""
        stReq.BranchCode = "" : stReq.Series = "" : stReq.Segment = "" : stReq.Lineage = "" : stReq.Exch = ""
        If sKind = "F" OrElse sKind = "X" Then stReq.Filter = 1
        If sKind = "X" Then stReq.Filter1 = 1 : stReq.Expiry = CLng((New Date(2027, 2, 5) - #1/1/1980#).TotalSeconds)
        Return ClientServer.mdlCommon.Struct2Bytes(stReq)
    End Function

    ''' <summary>
    ''' Sends the request after the login and returns the first reply under RepCd; an error the server sends for the request
    ''' fails the test with its message.
    ''' </summary>
    Private Shared Function Ask(ByVal MsgCd As MessageCodes, ByVal sKind As String, ByVal sClient As String, ByVal RepCd As MessageCodes) As Byte()
        Seed()
        Using oClient As TcpClient = ServerRequestTests.Connect()
            Dim ns As NetworkStream = oClient.GetStream
            Assert.True(ServerRequestTests.Login(ns, "CLIENT@123").Success)
            ServerRequestTests.SendMsg(ns, MsgCd, Request(sKind, sClient))
            Dim iHdr As Integer = Marshal.SizeOf(GetType(ClientServer.MSG_HEADER))
            Do
                Dim stHdr As ClientServer.MSG_HEADER = CType(ClientServer.mdlCommon.Bytes2Struct(ServerRequestTests.ReadBytes(ns, iHdr), GetType(ClientServer.MSG_HEADER)), ClientServer.MSG_HEADER)
                Dim aPayLoad() As Byte = ServerRequestTests.ReadBytes(ns, stHdr.MsgLen - iHdr)
                If stHdr.MsgCd = CUShort(RepCd) Then Return aPayLoad
                If stHdr.MsgCd = CUShort(MessageCodes.Error_Msg) Then
                    Dim stErr As ErrorMessage = CType(ClientServer.mdlCommon.Bytes2Struct(aPayLoad, GetType(ErrorMessage)), ErrorMessage)
                    Assert.False(stErr.MsgCd = MsgCd, stErr.ErrorMessage)
                End If
            Loop
        End Using
    End Function

    ''' <summary>
    ''' The reply carries sText and the value dValue as the replies write numbers: as it is, times 100 or (a field whose
    ''' property scales it again) times 10000, in an Int32, Int64, Single or Double field.
    ''' </summary>
    Private Shared Sub AssertReply(ByVal aPayLoad() As Byte, ByVal sText As String, ByVal dValue As Double)
        Assert.Contains(sText, Text.Encoding.ASCII.GetString(aPayLoad))
        Dim sHex As String = BitConverter.ToString(aPayLoad)
        Dim bFound As Boolean = False
        For Each d As Double In {dValue, dValue * 100, dValue * 10000}
            For Each aValue() As Byte In {BitConverter.GetBytes(CLng(d)), BitConverter.GetBytes(CSng(d)), BitConverter.GetBytes(d)}
                If sHex.Contains(BitConverter.ToString(aValue)) Then bFound = True
            Next
            If Math.Abs(d) < Integer.MaxValue AndAlso sHex.Contains(BitConverter.ToString(BitConverter.GetBytes(CInt(d)))) Then bFound = True
        Next
        Assert.True(bFound, sText & ": no field holds " & dValue)
    End Sub

    <Theory>
    <InlineData(MessageCodes.REQ_CMDTY_CLIENTBO_MCX_EXCEL, "P", "CMX01", MessageCodes.MCXClPosnwithBOD, "GOLD", 100000.0)>
    <InlineData(MessageCodes.REQ_MCX_CLIENT_TRADES, "P", "CMX01", MessageCodes.Recieved_Customer_Trade_Position_MCX, "GOLD", 60500.0)>
    <InlineData(MessageCodes.REQ_MCX_TERMINAL_WISE_SUMMARY, "P", "", MessageCodes.MCXTerminalWiseSummary, "", 6000000.0)>
    <InlineData(MessageCodes.REQ_MCX_SUMMARY, "P", "", MessageCodes.MCXSummary611, "CMX01", 350000.0)>
    <InlineData(MessageCodes.REQ_MCX_LATESTSPAN, "P", "", MessageCodes.MCXLatestSPAN657, "GOLD", 50000.0)>
    <InlineData(MessageCodes.REQ_NCDEX_CLIENTBO_ALLCLIENTS, "P", "", MessageCodes.NCDEX_ALL_POSN_BOD_RESPONSE, "GUARSEED", 860.0)>
    <InlineData(MessageCodes.REQ_NCDEX_SUMMARY, "P", "", MessageCodes.NCDEXSummary618, "CMX01", 435.0)>
    <InlineData(MessageCodes.REQ_MCX_MARGIN_SHORTFALL, "D", "", MessageCodes._REC_GET_Client_MCX_NCDEX_CRBL_MARGIN_SHORTFALL, "CMX01", 350000.0)>
    <InlineData(MessageCodes.REQ_COMM_MARGIN_SHORTFALL, "P", "", MessageCodes.Req_MCX_NCDEX_MGN_SHORTFALL, "CMX01", 350000.0)>
    Public Sub MCXNCDEX_RequestAnswersFromTheRows(ByVal MsgCd As MessageCodes, ByVal sKind As String, ByVal sClient As String,
                                                  ByVal RepCd As MessageCodes, ByVal sText As String, ByVal dValue As Double)
        AssertReply(Ask(MsgCd, sKind, sClient, RepCd), sText, dValue)
    End Sub

    ''' <summary>
    ''' The CSS NCDEX position reply (mdlReq_CSS, ConvertDttoStructNCDEX) carries the position's quantity unit, which the
    ''' rows leave empty, not its exchange.
    ''' </summary>
    <Fact>
    Public Sub CSS_NCDEXPositionCarriesTheQuantityUnit()
        Dim stRes As xHawkEyeStructures.mdlStructNCDEX.stNCDEXClientPosnResponse = CType(ClientServer.mdlCommon.Bytes2Struct(
            Ask(MessageCodes.GET_CSS_CLIENT_POSN_BOD, "P", "CMX01", MessageCodes.GET_CSS_CLIENT_POSN_BOD),
            GetType(xHawkEyeStructures.mdlStructNCDEX.stNCDEXClientPosnResponse)), xHawkEyeStructures.mdlStructNCDEX.stNCDEXClientPosnResponse)
        Assert.Equal("GUARSEED", stRes.stNCDEXBaseData(0).NSEScripCode)
        Assert.Equal("", stRes.stNCDEXBaseData(0).Qtyunit)
    End Sub

    <Theory>
    <InlineData(MessageCodes.medREQUEST_ACE_CLPOSN_POSN, "D", "CMX01", MessageCodes.medRESPONSE_ACE_CLPOSN_POSN, "COTTON", 860.0)>
    <InlineData(MessageCodes.medREQUEST_ACE_CLWISE_TRADES_ALL, "P", "", MessageCodes.medRESPONSE_ACE_CLWISE_TRADES_All, "COTTON", 55.0)>
    <InlineData(MessageCodes.medREQUEST_ACE_TERMINAL_SUMM, "P", "", MessageCodes.medRESPONSE_ACE_TERMINAL_SUMM, "", 5000.0)>
    <InlineData(MessageCodes.medREQUEST_ACE_SUMM, "P", "", MessageCodes.medRESPONSE_ACE_SUMM, "CMX01", 860.0)>
    <InlineData(MessageCodes.medREQUEST_ACE_LATESTSPAN, "P", "", MessageCodes.medRESPONSE_ACE_LATESTSPAN, "COTTON", 7.25)>
    Public Sub ACE_RequestAnswersFromTheRows(ByVal MsgCd As MessageCodes, ByVal sKind As String, ByVal sClient As String,
                                             ByVal RepCd As MessageCodes, ByVal sText As String, ByVal dValue As Double)
        AssertReply(Ask(MsgCd, sKind, sClient, RepCd), sText, dValue)
    End Sub

    <Theory>
    <InlineData(MessageCodes.ReqICEXClPosnwithBOD, "D", "CMX01", MessageCodes.ResICEXClPosnwithBOD, "DIAMOND", 860.0)>
    <InlineData(MessageCodes.ReqICEXAllClWiseTrades, "P", "", MessageCodes.ResICEXAllClWiseTrades, "DIAMOND", 55.0)>
    <InlineData(MessageCodes.ReqICEXTeminalSummary, "P", "", MessageCodes.ResICEXTeminalSummary, "", 5000.0)>
    <InlineData(MessageCodes.ReqICEXSummary, "P", "", MessageCodes.ResICEXSummary, "CMX01", 860.0)>
    <InlineData(MessageCodes.ReqICEXLatestSPAN, "P", "", MessageCodes.ResICEXLatestSPAN, "DIAMOND", 7.25)>
    Public Sub ICEX_RequestAnswersFromTheRows(ByVal MsgCd As MessageCodes, ByVal sKind As String, ByVal sClient As String,
                                              ByVal RepCd As MessageCodes, ByVal sText As String, ByVal dValue As Double)
        AssertReply(Ask(MsgCd, sKind, sClient, RepCd), sText, dValue)
    End Sub

    <Theory>
    <InlineData(MessageCodes.SPOTCLIENTPOSITIONWITHBODREQUEST, "D", "CMX01", MessageCodes.SPOTCLIENTPOSITIONWITHBODRESPONSE, "NSELGOLD", 3660.0)>
    <InlineData(MessageCodes.SPOTCLIENTTRADEREQUEST, "P", "CMX01", MessageCodes.SPOTCLIENTTRADERESPONSE, "NSELGOLD", 55.0)>
    <InlineData(MessageCodes.SPOTTERMINALSUMMARYREQUEST, "P", "", MessageCodes.SPOTTERMINALSUMMARYRESPONSE, "", 5000.0)>
    <InlineData(MessageCodes.SPOTSUMMARYDATAREQUEST, "P", "", MessageCodes.SPOTSUMMARYDATARESPONSE, "CMX01", 860.0)>
    <InlineData(MessageCodes.SPOTSPANFILEDISPLAYREQUEST, "P", "", MessageCodes.SPOTLATESTSPANRESPONSE, "NSELGOLD", 7.25)>
    Public Sub SPOT_RequestAnswersFromTheRows(ByVal MsgCd As MessageCodes, ByVal sKind As String, ByVal sClient As String,
                                              ByVal RepCd As MessageCodes, ByVal sText As String, ByVal dValue As Double)
        AssertReply(Ask(MsgCd, sKind, sClient, RepCd), sText, dValue)
    End Sub

    <Theory>
    <InlineData(MessageCodes.UCXCLIENTPOSNBOD_MSG, "P", "CMX01", MessageCodes.UCXCLIENTPOSNBOD_MSG, "CRUDEUCX", 860.0)>
    <InlineData(MessageCodes.UCXCLIENTWISETRADES_MSG, "P", "CMX01", MessageCodes.UCXCLIENTWISETRADES_MSG, "CRUDEUCX", 55.0)>
    <InlineData(MessageCodes.UCXSUMMARY_MSG, "P", "", MessageCodes.UCXSUMMARY_MSG, "CMX01", 435.0)>
    <InlineData(MessageCodes.REQUEST_CLWISETO_MSG_UCX, "P", "", MessageCodes.REQUEST_CLWISETO_MSG_UCX, "CMX01", 7200.0)>
    <InlineData(MessageCodes.REQUEST_OURMKTPOSN_MSG_UCX, "P", "", MessageCodes.REQUEST_OURMKTPOSN_MSG_UCX, "CRUDEUCX", 3660.0)>
    Public Sub UCX_RequestAnswersFromTheRows(ByVal MsgCd As MessageCodes, ByVal sKind As String, ByVal sClient As String,
                                             ByVal RepCd As MessageCodes, ByVal sText As String, ByVal dValue As Double)
        AssertReply(Ask(MsgCd, sKind, sClient, RepCd), sText, dValue)
    End Sub

    <Theory>
    <InlineData(MessageCodes.GC_ClientPosn_BOD_Posn_New_Req, "P", "CMX01", MessageCodes.GC_ClientPosn_BOD_Posn_New_Req, "DGGOLD", 860.0)>
    <InlineData(MessageCodes.GC_ClientPosn_BOD_All_Posn_req, "P", "", MessageCodes.GC_ClientPosn_BOD_All_Posn_req, "DGGOLD", 435.0)>
    Public Sub DGCX_RequestAnswersFromTheRows(ByVal MsgCd As MessageCodes, ByVal sKind As String, ByVal sClient As String,
                                              ByVal RepCd As MessageCodes, ByVal sText As String, ByVal dValue As Double)
        AssertReply(Ask(MsgCd, sKind, sClient, RepCd), sText, dValue)
    End Sub

    <Theory>
    <InlineData(MessageCodes.All_CommoditySummary, "P", "", MessageCodes.All_CommoditySummary, "CMX01", 101720.0)>
    <InlineData(MessageCodes.ALLCommodity_Risk_Report, "N", "", MessageCodes.ALLCommodity_Risk_Report, "CMX01", 100000.0)>
    <InlineData(MessageCodes.Ipsta_CL_Posn_3IN1, "P", "CMX01", MessageCodes.Ipsta_CL_Posn_3IN1, "IPOIL", 860.0)>
    Public Sub AllCommodity_RequestAnswersFromTheRows(ByVal MsgCd As MessageCodes, ByVal sKind As String, ByVal sClient As String,
                                                      ByVal RepCd As MessageCodes, ByVal sText As String, ByVal dValue As Double)
        AssertReply(Ask(MsgCd, sKind, sClient, RepCd), sText, dValue)
    End Sub

    <Theory>
    <InlineData(MessageCodes.MCXSX_Trades_Datareq_FNO, "P", "", MessageCodes.MCXSX_Trades_Datares_FNO, "SXFUT", 55.0)>
    <InlineData(MessageCodes.MCXSXTerminalSummaryRequestFNO, "P", "", MessageCodes.MCXSX_TERMINAL_SUMM_RES_FNO, "", 5000.0)>
    <InlineData(MessageCodes.MCXSX_CUSTOMER_WISE_TURNOVER_FN, "P", "", MessageCodes.MCXSX_CUSTOMER_WISE_TURNOVER_RES_FN, "CMX01", 7200.0)>
    <InlineData(MessageCodes.MCXSX_Long_Short_Report, "P", "", MessageCodes.MCXSX_Long_Short_Report_Res, "CMX01", 3660.0)>
    <InlineData(MessageCodes.MCXSX_Req_Scrip_Wise_Margin, "P", "", MessageCodes.MCXSX_Req_Scrip_Wise_Margin_Res, "SXFUT", 435.0)>
    <InlineData(MessageCodes.MCXSX_Req_Naked_Short, "X", "", MessageCodes.MCXSX_Req_Naked_Short_Res, "CMX01", 100.0, "CMX02")>
    <InlineData(MessageCodes.MCXSX_Client_Scrip_Wise_Cash_Request, "P", "SXCASH", MessageCodes.MCXSX_All_Cl_Scrip_Wise_Cash_Qty_Res, "CMX01", 73.0)>
    Public Sub MCXSX_RequestAnswersFromTheRows(ByVal MsgCd As MessageCodes, ByVal sKind As String, ByVal sClient As String,
                                               ByVal RepCd As MessageCodes, ByVal sText As String, ByVal dValue As Double, Optional ByVal sAbsent As String = "")
        Dim aPayLoad() As Byte = Ask(MsgCd, sKind, sClient, RepCd)
        AssertReply(aPayLoad, sText, dValue)
        If sAbsent <> "" Then Assert.DoesNotContain(sAbsent, Text.Encoding.ASCII.GetString(aPayLoad))
    End Sub

    <Theory>
    <InlineData(MessageCodes.MCRequestCUTrades, "P", "CMX01", MessageCodes.CU_CUST_TRADE_BOD, "USDINR", 55.0)>
    <InlineData(MessageCodes.MCRequestBSESXTrades, "P", "CMX01", MessageCodes.CU_CUST_TRADE_BOD_SXBSE, "GBPINR", 55.0)>
    <InlineData(MessageCodes.MCRequestCUNSESummaryReport, "P", "", MessageCodes.CU_Currency_Summary, "CMX01", 435.0)>
    <InlineData(MessageCodes.MCRequestCURREXM2MSummmary, "P", "", MessageCodes.CU_Currency_M2M_Summary, "CMX01", 860.0)>
    <InlineData(MessageCodes.MCRequestCurrencyTurnOver, "P", "", MessageCodes.CURR_TURNOVER, "NSE", 7200.0)>
    <InlineData(MessageCodes.MCRequestCurrencyBrWiseSum, "F", "", MessageCodes.CURR_BRWISE_SUMMARY, "BR01", 1.0, "BR02")>
    <InlineData(MessageCodes.MCRequestCurrencyBrWiseSumDetails, "B", "BR01", MessageCodes.CURR_DEALER_DETAILS, "CMX01", 5000.0)>
    Public Sub Currency_RequestAnswersFromTheRows(ByVal MsgCd As MessageCodes, ByVal sKind As String, ByVal sClient As String,
                                                  ByVal RepCd As MessageCodes, ByVal sText As String, ByVal dValue As Double, Optional ByVal sAbsent As String = "")
        Dim aPayLoad() As Byte = Ask(MsgCd, sKind, sClient, RepCd)
        AssertReply(aPayLoad, sText, dValue)
        If sAbsent <> "" Then Assert.DoesNotContain(sAbsent, Text.Encoding.ASCII.GetString(aPayLoad))
    End Sub

    <Theory>
    <InlineData(MessageCodes.OptionMTMReport, "E", "", MessageCodes.OptionMTMReport, "CMX01", 2580.0)>
    Public Sub CDEq_RequestAnswersFromTheRows(ByVal MsgCd As MessageCodes, ByVal sKind As String, ByVal sClient As String,
                                              ByVal RepCd As MessageCodes, ByVal sText As String, ByVal dValue As Double)
        AssertReply(Ask(MsgCd, sKind, sClient, RepCd), sText, dValue)
    End Sub

    ''' <summary>
    ''' File > Daily Import (MDIRiskPert mnuFile_DailyImport) opens frmFileImport on its group: the form lists the files of the
    ''' group that Proc_GETFileImportRights returns for the server user, in their order.
    ''' </summary>
    <Fact>
    Public Sub DailyImportForm_ListsTheFilesOfItsGroup()
        DatabaseTests.Exec("DELETE FROM FileImport WHERE FileGroup = 'DailyImport'")
        DatabaseTests.Exec("INSERT INTO FileImport (FileGroup, FileType, FileName, TableName, Description, IgnoreFirstLine, Extensions, sequence, Segment) " &
             "VALUES ('DailyImport', 'NCDEXTrades', 'C:\Trades\ncdex.txt', 'TradesNCDEXUpload', 'NCDEX trades', 0, '*.txt', 2, 6)")
        DatabaseTests.Exec("INSERT INTO FileImport (FileGroup, FileType, FileName, TableName, Description, IgnoreFirstLine, Extensions, sequence, Segment) " &
             "VALUES ('DailyImport', 'MCXTrades', 'C:\Trades\mcx.txt', 'TradesMCXUpload', 'MCX trades', 0, '*.txt', 1, 4)")
        xHawkEyeServer.mdlCommon.g_sConnStr = DatabaseTests.ConnStr()
        xHawkEyeServer.mdlCommon.gblVar.UserID = "ADMIN"
        ' The segments the installation allows, as the login reads them (frmServerLogin popGblVar).
        xHawkEyeServer.mdlCommon.gblVar.Seg4Viewing = New xHawkEyeDataLayer.clsDAL(DatabaseTests.ConnStr()).getSegAllowed()
        Using frm As New xHawkEyeServer.frmFileImport("DailyImport")
            frm.Show()
            Dim cfg As C1.Win.C1FlexGrid.C1FlexGrid = CType(frm.Controls.Find("cfgImport", True)(0), C1.Win.C1FlexGrid.C1FlexGrid)
            Assert.True(ServerStartTests.WaitFor(Function() cfg.Rows.Count = 3))
            Assert.Equal("MCXTrades", CStr(cfg(1, 1)))
            Assert.Equal("NCDEXTrades", CStr(cfg(2, 1)))
            Assert.Equal("*.txt", CStr(cfg(1, 3)))
            ' The file's folder and name, as the form's own file dialog saves them.
            Assert.Equal("\Trades\mcx.txt", CStr(cfg(1, 2)))
        End Using
    End Sub
End Class
