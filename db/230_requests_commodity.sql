-- The commodity and currency requests of the client program (004 mdlReq_MCXNCDEX, mdlReq_ACE, mdlReq_AllCommodity,
-- mdlReq_UCX, mdlReq_SPOT, mdlReq_ICEX, mdlReq_DGCX, mdlReq_MCXSX, mdlReq_Currency, mdlReq_CDEq; 005 clsBusLogic.*):
-- positions, trades, terminal and client summaries, SPAN and margins per exchange, computed from the imports' tables
-- (Trades, ClientPositionDaily, CUSTOMERMASTER, SPAN*, ExposureMargin*), the ledger and the entity tree.
-- Segments are ExchSegment numbers (Trades.Seg): 3 NSE currency, 4 MCX, 5 MCX currency (MXU, MCX-SX currency), 6 NCDEX,
-- 7 ICEX, 9 ACE, 10 NSEL spot, 11 NCME (NCMB), 12 UCX, 13 MCX-SX cash, 14 MCX-SX F&O, 15 DGCX, 16 BSE currency,
-- 17 NSE commodity, 18 BSE commodity, 20 IPSTA. A login sees every client when it is a head-office login (LoginMaster
-- ISHO 1), else the clients of its branch. An empty client code asks for every client the login sees.
-- Loaded by the SQL Server stand-in (stubs/SqlServer) at start, in file-name order, batch by batch (GO).

IF OBJECT_ID('dbo.CommBanScrips') IS NOT NULL DROP TABLE dbo.CommBanScrips
GO
-- Scrips of a segment in the exchange's ban period (MWPL above 95 %) and scrips flagged illiquid (Illiquid 'Y'); Segment as
-- the MCX-SX requests name it (FNO, CM).
CREATE TABLE dbo.CommBanScrips (
    Segment varchar(10) NOT NULL,
    ScripCode varchar(20) NOT NULL,
    ScripName varchar(50) NOT NULL,
    Illiquid char(1) NOT NULL DEFAULT 'N'
)
GO
IF OBJECT_ID('dbo.CommPositionLimits') IS NOT NULL DROP TABLE dbo.CommPositionLimits
GO
-- The exchanges' position limits per underlying of a segment: quantity a client and the member may hold (QtyAllowed,
-- MemberQtyAllowed), the open interest allowed and the market-wide open interest and limit (MWPL) of the day.
CREATE TABLE dbo.CommPositionLimits (
    Seg int NOT NULL,
    ScripName varchar(50) NOT NULL,
    QtyAllowed float NOT NULL DEFAULT 0,
    MemberQtyAllowed float NOT NULL DEFAULT 0,
    OIAllowed float NOT NULL DEFAULT 0,
    OpenInterest float NOT NULL DEFAULT 0,
    MWPL float NOT NULL DEFAULT 0
)
GO

IF OBJECT_ID('dbo.fn_CommExchange') IS NOT NULL DROP FUNCTION dbo.fn_CommExchange
GO
-- The exchange's name of a segment (ExchSegment), as the replies show it and the ledger books it.
CREATE FUNCTION dbo.fn_CommExchange (@Seg int)
RETURNS varchar(10)
AS
BEGIN
    RETURN CASE @Seg WHEN 3 THEN 'NSE' WHEN 4 THEN 'MCX' WHEN 5 THEN 'MCX-SX' WHEN 6 THEN 'NCDEX' WHEN 7 THEN 'ICEX' WHEN 9 THEN 'ACE'
                     WHEN 10 THEN 'NSEL' WHEN 11 THEN 'NCME' WHEN 12 THEN 'UCX' WHEN 13 THEN 'MCX-SX' WHEN 14 THEN 'MCX-SX' WHEN 15 THEN 'DGCX'
                     WHEN 16 THEN 'BSE' WHEN 17 THEN 'NSE' WHEN 18 THEN 'BSE' WHEN 20 THEN 'IPSTA' ELSE '' END
END
GO
IF OBJECT_ID('dbo.vwCommRates') IS NOT NULL DROP VIEW dbo.vwCommRates
GO
-- The margin rates (percent of the contract value) per segment and contract: ExposureMarginMCX for MCX, MCX currency and
-- UCX, ExposureMarginNCDEX for NCDEX, ExposureMarginNSECurr for NSE currency, ExposureMarginnew for the others (its seg).
CREATE VIEW dbo.vwCommRates AS
SELECT R.Seg, R.ScripName, MAX(ISNULL(R.ExpRate, 0)) AS ExpRate, MAX(ISNULL(R.AddLong, 0)) AS AddLong, MAX(ISNULL(R.AddShort, 0)) AS AddShort,
       MAX(ISNULL(R.TenderRate, 0)) AS TenderRate, MAX(ISNULL(R.SpecialLong, 0)) AS SpecialLong, MAX(ISNULL(R.SpecialShort, 0)) AS SpecialShort,
       MAX(ISNULL(R.ELMLong, 0)) AS ELMLong, MAX(ISNULL(R.ELMShort, 0)) AS ELMShort, MAX(ISNULL(R.DeliveryRate, 0)) AS DeliveryRate,
       MAX(ISNULL(R.PreExpRate, 0)) AS PreExpRate
FROM (SELECT G.Seg, M.ScripName, M.ExposureMgn AS ExpRate, M.AddLong, M.AddShort, M.TenderMgn AS TenderRate, M.SpCashMarginLong AS SpecialLong,
             M.SpCashMarginShort AS SpecialShort, M.ELMLongMargin AS ELMLong, M.ELMShortMargin AS ELMShort, M.DeliveryMargin AS DeliveryRate,
             M.AddPreExpiryMargin AS PreExpRate
      FROM dbo.ExposureMarginMCX M JOIN (SELECT 4 AS Seg UNION ALL SELECT 5 UNION ALL SELECT 12) G ON 1 = 1
      UNION ALL
      SELECT 6, ScripName, ActualExposure, AddLong, AddShort, TenderMgn, SpCashMarginLong, SpCashMarginShort, 0, 0, 0, AddPreExpiryMargin
      FROM dbo.ExposureMarginNCDEX
      UNION ALL
      SELECT 3, ScripName, ExposureMgn, 0, 0, 0, 0, 0, 0, 0, 0, 0 FROM dbo.ExposureMarginNSECurr
      UNION ALL
      SELECT seg, ScripName, ExposureMgn, AddLong, AddShort, TenderMgn, SpCashMarginLong, SpCashMarginShort, 0, 0, 0, 0 FROM dbo.ExposureMarginnew) R
GROUP BY R.Seg, R.ScripName
GO
IF OBJECT_ID('dbo.vwCommSpan') IS NOT NULL DROP VIEW dbo.vwCommSpan
GO
-- The last SPAN file of each segment per contract (SPANMCX, SPANMCXCurr, SPANNCDEX, SPANDGCX, SPANNSECurr, SPANBSECurr;
-- SPANNEW carries the other segments in its Seg; a lot of 0 counts as 1) with the contract's margin rates (vwCommRates).
CREATE VIEW dbo.vwCommSpan AS
SELECT S.Seg, S.ScripName, ISNULL(NULLIF(S.LotSize, 0), 1) AS LotSize, ISNULL(S.ClosePrice, 0) AS ClosePrice, ISNULL(S.SPANMgnPerLot, 0) AS SPANMgnPerLot,
       ISNULL(S.ExpMgnPerLot, 0) AS ExpMgnPerLot, S.Expirydt, ISNULL(R.ExpRate, 0) AS ExpRate, ISNULL(R.AddLong, 0) AS AddLong,
       ISNULL(R.AddShort, 0) AS AddShort, ISNULL(R.TenderRate, 0) AS TenderRate, ISNULL(R.SpecialLong, 0) AS SpecialLong,
       ISNULL(R.SpecialShort, 0) AS SpecialShort, ISNULL(R.ELMLong, 0) AS ELMLong, ISNULL(R.ELMShort, 0) AS ELMShort,
       ISNULL(R.DeliveryRate, 0) AS DeliveryRate, ISNULL(R.PreExpRate, 0) AS PreExpRate
FROM (SELECT 4 AS Seg, ScripName, LotSize, ClosePrice, SPANMgnPerLot, ExpMgnPerLot, Expirydt FROM dbo.SPANMCX
      UNION ALL SELECT 5, ScripName, LotSize, ClosePrice, SPANMgnPerLot, ExpMgnPerLot, Expirydt FROM dbo.SPANMCXCurr
      UNION ALL SELECT 6, ScripName, LotSize, ClosePrice, SPANMgnPerLot, ExpMgnPerLot, Expirydt FROM dbo.SPANNCDEX
      UNION ALL SELECT 15, ScripName, LotSize, ClosePrice, SPANMgnPerLot, ExpMgnPerLot, Expirydt FROM dbo.SPANDGCX
      UNION ALL SELECT 3, ScripName, LotSize, ClosePrice, SPANMgnPerLot, ExpMgnPerLot, Expirydt FROM dbo.SPANNSECurr
      UNION ALL SELECT 16, ScripName, LotSize, ClosePrice, SPANMgnPerLot, ExpMgnPerLot, Expirydt FROM dbo.SPANBSECurr
      UNION ALL SELECT ISNULL(Seg, 0), ScripName, LotSize, ClosePrice, SPANMgnPerLot, ExpMgnPerLot, Expirydt FROM dbo.SPANNEW) S
LEFT JOIN dbo.vwCommRates R ON R.Seg = S.Seg AND R.ScripName = S.ScripName
GO
IF OBJECT_ID('dbo.vwCommClients') IS NOT NULL DROP VIEW dbo.vwCommClients
GO
-- The client master with its branch's name (EntityMaster) and its commodity ledger balance per exchange (Ledger, credit
-- positive; Exchange MCX, NCDEX, ... and CURRENCY rows of the currency segments).
CREATE VIEW dbo.vwCommClients AS
SELECT C.ClientCode, ISNULL(C.ClientName, '') AS ClientName, ISNULL(C.BranchID, '') AS BranchID, ISNULL(E.EntityName, ISNULL(C.BranchID, '')) AS BranchName,
       ISNULL(C.GroupCode, '') AS Category, ISNULL(C.FamilyCode, '') AS FamilyCode, ISNULL(C.SubBrokerCode, '') AS SubBrokerCode,
       ISNULL(C.DealerCode, '') AS DealerCode, ISNULL(C.MarginLimit, 0) AS MarginLimit, ISNULL(C.ExposureLimit, 0) AS ExposureLimit
FROM dbo.CUSTOMERMASTER C LEFT JOIN dbo.EntityMaster E ON E.EntityId = C.BranchID
GO
IF OBJECT_ID('dbo.vwCommLedger') IS NOT NULL DROP VIEW dbo.vwCommLedger
GO
-- Each client's ledger balance per exchange (credit positive) and its cheques of the day (VoucherDate today, credit).
CREATE VIEW dbo.vwCommLedger AS
SELECT ClientCode, UPPER(ISNULL(Exchange, '')) AS Exchange, SUM(CASE WHEN DrCr = 'C' THEN Amount ELSE -Amount END) AS LedBal,
       SUM(CASE WHEN DrCr = 'C' AND CONVERT(varchar(10), VoucherDate, 112) = CONVERT(varchar(10), GETDATE(), 112) THEN Amount ELSE 0 END) AS ChequeRecd
FROM dbo.Ledger
GROUP BY ClientCode, UPPER(ISNULL(Exchange, ''))
GO
IF OBJECT_ID('dbo.vwCommTrades') IS NOT NULL DROP VIEW dbo.vwCommTrades
GO
-- The trades (Trades) under the names the trade replies read: Buysell 1 buy / 2 sell, the price as TrdPrice, the times as
-- dates (Expiry 1980-01-01 for a contract without one), the terminal as a number.
CREATE VIEW dbo.vwCommTrades AS
SELECT T.TradeID, T.Seg, T.Exch, T.ExchType, T.ClientCode, ISNULL(C.ClientName, '') AS ClientName, ISNULL(C.BranchID, ISNULL(T.BranchID, '')) AS BranchID,
       ISNULL(C.BranchName, ISNULL(T.BranchID, '')) AS BranchName, ISNULL(C.FamilyCode, '') AS FamilyCode, ISNULL(T.ScripCode, '') AS ScripCode,
       ISNULL(T.Symbol, '') AS ScripCodeNse, ISNULL(T.Symbol, '') AS ScripName, ISNULL(T.Symbol, '') + ' ' + ISNULL(T.Series, '') AS SymbolSeries,
       ISNULL(T.Series, '') AS Series, ISNULL(T.InstType, '') AS Inst, CASE WHEN T.BuySell = 'B' THEN 1 ELSE 2 END AS Buysell,
       T.Qty AS TradeQty, T.Rate AS TrdPrice, T.Value AS TradeValue, ISNULL(T.OrderNo, '0') AS OrderNo, ISNULL(T.TradeTime, T.TradeDate) AS Ordertime,
       ISNULL(T.TradeTime, T.TradeDate) AS Tradetime, ISNULL(T.TradeNo, '0') AS TradeNo,
       CASE WHEN ISNUMERIC(T.TerminalID) = 1 THEN CONVERT(bigint, T.TerminalID) ELSE 0 END AS TerminalID, ISNULL(T.DealerID, '') AS DealerID,
       dbo.ntod(T.Expiry) AS Expiry, T.StrikePrice, T.OptionType, T.TradeDate, dbo.fn_CommExchange(T.Seg) AS Exchange
FROM dbo.Trades T LEFT JOIN dbo.vwCommClients C ON C.ClientCode = T.ClientCode
GO
IF OBJECT_ID('dbo.vwCommPosnSum') IS NOT NULL DROP VIEW dbo.vwCommPosnSum
GO
-- Each client's position per contract of a segment: the BOD (ClientPositionDaily, at its rate) and the day's buys and sells.
CREATE VIEW dbo.vwCommPosnSum AS
SELECT P.Seg, P.ClientCode, P.ScripCode, MAX(P.Symbol) AS Symbol, MAX(P.Series) AS Series, P.Expiry, P.StrikePrice, P.OptionType,
       SUM(P.BOD) AS BOD, SUM(P.BODValue) AS BODValue, SUM(P.BuyQty) AS BuyQty, SUM(P.BuyValue) AS BuyValue, SUM(P.SellQty) AS SellQty,
       SUM(P.SellValue) AS SellValue, MAX(P.TerminalID) AS TerminalID, MAX(P.DealerID) AS DealerID
FROM (SELECT Seg, ClientCode, ISNULL(ScripCode, '') AS ScripCode, ISNULL(ScripCodeNse, '') AS Symbol, ISNULL(Series, '') AS Series,
             ISNULL(Expiry, 0) AS Expiry, ISNULL(StrikePrice, 0) AS StrikePrice, ISNULL(OptionType, '') AS OptionType, ISNULL(NetQty, 0) AS BOD,
             ISNULL(NetQty, 0) * ISNULL(Rate, 0) AS BODValue, 0 AS BuyQty, 0 AS BuyValue, 0 AS SellQty, 0 AS SellValue, '' AS TerminalID, '' AS DealerID
      FROM dbo.ClientPositionDaily
      UNION ALL
      SELECT Seg, ClientCode, ISNULL(ScripCode, ''), ISNULL(Symbol, ''), ISNULL(Series, ''), Expiry, StrikePrice, OptionType, 0, 0,
             CASE WHEN BuySell = 'B' THEN Qty ELSE 0 END, CASE WHEN BuySell = 'B' THEN Value ELSE 0 END,
             CASE WHEN BuySell = 'S' THEN Qty ELSE 0 END, CASE WHEN BuySell = 'S' THEN Value ELSE 0 END, ISNULL(TerminalID, ''), ISNULL(DealerID, '')
      FROM dbo.Trades) P
GROUP BY P.Seg, P.ClientCode, P.ScripCode, P.Expiry, P.StrikePrice, P.OptionType
GO
IF OBJECT_ID('dbo.vwCommPosition') IS NOT NULL DROP VIEW dbo.vwCommPosition
GO
-- The positions under every name the position replies read (ConvertDtSttoStruMCX, ...NCDEX, ...DGCX, the ACE/ICEX/SPOT
-- and currency replies): average rates, net quantity, net value at the last rate (the SPAN file's close price, else the
-- BOD rate, else the day's average), M2M = sells - buys - BOD value + net x last rate, booked P&L of the day's squared
-- quantity, and the SPAN and exposure margin of the net lots at the SPAN file's rates per lot.
CREATE VIEW dbo.vwCommPosition AS
SELECT P.*, P.NetQty * P.LastRate AS NetValue, P.NetQty * P.LastRate AS LiqValue,
       P.SellValue - P.BuyValue - P.BODValue + P.NetQty * P.LastRate AS M2M,
       CASE WHEN P.BuyQty < P.SellQty THEN P.BuyQty ELSE P.SellQty END * (P.SellAvgRate - P.BuyAvgRate) AS Booked,
       ABS(P.NetQty) * P.SPANMgnPerLot / P.LotSize AS SPANMgn,
       ABS(P.NetQty) * P.ExpMgnPerLot / P.LotSize + ABS(P.NetQty) * P.LastRate * P.ExpRate / 100 AS ExposureMgn
FROM (SELECT S.Seg, S.ClientCode, ISNULL(C.ClientName, '') AS ClientName, ISNULL(C.BranchID, '') AS BranchID, ISNULL(C.BranchName, '') AS BranchName,
             ISNULL(C.Category, '') AS Category, ISNULL(C.FamilyCode, '') AS FamilyCode, S.ScripCode, S.Symbol AS ScripCodeNSE, S.Symbol AS ScripName,
             S.Symbol + ' ' + S.Series AS SymbolSeries, S.Series, S.Series AS Inst, S.OptionType, S.StrikePrice, dbo.ntod(S.Expiry) AS Expiry,
             CASE WHEN S.Expiry = 0 THEN 0 ELSE DATEDIFF(day, GETDATE(), dbo.ntod(S.Expiry)) END AS DaysLeft,
             dbo.fn_CommExchange(S.Seg) AS Exchange,
             S.BOD, S.BODValue, CASE WHEN S.BOD = 0 THEN 0 ELSE S.BODValue / S.BOD END AS Rate, S.BuyQty, S.BuyValue, S.SellQty, S.SellValue,
             CASE WHEN S.BuyQty = 0 THEN 0 ELSE S.BuyValue / S.BuyQty END AS BuyAvgRate, CASE WHEN S.SellQty = 0 THEN 0 ELSE S.SellValue / S.SellQty END AS SellAvgRate,
             S.BOD + S.BuyQty - S.SellQty AS NetQty, S.TerminalID, S.DealerID, ISNULL(SP.LotSize, 1) AS LotSize, ISNULL(SP.LotSize, 1) AS MktLot,
             ISNULL(SP.SPANMgnPerLot, 0) AS SPANMgnPerLot, ISNULL(SP.ExpMgnPerLot, 0) AS ExpMgnPerLot, ISNULL(SP.ExpRate, 0) AS ExpRate,
             COALESCE(NULLIF(SP.ClosePrice, 0), CASE WHEN S.BOD = 0 THEN NULL ELSE S.BODValue / S.BOD END,
                      CASE WHEN S.BuyQty + S.SellQty = 0 THEN 0 ELSE (S.BuyValue + S.SellValue) / (S.BuyQty + S.SellQty) END) AS LastRate
      FROM dbo.vwCommPosnSum S
      LEFT JOIN dbo.vwCommClients C ON C.ClientCode = S.ClientCode
      LEFT JOIN (SELECT Seg, ScripName, MAX(LotSize) AS LotSize, MAX(ClosePrice) AS ClosePrice, MAX(SPANMgnPerLot) AS SPANMgnPerLot,
                        MAX(ExpMgnPerLot) AS ExpMgnPerLot, MAX(ExpRate) AS ExpRate FROM dbo.vwCommSpan GROUP BY Seg, ScripName) SP ON SP.Seg = S.Seg AND SP.ScripName = S.Symbol) P
GO
IF OBJECT_ID('dbo.vwCommClientSumm') IS NOT NULL DROP VIEW dbo.vwCommClientSumm
GO
-- Each client's day in one segment: buy and sell values, turnover, M2M, margins (sums of its positions) and its ledger
-- balance on the segment's exchange.
CREATE VIEW dbo.vwCommClientSumm AS
SELECT P.Seg, P.ClientCode, MAX(P.ClientName) AS ClientName, MAX(P.BranchID) AS BranchID, MAX(P.BranchName) AS BranchName,
       MAX(P.Category) AS Category, MAX(P.FamilyCode) AS FamilyCode, MAX(P.Exchange) AS Exchange, SUM(P.BOD) AS BOD, SUM(P.BuyQty) AS BuyQty,
       SUM(P.SellQty) AS SellQty, SUM(P.BuyValue) AS BuyValue, SUM(P.SellValue) AS SellValue, SUM(P.BuyValue + P.SellValue) AS TotalTurnOver,
       ABS(SUM(P.BuyValue - P.SellValue)) AS NetTurnOver, SUM(P.M2M) AS M2M, SUM(P.Booked) AS Booked, SUM(P.SPANMgn) AS SPANMgn,
       SUM(P.ExposureMgn) AS ExposureMgn, SUM(P.SPANMgn + P.ExposureMgn) AS TotalMgn, SUM(P.NetValue) AS NetValue,
       ISNULL(MAX(L.LedBal), 0) AS LedBal, ISNULL(MAX(L.ChequeRecd), 0) AS ChequeRecd
FROM dbo.vwCommPosition P
LEFT JOIN dbo.vwCommLedger L ON L.ClientCode = P.ClientCode AND L.Exchange = P.Exchange
GROUP BY P.Seg, P.ClientCode
GO

IF OBJECT_ID('dbo.Proc_CommPosition') IS NOT NULL DROP PROCEDURE dbo.Proc_CommPosition
GO
-- The position rows of the segments @Segs ('4' or '4,6') the login sees, under every name the position replies read;
-- @ClientCode '' for every client, else a client code (@By 'C'), a family code ('F') or a branch or client code ('B').
-- Shared by the per-exchange position procedures below.
CREATE PROCEDURE dbo.Proc_CommPosition
    @Segs varchar(60),
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = '',
    @By char(1) = 'C'
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.*, P.BuyAvgRate AS BuyPrice, P.SellAvgRate AS SellPrice, P.Booked AS BkdM2M, P.Booked AS BookedM2M, P.Booked AS BkdPL,
           P.LastRate AS LTP, P.ExposureMgn AS ExpMgn, P.SPANMgn + P.ExposureMgn AS TotMgn, P.SPANMgn + P.ExposureMgn AS TotalMgn,
           P.ScripCode AS Token, P.ScripCode AS ScripCodeBSE, P.Category AS AZCat, P.BranchID AS BranchCode, P.Exchange AS Exch,
           P.FamilyCode AS Family, 1 AS Multiplier, 1 AS Price_Numerator, 1 AS Price_Denominator, 1 AS General_Numerator,
           1 AS General_Denominator, '' AS PriceUnit, '' AS QuantityUnit, '' AS DelvUnit, 0 AS TenderMGN, 0 AS ADDMGN, 0 AS SpecialMGN,
           0 AS Shortage, 0 AS PrevMTM, 0 AS offlineorders
    FROM dbo.vwCommPosition P
    JOIN dbo.LoginMaster L ON L.LoginID = @LoginID AND (L.ISHO = 1 OR L.BranchID = P.BranchID)
    WHERE CHARINDEX(',' + CONVERT(varchar(5), P.Seg) + ',', ',' + @Segs + ',') > 0
      AND (@ClientCode = '' OR (@By = 'C' AND P.ClientCode = @ClientCode) OR (@By = 'F' AND P.FamilyCode = @ClientCode)
           OR (@By = 'B' AND (P.BranchID = @ClientCode OR P.ClientCode = @ClientCode)))
    ORDER BY P.ClientCode, P.ScripName, P.Expiry
END
GO
IF OBJECT_ID('dbo.Proc_CommTrades') IS NOT NULL DROP PROCEDURE dbo.Proc_CommTrades
GO
-- The trades of the segments @Segs the login sees, of one client or ('' ) of all, in trade time order. Shared by the
-- per-exchange trade procedures below.
CREATE PROCEDURE dbo.Proc_CommTrades
    @Segs varchar(60),
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT T.*
    FROM dbo.vwCommTrades T
    JOIN dbo.LoginMaster L ON L.LoginID = @LoginID AND (L.ISHO = 1 OR L.BranchID = T.BranchID)
    WHERE CHARINDEX(',' + CONVERT(varchar(5), T.Seg) + ',', ',' + @Segs + ',') > 0 AND (@ClientCode = '' OR T.ClientCode = @ClientCode)
    ORDER BY T.Tradetime, T.TradeID
END
GO
IF OBJECT_ID('dbo.Proc_CommTerminal') IS NOT NULL DROP PROCEDURE dbo.Proc_CommTerminal
GO
-- The day's trades of the segments @Segs per terminal (@TerminalID '') or, for one terminal, per client of it: clients,
-- branches, buy and sell values, turnover and the M2M of the trades at the SPAN file's close price.
CREATE PROCEDURE dbo.Proc_CommTerminal
    @Segs varchar(60),
    @TerminalID varchar(30) = '',
    @LoginID varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT T.TerminalID, T.ClientCode, T.ClientName, T.BranchID, T.BranchName, T.Buysell, T.TradeValue,
           CASE WHEN T.Buysell = 1 THEN 1 ELSE -1 END * T.TradeQty * (ISNULL(S.ClosePrice, T.TrdPrice) - T.TrdPrice) AS M2M
    INTO #T
    FROM dbo.vwCommTrades T
    JOIN dbo.LoginMaster L ON L.LoginID = @LoginID AND (L.ISHO = 1 OR L.BranchID = T.BranchID)
    LEFT JOIN (SELECT Seg, ScripName, MAX(NULLIF(ClosePrice, 0)) AS ClosePrice FROM dbo.vwCommSpan GROUP BY Seg, ScripName) S ON S.Seg = T.Seg AND S.ScripName = T.ScripName
    WHERE CHARINDEX(',' + CONVERT(varchar(5), T.Seg) + ',', ',' + @Segs + ',') > 0
      AND (@TerminalID = '' OR CONVERT(varchar(30), T.TerminalID) = @TerminalID)
    IF @TerminalID = ''
        SELECT CONVERT(varchar(30), TerminalID) AS TerminalId, COUNT(DISTINCT ClientCode) AS NoOfClients, COUNT(DISTINCT BranchID) AS NoOfBranches,
               SUM(CASE WHEN Buysell = 1 THEN TradeValue ELSE 0 END) AS BuyValue, SUM(CASE WHEN Buysell = 2 THEN TradeValue ELSE 0 END) AS SellValue,
               SUM(TradeValue) AS TotalTurnOver, ABS(SUM(CASE WHEN Buysell = 1 THEN TradeValue ELSE -TradeValue END)) AS NetTurnOver, SUM(M2M) AS M2M
        FROM #T GROUP BY TerminalID ORDER BY TerminalID
    ELSE
        SELECT CONVERT(varchar(30), TerminalID) AS TerminalId, ClientCode, MAX(ClientName) AS ClientName, MAX(BranchID) AS BranchCode,
               MAX(BranchName) AS BranchName, 1 AS NoOfClients, 1 AS NoOfBranches,
               SUM(CASE WHEN Buysell = 1 THEN TradeValue ELSE 0 END) AS BuyValue, SUM(CASE WHEN Buysell = 2 THEN TradeValue ELSE 0 END) AS SellValue,
               SUM(TradeValue) AS TotalTurnOver, ABS(SUM(CASE WHEN Buysell = 1 THEN TradeValue ELSE -TradeValue END)) AS NetTurnOver, SUM(M2M) AS M2M
        FROM #T GROUP BY TerminalID, ClientCode ORDER BY ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_CommSummary') IS NOT NULL DROP PROCEDURE dbo.Proc_CommSummary
GO
-- Each client's day over the segments @Segs the login sees (vwCommClientSumm summed): turnover, M2M (ProfitLoss),
-- margins, its ledger balance on the exchange under the names each summary reads (BOMCX, BONCDEX, ...), the balance after
-- M2M (TDayBal), what is left after the margin (NetLedBal) and the shortfall.
CREATE PROCEDURE dbo.Proc_CommSummary
    @Segs varchar(60),
    @LoginID varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT S.ClientCode, MAX(S.ClientName) AS ClientName, MAX(S.BranchID) AS BranchId, MAX(S.BranchName) AS BranchName,
           MAX(S.FamilyCode) AS Family, MAX(S.Category) AS SubFamily, SUM(S.BOD) AS Bod, SUM(S.BuyQty) AS BuyQty, SUM(S.SellQty) AS SellQty,
           SUM(S.BuyValue) AS BuyValue, SUM(S.SellValue) AS SellValue, SUM(S.TotalTurnOver) AS TotalTurnOver, SUM(S.NetTurnOver) AS NetTurnOver,
           SUM(S.M2M) AS ProfitLoss, SUM(S.M2M) AS M2M, SUM(S.Booked) AS Booked, SUM(S.SPANMgn) AS SpanMgn, SUM(S.ExposureMgn) AS ExposureMgn,
           SUM(S.TotalMgn) AS TotalMgn, SUM(S.LedBal) AS LedBal, SUM(S.ChequeRecd) AS ChequeRecd, SUM(S.LedBal + S.M2M) AS TDayBal,
           SUM(S.LedBal + S.M2M - S.TotalMgn) AS NetLedBal,
           CASE WHEN SUM(S.LedBal + S.M2M) < SUM(S.TotalMgn) THEN SUM(S.TotalMgn) - SUM(S.LedBal + S.M2M) ELSE 0 END AS MgnShortfall
    INTO #S
    FROM dbo.vwCommClientSumm S
    JOIN dbo.LoginMaster L ON L.LoginID = @LoginID AND (L.ISHO = 1 OR L.BranchID = S.BranchID)
    WHERE CHARINDEX(',' + CONVERT(varchar(5), S.Seg) + ',', ',' + @Segs + ',') > 0
    GROUP BY S.ClientCode
    SELECT S.*, S.LedBal AS BOMCX, S.LedBal AS BONCDEX, S.LedBal AS BOMXU, S.LedBal AS BOACE, S.LedBal AS BOICEX, S.LedBal AS BOSPOT,
           S.LedBal AS BOCurrency, S.LedBal AS NetLedger, S.TDayBal - S.TotalMgn AS BalanceMargin, 0 AS ADDMGN, 0 AS TenderMGN, 0 AS SpecialMGN,
           0 AS CollateralValue, 0 AS CollateralValueAHC, S.M2M AS M2MIntraday,
           CASE WHEN S.TDayBal <= 0 THEN 0 ELSE S.TotalMgn * 100 / S.TDayBal END AS RiskPerc, S.TDayBal - S.TotalMgn AS SafetyCover
    FROM #S S
    ORDER BY S.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_CommLatestSpan') IS NOT NULL DROP PROCEDURE dbo.Proc_CommLatestSpan
GO
-- The last SPAN file of segment @Seg per contract with its margins by lot, by unit and in percent of the contract value,
-- and the exposure, additional, tender, special and delivery margins of its rates (vwCommRates). Expiry as a D2N time; @ExpiryDt other than 0 keeps that expiry only,
-- @Option 1 the contracts of the nearest expiry.
CREATE PROCEDURE dbo.Proc_CommLatestSpan
    @Seg int,
    @ExpiryDt bigint = 0,
    @Option int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT S.ScripName, DATEDIFF(second, '1980-01-01', CONVERT(datetime, LEFT(S.Expirydt, 8), 112)) AS Expiry, S.LotSize, S.ClosePrice AS MktRate,
           S.SPANMgnPerLot AS SPANMgnByLot, S.ExpMgnPerLot AS ExpMgnByLot, S.ExpRate, S.AddLong, S.AddShort, S.TenderRate, S.SpecialLong,
           S.SpecialShort, S.ELMLong, S.ELMShort, S.DeliveryRate, S.PreExpRate, S.LotSize * S.ClosePrice AS LotValue
    INTO #L
    FROM dbo.vwCommSpan S
    WHERE S.Seg = @Seg
    SELECT L.ScripName, L.Expiry, L.LotSize, L.MktRate, L.SPANMgnByLot, L.SPANMgnByLot / L.LotSize AS SPANMgnByShare,
           CASE WHEN L.LotValue = 0 THEN 0 ELSE L.SPANMgnByLot * 100 / L.LotValue END AS SPANMgnPerc, L.SPANMgnByLot AS SPANMgnPerLot,
           L.ExpMgnByLot + L.LotValue * L.ExpRate / 100 AS ExpMgnByLot, (L.ExpMgnByLot + L.LotValue * L.ExpRate / 100) / L.LotSize AS ExpMgnByShare,
           CASE WHEN L.LotValue = 0 THEN L.ExpRate ELSE L.ExpMgnByLot * 100 / L.LotValue + L.ExpRate END AS ExpMgnPerc,
           L.SPANMgnByLot + L.ExpMgnByLot + L.LotValue * L.ExpRate / 100 AS TotalMgnByLot,
           (L.SPANMgnByLot + L.ExpMgnByLot + L.LotValue * L.ExpRate / 100) / L.LotSize AS TotalMgnByShare,
           CASE WHEN L.LotValue = 0 THEN 0 ELSE (L.SPANMgnByLot + L.ExpMgnByLot) * 100 / L.LotValue + L.ExpRate END AS TotalMgnPerc,
           CASE WHEN L.LotValue = 0 THEN 0 ELSE L.SPANMgnByLot * 100 / L.LotValue END AS MarketMovement,
           L.LotValue * L.ExpRate / 100 AS ELM, L.ExpRate AS ELMMgnPerc, L.LotValue * L.ExpRate / 100 AS ELMMgnPerLot,
           L.LotValue * L.ELMLong / 100 AS ELMLongMgn, L.ELMLong AS ELMLongMgnPerc, L.LotValue * L.ELMShort / 100 AS ELMShortMgn, L.ELMShort AS ELMShortMgnPerc,
           L.AddLong AS additionalLongMgn, L.LotValue * L.AddLong / 100 AS AdditionalLongMGNLot,
           L.AddShort AS additionaalShortMgn, L.LotValue * L.AddShort / 100 AS AdditionalShortMGNLot,
           L.SpecialLong AS SpecialLongMgn, L.LotValue * L.SpecialLong / 100 AS SpecialLongMGNLot,
           L.SpecialShort AS SpecialShortMgn, L.LotValue * L.SpecialShort / 100 AS SpecialShortMGNLot,
           L.TenderRate AS TenderMgnPerc, L.LotValue * L.TenderRate / 100 AS TenderMgnByLot, L.LotValue * L.TenderRate / 100 AS TenderMgn,
           L.LotValue * L.DeliveryRate / 100 AS DeliveryMgn, L.PreExpRate AS AddPreExpMgn, L.LotValue * L.PreExpRate / 100 AS AddPreExpMgLot,
           L.SPANMgnByLot + L.ExpMgnByLot + L.LotValue * (L.ExpRate + L.AddLong + L.SpecialLong) / 100 AS TotLongMgnPerLot,
           L.SPANMgnByLot + L.ExpMgnByLot + L.LotValue * (L.ExpRate + L.AddShort + L.SpecialShort) / 100 AS TotShortMgnPerLot,
           0 AS Change, @Seg AS Segment, dbo.fn_CommExchange(@Seg) AS Exch
    FROM #L L
    WHERE (@ExpiryDt = 0 OR L.Expiry = @ExpiryDt) AND (@Option <> 1 OR L.Expiry = (SELECT MIN(Expiry) FROM #L))
    ORDER BY L.ScripName, L.Expiry
END
GO

IF OBJECT_ID('dbo.Proc_MCXClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_MCXClientPosnBod
GO
-- MCX positions with BOD: clsBusLogic.34 GetCommodityClPosnBod, GetNewCommodityClPosnBod (mdlReq_MCXNCDEX.2/.14, mdlReq_AllCommodity, mdlReq_CSS, mdlReq_DGCX, mdlReq_UCX).
CREATE PROCEDURE dbo.Proc_MCXClientPosnBod
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommPosition '4', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_NCDEXClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_NCDEXClientPosnBod
GO
-- NCDEX positions with BOD: clsBusLogic.34 GetCommodityClPosnBod (mdlReq_MCXNCDEX.14, .3).
CREATE PROCEDURE dbo.Proc_NCDEXClientPosnBod
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommPosition '6', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_MCXCurrencyClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_MCXCurrencyClientPosnBod
GO
-- MCX currency (MXU) positions with BOD: clsBusLogic.34 GetCommodityClPosnBod, clsBusLogic.3 getClientPositionMCXCUrr (mdlReq_MCXNCDEX.2, mdlReq_Currency.8).
CREATE PROCEDURE dbo.Proc_MCXCurrencyClientPosnBod
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommPosition '5', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_CSS_CUClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_CSS_CUClientPosnBod
GO
-- NSE-SX currency positions with BOD: clsBusLogic.34 GetCommodityClPosnBod (mdlReq_CSS).
CREATE PROCEDURE dbo.Proc_CSS_CUClientPosnBod
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommPosition '3', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_CSS_MCXCurrencyClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_CSS_MCXCurrencyClientPosnBod
GO
-- MCX-SX currency positions with BOD: clsBusLogic.34 GetCommodityClPosnBod (mdlReq_CSS).
CREATE PROCEDURE dbo.Proc_CSS_MCXCurrencyClientPosnBod
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommPosition '5', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_UCXClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_UCXClientPosnBod
GO
-- UCX positions with BOD: clsBusLogic.34 GetCommodityClPosnBod (mdlReq_UCX).
CREATE PROCEDURE dbo.Proc_UCXClientPosnBod
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommPosition '12', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_MCXBRClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_MCXBRClientPosnBod
GO
-- MCX positions of a branch (or a client): clsBusLogic.34 GetCommodityClPosnBod, segment MCXBR (mdlReq_MCXNCDEX.2).
CREATE PROCEDURE dbo.Proc_MCXBRClientPosnBod
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommPosition '4', @ClientCode, @LoginID, 'B'
GO
IF OBJECT_ID('dbo.Proc_IpstaClientPositionData') IS NOT NULL DROP PROCEDURE dbo.Proc_IpstaClientPositionData
GO
-- IPSTA positions: clsBusLogic.34 GetCommodityClPosnBod, segment Ipsta (mdlReq_AllCommodity).
CREATE PROCEDURE dbo.Proc_IpstaClientPositionData
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommPosition '20', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_DGCXClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_DGCXClientPosnBod
GO
-- DGCX positions with BOD: clsBusLogic.34 GetCommodityClPosnBod (mdlReq_DGCX). @Exch ('' all) keeps one underlying;
-- @GroupBy 1 orders the rows by underlying instead of by client.
CREATE PROCEDURE dbo.Proc_DGCXClientPosnBod
    @GroupBy int = 0,
    @Exch varchar(30) = '',
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.*, P.BuyAvgRate AS BuyPrice, P.SellAvgRate AS SellPrice, P.Booked AS BkdM2M, P.LastRate AS LTP, P.ExposureMgn AS ExpMgn,
           P.SPANMgn + P.ExposureMgn AS TotalMgn, 1 AS Multiplier, 1 AS Price_Numerator, 1 AS Price_Denominator, 0 AS TenderMGN,
           0 AS ADDMGN, 0 AS SpecialMGN
    FROM dbo.vwCommPosition P
    JOIN dbo.LoginMaster L ON L.LoginID = @LoginID AND (L.ISHO = 1 OR L.BranchID = P.BranchID)
    WHERE P.Seg = 15 AND (@ClientCode = '' OR P.ClientCode = @ClientCode) AND (@Exch = '' OR P.ScripName = @Exch)
    ORDER BY CASE WHEN @GroupBy = 1 THEN P.ScripName ELSE P.ClientCode END, P.ClientCode, P.ScripName
END
GO
IF OBJECT_ID('dbo.Proc_ACEClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_ACEClientPosnBod
GO
-- ACE positions with BOD: clsBusLogic.37 GetACEClientPositionwithBOD (mdlReq_ACE).
CREATE PROCEDURE dbo.Proc_ACEClientPosnBod
    @LoginID varchar(20) = '',
    @ClientCode varchar(30) = ''
AS
    EXEC dbo.Proc_CommPosition '9', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_ICEXClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_ICEXClientPosnBod
GO
-- ICEX positions with BOD: clsBusLogic.37 GetICEXClientPositionwithBOD (mdlReq_ICEX).
CREATE PROCEDURE dbo.Proc_ICEXClientPosnBod
    @LoginID varchar(20) = '',
    @ClientCode varchar(30) = ''
AS
    EXEC dbo.Proc_CommPosition '7', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_SPOTClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_SPOTClientPosnBod
GO
-- NSEL spot positions with BOD: clsBusLogic.37 GetSPOTClientPositionwithBOD (mdlReq_SPOT).
CREATE PROCEDURE dbo.Proc_SPOTClientPosnBod
    @LoginID varchar(20) = '',
    @ClientCode varchar(30) = ''
AS
    EXEC dbo.Proc_CommPosition '10', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_NCMBClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_NCMBClientPosnBod
GO
-- NCMB (NCME) positions with BOD: clsBusLogic.37 GetNCMBClientPositionwithBOD (mdlReq_SPOT, mdlReq_NCMB).
CREATE PROCEDURE dbo.Proc_NCMBClientPosnBod
    @LoginID varchar(20) = '',
    @ClientCode varchar(30) = ''
AS
    EXEC dbo.Proc_CommPosition '11', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_CUClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_CUClientPosnBod
GO
-- NSE currency positions with BOD: clsBusLogic.28 GetCurrencyClPosnBod, clsBusLogic.3 getClientPositionNSECUrr (mdlReq_Currency, .2, .8).
CREATE PROCEDURE dbo.Proc_CUClientPosnBod
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommPosition '3', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_BSESXClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_BSESXClientPosnBod
GO
-- BSE currency positions with BOD: clsBusLogic.28 GetBSECurrencyClPosnBod (mdlReq_Currency.2).
CREATE PROCEDURE dbo.Proc_BSESXClientPosnBod
    @LoginID varchar(20) = '',
    @ClientCode varchar(30) = ''
AS
    EXEC dbo.Proc_CommPosition '16', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_CUBSECurrClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_CUBSECurrClientPosnBod
GO
-- BSE currency positions of the M2M summary's details: clsBusLogic.3 getClientPositionBSECUrr (mdlReq_Currency.9).
CREATE PROCEDURE dbo.Proc_CUBSECurrClientPosnBod
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommPosition '16', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_FamilyMCXClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_FamilyMCXClientPosnBod
GO
-- MCX positions of a family (@ClientCode the family code): clsBusLogic.34 GetFamCommodityClPosnBod (mdlReq_MCXNCDEX.3).
CREATE PROCEDURE dbo.Proc_FamilyMCXClientPosnBod
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommPosition '4', @ClientCode, @LoginID, 'F'
GO
IF OBJECT_ID('dbo.Proc_FamilyNCDEXClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_FamilyNCDEXClientPosnBod
GO
-- NCDEX positions of a family: clsBusLogic.34 GetFamCommodityClPosnBod (mdlReq_MCXNCDEX.3).
CREATE PROCEDURE dbo.Proc_FamilyNCDEXClientPosnBod
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommPosition '6', @ClientCode, @LoginID, 'F'
GO
IF OBJECT_ID('dbo.Proc_FamilyMCXCurrencyClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_FamilyMCXCurrencyClientPosnBod
GO
-- MCX currency positions of a family: clsBusLogic.34 GetFamCommodityClPosnBod (mdlReq_MCXNCDEX.3).
CREATE PROCEDURE dbo.Proc_FamilyMCXCurrencyClientPosnBod
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommPosition '5', @ClientCode, @LoginID, 'F'
GO
IF OBJECT_ID('dbo.Proc_FamilyCUClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_FamilyCUClientPosnBod
GO
-- NSE currency positions of a family: clsBusLogic.28 GetFamCurrencyClPosnBod (mdlReq_Currency.2).
CREATE PROCEDURE dbo.Proc_FamilyCUClientPosnBod
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommPosition '3', @ClientCode, @LoginID, 'F'
GO
IF OBJECT_ID('dbo.Proc_MCXNCDEXClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_MCXNCDEXClientPosnBod
GO
-- MCX and NCDEX positions together: clsBusLogic.36 GetCombineClientPositionData (mdlReq_MCXNCDEX.11, mdlReq_AllCommodity).
CREATE PROCEDURE dbo.Proc_MCXNCDEXClientPosnBod
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommPosition '4,6', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_NseBseClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_NseBseClientPosnBod
GO
-- NSE and BSE commodity positions of the summary's details: clsBusLogic.36 GetNseBseCommSummaryDetails (mdlReq_MCXNCDEX.12).
CREATE PROCEDURE dbo.Proc_NseBseClientPosnBod
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommPosition '17,18', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_CurrCombinedClPosn') IS NOT NULL DROP PROCEDURE dbo.Proc_CurrCombinedClPosn
GO
-- NSE, MCX-SX and BSE currency positions together: clsBusLogic.30 GetCurrCombinedClPositionData (mdlReq_Currency.7, .8).
CREATE PROCEDURE dbo.Proc_CurrCombinedClPosn
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommPosition '3,5,16', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_MCXClientPosnBodoffline') IS NOT NULL DROP PROCEDURE dbo.Proc_MCXClientPosnBodoffline
GO
-- Offline MCX positions: clsBusLogic.34 GetCommodityClPosnBodoffline (mdlReq_MCXNCDEX.3).
CREATE PROCEDURE dbo.Proc_MCXClientPosnBodoffline
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_MCXClientPosnBod @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_NCDEXClientPosnBodoffline') IS NOT NULL DROP PROCEDURE dbo.Proc_NCDEXClientPosnBodoffline
GO
-- Offline NCDEX positions: clsBusLogic.34 GetCommodityClPosnBodoffline (mdlReq_MCXNCDEX.3).
CREATE PROCEDURE dbo.Proc_NCDEXClientPosnBodoffline
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_NCDEXClientPosnBod @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_MCXCurrencyClientPosnBodoffline') IS NOT NULL DROP PROCEDURE dbo.Proc_MCXCurrencyClientPosnBodoffline
GO
-- Offline MCX currency positions: clsBusLogic.34 GetCommodityClPosnBodoffline (mdlReq_MCXNCDEX.3).
CREATE PROCEDURE dbo.Proc_MCXCurrencyClientPosnBodoffline
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_MCXCurrencyClientPosnBod @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_CSS_CUClientPosnBodoffline') IS NOT NULL DROP PROCEDURE dbo.Proc_CSS_CUClientPosnBodoffline
GO
-- Offline NSE-SX currency positions: clsBusLogic.34 GetCommodityClPosnBodoffline (mdlReq_MCXNCDEX.3).
CREATE PROCEDURE dbo.Proc_CSS_CUClientPosnBodoffline
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CSS_CUClientPosnBod @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_CSS_MCXCurrencyClientPosnBodoffline') IS NOT NULL DROP PROCEDURE dbo.Proc_CSS_MCXCurrencyClientPosnBodoffline
GO
-- Offline MCX-SX currency positions: clsBusLogic.34 GetCommodityClPosnBodoffline (mdlReq_MCXNCDEX.3).
CREATE PROCEDURE dbo.Proc_CSS_MCXCurrencyClientPosnBodoffline
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CSS_MCXCurrencyClientPosnBod @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_DGCXClientPosnBodoffline') IS NOT NULL DROP PROCEDURE dbo.Proc_DGCXClientPosnBodoffline
GO
-- Offline DGCX positions: clsBusLogic.34 GetCommodityClPosnBodoffline (mdlReq_MCXNCDEX.3).
CREATE PROCEDURE dbo.Proc_DGCXClientPosnBodoffline
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommPosition '15', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_UCXClientPosnBodoffline') IS NOT NULL DROP PROCEDURE dbo.Proc_UCXClientPosnBodoffline
GO
-- Offline UCX positions: clsBusLogic.34 GetCommodityClPosnBodoffline (mdlReq_MCXNCDEX.3).
CREATE PROCEDURE dbo.Proc_UCXClientPosnBodoffline
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_UCXClientPosnBod @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_MCXBRClientPosnBodoffline') IS NOT NULL DROP PROCEDURE dbo.Proc_MCXBRClientPosnBodoffline
GO
-- Offline MCX branch positions: clsBusLogic.34 GetCommodityClPosnBodoffline (mdlReq_MCXNCDEX.3).
CREATE PROCEDURE dbo.Proc_MCXBRClientPosnBodoffline
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_MCXBRClientPosnBod @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_MCXClWiseTrades') IS NOT NULL DROP PROCEDURE dbo.Proc_MCXClWiseTrades
GO
-- MCX trades: clsBusLogic.34 GetCommodityTrades (mdlReq_MCXNCDEX.3, .4, .17).
CREATE PROCEDURE dbo.Proc_MCXClWiseTrades
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTrades '4', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_NCDEXClWiseTrades') IS NOT NULL DROP PROCEDURE dbo.Proc_NCDEXClWiseTrades
GO
-- NCDEX trades: clsBusLogic.34 GetCommodityTrades (mdlReq_MCXNCDEX.3, .4).
CREATE PROCEDURE dbo.Proc_NCDEXClWiseTrades
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTrades '6', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_MCXCurrencyTrades') IS NOT NULL DROP PROCEDURE dbo.Proc_MCXCurrencyTrades
GO
-- MCX currency trades: clsBusLogic.34 GetCommodityTrades (mdlReq_MCXNCDEX.3, .4).
CREATE PROCEDURE dbo.Proc_MCXCurrencyTrades
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTrades '5', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_ICEXClWiseTrades') IS NOT NULL DROP PROCEDURE dbo.Proc_ICEXClWiseTrades
GO
-- ICEX trades: clsBusLogic.34 GetCommodityTrades (mdlReq_ICEX).
CREATE PROCEDURE dbo.Proc_ICEXClWiseTrades
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTrades '7', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_SPOTClWiseTrades') IS NOT NULL DROP PROCEDURE dbo.Proc_SPOTClWiseTrades
GO
-- NSEL spot trades: clsBusLogic.34 GetCommodityTrades (mdlReq_SPOT).
CREATE PROCEDURE dbo.Proc_SPOTClWiseTrades
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTrades '10', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_ACEClWiseTrades') IS NOT NULL DROP PROCEDURE dbo.Proc_ACEClWiseTrades
GO
-- ACE trades: clsBusLogic.34 GetCommodityTrades (mdlReq_ACE).
CREATE PROCEDURE dbo.Proc_ACEClWiseTrades
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTrades '9', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_IpstaClWiseTrades') IS NOT NULL DROP PROCEDURE dbo.Proc_IpstaClWiseTrades
GO
-- IPSTA trades: clsBusLogic.34 GetCommodityTrades (mdlReq_MCXNCDEX.17).
CREATE PROCEDURE dbo.Proc_IpstaClWiseTrades
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTrades '20', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_UCXClWiseTrades') IS NOT NULL DROP PROCEDURE dbo.Proc_UCXClWiseTrades
GO
-- UCX trades: clsBusLogic.34 GetUCXClwiseTrades (mdlReq_UCX).
CREATE PROCEDURE dbo.Proc_UCXClWiseTrades
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTrades '12', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_CUClWiseCurrTrades') IS NOT NULL DROP PROCEDURE dbo.Proc_CUClWiseCurrTrades
GO
-- NSE currency trades: clsBusLogic.28 GetCurrencyTrades (mdlReq_Currency.2, .3).
CREATE PROCEDURE dbo.Proc_CUClWiseCurrTrades
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTrades '3', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_BSESXClWiseTrades') IS NOT NULL DROP PROCEDURE dbo.Proc_BSESXClWiseTrades
GO
-- BSE currency trades: clsBusLogic.28 GetBSECurrencyTrades (mdlReq_Currency.2, .3).
CREATE PROCEDURE dbo.Proc_BSESXClWiseTrades
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTrades '16', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_MCXTerminalWiseSummary') IS NOT NULL DROP PROCEDURE dbo.Proc_MCXTerminalWiseSummary
GO
-- MCX terminal summary (@TerminalID '') and one terminal's clients: clsBusLogic.34 GetCommodityTerminalSummary (mdlReq_MCXNCDEX.4).
CREATE PROCEDURE dbo.Proc_MCXTerminalWiseSummary
    @TerminalID varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTerminal '4', @TerminalID, @LoginID
GO
IF OBJECT_ID('dbo.PROC_NCDEXTerminalWiseSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_NCDEXTerminalWiseSummary
GO
-- NCDEX terminal summary: clsBusLogic.34 GetCommodityTerminalSummary (mdlReq_MCXNCDEX.4).
CREATE PROCEDURE dbo.PROC_NCDEXTerminalWiseSummary
    @TerminalID varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTerminal '6', @TerminalID, @LoginID
GO
IF OBJECT_ID('dbo.PROC_MCXCurrencyTerminalSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_MCXCurrencyTerminalSummary
GO
-- MCX currency terminal summary: clsBusLogic.34 GetCommodityTerminalSummary (mdlReq_MCXNCDEX.4).
CREATE PROCEDURE dbo.PROC_MCXCurrencyTerminalSummary
    @TerminalID varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTerminal '5', @TerminalID, @LoginID
GO
IF OBJECT_ID('dbo.PROC_ICEXTerminalWiseSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_ICEXTerminalWiseSummary
GO
-- ICEX terminal summary: clsBusLogic.34 GetCommodityTerminalSummary (mdlReq_ICEX).
CREATE PROCEDURE dbo.PROC_ICEXTerminalWiseSummary
    @TerminalID varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTerminal '7', @TerminalID, @LoginID
GO
IF OBJECT_ID('dbo.PROC_SPOTTerminalWiseSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_SPOTTerminalWiseSummary
GO
-- NSEL spot terminal summary: clsBusLogic.34 GetCommodityTerminalSummary (mdlReq_SPOT).
CREATE PROCEDURE dbo.PROC_SPOTTerminalWiseSummary
    @TerminalID varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTerminal '10', @TerminalID, @LoginID
GO
IF OBJECT_ID('dbo.PROC_ACETerminalWiseSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_ACETerminalWiseSummary
GO
-- ACE terminal summary: clsBusLogic.34 GetCommodityTerminalSummary (mdlReq_ACE).
CREATE PROCEDURE dbo.PROC_ACETerminalWiseSummary
    @TerminalID varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTerminal '9', @TerminalID, @LoginID
GO
IF OBJECT_ID('dbo.PROC_UCXTerminalWiseSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_UCXTerminalWiseSummary
GO
-- UCX terminal summary: clsBusLogic.34 GetCommodityTerminalSummary (mdlReq_UCX).
CREATE PROCEDURE dbo.PROC_UCXTerminalWiseSummary
    @TerminalID varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTerminal '12', @TerminalID, @LoginID
GO
IF OBJECT_ID('dbo.Proc_CUTerminalWiseSummary') IS NOT NULL DROP PROCEDURE dbo.Proc_CUTerminalWiseSummary
GO
-- NSE currency terminal summary: clsBusLogic.29 GetCurrencyTerminalSummary (mdlReq_Currency.3).
CREATE PROCEDURE dbo.Proc_CUTerminalWiseSummary
    @TerminalID varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTerminal '3', @TerminalID, @LoginID
GO
IF OBJECT_ID('dbo.Proc_BSESXTerminalSummary') IS NOT NULL DROP PROCEDURE dbo.Proc_BSESXTerminalSummary
GO
-- BSE currency terminal summary: clsBusLogic.29 GetBSESXTerminalSummary (mdlReq_Currency.3).
CREATE PROCEDURE dbo.Proc_BSESXTerminalSummary
    @TerminalID varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTerminal '16', @TerminalID, @LoginID
GO
IF OBJECT_ID('dbo.Proc_MCXSummary') IS NOT NULL DROP PROCEDURE dbo.Proc_MCXSummary
GO
-- MCX client summary: clsBusLogic.35 GetCommoditySummary (mdlReq_MCXNCDEX.5).
CREATE PROCEDURE dbo.Proc_MCXSummary
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommSummary '4', @LoginID
GO
IF OBJECT_ID('dbo.Proc_NCDEXSummary') IS NOT NULL DROP PROCEDURE dbo.Proc_NCDEXSummary
GO
-- NCDEX client summary: clsBusLogic.35 GetCommoditySummary (mdlReq_MCXNCDEX.5).
CREATE PROCEDURE dbo.Proc_NCDEXSummary
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommSummary '6', @LoginID
GO
IF OBJECT_ID('dbo.Proc_MCXCurrencySummary') IS NOT NULL DROP PROCEDURE dbo.Proc_MCXCurrencySummary
GO
-- MCX currency client summary: clsBusLogic.35 GetCommoditySummary (mdlReq_MCXNCDEX.5).
CREATE PROCEDURE dbo.Proc_MCXCurrencySummary
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommSummary '5', @LoginID
GO
IF OBJECT_ID('dbo.Proc_ICEXSummary') IS NOT NULL DROP PROCEDURE dbo.Proc_ICEXSummary
GO
-- ICEX client summary: clsBusLogic.35 GetCommoditySummary (mdlReq_ICEX).
CREATE PROCEDURE dbo.Proc_ICEXSummary
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommSummary '7', @LoginID
GO
IF OBJECT_ID('dbo.PROC_SPOTSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_SPOTSummary
GO
-- NSEL spot client summary: clsBusLogic.35 GetCommoditySummary (mdlReq_SPOT).
CREATE PROCEDURE dbo.PROC_SPOTSummary
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommSummary '10', @LoginID
GO
IF OBJECT_ID('dbo.Proc_ACESummary') IS NOT NULL DROP PROCEDURE dbo.Proc_ACESummary
GO
-- ACE client summary: clsBusLogic.35 GetCommoditySummary (mdlReq_ACE).
CREATE PROCEDURE dbo.Proc_ACESummary
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommSummary '9', @LoginID
GO
IF OBJECT_ID('dbo.Proc_UCXSummary') IS NOT NULL DROP PROCEDURE dbo.Proc_UCXSummary
GO
-- UCX client summary: clsBusLogic.35 GetCommoditySummary (mdlReq_UCX).
CREATE PROCEDURE dbo.Proc_UCXSummary
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommSummary '12', @LoginID
GO
IF OBJECT_ID('dbo.Proc_IpstaSummary') IS NOT NULL DROP PROCEDURE dbo.Proc_IpstaSummary
GO
-- IPSTA client summary: clsBusLogic.35 GetCommoditySummary (mdlReq_AllCommodity).
CREATE PROCEDURE dbo.Proc_IpstaSummary
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommSummary '20', @LoginID
GO
IF OBJECT_ID('dbo.Proc_DGCXSummary') IS NOT NULL DROP PROCEDURE dbo.Proc_DGCXSummary
GO
-- DGCX client summary: clsBusLogic.35 GetDGCXCommoditySummary (mdlReq_MCXNCDEX.5); @GroupBy is the request's grouping, one row per client.
CREATE PROCEDURE dbo.Proc_DGCXSummary
    @LoginID varchar(20) = '',
    @GroupBy int = 0
AS
    EXEC dbo.Proc_CommSummary '15', @LoginID
GO
IF OBJECT_ID('dbo.Proc_CUNSECurrSummary') IS NOT NULL DROP PROCEDURE dbo.Proc_CUNSECurrSummary
GO
-- NSE currency client summary: clsBusLogic.29 GetCurrencySummary (mdlReq_Currency.4).
CREATE PROCEDURE dbo.Proc_CUNSECurrSummary
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommSummary '3', @LoginID
GO
IF OBJECT_ID('dbo.PROC_MCXLatestSPAN') IS NOT NULL DROP PROCEDURE dbo.PROC_MCXLatestSPAN
GO
-- MCX latest SPAN: clsBusLogic.35 GetMCXLATESTSPAN (mdlReq_MCXNCDEX.5).
CREATE PROCEDURE dbo.PROC_MCXLatestSPAN
    @ExpiryDt bigint = 0,
    @Option int = 0
AS
    EXEC dbo.Proc_CommLatestSpan 4, @ExpiryDt, @Option
GO
IF OBJECT_ID('dbo.PROC_NCDEXLatestSPAN') IS NOT NULL DROP PROCEDURE dbo.PROC_NCDEXLatestSPAN
GO
-- NCDEX latest SPAN: clsBusLogic.35 GetNCDEXLATESTSPAN (mdlReq_MCXNCDEX.15); @seg is the holiday variant asked for.
CREATE PROCEDURE dbo.PROC_NCDEXLatestSPAN
    @ExpiryDt bigint = 0,
    @Option int = 0,
    @seg int = 0
AS
    EXEC dbo.Proc_CommLatestSpan 6, @ExpiryDt, @Option
GO
IF OBJECT_ID('dbo.PROC_UCXLatestSPAN') IS NOT NULL DROP PROCEDURE dbo.PROC_UCXLatestSPAN
GO
-- UCX latest SPAN: clsBusLogic.35 GetUCXLATESTSPAN (mdlReq_UCX).
CREATE PROCEDURE dbo.PROC_UCXLatestSPAN
    @ExpiryDt bigint = 0,
    @Option int = 0
AS
    EXEC dbo.Proc_CommLatestSpan 12, @ExpiryDt, @Option
GO
IF OBJECT_ID('dbo.PROC_ICEXLatestSPAN') IS NOT NULL DROP PROCEDURE dbo.PROC_ICEXLatestSPAN
GO
-- ICEX latest SPAN: clsBusLogic.37 GetICEXLATESTSPAN (mdlReq_ICEX).
CREATE PROCEDURE dbo.PROC_ICEXLatestSPAN
    @ExpiryDt bigint = 0,
    @Option int = 0
AS
    EXEC dbo.Proc_CommLatestSpan 7, @ExpiryDt, @Option
GO
IF OBJECT_ID('dbo.PROC_ACELatestSPAN') IS NOT NULL DROP PROCEDURE dbo.PROC_ACELatestSPAN
GO
-- ACE latest SPAN: clsBusLogic.37 GetACELATESTSPAN (mdlReq_ACE).
CREATE PROCEDURE dbo.PROC_ACELatestSPAN
    @ExpiryDt bigint = 0,
    @Option int = 0
AS
    EXEC dbo.Proc_CommLatestSpan 9, @ExpiryDt, @Option
GO
IF OBJECT_ID('dbo.PROC_SPOTLatestSPAN') IS NOT NULL DROP PROCEDURE dbo.PROC_SPOTLatestSPAN
GO
-- NSEL spot latest SPAN: clsBusLogic.37 GetSPOTLATESTSPAN (mdlReq_SPOT).
CREATE PROCEDURE dbo.PROC_SPOTLatestSPAN
    @ExpiryDt bigint = 0,
    @Option int = 0
AS
    EXEC dbo.Proc_CommLatestSpan 10, @ExpiryDt, @Option
GO
IF OBJECT_ID('dbo.PROC_NSECurrencyLatestSpan') IS NOT NULL DROP PROCEDURE dbo.PROC_NSECurrencyLatestSpan
GO
-- NSE currency latest SPAN: clsBusLogic.35 GetNSECurrencyLatestSpan (mdlReq_Currency.6).
CREATE PROCEDURE dbo.PROC_NSECurrencyLatestSpan
    @ExpiryDt bigint = 0,
    @Option int = 0
AS
    EXEC dbo.Proc_CommLatestSpan 3, @ExpiryDt, @Option
GO
IF OBJECT_ID('dbo.PROC_BSECurrencyLatestSpan') IS NOT NULL DROP PROCEDURE dbo.PROC_BSECurrencyLatestSpan
GO
-- BSE currency latest SPAN: clsBusLogic.35 GetBSECurrencyLatestSpan (mdlReq_Currency.7).
CREATE PROCEDURE dbo.PROC_BSECurrencyLatestSpan
    @ExpiryDt bigint = 0,
    @Option int = 0
AS
    EXEC dbo.Proc_CommLatestSpan 16, @ExpiryDt, @Option
GO
IF OBJECT_ID('dbo.Proc_MCXCurrencyLatestSpan') IS NOT NULL DROP PROCEDURE dbo.Proc_MCXCurrencyLatestSpan
GO
-- MCX currency latest SPAN: clsbuslogic.16 GetMCXCURRENCYLATESTSPAN (mdlReq_Currency.7).
CREATE PROCEDURE dbo.Proc_MCXCurrencyLatestSpan
    @ExpiryDt bigint = 0,
    @Option int = 0
AS
    EXEC dbo.Proc_CommLatestSpan 5, @ExpiryDt, @Option
GO
IF OBJECT_ID('dbo.PROC_LatestSPANMCXSX') IS NOT NULL DROP PROCEDURE dbo.PROC_LatestSPANMCXSX
GO
-- MCX-SX F&O latest SPAN: clsBusLogic.15 GetMCXSXLatestSPAN (mdlReq_MCXSX).
CREATE PROCEDURE dbo.PROC_LatestSPANMCXSX
    @Expirydt int = 0,
    @Option int = 0
AS
    EXEC dbo.Proc_CommLatestSpan 14, @Expirydt, @Option
GO
IF OBJECT_ID('dbo.PROC_CurrencyLatestSPAN') IS NOT NULL DROP PROCEDURE dbo.PROC_CurrencyLatestSPAN
GO
-- Currency latest SPAN of the segment asked for (3 NSE, 5 MCX-SX, 16 BSE; others NSE): clsBusLogic.35 GetCURRENCYLATESTSPAN (mdlReq_Currency.6).
CREATE PROCEDURE dbo.PROC_CurrencyLatestSPAN
    @Segment int = 0,
    @ExpiryDt int = 0
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Seg int
    SET @Seg = CASE WHEN @Segment IN (3, 5, 16) THEN @Segment ELSE 3 END
    EXEC dbo.Proc_CommLatestSpan @Seg, @ExpiryDt, 0
END
GO
