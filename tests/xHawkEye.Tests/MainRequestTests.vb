Imports System.Net.Sockets
Imports System.Reflection
Imports System.Windows.Forms
Imports ClassLibrary
Imports xHawkEyeStructures.mdlStructures

''' <summary>
''' The client program's main reports (mdlReq_xHawkEye and the menu dispatchers it chains) over a real socket, behind the
''' listener that ServerRequestTests starts: a client of branch BR01 with a BOD position and the day's trades goes into the
''' database, each request is sent as the client program sends it, and the reply carries what db/220_requests_main.sql
''' computed from those rows.
''' </summary>
Public Class MainRequestTests
    Implements IDisposable
    Private Const cClient As String = "MR01"
    Private Shared ReadOnly m_oLock As New Object
    Private Shared m_bRows As Boolean

    ''' <summary>
    ''' Client MR01 (branch BR01) holds 10 TCS from yesterday (BOD at 3500), buys 100 RELIANCE at 2400 and sells 40 at 2460
    ''' on NSE cash, buys 250 RELIANCE 2400 calls at 80, and has 50000 credit in the ledger; client MR02 holds 100 TCS (BOD at 3500) and owes 400000. No job of the server writes trades or the ledger from a socket
    ''' request, so the rows go in as the imports leave them, the two cash scrips (closed at 2450.5 and 3520.25) as the scrip-master import does.
    ''' </summary>
    Private Shared Sub AddRows()
        SyncLock m_oLock
            If m_bRows Then Return
            Dim aSql() As String = {
                "DELETE FROM CUSTOMERMASTER WHERE ClientCode = 'MR01'", "DELETE FROM ClientPositionDaily WHERE ClientCode = 'MR01'",
                "DELETE FROM Trades WHERE ClientCode = 'MR01'", "DELETE FROM Ledger WHERE ClientCode = 'MR01'",
                "INSERT INTO CUSTOMERMASTER (ClientCode, ClientName, BranchID, GroupCode, FamilyCode, DealerCode) VALUES ('MR01', 'Main Report Client', 'BR01', 'G1', 'F1', 'D1')",
                "INSERT INTO ClientPositionDaily (ClientCode, Seg, Exch, ExchType, ScripCode, ScripCodeNse, SymbolSeries, Series, BuyQty, NetQty, Rate, Value) VALUES ('MR01', 0, 'N', 'C', '11536', 'TCS', 'TCSEQ', 'EQ', 10, 10, 3500, 35000)",
                "INSERT INTO Trades (Seg, Exch, ExchType, TradeDate, TradeTime, ClientCode, BranchID, ScripCode, Symbol, Series, BuySell, Qty, Rate, Value, TradeNo, OrderNo, TerminalID) VALUES (0, 'N', 'C', GETDATE(), GETDATE(), 'MR01', 'BR01', '2885', 'RELIANCE', 'EQ', 'B', 100, 2400, 240000, '9001', '8001', '333')",
                "INSERT INTO Trades (Seg, Exch, ExchType, TradeDate, TradeTime, ClientCode, BranchID, ScripCode, Symbol, Series, BuySell, Qty, Rate, Value, TradeNo, OrderNo, TerminalID) VALUES (0, 'N', 'C', GETDATE(), GETDATE(), 'MR01', 'BR01', '2885', 'RELIANCE', 'EQ', 'S', 40, 2460, 98400, '9002', '8002', '333')",
                "INSERT INTO Ledger (ClientCode, Exchange, Segment, Amount, DrCr) VALUES ('MR01', 'NSE', 'EQUITY', 50000, 'C')",
                "INSERT INTO Trades (Seg, Exch, ExchType, TradeDate, TradeTime, ClientCode, BranchID, ScripCode, Symbol, Series, InstType, Expiry, StrikePrice, OptionType, BuySell, Qty, Rate, Value, TradeNo, OrderNo, TerminalID) VALUES (2, 'N', 'D', GETDATE(), GETDATE(), 'MR01', 'BR01', '41001', 'RELIANCE', '', 'OPTSTK', 1482451200, 2400, 'CE', 'B', 250, 80, 20000, '9003', '8003', '444')",
                "DELETE FROM CUSTOMERMASTER WHERE ClientCode = 'MR02'", "DELETE FROM ClientPositionDaily WHERE ClientCode = 'MR02'", "DELETE FROM Ledger WHERE ClientCode = 'MR02'",
                "INSERT INTO CUSTOMERMASTER (ClientCode, ClientName, BranchID, GroupCode, FamilyCode, DealerCode) VALUES ('MR02', 'Debit Client', 'BR01', 'G1', 'F2', 'D1')",
                "INSERT INTO ClientPositionDaily (ClientCode, Seg, Exch, ExchType, ScripCode, ScripCodeNse, SymbolSeries, Series, BuyQty, NetQty, Rate, Value) VALUES ('MR02', 0, 'N', 'C', '11536', 'TCS', 'TCSEQ', 'EQ', 100, 100, 3500, 350000)",
                "INSERT INTO Ledger (ClientCode, Exchange, Segment, Amount, DrCr) VALUES ('MR02', 'NSE', 'EQUITY', 400000, 'D')",
                "DELETE FROM ExposureMargin WHERE ScripName = 'RELIANCE'", "INSERT INTO ExposureMargin (ScripName, ExposureMgn) VALUES ('RELIANCE', 20)",
                "DELETE FROM ScripMaster WHERE Exch = 'N' AND ExchType = 'C' AND ScripCode IN (2885, 11536)",
                "INSERT INTO ScripMaster (Exch, ExchType, ScripCode, Name, Series, MktLot, PreviousClose, AllowedInMaster) VALUES ('N', 'C', 2885, 'RELIANCE', 'EQ', 1, 2450.5, 'Y')",
                "INSERT INTO ScripMaster (Exch, ExchType, ScripCode, Name, Series, MktLot, PreviousClose, AllowedInMaster) VALUES ('N', 'C', 11536, 'TCS', 'EQ', 1, 3520.25, 'Y')"}
            DatabaseTests.Exec(aSql)
            m_bRows = True
        End SyncLock
    End Sub

    ''' <summary>Logs in as the client program's user, sends the request and returns the first reply of code ReplyCd.</summary>
    Private Shared Function Ask(ByVal MsgCd As MessageCodes, ByVal oRequest As Object, ByVal ReplyCd As MessageCodes, ByVal oType As Type) As Object
        AddRows()
        Using oClient As TcpClient = ServerRequestTests.Connect()
            Dim ns As NetworkStream = oClient.GetStream
            Assert.True(ServerRequestTests.Login(ns, "CLIENT@123").Success)
            ServerRequestTests.SendMsg(ns, MsgCd, ClientServer.mdlCommon.Struct2Bytes(oRequest))
            Return ClientServer.mdlCommon.Bytes2Struct(ServerRequestTests.ReadUntil(ns, ReplyCd), oType)
        End Using
    End Function

    ''' <summary>
    ''' mdlReq_xHawkEye's own position requests: the client's NSE cash positions with the BOD and the day's trades netted,
    ''' the averages and the M2M at the last rate (ScripMaster's RELIANCE close, 2450.5).
    ''' </summary>
    <Theory>
    <InlineData(MessageCodes.ClientPositionWithBODAllSegments, MessageCodes.MSGCD_CLIENTPOSITIONDATASEGMENTS)>
    <InlineData(MessageCodes.ClientPositionSLBM, MessageCodes.MSGCD_CLIENTPOSITIONDATASEGMENTSSLBM)>
    Public Sub PositionRequest_NetsBODAndTrades(ByVal MsgCd As MessageCodes, ByVal ReplyCd As MessageCodes)
        Dim stReq As New ClientPositionDataRequest
        stReq.LoginID = "CLIENT1"
        stReq.ClientCode = cClient
        stReq.Segment = "NC"
        stReq.Filter = "NC"
        stReq.IsBod = 1
        Dim stRes As stClientPositionDataResponse = CType(Ask(MsgCd, stReq, ReplyCd, GetType(stClientPositionDataResponse)), stClientPositionDataResponse)
        Dim stRel As stClientPositionData = stRes.stClPosnData.First(Function(x) x.NSEScripCode = "RELIANCE")
        Assert.Equal(cClient, stRel.ClientCode)
        Assert.Equal(100L, stRel.BuyQty)
        Assert.Equal(40L, stRel.SellQty)
        Assert.Equal(2400.0F, stRel.BuyAvgRate)
        Assert.Equal(2460.0F, stRel.SellAvgRate)
        Dim stTcs As stClientPositionData = stRes.stClPosnData.First(Function(x) x.NSEScripCode = "TCS")
        Assert.Equal(10L, stTcs.BOD)
        Assert.Equal(3500.0F, stTcs.Rate)
    End Sub
    ''' <summary>
    ''' The client-data menu's trade requests (mdlReq_ClientData): the client's cash buys (TB), sells (TN) or all its trades (TD),
    ''' each answered with its own reply code, for the branch the request names (HO: every branch).
    ''' </summary>
    <Theory>
    <InlineData(MessageCodes.ClBuyTrades, MessageCodes.TradeRes, 1, 100L, 1)>
    <InlineData(MessageCodes.ClSellTrades, MessageCodes.TradeRNRes, 2, 40L, 1)>
    <InlineData(MessageCodes.ClAllTrades, MessageCodes.TradeRDRes, 1, 100L, 2)>
    Public Sub ClientTradesRequest_AnswersTheClientsTrades(ByVal MsgCd As MessageCodes, ByVal ReplyCd As MessageCodes, ByVal iFirstSide As Integer, ByVal lFirstQty As Long, ByVal iTrades As Integer)
        Dim stReq As New NetMarginBrWiseRequest
        stReq.CLCode = cClient
        stReq.BrCode = "HO"
        stReq.UsrType = ""
        Dim stRes As TradePositionRes = CType(Ask(MsgCd, stReq, ReplyCd, GetType(TradePositionRes)), TradePositionRes)
        Dim aTrades() As TradePosition = stRes.TradePos.Where(Function(x) x.ScripCodeNse = "RELIANCE" AndAlso x.Series = "EQ").ToArray
        Assert.Equal(iTrades, aTrades.Length)
        Assert.Equal(iFirstSide, CInt(aTrades(0).Buysell))
        Assert.Equal(lFirstQty, aTrades(0).TradedQty)
    End Sub

    ''' <summary>
    ''' The margin menu's net margin requests (mdlReq_MarginData): 204 for one branch, 206 for every client the login sees;
    ''' the client's ledger (50000) and net margin (ledger + M2M - margins: 50000 + 5430 (RELIANCE) + 202.5 (TCS) - the
    ''' 20% VaR of RELIANCE's 60 shares at 2450.5), in paise.
    ''' </summary>
    <Theory>
    <InlineData(MessageCodes.NetMarginBranchWise)>
    <InlineData(MessageCodes.NetMarginAllBranchWise)>
    Public Sub NetMarginRequest_NetsLedgerM2MAndMargin(ByVal MsgCd As MessageCodes)
        Dim oReq As Object
        If MsgCd = MessageCodes.NetMarginBranchWise Then
            Dim stBr As New NetMarginBrWiseRequest
            stBr.CLCode = ""
            stBr.BrCode = "BR01"
            stBr.UsrType = "CLIENT1"
            oReq = stBr
        Else
            Dim stAll As New ClientReq
            stAll.Loginid = "CLIENT1"
            oReq = stAll
        End If
        Dim oType As Type = If(MsgCd = MessageCodes.NetMarginBranchWise, GetType(NetMarginBrWiseResponse), GetType(NetMarginAllBrResponse))
        Dim oRes As Object = Ask(MsgCd, oReq, MsgCd, oType)
        Dim aData() As NetMarginBrWiseData = CType(oType.GetField("NetMarginBrWiseData").GetValue(oRes), NetMarginBrWiseData())
        Dim stRow As NetMarginBrWiseData = aData.First(Function(x) x.ClientCode = cClient)
        Assert.Equal(5000000L, stRow.LedgerBal)
        Assert.Equal(CLng((50000 + 5430 + 202.5 - 60 * 2450.5 * 0.2) * 100), stRow.NetMargin)
    End Sub
    ''' <summary>
    ''' The trade menu's trade boards (mdlReq_TradeData) of one scrip: the cash buys (TB) and sells (TN) of the clients the
    ''' login sees, each on its own reply code, the side as the wire's number (1 buy, 2 sell).
    ''' </summary>
    <Theory>
    <InlineData(MessageCodes.mcReqTradeBoard, MessageCodes.TradesBuySell, 1, 100L)>
    <InlineData(MessageCodes.mcReqTradeNBoard, MessageCodes.TradesNet, 2, 40L)>
    Public Sub TradeBoardRequest_AnswersTheScripsTrades(ByVal MsgCd As MessageCodes, ByVal ReplyCd As MessageCodes, ByVal iSide As Integer, ByVal lQty As Long)
        Dim stReq As New ClientPosnRequest
        stReq.LoginID = "CLIENT1"
        stReq.ScripName = "RELIANCE"
        Dim stRes As TradePositionRes = CType(Ask(MsgCd, stReq, ReplyCd, GetType(TradePositionRes)), TradePositionRes)
        Dim stTrade As TradePosition = stRes.TradePos.Single(Function(x) x.ClientCode = cClient AndAlso x.Series = "EQ")
        Assert.Equal(iSide, CInt(stTrade.Buysell))
        Assert.Equal(lQty, stTrade.TradedQty)
    End Sub

    ''' <summary>
    ''' The trade menu's dealer update (mdlReq_TradeData): each trade a packet names gets the new dealer, and the complete
    ''' packet comes back to the client; here client MR03's two RELIANCE trades of one packet.
    ''' </summary>
    <Fact>
    Public Sub DealerTradesUpdate_SetsTheDealerOfEveryTradeNamed()
        DatabaseTests.Exec("DELETE FROM Trades WHERE ClientCode = 'MR03'", "DELETE FROM CUSTOMERMASTER WHERE ClientCode = 'MR03'",
                           "INSERT INTO CUSTOMERMASTER (ClientCode, ClientName, BranchID) VALUES ('MR03', 'Dealer Client', 'BR01')",
                           "INSERT INTO Trades (Seg, Exch, ExchType, TradeDate, TradeTime, ClientCode, BranchID, ScripCode, Symbol, Series, BuySell, Qty, Rate, Value, TradeNo, OrderNo, TerminalID, DealerID) VALUES (0, 'N', 'C', GETDATE(), GETDATE(), 'MR03', 'BR01', '2885', 'RELIANCE', 'EQ', 'B', 10, 2400, 24000, '9101', '8101', '333', 'D1')",
                           "INSERT INTO Trades (Seg, Exch, ExchType, TradeDate, TradeTime, ClientCode, BranchID, ScripCode, Symbol, Series, BuySell, Qty, Rate, Value, TradeNo, OrderNo, TerminalID, DealerID) VALUES (0, 'N', 'C', GETDATE(), GETDATE(), 'MR03', 'BR01', '2885', 'RELIANCE', 'EQ', 'S', 10, 2460, 24600, '9102', '8102', '333', 'D1')")
        Dim stReq As New TradeUpdationRes
        stReq.TradePos = New TradeUpdation(TradeUpdationRes.cNoOfRecs - 1) {}
        For i As Integer = 0 To 1
            stReq.TradePos(i).OrdTrdNo = "910" & (i + 1)
            stReq.TradePos(i).Segment = "NC"
            stReq.TradePos(i).DealerID = "D9"
            stReq.TradePos(i).LoginId = "CLIENT1"
        Next
        stReq.SendComp = True
        Ask(MessageCodes.mcReqDealerTradesUpdate, stReq, MessageCodes.DealerTradeDetailsUpdate, GetType(TradeUpdationRes))
        Dim dt As DataTable = New clsADO().GetDataTable("SELECT DealerID FROM Trades WHERE ClientCode = 'MR03' ORDER BY TradeNo", DatabaseTests.ConnStr())
        Assert.Equal(New String() {"D9", "D9"}, dt.Rows.Cast(Of DataRow).Select(Function(r) r("DealerID").ToString).ToArray)
    End Sub

    ''' <summary>
    ''' The position menu's intraday positions of a dealer terminal (mdlReq_ClientPosition): the cash (C) and the cash and
    ''' F&O (CF) requests both answer with RELIANCE's day (100 bought at 2400, 40 sold at 2460) from terminal 333.
    ''' </summary>
    <Theory>
    <InlineData(MessageCodes.CFClientIntraDayPosition, MessageCodes.DEALER_INTRA_POSN_RESPONSE)>
    <InlineData(MessageCodes.CFClientDealerPositionRequest, MessageCodes.DEALER_INTRA_POSN_RESPONSE_C_F)>
    Public Sub IntradayPositionRequest_AnswersTheTerminalsDay(ByVal MsgCd As MessageCodes, ByVal ReplyCd As MessageCodes)
        Dim stReq As New stDealerIDRequest
        stReq.LoginID = "CLIENT1"
        stReq.DealerID = "333"
        stReq.BranchCode = "HO"
        Dim stRes As stClientPositionResponse = CType(Ask(MsgCd, stReq, ReplyCd, GetType(stClientPositionResponse)), stClientPositionResponse)
        Dim stRel As stClientPosnData = stRes.stClientPosnRespData.First(Function(x) x.NSEScripCode = "RELIANCE")
        Assert.Equal(100L, stRel.BuyQty)
        Assert.Equal(40L, stRel.SellQty)
    End Sub

    ''' <summary>
    ''' The margin menu's in/out-of-the-money views (mdlReq_MarginData 535 and 536): the client's RELIANCE 2400 call is in the
    ''' money against the cash scrip's 2450.5, by 50.5; both answer in the 50 rows their reply holds.
    ''' </summary>
    <Theory>
    <InlineData(MessageCodes.IntheMoneyOuttheMoneyI, MessageCodes.MSG_CODE_INMONEY_DATA_I)>
    <InlineData(MessageCodes.IntheMoneyOuttheMoneyII, MessageCodes.MSG_CODE_INMONEY_DATA_II)>
    Public Sub InTheMoneyRequest_ComparesTheStrikeWithTheSpot(ByVal MsgCd As MessageCodes, ByVal ReplyCd As MessageCodes)
        Dim stReq As New ClientPosnRequest
        stReq.LoginID = "CLIENT1"
        stReq.DataWithZero = 1
        Dim stRes As stIntheMoneyOuttheMoneyResponse = CType(Ask(MsgCd, stReq, ReplyCd, GetType(stIntheMoneyOuttheMoneyResponse)), stIntheMoneyOuttheMoneyResponse)
        Dim stCall As stIntheMoneyOuttheMoneyData = stRes.stIntheMoneyOuttheMoneyDt.First(Function(x) x.ClientCode = cClient)
        Assert.Equal(2450.5F, stCall.SpotPrice)
        If MsgCd = MessageCodes.IntheMoneyOuttheMoneyI Then Assert.Equal(250L, stCall.BuyQty) Else Assert.Equal("ITM", stCall.OutOrIn)
    End Sub

    ''' <summary>
    ''' The maal fodo request (mdlMaalPhodo.GetMaalPhodo4ReqClients) stages its clients with the balance sent: online client
    ''' MQ01 (10 MQTEST at 100, no debit of its own) sent 250 in debit gets its order in the day's Online file (and its log), 3 shares
    ''' (10 * 250 / 1000 rounded up); sent in credit, no client is left and the request gets the code's message.
    ''' </summary>
    <Theory>
    <InlineData(-250L, "MQ01|MQTESTEQ|3")>
    <InlineData(250L, "No Client for Creating Maalfodo after excluding exceptional Clients")>
    Public Sub MaalFodoRequest_SquaresOffTheStagedDebitClient(ByVal lLedgBal As Long, ByVal sExpected As String)
        DatabaseTests.Exec("DELETE FROM CUSTOMERMASTER WHERE ClientCode = 'MQ01'", "DELETE FROM ClientPositionDaily WHERE ClientCode = 'MQ01'", "DELETE FROM ScripMaster WHERE ScripCode = 49931",
            "INSERT INTO CUSTOMERMASTER (ClientCode, ClientName, ProductCode) VALUES ('MQ01', 'Maal Fodo Request', 2)",
            "INSERT INTO ClientPositionDaily (ClientCode, Seg, Exch, ExchType, ScripCode, ScripCodeNse, Series, NetQty, Rate) VALUES ('MQ01', 0, 'N', 'C', '49931', 'MQTEST', 'EQ', 10, 100)",
            "INSERT INTO ScripMaster (Exch, ExchType, ScripCode, Name, Series, MktLot, LastRate) VALUES ('N', 'C', 49931, 'MQTEST', 'EQ', 1, 100)")
        Dim stReq As New MaalFodoRequest
        ReDim stReq.MaalFodoReqDet(MaalFodoRequest.cNOOFREQ - 1)
        For iCnt As Integer = 0 To stReq.MaalFodoReqDet.GetUpperBound(0)
            stReq.MaalFodoReqDet(iCnt).ClientCode = If(iCnt = 0, "MQ01", "")
        Next
        stReq.MaalFodoReqDet(0).LedgBal = lLedgBal
        stReq.isLastPacket = 1
        Dim sFile As String = Path.Combine(Application.StartupPath, "Maalphodo", "Online" & Now.ToString("yyyyMMdd") & ".csv")
        Dim sLog As String = sFile.Replace(".csv", "Log.csv")
        File.Delete(sFile) : File.Delete(sLog)
        Using oClient As TcpClient = ServerRequestTests.Connect()
            Dim ns As NetworkStream = oClient.GetStream
            Assert.True(ServerRequestTests.Login(ns, "CLIENT@123").Success)
            ServerRequestTests.SendMsg(ns, MessageCodes.MaalFodoRequest, ClientServer.mdlCommon.Struct2Bytes(stReq))
            If lLedgBal >= 0 Then
                Dim stErr As ErrorMessage
                Do ' the login's own error messages come first
                    stErr = CType(ClientServer.mdlCommon.Bytes2Struct(ServerRequestTests.ReadUntil(ns, MessageCodes.Error_Msg), GetType(ErrorMessage)), ErrorMessage)
                Loop Until stErr.MsgCd = MessageCodes.MaalFodoRequest
                Assert.Equal(sExpected, stErr.ErrorMessage)
            Else
                Try
                    ' The log (FileImport's MaalPhodo folder, the same one) is written after the file, on a pool thread.
                    Assert.True(ServerStartTests.WaitFor(Function() File.Exists(sLog) AndAlso File.ReadAllText(sFile).Contains("MQ01")))
                    Dim aRow() As String = File.ReadAllLines(sFile).Select(Function(s) s.Split(","c)).First(Function(a) a(0) = "MQ01")
                    Assert.Equal(sExpected, String.Join("|", aRow(0), aRow(3), aRow(4)))
                Finally
                    File.Delete(sFile) : File.Delete(sLog)
                End Try
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Each form test leaves no MDI window behind (the listener's start goes on into the console's start when it finds one).
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If xHawkEyeServer.mdlCommon.g_oMDIRiskPert IsNot Nothing Then xHawkEyeServer.mdlCommon.g_oMDIRiskPert.Dispose()
        xHawkEyeServer.mdlCommon.g_oMDIRiskPert = Nothing
    End Sub

    ''' <summary>
    ''' Shows the form as its menu item shows it, as a child of the server's MDI window (which its closing touches).
    ''' </summary>
    Private Shared Function Open(ByVal frm As Form) As Form
        AddRows()
        xHawkEyeServer.mdlCommon.g_sConnStr = DatabaseTests.ConnStr()
        xHawkEyeServer.mdlCommon.g_oMDIRiskPert = New xHawkEyeServer.MDIRiskPert
        frm.Show()
        Return frm
    End Function

    ''' <summary>Sets a box and clicks a button of the form, answering each message box the job shows.</summary>
    Private Shared Sub Click(ByVal frm As Form, ByVal sBox As String, ByVal sText As String, ByVal sButton As String)
        If sBox <> "" Then frm.Controls.Find(sBox, True)(0).Text = sText
        Using tmrAnswer As New Timer With {.Interval = 200}
            AddHandler tmrAnswer.Tick, AddressOf ServerStartTests.AnswerModalBoxes
            tmrAnswer.Start()
            Dim oButton As Control = frm.Controls.Find(sButton, True)(0)
            oButton.GetType.GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oButton, New Object() {EventArgs.Empty})
        End Using
    End Sub

    ''' <summary>
    ''' Tools > Welvinor settings (frmWelvinorSettings): process 1 picks the clients in debit by more than 1000 after M2M,
    ''' process 2 their positions, process 3 the sell orders that cover the debit: MR02's 100 TCS at 3520.25.
    ''' </summary>
    <Fact>
    Public Sub WelvinorSettings_ProcessesSellOffTheDebitClientsStock()
        Using frm As Form = Open(New xHawkEyeServer.frmWelvinorSettings)
            Click(frm, "xtbProc1", "1000", "btnProc1")
            Click(frm, "", "", "btnProc2")
            Click(frm, "xtbProc3", "0", "btnProc3")
            Dim dt As DataTable = New clsADO().GetDataTable("SELECT Stage, Symbol, BuySell, Qty, Rate, DebitAmt FROM MaalPhodoOrders WHERE ClientCode = 'MR02' ORDER BY Stage", DatabaseTests.ConnStr())
            Assert.Equal(3, dt.Rows.Count)
            Assert.Equal(400000 - 100 * (3520.25 - 3500), CDbl(dt.Rows(0)("DebitAmt")))
            Assert.Equal("TCS", dt.Rows(2)("Symbol").ToString)
            Assert.Equal("S", dt.Rows(2)("BuySell").ToString)
            Assert.Equal(100, CInt(dt.Rows(2)("Qty")))
            Assert.Equal(3520.25, CDbl(dt.Rows(2)("Rate")))
        End Using
    End Sub

    ''' <summary>
    ''' File > Ageing report (frmAgeing): the clients in debit (the first choice), with the debit MR02 owes.
    ''' </summary>
    <Fact>
    Public Sub AgeingReport_ListsTheDebitClients()
        Using frm As Form = Open(New xHawkEyeServer.frmAgeing)
            Click(frm, "", "", "btnSubmit")
            Dim grd As C1.Win.C1FlexGrid.C1FlexGrid = CType(frm.Controls.Find("c1fgAgeingData", True)(0), C1.Win.C1FlexGrid.C1FlexGrid)
            Dim iRow As Integer = Enumerable.Range(1, grd.Rows.Count - 1).First(Function(r) grd(r, grd.Cols("ClientCode").Index).ToString = "MR02")
            Assert.Equal(-400000.0, CDbl(grd(iRow, grd.Cols("LedBal").Index)))
        End Using
    End Sub
End Class
