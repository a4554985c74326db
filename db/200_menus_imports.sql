-- Procedures of the server's imports: the trade files (xHawkEyeServer clsReadTrdFile, clsTrades), the SPAN files
-- (SPAN.vb, SPANNEW.vb, SpanFile.vb, clsReadSpan), the scrip masters (MasterUpdates cls*MasterUpdate) and the configured file
-- uploads (clsUploadFile, clsUploadData, frmFileImport, frmFileImport1, AutoDownload clsFileImporter). Their tables are in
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
INSERT INTO dbo.TradeFileInfo (UploadType, colNo) VALUES (0, 2), (1, 3), (2, 3), (5, 4), (6, 3), (8, 4), (9, 3), (10, 3), (11, 7), (12, -1),
    (13, -1), (14, 4), (15, -1), (16, 5), (17, 3), (18, 4), (19, 4), (20, 3), (21, 3), (22, 2), (23, 5), (24, -1), (25, -1),
    (26, 3), (27, 4), (51, -1)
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

IF OBJECT_ID('dbo.ExpiryN') IS NOT NULL DROP FUNCTION dbo.ExpiryN
GO
-- An expiry as a file gives it, as a D2N time (seconds from 1980-01-01): '' or 0 none (0); a number other than 8
-- digits already seconds from 1980 (NSE contract files); 8 digits yyyyMMdd or ddMMyyyy; 25DEC2026; else a date text.
CREATE FUNCTION dbo.ExpiryN (@s varchar(50))
RETURNS int
AS
BEGIN
    SET @s = LTRIM(RTRIM(ISNULL(@s, '')))
    IF @s = '' OR @s = '0' RETURN 0
    IF ISNUMERIC(@s) = 1 AND LEN(@s) <> 8 RETURN CONVERT(int, CONVERT(float, @s))
    IF ISNUMERIC(@s) = 1 AND LEFT(@s, 2) IN ('19', '20') RETURN DATEDIFF(second, '1980-01-01', CONVERT(datetime, @s, 112))
    IF ISNUMERIC(@s) = 1 RETURN DATEDIFF(second, '1980-01-01', CONVERT(datetime, RIGHT(@s, 4) + '-' + SUBSTRING(@s, 3, 2) + '-' + LEFT(@s, 2), 23))
    IF LEN(@s) = 9 AND ISNUMERIC(LEFT(@s, 2)) = 1
        RETURN DATEDIFF(second, '1980-01-01', CONVERT(datetime, LEFT(@s, 2) + ' ' + SUBSTRING(@s, 3, 3) + ' ' + RIGHT(@s, 4), 106))
    RETURN DATEDIFF(second, '1980-01-01', CONVERT(datetime, @s))
END
GO
IF OBJECT_ID('dbo.Proc_MoveUploadedTrades') IS NOT NULL DROP PROCEDURE dbo.Proc_MoveUploadedTrades
GO
-- The body the trade upload procedures share: moves the rows of a trade staging table (@Source) into Trades. @Fields
-- lists the source's expressions for TradeNo, ClientCode, ScripCode ('' = from ScripMaster), Symbol, Series, InstType,
-- Expiry (as the file writes it, dbo.ExpiryN), StrikePrice, OptionType, BuySell (1/B buy), Qty, Rate, TradeTime, OrderNo,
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
        dbo.ExpiryN(ExpiryText),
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
    EXEC dbo.Proc_MoveUploadedTrades 'TradeNSEUpload', 0, 'N', 'C', 0,
        'TradeNo, TradersAccNo, '''', ScripID, Series, '''', '''', ''0'', '''', BuySell, TradeQty, TrdPrice, TradeTime, OrderNo, UserId, CTCLID'
GO
IF OBJECT_ID('dbo.Proc_TradeNSEFNOProUpload') IS NOT NULL DROP PROCEDURE dbo.Proc_TradeNSEFNOProUpload
GO
-- NSE F&O pro trades (ProClient 2) of clsReadTrdFile NSECDSBC / clsTrades, under the dealer's user id: into Trades.
CREATE PROCEDURE dbo.Proc_TradeNSEFNOProUpload
AS
    EXEC dbo.Proc_MoveUploadedTrades 'TradeNSEFNOProUpload', 2, 'N', 'D', 6,
        'TradeNo, UserId, '''', ScripID, '''', InstType, Expiry, StrikePrice, OptType, BuySell, TradeQty, TrdPrice, TradeTime, OrderNo, UserId, CTCLID', 'ProClient = ''2'''
GO
IF OBJECT_ID('dbo.Proc_TradeNSECurrupload') IS NOT NULL DROP PROCEDURE dbo.Proc_TradeNSECurrupload
GO
-- NSE currency trades (clsReadTrdFile CurrNSE, clsTrades), the NSE F&O layout: into Trades.
CREATE PROCEDURE dbo.Proc_TradeNSECurrupload
AS
    EXEC dbo.Proc_MoveUploadedTrades 'TradeNSECurrupload', 3, 'N', 'U', 2,
        'TradeNo, TradersAccNo, '''', ScripID, '''', InstType, Expiry, StrikePrice, OptType, BuySell, TradeQty, TrdPrice, TradeTime, OrderNo, UserId, CTCLID'
GO
IF OBJECT_ID('dbo.Proc_TradeNseCommUpload') IS NOT NULL DROP PROCEDURE dbo.Proc_TradeNseCommUpload
GO
-- NSE commodity trades (clsReadTrdFile NseComm), the NSE F&O layout: into Trades.
CREATE PROCEDURE dbo.Proc_TradeNseCommUpload
AS
    EXEC dbo.Proc_MoveUploadedTrades 'TradeNseCommUpload', 17, 'N', 'G', 26,
        'TradeNo, TradersAccNo, '''', ScripID, '''', InstType, Expiry, StrikePrice, OptType, BuySell, TradeQty, TrdPrice, TradeTime, OrderNo, UserId, CTCLID'
GO
IF OBJECT_ID('dbo.Proc_TradesMCXUpload') IS NOT NULL DROP PROCEDURE dbo.Proc_TradesMCXUpload
GO
-- MCX commodity trades (clsReadTrdFile MCX, clsTrades), the MCX layout: scrip in field 4, client 19, time 24: into Trades.
CREATE PROCEDURE dbo.Proc_TradesMCXUpload
AS
    EXEC dbo.Proc_MoveUploadedTrades 'TradesMCXUpload', 4, 'M', 'M', 8,
        'Col0, Col19, '''', Col4, '''', Col3, Col5, Col7, Col8, Col15, Col16, Col17, Col24, Col26, Col13, '''''
GO
IF OBJECT_ID('dbo.Proc_TradesMCXCurrUpload') IS NOT NULL DROP PROCEDURE dbo.Proc_TradesMCXCurrUpload
GO
-- MCX-SX currency trades (clsReadTrdFile MCXSXOTCCurr, clsTrades), the MCX layout: scrip in field 4, client 19, time 24: into Trades.
CREATE PROCEDURE dbo.Proc_TradesMCXCurrUpload
AS
    EXEC dbo.Proc_MoveUploadedTrades 'TradesMCXCurrUpload', 5, 'M', 'U', 5,
        'Col0, Col19, '''', Col4, '''', Col3, Col5, Col7, Col8, Col15, Col16, Col17, Col24, Col26, Col13, '''''
GO
IF OBJECT_ID('dbo.Proc_TradeMCXSXCashUpload') IS NOT NULL DROP PROCEDURE dbo.Proc_TradeMCXSXCashUpload
GO
-- MCX-SX cash trades (clsReadTrdFile MCXSXTN), the MCX layout: scrip in field 4, client 19, time 24: into Trades.
CREATE PROCEDURE dbo.Proc_TradeMCXSXCashUpload
AS
    EXEC dbo.Proc_MoveUploadedTrades 'TradeMCXSXCashUpload', 13, 'M', 'C', 18,
        'Col0, Col19, '''', Col4, '''', Col3, Col5, Col7, Col8, Col15, Col16, Col17, Col24, Col26, Col13, '''''
GO
IF OBJECT_ID('dbo.Proc_TRADEMCXSXFOUPLOADuploadnew') IS NOT NULL DROP PROCEDURE dbo.Proc_TRADEMCXSXFOUPLOADuploadnew
GO
-- MCX-SX F&O trades (clsReadTrdFile MCXSXTD), the MCX layout: scrip in field 4, client 19, time 24: into Trades.
CREATE PROCEDURE dbo.Proc_TRADEMCXSXFOUPLOADuploadnew
AS
    EXEC dbo.Proc_MoveUploadedTrades 'TRADEMCXSXFOUPLOAD', 14, 'M', 'D', 19,
        'Col0, Col19, '''', Col4, '''', Col3, Col5, Col7, Col8, Col15, Col16, Col17, Col24, Col26, Col13, '''''
GO
IF OBJECT_ID('dbo.Proc_TradeBseCommUpload') IS NOT NULL DROP PROCEDURE dbo.Proc_TradeBseCommUpload
GO
-- BSE commodity trades (clsReadTrdFile BseComm), the MCX layout: scrip in field 4, client 19, time 24: into Trades.
CREATE PROCEDURE dbo.Proc_TradeBseCommUpload
AS
    EXEC dbo.Proc_MoveUploadedTrades 'TradeBseCommUpload', 18, 'B', 'M', 27,
        'Col0, Col19, '''', Col4, '''', Col3, Col5, Col7, Col8, Col15, Col16, Col17, Col24, Col26, Col13, '''''
GO
IF OBJECT_ID('dbo.Proc_TradesNSELSpotUpload') IS NOT NULL DROP PROCEDURE dbo.Proc_TradesNSELSpotUpload
GO
-- NSEL spot trades (clsReadTrdFile NSELSPOT), the MCX layout: scrip in field 4, client 19, time 24: into Trades.
CREATE PROCEDURE dbo.Proc_TradesNSELSpotUpload
AS
    EXEC dbo.Proc_MoveUploadedTrades 'TradesNSELSpotUpload', 10, 'N', 'S', 14,
        'Col0, Col19, '''', Col4, '''', Col3, Col5, Col7, Col8, Col15, Col16, Col17, Col24, Col26, Col13, '''''
GO
IF OBJECT_ID('dbo.Proc_TradesNCDEXUpload') IS NOT NULL DROP PROCEDURE dbo.Proc_TradesNCDEXUpload
GO
-- NCDEX trades (clsReadTrdFile NCDEX, clsTrades; fields split on |): into Trades.
CREATE PROCEDURE dbo.Proc_TradesNCDEXUpload
AS
    EXEC dbo.Proc_MoveUploadedTrades 'TradesNCDEXUpload', 6, 'N', 'X', 9,
        'Col0, Col17, '''', Col3, '''', Col2, Col4, Col5, Col6, Col13, Col14, Col15, Col21, Col23, Col11, '''''
GO
IF OBJECT_ID('dbo.Proc_TradeBSENewUpload') IS NOT NULL DROP PROCEDURE dbo.Proc_TradeBSENewUpload
GO
-- BSE cash trades (clsReadTrdFile BSE; fields split on |, the scrip code in the file): into Trades.
CREATE PROCEDURE dbo.Proc_TradeBSENewUpload
AS
    EXEC dbo.Proc_MoveUploadedTrades 'TradeBSENewUpload', 1, 'B', 'C', 10,
        'Col14, Col10, Col2, Col3, '''', '''', '''', ''0'', '''', Col13, Col5, Col4, Col9 + '' '' + Col8, Col11, Col1, '''''
GO
IF OBJECT_ID('dbo.PROC_TradeBSEFNOCSVUpload') IS NOT NULL DROP PROCEDURE dbo.PROC_TradeBSEFNOCSVUpload
GO
-- BSE F&O trades (clsReadTrdFile BSEFO; the client in field 35, else 36): into Trades.
CREATE PROCEDURE dbo.PROC_TradeBSEFNOCSVUpload
AS
    EXEC dbo.Proc_MoveUploadedTrades 'TradeBSEFNOCSVUpload', 8, 'B', 'D', 11,
        'Col8, CASE WHEN ISNULL(Col35, '''') <> '''' THEN Col35 ELSE Col36 END, '''', Col7, '''', Col5, Col9, Col11, Col10, Col22, Col21, Col23, Col1, Col27, Col2, '''''
GO
IF OBJECT_ID('dbo.PROC_TradeBSECurrCSVUpload') IS NOT NULL DROP PROCEDURE dbo.PROC_TradeBSECurrCSVUpload
GO
-- BSE currency trades (clsReadTrdFile BSECD; the client in field 34, else 35): into Trades.
CREATE PROCEDURE dbo.PROC_TradeBSECurrCSVUpload
AS
    EXEC dbo.Proc_MoveUploadedTrades 'TradeBSECurrCSVUpload', 16, 'B', 'U', 16,
        'Col6, CASE WHEN ISNULL(Col34, '''') <> '''' THEN Col34 ELSE Col35 END, '''', Col5, '''', Col4, Col7, Col9, Col8, Col21, Col20, Col22, Col1, Col26, Col2, '''''
GO
IF OBJECT_ID('dbo.Proc_TradesICEXUpload') IS NOT NULL DROP PROCEDURE dbo.Proc_TradesICEXUpload
GO
-- ICEX trades (clsReadTrdFile ICEX; date yyyyMMdd in field 3): into Trades.
CREATE PROCEDURE dbo.Proc_TradesICEXUpload
AS
    EXEC dbo.Proc_MoveUploadedTrades 'TradesICEXUpload', 7, 'I', 'M', 13,
        'Col0, Col10, '''', Col5, '''', '''', Col6, ''0'', '''', Col7, Col8, Col9, Col3 + '' '' + Col4, Col1, Col2, '''''
GO
IF OBJECT_ID('dbo.PROC_TradesDGCXUpload') IS NOT NULL DROP PROCEDURE dbo.PROC_TradesDGCXUpload
GO
-- DGCX trades (clsReadTrdFile DGCX; scrip in field 3, client 17, time 23): into Trades.
CREATE PROCEDURE dbo.PROC_TradesDGCXUpload
AS
    EXEC dbo.Proc_MoveUploadedTrades 'TradesDGCXUpload', 15, 'DG', 'G', 20,
        'Col0, Col17, '''', Col3, '''', Col2, Col4, Col5, Col6, Col13, Col14, Col15, Col23, Col24, Col11, '''''
GO
IF OBJECT_ID('dbo.PROC_TradesIPSTAUpload') IS NOT NULL DROP PROCEDURE dbo.PROC_TradesIPSTAUpload
GO
-- IPSTA trades (clsReadTrdFile IPSTA; scrip in field 3, client 17, time 23): into Trades.
CREATE PROCEDURE dbo.PROC_TradesIPSTAUpload
AS
    EXEC dbo.Proc_MoveUploadedTrades 'TradesIPSTAUpload', 20, 'IP', 'I', 21,
        'Col0, Col17, '''', Col3, '''', Col2, Col4, Col5, Col6, Col13, Col14, Col15, Col23, Col24, Col11, '''''
GO
IF OBJECT_ID('dbo.Proc_TradeSLBMUpload') IS NOT NULL DROP PROCEDURE dbo.Proc_TradeSLBMUpload
GO
-- NSE SLBM trades (clsReadTrdFile SLBM; the NSE cash layout, time in field 20): into Trades.
CREATE PROCEDURE dbo.Proc_TradeSLBMUpload
AS
    EXEC dbo.Proc_MoveUploadedTrades 'TradeSLBMUpload', 0, 'N', 'L', 22,
        'Col0, Col14, '''', Col2, Col3, '''', '''', ''0'', '''', Col10, Col11, Col12, Col20, Col21, Col8, Col24'
GO
IF OBJECT_ID('dbo.Proc_TradeMCXNewUpload') IS NOT NULL DROP PROCEDURE dbo.Proc_TradeMCXNewUpload
GO
-- MCX give-up (GURU) trades (clsReadTrdFile MCXGURU; scrip in field 5, client 3): into Trades.
CREATE PROCEDURE dbo.Proc_TradeMCXNewUpload
AS
    EXEC dbo.Proc_MoveUploadedTrades 'TradeMCXNewUpload', 4, 'M', 'M', 23,
        'Col0, Col3, '''', Col5, '''', Col4, Col6, Col8, Col7, Col9, Col11, Col15, Col19, '''', Col2, '''''
GO
IF OBJECT_ID('dbo.Proc_NCMETradesUpload') IS NOT NULL DROP PROCEDURE dbo.Proc_NCMETradesUpload
GO
-- NCME trades (clsReadTrdFile NCME; fields split on |): into Trades.
CREATE PROCEDURE dbo.Proc_NCMETradesUpload
AS
    EXEC dbo.Proc_MoveUploadedTrades 'NCMETradesUpload', 11, 'NC', 'M', 15,
        'Col0, Col12, '''', Col3, '''', Col2, Col4, Col5, Col6, Col8, Col9, Col10, Col15, Col16, Col11, '''''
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

IF OBJECT_ID('dbo.Proc_SPANImportRows') IS NOT NULL DROP PROCEDURE dbo.Proc_SPANImportRows
GO
-- The body the SPAN import procedures share, on the rows of one segment's SPAN table (@Table, bulk copied by SPAN.vb
-- just before): the segment, the lot size from the scrip master (@Lot: the lot of the row's ScripName, NULL keeps the
-- file's), the exposure margin per lot at the exchange's rate (@Exp: percent of the contract value), and the file
-- taken into UploadFileName (FType @FType), which the SPAN screens read.
CREATE PROCEDURE dbo.Proc_SPANImportRows
    @Table varchar(50),
    @Seg int,
    @FType varchar(50),
    @FName varchar(200),
    @Lot varchar(1000),
    @Exp varchar(1000)
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @sql varchar(4000), @sSeg varchar(10)
    SET @sSeg = CONVERT(varchar(10), @Seg)
    SET @sql = 'UPDATE dbo.' + @Table + ' SET Seg = ' + @sSeg + ', LotSize = ISNULL((' + @Lot + '), LotSize) WHERE Seg IS NULL OR Seg = ' + @sSeg
    EXEC (@sql)
    SET @sql = 'UPDATE dbo.' + @Table + ' SET ExpMgnPerLot = ISNULL(ClosePrice, 0) * ISNULL(LotSize, 0) * ISNULL((' + @Exp + '), 0) / 100 WHERE Seg = ' + @sSeg
    EXEC (@sql)
    INSERT INTO dbo.UploadFileName (FType, FName, DataDt) VALUES (@FType, @FName, GETDATE())
END
GO
IF OBJECT_ID('dbo.Proc_SPANImportNew') IS NOT NULL DROP PROCEDURE dbo.Proc_SPANImportNew
GO
-- The NSE F&O SPAN file (SPAN.vb UpdateSPAN2DB "SN" and UpdateSPANData, SPANNEW.vb UpdateScripMaster, SpanFile.vb
-- ReadSpanMaster): SPAN's rows get their lot (ScripMaster N/D), exposure and additional exposure margin per lot
-- (ExposureMargin) and the columns frmDisplayData shows (margin per share, per lot, percent, total per lot). The
-- commodity files (@Type NG, BM: SPANNEW) take their lot from ScripMaster (N/G, B/M) and the rate from ExposureMarginnew.
-- @Spread 1 (the call after the risk arrays and spreads are stored) stays unread: the margins are the same work again.
CREATE PROCEDURE dbo.Proc_SPANImportNew
    @FName varchar(200),
    @Seg int = 2,
    @Type varchar(10) = 'SN',
    @Spread int = 0
AS
BEGIN
    SET NOCOUNT ON
    IF @Type IN ('NG', 'BM')
    BEGIN
        -- SPANNEW.vb's rows give the segment before the expiry, SPAN.vb's after it: the segment goes back to Seg.
        UPDATE dbo.SPANNEW SET Seg = CONVERT(int, Expirydt), Expirydt = CONVERT(varchar(20), Seg)
        WHERE LEN(Expirydt) <= 2 AND Seg > 100
        EXEC dbo.Proc_SPANImportRows 'SPANNEW', @Seg, 'SPANNEW', @FName,
            'SELECT MAX(M.MktLot) FROM dbo.ScripMaster M WHERE M.ExchType IN (''M'', ''G'') AND M.Name = SPANNEW.ScripName',
            'SELECT MAX(E.ExposureMgn) FROM dbo.ExposureMarginnew E WHERE E.ScripName = SPANNEW.ScripName AND E.seg = SPANNEW.Seg'
        RETURN
    END
    EXEC dbo.Proc_SPANImportRows 'SPAN', @Seg, 'SPAN', @FName,
        'SELECT MAX(M.MktLot) FROM dbo.ScripMaster M WHERE M.Exch = ''N'' AND M.ExchType = ''D'' AND M.Name = SPAN.ScripName',
        'SELECT MAX(E.ExposureMgn) FROM dbo.ExposureMargin E WHERE E.ScripName = SPAN.ScripName'
    UPDATE dbo.SPAN SET AddExpMgnPerLot = ISNULL(ClosePrice, 0) * ISNULL(LotSize, 0)
        * ISNULL((SELECT MAX(E.AddExpMgn) FROM dbo.ExposureMargin E WHERE E.ScripName = SPAN.ScripName), 0) / 100
    WHERE seg = @Seg
    UPDATE dbo.SPAN SET NonSpreadMarginShare = SPANMgnPerLot, NonSpreadMarginLot = SPANMgnPerLot * ISNULL(LotSize, 0),
        NonSpreadPercentMargin = CASE WHEN ClosePrice > 0 THEN SPANMgnPerLot * 100 / ClosePrice ELSE 0 END,
        ExpMargin = ExpMgnPerLot, Total = SPANMgnPerLot * ISNULL(LotSize, 0) + ISNULL(ExpMgnPerLot, 0) + ISNULL(AddExpMgnPerLot, 0)
    WHERE seg = @Seg
END
GO
IF OBJECT_ID('dbo.Proc_SPANNSECurrImportNew') IS NOT NULL DROP PROCEDURE dbo.Proc_SPANNSECurrImportNew
GO
-- The NSE currency SPAN file (SPAN.vb "SC"): lots from ScripMaster (N/U), exposure from ExposureMarginNSECurr.
CREATE PROCEDURE dbo.Proc_SPANNSECurrImportNew
    @FName varchar(200)
AS
    EXEC dbo.Proc_SPANImportRows 'SPANNSECurr', 3, 'SPANNSECurr', @FName,
        'SELECT MAX(M.MktLot) FROM dbo.ScripMaster M WHERE M.Exch = ''N'' AND M.ExchType = ''U'' AND M.Name = SPANNSECurr.ScripName',
        'SELECT MAX(E.ExposureMgn) FROM dbo.ExposureMarginNSECurr E WHERE E.ScripName = SPANNSECurr.ScripName'
GO
IF OBJECT_ID('dbo.Proc_SPANMCXImportNew') IS NOT NULL DROP PROCEDURE dbo.Proc_SPANMCXImportNew
GO
-- The MCX commodity SPAN file (SPAN.vb "MC"): lots from ScripMasterMCX (by contract or underlying), exposure from
-- ExposureMarginMCX. @Type stays unread: SPAN.vb calls it for the MCX file (MC) alone.
CREATE PROCEDURE dbo.Proc_SPANMCXImportNew
    @Seg int = 4,
    @Type varchar(10) = 'MC',
    @FName varchar(200)
AS
    EXEC dbo.Proc_SPANImportRows 'SPANMCX', @Seg, 'SPANMCX', @FName,
        'SELECT MAX(M.MktLot) FROM dbo.ScripMasterMCX M WHERE M.ExchType = ''M'' AND (M.Name = SPANMCX.ScripName OR M.Underlying = SPANMCX.ScripName)',
        'SELECT MAX(E.ExposureMgn) FROM dbo.ExposureMarginMCX E WHERE E.ScripName = SPANMCX.ScripName'
GO
IF OBJECT_ID('dbo.Proc_SPANMCXCurrImportNew') IS NOT NULL DROP PROCEDURE dbo.Proc_SPANMCXCurrImportNew
GO
-- The MCX-SX currency SPAN file (SPAN.vb "TX"): lots from ScripMasterMCX (ExchType U), exposure from ExposureMarginMCX.
CREATE PROCEDURE dbo.Proc_SPANMCXCurrImportNew
    @FName varchar(200)
AS
    EXEC dbo.Proc_SPANImportRows 'SPANMCXCurr', 5, 'SPANMCXCurr', @FName,
        'SELECT MAX(M.MktLot) FROM dbo.ScripMasterMCX M WHERE M.ExchType = ''U'' AND (M.Name = SPANMCXCurr.ScripName OR M.Underlying = SPANMCXCurr.ScripName)',
        'SELECT MAX(E.ExposureMgn) FROM dbo.ExposureMarginMCX E WHERE E.ScripName = SPANMCXCurr.ScripName'
GO
IF OBJECT_ID('dbo.Proc_SPANNCDEXImportNew') IS NOT NULL DROP PROCEDURE dbo.Proc_SPANNCDEXImportNew
GO
-- The NCDEX SPAN file (SPAN.vb "NX"): lots from ScripMasterNCDEX, exposure (ActualExposure) from ExposureMarginNCDEX.
CREATE PROCEDURE dbo.Proc_SPANNCDEXImportNew
    @FName varchar(200)
AS
    EXEC dbo.Proc_SPANImportRows 'SPANNCDEX', 6, 'SPANNCDEX', @FName,
        'SELECT MAX(M.MktLot) FROM dbo.ScripMasterNCDEX M WHERE M.Name = SPANNCDEX.ScripName OR M.Underlying = SPANNCDEX.ScripName',
        'SELECT MAX(E.ActualExposure) FROM dbo.ExposureMarginNCDEX E WHERE E.ScripName = SPANNCDEX.ScripName'
GO
IF OBJECT_ID('dbo.Proc_SPANDGCXImportNew') IS NOT NULL DROP PROCEDURE dbo.Proc_SPANDGCXImportNew
GO
-- The DGCX SPAN file (SPAN.vb "DG"): no scrip master or exposure file of its own, the file's lots and no exposure.
CREATE PROCEDURE dbo.Proc_SPANDGCXImportNew
    @FName varchar(200)
AS
    EXEC dbo.Proc_SPANImportRows 'SPANDGCX', 15, 'SPANDGCX', @FName, 'SELECT NULL', 'SELECT 0'
GO
IF OBJECT_ID('dbo.Proc_SPANBSEImportNew') IS NOT NULL DROP PROCEDURE dbo.Proc_SPANBSEImportNew
GO
-- The BSE F&O SPAN file (SPAN.vb "BF"): lots from ScripMaster (B/D), exposure from ExposureMarginBSE.
CREATE PROCEDURE dbo.Proc_SPANBSEImportNew
    @FName varchar(200)
AS
    EXEC dbo.Proc_SPANImportRows 'SPANBSE', 8, 'SPANBSE', @FName,
        'SELECT MAX(M.MktLot) FROM dbo.ScripMaster M WHERE M.Exch = ''B'' AND M.ExchType = ''D'' AND M.Name = SPANBSE.ScripName',
        'SELECT MAX(E.ExposureMgn) FROM dbo.ExposureMarginBSE E WHERE E.ScripName = SPANBSE.ScripName'
GO
IF OBJECT_ID('dbo.Proc_SPANBSECurrImportNew') IS NOT NULL DROP PROCEDURE dbo.Proc_SPANBSECurrImportNew
GO
-- The BSE currency SPAN file (SPAN.vb "BU"): lots from ScripMaster (B/U); BSE currency has no exposure file of its own.
CREATE PROCEDURE dbo.Proc_SPANBSECurrImportNew
    @FName varchar(200)
AS
    EXEC dbo.Proc_SPANImportRows 'SPANBSECurr', 16, 'SPANBSECurr', @FName,
        'SELECT MAX(M.MktLot) FROM dbo.ScripMaster M WHERE M.Exch = ''B'' AND M.ExchType = ''U'' AND M.Name = SPANBSECurr.ScripName',
        'SELECT 0'
GO
IF OBJECT_ID('dbo.Proc_UpdateSpanDetails') IS NOT NULL DROP PROCEDURE dbo.Proc_UpdateSpanDetails
GO
-- clsReadSpan.StartReadingSpan: the SPAN file about to be read for a segment code (SN, SC, MC, ...), kept as that
-- code's newest file in UploadFileName.
CREATE PROCEDURE dbo.Proc_UpdateSpanDetails
    @Exch varchar(20),
    @SpanFile varchar(300)
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.UploadFileName (FType, FName, DataDt) VALUES (@Exch, @SpanFile, GETDATE())
END
GO
IF OBJECT_ID('dbo.PROC_PostSPANUpload') IS NOT NULL DROP PROCEDURE dbo.PROC_PostSPANUpload
GO
-- SPANNEW.ReadSpanFileNEW, after its margins: the risk arrays and spreads it staged (SPAN_RiskArrayTemp,
-- SPAN_SpreadTemp) replace those of their segments in SPAN_RiskArray and SPAN_Spread.
CREATE PROCEDURE dbo.PROC_PostSPANUpload
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.SPAN_RiskArray WHERE segment IN (SELECT DISTINCT segment FROM dbo.SPAN_RiskArrayTemp)
    INSERT INTO dbo.SPAN_RiskArray SELECT * FROM dbo.SPAN_RiskArrayTemp
    DELETE FROM dbo.SPAN_Spread WHERE Segment IN (SELECT DISTINCT Segment FROM dbo.SPAN_SpreadTemp)
    INSERT INTO dbo.SPAN_Spread SELECT * FROM dbo.SPAN_SpreadTemp
    DELETE FROM dbo.SPAN_RiskArrayTemp
    DELETE FROM dbo.SPAN_SpreadTemp
END
GO
IF OBJECT_ID('dbo.Proc_resetexportstatus') IS NOT NULL DROP PROCEDURE dbo.Proc_resetexportstatus
GO
-- SpanFile.resetdatabasecount, before the MCX trade file is exported again: every MCX trade is to be exported anew.
CREATE PROCEDURE dbo.Proc_resetexportstatus
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.Trades SET Exported = 0 WHERE Seg = 4
END
GO
-- Staging of the BSE derivatives series file (MasterUpdates clsBFMasterUpdate.ReadBFMaster): every field a varchar column named as the reader names it.
DECLARE @ColNames varchar(8000)
SET @ColNames =
    'exch,exchtype,ProductID,AssetID,Scripcode,MultipleFactor,BCastNumber,MarketLot,CeilingDepth,StrikePrice,' +
    'Filler1,Filler2,DecimalFactor,PQFactor,TickSize,ExpirtaionTime,UnderlyingID,ProductType,ProductCode,' +
    'ScripName,ContractType,SeriesType,CallPutFlag,OptionStyle,StartDate,ExpirationDate,ContractMonth,ScripID,' +
    'AssetCode,AssetType,SettelmentType,ScripGroup'
EXEC dbo.CreateTables 'BSESERIES_Mst', '', 0, @ColNames
GO
-- Staging of the BSE currency contract file (clsBSE_CUMasterUpdate): every field a varchar column named as the reader names it.
DECLARE @ColNames varchar(8000)
SET @ColNames =
    'SeriesID,InstruID,PartitionID,AssetToken,InstrumentType,Symbol,Filler0,Filler1,Expiry,StrikePrice,' +
    'OptionType,Precision,Filler2,Filler3,Filler4,Filler5,Filler6,Filler7,Filler8,Filler9,Filler10,Filler11,' +
    'Filler12,Filler13,Filler14,Filler15,Filler16,StartDate,SetlDate,ProductID,Filler17,LotSize,BoardLotQty,' +
    'TickSize,Filler18,Filler19,Filler20,Filler21,Filler22,Filler23,Filler24,Filler25,Filler26,Filler27,Filler28,' +
    'Filler29,Filler30,Filler31,ExStartDate,ExEndDate,Filler32,QtyMultiplier,Filler33,InstrumentName,Filler34,' +
    'Filler35,Filler36,UnderlyingMarket,Filler37,ContractType,Filler38,Filler39,Filler40,Filler41,Filler42,' +
    'Filler43,Filler44,BasePrice,DeleteFlag'
EXEC dbo.CreateTables 'ScripMasterBSESX', '', 0, @ColNames
GO
-- Staging of the MCX commodity and currency contract files (clsMCXMasterUpdate, clsMCX_CUMasterUpdate) and the NSEL one (clsNSELMasterUpdate): every field a varchar column named as the reader names it.
DECLARE @ColNames varchar(8000)
SET @ColNames =
    'Record_Type,Instrument_ID,Unique_Identifier,Underlying_Unique,Contract_Code,Commodity_Asset,Commodity_Group,' +
    'Option_Type,Strike_Price,Expiry_Date,Base_Price,Contract_Description,Quotation_Unit,Quotation_Metric,' +
    'Unique_Identifier_of_Mapped_Auction_BUY_IN_CONTRACT,Unique_Identifier_of_Mapped_Auction_SELL_OUT_CONTRACT,' +
    'Reserved1,Reserved2,Tradable_Lot,Price_Tick,Near_Month_Contract,Far_Month_Contract,Contract_Start_Date,' +
    'Contract_End_Date,Tender_Start_Date,Tender_End_Date,Delivery_Start_Date,Delivery_End_Date,' +
    'Expiry_Process_Date,Margin_Indicator,Regular_Buy_Margin,Regular_Sell_Margin,Additional_Buy_Margin,' +
    'Additional_Sell_Margin,Tender_Buy_Margin,Tender_Sell_Margin,Delivery_Buy_Margin,Delivery_Sell_Margin,' +
    'Limit_for_All_Client,Limit_for_Only_All_Client,Limit_for_Only_All_Own,Limit_Per_Client,' +
    'Limit_Per_Own_Account,Spread_Benefit,Record_Deleted,Remarks,Price_Numerator,Price_Denominator,' +
    'General_Numerator,General_Denominator,Lot_Numerator,Lot_Denominator,Decimal_Locator,Block_Deal,' +
    'Currency_Code,Reserved3,Delivery_Weight,Delivery_Unit,ProductMonth,[Trade Group ID],[Matching No.],' +
    '[Pre-Open Session],[Spread Type],[Extreme loss Buy Margin],[Extreme loss Sell Margin],' +
    '[Option Pricing Method]'
EXEC dbo.CreateTables 'MCXScripMaster, NSELSCRIPMASTER', '', 0, @ColNames
GO
-- Staging of the MCX contract file of the BCP layout (clsMCXScripMaster): every field a varchar column named as the reader names it.
DECLARE @ColNames varchar(8000)
SET @ColNames =
    'R1,R2,R3,R4,R4_1,Inst_Identifier,Inst_Code,R5,Inst_Type,Permit_Trd,R6,R7,Bandhani_Range,R8,R9,R10,R11,' +
    'Contract_Start_Date,R12,Last_Trd_Date,Lot_Size,Tick_Size,Inst_Desc,R13,R14,R15,Delivery_Start_Date,' +
    'Delivery_End_Date,R16,Trd2Trd_Indicator,Index_Flag,Default_Index,Index_Inst,Feed_Flag,R17,R18,R19,' +
    'Last_Modified_Date,Inst_Status_flag,Inst_Info,Min_Lot,Tender_Period_Start_Date,Tender_Period_End_Date,' +
    'Commodity_Group,Name_of_Und_Comm,Identifier_of_the_Und,R20,R21,R22,R23,R24,R25,R26,Inst_Name,Org_Exp_Date,' +
    'Strike_Price,Option_Type,CALevel,Segment_Id,R27,R28,Price_Quote_Unit,Price_Quote_Qty,Trms_Daily_Price_Range,' +
    'Upper_Daily_Price_Range,Lower_Daily_Price_Range,Tender_Period_Indicator,Set_Metd,Trms_Initial_Margin,' +
    'Buy_Int_Mrg_Rate,Base_Price,Max_Single_Trns_Qty,Max_Single_Trns_Value,Instrument_Class,Near_Month_Inst_Idnt,' +
    'Far_Month_Inst_Idnt,Trading_Unit,Trd_Unit_Factor,Delivery_Unit,Delivery_Unit_factor,Price_Numerator,' +
    'Specification,Price_Denom,General_Numer,General_Denom,Lot_Numer,Lot_Denom,Decimal_Locator,R29,R30,R31,R32,' +
    'R33,R34,Sell_Int_Mrg_Rate,R36,R37,Trms_Spl_Mrg,Buy_Spl_Mrg_Rate,Sell_Spl_Mrg_Rate,Int_Mrg_Sprd_Bnft_Flag,' +
    'Inst_EndDateTime,TradingCurr,R38,Contract_Month'
EXEC dbo.CreateTables 'MCXScripMasterBcp', '', 0, @ColNames
GO
-- Staging of the MCX-SX cash and F&O security files (clsMCXSXCASHMasterUpdate, clsMCXSXFNOMasterUpdate): every field a varchar column named as the reader names it.
DECLARE @ColNames varchar(8000)
SET @ColNames =
    'MessageCode,TimeStamp,ErrorCode,TimeStamp1,MessageLength,Token,Symbol,Series,InstrumentType,' +
    'PermittedToTrade,BelongsToExchange,FreezePercent,BandhaniRangeInfo,Normal_MarketAllowed,' +
    'Normal_SecurityStatus,Spot_MarketAllowed,Spot_SecurityStatus,IssueStartDate,IssuePDate,IssueMaturityDate,' +
    'RegularLot,PriceTick,SecurityDesc,ListingDate,RecordDate,ExDate,DeliveryStartDate,DeliveryEndDate,' +
    'BuyBackIndicator,Trade2Trade,IndexParticipant,IsDefaultIndex,IsIndexInstrument,FeedOnlyContract,Bonus,' +
    'Rights,Dividend,LastUpdateTime,StatusFlag,Remarks,MinimumLot,ExerciseStartDate,ExerciseEndDate,' +
    'AssetInstrument,AssetName,AssetToken,IntrinsicValue,ExtrinsicValue,IsAsset,PlAllowed,ExRejectionAllowed,' +
    'ExAllowed,ExcerciseStyle,InstrumentName,ExpiryDate,StrikePrice,OptionType,CALevel,MarketSegmentId,BcastFlag,' +
    'MaxNumberOfActiveContracts,PriceQuotUnit,PriceQuotFactor,PriceBandConfig,HighPriceRange,LowPriceRange,' +
    'TenderPeriodIndicator,SettlementMethod,TermsOfInitialMargin,BuyInitialMarginRate,BasePrice,' +
    'MaxSingleTransactionQuantity,MaxSingleTransactionValue,InstrumentClass,Token1,Token2,TradingUnit,' +
    'TradingUnitFactor,DeliveryUnit,DeliveryUnitFactor,PriceNum,Specification,PriceDen,GeneralNum,GeneralDen,' +
    'LotNumerator,LotDenominator,DecimalLocator,SeriesSetttlementType,IssuedCapital,FaceValue,' +
    'CorporateActionReason,FreeFloatCapital,ISINNumber,SellInitialMarginRate,CreditRating,MarketVertical,' +
    'TermsOfSpecialMargin,BuySpecialMarginRate,SellSpecialMarginRate,InitialMarginSpreadBenefitFlag,' +
    'InstrumentEndDate,TradingCurrencyCode,SettlingCurrencyCode,Date,PreOpenAllowed,GroupId,MatchingType,' +
    'SpreadType,Reserved1,ValueMethod,Reserved2,SLBMEligibility,Reserved3,Reserved4,Reserved5'
EXEC dbo.CreateTables 'MCXEQScripMaster, MCXSXFNOScripMaster', '', 0, @ColNames
GO
-- Staging of the NCDEX contract file (clsNXMasterUpdate): every field a varchar column named as the reader names it.
DECLARE @ColNames varchar(8000)
SET @ColNames =
    'ScripCode,AssetToken,InstrumentName,Symbol,Series,Reserved0,ExpiryDate,StrikePrice,OptionType,Category,' +
    'CALevel,PermittedToTrade,IssueRate,Filler13,SecurityStatus1,Eligibility1,Reserved1,SecurityStatus2,' +
    'Eligibility2,Reserved2,SecurityStatus3,Eligibility3,Reserved3,SecurityStatus4,Eligibility4,Reserved4,' +
    'IssueStartDate,InterestPaymentDate,IssueMaturityDate,MarginPercentage,MinimumLotQuantity,BoardLotQuantity,' +
    'TickSize,IssuedCapital,FreezeQuantity,WarningQuantity,ListingDate,ExpulsionDate,ReadmissionDate,RecordDate,' +
    'NoDeliveryStartDate,NoDeliveryEndDate,LowPriceRange,HighPriceRange,ExDate,BookClosureStartDate,' +
    'BookClosureEndDate,LocalDBUpdateDateTime,ExerciseStartDate,ExerciseEndDate,TickerSelection,OldTokenNumber,' +
    'CreditRating,Name,EGMAGM,InterestDividend,RightsBonus,MFAON,Remarks,ExStyle,ExAllowed,ExRejectionAllowed,' +
    'PlAllowed,CheckSum,IsCorporateAdjusted,SymbolForAsset,InstrumentOfAsset,PriceUnit,QuantityUnit,PriceNum,' +
    'PriceDen,DeliveryLotQuantity,DeliveryUnit,BasePrice,DeleteFlag'
EXEC dbo.CreateTables 'ScripMastertempNCDEX', '', 0, @ColNames
GO
-- Staging of the ICEX contract file (clsIMMasterUpdate): every field a varchar column named as the reader names it.
DECLARE @ColNames varchar(8000)
SET @ColNames =
    'Instrument_Type,Unique_Identifier,Contract_Code,Commodity_Asset,Commodity_Group,Expiry_Date,Base_Price,' +
    'Contract_Description,Quotation_Unit,Trading_Lot,Trading_Unit,Auction_Series,Price_Tick,Near_Month_Contract,' +
    'Far_Month_Contract,Contract_Start_Date,Contract_End_Date,Tender_Start_Date,Tender_End_Date,' +
    'Delivery_Start_Date,Delivery_End_Date,Initial_Margin_Type,Initial_Margin,Initial_Margin_PER,CS_Benefit,' +
    'CS_Benefit_PER,Delivery_Margin,Delivery_Margin_PER,Regulatory_Margin_Method,Regulatory_Margin_Enabled,' +
    'Regulatory_Margin,Regulatory_Margin_PER,Add_Margin_Method,Additional_Margin_Enabled,Additional_Margin,' +
    'Additional_Margin_PER,Long_Margin_Method,Long_Margin_Enabled,Long_Margin,Long_Margin_PER,' +
    'Short_Margin_Method,Short_Margin_Enabled,Short_Margin,Short_Margin_PER,Limit_for_All_Client,' +
    'Limit_for_Only_All_Client,Limit_for_Only_All_Own,Limit_per_Client_Account,Limit_per_Own_Account,Status,' +
    'Multiplier'
EXEC dbo.CreateTables 'ICEXScripmaster', '', 0, @ColNames
GO
IF OBJECT_ID('dbo.scripmastertempfno') IS NOT NULL DROP TABLE dbo.scripmastertempfno
GO
-- Staging of the NSE F&O contract file (MasterUpdates clsNDMasterUpdate.ReadFNOMaster): expiry in seconds from 1980 as the file
-- gives it, strike and tick in rupees.
CREATE TABLE dbo.scripmastertempfno (
    exch varchar(2) NULL, exchtype varchar(2) NULL, scripcode int NULL, name varchar(50) NULL, series varchar(10) NULL,
    expiry int NULL, cptype varchar(2) NULL, strikerate float NULL, underlyingtype varchar(2) NULL, mktlot int NULL,
    allowedtotrade char(1) NULL, allowedinmaster char(1) NULL, InstrumentName varchar(20) NULL, ticksize float NULL,
    CHECKSUM varchar(50) NULL
)
GO
IF OBJECT_ID('dbo.scripmastertemp') IS NOT NULL DROP TABLE dbo.scripmastertemp
GO
-- Staging of the BSE cash scrip file (clsBCMasterUpdate, clsBCMasterUpdateNew) and the NSE currency contract file
-- (clsNCurrMasterUpdate): the columns either reader fills.
CREATE TABLE dbo.scripmastertemp (
    exch varchar(2) NULL, exchtype varchar(2) NULL, scripcode int NULL, name varchar(50) NULL, series varchar(10) NULL,
    expiry int NULL, cptype varchar(2) NULL, strikerate float NULL, allowedtotrade char(1) NULL, mktlot int NULL,
    allowedinmaster char(1) NULL, InstrumentName varchar(20) NULL, ticksize float NULL, Multiplier float NULL,
    ISIN varchar(20) NULL, grpname varchar(10) NULL, category varchar(10) NULL, BrokerCirFilt varchar(50) NULL
)
GO
IF OBJECT_ID('dbo.scripmastertempbc') IS NOT NULL DROP TABLE dbo.scripmastertempbc
GO
-- Staging of the BSE ISIN and scrip details files (clsBDMasterupdate, clsBFMasterUpdate).
CREATE TABLE dbo.scripmastertempbc (
    scripcode int NULL, isin varchar(20) NULL, ticksize float NULL
)
GO
IF OBJECT_ID('dbo.bseisin') IS NOT NULL DROP TABLE dbo.bseisin
GO
-- Staging of the BSE ISIN file (clsBCMasterUpdate.ReadBCISIN).
CREATE TABLE dbo.bseisin (
    scripcode int NULL, isin varchar(20) NULL
)
GO
IF OBJECT_ID('dbo.bsecontMasternew') IS NOT NULL DROP TABLE dbo.bsecontMasternew
GO
-- Staging of the BSE scrip file of comma-separated fields (clsBCOMasterUpdate), by position.
CREATE TABLE dbo.bsecontMasternew (
    ScripCode varchar(20) NULL, ScripId varchar(50) NULL, ScripName varchar(100) NULL, Status varchar(20) NULL,
    GroupName varchar(10) NULL, FaceValue varchar(20) NULL, ISIN varchar(20) NULL, Industry varchar(100) NULL,
    MktLot varchar(20) NULL, TickSize varchar(20) NULL
)
GO
IF OBJECT_ID('dbo.ScripMasterTempBseComm') IS NOT NULL DROP TABLE dbo.ScripMasterTempBseComm
GO
-- Staging of the BSE commodity contract file (clsBseCommMasterUpdate, clsCommonMasterUpdate; comma-separated), by position.
CREATE TABLE dbo.ScripMasterTempBseComm (
    Token varchar(20) NULL, Symbol varchar(50) NULL, InstrumentName varchar(20) NULL, Series varchar(10) NULL,
    ExpiryDate varchar(20) NULL, StrikePrice varchar(20) NULL, OptionType varchar(5) NULL, LotSize varchar(20) NULL,
    TickSize varchar(20) NULL
)
GO
IF OBJECT_ID('dbo.ScripMasterTempNseComm') IS NOT NULL DROP TABLE dbo.ScripMasterTempNseComm
GO
-- Staging of the NSE commodity contract file (NEATCO|, clsCommonMasterUpdate), the first 33 fields by position as in
-- the NSE F&O contract file (expiry in seconds from 1980, strike and tick in paise).
CREATE TABLE dbo.ScripMasterTempNseComm (
    Token varchar(20) NULL, AssetToken varchar(20) NULL, InstrumentName varchar(20) NULL, Symbol varchar(50) NULL,
    Series varchar(10) NULL, Reserved5 varchar(20) NULL, ExpiryDate varchar(20) NULL, StrikePrice varchar(20) NULL,
    OptionType varchar(5) NULL, F9 varchar(50) NULL, F10 varchar(50) NULL, F11 varchar(50) NULL, F12 varchar(50) NULL,
    F13 varchar(50) NULL, PermittedToTrade varchar(5) NULL, F15 varchar(50) NULL, F16 varchar(50) NULL,
    F17 varchar(50) NULL, F18 varchar(50) NULL, F19 varchar(50) NULL, F20 varchar(50) NULL, F21 varchar(50) NULL,
    F22 varchar(50) NULL, F23 varchar(50) NULL, F24 varchar(50) NULL, F25 varchar(50) NULL, F26 varchar(50) NULL,
    F27 varchar(50) NULL, F28 varchar(50) NULL, F29 varchar(50) NULL, F30 varchar(50) NULL,
    BoardLotQuantity varchar(20) NULL, TickSize varchar(20) NULL
)
GO
IF OBJECT_ID('dbo.scripmasterdgcxtemp') IS NOT NULL DROP TABLE dbo.scripmasterdgcxtemp
GO
-- Staging of the DGCX contract file (clsDGCXMasterUpdate; comma-separated), by position.
CREATE TABLE dbo.scripmasterdgcxtemp (
    ScripCode varchar(20) NULL, Symbol varchar(50) NULL, InstrumentName varchar(20) NULL, ExpiryDate varchar(20) NULL,
    StrikePrice varchar(20) NULL, OptionType varchar(5) NULL, LotSize varchar(20) NULL, TickSize varchar(20) NULL,
    Description varchar(100) NULL
)
GO
IF OBJECT_ID('dbo.Proc_ScripMasterMerge') IS NOT NULL DROP PROCEDURE dbo.Proc_ScripMasterMerge
GO
-- The body the scrip master upload procedures share: @Select (a select list and FROM over a staging table) gives
-- scripcode, name, series, expiry (as the file gives it), option type, strike, lot, tick size, allowed (Y/N) and
-- underlying; its rows carry into @Target (ScripMaster, ScripMasterMCX or ScripMasterNCDEX) under @Exch/@ExchType:
-- scrips already there take the file's values (their rates stay), new scrips are added; each is stamped with the time.
CREATE PROCEDURE dbo.Proc_ScripMasterMerge
    @Target varchar(30),
    @Exch varchar(2),
    @ExchType varchar(2),
    @Select varchar(4000)
AS
BEGIN
    SET NOCOUNT ON
    CREATE TABLE #M (ScripCode varchar(50), Name varchar(100), Series varchar(20), Expiry varchar(50), CPType varchar(10),
        StrikeRate varchar(50), MktLot varchar(50), TickSize varchar(50), Allowed varchar(5), Underlying varchar(100))
    DECLARE @sql varchar(8000), @Keys varchar(200), @Und varchar(100)
    SET @sql = 'INSERT INTO #M SELECT ' + @Select
    EXEC (@sql)
    CREATE TABLE #S (ScripCode int, Name varchar(50), Series varchar(10), Expiry int, CPType varchar(2), StrikeRate float,
        MktLot int, TickSize float, Allowed char(1), Underlying varchar(50), Stamp int)
    INSERT INTO #S
    SELECT CONVERT(int, CONVERT(float, ScripCode)), LTRIM(RTRIM(Name)), ISNULL(LTRIM(RTRIM(Series)), ''), dbo.ExpiryN(Expiry),
        CASE WHEN UPPER(LTRIM(RTRIM(CPType))) IN ('CE', 'PE', 'CA', 'PA') THEN UPPER(LTRIM(RTRIM(CPType))) ELSE '' END,
        CASE WHEN ISNUMERIC(StrikeRate) = 1 THEN CONVERT(float, StrikeRate) ELSE 0 END,
        CASE WHEN ISNUMERIC(MktLot) = 1 THEN CONVERT(int, CONVERT(float, MktLot)) ELSE 0 END,
        CASE WHEN ISNUMERIC(TickSize) = 1 THEN CONVERT(float, TickSize) ELSE 0 END,
        CASE WHEN Allowed IN ('Y', 'N') THEN Allowed ELSE 'Y' END, LTRIM(RTRIM(Underlying)), DATEDIFF(second, '1980-01-01', GETDATE())
    FROM #M
    WHERE ISNUMERIC(ScripCode) = 1 AND LTRIM(ISNULL(Name, '')) <> ''
    SET @Keys = 'T.Exch = ''' + @Exch + ''' AND T.ExchType = ''' + @ExchType + ''' AND T.ScripCode = S.ScripCode'
    SET @Und = CASE WHEN @Target = 'ScripMaster' THEN '' ELSE 'Underlying' END
    SET @sql = 'UPDATE T SET Name = S.Name, Series = S.Series, Expiry = S.Expiry, CPType = S.CPType, StrikeRate = S.StrikeRate, ' +
        'MktLot = S.MktLot, TickSize = S.TickSize, AllowedToTrade = S.Allowed, AllowedInMaster = S.Allowed, RecordUpdatedOn = S.Stamp' +
        CASE WHEN @Und = '' THEN '' ELSE ', Underlying = S.Underlying' END + ' FROM dbo.' + @Target + ' T INNER JOIN #S S ON ' + @Keys
    EXEC (@sql)
    SET @sql = 'INSERT INTO dbo.' + @Target + ' (Exch, ExchType, ScripCode, Name, Series, Expiry, CPType, StrikeRate, MktLot, TickSize, ' +
        'AllowedToTrade, AllowedInMaster, RecordUpdatedOn' + CASE WHEN @Und = '' THEN '' ELSE ', Underlying' END + ') SELECT ''' + @Exch +
        ''', ''' + @ExchType + ''', S.ScripCode, S.Name, S.Series, S.Expiry, S.CPType, S.StrikeRate, S.MktLot, S.TickSize, S.Allowed, ' +
        'S.Allowed, S.Stamp' + CASE WHEN @Und = '' THEN '' ELSE ', S.Underlying' END +
        ' FROM #S S WHERE NOT EXISTS (SELECT 1 FROM dbo.' + @Target + ' T WHERE ' + @Keys + ')'
    EXEC (@sql)
    DROP TABLE #M
    DROP TABLE #S
END
GO
IF OBJECT_ID('dbo.Proc_scripMasterUploadFNO') IS NOT NULL DROP PROCEDURE dbo.Proc_scripMasterUploadFNO
GO
-- MasterUpdates clsNDMasterUpdate.ReadFNOMaster: the NSE F&O contracts (scripmastertempfno), the instrument (FUTIDX, OPTSTK, ...)
-- as their series and InstrumentName: into ScripMaster (N/D).
CREATE PROCEDURE dbo.Proc_scripMasterUploadFNO
AS
BEGIN
    EXEC dbo.Proc_ScripMasterMerge 'ScripMaster', 'N', 'D',
        'scripcode, name, InstrumentName, expiry, cptype, strikerate, mktlot, ticksize, allowedtotrade, NULL
        FROM dbo.scripmastertempfno'
    UPDATE dbo.ScripMaster SET InstrumentName = Series WHERE Exch = 'N' AND ExchType = 'D'
END
GO
IF OBJECT_ID('dbo.Proc_scripMasterUploadNSECurr') IS NOT NULL DROP PROCEDURE dbo.Proc_scripMasterUploadNSECurr
GO
-- clsNCurrMasterUpdate.ReadNCUCMaster: the NSE currency contracts (scripmastertemp): into ScripMaster (N/U).
CREATE PROCEDURE dbo.Proc_scripMasterUploadNSECurr
AS
    EXEC dbo.Proc_ScripMasterMerge 'ScripMaster', 'N', 'U',
        'scripcode, name, series, expiry, cptype, strikerate, mktlot, ticksize, allowedtotrade, NULL FROM
        dbo.scripmastertemp'
GO
IF OBJECT_ID('dbo.Proc_scripMasterUploadBCNew') IS NOT NULL DROP PROCEDURE dbo.Proc_scripMasterUploadBCNew
GO
-- clsBCMasterUpdate.ReadBCMaster, clsBCMasterUpdateNew.ReadBCMaster: the BSE cash scrips (scripmastertemp) with
-- their ISIN: into ScripMaster (B/C).
CREATE PROCEDURE dbo.Proc_scripMasterUploadBCNew
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_ScripMasterMerge 'ScripMaster', 'B', 'C',
        'scripcode, name, series, NULL, NULL, 0, mktlot, ticksize, allowedtotrade, NULL FROM dbo.scripmastertemp'
    UPDATE S SET ISIN = T.ISIN FROM dbo.ScripMaster S INNER JOIN dbo.scripmastertemp T ON S.Exch = 'B' AND S.ExchType = 'C' AND S.ScripCode = T.scripcode
    WHERE ISNULL(T.ISIN, '') <> ''
END
GO
IF OBJECT_ID('dbo.Proc_ScripMasterUploadBD') IS NOT NULL DROP PROCEDURE dbo.Proc_ScripMasterUploadBD
GO
-- clsBFMasterUpdate.ReadBFMaster: the BSE derivatives series (BSESERIES_Mst), named by their underlying: into ScripMaster (B/D).
CREATE PROCEDURE dbo.Proc_ScripMasterUploadBD
AS
    EXEC dbo.Proc_ScripMasterMerge 'ScripMaster', 'B', 'D',
        'Scripcode, CASE WHEN ISNULL(AssetCode, '''') <> '''' THEN AssetCode ELSE ScripID END, SeriesType,
        ExpirationDate, CASE CallPutFlag WHEN ''C'' THEN ''CE'' WHEN ''P'' THEN ''PE'' ELSE CallPutFlag END,
        StrikePrice, MarketLot, TickSize, ''Y'', AssetCode FROM dbo.BSESERIES_Mst'
GO
IF OBJECT_ID('dbo.Proc_scripMasterUploadBCOnew') IS NOT NULL DROP PROCEDURE dbo.Proc_scripMasterUploadBCOnew
GO
-- clsBCOMasterUpdate.ReadBCOMaster: the BSE scrip file (bsecontMasternew), active scrips allowed, with their ISIN: into ScripMaster (B/C).
CREATE PROCEDURE dbo.Proc_scripMasterUploadBCOnew
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_ScripMasterMerge 'ScripMaster', 'B', 'C',
        'ScripCode, ScripId, GroupName, NULL, NULL, 0, MktLot, TickSize, CASE WHEN Status IN (''Active'', ''A'',
        ''1'') THEN ''Y'' ELSE ''N'' END, NULL FROM dbo.bsecontMasternew'
    UPDATE S SET ISIN = T.ISIN FROM dbo.ScripMaster S INNER JOIN dbo.bsecontMasternew T ON S.Exch = 'B' AND S.ExchType = 'C'
        AND CONVERT(varchar(20), S.ScripCode) = LTRIM(RTRIM(T.ScripCode))
    WHERE ISNULL(T.ISIN, '') <> ''
END
GO
IF OBJECT_ID('dbo.Proc_scripMasterUploadBseComm') IS NOT NULL DROP PROCEDURE dbo.Proc_scripMasterUploadBseComm
GO
-- clsBseCommMasterUpdate.ReadBseCommMaster, clsCommonMasterUpdate (BSE commodity): ScripMasterTempBseComm: into ScripMaster (B/M).
CREATE PROCEDURE dbo.Proc_scripMasterUploadBseComm
AS
    EXEC dbo.Proc_ScripMasterMerge 'ScripMaster', 'B', 'M',
        'Token, Symbol, Series, ExpiryDate, OptionType, StrikePrice, LotSize, TickSize, ''Y'', Symbol FROM
        dbo.ScripMasterTempBseComm'
GO
IF OBJECT_ID('dbo.Proc_scripMasterUploadNseComm') IS NOT NULL DROP PROCEDURE dbo.Proc_scripMasterUploadNseComm
GO
-- clsCommonMasterUpdate.ReadMaster (NSE commodity, NEATCO|; also the post step of configured uploads):
-- ScripMasterTempNseComm, strike and tick in paise: into ScripMaster (N/G).
CREATE PROCEDURE dbo.Proc_scripMasterUploadNseComm
AS
    EXEC dbo.Proc_ScripMasterMerge 'ScripMaster', 'N', 'G',
        'Token, Symbol, Series, ExpiryDate, OptionType, CASE WHEN ISNUMERIC(StrikePrice) = 1 THEN CONVERT(float,
        StrikePrice) / 100 ELSE 0 END, BoardLotQuantity, CASE WHEN ISNUMERIC(TickSize) = 1 THEN CONVERT(float,
        TickSize) / 100 ELSE 0 END, CASE PermittedToTrade WHEN ''1'' THEN ''Y'' ELSE ''N'' END, Symbol FROM
        dbo.ScripMasterTempNseComm'
GO
IF OBJECT_ID('dbo.Proc_scripMasterUploadBSECurr') IS NOT NULL DROP PROCEDURE dbo.Proc_scripMasterUploadBSECurr
GO
-- clsBSE_CUMasterUpdate.ReadMaster: the BSE currency contracts (ScripMasterBSESX): into ScripMaster (B/U).
CREATE PROCEDURE dbo.Proc_scripMasterUploadBSECurr
AS
    EXEC dbo.Proc_ScripMasterMerge 'ScripMaster', 'B', 'U',
        'SeriesID, Symbol, InstrumentType, Expiry, OptionType, StrikePrice, LotSize, TickSize, CASE WHEN DeleteFlag
        = ''Y'' THEN ''N'' ELSE ''Y'' END, Symbol FROM dbo.ScripMasterBSESX'
GO
IF OBJECT_ID('dbo.Proc_scripMasterUploadMCX') IS NOT NULL DROP PROCEDURE dbo.Proc_scripMasterUploadMCX
GO
-- clsMCXMasterUpdate.ReadMaster: the MCX commodity contracts (MCXScripMaster): into ScripMasterMCX (M/M).
CREATE PROCEDURE dbo.Proc_scripMasterUploadMCX
AS
    EXEC dbo.Proc_ScripMasterMerge 'ScripMasterMCX', 'M', 'M',
        'Unique_Identifier, Contract_Code, Instrument_ID, Expiry_Date, Option_Type, Strike_Price, Tradable_Lot,
        Price_Tick, CASE WHEN Record_Deleted = ''Y'' THEN ''N'' ELSE ''Y'' END, Commodity_Asset FROM
        dbo.MCXScripMaster'
GO
IF OBJECT_ID('dbo.Proc_scripMasterUploadMCXCurr') IS NOT NULL DROP PROCEDURE dbo.Proc_scripMasterUploadMCXCurr
GO
-- clsMCX_CUMasterUpdate.ReadMaster: the MCX-SX currency contracts (MCXScripMaster): into ScripMasterMCX (M/U).
CREATE PROCEDURE dbo.Proc_scripMasterUploadMCXCurr
AS
    EXEC dbo.Proc_ScripMasterMerge 'ScripMasterMCX', 'M', 'U',
        'Unique_Identifier, Contract_Code, Instrument_ID, Expiry_Date, Option_Type, Strike_Price, Tradable_Lot,
        Price_Tick, CASE WHEN Record_Deleted = ''Y'' THEN ''N'' ELSE ''Y'' END, Commodity_Asset FROM
        dbo.MCXScripMaster'
GO
IF OBJECT_ID('dbo.Proc_scripMasterUploadNSEL') IS NOT NULL DROP PROCEDURE dbo.Proc_scripMasterUploadNSEL
GO
-- clsNSELMasterUpdate.ReadNSELMaster: the NSEL contracts (NSELSCRIPMASTER): into ScripMaster (N/S).
CREATE PROCEDURE dbo.Proc_scripMasterUploadNSEL
AS
    EXEC dbo.Proc_ScripMasterMerge 'ScripMaster', 'N', 'S',
        'Unique_Identifier, Contract_Code, Instrument_ID, Expiry_Date, Option_Type, Strike_Price, Tradable_Lot,
        Price_Tick, CASE WHEN Record_Deleted = ''Y'' THEN ''N'' ELSE ''Y'' END, Commodity_Asset FROM
        dbo.NSELSCRIPMASTER'
GO
IF OBJECT_ID('dbo.Proc_scripMasterUploadMCXBCP') IS NOT NULL DROP PROCEDURE dbo.Proc_scripMasterUploadMCXBCP
GO
-- clsMCXScripMaster.ReadMaster: the MCX contracts of the BCP layout (MCXScripMasterBcp): into ScripMasterMCX (M/M).
CREATE PROCEDURE dbo.Proc_scripMasterUploadMCXBCP
AS
    EXEC dbo.Proc_ScripMasterMerge 'ScripMasterMCX', 'M', 'M',
        'Inst_Identifier, Inst_Name, Inst_Type, Last_Trd_Date, Option_Type, Strike_Price, Lot_Size, Tick_Size, CASE
        Permit_Trd WHEN ''0'' THEN ''N'' ELSE ''Y'' END, Name_of_Und_Comm FROM dbo.MCXScripMasterBcp'
GO
IF OBJECT_ID('dbo.Proc_scripMasterUploadMCXEQ') IS NOT NULL DROP PROCEDURE dbo.Proc_scripMasterUploadMCXEQ
GO
-- clsMCXSXCASHMasterUpdate.ReadMaster: the MCX-SX cash securities (MCXEQScripMaster): into ScripMaster (M/C).
CREATE PROCEDURE dbo.Proc_scripMasterUploadMCXEQ
AS
    EXEC dbo.Proc_ScripMasterMerge 'ScripMaster', 'M', 'C',
        'Token, Symbol, Series, ExpiryDate, OptionType, StrikePrice, RegularLot, PriceTick, CASE PermittedToTrade
        WHEN ''0'' THEN ''N'' ELSE ''Y'' END, AssetName FROM dbo.MCXEQScripMaster'
GO
IF OBJECT_ID('dbo.Proc_scripMasterUploadMCXSXFNO') IS NOT NULL DROP PROCEDURE dbo.Proc_scripMasterUploadMCXSXFNO
GO
-- clsMCXSXFNOMasterUpdate.ReadMaster: the MCX-SX F&O contracts (MCXSXFNOScripMaster): into ScripMaster (M/D).
CREATE PROCEDURE dbo.Proc_scripMasterUploadMCXSXFNO
AS
    EXEC dbo.Proc_ScripMasterMerge 'ScripMaster', 'M', 'D',
        'Token, Symbol, Series, ExpiryDate, OptionType, StrikePrice, RegularLot, PriceTick, CASE PermittedToTrade
        WHEN ''0'' THEN ''N'' ELSE ''Y'' END, AssetName FROM dbo.MCXSXFNOScripMaster'
GO
IF OBJECT_ID('dbo.PROC_ScripMasterUploadNCDEX') IS NOT NULL DROP PROCEDURE dbo.PROC_ScripMasterUploadNCDEX
GO
-- clsNXMasterUpdate.ReadNCDEXMaster: the NCDEX contracts (ScripMastertempNCDEX) with their price quotation: into ScripMasterNCDEX (N/X).
CREATE PROCEDURE dbo.PROC_ScripMasterUploadNCDEX
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_ScripMasterMerge 'ScripMasterNCDEX', 'N', 'X',
        'ScripCode, Symbol, Series, ExpiryDate, OptionType, StrikePrice, BoardLotQuantity, TickSize, CASE
        PermittedToTrade WHEN ''0'' THEN ''N'' ELSE ''Y'' END, SymbolForAsset FROM dbo.ScripMastertempNCDEX'
    UPDATE S SET Price_Numerator = CONVERT(float, T.PriceNum), Price_Denominator = CONVERT(float, T.PriceDen)
    FROM dbo.ScripMasterNCDEX S INNER JOIN dbo.ScripMastertempNCDEX T ON S.Exch = 'N' AND S.ExchType = 'X' AND CONVERT(varchar(20), S.ScripCode) = LTRIM(RTRIM(T.ScripCode))
    WHERE ISNUMERIC(T.PriceNum) = 1 AND ISNUMERIC(T.PriceDen) = 1 AND CONVERT(float, T.PriceDen) <> 0
END
GO
IF OBJECT_ID('dbo.proc_scripmasterICEXupload') IS NOT NULL DROP PROCEDURE dbo.proc_scripmasterICEXupload
GO
-- clsIMMasterUpdate.ReadICEXMaster: the ICEX contracts (ICEXScripmaster): into ScripMaster (I/M).
CREATE PROCEDURE dbo.proc_scripmasterICEXupload
AS
    EXEC dbo.Proc_ScripMasterMerge 'ScripMaster', 'I', 'M',
        'Unique_Identifier, Contract_Code, Instrument_Type, Expiry_Date, NULL, 0, Trading_Lot, Price_Tick, ''Y'',
        Commodity_Asset FROM dbo.ICEXScripmaster'
GO
IF OBJECT_ID('dbo.Proc_scripmasterdgcx') IS NOT NULL DROP PROCEDURE dbo.Proc_scripmasterdgcx
GO
-- clsDGCXMasterUpdate.ReadDGCXMaster: the DGCX contracts (scripmasterdgcxtemp): into ScripMaster (DG/G).
CREATE PROCEDURE dbo.Proc_scripmasterdgcx
AS
    EXEC dbo.Proc_ScripMasterMerge 'ScripMaster', 'DG', 'G',
        'ScripCode, Symbol, InstrumentName, ExpiryDate, OptionType, StrikePrice, LotSize, TickSize, ''Y'', Symbol
        FROM dbo.scripmasterdgcxtemp'
GO
IF OBJECT_ID('dbo.Proc_ScripMasterUploadBC') IS NOT NULL DROP PROCEDURE dbo.Proc_ScripMasterUploadBC
GO
-- clsBCMasterUpdateNew.ReadBCMaster1: the BSE cash scrips, as Proc_scripMasterUploadBCNew.
CREATE PROCEDURE dbo.Proc_ScripMasterUploadBC
AS
    EXEC dbo.Proc_scripMasterUploadBCNew
GO
IF OBJECT_ID('dbo.Proc_scripMasterUpload') IS NOT NULL DROP PROCEDURE dbo.Proc_scripMasterUpload
GO
-- clsBCMasterUpdate.ReadBCMasterold, clsBCMasterUpdateNew.ReadBCMasterold: the BSE cash scrips, as Proc_scripMasterUploadBCNew.
CREATE PROCEDURE dbo.Proc_scripMasterUpload
AS
    EXEC dbo.Proc_scripMasterUploadBCNew
GO
IF OBJECT_ID('dbo.Proc_ScripISINMasterUpload') IS NOT NULL DROP PROCEDURE dbo.Proc_ScripISINMasterUpload
GO
-- MasterUpdates clsBDMasterupdate.ReadBCDetails/ReadBCDetailsold/ReadBCISIN, clsBFMasterUpdate.ReadBCDetailsold/ReadBCISIN: the
-- ISIN (and, where the file gives one, the tick size) of each BSE cash scrip (scripmastertempbc) into ScripMaster.
CREATE PROCEDURE dbo.Proc_ScripISINMasterUpload
AS
BEGIN
    SET NOCOUNT ON
    UPDATE S SET ISIN = CASE WHEN ISNULL(T.isin, '') <> '' THEN T.isin ELSE S.ISIN END,
        TickSize = CASE WHEN ISNULL(T.ticksize, 0) > 0 THEN T.ticksize ELSE S.TickSize END
    FROM dbo.ScripMaster S INNER JOIN dbo.scripmastertempbc T ON S.Exch = 'B' AND S.ExchType = 'C' AND S.ScripCode = T.scripcode
END
GO
IF OBJECT_ID('dbo.Proc_ScripISINMasterUploadnew') IS NOT NULL DROP PROCEDURE dbo.Proc_ScripISINMasterUploadnew
GO
-- clsBCMasterUpdate.ReadBCISIN, clsBCMasterUpdateNew.ReadBCISIN: the ISIN of each BSE cash scrip (bseisin) into ScripMaster.
CREATE PROCEDURE dbo.Proc_ScripISINMasterUploadnew
AS
BEGIN
    SET NOCOUNT ON
    UPDATE S SET ISIN = T.isin
    FROM dbo.ScripMaster S INNER JOIN dbo.bseisin T ON S.Exch = 'B' AND S.ExchType = 'C' AND S.ScripCode = T.scripcode
    WHERE ISNULL(T.isin, '') <> ''
END
GO
IF OBJECT_ID('dbo.Proc_ScripMasterUploadnew_PRE') IS NOT NULL DROP PROCEDURE dbo.Proc_ScripMasterUploadnew_PRE
GO
-- clsCommonMasterUpdate.ReadMaster, before a commodity contract file is staged: its staging table (@TempTableName)
-- emptied and the segment's expired contracts (@Seg: 17 NSE, 18 BSE commodity) out of ScripMaster.
CREATE PROCEDURE dbo.Proc_ScripMasterUploadnew_PRE
    @Seg int,
    @TempTableName varchar(100)
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @sql varchar(300)
    SET @sql = 'DELETE FROM dbo.' + @TempTableName
    EXEC (@sql)
    DELETE FROM dbo.ScripMaster
    WHERE Exch = CASE @Seg WHEN 18 THEN 'B' ELSE 'N' END AND ExchType = CASE @Seg WHEN 18 THEN 'M' ELSE 'G' END AND Expiry > 0 AND dbo.ntod(Expiry) < GETDATE()
END
GO
IF OBJECT_ID('dbo.proc_GetExch') IS NOT NULL DROP PROCEDURE dbo.proc_GetExch
GO
-- xHawkEyeDataLayer clsBusLogic.GetExch (MasterUpdates clsMasterUpdates, xHawkEyeServer mdlCommon): the exchanges and segments the scrip masters hold,
-- with the number of scrips of each.
CREATE PROCEDURE dbo.proc_GetExch
AS
BEGIN
    SET NOCOUNT ON
    SELECT Exch, ExchType, COUNT(*) Scrips FROM dbo.ScripMaster WITH (NOLOCK) GROUP BY Exch, ExchType
    UNION ALL
    SELECT Exch, ExchType, COUNT(*) FROM dbo.ScripMasterMCX WITH (NOLOCK) GROUP BY Exch, ExchType
    UNION ALL
    SELECT Exch, ExchType, COUNT(*) FROM dbo.ScripMasterNCDEX WITH (NOLOCK) GROUP BY Exch, ExchType
    ORDER BY 1, 2
END
GO
IF OBJECT_ID('dbo.Proc_GetScripDetails') IS NOT NULL DROP PROCEDURE dbo.Proc_GetScripDetails
GO
-- xHawkEyeDataLayer clsBusLogic.GetScripMasterDetails (xHawkEyeServer clsOrders, clsTrades): the scrip master rows of a scrip code (or name);
-- InstrumentName is the derivative's series (FUTIDX, OPTSTK, ...).
CREATE PROCEDURE dbo.Proc_GetScripDetails
    @ScripCode varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT Exch, ExchType, ScripCode, Name, Series, Series InstrumentName, MktLot, Expiry, CPType, StrikeRate, LastRate, PreviousClose,
        TickSize, ISIN
    FROM dbo.ScripMaster WITH (NOLOCK)
    WHERE CONVERT(varchar(20), ScripCode) = LTRIM(RTRIM(@ScripCode)) OR Name = LTRIM(RTRIM(@ScripCode))
    ORDER BY Exch, ExchType, ScripCode
END
GO
IF OBJECT_ID('dbo.Proc_CheckFileImport') IS NOT NULL DROP PROCEDURE dbo.Proc_CheckFileImport
GO
-- xHawkEyeServer mdlCommon.ValidateFilename, MasterUpdates frmMasterImport.ValidateFilename: ISValid 1 when the file name fits what the
-- configured import of @TableName (or @FileType) takes: its extensions (FileImport.Extensions, "*.csv;*.txt"), else any.
CREATE PROCEDURE dbo.Proc_CheckFileImport
    @FileName varchar(300),
    @TableName varchar(100),
    @FileType varchar(50) = ''
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Ext varchar(200), @FileExt varchar(20)
    SELECT TOP 1 @Ext = ISNULL(Extensions, '*.*') FROM dbo.FileImport WITH (NOLOCK)
    WHERE TableName = @TableName OR (@FileType <> '' AND FileType = @FileType)
    SET @FileExt = ''
    WHILE CHARINDEX('.', @FileName) > 0
    BEGIN
        SET @FileName = SUBSTRING(@FileName, CHARINDEX('.', @FileName) + 1, 300)
        SET @FileExt = '.' + @FileName
    END
    SELECT CASE WHEN @Ext IS NULL OR CHARINDEX('*.*', @Ext) > 0 OR (@FileExt <> '' AND CHARINDEX('*' + @FileExt, @Ext) > 0)
                THEN 1 ELSE 0 END ISValid
END
GO
IF OBJECT_ID('dbo.XmlField') IS NOT NULL DROP FUNCTION dbo.XmlField
GO
-- The text of element <@Tag> in one row of a DataTable's XML (xHawkEyeServer SaveThruXML: DataTable.WriteXml), unescaped; ''
-- where the row has no such element (WriteXml leaves out empty values).
CREATE FUNCTION dbo.XmlField (@Row nvarchar(4000), @Tag varchar(100))
RETURNS nvarchar(1000)
AS
BEGIN
    DECLARE @p int, @e int
    SET @p = CHARINDEX('<' + @Tag + '>', @Row)
    IF @p = 0 RETURN ''
    SET @p = @p + LEN(@Tag) + 2
    SET @e = CHARINDEX('</' + @Tag + '>', @Row, @p)
    IF @e = 0 RETURN ''
    RETURN REPLACE(REPLACE(REPLACE(SUBSTRING(@Row, @p, @e - @p), '&lt;', '<'), '&gt;', '>'), '&amp;', '&')
END
GO
IF OBJECT_ID('dbo.Proc_UpdateISINMasterXML') IS NOT NULL DROP PROCEDURE dbo.Proc_UpdateISINMasterXML
GO
-- xHawkEyeServer frmFileImport1 btnImport_Click (group NSEBSEMapping): the mapping file's rows as XML (elements ISINMasterData);
-- each ISIN's row in ScripNseBseMapping is replaced by the file's.
CREATE PROCEDURE dbo.Proc_UpdateISINMasterXML
    @ISINMasterData nvarchar(max)
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @x nvarchar(max), @r nvarchar(4000), @e int
    SET @x = @ISINMasterData
    CREATE TABLE #R (ISIN varchar(20), NSESymbol varchar(50), Series varchar(10), BSESymbol varchar(50), ScripCode varchar(20),
        Active varchar(5), AorZCat varchar(5), LDCode varchar(20))
    WHILE CHARINDEX('<ISINMasterData>', @x) > 0
    BEGIN
        SET @x = SUBSTRING(@x, CHARINDEX('<ISINMasterData>', @x) + 16, LEN(@x))
        SET @e = CHARINDEX('</ISINMasterData>', @x)
        SET @r = LEFT(@x, @e - 1)
        INSERT INTO #R VALUES (dbo.XmlField(@r, 'ISIN'), dbo.XmlField(@r, 'NSESymbol'), dbo.XmlField(@r, 'Series'),
            dbo.XmlField(@r, 'BSESymbol'), dbo.XmlField(@r, 'ScripCode'), dbo.XmlField(@r, 'Active'), dbo.XmlField(@r, 'AorZCat'),
            dbo.XmlField(@r, 'LDCode'))
    END
    DELETE FROM #R WHERE LTRIM(ISIN) = ''
    DELETE FROM dbo.ScripNseBseMapping WHERE ISIN IN (SELECT ISIN FROM #R)
    INSERT INTO dbo.ScripNseBseMapping (ISIN, NSESymbol, Series, BSESymbol, ScripCode, Active, AorZCat, LDCode)
    SELECT ISIN, NSESymbol, Series, BSESymbol, ScripCode, Active, AorZCat, LDCode FROM #R
    DROP TABLE #R
END
GO
IF OBJECT_ID('dbo.Proc_UpdateTradesFNOXML') IS NOT NULL DROP PROCEDURE dbo.Proc_UpdateTradesFNOXML
GO
-- xHawkEyeServer frmFileImport1 btnImport_Click (group TradenseFNO): an NSE F&O trade file's rows as XML (elements TradesFNOData,
-- the columns of TradeNSEFNOUpload), staged and moved into Trades as the trade reader's pass is (Proc_TradeNSEFNOUpload).
CREATE PROCEDURE dbo.Proc_UpdateTradesFNOXML
    @TradesFNOData nvarchar(max)
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @x nvarchar(max), @r nvarchar(4000), @e int
    SET @x = @TradesFNOData
    TRUNCATE TABLE dbo.TradeNSEFNOUpload
    WHILE CHARINDEX('<TradesFNOData>', @x) > 0
    BEGIN
        SET @x = SUBSTRING(@x, CHARINDEX('<TradesFNOData>', @x) + 15, LEN(@x))
        SET @e = CHARINDEX('</TradesFNOData>', @x)
        SET @r = LEFT(@x, @e - 1)
        INSERT INTO dbo.TradeNSEFNOUpload (TradeNo, TradeStatus, InstType, ScripID, Expiry, StrikePrice, OptType, ScripName, BuySell,
            TradeQty, TrdPrice, ProClient, TradersAccNo, UserId, TradeTime, OrderNo, CTCLID)
        VALUES (dbo.XmlField(@r, 'TradeNo'), dbo.XmlField(@r, 'TradeStatus'), dbo.XmlField(@r, 'InstType'), dbo.XmlField(@r, 'ScripID'),
            dbo.XmlField(@r, 'Expiry'), dbo.XmlField(@r, 'StrikePrice'), dbo.XmlField(@r, 'OptType'), dbo.XmlField(@r, 'ScripName'),
            dbo.XmlField(@r, 'BuySell'), dbo.XmlField(@r, 'TradeQty'), dbo.XmlField(@r, 'TrdPrice'), dbo.XmlField(@r, 'ProClient'),
            dbo.XmlField(@r, 'TradersAccNo'), dbo.XmlField(@r, 'UserId'), dbo.XmlField(@r, 'TradeTime'), dbo.XmlField(@r, 'OrderNo'),
            dbo.XmlField(@r, 'CTCLID'))
    END
    EXEC dbo.Proc_TradeNSEFNOUpload
END
GO
IF OBJECT_ID('dbo.PROC_TRUNCATETEMPTABLE') IS NOT NULL DROP PROCEDURE dbo.PROC_TRUNCATETEMPTABLE
GO
-- The pre-step of a configured upload (xHawkEyeServer clsUploadData, frmFileImport, frmBODProcess DoPreSPProcess): the table the
-- file is loaded into is emptied first.
CREATE PROCEDURE dbo.PROC_TRUNCATETEMPTABLE
    @TableName varchar(100)
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @sql varchar(300)
    SET @sql = 'TRUNCATE TABLE dbo.' + @TableName
    EXEC (@sql)
END
GO
IF OBJECT_ID('dbo.PROC_EXPOSUREMARGINUploadNew') IS NOT NULL DROP PROCEDURE dbo.PROC_EXPOSUREMARGINUploadNew
GO
-- The configured upload of the NSE ELM file (clsUploadFile.FileToTableNew, table EXPOSUREMARGIN): returns the lines that
-- give no underlying or no rate and takes them out; each row's total is its exposure plus additional exposure margin.
CREATE PROCEDURE dbo.PROC_EXPOSUREMARGINUploadNew
AS
BEGIN
    SET NOCOUNT ON
    SELECT SrNo, ScripName, InstType, ExposureMgn, AddExpMgn FROM dbo.ExposureMargin
    WHERE LTRIM(ISNULL(ScripName, '')) = '' OR ExposureMgn IS NULL
    DELETE FROM dbo.ExposureMargin WHERE LTRIM(ISNULL(ScripName, '')) = '' OR ExposureMgn IS NULL
    UPDATE dbo.ExposureMargin SET ScripName = LTRIM(RTRIM(ScripName)), AddExpMgn = ISNULL(AddExpMgn, 0),
        TotalExpMgn = ExposureMgn + ISNULL(AddExpMgn, 0)
END
GO
IF OBJECT_ID('dbo.PROC_CUSTOMERMASTERUPLOADUploadNew') IS NOT NULL DROP PROCEDURE dbo.PROC_CUSTOMERMASTERUPLOADUploadNew
GO
-- The configured upload of the client master file (clsUploadFile, table CUSTOMERMASTERUPLOAD): each client of the file
-- replaces its CUSTOMERMASTER row; returns the lines without a client code, which are not taken.
CREATE PROCEDURE dbo.PROC_CUSTOMERMASTERUPLOADUploadNew
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.CUSTOMERMASTERUPLOAD WHERE LTRIM(ISNULL(ClientCode, '')) = ''
    DELETE FROM dbo.CUSTOMERMASTER WHERE ClientCode IN (SELECT LTRIM(RTRIM(ClientCode)) FROM dbo.CUSTOMERMASTERUPLOAD)
    INSERT INTO dbo.CUSTOMERMASTER (ClientCode, ClientName, BranchID, GroupCode, FamilyCode, SubBrokerCode, DealerCode, ProductCode,
        BusinessType, ExposureLimit, MarginLimit, Active, Mobile, Email, PAN)
    SELECT DISTINCT LTRIM(RTRIM(ClientCode)), ClientName, BranchID, GroupCode, FamilyCode, SubBrokerCode, DealerCode,
        CASE WHEN ISNUMERIC(ProductCode) = 1 THEN CONVERT(int, ProductCode) ELSE 1 END, ISNULL(NULLIF(BusinessType, ''), 'E'),
        CASE WHEN ISNUMERIC(ExposureLimit) = 1 THEN CONVERT(float, ExposureLimit) ELSE 0 END,
        CASE WHEN ISNUMERIC(MarginLimit) = 1 THEN CONVERT(float, MarginLimit) ELSE 0 END, ISNULL(NULLIF(Active, ''), 'Y'), Mobile, Email, PAN
    FROM dbo.CUSTOMERMASTERUPLOAD
    WHERE LTRIM(ISNULL(ClientCode, '')) <> ''
END
GO
IF OBJECT_ID('dbo.ClientActivation') IS NOT NULL DROP TABLE dbo.ClientActivation
GO
-- Masters > LDFile Import ("Client Activation Data", frmFileImport1 group LDFile): the back office's client activation
-- file as read, by position (clsUploadFile.FileToTable): the client and whether it is active, Y or N.
CREATE TABLE dbo.ClientActivation (
    ClientCode varchar(20) NULL, Active varchar(5) NULL
)
GO
INSERT INTO dbo.FileImport (FileGroup, FileType, FileName, TableName, Description, IgnoreFirstLine, Extensions, sequence, PreSP, Segment)
VALUES ('LDFile', 'LDFile', '', 'ClientActivation', 'Client activation (client, Y or N)', 0, '*.csv', 1, '', 0)
GO
IF OBJECT_ID('dbo.PROC_ClientActivationUploadNew') IS NOT NULL DROP PROCEDURE dbo.PROC_ClientActivationUploadNew
GO
-- clsUploadFile.FileToTable after the client activation file (Masters > LDFile Import): each client of the master that
-- the file lists with Y or N takes it as its Active flag; the file's rows are then let go.
CREATE PROCEDURE dbo.PROC_ClientActivationUploadNew
AS
BEGIN
    SET NOCOUNT ON
    UPDATE C SET Active = UPPER(LTRIM(RTRIM(A.Active)))
    FROM dbo.CUSTOMERMASTER C INNER JOIN dbo.ClientActivation A ON C.ClientCode = LTRIM(RTRIM(A.ClientCode))
    WHERE UPPER(LTRIM(RTRIM(A.Active))) IN ('Y', 'N')
    DELETE FROM dbo.ClientActivation
END
GO
IF OBJECT_ID('dbo.PROC_CheckCustomer') IS NOT NULL DROP PROCEDURE dbo.PROC_CheckCustomer
GO
-- xHawkEyeServer clsUploadFile.FileToTableNew before a client master upload: during market hours (09:00 to 15:30) of a day that
-- already has trades it returns that day's trade count, and the upload is refused; otherwise no result.
CREATE PROCEDURE dbo.PROC_CheckCustomer
AS
BEGIN
    SET NOCOUNT ON
    IF CONVERT(varchar(8), GETDATE(), 108) BETWEEN '09:00:00' AND '15:30:00'
        AND EXISTS (SELECT 1 FROM dbo.Trades WHERE TradeDate = CONVERT(date, GETDATE()))
        SELECT COUNT(*) TradesToday FROM dbo.Trades WHERE TradeDate = CONVERT(date, GETDATE())
END
GO
IF OBJECT_ID('dbo.Proc_FileUploadLogs') IS NOT NULL DROP PROCEDURE dbo.Proc_FileUploadLogs
GO
-- xHawkEyeServer clsUploadFile.FileToTableNew after a configured upload (@FileName: the upload's description): today's upload log
-- lines of that upload, written into its log file.
CREATE PROCEDURE dbo.Proc_FileUploadLogs
    @FileName varchar(300)
AS
BEGIN
    SET NOCOUNT ON
    SELECT U.FileName, U.FileType, U.Status, dbo.ntod(U.UploadedOn) UploadedOn
    FROM dbo.UploadLog U
    WHERE (U.FileName = @FileName OR U.FileType = @FileName
           OR U.FileType IN (SELECT F.FileType FROM dbo.FileImport F WHERE F.Description = @FileName))
      AND U.UploadedOn >= DATEDIFF(second, '1980-01-01', CONVERT(date, GETDATE()))
    ORDER BY U.UploadedOn
END
GO
IF OBJECT_ID('dbo.PROC_AfterFilesUploadDaily') IS NOT NULL DROP PROCEDURE dbo.PROC_AfterFilesUploadDaily
GO
-- xAutoProcess clsUploadFile.FileToTable, after each daily file's own procedure: the carried-forward positions take their net
-- quantity and value, and their exchange from the back office's segment code where the file gave none.
CREATE PROCEDURE dbo.PROC_AfterFilesUploadDaily
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.ClientPositionDaily SET NetQty = ISNULL(BuyQty, 0) - ISNULL(SellQty, 0)
    WHERE ISNULL(BuyQty, 0) <> 0 OR ISNULL(SellQty, 0) <> 0
    UPDATE dbo.ClientPositionDaily SET Value = ISNULL(NetQty, 0) * ISNULL(Rate, 0),
        Exch = ISNULL(Exch, CASE WHEN Type IN ('B', 'TB') THEN 'B' ELSE 'N' END),
        ExchType = ISNULL(ExchType, CASE WHEN Type IN ('F', 'TD') THEN 'D' ELSE 'C' END)
END
GO
IF OBJECT_ID('dbo.Proc_GetFileImportNew') IS NOT NULL DROP PROCEDURE dbo.Proc_GetFileImportNew
GO
-- AutoDownload clsFileImporter.New: the configured uploads of a download (@Key: its process name, or a file group), with what
-- the download gives them (file saved, upload category, dated name).
CREATE PROCEDURE dbo.Proc_GetFileImportNew
    @Key varchar(100)
AS
BEGIN
    SET NOCOUNT ON
    SELECT F.FileName, F.Fields, F.Segment, F.Separator ColSeparator, CHAR(13) + '' + CHAR(10) LineSeparator, F.Extensions EXTENSIONS,
        F.TableName, F.Description, F.IgnoreFirstLine HdrLines2Ignore, CONVERT(int, F.IgnoreFooter) FtrLines2Ignore, F.FileGroup,
        F.PreSP, F.PostSP, F.FileType, ISNULL(A.SaveTo, F.FileName) File2Upload, ISNULL(A.UpdCat, 0) UpdCat,
        ISNULL(A.HasDate, 0) HasDate, ISNULL(A.username, '') USERID
    FROM dbo.FileImportnew F LEFT JOIN dbo.autodownload A ON A.processname = F.FileType
    WHERE F.FileType = @Key OR F.FileGroup = @Key
    ORDER BY F.sequence
END
GO
