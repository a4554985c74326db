Imports System.Net.Sockets
Imports xHawkEyeStructures.mdlStructures

''' <summary>
''' The what-if margin calculator (mdlReq_MarginData ProcessActualMarginCalc, code 177) over a real socket: the client's
''' stored NSE F&amp;O position (PROC_GetActualMarginCalc: BOD plus the day's trades, last rate of the scrip master) and the
''' requested one are priced together by xSPAN on risk arrays put in its tables as SpanTests does.
''' </summary>
<Collection("xSPAN tables")>
Public Class MarginCalcTests

    ''' <summary>
    ''' Stored +50 (BOD 40, bought 10; last rate 1000) and requested +25 MGNIDX Dec futures, risk array worst loss 300 a unit:
    ''' SPAN 75 × 300 = 22500; exposure 2 % of 50 × 1000 + 25 × 1100 (the SPAN price, no last rate asked for) = 1550.
    ''' </summary>
    <Fact>
    Public Sub WhatIfMargin_PricesTheStoredPositionWithTheRequestedOne()
        Dim iExpiry As Long = ClassLibrary.mdlCommon.D2N(New Date(2024, 12, 26))
        DatabaseTests.Exec("DELETE FROM ClientPositionDaily WHERE ClientCode = 'MGNCL1'", "DELETE FROM Trades WHERE ClientCode = 'MGNCL1'",
                           "DELETE FROM ScripMaster WHERE ScripCode = 99021",
                           "INSERT INTO ScripMaster (Exch, ExchType, ScripCode, Name, MktLot, Expiry, LastRate, AllowedInMaster) VALUES ('N', 'D', 99021, 'MGNIDX', 25, " & iExpiry & ", 1000, 'Y')",
                           "INSERT INTO ClientPositionDaily (ClientCode, Seg, Exch, ExchType, ScripCode, ScripCodeNse, Expiry, NetQty, Rate) VALUES ('MGNCL1', 2, 'N', 'D', '99021', 'MGNIDX', " & iExpiry & ", 40, 990)",
                           "INSERT INTO Trades (Seg, Exch, ExchType, TradeDate, ClientCode, ScripCode, Symbol, Expiry, BuySell, Qty, Rate, Value) VALUES (2, 'N', 'D', GETDATE(), 'MGNCL1', '99021', 'MGNIDX', " & iExpiry & ", 'B', 10, 995, 9950)")
        Dim stRAD As New xSPAN.mdlCommon.RAD
        stRAD.RA = New Single() {100, -100, 200, -200, 300, -300, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0}
        stRAD.Delta = 1
        stRAD.Price = 1100
        xSPAN.mdlCommon.g_htRiskArrays("MGNIDX20241226F0") = stRAD
        Dim stCD As New xSPAN.mdlCommon.ContractDetails
        stCD.Expiries = New String() {"20241226"}
        stCD.ExpMgn = 0.02
        xSPAN.mdlCommon.g_htContractDetails("MGNIDX") = stCD

        Dim stReq As New MarginPositionRes
        stReq.MarginPos = New MarginPosition(MarginPositionRes.cNoOfRecs - 1) {}
        stReq.MarginPos(0).clientCode = "MGNCL1" : stReq.MarginPos(0).ScripCodeNse = "MGNIDX" : stReq.MarginPos(0).Instrument = "F"
        stReq.MarginPos(0).Expiry = iExpiry : stReq.MarginPos(0).TradedQty = 25
        Using oClient As TcpClient = ServerRequestTests.Connect()
            Dim ns As NetworkStream = oClient.GetStream
            Assert.True(ServerRequestTests.Login(ns, "CLIENT@123").Success)
            ServerRequestTests.SendMsg(ns, MessageCodes.MarginActualCalc, ClientServer.mdlCommon.Struct2Bytes(stReq))
            Dim stRes As M2MSummaryRes = CType(ClientServer.mdlCommon.Bytes2Struct(ServerRequestTests.ReadUntil(ns, MessageCodes.MarginActualCalc), GetType(M2MSummaryRes)), M2MSummaryRes)
            Assert.Equal("MGNIDX", stRes.M2MCFSummary(0).SymbolSeries)
            Assert.Equal(2250000L, stRes.M2MCFSummary(0).InitSMgn)
            Assert.Equal(155000L, stRes.M2MCFSummary(0).InitEMgn)
        End Using
    End Sub
End Class
