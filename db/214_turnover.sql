-- Turnover, trade and trading-member requests read from the day's trades and the positions of db/213 (xHawkEyeServer
-- mdlReq_xHawkEyeServer, mdlReq_TradeData, Notifier, mdlReq_CSS, mdlReq_DashBoard(New); xHawkEyeDataLayer clsBusLogic.TradesAndTurnover, .RiskyClientsAndPosnLimits, clsDashBoard).
-- A trading member (TM) is the sub-broker a client trades through (CUSTOMERMASTER.SubBrokerCode); client code PRO marks
-- the member's own trades.
-- Loaded by the SQL Server stand-in (stubs/SqlServer) at start, in file-name order, batch by batch (GO).

IF OBJECT_ID('dbo.MarketWidePosnLimit') IS NOT NULL DROP TABLE dbo.MarketWidePosnLimit
GO
-- The exchange's market-wide position limit of an underlying (MWPL, in units) and the limits of the trading member
-- in cash (LimitQty) and F&O (FOLimitQty).
CREATE TABLE dbo.MarketWidePosnLimit (
    Symbol varchar(50) NOT NULL PRIMARY KEY,
    MWPL bigint NOT NULL DEFAULT 0,
    LimitQty bigint NOT NULL DEFAULT 0,
    FOLimitQty bigint NOT NULL DEFAULT 0
)
GO
IF OBJECT_ID('dbo.vwTradeRows') IS NOT NULL DROP VIEW dbo.vwTradeRows
GO
-- The day's trades (db/001 TradeList) under the column names the trade replies read (mdlReq_CSS ProcessClientTradesReq and its kin):
-- Buysell 1 buy, 2 sell; order, trade and terminal numbers as numbers (0 where the file gave none).
CREATE VIEW dbo.vwTradeRows AS
SELECT ISNULL(TradeBranch, ISNULL(ClientBranch, '')) AS BranchId, ClientCode, Exch, ExchType, ScripCode, ScripCodeNse,
       RTRIM(ScripCodeNse + ' ' + Series + ' ' + OptionType) AS SymbolSeries, Series, Side AS BS, Buysell, TradeQty, TrdPrice, TradeValue AS Value,
       CASE WHEN ISNUMERIC(OrderNo) = 1 THEN OrderNo ELSE '0' END AS OrderNo, Tradetime AS Ordertime,
       CASE WHEN ISNUMERIC(TradeNo) = 1 THEN TradeNo ELSE '0' END AS TradeNo, CASE WHEN ISNUMERIC(TerminalID) = 1 THEN TerminalID ELSE '0' END AS TerminalID,
       ISNULL(PAN, '') AS PAN, ISNULL(SubBrokerCode, '') AS TMCode
FROM dbo.TradeList
GO

IF OBJECT_ID('dbo.PROC_TurnOver') IS NOT NULL DROP PROCEDURE dbo.PROC_TurnOver
GO
-- clsBusLogic.TradesAndTurnover GetTurnOverData (mdlReq_xHawkEyeServer.ProcessTurnOverDataRequest): turnover and quantities per scrip
-- of a segment; @StrikePriceOpt 0 leaves out scrips with no trade today.
CREATE PROCEDURE dbo.PROC_TurnOver
    @Segment varchar(10), @LoginID varchar(20), @StrikePriceOpt smallint = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT ScripCode, MAX(ScripCodeNSE) AS ScripCodeNse, MAX(SymbolSeries) AS SymbolSeries, SUM(BuyValue) AS BuyTurnOver,
           SUM(SellValue) AS SellTurnOver, SUM(BuyQty) AS BuyQty, SUM(SellQty) AS SellQty, SUM(BOD) AS BOD,
           SUM(DayNetQty) AS IntraDayQty, SUM(NetQty) AS NetQty, SUM(BuyValue + SellValue) AS TotalTurnOver,
           SUM(BuyValue - SellValue) AS NetTurnOver
    FROM dbo.vwPositionRows
    WHERE dbo.SegMatches(@Segment, Exch, ExchType) = 1 AND dbo.LoginSeesClient(@LoginID, BranchID) = 1
    GROUP BY Exch, ExchType, ScripCode
    HAVING @StrikePriceOpt <> 0 OR SUM(BuyQty + SellQty) <> 0
    ORDER BY 3
END
GO
IF OBJECT_ID('dbo.PROC_TotalTurnOver') IS NOT NULL DROP PROCEDURE dbo.PROC_TotalTurnOver
GO
-- clsBusLogic.TradesAndTurnover GetTotalTurnOver (mdlReq_xHawkEyeServer.ProcessTotalTurnOverRequest, Notifier.SendMessagetoClients reads
-- the first three rows, of one branch, @BranchCode): the day's turnover, trade count and last trade time (D2N) of BSE
-- cash, NSE cash and NSE F&O; @StrikePriceOpt (the request's DataWithZero) 0 leaves out a segment with no trade today,
-- the Notifier's call (no @StrikePriceOpt) keeps all three.
-- @Filter stays unread: neither the server nor the data layer says which rows its number picks.
CREATE PROCEDURE dbo.PROC_TotalTurnOver
    @LoginID varchar(20) = '', @StrikePriceOpt smallint = 1, @Filter smallint = 0, @BranchCode varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM (
    SELECT 'BSE Cash' AS Segment, ISNULL(SUM(Value), 0) AS TotalTurnOver, COUNT(*) AS TotalTrades, ISNULL(MAX(dbo.dton(Ordertime)), 0) AS LastTradeTime
    FROM dbo.vwTradeRows WHERE Exch = 'B' AND ExchType = 'C' AND dbo.LoginSeesClient(@LoginID, BranchId) = 1 AND (@BranchCode = '' OR BranchId = @BranchCode)
    UNION ALL
    SELECT 'NSE Cash', ISNULL(SUM(Value), 0), COUNT(*), ISNULL(MAX(dbo.dton(Ordertime)), 0)
    FROM dbo.vwTradeRows WHERE Exch = 'N' AND ExchType = 'C' AND dbo.LoginSeesClient(@LoginID, BranchId) = 1 AND (@BranchCode = '' OR BranchId = @BranchCode)
    UNION ALL
    SELECT 'NSE FNO', ISNULL(SUM(Value), 0), COUNT(*), ISNULL(MAX(dbo.dton(Ordertime)), 0)
    FROM dbo.vwTradeRows WHERE Exch = 'N' AND ExchType = 'D' AND dbo.LoginSeesClient(@LoginID, BranchId) = 1 AND (@BranchCode = '' OR BranchId = @BranchCode)
    ) X WHERE @StrikePriceOpt <> 0 OR X.TotalTrades > 0
END
GO
IF OBJECT_ID('dbo.Proc_ScripSummary') IS NOT NULL DROP PROCEDURE dbo.Proc_ScripSummary
GO
-- clsBusLogic.TradesAndTurnover GetScripWiseTurnOverData (mdlReq_xHawkEyeServer.ProcessScripWiseCombTODataRequest): per underlying the
-- quantity traded, turnover and MTM in BSE cash, NSE cash and NSE F&O, and the option premium sold less bought.
CREATE PROCEDURE dbo.Proc_ScripSummary
    @segment varchar(10) = '', @LoginID varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT Symbol AS SymbolSeries,
           SUM(CASE WHEN Exch = 'B' AND ExchType = 'C' THEN BuyQty + SellQty ELSE 0 END) AS BSECashQty,
           SUM(CASE WHEN Exch = 'N' AND ExchType = 'C' THEN BuyQty + SellQty ELSE 0 END) AS NSECashQty,
           SUM(CASE WHEN Exch = 'N' AND ExchType = 'D' THEN BuyQty + SellQty ELSE 0 END) AS NSEFNOQty,
           SUM(BuyQty + SellQty) AS TotalQty,
           SUM(CASE WHEN Exch = 'B' AND ExchType = 'C' THEN BuyValue + SellValue ELSE 0 END) AS BSECashTurnOver,
           SUM(CASE WHEN Exch = 'N' AND ExchType = 'C' THEN BuyValue + SellValue ELSE 0 END) AS NSECashTurnOver,
           SUM(CASE WHEN Exch = 'N' AND ExchType = 'D' THEN BuyValue + SellValue ELSE 0 END) AS NSEFNOTurnOver,
           SUM(BuyValue + SellValue) AS TotalTurnOver,
           SUM(CASE WHEN Exch = 'B' AND ExchType = 'C' THEN MTM ELSE 0 END) AS BseCashMTM,
           SUM(CASE WHEN Exch = 'N' AND ExchType = 'C' THEN MTM ELSE 0 END) AS NseCashMTM,
           SUM(CASE WHEN Exch = 'N' AND ExchType = 'D' THEN MTM ELSE 0 END) AS NseFnoMTM,
           SUM(CASE WHEN OptionType <> '' THEN SellValue - BuyValue ELSE 0 END) AS OptBSPrem
    FROM dbo.vwPositionRows
    WHERE Exch IN ('N', 'B') AND ExchType IN ('C', 'D') AND dbo.SegMatches(@segment, Exch, ExchType) = 1
      AND dbo.LoginSeesClient(@LoginID, BranchID) = 1
    GROUP BY Symbol ORDER BY Symbol
END
GO
IF OBJECT_ID('dbo.PROC_TradesWithoutPANNo') IS NOT NULL DROP PROCEDURE dbo.PROC_TradesWithoutPANNo
GO
-- clsBusLogic.TradesAndTurnover GetTradesWTPANNo (mdlReq_xHawkEyeServer.ProcessTradesWTPANNoRequest): the day's trades of clients with
-- no PAN in the client master, of the clients the login (@BranchCode) sees.
CREATE PROCEDURE dbo.PROC_TradesWithoutPANNo
    @BranchCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwTradeRows WHERE PAN = '' AND dbo.LoginSeesClient(@BranchCode, BranchId) = 1 ORDER BY ClientCode, Ordertime
END
GO
IF OBJECT_ID('dbo.PROC_MarketWidePosition') IS NOT NULL DROP PROCEDURE dbo.PROC_MarketWidePosition
GO
-- clsBusLogic.RiskyClientsAndPosnLimits GetMarketWidePosnLimitData (mdlReq_xHawkEyeServer.ProcessMarketWidePosnLimitRequest): the open F&O
-- quantity and value of the login's clients per underlying against its market-wide limit, in percent.
CREATE PROCEDURE dbo.PROC_MarketWidePosition
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT L.Symbol, SUM(ABS(P.NetQty)) AS TradeQty, SUM(ABS(P.NetValue)) AS TradeValue, L.MWPL,
           CASE WHEN L.MWPL > 0 THEN SUM(ABS(P.NetQty)) * 100.0 / L.MWPL ELSE 0 END AS MWPLPerC
    FROM dbo.vwPositionRows P INNER JOIN dbo.MarketWidePosnLimit L ON L.Symbol = P.Symbol
    WHERE P.ExchType = 'D' AND dbo.LoginSeesClient(@LoginID, P.BranchID) = 1
    GROUP BY L.Symbol, L.MWPL ORDER BY L.Symbol
END
GO
IF OBJECT_ID('dbo.PROC_MWPosnTradingMemberLimit') IS NOT NULL DROP PROCEDURE dbo.PROC_MWPosnTradingMemberLimit
GO
-- clsBusLogic.RiskyClientsAndPosnLimits GetTradingMemberLimitData (mdlReq_xHawkEyeServer.ProcessTradingMemberLimitRequest): the open cash and
-- F&O quantity per underlying against the trading member's limits, in percent.
CREATE PROCEDURE dbo.PROC_MWPosnTradingMemberLimit
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT L.Symbol, L.LimitQty, SUM(CASE WHEN P.ExchType = 'C' THEN ABS(P.NetQty) ELSE 0 END) AS ActualQty,
           CASE WHEN L.LimitQty > 0 THEN SUM(CASE WHEN P.ExchType = 'C' THEN ABS(P.NetQty) ELSE 0 END) * 100.0 / L.LimitQty ELSE 0 END AS PerC,
           L.FOLimitQty, SUM(CASE WHEN P.ExchType = 'D' THEN ABS(P.NetQty) ELSE 0 END) AS FOActualQty,
           CASE WHEN L.FOLimitQty > 0 THEN SUM(CASE WHEN P.ExchType = 'D' THEN ABS(P.NetQty) ELSE 0 END) * 100.0 / L.FOLimitQty ELSE 0 END AS FOPerC
    FROM dbo.vwPositionRows P INNER JOIN dbo.MarketWidePosnLimit L ON L.Symbol = P.Symbol
    WHERE dbo.LoginSeesClient(@LoginID, P.BranchID) = 1
    GROUP BY L.Symbol, L.LimitQty, L.FOLimitQty ORDER BY L.Symbol
END
GO
IF OBJECT_ID('dbo.PROC_TradingMemberI') IS NOT NULL DROP PROCEDURE dbo.PROC_TradingMemberI
GO
-- clsBusLogic.RiskyClientsAndPosnLimits GetTradingMemberData "I" (mdlReq_TradeData.ProcessTradingMemberIRequest): each trading member's bought
-- and sold quantity and value and its net obligation (sold - bought).
CREATE PROCEDURE dbo.PROC_TradingMemberI
AS
BEGIN
    SET NOCOUNT ON
    SELECT TMCode, TMCode AS TMName, SUM(CASE WHEN BS = 'B' THEN TradeQty ELSE 0 END) AS BuyQty,
           SUM(CASE WHEN BS = 'B' THEN Value ELSE 0 END) AS BuyValue, SUM(CASE WHEN BS = 'S' THEN TradeQty ELSE 0 END) AS SellQty,
           SUM(CASE WHEN BS = 'S' THEN Value ELSE 0 END) AS SellValue,
           SUM(CASE WHEN BS = 'S' THEN Value ELSE -Value END) AS NetObligation
    FROM dbo.vwTradeRows GROUP BY TMCode ORDER BY TMCode
END
GO
IF OBJECT_ID('dbo.PROC_TradingMemberII') IS NOT NULL DROP PROCEDURE dbo.PROC_TradingMemberII
GO
-- clsBusLogic.RiskyClientsAndPosnLimits GetTradingMemberData "II" (mdlReq_TradeData.ProcessTradingMemberIIRequest): each trading member's
-- turnover for clients and on its own account (PRO), and their shares in percent.
CREATE PROCEDURE dbo.PROC_TradingMemberII
AS
BEGIN
    SET NOCOUNT ON
    SELECT TMCode, TMCode AS TMName, SUM(CASE WHEN ClientCode <> 'PRO' THEN Value ELSE 0 END) AS CLientValue,
           SUM(CASE WHEN ClientCode = 'PRO' THEN Value ELSE 0 END) AS PROValue,
           SUM(CASE WHEN ClientCode <> 'PRO' THEN Value ELSE 0 END) * 100.0 / SUM(Value) AS ClientPerc,
           SUM(CASE WHEN ClientCode = 'PRO' THEN Value ELSE 0 END) * 100.0 / SUM(Value) AS PROPerc
    FROM dbo.vwTradeRows GROUP BY TMCode HAVING SUM(Value) <> 0 ORDER BY TMCode
END
GO
IF OBJECT_ID('dbo.PROC_TradingMemberIII') IS NOT NULL DROP PROCEDURE dbo.PROC_TradingMemberIII
GO
-- clsBusLogic.RiskyClientsAndPosnLimits GetTradingMemberData "III" (mdlReq_TradeData.ProcessTradingMemberIIIRequest): each trading member's
-- quantity and turnover in BSE cash, NSE cash and NSE F&O.
CREATE PROCEDURE dbo.PROC_TradingMemberIII
AS
BEGIN
    SET NOCOUNT ON
    SELECT TMCode, TMCode AS TMName,
           SUM(CASE WHEN Exch = 'B' AND ExchType = 'C' THEN TradeQty ELSE 0 END) AS BSECashQty,
           SUM(CASE WHEN Exch = 'N' AND ExchType = 'C' THEN TradeQty ELSE 0 END) AS NSECashQty,
           SUM(CASE WHEN Exch = 'N' AND ExchType = 'D' THEN TradeQty ELSE 0 END) AS NSEFNOQty, SUM(TradeQty) AS TotalQty,
           SUM(CASE WHEN Exch = 'B' AND ExchType = 'C' THEN Value ELSE 0 END) AS BSECashTurnOver,
           SUM(CASE WHEN Exch = 'N' AND ExchType = 'C' THEN Value ELSE 0 END) AS NSECashTurnOver,
           SUM(CASE WHEN Exch = 'N' AND ExchType = 'D' THEN Value ELSE 0 END) AS NSEFNOTurnOver, SUM(Value) AS TotalTurnOver
    FROM dbo.vwTradeRows GROUP BY TMCode ORDER BY TMCode
END
GO
