-- More reports over holdings, collateral, pledges, ledgers and their history (xHawkEyeServer mdlReq_MoreReports*,
-- mdlReq_ClientPosition.DealerReportsAndCashCollateral/.CollateralAndHolding, mdlReq_mYReports; xHawkEyeDataLayer clsBusLogic.ArbitrageAndBalanceHistory, .CurrencyPositionsAndCollateral, .JobbersAndSalesMIS, .SalesPerformance, .PledgeReports, .WelvinorAndDorlalixReports, .ConcentrationAndGlobalSurveillance, .TradeApprovalsAndOIV, .PledgeHistoryAndPMLA): collateral and holding
-- details, pledge reports, physical delivery, debit clients, risk reports, and the day-end history of positions and
-- ledger balances. Holdings from ClientHolding (db/215), ledgers from LedgerBalance (db/212), positions from db/213.
-- Loaded by the SQL Server stand-in (stubs/SqlServer) at start, in file-name order, batch by batch (GO).

IF OBJECT_ID('dbo.ClientPositionHistory') IS NOT NULL DROP TABLE dbo.ClientPositionHistory
GO
-- The positions as they stood at a day's end (the day-end process copies vwPositionRows here); DataDt a D2N date.
CREATE TABLE dbo.ClientPositionHistory (
    DataDt int NOT NULL,
    ClientCode varchar(20) NOT NULL, BranchID varchar(20) NULL, Exch varchar(2) NULL, ExchType varchar(2) NULL,
    ScripCode varchar(20) NULL, Symbol varchar(50) NULL, SymbolSeries varchar(80) NULL,
    BOD int NOT NULL DEFAULT 0, Rate float NOT NULL DEFAULT 0, BuyQty int NOT NULL DEFAULT 0, BuyValue float NOT NULL DEFAULT 0,
    SellQty int NOT NULL DEFAULT 0, SellValue float NOT NULL DEFAULT 0, LastRate float NOT NULL DEFAULT 0
)
GO
IF OBJECT_ID('dbo.LedgerBalanceHistory') IS NOT NULL DROP TABLE dbo.LedgerBalanceHistory
GO
-- The ledger balances and collateral of a client at a day's end (the day-end process copies LedgerBalance here).
CREATE TABLE dbo.LedgerBalanceHistory (
    DataDt int NOT NULL,
    ClientCode varchar(20) NOT NULL,
    CashLedBal float NOT NULL DEFAULT 0, FNOLedBal float NOT NULL DEFAULT 0, CurrLedBal float NOT NULL DEFAULT 0,
    MCXLedBal float NOT NULL DEFAULT 0, NCDEXLedBal float NOT NULL DEFAULT 0, MCXCurrLedBal float NOT NULL DEFAULT 0,
    Collateral float NOT NULL DEFAULT 0
)
GO
IF OBJECT_ID('dbo.CorpusData') IS NOT NULL DROP TABLE dbo.CorpusData
GO
-- The arbitrage desk's corpus: the amount set aside, deployed in all and today, and its return in basis points.
CREATE TABLE dbo.CorpusData (
    Corpus float NOT NULL DEFAULT 0,
    CummuAmtDepld float NOT NULL DEFAULT 0,
    Dailyamtdepld float NOT NULL DEFAULT 0,
    BPS float NOT NULL DEFAULT 0
)
GO
IF OBJECT_ID('dbo.vwClientRisk') IS NOT NULL DROP VIEW dbo.vwClientRisk
GO
-- Per client its ledger, holdings (before and after haircut), collateral, the day's buying and selling in cash, its
-- margins and M2M per segment: what the risk reports below are read from.
CREATE VIEW dbo.vwClientRisk AS
SELECT C.ClientCode, ISNULL(C.ClientName, '') AS ClientName, ISNULL(C.BranchID, '') AS BranchID, ISNULL(C.FamilyCode, '') AS FamilyCode,
       ISNULL(C.GroupCode, '') AS GroupCode, ISNULL(C.DealerCode, '') AS DealerCode, ISNULL(L.LedgerBal, 0) AS LedgerBal,
       ISNULL(L.Unclr_Cheques, 0) AS Unclr_Cheques, ISNULL(L.T_7, 0) AS T_7, ISNULL(L.T_15, 0) AS T_15, ISNULL(L.T_30, 0) AS T_30,
       ISNULL((SELECT SUM(H.TotalValue) FROM dbo.vwHolding H WHERE H.ClientCode = C.ClientCode), 0) AS Holding,
       ISNULL((SELECT SUM(H.TotalValueAHC) FROM dbo.vwHolding H WHERE H.ClientCode = C.ClientCode), 0) AS HoldingAHC,
       ISNULL((SELECT SUM(H.COLL * H.Rate) FROM dbo.vwHolding H WHERE H.ClientCode = C.ClientCode), 0) AS Collateral,
       ISNULL((SELECT SUM(P.BuyValue) FROM dbo.vwClientPosition P WHERE P.ClientCode = C.ClientCode AND P.ExchType = 'C'), 0) AS EQBuy,
       ISNULL((SELECT SUM(P.SellValue) FROM dbo.vwClientPosition P WHERE P.ClientCode = C.ClientCode AND P.ExchType = 'C'), 0) AS EQSell,
       ISNULL((SELECT SUM(P.MTM) FROM dbo.vwClientPosition P WHERE P.ClientCode = C.ClientCode AND P.ExchType = 'C'), 0) AS M2MCash,
       ISNULL((SELECT SUM(P.MTM) FROM dbo.vwClientPosition P WHERE P.ClientCode = C.ClientCode AND P.ExchType = 'D'), 0) AS M2MFO,
       ISNULL((SELECT SUM(P.MTM) FROM dbo.vwClientPosition P WHERE P.ClientCode = C.ClientCode AND P.ExchType = 'U'), 0) AS M2MCurrency,
       ISNULL((SELECT SUM(P.Booked) FROM dbo.vwClientPosition P WHERE P.ClientCode = C.ClientCode), 0) AS Booked,
       ISNULL((SELECT SUM(P.BuyValue) FROM dbo.vwClientPosition P WHERE P.ClientCode = C.ClientCode AND P.OptionType <> ''), 0) AS OptBuyPrem,
       ISNULL((SELECT SUM(P.SellValue) FROM dbo.vwClientPosition P WHERE P.ClientCode = C.ClientCode AND P.OptionType <> ''), 0) AS OptSellPrem,
       ISNULL((SELECT SUM(M.SpanMgn) FROM dbo.SPANExposureMgn M WHERE M.ClientCode = C.ClientCode), 0) AS SpanMgn,
       ISNULL((SELECT SUM(M.ExposureMgn) FROM dbo.SPANExposureMgn M WHERE M.ClientCode = C.ClientCode), 0) AS ExposureMgn,
       ISNULL((SELECT SUM(M.SpanMgn + M.ExposureMgn) FROM dbo.SPANExposureMgnRest M WHERE M.ClientCode = C.ClientCode), 0) AS MarginCurrency
FROM dbo.CUSTOMERMASTER C LEFT JOIN dbo.LedgerBalance L ON L.ClientCode = C.ClientCode
GO

IF OBJECT_ID('dbo.PROC_CashCollateralReport') IS NOT NULL DROP PROCEDURE dbo.PROC_CashCollateralReport
GO
-- clsBusLogic.CurrencyPositionsAndCollateral getCollateralData (mdlReq_ClientPosition.DealerReportsAndCashCollateral/.CollateralAndHolding): a client's (or, with '', every client's of the login)
-- shares held, their last rate, haircut and value before and after it; @Filter COLL only the collateral shares.
CREATE PROCEDURE dbo.PROC_CashCollateralReport
    @ClientCode varchar(20), @LoginID varchar(20), @Filter varchar(10) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT H.ClientCode, H.ScripCode, H.Symbol AS ScripCodeNSE, CASE WHEN @Filter = 'COLL' THEN H.COLL ELSE H.DP + H.BEN + H.COLL END AS TotalQty,
           H.Rate AS LastRate, H.HairCut, CASE WHEN @Filter = 'COLL' THEN H.COLL ELSE H.DP + H.BEN + H.COLL END * H.Rate AS LiqValue,
           CASE WHEN @Filter = 'COLL' THEN H.COLL ELSE H.DP + H.BEN + H.COLL END * H.Rate * (100 - H.HairCut) / 100 AS AHC
    FROM dbo.vwHolding H INNER JOIN dbo.CUSTOMERMASTER C ON C.ClientCode = H.ClientCode
    WHERE (@ClientCode = '' OR H.ClientCode = @ClientCode) AND dbo.LoginSeesClient(@LoginID, C.BranchID) = 1 AND (@Filter <> 'COLL' OR H.COLL <> 0)
    ORDER BY H.ClientCode, H.Symbol
END
GO
IF OBJECT_ID('dbo.PROC_FNOCollateralReport') IS NOT NULL DROP PROCEDURE dbo.PROC_FNOCollateralReport
GO
-- clsBusLogic.CurrencyPositionsAndCollateral getCollateralData (F&O): the same request as PROC_CashCollateralReport, the same rows; @Filter (the
-- request's series) COLL only the collateral shares, as there.
CREATE PROCEDURE dbo.PROC_FNOCollateralReport
    @ClientCode varchar(20), @LoginID varchar(20), @Filter varchar(10) = ''
AS
EXEC dbo.PROC_CashCollateralReport @ClientCode, @LoginID, @Filter
GO
IF OBJECT_ID('dbo.PROC_CashCollateralDetails') IS NOT NULL DROP PROCEDURE dbo.PROC_CashCollateralDetails
GO
-- clsBusLogic.CurrencyPositionsAndCollateral getCollateralDetails (mdlReq_ClientPosition.CollateralAndHolding): a client's holdings with the day's cash net quantity,
-- each part (beneficiary, collateral, DP, funded) valued before and after haircut.
CREATE PROCEDURE dbo.PROC_CashCollateralDetails
    @ClientCode varchar(20), @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT H.ClientCode, H.ScripCode AS BSEScripCode, H.Symbol AS NSEScripCode, H.BEN AS BENQty, H.COLL AS Collateral, ISNULL(P.DayNetQty, 0) AS IntraDayQty,
           H.DP AS DPQty, H.DP + H.BEN + H.COLL AS TotalQty, H.BEN + ISNULL(P.DayNetQty, 0) AS NetBENQty, H.COLL AS CollatQty, H.Funded AS NBFCQty, 0 AS MTFQty,
           H.Rate AS LastRate, H.HairCut, H.BEN * H.Rate AS LiqValueBen, H.BEN * H.Rate * (100 - H.HairCut) / 100 AS AHCBen,
           H.COLL * H.Rate AS LiqValueCollat, H.COLL * H.Rate * (100 - H.HairCut) / 100 AS AHCCollat, H.Funded * H.Rate AS NBFCLiqValue,
           H.Funded * H.Rate * (100 - H.HairCut) / 100 AS NBFCAHCColl, H.TotalValue AS TotalHolding, H.TotalValueAHC AS TotalHoldingAHC,
           0 AS MTFHolding, 0 AS MTFHoldingAHC
    FROM dbo.vwHolding H INNER JOIN dbo.CUSTOMERMASTER C ON C.ClientCode = H.ClientCode
    LEFT JOIN (SELECT ClientCode, Symbol, SUM(DayNetQty) AS DayNetQty FROM dbo.vwClientPosition WHERE ExchType = 'C' GROUP BY ClientCode, Symbol) P
           ON P.ClientCode = H.ClientCode AND P.Symbol = H.Symbol
    WHERE H.ClientCode = @ClientCode AND dbo.LoginSeesClient(@LoginID, C.BranchID) = 1
    ORDER BY H.Symbol
END
GO
IF OBJECT_ID('dbo.PROC_CASHHOLDINGDETAIL') IS NOT NULL DROP PROCEDURE dbo.PROC_CASHHOLDINGDETAIL
GO
-- clsBusLogic.CurrencyPositionsAndCollateral getCashHoldingDetails (mdlReq_ClientPosition.CollateralAndHolding): a client's holdings per part (beneficiary, collateral,
-- DP, unreceived OBN, funded NBFC) with the day's cash net quantity, before and after haircut.
CREATE PROCEDURE dbo.PROC_CASHHOLDINGDETAIL
    @ClientCode varchar(20), @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT H.ScripCode AS BSEScripCode, H.Symbol AS NSESymbol, H.BEN AS BENQty, H.COLL AS CollateralQty, H.DP AS DPQTY, H.VB AS OBNQty, H.Funded AS NBFCQty,
           ISNULL(P.DayNetQty, 0) AS IntraDayQty, H.DP + H.BEN + H.COLL + H.VB + H.Funded + ISNULL(P.DayNetQty, 0) AS NetQty,
           H.BEN + ISNULL(P.DayNetQty, 0) AS NetBenQty, H.COLL AS NetCollateralQty, H.DP AS NetDPQty, H.VB AS NetOBNQty, H.Funded AS NetNBFCQty,
           H.Rate AS LastRate, '' AS Category, H.HairCut AS HairCutVal,
           H.BEN * H.Rate AS LiqValueBEN, H.BEN * H.Rate * (100 - H.HairCut) / 100 AS AHCBEN, H.COLL * H.Rate AS LiqValueCollateral,
           H.COLL * H.Rate * (100 - H.HairCut) / 100 AS AHCCollateral, H.DP * H.Rate AS LiqValueDP, H.DP * H.Rate * (100 - H.HairCut) / 100 AS AHCDP,
           H.VB * H.Rate AS LiqValueOBN, H.VB * H.Rate * (100 - H.HairCut) / 100 AS AHCOBN, H.Funded * H.Rate AS LiqValNBFC,
           H.Funded * H.Rate * (100 - H.HairCut) / 100 AS AHCNBFC, 0 AS EPIQty, 0 AS NetEPIQty, H.HairCut AS ExchHairCut,
           H.BEN * H.Rate * (100 - H.HairCut) / 100 AS ExchAHCBEN, H.DP * H.Rate * (100 - H.HairCut) / 100 AS ExchAHCDP,
           H.VB * H.Rate * (100 - H.HairCut) / 100 AS ExchAHCOBN, H.Funded * H.Rate * (100 - H.HairCut) / 100 AS ExchAHCNBFC,
           0 AS LiqValEPI, 0 AS AHCEPI, 0 AS ExchAHCEPI
    FROM dbo.vwHolding H INNER JOIN dbo.CUSTOMERMASTER C ON C.ClientCode = H.ClientCode
    LEFT JOIN (SELECT ClientCode, Symbol, SUM(DayNetQty) AS DayNetQty FROM dbo.vwClientPosition WHERE ExchType = 'C' GROUP BY ClientCode, Symbol) P
           ON P.ClientCode = H.ClientCode AND P.Symbol = H.Symbol
    WHERE H.ClientCode = @ClientCode AND dbo.LoginSeesClient(@LoginID, C.BranchID) = 1
    ORDER BY H.Symbol
END
GO
IF OBJECT_ID('dbo.PROC_DisplayPledgeData') IS NOT NULL DROP PROCEDURE dbo.PROC_DisplayPledgeData
GO
-- clsBusLogic.PledgeReports GetPledge1 (mdlReq_MoreReports.PledgeAndBranchwise): the shares of the login's debit clients that can be pledged, with
-- their value after haircut against the debit.
CREATE PROCEDURE dbo.PROC_DisplayPledgeData
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT H.ClientCode, 'Equity' AS Product, H.ScripCode, H.Symbol AS ScripCodeNse, H.ISIN, H.BEN + H.DP AS Stock_Qty, H.Rate, H.HairCut,
           -R.LedgerBal AS Debit, (H.BEN + H.DP) * H.Rate * (100 - H.HairCut) / 100 AS AHC_Value
    FROM dbo.vwHolding H INNER JOIN dbo.vwClientRisk R ON R.ClientCode = H.ClientCode
    WHERE R.LedgerBal < 0 AND H.BEN + H.DP > 0 AND dbo.LoginSeesClient(@LoginID, R.BranchID) = 1
    ORDER BY H.ClientCode, H.Symbol
END
GO
IF OBJECT_ID('dbo.proc_ClientStockType') IS NOT NULL DROP PROCEDURE dbo.proc_ClientStockType
GO
-- clsBusLogic.PledgeReports GetPledgeReportDetails (mdlReq_MoreReports.PledgeAndBranchwise ProcessPledge1Details): per client of the login its
-- holdings by kind (beneficiary, DP, collateral) in quantity and value.
CREATE PROCEDURE dbo.proc_ClientStockType
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT H.ClientCode, H.Symbol AS ScripCodeNse, H.BEN, H.DP, H.COLL, H.BEN * H.Rate AS BENValue, H.DP * H.Rate AS DPValue, H.COLL * H.Rate AS COLLValue
    FROM dbo.vwHolding H INNER JOIN dbo.CUSTOMERMASTER C ON C.ClientCode = H.ClientCode
    WHERE dbo.LoginSeesClient(@LoginID, C.BranchID) = 1 ORDER BY H.ClientCode, H.Symbol
END
GO
IF OBJECT_ID('dbo.Proc_DisplayPledgedClients') IS NOT NULL DROP PROCEDURE dbo.Proc_DisplayPledgedClients
GO
-- clsBusLogic.PledgeReports GetPledge2 (mdlReq_MoreReports.PledgeAndBranchwise): the login's clients with a debit, the value of their collateral
-- already pledged and the debit left after it.
CREATE PROCEDURE dbo.Proc_DisplayPledgedClients
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, ClientName AS AccountName, CASE WHEN LedgerBal < 0 THEN -LedgerBal ELSE 0 END AS ClosingDebit,
           CASE WHEN LedgerBal > 0 THEN LedgerBal ELSE 0 END AS ClosingCredit, Collateral AS AlreadyPledgedAmount,
           CASE WHEN -LedgerBal - Collateral > 0 THEN -LedgerBal - Collateral ELSE 0 END AS RemainingDebit,
           CASE WHEN -LedgerBal - Collateral > 0 THEN 'Shortfall' ELSE 'Covered' END AS Status
    FROM dbo.vwClientRisk WHERE LedgerBal < 0 AND dbo.LoginSeesClient(@LoginID, BranchID) = 1 ORDER BY ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_DisplayPledgeDetails') IS NOT NULL DROP PROCEDURE dbo.Proc_DisplayPledgeDetails
GO
-- clsBusLogic.PledgeReports GetPledgeReport2Details (mdlReq_MoreReports.PledgeAndBranchwise): the collateral shares of the login's debit clients.
CREATE PROCEDURE dbo.Proc_DisplayPledgeDetails
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT H.ClientCode, H.ScripCode, H.Symbol AS ScripCodeNse, H.ISIN, H.COLL AS PledgedQty, H.Rate, H.COLL * H.Rate AS PledgedValue
    FROM dbo.vwHolding H INNER JOIN dbo.vwClientRisk R ON R.ClientCode = H.ClientCode
    WHERE R.LedgerBal < 0 AND H.COLL <> 0 AND dbo.LoginSeesClient(@LoginID, R.BranchID) = 1 ORDER BY H.ClientCode, H.Symbol
END
GO
IF OBJECT_ID('dbo.Proc_PledgeReportI') IS NOT NULL DROP PROCEDURE dbo.Proc_PledgeReportI
GO
-- clsBusLogic.SalesPerformance GetPledgeReportI (mdlReq_MoreReports.NakedShortAndPledgeReports): per scrip (@scripname one, '' all) the shares of the login's
-- clients with a debit above @MaxAMt that can be pledged: their net quantity (holdings and the day's cash net), value
-- and the quantity to pledge to cover @Perc percent of the debit; @Filter 1 (show all, as Proc_PledgeReportII) every
-- client in debit, whatever @MaxAMt.
CREATE PROCEDURE dbo.Proc_PledgeReportI
    @LoginID varchar(20), @scripname varchar(50) = '', @MaxAMt int = 0, @Perc int = 100, @Filter int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT MAX(H.ScripCode) AS BSECODE, H.Symbol AS NSECODE, H.Symbol AS SymbolSeries, SUM(H.BEN + H.DP) AS NetQty, MAX(H.Rate) AS Rate,
           SUM((H.BEN + H.DP) * H.Rate) AS LiqValue, MAX(H.ISIN) AS ISIN,
           SUM(CASE WHEN H.Rate > 0 THEN CASE WHEN -R.LedgerBal * @Perc / 100 / H.Rate < H.BEN + H.DP THEN -R.LedgerBal * @Perc / 100 / H.Rate ELSE H.BEN + H.DP END ELSE 0 END) AS PledgingQty
    FROM dbo.vwHolding H INNER JOIN dbo.vwClientRisk R ON R.ClientCode = H.ClientCode
    WHERE R.LedgerBal < CASE WHEN @Filter = 1 THEN 0 ELSE -@MaxAMt END AND H.BEN + H.DP > 0 AND (@scripname = '' OR H.Symbol = @scripname)
      AND dbo.LoginSeesClient(@LoginID, R.BranchID) = 1
    GROUP BY H.Symbol ORDER BY H.Symbol
END
GO
IF OBJECT_ID('dbo.Proc_PledgeReportIDetails') IS NOT NULL DROP PROCEDURE dbo.Proc_PledgeReportIDetails
GO
-- clsBusLogic.SalesPerformance GetPledgeReportIDetails (mdlReq_MoreReports.NakedShortAndPledgeReports): the clients of Proc_PledgeReportI for one scrip (@Filter
-- as there).
CREATE PROCEDURE dbo.Proc_PledgeReportIDetails
    @LoginID varchar(20), @SymbolSeries varchar(50), @MaxAMt int = 0, @Perc int = 100, @Filter int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientName, H.ClientCode, H.Symbol AS SymbolSeries, R.LedgerBal AS LedBal, H.DP + H.BEN AS BOD, ISNULL(P.BuyQty, 0) AS BuyQty,
           ISNULL(P.SellQty, 0) AS SellQty, H.DP + H.BEN + ISNULL(P.BuyQty, 0) - ISNULL(P.SellQty, 0) AS NetQty, (H.DP + H.BEN) * H.Rate AS LiqValue,
           -R.LedgerBal * @Perc / 100 AS PledgingAmt,
           CASE WHEN H.Rate > 0 THEN CASE WHEN -R.LedgerBal * @Perc / 100 / H.Rate < H.BEN + H.DP THEN -R.LedgerBal * @Perc / 100 / H.Rate ELSE H.BEN + H.DP END ELSE 0 END AS PledgingQty,
           H.DP, H.BEN AS Pool
    FROM dbo.vwHolding H INNER JOIN dbo.vwClientRisk R ON R.ClientCode = H.ClientCode
    LEFT JOIN (SELECT ClientCode, Symbol, SUM(BuyQty) AS BuyQty, SUM(SellQty) AS SellQty FROM dbo.vwClientPosition WHERE ExchType = 'C' GROUP BY ClientCode, Symbol) P
           ON P.ClientCode = H.ClientCode AND P.Symbol = H.Symbol
    WHERE R.LedgerBal < CASE WHEN @Filter = 1 THEN 0 ELSE -@MaxAMt END AND H.Symbol = @SymbolSeries AND dbo.LoginSeesClient(@LoginID, R.BranchID) = 1
    ORDER BY H.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_PledgeReportII') IS NOT NULL DROP PROCEDURE dbo.Proc_PledgeReportII
GO
-- clsBusLogic.PledgeReports GetPledgeReportII (mdlReq_MoreReports.NakedShortAndPledgeReports): per client of the login with a debit above @MaxAMt the amount
-- to pledge (@Perc percent of the debit), the day's net cash sale and the value of its shares that can be pledged;
-- @Filter (the caller's showall) 1 every client in debit, whatever @MaxAMt.
CREATE PROCEDURE dbo.Proc_PledgeReportII
    @LoginID varchar(20), @MaxAMt int = 0, @Perc int = 100, @Filter int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, ClientName, LedgerBal AS LedBal, -LedgerBal * @Perc / 100 AS PledgingAmt, EQSell - EQBuy AS NetDaySell, Holding - Collateral AS PledgingValue
    FROM dbo.vwClientRisk WHERE LedgerBal < CASE WHEN @Filter = 1 THEN 0 ELSE -@MaxAMt END AND dbo.LoginSeesClient(@LoginID, BranchID) = 1 ORDER BY ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_PledgeReportIIDetails') IS NOT NULL DROP PROCEDURE dbo.Proc_PledgeReportIIDetails
GO
-- clsBusLogic.PledgeReports GetPledgeReportIIDetails (mdlReq_MoreReports.PledgeAndBranchwise): the shares of a client (@SymbolSeries the client
-- code) of Proc_PledgeReportII with the quantity to pledge, for a client in debit by more than @maxdebit (@filter 1: any
-- debit). @filter1 stays unread: neither the server nor the data layer says which rows its number picks.
CREATE PROCEDURE dbo.Proc_PledgeReportIIDetails
    @LoginID varchar(20), @SymbolSeries varchar(50), @maxdebit int = 0, @perc int = 100, @filter int = 0, @filter1 int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT H.ScripCode AS BSECODE, H.Symbol AS NSECODE, H.Symbol AS SymbolSeries,
           CASE WHEN H.Rate > 0 THEN CASE WHEN -R.LedgerBal * @perc / 100 / H.Rate < H.BEN + H.DP THEN -R.LedgerBal * @perc / 100 / H.Rate ELSE H.BEN + H.DP END ELSE 0 END AS PledgeQty,
           H.Rate, (H.BEN + H.DP) * H.Rate AS PledgeValue, H.ISIN, H.ClientCode, H.BEN + H.DP AS TotalQty
    FROM dbo.vwHolding H INNER JOIN dbo.vwClientRisk R ON R.ClientCode = H.ClientCode
    WHERE (H.ClientCode = @SymbolSeries OR H.Symbol = @SymbolSeries) AND H.BEN + H.DP > 0 AND dbo.LoginSeesClient(@LoginID, R.BranchID) = 1
      AND R.LedgerBal < CASE WHEN @filter = 1 THEN 0 ELSE -@maxdebit END
    ORDER BY H.ClientCode, H.Symbol
END
GO
IF OBJECT_ID('dbo.Proc_PledgeReportIII') IS NOT NULL DROP PROCEDURE dbo.Proc_PledgeReportIII
GO
-- clsBusLogic.PledgeReports GetPledgeReport (mdlReq_MoreReports.SquareOffAndPledgeReports): per client of the login its ledger, holdings, collateral and
-- the debit its collateral does not cover.
CREATE PROCEDURE dbo.Proc_PledgeReportIII
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, ClientName, LedgerBal AS LedBal, Holding, HoldingAHC, Collateral,
           CASE WHEN -LedgerBal - Collateral > 0 THEN -LedgerBal - Collateral ELSE 0 END AS Shortfall
    FROM dbo.vwClientRisk WHERE (Holding <> 0 OR LedgerBal <> 0) AND dbo.LoginSeesClient(@LoginID, BranchID) = 1 ORDER BY ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_PledgeReportIIIDetails') IS NOT NULL DROP PROCEDURE dbo.Proc_PledgeReportIIIDetails
GO
-- clsBusLogic.PledgeReports GetPledgeReportIIIDetails (mdlReq_MoreReports.SquareOffAndPledgeReports): a client's holdings; @filter COLL only collateral.
CREATE PROCEDURE dbo.Proc_PledgeReportIIIDetails
    @LoginID varchar(20), @ClientCode varchar(20), @filter varchar(10) = ''
AS
EXEC dbo.PROC_CashCollateralReport @ClientCode, @LoginID, @filter
GO
IF OBJECT_ID('dbo.Proc_PledgeReportIV') IS NOT NULL DROP PROCEDURE dbo.Proc_PledgeReportIV
GO
-- clsBusLogic.WelvinorAndDorlalixReports GetPledgeReportIV (mdlReq_MoreReports.SquareOffAndPledgeReports): per client of the login with a debit, how far its approved
-- (collateral) and liquid (beneficiary and DP) shares cover it, its illiquid shares and the shortfall in shares and
-- in uncleared cheques.
CREATE PROCEDURE dbo.Proc_PledgeReportIV
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.ClientName, R.LedgerBal AS LedBal, R.Collateral AS AppColletPool,
           CASE WHEN R.LedgerBal < 0 THEN R.Collateral * 100 / -R.LedgerBal ELSE 0 END AS AppCollPer,
           R.Holding - R.Collateral AS LiquidColletPool, CASE WHEN R.LedgerBal < 0 THEN (R.Holding - R.Collateral) * 100 / -R.LedgerBal ELSE 0 END AS LiquidColletPer,
           ISNULL((SELECT SUM(H.TotalValue) FROM dbo.vwHolding H WHERE H.ClientCode = R.ClientCode
                   AND EXISTS (SELECT 1 FROM dbo.ILLIQUIDSCRIPS I WHERE I.ScripCode = H.ScripCode OR I.ScripName = H.Symbol)), 0) AS IlliquidShares,
           CASE WHEN -R.LedgerBal - R.Holding > 0 THEN -R.LedgerBal - R.Holding ELSE 0 END AS ShortfallinShare,
           CASE WHEN R.LedgerBal < 0 AND -R.LedgerBal - R.Holding > 0 THEN (-R.LedgerBal - R.Holding) * 100 / -R.LedgerBal ELSE 0 END AS ShortfallPer,
           R.Unclr_Cheques AS ShortfallinChq
    FROM dbo.vwClientRisk R WHERE R.LedgerBal < 0 AND dbo.LoginSeesClient(@LoginID, R.BranchID) = 1 ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_DispPhysicalDelivery') IS NOT NULL DROP PROCEDURE dbo.Proc_DispPhysicalDelivery
GO
-- clsBusLogic.PledgeHistoryAndPMLA GetPhysicalDelivery (mdlReq_MoreReports.DebitTradingAndPhysicalDelivery): the login's clients' open stock F&O contracts of the
-- nearest expiry that settle by delivery, with their delivery quantity and value per client and per underlying, the
-- margin it needs and the client's ledger against it (Risk); @Filter 1 only contracts in the money (options) or all
-- futures.
CREATE PROCEDURE dbo.Proc_DispPhysicalDelivery
    @LoginID varchar(20), @Filter smallint = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.ClientCode, P.BranchID AS BranchCode, P.BranchID AS BranchName, P.SymbolSeries, CASE WHEN P.OptionType = '' THEN 'FUTSTK' ELSE 'OPTSTK' END AS Instrument,
           P.StrikePrice AS Strikeprice, P.NetQty AS Qty, ISNULL(S.LastRate, P.LastRate) AS SettlementPrice,
           (SELECT SUM(Q.NetQty) FROM dbo.vwClientPosition Q WHERE Q.Symbol = P.Symbol AND Q.ExchType = 'D' AND Q.Expiry = P.Expiry) AS DeliveryQtyScripWise,
           (SELECT SUM(Q.NetQty) FROM dbo.vwClientPosition Q WHERE Q.Symbol = P.Symbol AND Q.ExchType = 'D' AND Q.Expiry = P.Expiry) * ISNULL(S.LastRate, P.LastRate) AS DeliveryValueScripWise,
           P.NetQty AS DeliveryQtyClientWise, P.NetQty * ISNULL(S.LastRate, P.LastRate) AS DeliveryValueClientWise,
           ISNULL(L.LedgerBal, 0) - ABS(P.NetQty * ISNULL(S.LastRate, P.LastRate)) AS Risk, ISNULL(L.LedgerBal, 0) AS Risk1,
           CASE WHEN ISNULL(L.LedgerBal, 0) < ABS(P.NetQty * ISNULL(S.LastRate, P.LastRate)) THEN 'Funds short' ELSE '' END AS Remarks,
           P.SPANMgn + P.ExposureMgn AS DeliveryMargin, 'Equity' AS Product,
           (SELECT SUM(Q.NetQty) FROM dbo.vwClientPosition Q WHERE Q.Symbol = P.Symbol AND Q.ExchType = 'D') AS DeliveryQtyUnderlyingScripWise,
           (SELECT SUM(Q.NetQty) FROM dbo.vwClientPosition Q WHERE Q.Symbol = P.Symbol AND Q.ExchType = 'D') * ISNULL(S.LastRate, P.LastRate) AS DeliveryValueUnderlyingScripWise
    FROM dbo.vwPositionRows P LEFT JOIN dbo.LedgerBalance L ON L.ClientCode = P.ClientCode
    LEFT JOIN dbo.ScripMaster S ON S.Exch = 'N' AND S.ExchType = 'C' AND S.Name = P.Symbol
    WHERE P.ExchType = 'D' AND P.NetQty <> 0 AND dbo.LoginSeesClient(@LoginID, P.BranchID) = 1
      AND P.Expiry = (SELECT MIN(Q.Expiry) FROM dbo.vwPositionLegs Q WHERE Q.ExchType = 'D' AND Q.Symbol = P.Symbol)
      AND (@Filter <> 1 OR P.OptionType = '' OR (P.OptionType LIKE 'C%' AND ISNULL(S.LastRate, 0) > P.StrikePrice) OR (P.OptionType LIKE 'P%' AND ISNULL(S.LastRate, 0) < P.StrikePrice))
    ORDER BY P.ClientCode, P.Symbol
END
GO
IF OBJECT_ID('dbo.Proc_PhysicalDeliveryDetails') IS NOT NULL DROP PROCEDURE dbo.Proc_PhysicalDeliveryDetails
GO
-- clsBusLogic.PledgeHistoryAndPMLA PhysicalDeliveryDetails (mdlReq_MoreReports.DebitTradingAndPhysicalDelivery): a client's F&O contracts of the nearest expiry, as
-- the position replies carry them.
CREATE PROCEDURE dbo.Proc_PhysicalDeliveryDetails
    @ClientCode varchar(20), @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.* FROM dbo.vwPositionRows P
    WHERE P.ClientCode = @ClientCode AND P.ExchType = 'D' AND P.NetQty <> 0 AND dbo.LoginSeesClient(@LoginID, P.BranchID) = 1
      AND P.Expiry = (SELECT MIN(Q.Expiry) FROM dbo.vwPositionLegs Q WHERE Q.ExchType = 'D' AND Q.Symbol = P.Symbol)
    ORDER BY P.Symbol
END
GO
IF OBJECT_ID('dbo.Proc_T7DebitClient') IS NOT NULL DROP PROCEDURE dbo.Proc_T7DebitClient
GO
-- clsBusLogic.TradeApprovalsAndOIV GetProcessDebitClientTrading (mdlReq_MoreReports.DebitTradingAndPhysicalDelivery): the login's clients with a debit older than 7
-- days (@Filter 15, 30 older than that many days) who traded today, with the debit and the day's values.
CREATE PROCEDURE dbo.Proc_T7DebitClient
    @LoginID varchar(20), @Filter int = 7
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, ClientName, BranchID, LedgerBal, CASE WHEN @Filter >= 30 THEN T_30 WHEN @Filter >= 15 THEN T_15 ELSE T_7 END AS OldDebit,
           EQBuy AS DayBuyValue, EQSell AS DaySellValue, Holding
    FROM dbo.vwClientRisk
    WHERE (CASE WHEN @Filter >= 30 THEN T_30 WHEN @Filter >= 15 THEN T_15 ELSE T_7 END) < 0 AND EXISTS (SELECT 1 FROM dbo.Trades T WHERE T.ClientCode = vwClientRisk.ClientCode)
      AND dbo.LoginSeesClient(@LoginID, BranchID) = 1
    ORDER BY ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_DrClientTrading') IS NOT NULL DROP PROCEDURE dbo.Proc_DrClientTrading
GO
-- clsBusLogic.TradeApprovalsAndOIV GetProcessDebitClientTradingDetails (mdlReq_MoreReports.DebitTradingAndPhysicalDelivery): the day's trades of one debit client, whose
-- debit is older than @Filter days (7, 15, 30 as Proc_T7DebitClient).
CREATE PROCEDURE dbo.Proc_DrClientTrading
    @LoginID varchar(20), @Filter int = 7, @ClientCode varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwTradeRows WHERE ClientCode = @ClientCode AND dbo.LoginSeesClient(@LoginID, BranchId) = 1
      AND EXISTS (SELECT 1 FROM dbo.vwClientRisk R WHERE R.ClientCode = @ClientCode AND CASE WHEN @Filter >= 30 THEN R.T_30 WHEN @Filter >= 15 THEN R.T_15 ELSE R.T_7 END < 0)
    ORDER BY Ordertime
END
GO
IF OBJECT_ID('dbo.Proc_CDispJMReport') IS NOT NULL DROP PROCEDURE dbo.Proc_CDispJMReport
GO
-- clsBusLogic.WelvinorAndDorlalixReports GetJMRiskReport (mdlReq_MoreReports.RiskAndRMSReports): per client of the login its ledger, margins, M2M, holdings and
-- what is left of its ledger and holdings (gross, after VaR haircut) after the margin and losses, with percentages and a
-- colour (Red short, Green covered).
CREATE PROCEDURE dbo.Proc_CDispJMReport
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, ClientName, BranchID AS Branch, DealerCode AS RMName, GroupCode AS RMSCategory,
           CASE WHEN Holding <> 0 THEN (LedgerBal + Holding) * 100 / Holding ELSE 0 END AS GROSSNewPerc,
           CASE WHEN HoldingAHC <> 0 THEN (LedgerBal + HoldingAHC) * 100 / HoldingAHC ELSE 0 END AS VarNewPerc,
           CASE WHEN LedgerBal <> 0 THEN (M2MCash + M2MFO) * 100 / ABS(LedgerBal) ELSE 0 END AS MTMPerc, SpanMgn AS SPANErosion, Booked AS BookedPL,
           OptSellPrem - OptBuyPrem AS NETPREMIUM, Holding AS NOV, CASE WHEN EQSell > EQBuy THEN EQSell - EQBuy ELSE 0 END AS TDayShortSell,
           EQBuy - EQSell AS NetBuySell, M2MCash AS INTRADAY, SpanMgn AS SPAN, ExposureMgn AS Exposure, LedgerBal AS Ledger, 0 AS MTFLEDGER, 0 AS PAYIN,
           LedgerBal + Holding AS GROSS, LedgerBal + HoldingAHC AS NETVAR, LedgerBal + HoldingAHC - SpanMgn - ExposureMgn + M2MCash + M2MFO AS NETJM,
           LedgerBal + Holding - SpanMgn - ExposureMgn AS GROSS_Available, LedgerBal + HoldingAHC - SpanMgn - ExposureMgn AS VAR_Available,
           LedgerBal + HoldingAHC - SpanMgn - ExposureMgn + M2MCash + M2MFO AS JM_Available, HoldingAHC AS JMA, Holding AS GROUP1, 0 AS OTHERS,
           CASE WHEN SpanMgn + ExposureMgn <> 0 THEN (LedgerBal + Holding) * 100 / (SpanMgn + ExposureMgn) ELSE 0 END AS GROSSPerc,
           CASE WHEN SpanMgn + ExposureMgn <> 0 THEN (LedgerBal + HoldingAHC) * 100 / (SpanMgn + ExposureMgn) ELSE 0 END AS VARPerc,
           CASE WHEN SpanMgn + ExposureMgn <> 0 THEN (LedgerBal + HoldingAHC + M2MCash + M2MFO) * 100 / (SpanMgn + ExposureMgn) ELSE 0 END AS JMPerc,
           CASE WHEN M2MCash + M2MFO < 0 THEN M2MCash + M2MFO ELSE 0 END AS MTMLosses,
           CASE WHEN LedgerBal + HoldingAHC < SpanMgn + ExposureMgn THEN SpanMgn + ExposureMgn - LedgerBal - HoldingAHC ELSE 0 END AS SPANShortfall,
           Unclr_Cheques AS Unclearedchques, '' AS ClientRemarks,
           CASE WHEN LedgerBal + HoldingAHC - SpanMgn - ExposureMgn + M2MCash + M2MFO < 0 THEN 'Red' ELSE 'Green' END AS Color
    FROM dbo.vwClientRisk
    WHERE (LedgerBal <> 0 OR Holding <> 0 OR SpanMgn <> 0 OR EQBuy + EQSell <> 0) AND dbo.LoginSeesClient(@LoginID, BranchID) = 1
    ORDER BY ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_PELVODOR_EQRMSReport') IS NOT NULL DROP PROCEDURE dbo.Proc_PELVODOR_EQRMSReport
GO
-- clsBusLogic.JobbersAndSalesMIS EquityRMSGalroria (mdlReq_mYReports ProcessEquityRMSReport): per client of the login its ledger,
-- holdings (approved: collateral, unapproved: the rest), the day's equity buying, selling and short selling, margins and
-- M2M per segment, its debit by age, and the risk: debit as a percent of its approved holdings and the shortfall;
-- FO 1 for a client with F&O margin or M2M (the reply's colour flag); @Filter 1 only clients with a shortfall, @Percent
-- only those whose risk reaches it. @Filter1 stays unread: neither the server nor the data layer says which rows its
-- number picks.
CREATE PROCEDURE dbo.Proc_PELVODOR_EQRMSReport
    @LoginID varchar(20), @Filter int = 0, @Percent int = 0, @Filter1 int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, ClientName, BranchID AS BranchCode, FamilyCode, GroupCode, LedgerBal AS LedgerBalance, Unclr_Cheques AS ChequeRec,
           Collateral AS HoldApp, Collateral * HoldingAHC / CASE WHEN Holding <> 0 THEN Holding ELSE 1 END AS holdAppAHC, Holding - Collateral AS HoldUNApp,
           EQBuy, EQSell, CASE WHEN EQSell > EQBuy THEN EQSell - EQBuy ELSE 0 END AS EQShortSell, SpanMgn + ExposureMgn AS MarginFO, MarginCurrency,
           M2MCash, M2MFO, M2MCurrency, OptBuyPrem, OptSellPrem, T_7 AS D7ABV, T_7 AS D8ABV, T_7 AS D9ABV, T_7 AS D10ABV, T_15 AS D15ABV, T_30 AS D30ABV,
           T_30 AS D45ABV, T_30 AS D75ABV, CASE WHEN LedgerBal < 0 THEN -LedgerBal ELSE 0 END AS Debit,
           CASE WHEN Collateral <> 0 AND LedgerBal < 0 THEN -LedgerBal * 100 / Collateral ELSE 0 END AS RiskPerc,
           CASE WHEN LedgerBal + HoldingAHC + M2MCash < 0 THEN -(LedgerBal + HoldingAHC + M2MCash) ELSE 0 END AS ShortFall,
           CASE WHEN LedgerBal + HoldingAHC < SpanMgn + ExposureMgn THEN SpanMgn + ExposureMgn - LedgerBal - HoldingAHC ELSE 0 END AS MarginShortFall,
           CASE WHEN SpanMgn + ExposureMgn <> 0 OR M2MFO <> 0 THEN 1 ELSE 0 END AS FO, CASE WHEN Holding <> 0 THEN Collateral * 100 / Holding ELSE 0 END AS AppPercentage,
           CASE WHEN Holding <> 0 THEN (Holding - Collateral) * 100 / Holding ELSE 0 END AS UnAppPercentage
    FROM dbo.vwClientRisk
    WHERE (LedgerBal <> 0 OR Holding <> 0 OR EQBuy + EQSell <> 0) AND dbo.LoginSeesClient(@LoginID, BranchID) = 1
      AND (@Filter <> 1 OR LedgerBal + HoldingAHC + M2MCash < 0)
      AND (@Percent = 0 OR (Collateral <> 0 AND LedgerBal < 0 AND -LedgerBal * 100 / Collateral >= @Percent))
    ORDER BY ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_MeltelorRMSReport') IS NOT NULL DROP PROCEDURE dbo.Proc_MeltelorRMSReport
GO
-- clsBusLogic.ConcentrationAndGlobalSurveillance GetMeltelorRMSData (mdlReq_MoreReports.RiskAndRMSReports): per client of the login what is left of its ledger and
-- holdings after haircut, margin and M2M (Value).
CREATE PROCEDURE dbo.Proc_MeltelorRMSReport
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, LedgerBal + HoldingAHC - SpanMgn - ExposureMgn + M2MCash + M2MFO + M2MCurrency AS Value
    FROM dbo.vwClientRisk WHERE (LedgerBal <> 0 OR Holding <> 0 OR SpanMgn <> 0 OR EQBuy + EQSell <> 0) AND dbo.LoginSeesClient(@LoginID, BranchID) = 1
    ORDER BY ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_MeltelorRMSDetails') IS NOT NULL DROP PROCEDURE dbo.Proc_MeltelorRMSDetails
GO
-- clsBusLogic.ConcentrationAndGlobalSurveillance GetMeltelorRMSDetails (mdlReq_MoreReports.RiskAndRMSReports): the parts of a client's Proc_MeltelorRMSReport value.
CREATE PROCEDURE dbo.Proc_MeltelorRMSDetails
    @LoginID varchar(20), @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, ClientName, LedgerBal, Holding, HoldingAHC, SpanMgn, ExposureMgn, M2MCash, M2MFO, M2MCurrency,
           LedgerBal + HoldingAHC - SpanMgn - ExposureMgn + M2MCash + M2MFO + M2MCurrency AS Value
    FROM dbo.vwClientRisk WHERE ClientCode = @ClientCode AND dbo.LoginSeesClient(@LoginID, BranchID) = 1
END
GO
IF OBJECT_ID('dbo.Proc_CDispPortfolio') IS NOT NULL DROP PROCEDURE dbo.Proc_CDispPortfolio
GO
-- clsBusLogic.ConcentrationAndGlobalSurveillance GetGlobalSurvData (mdlReq_MoreReports.RiskAndRMSReports): per scrip held by the login's clients the number of
-- clients, quantity (lakhs) and value (crores), its share of all holdings and of the top five holders, and per branch
-- its clients and those with a debit over one lakh.
CREATE PROCEDURE dbo.Proc_CDispPortfolio
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT MAX(H.ISIN) AS ISIN, H.Symbol AS ScripName, COUNT(DISTINCT H.ClientCode) AS NoOfClients, SUM(H.DP + H.BEN + H.COLL) / 100000.0 AS Qty_Lacs,
           SUM(H.TotalValue) / 10000000.0 AS StockVal_Cr,
           CASE WHEN (SELECT SUM(A.TotalValue) FROM dbo.vwHolding A) > 0 THEN SUM(H.TotalValue) * 100 / (SELECT SUM(A.TotalValue) FROM dbo.vwHolding A) ELSE 0 END AS ScripConcentration_Member,
           CASE WHEN SUM(H.TotalValue) > 0 THEN MAX(H.TotalValue) * 100 / SUM(H.TotalValue) ELSE 0 END AS ScripConcentration_Top5,
           MAX(C.BranchID) AS BranchId, (SELECT COUNT(*) FROM dbo.CUSTOMERMASTER X WHERE X.BranchID = MAX(C.BranchID)) AS ClientsInBranch,
           (SELECT COUNT(*) FROM dbo.vwClientRisk R WHERE R.BranchID = MAX(C.BranchID) AND R.LedgerBal < -100000) AS OSDebit_1Lac
    FROM dbo.vwHolding H INNER JOIN dbo.CUSTOMERMASTER C ON C.ClientCode = H.ClientCode
    WHERE dbo.LoginSeesClient(@LoginID, C.BranchID) = 1
    GROUP BY H.Symbol ORDER BY 5 DESC
END
GO
IF OBJECT_ID('dbo.Proc_CDispPortfolioDetails') IS NOT NULL DROP PROCEDURE dbo.Proc_CDispPortfolioDetails
GO
-- clsBusLogic.ConcentrationAndGlobalSurveillance GetGlobalSurvDetails (mdlReq_MoreReports.RiskAndRMSReports): the login's clients' holdings; @Filter 1 only of clients
-- with a debit.
CREATE PROCEDURE dbo.Proc_CDispPortfolioDetails
    @LoginID varchar(20), @Filter smallint = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT H.ClientCode, R.ClientName, R.BranchID AS BranchId, H.ISIN, H.Symbol AS ScripName, H.DP + H.BEN + H.COLL AS Qty, H.Rate, H.TotalValue AS StockVal,
           R.LedgerBal
    FROM dbo.vwHolding H INNER JOIN dbo.vwClientRisk R ON R.ClientCode = H.ClientCode
    WHERE dbo.LoginSeesClient(@LoginID, R.BranchID) = 1 AND (@Filter <> 1 OR R.LedgerBal < 0)
    ORDER BY H.ClientCode, H.Symbol
END
GO
IF OBJECT_ID('dbo.Proc_CDispStandardMgn') IS NOT NULL DROP PROCEDURE dbo.Proc_CDispStandardMgn
GO
-- clsBusLogic.TradeApprovalsAndOIV GetSecurityMargin (mdlReq_MoreReports.DebitTradingAndPhysicalDelivery): the exposure and additional margin rates of the NSE F&O
-- underlyings (ExposureMargin) with their lot and last rate.
CREATE PROCEDURE dbo.Proc_CDispStandardMgn
AS
BEGIN
    SET NOCOUNT ON
    SELECT E.ScripName, ISNULL(E.ExposureMgn, 0) AS ExposureMgn, ISNULL(E.AddExpMgn, 0) AS AddExpMgn,
           ISNULL((SELECT MAX(S.MktLot) FROM dbo.ScripMaster S WHERE S.ExchType = 'D' AND S.Name = E.ScripName), 0) AS MktLot,
           ISNULL((SELECT MAX(S.LastRate) FROM dbo.ScripMaster S WHERE S.Exch = 'N' AND S.ExchType = 'C' AND S.Name = E.ScripName), 0) AS LastRate
    FROM dbo.ExposureMargin E WITH (NOLOCK) ORDER BY E.ScripName
END
GO
IF OBJECT_ID('dbo.proc_sp3') IS NOT NULL DROP PROCEDURE dbo.proc_sp3
GO
-- clsBusLogic.PledgeReports Getsp3 (mdlReq_MoreReports.SquareOffAndPledgeReports Processreport3): per client of the login with a debit, its debit against
-- its holdings after haircut and the day's cash sale.
CREATE PROCEDURE dbo.proc_sp3
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, ClientName, BranchID, -LedgerBal AS Debit, HoldingAHC, EQSell - EQBuy AS NetDaySell,
           CASE WHEN -LedgerBal > HoldingAHC THEN -LedgerBal - HoldingAHC ELSE 0 END AS Uncovered
    FROM dbo.vwClientRisk WHERE LedgerBal < 0 AND dbo.LoginSeesClient(@LoginID, BranchID) = 1 ORDER BY ClientCode
END
GO
IF OBJECT_ID('dbo.proc_sp3details') IS NOT NULL DROP PROCEDURE dbo.proc_sp3details
GO
-- clsBusLogic.PledgeReports Getsp3details (mdlReq_MoreReports.SquareOffAndPledgeReports ProcessReport3Details): a client's holdings.
CREATE PROCEDURE dbo.proc_sp3details
    @LoginID varchar(20), @ClientCode varchar(20)
AS
EXEC dbo.PROC_CashCollateralReport @ClientCode, @LoginID, ''
GO
IF OBJECT_ID('dbo.proc_sp4') IS NOT NULL DROP PROCEDURE dbo.proc_sp4
GO
-- clsBusLogic.PledgeReports Getsp4 (mdlReq_MoreReports.SquareOffAndPledgeReports Processreport4): per client of the login its margins and M2M against its
-- ledger and collateral; @filter 1 only clients short of margin.
CREATE PROCEDURE dbo.proc_sp4
    @LoginID varchar(20), @filter int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, ClientName, BranchID, LedgerBal, Collateral, SpanMgn, ExposureMgn, M2MFO,
           LedgerBal + Collateral + M2MFO - SpanMgn - ExposureMgn AS Available
    FROM dbo.vwClientRisk WHERE (SpanMgn <> 0 OR M2MFO <> 0) AND dbo.LoginSeesClient(@LoginID, BranchID) = 1
      AND (@filter <> 1 OR LedgerBal + Collateral + M2MFO < SpanMgn + ExposureMgn)
    ORDER BY ClientCode
END
GO
IF OBJECT_ID('dbo.proc_sp4Details1') IS NOT NULL DROP PROCEDURE dbo.proc_sp4Details1
GO
-- clsBusLogic.PledgeReports Getsp4Details1 (mdlReq_MoreReports.SquareOffAndPledgeReports): a client's F&O contracts with their margins.
CREATE PROCEDURE dbo.proc_sp4Details1
    @LoginID varchar(20), @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, SymbolSeries, NetQty, LastRate, NetValue, MTM, SPANMgn, ExposureMgn FROM dbo.vwPositionRows
    WHERE ClientCode = @ClientCode AND ExchType = 'D' AND dbo.LoginSeesClient(@LoginID, BranchID) = 1 ORDER BY Symbol, Expiry
END
GO
IF OBJECT_ID('dbo.PROC_SquareOfReport') IS NOT NULL DROP PROCEDURE dbo.PROC_SquareOfReport
GO
-- clsBusLogic.PledgeReports GetSquareOfReport (mdlReq_MoreReports.SquareOffAndPledgeReports): per client of the login whose ledger, holdings after haircut
-- and M2M no longer cover its margin, the amount to square off.
CREATE PROCEDURE dbo.PROC_SquareOfReport
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, ClientName, BranchID, LedgerBal, HoldingAHC, SpanMgn + ExposureMgn AS Margin, M2MCash + M2MFO AS M2M,
           SpanMgn + ExposureMgn - LedgerBal - HoldingAHC - M2MCash - M2MFO AS SquareOffAmt
    FROM dbo.vwClientRisk WHERE LedgerBal + HoldingAHC + M2MCash + M2MFO < SpanMgn + ExposureMgn AND dbo.LoginSeesClient(@LoginID, BranchID) = 1
    ORDER BY ClientCode
END
GO
IF OBJECT_ID('dbo.proc_SquareOfReportDetail') IS NOT NULL DROP PROCEDURE dbo.proc_SquareOfReportDetail
GO
-- clsBusLogic.PledgeReports GetSquareOfReportDetails (mdlReq_MoreReports.SquareOffAndPledgeReports): the open contracts of the clients of PROC_SquareOfReport.
CREATE PROCEDURE dbo.proc_SquareOfReportDetail
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.ClientCode, P.SymbolSeries, P.Exchange, P.NetQty, P.LastRate, P.NetValue, P.MTM
    FROM dbo.vwPositionRows P INNER JOIN dbo.vwClientRisk R ON R.ClientCode = P.ClientCode
    WHERE P.NetQty <> 0 AND R.LedgerBal + R.HoldingAHC + R.M2MCash + R.M2MFO < R.SpanMgn + R.ExposureMgn AND dbo.LoginSeesClient(@LoginID, R.BranchID) = 1
    ORDER BY P.ClientCode, P.Symbol
END
GO
IF OBJECT_ID('dbo.Proc_TotalSecurities') IS NOT NULL DROP PROCEDURE dbo.Proc_TotalSecurities
GO
-- clsBusLogic.ArbitrageAndBalanceHistory TotalSecuritiesNewReportdetails (mdlReq_MoreReports.LedBalHistoryAndPosnLimits): per terminal and F&O contract (expiry as D2N)
-- the day's bought and sold values, net quantity and M2M (absolute too), and the open values.
CREATE PROCEDURE dbo.Proc_TotalSecurities
AS
BEGIN
    SET NOCOUNT ON
    SELECT T.TerminalID, CASE WHEN T.OptionType = '' THEN 'FUT' ELSE 'OPT' END AS Instrument, T.Expiry AS ExpiryDt,
           T.Symbol, T.OptionType, T.StrikePrice, SUM(CASE WHEN T.BuySell = 'B' THEN T.Value ELSE 0 END) AS TradedBuyValue,
           SUM(CASE WHEN T.BuySell = 'S' THEN T.Value ELSE 0 END) AS TradedSellValue, SUM(CASE WHEN T.BuySell = 'B' THEN T.Qty ELSE -T.Qty END) AS NetQty,
           SUM(CASE WHEN T.BuySell = 'S' THEN T.Value ELSE -T.Value END) + SUM(CASE WHEN T.BuySell = 'B' THEN T.Qty ELSE -T.Qty END) * ISNULL(MAX(S.LastRate), MAX(T.Rate)) AS M2M,
           0 AS STT, 0 AS NPL, T.TerminalID AS TerminalAlias, 0 AS Constant, 'NSE' AS Exchange, MAX(ISNULL(T.BranchID, '')) AS Branchcode,
           ABS(SUM(CASE WHEN T.BuySell = 'S' THEN T.Value ELSE -T.Value END) + SUM(CASE WHEN T.BuySell = 'B' THEN T.Qty ELSE -T.Qty END) * ISNULL(MAX(S.LastRate), MAX(T.Rate))) AS ABSM2M,
           0 AS STT123, MAX(ISNULL(T.DealerID, '')) AS DealerCode,
           CASE WHEN SUM(CASE WHEN T.BuySell = 'B' THEN T.Qty ELSE -T.Qty END) > 0 THEN SUM(CASE WHEN T.BuySell = 'B' THEN T.Qty ELSE -T.Qty END) * ISNULL(MAX(S.LastRate), MAX(T.Rate)) ELSE 0 END AS OpenBuyValue,
           CASE WHEN SUM(CASE WHEN T.BuySell = 'B' THEN T.Qty ELSE -T.Qty END) < 0 THEN -SUM(CASE WHEN T.BuySell = 'B' THEN T.Qty ELSE -T.Qty END) * ISNULL(MAX(S.LastRate), MAX(T.Rate)) ELSE 0 END AS OpenSellValue,
           '' AS RegionCode, SUM(CASE WHEN T.BuySell = 'S' THEN T.Qty ELSE 0 END) AS TradedSell,
           CASE WHEN T.OptionType <> '' THEN SUM(CASE WHEN T.BuySell = 'S' THEN T.Value ELSE -T.Value END) ELSE 0 END AS M2MPremium,
           SUM(T.Value) AS Total
    FROM dbo.Trades T LEFT JOIN dbo.ScripMaster S ON S.Exch = T.Exch AND S.ExchType = T.ExchType AND CAST(S.ScripCode AS varchar(20)) = T.ScripCode
    WHERE T.Exch = 'N' AND T.ExchType = 'D'
    GROUP BY T.TerminalID, T.Symbol, T.Expiry, T.OptionType, T.StrikePrice ORDER BY T.TerminalID, T.Symbol, T.Expiry
END
GO
IF OBJECT_ID('dbo.Proc_CorpusData') IS NOT NULL DROP PROCEDURE dbo.Proc_CorpusData
GO
-- clsBusLogic.ArbitrageAndBalanceHistory CorpusData (mdlReq_MoreReports.ArbitrageVIIAndZoneRemarks SendCorpusDisplay): the corpus, with the day's deployment being the
-- funds the open cash positions and F&O margins use now.
CREATE PROCEDURE dbo.Proc_CorpusData
AS
BEGIN
    SET NOCOUNT ON
    SELECT C.BPS, C.Corpus, C.CummuAmtDepld,
           ISNULL((SELECT SUM(CASE WHEN P.ExchType = 'C' THEN ABS(P.NetValue) ELSE P.SPANMgn + P.ExposureMgn END) FROM dbo.vwPositionRows P), 0) AS Dailyamtdepld
    FROM dbo.CorpusData C
END
GO
IF OBJECT_ID('dbo.Proc_GetClientPosnHistoryDate') IS NOT NULL DROP PROCEDURE dbo.Proc_GetClientPosnHistoryDate
GO
-- clsBusLogic.ArbitrageAndBalanceHistory GetHistoryDates (mdlReq_MoreReports.HistoryAndOpenInterest): the days kept in the position history of a segment.
CREATE PROCEDURE dbo.Proc_GetClientPosnHistoryDate
    @Segment varchar(10) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT DISTINCT DataDt AS Datadt FROM dbo.ClientPositionHistory WITH (NOLOCK) WHERE dbo.SegMatches(@Segment, Exch, ExchType) = 1 ORDER BY 1 DESC
END
GO
IF OBJECT_ID('dbo.fn_LedHistBal') IS NOT NULL DROP FUNCTION dbo.fn_LedHistBal
GO
-- A day-end ledger row's balance in the segment a history request names: EQ and LB equity (cash and F&O), NSECurrLB
-- NSE currency, MCXCurrLB, MCXLB, NCDEXLB their own; '' the whole.
CREATE FUNCTION dbo.fn_LedHistBal (@Segment varchar(10), @Cash float, @FNO float, @Curr float, @MCX float, @NCDEX float, @MCXCurr float)
RETURNS float
AS
BEGIN
    IF @Segment IN ('EQ', 'LB') RETURN @Cash + @FNO
    IF @Segment = 'NSECurrLB' RETURN @Curr
    IF @Segment = 'MCXCurrLB' RETURN @MCXCurr
    IF @Segment = 'MCXLB' RETURN @MCX
    IF @Segment = 'NCDEXLB' RETURN @NCDEX
    RETURN @Cash + @FNO + @Curr + @MCX + @NCDEX + @MCXCurr
END
GO
IF OBJECT_ID('dbo.Proc_GetLedgerBalHistoryDate') IS NOT NULL DROP PROCEDURE dbo.Proc_GetLedgerBalHistoryDate
GO
-- clsBusLogic.ArbitrageAndBalanceHistory GetHistoryDates (mdlReq_MoreReports.HistoryAndOpenInterest): the days kept in the ledger balance history with a balance in
-- segment @Segment (dbo.fn_LedHistBal).
CREATE PROCEDURE dbo.Proc_GetLedgerBalHistoryDate
    @Segment varchar(10) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT DISTINCT DataDt AS Datadt FROM dbo.LedgerBalanceHistory WITH (NOLOCK)
    WHERE dbo.fn_LedHistBal(@Segment, CashLedBal, FNOLedBal, CurrLedBal, MCXLedBal, NCDEXLedBal, MCXCurrLedBal) <> 0 ORDER BY 1 DESC
END
GO
IF OBJECT_ID('dbo.Proc_ShowClientPositionHISTORY') IS NOT NULL DROP PROCEDURE dbo.Proc_ShowClientPositionHISTORY
GO
-- clsBusLogic.ArbitrageAndBalanceHistory GetClientPosnHistoryData (mdlReq_MoreReports.HistoryAndOpenInterest): a client's (or '' every client's of the login) positions
-- of a segment as they stood at the end of a day (@DataDt, D2N).
CREATE PROCEDURE dbo.Proc_ShowClientPositionHISTORY
    @ClientCode varchar(20), @DataDt varchar(20), @Segment varchar(10) = '', @LoginID varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, BranchID, ScripCode, Symbol AS ScripCodeNSE, SymbolSeries, BOD, Rate, BOD * Rate AS BODValue, BuyQty,
           CASE WHEN BuyQty <> 0 THEN BuyValue / BuyQty ELSE 0 END AS BuyPrice, BuyValue, SellQty, CASE WHEN SellQty <> 0 THEN SellValue / SellQty ELSE 0 END AS SellPrice,
           SellValue, BOD + BuyQty - SellQty AS NetQty, (BOD + BuyQty - SellQty) * LastRate AS NetValue
    FROM dbo.ClientPositionHistory WITH (NOLOCK)
    WHERE DataDt = CAST(@DataDt AS int) AND (@ClientCode = '' OR ClientCode = @ClientCode) AND dbo.SegMatches(@Segment, Exch, ExchType) = 1
      AND dbo.LoginSeesClient(@LoginID, BranchID) = 1
    ORDER BY ClientCode, Symbol
END
GO
IF OBJECT_ID('dbo.Proc_ShowLedgerHistory') IS NOT NULL DROP PROCEDURE dbo.Proc_ShowLedgerHistory
GO
-- clsBusLogic.ArbitrageAndBalanceHistory GetClientledBalHistoryData (mdlReq_MoreReports.ArbitrageVIIAndZoneRemarks): a client's day-end ledger balances per segment, the
-- days with a balance in segment @Segment (dbo.fn_LedHistBal).
CREATE PROCEDURE dbo.Proc_ShowLedgerHistory
    @ClientCode varchar(20), @Segment varchar(10) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, CashLedBal AS BOCash, FNOLedBal AS BOFNO, Collateral,
           CashLedBal + FNOLedBal + CurrLedBal + MCXLedBal + NCDEXLedBal + MCXCurrLedBal AS LedBal, CurrLedBal AS BOCurrency,
           MCXCurrLedBal AS BOMCXCurr, MCXLedBal AS BOMCX, NCDEXLedBal AS BONCDEX, DataDt AS Datadt
    FROM dbo.LedgerBalanceHistory WITH (NOLOCK) WHERE ClientCode = @ClientCode
      AND dbo.fn_LedHistBal(@Segment, CashLedBal, FNOLedBal, CurrLedBal, MCXLedBal, NCDEXLedBal, MCXCurrLedBal) <> 0 ORDER BY DataDt DESC
END
GO
IF OBJECT_ID('dbo.Proc_ShowBranchWiseLedgerHistory') IS NOT NULL DROP PROCEDURE dbo.Proc_ShowBranchWiseLedgerHistory
GO
-- clsBusLogic.ArbitrageAndBalanceHistory GetBranchWiseledBalHistoryData (mdlReq_MoreReports.LedBalHistoryAndPosnLimits): per branch of the login the day-end ledger
-- balances of its clients on a day, of the clients with a balance in segment @Segment (dbo.fn_LedHistBal).
CREATE PROCEDURE dbo.Proc_ShowBranchWiseLedgerHistory
    @LoginID varchar(20), @Segment varchar(10) = '', @DataDt varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT ISNULL(C.BranchID, '') AS BranchCode, SUM(H.CashLedBal) AS CashLedBal, SUM(H.FNOLedBal) AS FNOLedBal, SUM(H.Collateral) AS Collateral,
           SUM(H.CashLedBal + H.FNOLedBal + H.CurrLedBal + H.MCXLedBal + H.NCDEXLedBal + H.MCXCurrLedBal) AS TotalLedBal, SUM(H.CurrLedBal) AS CurrencyLedBal,
           SUM(H.MCXCurrLedBal) AS MCXCurrLedBal, SUM(H.MCXLedBal) AS MCXLedBal, SUM(H.NCDEXLedBal) AS NCDEXLedBal
    FROM dbo.LedgerBalanceHistory H INNER JOIN dbo.CUSTOMERMASTER C ON C.ClientCode = H.ClientCode
    WHERE H.DataDt = CAST(@DataDt AS int) AND dbo.LoginSeesClient(@LoginID, C.BranchID) = 1
      AND dbo.fn_LedHistBal(@Segment, H.CashLedBal, H.FNOLedBal, H.CurrLedBal, H.MCXLedBal, H.NCDEXLedBal, H.MCXCurrLedBal) <> 0
    GROUP BY ISNULL(C.BranchID, '') ORDER BY 1
END
GO
IF OBJECT_ID('dbo.Proc_ShowLedgerBranchHistory') IS NOT NULL DROP PROCEDURE dbo.Proc_ShowLedgerBranchHistory
GO
-- clsBusLogic.ArbitrageAndBalanceHistory GetBranchWiseledBalHistoryDetails (mdlReq_MoreReports.HistoryAndOpenInterest): the day-end ledger balances of a branch's clients
-- with a balance in segment @Segment (dbo.fn_LedHistBal).
CREATE PROCEDURE dbo.Proc_ShowLedgerBranchHistory
    @BranchCode varchar(20), @DataDt varchar(20), @LoginID varchar(20) = '', @Segment varchar(10) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT ISNULL(C.BranchID, '') AS BranchCode, H.ClientCode, H.CashLedBal, H.FNOLedBal, H.Collateral,
           H.CashLedBal + H.FNOLedBal + H.CurrLedBal + H.MCXLedBal + H.NCDEXLedBal + H.MCXCurrLedBal AS TotalLedBal, H.CurrLedBal AS CurrencyLedBal,
           H.MCXCurrLedBal, H.MCXLedBal, H.NCDEXLedBal, H.DataDt
    FROM dbo.LedgerBalanceHistory H INNER JOIN dbo.CUSTOMERMASTER C ON C.ClientCode = H.ClientCode
    WHERE H.DataDt = CAST(@DataDt AS int) AND ISNULL(C.BranchID, '') = @BranchCode AND dbo.LoginSeesClient(@LoginID, C.BranchID) = 1
      AND dbo.fn_LedHistBal(@Segment, H.CashLedBal, H.FNOLedBal, H.CurrLedBal, H.MCXLedBal, H.NCDEXLedBal, H.MCXCurrLedBal) <> 0
    ORDER BY H.ClientCode
END
GO

-- ===== The cash details of report 4 and the bhav/holding files' list (clsBusLogic.PledgeReports, .VouchersAndCTCL) =====
IF OBJECT_ID('dbo.PROC_sp4details2') IS NOT NULL DROP PROCEDURE dbo.PROC_sp4details2
GO
-- clsBusLogic.PledgeReports Getsp4Details2 (mdlReq_MoreReports.SquareOffAndPledgeReports Processreport4Details2, ReqHighDeliviriesDet2): a client's cash
-- positions (proc_sp4Details1 gives its F&O ones): BOD, the day's buys and sells, the last rate and the net value.
CREATE PROCEDURE dbo.PROC_sp4details2
    @ClientCode varchar(20), @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, SymbolSeries, BOD, Rate, BuyQty, SellQty, SellValue, LastRate, NetValue, SPANMgn, ExposureMgn FROM dbo.vwPositionRows
    WHERE ClientCode = @ClientCode AND ExchType = 'C' AND dbo.LoginSeesClient(@LoginID, BranchID) = 1 ORDER BY Exch, Symbol
END
GO
IF OBJECT_ID('dbo.Holding') IS NOT NULL DROP TABLE dbo.Holding
GO
-- The day's files to upload (clsBusLogic.VouchersAndCTCL GetLastRateStatus reads the BSE and NSE bhav copies, GetDataForUpload the
-- others): Status 1 once uploaded.
CREATE TABLE dbo.Holding (
    TableName varchar(50) NOT NULL,
    FileName varchar(300) NULL,
    Status int NOT NULL DEFAULT 0
)
GO
