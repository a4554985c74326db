-- The commodity and currency requests of the client program (xHawkEyeServer mdlReq_MCXNCDEX, mdlReq_ACE, mdlReq_AllCommodity,
-- mdlReq_UCX, mdlReq_SPOT, mdlReq_ICEX, mdlReq_DGCX, mdlReq_MCXSX, mdlReq_Currency, mdlReq_CDEq; xHawkEyeDataLayer clsBusLogic.*):
-- positions, trades, terminal and client summaries, SPAN and margins per exchange, computed from the imports' tables
-- (Trades, ClientPositionDaily, CUSTOMERMASTER, SPAN*, ExposureMargin*), the ledger and the entity tree.
-- Segments are ExchSegment numbers (Trades.Seg): 3 NSE currency, 4 MCX, 5 MCX currency (MXU, MCX-SX currency), 6 NCDEX,
-- 7 ICEX, 9 ACE, 10 NSEL spot, 11 NCME (NCMB), 12 UCX, 13 MCX-SX cash, 14 MCX-SX F&O, 15 DGCX, 16 BSE currency,
-- 17 NSE commodity, 18 BSE commodity, 20 IPSTA. A login sees the branches dbo.LoginSeesClient (db/212) lets it
-- see ('' and a head-office login all of them). An empty client code asks for every client the login sees.
-- Loaded by the SQL Server stand-in (stubs/SqlServer) at start, in file-name order, batch by batch (GO).

IF OBJECT_ID('dbo.CommIlliquidScrips') IS NOT NULL DROP TABLE dbo.CommIlliquidScrips
GO
-- The scrips the exchange lists as illiquid, per segment as the MCX-SX requests name it (CM cash, FNO).
CREATE TABLE dbo.CommIlliquidScrips (
    Segment varchar(10) NOT NULL,
    ScripCode varchar(20) NOT NULL,
    ScripName varchar(50) NOT NULL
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
-- The client master with its branch's name (db/001 ClientList), its group as Category.
CREATE VIEW dbo.vwCommClients AS
SELECT ClientCode, ClientName, BranchID, BranchName, GroupCode AS Category, FamilyCode, SubBrokerCode, DealerCode, MarginLimit, ExposureLimit
FROM dbo.ClientList
GO
IF OBJECT_ID('dbo.vwCommLedger') IS NOT NULL DROP VIEW dbo.vwCommLedger
GO
-- Each client's ledger balance per exchange (credit positive) and its cheques of the day (db/001 ClientLedger).
CREATE VIEW dbo.vwCommLedger AS
SELECT ClientCode, Exchange, SUM(LedBal) AS LedBal, SUM(TodayCredit) AS ChequeRecd FROM dbo.ClientLedger GROUP BY ClientCode, Exchange
GO
IF OBJECT_ID('dbo.vwCommTrades') IS NOT NULL DROP VIEW dbo.vwCommTrades
GO
-- The trades (db/001 TradeList) under the names the trade replies read: Buysell 1 buy / 2 sell, the price as TrdPrice, the times as
-- dates (Expiry 1980-01-01 for a contract without one), the terminal as a number.
CREATE VIEW dbo.vwCommTrades AS
SELECT TradeID, Seg, Exch, ExchType, ClientCode, ISNULL(ClientName, '') AS ClientName, ISNULL(ClientBranch, ISNULL(TradeBranch, '')) AS BranchID,
       ISNULL(BranchName, ISNULL(TradeBranch, '')) AS BranchName, ISNULL(FamilyCode, '') AS FamilyCode, ScripCode, ScripCodeNse, ScripCodeNse AS ScripName,
       ScripCodeNse + ' ' + Series AS SymbolSeries, Series, Inst, Buysell, TradeQty, TrdPrice, TradeValue, ISNULL(OrderNo, '0') AS OrderNo,
       Tradetime AS Ordertime, Tradetime, Tradetime AS TradedTime, ISNULL(TradeNo, '0') AS TradeNo,
       CASE WHEN ISNUMERIC(TerminalID) = 1 THEN CONVERT(bigint, TerminalID) ELSE 0 END AS TerminalID, DealerID,
       dbo.ntod(Expiry) AS Expiry, StrikePrice, OptionType, TradeDate, dbo.fn_CommExchange(Seg) AS Exchange
FROM dbo.TradeList
GO
IF OBJECT_ID('dbo.vwCommPosnSum') IS NOT NULL DROP VIEW dbo.vwCommPosnSum
GO
-- Each client's position per contract of a segment: the BOD (ClientPositionDaily, at its rate) and the day's buys and sells.
CREATE VIEW dbo.vwCommPosnSum AS
SELECT P.Seg, P.ClientCode, P.ScripCode, MAX(P.Symbol) AS Symbol, MAX(P.Series) AS Series, P.Expiry, P.StrikePrice, P.OptionType,
       SUM(P.BOD) AS BOD, SUM(P.BODValue) AS BODValue, SUM(P.BuyQty) AS BuyQty, SUM(P.BuyValue) AS BuyValue, SUM(P.SellQty) AS SellQty,
       SUM(P.SellValue) AS SellValue, MAX(P.TerminalID) AS TerminalID, MAX(P.DealerID) AS DealerID
FROM dbo.PositionLegs P
GROUP BY P.Seg, P.ClientCode, P.ScripCode, P.Expiry, P.StrikePrice, P.OptionType
GO
IF OBJECT_ID('dbo.vwCommPosition') IS NOT NULL DROP VIEW dbo.vwCommPosition
GO
-- The positions under every name the position replies read (ConvertDtSttoStruMCX, ...NCDEX, ...DGCX, the ACE/ICEX/SPOT
-- and currency replies): average rates, net quantity, net value at the last rate (the SPAN file's close price, else the
-- BOD rate, else the day's average), M2M = sells - buys - BOD value + net x last rate, booked P&L of the day's squared
-- quantity, the SPAN and exposure margin of the net lots at the SPAN file's rates per lot, and the additional, special
-- and tender margin of the net value at the contract's rates (the long or the short one by the side of the position).
CREATE VIEW dbo.vwCommPosition AS
SELECT P.*, P.NetQty * P.LastRate AS NetValue, P.NetQty * P.LastRate AS LiqValue,
       P.SellValue - P.BuyValue - P.BODValue + P.NetQty * P.LastRate AS M2M,
       CASE WHEN P.BuyQty < P.SellQty THEN P.BuyQty ELSE P.SellQty END * (P.SellAvgRate - P.BuyAvgRate) AS Booked,
       ABS(P.NetQty) * P.SPANMgnPerLot / P.LotSize AS SPANMgn,
       ABS(P.NetQty) * P.ExpMgnPerLot / P.LotSize + ABS(P.NetQty) * P.LastRate * P.ExpRate / 100 AS ExposureMgn,
       ABS(P.NetQty) * P.LastRate * P.AddRate / 100 AS ADDMGN, ABS(P.NetQty) * P.LastRate * P.SpecialRate / 100 AS SpecialMGN,
       ABS(P.NetQty) * P.LastRate * P.TenderRate / 100 AS TenderMGN, ABS(P.BOD) * P.SPANMgnPerLot / P.LotSize AS InitSPANMgn, ABS(P.BOD) * P.ExpMgnPerLot / P.LotSize + ABS(P.BOD) * P.Rate * P.ExpRate / 100 AS InitExpMgn,
       CASE WHEN P.OptionType = '' THEN 0 ELSE P.BuyValue END AS OptBuyPrem, CASE WHEN P.OptionType = '' THEN 0 ELSE P.SellValue END AS OptSellPrem,
       CASE WHEN P.OptionType = '' THEN 0 ELSE P.NetQty * P.LastRate END AS OptLiqValue
FROM (SELECT S.Seg, S.ClientCode, ISNULL(C.ClientName, '') AS ClientName, ISNULL(C.BranchID, '') AS BranchID, ISNULL(C.BranchName, '') AS BranchName,
             ISNULL(C.Category, '') AS Category, ISNULL(C.FamilyCode, '') AS FamilyCode, ISNULL(C.DealerCode, '') AS DealerCode, S.ScripCode, S.Symbol AS ScripCodeNSE, S.Symbol AS ScripName,
             S.Symbol + ' ' + S.Series AS SymbolSeries, S.Series, S.Series AS Inst, S.OptionType, S.StrikePrice, dbo.ntod(S.Expiry) AS Expiry,
             CASE WHEN S.Expiry = 0 THEN 0 ELSE DATEDIFF(day, GETDATE(), dbo.ntod(S.Expiry)) END AS DaysLeft,
             dbo.fn_CommExchange(S.Seg) AS Exchange,
             S.BOD, S.BODValue, CASE WHEN S.BOD = 0 THEN 0 ELSE S.BODValue / S.BOD END AS Rate, S.BuyQty, S.BuyValue, S.SellQty, S.SellValue,
             CASE WHEN S.BuyQty = 0 THEN 0 ELSE S.BuyValue / S.BuyQty END AS BuyAvgRate, CASE WHEN S.SellQty = 0 THEN 0 ELSE S.SellValue / S.SellQty END AS SellAvgRate,
             S.BOD + S.BuyQty - S.SellQty AS NetQty, S.TerminalID, S.DealerID, ISNULL(SP.LotSize, 1) AS LotSize, ISNULL(SP.LotSize, 1) AS MktLot,
             ISNULL(SP.SPANMgnPerLot, 0) AS SPANMgnPerLot, ISNULL(SP.ExpMgnPerLot, 0) AS ExpMgnPerLot, ISNULL(SP.ExpRate, 0) AS ExpRate,
             ISNULL(CASE WHEN S.BOD + S.BuyQty - S.SellQty < 0 THEN SP.AddShort ELSE SP.AddLong END, 0) AS AddRate,
             ISNULL(CASE WHEN S.BOD + S.BuyQty - S.SellQty < 0 THEN SP.SpecialShort ELSE SP.SpecialLong END, 0) AS SpecialRate, ISNULL(SP.TenderRate, 0) AS TenderRate,
             COALESCE(NULLIF(SP.ClosePrice, 0), CASE WHEN S.BOD = 0 THEN NULL ELSE S.BODValue / S.BOD END,
                      CASE WHEN S.BuyQty + S.SellQty = 0 THEN 0 ELSE (S.BuyValue + S.SellValue) / (S.BuyQty + S.SellQty) END) AS LastRate
      FROM dbo.vwCommPosnSum S
      LEFT JOIN dbo.vwCommClients C ON C.ClientCode = S.ClientCode
      LEFT JOIN (SELECT Seg, ScripName, MAX(LotSize) AS LotSize, MAX(ClosePrice) AS ClosePrice, MAX(SPANMgnPerLot) AS SPANMgnPerLot,
                        MAX(ExpMgnPerLot) AS ExpMgnPerLot, MAX(ExpRate) AS ExpRate, MAX(AddLong) AS AddLong,
                        MAX(AddShort) AS AddShort, MAX(SpecialLong) AS SpecialLong, MAX(SpecialShort) AS SpecialShort, MAX(TenderRate) AS TenderRate
                 FROM dbo.vwCommSpan GROUP BY Seg, ScripName) SP ON SP.Seg = S.Seg AND SP.ScripName = S.Symbol) P
GO
IF OBJECT_ID('dbo.vwCommClientSumm') IS NOT NULL DROP VIEW dbo.vwCommClientSumm
GO
-- Each client's day in one segment: buy and sell values, turnover, M2M, margins (sums of its positions) and its ledger
-- balance on the segment's exchange.
CREATE VIEW dbo.vwCommClientSumm AS
SELECT P.Seg, P.ClientCode, MAX(P.ClientName) AS ClientName, MAX(P.BranchID) AS BranchID, MAX(P.BranchName) AS BranchName,
       MAX(P.Category) AS Category, MAX(P.FamilyCode) AS FamilyCode, MAX(P.DealerCode) AS DealerCode, MAX(P.Exchange) AS Exchange, SUM(P.BOD) AS BOD, SUM(P.BuyQty) AS BuyQty,
       SUM(P.SellQty) AS SellQty, SUM(P.BuyValue) AS BuyValue, SUM(P.SellValue) AS SellValue, SUM(P.BuyValue + P.SellValue) AS TotalTurnOver,
       ABS(SUM(P.BuyValue - P.SellValue)) AS NetTurnOver, SUM(P.M2M) AS M2M, SUM(P.Booked) AS Booked, SUM(P.SPANMgn) AS SPANMgn,
       SUM(P.ExposureMgn) AS ExposureMgn, SUM(P.SPANMgn + P.ExposureMgn) AS TotalMgn, SUM(P.NetValue) AS NetValue,
       SUM(P.ADDMGN) AS ADDMGN, SUM(P.SpecialMGN) AS SpecialMGN, SUM(P.TenderMGN) AS TenderMGN,
       SUM(P.InitSPANMgn) AS InitSPANMgn, SUM(P.InitExpMgn) AS InitExpMgn, SUM(P.OptBuyPrem) AS OptBuyPrem, SUM(P.OptSellPrem) AS OptSellPrem,
       SUM(P.OptLiqValue) AS OptLiqValue, SUM(CASE WHEN P.OptionType = '' THEN 0 ELSE P.M2M END) AS OptMTM,
       SUM(CASE WHEN P.OptionType = '' THEN P.M2M ELSE 0 END) AS FutMTM,
       ISNULL(MAX(L.LedBal), 0) AS LedBal, ISNULL(MAX(L.ChequeRecd), 0) AS ChequeRecd
FROM dbo.vwCommPosition P
LEFT JOIN dbo.vwCommLedger L ON L.ClientCode = P.ClientCode AND L.Exchange = P.Exchange
GROUP BY P.Seg, P.ClientCode
GO

IF OBJECT_ID('dbo.fn_CommSegs') IS NOT NULL DROP FUNCTION dbo.fn_CommSegs
GO
-- The segments (a list for Proc_CommPosition and the others) a request's segment text names: the exchange's name or the
-- codes the requests send (MXU, DG, CU, ...; the MCX-SX requests' C, N, TN cash and F, FQ, BD, TD F&O), ExchSegment
-- numbers as text ('4' or '4,6', kept as they are), or '' / ALL for every commodity and currency segment.
CREATE FUNCTION dbo.fn_CommSegs (@Segment varchar(20))
RETURNS varchar(60)
AS
BEGIN
    DECLARE @s varchar(20)
    SET @s = UPPER(LTRIM(RTRIM(ISNULL(@Segment, ''))))
    IF @s = '' OR @s = 'ALL' RETURN '3,4,5,6,7,9,10,11,12,13,14,15,16,17,18,20'
    IF ISNUMERIC(REPLACE(@s, ',', '')) = 1 RETURN @s
    IF @s IN ('MCX', 'MCXBR', 'M') RETURN '4'
    IF @s IN ('NCDEX', 'NX', 'X') RETURN '6'
    IF @s IN ('MXU', 'MCXCURR', 'MCX-SX', 'MCXSX', 'MCXCUR') RETURN '5'
    IF @s = 'ICEX' RETURN '7'
    IF @s = 'ACE' RETURN '9'
    IF @s IN ('SPOT', 'NSEL') RETURN '10'
    IF @s IN ('NCMB', 'NCME') RETURN '11'
    IF @s = 'UCX' RETURN '12'
    IF @s IN ('DGCX', 'DG') RETURN '15'
    IF @s IN ('CU', 'NSECURR', 'NSE-SX', 'CURR', 'CURRENCY') RETURN '3'
    IF @s IN ('BSESX', 'BSECURR', 'BSE-SX') RETURN '16'
    IF @s IN ('NCOMM', 'NSECOMM') RETURN '17'
    IF @s IN ('BCOMM', 'BSECOMM') RETURN '18'
    IF @s = 'IPSTA' RETURN '20'
    IF @s IN ('COMM', 'COMMODITY') RETURN '4,6,7,9,10,11,12,15,17,18,20'
    IF @s IN ('C', 'N', 'TN', 'CM') RETURN '13'
    IF @s IN ('F', 'FQ', 'BD', 'TD') RETURN '14'
    RETURN @s
END
GO
IF OBJECT_ID('dbo.Proc_CommPosition') IS NOT NULL DROP PROCEDURE dbo.Proc_CommPosition
GO
-- The position rows of the segments @Segs ('4' or '4,6') the login sees, under every name the position replies read;
-- @ClientCode '' for every client, else a client code (@By 'C'), a family code ('F'), a branch or client code ('B') or a
-- dealer code ('D'); @WithZero 0 leaves out the positions squared off (net 0).
-- Shared by the per-exchange position procedures below.
CREATE PROCEDURE dbo.Proc_CommPosition
    @Segs varchar(60),
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = '',
    @By char(1) = 'C',
    @WithZero int = 1
AS
BEGIN
    SET NOCOUNT ON
    SET @Segs = dbo.fn_CommSegs(@Segs)
    SELECT P.*, P.BuyAvgRate AS BuyPrice, P.SellAvgRate AS SellPrice, P.Booked AS BkdM2M, P.Booked AS BookedM2M, P.Booked AS BkdPL,
           P.LastRate AS LTP, P.ExposureMgn AS ExpMgn, P.SPANMgn + P.ExposureMgn AS TotMgn, P.SPANMgn + P.ExposureMgn AS TotalMgn,
           CASE WHEN ISNUMERIC(P.ScripCode) = 1 THEN CONVERT(int, P.ScripCode) ELSE 0 END AS Token, P.ScripCode AS CommCode, P.ScripCode AS ScripCodeBSE, P.Category AS AZCat, P.BranchID AS BranchCode, P.Exchange AS Exch,
           P.FamilyCode AS Family, 1 AS Multiplier, 1 AS Price_Numerator, 1 AS Price_Denominator, 1 AS General_Numerator,
           1 AS General_Denominator, '' AS PriceUnit, '' AS QuantityUnit, '' AS DelvUnit,
           0 AS Shortage, 0 AS PrevMTM, 0 AS offlineorders
    FROM dbo.vwCommPosition P
    WHERE dbo.LoginSeesClient(@LoginID, P.BranchID) = 1 AND CHARINDEX(',' + CONVERT(varchar(5), P.Seg) + ',', ',' + @Segs + ',') > 0
      AND (@ClientCode = '' OR (@By = 'C' AND P.ClientCode = @ClientCode) OR (@By = 'F' AND P.FamilyCode = @ClientCode)
           OR (@By = 'B' AND (P.BranchID = @ClientCode OR P.ClientCode = @ClientCode)) OR (@By = 'D' AND P.DealerCode = @ClientCode))
      AND (@WithZero <> 0 OR P.NetQty <> 0)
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
    SET @Segs = dbo.fn_CommSegs(@Segs)
    SELECT T.*
    FROM dbo.vwCommTrades T
    WHERE dbo.LoginSeesClient(@LoginID, T.BranchID) = 1 AND CHARINDEX(',' + CONVERT(varchar(5), T.Seg) + ',', ',' + @Segs + ',') > 0 AND (@ClientCode = '' OR T.ClientCode = @ClientCode)
    ORDER BY T.Tradetime, T.TradeID
END
GO
IF OBJECT_ID('dbo.Proc_CommTerminal') IS NOT NULL DROP PROCEDURE dbo.Proc_CommTerminal
GO
-- The day's trades of the segments @Segs per terminal (@TerminalID ''; the client columns blank) or, for one terminal, per
-- client of it: clients, branches, buy and sell values, turnover and the M2M of the trades at the SPAN file's close price.
CREATE PROCEDURE dbo.Proc_CommTerminal
    @Segs varchar(60),
    @TerminalID varchar(30) = '',
    @LoginID varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SET @Segs = dbo.fn_CommSegs(@Segs)
    SELECT T.TerminalID, T.ClientCode, T.ClientName, T.BranchID, T.BranchName, T.Exchange, T.Buysell, T.TradeValue,
           CASE WHEN T.Buysell = 1 THEN 1 ELSE -1 END * T.TradeQty * (ISNULL(S.ClosePrice, T.TrdPrice) - T.TrdPrice) AS M2M
    INTO #T
    FROM dbo.vwCommTrades T
    LEFT JOIN (SELECT Seg, ScripName, MAX(NULLIF(ClosePrice, 0)) AS ClosePrice FROM dbo.vwCommSpan GROUP BY Seg, ScripName) S ON S.Seg = T.Seg AND S.ScripName = T.ScripName
    WHERE dbo.LoginSeesClient(@LoginID, T.BranchID) = 1 AND CHARINDEX(',' + CONVERT(varchar(5), T.Seg) + ',', ',' + @Segs + ',') > 0
      AND (@TerminalID = '' OR CONVERT(varchar(30), T.TerminalID) = @TerminalID)
    IF @TerminalID = ''
        SELECT CONVERT(varchar(30), TerminalID) AS TerminalId, MAX(Exchange) AS Type, '' AS ClientCode, '' AS ClientName, '' AS BranchCode, '' AS BranchName,
               COUNT(DISTINCT ClientCode) AS NoOfClients, COUNT(DISTINCT BranchID) AS NoOfBranches,
               SUM(CASE WHEN Buysell = 1 THEN TradeValue ELSE 0 END) AS BuyValue, SUM(CASE WHEN Buysell = 2 THEN TradeValue ELSE 0 END) AS SellValue,
               SUM(TradeValue) AS TotalTurnOver, ABS(SUM(CASE WHEN Buysell = 1 THEN TradeValue ELSE -TradeValue END)) AS NetTurnOver, SUM(M2M) AS M2M
        FROM #T GROUP BY TerminalID ORDER BY TerminalID
    ELSE
        SELECT CONVERT(varchar(30), TerminalID) AS TerminalId, MAX(Exchange) AS Type, ClientCode, MAX(ClientName) AS ClientName, MAX(BranchID) AS BranchCode,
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
    SET @Segs = dbo.fn_CommSegs(@Segs)
    SELECT S.ClientCode, MAX(S.ClientName) AS ClientName, MAX(S.BranchID) AS BranchId, MAX(S.BranchName) AS BranchName,
           MAX(S.FamilyCode) AS Family, MAX(S.Category) AS SubFamily, SUM(S.BOD) AS Bod, SUM(S.BuyQty) AS BuyQty, SUM(S.SellQty) AS SellQty,
           SUM(S.BuyValue) AS BuyValue, SUM(S.SellValue) AS SellValue, SUM(S.TotalTurnOver) AS TotalTurnOver, SUM(S.NetTurnOver) AS NetTurnOver,
           SUM(S.M2M) AS ProfitLoss, SUM(S.M2M) AS M2M, SUM(S.Booked) AS Booked, SUM(S.SPANMgn) AS SpanMgn, SUM(S.ExposureMgn) AS ExposureMgn,
           SUM(S.TotalMgn) AS TotalMgn, SUM(S.ADDMGN) AS ADDMGN, SUM(S.SpecialMGN) AS SpecialMGN, SUM(S.TenderMGN) AS TenderMGN,
           SUM(S.LedBal) AS LedBal, SUM(S.ChequeRecd) AS ChequeRecd, SUM(S.LedBal + S.M2M) AS TDayBal,
           SUM(S.LedBal + S.M2M - S.TotalMgn) AS NetLedBal,
           CASE WHEN SUM(S.LedBal + S.M2M) < SUM(S.TotalMgn) THEN SUM(S.TotalMgn) - SUM(S.LedBal + S.M2M) ELSE 0 END AS MgnShortfall
    INTO #S
    FROM dbo.vwCommClientSumm S
    WHERE dbo.LoginSeesClient(@LoginID, S.BranchID) = 1 AND CHARINDEX(',' + CONVERT(varchar(5), S.Seg) + ',', ',' + @Segs + ',') > 0
    GROUP BY S.ClientCode
    SELECT S.*, S.LedBal AS BOMCX, S.LedBal AS BONCDEX, S.LedBal AS BOMXU, S.LedBal AS BOACE, S.LedBal AS BOICEX, S.LedBal AS BOSPOT,
           S.LedBal AS BOCurrency, S.LedBal AS NetLedger, S.TDayBal - S.TotalMgn AS BalanceMargin,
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
-- MCX positions with BOD: clsBusLogic.CommodityPositions GetCommodityClPosnBod, GetNewCommodityClPosnBod (mdlReq_MCXNCDEX.MCXClientPosnBOD/.NCDEXClientPosnBOD, mdlReq_AllCommodity, mdlReq_CSS, mdlReq_DGCX, mdlReq_UCX).
CREATE PROCEDURE dbo.Proc_MCXClientPosnBod
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommPosition '4', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_NCDEXClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_NCDEXClientPosnBod
GO
-- NCDEX positions with BOD: clsBusLogic.CommodityPositions GetCommodityClPosnBod (mdlReq_MCXNCDEX.NCDEXClientPosnBOD, .AllClientPosnAndTrades).
CREATE PROCEDURE dbo.Proc_NCDEXClientPosnBod
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommPosition '6', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_MCXCurrencyClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_MCXCurrencyClientPosnBod
GO
-- MCX currency (MXU) positions with BOD: clsBusLogic.CommodityPositions GetCommodityClPosnBod, clsBusLogic.DownloadFilesAndSegmentPositions getClientPositionMCXCUrr (mdlReq_MCXNCDEX.MCXClientPosnBOD, mdlReq_Currency.RCMAndM2MDetails).
CREATE PROCEDURE dbo.Proc_MCXCurrencyClientPosnBod
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommPosition '5', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_CSS_CUClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_CSS_CUClientPosnBod
GO
-- NSE-SX currency positions with BOD: clsBusLogic.CommodityPositions GetCommodityClPosnBod (mdlReq_CSS).
CREATE PROCEDURE dbo.Proc_CSS_CUClientPosnBod
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommPosition '3', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_CSS_MCXCurrencyClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_CSS_MCXCurrencyClientPosnBod
GO
-- MCX-SX currency positions with BOD: clsBusLogic.CommodityPositions GetCommodityClPosnBod (mdlReq_CSS).
CREATE PROCEDURE dbo.Proc_CSS_MCXCurrencyClientPosnBod
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommPosition '5', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_UCXClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_UCXClientPosnBod
GO
-- UCX positions with BOD: clsBusLogic.CommodityPositions GetCommodityClPosnBod (mdlReq_UCX).
CREATE PROCEDURE dbo.Proc_UCXClientPosnBod
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommPosition '12', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_MCXBRClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_MCXBRClientPosnBod
GO
-- MCX positions of a branch (or a client): clsBusLogic.CommodityPositions GetCommodityClPosnBod, segment MCXBR (mdlReq_MCXNCDEX.MCXClientPosnBOD).
CREATE PROCEDURE dbo.Proc_MCXBRClientPosnBod
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommPosition '4', @ClientCode, @LoginID, 'B'
GO
IF OBJECT_ID('dbo.Proc_IpstaClientPositionData') IS NOT NULL DROP PROCEDURE dbo.Proc_IpstaClientPositionData
GO
-- IPSTA positions: clsBusLogic.CommodityPositions GetCommodityClPosnBod, segment Ipsta (mdlReq_AllCommodity).
CREATE PROCEDURE dbo.Proc_IpstaClientPositionData
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommPosition '20', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_DGCXClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_DGCXClientPosnBod
GO
-- DGCX positions with BOD: clsBusLogic.CommodityPositions GetCommodityClPosnBod (mdlReq_DGCX). @Exch ('' all) keeps one underlying;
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
           P.SPANMgn + P.ExposureMgn AS TotalMgn, 1 AS Multiplier, 1 AS Price_Numerator, 1 AS Price_Denominator
    FROM dbo.vwCommPosition P
    WHERE dbo.LoginSeesClient(@LoginID, P.BranchID) = 1 AND P.Seg = 15 AND (@ClientCode = '' OR P.ClientCode = @ClientCode) AND (@Exch = '' OR P.ScripName = @Exch)
    ORDER BY CASE WHEN @GroupBy = 1 THEN P.ScripName ELSE P.ClientCode END, P.ClientCode, P.ScripName
END
GO
IF OBJECT_ID('dbo.Proc_ACEClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_ACEClientPosnBod
GO
-- ACE positions with BOD: clsBusLogic.OtherExchangesAndPhodo GetACEClientPositionwithBOD (mdlReq_ACE).
CREATE PROCEDURE dbo.Proc_ACEClientPosnBod
    @LoginID varchar(20) = '',
    @ClientCode varchar(30) = ''
AS
    EXEC dbo.Proc_CommPosition '9', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_ICEXClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_ICEXClientPosnBod
GO
-- ICEX positions with BOD: clsBusLogic.OtherExchangesAndPhodo GetICEXClientPositionwithBOD (mdlReq_ICEX).
CREATE PROCEDURE dbo.Proc_ICEXClientPosnBod
    @LoginID varchar(20) = '',
    @ClientCode varchar(30) = ''
AS
    EXEC dbo.Proc_CommPosition '7', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_SPOTClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_SPOTClientPosnBod
GO
-- NSEL spot positions with BOD: clsBusLogic.OtherExchangesAndPhodo GetSPOTClientPositionwithBOD (mdlReq_SPOT).
CREATE PROCEDURE dbo.Proc_SPOTClientPosnBod
    @LoginID varchar(20) = '',
    @ClientCode varchar(30) = ''
AS
    EXEC dbo.Proc_CommPosition '10', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_NCMBClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_NCMBClientPosnBod
GO
-- NCMB (NCME) positions with BOD: clsBusLogic.OtherExchangesAndPhodo GetNCMBClientPositionwithBOD (mdlReq_SPOT, mdlReq_NCMB).
CREATE PROCEDURE dbo.Proc_NCMBClientPosnBod
    @LoginID varchar(20) = '',
    @ClientCode varchar(30) = ''
AS
    EXEC dbo.Proc_CommPosition '11', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_CUClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_CUClientPosnBod
GO
-- NSE currency positions with BOD: clsBusLogic.CurrencyPositionsAndCollateral GetCurrencyClPosnBod, clsBusLogic.DownloadFilesAndSegmentPositions getClientPositionNSECUrr (mdlReq_Currency, .2, .8).
CREATE PROCEDURE dbo.Proc_CUClientPosnBod
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommPosition '3', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_BSESXClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_BSESXClientPosnBod
GO
-- BSE currency positions with BOD: clsBusLogic.CurrencyPositionsAndCollateral GetBSECurrencyClPosnBod (mdlReq_Currency.PosnBODAndTrades).
CREATE PROCEDURE dbo.Proc_BSESXClientPosnBod
    @LoginID varchar(20) = '',
    @ClientCode varchar(30) = ''
AS
    EXEC dbo.Proc_CommPosition '16', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_CUBSECurrClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_CUBSECurrClientPosnBod
GO
-- BSE currency positions of the M2M summary's details: clsBusLogic.DownloadFilesAndSegmentPositions getClientPositionBSECUrr (mdlReq_Currency.BranchSummaryAndTurnover).
CREATE PROCEDURE dbo.Proc_CUBSECurrClientPosnBod
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommPosition '16', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_FamilyMCXClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_FamilyMCXClientPosnBod
GO
-- MCX positions of a family (@ClientCode the family code): clsBusLogic.CommodityPositions GetFamCommodityClPosnBod (mdlReq_MCXNCDEX.AllClientPosnAndTrades).
CREATE PROCEDURE dbo.Proc_FamilyMCXClientPosnBod
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommPosition '4', @ClientCode, @LoginID, 'F'
GO
IF OBJECT_ID('dbo.Proc_FamilyNCDEXClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_FamilyNCDEXClientPosnBod
GO
-- NCDEX positions of a family: clsBusLogic.CommodityPositions GetFamCommodityClPosnBod (mdlReq_MCXNCDEX.AllClientPosnAndTrades).
CREATE PROCEDURE dbo.Proc_FamilyNCDEXClientPosnBod
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommPosition '6', @ClientCode, @LoginID, 'F'
GO
IF OBJECT_ID('dbo.Proc_FamilyMCXCurrencyClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_FamilyMCXCurrencyClientPosnBod
GO
-- MCX currency positions of a family: clsBusLogic.CommodityPositions GetFamCommodityClPosnBod (mdlReq_MCXNCDEX.AllClientPosnAndTrades).
CREATE PROCEDURE dbo.Proc_FamilyMCXCurrencyClientPosnBod
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommPosition '5', @ClientCode, @LoginID, 'F'
GO
IF OBJECT_ID('dbo.Proc_FamilyCUClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_FamilyCUClientPosnBod
GO
-- NSE currency positions of a family: clsBusLogic.CurrencyPositionsAndCollateral GetFamCurrencyClPosnBod (mdlReq_Currency.PosnBODAndTrades).
CREATE PROCEDURE dbo.Proc_FamilyCUClientPosnBod
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommPosition '3', @ClientCode, @LoginID, 'F'
GO
IF OBJECT_ID('dbo.Proc_MCXNCDEXClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_MCXNCDEXClientPosnBod
GO
-- MCX and NCDEX positions together: clsBusLogic.CommoditySummaries GetCombineClientPositionData (mdlReq_MCXNCDEX.ArbitrageAndBranchSummary, mdlReq_AllCommodity).
CREATE PROCEDURE dbo.Proc_MCXNCDEXClientPosnBod
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommPosition '4,6', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_NseBseClientPosnBod') IS NOT NULL DROP PROCEDURE dbo.Proc_NseBseClientPosnBod
GO
-- NSE and BSE commodity positions of the summary's details: clsBusLogic.CommoditySummaries GetNseBseCommSummaryDetails (mdlReq_MCXNCDEX.M2MReportsAndRCM).
CREATE PROCEDURE dbo.Proc_NseBseClientPosnBod
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommPosition '17,18', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_CurrCombinedClPosn') IS NOT NULL DROP PROCEDURE dbo.Proc_CurrCombinedClPosn
GO
-- NSE, MCX-SX and BSE currency positions together: clsBusLogic.BranchSummariesAndArbitrage GetCurrCombinedClPositionData (mdlReq_Currency.LatestSpanAndMarginReport, .RCMAndM2MDetails).
CREATE PROCEDURE dbo.Proc_CurrCombinedClPosn
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommPosition '3,5,16', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_MCXClientPosnBodoffline') IS NOT NULL DROP PROCEDURE dbo.Proc_MCXClientPosnBodoffline
GO
-- Offline MCX positions: clsBusLogic.CommodityPositions GetCommodityClPosnBodoffline (mdlReq_MCXNCDEX.AllClientPosnAndTrades).
CREATE PROCEDURE dbo.Proc_MCXClientPosnBodoffline
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_MCXClientPosnBod @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_NCDEXClientPosnBodoffline') IS NOT NULL DROP PROCEDURE dbo.Proc_NCDEXClientPosnBodoffline
GO
-- Offline NCDEX positions: clsBusLogic.CommodityPositions GetCommodityClPosnBodoffline (mdlReq_MCXNCDEX.AllClientPosnAndTrades).
CREATE PROCEDURE dbo.Proc_NCDEXClientPosnBodoffline
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_NCDEXClientPosnBod @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_MCXCurrencyClientPosnBodoffline') IS NOT NULL DROP PROCEDURE dbo.Proc_MCXCurrencyClientPosnBodoffline
GO
-- Offline MCX currency positions: clsBusLogic.CommodityPositions GetCommodityClPosnBodoffline (mdlReq_MCXNCDEX.AllClientPosnAndTrades).
CREATE PROCEDURE dbo.Proc_MCXCurrencyClientPosnBodoffline
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_MCXCurrencyClientPosnBod @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_CSS_CUClientPosnBodoffline') IS NOT NULL DROP PROCEDURE dbo.Proc_CSS_CUClientPosnBodoffline
GO
-- Offline NSE-SX currency positions: clsBusLogic.CommodityPositions GetCommodityClPosnBodoffline (mdlReq_MCXNCDEX.AllClientPosnAndTrades).
CREATE PROCEDURE dbo.Proc_CSS_CUClientPosnBodoffline
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CSS_CUClientPosnBod @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_CSS_MCXCurrencyClientPosnBodoffline') IS NOT NULL DROP PROCEDURE dbo.Proc_CSS_MCXCurrencyClientPosnBodoffline
GO
-- Offline MCX-SX currency positions: clsBusLogic.CommodityPositions GetCommodityClPosnBodoffline (mdlReq_MCXNCDEX.AllClientPosnAndTrades).
CREATE PROCEDURE dbo.Proc_CSS_MCXCurrencyClientPosnBodoffline
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CSS_MCXCurrencyClientPosnBod @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_DGCXClientPosnBodoffline') IS NOT NULL DROP PROCEDURE dbo.Proc_DGCXClientPosnBodoffline
GO
-- Offline DGCX positions: clsBusLogic.CommodityPositions GetCommodityClPosnBodoffline (mdlReq_MCXNCDEX.AllClientPosnAndTrades).
CREATE PROCEDURE dbo.Proc_DGCXClientPosnBodoffline
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommPosition '15', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_UCXClientPosnBodoffline') IS NOT NULL DROP PROCEDURE dbo.Proc_UCXClientPosnBodoffline
GO
-- Offline UCX positions: clsBusLogic.CommodityPositions GetCommodityClPosnBodoffline (mdlReq_MCXNCDEX.AllClientPosnAndTrades).
CREATE PROCEDURE dbo.Proc_UCXClientPosnBodoffline
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_UCXClientPosnBod @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_MCXBRClientPosnBodoffline') IS NOT NULL DROP PROCEDURE dbo.Proc_MCXBRClientPosnBodoffline
GO
-- Offline MCX branch positions: clsBusLogic.CommodityPositions GetCommodityClPosnBodoffline (mdlReq_MCXNCDEX.AllClientPosnAndTrades).
CREATE PROCEDURE dbo.Proc_MCXBRClientPosnBodoffline
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_MCXBRClientPosnBod @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_MCXClWiseTrades') IS NOT NULL DROP PROCEDURE dbo.Proc_MCXClWiseTrades
GO
-- MCX trades: clsBusLogic.CommodityPositions GetCommodityTrades (mdlReq_MCXNCDEX.AllClientPosnAndTrades, .MCXTradesAndTerminals, .IpstaDGCXAndReports).
CREATE PROCEDURE dbo.Proc_MCXClWiseTrades
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTrades '4', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_NCDEXClWiseTrades') IS NOT NULL DROP PROCEDURE dbo.Proc_NCDEXClWiseTrades
GO
-- NCDEX trades: clsBusLogic.CommodityPositions GetCommodityTrades (mdlReq_MCXNCDEX.AllClientPosnAndTrades, .MCXTradesAndTerminals).
CREATE PROCEDURE dbo.Proc_NCDEXClWiseTrades
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTrades '6', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_MCXCurrencyTrades') IS NOT NULL DROP PROCEDURE dbo.Proc_MCXCurrencyTrades
GO
-- MCX currency trades: clsBusLogic.CommodityPositions GetCommodityTrades (mdlReq_MCXNCDEX.AllClientPosnAndTrades, .MCXTradesAndTerminals).
CREATE PROCEDURE dbo.Proc_MCXCurrencyTrades
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTrades '5', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_ICEXClWiseTrades') IS NOT NULL DROP PROCEDURE dbo.Proc_ICEXClWiseTrades
GO
-- ICEX trades: clsBusLogic.CommodityPositions GetCommodityTrades (mdlReq_ICEX).
CREATE PROCEDURE dbo.Proc_ICEXClWiseTrades
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTrades '7', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_SPOTClWiseTrades') IS NOT NULL DROP PROCEDURE dbo.Proc_SPOTClWiseTrades
GO
-- NSEL spot trades: clsBusLogic.CommodityPositions GetCommodityTrades (mdlReq_SPOT).
CREATE PROCEDURE dbo.Proc_SPOTClWiseTrades
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTrades '10', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_ACEClWiseTrades') IS NOT NULL DROP PROCEDURE dbo.Proc_ACEClWiseTrades
GO
-- ACE trades: clsBusLogic.CommodityPositions GetCommodityTrades (mdlReq_ACE).
CREATE PROCEDURE dbo.Proc_ACEClWiseTrades
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTrades '9', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_IpstaClWiseTrades') IS NOT NULL DROP PROCEDURE dbo.Proc_IpstaClWiseTrades
GO
-- IPSTA trades: clsBusLogic.CommodityPositions GetCommodityTrades (mdlReq_MCXNCDEX.IpstaDGCXAndReports).
CREATE PROCEDURE dbo.Proc_IpstaClWiseTrades
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTrades '20', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_UCXClWiseTrades') IS NOT NULL DROP PROCEDURE dbo.Proc_UCXClWiseTrades
GO
-- UCX trades: clsBusLogic.CommodityPositions GetUCXClwiseTrades (mdlReq_UCX).
CREATE PROCEDURE dbo.Proc_UCXClWiseTrades
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTrades '12', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_CUClWiseCurrTrades') IS NOT NULL DROP PROCEDURE dbo.Proc_CUClWiseCurrTrades
GO
-- NSE currency trades: clsBusLogic.CurrencyPositionsAndCollateral GetCurrencyTrades (mdlReq_Currency.PosnBODAndTrades, .AllTradesAndTerminals).
CREATE PROCEDURE dbo.Proc_CUClWiseCurrTrades
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTrades '3', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_BSESXClWiseTrades') IS NOT NULL DROP PROCEDURE dbo.Proc_BSESXClWiseTrades
GO
-- BSE currency trades: clsBusLogic.CurrencyPositionsAndCollateral GetBSECurrencyTrades (mdlReq_Currency.PosnBODAndTrades, .AllTradesAndTerminals).
CREATE PROCEDURE dbo.Proc_BSESXClWiseTrades
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTrades '16', @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_MCXTerminalWiseSummary') IS NOT NULL DROP PROCEDURE dbo.Proc_MCXTerminalWiseSummary
GO
-- MCX terminal summary (@TerminalID '') and one terminal's clients: clsBusLogic.CommodityPositions GetCommodityTerminalSummary (mdlReq_MCXNCDEX.MCXTradesAndTerminals).
CREATE PROCEDURE dbo.Proc_MCXTerminalWiseSummary
    @TerminalID varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTerminal '4', @TerminalID, @LoginID
GO
IF OBJECT_ID('dbo.PROC_NCDEXTerminalWiseSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_NCDEXTerminalWiseSummary
GO
-- NCDEX terminal summary: clsBusLogic.CommodityPositions GetCommodityTerminalSummary (mdlReq_MCXNCDEX.MCXTradesAndTerminals).
CREATE PROCEDURE dbo.PROC_NCDEXTerminalWiseSummary
    @TerminalID varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTerminal '6', @TerminalID, @LoginID
GO
IF OBJECT_ID('dbo.PROC_MCXCurrencyTerminalSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_MCXCurrencyTerminalSummary
GO
-- MCX currency terminal summary: clsBusLogic.CommodityPositions GetCommodityTerminalSummary (mdlReq_MCXNCDEX.MCXTradesAndTerminals).
CREATE PROCEDURE dbo.PROC_MCXCurrencyTerminalSummary
    @TerminalID varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTerminal '5', @TerminalID, @LoginID
GO
IF OBJECT_ID('dbo.PROC_ICEXTerminalWiseSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_ICEXTerminalWiseSummary
GO
-- ICEX terminal summary: clsBusLogic.CommodityPositions GetCommodityTerminalSummary (mdlReq_ICEX).
CREATE PROCEDURE dbo.PROC_ICEXTerminalWiseSummary
    @TerminalID varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTerminal '7', @TerminalID, @LoginID
GO
IF OBJECT_ID('dbo.PROC_SPOTTerminalWiseSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_SPOTTerminalWiseSummary
GO
-- NSEL spot terminal summary: clsBusLogic.CommodityPositions GetCommodityTerminalSummary (mdlReq_SPOT).
CREATE PROCEDURE dbo.PROC_SPOTTerminalWiseSummary
    @TerminalID varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTerminal '10', @TerminalID, @LoginID
GO
IF OBJECT_ID('dbo.PROC_ACETerminalWiseSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_ACETerminalWiseSummary
GO
-- ACE terminal summary: clsBusLogic.CommodityPositions GetCommodityTerminalSummary (mdlReq_ACE).
CREATE PROCEDURE dbo.PROC_ACETerminalWiseSummary
    @TerminalID varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTerminal '9', @TerminalID, @LoginID
GO
IF OBJECT_ID('dbo.PROC_UCXTerminalWiseSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_UCXTerminalWiseSummary
GO
-- UCX terminal summary: clsBusLogic.CommodityPositions GetCommodityTerminalSummary (mdlReq_UCX).
CREATE PROCEDURE dbo.PROC_UCXTerminalWiseSummary
    @TerminalID varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTerminal '12', @TerminalID, @LoginID
GO
IF OBJECT_ID('dbo.Proc_CUTerminalWiseSummary') IS NOT NULL DROP PROCEDURE dbo.Proc_CUTerminalWiseSummary
GO
-- NSE currency terminal summary: clsBusLogic.CurrencySummaryAndArbitrage GetCurrencyTerminalSummary (mdlReq_Currency.AllTradesAndTerminals).
CREATE PROCEDURE dbo.Proc_CUTerminalWiseSummary
    @TerminalID varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTerminal '3', @TerminalID, @LoginID
GO
IF OBJECT_ID('dbo.Proc_BSESXTerminalSummary') IS NOT NULL DROP PROCEDURE dbo.Proc_BSESXTerminalSummary
GO
-- BSE currency terminal summary: clsBusLogic.CurrencySummaryAndArbitrage GetBSESXTerminalSummary (mdlReq_Currency.AllTradesAndTerminals).
CREATE PROCEDURE dbo.Proc_BSESXTerminalSummary
    @TerminalID varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTerminal '16', @TerminalID, @LoginID
GO
IF OBJECT_ID('dbo.Proc_MCXSummary') IS NOT NULL DROP PROCEDURE dbo.Proc_MCXSummary
GO
-- MCX client summary: clsBusLogic.CommodityMarginsAndSpan GetCommoditySummary (mdlReq_MCXNCDEX.SummaryAndMCXSpan).
CREATE PROCEDURE dbo.Proc_MCXSummary
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommSummary '4', @LoginID
GO
IF OBJECT_ID('dbo.Proc_NCDEXSummary') IS NOT NULL DROP PROCEDURE dbo.Proc_NCDEXSummary
GO
-- NCDEX client summary: clsBusLogic.CommodityMarginsAndSpan GetCommoditySummary (mdlReq_MCXNCDEX.SummaryAndMCXSpan).
CREATE PROCEDURE dbo.Proc_NCDEXSummary
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommSummary '6', @LoginID
GO
IF OBJECT_ID('dbo.Proc_MCXCurrencySummary') IS NOT NULL DROP PROCEDURE dbo.Proc_MCXCurrencySummary
GO
-- MCX currency client summary: clsBusLogic.CommodityMarginsAndSpan GetCommoditySummary (mdlReq_MCXNCDEX.SummaryAndMCXSpan).
CREATE PROCEDURE dbo.Proc_MCXCurrencySummary
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommSummary '5', @LoginID
GO
IF OBJECT_ID('dbo.Proc_ICEXSummary') IS NOT NULL DROP PROCEDURE dbo.Proc_ICEXSummary
GO
-- ICEX client summary: clsBusLogic.CommodityMarginsAndSpan GetCommoditySummary (mdlReq_ICEX).
CREATE PROCEDURE dbo.Proc_ICEXSummary
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommSummary '7', @LoginID
GO
IF OBJECT_ID('dbo.PROC_SPOTSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_SPOTSummary
GO
-- NSEL spot client summary: clsBusLogic.CommodityMarginsAndSpan GetCommoditySummary (mdlReq_SPOT).
CREATE PROCEDURE dbo.PROC_SPOTSummary
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommSummary '10', @LoginID
GO
IF OBJECT_ID('dbo.Proc_ACESummary') IS NOT NULL DROP PROCEDURE dbo.Proc_ACESummary
GO
-- ACE client summary: clsBusLogic.CommodityMarginsAndSpan GetCommoditySummary (mdlReq_ACE).
CREATE PROCEDURE dbo.Proc_ACESummary
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommSummary '9', @LoginID
GO
IF OBJECT_ID('dbo.Proc_UCXSummary') IS NOT NULL DROP PROCEDURE dbo.Proc_UCXSummary
GO
-- UCX client summary: clsBusLogic.CommodityMarginsAndSpan GetCommoditySummary (mdlReq_UCX).
CREATE PROCEDURE dbo.Proc_UCXSummary
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommSummary '12', @LoginID
GO
IF OBJECT_ID('dbo.Proc_IpstaSummary') IS NOT NULL DROP PROCEDURE dbo.Proc_IpstaSummary
GO
-- IPSTA client summary: clsBusLogic.CommodityMarginsAndSpan GetCommoditySummary (mdlReq_AllCommodity).
CREATE PROCEDURE dbo.Proc_IpstaSummary
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommSummary '20', @LoginID
GO
IF OBJECT_ID('dbo.Proc_DGCXSummary') IS NOT NULL DROP PROCEDURE dbo.Proc_DGCXSummary
GO
-- DGCX client summary: clsBusLogic.CommodityMarginsAndSpan GetDGCXCommoditySummary (mdlReq_MCXNCDEX.SummaryAndMCXSpan); @GroupBy is the request's grouping, one row per client.
CREATE PROCEDURE dbo.Proc_DGCXSummary
    @LoginID varchar(20) = '',
    @GroupBy int = 0
AS
    -- @GroupBy: the summary is one row per client; it holds no underlying to group by (Proc_DGCXClientPosnBod's 1).
    EXEC dbo.Proc_CommSummary '15', @LoginID
GO
IF OBJECT_ID('dbo.Proc_CUNSECurrSummary') IS NOT NULL DROP PROCEDURE dbo.Proc_CUNSECurrSummary
GO
-- NSE currency client summary: clsBusLogic.CurrencySummaryAndArbitrage GetCurrencySummary (mdlReq_Currency.SummaryAndM2MSummary).
CREATE PROCEDURE dbo.Proc_CUNSECurrSummary
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommSummary '3', @LoginID
GO
IF OBJECT_ID('dbo.PROC_MCXLatestSPAN') IS NOT NULL DROP PROCEDURE dbo.PROC_MCXLatestSPAN
GO
-- MCX latest SPAN: clsBusLogic.CommodityMarginsAndSpan GetMCXLATESTSPAN (mdlReq_MCXNCDEX.SummaryAndMCXSpan).
CREATE PROCEDURE dbo.PROC_MCXLatestSPAN
    @ExpiryDt bigint = 0,
    @Option int = 0
AS
    EXEC dbo.Proc_CommLatestSpan 4, @ExpiryDt, @Option
GO
IF OBJECT_ID('dbo.PROC_NCDEXLatestSPAN') IS NOT NULL DROP PROCEDURE dbo.PROC_NCDEXLatestSPAN
GO
-- NCDEX latest SPAN: clsBusLogic.CommodityMarginsAndSpan GetNCDEXLATESTSPAN (mdlReq_MCXNCDEX.NCDEXSpanAndShortfall); @seg the request's segment (ExchSegment),
-- 0 NCDEX (6).
CREATE PROCEDURE dbo.PROC_NCDEXLatestSPAN
    @ExpiryDt bigint = 0,
    @Option int = 0,
    @seg int = 0
AS
BEGIN
    IF @seg = 0 SET @seg = 6
    EXEC dbo.Proc_CommLatestSpan @seg, @ExpiryDt, @Option
END
GO
IF OBJECT_ID('dbo.PROC_UCXLatestSPAN') IS NOT NULL DROP PROCEDURE dbo.PROC_UCXLatestSPAN
GO
-- UCX latest SPAN: clsBusLogic.CommodityMarginsAndSpan GetUCXLATESTSPAN (mdlReq_UCX).
CREATE PROCEDURE dbo.PROC_UCXLatestSPAN
    @ExpiryDt bigint = 0,
    @Option int = 0
AS
    EXEC dbo.Proc_CommLatestSpan 12, @ExpiryDt, @Option
GO
IF OBJECT_ID('dbo.PROC_ICEXLatestSPAN') IS NOT NULL DROP PROCEDURE dbo.PROC_ICEXLatestSPAN
GO
-- ICEX latest SPAN: clsBusLogic.OtherExchangesAndPhodo GetICEXLATESTSPAN (mdlReq_ICEX).
CREATE PROCEDURE dbo.PROC_ICEXLatestSPAN
    @ExpiryDt bigint = 0,
    @Option int = 0
AS
    EXEC dbo.Proc_CommLatestSpan 7, @ExpiryDt, @Option
GO
IF OBJECT_ID('dbo.PROC_ACELatestSPAN') IS NOT NULL DROP PROCEDURE dbo.PROC_ACELatestSPAN
GO
-- ACE latest SPAN: clsBusLogic.OtherExchangesAndPhodo GetACELATESTSPAN (mdlReq_ACE).
CREATE PROCEDURE dbo.PROC_ACELatestSPAN
    @ExpiryDt bigint = 0,
    @Option int = 0
AS
    EXEC dbo.Proc_CommLatestSpan 9, @ExpiryDt, @Option
GO
IF OBJECT_ID('dbo.PROC_SPOTLatestSPAN') IS NOT NULL DROP PROCEDURE dbo.PROC_SPOTLatestSPAN
GO
-- NSEL spot latest SPAN: clsBusLogic.OtherExchangesAndPhodo GetSPOTLATESTSPAN (mdlReq_SPOT).
CREATE PROCEDURE dbo.PROC_SPOTLatestSPAN
    @ExpiryDt bigint = 0,
    @Option int = 0
AS
    EXEC dbo.Proc_CommLatestSpan 10, @ExpiryDt, @Option
GO
IF OBJECT_ID('dbo.PROC_NSECurrencyLatestSpan') IS NOT NULL DROP PROCEDURE dbo.PROC_NSECurrencyLatestSpan
GO
-- NSE currency latest SPAN: clsBusLogic.CommodityMarginsAndSpan GetNSECurrencyLatestSpan (mdlReq_Currency.PosnLimitAndLatestSpan).
CREATE PROCEDURE dbo.PROC_NSECurrencyLatestSpan
    @ExpiryDt bigint = 0,
    @Option int = 0
AS
    EXEC dbo.Proc_CommLatestSpan 3, @ExpiryDt, @Option
GO
IF OBJECT_ID('dbo.PROC_BSECurrencyLatestSpan') IS NOT NULL DROP PROCEDURE dbo.PROC_BSECurrencyLatestSpan
GO
-- BSE currency latest SPAN: clsBusLogic.CommodityMarginsAndSpan GetBSECurrencyLatestSpan (mdlReq_Currency.LatestSpanAndMarginReport).
CREATE PROCEDURE dbo.PROC_BSECurrencyLatestSpan
    @ExpiryDt bigint = 0,
    @Option int = 0
AS
    EXEC dbo.Proc_CommLatestSpan 16, @ExpiryDt, @Option
GO
IF OBJECT_ID('dbo.Proc_MCXCurrencyLatestSpan') IS NOT NULL DROP PROCEDURE dbo.Proc_MCXCurrencyLatestSpan
GO
-- MCX currency latest SPAN: clsBusLogic.MarginCalcAndShortfall GetMCXCURRENCYLATESTSPAN (mdlReq_Currency.LatestSpanAndMarginReport).
CREATE PROCEDURE dbo.Proc_MCXCurrencyLatestSpan
    @ExpiryDt bigint = 0,
    @Option int = 0
AS
    EXEC dbo.Proc_CommLatestSpan 5, @ExpiryDt, @Option
GO
IF OBJECT_ID('dbo.PROC_LatestSPANMCXSX') IS NOT NULL DROP PROCEDURE dbo.PROC_LatestSPANMCXSX
GO
-- MCX-SX F&O latest SPAN: clsBusLogic.OptionGreeksAndSpan GetMCXSXLatestSPAN (mdlReq_MCXSX).
CREATE PROCEDURE dbo.PROC_LatestSPANMCXSX
    @Expirydt int = 0,
    @Option int = 0
AS
    EXEC dbo.Proc_CommLatestSpan 14, @Expirydt, @Option
GO
IF OBJECT_ID('dbo.PROC_CurrencyLatestSPAN') IS NOT NULL DROP PROCEDURE dbo.PROC_CurrencyLatestSPAN
GO
-- Currency latest SPAN of the segment asked for (3 NSE, 5 MCX-SX, 16 BSE; others NSE): clsBusLogic.CommodityMarginsAndSpan GetCURRENCYLATESTSPAN (mdlReq_Currency.PosnLimitAndLatestSpan).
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

IF OBJECT_ID('dbo.Proc_CommClientRisk') IS NOT NULL DROP PROCEDURE dbo.Proc_CommClientRisk
GO
-- Each client's risk over the segments @Segs the login sees, under every name the margin, M2M and risk reports read: ledger
-- (LedBal, per exchange MCXDrCr, NCDEXDrCr, ...), M2M, SPAN and exposure margin at the start of the day (Init*, the BOD
-- positions) and now (Todays*), option premiums, the balance after M2M (TDayBal), what is left after the margin and the
-- shortfall, in amounts and percent. @ClientCode '' for every client; @Filter 1 keeps the clients short of margin, 2 those
-- with an M2M loss. Shared by the report procedures below.
CREATE PROCEDURE dbo.Proc_CommClientRisk
    @Segs varchar(60),
    @LoginID varchar(20) = '',
    @ClientCode varchar(30) = '',
    @Filter int = 0
AS
BEGIN
    SET NOCOUNT ON
    SET @Segs = dbo.fn_CommSegs(@Segs)
    SELECT S.ClientCode, MAX(S.ClientName) AS ClientName, MAX(S.BranchID) AS BranchID, MAX(S.BranchName) AS BranchName, MAX(S.FamilyCode) AS FamilyCode,
           MAX(S.Category) AS Category, MAX(S.DealerCode) AS DealerCode, SUM(S.BuyValue) AS BuyValue, SUM(S.SellValue) AS SellValue,
           SUM(S.TotalTurnOver) AS TotalTurnOver, SUM(S.NetTurnOver) AS NetTurnOver, SUM(S.M2M) AS M2M, SUM(S.Booked) AS Booked,
           SUM(S.SPANMgn) AS SPANMgn, SUM(S.ExposureMgn) AS ExposureMgn, SUM(S.TotalMgn) AS TotalMgn, SUM(S.ADDMGN) AS ADDMGN,
           SUM(S.SpecialMGN) AS SpecialMGN, SUM(S.TenderMGN) AS TenderMGN, SUM(S.InitSPANMgn) AS InitSPANMgn,
           SUM(S.InitExpMgn) AS InitExpMgn, SUM(S.OptBuyPrem) AS OptBuyPrem, SUM(S.OptSellPrem) AS OptSellPrem, SUM(S.OptLiqValue) AS OptLiqValue,
           SUM(S.OptMTM) AS OptMTM, SUM(S.FutMTM) AS FutMTM, SUM(S.LedBal) AS LedBal, SUM(S.ChequeRecd) AS ChequeRecd,
           SUM(CASE WHEN S.Seg = 4 THEN S.M2M ELSE 0 END) AS MCXMTM, SUM(CASE WHEN S.Seg = 6 THEN S.M2M ELSE 0 END) AS NCDEXMTM,
           SUM(CASE WHEN S.Seg = 9 THEN S.M2M ELSE 0 END) AS ACEMTM, SUM(CASE WHEN S.Seg = 4 THEN S.TotalMgn ELSE 0 END) AS MCXMGN,
           SUM(CASE WHEN S.Seg = 6 THEN S.TotalMgn ELSE 0 END) AS NCDEXMGN, SUM(CASE WHEN S.Seg = 9 THEN S.TotalMgn ELSE 0 END) AS ACEMargin,
           SUM(CASE WHEN S.Seg = 4 THEN S.SPANMgn ELSE 0 END) AS MCXSPANMgn, SUM(CASE WHEN S.Seg = 6 THEN S.SPANMgn ELSE 0 END) AS NCDEXSPANMgn,
           SUM(CASE WHEN S.Seg = 4 THEN S.ExposureMgn ELSE 0 END) AS MCXExpMgn, SUM(CASE WHEN S.Seg = 6 THEN S.ExposureMgn ELSE 0 END) AS NCDEXExpMgn,
           SUM(CASE WHEN S.Seg = 4 THEN S.LedBal ELSE 0 END) AS MCXDrCr, SUM(CASE WHEN S.Seg = 6 THEN S.LedBal ELSE 0 END) AS NCDEXDrCr,
           SUM(CASE WHEN S.Seg = 9 THEN S.LedBal ELSE 0 END) AS ACEDrCr
    INTO #R
    FROM dbo.vwCommClientSumm S
    WHERE dbo.LoginSeesClient(@LoginID, S.BranchID) = 1 AND CHARINDEX(',' + CONVERT(varchar(5), S.Seg) + ',', ',' + @Segs + ',') > 0 AND (@ClientCode = '' OR S.ClientCode = @ClientCode)
    GROUP BY S.ClientCode
    SELECT R.*, R.LedBal + R.M2M AS TDayBal, R.LedBal + R.M2M - R.TotalMgn AS NetAvailable,
           CASE WHEN R.LedBal + R.M2M < R.TotalMgn THEN R.TotalMgn - R.LedBal - R.M2M ELSE 0 END AS MgnShortfall,
           CASE WHEN R.LedBal <= 0 THEN 0 ELSE R.TotalMgn * 100 / R.LedBal END AS MarginPerc,
           CASE WHEN R.LedBal <= 0 OR R.M2M >= 0 THEN 0 ELSE -R.M2M * 100 / R.LedBal END AS M2MPerc,
           R.InitSPANMgn + R.InitExpMgn AS InitTotMgn, R.SellValue - R.BuyValue AS DayObligation, R.LedBal + R.SellValue - R.BuyValue AS NetObligation
    INTO #X
    FROM #R R
    SELECT X.*, X.ClientCode AS CustCode, X.BranchID AS BranchCode, X.BranchID AS ZoneCode, X.FamilyCode AS Family, X.Category AS SubFamily,
           X.M2M AS ProfitLoss, X.M2M AS MTM, X.M2M AS TotalMTM, X.M2M AS TotalM2m, X.M2M AS CommodityMTM, X.M2M AS CurrencyMTM, X.M2M AS FNOMTM,
           X.OptMTM AS OptM2M, X.OptMTM AS OptMTMAHC, X.OptMTM AS OptMTMBHC, X.Booked AS BKDPL, X.SPANMgn AS TodaysSPANMgn,
           X.SPANMgn AS SPANReq, X.SPANMgn AS TotalSpanMgn, X.SPANMgn AS TotalSPAN, X.MCXSPANMgn AS SPANMGNMCX, X.ExposureMgn AS ExpMgn,
           X.ExposureMgn AS TodaysExpMgn, X.ExposureMgn AS ExposureReq, X.TotalMgn AS TodaysTotMgn, X.TotalMgn AS TotalMgnReq, X.TotalMgn AS TotalMargin,
           X.TotalMgn AS MgnBlocked, X.InitSPANMgn + X.InitExpMgn AS InitTotalMgn, X.SPANMgn - X.InitSPANMgn AS IncDecSPANMgn,
           X.ExposureMgn - X.InitExpMgn AS IncDecExpMargin, X.TotalMgn - X.InitTotMgn AS IncDecTotMargin, X.TotalMgn - X.InitTotMgn AS IncDecMgn,
           X.MCXMGN AS MCXMargin, X.MCXMGN AS MCXTotMgn, X.NCDEXMGN AS NCDEXMargin, X.NCDEXMGN AS NCDEXTotMgn, X.MCXExpMgn AS EXPMGNMCX,
           X.NCDEXExpMgn AS EXPMGNNCDEX, X.NCDEXSPANMgn AS SPANMGNNCDEX, X.MCXExpMgn AS MCXAddnlMgn, X.NCDEXExpMgn AS NCDEXAddnlMgn,
           X.MCXDrCr AS MCXCL, X.NCDEXDrCr AS NCDEXCL, X.MCXDrCr + X.MCXMTM AS MCXTDAY, X.NCDEXDrCr + X.NCDEXMTM AS NCDEXTDAY,
           CASE WHEN X.MCXDrCr + X.MCXMTM < X.MCXMGN THEN X.MCXMGN - X.MCXDrCr - X.MCXMTM ELSE 0 END AS MGNSHORTFALLMCX,
           CASE WHEN X.NCDEXDrCr + X.NCDEXMTM < X.NCDEXMGN THEN X.NCDEXMGN - X.NCDEXDrCr - X.NCDEXMTM ELSE 0 END AS MGNSHORTFALLNCDEX,
           X.LedBal AS LedgerBal, X.MCXDrCr AS BOMCX, X.NCDEXDrCr AS BONCDEX, X.LedBal AS CULedBal, X.LedBal AS LedBalFNO, X.LedBal AS BODOpeningBal, X.LedBal AS OverallDrCr,
           X.LedBal AS NetFundBOD, X.LedBal AS Deposit, X.LedBal AS NetDeposit, X.LedBal AS HoldingVal, X.LedBal AS HoldingValAHC,
           X.TDayBal AS UpdatedLedBal, X.TDayBal AS LedgerAfterMTM, X.TDayBal AS FinalDrCr, X.TDayBal AS FinalDrCrColl, X.TDayBal AS NetFund,
           X.TDayBal AS ComNetFund, X.TDayBal AS CurNetFund, X.TDayBal AS EqNetFund, X.TDayBal AS EqNetFundMgn, X.TDayBal AS FundSTRF,
           X.LedBal - X.SPANMgn AS LedgerWOSPNMGN, X.NetAvailable AS netAvlb, X.NetAvailable AS NetCoverAHC, X.NetAvailable AS NetCoverBHC,
           X.NetAvailable AS BalanceMargin, X.NetAvailable AS SafetyCover, X.NetAvailable AS NetLedBal, X.MgnShortfall AS SHORTAGE,
           X.MgnShortfall AS Shortfall, X.MgnShortfall AS ShortMargin, X.MgnShortfall AS SPANShortFall, X.MgnShortfall AS SHORTAGEEXCLUDINGCOLLATERAL,
           CASE WHEN X.M2M < 0 THEN -X.M2M ELSE 0 END AS NetLossAHC, CASE WHEN X.M2M < 0 THEN -X.M2M ELSE 0 END AS NetLossBHC,
           X.MarginPerc AS MgnPerc, X.MarginPerc AS RiskPerc, X.MarginPerc AS CoverPerc, X.MarginPerc AS MarginPercWOPending,
           X.M2MPerc AS MTMPerc, X.M2MPerc AS PendingM2MPerc, CASE WHEN X.LedBal <= 0 THEN 0 ELSE X.NetAvailable * 100 / X.LedBal END AS AvailableBalPerc,
           CASE WHEN X.TotalMgn <= 0 THEN 0 ELSE X.LedBal / X.TotalMgn END AS ExpNoOfTimes, CASE WHEN X.TotalMgn <= 0 THEN 0 ELSE X.LedBal / X.TotalMgn END AS NoofTimes,
           X.LedBal - X.TotalMgn AS ExpAllowed, X.OptSellPrem - X.OptBuyPrem AS OptBSPrem, X.OptBuyPrem AS OptionBuyPremium,
           X.OptSellPrem AS OptionSellPremium, X.OptLiqValue AS OptLiqVal, X.OptLiqValue AS OptionLiqVal, X.ChequeRecd AS ChequeReceived,
           X.ChequeRecd AS ChequesRecd, X.ChequeRecd AS ChequeAmount, X.SPANMgn AS SPANRecd, X.M2M AS M2MIntraday,
           0 AS Collateral, 0 AS CollateralAHC, 0 AS CollAHC, 0 AS CollateralValue, 0 AS CollateralValueAHC, 0 AS COLLATERALMCX,
           0 AS COLLATERALNCDEX, 0 AS TOTALCOLLATERAL, 0 AS NSELStock, 0 AS UncLear, 0 AS Unclearchq, 0 AS UnclearCheques,
           0 AS NetPending, X.TenderMGN AS TendMgn, X.ExposureMgn AS ELMMgn, 0 AS OptBrokerage, 0 AS Expense,
           0 AS CTTChrgs, 0 AS TransactionChrgs, CONVERT(bigint, DATEDIFF(second, '1980-01-01', GETDATE())) AS Datadt,
           CASE WHEN X.MgnShortfall > 0 THEN 'Margin Shortfall' WHEN X.M2M < 0 THEN 'M2M Loss' ELSE '' END AS Remarks
    FROM #X X
    WHERE @Filter = 0 OR (@Filter = 1 AND X.MgnShortfall > 0) OR (@Filter = 2 AND X.M2M < 0)
    ORDER BY X.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_CommScripQty') IS NOT NULL DROP PROCEDURE dbo.Proc_CommScripQty
GO
-- The positions of the segments @Segs the login sees summed per contract (@ScripName '' for every underlying): BOD, buys,
-- sells, averages, net quantity, turnover, intraday (squared) quantity and M2M at the last rate. Shared by the scrip-wise
-- quantity and turnover procedures below. @WithZero 0 leaves out the contracts with no trade today.
CREATE PROCEDURE dbo.Proc_CommScripQty
    @Segs varchar(60),
    @ScripName varchar(50) = '',
    @LoginID varchar(20) = '',
    @WithZero int = 1
AS
BEGIN
    SET NOCOUNT ON
    SET @Segs = dbo.fn_CommSegs(@Segs)
    SELECT P.Seg, MAX(P.Exchange) AS Exchange, P.ScripCode, MAX(P.ScripCode) AS ScripCodeBSE, MAX(P.ScripCodeNSE) AS ScripCodeNSE,
           MAX(P.ScripName) AS ScripName, MAX(P.SymbolSeries) AS SymbolSeries, MAX(P.Inst) AS Inst, MAX(P.OptionType) AS OptType, P.StrikePrice,
           P.Expiry, SUM(P.BOD) AS BOD, CASE WHEN SUM(P.BOD) = 0 THEN 0 ELSE SUM(P.BODValue) / SUM(P.BOD) END AS Rate, SUM(P.BuyQty) AS BuyQty,
           CASE WHEN SUM(P.BuyQty) = 0 THEN 0 ELSE SUM(P.BuyValue) / SUM(P.BuyQty) END AS BuyAvgRate, SUM(P.SellQty) AS SellQty,
           CASE WHEN SUM(P.SellQty) = 0 THEN 0 ELSE SUM(P.SellValue) / SUM(P.SellQty) END AS SellAvgRate, SUM(P.NetQty) AS NetQty,
           MAX(P.LastRate) AS LastRate, SUM(P.M2M) AS M2M, SUM(P.Booked) AS Booked, SUM(P.BuyValue) AS BuyTurnOver, SUM(P.SellValue) AS SellTurnOver,
           SUM(P.BuyValue + P.SellValue) AS TotalTurnOver, SUM(P.BuyValue - P.SellValue) AS NetTurnOver,
           SUM(CASE WHEN P.BuyQty < P.SellQty THEN P.BuyQty ELSE P.SellQty END) AS IntraDayQty, COUNT(*) AS NoOfClients
    FROM dbo.vwCommPosition P
    WHERE dbo.LoginSeesClient(@LoginID, P.BranchID) = 1 AND CHARINDEX(',' + CONVERT(varchar(5), P.Seg) + ',', ',' + @Segs + ',') > 0 AND (@ScripName = '' OR P.ScripName = @ScripName OR P.ScripCode = @ScripName)
    GROUP BY P.Seg, P.ScripCode, P.Expiry, P.StrikePrice
    HAVING @WithZero <> 0 OR SUM(P.BuyQty + P.SellQty) <> 0
    ORDER BY MAX(P.ScripName), P.Expiry
END
GO
IF OBJECT_ID('dbo.Proc_CommScripClients') IS NOT NULL DROP PROCEDURE dbo.Proc_CommScripClients
GO
-- The clients' positions in one underlying or contract (@ScripName: symbol, symbol and series, or scrip code; '' all) of the
-- segments @Segs the login sees, of one expiry (@Expiry a D2N time, 0 all). Shared by the scrip details procedures.
CREATE PROCEDURE dbo.Proc_CommScripClients
    @Segs varchar(60),
    @ScripName varchar(60) = '',
    @LoginID varchar(20) = '',
    @Expiry bigint = 0
AS
BEGIN
    SET NOCOUNT ON
    SET @Segs = dbo.fn_CommSegs(@Segs)
    SELECT P.*, P.BuyAvgRate AS BuyPrice, P.SellAvgRate AS SellPrice, P.Booked AS BkdM2M, P.ExposureMgn AS ExpMgn, P.SPANMgn + P.ExposureMgn AS TotalMgn,
           P.BranchID AS BranchCode, P.Category AS AZCat
    FROM dbo.vwCommPosition P
    WHERE dbo.LoginSeesClient(@LoginID, P.BranchID) = 1 AND CHARINDEX(',' + CONVERT(varchar(5), P.Seg) + ',', ',' + @Segs + ',') > 0
      AND (@ScripName = '' OR P.ScripName = @ScripName OR P.SymbolSeries = @ScripName OR P.ScripCode = @ScripName)
      AND (@Expiry = 0 OR DATEDIFF(second, '1980-01-01', P.Expiry) = @Expiry)
    ORDER BY P.ClientCode, P.Expiry
END
GO
IF OBJECT_ID('dbo.Proc_CommBranchSumm') IS NOT NULL DROP PROCEDURE dbo.Proc_CommBranchSumm
GO
-- The day of the segments @Segs per branch (@BranchCode '') or, for one branch, per client of it: clients, buy and sell
-- values, turnover, M2M (ProfitLoss), margins and the ledger, under the names the branch-wise summaries read; @Traded 1
-- lists only the branches (clients) that traded.
CREATE PROCEDURE dbo.Proc_CommBranchSumm
    @Segs varchar(60),
    @BranchCode varchar(30) = '',
    @LoginID varchar(20) = '',
    @Traded int = 0
AS
BEGIN
    SET NOCOUNT ON
    SET @Segs = dbo.fn_CommSegs(@Segs)
    SELECT CASE WHEN @BranchCode = '' THEN S.BranchID ELSE S.ClientCode END AS GroupKey, S.ClientCode, S.ClientName, S.BranchID, S.BranchName,
           S.BuyValue, S.SellValue, S.TotalTurnOver, S.M2M, S.SPANMgn, S.ExposureMgn, S.TotalMgn, S.LedBal, S.NetValue
    INTO #B
    FROM dbo.vwCommClientSumm S
    WHERE dbo.LoginSeesClient(@LoginID, S.BranchID) = 1 AND CHARINDEX(',' + CONVERT(varchar(5), S.Seg) + ',', ',' + @Segs + ',') > 0 AND (@BranchCode = '' OR S.BranchID = @BranchCode)
    SELECT MAX(BranchID) AS BranchId, MAX(BranchName) AS BranchName, CASE WHEN @BranchCode = '' THEN '' ELSE MAX(ClientCode) END AS ClientCode,
           CASE WHEN @BranchCode = '' THEN '' ELSE MAX(ClientName) END AS ClientName, COUNT(DISTINCT ClientCode) AS NoOfClients,
           SUM(BuyValue) AS BuyValue, SUM(BuyValue) AS BuyAmt, SUM(SellValue) AS SellValue, SUM(SellValue) AS SellAmt,
           SUM(SellValue - BuyValue) AS NetAmt, SUM(TotalTurnOver) AS TurnOver, SUM(M2M) AS ProfitLoss, SUM(SPANMgn) AS SpanMgn,
           SUM(ExposureMgn) AS OtherMgn, SUM(TotalMgn) AS TotalMgn, SUM(LedBal) AS LedgerBal, SUM(LedBal + M2M) AS NetLedger, SUM(NetValue) AS Holding
    FROM #B
    GROUP BY GroupKey
    HAVING @Traded <> 1 OR SUM(TotalTurnOver) <> 0
    ORDER BY GroupKey
END
GO
IF OBJECT_ID('dbo.Proc_CommTurnOver') IS NOT NULL DROP PROCEDURE dbo.Proc_CommTurnOver
GO
-- The day's turnover of the segments @Segs the login sees per client (@By 'C'), branch ('B'), terminal ('T') or segment
-- ('S'): trades, turnover and its share of the whole; @StrikePriceOpt 1 counts an option at its strike plus premium.
CREATE PROCEDURE dbo.Proc_CommTurnOver
    @Segs varchar(60),
    @LoginID varchar(20) = '',
    @By char(1) = 'C',
    @StrikePriceOpt int = 0
AS
BEGIN
    SET NOCOUNT ON
    SET @Segs = dbo.fn_CommSegs(@Segs)
    SELECT CASE @By WHEN 'B' THEN T.BranchID WHEN 'T' THEN CONVERT(varchar(30), T.TerminalID) WHEN 'S' THEN T.Exchange ELSE T.ClientCode END AS GroupKey,
           T.ClientCode, T.ClientName, T.BranchID, T.BranchName, T.TerminalID, T.Exchange, T.Tradetime,
           CASE WHEN @StrikePriceOpt = 1 AND T.OptionType <> '' THEN (T.TrdPrice + T.StrikePrice) * T.TradeQty ELSE T.TradeValue END AS TOver
    INTO #O
    FROM dbo.vwCommTrades T
    WHERE dbo.LoginSeesClient(@LoginID, T.BranchID) = 1 AND CHARINDEX(',' + CONVERT(varchar(5), T.Seg) + ',', ',' + @Segs + ',') > 0
    DECLARE @Total float
    SELECT @Total = SUM(TOver) FROM #O
    SELECT GroupKey, MAX(ClientCode) AS ClientCode, MAX(ClientName) AS ClientName, MAX(BranchID) AS BranchCode, MAX(BranchID) AS BranchID,
           MAX(BranchName) AS BranchName, MAX(BranchID) AS ZoneCode, MAX(CONVERT(varchar(30), TerminalID)) AS TMCode,
           MAX(CONVERT(varchar(30), TerminalID)) AS TMName, MAX(Exchange) AS Segment, COUNT(*) AS TotalTrades, SUM(TOver) AS TOver,
           SUM(TOver) AS TotalTurnOver, SUM(TOver) * 100 / @Total AS PerCen, COUNT(DISTINCT ClientCode) AS NoOfClients,
           DATEDIFF(second, '1980-01-01', MAX(Tradetime)) AS LastTradeTime
    FROM #O
    GROUP BY GroupKey
    ORDER BY SUM(TOver) DESC
END
GO
IF OBJECT_ID('dbo.Proc_CommShort') IS NOT NULL DROP PROCEDURE dbo.Proc_CommShort
GO
-- The open positions of the segments @Segs the login sees of one underlying (@ScripName '' all) and expiry (@Expiry a D2N
-- time, 0 all): @LongShort 1 the short ones, 2 the long ones, 0 both; @ContractType 1 futures, 2 options, else both; with
-- the client's margins and ledger.
CREATE PROCEDURE dbo.Proc_CommShort
    @Segs varchar(60),
    @LoginID varchar(20) = '',
    @ScripName varchar(50) = '',
    @Expiry bigint = 0,
    @LongShort int = 0,
    @ContractType int = 0
AS
BEGIN
    SET NOCOUNT ON
    SET @Segs = dbo.fn_CommSegs(@Segs)
    SELECT P.*, P.ExposureMgn AS ExpMgn, P.Category AS clientcategory, P.Booked AS BookedM2M, P.NetQty AS AllowQty, P.BranchName AS BranchNm,
           ISNULL(G.LedBal, 0) AS LedBal, P.TenderMGN AS TendMgn, 0 AS GND, 0 AS PDE
    FROM dbo.vwCommPosition P
    LEFT JOIN dbo.vwCommLedger G ON G.ClientCode = P.ClientCode AND G.Exchange = P.Exchange
    WHERE dbo.LoginSeesClient(@LoginID, P.BranchID) = 1 AND CHARINDEX(',' + CONVERT(varchar(5), P.Seg) + ',', ',' + @Segs + ',') > 0 AND P.NetQty <> 0
      AND (@ScripName = '' OR P.ScripName = @ScripName) AND (@Expiry = 0 OR DATEDIFF(second, '1980-01-01', P.Expiry) = @Expiry)
      AND (@LongShort = 0 OR (@LongShort = 1 AND P.NetQty < 0) OR (@LongShort = 2 AND P.NetQty > 0))
      AND (@ContractType NOT IN (1, 2) OR (@ContractType = 1 AND ISNULL(P.OptionType, '') = '') OR (@ContractType = 2 AND ISNULL(P.OptionType, '') <> ''))
    ORDER BY P.ClientCode, P.ScripName
END
GO
IF OBJECT_ID('dbo.Proc_CommPosnLimit') IS NOT NULL DROP PROCEDURE dbo.Proc_CommPosnLimit
GO
-- The open positions of the segments @Segs against the exchanges' limits (CommPositionLimits) per client and contract
-- (@ByClient 1) or for the member per contract (0): long, short and net quantity, what the limit allows, the market's
-- open interest, the shares in percent and what is left.
CREATE PROCEDURE dbo.Proc_CommPosnLimit
    @Segs varchar(60),
    @LoginID varchar(20) = '',
    @ByClient int = 1
AS
BEGIN
    SET NOCOUNT ON
    SET @Segs = dbo.fn_CommSegs(@Segs)
    SELECT CASE WHEN @ByClient = 1 THEN P.ClientCode ELSE '' END AS ClientCode, P.Seg, MAX(P.Exchange) AS Exch, P.ScripName, MAX(P.ScripCodeNSE) AS ScripCodeNse,
           P.Expiry, SUM(CASE WHEN P.NetQty > 0 THEN P.NetQty ELSE 0 END) AS LongQty, SUM(CASE WHEN P.NetQty < 0 THEN -P.NetQty ELSE 0 END) AS ShortQty,
           SUM(P.NetQty) AS NetQty, MAX(CASE WHEN @ByClient = 1 THEN ISNULL(M.QtyAllowed, 0) ELSE ISNULL(M.MemberQtyAllowed, 0) END) AS QtyAllowed,
           MAX(ISNULL(M.OIAllowed, 0)) AS OIAllowed, MAX(ISNULL(M.OpenInterest, 0)) AS OpenInterest
    INTO #M
    FROM dbo.vwCommPosition P
    LEFT JOIN dbo.CommPositionLimits M ON M.Seg = P.Seg AND M.ScripName = P.ScripName
    WHERE dbo.LoginSeesClient(@LoginID, P.BranchID) = 1 AND CHARINDEX(',' + CONVERT(varchar(5), P.Seg) + ',', ',' + @Segs + ',') > 0 AND P.NetQty <> 0
    GROUP BY CASE WHEN @ByClient = 1 THEN P.ClientCode ELSE '' END, P.Seg, P.ScripName, P.Expiry
    SELECT M.*, M.NetQty AS NetPosnQty, M.LongQty AS LongOI, M.ShortQty AS ShortOI,
           CASE WHEN M.QtyAllowed = 0 THEN 0 ELSE M.LongQty * 100 / M.QtyAllowed END AS LongQtyPerC,
           CASE WHEN M.QtyAllowed = 0 THEN 0 ELSE M.ShortQty * 100 / M.QtyAllowed END AS ShortQtyPerC,
           CASE WHEN M.QtyAllowed = 0 THEN 0 ELSE ABS(M.NetQty) * 100 / M.QtyAllowed END AS NetQtyPerc,
           CASE WHEN M.QtyAllowed = 0 THEN 0 ELSE ABS(M.NetQty) * 100 / M.QtyAllowed END AS Percentage,
           CASE WHEN M.OpenInterest = 0 THEN 0 ELSE (M.LongQty + M.ShortQty) * 100 / M.OpenInterest END AS OpenInterestPerc,
           M.QtyAllowed - M.LongQty AS LongAvail, M.QtyAllowed - M.ShortQty AS ShortAvail, M.QtyAllowed - ABS(M.NetQty) AS NetAvail
    FROM #M M
    ORDER BY M.ClientCode, M.ScripName, M.Expiry
END
GO
IF OBJECT_ID('dbo.Proc_CommMktPosition') IS NOT NULL DROP PROCEDURE dbo.Proc_CommMktPosition
GO
-- Our position in the market per underlying of the segments @Segs the login sees: bought, sold, our open quantity, its
-- share of the market's open interest (CommPositionLimits), exposure and M2M; Atchk 1 above the market-wide limit.
CREATE PROCEDURE dbo.Proc_CommMktPosition
    @Segs varchar(60),
    @LoginID varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SET @Segs = dbo.fn_CommSegs(@Segs)
    SELECT MAX(P.Exchange) AS Exchange, P.ScripName AS SymbolSeries, MAX(P.ScripCodeNSE) AS ScripCodeNSE, MAX(P.ScripCode) AS ScripCode,
           SUM(P.BuyQty) AS Bought, SUM(P.SellQty) AS Sold, SUM(ABS(P.NetQty)) AS OurQty, SUM(P.BuyQty + P.SellQty) AS Gross,
           MAX(ISNULL(M.OpenInterest, 0)) AS ExchQty, CASE WHEN MAX(ISNULL(M.OpenInterest, 0)) = 0 THEN 0 ELSE SUM(ABS(P.NetQty)) * 100 / MAX(M.OpenInterest) END AS PerCen,
           SUM(ABS(P.NetValue)) AS Exposure, SUM(P.M2M) AS M2MPl, SUM(P.Booked) AS Booked,
           CASE WHEN MAX(ISNULL(M.MWPL, 0)) > 0 AND SUM(ABS(P.NetQty)) > MAX(M.MWPL) THEN 1 ELSE 0 END AS Atchk
    FROM dbo.vwCommPosition P
    LEFT JOIN dbo.CommPositionLimits M ON M.Seg = P.Seg AND M.ScripName = P.ScripName
    WHERE dbo.LoginSeesClient(@LoginID, P.BranchID) = 1 AND CHARINDEX(',' + CONVERT(varchar(5), P.Seg) + ',', ',' + @Segs + ',') > 0
    GROUP BY P.Seg, P.ScripName
    ORDER BY P.ScripName
END
GO
IF OBJECT_ID('dbo.Proc_CommDealerPosn') IS NOT NULL DROP PROCEDURE dbo.Proc_CommDealerPosn
GO
-- The positions of the segments @Segs summed per dealer (the client's dealer, @DealerID '') or, for one dealer, per
-- contract: BOD, buys, sells, averages, net position, M2M, booked and margins (the arbitrage reports).
CREATE PROCEDURE dbo.Proc_CommDealerPosn
    @Segs varchar(60),
    @DealerID varchar(30) = ''
AS
BEGIN
    SET NOCOUNT ON
    SET @Segs = dbo.fn_CommSegs(@Segs)
    SELECT CASE WHEN @DealerID = '' THEN P.DealerCode ELSE P.ScripCode + '|' + CONVERT(varchar(20), P.Expiry, 112) END AS GroupKey, P.*
    INTO #D
    FROM dbo.vwCommPosition P
    WHERE CHARINDEX(',' + CONVERT(varchar(5), P.Seg) + ',', ',' + @Segs + ',') > 0 AND (@DealerID = '' OR P.DealerCode = @DealerID)
    SELECT MAX(DealerCode) AS DealerID, MAX(DealerCode) AS CTCLLoginId, MAX(ClientCode) AS ClientCode, MAX(ScripName) AS ScripName,
           MAX(SymbolSeries) AS SymbolSeries, MAX(Exchange) AS ExchType, SUM(BOD) AS BOD, CASE WHEN SUM(BOD) = 0 THEN 0 ELSE SUM(BODValue) / SUM(BOD) END AS RATE,
           SUM(BuyQty) AS BuyQty, SUM(BuyValue) AS Buyvalue, CASE WHEN SUM(BuyQty) = 0 THEN 0 ELSE SUM(BuyValue) / SUM(BuyQty) END AS BuyAvgRate,
           SUM(SellQty) AS SellQty, SUM(SellValue) AS Sellvalue, CASE WHEN SUM(SellQty) = 0 THEN 0 ELSE SUM(SellValue) / SUM(SellQty) END AS SellAvgRate,
           SUM(NetQty) AS NetPosition, MAX(LastRate) AS LTP, MAX(MktLot) AS MKTLOT, SUM(M2M) AS M2M, SUM(Booked) AS Booked, SUM(Booked) AS BkdM2M,
           SUM(M2M) AS NetM2M, SUM(SPANMgn) AS SPANMgn, SUM(ExposureMgn) AS ExpMgn, SUM(SPANMgn + ExposureMgn) AS TotalMgn, SUM(LiqValue) AS LiqValue,
           0 AS Expences, 0 AS Expenses, 0 AS GND, 0 AS PDE
    FROM #D
    GROUP BY GroupKey
    ORDER BY GroupKey
END
GO
IF OBJECT_ID('dbo.Proc_CommRCM') IS NOT NULL DROP PROCEDURE dbo.Proc_CommRCM
GO
-- The day's trades of the segments @Segs the login sees for the RCM (risk) check: with their original client (OrgClCd, the
-- first client of a modified NSE trade in TradeNseFNOOrder, else the trade's own); @Filter 1 keeps the trades whose client
-- is not in the client master.
CREATE PROCEDURE dbo.Proc_CommRCM
    @Segs varchar(60),
    @LoginID varchar(20) = '',
    @Filter int = 0
AS
BEGIN
    SET NOCOUNT ON
    SET @Segs = dbo.fn_CommSegs(@Segs)
    SELECT T.BranchID AS BranchCode, T.BranchName, T.ClientCode, T.ClientName, ISNULL(O.OrgClCd, T.ClientCode) AS OrgClCd,
           ISNULL(OC.ClientName, T.ClientName) AS OrgClName, ISNULL(OC.BranchID, T.BranchID) AS OrgBrCd, ISNULL(OC.BranchName, T.BranchName) AS OrgBrName,
           T.ScripCode AS ScripID, T.SymbolSeries, T.Series, T.Buysell, T.TradeQty, T.TrdPrice, T.OrderNo, T.Ordertime AS OrderTime, T.TradeNo,
           T.TerminalID, T.DealerID
    FROM dbo.vwCommTrades T
    LEFT JOIN dbo.TradeNseFNOOrder O ON O.TradeNo = T.TradeNo AND O.TradeStatus = '12'
    LEFT JOIN dbo.vwCommClients OC ON OC.ClientCode = O.OrgClCd
    WHERE dbo.LoginSeesClient(@LoginID, T.BranchID) = 1 AND CHARINDEX(',' + CONVERT(varchar(5), T.Seg) + ',', ',' + @Segs + ',') > 0
      AND (@Filter <> 1 OR NOT EXISTS (SELECT 1 FROM dbo.CUSTOMERMASTER C WHERE C.ClientCode = T.ClientCode))
    ORDER BY T.Tradetime
END
GO
IF OBJECT_ID('dbo.PROC_AllCommodityRiskReport') IS NOT NULL DROP PROCEDURE dbo.PROC_AllCommodityRiskReport
GO
-- MCX, NCDEX and ACE risk per client: clsBusLogic.RiskMonitoring GetAllCommodityRiskReport (mdlReq_AllCommodity).
CREATE PROCEDURE dbo.PROC_AllCommodityRiskReport
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommClientRisk '4,6,9', @LoginID
GO
IF OBJECT_ID('dbo.PROC_All_CommoditySummary') IS NOT NULL DROP PROCEDURE dbo.PROC_All_CommoditySummary
GO
-- The commodity summary of every exchange per client: clsBusLogic.CommoditySummaries GetAllCommoditySummary (mdlReq_AllCommodity).
CREATE PROCEDURE dbo.PROC_All_CommoditySummary
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommClientRisk '4,6,9', @LoginID
GO
IF OBJECT_ID('dbo.Proc_KNAMCXSummary') IS NOT NULL DROP PROCEDURE dbo.Proc_KNAMCXSummary
GO
-- MCX summary with the balance left after margin: clsBusLogic.CommoditySummaries GetKNAMCXSummary (mdlReq_MCXNCDEX.CommoditySummaries).
CREATE PROCEDURE dbo.Proc_KNAMCXSummary
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommClientRisk '4', @LoginID
GO
IF OBJECT_ID('dbo.PROC_ElmeVex_CommoditySummary') IS NOT NULL DROP PROCEDURE dbo.PROC_ElmeVex_CommoditySummary
GO
-- MCX and NCDEX combined summary: clsBusLogic.CommoditySummaries GetElmeVexCommoditySummary (mdlReq_MCXNCDEX.CombinedScripQty); @Filter 1 short of margin, 2 in loss.
CREATE PROCEDURE dbo.PROC_ElmeVex_CommoditySummary
    @LoginID varchar(20) = '',
    @Filter varchar(10) = '0'
AS
    EXEC dbo.Proc_CommClientRisk '4,6', @LoginID, '', @Filter
GO
IF OBJECT_ID('dbo.PROC_ElmeVex_CommoditySummaryII') IS NOT NULL DROP PROCEDURE dbo.PROC_ElmeVex_CommoditySummaryII
GO
-- MCX and NCDEX combined summary II: clsBusLogic.CommoditySummaries GetElmeVexCommoditySummaryII (mdlReq_MCXNCDEX.CommoditySummaries).
CREATE PROCEDURE dbo.PROC_ElmeVex_CommoditySummaryII
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommClientRisk '4,6', @LoginID
GO
IF OBJECT_ID('dbo.Proc_NseBseCommSummary') IS NOT NULL DROP PROCEDURE dbo.Proc_NseBseCommSummary
GO
-- NSE and BSE commodity combined summary: clsBusLogic.CommoditySummaries GetNseBseCommSummary (mdlReq_MCXNCDEX.CommoditySummaries).
CREATE PROCEDURE dbo.Proc_NseBseCommSummary
    @LoginID varchar(20) = '',
    @Filter varchar(10) = '0'
AS
    EXEC dbo.Proc_CommClientRisk '17,18', @LoginID, '', @Filter
GO
IF OBJECT_ID('dbo.PROC_CON_CommodityMarginSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_CON_CommodityMarginSummary
GO
-- Commodity margin summary: clsBusLogic.CommoditySummaries GetCONCommodityMarginSummaryData (mdlReq_MCXNCDEX.MarginAndBackOffice).
CREATE PROCEDURE dbo.PROC_CON_CommodityMarginSummary
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommClientRisk '4,6', @LoginID
GO
IF OBJECT_ID('dbo.PROC_CON_CurrencyMarginReport') IS NOT NULL DROP PROCEDURE dbo.PROC_CON_CurrencyMarginReport
GO
-- Currency margin report: clsBusLogic.CommodityMarginsAndSpan GetCONCurrencyMarginReportData (mdlReq_Currency.LatestSpanAndMarginReport).
CREATE PROCEDURE dbo.PROC_CON_CurrencyMarginReport
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommClientRisk '3,5,16', @LoginID
GO
IF OBJECT_ID('dbo.PROC_MINEZO_CommodityMarginReport') IS NOT NULL DROP PROCEDURE dbo.PROC_MINEZO_CommodityMarginReport
GO
-- Commodity margin report: clsBusLogic.CommoditySummaries GetMINEZOCommodityMarginReportData (mdlReq_MCXNCDEX.MarginAndBackOffice).
CREATE PROCEDURE dbo.PROC_MINEZO_CommodityMarginReport
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommClientRisk '4,6', @LoginID
GO
IF OBJECT_ID('dbo.PROC_Globe_CommodityM2MReport') IS NOT NULL DROP PROCEDURE dbo.PROC_Globe_CommodityM2MReport
GO
-- Commodity M2M report: clsBusLogic.CommoditySummaries GetGlobeCommodityM2MReportData (mdlReq_MCXNCDEX.M2MReportsAndRCM); @FilterType 1 short of margin, 2 in loss.
CREATE PROCEDURE dbo.PROC_Globe_CommodityM2MReport
    @LoginID varchar(20) = '',
    @FilterType varchar(10) = '0'
AS
    EXEC dbo.Proc_CommClientRisk '4,6', @LoginID, '', @FilterType
GO
IF OBJECT_ID('dbo.PROC_Globe_CommodityTMReport') IS NOT NULL DROP PROCEDURE dbo.PROC_Globe_CommodityTMReport
GO
-- Commodity turnover-margin report: clsBusLogic.CommoditySummaries GetCommodityTMReportData (mdlReq_MCXNCDEX.M2MSummaryAndRCM).
CREATE PROCEDURE dbo.PROC_Globe_CommodityTMReport
    @LoginID varchar(20) = '',
    @FilterType varchar(10) = '0'
AS
    EXEC dbo.Proc_CommClientRisk '4,6', @LoginID, '', @FilterType
GO
IF OBJECT_ID('dbo.PROC_Globe_CommodityTMReport1') IS NOT NULL DROP PROCEDURE dbo.PROC_Globe_CommodityTMReport1
GO
-- Commodity turnover-margin report (new): clsBusLogic.CommoditySummaries GetCommodityTMReportDataNew, clsBusLogic.TradeApprovalsAndOIV GetCombinedTMLimit (mdlReq_MCXNCDEX.IpstaDGCXAndReports, mdlReq_xHawkEye.OnlineMonitorAndOI).
CREATE PROCEDURE dbo.PROC_Globe_CommodityTMReport1
    @LoginID varchar(20) = '',
    @FilterType varchar(10) = '0'
AS
    EXEC dbo.Proc_CommClientRisk '4,6', @LoginID, '', @FilterType
GO
IF OBJECT_ID('dbo.PROC_Globe_CurrencyTMReport') IS NOT NULL DROP PROCEDURE dbo.PROC_Globe_CurrencyTMReport
GO
-- Currency turnover-margin report: clsBusLogic.CurrencySummaryAndArbitrage GetCurrencyTMReportData (mdlReq_Currency.RCMAndM2MDetails).
CREATE PROCEDURE dbo.PROC_Globe_CurrencyTMReport
    @LoginID varchar(20) = '',
    @FilterType varchar(10) = '0'
AS
    EXEC dbo.Proc_CommClientRisk '3,5,16', @LoginID, '', @FilterType
GO
IF OBJECT_ID('dbo.PROC_CurrencyM2MReport') IS NOT NULL DROP PROCEDURE dbo.PROC_CurrencyM2MReport
GO
-- Currency M2M report: clsBusLogic.CurrencySummaryAndArbitrage GetCurrencyM2MReportData (mdlReq_Currency.M2MReportsAndShort).
CREATE PROCEDURE dbo.PROC_CurrencyM2MReport
    @LoginID varchar(20) = '',
    @FilterType varchar(10) = '0'
AS
    EXEC dbo.Proc_CommClientRisk '3,5,16', @LoginID, '', @FilterType
GO
IF OBJECT_ID('dbo.PROC_MCXMarginShortFall') IS NOT NULL DROP PROCEDURE dbo.PROC_MCXMarginShortFall
GO
-- MCX clients short of margin: clsBusLogic.CommodityMarginsAndSpan GetMCXMarginShortfallData (mdlReq_MCXNCDEX.AllSegConversionAndShortfall).
CREATE PROCEDURE dbo.PROC_MCXMarginShortFall
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommClientRisk '4', @LoginID, '', 1
GO
IF OBJECT_ID('dbo.PROC_NCDEXMarginShortFall') IS NOT NULL DROP PROCEDURE dbo.PROC_NCDEXMarginShortFall
GO
-- NCDEX clients short of margin: clsBusLogic.CommodityMarginsAndSpan GetNCDEXMarginShortfallData (mdlReq_MCXNCDEX.NCDEXSpanAndShortfall).
CREATE PROCEDURE dbo.PROC_NCDEXMarginShortFall
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommClientRisk '6', @LoginID, '', 1
GO
IF OBJECT_ID('dbo.PROC_COMMODITYMARGINSHORTREPORT') IS NOT NULL DROP PROCEDURE dbo.PROC_COMMODITYMARGINSHORTREPORT
GO
-- MCX and NCDEX clients short of margin: clsBusLogic.NakedShortAndLanviraReports GetMgnShortFallData (mdlReq_MCXNCDEX.ShortfallAndPosnLimits).
CREATE PROCEDURE dbo.PROC_COMMODITYMARGINSHORTREPORT
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommClientRisk '4,6', @LoginID, '', 1
GO
IF OBJECT_ID('dbo.Proc_CUNSECurrM2MSummary') IS NOT NULL DROP PROCEDURE dbo.Proc_CUNSECurrM2MSummary
GO
-- NSE currency M2M summary: clsBusLogic.CurrencySummaryAndArbitrage GetCurrM2MSummary (mdlReq_Currency.SummaryAndM2MSummary).
CREATE PROCEDURE dbo.Proc_CUNSECurrM2MSummary
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommClientRisk '3', @LoginID
GO
IF OBJECT_ID('dbo.Proc_CUMCXCurrM2MSummary') IS NOT NULL DROP PROCEDURE dbo.Proc_CUMCXCurrM2MSummary
GO
-- MCX currency M2M summary: clsBusLogic.CurrencySummaryAndArbitrage GetMCXCurrM2MSummary (mdlReq_Currency.M2MReportsAndShort).
CREATE PROCEDURE dbo.Proc_CUMCXCurrM2MSummary
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommClientRisk '5', @LoginID
GO
IF OBJECT_ID('dbo.Proc_CUBSECurrM2MSummary') IS NOT NULL DROP PROCEDURE dbo.Proc_CUBSECurrM2MSummary
GO
-- BSE currency M2M summary: clsBusLogic.CurrencySummaryAndArbitrage GetBSESXM2MSummary (mdlReq_Currency.SummaryAndM2MSummary).
CREATE PROCEDURE dbo.Proc_CUBSECurrM2MSummary
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommClientRisk '16', @LoginID
GO
IF OBJECT_ID('dbo.Proc_MCXCOMM2MSummary') IS NOT NULL DROP PROCEDURE dbo.Proc_MCXCOMM2MSummary
GO
-- MCX commodity M2M summary: clsBusLogic.RiskMonitoring GetCommMCXM2MSummary (mdlReq_MCXNCDEX.NCDEXSpanAndShortfall).
CREATE PROCEDURE dbo.Proc_MCXCOMM2MSummary
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommClientRisk '4', @LoginID
GO
IF OBJECT_ID('dbo.Proc_NCDEXCOMM2MSummary') IS NOT NULL DROP PROCEDURE dbo.Proc_NCDEXCOMM2MSummary
GO
-- NCDEX commodity M2M summary: clsBusLogic.RiskMonitoring GetCommNCDEXM2MSummary (mdlReq_MCXNCDEX.M2MSummaryAndRCM).
CREATE PROCEDURE dbo.Proc_NCDEXCOMM2MSummary
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommClientRisk '6', @LoginID
GO
IF OBJECT_ID('dbo.Proc_DGCXM2MSummary') IS NOT NULL DROP PROCEDURE dbo.Proc_DGCXM2MSummary
GO
-- DGCX M2M summary: clsBusLogic.RiskMonitoring GetCommDGCXM2MSummary (mdlReq_MCXNCDEX.M2MSummaryAndRCM).
CREATE PROCEDURE dbo.Proc_DGCXM2MSummary
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommClientRisk '15', @LoginID
GO
IF OBJECT_ID('dbo.Proc_M2MFNOBSESummaryAnt') IS NOT NULL DROP PROCEDURE dbo.Proc_M2MFNOBSESummaryAnt
GO
-- BSE F&O M2M and SPAN statement: clsBusLogic.FNOM2MSummaryAndScripMargin GetFNOBSEM2MSummaryIII (mdlReq_MCXSX, mdlReq_MarginData, mdlReq_mYReports).
CREATE PROCEDURE dbo.Proc_M2MFNOBSESummaryAnt
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommClientRisk '8', @LoginID
GO
IF OBJECT_ID('dbo.Proc_M2MMCXSXFNOSummaryAnt') IS NOT NULL DROP PROCEDURE dbo.Proc_M2MMCXSXFNOSummaryAnt
GO
-- MCX-SX F&O M2M and SPAN statement: clsBusLogic.FNOM2MSummaryAndScripMargin GetMCXSXFNOM2MSummaryIII (mdlReq_MCXSX).
CREATE PROCEDURE dbo.Proc_M2MMCXSXFNOSummaryAnt
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommClientRisk '14', @LoginID
GO
IF OBJECT_ID('dbo.Proc_AllExchSummaryReport') IS NOT NULL DROP PROCEDURE dbo.Proc_AllExchSummaryReport
GO
-- Every commodity exchange per client: clsBusLogic.VouchersAndCTCL GetAllDGCXEXCHSegment (mdlReq_DGCX).
CREATE PROCEDURE dbo.Proc_AllExchSummaryReport
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommClientRisk '4,5,6,7,9,10,11,12,15,17,18,20', @LoginID
GO
IF OBJECT_ID('dbo.Proc_OptionMTMReport') IS NOT NULL DROP PROCEDURE dbo.Proc_OptionMTMReport
GO
-- Option MTM per client of the currency and equity derivatives: clsBusLogic.SurveillanceAndObligations GetOptionMTMReport (mdlReq_CDEq).
CREATE PROCEDURE dbo.Proc_OptionMTMReport
    @LoginId varchar(20) = ''
AS
    EXEC dbo.Proc_CommClientRisk '2,3,5,16', @LoginId
GO
IF OBJECT_ID('dbo.Proc_DealMoneyReport') IS NOT NULL DROP PROCEDURE dbo.Proc_DealMoneyReport
GO
-- MCX deal money report (ledger, M2M and margin per client): clsBusLogic.PledgeHistoryAndPMLA GetDealMoneyReport (mdlReq_MCXNCDEX.IpstaDGCXAndReports).
CREATE PROCEDURE dbo.Proc_DealMoneyReport
    @Loginid varchar(20) = ''
AS
    EXEC dbo.Proc_CommClientRisk '4', @Loginid
GO
IF OBJECT_ID('dbo.Proc_sp1') IS NOT NULL DROP PROCEDURE dbo.Proc_sp1
GO
-- MCX and NCDEX report 1 (risk per client): clsBusLogic.PledgeHistoryAndPMLA Getsp1 (mdlReq_MCXNCDEX.IpstaDGCXAndReports).
CREATE PROCEDURE dbo.Proc_sp1
    @Loginid varchar(20) = ''
AS
    EXEC dbo.Proc_CommClientRisk '4,6', @Loginid
GO
IF OBJECT_ID('dbo.Proc_Quavetixreport') IS NOT NULL DROP PROCEDURE dbo.Proc_Quavetixreport
GO
-- Commodity client report of the AFCL type: clsBusLogic.PledgeHistoryAndPMLA GetQuavetixreport (mdlReq_MCXNCDEX.Report6AndScripwisePosn).
CREATE PROCEDURE dbo.Proc_Quavetixreport
    @Loginid varchar(20) = ''
AS
    EXEC dbo.Proc_CommClientRisk '4,6', @Loginid
GO
IF OBJECT_ID('dbo.Proc_sp2') IS NOT NULL DROP PROCEDURE dbo.Proc_sp2
GO
-- MCX and NCDEX report 2 (positions per contract): clsBusLogic.PledgeHistoryAndPMLA Getsp2 (mdlReq_MCXNCDEX.IpstaDGCXAndReports).
CREATE PROCEDURE dbo.Proc_sp2
    @Loginid varchar(20) = ''
AS
    EXEC dbo.Proc_CommScripQty '4,6', '', @Loginid
GO
IF OBJECT_ID('dbo.PROC_CommodityScripWiseQty') IS NOT NULL DROP PROCEDURE dbo.PROC_CommodityScripWiseQty
GO
-- Commodity quantities per contract of an underlying: clsBusLogic.CommodityMarginsAndSpan GetCombinedScripWiseCommodityQty (mdlReq_MCXNCDEX.AllSegConversionAndShortfall).
CREATE PROCEDURE dbo.PROC_CommodityScripWiseQty
    @ScripName varchar(50) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommScripQty '4,6', @ScripName, @LoginID
GO
IF OBJECT_ID('dbo.PROC_CurrencyScripWiseQty') IS NOT NULL DROP PROCEDURE dbo.PROC_CurrencyScripWiseQty
GO
-- Currency quantities per contract of an underlying: clsBusLogic.CommodityMarginsAndSpan GetCombinedScripWiseCurrQty (mdlReq_MCXNCDEX.CombinedScripQty).
CREATE PROCEDURE dbo.PROC_CurrencyScripWiseQty
    @ScripName varchar(50) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommScripQty '3,5,16', @ScripName, @LoginID
GO
IF OBJECT_ID('dbo.proc_ScripwiseClientPosition') IS NOT NULL DROP PROCEDURE dbo.proc_ScripwiseClientPosition
GO
-- Commodity positions scrip by scrip: clsBusLogic.MenusAndDynamicReports getScripwiseClientPosition (mdlReq_MCXNCDEX.Report6AndScripwisePosn).
CREATE PROCEDURE dbo.proc_ScripwiseClientPosition
    @Loginid varchar(20) = ''
AS
    EXEC dbo.Proc_CommScripClients '4,5,6,7,9,10,11,12,15,17,18,20', '', @Loginid
GO
IF OBJECT_ID('dbo.Proc_sp5') IS NOT NULL DROP PROCEDURE dbo.Proc_sp5
GO
-- MCX and NCDEX report 5 (a client's positions): clsBusLogic.PledgeHistoryAndPMLA Getsp5 (mdlReq_MCXNCDEX.IpstaDGCXAndReports).
CREATE PROCEDURE dbo.Proc_sp5
    @Loginid varchar(20) = '',
    @ClientCode varchar(30) = ''
AS
    EXEC dbo.Proc_CommPosition '4,6', @ClientCode, @Loginid
GO
IF OBJECT_ID('dbo.Proc_sp6') IS NOT NULL DROP PROCEDURE dbo.Proc_sp6
GO
-- MCX and NCDEX report 6 (a client's trades): clsBusLogic.PledgeHistoryAndPMLA Getsp6 (mdlReq_MCXNCDEX.Report6AndScripwisePosn).
CREATE PROCEDURE dbo.Proc_sp6
    @Loginid varchar(20) = '',
    @ClientCode varchar(30) = ''
AS
    EXEC dbo.Proc_CommTrades '4,6', @ClientCode, @Loginid
GO
IF OBJECT_ID('dbo.Proc_DealerWiseIntradayCombined') IS NOT NULL DROP PROCEDURE dbo.Proc_DealerWiseIntradayCombined
GO
-- MCX and NCDEX positions of a dealer's clients: clsBusLogic.CurrencySummaryAndArbitrage GetDealerWiseIntradayCombined (mdlReq_MCXNCDEX.MCXClientPosnBOD); @Flag
-- (the request's DataWithZero) 0 leaves out the positions squared off.
CREATE PROCEDURE dbo.Proc_DealerWiseIntradayCombined
    @DealerID varchar(30) = '',
    @Loginid varchar(20) = '',
    @Flag int = 0
AS
    EXEC dbo.Proc_CommPosition '4,6', @DealerID, @Loginid, 'D', @Flag
GO
IF OBJECT_ID('dbo.Proc_CLCommIntradayCombined') IS NOT NULL DROP PROCEDURE dbo.Proc_CLCommIntradayCombined
GO
-- MCX and NCDEX intraday positions of a dealer's clients (@BranchCode the login): clsBusLogic.CurrencySummaryAndArbitrage GetCLCommIntradayCombined (mdlReq_MCXNCDEX.AllClientPosnAndTrades).
CREATE PROCEDURE dbo.Proc_CLCommIntradayCombined
    @DealerID varchar(30) = '',
    @BranchCode varchar(30) = ''
AS
    EXEC dbo.Proc_CommPosition '4,6', @DealerID, @BranchCode, 'D'
GO
IF OBJECT_ID('dbo.Proc_CSSRM_CommodityTradesDetails') IS NOT NULL DROP PROCEDURE dbo.Proc_CSSRM_CommodityTradesDetails
GO
-- A client's commodity trades of the exchange @Segment names (fn_CommSegs; '' every commodity exchange): clsDashBoard
-- GetCommodityTrades (mdlReq_DashBoardNew).
CREATE PROCEDURE dbo.Proc_CSSRM_CommodityTradesDetails
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = '',
    @Segment varchar(10) = ''
AS
BEGIN
    DECLARE @Segs varchar(60)
    SET @Segs = CASE WHEN ISNULL(@Segment, '') = '' THEN '4,5,6,7,9,10,11,12,15,17,18,20' ELSE @Segment END
    EXEC dbo.Proc_CommTrades @Segs, @ClientCode, @LoginID
END
GO
IF OBJECT_ID('dbo.PROC_CommBranchWiseSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_CommBranchWiseSummary
GO
-- Commodity summary per branch: clsBusLogic.BranchSummariesAndArbitrage GetCommBranchWiseSummary (mdlReq_MCXNCDEX.ArbitrageAndBranchSummary).
CREATE PROCEDURE dbo.PROC_CommBranchWiseSummary
    @Segment varchar(10) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommBranchSumm @Segment, '', @LoginID
GO
IF OBJECT_ID('dbo.PROC_CommBranchWiseSummaryDetail') IS NOT NULL DROP PROCEDURE dbo.PROC_CommBranchWiseSummaryDetail
GO
-- Commodity summary per client of a branch (@ClientCode the branch): clsBusLogic.BranchSummariesAndArbitrage GetCommBranchWiseSummaryDetails (mdlReq_MCXNCDEX.ArbitrageAndBranchSummary).
CREATE PROCEDURE dbo.PROC_CommBranchWiseSummaryDetail
    @Segment varchar(10) = '',
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommBranchSumm @Segment, @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.PROC_CurrBranchWiseSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_CurrBranchWiseSummary
GO
-- Currency summary per branch (@Filter 1 only the branches that traded): clsBusLogic.BranchSummariesAndArbitrage GetCurrBranchWiseSummary (mdlReq_Currency.BranchSummaryAndTurnover).
CREATE PROCEDURE dbo.PROC_CurrBranchWiseSummary
    @Segment varchar(10) = '',
    @LoginID varchar(20) = '',
    @Filter int = 0
AS
    EXEC dbo.Proc_CommBranchSumm @Segment, '', @LoginID, @Filter
GO
IF OBJECT_ID('dbo.PROC_CurrBranchWiseSummaryDetail') IS NOT NULL DROP PROCEDURE dbo.PROC_CurrBranchWiseSummaryDetail
GO
-- Currency summary per client of a branch (@Filter 1 only the clients that traded): clsBusLogic.BranchSummariesAndArbitrage
-- GetCurrBranchWiseSummaryDetails (mdlReq_Currency.BranchSummaryAndTurnover).
CREATE PROCEDURE dbo.PROC_CurrBranchWiseSummaryDetail
    @Segment varchar(10) = '',
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = '',
    @Filter int = 0
AS
    EXEC dbo.Proc_CommBranchSumm @Segment, @ClientCode, @LoginID, @Filter
GO
IF OBJECT_ID('dbo.PROC_BranchWiseSummaryMCXSX') IS NOT NULL DROP PROCEDURE dbo.PROC_BranchWiseSummaryMCXSX
GO
-- MCX-SX summary per branch (@Segment F F&O, else cash): clsBusLogic.TerminalAndReportTables GetBranchWiseMCXSXSummary (mdlReq_MCXSX).
CREATE PROCEDURE dbo.PROC_BranchWiseSummaryMCXSX
    @Segment varchar(10) = '',
    @Exch varchar(10) = '',
    @LoginID varchar(20) = ''
AS
    -- @Exch: MCX-SX is one exchange, which @Segment already names (the caller clears it for F&O).
    EXEC dbo.Proc_CommBranchSumm @Segment, '', @LoginID
GO
IF OBJECT_ID('dbo.PROC_BranchWiseSummaryDetailMCXSX') IS NOT NULL DROP PROCEDURE dbo.PROC_BranchWiseSummaryDetailMCXSX
GO
-- MCX-SX summary per client of a branch: clsBusLogic.MaalPhodoAndExchangeSummaries GetMCXSXBranchWiseSummaryDetail (mdlReq_MCXSX).
CREATE PROCEDURE dbo.PROC_BranchWiseSummaryDetailMCXSX
    @Segment varchar(10) = '',
    @BranchCode varchar(30) = '',
    @Exch varchar(10) = '',
    @LoginID varchar(20) = ''
AS
    -- @Exch: MCX-SX is one exchange, which @Segment already names.
    EXEC dbo.Proc_CommBranchSumm @Segment, @BranchCode, @LoginID
GO
IF OBJECT_ID('dbo.PROC_CustTOverMCXSX') IS NOT NULL DROP PROCEDURE dbo.PROC_CustTOverMCXSX
GO
-- MCX-SX turnover per client: clsBusLogic.TurnoverAndTerminalSummaries GetMCXSXCustWiseTOver (mdlReq_MCXSX).
CREATE PROCEDURE dbo.PROC_CustTOverMCXSX
    @LoginID varchar(20) = '',
    @Segment varchar(10) = '',
    @StrikePriceOpt smallint = 0
AS
    EXEC dbo.Proc_CommTurnOver @Segment, @LoginID, 'C', @StrikePriceOpt
GO
IF OBJECT_ID('dbo.PROC_GroupWiseTOverMCXSX') IS NOT NULL DROP PROCEDURE dbo.PROC_GroupWiseTOverMCXSX
GO
-- MCX-SX turnover per branch: clsBusLogic.TurnoverAndTerminalSummaries GetGrpWiseMCXSXTOver (mdlReq_MCXSX).
CREATE PROCEDURE dbo.PROC_GroupWiseTOverMCXSX
    @LoginID varchar(20) = '',
    @Segment varchar(10) = '',
    @StrikePriceOpt smallint = 0
AS
    EXEC dbo.Proc_CommTurnOver @Segment, @LoginID, 'B', @StrikePriceOpt
GO
IF OBJECT_ID('dbo.Proc_TMTOverMCXSX') IS NOT NULL DROP PROCEDURE dbo.Proc_TMTOverMCXSX
GO
-- MCX-SX turnover per terminal: clsBusLogic.TurnoverAndTerminalSummaries GetTMMCXSXTOver (mdlReq_MCXSX).
CREATE PROCEDURE dbo.Proc_TMTOverMCXSX
    @LoginID varchar(20) = '',
    @Segment varchar(10) = '',
    @StrikePriceOpt smallint = 0
AS
    EXEC dbo.Proc_CommTurnOver @Segment, @LoginID, 'T', @StrikePriceOpt
GO
IF OBJECT_ID('dbo.Proc_UCXClwiseTO') IS NOT NULL DROP PROCEDURE dbo.Proc_UCXClwiseTO
GO
-- UCX turnover per client: clsBusLogic.TurnoverAndTerminalSummaries GetUCXClwiseTO (mdlReq_UCX).
CREATE PROCEDURE dbo.Proc_UCXClwiseTO
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTurnOver '12', @LoginID, 'C'
GO
IF OBJECT_ID('dbo.PROC_CurrTotalTurnOver') IS NOT NULL DROP PROCEDURE dbo.PROC_CurrTotalTurnOver
GO
-- Currency turnover per exchange: clsBusLogic.TradesAndTurnover GetCurrTurnOver (mdlReq_Currency.BranchSummaryAndTurnover).
CREATE PROCEDURE dbo.PROC_CurrTotalTurnOver
    @LoginID varchar(20) = '',
    @StrikePriceOpt smallint = 0
AS
    EXEC dbo.Proc_CommTurnOver '3,5,16', @LoginID, 'S', @StrikePriceOpt
GO
IF OBJECT_ID('dbo.PROC_TurnOverMCXSX') IS NOT NULL DROP PROCEDURE dbo.PROC_TurnOverMCXSX
GO
-- MCX-SX turnover per contract: clsBusLogic.TradesAndTurnover GetTurnOverMCXSXData (mdlReq_MCXSX); @StrikePriceOpt (the request's
-- DataWithZero) 0 leaves out the contracts with no trade today, as GetTurnOverData's.
CREATE PROCEDURE dbo.PROC_TurnOverMCXSX
    @Segment varchar(10) = '',
    @LoginID varchar(20) = '',
    @StrikePriceOpt smallint = 0
AS
    EXEC dbo.Proc_CommScripQty @Segment, '', @LoginID, @StrikePriceOpt
GO
IF OBJECT_ID('dbo.PROC_TerminalSummaryMCXSX') IS NOT NULL DROP PROCEDURE dbo.PROC_TerminalSummaryMCXSX
GO
-- MCX-SX terminal summary: clsBusLogic.TurnoverAndTerminalSummaries GetMCXSXTerminalSummary (mdlReq_MCXSX).
CREATE PROCEDURE dbo.PROC_TerminalSummaryMCXSX
    @Segment varchar(10) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommTerminal @Segment, '', @LoginID
GO
IF OBJECT_ID('dbo.PROC_TerminalClientSummaryMCXSX') IS NOT NULL DROP PROCEDURE dbo.PROC_TerminalClientSummaryMCXSX
GO
-- MCX-SX clients of one terminal (@BranchCode the login): clsBusLogic.TerminalAndReportTables GetMCXSXCLWiseTerminal (mdlReq_MCXSX).
CREATE PROCEDURE dbo.PROC_TerminalClientSummaryMCXSX
    @Segment varchar(10) = '',
    @TerminalID varchar(30) = '',
    @BranchCode varchar(30) = ''
AS
    EXEC dbo.Proc_CommTerminal @Segment, @TerminalID, @BranchCode
GO
IF OBJECT_ID('dbo.PROC_AllTradesDataMCXSX') IS NOT NULL DROP PROCEDURE dbo.PROC_AllTradesDataMCXSX
GO
-- MCX-SX trades of every client (@BranchCode the login; @Type TN cash, else F&O): clsBusLogic.TradesAndTurnover GetMCXSXTradesData (mdlReq_MCXSX).
CREATE PROCEDURE dbo.PROC_AllTradesDataMCXSX
    @BranchCode varchar(30) = '',
    @Type varchar(10) = ''
AS
    EXEC dbo.Proc_CommTrades @Type, '', @BranchCode
GO
IF OBJECT_ID('dbo.PROC_CustomerTradesMCXSX') IS NOT NULL DROP PROCEDURE dbo.PROC_CustomerTradesMCXSX
GO
-- MCX-SX trades of one client: clsBusLogic.TradesAndTurnover GetMCXSXCustTradesData (mdlReq_MCXSX).
CREATE PROCEDURE dbo.PROC_CustomerTradesMCXSX
    @ClientCode varchar(30) = '',
    @BranchCode varchar(30) = '',
    @Type varchar(10) = ''
AS
    EXEC dbo.Proc_CommTrades @Type, @ClientCode, @BranchCode
GO
IF OBJECT_ID('dbo.PROC_CombinedCommShort') IS NOT NULL DROP PROCEDURE dbo.PROC_CombinedCommShort
GO
-- MCX and NCDEX open positions (@Exchange 0 both, else the ExchSegment): clsBusLogic.NakedShortAndLanviraReports GetNakedShortMCXData (mdlReq_MCXNCDEX.ShortfallAndPosnLimits).
CREATE PROCEDURE dbo.PROC_CombinedCommShort
    @LoginID varchar(20) = '',
    @ScripName varchar(50) = '',
    @Expiry bigint = 0,
    @ContractType int = 0,
    @LongShort int = 0,
    @Exchange int = 0
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Segs varchar(60)
    SET @Segs = CASE WHEN @Exchange = 0 THEN '4,6' ELSE CONVERT(varchar(5), @Exchange) END
    EXEC dbo.Proc_CommShort @Segs, @LoginID, @ScripName, @Expiry, @LongShort, @ContractType
END
GO
IF OBJECT_ID('dbo.PROC_CombinedCurrShort') IS NOT NULL DROP PROCEDURE dbo.PROC_CombinedCurrShort
GO
-- Currency open positions (@Exchange 0 every currency segment): clsBusLogic.NakedShortAndLanviraReports GetCombinedCurrenyShort (mdlReq_Currency.M2MReportsAndShort).
CREATE PROCEDURE dbo.PROC_CombinedCurrShort
    @LoginID varchar(20) = '',
    @ScripName varchar(50) = '',
    @Expiry bigint = 0,
    @ContractType int = 0,
    @LongShort int = 0,
    @Exchange int = 0
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Segs varchar(60)
    SET @Segs = CASE WHEN @Exchange = 0 THEN '3,5,16' ELSE CONVERT(varchar(5), @Exchange) END
    EXEC dbo.Proc_CommShort @Segs, @LoginID, @ScripName, @Expiry, @LongShort, @ContractType
END
GO
IF OBJECT_ID('dbo.PROC_NakedshortMCXSXFNO') IS NOT NULL DROP PROCEDURE dbo.PROC_NakedshortMCXSXFNO
GO
-- MCX-SX F&O open positions: clsBusLogic.MarketStatistics GetNakedShortMCXSXFNOData (mdlReq_MCXSX), filled as GetNakedShortFNOData and read
-- as PROC_NakedshortFNO: the short positions (@LongShort 1 the long ones instead), @ExpiryOption 1 one expiry (@Expiry).
CREATE PROCEDURE dbo.PROC_NakedshortMCXSXFNO
    @LoginID varchar(20) = '',
    @ScripName varchar(50) = '',
    @Expiry bigint = 0,
    @ContractType int = 0,
    @LongShort int = 0,
    @ExpiryOption int = 0
AS
BEGIN
    IF ISNULL(@ExpiryOption, 0) <> 1 SET @Expiry = 0
    SET @LongShort = CASE WHEN @LongShort = 1 THEN 2 ELSE 1 END
    EXEC dbo.Proc_CommShort '14', @LoginID, @ScripName, @Expiry, @LongShort, @ContractType
END
GO
IF OBJECT_ID('dbo.Proc_CommodityClientWisePosnLimit') IS NOT NULL DROP PROCEDURE dbo.Proc_CommodityClientWisePosnLimit
GO
-- Commodity positions against the client limits: clsBusLogic.RmsSnapshotsAndMarginReports GetClientWisePositionLimit (mdlReq_MCXNCDEX.ShortfallAndPosnLimits).
CREATE PROCEDURE dbo.Proc_CommodityClientWisePosnLimit
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommPosnLimit '4,6', @LoginID, 1
GO
IF OBJECT_ID('dbo.Proc_CommodityContractWisePosnLimit') IS NOT NULL DROP PROCEDURE dbo.Proc_CommodityContractWisePosnLimit
GO
-- Commodity positions against the limits per contract (@ClientMember 1 per client, else the member): clsBusLogic.RmsSnapshotsAndMarginReports GetContractWisePositionLimit (mdlReq_MCXNCDEX.ShortfallAndPosnLimits).
CREATE PROCEDURE dbo.Proc_CommodityContractWisePosnLimit
    @LoginID varchar(20) = '',
    @ClientMember smallint = 0
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @ByClient int
    SET @ByClient = CASE WHEN @ClientMember = 1 THEN 1 ELSE 0 END
    EXEC dbo.Proc_CommPosnLimit '4,6', @LoginID, @ByClient
END
GO
IF OBJECT_ID('dbo.Proc_CommodityMemberWisePosnLimit') IS NOT NULL DROP PROCEDURE dbo.Proc_CommodityMemberWisePosnLimit
GO
-- Commodity positions against the member limits: clsBusLogic.PositionLimitsAndSummaries GetTMemberWisePositionLimit (mdlReq_MCXNCDEX.NCDEXClientPosnBOD).
CREATE PROCEDURE dbo.Proc_CommodityMemberWisePosnLimit
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommPosnLimit '4,6', @LoginID, 0
GO
IF OBJECT_ID('dbo.Proc_CurrencyContractWisePosnLimit') IS NOT NULL DROP PROCEDURE dbo.Proc_CurrencyContractWisePosnLimit
GO
-- Currency positions against the limits per contract: clsBusLogic.PositionLimitsAndSummaries CurrGetContractWisePositionLimit (mdlReq_MCXNCDEX.NCDEXClientPosnBOD).
CREATE PROCEDURE dbo.Proc_CurrencyContractWisePosnLimit
    @LoginID varchar(20) = '',
    @ClientMember smallint = 0
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @ByClient int
    SET @ByClient = CASE WHEN @ClientMember = 1 THEN 1 ELSE 0 END
    EXEC dbo.Proc_CommPosnLimit '3,5,16', @LoginID, @ByClient
END
GO
IF OBJECT_ID('dbo.Proc_OurMktPositionMCXSX') IS NOT NULL DROP PROCEDURE dbo.Proc_OurMktPositionMCXSX
GO
-- Our MCX-SX position in the market (@sType C currency, else F&O; @BranchCode the login): clsBusLogic.MarketPositionAndCrossTrades GetOurMktPositionMCXSX (mdlReq_MCXSX).
CREATE PROCEDURE dbo.Proc_OurMktPositionMCXSX
    @sType varchar(10) = '',
    @BranchCode varchar(30) = ''
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Segs varchar(60)
    SET @Segs = CASE WHEN @sType = 'C' THEN '5' ELSE '14' END
    EXEC dbo.Proc_CommMktPosition @Segs, @BranchCode
END
GO
IF OBJECT_ID('dbo.PROC_OurMktPositionUCX') IS NOT NULL DROP PROCEDURE dbo.PROC_OurMktPositionUCX
GO
-- Our UCX position in the market: clsBusLogic.MarketPositionAndCrossTrades GetOurMktPositionUCX (mdlReq_UCX).
CREATE PROCEDURE dbo.PROC_OurMktPositionUCX
    @Loginid varchar(20) = ''
AS
    EXEC dbo.Proc_CommMktPosition '12', @Loginid
GO
IF OBJECT_ID('dbo.Proc_CommArbritageI') IS NOT NULL DROP PROCEDURE dbo.Proc_CommArbritageI
GO
-- Commodity positions per dealer: clsBusLogic.CurrencySummaryAndArbitrage GetCommArbitrageRepIData (mdlReq_MCXNCDEX.ArbitrageAndBranchSummary). @MyClients is left unread:
-- the caller passes no login whose clients it could keep.
CREATE PROCEDURE dbo.Proc_CommArbritageI
    @Segment varchar(10) = '',
    @MyClients int = 0
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Segs varchar(60)
    SET @Segs = CASE WHEN ISNULL(@Segment, '') = '' THEN '4,6' ELSE dbo.fn_CommSegs(@Segment) END
    EXEC dbo.Proc_CommDealerPosn @Segs, ''
END
GO
IF OBJECT_ID('dbo.PRoc_CommArbritageIDetails') IS NOT NULL DROP PROCEDURE dbo.PRoc_CommArbritageIDetails
GO
-- A dealer's commodity positions per contract: clsBusLogic.CurrencySummaryAndArbitrage GetCommArbitrageRepIDetData (mdlReq_MCXNCDEX.ArbitrageAndBranchSummary).
CREATE PROCEDURE dbo.PRoc_CommArbritageIDetails
    @Segment varchar(10) = '',
    @DealerID varchar(30) = ''
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Segs varchar(60)
    SET @Segs = CASE WHEN ISNULL(@Segment, '') = '' THEN '4,6' ELSE dbo.fn_CommSegs(@Segment) END
    EXEC dbo.Proc_CommDealerPosn @Segs, @DealerID
END
GO
IF OBJECT_ID('dbo.Proc_CurrArbritageI') IS NOT NULL DROP PROCEDURE dbo.Proc_CurrArbritageI
GO
-- Currency positions per dealer: clsBusLogic.CurrencySummaryAndArbitrage GetCurrArbitrageRepIData (mdlReq_Currency). @MyClients is left unread: the
-- caller passes no login whose clients it could keep.
CREATE PROCEDURE dbo.Proc_CurrArbritageI
    @Segment varchar(10) = '',
    @MyClients int = 0
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Segs varchar(60)
    SET @Segs = CASE WHEN ISNULL(@Segment, '') = '' THEN '3,5,16' ELSE dbo.fn_CommSegs(@Segment) END
    EXEC dbo.Proc_CommDealerPosn @Segs, ''
END
GO
IF OBJECT_ID('dbo.PRoc_CurrArbritageIDetails') IS NOT NULL DROP PROCEDURE dbo.PRoc_CurrArbritageIDetails
GO
-- A dealer's currency positions per contract: clsBusLogic.CurrencySummaryAndArbitrage GetCurrArbitrageRepIDetData (mdlReq_Currency).
CREATE PROCEDURE dbo.PRoc_CurrArbritageIDetails
    @Segment varchar(10) = '',
    @DealerID varchar(30) = ''
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Segs varchar(60)
    SET @Segs = CASE WHEN ISNULL(@Segment, '') = '' THEN '3,5,16' ELSE dbo.fn_CommSegs(@Segment) END
    EXEC dbo.Proc_CommDealerPosn @Segs, @DealerID
END
GO
IF OBJECT_ID('dbo.PROC_MCXRCMTradesData') IS NOT NULL DROP PROCEDURE dbo.PROC_MCXRCMTradesData
GO
-- MCX trades for the RCM check: clsBusLogic.JobbersAndSalesMIS GetMCXRCMTrds (mdlReq_MCXNCDEX.M2MSummaryAndRCM).
CREATE PROCEDURE dbo.PROC_MCXRCMTradesData
    @LoginID varchar(20) = '',
    @Filter varchar(10) = '0'
AS
    EXEC dbo.Proc_CommRCM '4', @LoginID, @Filter
GO
IF OBJECT_ID('dbo.PROC_NCDEXRCMTradesData') IS NOT NULL DROP PROCEDURE dbo.PROC_NCDEXRCMTradesData
GO
-- NCDEX trades for the RCM check: clsBusLogic.JobbersAndSalesMIS GetNCDEXRCMTrds (mdlReq_MCXNCDEX.M2MSummaryAndRCM).
CREATE PROCEDURE dbo.PROC_NCDEXRCMTradesData
    @LoginID varchar(20) = '',
    @Filter varchar(10) = '0'
AS
    EXEC dbo.Proc_CommRCM '6', @LoginID, @Filter
GO
IF OBJECT_ID('dbo.PROC_MCXSXRCMTradesData') IS NOT NULL DROP PROCEDURE dbo.PROC_MCXSXRCMTradesData
GO
-- MCX-SX currency trades for the RCM check: clsBusLogic.RiskMonitoring GetMCXSXRCMTrds (mdlReq_Currency.RCMAndM2MDetails).
CREATE PROCEDURE dbo.PROC_MCXSXRCMTradesData
    @LoginID varchar(20) = '',
    @Filter varchar(10) = '0'
AS
    EXEC dbo.Proc_CommRCM '5', @LoginID, @Filter
GO
IF OBJECT_ID('dbo.PROC_NSESXRCMTradesData') IS NOT NULL DROP PROCEDURE dbo.PROC_NSESXRCMTradesData
GO
-- NSE currency trades for the RCM check: clsBusLogic.RiskMonitoring GetNSESXRCMTrds (mdlReq_Currency.RCMAndM2MDetails).
CREATE PROCEDURE dbo.PROC_NSESXRCMTradesData
    @LoginID varchar(20) = '',
    @Filter varchar(10) = '0'
AS
    EXEC dbo.Proc_CommRCM '3', @LoginID, @Filter
GO
IF OBJECT_ID('dbo.PROC_RCMTradesData') IS NOT NULL DROP PROCEDURE dbo.PROC_RCMTradesData
GO
-- Trades of a segment (@Type an ExchSegment) for the RCM check: clsBusLogic.CommoditySummaries GetCommRCMTrds, clsBusLogic.TradesAndTurnover GetRCMData
-- (mdlReq_MCXNCDEX.M2MReportsAndRCM, mdlReq_xHawkEye.RCMAndSpanDetails); @Current / @History (the request's Filter and DataWithZero) are left unread:
-- the caller's values have no meaning the code states (which value picks today's or earlier trades).
CREATE PROCEDURE dbo.PROC_RCMTradesData
    @LoginID varchar(20) = '',
    @Type varchar(10) = '',
    @Current varchar(10) = '',
    @History varchar(10) = ''
AS
    EXEC dbo.Proc_CommRCM @Type, @LoginID, 0
GO
IF OBJECT_ID('dbo.Proc_AllClientPositionBodMCXSXCF') IS NOT NULL DROP PROCEDURE dbo.Proc_AllClientPositionBodMCXSXCF
GO
-- MCX-SX positions of the clients the login sees (@LoginID, or @USERCODE from the universal request; both blank every
-- client): @Segment C cash, F F&O; one client or ''; the universal request also names the underlying, option type, strike
-- and expiry (D2N, 0 all); @IsBOD 0 (end of day) keeps the positions still open. clsBusLogic.AllClientPositions getAllClientPositionMCXSXCF,
-- getAllClientPositionCFMCXSXUni (mdlReq_MCXSX).
CREATE PROCEDURE dbo.Proc_AllClientPositionBodMCXSXCF
    @Segment varchar(10) = '',
    @IsBOD smallint = 1,
    @LoginID varchar(20) = '',
    @ClientCode varchar(30) = '',
    @USERCODE varchar(20) = '',
    @ScripName varchar(50) = '',
    @OptionType varchar(5) = '',
    @StrikePrice bigint = 0,
    @Expiry bigint = 0
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Seg int
    SET @Seg = CASE WHEN @Segment = 'C' THEN 13 ELSE 14 END
    IF @LoginID = '' SET @LoginID = @USERCODE
    SELECT P.*, P.BuyAvgRate AS BuyPrice, P.SellAvgRate AS SellPrice, P.Category AS AZCat, P.BranchID AS BranchCode, 0 AS Haircut
    FROM dbo.vwCommPosition P
    WHERE dbo.LoginSeesClient(@LoginID, P.BranchID) = 1
      AND P.Seg = @Seg AND (@ClientCode = '' OR P.ClientCode = @ClientCode) AND (@ScripName = '' OR P.ScripName = @ScripName)
      AND (@OptionType = '' OR P.OptionType = @OptionType) AND (@StrikePrice = 0 OR P.StrikePrice = @StrikePrice)
      AND (@Expiry = 0 OR DATEDIFF(second, '1980-01-01', P.Expiry) = @Expiry) AND (@IsBOD = 1 OR P.NetQty <> 0)
    ORDER BY P.ClientCode, P.ScripName
END
GO
IF OBJECT_ID('dbo.Proc_AllClientPositionIntCFQTYMCXSX') IS NOT NULL DROP PROCEDURE dbo.Proc_AllClientPositionIntCFQTYMCXSX
GO
-- MCX-SX cash positions of every client in one scrip (@ScripName; @Segment F F&O): clsBusLogic.ScripWiseQtyAndBranchMargin GetAllClScripWiseMCXSXQtyData (mdlReq_MCXSX).
CREATE PROCEDURE dbo.Proc_AllClientPositionIntCFQTYMCXSX
    @Segment varchar(10) = '',
    @ScripName varchar(50) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommScripClients @Segment, @ScripName, @LoginID
GO
IF OBJECT_ID('dbo.PROC_IntScripWiseQtyMCXSX') IS NOT NULL DROP PROCEDURE dbo.PROC_IntScripWiseQtyMCXSX
GO
-- MCX-SX quantities per contract of one scrip (@ScripCode; @Segment C cash, F F&O): clsBusLogic.ScripQtyAndAnalysis GetMCXSXCashScripQty,
-- getMCXSXFNOScripQty (mdlReq_MCXSX).
CREATE PROCEDURE dbo.PROC_IntScripWiseQtyMCXSX
    @Segment varchar(10) = '',
    @ScripCode varchar(50) = '',
    @LoginID varchar(20) = ''
AS
    EXEC dbo.Proc_CommScripQty @Segment, @ScripCode, @LoginID
GO
IF OBJECT_ID('dbo.PROC_CommodityScripWiseQtyDetails') IS NOT NULL DROP PROCEDURE dbo.PROC_CommodityScripWiseQtyDetails
GO
-- The clients' commodity positions in one contract (@ScripName, @Expiry a D2N time; @Segment the exchange, '' MCX and
-- NCDEX): clsBusLogic.CommodityMarginsAndSpan GetCombinedScripWiseCommodityQtyDetails (mdlReq_MCXNCDEX.CombinedScripQty).
CREATE PROCEDURE dbo.PROC_CommodityScripWiseQtyDetails
    @ScripName varchar(50) = '',
    @Expiry varchar(20) = '0',
    @LoginID varchar(20) = '',
    @Segment varchar(10) = ''
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Segs varchar(60)
    DECLARE @Exp bigint
    SET @Segs = CASE WHEN ISNULL(@Segment, '') = '' THEN '4,6' ELSE dbo.fn_CommSegs(@Segment) END
    SET @Exp = CONVERT(bigint, ISNULL(NULLIF(@Expiry, ''), '0'))
    EXEC dbo.Proc_CommScripClients @Segs, @ScripName, @LoginID, @Exp
END
GO
IF OBJECT_ID('dbo.PROC_CurrencyScripWiseQtyDetails') IS NOT NULL DROP PROCEDURE dbo.PROC_CurrencyScripWiseQtyDetails
GO
-- The clients' currency positions in one contract (@Segment '' every currency segment): clsBusLogic.CommodityMarginsAndSpan
-- GetCombinedScripWiseCurrQtyDetails (mdlReq_MCXNCDEX.CombinedScripQty).
CREATE PROCEDURE dbo.PROC_CurrencyScripWiseQtyDetails
    @ScripName varchar(50) = '',
    @Expiry varchar(20) = '0',
    @LoginID varchar(20) = '',
    @Segment varchar(10) = ''
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Segs varchar(60)
    DECLARE @Exp bigint
    SET @Segs = CASE WHEN ISNULL(@Segment, '') = '' THEN '3,5,16' ELSE dbo.fn_CommSegs(@Segment) END
    SET @Exp = CONVERT(bigint, ISNULL(NULLIF(@Expiry, ''), '0'))
    EXEC dbo.Proc_CommScripClients @Segs, @ScripName, @LoginID, @Exp
END
GO
IF OBJECT_ID('dbo.Proc_ScripDetails') IS NOT NULL DROP PROCEDURE dbo.Proc_ScripDetails
GO
-- The clients' positions in one scrip (@SymbolSeries) of the cash (@Segment C) or F&O (F) segments, of one option type
-- (@OptType, blank all): clsBusLogic.ScripQtyAndAnalysis GetCashScripQtyDetail, GetMCXSXCashScripQtyDetail (mdlReq_MCXSX, mdlReq_xHawkEye.OpeningBalAndCombinedScrip).
CREATE PROCEDURE dbo.Proc_ScripDetails
    @OptType varchar(5) = '',
    @SymbolSeries varchar(60) = '',
    @Segment varchar(10) = '',
    @LoginID varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Segs varchar(60)
    SET @Segs = CASE WHEN @Segment = 'F' THEN '2,8,14' ELSE '0,1,13' END
    SELECT P.*, P.Category AS AZCat, P.BranchID AS BranchCode, 0 AS Haircut
    FROM dbo.vwCommPosition P
    WHERE dbo.LoginSeesClient(@LoginID, P.BranchID) = 1 AND CHARINDEX(',' + CONVERT(varchar(5), P.Seg) + ',', ',' + @Segs + ',') > 0
      AND (P.ScripName = @SymbolSeries OR P.SymbolSeries = @SymbolSeries OR P.ScripCode = @SymbolSeries)
      AND (LTRIM(RTRIM(ISNULL(@OptType, ''))) = '' OR P.OptionType = LTRIM(RTRIM(@OptType)))
    ORDER BY P.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_ScripDetailsNSEBSE') IS NOT NULL DROP PROCEDURE dbo.Proc_ScripDetailsNSEBSE
GO
-- The clients' positions in one scrip (@SymbolSeries) of the segment @Segment names, of one series (@Series, blank all):
-- clsBusLogic.ScripQtyAndAnalysis GetCashScripQtyDetail, GetMCXSXCashScripQtyDetail, GetScripAnalysisDetail (mdlReq_MCXSX, mdlReq_xHawkEye.OpeningBalAndCombinedScrip, .ScripAnalysisAndMktPosn).
CREATE PROCEDURE dbo.Proc_ScripDetailsNSEBSE
    @Series varchar(5) = '',
    @SymbolSeries varchar(60) = '',
    @Segment varchar(10) = '',
    @LoginID varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Segs varchar(60)
    SET @Segs = dbo.fn_CommSegs(@Segment)
    SELECT P.*, P.Category AS AZCat, P.BranchID AS BranchCode, 0 AS Haircut
    FROM dbo.vwCommPosition P
    WHERE dbo.LoginSeesClient(@LoginID, P.BranchID) = 1 AND CHARINDEX(',' + CONVERT(varchar(5), P.Seg) + ',', ',' + @Segs + ',') > 0
      AND (P.ScripName = @SymbolSeries OR P.SymbolSeries = @SymbolSeries OR P.ScripCode = @SymbolSeries)
      AND (LTRIM(RTRIM(ISNULL(@Series, ''))) = '' OR P.Series = LTRIM(RTRIM(@Series)))
    ORDER BY P.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_ScripWiseFNOQtyMCXSX') IS NOT NULL DROP PROCEDURE dbo.Proc_ScripWiseFNOQtyMCXSX
GO
-- MCX-SX F&O positions of one underlying (@SN) per client, filtered by the caller's SQL: @JOINSQL a join of EntityMaster
-- and the WHERE that opens the filter ('... AND ' or ' WHERE '), @whrClause the series, strike and expiry test on C.
-- clsBusLogic.ScripWiseQtyAndBranchMargin getScripWiseMCXSXFNOQty (mdlReq_MCXSX).
CREATE PROCEDURE dbo.Proc_ScripWiseFNOQtyMCXSX
    @SN varchar(50) = '',
    @whrClause varchar(1000) = '',
    @JOINSQL varchar(1000) = ''
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @sql varchar(4000)
    SET @sql = 'SELECT C.ClientCode, C.ClientName, C.BranchID, C.ScripName, C.SymbolSeries, C.Series, C.StrikePrice, C.Expiry, C.BOD, C.BuyQty, '
             + 'C.BuyAvgRate, C.SellQty, C.SellAvgRate, C.NetQty, C.LastRate, C.M2M FROM (SELECT * FROM dbo.vwCommPosition WHERE Seg = 14 AND ScripName = '''
             + REPLACE(@SN, '''', '''''') + ''') C ' + @JOINSQL + ' ' + @whrClause + ' ORDER BY C.ClientCode'
    EXEC (@sql)
END
GO
IF OBJECT_ID('dbo.PROC_ScripWiseMarginMCXSX') IS NOT NULL DROP PROCEDURE dbo.PROC_ScripWiseMarginMCXSX
GO
-- MCX-SX F&O margins per underlying: the total SPAN and exposure margin of its positions and the highest and lowest of one
-- client. clsBusLogic.FNOM2MSummaryAndScripMargin GetScripMarginMCXSX (mdlReq_MCXSX).
CREATE PROCEDURE dbo.PROC_ScripWiseMarginMCXSX
    @sLoginID varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.ScripName, P.ClientCode, SUM(P.SPANMgn) AS SPANMgn, SUM(P.ExposureMgn) AS ExposureMgn
    INTO #C
    FROM dbo.vwCommPosition P
    WHERE dbo.LoginSeesClient(@sLoginID, P.BranchID) = 1 AND P.Seg = 14
    GROUP BY P.ScripName, P.ClientCode
    SELECT ScripName, SUM(SPANMgn) AS SPANMgn, MAX(SPANMgn) AS SPANHigh, MIN(SPANMgn) AS SPANLow, SUM(ExposureMgn) AS ExposureMgn,
           MAX(ExposureMgn) AS ExposureHigh, MIN(ExposureMgn) AS ExposureLow
    FROM #C GROUP BY ScripName ORDER BY ScripName
END
GO
IF OBJECT_ID('dbo.PROC_ScripWiseClientMgnMCXSX') IS NOT NULL DROP PROCEDURE dbo.PROC_ScripWiseClientMgnMCXSX
GO
-- MCX-SX F&O margins of one underlying (@sScripName) per client, its highest and lowest contract's: clsBusLogic.FNOM2MSummaryAndScripMargin
-- GetScripClientMarginMCXSX (mdlReq_MCXSX).
CREATE PROCEDURE dbo.PROC_ScripWiseClientMgnMCXSX
    @sScripName varchar(50) = '',
    @LoginID varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.ClientCode, SUM(P.SPANMgn) AS SPANMgn, MAX(P.SPANMgn) AS SPANHigh, MIN(P.SPANMgn) AS SPANLow, SUM(P.ExposureMgn) AS ExposureMgn,
           MAX(P.ExposureMgn) AS ExposureHigh, MIN(P.ExposureMgn) AS ExposureLow
    FROM dbo.vwCommPosition P
    WHERE dbo.LoginSeesClient(@LoginID, P.BranchID) = 1 AND P.Seg = 14 AND P.ScripName = @sScripName
    GROUP BY P.ClientCode
    ORDER BY P.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_BanscripsMCXSX') IS NOT NULL DROP PROCEDURE dbo.Proc_BanscripsMCXSX
GO
-- F&O scrips in the ban period (FOBanScrips): @Segment All every one, Trd those the login's clients traded today on
-- MCX-SX F&O. clsBusLogic.BanAndIlliquidScrips GetBanScripsMCXSX (mdlReq_MCXSX).
CREATE PROCEDURE dbo.Proc_BanscripsMCXSX
    @Segment varchar(10) = '',
    @LoginID varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT B.Symbol AS ScripCode, B.Symbol AS ScripName
    FROM dbo.FOBanScrips B
    WHERE @Segment <> 'Trd' OR EXISTS (SELECT 1 FROM dbo.vwCommTrades T
                                       WHERE dbo.LoginSeesClient(@LoginID, T.BranchID) = 1 AND T.Seg = 14 AND T.ScripName = B.Symbol)
    ORDER BY B.Symbol
END
GO
IF OBJECT_ID('dbo.Proc_IlliquidscripsMCXSX') IS NOT NULL DROP PROCEDURE dbo.Proc_IlliquidscripsMCXSX
GO
-- MCX-SX scrips the exchange lists as illiquid (CommIlliquidScrips) of the cash (@Segment TN) or F&O segment that the
-- login's clients hold or traded: clsBusLogic.BanAndIlliquidScrips GetIlliquidScripsMCXSX (mdlReq_MCXSX, mdlReq_MoreReports).
CREATE PROCEDURE dbo.Proc_IlliquidscripsMCXSX
    @Segment varchar(10) = '',
    @LoginID varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT B.ScripCode, B.ScripName
    FROM dbo.CommIlliquidScrips B
    WHERE B.Segment = CASE WHEN @Segment IN ('TN', 'N', 'C', 'CM') THEN 'CM' ELSE 'FNO' END
      AND EXISTS (SELECT 1 FROM dbo.vwCommPosition P
                  WHERE dbo.LoginSeesClient(@LoginID, P.BranchID) = 1 AND P.Seg IN (13, 14) AND P.ScripName = B.ScripName)
    ORDER BY B.ScripName
END
GO
IF OBJECT_ID('dbo.Proc_BanscripsTradesMCXSX') IS NOT NULL DROP PROCEDURE dbo.Proc_BanscripsTradesMCXSX
GO
-- Today's MCX-SX F&O trades in scrips in the ban period: clsBusLogic.BanAndIlliquidScrips GetMCXSXBanScripsTrades (mdlReq_MCXSX).
CREATE PROCEDURE dbo.Proc_BanscripsTradesMCXSX
    @LoginID varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT T.*
    FROM dbo.vwCommTrades T
    WHERE dbo.LoginSeesClient(@LoginID, T.BranchID) = 1 AND T.Seg = 14 AND EXISTS (SELECT 1 FROM dbo.FOBanScrips B WHERE B.Symbol = T.ScripName)
    ORDER BY T.Tradetime
END
GO
IF OBJECT_ID('dbo.PROC_BanscripsummaryMCXSX') IS NOT NULL DROP PROCEDURE dbo.PROC_BanscripsummaryMCXSX
GO
-- The clients' MCX-SX F&O positions in scrips in the ban period with the market's open interest (ExchQty) and their share
-- of it; @Holding 1 keeps the open ones. clsBusLogic.BanAndIlliquidScrips MCXSXBanScripsummary (mdlReq_MCXSX).
CREATE PROCEDURE dbo.PROC_BanscripsummaryMCXSX
    @LoginID varchar(20) = '',
    @Holding int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.ClientCode, P.ScripCode, P.ScripCodeNSE AS ScripCodeNse, P.SymbolSeries, P.Exchange AS Exch, P.TerminalID, P.BOD, P.BuyQty,
           P.BuyAvgRate AS BuyPrice, P.SellQty, P.SellAvgRate AS Sellprice, P.NetQty, P.SellValue - P.BuyValue AS NetAmt, ISNULL(M.OpenInterest, 0) AS ExchQty,
           CASE WHEN ISNULL(M.OpenInterest, 0) = 0 THEN 0 ELSE ABS(P.NetQty) * 100 / M.OpenInterest END AS Perc
    FROM dbo.vwCommPosition P
    JOIN dbo.FOBanScrips B ON B.Symbol = P.ScripName
    LEFT JOIN dbo.CommPositionLimits M ON M.Seg = P.Seg AND M.ScripName = P.ScripName
    WHERE dbo.LoginSeesClient(@LoginID, P.BranchID) = 1 AND P.Seg = 14 AND (@Holding <> 1 OR P.NetQty <> 0)
    ORDER BY P.ClientCode, P.ScripName
END
GO
IF OBJECT_ID('dbo.Proc_LongShortMCXSX') IS NOT NULL DROP PROCEDURE dbo.Proc_LongShortMCXSX
GO
-- MCX-SX F&O open positions per client (@BranchCode the login) split into long and short futures, calls and puts, in
-- quantity and value; @Expiry a D2N time or 0; @ContractType FUT or OPT (blank both), with @ContractWise 1 one underlying.
-- clsBusLogic.MarketPositionAndCrossTrades GetMCXSXLongShortReport (mdlReq_MCXSX).
CREATE PROCEDURE dbo.Proc_LongShortMCXSX
    @BranchCode varchar(20) = '',
    @Expiry bigint = 0,
    @ContractWise int = 0,
    @ContractType varchar(10) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.ClientCode,
           SUM(CASE WHEN P.OptionType = '' AND P.NetQty > 0 THEN P.NetQty ELSE 0 END) AS LongFutures,
           SUM(CASE WHEN P.OptionType = '' AND P.NetQty > 0 THEN P.NetValue ELSE 0 END) AS LongFuturesAmt,
           SUM(CASE WHEN P.OptionType = '' AND P.NetQty < 0 THEN -P.NetQty ELSE 0 END) AS ShortFutures,
           SUM(CASE WHEN P.OptionType = '' AND P.NetQty < 0 THEN -P.NetValue ELSE 0 END) AS ShortFuturesAmt,
           SUM(CASE WHEN P.OptionType LIKE 'C%' AND P.NetQty > 0 THEN P.NetQty ELSE 0 END) AS LongCall,
           SUM(CASE WHEN P.OptionType LIKE 'C%' AND P.NetQty > 0 THEN P.NetValue ELSE 0 END) AS LongCall1,
           SUM(CASE WHEN P.OptionType LIKE 'C%' AND P.NetQty < 0 THEN -P.NetQty ELSE 0 END) AS ShortCall,
           SUM(CASE WHEN P.OptionType LIKE 'C%' AND P.NetQty < 0 THEN -P.NetValue ELSE 0 END) AS ShortCall1,
           SUM(CASE WHEN P.OptionType LIKE 'P%' AND P.NetQty > 0 THEN P.NetQty ELSE 0 END) AS LongPut,
           SUM(CASE WHEN P.OptionType LIKE 'P%' AND P.NetQty > 0 THEN P.NetValue ELSE 0 END) AS LongPutAmt,
           SUM(CASE WHEN P.OptionType LIKE 'P%' AND P.NetQty < 0 THEN -P.NetQty ELSE 0 END) AS ShortPut,
           SUM(CASE WHEN P.OptionType LIKE 'P%' AND P.NetQty < 0 THEN -P.NetValue ELSE 0 END) AS ShortPutAmt,
           SUM(P.NetQty) AS Net, SUM(P.NetValue) AS NetAmt
    FROM dbo.vwCommPosition P
    WHERE dbo.LoginSeesClient(@BranchCode, P.BranchID) = 1 AND P.Seg = 14 AND P.NetQty <> 0 AND (@Expiry = 0 OR DATEDIFF(second, '1980-01-01', P.Expiry) = @Expiry)
      AND (@ContractType = '' OR (@ContractWise = 1 AND P.ScripName = @ContractType)
           OR (@ContractWise <> 1 AND ((@ContractType LIKE 'FUT%' AND P.OptionType = '') OR (@ContractType LIKE 'OPT%' AND P.OptionType <> ''))))
    GROUP BY P.ClientCode
    ORDER BY P.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_LongShortScripMCXSX') IS NOT NULL DROP PROCEDURE dbo.Proc_LongShortScripMCXSX
GO
-- MCX-SX F&O open positions per underlying split into long and short futures, calls and puts: clsBusLogic.MarketPositionAndCrossTrades
-- GetLongShortScripMCXSXReport (mdlReq_MCXSX); @ContractType as Proc_LongShortMCXSX's.
CREATE PROCEDURE dbo.Proc_LongShortScripMCXSX
    @LoginID varchar(20) = '',
    @Expiry bigint = 0,
    @ContractWise int = 0,
    @ContractType varchar(10) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.ScripName AS ScripCodeNse,
           SUM(CASE WHEN P.OptionType = '' AND P.NetQty > 0 THEN P.NetQty ELSE 0 END) AS LongFutures,
           SUM(CASE WHEN P.OptionType = '' AND P.NetQty < 0 THEN -P.NetQty ELSE 0 END) AS ShortFutures,
           SUM(CASE WHEN P.OptionType LIKE 'C%' AND P.NetQty > 0 THEN P.NetQty ELSE 0 END) AS LongCall,
           SUM(CASE WHEN P.OptionType LIKE 'C%' AND P.NetQty < 0 THEN -P.NetQty ELSE 0 END) AS ShortCall,
           SUM(CASE WHEN P.OptionType LIKE 'P%' AND P.NetQty > 0 THEN P.NetQty ELSE 0 END) AS LongPut,
           SUM(CASE WHEN P.OptionType LIKE 'P%' AND P.NetQty < 0 THEN -P.NetQty ELSE 0 END) AS ShortPut,
           SUM(P.NetQty) AS Net
    FROM dbo.vwCommPosition P
    WHERE dbo.LoginSeesClient(@LoginID, P.BranchID) = 1 AND P.Seg = 14 AND P.NetQty <> 0 AND (@Expiry = 0 OR DATEDIFF(second, '1980-01-01', P.Expiry) = @Expiry)
      AND (@ContractType = '' OR (@ContractWise = 1 AND P.ScripName = @ContractType)
           OR (@ContractWise <> 1 AND ((@ContractType LIKE 'FUT%' AND P.OptionType = '') OR (@ContractType LIKE 'OPT%' AND P.OptionType <> ''))))
    GROUP BY P.ScripName
    ORDER BY P.ScripName
END
GO
IF OBJECT_ID('dbo.PROC_MarketWidePositionCurr') IS NOT NULL DROP PROCEDURE dbo.PROC_MarketWidePositionCurr
GO
-- Currency open positions per underlying against the market-wide position limit (CommPositionLimits MWPL) and the
-- market's open interest: clsBusLogic.NakedShortAndLanviraReports GetCurrMktWidePosnLimit (mdlReq_Currency.PosnLimitAndLatestSpan).
CREATE PROCEDURE dbo.PROC_MarketWidePositionCurr
    @LoginID varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.ScripName AS Symbol, SUM(ABS(P.NetQty)) AS TradeQty, SUM(ABS(P.NetValue)) AS TradeValue, MAX(ISNULL(M.OpenInterest, 0)) AS MWQty,
           MAX(ISNULL(M.MWPL, 0)) AS MWPL, CASE WHEN MAX(ISNULL(M.MWPL, 0)) = 0 THEN 0 ELSE SUM(ABS(P.NetQty)) * 100 / MAX(M.MWPL) END AS MWPLPerC
    FROM dbo.vwCommPosition P
    LEFT JOIN dbo.CommPositionLimits M ON M.Seg = P.Seg AND M.ScripName = P.ScripName
    WHERE dbo.LoginSeesClient(@LoginID, P.BranchID) = 1 AND P.Seg IN (3, 5, 16) AND P.NetQty <> 0
    GROUP BY P.ScripName
    ORDER BY P.ScripName
END
GO
IF OBJECT_ID('dbo.PROC_ClWiseMarketWidePositionCurr') IS NOT NULL DROP PROCEDURE dbo.PROC_ClWiseMarketWidePositionCurr
GO
-- Each client's currency open positions per underlying against the market-wide position limit: clsBusLogic.NakedShortAndLanviraReports
-- GetClWiseCurrMktWidePosnLimit (mdlReq_Currency.PosnLimitAndLatestSpan).
CREATE PROCEDURE dbo.PROC_ClWiseMarketWidePositionCurr
    @LoginID varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.ClientCode, P.ScripName AS Symbol, SUM(ABS(P.NetQty)) AS TradeQty, SUM(ABS(P.NetValue)) AS TradeValue, MAX(ISNULL(M.OpenInterest, 0)) AS MWQty,
           MAX(ISNULL(M.MWPL, 0)) AS MWPL, CASE WHEN MAX(ISNULL(M.MWPL, 0)) = 0 THEN 0 ELSE SUM(ABS(P.NetQty)) * 100 / MAX(M.MWPL) END AS MWPLPerC
    FROM dbo.vwCommPosition P
    LEFT JOIN dbo.CommPositionLimits M ON M.Seg = P.Seg AND M.ScripName = P.ScripName
    WHERE dbo.LoginSeesClient(@LoginID, P.BranchID) = 1 AND P.Seg IN (3, 5, 16) AND P.NetQty <> 0
    GROUP BY P.ClientCode, P.ScripName
    ORDER BY P.ClientCode, P.ScripName
END
GO
IF OBJECT_ID('dbo.Proc_CommArbriTage3') IS NOT NULL DROP PROCEDURE dbo.Proc_CommArbriTage3
GO
-- Each client's commodity positions of an underlying on both exchanges (MCX near and far expiries, NCDEX) with the margins
-- and booked M2M of each (@iView 1 the clients holding both sides): clsBusLogic.CurrencySummaryAndArbitrage GetCommArbitrageRep3Data (mdlReq_MCXNCDEX.MarginAndBackOffice).
CREATE PROCEDURE dbo.Proc_CommArbriTage3
    @iView varchar(10) = '0'
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.ClientCode, MAX(P.DealerCode) AS DealerName, P.ScripName AS SymbolSeries, MAX(P.ScripCodeNSE) AS ScripCodeNSE, SUM(P.BOD) AS BOD,
           SUM(CASE WHEN P.Seg = 4 AND P.Expiry = (SELECT MIN(X.Expiry) FROM dbo.vwCommPosition X WHERE X.Seg = 4 AND X.ScripName = P.ScripName) THEN P.NetQty ELSE 0 END) AS NearFNO,
           SUM(CASE WHEN P.Seg = 4 AND P.Expiry > (SELECT MIN(X.Expiry) FROM dbo.vwCommPosition X WHERE X.Seg = 4 AND X.ScripName = P.ScripName) THEN P.NetQty ELSE 0 END) AS FarFNO,
           SUM(CASE WHEN P.Seg = 6 THEN P.NetQty ELSE 0 END) AS BSEQty, 0 AS CurrFNO, SUM(P.NetQty) AS NetQty,
           SUM(CASE WHEN P.Seg = 4 THEN P.SPANMgn + P.ExposureMgn ELSE 0 END) AS MCXMgn, SUM(CASE WHEN P.Seg = 6 THEN P.SPANMgn + P.ExposureMgn ELSE 0 END) AS NCDEXMgn,
           SUM(P.Booked) AS BkdM2M, SUM(P.Booked) AS Booked, SUM(P.M2M) AS M2M, SUM(P.Booked) AS BKDM2MExpense, SUM(P.M2M) AS PNLExpense,
           SUM(P.M2M) AS TotalExpense, 0 AS Expense, 0 AS Latency
    FROM dbo.vwCommPosition P
    WHERE P.Seg IN (4, 6)
    GROUP BY P.ClientCode, P.ScripName
    HAVING @iView <> '1' OR (SUM(CASE WHEN P.Seg = 4 THEN 1 ELSE 0 END) > 0 AND SUM(CASE WHEN P.Seg = 6 THEN 1 ELSE 0 END) > 0)
    ORDER BY P.ClientCode, P.ScripName
END
GO
IF OBJECT_ID('dbo.Proc_CommArbitage3Details') IS NOT NULL DROP PROCEDURE dbo.Proc_CommArbitage3Details
GO
-- The arbitrage report 3 of the clients of one dealer (@DealerID): clsBusLogic.CurrencySummaryAndArbitrage GetCommArbitrageRep3Details (mdlReq_MCXNCDEX.MarginAndBackOffice).
CREATE PROCEDURE dbo.Proc_CommArbitage3Details
    @DealerID varchar(30) = '',
    @iView varchar(10) = '0'
AS
BEGIN
    SET NOCOUNT ON
    CREATE TABLE #A (ClientCode varchar(20), DealerName varchar(20), SymbolSeries varchar(60), ScripCodeNSE varchar(50), BOD float, NearFNO float,
                     FarFNO float, BSEQty float, CurrFNO float, NetQty float, MCXMgn float, NCDEXMgn float, BkdM2M float, Booked float, M2M float,
                     BKDM2MExpense float, PNLExpense float, TotalExpense float, Expense float, Latency float)
    INSERT INTO #A EXEC dbo.Proc_CommArbriTage3 @iView
    SELECT * FROM #A WHERE @DealerID = '' OR DealerName = @DealerID ORDER BY ClientCode, SymbolSeries
END
GO
IF OBJECT_ID('dbo.PROC_CommodityITMOTM') IS NOT NULL DROP PROCEDURE dbo.PROC_CommodityITMOTM
GO
-- Commodity option positions with the underlying's price (its future's close in the SPAN file), in or out of the money and
-- by how many ticks (@TickValue the tick, 0 one rupee); @Option 1 in the money only, 2 out only; @ExpiryOption 1 one expiry
-- (@Expiry D2N); @Exchange the exchange ('' all). clsBusLogic.PledgeHistoryAndPMLA GetCommITMOTM (mdlReq_MCXNCDEX.NCDEXClientPosnBOD).
CREATE PROCEDURE dbo.PROC_CommodityITMOTM
    @LoginID varchar(20) = '',
    @TickValue int = 0,
    @Option int = 0,
    @ExpiryOption int = 0,
    @Expiry int = 0,
    @Exchange varchar(10) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.ClientCode, P.ClientName, P.BranchID, P.Exchange, P.ScripName, P.SymbolSeries, P.OptionType, P.StrikePrice, P.Expiry, P.NetQty,
           P.LastRate AS Premium, ISNULL(U.ClosePrice, 0) AS UnderlyingPrice,
           CASE WHEN (P.OptionType LIKE 'C%' AND ISNULL(U.ClosePrice, 0) > P.StrikePrice) OR (P.OptionType LIKE 'P%' AND ISNULL(U.ClosePrice, 0) < P.StrikePrice)
                THEN 'ITM' ELSE 'OTM' END AS Moneyness,
           ABS(ISNULL(U.ClosePrice, 0) - P.StrikePrice) / CASE WHEN @TickValue > 0 THEN @TickValue ELSE 1 END AS Ticks
    INTO #I
    FROM dbo.vwCommPosition P
    LEFT JOIN (SELECT Seg, ScripName, MAX(ClosePrice) AS ClosePrice FROM dbo.vwCommSpan GROUP BY Seg, ScripName) U ON U.Seg = P.Seg AND U.ScripName = P.ScripName
    WHERE dbo.LoginSeesClient(@LoginID, P.BranchID) = 1 AND P.Seg IN (4, 6, 12, 15) AND P.OptionType <> '' AND P.NetQty <> 0 AND (ISNULL(@Exchange, '') = '' OR P.Exchange = @Exchange)
      AND (@ExpiryOption <> 1 OR DATEDIFF(second, '1980-01-01', P.Expiry) = @Expiry)
    SELECT * FROM #I WHERE @Option = 0 OR (@Option = 1 AND Moneyness = 'ITM') OR (@Option = 2 AND Moneyness = 'OTM') ORDER BY ClientCode, ScripName
END
GO
IF OBJECT_ID('dbo.Proc_AllSegmentCombined') IS NOT NULL DROP PROCEDURE dbo.Proc_AllSegmentCombined
GO
-- Each client's day over every segment (one client or ''): ledger per exchange (BO*), M2M and SPAN, exposure and total
-- margin now and at the start of the day per segment (NSE cash 0, F&O 2, currency 3, MCX 4, MCX currency 5, NCDEX 6).
-- clsBusLogic.CommodityPositions GetAllSegmentCombined (mdlReq_MCXNCDEX.AllClientPosnAndTrades).
CREATE PROCEDURE dbo.Proc_AllSegmentCombined
    @ClientCode varchar(30) = '',
    @LoginID varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT S.ClientCode, MAX(S.BranchID) AS BranchCode, MAX(S.BranchName) AS BranchName, MAX(ISNULL(C.SubBrokerCode, '')) AS SubBrkrcode,
           MAX(S.FamilyCode) AS FamilyCode, MAX(S.FamilyCode) AS FamilyName,
           SUM(CASE WHEN S.Seg = 0 THEN S.LedBal ELSE 0 END) AS BOCash, SUM(CASE WHEN S.Seg = 2 THEN S.LedBal ELSE 0 END) AS BOfno,
           SUM(CASE WHEN S.Seg = 3 THEN S.LedBal ELSE 0 END) AS BOCurrency, SUM(CASE WHEN S.Seg = 4 THEN S.LedBal ELSE 0 END) AS BOMCX,
           SUM(CASE WHEN S.Seg = 6 THEN S.LedBal ELSE 0 END) AS BONCDEX, SUM(CASE WHEN S.Seg = 5 THEN S.LedBal ELSE 0 END) AS BOMCXCurr,
           SUM(CASE WHEN S.Seg = 0 THEN S.BuyValue ELSE 0 END) AS BuyValueCash, SUM(CASE WHEN S.Seg = 0 THEN S.SellValue ELSE 0 END) AS SellValueCash,
           SUM(CASE WHEN S.Seg = 0 THEN S.M2M ELSE 0 END) AS NSECASHM2MBKD, SUM(CASE WHEN S.Seg = 2 THEN S.M2M ELSE 0 END) AS NSEFNOM2MBKD,
           SUM(CASE WHEN S.Seg = 3 THEN S.M2M ELSE 0 END) AS NSECURRM2MBKD, SUM(CASE WHEN S.Seg = 4 THEN S.M2M ELSE 0 END) AS MCXM2MBKD,
           SUM(CASE WHEN S.Seg = 5 THEN S.M2M ELSE 0 END) AS MCXCURRM2MBKD, SUM(CASE WHEN S.Seg = 6 THEN S.M2M ELSE 0 END) AS NCDEXM2MBKD,
           SUM(CASE WHEN S.Seg = 2 THEN S.SPANMgn ELSE 0 END) AS SPNMgnFNO, SUM(CASE WHEN S.Seg = 3 THEN S.SPANMgn ELSE 0 END) AS SPNMgnNSECurr,
           SUM(CASE WHEN S.Seg = 4 THEN S.SPANMgn ELSE 0 END) AS SPNMgnMCX, SUM(CASE WHEN S.Seg = 5 THEN S.SPANMgn ELSE 0 END) AS SPNMgnMCXCurr,
           SUM(CASE WHEN S.Seg = 6 THEN S.SPANMgn ELSE 0 END) AS SPNMgnNCDEX, SUM(CASE WHEN S.Seg = 2 THEN S.ExposureMgn ELSE 0 END) AS ExpMgnFNO,
           SUM(CASE WHEN S.Seg = 3 THEN S.ExposureMgn ELSE 0 END) AS ExpMgnNSECurr, SUM(CASE WHEN S.Seg = 4 THEN S.ExposureMgn ELSE 0 END) AS ExpMgnMCX,
           SUM(CASE WHEN S.Seg = 5 THEN S.ExposureMgn ELSE 0 END) AS ExpMgnMCXCurr, SUM(CASE WHEN S.Seg = 6 THEN S.ExposureMgn ELSE 0 END) AS ExpMgnNCDEX,
           SUM(CASE WHEN S.Seg = 2 THEN S.TotalMgn ELSE 0 END) AS TotalMgnFNO, SUM(CASE WHEN S.Seg = 3 THEN S.TotalMgn ELSE 0 END) AS TotalMgnNSECurr,
           SUM(CASE WHEN S.Seg = 4 THEN S.TotalMgn ELSE 0 END) AS TotalMgnMCX, SUM(CASE WHEN S.Seg = 5 THEN S.TotalMgn ELSE 0 END) AS TotalMgnMCXCurr,
           SUM(CASE WHEN S.Seg = 6 THEN S.TotalMgn ELSE 0 END) AS TotalMgnNCDEX, SUM(CASE WHEN S.Seg = 2 THEN S.InitSPANMgn ELSE 0 END) AS InitSpnMgnFNO,
           SUM(CASE WHEN S.Seg = 4 THEN S.InitSPANMgn ELSE 0 END) AS InitSpnMgnMCX, SUM(CASE WHEN S.Seg = 6 THEN S.InitSPANMgn ELSE 0 END) AS InitSpnMgnNCDEX,
           SUM(CASE WHEN S.Seg = 2 THEN S.OptBuyPrem ELSE 0 END) AS OptBuyPremFNO, SUM(CASE WHEN S.Seg = 2 THEN S.OptSellPrem ELSE 0 END) AS OptShortPremFNO,
           SUM(CASE WHEN S.Seg = 2 THEN S.OptMTM ELSE 0 END) AS OptMTMFNO, SUM(CASE WHEN S.Seg = 3 THEN S.OptMTM ELSE 0 END) AS OptMTMCurr,
           SUM(S.ChequeRecd) AS ChequeReceived
    FROM dbo.vwCommClientSumm S
    LEFT JOIN dbo.CUSTOMERMASTER C ON C.ClientCode = S.ClientCode
    WHERE dbo.LoginSeesClient(@LoginID, S.BranchID) = 1 AND (@ClientCode = '' OR S.ClientCode = @ClientCode)
    GROUP BY S.ClientCode
    ORDER BY S.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_CommBackOffice') IS NOT NULL DROP PROCEDURE dbo.Proc_CommBackOffice
GO
-- A client's back-office ledger (Ledger) of one segment (EQUITY, COMMODITY; '' every one) and exchange (@Exchange, '' all):
-- one row per voucher with its debit, credit and running balance. Shared by the three back-office detail procedures.
CREATE PROCEDURE dbo.Proc_CommBackOffice
    @Segment varchar(10) = '',
    @LoginID varchar(20) = '',
    @ClientCode varchar(30) = '',
    @Exchange varchar(10) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT G.ClientCode, ISNULL(G.Exchange, '') AS Exchange, G.VoucherDate AS Datadt, CASE WHEN G.DrCr = 'D' THEN G.Amount ELSE 0 END AS DrAmount,
           CASE WHEN G.DrCr = 'C' THEN G.Amount ELSE 0 END AS CrAmount, G.DrCr,
           (SELECT SUM(CASE WHEN X.DrCr = 'C' THEN X.Amount ELSE -X.Amount END) FROM dbo.Ledger X
            WHERE X.ClientCode = G.ClientCode AND X.Segment = G.Segment AND ISNULL(X.Exchange, '') = ISNULL(G.Exchange, '') AND X.VoucherDate <= G.VoucherDate) AS NetAmount,
           G.Segment AS LedgerNo, ISNULL(G.Narration, '') AS Remarks, '' AS Filler1, '' AS Filler2
    FROM dbo.Ledger G
    JOIN dbo.CUSTOMERMASTER C ON C.ClientCode = G.ClientCode
    WHERE dbo.LoginSeesClient(@LoginID, C.BranchID) = 1 AND G.ClientCode = @ClientCode AND (@Segment = '' OR G.Segment = @Segment) AND (ISNULL(@Exchange, '') = '' OR G.Exchange = @Exchange)
    ORDER BY G.VoucherDate
END
GO
IF OBJECT_ID('dbo.PROC_ClientBackOFFICEDetails') IS NOT NULL DROP PROCEDURE dbo.PROC_ClientBackOFFICEDetails
GO
-- A client's equity ledger: clsBusLogic.MaalPhodoAndExchangeSummaries GetClientBackOfficeDetails, equity (mdlReq_MCXNCDEX.MarginAndBackOffice, mdlReq_xHawkEye.ExchangeSummaryAndBackOffice).
CREATE PROCEDURE dbo.PROC_ClientBackOFFICEDetails
    @LoginID varchar(20) = '',
    @ClienTCode varchar(30) = '',
    @Exchange varchar(10) = ''
AS
    EXEC dbo.Proc_CommBackOffice 'EQUITY', @LoginID, @ClienTCode, @Exchange
GO
IF OBJECT_ID('dbo.PROC_CommodityClientBackOFFICEDetails') IS NOT NULL DROP PROCEDURE dbo.PROC_CommodityClientBackOFFICEDetails
GO
-- A client's commodity ledger: clsBusLogic.MaalPhodoAndExchangeSummaries GetClientBackOfficeDetails, commodity (mdlReq_MCXNCDEX.MarginAndBackOffice, mdlReq_xHawkEye.ExchangeSummaryAndBackOffice).
CREATE PROCEDURE dbo.PROC_CommodityClientBackOFFICEDetails
    @LoginID varchar(20) = '',
    @ClienTCode varchar(30) = '',
    @Exchange varchar(10) = ''
AS
    EXEC dbo.Proc_CommBackOffice 'COMMODITY', @LoginID, @ClienTCode, @Exchange
GO
IF OBJECT_ID('dbo.PROC_NDFCClientBackOFFICEDetails') IS NOT NULL DROP PROCEDURE dbo.PROC_NDFCClientBackOFFICEDetails
GO
-- A client's ledger of every segment (NDFC): clsBusLogic.MaalPhodoAndExchangeSummaries GetClientBackOfficeDetails, NDFC (mdlReq_MCXNCDEX.MarginAndBackOffice, mdlReq_xHawkEye.ExchangeSummaryAndBackOffice).
CREATE PROCEDURE dbo.PROC_NDFCClientBackOFFICEDetails
    @LoginID varchar(20) = '',
    @ClienTCode varchar(30) = '',
    @Exchange varchar(10) = ''
AS
    EXEC dbo.Proc_CommBackOffice '', @LoginID, @ClienTCode, @Exchange
GO
IF OBJECT_ID('dbo.PROC_NCDEXDELIVERYLIST') IS NOT NULL DROP PROCEDURE dbo.PROC_NCDEXDELIVERYLIST
GO
-- The NCDEX contracts in their delivery intention period (the five days up to expiry) from the NCDEX scrip master, Expiry
-- and the intention dates as D2N times: clsBusLogic.CommoditySummaries GetNCDEXDeliveryList (mdlReq_MCXNCDEX.M2MReportsAndRCM).
CREATE PROCEDURE dbo.PROC_NCDEXDELIVERYLIST
AS
BEGIN
    SET NOCOUNT ON
    SELECT S.ScripCode, ISNULL(S.Name, '') AS ScripName, CASE WHEN ISNULL(S.CPType, '') = '' THEN 'FUT' ELSE 'OPT' END AS TypeOfContract,
           S.Expiry, S.Expiry - 5 * 86400 AS IntentionStartDt, S.Expiry AS IntentionEndDt
    FROM dbo.ScripMasterNCDEX S
    WHERE S.Expiry > 0 AND dbo.ntod(S.Expiry) >= CONVERT(datetime, CONVERT(varchar(10), GETDATE(), 112), 112)
      AND DATEADD(day, -5, dbo.ntod(S.Expiry)) <= GETDATE()
    ORDER BY S.Expiry, S.Name
END
GO
IF OBJECT_ID('dbo.Proc_getLatestSpan') IS NOT NULL DROP PROCEDURE dbo.Proc_getLatestSpan
GO
-- The last SPAN file uploaded of a segment (UploadFileName; @Seg 6 NCDEX, 4 MCX, 5 MCX currency, 3 NSE currency, else the
-- NCDEX one): FName and DataDt. clsBusLogic.MarginCalcAndShortfall GetNCDEXSPANFileName (mdlReq_MCXNCDEX.NCDEXSpanAndShortfall).
CREATE PROCEDURE dbo.Proc_getLatestSpan
    @Seg int = 6
AS
BEGIN
    SET NOCOUNT ON
    SELECT TOP 1 FType, FName, DataDt FROM dbo.UploadFileName
    WHERE FType = CASE @Seg WHEN 4 THEN 'SPANMCX' WHEN 5 THEN 'SPANMCXCurr' WHEN 3 THEN 'SPANNSECurr' ELSE 'SPANNCDEX' END
    ORDER BY DataDt DESC
END
GO
IF OBJECT_ID('dbo.PROC_PERCENTAGE') IS NOT NULL DROP PROCEDURE dbo.PROC_PERCENTAGE
GO
-- The last NSE F&O percentage file uploaded (UploadFileName FType PERCENTAGE); its name is read as FType.
-- clsBusLogic.MarginCalcAndShortfall GetPercentage (mdlReq_MCXNCDEX.NCDEXSpanAndShortfall).
CREATE PROCEDURE dbo.PROC_PERCENTAGE
AS
BEGIN
    SET NOCOUNT ON
    SELECT TOP 1 FName AS FType, DataDt FROM dbo.UploadFileName WHERE FType = 'PERCENTAGE' ORDER BY DataDt DESC
END
GO
IF OBJECT_ID('dbo.Proc_GETFileImportRights') IS NOT NULL DROP PROCEDURE dbo.Proc_GETFileImportRights
GO
-- The files of one group (@FileGroup) a server user may import (FileImport; any user of ServerUsers), of the segments
-- @Segment lists (ExchSegment numbers, '1,3'; '' or -1 all), in their order: frmFileImport PopulateGrid, PopulateGridNew.
CREATE PROCEDURE dbo.Proc_GETFileImportRights
    @Loginid varchar(20) = '',
    @FileGroup varchar(50) = '',
    @Segment varchar(10) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT F.FileType, F.Extensions, F.FileName, F.TableName, F.Description, F.IgnoreFirstLine, F.Separator, F.Segment, F.PreSP, F.PostSP,
           F.IgnoreFooter, F.Fields, F.DBName
    FROM dbo.FileImport F
    WHERE F.FileGroup = @FileGroup
      AND (ISNULL(@Segment, '') IN ('', '-1') OR CHARINDEX(',' + CONVERT(varchar(10), F.Segment) + ',', ',' + @Segment + ',') > 0)
      AND EXISTS (SELECT 1 FROM dbo.ServerUsers U WHERE U.LoginID = @Loginid)
    ORDER BY F.sequence, F.FileType
END
GO
