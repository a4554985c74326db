-- The client-specific report families the client program asks the server for (xHawkEyeServer mdlReq_ClientSpecific and the
-- mdlReq_<client> modules: Lanvira, DALNELIX, MINEZO, EVNOBEX, Galroria, Globe, Dorlalix, Consortium, EvlaLia, Raldavel,
-- Alvomex, Enrich, SRE, EvdeRia, Synergy, Galvetro; xHawkEyeDataLayer clsBusLogic.*). Most are one row per client of the login with
-- its ledger, the day's cash and F&O figures, margins and holdings under the names each report reads; they select them
-- from the view DashClientRisk below, built on 240's views of the trades, positions, margins, ledger and holdings.
-- Loaded by the SQL Server stand-in (stubs/SqlServer) at start, in file-name order, batch by batch (GO); after 240.

IF OBJECT_ID('dbo.DashPosnClient') IS NOT NULL DROP VIEW dbo.DashPosnClient
GO
-- Each client's day by segment: cash purchases and sales (all, of A category scrips), M2M per segment, futures and
-- options M2M, option premium bought and sold, the open option value, turnover, cash short sales (open net sales at the
-- last rate), the F&O exposure (open quantity at the last rate) and net position, the cash BOD and net quantity and the
-- cash value at risk (open value x haircut).
CREATE VIEW dbo.DashPosnClient AS
SELECT ClientCode,
       SUM(CASE WHEN Segment IN ('NC', 'BC') THEN BuyQty ELSE 0 END) AS CashBuyQty, SUM(CASE WHEN Segment IN ('NC', 'BC') THEN BuyValue ELSE 0 END) AS CashBuyValue,
       SUM(CASE WHEN Segment IN ('NC', 'BC') THEN SellQty ELSE 0 END) AS CashSellQty, SUM(CASE WHEN Segment IN ('NC', 'BC') THEN SellValue ELSE 0 END) AS CashSellValue,
       SUM(CASE WHEN Segment IN ('NC', 'BC') THEN M2M ELSE 0 END) AS CashM2M, SUM(CASE WHEN Segment IN ('NF', 'BF') THEN M2M ELSE 0 END) AS FNOM2M,
       SUM(CASE WHEN Segment IN ('NF', 'BF') AND CPType = '' THEN M2M ELSE 0 END) AS FutM2M, SUM(CASE WHEN Segment IN ('NF', 'BF') AND CPType <> '' THEN M2M ELSE 0 END) AS OptM2M,
       SUM(CASE WHEN Segment = 'NCU' THEN M2M ELSE 0 END) AS CurrM2M, SUM(CASE WHEN Segment = 'MCX' THEN M2M ELSE 0 END) AS MCXM2M,
       SUM(CASE WHEN Segment = 'NCDEX' THEN M2M ELSE 0 END) AS NCDEXM2M,
       SUM(CASE WHEN Segment IN ('NF', 'BF') AND CPType <> '' THEN BuyValue ELSE 0 END) AS OptBuyPrem,
       SUM(CASE WHEN Segment IN ('NF', 'BF') AND CPType <> '' THEN SellValue ELSE 0 END) AS OptSellPrem,
       SUM(CASE WHEN Segment IN ('NF', 'BF') AND CPType <> '' THEN NetQty * LTP ELSE 0 END) AS OptionValue,
       SUM(CASE WHEN Segment IN ('NF', 'BF') AND CPType <> '' THEN BODQty * BODRate ELSE 0 END) AS BODOptionValue,
       SUM(CASE WHEN Segment IN ('NF', 'BF') THEN BuyValue ELSE 0 END) AS FNOBuyValue, SUM(CASE WHEN Segment IN ('NF', 'BF') THEN SellValue ELSE 0 END) AS FNOSellValue,
       SUM(CASE WHEN Segment = 'NCU' THEN BuyValue + SellValue ELSE 0 END) AS CurrTO, SUM(CASE WHEN Segment IN ('MCX', 'NCDEX') THEN BuyValue + SellValue ELSE 0 END) AS CommTO,
       SUM(CASE WHEN Segment IN ('NC', 'BC') AND NetQty < 0 THEN -NetQty * LTP ELSE 0 END) AS ShortSell,
       SUM(CASE WHEN Segment IN ('NF', 'BF') THEN ABS(NetQty) * LTP ELSE 0 END) AS FNOExposure,
       SUM(CASE WHEN Segment IN ('NF', 'BF') THEN NetQty ELSE 0 END) AS FNONetQty, SUM(CASE WHEN Segment IN ('NF', 'BF') THEN NetQty * LTP ELSE 0 END) AS FNONetValue,
       SUM(CASE WHEN Segment IN ('NC', 'BC') THEN BODQty ELSE 0 END) AS CashBODQty, SUM(CASE WHEN Segment IN ('NC', 'BC') THEN NetQty ELSE 0 END) AS CashNetQty,
       SUM(CASE WHEN Segment IN ('NC', 'BC') THEN ABS(NetQty) * LTP * Haircut / 100 ELSE 0 END) AS CashVaR,
       SUM(CASE WHEN Segment = 'NC' THEN BuyValue + SellValue ELSE 0 END) AS NSECashTO, SUM(CASE WHEN Segment = 'BC' THEN BuyValue + SellValue ELSE 0 END) AS BSECashTO,
       SUM(CASE WHEN Segment IN ('NC', 'BC') AND AZCat = 'A' THEN BuyValue ELSE 0 END) AS CashBuyA, SUM(CASE WHEN Segment IN ('NC', 'BC') AND AZCat = 'A' THEN SellValue ELSE 0 END) AS CashSellA,
       SUM(BuyValue + SellValue) AS TurnOver, SUM(M2M) AS TotalM2M
FROM dbo.DashPosition GROUP BY ClientCode
GO
IF OBJECT_ID('dbo.DashMarginClient') IS NOT NULL DROP VIEW dbo.DashMarginClient
GO
-- Each client's margins by segment, now and at the start of the day (Init*), with MCX/NCDEX tender, additional and
-- special margins.
CREATE VIEW dbo.DashMarginClient AS
SELECT ClientCode,
       SUM(CASE WHEN Segment = 'NF' THEN SpanMgn ELSE 0 END) AS FNOSpan, SUM(CASE WHEN Segment = 'NF' THEN ExposureMgn ELSE 0 END) AS FNOExp,
       SUM(CASE WHEN Segment = 'NF' THEN InitSpanMgn ELSE 0 END) AS FNOInitSpan, SUM(CASE WHEN Segment = 'NF' THEN InitExpMgn ELSE 0 END) AS FNOInitExp,
       SUM(CASE WHEN Segment = 'NCU' THEN SpanMgn ELSE 0 END) AS CurrSpan, SUM(CASE WHEN Segment = 'NCU' THEN ExposureMgn ELSE 0 END) AS CurrExp,
       SUM(CASE WHEN Segment = 'NCU' THEN InitSpanMgn + InitExpMgn ELSE 0 END) AS CurrInitMgn,
       SUM(CASE WHEN Segment = 'MCX' THEN SpanMgn ELSE 0 END) AS MCXSpan, SUM(CASE WHEN Segment = 'MCX' THEN ExposureMgn ELSE 0 END) AS MCXExp,
       SUM(CASE WHEN Segment = 'MCX' THEN InitSpanMgn + InitExpMgn ELSE 0 END) AS MCXInitMgn,
       SUM(CASE WHEN Segment = 'NCDEX' THEN SpanMgn ELSE 0 END) AS NCDEXSpan, SUM(CASE WHEN Segment = 'NCDEX' THEN ExposureMgn ELSE 0 END) AS NCDEXExp,
       SUM(CASE WHEN Segment = 'NCDEX' THEN InitSpanMgn + InitExpMgn ELSE 0 END) AS NCDEXInitMgn,
       SUM(TendMgn) AS TendMgn, SUM(AddMgn) AS AddMgn, SUM(SpecialMgn) AS SpecialMgn
FROM dbo.DashMargin GROUP BY ClientCode
GO
IF OBJECT_ID('dbo.DashHoldClient') IS NOT NULL DROP VIEW dbo.DashHoldClient
GO
-- Each client's holdings at the last rate, before and after haircut: all, of A and Z category, in its DP, the broker's
-- beneficiary account, as collateral and in the pool.
CREATE VIEW dbo.DashHoldClient AS
SELECT ClientCode, SUM(TotalQty * Rate) AS HoldValue, SUM(TotalQty * Rate * (100 - Haircut) / 100) AS HoldAHC,
       SUM(CASE WHEN AZCat = 'A' THEN TotalQty * Rate ELSE 0 END) AS ACat, SUM(CASE WHEN AZCat = 'A' THEN TotalQty * Rate * (100 - Haircut) / 100 ELSE 0 END) AS ACatAHC,
       SUM(CASE WHEN AZCat = 'Z' THEN TotalQty * Rate ELSE 0 END) AS ZCat, SUM(CASE WHEN AZCat = 'Z' THEN TotalQty * Rate * (100 - Haircut) / 100 ELSE 0 END) AS ZCatAHC,
       SUM(DPQty * Rate) AS DPValue, SUM(DPQty * Rate * (100 - Haircut) / 100) AS DPAHC, SUM(BenQty * Rate) AS BenValue,
       SUM(BenQty * Rate * (100 - Haircut) / 100) AS BenAHC, SUM(CollQty * Rate) AS CollValue, SUM(CollQty * Rate * (100 - Haircut) / 100) AS CollAHC,
       SUM(PoolQty * Rate) AS PoolValue
FROM dbo.DashHolding GROUP BY ClientCode
GO
IF OBJECT_ID('dbo.DashClientRisk') IS NOT NULL DROP VIEW dbo.DashClientRisk
GO
-- One row per client of the master: its details and limits, ledger (equity, commodity, all, today's entries, age in days
-- of the oldest entry), cheques received and not yet posted (ChequeUpload), the day's figures, margins (TotalMgn now,
-- InitTotalMgn at the start of the day) and holdings, and what they leave: NetFund = ledger + cheques + holdings after
-- haircut + M2M - margin - short sales.
CREATE VIEW dbo.DashClientRisk AS
SELECT R.*, R.LedgerBal + R.ChequeRecd + R.HoldAHC + R.TotalM2M - R.TotalMgn - R.ShortSell AS NetFund,
       CASE WHEN R.LedgerBal + R.ChequeRecd + R.HoldAHC <= 0 THEN 0 ELSE R.TotalMgn * 100 / (R.LedgerBal + R.ChequeRecd + R.HoldAHC) END AS MarginPerc,
       CASE WHEN R.LedgerBal + R.ChequeRecd <= 0 THEN 0 ELSE -R.TotalM2M * 100 / (R.LedgerBal + R.ChequeRecd) END AS M2MPerc
FROM (SELECT C.ClientCode, C.ClientName, C.BranchID, ISNULL(B.BranchName, C.BranchID) AS BranchName, C.FamilyCode, C.SubBrokerCode,
             C.DealerID, C.RMCode, ISNULL(T.EntityName, '') AS RMName, C.Category, C.POA, C.Mobile, C.EmailId,
             ISNULL((SELECT SUM(L.LedgerBal) FROM dbo.DashLedger L WHERE L.ClientCode = C.ClientCode AND L.Segment <> 'COMMODITY'), 0) AS LedEquity,
             ISNULL((SELECT SUM(L.LedgerBal) FROM dbo.DashLedger L WHERE L.ClientCode = C.ClientCode AND L.Segment = 'COMMODITY'), 0) AS LedComm,
             ISNULL((SELECT SUM(L.LedgerBal) FROM dbo.DashLedger L WHERE L.ClientCode = C.ClientCode), 0) AS LedgerBal,
             ISNULL((SELECT SUM(Q.Amount) FROM dbo.ChequeUpload Q WHERE Q.ClientCode = C.ClientCode AND Q.Posted = 0), 0) AS ChequeRecd,
             ISNULL(P.CashBuyQty, 0) AS CashBuyQty, ISNULL(P.CashBuyValue, 0) AS CashBuyValue, ISNULL(P.CashSellQty, 0) AS CashSellQty,
             ISNULL(P.CashSellValue, 0) AS CashSellValue, ISNULL(P.CashM2M, 0) AS CashM2M, ISNULL(P.FNOM2M, 0) AS FNOM2M, ISNULL(P.FutM2M, 0) AS FutM2M,
             ISNULL(P.OptM2M, 0) AS OptM2M, ISNULL(P.CurrM2M, 0) AS CurrM2M, ISNULL(P.MCXM2M, 0) AS MCXM2M, ISNULL(P.NCDEXM2M, 0) AS NCDEXM2M,
             ISNULL(P.OptBuyPrem, 0) AS OptBuyPrem, ISNULL(P.OptSellPrem, 0) AS OptSellPrem, ISNULL(P.OptionValue, 0) AS OptionValue,
             ISNULL(P.BODOptionValue, 0) AS BODOptionValue, ISNULL(P.FNOBuyValue, 0) AS FNOBuyValue, ISNULL(P.FNOSellValue, 0) AS FNOSellValue,
             ISNULL(P.CurrTO, 0) AS CurrTO, ISNULL(P.CommTO, 0) AS CommTO, ISNULL(P.ShortSell, 0) AS ShortSell, ISNULL(P.FNOExposure, 0) AS FNOExposure,
             ISNULL(P.TurnOver, 0) AS TurnOver, ISNULL(P.TotalM2M, 0) AS TotalM2M, ISNULL(P.FNONetQty, 0) AS FNONetQty,
             ISNULL(P.FNONetValue, 0) AS FNONetValue, ISNULL(P.CashBODQty, 0) AS CashBODQty, ISNULL(P.CashNetQty, 0) AS CashNetQty,
             ISNULL(P.CashVaR, 0) AS CashVaR, ISNULL(P.NSECashTO, 0) AS NSECashTO, ISNULL(P.BSECashTO, 0) AS BSECashTO,
             ISNULL(P.CashBuyA, 0) AS CashBuyA, ISNULL(P.CashSellA, 0) AS CashSellA, C.ExposureLimit, C.MarginLimit,
             ISNULL((SELECT SUM(CASE WHEN L.DrCr = 'C' THEN L.Amount ELSE -L.Amount END) FROM dbo.Ledger L WHERE L.ClientCode = C.ClientCode
                     AND DATEDIFF(day, L.VoucherDate, GETDATE()) = 0), 0) AS LedToday,
             ISNULL((SELECT MAX(DATEDIFF(day, L.VoucherDate, GETDATE())) FROM dbo.Ledger L WHERE L.ClientCode = C.ClientCode), 0) AS LedAgeDays,
             ISNULL(M.FNOSpan, 0) AS FNOSpan, ISNULL(M.FNOExp, 0) AS FNOExp, ISNULL(M.FNOInitSpan, 0) AS FNOInitSpan, ISNULL(M.FNOInitExp, 0) AS FNOInitExp,
             ISNULL(M.CurrSpan, 0) AS CurrSpan, ISNULL(M.CurrExp, 0) AS CurrExp, ISNULL(M.CurrInitMgn, 0) AS CurrInitMgn,
             ISNULL(M.MCXSpan, 0) AS MCXSpan, ISNULL(M.MCXExp, 0) AS MCXExp, ISNULL(M.MCXInitMgn, 0) AS MCXInitMgn,
             ISNULL(M.NCDEXSpan, 0) AS NCDEXSpan, ISNULL(M.NCDEXExp, 0) AS NCDEXExp, ISNULL(M.NCDEXInitMgn, 0) AS NCDEXInitMgn,
             ISNULL(M.TendMgn, 0) AS TendMgn, ISNULL(M.AddMgn, 0) AS AddMgn, ISNULL(M.SpecialMgn, 0) AS SpecialMgn,
             ISNULL(M.FNOSpan + M.FNOExp + M.CurrSpan + M.CurrExp + M.MCXSpan + M.MCXExp + M.NCDEXSpan + M.NCDEXExp, 0) AS TotalMgn,
             ISNULL(M.FNOInitSpan + M.FNOInitExp + M.CurrInitMgn + M.MCXInitMgn + M.NCDEXInitMgn, 0) AS InitTotalMgn,
             ISNULL(H.HoldValue, 0) AS HoldValue, ISNULL(H.HoldAHC, 0) AS HoldAHC, ISNULL(H.ACat, 0) AS ACat, ISNULL(H.ACatAHC, 0) AS ACatAHC,
             ISNULL(H.ZCat, 0) AS ZCat, ISNULL(H.ZCatAHC, 0) AS ZCatAHC, ISNULL(H.DPValue, 0) AS DPValue, ISNULL(H.DPAHC, 0) AS DPAHC,
             ISNULL(H.BenValue, 0) AS BenValue, ISNULL(H.BenAHC, 0) AS BenAHC, ISNULL(H.CollValue, 0) AS CollValue, ISNULL(H.CollAHC, 0) AS CollAHC,
             ISNULL(H.PoolValue, 0) AS PoolValue
      FROM dbo.DashClients C
      LEFT JOIN dbo.BranchMaster B ON B.BranchID = C.BranchID
      LEFT JOIN dbo.DashTargets T ON T.EntityType = 'RM' AND T.EntityID = C.RMCode
      LEFT JOIN dbo.DashPosnClient P ON P.ClientCode = C.ClientCode
      LEFT JOIN dbo.DashMarginClient M ON M.ClientCode = C.ClientCode
      LEFT JOIN dbo.DashHoldClient H ON H.ClientCode = C.ClientCode) R
GO

-- ===== Client reports, one row per client (DashClientRisk) =====

IF OBJECT_ID('dbo.DashFilterFits') IS NOT NULL DROP FUNCTION dbo.DashFilterFits
GO
-- 1 when a client fits the reports' @FilterType / @FilterOption pair (as PROC_CombinedMarginMonitor reads it): 1 the
-- clients of family @FilterOption, 2 of branch @FilterOption, any other type (or no option) every client.
CREATE FUNCTION dbo.DashFilterFits (@FilterType int, @FilterOption varchar(50), @FamilyCode varchar(20), @BranchID varchar(20))
RETURNS int
AS
BEGIN
    IF ISNULL(@FilterOption, '') = '' RETURN 1
    IF @FilterType = 1 AND ISNULL(@FamilyCode, '') <> @FilterOption RETURN 0
    IF @FilterType = 2 AND ISNULL(@BranchID, '') <> @FilterOption RETURN 0
    RETURN 1
END
GO

IF OBJECT_ID('dbo.Proc_AgriNonAgriRiskReport') IS NOT NULL DROP PROCEDURE dbo.Proc_AgriNonAgriRiskReport
GO
-- clsBusLogic.SurveillanceAndObligations.GetAgriNonAgriRiskReportData (mdlReq_DALNELIX): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.Proc_AgriNonAgriRiskReport
    @LoginId varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.ClientName, R.BranchID AS BranchCode, R.LedgerBal AS LedBal,
           R.LedgerBal + R.ChequeRecd + R.CashSellValue - R.CashBuyValue AS UpdatedLed, R.ChequeRecd AS UnClrChq,
           R.MCXSpan AS MCXAgriSpanMgn, R.MCXSpan AS MCXNonAgriSpanMgn, R.NCDEXSpan AS NCDEXAgriSpanMgn,
           R.NCDEXSpan AS NCDEXNonAgriSpanMgn, R.MCXSpan + R.MCXExp + R.NCDEXSpan + R.NCDEXExp AS MCXNCDEXAgriSpanMgn,
           R.MCXSpan + R.MCXExp + R.NCDEXSpan + R.NCDEXExp AS MCXNCDEXNonAgriSpanMgn, R.NetFund AS NetAvailable,
           R.AddMgn AS MCXAddMgn, R.AddMgn AS NCDEXAddMgn, R.TotalMgn AS TotMgn,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS MgnShortfall, R.MarginPerc AS MgnPerc,
           R.TotalM2M AS MTM, R.M2MPerc AS MTMPerc
    FROM dbo.DashClientRisk R
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginId)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_ALLSegmentSummaryReport') IS NOT NULL DROP PROCEDURE dbo.PROC_ALLSegmentSummaryReport
GO
-- clsBusLogic.M2MAndPortfolioReports.GetJMAllSegmentSummary (mdlReq_EvdeRia): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.PROC_ALLSegmentSummaryReport
    @LoginID varchar(50),
    @Type int
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.BranchID, R.BranchName, R.ClientName, R.ClientCode, R.RMName, R.BranchName AS Region,
           R.Category AS Products, R.CashBuyValue AS BuyValue, R.CashSellValue AS SellValue,
           CAST(0 AS float) AS BOCurrency, CAST(0 AS float) AS BOMXU, R.LedComm AS BOMCX, CAST(0 AS float) AS BONCDEX,
           R.TotalM2M AS ProfitLoss, R.TurnOver AS NetTurnOver, R.TurnOver AS TotalTurnOver,
           R.LedgerBal + R.ChequeRecd + R.CashSellValue - R.CashBuyValue AS NetLedBal, R.FNOSpan AS SpanMgn,
           R.FNOExp AS ExposureMgn, R.CollValue AS Collateral, R.FNOSpan - R.FNOInitSpan AS SpanIncDec,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS ShortFall,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS SpanShortFall, R.TotalM2M AS LedgerMTM,
           R.FNOExposure AS OP, R.OptBuyPrem AS BuyOptPrem, R.OptSellPrem AS SellOptPrem,
           R.OptSellPrem - R.OptBuyPrem AS BSOptPrem, R.OptionValue AS OptValLTP, R.OptM2M, R.HoldAHC AS CollAHCExch,
           R.HoldValue AS CollGrossVal, R.ChequeRecd AS UnclearedCheques
    FROM dbo.DashClientRisk R
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID)
      AND (@Type = 1 OR R.LedgerBal <> 0 OR R.TurnOver <> 0 OR R.TotalMgn <> 0 OR R.HoldValue <> 0)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_ALM_BODMargin') IS NOT NULL DROP PROCEDURE dbo.PROC_ALM_BODMargin
GO
-- clsBusLogic.NakedShortAndLanviraReports.GetLanviraBODMArginReport (mdlReq_Lanvira): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.PROC_ALM_BODMargin
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.ClientName, R.BranchID, R.LedgerBal AS LedBal, R.ChequeRecd AS Cheque,
           R.FNOSpan + R.FNOExp AS FNOMargin, R.ShortSell, R.LedgerBal + R.HoldValue AS GrossBalance, R.ACat, R.ACatAHC,
           R.NetFund AS NetMargin, R.MarginPerc, R.ZCat, R.OptSellPrem - R.OptBuyPrem AS OptionDrCr,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS LiquidateValue, R.FNOSpan AS SPANMargin,
           CASE WHEN R.TurnOver > 0 THEN 1 ELSE 0 END AS OnlineClients
    FROM dbo.DashClientRisk R
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_ALM_CASHFNO') IS NOT NULL DROP PROCEDURE dbo.PROC_ALM_CASHFNO
GO
-- clsBusLogic.NakedShortAndLanviraReports.GetLanviraCashFNNOReport (mdlReq_Lanvira): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.PROC_ALM_CASHFNO
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.ClientName, R.LedgerBal AS LedBal, R.ChequeRecd AS Cheque,
           R.LedgerBal + R.ChequeRecd + R.CashSellValue - R.CashBuyValue AS DayLedger, R.CollValue AS Collateral,
           R.CashBuyValue AS NetBuy, R.CashSellValue AS NetSell, R.ShortSell,
           R.CashSellValue - R.CashBuyValue AS NetBuySell, R.OptSellPrem - R.OptBuyPrem AS OptionDrCr,
           R.FNOSpan AS TotalSpan, R.TotalMgn AS TotalExposure, R.TotalMgn, R.CashM2M, R.FNOM2M, R.TotalM2M, R.M2MPerc,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS Shortage
    FROM dbo.DashClientRisk R
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_ALM_Consolidate') IS NOT NULL DROP PROCEDURE dbo.PROC_ALM_Consolidate
GO
-- clsBusLogic.NakedShortAndLanviraReports.GetLanviraConsolidateReport (mdlReq_Lanvira): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.PROC_ALM_Consolidate
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.BranchID, R.LedgerBal AS BODLedger,
           R.LedgerBal + R.ChequeRecd + R.CashSellValue - R.CashBuyValue AS UpdatedLedger, R.CashM2M, R.FNOM2M,
           R.CurrM2M, R.CollValue AS Collateral, R.OptSellPrem - R.OptBuyPrem AS OptionDrCr, R.M2MPerc, R.ZCat,
           R.OptionValue, CASE WHEN R.OptionValue = 0 THEN 0 ELSE R.OptM2M * 100 / ABS(R.OptionValue) END AS OptM2MPerC
    FROM dbo.DashClientRisk R
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_ALM_FNOReport') IS NOT NULL DROP PROCEDURE dbo.Proc_ALM_FNOReport
GO
-- clsBusLogic.NakedShortAndLanviraReports.GetLanviraFNOReport (mdlReq_Lanvira): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.Proc_ALM_FNOReport
    @BranchCode varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.BranchName, CASE WHEN R.POA = 'Y' THEN 1 ELSE 0 END AS ID,
           R.LedgerBal + R.ChequeRecd + R.CashSellValue - R.CashBuyValue AS UpdatedLedgerBalance,
           R.LedgerBal AS LedBalFNO, R.CollValue AS Collateral, R.CashM2M AS BPLM2M, R.FNOM2M, R.CurrM2M, R.CashM2M,
           R.TotalM2M AS NetM2M, R.OptBuyPrem, R.OptSellPrem, R.OptSellPrem - R.OptBuyPrem AS Optbrok,
           R.OptSellPrem - R.OptBuyPrem AS OptPrem, R.FNOInitSpan AS PrevSpnMgn, R.FNOInitExp AS PrevExMgn,
           R.FNOSpan AS CurrSpnMg, R.FNOExp AS CurrExpMgn, R.CurrInitMgn AS PrevSPANMgnCURR,
           R.CurrInitMgn AS PrevExpMgnCURR, R.CurrSpan AS CurrSpnMgnCurr, R.CurrExp AS CurrExpMgnCurr, R.RMName,
           CASE WHEN R.NetFund < 0 THEN 'Shortfall' ELSE 'Covered' END AS Remarks, R.OptionValue, R.M2MPerc,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS FNOShortage, R.MarginPerc AS FNOShortagePerc,
           CASE WHEN R.POA = 'Y' THEN 1 ELSE 0 END AS POA
    FROM dbo.DashClientRisk R
    WHERE (@BranchCode = '' OR R.BranchID = @BranchCode OR R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @BranchCode))
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_ALM_FNOShortage') IS NOT NULL DROP PROCEDURE dbo.PROC_ALM_FNOShortage
GO
-- clsBusLogic.NakedShortAndLanviraReports.GetFNOShortageData (mdlReq_Lanvira): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.PROC_ALM_FNOShortage
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.BranchID, R.Category AS CustType, R.LedgerBal AS BODLedger,
           R.LedgerBal + R.ChequeRecd + R.CashSellValue - R.CashBuyValue AS UpdatedLedger, R.CashM2M, R.FNOM2M,
           R.CollValue AS Collateral, R.OptSellPrem - R.OptBuyPrem AS OptionDrCr, R.FNOSpan AS TotalSPAN,
           R.TotalMgn AS TotalExposure, R.TotalMgn, CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS FNOShortageS,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS FNOShortageSE, R.ChequeRecd AS ChequesRecd,
           R.MarginPerc, R.RMName
    FROM dbo.DashClientRisk R
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_ALM_M2M') IS NOT NULL DROP PROCEDURE dbo.Proc_ALM_M2M
GO
-- clsBusLogic.NakedShortAndLanviraReports.GetLanviraM2MReport (mdlReq_Lanvira): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.Proc_ALM_M2M
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.ClientName, R.BranchName, R.LedgerBal AS GrossLedgerBal, R.ACat, R.FNOSpan AS CurrentFNOSPAN,
           R.FNOExp AS CurrentFNOExposure, R.TotalM2M AS NETMTM, R.FNOM2M AS FNOMTM, R.CashM2M AS CashMTM,
           R.OptSellPrem - R.OptBuyPrem AS OptPrem, R.OptSellPrem - R.OptBuyPrem AS OptBrok,
           R.CurrSpan AS CurrCurrencySPANMgn, R.CurrExp AS CurrCurrencyEXPMgn, R.FNOSpan + R.FNOExp AS TotMgnFNO,
           R.ShortSell, R.NetFund AS NetFundMargin, R.ACatAHC, R.NetFund AS NetMarginCatA,
           R.MarginPerc AS MarginPercentACat, R.ZCat, R.HoldValue AS TotalStockValuation, R.NetFund AS NetMarginAZCat,
           R.MarginPerc AS MarginPercentAZCat, R.ChequeRecd AS ChequesRecd, R.ACat AS PayoutShortACat,
           R.ACatAHC AS PayoutShortACatAHC, R.ACat AS CorpActACat, R.ACatAHC AS CorpActACatAHC,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS FundsReqFor50,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS StockReqFor50ACat, R.ZCat AS StockReqFor50ZCat,
           R.NetFund AS FutureMarginreleased, R.RMName,
           CASE WHEN R.NetFund < 0 THEN 'Shortfall' ELSE 'Covered' END AS Remarks, R.OptionValue, R.M2MPerc AS OptionPer
    FROM dbo.DashClientRisk R
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_AlvomexCombinedM2Mreport') IS NOT NULL DROP PROCEDURE dbo.Proc_AlvomexCombinedM2Mreport
GO
-- clsBusLogic.M2MAndPortfolioReports.GetAlvomexCombinedM2MReportData (mdlReq_Alvomex): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.Proc_AlvomexCombinedM2Mreport
    @LoginID varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.BranchID, R.LedgerBal AS CashLedBal, R.ShortSell, R.LedgerBal AS FNOLedBal,
           R.FNOSpan + R.FNOExp AS FNOMargin, R.CashSellValue - R.CashBuyValue AS NetValue, R.TotalM2M AS M2M,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS CoverPercOnM2M,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS CoverPercFNOMargin
    FROM dbo.DashClientRisk R
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_AlvomexM2MReportIII') IS NOT NULL DROP PROCEDURE dbo.PROC_AlvomexM2MReportIII
GO
-- clsBusLogic.M2MAndPortfolioReports.GetAlvomexM2MReportIIIData (mdlReq_Alvomex): one row per client of the login, from DashClientRisk; @BranchID one
-- branch ('' all).
CREATE PROCEDURE dbo.PROC_AlvomexM2MReportIII
    @LoginID varchar(50),
    @BranchID varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.BranchID, R.ClientName, R.LedgerBal AS LedBal, R.ChequeRecd, R.CashBuyValue, R.CashSellValue,
           R.CashM2M, R.ShortSell, R.FNOM2M, R.FNOSpan + R.FNOExp AS FNOMargin, R.TotalM2M,
           R.OptSellPrem - R.OptBuyPrem AS OptBuySellPrem,
           R.LedgerBal + R.ChequeRecd + R.CashSellValue - R.CashBuyValue AS RealTimeLedBal, R.CollValue AS Collateral,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS LiquidateValue,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS Cover,
           R.CurrM2M AS CurrencyM2M, R.CurrSpan + R.CurrExp AS CurrencyMargin, R.MarginPerc, R.FamilyCode,
           R.SubBrokerCode AS SubBroker, R.CurrSpan + R.CurrExp AS MCXSXMargin, R.CurrM2M AS MCXSXM2M,
           R.MCXSpan + R.MCXExp AS MCXCOMMMGN, R.MCXM2M AS MCXCOMMM2M, R.NCDEXSpan + R.NCDEXExp AS NCDEXCOMMMGN,
           R.NCDEXM2M AS NCDEXCOMMM2M, R.TotalMgn AS TotalMargin, R.LedgerBal AS CombLedBal,
           CAST(0 AS float) AS CombNOofTime, CASE WHEN R.NetFund < 0 THEN 1 ELSE 0 END AS CombAlert,
           R.LedgerBal AS NBFCLedger, R.HoldValue AS NBFCValue, R.HoldAHC AS NBFCAfterAHC, R.DPAHC, R.BenAHC
    FROM dbo.DashClientRisk R
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID)
      AND (@BranchID = '' OR R.BranchID = @BranchID)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_ApprovedUnapprovedReport') IS NOT NULL DROP PROCEDURE dbo.PROC_ApprovedUnapprovedReport
GO
-- clsBusLogic.DorlalixAndGlobeReports.GetApprovedUnapproved (mdlReq_Consortium): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.PROC_ApprovedUnapprovedReport
    @Loginid varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.LedgerBal AS BodLedbal,
           R.LedgerBal + R.ChequeRecd + R.CashSellValue - R.CashBuyValue AS UpdatedLedBal, R.ACat AS ApprovedStockVal,
           R.HoldValue - R.ACat AS NonApprovedstockVal, R.CashBuyA AS TodayApprovedBuy,
           R.CashBuyValue - R.CashBuyA AS TodayNonApprovedBuy, R.CashSellA AS TodayApprovedSell,
           R.CashSellValue - R.CashSellA AS TodayNonApprovedsell
    FROM dbo.DashClientRisk R
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @Loginid)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_BPTRMSReport') IS NOT NULL DROP PROCEDURE dbo.Proc_BPTRMSReport
GO
-- clsBusLogic.SurveillanceAndObligations.GetBPTRMsReport (mdlReq_EVNOBEX): one row per client of the login, from DashClientRisk; @FilterType 1
-- only the clients short of margin, 2 those in loss (as the commodity M2M reports).
CREATE PROCEDURE dbo.Proc_BPTRMSReport
    @LoginId varchar(50),
    @FilterType int
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.BranchName, R.ClientCode AS AccCode, R.ClientName AS AccName, R.FamilyCode AS FamilyName,
           R.FamilyCode AS GroupCode, R.RMCode, CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS EqActualRisk,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS EqProjectedRisk, R.ChequeRecd AS EqCollection,
           R.FNOSpan + R.FNOExp AS EqMargin,
           R.CashSellValue - R.CashBuyValue + R.TotalM2M - (R.TotalMgn - R.InitTotalMgn) AS EqPayinout,
           CAST(0 AS float) AS CommActualRisk, CAST(0 AS float) AS CommProjectedRisk, CAST(0 AS float) AS CommCollection,
           R.MCXSpan + R.MCXExp + R.NCDEXSpan + R.NCDEXExp AS CommMargin,
           R.CashSellValue - R.CashBuyValue + R.TotalM2M - (R.TotalMgn - R.InitTotalMgn) AS CommPayinout,
           CAST(0 AS float) AS CurrActualRisk, CAST(0 AS float) AS CurrProjectedRisk, CAST(0 AS float) AS CurrCollection,
           R.TotalMgn AS CurrMargin,
           R.CashSellValue - R.CashBuyValue + R.TotalM2M - (R.TotalMgn - R.InitTotalMgn) AS CurrPayinout,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS TotActualRisk,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS TotProjectedRisk, R.ChequeRecd AS TotCollection,
           R.TotalMgn AS TotMargin,
           R.CashSellValue - R.CashBuyValue + R.TotalM2M - (R.TotalMgn - R.InitTotalMgn) AS TotPayinout,
           R.DPValue AS DPHolding, R.CashSellValue - R.CashBuyValue AS Adjst
    FROM dbo.DashClientRisk R
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginId)
      AND (@FilterType <> 1 OR R.NetFund < 0) AND (@FilterType <> 2 OR R.TotalM2M < 0)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_CombinedConsolidate') IS NOT NULL DROP PROCEDURE dbo.Proc_CombinedConsolidate
GO
-- clsBusLogic.RmsSnapshotsAndMarginReports.GetMINEZOCombinedConsolidateReport (mdlReq_MINEZO): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.Proc_CombinedConsolidate
    @BranchCode varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode AS AcCode, R.ClientName AS AcName, R.BranchID AS Branch, R.LedgerBal AS GrossLedger,
           R.TotalMgn AS CashMgn, R.TotalMgn AS MarginReq, R.NetFund AS NetFundMargin, R.ACat + R.ZCat AS AZCat,
           R.ACatAHC + R.ZCatAHC AS AZCatAHC, R.ACat AS ShortMargin, R.ACatAHC AS ShortMarginAHC,
           R.CashSellValue - R.CashBuyValue AS AdjOpenPosn, R.TotalMgn AS MarginCash, R.FNOSpan + R.FNOExp AS MarginFO,
           R.NetFund AS StockPerc
    FROM dbo.DashClientRisk R
    WHERE (@BranchCode = '' OR R.BranchID = @BranchCode OR R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @BranchCode))
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_CommRMSSnapshot') IS NOT NULL DROP PROCEDURE dbo.PROC_CommRMSSnapshot
GO
-- clsBusLogic.RmsSnapshotsAndMarginReports.GetCommRMSSnapShotData (mdlReq_EvlaLia): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.PROC_CommRMSSnapshot
    @LoginID varchar(50),
    @ClientCode varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.BranchID, R.ClientName, R.HoldValue AS BODLiqValue, R.HoldValue AS LTPLiqValue,
           CAST(0 AS float) AS ChangeInLiqVal, R.MarginPerc AS LiqValPerc, R.HoldValue AS LTPLiqValxtrem,
           R.TotalM2M AS MTM, R.FNOSpan AS SpanMgn, R.FNOExp AS ExpMgn,
           R.MCXSpan + R.MCXExp + R.NCDEXSpan + R.NCDEXExp AS AgriMgn,
           R.MCXSpan + R.MCXExp + R.NCDEXSpan + R.NCDEXExp AS NonAgriMgn, R.MarginPerc AS TotMgnPerc, R.Category
    FROM dbo.DashClientRisk R
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID)
      AND (@ClientCode = '' OR R.ClientCode = @ClientCode)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_Consortium_CashSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_Consortium_CashSummary
GO
-- clsBusLogic.DorlalixAndGlobeReports.GetCONOverAllCashSummary (mdlReq_Consortium): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.PROC_Consortium_CashSummary
    @BranchCode varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.BranchID, R.ClientCode, R.ClientName, R.LedgerBal AS LedBal, R.CollValue AS Collateral,
           R.DPValue AS DPholding, R.CashBuyValue AS BuyValue, R.CashSellValue AS SellValue,
           R.CashSellValue - R.CashBuyValue AS NetValue, R.TurnOver, R.TotalM2M AS BkdM2M,
           R.LedgerBal + R.ChequeRecd + R.CashSellValue - R.CashBuyValue AS NetledBal,
           CASE WHEN R.POA = 'Y' THEN 1 ELSE 0 END AS POA,
           CASE WHEN R.NetFund < 0 THEN 'Shortfall' ELSE 'Covered' END AS Remarks
    FROM dbo.DashClientRisk R
    WHERE (@BranchCode = '' OR R.BranchID = @BranchCode OR R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @BranchCode))
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_Consortium_Consolidate') IS NOT NULL DROP PROCEDURE dbo.PROC_Consortium_Consolidate
GO
-- clsBusLogic.NakedShortAndLanviraReports.GetConsortiumConsolidateReport (mdlReq_Consortium): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.PROC_Consortium_Consolidate
    @TradedToday int,
    @iRad int,
    @sBranchCode varchar(50),
    @sMTMPerC varchar(50),
    @sLoginID varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.BranchID, R.Category AS ClientType, CASE WHEN R.POA = 'Y' THEN 1 ELSE 0 END AS POA,
           R.LedgerBal AS BODLedger, R.LedgerBal + R.ChequeRecd + R.CashSellValue - R.CashBuyValue AS UpdatedLedger,
           R.CollValue AS Collateral, R.CollAHC AS CollateralAHC, R.ShortSell, R.TotalMgn,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS CoverPerC,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS MgnShortFall, R.MarginPerc AS MarginUtilPerc,
           R.DPAHC AS DPHoldingAHC, R.ZCat, R.InitTotalMgn AS PrevDayMargin, R.ChequeRecd AS ChequesRecd,
           R.FNOSpan + R.FNOExp AS FNOMargin, R.MCXSpan + R.MCXExp AS MCXMargin,
           R.CurrSpan + R.CurrExp AS CurrencyMargin, R.OptBuyPrem, R.OptSellPrem, R.OptionValue, R.CashM2M, R.FNOM2M,
           R.MCXM2M, R.CurrM2M AS CurrencyM2M, R.OptSellPrem - R.OptBuyPrem AS OptionDrCr,
           CASE WHEN R.NetFund < 0 THEN 'Shortfall' ELSE 'Covered' END AS Remarks, R.TotalM2M AS ProfitLoss
    FROM dbo.DashClientRisk R
    WHERE (@TradedToday <> 1 OR R.TurnOver > 0)
      AND (@iRad = 1 OR R.LedgerBal <> 0 OR R.TurnOver <> 0 OR R.TotalMgn <> 0 OR R.HoldValue <> 0)
      AND (@sBranchCode = '' OR R.BranchID = @sBranchCode OR R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @sBranchCode))
      AND (@sMTMPerC = '' OR R.M2MPerc >= CAST(@sMTMPerC AS float))
      AND (@sLoginID = '' OR R.BranchID = @sLoginID OR R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @sLoginID))
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_Consortium_DetailReport') IS NOT NULL DROP PROCEDURE dbo.PROC_Consortium_DetailReport
GO
-- clsBusLogic.DorlalixAndGlobeReports.GetConsortiumDetailReportData (mdlReq_Consortium): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.PROC_Consortium_DetailReport
    @rad int,
    @sM2MPerc varchar(50),
    @BranchCode varchar(50),
    @sLoginID varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.BranchID, R.ClientCode, R.ClientName, R.Category, R.LedgerBal AS LedBal, R.ChequeRecd, R.CashBuyQty,
           R.CashBuyValue, R.CashSellQty, R.CashSellValue, R.TotalM2M, R.ShortSell, R.FNOSpan + R.FNOExp AS FNOMargin,
           R.MCXSpan + R.MCXExp AS MCXMargin, R.CurrSpan + R.CurrExp AS CurrencyMargin,
           R.OptSellPrem - R.OptBuyPrem AS OptBuySellPrem, R.TotalMgn AS TotalExposure,
           R.LedgerBal + R.ChequeRecd + R.CashSellValue - R.CashBuyValue AS RealTimeLedBal, R.CollValue AS Collateral,
           R.CollAHC AS CollateralAHC, R.DPValue, R.DPAHC AS DPValueAHC, R.OptionValue,
           CASE WHEN R.POA = 'Y' THEN 1 ELSE 0 END AS POA,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS LiquidateValue,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS CoverPerc,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS CoverPercAHC,
           CASE WHEN R.NetFund < 0 THEN 'Shortfall' ELSE 'Covered' END AS Remarks
    FROM dbo.DashClientRisk R
    WHERE (@rad = 1 OR R.LedgerBal <> 0 OR R.TurnOver <> 0 OR R.TotalMgn <> 0 OR R.HoldValue <> 0)
      AND (@sM2MPerc = '' OR R.M2MPerc >= CAST(@sM2MPerc AS float))
      AND (@BranchCode = '' OR R.BranchID = @BranchCode OR R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @BranchCode))
      AND (@sLoginID = '' OR R.BranchID = @sLoginID OR R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @sLoginID))
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_Consortium_MarginReport') IS NOT NULL DROP PROCEDURE dbo.Proc_Consortium_MarginReport
GO
-- clsBusLogic.NakedShortAndLanviraReports.GetConsortiumMarginReport (mdlReq_Consortium): one row per client of the login, from DashClientRisk; @sMgnSeg the
-- clients with a margin in that segment (dbo.DashSegIn's codes; '' all).
CREATE PROCEDURE dbo.Proc_Consortium_MarginReport
    @iRad int,
    @sMgnSeg varchar(50),
    @sMTMPerC varchar(50),
    @sLoginID varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.BranchName, CASE WHEN R.POA = 'Y' THEN 1 ELSE 0 END AS ID, R.LedgerBal AS LedBalFNO,
           R.LedgerBal + R.ChequeRecd + R.CashSellValue - R.CashBuyValue AS UpdatedLedBal, R.CollAHC AS CollateralAHC,
           R.DPValue AS DPHolding, R.CashM2M, R.FNOM2M, R.MCXM2M, R.CurrM2M AS CurrencyM2M, R.OptBuyPrem, R.OptSellPrem,
           R.OptSellPrem - R.OptBuyPrem AS TotalOptBSPrem, R.OptionValue, R.FNOInitSpan + R.FNOInitExp AS PrevFNOMgn,
           R.MCXInitMgn AS PrevMCXMgn, R.CurrInitMgn AS PrevCurrencyMgn, R.FNOSpan + R.FNOExp AS TodaysFNOMgn,
           R.MCXSpan + R.MCXExp AS TodaysMCXMgn, R.CurrSpan + R.CurrExp AS TodaysCurrencyMgn,
           R.FNOSpan + R.FNOExp AS TotalFNOMgn, R.MCXSpan + R.MCXExp AS TotalMCXMgn,
           R.CurrSpan + R.CurrExp AS TotalCurrencyMgn, R.FNOSpan AS TotalSPANMgn, R.FNOExp AS TotalExpMgn,
           R.TotalMgn AS TotalMargin, R.M2MPerc, CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS FNOShortage,
           R.MarginPerc AS FNOShortagePerc, CASE WHEN R.POA = 'Y' THEN 1 ELSE 0 END AS POA, R.FNOBuyValue AS fnobuy,
           R.FNOSellValue AS fnosell, CASE WHEN R.NetFund < 0 THEN 'Shortfall' ELSE 'Covered' END AS Remarks
    FROM dbo.DashClientRisk R
    WHERE (@iRad = 1 OR R.LedgerBal <> 0 OR R.TurnOver <> 0 OR R.TotalMgn <> 0 OR R.HoldValue <> 0)
      AND (@sMgnSeg = '' OR EXISTS (SELECT 1 FROM dbo.DashMargin M WHERE M.ClientCode = R.ClientCode AND dbo.DashSegIn(@sMgnSeg, M.Segment) = 1
                                    AND M.SpanMgn + M.ExposureMgn <> 0))
      AND (@sMTMPerC = '' OR R.M2MPerc >= CAST(@sMTMPerC AS float))
      AND (@sLoginID = '' OR R.BranchID = @sLoginID OR R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @sLoginID))
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_CURRENCYCOMBINEDREP') IS NOT NULL DROP PROCEDURE dbo.PROC_CURRENCYCOMBINEDREP
GO
-- clsBusLogic.RmsSnapshotsAndMarginReports.GetCurrencyCombinedReport (mdlReq_EVNOBEX): one row per client of the login, from DashClientRisk; @FilterOption
-- one client ('' all).
CREATE PROCEDURE dbo.PROC_CURRENCYCOMBINEDREP
    @TRDTODAY int,
    @LoginID varchar(50),
    @FilterOption varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.BranchID AS BranchCode, R.ClientCode, R.ClientName, R.LedgerBal AS MCXSXLedBal, R.LedgerBal AS NSESXLedBal,
           R.LedgerBal AS TotalledBal, R.CurrInitMgn AS MCXSXPrevMgn, R.CurrSpan + R.CurrExp AS MCXSXTodaysMgn,
           R.CurrInitMgn AS NSESXPrevMgn, R.CurrSpan + R.CurrExp AS NSESXTodaysMgn, R.InitTotalMgn AS PrevTotalMgn,
           R.TotalMgn AS TodaysTotalMgn, R.TotalMgn - R.InitTotalMgn AS TotalIncDecMgn, R.OptBuyPrem AS OptBuyPremum,
           R.OptSellPrem AS OptSellPremum, R.OptSellPrem - R.OptBuyPrem AS OptBSPremum,
           R.OptionValue AS OptionLiquidValue, R.TotalM2M AS TotalBkd, R.TotalM2M, R.TotalM2M AS TotalBkdM2M,
           R.LedgerBal + R.ChequeRecd + R.CashSellValue - R.CashBuyValue AS TotFinLedBal, R.CollValue AS TotalColl
    FROM dbo.DashClientRisk R
    WHERE (@TRDTODAY <> 1 OR R.TurnOver > 0)
      AND R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID)
      AND (@FilterOption = '' OR R.ClientCode = @FilterOption)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_Dorlalix_CombinedReport') IS NOT NULL DROP PROCEDURE dbo.PROC_Dorlalix_CombinedReport
GO
-- clsBusLogic.PositionLimitsAndSummaries.GetDorlalixCombinedReportData (mdlReq_Dorlalix): one row per client of the login, from DashClientRisk; @Filter 1
-- only the clients short of funds.
CREATE PROCEDURE dbo.PROC_Dorlalix_CombinedReport
    @LoginID varchar(50),
    @ClientCode varchar(50),
    @Type int,
    @Filter int
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.LedgerBal AS LedBal, R.LedgerBal AS CashLedBal, R.LedgerBal AS FNOLedBal,
           R.OptionValue AS OptLiqValue, R.HoldValue AS Holding, R.CashBuyValue AS CashBuy, R.CashSellValue AS CashSell,
           R.CashSellValue - R.CashBuyValue AS NetCash, R.FNOM2M AS NetFNO, R.ShortSell AS NakedSell,
           R.HoldValue AS NetHolding, R.NetFund AS NetBalance, R.TotalM2M AS BkdM2M,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS CashCoverPerC,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS FNOCoverPerC,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS CoverPerC,
           R.ChequeRecd
    FROM dbo.DashClientRisk R
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID)
      AND (@ClientCode = '' OR R.ClientCode = @ClientCode)
      AND (@Filter <> 1 OR R.NetFund < 0)
      AND (@Type = 1 OR R.LedgerBal <> 0 OR R.TurnOver <> 0 OR R.TotalMgn <> 0 OR R.HoldValue <> 0)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_Dorlalix_CombinedReportIInew') IS NOT NULL DROP PROCEDURE dbo.PROC_Dorlalix_CombinedReportIInew
GO
-- clsBusLogic.DorlalixAndGlobeReports.GetDorlalixCombinedReportIINewData (mdlReq_Dorlalix): one row per client of the login, from DashClientRisk; @Sh 1
-- (the field the other combined report sends as @TradeToday) only the clients that traded today.
CREATE PROCEDURE dbo.PROC_Dorlalix_CombinedReportIInew
    @LoginID varchar(50),
    @DP int,
    @Sh int
AS
BEGIN
    SET NOCOUNT ON
    -- @DP: the DP holding is in the reply (Holding) whichever way it is set; nothing says which clients it would keep.
    SELECT R.ClientCode, R.LedgerBal AS CashLedgerBal, R.LedgerBal AS FNOLedgerBal, R.InitTotalMgn,
           R.TotalMgn - R.InitTotalMgn AS IncDecTotalMgn, R.LedgerBal, R.ChequeRecd, R.HoldValue AS Holding,
           R.CashBuyValue AS CashBuy, R.CashSellValue AS CashSell, R.CashSellValue - R.CashBuyValue AS NetCash,
           R.CashSellValue - R.CashBuyValue AS DayObligation, R.OptionValue AS OptionLiqValue, R.ShortSell AS NakedSell,
           R.HoldValue AS NetHolding, R.NetFund AS NetAvalBalance,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS CovDebtAmt,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS CovDebtPerc,
           R.TotalMgn AS CurrTotalMgn,
           R.CashSellValue - R.CashBuyValue + R.TotalM2M - (R.TotalMgn - R.InitTotalMgn) AS EODCum,
           R.CashSellValue - R.CashBuyValue + R.TotalM2M - (R.TotalMgn - R.InitTotalMgn) AS EODFNO,
           R.FamilyCode AS GroupID, GETDATE() AS VDate, R.NetFund AS ExcessBalance,
           CASE WHEN R.NetFund < 0 THEN 1 ELSE 0 END AS Flag
    FROM dbo.DashClientRisk R
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID)
      AND (@Sh <> 1 OR R.TurnOver > 0)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_Dorlalix_CombinedReportIITestingthreaddcurr') IS NOT NULL DROP PROCEDURE dbo.PROC_Dorlalix_CombinedReportIITestingthreaddcurr
GO
-- clsBusLogic.DorlalixAndGlobeReports.GetDorlalixCombinedReportIIData;clsBusLogic.TradeApprovalsAndOIV.GetCircuitObs2Det (mdlReq_Dorlalix, mdlReq_MoreReports.CircuitObservation): one row per client of the login, from DashClientRisk; @Filter 1 only the clients short of funds.
CREATE PROCEDURE dbo.PROC_Dorlalix_CombinedReportIITestingthreaddcurr
    @LoginID varchar(50) = '',
    @ClientCode varchar(50) = '',
    @Type int = 0,
    @Filter int = 0,
    @TradeToday int = 0,
    @Percent int = 0,
    @GroupId varchar(50) = '',
    @Coll int = 0
AS
BEGIN
    SET NOCOUNT ON
    -- @Coll (the request's Eth) names no column or client set of the reply; left unread.
    SELECT R.ClientCode, R.LedgerBal AS CashLedBal, R.LedgerBal AS FNOLedBal, R.InitTotalMgn,
           R.TotalMgn - R.InitTotalMgn AS IncDecTotalMgn, R.LedgerBal AS LedBal, R.ChequeRecd, R.HoldValue AS Holding,
           R.CashBuyValue AS CashBuy, R.CashSellValue AS CashSell, R.CashSellValue - R.CashBuyValue AS NetCash,
           R.CashSellValue - R.CashBuyValue AS DayObligation, R.OptionValue AS OptLiqValue, R.ShortSell AS NakedSell,
           R.HoldValue AS NetHolding, R.NetFund AS NetAvailBalance,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS CovDebtAmt,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS CoverPerC,
           R.TotalMgn AS CurrTotalMgn,
           R.CashSellValue - R.CashBuyValue + R.TotalM2M - (R.TotalMgn - R.InitTotalMgn) AS EODCum,
           R.CashSellValue - R.CashBuyValue + R.TotalM2M - (R.TotalMgn - R.InitTotalMgn) AS EODFNO,
           R.FamilyCode AS GROUPID, GETDATE() AS DisplayDate, R.NetFund AS ExcessBalance, R.DPValue AS DPHolding,
           CASE WHEN R.NetFund < 0 THEN 1 ELSE 0 END AS Flag,
           R.CashSellValue - R.CashBuyValue + R.TotalM2M - (R.TotalMgn - R.InitTotalMgn) AS NetDayOSObligation,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS ShortageAmount,
           CASE WHEN R.NetFund < 0 THEN 'Shortfall' ELSE 'Covered' END AS Remarks, R.CurrInitMgn AS InitTotalMgncds,
           R.NetFund AS ExcessBalanceCDS, R.CashSellValue - R.CashBuyValue AS DayObligationcds,
           R.OptionValue AS OptLiqValueCDS, R.LedgerBal AS CDSLedBal, R.CurrSpan + R.CurrExp AS CDSTotalCurrMgn,
           R.HoldValue AS FundedStockValue, R.HoldAHC AS CollateralStockValue, CAST(0 AS float) AS AllowMarginTrading,
           CAST(0 AS float) AS AllowIntraDeliveryOrders, R.LedComm AS CommLedbal,
           R.MCXSpan + R.MCXExp + R.NCDEXSpan + R.NCDEXExp AS Comminitialmrg,
           R.MCXSpan + R.MCXExp + R.NCDEXSpan + R.NCDEXExp AS CommtotalCurrmrg, R.OptionValue AS Commoptionliqvalue
    FROM dbo.DashClientRisk R
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID)
      AND (@ClientCode = '' OR R.ClientCode = @ClientCode)
      AND (@Type = 1 OR R.LedgerBal <> 0 OR R.TurnOver <> 0 OR R.TotalMgn <> 0 OR R.HoldValue <> 0)
      AND (@Filter <> 1 OR R.NetFund < 0)
      AND (@TradeToday <> 1 OR R.TurnOver > 0)
      AND (@Percent = 0 OR R.M2MPerc >= @Percent)
      AND (@GroupId = '' OR R.FamilyCode = @GroupId)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_Dorlalix_CommodityCombinedM2M') IS NOT NULL DROP PROCEDURE dbo.PROC_Dorlalix_CommodityCombinedM2M
GO
-- clsBusLogic.OtherExchangesAndPhodo.CommodityCombinedM2MData (mdlReq_Dorlalix): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.PROC_Dorlalix_CommodityCombinedM2M
    @LoginId varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.BranchID, R.BranchName, R.ClientCode, R.ClientName, R.LedgerBal AS Deposit, R.ChequeRecd AS AddSubDeposit,
           R.LedgerBal AS NetDeposit, R.TotalM2M AS M2M, R.M2MPerc, R.TotalM2M AS BookedPL, R.TotalMgn AS TotalMargin,
           R.LedgerBal + R.ChequeRecd + R.CashSellValue - R.CashBuyValue AS RealTimeLedBal,
           R.MarginPerc AS MgnToNetDepositPerc, R.Mobile AS ClientMb, R.Mobile AS BranchMb, R.EmailId AS ClientEmailid,
           R.Category AS ProductType, R.MCXSpan + R.MCXExp AS TotMgnUtiMCX, R.NCDEXSpan + R.NCDEXExp AS TotMgnUtiNCDEX,
           CAST(0 AS float) AS Charges, R.TurnOver AS TotalTO, CAST(0 AS float) AS Upto5,
           R.MCXM2M + R.NCDEXM2M AS TillEOD, CAST(0 AS float) AS TotSession, CAST(0 AS float) AS Upto9PM,
           R.OptM2M AS OptMTM
    FROM dbo.DashClientRisk R
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginId)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_Dorlalix_FNOM2MSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_Dorlalix_FNOM2MSummary
GO
-- clsBusLogic.PositionLimitsAndSummaries.GetDorlalixFNOM2MSummaryData (mdlReq_Dorlalix): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.PROC_Dorlalix_FNOM2MSummary
    @LoginID varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.FamilyCode, R.BranchID AS SubBranchCode, R.ClientName, R.LedgerBal AS LedBalFNO,
           R.ChequeRecd AS ChequesRecd, R.ChequeRecd AS CashCr, R.FNOInitSpan AS InitSPANMgn,
           R.FNOInitExp AS InitExposureMgn, R.InitTotalMgn, R.FNOM2M, R.OptBuyPrem, R.OptSellPrem,
           R.OptSellPrem - R.OptBuyPrem AS OptBSPrem, R.CashSellValue - R.CashBuyValue AS DayObligation,
           R.FNOSpan AS TodaysSPANMgn, R.FNOExp AS TodaysExposureMgn, R.TotalMgn AS TodaysTotalMgn,
           R.FNOSpan - R.FNOInitSpan AS IncDecSPANMgn, R.FNOExp - R.FNOInitExp AS IncDecExposureMgn,
           R.TotalMgn - R.InitTotalMgn AS IncDecTotalMgn,
           R.CashSellValue - R.CashBuyValue + R.TotalM2M - (R.TotalMgn - R.InitTotalMgn) AS NetObligation,
           R.OptionValue AS OptLiquidateVal, CASE WHEN R.NetFund < 0 THEN 1 ELSE 0 END AS Flag, R.OptM2M
    FROM dbo.DashClientRisk R
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_Dorlalix_Summary') IS NOT NULL DROP PROCEDURE dbo.Proc_Dorlalix_Summary
GO
-- clsBusLogic.PositionLimitsAndSummaries.DorlalixSummaryData (mdlReq_Dorlalix): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.Proc_Dorlalix_Summary
    @sLoginID varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.BranchName, R.ClientCode, R.ClientName, R.LedgerBal AS LedBal, R.HoldValue AS Holding,
           R.InitTotalMgn AS PrevMargin, R.FNOM2M, R.OptSellPrem - R.OptBuyPrem AS NetPremium,
           R.CashSellValue - R.CashBuyValue AS DayObligation, R.TotalMgn AS CurrMargin,
           R.TotalMgn - R.InitTotalMgn AS IncDecMargin,
           R.CashSellValue - R.CashBuyValue + R.TotalM2M - (R.TotalMgn - R.InitTotalMgn) AS FNOObligation,
           R.FNOBuyValue + R.FNOSellValue AS FNOTurnover, R.FNOBuyValue + R.FNOSellValue AS FNOExposure,
           R.OptM2M AS OptionM2M, R.CashBuyValue, R.CashSellValue, R.ShortSell AS NeckedSellvalue,
           R.CashM2M AS IntradayM2M, R.CashSellValue - R.CashBuyValue AS CashM2MObligation,
           R.HoldValue AS NetHoldingValue,
           R.CashSellValue - R.CashBuyValue + R.TotalM2M - (R.TotalMgn - R.InitTotalMgn) AS NetObligation,
           CASE WHEN R.NetFund < 0 THEN 1 ELSE 0 END AS CoveredUncovered
    FROM dbo.DashClientRisk R
    WHERE (@sLoginID = '' OR R.BranchID = @sLoginID OR R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @sLoginID))
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_ElmeVexRiskDetails') IS NOT NULL DROP PROCEDURE dbo.PROC_ElmeVexRiskDetails
GO
-- clsBusLogic.MarketPositionAndCrossTrades.GetElmeVexDebitDetailsDtData (mdlReq_EvlaLia): the clients of family @FamilyCode, which the caller fills
-- with a client code (that client), from DashClientRisk.
CREATE PROCEDURE dbo.PROC_ElmeVexRiskDetails
    @FamilyCode varchar(50),
    @Type int
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.ClientName, R.FamilyCode, R.FamilyCode AS FamilyName, R.BranchID AS BranchCode,
           R.LedgerBal AS CurBal, R.FNOSpan AS SPAN, CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS NetDebit,
           R.DPValue AS ActHld, R.BenValue AS POAHld, R.MarginPerc AS PctStock, R.HoldValue AS TotalStk,
           R.ShortSell AS NakedDr, R.Category AS CAT, R.RMName AS HandledBy, R.FamilyCode AS GroupId,
           CASE WHEN R.LedgerBal < 0 THEN -R.LedgerBal ELSE 0 END AS Total,
           CASE WHEN R.LedgerBal < 0 AND R.LedAgeDays > 4 THEN -R.LedgerBal ELSE 0 END AS T4,
           CASE WHEN R.LedgerBal < 0 AND R.LedAgeDays > 7 THEN -R.LedgerBal ELSE 0 END AS T7,
           CASE WHEN R.LedgerBal < 0 AND R.LedAgeDays > 15 THEN -R.LedgerBal ELSE 0 END AS T15,
           CASE WHEN R.LedgerBal < 0 AND R.LedAgeDays > 30 THEN -R.LedgerBal ELSE 0 END AS T30
    FROM dbo.DashClientRisk R
    WHERE (@FamilyCode = '' OR R.FamilyCode = @FamilyCode OR R.ClientCode = @FamilyCode)
      AND (@Type = 1 OR R.LedgerBal <> 0 OR R.TurnOver <> 0 OR R.TotalMgn <> 0 OR R.HoldValue <> 0)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_ElmeVex_CashFNOMarginCoverReport') IS NOT NULL DROP PROCEDURE dbo.PROC_ElmeVex_CashFNOMarginCoverReport
GO
-- clsBusLogic.MarketPositionAndCrossTrades.GetElmeVexCashFNOMgnCoverData (mdlReq_EvlaLia): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.PROC_ElmeVex_CashFNOMarginCoverReport
    @LoginID varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.BranchID, R.ClientCode, R.ClientName,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS CashCoverPerc,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS CashFNOMarginCover,
           R.M2MPerc AS FNOM2MPerc, R.OptM2M AS OptProfitLoss, R.CashBuyValue AS BODOptBuyVal,
           R.CashSellValue AS BODOptSellVal
    FROM dbo.DashClientRisk R
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_ElmeVex_MarginData') IS NOT NULL DROP PROCEDURE dbo.PROC_ElmeVex_MarginData
GO
-- clsBusLogic.DorlalixAndGlobeReports.ElmeVexMarginData (mdlReq_EvlaLia): one row per client of the login, from DashClientRisk; @FilterType /
-- @FilterOption a family or branch (dbo.DashFilterFits).
CREATE PROCEDURE dbo.PROC_ElmeVex_MarginData
    @LoginId varchar(50),
    @FilterOption varchar(50),
    @FilterType int
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.ClientName, R.FamilyCode, R.FamilyCode AS FamilyName, R.BranchID AS MainBranchCode,
           R.BranchID AS BranchCode, R.SubBrokerCode AS Introducer, R.Category AS Cat, R.RMName AS Handle,
           R.FamilyCode AS GroupID, CAST(0 AS float) AS TtoT, R.LedgerBal AS CurrentBalance, R.FNOSpan AS SpanMargin,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS NetDr,
           CASE WHEN R.LedgerBal < 0 AND R.LedAgeDays > 4 THEN -R.LedgerBal ELSE 0 END AS T4,
           CASE WHEN R.LedgerBal < 0 AND R.LedAgeDays > 5 THEN -R.LedgerBal ELSE 0 END AS T5,
           CASE WHEN R.LedgerBal < 0 AND R.LedAgeDays > 7 THEN -R.LedgerBal ELSE 0 END AS T7,
           CASE WHEN R.LedgerBal < 0 AND R.LedAgeDays > 15 THEN -R.LedgerBal ELSE 0 END AS T15,
           CASE WHEN R.LedgerBal < 0 AND R.LedAgeDays > 30 THEN -R.LedgerBal ELSE 0 END AS T30, R.DPValue AS ActHold,
           R.BenValue AS POAHold, R.HoldValue AS TotalStock,
           CASE WHEN R.LedgerBal >= 0 THEN 0 ELSE R.HoldValue * 100 / -R.LedgerBal END AS PercentStock,
           R.ZCat AS TZStockValue, R.ZCat AS XtoZStock,
           CASE WHEN R.LedgerBal >= 0 THEN 0 ELSE R.HoldValue * 100 / -R.LedgerBal END AS XtoZPerStock,
           R.CashBuyValue AS BuyAmt, R.CashSellValue AS SellAmt, R.ShortSell, R.ZCat, R.HoldAHC AS TotalStockAHC,
           CASE WHEN R.LedgerBal >= 0 THEN 0 ELSE R.HoldValue * 100 / -R.LedgerBal END AS PercentStockAHC
    FROM dbo.DashClientRisk R
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginId)
      AND dbo.DashFilterFits(@FilterType, @FilterOption, R.FamilyCode, R.BranchID) = 1
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_EnrichM2MReport') IS NOT NULL DROP PROCEDURE dbo.PROC_EnrichM2MReport
GO
-- clsBusLogic.M2MAndPortfolioReports.GetEnrichM2MReportData (mdlReq_Enrich): one row per client of the login, from DashClientRisk; @Segment and
-- @Series keep the clients with a position of that segment (dbo.DashSegIn) and series ('' all).
CREATE PROCEDURE dbo.PROC_EnrichM2MReport
    @LoginID varchar(50),
    @Segment varchar(50),
    @Series varchar(50),
    @Value varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    -- @Value (the request's iFromDate, "for value only") names no column it bounds; left unread.
    SELECT R.BranchID, R.SubBrokerCode AS SubCode, R.ClientCode, R.ClientName, R.LedgerBal AS LedBal, R.ChequeRecd,
           R.CashBuyValue, R.CashSellValue, R.CashM2M, R.ShortSell, R.FNOSpan + R.FNOExp AS CurrentFNOMgn,
           R.FNOInitSpan + R.FNOInitExp AS PrevFNOMgn, R.FNOM2M, R.TotalM2M,
           R.OptSellPrem - R.OptBuyPrem AS OptBuySellPrem,
           R.LedgerBal + R.ChequeRecd + R.CashSellValue - R.CashBuyValue AS RealTimeLedBal, R.CollValue AS Collateral,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS LiquidateValue,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS Cover,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS BODGHVPerc,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS BODTHVPerc,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS CurrentGHVPerc,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS CurrentTHVPerc,
           R.CashSellValue - R.CashBuyValue AS NetCashPosn, R.TotalMgn - R.InitTotalMgn AS IncDecMargin,
           CAST(0 AS float) AS NBFC
    FROM dbo.DashClientRisk R
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID)
      AND (@Segment = '' AND @Series = '' OR EXISTS (SELECT 1 FROM dbo.DashPosition P WHERE P.ClientCode = R.ClientCode
           AND (@Segment = '' OR dbo.DashSegIn(@Segment, P.Segment) = 1) AND (@Series = '' OR P.Series = @Series)))
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_ENRICH_DayEndM2MReport') IS NOT NULL DROP PROCEDURE dbo.PROC_ENRICH_DayEndM2MReport
GO
-- clsBusLogic.M2MAndPortfolioReports.GetEnrichDayEndM2MReportData (mdlReq_Enrich): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.PROC_ENRICH_DayEndM2MReport
    @LoginID varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.BranchID, R.ClientCode, R.ClientName, R.LedgerBal AS LedBal, R.ChequeRecd, R.CashM2M, R.ShortSell,
           R.FNOSpan + R.FNOExp AS CurrentFNOMgn, R.FNOInitSpan + R.FNOInitExp AS PrevFNOMgn, R.FNOM2M, R.TotalM2M,
           R.OptSellPrem - R.OptBuyPrem AS OptBuySellPrem,
           R.LedgerBal + R.ChequeRecd + R.CashSellValue - R.CashBuyValue AS RealTimeLedBal, R.CollValue AS Collateral,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS LiquidateValue,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS Cover,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS BODGHVPerc,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS BODTHVPerc,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS CurrentGHVPerc,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS CurrentTHVPerc,
           R.TotalMgn - R.InitTotalMgn AS IncDecMargin
    FROM dbo.DashClientRisk R
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_evnobex_CashReport') IS NOT NULL DROP PROCEDURE dbo.Proc_evnobex_CashReport
GO
-- clsBusLogic.NakedShortAndLanviraReports.GetEVNOBEXReportData (mdlReq_EVNOBEX): one row per client of the login, from DashClientRisk; @FilterType /
-- @FilterOption a family or branch (dbo.DashFilterFits).
CREATE PROCEDURE dbo.Proc_evnobex_CashReport
    @FilterType int,
    @FilterOption varchar(50),
    @BranchCode varchar(50),
    @TradedToday int
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.BranchName, R.FamilyCode AS FamilyName, R.ClientCode, R.ClientName, R.LedgerBal AS LedBal,
           R.HoldValue AS Holding, CAST(0 AS float) AS Expenses, R.FNOExp AS TodayExposure,
           R.LedgerBal + R.ChequeRecd + R.CashSellValue - R.CashBuyValue AS FinalLedBal,
           R.TotalMgn - R.InitTotalMgn AS IncrementalMargin,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS ProjectedRisk,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS ActualRisk, R.InitTotalMgn AS PMargin,
           R.TotalMgn AS TotalMargin, R.Category
    FROM dbo.DashClientRisk R
    WHERE (@BranchCode = '' OR R.BranchID = @BranchCode OR R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @BranchCode))
      AND (@TradedToday <> 1 OR R.TurnOver > 0) AND dbo.DashFilterFits(@FilterType, @FilterOption, R.FamilyCode, R.BranchID) = 1
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_evnobex_CombinedReport') IS NOT NULL DROP PROCEDURE dbo.Proc_evnobex_CombinedReport
GO
-- clsBusLogic.NakedShortAndLanviraReports.GetEVNOBEXReportData (mdlReq_EVNOBEX): one row per client of the login, from DashClientRisk; @FilterType /
-- @FilterOption a family or branch (dbo.DashFilterFits).
CREATE PROCEDURE dbo.Proc_evnobex_CombinedReport
    @FilterType int,
    @FilterOption varchar(50),
    @BranchCode varchar(50),
    @TradedToday int
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.BranchName, R.BranchID AS BranchCode, R.FamilyCode AS GroupCode, R.RMCode, R.FamilyCode, R.ClientCode,
           R.ClientName, R.Category, R.LedgerBal AS CashLedBal, R.LedgerBal AS FNOLedBal, R.LedgerBal AS TotalLedBal,
           R.HoldValue AS CashHolding, R.CollValue AS Collateral, R.HoldValue AS TotalHolding,
           R.TotalMgn AS CurrCashExposure, R.FNOM2M, R.TotalMgn AS TotalCurrExposure, R.FNOSpan AS CurrSpanMgn,
           R.FNOExp AS CurrExposureMgn, R.TotalMgn, R.OptSellPrem - R.OptBuyPrem AS PremiumDrCr, R.OptM2M AS OptionM2M,
           CAST(0 AS float) AS Expenses, R.LedgerBal + R.ChequeRecd + R.CashSellValue - R.CashBuyValue AS FinalLedBal,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS ActualRisk,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS ProjectedRisk, R.HoldValue AS CollectionValue,
           R.ChequeRecd AS UnclearChq, R.ExposureLimit AS BODRMSLmt, R.DPValue AS DPHolding,
           R.TotalMgn - R.InitTotalMgn AS IncrDecMargin, R.NetFund AS AvailableMgn, R.CashSellValue AS DeliverySellVal,
           R.CashM2M AS CashMTM, R.CashSellValue - R.CashBuyValue AS Adjst, R.LedgerBal AS NBFCLedger,
           R.CollAHC AS NBFCCollateral,
           CASE WHEN R.LedgerBal < 0 AND R.LedAgeDays > 5 THEN -R.LedgerBal ELSE 0 END AS DebitGreater5Days,
           R.HoldAHC AS TotalHoldingAHC, R.LedgerBal AS MTFLedger, R.HoldValue AS MTFHolding, R.HoldAHC AS MTFHoldingAHC
    FROM dbo.DashClientRisk R
    WHERE (@BranchCode = '' OR R.BranchID = @BranchCode OR R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @BranchCode))
      AND (@TradedToday <> 1 OR R.TurnOver > 0) AND dbo.DashFilterFits(@FilterType, @FilterOption, R.FamilyCode, R.BranchID) = 1
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_evnobex_FnoReport') IS NOT NULL DROP PROCEDURE dbo.Proc_evnobex_FnoReport
GO
-- clsBusLogic.NakedShortAndLanviraReports.GetEVNOBEXReportData (mdlReq_EVNOBEX): one row per client of the login, from DashClientRisk; @FilterType /
-- @FilterOption a family or branch (dbo.DashFilterFits).
CREATE PROCEDURE dbo.Proc_evnobex_FnoReport
    @FilterType int,
    @FilterOption varchar(50),
    @BranchCode varchar(50),
    @TradedToday int
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.BranchName, R.FamilyCode AS FamilyName, R.ClientCode, R.ClientName, R.LedgerBal AS Ledger, R.CollValue,
           CAST(0 AS float) AS Expenses, R.TotalMgn AS Exposure,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS NPA,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS FinalCollReq,
           R.LedgerBal + R.ChequeRecd + R.CashSellValue - R.CashBuyValue AS FinalLedgerBal, R.FNOM2M AS FNOBooked,
           R.FNOM2M, R.FNOM2M AS FNOM2MBkdPL, R.TotalMgn - R.InitTotalMgn AS IncrDecMargin, R.OptM2M AS OptionM2M,
           R.FNOExp AS PExposure, R.OptSellPrem - R.OptBuyPrem AS PremiumDrCr, R.FNOInitSpan AS PSpan,
           R.InitTotalMgn AS PTotalReq, CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS ReqCash,
           R.CollValue AS ReqColl, R.FNOSpan AS Span, R.TotalMgn AS totalReq, R.Category
    FROM dbo.DashClientRisk R
    WHERE (@BranchCode = '' OR R.BranchID = @BranchCode OR R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @BranchCode))
      AND (@TradedToday <> 1 OR R.TurnOver > 0) AND dbo.DashFilterFits(@FilterType, @FilterOption, R.FamilyCode, R.BranchID) = 1
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_EVNOBEX_MCXReport') IS NOT NULL DROP PROCEDURE dbo.PROC_EVNOBEX_MCXReport
GO
-- clsBusLogic.RmsSnapshotsAndMarginReports.GetBPTMCXData (mdlReq_EVNOBEX): one row per client of the login, from DashClientRisk; @FilterType /
-- @FilterOption a family or branch (dbo.DashFilterFits).
CREATE PROCEDURE dbo.PROC_EVNOBEX_MCXReport
    @TradedToday int,
    @FilterType int,
    @FilterOption varchar(50),
    @LoginID varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.BranchName, R.FamilyCode AS FamilyName, R.ClientCode, R.ClientName, R.LedComm AS MCXLedBal,
           R.MCXInitMgn AS PrevMCXSPANMgn, R.MCXSpan + R.MCXExp AS TodaysMCXSPANMgn,
           R.TotalMgn - R.InitTotalMgn AS IncDecMargin, R.MCXM2M AS MCXBooked, R.MCXM2M, R.MCXM2M AS MCXBkdM2M,
           R.LedgerBal + R.ChequeRecd + R.CashSellValue - R.CashBuyValue AS FinalLedBal,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS FinalCollReq
    FROM dbo.DashClientRisk R
    WHERE (@TradedToday <> 1 OR R.TurnOver > 0)
      AND R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID)
      AND dbo.DashFilterFits(@FilterType, @FilterOption, R.FamilyCode, R.BranchID) = 1
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_EVNOBEX_NCDEXReport') IS NOT NULL DROP PROCEDURE dbo.PROC_EVNOBEX_NCDEXReport
GO
-- clsBusLogic.RmsSnapshotsAndMarginReports.GetBPTNCDEXData (mdlReq_EVNOBEX): one row per client of the login, from DashClientRisk; @FilterType /
-- @FilterOption a family or branch (dbo.DashFilterFits).
CREATE PROCEDURE dbo.PROC_EVNOBEX_NCDEXReport
    @TradedToday int,
    @FilterType int,
    @FilterOption varchar(50),
    @LoginID varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.BranchName, R.FamilyCode AS FamilyName, R.ClientCode, R.ClientName, R.LedComm AS NCDEXLedBal,
           R.NCDEXInitMgn AS PrevNCDEXSPANMgn, R.NCDEXSpan + R.NCDEXExp AS TodaysNCDEXSPANMgn,
           R.TotalMgn - R.InitTotalMgn AS IncDecMargin, R.NCDEXM2M AS NCDEXBooked, R.NCDEXM2M, R.NCDEXM2M AS NCDEXBkdM2M,
           R.LedgerBal + R.ChequeRecd + R.CashSellValue - R.CashBuyValue AS FinalLedBal,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS FinalCollReq
    FROM dbo.DashClientRisk R
    WHERE (@TradedToday <> 1 OR R.TurnOver > 0)
      AND R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID)
      AND dbo.DashFilterFits(@FilterType, @FilterOption, R.FamilyCode, R.BranchID) = 1
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_FinancialObligation') IS NOT NULL DROP PROCEDURE dbo.Proc_FinancialObligation
GO
-- clsBusLogic.SurveillanceAndObligations.GetFinancialObligation (mdlReq_Dorlalix): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.Proc_FinancialObligation
    @LoginId varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.LedgerBal AS AccBalTDay, R.LedgerBal AS AccBalT1Day,
           R.CashSellValue - R.CashBuyValue + R.TotalM2M - (R.TotalMgn - R.InitTotalMgn) AS TDayTrxObli,
           R.CashSellValue - R.CashBuyValue AS TDayCashTrxObli, R.FNOM2M AS TDayFNOTrxObli, R.ShortSell AS ShortSalesLTP,
           R.CashSellValue - R.CashBuyValue + R.TotalM2M - (R.TotalMgn - R.InitTotalMgn) AS NetObligation,
           R.ChequeRecd AS FundBlockReceipt, CAST(0 AS float) AS BOMPush, CAST(0 AS float) AS BOMPull
    FROM dbo.DashClientRisk R
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginId)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_GalvetroReport') IS NOT NULL DROP PROCEDURE dbo.Proc_GalvetroReport
GO
-- clsBusLogic.SurveillanceAndObligations.GetGalvetroReport (mdlReq_Dorlalix): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.Proc_GalvetroReport
    @LoginId varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientName, R.ClientCode, R.BranchName AS ClientLocation,
           R.MCXSpan + R.MCXExp + R.NCDEXSpan + R.NCDEXExp AS DervExpTot, R.NCDEXSpan + R.NCDEXExp AS DervExpNCDEX,
           R.MCXSpan + R.MCXExp AS DervExpMCX, R.MCXSpan + R.MCXExp + R.NCDEXSpan + R.NCDEXExp AS CurrDervExpTot,
           R.NCDEXSpan + R.NCDEXExp AS CurrDervExpNCDEX, R.MCXSpan + R.MCXExp AS CurrDervExpMCX,
           R.FNOInitSpan AS InitMgnReversal, R.FNOInitExp AS ExpMgnReversal, R.AddMgn AS AddMgnReversal,
           CAST(0 AS float) AS SpreadMargin, R.CurrSpan + R.CurrExp AS CurrTotMargin,
           R.NCDEXSpan + R.NCDEXExp AS CurrNCDEXMargin, R.MCXSpan + R.MCXExp AS CurrMCXMargin, R.LedgerBal AS Ledger,
           R.TotalM2M AS NetLedgerMTM, R.HoldValue AS SecurityB, R.AddMgn + R.SpecialMgn + R.TendMgn AS OtherMgn,
           CAST(0 AS float) AS MutualFund, R.HoldValue AS PledgeStock, R.HoldAHC AS NLV, R.MarginPerc,
           R.ChequeRecd AS UnclearCheques, R.CurrM2M AS CurrMTM, R.AddMgn AS AddMgnCPRS, R.FNOExp AS AddExp,
           R.TotalMgn AS RevisedMgn, R.FNOExp AS RevisedExp, R.MarginPerc AS RevisedMgnPerc,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS ShortFall,
           CASE WHEN R.NetFund < 0 THEN 'Shortfall' ELSE 'Covered' END AS Remarks, CAST(0 AS float) AS K2xLimit,
           CAST(0 AS float) AS K3xLimit, CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS K10Exp,
           CAST(0 AS float) AS K2xClients, CAST(0 AS float) AS K3xClients, R.TotalMgn AS SumExchMgn,
           CAST(0 AS float) AS AddlNum1, CAST(0 AS float) AS AddlNum2, CAST(0 AS float) AS Addlnum3,
           R.FamilyCode AS AddlChar1, R.FamilyCode AS AddlChar2, R.FamilyCode AS AddlChar3
    FROM dbo.DashClientRisk R
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginId)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_Globe_ClLedgerSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_Globe_ClLedgerSummary
GO
-- clsBusLogic.DorlalixAndGlobeReports.GlobeClLedgerSummary (mdlReq_Globe): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.PROC_Globe_ClLedgerSummary
    @BranchCode varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.ClientName, R.LedgerBal AS LedBal, R.HoldValue AS BODValue,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS LiquidateValue, R.HoldValue - R.HoldAHC AS DiffVal,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS CLPercOnBODval,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS CLPercOnLiqVal
    FROM dbo.DashClientRisk R
    WHERE (@BranchCode = '' OR R.BranchID = @BranchCode OR R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @BranchCode))
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_Globe_ClWiseObligation') IS NOT NULL DROP PROCEDURE dbo.PROC_Globe_ClWiseObligation
GO
-- clsBusLogic.DorlalixAndGlobeReports.GlobeClWiseOblDetails (mdlReq_Globe): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.PROC_Globe_ClWiseObligation
    @BranchCode varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.LedgerBal AS Deposit, R.CashSellValue - R.CashBuyValue AS NetCashBSVal,
           R.TotalMgn AS CurrTotalMargin, R.InitTotalMgn AS PreviousTotalMargin,
           R.TotalMgn - R.InitTotalMgn AS NetIncDecMargin, R.TotalM2M AS M2M,
           R.CashSellValue - R.CashBuyValue + R.TotalM2M - (R.TotalMgn - R.InitTotalMgn) AS NetObligation,
           R.FNOSpan + R.FNOExp AS FNOMargin,
           R.CashSellValue - R.CashBuyValue + R.TotalM2M - (R.TotalMgn - R.InitTotalMgn) AS TotalObligation
    FROM dbo.DashClientRisk R
    WHERE (@BranchCode = '' OR R.BranchID = @BranchCode OR R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @BranchCode))
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_Globe_CombinedSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_Globe_CombinedSummary
GO
-- clsBusLogic.PositionLimitsAndSummaries.GlobeCombinedSummaryData (mdlReq_Globe): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.PROC_Globe_CombinedSummary
    @BranchCode varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.BranchName, R.ClientCode, R.ClientName, R.LedgerBal AS LedBal, R.HoldValue AS Holding,
           R.HoldAHC AS HoldingAHC, R.CashBuyValue AS BuyValue, R.CashSellValue AS SellValue, R.TotalMgn AS TotalMargin,
           R.TotalM2M AS BkdM2M, R.OptSellPrem - R.OptBuyPrem AS OptionPremium, R.ShortSell,
           R.LedgerBal + R.ChequeRecd + R.CashSellValue - R.CashBuyValue AS NetLedBal, R.MarginPerc AS UtilPerc
    FROM dbo.DashClientRisk R
    WHERE (@BranchCode = '' OR R.BranchID = @BranchCode OR R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @BranchCode))
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_Globe_CurrencyM2MSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_Globe_CurrencyM2MSummary
GO
-- clsBusLogic.DorlalixAndGlobeReports.GlobeCurrencyM2MSummaryData (mdlReq_Globe): one row per client of the login, from DashClientRisk; @sSegType
-- the clients with a position of that segment (dbo.DashSegIn; '' all).
CREATE PROCEDURE dbo.PROC_Globe_CurrencyM2MSummary
    @sSegType varchar(50),
    @sLoginID varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.ClientName, R.BranchID, R.LedgerBal AS Deposit, R.TotalM2M, R.M2MPerc,
           R.TotalMgn AS TotalMargin, R.MarginPerc
    FROM dbo.DashClientRisk R
    WHERE (@sLoginID = '' OR R.BranchID = @sLoginID OR R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @sLoginID))
      AND (@sSegType = '' OR EXISTS (SELECT 1 FROM dbo.DashPosition P WHERE P.ClientCode = R.ClientCode AND dbo.DashSegIn(@sSegType, P.Segment) = 1))
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_Globe_DebitCheck') IS NOT NULL DROP PROCEDURE dbo.PROC_Globe_DebitCheck
GO
-- clsBusLogic.DorlalixAndGlobeReports.GlobeExchDebtChkData (mdlReq_Globe): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.PROC_Globe_DebitCheck
    @BranchCode varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS DebitAmount, R.BSECashTO AS BCashTurnOver,
           R.NSECashTO AS NCashTurnOver,
           R.CashSellValue - R.CashBuyValue + R.TotalM2M - (R.TotalMgn - R.InitTotalMgn) AS Netobligation,
           CASE WHEN R.NetFund < 0 THEN 1 ELSE 0 END AS ClearedNotCleared
    FROM dbo.DashClientRisk R
    WHERE (@BranchCode = '' OR R.BranchID = @BranchCode OR R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @BranchCode))
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_Globe_ExchangeWiseMargin') IS NOT NULL DROP PROCEDURE dbo.PROC_Globe_ExchangeWiseMargin
GO
-- clsBusLogic.PositionLimitsAndSummaries.GlobeExchangeWiseMarginData (mdlReq_Globe): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.PROC_Globe_ExchangeWiseMargin
    @LoginID varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.LedgerBal AS EqDeposit, R.CashSellValue - R.CashBuyValue AS BSEBuySell,
           R.CashSellValue - R.CashBuyValue AS NSEBuySell, R.FNOInitSpan + R.FNOInitExp AS PrevFNOMgn,
           R.FNOSpan + R.FNOExp AS CurrFNOMgn, R.CashM2M AS EqM2M, R.LedgerBal AS CurrencyDeposit,
           R.CurrInitMgn AS PrevNSEMgnCurrency, R.CurrSpan + R.CurrExp AS CurrNSEMgnCurrency,
           R.CurrInitMgn AS PrevMCXCurrencyMgn, R.CurrSpan + R.CurrExp AS CurrMCXCurrencyMgn,
           R.CurrM2M AS MCXCurrencyM2M, R.LedComm AS CommDeposit, R.MCXInitMgn AS PrevMCXMgn,
           R.MCXSpan + R.MCXExp AS CurrMCXMgn, R.NCDEXInitMgn AS PrevNCDEXMgn, R.NCDEXSpan + R.NCDEXExp AS CurrNCDEXMgn,
           CAST(0 AS float) AS PrevICEXMgn, CAST(0 AS float) AS CurrICEXMgn, R.MCXM2M + R.NCDEXM2M AS CombCommodityM2M,
           R.LedgerBal AS TotalDeposite, R.TotalMgn, R.CashSellValue - R.CashBuyValue AS TotalBuySell, R.TotalM2M
    FROM dbo.DashClientRisk R
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_Globe_M2MReport') IS NOT NULL DROP PROCEDURE dbo.PROC_Globe_M2MReport
GO
-- clsBusLogic.PositionLimitsAndSummaries.GlobeM2MReportData (mdlReq_Globe): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.PROC_Globe_M2MReport
    @BranchCode varchar(50),
    @TrdToday varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.BranchID, R.ClientCode, R.ClientName, R.LedgerBal AS Deposit, R.TotalM2M AS MTM, R.M2MPerc AS MTMPerc,
           R.FNOSpan + R.FNOExp AS FNOMargin, R.CurrSpan + R.CurrExp AS CDSMargin, R.TotalMgn AS TotalMargin,
           R.MarginPerc AS FNOUtilisationPerc, R.MarginPerc, R.LedgerBal AS CurrLedBal, R.OptionValue AS NetOpitionRisk,
           R.MarginPerc AS ApprovedStkMgnPerc, R.ACat AS ApprovedStock, R.HoldValue AS CurrTotalStock, R.ChequeRecd,
           R.NetFund, CASE WHEN R.NetFund < 0 THEN 'Shortfall' ELSE 'Covered' END AS Remarks, R.NetFund AS ComNetFund,
           R.NetFund AS CurNetFund, R.NetFund AS NetFundBOD, CAST(0 AS float) AS Expenses
    FROM dbo.DashClientRisk R
    WHERE (@BranchCode = '' OR R.BranchID = @BranchCode OR R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @BranchCode))
      AND (@TrdToday <> '1' OR R.TurnOver > 0)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_Globe_StockPayoutReport') IS NOT NULL DROP PROCEDURE dbo.PROC_Globe_StockPayoutReport
GO
-- clsBusLogic.DorlalixAndGlobeReports.GlobeStockPayoutReportData (mdlReq_Globe): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.PROC_Globe_StockPayoutReport
    @BranchCode varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.ClientName, R.LedgerBal AS CurrLedBal, R.ACat AS ApprovedStock,
           R.HoldValue - R.ACat AS NonApprovedStock, R.MarginPerc AS MarginPercApprovedStk,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS ApprovedStockReq, R.NetFund AS ApprovedStockRelease,
           R.HoldValue - R.ACat AS NonApprovedStockRelease
    FROM dbo.DashClientRisk R
    WHERE (@BranchCode = '' OR R.BranchID = @BranchCode OR R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @BranchCode))
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_Globe_TMReport') IS NOT NULL DROP PROCEDURE dbo.PROC_Globe_TMReport
GO
-- clsBusLogic.PositionLimitsAndSummaries.TMReportData (mdlReq_Globe): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.PROC_Globe_TMReport
    @BranchCode varchar(50),
    @TrdToday varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.BranchID, R.ClientCode, R.ClientName, R.LedgerBal AS Deposit, R.TotalM2M AS MTM, R.M2MPerc AS MTMPerc,
           R.FNOSpan + R.FNOExp AS FNOMargin, R.MarginPerc AS FNOUtilisationPerc, R.MarginPerc,
           R.LedgerBal AS CurrLedBal, R.OptionValue AS NetOpitionRisk, R.MarginPerc AS ApprovedStkMgnPerc,
           R.ACat AS ApprovedStock, R.NetFund AS NetFundBOD, R.ChequeRecd, R.NetFund,
           CASE WHEN R.NetFund < 0 THEN 'Shortfall' ELSE 'Covered' END AS Remarks
    FROM dbo.DashClientRisk R
    WHERE (@BranchCode = '' OR R.BranchID = @BranchCode OR R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @BranchCode))
      AND (@TrdToday <> '1' OR R.TurnOver > 0)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_JMCashReport') IS NOT NULL DROP PROCEDURE dbo.PROC_JMCashReport
GO
-- clsBusLogic.M2MAndPortfolioReports.GetJMCashReportData (mdlReq_EvdeRia): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.PROC_JMCashReport
    @LoginID varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode AS CPCode, R.ClientCode, R.ClientName, R.BranchName, R.CashBODQty AS BFNetQty, R.HoldValue,
           R.FNOExposure AS OP, CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS ShortFall,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS SpanShortfall, R.TotalM2M AS LedgerMTM,
           R.CashBuyQty AS DayBuyQty, R.CashBuyValue AS DayBuyValue, R.CashSellQty AS DaySellQty,
           R.CashSellValue AS DaySellValue, R.CashBuyQty - R.CashSellQty AS DayNetQty,
           R.CashSellValue - R.CashBuyValue AS DayNetValue, R.CashNetQty AS NetQty,
           R.CashSellValue - R.CashBuyValue AS NetValue, R.CashVaR AS VarMargin, R.CashM2M AS DayM2M, R.TotalM2M,
           R.FNOExposure AS NetExposure, R.LedgerBal AS Ledger, R.CollValue AS Collateral, R.HoldAHC AS AHCMargin,
           R.HoldValue AS BHCMargin, R.MarginPerc AS AHCMarginPerc,
           CASE WHEN R.LedgerBal + R.ChequeRecd + R.HoldValue <= 0 THEN 0 ELSE R.TotalMgn * 100 / (R.LedgerBal + R.ChequeRecd + R.HoldValue) END AS BHCMarginPerc
    FROM dbo.DashClientRisk R
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_JMMarginReport') IS NOT NULL DROP PROCEDURE dbo.PROC_JMMarginReport
GO
-- clsBusLogic.MaalPhodoAndExchangeSummaries.GetJMMarginReportIData (mdlReq_EvdeRia): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.PROC_JMMarginReport
    @LoginID varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode AS CustCode, R.ClientCode, R.ClientName, R.BranchName, R.LedgerBal AS LedBal,
           R.CollValue AS FNOCollateral, R.FNOExposure AS OP,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS ShortFall,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS SpanShortfall, R.TotalM2M AS LedgerMTM,
           R.FNOSpan - R.FNOInitSpan AS SpanIncDec, R.FNOInitSpan AS InitSpanMgn, R.FNOInitExp AS InitExpMgn,
           R.InitTotalMgn, R.FNOM2M, R.OptBuyPrem, R.OptSellPrem, R.OptSellPrem - R.OptBuyPrem AS OptBSPrem,
           R.CashSellValue - R.CashBuyValue AS DayObligation, R.FNOSpan AS CurrSpanMgn, R.FNOExp AS CurrExpMgn,
           R.TotalMgn AS CurrTotalMgn, R.FNOSpan - R.FNOInitSpan AS IncDecSpanMgn,
           R.FNOExp - R.FNOInitExp AS IncDecExpMgn, R.TotalMgn - R.InitTotalMgn AS IncDecTotalMgn,
           R.CashSellValue - R.CashBuyValue + R.TotalM2M - (R.TotalMgn - R.InitTotalMgn) AS NetObligation,
           R.BranchName AS Region, R.ChequeRecd AS UnclearedCheques, R.SubBrokerCode AS SubBroker, R.RMName, R.Category,
           R.Category AS Products, R.OptionValue AS OptValLTP, R.OptM2M, R.HoldAHC AS CollAHCExch,
           R.HoldValue AS CollGrossVal, CASE WHEN R.NetFund < 0 THEN 'Shortfall' ELSE 'Covered' END AS ClientsRemarks,
           R.HoldAHC AS CollAHCPreviousClose, R.ChequeRecd AS FundTransfer,
           R.CashSellValue - R.CashBuyValue AS UnsettledBills, CAST(0 AS float) AS SEBIMTFMargins,
           CAST(0 AS float) AS SEBIMTFCashColateral
    FROM dbo.DashClientRisk R
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_JobDetails') IS NOT NULL DROP PROCEDURE dbo.Proc_JobDetails
GO
-- clsBusLogic.JobbersAndSalesMIS.GetJobbersDetails (mdlReq_Synergy): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.Proc_JobDetails
    @Loginid varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.BranchID AS BranchCode, R.FamilyCode, R.ClientCode AS JobberCode, R.ClientName AS JobberName,
           R.FNOSpan AS SpanMgn, R.FNOExp AS ExpMgn, R.TendMgn AS TenderMgn, R.AddMgn, R.SpecialMgn, R.TotalMgn,
           R.CollValue AS CashCollateral, R.MarginPerc, R.TotalM2M AS TotalMTM, R.LedgerBal AS LedBal,
           R.M2MPerc AS MTMPerc, CASE WHEN R.NetFund < 0 THEN 'Shortfall' ELSE 'Covered' END AS AlertLevel
    FROM dbo.DashClientRisk R
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @Loginid)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_KYN_FNOM2MSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_KYN_FNOM2MSummary
GO
-- clsBusLogic.PositionLimitsAndSummaries.GetFNOM2MSummaryNewData;clsBusLogic.PositionLimitsAndSummaries.GetKNAFNOM2MSummaryData (mdlReq_Dorlalix): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.PROC_KYN_FNOM2MSummary
    @LoginID varchar(50) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.FamilyCode, R.BranchID AS SubBranchCode, R.ClientName, R.ChequeRecd AS ChequesRecd, R.FNOM2M,
           R.OptBuyPrem, R.OptSellPrem, R.OptSellPrem - R.OptBuyPrem AS OptBSPrem, R.FNOSpan AS TodaysSPANMgn,
           R.FNOExp AS TodaysExposureMgn, R.TotalMgn AS TodaysTotalMgn, R.OptionValue AS OptLiquidateVal, R.OptM2M,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS FOShortage,
           CASE WHEN R.NetFund < 0 THEN 1 ELSE 0 END AS Risk, R.NetFund,
           CASE WHEN R.NetFund < 0 THEN 'Shortfall' ELSE 'Covered' END AS Remark, R.M2MPerc,
           R.MCXSpan + R.MCXExp + R.NCDEXSpan + R.NCDEXExp AS CommodityMgn, R.MCXM2M + R.NCDEXM2M AS CommodityM2M,
           R.CurrSpan + R.CurrExp AS CurrencyMgn, R.CurrM2M AS CurrencyM2M
    FROM dbo.DashClientRisk R
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_LKPRISKREPORT') IS NOT NULL DROP PROCEDURE dbo.PROC_LKPRISKREPORT
GO
-- clsBusLogic.RiskMonitoring.GetRiskMonitoring (mdlReq_DALNELIX): one row per client of the login, from DashClientRisk; @FilterType 1
-- only the clients short of funds, 2 those in loss.
CREATE PROCEDURE dbo.PROC_LKPRISKREPORT
    @LoginID varchar(50),
    @ClientCode varchar(50),
    @FilterType int
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, CASE WHEN R.NetFund < 0 THEN 'Shortfall' ELSE 'Covered' END AS ClientStatus, R.ClientName,
           R.Category AS ClientType, R.BranchID, R.BranchName AS ZoneCode, R.LedgerBal AS LedBal, R.ChequeRecd,
           R.CashBuyValue, R.CashSellValue, R.ShortSell, R.OptBuyPrem, R.OptSellPrem, R.FutM2M,
           R.LedgerBal + R.ChequeRecd + R.CashSellValue - R.CashBuyValue AS RealTmLedbal, R.HoldValue AS RealTmtotStkBHC,
           R.OptBuyPrem AS RealTmOptBuyPrem, R.OptSellPrem AS RealTmOptSellPrem, R.NetFund AS CoverValBHC,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS CoverValBHCPer,
           R.HoldAHC AS RealTmTotStkAHC, R.NetFund AS CoverValAHC,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS CoverValAHCPer,
           R.FNOSpan AS SMgn, R.MCXM2M + R.NCDEXM2M AS CMTM, R.FutM2M AS FMTM, R.MarginLimit AS ApprovedUncoveredLimit,
           R.RMName AS ApprovedBy, CASE WHEN R.NetFund < 0 THEN 'Shortfall' ELSE 'Covered' END AS Remarks,
           GETDATE() AS ValidityDate,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS CoverPerc,
           R.FNOExposure AS ExpUnderlying, R.CurrM2M AS TodaysCURRMTM, R.CurrSpan + R.CurrExp AS SpanExpCurrMgnApp,
           R.ChequeRecd AS RemarksAmt, CASE WHEN R.NetFund < 0 THEN 'Shortfall' ELSE 'Covered' END AS ZoneRemarks,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS MgnShortFall, R.ShortSell AS OSSales,
           R.LedgerBal + R.ChequeRecd + R.CashSellValue - R.CashBuyValue AS SBNetBalAmt, R.RMName AS ContactPerson,
           R.LedAgeDays AS Ageing, R.FamilyCode, R.HoldAHC AS RealTmTotStkAHCLKP, R.HoldAHC AS MutualFundValAHC,
           R.HoldValue AS MutualFundValBHC, R.FNOSpan AS SPANMgn, R.FNOExp AS EXPMgn
    FROM dbo.DashClientRisk R
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID)
      AND (@ClientCode = '' OR R.ClientCode = @ClientCode)
      AND (@FilterType <> 1 OR R.NetFund < 0) AND (@FilterType <> 2 OR R.TotalM2M < 0)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_MarginShortFall') IS NOT NULL DROP PROCEDURE dbo.PROC_MarginShortFall
GO
-- clsBusLogic.MarginCalcAndShortfall.GetMarginShortfallData (mdlReq_EVNOBEX, mdlReq_xHawkEye.MarginScripExpiryShortfall): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.PROC_MarginShortFall
    @LoginID varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.FNOSpan AS SpanMgn, R.OptBuyPrem, R.FNOSpan AS TotalSpanMgn, R.FNOExp AS ExposureMgn,
           R.FNOSpan AS SPANRecd, GETDATE() AS Datadt, R.FNOSpan AS TotalSPAN,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS SPANShortFallBroker,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS SPANShortFallExch, R.DPValue AS DPBHC,
           R.DPValue AS DPBroker, R.DPValue AS DPExch, R.CollValue AS COLLBHC, R.CollValue AS CollBroker,
           R.CollValue AS COLLExch, R.FNOSpan + R.FNOExp AS TotalExch, R.LedgerBal + R.HoldAHC AS TotalBroker,
           R.ChequeRecd AS ChequeRecev, CASE WHEN R.POA = 'Y' THEN 1 ELSE 0 END AS POA, R.BranchID AS BranchCode,
           R.ClientName, CAST(0 AS float) AS PenaltyAmt, R.TotalM2M AS MTM, R.MarginPerc AS MgnShortfallPer,
           R.CurrSpan AS CurrencySpan, R.OptSellPrem - R.OptBuyPrem AS Premium, R.LedgerBal AS T1Ledger,
           R.TotalMgn - R.InitTotalMgn AS IncDecMargin, R.CurrSpan AS CurrenySpan, R.LedgerBal AS LedBalCurrency,
           R.CurrM2M AS CurrencyMTM, R.OptSellPrem - R.OptBuyPrem AS NetPremium, R.PoolValue AS EPIStock,
           CASE WHEN R.NetFund < 0 THEN 'Shortfall' ELSE 'Covered' END AS Remarks, R.OptionValue AS OPTLIQUIDVALUE
    FROM dbo.DashClientRisk R
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_MarginShortfallNew') IS NOT NULL DROP PROCEDURE dbo.Proc_MarginShortfallNew
GO
-- clsBusLogic.RmsSnapshotsAndMarginReports.GetMarginShortfallData (mdlReq_EVNOBEX, mdlReq_xHawkEye.MarginScripExpiryShortfall): the same report as PROC_MarginShortFall.
CREATE PROCEDURE dbo.Proc_MarginShortfallNew
    @LoginID varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.PROC_MarginShortFall @LoginID
END
GO
IF OBJECT_ID('dbo.PROC_MINEZO_M2MSummaryReport') IS NOT NULL DROP PROCEDURE dbo.PROC_MINEZO_M2MSummaryReport
GO
-- clsBusLogic.RmsSnapshotsAndMarginReports.GetKNAM2MSummaryReport (mdlReq_MINEZO): one row per client of the login, from DashClientRisk; @UpdatedMgnAvail
-- a figure: only the clients whose margin available is at most that ('' all).
CREATE PROCEDURE dbo.PROC_MINEZO_M2MSummaryReport
    @LoginID varchar(50),
    @ClientCode varchar(50),
    @ShowAll tinyint,
    @UpdatedMgnAvail varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.BranchID, R.ClientCode, R.ClientName, R.LedgerBal AS LedBal, R.ChequeRecd, R.NetFund AS MarginAvailOnBOD,
           R.HoldValue AS StockValue, R.CashBuyValue, R.CashSellValue, R.CashM2M, R.ShortSell,
           R.FNOSpan + R.FNOExp AS FNOMargin, R.FNOM2M AS FNOPL, R.OptSellPrem - R.OptBuyPrem AS OptBuySellPrem,
           R.LedgerBal + R.ChequeRecd + R.CashSellValue - R.CashBuyValue AS RealTimeLedBal, R.CollValue AS Collateral,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS LiquidateValue, R.NetFund AS MarginAvailOnLTP,
           R.NetFund AS NetMarginAvail, R.FNOSpan AS SPANMgn,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS TotalShortMgn
    FROM dbo.DashClientRisk R
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID)
      AND (@ClientCode = '' OR R.ClientCode = @ClientCode)
      AND (@UpdatedMgnAvail = '' OR R.NetFund <= CAST(@UpdatedMgnAvail AS float))
      AND (@ShowAll = 1 OR R.LedgerBal <> 0 OR R.TurnOver <> 0 OR R.TotalMgn <> 0 OR R.HoldValue <> 0)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_MINEZO_RMSSnapshot') IS NOT NULL DROP PROCEDURE dbo.PROC_MINEZO_RMSSnapshot
GO
-- clsBusLogic.RmsSnapshotsAndMarginReports.GetKNARMSSnapShotData (mdlReq_MINEZO): one row per client of the login, from DashClientRisk; @LiqValFilter a
-- percent: only the clients whose LiqValPerc is at least that ('' or not passed: all).
CREATE PROCEDURE dbo.PROC_MINEZO_RMSSnapshot
    @LoginID varchar(50),
    @ClientCode varchar(50),
    @LiqValFilter varchar(50) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.BranchID, R.ClientName, R.HoldValue AS BODLiqValue, R.HoldValue AS LTPLiqValue,
           CAST(0 AS float) AS ChangeInLiqVal, R.MarginPerc AS LiqValPerc, R.HoldValue AS LTPLiqValxtrem,
           R.FNOSpan AS SpanMgn, R.FNOExp AS ExpMgn, R.LedgerBal AS LedBal, R.TotalMgn,
           R.CashSellValue - R.CashBuyValue AS NetDelv, R.OptSellPrem - R.OptBuyPrem AS OPTBSPrem,
           R.BODOptionValue AS OPTBODVal, R.ChequeRecd AS FundRecd
    FROM dbo.DashClientRisk R
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID)
      AND (@ClientCode = '' OR R.ClientCode = @ClientCode)
      AND (@LiqValFilter = '' OR R.MarginPerc >= CAST(@LiqValFilter AS float))
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_MINEZO_ShortMargin') IS NOT NULL DROP PROCEDURE dbo.Proc_MINEZO_ShortMargin
GO
-- clsBusLogic.RmsSnapshotsAndMarginReports.GetMINEZOShortMarginReport (mdlReq_MINEZO): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.Proc_MINEZO_ShortMargin
    @LoginID varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode AS AcCode, R.ClientName AS AcName, R.BranchID AS BranchCode, R.LedgerBal AS GrossLedger,
           R.ChequeRecd AS PendingCheque, R.LedgerBal, R.HoldAHC AS AfterHCSTKAvail, R.HoldValue AS BeforeHCSTKAvail,
           R.FNOSpan AS SpanMargin, R.CurrSpan AS currencySpanMgn, R.OptionValue AS NetOptionValue,
           R.OptionValue AS CurrNetOptionValue, R.TotalM2M AS BookedM2M, R.CashSellValue AS CreditforSell,
           R.TotalM2M AS BookedPL, R.LedgerBal AS WithoutPendingCheque,
           R.LedgerBal + R.ChequeRecd + R.CashSellValue - R.CashBuyValue AS WithPendingCheque,
           CAST(0 AS float) AS Penaltyamt
    FROM dbo.DashClientRisk R
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_NBFCRiskReport') IS NOT NULL DROP PROCEDURE dbo.Proc_NBFCRiskReport
GO
-- clsBusLogic.SurveillanceAndObligations.GetNBFCRiskReport (mdlReq_Dorlalix): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.Proc_NBFCRiskReport
    @LoginId varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.ClientName, R.MarginLimit AS LoanLim, R.LedgerBal AS FCHLed, R.LedgerBal AS FCSLLed,
           R.LedgerBal AS CombinedLed, R.HoldValue AS FCHHoldValue, R.HoldValue AS GrossHolding, R.HoldAHC AS AfterHCVal,
           R.NetFund AS MarginSafety, CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS Shortage,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS Funding, R.CashBuyValue AS TodayBuying,
           R.CashSellValue AS TodaySelling, R.ShortSell, R.NetFund AS SafetyCover, R.NetFund AS SafetyCoverAHC,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS CoverPerc,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS CoverPercAHC,
           R.ChequeRecd AS ChequeRec, R.FNOSpan AS FNOSpanMgn, R.FNOExp AS FNOExpMgn,
           R.OptSellPrem - R.OptBuyPrem AS FNONetPrem, R.OptionValue AS OptVal,
           R.OptSellPrem - R.OptBuyPrem AS CurrNetPrem, R.OptionValue AS CurrOptVal,
           R.CurrSpan + R.CurrExp AS CurrTotMgn, R.TotalM2M AS TotMTM, R.TotalMgn - R.InitTotalMgn AS IncDecMgn
    FROM dbo.DashClientRisk R
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginId)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_RaldavelOptionFNOM2M') IS NOT NULL DROP PROCEDURE dbo.PROC_RaldavelOptionFNOM2M
GO
-- clsBusLogic.M2MAndPortfolioReports.GetRaldavelOptionFNOM2MData (mdlReq_Raldavel): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.PROC_RaldavelOptionFNOM2M
    @loginID varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.BranchID, R.BranchName, R.RMName, R.LedgerBal AS LedBal, R.HoldValue AS StockValue, R.FNOM2M,
           R.OptBuyPrem AS PremiumDr, R.OptSellPrem AS PremiumCr, R.OptM2M, R.NetFund AS NetWorth,
           R.FNOSpan AS CurrSpanMgn, R.FNOExp AS CurrExpMgn, R.TotalMgn, R.TotalMgn - R.InitTotalMgn AS IncDecMgn
    FROM dbo.DashClientRisk R
    WHERE (@loginID = '' OR R.BranchID = @loginID OR R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @loginID))
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_RaldavelOptionFNOM2MNew') IS NOT NULL DROP PROCEDURE dbo.PROC_RaldavelOptionFNOM2MNew
GO
-- clsBusLogic.M2MAndPortfolioReports.GetRaldavelOptionFNOM2MNewData (mdlReq_Raldavel): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.PROC_RaldavelOptionFNOM2MNew
    @loginID varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.BranchID, R.BranchName, R.RMName, R.LedgerBal AS LedBal, R.HoldValue AS StockValue,
           R.NetFund AS NetWorth, R.FNOM2M, R.OptM2M AS FNOOptM2M, R.FNOSpan AS FNOSpanMgn, R.FNOExp AS FNOExpMgn,
           R.TotalMgn, R.TotalMgn - R.InitTotalMgn AS IncDecMgn, R.OptBuyPrem AS PremiumDr, R.OptSellPrem AS PremiumCr,
           R.CurrM2M AS FXM2M, R.OptM2M AS ForexOptM2M, R.OptBuyPrem AS ForexPremDr, R.OptSellPrem AS ForexPremCr,
           R.FNOSpan AS CurrSpanMgn, R.FNOExp AS CurrExpMgn, R.CurrSpan + R.CurrExp AS ForexTotMgn, R.MCXM2M, R.NCDEXM2M,
           R.MCXM2M AS MCXOptMTM, R.NCDEXM2M AS NCDEXOptMTM, R.OptBuyPrem AS MCXOptBuyPremium,
           R.OptSellPrem AS MCXOptSellPremium, R.OptBuyPrem AS NCDEXOptBuyPremium, R.OptSellPrem AS NCDEXOptSellPremium,
           R.MCXSpan AS SpanMgnMCX, R.MCXExp AS ExposureMgnMCX, R.MCXSpan + R.MCXExp AS TotmgnMCX,
           R.NCDEXSpan AS SpanmgnNCDEX, R.NCDEXExp AS ExposuremgnNCDEX, R.NCDEXSpan + R.NCDEXExp AS TotmgnNCDEX,
           R.TendMgn, R.AddMgn, R.SpecialMgn, R.FNOExp AS AddExpMgn
    FROM dbo.DashClientRisk R
    WHERE (@loginID = '' OR R.BranchID = @loginID OR R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @loginID))
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_RaldavelOptionFNOM2MNew1') IS NOT NULL DROP PROCEDURE dbo.PROC_RaldavelOptionFNOM2MNew1
GO
-- clsBusLogic.M2MAndPortfolioReports.GetRaldavelOptionFNOM2MNew1Data (mdlReq_Raldavel): the same report as PROC_RaldavelOptionFNOM2MNew.
CREATE PROCEDURE dbo.PROC_RaldavelOptionFNOM2MNew1
    @loginID varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.PROC_RaldavelOptionFNOM2MNew @loginID
END
GO
IF OBJECT_ID('dbo.Proc_RealTimeRiskReport') IS NOT NULL DROP PROCEDURE dbo.Proc_RealTimeRiskReport
GO
-- clsBusLogic.DorlalixAndGlobeReports.GetRealTimeRiskReport (mdlReq_Raldavel): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.Proc_RealTimeRiskReport
    @LoginID varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.ClientName, R.BranchName, R.HoldValue AS BODHolding, R.LedgerBal AS BODLedger,
           R.LedgerBal + R.ChequeRecd + R.CashSellValue - R.CashBuyValue AS NetLedgerBal,
           R.HoldValue AS NetHoldingValExDemat, R.DPValue AS DematHolding, R.FNOSpan + R.FNOExp AS FNOMargin,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS NetFundShortage, R.NetFund AS RiskCoverageValue,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS RiskCoverPer,
           R.HoldAHC AS ApprovedNetHoldingValue,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS RiskCoverPerOnApprovedStock
    FROM dbo.DashClientRisk R
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_RiskMonitoringSummary') IS NOT NULL DROP PROCEDURE dbo.PROC_RiskMonitoringSummary
GO
-- clsBusLogic.RiskMonitoring.GetRiskMonitoringSummary (mdlReq_DALNELIX): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.PROC_RiskMonitoringSummary
    @LoginID varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.ClientName, R.Category AS ClientType, R.BranchID, R.BranchName AS ZoneCode,
           R.LedgerBal + R.ChequeRecd + R.CashSellValue - R.CashBuyValue AS RealTmLedbal, R.NetFund AS CoverValBHC,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS CoverValBHCPer,
           R.NetFund AS CoverValAHC,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS CoverValAHCPer,
           R.FNOSpan AS SMgn, CASE WHEN R.NetFund < 0 THEN 'Shortfall' ELSE 'Covered' END AS Remarks,
           R.RMName AS ContPerson, R.LedgerBal + R.ChequeRecd + R.CashSellValue - R.CashBuyValue AS SBNetBalAmt,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS CoverPerc,
           R.LedAgeDays AS Ageing, R.FNOExposure AS ExpUnderlying,
           CASE WHEN R.NetFund < 0 THEN 'Shortfall' ELSE 'Covered' END AS ZoneRemarks, R.ChequeRecd AS RemarksAmt,
           R.CurrSpan + R.CurrExp AS SpanExpCurr
    FROM dbo.DashClientRisk R
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_RiskReportCommodity') IS NOT NULL DROP PROCEDURE dbo.PROC_RiskReportCommodity
GO
-- clsBusLogic.RiskMonitoring.GetRiskMonitoringCommodity (mdlReq_DALNELIX): one row per client of the login, from DashClientRisk; @Filter 1
-- only the clients short of funds.
CREATE PROCEDURE dbo.PROC_RiskReportCommodity
    @LoginID varchar(50),
    @ClientCode varchar(50),
    @MyClients smallint,
    @MyClients1 smallint,
    @Filter smallint
AS
BEGIN
    SET NOCOUNT ON
    -- @MyClients / @MyClients1: the caller's flags have no meaning the code states for this report (the same request's fields are PROC_LiveMarketBulkDeals' BSE / NSE choice); left unread.
    SELECT R.ClientCode, CASE WHEN R.NetFund < 0 THEN 'Shortfall' ELSE 'Covered' END AS ClientStatus, R.ClientName,
           R.BranchID, R.BranchName AS ZoneCode, R.LedgerBal AS LedBal, R.ChequeRecd, R.CashBuyValue, R.CashSellValue,
           R.ShortSell, R.OptBuyPrem, R.OptSellPrem, R.FutM2M,
           R.LedgerBal + R.ChequeRecd + R.CashSellValue - R.CashBuyValue AS RealTmLedbal, R.HoldValue AS RealTmtotStkBHC,
           R.OptBuyPrem AS RealTmOptBuyPrem, R.OptSellPrem AS RealTmOptSellPrem, R.NetFund AS CoverValBHC,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS CoverValBHCPer,
           R.HoldAHC AS RealTmTotStkAHC, R.NetFund AS CoverValAHC,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS CoverValAHCPer,
           R.FNOSpan AS SMgn, R.MCXM2M + R.NCDEXM2M AS CMTM, R.FutM2M AS FMTM,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS ExcessMgnUtilised, R.FamilyCode
    FROM dbo.DashClientRisk R
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID)
      AND (@ClientCode = '' OR R.ClientCode = @ClientCode) AND (@Filter <> 1 OR R.NetFund < 0)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_RiskReportComparison') IS NOT NULL DROP PROCEDURE dbo.PROC_RiskReportComparison
GO
-- clsBusLogic.RiskMonitoring.GetRiskMonitoringComparison (mdlReq_DALNELIX): one row per client of the login, from DashClientRisk; @Filter 1
-- only the clients short of funds.
CREATE PROCEDURE dbo.PROC_RiskReportComparison
    @LoginID varchar(50),
    @ClientCode varchar(50),
    @MyClients smallint,
    @MyClients1 smallint,
    @Filter smallint
AS
BEGIN
    SET NOCOUNT ON
    -- @MyClients / @MyClients1: the caller's flags have no meaning the code states for this report (the same request's fields are PROC_LiveMarketBulkDeals' BSE / NSE choice); left unread.
    SELECT R.ClientCode, CASE WHEN R.NetFund < 0 THEN 'Shortfall' ELSE 'Covered' END AS ClientStatus, R.ClientName,
           R.BranchID, R.BranchName AS ZoneCode, R.LedgerBal AS LedBal, R.ChequeRecd, R.CashBuyValue, R.CashSellValue,
           R.ShortSell, R.OptBuyPrem, R.OptSellPrem, R.FutM2M,
           R.LedgerBal + R.ChequeRecd + R.CashSellValue - R.CashBuyValue AS RealTmLedbal, R.HoldValue AS RealTmtotStkBHC,
           R.OptBuyPrem AS RealTmOptBuyPrem, R.OptSellPrem AS RealTmOptSellPrem, R.NetFund AS CoverValBHC,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS CoverValBHCPer,
           R.HoldAHC AS RealTmTotStkAHC, R.NetFund AS CoverValAHC,
           CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS CoverValAHCPer,
           R.FNOSpan AS SMgn, R.MCXM2M + R.NCDEXM2M AS CMTM, R.FutM2M AS FMTM, R.LedgerBal AS PrevDayLedWOSpnMgn,
           R.HoldValue AS PrevDayCoverValBHC, R.LedToday AS DiffPrevCurrDayLed,
           CAST(0 AS float) AS DiffPrevCurrDayCoverBHC,
           CASE WHEN R.LedgerBal < 0 AND R.LedAgeDays > 90 THEN -R.LedgerBal ELSE 0 END AS DebitAboveT90
    FROM dbo.DashClientRisk R
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID)
      AND (@ClientCode = '' OR R.ClientCode = @ClientCode) AND (@Filter <> 1 OR R.NetFund < 0)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_Shi_SummaryReport') IS NOT NULL DROP PROCEDURE dbo.Proc_Shi_SummaryReport
GO
-- clsBusLogic.PositionLimitsAndSummaries.GetGalroriaSummaryReportData (mdlReq_Galroria): one row per client from DashClientRisk (X), narrowed by the
-- caller's SQL fragments: @SearchByBranch a WHERE on the client master (C), @SearchByMTMPerc a condition on X.MTMPerc
-- against @MTMPerc, @SearchByLogin a JOIN and WHERE that keep the clients (T1) under the login's entities (EntityMaster).
CREATE PROCEDURE dbo.Proc_Shi_SummaryReport
    @SearchByBranch varchar(1000),
    @SearchByMTMPerc varchar(1000),
    @SearchByLogin varchar(1000),
    @MTMPerc float
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @sql nvarchar(4000), @Where varchar(10)
    SET @Where = CASE WHEN @SearchByBranch = '' AND @SearchByMTMPerc <> '' THEN ' WHERE ' ELSE ' ' END
    SET @sql = 'SELECT X.* FROM (SELECT R.BranchID, R.ClientCode, R.LedgerBal, R.CollValue AS Collateral, R.TotalM2M AS MTM, R.M2MPerc AS MTMPerc,'
        + ' R.NetFund AS NetBal, R.CashBuyValue AS BuyValue, R.CashSellValue AS Sellvalue, R.CashSellValue - R.CashBuyValue AS NetCash,'
        + ' R.InitTotalMgn AS PrevTotalMgn, R.TotalMgn AS CurrTotalMgn, R.MarginPerc AS TotalUtilization FROM dbo.DashClientRisk R) X'
        + ' JOIN dbo.CUSTOMERMASTER C ON C.ClientCode = X.ClientCode'
        + ' JOIN (SELECT T1.ClientCode FROM dbo.CUSTOMERMASTER T1 ' + @SearchByLogin + ') L ON L.ClientCode = X.ClientCode '
        + @SearchByBranch + @Where + @SearchByMTMPerc + ' ORDER BY X.ClientCode'
    EXEC sp_executesql @sql, N'@MTMPerc float', @MTMPerc = @MTMPerc
END
GO
IF OBJECT_ID('dbo.PROC_SRE_CommodityMarginSummaryII') IS NOT NULL DROP PROCEDURE dbo.PROC_SRE_CommodityMarginSummaryII
GO
-- clsBusLogic.CommoditySummaries.GetSRECommodityMarginSummaryIIData (mdlReq_SRE): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.PROC_SRE_CommodityMarginSummaryII
    @LoginID varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.BranchID, R.ClientCode, R.ClientName, R.LedComm AS MCXDrCr, R.LedComm AS NCDEXDrCr,
           R.LedgerBal + R.ChequeRecd + R.CashSellValue - R.CashBuyValue AS FinalDrCr, R.ChequeRecd AS UncLear,
           R.CollValue AS Collateral, R.LedgerBal + R.ChequeRecd + R.CashSellValue - R.CashBuyValue AS OverallDrCr,
           R.MCXSpan + R.MCXExp + R.NCDEXSpan + R.NCDEXExp AS SPANReq,
           CASE WHEN R.LedgerBal > 0 THEN R.TotalMgn / R.LedgerBal ELSE 0 END AS ExpNoOfTimes, R.TotalM2M AS M2M,
           R.M2MPerc, R.MCXSpan + R.MCXExp AS SREMCXMgn, R.NCDEXSpan + R.NCDEXExp AS SRENCDEXMgn,
           CASE WHEN R.NetFund < 0 THEN 1 ELSE 0 END AS SecuredUnSecured
    FROM dbo.DashClientRisk R
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_StressPoint') IS NOT NULL DROP PROCEDURE dbo.PROC_StressPoint
GO
-- clsBusLogic.M2MAndPortfolioReports.GetStressPointReportData (mdlReq_Globe): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.PROC_StressPoint
    @LoginID varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.BranchName, R.ClientCode, R.ClientName, R.LedgerBal AS Deposit, R.FutM2M AS FutMTM,
           R.OptSellPrem - R.OptBuyPrem AS OptBSPrem, R.OptionValue AS OptLiqVal, R.NetFund,
           CASE WHEN R.FNONetQty >= 0 THEN 1 ELSE -1 END AS BullBearRat, R.FNONetQty AS BullBearQty,
           R.FNONetValue AS BullBearV, R.FNONetValue AS BullBearVal,
           CASE WHEN R.FNOExposure = 0 THEN 0 ELSE R.NetFund * 100 / R.FNOExposure END AS StressPt, R.FNOSpan AS SpanMgn
    FROM dbo.DashClientRisk R
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_SurveillanceData') IS NOT NULL DROP PROCEDURE dbo.Proc_SurveillanceData
GO
-- clsBusLogic.SurveillanceAndObligations.GetSurveillanceData (mdlReq_DALNELIX): one row per client of the login, from DashClientRisk, that traded
-- between @FromDate and @ToDate (D2N; 0 open).
CREATE PROCEDURE dbo.Proc_SurveillanceData
    @FromDate int,
    @ToDate int,
    @LoginId varchar(50),
    @Show int
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, GETDATE() AS Date, R.CashM2M AS CashMTM, R.FNOM2M AS FNOMTM, R.CurrM2M AS CurrMTM,
           R.TotalM2M AS TotMTM, R.CashBuyValue + R.CashSellValue AS CashVol, R.FNOBuyValue + R.FNOSellValue AS FNOVol,
           R.CurrTO AS CurrVol, R.TurnOver AS TotVol, R.BranchName AS ZoneCode, R.BranchID AS BranchCode, R.ClientName,
           R.Category AS ClientType, R.CashM2M AS CashBkdPL, R.FNOM2M AS FNOBkdPL, R.CurrM2M AS CURRBkdPL
    FROM dbo.DashClientRisk R
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginId)
      AND (@Show <> 1 OR R.TurnOver > 0)
      AND (@FromDate = 0 AND @ToDate = 0 OR EXISTS (SELECT 1 FROM dbo.DashTrades T WHERE T.ClientCode = R.ClientCode
           AND (@FromDate = 0 OR T.TradeTime >= dbo.ntod(@FromDate)) AND (@ToDate = 0 OR T.TradeTime < DATEADD(day, 1, dbo.ntod(@ToDate)))))
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_Ven_MarginShortfall') IS NOT NULL DROP PROCEDURE dbo.PROC_Ven_MarginShortfall
GO
-- clsBusLogic.RmsSnapshotsAndMarginReports.GetVenMarginData (mdlReq_EVNOBEX): one row per client of the login, from DashClientRisk.
CREATE PROCEDURE dbo.PROC_Ven_MarginShortfall
    @LoginID varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.ClientName, R.BranchID AS BranchCode, R.LedgerBal AS CashLedBal,
           R.CashBuyValue AS StockReceivable, R.LedgerBal + R.ChequeRecd + R.CashSellValue - R.CashBuyValue AS NetCMBal,
           R.LedgerBal AS FNOLedBal, R.CollAHC AS CollaterAHC, R.ChequeRecd AS PayReceived, R.DPAHC,
           R.TotalMgn - R.InitTotalMgn AS IncDecMargin, R.OptionValue AS NetOptValue,
           R.CashSellValue - R.CashBuyValue + R.TotalM2M - (R.TotalMgn - R.InitTotalMgn) AS NetObligation,
           R.FNOExp AS CurrExpMgn, R.FNOSpan AS CurrSpanMgn, R.NetFund AS MgnAvailable,
           CASE WHEN R.NetFund < 0 THEN -R.NetFund ELSE 0 END AS ShortFall, CAST(0 AS float) AS PenaltyAmt
    FROM dbo.DashClientRisk R
    WHERE R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID)
    ORDER BY R.ClientCode
END
GO
