-- The client service screen (xHawkEyeServer mdlReq_CSS, mdlReq_Dorlalix, mdlReq_DashBoard(New); xHawkEyeDataLayer clsDashBoard, clsBusLogic.WelvinorAndDorlalixReports):
-- a client's details, positions, trades, holdings, margins, limits and ledger, and the naked short sales, read from the
-- client master, the positions and trades of db/213 and db/214, the ledger balances of db/212 and the holdings of the
-- depository holding file (HoldingData).
-- Loaded by the SQL Server stand-in (stubs/SqlServer) at start, in file-name order, batch by batch (GO).

IF OBJECT_ID('dbo.ClientHolding') IS NOT NULL DROP VIEW dbo.ClientHolding
GO
-- A client's shares per scrip from the depository holding file (HoldingData, the server's holding import): DP in the
-- client's demat account, BEN in the broker's beneficiary account, COLL given as collateral (COLL and the pool, DPF),
-- SR sold and not yet delivered, VB bought and not yet received, Funded bought on funding (NBFC); Symbol the scrip's
-- name in the cash master (HoldingData.ScripCode is the BSE code or the NSE symbol), HairCut its haircut (%).
CREATE VIEW dbo.ClientHolding AS
SELECT H.ClientCode, H.ScripCode,
       ISNULL((SELECT MAX(M.Name) FROM dbo.ScripMaster M WHERE M.ExchType = 'C' AND (CAST(M.ScripCode AS varchar(20)) = H.ScripCode OR M.Name = H.ScripCode)), H.ScripCode) AS Symbol,
       MAX(H.ISIN) AS ISIN, SUM(CASE WHEN H.HoldingType = 'DP' THEN H.Qty ELSE 0 END) AS DP, SUM(CASE WHEN H.HoldingType = 'BEN' THEN H.Qty ELSE 0 END) AS BEN,
       SUM(CASE WHEN H.HoldingType IN ('COLL', 'DPF') THEN H.Qty ELSE 0 END) AS COLL, SUM(CASE WHEN H.HoldingType = 'SR' THEN H.Qty ELSE 0 END) AS SR,
       SUM(CASE WHEN H.HoldingType = 'VB' THEN H.Qty ELSE 0 END) AS VB, SUM(CASE WHEN H.HoldingType = 'NBFC' THEN H.Qty ELSE 0 END) AS Funded,
       ISNULL((SELECT MAX(D.HairCut) FROM dbo.ScripMasterDetails D WHERE D.ExchType = 'C' AND CAST(D.ScripCode AS varchar(20)) = H.ScripCode), 0) AS HairCut
FROM dbo.HoldingData H
GROUP BY H.ClientCode, H.ScripCode
GO
IF OBJECT_ID('dbo.vwHolding') IS NOT NULL DROP VIEW dbo.vwHolding
GO
-- Holdings valued at the scrip's last rate (BSE cash master by code, else NSE cash by symbol), before and after haircut.
CREATE VIEW dbo.vwHolding AS
SELECT H.ClientCode, H.ScripCode, ISNULL(H.Symbol, '') AS Symbol, ISNULL(H.ISIN, '') AS ISIN, H.DP, H.BEN, H.COLL, H.SR, H.VB, H.Funded,
       H.HairCut, ISNULL(ISNULL(B.LastRate, N.LastRate), 0) AS Rate,
       (H.DP + H.BEN + H.COLL) * ISNULL(ISNULL(B.LastRate, N.LastRate), 0) AS TotalValue,
       (H.DP + H.BEN + H.COLL) * ISNULL(ISNULL(B.LastRate, N.LastRate), 0) * (100 - H.HairCut) / 100 AS TotalValueAHC
FROM dbo.ClientHolding H
LEFT JOIN dbo.ScripMaster B ON B.Exch = 'B' AND B.ExchType = 'C' AND CAST(B.ScripCode AS varchar(20)) = H.ScripCode
LEFT JOIN dbo.ScripMaster N ON N.Exch = 'N' AND N.ExchType = 'C' AND N.Name = H.Symbol AND B.ScripCode IS NULL
GO

IF OBJECT_ID('dbo.Proc_CSS_CheckEntity') IS NOT NULL DROP PROCEDURE dbo.Proc_CSS_CheckEntity
GO
-- clsDashBoard.GetClientRequest (mdlReq_CSS GET_CSS_ReqClientData): a row when the login sees the client.
CREATE PROCEDURE dbo.Proc_CSS_CheckEntity
    @ClientCode varchar(20), @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode FROM dbo.CUSTOMERMASTER WITH (NOLOCK) WHERE ClientCode = @ClientCode AND dbo.LoginSeesClient(@LoginID, BranchID) = 1
END
GO
IF OBJECT_ID('dbo.Proc_CSS_ClientDetails') IS NOT NULL DROP PROCEDURE dbo.Proc_CSS_ClientDetails
GO
-- clsDashBoard.GetClientPersonalDetails (mdlReq_CSS ProcessClientDetailsRequest, ProcessClientPersonalDetailsRequest):
-- the client master's row with its branch's name (EntityMaster); what the master does not hold (DP, bank, introducer)
-- is blank.
CREATE PROCEDURE dbo.Proc_CSS_ClientDetails
    @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, ISNULL(ClientName, '') AS ClientName, ISNULL(BranchID, '') AS BranchId,
           ISNULL((SELECT MAX(E.EntityName) FROM dbo.EntityMaster E WHERE E.EntityId = BranchID), ISNULL(BranchID, '')) AS BranchName,
           ISNULL(FamilyCode, '') AS FamilyCode, ISNULL(Email, '') AS EmailId, ISNULL(PAN, '') AS PanNo, ISNULL(Mobile, '') AS MobileNumber,
           ISNULL(GroupCode, '') AS Category, '' AS DPId, '' AS DPCode, '' AS Introducer, '' AS BankAccNo, '' AS BankAccType,
           '' AS IsDP, '' AS POA, '' AS LAS, '\' + ISNULL(BranchID, '') + '\' + ClientCode + '\' AS Lineage, ClientCode AS BackOfficeCode
    FROM dbo.CUSTOMERMASTER WITH (NOLOCK) WHERE ClientCode = @ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_CSS_ClientPositionData') IS NOT NULL DROP PROCEDURE dbo.Proc_CSS_ClientPositionData
GO
-- clsDashBoard.getClientAllData (mdlReq_CSS ProcessClientAllDataReq): the client's positions, as Proc_ClientPositionData.
CREATE PROCEDURE dbo.Proc_CSS_ClientPositionData
    @ClientCode varchar(20), @IsBOD smallint, @Segment varchar(10), @LoginID varchar(20)
AS
EXEC dbo.Proc_ClientPositionData @ClientCode, @IsBOD, @Segment, @LoginID
GO
IF OBJECT_ID('dbo.Proc_CSSRM_TradeDet') IS NOT NULL DROP PROCEDURE dbo.Proc_CSSRM_TradeDet
GO
-- clsDashBoard.GetClientTrades (mdlReq_CSS, mdlReq_DashBoard(New) ProcessClientTradesReq): the client's trades today.
CREATE PROCEDURE dbo.Proc_CSSRM_TradeDet
    @ClientCode varchar(20), @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwTradeRows WHERE ClientCode = @ClientCode AND dbo.LoginSeesClient(@LoginID, BranchId) = 1 ORDER BY Ordertime
END
GO
IF OBJECT_ID('dbo.Proc_CSS_GetTradeCount') IS NOT NULL DROP PROCEDURE dbo.Proc_CSS_GetTradeCount
GO
-- clsDashBoard.GetTradeCount (mdlReq_CSS ProcessCSS_TradesReq): the client's number of trades today per segment (N-C
-- NSE cash, N-D NSE F&O, ...).
CREATE PROCEDURE dbo.Proc_CSS_GetTradeCount
    @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT Exch + '-' + ExchType AS Seg, COUNT(*) AS Trades FROM dbo.Trades WITH (NOLOCK) WHERE ClientCode = @ClientCode
    GROUP BY Exch, ExchType ORDER BY 1
END
GO
IF OBJECT_ID('dbo.Proc_CSS_GetClientMgn') IS NOT NULL DROP PROCEDURE dbo.Proc_CSS_GetClientMgn
GO
-- clsDashBoard.GetClientMgn (mdlReq_CSS ProcessCSS_ClientMgnReq): the client's initial and current SPAN and exposure margin.
CREATE PROCEDURE dbo.Proc_CSS_GetClientMgn
    @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ISNULL(SUM(initspanmgn), 0) AS InitSPANMgn, ISNULL(SUM(initexpmgn), 0) AS InitExpMgn, ISNULL(SUM(SpanMgn), 0) AS SpanMgn,
           ISNULL(SUM(ExposureMgn), 0) AS ExposureMgn
    FROM dbo.SPANExposureMgn WITH (NOLOCK) WHERE ClientCode = @ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_CSS_GetClientLimitData') IS NOT NULL DROP PROCEDURE dbo.PROC_CSS_GetClientLimitData
GO
-- clsDashBoard.GetLimitDetails (mdlReq_CSS ProcessCSS_LimitDetailsReq): the client's equity (exposure) and commodity
-- (margin) limits, its equity and commodity deposits (ledger balances), its dealer and whether it is active.
CREATE PROCEDURE dbo.PROC_CSS_GetClientLimitData
    @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ISNULL(C.ExposureLimit, 0) AS Equity, ISNULL(C.MarginLimit, 0) AS Commodity,
           ISNULL(L.CashLedBal + L.FNOLedBal + L.CurrLedBal, 0) AS Deposit, ISNULL(L.MCXLedBal + L.NCDEXLedBal + L.MCXCurrLedBal, 0) AS DepositComm,
           ISNULL(C.DealerCode, '') AS ManagerCode, ISNULL(C.Active, 'N') AS LimitStatus
    FROM dbo.CUSTOMERMASTER C WITH (NOLOCK) LEFT JOIN dbo.LedgerBalance L WITH (NOLOCK) ON L.ClientCode = C.ClientCode
    WHERE C.ClientCode = @ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_CSS_LedBal') IS NOT NULL DROP PROCEDURE dbo.Proc_CSS_LedBal
GO
-- clsDashBoard.GetCSSLedgerBalanceData (mdlReq_CSS ProcessLedgerBalancesRequest): the client's balance, its ageing and
-- cheques; AdjCurrBal the balance less the uncleared cheques.
CREATE PROCEDURE dbo.Proc_CSS_LedBal
    @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT CurrBal, T_4, T_7, T_15, T_30, Cheques, Unclr_Cheques, Bncd_Chq_30_days, CurrBal - Unclr_Cheques AS AdjCurrBal
    FROM dbo.LedgerBalance WITH (NOLOCK) WHERE ClientCode = @ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_CSS_HoldingPositionData') IS NOT NULL DROP PROCEDURE dbo.Proc_CSS_HoldingPositionData
GO
-- clsDashBoard.GetCSSClientHoldingData (mdlReq_CSS ProcessCSSClientHoldingDataRequest): the client's holdings and values.
CREATE PROCEDURE dbo.Proc_CSS_HoldingPositionData
    @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT '' AS AZCat, ScripCode, Symbol AS SymbolSeries, DP, BEN, COLL, Rate, TotalValue, HairCut, TotalValueAHC
    FROM dbo.vwHolding WHERE ClientCode = @ClientCode ORDER BY Symbol
END
GO
IF OBJECT_ID('dbo.Proc_CSS_NakedSell') IS NOT NULL DROP PROCEDURE dbo.Proc_CSS_NakedSell
GO
-- clsDashBoard.GetNakedSellData, GetClientRemarksDet (mdlReq_CSS, mdlReq_Dorlalix): the client's cash positions sold
-- beyond what it held, with the segment and the value (Amount) of the shortfall.
CREATE PROCEDURE dbo.Proc_CSS_NakedSell
    @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.*, P.Exchange + ' Cash' AS Segment, -P.NetValue AS Amount FROM dbo.vwPositionRows P
    WHERE P.ClientCode = @ClientCode AND P.ExchType = 'C'
      AND P.NetQty + ISNULL((SELECT SUM(H.DP + H.BEN + H.COLL) FROM dbo.ClientHolding H WHERE H.ClientCode = P.ClientCode AND H.Symbol = P.Symbol), 0) < 0
    ORDER BY P.Symbol
END
GO
IF OBJECT_ID('dbo.PROC_DISPLAYNAKEDSELL') IS NOT NULL DROP PROCEDURE dbo.PROC_DISPLAYNAKEDSELL
GO
-- clsBusLogic.WelvinorAndDorlalixReports GetNakedSellData (mdlReq_CSS, mdlReq_Dorlalix ProcessNakedSellRequest): per client and scrip of the
-- login, the BOD and the day's NSE and BSE cash trades, where the net quantity with the holdings is short; LiqdValue
-- the short quantity at the last rate.
CREATE PROCEDURE dbo.PROC_DISPLAYNAKEDSELL
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.BranchID, P.ClientCode, MAX(P.ScripCode) AS ScripCode, P.Symbol AS ScripCodeNSE, SUM(P.BOD) AS BOD,
           SUM(CASE WHEN P.Exch = 'N' THEN P.BuyQty ELSE 0 END) AS NSE_BUYQTY, SUM(CASE WHEN P.Exch = 'N' THEN P.SellQty ELSE 0 END) AS NSE_SELLQTY,
           SUM(CASE WHEN P.Exch = 'B' THEN P.BuyQty ELSE 0 END) AS BSE_BUYQTY, SUM(CASE WHEN P.Exch = 'B' THEN P.SellQty ELSE 0 END) AS BSE_SELLQTY,
           MAX(P.LastRate) AS LastRate, SUM(CASE WHEN P.Exch = 'N' THEN P.DayNetQty ELSE 0 END) AS NSE_INT_NETQTY,
           SUM(CASE WHEN P.Exch = 'B' THEN P.DayNetQty ELSE 0 END) AS BSE_INT_NETQTY, SUM(P.NetQty) AS NSE_BSE_NETQTY,
           -SUM(P.NetValue) AS LiqdValue
    FROM dbo.vwPositionRows P
    WHERE P.ExchType = 'C' AND dbo.LoginSeesClient(@LoginID, P.BranchID) = 1
    GROUP BY P.BranchID, P.ClientCode, P.Symbol
    HAVING SUM(P.NetQty) + ISNULL((SELECT SUM(H.DP + H.BEN + H.COLL) FROM dbo.ClientHolding H WHERE H.ClientCode = P.ClientCode AND H.Symbol = P.Symbol), 0) < 0
    ORDER BY P.ClientCode, P.Symbol
END
GO
