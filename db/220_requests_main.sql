-- The client program's main reports over the socket (004 mdlReq_xHawkEye*.vb through 005 clsBusLogic.N.vb): the tables
-- only these requests use, then their procedures. Positions, trades, margins and turnover are computed from the core
-- tables of db/001_tables.sql (trades, client master, BOD positions, scrip masters, SPAN and exposure margins).
-- Loaded by the SQL Server stand-in (stubs/SqlServer) at start, in file-name order, batch by batch (GO).

IF OBJECT_ID('dbo.ContextMenuRights') IS NOT NULL DROP TABLE dbo.ContextMenuRights
GO
-- The client's report grids and the context-menu items each offers (Rights, items separated by "|").
CREATE TABLE dbo.ContextMenuRights (
    ReportName varchar(100) NOT NULL PRIMARY KEY,
    Rights varchar(500) NULL
)
GO
INSERT INTO dbo.ContextMenuRights (ReportName, Rights) VALUES ('ClientPosition', 'Trades|Remarks|Ledger')
GO
INSERT INTO dbo.ContextMenuRights (ReportName, Rights) VALUES ('TradeBook', 'Remarks')
GO
IF OBJECT_ID('dbo.RiskAlerts') IS NOT NULL DROP TABLE dbo.RiskAlerts
GO
-- The alert levels the client's users keep (PROC_AmdAlerts): Seg an ExchSegment, percentages of margin use.
CREATE TABLE dbo.RiskAlerts (
    Srno int NOT NULL PRIMARY KEY,
    Alert varchar(100) NULL,
    Type varchar(100) NULL,
    BasePerc varchar(20) NULL,
    IncPerc varchar(20) NULL,
    EmailPerc varchar(20) NULL,
    TickerText varchar(500) NULL,
    PopupText varchar(500) NULL,
    SoundText varchar(500) NULL,
    EmailFile varchar(500) NULL,
    Ticker int NOT NULL DEFAULT 0,
    Popup int NOT NULL DEFAULT 0,
    Sound int NOT NULL DEFAULT 0,
    Email int NOT NULL DEFAULT 0,
    Seg int NOT NULL DEFAULT 0
)
GO

IF OBJECT_ID('dbo.fn_MainSeg') IS NOT NULL DROP FUNCTION dbo.fn_MainSeg
GO
-- 1 when a row of segment @Seg (ExchSegment), exchange @Exch and type @ExchType is of the segment a request names: ''
-- or ALL for every segment, else the ExchSegment number, Exch + ExchType ('NC', 'ND', ...) or the name (NSECASH, FO, ...).
CREATE FUNCTION dbo.fn_MainSeg (@Segment varchar(20), @Seg int, @Exch varchar(2), @ExchType varchar(2))
RETURNS int
AS
BEGIN
    IF @Segment IS NULL OR @Segment = '' OR UPPER(@Segment) = 'ALL' RETURN 1
    IF @Segment = CONVERT(varchar(5), @Seg) OR UPPER(@Segment) = @Exch + '' + @ExchType RETURN 1
    IF UPPER(@Segment) IN ('CASH', 'CM', 'EQ') AND @ExchType = 'C' RETURN 1
    IF UPPER(@Segment) IN ('FO', 'FNO', 'F&O', 'DERIVATIVES') AND @ExchType = 'D' RETURN 1
    IF UPPER(@Segment) IN ('CURR', 'CURRENCY', 'CDS') AND @ExchType = 'U' RETURN 1
    IF UPPER(@Segment) IN ('COMM', 'COMMODITY') AND @ExchType IN ('M', 'X') RETURN 1
    IF UPPER(@Segment) IN ('NSECASH', 'N') AND @Seg = 0 RETURN 1
    IF UPPER(@Segment) IN ('BSECASH', 'B') AND @Seg = 1 RETURN 1
    IF UPPER(@Segment) = 'NB' AND @Seg IN (0, 1) RETURN 1
    IF UPPER(@Segment) IN ('F', 'CFN') AND @ExchType = 'D' RETURN 1
    IF UPPER(@Segment) IN ('NSEFO', 'NSEFNO') AND @Seg = 2 RETURN 1
    IF UPPER(@Segment) IN ('BSEFO', 'BSEFNO') AND @Seg = 8 RETURN 1
    IF UPPER(@Segment) = 'MCX' AND @Seg = 4 RETURN 1
    IF UPPER(@Segment) = 'NCDEX' AND @Seg = 6 RETURN 1
    RETURN 0
END
GO
IF OBJECT_ID('dbo.vwMainLoginClients') IS NOT NULL DROP VIEW dbo.vwMainLoginClients
GO
-- The clients each login of the client program sees: all of them for a head-office login, else its branch's (LoginMaster).
CREATE VIEW dbo.vwMainLoginClients AS
SELECT L.LoginID, C.ClientCode FROM dbo.LoginMaster L JOIN dbo.CUSTOMERMASTER C ON L.ISHO = 1 OR C.BranchID = L.BranchID OR C.BranchID = L.LoginID
GO
IF OBJECT_ID('dbo.vwMainClients') IS NOT NULL DROP VIEW dbo.vwMainClients
GO
-- The client master with its branch's name (EntityMaster) and its ledger balance (credit positive) per segment.
CREATE VIEW dbo.vwMainClients AS
SELECT C.ClientCode, ISNULL(C.ClientName, '') AS ClientName, ISNULL(C.BranchID, '') AS BranchID, ISNULL(E.EntityName, ISNULL(C.BranchID, '')) AS BranchName,
       ISNULL(C.GroupCode, '') AS GroupCode, ISNULL(C.FamilyCode, '') AS FamilyCode, ISNULL(C.DealerCode, '') AS DealerCode,
       ISNULL(C.SubBrokerCode, '') AS SubBrokerCode, ISNULL(C.ProductCode, 1) AS ProductCode, ISNULL(C.ExposureLimit, 0) AS ExposureLimit,
       ISNULL(C.MarginLimit, 0) AS MarginLimit,
       ISNULL((SELECT SUM(CASE WHEN L.DrCr = 'C' THEN L.Amount ELSE -L.Amount END) FROM dbo.Ledger L WHERE L.ClientCode = C.ClientCode AND L.Segment = 'EQUITY'), 0) AS LedgerBal,
       ISNULL((SELECT SUM(CASE WHEN L.DrCr = 'C' THEN L.Amount ELSE -L.Amount END) FROM dbo.Ledger L WHERE L.ClientCode = C.ClientCode AND L.Segment = 'COMMODITY'), 0) AS CommLedgerBal
FROM dbo.CUSTOMERMASTER C LEFT JOIN dbo.EntityMaster E ON E.EntityId = C.BranchID
GO
IF OBJECT_ID('dbo.vwMainTrades') IS NOT NULL DROP VIEW dbo.vwMainTrades
GO
-- Every trade with the names the trade reports read: Expiry as text ('' for cash), the NSE symbol as ScripCodeNse.
CREATE VIEW dbo.vwMainTrades AS
SELECT T.TradeID, T.Seg, T.Exch, T.ExchType, T.ClientCode, ISNULL(T.BranchID, '') AS BranchID, ISNULL(T.ScripCode, '') AS ScripCode,
       ISNULL(T.Symbol, '') AS ScripCodeNse, ISNULL(T.Symbol, '') + '' + ISNULL(T.Series, '') AS SymbolSeries, ISNULL(T.Series, '') AS Series,
       ISNULL(T.InstType, '') AS Inst, T.BuySell AS Buysell, T.Qty AS TradeQty, T.Rate AS TrdPrice, T.Value AS TradeValue,
       ISNULL(T.OrderNo, '0') AS OrderNo, ISNULL(T.TradeTime, T.TradeDate) AS Ordertime, ISNULL(T.TradeNo, '0') AS TradeNo,
       ISNULL(T.TerminalID, '0') AS TerminalID, ISNULL(T.DealerID, '') AS DealerID, T.StrikePrice, T.OptionType, T.Expiry AS ExpiryN,
       CASE WHEN T.Expiry = 0 THEN '' ELSE CONVERT(varchar(20), dbo.ntod(T.Expiry), 120) END AS Expiry,
       ISNULL(T.TradeTime, T.TradeDate) AS Tradetime, T.TradeDate,
       CASE T.Exch WHEN 'N' THEN 'NSE' WHEN 'B' THEN 'BSE' WHEN 'M' THEN 'MCX' ELSE T.Exch END AS Exchange,
       T.Exch + '' + T.ExchType AS Segment, ISNULL(T.TradeTime, T.TradeDate) AS TradedTime, ISNULL(C.ClientName, '') AS ClientName,
       ISNULL(C.BranchName, '') AS BranchName, ISNULL(C.BranchID, '') AS Branch, ISNULL(C.FamilyCode, '') AS FamilyCode
FROM dbo.Trades T LEFT JOIN dbo.vwMainClients C ON C.ClientCode = T.ClientCode
GO
IF OBJECT_ID('dbo.vwMainPosnSum') IS NOT NULL DROP VIEW dbo.vwMainPosnSum
GO
-- Each client's position per contract: the BOD (ClientPositionDaily) and the day's buys and sells (Trades).
CREATE VIEW dbo.vwMainPosnSum AS
SELECT P.ClientCode, P.Seg, P.Exch, P.ExchType, P.ScripCode, MAX(P.Symbol) AS Symbol, MAX(P.Series) AS Series, MAX(P.Inst) AS Inst,
       P.Expiry, P.StrikePrice, P.OptionType, SUM(P.BOD) AS BOD, SUM(P.BODValue) AS BODValue, SUM(P.BuyQty) AS BuyQty,
       SUM(P.BuyValue) AS BuyValue, SUM(P.SellQty) AS SellQty, SUM(P.SellValue) AS SellValue, MAX(P.TerminalID) AS TerminalID
FROM (SELECT ClientCode, Seg, ISNULL(Exch, '') AS Exch, ISNULL(ExchType, '') AS ExchType, ISNULL(ScripCode, '') AS ScripCode,
             ISNULL(ScripCodeNse, '') AS Symbol, ISNULL(Series, '') AS Series, '' AS Inst, ISNULL(Expiry, 0) AS Expiry,
             ISNULL(StrikePrice, 0) AS StrikePrice, ISNULL(OptionType, '') AS OptionType, ISNULL(NetQty, 0) AS BOD,
             ISNULL(NetQty, 0) * ISNULL(Rate, 0) AS BODValue, 0 AS BuyQty, 0 AS BuyValue, 0 AS SellQty, 0 AS SellValue, '' AS TerminalID
      FROM dbo.ClientPositionDaily
      UNION ALL
      SELECT ClientCode, Seg, Exch, ExchType, ISNULL(ScripCode, ''), ISNULL(Symbol, ''), ISNULL(Series, ''), ISNULL(InstType, ''), Expiry,
             StrikePrice, OptionType, 0, 0, CASE WHEN BuySell = 'B' THEN Qty ELSE 0 END, CASE WHEN BuySell = 'B' THEN Value ELSE 0 END,
             CASE WHEN BuySell = 'S' THEN Qty ELSE 0 END, CASE WHEN BuySell = 'S' THEN Value ELSE 0 END, ISNULL(TerminalID, '')
      FROM dbo.Trades) P
GROUP BY P.ClientCode, P.Seg, P.Exch, P.ExchType, P.ScripCode, P.Expiry, P.StrikePrice, P.OptionType
GO
IF OBJECT_ID('dbo.vwMainClientMgn') IS NOT NULL DROP VIEW dbo.vwMainClientMgn
GO
-- The margins xSPAN keeps per client and underlying for each segment (SPANExposureMgn*), with the segment (ExchSegment).
CREATE VIEW dbo.vwMainClientMgn AS
SELECT 2 AS Seg, M.* FROM dbo.SPANExposureMgn M
UNION ALL SELECT 8, B.* FROM dbo.SPANExposureMgnBSE B
UNION ALL SELECT 4, X.* FROM dbo.SPANExposureMgnMCX X
UNION ALL SELECT 5, C.* FROM dbo.SPANExposureMgnMCXCurr C
UNION ALL SELECT 6, N.* FROM dbo.SPANExposureMgnNCDEX N
GO
IF OBJECT_ID('dbo.vwMainPosition') IS NOT NULL DROP VIEW dbo.vwMainPosition
GO
-- The positions with the columns the position reports read: averages, net quantity and value at the last rate
-- (ScripMaster's, else the BOD rate), M2M = sells - buys - BOD value + net x last rate, the client's SPAN and exposure
-- margin of the underlying (vwMainClientMgn) on derivative rows and the exposure (VaR) rate of ExposureMargin on cash rows.
CREATE VIEW dbo.vwMainPosition AS
SELECT P.*, P.BOD + P.BuyQty - P.SellQty AS NetQty, P.BuyQty - P.SellQty AS DayNetQty,
       CASE WHEN P.BOD = 0 THEN 0 ELSE P.BODValue / P.BOD END AS Rate,
       CASE WHEN P.BuyQty = 0 THEN 0 ELSE P.BuyValue / P.BuyQty END AS BuyAvgRate,
       CASE WHEN P.SellQty = 0 THEN 0 ELSE P.SellValue / P.SellQty END AS SellAvgRate,
       (P.BOD + P.BuyQty - P.SellQty) * P.LastRate AS NetValue,
       P.SellValue - P.BuyValue - P.BODValue + (P.BOD + P.BuyQty - P.SellQty) * P.LastRate AS M2M,
       P.SellValue - P.BuyValue + (P.BuyQty - P.SellQty) * P.LastRate AS DayM2M,
       CASE WHEN P.ExchType = 'C' THEN 0 ELSE ISNULL((SELECT SUM(M.SpanMgn) FROM dbo.vwMainClientMgn M WHERE M.Seg = P.Seg AND M.ClientCode = P.ClientCode AND M.ScripName = P.Symbol), 0) END AS SPANMgn,
       CASE WHEN P.ExchType = 'C' THEN ABS(P.BOD + P.BuyQty - P.SellQty) * P.LastRate * ISNULL((SELECT MAX(X.ExposureMgn) FROM dbo.ExposureMargin X WHERE X.ScripName = P.Symbol), 0) / 100
            ELSE ISNULL((SELECT SUM(M.ExposureMgn) FROM dbo.vwMainClientMgn M WHERE M.Seg = P.Seg AND M.ClientCode = P.ClientCode AND M.ScripName = P.Symbol), 0) END AS ExposureMgn
FROM (SELECT S.*, C.ClientName, C.BranchID, C.BranchName, C.GroupCode AS Category, C.FamilyCode,
             CASE S.Exch WHEN 'N' THEN 'NSE' WHEN 'B' THEN 'BSE' WHEN 'M' THEN 'MCX' ELSE S.Exch END AS Exchange,
             S.Symbol AS ScripCodeNSE, S.Symbol + '' + S.Series AS SymbolSeries,
             CASE WHEN S.Expiry = 0 THEN NULL ELSE dbo.ntod(S.Expiry) END AS ExpiryDt,
             ISNULL(M.MktLot, 1) AS MktLot, ISNULL(D.GrpName, '') AS AZCat,
             COALESCE(NULLIF(M.LastRate, 0), NULLIF(M.PreviousClose, 0), CASE WHEN S.BOD = 0 THEN NULL ELSE S.BODValue / S.BOD END,
                      CASE WHEN S.BuyQty + S.SellQty = 0 THEN 0 ELSE (S.BuyValue + S.SellValue) / (S.BuyQty + S.SellQty) END) AS LastRate
      FROM dbo.vwMainPosnSum S
      JOIN dbo.vwMainClients C ON C.ClientCode = S.ClientCode
      LEFT JOIN dbo.ScripMaster M ON M.Exch = S.Exch AND M.ExchType = S.ExchType AND CONVERT(varchar(20), M.ScripCode) = S.ScripCode
      LEFT JOIN dbo.ScripMasterDetails D ON D.Exch = S.Exch AND D.ExchType = S.ExchType AND CONVERT(varchar(20), D.ScripCode) = S.ScripCode) P
GO

IF OBJECT_ID('dbo.vwMainPosnReport') IS NOT NULL DROP VIEW dbo.vwMainPosnReport
GO
-- The position row of the position reports (ConvertDtSttoStru*, the TM, SLBM, all-segment and commodity position
-- handlers) under every name they read: booked P&L on the day's squared-off quantity, total margin, liquidation value.
CREATE VIEW dbo.vwMainPosnReport AS
SELECT P.BranchID, P.BranchName, P.ClientCode, P.ClientName, P.Category, P.FamilyCode AS Family, P.Seg, P.Exch, P.ExchType, P.Exchange,
       P.ScripCode, P.ScripCodeNSE, CASE WHEN P.Exch = 'B' THEN P.ScripCode ELSE '' END AS ScripCodeBSE, P.ScripCode AS Token,
       P.SymbolSeries, P.Series, P.Inst, P.Inst AS Instrument, P.ExpiryDt AS Expiry, P.StrikePrice, P.OptionType AS OptType,
       P.BOD, P.Rate, P.BODValue, P.BuyQty, P.BuyAvgRate, P.BuyValue, P.SellQty, P.SellAvgRate, P.SellValue, P.NetQty, P.DayNetQty,
       P.LastRate, P.LastRate AS LTP, P.NetValue, P.NetValue AS LiqValue, P.NetValue AS AHCValue, 0 AS HairCut, P.MktLot, P.MktLot AS Multiplier,
       1 AS PriceDe, 1 AS GeneralDe, 1 AS PDE, 1 AS GND, 1 AS Price_Numerator, 1 AS Price_Denominator, 1 AS General_Numerator, 1 AS General_Denominator,
       P.AZCat, P.SPANMgn, P.ExposureMgn, P.SPANMgn + P.ExposureMgn AS TotalMgn, P.M2M, P.M2M AS MTM, P.DayM2M,
       CASE WHEN P.BuyQty < P.SellQty THEN P.BuyQty ELSE P.SellQty END * (P.SellAvgRate - P.BuyAvgRate) AS Booked,
       CASE WHEN P.BuyQty < P.SellQty THEN P.BuyQty ELSE P.SellQty END * (P.SellAvgRate - P.BuyAvgRate) AS BkdPL,
       P.M2M - CASE WHEN P.BuyQty < P.SellQty THEN P.BuyQty ELSE P.SellQty END * (P.SellAvgRate - P.BuyAvgRate) AS BkdM2M,
       P.TerminalID, P.TerminalID AS DealerID, 'N' AS offlinestatus, CASE WHEN P.Exch = 'B' THEN P.ScripCode ELSE '' END AS BSECode,
       P.ScripCodeNSE AS NSECode, P.NetQty AS NetPosn, P.NetQty AS NetPosnQty, P.NetValue AS CashPosnAmt, P.ExposureMgn AS ExpMgn,
       CASE WHEN P.NetQty < 0 AND P.ExchType = 'C' THEN -P.NetQty ELSE 0 END AS AShort, P.ScripCodeNSE AS ScripName
FROM dbo.vwMainPosition P
GO

IF OBJECT_ID('dbo.vwMainClientSumm') IS NOT NULL DROP VIEW dbo.vwMainClientSumm
GO
-- Each client's day in one row, from its positions: buy and sell values, turnover, BOD holding value, M2M by kind
-- (cash, F&O, currency, commodity), SPAN and exposure margins, and what is left of the ledger after them.
CREATE VIEW dbo.vwMainClientSumm AS
SELECT C.ClientCode, C.ClientName, C.BranchID, C.BranchName, C.GroupCode, C.FamilyCode, C.DealerCode, C.SubBrokerCode, C.ProductCode,
       C.LedgerBal, C.CommLedgerBal, C.ExposureLimit, C.MarginLimit,
       ISNULL(SUM(P.BuyValue), 0) AS BuyAmt, ISNULL(SUM(P.SellValue), 0) AS SellAmt, ISNULL(SUM(P.BuyValue + P.SellValue), 0) AS TurnOver,
       ISNULL(SUM(CASE WHEN P.ExchType = 'C' THEN P.BuyValue + P.SellValue ELSE 0 END), 0) AS CashTurnOver,
       ISNULL(SUM(CASE WHEN P.ExchType = 'D' THEN P.BuyValue + P.SellValue ELSE 0 END), 0) AS FNOTurnOver,
       ISNULL(SUM(CASE WHEN P.ExchType = 'C' THEN P.BODValue ELSE 0 END), 0) AS Holding,
       ISNULL(SUM(CASE WHEN P.ExchType = 'C' THEN P.NetValue ELSE 0 END), 0) AS CashValue,
       ISNULL(SUM(CASE WHEN P.ExchType = 'D' THEN ABS(P.NetValue) ELSE 0 END), 0) AS FNOPosition,
       ISNULL(SUM(CASE WHEN P.ExchType = 'U' THEN ABS(P.NetValue) ELSE 0 END), 0) AS CURRPosition,
       ISNULL(SUM(CASE WHEN P.ExchType = 'C' AND P.NetQty < 0 THEN -P.NetValue ELSE 0 END), 0) AS ShortSell,
       ISNULL(SUM(P.M2M), 0) AS M2M,
       ISNULL(SUM(CASE WHEN P.ExchType = 'C' THEN P.M2M ELSE 0 END), 0) AS CashM2M,
       ISNULL(SUM(CASE WHEN P.ExchType = 'D' THEN P.M2M ELSE 0 END), 0) AS FNOMTM,
       ISNULL(SUM(CASE WHEN P.ExchType = 'D' AND P.OptionType <> '' THEN P.M2M ELSE 0 END), 0) AS OptMTM,
       ISNULL(SUM(CASE WHEN P.ExchType = 'D' AND P.OptionType <> '' THEN P.BuyValue ELSE 0 END), 0) AS OptBuyPrem,
       ISNULL(SUM(CASE WHEN P.ExchType = 'D' AND P.OptionType <> '' THEN P.SellValue ELSE 0 END), 0) AS OptSellPrem,
       ISNULL(SUM(CASE WHEN P.ExchType = 'U' THEN P.M2M ELSE 0 END), 0) AS CURRMTM,
       ISNULL(SUM(CASE WHEN P.ExchType IN ('M', 'X') THEN P.M2M ELSE 0 END), 0) AS CommM2M,
       ISNULL(SUM(CASE WHEN P.ExchType IN ('M', 'X') THEN P.SPANMgn + P.ExposureMgn ELSE 0 END), 0) AS CommMgn,
       ISNULL(SUM(P.SPANMgn), 0) AS SPANMgn, ISNULL(SUM(P.ExposureMgn), 0) AS ExposureMgn,
       ISNULL(SUM(P.SPANMgn + P.ExposureMgn), 0) AS TotalMgn,
       C.LedgerBal + ISNULL(SUM(P.M2M), 0) - ISNULL(SUM(P.SPANMgn + P.ExposureMgn), 0) AS NetMargin,
       COUNT(P.ClientCode) AS NoOfScrips
FROM dbo.vwMainClients C LEFT JOIN dbo.vwMainPosition P ON P.ClientCode = C.ClientCode
GROUP BY C.ClientCode, C.ClientName, C.BranchID, C.BranchName, C.GroupCode, C.FamilyCode, C.DealerCode, C.SubBrokerCode, C.ProductCode,
         C.LedgerBal, C.CommLedgerBal, C.ExposureLimit, C.MarginLimit
GO

IF OBJECT_ID('dbo.vwMainMarginReport') IS NOT NULL DROP VIEW dbo.vwMainMarginReport
GO
-- The client summary under the names of the net margin, day-end margin and risk summary reports (mdlReq_xHawkEye.5, .6,
-- .29): MA (margin account) is the client's group, RM its dealer; A-category value the cash position at the last rate;
-- PerC the day's M2M loss as a part of the ledger balance (1 with no credit balance).
CREATE VIEW dbo.vwMainMarginReport AS
SELECT S.*, S.BranchID AS BranchCode, S.GroupCode AS MACode, S.GroupCode AS MAName, S.DealerCode AS RMName,
       S.LedgerBal AS LedBal, S.LedgerBal AS Ledger, S.FNOPosition AS FNO, S.CashM2M AS SHORTMTM, S.ShortSell AS Short,
       S.TotalMgn AS GrossMargin, S.CashValue AS ACat, S.CashValue AS ACatAHC, 0 AS ZCat, 0 AS VCat, 0 AS XCat,
       0 AS Released, 0 AS ChequesRecd, 0 AS Cheques, S.CashValue AS LiqValue, S.CashValue AS LiquidateValue,
       CASE WHEN S.NetMargin < 0 THEN -S.NetMargin ELSE 0 END AS Amount,
       CASE WHEN S.LedgerBal <= 0 THEN 1 ELSE -S.M2M / S.LedgerBal END AS PerC
FROM dbo.vwMainClientSumm S
GO

IF OBJECT_ID('dbo.vwMainRiskReport') IS NOT NULL DROP VIEW dbo.vwMainRiskReport
GO
-- The client summary under the names of the F&O M2M, margin monitor, shortfall, commodity risk and control statement
-- reports: margins now and at the start of the day (vwMainClientMgn init*), obligations (sells - buys), premiums, the
-- shortfall of the ledger plus M2M against the margins and the parts of the ledger they use (percent).
CREATE VIEW dbo.vwMainRiskReport AS
SELECT R.*, R.LedgerBal AS LedBalFNO, R.ClientCode AS AccountCode, R.ClientName AS AccountName, R.BranchID AS ZoneCode,
       R.ProductCode AS ClientType, R.GroupCode AS clientcategory, R.FamilyCode AS FamilyName, R.ClientCode AS CpCode,
       R.InitSPANMgn + R.InitExpMgn AS TotalInitMgn, R.OptBuyPrem - R.OptSellPrem AS OptBSPrem, R.SellAmt - R.BuyAmt AS Obligation,
       R.SPANMgn AS CurrSPANMgn, R.ExposureMgn AS CurrExpMgn, R.TotalMgn AS TotalCurrMgn, R.SPANMgn - R.InitSPANMgn AS IncDecSPANMgn,
       R.ExposureMgn - R.InitExpMgn AS IncDecExpMgn, R.TotalMgn - R.InitSPANMgn - R.InitExpMgn AS TotalIncDecMgn,
       R.SellAmt - R.BuyAmt + R.FNOMTM AS NetObligation, R.CashValue AS StockValue, R.FNOMTM AS FNOM2M,
       R.OptSellPrem - R.OptBuyPrem AS OptionObligation, R.OptSellPrem - R.OptBuyPrem AS FNOOptionObligation,
       R.OptBuyPrem AS OptionBuyPremium, R.OptSellPrem AS OptionSellPremium, R.OptBuyPrem - R.OptSellPrem AS OptionBSPremium,
       R.OptMTM AS OptionLiquidValue, R.SPANMgn AS CurrSpanMgn, R.LedgerBal AS Cash, R.CashValue AS NonCash, R.ExposureMgn AS VARMgn,
       R.TotalMgn - R.InitSPANMgn - R.InitExpMgn AS DiffMgn, R.LedgerBal + R.CashValue + R.M2M AS TotalAvailMgn,
       R.OptBuyPrem - R.OptSellPrem AS OptBuySellPrem, R.OptMTM AS OptionM2M, R.ShortFall AS MgnShortFall,
       CASE WHEN R.LedgerBal + R.CashValue + R.M2M <= 0 THEN 100 ELSE R.TotalMgn * 100 / (R.LedgerBal + R.CashValue + R.M2M) END AS UtilPerc,
       CASE WHEN R.LedgerBal <= 0 THEN 100 ELSE -R.M2M * 100 / R.LedgerBal END AS M2MUtilPerC,
       CASE WHEN R.LedgerBal <= 0 THEN 100 ELSE -R.M2M * 100 / R.LedgerBal END AS MTMPerc,
       CASE WHEN R.LedgerBal <= 0 THEN 100 ELSE R.TotalMgn * 100 / R.LedgerBal END AS MarginPerc,
       R.LedgerBal - R.TotalMgn AS LedgerWOSPNMGN, 0 AS UnclearCheques, 0 AS UnClear, 0 AS UnclearChq,
       R.CommMgn AS MCXMargin, 0 AS NCDEXMargin, R.CommMgn AS MarginMCX, 0 AS MarginNCDEX, 0 AS AdditionalMCXMgn, 0 AS AdditionalNCDEXMgn,
       R.CommM2M AS MCXMTM, 0 AS NCDEXMTM, R.M2M AS TotalMTM, R.M2M AS CombinedM2M, R.LedgerBal + R.M2M AS LedgerAfterMTM,
       R.CashValue AS SharesColl, R.CashValue AS Collateral, R.CashValue AS CollateralAHC, R.CashValue AS StockBHC, R.CashValue AS StockAHC,
       R.LedgerBal + R.CashValue + R.M2M - R.TotalMgn AS NETAVailMGN, R.LedgerBal + R.CashValue + R.M2M - R.TotalMgn AS NetFund,
       CASE WHEN R.LedgerBal < 0 THEN -R.LedgerBal ELSE 0 END AS Debit, R.TotalMgn AS TOTALMARGIN, R.TotalMgn AS MgnTotal,
       CASE WHEN R.TotalMgn = 0 THEN 0 ELSE (R.LedgerBal + R.CashValue) / R.TotalMgn END AS ExpNoOfTimes
FROM (SELECT M.*, CASE WHEN M.TotalMgn - M.LedgerBal - M.CashValue - M.M2M > 0 THEN M.TotalMgn - M.LedgerBal - M.CashValue - M.M2M ELSE 0 END AS ShortFall,
             ISNULL((SELECT SUM(ISNULL(G.initspanmgn, 0)) FROM dbo.vwMainClientMgn G WHERE G.ClientCode = M.ClientCode), 0) AS InitSPANMgn,
             ISNULL((SELECT SUM(ISNULL(G.initexpmgn, 0)) FROM dbo.vwMainClientMgn G WHERE G.ClientCode = M.ClientCode), 0) AS InitExpMgn
      FROM dbo.vwMainMarginReport M) R
GO

IF OBJECT_ID('dbo.vwMainRiskReport2') IS NOT NULL DROP VIEW dbo.vwMainRiskReport2
GO
-- vwMainRiskReport under the further names of the X-M2M, risk (FUTCAP), control statement, exposure/uncovered, online
-- margin and M2M reports: the ledger per exchange (Ledger.Exchange), stock at the last rate as cover, the client's
-- latest remark (ClientRemarks), the cover as a part of the margins (percent).
CREATE VIEW dbo.vwMainRiskReport2 AS
SELECT R.*, R.FamilyCode AS Family, R.FamilyCode AS SubFamily, R.BranchName AS Region, 0 AS ChequeRecd, 0 AS ChequeRec,
       R.CashTurnOver AS CashBuyValue, R.SellAmt AS CashSellValue, R.TotalMgn AS FNOMargin, R.M2M AS TotalM2M, R.LedgerBal + R.SellAmt - R.BuyAmt AS RealTimeLedBal,
       R.LedgerBal + R.SellAmt - R.BuyAmt AS RealTimeLedgerBal, R.LedgerBal + R.SellAmt - R.BuyAmt AS RealTimeLedgerBalance,
       R.CashValue + R.LedgerBal AS Cover, R.CashValue AS RealTimeTotalStock, R.ExposureMgn AS ExpMgn, R.OptMTM AS OptLiqValue, R.OptMTM AS OptM2M,
       R.Holding AS HoldingValue, R.Holding AS HoldValue, R.CashM2M AS CMMTM, R.CashM2M AS CMBPL, R.FNOMTM - R.OptMTM AS FUTMTM,
       R.LedgerBal AS CashLedBal, R.LedgerBal AS FNOLedBal, 0 AS NBFCLedBal, R.LedgerBal + R.CommLedgerBal AS TotalLedBal, R.BuyAmt AS TodayBuying,
       R.SellAmt AS TodaySelling, R.CashValue AS OSStkVal, CASE WHEN R.LedgerBal < 0 THEN R.CashValue ELSE 0 END AS DebitStkVal, 0 AS POADpVal,
       0 AS NBFCStk, R.CashValue AS FNOCollVal, R.CashValue AS TotalStkVal, R.CashValue AS TotalStkAHC, R.CashValue AS TotalStock,
       R.LedgerBal + R.CashValue + R.M2M AS SafetyCover, R.MTMPerc AS RiskPerc, R.ExposureMgn AS BuyCMVar, 0 AS SellCMVar, R.SPANMgn AS FNOSpnMgn,
       R.ExposureMgn AS FNOExpMgn, CASE WHEN R.SPANMgn = 0 THEN 0 ELSE (R.LedgerBal + R.CashValue) * 100 / R.SPANMgn END AS FNOSpnCoverPerc,
       R.OptBuyPrem - R.OptSellPrem AS OptPrem, R.OptMTM AS OptValue, R.TotalIncDecMgn AS IncDec, R.CashValue AS BenStocks,
       ISNULL((SELECT SUM(CASE WHEN L.DrCr = 'C' THEN L.Amount ELSE -L.Amount END) FROM dbo.Ledger L WHERE L.ClientCode = R.ClientCode AND L.Exchange = 'BSE'), 0) AS BSEDrCr,
       ISNULL((SELECT SUM(CASE WHEN L.DrCr = 'C' THEN L.Amount ELSE -L.Amount END) FROM dbo.Ledger L WHERE L.ClientCode = R.ClientCode AND L.Exchange = 'NSE'), 0) AS NSEDrCr,
       ISNULL((SELECT SUM(CASE WHEN L.DrCr = 'C' THEN L.Amount ELSE -L.Amount END) FROM dbo.Ledger L WHERE L.ClientCode = R.ClientCode AND L.Exchange = 'MCX'), 0) AS MCXDrCr,
       ISNULL((SELECT SUM(CASE WHEN L.DrCr = 'C' THEN L.Amount ELSE -L.Amount END) FROM dbo.Ledger L WHERE L.ClientCode = R.ClientCode AND L.Exchange = 'NCDEX'), 0) AS NCDXDrCr,
       0 AS NSECDrCr, 0 AS NSEFDrCr, 0 AS DGCXDrCr, 0 AS MarginAc, 0 AS OthersDrCr, R.LedgerBal + R.CommLedgerBal AS OverallDrCr, R.CashValue AS Collaterals,
       0 AS PoaStocks, R.TotalMgn AS SpanReq, R.LedgerBal + R.CommLedgerBal - R.TotalMgn AS FinalDrCr, R.CashValue AS StockVal1AHC, R.CashValue AS StockVal2AHC,
       CASE WHEN R.LedgerBal < 0 THEN -R.LedgerBal ELSE 0 END AS BalanceDebit, R.TotalMgn AS ExposureVal, R.CashValue + R.LedgerBal AS CoverValBHC,
       R.CashValue + R.LedgerBal AS CoverValueBHC, R.CashValue + R.LedgerBal AS CoverValAHC,
       CASE WHEN R.TotalMgn = 0 THEN 100 ELSE (R.CashValue + R.LedgerBal) * 100 / R.TotalMgn END AS CoverBHCPerc,
       CASE WHEN R.TotalMgn = 0 THEN 100 ELSE (R.CashValue + R.LedgerBal) * 100 / R.TotalMgn END AS CoverAHCPerc,
       R.NoOfScrips AS ScripCount, R.TotalMgn AS SpanExpMgnApp, R.LedgerBal AS SBNetBalAmt, R.RMName AS ContactPerson, 0 AS Ageing, R.FNOPosition AS ExpUnderlying,
       ISNULL((SELECT MAX(K.Remark) FROM dbo.ClientRemarks K WHERE K.ClientCode = R.ClientCode AND K.EntryTime = (SELECT MAX(K2.EntryTime) FROM dbo.ClientRemarks K2 WHERE K2.ClientCode = R.ClientCode)), '') AS Remarks,
       '' AS ZoneRemarks, 0 AS RemarksAmt, R.LedgerBal + R.CashValue + R.M2M - R.TotalMgn AS AvlNetMargin, R.TotalMgn AS MarginReq, 0 AS AdHoc, R.BuyAmt AS PayIn,
       R.SellAmt - R.BuyAmt AS NetDayBuySell, R.OptSellPrem - R.OptBuyPrem AS NetPremium, R.CashM2M AS RealizedMTM, R.FNOMTM AS UnRealizedMTM, R.CashValue AS GrossColl,
       R.CashValue AS NetColl, R.CURRMTM AS CurrMTM, R.ExposureLimit AS AddLimit, R.SPANMgn AS Span, R.ExposureMgn AS Exposure, R.TotalMgn AS TotalReq,
       R.FNOMTM - R.OptMTM AS FutureMTM, R.OptMTM AS OptMTMonLtp, R.OptMTM + R.OptSellPrem - R.OptBuyPrem AS OptValuePlusPrem, R.OptSellPrem AS PremtoRecv,
       R.OptBuyPrem AS PremtoPay, R.InitSPANMgn AS PSpan, R.InitExpMgn AS PExposure, R.TotalInitMgn AS PTotalReq, R.SellAmt - R.BuyAmt AS DayNetvalue,
       R.CashValue AS NetValue, R.ExposureMgn AS Cashmargin, 0 AS Splmargin, R.CashM2M AS CashMTM, R.CashM2M AS HoldMTM, R.FNOTurnOver AS FOTurnOver, 0 AS Naked,
       CASE WHEN R.LedgerBal <= 0 THEN 0 ELSE R.CashValue * 100 / R.LedgerBal END AS CashPerc, R.UtilPerc AS Violperc
FROM dbo.vwMainRiskReport R
GO

IF OBJECT_ID('dbo.PROC_GetContextMenuRights') IS NOT NULL DROP PROCEDURE dbo.PROC_GetContextMenuRights
GO
-- clsBusLogic.GetContextMenuData (mdlReq_xHawkEye.28 ProcessGetContextMenuDataRequest): ReportName and Rights of each grid.
CREATE PROCEDURE dbo.PROC_GetContextMenuRights
AS
BEGIN
    SET NOCOUNT ON
    SELECT ReportName, Rights FROM dbo.ContextMenuRights WITH (NOLOCK) ORDER BY ReportName
END
GO
IF OBJECT_ID('dbo.PROC_UpdateRemarks') IS NOT NULL DROP PROCEDURE dbo.PROC_UpdateRemarks
GO
-- clsBusLogic.31 UpdateRemarks (mdlReq_xHawkEye.31 ProcessUpdateRemarks): adds a remark on a client.
CREATE PROCEDURE dbo.PROC_UpdateRemarks
    @ClientCode varchar(20),
    @Remarks varchar(500),
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.ClientRemarks (ClientCode, Remark, LoginID, Segment, EntryTime) VALUES (@ClientCode, @Remarks, @LoginID, '', GETDATE())
END
GO
IF OBJECT_ID('dbo.PROC_AmdAlerts') IS NOT NULL DROP PROCEDURE dbo.PROC_AmdAlerts
GO
-- clsBusLogic.46 amdAlerts (mdlReq_xHawkEye.46 ProcessAmdAlerts): @amdflag 1 adds, 2 modifies, 3 deletes an alert and
-- answers a Msg; any other flag (10 IPO, 11 Levis) lists the alerts of segment @Seg.
CREATE PROCEDURE dbo.PROC_AmdAlerts
    @Srno int, @Alert varchar(100), @Type varchar(100), @BasePerc varchar(20), @IncPerc varchar(20), @EmailPerc varchar(20),
    @TickerText varchar(500), @PopupText varchar(500), @SoundText varchar(500), @EmailFile varchar(500),
    @Ticker int, @Popup int, @Sound int, @Email int, @amdflag int, @Seg int
AS
BEGIN
    SET NOCOUNT ON
    IF @amdflag = 1
    BEGIN
        INSERT INTO dbo.RiskAlerts (Srno, Alert, Type, BasePerc, IncPerc, EmailPerc, TickerText, PopupText, SoundText, EmailFile, Ticker, Popup, Sound, Email, Seg)
        VALUES ((SELECT ISNULL(MAX(Srno), 0) + 1 FROM dbo.RiskAlerts), @Alert, @Type, @BasePerc, @IncPerc, @EmailPerc, @TickerText, @PopupText, @SoundText, @EmailFile, @Ticker, @Popup, @Sound, @Email, @Seg)
        SELECT 'Alert Added' AS Msg
        RETURN
    END
    IF @amdflag = 2
    BEGIN
        UPDATE dbo.RiskAlerts SET Alert = @Alert, Type = @Type, BasePerc = @BasePerc, IncPerc = @IncPerc, EmailPerc = @EmailPerc,
            TickerText = @TickerText, PopupText = @PopupText, SoundText = @SoundText, EmailFile = @EmailFile,
            Ticker = @Ticker, Popup = @Popup, Sound = @Sound, Email = @Email WHERE Srno = @Srno
        SELECT 'Alert Modified' AS Msg
        RETURN
    END
    IF @amdflag = 3
    BEGIN
        DELETE FROM dbo.RiskAlerts WHERE Srno = @Srno
        SELECT 'Alert Deleted' AS Msg
        RETURN
    END
    SELECT Srno, Alert, Type, BasePerc, IncPerc, EmailPerc, TickerText, PopupText, SoundText, EmailFile, Ticker, Popup, Sound, Email, Seg
    FROM dbo.RiskAlerts WITH (NOLOCK) WHERE Seg = @Seg ORDER BY Srno
END
GO

-- ---------------------------------------------------------------- client positions
IF OBJECT_ID('dbo.PROC_MainPosnRows') IS NOT NULL DROP PROCEDURE dbo.PROC_MainPosnRows
GO
-- The position rows the position procedures below answer: the clients @LoginID sees (one client when @ClientCode is
-- given), of segment @Segment (dbo.fn_MainSeg); with @IsBOD 0 only the contracts traded today.
CREATE PROCEDURE dbo.PROC_MainPosnRows
    @ClientCode varchar(20),
    @LoginID varchar(20),
    @Segment varchar(20),
    @IsBOD smallint = 1
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwMainPosnReport
    WHERE (ISNULL(@ClientCode, '') = '' OR ClientCode = @ClientCode)
      AND ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
      AND dbo.fn_MainSeg(@Segment, Seg, Exch, ExchType) = 1
      AND (@IsBOD <> 0 OR BuyQty + SellQty > 0)
    ORDER BY ClientCode, Exch, SymbolSeries, Expiry, StrikePrice
END
GO
IF OBJECT_ID('dbo.Proc_ClientPositionBodBseNse') IS NOT NULL DROP PROCEDURE dbo.Proc_ClientPositionBodBseNse
GO
-- clsBusLogic.3 getClientPositionII (mdlReq_xHawkEye.41 ProcessCRTIIRequest, CRTIIReports): the client's NSE and BSE cash positions.
CREATE PROCEDURE dbo.Proc_ClientPositionBodBseNse @ClientCode varchar(20), @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainPosnRows @ClientCode, @LoginID, 'CASH', 1
GO
IF OBJECT_ID('dbo.Proc_ClientPositionBodBseNseforho') IS NOT NULL DROP PROCEDURE dbo.Proc_ClientPositionBodBseNseforho
GO
-- clsBusLogic.4 getClientPositionIIforho (mdlReq_xHawkEye.41 ProcessCRTIIRequestHo): as Proc_ClientPositionBodBseNse.
CREATE PROCEDURE dbo.Proc_ClientPositionBodBseNseforho @ClientCode varchar(20), @LoginID varchar(20)
AS
    EXEC dbo.Proc_ClientPositionBodBseNse @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_ClientPositionMCXComm') IS NOT NULL DROP PROCEDURE dbo.Proc_ClientPositionMCXComm
GO
-- clsBusLogic.3 getClientPositionMCXComm (mdlReq_xHawkEye.40 ProcessCRTMCXCommRequest, code 18017): the client's MCX positions.
CREATE PROCEDURE dbo.Proc_ClientPositionMCXComm @ClientCode varchar(20), @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainPosnRows @ClientCode, @LoginID, 'MCX', 1
GO
IF OBJECT_ID('dbo.Proc_ClientPositionNCDEXComm') IS NOT NULL DROP PROCEDURE dbo.Proc_ClientPositionNCDEXComm
GO
-- clsBusLogic.3 getClientPositionNCDEXComm (mdlReq_xHawkEye.41 ProcessCRTNCDEXCommRequest, code 18021): the client's NCDEX positions.
CREATE PROCEDURE dbo.Proc_ClientPositionNCDEXComm @ClientCode varchar(20), @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainPosnRows @ClientCode, @LoginID, 'NCDEX', 1
GO
IF OBJECT_ID('dbo.Proc_ClientPositionBodMCXSXCF') IS NOT NULL DROP PROCEDURE dbo.Proc_ClientPositionBodMCXSXCF
GO
-- clsBusLogic.3 getClientPositionCFMCXSX (mdlReq_xHawkEye.40 ProcessCRTMCXSXRequest, code 18039; the intraday dashboard's
-- real-time request): the client's positions of @Segment.
CREATE PROCEDURE dbo.Proc_ClientPositionBodMCXSXCF @ClientCode varchar(20), @Segment varchar(20), @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainPosnRows @ClientCode, @LoginID, @Segment, 1
GO
IF OBJECT_ID('dbo.Proc_ClientPositionSLBM') IS NOT NULL DROP PROCEDURE dbo.Proc_ClientPositionSLBM
GO
-- clsBusLogic.2 GetClientPositionSLBM (mdlReq_xHawkEye.31 ProcessClientPositionSLBMRequest): the client's positions of @Segment.
CREATE PROCEDURE dbo.Proc_ClientPositionSLBM @ClientCode varchar(20), @IsBOD smallint, @Segment varchar(20), @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainPosnRows @ClientCode, @LoginID, @Segment, @IsBOD
GO
IF OBJECT_ID('dbo.Proc_ClientPositionFenlario') IS NOT NULL DROP PROCEDURE dbo.Proc_ClientPositionFenlario
GO
-- clsBusLogic.10 GetDtClientPositionData (mdlReq_xHawkEye.47 ProcessClientPositionFenlarioRequest, sent as a table).
CREATE PROCEDURE dbo.Proc_ClientPositionFenlario @ClientCode varchar(20), @IsBOD smallint, @Segment varchar(20), @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainPosnRows @ClientCode, @LoginID, @Segment, @IsBOD
GO
IF OBJECT_ID('dbo.Proc_NseCommClientPosition') IS NOT NULL DROP PROCEDURE dbo.Proc_NseCommClientPosition
GO
-- clsBusLogic.2 GetNseCommClientPosition (mdlReq_xHawkEye.30 ProcessNseCommClientPositionDataRequest): NSE commodity
-- (ExchSegment 17) positions; @Filter names one symbol ('' all).
CREATE PROCEDURE dbo.Proc_NseCommClientPosition @ClientCode varchar(20), @IsBOD smallint, @Segment varchar(20), @LoginID varchar(20), @Filter varchar(50) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwMainPosnReport
    WHERE (@ClientCode = '' OR ClientCode = @ClientCode) AND Seg = 17 AND (@Filter = '' OR ScripCodeNSE = @Filter)
      AND ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID) AND (@IsBOD <> 0 OR BuyQty + SellQty > 0)
    ORDER BY ClientCode, SymbolSeries
END
GO
IF OBJECT_ID('dbo.Proc_BseCommClientPosition') IS NOT NULL DROP PROCEDURE dbo.Proc_BseCommClientPosition
GO
-- clsBusLogic.2 GetBseCommClientPosition (mdlReq_xHawkEye.30 ProcessBseCommClientPositionDataRequest): BSE commodity
-- (ExchSegment 18) positions; @Filter names one symbol ('' all).
CREATE PROCEDURE dbo.Proc_BseCommClientPosition @ClientCode varchar(20), @IsBOD smallint, @Segment varchar(20), @LoginID varchar(20), @Filter varchar(50) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwMainPosnReport
    WHERE (@ClientCode = '' OR ClientCode = @ClientCode) AND Seg = 18 AND (@Filter = '' OR ScripCodeNSE = @Filter)
      AND ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID) AND (@IsBOD <> 0 OR BuyQty + SellQty > 0)
    ORDER BY ClientCode, SymbolSeries
END
GO
IF OBJECT_ID('dbo.Proc_ClientPositionDataTM') IS NOT NULL DROP PROCEDURE dbo.Proc_ClientPositionDataTM
GO
-- clsbuslogic.40 GetCLPosnTMData, GetTMClientPositionData (mdlReq_xHawkEye.37, CLPosnBODTMNew, CLPosnTMBOD): positions of @Segment.
CREATE PROCEDURE dbo.Proc_ClientPositionDataTM @ClientCode varchar(20), @Segment varchar(20), @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainPosnRows @ClientCode, @LoginID, @Segment, 1
GO
IF OBJECT_ID('dbo.Proc_ClientPositionDataCommTM') IS NOT NULL DROP PROCEDURE dbo.Proc_ClientPositionDataCommTM
GO
-- clsbuslogic.40 GetTMClientPositionData for commodity segments (mdlReq_xHawkEye.37): as Proc_ClientPositionDataTM.
CREATE PROCEDURE dbo.Proc_ClientPositionDataCommTM @ClientCode varchar(20), @Segment varchar(20), @LoginID varchar(20)
AS
    EXEC dbo.Proc_ClientPositionDataTM @ClientCode, @Segment, @LoginID
GO
IF OBJECT_ID('dbo.Proc_ClientPositionDataCurrTM') IS NOT NULL DROP PROCEDURE dbo.Proc_ClientPositionDataCurrTM
GO
-- clsbuslogic.40 GetTMClientPositionData for currency segments (mdlReq_xHawkEye.37): as Proc_ClientPositionDataTM.
CREATE PROCEDURE dbo.Proc_ClientPositionDataCurrTM @ClientCode varchar(20), @Segment varchar(20), @LoginID varchar(20)
AS
    EXEC dbo.Proc_ClientPositionDataTM @ClientCode, @Segment, @LoginID
GO
IF OBJECT_ID('dbo.Proc_ClientPositionDataAllSegments') IS NOT NULL DROP PROCEDURE dbo.Proc_ClientPositionDataAllSegments
GO
-- clsBusLogic.39 GetClientPositionDataAllSegments (mdlReq_xHawkEye.31, ClientPositionWithBODAllSegments): positions of @Segment.
CREATE PROCEDURE dbo.Proc_ClientPositionDataAllSegments @ClientCode varchar(20), @Segment varchar(20), @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainPosnRows @ClientCode, @LoginID, @Segment, 1
GO
IF OBJECT_ID('dbo.PROC_AllSegmentClientPosn') IS NOT NULL DROP PROCEDURE dbo.PROC_AllSegmentClientPosn
GO
-- clsBusLogic.28 GetAllSegClientPosnData (mdlReq_xHawkEye.28 ProcessAllSegClientPosnRequest, AllSegmentClientPosition).
CREATE PROCEDURE dbo.PROC_AllSegmentClientPosn @LoginID varchar(20), @ClientCode varchar(20), @Segment varchar(20)
AS
    EXEC dbo.PROC_MainPosnRows @ClientCode, @LoginID, @Segment, 1
GO
IF OBJECT_ID('dbo.Proc_AllClientPositionBodCF1') IS NOT NULL DROP PROCEDURE dbo.Proc_AllClientPositionBodCF1
GO
-- clsBusLogic.4 getAllClientPositionCF1 (mdlReq_xHawkEye.30 ProcessAllClientsCRTNewRequest1): every client's positions of @Segment.
CREATE PROCEDURE dbo.Proc_AllClientPositionBodCF1 @Segment varchar(20), @IsBOD smallint, @LoginID varchar(20), @ClientCode varchar(20) = ''
AS
    EXEC dbo.PROC_MainPosnRows @ClientCode, @LoginID, @Segment, @IsBOD
GO
IF OBJECT_ID('dbo.Proc_NBFCAllClientPositionBodCF') IS NOT NULL DROP PROCEDURE dbo.Proc_NBFCAllClientPositionBodCF
GO
-- clsBusLogic.4 getNBFCAllClientPositionCF (mdlReq_xHawkEye.31 ProcessNBFCAllClientsCRTRequest): as Proc_AllClientPositionBodCF1.
CREATE PROCEDURE dbo.Proc_NBFCAllClientPositionBodCF @Segment varchar(20), @IsBOD smallint, @LoginID varchar(20), @ClientCode varchar(20) = ''
AS
    EXEC dbo.Proc_AllClientPositionBodCF1 @Segment, @IsBOD, @LoginID, @ClientCode
GO

-- ---------------------------------------------------------------- trades
IF OBJECT_ID('dbo.PROC_AllTradesData') IS NOT NULL DROP PROCEDURE dbo.PROC_AllTradesData
GO
-- clsBusLogic.6 GetTradesData, GetTradesDataNew (mdlReq_xHawkEye.6 ProcessTradesData: mcReqTradeBoard TB, mcReqTradeNBoard
-- TN, mcReqTradeDelvBoard TD, mcReqTradeBlkDealBoard BD; mdlReq_xHawkEye.7 ProcessTradesDataNew): the trades of the
-- clients login @BranchCode sees; @Type TB buys, TN sells, BD block deals (5 crore and more), else all; @scripname one
-- symbol, @ClientCode one client.
CREATE PROCEDURE dbo.PROC_AllTradesData
    @BranchCode varchar(20),
    @Type varchar(10),
    @scripname varchar(50) = NULL,
    @ClientCode varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwMainTrades
    WHERE ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @BranchCode)
      AND (@Type <> 'TB' OR Buysell = 'B') AND (@Type <> 'TN' OR Buysell = 'S') AND (@Type <> 'BD' OR TradeValue >= 50000000)
      AND (ISNULL(@scripname, '') = '' OR ScripCodeNse = @scripname) AND (ISNULL(@ClientCode, '') = '' OR ClientCode = @ClientCode)
    ORDER BY Tradetime, TradeID
END
GO
IF OBJECT_ID('dbo.PROC_SLBMTradesData') IS NOT NULL DROP PROCEDURE dbo.PROC_SLBMTradesData
GO
-- clsBusLogic.7 GetTradesSLBMData (mdlReq_xHawkEye.7 ProcessSLBMTradesData, mcReqSLBMTradeBoard with @Type TL): the
-- securities lending trades (instrument type SLB) of the clients login @BranchCode sees.
CREATE PROCEDURE dbo.PROC_SLBMTradesData @BranchCode varchar(20), @Type varchar(10)
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwMainTrades
    WHERE ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @BranchCode) AND Inst LIKE 'SLB%'
    ORDER BY Tradetime, TradeID
END
GO
IF OBJECT_ID('dbo.PROC_CustomerTrades') IS NOT NULL DROP PROCEDURE dbo.PROC_CustomerTrades
GO
-- clsBusLogic.7 GetCustTradesData (mdlReq_xHawkEye.8 ProcessCustTradesRequest: ClBuyTrades TB, ClSellTrades TN,
-- ClAllTrades TD, ClBSExposureReq BD): one client's trades, as PROC_AllTradesData.
CREATE PROCEDURE dbo.PROC_CustomerTrades @ClientCode varchar(20), @BranchCode varchar(20), @Type varchar(10)
AS
    EXEC dbo.PROC_AllTradesData @BranchCode, @Type, NULL, @ClientCode
GO
IF OBJECT_ID('dbo.PROC_AllDealerTradesData') IS NOT NULL DROP PROCEDURE dbo.PROC_AllDealerTradesData
GO
-- clsBusLogic.6 GetDealerTradesData (mdlReq_xHawkEye.7 ProcessDealerTradesData, mcReqDealerTradesData): the trades that
-- no dealer is set on yet (@Filter 0) or all of them (@Filter 1), of the clients login @BranchCode sees.
CREATE PROCEDURE dbo.PROC_AllDealerTradesData @BranchCode varchar(20), @Filter varchar(10)
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwMainTrades
    WHERE ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @BranchCode) AND (@Filter <> '0' OR DealerID = '')
    ORDER BY Tradetime, TradeID
END
GO
IF OBJECT_ID('dbo.PROC_AllTradesDataUpdate') IS NOT NULL DROP PROCEDURE dbo.PROC_AllTradesDataUpdate
GO
-- clsBusLogic.7 GetTradesDataUpdate (mdlReq_xHawkEye.7 ProcessDealerTradesUpdateData): sets the dealer of the trades of
-- order or trade number @OrdTrdNo of segment @Segment.
CREATE PROCEDURE dbo.PROC_AllTradesDataUpdate @LoginId varchar(20), @OrdTrdNo varchar(30), @DealerId varchar(20), @Segment varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.Trades SET DealerID = @DealerId
    WHERE (OrderNo = @OrdTrdNo OR TradeNo = @OrdTrdNo) AND dbo.fn_MainSeg(@Segment, Seg, Exch, ExchType) = 1
END
GO
IF OBJECT_ID('dbo.PROC_AllTradesDataUpdateNew') IS NOT NULL DROP PROCEDURE dbo.PROC_AllTradesDataUpdateNew
GO
-- clsBusLogic.7 GetTradesDataUpdateNew (mdlReq_xHawkEye.7 ProcessDealerTradesUpdateDataNew): sets the client's dealer.
CREATE PROCEDURE dbo.PROC_AllTradesDataUpdateNew @ClientCode varchar(20), @DealerId varchar(20), @SalesPerson varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.CUSTOMERMASTER SET DealerCode = @DealerId WHERE ClientCode = @ClientCode
    UPDATE dbo.Trades SET DealerID = @DealerId WHERE ClientCode = @ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_ClientScripWiseDetails') IS NOT NULL DROP PROCEDURE dbo.Proc_ClientScripWiseDetails
GO
-- clsBusLogic.5 GetClientTrades4Scrip (mdlReq_xHawkEye.4 ProcessTradeRequest): one client's trades in one contract
-- (@SymbolSeries); @PrevLedgerBal gets the client's ledger balance. @Type as in PROC_AllTradesData.
CREATE PROCEDURE dbo.Proc_ClientScripWiseDetails
    @ClientCode varchar(20),
    @SymbolSeries varchar(60),
    @PrevLedgerBal int OUTPUT,
    @Type varchar(10) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT @PrevLedgerBal = LedgerBal FROM dbo.vwMainClients WHERE ClientCode = @ClientCode
    SELECT * FROM dbo.vwMainTrades
    WHERE ClientCode = @ClientCode AND (SymbolSeries = @SymbolSeries OR ScripCodeNse = @SymbolSeries)
      AND (@Type <> 'TB' OR Buysell = 'B') AND (@Type <> 'TN' OR Buysell = 'S')
    ORDER BY Tradetime, TradeID
END
GO
IF OBJECT_ID('dbo.Proc_ClientScripHistoryWiseDetails') IS NOT NULL DROP PROCEDURE dbo.Proc_ClientScripHistoryWiseDetails
GO
-- clsBusLogic.5 GetHistoryClientTrades4Scrip (mdlReq_xHawkEye.4 ProcessTradeRequest): as Proc_ClientScripWiseDetails,
-- the trades of day @DataDt.
CREATE PROCEDURE dbo.Proc_ClientScripHistoryWiseDetails
    @ClientCode varchar(20),
    @SymbolSeries varchar(60),
    @PrevLedgerBal int OUTPUT,
    @Type varchar(10) = '',
    @DataDt datetime = NULL
AS
BEGIN
    SET NOCOUNT ON
    SELECT @PrevLedgerBal = LedgerBal FROM dbo.vwMainClients WHERE ClientCode = @ClientCode
    SELECT * FROM dbo.vwMainTrades
    WHERE ClientCode = @ClientCode AND (SymbolSeries = @SymbolSeries OR ScripCodeNse = @SymbolSeries)
      AND (@Type <> 'TB' OR Buysell = 'B') AND (@Type <> 'TN' OR Buysell = 'S')
      AND (@DataDt IS NULL OR DATEDIFF(day, TradeDate, @DataDt) = 0)
    ORDER BY Tradetime, TradeID
END
GO

-- ---------------------------------------------------------------- net margin, day-end margin and risk summaries
IF OBJECT_ID('dbo.Proc_AllClients') IS NOT NULL DROP PROCEDURE dbo.Proc_AllClients
GO
-- clsBusLogic.5 GetAllBranchNetMargin (mdlReq_xHawkEye.5 ProcessNetMarginAllBrWiseRequest, code 206): the net margin of
-- every client login @USERCODE sees.
CREATE PROCEDURE dbo.Proc_AllClients @USERCODE varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwMainMarginReport WHERE ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @USERCODE)
    ORDER BY BranchID, ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_AllClientsRM') IS NOT NULL DROP PROCEDURE dbo.Proc_AllClientsRM
GO
-- clsBusLogic.5 GetAllBranchNetMargin for an RM login: the clients whose dealer (RM) is @USERCODE, else as Proc_AllClients.
CREATE PROCEDURE dbo.Proc_AllClientsRM @USERCODE varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwMainMarginReport
    WHERE RMName = @USERCODE OR ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @USERCODE)
    ORDER BY BranchID, ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_NetMarginTemp') IS NOT NULL DROP PROCEDURE dbo.Proc_NetMarginTemp
GO
-- clsBusLogic.5 GetBranchNetMargin (mdlReq_xHawkEye.5 ProcessNetMarginBrWiseRequest, code 204): the net margin of the
-- clients of branch @BrCode ('' every branch) that login @UserCode sees.
CREATE PROCEDURE dbo.Proc_NetMarginTemp @BrCode varchar(20), @UserCode varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwMainMarginReport
    WHERE (@BrCode = '' OR BranchID = @BrCode)
      AND (@UserCode = '' OR ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @UserCode))
    ORDER BY ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_NetMarginTempRMNEW') IS NOT NULL DROP PROCEDURE dbo.Proc_NetMarginTempRMNEW
GO
-- clsBusLogic.5 GetBranchNetMargin for an RM login: as Proc_NetMarginTemp.
CREATE PROCEDURE dbo.Proc_NetMarginTempRMNEW @BrCode varchar(20), @UserCode varchar(20) = ''
AS
    EXEC dbo.Proc_NetMarginTemp @BrCode, @UserCode
GO
IF OBJECT_ID('dbo.Proc_GetSummaryReportNew') IS NOT NULL DROP PROCEDURE dbo.Proc_GetSummaryReportNew
GO
-- clsbusLogic.8 GetSummaryReport (mdlReq_xHawkEye.6 ProcessSummaryReport 191, ProcessSummaryReportPer 192): the clients
-- (of RM @RMCode when given) whose day's M2M loss is @RiskPer (a fraction) of their ledger balance or more.
CREATE PROCEDURE dbo.Proc_GetSummaryReportNew @RiskPer float, @RMCode varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwMainMarginReport WHERE PerC >= @RiskPer AND (@RMCode = '' OR RMName = @RMCode OR BranchID = @RMCode)
    ORDER BY PerC DESC, ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_GetSummaryReportNEWRm') IS NOT NULL DROP PROCEDURE dbo.Proc_GetSummaryReportNEWRm
GO
-- clsbusLogic.8 GetSummaryReport for an RM login: as Proc_GetSummaryReportNew.
CREATE PROCEDURE dbo.Proc_GetSummaryReportNEWRm @RMCode varchar(20), @RiskPer float
AS
    EXEC dbo.Proc_GetSummaryReportNew @RiskPer, @RMCode
GO
IF OBJECT_ID('dbo.Proc_DayEndReport') IS NOT NULL DROP PROCEDURE dbo.Proc_DayEndReport
GO
-- clsBusLogic.31 GetDEMReport (mdlReq_xHawkEye.29 ProcessDayEndMgnReportRequest, DayEndMgnReport): the day-end margin
-- of every client login @Loginid sees.
CREATE PROCEDURE dbo.Proc_DayEndReport @Loginid varchar(20)
AS
    EXEC dbo.Proc_AllClients @Loginid
GO

-- ---------------------------------------------------------------- client and branch summaries, turnover
IF OBJECT_ID('dbo.PROC_MainClientSummRows') IS NOT NULL DROP PROCEDURE dbo.PROC_MainClientSummRows
GO
-- Each client's day in segment @Segment (dbo.fn_MainSeg) for the clients login @LoginID sees, of branch @BranchCode and
-- under entity path @Lineage ('' all): buy and sell values, turnover and its share of all (PerCen), trades, BOD holding,
-- P&L (M2M), margins, ledger, the cash squared off in the day (Intraday) and taken to delivery. @Level 1 sums them per branch.
CREATE PROCEDURE dbo.PROC_MainClientSummRows
    @LoginID varchar(20), @Segment varchar(20), @BranchCode varchar(20) = '', @Lineage varchar(500) = '', @Level int = 0
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Total float
    SELECT @Total = SUM(TradeValue) FROM dbo.vwMainTrades
    WHERE dbo.fn_MainSeg(@Segment, Seg, Exch, ExchType) = 1 AND ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
    SELECT C.BranchID AS BranchId, C.BranchName, C.ClientCode, C.ClientName, C.GroupCode, C.FamilyCode, C.DealerCode, C.LedgerBal,
           SUM(P.BuyValue) AS BuyAmt, SUM(P.SellValue) AS SellAmt, SUM(P.BuyQty) AS BuyQty, SUM(P.SellQty) AS SellQty,
           SUM(P.BuyValue + P.SellValue) AS TurnOver, SUM(P.BuyValue + P.SellValue) AS TOver,
           CASE WHEN ISNULL(@Total, 0) = 0 THEN 0 ELSE SUM(P.BuyValue + P.SellValue) * 100 / @Total END AS PerCen,
           (SELECT COUNT(*) FROM dbo.vwMainTrades T WHERE T.ClientCode = C.ClientCode AND dbo.fn_MainSeg(@Segment, T.Seg, T.Exch, T.ExchType) = 1) AS TotalTrades,
           SUM(CASE WHEN P.ExchType = 'C' THEN P.BODValue ELSE 0 END) AS Holding, SUM(P.M2M) AS ProfitLoss, SUM(P.SellValue - P.BuyValue) AS NetAmt,
           C.LedgerBal + SUM(P.SellValue - P.BuyValue) AS NetLedger, SUM(P.SPANMgn) AS SPAN, SUM(P.ExposureMgn) AS Exposure,
           SUM(CASE WHEN P.ExchType <> 'C' THEN 0 WHEN P.BuyQty > P.SellQty THEN P.SellQty * P.LastRate ELSE P.BuyQty * P.LastRate END) AS Intraday,
           SUM(CASE WHEN P.ExchType <> 'C' THEN 0 ELSE ABS(P.BuyQty - P.SellQty) * P.LastRate END) AS Delivery,
           SUM(CASE WHEN P.Seg <> 0 THEN 0 WHEN P.BuyQty > P.SellQty THEN P.SellQty * P.LastRate ELSE P.BuyQty * P.LastRate END) AS NSEIntraday,
           SUM(CASE WHEN P.Seg <> 1 THEN 0 WHEN P.BuyQty > P.SellQty THEN P.SellQty * P.LastRate ELSE P.BuyQty * P.LastRate END) AS BSEIntraday,
           SUM(CASE WHEN P.Seg <> 0 THEN 0 ELSE ABS(P.BuyQty - P.SellQty) * P.LastRate END) AS NSEDelivery,
           SUM(CASE WHEN P.Seg <> 1 THEN 0 ELSE ABS(P.BuyQty - P.SellQty) * P.LastRate END) AS BSEDelivery
    INTO #Cl
    FROM dbo.vwMainClients C JOIN dbo.vwMainPosition P ON P.ClientCode = C.ClientCode LEFT JOIN dbo.EntityMaster E ON E.EntityId = C.BranchID
    WHERE dbo.fn_MainSeg(@Segment, P.Seg, P.Exch, P.ExchType) = 1 AND (ISNULL(@BranchCode, '') = '' OR C.BranchID = @BranchCode)
      AND (ISNULL(@Lineage, '') = '' OR E.Lineage LIKE @Lineage + '%')
      AND C.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
    GROUP BY C.BranchID, C.BranchName, C.ClientCode, C.ClientName, C.GroupCode, C.FamilyCode, C.DealerCode, C.LedgerBal
    IF @Level = 1
        SELECT BranchId, BranchId AS BranchCode, MAX(BranchName) AS BranchName, SUM(BuyAmt) AS BuyAmt, SUM(SellAmt) AS SellAmt,
               SUM(BuyQty) AS BuyQty, SUM(SellQty) AS SellQty, SUM(LedgerBal) AS LedgerBal, SUM(Holding) AS Holding,
               SUM(ProfitLoss) AS ProfitLoss, SUM(NetAmt) AS NetAmt, SUM(TurnOver) AS TurnOver, SUM(TOver) AS TOver, SUM(PerCen) AS PerCen,
               SUM(NetLedger) AS NetLedger, COUNT(*) AS NoOfClients, SUM(TotalTrades) AS TotalTrades
        FROM #Cl GROUP BY BranchId ORDER BY BranchId
    ELSE
        SELECT L.*, CASE WHEN L.LedgerBal = 0 THEN 0 ELSE L.NetLedger / L.LedgerBal END AS NetSummPerc, S.FNOPosition AS FNOGrossExpo,
               L.Holding - L.SPAN - L.Exposure AS CoveredUnCovered, L.DealerCode AS RM, L.BranchName AS Region, S.ProductCode AS Product,
               L.LedgerBal AS ColLedBal, L.Holding AS BenHolding, L.Delivery AS StkInTransit, S.ShortSell, S.M2M AS MTM,
               S.OptBuyPrem - S.OptSellPrem AS OptionPremium
        FROM #Cl L JOIN dbo.vwMainClientSumm S ON S.ClientCode = L.ClientCode ORDER BY L.BranchId, L.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_CustTOver') IS NOT NULL DROP PROCEDURE dbo.PROC_CustTOver
GO
-- clsbusLogic.8 GetCustWiseTOver (mdlReq_xHawkEye.8 ProcessCustTOverRequest: ClBuyTOver, ClSellTOver, ClFNOTOver,
-- ClCashTOver): each client's turnover in @Segment, its trades and share of the whole; of branch @BranchCode ('' all).
CREATE PROCEDURE dbo.PROC_CustTOver @LoginID varchar(20), @Segment varchar(20), @StrikePriceOpt smallint = 0, @BranchCode varchar(20) = ''
AS
    EXEC dbo.PROC_MainClientSummRows @LoginID, @Segment, @BranchCode
GO
IF OBJECT_ID('dbo.PROC_CustTOverCommodity') IS NOT NULL DROP PROCEDURE dbo.PROC_CustTOverCommodity
GO
-- clsBusLogic.9 GetCustWiseCommTOver (mdlReq_xHawkEye.8 ProcessCustCommTOverRequest): as PROC_CustTOver.
CREATE PROCEDURE dbo.PROC_CustTOverCommodity @LoginID varchar(20), @Segment varchar(20), @BranchCode varchar(20) = ''
AS
    EXEC dbo.PROC_MainClientSummRows @LoginID, @Segment, @BranchCode
GO
IF OBJECT_ID('dbo.PROC_CustTOverCurrency') IS NOT NULL DROP PROCEDURE dbo.PROC_CustTOverCurrency
GO
-- clsBusLogic.9 GetCustWiseCurrTOver (mdlReq_xHawkEye.8 ProcessCustCurrTOverRequest): as PROC_CustTOver.
CREATE PROCEDURE dbo.PROC_CustTOverCurrency @LoginID varchar(20), @Segment varchar(20), @StrikePrice smallint = 0, @BranchCode varchar(20) = ''
AS
    EXEC dbo.PROC_MainClientSummRows @LoginID, @Segment, @BranchCode
GO
IF OBJECT_ID('dbo.PROC_GroupWiseTOver') IS NOT NULL DROP PROCEDURE dbo.PROC_GroupWiseTOver
GO
-- clsBusLogic.9 GetGrpWiseTOver (mdlReq_xHawkEye.9 ProcessGrpWiseTOver: GrpBuyTOver, GrpSellTOver, GrpFNOTOver,
-- GrpCashTOver): the turnover of @Segment per branch.
CREATE PROCEDURE dbo.PROC_GroupWiseTOver @LoginID varchar(20), @Segment varchar(20), @StrikePriceOpt smallint = 0
AS
    EXEC dbo.PROC_MainClientSummRows @LoginID, @Segment, '', '', 1
GO
IF OBJECT_ID('dbo.PROC_BranchWiseTOver') IS NOT NULL DROP PROCEDURE dbo.PROC_BranchWiseTOver
GO
-- clsBusLogic.9 GetBranchWiseTOver (mdlReq_xHawkEye.9 ProcessBranchWiseTOver): the turnover of @Segment per branch.
CREATE PROCEDURE dbo.PROC_BranchWiseTOver @LoginID varchar(20), @Segment varchar(20)
AS
    EXEC dbo.PROC_MainClientSummRows @LoginID, @Segment, '', '', 1
GO
IF OBJECT_ID('dbo.PROC_BranchWiseSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_BranchWiseSummary
GO
-- clsBusLogic.10 GetBranchWiseSummary (mdlReq_xHawkEye.11 ProcessBrWiseSummaryRequest: BrWiseClSummary, BrWiseFnfSummary):
-- per branch the day's buys, sells, ledger, P&L and turnover of segment @Segment (exchange @Exch narrows it: N, B, M...).
CREATE PROCEDURE dbo.PROC_BranchWiseSummary @Segment varchar(20), @Exch varchar(10), @LoginID varchar(20), @Filter int = 0
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Seg varchar(20)
    SET @Seg = @Segment
    IF ISNULL(@Exch, '') <> '' AND LEN(@Segment) = 1 SET @Seg = LEFT(@Exch, 1) + '' + @Segment
    EXEC dbo.PROC_MainClientSummRows @LoginID, @Seg, '', '', 1
END
GO
IF OBJECT_ID('dbo.PROC_BranchWiseSummaryDetail') IS NOT NULL DROP PROCEDURE dbo.PROC_BranchWiseSummaryDetail
GO
-- clsBusLogic.12 GetBranchWiseSummaryDetail (mdlReq_xHawkEye.17 ProcessBrWiseSummaryDetailsRequest: BrWiseClSummaryDetails,
-- BrWiseFNFSummaryDetails): the clients of branch @BranchCode behind one row of PROC_BranchWiseSummary.
CREATE PROCEDURE dbo.PROC_BranchWiseSummaryDetail @Segment varchar(20), @BranchCode varchar(20), @Exch varchar(10), @LoginID varchar(20), @Filter int = 0
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Seg varchar(20)
    SET @Seg = @Segment
    IF ISNULL(@Exch, '') <> '' AND LEN(@Segment) = 1 SET @Seg = LEFT(@Exch, 1) + '' + @Segment
    EXEC dbo.PROC_MainClientSummRows @LoginID, @Seg, @BranchCode
END
GO
IF OBJECT_ID('dbo.PROC_EntityWiseBranchSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_EntityWiseBranchSummary
GO
-- clsBusLogic.38 GetEntityWiseBranchSummary (mdlReq_xHawkEye.36 ProcessBranchWiseSummaryRequest): per branch under
-- entity path @Lineage (EntityMaster) the day's summary of segment @Segment.
CREATE PROCEDURE dbo.PROC_EntityWiseBranchSummary @usERiD varchar(20), @Segment varchar(20), @Lineage varchar(500)
AS
    EXEC dbo.PROC_MainClientSummRows @usERiD, @Segment, '', @Lineage, 1
GO
IF OBJECT_ID('dbo.PROC_EntityWiseBranchSummaryDetail') IS NOT NULL DROP PROCEDURE dbo.PROC_EntityWiseBranchSummaryDetail
GO
-- clsBusLogic.38 GetEntityWiseBranchSummary for the last level: the clients of the branches under @Lineage.
CREATE PROCEDURE dbo.PROC_EntityWiseBranchSummaryDetail @usERiD varchar(20), @Segment varchar(20), @Lineage varchar(500)
AS
    EXEC dbo.PROC_MainClientSummRows @usERiD, @Segment, '', @Lineage, 0
GO
IF OBJECT_ID('dbo.PROC_CashClientSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_CashClientSummary
GO
-- clsBusLogic.9 GetClientSummary (mdlReq_xHawkEye.9 ProcessClientSummaryRequest: ClBuyTopTenSummary, ClSellTopTenSummary,
-- ClFNOSummary, ...; @Segment N, B, NB, F, CFN): each client's day in the segment with its net as a part of its ledger
-- (NetSummPerc), F&O gross exposure, holding and the stock still to come (delivery bought today).
CREATE PROCEDURE dbo.PROC_CashClientSummary @Segment varchar(20), @BranchCode varchar(20)
AS
    EXEC dbo.PROC_MainClientSummRows @BranchCode, @Segment, '', '', 0
GO
IF OBJECT_ID('dbo.PROC_CashClientSummaryJM') IS NOT NULL DROP PROCEDURE dbo.PROC_CashClientSummaryJM
GO
-- clsBusLogic.9 GetClientSummary for client type JMF: as PROC_CashClientSummary.
CREATE PROCEDURE dbo.PROC_CashClientSummaryJM @Segment varchar(20), @BranchCode varchar(20)
AS
    EXEC dbo.PROC_CashClientSummary @Segment, @BranchCode
GO
IF OBJECT_ID('dbo.PROC_CashClientSummaryUNI') IS NOT NULL DROP PROCEDURE dbo.PROC_CashClientSummaryUNI
GO
-- clsBusLogic.9 GetClientSummary for client type UNI: as PROC_CashClientSummary.
CREATE PROCEDURE dbo.PROC_CashClientSummaryUNI @Segment varchar(20), @BranchCode varchar(20)
AS
    EXEC dbo.PROC_CashClientSummary @Segment, @BranchCode
GO
IF OBJECT_ID('dbo.PROC_DeliveryIntraday') IS NOT NULL DROP PROCEDURE dbo.PROC_DeliveryIntraday
GO
-- clsBusLogic.12 GetDeliveryIntradayTurnoverData (mdlReq_xHawkEye.18, ClientDeliveryVsIntradayTurnover): each client's
-- cash value squared off in the day (Intraday) and taken to delivery, on NSE and BSE.
CREATE PROCEDURE dbo.PROC_DeliveryIntraday @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainClientSummRows @LoginID, 'CASH', '', '', 0
GO

-- ---------------------------------------------------------------- margins
IF OBJECT_ID('dbo.PROC_LatestSPAN') IS NOT NULL DROP PROCEDURE dbo.PROC_LatestSPAN
GO
-- clsBusLogic.15 GetLatestSPAN (mdlReq_xHawkEye.20 ProcessLatestSPAN, code 182): the NSE F&O SPAN file's margins per
-- contract, per lot, per share and as a percent of the close price; Expiry a D2N time. @Expirydt (D2N, 0 all) picks one
-- expiry; @Option 1 the options only, 2 the futures only.
CREATE PROCEDURE dbo.PROC_LatestSPAN @Expirydt int, @Option int
AS
BEGIN
    SET NOCOUNT ON
    SELECT S.ScripName, DATEDIFF(second, '1980-01-01', S.Expirydt) AS Expiry, S.LotSize, S.ClosePrice AS MktRate,
           S.SPANMgnPerLot AS SPANMgnByLot, ISNULL(S.ExpMgnPerLot, 0) AS ExpMgnByLot, ISNULL(S.AddExpMgnPerLot, 0) AS AddExpMgnByLot,
           S.SPANMgnPerLot + ISNULL(S.ExpMgnPerLot, 0) AS TotalMgnByLot,
           S.SPANMgnPerLot / S.LotSize AS SPANMgnByShare, ISNULL(S.ExpMgnPerLot, 0) / S.LotSize AS ExpMgnByShare,
           ISNULL(S.AddExpMgnPerLot, 0) / S.LotSize AS AddExpMgnByShare, (S.SPANMgnPerLot + ISNULL(S.ExpMgnPerLot, 0)) / S.LotSize AS TotalMgnByShare,
           S.SPANMgnPerLot * 100 / (S.LotSize * S.ClosePrice) AS SPANMgnPerc, ISNULL(S.ExpMgnPerLot, 0) * 100 / (S.LotSize * S.ClosePrice) AS ExpMgnPerc,
           ISNULL(S.AddExpMgnPerLot, 0) * 100 / (S.LotSize * S.ClosePrice) AS AddExpMgnPerc,
           (S.SPANMgnPerLot + ISNULL(S.ExpMgnPerLot, 0)) * 100 / (S.LotSize * S.ClosePrice) AS TotalMgnPerc,
           S.SPANMgnPerLot / (S.LotSize * S.ClosePrice) AS MarketMovement
    FROM dbo.SPAN S
    WHERE S.LotSize > 0 AND S.ClosePrice > 0 AND (@Expirydt = 0 OR DATEDIFF(second, '1980-01-01', S.Expirydt) = @Expirydt)
      AND (@Option <> 1 OR S.ScripName LIKE '%CE%' OR S.ScripName LIKE '%PE%') AND (@Option <> 2 OR S.ScripName LIKE '%FUT%')
    ORDER BY S.ScripName
END
GO
IF OBJECT_ID('dbo.PROC_LatestSPANBSEFNO') IS NOT NULL DROP PROCEDURE dbo.PROC_LatestSPANBSEFNO
GO
-- clsBusLogic.15 GetBSEFNOLatestSPAN (mdlReq_xHawkEye.21 ProcessBSEFNOLatestSPAN, code 19084): as PROC_LatestSPAN from the
-- BSE F&O SPAN file (SPANBSE) with the BSE exposure rate (ExposureMarginBSE, percent of the contract value).
CREATE PROCEDURE dbo.PROC_LatestSPANBSEFNO @Expirydt int, @Option int
AS
BEGIN
    SET NOCOUNT ON
    SELECT S.ScripName, DATEDIFF(second, '1980-01-01', S.Expirydt) AS Expiry, S.LotSize, S.ClosePrice AS MktRate,
           S.SPANMgnPerLot AS SPANMgnByLot, S.LotSize * S.ClosePrice * ISNULL(X.ExposureMgn, 0) / 100 AS ExpMgnByLot,
           S.SPANMgnPerLot + S.LotSize * S.ClosePrice * ISNULL(X.ExposureMgn, 0) / 100 AS TotalMgnByLot,
           S.SPANMgnPerLot / S.LotSize AS SPANMgnByShare, S.ClosePrice * ISNULL(X.ExposureMgn, 0) / 100 AS ExpMgnByShare,
           S.SPANMgnPerLot / S.LotSize + S.ClosePrice * ISNULL(X.ExposureMgn, 0) / 100 AS TotalMgnByShare,
           S.SPANMgnPerLot * 100 / (S.LotSize * S.ClosePrice) AS SPANMgnPerc, ISNULL(X.ExposureMgn, 0) AS ExpMgnPerc,
           S.SPANMgnPerLot * 100 / (S.LotSize * S.ClosePrice) + ISNULL(X.ExposureMgn, 0) AS TotalMgnPerc,
           S.SPANMgnPerLot / (S.LotSize * S.ClosePrice) AS MarketMovement
    FROM dbo.SPANBSE S LEFT JOIN dbo.ExposureMarginBSE X ON S.ScripName LIKE X.ScripName + '%'
    WHERE S.LotSize > 0 AND S.ClosePrice > 0 AND (@Expirydt = 0 OR DATEDIFF(second, '1980-01-01', S.Expirydt) = @Expirydt)
      AND (@Option <> 1 OR S.ScripName LIKE '%CE%' OR S.ScripName LIKE '%PE%') AND (@Option <> 2 OR S.ScripName LIKE '%FUT%')
    ORDER BY S.ScripName
END
GO
IF OBJECT_ID('dbo.PROC_ClientWiseScripMargin') IS NOT NULL DROP PROCEDURE dbo.PROC_ClientWiseScripMargin
GO
-- clsBusLogic.14 GetClientWiseScripMargin (mdlReq_xHawkEye.20 ProcessClientWiseScripMarginRequest, code 198): a client's
-- margins per underlying now and at the start of the day.
CREATE PROCEDURE dbo.PROC_ClientWiseScripMargin @ClientCode varchar(20), @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT M.ClientCode, M.ScripName, M.Seg, M.SpanMgn AS SPANMgn, M.ExposureMgn, ISNULL(M.initspanmgn, 0) AS InitSPANMgn,
           ISNULL(M.initexpmgn, 0) AS InitExposureMgn
    FROM dbo.vwMainClientMgn M
    WHERE M.ClientCode = @ClientCode AND M.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
    ORDER BY M.Seg, M.ScripName
END
GO
IF OBJECT_ID('dbo.PROC_ScripWiseClientMgn') IS NOT NULL DROP PROCEDURE dbo.PROC_ScripWiseClientMgn
GO
-- clsBusLogic.14 GetScripClientMargin (mdlReq_xHawkEye.20 ProcessScripClientMarginRequest, codes 183 and 176): the
-- clients' margins on one underlying; High and Low the larger and smaller of the margin now and at the start of the day.
CREATE PROCEDURE dbo.PROC_ScripWiseClientMgn @sScripName varchar(50), @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT M.ClientCode, C.ClientName, C.BranchID AS Branch, C.LedgerBal AS LedBal, M.SpanMgn AS SPANMgn, M.ExposureMgn,
           CASE WHEN M.SpanMgn > ISNULL(M.initspanmgn, 0) THEN M.SpanMgn ELSE ISNULL(M.initspanmgn, 0) END AS SPANHigh,
           CASE WHEN M.SpanMgn < ISNULL(M.initspanmgn, 0) THEN M.SpanMgn ELSE ISNULL(M.initspanmgn, 0) END AS SPANLow,
           CASE WHEN M.ExposureMgn > ISNULL(M.initexpmgn, 0) THEN M.ExposureMgn ELSE ISNULL(M.initexpmgn, 0) END AS ExposureHigh,
           CASE WHEN M.ExposureMgn < ISNULL(M.initexpmgn, 0) THEN M.ExposureMgn ELSE ISNULL(M.initexpmgn, 0) END AS ExposureLow,
           ISNULL(M.initspanmgn, 0) AS BODSpan, ISNULL(M.initexpmgn, 0) AS BODExp
    FROM dbo.vwMainClientMgn M JOIN dbo.vwMainClients C ON C.ClientCode = M.ClientCode
    WHERE M.ScripName = @sScripName AND M.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
    ORDER BY M.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_ScripWiseMargin') IS NOT NULL DROP PROCEDURE dbo.PROC_ScripWiseMargin
GO
-- clsBusLogic.14 GetScripMargin (mdlReq_xHawkEye.19 ProcessScripMarginRequest, code 184): the margins per underlying
-- summed over the clients login @sLoginID sees, with the highest and lowest of a client.
CREATE PROCEDURE dbo.PROC_ScripWiseMargin @sLoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT M.ScripName, SUM(M.SpanMgn) AS SPANMgn, SUM(M.ExposureMgn) AS ExposureMgn, MAX(M.SpanMgn) AS SPANHigh, MIN(M.SpanMgn) AS SPANLow,
           MAX(M.ExposureMgn) AS ExposureHigh, MIN(M.ExposureMgn) AS ExposureLow
    FROM dbo.vwMainClientMgn M
    WHERE M.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @sLoginID)
    GROUP BY M.ScripName ORDER BY M.ScripName
END
GO
IF OBJECT_ID('dbo.PROC_ClientMgnHistory') IS NOT NULL DROP PROCEDURE dbo.PROC_ClientMgnHistory
GO
-- clsBusLogic.14 GetClientMarginHistoryData (mdlReq_xHawkEye.20 ProcessClMgnHistoryRequest, code 193): each client's
-- margins at the start of the day (DataDt the day before, yyyymmdd) and now (DataDt today).
CREATE PROCEDURE dbo.PROC_ClientMgnHistory @BranchCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT M.ClientCode, SUM(ISNULL(M.initspanmgn, 0)) AS SPANMgn, SUM(ISNULL(M.initexpmgn, 0)) AS ExposureMgn,
           CONVERT(int, CONVERT(varchar(8), DATEADD(day, -1, GETDATE()), 112)) AS DataDt
    FROM dbo.vwMainClientMgn M WHERE M.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @BranchCode)
    GROUP BY M.ClientCode
    UNION ALL
    SELECT M.ClientCode, SUM(M.SpanMgn), SUM(M.ExposureMgn), CONVERT(int, CONVERT(varchar(8), GETDATE(), 112))
    FROM dbo.vwMainClientMgn M WHERE M.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @BranchCode)
    GROUP BY M.ClientCode
    ORDER BY 1, 4
END
GO
IF OBJECT_ID('dbo.PROC_LiveMargin') IS NOT NULL DROP PROCEDURE dbo.PROC_LiveMargin
GO
-- clsBusLogic.6 getLiveMargin (mdlReq_xHawkEye.41 ProcessLiveMarginRequest, LiveMargin): each client's NSE F&O ledger,
-- M2M, margins, option premiums and the change of its margin since the start of the day.
CREATE PROCEDURE dbo.PROC_LiveMargin @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT S.ClientCode, S.LedgerBal AS LedBalFNO, S.FNOMTM, S.LedgerBal AS LedBalMCX, S.CommM2M AS MCXMTM, S.LedgerBal AS LedBalNCDEX,
           S.CommM2M AS NCDEXMTM, S.SPANMgn, S.ExposureMgn, S.OptBuyPrem, S.OptSellPrem,
           S.SPANMgn + S.ExposureMgn - ISNULL((SELECT SUM(ISNULL(M.initspanmgn, 0) + ISNULL(M.initexpmgn, 0)) FROM dbo.vwMainClientMgn M WHERE M.ClientCode = S.ClientCode), 0) AS IncDecTotalMgn
    FROM dbo.vwMainClientSumm S
    WHERE S.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID) AND S.NoOfScrips > 0
    ORDER BY S.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_LiveMarginMCX') IS NOT NULL DROP PROCEDURE dbo.PROC_LiveMarginMCX
GO
-- clsBusLogic.6 getMCXLiveMargin (mdlReq_xHawkEye.41 ProcessMCXLiveMarginRequest): as PROC_LiveMargin (LedBalMCX, MCXMTM).
CREATE PROCEDURE dbo.PROC_LiveMarginMCX @LoginID varchar(20)
AS
    EXEC dbo.PROC_LiveMargin @LoginID
GO
IF OBJECT_ID('dbo.PROC_LiveMarginNCDEX') IS NOT NULL DROP PROCEDURE dbo.PROC_LiveMarginNCDEX
GO
-- clsBusLogic.6 getNCDEXLiveMargin (mdlReq_xHawkEye.42 ProcessNCDEXLiveMarginRequest): as PROC_LiveMargin (LedBalNCDEX, NCDEXMTM).
CREATE PROCEDURE dbo.PROC_LiveMarginNCDEX @LoginID varchar(20)
AS
    EXEC dbo.PROC_LiveMargin @LoginID
GO
IF OBJECT_ID('dbo.PROC_GetSPANFileName') IS NOT NULL DROP PROCEDURE dbo.PROC_GetSPANFileName
GO
-- clsbuslogic.16 GetSPANFileName (mdlReq_xHawkEye.19 ProcessSPANFileDisplay): the SPAN files uploaded for segment
-- @Segment (UploadFileName.FType), newest first.
CREATE PROCEDURE dbo.PROC_GetSPANFileName @Segment varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT FName, DataDt FROM dbo.UploadFileName WHERE ISNULL(@Segment, '') = '' OR CONVERT(varchar(20), FType) = @Segment ORDER BY DataDt DESC
END
GO

-- ---------------------------------------------------------------- risk views per client
IF OBJECT_ID('dbo.PROC_MainRiskRows') IS NOT NULL DROP PROCEDURE dbo.PROC_MainRiskRows
GO
-- The risk row (vwMainRiskReport2) of each client login @LoginID sees that has a ledger or a position, of branch
-- @BranchCode and client @ClientCode ('' all).
CREATE PROCEDURE dbo.PROC_MainRiskRows @LoginID varchar(20), @BranchCode varchar(20) = '', @ClientCode varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwMainRiskReport2
    WHERE ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID) AND (NoOfScrips > 0 OR LedgerBal <> 0)
      AND (ISNULL(@BranchCode, '') = '' OR BranchID = @BranchCode) AND (ISNULL(@ClientCode, '') = '' OR ClientCode = @ClientCode)
    ORDER BY BranchID, ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_BrWiseFNOM2MSummaryDetails') IS NOT NULL DROP PROCEDURE dbo.PROC_BrWiseFNOM2MSummaryDetails
GO
-- clsBusLogic.12 GetBrWiseFNOM2MSummaryDetails (mdlReq_xHawkEye.17, BrWiseFNOM2MSummaryDetails): the F&O M2M, margins now
-- and at the start of the day, premiums and obligation of each client of branch @BranchCode.
CREATE PROCEDURE dbo.PROC_BrWiseFNOM2MSummaryDetails @BranchCode varchar(20), @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainRiskRows @LoginID, @BranchCode, ''
GO
IF OBJECT_ID('dbo.PROC_BrWiseFNOM2MSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_BrWiseFNOM2MSummary
GO
-- clsBusLogic.12 GetBrWiseFNOM2MSummary (mdlReq_xHawkEye.17, BrWiseFNOM2MSummary): PROC_BrWiseFNOM2MSummaryDetails summed per branch.
CREATE PROCEDURE dbo.PROC_BrWiseFNOM2MSummary @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT BranchID, MAX(BranchName) AS BranchName, SUM(LedBalFNO) AS LedBalFNO, SUM(InitSPANMgn) AS InitSPANMgn, SUM(InitExpMgn) AS InitExpMgn,
           SUM(TotalInitMgn) AS TotalInitMgn, SUM(FNOMTM) AS FNOMTM, SUM(OptBuyPrem) AS OptBuyPrem, SUM(OptSellPrem) AS OptSellPrem,
           SUM(OptBSPrem) AS OptBSPrem, SUM(OptMTM) AS OptMTM, SUM(Obligation) AS Obligation, SUM(CurrSPANMgn) AS CurrSPANMgn,
           SUM(CurrExpMgn) AS CurrExpMgn, SUM(TotalCurrMgn) AS TotalCurrMgn, SUM(IncDecSPANMgn) AS IncDecSPANMgn, SUM(IncDecExpMgn) AS IncDecExpMgn,
           SUM(TotalIncDecMgn) AS TotalIncDecMgn, SUM(NetObligation) AS NetObligation, SUM(StockValue) AS StockValue
    FROM dbo.vwMainRiskReport
    WHERE ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID) AND (NoOfScrips > 0 OR LedgerBal <> 0)
    GROUP BY BranchID ORDER BY BranchID
END
GO
IF OBJECT_ID('dbo.PROC_FOSUMMARY') IS NOT NULL DROP PROCEDURE dbo.PROC_FOSUMMARY
GO
-- clsBusLogic.38 GetFOSummary (mdlReq_xHawkEye.33 ProcessFOSummary, FOSummary): a client's (or every client's) F&O summary.
CREATE PROCEDURE dbo.PROC_FOSUMMARY @LoginID varchar(20), @ClientCode varchar(20)
AS
    EXEC dbo.PROC_MainRiskRows @LoginID, '', @ClientCode
GO
IF OBJECT_ID('dbo.PROC_CombinedMarginMonitor') IS NOT NULL DROP PROCEDURE dbo.PROC_CombinedMarginMonitor
GO
-- clsbuslogic.16 GetCombinedMgnMonitorData (mdlReq_xHawkEye.22, CombMgnMonitor): each client's funds (ledger, stock),
-- margins, M2M and the part of its funds the margins use; @FilterType 1 the clients of family @FilterOption, 2 of branch
-- @FilterOption; @SegType 1 only the clients traded today.
CREATE PROCEDURE dbo.PROC_CombinedMarginMonitor @LoginID varchar(20), @FilterOption varchar(20), @FilterType int, @SegType int
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwMainRiskReport
    WHERE ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID) AND (NoOfScrips > 0 OR LedgerBal <> 0)
      AND (@FilterType <> 1 OR FamilyCode = @FilterOption) AND (@FilterType <> 2 OR BranchID = @FilterOption) AND (@SegType <> 1 OR TurnOver > 0)
    ORDER BY UtilPerc DESC, ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_FamilyWiseMarginShortFall') IS NOT NULL DROP PROCEDURE dbo.PROC_FamilyWiseMarginShortFall
GO
-- clsbuslogic.16 GetFamilyWiseMarginShortfallData (mdlReq_xHawkEye.22, code 912): per family the SPAN (with the option
-- premium bought) and exposure margins, what its ledgers hold against them (SPANRecd) and the shortfall in percent.
CREATE PROCEDURE dbo.PROC_FamilyWiseMarginShortFall @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT FamilyCode, MAX(FamilyCode) AS FamilyName, MAX(BranchID) AS BranchCode, SUM(SPANMgn) AS SpanMgn, SUM(OptBuyPrem) AS OptBuyPrem,
           SUM(SPANMgn + OptBuyPrem) AS TotalSpanMgn, SUM(ExposureMgn) AS ExposureMgn, SUM(LedgerBal) AS SPANRecd,
           CONVERT(int, CONVERT(varchar(8), GETDATE(), 112)) AS Datadt, SUM(TotalMgn + OptBuyPrem) AS TotalSPAN, SUM(M2M) AS MTM,
           CASE WHEN SUM(TotalMgn + OptBuyPrem) = 0 THEN 0 ELSE (SUM(TotalMgn + OptBuyPrem) - SUM(LedgerBal)) * 100 / SUM(TotalMgn + OptBuyPrem) END AS MgnShortfallPer
    FROM dbo.vwMainRiskReport
    WHERE ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID) AND (NoOfScrips > 0 OR LedgerBal <> 0)
    GROUP BY FamilyCode ORDER BY FamilyCode
END
GO
IF OBJECT_ID('dbo.PROC_MarginShortFallCurrFO') IS NOT NULL DROP PROCEDURE dbo.PROC_MarginShortFallCurrFO
GO
-- clsBusLogic.39 getMarginShortFallCurrFO (mdlReq_xHawkEye.36, MarginShortFallCurrFO): each client's F&O and currency
-- margins, premiums and M2M losses against its ledger, and the shortage.
CREATE PROCEDURE dbo.PROC_MarginShortFallCurrFO @Loginid varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT BranchID AS BranchId, BranchName, ClientCode, ClientName, RMName AS RmName, LedgerBal AS Ledger, LedgerBal + SellAmt - BuyAmt AS DAYLEDGER,
           CashValue AS CONFIRMCOLLTRAL, CURRPosition AS CURRENCYTOTALMARGIN, CASE WHEN CURRMTM < 0 THEN -CURRMTM ELSE 0 END AS CURRENCYMTMLOSS,
           SPANMgn AS FUTUREMARGIN, OptSellPrem AS PREMIUMRECEIVED, OptBuyPrem AS PREMIUMPAID,
           CASE WHEN FNOMTM - OptMTM < 0 THEN OptMTM - FNOMTM ELSE 0 END AS FUTUREMTMLOSS, CASE WHEN OptMTM < 0 THEN -OptMTM ELSE 0 END AS OPTIONMTMLOSS,
           ShortFall AS MARGINSHORTAGE, ShortFall AS DAYMARGINSHORTAGE, MarginPerc AS SPANPER, MTMPerc AS MTMPER, ExposureMgn AS FOExposureMgn,
           ShortFall + CASE WHEN M2M < 0 THEN -M2M ELSE 0 END AS MarginShrotfallMTMLoss, 'ON' AS ONOFFLINE
    FROM dbo.vwMainRiskReport
    WHERE ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @Loginid) AND (FNOPosition > 0 OR CURRPosition > 0)
    ORDER BY BranchID, ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_NETMARGINCOMM') IS NOT NULL DROP PROCEDURE dbo.PROC_NETMARGINCOMM
GO
-- clsBusLogic.38 getMargin_CommRequest (mdlReq_xHawkEye.36 ProcessMargin_CommRequest, margin_comm): each client's
-- commodity margins and M2M against its ledger and stock.
CREATE PROCEDURE dbo.PROC_NETMARGINCOMM @Loginid varchar(20)
AS
    EXEC dbo.PROC_MainRiskRows @Loginid, '', ''
GO
IF OBJECT_ID('dbo.PROC_CommodityRiskReport') IS NOT NULL DROP PROCEDURE dbo.PROC_CommodityRiskReport
GO
-- clsBusLogic.39 GetCommodityRiskReport (mdlReq_xHawkEye.38, CommodityRiskReport): each client's commodity margins and
-- M2M, the ledger after them and the parts of the ledger they use; @IsBranch 1 of the login's own branch only.
CREATE PROCEDURE dbo.PROC_CommodityRiskReport @LoginID varchar(20), @IsBranch int
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Branch varchar(20)
    SET @Branch = ''
    IF @IsBranch = 1 SELECT @Branch = BranchID FROM dbo.LoginMaster WHERE LoginID = @LoginID AND ISHO = 0
    EXEC dbo.PROC_MainRiskRows @LoginID, @Branch, ''
END
GO
IF OBJECT_ID('dbo.PROC_CommRMSReport') IS NOT NULL DROP PROCEDURE dbo.PROC_CommRMSReport
GO
-- clsBusLogic.6 GetCommRMSReportData (mdlReq_xHawkEye.7, mcReqCommRMSReportData): the clients whose commodity margin
-- and M2M loss use @Percent percent of their ledger or more (RMSPerc); @Filter 1 only those with a shortfall.
CREATE PROCEDURE dbo.PROC_CommRMSReport @LoginId varchar(20), @Filter varchar(10), @Percent varchar(10)
AS
BEGIN
    SET NOCOUNT ON
    SELECT *, CASE WHEN LedgerBal <= 0 THEN 100 ELSE (CommMgn - CommM2M) * 100 / LedgerBal END AS RMSPerc, CommM2M AS MTM
    FROM dbo.vwMainRiskReport
    WHERE ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginId) AND (NoOfScrips > 0 OR LedgerBal <> 0)
      AND CASE WHEN LedgerBal <= 0 THEN 100 ELSE (CommMgn - CommM2M) * 100 / LedgerBal END >= CONVERT(float, ISNULL(NULLIF(@Percent, ''), '0'))
      AND (@Filter <> '1' OR ShortFall > 0)
    ORDER BY BranchID, ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_NseBseSummary') IS NOT NULL DROP PROCEDURE dbo.Proc_NseBseSummary
GO
-- clsBusLogic.21 GetNSEBSESummary (mdlReq_xHawkEye.25 ProcessNSEBSESummary): each client's NSE and BSE dues (sells -
-- buys), ledger, collateral, margins, combined M2M, shortfall and the funds left.
CREATE PROCEDURE dbo.Proc_NseBseSummary @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.*, ISNULL((SELECT SUM(T.TradeValue * CASE T.Buysell WHEN 'S' THEN 1 ELSE -1 END) FROM dbo.vwMainTrades T WHERE T.ClientCode = R.ClientCode AND T.Exch = 'B'), 0) AS BSESXDrCr,
           ISNULL((SELECT SUM(T.TradeValue * CASE T.Buysell WHEN 'S' THEN 1 ELSE -1 END) FROM dbo.vwMainTrades T WHERE T.ClientCode = R.ClientCode AND T.Exch = 'N'), 0) AS NSESXDrCr,
           R.LedgerBal + R.SellAmt - R.BuyAmt AS FinalDrCr, R.MTMPerc AS M2MPerC
    FROM dbo.vwMainRiskReport R
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID) AND (R.NoOfScrips > 0 OR R.LedgerBal <> 0)
    ORDER BY R.BranchID, R.ClientCode
END
GO

-- ---------------------------------------------------------------- per exchange and segment
IF OBJECT_ID('dbo.PROC_MainSegSummRows') IS NOT NULL DROP PROCEDURE dbo.PROC_MainSegSummRows
GO
-- The positions of the clients login @LoginID sees summed per segment (Exch + ExchType, e.g. NC, ND, MM) of kind
-- @ExchType ('' all): quantities, values, pay-in (buys) and pay-out (sells) and their net, margins, M2M, option premium,
-- trades and the last trade's time; the margins as a part of the ledgers and stock (Utilization, percent).
CREATE PROCEDURE dbo.PROC_MainSegSummRows @LoginID varchar(20), @ExchType varchar(2) = ''
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Funds float
    SELECT @Funds = SUM(LedgerBal) FROM dbo.vwMainClients WHERE ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
    SELECT P.Exch + '' + P.ExchType AS Segment, MAX(P.Exchange) AS Exchange, SUM(P.BuyQty) AS BuyQuantity, SUM(P.BuyValue) AS BuyValue,
           SUM(P.SellQty) AS SellQty, SUM(P.SellValue) AS SellValue, SUM(P.BuyValue + P.SellValue) AS Total, SUM(P.NetQty) AS NetQty,
           SUM(P.NetQty) AS NetQtyAfterDelta, SUM(P.NetValue) AS NetValue, SUM(P.BuyValue) AS T2TBuy, SUM(P.SellValue) AS T2TSell,
           SUM(P.BuyValue + P.SellValue) AS T2TTotal, 0 AS EarlyPayIn, SUM(P.SPANMgn) AS SpanMGN, SUM(P.ExposureMgn) AS ExposureMGN,
           SUM(P.SPANMgn + P.ExposureMgn) AS TotalMGN, SUM(P.M2M) AS M2M, SUM(P.M2M) AS MTM,
           SUM(CASE WHEN P.OptionType = '' THEN 0 ELSE P.SellValue - P.BuyValue END) AS OptionPremium, SUM(P.SellValue - P.BuyValue) AS PayInPayOut,
           SUM(P.SellValue - P.BuyValue) AS PayIO, SUM(P.BuyValue + P.SellValue) AS TotalTurnOver, ISNULL(@Funds, 0) AS TotCollateral,
           SUM(P.SPANMgn) AS InitMgn, SUM(P.ExposureMgn) AS AddHocMgn, 0 AS OtherMgn, SUM(P.SPANMgn + P.ExposureMgn) AS TotMgn,
           CASE WHEN ISNULL(@Funds, 0) <= 0 THEN 100 ELSE SUM(P.SPANMgn) * 100 / @Funds END AS IMUtilization,
           CASE WHEN ISNULL(@Funds, 0) <= 0 THEN 100 ELSE SUM(P.ExposureMgn) * 100 / @Funds END AS OtherUtilization,
           CASE WHEN ISNULL(@Funds, 0) <= 0 THEN 100 ELSE SUM(P.SPANMgn + P.ExposureMgn) * 100 / @Funds END AS TotUtilization,
           ISNULL(@Funds, 0) - SUM(P.SPANMgn + P.ExposureMgn) AS Differences,
           CASE WHEN ISNULL(@Funds, 0) < SUM(P.SPANMgn + P.ExposureMgn) THEN 'Y' ELSE 'N' END AS Alert,
           (SELECT COUNT(*) FROM dbo.vwMainTrades T WHERE T.Exch = P.Exch AND T.ExchType = P.ExchType
              AND T.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)) AS TotalTrades,
           (SELECT MAX(T.Tradetime) FROM dbo.vwMainTrades T WHERE T.Exch = P.Exch AND T.ExchType = P.ExchType
              AND T.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)) AS LastTradeTime
    FROM dbo.vwMainPosition P
    WHERE P.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID) AND (ISNULL(@ExchType, '') = '' OR P.ExchType = @ExchType)
    GROUP BY P.Exch, P.ExchType ORDER BY P.Exch, P.ExchType
END
GO
IF OBJECT_ID('dbo.PROC_ExchWisePayInPayout') IS NOT NULL DROP PROCEDURE dbo.PROC_ExchWisePayInPayout
GO
-- clsBusLogic.38 GetExchangeWisePayInPayout (mdlReq_xHawkEye.32, ExchangeWisePayInPayout): the cash segments' buys,
-- sells and net per exchange.
CREATE PROCEDURE dbo.PROC_ExchWisePayInPayout @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainSegSummRows @LoginID, 'C'
GO
IF OBJECT_ID('dbo.Proc_ExchangePayInPayOutDerivativeSegment') IS NOT NULL DROP PROCEDURE dbo.Proc_ExchangePayInPayOutDerivativeSegment
GO
-- clsBusLogic.38 GetExchangeWisePayInPayoutDerivativeSegment (mdlReq_xHawkEye.32, ExchangeWisePayDerivativeSegment): the
-- derivative segments' margins, M2M, option premium and pay-in/pay-out.
CREATE PROCEDURE dbo.Proc_ExchangePayInPayOutDerivativeSegment @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainSegSummRows @LoginID, 'D'
GO
IF OBJECT_ID('dbo.PROC_NetPositionSymbolWise') IS NOT NULL DROP PROCEDURE dbo.PROC_NetPositionSymbolWise
GO
-- clsbuslogic.40 GetNetPositionSymbolWise (mdlReq_xHawkEye.38, NetPositionSymbolWise): quantities and values per segment.
CREATE PROCEDURE dbo.PROC_NetPositionSymbolWise @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainSegSummRows @LoginID, ''
GO
IF OBJECT_ID('dbo.PROC_CommTotalTurnOver') IS NOT NULL DROP PROCEDURE dbo.PROC_CommTotalTurnOver
GO
-- clsBusLogic.7 GetCommTurnOver (mdlReq_xHawkEye.39 ProcessCommTurnOverRequest, CommTurnOver): the commodity segments'
-- turnover, trades and last trade time.
CREATE PROCEDURE dbo.PROC_CommTotalTurnOver @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainSegSummRows @LoginID, 'M'
GO
IF OBJECT_ID('dbo.PROC_MgnMonitorClient') IS NOT NULL DROP PROCEDURE dbo.PROC_MgnMonitorClient
GO
-- clsBusLogic.23 GetMgnMonitorClientDetails (mdlReq_xHawkEye.39 ProcessMgnMonitorClientRequest, MgnMonitorClient): per
-- segment the funds (ledgers), margins, M2M, the part of the funds used and an alert when the margins exceed them.
CREATE PROCEDURE dbo.PROC_MgnMonitorClient @LoginId varchar(20)
AS
    EXEC dbo.PROC_MainSegSummRows @LoginId, ''
GO
IF OBJECT_ID('dbo.PROC_ClientExchSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_ClientExchSummary
GO
-- clsBusLogic.12 GetClientExchangeSummary (mdlReq_xHawkEye.18, clientexchsummaryzue): each client's turnover per
-- exchange segment (BSE and NSE cash and F&O, MCX, NCDEX, currency).
CREATE PROCEDURE dbo.PROC_ClientExchSummary @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT C.BranchID, C.ClientCode, C.ClientName,
           SUM(CASE WHEN P.Seg = 1 THEN P.BuyValue + P.SellValue ELSE 0 END) AS BCash, SUM(CASE WHEN P.Seg = 8 THEN P.BuyValue + P.SellValue ELSE 0 END) AS BFNO,
           SUM(CASE WHEN P.Seg = 0 THEN P.BuyValue + P.SellValue ELSE 0 END) AS NCash, SUM(CASE WHEN P.Seg = 2 THEN P.BuyValue + P.SellValue ELSE 0 END) AS NFNO,
           SUM(CASE WHEN P.Seg = 4 THEN P.BuyValue + P.SellValue ELSE 0 END) AS MCX, SUM(CASE WHEN P.Seg = 6 THEN P.BuyValue + P.SellValue ELSE 0 END) AS NCDEX,
           SUM(CASE WHEN P.Seg = 3 THEN P.BuyValue + P.SellValue ELSE 0 END) AS NSECurr, SUM(CASE WHEN P.Seg = 5 THEN P.BuyValue + P.SellValue ELSE 0 END) AS MCXCurr
    FROM dbo.vwMainClients C JOIN dbo.vwMainPosition P ON P.ClientCode = C.ClientCode
    WHERE C.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
    GROUP BY C.BranchID, C.ClientCode, C.ClientName ORDER BY C.BranchID, C.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_ClientExchSummaryDetails') IS NOT NULL DROP PROCEDURE dbo.PROC_ClientExchSummaryDetails
GO
-- clsBusLogic.12 GetClientExchangeSummaryDetails (mdlReq_xHawkEye.18, ClientExchSummaryDetails): the client's positions
-- in segment @Segment behind one cell of PROC_ClientExchSummary.
CREATE PROCEDURE dbo.PROC_ClientExchSummaryDetails @ClientCode varchar(20), @Segment varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwMainPosnReport WHERE ClientCode = @ClientCode AND dbo.fn_MainSeg(@Segment, Seg, Exch, ExchType) = 1
    ORDER BY Exch, SymbolSeries
END
GO

-- ---------------------------------------------------------------- per scrip and per terminal
IF OBJECT_ID('dbo.PROC_MainScripRows') IS NOT NULL DROP PROCEDURE dbo.PROC_MainScripRows
GO
-- The positions in one symbol (@ScripCode: the NSE symbol, symbol and series or the scrip code; '' all) of segment
-- @Segment of the clients login @LoginID sees, one row per client and contract, with the client's trade quantities on
-- BSE and on NSE and the number of clients holding the contract.
CREATE PROCEDURE dbo.PROC_MainScripRows @Segment varchar(20), @ScripCode varchar(50), @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.*, CASE WHEN R.Exch = 'B' THEN 'BSE' ELSE '' END AS BSE, CASE WHEN R.Exch = 'N' THEN 'NSE' ELSE '' END AS NSE,
           R.ClientCode AS ClientCode1, CASE WHEN R.Exch = 'B' THEN R.BuyQty + R.SellQty ELSE 0 END AS TradeQtyBSE,
           CASE WHEN R.Exch = 'N' THEN R.BuyQty + R.SellQty ELSE 0 END AS TradeQtyNSE, R.ExposureMgn AS NSEVAR, R.ExposureMgn AS BSEVAR,
           (SELECT COUNT(DISTINCT X.ClientCode) FROM dbo.vwMainPosition X WHERE X.Symbol = R.ScripCodeNSE AND X.Seg = R.Seg) AS NoOfClients
    FROM dbo.vwMainPosnReport R
    WHERE (ISNULL(@ScripCode, '') = '' OR R.ScripCodeNSE = @ScripCode OR R.SymbolSeries = @ScripCode OR R.ScripCode = @ScripCode)
      AND dbo.fn_MainSeg(@Segment, R.Seg, R.Exch, R.ExchType) = 1 AND R.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
    ORDER BY R.SymbolSeries, R.Expiry, R.StrikePrice, R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_IntScripWiseQty') IS NOT NULL DROP PROCEDURE dbo.PROC_IntScripWiseQty
GO
-- clsBusLogic.27 GetCashScripQty, GetScripAnalysis, getFNOScripQty (mdlReq_xHawkEye.26, .27: ScripAnalysis and the
-- combined cash and F&O scrip requests): the clients' positions and trades in one scrip.
CREATE PROCEDURE dbo.PROC_IntScripWiseQty @Segment varchar(20), @ScripCode varchar(50), @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainScripRows @Segment, @ScripCode, @LoginID
GO
IF OBJECT_ID('dbo.PROC_IntScripWiseQtyNSEBSE') IS NOT NULL DROP PROCEDURE dbo.PROC_IntScripWiseQtyNSEBSE
GO
-- clsBusLogic.27 GetCashScripQty for NSE and BSE together: as PROC_IntScripWiseQty.
CREATE PROCEDURE dbo.PROC_IntScripWiseQtyNSEBSE @Segment varchar(20), @ScripCode varchar(50), @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainScripRows @Segment, @ScripCode, @LoginID
GO
IF OBJECT_ID('dbo.PROC_ScripAnalysis') IS NOT NULL DROP PROCEDURE dbo.PROC_ScripAnalysis
GO
-- clsBusLogic.27 GetScripAnalysis (mdlReq_xHawkEye.26 ProcessScripAnalysisRequest): as PROC_IntScripWiseQty.
CREATE PROCEDURE dbo.PROC_ScripAnalysis @Segment varchar(20), @ScripCode varchar(50), @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainScripRows @Segment, @ScripCode, @LoginID
GO
IF OBJECT_ID('dbo.PROC_ScripwiseCashSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_ScripwiseCashSummary
GO
-- clsBusLogic.9 GetScripwiseCashSummary (mdlReq_xHawkEye.42, ClScripWiseSummary): the positions in @ScripName of the
-- clients login @BranchCode sees, segment @Segment.
CREATE PROCEDURE dbo.PROC_ScripwiseCashSummary @ScripName varchar(50), @Segment varchar(20), @BranchCode varchar(20)
AS
    EXEC dbo.PROC_MainScripRows @Segment, @ScripName, @BranchCode
GO
IF OBJECT_ID('dbo.PROC_DerivativeScripMktPosnDetails') IS NOT NULL DROP PROCEDURE dbo.PROC_DerivativeScripMktPosnDetails
GO
-- clsBusLogic.27 GetFNOScripMktPosnDetails (mdlReq_xHawkEye.27, FNOScripWiseMktPosnDetails): the clients' F&O positions
-- in underlying @ScripName, of expiry @Expiry (D2N, 0 all); @ContractType 1 futures, 2 options, else both; @ShowAll 0
-- only the open positions.
CREATE PROCEDURE dbo.PROC_DerivativeScripMktPosnDetails @ScripName varchar(50), @LoginID varchar(20), @Expiry bigint, @ContractType int, @ShowAll bit
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.* FROM dbo.vwMainPosnReport R JOIN dbo.vwMainPosnSum S ON S.ClientCode = R.ClientCode AND S.Seg = R.Seg AND S.ScripCode = R.ScripCode
         AND S.Expiry = CASE WHEN R.Expiry IS NULL THEN 0 ELSE DATEDIFF(second, '1980-01-01', R.Expiry) END AND S.StrikePrice = R.StrikePrice AND S.OptionType = R.OptType
    WHERE R.ExchType = 'D' AND R.ScripCodeNSE = @ScripName AND (@Expiry = 0 OR S.Expiry = @Expiry)
      AND (@ContractType <> 1 OR R.OptType = '') AND (@ContractType <> 2 OR R.OptType <> '') AND (@ShowAll = 1 OR R.NetQty <> 0)
      AND R.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
    ORDER BY R.ClientCode, R.Expiry, R.StrikePrice
END
GO
IF OBJECT_ID('dbo.PROC_DerivativeScripMktPosn') IS NOT NULL DROP PROCEDURE dbo.PROC_DerivativeScripMktPosn
GO
-- clsBusLogic.27 GetFNOScripMktPosn (mdlReq_xHawkEye.27, FNOScripWiseMktPosn): per underlying the clients' open F&O
-- quantity (OurQty), the open quantity of every client in the database (ExchQty), our part of it and the clients holding it.
CREATE PROCEDURE dbo.PROC_DerivativeScripMktPosn @LoginID varchar(20), @Expiry bigint, @ContractType int, @ShowAll bit
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.Symbol AS ScripName, SUM(ABS(P.NetQty)) AS OurQty, COUNT(DISTINCT P.ClientCode) AS NoOfClients,
           (SELECT SUM(ABS(A.NetQty)) FROM dbo.vwMainPosition A WHERE A.Symbol = P.Symbol AND A.ExchType = 'D') AS ExchQty,
           SUM(ABS(P.NetQty)) * 100 / (SELECT SUM(ABS(A.NetQty)) FROM dbo.vwMainPosition A WHERE A.Symbol = P.Symbol AND A.ExchType = 'D') AS QtyPerC
    FROM dbo.vwMainPosition P
    WHERE P.ExchType = 'D' AND (@Expiry = 0 OR P.Expiry = @Expiry) AND (@ContractType <> 1 OR P.OptionType = '') AND (@ContractType <> 2 OR P.OptionType <> '')
      AND (@ShowAll = 1 OR P.NetQty <> 0) AND P.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
    GROUP BY P.Symbol HAVING SUM(ABS(P.NetQty)) > 0 ORDER BY P.Symbol
END
GO
IF OBJECT_ID('dbo.PROC_CommPositionDetails') IS NOT NULL DROP PROCEDURE dbo.PROC_CommPositionDetails
GO
-- clsBusLogic.38 CommPositionDetails (mdlReq_xHawkEye.32, CommPosnDetails): the clients' positions in commodity
-- @ScripName ('' all) of segment @Segment summed per contract; @ShowAll 0 only the open ones.
CREATE PROCEDURE dbo.PROC_CommPositionDetails @LoginID varchar(20), @ScripName varchar(50), @ShowAll int, @Segment varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT MAX(Exchange) AS Exchange, ScripCodeNSE AS ScripName, Expiry, SUM(BOD) AS BOD, MAX(Rate) AS Rate, SUM(BuyQty) AS BuyQty,
           CASE WHEN SUM(BuyQty) = 0 THEN 0 ELSE SUM(BuyValue) / SUM(BuyQty) END AS BuyAvgRate, SUM(SellQty) AS SellQty,
           CASE WHEN SUM(SellQty) = 0 THEN 0 ELSE SUM(SellValue) / SUM(SellQty) END AS SellAvgRate, SUM(NetQty) AS NetQty,
           MAX(LastRate) AS lastRate, MAX(MktLot) AS MktLot
    FROM dbo.vwMainPosnReport
    WHERE (ISNULL(@ScripName, '') = '' OR ScripCodeNSE = @ScripName) AND dbo.fn_MainSeg(@Segment, Seg, Exch, ExchType) = 1
      AND ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
    GROUP BY ScripCodeNSE, Expiry HAVING @ShowAll = 1 OR SUM(NetQty) <> 0 ORDER BY ScripCodeNSE, Expiry
END
GO
IF OBJECT_ID('dbo.Proc_NetPositionAZCat') IS NOT NULL DROP PROCEDURE dbo.Proc_NetPositionAZCat
GO
-- clsBusLogic.5 GetAZCat (mdlReq_xHawkEye.5 ProcessAZCatRequest, AZCatRequest): a client's cash positions with the
-- scrip's group (A..Z), the short quantity and the value at the last rate.
CREATE PROCEDURE dbo.Proc_NetPositionAZCat @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwMainPosnReport WHERE ClientCode = @ClientCode AND ExchType = 'C' ORDER BY Exch, SymbolSeries
END
GO
IF OBJECT_ID('dbo.Proc_TradesBookData') IS NOT NULL DROP PROCEDURE dbo.Proc_TradesBookData
GO
-- clsBusLogic.5 getTradeBookData (mdlReq_xHawkEye.4 ProcessTradeBookRequest, TradeBook): a client's net quantity per
-- scrip and product (the instrument type; CNC for cash).
CREATE PROCEDURE dbo.Proc_TradesBookData @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ScripCode, CASE WHEN ExchType = 'C' THEN 'CNC' ELSE Inst END AS Product, NetQty, SymbolSeries, Exchange
    FROM dbo.vwMainPosnReport WHERE ClientCode = @ClientCode ORDER BY Exch, SymbolSeries
END
GO
IF OBJECT_ID('dbo.Proc_ProfitLoss') IS NOT NULL DROP PROCEDURE dbo.Proc_ProfitLoss
GO
-- clsBusLogic.10 GetCLWiseProfitLoss (mdlReq_xHawkEye.10 ProcessCLWiseProfitLossRequest: ClClientWiseProfitLoss, ...):
-- each client's booked P&L and M2M in segment @Segment; @Holding 0 leaves out the BOD-only positions.
CREATE PROCEDURE dbo.Proc_ProfitLoss @Segment varchar(20), @LoginID varchar(20), @Holding int
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, MAX(ClientName) AS ClientName, MAX(BranchID) AS BranchID, MAX(BranchName) AS BranchName, SUM(Booked) AS Booked,
           SUM(M2M) AS M2M, SUM(M2M) AS Total
    FROM dbo.vwMainPosnReport
    WHERE dbo.fn_MainSeg(@Segment, Seg, Exch, ExchType) = 1 AND (@Holding <> 0 OR BuyQty + SellQty > 0)
      AND ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
    GROUP BY ClientCode ORDER BY ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_TerminalSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_TerminalSummary
GO
-- clsBusLogic.9 GetTerminalSummary (mdlReq_xHawkEye.10 ProcessTerminalSummayRequest: ClTerminalBuySummary, ...): per
-- dealing terminal of segment @Segment the buys, sells, turnover, M2M of its trades' contracts and its clients.
CREATE PROCEDURE dbo.PROC_TerminalSummary @Segment varchar(20), @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT TerminalID AS TerminalId, MAX(Exch + '' + ExchType) AS Type, SUM(BuyValue) AS BuyValue, SUM(SellValue) AS SellValue,
           SUM(SellValue - BuyValue) AS NetTurnOver, SUM(BuyValue + SellValue) AS TotalTurnOver, SUM(DayM2M) AS M2M,
           COUNT(DISTINCT ClientCode) AS NoOfClients, COUNT(DISTINCT BranchID) AS NoOfBranches, SUM(SPANMgn) AS SpanMgn, SUM(ExposureMgn) AS ExpMgn
    FROM dbo.vwMainPosnReport
    WHERE TerminalID <> '' AND dbo.fn_MainSeg(@Segment, Seg, Exch, ExchType) = 1
      AND ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
    GROUP BY TerminalID ORDER BY TerminalID
END
GO
IF OBJECT_ID('dbo.PROC_TerminalClientSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_TerminalClientSummary
GO
-- clsBusLogic.10 GetCLWiseTerminal (mdlReq_xHawkEye.10 ProcessCLWiseTerminal): the clients of terminal @TerminalID with
-- their buys, sells, turnover and M2M in segment @Segment.
CREATE PROCEDURE dbo.PROC_TerminalClientSummary @Segment varchar(20), @TerminalID varchar(20), @BranchCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, MAX(ClientName) AS ClientName, MAX(BranchID) AS BranchCode, MAX(BranchName) AS BranchName, SUM(BuyValue) AS BuyValue,
           SUM(SellValue) AS SellValue, SUM(SellValue - BuyValue) AS NetTurnOver, SUM(BuyValue + SellValue) AS TotalTurnOver, SUM(DayM2M) AS M2M
    FROM dbo.vwMainPosnReport
    WHERE TerminalID = @TerminalID AND dbo.fn_MainSeg(@Segment, Seg, Exch, ExchType) = 1
      AND ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @BranchCode)
    GROUP BY ClientCode ORDER BY ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_TerminalWiseSummary') IS NOT NULL DROP PROCEDURE dbo.Proc_TerminalWiseSummary
GO
-- clsBusLogic.28 GetTerminalWiseDealerSummary (mdlReq_xHawkEye.28, CFTermWiseDealerSummary, ...): the contracts traded
-- from terminal @TerminalID ('' all) in segment @Segment, summed over the clients login @BranchCode sees.
CREATE PROCEDURE dbo.Proc_TerminalWiseSummary @TerminalID varchar(20), @BranchCode varchar(20), @Segment varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT MAX(ScripCode) AS ScripCode, ScripCodeNSE, SymbolSeries, MAX(Series) AS Series, Expiry, StrikePrice, SUM(BOD) AS BOD, MAX(Rate) AS Rate,
           SUM(BuyQty) AS BuyQty, SUM(BuyValue) AS BuyValue, SUM(SellQty) AS SellQty, SUM(SellValue) AS SellValue, SUM(NetQty) AS NetQty,
           MAX(LastRate) AS LastRate, SUM(LiqValue) AS LiqValue, SUM(SPANMgn) AS SPANMgn, SUM(ExposureMgn) AS ExpMgn
    FROM dbo.vwMainPosnReport
    WHERE (ISNULL(@TerminalID, '') = '' OR TerminalID = @TerminalID) AND dbo.fn_MainSeg(@Segment, Seg, Exch, ExchType) = 1
      AND ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @BranchCode)
    GROUP BY ScripCodeNSE, SymbolSeries, Expiry, StrikePrice ORDER BY SymbolSeries, Expiry, StrikePrice
END
GO
IF OBJECT_ID('dbo.Proc_ClientIntradayTerminal') IS NOT NULL DROP PROCEDURE dbo.Proc_ClientIntradayTerminal
GO
-- clsBusLogic.27 GetClIntraTerminalPosn (mdlReq_xHawkEye.27 ProcessClIntraDealerRequest: FOClientIntraDayPosition,
-- CFClientDealerPositionRequest): the day's positions traded from terminal @DealerID ('' all) in segment @Segment.
CREATE PROCEDURE dbo.Proc_ClientIntradayTerminal @DealerID varchar(20), @BranchCode varchar(20), @Segment varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwMainPosnReport
    WHERE BuyQty + SellQty > 0 AND (ISNULL(@DealerID, '') = '' OR TerminalID = @DealerID) AND dbo.fn_MainSeg(@Segment, Seg, Exch, ExchType) = 1
      AND ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @BranchCode)
    ORDER BY ClientCode, SymbolSeries
END
GO

-- ---------------------------------------------------------------- risk, M2M, exposure and control reports per client
IF OBJECT_ID('dbo.PROC_FUTCAP_RiskReport') IS NOT NULL DROP PROCEDURE dbo.PROC_FUTCAP_RiskReport
GO
-- clsBusLogic.39 GetRiskReport (mdlReq_xHawkEye.38 ProcessRiskReport, RiskReport): each client's M2M by kind, ledgers,
-- day's buys and sells, stock, margins and the cover they leave.
CREATE PROCEDURE dbo.PROC_FUTCAP_RiskReport @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainRiskRows @LoginID, '', ''
GO
IF OBJECT_ID('dbo.PROC_XTREM_M2MReport') IS NOT NULL DROP PROCEDURE dbo.PROC_XTREM_M2MReport
GO
-- clsBusLogic.12 GetXM2MReportData (mdlReq_xHawkEye.19 ProcessXM2MReportRequest, codes 207 and 725): each client's cash
-- and F&O M2M, margins and cover, of client @ClientCode, branch @BranchID and family @Family ('' all); @Filter1 1 only
-- the clients in loss.
CREATE PROCEDURE dbo.PROC_XTREM_M2MReport @sLoginID varchar(20), @ClientCode varchar(20), @BranchID varchar(20), @Family varchar(20), @Filter varchar(20), @Filter1 int
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwMainRiskReport2
    WHERE ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @sLoginID) AND (NoOfScrips > 0 OR LedgerBal <> 0)
      AND (ISNULL(@ClientCode, '') = '' OR ClientCode = @ClientCode) AND (ISNULL(@BranchID, '') = '' OR BranchID = @BranchID)
      AND (ISNULL(@Family, '') = '' OR FamilyCode = @Family) AND (@Filter1 <> 1 OR M2M < 0)
    ORDER BY BranchID, ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_GetControlStatementExchWise') IS NOT NULL DROP PROCEDURE dbo.PROC_GetControlStatementExchWise
GO
-- clsBusLogic.38 GetControlStatement (mdlReq_xHawkEye.35 ProcessControlStatement): each client's dues per exchange (its
-- ledger there), stock, margin and the final balance; @Exch names one exchange whose clients it lists ('' all).
CREATE PROCEDURE dbo.PROC_GetControlStatementExchWise @LoginID varchar(20), @Exch varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwMainRiskReport2
    WHERE ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID) AND (NoOfScrips > 0 OR LedgerBal <> 0)
      AND (ISNULL(@Exch, '') = '' OR ClientCode IN (SELECT ClientCode FROM dbo.Ledger WHERE Exchange = @Exch))
    ORDER BY ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_ClientExposureReport') IS NOT NULL DROP PROCEDURE dbo.Proc_ClientExposureReport
GO
-- clsBusLogic.38 GetClientExposureReport (mdlReq_xHawkEye.35, ClientExposureReport): each client's ledger, stock,
-- exposure (margins) and how much of it they cover.
CREATE PROCEDURE dbo.Proc_ClientExposureReport @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainRiskRows @LoginID, '', ''
GO
IF OBJECT_ID('dbo.PROC_ClientWiseUncoveredReport') IS NOT NULL DROP PROCEDURE dbo.PROC_ClientWiseUncoveredReport
GO
-- clsBusLogic.38 GetClientWiseUncoveredReport (mdlReq_xHawkEye.34, ClientWiseUncoveredReport): the clients whose ledger
-- and stock do not cover their margins.
CREATE PROCEDURE dbo.PROC_ClientWiseUncoveredReport @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwMainRiskReport2
    WHERE ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID) AND CoverBHCPerc < 100
    ORDER BY BranchID, ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_BranchOrZoneWiseUncoveredReport') IS NOT NULL DROP PROCEDURE dbo.PROC_BranchOrZoneWiseUncoveredReport
GO
-- clsBusLogic.38 GetBranchOrZoneWiseUncoveredReport (mdlReq_xHawkEye.34): PROC_ClientWiseUncoveredReport summed per
-- branch (@BranchOrZone 1) or per zone (the branch's parent entity, else).
CREATE PROCEDURE dbo.PROC_BranchOrZoneWiseUncoveredReport @LoginID varchar(20), @BranchOrZone int
AS
BEGIN
    SET NOCOUNT ON
    SELECT CASE WHEN @BranchOrZone = 1 THEN R.BranchID ELSE ISNULL(E.ParentId, '') END AS BranchID, ISNULL(E.ParentId, '') AS ZoneCode,
           SUM(R.CoverValueBHC) AS CoverValueBHC, CASE WHEN SUM(R.TotalMgn) = 0 THEN 100 ELSE SUM(R.CoverValueBHC) * 100 / SUM(R.TotalMgn) END AS CoverBHCPerc,
           CASE WHEN SUM(R.TotalMgn) = 0 THEN 100 ELSE SUM(R.CoverValueBHC) * 100 / SUM(R.TotalMgn) END AS CoverAHCPerc,
           SUM(R.RealTimeLedgerBalance) AS RealTimeLedgerBalance, SUM(R.TotalMgn) AS SpanExpMgnApp, MAX(R.RMName) AS ContactPerson,
           SUM(R.LedgerBal) AS SBNetBalAmt, '' AS ZoneRemarks
    FROM dbo.vwMainRiskReport2 R LEFT JOIN dbo.EntityMaster E ON E.EntityId = R.BranchID
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID) AND R.CoverBHCPerc < 100
    GROUP BY CASE WHEN @BranchOrZone = 1 THEN R.BranchID ELSE ISNULL(E.ParentId, '') END, ISNULL(E.ParentId, '')
    ORDER BY 1
END
GO
IF OBJECT_ID('dbo.Proc_XtremOnlineReport') IS NOT NULL DROP PROCEDURE dbo.Proc_XtremOnlineReport
GO
-- clsBusLogic.44 GetCombineMargin (mdlReq_xHawkEye.14, .15: CombineMarginReport, CombineMargin2): each client's margin
-- required, funds and the net margin left (AvlNetMargin); @Filter 1 only the clients short of margin.
CREATE PROCEDURE dbo.Proc_XtremOnlineReport @LoginID varchar(20), @Filter int
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwMainRiskReport2
    WHERE ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID) AND (NoOfScrips > 0 OR LedgerBal <> 0)
      AND (@Filter <> 1 OR AvlNetMargin < 0)
    ORDER BY ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_AllSegmentM2MReport') IS NOT NULL DROP PROCEDURE dbo.PROC_AllSegmentM2MReport
GO
-- clsBusLogic.38 GetAllsegmentM2M (mdlReq_xHawkEye.33 ProcessAllsegmentM2MReport, AllSegmentM2MReport): a client's (or
-- every client's) M2M in each segment with its ledger and margins.
CREATE PROCEDURE dbo.PROC_AllSegmentM2MReport @LoginID varchar(20), @ClientCode varchar(20)
AS
    EXEC dbo.PROC_MainRiskRows @LoginID, '', @ClientCode
GO
IF OBJECT_ID('dbo.PROC_ALTADOR_M2MReport1') IS NOT NULL DROP PROCEDURE dbo.PROC_ALTADOR_M2MReport1
GO
-- clsBusLogic.45 GetNewM2MReport (mdlReq_xHawkEye.45 ProcessNewMTMReport, NewMTMReport): every client's ledger, margins
-- now and at the start of the day, M2M by kind, premiums, holdings and turnover.
CREATE PROCEDURE dbo.PROC_ALTADOR_M2MReport1
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwMainRiskReport2 WHERE NoOfScrips > 0 OR LedgerBal <> 0 ORDER BY BranchID, ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_ClientSummaryNew') IS NOT NULL DROP PROCEDURE dbo.PROC_ClientSummaryNew
GO
-- clsBusLogic.44 GetClientSummaryNew (mdlReq_xHawkEye.44: CMAllClientFutures, CMAllClientCash): each client's ledger,
-- holding, day's buys, sells and M2M; @filter F the clients with F&O positions, C with cash ones ('' all).
CREATE PROCEDURE dbo.PROC_ClientSummaryNew @LoginID varchar(20), @filter varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT *, ClientCode AS CPCode, BuyAmt AS DayBuyValue, SellAmt AS DaySellValue, M2M AS DayMTM, M2M AS TotalMTM, CashValue AS NetOnlineValue,
           CashM2M AS DayBookedMTM, FNOMTM AS DayUnBookedMTM, CashM2M AS BookedMTM, FNOMTM AS UnBookedMTM, GroupCode AS ClientGroup
    FROM dbo.vwMainRiskReport2
    WHERE ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID) AND NoOfScrips > 0
      AND (ISNULL(@filter, '') NOT IN ('F', 'FO') OR FNOPosition > 0) AND (ISNULL(@filter, '') NOT IN ('C', 'CASH') OR CashTurnOver + Holding > 0)
    ORDER BY ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_CapitalManagement') IS NOT NULL DROP PROCEDURE dbo.Proc_CapitalManagement
GO
-- clsBusLogic.39 GetCapitalManagement (mdlReq_xHawkEye.36, CapitalManagement): the clients' capital in one row: the
-- ledgers and stock (effective capital), net option premium bought, what is left for margin, turnover, the SPAN and
-- exposure margins against the clients' limits (CUSTOMERMASTER) and their parts of the capital.
CREATE PROCEDURE dbo.Proc_CapitalManagement @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT SUM(LedgerBal + CashValue) AS EffectiveCapital, SUM(CashValue) AS MinimumLiquidNetWorth, SUM(OptBuyPrem - OptSellPrem) AS NetBuyPremium,
           SUM(LedgerBal + CashValue) - SUM(OptBuyPrem - OptSellPrem) AS AmountAvailableforMargin, SUM(CashValue) AS Collateral, SUM(LedgerBal) AS Ledger,
           SUM(NetValue) AS ClientValue, SUM(TurnOver) AS TurnOver, SUM(MarginLimit) AS SpanLimit, SUM(SPANMgn) AS Span,
           CASE WHEN SUM(LedgerBal + CashValue) = 0 THEN 0 ELSE SUM(SPANMgn) * 100 / SUM(LedgerBal + CashValue) END AS SpanPercent,
           SUM(ExposureLimit) AS ExposureLimit, SUM(ExposureMgn) AS Exposure,
           CASE WHEN SUM(LedgerBal + CashValue) = 0 THEN 0 ELSE SUM(ExposureMgn) * 100 / SUM(LedgerBal + CashValue) END AS ExposurePercent,
           SUM(TotalMgn) AS TotalMargin, CASE WHEN SUM(LedgerBal + CashValue) = 0 THEN 0 ELSE SUM(TotalMgn) * 100 / SUM(LedgerBal + CashValue) END AS TotalMarginPercent,
           SUM(LedgerBal + CashValue - TotalMgn) AS AvailableMargin,
           CASE WHEN SUM(LedgerBal + CashValue) = 0 THEN 0 ELSE SUM(LedgerBal + CashValue - TotalMgn) * 100 / SUM(LedgerBal + CashValue) END AS AvailableMarginPercent
    FROM dbo.vwMainRiskReport2 WHERE ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
END
GO

-- ---------------------------------------------------------------- client lists, entities, remarks
IF OBJECT_ID('dbo.PROC_ClientsData') IS NOT NULL DROP PROCEDURE dbo.PROC_ClientsData
GO
-- clsBusLogic.10 GetClientData (mdlReq_xHawkEye.10 ProcessClientDataRequest, clientdata): the active clients login
-- @sLoginID sees.
CREATE PROCEDURE dbo.PROC_ClientsData @sLoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT C.ClientCode, C.ClientName, C.BranchID, C.FamilyCode, C.DealerCode AS DealerID FROM dbo.CUSTOMERMASTER C
    WHERE ISNULL(C.Active, 'Y') = 'Y' AND C.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @sLoginID)
    ORDER BY C.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_GetMappedClientsDetails') IS NOT NULL DROP PROCEDURE dbo.PROC_GetMappedClientsDetails
GO
-- clsBusLogic.10 GetMappedData (mdlReq_xHawkEye.10 ProcessMappedDataRequest, MappedData): every client mapped to login
-- @LoginID (its branch's, all for a head-office login).
CREATE PROCEDURE dbo.PROC_GetMappedClientsDetails @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID ORDER BY ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_NewClients') IS NOT NULL DROP PROCEDURE dbo.PROC_NewClients
GO
-- clsbusLogic.8 GetNewClient (mdlReq_xHawkEye.10 ProcessNewClientRequest): the clients login @sLoginID sees that traded
-- today with nothing carried forward and no ledger yet, with the dealer of their first trade.
CREATE PROCEDURE dbo.PROC_NewClients @sLoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT C.ClientCode, C.ClientName, ISNULL((SELECT MIN(T.DealerID) FROM dbo.Trades T WHERE T.ClientCode = C.ClientCode), '') AS DealerID
    FROM dbo.CUSTOMERMASTER C
    WHERE C.ClientCode IN (SELECT ClientCode FROM dbo.Trades) AND C.ClientCode NOT IN (SELECT ClientCode FROM dbo.ClientPositionDaily)
      AND C.ClientCode NOT IN (SELECT ClientCode FROM dbo.Ledger) AND C.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @sLoginID)
    ORDER BY C.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_GetEntityMaster') IS NOT NULL DROP PROCEDURE dbo.Proc_GetEntityMaster
GO
-- clsBusLogic.38 GetBranchIds, GetEntityIds (mdlReq_xHawkEye.35 ProcessGetBranchIds, GetBranchID; MDIRiskPert ReloadEntityID):
-- the entity tree, top down.
CREATE PROCEDURE dbo.Proc_GetEntityMaster
AS
BEGIN
    SET NOCOUNT ON
    SELECT EntityId, ISNULL(EntityName, '') AS EntityName, ParentId, ISNULL(BusinessType, '') AS BusinessType, ISNULL(Lineage, '') AS Lineage, Depth,
           ISNULL(BackOfficeLogin, '') AS BackOfficeLogin
    FROM dbo.EntityMaster ORDER BY Depth, EntityId
END
GO
IF OBJECT_ID('dbo.Proc_DispClientRemarks') IS NOT NULL DROP PROCEDURE dbo.Proc_DispClientRemarks
GO
-- clsBusLogic.11 GetClientRemark, GetClientRemarks (mdlReq_xHawkEye.13 ProcessClientRemark): the remarks on client
-- @ClientCode ('' every client login @LoginID sees), newest first.
CREATE PROCEDURE dbo.Proc_DispClientRemarks @LoginID varchar(20), @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT K.ClientCode, ISNULL(C.ClientName, '') AS Name, K.EntryTime AS Time, K.Remark AS Remarks, K.LoginID
    FROM dbo.ClientRemarks K LEFT JOIN dbo.CUSTOMERMASTER C ON C.ClientCode = K.ClientCode
    WHERE (ISNULL(@ClientCode, '') = '' OR K.ClientCode = @ClientCode) AND K.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
    ORDER BY K.EntryTime DESC
END
GO

-- ---------------------------------------------------------------- commodity margin and position requests, online monitors
IF OBJECT_ID('dbo.Proc_DispCommMargin') IS NOT NULL DROP PROCEDURE dbo.Proc_DispCommMargin
GO
-- clsBusLogic.48 GetCommMarginReq (mdlReq_xHawkEye.47 ProcessCommodityMarginReq, sent as a table): a client's margins per
-- underlying in segment @seg (ExchSegment) now and at the start of the day.
CREATE PROCEDURE dbo.Proc_DispCommMargin @ClientCode varchar(20), @seg int
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, Seg, ScripName, SpanMgn, ExposureMgn, AddExpMgn, TendMgn, AddMgn, SpecialMgn, ISNULL(initspanmgn, 0) AS InitSpanMgn,
           ISNULL(initexpmgn, 0) AS InitExpMgn, SpanMgn + ExposureMgn + AddExpMgn + TendMgn + AddMgn + SpecialMgn AS TotalMgn
    FROM dbo.vwMainClientMgn WHERE ClientCode = @ClientCode AND Seg = @seg ORDER BY ScripName
END
GO
IF OBJECT_ID('dbo.Proc_DispCommMarginApproval') IS NOT NULL DROP PROCEDURE dbo.Proc_DispCommMarginApproval
GO
-- clsBusLogic.48 GetCommMarginApprovalReq (mdlReq_xHawkEye.47 ProcessCommodityMarginApprovalReq): a client's margin in each
-- segment against its margin limit (CUSTOMERMASTER) and the ledger, and whether it needs approval (over either).
CREATE PROCEDURE dbo.Proc_DispCommMarginApproval @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT M.ClientCode, M.Seg, SUM(M.SpanMgn + M.ExposureMgn) AS TotalMgn, MAX(C.MarginLimit) AS MarginLimit, MAX(C.LedgerBal) AS LedgerBal,
           CASE WHEN SUM(M.SpanMgn + M.ExposureMgn) > MAX(C.MarginLimit) + MAX(C.LedgerBal) THEN 'Y' ELSE 'N' END AS NeedsApproval
    FROM dbo.vwMainClientMgn M JOIN dbo.vwMainClients C ON C.ClientCode = M.ClientCode
    WHERE M.ClientCode = @ClientCode GROUP BY M.ClientCode, M.Seg ORDER BY M.Seg
END
GO
IF OBJECT_ID('dbo.Proc_DispCommPosn') IS NOT NULL DROP PROCEDURE dbo.Proc_DispCommPosn
GO
-- clsBusLogic.48 GetCommPosnReq (mdlReq_xHawkEye.46 ProcessCommodityPosnReq, sent as a table): a client's positions in
-- segment @seg (ExchSegment).
CREATE PROCEDURE dbo.Proc_DispCommPosn @ClientCode varchar(20), @seg int
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, Exchange, ScripCode, SymbolSeries, Expiry, StrikePrice, OptType, BOD, BuyQty, BuyAvgRate, SellQty, SellAvgRate, NetQty, LastRate,
           NetValue, M2M, MktLot
    FROM dbo.vwMainPosnReport WHERE ClientCode = @ClientCode AND Seg = @seg ORDER BY SymbolSeries, Expiry
END
GO
IF OBJECT_ID('dbo.Proc_DispCommPosnApproval') IS NOT NULL DROP PROCEDURE dbo.Proc_DispCommPosnApproval
GO
-- clsBusLogic.48 GetCommPosnApprovalReq (mdlReq_xHawkEye.47 ProcessCommodityPosnApprovalReq): a client's open value in
-- each segment against its exposure limit (CUSTOMERMASTER), and whether it needs approval.
CREATE PROCEDURE dbo.Proc_DispCommPosnApproval @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.ClientCode, P.Seg, SUM(ABS(P.NetValue)) AS OpenValue, MAX(C.ExposureLimit) AS ExposureLimit,
           CASE WHEN SUM(ABS(P.NetValue)) > MAX(C.ExposureLimit) THEN 'Y' ELSE 'N' END AS NeedsApproval
    FROM dbo.vwMainPosition P JOIN dbo.vwMainClients C ON C.ClientCode = P.ClientCode
    WHERE P.ClientCode = @ClientCode GROUP BY P.ClientCode, P.Seg ORDER BY P.Seg
END
GO
IF OBJECT_ID('dbo.PROC_MainSegClientRows') IS NOT NULL DROP PROCEDURE dbo.PROC_MainSegClientRows
GO
-- Each client's day in segment @Seg (ExchSegment) for the clients login @LoginId sees: buys, sells, open quantity and
-- value (OI), M2M, margins, ledger and the margin's part of it; the online monitors send it as a table.
CREATE PROCEDURE dbo.PROC_MainSegClientRows @LoginId varchar(20), @Seg int
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.ClientCode, MAX(P.ClientName) AS ClientName, MAX(P.BranchID) AS BranchID, SUM(P.BuyQty) AS BuyQty, SUM(P.BuyValue) AS BuyValue,
           SUM(P.SellQty) AS SellQty, SUM(P.SellValue) AS SellValue, SUM(ABS(P.NetQty)) AS OI, SUM(P.NetValue) AS OIValue, SUM(P.M2M) AS M2M,
           SUM(P.SPANMgn) AS SpanMgn, SUM(P.ExposureMgn) AS ExposureMgn, MAX(C.LedgerBal) AS LedgerBal,
           CASE WHEN MAX(C.LedgerBal) <= 0 THEN 100 ELSE SUM(P.SPANMgn + P.ExposureMgn) * 100 / MAX(C.LedgerBal) END AS MarginPerc
    FROM dbo.vwMainPosition P JOIN dbo.vwMainClients C ON C.ClientCode = P.ClientCode
    WHERE P.Seg = @Seg AND P.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginId)
    GROUP BY P.ClientCode ORDER BY P.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_OnlineMonitorNEW') IS NOT NULL DROP PROCEDURE dbo.Proc_OnlineMonitorNEW
GO
-- clsBusLogic.46 GetOnlineMonitor (mdlReq_xHawkEye.46 ProcessOnlineMonitor: REQ_ONLINEMONITOR_MCXCUR, _MCXSX, _MCXSX_COMM).
CREATE PROCEDURE dbo.Proc_OnlineMonitorNEW @LoginId varchar(20), @Seg int
AS
    EXEC dbo.PROC_MainSegClientRows @LoginId, @Seg
GO
IF OBJECT_ID('dbo.Proc_OnlineMonitorNEW_BSEComm') IS NOT NULL DROP PROCEDURE dbo.Proc_OnlineMonitorNEW_BSEComm
GO
-- clsBusLogic.46 GetOnlineMonitor_BSEComm (mdlReq_xHawkEye.46 ProcessOnlineMonitor_BSEComm, OnlineMonitor_BSEComm).
CREATE PROCEDURE dbo.Proc_OnlineMonitorNEW_BSEComm @LoginId varchar(20), @Seg int
AS
    EXEC dbo.PROC_MainSegClientRows @LoginId, @Seg
GO
IF OBJECT_ID('dbo.Proc_OnlineMonitorNEW_NSEComm') IS NOT NULL DROP PROCEDURE dbo.Proc_OnlineMonitorNEW_NSEComm
GO
-- clsBusLogic.46 GetOnlineMonitor_NSEComm (mdlReq_xHawkEye.46 ProcessOnlineMonitor_NSEComm, OnlineMonitor_NSEComm).
CREATE PROCEDURE dbo.Proc_OnlineMonitorNEW_NSEComm @LoginId varchar(20), @Seg int
AS
    EXEC dbo.PROC_MainSegClientRows @LoginId, @Seg
GO
IF OBJECT_ID('dbo.Proc_OMMOIClientWise') IS NOT NULL DROP PROCEDURE dbo.Proc_OMMOIClientWise
GO
-- clsBusLogic.47 GetOmmOIClientWise (mdlReq_xHawkEye.46 ProcessOmmOIClientWise: REQ_OMM_OI_CLIENTWISE_MCXCOMM, ...): each
-- client's open interest in segment @seg.
CREATE PROCEDURE dbo.Proc_OMMOIClientWise @LoginId varchar(20), @seg int
AS
    EXEC dbo.PROC_MainSegClientRows @LoginId, @seg
GO
IF OBJECT_ID('dbo.Proc_OMMOIClientWise_BSEComm') IS NOT NULL DROP PROCEDURE dbo.Proc_OMMOIClientWise_BSEComm
GO
-- clsBusLogic.47 GetOmmOIClientWise_BSEComm (mdlReq_xHawkEye.46, OmmOIClientWise_BSEComm): BSE commodity (ExchSegment 18).
CREATE PROCEDURE dbo.Proc_OMMOIClientWise_BSEComm @LoginId varchar(20)
AS
    EXEC dbo.PROC_MainSegClientRows @LoginId, 18
GO
IF OBJECT_ID('dbo.Proc_OMMOIClientWise_NSEComm') IS NOT NULL DROP PROCEDURE dbo.Proc_OMMOIClientWise_NSEComm
GO
-- clsBusLogic.47 GetOmmOIClientWise_NSEComm (mdlReq_xHawkEye.46, OmmOIClientWise_NSEComm): NSE commodity (ExchSegment 17).
CREATE PROCEDURE dbo.Proc_OMMOIClientWise_NSEComm @LoginId varchar(20)
AS
    EXEC dbo.PROC_MainSegClientRows @LoginId, 17
GO
IF OBJECT_ID('dbo.Proc_OmmOITMOIV') IS NOT NULL DROP PROCEDURE dbo.Proc_OmmOITMOIV
GO
-- clsBusLogic.46 GetOmmOITMOIV (mdlReq_xHawkEye.46 ProcessOmmOITMOIV: REQ_OMM_OITM_OIV_MCXCOMM, ...): per contract of
-- segment @seg the open interest and its value over the clients login @LoginId sees.
CREATE PROCEDURE dbo.Proc_OmmOITMOIV @LoginId varchar(20), @seg int
AS
BEGIN
    SET NOCOUNT ON
    SELECT SymbolSeries, Expiry, SUM(BOD) AS BOD, SUM(BuyQty) AS BuyQty, SUM(SellQty) AS SellQty, SUM(ABS(NetQty)) AS OI, SUM(ABS(NetValue)) AS OIV,
           MAX(LastRate) AS LastRate, COUNT(DISTINCT ClientCode) AS NoOfClients
    FROM dbo.vwMainPosnReport WHERE Seg = @seg AND ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginId)
    GROUP BY SymbolSeries, Expiry ORDER BY SymbolSeries, Expiry
END
GO
IF OBJECT_ID('dbo.Proc_OmmOITMOIV_BSEComm') IS NOT NULL DROP PROCEDURE dbo.Proc_OmmOITMOIV_BSEComm
GO
-- clsBusLogic.46 GetOmmOITMOIV_BSEComm (mdlReq_xHawkEye.46, OmmOITMOIV_BSEComm): as Proc_OmmOITMOIV.
CREATE PROCEDURE dbo.Proc_OmmOITMOIV_BSEComm @LoginId varchar(20), @seg int
AS
    EXEC dbo.Proc_OmmOITMOIV @LoginId, @seg
GO
IF OBJECT_ID('dbo.Proc_OmmOITMOIV_NSEComm') IS NOT NULL DROP PROCEDURE dbo.Proc_OmmOITMOIV_NSEComm
GO
-- clsBusLogic.46 GetOmmOITMOIV_NSEComm (mdlReq_xHawkEye.46, OmmOITMOIV_NSEComm): as Proc_OmmOITMOIV.
CREATE PROCEDURE dbo.Proc_OmmOITMOIV_NSEComm @LoginId varchar(20), @seg int
AS
    EXEC dbo.Proc_OmmOITMOIV @LoginId, @seg
GO
IF OBJECT_ID('dbo.PROC_OnlineRiskMonitor') IS NOT NULL DROP PROCEDURE dbo.PROC_OnlineRiskMonitor
GO
-- clsBusLogic.48 GetOnlineRiskMonitor (mdlReq_xHawkEye.47, REQ_ONLINERISKMONITOR, sent as a table): the risk row of each
-- client of family @Family ('' all) login @LoginID sees.
CREATE PROCEDURE dbo.PROC_OnlineRiskMonitor @LoginID varchar(20), @Family varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, ClientName, BranchID, FamilyCode, LedgerBal, CashValue AS Collateral, M2M, SPANMgn, ExposureMgn, TotalMgn, ShortFall, UtilPerc, MTMPerc
    FROM dbo.vwMainRiskReport
    WHERE ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID) AND (NoOfScrips > 0 OR LedgerBal <> 0)
      AND (ISNULL(@Family, '') = '' OR FamilyCode = @Family)
    ORDER BY UtilPerc DESC, ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_OnlineRiskMonitorFamily') IS NOT NULL DROP PROCEDURE dbo.PROC_OnlineRiskMonitorFamily
GO
-- clsBusLogic.48 GetOnlineRiskMonitorFamily (mdlReq_xHawkEye.47, REQ_ONLINERISKMONITOR_FAMILY): PROC_OnlineRiskMonitor
-- summed per family.
CREATE PROCEDURE dbo.PROC_OnlineRiskMonitorFamily @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT FamilyCode, COUNT(*) AS NoOfClients, SUM(LedgerBal) AS LedgerBal, SUM(CashValue) AS Collateral, SUM(M2M) AS M2M, SUM(TotalMgn) AS TotalMgn,
           SUM(ShortFall) AS ShortFall
    FROM dbo.vwMainRiskReport
    WHERE ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID) AND (NoOfScrips > 0 OR LedgerBal <> 0)
    GROUP BY FamilyCode ORDER BY FamilyCode
END
GO
IF OBJECT_ID('dbo.PROC_OnlineRiskMonitorDetails') IS NOT NULL DROP PROCEDURE dbo.PROC_OnlineRiskMonitorDetails
GO
-- clsBusLogic.49 GetOnlineRiskMonitorDetails (mdlReq_xHawkEye.48, REQ_ONLINERISKMONITOR_DETAILSREQUEST): the positions of
-- the clients of family @Family.
CREATE PROCEDURE dbo.PROC_OnlineRiskMonitorDetails @LoginID varchar(20), @Family varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwMainPosnReport
    WHERE Family = @Family AND ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
    ORDER BY ClientCode, SymbolSeries
END
GO
