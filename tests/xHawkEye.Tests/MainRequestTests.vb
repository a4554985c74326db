Imports System.Net.Sockets
Imports ClassLibrary
Imports xHawkEyeStructures.mdlStructures

''' <summary>
''' The client program's main reports (mdlReq_xHawkEye and the menu dispatchers it chains) over a real socket, behind the
''' listener that ServerRequestTests starts: a client of branch BR01 with a BOD position and the day's trades goes into the
''' database, each request is sent as the client program sends it, and the reply carries what db/220_requests_main.sql
''' computed from those rows.
''' </summary>
Public Class MainRequestTests
    Private Const cClient As String = "MR01"
    Private Shared ReadOnly m_oLock As New Object
    Private Shared m_bRows As Boolean

    ''' <summary>
    ''' Client MR01 (branch BR01) holds 10 TCS from yesterday (BOD at 3500), buys 100 RELIANCE at 2400 and sells 40 at 2460
    ''' on NSE cash, and has 50000 credit in the ledger. No job of the server writes trades or the ledger from a socket
    ''' request, so the rows go in as the imports leave them.
    ''' </summary>
    Private Shared Sub AddRows()
        SyncLock m_oLock
            If m_bRows Then Return
            Dim oADO As New clsADO
            Dim sConn As String = DatabaseTests.ConnStr()
            Dim aSql() As String = {
                "DELETE FROM CUSTOMERMASTER WHERE ClientCode = 'MR01'", "DELETE FROM ClientPositionDaily WHERE ClientCode = 'MR01'",
                "DELETE FROM Trades WHERE ClientCode = 'MR01'", "DELETE FROM Ledger WHERE ClientCode = 'MR01'",
                "INSERT INTO CUSTOMERMASTER (ClientCode, ClientName, BranchID, GroupCode, FamilyCode, DealerCode) VALUES ('MR01', 'Main Report Client', 'BR01', 'G1', 'F1', 'D1')",
                "INSERT INTO ClientPositionDaily (ClientCode, Seg, Exch, ExchType, ScripCode, ScripCodeNse, SymbolSeries, Series, BuyQty, NetQty, Rate, Value) VALUES ('MR01', 0, 'N', 'C', '11536', 'TCS', 'TCSEQ', 'EQ', 10, 10, 3500, 35000)",
                "INSERT INTO Trades (Seg, Exch, ExchType, TradeDate, TradeTime, ClientCode, BranchID, ScripCode, Symbol, Series, BuySell, Qty, Rate, Value, TradeNo, OrderNo, TerminalID) VALUES (0, 'N', 'C', GETDATE(), GETDATE(), 'MR01', 'BR01', '2885', 'RELIANCE', 'EQ', 'B', 100, 2400, 240000, '9001', '8001', '333')",
                "INSERT INTO Trades (Seg, Exch, ExchType, TradeDate, TradeTime, ClientCode, BranchID, ScripCode, Symbol, Series, BuySell, Qty, Rate, Value, TradeNo, OrderNo, TerminalID) VALUES (0, 'N', 'C', GETDATE(), GETDATE(), 'MR01', 'BR01', '2885', 'RELIANCE', 'EQ', 'S', 40, 2460, 98400, '9002', '8002', '333')",
                "INSERT INTO Ledger (ClientCode, Exchange, Segment, Amount, DrCr) VALUES ('MR01', 'NSE', 'EQUITY', 50000, 'C')"}
            For Each sSql As String In aSql
                Assert.True(oADO.ExecuteNonQuery(sSql, sConn), sSql)
            Next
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
End Class
