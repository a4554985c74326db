-- What the server's start reads once the login has passed (xHawkEyeServer ShowServerScreen, LoadServer, frmxHawkEyeServer
-- ServerStartUP and its timers, frmServerStatus; xHawkEyeDataLayer clsDAL, clsBusLogic): the status screen's uploads, backups,
-- morning process and settlement rates, the preference grids, the alerts sent to the clients every 60 s, the MCX
-- scrip master and RBI reference rates loaded into memory, and the login-to-entity map.
-- Loaded by the SQL Server stand-in (stubs/SqlServer) at start, in file-name order, batch by batch (GO).

IF OBJECT_ID('dbo.ntod') IS NOT NULL DROP FUNCTION dbo.ntod
GO
-- A D2N number (seconds from 1980-01-01, ClassLibrary D2N) as a datetime, as N2D reads it.
CREATE FUNCTION dbo.ntod (@n bigint)
RETURNS datetime
AS
BEGIN
    RETURN DATEADD(second, @n, '1980-01-01')
END
GO

IF OBJECT_ID('dbo.ScripMasterMCX') IS NOT NULL DROP TABLE dbo.ScripMasterMCX
GO
-- The MCX scrip master (Exch 'M'; ExchType 'M' commodity, 'U' currency, 'N'), as 050's ScripMaster, with the commodity's
-- Underlying (ServerStartUP LoadScripmaster2Memory, xSPAN Underlying2Memory) and the time of its last trade
-- (mdlReq_MarginData takes the LastRate of the newest). Expiry, RecordUpdatedOn and LastTradeTime are D2N times.
CREATE TABLE dbo.ScripMasterMCX (
    Exch varchar(2) NOT NULL,
    ExchType varchar(2) NOT NULL,
    ScripCode int NOT NULL,
    Name varchar(50) NULL,
    Underlying varchar(50) NULL,
    Series varchar(10) NULL,
    MktLot int NULL,
    Expiry int NULL DEFAULT 0,
    CPType varchar(2) NULL DEFAULT '',
    StrikeRate float NULL DEFAULT 0,
    LastRate float NULL DEFAULT 0,
    LastTradeTime int NULL DEFAULT 0,
    PreviousClose float NULL DEFAULT 0,
    TickSize float NULL,
    RecordUpdatedOn int NULL DEFAULT 0,
    AllowedToTrade char(1) NULL,
    AllowedInMaster char(1) NULL,
    PRIMARY KEY (Exch, ExchType, ScripCode)
)
GO
IF OBJECT_ID('dbo.RBIRefRate') IS NOT NULL DROP TABLE dbo.RBIRefRate
GO
-- The RBI reference rate of each currency underlying and its option exposure margin (frmRBIRefRate replaces the rows
-- from its file, columns in this order; xSPAN LoadRBIRefRate2Memory, mdlReq_MarginData read them).
CREATE TABLE dbo.RBIRefRate (
    UnderLying varchar(50) NOT NULL,
    RBIRefRate float NULL,
    OptExpMgn float NULL
)
GO
IF OBJECT_ID('dbo.settlementratebase') IS NOT NULL DROP TABLE dbo.settlementratebase
GO
-- The NSE F&O settlement price file (mdlCommon nsefnofileupload: fields by position, the header line skipped);
-- UpdatedOn is the time of the upload (clsDAL.GetFOStatus shows its latest).
CREATE TABLE dbo.settlementratebase (
    TradeDate varchar(20) NULL,
    Instrument varchar(10) NULL,
    Underlying varchar(50) NULL,
    ExpiryDate varchar(20) NULL,
    SettlementPrice float NULL,
    UpdatedOn datetime NULL DEFAULT GETDATE()
)
GO
IF OBJECT_ID('dbo.Databaselog') IS NOT NULL DROP TABLE dbo.Databaselog
GO
-- One row per database backup (frmDatabaseBackup); DataDate is a D2N time, DBBackupStatus 'Success' for a backup taken.
CREATE TABLE dbo.Databaselog (
    DBName varchar(100) NULL,
    DBBackupStatus varchar(50) NULL,
    DataDate int NULL,
    BackupTakenBy varchar(100) NULL
)
GO
IF OBJECT_ID('dbo.Log_StoredProcedure') IS NOT NULL DROP TABLE dbo.Log_StoredProcedure
GO
-- The runs of the long procedures (frmMornProc reads it as DBLog..Log_StoredProcedure): Remarks 'Done' for a finished run.
CREATE TABLE dbo.Log_StoredProcedure (
    Proc_Name varchar(100) NOT NULL,
    Remarks varchar(255) NULL,
    ProcessRunAt datetime NOT NULL DEFAULT GETDATE()
)
GO
IF OBJECT_ID('dbo.UploadLog') IS NOT NULL DROP TABLE dbo.UploadLog
GO
-- One row per file upload (UTIL mdlCommon.CreateUploadLog; frmProcess lists today's): FileType is the file's group,
-- Status Started/Success/Failed, UploadedOn a D2N time.
CREATE TABLE dbo.UploadLog (
    FileName varchar(300) NULL,
    FileType varchar(100) NULL,
    Status varchar(20) NULL,
    UploadedOn int NULL
)
GO
IF OBJECT_ID('dbo.NotifierPreferences') IS NOT NULL DROP TABLE dbo.NotifierPreferences
GO
-- The console's notifier grid (frmxHawkEyeServer SaveDataFromGrid writes TimeInterval, DisplayHO, DisplayBranch,
-- IsActive by NotifName): TimeInterval in minutes; DisplayInterval runs the notifier on its timer, ProcName gives its text.
CREATE TABLE dbo.NotifierPreferences (
    Srno int NOT NULL PRIMARY KEY,
    NotifName varchar(100) NOT NULL,
    TimeInterval int NOT NULL DEFAULT 1,
    DisplayInterval bit NOT NULL DEFAULT 0,
    DisplayHO bit NOT NULL DEFAULT 0,
    DisplayBranch bit NOT NULL DEFAULT 0,
    IsActive bit NOT NULL DEFAULT 0,
    ProcName varchar(100) NULL
)
GO
IF OBJECT_ID('dbo.ALERTMASTER') IS NOT NULL DROP TABLE dbo.ALERTMASTER
GO
-- The console's alert grid (frmxHawkEyeServer SaveDataFromGridAlert writes IsActive by ReportName).
CREATE TABLE dbo.ALERTMASTER (
    SRNO int NOT NULL PRIMARY KEY,
    ReportName varchar(100) NOT NULL,
    TimeInterval int NOT NULL DEFAULT 1,
    IsActive bit NOT NULL DEFAULT 0,
    ProcName varchar(100) NULL
)
GO
IF OBJECT_ID('dbo.AlertMessages') IS NOT NULL DROP TABLE dbo.AlertMessages
GO
-- The alerts for the head-office users (frmxHawkEyeServer TimeTosendMsg_Tick sends those raised since its last tick):
-- Code is the alert's text (client code, date, ...), AlertTime the D2N time it was raised.
CREATE TABLE dbo.AlertMessages (
    Sr int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    AlertHeader varchar(100) NULL,
    Code varchar(300) NULL,
    AlertTime int NOT NULL
)
GO
IF OBJECT_ID('dbo.LoginEntityMap') IS NOT NULL DROP TABLE dbo.LoginEntityMap
GO
-- Logins whose clients are chosen by their own filter (mdlReq_xHawkEye getLineageQry) instead of the default
-- "BackofficeLogin Like '%\login\%' OR Entityid='login'".
CREATE TABLE dbo.LoginEntityMap (
    LoginID varchar(20) NOT NULL PRIMARY KEY,
    EntityFilter varchar(1000) NOT NULL
)
GO
IF OBJECT_ID('dbo.ClientTypeSegments') IS NOT NULL DROP TABLE dbo.ClientTypeSegments
GO
-- The segments an installation's client type (Details.ClientType) offers in frmBulkPortfolioFile; its handlers
-- compare Seg with CASH, OPTIONS, FUTURES and MCX.
CREATE TABLE dbo.ClientTypeSegments (
    ClientType varchar(10) NOT NULL,
    Seg varchar(20) NOT NULL,
    SeqNo int NOT NULL DEFAULT 0
)
GO
INSERT INTO dbo.ClientTypeSegments (ClientType, Seg, SeqNo) VALUES ('STD', 'CASH', 1)
GO
INSERT INTO dbo.ClientTypeSegments (ClientType, Seg, SeqNo) VALUES ('STD', 'FUTURES', 2)
GO
INSERT INTO dbo.ClientTypeSegments (ClientType, Seg, SeqNo) VALUES ('STD', 'OPTIONS', 3)
GO
INSERT INTO dbo.ClientTypeSegments (ClientType, Seg, SeqNo) VALUES ('STD', 'MCX', 4)
GO

IF OBJECT_ID('dbo.PROC_SPANUPLOADSTATUS') IS NOT NULL DROP PROCEDURE dbo.PROC_SPANUPLOADSTATUS
GO
-- clsDAL.GetSpanStatus, frmServerStatus.PopulateSpanstatus: the last SPAN file uploaded of each type, as FName, FType,
-- DataDt (read by position too).
CREATE PROCEDURE dbo.PROC_SPANUPLOADSTATUS
AS
BEGIN
    SET NOCOUNT ON
    SELECT U.FName, U.FType, U.DataDt FROM dbo.UploadFileName U WITH (NOLOCK)
    WHERE U.DataDt = (SELECT MAX(L.DataDt) FROM dbo.UploadFileName L WITH (NOLOCK) WHERE L.FType = U.FType)
    ORDER BY U.FType
END
GO
IF OBJECT_ID('dbo.PROC_SCRIPMASTERUPLOADSTATUS') IS NOT NULL DROP PROCEDURE dbo.PROC_SCRIPMASTERUPLOADSTATUS
GO
-- clsDAL.GetScripMasterStatus: one row per scrip master (Exch-ExchType) uploaded today, with the time of its upload;
-- no row when none is.
CREATE PROCEDURE dbo.PROC_SCRIPMASTERUPLOADSTATUS
AS
BEGIN
    SET NOCOUNT ON
    SELECT Exch + '-' + ExchType AS Master, CONVERT(varchar(20), dbo.ntod(MAX(RecordUpdatedOn)), 113) AS UploadedOn
    FROM dbo.ScripMaster WITH (NOLOCK)
    GROUP BY Exch, ExchType
    HAVING DATEDIFF(day, dbo.ntod(MAX(RecordUpdatedOn)), GETDATE()) = 0
    UNION ALL
    SELECT Exch + '-' + ExchType AS Master, CONVERT(varchar(20), dbo.ntod(MAX(RecordUpdatedOn)), 113) AS UploadedOn
    FROM dbo.ScripMasterMCX WITH (NOLOCK)
    GROUP BY Exch, ExchType
    HAVING DATEDIFF(day, dbo.ntod(MAX(RecordUpdatedOn)), GETDATE()) = 0
END
GO
IF OBJECT_ID('dbo.Proc_GetMornProcStatus') IS NOT NULL DROP PROCEDURE dbo.Proc_GetMornProcStatus
GO
-- clsDAL.GetMornProcStatus, frmMornProc: when today's morning process last finished; no row when it has not run today.
CREATE PROCEDURE dbo.Proc_GetMornProcStatus
AS
BEGIN
    SET NOCOUNT ON
    SELECT TOP 1 ProcessRunAt
    FROM dbo.Log_StoredProcedure WITH (NOLOCK)
    WHERE Proc_Name = 'Proc_MorningProcess' AND Remarks = 'Done' AND DATEDIFF(day, ProcessRunAt, GETDATE()) = 0
    ORDER BY ProcessRunAt DESC
END
GO
IF OBJECT_ID('dbo.PROC_GetNotifierPreferencesData') IS NOT NULL DROP PROCEDURE dbo.PROC_GetNotifierPreferencesData
GO
-- clsDAL.getNotifPrefData: the rows of the console's notifier grid.
CREATE PROCEDURE dbo.PROC_GetNotifierPreferencesData
AS
BEGIN
    SET NOCOUNT ON
    SELECT Srno, NotifName, TimeInterval, DisplayInterval, DisplayHO AS Send2HO, IsActive AS isActive, ProcName
    FROM dbo.NotifierPreferences WITH (NOLOCK)
    ORDER BY Srno
END
GO
IF OBJECT_ID('dbo.PROC_GETALERTPREFRENCESDATA') IS NOT NULL DROP PROCEDURE dbo.PROC_GETALERTPREFRENCESDATA
GO
-- clsDAL.getAlertPrefData: the rows of the console's alert grid.
CREATE PROCEDURE dbo.PROC_GETALERTPREFRENCESDATA
AS
BEGIN
    SET NOCOUNT ON
    SELECT SRNO, ReportName, TimeInterval, IsActive AS isActive, ProcName
    FROM dbo.ALERTMASTER WITH (NOLOCK)
    ORDER BY SRNO
END
GO
IF OBJECT_ID('dbo.Proc_AlertMsgToClient') IS NOT NULL DROP PROCEDURE dbo.Proc_AlertMsgToClient
GO
-- clsDAL.SendAlertToClient, every 60 s: the alerts raised after @TimeOfSend (the previous tick's D2N time, 0 at the
-- first tick) as Code, Sr, AlertHeader.
CREATE PROCEDURE dbo.Proc_AlertMsgToClient
    @TimeOfSend int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT Sr, Code, AlertHeader FROM dbo.AlertMessages WITH (NOLOCK)
    WHERE AlertTime > @TimeOfSend
    ORDER BY Sr
END
GO
IF OBJECT_ID('dbo.Proc_getLoginEntityIds') IS NOT NULL DROP PROCEDURE dbo.Proc_getLoginEntityIds
GO
-- clsBusLogic.StoreLoginEntityIds: the login (upper case, as getLineageQry looks it up) and its filter, by position.
CREATE PROCEDURE dbo.Proc_getLoginEntityIds
AS
BEGIN
    SET NOCOUNT ON
    SELECT UPPER(LoginID) AS LoginID, EntityFilter FROM dbo.LoginEntityMap WITH (NOLOCK)
END
GO
IF OBJECT_ID('dbo.Proc_GetSeg') IS NOT NULL DROP PROCEDURE dbo.Proc_GetSeg
GO
-- frmBulkPortfolioFile: column Seg, the segments of the client type.
CREATE PROCEDURE dbo.Proc_GetSeg
    @ClientType varchar(10)
AS
BEGIN
    SET NOCOUNT ON
    SELECT Seg FROM dbo.ClientTypeSegments WITH (NOLOCK) WHERE ClientType = @ClientType ORDER BY SeqNo
END
GO
