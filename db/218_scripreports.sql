-- More reports per scrip (xHawkEyeServer mdlReq_MoreReports*, mdlReq_ClientPosition.ScripWiseQty/.DealerReportsAndCashCollateral/.CollateralAndHolding, mdlReq_xHawkEye.ExchangeSummaryAndBackOffice, mdlReq_MCXNCDEX.MarginAndBackOffice;
-- xHawkEyeDataLayer clsBusLogic.AllClientPositions, .ScripWiseQtyAndBranchMargin, .MaalPhodoAndExchangeSummaries, .MarketPositionAndCrossTrades, .BanAndIlliquidScrips, .ArbitrageAndBalanceHistory, .OpenInterestAndCircuits, .MarketStatistics, .CurrencyPositionsAndCollateral, .PledgeReports): ban-period and illiquid scrips, BSE groups, cross trades, bulk deals,
-- circuit observation, the broker's market share and stakes, long/short, naked short, open interest, branch and family
-- reports. Positions and trades from db/213 and db/214, the exchange's figures from ExchScripStats (db/217).
-- Loaded by the SQL Server stand-in (stubs/SqlServer) at start, in file-name order, batch by batch (GO).

IF OBJECT_ID('dbo.Proc_Banscrips') IS NOT NULL DROP PROCEDURE dbo.Proc_Banscrips
GO
-- clsBusLogic.BanAndIlliquidScrips GetBanScrips (mdlReq_MoreReports.BanScrips): the F&O ban scrips; @Segment Trd only those traded today by the
-- login's clients.
CREATE PROCEDURE dbo.Proc_Banscrips
    @Segment varchar(10), @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT B.Symbol AS ScripCode, B.Symbol AS ScripName FROM dbo.FOBanScrips B WITH (NOLOCK)
    WHERE @Segment <> 'Trd' OR EXISTS (SELECT 1 FROM dbo.vwTradeRows T WHERE T.ScripCodeNse = B.Symbol AND dbo.LoginSeesClient(@LoginID, T.BranchId) = 1)
    ORDER BY B.Symbol
END
GO
IF OBJECT_ID('dbo.Proc_BanscripsTrades') IS NOT NULL DROP PROCEDURE dbo.Proc_BanscripsTrades
GO
-- clsBusLogic.BanAndIlliquidScrips GetBanScripsTrades (mdlReq_MoreReports.BanScrips): the login's clients' trades today in ban scrips.
CREATE PROCEDURE dbo.Proc_BanscripsTrades
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwTradeRows WHERE ScripCodeNse IN (SELECT Symbol FROM dbo.FOBanScrips) AND dbo.LoginSeesClient(@LoginID, BranchId) = 1
    ORDER BY ClientCode, Ordertime
END
GO
IF OBJECT_ID('dbo.PROC_Banscripsummary') IS NOT NULL DROP PROCEDURE dbo.PROC_Banscripsummary
GO
-- clsBusLogic.BanAndIlliquidScrips BanScripsummary (mdlReq_MoreReports.BanScrips): per client of the login and ban scrip its F&O position, its
-- share of the exchange's open interest and the change of its open quantity today; @Holding 1 only open positions.
CREATE PROCEDURE dbo.PROC_Banscripsummary
    @LoginID varchar(20), @Holding int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.ClientCode, MAX(P.ScripCode) AS ScripCode, P.Symbol AS ScripCodeNse, P.Symbol AS SymbolSeries, P.Exch, SUM(P.BOD) AS BOD, SUM(P.BuyQty) AS BuyQty,
           MAX(P.BuyAvgRate) AS BuyPrice, SUM(P.SellQty) AS SellQty, MAX(P.SellAvgRate) AS Sellprice, SUM(P.NetQty) AS NetQty, SUM(P.NetValue) AS NetAmt,
           ISNULL(MAX(E.OpenInterest), 0) AS ExchQty, CASE WHEN MAX(E.OpenInterest) > 0 THEN SUM(ABS(P.NetQty)) * 100.0 / MAX(E.OpenInterest) ELSE 0 END AS Perc,
           0 AS TerminalID, SUM(P.DayNetQty) AS NetIncDec
    FROM dbo.vwPositionRows P LEFT JOIN dbo.ExchScripStats E ON E.Exch = P.Exch AND E.Symbol = P.Symbol
    WHERE P.ExchType = 'D' AND P.Symbol IN (SELECT Symbol FROM dbo.FOBanScrips) AND dbo.LoginSeesClient(@LoginID, P.BranchID) = 1
    GROUP BY P.ClientCode, P.Symbol, P.Exch HAVING @Holding <> 1 OR SUM(P.NetQty) <> 0
    ORDER BY P.ClientCode, P.Symbol
END
GO
IF OBJECT_ID('dbo.PROC_BanscripProsummary') IS NOT NULL DROP PROCEDURE dbo.PROC_BanscripProsummary
GO
-- clsBusLogic.BanAndIlliquidScrips BanScripProsummary (mdlReq_MoreReports.BanScrips): PROC_Banscripsummary summed per ban scrip over the clients.
CREATE PROCEDURE dbo.PROC_BanscripProsummary
    @LoginID varchar(20), @Holding int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.Symbol AS ScripCodeNse, P.Exch, SUM(P.BOD) AS BOD, SUM(P.BuyQty) AS BuyQty, MAX(P.BuyAvgRate) AS BuyPrice, SUM(P.SellQty) AS SellQty,
           MAX(P.SellAvgRate) AS Sellprice, SUM(P.NetQty) AS NetQty, SUM(P.NetValue) AS NetAmt, ISNULL(MAX(E.OpenInterest), 0) AS ExchQty,
           CASE WHEN MAX(E.OpenInterest) > 0 THEN ABS(SUM(P.NetQty)) * 100.0 / MAX(E.OpenInterest) ELSE 0 END AS Perc, 0 AS TerminalID
    FROM dbo.vwPositionRows P LEFT JOIN dbo.ExchScripStats E ON E.Exch = P.Exch AND E.Symbol = P.Symbol
    WHERE P.ExchType = 'D' AND P.Symbol IN (SELECT Symbol FROM dbo.FOBanScrips) AND dbo.LoginSeesClient(@LoginID, P.BranchID) = 1
    GROUP BY P.Symbol, P.Exch HAVING @Holding <> 1 OR SUM(P.NetQty) <> 0
    ORDER BY P.Symbol
END
GO
IF OBJECT_ID('dbo.Proc_Illiquidscrips') IS NOT NULL DROP PROCEDURE dbo.Proc_Illiquidscrips
GO
-- clsBusLogic.BanAndIlliquidScrips GetIlliquidScrips (mdlReq_MoreReports.BanScrips): the exchanges' illiquid scrips; @Segment Trd only those traded
-- today by the login's clients.
CREATE PROCEDURE dbo.Proc_Illiquidscrips
    @Segment varchar(10), @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT I.ScripCode, ISNULL(I.ScripName, '') AS ScripName FROM dbo.ILLIQUIDSCRIPS I WITH (NOLOCK)
    WHERE @Segment <> 'Trd' OR EXISTS (SELECT 1 FROM dbo.vwTradeRows T WHERE (T.ScripCode = I.ScripCode OR T.ScripCodeNse = I.ScripName) AND dbo.LoginSeesClient(@LoginID, T.BranchId) = 1)
    ORDER BY I.ScripName
END
GO
IF OBJECT_ID('dbo.Proc_IlliquidscripsTrades') IS NOT NULL DROP PROCEDURE dbo.Proc_IlliquidscripsTrades
GO
-- clsBusLogic.BanAndIlliquidScrips GetIlliquidScripsTrades (mdlReq_MoreReports.IlliquidScripsAndBSEGroups): the login's clients' trades today in illiquid scrips of
-- one exchange (@Seg TB BSE, TN NSE: its last letter).
CREATE PROCEDURE dbo.Proc_IlliquidscripsTrades
    @Seg varchar(10), @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT T.* FROM dbo.vwTradeRows T
    WHERE T.ExchType = 'C' AND EXISTS (SELECT 1 FROM dbo.ILLIQUIDSCRIPS I WHERE I.ScripCode = T.ScripCode OR I.ScripName = T.ScripCodeNse)
      AND dbo.LoginSeesClient(@LoginID, T.BranchId) = 1 AND (@Seg = '' OR T.Exch = RIGHT(@Seg, 1))
    ORDER BY T.ClientCode, T.Ordertime
END
GO
IF OBJECT_ID('dbo.Proc_Illiquidscripsummary') IS NOT NULL DROP PROCEDURE dbo.Proc_Illiquidscripsummary
GO
-- clsBusLogic.BanAndIlliquidScrips IlliquidScripsummary (mdlReq_MoreReports.IlliquidScripsAndBSEGroups): per illiquid scrip (@ScripCode one, '' all) the login's
-- clients' cash position and their share of the exchange's traded quantity, on exchange @ExchType (as ILLIQUIDSCRIPS:
-- 0 BSE, 1 NSE).
CREATE PROCEDURE dbo.Proc_Illiquidscripsummary
    @ScripCode varchar(20), @LoginID varchar(20), @ExchType int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT MAX(P.ScripCode) AS ScripCode, P.Symbol AS ScripCodeNSE, P.Symbol AS SymbolSeries, MAX(P.Series) AS Series, SUM(P.BOD) AS BOD, MAX(P.Rate) AS Rate,
           SUM(P.BuyQty) AS BuyQty, MAX(P.BuyAvgRate) AS BuyAvgRate, SUM(P.SellQty) AS SellQty, MAX(P.SellAvgRate) AS SellAvgRate, SUM(P.NetQty) AS NetQty,
           SUM(P.BuyQty + P.SellQty) AS OurQty, ISNULL(MAX(E.ExchQty), 0) AS ExchQty,
           CASE WHEN MAX(E.ExchQty) > 0 THEN SUM(P.BuyQty + P.SellQty) * 100.0 / MAX(E.ExchQty) ELSE 0 END AS QtyPerC
    FROM dbo.vwPositionRows P LEFT JOIN dbo.ExchScripStats E ON E.Exch = P.Exch AND E.Symbol = P.Symbol
    WHERE P.ExchType = 'C' AND EXISTS (SELECT 1 FROM dbo.ILLIQUIDSCRIPS I WHERE I.ScripCode = P.ScripCode OR I.ScripName = P.Symbol)
      AND (@ScripCode = '' OR P.ScripCode = @ScripCode OR P.Symbol = @ScripCode) AND dbo.LoginSeesClient(@LoginID, P.BranchID) = 1
      AND P.Exch = CASE WHEN @ExchType = 1 THEN 'N' ELSE 'B' END
    GROUP BY P.Symbol ORDER BY P.Symbol
END
GO
IF OBJECT_ID('dbo.PROC_IlliquidScripSummaryDetails') IS NOT NULL DROP PROCEDURE dbo.PROC_IlliquidScripSummaryDetails
GO
-- clsBusLogic.BanAndIlliquidScrips GetIlliquidScripsummaryDetails (mdlReq_MoreReports.IlliquidScripsAndBSEGroups): the login's clients' cash positions in one
-- illiquid scrip, on exchange @ExchType (0 BSE, 1 NSE).
CREATE PROCEDURE dbo.PROC_IlliquidScripSummaryDetails
    @ScripCode varchar(20), @LoginID varchar(20), @ExchType int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT BranchID, ClientCode, ScripCode, ScripCodeNSE, SymbolSeries, Series, BOD, Rate, BuyQty, BuyAvgRate, SellQty, SellAvgRate, LastRate
    FROM dbo.vwPositionRows
    WHERE ExchType = 'C' AND (ScripCode = @ScripCode OR Symbol = @ScripCode) AND dbo.LoginSeesClient(@LoginID, BranchID) = 1
      AND Exch = CASE WHEN @ExchType = 1 THEN 'N' ELSE 'B' END
    ORDER BY ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_GetBSEGroupNames') IS NOT NULL DROP PROCEDURE dbo.PROC_GetBSEGroupNames
GO
-- clsBusLogic.BanAndIlliquidScrips GetBSEGroupNames (mdlReq_MoreReports.IlliquidScripsAndBSEGroups): the BSE scrip groups (the BSE cash master's series).
CREATE PROCEDURE dbo.PROC_GetBSEGroupNames
AS
BEGIN
    SET NOCOUNT ON
    SELECT DISTINCT Series AS GroupName FROM dbo.ScripMaster WITH (NOLOCK) WHERE Exch = 'B' AND ExchType = 'C' AND ISNULL(Series, '') <> '' ORDER BY 1
END
GO
IF OBJECT_ID('dbo.PROC_BSEGroupWiseCashQty') IS NOT NULL DROP PROCEDURE dbo.PROC_BSEGroupWiseCashQty
GO
-- clsBusLogic.ArbitrageAndBalanceHistory GetBSEGroupWiseCashQty (mdlReq_MoreReports.IlliquidScripsAndBSEGroups): per BSE scrip of a group the login's clients' position.
CREATE PROCEDURE dbo.PROC_BSEGroupWiseCashQty
    @GrpName varchar(10), @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.ScripCode AS ScripCodeBSE, MAX(P.SymbolSeries) AS SymbolSeries, SUM(P.BOD) AS BOD, MAX(P.Rate) AS Rate, SUM(P.BuyQty) AS BuyQty,
           CASE WHEN SUM(P.BuyQty) <> 0 THEN SUM(P.BuyValue) / SUM(P.BuyQty) ELSE 0 END AS BuyAvgPrice, SUM(P.SellQty) AS SellQty,
           CASE WHEN SUM(P.SellQty) <> 0 THEN SUM(P.SellValue) / SUM(P.SellQty) ELSE 0 END AS SellAvgPrice, SUM(P.NetQty) AS NetQty
    FROM dbo.vwPositionRows P INNER JOIN dbo.ScripMaster S ON S.Exch = 'B' AND S.ExchType = 'C' AND CAST(S.ScripCode AS varchar(20)) = P.ScripCode
    WHERE P.Exch = 'B' AND P.ExchType = 'C' AND (@GrpName = '' OR S.Series = @GrpName) AND dbo.LoginSeesClient(@LoginID, P.BranchID) = 1
    GROUP BY P.ScripCode ORDER BY 2
END
GO
IF OBJECT_ID('dbo.PROC_BSEGroupWiseCashQtyDetails') IS NOT NULL DROP PROCEDURE dbo.PROC_BSEGroupWiseCashQtyDetails
GO
-- clsBusLogic.ArbitrageAndBalanceHistory GetBSEGroupWiseCashQtyDetails (mdlReq_MoreReports.LedBalHistoryAndPosnLimits): the login's clients' positions in a BSE scrip.
CREATE PROCEDURE dbo.PROC_BSEGroupWiseCashQtyDetails
    @ScripCode varchar(20), @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, BranchID, ScripCode, SymbolSeries, BOD, Rate, BuyQty, BuyAvgRate AS BuyAvgPrice, SellQty, SellAvgRate AS SellAvgPrice, LastRate, NetQty
    FROM dbo.vwPositionRows WHERE Exch = 'B' AND ExchType = 'C' AND ScripCode = @ScripCode AND dbo.LoginSeesClient(@LoginID, BranchID) = 1
    ORDER BY ClientCode
END
GO
IF OBJECT_ID('dbo.vwCrossTrades') IS NOT NULL DROP VIEW dbo.vwCrossTrades
GO
-- Cross trades: a trade whose other side (same exchange trade number, scrip and segment) is a client of the broker
-- (another one, or the same: a self trade); each pair once, from its buy side, with the seller's fields under O*.
CREATE VIEW dbo.vwCrossTrades AS
SELECT B.BranchId, B.ClientCode AS Clientcode, ISNULL(CB.ClientName, '') AS ClientName, B.Exch, B.ExchType,
       CASE WHEN B.Exch = 'B' THEN 'BSE' WHEN B.Exch = 'M' THEN 'MCX' WHEN B.ExchType = 'X' THEN 'NCDEX' ELSE 'NSE' END AS Exchange, B.ScripCode,
       B.ScripCodeNse AS ScripCodeNSE, B.SymbolSeries, B.Buysell AS BuySell, B.TradeQty, B.TrdPrice, B.OrderNo, B.TradeNo, B.Ordertime AS TradeTime,
       B.Ordertime AS OrderTime, S.BranchId AS OBranchId, S.ClientCode AS OClientcode, ISNULL(CS.ClientName, '') AS OClientName, S.OrderNo AS OOrderNo,
       S.Ordertime AS OOrderTime, B.TerminalID, S.TerminalID AS OTerminalID, B.Series AS BSEGroup, B.TerminalID AS NNFCode, S.TerminalID AS ONNFCode,
       ISNULL(E.ExchQty, 0) AS ExchQty, CASE WHEN E.ExchQty > 0 THEN B.TradeQty * 100.0 / E.ExchQty ELSE 0 END AS Percentage
FROM dbo.vwTradeRows B
INNER JOIN dbo.vwTradeRows S ON S.TradeNo = B.TradeNo AND S.Exch = B.Exch AND S.ExchType = B.ExchType AND S.ScripCode = B.ScripCode AND S.BS = 'S'
LEFT JOIN dbo.CUSTOMERMASTER CB ON CB.ClientCode = B.ClientCode
LEFT JOIN dbo.CUSTOMERMASTER CS ON CS.ClientCode = S.ClientCode
LEFT JOIN dbo.ExchScripStats E ON E.Exch = B.Exch AND E.Symbol = B.ScripCodeNse
WHERE B.BS = 'B' AND B.TradeNo <> '0'
GO
IF OBJECT_ID('dbo.PROC_CrossTrades') IS NOT NULL DROP PROCEDURE dbo.PROC_CrossTrades
GO
-- clsBusLogic.MarketPositionAndCrossTrades GetCrossTradesData (mdlReq_MoreReports.MarketPosnAndCrossTrades): the equity cross trades of the login's clients; @Type C cash,
-- F F&O, '' both; @Filter a client code, @BranchFilter a branch ('' or 0 all).
CREATE PROCEDURE dbo.PROC_CrossTrades
    @Type varchar(10) = '', @LoginID varchar(20) = '', @Filter varchar(20) = '', @BranchFilter varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwCrossTrades
    WHERE Exch IN ('N', 'B') AND ExchType IN ('C', 'D') AND (@Type NOT IN ('C', 'F') OR (@Type = 'C' AND ExchType = 'C') OR (@Type = 'F' AND ExchType = 'D'))
      AND (@Filter IN ('', '0') OR Clientcode = @Filter OR OClientcode = @Filter) AND (@BranchFilter IN ('', '0') OR BranchId = @BranchFilter OR OBranchId = @BranchFilter)
      AND dbo.LoginSeesClient(@LoginID, BranchId) = 1 AND Clientcode <> OClientcode
    ORDER BY TradeTime
END
GO
IF OBJECT_ID('dbo.PROC_CommCrossTrades') IS NOT NULL DROP PROCEDURE dbo.PROC_CommCrossTrades
GO
-- clsBusLogic.MarketPositionAndCrossTrades GetCommCrossTradesData (mdlReq_MoreReports.CrossTradesAndOpenInterest): the commodity cross trades (MCX, NCDEX) of the login's
-- clients; @Type MCX or NCDEX, '' both; @Filter a client code.
CREATE PROCEDURE dbo.PROC_CommCrossTrades
    @Type varchar(10) = '', @LoginID varchar(20) = '', @Filter varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwCrossTrades
    WHERE (Exch = 'M' OR ExchType = 'X') AND (@Type = '' OR Exchange = @Type) AND (@Filter IN ('', '0') OR Clientcode = @Filter OR OClientcode = @Filter)
      AND dbo.LoginSeesClient(@LoginID, BranchId) = 1 AND Clientcode <> OClientcode
    ORDER BY TradeTime
END
GO
IF OBJECT_ID('dbo.PROC_CurrCrossTrades') IS NOT NULL DROP PROCEDURE dbo.PROC_CurrCrossTrades
GO
-- clsBusLogic.MarketPositionAndCrossTrades GetCurrCrossTradesData (mdlReq_MoreReports.CrossTradesAndOpenInterest): the currency cross trades of the login's clients (@Type
-- CurrCT: between two clients; CurrST, which the data layer calls Self: a client's own buy and sell).
CREATE PROCEDURE dbo.PROC_CurrCrossTrades
    @Type varchar(10) = '', @LoginID varchar(20) = '', @Filter varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwCrossTrades
    WHERE ExchType = 'U' AND (@Filter IN ('', '0') OR Clientcode = @Filter OR OClientcode = @Filter) AND dbo.LoginSeesClient(@LoginID, BranchId) = 1
      AND CASE WHEN Clientcode = OClientcode THEN 'CurrST' ELSE 'CurrCT' END = CASE WHEN @Type = 'CurrST' THEN 'CurrST' ELSE 'CurrCT' END
    ORDER BY TradeTime
END
GO
IF OBJECT_ID('dbo.Proc_GetBulkDeal') IS NOT NULL DROP PROCEDURE dbo.Proc_GetBulkDeal
GO
-- clsBusLogic.MarketPositionAndCrossTrades GetBulkDeal (mdlReq_MoreReports.MarketPosnAndCrossTrades): a client's day's bought or sold quantity of a cash scrip that
-- reaches half a percent of the exchange's traded quantity (a bulk deal), for the clients the login (@BranchCode) sees.
CREATE PROCEDURE dbo.Proc_GetBulkDeal
    @BranchCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT T.ClientCode AS Clientcode, MAX(T.BranchId) AS BranchId, CASE WHEN T.Exch = 'B' THEN 'BSE' ELSE 'NSE' END AS Exchange,
           MAX(T.Ordertime) AS DealDate, MAX(T.ScripCode) AS ScripCode, T.ScripCodeNse AS ScripName, T.Buysell AS BuySell,
           SUM(T.Value) / SUM(T.TradeQty) AS TrdPrice, SUM(T.TradeQty) AS TradeQty
    FROM dbo.vwTradeRows T INNER JOIN dbo.ExchScripStats E ON E.Exch = T.Exch AND E.Symbol = T.ScripCodeNse
    WHERE T.ExchType = 'C' AND dbo.LoginSeesClient(@BranchCode, T.BranchId) = 1
    GROUP BY T.ClientCode, T.Exch, T.ScripCodeNse, T.Buysell
    HAVING SUM(T.TradeQty) * 200 >= MAX(E.ExchQty) AND MAX(E.ExchQty) > 0
    ORDER BY T.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_CirCuit') IS NOT NULL DROP PROCEDURE dbo.PROC_CirCuit
GO
-- clsBusLogic.OpenInterestAndCircuits GetCircuitObservationData (mdlReq_MoreReports.CircuitObservation): cash scrips whose move since the previous close
-- (CurrPercentage) comes within @percent points of their circuit band (LowerCIR/UpperCIR of the scrip master);
-- @Myscrips 1 only scrips the clients hold or traded, @BSE/@NSE the exchanges; the clients' quantities, booked and
-- open M2M. @Filter1 stays unread: neither the server nor the data layer says which rows its number picks.
CREATE PROCEDURE dbo.PROC_CirCuit
    @Myscrips int = 0, @BSE int = 1, @NSE int = 1, @Filter1 int = 0, @percent int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT CASE WHEN S.Exch = 'N' THEN S.Name ELSE '' END AS NSEScripName, CASE WHEN S.Exch = 'B' THEN S.Name ELSE '' END AS BSEScripName,
           S.Name AS SymbolSeries, ISNULL(S.Series, '') AS Series, S.Exch AS ExchType,
           CASE WHEN S.LastRate >= S.PreviousClose THEN 'Upper Circuit' ELSE 'Lower Circuit' END AS Observation,
           (S.LastRate - S.PreviousClose) * 100 / S.PreviousClose AS CurrPercentage,
           CASE WHEN S.LastRate >= S.PreviousClose THEN (S.UpperCIR - S.PreviousClose) * 100 / S.PreviousClose
                ELSE (S.LowerCIR - S.PreviousClose) * 100 / S.PreviousClose END AS CircuitPercentage,
           S.LastRate AS LTP, CASE WHEN S.Exch = 'B' THEN ISNULL(E.ExchQty, 0) ELSE 0 END AS ExchQtyBSE, CASE WHEN S.Exch = 'N' THEN ISNULL(E.ExchQty, 0) ELSE 0 END AS ExchQtyNSE,
           ISNULL((SELECT SUM(P.BuyQty + P.SellQty) FROM dbo.vwPositionRows P WHERE P.Exch = S.Exch AND P.ExchType = 'C' AND P.Symbol = S.Name), 0) AS TotalTradeQty,
           ISNULL((SELECT SUM(P.Booked) FROM dbo.vwPositionRows P WHERE P.Exch = S.Exch AND P.ExchType = 'C' AND P.Symbol = S.Name), 0) AS BKDPL,
           ISNULL((SELECT SUM(P.MTM) FROM dbo.vwPositionRows P WHERE P.Exch = S.Exch AND P.ExchType = 'C' AND P.Symbol = S.Name), 0) AS M2M,
           ISNULL((SELECT COUNT(DISTINCT P.ClientCode) FROM dbo.vwPositionRows P WHERE P.Exch = S.Exch AND P.ExchType = 'C' AND P.Symbol = S.Name), 0) AS NoOfClients,
           0 AS Haircut
    FROM dbo.ScripMaster S LEFT JOIN dbo.ExchScripStats E ON E.Exch = S.Exch AND E.Symbol = S.Name
    WHERE S.ExchType = 'C' AND S.PreviousClose > 0 AND S.UpperCIR > 0 AND ((S.Exch = 'B' AND @BSE <> 0) OR (S.Exch = 'N' AND @NSE <> 0))
      AND ABS(CASE WHEN S.LastRate >= S.PreviousClose THEN S.UpperCIR - S.LastRate ELSE S.LastRate - S.LowerCIR END) * 100 / S.PreviousClose <= @percent
      AND (@Myscrips = 0 OR EXISTS (SELECT 1 FROM dbo.vwPositionLegs P WHERE P.Exch = S.Exch AND P.ExchType = 'C' AND P.Symbol = S.Name))
    ORDER BY S.Name
END
GO
IF OBJECT_ID('dbo.Proc_CircuitObservationDetails') IS NOT NULL DROP PROCEDURE dbo.Proc_CircuitObservationDetails
GO
-- clsBusLogic.ScripQtyAndAnalysis GetCircuitObservationDetails (mdlReq_MoreReports.CircuitObservation): the login's clients' positions in the scrip.
-- @Filter1 stays unread: as in PROC_CirCuit, nothing says which rows its number picks.
CREATE PROCEDURE dbo.Proc_CircuitObservationDetails
    @SymbolSeries varchar(50), @LoginID varchar(20), @Filter1 int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, BranchID, ScripCode, ScripCodeNSE, Exchange, SymbolSeries, BOD, Rate, BuyQty, BuyAvgRate, SellQty, SellAvgRate, LastRate, NetQty,
           Booked, MTM AS M2M
    FROM dbo.vwPositionRows WHERE ExchType = 'C' AND Symbol = @SymbolSeries AND dbo.LoginSeesClient(@LoginID, BranchID) = 1
    ORDER BY ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_CirCuitObservationII') IS NOT NULL DROP PROCEDURE dbo.PROC_CirCuitObservationII
GO
-- clsBusLogic.OpenInterestAndCircuits GetCircuitObservationIIData (mdlReq_MoreReports.CircuitObservation): the cash scrips the login's clients hold or traded
-- that moved @CirCuitPerC percent or more (@CircuitPerCBy 0 either way, 1 up, 2 down) since the previous close;
-- @LongShort 1 long, 2 short positions; @Holding 1 only open positions.
CREATE PROCEDURE dbo.PROC_CirCuitObservationII
    @LoginID varchar(20), @CircuitPerCBy int = 0, @CirCuitPerC int = 0, @LongShort int = 0, @Holding int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT MAX(P.ScripCode) AS ScripCode, P.Symbol AS ScripCodeNSE, P.Symbol AS SymbolSeries, MAX(P.Series) AS GrpSeries, P.Exch AS ExchType,
           (MAX(S.LastRate) - MAX(S.PreviousClose)) * 100 / MAX(S.PreviousClose) AS CurrentPerC, ISNULL(MAX(E.ExchQty), 0) AS ExchQty,
           SUM(P.BuyQty + P.SellQty) AS TradedQty, SUM(P.Turnover) AS TurnOver, SUM(P.Booked + P.MTM) AS BkdM2M, MAX(S.LastRate) AS LTP
    FROM dbo.vwPositionRows P
    INNER JOIN dbo.ScripMaster S ON S.Exch = P.Exch AND S.ExchType = 'C' AND S.Name = P.Symbol AND S.PreviousClose > 0
    LEFT JOIN dbo.ExchScripStats E ON E.Exch = P.Exch AND E.Symbol = P.Symbol
    WHERE P.ExchType = 'C' AND dbo.LoginSeesClient(@LoginID, P.BranchID) = 1
      AND (@LongShort = 0 OR (@LongShort = 1 AND P.NetQty > 0) OR (@LongShort = 2 AND P.NetQty < 0)) AND (@Holding <> 1 OR P.NetQty <> 0)
    GROUP BY P.Exch, P.Symbol
    HAVING (@CircuitPerCBy IN (0, 1) AND (MAX(S.LastRate) - MAX(S.PreviousClose)) * 100 / MAX(S.PreviousClose) >= @CirCuitPerC)
        OR (@CircuitPerCBy IN (0, 2) AND (MAX(S.PreviousClose) - MAX(S.LastRate)) * 100 / MAX(S.PreviousClose) >= @CirCuitPerC)
    ORDER BY P.Symbol
END
GO
IF OBJECT_ID('dbo.PROC_CirCuitObservationIIDetails') IS NOT NULL DROP PROCEDURE dbo.PROC_CirCuitObservationIIDetails
GO
-- clsBusLogic.OpenInterestAndCircuits GetCircuitObservationIIDetails (mdlReq_MoreReports.CircuitObservation): the login's clients' positions in the scrip with
-- their ledger, holdings, the scrip's weight in them and how far ledger and holdings cover the position; the scrip only
-- when it moved @CirCuitPerC percent (@CircuitPerCBy as in PROC_CirCuitObservationII).
CREATE PROCEDURE dbo.PROC_CirCuitObservationIIDetails
    @LoginID varchar(20), @NSEScripCode varchar(50), @CirCuitPerC varchar(10) = '', @CircuitPerCBy int = 0, @Holding int = 0, @LongShort int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.ClientCode, P.ScripCode, P.ScripCodeNSE, P.Exchange, P.SymbolSeries, P.Series AS GrpSeries, P.BOD, P.Rate, P.BuyQty, P.BuyAvgRate, P.SellQty,
           P.SellAvgRate, P.LastRate, ISNULL(L.LedgerBal, 0) AS LedBal,
           ISNULL((SELECT SUM(H.TotalValue) FROM dbo.vwHolding H WHERE H.ClientCode = P.ClientCode), 0) AS StockValue,
           CASE WHEN ISNULL((SELECT SUM(H.TotalValue) FROM dbo.vwHolding H WHERE H.ClientCode = P.ClientCode), 0) > 0
                THEN ISNULL((SELECT SUM(H.TotalValue) FROM dbo.vwHolding H WHERE H.ClientCode = P.ClientCode AND H.Symbol = P.Symbol), 0) * 100
                     / (SELECT SUM(H.TotalValue) FROM dbo.vwHolding H WHERE H.ClientCode = P.ClientCode) ELSE 0 END AS WeightagePerOfScrip,
           CASE WHEN P.NetValue <> 0 THEN (ISNULL(L.LedgerBal, 0) + ISNULL((SELECT SUM(H.TotalValueAHC) FROM dbo.vwHolding H WHERE H.ClientCode = P.ClientCode), 0)) * 100 / ABS(P.NetValue) ELSE 0 END AS CoverDebtAmtPerc,
           ISNULL(L.LedgerBal, 0) + P.MTM AS NetAvailableBalance,
           ISNULL((SELECT SUM(H.TotalValue) FROM dbo.vwHolding H WHERE H.ClientCode = P.ClientCode AND H.Symbol <> P.Symbol), 0) AS OthScripsVal,
           0 AS SMS, CASE WHEN ISNULL(L.LedgerBal, 0) + P.MTM < 0 THEN 'Debit' ELSE 'Credit' END AS Status
    FROM dbo.vwPositionRows P LEFT JOIN dbo.LedgerBalance L ON L.ClientCode = P.ClientCode
    WHERE P.ExchType = 'C' AND P.Symbol = @NSEScripCode AND dbo.LoginSeesClient(@LoginID, P.BranchID) = 1
      AND (@LongShort = 0 OR (@LongShort = 1 AND P.NetQty > 0) OR (@LongShort = 2 AND P.NetQty < 0)) AND (@Holding <> 1 OR P.NetQty <> 0)
      AND EXISTS (SELECT 1 FROM dbo.ScripMaster S WHERE S.Exch = P.Exch AND S.ExchType = 'C' AND S.Name = P.Symbol AND S.PreviousClose > 0
                  AND ((@CircuitPerCBy IN (0, 1) AND (S.LastRate - S.PreviousClose) * 100 / S.PreviousClose >= CONVERT(float, ISNULL(NULLIF(@CirCuitPerC, ''), '0')))
                    OR (@CircuitPerCBy IN (0, 2) AND (S.PreviousClose - S.LastRate) * 100 / S.PreviousClose >= CONVERT(float, ISNULL(NULLIF(@CirCuitPerC, ''), '0')))))
    ORDER BY P.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_OurMktPosition') IS NOT NULL DROP PROCEDURE dbo.Proc_OurMktPosition
GO
-- clsBusLogic.MarketPositionAndCrossTrades GetOurMktPosition (mdlReq_MoreReports.MarketPosnAndCrossTrades): per equity scrip of the clients the login (@BranchCode) sees
-- the bought, sold and gross value, the exposure, booked and open M2M and the broker's share of the exchange's traded
-- quantity; @sType C cash, F F&O, '' both.
CREATE PROCEDURE dbo.Proc_OurMktPosition
    @sType varchar(10) = '', @BranchCode varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT MAX(P.Exchange) AS Exchange, MAX(P.ScripCode) AS ScripCode, P.Symbol AS ScripCodeNSE, P.Symbol AS SymbolSeries, SUM(P.BuyValue) AS Bought,
           SUM(P.SellValue) AS Sold, SUM(P.Turnover) AS Gross, SUM(ABS(P.NetValue)) AS Exposure, SUM(P.Booked) AS Booked, SUM(P.MTM) AS M2MPl,
           SUM(P.BuyQty + P.SellQty) AS OurQty, ISNULL(MAX(E.ExchQty), 0) AS ExchQty,
           CASE WHEN MAX(E.ExchQty) > 0 THEN SUM(P.BuyQty + P.SellQty) * 100.0 / MAX(E.ExchQty) ELSE 0 END AS PerCen, 0 AS Atchk
    FROM dbo.vwPositionRows P LEFT JOIN dbo.ExchScripStats E ON E.Exch = P.Exch AND E.Symbol = P.Symbol
    WHERE P.Exch IN ('N', 'B') AND P.ExchType IN ('C', 'D') AND dbo.LoginSeesClient(@BranchCode, P.BranchID) = 1
      AND (@sType NOT IN ('C', 'F') OR (@sType = 'C' AND P.ExchType = 'C') OR (@sType = 'F' AND P.ExchType = 'D'))
    GROUP BY P.Exch, P.Symbol ORDER BY P.Symbol
END
GO
IF OBJECT_ID('dbo.PROC_OurMktPositionComm') IS NOT NULL DROP PROCEDURE dbo.PROC_OurMktPositionComm
GO
-- clsBusLogic.MarketPositionAndCrossTrades GetOurMktPositionComm (mdlReq_MoreReports.MarketPosnAndCrossTrades): Proc_OurMktPosition for the commodities (@sType MCX or
-- NCDEX, '' both).
CREATE PROCEDURE dbo.PROC_OurMktPositionComm
    @sType varchar(10) = '', @BranchCode varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT MAX(P.Exchange) AS Exchange, MAX(P.ScripCode) AS ScripCode, P.Symbol AS SymbolSeries, SUM(P.BuyValue) AS Bought, SUM(P.SellValue) AS Sold,
           SUM(P.Turnover) AS Gross, SUM(ABS(P.NetValue)) AS Exposure, SUM(P.Booked) AS Booked, SUM(P.MTM) AS M2MPl, SUM(P.BuyQty + P.SellQty) AS OurQty,
           ISNULL(MAX(E.ExchQty), 0) AS ExchQty, CASE WHEN MAX(E.ExchQty) > 0 THEN SUM(P.BuyQty + P.SellQty) * 100.0 / MAX(E.ExchQty) ELSE 0 END AS PerCen, 0 AS Atchk
    FROM dbo.vwPositionRows P LEFT JOIN dbo.ExchScripStats E ON E.Exch = P.Exch AND E.Symbol = P.Symbol
    WHERE (P.Exch = 'M' OR P.ExchType = 'X') AND (@sType = '' OR P.Exchange = @sType) AND dbo.LoginSeesClient(@BranchCode, P.BranchID) = 1
    GROUP BY P.Exch, P.Symbol ORDER BY P.Symbol
END
GO
IF OBJECT_ID('dbo.PROC_Stake') IS NOT NULL DROP PROCEDURE dbo.PROC_Stake
GO
-- clsBusLogic.MarketPositionAndCrossTrades GetStakeData (mdlReq_MoreReports.CrossTradesAndOpenInterest): per client of the login and cash scrip its open quantity as a share
-- of the exchange's traded quantity, its value at the last rate and the client's ledger.
CREATE PROCEDURE dbo.PROC_Stake
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.ClientCode, P.BranchID, P.BranchID AS BranchName, P.Exchange, P.ScripCode, P.ScripCodeNSE, P.NetQty AS OurQty, ISNULL(E.ExchQty, 0) AS ExchQty,
           CASE WHEN E.ExchQty > 0 THEN ABS(P.NetQty) * 100.0 / E.ExchQty ELSE 0 END AS PerCen, P.Series AS BSEGroup, P.LastRate,
           P.NetValue AS TradeValueOnLTP, ISNULL(L.LedgerBal, 0) AS LedBal, 0 AS ImpactCost
    FROM dbo.vwPositionRows P LEFT JOIN dbo.ExchScripStats E ON E.Exch = P.Exch AND E.Symbol = P.Symbol
    LEFT JOIN dbo.LedgerBalance L ON L.ClientCode = P.ClientCode
    WHERE P.ExchType = 'C' AND P.NetQty <> 0 AND dbo.LoginSeesClient(@LoginID, P.BranchID) = 1
    ORDER BY P.ClientCode, P.Symbol
END
GO
IF OBJECT_ID('dbo.Proc_LongShort') IS NOT NULL DROP PROCEDURE dbo.Proc_LongShort
GO
-- clsBusLogic.MarginCalcAndShortfall GetLongShortReport (mdlReq_MoreReports): per client of the login (@BranchCode) its long and short
-- futures, calls and puts in quantity and value; @Expiry one expiry (0 all), @ContractType one underlying when
-- @ContractWise (the request's DataWithZero) is 1, else every underlying.
CREATE PROCEDURE dbo.Proc_LongShort
    @BranchCode varchar(20), @Expiry bigint = 0, @ContractWise int = 0, @ContractType varchar(50) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode,
           SUM(CASE WHEN OptionType = '' AND NetQty > 0 THEN NetQty ELSE 0 END) AS LongFutures, SUM(CASE WHEN OptionType LIKE 'C%' AND NetQty > 0 THEN NetQty ELSE 0 END) AS LongCall,
           SUM(CASE WHEN OptionType = '' AND NetQty < 0 THEN -NetQty ELSE 0 END) AS ShortFutures, SUM(CASE WHEN OptionType LIKE 'C%' AND NetQty < 0 THEN -NetQty ELSE 0 END) AS ShortCall,
           SUM(CASE WHEN OptionType LIKE 'P%' AND NetQty > 0 THEN NetQty ELSE 0 END) AS LongPut, SUM(CASE WHEN OptionType LIKE 'P%' AND NetQty < 0 THEN -NetQty ELSE 0 END) AS ShortPut,
           SUM(NetQty) AS Net,
           SUM(CASE WHEN OptionType = '' AND NetQty > 0 THEN NetValue ELSE 0 END) AS LongFuturesAmt, SUM(CASE WHEN OptionType LIKE 'C%' AND NetQty > 0 THEN NetValue ELSE 0 END) AS LongCall1,
           SUM(CASE WHEN OptionType = '' AND NetQty < 0 THEN -NetValue ELSE 0 END) AS ShortFuturesAmt, SUM(CASE WHEN OptionType LIKE 'C%' AND NetQty < 0 THEN -NetValue ELSE 0 END) AS ShortCall1,
           SUM(CASE WHEN OptionType LIKE 'P%' AND NetQty > 0 THEN NetValue ELSE 0 END) AS LongPutAmt, SUM(CASE WHEN OptionType LIKE 'P%' AND NetQty < 0 THEN -NetValue ELSE 0 END) AS ShortPutAmt,
           SUM(NetValue) AS NetAmt, 1 AS NoofClients
    FROM dbo.vwPositionRows
    WHERE ExchType = 'D' AND (@Expiry = 0 OR Expiry = @Expiry) AND (@ContractWise <> 1 OR Symbol = @ContractType) AND dbo.LoginSeesClient(@BranchCode, BranchID) = 1
    GROUP BY ClientCode ORDER BY ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_LongShortScrip') IS NOT NULL DROP PROCEDURE dbo.Proc_LongShortScrip
GO
-- clsBusLogic.MarketPositionAndCrossTrades GetLongShortScripReport (mdlReq_MoreReports): Proc_LongShort per underlying, with its number of clients
-- (@ContractWise 1: the underlying @ContractType alone).
CREATE PROCEDURE dbo.Proc_LongShortScrip
    @LoginID varchar(20), @Expiry bigint = 0, @ContractWise int = 0, @ContractType varchar(50) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT Symbol AS ScripCodeNse,
           SUM(CASE WHEN OptionType = '' AND NetQty > 0 THEN NetQty ELSE 0 END) AS LongFutures, SUM(CASE WHEN OptionType LIKE 'C%' AND NetQty > 0 THEN NetQty ELSE 0 END) AS LongCall,
           SUM(CASE WHEN OptionType = '' AND NetQty < 0 THEN -NetQty ELSE 0 END) AS ShortFutures, SUM(CASE WHEN OptionType LIKE 'C%' AND NetQty < 0 THEN -NetQty ELSE 0 END) AS ShortCall,
           SUM(CASE WHEN OptionType LIKE 'P%' AND NetQty > 0 THEN NetQty ELSE 0 END) AS LongPut, SUM(CASE WHEN OptionType LIKE 'P%' AND NetQty < 0 THEN -NetQty ELSE 0 END) AS ShortPut,
           SUM(NetQty) AS Net, COUNT(DISTINCT ClientCode) AS NoofClients
    FROM dbo.vwPositionRows
    WHERE ExchType = 'D' AND (@Expiry = 0 OR Expiry = @Expiry) AND (@ContractWise <> 1 OR Symbol = @ContractType) AND dbo.LoginSeesClient(@LoginID, BranchID) = 1
    GROUP BY Symbol ORDER BY Symbol
END
GO
IF OBJECT_ID('dbo.PROC_NakedshortCash') IS NOT NULL DROP PROCEDURE dbo.PROC_NakedshortCash
GO
-- clsBusLogic.MarketStatistics GetNakedShortCashData (mdlReq_MoreReports.NakedShortAndPledgeReports): the login's clients' cash positions sold short beyond
-- their holdings, with their ledger, the short as a percent of the traded quantity, the scrip's circuit band and the
-- client's F&O position in the underlying; @IsBOD 1 counts the BOD in.
CREATE PROCEDURE dbo.PROC_NakedshortCash
    @LoginID varchar(20), @IsBOD smallint = 1
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.BranchID, P.BranchID AS BranchName, P.ClientCode, P.ClientName, ISNULL(L.LedgerBal, 0) AS LedBal, P.ScripCode, P.ScripCodeNSE, P.SymbolSeries,
           P.BOD, P.Rate, P.BuyQty, P.BuyAvgRate, P.BuyValue, P.SellQty, P.SellAvgRate, P.SellValue, P.LastRate,
           CASE WHEN P.Exch = 'B' THEN P.DayNetQty ELSE 0 END AS BSE, CASE WHEN P.Exch = 'N' THEN P.DayNetQty ELSE 0 END AS NSE,
           CASE WHEN @IsBOD = 1 THEN P.NetQty ELSE P.DayNetQty END AS NetQty,
           CASE WHEN P.SellQty <> 0 THEN -(CASE WHEN @IsBOD = 1 THEN P.NetQty ELSE P.DayNetQty END) * 100.0 / P.SellQty ELSE 0 END AS Perc,
           ISNULL((SELECT MAX(S.LowerCIR) FROM dbo.ScripMaster S WHERE S.Exch = P.Exch AND S.ExchType = 'C' AND S.Name = P.Symbol), 0) AS CircuitLimit,
           ISNULL((SELECT SUM(F.NetQty) FROM dbo.vwClientPosition F WHERE F.ClientCode = P.ClientCode AND F.Symbol = P.Symbol AND F.ExchType = 'D'), 0) AS FNOAvlb
    FROM dbo.vwPositionRows P LEFT JOIN dbo.LedgerBalance L ON L.ClientCode = P.ClientCode
    WHERE P.ExchType = 'C' AND dbo.LoginSeesClient(@LoginID, P.BranchID) = 1
      AND (CASE WHEN @IsBOD = 1 THEN P.NetQty ELSE P.DayNetQty END)
          + ISNULL((SELECT SUM(H.DP + H.BEN + H.COLL) FROM dbo.ClientHolding H WHERE H.ClientCode = P.ClientCode AND H.Symbol = P.Symbol), 0) < 0
    ORDER BY P.ClientCode, P.Symbol
END
GO
IF OBJECT_ID('dbo.PROC_NakedshortFNO') IS NOT NULL DROP PROCEDURE dbo.PROC_NakedshortFNO
GO
-- clsBusLogic.MarketStatistics GetNakedShortFNOData (mdlReq_MoreReports.NakedShortAndPledgeReports): the login's clients' short F&O positions (@LongShort 1
-- long instead) in an underlying (@ScripName, '' all) and, with @ExpiryOption 1, one expiry (@Expiry; as
-- Proc_InTheMoneyOutTheMoney); @ContractType 1 futures, 2 options.
CREATE PROCEDURE dbo.PROC_NakedshortFNO
    @LoginID varchar(20), @ScripName varchar(50) = '', @Expiry bigint = 0, @ContractType int = 0, @LongShort int = 0, @ExpiryOption int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.BranchID, P.BranchID AS BranchName, P.ClientCode, P.ClientName, ISNULL(L.LedgerBal, 0) AS LedBal, P.ScripCodeNSE, P.SymbolSeries, P.BOD, P.Rate,
           P.BuyQty, P.BuyAvgRate, P.BuyValue, P.SellQty, P.SellAvgRate, P.SellValue, P.LastRate, P.NetQty
    FROM dbo.vwPositionRows P LEFT JOIN dbo.LedgerBalance L ON L.ClientCode = P.ClientCode
    WHERE P.ExchType = 'D' AND (@ScripName = '' OR P.Symbol = @ScripName) AND (@ExpiryOption <> 1 OR P.Expiry = @Expiry)
      AND (@ContractType = 0 OR (@ContractType = 1 AND P.OptionType = '') OR (@ContractType = 2 AND P.OptionType <> ''))
      AND ((@LongShort = 1 AND P.NetQty > 0) OR (@LongShort <> 1 AND P.NetQty < 0)) AND dbo.LoginSeesClient(@LoginID, P.BranchID) = 1
    ORDER BY P.ClientCode, P.Symbol
END
GO
IF OBJECT_ID('dbo.PROC_ScripWiseopenInterest') IS NOT NULL DROP PROCEDURE dbo.PROC_ScripWiseopenInterest
GO
-- clsBusLogic.OpenInterestAndCircuits GetScripWiseOpenInterestData (mdlReq_MoreReports.CrossTradesAndOpenInterest): per F&O underlying the login's clients' open
-- quantity (BrokerOI) against the exchange's open interest now and the day before, its change and share, and the price
-- change; @ContractType 1 futures, 2 options; @ShowAll 0 only underlyings the clients hold.
CREATE PROCEDURE dbo.PROC_ScripWiseopenInterest
    @LoginID varchar(20), @Expiry bigint = 0, @ContractType int = 0, @ShowAll bit = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.Symbol AS NSEScripCode, P.Symbol AS SymbolSeries, SUM(ABS(P.NetQty)) AS BrokerOI, ISNULL(MAX(E.PrevOI), 0) AS PreviousOI,
           ISNULL(MAX(E.OpenInterest), 0) AS CurrentOI, ISNULL(MAX(E.OpenInterest) - MAX(E.PrevOI), 0) AS INCDEC,
           CASE WHEN MAX(E.OpenInterest) > 0 THEN SUM(ABS(P.NetQty)) * 100.0 / MAX(E.OpenInterest) ELSE 0 END AS OIPERC, MAX(P.LastRate) AS LTP,
           CASE WHEN MAX(P.Rate) > 0 THEN (MAX(P.LastRate) - MAX(P.Rate)) * 100 / MAX(P.Rate) ELSE 0 END AS ChgPerc
    FROM dbo.vwPositionRows P LEFT JOIN dbo.ExchScripStats E ON E.Exch = P.Exch AND E.Symbol = P.Symbol
    WHERE P.ExchType = 'D' AND (@Expiry = 0 OR P.Expiry = @Expiry)
      AND (@ContractType = 0 OR (@ContractType = 1 AND P.OptionType = '') OR (@ContractType = 2 AND P.OptionType <> ''))
      AND dbo.LoginSeesClient(@LoginID, P.BranchID) = 1
    GROUP BY P.Symbol HAVING @ShowAll = 1 OR SUM(ABS(P.NetQty)) <> 0 ORDER BY P.Symbol
END
GO
IF OBJECT_ID('dbo.PROC_ScripWiseopenInterestDetails') IS NOT NULL DROP PROCEDURE dbo.PROC_ScripWiseopenInterestDetails
GO
-- clsBusLogic.OpenInterestAndCircuits GetScripWiseOpenInterestDetailsData (mdlReq_MoreReports.BanScrips): the login's clients' contracts in the underlying.
CREATE PROCEDURE dbo.PROC_ScripWiseopenInterestDetails
    @ScripName varchar(50), @LoginID varchar(20), @Expiry bigint = 0, @ContractType int = 0, @ShowAll bit = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, ScripCodeNSE, SymbolSeries, BOD, Rate, BuyQty, BuyAvgRate, SellQty, SellAvgRate, LastRate, SPANMgn, ExposureMgn
    FROM dbo.vwPositionRows
    WHERE ExchType = 'D' AND Symbol = @ScripName AND (@Expiry = 0 OR Expiry = @Expiry)
      AND (@ContractType = 0 OR (@ContractType = 1 AND OptionType = '') OR (@ContractType = 2 AND OptionType <> ''))
      AND (@ShowAll = 1 OR NetQty <> 0) AND dbo.LoginSeesClient(@LoginID, BranchID) = 1
    ORDER BY ClientCode, Expiry, StrikePrice
END
GO
IF OBJECT_ID('dbo.Proc_OpenInterest') IS NOT NULL DROP PROCEDURE dbo.Proc_OpenInterest
GO
-- clsBusLogic.OpenInterestAndCircuits GetOpenInterestData: per F&O underlying the clients' open quantity against the exchange's open interest.
CREATE PROCEDURE dbo.Proc_OpenInterest
AS
EXEC dbo.PROC_ScripWiseopenInterest '', 0, 0, 0
GO
IF OBJECT_ID('dbo.Proc_OpenInterestComm') IS NOT NULL DROP PROCEDURE dbo.Proc_OpenInterestComm
GO
-- clsBusLogic.WelvinorAndDorlalixReports GetCommOpenInterest, clsBusLogic.TradeApprovalsAndOIV GetCombinedTMOIV (mdlReq_MoreReports.SquareOffAndPledgeReports, mdlReq_xHawkEye.OnlineMonitorAndOI): per
-- commodity the open quantity of the login's clients (of one trading member, @TMCode) against the exchange's open
-- interest and the member's limit.
CREATE PROCEDURE dbo.Proc_OpenInterestComm
    @LoginID varchar(20) = '', @TMCode varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.Exchange, P.Symbol AS ScripName, SUM(ABS(P.NetQty)) AS OpenQty, ISNULL(MAX(E.OpenInterest), 0) AS OpenInterest,
           CASE WHEN MAX(E.OpenInterest) > 0 THEN SUM(ABS(P.NetQty)) * 100.0 / MAX(E.OpenInterest) ELSE 0 END AS OIPerc,
           ISNULL(MAX(M.FOLimitQty), 0) AS LimitQty
    FROM dbo.vwPositionRows P LEFT JOIN dbo.ExchScripStats E ON E.Exch = P.Exch AND E.Symbol = P.Symbol
    LEFT JOIN dbo.MarketWidePosnLimit M ON M.Symbol = P.Symbol
    LEFT JOIN dbo.CUSTOMERMASTER C ON C.ClientCode = P.ClientCode
    WHERE (P.Exch = 'M' OR P.ExchType = 'X') AND (@TMCode = '' OR ISNULL(C.SubBrokerCode, '') = @TMCode) AND dbo.LoginSeesClient(@LoginID, P.BranchID) = 1
    GROUP BY P.Exchange, P.Symbol ORDER BY P.Exchange, P.Symbol
END
GO
IF OBJECT_ID('dbo.Proc_CurrencyClientWisePosnLimit') IS NOT NULL DROP PROCEDURE dbo.Proc_CurrencyClientWisePosnLimit
GO
-- clsBusLogic.PositionLimitsAndSummaries CurrGetClientWisePositionLimit (mdlReq_MoreReports.LedBalHistoryAndPosnLimits): per client of the login and currency
-- underlying its open quantity against the client limit (MarketWidePosnLimit.LimitQty) and the exchange's open interest.
CREATE PROCEDURE dbo.Proc_CurrencyClientWisePosnLimit
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.Exch, P.ClientCode, P.Symbol AS ScripName, SUM(P.NetQty) AS NetPosnQty, ISNULL(MAX(M.LimitQty), 0) AS QtyAllowed,
           CASE WHEN MAX(M.LimitQty) > 0 THEN ABS(SUM(P.NetQty)) * 100.0 / MAX(M.LimitQty) ELSE 0 END AS Percentage, ISNULL(MAX(E.OpenInterest), 0) AS OpenInterest,
           CASE WHEN MAX(E.OpenInterest) > 0 THEN ABS(SUM(P.NetQty)) * 100.0 / MAX(E.OpenInterest) ELSE 0 END AS OpenInterestPerc
    FROM dbo.vwPositionRows P LEFT JOIN dbo.MarketWidePosnLimit M ON M.Symbol = P.Symbol
    LEFT JOIN dbo.ExchScripStats E ON E.Exch = P.Exch AND E.Symbol = P.Symbol
    WHERE P.ExchType = 'U' AND dbo.LoginSeesClient(@LoginID, P.BranchID) = 1
    GROUP BY P.Exch, P.ClientCode, P.Symbol ORDER BY P.ClientCode, P.Symbol
END
GO
IF OBJECT_ID('dbo.Proc_CurrencyMemberWisePosnLimit') IS NOT NULL DROP PROCEDURE dbo.Proc_CurrencyMemberWisePosnLimit
GO
-- clsBusLogic.PositionLimitsAndSummaries CurrGetTMemberWisePositionLimit (mdlReq_MoreReports.LedBalHistoryAndPosnLimits): per trading member (sub-broker) and currency
-- underlying its clients' open quantity against the member limit (FOLimitQty) and the exchange's open interest.
CREATE PROCEDURE dbo.Proc_CurrencyMemberWisePosnLimit
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ISNULL(C.SubBrokerCode, '') AS ClientCode, P.Exch, P.Symbol AS ScripName, SUM(P.NetQty) AS NetPosnQty,
           CASE WHEN MAX(M.FOLimitQty) > 0 THEN ABS(SUM(P.NetQty)) * 100.0 / MAX(M.FOLimitQty) ELSE 0 END AS Percentage, ISNULL(MAX(M.FOLimitQty), 0) AS QtyAllowed,
           ISNULL(MAX(E.OpenInterest), 0) AS OpenInterest, CASE WHEN MAX(E.OpenInterest) > 0 THEN ABS(SUM(P.NetQty)) * 100.0 / MAX(E.OpenInterest) ELSE 0 END AS OpenInterestPerc
    FROM dbo.vwPositionRows P LEFT JOIN dbo.CUSTOMERMASTER C ON C.ClientCode = P.ClientCode
    LEFT JOIN dbo.MarketWidePosnLimit M ON M.Symbol = P.Symbol LEFT JOIN dbo.ExchScripStats E ON E.Exch = P.Exch AND E.Symbol = P.Symbol
    WHERE P.ExchType = 'U' AND dbo.LoginSeesClient(@LoginID, P.BranchID) = 1
    GROUP BY ISNULL(C.SubBrokerCode, ''), P.Exch, P.Symbol ORDER BY 1, P.Symbol
END
GO
IF OBJECT_ID('dbo.PROC_BranchwiseTurnoverDetail') IS NOT NULL DROP PROCEDURE dbo.PROC_BranchwiseTurnoverDetail
GO
-- clsBusLogic.PledgeReports GetBranchTurn (mdlReq_MoreReports.PledgeAndBranchwise): per branch (Zone) of the login the day's turnover per exchange and
-- segment, futures and options apart.
CREATE PROCEDURE dbo.PROC_BranchwiseTurnoverDetail
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT BranchID AS Zone, SUM(CASE WHEN Exch = 'B' AND ExchType = 'C' THEN Turnover ELSE 0 END) AS BSE_Cash,
           SUM(CASE WHEN Exch = 'N' AND ExchType = 'C' THEN Turnover ELSE 0 END) AS NSE_Cash,
           SUM(CASE WHEN Exch = 'N' AND ExchType = 'D' AND OptionType = '' THEN Turnover ELSE 0 END) AS NSE_FNO_FUT,
           SUM(CASE WHEN Exch = 'N' AND ExchType = 'D' AND OptionType <> '' THEN Turnover ELSE 0 END) AS NSE_FNO_OPT,
           SUM(CASE WHEN Exch = 'N' AND ExchType = 'D' THEN Turnover ELSE 0 END) AS NSE_FNO_TOTAL,
           SUM(CASE WHEN Exch = 'M' AND OptionType <> '' THEN Turnover ELSE 0 END) AS MCX_OPT, SUM(CASE WHEN Exch = 'M' AND OptionType = '' THEN Turnover ELSE 0 END) AS MCX_FUT,
           SUM(CASE WHEN Exch = 'M' THEN Turnover ELSE 0 END) AS MCX_TOTAL,
           SUM(CASE WHEN ExchType = 'X' AND OptionType <> '' THEN Turnover ELSE 0 END) AS NCDEX_OPT, SUM(CASE WHEN ExchType = 'X' AND OptionType = '' THEN Turnover ELSE 0 END) AS NCDEX_FUT,
           SUM(CASE WHEN ExchType = 'X' THEN Turnover ELSE 0 END) AS NCDEX_Total
    FROM dbo.vwPositionRows WHERE dbo.LoginSeesClient(@LoginID, BranchID) = 1
    GROUP BY BranchID ORDER BY BranchID
END
GO
IF OBJECT_ID('dbo.proc_BranchwiseClientDetail') IS NOT NULL DROP PROCEDURE dbo.proc_BranchwiseClientDetail
GO
-- clsBusLogic.PledgeReports GetBranchClient (mdlReq_MoreReports.PledgeAndBranchwise): per branch of the login its number of clients, of clients
-- trading today, and their turnover and M2M.
CREATE PROCEDURE dbo.proc_BranchwiseClientDetail
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ISNULL(C.BranchID, '') AS Zone, ISNULL(C.BranchID, '') AS BranchID, COUNT(*) AS TotalClients,
           SUM(CASE WHEN EXISTS (SELECT 1 FROM dbo.Trades T WHERE T.ClientCode = C.ClientCode) THEN 1 ELSE 0 END) AS TradedClients,
           ISNULL(SUM((SELECT SUM(T.Value) FROM dbo.Trades T WHERE T.ClientCode = C.ClientCode)), 0) AS TurnOver,
           ISNULL(SUM((SELECT SUM(P.MTM) FROM dbo.vwClientPosition P WHERE P.ClientCode = C.ClientCode)), 0) AS M2M
    FROM dbo.CUSTOMERMASTER C WHERE dbo.LoginSeesClient(@LoginID, C.BranchID) = 1
    GROUP BY ISNULL(C.BranchID, '') ORDER BY 1
END
GO
IF OBJECT_ID('dbo.Proc_FamilyCdWiseClientposition') IS NOT NULL DROP PROCEDURE dbo.Proc_FamilyCdWiseClientposition
GO
-- clsBusLogic.CurrencyPositionsAndCollateral getFamRepClPosnData (mdlReq_ClientPosition.DealerReportsAndCashCollateral ProcessFamRepClPositionRequest): the positions of a
-- family's clients (@FamilyCode, '' all) in a segment, BOD included.
CREATE PROCEDURE dbo.Proc_FamilyCdWiseClientposition
    @LoginID varchar(20), @Segment varchar(10) = '', @FamilyCode varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwPositionRows
    WHERE (@FamilyCode = '' OR FamilyCode = @FamilyCode) AND dbo.SegMatches(@Segment, Exch, ExchType) = 1 AND dbo.LoginSeesClient(@LoginID, BranchID) = 1
    ORDER BY FamilyCode, ClientCode, Symbol
END
GO
IF OBJECT_ID('dbo.Proc_FamilyCdWiseClientIntposition') IS NOT NULL DROP PROCEDURE dbo.Proc_FamilyCdWiseClientIntposition
GO
-- clsBusLogic.CurrencyPositionsAndCollateral getFamRepClPosnData (intraday): Proc_FamilyCdWiseClientposition for the contracts traded today.
CREATE PROCEDURE dbo.Proc_FamilyCdWiseClientIntposition
    @LoginID varchar(20), @Segment varchar(10) = '', @FamilyCode varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwPositionRows
    WHERE (BuyQty <> 0 OR SellQty <> 0) AND (@FamilyCode = '' OR FamilyCode = @FamilyCode) AND dbo.SegMatches(@Segment, Exch, ExchType) = 1
      AND dbo.LoginSeesClient(@LoginID, BranchID) = 1
    ORDER BY FamilyCode, ClientCode, Symbol
END
GO
IF OBJECT_ID('dbo.Proc_OptionPremium') IS NOT NULL DROP PROCEDURE dbo.Proc_OptionPremium
GO
-- clsBusLogic.CurrencyPositionsAndCollateral getOptionPremData (mdlReq_ClientPosition.CollateralAndHolding): a client's option contracts (of the clients the login,
-- @BranchCode, sees) with the premium paid and received, the spot and the option M2M.
CREATE PROCEDURE dbo.Proc_OptionPremium
    @ClientCode varchar(20), @BranchCode varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.ScripCodeNSE, P.SymbolSeries, P.BOD, P.Rate, P.LastRate,
           ISNULL((SELECT MAX(S.LastRate) FROM dbo.ScripMaster S WHERE S.Exch = 'N' AND S.ExchType = 'C' AND S.Name = P.Symbol), 0) AS SpotPrice,
           P.BuyQty, P.BuyAvgRate AS BuyPrice, P.BuyValue, P.SellQty, P.SellAvgRate AS SellPrice, P.SellValue, P.NetQty, P.NetValue AS TotalValue,
           P.SellValue - P.BuyValue AS OptBuySell, P.MTM AS OptionM2M, dbo.ntod(P.Expiry) AS Expiry
    FROM dbo.vwPositionRows P
    WHERE P.ExchType = 'D' AND P.OptionType <> '' AND (@ClientCode = '' OR P.ClientCode = @ClientCode) AND dbo.LoginSeesClient(@BranchCode, P.BranchID) = 1
    ORDER BY P.Symbol, P.Expiry, P.StrikePrice
END
GO
IF OBJECT_ID('dbo.PROC_GetClientBOSegment') IS NOT NULL DROP PROCEDURE dbo.PROC_GetClientBOSegment
GO
-- clsBusLogic.MaalPhodoAndExchangeSummaries GetClientBOSegment (mdlReq_xHawkEye.ExchangeSummaryAndBackOffice, mdlReq_MCXNCDEX.MarginAndBackOffice): the exchanges the BOD positions of a
-- segment (@Segment an ExchSegment) come from.
CREATE PROCEDURE dbo.PROC_GetClientBOSegment
    @Segment int
AS
BEGIN
    SET NOCOUNT ON
    SELECT DISTINCT CASE WHEN ExchType = 'X' THEN 'NCDEX' WHEN Exch = 'N' THEN 'NSE' WHEN Exch = 'B' THEN 'BSE' WHEN Exch = 'M' AND ExchType IN ('C', 'D') THEN 'MCXSX'
                         WHEN Exch = 'M' THEN 'MCX' ELSE Exch END AS Exchange
    FROM dbo.ClientPositionDaily WITH (NOLOCK) WHERE Seg = @Segment ORDER BY 1
END
GO
IF OBJECT_ID('dbo.Proc_DorlalixClientPosition') IS NOT NULL DROP PROCEDURE dbo.Proc_DorlalixClientPosition
GO
-- clsBusLogic.OpenInterestAndCircuits GetVenClientPosnData (mdlReq_ClientPosition.ScripWiseQty ProcessVenClientPosn): a client's holdings (of the
-- clients the login sees) by DP, unreceived (VB), undelivered (SR), funded and collateral, with their rate and value.
-- @Seg (the request's series) stays unread: holdings carry no segment or series.
CREATE PROCEDURE dbo.Proc_DorlalixClientPosition
    @LoginID varchar(20), @ClientCode varchar(20), @Seg varchar(10) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT H.ClientCode, H.ScripCode AS BSECode, H.Symbol AS NSESymbol, H.Symbol AS NSEScripCode, H.ISIN, H.DP, H.VB, H.SR, H.Funded, H.COLL AS Collateral,
           H.Rate, (H.DP + H.VB - H.SR + H.Funded + H.COLL) * H.Rate AS BODValue, H.Rate AS LTP
    FROM dbo.vwHolding H INNER JOIN dbo.CUSTOMERMASTER C ON C.ClientCode = H.ClientCode
    WHERE (@ClientCode = '' OR H.ClientCode = @ClientCode) AND dbo.LoginSeesClient(@LoginID, C.BranchID) = 1
    ORDER BY H.ClientCode, H.Symbol
END
GO
IF OBJECT_ID('dbo.Proc_ScripWiseFNOQty') IS NOT NULL DROP PROCEDURE dbo.Proc_ScripWiseFNOQty
GO
-- clsBusLogic.ScripWiseQtyAndBranchMargin getScripWiseFNOQty (mdlReq_ClientPosition.ScripWiseQty ProcessScripWiseFNOQtyRequest): every client's F&O position
-- in an underlying (@SN); the caller's filter (@whrClause, over C.Series, C.Expiry as a date and StrikePrice) and the
-- caller's join to EntityMaster and WHERE (@JOINSQL) are applied as it wrote them. @LoginId stays unread: the caller
-- builds the login's clients into @JOINSQL.
CREATE PROCEDURE dbo.Proc_ScripWiseFNOQty
    @SN varchar(50), @whrClause varchar(1000), @JOINSQL varchar(1000), @LoginId varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @sql varchar(4000)
    SET @sql = 'SELECT C.* FROM (SELECT ClientCode, BranchID, Category, AZCat, ScripCode, ScripCodeNSE, Exchange, Symbol, SymbolSeries, '
             + 'OptionType AS Series, dbo.ntod(Expiry) AS Expiry, StrikePrice, Inst, BOD, Rate, BODValue, BuyQty, BuyAvgRate, BuyValue, SellQty, '
             + 'SellAvgRate, SellValue, NetQty, LastRate, NetValue, SPANMgn, ExposureMgn FROM dbo.vwPositionRows WHERE ExchType = ''D'') C '
             + @JOINSQL + ' C.Symbol = ''' + REPLACE(@SN, '''', '''''') + ''' AND ' + @whrClause + ' ORDER BY C.ClientCode, C.Expiry, C.StrikePrice'
    EXEC (@sql)
END
GO
IF OBJECT_ID('dbo.PROC_EVNOBEX_CommodityCombined') IS NOT NULL DROP PROCEDURE dbo.PROC_EVNOBEX_CommodityCombined
GO
-- clsBusLogic.ArbitrageAndBalanceHistory EVNOBEXCombinedCommodity (mdlReq_MoreReports.ArbitrageReportsVIAndIX): per client of the login its MCX and NCDEX ledgers,
-- morning and current margins, booked and open M2M; @TradedToday 1 only clients with a commodity trade today,
-- @FilterOption a client code or ''.
CREATE PROCEDURE dbo.PROC_EVNOBEX_CommodityCombined
    @TradedToday int = 0, @LoginID varchar(20) = '', @FilterOption varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, ClientName, FamilyCode AS FamilyName, BranchID AS BRANCHNAME, McxLedBal, NcdexLedBal, McxLedBal + NcdexLedBal AS TotalLedBal,
           McxPrevMgn, McxMgn, NcdexPrevMgn, NcdexMgn, McxPrevMgn + NcdexPrevMgn AS TotalPrevMargn, McxMgn + NcdexMgn AS TotalMgn,
           McxMgn + NcdexMgn - McxPrevMgn - NcdexPrevMgn AS TotalIncDecMgn, Bkd AS TotalBkd, M2M AS TotalM2M, Bkd + M2M AS TotalBkdM2M,
           McxLedBal + NcdexLedBal + Bkd + M2M AS TotalFinLedBal, 0 AS TotalColl, 0 AS NCDEXAdditionalMgn
    FROM (SELECT C.ClientCode, ISNULL(C.ClientName, '') AS ClientName, ISNULL(C.FamilyCode, '') AS FamilyCode, ISNULL(C.BranchID, '') AS BranchID,
                 ISNULL(L.MCXLedBal, 0) AS McxLedBal, ISNULL(L.NCDEXLedBal, 0) AS NcdexLedBal,
                 ISNULL((SELECT SUM(ISNULL(M.initspanmgn, 0) + ISNULL(M.initexpmgn, 0)) FROM dbo.SPANExposureMgnMCX M WHERE M.ClientCode = C.ClientCode), 0) AS McxPrevMgn,
                 ISNULL((SELECT SUM(M.SpanMgn + M.ExposureMgn) FROM dbo.SPANExposureMgnMCX M WHERE M.ClientCode = C.ClientCode), 0) AS McxMgn,
                 ISNULL((SELECT SUM(ISNULL(M.initspanmgn, 0) + ISNULL(M.initexpmgn, 0)) FROM dbo.SPANExposureMgnNCDEX M WHERE M.ClientCode = C.ClientCode), 0) AS NcdexPrevMgn,
                 ISNULL((SELECT SUM(M.SpanMgn + M.ExposureMgn) FROM dbo.SPANExposureMgnNCDEX M WHERE M.ClientCode = C.ClientCode), 0) AS NcdexMgn,
                 ISNULL((SELECT SUM(P.Booked) FROM dbo.vwClientPosition P WHERE P.ClientCode = C.ClientCode AND (P.Exch = 'M' OR P.ExchType = 'X')), 0) AS Bkd,
                 ISNULL((SELECT SUM(P.MTM) FROM dbo.vwClientPosition P WHERE P.ClientCode = C.ClientCode AND (P.Exch = 'M' OR P.ExchType = 'X')), 0) AS M2M
          FROM dbo.CUSTOMERMASTER C LEFT JOIN dbo.LedgerBalance L ON L.ClientCode = C.ClientCode
          WHERE dbo.LoginSeesClient(@LoginID, C.BranchID) = 1 AND (@FilterOption = '' OR C.ClientCode = @FilterOption)
            AND EXISTS (SELECT 1 FROM dbo.vwPositionLegs P WHERE P.ClientCode = C.ClientCode AND (P.Exch = 'M' OR P.ExchType = 'X')
                        AND (@TradedToday <> 1 OR P.BuyQty + P.SellQty <> 0))) X
    ORDER BY ClientCode
END
GO
