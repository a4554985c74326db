-- Client positions: BOD positions (ClientPositionDaily) and the day's trades (Trades) netted per client and contract, and
-- the position, turnover and arbitrage requests read from them (xHawkEyeServer mdlReq_ClientPosition*, mdlReq_xHawkEyeServer,
-- mdlReq_TradeData, mdlReq_CSS; xHawkEyeDataLayer clsBusLogic.ClientPositionsAndRemarks, .AllClientPositions, .ScripWiseQtyAndBranchMargin, .TradesAndTurnover, .RiskyClientsAndPosnLimits, .CurrencyPositionsAndCollateral, .BranchSummariesAndArbitrage, .ArbitrageAndUtilityRequests, clsDashBoard).
-- Segments as the requests name them (dbo.SegMatches); money as rupees, quantities in units.
-- Loaded by the SQL Server stand-in (stubs/SqlServer) at start, in file-name order, batch by batch (GO).

IF OBJECT_ID('dbo.SegMatches') IS NOT NULL DROP FUNCTION dbo.SegMatches
GO
-- 1 when a row of exchange @Exch and type @ExchType (C cash, D derivatives, U currency, M MCX commodity, X NCDEX) belongs
-- to the segment a request names: '' / ALL every segment, CF and EQ equity cash and F&O, C/CT/ST/NB cash of both
-- exchanges, N and B one exchange's cash, F/FQ F&O, CU currency, MCX and NCDEX commodities (MCX-SX, Exch M with
-- ExchType C or D, has its own procedures).
CREATE FUNCTION dbo.SegMatches (@Segment varchar(10), @Exch varchar(2), @ExchType varchar(2))
RETURNS int
AS
BEGIN
    IF @Segment IN ('', 'ALL') RETURN 1
    IF @Segment IN ('CF', 'EQ') AND @ExchType IN ('C', 'D') AND @Exch IN ('N', 'B') RETURN 1
    IF @Segment IN ('C', 'CT', 'ST', 'NB', 'CQ') AND @ExchType = 'C' AND @Exch IN ('N', 'B') RETURN 1
    IF @Segment = @Exch AND @ExchType = 'C' RETURN 1
    IF @Segment IN ('F', 'FQ', 'FO') AND @ExchType = 'D' AND @Exch IN ('N', 'B') RETURN 1
    IF @Segment IN ('CU', 'U') AND @ExchType = 'U' AND @Exch IN ('N', 'B') RETURN 1
    IF @Segment IN ('MCX', 'M') AND @Exch = 'M' AND @ExchType = 'M' RETURN 1
    IF @Segment IN ('NCDEX', 'X') AND @ExchType = 'X' RETURN 1
    RETURN 0
END
GO
IF OBJECT_ID('dbo.vwPositionLegs') IS NOT NULL DROP VIEW dbo.vwPositionLegs
GO
-- One row per client and contract: the BOD quantity and value carried in, the day's bought and sold quantities and
-- values, and the contract's last traded rate (its latest trade of the day, else the BOD rate).
CREATE VIEW dbo.vwPositionLegs AS
SELECT ClientCode, Exch, ExchType, ScripCode, MAX(Symbol) AS Symbol, MAX(Series) AS Series, Expiry, StrikePrice, OptionType,
       SUM(BOD) AS BOD, SUM(BODValue) AS BODValue, SUM(BuyQty) AS BuyQty, SUM(BuyValue) AS BuyValue,
       SUM(SellQty) AS SellQty, SUM(SellValue) AS SellValue,
       ISNULL((SELECT TOP 1 T.Rate FROM dbo.Trades T WHERE T.Exch = L.Exch AND T.ExchType = L.ExchType AND T.ScripCode = L.ScripCode
               AND T.Expiry = L.Expiry AND T.StrikePrice = L.StrikePrice AND T.OptionType = L.OptionType ORDER BY T.TradeID DESC), MAX(BODRate)) AS LastTradeRate
FROM dbo.PositionLegs L
GROUP BY ClientCode, Exch, ExchType, ScripCode, Expiry, StrikePrice, OptionType
GO
IF OBJECT_ID('dbo.vwClientPosition') IS NOT NULL DROP VIEW dbo.vwClientPosition
GO
-- The position of a client in a contract with its client's branch, family and group (CUSTOMERMASTER), the scrip's last
-- rate (scrip master, else the contract's last trade or BOD rate) and lot, the net quantity and value and the MTM
-- (sold - bought - BOD value + net quantity at the last rate); Booked the profit of the day's quantity bought and sold
-- back (the smaller of the two at the difference of the average rates).
CREATE VIEW dbo.vwClientPosition AS
SELECT P.ClientCode, ISNULL(C.ClientName, '') AS ClientName, ISNULL(C.BranchID, '') AS BranchID, ISNULL(C.FamilyCode, '') AS FamilyCode,
       ISNULL(C.GroupCode, '') AS Category, ISNULL(C.DealerCode, '') AS DealerCode, P.Exch, P.ExchType, P.ScripCode, P.Symbol, P.Series,
       RTRIM(P.Symbol + ' ' + P.Series + ' ' + P.OptionType) AS SymbolSeries, P.Expiry, P.StrikePrice, P.OptionType,
       P.BOD, P.BODValue, CASE WHEN P.BOD <> 0 THEN P.BODValue / P.BOD ELSE 0 END AS Rate,
       P.BuyQty, P.BuyValue, CASE WHEN P.BuyQty <> 0 THEN P.BuyValue / P.BuyQty ELSE 0 END AS BuyAvgRate,
       P.SellQty, P.SellValue, CASE WHEN P.SellQty <> 0 THEN P.SellValue / P.SellQty ELSE 0 END AS SellAvgRate,
       P.BuyQty - P.SellQty AS DayNetQty, P.BOD + P.BuyQty - P.SellQty AS NetQty,
       ISNULL(NULLIF(ISNULL(S.LastRate, M.LastRate), 0), P.LastTradeRate) AS LastRate,
       ISNULL(ISNULL(S.MktLot, M.MktLot), 1) AS MktLot,
       (P.BOD + P.BuyQty - P.SellQty) * ISNULL(NULLIF(ISNULL(S.LastRate, M.LastRate), 0), P.LastTradeRate) AS NetValue,
       P.SellValue - P.BuyValue - P.BODValue + (P.BOD + P.BuyQty - P.SellQty) * ISNULL(NULLIF(ISNULL(S.LastRate, M.LastRate), 0), P.LastTradeRate) AS MTM,
       CASE WHEN P.BuyQty = 0 OR P.SellQty = 0 THEN 0 WHEN P.BuyQty < P.SellQty THEN P.BuyQty ELSE P.SellQty END
         * (CASE WHEN P.SellQty <> 0 THEN P.SellValue / P.SellQty ELSE 0 END - CASE WHEN P.BuyQty <> 0 THEN P.BuyValue / P.BuyQty ELSE 0 END) AS Booked
FROM dbo.vwPositionLegs P
LEFT JOIN dbo.CUSTOMERMASTER C ON C.ClientCode = P.ClientCode
LEFT JOIN dbo.ScripMaster S ON S.Exch = P.Exch AND S.ExchType = P.ExchType AND CAST(S.ScripCode AS varchar(20)) = P.ScripCode
LEFT JOIN dbo.ScripMasterMCX M ON M.Exch = P.Exch AND M.ExchType = P.ExchType AND CAST(M.ScripCode AS varchar(20)) = P.ScripCode
GO
IF OBJECT_ID('dbo.vwPositionRows') IS NOT NULL DROP VIEW dbo.vwPositionRows
GO
-- vwClientPosition under the column names the position replies read (mdlReq_xHawkEye.SocketsAndPositionStruct ConvertDtSttoStru and its
-- kin): ScripCodeNSE the NSE symbol, AZCat the series, Exchange the exchange's name, Inst the option type, and the
-- client's SPAN and exposure margin on the underlying (SPANExposureMgn) for derivatives.
CREATE VIEW dbo.vwPositionRows AS
SELECT P.ClientCode, P.ClientName, P.BranchID, P.BranchID AS BranchCode, P.Category, P.Series AS AZCat, P.FamilyCode, P.DealerCode,
       P.Exch, P.ExchType, CASE WHEN P.ExchType = 'X' THEN 'NCDEX' WHEN P.Exch = 'N' THEN 'NSE' WHEN P.Exch = 'B' THEN 'BSE'
       WHEN P.Exch = 'M' AND P.ExchType IN ('C', 'D') THEN 'MCXSX' WHEN P.Exch = 'M' THEN 'MCX' ELSE P.Exch END AS Exchange, P.ScripCode, P.Symbol AS ScripCodeNSE, P.Symbol, P.SymbolSeries,
       P.Series, P.Expiry, P.StrikePrice, P.OptionType, P.OptionType AS Inst, P.BOD, P.Rate, P.BODValue, P.BuyQty, P.BuyAvgRate,
       P.BuyValue, P.SellQty, P.SellAvgRate, P.SellValue, P.DayNetQty, P.DayNetQty AS IntraDayQty, P.NetQty, P.LastRate, P.MktLot,
       P.NetValue, P.MTM, P.Booked, P.BuyValue + P.SellValue AS Turnover, ISNULL(M.SpanMgn, 0) AS SPANMgn, ISNULL(M.ExposureMgn, 0) AS ExposureMgn
FROM dbo.vwClientPosition P
LEFT JOIN dbo.SPANExposureMgn M ON M.ClientCode = P.ClientCode AND M.ScripName = P.Symbol AND P.ExchType = 'D'
GO
IF OBJECT_ID('dbo.Proc_ClientPositionData') IS NOT NULL DROP PROCEDURE dbo.Proc_ClientPositionData
GO
-- clsBusLogic.ClientPositionsAndRemarks GetClientPositionData, clsBusLogic.BranchSummariesAndArbitrage getClientFNOQTYPosition (mdlReq_ClientPosition.ClientPositionAndCRT/.ScripWiseQty,
-- mdlReq_xHawkEye.MarginMonitor/.DayEndMarginAndPositions): a client's positions in a segment; @IsBOD 1 every open or traded contract, 0 the contracts
-- traded today; @Scripname one underlying.
CREATE PROCEDURE dbo.Proc_ClientPositionData
    @ClientCode varchar(20) = '', @IsBOD smallint = 1, @Segment varchar(10) = '', @LoginID varchar(20) = '', @Scripname varchar(50) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwPositionRows
    WHERE (@ClientCode = '' OR ClientCode = @ClientCode) AND dbo.SegMatches(@Segment, Exch, ExchType) = 1
      AND (@Scripname = '' OR Symbol = @Scripname) AND dbo.LoginSeesClient(@LoginID, BranchID) = 1
      AND ((@IsBOD = 1 AND (BOD <> 0 OR BuyQty <> 0 OR SellQty <> 0)) OR BuyQty <> 0 OR SellQty <> 0)
    ORDER BY ClientCode, Exch, Symbol, Expiry, StrikePrice
END
GO
IF OBJECT_ID('dbo.Proc_ClientPositionDataMCXSX') IS NOT NULL DROP PROCEDURE dbo.Proc_ClientPositionDataMCXSX
GO
-- clsBusLogic.ClientPositionsAndRemarks GetClientPositionMCXSXFNOData, clsBusLogic.BranchSummariesAndArbitrage getClientMCXSXFNOQTYPosition (mdlReq_MCXSX,
-- mdlReq_ClientPosition.ScripWiseQty): as Proc_ClientPositionData, for MCX-SX (Exch M, ExchType C cash, D F&O): @Segment C cash,
-- F/FQ F&O, CF and '' both.
CREATE PROCEDURE dbo.Proc_ClientPositionDataMCXSX
    @ClientCode varchar(20) = '', @IsBOD smallint = 1, @Segment varchar(10) = '', @LoginID varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwPositionRows
    WHERE Exch = 'M' AND ((ExchType = 'C' AND @Segment IN ('', 'CF', 'C', 'CQ')) OR (ExchType = 'D' AND @Segment IN ('', 'CF', 'F', 'FQ')))
      AND (@ClientCode = '' OR ClientCode = @ClientCode) AND dbo.LoginSeesClient(@LoginID, BranchID) = 1
      AND ((@IsBOD = 1 AND (BOD <> 0 OR BuyQty <> 0 OR SellQty <> 0)) OR BuyQty <> 0 OR SellQty <> 0)
    ORDER BY ClientCode, Symbol, Expiry, StrikePrice
END
GO
IF OBJECT_ID('dbo.Proc_AllClientPositionBodCFNew') IS NOT NULL DROP PROCEDURE dbo.Proc_AllClientPositionBodCFNew
GO
-- clsBusLogic.AllClientPositions getAllClientPositionCF(...Uni, MCXSXUni) (mdlReq_ClientPosition.ClientPositionAndCRT/.ScripWiseQty, mdlReq_MCXSX, mdlReq_xHawkEye.CommPositionsAndCRTNew):
-- every client's BOD positions of a segment (@IsBOD 0, getAllClientPositionCF's intraday call: the positions traded
-- today), filtered by client, underlying, option type, strike and expiry where given.
CREATE PROCEDURE dbo.Proc_AllClientPositionBodCFNew
    @Segment varchar(10) = '', @ClientCode varchar(20) = '', @ScripName varchar(50) = '', @OptionType varchar(2) = '',
    @StrikePrice bigint = 0, @Expiry bigint = 0, @IsBOD smallint = 1, @LoginID varchar(20) = '', @USERCODE varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwPositionRows
    WHERE ((@IsBOD <> 0 AND BOD <> 0) OR (@IsBOD = 0 AND (BuyQty <> 0 OR SellQty <> 0))) AND dbo.SegMatches(@Segment, Exch, ExchType) = 1 AND (@ClientCode = '' OR ClientCode = @ClientCode)
      AND (@ScripName = '' OR Symbol = @ScripName) AND (@OptionType = '' OR OptionType = @OptionType)
      AND (@StrikePrice = 0 OR StrikePrice = @StrikePrice) AND (@Expiry = 0 OR Expiry = @Expiry)
      AND dbo.LoginSeesClient(@LoginID + @USERCODE, BranchID) = 1
    ORDER BY ClientCode, Exch, Symbol, Expiry, StrikePrice
END
GO
IF OBJECT_ID('dbo.Proc_AllClientPositionBodCFRM') IS NOT NULL DROP PROCEDURE dbo.Proc_AllClientPositionBodCFRM
GO
-- clsBusLogic.AllClientPositions getAllClientPositionCFUni, ...MCXSXUni with a login (@USERCODE): the BOD positions of its clients.
CREATE PROCEDURE dbo.Proc_AllClientPositionBodCFRM
    @USERCODE varchar(20) = '', @Segment varchar(10) = '', @ClientCode varchar(20) = '', @ScripName varchar(50) = '',
    @OptionType varchar(2) = '', @StrikePrice bigint = 0, @Expiry bigint = 0
AS
EXEC dbo.Proc_AllClientPositionBodCFNew @Segment, @ClientCode, @ScripName, @OptionType, @StrikePrice, @Expiry, 1, '', @USERCODE
GO
IF OBJECT_ID('dbo.Proc_AllClientPositionIntCF') IS NOT NULL DROP PROCEDURE dbo.Proc_AllClientPositionIntCF
GO
-- clsBusLogic.AllClientPositions getAllClientPositionCF(...Uni, MCXSXUni): every client's positions traded today in a segment, filtered
-- as Proc_AllClientPositionBodCFNew; @IsBOD 1 adds the positions carried in.
CREATE PROCEDURE dbo.Proc_AllClientPositionIntCF
    @Segment varchar(10) = '', @ClientCode varchar(20) = '', @ScripName varchar(50) = '', @OptionType varchar(2) = '',
    @StrikePrice bigint = 0, @Expiry bigint = 0, @IsBOD smallint = 0, @LoginID varchar(20) = '', @USERCODE varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwPositionRows
    WHERE (BuyQty <> 0 OR SellQty <> 0 OR (@IsBOD <> 0 AND BOD <> 0)) AND dbo.SegMatches(@Segment, Exch, ExchType) = 1 AND (@ClientCode = '' OR ClientCode = @ClientCode)
      AND (@ScripName = '' OR Symbol = @ScripName) AND (@OptionType = '' OR OptionType = @OptionType)
      AND (@StrikePrice = 0 OR StrikePrice = @StrikePrice) AND (@Expiry = 0 OR Expiry = @Expiry)
      AND dbo.LoginSeesClient(@LoginID + @USERCODE, BranchID) = 1
    ORDER BY ClientCode, Exch, Symbol, Expiry, StrikePrice
END
GO
IF OBJECT_ID('dbo.Proc_AllClientPositionIntCFQTY') IS NOT NULL DROP PROCEDURE dbo.Proc_AllClientPositionIntCFQTY
GO
-- clsBusLogic.ScripWiseQtyAndBranchMargin GetAllClScripWiseQtyData (mdlReq_ClientPosition.ScripWiseQty ProcessAllClScripWiseQtyRequest): every client's
-- position in one underlying (@ScripName) of a segment.
CREATE PROCEDURE dbo.Proc_AllClientPositionIntCFQTY
    @Segment varchar(10), @ScripName varchar(50), @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.vwPositionRows
    WHERE dbo.SegMatches(@Segment, Exch, ExchType) = 1 AND (@ScripName = '' OR Symbol = @ScripName)
      AND dbo.LoginSeesClient(@LoginID, BranchID) = 1 AND (BOD <> 0 OR BuyQty <> 0 OR SellQty <> 0)
    ORDER BY ClientCode, Expiry, StrikePrice
END
GO
