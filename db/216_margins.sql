-- The margin requests (xHawkEyeServer mdlReq_MarginData, mdlReq_mYReports; xHawkEyeDataLayer clsBusLogic.FNOM2MSummaryAndScripMargin, .OptionGreeksAndSpan, .MarginCalcAndShortfall, .ConcentrationAndGlobalSurveillance, .PledgeAndOnlineMonitor, .MastersAlertsAndApprovals): margins of
-- a client per underlying (SPANExposureMgn* of db/001, written by xSPAN after each SPAN import), F&O M2M summaries, MTM
-- and shortfall reports, option greeks' positions and pledges, read from the positions of db/213, the ledger balances
-- and holdings of db/212 and db/215.
-- Loaded by the SQL Server stand-in (stubs/SqlServer) at start, in file-name order, batch by batch (GO).

IF OBJECT_ID('dbo.PledgeQty') IS NOT NULL DROP TABLE dbo.PledgeQty
GO
-- Shares of a scrip pledged with each lender (mdlReq_MarginData ProcessSavePledgeQty).
CREATE TABLE dbo.PledgeQty (
    ScripName varchar(50) NOT NULL PRIMARY KEY,
    Bajaj bigint NOT NULL DEFAULT 0, Axis bigint NOT NULL DEFAULT 0, ICICI bigint NOT NULL DEFAULT 0,
    Aditya bigint NOT NULL DEFAULT 0, HDFC bigint NOT NULL DEFAULT 0, ILFS bigint NOT NULL DEFAULT 0,
    LoginId varchar(20) NULL
)
GO
IF OBJECT_ID('dbo.ReconcileQty') IS NOT NULL DROP TABLE dbo.ReconcileQty
GO
-- The quantity of a client's scrip found pledged at reconciliation (mdlReq_MarginData ProcessSaveReconcileQty).
CREATE TABLE dbo.ReconcileQty (
    ClientCode varchar(20) NOT NULL,
    ScripName varchar(50) NOT NULL,
    Qty bigint NOT NULL DEFAULT 0
)
GO
IF OBJECT_ID('dbo.vwClientFNO') IS NOT NULL DROP VIEW dbo.vwClientFNO
GO
-- Per client, its F&O futures and options position, M2M and premiums, its margins (SPANExposureMgn) and ledger.
CREATE VIEW dbo.vwClientFNO AS
SELECT C.ClientCode, ISNULL(C.ClientName, '') AS ClientName, ISNULL(C.BranchID, '') AS BranchID, ISNULL(C.FamilyCode, '') AS FamilyCode,
       ISNULL(C.DealerCode, '') AS DealerId, ISNULL(C.GroupCode, '') AS ClientGroup,
       ISNULL(L.FNOLedBal, 0) AS LedBalFNO, ISNULL(L.LedgerBal, 0) AS LedgerBal,
       ISNULL((SELECT SUM(P.NetValue) FROM dbo.vwClientPosition P WHERE P.ClientCode = C.ClientCode AND P.ExchType = 'D' AND P.OptionType = ''), 0) AS FNOPosn,
       ISNULL((SELECT SUM(P.MTM) FROM dbo.vwClientPosition P WHERE P.ClientCode = C.ClientCode AND P.ExchType = 'D' AND P.OptionType = ''), 0) AS FNOM2M,
       ISNULL((SELECT SUM(P.NetValue) FROM dbo.vwClientPosition P WHERE P.ClientCode = C.ClientCode AND P.ExchType = 'D' AND P.OptionType <> ''), 0) AS OptPosn,
       ISNULL((SELECT SUM(P.BuyValue) FROM dbo.vwClientPosition P WHERE P.ClientCode = C.ClientCode AND P.ExchType = 'D' AND P.OptionType <> ''), 0) AS OptBuyPrem,
       ISNULL((SELECT SUM(P.SellValue) FROM dbo.vwClientPosition P WHERE P.ClientCode = C.ClientCode AND P.ExchType = 'D' AND P.OptionType <> ''), 0) AS OptSellPrem,
       ISNULL((SELECT SUM(P.MTM) FROM dbo.vwClientPosition P WHERE P.ClientCode = C.ClientCode AND P.ExchType = 'D' AND P.OptionType <> ''), 0) AS OptMTM,
       ISNULL((SELECT SUM(M.SpanMgn) FROM dbo.SPANExposureMgn M WHERE M.ClientCode = C.ClientCode), 0) AS SPANMgn,
       ISNULL((SELECT SUM(M.ExposureMgn) FROM dbo.SPANExposureMgn M WHERE M.ClientCode = C.ClientCode), 0) AS ExposureMgn,
       ISNULL((SELECT SUM(M.initspanmgn) FROM dbo.SPANExposureMgn M WHERE M.ClientCode = C.ClientCode), 0) AS InitSPANMgn,
       ISNULL((SELECT SUM(M.initexpmgn) FROM dbo.SPANExposureMgn M WHERE M.ClientCode = C.ClientCode), 0) AS InitExpMgn,
       ISNULL((SELECT SUM(H.TotalValue) FROM dbo.vwHolding H WHERE H.ClientCode = C.ClientCode), 0) AS StockValue,
       ISNULL((SELECT SUM(H.COLL * H.Rate) FROM dbo.vwHolding H WHERE H.ClientCode = C.ClientCode), 0) AS Collateral,
       ISNULL((SELECT SUM(H.COLL * H.Rate * (100 - H.HairCut) / 100) FROM dbo.vwHolding H WHERE H.ClientCode = C.ClientCode), 0) AS CollateralAHC
FROM dbo.CUSTOMERMASTER C LEFT JOIN dbo.LedgerBalance L ON L.ClientCode = C.ClientCode
WHERE EXISTS (SELECT 1 FROM dbo.vwPositionLegs P WHERE P.ClientCode = C.ClientCode AND P.ExchType = 'D')
GO

IF OBJECT_ID('dbo.PROC_GetActualMarginCalc') IS NOT NULL DROP PROCEDURE dbo.PROC_GetActualMarginCalc
GO
-- clsBusLogic.OptionGreeksAndSpan GetActualMarginCalc (mdlReq_MarginData ProcessActualMarginCalc(New)), xSPAN mdlSPAN GetPositions (SN):
-- the open NSE F&O positions of a client ('' every client) as the what-if rows, expiry yyyyMM as ProcessActualMarginCalc writes it.
CREATE PROCEDURE dbo.PROC_GetActualMarginCalc
    @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, Symbol AS Contract, Symbol AS Contract1, OptionType AS opttype, LEFT(CONVERT(varchar(8), dbo.ntod(Expiry), 112), 6) AS expiry,
           StrikePrice AS strikeprice, NetQty AS qty, LastRate
    FROM dbo.vwClientPosition WHERE (@ClientCode = '' OR ClientCode = @ClientCode) AND Exch = 'N' AND ExchType = 'D' AND NetQty <> 0
    ORDER BY ClientCode, Symbol
END
GO
IF OBJECT_ID('dbo.PROC_GetActualMarginCalcMCXComm') IS NOT NULL DROP PROCEDURE dbo.PROC_GetActualMarginCalcMCXComm
GO
-- clsBusLogic.MarginCalcAndShortfall GetMarginCalcMCXComm (mdlReq_MarginData ProcessMarginCalcCommNew), xSPAN GetPositions (MC): the open MCX
-- commodity positions with the scrip's underlying (ScripMasterMCX), expiry yyyyMMdd.
CREATE PROCEDURE dbo.PROC_GetActualMarginCalcMCXComm
    @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.ClientCode, P.Symbol AS Contract, P.Symbol AS Contract1, P.OptionType AS opttype, CONVERT(varchar(8), dbo.ntod(P.Expiry), 112) AS expiry,
           P.StrikePrice AS strikeprice, P.NetQty AS qty, P.LastRate, ISNULL(M.Underlying, '') AS Underlying
    FROM dbo.vwClientPosition P
    LEFT JOIN dbo.ScripMasterMCX M ON M.Exch = P.Exch AND M.ExchType = P.ExchType AND CAST(M.ScripCode AS varchar(20)) = P.ScripCode
    WHERE (@ClientCode = '' OR P.ClientCode = @ClientCode) AND P.Exch = 'M' AND P.ExchType = 'M' AND P.NetQty <> 0
    ORDER BY P.ClientCode, P.Symbol
END
GO
IF OBJECT_ID('dbo.PROC_GetActualMarginCalcNCDEXComm') IS NOT NULL DROP PROCEDURE dbo.PROC_GetActualMarginCalcNCDEXComm
GO
-- clsBusLogic.MarginCalcAndShortfall GetMarginCalcNCDEXComm (mdlReq_MarginData ProcessMarginCalcNCDEXCommNew), xSPAN GetPositions (NX): the
-- open NCDEX positions with the underlying and last rate of ScripMasterNCDEX (else the last trade's), expiry yyyyMMdd.
CREATE PROCEDURE dbo.PROC_GetActualMarginCalcNCDEXComm
    @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.ClientCode, P.Symbol AS Contract, P.Symbol AS Contract1, P.OptionType AS opttype, CONVERT(varchar(8), dbo.ntod(P.Expiry), 112) AS expiry,
           P.StrikePrice AS strikeprice, P.NetQty AS qty, ISNULL(NULLIF(N.LastRate, 0), P.LastRate) AS LastRate, ISNULL(N.Underlying, '') AS Underlying
    FROM dbo.vwClientPosition P
    LEFT JOIN dbo.ScripMasterNCDEX N ON N.Exch = P.Exch AND N.ExchType = P.ExchType AND CAST(N.ScripCode AS varchar(20)) = P.ScripCode
    WHERE (@ClientCode = '' OR P.ClientCode = @ClientCode) AND P.ExchType = 'X' AND P.NetQty <> 0
    ORDER BY P.ClientCode, P.Symbol
END
GO
IF OBJECT_ID('dbo.MarginCalcPositions') IS NOT NULL DROP VIEW dbo.MarginCalcPositions
GO
-- The open positions of every client as the what-if rows of the margin procedures of the segments (expiry yyyyMMdd), with
-- the exchange and its type that pick a segment's rows.
CREATE VIEW dbo.MarginCalcPositions AS
SELECT ClientCode, Exch, ExchType, Symbol AS Contract, Symbol AS Contract1, OptionType AS opttype, CONVERT(varchar(8), dbo.ntod(Expiry), 112) AS expiry,
       StrikePrice AS strikeprice, NetQty AS qty, LastRate
FROM dbo.vwClientPosition WHERE NetQty <> 0
GO
IF OBJECT_ID('dbo.PROC_GetActualMarginCalcSeg') IS NOT NULL DROP PROCEDURE dbo.PROC_GetActualMarginCalcSeg
GO
-- The what-if rows of one segment (its exchange and exchange type) for the segments' margin procedures below.
CREATE PROCEDURE dbo.PROC_GetActualMarginCalcSeg
    @ClientCode varchar(20), @Exch varchar(5), @ExchType char(1)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, Contract, Contract1, opttype, expiry, strikeprice, qty, LastRate
    FROM dbo.MarginCalcPositions WHERE (@ClientCode = '' OR ClientCode = @ClientCode) AND Exch = @Exch AND ExchType = @ExchType
    ORDER BY ClientCode, Contract
END
GO
IF OBJECT_ID('dbo.PROC_GetActualMarginCalcNSECurr') IS NOT NULL DROP PROCEDURE dbo.PROC_GetActualMarginCalcNSECurr
GO
-- clsBusLogic.MarginCalcAndShortfall GetMarginCalcNSECurr (mdlReq_MarginData ProcessMarginCalcNSECurrNew, ...MCXCurrNew), xSPAN GetPositions
-- (SC): the open NSE currency positions, expiry yyyyMMdd.
CREATE PROCEDURE dbo.PROC_GetActualMarginCalcNSECurr
    @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.PROC_GetActualMarginCalcSeg @ClientCode, 'N', 'U'
END
GO
IF OBJECT_ID('dbo.PROC_GetActualMarginCalcMCXCurr') IS NOT NULL DROP PROCEDURE dbo.PROC_GetActualMarginCalcMCXCurr
GO
-- xSPAN mdlSPAN GetPositions (TX; File > Initial Margin): the open MCX-SX currency positions, expiry yyyyMMdd.
CREATE PROCEDURE dbo.PROC_GetActualMarginCalcMCXCurr
    @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.PROC_GetActualMarginCalcSeg @ClientCode, 'M', 'U'
END
GO
IF OBJECT_ID('dbo.PROC_GetActualMarginCalcBSEFO') IS NOT NULL DROP PROCEDURE dbo.PROC_GetActualMarginCalcBSEFO
GO
-- xSPAN mdlSPAN GetPositions (BF; File > Initial Margin): the open BSE F&O positions, expiry yyyyMMdd.
CREATE PROCEDURE dbo.PROC_GetActualMarginCalcBSEFO
    @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.PROC_GetActualMarginCalcSeg @ClientCode, 'B', 'D'
END
GO
IF OBJECT_ID('dbo.PROC_GetActualMarginCalcBSECurr') IS NOT NULL DROP PROCEDURE dbo.PROC_GetActualMarginCalcBSECurr
GO
-- xSPAN mdlSPAN GetPositions (BU; File > Initial Margin): the open BSE currency positions, expiry yyyyMMdd.
CREATE PROCEDURE dbo.PROC_GetActualMarginCalcBSECurr
    @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.PROC_GetActualMarginCalcSeg @ClientCode, 'B', 'U'
END
GO
IF OBJECT_ID('dbo.PROC_GetActualMarginCalcDGCX') IS NOT NULL DROP PROCEDURE dbo.PROC_GetActualMarginCalcDGCX
GO
-- xSPAN mdlSPAN GetPositions (DG; File > Initial Margin): the open DGCX positions, expiry yyyyMMdd.
CREATE PROCEDURE dbo.PROC_GetActualMarginCalcDGCX
    @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.PROC_GetActualMarginCalcSeg @ClientCode, 'DG', 'G'
END
GO
IF OBJECT_ID('dbo.PROC_GetActualMarginCalcNSEComm') IS NOT NULL DROP PROCEDURE dbo.PROC_GetActualMarginCalcNSEComm
GO
-- xSPAN mdlSPAN GetPositions (NG; File > Initial Margin): the open NSE commodity positions, expiry yyyyMMdd.
CREATE PROCEDURE dbo.PROC_GetActualMarginCalcNSEComm
    @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.PROC_GetActualMarginCalcSeg @ClientCode, 'N', 'G'
END
GO
IF OBJECT_ID('dbo.PROC_GetLastRate') IS NOT NULL DROP PROCEDURE dbo.PROC_GetLastRate
GO
-- clsBusLogic.OptionGreeksAndSpan GetLastRateCalc (mdlReq_MarginData ProcessActualMarginCalcNew): the last rate of a contract (underlying,
-- expiry as D2N; @Instrument FUT... or OPT...).
CREATE PROCEDURE dbo.PROC_GetLastRate
    @Expiry int, @Instrument varchar(20), @ScripName varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ISNULL(MAX(LastRate), 0) AS LastRate FROM dbo.ScripMaster WITH (NOLOCK)
    WHERE Name = @ScripName AND ExchType = 'D' AND (@Expiry = 0 OR Expiry = @Expiry)
      AND (CASE WHEN @Instrument LIKE 'OPT%' THEN 1 ELSE 0 END) = (CASE WHEN ISNULL(CPType, '') <> '' THEN 1 ELSE 0 END)
END
GO
IF OBJECT_ID('dbo.Proc_M2MFNOSummary') IS NOT NULL DROP PROCEDURE dbo.Proc_M2MFNOSummary
GO
-- clsBusLogic.FNOM2MSummaryAndScripMargin GetM2MFnoSummary (mdlReq_MarginData ProcessM2MFnoSummary): per client its F&O ledger, futures position
-- and M2M, options position, premiums and M2M, the change of its margin since the morning (IncDecMargin) and the
-- ledger short of the margin (PDReq) and of the exposure (PDExp).
CREATE PROCEDURE dbo.Proc_M2MFNOSummary
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, ClientName, LedBalFNO, FNOPosn, FNOM2M, OptPosn, OptBuyPrem, OptSellPrem, OptMTM,
           SPANMgn + ExposureMgn - InitSPANMgn - InitExpMgn AS IncDecMargin,
           CASE WHEN LedBalFNO + FNOM2M + OptMTM < ExposureMgn THEN ExposureMgn - LedBalFNO - FNOM2M - OptMTM ELSE 0 END AS PDExp,
           CASE WHEN LedBalFNO + FNOM2M + OptMTM < SPANMgn + ExposureMgn THEN SPANMgn + ExposureMgn - LedBalFNO - FNOM2M - OptMTM ELSE 0 END AS PDReq
    FROM dbo.vwClientFNO ORDER BY ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_M2MFNOSummaryDetail') IS NOT NULL DROP PROCEDURE dbo.Proc_M2MFNOSummaryDetail
GO
-- clsBusLogic.FNOM2MSummaryAndScripMargin GetM2MFnoSummaryDetail (mdlReq_MarginData ProcessM2MFnoSummaryDetail): a client's F&O contracts with
-- their position, M2M and premiums and the underlying's margins.
CREATE PROCEDURE dbo.Proc_M2MFNOSummaryDetail
    @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.ClientCode, P.SymbolSeries, P.LastRate, P.SPANMgn AS Span, P.ExposureMgn AS Exposure, P.NetQty AS Posn,
           CASE WHEN P.OptionType = '' THEN P.NetValue ELSE 0 END AS FNOPosn, CASE WHEN P.OptionType = '' THEN P.MTM ELSE 0 END AS FNOM2M,
           CASE WHEN P.OptionType <> '' THEN P.NetValue ELSE 0 END AS OptPosn, CASE WHEN P.OptionType <> '' THEN P.BuyValue ELSE 0 END AS OptBuyPrem,
           CASE WHEN P.OptionType <> '' THEN P.SellValue ELSE 0 END AS OptSellPrem, CASE WHEN P.OptionType <> '' THEN P.MTM ELSE 0 END AS OptMTM
    FROM dbo.vwPositionRows P WHERE P.ClientCode = @ClientCode AND P.ExchType = 'D' ORDER BY P.Symbol, P.Expiry, P.StrikePrice
END
GO
IF OBJECT_ID('dbo.Proc_M2MFNOSummaryANTDetail') IS NOT NULL DROP PROCEDURE dbo.Proc_M2MFNOSummaryANTDetail
GO
-- clsBusLogic.FNOM2MSummaryAndScripMargin GetM2MFnoSummaryAntDetail (mdlReq_MarginData ProcessM2MFnoSummaryAntDetail): as
-- Proc_M2MFNOSummaryDetail, with the morning margins and the lot.
CREATE PROCEDURE dbo.Proc_M2MFNOSummaryANTDetail
    @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.ClientCode, P.SymbolSeries, ISNULL(M.initspanmgn, 0) AS InitSPANMgn, ISNULL(M.initexpmgn, 0) AS InitExpMgn,
           CASE WHEN P.OptionType = '' THEN P.MTM ELSE 0 END AS FNOMTM, CASE WHEN P.OptionType <> '' THEN P.BuyValue ELSE 0 END AS OptBuyPrem,
           CASE WHEN P.OptionType <> '' THEN P.SellValue ELSE 0 END AS OptSellPrem, CASE WHEN P.OptionType <> '' THEN P.MTM ELSE 0 END AS OptMTM,
           P.SPANMgn, P.ExposureMgn, P.MktLot, P.LastRate
    FROM dbo.vwPositionRows P LEFT JOIN dbo.SPANExposureMgn M ON M.ClientCode = P.ClientCode AND M.ScripName = P.Symbol
    WHERE P.ClientCode = @ClientCode AND P.ExchType = 'D' ORDER BY P.Symbol, P.Expiry, P.StrikePrice
END
GO
IF OBJECT_ID('dbo.Proc_M2MFNOSummaryAnt') IS NOT NULL DROP PROCEDURE dbo.Proc_M2MFNOSummaryAnt
GO
-- clsBusLogic.FNOM2MSummaryAndScripMargin GetFNOM2MSummaryIII (mdlReq_MarginData ProcessFNOM2MSummaryIII, mdlReq_mYReports ProcessFNOM2MSummaryVnew):
-- per client of the login its F&O M2M summary with margins, collateral and obligations; @filter 1 only clients whose
-- ledger, M2M and collateral fall short of the margin.
CREATE PROCEDURE dbo.Proc_M2MFNOSummaryAnt
    @LoginID varchar(20), @filter int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, ClientName, ClientCode AS CustCode, LedBalFNO, InitSPANMgn, InitExpMgn, FNOM2M AS FNOMTM, OptBuyPrem, OptSellPrem,
           OptSellPrem - OptBuyPrem AS OptBSPrem, OptMTM AS OptM2M, SPANMgn, ExposureMgn, Collateral, OptPosn AS OptLiqValue, CollateralAHC,
           CASE WHEN LedBalFNO <> 0 THEN (FNOM2M + OptMTM) * 100 / LedBalFNO ELSE 0 END AS M2MPerc,
           CASE WHEN LedBalFNO + CollateralAHC <> 0 THEN (SPANMgn + ExposureMgn) * 100 / (LedBalFNO + CollateralAHC) ELSE 0 END AS MarginPerc,
           OptSellPrem - OptBuyPrem + FNOM2M AS DayObligation, LedBalFNO + OptSellPrem - OptBuyPrem + FNOM2M AS NetObligation,
           LedBalFNO + FNOM2M + OptMTM AS TDayBal, FNOM2M + OptMTM AS NETM2M, StockValue, 0 AS bansc, 0 AS nearexpiry,
           SPANMgn - InitSPANMgn AS IncDecSpanMgn, ExposureMgn - InitExpMgn AS IncDecExpMgn,
           SPANMgn + ExposureMgn - InitSPANMgn - InitExpMgn AS IncDecTotalMgn,
           CASE WHEN LedBalFNO + FNOM2M + OptMTM + CollateralAHC < SPANMgn + ExposureMgn
                THEN SPANMgn + ExposureMgn - LedBalFNO - FNOM2M - OptMTM - CollateralAHC ELSE 0 END AS shortmargin,
           FamilyCode, BranchID AS BranchCode, DealerId, DealerId AS RMName, 0 AS ChequeReceived
    FROM dbo.vwClientFNO
    WHERE dbo.LoginSeesClient(@LoginID, BranchID) = 1
      AND (@filter <> 1 OR LedBalFNO + FNOM2M + OptMTM + CollateralAHC < SPANMgn + ExposureMgn)
    ORDER BY ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_MTMSummaryReport') IS NOT NULL DROP PROCEDURE dbo.PROC_MTMSummaryReport
GO
-- clsBusLogic.ConcentrationAndGlobalSurveillance GetMTMReportSummary (mdlReq_MarginData ProcessMTMReportSummary): per client of the login its ledger,
-- holdings, the day's bought, sold and net values, booked (squared-off) and open MTM and how far the ledger and
-- collateral cover the net exposure; @filter a client code, or '' / 0 for all.
CREATE PROCEDURE dbo.PROC_MTMSummaryReport
    @LoginID varchar(20), @filter varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.BranchID AS BranchId, P.BranchID AS BranchName, P.ClientCode, MAX(P.ClientName) AS ClientName, MAX(P.Category) AS ClientGroup,
           ISNULL(MAX(L.LedgerBal), 0) AS LedgerBal, ISNULL(MAX(L.LedgerBal), 0) + SUM(P.SellValue - P.BuyValue) AS NetLedger,
           ISNULL((SELECT SUM(H.TotalValue) FROM dbo.vwHolding H WHERE H.ClientCode = P.ClientCode), 0) AS Holding,
           SUM(P.BuyValue - P.SellValue) AS DayNetValue, SUM(P.NetValue) AS NetOnlineValue, SUM(P.BuyValue) AS DayBuyValue,
           SUM(P.SellValue) AS DaySellValue, SUM(CASE WHEN P.BOD = 0 THEN P.MTM ELSE 0 END) AS DayMTM, SUM(P.MTM) AS TotalMTM,
           SUM(P.NetValue) AS NetValue, SUM(ABS(P.NetValue)) AS NetExposure,
           SUM(CASE WHEN P.NetQty = 0 AND P.BOD = 0 THEN P.MTM ELSE 0 END) AS DayBookedMTM,
           SUM(CASE WHEN P.NetQty <> 0 AND P.BOD = 0 THEN P.MTM ELSE 0 END) AS DayUnBookedMTM,
           SUM(CASE WHEN P.NetQty = 0 THEN P.MTM ELSE 0 END) AS BookedMTM, SUM(CASE WHEN P.NetQty <> 0 THEN P.MTM ELSE 0 END) AS UnBookedMTM,
           ISNULL(MAX(L.LedgerBal), 0) + SUM(P.MTM) AS Difference,
           CASE WHEN SUM(ABS(P.NetValue)) <> 0 THEN (ISNULL(MAX(L.LedgerBal), 0) + SUM(P.MTM)) * 100 / SUM(ABS(P.NetValue)) ELSE 0 END AS CoverPerc,
           ISNULL(MAX(L.LedgerBal), 0) + SUM(P.MTM) + ISNULL((SELECT SUM(H.TotalValueAHC) FROM dbo.vwHolding H WHERE H.ClientCode = P.ClientCode), 0) AS ActualCover,
           ISNULL((SELECT SUM(H.COLL * H.Rate) FROM dbo.vwHolding H WHERE H.ClientCode = P.ClientCode), 0) AS Collateral
    FROM dbo.vwPositionRows P LEFT JOIN dbo.LedgerBalance L ON L.ClientCode = P.ClientCode
    WHERE dbo.LoginSeesClient(@LoginID, P.BranchID) = 1 AND (@filter IN ('', '0') OR P.ClientCode = @filter)
    GROUP BY P.BranchID, P.ClientCode ORDER BY P.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_MarginShortFallReply') IS NOT NULL DROP PROCEDURE dbo.PROC_MarginShortFallReply
GO
-- clsBusLogic.MarginCalcAndShortfall GetMarginShortfallReplyData (mdlReq_MarginData ProcessMarginShortfallReplyRequest): per client of the
-- login the day's margins of NSE F&O, NSE/MCX currency and BSE F&O with option premiums, its ledgers per segment,
-- holdings and collateral, and what is left after the margins (TOTALBALANCE).
CREATE PROCEDURE dbo.PROC_MarginShortFallReply
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT CONVERT(varchar(10), GETDATE(), 103) AS TRADE_DATE, C.ClientCode AS PARTY_CODE, ISNULL(C.ClientName, '') AS LONG_NAME,
           ISNULL((SELECT SUM(M.SpanMgn + M.ExposureMgn) FROM dbo.SPANExposureMgn M WHERE M.ClientCode = C.ClientCode), 0) AS NFO_INTIAL_MARGIN,
           ISNULL((SELECT SUM(P.BuyValue - P.SellValue) FROM dbo.vwClientPosition P WHERE P.ClientCode = C.ClientCode AND P.Exch = 'N' AND P.ExchType = 'D' AND P.OptionType <> ''), 0) AS NFO_PREMIUM,
           ISNULL((SELECT SUM(M.SpanMgn) FROM dbo.SPANExposureMgnRest M WHERE M.ClientCode = C.ClientCode), 0) AS NCUR_INTIAL_MARGIN, 0 AS NCUR_PREMIUM,
           ISNULL((SELECT SUM(M.SpanMgn) FROM dbo.SPANExposureMgnMCXCurr M WHERE M.ClientCode = C.ClientCode), 0) AS MCUR_INTIAL_MARGIN, 0 AS MCUR_PREMIUM,
           ISNULL((SELECT SUM(M.SpanMgn + M.ExposureMgn) FROM dbo.SPANExposureMgn M WHERE M.ClientCode = C.ClientCode), 0)
             + ISNULL((SELECT SUM(M.SpanMgn + M.ExposureMgn) FROM dbo.SPANExposureMgnRest M WHERE M.ClientCode = C.ClientCode), 0)
             + ISNULL((SELECT SUM(M.SpanMgn + M.ExposureMgn) FROM dbo.SPANExposureMgnMCXCurr M WHERE M.ClientCode = C.ClientCode), 0)
             + ISNULL((SELECT SUM(M.SpanMgn + M.ExposureMgn) FROM dbo.SPANExposureMgnBSE M WHERE M.ClientCode = C.ClientCode), 0) AS TOTAL_MARGIN,
           ISNULL(C.FamilyCode, '') AS FAMILYCODE, ISNULL(L.CashLedBal, 0) AS LED_NCM, 0 AS LED_BCM, ISNULL(L.FNOLedBal, 0) AS LED_NFO,
           ISNULL(L.CurrLedBal, 0) AS LED_NSX, ISNULL(L.MCXCurrLedBal, 0) AS LED_MSX,
           ISNULL((SELECT SUM(H.BEN * H.Rate) FROM dbo.vwHolding H WHERE H.ClientCode = C.ClientCode), 0) AS BENHOLDIN,
           ISNULL((SELECT SUM(H.DP * H.Rate) FROM dbo.vwHolding H WHERE H.ClientCode = C.ClientCode), 0) AS POAHOLDING,
           ISNULL((SELECT SUM(H.COLL * H.Rate) FROM dbo.vwHolding H WHERE H.ClientCode = C.ClientCode), 0) AS COLLATERAL,
           ISNULL((SELECT SUM(M.SpanMgn + M.ExposureMgn) FROM dbo.SPANExposureMgnBSE M WHERE M.ClientCode = C.ClientCode), 0) AS BFO_INTIAL_MARGIN,
           0 AS BFO_PREMIUM, 0 AS LED_BFO,
           ISNULL((SELECT SUM(M.ExposureMgn) FROM dbo.SPANExposureMgnRest M WHERE M.ClientCode = C.ClientCode), 0) AS NCUR_EXPOSURE_MARGIN,
           ISNULL((SELECT SUM(M.ExposureMgn) FROM dbo.SPANExposureMgnMCXCurr M WHERE M.ClientCode = C.ClientCode), 0) AS MCUR_EXPOSURE_MARGIN,
           ISNULL(L.LedgerBal, 0) + ISNULL((SELECT SUM(H.COLL * H.Rate) FROM dbo.vwHolding H WHERE H.ClientCode = C.ClientCode), 0)
             - ISNULL((SELECT SUM(M.SpanMgn + M.ExposureMgn) FROM dbo.SPANExposureMgn M WHERE M.ClientCode = C.ClientCode), 0) AS TOTALBALANCE
    FROM dbo.CUSTOMERMASTER C LEFT JOIN dbo.LedgerBalance L ON L.ClientCode = C.ClientCode
    WHERE dbo.LoginSeesClient(@LoginID, C.BranchID) = 1
      AND EXISTS (SELECT 1 FROM dbo.SPANExposureMgn M WHERE M.ClientCode = C.ClientCode)
    ORDER BY C.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_OptionGreeks') IS NOT NULL DROP PROCEDURE dbo.PROC_OptionGreeks
GO
-- clsBusLogic.FNOM2MSummaryAndScripMargin GetOptionGreeksData, clsBusLogic.OptionGreeksAndSpan GetOptionGreekData, GetRiskManagerData, GetRiskViewerData
-- (mdlReq_MarginData): the open option and futures contracts of an underlying per client of the login (the greek columns
-- stay 0: nothing in the server computes them), with the client as the risk manager's user and the underlying as its portfolio; @ShowAll 0 leaves
-- out squared-off contracts; @SpotPrice 0 takes the cash last rate; @Volatity (the risk viewer's TradedToday) 1 only the
-- contracts traded today. @Maturity and @Return (its FilterType, Mode) stay unread: the caller's values have no meaning the code states.
CREATE PROCEDURE dbo.PROC_OptionGreeks
    @LoginId varchar(20) = '', @SymbolSeries varchar(50) = '', @ClientCode varchar(20) = '', @Group varchar(20) = '',
    @UserName varchar(20) = '', @ShowAll int = 0, @Maturity int = 0, @Volatity int = 0, @Return int = 0, @SpotPrice float = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.ClientCode, P.ClientCode AS UserName, P.Symbol, P.Symbol AS Portfolio, P.StrikePrice, P.OptionType AS CallPut,
           CASE WHEN @SpotPrice <> 0 THEN @SpotPrice ELSE ISNULL((SELECT MAX(S.LastRate) FROM dbo.ScripMaster S WHERE S.Exch = 'N' AND S.ExchType = 'C' AND S.Name = P.Symbol), 0) END AS SpotPrice,
           P.NetQty AS Qty, CASE WHEN P.BuyQty + P.BOD <> 0 THEN (P.BuyValue + P.BODValue) / (P.BuyQty + P.BOD) ELSE P.SellAvgRate END AS TradePrice,
           P.LastRate AS LTP, P.LastRate AS Rate, P.NetValue AS Balance, P.MTM AS Equity, P.MktLot AS LotSize, P.SPANMgn AS ExpSpanMargin,
           P.SPANMgn + P.ExposureMgn AS TotalMargin, 0 AS DeltaNeutral, 0 AS DN, 0 AS TDelta, 0 AS TTheta, 0 AS TVega, 0 AS TGamma,
           0 AS DeltaVal, 0 AS ThetaVal, 0 AS VegaVal, 0 AS GammaVal
    FROM dbo.vwPositionRows P
    WHERE P.ExchType = 'D' AND (@SymbolSeries = '' OR P.Symbol = @SymbolSeries) AND (@ClientCode = '' OR P.ClientCode = @ClientCode)
      AND (@Group = '' OR P.Category = @Group) AND (@UserName = '' OR P.ClientCode = @UserName) AND (@ShowAll <> 0 OR P.NetQty <> 0)
      AND dbo.LoginSeesClient(@LoginId, P.BranchID) = 1 AND (@Volatity = 0 OR P.BuyQty + P.SellQty <> 0)
    ORDER BY P.ClientCode, P.Symbol, P.StrikePrice
END
GO
IF OBJECT_ID('dbo.PROC_OptionGreeksDetails') IS NOT NULL DROP PROCEDURE dbo.PROC_OptionGreeksDetails
GO
-- clsBusLogic.WelvinorAndDorlalixReports GetOptionGreeksDetailsData, GetOptionGreeksPortfolioData: the F&O underlyings and their lots.
CREATE PROCEDURE dbo.PROC_OptionGreeksDetails
AS
BEGIN
    SET NOCOUNT ON
    SELECT Name, MAX(MktLot) AS mktLot FROM dbo.ScripMaster WITH (NOLOCK) WHERE ExchType = 'D' GROUP BY Name ORDER BY Name
END
GO
IF OBJECT_ID('dbo.PROC_OptionGreeksUser') IS NOT NULL DROP PROCEDURE dbo.PROC_OptionGreeksUser
GO
-- clsBusLogic.OptionGreeksAndSpan GetGreekUserData (mdlReq_MarginData ProcessOptionGreeksUserRequest): the client groups (Tag G) and the
-- clients (Tag C) the greeks can be shown for.
CREATE PROCEDURE dbo.PROC_OptionGreeksUser
AS
BEGIN
    SET NOCOUNT ON
    SELECT DISTINCT GroupCode AS GrpName, 'G' AS Tag FROM dbo.CUSTOMERMASTER WITH (NOLOCK) WHERE ISNULL(GroupCode, '') <> ''
    UNION
    SELECT ClientCode, 'C' FROM dbo.CUSTOMERMASTER WITH (NOLOCK)
    ORDER BY 2, 1
END
GO
IF OBJECT_ID('dbo.PROC_AddGreekPosn') IS NOT NULL DROP PROCEDURE dbo.PROC_AddGreekPosn
GO
-- clsBusLogic.OptionGreeksAndSpan AddposnData (mdlReq_MarginData ProcessAddGreekPosnRequest): an option contract of the scrip master to
-- add to a greeks portfolio, with the spot (cash last rate) and the contract's last rate.
-- @LoginId stays unread: the contract comes from the scrip master, which is the same for every login.
CREATE PROCEDURE dbo.PROC_AddGreekPosn
    @LoginId varchar(20), @SymbolSeries varchar(50), @Strikerate int, @Cptype varchar(2)
AS
BEGIN
    SET NOCOUNT ON
    SELECT S.Name AS Symbol, S.StrikeRate, S.CPType AS CallPut,
           ISNULL((SELECT MAX(C.LastRate) FROM dbo.ScripMaster C WHERE C.Exch = 'N' AND C.ExchType = 'C' AND C.Name = S.Name), 0) AS SpotPrice,
           S.LastRate AS TradePrice, S.LastRate AS LTP
    FROM dbo.ScripMaster S WITH (NOLOCK)
    WHERE S.ExchType = 'D' AND S.Name = @SymbolSeries AND (@Strikerate = 0 OR S.StrikeRate = @Strikerate) AND (@Cptype = '' OR S.CPType = @Cptype)
    ORDER BY S.Expiry
END
GO
IF OBJECT_ID('dbo.PROC_GreekStockFutureData') IS NOT NULL DROP PROCEDURE dbo.PROC_GreekStockFutureData
GO
-- clsBusLogic.OptionGreeksAndSpan GetGreekStockFutureData (mdlReq_MarginData ProcessStockFutureRequest): for one stock, its cash, futures,
-- call and put positions: carried in (Prevbalance), the day's net (Todays), the net and the day's turnover (Trade).
-- @SymbolSeries stays unread: beside @NSESymbol the caller's value has no meaning the code states (the other greeks
-- requests carry the underlying in their SymbolSeries).
CREATE PROCEDURE dbo.PROC_GreekStockFutureData
    @NSESymbol varchar(50), @SymbolSeries varchar(50) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT CASE WHEN ExchType = 'C' THEN 'Cash' WHEN OptionType = '' THEN 'Future' WHEN OptionType LIKE 'C%' THEN 'Call' ELSE 'Put' END AS ROWName,
           SUM(BOD) AS Prevbalance, SUM(DayNetQty) AS Todays, SUM(NetQty) AS Net, SUM(BuyValue + SellValue) AS Trade
    FROM dbo.vwClientPosition WHERE Symbol = @NSESymbol AND Exch = 'N'
    GROUP BY CASE WHEN ExchType = 'C' THEN 'Cash' WHEN OptionType = '' THEN 'Future' WHEN OptionType LIKE 'C%' THEN 'Call' ELSE 'Put' END
    ORDER BY 1
END
GO
IF OBJECT_ID('dbo.PROC_OpenInterestAnalysis') IS NOT NULL DROP PROCEDURE dbo.PROC_OpenInterestAnalysis
GO
-- clsBusLogic.OpenInterestAndCircuits GetOpenInterestAnalysisData (mdlReq_MarginData ProcessOpenInterestAnalysisRequest): per strike of an
-- underlying, the open interest of the login's clients in calls and puts (NetOI), its change today (ChangeInOI), the
-- volume, the last rates and the number of clients holding it; the interpretation reads a rising OI with a rising
-- price as long build-up.
CREATE PROCEDURE dbo.PROC_OpenInterestAnalysis
    @LoginId varchar(20), @SymbolSeries varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT StrikePrice AS StrikeRate,
           SUM(CASE WHEN OptionType LIKE 'C%' THEN NetQty ELSE 0 END) AS NetOI, SUM(CASE WHEN OptionType LIKE 'P%' THEN NetQty ELSE 0 END) AS NetOI_put,
           SUM(CASE WHEN OptionType LIKE 'C%' THEN DayNetQty ELSE 0 END) AS ChangeInOI, SUM(CASE WHEN OptionType LIKE 'P%' THEN DayNetQty ELSE 0 END) AS ChangeInOIPut,
           SUM(CASE WHEN OptionType LIKE 'C%' THEN DayNetQty ELSE 0 END) AS OIChange, SUM(CASE WHEN OptionType LIKE 'P%' THEN DayNetQty ELSE 0 END) AS OIChange_put,
           SUM(CASE WHEN OptionType LIKE 'C%' THEN BuyQty + SellQty ELSE 0 END) AS Volume, SUM(CASE WHEN OptionType LIKE 'P%' THEN BuyQty + SellQty ELSE 0 END) AS VolumePut,
           MAX(CASE WHEN OptionType LIKE 'C%' THEN LastRate ELSE 0 END) AS LTP, MAX(CASE WHEN OptionType LIKE 'P%' THEN LastRate ELSE 0 END) AS LTP_put,
           MAX(CASE WHEN OptionType LIKE 'C%' THEN LastRate - Rate ELSE 0 END) AS Pricechange, MAX(CASE WHEN OptionType LIKE 'P%' THEN LastRate - Rate ELSE 0 END) AS PriceChange_put,
           SUM(CASE WHEN OptionType LIKE 'C%' THEN NetValue ELSE 0 END) AS NetChange, SUM(CASE WHEN OptionType LIKE 'P%' THEN NetValue ELSE 0 END) AS NetChange_Put,
           CASE WHEN SUM(CASE WHEN OptionType LIKE 'C%' THEN DayNetQty ELSE 0 END) > 0 THEN 'Long Build Up'
                WHEN SUM(CASE WHEN OptionType LIKE 'C%' THEN DayNetQty ELSE 0 END) < 0 THEN 'Long Unwinding' ELSE '' END AS InterPretation,
           CASE WHEN SUM(CASE WHEN OptionType LIKE 'P%' THEN DayNetQty ELSE 0 END) > 0 THEN 'Long Build Up'
                WHEN SUM(CASE WHEN OptionType LIKE 'P%' THEN DayNetQty ELSE 0 END) < 0 THEN 'Long Unwinding' ELSE '' END AS InterPretation_put,
           SUM(CASE WHEN OptionType LIKE 'C%' AND NetQty <> 0 THEN 1 ELSE 0 END) AS cNoOfPos, SUM(CASE WHEN OptionType LIKE 'P%' AND NetQty <> 0 THEN 1 ELSE 0 END) AS pNoOfPos
    FROM dbo.vwPositionRows
    WHERE ExchType = 'D' AND OptionType <> '' AND Symbol = @SymbolSeries AND dbo.LoginSeesClient(@LoginId, BranchID) = 1
    GROUP BY StrikePrice ORDER BY StrikePrice
END
GO
IF OBJECT_ID('dbo.Proc_SavePledgeQty') IS NOT NULL DROP PROCEDURE dbo.Proc_SavePledgeQty
GO
-- clsBusLogic.PledgeAndOnlineMonitor, .MastersAlertsAndApprovals GetPledgeQty (mdlReq_MarginData ProcessSavePledgeQty): the quantities of a scrip pledged with each
-- lender; the lenders a caller does not send keep their quantity.
CREATE PROCEDURE dbo.Proc_SavePledgeQty
    @ScripName varchar(50), @Bajaj bigint = NULL, @Axis bigint = NULL, @ICICI bigint = NULL, @Aditya bigint = NULL,
    @HDFC bigint = NULL, @ILFS bigint = NULL, @LoginId varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    IF NOT EXISTS (SELECT 1 FROM dbo.PledgeQty WHERE ScripName = @ScripName)
        INSERT INTO dbo.PledgeQty (ScripName, LoginId) VALUES (@ScripName, @LoginId)
    UPDATE dbo.PledgeQty SET Bajaj = ISNULL(@Bajaj, Bajaj), Axis = ISNULL(@Axis, Axis), ICICI = ISNULL(@ICICI, ICICI),
           Aditya = ISNULL(@Aditya, Aditya), HDFC = ISNULL(@HDFC, HDFC), ILFS = ISNULL(@ILFS, ILFS), LoginId = @LoginId
    WHERE ScripName = @ScripName
END
GO
IF OBJECT_ID('dbo.Proc_SaveReconcileQty') IS NOT NULL DROP PROCEDURE dbo.Proc_SaveReconcileQty
GO
-- clsBusLogic.PledgeAndOnlineMonitor GetReconcileQty (mdlReq_MarginData ProcessSaveReconcileQty): the pledged quantity of a client's scrip.
CREATE PROCEDURE dbo.Proc_SaveReconcileQty
    @ClientCode varchar(20), @ScripName varchar(50), @Qty varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.ReconcileQty WHERE ClientCode = @ClientCode AND ScripName = @ScripName
    INSERT INTO dbo.ReconcileQty (ClientCode, ScripName, Qty) VALUES (@ClientCode, @ScripName, CAST(@Qty AS bigint))
END
GO
IF OBJECT_ID('dbo.Proc_PledgeLowerGrid') IS NOT NULL DROP PROCEDURE dbo.Proc_PledgeLowerGrid
GO
-- clsBusLogic.PledgeAndOnlineMonitor GetPledgeReportNew (mdlReq_MarginData ProcessPledgeNewReport): per scrip the collateral shares of the
-- login's clients, their value and the quantities pledged with each lender and still free.
CREATE PROCEDURE dbo.Proc_PledgeLowerGrid
    @LoginId varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT H.Symbol AS ScripCodeNse, SUM(H.COLL) AS CollQty, SUM(H.COLL * H.Rate) AS CollValue, MAX(H.Rate) AS Rate,
           ISNULL(MAX(Q.Bajaj), 0) AS Bajaj, ISNULL(MAX(Q.Axis), 0) AS Axis, ISNULL(MAX(Q.ICICI), 0) AS ICICI, ISNULL(MAX(Q.Aditya), 0) AS Aditya,
           ISNULL(MAX(Q.HDFC), 0) AS HDFC, ISNULL(MAX(Q.ILFS), 0) AS ILFS,
           SUM(H.COLL) - ISNULL(MAX(Q.Bajaj + Q.Axis + Q.ICICI + Q.Aditya + Q.HDFC + Q.ILFS), 0) AS FreeQty
    FROM dbo.vwHolding H INNER JOIN dbo.CUSTOMERMASTER C ON C.ClientCode = H.ClientCode
    LEFT JOIN dbo.PledgeQty Q ON Q.ScripName = H.Symbol
    WHERE H.COLL <> 0 AND dbo.LoginSeesClient(@LoginId, C.BranchID) = 1
    GROUP BY H.Symbol ORDER BY H.Symbol
END
GO
IF OBJECT_ID('dbo.Proc_GetPledgeScrip') IS NOT NULL DROP PROCEDURE dbo.Proc_GetPledgeScrip
GO
-- clsBusLogic.PledgeAndOnlineMonitor GetPledgeReportNewDetails (mdlReq_MarginData ProcessPledgeNewDetailsReport): the login's clients holding a
-- scrip as collateral, with the quantity found pledged at reconciliation.
CREATE PROCEDURE dbo.Proc_GetPledgeScrip
    @LoginId varchar(20), @ScripName varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT H.ClientCode, ISNULL(C.ClientName, '') AS ClientName, H.Symbol AS ScripCodeNse, H.COLL AS CollQty, H.COLL * H.Rate AS CollValue,
           ISNULL(R.Qty, 0) AS PledgedQty
    FROM dbo.vwHolding H INNER JOIN dbo.CUSTOMERMASTER C ON C.ClientCode = H.ClientCode
    LEFT JOIN dbo.ReconcileQty R ON R.ClientCode = H.ClientCode AND R.ScripName = H.Symbol
    WHERE H.Symbol = @ScripName AND H.COLL <> 0 AND dbo.LoginSeesClient(@LoginId, C.BranchID) = 1
    ORDER BY H.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_PledgeAllocation') IS NOT NULL DROP PROCEDURE dbo.Proc_PledgeAllocation
GO
-- clsBusLogic.MastersAlertsAndApprovals GetPledgeAllocation (mdlReq_MarginData ProcessPledgeAllocation): the debits of the login's clients that
-- the server's pledge process covered from each pledge company (PledgeAllocation), with the client's ledger.
CREATE PROCEDURE dbo.Proc_PledgeAllocation
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT A.ClientCode, ISNULL(C.ClientName, '') AS ClientName, ISNULL(A.CompanyName, '') AS CompanyName, A.Source, A.Amount,
           ISNULL(L.LedgerBal, 0) AS LedgerBal, A.AllocatedOn
    FROM dbo.PledgeAllocation A INNER JOIN dbo.CUSTOMERMASTER C ON C.ClientCode = A.ClientCode
    LEFT JOIN dbo.LedgerBalance L ON L.ClientCode = A.ClientCode
    WHERE dbo.LoginSeesClient(@LoginID, C.BranchID) = 1
    ORDER BY A.ClientCode, A.CompanyName
END
GO

-- ===== The margin history and the MTM F&O summary (clsBusLogic.FNOM2MSummaryAndScripMargin, .OptionGreeksAndSpan, .ArbitrageAndUtilityRequests) =====
IF OBJECT_ID('dbo.SpanExposureMgnHistory') IS NOT NULL DROP TABLE dbo.SpanExposureMgnHistory
GO
-- Each client's highest SPAN and exposure margin per underlying and day (clsBusLogic.OptionGreeksAndSpan GetClMgnHistoryDetails,
-- MgnHistoryDetails, sums them per day).
CREATE TABLE dbo.SpanExposureMgnHistory (
    ClientCode varchar(20) NOT NULL,
    ScripName varchar(50) NULL,
    SPANHigh float NOT NULL DEFAULT 0,
    ExposureHigh float NOT NULL DEFAULT 0,
    DataDt datetime NOT NULL
)
GO
IF OBJECT_ID('dbo.Margin') IS NOT NULL DROP TABLE dbo.Margin
GO
-- The day-end margin of each client (the text of clsBusLogic.ArbitrageAndUtilityRequests GetDEMReport joins it to the client master).
CREATE TABLE dbo.Margin (
    ClientCode varchar(20) NOT NULL,
    SpanMargin float NULL DEFAULT 0,
    ExposureMargin float NULL DEFAULT 0,
    Margin float NULL DEFAULT 0
)
GO
IF OBJECT_ID('dbo.Proc_MTMFNOSummary') IS NOT NULL DROP PROCEDURE dbo.Proc_MTMFNOSummary
GO
-- clsBusLogic.FNOM2MSummaryAndScripMargin GetMTMFNOSummary (mdlReq_MarginData ProcessMTMFNOSUMMARY, MTMFNOSUMMARY 684): per client of the login its
-- F&O M2M and premiums against its ledger, the margin at the start of the day (BOD) and now (CURRENT), the SPAN margin
-- that ledger and M2M leave uncovered (SpanSf) and the whole margin that ledger, M2M and collateral leave uncovered.
CREATE PROCEDURE dbo.Proc_MTMFNOSummary
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, ClientName, ClientCode AS CustCode, LedBalFNO, InitSPANMgn, InitExpMgn, FNOM2M AS FNOMTM, OptBuyPrem, OptSellPrem,
           OptMTM, SPANMgn, ExposureMgn, InitSPANMgn + InitExpMgn AS BOD, SPANMgn + ExposureMgn AS [CURRENT],
           CASE WHEN LedBalFNO + FNOM2M + OptMTM < SPANMgn THEN SPANMgn - LedBalFNO - FNOM2M - OptMTM ELSE 0 END AS SpanSf,
           CASE WHEN LedBalFNO + FNOM2M + OptMTM + CollateralAHC < SPANMgn + ExposureMgn
                THEN SPANMgn + ExposureMgn - LedBalFNO - FNOM2M - OptMTM - CollateralAHC ELSE 0 END AS OverAllShortFall,
           Collateral, OptPosn AS OptLiqValue, CollateralAHC
    FROM dbo.vwClientFNO
    WHERE dbo.LoginSeesClient(@LoginID, BranchID) = 1
    ORDER BY ClientCode
END
GO
