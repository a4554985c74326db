-- The dashboards the client program asks the server for (xHawkEyeServer mdlReq_DashBoard, mdlReq_DashBoardNew, mdlReqRMDashBoard,
-- mdlRMDashBoardNew; xHawkEyeDataLayer clsDashBoard, clsBusLogic.JobbersAndSalesMIS/.SalesPerformance): turnover, active traders, margins, top scrips and clients,
-- M2M, position in lots, client details and holdings, and the RM / sales MIS grids.
-- They read the day's trades and positions through the views DashTrades and DashPosition below (over the imports'
-- trade, BOD position, client master and scrip master tables), the client margins of SPANExposureMgn, the ledger
-- balances and holdings. Segment codes: NC NSE cash, BC BSE cash, NF NSE F&O, BF BSE F&O, NCU NSE currency, MCXU MCX-SX
-- currency, MCX, NCDEX, and S<n> for another ExchSegment n.
-- A login sees the clients of its branch, a head-office login (LoginMaster.ISHO 1) or an empty login all of them.
-- Loaded by the SQL Server stand-in (stubs/SqlServer) at start, in file-name order, batch by batch (GO).

IF OBJECT_ID('dbo.DashTargets') IS NOT NULL DROP TABLE dbo.DashTargets
GO
-- The targets the MIS grids measure against, set by the broker: EntityType RM, BM (branch manager), DEALER or SPERSON
-- (sales person), EntityID as CUSTOMERMASTER names them; TgtBrok the brokerage target, TgtAqs the number of trading
-- clients aimed at, BrokPerc the brokerage charged (% of turnover).
CREATE TABLE dbo.DashTargets (
    EntityType varchar(10) NOT NULL,
    EntityID varchar(20) NOT NULL,
    EntityName varchar(100) NULL,
    TgtBrok float NOT NULL DEFAULT 0,
    TgtAqs int NOT NULL DEFAULT 0,
    BrokPerc float NOT NULL DEFAULT 0
)
GO
INSERT INTO dbo.DashTargets (EntityType, EntityID, EntityName, TgtBrok, TgtAqs, BrokPerc) VALUES ('RM', 'RM01', 'North RM', 5000, 10, 0.05)
GO
INSERT INTO dbo.DashTargets (EntityType, EntityID, EntityName, TgtBrok, TgtAqs, BrokPerc) VALUES ('BM', 'HO', 'Head Office', 20000, 40, 0.05)
GO
INSERT INTO dbo.DashTargets (EntityType, EntityID, EntityName, TgtBrok, TgtAqs, BrokPerc) VALUES ('DEALER', 'D01', 'Dealer One', 3000, 5, 0.05)
GO
INSERT INTO dbo.DashTargets (EntityType, EntityID, EntityName, TgtBrok, TgtAqs, BrokPerc) VALUES ('SPERSON', 'S01', 'Sales One', 2000, 5, 0.05)
GO
IF OBJECT_ID('dbo.DashCommentary') IS NOT NULL DROP TABLE dbo.DashCommentary
GO
-- The market commentary shown on the RM dashboard (Proc_CDB_Commentary), newest first.
CREATE TABLE dbo.DashCommentary (
    CommTex varchar(500) NOT NULL,
    EnteredBy varchar(50) NULL,
    EnteredAt datetime NOT NULL DEFAULT GETDATE()
)
GO
INSERT INTO dbo.DashCommentary (CommTex, EnteredBy) VALUES ('Markets open flat; watch bank stocks', 'ADMIN')
GO
IF OBJECT_ID('dbo.DashWebLinks') IS NOT NULL DROP TABLE dbo.DashWebLinks
GO
-- The web links of the RM dashboard (Proc_CDB_WebLink).
CREATE TABLE dbo.DashWebLinks (
    LinkName varchar(100) NOT NULL,
    Link varchar(500) NOT NULL
)
GO
INSERT INTO dbo.DashWebLinks (LinkName, Link) VALUES ('NSE', 'https://www.nseindia.com')
GO
IF OBJECT_ID('dbo.ResearchCalls') IS NOT NULL DROP TABLE dbo.ResearchCalls
GO
-- The research calls given to the clients (Proc_CDB_ClientPart counts the clients that traded on each): Mode
-- Intraday/Delivery, BuySell 'Buy'/'Sell', Status 'Open'/'Closed'.
CREATE TABLE dbo.ResearchCalls (
    Segment varchar(10) NOT NULL,
    ScripCode int NOT NULL,
    ScripName varchar(50) NOT NULL,
    Mode varchar(20) NULL,
    BuySell varchar(10) NULL,
    EntityPrice float NULL,
    StopLoss float NULL,
    Target float NULL,
    Status varchar(20) NULL,
    Datadt datetime NOT NULL DEFAULT GETDATE()
)
GO
INSERT INTO dbo.ResearchCalls (Segment, ScripCode, ScripName, Mode, BuySell, EntityPrice, StopLoss, Target, Status) VALUES ('NC', 2885, 'RELIANCE', 'Intraday', 'Buy', 2450, 2400, 2550, 'Open')
GO

IF OBJECT_ID('dbo.BranchMaster') IS NOT NULL DROP TABLE dbo.BranchMaster
GO
-- The broker's branches (CUSTOMERMASTER.BranchID) and their names, as the branch-wise grids show them.
CREATE TABLE dbo.BranchMaster (
    BranchID varchar(20) NOT NULL PRIMARY KEY,
    BranchName varchar(100) NOT NULL
)
GO
INSERT INTO dbo.BranchMaster (BranchID, BranchName) VALUES ('HO', 'Head Office')
GO
INSERT INTO dbo.BranchMaster (BranchID, BranchName) VALUES ('MUM', 'Mumbai')
GO
IF OBJECT_ID('dbo.DashClientProfile') IS NOT NULL DROP TABLE dbo.DashClientProfile
GO
-- What the RM dashboards show of a client beyond CUSTOMERMASTER: its category, depository id, power of attorney and
-- loan-against-shares flags, and its RM and MA (sales person) codes (DashTargets).
CREATE TABLE dbo.DashClientProfile (
    ClientCode varchar(20) NOT NULL PRIMARY KEY,
    Category varchar(20) NULL,
    DPId varchar(30) NULL,
    POA char(1) NULL,
    LAS char(1) NULL,
    RMCode varchar(20) NULL,
    MACode varchar(20) NULL
)
GO

IF OBJECT_ID('dbo.DashSegIn') IS NOT NULL DROP FUNCTION dbo.DashSegIn
GO
-- 1 when a row of segment @Segment (the codes above) falls in the segment a request names (@Code): the same code, a
-- letter or name of it (N/NSE cash, B/BSE cash, F/FO F&O, U/CU currency, M/C/CF commodity), or no segment's code at all
-- ('', TD, TN, OA and the like: every segment).
CREATE FUNCTION dbo.DashSegIn (@Code varchar(10), @Segment varchar(10))
RETURNS int
AS
BEGIN
    SET @Code = UPPER(RTRIM(ISNULL(@Code, '')))
    IF @Code = @Segment RETURN 1
    IF @Code IN ('N', 'NSE') AND @Segment = 'NC' RETURN 1
    IF @Code IN ('B', 'BSE') AND @Segment = 'BC' RETURN 1
    IF @Code IN ('F', 'FO') AND @Segment = 'NF' RETURN 1
    IF @Code IN ('U', 'CU') AND @Segment IN ('NCU', 'MCXU') RETURN 1
    IF @Code IN ('M', 'C', 'CF') AND @Segment IN ('MCX', 'NCDEX') RETURN 1
    IF @Code IN ('NC', 'BC', 'NF', 'BF', 'NCU', 'MCXU', 'MCX', 'NCDEX', 'N', 'NSE', 'B', 'BSE', 'F', 'FO', 'U', 'CU', 'M', 'C', 'CF') RETURN 0
    RETURN 1
END
GO
IF OBJECT_ID('dbo.DashClients') IS NOT NULL DROP VIEW dbo.DashClients
GO
-- The clients (db/001 ClientList) with their profile: the RM, dealer and MA each grid groups by, the category and flags,
-- and their exposure and margin limits.
CREATE VIEW dbo.DashClients AS
SELECT C.ClientCode, C.ClientName, C.BranchID, C.FamilyCode, C.SubBrokerCode, C.DealerCode AS DealerID, ISNULL(P.Category, '') AS Category,
       CASE WHEN C.ProductCode = 2 THEN 'COMMODITY' ELSE 'EQUITY' END AS ProductName, ISNULL(P.DPId, '') AS DPId,
       ISNULL(P.POA, 'N') AS POA, ISNULL(P.LAS, 'N') AS LAS, C.PAN AS PanNo, C.Email AS EmailId, C.Mobile, ISNULL(P.RMCode, '') AS RMCode,
       ISNULL(P.MACode, '') AS MACode, C.ExposureLimit, C.MarginLimit
FROM dbo.ClientList C LEFT JOIN dbo.DashClientProfile P ON P.ClientCode = C.ClientCode
GO
IF OBJECT_ID('dbo.DashLoginClients') IS NOT NULL DROP VIEW dbo.DashLoginClients
GO
-- The clients each client-program login sees (db/100 LoginClients).
CREATE VIEW dbo.DashLoginClients AS
SELECT LoginID, ClientCode FROM dbo.LoginClients
GO
IF OBJECT_ID('dbo.DashTrades') IS NOT NULL DROP VIEW dbo.DashTrades
GO
-- The trades (db/001 TradeList) with the dashboards' segment code, BuySell 1 buy / 2 sell, the client's branch, and ProCli PRO
-- for a trade on an account that is not a client of the master (the broker's own).
CREATE VIEW dbo.DashTrades AS
SELECT ClientCode, ISNULL(ClientBranch, ISNULL(TradeBranch, '')) AS BranchID,
       CASE Seg WHEN 0 THEN 'NC' WHEN 1 THEN 'BC' WHEN 2 THEN 'NF' WHEN 3 THEN 'NCU' WHEN 4 THEN 'MCX' WHEN 5 THEN 'MCXU' WHEN 6 THEN 'NCDEX' WHEN 8 THEN 'BF' ELSE 'S' + CONVERT(varchar(5), Seg) END AS Segment,
       CASE Exch WHEN 'N' THEN 'NSE' WHEN 'B' THEN 'BSE' WHEN 'M' THEN 'MCX' ELSE Exch END AS Exch, ScripCode, ScripCodeNse AS ScripName, Series, Expiry,
       StrikePrice, OptionType, Buysell AS BuySell, TradeQty AS Qty, TrdPrice AS Rate, TradeValue, ISNULL(TradeNo, '') AS TradeNo, ISNULL(OrderNo, '') AS OrderNo,
       Tradetime AS TradeTime, ISNULL(TerminalID, '') AS TerminalID, DealerID, CASE WHEN MasterCode IS NULL THEN 'PRO' ELSE 'CLI' END AS ProCli
FROM dbo.TradeList
GO
IF OBJECT_ID('dbo.DashPosnSum') IS NOT NULL DROP VIEW dbo.DashPosnSum
GO
-- Each client's position per segment and contract (scrip code, expiry, strike, option type): the BOD position
-- (ClientPositionDaily) and the day's buys and sells.
CREATE VIEW dbo.DashPosnSum AS
SELECT ClientCode, Seg, MAX(Exch) AS Exch, MAX(ExchType) AS ExchType, ScripCode, MAX(Symbol) AS Symbol, MAX(Series) AS Series,
       Expiry, StrikePrice, OptionType, SUM(BOD) AS BODQty,
       MAX(BODRate) AS BODRate, SUM(BuyQty) AS BuyQty, SUM(BuyValue) AS BuyValue, SUM(SellQty) AS SellQty, SUM(SellValue) AS SellValue
FROM dbo.PositionLegs
GROUP BY ClientCode, Seg, ScripCode, Expiry, StrikePrice, OptionType
GO
IF OBJECT_ID('dbo.DashPosition') IS NOT NULL DROP VIEW dbo.DashPosition
GO
-- DashPosnSum with the dashboards' segment code, the client's branch and category, the scrip's lot, last rate (the scrip
-- master's, else the day's average trade rate, else the BOD rate), previous close, A/Z category and haircut, the net
-- quantity and the M2M (sales - purchases + net qty x last rate - BOD qty x BOD rate).
CREATE VIEW dbo.DashPosition AS
SELECT P.*, P.SellValue - P.BuyValue + P.NetQty * P.LTP - P.BODQty * P.BODRate AS M2M
FROM (SELECT S.ClientCode, ISNULL(C.BranchID, '') AS BranchID, ISNULL(C.Category, '') AS Category,
             CASE S.Seg WHEN 0 THEN 'NC' WHEN 1 THEN 'BC' WHEN 2 THEN 'NF' WHEN 3 THEN 'NCU' WHEN 4 THEN 'MCX' WHEN 5 THEN 'MCXU' WHEN 6 THEN 'NCDEX' WHEN 8 THEN 'BF' ELSE 'S' + CONVERT(varchar(5), S.Seg) END AS Segment,
             S.ScripCode, S.Symbol AS ScripName, S.Series, S.Expiry, S.StrikePrice, S.OptionType AS CPType,
             ISNULL(NULLIF(M.MktLot, 0), 1) AS MktLot, S.BODQty, S.BODRate, S.BuyQty, S.BuyValue, S.SellQty, S.SellValue,
             S.BODQty + S.BuyQty - S.SellQty AS NetQty,
             ISNULL(NULLIF(M.LastRate, 0), CASE WHEN S.BuyQty + S.SellQty > 0 THEN (S.BuyValue + S.SellValue) / (S.BuyQty + S.SellQty) ELSE S.BODRate END) AS LTP,
             ISNULL(M.PreviousClose, 0) AS PrevClose, ISNULL(D.Category, '') AS AZCat, ISNULL(D.HairCut, 0) AS Haircut
      FROM dbo.DashPosnSum S
      LEFT JOIN dbo.DashClients C ON C.ClientCode = S.ClientCode
      LEFT JOIN dbo.ScripMaster M ON M.Exch = S.Exch AND M.ExchType = S.ExchType AND M.ScripCode = S.ScripCode
      LEFT JOIN dbo.ScripMasterDetails D ON D.Exch = S.Exch AND D.ExchType = S.ExchType AND D.ScripCode = S.ScripCode) P
GO
IF OBJECT_ID('dbo.DashMargin') IS NOT NULL DROP VIEW dbo.DashMargin
GO
-- The clients' margins of each segment (db/001 ClientMargins), per client and underlying, under the dashboards' segment codes.
CREATE VIEW dbo.DashMargin AS
SELECT CASE Seg WHEN 2 THEN 'NF' WHEN 3 THEN 'NCU' WHEN 4 THEN 'MCX' WHEN 5 THEN 'MCXU' WHEN 6 THEN 'NCDEX' ELSE 'BF' END AS Segment, ClientCode, ScripName,
       ISNULL(SpanMgn, 0) AS SpanMgn, ISNULL(ExposureMgn, 0) + ISNULL(AddExpMgn, 0) AS ExposureMgn, ISNULL(initspanmgn, 0) AS InitSpanMgn,
       ISNULL(initexpmgn, 0) + ISNULL(initAddexpmgn, 0) AS InitExpMgn, ISNULL(TendMgn, 0) AS TendMgn, ISNULL(AddMgn, 0) AS AddMgn,
       ISNULL(SpecialMgn, 0) AS SpecialMgn
FROM dbo.ClientMargins
GO
IF OBJECT_ID('dbo.DashHolding') IS NOT NULL DROP VIEW dbo.DashHolding
GO
-- The clients' holdings (HoldingData) per scrip: in their own DP (HoldingType DP), the broker's beneficiary account
-- (BEN), as collateral (COLL) and in the pool (DPF), with the client's branch, the scrip's name, last rate (else previous
-- close), A/Z category and haircut from the cash scrip master (by code or symbol).
CREATE VIEW dbo.DashHolding AS
SELECT H.ClientCode, ISNULL(C.BranchID, '') AS BranchID, H.ScripCode,
       ISNULL((SELECT MAX(M.Name) FROM dbo.ScripMaster M WHERE M.ExchType = 'C' AND (M.ScripCode = H.ScripCode OR M.Name = H.ScripCode)), H.ScripCode) AS ScripName,
       SUM(CASE WHEN H.HoldingType = 'DP' THEN H.Qty ELSE 0 END) AS DPQty, SUM(CASE WHEN H.HoldingType = 'BEN' THEN H.Qty ELSE 0 END) AS BenQty,
       SUM(CASE WHEN H.HoldingType = 'COLL' THEN H.Qty ELSE 0 END) AS CollQty, SUM(CASE WHEN H.HoldingType = 'DPF' THEN H.Qty ELSE 0 END) AS PoolQty,
       SUM(H.Qty) AS TotalQty,
       ISNULL((SELECT MAX(CASE WHEN M.LastRate > 0 THEN M.LastRate ELSE M.PreviousClose END) FROM dbo.ScripMaster M WHERE M.ExchType = 'C' AND (M.ScripCode = H.ScripCode OR M.Name = H.ScripCode)), 0) AS Rate,
       ISNULL((SELECT MAX(D.Category) FROM dbo.ScripMasterDetails D JOIN dbo.ScripMaster M ON M.Exch = D.Exch AND M.ExchType = D.ExchType AND M.ScripCode = D.ScripCode
               WHERE M.ExchType = 'C' AND (M.ScripCode = H.ScripCode OR M.Name = H.ScripCode)), '') AS AZCat,
       ISNULL((SELECT MAX(D.HairCut) FROM dbo.ScripMasterDetails D JOIN dbo.ScripMaster M ON M.Exch = D.Exch AND M.ExchType = D.ExchType AND M.ScripCode = D.ScripCode
               WHERE M.ExchType = 'C' AND (M.ScripCode = H.ScripCode OR M.Name = H.ScripCode)), 0) AS Haircut
FROM dbo.HoldingData H LEFT JOIN dbo.CUSTOMERMASTER C ON C.ClientCode = H.ClientCode
GROUP BY H.ClientCode, C.BranchID, H.ScripCode
GO
IF OBJECT_ID('dbo.DashLedger') IS NOT NULL DROP VIEW dbo.DashLedger
GO
-- Each client's ledger balance (credit positive) per segment (EQUITY, COMMODITY) (db/001 ClientLedger).
CREATE VIEW dbo.DashLedger AS
SELECT ClientCode, Segment, SUM(LedBal) AS LedgerBal FROM dbo.ClientLedger GROUP BY ClientCode, Segment
GO

-- ===== CEO dashboard (mdlReq_DashBoard: msgReqDashBCEO; clsDashBoard.GetDashBoardCEOLoadDataSeg/Scrip/Client) =====

IF OBJECT_ID('dbo.Proc_CDB_TotalTO') IS NOT NULL DROP PROCEDURE dbo.Proc_CDB_TotalTO
GO
-- GetDashBoardCEOLoadDataSeg (report 1): the day's turnover and number of trades of each equity segment.
CREATE PROCEDURE dbo.Proc_CDB_TotalTO
AS
BEGIN
    SET NOCOUNT ON
    SELECT Segment, SUM(TradeValue) AS TurnOver, COUNT(*) AS TotalTrades
    FROM dbo.DashTrades WHERE Segment IN ('NC', 'BC', 'NF', 'NCU')
    GROUP BY Segment ORDER BY Segment
END
GO
IF OBJECT_ID('dbo.Proc_CDB_TotalTO_OtherSeg') IS NOT NULL DROP PROCEDURE dbo.Proc_CDB_TotalTO_OtherSeg
GO
-- GetDashBoardCEOLoadDataSeg (report 33): the same for the commodity segments.
CREATE PROCEDURE dbo.Proc_CDB_TotalTO_OtherSeg
AS
BEGIN
    SET NOCOUNT ON
    SELECT Segment, SUM(TradeValue) AS TurnOver, COUNT(*) AS TotalTrades
    FROM dbo.DashTrades WHERE Segment NOT IN ('NC', 'BC', 'NF', 'NCU')
    GROUP BY Segment ORDER BY Segment
END
GO
IF OBJECT_ID('dbo.Proc_CDB_ActTraders') IS NOT NULL DROP PROCEDURE dbo.Proc_CDB_ActTraders
GO
-- GetDashBoardCEOLoadDataSeg (report 2): the number of clients that traded in each segment (read as TotalTrades).
CREATE PROCEDURE dbo.Proc_CDB_ActTraders
AS
BEGIN
    SET NOCOUNT ON
    SELECT Segment, COUNT(DISTINCT ClientCode) AS TotalTrades
    FROM dbo.DashTrades GROUP BY Segment ORDER BY Segment
END
GO
IF OBJECT_ID('dbo.Proc_CDB_TotSpanExp') IS NOT NULL DROP PROCEDURE dbo.Proc_CDB_TotSpanExp
GO
-- GetDashBoardCEOLoadDataSeg (report 32): the clients' SPAN and exposure margin, now and at the start of the day.
CREATE PROCEDURE dbo.Proc_CDB_TotSpanExp
AS
BEGIN
    SET NOCOUNT ON
    SELECT ISNULL(SUM(SpanMgn), 0) AS SpanMgn, ISNULL(SUM(ExposureMgn), 0) AS ExposureMgn,
           ISNULL(SUM(InitSpanMgn), 0) AS initSpanMgn, ISNULL(SUM(InitExpMgn), 0) AS initExpMgn
    FROM dbo.DashMargin
END
GO
IF OBJECT_ID('dbo.Proc_CDB_TopScrips') IS NOT NULL DROP PROCEDURE dbo.Proc_CDB_TopScrips
GO
-- GetDashBoardCEOLoadDataScrip (reports 3-10): the ten scrips of highest turnover of a segment (TN: all segments)
-- and how many clients traded each.
CREATE PROCEDURE dbo.Proc_CDB_TopScrips
    @Seg char(5)
AS
BEGIN
    SET NOCOUNT ON
    SELECT TOP 10 ScripName, SUM(TradeValue) AS TurnOver, COUNT(DISTINCT ClientCode) AS NoOfClients
    FROM dbo.DashTrades WHERE dbo.DashSegIn(@Seg, Segment) = 1
    GROUP BY ScripName ORDER BY SUM(TradeValue) DESC
END
GO
IF OBJECT_ID('dbo.Proc_CDB_ScripWiseMgn') IS NOT NULL DROP PROCEDURE dbo.Proc_CDB_ScripWiseMgn
GO
-- GetDashBoardCEOLoadDataScrip (report 25): the F&O scrips of the largest open value (|net qty| x last rate), read as
-- TurnOver, with the number of clients holding them.
CREATE PROCEDURE dbo.Proc_CDB_ScripWiseMgn
AS
BEGIN
    SET NOCOUNT ON
    SELECT TOP 10 ScripName, SUM(ABS(NetQty) * LTP) AS TurnOver, COUNT(DISTINCT ClientCode) AS NoOfClients
    FROM dbo.DashPosition WHERE Segment = 'NF' AND NetQty <> 0
    GROUP BY ScripName ORDER BY SUM(ABS(NetQty) * LTP) DESC
END
GO
IF OBJECT_ID('dbo.Proc_CDB_MWPL') IS NOT NULL DROP PROCEDURE dbo.Proc_CDB_MWPL
GO
-- GetDashBoardCEOLoadDataScrip (report 27): the broker's share of the open F&O position of each underlying: the clients'
-- open lots of the symbol as a percentage of all their open F&O lots.
CREATE PROCEDURE dbo.Proc_CDB_MWPL
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Total float
    SELECT @Total = SUM(ABS(NetQty)) FROM dbo.DashPosition WHERE Segment = 'NF'
    SELECT ScripName AS Symbol, SUM(ABS(NetQty)) * 100.0 / @Total AS Position
    FROM dbo.DashPosition WHERE Segment = 'NF' AND NetQty <> 0
    GROUP BY ScripName ORDER BY Position DESC
END
GO
IF OBJECT_ID('dbo.Proc_CDBLongShort') IS NOT NULL DROP PROCEDURE dbo.Proc_CDBLongShort
GO
-- GetDashBoardCEOLoadDataScrip (report 28, by scrip) and GetDashBoardCEOLoadDataClient (report 31, by client): the F&O
-- position in lots of each scrip (@ScripClient 'ScripCodeNSE') or client ('ClientCode'). The caller reads the column
-- named by @OpType: FL/FS fresh long/short (no BOD position), OCL/OCS lots of a BOD long/short position closed today,
-- OPL/OPS BOD long/short still open, NL/NS net long/short. @OpType other than these lists every row.
CREATE PROCEDURE dbo.Proc_CDBLongShort
    @OpType varchar(10),
    @ScripClient varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT CASE WHEN @ScripClient = 'ClientCode' THEN ClientCode ELSE ScripName END AS GrpKey,
           CASE WHEN BODQty = 0 AND NetQty > 0 THEN NetQty / MktLot ELSE 0 END AS FL,
           CASE WHEN BODQty = 0 AND NetQty < 0 THEN -NetQty / MktLot ELSE 0 END AS FS,
           CASE WHEN BODQty > 0 AND SellQty > 0 THEN SellQty / MktLot ELSE 0 END AS OCL,
           CASE WHEN BODQty < 0 AND BuyQty > 0 THEN BuyQty / MktLot ELSE 0 END AS OCS,
           CASE WHEN BODQty > 0 AND NetQty > 0 THEN NetQty / MktLot ELSE 0 END AS OPL,
           CASE WHEN BODQty < 0 AND NetQty < 0 THEN -NetQty / MktLot ELSE 0 END AS OPS,
           CASE WHEN NetQty > 0 THEN NetQty / MktLot ELSE 0 END AS NL,
           CASE WHEN NetQty < 0 THEN -NetQty / MktLot ELSE 0 END AS NS
    INTO #Lots
    FROM dbo.DashPosition WHERE Segment = 'NF'
    SELECT GrpKey AS ScripCodeNse, GrpKey AS Clientcode, SUM(FL) AS FL, SUM(FS) AS FS, SUM(OCL) AS OCL, SUM(OCS) AS OCS,
           SUM(OPL) AS OPL, SUM(OPS) AS OPS, SUM(NL) AS NL, SUM(NS) AS NS
    FROM #Lots GROUP BY GrpKey
    HAVING @OpType NOT IN ('FL', 'FS', 'OCL', 'OCS', 'OPL', 'OPS', 'NL', 'NS')
        OR (@OpType = 'FL' AND SUM(FL) > 0) OR (@OpType = 'FS' AND SUM(FS) > 0) OR (@OpType = 'OCL' AND SUM(OCL) > 0)
        OR (@OpType = 'OCS' AND SUM(OCS) > 0) OR (@OpType = 'OPL' AND SUM(OPL) > 0) OR (@OpType = 'OPS' AND SUM(OPS) > 0)
        OR (@OpType = 'NL' AND SUM(NL) > 0) OR (@OpType = 'NS' AND SUM(NS) > 0)
    ORDER BY GrpKey
    DROP TABLE #Lots
END
GO
IF OBJECT_ID('dbo.Proc_CDBProfitLoss') IS NOT NULL DROP PROCEDURE dbo.Proc_CDBProfitLoss
GO
-- GetDashBoardCEOLoadDataClient (report 12): the ten clients of highest profit (@IsLoss 0) or loss (1) in a segment
-- (OA: all segments).
CREATE PROCEDURE dbo.Proc_CDBProfitLoss
    @Segment varchar(10),
    @IsLoss int
AS
BEGIN
    SET NOCOUNT ON
    SELECT TOP 10 ClientCode, SUM(M2M) AS M2M
    FROM dbo.DashPosition WHERE dbo.DashSegIn(@Segment, Segment) = 1
    GROUP BY ClientCode
    HAVING (@IsLoss = 0 AND SUM(M2M) > 0) OR (@IsLoss = 1 AND SUM(M2M) < 0)
    ORDER BY CASE WHEN @IsLoss = 1 THEN SUM(M2M) ELSE -SUM(M2M) END
END
GO
IF OBJECT_ID('dbo.Proc_CDBProfitLossBrWise') IS NOT NULL DROP PROCEDURE dbo.Proc_CDBProfitLossBrWise
GO
-- GetDashBoardCEOLoadDataClient (report 26): the M2M and turnover of each branch, most profit (@IsLoss 0) or most loss
-- (1) first.
CREATE PROCEDURE dbo.Proc_CDBProfitLossBrWise
    @Segment varchar(10),
    @IsLoss int
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.BranchID AS BranchId, ISNULL(B.BranchName, P.BranchID) AS BranchName, SUM(P.M2M) AS M2M,
           SUM(P.BuyValue + P.SellValue) AS TurnOver
    FROM dbo.DashPosition P LEFT JOIN dbo.BranchMaster B ON B.BranchID = P.BranchID
    WHERE dbo.DashSegIn(@Segment, P.Segment) = 1
    GROUP BY P.BranchID, B.BranchName
    ORDER BY CASE WHEN @IsLoss = 1 THEN SUM(P.M2M) ELSE -SUM(P.M2M) END
END
GO
IF OBJECT_ID('dbo.Proc_CDB_ClientWiseMgn') IS NOT NULL DROP PROCEDURE dbo.Proc_CDB_ClientWiseMgn
GO
-- GetDashBoardCEOLoadDataClient (reports 21-24): the ten clients of highest margin (SPAN + exposure) in a segment
-- (empty: all), with their M2M.
CREATE PROCEDURE dbo.Proc_CDB_ClientWiseMgn
    @Seg varchar(10)
AS
BEGIN
    SET NOCOUNT ON
    SELECT TOP 10 M.ClientCode AS Clientcode, SUM(M.SpanMgn + M.ExposureMgn) AS TotalMgn,
           ISNULL((SELECT SUM(P.M2M) FROM dbo.DashPosition P WHERE P.ClientCode = M.ClientCode), 0) AS M2M
    FROM dbo.DashMargin M WHERE dbo.DashSegIn(@Seg, M.Segment) = 1
    GROUP BY M.ClientCode ORDER BY SUM(M.SpanMgn + M.ExposureMgn) DESC
END
GO
IF OBJECT_ID('dbo.Proc_CDB_LongShortRatio') IS NOT NULL DROP PROCEDURE dbo.Proc_CDB_LongShortRatio
GO
-- clsDashBoard.GetLongShortRatio (mdlReq_DashBoard Send2Clients_LSRatio): the share (%) of the open F&O quantity that is
-- long and short, and the clients' F&O M2M.
CREATE PROCEDURE dbo.Proc_CDB_LongShortRatio
AS
BEGIN
    SET NOCOUNT ON
    SELECT ISNULL(SUM(CASE WHEN NetQty > 0 THEN NetQty ELSE 0 END) * 100.0 / NULLIF(SUM(ABS(NetQty)), 0), 0) AS Long,
           ISNULL(SUM(CASE WHEN NetQty < 0 THEN -NetQty ELSE 0 END) * 100.0 / NULLIF(SUM(ABS(NetQty)), 0), 0) AS Short,
           ISNULL(SUM(M2M), 0) AS FNOM2M
    FROM dbo.DashPosition WHERE Segment = 'NF'
END
GO
IF OBJECT_ID('dbo.Proc_CDB_LongShortRatioNew') IS NOT NULL DROP PROCEDURE dbo.Proc_CDB_LongShortRatioNew
GO
-- clsDashBoard.GetLongShortRatioNew (mdlReq_DashBoardNew Send2Clients_LSRatio): the share (%) of the open lots of a
-- segment (empty: all) that are long and short.
CREATE PROCEDURE dbo.Proc_CDB_LongShortRatioNew
    @Segment varchar(10)
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Long float
    DECLARE @Short float
    SELECT @Long = ISNULL(SUM(CASE WHEN NetQty > 0 THEN NetQty ELSE 0 END), 0),
           @Short = ISNULL(SUM(CASE WHEN NetQty < 0 THEN -NetQty ELSE 0 END), 0)
    FROM dbo.DashPosition WHERE dbo.DashSegIn(@Segment, Segment) = 1
    IF @Long + @Short = 0
        SELECT CAST(0 AS float) AS Long, CAST(0 AS float) AS Short
    ELSE
        SELECT @Long * 100 / (@Long + @Short) AS Long, @Short * 100 / (@Long + @Short) AS Short
END
GO
IF OBJECT_ID('dbo.Proc_ClientPositionBodCF') IS NOT NULL DROP PROCEDURE dbo.Proc_ClientPositionBodCF
GO
-- clsBusLogic.getClientPositionCF with IsBOD (mdlReq_DashBoard/DashBoardNew ProcessDBClientRequest, mdlReq_xHawkEye.CRTReports
-- ProcessCRTRequest), and through Proc_CSSRM_RTCurrency/RTCommodity: a client's positions of a segment (a code that is no
-- segment's: all) with the BOD quantity, the day's buys and sells, the last rate, M2M, the client's margins and ledger,
-- as ConvertDtSttoStru and ConvertDtSttoStruRTCurr read them.
CREATE PROCEDURE dbo.Proc_ClientPositionBodCF
    @ClientCode varchar(20),
    @Segment varchar(10),
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.BranchID, P.ClientCode, P.Category, P.Segment AS Exchange, P.ScripCode, P.ScripCode AS ScripCodeNSE, P.AZCat,
           P.ScripName AS SymbolSeries, P.Series, P.CPType AS Inst, P.StrikePrice, P.MktLot,
           P.BODQty AS BOD, P.BODRate AS Rate, P.BuyQty, P.BuyValue,
           CASE WHEN P.BuyQty = 0 THEN 0 ELSE P.BuyValue / P.BuyQty END AS BuyAvgRate, P.SellQty, P.SellValue,
           CASE WHEN P.SellQty = 0 THEN 0 ELSE P.SellValue / P.SellQty END AS SellAvgRate, P.LTP AS LastRate, P.M2M,
           P.Haircut, ABS(P.NetQty) * P.LTP AS LiqValue, ABS(P.NetQty) * P.LTP * (100 - P.Haircut) / 100 AS AHCValue,
           P.BuyValue - P.SellValue AS Bkd, P.M2M AS BkdM2M,
           ISNULL((SELECT SUM(M.SpanMgn) FROM dbo.DashMargin M WHERE M.ClientCode = P.ClientCode AND M.Segment = P.Segment), 0) AS SpanMgn,
           ISNULL((SELECT SUM(M.ExposureMgn) FROM dbo.DashMargin M WHERE M.ClientCode = P.ClientCode AND M.Segment = P.Segment), 0) AS ExposureMgn,
           ISNULL((SELECT SUM(L.LedgerBal) FROM dbo.DashLedger L WHERE L.ClientCode = P.ClientCode), 0) AS Ledger
    FROM dbo.DashPosition P
    WHERE P.ClientCode = @ClientCode AND dbo.DashSegIn(@Segment, P.Segment) = 1
      AND (@LoginID = '' OR P.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID))
    ORDER BY P.Segment, P.ScripName
END
GO
IF OBJECT_ID('dbo.Proc_ClientPositionIntCF') IS NOT NULL DROP PROCEDURE dbo.Proc_ClientPositionIntCF
GO
-- getClientPositionCF / getClientPositionCFMCXSX without IsBOD: the positions of the client traded today.
CREATE PROCEDURE dbo.Proc_ClientPositionIntCF
    @ClientCode varchar(20),
    @Segment varchar(10),
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.BranchID, P.ClientCode, P.ScripCode, P.ScripCode AS ScripCodeNSE, P.AZCat, P.ScripName AS SymbolSeries, P.Series,
           P.BODQty AS BOD, P.BODRate AS Rate, P.BuyQty, CASE WHEN P.BuyQty = 0 THEN 0 ELSE P.BuyValue / P.BuyQty END AS BuyAvgRate,
           P.SellQty, CASE WHEN P.SellQty = 0 THEN 0 ELSE P.SellValue / P.SellQty END AS SellAvgRate, P.LTP AS LastRate, P.Haircut
    FROM dbo.DashPosition P
    WHERE P.ClientCode = @ClientCode AND dbo.DashSegIn(@Segment, P.Segment) = 1
      AND (P.BuyQty <> 0 OR P.SellQty <> 0)
      AND (@LoginID = '' OR P.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID))
    ORDER BY P.Segment, P.ScripName
END
GO
IF OBJECT_ID('dbo.Proc_CSSRM_RTCurrency') IS NOT NULL DROP PROCEDURE dbo.Proc_CSSRM_RTCurrency
GO
-- clsBusLogic.getRTCurr (INTRA_DASHBOARD_REALTIME_COMM_REQ): the client's currency positions of @Segment (U both exchanges,
-- MCXU MCX-SX), else NSE's.
CREATE PROCEDURE dbo.Proc_CSSRM_RTCurrency
    @ClientCode varchar(20),
    @Segment varchar(10),
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SET @Segment = CASE WHEN @Segment IN ('U', 'CU', 'MCXU') THEN @Segment ELSE 'NCU' END
    EXEC dbo.Proc_ClientPositionBodCF @ClientCode, @Segment, @LoginID
END
GO
IF OBJECT_ID('dbo.Proc_CSSRM_RTCommodity') IS NOT NULL DROP PROCEDURE dbo.Proc_CSSRM_RTCommodity
GO
-- clsBusLogic.getRTComm (INTRA_DASHBOARD_REALTIME_REQ): the client's commodity positions of @Segment (M, C, CF MCX and
-- NCDEX; NCDEX), else MCX's.
CREATE PROCEDURE dbo.Proc_CSSRM_RTCommodity
    @ClientCode varchar(20),
    @Segment varchar(10),
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SET @Segment = CASE WHEN @Segment IN ('M', 'C', 'CF', 'NCDEX') THEN @Segment ELSE 'MCX' END
    EXEC dbo.Proc_ClientPositionBodCF @ClientCode, @Segment, @LoginID
END
GO
IF OBJECT_ID('dbo.Proc_DB_ClientPositionBod') IS NOT NULL DROP PROCEDURE dbo.Proc_DB_ClientPositionBod
GO
-- clsDashBoard.getClientData (CLIENTDATA_REQ, CLIENTDBBOD_REQ): a client's holdings, with their value before and after
-- haircut and the day's net cash quantity of the scrip. @ReportType HL holdings in the DP, CO collateral, BN the broker's
-- beneficiary account, PL pool; empty lists every holding.
CREATE PROCEDURE dbo.Proc_DB_ClientPositionBod
    @ClientCode varchar(20),
    @LoginID varchar(20),
    @ReportType varchar(5)
AS
BEGIN
    SET NOCOUNT ON
    SELECT H.ScripCode, H.ScripName AS SymbolSeries, H.DPQty AS DP, H.BenQty AS BEN, H.CollQty AS COLL, H.Rate, H.AZCat,
           H.Haircut, H.TotalQty * H.Rate AS TotalValue, H.TotalQty * H.Rate * (100 - H.Haircut) / 100 AS TotalValueAHC,
           ISNULL((SELECT SUM(P.NetQty) FROM dbo.DashPosition P WHERE P.ClientCode = H.ClientCode AND P.Segment IN ('NC', 'BC') AND P.ScripName = H.ScripName), 0) AS IntraQty,
           H.PoolQty AS NBFCQty, H.TotalQty AS NetQty
    FROM dbo.DashHolding H
    WHERE H.ClientCode = @ClientCode AND (@LoginID = '' OR H.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID))
      AND (@ReportType = '' OR (@ReportType = 'HL' AND H.DPQty <> 0) OR (@ReportType = 'CO' AND H.CollQty <> 0)
           OR (@ReportType = 'BN' AND H.BenQty <> 0) OR (@ReportType = 'PL' AND H.PoolQty <> 0))
    ORDER BY H.ScripName
END
GO
IF OBJECT_ID('dbo.Proc_GetRiskyClientsDB') IS NOT NULL DROP PROCEDURE dbo.Proc_GetRiskyClientsDB
GO
-- clsDashBoard.FetIntraSummaryReport (INTRA_DASHBOARD_LOAD_DATA_GRID, CLIENT_SUMMARY_REQ): one client's risk summary:
-- ledger, F&O exposure and M2M, cash short sales, margin, holdings by category (A, Z, other) before and after haircut,
-- what is left (Released) or short (LiquidatedValue), margin used (%), and the client's lineage (branch\client).
CREATE PROCEDURE dbo.Proc_GetRiskyClientsDB
    @ClientCode varchar(20),
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Ledger float, @FNOPosn float, @FNOM2M float, @Short float, @Gross float, @ACat float, @ACatAHC float, @ZCat float, @VCat float, @Net float
    SELECT @Ledger = ISNULL(SUM(LedgerBal), 0) FROM dbo.DashLedger WHERE ClientCode = @ClientCode
    SELECT @FNOPosn = ISNULL(SUM(ABS(NetQty) * LTP), 0), @FNOM2M = ISNULL(SUM(M2M), 0) FROM dbo.DashPosition WHERE ClientCode = @ClientCode AND Segment = 'NF'
    SELECT @Short = ISNULL(SUM(-NetQty * LTP), 0) FROM dbo.DashPosition WHERE ClientCode = @ClientCode AND Segment IN ('NC', 'BC') AND NetQty < 0
    SELECT @Gross = ISNULL(SUM(SpanMgn + ExposureMgn), 0) FROM dbo.DashMargin WHERE ClientCode = @ClientCode
    SELECT @ACat = ISNULL(SUM(CASE WHEN AZCat = 'A' THEN TotalQty * Rate ELSE 0 END), 0),
           @ACatAHC = ISNULL(SUM(CASE WHEN AZCat = 'A' THEN TotalQty * Rate * (100 - Haircut) / 100 ELSE 0 END), 0),
           @ZCat = ISNULL(SUM(CASE WHEN AZCat = 'Z' THEN TotalQty * Rate ELSE 0 END), 0),
           @VCat = ISNULL(SUM(CASE WHEN AZCat NOT IN ('A', 'Z') THEN TotalQty * Rate ELSE 0 END), 0)
    FROM dbo.DashHolding WHERE ClientCode = @ClientCode
    SET @Net = @Ledger + @ACatAHC + @FNOM2M - @Gross - @Short
    SELECT @Ledger AS LedgerBal, @FNOPosn AS FNOPosition, @FNOM2M AS FNOMTM, @Short AS ShortSell, @Gross AS GrossMargin,
           @ACat AS ACat, @ACatAHC AS ACatAHC, @Net AS NetMargin, @ZCat AS ZCat, @VCat AS VCat,
           CASE WHEN @Net > 0 THEN @Net ELSE 0 END AS Released, CASE WHEN @Net < 0 THEN -@Net ELSE 0 END AS LiquidatedValue,
           CASE WHEN @Ledger + @ACatAHC <= 0 THEN 0 ELSE @Gross * 100 / (@Ledger + @ACatAHC) END AS PerC,
           CASE WHEN @Net < 0 THEN 'RISKY' ELSE 'SAFE' END AS RiskType, C.BranchID + '\' + C.ClientCode AS Lineage
    FROM dbo.DashClients C WHERE C.ClientCode = @ClientCode AND (@LoginID = '' OR C.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID))
END
GO
IF OBJECT_ID('dbo.Proc_RM_ClientDet') IS NOT NULL DROP PROCEDURE dbo.Proc_RM_ClientDet
GO
-- clsDashBoard.FetchClientDetails (CLIENT_DETAILS_REQ_FOR_DB): a client's master details, with the names of its RM
-- and MA.
CREATE PROCEDURE dbo.Proc_RM_ClientDet
    @ClientCode varchar(20),
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT C.BranchID AS BranchId, C.ClientCode, C.ClientName, C.Category, C.ProductName, C.DPId, C.POA, C.LAS, C.PanNo,
           C.EmailId, ISNULL(R.EntityName, '') AS RMName, C.RMCode, C.MACode, ISNULL(M.EntityName, '') AS MAName
    FROM dbo.DashClients C
    LEFT JOIN dbo.DashTargets R ON R.EntityType = 'RM' AND R.EntityID = C.RMCode
    LEFT JOIN dbo.DashTargets M ON M.EntityType = 'SPERSON' AND M.EntityID = C.MACode
    WHERE C.ClientCode = @ClientCode AND (@LoginID = '' OR C.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID))
END
GO
IF OBJECT_ID('dbo.Proc_RM_StockDet') IS NOT NULL DROP PROCEDURE dbo.Proc_RM_StockDet
GO
-- clsDashBoard.FetchStockDetails (INTRA_DASHBOARD_LOAD_DATA_GRID): a client's stock with the broker: unpaid shares held
-- in the beneficiary account (CultShr), pool (Gratis), the day's cash sales beyond the holding (PayOutShort), the DP
-- holding (DPCalleren) and collateral (DPGlobe), with the category and last rate.
CREATE PROCEDURE dbo.Proc_RM_StockDet
    @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT H.ScripName, H.ScripCode AS SCode, H.BenQty AS CultShr, H.PoolQty AS Gratis, CAST(0 AS bigint) AS CorpAct,
           ISNULL((SELECT SUM(-P.NetQty - H.TotalQty) FROM dbo.DashPosition P WHERE P.ClientCode = H.ClientCode AND P.Segment IN ('NC', 'BC')
                   AND P.ScripName = H.ScripName AND -P.NetQty > H.TotalQty), 0) AS PayOutShort,
           H.DPQty AS DPCalleren, H.CollQty AS DPGlobe, H.AZCat AS AorZCat, H.Rate AS LastRate
    FROM dbo.DashHolding H WHERE H.ClientCode = @ClientCode
    ORDER BY H.ScripName
END
GO

-- ===== Intraday / CEO dashboard, new (mdlReq_DashBoardNew; mdlReqRMDashBoard) =====

IF OBJECT_ID('dbo.Proc_CDB_TotalTONew') IS NOT NULL DROP PROCEDURE dbo.Proc_CDB_TotalTONew
GO
-- clsDashBoard.GetDashBoardCEOLoadDataSegNew (Turnover) and GetDashBoardCEORefreshNew (REFRESH_CEO_BOARD): per segment
-- the turnover, trades, trading clients, long and short share (%) of the open quantity, M2M in crores, pay-in (-) or
-- pay-out (+) in crores (sales less purchases), the clients' share (%) of the trades (the rest being PRO), and the
-- turnover, M2M and pay-in/out in words (crores).
CREATE PROCEDURE dbo.Proc_CDB_TotalTONew
AS
BEGIN
    SET NOCOUNT ON
    SELECT T.Segment, SUM(T.TradeValue) AS TurnOver, COUNT(*) AS TotalTrades, COUNT(DISTINCT T.ClientCode) AS ActiveClients,
           ISNULL((SELECT SUM(CASE WHEN P.NetQty > 0 THEN P.NetQty ELSE 0 END) * 100.0 / SUM(ABS(P.NetQty)) FROM dbo.DashPosition P WHERE P.Segment = T.Segment AND P.NetQty <> 0), 0) AS Long,
           ISNULL((SELECT SUM(CASE WHEN P.NetQty < 0 THEN -P.NetQty ELSE 0 END) * 100.0 / SUM(ABS(P.NetQty)) FROM dbo.DashPosition P WHERE P.Segment = T.Segment AND P.NetQty <> 0), 0) AS Short,
           ISNULL((SELECT SUM(P.M2M) FROM dbo.DashPosition P WHERE P.Segment = T.Segment), 0) / 10000000.0 AS M2MCrore,
           SUM(CASE WHEN T.BuySell = 2 THEN T.TradeValue ELSE -T.TradeValue END) / 10000000.0 AS PayInOut,
           SUM(CASE WHEN T.ProCli = 'PRO' THEN 0 ELSE 1 END) * 100 / COUNT(*) AS Client,
           CONVERT(varchar(30), ROUND(SUM(T.TradeValue) / 10000000.0, 2)) + ' Cr' AS TurnOverWords,
           CONVERT(varchar(30), ROUND(ISNULL((SELECT SUM(P.M2M) FROM dbo.DashPosition P WHERE P.Segment = T.Segment), 0) / 10000000.0, 2)) + ' Cr' AS M2MWords,
           CONVERT(varchar(30), ROUND(SUM(CASE WHEN T.BuySell = 2 THEN T.TradeValue ELSE -T.TradeValue END) / 10000000.0, 2)) + ' Cr' AS PayInOutWords
    FROM dbo.DashTrades T GROUP BY T.Segment ORDER BY T.Segment
END
GO
IF OBJECT_ID('dbo.Proc_RMDB_TotalTONew') IS NOT NULL DROP PROCEDURE dbo.Proc_RMDB_TotalTONew
GO
-- clsDashBoard.GetRMDashBoardCEORefreshNew (MsgCd_RMDashBoard): Proc_CDB_TotalTONew's columns with the clients of the
-- segment's trades (TradedClients), all clients of the master (ActiveClients) and the turnover split into the part
-- squared off the same day (Intraday) and the rest (Delivery).
CREATE PROCEDURE dbo.Proc_RMDB_TotalTONew
AS
BEGIN
    SET NOCOUNT ON
    CREATE TABLE #TO (Segment varchar(10), TurnOver float, TotalTrades int, ActiveClients int, Long float, Short float,
        M2MCrore float, PayInOut float, Client int, TurnOverWords varchar(40), M2MWords varchar(40), PayInOutWords varchar(40))
    INSERT INTO #TO EXEC dbo.Proc_CDB_TotalTONew
    SELECT T.Segment, T.TurnOver, T.TotalTrades, T.ActiveClients AS TradedClients, (SELECT COUNT(*) FROM dbo.DashClients) AS ActiveClients,
           T.Long, T.Short, T.M2MCrore, T.PayInOut, T.Client,
           ISNULL((SELECT SUM(CASE WHEN P.BuyValue < P.SellValue THEN P.BuyValue ELSE P.SellValue END) * 2 FROM dbo.DashPosition P WHERE P.Segment = T.Segment), 0) AS Intraday,
           T.TurnOver - ISNULL((SELECT SUM(CASE WHEN P.BuyValue < P.SellValue THEN P.BuyValue ELSE P.SellValue END) * 2 FROM dbo.DashPosition P WHERE P.Segment = T.Segment), 0) AS Delivery
    FROM #TO T ORDER BY T.Segment
    DROP TABLE #TO
END
GO
IF OBJECT_ID('dbo.Proc_CDB_TotSpanExpNew') IS NOT NULL DROP PROCEDURE dbo.Proc_CDB_TotSpanExpNew
GO
-- clsDashBoard.GetDashBoardCEOLoadDataSegNew (TotalMgn): the margins of a segment (TD: all), now and at the start of the
-- day, the SPAN share (%) of the total margin (BASEPERC) and the total in words (lakhs).
CREATE PROCEDURE dbo.Proc_CDB_TotSpanExpNew
    @Segment char(5)
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Span float, @Exp float
    SELECT @Span = ISNULL(SUM(SpanMgn), 0), @Exp = ISNULL(SUM(ExposureMgn), 0)
    FROM dbo.DashMargin WHERE dbo.DashSegIn(@Segment, Segment) = 1
    SELECT @Span AS SpanMgn, @Exp AS ExposureMgn, ISNULL(SUM(InitSpanMgn), 0) AS initSpanMgn, ISNULL(SUM(InitExpMgn), 0) AS initExpMgn,
           CASE WHEN @Span + @Exp = 0 THEN 0 ELSE @Span * 100 / (@Span + @Exp) END AS BASEPERC,
           CONVERT(varchar(30), ROUND((@Span + @Exp) / 100000.0, 2)) + ' Lakhs' AS AmtInWords
    FROM dbo.DashMargin WHERE dbo.DashSegIn(@Segment, Segment) = 1
END
GO
IF OBJECT_ID('dbo.Proc_CDB_TopScripsNew') IS NOT NULL DROP PROCEDURE dbo.Proc_CDB_TopScripsNew
GO
-- clsDashBoard.GetDashBoardCEOLoadDataScripNew (TopScrip): Proc_CDB_TopScrips with the turnover in words (lakhs);
-- @Seg empty or TN: all segments.
CREATE PROCEDURE dbo.Proc_CDB_TopScripsNew
    @Seg varchar(10)
AS
BEGIN
    SET NOCOUNT ON
    SELECT TOP 10 ScripName, SUM(TradeValue) AS TurnOver, COUNT(DISTINCT ClientCode) AS NoOfClients,
           CONVERT(varchar(30), ROUND(SUM(TradeValue) / 100000.0, 2)) + ' Lakhs' AS AmtInWords
    FROM dbo.DashTrades WHERE dbo.DashSegIn(@Seg, Segment) = 1
    GROUP BY ScripName ORDER BY SUM(TradeValue) DESC
END
GO
IF OBJECT_ID('dbo.Proc_RM_TopScripsNew') IS NOT NULL DROP PROCEDURE dbo.Proc_RM_TopScripsNew
GO
-- clsDashBoard.GetRMDashBoardLoadDataScripNew (MsgCd_RMCLSummData gauge): the top scrips of the RM's segment.
CREATE PROCEDURE dbo.Proc_RM_TopScripsNew
    @Seg varchar(10)
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_CDB_TopScripsNew @Seg
END
GO
IF OBJECT_ID('dbo.Proc_CDB_ScripWiseMgnNew') IS NOT NULL DROP PROCEDURE dbo.Proc_CDB_ScripWiseMgnNew
GO
-- clsDashBoard.GetDashBoardCEOLoadDataScripNew (TopMgnScripWise): the scrips of the clients of highest margin in a
-- segment (empty: all): their margin (the clients' margin shared over their open value) and holders.
CREATE PROCEDURE dbo.Proc_CDB_ScripWiseMgnNew
    @Seg varchar(10)
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.ClientCode, P.ScripName, ABS(P.NetQty) * P.LTP AS OpenValue,
           ISNULL((SELECT SUM(M.SpanMgn + M.ExposureMgn) FROM dbo.DashMargin M WHERE M.ClientCode = P.ClientCode AND M.Segment = P.Segment), 0) AS ClientMgn,
           (SELECT SUM(ABS(Q.NetQty) * Q.LTP) FROM dbo.DashPosition Q WHERE Q.ClientCode = P.ClientCode AND Q.Segment = P.Segment) AS ClientValue
    INTO #Mgn
    FROM dbo.DashPosition P WHERE P.NetQty <> 0 AND dbo.DashSegIn(@Seg, P.Segment) = 1
    SELECT TOP 10 ScripName, SUM(CASE WHEN ClientValue = 0 THEN 0 ELSE ClientMgn * OpenValue / ClientValue END) AS TotalMgn,
           COUNT(DISTINCT ClientCode) AS NoOfClients
    FROM #Mgn GROUP BY ScripName ORDER BY TotalMgn DESC
    DROP TABLE #Mgn
END
GO
IF OBJECT_ID('dbo.Proc_CDB_MWPLNew') IS NOT NULL DROP PROCEDURE dbo.Proc_CDB_MWPLNew
GO
-- clsDashBoard.GetDashBoardCEOLoadDataScripNew (MktPosition): as Proc_CDB_MWPL.
CREATE PROCEDURE dbo.Proc_CDB_MWPLNew
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_CDB_MWPL
END
GO
IF OBJECT_ID('dbo.Proc_CDB_ClientWiseMgnNew') IS NOT NULL DROP PROCEDURE dbo.Proc_CDB_ClientWiseMgnNew
GO
-- clsDashBoard.GetDashBoardCEOLoadDataClientNew1 (TopMgn): as Proc_CDB_ClientWiseMgn; @Seg TD: all segments.
CREATE PROCEDURE dbo.Proc_CDB_ClientWiseMgnNew
    @Seg varchar(10)
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_CDB_ClientWiseMgn @Seg
END
GO
IF OBJECT_ID('dbo.Proc_RMCDB_ClientWiseMgnNew') IS NOT NULL DROP PROCEDURE dbo.Proc_RMCDB_ClientWiseMgnNew
GO
-- clsDashBoard.GetRMDashBoardLoadDataClientNew1 (RM dashboard TopMgn): the ten clients of highest margin in a segment
-- (TD: all) with their M2M and ledger; the client code is read as ScripName.
CREATE PROCEDURE dbo.Proc_RMCDB_ClientWiseMgnNew
    @Seg varchar(10)
AS
BEGIN
    SET NOCOUNT ON
    SELECT TOP 10 M.ClientCode AS ScripName, SUM(M.SpanMgn + M.ExposureMgn) AS TotalMgn,
           ISNULL((SELECT SUM(P.M2M) FROM dbo.DashPosition P WHERE P.ClientCode = M.ClientCode), 0) AS M2M,
           ISNULL((SELECT SUM(L.LedgerBal) FROM dbo.DashLedger L WHERE L.ClientCode = M.ClientCode), 0) AS Ledger
    FROM dbo.DashMargin M WHERE dbo.DashSegIn(@Seg, M.Segment) = 1
    GROUP BY M.ClientCode ORDER BY SUM(M.SpanMgn + M.ExposureMgn) DESC
END
GO
IF OBJECT_ID('dbo.Proc_CDBProfitLossNew') IS NOT NULL DROP PROCEDURE dbo.Proc_CDBProfitLossNew
GO
-- clsDashBoard.GetDashBoardCEOLoadDataClientNew2 (TopM2M): the ten clients of highest profit beside the ten of highest
-- loss in a segment (empty or OA: all), rank by rank (ClientCode1, Profit, ClientCode2, Loss).
CREATE PROCEDURE dbo.Proc_CDBProfitLossNew
    @Segment varchar(10)
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_DashProfitLossPairs @Segment, 0
END
GO
IF OBJECT_ID('dbo.Proc_CDBProfitLossBrWiseNew') IS NOT NULL DROP PROCEDURE dbo.Proc_CDBProfitLossBrWiseNew
GO
-- clsDashBoard.GetDashBoardCEOLoadDataClientNew3 (M2MBrWise): the ten branches of highest profit beside the ten of
-- highest loss in a segment (empty or OA: all), with their turnover (BranchId1, Profit, TurnOver1, BranchId2, ...).
CREATE PROCEDURE dbo.Proc_CDBProfitLossBrWiseNew
    @Segment varchar(10)
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_DashProfitLossPairs @Segment, 1
END
GO
IF OBJECT_ID('dbo.Proc_DashProfitLossPairs') IS NOT NULL DROP PROCEDURE dbo.Proc_DashProfitLossPairs
GO
-- Shared by Proc_CDBProfitLossNew (@ByBranch 0: clients) and Proc_CDBProfitLossBrWiseNew (1: branches): the ten of
-- highest profit beside the ten of highest loss, rank by rank, under the names both callers read.
CREATE PROCEDURE dbo.Proc_DashProfitLossPairs
    @Segment varchar(10),
    @ByBranch int
AS
BEGIN
    SET NOCOUNT ON
    SELECT CASE WHEN @ByBranch = 1 THEN BranchID ELSE ClientCode END AS Code, SUM(M2M) AS M2M, SUM(BuyValue + SellValue) AS TurnOver
    INTO #M2M FROM dbo.DashPosition WHERE dbo.DashSegIn(@Segment, Segment) = 1
    GROUP BY CASE WHEN @ByBranch = 1 THEN BranchID ELSE ClientCode END
    SELECT TOP 10 ROW_NUMBER() OVER (ORDER BY M2M DESC) AS Rn, Code, M2M, TurnOver INTO #Pft FROM #M2M WHERE M2M > 0 ORDER BY M2M DESC
    SELECT TOP 10 ROW_NUMBER() OVER (ORDER BY M2M) AS Rn, Code, M2M, TurnOver INTO #Los FROM #M2M WHERE M2M < 0 ORDER BY M2M
    SELECT Rn INTO #Rank FROM #Pft UNION SELECT Rn FROM #Los
    SELECT ISNULL(P.Code, '') AS ClientCode1, ISNULL(P.Code, '') AS BranchId1, ISNULL(P.M2M, 0) AS Profit, ISNULL(P.TurnOver, 0) AS TurnOver1,
           ISNULL(L.Code, '') AS ClientCode2, ISNULL(L.Code, '') AS BranchId2, ISNULL(L.M2M, 0) AS Loss, ISNULL(L.TurnOver, 0) AS TurnOver2
    FROM #Rank R LEFT JOIN #Pft P ON P.Rn = R.Rn LEFT JOIN #Los L ON L.Rn = R.Rn ORDER BY R.Rn
    DROP TABLE #M2M
    DROP TABLE #Pft
    DROP TABLE #Los
    DROP TABLE #Rank
END
GO
IF OBJECT_ID('dbo.Proc_CDB_ProClientRatio') IS NOT NULL DROP PROCEDURE dbo.Proc_CDB_ProClientRatio
GO
-- clsDashBoard.GetProClientRatio (INTRA_PROP_CLIENT_REQ): the share (%) of a segment's turnover (empty: all) traded for
-- the broker's own account (PROP) and for clients.
CREATE PROCEDURE dbo.Proc_CDB_ProClientRatio
    @Segment varchar(10)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ISNULL(SUM(CASE WHEN ProCli = 'PRO' THEN TradeValue ELSE 0 END) * 100 / SUM(TradeValue), 0) AS PROP,
           ISNULL(SUM(CASE WHEN ProCli = 'PRO' THEN 0 ELSE TradeValue END) * 100 / SUM(TradeValue), 0) AS Client
    FROM dbo.DashTrades WHERE dbo.DashSegIn(@Segment, Segment) = 1
END
GO
IF OBJECT_ID('dbo.Proc_CSSRM_CurrencyTradesDetails') IS NOT NULL DROP PROCEDURE dbo.Proc_CSSRM_CurrencyTradesDetails
GO
-- clsDashBoard.GetCommTrades (COMM_TradeBook_TRADES_REQ): a client's trades of the day in a segment (a code that is no
-- segment's: all), oldest first.
CREATE PROCEDURE dbo.Proc_CSSRM_CurrencyTradesDetails
    @ClientCode varchar(20),
    @LoginID varchar(20),
    @Segment varchar(10)
AS
BEGIN
    SET NOCOUNT ON
    SELECT T.BranchID AS BranchId, T.ClientCode, T.ScripCode, T.ScripCode AS ScripCodeNse, T.ScripName AS SymbolSeries, T.Series,
           T.BuySell AS Buysell, T.Qty AS TradeQty, T.Rate AS TrdPrice, T.OrderNo, T.TradeTime AS Ordertime, T.TradeNo,
           T.TerminalID, T.Segment AS Exchange
    FROM dbo.DashTrades T
    WHERE T.ClientCode = @ClientCode AND dbo.DashSegIn(@Segment, T.Segment) = 1
      AND (@LoginID = '' OR T.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID))
    ORDER BY T.TradeTime, T.TradeNo
END
GO
IF OBJECT_ID('dbo.Proc_ScripDashboard') IS NOT NULL DROP PROCEDURE dbo.Proc_ScripDashboard
GO
-- clsDashBoard.GetScripDashBoard (SCRIP_DASHBOARD_REQ, sent to the client as a compressed table): the clients' positions
-- in one scrip (its name) traded up to @date (dd-MMM-yyyy H:mm:ss).
CREATE PROCEDURE dbo.Proc_ScripDashboard
    @Scripname varchar(50),
    @date varchar(30)
AS
BEGIN
    SET NOCOUNT ON
    SELECT T.ClientCode, T.BranchID, T.Segment, T.ScripName,
           SUM(CASE WHEN T.BuySell = 1 THEN T.Qty ELSE 0 END) AS BuyQty, SUM(CASE WHEN T.BuySell = 1 THEN T.TradeValue ELSE 0 END) AS BuyValue,
           SUM(CASE WHEN T.BuySell = 2 THEN T.Qty ELSE 0 END) AS SellQty, SUM(CASE WHEN T.BuySell = 2 THEN T.TradeValue ELSE 0 END) AS SellValue,
           SUM(CASE WHEN T.BuySell = 1 THEN T.Qty ELSE -T.Qty END) AS NetQty
    FROM dbo.DashTrades T
    WHERE T.ScripName = @Scripname AND T.TradeTime <= CONVERT(datetime, @date)
    GROUP BY T.ClientCode, T.BranchID, T.Segment, T.ScripName ORDER BY T.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_ScripDashboardData') IS NOT NULL DROP PROCEDURE dbo.Proc_ScripDashboardData
GO
-- clsDashBoard.GetScripDashBoardChartdata (SCRIP_DASHBOARD_DETAILS_REQ): per trading day of a scrip (its name) the
-- quantity traded on the exchange through the broker (ExchQty) and for its clients (BrokerQty); DayNo is the day of
-- the month.
CREATE PROCEDURE dbo.Proc_ScripDashboardData
    @Scripname varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT DAY(TradeTime) AS DayNo, SUM(Qty) AS ExchQty, SUM(CASE WHEN ProCli = 'PRO' THEN 0 ELSE Qty END) AS BrokerQty
    FROM dbo.DashTrades WHERE ScripName = @Scripname
    GROUP BY DAY(TradeTime) ORDER BY DAY(TradeTime)
END
GO

-- ===== RM dashboard (mdlReqRMDashBoard: MsgCd_RMDashBoard, MsgCd_RMDBAssetDetailReq, MsgCd_RMCLSummData) =====

IF OBJECT_ID('dbo.Proc_CSS_RMHoldingPositionData') IS NOT NULL DROP PROCEDURE dbo.Proc_CSS_RMHoldingPositionData
GO
-- clsDashBoard.GetRMCSSClientHoldingData (MsgCd_RMDBAssetDetailReq): a client's holdings with their value before and
-- after haircut.
CREATE PROCEDURE dbo.Proc_CSS_RMHoldingPositionData
    @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, AZCat, ScripCode, ScripName AS SymbolSeries, DPQty AS DP, BenQty AS BEN, CollQty AS COLL, Rate,
           TotalQty * Rate AS TotalValue, Haircut AS HairCut, TotalQty * Rate * (100 - Haircut) / 100 AS TotalValueAHC
    FROM dbo.DashHolding WHERE ClientCode = @ClientCode ORDER BY ScripName
END
GO
IF OBJECT_ID('dbo.Proc_BranchWiseData') IS NOT NULL DROP PROCEDURE dbo.Proc_BranchWiseData
GO
-- clsDashBoard.GetRMBranchWiseData (MsgCd_RMCLSummData): per branch its clients' ledger, holding value, the day's
-- purchases, sales, net and total turnover, M2M, ledger net of the day's purchases less sales, and number of clients.
CREATE PROCEDURE dbo.Proc_BranchWiseData
AS
BEGIN
    SET NOCOUNT ON
    SELECT C.BranchID AS EntityId, ISNULL(B.BranchName, C.BranchID) AS EntityName,
           ISNULL(SUM((SELECT SUM(L.LedgerBal) FROM dbo.DashLedger L WHERE L.ClientCode = C.ClientCode)), 0) AS LedgerBal,
           ISNULL(SUM((SELECT SUM(H.TotalQty * H.Rate) FROM dbo.DashHolding H WHERE H.ClientCode = C.ClientCode)), 0) AS HoldingValue,
           ISNULL(SUM((SELECT SUM(P.BuyValue) FROM dbo.DashPosition P WHERE P.ClientCode = C.ClientCode)), 0) AS BuyValue,
           ISNULL(SUM((SELECT SUM(P.SellValue) FROM dbo.DashPosition P WHERE P.ClientCode = C.ClientCode)), 0) AS SellValue,
           ISNULL(SUM((SELECT SUM(P.BuyValue - P.SellValue) FROM dbo.DashPosition P WHERE P.ClientCode = C.ClientCode)), 0) AS NetTO,
           ISNULL(SUM((SELECT SUM(P.BuyValue + P.SellValue) FROM dbo.DashPosition P WHERE P.ClientCode = C.ClientCode)), 0) AS TotalTO,
           ISNULL(SUM((SELECT SUM(P.M2M) FROM dbo.DashPosition P WHERE P.ClientCode = C.ClientCode)), 0) AS MTM,
           ISNULL(SUM((SELECT SUM(L.LedgerBal) FROM dbo.DashLedger L WHERE L.ClientCode = C.ClientCode)), 0)
             - ISNULL(SUM((SELECT SUM(P.BuyValue - P.SellValue) FROM dbo.DashPosition P WHERE P.ClientCode = C.ClientCode)), 0) AS NetLedger,
           COUNT(*) AS NoOfClients
    FROM dbo.DashClients C LEFT JOIN dbo.BranchMaster B ON B.BranchID = C.BranchID
    GROUP BY C.BranchID, B.BranchName ORDER BY C.BranchID
END
GO
IF OBJECT_ID('dbo.Proc_TopDrClients') IS NOT NULL DROP PROCEDURE dbo.Proc_TopDrClients
GO
-- clsDashBoard.GetTopDrClients (MsgCd_RMCLSummData): the ten clients of the login of largest debit ledger balance.
CREATE PROCEDURE dbo.Proc_TopDrClients
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT TOP 10 L.ClientCode, -SUM(L.LedgerBal) AS DebitAmt
    FROM dbo.DashLedger L
    WHERE @LoginID = '' OR L.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID)
    GROUP BY L.ClientCode HAVING SUM(L.LedgerBal) < 0 ORDER BY SUM(L.LedgerBal)
END
GO
IF OBJECT_ID('dbo.Proc_BanScripDetails') IS NOT NULL DROP PROCEDURE dbo.Proc_BanScripDetails
GO
-- clsDashBoard.GetScripSummary (MsgCd_RMCLSummData): the login's clients holding an open F&O position in a scrip of the
-- exchange's ban list.
CREATE PROCEDURE dbo.Proc_BanScripDetails
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT DISTINCT P.ClientCode, P.ScripName AS Scrip
    FROM dbo.DashPosition P JOIN dbo.FOBanScrips B ON B.Symbol = P.ScripName
    WHERE P.Segment = 'NF' AND P.NetQty <> 0
      AND (@LoginID = '' OR P.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID))
    ORDER BY P.ClientCode
END
GO

-- ===== RM / sales MIS dashboard (mdlRMDashBoardNew; clsBusLogic.JobbersAndSalesMIS, clsBusLogic.SalesPerformance). @From/@TO are D2N times
-- (0: no bound) =====

IF OBJECT_ID('dbo.Proc_DashPerf') IS NOT NULL DROP PROCEDURE dbo.Proc_DashPerf
GO
-- Shared by the performance grids: for each RM, BM (branch), DEALER or SPERSON of DashTargets (@EntityType; @EntityID
-- empty: all) the brokerage earned on its clients' trades between @From and @TO against the target, the clients that
-- traded against the target, the deviations (actual / target - 1) and the clients' average ledger plus holdings (AvgAum),
-- under the names the grids read; only the clients login @Loginid sees ('' all) and, with @RMCode, those of that RM (and
-- the entities that hold them).
CREATE PROCEDURE dbo.Proc_DashPerf
    @EntityType varchar(10),
    @EntityID varchar(20),
    @From bigint,
    @TO bigint,
    @Loginid varchar(20) = '',
    @RMCode varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT C.ClientCode, CASE @EntityType WHEN 'RM' THEN C.RMCode WHEN 'BM' THEN C.BranchID WHEN 'DEALER' THEN C.DealerID ELSE C.MACode END AS EntityID,
           ISNULL((SELECT SUM(L.LedgerBal) FROM dbo.DashLedger L WHERE L.ClientCode = C.ClientCode), 0)
             + ISNULL((SELECT SUM(H.TotalQty * H.Rate) FROM dbo.DashHolding H WHERE H.ClientCode = C.ClientCode), 0) AS Aum,
           ISNULL((SELECT SUM(T.TradeValue) FROM dbo.DashTrades T WHERE T.ClientCode = C.ClientCode
                   AND (@From = 0 OR T.TradeTime >= dbo.ntod(@From)) AND (@TO = 0 OR T.TradeTime <= dbo.ntod(@TO))), 0) AS TurnOver
    INTO #Cl FROM dbo.DashClients C
    WHERE (@Loginid = '' OR C.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @Loginid)) AND (@RMCode = '' OR C.RMCode = @RMCode)
    SELECT D.EntityID AS DealerID, ISNULL(D.EntityName, D.EntityID) AS DealerName, ISNULL(D.EntityName, D.EntityID) AS SPerson,
           D.TgtBrok AS TGTBROK, ISNULL(SUM(C.TurnOver), 0) * D.BrokPerc / 100 AS ACTBROK,
           CASE WHEN D.TgtBrok = 0 THEN 0 ELSE ISNULL(SUM(C.TurnOver), 0) * D.BrokPerc / 100 / D.TgtBrok - 1 END AS BROKDEV,
           D.TgtAqs AS TgtAqs, SUM(CASE WHEN C.TurnOver > 0 THEN 1 ELSE 0 END) AS ActAqs,
           CASE WHEN D.TgtAqs = 0 THEN 0 ELSE SUM(CASE WHEN C.TurnOver > 0 THEN 1.0 ELSE 0 END) / D.TgtAqs - 1 END AS ACTDEV,
           ISNULL(AVG(C.Aum), 0) AS AvgAum
    FROM dbo.DashTargets D LEFT JOIN #Cl C ON C.EntityID = D.EntityID
    WHERE D.EntityType = @EntityType AND (@EntityID = '' OR D.EntityID = @EntityID) AND (@RMCode = '' OR D.EntityID IN (SELECT EntityID FROM #Cl))
    GROUP BY D.EntityID, D.EntityName, D.TgtBrok, D.BrokPerc, D.TgtAqs ORDER BY D.EntityID
    DROP TABLE #Cl
END
GO
IF OBJECT_ID('dbo.Proc_CDB_RMPERF') IS NOT NULL DROP PROCEDURE dbo.Proc_CDB_RMPERF
GO
-- clsBusLogic.SalesPerformance.GetRMPerform (GetIntradaySnapShot, GETRMPERF): the RMs' brokerage and client targets.
CREATE PROCEDURE dbo.Proc_CDB_RMPERF
    @Loginid varchar(20),
    @UserRight int,
    @From bigint,
    @TO bigint
AS
BEGIN
    SET NOCOUNT ON
    -- @UserRight (the request's iVal2) names no client set beyond the login's; left unread.
    EXEC dbo.Proc_DashPerf 'RM', '', @From, @TO, @Loginid
END
GO
IF OBJECT_ID('dbo.Proc_CDB_RMBMPER') IS NOT NULL DROP PROCEDURE dbo.Proc_CDB_RMBMPER
GO
-- clsBusLogic.SalesPerformance.GetRMBMPerform (GETRMBMPERF): one RM's (@RMCode; empty: every RM's) brokerage against its target.
CREATE PROCEDURE dbo.Proc_CDB_RMBMPER
    @Loginid varchar(20),
    @RMCode varchar(20),
    @From bigint,
    @TO bigint
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_DashPerf 'RM', @RMCode, @From, @TO, @Loginid
END
GO
IF OBJECT_ID('dbo.Proc_CDB_BMPER') IS NOT NULL DROP PROCEDURE dbo.Proc_CDB_BMPER
GO
-- clsBusLogic.SalesPerformance.GetBMPerform (GETRMBMPERF, second stream): the branch managers' trading clients against the target (of
-- RM @RMCode's clients when given, as the first stream's RM).
CREATE PROCEDURE dbo.Proc_CDB_BMPER
    @Loginid varchar(20),
    @RMCode varchar(20),
    @From bigint,
    @TO bigint
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_DashPerf 'BM', '', @From, @TO, @Loginid, @RMCode
END
GO
IF OBJECT_ID('dbo.Proc_CDB_DEALERPER') IS NOT NULL DROP PROCEDURE dbo.Proc_CDB_DEALERPER
GO
-- clsBusLogic.SalesPerformance.GetDealerPerform: the dealers' brokerage against the target, over the day's trades.
CREATE PROCEDURE dbo.Proc_CDB_DEALERPER
    @Loginid varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_DashPerf 'DEALER', '', 0, 0, @Loginid
END
GO
IF OBJECT_ID('dbo.Proc_CDB_spersperf') IS NOT NULL DROP PROCEDURE dbo.Proc_CDB_spersperf
GO
-- clsBusLogic.SalesPerformance.GetSalesPersPerf: the sales persons' trading clients against the target and their clients' average
-- assets.
CREATE PROCEDURE dbo.Proc_CDB_spersperf
    @loginid varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_DashPerf 'SPERSON', '', 0, 0, @loginid
END
GO
IF OBJECT_ID('dbo.Proc_DashMIS') IS NOT NULL DROP PROCEDURE dbo.Proc_DashMIS
GO
-- Shared by the MIS grids: per branch (Group) of the login's clients (@Segment: their trades of one segment; empty: all)
-- between @From and @TO: number of clients, those that traded, the average ledger plus holdings (AvgAum), the average
-- brokerage per client (at the branch's BrokPerc of DashTargets), the activation (traded / clients, ActLevPer), the
-- branch's share of the turnover (Level), the trades, and the turnover squared off the same day (IntradayTO) and the rest.
CREATE PROCEDURE dbo.Proc_DashMIS
    @Loginid varchar(20),
    @Segment varchar(10),
    @From bigint,
    @TO bigint,
    @Lineage varchar(500) = ''
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @AllTO float
    SELECT C.ClientCode, C.ClientName, C.BranchID,
           ISNULL((SELECT SUM(L.LedgerBal) FROM dbo.DashLedger L WHERE L.ClientCode = C.ClientCode), 0)
             + ISNULL((SELECT SUM(H.TotalQty * H.Rate) FROM dbo.DashHolding H WHERE H.ClientCode = C.ClientCode), 0) AS Aum,
           ISNULL((SELECT SUM(T.TradeValue) FROM dbo.DashTrades T WHERE T.ClientCode = C.ClientCode AND dbo.DashSegIn(@Segment, T.Segment) = 1
                   AND (@From = 0 OR T.TradeTime >= dbo.ntod(@From)) AND (@TO = 0 OR T.TradeTime <= dbo.ntod(@TO))), 0) AS TurnOver,
           ISNULL((SELECT COUNT(*) FROM dbo.DashTrades T WHERE T.ClientCode = C.ClientCode AND dbo.DashSegIn(@Segment, T.Segment) = 1
                   AND (@From = 0 OR T.TradeTime >= dbo.ntod(@From)) AND (@TO = 0 OR T.TradeTime <= dbo.ntod(@TO))), 0) AS Trades,
           ISNULL((SELECT SUM(CASE WHEN P.BuyValue < P.SellValue THEN P.BuyValue ELSE P.SellValue END) * 2 FROM dbo.DashPosition P
                   WHERE P.ClientCode = C.ClientCode AND dbo.DashSegIn(@Segment, P.Segment) = 1), 0) AS IntradayTO
    INTO #Cl FROM dbo.DashClients C
    WHERE (@Loginid = '' OR C.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @Loginid))
      AND (ISNULL(@Lineage, '') = '' OR C.BranchID IN (SELECT EntityId FROM dbo.EntityMaster WHERE Lineage LIKE @Lineage + '%'))
    SELECT @AllTO = SUM(TurnOver) FROM #Cl
    SELECT C.BranchID AS [Group], ISNULL(B.BranchName, C.BranchID) AS ClientName, COUNT(*) AS TotalClients,
           SUM(CASE WHEN C.TurnOver > 0 THEN 1 ELSE 0 END) AS ClientsTraded, AVG(C.Aum) AS AvgAum,
           SUM(C.TurnOver) * ISNULL(MAX(D.BrokPerc), 0) / 100 / COUNT(*) AS AvgRev,
           SUM(C.TurnOver) * ISNULL(MAX(D.BrokPerc), 0) / 100 / COUNT(*) AS AvgRevPerClient,
           SUM(CASE WHEN C.TurnOver > 0 THEN 1.0 ELSE 0 END) / COUNT(*) AS ActLevPer,
           CASE WHEN ISNULL(@AllTO, 0) = 0 THEN 0 ELSE SUM(C.TurnOver) / @AllTO END AS Level,
           SUM(C.Trades) AS ClientTrades, SUM(C.TurnOver) AS TurnOver, SUM(C.IntradayTO) AS IntradayTO,
           SUM(C.TurnOver) - SUM(C.IntradayTO) AS DeliveryTO
    FROM #Cl C LEFT JOIN dbo.BranchMaster B ON B.BranchID = C.BranchID
    LEFT JOIN dbo.DashTargets D ON D.EntityType = 'BM' AND D.EntityID = C.BranchID
    GROUP BY C.BranchID, B.BranchName ORDER BY C.BranchID
    DROP TABLE #Cl
END
GO
IF OBJECT_ID('dbo.Proc_CDB_MIS') IS NOT NULL DROP PROCEDURE dbo.Proc_CDB_MIS
GO
-- clsBusLogic.SalesPerformance.GetMIS (GetIntradaySnapShot, GETMISBPT): the MIS grid of the login's branches.
CREATE PROCEDURE dbo.Proc_CDB_MIS
    @Loginid varchar(20),
    @From bigint,
    @TO bigint
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_DashMIS @Loginid, '', @From, @TO
END
GO
IF OBJECT_ID('dbo.Proc_CDB_RangeMIS') IS NOT NULL DROP PROCEDURE dbo.Proc_CDB_RangeMIS
GO
-- clsBusLogic.JobbersAndSalesMIS.GetMISTurnoverReq (GetMISTurnoverReq): the MIS grid over a range of days.
CREATE PROCEDURE dbo.Proc_CDB_RangeMIS
    @Loginid varchar(20),
    @From varchar(20),
    @TO varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @iFrom bigint, @iTo bigint
    SET @iFrom = CAST(@From AS bigint)
    SET @iTo = CAST(@TO AS bigint)
    EXEC dbo.Proc_DashMIS @Loginid, '', @iFrom, @iTo
END
GO
IF OBJECT_ID('dbo.Proc_CDB_MISData') IS NOT NULL DROP PROCEDURE dbo.Proc_CDB_MISData
GO
-- clsBusLogic.SalesPerformance.GetMISData (GetBrokGridData): the MIS grid of the user's branches for one segment (@Segment; not
-- passed for all exchanges) under entity path @Lineage ('' all); Level names the branch's share of the turnover in words.
-- @ETH (the request's Eth) names no column or client set of the grid; left unread.
CREATE PROCEDURE dbo.Proc_CDB_MISData
    @Lineage varchar(200),
    @UserID varchar(20),
    @From bigint,
    @TO varchar(20),
    @ETH int,
    @Segment varchar(10) = ''
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @iTo bigint
    SET @iTo = CAST(@TO AS bigint)
    CREATE TABLE #MIS ([Group] varchar(15), ClientName varchar(100), TotalClients int, ClientsTraded int, AvgAum float, AvgRev float,
        AvgRevPerClient float, ActLevPer float, Level float, ClientTrades int, TurnOver float, IntradayTO float, DeliveryTO float)
    INSERT INTO #MIS EXEC dbo.Proc_DashMIS @UserID, @Segment, @From, @iTo, @Lineage
    SELECT [Group], ClientName, AvgAum, AvgRev, ActLevPer, CONVERT(varchar(20), ROUND(Level * 100, 2)) + '%' AS Level FROM #MIS
    DROP TABLE #MIS
END
GO
IF OBJECT_ID('dbo.Proc_CDB_Turnover') IS NOT NULL DROP PROCEDURE dbo.Proc_CDB_Turnover
GO
-- clsBusLogic.SalesPerformance.GetTurnover (GetIntradaySnapShot, GETTURNOVERBPT): the login's clients and their turnover squared off
-- the same day (Intraday) and the rest (Delivery).
CREATE PROCEDURE dbo.Proc_CDB_Turnover
    @Loginid varchar(20),
    @From varchar(20),
    @TO varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    CREATE TABLE #MIS ([Group] varchar(15), ClientName varchar(100), TotalClients int, ClientsTraded int, AvgAum float, AvgRev float,
        AvgRevPerClient float, ActLevPer float, Level float, ClientTrades int, TurnOver float, IntradayTO float, DeliveryTO float)
    INSERT INTO #MIS EXEC dbo.Proc_DashMIS @Loginid, '', @From, @TO
    SELECT ISNULL(SUM(TotalClients), 0) AS TOTCLIENTS, ISNULL(SUM(TotalClients), 0) AS TotalClients, ISNULL(SUM(DeliveryTO), 0) AS Delivery,
           ISNULL(SUM(IntradayTO), 0) AS Intraday, ISNULL(SUM(DeliveryTO), 0) AS DeliveryTO, ISNULL(SUM(IntradayTO), 0) AS IntradayTO
    FROM #MIS
    DROP TABLE #MIS
END
GO
IF OBJECT_ID('dbo.Proc_CDB_RangeTurnover') IS NOT NULL DROP PROCEDURE dbo.Proc_CDB_RangeTurnover
GO
-- clsBusLogic.JobbersAndSalesMIS.GetTurnoverReq (GetMISTurnoverReq, GetTurnover): as Proc_CDB_Turnover.
CREATE PROCEDURE dbo.Proc_CDB_RangeTurnover
    @Loginid varchar(20),
    @From varchar(20),
    @TO varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_CDB_Turnover @Loginid, @From, @TO
END
GO
IF OBJECT_ID('dbo.Proc_CDB_Intraday') IS NOT NULL DROP PROCEDURE dbo.Proc_CDB_Intraday
GO
-- clsBusLogic.JobbersAndSalesMIS.GetIntradaySnapShot (GetIntradaySnapShot): per segment the login's clients, those that traded today, the
-- activation (traded / clients), the turnover squared off today and the rest, the ledger of the traded clients
-- (Funds) and their margin.
CREATE PROCEDURE dbo.Proc_CDB_Intraday
    @Loginid varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Clients int
    SELECT @Clients = COUNT(*) FROM dbo.DashClients C
    WHERE @Loginid = '' OR C.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @Loginid)
    SELECT P.Segment, @Clients AS Totalclients, COUNT(DISTINCT P.ClientCode) AS ClientsTraded,
           COUNT(DISTINCT P.ClientCode) * 1.0 / @Clients AS Activation,
           SUM(CASE WHEN P.BuyValue < P.SellValue THEN P.BuyValue ELSE P.SellValue END) * 2 AS Intraday,
           SUM(P.BuyValue + P.SellValue) - SUM(CASE WHEN P.BuyValue < P.SellValue THEN P.BuyValue ELSE P.SellValue END) * 2 AS Delivery,
           ISNULL((SELECT SUM(L.LedgerBal) FROM dbo.DashLedger L WHERE L.ClientCode IN (SELECT Q.ClientCode FROM dbo.DashPosition Q WHERE Q.Segment = P.Segment AND Q.BuyQty + Q.SellQty > 0)), 0) AS Funds,
           ISNULL((SELECT SUM(M.SpanMgn + M.ExposureMgn) FROM dbo.DashMargin M WHERE M.Segment = P.Segment), 0) AS Margin
    FROM dbo.DashPosition P
    WHERE P.BuyQty + P.SellQty > 0 AND (@Loginid = '' OR P.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @Loginid))
    GROUP BY P.Segment ORDER BY P.Segment
END
GO
IF OBJECT_ID('dbo.Proc_CDB_segwiseper') IS NOT NULL DROP PROCEDURE dbo.Proc_CDB_segwiseper
GO
-- clsBusLogic.SalesPerformance.GetSegwisePerf (GETSEGWISEPERF): per segment the login's clients that traded today, their average
-- ledger plus holdings (AUMPERCl), the activation (traded / all clients) and the average brokerage per client (ARPC,
-- at the head office's BrokPerc of DashTargets).
CREATE PROCEDURE dbo.Proc_CDB_segwiseper
    @Loginid varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT T.Segment, COUNT(DISTINCT T.ClientCode) AS TotalClients,
           ISNULL((SELECT SUM(L.LedgerBal) FROM dbo.DashLedger L WHERE L.ClientCode IN (SELECT Q.ClientCode FROM dbo.DashTrades Q WHERE Q.Segment = T.Segment)), 0)
             / COUNT(DISTINCT T.ClientCode) AS AUMPERCl,
           COUNT(DISTINCT T.ClientCode) * 1.0 / (SELECT COUNT(*) FROM dbo.DashClients) AS ActLevPer,
           SUM(T.TradeValue) * ISNULL((SELECT MAX(D.BrokPerc) FROM dbo.DashTargets D WHERE D.EntityType = 'BM'), 0) / 100 / COUNT(DISTINCT T.ClientCode) AS ARPC
    FROM dbo.DashTrades T
    WHERE @Loginid = '' OR T.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @Loginid)
    GROUP BY T.Segment ORDER BY T.Segment
END
GO
IF OBJECT_ID('dbo.Proc_CDB_Commentary') IS NOT NULL DROP PROCEDURE dbo.Proc_CDB_Commentary
GO
-- clsBusLogic.SalesPerformance.GetCommentary (GETCOMMENTARY): the commentary of the day, newest first.
CREATE PROCEDURE dbo.Proc_CDB_Commentary
    @Loginid varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    -- @Loginid: the commentary is the house's, for every login (DashCommentary keeps no reader); left unread.
    SELECT CommTex, ISNULL(EnteredBy, '') AS EnteredBy, CONVERT(varchar(20), EnteredAt, 108) AS EnteredAt
    FROM dbo.DashCommentary WHERE DATEDIFF(day, EnteredAt, GETDATE()) = 0 ORDER BY EnteredAt DESC
END
GO
IF OBJECT_ID('dbo.Proc_CDB_WebLink') IS NOT NULL DROP PROCEDURE dbo.Proc_CDB_WebLink
GO
-- clsBusLogic.SalesPerformance.GetWebLink (GETWEBLINK): the dashboard's web links.
CREATE PROCEDURE dbo.Proc_CDB_WebLink
    @Loginid varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    -- @Loginid: the links are the same for every login (DashWebLinks keeps no login); left unread.
    SELECT LinkName, Link FROM dbo.DashWebLinks ORDER BY LinkName
END
GO
IF OBJECT_ID('dbo.Proc_CDB_ScripMovmentReq') IS NOT NULL DROP PROCEDURE dbo.Proc_CDB_ScripMovmentReq
GO
-- clsBusLogic.JobbersAndSalesMIS.GetScripMovementReq (GetScripMovement): the scrips the login's clients hold an open position in whose
-- last rate has moved by at least @ScripPerc % from the previous close, with the clients' net quantity and its value.
CREATE PROCEDURE dbo.Proc_CDB_ScripMovmentReq
    @Loginid varchar(20),
    @ScripPerc varchar(10)
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.ScripName AS scripname, P.ScripCode AS scripCode, SUM(P.NetQty) AS QTY, P.LTP AS Rate, SUM(P.NetQty) * P.LTP AS Value
    FROM dbo.DashPosition P
    WHERE P.NetQty <> 0 AND P.PrevClose > 0 AND ABS(P.LTP - P.PrevClose) * 100 / P.PrevClose >= CAST(@ScripPerc AS float)
      AND (@Loginid = '' OR P.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @Loginid))
    GROUP BY P.ScripName, P.ScripCode, P.LTP ORDER BY P.ScripName
END
GO
IF OBJECT_ID('dbo.Proc_CDB_ScripMovmentReqSeg') IS NOT NULL DROP PROCEDURE dbo.Proc_CDB_ScripMovmentReqSeg
GO
-- clsBusLogic.JobbersAndSalesMIS.GetScripMovementReqSeg (GETSCRIPMOVEMENTREQSEG): one scrip's (its name) open position of the login's
-- clients in each segment.
CREATE PROCEDURE dbo.Proc_CDB_ScripMovmentReqSeg
    @Loginid varchar(20),
    @ScripName varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.Segment + ' ' + P.ScripName AS scripname, P.ScripCode AS scripCode, SUM(P.NetQty) AS QTY, SUM(P.NetQty * P.LTP) AS Value
    FROM dbo.DashPosition P
    WHERE P.ScripName = RTRIM(@ScripName)
      AND (@Loginid = '' OR P.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @Loginid))
    GROUP BY P.Segment, P.ScripName, P.ScripCode ORDER BY P.Segment
END
GO
IF OBJECT_ID('dbo.Proc_CDB_ClientPart') IS NOT NULL DROP PROCEDURE dbo.Proc_CDB_ClientPart
GO
-- clsBusLogic.SalesPerformance.GetClientParticipation (GETCLIPARTICIPATION): the research calls (@Today 1: of today only; @Filter 1:
-- open calls only) with the number of the login's clients that traded the scrip the call's way, their quantity and
-- value, and the scrip's last rate.
CREATE PROCEDURE dbo.Proc_CDB_ClientPart
    @loginid varchar(20),
    @Filter varchar(10),
    @Today varchar(10)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ScripName AS scripname, R.ScripCode AS scripCode, COUNT(DISTINCT T.ClientCode) AS TotalClients, ISNULL(SUM(T.Qty), 0) AS QTY,
           ISNULL(SUM(T.TradeValue), 0) AS Value, R.Segment, ISNULL(R.Mode, '') AS Mode, ISNULL(R.BuySell, '') AS BuySell,
           ISNULL((SELECT MAX(S.LastRate) FROM dbo.ScripMaster S WHERE S.ScripCode = R.ScripCode), 0) AS LTP,
           ISNULL(R.EntityPrice, 0) AS EntityPrice, ISNULL(R.StopLoss, 0) AS StopLoss, ISNULL(R.Target, 0) AS Target,
           ISNULL(R.Status, '') AS Status, CONVERT(varchar(20), R.Datadt, 113) AS Datadt
    FROM dbo.ResearchCalls R
    LEFT JOIN dbo.DashTrades T ON T.Segment = R.Segment AND T.ScripCode = R.ScripCode AND T.BuySell = CASE WHEN R.BuySell = 'Sell' THEN 2 ELSE 1 END
         AND (@loginid = '' OR T.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @loginid))
    WHERE (@Today <> '1' OR DATEDIFF(day, R.Datadt, GETDATE()) = 0) AND (@Filter <> '1' OR R.Status = 'Open')
    GROUP BY R.Segment, R.ScripCode, R.ScripName, R.Mode, R.BuySell, R.EntityPrice, R.StopLoss, R.Target, R.Status, R.Datadt
    ORDER BY R.Datadt DESC
END
GO
IF OBJECT_ID('dbo.proc_GetSalesMisExch') IS NOT NULL DROP PROCEDURE dbo.proc_GetSalesMisExch
GO
-- clsBusLogic.JobbersAndSalesMIS.GetSalesMisExch (GetSalesMisExchange): the exchanges the login's clients traded on today.
CREATE PROCEDURE dbo.proc_GetSalesMisExch
    @Loginid varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT DISTINCT Exch FROM dbo.DashTrades
    WHERE @Loginid = '' OR ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @Loginid)
    ORDER BY Exch
END
GO
IF OBJECT_ID('dbo.proc_GetSalesMisseg') IS NOT NULL DROP PROCEDURE dbo.proc_GetSalesMisseg
GO
-- clsBusLogic.JobbersAndSalesMIS.GetSalesMissEG (GetSalesMisSegment): the segments of one exchange (All: every exchange) the login's
-- clients traded on today.
CREATE PROCEDURE dbo.proc_GetSalesMisseg
    @Loginid varchar(20),
    @Exch varchar(10)
AS
BEGIN
    SET NOCOUNT ON
    SELECT DISTINCT Segment FROM dbo.DashTrades
    WHERE (@Exch = 'All' OR Exch = @Exch)
      AND (@Loginid = '' OR ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @Loginid))
    ORDER BY Segment
END
GO
