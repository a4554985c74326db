-- The client program's main reports over the socket (xHawkEyeServer mdlReq_xHawkEye*.vb through xHawkEyeDataLayer clsBusLogic.N.vb): the tables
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

IF OBJECT_ID('dbo.MaalPhodoOrders') IS NOT NULL DROP TABLE dbo.MaalPhodoOrders
GO
-- The maal-phodo (sell-off of debit clients) work of each login: Stage 1 the clients whose ledger after M2M is in debit
-- beyond the amount asked (DebitAmt), 2 their open positions to square off, 3 the orders that cover the debit.
CREATE TABLE dbo.MaalPhodoOrders (
    LoginID varchar(20) NOT NULL,
    Stage int NOT NULL,
    ClientCode varchar(20) NOT NULL,
    Exch varchar(2) NULL,
    ExchType varchar(2) NULL,
    ScripCode varchar(20) NULL,
    Symbol varchar(50) NULL,
    Series varchar(10) NULL,
    Expiry int NULL,
    StrikePrice float NULL,
    OptionType varchar(2) NULL,
    BuySell char(1) NULL,
    Qty int NULL,
    Rate float NULL,
    DebitAmt float NULL,
    CreatedOn datetime NOT NULL
)
GO
IF OBJECT_ID('dbo.OfflineOrdersmcx') IS NOT NULL DROP TABLE dbo.OfflineOrdersmcx
GO
-- The offline (MCX) orders the client program's users enter for square-off (clsBusLogic.LiveMarginsAndOfflineOrders setOfflineOrdersmcx bulk
-- copies them by name; proc_offlineorders moves the generated file's rows in from OfflineOrdersmcx1).
CREATE TABLE dbo.OfflineOrdersmcx (
    clientcode varchar(20) NULL, nsescripcode varchar(50) NULL, symbolseries varchar(60) NULL, bod int NULL, rate float NULL, buyqty int NULL,
    buyavgrate float NULL, sellqty int NULL, netqty int NULL, sellavgrate float NULL, lastrate float NULL, enteredby varchar(20) NULL, enteredat datetime NULL
)
GO
IF OBJECT_ID('dbo.OfflineOrdersmcx1') IS NOT NULL DROP TABLE dbo.OfflineOrdersmcx1
GO
-- The rows of one generated order file (clsBusLogic.LiveMarginsAndOfflineOrders setGenerateFile bulk copies them by position, its Select column
-- removed), in OfflineOrdersmcx's columns.
CREATE TABLE dbo.OfflineOrdersmcx1 (
    clientcode varchar(20) NULL, nsescripcode varchar(50) NULL, symbolseries varchar(60) NULL, bod int NULL, rate float NULL, buyqty int NULL,
    buyavgrate float NULL, sellqty int NULL, netqty int NULL, sellavgrate float NULL, lastrate float NULL, enteredby varchar(20) NULL, enteredat datetime NULL
)
GO
IF OBJECT_ID('dbo.DTFileFormats') IS NOT NULL DROP TABLE dbo.DTFileFormats
GO
-- The files the client program's file generator writes (Proc_DTFileGen): the file name, whether it has a header line
-- and its format (CSV or TXT), by serial number.
CREATE TABLE dbo.DTFileFormats (
    SrNo int NOT NULL PRIMARY KEY,
    FileN varchar(100) NOT NULL,
    IsHeader bit NOT NULL DEFAULT 1,
    SaveFormat varchar(10) NOT NULL DEFAULT 'CSV'
)
GO
INSERT INTO dbo.DTFileFormats (SrNo, FileN, IsHeader, SaveFormat) VALUES (1, 'BasketOrder', 1, 'CSV')
GO
INSERT INTO dbo.DTFileFormats (SrNo, FileN, IsHeader, SaveFormat) VALUES (2, 'NSECash', 0, 'TXT')
GO
IF OBJECT_ID('dbo.GUSessions') IS NOT NULL DROP TABLE dbo.GUSessions
GO
-- The status of each trade and RMS session of the GU link (Proc_amdGUTRades, Proc_amdGUTRMS): Kind T trades, R RMS;
-- Flag the message code that set it.
CREATE TABLE dbo.GUSessions (
    SessionID varchar(50) NOT NULL,
    Kind char(1) NOT NULL,
    Flag int NOT NULL,
    UpdatedOn datetime NOT NULL
)
GO
IF OBJECT_ID('dbo.ScripConcentration') IS NOT NULL DROP TABLE dbo.ScripConcentration
GO
-- The scrip concentration of each client (Proc_ProcessScripConcentration): a scrip's value at the last rate in the client's
-- cash positions and its percent of all of them.
CREATE TABLE dbo.ScripConcentration (
    LoginID varchar(20) NOT NULL,
    ClientCode varchar(20) NOT NULL,
    ScripCode varchar(20) NULL,
    Symbol varchar(50) NULL,
    ScripValue float NULL,
    TotalValue float NULL,
    Perc float NULL,
    ProcessedOn datetime NOT NULL
)
GO
IF OBJECT_ID('dbo.fn_MainSeg') IS NOT NULL DROP FUNCTION dbo.fn_MainSeg
GO
-- 1 when a row of segment @Seg (ExchSegment), exchange @Exch and type @ExchType is of the segment a request names: ''
-- or ALL for every segment, else the ExchSegment number, Exch + ExchType ('NC', 'ND', ...), the name (NSECASH, FO, ...)
-- or the client menus' codes (N, B, NB NSE/BSE cash, C cash, F and CFN F&O, CF cash and F&O, CO commodity, CU currency).
CREATE FUNCTION dbo.fn_MainSeg (@Segment varchar(20), @Seg int, @Exch varchar(2), @ExchType varchar(2))
RETURNS int
AS
BEGIN
    IF @Segment IS NULL OR @Segment = '' OR UPPER(@Segment) = 'ALL' RETURN 1
    IF @Segment = CONVERT(varchar(5), @Seg) OR UPPER(@Segment) = @Exch + '' + @ExchType RETURN 1
    IF UPPER(@Segment) IN ('C', 'CASH', 'CM', 'EQ') AND @ExchType = 'C' RETURN 1
    IF UPPER(@Segment) = 'CF' AND @ExchType IN ('C', 'D') RETURN 1
    IF UPPER(@Segment) IN ('FO', 'FNO', 'F&O', 'DERIVATIVES') AND @ExchType = 'D' RETURN 1
    IF UPPER(@Segment) IN ('CU', 'CURR', 'CURRENCY', 'CDS') AND @ExchType = 'U' RETURN 1
    IF UPPER(@Segment) IN ('CO', 'COMM', 'COMMODITY') AND @ExchType IN ('M', 'X') RETURN 1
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
-- The clients each login sees (db/100 LoginClients).
CREATE VIEW dbo.vwMainLoginClients AS
SELECT LoginID, ClientCode FROM dbo.LoginClients
GO
IF OBJECT_ID('dbo.vwMainClients') IS NOT NULL DROP VIEW dbo.vwMainClients
GO
-- The client master with its branch's name (db/001 ClientList) and its ledger balance (credit positive) per segment.
CREATE VIEW dbo.vwMainClients AS
SELECT C.ClientCode, C.ClientName, C.BranchID, C.BranchName, C.GroupCode, C.FamilyCode, C.DealerCode, C.SubBrokerCode, C.ProductCode,
       C.ExposureLimit, C.MarginLimit,
       ISNULL((SELECT SUM(L.LedBal) FROM dbo.ClientLedger L WHERE L.ClientCode = C.ClientCode AND L.Segment = 'EQUITY'), 0) AS LedgerBal,
       ISNULL((SELECT SUM(L.LedBal) FROM dbo.ClientLedger L WHERE L.ClientCode = C.ClientCode AND L.Segment = 'COMMODITY'), 0) AS CommLedgerBal
FROM dbo.ClientList C
GO
IF OBJECT_ID('dbo.vwMainTrades') IS NOT NULL DROP VIEW dbo.vwMainTrades
GO
-- Every trade (db/001 TradeList) with the names the trade reports read: Expiry as text ('' for cash), the NSE symbol as ScripCodeNse.
CREATE VIEW dbo.vwMainTrades AS
SELECT TradeID, Seg, Exch, ExchType, ClientCode, ISNULL(TradeBranch, '') AS BranchID, ScripCode, ScripCodeNse, ScripCodeNse + '' + Series AS SymbolSeries,
       Series, Inst, Side, Buysell, TradeQty, TrdPrice, TradeValue, ISNULL(OrderNo, '0') AS OrderNo, Tradetime AS Ordertime, ISNULL(TradeNo, '0') AS TradeNo,
       ISNULL(TerminalID, '0') AS TerminalID, DealerID, StrikePrice, OptionType, Expiry AS ExpiryN,
       CASE WHEN Expiry = 0 THEN '' ELSE CONVERT(varchar(20), dbo.ntod(Expiry), 120) END AS Expiry, Tradetime, TradeDate,
       CASE Exch WHEN 'N' THEN 'NSE' WHEN 'B' THEN 'BSE' WHEN 'M' THEN 'MCX' ELSE Exch END AS Exchange, Exch + '' + ExchType AS Segment,
       Tradetime AS TradedTime, ISNULL(ClientName, '') AS ClientName, ISNULL(BranchName, '') AS BranchName, ISNULL(ClientBranch, '') AS Branch,
       ISNULL(FamilyCode, '') AS FamilyCode
FROM dbo.TradeList
GO
IF OBJECT_ID('dbo.vwMainPosnSum') IS NOT NULL DROP VIEW dbo.vwMainPosnSum
GO
-- Each client's position per contract: the BOD (ClientPositionDaily) and the day's buys and sells (Trades).
CREATE VIEW dbo.vwMainPosnSum AS
SELECT P.ClientCode, P.Seg, P.Exch, P.ExchType, P.ScripCode, MAX(P.Symbol) AS Symbol, MAX(P.Series) AS Series, MAX(P.Inst) AS Inst,
       P.Expiry, P.StrikePrice, P.OptionType, SUM(P.BOD) AS BOD, SUM(P.BODValue) AS BODValue, SUM(P.BuyQty) AS BuyQty,
       SUM(P.BuyValue) AS BuyValue, SUM(P.SellQty) AS SellQty, SUM(P.SellValue) AS SellValue, MAX(P.TerminalID) AS TerminalID
FROM dbo.PositionLegs P
GROUP BY P.ClientCode, P.Seg, P.Exch, P.ExchType, P.ScripCode, P.Expiry, P.StrikePrice, P.OptionType
GO
IF OBJECT_ID('dbo.vwMainClientMgn') IS NOT NULL DROP VIEW dbo.vwMainClientMgn
GO
-- The margins xSPAN keeps per client and underlying for each segment, with the segment (db/001 ClientMargins).
CREATE VIEW dbo.vwMainClientMgn AS
SELECT * FROM dbo.ClientMargins
GO
IF OBJECT_ID('dbo.vwMainPosition') IS NOT NULL DROP VIEW dbo.vwMainPosition
GO
-- The positions with the columns the position reports read: averages, net quantity and value at the last rate
-- (ScripMaster's, else the BOD rate), M2M = sells - buys - BOD value + net x last rate, the client's SPAN and exposure
-- margin of the underlying (vwMainClientMgn) shared over its contracts by open quantity on derivative rows, and the
-- exposure (VaR) rate of ExposureMargin on cash rows.
CREATE VIEW dbo.vwMainPosition AS
SELECT P.*, P.BOD + P.BuyQty - P.SellQty AS NetQty, P.BuyQty - P.SellQty AS DayNetQty,
       CASE WHEN P.BOD = 0 THEN 0 ELSE P.BODValue / P.BOD END AS Rate,
       CASE WHEN P.BuyQty = 0 THEN 0 ELSE P.BuyValue / P.BuyQty END AS BuyAvgRate,
       CASE WHEN P.SellQty = 0 THEN 0 ELSE P.SellValue / P.SellQty END AS SellAvgRate,
       (P.BOD + P.BuyQty - P.SellQty) * P.LastRate AS NetValue,
       P.SellValue - P.BuyValue - P.BODValue + (P.BOD + P.BuyQty - P.SellQty) * P.LastRate AS M2M,
       P.SellValue - P.BuyValue + (P.BuyQty - P.SellQty) * P.LastRate AS DayM2M,
       CASE WHEN P.ExchType = 'C' THEN 0 ELSE ISNULL((SELECT SUM(M.SpanMgn) FROM dbo.vwMainClientMgn M WHERE M.Seg = P.Seg AND M.ClientCode = P.ClientCode AND M.ScripName = P.Symbol), 0)
            * CASE WHEN P.SymOpen = 0 THEN 1.0 / P.SymRows ELSE ABS(P.BOD + P.BuyQty - P.SellQty) * 1.0 / P.SymOpen END END AS SPANMgn,
       CASE WHEN P.ExchType = 'C' THEN ABS(P.BOD + P.BuyQty - P.SellQty) * P.LastRate * ISNULL((SELECT MAX(X.ExposureMgn) FROM dbo.ExposureMargin X WHERE X.ScripName = P.Symbol), 0) / 100
            ELSE ISNULL((SELECT SUM(M.ExposureMgn) FROM dbo.vwMainClientMgn M WHERE M.Seg = P.Seg AND M.ClientCode = P.ClientCode AND M.ScripName = P.Symbol), 0)
            * CASE WHEN P.SymOpen = 0 THEN 1.0 / P.SymRows ELSE ABS(P.BOD + P.BuyQty - P.SellQty) * 1.0 / P.SymOpen END END AS ExposureMgn
FROM (SELECT S.*, C.ClientName, C.BranchID, C.BranchName, C.GroupCode AS Category, C.FamilyCode,
             CASE S.Exch WHEN 'N' THEN 'NSE' WHEN 'B' THEN 'BSE' WHEN 'M' THEN 'MCX' ELSE S.Exch END AS Exchange,
             S.Symbol AS ScripCodeNSE, S.Symbol + '' + S.Series AS SymbolSeries,
             CASE WHEN S.Expiry = 0 THEN NULL ELSE dbo.ntod(S.Expiry) END AS ExpiryDt,
             ISNULL(M.MktLot, 1) AS MktLot, ISNULL(D.GrpName, '') AS AZCat,
             (SELECT SUM(ABS(X.BOD + X.BuyQty - X.SellQty)) FROM dbo.vwMainPosnSum X WHERE X.ClientCode = S.ClientCode AND X.Seg = S.Seg AND X.Symbol = S.Symbol) AS SymOpen,
             (SELECT COUNT(*) FROM dbo.vwMainPosnSum X WHERE X.ClientCode = S.ClientCode AND X.Seg = S.Seg AND X.Symbol = S.Symbol) AS SymRows,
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
       P.TerminalID, P.TerminalID AS DealerID, 0 AS offlinestatus, CASE WHEN P.Exch = 'B' THEN P.ScripCode ELSE '' END AS BSECode,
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
       ISNULL(SUM(CASE WHEN P.ExchType = 'C' THEN P.BuyValue ELSE 0 END), 0) AS CashBuyAmt, ISNULL(SUM(CASE WHEN P.ExchType = 'C' THEN P.SellValue ELSE 0 END), 0) AS CashSellAmt,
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
-- The client summary under the names of the net margin, day-end margin and risk summary reports (mdlReq_xHawkEye.NetMarginAndObligation, .SummaryReports,
-- .DayEndMarginAndPositions): MA (margin account) is the client's group, RM its dealer; A-category value the cash position at the last rate;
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
-- latest remark (ClientRemarks), the cover as a part of the margins (percent; Cover a fraction).
CREATE VIEW dbo.vwMainRiskReport2 AS
SELECT R.*, R.FamilyCode AS Family, R.FamilyCode AS SubFamily, R.BranchName AS Region, 0 AS ChequeRecd, 0 AS ChequeRec,
       R.CashBuyAmt AS CashBuyValue, R.CashSellAmt AS CashSellValue, R.TotalMgn AS FNOMargin, R.M2M AS TotalM2M, R.LedgerBal + R.SellAmt - R.BuyAmt AS RealTimeLedBal,
       R.LedgerBal + R.SellAmt - R.BuyAmt AS RealTimeLedgerBal, R.LedgerBal + R.SellAmt - R.BuyAmt AS RealTimeLedgerBalance,
       CASE WHEN R.TotalMgn = 0 THEN 1 ELSE (R.CashValue + R.LedgerBal) / R.TotalMgn END AS Cover, R.CashValue AS RealTimeTotalStock, R.ExposureMgn AS ExpMgn, R.OptMTM AS OptLiqValue, R.OptMTM AS OptM2M,
       R.Holding AS HoldingValue, R.Holding AS HoldValue, R.CashM2M AS CMMTM, R.CashM2M AS CMBPL, R.FNOMTM - R.OptMTM AS FUTMTM,
       R.LedgerBal AS CashLedBal, R.LedgerBal AS FNOLedBal, 0 AS NBFCLedBal, R.LedgerBal + R.CommLedgerBal AS TotalLedBal, R.BuyAmt AS TodayBuying,
       R.SellAmt AS TodaySelling, R.CashValue AS OSStkVal, CASE WHEN R.LedgerBal < 0 THEN R.CashValue ELSE 0 END AS DebitStkVal, 0 AS POADpVal,
       0 AS NBFCStk, R.CashValue AS FNOCollVal, R.CashValue AS TotalStkVal, R.CashValue AS TotalStkAHC, R.CashValue AS TotalStock,
       R.LedgerBal + R.CashValue + R.M2M AS SafetyCover, R.MTMPerc AS RiskPerc, R.ExposureMgn AS BuyCMVar, 0 AS SellCMVar, R.SPANMgn AS FNOSpnMgn,
       R.ExposureMgn AS FNOExpMgn, CASE WHEN R.SPANMgn = 0 THEN 0 ELSE (R.LedgerBal + R.CashValue) * 100 / R.SPANMgn END AS FNOSpnCoverPerc,
       R.OptBuyPrem - R.OptSellPrem AS OptPrem, R.OptMTM AS OptValue, R.TotalIncDecMgn AS IncDec, R.CashValue AS BenStocks,
       ISNULL((SELECT SUM(L.LedBal) FROM dbo.ClientLedger L WHERE L.ClientCode = R.ClientCode AND L.Exchange = 'BSE'), 0) AS BSEDrCr,
       ISNULL((SELECT SUM(L.LedBal) FROM dbo.ClientLedger L WHERE L.ClientCode = R.ClientCode AND L.Exchange = 'NSE'), 0) AS NSEDrCr,
       ISNULL((SELECT SUM(L.LedBal) FROM dbo.ClientLedger L WHERE L.ClientCode = R.ClientCode AND L.Exchange = 'MCX'), 0) AS MCXDrCr,
       ISNULL((SELECT SUM(L.LedBal) FROM dbo.ClientLedger L WHERE L.ClientCode = R.ClientCode AND L.Exchange = 'NCDEX'), 0) AS NCDXDrCr,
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
       CASE WHEN R.LedgerBal <= 0 THEN 0 ELSE R.CashValue * 100 / R.LedgerBal END AS CashPerc, R.UtilPerc AS Violperc, R.MarginPerc AS PER,
       R.LedgerBal AS LedBalEquity, R.CommLedgerBal AS LedBalComTrade, R.LedgerBal + R.CommLedgerBal AS LedBalCombined, R.FNOMTM AS FNOPL,
       R.CommM2M AS COMMPL, R.CURRMTM AS CurrPL, R.TotalMgn - R.CommMgn AS MarginFNO, R.CommMgn AS MarginCOMM, R.LedgerBal + R.SellAmt - R.BuyAmt AS RealtimeLedBalEquity,
       R.CommLedgerBal + R.CommM2M AS RealTimeLedComm, R.LedgerBal + R.CommLedgerBal + R.M2M AS RealTimeCombined, R.M2M AS TotalM2MExclLed,
       R.TotalIncDecMgn AS MarginIncDec, R.CashValue AS CollatAHC, R.LedgerBal + R.CommLedgerBal + R.M2M - R.TotalMgn AS NetBal, R.BuyAmt - R.SellAmt AS NetBuy,
       CASE WHEN R.TotalMgn = 0 THEN 100 ELSE (R.CashValue + R.LedgerBal) * 100 / R.TotalMgn END AS coverPerc
FROM dbo.vwMainRiskReport R
GO

IF OBJECT_ID('dbo.vwMainScripDay') IS NOT NULL DROP VIEW dbo.vwMainScripDay
GO
-- Each cash scrip of the scrip master with its day from the trades: the first, highest, lowest and last trade price,
-- trades, volume and value, and the change of the last rate (ScripMaster's) from the previous close.
CREATE VIEW dbo.vwMainScripDay AS
SELECT D.*, D.LastRate - D.PreviousClose AS Changed,
       CASE WHEN D.PreviousClose = 0 THEN 0 ELSE (D.LastRate - D.PreviousClose) * 100 / D.PreviousClose END AS ChangePerc
FROM (SELECT CONVERT(varchar(20), S.ScripCode) AS ScripCode, S.Exch, CASE S.Exch WHEN 'N' THEN 'NSE' WHEN 'B' THEN 'BSE' ELSE S.Exch END AS Exchange,
       ISNULL(S.Name, '') AS ScripName, ISNULL(S.Series, '') AS GroupSeries, COALESCE(NULLIF(S.LastRate, 0), (SELECT MAX(T.Rate) FROM dbo.Trades T WHERE T.Exch = S.Exch AND T.ExchType = S.ExchType AND T.ScripCode = CONVERT(varchar(20), S.ScripCode)
           AND T.TradeID = (SELECT MAX(L.TradeID) FROM dbo.Trades L WHERE L.Exch = S.Exch AND L.ExchType = S.ExchType AND L.ScripCode = CONVERT(varchar(20), S.ScripCode))),
           S.PreviousClose, 0) AS LastRate, ISNULL(S.PreviousClose, 0) AS PreviousClose,
       ISNULL(S.LowerCIR, 0) AS LowerCIR, ISNULL(S.UpperCIR, 0) AS UpperCIR,
       ISNULL((SELECT MIN(T.Rate) FROM dbo.Trades T WHERE T.Exch = S.Exch AND T.ExchType = S.ExchType AND T.ScripCode = CONVERT(varchar(20), S.ScripCode)), 0) AS Low,
       ISNULL((SELECT MAX(T.Rate) FROM dbo.Trades T WHERE T.Exch = S.Exch AND T.ExchType = S.ExchType AND T.ScripCode = CONVERT(varchar(20), S.ScripCode)), 0) AS High,
       ISNULL((SELECT COUNT(*) FROM dbo.Trades T WHERE T.Exch = S.Exch AND T.ExchType = S.ExchType AND T.ScripCode = CONVERT(varchar(20), S.ScripCode)), 0) AS Trades,
       ISNULL((SELECT SUM(T.Qty) FROM dbo.Trades T WHERE T.Exch = S.Exch AND T.ExchType = S.ExchType AND T.ScripCode = CONVERT(varchar(20), S.ScripCode)), 0) AS Volume,
       ISNULL((SELECT SUM(T.Value) FROM dbo.Trades T WHERE T.Exch = S.Exch AND T.ExchType = S.ExchType AND T.ScripCode = CONVERT(varchar(20), S.ScripCode)), 0) AS TradeValue,
       ISNULL((SELECT MIN(T.Rate) FROM dbo.Trades T WHERE T.Exch = S.Exch AND T.ExchType = S.ExchType AND T.ScripCode = CONVERT(varchar(20), S.ScripCode)
               AND T.TradeID = (SELECT MIN(F.TradeID) FROM dbo.Trades F WHERE F.Exch = S.Exch AND F.ExchType = S.ExchType AND F.ScripCode = CONVERT(varchar(20), S.ScripCode))), 0) AS OpenRate
      FROM dbo.ScripMaster S WHERE S.ExchType = 'C') D
GO

IF OBJECT_ID('dbo.vwMainOptionPosn') IS NOT NULL DROP VIEW dbo.vwMainOptionPosn
GO
-- The option positions with the underlying's spot price (the NSE cash scrip of the same name: its last rate, else its
-- previous close) and whether the option is in the money (ITM), out of it (OTM) or at it (ATM), and by how much (Diff).
CREATE VIEW dbo.vwMainOptionPosn AS
SELECT O.*, CASE WHEN O.SpotPrice = O.StrikePrice THEN 'ATM'
                 WHEN (O.OptType IN ('CE', 'CA') AND O.SpotPrice > O.StrikePrice) OR (O.OptType IN ('PE', 'PA') AND O.SpotPrice < O.StrikePrice) THEN 'ITM'
                 ELSE 'OTM' END AS OutOrIn, ABS(O.SpotPrice - O.StrikePrice) AS Diff
FROM (SELECT R.*, ISNULL((SELECT MAX(COALESCE(NULLIF(M.LastRate, 0), M.PreviousClose)) FROM dbo.ScripMaster M
                          WHERE M.Exch = 'N' AND M.ExchType = 'C' AND M.Name = R.ScripCodeNSE), 0) AS SpotPrice
      FROM dbo.vwMainPosnReport R WHERE R.ExchType = 'D' AND R.OptType <> '') O
GO

IF OBJECT_ID('dbo.vwMainHoldingReport') IS NOT NULL DROP VIEW dbo.vwMainHoldingReport
GO
-- Each client's cash scrips as the holding reports (Welvinor BO, CO, holding, position conversion) read them: BOD
-- holding, today's buys and sells, the quantity now, its value at the last rate before and after the haircut (the
-- scrip's VaR rate), the client's ledger debit and the scrip's part of the client's stock.
CREATE VIEW dbo.vwMainHoldingReport AS
SELECT H.*, H.TotalQty * H.LTP AS GrossStockValue, H.TotalQty * H.LTP * (100 - H.Haircut) / 100 AS GrossStockValueAHC,
       H.TotalQty * H.LTP AS GrossStockValueTR, H.TotalQty * H.LTP * (100 - H.Haircut) / 100 AS GrossStockValueAHCTR,
       H.TotalQty * H.LTP * (100 - H.Haircut) / 100 AS VarNetColl, H.TotalQty * H.LTP * (100 - H.Haircut) / 100 AS VarELMNetColl,
       CASE WHEN H.ClientStock = 0 THEN 0 ELSE H.TotalQty * H.LTP * 100 / H.ClientStock END AS ScriptConcentration,
       CASE WHEN H.TotalQty * H.LTP = 0 THEN 0 ELSE H.LedgerDebit * 100 / (H.TotalQty * H.LTP) END AS LTV
FROM (SELECT P.ClientCode, P.ClientName, P.Symbol AS ScripName, P.Symbol AS NSESymbol, P.ScripCode, P.Series, P.ScripCode AS xToken, P.Exchange,
             P.BOD AS BODTotal, P.NetQty AS TotalQty, P.LastRate AS LTP, P.BuyQty AS TDayOpenBuy, P.SellQty AS TDaySell,
             CASE WHEN P.NetQty > 0 THEN P.NetQty ELSE 0 END AS NetBuyPosition, CASE WHEN P.NetQty < 0 THEN -P.NetQty ELSE 0 END AS ShortSellQty,
             ISNULL((SELECT MAX(X.ExposureMgn) FROM dbo.ExposureMargin X WHERE X.ScripName = P.Symbol), 0) AS Haircut,
             CASE WHEN C.LedgerBal < 0 THEN -C.LedgerBal ELSE 0 END AS LedgerDebit, 0 AS SebiMTFDebit, 0 AS RFLLoan, P.BranchID AS Branch,
             C.SubBrokerCode AS Partner, P.BranchName AS Region, P.BranchID AS Zone, P.FamilyCode AS Family, C.DealerCode AS RMCode,
             ISNULL((SELECT MAX(M.ISIN) FROM dbo.ScripMaster M WHERE M.Exch = P.Exch AND M.ExchType = 'C' AND CONVERT(varchar(20), M.ScripCode) = P.ScripCode), '') AS ISIN,
             ISNULL((SELECT SUM(A.NetValue) FROM dbo.vwMainPosition A WHERE A.ClientCode = P.ClientCode AND A.ExchType = 'C' AND A.NetQty > 0), 0) AS ClientStock
      FROM dbo.vwMainPosition P JOIN dbo.vwMainClients C ON C.ClientCode = P.ClientCode WHERE P.ExchType = 'C') H
GO

IF OBJECT_ID('dbo.PROC_GetContextMenuRights') IS NOT NULL DROP PROCEDURE dbo.PROC_GetContextMenuRights
GO
-- clsBusLogic.GetContextMenuData (mdlReq_xHawkEye.DealerSummaryAndITMOTM ProcessGetContextMenuDataRequest): ReportName and Rights of each grid.
CREATE PROCEDURE dbo.PROC_GetContextMenuRights
AS
BEGIN
    SET NOCOUNT ON
    SELECT ReportName, Rights FROM dbo.ContextMenuRights WITH (NOLOCK) ORDER BY ReportName
END
GO
IF OBJECT_ID('dbo.PROC_UpdateRemarks') IS NOT NULL DROP PROCEDURE dbo.PROC_UpdateRemarks
GO
-- clsBusLogic.ArbitrageAndUtilityRequests UpdateRemarks (mdlReq_xHawkEye.AllSegmentPositionsAndAgeing ProcessUpdateRemarks): adds a remark on a client.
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
-- clsBusLogic.PledgeAndOnlineMonitor amdAlerts (mdlReq_xHawkEye.OnlineMonitorAndOI ProcessAmdAlerts): @amdflag 1 adds, 2 modifies, 3 deletes an alert and
-- answers a Msg; any other flag (10 IPO, 11 Levis) lists the alerts of segment @Seg (Msg the alert's text, which the
-- handler shows for the flags it sends no table for).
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
    SELECT Srno, Alert, Type, BasePerc, IncPerc, EmailPerc, TickerText, PopupText, SoundText, EmailFile, Ticker, Popup, Sound, Email, Seg, Alert AS Msg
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
-- clsBusLogic.DownloadFilesAndSegmentPositions getClientPositionII (mdlReq_xHawkEye.CRTIIAndLiveMargin ProcessCRTIIRequest, CRTIIReports): the client's NSE and BSE cash positions.
CREATE PROCEDURE dbo.Proc_ClientPositionBodBseNse @ClientCode varchar(20), @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainPosnRows @ClientCode, @LoginID, 'CASH', 1
GO
IF OBJECT_ID('dbo.Proc_ClientPositionBodBseNseforho') IS NOT NULL DROP PROCEDURE dbo.Proc_ClientPositionBodBseNseforho
GO
-- clsBusLogic.AllClientPositions getClientPositionIIforho (mdlReq_xHawkEye.CRTIIAndLiveMargin ProcessCRTIIRequestHo): as Proc_ClientPositionBodBseNse.
CREATE PROCEDURE dbo.Proc_ClientPositionBodBseNseforho @ClientCode varchar(20), @LoginID varchar(20)
AS
    EXEC dbo.Proc_ClientPositionBodBseNse @ClientCode, @LoginID
GO
IF OBJECT_ID('dbo.Proc_ClientPositionMCXComm') IS NOT NULL DROP PROCEDURE dbo.Proc_ClientPositionMCXComm
GO
-- clsBusLogic.DownloadFilesAndSegmentPositions getClientPositionMCXComm (mdlReq_xHawkEye.CRTReports ProcessCRTMCXCommRequest, code 18017): the client's MCX positions.
CREATE PROCEDURE dbo.Proc_ClientPositionMCXComm @ClientCode varchar(20), @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainPosnRows @ClientCode, @LoginID, 'MCX', 1
GO
IF OBJECT_ID('dbo.Proc_ClientPositionNCDEXComm') IS NOT NULL DROP PROCEDURE dbo.Proc_ClientPositionNCDEXComm
GO
-- clsBusLogic.DownloadFilesAndSegmentPositions getClientPositionNCDEXComm (mdlReq_xHawkEye.CRTIIAndLiveMargin ProcessCRTNCDEXCommRequest, code 18021): the client's NCDEX positions.
CREATE PROCEDURE dbo.Proc_ClientPositionNCDEXComm @ClientCode varchar(20), @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainPosnRows @ClientCode, @LoginID, 'NCDEX', 1
GO
IF OBJECT_ID('dbo.Proc_ClientPositionBodMCXSXCF') IS NOT NULL DROP PROCEDURE dbo.Proc_ClientPositionBodMCXSXCF
GO
-- clsBusLogic.DownloadFilesAndSegmentPositions getClientPositionCFMCXSX (mdlReq_xHawkEye.CRTReports ProcessCRTMCXSXRequest, code 18039; the intraday dashboard's
-- real-time request): the client's positions of @Segment.
CREATE PROCEDURE dbo.Proc_ClientPositionBodMCXSXCF @ClientCode varchar(20), @Segment varchar(20), @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainPosnRows @ClientCode, @LoginID, @Segment, 1
GO
IF OBJECT_ID('dbo.Proc_ClientPositionSLBM') IS NOT NULL DROP PROCEDURE dbo.Proc_ClientPositionSLBM
GO
-- clsBusLogic.ClientPositionsAndRemarks GetClientPositionSLBM (mdlReq_xHawkEye.AllSegmentPositionsAndAgeing ProcessClientPositionSLBMRequest): the client's positions of @Segment.
CREATE PROCEDURE dbo.Proc_ClientPositionSLBM @ClientCode varchar(20), @IsBOD smallint, @Segment varchar(20), @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainPosnRows @ClientCode, @LoginID, @Segment, @IsBOD
GO
IF OBJECT_ID('dbo.Proc_ClientPositionFenlario') IS NOT NULL DROP PROCEDURE dbo.Proc_ClientPositionFenlario
GO
-- clsBusLogic.TerminalAndReportTables GetDtClientPositionData (mdlReq_xHawkEye.StatusUpdatesAndSending ProcessClientPositionFenlarioRequest, sent as a table).
CREATE PROCEDURE dbo.Proc_ClientPositionFenlario @ClientCode varchar(20), @IsBOD smallint, @Segment varchar(20), @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainPosnRows @ClientCode, @LoginID, @Segment, @IsBOD
GO
IF OBJECT_ID('dbo.Proc_NseCommClientPosition') IS NOT NULL DROP PROCEDURE dbo.Proc_NseCommClientPosition
GO
-- clsBusLogic.ClientPositionsAndRemarks GetNseCommClientPosition (mdlReq_xHawkEye.CommPositionsAndCRTNew ProcessNseCommClientPositionDataRequest): NSE commodity
-- (ExchSegment 17) positions; @Filter names one symbol ('' all). @Segment stays unread: the segment is this procedure's own.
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
-- clsBusLogic.ClientPositionsAndRemarks GetBseCommClientPosition (mdlReq_xHawkEye.CommPositionsAndCRTNew ProcessBseCommClientPositionDataRequest): BSE commodity
-- (ExchSegment 18) positions; @Filter names one symbol ('' all). @Segment stays unread: the segment is this procedure's own.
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
-- clsBusLogic.JobbersAndSalesMIS GetCLPosnTMData, GetTMClientPositionData (mdlReq_xHawkEye.TMClientPositions, CLPosnBODTMNew, CLPosnTMBOD): positions of @Segment.
CREATE PROCEDURE dbo.Proc_ClientPositionDataTM @ClientCode varchar(20), @Segment varchar(20), @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainPosnRows @ClientCode, @LoginID, @Segment, 1
GO
IF OBJECT_ID('dbo.Proc_ClientPositionDataCommTM') IS NOT NULL DROP PROCEDURE dbo.Proc_ClientPositionDataCommTM
GO
-- clsBusLogic.JobbersAndSalesMIS GetTMClientPositionData for commodity segments (mdlReq_xHawkEye.TMClientPositions): as Proc_ClientPositionDataTM.
CREATE PROCEDURE dbo.Proc_ClientPositionDataCommTM @ClientCode varchar(20), @Segment varchar(20), @LoginID varchar(20)
AS
    EXEC dbo.Proc_ClientPositionDataTM @ClientCode, @Segment, @LoginID
GO
IF OBJECT_ID('dbo.Proc_ClientPositionDataCurrTM') IS NOT NULL DROP PROCEDURE dbo.Proc_ClientPositionDataCurrTM
GO
-- clsBusLogic.JobbersAndSalesMIS GetTMClientPositionData for currency segments (mdlReq_xHawkEye.TMClientPositions): as Proc_ClientPositionDataTM.
CREATE PROCEDURE dbo.Proc_ClientPositionDataCurrTM @ClientCode varchar(20), @Segment varchar(20), @LoginID varchar(20)
AS
    EXEC dbo.Proc_ClientPositionDataTM @ClientCode, @Segment, @LoginID
GO
IF OBJECT_ID('dbo.Proc_ClientPositionDataAllSegments') IS NOT NULL DROP PROCEDURE dbo.Proc_ClientPositionDataAllSegments
GO
-- clsBusLogic.RiskMonitoring GetClientPositionDataAllSegments (mdlReq_xHawkEye.AllSegmentPositionsAndAgeing, ClientPositionWithBODAllSegments): positions of @Segment.
CREATE PROCEDURE dbo.Proc_ClientPositionDataAllSegments @ClientCode varchar(20), @Segment varchar(20), @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainPosnRows @ClientCode, @LoginID, @Segment, 1
GO
IF OBJECT_ID('dbo.PROC_AllSegmentClientPosn') IS NOT NULL DROP PROCEDURE dbo.PROC_AllSegmentClientPosn
GO
-- clsBusLogic.CurrencyPositionsAndCollateral GetAllSegClientPosnData (mdlReq_xHawkEye.DealerSummaryAndITMOTM ProcessAllSegClientPosnRequest, AllSegmentClientPosition).
CREATE PROCEDURE dbo.PROC_AllSegmentClientPosn @LoginID varchar(20), @ClientCode varchar(20), @Segment varchar(20)
AS
    EXEC dbo.PROC_MainPosnRows @ClientCode, @LoginID, @Segment, 1
GO
IF OBJECT_ID('dbo.Proc_AllClientPositionBodCF1') IS NOT NULL DROP PROCEDURE dbo.Proc_AllClientPositionBodCF1
GO
-- clsBusLogic.AllClientPositions getAllClientPositionCF1 (mdlReq_xHawkEye.CommPositionsAndCRTNew ProcessAllClientsCRTNewRequest1): every client's positions of @Segment.
CREATE PROCEDURE dbo.Proc_AllClientPositionBodCF1 @Segment varchar(20), @IsBOD smallint, @LoginID varchar(20), @ClientCode varchar(20) = ''
AS
    EXEC dbo.PROC_MainPosnRows @ClientCode, @LoginID, @Segment, @IsBOD
GO
IF OBJECT_ID('dbo.Proc_NBFCAllClientPositionBodCF') IS NOT NULL DROP PROCEDURE dbo.Proc_NBFCAllClientPositionBodCF
GO
-- clsBusLogic.AllClientPositions getNBFCAllClientPositionCF (mdlReq_xHawkEye.AllSegmentPositionsAndAgeing ProcessNBFCAllClientsCRTRequest): as Proc_AllClientPositionBodCF1.
CREATE PROCEDURE dbo.Proc_NBFCAllClientPositionBodCF @Segment varchar(20), @IsBOD smallint, @LoginID varchar(20), @ClientCode varchar(20) = ''
AS
    EXEC dbo.Proc_AllClientPositionBodCF1 @Segment, @IsBOD, @LoginID, @ClientCode
GO

-- ---------------------------------------------------------------- trades
IF OBJECT_ID('dbo.PROC_AllTradesData') IS NOT NULL DROP PROCEDURE dbo.PROC_AllTradesData
GO
-- clsBusLogic.LiveMarginsAndOfflineOrders GetTradesData, GetTradesDataNew (mdlReq_xHawkEye.SummaryReports ProcessTradesData: mcReqTradeBoard TB, mcReqTradeNBoard
-- TN, mcReqTradeDelvBoard TD, mcReqTradeBlkDealBoard BD; mdlReq_xHawkEye.TradesData ProcessTradesDataNew): the trades of the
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
      AND (@Type <> 'TB' OR Side = 'B') AND (@Type <> 'TN' OR Side = 'S') AND (@Type <> 'BD' OR TradeValue >= 50000000)
      AND (ISNULL(@scripname, '') = '' OR ScripCodeNse = @scripname) AND (ISNULL(@ClientCode, '') = '' OR ClientCode = @ClientCode)
    ORDER BY Tradetime, TradeID
END
GO
IF OBJECT_ID('dbo.PROC_SLBMTradesData') IS NOT NULL DROP PROCEDURE dbo.PROC_SLBMTradesData
GO
-- clsBusLogic.TradesAndTurnover GetTradesSLBMData (mdlReq_xHawkEye.TradesData ProcessSLBMTradesData, mcReqSLBMTradeBoard with @Type TL): the
-- securities lending trades (instrument type SLB) of the clients login @BranchCode sees. @Type stays unread: its one
-- caller sends TL, the whole list.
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
-- clsBusLogic.TradesAndTurnover GetCustTradesData (mdlReq_xHawkEye.CustomerTurnover ProcessCustTradesRequest: ClBuyTrades TB, ClSellTrades TN,
-- ClAllTrades TD, ClBSExposureReq BD): one client's trades, as PROC_AllTradesData.
CREATE PROCEDURE dbo.PROC_CustomerTrades @ClientCode varchar(20), @BranchCode varchar(20), @Type varchar(10)
AS
    EXEC dbo.PROC_AllTradesData @BranchCode, @Type, NULL, @ClientCode
GO
IF OBJECT_ID('dbo.PROC_AllDealerTradesData') IS NOT NULL DROP PROCEDURE dbo.PROC_AllDealerTradesData
GO
-- clsBusLogic.LiveMarginsAndOfflineOrders GetDealerTradesData (mdlReq_xHawkEye.TradesData ProcessDealerTradesData, mcReqDealerTradesData): the trades that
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
-- clsBusLogic.TradesAndTurnover GetTradesDataUpdate (mdlReq_xHawkEye.TradesData ProcessDealerTradesUpdateData): sets the dealer of the trades of
-- order or trade number @OrdTrdNo of segment @Segment, of the clients login @LoginId sees.
CREATE PROCEDURE dbo.PROC_AllTradesDataUpdate @LoginId varchar(20), @OrdTrdNo varchar(30), @DealerId varchar(20), @Segment varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.Trades SET DealerID = @DealerId
    WHERE (OrderNo = @OrdTrdNo OR TradeNo = @OrdTrdNo) AND dbo.fn_MainSeg(@Segment, Seg, Exch, ExchType) = 1
      AND ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginId)
END
GO
IF OBJECT_ID('dbo.PROC_AllTradesDataUpdateNew') IS NOT NULL DROP PROCEDURE dbo.PROC_AllTradesDataUpdateNew
GO
-- clsBusLogic.TradesAndTurnover GetTradesDataUpdateNew (mdlReq_xHawkEye.TradesData ProcessDealerTradesUpdateDataNew): sets the client's dealer.
-- @SalesPerson stays unread: the client master holds no sales person and this job reads none back.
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
-- clsBusLogic.ScripWiseQtyAndBranchMargin GetClientTrades4Scrip (mdlReq_xHawkEye.TradesAndRiskyClients ProcessTradeRequest): one client's trades in one contract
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
      AND (@Type <> 'TB' OR Side = 'B') AND (@Type <> 'TN' OR Side = 'S')
    ORDER BY Tradetime, TradeID
END
GO
IF OBJECT_ID('dbo.Proc_ClientScripHistoryWiseDetails') IS NOT NULL DROP PROCEDURE dbo.Proc_ClientScripHistoryWiseDetails
GO
-- clsBusLogic.ScripWiseQtyAndBranchMargin GetHistoryClientTrades4Scrip (mdlReq_xHawkEye.TradesAndRiskyClients ProcessTradeRequest): as Proc_ClientScripWiseDetails,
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
      AND (@Type <> 'TB' OR Side = 'B') AND (@Type <> 'TN' OR Side = 'S')
      AND (@DataDt IS NULL OR DATEDIFF(day, TradeDate, @DataDt) = 0)
    ORDER BY Tradetime, TradeID
END
GO

-- ---------------------------------------------------------------- net margin, day-end margin and risk summaries
IF OBJECT_ID('dbo.Proc_AllClients') IS NOT NULL DROP PROCEDURE dbo.Proc_AllClients
GO
-- clsBusLogic.ScripWiseQtyAndBranchMargin GetAllBranchNetMargin with no login (mdlReq_xHawkEye.NetMarginAndObligation ProcessNetMarginAllBrWiseRequest, code 206): the
-- net margin of every client.
CREATE PROCEDURE dbo.Proc_AllClients
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwMainMarginReport ORDER BY BranchID, ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_AllClientsRM') IS NOT NULL DROP PROCEDURE dbo.Proc_AllClientsRM
GO
-- clsBusLogic.ScripWiseQtyAndBranchMargin GetAllBranchNetMargin for login @USERCODE (code 206): the net margin of the clients it sees or whose
-- dealer (RM) it is.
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
-- clsBusLogic.ScripWiseQtyAndBranchMargin GetBranchNetMargin (mdlReq_xHawkEye.NetMarginAndObligation ProcessNetMarginBrWiseRequest, code 204): the net margin of the
-- clients under entity @BrCode (a branch; HO or '' every branch) that login @UserCode sees.
CREATE PROCEDURE dbo.Proc_NetMarginTemp @BrCode varchar(20), @UserCode varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwMainMarginReport
    WHERE (@BrCode = '' OR ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @BrCode))
      AND (@UserCode = '' OR ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @UserCode))
    ORDER BY ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_NetMarginTempRMNEW') IS NOT NULL DROP PROCEDURE dbo.Proc_NetMarginTempRMNEW
GO
-- clsBusLogic.ScripWiseQtyAndBranchMargin GetBranchNetMargin for an RM login: as Proc_NetMarginTemp.
CREATE PROCEDURE dbo.Proc_NetMarginTempRMNEW @BrCode varchar(20), @UserCode varchar(20) = ''
AS
    EXEC dbo.Proc_NetMarginTemp @BrCode, @UserCode
GO
IF OBJECT_ID('dbo.Proc_GetSummaryReportNew') IS NOT NULL DROP PROCEDURE dbo.Proc_GetSummaryReportNew
GO
-- clsBusLogic.RiskyClientsAndPosnLimits GetSummaryReport (mdlReq_xHawkEye.SummaryReports ProcessSummaryReport 191, ProcessSummaryReportPer 192): the clients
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
-- clsBusLogic.RiskyClientsAndPosnLimits GetSummaryReport for an RM login: as Proc_GetSummaryReportNew.
CREATE PROCEDURE dbo.Proc_GetSummaryReportNEWRm @RMCode varchar(20), @RiskPer float
AS
    EXEC dbo.Proc_GetSummaryReportNew @RiskPer, @RMCode
GO
IF OBJECT_ID('dbo.Proc_DayEndReport') IS NOT NULL DROP PROCEDURE dbo.Proc_DayEndReport
GO
-- clsBusLogic.ArbitrageAndUtilityRequests GetDEMReport (mdlReq_xHawkEye.DayEndMarginAndPositions ProcessDayEndMgnReportRequest, DayEndMgnReport): the day-end margin
-- of every client login @Loginid sees.
CREATE PROCEDURE dbo.Proc_DayEndReport @Loginid varchar(20)
AS
    EXEC dbo.Proc_AllClientsRM @Loginid
GO

-- ---------------------------------------------------------------- client and branch summaries, turnover
IF OBJECT_ID('dbo.PROC_MainClientSummRows') IS NOT NULL DROP PROCEDURE dbo.PROC_MainClientSummRows
GO
-- Each client's day in segment @Segment (dbo.fn_MainSeg) for the clients login @LoginID sees, under entity @BranchCode (a branch; HO every branch) and
-- under entity path @Lineage ('' all): buy and sell values, turnover and its share of all (PerCen), trades, BOD holding,
-- P&L (M2M), margins, ledger, the cash squared off in the day (Intraday) and taken to delivery. @Level 1 sums them per branch.
-- @WithZero (the turnover requests' DataWithZero) 0 leaves out the clients with no turnover in the segment.
CREATE PROCEDURE dbo.PROC_MainClientSummRows
    @LoginID varchar(20), @Segment varchar(20), @BranchCode varchar(20) = '', @Lineage varchar(500) = '', @Level int = 0, @WithZero int = 1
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
    WHERE dbo.fn_MainSeg(@Segment, P.Seg, P.Exch, P.ExchType) = 1 AND (ISNULL(@BranchCode, '') = '' OR C.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @BranchCode))
      AND (ISNULL(@Lineage, '') = '' OR E.Lineage LIKE @Lineage + '%')
      AND C.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
    GROUP BY C.BranchID, C.BranchName, C.ClientCode, C.ClientName, C.GroupCode, C.FamilyCode, C.DealerCode, C.LedgerBal
    HAVING @WithZero <> 0 OR SUM(P.BuyValue + P.SellValue) <> 0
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
-- clsBusLogic.RiskyClientsAndPosnLimits GetCustWiseTOver (mdlReq_xHawkEye.CustomerTurnover ProcessCustTOverRequest: ClBuyTOver, ClSellTOver, ClFNOTOver,
-- ClCashTOver): each client's turnover in @Segment, its trades and share of the whole; of branch @BranchCode ('' all);
-- @StrikePriceOpt 0 only the clients who traded in it.
CREATE PROCEDURE dbo.PROC_CustTOver @LoginID varchar(20), @Segment varchar(20), @StrikePriceOpt smallint = 0, @BranchCode varchar(20) = ''
AS
    EXEC dbo.PROC_MainClientSummRows @LoginID, @Segment, @BranchCode, '', 0, @StrikePriceOpt
GO
IF OBJECT_ID('dbo.PROC_CustTOverCommodity') IS NOT NULL DROP PROCEDURE dbo.PROC_CustTOverCommodity
GO
-- clsBusLogic.TurnoverAndTerminalSummaries GetCustWiseCommTOver (mdlReq_xHawkEye.CustomerTurnover ProcessCustCommTOverRequest): as PROC_CustTOver.
CREATE PROCEDURE dbo.PROC_CustTOverCommodity @LoginID varchar(20), @Segment varchar(20), @BranchCode varchar(20) = ''
AS
    EXEC dbo.PROC_MainClientSummRows @LoginID, @Segment, @BranchCode
GO
IF OBJECT_ID('dbo.PROC_CustTOverCurrency') IS NOT NULL DROP PROCEDURE dbo.PROC_CustTOverCurrency
GO
-- clsBusLogic.TurnoverAndTerminalSummaries GetCustWiseCurrTOver (mdlReq_xHawkEye.CustomerTurnover ProcessCustCurrTOverRequest): as PROC_CustTOver (@StrikePrice its @StrikePriceOpt).
CREATE PROCEDURE dbo.PROC_CustTOverCurrency @LoginID varchar(20), @Segment varchar(20), @StrikePrice smallint = 0, @BranchCode varchar(20) = ''
AS
    EXEC dbo.PROC_MainClientSummRows @LoginID, @Segment, @BranchCode, '', 0, @StrikePrice
GO
IF OBJECT_ID('dbo.PROC_GroupWiseTOver') IS NOT NULL DROP PROCEDURE dbo.PROC_GroupWiseTOver
GO
-- clsBusLogic.TurnoverAndTerminalSummaries GetGrpWiseTOver (mdlReq_xHawkEye.GroupBranchTurnover ProcessGrpWiseTOver: GrpBuyTOver, GrpSellTOver, GrpFNOTOver,
-- GrpCashTOver): the turnover of @Segment per branch; @StrikePriceOpt 0 counts only the clients who traded in it.
CREATE PROCEDURE dbo.PROC_GroupWiseTOver @LoginID varchar(20), @Segment varchar(20), @StrikePriceOpt smallint = 0
AS
    EXEC dbo.PROC_MainClientSummRows @LoginID, @Segment, '', '', 1, @StrikePriceOpt
GO
IF OBJECT_ID('dbo.PROC_BranchWiseTOver') IS NOT NULL DROP PROCEDURE dbo.PROC_BranchWiseTOver
GO
-- clsBusLogic.TurnoverAndTerminalSummaries GetBranchWiseTOver (mdlReq_xHawkEye.GroupBranchTurnover ProcessBranchWiseTOver): the turnover of @Segment per branch.
CREATE PROCEDURE dbo.PROC_BranchWiseTOver @LoginID varchar(20), @Segment varchar(20)
AS
    EXEC dbo.PROC_MainClientSummRows @LoginID, @Segment, '', '', 1
GO
IF OBJECT_ID('dbo.PROC_BranchWiseSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_BranchWiseSummary
GO
-- clsBusLogic.TerminalAndReportTables GetBranchWiseSummary (mdlReq_xHawkEye.DTReports ProcessBrWiseSummaryRequest: BrWiseClSummary, BrWiseFnfSummary):
-- per branch the day's buys, sells, ledger, P&L and turnover of segment @Segment (exchange @Exch narrows it: N, B, M...).
-- @Filter 1 only the branches that traded (as PROC_CurrBranchWiseSummary, its currency twin).
CREATE PROCEDURE dbo.PROC_BranchWiseSummary @Segment varchar(20), @Exch varchar(10), @LoginID varchar(20), @Filter int = 0
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Seg varchar(20)
    SET @Seg = @Segment
    IF ISNULL(@Exch, '') <> '' AND LEN(@Segment) = 1 SET @Seg = LEFT(@Exch, 1) + '' + CASE @Segment WHEN 'F' THEN 'D' ELSE @Segment END
    DECLARE @WithZero int
    SET @WithZero = CASE WHEN @Filter = 1 THEN 0 ELSE 1 END
    EXEC dbo.PROC_MainClientSummRows @LoginID, @Seg, '', '', 1, @WithZero
END
GO
IF OBJECT_ID('dbo.PROC_BranchWiseSummaryDetail') IS NOT NULL DROP PROCEDURE dbo.PROC_BranchWiseSummaryDetail
GO
-- clsBusLogic.MaalPhodoAndExchangeSummaries GetBranchWiseSummaryDetail (mdlReq_xHawkEye.UnPledgeAndBranchM2M ProcessBrWiseSummaryDetailsRequest: BrWiseClSummaryDetails,
-- BrWiseFNFSummaryDetails): the clients of branch @BranchCode behind one row of PROC_BranchWiseSummary (@Filter 1 only those that traded).
CREATE PROCEDURE dbo.PROC_BranchWiseSummaryDetail @Segment varchar(20), @BranchCode varchar(20), @Exch varchar(10), @LoginID varchar(20), @Filter int = 0
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Seg varchar(20)
    SET @Seg = @Segment
    IF ISNULL(@Exch, '') <> '' AND LEN(@Segment) = 1 SET @Seg = LEFT(@Exch, 1) + '' + CASE @Segment WHEN 'F' THEN 'D' ELSE @Segment END
    DECLARE @WithZero int
    SET @WithZero = CASE WHEN @Filter = 1 THEN 0 ELSE 1 END
    EXEC dbo.PROC_MainClientSummRows @LoginID, @Seg, @BranchCode, '', 0, @WithZero
END
GO
IF OBJECT_ID('dbo.PROC_EntityWiseBranchSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_EntityWiseBranchSummary
GO
-- clsBusLogic.PayInPayoutAndEntities GetEntityWiseBranchSummary (mdlReq_xHawkEye.BranchSummaryAndCapital ProcessBranchWiseSummaryRequest): per branch under
-- entity path @Lineage (EntityMaster) the day's summary of segment @Segment.
CREATE PROCEDURE dbo.PROC_EntityWiseBranchSummary @usERiD varchar(20), @Segment varchar(20), @Lineage varchar(500)
AS
    EXEC dbo.PROC_MainClientSummRows @usERiD, @Segment, '', @Lineage, 1
GO
IF OBJECT_ID('dbo.PROC_EntityWiseBranchSummaryDetail') IS NOT NULL DROP PROCEDURE dbo.PROC_EntityWiseBranchSummaryDetail
GO
-- clsBusLogic.PayInPayoutAndEntities GetEntityWiseBranchSummary for the last level: the clients of the branches under @Lineage.
CREATE PROCEDURE dbo.PROC_EntityWiseBranchSummaryDetail @usERiD varchar(20), @Segment varchar(20), @Lineage varchar(500)
AS
    EXEC dbo.PROC_MainClientSummRows @usERiD, @Segment, '', @Lineage, 0
GO
IF OBJECT_ID('dbo.PROC_CashClientSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_CashClientSummary
GO
-- clsBusLogic.TurnoverAndTerminalSummaries GetClientSummary (mdlReq_xHawkEye.GroupBranchTurnover ProcessClientSummaryRequest: ClBuyTopTenSummary, ClSellTopTenSummary,
-- ClFNOSummary, ...; @Segment N, B, NB, F, CFN): each client's day in the segment with its net as a part of its ledger
-- (NetSummPerc), F&O gross exposure, holding and the stock still to come (delivery bought today).
CREATE PROCEDURE dbo.PROC_CashClientSummary @Segment varchar(20), @BranchCode varchar(20)
AS
    EXEC dbo.PROC_MainClientSummRows @BranchCode, @Segment, '', '', 0
GO
IF OBJECT_ID('dbo.PROC_CashClientSummaryJM') IS NOT NULL DROP PROCEDURE dbo.PROC_CashClientSummaryJM
GO
-- clsBusLogic.TurnoverAndTerminalSummaries GetClientSummary for client type JMF: as PROC_CashClientSummary.
CREATE PROCEDURE dbo.PROC_CashClientSummaryJM @Segment varchar(20), @BranchCode varchar(20)
AS
    EXEC dbo.PROC_CashClientSummary @Segment, @BranchCode
GO
IF OBJECT_ID('dbo.PROC_CashClientSummaryUNI') IS NOT NULL DROP PROCEDURE dbo.PROC_CashClientSummaryUNI
GO
-- clsBusLogic.TurnoverAndTerminalSummaries GetClientSummary for client type UNI: as PROC_CashClientSummary.
CREATE PROCEDURE dbo.PROC_CashClientSummaryUNI @Segment varchar(20), @BranchCode varchar(20)
AS
    EXEC dbo.PROC_CashClientSummary @Segment, @BranchCode
GO
IF OBJECT_ID('dbo.PROC_DeliveryIntraday') IS NOT NULL DROP PROCEDURE dbo.PROC_DeliveryIntraday
GO
-- clsBusLogic.MaalPhodoAndExchangeSummaries GetDeliveryIntradayTurnoverData (mdlReq_xHawkEye.ExchangeSummaryAndBackOffice, ClientDeliveryVsIntradayTurnover): each client's
-- cash value squared off in the day (Intraday) and taken to delivery, on NSE and BSE.
CREATE PROCEDURE dbo.PROC_DeliveryIntraday @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainClientSummRows @LoginID, 'CASH', '', '', 0
GO

-- ---------------------------------------------------------------- margins
IF OBJECT_ID('dbo.PROC_LatestSPAN') IS NOT NULL DROP PROCEDURE dbo.PROC_LatestSPAN
GO
-- clsBusLogic.OptionGreeksAndSpan GetLatestSPAN (mdlReq_xHawkEye.ScripMarginAndLatestSpan ProcessLatestSPAN, code 182): the NSE F&O SPAN file's margins per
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
-- clsBusLogic.OptionGreeksAndSpan GetBSEFNOLatestSPAN (mdlReq_xHawkEye.MarginScripExpiryShortfall ProcessBSEFNOLatestSPAN, code 19084): as PROC_LatestSPAN from the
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
-- clsBusLogic.FNOM2MSummaryAndScripMargin GetClientWiseScripMargin (mdlReq_xHawkEye.ScripMarginAndLatestSpan ProcessClientWiseScripMarginRequest, code 198): a client's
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
-- clsBusLogic.FNOM2MSummaryAndScripMargin GetScripClientMargin (mdlReq_xHawkEye.ScripMarginAndLatestSpan ProcessScripClientMarginRequest, codes 183 and 176): the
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
-- clsBusLogic.FNOM2MSummaryAndScripMargin GetScripMargin (mdlReq_xHawkEye.RCMAndSpanDetails ProcessScripMarginRequest, code 184): the margins per underlying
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
-- clsBusLogic.FNOM2MSummaryAndScripMargin GetClientMarginHistoryData (mdlReq_xHawkEye.ScripMarginAndLatestSpan ProcessClMgnHistoryRequest, code 193): each client's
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
-- clsBusLogic.LiveMarginsAndOfflineOrders getLiveMargin (mdlReq_xHawkEye.CRTIIAndLiveMargin ProcessLiveMarginRequest, LiveMargin): each client's NSE F&O ledger,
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
-- clsBusLogic.LiveMarginsAndOfflineOrders getMCXLiveMargin (mdlReq_xHawkEye.CRTIIAndLiveMargin ProcessMCXLiveMarginRequest): as PROC_LiveMargin (LedBalMCX, MCXMTM).
CREATE PROCEDURE dbo.PROC_LiveMarginMCX @LoginID varchar(20)
AS
    EXEC dbo.PROC_LiveMargin @LoginID
GO
IF OBJECT_ID('dbo.PROC_LiveMarginNCDEX') IS NOT NULL DROP PROCEDURE dbo.PROC_LiveMarginNCDEX
GO
-- clsBusLogic.LiveMarginsAndOfflineOrders getNCDEXLiveMargin (mdlReq_xHawkEye.OfflineOrdersAndAlerts ProcessNCDEXLiveMarginRequest): as PROC_LiveMargin (LedBalNCDEX, NCDEXMTM).
CREATE PROCEDURE dbo.PROC_LiveMarginNCDEX @LoginID varchar(20)
AS
    EXEC dbo.PROC_LiveMargin @LoginID
GO
IF OBJECT_ID('dbo.PROC_GetSPANFileName') IS NOT NULL DROP PROCEDURE dbo.PROC_GetSPANFileName
GO
-- clsBusLogic.MarginCalcAndShortfall GetSPANFileName (mdlReq_xHawkEye.RCMAndSpanDetails ProcessSPANFileDisplay): the SPAN files uploaded for segment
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
      AND (ISNULL(@BranchCode, '') = '' OR ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @BranchCode))
      AND (ISNULL(@ClientCode, '') = '' OR ClientCode = @ClientCode)
    ORDER BY BranchID, ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_BrWiseFNOM2MSummaryDetails') IS NOT NULL DROP PROCEDURE dbo.PROC_BrWiseFNOM2MSummaryDetails
GO
-- clsBusLogic.MaalPhodoAndExchangeSummaries GetBrWiseFNOM2MSummaryDetails (mdlReq_xHawkEye.UnPledgeAndBranchM2M, BrWiseFNOM2MSummaryDetails): the F&O M2M, margins now
-- and at the start of the day, premiums and obligation of each client of branch @BranchCode.
CREATE PROCEDURE dbo.PROC_BrWiseFNOM2MSummaryDetails @BranchCode varchar(20), @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainRiskRows @LoginID, @BranchCode, ''
GO
IF OBJECT_ID('dbo.PROC_BrWiseFNOM2MSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_BrWiseFNOM2MSummary
GO
-- clsBusLogic.MaalPhodoAndExchangeSummaries GetBrWiseFNOM2MSummary (mdlReq_xHawkEye.UnPledgeAndBranchM2M, BrWiseFNOM2MSummary): PROC_BrWiseFNOM2MSummaryDetails summed per branch.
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
-- clsBusLogic.PayInPayoutAndEntities GetFOSummary (mdlReq_xHawkEye.AllSegmentM2MAndFOSummary ProcessFOSummary, FOSummary): a client's (or every client's) F&O summary.
CREATE PROCEDURE dbo.PROC_FOSUMMARY @LoginID varchar(20), @ClientCode varchar(20)
AS
    EXEC dbo.PROC_MainRiskRows @LoginID, '', @ClientCode
GO
IF OBJECT_ID('dbo.PROC_CombinedMarginMonitor') IS NOT NULL DROP PROCEDURE dbo.PROC_CombinedMarginMonitor
GO
-- clsBusLogic.MarginCalcAndShortfall GetCombinedMgnMonitorData (mdlReq_xHawkEye.MarginMonitor, CombMgnMonitor): each client's funds (ledger, stock),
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
-- clsBusLogic.MarginCalcAndShortfall GetFamilyWiseMarginShortfallData (mdlReq_xHawkEye.MarginMonitor, code 912): per family the SPAN (with the option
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
-- clsBusLogic.RiskMonitoring getMarginShortFallCurrFO (mdlReq_xHawkEye.BranchSummaryAndCapital, MarginShortFallCurrFO): each client's F&O and currency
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
-- clsBusLogic.PayInPayoutAndEntities getMargin_CommRequest (mdlReq_xHawkEye.BranchSummaryAndCapital ProcessMargin_CommRequest, margin_comm): each client's
-- commodity margins and M2M against its ledger and stock.
CREATE PROCEDURE dbo.PROC_NETMARGINCOMM @Loginid varchar(20)
AS
    EXEC dbo.PROC_MainRiskRows @Loginid, '', ''
GO
IF OBJECT_ID('dbo.PROC_CommodityRiskReport') IS NOT NULL DROP PROCEDURE dbo.PROC_CommodityRiskReport
GO
-- clsBusLogic.RiskMonitoring GetCommodityRiskReport (mdlReq_xHawkEye.RiskReports, CommodityRiskReport): each client's commodity margins and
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
-- clsBusLogic.LiveMarginsAndOfflineOrders GetCommRMSReportData (mdlReq_xHawkEye.TradesData, mcReqCommRMSReportData): the clients whose commodity margin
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
-- clsBusLogic.MarketStatistics GetNSEBSESummary (mdlReq_xHawkEye.ExchangeSummaries ProcessNSEBSESummary): each client's NSE and BSE dues (sells -
-- buys), ledger, collateral, margins, combined M2M, shortfall and the funds left.
CREATE PROCEDURE dbo.Proc_NseBseSummary @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.*, ISNULL((SELECT SUM(T.TradeValue * CASE T.Side WHEN 'S' THEN 1 ELSE -1 END) FROM dbo.vwMainTrades T WHERE T.ClientCode = R.ClientCode AND T.Exch = 'B'), 0) AS BSESXDrCr,
           ISNULL((SELECT SUM(T.TradeValue * CASE T.Side WHEN 'S' THEN 1 ELSE -1 END) FROM dbo.vwMainTrades T WHERE T.ClientCode = R.ClientCode AND T.Exch = 'N'), 0) AS NSESXDrCr,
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
-- trades and the last trade's time (D2N); the margins as a part of the ledgers and stock (Utilization, percent).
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
           (SELECT DATEDIFF(second, '1980-01-01', MAX(T.Tradetime)) FROM dbo.vwMainTrades T WHERE T.Exch = P.Exch AND T.ExchType = P.ExchType
              AND T.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)) AS LastTradeTime
    FROM dbo.vwMainPosition P
    WHERE P.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID) AND (ISNULL(@ExchType, '') = '' OR P.ExchType = @ExchType)
    GROUP BY P.Exch, P.ExchType ORDER BY P.Exch, P.ExchType
END
GO
IF OBJECT_ID('dbo.PROC_ExchWisePayInPayout') IS NOT NULL DROP PROCEDURE dbo.PROC_ExchWisePayInPayout
GO
-- clsBusLogic.PayInPayoutAndEntities GetExchangeWisePayInPayout (mdlReq_xHawkEye.PayInPayout, ExchangeWisePayInPayout): the cash segments' buys,
-- sells and net per exchange.
CREATE PROCEDURE dbo.PROC_ExchWisePayInPayout @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainSegSummRows @LoginID, 'C'
GO
IF OBJECT_ID('dbo.Proc_ExchangePayInPayOutDerivativeSegment') IS NOT NULL DROP PROCEDURE dbo.Proc_ExchangePayInPayOutDerivativeSegment
GO
-- clsBusLogic.PayInPayoutAndEntities GetExchangeWisePayInPayoutDerivativeSegment (mdlReq_xHawkEye.PayInPayout, ExchangeWisePayDerivativeSegment): the
-- derivative segments' margins, M2M, option premium and pay-in/pay-out.
CREATE PROCEDURE dbo.Proc_ExchangePayInPayOutDerivativeSegment @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainSegSummRows @LoginID, 'D'
GO
IF OBJECT_ID('dbo.PROC_NetPositionSymbolWise') IS NOT NULL DROP PROCEDURE dbo.PROC_NetPositionSymbolWise
GO
-- clsBusLogic.JobbersAndSalesMIS GetNetPositionSymbolWise (mdlReq_xHawkEye.RiskReports, NetPositionSymbolWise): quantities and values per segment.
CREATE PROCEDURE dbo.PROC_NetPositionSymbolWise @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainSegSummRows @LoginID, ''
GO
IF OBJECT_ID('dbo.PROC_CommTotalTurnOver') IS NOT NULL DROP PROCEDURE dbo.PROC_CommTotalTurnOver
GO
-- clsBusLogic.TradesAndTurnover GetCommTurnOver (mdlReq_xHawkEye.BanCommAndQuery ProcessCommTurnOverRequest, CommTurnOver): the commodity segments'
-- turnover, trades and last trade time.
CREATE PROCEDURE dbo.PROC_CommTotalTurnOver @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainSegSummRows @LoginID, 'M'
GO
IF OBJECT_ID('dbo.PROC_MgnMonitorClient') IS NOT NULL DROP PROCEDURE dbo.PROC_MgnMonitorClient
GO
-- clsBusLogic.SurveillanceAndObligations GetMgnMonitorClientDetails (mdlReq_xHawkEye.BanCommAndQuery ProcessMgnMonitorClientRequest, MgnMonitorClient): per
-- segment the funds (ledgers), margins, M2M, the part of the funds used and an alert when the margins exceed them.
CREATE PROCEDURE dbo.PROC_MgnMonitorClient @LoginId varchar(20)
AS
    EXEC dbo.PROC_MainSegSummRows @LoginId, ''
GO
IF OBJECT_ID('dbo.PROC_ClientExchSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_ClientExchSummary
GO
-- clsBusLogic.MaalPhodoAndExchangeSummaries GetClientExchangeSummary (mdlReq_xHawkEye.ExchangeSummaryAndBackOffice, clientexchsummaryzue): each client's turnover per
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
-- clsBusLogic.MaalPhodoAndExchangeSummaries GetClientExchangeSummaryDetails (mdlReq_xHawkEye.ExchangeSummaryAndBackOffice, ClientExchSummaryDetails): the client's positions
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
-- clsBusLogic.ScripQtyAndAnalysis GetCashScripQty, GetScripAnalysis, getFNOScripQty (mdlReq_xHawkEye.OpeningBalAndCombinedScrip, .ScripAnalysisAndMktPosn: ScripAnalysis and the
-- combined cash and F&O scrip requests): the clients' positions and trades in one scrip.
CREATE PROCEDURE dbo.PROC_IntScripWiseQty @Segment varchar(20), @ScripCode varchar(50), @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainScripRows @Segment, @ScripCode, @LoginID
GO
IF OBJECT_ID('dbo.PROC_IntScripWiseQtyNSEBSE') IS NOT NULL DROP PROCEDURE dbo.PROC_IntScripWiseQtyNSEBSE
GO
-- clsBusLogic.ScripQtyAndAnalysis GetCashScripQty for NSE and BSE together: as PROC_IntScripWiseQty.
CREATE PROCEDURE dbo.PROC_IntScripWiseQtyNSEBSE @Segment varchar(20), @ScripCode varchar(50), @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainScripRows @Segment, @ScripCode, @LoginID
GO
IF OBJECT_ID('dbo.PROC_ScripAnalysis') IS NOT NULL DROP PROCEDURE dbo.PROC_ScripAnalysis
GO
-- clsBusLogic.ScripQtyAndAnalysis GetScripAnalysis (mdlReq_xHawkEye.OpeningBalAndCombinedScrip ProcessScripAnalysisRequest): as PROC_IntScripWiseQty.
CREATE PROCEDURE dbo.PROC_ScripAnalysis @Segment varchar(20), @ScripCode varchar(50), @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainScripRows @Segment, @ScripCode, @LoginID
GO
IF OBJECT_ID('dbo.PROC_ScripwiseCashSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_ScripwiseCashSummary
GO
-- clsBusLogic.TurnoverAndTerminalSummaries GetScripwiseCashSummary (mdlReq_xHawkEye.OfflineOrdersAndAlerts, ClScripWiseSummary): the positions in @ScripName of the
-- clients login @BranchCode sees, segment @Segment.
CREATE PROCEDURE dbo.PROC_ScripwiseCashSummary @ScripName varchar(50), @Segment varchar(20), @BranchCode varchar(20)
AS
    EXEC dbo.PROC_MainScripRows @Segment, @ScripName, @BranchCode
GO
IF OBJECT_ID('dbo.PROC_DerivativeScripMktPosnDetails') IS NOT NULL DROP PROCEDURE dbo.PROC_DerivativeScripMktPosnDetails
GO
-- clsBusLogic.ScripQtyAndAnalysis GetFNOScripMktPosnDetails (mdlReq_xHawkEye.ScripAnalysisAndMktPosn, FNOScripWiseMktPosnDetails): the clients' F&O positions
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
-- clsBusLogic.ScripQtyAndAnalysis GetFNOScripMktPosn (mdlReq_xHawkEye.ScripAnalysisAndMktPosn, FNOScripWiseMktPosn): per underlying the clients' open F&O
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
-- clsBusLogic.PayInPayoutAndEntities CommPositionDetails (mdlReq_xHawkEye.PayInPayout, CommPosnDetails): the clients' positions in commodity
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
-- clsBusLogic.ScripWiseQtyAndBranchMargin GetAZCat (mdlReq_xHawkEye.NetMarginAndObligation ProcessAZCatRequest, AZCatRequest): a client's cash positions with the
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
-- clsBusLogic.ScripWiseQtyAndBranchMargin getTradeBookData (mdlReq_xHawkEye.TradesAndRiskyClients ProcessTradeBookRequest, TradeBook): a client's net quantity per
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
-- clsBusLogic.TerminalAndReportTables GetCLWiseProfitLoss (mdlReq_xHawkEye.TerminalAndClientData ProcessCLWiseProfitLossRequest: ClClientWiseProfitLoss, ...):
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
-- clsBusLogic.TurnoverAndTerminalSummaries GetTerminalSummary (mdlReq_xHawkEye.TerminalAndClientData ProcessTerminalSummayRequest: ClTerminalBuySummary, ...): per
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
-- clsBusLogic.TerminalAndReportTables GetCLWiseTerminal (mdlReq_xHawkEye.TerminalAndClientData ProcessCLWiseTerminal): the clients of terminal @TerminalID with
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
-- clsBusLogic.CurrencyPositionsAndCollateral GetTerminalWiseDealerSummary (mdlReq_xHawkEye.DealerSummaryAndITMOTM, CFTermWiseDealerSummary, ...): the contracts traded
-- from terminal @TerminalID ('' all) in segment @Segment, summed over the clients login @BranchCode sees.
CREATE PROCEDURE dbo.Proc_TerminalWiseSummary @TerminalID varchar(20), @BranchCode varchar(20), @Segment varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT MAX(ScripCode) AS ScripCode, ScripCodeNSE, SymbolSeries, MAX(Series) AS Series, COALESCE(Expiry, dbo.ntod(0)) AS Expiry, StrikePrice, SUM(BOD) AS BOD, MAX(Rate) AS Rate,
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
-- clsBusLogic.ScripQtyAndAnalysis GetClIntraTerminalPosn (mdlReq_xHawkEye.ScripAnalysisAndMktPosn ProcessClIntraDealerRequest: FOClientIntraDayPosition,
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
-- clsBusLogic.RiskMonitoring GetRiskReport (mdlReq_xHawkEye.RiskReports ProcessRiskReport, RiskReport): each client's M2M by kind, ledgers,
-- day's buys and sells, stock, margins and the cover they leave.
CREATE PROCEDURE dbo.PROC_FUTCAP_RiskReport @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainRiskRows @LoginID, '', ''
GO
IF OBJECT_ID('dbo.PROC_XTREM_M2MReport') IS NOT NULL DROP PROCEDURE dbo.PROC_XTREM_M2MReport
GO
-- clsBusLogic.MaalPhodoAndExchangeSummaries GetXM2MReportData (mdlReq_xHawkEye.RCMAndSpanDetails ProcessXM2MReportRequest, codes 207 and 725): each client's cash
-- and F&O M2M, margins and cover, of client @ClientCode, branch @BranchID and family @Family ('' all); @Filter (the
-- request's scrip name; not sent when blank) the clients with a position in it; @Filter1 1 only the clients in loss.
CREATE PROCEDURE dbo.PROC_XTREM_M2MReport @sLoginID varchar(20), @ClientCode varchar(20), @BranchID varchar(20), @Family varchar(20), @Filter varchar(20) = '', @Filter1 int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT BranchID, Family, ClientCode, ClientName, LedBal, ChequeRecd, CashBuyValue, CashSellValue, CashM2M, ShortSell, FNOMargin, SPANMgn, ExpMgn,
           FNOM2M, TotalM2M, OptBuySellPrem, OptLiqValue, OptM2M, RealTimeLedBal, Collateral, LiquidateValue, Cover, ACat, ACatAHC, ZCat,
           HoldingValue, RealTimeTotalStock
    FROM dbo.vwMainRiskReport2
    WHERE ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @sLoginID) AND (NoOfScrips > 0 OR LedgerBal <> 0)
      AND (ISNULL(@ClientCode, '') = '' OR ClientCode = @ClientCode) AND (ISNULL(@BranchID, '') = '' OR BranchID = @BranchID)
      AND (ISNULL(@Family, '') = '' OR FamilyCode = @Family) AND (@Filter1 <> 1 OR M2M < 0)
      AND (ISNULL(@Filter, '') = '' OR ClientCode IN (SELECT ClientCode FROM dbo.vwMainPosition WHERE Symbol = @Filter))
    ORDER BY BranchID, ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_GetControlStatementExchWise') IS NOT NULL DROP PROCEDURE dbo.PROC_GetControlStatementExchWise
GO
-- clsBusLogic.PayInPayoutAndEntities GetControlStatement (mdlReq_xHawkEye.VaRExposureAndControl ProcessControlStatement): each client's dues per exchange (its
-- ledger there), stock, margin and the final balance; @Exch (Equity, Comm or an exchange) picks the clients with a
-- ledger there ('' all).
CREATE PROCEDURE dbo.PROC_GetControlStatementExchWise @LoginID varchar(20), @Exch varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwMainRiskReport2
    WHERE ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID) AND (NoOfScrips > 0 OR LedgerBal <> 0)
      AND (ISNULL(@Exch, '') = '' OR ClientCode IN (SELECT ClientCode FROM dbo.Ledger WHERE Exchange = @Exch OR Segment = CASE WHEN @Exch = 'Comm' THEN 'COMMODITY' ELSE UPPER(@Exch) END))
    ORDER BY ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_ClientExposureReport') IS NOT NULL DROP PROCEDURE dbo.Proc_ClientExposureReport
GO
-- clsBusLogic.PayInPayoutAndEntities GetClientExposureReport (mdlReq_xHawkEye.VaRExposureAndControl, ClientExposureReport): each client's ledger, stock,
-- exposure (margins) and how much of it they cover.
CREATE PROCEDURE dbo.Proc_ClientExposureReport @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainRiskRows @LoginID, '', ''
GO
IF OBJECT_ID('dbo.PROC_ClientWiseUncoveredReport') IS NOT NULL DROP PROCEDURE dbo.PROC_ClientWiseUncoveredReport
GO
-- clsBusLogic.PayInPayoutAndEntities GetClientWiseUncoveredReport (mdlReq_xHawkEye.UncoveredAndConcentration, ClientWiseUncoveredReport): the clients whose ledger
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
-- clsBusLogic.PayInPayoutAndEntities GetBranchOrZoneWiseUncoveredReport (mdlReq_xHawkEye.UncoveredAndConcentration): PROC_ClientWiseUncoveredReport summed per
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
-- clsBusLogic.ConcentrationAndGlobalSurveillance GetCombineMargin (mdlReq_xHawkEye.CombineMarginReport, .AgeingAndMaalRequests: CombineMarginReport, CombineMargin2): each client's margin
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
-- clsBusLogic.PayInPayoutAndEntities GetAllsegmentM2M (mdlReq_xHawkEye.AllSegmentM2MAndFOSummary ProcessAllsegmentM2MReport, AllSegmentM2MReport): a client's (or
-- every client's) M2M in each segment with its ledger and margins.
CREATE PROCEDURE dbo.PROC_AllSegmentM2MReport @LoginID varchar(20), @ClientCode varchar(20)
AS
    EXEC dbo.PROC_MainRiskRows @LoginID, '', @ClientCode
GO
IF OBJECT_ID('dbo.PROC_ALTADOR_M2MReport1') IS NOT NULL DROP PROCEDURE dbo.PROC_ALTADOR_M2MReport1
GO
-- clsBusLogic.TradeApprovalsAndOIV GetNewM2MReport (mdlReq_xHawkEye.MTMAndTradeApproval ProcessNewMTMReport, NewMTMReport): every client's ledger, margins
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
-- clsBusLogic.ConcentrationAndGlobalSurveillance GetClientSummaryNew (mdlReq_xHawkEye.CustomerLastTrade: CMAllClientFutures, CMAllClientCash): each client's ledger,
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
-- clsBusLogic.RiskMonitoring GetCapitalManagement (mdlReq_xHawkEye.BranchSummaryAndCapital, CapitalManagement): the clients' capital in one row: the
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
-- clsBusLogic.TerminalAndReportTables GetClientData (mdlReq_xHawkEye.TerminalAndClientData ProcessClientDataRequest, clientdata): the active clients login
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
-- clsBusLogic.TerminalAndReportTables GetMappedData (mdlReq_xHawkEye.TerminalAndClientData ProcessMappedDataRequest, MappedData): every client mapped to login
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
-- clsBusLogic.RiskyClientsAndPosnLimits GetNewClient (mdlReq_xHawkEye.TerminalAndClientData ProcessNewClientRequest): the clients login @sLoginID sees that traded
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
-- clsBusLogic.PayInPayoutAndEntities GetBranchIds, GetEntityIds (mdlReq_xHawkEye.VaRExposureAndControl ProcessGetBranchIds, GetBranchID; MDIRiskPert ReloadEntityID):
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
-- clsBusLogic.CommodityRiskAndAgeing GetClientRemark, GetClientRemarks (mdlReq_xHawkEye.RemarksStatusAndWelvinor ProcessClientRemark): the remarks on client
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
-- clsBusLogic.MastersAlertsAndApprovals GetCommMarginReq (mdlReq_xHawkEye.StatusUpdatesAndSending ProcessCommodityMarginReq, sent as a table): a client's margins per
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
-- clsBusLogic.MastersAlertsAndApprovals GetCommMarginApprovalReq (mdlReq_xHawkEye.StatusUpdatesAndSending ProcessCommodityMarginApprovalReq): a client's margin in each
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
-- clsBusLogic.MastersAlertsAndApprovals GetCommPosnReq (mdlReq_xHawkEye.OnlineMonitorAndOI ProcessCommodityPosnReq, sent as a table): a client's positions in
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
-- clsBusLogic.MastersAlertsAndApprovals GetCommPosnApprovalReq (mdlReq_xHawkEye.StatusUpdatesAndSending ProcessCommodityPosnApprovalReq): a client's open value in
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
-- clsBusLogic.PledgeAndOnlineMonitor GetOnlineMonitor (mdlReq_xHawkEye.OnlineMonitorAndOI ProcessOnlineMonitor: REQ_ONLINEMONITOR_MCXCUR, _MCXSX, _MCXSX_COMM).
CREATE PROCEDURE dbo.Proc_OnlineMonitorNEW @LoginId varchar(20), @Seg int
AS
    EXEC dbo.PROC_MainSegClientRows @LoginId, @Seg
GO
IF OBJECT_ID('dbo.Proc_OnlineMonitorNEW_BSEComm') IS NOT NULL DROP PROCEDURE dbo.Proc_OnlineMonitorNEW_BSEComm
GO
-- clsBusLogic.PledgeAndOnlineMonitor GetOnlineMonitor_BSEComm (mdlReq_xHawkEye.OnlineMonitorAndOI ProcessOnlineMonitor_BSEComm, OnlineMonitor_BSEComm).
CREATE PROCEDURE dbo.Proc_OnlineMonitorNEW_BSEComm @LoginId varchar(20), @Seg int
AS
    EXEC dbo.PROC_MainSegClientRows @LoginId, @Seg
GO
IF OBJECT_ID('dbo.Proc_OnlineMonitorNEW_NSEComm') IS NOT NULL DROP PROCEDURE dbo.Proc_OnlineMonitorNEW_NSEComm
GO
-- clsBusLogic.PledgeAndOnlineMonitor GetOnlineMonitor_NSEComm (mdlReq_xHawkEye.OnlineMonitorAndOI ProcessOnlineMonitor_NSEComm, OnlineMonitor_NSEComm).
CREATE PROCEDURE dbo.Proc_OnlineMonitorNEW_NSEComm @LoginId varchar(20), @Seg int
AS
    EXEC dbo.PROC_MainSegClientRows @LoginId, @Seg
GO
IF OBJECT_ID('dbo.Proc_OMMOIClientWise') IS NOT NULL DROP PROCEDURE dbo.Proc_OMMOIClientWise
GO
-- clsBusLogic.ClientMaster GetOmmOIClientWise (mdlReq_xHawkEye.OnlineMonitorAndOI ProcessOmmOIClientWise: REQ_OMM_OI_CLIENTWISE_MCXCOMM, ...): each
-- client's open interest in segment @seg.
CREATE PROCEDURE dbo.Proc_OMMOIClientWise @LoginId varchar(20), @seg int
AS
    EXEC dbo.PROC_MainSegClientRows @LoginId, @seg
GO
IF OBJECT_ID('dbo.Proc_OMMOIClientWise_BSEComm') IS NOT NULL DROP PROCEDURE dbo.Proc_OMMOIClientWise_BSEComm
GO
-- clsBusLogic.ClientMaster GetOmmOIClientWise_BSEComm (mdlReq_xHawkEye.OnlineMonitorAndOI, OmmOIClientWise_BSEComm): BSE commodity (ExchSegment 18).
CREATE PROCEDURE dbo.Proc_OMMOIClientWise_BSEComm @LoginId varchar(20)
AS
    EXEC dbo.PROC_MainSegClientRows @LoginId, 18
GO
IF OBJECT_ID('dbo.Proc_OMMOIClientWise_NSEComm') IS NOT NULL DROP PROCEDURE dbo.Proc_OMMOIClientWise_NSEComm
GO
-- clsBusLogic.ClientMaster GetOmmOIClientWise_NSEComm (mdlReq_xHawkEye.OnlineMonitorAndOI, OmmOIClientWise_NSEComm): NSE commodity (ExchSegment 17).
CREATE PROCEDURE dbo.Proc_OMMOIClientWise_NSEComm @LoginId varchar(20)
AS
    EXEC dbo.PROC_MainSegClientRows @LoginId, 17
GO
IF OBJECT_ID('dbo.Proc_OmmOITMOIV') IS NOT NULL DROP PROCEDURE dbo.Proc_OmmOITMOIV
GO
-- clsBusLogic.PledgeAndOnlineMonitor GetOmmOITMOIV (mdlReq_xHawkEye.OnlineMonitorAndOI ProcessOmmOITMOIV: REQ_OMM_OITM_OIV_MCXCOMM, ...): per contract of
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
-- clsBusLogic.PledgeAndOnlineMonitor GetOmmOITMOIV_BSEComm (mdlReq_xHawkEye.OnlineMonitorAndOI, OmmOITMOIV_BSEComm): as Proc_OmmOITMOIV.
CREATE PROCEDURE dbo.Proc_OmmOITMOIV_BSEComm @LoginId varchar(20), @seg int
AS
    EXEC dbo.Proc_OmmOITMOIV @LoginId, @seg
GO
IF OBJECT_ID('dbo.Proc_OmmOITMOIV_NSEComm') IS NOT NULL DROP PROCEDURE dbo.Proc_OmmOITMOIV_NSEComm
GO
-- clsBusLogic.PledgeAndOnlineMonitor GetOmmOITMOIV_NSEComm (mdlReq_xHawkEye.OnlineMonitorAndOI, OmmOITMOIV_NSEComm): as Proc_OmmOITMOIV.
CREATE PROCEDURE dbo.Proc_OmmOITMOIV_NSEComm @LoginId varchar(20), @seg int
AS
    EXEC dbo.Proc_OmmOITMOIV @LoginId, @seg
GO
IF OBJECT_ID('dbo.PROC_OnlineRiskMonitor') IS NOT NULL DROP PROCEDURE dbo.PROC_OnlineRiskMonitor
GO
-- clsBusLogic.MastersAlertsAndApprovals GetOnlineRiskMonitor (mdlReq_xHawkEye.StatusUpdatesAndSending, REQ_ONLINERISKMONITOR, sent as a table): the risk row of each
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
-- clsBusLogic.MastersAlertsAndApprovals GetOnlineRiskMonitorFamily (mdlReq_xHawkEye.StatusUpdatesAndSending, REQ_ONLINERISKMONITOR_FAMILY): PROC_OnlineRiskMonitor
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
-- clsBusLogic.PledgeHistoryAndPMLA GetOnlineRiskMonitorDetails (mdlReq_xHawkEye.PledgeHistoryAndRiskMonitor, REQ_ONLINERISKMONITOR_DETAILSREQUEST): the positions of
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

-- ---------------------------------------------------------------- market statistics from the scrip master and the trades
IF OBJECT_ID('dbo.PROC_MarketGainersLosers') IS NOT NULL DROP PROCEDURE dbo.PROC_MarketGainersLosers
GO
-- clsBusLogic.MarketStatistics GetMarketGainersLosers (mdlReq_xHawkEye.MarketTrends, MarketGainersLosers): the @NoOfRecords scrips of exchange
-- @Exchange (NSE/BSE, '' both) and series @Series ('' all) that rose most since the previous close.
CREATE PROCEDURE dbo.PROC_MarketGainersLosers @Exchange varchar(10), @Series varchar(10), @NoOfRecords int
AS
BEGIN
    SET NOCOUNT ON
    SELECT TOP (@NoOfRecords) ScripCode, ScripName AS Company, GroupSeries AS Grp, LastRate AS LTP, Changed, ChangePerc AS ChangedPercent
    FROM dbo.vwMainScripDay
    WHERE (ISNULL(@Exchange, '') = '' OR Exchange = @Exchange OR Exch = @Exchange) AND (ISNULL(@Series, '') = '' OR GroupSeries = @Series) AND PreviousClose > 0
    ORDER BY ChangePerc DESC
END
GO
IF OBJECT_ID('dbo.PROC_StocksHighLow') IS NOT NULL DROP PROCEDURE dbo.PROC_StocksHighLow
GO
-- clsBusLogic.MarketStatistics GetStocksHighLowData (mdlReq_xHawkEye.MarketTrends, StockHighLow): the day's open, high, low, trades, volume and
-- value (lakh) of the @NoOfRecords most traded scrips of @Exchange and series @GrpSeries.
CREATE PROCEDURE dbo.PROC_StocksHighLow @Exchange varchar(10), @GrpSeries varchar(10), @NoOfRecords int
AS
BEGIN
    SET NOCOUNT ON
    SELECT TOP (@NoOfRecords) ScripCode, ScripName, GroupSeries, LastRate, PreviousClose, OpenRate, LastRate AS CloseRate, High, Low, Trades, Volume,
           TradeValue / 100000 AS ValueInLacs
    FROM dbo.vwMainScripDay
    WHERE (ISNULL(@Exchange, '') = '' OR Exchange = @Exchange OR Exch = @Exchange) AND (ISNULL(@GrpSeries, '') = '' OR GroupSeries = @GrpSeries) AND Trades > 0
    ORDER BY TradeValue DESC
END
GO
IF OBJECT_ID('dbo.PROC_StockTrends') IS NOT NULL DROP PROCEDURE dbo.PROC_StockTrends
GO
-- clsBusLogic.MarketStatistics GetStockTrendsData (mdlReq_xHawkEye.MarketTrends, StockTrends): the @NoOfRecords scrips that rose (@Trends 1) or
-- fell most since the previous close, with the day's high and low (the 52-week ones as far as the data reach).
CREATE PROCEDURE dbo.PROC_StockTrends @Exchange varchar(10), @GrpSeries varchar(10), @Trends bigint, @NoOfRecords int
AS
BEGIN
    SET NOCOUNT ON
    SELECT TOP (@NoOfRecords) ScripCode, ScripName, GroupSeries, LastRate, High AS High52Week, Low AS Low52Week, High, Low, ChangePerc
    FROM dbo.vwMainScripDay
    WHERE (ISNULL(@Exchange, '') = '' OR Exchange = @Exchange OR Exch = @Exchange) AND (ISNULL(@GrpSeries, '') = '' OR GroupSeries = @GrpSeries) AND PreviousClose > 0
    ORDER BY CASE WHEN @Trends = 1 THEN -ChangePerc ELSE ChangePerc END
END
GO
IF OBJECT_ID('dbo.PROC_UnusualVolumeStocks') IS NOT NULL DROP PROCEDURE dbo.PROC_UnusualVolumeStocks
GO
-- clsBusLogic.OpenInterestAndCircuits GetUnusualVolumeStocksData (mdlReq_xHawkEye.MarketTrends, UnusualVolumeStocks): the scrips traded @Volume shares
-- or more today, the @NoOfRecords largest; PrevVolume what the clients carried in (BOD), VolumePerc today's against it.
CREATE PROCEDURE dbo.PROC_UnusualVolumeStocks @Exchange varchar(10), @GrpSeries varchar(10), @Volume bigint, @NoOfRecords int
AS
BEGIN
    SET NOCOUNT ON
    SELECT TOP (@NoOfRecords) D.ScripCode, D.ScripName, D.GroupSeries, D.Volume, D.LastRate, D.PreviousClose, D.OpenRate, D.High, D.Low, D.ChangePerc,
           ISNULL((SELECT SUM(ABS(B.NetQty)) FROM dbo.ClientPositionDaily B WHERE B.Exch = D.Exch AND B.ScripCode = D.ScripCode), 0) AS PrevVolume,
           CASE WHEN ISNULL((SELECT SUM(ABS(B.NetQty)) FROM dbo.ClientPositionDaily B WHERE B.Exch = D.Exch AND B.ScripCode = D.ScripCode), 0) = 0 THEN 0
                ELSE D.Volume * 100 / (SELECT SUM(ABS(B.NetQty)) FROM dbo.ClientPositionDaily B WHERE B.Exch = D.Exch AND B.ScripCode = D.ScripCode) END AS VolumePerc
    FROM dbo.vwMainScripDay D
    WHERE (ISNULL(@Exchange, '') = '' OR D.Exchange = @Exchange OR D.Exch = @Exchange) AND (ISNULL(@GrpSeries, '') = '' OR D.GroupSeries = @GrpSeries)
      AND D.Volume >= @Volume AND D.Volume > 0
    ORDER BY D.Volume DESC
END
GO
IF OBJECT_ID('dbo.PROC_CircuitFilterSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_CircuitFilterSummary
GO
-- clsBusLogic.MarketStatistics GetCircuitFilterSummary (mdlReq_xHawkEye.MarketTrends, CircuitFilterSummary): per series the scrips whose last
-- rate stands at the upper or lower circuit of the scrip master.
CREATE PROCEDURE dbo.PROC_CircuitFilterSummary
AS
BEGIN
    SET NOCOUNT ON
    SELECT GroupSeries AS ScripGroup, SUM(CASE WHEN UpperCIR > 0 AND LastRate >= UpperCIR THEN 1 ELSE 0 END) AS UpperCircuit,
           SUM(CASE WHEN LowerCIR > 0 AND LastRate > 0 AND LastRate <= LowerCIR THEN 1 ELSE 0 END) AS LowerCircuit,
           SUM(CASE WHEN (UpperCIR > 0 AND LastRate >= UpperCIR) OR (LowerCIR > 0 AND LastRate > 0 AND LastRate <= LowerCIR) THEN 1 ELSE 0 END) AS Total
    FROM dbo.vwMainScripDay GROUP BY GroupSeries ORDER BY GroupSeries
END
GO
IF OBJECT_ID('dbo.PROC_MarketBulkDeals') IS NOT NULL DROP PROCEDURE dbo.PROC_MarketBulkDeals
GO
-- clsBusLogic.MarketStatistics GetMarketBulkDeals (mdlReq_xHawkEye.ExchangeSummaries, MarketBulkDeals): a client's buys or sells in a scrip summed over
-- the day when they reach one crore.
CREATE PROCEDURE dbo.PROC_MarketBulkDeals
AS
BEGIN
    SET NOCOUNT ON
    SELECT MAX(T.TradeDate) AS Date, MAX(T.Exchange) AS Exchange, T.ScripCodeNse AS Symbol, T.ScripCodeNse AS SecurityName, T.ClientCode,
           MAX(T.ClientName) AS ClientName, T.Side AS BuySell, SUM(T.TradeQty) AS QuantityTraded, SUM(T.TradeValue) / SUM(T.TradeQty) AS TradePrice,
           SUM(T.TradeValue) AS DealValue, 'Bulk' AS Remarks
    FROM dbo.vwMainTrades T WHERE T.ExchType = 'C'
    GROUP BY T.ClientCode, T.ScripCodeNse, T.Side HAVING SUM(T.TradeValue) >= 10000000
    ORDER BY SUM(T.TradeValue) DESC
END
GO
IF OBJECT_ID('dbo.PROC_MarketBlockDeals') IS NOT NULL DROP PROCEDURE dbo.PROC_MarketBlockDeals
GO
-- clsBusLogic.MarketStatistics GetMarketBlockDeals (mdlReq_xHawkEye.ExchangeSummaries, MarketBlockDeals): the single cash trades of five crore or more.
CREATE PROCEDURE dbo.PROC_MarketBlockDeals
AS
BEGIN
    SET NOCOUNT ON
    SELECT T.TradeDate AS Date, T.Exchange, T.ScripCodeNse AS Symbol, T.ScripCodeNse AS SecurityName, T.ClientName, T.Side AS BuySell,
           T.TradeQty AS QuantityTraded, T.TrdPrice AS TradePrice
    FROM dbo.vwMainTrades T WHERE T.ExchType = 'C' AND T.TradeValue >= 50000000 ORDER BY T.TradeValue DESC
END
GO
IF OBJECT_ID('dbo.PROC_LiveMarketBulkDeals') IS NOT NULL DROP PROCEDURE dbo.PROC_LiveMarketBulkDeals
GO
-- clsBusLogic.MarketStatistics GetLiveMarketBulkDeals (mdlReq_xHawkEye.ExchangeSummaries, LiveMarketBulkDeals): PROC_MarketBulkDeals of the clients login
-- @LoginID sees, on BSE (@BSE 1) and NSE (@NSE 1); @Filter 1 the buys only, 2 the sells only.
CREATE PROCEDURE dbo.PROC_LiveMarketBulkDeals @LoginID varchar(20), @BSE smallint, @NSE smallint, @Filter smallint
AS
BEGIN
    SET NOCOUNT ON
    SELECT MAX(T.TradeDate) AS Date, T.Exchange, MAX(T.ScripCode) AS ScripCode, T.ScripCodeNse AS Symbol, T.ScripCodeNse AS SecurityName, T.ClientCode,
           MAX(T.ClientName) AS ClientName, T.Side AS BuySell, SUM(T.TradeQty) AS QuantityTraded, SUM(T.TradeValue) / SUM(T.TradeQty) AS TradePrice,
           SUM(T.TradeValue) AS DealValue, 'Bulk' AS Remarks
    FROM dbo.vwMainTrades T
    WHERE T.ExchType = 'C' AND ((@BSE = 1 AND T.Exch = 'B') OR (@NSE = 1 AND T.Exch = 'N')) AND (@Filter <> 1 OR T.Side = 'B') AND (@Filter <> 2 OR T.Side = 'S')
      AND T.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
    GROUP BY T.Exchange, T.ClientCode, T.ScripCodeNse, T.Side HAVING SUM(T.TradeValue) >= 10000000
    ORDER BY SUM(T.TradeValue) DESC
END
GO
IF OBJECT_ID('dbo.PROC_InvestorCategorywiseTurnover') IS NOT NULL DROP PROCEDURE dbo.PROC_InvestorCategorywiseTurnover
GO
-- clsBusLogic.MarketStatistics GetInvestorCategorywiseTurnover (mdlReq_xHawkEye.ExchangeSummaries, InvestorCategorywiseTurnover): per day the buys and
-- sells of the clients (codes of the client master) and the proprietary ones (any other code), and both.
CREATE PROCEDURE dbo.PROC_InvestorCategorywiseTurnover
AS
BEGIN
    SET NOCOUNT ON
    SELECT T.TradeDate, SUM(CASE WHEN C.ClientCode IS NOT NULL AND T.BuySell = 'B' THEN T.Value ELSE 0 END) AS ClientBuy,
           SUM(CASE WHEN C.ClientCode IS NOT NULL AND T.BuySell = 'S' THEN T.Value ELSE 0 END) AS ClientSell,
           SUM(CASE WHEN C.ClientCode IS NOT NULL THEN T.Value ELSE 0 END) AS ClientTotal,
           SUM(CASE WHEN C.ClientCode IS NULL AND T.BuySell = 'B' THEN T.Value ELSE 0 END) AS ProprietaryBuy,
           SUM(CASE WHEN C.ClientCode IS NULL AND T.BuySell = 'S' THEN T.Value ELSE 0 END) AS ProprietarySell,
           SUM(CASE WHEN C.ClientCode IS NULL THEN T.Value ELSE 0 END) AS ProprietaryTotal,
           SUM(CASE WHEN T.BuySell = 'B' THEN T.Value ELSE 0 END) AS TOTALBuy, SUM(CASE WHEN T.BuySell = 'S' THEN T.Value ELSE 0 END) AS TOTALSell,
           SUM(T.Value) AS TOTALTotal
    FROM dbo.Trades T LEFT JOIN dbo.CUSTOMERMASTER C ON C.ClientCode = T.ClientCode
    GROUP BY T.TradeDate ORDER BY T.TradeDate
END
GO
IF OBJECT_ID('dbo.PROC_TradingHighlights') IS NOT NULL DROP PROCEDURE dbo.PROC_TradingHighlights
GO
-- clsBusLogic.MarketStatistics GetTradingHighlights (mdlReq_xHawkEye.ExchangeSummaries, TradingHighlights): per segment the scrips traded, the shares
-- (crore) and the turnover (crore) and its part of the whole.
CREATE PROCEDURE dbo.PROC_TradingHighlights
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Total float
    SELECT @Total = SUM(Value) FROM dbo.Trades
    SELECT Exch + '' + ExchType AS Details, COUNT(DISTINCT ScripCode) AS NoofScrips, SUM(Qty) / 10000000.0 AS TotalNoofSharesCrore,
           SUM(Value) / 10000000.0 AS TotalTurnovercrore, CASE WHEN ISNULL(@Total, 0) = 0 THEN 0 ELSE SUM(Value) * 100 / @Total END AS PercnofTotalTurnover
    FROM dbo.Trades GROUP BY Exch, ExchType ORDER BY Exch, ExchType
END
GO
IF OBJECT_ID('dbo.PROC_MarketTurnOver') IS NOT NULL DROP PROCEDURE dbo.PROC_MarketTurnOver
GO
-- clsBusLogic.OpenInterestAndCircuits GetMarketTurnOverData (mdlReq_xHawkEye.MarginMonitor, MarketTurnOver): the derivative trades per instrument type:
-- quantity (lakh), contracts, value (crore) and the put/call ratio of the option quantities; @LoginId (the caller puts
-- the request's instrument name there) one instrument type, '' all. @Filter (the request's iTrends) stays unread:
-- neither the server nor the data layer says which rows its number picks.
CREATE PROCEDURE dbo.PROC_MarketTurnOver @LoginId varchar(20), @Filter varchar(10)
AS
BEGIN
    SET NOCOUNT ON
    SELECT InstType AS InstrumentName, SUM(Qty) / 100000.0 AS TradedQtyInLacs, COUNT(*) AS ContractTraded, SUM(Value) / 10000000.0 AS TradedvalueInCrs,
           CASE WHEN SUM(CASE WHEN OptionType IN ('CE', 'CA') THEN Qty ELSE 0 END) = 0 THEN 0
                ELSE SUM(CASE WHEN OptionType IN ('PE', 'PA') THEN Qty ELSE 0 END) * 1.0 / SUM(CASE WHEN OptionType IN ('CE', 'CA') THEN Qty ELSE 0 END) END AS PCRatio
    FROM dbo.Trades WHERE ExchType = 'D' AND (ISNULL(@LoginId, '') = '' OR InstType = @LoginId) GROUP BY InstType ORDER BY InstType
END
GO
IF OBJECT_ID('dbo.PROC_DerivativesTrends') IS NOT NULL DROP PROCEDURE dbo.PROC_DerivativesTrends
GO
-- clsBusLogic.OpenInterestAndCircuits GetDerivativeTrendsData (mdlReq_xHawkEye.MarketTrends, DerivativesTrends): the @NoOfRecords contracts of instrument
-- @Instrument ('' all) and expiry @Expiry (D2N, 0 all) whose open interest (the clients' open quantity) grew most
-- (@Trends 1) or shrank most since the start of the day (BOD), with the change of the price.
CREATE PROCEDURE dbo.PROC_DerivativesTrends @Instrument varchar(20), @Expiry bigint, @Trends tinyint, @NoOfRecords int
AS
BEGIN
    SET NOCOUNT ON
    SELECT TOP (@NoOfRecords) MAX(Inst) AS InstrumentName, Symbol AS ScripName, Symbol + '' + MAX(OptionType) AS Description, MAX(ExpiryDt) AS Expiry,
           StrikePrice AS StrikeRate, OptionType AS OptType, MAX(LastRate) AS LastRate, SUM(ABS(BOD)) AS PreviousOI, SUM(ABS(NetQty)) AS CurrentOI,
           SUM(BuyQty + SellQty) AS Volume, CASE WHEN MAX(Rate) = 0 THEN 0 ELSE (MAX(LastRate) - MAX(Rate)) * 100 / MAX(Rate) END AS ChangePerc,
           CASE WHEN SUM(ABS(BOD)) = 0 THEN 100 ELSE (SUM(ABS(NetQty)) - SUM(ABS(BOD))) * 100.0 / SUM(ABS(BOD)) END AS ChangeOIPerc,
           MAX(LastRate) AS UnderLyingvalue
    FROM dbo.vwMainPosition
    WHERE ExchType = 'D' AND (ISNULL(@Instrument, '') = '' OR Inst = @Instrument) AND (@Expiry = 0 OR Expiry = @Expiry)
    GROUP BY Symbol, Expiry, StrikePrice, OptionType
    ORDER BY CASE WHEN @Trends = 1 THEN -(SUM(ABS(NetQty)) - SUM(ABS(BOD))) ELSE SUM(ABS(NetQty)) - SUM(ABS(BOD)) END
END
GO
IF OBJECT_ID('dbo.PROC_CustomerLastTrade') IS NOT NULL DROP PROCEDURE dbo.PROC_CustomerLastTrade
GO
-- clsBusLogic.LiveMarginsAndOfflineOrders getCustomerLastTrade (mdlReq_xHawkEye.CustomerLastTrade ProcessCustomerLastTradeRequest, CustomerLastTrade): each client's
-- last trade day per segment (NSE/BSE cash and F&O, MCX and NCDEX commodity, NSE and MCX currency), of symbol @ScripName
-- ('' all).
CREATE PROCEDURE dbo.PROC_CustomerLastTrade @LoginID varchar(20), @ScripName varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT T.ClientCode AS Clientcode, ISNULL(CONVERT(varchar(11), MAX(CASE WHEN T.Seg = 0 THEN T.TradeDate END), 106), '') AS NCashDT, ISNULL(CONVERT(varchar(11), MAX(CASE WHEN T.Seg = 1 THEN T.TradeDate END), 106), '') AS BcashDT,
           ISNULL(CONVERT(varchar(11), MAX(CASE WHEN T.Seg = 2 THEN T.TradeDate END), 106), '') AS NFnoDt, ISNULL(CONVERT(varchar(11), MAX(CASE WHEN T.Seg = 8 THEN T.TradeDate END), 106), '') AS BFNODt,
           ISNULL(CONVERT(varchar(11), MAX(CASE WHEN T.Seg = 4 THEN T.TradeDate END), 106), '') AS MComDt, ISNULL(CONVERT(varchar(11), MAX(CASE WHEN T.Seg = 6 THEN T.TradeDate END), 106), '') AS NComDt,
           ISNULL(CONVERT(varchar(11), MAX(CASE WHEN T.Seg = 3 THEN T.TradeDate END), 106), '') AS NCurDt, ISNULL(CONVERT(varchar(11), MAX(CASE WHEN T.Seg = 5 THEN T.TradeDate END), 106), '') AS MCurDt
    FROM dbo.Trades T
    WHERE (ISNULL(@ScripName, '') = '' OR T.Symbol = @ScripName) AND T.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
    GROUP BY T.ClientCode ORDER BY T.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_AML_Trades') IS NOT NULL DROP PROCEDURE dbo.PROC_AML_Trades
GO
-- clsBusLogic.LiveMarginsAndOfflineOrders getCustomerLastTradeAnalysis (mdlReq_xHawkEye.CustomerLastTrade, CustomerLastTrade1): each client's last trade in segment
-- @Segment and the days since; Color (ARGB) red past 180 days, yellow past 30, else green; @Filter > 0 only those idle that many
-- days or more.
CREATE PROCEDURE dbo.PROC_AML_Trades @LoginID varchar(20), @ClientCode varchar(20), @Filter int, @Segment varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT T.ClientCode AS Clientcode, MAX(T.Exch + '' + T.ExchType) AS Segment, MAX(T.TradeDate) AS LastTrade,
           DATEDIFF(day, MAX(T.TradeDate), GETDATE()) AS DaysSinceLastTrade,
           CASE WHEN DATEDIFF(day, MAX(T.TradeDate), GETDATE()) > 180 THEN -65536 WHEN DATEDIFF(day, MAX(T.TradeDate), GETDATE()) > 30 THEN -256 ELSE -16744448 END AS Color
    FROM dbo.Trades T
    WHERE (ISNULL(@ClientCode, '') = '' OR T.ClientCode = @ClientCode) AND dbo.fn_MainSeg(@Segment, T.Seg, T.Exch, T.ExchType) = 1
      AND T.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
    GROUP BY T.ClientCode HAVING DATEDIFF(day, MAX(T.TradeDate), GETDATE()) >= @Filter
    ORDER BY T.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_MCXNSESummary') IS NOT NULL DROP PROCEDURE dbo.PROC_MCXNSESummary
GO
-- clsBusLogic.MarketStatistics GetNSEMCXSummaryDetails (mdlReq_xHawkEye.MarketDeals ProcessNSEMCXSummary): each client's NSE and MCX dues (its
-- ledger there), collateral, margins, combined M2M, shortfall and the funds left.
CREATE PROCEDURE dbo.PROC_MCXNSESummary @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT *, MCXDrCr AS MCXSXDrCr, NSEDrCr AS NSESXDrCr, MTMPerc AS M2MPerC FROM dbo.vwMainRiskReport2
    WHERE ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID) AND (NoOfScrips > 0 OR LedgerBal <> 0)
    ORDER BY BranchID, ClientCode
END
GO

-- ---------------------------------------------------------------- maal phodo: the sell-off of debit clients
IF OBJECT_ID('dbo.Proc_MaalPhodoClientData') IS NOT NULL DROP PROCEDURE dbo.Proc_MaalPhodoClientData
GO
-- clsBusLogic.CommodityRiskAndAgeing GetMaalProc1Data (mdlReq_xHawkEye.MaalProcessAndFiles ProcessMaalProc1Request, NewMaalPhodoProc1; frmWelvinorSettings
-- Process 1): starts login @LoginID's sell-off anew with the clients whose ledger after M2M is in debit by more than @Amt.
CREATE PROCEDURE dbo.Proc_MaalPhodoClientData @LoginID varchar(20), @Amt varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.MaalPhodoOrders WHERE LoginID = @LoginID
    INSERT INTO dbo.MaalPhodoOrders (LoginID, Stage, ClientCode, DebitAmt, CreatedOn)
    SELECT @LoginID, 1, ClientCode, -(LedgerBal + M2M), GETDATE() FROM dbo.vwMainClientSumm
    WHERE LedgerBal + M2M < -CONVERT(float, ISNULL(NULLIF(@Amt, ''), '0')) AND ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
    SELECT ClientCode, DebitAmt FROM dbo.MaalPhodoOrders WHERE LoginID = @LoginID AND Stage = 1 ORDER BY ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_MaalPhodo_Process_T7') IS NOT NULL DROP PROCEDURE dbo.Proc_MaalPhodo_Process_T7
GO
-- clsBusLogic.CommodityRiskAndAgeing GetMaalProc2Data (mdlReq_xHawkEye.MaalProcessAndFiles, NewMaalPhodoProc2; frmWelvinorSettings Process 2): the open
-- positions of the clients of stage 1, each with the order that squares it off at the last rate.
CREATE PROCEDURE dbo.Proc_MaalPhodo_Process_T7 @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.MaalPhodoOrders WHERE LoginID = @LoginID AND Stage IN (2, 3)
    INSERT INTO dbo.MaalPhodoOrders (LoginID, Stage, ClientCode, Exch, ExchType, ScripCode, Symbol, Series, Expiry, StrikePrice, OptionType, BuySell, Qty, Rate, DebitAmt, CreatedOn)
    SELECT @LoginID, 2, P.ClientCode, P.Exch, P.ExchType, P.ScripCode, P.Symbol, P.Series, P.Expiry, P.StrikePrice, P.OptionType,
           CASE WHEN P.NetQty > 0 THEN 'S' ELSE 'B' END, ABS(P.NetQty), P.LastRate, O.DebitAmt, GETDATE()
    FROM dbo.vwMainPosition P JOIN dbo.MaalPhodoOrders O ON O.ClientCode = P.ClientCode AND O.LoginID = @LoginID AND O.Stage = 1
    WHERE P.NetQty <> 0
    SELECT ClientCode, Symbol, BuySell, Qty, Rate FROM dbo.MaalPhodoOrders WHERE LoginID = @LoginID AND Stage = 2 ORDER BY ClientCode, Symbol
END
GO
IF OBJECT_ID('dbo.Proc_MaalPhodoProcess3') IS NOT NULL DROP PROCEDURE dbo.Proc_MaalPhodoProcess3
GO
-- clsBusLogic.MaalPhodoAndExchangeSummaries GetMaalProc3Data (mdlReq_xHawkEye.MaalProcessAndFiles, NewMaalPhodoProc3; frmWelvinorSettings Process 3): of each stage 2
-- position the quantity that covers the client's debit (plus @Amt) at the last rate, as the sell-off orders.
CREATE PROCEDURE dbo.Proc_MaalPhodoProcess3 @LoginID varchar(20), @Amt varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.MaalPhodoOrders WHERE LoginID = @LoginID AND Stage = 3
    INSERT INTO dbo.MaalPhodoOrders (LoginID, Stage, ClientCode, Exch, ExchType, ScripCode, Symbol, Series, Expiry, StrikePrice, OptionType, BuySell, Qty, Rate, DebitAmt, CreatedOn)
    SELECT LoginID, 3, ClientCode, Exch, ExchType, ScripCode, Symbol, Series, Expiry, StrikePrice, OptionType, BuySell,
           CASE WHEN Rate <= 0 THEN Qty WHEN CEILING((DebitAmt + CONVERT(float, ISNULL(NULLIF(@Amt, ''), '0'))) / Rate) < Qty
                THEN CEILING((DebitAmt + CONVERT(float, ISNULL(NULLIF(@Amt, ''), '0'))) / Rate) ELSE Qty END,
           Rate, DebitAmt, GETDATE()
    FROM dbo.MaalPhodoOrders WHERE LoginID = @LoginID AND Stage = 2
    SELECT ClientCode, Symbol, BuySell, Qty, Rate FROM dbo.MaalPhodoOrders WHERE LoginID = @LoginID AND Stage = 3 ORDER BY ClientCode, Symbol
END
GO
IF OBJECT_ID('dbo.PROC_MainMaalRows') IS NOT NULL DROP PROCEDURE dbo.PROC_MainMaalRows
GO
-- The sell-off rows of login @LoginID ('' every login) at stage @Stage, of exchange @Exch and kind @ExchType ('' all) and
-- client @ClientCode ('' all), with the order's value and the position's M2M at the last rate; @Reverse 1 turns each
-- order round (the buy-back of a sell).
CREATE PROCEDURE dbo.PROC_MainMaalRows @LoginID varchar(20), @Stage int, @Exch varchar(2), @ExchType varchar(2), @ClientCode varchar(20), @Reverse int
AS
BEGIN
    SET NOCOUNT ON
    SELECT O.ClientCode, ISNULL(C.ClientName, '') AS ClientName, ISNULL(C.BranchID, '') AS BranchID, ISNULL(O.Exch, '') AS Exch,
           ISNULL(O.Exch, '') + '' + ISNULL(O.ExchType, '') AS Segment, ISNULL(O.ScripCode, '') AS ScripCode, ISNULL(O.Symbol, '') AS Symbol,
           ISNULL(O.Series, '') AS Series, CASE WHEN ISNULL(O.Expiry, 0) = 0 THEN NULL ELSE dbo.ntod(O.Expiry) END AS Expiry, ISNULL(O.StrikePrice, 0) AS StrikePrice,
           ISNULL(O.OptionType, '') AS OptionType, CASE WHEN @Reverse = 1 AND O.BuySell = 'S' THEN 'B' WHEN @Reverse = 1 THEN 'S' ELSE ISNULL(O.BuySell, '') END AS BuySell,
           ISNULL(O.Qty, 0) AS Qty, ISNULL(O.Rate, 0) AS Rate, ISNULL(O.Qty, 0) * ISNULL(O.Rate, 0) AS Value, O.DebitAmt,
           ISNULL((SELECT SUM(P.M2M) FROM dbo.vwMainPosition P WHERE P.ClientCode = O.ClientCode AND P.ScripCode = O.ScripCode AND P.Exch = O.Exch), 0) AS M2M
    FROM dbo.MaalPhodoOrders O LEFT JOIN dbo.CUSTOMERMASTER C ON C.ClientCode = O.ClientCode
    WHERE (ISNULL(@LoginID, '') = '' OR O.LoginID = @LoginID) AND O.Stage = @Stage AND (@Exch = '' OR O.Exch = @Exch)
      AND (@ExchType = '' OR O.ExchType = @ExchType) AND (ISNULL(@ClientCode, '') = '' OR O.ClientCode = @ClientCode)
    ORDER BY O.ClientCode, O.Symbol
END
GO
IF OBJECT_ID('dbo.Proc_MaalPhodoClientDataDisplay') IS NOT NULL DROP PROCEDURE dbo.Proc_MaalPhodoClientDataDisplay
GO
-- clsBusLogic.CommodityRiskAndAgeing GetMaalDtFileData (mdlReq_xHawkEye.AgeingAndMaalRequests ProcessMaalDTRequest): the clients of stage 1 and their debit.
CREATE PROCEDURE dbo.Proc_MaalPhodoClientDataDisplay @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainMaalRows @LoginID, 1, '', '', '', 0
GO
IF OBJECT_ID('dbo.Proc_MaalPhodoClientDataAnalysisVal') IS NOT NULL DROP PROCEDURE dbo.Proc_MaalPhodoClientDataAnalysisVal
GO
-- clsBusLogic.MaalPhodoAndExchangeSummaries GetMaalValData, clsBusLogic.ClientPositionsAndRemarks getMaalClientData (mdlReq_xHawkEye.MaalProcessAndFiles, NewMaalPhodoFile): a client's stage 2 positions.
CREATE PROCEDURE dbo.Proc_MaalPhodoClientDataAnalysisVal @LoginID varchar(20), @ClientCode varchar(20)
AS
    EXEC dbo.PROC_MainMaalRows @LoginID, 2, '', '', @ClientCode, 0
GO
IF OBJECT_ID('dbo.Proc_MaalPhodoClientDataAnalysisVal1') IS NOT NULL DROP PROCEDURE dbo.Proc_MaalPhodoClientDataAnalysisVal1
GO
-- clsBusLogic.MaalPhodoAndExchangeSummaries GetMaalVal1Data, clsBusLogic.ClientPositionsAndRemarks/.DownloadFilesAndSegmentPositions (mdlReq_xHawkEye.MaalProcessAndFiles, .UnPledgeAndBranchM2M, NewMaalPhodoFile1): a client's stage 3 orders.
CREATE PROCEDURE dbo.Proc_MaalPhodoClientDataAnalysisVal1 @LoginID varchar(20), @ClientCode varchar(20)
AS
    EXEC dbo.PROC_MainMaalRows @LoginID, 3, '', '', @ClientCode, 0
GO
IF OBJECT_ID('dbo.PROC_MaalPhodoM2M') IS NOT NULL DROP PROCEDURE dbo.PROC_MaalPhodoM2M
GO
-- clsBusLogic.CommodityRiskAndAgeing GetMaalPhodoM2MData (mdlReq_xHawkEye.AgeingAndMaalRequests, NewMaalPhodoM2M): the stage 3 orders of exchange @Filter with the M2M.
CREATE PROCEDURE dbo.PROC_MaalPhodoM2M @Filter varchar(20)
AS
    EXEC dbo.PROC_MainMaalRows '', 3, @Filter, '', '', 0
GO
IF OBJECT_ID('dbo.PROC_MaalPhodoM2M1') IS NOT NULL DROP PROCEDURE dbo.PROC_MaalPhodoM2M1
GO
-- clsBusLogic.CommodityRiskAndAgeing GetMaalPhodoM2M1Data (mdlReq_xHawkEye.AgeingAndMaalRequests, NewMaalPhodoM2M1): every stage 2 position with its M2M.
CREATE PROCEDURE dbo.PROC_MaalPhodoM2M1
AS
    EXEC dbo.PROC_MainMaalRows '', 2, '', '', '', 0
GO
IF OBJECT_ID('dbo.Proc_MaalPhodo_Reverse') IS NOT NULL DROP PROCEDURE dbo.Proc_MaalPhodo_Reverse
GO
-- clsBusLogic.TerminalAndReportTables GetReverseData (mdlReq_xHawkEye.AgeingAndMaalRequests, .MaalProcessAndFiles: NewMaalPhodoReverse, 1, 2): the stage 3 orders of exchange @Filter turned round.
CREATE PROCEDURE dbo.Proc_MaalPhodo_Reverse @LoginID varchar(20), @Filter varchar(20)
AS
    EXEC dbo.PROC_MainMaalRows @LoginID, 3, @Filter, '', '', 1
GO
IF OBJECT_ID('dbo.PROC_MaalPhodoCashM2M1') IS NOT NULL DROP PROCEDURE dbo.PROC_MaalPhodoCashM2M1
GO
-- clsBusLogic.MastersAlertsAndApprovals GetMaalPhodoCashM2M1Data (mdlReq_xHawkEye.StatusUpdatesAndSending, MaalPhodoCashMTM1): the stage 2 cash positions with their M2M.
CREATE PROCEDURE dbo.PROC_MaalPhodoCashM2M1 @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainMaalRows @LoginID, 2, '', 'C', '', 0
GO
IF OBJECT_ID('dbo.PROC_MaalPhodoCashM2M2') IS NOT NULL DROP PROCEDURE dbo.PROC_MaalPhodoCashM2M2
GO
-- clsBusLogic.MastersAlertsAndApprovals GetMaalPhodoCashM2M2Data (mdlReq_xHawkEye.StatusUpdatesAndSending, MaalPhodoCashMTM2): the stage 3 cash orders with their M2M.
CREATE PROCEDURE dbo.PROC_MaalPhodoCashM2M2 @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainMaalRows @LoginID, 3, '', 'C', '', 0
GO
IF OBJECT_ID('dbo.Proc_T7ClientI') IS NOT NULL DROP PROCEDURE dbo.Proc_T7ClientI
GO
-- clsBusLogic.ClientPositionsAndRemarks getMaalPhodoFileData (mdlReq_xHawkEye.MaalProcessAndFiles ProcessMaalPhodoFile, MaalPhodoFile), table BasketOrder: every stage 3 order.
CREATE PROCEDURE dbo.Proc_T7ClientI @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainMaalRows @LoginID, 3, '', '', '', 0
GO
IF OBJECT_ID('dbo.Proc_T7ClientII') IS NOT NULL DROP PROCEDURE dbo.Proc_T7ClientII
GO
-- clsBusLogic.ClientPositionsAndRemarks getMaalPhodoFileData, table T7-ClientSelection: the clients of stage 1.
CREATE PROCEDURE dbo.Proc_T7ClientII @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainMaalRows @LoginID, 1, '', '', '', 0
GO
IF OBJECT_ID('dbo.Proc_T7ClientIII') IS NOT NULL DROP PROCEDURE dbo.Proc_T7ClientIII
GO
-- clsBusLogic.ClientPositionsAndRemarks getMaalPhodoFileData, table T7-ClientStock: the stage 2 positions.
CREATE PROCEDURE dbo.Proc_T7ClientIII @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainMaalRows @LoginID, 2, '', '', '', 0
GO
IF OBJECT_ID('dbo.Proc_T7ClientV') IS NOT NULL DROP PROCEDURE dbo.Proc_T7ClientV
GO
-- clsBusLogic.ClientPositionsAndRemarks getMaalPhodoFileData, table BSEFORMAT: the stage 3 BSE cash orders.
CREATE PROCEDURE dbo.Proc_T7ClientV @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainMaalRows @LoginID, 3, 'B', 'C', '', 0
GO
IF OBJECT_ID('dbo.Proc_T7ClientVI') IS NOT NULL DROP PROCEDURE dbo.Proc_T7ClientVI
GO
-- clsBusLogic.ClientPositionsAndRemarks getMaalPhodoFileData, table NSECash: the stage 3 NSE cash orders.
CREATE PROCEDURE dbo.Proc_T7ClientVI @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainMaalRows @LoginID, 3, 'N', 'C', '', 0
GO
IF OBJECT_ID('dbo.Proc_T7ClientVII') IS NOT NULL DROP PROCEDURE dbo.Proc_T7ClientVII
GO
-- clsBusLogic.ClientPositionsAndRemarks getMaalPhodoFileData, table NFOtest: the stage 3 NSE F&O orders.
CREATE PROCEDURE dbo.Proc_T7ClientVII @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainMaalRows @LoginID, 3, 'N', 'D', '', 0
GO
IF OBJECT_ID('dbo.Proc_ReverseClientI') IS NOT NULL DROP PROCEDURE dbo.Proc_ReverseClientI
GO
-- clsBusLogic.DownloadFilesAndSegmentPositions getDownldReverseFileData (mdlReq_xHawkEye.MaalProcessAndFiles ProcessDownloadReverseFiles), table BSEFORMAT: the BSE cash orders turned round.
CREATE PROCEDURE dbo.Proc_ReverseClientI @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainMaalRows @LoginID, 3, 'B', 'C', '', 1
GO
IF OBJECT_ID('dbo.Proc_ReverseClientII') IS NOT NULL DROP PROCEDURE dbo.Proc_ReverseClientII
GO
-- clsBusLogic.DownloadFilesAndSegmentPositions getDownldReverseFileData, table NSECash: the NSE cash orders turned round.
CREATE PROCEDURE dbo.Proc_ReverseClientII @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainMaalRows @LoginID, 3, 'N', 'C', '', 1
GO
IF OBJECT_ID('dbo.Proc_ReverseClientIII') IS NOT NULL DROP PROCEDURE dbo.Proc_ReverseClientIII
GO
-- clsBusLogic.DownloadFilesAndSegmentPositions getDownldReverseFileData, table NFOtest: the NSE F&O orders turned round.
CREATE PROCEDURE dbo.Proc_ReverseClientIII @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainMaalRows @LoginID, 3, 'N', 'D', '', 1
GO
IF OBJECT_ID('dbo.Proc_ReverseClientIV') IS NOT NULL DROP PROCEDURE dbo.Proc_ReverseClientIV
GO
-- clsBusLogic.DownloadFilesAndSegmentPositions getDownldReverseFileData, table BasketOrder: every order turned round.
CREATE PROCEDURE dbo.Proc_ReverseClientIV @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainMaalRows @LoginID, 3, '', '', '', 1
GO
IF OBJECT_ID('dbo.Proc_MTMClientI') IS NOT NULL DROP PROCEDURE dbo.Proc_MTMClientI
GO
-- clsBusLogic.DownloadFilesAndSegmentPositions getDownldMTMFileData (mdlReq_xHawkEye.MaalProcessAndFiles ProcessDownloadMTMFiles), table BSEFORMAT: the BSE cash square-off orders of stage 2.
CREATE PROCEDURE dbo.Proc_MTMClientI @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainMaalRows @LoginID, 2, 'B', 'C', '', 0
GO
IF OBJECT_ID('dbo.Proc_MTMClientII') IS NOT NULL DROP PROCEDURE dbo.Proc_MTMClientII
GO
-- clsBusLogic.DownloadFilesAndSegmentPositions getDownldMTMFileData, table NSECash: the NSE cash square-off orders of stage 2.
CREATE PROCEDURE dbo.Proc_MTMClientII @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainMaalRows @LoginID, 2, 'N', 'C', '', 0
GO
IF OBJECT_ID('dbo.Proc_MTMClientIII') IS NOT NULL DROP PROCEDURE dbo.Proc_MTMClientIII
GO
-- clsBusLogic.DownloadFilesAndSegmentPositions getDownldMTMFileData, table NFOtest: the NSE F&O square-off orders of stage 2.
CREATE PROCEDURE dbo.Proc_MTMClientIII @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainMaalRows @LoginID, 2, 'N', 'D', '', 0
GO
IF OBJECT_ID('dbo.Proc_MTMClientIV') IS NOT NULL DROP PROCEDURE dbo.Proc_MTMClientIV
GO
-- clsBusLogic.DownloadFilesAndSegmentPositions getDownldMTMFileData, table BasketOrder: every square-off order of stage 2.
CREATE PROCEDURE dbo.Proc_MTMClientIV @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainMaalRows @LoginID, 2, '', '', '', 0
GO
IF OBJECT_ID('dbo.Proc_T7ClientIV') IS NOT NULL DROP PROCEDURE dbo.Proc_T7ClientIV
GO
-- clsBusLogic.ClientPositionsAndRemarks getMaalPhodoFileData, table T7-ClientSummary: per client of login @LoginID its debit, the value of its
-- positions (stage 2) and of the orders that cover it (stage 3).
CREATE PROCEDURE dbo.Proc_T7ClientIV @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, MAX(DebitAmt) AS DebitAmt, SUM(CASE WHEN Stage = 2 THEN Qty * Rate ELSE 0 END) AS PositionValue,
           SUM(CASE WHEN Stage = 3 THEN Qty * Rate ELSE 0 END) AS OrderValue
    FROM dbo.MaalPhodoOrders WHERE LoginID = @LoginID GROUP BY ClientCode ORDER BY ClientCode
END
GO

-- ---------------------------------------------------------------- ageing, SMS and alerts
IF OBJECT_ID('dbo.PROC_AgeingData') IS NOT NULL DROP PROCEDURE dbo.PROC_AgeingData
GO
-- clsBusLogic.OtherExchangesAndPhodo GetAgeingReportData, frmAgeing SubmitRequest (mdlReq_xHawkEye.AllSegmentPositionsAndAgeing ProcessAgeingReport): the clients whose
-- ledger is in debit (@BalanceType 0, the form's first choice), in credit (1) or either, by more than @BalanceRs, whose oldest open voucher is more
-- than @BalanceInfo days old and who have not traded for @TradesInfo days; Datadt that voucher's day (D2N). @ClientType
-- 1 only the clients with a position, 2 only those without.
-- @ColData stays unread: it is the form's column check boxes (frmAgeing GetColData), which pick no rows.
CREATE PROCEDURE dbo.PROC_AgeingData @BalanceType int, @ClientType int, @BalanceInfo int, @TradesInfo int, @BalanceRs decimal(18, 2), @ColData varchar(500)
AS
BEGIN
    SET NOCOUNT ON
    SELECT S.ClientCode, S.ClientName, S.BranchID, S.LedgerBal AS LedBal,
           DATEDIFF(second, '1980-01-01', (SELECT MIN(L.VoucherDate) FROM dbo.Ledger L WHERE L.ClientCode = S.ClientCode)) AS Datadt
    FROM dbo.vwMainClientSumm S
    WHERE (@BalanceType <> 0 OR S.LedgerBal < 0) AND (@BalanceType <> 1 OR S.LedgerBal > 0) AND ABS(S.LedgerBal) > @BalanceRs
      AND ISNULL(DATEDIFF(day, (SELECT MIN(L.VoucherDate) FROM dbo.Ledger L WHERE L.ClientCode = S.ClientCode), GETDATE()), 0) >= @BalanceInfo
      AND ISNULL(DATEDIFF(day, (SELECT MAX(T.TradeDate) FROM dbo.Trades T WHERE T.ClientCode = S.ClientCode), GETDATE()), 99999) >= @TradesInfo
      AND (@ClientType <> 1 OR S.NoOfScrips > 0) AND (@ClientType <> 2 OR S.NoOfScrips = 0)
    ORDER BY S.LedgerBal
END
GO
IF OBJECT_ID('dbo.Proc_NewAgeingReport') IS NOT NULL DROP PROCEDURE dbo.Proc_NewAgeingReport
GO
-- clsBusLogic.CommodityRiskAndAgeing GetAgeingData (mdlReq_xHawkEye.AgeingAndMaalRequests ProcessAgeingNewReportRequest, sent as a table): each client's ledger
-- (segment @Segment: EQUITY, COMMODITY, '' both) by the age of its vouchers: up to 30 days, 31-60, 61-90 and older.
CREATE PROCEDURE dbo.Proc_NewAgeingReport @LoginID varchar(20), @ClientCode varchar(20), @Segment varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT L.ClientCode, SUM(CASE WHEN L.DrCr = 'C' THEN L.Amount ELSE -L.Amount END) AS LedgerBal,
           SUM(CASE WHEN DATEDIFF(day, L.VoucherDate, GETDATE()) <= 30 THEN CASE WHEN L.DrCr = 'C' THEN L.Amount ELSE -L.Amount END ELSE 0 END) AS Days0To30,
           SUM(CASE WHEN DATEDIFF(day, L.VoucherDate, GETDATE()) BETWEEN 31 AND 60 THEN CASE WHEN L.DrCr = 'C' THEN L.Amount ELSE -L.Amount END ELSE 0 END) AS Days31To60,
           SUM(CASE WHEN DATEDIFF(day, L.VoucherDate, GETDATE()) BETWEEN 61 AND 90 THEN CASE WHEN L.DrCr = 'C' THEN L.Amount ELSE -L.Amount END ELSE 0 END) AS Days61To90,
           SUM(CASE WHEN DATEDIFF(day, L.VoucherDate, GETDATE()) > 90 THEN CASE WHEN L.DrCr = 'C' THEN L.Amount ELSE -L.Amount END ELSE 0 END) AS DaysAbove90
    FROM dbo.Ledger L
    WHERE (ISNULL(@ClientCode, '') = '' OR L.ClientCode = @ClientCode) AND (ISNULL(@Segment, '') = '' OR L.Segment = @Segment)
      AND L.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
    GROUP BY L.ClientCode ORDER BY L.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_AgeingLedgerWiseData') IS NOT NULL DROP PROCEDURE dbo.Proc_AgeingLedgerWiseData
GO
-- clsBusLogic.CommodityRiskAndAgeing GetAgeingLedger, GetAgeingM2M (mdlReq_xHawkEye.AgeingAndMaalRequests, AgeingNewReport): a client's vouchers with their age.
CREATE PROCEDURE dbo.Proc_AgeingLedgerWiseData @LoginID varchar(20), @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT L.ClientCode, L.Exchange, L.Segment, L.VoucherDate, CASE WHEN L.DrCr = 'C' THEN L.Amount ELSE -L.Amount END AS Amount,
           DATEDIFF(day, L.VoucherDate, GETDATE()) AS Days, L.Narration
    FROM dbo.Ledger L
    WHERE L.ClientCode = @ClientCode AND L.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
    ORDER BY L.VoucherDate
END
GO
IF OBJECT_ID('dbo.PROC_AgeingLowerGrid') IS NOT NULL DROP PROCEDURE dbo.PROC_AgeingLowerGrid
GO
-- clsBusLogic.CommodityRiskAndAgeing GetAgeingTradesData (mdlReq_xHawkEye.AgeingAndMaalRequests, AgeingNewReport1): a client's buys, sells and net per scrip and
-- day, of scrip @ScripCode ('' all) and day @DataDt (yyyy-mm-dd, '' all).
CREATE PROCEDURE dbo.PROC_AgeingLowerGrid @LoginID varchar(20), @ClientCode varchar(20), @ScripCode varchar(50), @DataDt varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT T.ClientCode, T.ScripCode, T.ScripCodeNse AS Name, CONVERT(varchar(10), T.TradeDate, 120) AS DataDt,
           SUM(CASE WHEN T.Side = 'B' THEN T.TradeValue ELSE 0 END) AS Buy, SUM(CASE WHEN T.Side = 'S' THEN T.TradeValue ELSE 0 END) AS Sell,
           SUM(CASE WHEN T.Side = 'S' THEN T.TradeValue ELSE -T.TradeValue END) AS Net, T.Segment
    FROM dbo.vwMainTrades T
    WHERE T.ClientCode = @ClientCode AND (ISNULL(@ScripCode, '') = '' OR T.ScripCode = @ScripCode OR T.ScripCodeNse = @ScripCode)
      AND (ISNULL(@DataDt, '') = '' OR CONVERT(varchar(10), T.TradeDate, 120) = @DataDt)
      AND T.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
    GROUP BY T.ClientCode, T.ScripCode, T.ScripCodeNse, CONVERT(varchar(10), T.TradeDate, 120), T.Segment
    ORDER BY 4, 2
END
GO
IF OBJECT_ID('dbo.Proc_ALLClientSMS') IS NOT NULL DROP PROCEDURE dbo.Proc_ALLClientSMS
GO
-- clsBusLogic.DorlalixAndGlobeReports GetDayEndSMSSummaryData (mdlReq_xHawkEye.OpeningBalAndCombinedScrip, DayEndSMSSummary): the day-end SMS of each client that traded
-- in segment @Segment: its mobile (ClientData) and its day's buys, sells, M2M and ledger (MsgData); @ClientType 1 only
-- the clients with a mobile number.
CREATE PROCEDURE dbo.Proc_ALLClientSMS @ClientType smallint, @Segment varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT S.ClientCode, ISNULL(C.Mobile, '') AS ClientData,
           'Dear ' + S.ClientName + ', today Buy ' + CONVERT(varchar(20), CONVERT(decimal(18, 2), S.BuyAmt)) + ' Sell ' + CONVERT(varchar(20), CONVERT(decimal(18, 2), S.SellAmt))
           + ' M2M ' + CONVERT(varchar(20), CONVERT(decimal(18, 2), S.M2M)) + ' Ledger ' + CONVERT(varchar(20), CONVERT(decimal(18, 2), S.LedgerBal)) AS MsgData
    FROM dbo.vwMainClientSumm S JOIN dbo.CUSTOMERMASTER C ON C.ClientCode = S.ClientCode
    WHERE S.TurnOver > 0 AND (@ClientType <> 1 OR ISNULL(C.Mobile, '') <> '')
      AND S.ClientCode IN (SELECT T.ClientCode FROM dbo.Trades T WHERE dbo.fn_MainSeg(@Segment, T.Seg, T.Exch, T.ExchType) = 1)
    ORDER BY S.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_OpeningBellSummary') IS NOT NULL DROP PROCEDURE dbo.Proc_OpeningBellSummary
GO
-- clsBusLogic.DorlalixAndGlobeReports GetOpeningBalSummaryData (mdlReq_xHawkEye.OpeningBalAndCombinedScrip: OpeningBalSummary, OpeningBalSummaryNew): the opening bell
-- message of each client with a ledger or a BOD position: its mobile (ClientData), ledger and BOD holding (MsgData).
CREATE PROCEDURE dbo.Proc_OpeningBellSummary
AS
BEGIN
    SET NOCOUNT ON
    SELECT S.ClientCode, ISNULL(C.Mobile, '') AS ClientData,
           'Dear ' + S.ClientName + ', opening ledger ' + CONVERT(varchar(20), CONVERT(decimal(18, 2), S.LedgerBal)) + ' holding '
           + CONVERT(varchar(20), CONVERT(decimal(18, 2), S.Holding)) AS MsgData
    FROM dbo.vwMainClientSumm S JOIN dbo.CUSTOMERMASTER C ON C.ClientCode = S.ClientCode
    WHERE S.LedgerBal <> 0 OR S.Holding <> 0
    ORDER BY S.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_TickerSound') IS NOT NULL DROP PROCEDURE dbo.PROC_TickerSound
GO
-- clsBusLogic.LiveMarginsAndOfflineOrders getTickerSound (mdlReq_xHawkEye.WelvinorReports ProcessTickersoundRequest, TickerSound): the alerts that sound (PROC_AmdAlerts).
-- @LoginID stays unread: the alerts are the server's own, set once for every login.
CREATE PROCEDURE dbo.PROC_TickerSound @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ISNULL(SoundText, Alert) AS Active, Alert, Seg FROM dbo.RiskAlerts WHERE Sound = 1 ORDER BY Srno
END
GO
IF OBJECT_ID('dbo.Proc_DTFileGen') IS NOT NULL DROP PROCEDURE dbo.Proc_DTFileGen
GO
-- clsBusLogic.TerminalAndReportTables GetDtFileGenData (mdlReq_xHawkEye.DTReports ProcessDTFileGenRequest, DTFileGen): the file format of serial @SrNo
-- ('' or 0 all). @LoginID stays unread: the file formats are the server's own, the same for every login.
CREATE PROCEDURE dbo.Proc_DTFileGen @LoginID varchar(20), @SrNo varchar(10)
AS
BEGIN
    SET NOCOUNT ON
    SELECT SrNo, FileN, IsHeader, SaveFormat FROM dbo.DTFileFormats WHERE ISNULL(@SrNo, '') IN ('', '0') OR CONVERT(varchar(10), SrNo) = @SrNo ORDER BY SrNo
END
GO

-- ---------------------------------------------------------------- orders, trade approval, GU sessions
IF OBJECT_ID('dbo.proc_offlineorders') IS NOT NULL DROP PROCEDURE dbo.proc_offlineorders
GO
-- clsBusLogic.LiveMarginsAndOfflineOrders setGenerateFile (mdlReq_xHawkEye.OfflineOrdersAndAlerts ProcessGenerateFileRequest, GenerateFile): moves the generated order
-- file's rows (OfflineOrdersmcx1) into the offline orders.
CREATE PROCEDURE dbo.proc_offlineorders
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.OfflineOrdersmcx (clientcode, nsescripcode, symbolseries, bod, rate, buyqty, buyavgrate, sellqty, netqty, sellavgrate, lastrate, enteredby, enteredat)
    SELECT clientcode, nsescripcode, symbolseries, bod, rate, buyqty, buyavgrate, sellqty, netqty, sellavgrate, lastrate, enteredby, ISNULL(enteredat, GETDATE())
    FROM dbo.OfflineOrdersmcx1
    DELETE FROM dbo.OfflineOrdersmcx1
END
GO
IF OBJECT_ID('dbo.proc_OfflineOrdersHO') IS NOT NULL DROP PROCEDURE dbo.proc_OfflineOrdersHO
GO
-- clsBusLogic.LiveMarginsAndOfflineOrders setOfflineOrdersHO (mdlReq_xHawkEye.OfflineOrdersAndAlerts ProcessOfflineOrdersHORequest): the offline orders entered today.
CREATE PROCEDURE dbo.proc_OfflineOrdersHO
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.OfflineOrdersmcx WHERE DATEDIFF(day, enteredat, GETDATE()) = 0 ORDER BY enteredat
END
GO
IF OBJECT_ID('dbo.Proc_GetTradesApproval') IS NOT NULL DROP PROCEDURE dbo.Proc_GetTradesApproval
GO
-- clsBusLogic.TradeApprovalsAndOIV GetTradesApproval (mdlReq_xHawkEye.MTMAndTradeApproval ProcessTradesApproval): the trades no dealer has taken yet.
CREATE PROCEDURE dbo.Proc_GetTradesApproval
AS
BEGIN
    SET NOCOUNT ON
    SELECT TradeID AS SrNo, ClientCode, ClientName, Exchange, ScripCodeNse, Buysell, TradeQty, TrdPrice, TradeNo, Tradetime
    FROM dbo.vwMainTrades WHERE DealerID = '' ORDER BY TradeID
END
GO
IF OBJECT_ID('dbo.Proc_TradesRejection') IS NOT NULL DROP PROCEDURE dbo.Proc_TradesRejection
GO
-- clsBusLogic.TradeApprovalsAndOIV GetTradesRejection (mdlReq_xHawkEye.MTMAndTradeApproval ProcessTradesRejection, TradeRejectGU): takes out trade @SrNo of
-- client @ClientCode.
CREATE PROCEDURE dbo.Proc_TradesRejection @SrNo int, @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.Trades WHERE TradeID = @SrNo AND ClientCode = @ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_TradeReconcile') IS NOT NULL DROP PROCEDURE dbo.Proc_TradeReconcile
GO
-- clsBusLogic.TradeApprovalsAndOIV GetReconcileTrades (mdlReq_xHawkEye.MTMAndTradeApproval ProcessTradeReconciliation): per segment and upload the trades,
-- quantity and value; @Filter 1 the NSE F&O trades the exchange modified (TradeNseFNOOrder status 12) instead.
CREATE PROCEDURE dbo.Proc_TradeReconcile @Filter smallint
AS
BEGIN
    SET NOCOUNT ON
    IF @Filter = 1
        SELECT * FROM dbo.TradeNseFNOOrder WHERE TradeStatus = 12
    ELSE
        SELECT Seg, Exch + '' + ExchType AS Segment, ISNULL(UploadType, 0) AS UploadType, COUNT(*) AS Trades, SUM(Qty) AS Qty, SUM(Value) AS Value
        FROM dbo.Trades GROUP BY Seg, Exch, ExchType, UploadType ORDER BY Seg
END
GO
IF OBJECT_ID('dbo.Proc_amdGUTRades') IS NOT NULL DROP PROCEDURE dbo.Proc_amdGUTRades
GO
-- clsBusLogic.MastersAlertsAndApprovals AMDGUTrades (mdlReq_xHawkEye.StatusUpdatesAndSending ProcessTradeGU_StatusUpdate): keeps the status (message code @Flag) of
-- trade session @SessionID.
CREATE PROCEDURE dbo.Proc_amdGUTRades @Flag int, @SessionID varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.GUSessions WHERE SessionID = @SessionID AND Kind = 'T'
    INSERT INTO dbo.GUSessions (SessionID, Kind, Flag, UpdatedOn) VALUES (@SessionID, 'T', @Flag, GETDATE())
    SELECT SessionID, Flag, UpdatedOn FROM dbo.GUSessions WHERE SessionID = @SessionID AND Kind = 'T'
END
GO
IF OBJECT_ID('dbo.Proc_amdGUTRMS') IS NOT NULL DROP PROCEDURE dbo.Proc_amdGUTRMS
GO
-- clsBusLogic.MastersAlertsAndApprovals AMDGURMS (mdlReq_xHawkEye.StatusUpdatesAndSending ProcessRMSGU_StatusUpdate): keeps the status of RMS session @SessionID.
CREATE PROCEDURE dbo.Proc_amdGUTRMS @Flag int, @SessionID varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.GUSessions WHERE SessionID = @SessionID AND Kind = 'R'
    INSERT INTO dbo.GUSessions (SessionID, Kind, Flag, UpdatedOn) VALUES (@SessionID, 'R', @Flag, GETDATE())
    SELECT SessionID, Flag, UpdatedOn FROM dbo.GUSessions WHERE SessionID = @SessionID AND Kind = 'R'
END
GO
IF OBJECT_ID('dbo.PROC_GETDATAFORACTIVECLIENTS') IS NOT NULL DROP PROCEDURE dbo.PROC_GETDATAFORACTIVECLIENTS
GO
-- clsBusLogic.LiveMarginsAndOfflineOrders getACTIVECLIENTSDATA (mdlReq_xHawkEye.OfflineOrdersAndAlerts activeclientstimer): the clients that traded today, with their
-- trades, turnover and M2M.
CREATE PROCEDURE dbo.PROC_GETDATAFORACTIVECLIENTS
AS
BEGIN
    SET NOCOUNT ON
    SELECT S.ClientCode, S.ClientName, S.BranchID, (SELECT COUNT(*) FROM dbo.Trades T WHERE T.ClientCode = S.ClientCode) AS Trades, S.TurnOver, S.M2M
    FROM dbo.vwMainClientSumm S WHERE S.TurnOver > 0 ORDER BY S.ClientCode
END
GO

-- ---------------------------------------------------------------- positions: BOD tree, combined, options, limits, obligations
IF OBJECT_ID('dbo.Proc_ClientPositionBODTree') IS NOT NULL DROP PROCEDURE dbo.Proc_ClientPositionBODTree
GO
-- clsBusLogic.ScripQtyAndAnalysis getCombinedClPosnBOD (mdlReq_xHawkEye.OpeningBalAndCombinedScrip ProcessCombinedClPosnBODRequest): a client's positions in every segment.
CREATE PROCEDURE dbo.Proc_ClientPositionBODTree @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwMainPosnReport WHERE ClientCode = @ClientCode ORDER BY Seg, SymbolSeries, Expiry
END
GO
IF OBJECT_ID('dbo.Proc_CurrCombinedClPosition') IS NOT NULL DROP PROCEDURE dbo.Proc_CurrCombinedClPosition
GO
-- clsBusLogic.MarketStatistics GetNSEBSESummaryDetailsResponse, GetNSEMCXSummaryDetailsResponse (mdlReq_xHawkEye.ExchangeSummaries: NSEBSESummaryDetails,
-- NSEMCXSummaryDetails): a client's positions in every segment behind one row of the NSE/BSE and NSE/MCX summaries.
CREATE PROCEDURE dbo.Proc_CurrCombinedClPosition @ClientCode varchar(20), @LoginID varchar(20)
AS
    EXEC dbo.PROC_MainPosnRows @ClientCode, @LoginID, '', 1
GO
IF OBJECT_ID('dbo.proc_DGCXSUMMARYDETAILS') IS NOT NULL DROP PROCEDURE dbo.proc_DGCXSUMMARYDETAILS
GO
-- clsBusLogic.DownloadFilesAndSegmentPositions getDGCXDETAILS (mdlReq_xHawkEye.CRTReports ProcessDGCXSummary, code 19233): each commodity client's (one client's
-- when @ClientCode is given) buys, sells, BOD, P&L, turnover, ledger after the day and margins.
CREATE PROCEDURE dbo.proc_DGCXSUMMARYDETAILS @ClientCode varchar(20), @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT MAX(P.BranchID) AS BranchId, MAX(P.BranchName) AS BranchName, P.ClientCode, MAX(P.ClientName) AS ClientName, SUM(P.BuyValue) AS BuyValue,
           SUM(P.SellValue) AS SellValue, SUM(P.BODValue) AS BONCDEX, SUM(P.M2M) AS ProfitLoss, SUM(P.SellValue - P.BuyValue) AS NetTurnOver,
           SUM(P.BuyValue + P.SellValue) AS TotalTurnOver, MAX(C.CommLedgerBal) + SUM(P.SellValue - P.BuyValue) AS NetLedBal, SUM(P.SPANMgn) AS SpanMgn,
           SUM(P.ExposureMgn) AS ExposureMgn, SUM(P.SPANMgn + P.ExposureMgn) AS TotalMgn, SUM(P.BuyQty) AS BuyQty, SUM(P.SellQty) AS SellQty, SUM(P.BOD) AS Bod
    FROM dbo.vwMainPosition P JOIN dbo.vwMainClients C ON C.ClientCode = P.ClientCode
    WHERE P.ExchType IN ('M', 'X') AND (ISNULL(@ClientCode, '') = '' OR P.ClientCode = @ClientCode)
      AND P.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
    GROUP BY P.ClientCode ORDER BY P.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_InTheMoneyOutTheMoney') IS NOT NULL DROP PROCEDURE dbo.Proc_InTheMoneyOutTheMoney
GO
-- clsBusLogic.CurrencyPositionsAndCollateral getInMoneyOutMoneyIData (mdlReq_xHawkEye.DealerSummaryAndITMOTM, code 535): the clients' option positions in the money
-- (@Option 1), out of it (2) or both, within @TickValue of the spot price (0 any), of expiry @Expiry (D2N) when
-- @ExpiryOption is 1.
CREATE PROCEDURE dbo.Proc_InTheMoneyOutTheMoney @LoginID varchar(20), @TickValue int, @Option int, @ExpiryOption int, @Expiry int
AS
BEGIN
    SET NOCOUNT ON
    SELECT *, BuyAvgRate AS BuyPrice, SellAvgRate AS SellPrice, NetValue AS TotalValue FROM dbo.vwMainOptionPosn
    WHERE (@Option <> 1 OR OutOrIn = 'ITM') AND (@Option <> 2 OR OutOrIn = 'OTM') AND (@TickValue <= 0 OR Diff <= @TickValue)
      AND (@ExpiryOption <> 1 OR DATEDIFF(second, '1980-01-01', Expiry) = @Expiry)
      AND ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
    ORDER BY ClientCode, SymbolSeries, StrikePrice
END
GO
IF OBJECT_ID('dbo.PROC_OptionITMOTM') IS NOT NULL DROP PROCEDURE dbo.PROC_OptionITMOTM
GO
-- clsBusLogic.CurrencyPositionsAndCollateral getInMoneyOutMoneyDataII (mdlReq_xHawkEye.DealerSummaryAndITMOTM, code 536): every open option position with its spot price,
-- in or out of the money and by how much.
CREATE PROCEDURE dbo.PROC_OptionITMOTM @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwMainOptionPosn
    WHERE NetQty <> 0 AND ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
    ORDER BY ClientCode, SymbolSeries, StrikePrice
END
GO
IF OBJECT_ID('dbo.Proc_MktWiseScripDetails') IS NOT NULL DROP PROCEDURE dbo.Proc_MktWiseScripDetails
GO
-- clsBusLogic.ScripWiseQtyAndBranchMargin MarketWide4Scrip (mdlReq_xHawkEye.TradesAndRiskyClients ProcessMarketWidePosnLimit, MarketWidePosnLimit): the clients' open
-- interest in each contract of symbol @SymbolSeries.
CREATE PROCEDURE dbo.Proc_MktWiseScripDetails @SymbolSeries varchar(60)
AS
BEGIN
    SET NOCOUNT ON
    SELECT SymbolSeries, SUM(ABS(NetQty)) AS OpenInterest FROM dbo.vwMainPosnReport
    WHERE ExchType = 'D' AND (ScripCodeNSE = @SymbolSeries OR SymbolSeries = @SymbolSeries) GROUP BY SymbolSeries ORDER BY SymbolSeries
END
GO
IF OBJECT_ID('dbo.PROC_MWPosnClientLimit') IS NOT NULL DROP PROCEDURE dbo.PROC_MWPosnClientLimit
GO
-- clsBusLogic.RiskyClientsAndPosnLimits GetClientWisePosnLimitData (mdlReq_xHawkEye.CustomerTurnover, mcReqPosnLimitClientWise_CombQty): each client's open
-- quantity in an F&O underlying against its limit, 5% of every client's open quantity there; NPH the net position held.
CREATE PROCEDURE dbo.PROC_MWPosnClientLimit @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.ClientCode AS TMCode, P.Symbol AS SymbolSeries,
           (SELECT SUM(ABS(A.NetQty)) FROM dbo.vwMainPosition A WHERE A.ExchType = 'D' AND A.Symbol = P.Symbol) * 0.05 AS LimitQty,
           SUM(ABS(P.NetQty)) AS ActualQty,
           SUM(ABS(P.NetQty)) * 100.0 / ((SELECT SUM(ABS(A.NetQty)) FROM dbo.vwMainPosition A WHERE A.ExchType = 'D' AND A.Symbol = P.Symbol) * 0.05) AS Percentage,
           SUM(P.NetQty) AS NPH,
           SUM(P.NetQty) * 100.0 / ((SELECT SUM(ABS(A.NetQty)) FROM dbo.vwMainPosition A WHERE A.ExchType = 'D' AND A.Symbol = P.Symbol) * 0.05) AS NPHPercent
    FROM dbo.vwMainPosition P
    WHERE P.ExchType = 'D' AND P.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
    GROUP BY P.ClientCode, P.Symbol HAVING SUM(ABS(P.NetQty)) > 0 ORDER BY 5 DESC
END
GO
IF OBJECT_ID('dbo.PROC_BranchObligationNew') IS NOT NULL DROP PROCEDURE dbo.PROC_BranchObligationNew
GO
-- clsBusLogic.ScripWiseQtyAndBranchMargin getBranchObligation (mdlReq_xHawkEye.NetMarginAndObligation ProcessBranchObligationRequest, code 209): per branch the day's cash
-- buys and sells and the obligation (sells - buys) of the clients login @BranchCode sees.
CREATE PROCEDURE dbo.PROC_BranchObligationNew @BranchCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT BranchID AS BranchId, MAX(BranchName) AS BranchName, SUM(BuyQty) AS BuyQty, SUM(BuyValue) AS BuyValue, SUM(SellQty) AS SellQty,
           SUM(SellValue) AS SellValue, SUM(SellValue - BuyValue) AS ObligationValue, SUM(SellValue - BuyValue) AS Released
    FROM dbo.vwMainPosition
    WHERE ExchType = 'C' AND ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @BranchCode)
    GROUP BY BranchID ORDER BY BranchID
END
GO
IF OBJECT_ID('dbo.Proc_ObligationBranch') IS NOT NULL DROP PROCEDURE dbo.Proc_ObligationBranch
GO
-- clsBusLogic.LiveMarginsAndOfflineOrders getBranchObligationUni (mdlReq_xHawkEye.NetMarginAndObligation ProcessObligationBranchRequest, code 208): per branch the cash
-- obligation released (sells - buys) over every client.
CREATE PROCEDURE dbo.Proc_ObligationBranch
AS
BEGIN
    SET NOCOUNT ON
    SELECT BranchID AS BranchId, SUM(SellValue - BuyValue) AS Released FROM dbo.vwMainPosition WHERE ExchType = 'C' GROUP BY BranchID ORDER BY BranchID
END
GO
IF OBJECT_ID('dbo.PROC_CompanyWisePosition') IS NOT NULL DROP PROCEDURE dbo.PROC_CompanyWisePosition
GO
-- clsBusLogic.PayInPayoutAndEntities GetCompanyWisePosition (mdlReq_xHawkEye.PayInPayout, CompanyWisePosition): per scrip the clients' BOD quantity
-- (Column3-5), their beneficiary holding (HoldingData BEN, Column6-8) and pool holding (DPF, Column9-11) with the last
-- rate and value, and the totals (Column12-13).
CREATE PROCEDURE dbo.PROC_CompanyWisePosition @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT X.Column1, X.Column2, X.Column3, X.Column4, X.Column3 * X.Column4 AS Column5, X.Column6, X.Column4 AS Column7, X.Column6 * X.Column4 AS Column8,
           X.Column9, X.Column4 AS Column10, X.Column9 * X.Column4 AS Column11, X.Column3 + X.Column6 + X.Column9 AS Column12,
           (X.Column3 + X.Column6 + X.Column9) * X.Column4 AS Column13
    FROM (SELECT P.ScripCode AS Column1, MAX(P.ScripCodeNSE) AS Column2, SUM(P.BOD) AS Column3, MAX(P.LastRate) AS Column4,
                 ISNULL((SELECT SUM(H.Qty) FROM dbo.HoldingData H WHERE H.ScripCode IN (P.ScripCode, MAX(P.ScripCodeNSE)) AND H.HoldingType = 'BEN'
                         AND H.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)), 0) AS Column6,
                 ISNULL((SELECT SUM(H.Qty) FROM dbo.HoldingData H WHERE H.ScripCode IN (P.ScripCode, MAX(P.ScripCodeNSE)) AND H.HoldingType = 'DPF'
                         AND H.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)), 0) AS Column9
          FROM dbo.vwMainPosnReport P
          WHERE P.ExchType = 'C' AND P.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
          GROUP BY P.ScripCode) X
    ORDER BY X.Column2
END
GO
IF OBJECT_ID('dbo.Proc_getproDetails') IS NOT NULL DROP PROCEDURE dbo.Proc_getproDetails
GO
-- clsBusLogic.LiveMarginsAndOfflineOrders getScripProDetails (mdlReq_xHawkEye.OfflineOrdersAndAlerts ProcessScripProDetailsRequest, sent as a table): the proprietary
-- trades (codes outside the client master) in symbol @Symbol ('' all) of the branches login @LoginID sees; @Holding 1
-- the net per symbol instead.
CREATE PROCEDURE dbo.Proc_getproDetails @LoginID varchar(20), @Holding int, @Symbol varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    IF @Holding = 1
        SELECT ScripCodeNse AS Symbol, SUM(CASE WHEN Side = 'B' THEN TradeQty ELSE -TradeQty END) AS NetQty,
               SUM(CASE WHEN Side = 'S' THEN TradeValue ELSE -TradeValue END) AS NetValue
        FROM dbo.vwMainTrades WHERE ClientCode NOT IN (SELECT ClientCode FROM dbo.CUSTOMERMASTER) AND (ISNULL(@Symbol, '') = '' OR ScripCodeNse = @Symbol)
          AND dbo.LoginSeesClient(@LoginID, BranchID) = 1
        GROUP BY ScripCodeNse ORDER BY ScripCodeNse
    ELSE
        SELECT ClientCode, Exchange, ScripCodeNse AS Symbol, Buysell, TradeQty, TrdPrice, TradeNo, Tradetime FROM dbo.vwMainTrades
        WHERE ClientCode NOT IN (SELECT ClientCode FROM dbo.CUSTOMERMASTER) AND (ISNULL(@Symbol, '') = '' OR ScripCodeNse = @Symbol)
          AND dbo.LoginSeesClient(@LoginID, BranchID) = 1
        ORDER BY Tradetime
END
GO
IF OBJECT_ID('dbo.Proc_GetTextBox') IS NOT NULL DROP PROCEDURE dbo.Proc_GetTextBox
GO
-- clsBusLogic.MenusAndDynamicReports GetPMLAReport (mdlReq_xHawkEye.CustomerLastTrade ProcessPMLAReport, sent as a table): the clients' trades in scrip
-- @Scripname of 10 lakh and more (PMLA reporting).
CREATE PROCEDURE dbo.Proc_GetTextBox @Loginid varchar(20), @Scripname varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, ClientName, Exchange, ScripCodeNse AS Symbol, Buysell, TradeQty, TrdPrice, TradeValue, TradeNo, Tradetime FROM dbo.vwMainTrades
    WHERE (ISNULL(@Scripname, '') = '' OR ScripCodeNse = @Scripname) AND TradeValue >= 1000000
      AND ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @Loginid)
    ORDER BY TradeValue DESC
END
GO
IF OBJECT_ID('dbo.Proc_AntimoneyLaundering') IS NOT NULL DROP PROCEDURE dbo.Proc_AntimoneyLaundering
GO
-- clsBusLogic.ConcentrationAndGlobalSurveillance GetAntimoneyLaundering (mdlReq_xHawkEye.MTMAndTradeApproval, AntimoneyLaundering): per day and scrip the quantity the
-- clients login @LoginID sees traded (Volume) against all trades' quantity (ExchQty) and its percent.
CREATE PROCEDURE dbo.Proc_AntimoneyLaundering @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT T.TradeDate AS DataDt, T.ScripCode, (SELECT SUM(A.Qty) FROM dbo.Trades A WHERE A.ScripCode = T.ScripCode AND A.TradeDate = T.TradeDate) AS ExchQty,
           SUM(T.Qty) AS Volume, SUM(T.Qty) * 100.0 / (SELECT SUM(A.Qty) FROM dbo.Trades A WHERE A.ScripCode = T.ScripCode AND A.TradeDate = T.TradeDate) AS Percentage
    FROM dbo.Trades T WHERE T.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
    GROUP BY T.TradeDate, T.ScripCode ORDER BY T.TradeDate, T.ScripCode
END
GO

-- ---------------------------------------------------------------- margin calculator, VaR, margin difference, risk lists
IF OBJECT_ID('dbo.PROC_MarginCalculatorExpiry') IS NOT NULL DROP PROCEDURE dbo.PROC_MarginCalculatorExpiry
GO
-- clsBusLogic.OptionGreeksAndSpan GetMarginExpiry (mdlReq_xHawkEye.MarginScripExpiryShortfall ProcessMarginExpiry, code 180): the expiries of the NSE F&O SPAN
-- file (D2N), for the margin calculator's list.
CREATE PROCEDURE dbo.PROC_MarginCalculatorExpiry
AS
BEGIN
    SET NOCOUNT ON
    SELECT DISTINCT DATEDIFF(second, '1980-01-01', Expirydt) AS Expiry FROM dbo.SPAN WHERE ISNULL(Expirydt, '') <> '' ORDER BY 1
END
GO
IF OBJECT_ID('dbo.PROC_MarginCalculatorScrip') IS NOT NULL DROP PROCEDURE dbo.PROC_MarginCalculatorScrip
GO
-- clsBusLogic.OptionGreeksAndSpan GetMarginScrip (mdlReq_xHawkEye.MarginScripExpiryShortfall ProcessMarginScrip, code 180): the contracts of the NSE F&O SPAN file
-- with their lot size.
CREATE PROCEDURE dbo.PROC_MarginCalculatorScrip
AS
BEGIN
    SET NOCOUNT ON
    SELECT ScripName, MAX(LotSize) AS LotSize FROM dbo.SPAN GROUP BY ScripName ORDER BY ScripName
END
GO
IF OBJECT_ID('dbo.PROC_VarMargin') IS NOT NULL DROP PROCEDURE dbo.PROC_VarMargin
GO
-- clsBusLogic.LiveMarginsAndOfflineOrders getVarMargin (mdlReq_xHawkEye.CRTIIAndLiveMargin ProcessVarMarginRequest, sent as a file): the VaR/exposure rate
-- (percent) per scrip of segment @seg: 1 BSE (ExposureMarginBSE), 3 NSE currency, else NSE (ExposureMargin).
CREATE PROCEDURE dbo.PROC_VarMargin @seg smallint
AS
BEGIN
    SET NOCOUNT ON
    IF @seg = 1
        SELECT ScripName, ExposureMgn AS VarMargin FROM dbo.ExposureMarginBSE ORDER BY ScripName
    ELSE IF @seg = 3
        SELECT ScripName, ExposureMgn AS VarMargin FROM dbo.ExposureMarginNSECurr ORDER BY ScripName
    ELSE
        SELECT ScripName, ExposureMgn AS VarMargin, AddExpMgn FROM dbo.ExposureMargin ORDER BY ScripName
END
GO
IF OBJECT_ID('dbo.Proc_MarginDiffReport') IS NOT NULL DROP PROCEDURE dbo.Proc_MarginDiffReport
GO
-- clsBusLogic.LiveMarginsAndOfflineOrders getMarginDifferenceReport (mdlReq_xHawkEye.CRTIIAndLiveMargin, margindifferencereport, sent as a table): each client's
-- margins per segment now and at the start of the day and the difference.
CREATE PROCEDURE dbo.Proc_MarginDiffReport
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, Seg, SUM(ISNULL(initspanmgn, 0) + ISNULL(initexpmgn, 0)) AS InitMargin, SUM(SpanMgn + ExposureMgn) AS CurrMargin,
           SUM(SpanMgn + ExposureMgn) - SUM(ISNULL(initspanmgn, 0) + ISNULL(initexpmgn, 0)) AS Difference
    FROM dbo.vwMainClientMgn GROUP BY ClientCode, Seg ORDER BY ClientCode, Seg
END
GO
IF OBJECT_ID('dbo.PROC_ClientWiseScripWiseVaRMgn') IS NOT NULL DROP PROCEDURE dbo.PROC_ClientWiseScripWiseVaRMgn
GO
-- clsBusLogic.PayInPayoutAndEntities GetClientWiseScripWiseVarMgn (mdlReq_xHawkEye.VaRExposureAndControl, ClientWiseScripWiseVarMgn): the clients' cash positions
-- in scrips whose VaR rate (ExposureMargin, percent) is @VarMgn or more, with the day's buys and sells.
CREATE PROCEDURE dbo.PROC_ClientWiseScripWiseVaRMgn @LoginID varchar(20), @VarMgn int
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.BranchID AS BranchCode, P.ClientCode, P.BranchID AS ZoneCode, C.ProductCode AS ClientType, P.ScripCode, P.Symbol, X.ExposureMgn AS VarPerc,
           P.BuyValue, P.SellValue, P.BuyValue + P.SellValue AS TotValue
    FROM dbo.vwMainPosition P JOIN dbo.ExposureMargin X ON X.ScripName = P.Symbol JOIN dbo.vwMainClients C ON C.ClientCode = P.ClientCode
    WHERE P.ExchType = 'C' AND X.ExposureMgn >= @VarMgn AND P.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
    ORDER BY P.ClientCode, P.Symbol
END
GO
IF OBJECT_ID('dbo.PROC_BranchWiseScripConcentrationReport') IS NOT NULL DROP PROCEDURE dbo.PROC_BranchWiseScripConcentrationReport
GO
-- clsBusLogic.PayInPayoutAndEntities GetBranchWiseScripConcentrationReport (mdlReq_xHawkEye.UncoveredAndConcentration): per branch and scrip the net buying on NSE
-- and BSE of @BuyValue or more, in scrips whose VaR rate is @VarMgnVal percent or more when @VarMgn is 1.
CREATE PROCEDURE dbo.PROC_BranchWiseScripConcentrationReport @LoginID varchar(20), @VarMgn int, @VarMgnVal int, @BuyValue int
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.BranchID AS BranchCode, ISNULL(MAX(E.ParentId), '') AS ZoneCode, P.Symbol AS NSEScripCode, MAX(P.Series) AS Series,
           MAX(CASE WHEN P.Exch = 'B' THEN P.ScripCode ELSE '' END) AS BSECode, MAX(P.AZCat) AS BSEGroup, SUM(P.BuyValue - P.SellValue) AS NetBuyingBSENSEAmt
    FROM dbo.vwMainPosition P LEFT JOIN dbo.EntityMaster E ON E.EntityId = P.BranchID
    WHERE P.ExchType = 'C' AND P.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
      AND (@VarMgn <> 1 OR ISNULL((SELECT MAX(X.ExposureMgn) FROM dbo.ExposureMargin X WHERE X.ScripName = P.Symbol), 0) >= @VarMgnVal)
    GROUP BY P.BranchID, P.Symbol HAVING SUM(P.BuyValue - P.SellValue) >= @BuyValue ORDER BY 7 DESC
END
GO
IF OBJECT_ID('dbo.Proc_ProcessScripConcentration') IS NOT NULL DROP PROCEDURE dbo.Proc_ProcessScripConcentration
GO
-- clsBusLogic.ConcentrationAndGlobalSurveillance ProcessScripConcentrationReport (mdlReq_xHawkEye.UncoveredAndConcentration, ProcessScripConcentration): works out anew each
-- client's scrip concentration (ScripConcentration) over the clients login @LoginID sees.
CREATE PROCEDURE dbo.Proc_ProcessScripConcentration @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.ScripConcentration WHERE LoginID = @LoginID
    INSERT INTO dbo.ScripConcentration (LoginID, ClientCode, ScripCode, Symbol, ScripValue, TotalValue, Perc, ProcessedOn)
    SELECT @LoginID, P.ClientCode, P.ScripCode, P.Symbol, P.NetValue, T.Total, CASE WHEN T.Total = 0 THEN 0 ELSE P.NetValue * 100 / T.Total END, GETDATE()
    FROM dbo.vwMainPosition P
    JOIN (SELECT ClientCode, SUM(NetValue) AS Total FROM dbo.vwMainPosition WHERE ExchType = 'C' AND NetQty > 0 GROUP BY ClientCode) T ON T.ClientCode = P.ClientCode
    WHERE P.ExchType = 'C' AND P.NetQty > 0 AND P.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
END
GO
IF OBJECT_ID('dbo.Proc_VenScripConcentration') IS NOT NULL DROP PROCEDURE dbo.Proc_VenScripConcentration
GO
-- clsBusLogic.ConcentrationAndGlobalSurveillance getVenScripConc (mdlReq_xHawkEye.UncoveredAndConcentration ProcessVenScripConcReport, sent as a table): the processed scrip
-- concentrations of scrip @Scrip ('' all) worth @Amt or more and @percent percent or more of the client's stock.
CREATE PROCEDURE dbo.Proc_VenScripConcentration @LoginID varchar(20), @Scrip varchar(50) = '', @Amt int, @percent int
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, ScripCode, Symbol, ScripValue, TotalValue, Perc, ProcessedOn FROM dbo.ScripConcentration
    WHERE LoginID = @LoginID AND (ISNULL(@Scrip, '') = '' OR Symbol = @Scrip OR ScripCode = @Scrip) AND ScripValue >= @Amt AND Perc >= @percent
    ORDER BY Perc DESC
END
GO
IF OBJECT_ID('dbo.Proc_RiskManagement') IS NOT NULL DROP PROCEDURE dbo.Proc_RiskManagement
GO
-- clsBusLogic.CommodityRiskAndAgeing GetRiskManagement (mdlReq_xHawkEye.RemarksStatusAndWelvinor ProcessRiskManagement, sent as a table): each client's funds,
-- margins, M2M, shortfall and the part of its funds used.
CREATE PROCEDURE dbo.Proc_RiskManagement @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, ClientName, BranchID, LedgerBal, CashValue AS Collateral, M2M, SPANMgn, ExposureMgn, TotalMgn, ShortFall, UtilPerc
    FROM dbo.vwMainRiskReport
    WHERE ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID) AND (NoOfScrips > 0 OR LedgerBal <> 0)
    ORDER BY ShortFall DESC, ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_ApprovedScripList') IS NOT NULL DROP PROCEDURE dbo.Proc_ApprovedScripList
GO
-- clsBusLogic.CommodityRiskAndAgeing GetRiskObserv1 (mdlReq_xHawkEye.RiskObservations ProcessRiskObserv1, RiskObserv1, sent as a table): the cash scrips
-- allowed to trade, with their VaR rate and the clients' open value in them.
CREATE PROCEDURE dbo.Proc_ApprovedScripList @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT S.Exch, S.ScripCode, S.Name, S.Series, ISNULL((SELECT MAX(X.ExposureMgn) FROM dbo.ExposureMargin X WHERE X.ScripName = S.Name), 0) AS VarPerc,
           ISNULL((SELECT SUM(P.NetValue) FROM dbo.vwMainPosition P WHERE P.Exch = S.Exch AND P.ExchType = 'C' AND P.ScripCode = CONVERT(varchar(20), S.ScripCode)
                   AND P.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)), 0) AS ClientValue
    FROM dbo.ScripMaster S WHERE S.ExchType = 'C' AND S.AllowedToTrade = 'Y' ORDER BY S.Exch, S.Name
END
GO
IF OBJECT_ID('dbo.Proc_NBFCReport') IS NOT NULL DROP PROCEDURE dbo.Proc_NBFCReport
GO
-- clsBusLogic.TradeApprovalsAndOIV GetNBFCReport (mdlReq_xHawkEye.OnlineMonitorAndOI ProcessNBFCReport, sent as a table): the clients in debit with the stock
-- that funds it (NBFC), the debit's part of the stock; @Filter 1 only those whose debit passes half their stock.
CREATE PROCEDURE dbo.Proc_NBFCReport @Filter smallint
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, ClientName, BranchID, -LedgerBal AS Debit, CashValue AS StockValue,
           CASE WHEN CashValue <= 0 THEN 100 ELSE -LedgerBal * 100 / CashValue END AS DebitPerc
    FROM dbo.vwMainClientSumm
    WHERE LedgerBal < 0 AND (@Filter <> 1 OR -LedgerBal * 2 > CashValue) ORDER BY LedgerBal
END
GO
IF OBJECT_ID('dbo.Proc_XtremOnline_MTF') IS NOT NULL DROP PROCEDURE dbo.Proc_XtremOnline_MTF
GO
-- clsBusLogic.TerminalAndReportTables GetMTFLiveDtData (mdlReq_xHawkEye.DTReports, MTFLiveReport, sent as a table): the clients whose cash buys are
-- funded (margin trading): buys beyond their ledger, with the funded amount and their stock.
CREATE PROCEDURE dbo.Proc_XtremOnline_MTF @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, ClientName, BranchID, LedgerBal, BuyAmt, SellAmt, BuyAmt - SellAmt - LedgerBal AS FundedAmt, CashValue AS StockValue, M2M
    FROM dbo.vwMainClientSumm
    WHERE BuyAmt - SellAmt > LedgerBal AND BuyAmt > 0 AND ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
    ORDER BY 7 DESC
END
GO
IF OBJECT_ID('dbo.Proc_XtremOnline_TWM') IS NOT NULL DROP PROCEDURE dbo.Proc_XtremOnline_TWM
GO
-- clsBusLogic.TerminalAndReportTables GetTradingWithoutMoneyDtData (mdlReq_xHawkEye.DTReports, TradingWithoutMoney, sent as a table): the clients that
-- traded today with no credit in the ledger.
CREATE PROCEDURE dbo.Proc_XtremOnline_TWM @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, ClientName, BranchID, LedgerBal, BuyAmt, SellAmt, TurnOver, TotalMgn, M2M FROM dbo.vwMainClientSumm
    WHERE TurnOver > 0 AND LedgerBal <= 0 AND ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
    ORDER BY TurnOver DESC
END
GO
IF OBJECT_ID('dbo.Proc_Xtrem_ONMI_23Leg') IS NOT NULL DROP PROCEDURE dbo.Proc_Xtrem_ONMI_23Leg
GO
-- clsBusLogic.TerminalAndReportTables GetTwoThreeLegDtData (mdlReq_xHawkEye.RiskObservations, TwoThreeLeg, sent as a table): the clients holding two or
-- more open F&O contracts of one underlying (spreads, two and three leg positions).
CREATE PROCEDURE dbo.Proc_Xtrem_ONMI_23Leg @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, Symbol, COUNT(*) AS Legs, SUM(NetQty) AS NetQty, SUM(SPANMgn) AS SPANMgn, SUM(M2M) AS M2M FROM dbo.vwMainPosition
    WHERE ExchType = 'D' AND NetQty <> 0 AND ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
    GROUP BY ClientCode, Symbol HAVING COUNT(*) >= 2 ORDER BY ClientCode, Symbol
END
GO

-- ---------------------------------------------------------------- holdings (Welvinor) and pledges
IF OBJECT_ID('dbo.Proc_WelvinorHoldingReport') IS NOT NULL DROP PROCEDURE dbo.Proc_WelvinorHoldingReport
GO
-- clsBusLogic.WelvinorAndDorlalixReports GetWelvinorHoldingReportData (mdlReq_xHawkEye.WelvinorReports, WelvinorHoldingReport): the clients' holdings now.
CREATE PROCEDURE dbo.Proc_WelvinorHoldingReport @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwMainHoldingReport
    WHERE TotalQty > 0 AND ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID) ORDER BY ClientCode, ScripName
END
GO
IF OBJECT_ID('dbo.Proc_WelvinorBOReport') IS NOT NULL DROP PROCEDURE dbo.Proc_WelvinorBOReport
GO
-- clsBusLogic.WelvinorAndDorlalixReports GetWelvinorBOReportData (mdlReq_xHawkEye.WelvinorReports, WelvinorBOReport): the holdings sold today (back office sells).
CREATE PROCEDURE dbo.Proc_WelvinorBOReport @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwMainHoldingReport
    WHERE TDaySell > 0 AND ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID) ORDER BY ClientCode, ScripName
END
GO
IF OBJECT_ID('dbo.Proc_WelvinorCOReport') IS NOT NULL DROP PROCEDURE dbo.Proc_WelvinorCOReport
GO
-- clsBusLogic.WelvinorAndDorlalixReports GetWelvinorCOReportData (mdlReq_xHawkEye.WelvinorReports, WelvinorCOReport): the scrips bought today or sold short.
CREATE PROCEDURE dbo.Proc_WelvinorCOReport @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwMainHoldingReport
    WHERE (TDayOpenBuy > 0 OR ShortSellQty > 0) AND ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
    ORDER BY ClientCode, ScripName
END
GO
IF OBJECT_ID('dbo.Proc_WelvinorPositionConversion') IS NOT NULL DROP PROCEDURE dbo.Proc_WelvinorPositionConversion
GO
-- clsBusLogic.WelvinorAndDorlalixReports GetWelvinorPositionConversionreportData (mdlReq_xHawkEye.WelvinorReports, WelvinorPositionConversionReport): the
-- day's buys to take to delivery (the quantity bought and not sold again).
CREATE PROCEDURE dbo.Proc_WelvinorPositionConversion @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwMainHoldingReport
    WHERE TDayOpenBuy > TDaySell AND ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID) ORDER BY ClientCode, ScripName
END
GO
IF OBJECT_ID('dbo.PROC_GetPledgeHistData') IS NOT NULL DROP PROCEDURE dbo.PROC_GetPledgeHistData
GO
-- clsBusLogic.PledgeHistoryAndPMLA GetPledgeHistory (mdlReq_MCXNCDEX REQ_GET_PLEDGE_HISTORICAL_DATA, mdlReq_xHawkEye.PledgeHistoryAndRiskMonitor, sent as a file):
-- the pledge allocations (PledgeAllocation) of day @Filter (yyyy-mm-dd, '' all) of the clients login @LoginID sees.
CREATE PROCEDURE dbo.PROC_GetPledgeHistData @LoginID varchar(20), @Filter varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT A.ClientCode, ISNULL(C.ClientName, '') AS ClientName, A.CompanyName, A.Source, A.Amount, A.AllocatedOn
    FROM dbo.PledgeAllocation A LEFT JOIN dbo.CUSTOMERMASTER C ON C.ClientCode = A.ClientCode
    WHERE (ISNULL(@Filter, '') = '' OR CONVERT(varchar(10), A.AllocatedOn, 120) = @Filter)
      AND A.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
    ORDER BY A.AllocatedOn, A.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_GetPledgeHistDates') IS NOT NULL DROP PROCEDURE dbo.PROC_GetPledgeHistDates
GO
-- clsBusLogic.PledgeHistoryAndPMLA GetPledgeHistDates (REQ_GET_PLEDGE_DETAILS_FOR_DATE, sent as a file): the days pledges were allocated on,
-- with their number and amount.
CREATE PROCEDURE dbo.PROC_GetPledgeHistDates @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT CONVERT(varchar(10), AllocatedOn, 120) AS PledgeDate, COUNT(*) AS Allocations, SUM(Amount) AS Amount FROM dbo.PledgeAllocation
    WHERE ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
    GROUP BY CONVERT(varchar(10), AllocatedOn, 120) ORDER BY 1 DESC
END
GO
IF OBJECT_ID('dbo.Proc_PledgeReportV') IS NOT NULL DROP PROCEDURE dbo.Proc_PledgeReportV
GO
-- clsBusLogic.TerminalAndReportTables GetPledgeVData, clsBusLogic.ConcentrationAndGlobalSurveillance GetWelvinorAnalysisDetails (mdlReq_xHawkEye.RiskObservations, .RemarksStatusAndWelvinor: PledgeReportV,
-- WelvinorAnalysisDetails, sent as tables): each client's pledged amount against its ledger debit and stock; @Filter 1
-- only the clients whose debit passes the pledge.
CREATE PROCEDURE dbo.Proc_PledgeReportV @LoginID varchar(20), @Filter int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT S.ClientCode, S.ClientName, S.BranchID, S.LedgerBal, S.CashValue AS StockValue,
           ISNULL((SELECT SUM(A.Amount) FROM dbo.PledgeAllocation A WHERE A.ClientCode = S.ClientCode), 0) AS PledgeAmount
    FROM dbo.vwMainClientSumm S
    WHERE S.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
      AND (S.LedgerBal < 0 OR S.ClientCode IN (SELECT ClientCode FROM dbo.PledgeAllocation))
      AND (@Filter <> 1 OR -S.LedgerBal > ISNULL((SELECT SUM(A.Amount) FROM dbo.PledgeAllocation A WHERE A.ClientCode = S.ClientCode), 0))
    ORDER BY S.LedgerBal
END
GO
IF OBJECT_ID('dbo.Proc_UnPledgeReportI') IS NOT NULL DROP PROCEDURE dbo.Proc_UnPledgeReportI
GO
-- clsBusLogic.DownloadFilesAndSegmentPositions getUnPledgeReportI (mdlReq_xHawkEye.UnPledgeAndBranchM2M, UnPledgeReportI, sent as a table): the clients whose pledge passes
-- their ledger debit, the excess that can be released (at most @MaxAmt when above 0) and its percent of the pledge,
-- @Perc percent or more; @Filter 1 only clients with no debit at all. @Filter1 stays unread: neither the server nor the
-- data layer says which rows its number picks.
CREATE PROCEDURE dbo.Proc_UnPledgeReportI @LoginID varchar(20), @MaxAmt int, @Perc int, @Filter int, @Filter1 int
AS
BEGIN
    SET NOCOUNT ON
    SELECT X.*, CASE WHEN @MaxAmt > 0 AND X.Excess > @MaxAmt THEN @MaxAmt ELSE X.Excess END AS Releasable,
           CASE WHEN X.PledgeAmount = 0 THEN 0 ELSE X.Excess * 100 / X.PledgeAmount END AS ExcessPerc
    FROM (SELECT S.ClientCode, S.ClientName, S.BranchID, S.LedgerBal, SUM(A.Amount) AS PledgeAmount,
                 SUM(A.Amount) - CASE WHEN S.LedgerBal < 0 THEN -S.LedgerBal ELSE 0 END AS Excess
          FROM dbo.vwMainClientSumm S JOIN dbo.PledgeAllocation A ON A.ClientCode = S.ClientCode
          WHERE S.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID) AND (@Filter <> 1 OR S.LedgerBal >= 0)
          GROUP BY S.ClientCode, S.ClientName, S.BranchID, S.LedgerBal) X
    WHERE X.Excess > 0 AND (X.PledgeAmount = 0 OR X.Excess * 100 / X.PledgeAmount >= @Perc)
    ORDER BY X.Excess DESC
END
GO
IF OBJECT_ID('dbo.Proc_UnPledgeReportIDetails') IS NOT NULL DROP PROCEDURE dbo.Proc_UnPledgeReportIDetails
GO
-- clsBusLogic.DownloadFilesAndSegmentPositions getUnPledgeReportIDetails (mdlReq_xHawkEye.UnPledgeAndBranchM2M, UnPledgeReportDetails, sent as a table): a client's pledge
-- allocations; @Filter 1 only those of the pledge source (PLEDGE).
CREATE PROCEDURE dbo.Proc_UnPledgeReportIDetails @ClientCode varchar(20), @Filter int
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, CompanyName, Source, Amount, AllocatedOn FROM dbo.PledgeAllocation
    WHERE ClientCode = @ClientCode AND (@Filter <> 1 OR Source = 'PLEDGE') ORDER BY AllocatedOn
END
GO

-- ---------------------------------------------------------------- banned contracts, commodity dealers and limits
IF OBJECT_ID('dbo.PROC_BanCommsummary') IS NOT NULL DROP PROCEDURE dbo.PROC_BanCommsummary
GO
-- clsBusLogic.BanAndIlliquidScrips BanCommsummary (mdlReq_xHawkEye.BanCommAndQuery, BanCommSummary): the clients' positions in the symbols in ban
-- (FOBanScrips) of segment @Segment (ExchSegment) with every client's open quantity there (ExchQty), the client's (OI) and
-- its percent; @Holding 0 only the contracts traded today.
CREATE PROCEDURE dbo.PROC_BanCommsummary @LoginID varchar(20), @Holding int, @Segment int
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.ScripCode, R.ScripCodeNSE AS ScripCodeNse, R.SymbolSeries, R.Exch, R.BOD, R.BuyQty, R.BuyAvgRate AS BuyPrice, R.SellQty,
           R.SellAvgRate AS Sellprice, R.NetQty, R.NetValue AS NetAmt, R.TerminalID,
           (SELECT SUM(ABS(A.NetQty)) FROM dbo.vwMainPosition A WHERE A.Symbol = R.ScripCodeNSE AND A.Seg = R.Seg) AS ExchQty, ABS(R.NetQty) AS OI,
           ABS(R.NetQty) * 100.0 / (SELECT SUM(ABS(A.NetQty)) FROM dbo.vwMainPosition A WHERE A.Symbol = R.ScripCodeNSE AND A.Seg = R.Seg) AS Perc
    FROM dbo.vwMainPosnReport R
    WHERE R.Seg = @Segment AND R.ScripCodeNSE IN (SELECT Symbol FROM dbo.FOBanScrips) AND R.NetQty <> 0 AND (@Holding <> 0 OR R.BuyQty + R.SellQty > 0)
      AND R.ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
    ORDER BY R.ScripCodeNSE, R.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_BanCommTrades') IS NOT NULL DROP PROCEDURE dbo.Proc_BanCommTrades
GO
-- clsBusLogic.CommodityPositions GetBanCommTrades (mdlReq_xHawkEye.BanCommAndQuery ProcessBanCommTrades): the day's trades of segment @Segment
-- (ExchSegment) in the symbols in ban.
CREATE PROCEDURE dbo.Proc_BanCommTrades @Segment int, @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwMainTrades
    WHERE Seg = @Segment AND ScripCodeNse IN (SELECT Symbol FROM dbo.FOBanScrips)
      AND ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
    ORDER BY Tradetime, TradeID
END
GO
IF OBJECT_ID('dbo.Proc_TradedBanComm') IS NOT NULL DROP PROCEDURE dbo.Proc_TradedBanComm
GO
-- clsBusLogic.RmsSnapshotsAndMarginReports GetTradedBanCommReport (mdlReq_xHawkEye.BanCommAndQuery, TradedBanComm): the contracts of segment @Segment in ban that
-- the clients hold, or (@IsTraded 1) traded today.
CREATE PROCEDURE dbo.Proc_TradedBanComm @LoginId varchar(20), @Segment int, @IsTraded int
AS
BEGIN
    SET NOCOUNT ON
    SELECT SymbolSeries AS Contract, ISNULL(CONVERT(varchar(11), Expiry, 106), '') AS Expiry, MAX(Exchange) AS Exchange
    FROM dbo.vwMainPosnReport
    WHERE Seg = @Segment AND ScripCodeNSE IN (SELECT Symbol FROM dbo.FOBanScrips)
      AND ((@IsTraded = 1 AND BuyQty + SellQty > 0) OR (@IsTraded <> 1 AND NetQty <> 0))
      AND ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginId)
    GROUP BY SymbolSeries, Expiry ORDER BY SymbolSeries
END
GO
IF OBJECT_ID('dbo.Proc_CDB_DealerData') IS NOT NULL DROP PROCEDURE dbo.Proc_CDB_DealerData
GO
-- clsBusLogic.SalesPerformance DealerData (mdlRMDashBoardNew ProcessDealerData, GetDealerData): per dealer its brokerage target
-- (DashTargets) and the brokerage of its clients' trades from day @From to @TO (D2N; 0 every day) at its brokerage rate,
-- and the deviation from the target (a fraction), of the clients login @Loginid sees. @UserRight stays unread: the
-- login's rights choose the dashboards it opens, not their rows.
CREATE PROCEDURE dbo.Proc_CDB_DealerData @Loginid varchar(20), @UserRight varchar(20), @From bigint, @TO bigint
AS
BEGIN
    SET NOCOUNT ON
    SELECT X.DealerName, X.TGTBROK, X.ACTBROK, CASE WHEN X.TGTBROK = 0 THEN 0 ELSE (X.ACTBROK - X.TGTBROK) / X.TGTBROK END AS BROKDEV
    FROM (SELECT ISNULL(D.EntityName, D.EntityID) AS DealerName, D.TgtBrok AS TGTBROK,
                 ISNULL((SELECT SUM(T.Value) FROM dbo.Trades T JOIN dbo.CUSTOMERMASTER C ON C.ClientCode = T.ClientCode
                         WHERE (C.DealerCode = D.EntityID OR T.DealerID = D.EntityID) AND dbo.LoginSeesClient(@Loginid, C.BranchID) = 1
                           AND (@From = 0 OR T.TradeDate >= dbo.ntod(@From)) AND (@TO = 0 OR T.TradeDate <= dbo.ntod(@TO))), 0) * D.BrokPerc / 100 AS ACTBROK
          FROM dbo.DashTargets D) X
    ORDER BY X.DealerName
END
GO
IF OBJECT_ID('dbo.Proc_DealerWiseCommReport') IS NOT NULL DROP PROCEDURE dbo.Proc_DealerWiseCommReport
GO
-- clsBusLogic.TerminalAndReportTables GetCommodityTurnOver (mdlReq_xHawkEye.RiskObservations, CommodityTurnOver, sent as a table): the commodity turnover
-- per dealer terminal and symbol (@ScripName, '' all) with its percent of the whole, @Percent percent or more; @Series
-- (the caller puts the request's iToDate there, a D2N day; '' or 0 none) the trades up to that day. @Filter and @Filter1
-- stay unread: neither the server nor the data layer says which rows their numbers pick.
CREATE PROCEDURE dbo.Proc_DealerWiseCommReport @LoginID varchar(20), @Segment varchar(20), @Percent int, @Filter1 int, @ScripName varchar(50), @Filter int, @Series varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Total float
    SELECT @Total = SUM(TradeValue) FROM dbo.vwMainTrades WHERE ExchType IN ('M', 'X')
    SELECT TerminalID AS DealerID, ScripCodeNse AS Symbol, COUNT(*) AS Trades, SUM(TradeQty) AS Qty, SUM(TradeValue) AS TurnOver,
           CASE WHEN ISNULL(@Total, 0) = 0 THEN 0 ELSE SUM(TradeValue) * 100 / @Total END AS Perc
    FROM dbo.vwMainTrades
    WHERE ExchType IN ('M', 'X') AND dbo.fn_MainSeg(@Segment, Seg, Exch, ExchType) = 1 AND (ISNULL(@ScripName, '') = '' OR ScripCodeNse = @ScripName)
      AND ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
      AND (ISNULL(@Series, '') IN ('', '0') OR DATEDIFF(day, TradeDate, dbo.ntod(CONVERT(bigint, @Series))) >= 0)
    GROUP BY TerminalID, ScripCodeNse
    HAVING CASE WHEN ISNULL(@Total, 0) = 0 THEN 0 ELSE SUM(TradeValue) * 100 / @Total END >= @Percent
    ORDER BY 5 DESC
END
GO
IF OBJECT_ID('dbo.Proc_CommodityMTFReport') IS NOT NULL DROP PROCEDURE dbo.Proc_CommodityMTFReport
GO
-- clsBusLogic.CommodityRiskAndAgeing GetCommMTFData (mdlReq_xHawkEye.RiskObservations ProcessCommMTFReport, sent as a table): the commodity clients whose
-- margin and M2M loss pass their commodity ledger, and the funding they need.
CREATE PROCEDURE dbo.Proc_CommodityMTFReport @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, ClientName, BranchID, CommLedgerBal, CommMgn, CommM2M, CommMgn - CommM2M - CommLedgerBal AS FundingNeeded FROM dbo.vwMainClientSumm
    WHERE CommMgn - CommM2M > CommLedgerBal AND ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginID)
    ORDER BY 7 DESC
END
GO
IF OBJECT_ID('dbo.PROC_Globe_CommodityCLReport1') IS NOT NULL DROP PROCEDURE dbo.PROC_Globe_CommodityCLReport1
GO
-- clsBusLogic.PledgeAndOnlineMonitor GetCombinedClientLimit (mdlReq_MCXNCDEX REQ_TM_TO_CLIENTWISE, sent as a table): each commodity client's
-- ledger, margin and M2M against its limits (CUSTOMERMASTER); @FilterType 1 only the clients over a limit.
CREATE PROCEDURE dbo.PROC_Globe_CommodityCLReport1 @LoginId varchar(20), @FilterType int
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, ClientName, BranchID, CommLedgerBal, CommMgn, CommM2M, MarginLimit, ExposureLimit,
           CommLedgerBal + MarginLimit + CommM2M - CommMgn AS AvailableLimit
    FROM dbo.vwMainClientSumm
    WHERE (CommMgn > 0 OR CommLedgerBal <> 0) AND (@FilterType <> 1 OR CommLedgerBal + MarginLimit + CommM2M - CommMgn < 0)
      AND ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginId)
    ORDER BY ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_OpenInterestComm_CLIENT') IS NOT NULL DROP PROCEDURE dbo.Proc_OpenInterestComm_CLIENT
GO
-- clsBusLogic.TradeApprovalsAndOIV GetCombinedClientOIV (mdlReq_MCXNCDEX REQ_COMBINED_PENDING_ORDER_CLIENT_LIMIT1each, sent as a table): the
-- commodity open interest and its value of client @TMCode ('' every client) per contract.
CREATE PROCEDURE dbo.Proc_OpenInterestComm_CLIENT @LoginId varchar(20), @TMCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, Exchange, SymbolSeries, Expiry, ABS(NetQty) AS OI, ABS(NetValue) AS OIV, LastRate FROM dbo.vwMainPosnReport
    WHERE ExchType IN ('M', 'X') AND NetQty <> 0 AND (ISNULL(@TMCode, '') = '' OR ClientCode = @TMCode)
      AND ClientCode IN (SELECT ClientCode FROM dbo.vwMainLoginClients WHERE LoginID = @LoginId)
    ORDER BY ClientCode, SymbolSeries
END
GO

-- ===== The lists and tables of the main reports' own SQL text (clsBusLogic.TerminalAndReportTables, .CommodityRiskAndAgeing, .MaalPhodoAndExchangeSummaries, .VouchersAndCTCL, .WelvinorAndDorlalixReports, .ConcentrationAndGlobalSurveillance, clsBusLogic.vb) =====
IF OBJECT_ID('dbo.ClientDisplayData') IS NOT NULL DROP TABLE dbo.ClientDisplayData
GO
-- The display reports the client offers (clsBusLogic.MaalPhodoAndExchangeSummaries GetDtDispReportData, DTDisplay, lists the active ones) and the
-- procedure each runs with @LoginID (clsBusLogic.TerminalAndReportTables GetDtReportData, DTReport1/DTReport2, SrNo sent as BranchCode).
-- Set by the broker; no job writes it.
CREATE TABLE dbo.ClientDisplayData (
    SrNo int NOT NULL PRIMARY KEY,
    DisplayName varchar(100) NOT NULL,
    DisplayTital varchar(100) NULL,
    ProcName varchar(100) NOT NULL,
    ISACTIVE int NOT NULL DEFAULT 1
)
GO
INSERT INTO dbo.ClientDisplayData (SrNo, DisplayName, DisplayTital, ProcName, ISACTIVE) VALUES (1, 'Clients'' turnover against ledger and holdings', 'Turnover against funds', 'Proc_dspPMLA', 1)
GO
IF OBJECT_ID('dbo.PMLAReportSetting') IS NOT NULL DROP TABLE dbo.PMLAReportSetting
GO
-- The PMLA reports the client offers (clsBusLogic.MaalPhodoAndExchangeSummaries GetPMLAData, PMLAData, lists the active ones with their
-- Report-Param, the report's field|value parameters); ProcName the display procedure the chosen report runs (clsBusLogic.PledgeHistoryAndPMLA
-- GetPMLA). Set by the broker; no job writes it.
CREATE TABLE dbo.PMLAReportSetting (
    SrNo int NOT NULL PRIMARY KEY,
    DisplayName varchar(100) NOT NULL,
    DisplayTitle varchar(100) NULL,
    ProcName varchar(100) NOT NULL,
    [Report-Param] varchar(500) NULL,
    ISACTIVE int NOT NULL DEFAULT 1
)
GO
INSERT INTO dbo.PMLAReportSetting (SrNo, DisplayName, DisplayTitle, ProcName, [Report-Param], ISACTIVE) VALUES (1, 'Clients'' turnover against ledger and holdings', 'Turnover against funds', 'Proc_dspPMLA', 'ReportCode|1', 1)
GO
IF OBJECT_ID('dbo.DispHeader') IS NOT NULL DROP TABLE dbo.DispHeader
GO
-- The column headers of the risk management report (clsBusLogic.CommodityRiskAndAgeing GetRiskHeaders, RiskHeaders), in the order of
-- Proc_RiskManagement's columns.
CREATE TABLE dbo.DispHeader (
    SrNo int NOT NULL PRIMARY KEY,
    DispName varchar(50) NOT NULL
)
GO
INSERT INTO dbo.DispHeader (SrNo, DispName) VALUES (1, 'Client Code'), (2, 'Client Name'), (3, 'Branch'), (4, 'Ledger Balance'), (5, 'Collateral'),
    (6, 'M2M'), (7, 'SPAN Margin'), (8, 'Exposure Margin'), (9, 'Total Margin'), (10, 'Shortfall'), (11, 'Utilised %')
GO
IF OBJECT_ID('dbo.segmentmaster') IS NOT NULL DROP TABLE dbo.segmentmaster
GO
-- The segments of the analysis report (clsBusLogic.ConcentrationAndGlobalSurveillance GetWelvinorAnalysis, WelvinorAnalysis): code and name.
CREATE TABLE dbo.segmentmaster (
    Segment varchar(10) NOT NULL PRIMARY KEY,
    SegmentName varchar(50) NOT NULL
)
GO
INSERT INTO dbo.segmentmaster (Segment, SegmentName) VALUES ('NC', 'NSE Cash'), ('BC', 'BSE Cash'), ('NF', 'NSE F&O'), ('BF', 'BSE F&O'),
    ('NX', 'NSE Currency'), ('MX', 'MCX'), ('DX', 'NCDEX')
GO
IF OBJECT_ID('dbo.CustomerTrade') IS NOT NULL DROP TABLE dbo.CustomerTrade
GO
-- The idle periods (days) the customer last-trade analysis offers as its filter (clsBusLogic.WelvinorAndDorlalixReports GetCustomerTrade,
-- CustomerTrade; PROC_AML_Trades @Filter, which colours 30 and 180 days).
CREATE TABLE dbo.CustomerTrade (
    SrNo int NOT NULL,
    Parameter varchar(50) NOT NULL
)
GO
INSERT INTO dbo.CustomerTrade (SrNo, Parameter) VALUES (1, '0'), (2, '30'), (3, '180')
GO
IF OBJECT_ID('dbo.GlobalValue') IS NOT NULL DROP TABLE dbo.GlobalValue
GO
-- Named values the client asks for (clsBusLogic.WelvinorAndDorlalixReports GetParamRequest, ParamRequest): Tag and its value.
CREATE TABLE dbo.GlobalValue (
    Tag varchar(50) NOT NULL PRIMARY KEY,
    Param varchar(200) NULL
)
GO
IF OBJECT_ID('dbo.MCXEXPIRY') IS NOT NULL DROP VIEW dbo.MCXEXPIRY
GO
-- The expiries (D2N) of the MCX and NCDEX contracts (clsBusLogic.CommodityRiskAndAgeing GetMCXExpiry / GetNCDEXExpiry, CommExpiry).
CREATE VIEW dbo.MCXEXPIRY AS SELECT DISTINCT Expiry AS NREXPIRY FROM dbo.ScripMasterMCX WHERE Expiry > 0
GO
IF OBJECT_ID('dbo.NCDEXEXPIRY') IS NOT NULL DROP VIEW dbo.NCDEXEXPIRY
GO
CREATE VIEW dbo.NCDEXEXPIRY AS SELECT DISTINCT Expiry AS NREXPIRY FROM dbo.ScripMasterNCDEX WHERE Expiry > 0
GO
IF OBJECT_ID('dbo.NEATMaster') IS NOT NULL DROP TABLE dbo.NEATMaster
GO
-- The broker's NEAT user ids per segment (clsBusLogic.VouchersAndCTCL GetUserId, CTCLUserIDLogin).
CREATE TABLE dbo.NEATMaster (
    UserId varchar(10) NOT NULL,
    Segment varchar(10) NOT NULL
)
GO
IF OBJECT_ID('dbo.CTCL') IS NOT NULL DROP TABLE dbo.CTCL
GO
-- CTCL terminal activations (clsBusLogic.VouchersAndCTCL: GetCTCLActivationData saves one, GetData2Display and GetDisplayData read them,
-- UpdateClient sets status 1). Dates are D2N numbers; RefresherCourse 1/0.
CREATE TABLE dbo.CTCL (
    CTCLData varchar(50) NULL, MarketSegment varchar(10) NULL, NEATUserID varchar(10) NULL, CTCLTerminalId varchar(15) NOT NULL,
    LoginIdOfCTCL varchar(20) NULL, PurposeOfID varchar(20) NULL, DateOFActivation bigint NULL, StatusOfOffice varchar(20) NULL,
    Address1 varchar(50) NULL, Address2 varchar(50) NULL, Address3 varchar(50) NULL, City varchar(30) NULL, PinCode int NULL,
    State varchar(30) NULL, PhoneNo varchar(15) NULL, ModeOFConnectivity varchar(20) NULL, NBTest varchar(10) NULL,
    RegistrationNo varchar(20) NULL, RefresherCourse int NULL, LetterRefernceNo varchar(20) NULL, PersonName varchar(50) NULL,
    FathersName varchar(50) NULL, DOBOfApprovedPerson bigint NULL, ValidityofTest bigint NULL, MapInNo varchar(20) NULL,
    PanNo varchar(10) NULL, RelationshipWithMember varchar(20) NULL, SubBrokerRegNo varchar(20) NULL, SubBrokerName varchar(50) NULL,
    status char(1) NOT NULL DEFAULT '0'
)
GO
IF OBJECT_ID('dbo.WHATSNEW') IS NOT NULL DROP TABLE dbo.WHATSNEW
GO
-- The releases of each product (clsBusLogic GetWhtsNew sends the features of the last one of the client's product).
CREATE TABLE dbo.WHATSNEW (
    SrNo int NOT NULL PRIMARY KEY,
    ProductName varchar(50) NOT NULL
)
GO
IF OBJECT_ID('dbo.WhatsNewFeatures') IS NOT NULL DROP TABLE dbo.WhatsNewFeatures
GO
CREATE TABLE dbo.WhatsNewFeatures (
    SrNo int NOT NULL,
    Feature varchar(50) NULL,
    Title varchar(100) NULL,
    Description varchar(500) NULL
)
GO
