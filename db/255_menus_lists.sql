-- The tables of the server's menus that xHawkEyeServer's own SQL names (frmDisplayData, frmMappedEntityID, frmSearch, frmAllTrades'
-- TradeMasterImport in db/001, MDIRiskPert.HelpMenuAndMenuRights, frmFundTrfDayUpdate, frmCustBankImport, frmProcess, mdlMaalPhodo,
-- frmBulkPortfolioFile, frmFileImport/frmFileImport1, mdlCommon ValidateFilename), the reports' procedures their lists
-- name, and the rows of the lists that nothing writes.
-- Loaded by the SQL Server stand-in (stubs/SqlServer) at start, in file-name order, batch by batch (GO).

IF OBJECT_ID('dbo.DISPLAYDATA') IS NOT NULL DROP TABLE dbo.DISPLAYDATA
GO
-- The reports of Reports > Display Data (isActive 1; frmDisplayData runs DisplayProcName without parameters) and of
-- Reports > Mapped EntityID (isActive 2; frmMappedEntityID passes @LoginID).
CREATE TABLE dbo.DISPLAYDATA (
    srno int NOT NULL PRIMARY KEY,
    DisplayName varchar(50) NOT NULL,
    DisplayTitle varchar(200) NULL,
    DisplayProcName varchar(100) NULL,
    isActive int NOT NULL DEFAULT 1
)
GO
-- The views of frmDisplayData's Select Case (GetData), each with its procedure; the logins' mapped entities.
INSERT INTO dbo.DISPLAYDATA (srno, DisplayName, DisplayTitle, DisplayProcName, isActive)
VALUES (1, 'NSE BSE MAPPING', 'NSE symbol and BSE code of each ISIN', 'Proc_DispNseBseMapping', 1),
    (2, 'LOG STORED PROCEDURE', 'The last 200 runs of the day procedures', 'Proc_DispStoredProcedureLog', 1),
    (3, 'SPAN', 'SPAN and exposure margin per contract', 'Proc_DispSPAN', 1),
    (4, 'SCRIP NOT IN ISIN MASTER', 'BOD scrips missing from the NSE BSE mapping', 'Proc_DispScripNotInISINMaster', 1),
    (5, 'SCRIP NOT AVAILABLE', 'BOD scrips missing from the scrip master', 'Proc_DispScripNotAvailable', 1),
    (6, 'CUSTOMER MASTER', 'BOD clients missing from the client master', 'Proc_DispClientNotInMaster', 1),
    (7, 'HEIRARCHY MISSING', 'Head entities without a parent', 'Proc_DispHeirarchyMissing', 1),
    (8, 'VARMARGINNSE', 'NSE VaR margin rates', 'Proc_DispVarMarginNse', 1),
    (9, 'VARMARGINBSE', 'BSE VaR margin rates', 'Proc_DispVarMarginBse', 1),
    (10, 'Dealer TerminalID Mapping', 'Dealer of each terminal', 'Proc_DispDealerTerminal', 1),
    (11, 'MAPPED ENTITYID', 'Entities mapped to the login', 'Proc_GetMappedEntityID', 2)
GO
IF OBJECT_ID('dbo.VarMargin') IS NOT NULL DROP TABLE dbo.VarMargin
GO
-- NSE VaR margin rates per security (frmDisplayData VARMARGINNSE).
CREATE TABLE dbo.VarMargin (
    SecSymbol varchar(50) NULL, Series varchar(10) NULL, ISIN varchar(20) NULL, SecVar float NULL, IndexVar float NULL,
    VarMargin float NULL, AdhocMargin float NULL, TotalVarMarginRate float NULL
)
GO
IF OBJECT_ID('dbo.varMarginBse') IS NOT NULL DROP TABLE dbo.varMarginBse
GO
-- BSE VaR margin rates per scrip: at BOD, the four intraday updates I-IV and EOD, the ELM and the latest VaR plus ELM.
CREATE TABLE dbo.varMarginBse (
    Scrip_Code varchar(20) NULL, ScripName varchar(50) NULL, BOD float NULL, I float NULL, II float NULL, III float NULL,
    IV float NULL, EOD float NULL, ELM float NULL, LatestVaRELM float NULL
)
GO
IF OBJECT_ID('dbo.DealerTerminalIDMapping') IS NOT NULL DROP TABLE dbo.DealerTerminalIDMapping
GO
-- The dealer of each exchange terminal id (frmDisplayData Dealer TerminalID Mapping).
CREATE TABLE dbo.DealerTerminalIDMapping (
    TerminalID varchar(20) NOT NULL PRIMARY KEY, DealerID varchar(20) NOT NULL
)
GO
IF OBJECT_ID('dbo.Proc_DispNseBseMapping') IS NOT NULL DROP PROCEDURE dbo.Proc_DispNseBseMapping
GO
-- frmDisplayData btnShow_Click, DISPLAYDATA 1 (the query of GetData's NSE BSE MAPPING).
CREATE PROCEDURE dbo.Proc_DispNseBseMapping
AS
    SELECT ISIN, NSESymbol, Series, BSESymbol, ScripCode, Active FROM dbo.ScripNseBseMapping WITH (NOLOCK)
GO
IF OBJECT_ID('dbo.Proc_DispStoredProcedureLog') IS NOT NULL DROP PROCEDURE dbo.Proc_DispStoredProcedureLog
GO
-- frmDisplayData btnShow_Click, DISPLAYDATA 2 (GetData's LOG STORED PROCEDURE).
CREATE PROCEDURE dbo.Proc_DispStoredProcedureLog
AS
    SELECT TOP 200 Proc_Name ProcessName, ProcessRunat, Remarks FROM dbo.Log_StoredProcedure WITH (NOLOCK) ORDER BY 2 DESC
GO
IF OBJECT_ID('dbo.Proc_DispSPAN') IS NOT NULL DROP PROCEDURE dbo.Proc_DispSPAN
GO
-- frmDisplayData btnShow_Click, DISPLAYDATA 3 (GetData's SPAN).
CREATE PROCEDURE dbo.Proc_DispSPAN
AS
    SELECT ScripName, LotSize, ClosePrice, NonSpreadMarginShare, NonSpreadMarginLot, NonSpreadPercentMargin, ExpMargin, Total
    FROM dbo.SPAN WITH (NOLOCK) ORDER BY 1
GO
IF OBJECT_ID('dbo.Proc_DispScripNotInISINMaster') IS NOT NULL DROP PROCEDURE dbo.Proc_DispScripNotInISINMaster
GO
-- frmDisplayData btnShow_Click, DISPLAYDATA 4 (GetData's SCRIP NOT IN ISIN MASTER): BOD scrips whose BSE code or NSE symbol
-- the mapping lacks.
CREATE PROCEDURE dbo.Proc_DispScripNotInISINMaster
AS
    SELECT T.ScripCode, T.ScripCodeNse, T.SymbolSeries
    FROM (SELECT DISTINCT ScripCode, ScripCodeNse, SymbolSeries FROM dbo.ClientPositionDaily WITH (NOLOCK)
          WHERE ScripCode NOT IN (SELECT DISTINCT ScripCode FROM dbo.ScripNseBseMapping WITH (NOLOCK))
          UNION ALL
          SELECT DISTINCT ScripCode, ScripCodeNse, SymbolSeries FROM dbo.ClientPositionDaily WITH (NOLOCK)
          WHERE ScripCodeNSE NOT IN (SELECT DISTINCT NSESymbol FROM dbo.ScripNseBseMapping WITH (NOLOCK))) AS T
    GROUP BY T.ScripCode, T.ScripCodeNse, T.SymbolSeries ORDER BY 1
GO
IF OBJECT_ID('dbo.Proc_DispScripNotAvailable') IS NOT NULL DROP PROCEDURE dbo.Proc_DispScripNotAvailable
GO
-- frmDisplayData btnShow_Click, DISPLAYDATA 5 (GetData's SCRIP NOT AVAILABLE): BOD cash scrips missing from the NSE or BSE
-- scrip master, F&O ones missing from the NSE F&O scrips.
CREATE PROCEDURE dbo.Proc_DispScripNotAvailable
AS
    SELECT T.ScripCode, T.ScripCodeNse, T.SymbolSeries, T.Series, T.Expiry
    FROM (SELECT DISTINCT ScripCode, ScripCodeNse, SymbolSeries, Series, Expiry FROM dbo.ClientPositionDaily WITH (NOLOCK)
          WHERE ScripCodeNSE NOT IN (SELECT DISTINCT Name FROM dbo.ScripMaster WITH (NOLOCK) WHERE Exch = 'N' AND ExchType IN ('C'))
            AND ISNUMERIC(ScripCodeNSE) = 0 AND Type IN ('A', 'B', 'TN', 'TB')
          UNION ALL
          SELECT DISTINCT ScripCode, ScripCodeNse, SymbolSeries, Series, Expiry FROM dbo.ClientPositionDaily WITH (NOLOCK)
          WHERE ScripCode NOT IN (SELECT DISTINCT CAST(ScripCode AS varchar(20)) FROM dbo.ScripMaster WITH (NOLOCK) WHERE Exch = 'B')
            AND ISNUMERIC(ScripCode) = 1 AND Type IN ('A', 'B', 'TB')
          UNION ALL
          SELECT DISTINCT ScripCode, ScripCodeNse, SymbolSeries, Series, Expiry FROM dbo.ClientPositionDaily WITH (NOLOCK)
          WHERE SymbolSeries NOT IN (SELECT DISTINCT Name FROM dbo.ScripMaster WITH (NOLOCK) WHERE Exch = 'N' AND ExchType IN ('D'))
            AND ISNUMERIC(ScripCodeNSE) = 0 AND Type IN ('F', 'TD')) AS T
    GROUP BY T.ScripCode, T.ScripCodeNse, T.SymbolSeries, T.Series, T.Expiry
GO
IF OBJECT_ID('dbo.Proc_DispClientNotInMaster') IS NOT NULL DROP PROCEDURE dbo.Proc_DispClientNotInMaster
GO
-- frmDisplayData btnShow_Click, DISPLAYDATA 6 (GetData's CUSTOMER MASTER).
CREATE PROCEDURE dbo.Proc_DispClientNotInMaster
AS
    SELECT DISTINCT LTRIM(ClientCode) AS ClientCode FROM dbo.ClientPositionDaily WITH (NOLOCK)
    WHERE ClientCode NOT IN (SELECT DISTINCT ClientCode FROM dbo.CUSTOMERMASTER WITH (NOLOCK)) ORDER BY 1
GO
IF OBJECT_ID('dbo.Proc_DispHeirarchyMissing') IS NOT NULL DROP PROCEDURE dbo.Proc_DispHeirarchyMissing
GO
-- frmDisplayData btnShow_Click, DISPLAYDATA 7 (GetData's HEIRARCHY MISSING).
CREATE PROCEDURE dbo.Proc_DispHeirarchyMissing
AS
    SELECT EntityId FROM dbo.EntityMaster WITH (NOLOCK) WHERE Depth = 0 AND ParentId = ''
GO
IF OBJECT_ID('dbo.Proc_DispVarMarginNse') IS NOT NULL DROP PROCEDURE dbo.Proc_DispVarMarginNse
GO
-- frmDisplayData btnShow_Click, DISPLAYDATA 8 (GetData's VARMARGINNSE).
CREATE PROCEDURE dbo.Proc_DispVarMarginNse
AS
    SELECT SecSymbol, Series, ISIN, SecVar, IndexVar, VarMargin, AdhocMargin, TotalVarMarginRate FROM dbo.VarMargin WITH (NOLOCK)
GO
IF OBJECT_ID('dbo.Proc_DispVarMarginBse') IS NOT NULL DROP PROCEDURE dbo.Proc_DispVarMarginBse
GO
-- frmDisplayData btnShow_Click, DISPLAYDATA 9 (GetData's VARMARGINBSE: the scrip codes starting with 5).
CREATE PROCEDURE dbo.Proc_DispVarMarginBse
AS
    SELECT Scrip_Code, ScripName, BOD, I, II, III, IV, EOD, ELM, LatestVaRELM FROM dbo.varMarginBse WITH (NOLOCK) WHERE Scrip_Code LIKE '5%'
GO
IF OBJECT_ID('dbo.Proc_DispDealerTerminal') IS NOT NULL DROP PROCEDURE dbo.Proc_DispDealerTerminal
GO
-- frmDisplayData btnShow_Click, DISPLAYDATA 10 (GetData's Dealer TerminalID Mapping).
CREATE PROCEDURE dbo.Proc_DispDealerTerminal
AS
    SELECT TerminalID, DealerID FROM dbo.DealerTerminalIDMapping WITH (NOLOCK)
GO
IF OBJECT_ID('dbo.Proc_GetMappedEntityID') IS NOT NULL DROP PROCEDURE dbo.Proc_GetMappedEntityID
GO
-- frmMappedEntityID btnShow_Click (DISPLAYDATA 11): the entities whose back-office logins name @LoginID, from the top.
CREATE PROCEDURE dbo.Proc_GetMappedEntityID
    @LoginID varchar(20)
AS
    SELECT EntityId, EntityName, BusinessType, ParentId, Lineage FROM dbo.EntityMaster WITH (NOLOCK)
    WHERE BackOfficeLogin LIKE '%\' + @LoginID + '\%' ORDER BY Depth, EntityId
GO
IF OBJECT_ID('dbo.SEARCHDATA') IS NOT NULL DROP TABLE dbo.SEARCHDATA
GO
-- The searches of Reports > Search Data (frmSearch runs DisplayProcName with @codename, the text typed).
CREATE TABLE dbo.SEARCHDATA (
    srno int NOT NULL PRIMARY KEY,
    DisplayName varchar(50) NOT NULL,
    DisplayProcName varchar(100) NULL,
    isActive int NOT NULL DEFAULT 1
)
GO
INSERT INTO dbo.SEARCHDATA (srno, DisplayName, DisplayProcName, isActive)
VALUES (1, 'CLIENT', 'Proc_SearchClient', 1), (2, 'SCRIP', 'Proc_SearchScrip', 1)
GO
IF OBJECT_ID('dbo.Proc_SearchClient') IS NOT NULL DROP PROCEDURE dbo.Proc_SearchClient
GO
-- frmSearch SearchData (SEARCHDATA 1): the clients whose code or name holds @codename.
CREATE PROCEDURE dbo.Proc_SearchClient
    @codename varchar(100)
AS
    SELECT ClientCode, ClientName, BranchID, GroupCode, FamilyCode, DealerCode, Mobile FROM dbo.CUSTOMERMASTER WITH (NOLOCK)
    WHERE ClientCode LIKE '%' + @codename + '%' OR ClientName LIKE '%' + @codename + '%' ORDER BY ClientCode
GO
IF OBJECT_ID('dbo.Proc_SearchScrip') IS NOT NULL DROP PROCEDURE dbo.Proc_SearchScrip
GO
-- frmSearch SearchData (SEARCHDATA 2): the scrips whose code or name holds @codename.
CREATE PROCEDURE dbo.Proc_SearchScrip
    @codename varchar(100)
AS
    SELECT Exch, ExchType, ScripCode, Name, Series, MktLot FROM dbo.ScripMaster WITH (NOLOCK)
    WHERE CAST(ScripCode AS varchar(20)) LIKE '%' + @codename + '%' OR Name LIKE '%' + @codename + '%' ORDER BY Exch, ExchType, Name
GO
-- The trade files of Transaction > All Trades (frmAllTrades; table in db/001 beside FileImport), one per segment its reader
-- takes (clsTrades): Segment is the eUploadType, TableName the staging table.
INSERT INTO dbo.TradeMasterImport (FileGroup, FileType, FileName, TableName, Description, IgnoreFirstLine, Extensions, sequence, Segment)
VALUES ('Trades', 'NSE', '', 'TradeNSEUpload', 'NSE cash trades', 0, '*.txt|*.csv', 1, 0),
    ('Trades', 'NSEFNO', '', 'TradeNSEFNOUpload', 'NSE F&O trades', 0, '*.txt|*.csv', 2, 1),
    ('Trades', 'NSECurr', '', 'TradeNSECurrupload', 'NSE currency trades', 0, '*.txt|*.csv', 3, 2),
    ('Trades', 'MCXTrades', '', 'TradesMCXUpload', 'MCX trades', 0, '*.txt|*.csv', 4, 3),
    ('Trades', 'MCXCurrTrades', '', 'TradesMCXCurrUpload', 'MCX-SX currency trades', 0, '*.txt|*.csv', 5, 5),
    ('Trades', 'NCDEX', '', 'TradesNCDEXUpload', 'NCDEX trades', 0, '*.txt|*.csv', 6, 9)
GO
IF OBJECT_ID('dbo.formmaster') IS NOT NULL DROP TABLE dbo.formmaster
GO
-- The server's menus as Help > Server Menus writes them (MDIRiskPert.HelpMenuAndMenuRights WriteMenuDetails, FormMaster.csv: inserts without a
-- column list, in this order): the menu's tag, name and caption, its parent's tag, module, module group (-1 tagged),
-- form group and application (2 the server).
CREATE TABLE dbo.formmaster (
    FormId int NOT NULL, FormClickName varchar(100) NOT NULL, FormCaption varchar(200) NULL, ParentFormId int NOT NULL DEFAULT 0,
    ModuleId int NOT NULL DEFAULT 0, ModuleGroup int NOT NULL DEFAULT 0, FormGroupId int NOT NULL DEFAULT 0, ApplicationId int NOT NULL DEFAULT 0
)
GO
IF OBJECT_ID('dbo.FUNDTRFDAYUPDATE') IS NOT NULL DROP TABLE dbo.FUNDTRFDAYUPDATE
GO
-- Tools > Fund Transfer Day Update: the days after which a client's funds are transferred (one row, frmFundTrfDayUpdate).
CREATE TABLE dbo.FUNDTRFDAYUPDATE (
    FUNDTRFDAY int NOT NULL DEFAULT 1
)
GO
INSERT INTO dbo.FUNDTRFDAYUPDATE (FUNDTRFDAY) VALUES (1)
GO
IF OBJECT_ID('dbo.MaalFodoCl') IS NOT NULL DROP TABLE dbo.MaalFodoCl
GO
-- The clients of one maal phodo request with their net margin (mdlMaalPhodo GetMaalPhodo4ReqClients).
CREATE TABLE dbo.MaalFodoCl (
    ClientCode varchar(20) NOT NULL, NetMargin money NULL
)
GO
-- The folder of the maal phodo square-off logs and OMNYSYS files (mdlMaalPhodo CreateMaalphodoLogFile, CreateMaalphodoFileold
-- append the file name to FileName): Maalphodo under the program's folder, where CreateMaalphodoFile writes the orders.
INSERT INTO dbo.FileImport (FileGroup, FileType, FileName, TableName) VALUES ('MaalPhodo', 'MaalPhodo', 'Maalphodo\', 'MaalPhodo')
GO
IF OBJECT_ID('dbo.DebitClientInGSove') IS NOT NULL DROP TABLE dbo.DebitClientInGSove
GO
-- Clients in debit whose stock goes out as DPF (frmProcess BEN/DPF files, mdlMaalPhodo getdelflag).
CREATE TABLE dbo.DebitClientInGSove (
    Code varchar(20) NOT NULL
)
GO
IF OBJECT_ID('dbo.TradenotConfirmed') IS NOT NULL DROP TABLE dbo.TradenotConfirmed
GO
-- Clients with trades not yet confirmed, treated as DebitClientInGSove's (frmProcess, mdlMaalPhodo getdelflag).
CREATE TABLE dbo.TradenotConfirmed (
    ClientId varchar(20) NOT NULL
)
GO
IF OBJECT_ID('dbo.cspdiffold') IS NOT NULL DROP TABLE dbo.cspdiffold
GO
-- The F&O scheme profile of a client (frmProcess FNO file: EXPSQRF expiry intraday, NONSQOFF intraday, else margin).
CREATE TABLE dbo.cspdiffold (
    ClientCode varchar(20) NOT NULL, Profilecode varchar(20) NULL
)
GO
IF OBJECT_ID('dbo.MyClients') IS NOT NULL DROP VIEW dbo.MyClients
GO
-- The clients File > Bulk PortFolio File writes a line for (frmBulkPortfolioFile): the active clients of the master.
CREATE VIEW dbo.MyClients AS
SELECT ClientCode FROM dbo.CUSTOMERMASTER WHERE ISNULL(Active, 'Y') = 'Y'
GO
IF OBJECT_ID('dbo.uploadFileFormat') IS NOT NULL DROP VIEW dbo.uploadFileFormat
GO
-- The layout a configured upload's file takes (frmFileImport, frmFileImport1 show it under the grid): its table's
-- columns in order, with their length and type (the catalogs clsUploadFile GetTableDefn reads).
CREATE VIEW dbo.uploadFileFormat AS
SELECT o.name AS TableName, c.name AS ColumnName, c.length AS MaxLength, t.name AS DataType, 1 AS Active
FROM sysobjects o JOIN syscolumns c ON c.id = o.id JOIN systypes t ON t.xtype = c.xtype
WHERE o.xtype = 'U'
GO
IF OBJECT_ID('dbo.TradingMemberCodeMaster') IS NOT NULL DROP TABLE dbo.TradingMemberCodeMaster
GO
-- The broker's trading member code per segment (mdlCommon ValidateFilename: the exchanges' position file names hold it).
CREATE TABLE dbo.TradingMemberCodeMaster (
    Segment varchar(20) NOT NULL, Seg int NOT NULL DEFAULT 0, TMCode varchar(20) NOT NULL
)
GO
-- A sample code; the installation puts its own.
INSERT INTO dbo.TradingMemberCodeMaster (Segment, Seg, TMCode)
VALUES ('EQUITY', 0, '90001'), ('BSE', 1, '90001'), ('MCX', 4, '90001'), ('MCXCurr', 5, '90001'), ('NCDEX', 6, '90001')
GO
