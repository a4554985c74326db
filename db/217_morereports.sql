-- The "more reports" over the day's positions and trades (xHawkEyeServer mdlReq_MoreReports*, mdlReq_ClientPosition(s),
-- mdlReq_xHawkEye.OnlineMonitorAndOI; xHawkEyeDataLayer clsBusLogic.MarketPositionAndCrossTrades, .BanAndIlliquidScrips, .ArbitrageAndBalanceHistory, .OpenInterestAndCircuits, .MarketStatistics, .BranchSummariesAndArbitrage, .ArbitrageAndUtilityRequests, .WelvinorAndDorlalixReports, .TradeApprovalsAndOIV): arbitrage and dealer reports, ban-period and
-- illiquid scrips, circuit observation, cross trades, the broker's share of the market, stakes, long/short, naked short
-- and open interest. Positions and trades come from the views of db/213 and db/214; a dealer is the client's dealer
-- (CUSTOMERMASTER.DealerCode); the exchange's own figures of a scrip from ExchScripStats below.
-- Loaded by the SQL Server stand-in (stubs/SqlServer) at start, in file-name order, batch by batch (GO).

IF OBJECT_ID('dbo.ExchScripStats') IS NOT NULL DROP TABLE dbo.ExchScripStats
GO
-- The exchange's day figures of a scrip (its bhavcopy and open-interest files): the quantity traded on the exchange,
-- the open interest at the close and the day before.
CREATE TABLE dbo.ExchScripStats (
    Exch varchar(2) NOT NULL,
    Symbol varchar(50) NOT NULL,
    ExchQty bigint NOT NULL DEFAULT 0,
    OpenInterest bigint NOT NULL DEFAULT 0,
    PrevOI bigint NOT NULL DEFAULT 0,
    PRIMARY KEY (Exch, Symbol)
)
GO
IF OBJECT_ID('dbo.ILLIQUIDSCRIPS') IS NOT NULL DROP TABLE dbo.ILLIQUIDSCRIPS
GO
-- The exchanges' list of illiquid scrips (its upload; ExchType 0 BSE, 1 NSE).
CREATE TABLE dbo.ILLIQUIDSCRIPS (
    ScripCode varchar(20) NOT NULL,
    ScripName varchar(50) NULL,
    ExchType int NOT NULL DEFAULT 0
)
GO
IF OBJECT_ID('dbo.ScripSector') IS NOT NULL DROP TABLE dbo.ScripSector
GO
-- The sector (number and name) of an underlying, for the sector-wise arbitrage report.
CREATE TABLE dbo.ScripSector (
    Symbol varchar(50) NOT NULL PRIMARY KEY,
    Sector smallint NOT NULL,
    SectorName varchar(50) NULL
)
GO
IF OBJECT_ID('dbo.vwDealerPosition') IS NOT NULL DROP VIEW dbo.vwDealerPosition
GO
-- Per dealer and client the day's totals of its positions: quantities, values, booked and open M2M, turnover and
-- the change of its margin since the morning.
CREATE VIEW dbo.vwDealerPosition AS
SELECT P.DealerCode AS DealerID, P.ClientCode, MAX(P.ClientName) AS ClientName, MAX(P.BranchID) AS BranchID, P.Exch, P.ExchType,
       SUM(P.BOD) AS BOD, SUM(P.BODValue) AS BODValue, SUM(P.BuyQty) AS BuyQty, SUM(P.BuyValue) AS BuyValue, SUM(P.SellQty) AS SellQty,
       SUM(P.SellValue) AS SellValue, SUM(P.NetQty) AS NetQty, SUM(P.NetValue) AS NetValue, SUM(P.Booked) AS Booked, SUM(P.MTM) AS M2M,
       SUM(P.Turnover) AS Turnover, SUM(P.SPANMgn + P.ExposureMgn) AS Margin
FROM dbo.vwPositionRows P
GROUP BY P.DealerCode, P.ClientCode, P.Exch, P.ExchType
GO

IF OBJECT_ID('dbo.Proc_ArbitrageAllSegmentPosition') IS NOT NULL DROP PROCEDURE dbo.Proc_ArbitrageAllSegmentPosition
GO
-- clsBusLogic.BranchSummariesAndArbitrage GetArbitrageAllSegmentPosn (mdlReq_ClientPosition.ArbitragePosnAndReportI): per client and underlying the BOD and the net
-- quantity and average rate in BSE cash, NSE cash and NSE F&O.
CREATE PROCEDURE dbo.Proc_ArbitrageAllSegmentPosition
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, MAX(CASE WHEN Exch = 'B' THEN ScripCode ELSE '' END) AS ScripCode, Symbol AS ScripCodeNSE, Symbol AS SymbolSeries,
           SUM(BOD) AS BOD,
           SUM(CASE WHEN Exch = 'B' AND ExchType = 'C' THEN NetQty ELSE 0 END) AS BCashQty,
           MAX(CASE WHEN Exch = 'B' AND ExchType = 'C' THEN (BuyAvgRate + SellAvgRate) / (CASE WHEN BuyQty > 0 AND SellQty > 0 THEN 2 ELSE 1 END) ELSE 0 END) AS BCashAvgPrice,
           SUM(CASE WHEN Exch = 'N' AND ExchType = 'C' THEN NetQty ELSE 0 END) AS NCashQty,
           MAX(CASE WHEN Exch = 'N' AND ExchType = 'C' THEN (BuyAvgRate + SellAvgRate) / (CASE WHEN BuyQty > 0 AND SellQty > 0 THEN 2 ELSE 1 END) ELSE 0 END) AS NCashAvgPrice,
           SUM(CASE WHEN Exch = 'N' AND ExchType = 'D' THEN NetQty ELSE 0 END) AS NFNOQty,
           MAX(CASE WHEN Exch = 'N' AND ExchType = 'D' THEN (BuyAvgRate + SellAvgRate) / (CASE WHEN BuyQty > 0 AND SellQty > 0 THEN 2 ELSE 1 END) ELSE 0 END) AS NFNOAvgPrice,
           SUM(NetQty) AS NETQTY
    FROM dbo.vwPositionRows WHERE Exch IN ('N', 'B') AND ExchType IN ('C', 'D') AND OptionType = ''
    GROUP BY ClientCode, Symbol ORDER BY ClientCode, Symbol
END
GO
IF OBJECT_ID('dbo.Proc_ArbitrageCashFNOPosition') IS NOT NULL DROP PROCEDURE dbo.Proc_ArbitrageCashFNOPosition
GO
-- clsBusLogic.BranchSummariesAndArbitrage GetArbitrageCashFNOPosn (mdlReq_ClientPosition.ArbitragePosnAndReportI): a client's bought and sold quantity and average
-- rate per underlying across cash and futures.
CREATE PROCEDURE dbo.Proc_ArbitrageCashFNOPosition
    @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT Symbol AS ScripCodeNse, SUM(BuyQty) AS BuyQty, CASE WHEN SUM(BuyQty) <> 0 THEN SUM(BuyValue) / SUM(BuyQty) ELSE 0 END AS BuyPrice,
           SUM(SellQty) AS SellQty, CASE WHEN SUM(SellQty) <> 0 THEN SUM(SellValue) / SUM(SellQty) ELSE 0 END AS SellPrice
    FROM dbo.vwPositionRows WHERE ClientCode = @ClientCode AND ExchType IN ('C', 'D') AND OptionType = ''
    GROUP BY Symbol ORDER BY Symbol
END
GO
IF OBJECT_ID('dbo.Proc_ArbitrageReportI') IS NOT NULL DROP PROCEDURE dbo.Proc_ArbitrageReportI
GO
-- clsBusLogic.BranchSummariesAndArbitrage GetArbitrageReport1 (mdlReq_ClientPosition.ArbitragePosnAndReportI): per dealer and client of a segment its quantities,
-- values, booked and open M2M, turnover and the change of its margin; @Perc drops clients whose M2M is smaller than
-- that percent of their turnover.
CREATE PROCEDURE dbo.Proc_ArbitrageReportI
    @Seg varchar(10) = '', @DealerId varchar(20) = '', @Perc int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT D.DealerID, D.ClientCode AS Clientcode, D.DealerID AS DealerName, SUM(D.BOD) AS BOD,
           CASE WHEN SUM(D.BOD) <> 0 THEN SUM(D.BODValue) / SUM(D.BOD) ELSE 0 END AS Rate, SUM(D.BuyQty) AS BuyQty,
           CASE WHEN SUM(D.BuyQty) <> 0 THEN SUM(D.BuyValue) / SUM(D.BuyQty) ELSE 0 END AS BuyPrice, SUM(D.BuyValue) AS Buyvalue,
           SUM(D.SellQty) AS SellQty, CASE WHEN SUM(D.SellQty) <> 0 THEN SUM(D.SellValue) / SUM(D.SellQty) ELSE 0 END AS SellPrice,
           SUM(D.SellValue) AS Sellvalue, SUM(D.NetQty) AS NetPosn, SUM(D.Booked) AS Booked, SUM(D.M2M) AS M2M,
           SUM(D.Booked + D.M2M) AS BkdM2M, SUM(ABS(D.NetValue)) AS Liqvalue, SUM(D.Turnover) AS Turnover, SUM(D.NetValue) AS NetValue,
           SUM(D.BODValue) AS BODNetValue, SUM(D.BuyValue - D.SellValue) AS DaysNetValue,
           ISNULL((SELECT SUM(M.SpanMgn + M.ExposureMgn - ISNULL(M.initspanmgn, 0) - ISNULL(M.initexpmgn, 0)) FROM dbo.SPANExposureMgn M WHERE M.ClientCode = D.ClientCode), 0) AS IncDecTotalmgn,
           ISNULL((SELECT SUM(M.SpanMgn - ISNULL(M.initspanmgn, 0)) FROM dbo.SPANExposureMgn M WHERE M.ClientCode = D.ClientCode), 0) AS IncDecSpanMgn,
           ISNULL((SELECT SUM(M.ExposureMgn - ISNULL(M.initexpmgn, 0)) FROM dbo.SPANExposureMgn M WHERE M.ClientCode = D.ClientCode), 0) AS IncDecExeMgn,
           0 AS ChangedLTP, SUM(D.M2M) AS ChangedMTM
    FROM dbo.vwDealerPosition D
    WHERE dbo.SegMatches(@Seg, D.Exch, D.ExchType) = 1 AND (@DealerId = '' OR D.DealerID = @DealerId)
    GROUP BY D.DealerID, D.ClientCode
    HAVING @Perc = 0 OR ABS(SUM(D.M2M)) * 100 >= @Perc * SUM(D.Turnover)
    ORDER BY D.DealerID, D.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_ArbitrageReportIDetails') IS NOT NULL DROP PROCEDURE dbo.Proc_ArbitrageReportIDetails
GO
-- clsBusLogic.BranchSummariesAndArbitrage GetArbitrageReport1DetailsData (mdlReq_ClientPosition.ArbitragePosnAndReportI): the client's contracts of Proc_ArbitrageReportI.
CREATE PROCEDURE dbo.Proc_ArbitrageReportIDetails
    @ClientCode varchar(20), @DealerID varchar(20) = '', @Seg varchar(10) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT BranchID, ClientCode, ScripCode, ScripCodeNSE, Exchange, SymbolSeries, BOD, Rate, BuyQty, BuyAvgRate, BuyValue, SellQty,
           SellAvgRate, SellValue, NetValue, LastRate, SPANMgn AS SpanMgn, ExposureMgn AS ExpMgn, Booked, MTM AS M2M, Exch AS EXCH,
           CASE WHEN Exch = 'N' THEN NetQty ELSE 0 END AS NSEVAR, CASE WHEN Exch = 'B' THEN NetQty ELSE 0 END AS BSEVAR
    FROM dbo.vwPositionRows
    WHERE ClientCode = @ClientCode AND (@DealerID = '' OR DealerCode = @DealerID) AND dbo.SegMatches(@Seg, Exch, ExchType) = 1
    ORDER BY Symbol, Exch, Expiry
END
GO
IF OBJECT_ID('dbo.Proc_ArbitrageReportISecWise') IS NOT NULL DROP PROCEDURE dbo.Proc_ArbitrageReportISecWise
GO
-- clsBusLogic.BranchSummariesAndArbitrage GetArbitrageReportISecWise (mdlReq_ClientPosition.ArbitragePosnAndReportI): per client its position totals in one sector.
CREATE PROCEDURE dbo.Proc_ArbitrageReportISecWise
    @Sector smallint
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.ClientCode AS Clientcode, MAX(S.SectorName) AS Sector, SUM(P.BOD) AS BOD,
           CASE WHEN SUM(P.BOD) <> 0 THEN SUM(P.BODValue) / SUM(P.BOD) ELSE 0 END AS Rate, SUM(P.BuyQty) AS BuyQty,
           CASE WHEN SUM(P.BuyQty) <> 0 THEN SUM(P.BuyValue) / SUM(P.BuyQty) ELSE 0 END AS BuyPrice, SUM(P.BuyValue) AS Buyvalue,
           SUM(P.SellQty) AS SellQty, CASE WHEN SUM(P.SellQty) <> 0 THEN SUM(P.SellValue) / SUM(P.SellQty) ELSE 0 END AS SellPrice,
           SUM(P.SellValue) AS Sellvalue, SUM(P.NetQty) AS NetPosn, SUM(P.Booked) AS Booked, SUM(P.MTM) AS M2M, SUM(P.Booked + P.MTM) AS BkdM2M
    FROM dbo.vwPositionRows P INNER JOIN dbo.ScripSector S ON S.Symbol = P.Symbol
    WHERE S.Sector = @Sector GROUP BY P.ClientCode ORDER BY P.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_ArbitrageReportISecWiseDetails') IS NOT NULL DROP PROCEDURE dbo.Proc_ArbitrageReportISecWiseDetails
GO
-- clsBusLogic.BranchSummariesAndArbitrage GetArbitrageReportISecWiseDetailsData (mdlReq_ClientPositions): the client's contracts in the sector.
CREATE PROCEDURE dbo.Proc_ArbitrageReportISecWiseDetails
    @ClientCode varchar(20), @Sector varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.BranchID, P.ClientCode, S.SectorName AS Sector, P.ScripCode, P.ScripCodeNSE, P.Exchange, P.SymbolSeries, P.BOD, P.Rate, P.BuyQty,
           P.BuyAvgRate, P.BuyValue, P.SellQty, P.SellAvgRate, P.SellValue, P.NetValue, P.LastRate, P.SPANMgn AS SpanMgn, P.ExposureMgn AS ExpMgn
    FROM dbo.vwPositionRows P INNER JOIN dbo.ScripSector S ON S.Symbol = P.Symbol
    WHERE P.ClientCode = @ClientCode AND (CAST(S.Sector AS varchar(10)) = @Sector OR S.SectorName = @Sector)
    ORDER BY P.Symbol
END
GO
IF OBJECT_ID('dbo.Proc_Globe_Basic') IS NOT NULL DROP PROCEDURE dbo.Proc_Globe_Basic
GO
-- clsBusLogic.BranchSummariesAndArbitrage GetArbitrageRep3Data (mdlReq_ClientPositions ProcessArbitReport3Request): per client its BOD, NSE cash
-- (CMQty), current, near and far month futures and BSE cash quantities, the funds its cash and F&O positions use and
-- its P&L; @iView 1 only clients with an open quantity.
CREATE PROCEDURE dbo.Proc_Globe_Basic
    @iView varchar(10) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, SUM(BOD) AS BOD, SUM(CASE WHEN Exch = 'N' AND ExchType = 'C' THEN NetQty ELSE 0 END) AS CMQTy,
           SUM(CASE WHEN ExchType = 'D' AND OptionType = '' AND ExpRank = 1 THEN NetQty ELSE 0 END) AS CurrFNO,
           SUM(CASE WHEN ExchType = 'D' AND OptionType = '' AND ExpRank = 2 THEN NetQty ELSE 0 END) AS NearFNO,
           SUM(CASE WHEN ExchType = 'D' AND OptionType = '' AND ExpRank > 2 THEN NetQty ELSE 0 END) AS FarFNO,
           SUM(CASE WHEN Exch = 'B' AND ExchType = 'C' THEN NetQty ELSE 0 END) AS BSEQty, SUM(NetQty) AS NetQty, 0 AS Latency,
           SUM(CASE WHEN ExchType = 'C' THEN ABS(NetValue) ELSE 0 END) AS CashFundUtilised, SUM(CASE WHEN ExchType = 'D' THEN SPANMgn + ExposureMgn ELSE 0 END) AS FNOMgn,
           0 AS Expense, SUM(Booked + MTM) AS PNLExpense, SUM(Booked + MTM) AS BkdM2MExpense,
           SUM(CASE WHEN ExchType = 'C' THEN ABS(NetValue) ELSE SPANMgn + ExposureMgn END) AS FundUtilization, 0 AS Expenses, SUM(Booked + MTM) AS NetPL
    FROM (SELECT P.*, (SELECT COUNT(DISTINCT Q.Expiry) FROM dbo.vwPositionLegs Q WHERE Q.Symbol = P.Symbol AND Q.ExchType = 'D' AND Q.Expiry <= P.Expiry) AS ExpRank
          FROM dbo.vwPositionRows P WHERE P.Exch IN ('N', 'B') AND P.ExchType IN ('C', 'D')) X
    GROUP BY ClientCode HAVING @iView <> '1' OR SUM(ABS(NetQty)) <> 0 ORDER BY ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_Globe_Summary') IS NOT NULL DROP PROCEDURE dbo.Proc_Globe_Summary
GO
-- clsBusLogic.ArbitrageAndUtilityRequests GetArbitrageRep3Details (mdlReq_ClientPosition.ArbitrageReports3And5 ProcessArbitReport3DetailRequest, ...Report5Request):
-- a dealer's clients per underlying with the quantities of Proc_Globe_Basic and their booked and open M2M.
CREATE PROCEDURE dbo.Proc_Globe_Summary
    @DealerID varchar(20) = '', @iView varchar(10) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, Symbol AS ScripCodeNSE, Symbol AS SymbolSeries, SUM(BOD) AS OpBal, SUM(BOD) AS OPBal,
           SUM(CASE WHEN Exch = 'N' AND ExchType = 'C' THEN NetQty ELSE 0 END) AS CMQty, SUM(CASE WHEN Exch = 'N' AND ExchType = 'C' THEN NetQty ELSE 0 END) AS CMQTy,
           SUM(CASE WHEN ExchType = 'D' AND OptionType = '' AND ExpRank = 1 THEN NetQty ELSE 0 END) AS CurrFNO,
           SUM(CASE WHEN ExchType = 'D' AND OptionType = '' AND ExpRank = 2 THEN NetQty ELSE 0 END) AS NearFNO,
           SUM(CASE WHEN ExchType = 'D' AND OptionType = '' AND ExpRank > 2 THEN NetQty ELSE 0 END) AS FarFNO,
           SUM(CASE WHEN Exch = 'B' AND ExchType = 'C' THEN NetQty ELSE 0 END) AS BSEQty, SUM(NetQty) AS NetQty, 0 AS CurrExpense,
           SUM(Booked + MTM) AS PNL, SUM(Booked + MTM) AS PNLExpense, SUM(Booked) AS Booked, SUM(MTM) AS M2M, SUM(Booked + MTM) AS BkdM2M,
           SUM(Booked + MTM) AS BKDM2MExpenses, 0 AS Latency, SUM(CASE WHEN ExchType = 'C' THEN ABS(NetValue) ELSE SPANMgn + ExposureMgn END) AS FundUtilization,
           0 AS TCCM, 0 AS TCFO, 0 AS STTCM, 0 AS STTFO, 0 AS STTDEL, 0 AS STAMP, 0 AS Expenses
    FROM (SELECT P.*, (SELECT COUNT(DISTINCT Q.Expiry) FROM dbo.vwPositionLegs Q WHERE Q.Symbol = P.Symbol AND Q.ExchType = 'D' AND Q.Expiry <= P.Expiry) AS ExpRank
          FROM dbo.vwPositionRows P WHERE P.Exch IN ('N', 'B') AND P.ExchType IN ('C', 'D') AND (@DealerID = '' OR P.DealerCode = @DealerID OR P.ClientCode = @DealerID)) X
    GROUP BY ClientCode, Symbol HAVING @iView <> '1' OR SUM(ABS(NetQty)) <> 0 ORDER BY ClientCode, Symbol
END
GO
IF OBJECT_ID('dbo.Proc_GRPWise_Globe_Basic') IS NOT NULL DROP PROCEDURE dbo.Proc_GRPWise_Globe_Basic
GO
-- clsBusLogic.ArbitrageAndUtilityRequests GetGrpWiseArbitrageRep3Data (mdlReq_ClientPositions): Proc_Globe_Basic per client group.
CREATE PROCEDURE dbo.Proc_GRPWise_Globe_Basic
    @iView varchar(10) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT Category AS ClientCode, SUM(CASE WHEN Exch = 'N' AND ExchType = 'C' THEN NetQty ELSE 0 END) AS CMQTy,
           SUM(CASE WHEN ExchType = 'D' AND OptionType = '' AND ExpRank = 1 THEN NetQty ELSE 0 END) AS CurrFNO,
           SUM(CASE WHEN ExchType = 'D' AND OptionType = '' AND ExpRank = 2 THEN NetQty ELSE 0 END) AS NearFNO,
           SUM(CASE WHEN ExchType = 'D' AND OptionType = '' AND ExpRank > 2 THEN NetQty ELSE 0 END) AS FarFNO,
           SUM(CASE WHEN Exch = 'B' AND ExchType = 'C' THEN NetQty ELSE 0 END) AS BSEQty, SUM(NetQty) AS NetQty, 0 AS Latency
    FROM (SELECT P.*, (SELECT COUNT(DISTINCT Q.Expiry) FROM dbo.vwPositionLegs Q WHERE Q.Symbol = P.Symbol AND Q.ExchType = 'D' AND Q.Expiry <= P.Expiry) AS ExpRank
          FROM dbo.vwPositionRows P WHERE P.Exch IN ('N', 'B') AND P.ExchType IN ('C', 'D')) X
    GROUP BY Category HAVING @iView <> '1' OR SUM(ABS(NetQty)) <> 0 ORDER BY Category
END
GO
IF OBJECT_ID('dbo.Proc_GRPWise_Globe_Summary') IS NOT NULL DROP PROCEDURE dbo.Proc_GRPWise_Globe_Summary
GO
-- clsBusLogic.ArbitrageAndUtilityRequests GetGrpWiseArbitrageRep3Details (mdlReq_ClientPosition.ArbitrageReports3And5): a client group's underlyings (@DealerID the
-- group) with the quantities of Proc_GRPWise_Globe_Basic, the cash turnover per exchange and the booked and open M2M.
CREATE PROCEDURE dbo.Proc_GRPWise_Globe_Summary
    @DealerID varchar(20) = '', @iView varchar(10) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT Category AS ClientCode, Symbol AS ScripCodeNSE, Symbol AS SymbolSeries, SUM(CASE WHEN Exch = 'N' AND ExchType = 'C' THEN NetQty ELSE 0 END) AS CMQTy,
           SUM(CASE WHEN ExchType = 'D' AND OptionType = '' AND ExpRank = 1 THEN NetQty ELSE 0 END) AS CurrFNO,
           SUM(CASE WHEN ExchType = 'D' AND OptionType = '' AND ExpRank = 2 THEN NetQty ELSE 0 END) AS NearFNO,
           SUM(CASE WHEN ExchType = 'D' AND OptionType = '' AND ExpRank > 2 THEN NetQty ELSE 0 END) AS FarFNO,
           SUM(CASE WHEN Exch = 'B' AND ExchType = 'C' THEN NetQty ELSE 0 END) AS BSEQty, SUM(NetQty) AS NetQty,
           SUM(CASE WHEN Exch = 'B' AND ExchType = 'C' THEN Turnover ELSE 0 END) AS BCashExpenses, SUM(CASE WHEN Exch = 'N' AND ExchType = 'C' THEN Turnover ELSE 0 END) AS NCashExpenses,
           SUM(Booked) AS Booked, SUM(MTM) AS M2M, SUM(Booked + MTM) AS BkdM2M, 0 AS Latency
    FROM (SELECT P.*, (SELECT COUNT(DISTINCT Q.Expiry) FROM dbo.vwPositionLegs Q WHERE Q.Symbol = P.Symbol AND Q.ExchType = 'D' AND Q.Expiry <= P.Expiry) AS ExpRank
          FROM dbo.vwPositionRows P WHERE P.Exch IN ('N', 'B') AND P.ExchType IN ('C', 'D') AND (@DealerID = '' OR P.Category = @DealerID)) X
    GROUP BY Category, Symbol HAVING @iView <> '1' OR SUM(ABS(NetQty)) <> 0 ORDER BY Category, Symbol
END
GO
IF OBJECT_ID('dbo.Proc_ArbitrageCurr3') IS NOT NULL DROP PROCEDURE dbo.Proc_ArbitrageCurr3
GO
-- clsBusLogic.ArbitrageAndUtilityRequests GetArbitrageCurr3Data (mdlReq_ClientPositions ProcessArbitCurr3Request): Proc_Globe_Basic for the
-- currency futures: per client its BOD and current, near and far month quantities, margin and P&L.
CREATE PROCEDURE dbo.Proc_ArbitrageCurr3
    @iView varchar(10) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, SUM(BOD) AS BOD, SUM(CASE WHEN ExpRank = 1 THEN NetQty ELSE 0 END) AS CurrFNO, SUM(CASE WHEN ExpRank = 2 THEN NetQty ELSE 0 END) AS NearFNO,
           SUM(CASE WHEN ExpRank > 2 THEN NetQty ELSE 0 END) AS FarFNO, SUM(NetQty) AS NetQty, 0 AS Latency, SUM(SPANMgn + ExposureMgn) AS CurrMgn,
           0 AS Expense, SUM(Booked + MTM) AS PNLExpense, SUM(Booked + MTM) AS BkdM2MExpense
    FROM (SELECT P.*, (SELECT COUNT(DISTINCT Q.Expiry) FROM dbo.vwPositionLegs Q WHERE Q.Symbol = P.Symbol AND Q.ExchType = 'U' AND Q.Expiry <= P.Expiry) AS ExpRank
          FROM dbo.vwPositionRows P WHERE P.ExchType = 'U' AND P.OptionType = '') X
    GROUP BY ClientCode HAVING @iView <> '1' OR SUM(ABS(NetQty)) <> 0 ORDER BY ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_ArbitrageCurr3Details') IS NOT NULL DROP PROCEDURE dbo.Proc_ArbitrageCurr3Details
GO
-- clsBusLogic.ArbitrageAndUtilityRequests GetArbitrageCurr3Details (mdlReq_ClientPosition.ArbitrageReports3And5): a dealer's (or client's) currency futures per
-- underlying with the quantities of Proc_ArbitrageCurr3 and their booked and open M2M.
CREATE PROCEDURE dbo.Proc_ArbitrageCurr3Details
    @DealerID varchar(20) = '', @iView varchar(10) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, Symbol AS ScripCodeNSE, Symbol AS SymbolSeries, SUM(BOD) AS OpBal, SUM(CASE WHEN ExpRank = 1 THEN NetQty ELSE 0 END) AS CurrFNO,
           SUM(CASE WHEN ExpRank = 2 THEN NetQty ELSE 0 END) AS NearFNO, SUM(CASE WHEN ExpRank > 2 THEN NetQty ELSE 0 END) AS FarFNO,
           SUM(NetQty) AS NetQty, 0 AS CurrExpense, SUM(Booked + MTM) AS PNL, SUM(Booked + MTM) AS PNLExpense, SUM(Booked) AS Booked,
           SUM(MTM) AS M2M, SUM(Booked + MTM) AS BkdM2M, SUM(Booked + MTM) AS BKDM2MExpenses, 0 AS Latency, SUM(SPANMgn + ExposureMgn) AS FundUtilization
    FROM (SELECT P.*, (SELECT COUNT(DISTINCT Q.Expiry) FROM dbo.vwPositionLegs Q WHERE Q.Symbol = P.Symbol AND Q.ExchType = 'U' AND Q.Expiry <= P.Expiry) AS ExpRank
          FROM dbo.vwPositionRows P WHERE P.ExchType = 'U' AND P.OptionType = '' AND (@DealerID = '' OR P.DealerCode = @DealerID OR P.ClientCode = @DealerID)) X
    GROUP BY ClientCode, Symbol HAVING @iView <> '1' OR SUM(ABS(NetQty)) <> 0 ORDER BY ClientCode, Symbol
END
GO
IF OBJECT_ID('dbo.PROC_ArbitrageReport2') IS NOT NULL DROP PROCEDURE dbo.PROC_ArbitrageReport2
GO
-- clsBusLogic.BranchSummariesAndArbitrage GetArbitrageReport2 (mdlReq_ClientPositions ProcessArbitReport2Request): per client the funds its
-- positions use (cash value, F&O margin) and its net P&L.
CREATE PROCEDURE dbo.PROC_ArbitrageReport2
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode AS ClientName, 0 AS GrossExpenses, SUM(CASE WHEN ExchType = 'C' THEN ABS(NetValue) ELSE SPANMgn + ExposureMgn END) AS FundUtil,
           0 AS Expenses, SUM(Booked + MTM) AS NetProfitLoss, 0 AS LatencyTime
    FROM dbo.vwPositionRows GROUP BY ClientCode ORDER BY ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_DealerWiseTurnOver') IS NOT NULL DROP PROCEDURE dbo.PROC_DealerWiseTurnOver
GO
-- clsBusLogic.ArbitrageAndUtilityRequests GetDealerWiseTurnover (mdlReq_ClientPosition.DealerReportsAndCashCollateral): each dealer's turnover in BSE cash, NSE cash, NSE F&O.
CREATE PROCEDURE dbo.PROC_DealerWiseTurnOver
AS
BEGIN
    SET NOCOUNT ON
    SELECT DealerID, SUM(CASE WHEN Exch = 'B' AND ExchType = 'C' THEN Turnover ELSE 0 END) AS BSECash,
           SUM(CASE WHEN Exch = 'N' AND ExchType = 'C' THEN Turnover ELSE 0 END) AS NSECash,
           SUM(CASE WHEN Exch = 'N' AND ExchType = 'D' THEN Turnover ELSE 0 END) AS NSEFNO, SUM(Turnover) AS TotalTurnOver
    FROM dbo.vwDealerPosition GROUP BY DealerID ORDER BY DealerID
END
GO
IF OBJECT_ID('dbo.PROC_DealerWiseNetPositionReport') IS NOT NULL DROP PROCEDURE dbo.PROC_DealerWiseNetPositionReport
GO
-- clsBusLogic.ArbitrageAndUtilityRequests GetNetPosnReport (mdlReq_ClientPosition.DealerReportsAndCashCollateral): each dealer's exposure (open value), net profit, turnover
-- and the funds its positions use.
CREATE PROCEDURE dbo.PROC_DealerWiseNetPositionReport
AS
BEGIN
    SET NOCOUNT ON
    SELECT DealerID, 0 AS Expenses, SUM(ABS(NetValue)) AS Exposure, SUM(Booked + M2M) AS NetProfit, SUM(Turnover) AS TurnOver,
           SUM(CASE WHEN ExchType = 'C' THEN ABS(NetValue) ELSE Margin END) AS FundUtilize
    FROM dbo.vwDealerPosition GROUP BY DealerID ORDER BY DealerID
END
GO
IF OBJECT_ID('dbo.PROC_DealerWiseTradeDetails') IS NOT NULL DROP PROCEDURE dbo.PROC_DealerWiseTradeDetails
GO
-- clsBusLogic.ArbitrageAndUtilityRequests GetArbitrageReport6Data (mdlReq_ClientPosition.DealerReportsAndCashCollateral ProcessArbitReport6Request): a dealer's trades in an
-- underlying, each with the bought and sold totals and average rates of its client in that contract.
CREATE PROCEDURE dbo.PROC_DealerWiseTradeDetails
    @DealerID varchar(20), @SymbolSeries varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT T.DealerCode AS DealerID, T.ClientCode, T.ExchType, T.ScripCode, T.SymbolSeries, T.Buysell AS BuySell, T.TradeQty, T.TrdPrice,
           T.OrderNo, T.Ordertime AS OrderTime, T.TradeNo AS TradeNO, T.TerminalID,
           ISNULL((SELECT SUM(X.TradeQty) FROM dbo.vwTradeRows X WHERE X.ClientCode = T.ClientCode AND X.ScripCode = T.ScripCode AND X.BS = 'B'), 0) AS BuyQty,
           ISNULL((SELECT SUM(X.Value) FROM dbo.vwTradeRows X WHERE X.ClientCode = T.ClientCode AND X.ScripCode = T.ScripCode AND X.BS = 'B'), 0) AS BuyAmt,
           ISNULL((SELECT SUM(X.Value) / SUM(X.TradeQty) FROM dbo.vwTradeRows X WHERE X.ClientCode = T.ClientCode AND X.ScripCode = T.ScripCode AND X.BS = 'B'), 0) AS BuyAvgPrice,
           ISNULL((SELECT SUM(X.TradeQty) FROM dbo.vwTradeRows X WHERE X.ClientCode = T.ClientCode AND X.ScripCode = T.ScripCode AND X.BS = 'S'), 0) AS SellQty,
           ISNULL((SELECT SUM(X.Value) FROM dbo.vwTradeRows X WHERE X.ClientCode = T.ClientCode AND X.ScripCode = T.ScripCode AND X.BS = 'S'), 0) AS SellAmt,
           ISNULL((SELECT SUM(X.Value) / SUM(X.TradeQty) FROM dbo.vwTradeRows X WHERE X.ClientCode = T.ClientCode AND X.ScripCode = T.ScripCode AND X.BS = 'S'), 0) AS SellAvgPrice
    FROM (SELECT R.*, ISNULL(C.DealerCode, '') AS DealerCode FROM dbo.vwTradeRows R LEFT JOIN dbo.CUSTOMERMASTER C ON C.ClientCode = R.ClientCode) T
    WHERE (@DealerID = '' OR T.DealerCode = @DealerID) AND (@SymbolSeries = '' OR T.ScripCodeNse = @SymbolSeries)
    ORDER BY T.ClientCode, T.Ordertime
END
GO
IF OBJECT_ID('dbo.PROC_DealerWiseAvgTradeDetails') IS NOT NULL DROP PROCEDURE dbo.PROC_DealerWiseAvgTradeDetails
GO
-- clsBusLogic.ArbitrageAndUtilityRequests GetArbitrageReport6Data with averages: the same rows as PROC_DealerWiseTradeDetails.
CREATE PROCEDURE dbo.PROC_DealerWiseAvgTradeDetails
    @DealerID varchar(20), @SymbolSeries varchar(50)
AS
EXEC dbo.PROC_DealerWiseTradeDetails @DealerID, @SymbolSeries
GO
IF OBJECT_ID('dbo.Proc_ArbitrageReportVI') IS NOT NULL DROP PROCEDURE dbo.Proc_ArbitrageReportVI
GO
-- clsBusLogic.ArbitrageAndBalanceHistory ArbitrageReportVI (mdlReq_MoreReports.ArbitrageReportsVIAndIX): per dealer and underlying the BSE and NSE cash quantities
-- and rates against the current, next and far month futures, the basis (futures less cash, in rupees and basis
-- points), the roll from current to next month, and the P&L; BanSecurity 1 for a scrip in the F&O ban.
CREATE PROCEDURE dbo.Proc_ArbitrageReportVI
AS
BEGIN
    SET NOCOUNT ON
    SELECT DealerCode, Symbol AS ScripName, BSEQty, BseRate, NSEQty, NseRate, BSEQty + NSEQty AS TotalQty,
           CASE WHEN BSEQty + NSEQty <> 0 THEN (BSEQty * BseRate + NSEQty * NseRate) / (BSEQty + NSEQty) ELSE 0 END AS AvgRate,
           FnoCurr, FnoRate, BSEQty + NSEQty + FnoCurr + FNONext + FnoFar AS NetPosn,
           FnoRate - CASE WHEN BSEQty + NSEQty <> 0 THEN (BSEQty * BseRate + NSEQty * NseRate) / (BSEQty + NSEQty) ELSE 0 END AS FADi,
           CASE WHEN NseRate <> 0 AND FnoRate <> 0 THEN (FnoRate - NseRate) * 10000 / NseRate ELSE 0 END AS BPS, FNONext, FNONextRate,
           CASE WHEN FNONextRate <> 0 AND FnoRate <> 0 THEN FNONextRate - FnoRate ELSE 0 END AS RollDif,
           CASE WHEN FNONextRate <> 0 AND FnoRate <> 0 THEN (FNONextRate - FnoRate) * 10000 / FnoRate ELSE 0 END AS RollBps,
           FnoCurr + FNONext AS NetRoll, FnoFar, FnoFarRATE, 0 AS Dividend, PL AS Cumm, 0 AS Bips, 0 AS NewScrip, 0 AS CorpusPerc, PL AS ProfitLoss,
           CASE WHEN EXISTS (SELECT 1 FROM dbo.FOBanScrips B WHERE B.Symbol = X.Symbol) THEN 1 ELSE 0 END AS BanSecurity
    FROM (SELECT DealerCode, Symbol,
                 SUM(CASE WHEN Exch = 'B' AND ExchType = 'C' THEN NetQty ELSE 0 END) AS BSEQty, MAX(CASE WHEN Exch = 'B' AND ExchType = 'C' THEN LastRate ELSE 0 END) AS BseRate,
                 SUM(CASE WHEN Exch = 'N' AND ExchType = 'C' THEN NetQty ELSE 0 END) AS NSEQty, MAX(CASE WHEN Exch = 'N' AND ExchType = 'C' THEN LastRate ELSE 0 END) AS NseRate,
                 SUM(CASE WHEN ExchType = 'D' AND ExpRank = 1 THEN NetQty ELSE 0 END) AS FnoCurr, MAX(CASE WHEN ExchType = 'D' AND ExpRank = 1 THEN LastRate ELSE 0 END) AS FnoRate,
                 SUM(CASE WHEN ExchType = 'D' AND ExpRank = 2 THEN NetQty ELSE 0 END) AS FNONext, MAX(CASE WHEN ExchType = 'D' AND ExpRank = 2 THEN LastRate ELSE 0 END) AS FNONextRate,
                 SUM(CASE WHEN ExchType = 'D' AND ExpRank > 2 THEN NetQty ELSE 0 END) AS FnoFar, MAX(CASE WHEN ExchType = 'D' AND ExpRank > 2 THEN LastRate ELSE 0 END) AS FnoFarRATE,
                 SUM(Booked + MTM) AS PL
          FROM (SELECT P.*, (SELECT COUNT(DISTINCT Q.Expiry) FROM dbo.vwPositionLegs Q WHERE Q.Symbol = P.Symbol AND Q.ExchType = 'D' AND Q.Expiry <= P.Expiry) AS ExpRank
                FROM dbo.vwPositionRows P WHERE P.Exch IN ('N', 'B') AND P.ExchType IN ('C', 'D') AND P.OptionType = '') R
          GROUP BY DealerCode, Symbol) X
    ORDER BY DealerCode, Symbol
END
GO
IF OBJECT_ID('dbo.Proc_ArbitrageReportIX') IS NOT NULL DROP PROCEDURE dbo.Proc_ArbitrageReportIX
GO
-- clsBusLogic.ArbitrageAndBalanceHistory ArbitrageReportIX (mdlReq_MoreReports.ArbitrageReportsVIAndIX): Proc_ArbitrageReportVI with the BOD cash and futures, the
-- exposure of cash and F&O, the share of the market-wide limit and the short cash paid for.
CREATE PROCEDURE dbo.Proc_ArbitrageReportIX
AS
BEGIN
    SET NOCOUNT ON
    SELECT DealerCode, Symbol AS ScripName, CashBOD AS CashBODQty, FutBOD AS BODFutOpenQty, BSEQty + NSEQty + FutQty AS NetQty, BSEQty, BseRate, NSEQty, NseRate,
           BSEQty + NSEQty AS TotalQty, CASE WHEN BSEQty + NSEQty <> 0 THEN (BSEQty * BseRate + NSEQty * NseRate) / (BSEQty + NSEQty) ELSE 0 END AS AvgRate,
           BSEQty + NSEQty AS CashQty, CashExp, FNOExp, FutCurr AS FutCurrQty, FutQty AS TotFutQty,
           CASE WHEN BSEQty + NSEQty < 0 THEN -(BSEQty + NSEQty) * NseRate ELSE 0 END AS CashPayingShort, FutQty AS FutMktIOOwnQty,
           ISNULL((SELECT CASE WHEN L.FOLimitQty > 0 THEN ABS(X.FutQty) * 100.0 / L.FOLimitQty ELSE 0 END FROM dbo.MarketWidePosnLimit L WHERE L.Symbol = X.Symbol), 0) AS TMPerc,
           ISNULL((SELECT CASE WHEN L.MWPL > 0 THEN ABS(X.FutQty) * 100.0 / L.MWPL ELSE 0 END FROM dbo.MarketWidePosnLimit L WHERE L.Symbol = X.Symbol), 0) AS MWPLPerc,
           FnoRate, BSEQty + NSEQty + FutQty AS NetPosn, PL AS ProfLoss, FnoRate - NseRate AS FADi,
           CASE WHEN NseRate <> 0 AND FnoRate <> 0 THEN (FnoRate - NseRate) * 10000 / NseRate ELSE 0 END AS BPS, FNONext, FNONextRate,
           CASE WHEN FNONextRate <> 0 AND FnoRate <> 0 THEN FNONextRate - FnoRate ELSE 0 END AS RollDif,
           CASE WHEN FNONextRate <> 0 AND FnoRate <> 0 THEN (FNONextRate - FnoRate) * 10000 / FnoRate ELSE 0 END AS RollBps,
           FutCurr + FNONext AS NetRoll, FnoFar, FnoFarRATE, 0 AS Dividend, 0 AS AmountDeposit, PL AS Cumm, 0 AS Bips, 0 AS NewScrip, 0 AS CorpusPerc,
           PL AS ProfitLoss, CASE WHEN EXISTS (SELECT 1 FROM dbo.FOBanScrips B WHERE B.Symbol = X.Symbol) THEN 1 ELSE 0 END AS BanSecurity
    FROM (SELECT DealerCode, Symbol, SUM(CASE WHEN ExchType = 'C' THEN BOD ELSE 0 END) AS CashBOD, SUM(CASE WHEN ExchType = 'D' THEN BOD ELSE 0 END) AS FutBOD,
                 SUM(CASE WHEN Exch = 'B' AND ExchType = 'C' THEN NetQty ELSE 0 END) AS BSEQty, MAX(CASE WHEN Exch = 'B' AND ExchType = 'C' THEN LastRate ELSE 0 END) AS BseRate,
                 SUM(CASE WHEN Exch = 'N' AND ExchType = 'C' THEN NetQty ELSE 0 END) AS NSEQty, MAX(CASE WHEN Exch = 'N' AND ExchType = 'C' THEN LastRate ELSE 0 END) AS NseRate,
                 SUM(CASE WHEN ExchType = 'C' THEN ABS(NetValue) ELSE 0 END) AS CashExp, SUM(CASE WHEN ExchType = 'D' THEN ABS(NetValue) ELSE 0 END) AS FNOExp,
                 SUM(CASE WHEN ExchType = 'D' THEN NetQty ELSE 0 END) AS FutQty,
                 SUM(CASE WHEN ExchType = 'D' AND ExpRank = 1 THEN NetQty ELSE 0 END) AS FutCurr, MAX(CASE WHEN ExchType = 'D' AND ExpRank = 1 THEN LastRate ELSE 0 END) AS FnoRate,
                 SUM(CASE WHEN ExchType = 'D' AND ExpRank = 2 THEN NetQty ELSE 0 END) AS FNONext, MAX(CASE WHEN ExchType = 'D' AND ExpRank = 2 THEN LastRate ELSE 0 END) AS FNONextRate,
                 SUM(CASE WHEN ExchType = 'D' AND ExpRank > 2 THEN NetQty ELSE 0 END) AS FnoFar, MAX(CASE WHEN ExchType = 'D' AND ExpRank > 2 THEN LastRate ELSE 0 END) AS FnoFarRATE,
                 SUM(Booked + MTM) AS PL
          FROM (SELECT P.*, (SELECT COUNT(DISTINCT Q.Expiry) FROM dbo.vwPositionLegs Q WHERE Q.Symbol = P.Symbol AND Q.ExchType = 'D' AND Q.Expiry <= P.Expiry) AS ExpRank
                FROM dbo.vwPositionRows P WHERE P.Exch IN ('N', 'B') AND P.ExchType IN ('C', 'D') AND P.OptionType = '') R
          GROUP BY DealerCode, Symbol) X
    ORDER BY DealerCode, Symbol
END
GO
IF OBJECT_ID('dbo.Proc_ArbitrageReportVII') IS NOT NULL DROP PROCEDURE dbo.Proc_ArbitrageReportVII
GO
-- clsBusLogic.ArbitrageAndBalanceHistory ArbitrageReportVII (mdlReq_MoreReports.ArbitrageVIIAndZoneRemarks): each dealer's net and gross quantity and value, turnover
-- and P&L against what its clients' limits allow (CUSTOMERMASTER exposure limit).
CREATE PROCEDURE dbo.Proc_ArbitrageReportVII
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT D.DealerID AS DealerCode, D.DealerID AS DealerName, SUM(D.NetQty) AS NetQty, SUM(D.BuyQty + D.SellQty) AS GrossQty, SUM(D.NetValue) AS NetValue,
           SUM(D.Turnover) AS TurnOver, SUM(D.Booked + D.M2M) AS ProfitLoss, 0 AS NetQtyAllowed, 0 AS GrossQtyAllowed,
           ISNULL((SELECT SUM(C.ExposureLimit) FROM dbo.CUSTOMERMASTER C WHERE ISNULL(C.DealerCode, '') = D.DealerID), 0) AS NetValueAllowed,
           0 AS TurnOverAllowed, ISNULL((SELECT SUM(C.MarginLimit) FROM dbo.CUSTOMERMASTER C WHERE ISNULL(C.DealerCode, '') = D.DealerID), 0) AS ProfitLossAllowed
    FROM dbo.vwDealerPosition D WHERE dbo.LoginSeesClient(@LoginID, D.BranchID) = 1
    GROUP BY D.DealerID ORDER BY D.DealerID
END
GO
IF OBJECT_ID('dbo.Proc_ArbitrageReportVIII') IS NOT NULL DROP PROCEDURE dbo.Proc_ArbitrageReportVIII
GO
-- clsBusLogic.ArbitrageAndBalanceHistory ArbitrageReportVIII (mdlReq_MoreReports.ArbitrageVIIAndZoneRemarks): per client of the login its bought and sold quantity and
-- value, ledger, net quantity and value, M2M and margins.
CREATE PROCEDURE dbo.Proc_ArbitrageReportVIII
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT D.BranchID AS Branch, D.ClientCode AS Code, MAX(D.ClientName) AS ClientName, SUM(D.BuyQty) AS BuyQty, SUM(D.BuyValue) AS BuyValue,
           ISNULL((SELECT L.LedgerBal FROM dbo.LedgerBalance L WHERE L.ClientCode = D.ClientCode), 0) AS FinancialBalance, SUM(D.SellQty) AS SellQty,
           SUM(D.SellValue) AS SellValue, SUM(D.NetQty) AS NetQty, SUM(D.NetQty) AS NetQtyAfterDelta, SUM(D.NetValue) AS NetValue, SUM(D.M2M) AS MTM,
           0 AS Expenses, SUM(D.Booked + D.M2M) AS Gross,
           ISNULL((SELECT SUM(M.SpanMgn) FROM dbo.SPANExposureMgn M WHERE M.ClientCode = D.ClientCode), 0) AS SpanMGN,
           ISNULL((SELECT SUM(M.ExposureMgn) FROM dbo.SPANExposureMgn M WHERE M.ClientCode = D.ClientCode), 0) AS ExposureMGN,
           ISNULL((SELECT SUM(M.SpanMgn + M.ExposureMgn) FROM dbo.SPANExposureMgn M WHERE M.ClientCode = D.ClientCode), 0) AS TotalMGN
    FROM dbo.vwDealerPosition D WHERE dbo.LoginSeesClient(@LoginID, D.BranchID) = 1
    GROUP BY D.BranchID, D.ClientCode ORDER BY D.ClientCode
END
GO

-- ===== The first-trade and trade-difference tables (clsBusLogic.MarketPositionAndCrossTrades GetFirstTradeData, .BanAndIlliquidScrips GetTradesDifference) =====
IF OBJECT_ID('dbo.FirstTrade') IS NOT NULL DROP TABLE dbo.FirstTrade
GO
-- Each client's first trade of a day (ReqFirstTradeDetails): Exchange NSE/BSE/..., DataDt the trade's time.
CREATE TABLE dbo.FirstTrade (
    ClientCode varchar(20) NOT NULL, ScripCodeNse varchar(50) NULL, Series varchar(10) NULL, TradeQty int NOT NULL DEFAULT 0,
    Exchange varchar(10) NULL, DataDt datetime NOT NULL, TradeNo bigint NOT NULL DEFAULT 0, OrderNo bigint NOT NULL DEFAULT 0,
    TerminalID bigint NOT NULL DEFAULT 0
)
GO
IF OBJECT_ID('dbo.TradeDiff') IS NOT NULL DROP TABLE dbo.TradeDiff
GO
-- Trades whose price differs from the market's last rate (Trades_Difference_Report): the NSE trade file's fields
-- (BuySell 1 buy, 2 sell; UserID the terminal) with the last rate beside the trade price.
CREATE TABLE dbo.TradeDiff (
    BranchCode varchar(20) NULL, TradersAccNo varchar(20) NOT NULL, ScripID varchar(50) NULL, Series varchar(10) NULL,
    BuySell smallint NOT NULL, TradeQty int NOT NULL, TrdPrice float NOT NULL, LastRate float NOT NULL DEFAULT 0,
    TradeNo bigint NOT NULL DEFAULT 0, OrderNo bigint NOT NULL DEFAULT 0, OrderTime datetime NOT NULL, UserID bigint NOT NULL DEFAULT 0
)
GO
