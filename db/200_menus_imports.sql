-- Procedures of the server's imports (issue 17): the trade files (004 clsReadTrdFile, clsTrades), the SPAN files
-- (SPAN.vb, SPANNEW.vb, SpanFile.vb, clsReadSpan), the scrip masters (006 cls*MasterUpdate) and the configured file
-- uploads (clsUploadFile, clsUploadData, frmFileImport, frmFileImport1, 003 clsFileImporter). Their tables are in
-- 001_tables.sql (see the list at its top); the ones only these procedures use are below.
-- Loaded by the SQL Server stand-in (stubs/SqlServer) at start, in file-name order, batch by batch (GO).

IF OBJECT_ID('dbo.TradeFileInfo') IS NOT NULL DROP TABLE dbo.TradeFileInfo
GO
-- Settings of the trade readers: the field of a trade file's line (0-based) that holds the scrip name, per eUploadType
-- (clsReadTrdFile ValidateTradeData checks the first line's against the scrip master); -1 checks nothing.
CREATE TABLE dbo.TradeFileInfo (
    UploadType int NOT NULL PRIMARY KEY,
    colNo int NOT NULL
)
GO
INSERT INTO dbo.TradeFileInfo (UploadType, colNo) VALUES (0, 2), (1, 3), (2, 3), (6, 3), (8, 4), (9, 3), (10, 3), (26, 3), (27, 4)
GO
IF OBJECT_ID('dbo.Orders') IS NOT NULL DROP TABLE dbo.Orders
GO
-- Orders read from the order files (NSE order log, MCX orders): one row per order line as the file gave it.
CREATE TABLE dbo.Orders (
    Seg int NOT NULL, OrderNo varchar(30) NULL, ClientCode varchar(20) NULL, Symbol varchar(50) NULL, BuySell char(1) NULL,
    Qty int NULL, Price float NULL, OrderTime varchar(30) NULL, Status varchar(20) NULL, UploadType int NULL,
    UploadedOn datetime NULL DEFAULT GETDATE()
)
GO

IF OBJECT_ID('dbo.Proc_MoveUploadedTrades') IS NOT NULL DROP PROCEDURE dbo.Proc_MoveUploadedTrades
GO
-- The body the trade upload procedures share: moves the rows of a trade staging table (@Source) into Trades. @Fields
-- lists the source's expressions for TradeNo, ClientCode, ScripCode ('' = from ScripMaster), Symbol, Series, InstType,
-- Expiry (text: 25DEC2026 or a date), StrikePrice, OptionType, BuySell (1/B buy), Qty, Rate, TradeTime, OrderNo,
-- TerminalID, DealerID; @Where filters the source. A trade already in Trades (segment, day, trade number, side) is
-- not added again (a file read again from its start).
CREATE PROCEDURE dbo.Proc_MoveUploadedTrades
    @Source varchar(100),
    @Seg int,
    @Exch varchar(2),
    @ExchType varchar(2),
    @UploadType int,
    @Fields varchar(2000),
    @Where varchar(500) = '1=1'
AS
BEGIN
    SET NOCOUNT ON
    CREATE TABLE #Up (TradeNo varchar(50), ClientCode varchar(50), ScripCode varchar(50), Symbol varchar(50), Series varchar(50),
        InstType varchar(50), ExpiryText varchar(50), StrikePrice varchar(50), OptionType varchar(50), BuySell varchar(50),
        Qty varchar(50), Rate varchar(50), TradeTime varchar(50), OrderNo varchar(50), TerminalID varchar(50), DealerID varchar(50))
    DECLARE @sql varchar(8000)
    SET @sql = 'INSERT INTO #Up SELECT ' + @Fields + ' FROM dbo.' + @Source + ' WHERE ' + @Where
    EXEC (@sql)
    DELETE FROM #Up WHERE LTRIM(RTRIM(ISNULL(ClientCode, ''))) = '' OR ISNULL(TradeTime, '') = ''
    CREATE TABLE #New (TradeDate datetime, TradeTime datetime, ClientCode varchar(20), ScripCode varchar(20), Symbol varchar(50),
        Series varchar(10), InstType varchar(10), Expiry int, StrikePrice float, OptionType varchar(2), BuySell char(1), Qty int,
        Rate float, TradeNo varchar(30), OrderNo varchar(30), TerminalID varchar(20), DealerID varchar(20))
    INSERT INTO #New
    SELECT CONVERT(date, CONVERT(datetime, TradeTime)), CONVERT(datetime, TradeTime), LTRIM(RTRIM(ClientCode)),
        NULLIF(LTRIM(RTRIM(ScripCode)), ''), LTRIM(RTRIM(Symbol)), ISNULL(LTRIM(RTRIM(Series)), ''), ISNULL(LTRIM(RTRIM(InstType)), ''),
        CASE WHEN LTRIM(ISNULL(ExpiryText, '')) = '' THEN 0
             WHEN LEN(ExpiryText) = 9 AND ISNUMERIC(LEFT(ExpiryText, 2)) = 1 AND ISNUMERIC(RIGHT(ExpiryText, 4)) = 1
                  THEN DATEDIFF(second, '1980-01-01', CONVERT(datetime, LEFT(ExpiryText, 2) + ' ' + SUBSTRING(ExpiryText, 3, 3) + ' ' + RIGHT(ExpiryText, 4), 106))
             ELSE DATEDIFF(second, '1980-01-01', CONVERT(datetime, ExpiryText)) END,
        CASE WHEN ISNUMERIC(StrikePrice) = 1 THEN CONVERT(float, StrikePrice) ELSE 0 END,
        CASE WHEN UPPER(LTRIM(RTRIM(OptionType))) IN ('CE', 'PE', 'CA', 'PA') THEN UPPER(LTRIM(RTRIM(OptionType))) ELSE '' END,
        CASE WHEN UPPER(LTRIM(RTRIM(BuySell))) IN ('1', 'B', 'BUY') THEN 'B' ELSE 'S' END,
        CONVERT(int, CONVERT(float, Qty)), CONVERT(float, Rate), LTRIM(RTRIM(TradeNo)), LTRIM(RTRIM(OrderNo)),
        LTRIM(RTRIM(TerminalID)), LTRIM(RTRIM(DealerID))
    FROM #Up
    INSERT INTO dbo.Trades (Seg, Exch, ExchType, TradeDate, TradeTime, ClientCode, BranchID, ScripCode, Symbol, Series, InstType,
        Expiry, StrikePrice, OptionType, BuySell, Qty, Rate, Value, TradeNo, OrderNo, TerminalID, DealerID, UploadType)
    SELECT @Seg, @Exch, @ExchType, N.TradeDate, N.TradeTime, N.ClientCode, C.BranchID, N.ScripCode, N.Symbol, N.Series, N.InstType,
        N.Expiry, N.StrikePrice, N.OptionType, N.BuySell, N.Qty, N.Rate, N.Qty * N.Rate, N.TradeNo, N.OrderNo, N.TerminalID,
        N.DealerID, @UploadType
    FROM #New N LEFT JOIN dbo.CUSTOMERMASTER C ON C.ClientCode = N.ClientCode
    WHERE NOT EXISTS (SELECT 1 FROM dbo.Trades T WHERE T.Seg = @Seg AND T.TradeDate = N.TradeDate AND T.TradeNo = N.TradeNo
        AND T.BuySell = N.BuySell AND T.UploadType = @UploadType)
    -- The scrip's code from the scrip master: cash by name and series, derivatives by name, expiry day, strike and type.
    UPDATE T SET ScripCode = CONVERT(varchar(20), S.ScripCode)
    FROM dbo.Trades T INNER JOIN dbo.ScripMaster S ON S.Exch = T.Exch AND S.ExchType = T.ExchType AND S.Name = T.Symbol
    WHERE T.ScripCode IS NULL AND T.Seg = @Seg
      AND ((T.Expiry = 0 AND ISNULL(S.Series, '') = T.Series)
        OR (T.Expiry <> 0 AND DATEDIFF(day, dbo.ntod(S.Expiry), dbo.ntod(T.Expiry)) = 0 AND ISNULL(S.CPType, '') = T.OptionType
            AND ISNULL(S.StrikeRate, 0) = T.StrikePrice))
    UPDATE dbo.Trades SET ScripCode = Symbol WHERE ScripCode IS NULL AND Seg = @Seg
    DROP TABLE #Up
    DROP TABLE #New
END
GO
IF OBJECT_ID('dbo.Proc_TradeNSEUpload') IS NOT NULL DROP PROCEDURE dbo.Proc_TradeNSEUpload
GO
-- NSE cash trades (clsReadTrdFile NSE, clsTrades NCash): into Trades.
CREATE PROCEDURE dbo.Proc_TradeNSEUpload
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_MoveUploadedTrades 'TradeNSEUpload', 0, 'N', 'C', 0,
        'TradeNo, TradersAccNo, '''', ScripID, Series, '''', '''', ''0'', '''', BuySell, TradeQty, TrdPrice, TradeTime, OrderNo, UserId, CTCLID'
END
GO
IF OBJECT_ID('dbo.Proc_TradeNSEFNOProUpload') IS NOT NULL DROP PROCEDURE dbo.Proc_TradeNSEFNOProUpload
GO
-- NSE F&O pro trades (ProClient 2) of clsReadTrdFile NSECDSBC / clsTrades, under the dealer's user id: into Trades.
CREATE PROCEDURE dbo.Proc_TradeNSEFNOProUpload
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_MoveUploadedTrades 'TradeNSEFNOProUpload', 2, 'N', 'D', 6,
        'TradeNo, UserId, '''', ScripID, '''', InstType, Expiry, StrikePrice, OptType, BuySell, TradeQty, TrdPrice, TradeTime, OrderNo, UserId, CTCLID', 'ProClient = ''2'''
END
GO
IF OBJECT_ID('dbo.Proc_TradeNSECurrupload') IS NOT NULL DROP PROCEDURE dbo.Proc_TradeNSECurrupload
GO
-- NSE currency trades (clsReadTrdFile CurrNSE, clsTrades), the NSE F&O layout: into Trades.
CREATE PROCEDURE dbo.Proc_TradeNSECurrupload
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_MoveUploadedTrades 'TradeNSECurrupload', 3, 'N', 'U', 2,
        'TradeNo, TradersAccNo, '''', ScripID, '''', InstType, Expiry, StrikePrice, OptType, BuySell, TradeQty, TrdPrice, TradeTime, OrderNo, UserId, CTCLID'
END
GO
IF OBJECT_ID('dbo.Proc_TradeNseCommUpload') IS NOT NULL DROP PROCEDURE dbo.Proc_TradeNseCommUpload
GO
-- NSE commodity trades (clsReadTrdFile NseComm), the NSE F&O layout: into Trades.
CREATE PROCEDURE dbo.Proc_TradeNseCommUpload
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_MoveUploadedTrades 'TradeNseCommUpload', 17, 'N', 'M', 26,
        'TradeNo, TradersAccNo, '''', ScripID, '''', InstType, Expiry, StrikePrice, OptType, BuySell, TradeQty, TrdPrice, TradeTime, OrderNo, UserId, CTCLID'
END
GO
IF OBJECT_ID('dbo.Proc_TradesMCXUpload') IS NOT NULL DROP PROCEDURE dbo.Proc_TradesMCXUpload
GO
-- MCX commodity trades (clsReadTrdFile MCX, clsTrades), the MCX layout: scrip in field 4, client 19, time 24: into Trades.
CREATE PROCEDURE dbo.Proc_TradesMCXUpload
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_MoveUploadedTrades 'TradesMCXUpload', 4, 'M', 'M', 8,
        'Col0, Col19, '''', Col4, '''', Col3, Col5, Col7, Col8, Col15, Col16, Col17, Col24, Col26, Col13, '''''
END
GO
IF OBJECT_ID('dbo.Proc_TradesMCXCurrUpload') IS NOT NULL DROP PROCEDURE dbo.Proc_TradesMCXCurrUpload
GO
-- MCX-SX currency trades (clsReadTrdFile MCXSXOTCCurr, clsTrades), the MCX layout: scrip in field 4, client 19, time 24: into Trades.
CREATE PROCEDURE dbo.Proc_TradesMCXCurrUpload
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_MoveUploadedTrades 'TradesMCXCurrUpload', 5, 'M', 'U', 5,
        'Col0, Col19, '''', Col4, '''', Col3, Col5, Col7, Col8, Col15, Col16, Col17, Col24, Col26, Col13, '''''
END
GO
IF OBJECT_ID('dbo.Proc_TradeMCXSXCashUpload') IS NOT NULL DROP PROCEDURE dbo.Proc_TradeMCXSXCashUpload
GO
-- MCX-SX cash trades (clsReadTrdFile MCXSXTN), the MCX layout: scrip in field 4, client 19, time 24: into Trades.
CREATE PROCEDURE dbo.Proc_TradeMCXSXCashUpload
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_MoveUploadedTrades 'TradeMCXSXCashUpload', 13, 'M', 'C', 18,
        'Col0, Col19, '''', Col4, '''', Col3, Col5, Col7, Col8, Col15, Col16, Col17, Col24, Col26, Col13, '''''
END
GO
IF OBJECT_ID('dbo.Proc_TRADEMCXSXFOUPLOADuploadnew') IS NOT NULL DROP PROCEDURE dbo.Proc_TRADEMCXSXFOUPLOADuploadnew
GO
-- MCX-SX F&O trades (clsReadTrdFile MCXSXTD), the MCX layout: scrip in field 4, client 19, time 24: into Trades.
CREATE PROCEDURE dbo.Proc_TRADEMCXSXFOUPLOADuploadnew
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_MoveUploadedTrades 'TRADEMCXSXFOUPLOAD', 14, 'M', 'D', 19,
        'Col0, Col19, '''', Col4, '''', Col3, Col5, Col7, Col8, Col15, Col16, Col17, Col24, Col26, Col13, '''''
END
GO
IF OBJECT_ID('dbo.Proc_TradeBseCommUpload') IS NOT NULL DROP PROCEDURE dbo.Proc_TradeBseCommUpload
GO
-- BSE commodity trades (clsReadTrdFile BseComm), the MCX layout: scrip in field 4, client 19, time 24: into Trades.
CREATE PROCEDURE dbo.Proc_TradeBseCommUpload
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_MoveUploadedTrades 'TradeBseCommUpload', 18, 'B', 'M', 27,
        'Col0, Col19, '''', Col4, '''', Col3, Col5, Col7, Col8, Col15, Col16, Col17, Col24, Col26, Col13, '''''
END
GO
IF OBJECT_ID('dbo.Proc_TradesNSELSpotUpload') IS NOT NULL DROP PROCEDURE dbo.Proc_TradesNSELSpotUpload
GO
-- NSEL spot trades (clsReadTrdFile NSELSPOT), the MCX layout: scrip in field 4, client 19, time 24: into Trades.
CREATE PROCEDURE dbo.Proc_TradesNSELSpotUpload
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_MoveUploadedTrades 'TradesNSELSpotUpload', 10, 'N', 'S', 14,
        'Col0, Col19, '''', Col4, '''', Col3, Col5, Col7, Col8, Col15, Col16, Col17, Col24, Col26, Col13, '''''
END
GO
IF OBJECT_ID('dbo.Proc_TradesNCDEXUpload') IS NOT NULL DROP PROCEDURE dbo.Proc_TradesNCDEXUpload
GO
-- NCDEX trades (clsReadTrdFile NCDEX, clsTrades; fields split on |): into Trades.
CREATE PROCEDURE dbo.Proc_TradesNCDEXUpload
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_MoveUploadedTrades 'TradesNCDEXUpload', 6, 'N', 'X', 9,
        'Col0, Col17, '''', Col3, '''', Col2, Col4, Col5, Col6, Col13, Col14, Col15, Col21, Col23, Col11, '''''
END
GO
IF OBJECT_ID('dbo.Proc_TradeBSENewUpload') IS NOT NULL DROP PROCEDURE dbo.Proc_TradeBSENewUpload
GO
-- BSE cash trades (clsReadTrdFile BSE; fields split on |, the scrip code in the file): into Trades.
CREATE PROCEDURE dbo.Proc_TradeBSENewUpload
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_MoveUploadedTrades 'TradeBSENewUpload', 1, 'B', 'C', 10,
        'Col14, Col10, Col2, Col3, '''', '''', '''', ''0'', '''', Col13, Col5, Col4, Col9 + '' '' + Col8, Col11, Col1, '''''
END
GO
IF OBJECT_ID('dbo.PROC_TradeBSEFNOCSVUpload') IS NOT NULL DROP PROCEDURE dbo.PROC_TradeBSEFNOCSVUpload
GO
-- BSE F&O trades (clsReadTrdFile BSEFO; the client in field 35, else 36): into Trades.
CREATE PROCEDURE dbo.PROC_TradeBSEFNOCSVUpload
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_MoveUploadedTrades 'TradeBSEFNOCSVUpload', 8, 'B', 'D', 11,
        'Col8, CASE WHEN ISNULL(Col35, '''') <> '''' THEN Col35 ELSE Col36 END, '''', Col7, '''', Col5, Col9, Col11, Col10, Col22, Col21, Col23, Col1, Col27, Col2, '''''
END
GO
IF OBJECT_ID('dbo.PROC_TradeBSECurrCSVUpload') IS NOT NULL DROP PROCEDURE dbo.PROC_TradeBSECurrCSVUpload
GO
-- BSE currency trades (clsReadTrdFile BSECD; the client in field 34, else 35): into Trades.
CREATE PROCEDURE dbo.PROC_TradeBSECurrCSVUpload
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_MoveUploadedTrades 'TradeBSECurrCSVUpload', 16, 'B', 'U', 16,
        'Col6, CASE WHEN ISNULL(Col34, '''') <> '''' THEN Col34 ELSE Col35 END, '''', Col5, '''', Col4, Col7, Col9, Col8, Col21, Col20, Col22, Col1, Col26, Col2, '''''
END
GO
IF OBJECT_ID('dbo.Proc_TradesICEXUpload') IS NOT NULL DROP PROCEDURE dbo.Proc_TradesICEXUpload
GO
-- ICEX trades (clsReadTrdFile ICEX; date yyyyMMdd in field 3): into Trades.
CREATE PROCEDURE dbo.Proc_TradesICEXUpload
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_MoveUploadedTrades 'TradesICEXUpload', 7, 'I', 'M', 13,
        'Col0, Col10, '''', Col5, '''', '''', Col6, ''0'', '''', Col7, Col8, Col9, Col3 + '' '' + Col4, Col1, Col2, '''''
END
GO
IF OBJECT_ID('dbo.PROC_TradesDGCXUpload') IS NOT NULL DROP PROCEDURE dbo.PROC_TradesDGCXUpload
GO
-- DGCX trades (clsReadTrdFile DGCX; scrip in field 3, client 17, time 23): into Trades.
CREATE PROCEDURE dbo.PROC_TradesDGCXUpload
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_MoveUploadedTrades 'TradesDGCXUpload', 15, 'DG', 'G', 20,
        'Col0, Col17, '''', Col3, '''', Col2, Col4, Col5, Col6, Col13, Col14, Col15, Col23, Col24, Col11, '''''
END
GO
IF OBJECT_ID('dbo.PROC_TradesIPSTAUpload') IS NOT NULL DROP PROCEDURE dbo.PROC_TradesIPSTAUpload
GO
-- IPSTA trades (clsReadTrdFile IPSTA; scrip in field 3, client 17, time 23): into Trades.
CREATE PROCEDURE dbo.PROC_TradesIPSTAUpload
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_MoveUploadedTrades 'TradesIPSTAUpload', 20, 'IP', 'I', 21,
        'Col0, Col17, '''', Col3, '''', Col2, Col4, Col5, Col6, Col13, Col14, Col15, Col23, Col24, Col11, '''''
END
GO
IF OBJECT_ID('dbo.Proc_TradeSLBMUpload') IS NOT NULL DROP PROCEDURE dbo.Proc_TradeSLBMUpload
GO
-- NSE SLBM trades (clsReadTrdFile SLBM; the NSE cash layout, time in field 20): into Trades.
CREATE PROCEDURE dbo.Proc_TradeSLBMUpload
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_MoveUploadedTrades 'TradeSLBMUpload', 0, 'N', 'L', 22,
        'Col0, Col14, '''', Col2, Col3, '''', '''', ''0'', '''', Col10, Col11, Col12, Col20, Col21, Col8, Col24'
END
GO
IF OBJECT_ID('dbo.Proc_TradeMCXNewUpload') IS NOT NULL DROP PROCEDURE dbo.Proc_TradeMCXNewUpload
GO
-- MCX give-up (GURU) trades (clsReadTrdFile MCXGURU; scrip in field 5, client 3): into Trades.
CREATE PROCEDURE dbo.Proc_TradeMCXNewUpload
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_MoveUploadedTrades 'TradeMCXNewUpload', 4, 'M', 'M', 23,
        'Col0, Col3, '''', Col5, '''', Col4, Col6, Col8, Col7, Col9, Col11, Col15, Col19, '''', Col2, '''''
END
GO
IF OBJECT_ID('dbo.Proc_NCMETradesUpload') IS NOT NULL DROP PROCEDURE dbo.Proc_NCMETradesUpload
GO
-- NCME trades (clsReadTrdFile NCME; fields split on |): into Trades.
CREATE PROCEDURE dbo.Proc_NCMETradesUpload
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_MoveUploadedTrades 'NCMETradesUpload', 11, 'NC', 'M', 15,
        'Col0, Col12, '''', Col3, '''', Col2, Col4, Col5, Col6, Col8, Col9, Col10, Col15, Col16, Col11, '''''
END
GO
IF OBJECT_ID('dbo.Proc_TradeNSEFNOUpload') IS NOT NULL DROP PROCEDURE dbo.Proc_TradeNSEFNOUpload
GO
-- NSE F&O trades (clsReadTrdFile NFO and NSECDSBC, clsTrades NDeriv), the NSE F&O layout: the client trades (not
-- ProClient 2) into Trades. A modified trade (TradeStatus 12) moves its trade to the new client; TradeNseFNOOrder keeps
-- every row with the trade's first client (OrgClCd), which clsReadTrdFile reads back. Returns the clients traded and
-- the login of their branch (ClientCode, Loginid: the TORTAZO alert).
CREATE PROCEDURE dbo.Proc_TradeNSEFNOUpload
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.TradeNseFNOOrder (TradeNo, TradeStatus, ScripID, TradersAccNo, OrgClCd, TradeTime)
    SELECT U.TradeNo, U.TradeStatus, U.ScripID, U.TradersAccNo,
        COALESCE((SELECT MAX(O.TradersAccNo) FROM dbo.TradeNseFNOOrder O WHERE O.TradeNo = U.TradeNo AND O.TradeStatus = '11'),
                 (SELECT MAX(V.TradersAccNo) FROM dbo.TradeNSEFNOUpload V WHERE V.TradeNo = U.TradeNo AND V.TradeStatus = '11'),
                 U.TradersAccNo), U.TradeTime
    FROM dbo.TradeNSEFNOUpload U
    EXEC dbo.Proc_MoveUploadedTrades 'TradeNSEFNOUpload', 2, 'N', 'D', 1,
        'TradeNo, TradersAccNo, '''', ScripID, '''', InstType, Expiry, StrikePrice, OptType, BuySell, TradeQty, TrdPrice, TradeTime, OrderNo, UserId, CTCLID',
        'ISNULL(ProClient, '''') <> ''2'' AND ISNULL(TradeStatus, '''') <> ''12'''
    UPDATE T SET ClientCode = LTRIM(RTRIM(U.TradersAccNo))
    FROM dbo.Trades T INNER JOIN dbo.TradeNSEFNOUpload U ON T.TradeNo = LTRIM(RTRIM(U.TradeNo))
        AND T.BuySell = CASE WHEN LTRIM(RTRIM(U.BuySell)) IN ('1', 'B') THEN 'B' ELSE 'S' END
    WHERE U.TradeStatus = '12' AND T.Seg = 2 AND T.UploadType = 1
    SELECT DISTINCT LTRIM(RTRIM(U.TradersAccNo)) ClientCode, L.LoginID Loginid
    FROM dbo.TradeNSEFNOUpload U
        LEFT JOIN dbo.CUSTOMERMASTER C ON C.ClientCode = LTRIM(RTRIM(U.TradersAccNo))
        LEFT JOIN dbo.LoginMaster L ON L.BranchID = C.BranchID
    WHERE ISNULL(U.TradersAccNo, '') <> ''
END
GO
IF OBJECT_ID('dbo.Proc_ODINBSETradeUPloadNew') IS NOT NULL DROP PROCEDURE dbo.Proc_ODINBSETradeUPloadNew
GO
-- ODIN BSE trades (clsReadTrdFile ODINBSE; fields split on |, the table is never emptied by the reader): into Trades,
-- then the rows taken leave ODINBSETrade.
CREATE PROCEDURE dbo.Proc_ODINBSETradeUPloadNew
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_MoveUploadedTrades 'ODINBSETrade', 1, 'B', 'C', 17,
        'Col1, Col14, Col2, Col3, '''', '''', '''', ''0'', '''', Col12, Col4, Col5, Col11, Col16, Col6, '''''
    DELETE FROM dbo.ODINBSETrade
END
GO
IF OBJECT_ID('dbo.Proc_OrderUpload') IS NOT NULL DROP PROCEDURE dbo.Proc_OrderUpload
GO
-- The NSE order log (clsReadTrdFile OrderData, clsTrades NOrder): each line into Orders.
CREATE PROCEDURE dbo.Proc_OrderUpload
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.Orders (Seg, OrderNo, ClientCode, Symbol, BuySell, Qty, Price, OrderTime, Status, UploadType)
    SELECT 0, LTRIM(RTRIM(Col0)), LTRIM(RTRIM(Col33)), LTRIM(RTRIM(Col7)), CASE WHEN Col8 IN ('1', 'B') THEN 'B' ELSE 'S' END,
        CASE WHEN ISNUMERIC(Col3) = 1 THEN CONVERT(int, Col3) ELSE 0 END, CASE WHEN ISNUMERIC(Col4) = 1 THEN CONVERT(float, Col4) ELSE 0 END,
        Col31, Col1, 12
    FROM dbo.OrderDataUpload
    WHERE ISNULL(Col0, '') <> ''
END
GO
IF OBJECT_ID('dbo.Proc_MCXOrderUPloadNew') IS NOT NULL DROP PROCEDURE dbo.Proc_MCXOrderUPloadNew
GO
-- MCX orders (clsReadTrdFile MCXORDER; the reader never empties MCXOrder): into Orders, then out of MCXOrder.
CREATE PROCEDURE dbo.Proc_MCXOrderUPloadNew
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.Orders (Seg, OrderNo, ClientCode, Symbol, BuySell, Qty, Price, OrderTime, Status, UploadType)
    SELECT 4, LTRIM(RTRIM(Col0)), LTRIM(RTRIM(Col26)), LTRIM(RTRIM(Col9)), CASE WHEN Col1 IN ('1', 'B') THEN 'B' ELSE 'S' END,
        CASE WHEN ISNUMERIC(Col2) = 1 THEN CONVERT(int, Col2) ELSE 0 END, CASE WHEN ISNUMERIC(Col3) = 1 THEN CONVERT(float, Col3) ELSE 0 END,
        Col30, Col4, 51
    FROM dbo.MCXOrder
    WHERE ISNULL(Col0, '') <> ''
    DELETE FROM dbo.MCXOrder
END
GO
IF OBJECT_ID('dbo.Proc_TradeMCXOIAlertsUpload') IS NOT NULL DROP PROCEDURE dbo.Proc_TradeMCXOIAlertsUpload
GO
-- MCX open-interest alerts (clsReadTrdFile MCXOIALerts): each line an alert for the head-office users (AlertMessages).
CREATE PROCEDURE dbo.Proc_TradeMCXOIAlertsUpload
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.AlertMessages (AlertHeader, Code, AlertTime)
    SELECT 'MCX OI Alert', LEFT(LTRIM(RTRIM(ISNULL(Col2, ''))) + ' ' + LTRIM(RTRIM(ISNULL(Col14, ''))), 300),
        DATEDIFF(second, '1980-01-01', GETDATE())
    FROM dbo.TradeMCXOIAlertsUpload
    WHERE ISNULL(Col0, '') <> ''
END
GO
IF OBJECT_ID('dbo.Proc_TradeMCXMAAlertsUpload') IS NOT NULL DROP PROCEDURE dbo.Proc_TradeMCXMAAlertsUpload
GO
-- MCX market alerts (clsReadTrdFile MCXMAAlerts): each line an alert for the head-office users (AlertMessages).
CREATE PROCEDURE dbo.Proc_TradeMCXMAAlertsUpload
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.AlertMessages (AlertHeader, Code, AlertTime)
    SELECT 'MCX Market Alert', LEFT(LTRIM(RTRIM(ISNULL(Col2, ''))) + ' ' + LTRIM(RTRIM(ISNULL(Col5, ''))) + ' ' + LTRIM(RTRIM(ISNULL(Col6, ''))), 300),
        DATEDIFF(second, '1980-01-01', GETDATE())
    FROM dbo.TradeMCXMAAlertsUpload
    WHERE ISNULL(Col0, '') <> ''
END
GO
IF OBJECT_ID('dbo.Proc_getTrdInfo') IS NOT NULL DROP PROCEDURE dbo.Proc_getTrdInfo
GO
-- clsReadTrdFile ValidateTradeData: per eUploadType the field holding the scrip name (UploadType, colNo).
CREATE PROCEDURE dbo.Proc_getTrdInfo
AS
BEGIN
    SET NOCOUNT ON
    SELECT UploadType, colNo FROM dbo.TradeFileInfo WITH (NOLOCK) ORDER BY UploadType
END
GO
IF OBJECT_ID('dbo.Proc_ValidScrip') IS NOT NULL DROP PROCEDURE dbo.Proc_ValidScrip
GO
-- clsReadTrdFile ValidateTradeData: Status 'Y' when the first line's scrip is in the scrip master of the file's
-- exchange (MCX files: ScripMasterMCX, NCDEX: ScripMasterNCDEX, else ScripMaster), else 'N'.
CREATE PROCEDURE dbo.Proc_ValidScrip
    @ScripName varchar(50),
    @UploadType int
AS
BEGIN
    SET NOCOUNT ON
    SELECT CASE WHEN (@UploadType IN (3, 5, 8, 23) AND EXISTS (SELECT 1 FROM dbo.ScripMasterMCX WHERE Name = LTRIM(RTRIM(@ScripName))))
                  OR (@UploadType IN (4, 9) AND EXISTS (SELECT 1 FROM dbo.ScripMasterNCDEX WHERE Name = LTRIM(RTRIM(@ScripName))))
                  OR (@UploadType NOT IN (3, 4, 5, 8, 9, 23) AND EXISTS (SELECT 1 FROM dbo.ScripMaster WHERE Name = LTRIM(RTRIM(@ScripName))))
                THEN 'Y' ELSE 'N' END Status
END
GO
