-- The server's other menus (xHawkEyeServer MDIRiskPert and its forms): settings (corporate action, pledge, auto save, zone remarks,
-- symbol change, details table, server detail), the day processes (morning process, BOD, reload trades, day reset, day
-- end RMS), reports and exports, maal phodo, alerts, and the mdlreq_Utils requests.
-- Loaded by the SQL Server stand-in (stubs/SqlServer) at start, in file-name order, batch by batch (GO).

IF OBJECT_ID('dbo.CorporateActionNew') IS NOT NULL DROP TABLE dbo.CorporateActionNew
GO
-- F&O corporate actions of frmCorporateActionNew: one row per underlying; AdjustFactor multiplies the quantities,
-- RevsFactor (1 / AdjustFactor) the rates. DataDate is a D2N time; CorpActStatus Pending until processed, then Processed.
CREATE TABLE dbo.CorporateActionNew (
    Underlying varchar(50) NOT NULL PRIMARY KEY,
    AdjustFactor decimal(18,6) NOT NULL,
    RevsFactor decimal(18,6) NOT NULL,
    CorpActType varchar(20) NULL,
    DataDate int NOT NULL,
    CorpActStatus varchar(10) NOT NULL DEFAULT 'Pending'
)
GO
IF OBJECT_ID('dbo.CorporateAction') IS NOT NULL DROP TABLE dbo.CorporateAction
GO
-- Bonus and split actions of frmCorporateAction (Tools > Corporate Action), its grid's columns; Factor is what the action
-- multiplied the BOD quantities by, so proc_ReverseCrpAct can undo it. Datadate and Effdate are D2N times.
CREATE TABLE dbo.CorporateAction (
    Underlying varchar(50) NOT NULL,
    Segment varchar(10) NULL,
    Exch varchar(20) NULL,
    RatioFrom decimal(18,4) NULL,
    RatioTo decimal(18,4) NULL,
    CrpActValue varchar(10) NULL,
    Datadate int NULL,
    Effdate int NULL,
    Factor float NOT NULL DEFAULT 1
)
GO
IF OBJECT_ID('dbo.PledgeCompany') IS NOT NULL DROP TABLE dbo.PledgeCompany
GO
-- The pledge companies of frmPledgeSettings (its grid updates Priority, AmountIn, Value); Value is the limit taken from the
-- company, in AmountIn units (Crore, Lakh, 10Thousand).
CREATE TABLE dbo.PledgeCompany (
    CompanyName varchar(100) NOT NULL PRIMARY KEY,
    CompanyNo int NOT NULL,
    Priority int NOT NULL,
    AmountIn varchar(20) NULL,
    Value float NULL
)
GO
INSERT INTO dbo.PledgeCompany (CompanyName, CompanyNo, Priority, AmountIn, Value) VALUES ('Own Funds', 1, 1, 'Crore', 5)
INSERT INTO dbo.PledgeCompany (CompanyName, CompanyNo, Priority, AmountIn, Value) VALUES ('Bank Pledge', 2, 2, 'Crore', 10)
GO
IF OBJECT_ID('dbo.XtremLog') IS NOT NULL DROP TABLE dbo.XtremLog
GO
-- Runs of the pledge processes (frmPledgeSettings reads the newest PledgeProcess DataDt as its last run).
CREATE TABLE dbo.XtremLog (
    LogName varchar(50) NOT NULL,
    DataDt datetime NOT NULL DEFAULT GETDATE(),
    Remarks varchar(200) NULL
)
GO
IF OBJECT_ID('dbo.PledgeSetting') IS NOT NULL DROP TABLE dbo.PledgeSetting
GO
-- frmPledgeSettings2: clients with a debit above ClientAbove and stock above MinimumStockValue get a pledge; DPStock 1
-- counts the DP stock too.
CREATE TABLE dbo.PledgeSetting (
    ClientAbove varchar(20) NULL,
    MinimumStockValue varchar(20) NULL,
    DPStock smallint NOT NULL DEFAULT 0
)
GO
INSERT INTO dbo.PledgeSetting (ClientAbove, MinimumStockValue, DPStock) VALUES ('0', '0', 0)
GO
IF OBJECT_ID('dbo.SymbolChangeLog') IS NOT NULL DROP TABLE dbo.SymbolChangeLog
GO
-- frmChgSym: one row per symbol change (Seg is the mask of the segments changed).
CREATE TABLE dbo.SymbolChangeLog (
    OldSym varchar(50) NOT NULL,
    NewSym varchar(50) NOT NULL,
    Seg int NOT NULL,
    ScripsChanged int NOT NULL,
    ChangedOn datetime NOT NULL DEFAULT GETDATE()
)
GO
IF OBJECT_ID('dbo.DetailsUpdateLog') IS NOT NULL DROP TABLE dbo.DetailsUpdateLog
GO
-- FrmUpdateDetailTable: who changed the details table, and when.
CREATE TABLE dbo.DetailsUpdateLog (
    LoginID varchar(20) NULL,
    UpdatedOn datetime NOT NULL DEFAULT GETDATE()
)
GO
IF OBJECT_ID('dbo.DatabaseBackup') IS NOT NULL DROP TABLE dbo.DatabaseBackup
GO
-- frmDatabaseBackup: the backups asked for (the folder and the time; the stand-in keeps its data in memory).
CREATE TABLE dbo.DatabaseBackup (
    DBPath varchar(300) NOT NULL,
    TakenOn datetime NOT NULL DEFAULT GETDATE()
)
GO

-- =====================================================================================================================
-- Settings
-- =====================================================================================================================

IF OBJECT_ID('dbo.PROC_UnderLyingDataNew') IS NOT NULL DROP PROCEDURE dbo.PROC_UnderLyingDataNew
GO
-- frmCorporateActionNew.PopulateUnderlyingData: the F&O underlyings of the scrip master (Name) with their market lot.
CREATE PROCEDURE dbo.PROC_UnderLyingDataNew
AS
BEGIN
    SET NOCOUNT ON
    SELECT Name, MAX(MktLot) AS MktLot FROM dbo.ScripMaster WITH (NOLOCK)
    WHERE ExchType = 'D' GROUP BY Name ORDER BY Name
END
GO
IF OBJECT_ID('dbo.Proc_InsertCorporateActFNO') IS NOT NULL DROP PROCEDURE dbo.Proc_InsertCorporateActFNO
GO
-- frmCorporateActionNew.UpdateData: records (or replaces) the pending action of an underlying.
CREATE PROCEDURE dbo.Proc_InsertCorporateActFNO
    @Underlying varchar(50),
    @iADjuFact decimal(18,6),
    @CorpActType varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.CorporateActionNew WHERE Underlying = @Underlying
    INSERT INTO dbo.CorporateActionNew (Underlying, AdjustFactor, RevsFactor, CorpActType, DataDate, CorpActStatus)
    VALUES (@Underlying, @iADjuFact, CASE WHEN @iADjuFact = 0 THEN 0 ELSE 1.0 / @iADjuFact END, @CorpActType,
        DATEDIFF(second, '1980-01-01', GETDATE()), 'Pending')
END
GO
IF OBJECT_ID('dbo.proc_ValidateDataNew') IS NOT NULL DROP PROCEDURE dbo.proc_ValidateDataNew
GO
-- frmCorporateActionNew.ChngStateUNDO: the action recorded for the underlying.
CREATE PROCEDURE dbo.proc_ValidateDataNew
    @Underlying varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT Underlying, AdjustFactor, CorpActType, CorpActStatus FROM dbo.CorporateActionNew WITH (NOLOCK)
    WHERE Underlying = @Underlying
END
GO
IF OBJECT_ID('dbo.proc_ValidateDatadate') IS NOT NULL DROP PROCEDURE dbo.proc_ValidateDatadate
GO
-- frmCorporateActionNew.ChngStateUNDO1: the underlying's action if it was recorded today.
CREATE PROCEDURE dbo.proc_ValidateDatadate
    @Underlying varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT Underlying, dbo.ntod(DataDate) AS DataDate FROM dbo.CorporateActionNew WITH (NOLOCK)
    WHERE Underlying = @Underlying AND DATEDIFF(day, dbo.ntod(DataDate), GETDATE()) = 0
END
GO
IF OBJECT_ID('dbo.Proc_CheckCorporateActFNO') IS NOT NULL DROP PROCEDURE dbo.Proc_CheckCorporateActFNO
GO
-- frmCorporateActionNew.Validate: Status Y while an action waits to be processed.
CREATE PROCEDURE dbo.Proc_CheckCorporateActFNO
AS
BEGIN
    SET NOCOUNT ON
    SELECT CASE WHEN EXISTS (SELECT 1 FROM dbo.CorporateActionNew WHERE CorpActStatus = 'Pending') THEN 'Y' ELSE 'N' END AS Status
END
GO
IF OBJECT_ID('dbo.Proc_ShowCorporateActFNO') IS NOT NULL DROP PROCEDURE dbo.Proc_ShowCorporateActFNO
GO
-- frmCorporateActionNew.PopulateGrid: the recorded actions, in the grid's columns.
CREATE PROCEDURE dbo.Proc_ShowCorporateActFNO
AS
BEGIN
    SET NOCOUNT ON
    SELECT Underlying, AdjustFactor AS AdjstFactor, CorpActType, CONVERT(varchar(11), dbo.ntod(DataDate), 106) AS DataDate, CorpActStatus
    FROM dbo.CorporateActionNew WITH (NOLOCK) ORDER BY Underlying
END
GO
IF OBJECT_ID('dbo.PROC_UnderLyingData') IS NOT NULL DROP PROCEDURE dbo.PROC_UnderLyingData
GO
-- frmCorporateAction.PopulateUnderlyingData: the names of the segment's scrips (FNO derivatives, EQ cash, BOTH).
CREATE PROCEDURE dbo.PROC_UnderLyingData
    @Segment varchar(10)
AS
BEGIN
    SET NOCOUNT ON
    SELECT DISTINCT Name FROM dbo.ScripMaster WITH (NOLOCK)
    WHERE (@Segment = 'FNO' AND ExchType = 'D') OR (@Segment = 'EQ' AND ExchType = 'C') OR @Segment = 'BOTH'
    ORDER BY Name
END
GO
IF OBJECT_ID('dbo.PROC_Getlistofcrpact') IS NOT NULL DROP PROCEDURE dbo.PROC_Getlistofcrpact
GO
-- frmCorporateAction.getlistofcorporateaction: the actions taken, the columns its grid's double click reads.
CREATE PROCEDURE dbo.PROC_Getlistofcrpact
AS
BEGIN
    SET NOCOUNT ON
    SELECT Underlying, Segment, Exch, RatioFrom, RatioTo, CrpActValue, Datadate, Effdate
    FROM dbo.CorporateAction WITH (NOLOCK) ORDER BY Datadate DESC
END
GO
IF OBJECT_ID('dbo.PROC_GETAUTOSAVETIME') IS NOT NULL DROP PROCEDURE dbo.PROC_GETAUTOSAVETIME
GO
-- clsDAL.getAutoSaveTime (frmAutoSaveUpdate): the reports and their auto save minutes.
CREATE PROCEDURE dbo.PROC_GETAUTOSAVETIME
AS
BEGIN
    SET NOCOUNT ON
    SELECT Srno, Report, Time FROM dbo.AUTOSAVETIME WITH (NOLOCK) ORDER BY Srno
END
GO
IF OBJECT_ID('dbo.PROC_ZONEIDVALIDATION') IS NOT NULL DROP PROCEDURE dbo.PROC_ZONEIDVALIDATION
GO
-- frmZoneDALNELIX.btnSave_Click: a row when the login exists among the client program's users.
CREATE PROCEDURE dbo.PROC_ZONEIDVALIDATION
    @LOGINID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT LoginID FROM dbo.LoginMaster WITH (NOLOCK) WHERE LoginID = @LOGINID
END
GO
IF OBJECT_ID('dbo.Proc_ChgSymb') IS NOT NULL DROP PROCEDURE dbo.Proc_ChgSymb
GO
-- frmChgSym.btnChgSym_Click: renames a symbol in the scrip master of the checked segments (@Seg: bit n = item n of
-- Custom.GetAllSegments: 0 all segments, 1 NSE cash, 2 BSE cash, 3 NSE derivatives) and answers Msg.
CREATE PROCEDURE dbo.Proc_ChgSymb
    @OldSym varchar(50),
    @NewSym varchar(50),
    @Seg int
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @iCount int
    UPDATE dbo.ScripMaster SET Name = @NewSym
    WHERE Name = @OldSym AND (@Seg & 1 <> 0 OR (@Seg & 2 <> 0 AND Exch = 'N' AND ExchType = 'C') OR (@Seg & 4 <> 0 AND Exch = 'B' AND ExchType = 'C')
        OR (@Seg & 8 <> 0 AND Exch = 'N' AND ExchType = 'D'))
    SET @iCount = @@ROWCOUNT
    IF @iCount > 0
        INSERT INTO dbo.SymbolChangeLog (OldSym, NewSym, Seg, ScripsChanged) VALUES (@OldSym, @NewSym, @Seg, @iCount)
    SELECT CASE WHEN @iCount > 0 THEN 'Symbol ' + @OldSym + ' changed to ' + @NewSym + ' in ' + CONVERT(varchar(10), @iCount) + ' scrip(s)'
        ELSE 'Symbol ' + @OldSym + ' not found' END AS Msg
END
GO
IF OBJECT_ID('dbo.PROC_GetDetailsData') IS NOT NULL DROP PROCEDURE dbo.PROC_GetDetailsData
GO
-- FrmUpdateDetailTable.GetServerDetail: the settings its grid shows, in the order btnUpdate_Click reads them back (rows 1-5).
CREATE PROCEDURE dbo.PROC_GetDetailsData
AS
BEGIN
    SET NOCOUNT ON
    SELECT TOP 1 PublicIP, IP, BaseCapital, TradePlusIP, TradePlusDBName FROM dbo.Details WITH (NOLOCK)
END
GO
IF OBJECT_ID('dbo.Proc_UpdateDetailsTable') IS NOT NULL DROP PROCEDURE dbo.Proc_UpdateDetailsTable
GO
-- FrmUpdateDetailTable.btnUpdate_Click: saves the edited settings.
CREATE PROCEDURE dbo.Proc_UpdateDetailsTable
    @LoginID varchar(20),
    @PublicIP varchar(50),
    @IP varchar(50),
    @BaseCapital money,
    @TradePlusIP varchar(50),
    @TradePlusDBName varchar(100)
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.Details SET PublicIP = @PublicIP, IP = @IP, BaseCapital = @BaseCapital, TradePlusIP = @TradePlusIP,
        TradePlusDBName = @TradePlusDBName
    INSERT INTO dbo.DetailsUpdateLog (LoginID) VALUES (@LoginID)
END
GO
IF OBJECT_ID('dbo.PRoc_GetServerDetail') IS NOT NULL DROP PROCEDURE dbo.PRoc_GetServerDetail
GO
-- frmServerDetail.GetServerDetail: one row whose columns are the settings shown (DatabaseName, DataSource, Expiry and
-- ServerLocation are filled in by the form).
CREATE PROCEDURE dbo.PRoc_GetServerDetail
AS
BEGIN
    SET NOCOUNT ON
    SELECT TOP 1 AppName, ClientType, '' AS DatabaseName, '' AS DataSource, '' AS Expiry, '' AS ServerLocation,
        (SELECT COUNT(*) FROM dbo.LoginMaster) AS Users, BaseCapital
    FROM dbo.Details WITH (NOLOCK)
END
GO
IF OBJECT_ID('dbo.Proc_DBBKUP') IS NOT NULL DROP PROCEDURE dbo.Proc_DBBKUP
GO
-- frmDatabaseBackup.btnBackup_Click: takes the backup into the folder (the form then writes Databaselog).
CREATE PROCEDURE dbo.Proc_DBBKUP
    @DBPATH varchar(300)
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.DatabaseBackup (DBPath) VALUES (@DBPATH)
END
GO
IF OBJECT_ID('dbo.Proc_SavePledgeSetting') IS NOT NULL DROP PROCEDURE dbo.Proc_SavePledgeSetting
GO
-- frmPledgeSettings2: @Filter 0 reads the settings (Load), 1 saves them (@Filter1 the DP stock box).
CREATE PROCEDURE dbo.Proc_SavePledgeSetting
    @Filter smallint,
    @ClientAbove varchar(20),
    @MinimumStockValue varchar(20),
    @Filter1 smallint = 0
AS
BEGIN
    SET NOCOUNT ON
    IF @Filter = 1
        UPDATE dbo.PledgeSetting SET ClientAbove = @ClientAbove, MinimumStockValue = @MinimumStockValue, DPStock = @Filter1
    ELSE
        SELECT ClientAbove, MinimumStockValue FROM dbo.PledgeSetting WITH (NOLOCK)
END
GO

-- =====================================================================================================================
-- Back-office data the day processes read (each filled by its file import through FileImport, frmFileImport/frmBODProcess)
-- =====================================================================================================================

-- The back-office files of File > BOD Process (frmBODProcess, Proc_GetBODProcessData), by group: each is loaded into its
-- table by position (clsUploadFile.FileToTableNew), then its PROC_<table>UploadNew turns the rows into what the processes read.
INSERT INTO dbo.FileImport (FileGroup, FileType, FileName, TableName, Description, IgnoreFirstLine, Extensions, sequence, Separator, Segment, PreSP, PostSP, IgnoreFooter, Fields, DBName)
SELECT 'HoldingData', 'Holding File', 'Masters\holding.csv', 'HoldingData', 'Depository holdings (client, scrip, ISIN, quantity, BEN or DPF)', 1, '*.csv', 1, ',', 0, '', '', 0, '*', ''
UNION ALL SELECT 'LedgerFiles', 'Ledger File', 'Masters\ledger.csv', 'Ledger', 'Back-office ledger (client, exchange, segment, date, amount, D or C)', 1, '*.csv', 1, ',', 0, '', '', 0, '*', ''
UNION ALL SELECT 'OtherDailyFiles', 'Cheque File', 'Masters\cheques.csv', 'ChequeUpload', 'Cheques received (client, cheque no, amount)', 1, '*.csv', 1, ',', 0, '', '', 0, '*', ''
GO
IF OBJECT_ID('dbo.DERLedBal') IS NOT NULL DROP TABLE dbo.DERLedBal
GO
-- Day end RMS: each client's ledger balance (credit positive), from Ledger (Proc_UpdateLedBal; frmProcess AMR reads it).
CREATE TABLE dbo.DERLedBal (
    ClientCode varchar(20) NOT NULL,
    Segment varchar(10) NOT NULL DEFAULT 'EQUITY',
    LedBal float NOT NULL
)
GO
IF OBJECT_ID('dbo.EquityZeroLedBal') IS NOT NULL DROP TABLE dbo.EquityZeroLedBal
GO
-- MDIRiskPert EquityZeroLedBalProcess / CommodityZeroLedBalProcess: the clients whose ledger nets to zero on an exchange.
CREATE TABLE dbo.EquityZeroLedBal (
    ClientCode varchar(20) NULL,
    Exch varchar(10) NULL
)
GO
IF OBJECT_ID('dbo.CommodityZeroLedBal') IS NOT NULL DROP TABLE dbo.CommodityZeroLedBal
GO
CREATE TABLE dbo.CommodityZeroLedBal (
    ClientCode varchar(20) NULL,
    Exch varchar(10) NULL
)
GO
IF OBJECT_ID('dbo.Stock') IS NOT NULL DROP TABLE dbo.Stock
GO
-- Each client's stock per scrip (frmProcess's file SQL: CCode, SCode, Ben, DPF, DPF1): Ben beneficiary quantity, DPF the
-- pool quantity, DPF1 the pool quantity free of debit (DPF for clients without debit).
CREATE TABLE dbo.Stock (
    CCode varchar(20) NOT NULL,
    SCode varchar(20) NOT NULL,
    Ben int NOT NULL DEFAULT 0,
    DPF int NOT NULL DEFAULT 0,
    DPF1 int NOT NULL DEFAULT 0
)
GO
-- ScripNseBseMapping (the NSE symbol and BSE code of each ISIN, Proc_MapNseBse) is in 001_tables.sql.
IF OBJECT_ID('dbo.ScripNseBseMappingBak') IS NOT NULL DROP TABLE dbo.ScripNseBseMappingBak
GO
CREATE TABLE dbo.ScripNseBseMappingBak (
    LDCode varchar(20) NOT NULL,
    ScripCode varchar(20) NULL,
    NSESymbol varchar(50) NULL,
    ISIN varchar(20) NULL
)
GO
IF OBJECT_ID('dbo.PledgeAllocation') IS NOT NULL DROP TABLE dbo.PledgeAllocation
GO
-- frmPledgeSettings: the debit of each client covered by the pledge of its stock (Source PLEDGE or MTF), per company.
CREATE TABLE dbo.PledgeAllocation (
    ClientCode varchar(20) NOT NULL,
    CompanyName varchar(100) NULL,
    Source varchar(10) NOT NULL,
    Amount float NOT NULL,
    AllocatedOn datetime NOT NULL DEFAULT GETDATE()
)
GO
IF OBJECT_ID('dbo.DataExportDetails') IS NOT NULL DROP TABLE dbo.DataExportDetails
GO
-- File > Export Data (frmExportReport): each export, the procedure that gives its rows (PostSP = DisplayProcName), the
-- last file written, and the logins that may run it ('|'-separated, ALL for everyone).
CREATE TABLE dbo.DataExportDetails (
    ReportName varchar(100) NOT NULL,
    DisplayProcName varchar(100) NOT NULL,
    PostSP varchar(100) NOT NULL,
    FileName varchar(300) NULL,
    LoginIDs varchar(500) NOT NULL DEFAULT 'ALL'
)
GO
INSERT INTO dbo.DataExportDetails (ReportName, DisplayProcName, PostSP, FileName) VALUES ('Corporate Actions', 'PROC_Getlistofcrpact', 'PROC_Getlistofcrpact', 'Output Files\CorporateActions.csv')
GO
IF OBJECT_ID('dbo.SettlementFileSetting') IS NOT NULL DROP TABLE dbo.SettlementFileSetting
GO
-- Where the NSE F&O settlement price file is downloaded from (proc_getsettlement); a setting, on this machine here.
CREATE TABLE dbo.SettlementFileSetting (
    webadd varchar(500) NOT NULL
)
GO
INSERT INTO dbo.SettlementFileSetting (webadd) VALUES ('http://127.0.0.1:8088/FOSett_prce_{ddMMyyyy}.csv')
GO
IF OBJECT_ID('dbo.TickData') IS NOT NULL DROP TABLE dbo.TickData
GO
-- The ticks of a scrip (mdlreq_Utils HandleTickDataRequest): TickDt the tick's date and time, LastTime seconds of the day.
CREATE TABLE dbo.TickData (
    ScripCode int NOT NULL,
    TickDt datetime NOT NULL,
    LastRate float NOT NULL,
    LastQty int NOT NULL DEFAULT 0,
    LastTime int NOT NULL DEFAULT 0,
    TotalQty int NOT NULL DEFAULT 0,
    ATP float NOT NULL DEFAULT 0,
    High float NOT NULL DEFAULT 0,
    Low float NOT NULL DEFAULT 0
)
GO
IF OBJECT_ID('dbo.FundUtilization') IS NOT NULL DROP TABLE dbo.FundUtilization
GO
-- mdlreq_Utils: the fund amount a client program's user records for a client and segment.
CREATE TABLE dbo.FundUtilization (
    ClientCode varchar(20) NOT NULL,
    Segment varchar(10) NOT NULL,
    Amount varchar(100) NULL,
    LoginID varchar(20) NULL,
    UpdatedOn datetime NOT NULL DEFAULT GETDATE()
)
GO
IF OBJECT_ID('dbo.ClientStock') IS NOT NULL DROP TABLE dbo.ClientStock
GO
-- mdlreq_Utils StockUpdateRequest: the BOD quantity and rate a user sets for a client's scrip.
CREATE TABLE dbo.ClientStock (
    ClientCode varchar(20) NOT NULL,
    ScripName varchar(50) NOT NULL,
    Type varchar(2) NULL,
    BODQty bigint NOT NULL DEFAULT 0,
    Rate money NOT NULL DEFAULT 0,
    LoginID varchar(20) NULL,
    UpdatedOn datetime NOT NULL DEFAULT GETDATE()
)
GO

-- =====================================================================================================================
-- Ledger, stock, holding, mapping, cheques, pledge
-- =====================================================================================================================

IF OBJECT_ID('dbo.Proc_UpdateLedBal') IS NOT NULL DROP PROCEDURE dbo.Proc_UpdateLedBal
GO
-- frmProcess (Day End Margin Process, Process Validation): each client's ledger balance from Ledger.
CREATE PROCEDURE dbo.Proc_UpdateLedBal
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.DERLedBal
    INSERT INTO dbo.DERLedBal (ClientCode, Segment, LedBal)
    SELECT ClientCode, Segment, SUM(CASE WHEN DrCr = 'D' THEN -Amount ELSE Amount END)
    FROM dbo.Ledger GROUP BY ClientCode, Segment
END
GO
IF OBJECT_ID('dbo.Proc_UpdateStock') IS NOT NULL DROP PROCEDURE dbo.Proc_UpdateStock
GO
-- frmProcess (Day End Margin Process, Process Validation): each client's stock from the holding file; DPF1 is the pool
-- stock of the clients without an equity debit.
CREATE PROCEDURE dbo.Proc_UpdateStock
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.Stock
    INSERT INTO dbo.Stock (CCode, SCode, Ben, DPF, DPF1)
    SELECT H.ClientCode, H.ScripCode, SUM(CASE WHEN H.HoldingType = 'BEN' THEN H.Qty ELSE 0 END),
        SUM(CASE WHEN H.HoldingType = 'DPF' THEN H.Qty ELSE 0 END),
        CASE WHEN ISNULL((SELECT SUM(L.LedBal) FROM dbo.DERLedBal L WHERE L.ClientCode = H.ClientCode AND L.Segment = 'EQUITY'), 0) < 0 THEN 0
            ELSE SUM(CASE WHEN H.HoldingType = 'DPF' THEN H.Qty ELSE 0 END) END
    FROM dbo.HoldingData H GROUP BY H.ClientCode, H.ScripCode
END
GO
IF OBJECT_ID('dbo.PROC_HoldingDataImport') IS NOT NULL DROP PROCEDURE dbo.PROC_HoldingDataImport
GO
-- MDIRiskPert GetHoldingDataImport (File > Holding Import): today's holding file becomes the clients' stock. One row, ERROR:
-- 1 when done (the caller's success), else what is missing.
CREATE PROCEDURE dbo.PROC_HoldingDataImport
AS
BEGIN
    SET NOCOUNT ON
    IF NOT EXISTS (SELECT 1 FROM dbo.HoldingData WHERE DATEDIFF(day, UploadedOn, GETDATE()) = 0)
    BEGIN
        SELECT 'Holding file not uploaded today' AS ERROR
        RETURN
    END
    EXEC dbo.Proc_UpdateStock
    SELECT '1' AS ERROR
END
GO
IF OBJECT_ID('dbo.PROC_HoldingDataImportNew') IS NOT NULL DROP PROCEDURE dbo.PROC_HoldingDataImportNew
GO
-- MDIRiskPert GetHoldingDataImportNew (File > Online Process): the same, with the ledger balances first.
CREATE PROCEDURE dbo.PROC_HoldingDataImportNew
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_UpdateLedBal
    EXEC dbo.PROC_HoldingDataImport
END
GO
IF OBJECT_ID('dbo.Proc_GetBackOfficeLedData') IS NOT NULL DROP PROCEDURE dbo.Proc_GetBackOfficeLedData
GO
-- MDIRiskPert Equity/CommodityZeroLedBalProcess: the segment's ledger entries in client and exchange order.
CREATE PROCEDURE dbo.Proc_GetBackOfficeLedData
    @Segment varchar(10)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, Exchange, Amount, DrCr FROM dbo.Ledger WITH (NOLOCK)
    WHERE Segment = @Segment ORDER BY ClientCode, Exchange, VoucherDate
END
GO
IF OBJECT_ID('dbo.PROC_HoldingDataUploadNew') IS NOT NULL DROP PROCEDURE dbo.PROC_HoldingDataUploadNew
GO
-- clsUploadFile.FileToTableNew after the holding file (BOD Process, Holding Data): returns the lines without a client, scrip
-- or quantity and takes them out; the file of today replaces the earlier ones and becomes the clients' stock.
CREATE PROCEDURE dbo.PROC_HoldingDataUploadNew
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.HoldingData WHERE LTRIM(ISNULL(ClientCode, '')) = '' OR LTRIM(ISNULL(ScripCode, '')) = '' OR Qty IS NULL
    DELETE FROM dbo.HoldingData WHERE LTRIM(ISNULL(ClientCode, '')) = '' OR LTRIM(ISNULL(ScripCode, '')) = '' OR Qty IS NULL
        OR DATEDIFF(day, UploadedOn, GETDATE()) > 0
    EXEC dbo.Proc_UpdateStock
END
GO
IF OBJECT_ID('dbo.PROC_LedgerUploadNew') IS NOT NULL DROP PROCEDURE dbo.PROC_LedgerUploadNew
GO
-- clsUploadFile.FileToTableNew after the ledger file (BOD Process, Ledger Files): returns the lines that are neither debit
-- nor credit and takes them out; the clients' ledger balances follow.
CREATE PROCEDURE dbo.PROC_LedgerUploadNew
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.Ledger WHERE ISNULL(DrCr, '') NOT IN ('D', 'C')
    DELETE FROM dbo.Ledger WHERE ISNULL(DrCr, '') NOT IN ('D', 'C')
    EXEC dbo.Proc_UpdateLedBal
END
GO
IF OBJECT_ID('dbo.PROC_ChequeUploadUploadNew') IS NOT NULL DROP PROCEDURE dbo.PROC_ChequeUploadUploadNew
GO
-- clsUploadFile.FileToTableNew after the cheque file (BOD Process, Other Daily Files): returns the lines without an amount
-- and takes them out; the cheques are credited to the ledger.
CREATE PROCEDURE dbo.PROC_ChequeUploadUploadNew
AS
BEGIN
    SET NOCOUNT ON
    SELECT * FROM dbo.ChequeUpload WHERE ISNULL(Amount, 0) <= 0
    DELETE FROM dbo.ChequeUpload WHERE ISNULL(Amount, 0) <= 0
    EXEC dbo.PROC_ChequeUpload
END
GO
IF OBJECT_ID('dbo.PROC_ChequeUpload') IS NOT NULL DROP PROCEDURE dbo.PROC_ChequeUpload
GO
-- MDIRiskPert mnuChequeUpload_Click (File > Cheque Upload): credits the unposted cheques to the clients' ledger.
CREATE PROCEDURE dbo.PROC_ChequeUpload
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.Ledger (ClientCode, Exchange, Segment, VoucherDate, Amount, DrCr, Narration)
    SELECT ClientCode, '', Segment, GETDATE(), Amount, 'C', 'Cheque ' + ISNULL(ChequeNo, '') FROM dbo.ChequeUpload WHERE Posted = 0
    UPDATE dbo.ChequeUpload SET Posted = 1 WHERE Posted = 0
    EXEC dbo.Proc_UpdateLedBal
END
GO
IF OBJECT_ID('dbo.Proc_Ready4Mapping') IS NOT NULL DROP PROCEDURE dbo.Proc_Ready4Mapping
GO
-- MDIRiskPert Allowed2Map (Masters > NSE BSE Mapping): 1 when today's scrip master, and today's holding file, are uploaded.
CREATE PROCEDURE dbo.Proc_Ready4Mapping
AS
BEGIN
    SET NOCOUNT ON
    SELECT CASE WHEN EXISTS (SELECT 1 FROM dbo.ScripMaster WHERE Exch IN ('N', 'B') AND ExchType = 'C'
            AND DATEDIFF(day, dbo.ntod(RecordUpdatedOn), GETDATE()) = 0) THEN 1 ELSE 0 END AS ScripMasterUploaded,
        CASE WHEN EXISTS (SELECT 1 FROM dbo.HoldingData WHERE DATEDIFF(day, UploadedOn, GETDATE()) = 0) THEN 1 ELSE 0 END AS HoldingUploaded
END
GO
IF OBJECT_ID('dbo.Proc_MapNseBse') IS NOT NULL DROP PROCEDURE dbo.Proc_MapNseBse
GO
-- MDIRiskPert ExecuteNseBseMapping: maps each ISIN's BSE code to its NSE symbol from the cash scrip masters, keeping the
-- previous mapping for Proc_Revert_MapNseBse; RetMsg tells the result.
CREATE PROCEDURE dbo.Proc_MapNseBse
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.ScripNseBseMappingBak
    INSERT INTO dbo.ScripNseBseMappingBak (LDCode, ScripCode, NSESymbol, ISIN) SELECT LDCode, ScripCode, NSESymbol, ISIN FROM dbo.ScripNseBseMapping
    DELETE FROM dbo.ScripNseBseMapping
    INSERT INTO dbo.ScripNseBseMapping (LDCode, ScripCode, NSESymbol, ISIN)
    SELECT CONVERT(varchar(20), B.ScripCode), CONVERT(varchar(20), B.ScripCode), N.Name, B.ISIN
    FROM dbo.ScripMaster B INNER JOIN dbo.ScripMaster N ON N.ISIN = B.ISIN AND N.Exch = 'N' AND N.ExchType = 'C'
    WHERE B.Exch = 'B' AND B.ExchType = 'C' AND ISNULL(B.ISIN, '') <> ''
    SELECT 'Scrip(ISIN) Mapping done for ' + CONVERT(varchar(10), COUNT(*)) + ' scrips' AS RetMsg FROM dbo.ScripNseBseMapping
END
GO
IF OBJECT_ID('dbo.Proc_Revert_MapNseBse') IS NOT NULL DROP PROCEDURE dbo.Proc_Revert_MapNseBse
GO
-- MDIRiskPert ExecuteNseBseMapping, when the mapping failed: puts the previous mapping back.
CREATE PROCEDURE dbo.Proc_Revert_MapNseBse
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.ScripNseBseMapping
    INSERT INTO dbo.ScripNseBseMapping (LDCode, ScripCode, NSESymbol, ISIN) SELECT LDCode, ScripCode, NSESymbol, ISIN FROM dbo.ScripNseBseMappingBak
END
GO
IF OBJECT_ID('dbo.Proc_PledgePROCESS0') IS NOT NULL DROP PROCEDURE dbo.Proc_PledgePROCESS0
GO
-- frmPledgeSettings.btnProc1_Click (the 1st allocation): covers each equity debit above the setting's ClientAbove with the
-- value of the client's stock (pool stock, beneficiary stock too with @UnPledged 1), at the scrip master's last rate,
-- taken from the first company by priority; logs the run. The SHI installations pass only @Filter/@Filter1: @Filter1 1
-- (Debit All) covers every debit, whatever the setting's ClientAbove.
CREATE PROCEDURE dbo.Proc_PledgePROCESS0
    @Filter smallint = 0,
    @Filter1 smallint = 0,
    @Dt int = 0,
    @UnPledged int = 0,
    @Pledged int = 0,
    @CompLimit int = 0,
    @Source int = 0,
    @PortfolioLimit int = 0
AS
BEGIN
    SET NOCOUNT ON
    -- @Filter (SHI's Credit): this run covers debits; a client in credit has none to cover.
    -- @Dt: the form never fills the field it sends (DataWithZero, 0).
    -- @Pledged, @CompLimit: Stock keeps no pledged quantity and PledgeCompany's Value no unit the amounts could be held to.
    -- @Source (manual 0 / software 1) and @PortfolioLimit (sent the process date, D2N): name no rows to allocate.
    DELETE FROM dbo.PledgeAllocation WHERE Source = 'PLEDGE'
    INSERT INTO dbo.PledgeAllocation (ClientCode, CompanyName, Source, Amount)
    SELECT L.ClientCode, (SELECT TOP 1 CompanyName FROM dbo.PledgeCompany ORDER BY Priority), 'PLEDGE',
        CASE WHEN -L.LedBal < V.StockValue THEN -L.LedBal ELSE V.StockValue END
    FROM dbo.DERLedBal L
    INNER JOIN (SELECT S.CCode, SUM((S.DPF + CASE WHEN @UnPledged = 1 THEN S.Ben ELSE 0 END) * ISNULL(M.LastRate, 0)) AS StockValue
                FROM dbo.Stock S LEFT JOIN dbo.ScripNseBseMapping P ON P.LDCode = S.SCode
                LEFT JOIN dbo.ScripMaster M ON M.Exch = 'N' AND M.ExchType = 'C' AND M.Name = ISNULL(P.NSESymbol, S.SCode)
                GROUP BY S.CCode) V ON V.CCode = L.ClientCode
    WHERE L.Segment = 'EQUITY' AND -L.LedBal > CASE WHEN @Filter1 = 1 THEN 0 ELSE CONVERT(float, (SELECT TOP 1 ClientAbove FROM dbo.PledgeSetting)) END
        AND V.StockValue >= CONVERT(float, (SELECT TOP 1 MinimumStockValue FROM dbo.PledgeSetting)) AND V.StockValue > 0
    INSERT INTO dbo.XtremLog (LogName, Remarks) VALUES ('PledgeProcess', CONVERT(varchar(10), @@ROWCOUNT))
    SELECT ClientCode, CompanyName, Amount FROM dbo.PledgeAllocation WHERE Source = 'PLEDGE' ORDER BY ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_UnPledgePROCESS0') IS NOT NULL DROP PROCEDURE dbo.Proc_UnPledgePROCESS0
GO
-- frmPledgeSettings.btnUnpledge_Click: releases the pledges of the clients no longer in debit.
CREATE PROCEDURE dbo.Proc_UnPledgePROCESS0
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.PledgeAllocation
    WHERE ClientCode NOT IN (SELECT ClientCode FROM dbo.DERLedBal WHERE Segment = 'EQUITY' AND LedBal < 0)
    INSERT INTO dbo.XtremLog (LogName, Remarks) VALUES ('UnPledgeProcess', CONVERT(varchar(10), @@ROWCOUNT))
END
GO
IF OBJECT_ID('dbo.Proc_MTFPledgePROCESS0') IS NOT NULL DROP PROCEDURE dbo.Proc_MTFPledgePROCESS0
GO
-- frmPledgeSettings.btnProcMTF_Click: the margin trading funding pledge, the clients' whole pool stock against their debit.
CREATE PROCEDURE dbo.Proc_MTFPledgePROCESS0
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.PledgeAllocation WHERE Source = 'MTF'
    INSERT INTO dbo.PledgeAllocation (ClientCode, CompanyName, Source, Amount)
    SELECT L.ClientCode, (SELECT TOP 1 CompanyName FROM dbo.PledgeCompany ORDER BY Priority), 'MTF', -L.LedBal
    FROM dbo.DERLedBal L WHERE L.Segment = 'EQUITY' AND L.LedBal < 0 AND EXISTS (SELECT 1 FROM dbo.Stock S WHERE S.CCode = L.ClientCode AND S.DPF > 0)
    INSERT INTO dbo.XtremLog (LogName, Remarks) VALUES ('MTFPledgeProcess', CONVERT(varchar(10), @@ROWCOUNT))
END
GO
IF OBJECT_ID('dbo.Proc_RevertPledgeProcess') IS NOT NULL DROP PROCEDURE dbo.Proc_RevertPledgeProcess
GO
-- frmPledgeSettings.btnRevert_Click: undoes today's allocation and its log line.
CREATE PROCEDURE dbo.Proc_RevertPledgeProcess
    @LoginId varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    -- @LoginId: the form sends a new request's (empty) login; the allocation is the house's, not a login's.
    DELETE FROM dbo.PledgeAllocation WHERE DATEDIFF(day, AllocatedOn, GETDATE()) = 0
    DELETE FROM dbo.XtremLog WHERE LogName = 'PledgeProcess' AND DATEDIFF(day, DataDt, GETDATE()) = 0
    SELECT COUNT(*) AS Allocations FROM dbo.PledgeAllocation
END
GO
IF OBJECT_ID('dbo.Proc_PledgeWipeOut') IS NOT NULL DROP PROCEDURE dbo.Proc_PledgeWipeOut
GO
-- frmPledgeSettings.btnWipeOut_Click: removes every allocation.
CREATE PROCEDURE dbo.Proc_PledgeWipeOut
    @LoginId varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.PledgeAllocation
    INSERT INTO dbo.XtremLog (LogName, Remarks) VALUES ('PledgeWipeOut', ISNULL(@LoginId, ''))
    SELECT COUNT(*) AS Allocations FROM dbo.PledgeAllocation
END
GO

-- =====================================================================================================================
-- Export, alerts, maintenance, settlement rates, the mdlreq_Utils requests
-- =====================================================================================================================

IF OBJECT_ID('dbo.Proc_GETExportReportRights') IS NOT NULL DROP PROCEDURE dbo.Proc_GETExportReportRights
GO
-- frmExportReport.PopulateGridNew: the exports the login may run (ReportName, FileName, PostSP).
CREATE PROCEDURE dbo.Proc_GETExportReportRights
    @Loginid varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ReportName, ISNULL(FileName, '') AS FileName, PostSP FROM dbo.DataExportDetails WITH (NOLOCK)
    WHERE LoginIDs = 'ALL' OR '|' + LoginIDs + '|' LIKE '%|' + @Loginid + '|%'
    ORDER BY ReportName
END
GO
IF OBJECT_ID('dbo.Proc_display2') IS NOT NULL DROP PROCEDURE dbo.Proc_display2
GO
-- clsxAlert/clsxNotifier GetndSendData: the lines of the alert sent to the users (MSG), today's alerts newest first.
CREATE PROCEDURE dbo.Proc_display2
AS
BEGIN
    SET NOCOUNT ON
    SELECT TOP 50 ISNULL(AlertHeader, '') + ' : ' + ISNULL(Code, '') AS MSG FROM dbo.AlertMessages WITH (NOLOCK)
    WHERE DATEDIFF(day, dbo.ntod(AlertTime), GETDATE()) = 0 ORDER BY AlertTime DESC
END
GO
IF OBJECT_ID('dbo.Proc_Reindex') IS NOT NULL DROP PROCEDURE dbo.Proc_Reindex
GO
-- MDIRiskPert mnuReindexing_Click (File > Reindexing): rebuilds the indexes (the stand-in's SQLite: ANALYZE is enough)
-- and lists the tables.
CREATE PROCEDURE dbo.Proc_Reindex
AS
BEGIN
    SET NOCOUNT ON
    SELECT name AS TableName FROM sys.tables ORDER BY name
END
GO
IF OBJECT_ID('dbo.proc_getsettlement') IS NOT NULL DROP PROCEDURE dbo.proc_getsettlement
GO
-- mdlCommon.nsefnodownloadfile (Tools > FNO Settlement Rate): the address of today's NSE F&O settlement price file, from
-- SettlementFileSetting, the date in its address put in as ddMMyyyy where it says {ddMMyyyy}.
CREATE PROCEDURE dbo.proc_getsettlement
AS
BEGIN
    SET NOCOUNT ON
    SELECT TOP 1 REPLACE(webadd, '{ddMMyyyy}', REPLACE(CONVERT(varchar(10), GETDATE(), 103), '/', '')) AS webadd
    FROM dbo.SettlementFileSetting WITH (NOLOCK)
END
GO
IF OBJECT_ID('dbo.Proc_settlementratebase') IS NOT NULL DROP PROCEDURE dbo.Proc_settlementratebase
GO
-- mdlCommon.nsefnofileupload, after the settlement prices are bulk copied: stamps the upload and sets each NSE F&O
-- scrip's previous close to the settlement price of its underlying and expiry (the file's dd-Mon-yyyy).
CREATE PROCEDURE dbo.Proc_settlementratebase
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.settlementratebase SET UpdatedOn = GETDATE() WHERE UpdatedOn IS NULL
    UPDATE M SET PreviousClose = S.SettlementPrice
    FROM dbo.ScripMaster M INNER JOIN dbo.settlementratebase S ON S.Underlying = M.Name
        AND REPLACE(S.ExpiryDate, '-', ' ') = CONVERT(varchar(11), dbo.ntod(M.Expiry), 106)
    WHERE M.Exch = 'N' AND M.ExchType = 'D'
END
GO
IF OBJECT_ID('dbo.Proc_GetTickData') IS NOT NULL DROP PROCEDURE dbo.Proc_GetTickData
GO
-- mdlreq_Utils.HandleTickDataRequest: today's ticks of the scrip.
CREATE PROCEDURE dbo.Proc_GetTickData
    @ScripCode int
AS
BEGIN
    SET NOCOUNT ON
    SELECT TickDt, LastRate, LastQty, LastTime, TotalQty, ATP, High, Low FROM dbo.TickData WITH (NOLOCK)
    WHERE ScripCode = @ScripCode ORDER BY TotalQty, TickDt
END
GO
IF OBJECT_ID('dbo.PROC_FundUtilization') IS NOT NULL DROP PROCEDURE dbo.PROC_FundUtilization
GO
-- clsBusLogic.FundUtilization (mdlreq_Utils FundUtilizationRequest): saves the amount (Remark) for the client and segment.
CREATE PROCEDURE dbo.PROC_FundUtilization
    @ClientCode varchar(20),
    @Remark varchar(100),
    @LoginID varchar(20),
    @Segment varchar(10)
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.FundUtilization WHERE ClientCode = @ClientCode AND Segment = @Segment
    INSERT INTO dbo.FundUtilization (ClientCode, Segment, Amount, LoginID) VALUES (@ClientCode, @Segment, @Remark, @LoginID)
END
GO
IF OBJECT_ID('dbo.PROC_clientAmountDetails') IS NOT NULL DROP PROCEDURE dbo.PROC_clientAmountDetails
GO
-- clsBusLogic.clientAmountDetails (mdlreq_Utils clientAmountDetailsRequest): the amount saved for the client and segment.
CREATE PROCEDURE dbo.PROC_clientAmountDetails
    @ClientCode varchar(20),
    @LoginID varchar(20),
    @Segment varchar(10)
AS
BEGIN
    SET NOCOUNT ON
    -- @LoginID: the reply names the login that saved the amount (LoginID), so it shows any login's saving.
    SELECT Amount, LoginID, UpdatedOn FROM dbo.FundUtilization WITH (NOLOCK) WHERE ClientCode = @ClientCode AND Segment = @Segment
END
GO
IF OBJECT_ID('dbo.PROC_GetScripNames') IS NOT NULL DROP PROCEDURE dbo.PROC_GetScripNames
GO
-- clsBusLogic.GetScripNames (mdlreq_Utils GetScripNamesRequest): the names of the cash scrips listed to the clients.
CREATE PROCEDURE dbo.PROC_GetScripNames
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    -- @LoginID: the scrip master lists the same scrips to every login.
    SELECT DISTINCT Name AS NAME FROM dbo.ScripMaster WITH (NOLOCK) WHERE ExchType = 'C' AND AllowedInMaster = 'Y' ORDER BY Name
END
GO
IF OBJECT_ID('dbo.PROC_StockUpdate') IS NOT NULL DROP PROCEDURE dbo.PROC_StockUpdate
GO
-- clsBusLogic.StockUpdate (mdlreq_Utils StockUpdateRequest): sets a client's BOD quantity and rate of a scrip.
CREATE PROCEDURE dbo.PROC_StockUpdate
    @ClientCode varchar(20),
    @ScripName varchar(50),
    @Type varchar(2),
    @LoginID varchar(20),
    @BOD bigint,
    @Rate money
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.ClientStock WHERE ClientCode = @ClientCode AND ScripName = @ScripName AND ISNULL(Type, '') = ISNULL(@Type, '')
    INSERT INTO dbo.ClientStock (ClientCode, ScripName, Type, BODQty, Rate, LoginID) VALUES (@ClientCode, @ScripName, @Type, @BOD, @Rate, @LoginID)
END
GO

-- =====================================================================================================================
-- Day processes: morning process, day reset, reload trades, BOD
-- =====================================================================================================================

IF OBJECT_ID('dbo.ReloadTradeTypes') IS NOT NULL DROP TABLE dbo.ReloadTradeTypes
GO
-- Transaction > Reload Trades: the trade files (Trades.UploadType, an eUploadType) behind each segment code the menus pass.
CREATE TABLE dbo.ReloadTradeTypes (
    Segment varchar(10) NOT NULL,
    UploadType int NOT NULL
)
GO
INSERT INTO dbo.ReloadTradeTypes (Segment, UploadType)
SELECT 'TN', 0 UNION ALL SELECT 'TD', 1 UNION ALL SELECT 'TD', 6 UNION ALL SELECT 'TU', 2 UNION ALL SELECT 'TM', 3
UNION ALL SELECT 'TE', 4 UNION ALL SELECT 'TE', 9 UNION ALL SELECT 'TX', 5 UNION ALL SELECT 'TB', 10 UNION ALL SELECT 'BD', 11
UNION ALL SELECT 'TI', 13 UNION ALL SELECT 'TS', 14 UNION ALL SELECT 'TNCME', 15 UNION ALL SELECT 'BU', 16 UNION ALL SELECT 'MTN', 18
UNION ALL SELECT 'MTD', 19 UNION ALL SELECT 'DG', 20 UNION ALL SELECT 'IP', 21 UNION ALL SELECT 'TL', 22 UNION ALL SELECT 'MOA', 24
UNION ALL SELECT 'MMA', 25 UNION ALL SELECT 'NG', 26 UNION ALL SELECT 'BM', 27 UNION ALL SELECT 'MN', 8 UNION ALL SELECT 'MN', 51
GO
IF OBJECT_ID('dbo.PROC_MorningProcess') IS NOT NULL DROP PROCEDURE dbo.PROC_MorningProcess
GO
-- frmMornProc (File > Morning Process): carries the positions forward. Each client's BOD position (ClientPositionDaily)
-- and the trades of the previous days add up to the new BOD position (net quantity, value, rate = value / quantity);
-- flat and expired positions drop out, the old trades go. @Commodity 1 (PROC_MorningProcessCommodity) takes the
-- commodity segments (MCX, NCDEX: Exch M or ExchType X), 0 the others. The run is logged as Done.
CREATE PROCEDURE dbo.PROC_MorningProcess
    @Commodity bit = 0
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Today datetime
    SET @Today = CONVERT(datetime, CONVERT(varchar(10), GETDATE(), 120))
    SELECT ClientCode, MAX(Type) AS Type, Seg, Exch, ExchType, ScripCode, MAX(ScripCodeNse) AS ScripCodeNse, MAX(SymbolSeries) AS SymbolSeries,
        Series, Expiry, StrikePrice, OptionType, SUM(BuyQty) AS BuyQty, SUM(SellQty) AS SellQty, SUM(Value) AS Value
    INTO #Posn
    FROM (SELECT ClientCode, Type, Seg, Exch, ExchType, ScripCode, ScripCodeNse, SymbolSeries, ISNULL(Series, '') AS Series,
              ISNULL(Expiry, 0) AS Expiry, ISNULL(StrikePrice, 0) AS StrikePrice, ISNULL(OptionType, '') AS OptionType,
              CASE WHEN NetQty > 0 THEN NetQty ELSE 0 END AS BuyQty, CASE WHEN NetQty < 0 THEN -NetQty ELSE 0 END AS SellQty, NetQty * Rate AS Value
          FROM dbo.ClientPositionDaily
          UNION ALL
          SELECT ClientCode, NULL, Seg, Exch, ExchType, ScripCode, Symbol, Symbol, ISNULL(Series, ''), Expiry, StrikePrice, OptionType,
              CASE WHEN BuySell = 'B' THEN Qty ELSE 0 END, CASE WHEN BuySell = 'S' THEN Qty ELSE 0 END,
              CASE WHEN BuySell = 'B' THEN Value ELSE -Value END
          FROM dbo.Trades WHERE TradeDate < @Today) T
    WHERE (@Commodity = 1 AND (Exch = 'M' OR ExchType = 'X')) OR (@Commodity = 0 AND NOT (Exch = 'M' OR ExchType = 'X'))
    GROUP BY ClientCode, Seg, Exch, ExchType, ScripCode, Series, Expiry, StrikePrice, OptionType
    DELETE FROM dbo.ClientPositionDaily
    WHERE (@Commodity = 1 AND (Exch = 'M' OR ExchType = 'X')) OR (@Commodity = 0 AND NOT (Exch = 'M' OR ExchType = 'X'))
    INSERT INTO dbo.ClientPositionDaily (TradeDate, ClientCode, Type, Seg, Exch, ExchType, ScripCode, ScripCodeNse, SymbolSeries, Series,
        Expiry, StrikePrice, OptionType, BuyQty, SellQty, NetQty, Rate, Value, BranchId, BuySell, TradeQty, TrdPrice)
    SELECT @Today, ClientCode, ISNULL(Type, CASE WHEN ExchType = 'C' AND Exch = 'N' THEN 'TN' WHEN ExchType = 'C' AND Exch = 'B' THEN 'TB'
            WHEN ExchType = 'D' THEN 'TD' ELSE ExchType END),
        Seg, Exch, ExchType, ScripCode, ScripCodeNse, SymbolSeries, Series, Expiry, StrikePrice, OptionType, BuyQty, SellQty,
        BuyQty - SellQty, Value / (BuyQty - SellQty), Value, (SELECT C.BranchID FROM dbo.CUSTOMERMASTER C WHERE C.ClientCode = P.ClientCode),
        CASE WHEN BuyQty > SellQty THEN 'B' ELSE 'S' END, ABS(BuyQty - SellQty), Value / (BuyQty - SellQty)
    FROM #Posn P WHERE BuyQty <> SellQty AND (Expiry = 0 OR dbo.ntod(Expiry) >= @Today)
    DELETE FROM dbo.Trades WHERE TradeDate < @Today
        AND ((@Commodity = 1 AND (Exch = 'M' OR ExchType = 'X')) OR (@Commodity = 0 AND NOT (Exch = 'M' OR ExchType = 'X')))
    DROP TABLE #Posn
    INSERT INTO dbo.Log_StoredProcedure (Proc_Name, Remarks)
    VALUES (CASE WHEN @Commodity = 1 THEN 'Proc_MorningProcessCommodity' ELSE 'Proc_MorningProcess' END, 'Done')
END
GO
IF OBJECT_ID('dbo.PROC_MorningProcessCommodity') IS NOT NULL DROP PROCEDURE dbo.PROC_MorningProcessCommodity
GO
-- frmMornProc (File > Morning Process Commodity): the morning process of the commodity segments.
CREATE PROCEDURE dbo.PROC_MorningProcessCommodity
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.PROC_MorningProcess @Commodity = 1
END
GO
IF OBJECT_ID('dbo.Proc_ResetDay') IS NOT NULL DROP PROCEDURE dbo.Proc_ResetDay
GO
-- frmDayReset (File > Reset): @Seg the checked segments (ExchSegment values, comma separated; -1 All Segments); @BOD_DAY 0
-- empties their BOD positions, 1 their trades of the day.
CREATE PROCEDURE dbo.Proc_ResetDay
    @Seg varchar(200),
    @BOD_DAY int
AS
BEGIN
    SET NOCOUNT ON
    IF @BOD_DAY = 0
        DELETE FROM dbo.ClientPositionDaily WHERE ',' + @Seg + ',' LIKE '%,' + CONVERT(varchar(10), Seg) + ',%' OR ',' + @Seg + ',' LIKE '%,-1,%'
    ELSE
        DELETE FROM dbo.Trades WHERE (',' + @Seg + ',' LIKE '%,' + CONVERT(varchar(10), Seg) + ',%' OR ',' + @Seg + ',' LIKE '%,-1,%')
            AND DATEDIFF(day, TradeDate, GETDATE()) = 0
END
GO
IF OBJECT_ID('dbo.PROC_ReloadTrades') IS NOT NULL DROP PROCEDURE dbo.PROC_ReloadTrades
GO
-- MDIRiskPert/clsTrades ReloadTrades (Transaction > Reload Trades): removes today's trades of the segment's trade files,
-- so that the file is read again from its first line.
CREATE PROCEDURE dbo.PROC_ReloadTrades
    @Segment varchar(10)
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.Trades WHERE UploadType IN (SELECT UploadType FROM dbo.ReloadTradeTypes WHERE Segment = @Segment)
        AND DATEDIFF(day, TradeDate, GETDATE()) = 0
END
GO
IF OBJECT_ID('dbo.Proc_GetBODProcessData') IS NOT NULL DROP PROCEDURE dbo.Proc_GetBODProcessData
GO
-- frmBODProcess.GetDatatoUpload (File > BOD Process): the files of a group (MasterData, BhavCopy, HoldingData, ...) for a
-- server user (@Loginid of ServerUsers), as Proc_GETFileImportRights gives the import form's.
CREATE PROCEDURE dbo.Proc_GetBODProcessData
    @Loginid varchar(20),
    @GroupName varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT FileType, Extensions, FileName, TableName, Description, IgnoreFirstLine, Separator, Segment, PreSP, PostSP,
        IgnoreFooter, Fields, FileGroup AS GroupName, DBName
    FROM dbo.FileImport WITH (NOLOCK) WHERE FileGroup = @GroupName AND EXISTS (SELECT 1 FROM dbo.ServerUsers U WHERE U.LoginID = @Loginid)
    ORDER BY sequence
END
GO
IF OBJECT_ID('dbo.Proc_RunMorningProcessAlririo') IS NOT NULL DROP PROCEDURE dbo.Proc_RunMorningProcessAlririo
GO
-- MDIRiskPert GetMasterDataFromTradePlus (File > Master Data Import): after the morning process, takes the back-office
-- masters in: the NSE-BSE mapping and the ledger balances. ERROR: 1 when done (the caller's success), else what is missing.
CREATE PROCEDURE dbo.Proc_RunMorningProcessAlririo
AS
BEGIN
    SET NOCOUNT ON
    IF NOT EXISTS (SELECT 1 FROM dbo.CUSTOMERMASTER)
    BEGIN
        SELECT 'Client master not uploaded' AS ERROR
        RETURN
    END
    CREATE TABLE #Ret (RetMsg varchar(100))
    INSERT INTO #Ret EXEC dbo.Proc_MapNseBse
    EXEC dbo.Proc_UpdateLedBal
    DROP TABLE #Ret
    SELECT '1' AS ERROR
END
GO

-- =====================================================================================================================
-- Corporate actions on the BOD positions
-- =====================================================================================================================

IF OBJECT_ID('dbo.Proc_ProcessCorporateActFNO') IS NOT NULL DROP PROCEDURE dbo.Proc_ProcessCorporateActFNO
GO
-- frmCorporateActionNew.btnProcess_Click: applies the pending F&O actions to the BOD positions of their underlying
-- (quantities times AdjustFactor, rates and strikes times RevsFactor) and marks them Processed.
CREATE PROCEDURE dbo.Proc_ProcessCorporateActFNO
AS
BEGIN
    SET NOCOUNT ON
    UPDATE P SET NetQty = P.NetQty * A.AdjustFactor, BuyQty = P.BuyQty * A.AdjustFactor, SellQty = P.SellQty * A.AdjustFactor,
        Rate = P.Rate * A.RevsFactor, StrikePrice = P.StrikePrice * A.RevsFactor
    FROM dbo.ClientPositionDaily P INNER JOIN dbo.CorporateActionNew A ON A.Underlying = P.ScripCodeNse
    WHERE P.ExchType = 'D' AND A.CorpActStatus = 'Pending'
    UPDATE dbo.CorporateActionNew SET CorpActStatus = 'Processed' WHERE CorpActStatus = 'Pending'
END
GO
IF OBJECT_ID('dbo.PROC_CoorporateActionnnew') IS NOT NULL DROP PROCEDURE dbo.PROC_CoorporateActionnnew
GO
-- frmCorporateAction.Button1_Click (Tools > Corporate Action): a bonus (RatioFrom new for RatioTo held) or a split
-- (RatioFrom : RatioTo) of an underlying multiplies its BOD quantities by the factor and divides rates (and strikes) by it,
-- in the segment's positions (FNO derivatives, EQ cash, BOTH); the action is recorded with its factor.
CREATE PROCEDURE dbo.PROC_CoorporateActionnnew
    @Underlying varchar(50),
    @Segment varchar(10),
    @Exch varchar(20),
    @RatioFrom decimal(18,4),
    @RatioTo decimal(18,4),
    @CrpActValue varchar(10),
    @Datadate bigint,
    @Effdate bigint
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Factor float
    IF @CrpActValue = 'Bonus'
        SET @Factor = (@RatioFrom + @RatioTo) / @RatioTo
    ELSE
        SET @Factor = @RatioFrom / @RatioTo
    UPDATE dbo.ClientPositionDaily SET NetQty = NetQty * @Factor, BuyQty = BuyQty * @Factor, SellQty = SellQty * @Factor,
        Rate = Rate / @Factor, StrikePrice = StrikePrice / @Factor
    WHERE ScripCodeNse = @Underlying AND ((@Segment = 'FNO' AND ExchType = 'D') OR (@Segment = 'EQ' AND ExchType = 'C') OR @Segment = 'BOTH')
    INSERT INTO dbo.CorporateAction (Underlying, Segment, Exch, RatioFrom, RatioTo, CrpActValue, Datadate, Effdate, Factor)
    VALUES (@Underlying, @Segment, @Exch, @RatioFrom, @RatioTo, @CrpActValue, @Datadate, @Effdate, @Factor)
END
GO
IF OBJECT_ID('dbo.proc_ReverseCrpAct') IS NOT NULL DROP PROCEDURE dbo.proc_ReverseCrpAct
GO
-- frmCorporateAction.btnUndo_Click: undoes the underlying's recorded actions on the BOD positions and forgets them.
CREATE PROCEDURE dbo.proc_ReverseCrpAct
    @Underlying varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    UPDATE P SET NetQty = P.NetQty / A.Factor, BuyQty = P.BuyQty / A.Factor, SellQty = P.SellQty / A.Factor,
        Rate = P.Rate * A.Factor, StrikePrice = P.StrikePrice * A.Factor
    FROM dbo.ClientPositionDaily P INNER JOIN dbo.CorporateAction A ON A.Underlying = P.ScripCodeNse
    WHERE A.Underlying = @Underlying AND ((A.Segment = 'FNO' AND P.ExchType = 'D') OR (A.Segment = 'EQ' AND P.ExchType = 'C') OR A.Segment = 'BOTH')
    DELETE FROM dbo.CorporateAction WHERE Underlying = @Underlying
END
GO
IF OBJECT_ID('dbo.PROC_CorporateActEQ') IS NOT NULL DROP PROCEDURE dbo.PROC_CorporateActEQ
GO
-- frmCorporateActEQ.UpdateData: an equity action on the cash BOD positions of the scrip (NSE symbol of series @Series, or BSE
-- code).
CREATE PROCEDURE dbo.PROC_CorporateActEQ
    @NSESymbol varchar(50),
    @Series varchar(10),
    @BSEScripCode varchar(20),
    @iADjuFact decimal(18,6),
    @CorpActType varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.ClientPositionDaily SET NetQty = NetQty * @iADjuFact, BuyQty = BuyQty * @iADjuFact, SellQty = SellQty * @iADjuFact,
        Rate = Rate / @iADjuFact
    WHERE ExchType = 'C' AND ((ScripCodeNse = @NSESymbol AND (ISNULL(@Series, '') = '' OR Series = @Series)) OR ScripCode = @BSEScripCode)
    INSERT INTO dbo.CorporateAction (Underlying, Segment, Exch, RatioFrom, RatioTo, CrpActValue, Datadate, Effdate, Factor)
    VALUES (@NSESymbol, 'EQ', 'NSE & BSE', @iADjuFact, 1, @CorpActType, DATEDIFF(second, '1980-01-01', GETDATE()),
        DATEDIFF(second, '1980-01-01', GETDATE()), @iADjuFact)
END
GO

-- =====================================================================================================================
-- Day End RMS (frmProcess): margins, categories, shorts, morning liquidation, the upload files
-- =====================================================================================================================

IF OBJECT_ID('dbo.DERMargin') IS NOT NULL DROP TABLE dbo.DERMargin
GO
-- Each client's F&O margin on its BOD positions (Proc_UpdateMargin): SPAN from the SPAN file's rows, exposure from
-- ExposureMargin's percentages.
CREATE TABLE dbo.DERMargin (
    ClientCode varchar(20) NOT NULL,
    SpanMargin float NOT NULL DEFAULT 0,
    ExposureMargin float NOT NULL DEFAULT 0,
    Margin float NOT NULL DEFAULT 0
)
GO
IF OBJECT_ID('dbo.DERShort') IS NOT NULL DROP TABLE dbo.DERShort
GO
-- Today's cash sales beyond the client's stock (Proc_Der_Short).
CREATE TABLE dbo.DERShort (
    ClientCode varchar(20) NOT NULL,
    Symbol varchar(50) NOT NULL,
    ShortQty int NOT NULL
)
GO
IF OBJECT_ID('dbo.FNODer') IS NOT NULL DROP TABLE dbo.FNODer
GO
-- The clients' F&O positions for the day end files (Proc_DER_FNO; frmProcess FNO reads these columns).
CREATE TABLE dbo.FNODer (
    CID varchar(20) NOT NULL,
    Instrument varchar(10) NULL,
    Symbol varchar(50) NULL,
    Expiry varchar(11) NULL,
    Strike varchar(20) NULL,
    OptType varchar(2) NULL,
    BuyQty int NOT NULL DEFAULT 0,
    SellQty int NOT NULL DEFAULT 0,
    BuyAmt float NOT NULL DEFAULT 0,
    SellAmt float NOT NULL DEFAULT 0
)
GO
IF OBJECT_ID('dbo.ClientHoldingValue') IS NOT NULL DROP VIEW dbo.ClientHoldingValue
GO
-- Each client's stock at the NSE (else BSE) last rate: PoolValue the pool (DPF), BenValue the beneficiary stock.
CREATE VIEW dbo.ClientHoldingValue AS
SELECT S.CCode AS ClientCode, SUM(S.DPF * ISNULL(ISNULL(N.LastRate, B.LastRate), 0)) AS PoolValue,
    SUM(S.Ben * ISNULL(ISNULL(N.LastRate, B.LastRate), 0)) AS BenValue
FROM dbo.Stock S LEFT JOIN dbo.ScripNseBseMapping P ON P.LDCode = S.SCode
LEFT JOIN dbo.ScripMaster N ON N.Exch = 'N' AND N.ExchType = 'C' AND N.Name = ISNULL(P.NSESymbol, S.SCode)
LEFT JOIN dbo.ScripMaster B ON B.Exch = 'B' AND B.ExchType = 'C' AND CONVERT(varchar(20), B.ScripCode) = S.SCode
GROUP BY S.CCode
GO
IF OBJECT_ID('dbo.Proc_UpdateMargin') IS NOT NULL DROP PROCEDURE dbo.Proc_UpdateMargin
GO
-- frmProcess (Margin Report step): each client's SPAN and exposure margin on its F&O BOD positions.
CREATE PROCEDURE dbo.Proc_UpdateMargin
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.DERMargin
    INSERT INTO dbo.DERMargin (ClientCode, SpanMargin, ExposureMargin, Margin)
    SELECT ClientCode, SUM(SpanMgn), SUM(ExpMgn), SUM(SpanMgn + ExpMgn)
    FROM (SELECT P.ClientCode, ISNULL(ABS(P.NetQty) * 1.0 / NULLIF(S.LotSize, 0) * S.SPANMgnPerLot, 0) AS SpanMgn,
              ABS(P.Value) * ISNULL(E.ExposureMgn, 0) / 100 AS ExpMgn
          FROM dbo.ClientPositionDaily P
          LEFT JOIN dbo.SPAN S ON S.ScripName = P.SymbolSeries
          LEFT JOIN dbo.ExposureMargin E ON E.ScripName = P.ScripCodeNse
          WHERE P.ExchType = 'D') T
    GROUP BY ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_Der_AfterMargin') IS NOT NULL DROP PROCEDURE dbo.Proc_Der_AfterMargin
GO
-- frmProcess (A Category step), MDIRiskPert Reload Category A: the clients' pool stock as NSE cash BOD positions (Type A)
-- at the last rate.
CREATE PROCEDURE dbo.Proc_Der_AfterMargin
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.ClientPositionDaily WHERE Type = 'A'
    INSERT INTO dbo.ClientPositionDaily (TradeDate, ClientCode, Type, Seg, Exch, ExchType, ScripCode, ScripCodeNse, SymbolSeries, Series,
        BuyQty, NetQty, Rate, Value)
    SELECT CONVERT(datetime, CONVERT(varchar(10), GETDATE(), 120)), S.CCode, 'A', 0, 'N', 'C', S.SCode, P.NSESymbol, P.NSESymbol, 'EQ',
        S.DPF, S.DPF, ISNULL(M.LastRate, 0), S.DPF * ISNULL(M.LastRate, 0)
    FROM dbo.Stock S INNER JOIN dbo.ScripNseBseMapping P ON P.LDCode = S.SCode
    LEFT JOIN dbo.ScripMaster M ON M.Exch = 'N' AND M.ExchType = 'C' AND M.Name = P.NSESymbol
    WHERE S.DPF <> 0
END
GO
IF OBJECT_ID('dbo.Proc_Der_BeforeMargin') IS NOT NULL DROP PROCEDURE dbo.Proc_Der_BeforeMargin
GO
-- frmProcess (B Category step), MDIRiskPert Reload Category B: the clients' beneficiary stock as BSE cash BOD positions
-- (Type B) at the last rate.
CREATE PROCEDURE dbo.Proc_Der_BeforeMargin
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.ClientPositionDaily WHERE Type = 'B'
    INSERT INTO dbo.ClientPositionDaily (TradeDate, ClientCode, Type, Seg, Exch, ExchType, ScripCode, ScripCodeNse, SymbolSeries, Series,
        BuyQty, NetQty, Rate, Value)
    SELECT CONVERT(datetime, CONVERT(varchar(10), GETDATE(), 120)), S.CCode, 'B', 1, 'B', 'C', S.SCode, P.NSESymbol, M.Name, M.Series,
        S.Ben, S.Ben, ISNULL(M.LastRate, 0), S.Ben * ISNULL(M.LastRate, 0)
    FROM dbo.Stock S LEFT JOIN dbo.ScripNseBseMapping P ON P.LDCode = S.SCode
    LEFT JOIN dbo.ScripMaster M ON M.Exch = 'B' AND M.ExchType = 'C' AND CONVERT(varchar(20), M.ScripCode) = S.SCode
    WHERE S.Ben <> 0
END
GO
IF OBJECT_ID('dbo.Proc_Der_Short') IS NOT NULL DROP PROCEDURE dbo.Proc_Der_Short
GO
-- frmProcess (Short step): today's net cash sales of each client and symbol beyond its stock.
CREATE PROCEDURE dbo.Proc_Der_Short
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.DERShort
    INSERT INTO dbo.DERShort (ClientCode, Symbol, ShortQty)
    SELECT T.ClientCode, T.Symbol, T.SoldQty - ISNULL((SELECT SUM(S.Ben + S.DPF) FROM dbo.Stock S INNER JOIN dbo.ScripNseBseMapping P
            ON P.LDCode = S.SCode WHERE S.CCode = T.ClientCode AND P.NSESymbol = T.Symbol), 0)
    FROM (SELECT ClientCode, Symbol, SUM(CASE WHEN BuySell = 'S' THEN Qty ELSE -Qty END) AS SoldQty FROM dbo.Trades
          WHERE ExchType = 'C' AND DATEDIFF(day, TradeDate, GETDATE()) = 0 GROUP BY ClientCode, Symbol) T
    WHERE T.SoldQty - ISNULL((SELECT SUM(S.Ben + S.DPF) FROM dbo.Stock S INNER JOIN dbo.ScripNseBseMapping P
            ON P.LDCode = S.SCode WHERE S.CCode = T.ClientCode AND P.NSESymbol = T.Symbol), 0) > 0
END
GO
IF OBJECT_ID('dbo.Proc_DER_MorningLiquidation') IS NOT NULL DROP PROCEDURE dbo.Proc_DER_MorningLiquidation
GO
-- frmProcess (Morning Margin step): each client's ledger, stock and margin, and the shortfall to liquidate next morning.
CREATE PROCEDURE dbo.Proc_DER_MorningLiquidation
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.MorningLiquidation
    INSERT INTO dbo.MorningLiquidation (ClientCode, LedBal, HoldingValue, Margin, Payouts, Shortfall)
    SELECT C.ClientCode, ISNULL(L.LedBal, 0), ISNULL(H.PoolValue + H.BenValue, 0), ISNULL(M.Margin, 0), 0,
        CASE WHEN ISNULL(M.Margin, 0) - ISNULL(L.LedBal, 0) - ISNULL(H.PoolValue + H.BenValue, 0) > 0
            THEN ISNULL(M.Margin, 0) - ISNULL(L.LedBal, 0) - ISNULL(H.PoolValue + H.BenValue, 0) ELSE 0 END
    FROM (SELECT ClientCode FROM dbo.DERLedBal WHERE Segment = 'EQUITY' UNION SELECT ClientCode FROM dbo.DERMargin) C
    LEFT JOIN dbo.DERLedBal L ON L.ClientCode = C.ClientCode AND L.Segment = 'EQUITY'
    LEFT JOIN dbo.ClientHoldingValue H ON H.ClientCode = C.ClientCode
    LEFT JOIN dbo.DERMargin M ON M.ClientCode = C.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_DER_BONUSCorp') IS NOT NULL DROP PROCEDURE dbo.Proc_DER_BONUSCorp
GO
-- frmProcess (Bonus step): the cash bonus actions taking effect today multiply the clients' stock of the scrip.
CREATE PROCEDURE dbo.Proc_DER_BONUSCorp
AS
BEGIN
    SET NOCOUNT ON
    UPDATE S SET Ben = S.Ben * A.Factor, DPF = S.DPF * A.Factor, DPF1 = S.DPF1 * A.Factor
    FROM dbo.Stock S INNER JOIN dbo.ScripNseBseMapping P ON P.LDCode = S.SCode
    INNER JOIN dbo.CorporateAction A ON A.Underlying = P.NSESymbol
    WHERE A.CrpActValue = 'Bonus' AND A.Segment IN ('EQ', 'BOTH') AND DATEDIFF(day, dbo.ntod(A.Effdate), GETDATE()) = 0
END
GO
IF OBJECT_ID('dbo.Proc_DER_FNO') IS NOT NULL DROP PROCEDURE dbo.Proc_DER_FNO
GO
-- frmProcess (FNO step): each client's F&O contracts with the BOD and today's bought and sold quantities and amounts.
CREATE PROCEDURE dbo.Proc_DER_FNO
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.FNODer
    INSERT INTO dbo.FNODer (CID, Instrument, Symbol, Expiry, Strike, OptType, BuyQty, SellQty, BuyAmt, SellAmt)
    SELECT ClientCode, CASE WHEN OptionType = '' THEN 'FUTSTK' ELSE 'OPTSTK' END, Symbol, CONVERT(varchar(11), dbo.ntod(Expiry), 106),
        CASE WHEN OptionType = '' THEN '' ELSE CONVERT(varchar(20), StrikePrice) END, OptionType,
        SUM(BuyQty), SUM(SellQty), SUM(BuyAmt), SUM(SellAmt)
    FROM (SELECT ClientCode, ScripCodeNse AS Symbol, ISNULL(Expiry, 0) AS Expiry, ISNULL(StrikePrice, 0) AS StrikePrice,
              ISNULL(OptionType, '') AS OptionType, BuyQty, SellQty, BuyQty * Rate AS BuyAmt, SellQty * Rate AS SellAmt
          FROM dbo.ClientPositionDaily WHERE ExchType = 'D'
          UNION ALL
          SELECT ClientCode, Symbol, Expiry, StrikePrice, OptionType, CASE WHEN BuySell = 'B' THEN Qty ELSE 0 END,
              CASE WHEN BuySell = 'S' THEN Qty ELSE 0 END, CASE WHEN BuySell = 'B' THEN Value ELSE 0 END, CASE WHEN BuySell = 'S' THEN Value ELSE 0 END
          FROM dbo.Trades WHERE ExchType = 'D' AND DATEDIFF(day, TradeDate, GETDATE()) = 0) T
    GROUP BY ClientCode, Symbol, Expiry, StrikePrice, OptionType
END
GO
IF OBJECT_ID('dbo.PROC_CleanData4Jholclients') IS NOT NULL DROP PROCEDURE dbo.PROC_CleanData4Jholclients
GO
-- frmProcess.DayEndProcess, last: drops the day end data of clients that are not active in the client master.
CREATE PROCEDURE dbo.PROC_CleanData4Jholclients
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.DERLedBal WHERE ClientCode NOT IN (SELECT ClientCode FROM dbo.CUSTOMERMASTER WHERE ISNULL(Active, 'Y') = 'Y')
    DELETE FROM dbo.Stock WHERE CCode NOT IN (SELECT ClientCode FROM dbo.CUSTOMERMASTER WHERE ISNULL(Active, 'Y') = 'Y')
    DELETE FROM dbo.DERMargin WHERE ClientCode NOT IN (SELECT ClientCode FROM dbo.CUSTOMERMASTER WHERE ISNULL(Active, 'Y') = 'Y')
    DELETE FROM dbo.FNODer WHERE CID NOT IN (SELECT ClientCode FROM dbo.CUSTOMERMASTER WHERE ISNULL(Active, 'Y') = 'Y')
    DELETE FROM dbo.MorningLiquidation WHERE ClientCode NOT IN (SELECT ClientCode FROM dbo.CUSTOMERMASTER WHERE ISNULL(Active, 'Y') = 'Y')
END
GO
IF OBJECT_ID('dbo.PROC_DER_NEWOMNESTOCK') IS NOT NULL DROP PROCEDURE dbo.PROC_DER_NEWOMNESTOCK
GO
-- frmProcess Generate Files, NEW OMNYSYS STOCK: each equity client's holdings (pool quantity, beneficiary as collateral).
CREATE PROCEDURE dbo.PROC_DER_NEWOMNESTOCK
AS
BEGIN
    SET NOCOUNT ON
    SELECT S.CCode AS AccountCode, 'NSE' AS Exchange, ISNULL(P.NSESymbol, S.SCode) AS Symbol, ISNULL(P.ISIN, '') AS ISIN, S.DPF AS Qty,
        S.Ben AS CollateralQty
    FROM dbo.Stock S LEFT JOIN dbo.ScripNseBseMapping P ON P.LDCode = S.SCode
    INNER JOIN dbo.CUSTOMERMASTER C ON C.ClientCode = S.CCode AND C.BusinessType = 'E'
    WHERE S.DPF + S.Ben <> 0 ORDER BY S.CCode
END
GO
IF OBJECT_ID('dbo.PROC_DER_NEWOMNELIMIT') IS NOT NULL DROP PROCEDURE dbo.PROC_DER_NEWOMNELIMIT
GO
-- frmProcess Generate Files, NEW OMNYSYS LIMIT: each equity client's limit, ledger plus pool stock less the margin.
CREATE PROCEDURE dbo.PROC_DER_NEWOMNELIMIT
AS
BEGIN
    SET NOCOUNT ON
    SELECT C.ClientCode AS AccountCode, 'EQUITY' AS Segment,
        ISNULL(L.LedBal, 0) + ISNULL(H.PoolValue, 0) - ISNULL(M.Margin, 0) AS [Limit]
    FROM dbo.CUSTOMERMASTER C LEFT JOIN dbo.DERLedBal L ON L.ClientCode = C.ClientCode AND L.Segment = 'EQUITY'
    LEFT JOIN dbo.ClientHoldingValue H ON H.ClientCode = C.ClientCode
    LEFT JOIN dbo.DERMargin M ON M.ClientCode = C.ClientCode
    WHERE C.BusinessType = 'E' AND ISNULL(C.Active, 'Y') = 'Y' ORDER BY C.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_DER_NEWOMNELIMIT_Comm') IS NOT NULL DROP PROCEDURE dbo.PROC_DER_NEWOMNELIMIT_Comm
GO
-- frmProcess Generate Files, NEW OMNYSYS LIMIT Comm: each client's commodity ledger balance as its limit.
CREATE PROCEDURE dbo.PROC_DER_NEWOMNELIMIT_Comm
AS
BEGIN
    SET NOCOUNT ON
    SELECT L.ClientCode AS AccountCode, 'COMMODITY' AS Segment, L.LedBal AS [Limit]
    FROM dbo.DERLedBal L WHERE L.Segment = 'COMMODITY' ORDER BY L.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_DER_NEWOMNESCHEME') IS NOT NULL DROP PROCEDURE dbo.PROC_DER_NEWOMNESCHEME
GO
-- frmProcess Generate Files, NEW OMNYSYS SCHEME: the RMS category of each equity client, from its product code.
CREATE PROCEDURE dbo.PROC_DER_NEWOMNESCHEME
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode AS AccountCode, CASE ProductCode WHEN 1 THEN 'MARGIN' WHEN 2 THEN 'INTRADAY' WHEN 3 THEN 'CTCL' ELSE 'DEFAULT' END AS Scheme
    FROM dbo.CUSTOMERMASTER WHERE BusinessType = 'E' AND ISNULL(Active, 'Y') = 'Y' ORDER BY ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_DER_NEWOMNESCHEME_Comm') IS NOT NULL DROP PROCEDURE dbo.PROC_DER_NEWOMNESCHEME_Comm
GO
-- frmProcess Generate Files, NEW OMNYSYS SCHEME Comm: the RMS category of each client with a commodity ledger.
CREATE PROCEDURE dbo.PROC_DER_NEWOMNESCHEME_Comm
AS
BEGIN
    SET NOCOUNT ON
    SELECT C.ClientCode AS AccountCode, CASE C.ProductCode WHEN 1 THEN 'MARGIN' WHEN 2 THEN 'INTRADAY' ELSE 'DEFAULT' END AS Scheme
    FROM dbo.CUSTOMERMASTER C WHERE ISNULL(C.Active, 'Y') = 'Y'
        AND EXISTS (SELECT 1 FROM dbo.DERLedBal L WHERE L.ClientCode = C.ClientCode AND L.Segment = 'COMMODITY')
    ORDER BY C.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_DERLimitNew') IS NOT NULL DROP PROCEDURE dbo.PROC_DERLimitNew
GO
-- frmProcess Generate Files, OLDLIMIT / CTCLLIMIT: the limit file's rows, as NEW OMNYSYS LIMIT.
CREATE PROCEDURE dbo.PROC_DERLimitNew
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.PROC_DER_NEWOMNELIMIT
END
GO
IF OBJECT_ID('dbo.PROC_DERSchemeNew') IS NOT NULL DROP PROCEDURE dbo.PROC_DERSchemeNew
GO
-- frmProcess Generate Files, OLDSCHEME / CTCLSCHEME: the scheme file's rows, as NEW OMNYSYS SCHEME.
CREATE PROCEDURE dbo.PROC_DERSchemeNew
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.PROC_DER_NEWOMNESCHEME
END
GO
IF OBJECT_ID('dbo.PROC_DERCSPOnline') IS NOT NULL DROP PROCEDURE dbo.PROC_DERCSPOnline
GO
-- frmProcess Generate Files, CSP: each client's ledger, stock, margin and shortfall (from the morning liquidation).
CREATE PROCEDURE dbo.PROC_DERCSPOnline
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, LedBal, HoldingValue, Margin, Shortfall FROM dbo.MorningLiquidation ORDER BY ClientCode
END
GO

-- =====================================================================================================================
-- Net positions, maal phodo (square-off of debit clients), the client's net position
-- =====================================================================================================================

IF OBJECT_ID('dbo.ClientNetPosition') IS NOT NULL DROP VIEW dbo.ClientNetPosition
GO
-- Each client's open position per contract: the BOD position plus today's trades (DayQty, DayValue: today's trades alone),
-- valued at cost (Value) and at the scrip master's last rate (MktValue), with its lot and its instrument (FUTSTK, OPTIDX, ...:
-- the trades' own, else the scrip master's).
CREATE VIEW dbo.ClientNetPosition AS
SELECT T.ClientCode, T.Exch, T.ExchType, T.ScripCode, MAX(T.Symbol) AS Symbol, T.Series, T.Expiry, T.StrikePrice, T.OptionType,
    SUM(T.BuyQty - T.SellQty) AS DayQty, SUM(T.BuyValue - T.SellValue) AS DayValue, SUM(T.BOD + T.BuyQty - T.SellQty) AS NetQty,
    SUM(T.BODValue + T.BuyValue - T.SellValue) AS Value, MAX(ISNULL(M.LastRate, 0)) AS LastRate,
    SUM(T.BOD + T.BuyQty - T.SellQty) * MAX(ISNULL(M.LastRate, 0)) AS MktValue, MAX(ISNULL(M.MktLot, 1)) AS MktLot,
    MAX(COALESCE(NULLIF(T.Inst, ''), M.InstrumentName, '')) AS InstType
FROM dbo.PositionLegs T
LEFT JOIN dbo.ScripMaster M ON M.Exch = T.Exch AND M.ExchType = T.ExchType AND CONVERT(varchar(20), M.ScripCode) = T.ScripCode
WHERE T.Intraday = 0 OR DATEDIFF(day, T.TradeDate, GETDATE()) = 0
GROUP BY T.ClientCode, T.Exch, T.ExchType, T.ScripCode, T.Series, T.Expiry, T.StrikePrice, T.OptionType
GO
IF OBJECT_ID('dbo.ClientNetMargin') IS NOT NULL DROP VIEW dbo.ClientNetMargin
GO
-- Each client's ledger balance, stock value, mark to market of its open positions, F&O margin, and the net of them
-- (NetMargin below 0: the debit the square-off has to recover).
CREATE VIEW dbo.ClientNetMargin AS
SELECT C.ClientCode, ISNULL(L.LedBal, 0) AS LedBal, ISNULL(H.PoolValue + H.BenValue, 0) AS HoldingValue,
    ISNULL(P.BODValue, 0) AS BODValue, ISNULL(P.TurnOver, 0) AS TurnOver, ISNULL(P.MTM, 0) AS MTM, ISNULL(M.Margin, 0) AS Margin,
    ISNULL(L.LedBal, 0) + ISNULL(H.PoolValue + H.BenValue, 0) + ISNULL(P.MTM, 0) - ISNULL(M.Margin, 0) AS NetMargin
FROM dbo.CUSTOMERMASTER C
LEFT JOIN dbo.DERLedBal L ON L.ClientCode = C.ClientCode AND L.Segment = 'EQUITY'
LEFT JOIN dbo.ClientHoldingValue H ON H.ClientCode = C.ClientCode
LEFT JOIN (SELECT ClientCode, SUM(Value - DayValue) AS BODValue, SUM(ABS(DayValue)) AS TurnOver,
               SUM(CASE WHEN LastRate = 0 THEN 0 ELSE MktValue - Value END) AS MTM
           FROM dbo.ClientNetPosition GROUP BY ClientCode) P ON P.ClientCode = C.ClientCode
LEFT JOIN dbo.DERMargin M ON M.ClientCode = C.ClientCode
GO
IF OBJECT_ID('dbo.Proc_ClientPosition3REPORT') IS NOT NULL DROP PROCEDURE dbo.Proc_ClientPosition3REPORT
GO
-- frmMaalPhodo.DisplayDetails: the client's margin summary (column 1 ledger balance, column 7 net margin), the net margin
-- also in @NetMargin.
CREATE PROCEDURE dbo.Proc_ClientPosition3REPORT
    @ClientCode varchar(20),
    @NetMargin int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    SELECT @NetMargin = NetMargin FROM dbo.ClientNetMargin WHERE ClientCode = @ClientCode
    SELECT ClientCode, LedBal, HoldingValue, BODValue, TurnOver, MTM, Margin, NetMargin FROM dbo.ClientNetMargin WHERE ClientCode = @ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_MaalFodoClientPosition') IS NOT NULL DROP PROCEDURE dbo.Proc_MaalFodoClientPosition
GO
-- mdlMaalPhodo/clsBusLogic GetClientPosition4MaalPhodo (Maal Phodo > Online Clients, Normal): the client's open positions in
-- square-off order: priority 1 cash (AZCat the scrip's BSE group, ScripNseBseMapping; ScripCodeNSE the BSE code for a BSE
-- scrip, else the NSE symbol), 2 futures, 3 options (AZCat F); NetPosition the quantity to square off and status its
-- order's side (S sells a long position, B buys back a short one); EachLot the value of one lot at the last rate.
-- @Intraday 1 takes today's trades alone, @Exch one exchange's cash only.
CREATE PROCEDURE dbo.Proc_MaalFodoClientPosition
    @ClientCode varchar(20),
    @Intraday int = 0,
    @Exch varchar(2) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT 0 AS identifier, CASE WHEN ExchType = 'C' THEN 1 WHEN OptionType = '' THEN 2 ELSE 3 END AS priority,
        CASE WHEN Exch = 'B' AND ExchType = 'C' THEN ScripCode ELSE Symbol END AS ScripCodeNSE, ScripCode, Symbol AS SymbolSeries,
        CASE WHEN ExchType = 'C' THEN Series ELSE OptionType END AS NewSeries, Series, dbo.ntod(Expiry) AS Expiry, StrikePrice,
        InstType AS InstrumentType, LastRate, ABS(CASE WHEN @Intraday = 1 THEN DayQty ELSE NetQty END) AS NetPosition, MktLot,
        MktLot * LastRate AS EachLot, CASE WHEN (CASE WHEN @Intraday = 1 THEN DayQty ELSE NetQty END) > 0 THEN 'S' ELSE 'B' END AS status,
        CASE WHEN ExchType <> 'C' THEN 'F' ELSE ISNULL((SELECT MAX(B.AorZCat) FROM dbo.ScripNseBseMapping B
            WHERE (P.Exch = 'B' AND B.ScripCode = P.ScripCode) OR (P.Exch <> 'B' AND B.NSESymbol = P.Symbol)), '') END AS AZCat,
        '' AS Participant
    FROM dbo.ClientNetPosition P
    WHERE ClientCode = @ClientCode AND (CASE WHEN @Intraday = 1 THEN DayQty ELSE NetQty END) <> 0
        AND (@Exch = '' OR (Exch = @Exch AND ExchType = 'C'))
    ORDER BY priority, ABS(MktValue) DESC
END
GO
IF OBJECT_ID('dbo.Proc_MaalFodoClientPositionIntraDay') IS NOT NULL DROP PROCEDURE dbo.Proc_MaalFodoClientPositionIntraDay
GO
-- GetClientPosition4MaalPhodo, Intraday: the positions of today's trades alone.
CREATE PROCEDURE dbo.Proc_MaalFodoClientPositionIntraDay
    @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_MaalFodoClientPosition @ClientCode = @ClientCode, @Intraday = 1
END
GO
IF OBJECT_ID('dbo.proc_maalfodoclientposition5daysdebit') IS NOT NULL DROP PROCEDURE dbo.proc_maalfodoclientposition5daysdebit
GO
-- GetClientPosition4MaalPhodo, Fiveday: the positions of a client in debit for five days (no rows for another client).
CREATE PROCEDURE dbo.proc_maalfodoclientposition5daysdebit
    @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    IF EXISTS (SELECT 1 FROM dbo.Ledger WHERE ClientCode = @ClientCode AND Segment = 'EQUITY' AND DATEDIFF(day, VoucherDate, GETDATE()) >= 5
               GROUP BY ClientCode HAVING SUM(CASE WHEN DrCr = 'D' THEN -Amount ELSE Amount END) < 0)
        EXEC dbo.Proc_MaalFodoClientPosition @ClientCode = @ClientCode
    ELSE
        EXEC dbo.Proc_MaalFodoClientPosition @ClientCode = @ClientCode, @Exch = '-'
END
GO
IF OBJECT_ID('dbo.Proc_MaalFodoClientPositionValtavoNEAT') IS NOT NULL DROP PROCEDURE dbo.Proc_MaalFodoClientPositionValtavoNEAT
GO
-- GetClientPosition4MaalPhodo, the NSE (NEAT) square-off file: the client's NSE cash positions. @MaalPhodoType (the client
-- list's TypeOfRequest, eMaalPhodoType1: 0 normal, 1 T30, 2 T7; mdlMaalPhodo's call for CreateMaalPhodo4Valtavo passes
-- none) is left unread: it qualifies the client, whom the client program's list has already chosen (mdlReq_EvlaLia,
-- VelveFenPhodoFileData), not the client's positions.
CREATE PROCEDURE dbo.Proc_MaalFodoClientPositionValtavoNEAT
    @MaalPhodoType int = 0,
    @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_MaalFodoClientPosition @ClientCode = @ClientCode, @Exch = 'N'
END
GO
IF OBJECT_ID('dbo.Proc_MaalFodoClientPositionValtavoBSE') IS NOT NULL DROP PROCEDURE dbo.Proc_MaalFodoClientPositionValtavoBSE
GO
-- GetClientPosition4MaalPhodo, the BSE square-off file: the client's BSE cash positions (@MaalPhodoType as the NEAT one's).
CREATE PROCEDURE dbo.Proc_MaalFodoClientPositionValtavoBSE
    @MaalPhodoType int = 0,
    @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_MaalFodoClientPosition @ClientCode = @ClientCode, @Exch = 'B'
END
GO
IF OBJECT_ID('dbo.Proc_GetClients4MaalFodo') IS NOT NULL DROP PROCEDURE dbo.Proc_GetClients4MaalFodo
GO
-- mdlMaalPhodo.GetMaalPhodo4ReqClients: of the requested clients it has staged in MaalFodoCl, those in debit (NetMargin below 0).
CREATE PROCEDURE dbo.Proc_GetClients4MaalFodo
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, NetMargin FROM dbo.MaalFodoCl WHERE NetMargin < 0
END
GO
IF OBJECT_ID('dbo.Proc_GetClient45DaysDebit4MaalFodo') IS NOT NULL DROP PROCEDURE dbo.Proc_GetClient45DaysDebit4MaalFodo
GO
-- mdlMaalPhodo.CreateMaalFodo5Day: the clients in debit whose ledger was in debit five days ago too.
CREATE PROCEDURE dbo.Proc_GetClient45DaysDebit4MaalFodo
AS
BEGIN
    SET NOCOUNT ON
    SELECT N.ClientCode, N.NetMargin FROM dbo.ClientNetMargin N
    WHERE N.NetMargin < 0 AND N.ClientCode IN (SELECT ClientCode FROM dbo.Ledger WHERE Segment = 'EQUITY' AND DATEDIFF(day, VoucherDate, GETDATE()) >= 5
        GROUP BY ClientCode HAVING SUM(CASE WHEN DrCr = 'D' THEN -Amount ELSE Amount END) < 0)
    ORDER BY N.NetMargin
END
GO
IF OBJECT_ID('dbo.Proc_GetClients4MaalPhodo_Valtavo') IS NOT NULL DROP PROCEDURE dbo.Proc_GetClients4MaalPhodo_Valtavo
GO
-- mdlMaalPhodo.CreateMaalFodoValtavo (Maal Phodo > Valtavo MaalFodo): the clients whose debit is between @PerFrom and @PerTo
-- percent of their stock; @MaalPhodoType 1 (T30) only those whose ledger was in debit thirty days ago.
CREATE PROCEDURE dbo.Proc_GetClients4MaalPhodo_Valtavo
    @MaalPhodoType int,
    @PerFrom decimal(18,2),
    @PerTo decimal(18,2)
AS
BEGIN
    SET NOCOUNT ON
    SELECT N.ClientCode, N.NetMargin FROM dbo.ClientNetMargin N
    WHERE N.NetMargin < 0 AND N.HoldingValue > 0 AND -N.NetMargin * 100.0 / N.HoldingValue BETWEEN @PerFrom AND @PerTo
        AND (@MaalPhodoType = 0 OR N.ClientCode IN (SELECT ClientCode FROM dbo.Ledger WHERE Segment = 'EQUITY'
            AND DATEDIFF(day, VoucherDate, GETDATE()) >= 30 GROUP BY ClientCode HAVING SUM(CASE WHEN DrCr = 'D' THEN -Amount ELSE Amount END) < 0))
    ORDER BY N.NetMargin
END
GO
IF OBJECT_ID('dbo.Proc_GetClients4MaalPhodo_Valtavo4Client') IS NOT NULL DROP PROCEDURE dbo.Proc_GetClients4MaalPhodo_Valtavo4Client
GO
-- mdlMaalPhodo.CreateMaalFodoValtavo4Client: every client in debit with stock to sell (@MaalPhodoType as above).
CREATE PROCEDURE dbo.Proc_GetClients4MaalPhodo_Valtavo4Client
    @MaalPhodoType int
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.Proc_GetClients4MaalPhodo_Valtavo @MaalPhodoType = @MaalPhodoType, @PerFrom = 0, @PerTo = 1000000000
END
GO
IF OBJECT_ID('dbo.Proc_GetSummaryReportNew4Maalphodo') IS NOT NULL DROP PROCEDURE dbo.Proc_GetSummaryReportNew4Maalphodo
GO
-- mdlMaalPhodo.CreateMaalFodoIntra: the clients whose loss on today's positions is at least @RiskPer percent of their
-- ledger and stock.
CREATE PROCEDURE dbo.Proc_GetSummaryReportNew4Maalphodo
    @RiskPer int
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, NetMargin FROM dbo.ClientNetMargin
    WHERE MTM < 0 AND (LedBal + HoldingValue <= 0 OR -MTM * 100.0 / (LedBal + HoldingValue) >= @RiskPer)
    ORDER BY NetMargin
END
GO
IF OBJECT_ID('dbo.Proc_GetNetPosition') IS NOT NULL DROP PROCEDURE dbo.Proc_GetNetPosition
GO
-- clsBusLogic.GetNetPosition (mdlClient, a client program's trades): the client's net position of the day per scrip, as
-- trade rows (Rate in paise, the average of the net side).
CREATE PROCEDURE dbo.Proc_GetNetPosition
    @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT Exch, ExchType, ScripCode, LEN(Symbol) AS SNlen, Symbol AS Symbolseries, CASE WHEN DayQty > 0 THEN 'B' ELSE 'S' END AS BuySell,
        ABS(DayQty) AS Qty, ROUND(DayValue * 100.0 / DayQty, 0) AS Rate, ABS(DayQty) AS OrgQty, 0 AS PendQty, 0 AS ExchOrdID
    FROM dbo.ClientNetPosition WHERE ClientCode = @ClientCode AND DayQty <> 0
END
GO

-- =====================================================================================================================
-- Bulk portfolio file (frmBulkPortfolioFile): the scrip master's names, expiries, lots and strikes of a segment
-- (CASH, FUTURES, OPTIONS from ScripMaster, MCX from ScripMasterMCX)
-- =====================================================================================================================

IF OBJECT_ID('dbo.Proc_GetScrip') IS NOT NULL DROP PROCEDURE dbo.Proc_GetScrip
GO
-- frmBulkPortfolioFile cmbSegment/cmbSegType: the names of the segment's scrips (CASH on NSE).
CREATE PROCEDURE dbo.Proc_GetScrip
    @Segment varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT DISTINCT Name FROM dbo.ScripMaster WITH (NOLOCK)
    WHERE Exch = 'N' AND ((@Segment = 'CASH' AND ExchType = 'C') OR (@Segment = 'FUTURES' AND ExchType = 'D' AND ISNULL(CPType, '') IN ('', 'XX', 'FF'))
        OR (@Segment = 'OPTIONS' AND ExchType = 'D' AND CPType IN ('CE', 'PE')))
    UNION
    SELECT DISTINCT Name FROM dbo.ScripMasterMCX WITH (NOLOCK) WHERE @Segment = 'MCX'
    ORDER BY Name
END
GO
IF OBJECT_ID('dbo.Proc_GetScripBSE') IS NOT NULL DROP PROCEDURE dbo.Proc_GetScripBSE
GO
-- frmBulkPortfolioFile cmbSegType BSE: the names of the BSE cash scrips.
CREATE PROCEDURE dbo.Proc_GetScripBSE
AS
BEGIN
    SET NOCOUNT ON
    SELECT DISTINCT Name FROM dbo.ScripMaster WITH (NOLOCK) WHERE Exch = 'B' AND ExchType = 'C' ORDER BY Name
END
GO
IF OBJECT_ID('dbo.Proc_ADM_GetExpiry') IS NOT NULL DROP PROCEDURE dbo.Proc_ADM_GetExpiry
GO
-- frmBulkPortfolioFile cmbScripNames: the expiries of the scrip in the segment, as the D2N number and as a date.
CREATE PROCEDURE dbo.Proc_ADM_GetExpiry
    @Name varchar(50),
    @Segment varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT Expiry AS ExpiryInN, CONVERT(varchar(11), dbo.ntod(Expiry), 106) AS expiry FROM (
        SELECT DISTINCT Expiry FROM dbo.ScripMaster WITH (NOLOCK)
        WHERE Name = @Name AND Exch = 'N' AND ExchType = 'D' AND @Segment IN ('FUTURES', 'OPTIONS') AND Expiry > 0
        UNION
        SELECT DISTINCT Expiry FROM dbo.ScripMasterMCX WITH (NOLOCK) WHERE Name = @Name AND @Segment = 'MCX' AND Expiry > 0) E
    ORDER BY Expiry
END
GO
IF OBJECT_ID('dbo.PROC_GetMktLot') IS NOT NULL DROP PROCEDURE dbo.PROC_GetMktLot
GO
-- frmBulkPortfolioFile cmbScripNames: the scrip's market lot in the segment.
CREATE PROCEDURE dbo.PROC_GetMktLot
    @ScripName varchar(50),
    @Segment varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT MAX(MktLot) AS mktlot FROM (
        SELECT MktLot FROM dbo.ScripMaster WITH (NOLOCK)
        WHERE Name = @ScripName AND Exch = 'N' AND ((@Segment = 'CASH' AND ExchType = 'C') OR (@Segment IN ('FUTURES', 'OPTIONS') AND ExchType = 'D'))
        UNION ALL
        SELECT MktLot FROM dbo.ScripMasterMCX WITH (NOLOCK) WHERE Name = @ScripName AND @Segment = 'MCX') L
END
GO
IF OBJECT_ID('dbo.Proc_GetStrikeRate') IS NOT NULL DROP PROCEDURE dbo.Proc_GetStrikeRate
GO
-- frmBulkPortfolioFile cmbCallPut: the strikes of the scrip's calls (CE) or puts (PE) of the expiry.
CREATE PROCEDURE dbo.Proc_GetStrikeRate
    @CPType varchar(2),
    @Expiry int,
    @ScripName varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT DISTINCT StrikeRate FROM dbo.ScripMaster WITH (NOLOCK)
    WHERE Name = @ScripName AND Exch = 'N' AND ExchType = 'D' AND CPType = @CPType AND Expiry = @Expiry
    ORDER BY StrikeRate
END
GO

-- =====================================================================================================================
-- Online SMS files (frmSMSFileGeneration), MCX trade export (FrmExport), MCX alerts (mdlCommon.CreatendSendAlert)
-- =====================================================================================================================

IF OBJECT_ID('dbo.SMSLog') IS NOT NULL DROP TABLE dbo.SMSLog
GO
-- The runs of the SMS files (Proc_SMSUpdateSenton): each run's files hold the trades since the previous run.
CREATE TABLE dbo.SMSLog (
    SentOn datetime NOT NULL DEFAULT GETDATE()
)
GO
IF OBJECT_ID('dbo.ExportedTrades') IS NOT NULL DROP TABLE dbo.ExportedTrades
GO
-- The trades already written to the trade export file (PROC_Readdatatoexport).
CREATE TABLE dbo.ExportedTrades (
    TradeID int NOT NULL,
    Segment varchar(10) NULL,
    ExportedOn datetime NOT NULL DEFAULT GETDATE()
)
GO
IF OBJECT_ID('dbo.PROC_OnlineSMSFileGeneration') IS NOT NULL DROP PROCEDURE dbo.PROC_OnlineSMSFileGeneration
GO
-- frmSMSFileGeneration.btnStart_Click: one SMS line per client with a mobile number and trades in the checked segments
-- (@Segment: its ExchangeSMS values, comma separated: 0 NSE cash, 1 BSE cash, 2 NSE F&O, 3 NSE currency, 4 MCX, 5 MCX-SX,
-- 6 NCDEX) since the previous run of the day; @WithMobile 0 (PROC_OLSMSFileGenerationWithoutMobile) those without one.
CREATE PROCEDURE dbo.PROC_OnlineSMSFileGeneration
    @Segment varchar(50),
    @WithMobile bit = 1
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @From datetime
    SELECT @From = MAX(SentOn) FROM dbo.SMSLog WHERE DATEDIFF(day, SentOn, GETDATE()) = 0
    SET @From = ISNULL(@From, CONVERT(datetime, CONVERT(varchar(10), GETDATE(), 120)))
    SELECT ISNULL(C.Mobile, '') AS Mobile, T.ClientCode, 'Dear ' + ISNULL(C.ClientName, T.ClientCode) + ', today you bought Rs '
        + CONVERT(varchar(20), SUM(CASE WHEN T.BuySell = 'B' THEN T.Value ELSE 0 END)) + ' and sold Rs '
        + CONVERT(varchar(20), SUM(CASE WHEN T.BuySell = 'S' THEN T.Value ELSE 0 END)) AS Message
    FROM dbo.Trades T LEFT JOIN dbo.CUSTOMERMASTER C ON C.ClientCode = T.ClientCode
    WHERE T.UploadedOn >= @From AND DATEDIFF(day, T.TradeDate, GETDATE()) = 0
        AND ',' + @Segment + ',' LIKE '%,' + CONVERT(varchar(2), CASE WHEN T.Exch = 'N' AND T.ExchType = 'C' THEN 0
            WHEN T.Exch = 'B' AND T.ExchType = 'C' THEN 1 WHEN T.Exch = 'N' AND T.ExchType = 'D' THEN 2 WHEN T.Exch = 'N' AND T.ExchType = 'U' THEN 3
            WHEN T.Exch = 'M' THEN 4 WHEN T.ExchType = 'X' THEN 6 ELSE 5 END) + ',%'
        AND ((@WithMobile = 1 AND ISNULL(C.Mobile, '') <> '') OR (@WithMobile = 0 AND ISNULL(C.Mobile, '') = ''))
    GROUP BY C.Mobile, T.ClientCode, C.ClientName
    ORDER BY T.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_OLSMSFileGenerationWithoutMobile') IS NOT NULL DROP PROCEDURE dbo.PROC_OLSMSFileGenerationWithoutMobile
GO
-- frmSMSFileGeneration.btnStart_Click: the same lines for the clients without a mobile number.
CREATE PROCEDURE dbo.PROC_OLSMSFileGenerationWithoutMobile
    @Segment varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.PROC_OnlineSMSFileGeneration @Segment = @Segment, @WithMobile = 0
END
GO
IF OBJECT_ID('dbo.PROC_SMSDATAMCXSUMMARY') IS NOT NULL DROP PROCEDURE dbo.PROC_SMSDATAMCXSUMMARY
GO
-- frmSMSFileGeneration.btnStart_Click: each client's MCX trades of the day (bought and sold value, net quantity).
CREATE PROCEDURE dbo.PROC_SMSDATAMCXSUMMARY
AS
BEGIN
    SET NOCOUNT ON
    SELECT T.ClientCode, ISNULL(MAX(C.Mobile), '') AS Mobile, SUM(CASE WHEN T.BuySell = 'B' THEN T.Value ELSE 0 END) AS BuyValue,
        SUM(CASE WHEN T.BuySell = 'S' THEN T.Value ELSE 0 END) AS SellValue, SUM(CASE WHEN T.BuySell = 'B' THEN T.Qty ELSE -T.Qty END) AS NetQty
    FROM dbo.Trades T LEFT JOIN dbo.CUSTOMERMASTER C ON C.ClientCode = T.ClientCode
    WHERE T.Exch = 'M' AND DATEDIFF(day, T.TradeDate, GETDATE()) = 0
    GROUP BY T.ClientCode ORDER BY T.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_SMSUpdateSenton') IS NOT NULL DROP PROCEDURE dbo.Proc_SMSUpdateSenton
GO
-- frmSMSFileGeneration.btnStart_Click, after writing the files: records the run.
CREATE PROCEDURE dbo.Proc_SMSUpdateSenton
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.SMSLog (SentOn) VALUES (GETDATE())
    SELECT COUNT(*) AS RunsToday FROM dbo.SMSLog WHERE DATEDIFF(day, SentOn, GETDATE()) = 0
END
GO
IF OBJECT_ID('dbo.PROC_Readdatatoexport') IS NOT NULL DROP PROCEDURE dbo.PROC_Readdatatoexport
GO
-- FrmExport.Readdatatoexport (File Export > Mcx Trade File Export, on its timer): the segment's trades of the day not yet
-- written to the file (MCX: Exch M), which are then marked written.
CREATE PROCEDURE dbo.PROC_Readdatatoexport
    @Segment varchar(10)
AS
BEGIN
    SET NOCOUNT ON
    SELECT TradeID, TradeNo, CONVERT(varchar(10), TradeDate, 103) AS TradeDate, ClientCode, Symbol, CONVERT(varchar(11), dbo.ntod(Expiry), 106) AS Expiry,
        BuySell, Qty, Rate, OrderNo
    INTO #Export
    FROM dbo.Trades
    WHERE DATEDIFF(day, TradeDate, GETDATE()) = 0 AND ((@Segment = 'MCX' AND Exch = 'M') OR (@Segment <> 'MCX' AND Exch = LEFT(@Segment, 1)))
        AND TradeID NOT IN (SELECT TradeID FROM dbo.ExportedTrades)
    INSERT INTO dbo.ExportedTrades (TradeID, Segment) SELECT TradeID, @Segment FROM #Export
    SELECT TradeNo, TradeDate, ClientCode, Symbol, Expiry, BuySell, Qty, Rate, OrderNo FROM #Export ORDER BY TradeID
    DROP TABLE #Export
END
GO
IF OBJECT_ID('dbo.fn_SessionID') IS NOT NULL DROP FUNCTION dbo.fn_SessionID
GO
-- clsBusLogic.CheckndCreateAlert: the session of an alert run, the D2N time of its start.
CREATE FUNCTION dbo.fn_SessionID ()
RETURNS varchar(20)
AS
BEGIN
    RETURN CONVERT(varchar(20), DATEDIFF(second, '1980-01-01', GETDATE()))
END
GO
IF OBJECT_ID('dbo.Proc_CheckndCreateAlert') IS NOT NULL DROP PROCEDURE dbo.Proc_CheckndCreateAlert
GO
-- clsBusLogic.CheckndCreateAlert (mdlCommon.CreatendSendAlert, after an MCX alert file upload): raises the uploaded MCX
-- alerts for the head-office users (AlertMessages) and returns the users to tell (EmailSettings), the margin alerts, the
-- trading member's OI alerts (no client, Col2 empty) and the clients' OI alerts, as the file gave them.
CREATE PROCEDURE dbo.Proc_CheckndCreateAlert
    @SessionID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.AlertMessages (AlertHeader, Code, AlertTime)
    SELECT 'MCX Margin Alert', ISNULL(Col0, '') + ' ' + ISNULL(Col1, '') + ' ' + ISNULL(Col2, ''), CONVERT(int, @SessionID) FROM dbo.TradeMCXMAAlertsUpload
    INSERT INTO dbo.AlertMessages (AlertHeader, Code, AlertTime)
    SELECT 'MCX OI Alert', ISNULL(Col0, '') + ' ' + ISNULL(Col1, '') + ' ' + ISNULL(Col2, ''), CONVERT(int, @SessionID) FROM dbo.TradeMCXOIAlertsUpload
    SELECT LoginID, UserName FROM dbo.LoginMaster WHERE ISHO = 1 AND IsActive = 'Y'
    SELECT * FROM dbo.TradeMCXMAAlertsUpload
    SELECT * FROM dbo.TradeMCXOIAlertsUpload WHERE ISNULL(Col2, '') = ''
    SELECT * FROM dbo.TradeMCXOIAlertsUpload WHERE ISNULL(Col2, '') <> ''
END
GO
