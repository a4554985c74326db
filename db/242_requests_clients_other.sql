-- The client-specific report families' procedures that are not one row per client (241): per branch, terminal,
-- dealer, scrip or position, the bills, the cheques, SMS and job switches, and the maal-phodo client list.
-- Loaded by the SQL Server stand-in (stubs/SqlServer) at start, in file-name order, batch by batch (GO); after 241.

IF OBJECT_ID('dbo.ChequeDetails') IS NOT NULL DROP TABLE dbo.ChequeDetails
GO
-- The cheques the clients' branches enter from the client program (Alvomex GETCHEQUEREQUEST / save).
CREATE TABLE dbo.ChequeDetails (
    ClientCode varchar(20) NOT NULL,
    chqamount int NOT NULL,
    chqno int NOT NULL,
    chqdate varchar(20) NULL,
    Nameofbank varchar(100) NULL,
    REMARK varchar(200) NULL,
    EnteredOn datetime NOT NULL DEFAULT GETDATE()
)
GO
IF OBJECT_ID('dbo.SMSJobStatus') IS NOT NULL DROP TABLE dbo.SMSJobStatus
GO
-- Whether the SMS / e-mail job of an exchange runs (EvdeRia START/STOP SMS, GET_JOBSTATUS): Enabled 1 or 0.
CREATE TABLE dbo.SMSJobStatus (
    Exchange varchar(20) NOT NULL PRIMARY KEY,
    Enabled int NOT NULL DEFAULT 1
)
GO
IF OBJECT_ID('dbo.SMSOutbox') IS NOT NULL DROP TABLE dbo.SMSOutbox
GO
-- The messages the client program hands over for sending (EvdeRia SEND_SMS through SaveThruXML): the rows as the XML
-- that DataTable.WriteXml writes, one batch per row.
CREATE TABLE dbo.SMSOutbox (
    SendSMS nvarchar(max) NOT NULL,
    QueuedOn datetime NOT NULL DEFAULT GETDATE()
)
GO
IF OBJECT_ID('dbo.MaalPhodoClients') IS NOT NULL DROP TABLE dbo.MaalPhodoClients
GO
-- The maal-phodo client list the client program sends (EvlaLia ProcessClCdDetails bulk copies it, columns by position).
CREATE TABLE dbo.MaalPhodoClients (
    Type smallint NULL,
    ClientCode varchar(20) NULL,
    TypeOfRequest int NULL
)
GO
IF OBJECT_ID('dbo.DorlalixDualSMS') IS NOT NULL DROP TABLE dbo.DorlalixDualSMS
GO
-- The clients the Dorlalix dual report marked for an SMS (PROC_DorlalixDualReportSMS): Type the dealer's choice, Filter
-- the report's filter.
CREATE TABLE dbo.DorlalixDualSMS (
    LoginID varchar(20) NULL,
    ClientCode varchar(20) NOT NULL,
    Type varchar(20) NULL,
    Filter varchar(20) NULL,
    MarkedOn datetime NOT NULL DEFAULT GETDATE()
)
GO

IF OBJECT_ID('dbo.DisplayDataSMS') IS NOT NULL DROP TABLE dbo.DisplayDataSMS
GO
-- The reports the SMS / e-mail screen offers (EvdeRia DISPLAY_DATA_Sms lists the active ones; GET_Sms_Email_Data runs the
-- DisplayProcName of the chosen SrNo, clsBusLogic.TerminalAndReportTables GetDt). Set by the broker; no job writes it.
CREATE TABLE dbo.DisplayDataSMS (
    SrNo int NOT NULL PRIMARY KEY,
    Displayname varchar(100) NOT NULL,
    DisplayProcName varchar(100) NOT NULL,
    IsActive int NOT NULL DEFAULT 1
)
GO
INSERT INTO dbo.DisplayDataSMS (SrNo, Displayname, DisplayProcName, IsActive) VALUES (1, 'Clients'' turnover against ledger and holdings', 'Proc_dspPMLA', 1)
GO

-- ===== Per branch, terminal and dealer =====

IF OBJECT_ID('dbo.Proc_AllSegBranchWiseTO') IS NOT NULL DROP PROCEDURE dbo.Proc_AllSegBranchWiseTO
GO
-- clsBusLogic.SurveillanceAndObligations.GetAllSegBranchWiseTO (mdlReq_Dorlalix): per branch of the login its trading clients and the day's
-- turnover by segment group; @Filter 1 lists only branches that traded.
CREATE PROCEDURE dbo.Proc_AllSegBranchWiseTO
    @LoginId varchar(20),
    @Filter int
AS
BEGIN
    SET NOCOUNT ON
    SELECT C.BranchID, ISNULL(B.BranchName, C.BranchID) AS BranchName, COUNT(DISTINCT T.ClientCode) AS NoOfClients,
           ISNULL(SUM(CASE WHEN T.Segment IN ('NC', 'BC') THEN T.TradeValue ELSE 0 END), 0) AS CashNSEBSE,
           ISNULL(SUM(CASE WHEN T.Segment IN ('NF', 'BF') THEN T.TradeValue ELSE 0 END), 0) AS NSEFO,
           ISNULL(SUM(CASE WHEN T.Segment = 'NCU' THEN T.TradeValue ELSE 0 END), 0) AS CurrNSEMCX,
           ISNULL(SUM(CASE WHEN T.Segment IN ('MCX', 'NCDEX') THEN T.TradeValue ELSE 0 END), 0) AS CommMCXNCDEX,
           ISNULL(SUM(CASE WHEN T.Segment NOT IN ('NC', 'BC', 'NF', 'BF', 'NCU', 'MCX', 'NCDEX') THEN T.TradeValue ELSE 0 END), 0) AS Spot,
           ISNULL(SUM(T.TradeValue), 0) AS Total
    FROM dbo.DashClients C
    LEFT JOIN dbo.BranchMaster B ON B.BranchID = C.BranchID
    LEFT JOIN dbo.DashTrades T ON T.ClientCode = C.ClientCode
    WHERE @LoginId = '' OR C.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginId)
    GROUP BY C.BranchID, B.BranchName
    HAVING @Filter <> 1 OR SUM(T.TradeValue) > 0
    ORDER BY C.BranchID
END
GO
IF OBJECT_ID('dbo.Proc_DashTerminalTO') IS NOT NULL DROP PROCEDURE dbo.Proc_DashTerminalTO
GO
-- Shared by the PROC_TMTOver family: per exchange terminal (TMCode) of the segments in @Segments (a list such as
-- ',NC,BC,') the trades, turnover and share (%) of the turnover of the login's clients; @StrikePriceOpt 1 counts an option
-- at its strike plus premium (as Proc_CommTurnOver).
CREATE PROCEDURE dbo.Proc_DashTerminalTO
    @LoginID varchar(20),
    @Segments varchar(50),
    @StrikePriceOpt int = 0
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Total float
    SELECT T.TerminalID, T.DealerID,
           CASE WHEN @StrikePriceOpt = 1 AND T.OptionType <> '' THEN (T.Rate + T.StrikePrice) * T.Qty ELSE T.TradeValue END AS TradeValue
    INTO #TO FROM dbo.DashTrades T
    WHERE CHARINDEX(',' + T.Segment + ',', @Segments) > 0
      AND (@LoginID = '' OR T.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID))
    SELECT @Total = SUM(TradeValue) FROM #TO
    SELECT TerminalID AS TMCode, MAX(DealerID) AS TMName, COUNT(*) AS TotalTrades, SUM(TradeValue) AS TOver,
           SUM(TradeValue) * 100 / @Total AS PerCen
    FROM #TO GROUP BY TerminalID ORDER BY SUM(TradeValue) DESC
    DROP TABLE #TO
END
GO
IF OBJECT_ID('dbo.PROC_TMTOver') IS NOT NULL DROP PROCEDURE dbo.PROC_TMTOver
GO
-- clsBusLogic.TurnoverAndTerminalSummaries.GetTMTOver (mdlReq_Globe Req_TMTurnOver_*, REQ_TMTURNOVER_COMM*): the terminals' turnover of the login's
-- clients (@BranchCode narrows to a branch when given) in the segment the request names: @Segment N NSE cash, B BSE
-- cash, F NSE F&O, C / CF commodity; another value takes the equity segments.
CREATE PROCEDURE dbo.PROC_TMTOver
    @LoginID varchar(20),
    @Segment varchar(10),
    @StrikePriceOpt smallint,
    @BranchCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Login varchar(20), @Segments varchar(50)
    SET @Login = CASE WHEN @BranchCode = '' THEN @LoginID ELSE @BranchCode END
    SET @Segments = CASE @Segment WHEN 'N' THEN ',NC,' WHEN 'B' THEN ',BC,' WHEN 'F' THEN ',NF,' WHEN 'C' THEN ',MCX,NCDEX,'
                    WHEN 'CF' THEN ',MCX,NCDEX,' ELSE ',NC,BC,NF,BF,' END
    EXEC dbo.Proc_DashTerminalTO @Login, @Segments, @StrikePriceOpt
END
GO
IF OBJECT_ID('dbo.PROC_TMTOverCommodity') IS NOT NULL DROP PROCEDURE dbo.PROC_TMTOverCommodity
GO
-- clsBusLogic.TurnoverAndTerminalSummaries.GetCustTMCommTOver (mdlReq_Globe REQ_TMCOMMTURNOVER_*): the commodity terminals' turnover, @Segment M
-- MCX and NCDEX, N the NSE commodity segment (17).
CREATE PROCEDURE dbo.PROC_TMTOverCommodity
    @LoginID varchar(20),
    @Segment varchar(10)
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Segments varchar(50)
    SET @Segments = CASE @Segment WHEN 'N' THEN ',S17,' ELSE ',MCX,NCDEX,' END
    EXEC dbo.Proc_DashTerminalTO @LoginID, @Segments
END
GO
IF OBJECT_ID('dbo.PROC_TMTOverCurrency') IS NOT NULL DROP PROCEDURE dbo.PROC_TMTOverCurrency
GO
-- clsBusLogic.TurnoverAndTerminalSummaries.GetTMNSECurrTO (mdlReq_Globe REQ_TMTURNOVER_CURR*): the currency terminals' turnover, @Segment N NSE
-- currency, M MCX-SX currency (5).
CREATE PROCEDURE dbo.PROC_TMTOverCurrency
    @LoginID varchar(20),
    @Segment varchar(10),
    @StrikePrice smallint
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Segments varchar(50)
    SET @Segments = CASE @Segment WHEN 'M' THEN ',MCXU,' ELSE ',NCU,' END
    EXEC dbo.Proc_DashTerminalTO @LoginID, @Segments, @StrikePrice
END
GO
IF OBJECT_ID('dbo.Proc_GalvetroDealerwiseReport') IS NOT NULL DROP PROCEDURE dbo.Proc_GalvetroDealerwiseReport
GO
-- clsBusLogic.SurveillanceAndObligations.GetGalvetroDealerwiseReport (mdlReq_Dorlalix): per dealer of the login's clients the day's turnover,
-- its share (%) of its branch's (DWBW), the branch's turnover and share of all (BWSW, StateTO, SWTot) and the total.
CREATE PROCEDURE dbo.Proc_GalvetroDealerwiseReport
    @LoginId varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Total float
    SELECT C.DealerID, C.BranchID, T.TradeValue INTO #TO
    FROM dbo.DashTrades T JOIN dbo.DashClients C ON C.ClientCode = T.ClientCode
    WHERE @LoginId = '' OR C.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginId)
    SELECT @Total = SUM(TradeValue) FROM #TO
    SELECT D.DealerID, ISNULL(MAX(G.EntityName), D.DealerID) AS DealerName, D.BranchID AS BranchId, 'DEALER' AS Type,
           ISNULL(MAX(B.BranchName), D.BranchID) AS State, SUM(D.TradeValue) AS DealerTO,
           SUM(D.TradeValue) * 100 / (SELECT SUM(X.TradeValue) FROM #TO X WHERE X.BranchID = D.BranchID) AS DWBW,
           (SELECT SUM(X.TradeValue) FROM #TO X WHERE X.BranchID = D.BranchID) AS BranchTO,
           (SELECT SUM(X.TradeValue) FROM #TO X WHERE X.BranchID = D.BranchID) * 100 / @Total AS BWSW,
           @Total AS StateTO, 100 AS SWTot, @Total AS TotTO
    FROM #TO D LEFT JOIN dbo.DashTargets G ON G.EntityType = 'DEALER' AND G.EntityID = D.DealerID
    LEFT JOIN dbo.BranchMaster B ON B.BranchID = D.BranchID
    GROUP BY D.DealerID, D.BranchID ORDER BY D.BranchID, D.DealerID
    DROP TABLE #TO
END
GO
IF OBJECT_ID('dbo.Proc_GalvetroDealerWiseTONew') IS NOT NULL DROP PROCEDURE dbo.Proc_GalvetroDealerWiseTONew
GO
-- clsBusLogic.SalesPerformance.GetClientsTO (mdlReq_Galvetro OMS_GET_CLIENTTO): the day's turnover of each client of the login.
CREATE PROCEDURE dbo.Proc_GalvetroDealerWiseTONew
    @LOGINID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT C.ClientCode AS EntityID, C.ClientName AS EntityName, ISNULL(SUM(T.TradeValue), 0) AS TurnOver
    FROM dbo.DashClients C LEFT JOIN dbo.DashTrades T ON T.ClientCode = C.ClientCode
    WHERE @LOGINID = '' OR C.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LOGINID)
    GROUP BY C.ClientCode, C.ClientName ORDER BY C.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_DayEndMgnReport') IS NOT NULL DROP PROCEDURE dbo.Proc_DayEndMgnReport
GO
-- clsBusLogic.SalesPerformance.GetClientsTO (mdlReq_Galvetro): the day's turnover of each branch.
CREATE PROCEDURE dbo.Proc_DayEndMgnReport
AS
BEGIN
    SET NOCOUNT ON
    SELECT T.BranchID AS EntityID, ISNULL(MAX(B.BranchName), T.BranchID) AS EntityName, SUM(T.TradeValue) AS TurnOver
    FROM dbo.DashTrades T LEFT JOIN dbo.BranchMaster B ON B.BranchID = T.BranchID
    GROUP BY T.BranchID ORDER BY T.BranchID
END
GO
IF OBJECT_ID('dbo.PROC_GlobeUserIdwiseTO') IS NOT NULL DROP PROCEDURE dbo.PROC_GlobeUserIdwiseTO
GO
-- clsBusLogic.M2MAndPortfolioReports.GetGlobeUserIdwiseTOData (mdlReq_Globe): per segment and exchange user id the day's purchases and
-- sales against the exposure limits of the clients it traded for, and their use (%).
CREATE PROCEDURE dbo.PROC_GlobeUserIdwiseTO
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT T.Segment, T.TerminalID AS UserID,
           ISNULL((SELECT SUM(X.ExposureLimit) FROM dbo.CUSTOMERMASTER X WHERE X.ClientCode IN (SELECT Q.ClientCode FROM dbo.DashTrades Q WHERE Q.TerminalID = T.TerminalID AND Q.Segment = T.Segment)), 0) AS BuyLimit,
           SUM(CASE WHEN T.BuySell = 1 THEN T.TradeValue ELSE 0 END) AS BuyUsedLimit,
           ISNULL(SUM(CASE WHEN T.BuySell = 1 THEN T.TradeValue ELSE 0 END) * 100
                  / NULLIF((SELECT SUM(X.ExposureLimit) FROM dbo.CUSTOMERMASTER X WHERE X.ClientCode IN (SELECT Q.ClientCode FROM dbo.DashTrades Q WHERE Q.TerminalID = T.TerminalID AND Q.Segment = T.Segment)), 0), 0) AS BuyAgedPerc,
           ISNULL((SELECT SUM(X.ExposureLimit) FROM dbo.CUSTOMERMASTER X WHERE X.ClientCode IN (SELECT Q.ClientCode FROM dbo.DashTrades Q WHERE Q.TerminalID = T.TerminalID AND Q.Segment = T.Segment)), 0) AS SellLimit,
           SUM(CASE WHEN T.BuySell = 2 THEN T.TradeValue ELSE 0 END) AS SellUsedLimit,
           ISNULL(SUM(CASE WHEN T.BuySell = 2 THEN T.TradeValue ELSE 0 END) * 100
                  / NULLIF((SELECT SUM(X.ExposureLimit) FROM dbo.CUSTOMERMASTER X WHERE X.ClientCode IN (SELECT Q.ClientCode FROM dbo.DashTrades Q WHERE Q.TerminalID = T.TerminalID AND Q.Segment = T.Segment)), 0), 0) AS SellAgedPerc
    FROM dbo.DashTrades T
    WHERE @LoginID = '' OR T.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID)
    GROUP BY T.Segment, T.TerminalID ORDER BY T.Segment, T.TerminalID
END
GO
IF OBJECT_ID('dbo.PROC_GlobeMaxMgnUtilization') IS NOT NULL DROP PROCEDURE dbo.PROC_GlobeMaxMgnUtilization
GO
-- clsBusLogic.M2MAndPortfolioReports.GetGlobeMaxMgnUtilizationData (mdlReq_Globe): per segment the margin limit of the login's clients
-- (CUSTOMERMASTER.MarginLimit), their SPAN and exposure margin now and its use (%), and the highest SPAN, exposure and
-- total margin of a single client.
CREATE PROCEDURE dbo.PROC_GlobeMaxMgnUtilization
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT M.Segment, M.ClientCode, SUM(M.SpanMgn) AS Span, SUM(M.ExposureMgn) AS Exposure INTO #Mgn
    FROM dbo.DashMargin M
    WHERE @LoginID = '' OR M.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID)
    GROUP BY M.Segment, M.ClientCode
    SELECT @LoginID AS MemberCode, G.Segment,
           ISNULL((SELECT SUM(C.MarginLimit) FROM dbo.CUSTOMERMASTER C WHERE C.ClientCode IN (SELECT X.ClientCode FROM #Mgn X WHERE X.Segment = G.Segment)), 0) AS [Limit],
           SUM(G.Span) AS Span, SUM(G.Exposure) AS Exposure,
           ISNULL(SUM(G.Span + G.Exposure) * 100 / NULLIF((SELECT SUM(C.MarginLimit) FROM dbo.CUSTOMERMASTER C WHERE C.ClientCode IN (SELECT X.ClientCode FROM #Mgn X WHERE X.Segment = G.Segment)), 0), 0) AS SpanPerc,
           GETDATE() AS Time, MAX(G.Span) AS SpanHigh, MAX(G.Exposure) AS ExpHigh, MAX(G.Span + G.Exposure) AS TotSpanExpHigh
    FROM #Mgn G GROUP BY G.Segment ORDER BY G.Segment
    DROP TABLE #Mgn
END
GO
IF OBJECT_ID('dbo.PROC_ElmeVexRisk') IS NOT NULL DROP PROCEDURE dbo.PROC_ElmeVexRisk
GO
-- clsBusLogic.MarketPositionAndCrossTrades.GetElmeVexDebitDetailsData (mdlReq_EvlaLia): per branch and family of the login's clients the ledger,
-- SPAN margin, debit, holdings in their DP and the broker's account (POA), total stock, who handles them, and the debit
-- of the clients whose ledger has entries older than 4, 7, 15 and 30 days (T4 ... T30); @Type 0 lists only families in
-- debit.
CREATE PROCEDURE dbo.PROC_ElmeVexRisk
    @LoginID varchar(20),
    @Type int
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.BranchID AS BranchCode, R.FamilyCode, SUM(R.LedgerBal) AS CurrBal, SUM(R.FNOSpan) AS SPAN,
           SUM(CASE WHEN R.LedgerBal < 0 THEN -R.LedgerBal ELSE 0 END) AS NetDr, SUM(R.DPValue) AS ActHold, SUM(R.BenValue) AS POAHold,
           SUM(R.HoldValue) AS TotalStock, MAX(R.RMName) AS HandledBy, R.FamilyCode AS GroupId,
           SUM(CASE WHEN R.LedgerBal < 0 AND EXISTS (SELECT 1 FROM dbo.Ledger L WHERE L.ClientCode = R.ClientCode AND DATEDIFF(day, L.VoucherDate, GETDATE()) > 4) THEN -R.LedgerBal ELSE 0 END) AS T4,
           SUM(CASE WHEN R.LedgerBal < 0 AND EXISTS (SELECT 1 FROM dbo.Ledger L WHERE L.ClientCode = R.ClientCode AND DATEDIFF(day, L.VoucherDate, GETDATE()) > 7) THEN -R.LedgerBal ELSE 0 END) AS T7,
           SUM(CASE WHEN R.LedgerBal < 0 AND EXISTS (SELECT 1 FROM dbo.Ledger L WHERE L.ClientCode = R.ClientCode AND DATEDIFF(day, L.VoucherDate, GETDATE()) > 15) THEN -R.LedgerBal ELSE 0 END) AS T15,
           SUM(CASE WHEN R.LedgerBal < 0 AND EXISTS (SELECT 1 FROM dbo.Ledger L WHERE L.ClientCode = R.ClientCode AND DATEDIFF(day, L.VoucherDate, GETDATE()) > 30) THEN -R.LedgerBal ELSE 0 END) AS T30
    FROM dbo.DashClientRisk R
    WHERE @LoginID = '' OR R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID)
    GROUP BY R.BranchID, R.FamilyCode
    HAVING @Type <> 0 OR SUM(R.LedgerBal) < 0
    ORDER BY R.BranchID, R.FamilyCode
END
GO

-- ===== Per position and scrip =====

IF OBJECT_ID('dbo.Proc_GrossMargin') IS NOT NULL DROP PROCEDURE dbo.Proc_GrossMargin
GO
-- clsBusLogic.M2MAndPortfolioReports.GetGrossMarginData (mdlReq_Alvomex SENDGROSSMARGINREQUEST): per segment of BaseCapital the broker's
-- capital, the margin of the login's clients there (TD: all segments) and the margin as a share (%) of the capital.
CREATE PROCEDURE dbo.Proc_GrossMargin
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT B.Segment, B.BaseCapital AS Capital,
           ISNULL((SELECT SUM(M.SpanMgn + M.ExposureMgn) FROM dbo.DashMargin M WHERE (B.Segment = 'TD' OR M.Segment = B.Segment)
                   AND (@LoginID = '' OR M.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID))), 0) AS Margin,
           CASE WHEN ISNULL(B.BaseCapital, 0) = 0 THEN 0
                ELSE ISNULL((SELECT SUM(M.SpanMgn + M.ExposureMgn) FROM dbo.DashMargin M WHERE (B.Segment = 'TD' OR M.Segment = B.Segment)
                      AND (@LoginID = '' OR M.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID))), 0) * 100 / B.BaseCapital END AS GrossExpperc
    FROM dbo.BaseCapital B ORDER BY B.Segment
END
GO
IF OBJECT_ID('dbo.PROC_Dorlalix_NakedShortSell') IS NOT NULL DROP PROCEDURE dbo.PROC_Dorlalix_NakedShortSell
GO
-- clsBusLogic.NakedShortAndLanviraReports.GetNakedShortSellData (mdlReq_Dorlalix NAKED_SHORTSELL_REQ): the login's clients' cash positions sold
-- beyond their BOD position and holdings (@IsBOD 1: also counting the BOD position as cover), with the net quantity on
-- each exchange.
CREATE PROCEDURE dbo.PROC_Dorlalix_NakedShortSell
    @LoginID varchar(20),
    @IsBOD smallint
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.BranchID, P.ClientCode, P.ScripCode, P.ScripCode AS ScripCodeNSE, P.ScripName AS SymbolSeries, P.BODQty AS BOD,
           P.BODRate AS Rate, P.BuyQty, CASE WHEN P.BuyQty = 0 THEN 0 ELSE P.BuyValue / P.BuyQty END AS BuyAvgRate, P.BuyValue,
           P.SellQty, CASE WHEN P.SellQty = 0 THEN 0 ELSE P.SellValue / P.SellQty END AS SellAvgRate, P.SellValue, P.LTP AS LastRate,
           CASE WHEN P.Segment = 'BC' THEN P.NetQty ELSE 0 END AS BSE, CASE WHEN P.Segment = 'NC' THEN P.NetQty ELSE 0 END AS NSE,
           P.NetQty, P.Segment AS Exchange
    FROM dbo.DashPosition P
    WHERE P.Segment IN ('NC', 'BC')
      AND P.BuyQty - P.SellQty + CASE WHEN @IsBOD = 1 THEN P.BODQty ELSE 0 END
          + ISNULL((SELECT SUM(H.TotalQty) FROM dbo.DashHolding H WHERE H.ClientCode = P.ClientCode AND H.ScripName = P.ScripName), 0) < 0
      AND (@LoginID = '' OR P.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID))
    ORDER BY P.ClientCode, P.ScripName
END
GO
IF OBJECT_ID('dbo.PROC_ApprovedUnapprovedposn') IS NOT NULL DROP PROCEDURE dbo.PROC_ApprovedUnapprovedposn
GO
-- clsBusLogic.DorlalixAndGlobeReports.GetClientApprovedNonapprovedPosn (mdlReq_Consortium): a client's cash positions (@Clientcode empty:
-- all the login's clients) with their values and margins; @Filter 1 lists the approved (A category) scrips, 2 the
-- others, 0 all.
CREATE PROCEDURE dbo.PROC_ApprovedUnapprovedposn
    @Loginid varchar(20),
    @Clientcode varchar(20),
    @Filter int
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.BranchID, P.ClientCode, P.Category, P.ScripCode, P.AZCat, P.ScripCode AS ScripCodeNSE, P.Segment AS Exchange,
           P.ScripName AS SymbolSeries, P.Series, P.BODQty AS BOD, P.BODRate AS Rate, P.BODQty * P.BODRate AS BODValue, P.BuyQty,
           CASE WHEN P.BuyQty = 0 THEN 0 ELSE P.BuyValue / P.BuyQty END AS BuyAvgRate, P.BuyValue, P.SellQty,
           CASE WHEN P.SellQty = 0 THEN 0 ELSE P.SellValue / P.SellQty END AS SellAvgRate, P.SellValue, P.LTP AS LastRate,
           P.NetQty * P.LTP AS NetValue,
           ISNULL((SELECT SUM(M.SpanMgn) FROM dbo.DashMargin M WHERE M.ClientCode = P.ClientCode AND M.ScripName = P.ScripName), 0) AS SPANMgn,
           ISNULL((SELECT SUM(M.ExposureMgn) FROM dbo.DashMargin M WHERE M.ClientCode = P.ClientCode AND M.ScripName = P.ScripName), 0) AS ExposureMgn,
           NULL AS Expiry, C.ClientName
    FROM dbo.DashPosition P JOIN dbo.DashClients C ON C.ClientCode = P.ClientCode
    WHERE P.Segment IN ('NC', 'BC') AND (@Clientcode = '' OR P.ClientCode = @Clientcode)
      AND (@Filter = 0 OR (@Filter = 1 AND P.AZCat = 'A') OR (@Filter = 2 AND P.AZCat <> 'A'))
      AND (@Loginid = '' OR P.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @Loginid))
    ORDER BY P.ClientCode, P.ScripName
END
GO
IF OBJECT_ID('dbo.PROC_SRE_CommodityMarginSummaryIIDetails') IS NOT NULL DROP PROCEDURE dbo.PROC_SRE_CommodityMarginSummaryIIDetails
GO
-- clsBusLogic.CommoditySummaries.GetSRECommodityMarginSummaryIIDetailsData (mdlReq_SRE): a client's MCX and NCDEX positions with their
-- SPAN margin and the contracts' lot and price quotation.
CREATE PROCEDURE dbo.PROC_SRE_CommodityMarginSummaryIIDetails
    @ClientCode varchar(20),
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.BranchID AS BranchId, P.ClientCode, P.ScripName, P.Segment AS Exchange, P.ScripName AS SymbolSeries, P.BODQty AS BOD,
           P.BODRate AS Rate, P.BuyQty, CASE WHEN P.BuyQty = 0 THEN 0 ELSE P.BuyValue / P.BuyQty END AS BuyAvgRate, P.SellQty,
           CASE WHEN P.SellQty = 0 THEN 0 ELSE P.SellValue / P.SellQty END AS SellAvgRate, P.LTP AS LastRate,
           ISNULL((SELECT SUM(M.SpanMgn) FROM dbo.DashMargin M WHERE M.ClientCode = P.ClientCode AND M.Segment = P.Segment AND M.ScripName = P.ScripName), 0) AS SPANMgn,
           ISNULL(N.Price_Denominator, 1) AS Price_Denominator, ISNULL(N.Price_Numerator, 1) AS Price_Numerator,
           1 AS General_Denominator, 1 AS General_Numerator, P.MktLot
    FROM dbo.DashPosition P LEFT JOIN dbo.ScripMasterNCDEX N ON P.Segment = 'NCDEX' AND N.ScripCode = P.ScripCode
    WHERE P.Segment IN ('MCX', 'NCDEX') AND P.ClientCode = @ClientCode
      AND (@LoginID = '' OR P.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID))
    ORDER BY P.Segment, P.ScripName
END
GO
IF OBJECT_ID('dbo.PROC_JMCLScripWiseEquityReport') IS NOT NULL DROP PROCEDURE dbo.PROC_JMCLScripWiseEquityReport
GO
-- clsBusLogic.MaalPhodoAndExchangeSummaries.GetJMClScripWiseEqtReData (mdlReq_EvdeRia): the login's clients' cash positions per scrip: BOD
-- quantity and value, the day's net quantity and value, the net position at the last rate, the day's and total M2M.
CREATE PROCEDURE dbo.PROC_JMCLScripWiseEquityReport
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.ClientCode AS CPCode, P.ClientCode, C.ClientName, ISNULL(B.BranchName, P.BranchID) AS Region, ISNULL(B.BranchName, P.BranchID) AS BranchName,
           C.FamilyCode AS FamilyName, C.FamilyCode AS SubFamily, ISNULL(B.BranchName, P.BranchID) AS AllocationBranchName,
           P.ScripCode AS ISINO, P.ScripName AS ShortName, P.BODQty AS BFNetQty, P.BODQty * P.BODRate AS HoldValue,
           P.BuyQty - P.SellQty AS DayNetQty, P.BuyValue - P.SellValue AS DayNetValue, P.NetQty, P.NetQty * P.LTP AS NetValue,
           ABS(P.NetQty) * P.LTP * P.Haircut / 100 AS VarMargin, P.LTP, P.LTP AS MaxLTP,
           P.SellValue - P.BuyValue + (P.BuyQty - P.SellQty) * P.LTP AS DayM2M, P.M2M AS TotalM2M, ABS(P.NetQty) * P.LTP AS NetExposure
    FROM dbo.DashPosition P JOIN dbo.DashClients C ON C.ClientCode = P.ClientCode LEFT JOIN dbo.BranchMaster B ON B.BranchID = P.BranchID
    WHERE P.Segment IN ('NC', 'BC')
      AND (@LoginID = '' OR P.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID))
    ORDER BY P.ClientCode, P.ScripName
END
GO
IF OBJECT_ID('dbo.PROC_ClientWiseScripWisePortFolio') IS NOT NULL DROP PROCEDURE dbo.PROC_ClientWiseScripWisePortFolio
GO
-- clsBusLogic.M2MAndPortfolioReports.GetClWiseScripWisePortfolioData (mdlReq_Globe, one scrip by @Scrip or all) and clsBusLogic.ConcentrationAndGlobalSurveillance
-- GetScripConcentrationReport (@Amt, @percent): each holding of the login's clients with the client's net ledger, the
-- holding's value before and after haircut, its share (%) of the net ledger and of the client's holdings, the cover the
-- other holdings give (ConcCover, OthScripsVal) and the overall cover (%), the scrip's move (%) and the day's cash
-- purchases and sales of it; the concentration report lists the holdings worth at least @Amt that make at least
-- @percent % of the client's holdings.
CREATE PROCEDURE dbo.PROC_ClientWiseScripWisePortFolio
    @LoginID varchar(20) = '',
    @Scrip varchar(50) = '',
    @Amt int = 0,
    @percent int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT H.ClientCode, R.BranchID, R.ClientName, H.ScripName AS Scripname, R.LedgerBal + R.ChequeRecd AS NetLedger, H.TotalQty AS BOD, H.Rate AS LastRate,
           H.Haircut AS HairCut, H.TotalQty * H.Rate AS Scripvalue,
           CASE WHEN R.LedgerBal + R.ChequeRecd = 0 THEN 0 ELSE H.TotalQty * H.Rate * 100 / ABS(R.LedgerBal + R.ChequeRecd) END AS [%NetledgerScripvalue],
           R.HoldAHC - H.TotalQty * H.Rate * (100 - H.Haircut) / 100 AS ConcCover, R.HoldValue - H.TotalQty * H.Rate AS OthScripsVal,
           CASE WHEN R.LedgerBal >= 0 THEN 100 ELSE R.HoldAHC * 100 / -R.LedgerBal END AS OverallCoverPer,
           CASE WHEN R.HoldValue = 0 THEN 0 ELSE H.TotalQty * H.Rate * 100 / R.HoldValue END AS Risk_ConcPer,
           CASE WHEN R.HoldValue = 0 OR R.LedgerBal >= 0 THEN 0 ELSE -R.LedgerBal * 100 / R.HoldValue END AS LTV, R.Category AS ADBCard,
           R.LedgerBal AS CurrLedBal, H.TotalQty AS NetQty, H.TotalQty * H.Rate * (100 - H.Haircut) / 100 AS LiqValue, R.HoldValue AS TotalStockVal,
           CASE WHEN R.HoldValue = 0 THEN 0 ELSE H.TotalQty * H.Rate * 100 / R.HoldValue END AS StockPerC,
           CASE WHEN R.LedgerBal >= 0 THEN 0 ELSE H.TotalQty * H.Rate * (100 - H.Haircut) / -R.LedgerBal END AS DebtPerC,
           ISNULL((SELECT MAX((M.LastRate - M.PreviousClose) * 100 / M.PreviousClose) FROM dbo.ScripMaster M
                   WHERE M.ExchType = 'C' AND M.LastRate > 0 AND M.PreviousClose > 0 AND (M.ScripCode = H.ScripCode OR M.Name = H.ScripCode)), 0) AS MktMovementPerc,
           ISNULL((SELECT SUM(P.BuyValue) FROM dbo.DashPosition P WHERE P.ClientCode = H.ClientCode AND P.Segment IN ('NC', 'BC') AND P.ScripName = H.ScripName), 0) AS BuyValue,
           ISNULL((SELECT SUM(P.SellValue) FROM dbo.DashPosition P WHERE P.ClientCode = H.ClientCode AND P.Segment IN ('NC', 'BC') AND P.ScripName = H.ScripName), 0) AS SellValue,
           R.LedgerBal AS LedBal, R.NetFund AS SafetyCover, R.MarginPerc AS RiskPerc, R.ChequeRecd AS ChequeRec
    FROM dbo.DashHolding H JOIN dbo.DashClientRisk R ON R.ClientCode = H.ClientCode
    WHERE (@Scrip = '' OR H.ScripName = @Scrip) AND H.TotalQty * H.Rate >= @Amt
      AND (@percent = 0 OR (R.HoldValue > 0 AND H.TotalQty * H.Rate * 100 / R.HoldValue >= @percent))
      AND (@LoginID = '' OR H.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID))
    ORDER BY H.ClientCode, H.ScripName
END
GO
IF OBJECT_ID('dbo.PROC_Globe_ClientWiseScripWisePortFolio') IS NOT NULL DROP PROCEDURE dbo.PROC_Globe_ClientWiseScripWisePortFolio
GO
-- clsBusLogic.M2MAndPortfolioReports.GetGlClWiseScripWisePortfolioData (mdlReq_Globe): each holding of the login's clients (@Scrip one
-- scrip, empty all; @Filter 1 only clients in debit) with the ledger, its value after haircut, the client's holdings,
-- its share (%) of them and the debit it covers (%).
CREATE PROCEDURE dbo.PROC_Globe_ClientWiseScripWisePortFolio
    @LoginID varchar(20),
    @Filter int,
    @Scrip varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT H.ClientCode, R.BranchID, R.ClientName, H.ScripName, R.LedgerBal AS CurrLedBal, H.TotalQty AS NetQty,
           H.TotalQty * H.Rate * (100 - H.Haircut) / 100 AS LiqValue, R.HoldValue AS TotalStockVal,
           CASE WHEN R.HoldValue = 0 THEN 0 ELSE H.TotalQty * H.Rate * 100 / R.HoldValue END AS StockPerC,
           CASE WHEN R.LedgerBal >= 0 THEN 0 ELSE H.TotalQty * H.Rate * (100 - H.Haircut) / -R.LedgerBal END AS DebtPerC,
           H.ScripCode AS Scripcode
    FROM dbo.DashHolding H JOIN dbo.DashClientRisk R ON R.ClientCode = H.ClientCode
    WHERE (@Scrip = '' OR H.ScripName = @Scrip) AND (@Filter <> 1 OR R.LedgerBal < 0)
      AND (@LoginID = '' OR H.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID))
    ORDER BY H.ClientCode, H.ScripName
END
GO
IF OBJECT_ID('dbo.Proc_ScripwiseMgnJobDetails') IS NOT NULL DROP PROCEDURE dbo.Proc_ScripwiseMgnJobDetails
GO
-- clsBusLogic.JobbersAndSalesMIS.GetScripwiseMgnJobbersDetails (mdlReq_Synergy): per underlying the margins of the login's clients by
-- kind, the total, its share (%) of all their margin and the underlying's M2M.
CREATE PROCEDURE dbo.Proc_ScripwiseMgnJobDetails
    @Loginid varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Total float
    SELECT M.* INTO #Mgn FROM dbo.DashMargin M
    WHERE @Loginid = '' OR M.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @Loginid)
    SELECT @Total = SUM(SpanMgn + ExposureMgn + TendMgn + AddMgn + SpecialMgn) FROM #Mgn
    SELECT ScripName, SUM(SpanMgn) AS SpanMgn, SUM(ExposureMgn) AS ExpMgn, SUM(TendMgn) AS TenderMgn, SUM(AddMgn) AS AddMgn,
           SUM(SpecialMgn) AS SpecialMgn, SUM(SpanMgn + ExposureMgn + TendMgn + AddMgn + SpecialMgn) AS TotalMgn,
           ISNULL(SUM(SpanMgn + ExposureMgn + TendMgn + AddMgn + SpecialMgn) * 100 / NULLIF(@Total, 0), 0) AS ScripMgnPerc,
           ISNULL((SELECT SUM(P.M2M) FROM dbo.DashPosition P WHERE P.ScripName = G.ScripName AND P.ClientCode IN (SELECT X.ClientCode FROM #Mgn X)), 0) AS ScripMTM
    FROM #Mgn G GROUP BY ScripName ORDER BY TotalMgn DESC
    DROP TABLE #Mgn
END
GO
IF OBJECT_ID('dbo.Proc_EVNOBEXPosnDetails') IS NOT NULL DROP PROCEDURE dbo.Proc_EVNOBEXPosnDetails
GO
-- clsBusLogic.SurveillanceAndObligations.GetEVNOBEXPosnDetails (mdlReq_EVNOBEX): the login's clients holding an open position in one scrip
-- (its name), with the position and their mobile; @Flag 1 long positions only, 2 short only; @Mode 1 F&O, else cash.
CREATE PROCEDURE dbo.Proc_EVNOBEXPosnDetails
    @LoginId varchar(20),
    @ScripName varchar(50),
    @Flag int,
    @Mode int
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.ClientCode, P.ScripName, P.NetQty AS Position, C.Mobile AS MobileNo
    FROM dbo.DashPosition P JOIN dbo.DashClients C ON C.ClientCode = P.ClientCode
    WHERE P.ScripName = RTRIM(@ScripName) AND P.NetQty <> 0
      AND ((@Mode = 1 AND P.Segment IN ('NF', 'BF')) OR (@Mode <> 1 AND P.Segment IN ('NC', 'BC')))
      AND (@Flag NOT IN (1, 2) OR (@Flag = 1 AND P.NetQty > 0) OR (@Flag = 2 AND P.NetQty < 0))
      AND (@LoginId = '' OR P.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginId))
    ORDER BY P.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_SecurityObligation') IS NOT NULL DROP PROCEDURE dbo.Proc_SecurityObligation
GO
-- clsBusLogic.SurveillanceAndObligations.GetSecurityObligation (mdlReq_Dorlalix): per cash scrip of the login's clients the holdings (in the
-- beneficiary account VB, settled, pool SR, collateral blocked), the day's gross and net sales on each exchange and the
-- quantity to pull from the holdings to deliver them.
CREATE PROCEDURE dbo.Proc_SecurityObligation
    @LoginId varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.ScripName AS Scrip,
           ISNULL((SELECT SUM(H.BenQty) FROM dbo.DashHolding H WHERE H.ScripName = P.ScripName), 0) AS VBQty,
           ISNULL((SELECT SUM(H.DPQty) FROM dbo.DashHolding H WHERE H.ScripName = P.ScripName), 0) AS SetlQty,
           ISNULL((SELECT SUM(H.PoolQty) FROM dbo.DashHolding H WHERE H.ScripName = P.ScripName), 0) AS SRQty,
           ISNULL((SELECT SUM(H.CollQty) FROM dbo.DashHolding H WHERE H.ScripName = P.ScripName), 0) AS BlockQty,
           ISNULL((SELECT SUM(H.TotalQty) FROM dbo.DashHolding H WHERE H.ScripName = P.ScripName), 0) AS TotQty,
           SUM(CASE WHEN P.Segment = 'BC' THEN P.SellQty ELSE 0 END) AS TDayGrossQtyBSE, SUM(CASE WHEN P.Segment = 'NC' THEN P.SellQty ELSE 0 END) AS TDayGrossQtyNSE,
           SUM(CASE WHEN P.Segment = 'BC' AND P.NetQty < 0 THEN -P.NetQty ELSE 0 END) AS BSENetSellQty,
           SUM(CASE WHEN P.Segment = 'NC' AND P.NetQty < 0 THEN -P.NetQty ELSE 0 END) AS NSENetSellQty,
           SUM(CASE WHEN P.NetQty < 0 THEN -P.NetQty ELSE 0 END) AS QtyToPullBOMToVSL,
           SUM(CASE WHEN P.Segment = 'BC' AND P.NetQty < 0 THEN -P.NetQty ELSE 0 END) AS BSEPullQty,
           SUM(CASE WHEN P.Segment = 'NC' AND P.NetQty < 0 THEN -P.NetQty ELSE 0 END) AS NSEPullQty,
           SUM(CASE WHEN P.Segment = 'NC' AND P.NetQty > 0 THEN P.NetQty ELSE 0 END) AS QtytotranfNSEPoolVB,
           SUM(CASE WHEN P.Segment = 'BC' AND P.NetQty > 0 THEN P.NetQty ELSE 0 END) AS QtytotranfBSEPoolVB
    FROM dbo.DashPosition P
    WHERE P.Segment IN ('NC', 'BC')
      AND (@LoginId = '' OR P.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginId))
    GROUP BY P.ScripName ORDER BY P.ScripName
END
GO
IF OBJECT_ID('dbo.PROC_StockFutureData') IS NOT NULL DROP PROCEDURE dbo.PROC_StockFutureData
GO
-- clsBusLogic.OptionGreeksAndSpan.GetStockFutureData (mdlReq_DALNELIX, mdlReq_MarginData): the clients' cash (stock) and futures
-- positions: value carried from the previous day, the day's purchases and sales, net, and number of trades, and
-- the averages per trading client.
CREATE PROCEDURE dbo.PROC_StockFutureData
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @SPrev float, @STod float, @STrd int, @FPrev float, @FTod float, @FTrd int, @Cl int
    SELECT @SPrev = ISNULL(SUM(CASE WHEN Segment IN ('NC', 'BC') THEN BODQty * BODRate ELSE 0 END), 0),
           @STod = ISNULL(SUM(CASE WHEN Segment IN ('NC', 'BC') THEN BuyValue - SellValue ELSE 0 END), 0),
           @FPrev = ISNULL(SUM(CASE WHEN Segment IN ('NF', 'BF') AND CPType = '' THEN BODQty * BODRate ELSE 0 END), 0),
           @FTod = ISNULL(SUM(CASE WHEN Segment IN ('NF', 'BF') AND CPType = '' THEN BuyValue - SellValue ELSE 0 END), 0)
    FROM dbo.DashPosition
    SELECT @STrd = SUM(CASE WHEN Segment IN ('NC', 'BC') THEN 1 ELSE 0 END), @FTrd = SUM(CASE WHEN Segment IN ('NF', 'BF') AND OptionType = '' THEN 1 ELSE 0 END),
           @Cl = COUNT(DISTINCT ClientCode)
    FROM dbo.DashTrades
    SET @Cl = CASE WHEN ISNULL(@Cl, 0) = 0 THEN 1 ELSE @Cl END
    SELECT @SPrev AS StockPrevBal, @STod AS StockTodays, @SPrev + @STod AS StockNet, ISNULL(@STrd, 0) AS StockTrade,
           @FPrev AS FutPreBal, @FTod AS FutTodays, @FPrev + @FTod AS FutNet, ISNULL(@FTrd, 0) AS FutTrade,
           (@SPrev + @FPrev) / @Cl AS AvgPreBal, (@STod + @FTod) / @Cl AS AvgTodays, (@SPrev + @STod + @FPrev + @FTod) / @Cl AS AvgNet,
           (ISNULL(@STrd, 0) + ISNULL(@FTrd, 0)) / @Cl AS AvgTrade
END
GO

-- ===== Bills, masters, lists =====

IF OBJECT_ID('dbo.Proc_BillDetails') IS NOT NULL DROP PROCEDURE dbo.Proc_BillDetails
GO
-- clsBusLogic.ArbitrageAndUtilityRequests.GetBillDetails (mdlReq_xHawkEye.AllSegmentPositionsAndAgeing GetBillDetails): the day's bill of one client (@BillNo is the client
-- code): per cash scrip the sales (credit side) beside the purchases (debit side), and the bill's totals; the charges
-- are not kept here and stay 0, so the bill value is sales less purchases.
CREATE PROCEDURE dbo.Proc_BillDetails
    @LoginID varchar(20),
    @BillNo varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.SellValue AS CrAmount, P.SellQty AS Quantity, CASE WHEN P.SellQty = 0 THEN 0 ELSE P.SellValue / P.SellQty END AS Rate,
           CONVERT(varchar(11), GETDATE(), 106) AS Date, 'S' AS Marker1, P.ScripCode, P.ScripName AS SecurityDetails, 'B' AS Marker2,
           P.BuyValue AS DebitAmount, P.BuyQty AS Qantity1, CASE WHEN P.BuyQty = 0 THEN 0 ELSE P.BuyValue / P.BuyQty END AS Rate1,
           CONVERT(varchar(11), GETDATE(), 106) AS Date1,
           (SELECT SUM(Q.BuyValue) FROM dbo.DashPosition Q WHERE Q.ClientCode = P.ClientCode AND Q.Segment IN ('NC', 'BC')) AS BuyVal,
           (SELECT SUM(Q.SellValue) FROM dbo.DashPosition Q WHERE Q.ClientCode = P.ClientCode AND Q.Segment IN ('NC', 'BC')) AS SellVal,
           0 AS STT, 0 AS SEBIFees, 0 AS SerTax, 0 AS OtherCharges, 0 AS DematCharges, 0 AS AuctionCharges, 0 AS StampDuty, 0 AS TOC, 0 AS RoundOff,
           (SELECT SUM(Q.SellValue - Q.BuyValue) FROM dbo.DashPosition Q WHERE Q.ClientCode = P.ClientCode AND Q.Segment IN ('NC', 'BC')) AS BillVal
    FROM dbo.DashPosition P
    WHERE P.ClientCode = @BillNo AND P.Segment IN ('NC', 'BC') AND P.BuyQty + P.SellQty > 0
      AND (@LoginID = '' OR P.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID))
    ORDER BY P.ScripName
END
GO
IF OBJECT_ID('dbo.Proc_VenBillDetails') IS NOT NULL DROP PROCEDURE dbo.Proc_VenBillDetails
GO
-- clsBusLogic.SurveillanceAndObligations.GetBillDetails (mdlReq_Dorlalix): the contracts of a day (@Date yyyymmdd) of the login's clients (one
-- client by @ClientCode, empty all) in a segment (@Segment an ExchSegment, -1 all): purchases, sales and the bill value
-- (sales less purchases; the charges are not kept here and stay 0). ContractNo is the client code and the day.
CREATE PROCEDURE dbo.Proc_VenBillDetails
    @Date int,
    @Segment int,
    @LoginId varchar(20),
    @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT CONVERT(varchar(11), T.TradeDate, 106) AS TradeDate, T.ClientCode + '/' + CONVERT(varchar(8), YEAR(T.TradeDate) * 10000 + MONTH(T.TradeDate) * 100 + DAY(T.TradeDate)) AS ContractNo,
           T.ClientCode, ISNULL(MAX(C.ClientName), '') AS ClientName,
           SUM(CASE WHEN T.BuySell = 'B' THEN T.Value ELSE 0 END) AS BuyVal, SUM(CASE WHEN T.BuySell = 'S' THEN T.Value ELSE 0 END) AS SellVal,
           0 AS STT, 0 AS SEBIFees, 0 AS SerTax, 0 AS OtherCharges, 0 AS DematCharges, 0 AS AuctionCharges, 0 AS StampDuty, 0 AS TOC, 0 AS RoundOff,
           SUM(CASE WHEN T.BuySell = 'S' THEN T.Value ELSE -T.Value END) AS BillVal
    FROM dbo.Trades T LEFT JOIN dbo.CUSTOMERMASTER C ON C.ClientCode = T.ClientCode
    WHERE YEAR(T.TradeDate) * 10000 + MONTH(T.TradeDate) * 100 + DAY(T.TradeDate) = @Date AND (@Segment < 0 OR T.Seg = @Segment)
      AND (@ClientCode = '' OR T.ClientCode = @ClientCode)
      AND (@LoginId = '' OR T.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginId))
    GROUP BY T.TradeDate, T.ClientCode ORDER BY T.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_EVNOBEXDealerMaster') IS NOT NULL DROP PROCEDURE dbo.Proc_EVNOBEXDealerMaster
GO
-- clsBusLogic.SurveillanceAndObligations.GetDealerMasterDetails (mdlReq_EVNOBEX): the dealers of the login's clients, each with its
-- name (DashTargets DEALER; the code where it has none).
CREATE PROCEDURE dbo.Proc_EVNOBEXDealerMaster
    @LoginId varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT C.DealerID AS DealerId, ISNULL(MAX(T.EntityName), C.DealerID) AS DealerName
    FROM dbo.DashClients C LEFT JOIN dbo.DashTargets T ON T.EntityType = 'DEALER' AND T.EntityID = C.DealerID
    WHERE C.DealerID <> '' AND (@LoginId = '' OR C.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginId))
    GROUP BY C.DealerID ORDER BY C.DealerID
END
GO
IF OBJECT_ID('dbo.Proc_EVNOBEXSalesPersonMaster') IS NOT NULL DROP PROCEDURE dbo.Proc_EVNOBEXSalesPersonMaster
GO
-- clsBusLogic.SurveillanceAndObligations.GetSalesPersonMasterDetails (mdlReq_EVNOBEX): the sales persons (MA) of the login's clients,
-- each with its name (DashTargets SPERSON; the code where it has none).
CREATE PROCEDURE dbo.Proc_EVNOBEXSalesPersonMaster
    @LoginId varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT C.MACode AS DealerId, ISNULL(MAX(T.EntityName), C.MACode) AS DealerName
    FROM dbo.DashClients C LEFT JOIN dbo.DashTargets T ON T.EntityType = 'SPERSON' AND T.EntityID = C.MACode
    WHERE C.MACode <> '' AND (@LoginId = '' OR C.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginId))
    GROUP BY C.MACode ORDER BY C.MACode
END
GO
IF OBJECT_ID('dbo.Proc_EVNOBEXTradedClientDetails') IS NOT NULL DROP PROCEDURE dbo.Proc_EVNOBEXTradedClientDetails
GO
-- clsBusLogic.SurveillanceAndObligations.GetEVNOBEXTradedClientDetails (mdlReq_EVNOBEX): the login's clients and whether each traded today in a
-- segment (empty: any), Traded Y/N.
CREATE PROCEDURE dbo.Proc_EVNOBEXTradedClientDetails
    @LoginId varchar(20),
    @Segment varchar(10)
AS
BEGIN
    SET NOCOUNT ON
    SELECT C.ClientCode, C.ClientName,
           CASE WHEN EXISTS (SELECT 1 FROM dbo.DashTrades T WHERE T.ClientCode = C.ClientCode AND dbo.DashSegIn(@Segment, T.Segment) = 1) THEN 'Y' ELSE 'N' END AS Traded
    FROM dbo.DashClients C
    WHERE @LoginId = '' OR C.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginId)
    ORDER BY C.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_MappedEntityID') IS NOT NULL DROP PROCEDURE dbo.Proc_MappedEntityID
GO
-- clsBusLogic.RmsSnapshotsAndMarginReports.GetMappedClientsData and clsBusLogic.CurrencyPositionsAndCollateral.MappedEntityID (mdlReq_EVNOBEX): the clients a login sees
-- (no login: every client of the master).
CREATE PROCEDURE dbo.Proc_MappedEntityID
    @LoginID varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode AS EntityID FROM dbo.DashClients
    WHERE @LoginID = '' OR ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID)
    ORDER BY ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_GetZoneRemarks') IS NOT NULL DROP PROCEDURE dbo.Proc_GetZoneRemarks
GO
-- clsBusLogic.ArbitrageAndBalanceHistory.ZoneRemarks (mdlReq_DALNELIX, mdlReq_MoreReports.ArbitrageVIIAndZoneRemarks zone remarks): the remarks the zones entered for a
-- client, newest first.
CREATE PROCEDURE dbo.Proc_GetZoneRemarks
    @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, ISNULL(Remarks, '') AS Remarks, ISNULL(Amount, 0) AS Amount, ISNULL(BranchID, '') AS BranchID
    FROM dbo.ZoneRemarks WHERE ClientCode = @ClientCode ORDER BY EntryTime DESC
END
GO
IF OBJECT_ID('dbo.PROC_Globe_SmsReport') IS NOT NULL DROP PROCEDURE dbo.PROC_Globe_SmsReport
GO
-- clsBusLogic.PositionLimitsAndSummaries.GlobeSmsReportData (mdlReq_Globe): per client of the login and segment with an open position the side
-- of its net position (1 long, 2 short), the margin added since the start of the day and the loss (negative M2M).
CREATE PROCEDURE dbo.PROC_Globe_SmsReport
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.ClientCode, P.Segment, CASE WHEN SUM(P.NetQty) >= 0 THEN 1 ELSE 2 END AS BuySell,
           ISNULL((SELECT SUM(M.SpanMgn + M.ExposureMgn - M.InitSpanMgn - M.InitExpMgn) FROM dbo.DashMargin M WHERE M.ClientCode = P.ClientCode AND M.Segment = P.Segment), 0) AS MarginIncrement,
           CASE WHEN SUM(P.M2M) < 0 THEN -SUM(P.M2M) ELSE 0 END AS LossIncrement
    FROM dbo.DashPosition P
    WHERE P.NetQty <> 0 AND (@LoginID = '' OR P.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID))
    GROUP BY P.ClientCode, P.Segment ORDER BY P.ClientCode, P.Segment
END
GO
IF OBJECT_ID('dbo.PROC_Dorlalix_NakedSellSMSReport') IS NOT NULL DROP PROCEDURE dbo.PROC_Dorlalix_NakedSellSMSReport
GO
-- clsBusLogic.DorlalixAndGlobeReports.GetVenSMSSummaryData (mdlReq_Dorlalix): the SMS text for each client that sold cash scrips it does not
-- hold (one segment by @Segment NC/BC, empty both); @ClientType 1 only clients with a mobile number.
CREATE PROCEDURE dbo.PROC_Dorlalix_NakedSellSMSReport
    @ClientType smallint,
    @Segment varchar(10)
AS
BEGIN
    SET NOCOUNT ON
    SELECT P.ClientCode, MAX(C.ClientName) + ' ' + MAX(C.Mobile) AS ClientData,
           'Dear client, your sales today exceed your holdings by Rs ' + CONVERT(varchar(20), ROUND(SUM(-P.NetQty * P.LTP), 2)) + '. Please arrange delivery.' AS MsgData
    FROM dbo.DashPosition P JOIN dbo.DashClients C ON C.ClientCode = P.ClientCode
    WHERE P.Segment IN ('NC', 'BC') AND dbo.DashSegIn(@Segment, P.Segment) = 1 AND P.NetQty < 0
      AND P.NetQty + ISNULL((SELECT SUM(H.TotalQty) FROM dbo.DashHolding H WHERE H.ClientCode = P.ClientCode AND H.ScripName = P.ScripName), 0) < 0
      AND (@ClientType <> 1 OR C.Mobile <> '')
    GROUP BY P.ClientCode ORDER BY P.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_DorlalixDualReportuppergrid') IS NOT NULL DROP PROCEDURE dbo.PROC_DorlalixDualReportuppergrid
GO
-- clsBusLogic.WelvinorAndDorlalixReports.GetDorlalixDualReqUpper (mdlReq_Dorlalix DORLALIX_DUAL_REQ, sent as a compressed table): the login's
-- clients whose cover (%) is below @Percentage or whose debit exceeds @amount (0: no bound); @onofffilter 1 only clients
-- that traded today.
CREATE PROCEDURE dbo.PROC_DorlalixDualReportuppergrid
    @LoginID varchar(20),
    @Percentage float,
    @amount int,
    @onofffilter int
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.ClientName, R.BranchID, R.LedgerBal, R.ChequeRecd, R.HoldValue, R.HoldAHC, R.TotalMgn, R.ShortSell,
           R.TotalM2M, R.NetFund, CASE WHEN R.TotalMgn + R.ShortSell <= 0 THEN 0 ELSE (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) END AS CoverPerc
    FROM dbo.DashClientRisk R
    WHERE (@LoginID = '' OR R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID))
      AND (@onofffilter <> 1 OR R.TurnOver > 0)
      AND ((@Percentage > 0 AND R.TotalMgn + R.ShortSell > 0 AND (R.LedgerBal + R.ChequeRecd + R.HoldAHC) * 100 / (R.TotalMgn + R.ShortSell) < @Percentage)
           OR (@amount > 0 AND -R.LedgerBal > @amount) OR (@Percentage <= 0 AND @amount <= 0))
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_DorlalixDualReportLowergrid') IS NOT NULL DROP PROCEDURE dbo.PROC_DorlalixDualReportLowergrid
GO
-- clsBusLogic.WelvinorAndDorlalixReports.GetDorlalixDualReq / GetDorlalixDualReqthread (mdlReq_Dorlalix): the open positions of the clients the
-- upper grid lists for the same filters.
CREATE PROCEDURE dbo.PROC_DorlalixDualReportLowergrid
    @LoginID varchar(20) = '',
    @Percentage float = 0,
    @amount int = 0,
    @onofffilter int = 0
AS
BEGIN
    SET NOCOUNT ON
    CREATE TABLE #Up (ClientCode varchar(20), ClientName varchar(100), BranchID varchar(20), LedgerBal float, ChequeRecd float, HoldValue float,
        HoldAHC float, TotalMgn float, ShortSell float, TotalM2M float, NetFund float, CoverPerc float)
    INSERT INTO #Up EXEC dbo.PROC_DorlalixDualReportuppergrid @LoginID, @Percentage, @amount, @onofffilter
    SELECT P.ClientCode, P.Segment, P.ScripName, P.BODQty, P.BuyQty, P.SellQty, P.NetQty, P.LTP, P.NetQty * P.LTP AS NetValue, P.M2M
    FROM dbo.DashPosition P WHERE P.NetQty <> 0 AND P.ClientCode IN (SELECT ClientCode FROM #Up)
    ORDER BY P.ClientCode, P.Segment, P.ScripName
    DROP TABLE #Up
END
GO
IF OBJECT_ID('dbo.PROC_DorlalixDualReportSMS') IS NOT NULL DROP PROCEDURE dbo.PROC_DorlalixDualReportSMS
GO
-- clsBusLogic.WelvinorAndDorlalixReports.setDorlalixDualReqsms (mdlReq_Dorlalix): marks a client of the dual report for an SMS.
CREATE PROCEDURE dbo.PROC_DorlalixDualReportSMS
    @LoginID varchar(20),
    @ClientCode varchar(20),
    @Type varchar(20),
    @Filter varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.DorlalixDualSMS (LoginID, ClientCode, Type, Filter) VALUES (@LoginID, @ClientCode, @Type, @Filter)
END
GO
IF OBJECT_ID('dbo.PROC_SaveChequeDetails') IS NOT NULL DROP PROCEDURE dbo.PROC_SaveChequeDetails
GO
-- clsBusLogic.M2MAndPortfolioReports.SaveChequedetails (mdlReq_Alvomex): records a cheque of a client.
CREATE PROCEDURE dbo.PROC_SaveChequeDetails
    @ClientCode varchar(20),
    @chqamount int,
    @chqno int,
    @chqdate varchar(20),
    @Nameofbank varchar(100),
    @REMARK varchar(200)
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.ChequeDetails (ClientCode, chqamount, chqno, chqdate, Nameofbank, REMARK)
    VALUES (@ClientCode, @chqamount, @chqno, @chqdate, @Nameofbank, @REMARK)
END
GO
IF OBJECT_ID('dbo.PROC_ChequeDetails') IS NOT NULL DROP PROCEDURE dbo.PROC_ChequeDetails
GO
-- clsBusLogic.M2MAndPortfolioReports.GetCheque (mdlReq_Alvomex GETCHEQUEREQUEST): the cheques recorded for the login's clients, newest first.
CREATE PROCEDURE dbo.PROC_ChequeDetails
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, chqamount, chqno, ISNULL(chqdate, '') AS chqdate, ISNULL(Nameofbank, '') AS Nameofbank, ISNULL(REMARK, '') AS REMARK
    FROM dbo.ChequeDetails
    WHERE @LoginID = '' OR ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID)
    ORDER BY EnteredOn DESC
END
GO
IF OBJECT_ID('dbo.Proc_StartStopSMS') IS NOT NULL DROP PROCEDURE dbo.Proc_StartStopSMS
GO
-- clsBusLogic.ArbitrageAndUtilityRequests.StartStopSms (mdlReq_EvdeRia): starts (@Flag 1) or stops (0) the SMS / e-mail job of an exchange.
CREATE PROCEDURE dbo.Proc_StartStopSMS
    @Exchange varchar(20),
    @Flag varchar(5)
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.SMSJobStatus WHERE Exchange = @Exchange
    INSERT INTO dbo.SMSJobStatus (Exchange, Enabled) VALUES (@Exchange, CASE WHEN @Flag = '0' THEN 0 ELSE 1 END)
END
GO
IF OBJECT_ID('dbo.Proc_CheckJobStatus') IS NOT NULL DROP PROCEDURE dbo.Proc_CheckJobStatus
GO
-- clsBusLogic.ArbitrageAndUtilityRequests.getJobStatus (mdlReq_EvdeRia GET_JOBSTATUS): whether the SMS / e-mail job of an exchange runs (a job
-- never switched runs).
CREATE PROCEDURE dbo.Proc_CheckJobStatus
    @Exchange varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ISNULL((SELECT Enabled FROM dbo.SMSJobStatus WHERE Exchange = @Exchange), 1) AS Enabled
END
GO
IF OBJECT_ID('dbo.Proc_SendSMS') IS NOT NULL DROP PROCEDURE dbo.Proc_SendSMS
GO
-- mdlReq_EvdeRia.ProcessSendsmsRequest (SEND_SMS, through SaveThruXML): queues the messages the client program sent.
CREATE PROCEDURE dbo.Proc_SendSMS
    @SendSMS nvarchar(max)
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.SMSOutbox (SendSMS) VALUES (@SendSMS)
END
GO
IF OBJECT_ID('dbo.PROC_DeleteMaalPhodoClients') IS NOT NULL DROP PROCEDURE dbo.PROC_DeleteMaalPhodoClients
GO
-- mdlReq_EvlaLia.ProcessClCdDetails (MaalPhodoClientList): empties the maal-phodo client list before the new one is
-- bulk copied.
CREATE PROCEDURE dbo.PROC_DeleteMaalPhodoClients
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.MaalPhodoClients
END
GO
IF OBJECT_ID('dbo.PROC_VelveFenPhodoBrClDetails') IS NOT NULL DROP PROCEDURE dbo.PROC_VelveFenPhodoBrClDetails
GO
-- clsBusLogic.OtherExchangesAndPhodo.VelveFenPhodoBrClDetails (mdlReq_EvlaLia): the clients in debit whose ledger has entries
-- @From to @To days old, with their branch.
CREATE PROCEDURE dbo.PROC_VelveFenPhodoBrClDetails
    @To int,
    @From int
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.BranchName FROM dbo.DashClientRisk R
    WHERE R.LedgerBal < 0 AND EXISTS (SELECT 1 FROM dbo.Ledger L WHERE L.ClientCode = R.ClientCode AND DATEDIFF(day, L.VoucherDate, GETDATE()) BETWEEN @From AND @To)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_VelveFenPhodoBrCl_T30_Details') IS NOT NULL DROP PROCEDURE dbo.PROC_VelveFenPhodoBrCl_T30_Details
GO
-- clsBusLogic.OtherExchangesAndPhodo.VelveFenPhodoBrCl_T30_Details (mdlReq_EvlaLia): the clients in debit whose ledger has entries older
-- than 30 days, with their branch.
CREATE PROCEDURE dbo.PROC_VelveFenPhodoBrCl_T30_Details
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.BranchName FROM dbo.DashClientRisk R
    WHERE R.LedgerBal < 0 AND EXISTS (SELECT 1 FROM dbo.Ledger L WHERE L.ClientCode = R.ClientCode AND DATEDIFF(day, L.VoucherDate, GETDATE()) > 30)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_VelveFenPhodoBrCl_T7_Details') IS NOT NULL DROP PROCEDURE dbo.PROC_VelveFenPhodoBrCl_T7_Details
GO
-- clsBusLogic.OtherExchangesAndPhodo.VelveFenPhodoBrCl_T7_Details (mdlReq_EvlaLia): the same for entries older than 7 days.
CREATE PROCEDURE dbo.PROC_VelveFenPhodoBrCl_T7_Details
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.BranchName FROM dbo.DashClientRisk R
    WHERE R.LedgerBal < 0 AND EXISTS (SELECT 1 FROM dbo.Ledger L WHERE L.ClientCode = R.ClientCode AND DATEDIFF(day, L.VoucherDate, GETDATE()) > 7)
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_dspPMLA') IS NOT NULL DROP PROCEDURE dbo.Proc_dspPMLA
GO
-- The default display procedure of the PMLA and dynamic reports (clsBusLogic.PledgeHistoryAndPMLA GetPMLA, .MenusAndDynamicReports GetDynamicReport, .TerminalAndReportTables
-- GetDtReportData, clsxAlert/clsxNotifier), which pass only the parameters it declares: the login's clients (one by
-- @ReportCode when it names a client) with the day's turnover against their ledger and holdings, largest first.
CREATE PROCEDURE dbo.Proc_dspPMLA
    @ReportCode varchar(20) = '',
    @LoginID varchar(20) = '',
    @amdFlag int = 0
AS
BEGIN
    SET NOCOUNT ON
    -- @amdFlag: the display is read only; an add / modify / delete flag selects no rows.
    SELECT R.ClientCode, R.ClientName, R.BranchID, R.TurnOver, R.LedgerBal, R.HoldValue,
           CASE WHEN R.LedgerBal + R.HoldValue <= 0 THEN 0 ELSE R.TurnOver / (R.LedgerBal + R.HoldValue) END AS TurnOverTimes
    FROM dbo.DashClientRisk R
    WHERE (@ReportCode = '' OR R.ClientCode = @ReportCode OR NOT EXISTS (SELECT 1 FROM dbo.CUSTOMERMASTER C WHERE C.ClientCode = @ReportCode))
      AND (@LoginID = '' OR R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginID))
    ORDER BY R.TurnOver DESC
END
GO
IF OBJECT_ID('dbo.Proc_PMLA1') IS NOT NULL DROP PROCEDURE dbo.Proc_PMLA1
GO
-- clsBusLogic.PledgeHistoryAndPMLA.GetPMLALower (mdlReq_Raldavel, RALDAVEL_POSITIONS_LOWER_REPORT): a client's day: its trades
-- (@ReportNo 1) or its positions (other numbers).
CREATE PROCEDURE dbo.Proc_PMLA1
    @clientcode varchar(20),
    @ReportNo int
AS
BEGIN
    SET NOCOUNT ON
    IF @ReportNo = 1
        SELECT T.Segment, T.ScripName, CASE WHEN T.BuySell = 1 THEN 'Buy' ELSE 'Sell' END AS BuySell, T.Qty, T.Rate, T.TradeValue, T.TradeTime
        FROM dbo.DashTrades T WHERE T.ClientCode = @clientcode ORDER BY T.TradeTime
    ELSE
        SELECT P.Segment, P.ScripName, P.BODQty, P.BuyQty, P.SellQty, P.NetQty, P.LTP, P.M2M
        FROM dbo.DashPosition P WHERE P.ClientCode = @clientcode ORDER BY P.Segment, P.ScripName
END
GO
IF OBJECT_ID('dbo.Proc_RaldavelNBFCReport') IS NOT NULL DROP PROCEDURE dbo.Proc_RaldavelNBFCReport
GO
-- clsBusLogic.PledgeHistoryAndPMLA.GetRaldavelNBFCReportUpper (mdlReq_Raldavel RALDAVEL_NBFC_REPORT): the login's clients funded against
-- their holdings (in debit): the debit, holdings before and after haircut, the cover (%) and the shortfall.
CREATE PROCEDURE dbo.Proc_RaldavelNBFCReport
    @Loginid varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT R.ClientCode, R.ClientName, R.BranchID, -R.LedgerBal AS Funding, R.HoldValue, R.HoldAHC,
           R.HoldAHC * 100 / -R.LedgerBal AS CoverPerc, CASE WHEN R.HoldAHC < -R.LedgerBal THEN -R.LedgerBal - R.HoldAHC ELSE 0 END AS Shortfall
    FROM dbo.DashClientRisk R
    WHERE R.LedgerBal < 0 AND (@Loginid = '' OR R.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @Loginid))
    ORDER BY R.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_RaldavelNBFCReport1') IS NOT NULL DROP PROCEDURE dbo.Proc_RaldavelNBFCReport1
GO
-- clsBusLogic.PledgeHistoryAndPMLA.GetRaldavelNBFCReportLower (mdlReq_Raldavel RALDAVEL_NBFC_REPORT_LOWER): the holdings of those clients.
CREATE PROCEDURE dbo.Proc_RaldavelNBFCReport1
    @LoginId varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT H.ClientCode, H.ScripName, H.TotalQty, H.Rate, H.TotalQty * H.Rate AS Value, H.Haircut, H.TotalQty * H.Rate * (100 - H.Haircut) / 100 AS ValueAHC
    FROM dbo.DashHolding H
    WHERE H.ClientCode IN (SELECT L.ClientCode FROM dbo.DashLedger L GROUP BY L.ClientCode HAVING SUM(L.LedgerBal) < 0)
      AND (@LoginId = '' OR H.ClientCode IN (SELECT ClientCode FROM dbo.DashLoginClients WHERE LoginID = @LoginId))
    ORDER BY H.ClientCode, H.ScripName
END
GO

IF OBJECT_ID('dbo.dorlalixdualreportclients') IS NOT NULL DROP TABLE dbo.dorlalixdualreportclients
GO
-- The clients the Dorlalix dual report follows (clsBusLogic.WelvinorAndDorlalixReports ResetDB empties it).
CREATE TABLE dbo.dorlalixdualreportclients (
    ClientCode varchar(20) NOT NULL,
    LoginID varchar(20) NULL
)
GO
