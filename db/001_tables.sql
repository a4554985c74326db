-- Schema of the server's start and login (read by xHawkEyeDataLayer clsDAL and xHawkEyeServer frmServerLogin / MDIRiskPert).
-- Loaded by the SQL Server stand-in (stubs/SqlServer) at start, in file-name order, batch by batch (GO).
-- Core tables of the imports (wt-imports), read by every report family:
--   FileImport, FileImportnew   where each import form finds its file (FileGroup + FileType -> FileName, TableName, ...).
--   Trade*Upload, Trades*Upload, NCMETradesUpload, MCXOrder, ODINBSETrade, OrderDataUpload
--                               staging of one pass of a trade file (clsReadTrdFile/clsTrades bulk copy, by position);
--                               each upload procedure moves its rows into Trades.
--   Trades                      THE trades table: one row per trade of every exchange and segment; positions come from it
--                               (with ClientPositionDaily for the carried-forward ones).
--   TradeNseFNOOrder            NSE F&O trade rows as the file gave them (TradeStatus 12 = modified, OrgClCd = first client).
--   CUSTOMERMASTER              the client master (code, name, branch, group, family, dealer, limits); CUSTOMERMASTERUPLOAD
--                               is its file upload's staging.
--   ClientPositionDaily         BOD / carried-forward positions (the morning file), one row per client and scrip.
--   ScripMasterNCDEX            NCDEX scrip master (050 ScripMaster holds NSE/BSE, 070 ScripMasterMCX the MCX one).
--   SPAN, SPANNEW, SPANNSECurr, SPANMCX, SPANMCXCurr, SPANNCDEX, SPANDGCX, SPANBSE, SPANBSECurr
--                               per contract of the last SPAN file of a segment: close price, SPAN margin per unit, lot.
--   SPAN_RiskArray, SPAN_Spread (and *Temp)  risk arrays and spread rates of the SPAN files.
--   ExposureMargin, ExposureMarginBSE, ExposureMarginNSECurr, ExposureMarginMCX, ExposureMarginNCDEX, ExposureMarginnew
--                               exposure (ELM) and additional margin rates per scrip of each exchange.
--   ScripNseBseMapping          the NSE symbol and BSE code of each ISIN.
--   SPANExposureMgn*            margins per client and underlying of a segment code (xSPAN writes them after each import).
-- Dates: Expiry of Trades, ClientPositionDaily and the scrip masters, and RecordUpdatedOn, are D2N times (seconds from
-- 1980-01-01, dbo.ntod gives the datetime); TradeDate is the trade's day (time 00:00). Seg is an ExchSegment (0 NSE
-- cash, 1 BSE cash, 2 NSE F&O, 3 NSE currency, 4 MCX, 5 MCX-SX currency, 6 NCDEX, 8 BSE F&O, 16 BSE currency, 17 NSE
-- commodity, 18 BSE commodity, ...);
-- Exch/ExchType as in ScripMaster (N/B/M..., C cash, D derivatives, U currency, M commodity, G NSE commodity, X NCDEX).

IF OBJECT_ID('dbo.ServerUsers') IS NOT NULL DROP TABLE dbo.ServerUsers
GO
-- Users of the server program. Rights holds the menu tags the user may open, separated by "|" (MDIRiskPert GetMenuStatus).
CREATE TABLE dbo.ServerUsers (
    LoginID varchar(20) NOT NULL PRIMARY KEY,
    Pwd varchar(50) NOT NULL,
    UserName varchar(50) NULL,
    Rights varchar(2000) NULL
)
GO
IF OBJECT_ID('dbo.ServerMenus') IS NOT NULL DROP TABLE dbo.ServerMenus
GO
-- Menus a user sees: MenuID is one of the user's Rights; Seg is an ExchSegment, Type an UploadCategory.
CREATE TABLE dbo.ServerMenus (
    MenuID int NOT NULL PRIMARY KEY,
    Caption varchar(100) NULL,
    Name varchar(100) NULL,
    Seg int NOT NULL DEFAULT 0,
    Type int NOT NULL DEFAULT 0,
    Param1 varchar(200) NULL, Param2 varchar(200) NULL, Param3 varchar(200) NULL, Param4 varchar(200) NULL, Param5 varchar(200) NULL,
    Param6 varchar(200) NULL, Param7 varchar(200) NULL, Param8 varchar(200) NULL, Param9 varchar(200) NULL, Param10 varchar(200) NULL
)
GO
IF OBJECT_ID('dbo.Details') IS NOT NULL DROP TABLE dbo.Details
GO
-- One row of installation settings (frmServerLogin popGblVar); SegAllowed is the mask of segments (bit n = ExchSegment n).
CREATE TABLE dbo.Details (
    ClientType varchar(10) NULL,
    AppName varchar(100) NULL,
    AutoSpanReload bit NOT NULL DEFAULT 0,
    NoofScansAllowedEQ smallint NULL,
    NoofScansAllowedCOMM smallint NULL,
    CalcSpanDealerWise char(1) NULL,
    CalcSpanTMWise char(1) NULL,
    ReloadAllTrades char(1) NULL,
    ReloadAutoSpan char(1) NULL,
    withthreading char(1) NULL,
    SegAllowed int NOT NULL DEFAULT 0,
    BaseCapital money NULL,
    PublicIP varchar(50) NULL, IP varchar(50) NULL, TradePlusIP varchar(50) NULL, TradePlusDBName varchar(100) NULL
)
GO
INSERT INTO dbo.Details (ClientType, AppName, AutoSpanReload, NoofScansAllowedEQ, NoofScansAllowedCOMM, CalcSpanDealerWise, CalcSpanTMWise, ReloadAllTrades, ReloadAutoSpan, withthreading, SegAllowed,
    BaseCapital, PublicIP, IP, TradePlusIP, TradePlusDBName)
VALUES ('STD', 'Risk Server', 0, 10, 10, 'N', 'N', 'N', 'N', 'N', 32767, 10000000, '127.0.0.1', '127.0.0.1', '127.0.0.1', 'TradePlus')
GO
-- The one server user: login ADMIN, password ADMIN123 (the login form upper-cases both; its password box takes letters and
-- digits only). Rights: every menu tag but 9 (File > Database Process), so one tagged menu stays hidden.
INSERT INTO dbo.ServerUsers (LoginID, Pwd, UserName, Rights) VALUES ('ADMIN', 'ADMIN123', 'Administrator', '1|2|3|4|5|6|7|8|10|11|12|13|14|15|16|17|18|19|20|21|22|23|24|25|26|27|28|29|30|31|32|33|34|35|36|37|38|39|40|41|42|43|44|45|46|47|48|49|50|51|52|53|54|55|56|57|58|59|60|61|62|63|64|65|66|67|68|69|70|71|72|73|74|75|76|77|78|79|80|81|82|83|84|85|86|87|88|89|90|91|92|93|94|95|96|97|98|99|100|101|102|103|104|105|106|107|108|109|110|111|112|113|114|115|116|117|118|119|120|121|122|123|124|125|126|127|128|129|130|131|132|133|134|135|136|137|138|139|140|141|142|143|144|145|146|147|148|149|150|151|152|153|154|155|156|157|158|159|160|161|162|163|164|165|166|167|168|169|170|171|172|173|174|175|176|177|178|179|180|181|182|183|184|185|186|187|188|189|190')
GO

-- imports: the core tables (see the list at the top).
IF OBJECT_ID('dbo.CreateTables') IS NOT NULL DROP PROCEDURE dbo.CreateTables
GO
-- Used by the schema scripts: creates afresh each table of the comma-separated @Names with the same columns: @Cols,
-- or Col0..Col(@ColCount - 1) varchar(100) (the trade readers' DataTable columns, bulk copied by position), or each
-- name of the comma-separated @ColNames as a varchar(100) column (the scrip master readers' staging tables).
CREATE PROCEDURE dbo.CreateTables
    @Names varchar(4000),
    @Cols varchar(8000) = '',
    @ColCount int = 0,
    @ColNames varchar(8000) = ''
AS
BEGIN
    DECLARE @i int, @n varchar(100), @sql varchar(8000)
    SET @i = 0
    WHILE @i < @ColCount
    BEGIN
        SET @Cols = @Cols + CASE WHEN @i > 0 THEN ', ' ELSE '' END + 'Col' + CAST(@i AS varchar(10)) + ' varchar(100) NULL'
        SET @i = @i + 1
    END
    IF @ColNames <> '' SET @Cols = REPLACE(@ColNames, ',', ' varchar(100) NULL,') + ' varchar(100) NULL'
    SET @Names = @Names + ','
    WHILE CHARINDEX(',', @Names) > 0
    BEGIN
        SET @n = LTRIM(RTRIM(LEFT(@Names, CHARINDEX(',', @Names) - 1)))
        SET @Names = SUBSTRING(@Names, CHARINDEX(',', @Names) + 1, 8000)
        SET @sql = 'IF OBJECT_ID(''dbo.' + @n + ''') IS NOT NULL DROP TABLE dbo.' + @n
        EXEC (@sql)
        SET @sql = 'CREATE TABLE dbo.' + @n + ' (' + @Cols + ')'
        EXEC (@sql)
    END
END
GO
-- One row per importable file: FileGroup (Trades, SPAN type, CustMast, ...) and FileType (the eUploadType name for
-- trades) find it; FileName is the last file chosen; TableName the staging table a configured upload loads; PreSP/PostSP
-- run before/after it; IgnoreFirstLine counts header lines to skip; Segment is an ExchSegment.
-- FileImportnew: the same files for the newer upload screens (frmFileImport1 keeps FileName equal in both).
-- TradeMasterImport: the trade files of Transaction > All Trades (frmAllTrades; Segment the eUploadType; rows in db/255).
DECLARE @Cols varchar(4000)
SET @Cols =
    'FileGroup varchar(50) NOT NULL, FileType varchar(50) NOT NULL, FileName varchar(300) NULL DEFAULT '''', ' +
    'TableName varchar(100) NULL, Description varchar(200) NULL, IgnoreFirstLine int NOT NULL DEFAULT 0, ' +
    'Extensions varchar(100) NULL DEFAULT ''*.*'', sequence int NOT NULL DEFAULT 0, Separator varchar(5) NULL DEFAULT '','', ' +
    'Segment int NOT NULL DEFAULT 0, PreSP varchar(100) NULL DEFAULT '''', PostSP varchar(100) NULL DEFAULT '''', ' +
    'IgnoreFooter bit NOT NULL DEFAULT 0, Fields varchar(1000) NULL DEFAULT ''*'', DBName varchar(50) NULL DEFAULT '''''
EXEC dbo.CreateTables 'FileImport, FileImportnew, TradeMasterImport', @Cols
GO
-- The files of the import screens: the SPAN files of frmScripMastImport (group MASTERUPDATE, TableName the reader's
-- type), and the configured uploads (frmFileImport, frmFileImport1, clsUploadData) with the table each loads.
INSERT INTO dbo.FileImport (FileGroup, FileType, FileName, TableName, Description, IgnoreFirstLine, Extensions, sequence, PreSP, Segment)
VALUES ('MASTERUPDATE', 'SPANFO', '', 'SN', 'NSE F&O SPAN file', 0, '*.spn|*.zip', 1, '', 2),
    ('MASTERUPDATE', 'SPANCU', '', 'SC', 'NSE currency SPAN file', 0, '*.spn|*.zip', 2, '', 3),
    ('MASTERUPDATE', 'SPANMC', '', 'MC', 'MCX SPAN file', 0, '*.spn|*.zip', 3, '', 4),
    ('MASTERUPDATE', 'SPANTX', '', 'TX', 'MCX-SX currency SPAN file', 0, '*.spn|*.zip', 4, '', 5),
    ('MASTERUPDATE', 'SPANDX', '', 'NX', 'NCDEX SPAN file', 0, '*.spn|*.zip', 5, '', 6),
    ('MASTERUPDATE', 'SPANBF', '', 'BF', 'BSE F&O SPAN file', 0, '*.spn|*.zip', 6, '', 8),
    ('MASTERUPDATE', 'SPANBU', '', 'BU', 'BSE currency SPAN file', 0, '*.spn|*.zip', 7, '', 16),
    ('MASTERUPDATE', 'SPANDG', '', 'DG', 'DGCX SPAN file', 0, '*.spn|*.zip', 8, '', 15),
    ('MASTERUPDATE', 'SPANNM', '', 'NG', 'NSE commodity SPAN file', 0, '*.spn|*.zip', 9, '', 17),
    ('MASTERUPDATE', 'SPANBM', '', 'BM', 'BSE commodity SPAN file', 0, '*.spn|*.zip', 10, '', 18),
    ('ExpMgn', 'ExpMgn', '', 'EXPOSUREMARGIN', 'NSE F&O exposure margin', 1, '*.csv', 1, 'PROC_TRUNCATETEMPTABLE', 2),
    ('CustMast', 'CustMast', '', 'CUSTOMERMASTERUPLOAD', 'Client master', 1, '*.csv', 1, 'PROC_TRUNCATETEMPTABLE', 0),
    ('NSEBSEMapping', 'NSEBSEMapping', '', 'ScripNseBseMapping', 'NSE BSE scrip mapping', 1, '*.csv', 1, '', 0),
    ('TradenseFNO', 'TradenseFNO', '', 'TradeNSEFNOUpload', 'NSE F&O trades', 0, '*.csv|*.txt', 1, '', 2)
GO
IF OBJECT_ID('dbo.Trades') IS NOT NULL DROP TABLE dbo.Trades
GO
-- Every trade of every segment, filled by the Proc_Trade*Upload procedures from the staging tables. BuySell 'B'/'S',
-- Qty in units (lots x lot size where the file counts lots), Value = Qty x Rate. ScripCode is the exchange's code or token
-- (ScripMaster.ScripCode as text) where the file or the scrip master gives one, else the symbol. Expiry is a D2N time
-- (0 for cash), OptionType CE/PE/CA/PA ('' for futures and cash). TerminalID is the exchange user id, DealerID the
-- CTCL/dealer id, BranchID the client's branch (CUSTOMERMASTER) at upload. UploadType is the eUploadType of the file;
-- Exported 1 once the trade is in an exported trade file.
CREATE TABLE dbo.Trades (
    TradeID int IDENTITY(1,1) PRIMARY KEY,
    Seg int NOT NULL, Exch varchar(2) NOT NULL, ExchType varchar(2) NOT NULL,
    TradeDate datetime NOT NULL, TradeTime datetime NULL,
    ClientCode varchar(20) NOT NULL, BranchID varchar(20) NULL,
    ScripCode varchar(20) NULL, Symbol varchar(50) NULL, Series varchar(10) NULL DEFAULT '', InstType varchar(10) NULL DEFAULT '',
    Expiry int NOT NULL DEFAULT 0, StrikePrice float NOT NULL DEFAULT 0, OptionType varchar(2) NOT NULL DEFAULT '',
    BuySell char(1) NOT NULL, Qty int NOT NULL, Rate float NOT NULL, Value float NOT NULL,
    TradeNo varchar(30) NULL, OrderNo varchar(30) NULL, TerminalID varchar(20) NULL, DealerID varchar(20) NULL,
    UploadType int NULL, UploadedOn datetime NULL DEFAULT GETDATE(), Exported bit NOT NULL DEFAULT 0
)
GO
IF OBJECT_ID('dbo.TradeNseFNOOrder') IS NOT NULL DROP TABLE dbo.TradeNseFNOOrder
GO
-- NSE F&O trade rows as the file gave them (Proc_TradeNSEFNOUpload): TradeStatus 11 new, 12 modified; OrgClCd is the
-- client of the trade's first row (clsReadTrdFile recalculates the margins of both clients of a modified trade).
CREATE TABLE dbo.TradeNseFNOOrder (
    TradeNo varchar(50) NULL, TradeStatus varchar(50) NULL, ScripID varchar(50) NULL, TradersAccNo varchar(50) NULL,
    OrgClCd varchar(50) NULL, TradeTime varchar(50) NULL
)
GO
IF OBJECT_ID('dbo.CUSTOMERMASTER') IS NOT NULL DROP TABLE dbo.CUSTOMERMASTER
GO
-- The client master: branch, group, family, sub-broker and dealer the client belongs to, ProductCode (2 = commodity in
-- frmProcess), BusinessType ('E' equity), the limits (exposure and margin allowed), Active 'Y'/'N', and the client's marketing
-- associate (MACode, MAName) and relationship manager (RMCode, RMName) that the day-end margin text of clsBusLogic.ArbitrageAndUtilityRequests names.
CREATE TABLE dbo.CUSTOMERMASTER (
    ClientCode varchar(20) NOT NULL PRIMARY KEY, ClientName varchar(100) NULL, BranchID varchar(20) NULL,
    GroupCode varchar(20) NULL, FamilyCode varchar(20) NULL, SubBrokerCode varchar(20) NULL, DealerCode varchar(20) NULL,
    ProductCode int NULL DEFAULT 1, BusinessType char(1) NULL DEFAULT 'E', ExposureLimit float NULL DEFAULT 0,
    MarginLimit float NULL DEFAULT 0, Active char(1) NULL DEFAULT 'Y', Mobile varchar(20) NULL, Email varchar(100) NULL,
    PAN varchar(20) NULL, MACode varchar(20) NULL, MAName varchar(100) NULL, RMCode varchar(20) NULL, RMName varchar(100) NULL,
    -- what the client master screen saves and reads back (db/212 Proc_amdClientMaster)
    CurrCode varchar(20) NULL, ClientPosnCat varchar(20) NULL, ExchName varchar(20) NULL, ClientType varchar(20) NULL, Seg int NULL,
    Address1 varchar(100) NULL, Address2 varchar(100) NULL, Address3 varchar(100) NULL, Address4 varchar(100) NULL,
    PhoneNo varchar(20) NULL, PositionLimitCPTM varchar(20) NULL
)
GO
IF OBJECT_ID('dbo.CUSTOMERMASTERUPLOAD') IS NOT NULL DROP TABLE dbo.CUSTOMERMASTERUPLOAD
GO
-- The client master file (group CustMast) as read, CUSTOMERMASTER's columns in its order.
CREATE TABLE dbo.CUSTOMERMASTERUPLOAD (
    ClientCode varchar(20) NULL, ClientName varchar(100) NULL, BranchID varchar(20) NULL, GroupCode varchar(20) NULL,
    FamilyCode varchar(20) NULL, SubBrokerCode varchar(20) NULL, DealerCode varchar(20) NULL, ProductCode varchar(10) NULL,
    BusinessType varchar(5) NULL, ExposureLimit varchar(20) NULL, MarginLimit varchar(20) NULL, Active varchar(5) NULL,
    Mobile varchar(20) NULL, Email varchar(100) NULL, PAN varchar(20) NULL
)
GO
IF OBJECT_ID('dbo.ClientPositionDaily') IS NOT NULL DROP TABLE dbo.ClientPositionDaily
GO
-- BOD positions carried forward, one row per client and scrip (the morning position file; columns in its order). Type is
-- the back office's segment code (A/B NSE/BSE cash, TN/TB, F NSE F&O, TD, ...); ScripCode the BSE code or token,
-- ScripCodeNse the NSE symbol, SymbolSeries symbol and series (cash) or the F&O contract name. NetQty = BuyQty - SellQty,
-- Rate the carried price, Value NetQty x Rate. Seg/Exch/ExchType as in Trades; Expiry a D2N time. The trade columns (the
-- client's BranchId, BuySell B/S, TradeQty, TrdPrice, OrderNo, OrderTime, TradeNo) describe the carried trade where known.
CREATE TABLE dbo.ClientPositionDaily (
    TradeDate datetime NULL, ClientCode varchar(20) NOT NULL, Type varchar(4) NULL, Seg int NOT NULL DEFAULT 0,
    Exch varchar(2) NULL, ExchType varchar(2) NULL, ScripCode varchar(20) NULL, ScripCodeNse varchar(50) NULL,
    SymbolSeries varchar(60) NULL, Series varchar(10) NULL, Expiry int NULL DEFAULT 0, StrikePrice float NULL DEFAULT 0,
    OptionType varchar(2) NULL DEFAULT '', BuyQty int NULL DEFAULT 0, SellQty int NULL DEFAULT 0, NetQty int NULL DEFAULT 0,
    Rate float NULL DEFAULT 0, Value float NULL DEFAULT 0,
    BranchId varchar(20) NULL, BuySell char(1) NULL, TradeQty int NULL DEFAULT 0, TrdPrice float NULL DEFAULT 0, OrderNo varchar(30) NULL,
    OrderTime datetime NULL, TradeNo varchar(30) NULL
)
GO
IF OBJECT_ID('dbo.ScripMasterNCDEX') IS NOT NULL DROP TABLE dbo.ScripMasterNCDEX
GO
-- The NCDEX scrip master (Exch 'N', ExchType 'X'), as 070's ScripMasterMCX, with the price quotation (SPAN.vb
-- getAllContractInfo reads Price_Numerator/Price_Denominator).
CREATE TABLE dbo.ScripMasterNCDEX (
    Exch varchar(2) NOT NULL, ExchType varchar(2) NOT NULL, ScripCode int NOT NULL, Name varchar(50) NULL,
    Underlying varchar(50) NULL, Series varchar(10) NULL, MktLot int NULL, Expiry int NULL DEFAULT 0,
    CPType varchar(2) NULL DEFAULT '', StrikeRate float NULL DEFAULT 0, LastRate float NULL DEFAULT 0,
    LastTradeTime int NULL DEFAULT 0, PreviousClose float NULL DEFAULT 0, TickSize float NULL,
    RecordUpdatedOn int NULL DEFAULT 0, AllowedToTrade char(1) NULL, AllowedInMaster char(1) NULL,
    Price_Numerator float NULL DEFAULT 1, Price_Denominator float NULL DEFAULT 1,
    PRIMARY KEY (Exch, ExchType, ScripCode)
)
GO
IF OBJECT_ID('dbo.SPAN') IS NOT NULL DROP TABLE dbo.SPAN
GO
-- The NSE F&O SPAN file per contract (SPAN.vb SN: the first seven columns by position). SPANMgnPerLot is one long unit's
-- worst scenario; Proc_SPANImportNew fills LotSize, the exposure rates and the shown columns (frmDisplayData).
CREATE TABLE dbo.SPAN (
    ScripName varchar(50) NULL, LotSize int NULL, ClosePrice float NULL, SPANMgnPerLot float NULL, ExpMgnPerLot float NULL,
    AddExpMgnPerLot float NULL, Expirydt varchar(20) NULL, seg int NULL DEFAULT 2, NonSpreadMarginShare float NULL,
    NonSpreadMarginLot float NULL, NonSpreadPercentMargin float NULL, ExpMargin float NULL, Total float NULL
)
GO
-- The last SPAN file of one segment per contract (SPAN.vb UpdateDt, by position; Seg only for some files).
DECLARE @Cols varchar(4000)
SET @Cols =
    'ScripName varchar(50) NULL, LotSize int NULL, ClosePrice float NULL, SPANMgnPerLot float NULL, ExpMgnPerLot float NULL, ' +
    'Expirydt varchar(20) NULL, Seg int NULL'
EXEC dbo.CreateTables 'SPANNEW, SPANNSECurr, SPANMCX, SPANMCXCurr, SPANNCDEX, SPANDGCX, SPANBSE, SPANBSECurr', @Cols
GO
-- Risk arrays of the SPAN files (SPAN.vb UpdateRiskArray; SPANNEW.vb UpdateDtRiskArray also fills Contract): Expiry a D2N time,
-- a1..a16 one long unit's scenario values.
DECLARE @Cols varchar(4000)
SET @Cols =
    'UnderLying varchar(50) NULL, Contract varchar(50) NULL, Expiry int NULL, CPType varchar(2) NULL, StrikePrice float NULL, ' +
    'a1 float NULL, a2 float NULL, a3 float NULL, a4 float NULL, a5 float NULL, a6 float NULL, a7 float NULL, a8 float NULL, ' +
    'a9 float NULL, a10 float NULL, a11 float NULL, a12 float NULL, a13 float NULL, a14 float NULL, a15 float NULL, ' +
    'a16 float NULL, ANOV float NULL, delta float NULL, price float NULL, segment int NULL'
EXEC dbo.CreateTables 'SPAN_RiskArray, SPAN_RiskArrayTemp', @Cols
GO
-- Calendar spread rates and short option minimum per underlying (SPAN.vb UpdateDtSpreads).
DECLARE @Cols varchar(4000)
SET @Cols =
    'UnderLying varchar(50) NULL, Leg1Exp varchar(20) NULL, Leg2Exp varchar(20) NULL, IntraSpreads float NULL, SOM float NULL, ' +
    'IMSpreadVl float NULL, IMSpreads float NULL, Price float NULL, Segment int NULL'
EXEC dbo.CreateTables 'SPAN_Spread, SPAN_SpreadTemp', @Cols
GO
IF OBJECT_ID('dbo.SpanHolidayDate') IS NOT NULL DROP TABLE dbo.SpanHolidayDate
GO
-- Expiry dates moved by a holiday: the SPAN readers put NewExpDate where a file gives OldExpDate (text as in the file).
CREATE TABLE dbo.SpanHolidayDate (
    OldExpDate varchar(20) NOT NULL PRIMARY KEY, NewExpDate varchar(20) NOT NULL
)
GO
IF OBJECT_ID('dbo.ExposureMargin') IS NOT NULL DROP TABLE dbo.ExposureMargin
GO
-- NSE F&O exposure (ELM) and additional exposure margin per underlying, percent of the contract value (clsDAL getExpMgn),
-- as the exchange's ELM file gives them (configured upload EXPOSUREMARGIN, fields by position after a header line).
CREATE TABLE dbo.ExposureMargin (
    SrNo varchar(10) NULL, ScripName varchar(50) NULL, InstType varchar(10) NULL, ExposureMgn float NULL DEFAULT 0,
    AddExpMgn float NULL DEFAULT 0, TotalExpMgn float NULL DEFAULT 0
)
GO
IF OBJECT_ID('dbo.ScripNseBseMapping') IS NOT NULL DROP TABLE dbo.ScripNseBseMapping
GO
-- The NSE symbol and BSE code of each ISIN (configured upload NSEBSEMapping, Proc_UpdateISINMasterXML; Proc_MapNseBse); LDCode is the
-- back office's scrip code (frmProcess), Active 'Y'/'N', AorZCat the BSE group.
CREATE TABLE dbo.ScripNseBseMapping (
    ISIN varchar(20) NULL, NSESymbol varchar(50) NULL, Series varchar(10) NULL, BSESymbol varchar(50) NULL,
    ScripCode varchar(20) NULL, Active varchar(5) NULL, AorZCat varchar(5) NULL, LDCode varchar(20) NULL
)
GO
-- BSE F&O (clsDAL getExpMgnBSE) and NSE currency (SpanFile.vb) exposure margin per underlying, percent.
DECLARE @Cols varchar(4000)
SET @Cols =
    'ScripName varchar(50) NOT NULL, ExposureMgn float NULL DEFAULT 0'
EXEC dbo.CreateTables 'ExposureMarginBSE, ExposureMarginNSECurr', @Cols
GO
IF OBJECT_ID('dbo.ExposureMarginMCX') IS NOT NULL DROP TABLE dbo.ExposureMarginMCX
GO
-- MCX margin rates per contract (SpanFile.vb UpdateExposureMarginMCX*), percent; Expiry as the exchange file gives it.
CREATE TABLE dbo.ExposureMarginMCX (
    ScripName varchar(50) NOT NULL, Expiry varchar(20) NULL, InitialMargin float NULL DEFAULT 0,
    ExposureMgn float NULL DEFAULT 0, AddLong float NULL DEFAULT 0, AddShort float NULL DEFAULT 0,
    AddPreExpiryMargin float NULL DEFAULT 0, TenderMgn float NULL DEFAULT 0, SpCashMarginLong float NULL DEFAULT 0,
    SpCashMarginShort float NULL DEFAULT 0, ELMLongMargin float NULL DEFAULT 0, ELMShortMargin float NULL DEFAULT 0,
    DeliveryMargin float NULL DEFAULT 0
)
GO
IF OBJECT_ID('dbo.ExposureMarginNCDEX') IS NOT NULL DROP TABLE dbo.ExposureMarginNCDEX
GO
-- NCDEX margin rates per contract, percent (SpanFile.vb; ActualExposure is the rate applied).
CREATE TABLE dbo.ExposureMarginNCDEX (
    ScripName varchar(50) NOT NULL, Expiry varchar(20) NULL, ExposureMgn float NULL DEFAULT 0,
    ActualExposure float NULL DEFAULT 0, AddLong float NULL DEFAULT 0, AddShort float NULL DEFAULT 0,
    AddPreExpiryMargin float NULL DEFAULT 0, TenderMgn float NULL DEFAULT 0, SpCashMarginLong float NULL DEFAULT 0,
    SpCashMarginShort float NULL DEFAULT 0
)
GO
IF OBJECT_ID('dbo.ExposureMarginnew') IS NOT NULL DROP TABLE dbo.ExposureMarginnew
GO
-- NSE/BSE commodity margin rates per contract and segment (SpanFile.vb), percent.
CREATE TABLE dbo.ExposureMarginnew (
    ScripName varchar(50) NOT NULL, Expiry varchar(20) NULL, ExposureMgn float NULL DEFAULT 0, AddLong float NULL DEFAULT 0,
    AddShort float NULL DEFAULT 0, TenderMgn float NULL DEFAULT 0, SpCashMarginLong float NULL DEFAULT 0,
    SpCashMarginShort float NULL DEFAULT 0, seg int NOT NULL DEFAULT 0
)
GO
IF OBJECT_ID('dbo.TradeNSEUpload') IS NOT NULL DROP TABLE dbo.TradeNSEUpload
GO
-- NSE cash (eUploadType.NSE): 25 fields by position (clsTrades reads TradersAccNo, scripID, Buysell, Tradeqty, TrdPrice, OrderTime).
CREATE TABLE dbo.TradeNSEUpload (
    TradeNo varchar(50) NULL, TradeStatus varchar(50) NULL, ScripID varchar(50) NULL, Series varchar(50) NULL,
    ScripName varchar(50) NULL, InstType varchar(50) NULL, BookType varchar(50) NULL, MktType varchar(50) NULL,
    UserId varchar(50) NULL, BranchId varchar(50) NULL, BuySell varchar(50) NULL, TradeQty varchar(50) NULL,
    TrdPrice varchar(50) NULL, ProClient varchar(50) NULL, TradersAccNo varchar(50) NULL, Participant varchar(50) NULL,
    AuctionPartType varchar(50) NULL, AuctionNo varchar(50) NULL, SettPeriod varchar(50) NULL,
    TradeTime varchar(50) NULL, ModifiedTime varchar(50) NULL, OrderNo varchar(50) NULL, OppBroker varchar(50) NULL,
    OrderTime varchar(50) NULL, CTCLID varchar(50) NULL
)
GO
-- Staging of the NSE F&O (NFO, NSECDSBC; the Pro table is NSECDSBC's second load, its ScripID and UserId read back),
-- currency (CurrNSE) and commodity (NseComm) trade files: 27 fields by position, the NSE F&O trade file layout.
DECLARE @Cols varchar(4000)
SET @Cols =
    'TradeNo varchar(50) NULL, TradeStatus varchar(50) NULL, InstType varchar(50) NULL, ScripID varchar(50) NULL, ' +
    'Expiry varchar(50) NULL, StrikePrice varchar(50) NULL, OptType varchar(50) NULL, ScripName varchar(50) NULL, ' +
    'BookType varchar(50) NULL, BookTypeName varchar(50) NULL, MktType varchar(50) NULL, UserId varchar(50) NULL, ' +
    'BranchId varchar(50) NULL, BuySell varchar(50) NULL, TradeQty varchar(50) NULL, TrdPrice varchar(50) NULL, ' +
    'ProClient varchar(50) NULL, TradersAccNo varchar(50) NULL, Participant varchar(50) NULL, OpenClose varchar(50) NULL, ' +
    'CoverUncover varchar(50) NULL, TradeTime varchar(50) NULL, ModifiedTime varchar(50) NULL, OrderNo varchar(50) NULL, ' +
    'OppBroker varchar(50) NULL, OrderTime varchar(50) NULL, CTCLID varchar(50) NULL'
EXEC dbo.CreateTables 'TradeNSEFNOUpload, TradeNSEFNOProUpload, TradeNSECurrupload, TradeNseCommUpload', @Cols
GO
-- Staging of the other trade files (clsReadTrdFile), Col0.. one column per width of the reader, by position:
--   TradesMCXUpload: MCX commodity (MCX)
--   TradesMCXCurrUpload: MCX-SX currency (MCXSXOTCCurr)
--   TradesNCDEXUpload: NCDEX (split on |)
--   OrderDataUpload: NSE order log (OrderData)
--   TradeBSENewUpload: BSE cash (BSE, split on |)
--   TradeBSEFNOCSVUpload: BSE F&O (BSEFO)
--   TradeBSECurrCSVUpload: BSE currency (BSECD)
--   TradesICEXUpload: ICEX
--   TradesNSELSpotUpload: NSEL spot (NSELSPOT)
--   NCMETradesUpload: NCME (split on |)
--   MCXOrder: MCX orders (MCXORDER; never emptied)
--   ODINBSETrade: ODIN BSE trades (ODINBSE, split on |; never emptied)
--   TradeMCXSXCashUpload: MCX-SX cash (MCXSXTN)
--   TRADEMCXSXFOUPLOAD: MCX-SX F&O (MCXSXTD)
--   TradesDGCXUpload: DGCX
--   TradesIPSTAUpload: IPSTA
--   TradeSLBMUpload: NSE SLBM
--   TradeMCXNewUpload: MCX GURU (MCXGURU)
--   TradeMCXOIAlertsUpload: MCX open-interest alerts (MCXOIALerts)
--   TradeMCXMAAlertsUpload: MCX market alerts (MCXMAAlerts)
--   TradeBseCommUpload: BSE commodity (BseComm)
EXEC dbo.CreateTables 'TradesMCXUpload', '', 37
EXEC dbo.CreateTables 'TradesMCXCurrUpload', '', 37
EXEC dbo.CreateTables 'TradesNCDEXUpload', '', 26
EXEC dbo.CreateTables 'OrderDataUpload', '', 35
EXEC dbo.CreateTables 'TradeBSENewUpload', '', 23
EXEC dbo.CreateTables 'TradeBSEFNOCSVUpload', '', 47
EXEC dbo.CreateTables 'TradeBSECurrCSVUpload', '', 45
EXEC dbo.CreateTables 'TradesICEXUpload', '', 24
EXEC dbo.CreateTables 'TradesNSELSpotUpload', '', 37
EXEC dbo.CreateTables 'NCMETradesUpload', '', 19
EXEC dbo.CreateTables 'MCXOrder', '', 40
EXEC dbo.CreateTables 'ODINBSETrade', '', 24
EXEC dbo.CreateTables 'TradeMCXSXCashUpload', '', 37
EXEC dbo.CreateTables 'TRADEMCXSXFOUPLOAD', '', 37
EXEC dbo.CreateTables 'TradesDGCXUpload', '', 33
EXEC dbo.CreateTables 'TradesIPSTAUpload', '', 26
EXEC dbo.CreateTables 'TradeSLBMUpload', '', 25
EXEC dbo.CreateTables 'TradeMCXNewUpload', '', 20
EXEC dbo.CreateTables 'TradeMCXOIAlertsUpload', '', 16
EXEC dbo.CreateTables 'TradeMCXMAAlertsUpload', '', 8
EXEC dbo.CreateTables 'TradeBseCommUpload', '', 37
GO
-- Margins of one segment code per client and underlying (xSPAN mdlSPAN MarginTable; init* as at the start of the day).
DECLARE @Cols varchar(4000)
SET @Cols =
    'ClientCode varchar(20) NOT NULL, ScripName varchar(50) NOT NULL, SpanMgn float NULL DEFAULT 0, ' +
    'ExposureMgn float NULL DEFAULT 0, AddExpMgn float NULL DEFAULT 0, TendMgn float NULL DEFAULT 0, ' +
    'AddMgn float NULL DEFAULT 0, SpecialMgn float NULL DEFAULT 0, initspanmgn float NULL, initexpmgn float NULL, ' +
    'initAddexpmgn float NULL'
DECLARE @Names varchar(4000)
SET @Names =
    'SPANExposureMgn, SPANExposureMgnTM, SPANExposureMgnDW, SPANExposureMgnRest, SPANExposureMgnRestTM, ' +
    'SPANExposureMgnRestDW, SPANExposureMgnMCX, SPANExposureMgnMCXTM, SPANExposureMgnMCXDW, SPANExposureMgnMCXGU, ' +
    'SPANExposureMgnMCXECO, SPANExposureMgnMCXCurr, SPANExposureMgnMCXCurrTM, SPANExposureMgnMCXCurrDW, ' +
    'SPANExposureMgnNCDEX, SPANExposureMgnNCDEXTM, SPANExposureMgnNCDEXDW, SPANExposureMgnBSE, ' +
    'SPANExposureMgnBSECurr, SPANExposureMgnBSECurrTM, SPANExposureMgnDGCX, SPANExposureMgnIPSTA, ' +
    'SPANExposureMgnNEW'
EXEC dbo.CreateTables @Names, @Cols
GO
-- requests_main: the entity tree (branches and their clients), the back-office ledger and the users' remarks on clients,
-- read by the client reports (mdlReq_xHawkEye) and by other families' SQL (clsLimit, frmDisplayData, ClientRemarks).
IF OBJECT_ID('dbo.EntityMaster') IS NOT NULL DROP TABLE dbo.EntityMaster
GO
-- One row per entity of the hierarchy: Depth 0 the head office (ParentId ''), then zones, branches and clients; Lineage the
-- path of ids from the top ('\HO\BR01\'), BackOfficeLogin the logins that see it ('\LOGIN1\LOGIN2\').
CREATE TABLE dbo.EntityMaster (
    EntityId varchar(20) NOT NULL PRIMARY KEY,
    EntityName varchar(100) NULL,
    ParentId varchar(20) NOT NULL DEFAULT '',
    BusinessType varchar(10) NULL,
    Lineage varchar(500) NULL,
    Depth int NOT NULL DEFAULT 0,
    BackOfficeLogin varchar(500) NULL
)
GO
INSERT INTO dbo.EntityMaster (EntityId, EntityName, ParentId, BusinessType, Lineage, Depth, BackOfficeLogin) VALUES ('HO', 'Head Office', '', 'HO', '\HO\', 0, '\CLIENT1\')
GO
INSERT INTO dbo.EntityMaster (EntityId, EntityName, ParentId, BusinessType, Lineage, Depth, BackOfficeLogin) VALUES ('BR01', 'Mumbai Branch', 'HO', 'BRANCH', '\HO\BR01\', 1, '\CLIENT1\')
GO
INSERT INTO dbo.EntityMaster (EntityId, EntityName, ParentId, BusinessType, Lineage, Depth, BackOfficeLogin) VALUES ('BR02', 'Delhi Branch', 'HO', 'BRANCH', '\HO\BR02\', 1, '\CLIENT1\')
GO
IF OBJECT_ID('dbo.Ledger') IS NOT NULL DROP TABLE dbo.Ledger
GO
-- The back-office ledger: one row per voucher; DrCr D debit, C credit; Segment EQUITY or COMMODITY, Exchange NSE/BSE/MCX/...
CREATE TABLE dbo.Ledger (
    ClientCode varchar(20) NOT NULL,
    Exchange varchar(10) NULL,
    Segment varchar(10) NOT NULL DEFAULT 'EQUITY',
    VoucherDate datetime NULL,
    Amount float NOT NULL,
    DrCr char(1) NOT NULL,
    Narration varchar(200) NULL
)
GO
IF OBJECT_ID('dbo.ClientRemarks') IS NOT NULL DROP TABLE dbo.ClientRemarks
GO
-- Remarks a user puts on a client of a segment (clsBusLogic.ClientRemarks, PROC_UpdateRemarks).
CREATE TABLE dbo.ClientRemarks (
    ClientCode varchar(20) NOT NULL,
    Remark varchar(500) NULL,
    LoginID varchar(20) NULL,
    Segment varchar(10) NULL,
    EntryTime datetime NULL
)
GO

-- requests_reports: tables that the server's forms write and the client's requests read, and the D2N function of the
-- code's own SQL text (the utility requests' accept/reject updates, among others).
IF OBJECT_ID('dbo.dton') IS NOT NULL DROP FUNCTION dbo.dton
GO
-- A datetime as a D2N number (seconds from 1980-01-01, ClassLibrary D2N); dbo.ntod reads it back.
CREATE FUNCTION dbo.dton (@d datetime)
RETURNS bigint
AS
BEGIN
    RETURN DATEDIFF(second, '1980-01-01', @d)
END
GO
IF OBJECT_ID('dbo.ZoneId') IS NOT NULL DROP TABLE dbo.ZoneId
GO
-- Logins that may enter zone remarks (frmZoneDALNELIX saves the list; PROC_ZONERMKRGHT reads it).
CREATE TABLE dbo.ZoneId (
    LoginID varchar(20) NOT NULL
)
GO
IF OBJECT_ID('dbo.ZoneRmrk') IS NOT NULL DROP TABLE dbo.ZoneRmrk
GO
-- The remarks a user picks from (frmZoneDALNELIX saves the list; Proc_GetRemarks reads it).
CREATE TABLE dbo.ZoneRmrk (
    Remarks varchar(200) NOT NULL
)
GO
IF OBJECT_ID('dbo.AUTOSAVETIME') IS NOT NULL DROP TABLE dbo.AUTOSAVETIME
GO
-- How often (minutes) the client saves each report (frmAutoSaveUpdate shows Srno and edits Time by Report;
-- PROC_AutoSaveTime sends it at login).
CREATE TABLE dbo.AUTOSAVETIME (
    Srno int NOT NULL PRIMARY KEY,
    Report varchar(100) NOT NULL,
    Time int NOT NULL DEFAULT 5
)
GO
INSERT INTO dbo.AUTOSAVETIME (Srno, Report, Time) VALUES (1, 'Client Position', 5)
GO
INSERT INTO dbo.AUTOSAVETIME (Srno, Report, Time) VALUES (2, 'Margin', 5)
GO
IF OBJECT_ID('dbo.FOBanScrips') IS NOT NULL DROP TABLE dbo.FOBanScrips
GO
-- The F&O symbols in the exchange's ban period (the exchange's ban file; the ban-scrip reports read it).
CREATE TABLE dbo.FOBanScrips (
    Symbol varchar(50) NOT NULL PRIMARY KEY
)
GO
-- procs (menus, processes, settings, reports): the morning liquidation of the day end process (250 Proc_DER_MorningLiquidation
-- writes it, the limit requests update Payouts, DP extra charges and the commodity ledger, db/260): each client's ledger,
-- stock value, margin, payouts, shortfall, DP extra charges and commodity ledger balance.
IF OBJECT_ID('dbo.MorningLiquidation') IS NOT NULL DROP TABLE dbo.MorningLiquidation
GO
CREATE TABLE dbo.MorningLiquidation (
    ClientCode varchar(20) NOT NULL,
    LedBal float NOT NULL DEFAULT 0,
    HoldingValue float NOT NULL DEFAULT 0,
    Margin float NOT NULL DEFAULT 0,
    Payouts float NOT NULL DEFAULT 0,
    Shortfall float NOT NULL DEFAULT 0,
    DPExtraCharges float NOT NULL DEFAULT 0,
    ComdtyLEDBal float NOT NULL DEFAULT 0
)
GO
-- limits (db/260), menus (db/255): the clients' bank accounts of the client bank import (frmCustBankImport bulk-loads these columns by
-- position; DateAdded a D2N time), which Proc_GetCustomerBanks lists for a limit or payout request.
IF OBJECT_ID('dbo.Customer_BankMaster') IS NOT NULL DROP TABLE dbo.Customer_BankMaster
GO
CREATE TABLE dbo.Customer_BankMaster (
    Segment varchar(10) NULL,
    ClientCode varchar(20) NOT NULL,
    AccNo varchar(30) NULL,
    BankAccountType varchar(20) NULL,
    BankName varchar(100) NULL,
    BrCode varchar(20) NULL,
    BankCode varchar(20) NULL,
    Active varchar(5) NULL,
    DateAdded bigint NULL
)
GO
-- dashboards/clients: the broker's base capital per segment, which no job writes (frmBaseCapitalUpdate shows it; the CEO
-- dashboards read a segment's, mdlReq_DashBoardNew Send2Clients_BaseCapital); TD is the total.
IF OBJECT_ID('dbo.BaseCapital') IS NOT NULL DROP TABLE dbo.BaseCapital
GO
CREATE TABLE dbo.BaseCapital (
    Segment varchar(10) NOT NULL,
    Exch varchar(20) NOT NULL,
    BaseCapital money NULL,
    EarlyPayIn money NULL,
    AmountIn money NULL,
    MarginBlocked money NULL
)
GO
INSERT INTO dbo.BaseCapital (Segment, Exch, BaseCapital, EarlyPayIn, AmountIn, MarginBlocked) VALUES ('NC', 'NSE', 50000000, 0, 0, 0)
GO
INSERT INTO dbo.BaseCapital (Segment, Exch, BaseCapital, EarlyPayIn, AmountIn, MarginBlocked) VALUES ('BC', 'BSE', 20000000, 0, 0, 0)
GO
INSERT INTO dbo.BaseCapital (Segment, Exch, BaseCapital, EarlyPayIn, AmountIn, MarginBlocked) VALUES ('NF', 'NSE FO', 100000000, 0, 0, 0)
GO
INSERT INTO dbo.BaseCapital (Segment, Exch, BaseCapital, EarlyPayIn, AmountIn, MarginBlocked) VALUES ('TD', 'ALL', 170000000, 0, 0, 0)
GO
-- The back office's holding and cheque files (the processes' imports write them) and the zones' remarks on clients,
-- which the processes, the reports, the main requests and the dashboards read.
IF OBJECT_ID('dbo.HoldingData') IS NOT NULL DROP TABLE dbo.HoldingData
GO
-- The depository holding file: ScripCode is the back-office scrip code (BSE code or NSE symbol), HoldingType BEN
-- (beneficiary) or DPF (pool/margin), UploadedOn the time of the upload.
CREATE TABLE dbo.HoldingData (
    ClientCode varchar(20) NOT NULL,
    ScripCode varchar(20) NOT NULL,
    ISIN varchar(20) NULL,
    Qty int NOT NULL,
    HoldingType varchar(5) NOT NULL DEFAULT 'BEN',
    UploadedOn datetime NOT NULL DEFAULT GETDATE()
)
GO
IF OBJECT_ID('dbo.ChequeUpload') IS NOT NULL DROP TABLE dbo.ChequeUpload
GO
-- The cheque file of the day (Daily Import): PROC_ChequeUpload credits each unposted cheque to the ledger.
CREATE TABLE dbo.ChequeUpload (
    ClientCode varchar(20) NOT NULL,
    ChequeNo varchar(20) NULL,
    Amount float NOT NULL,
    Segment varchar(10) NOT NULL DEFAULT 'EQUITY',
    Posted bit NOT NULL DEFAULT 0
)
GO
IF OBJECT_ID('dbo.ZoneRemarks') IS NOT NULL DROP TABLE dbo.ZoneRemarks
GO
-- Remarks of a zone on a client's amount (mdlReq_MoreReports ProcessZoneRemarks); Amount in rupees.
CREATE TABLE dbo.ZoneRemarks (
    ClientCode varchar(20) NOT NULL,
    Amount money NULL,
    Remarks varchar(500) NULL,
    LoginID varchar(20) NULL,
    BranchID varchar(15) NULL,
    EntryTime datetime NULL
)
GO
-- shared views: what several families read alike, written once (each family's view selects from it).
IF OBJECT_ID('dbo.PositionLegs') IS NOT NULL DROP VIEW dbo.PositionLegs
GO
-- The legs of every client's position per contract, one row per BOD position (ClientPositionDaily, Intraday 0: its
-- quantity, rate and value) and per trade (Trades, Intraday 1: the quantity and value bought or sold), Symbol the NSE
-- symbol (else the scrip code); the position views (vwPositionLegs, vwMainPosnSum, vwCommPosnSum, DashPosnSum,
-- ClientNetPosition) sum them by their own keys.
CREATE VIEW dbo.PositionLegs AS
SELECT ClientCode, Seg, ISNULL(Exch, 'N') AS Exch, ISNULL(ExchType, 'C') AS ExchType, ISNULL(ScripCode, '') AS ScripCode,
       COALESCE(ScripCodeNse, ScripCode, '') AS Symbol, ISNULL(Series, '') AS Series, '' AS Inst, ISNULL(Expiry, 0) AS Expiry,
       ISNULL(StrikePrice, 0) AS StrikePrice, ISNULL(OptionType, '') AS OptionType, ISNULL(NetQty, 0) AS BOD, ISNULL(Rate, 0) AS BODRate,
       ISNULL(NetQty, 0) * ISNULL(Rate, 0) AS BODValue, 0 AS BuyQty, 0 AS BuyValue, 0 AS SellQty, 0 AS SellValue, '' AS TerminalID,
       '' AS DealerID, 0 AS Intraday, TradeDate
FROM dbo.ClientPositionDaily
UNION ALL
SELECT ClientCode, Seg, Exch, ExchType, ISNULL(ScripCode, ''), COALESCE(Symbol, ScripCode, ''), ISNULL(Series, ''), ISNULL(InstType, ''), Expiry,
       StrikePrice, OptionType, 0, 0, 0, CASE WHEN BuySell = 'B' THEN Qty ELSE 0 END, CASE WHEN BuySell = 'B' THEN Value ELSE 0 END,
       CASE WHEN BuySell = 'S' THEN Qty ELSE 0 END, CASE WHEN BuySell = 'S' THEN Value ELSE 0 END, ISNULL(TerminalID, ''), ISNULL(DealerID, ''), 1, TradeDate
FROM dbo.Trades
GO
IF OBJECT_ID('dbo.ClientLedger') IS NOT NULL DROP VIEW dbo.ClientLedger
GO
-- Each client's ledger balance (Ledger, credit positive) per segment (EQUITY, COMMODITY) and exchange of the vouchers,
-- and the credits of the day (TodayCredit: cheques received); DashLedger, vwCommLedger and the client views sum it.
CREATE VIEW dbo.ClientLedger AS
SELECT ClientCode, Segment, UPPER(ISNULL(Exchange, '')) AS Exchange, SUM(CASE WHEN DrCr = 'C' THEN Amount ELSE -Amount END) AS LedBal,
       SUM(CASE WHEN DrCr = 'C' AND DATEDIFF(day, VoucherDate, GETDATE()) = 0 THEN Amount ELSE 0 END) AS TodayCredit
FROM dbo.Ledger
GROUP BY ClientCode, Segment, UPPER(ISNULL(Exchange, ''))
GO
IF OBJECT_ID('dbo.ClientList') IS NOT NULL DROP VIEW dbo.ClientList
GO
-- The client master (CUSTOMERMASTER) with blanks for what it lacks and its branch's name (EntityMaster); vwMainClients,
-- vwCommClients and DashClients select from it.
CREATE VIEW dbo.ClientList AS
SELECT C.ClientCode, ISNULL(C.ClientName, '') AS ClientName, ISNULL(C.BranchID, '') AS BranchID, ISNULL(E.EntityName, ISNULL(C.BranchID, '')) AS BranchName,
       ISNULL(C.GroupCode, '') AS GroupCode, ISNULL(C.FamilyCode, '') AS FamilyCode, ISNULL(C.DealerCode, '') AS DealerCode,
       ISNULL(C.SubBrokerCode, '') AS SubBrokerCode, ISNULL(C.ProductCode, 1) AS ProductCode, ISNULL(C.ExposureLimit, 0) AS ExposureLimit,
       ISNULL(C.MarginLimit, 0) AS MarginLimit, ISNULL(C.PAN, '') AS PAN, ISNULL(C.Email, '') AS Email, ISNULL(C.Mobile, '') AS Mobile
FROM dbo.CUSTOMERMASTER C LEFT JOIN dbo.EntityMaster E ON E.EntityId = C.BranchID
GO
IF OBJECT_ID('dbo.ClientMargins') IS NOT NULL DROP VIEW dbo.ClientMargins
GO
-- The margins xSPAN keeps per client and underlying (SPANExposureMgn*) of each segment, with the segment (ExchSegment: 2
-- NSE F&O, 3 NSE currency (Rest), 4 MCX, 6 NCDEX, 8 BSE F&O, 5 MCX currency); vwMainClientMgn and DashMargin read it.
CREATE VIEW dbo.ClientMargins AS
SELECT 2 AS Seg, M.* FROM dbo.SPANExposureMgn M
UNION ALL SELECT 3, R.* FROM dbo.SPANExposureMgnRest R
UNION ALL SELECT 4, X.* FROM dbo.SPANExposureMgnMCX X
UNION ALL SELECT 6, N.* FROM dbo.SPANExposureMgnNCDEX N
UNION ALL SELECT 8, B.* FROM dbo.SPANExposureMgnBSE B
UNION ALL SELECT 5, C.* FROM dbo.SPANExposureMgnMCXCurr C
GO
IF OBJECT_ID('dbo.TradeList') IS NOT NULL DROP VIEW dbo.TradeList
GO
-- Every trade (Trades) with its client (ClientList; MasterCode NULL for an account the master lacks, the broker's own):
-- the symbol (else the scrip code) as ScripCodeNse, Side B/S and Buysell 1 buy / 2 sell, the trade's time (else its day)
-- as Tradetime, the branch of the trade (TradeBranch) and of its client (ClientBranch). vwMainTrades, vwCommTrades,
-- DashTrades and vwTradeRows name its columns as their replies read them.
CREATE VIEW dbo.TradeList AS
SELECT T.TradeID, T.Seg, T.Exch, T.ExchType, T.ClientCode, T.BranchID AS TradeBranch, C.BranchID AS ClientBranch, ISNULL(T.ScripCode, '') AS ScripCode,
       COALESCE(T.Symbol, T.ScripCode, '') AS ScripCodeNse, ISNULL(T.Series, '') AS Series, ISNULL(T.InstType, '') AS Inst, T.BuySell AS Side,
       CASE WHEN T.BuySell = 'B' THEN 1 ELSE 2 END AS Buysell, T.Qty AS TradeQty, T.Rate AS TrdPrice, T.Value AS TradeValue, T.OrderNo, T.TradeNo,
       T.TerminalID, ISNULL(T.DealerID, '') AS DealerID, T.Expiry, T.StrikePrice, T.OptionType, ISNULL(T.TradeTime, T.TradeDate) AS Tradetime,
       T.TradeDate, C.ClientCode AS MasterCode, C.ClientName, C.BranchName, C.FamilyCode, C.PAN, C.SubBrokerCode
FROM dbo.Trades T LEFT JOIN dbo.ClientList C ON C.ClientCode = T.ClientCode
GO
