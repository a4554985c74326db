-- Schema of the downloads: AutoDownload (frmAutoDownload, mdlCommon) and xAutoProcess (mdlCommon1).
-- Loaded by the SQL Server stand-in (stubs/SqlServer) at start, in file-name order, batch by batch (GO).
-- The sample rows point at an HTTP server on 127.0.0.1:8088 (README: python3 -m http.server 8088 --bind 127.0.0.1).

IF OBJECT_ID('dbo.autodownload') IS NOT NULL DROP TABLE dbo.autodownload
GO
-- One row per file of the AutoDownload screen (frmAutoDownload PopulateGrid/PopulateGridRow/btnStart_Click).
-- DownloadURL and SaveTo may hold <<format>> date tokens; SaveTo is relative to StartupPath\Downloads.
-- A URL starting https with "~" goes to WinSCP, http(s) to clsDownload, ftp to clsFTPDownload; any other
-- row only runs PostSp or hands SaveTo on for upload. ParentProcess/ChildProcess hold sno values ("1|2", "1|2*5").
-- UpdCat is an UploadCategory; segment an ExchSegment (or 31..33, ExchangeSegAuto).
CREATE TABLE dbo.autodownload (
    sno int NOT NULL PRIMARY KEY,
    processname varchar(100) NOT NULL,
    DownloadURL varchar(500) NULL,
    SaveTo varchar(300) NULL,
    username varchar(100) NULL,
    pwd varchar(100) NULL,
    HasDate int NOT NULL DEFAULT 0,
    PostSp varchar(100) NULL,
    ParentProcess varchar(100) NULL,
    ChildProcess varchar(100) NULL,
    UpdCat int NOT NULL DEFAULT 0,
    segment int NOT NULL,
    seqno int NOT NULL DEFAULT 0,
    isactive bit NOT NULL DEFAULT 1
)
GO
INSERT INTO dbo.autodownload (sno, processname, DownloadURL, SaveTo, username, pwd, HasDate, PostSp, ParentProcess, ChildProcess, UpdCat, segment, seqno, isactive)
VALUES (1, 'NSE F&O Bhavcopy', 'http://127.0.0.1:8088/fobhav.csv.zip', 'fobhav.csv.zip', '', '', 0, '', '', '', 0, 2, 1, 1)
GO
IF OBJECT_ID('dbo.InternetSetting') IS NOT NULL DROP TABLE dbo.InternetSetting
GO
-- The proxy the downloads go through; no row (or an empty ProxyIP) means no proxy.
CREATE TABLE dbo.InternetSetting (
    ProxyIP varchar(50) NULL,
    ProxyPort int NULL,
    ProxyUserName varchar(100) NULL,
    ProxyPwd varchar(100) NULL
)
GO
IF OBJECT_ID('dbo.SpanDownloadURL') IS NOT NULL DROP TABLE dbo.SpanDownloadURL
GO
-- xAutoProcess GetURL: where an exchange's SPAN files are fetched from; URL ends with its separator (the file name is appended).
CREATE TABLE dbo.SpanDownloadURL (
    Exch varchar(10) NOT NULL,
    Seg int NULL,
    URL varchar(500) NOT NULL,
    UsrName varchar(100) NULL,
    Pwd varchar(100) NULL
)
GO
INSERT INTO dbo.SpanDownloadURL (Exch, Seg, URL, UsrName, Pwd) VALUES ('SN', 2, 'http://127.0.0.1:8088/', '', '')
GO
IF OBJECT_ID('dbo.SpanDownloadFiles') IS NOT NULL DROP TABLE dbo.SpanDownloadFiles
GO
-- xAutoProcess GetNextFile2Download: the SPAN files an exchange publishes, in the order they are taken.
CREATE TABLE dbo.SpanDownloadFiles (
    Exch varchar(10) NOT NULL,
    Seg int NULL,
    SeqNo int NOT NULL,
    FName varchar(200) NOT NULL
)
GO
INSERT INTO dbo.SpanDownloadFiles (Exch, Seg, SeqNo, FName) VALUES ('SN', 2, 1, 'nsccl.20261214.s.zip')
GO
IF OBJECT_ID('dbo.UploadFileName') IS NOT NULL DROP TABLE dbo.UploadFileName
GO
-- The files the server has uploaded (FType SPAN, SPANMCX, ...), newest DataDt last read by the SPAN screens.
CREATE TABLE dbo.UploadFileName (
    FType varchar(50) NOT NULL,
    FName varchar(200) NOT NULL,
    DataDt datetime NULL
)
GO
IF OBJECT_ID('dbo.PROC_GetInternetSetting') IS NOT NULL DROP PROCEDURE dbo.PROC_GetInternetSetting
GO
-- AutoDownload PopulateGrid, xAutoProcess SetGlobalProxyVar: columns ProxyIP, ProxyPort, ProxyUserName, ProxyPwd of the first row.
CREATE PROCEDURE dbo.PROC_GetInternetSetting
AS
BEGIN
    SET NOCOUNT ON
    SELECT TOP 1 ProxyIP, ProxyPort, ProxyUserName, ProxyPwd FROM dbo.InternetSetting WITH (NOLOCK)
END
GO
IF OBJECT_ID('dbo.Proc_UpdateAutoDownload') IS NOT NULL DROP PROCEDURE dbo.Proc_UpdateAutoDownload
GO
-- AutoDownload cfgDownload_DoubleClick: new credentials of a row; @SrNo is the grid key, "Key" followed by sno.
CREATE PROCEDURE dbo.Proc_UpdateAutoDownload
    @SrNo varchar(20),
    @UserName varchar(100),
    @Pwd varchar(100)
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @iSno int
    SET @iSno = CONVERT(int, REPLACE(@SrNo, 'Key', ''))
    UPDATE dbo.autodownload SET username = @UserName, pwd = @Pwd WHERE sno = @iSno
END
GO
IF OBJECT_ID('dbo.Proc_GetNextFile2Dn') IS NOT NULL DROP PROCEDURE dbo.Proc_GetNextFile2Dn
GO
-- xAutoProcess GetNextFile2Download: column FName, the exchange's first SPAN file not yet uploaded; no row when none is pending.
CREATE PROCEDURE dbo.Proc_GetNextFile2Dn
    @Exch varchar(10),
    @Seg int = NULL
AS
BEGIN
    SET NOCOUNT ON
    SELECT TOP 1 FName FROM dbo.SpanDownloadFiles WITH (NOLOCK)
    WHERE Exch = @Exch AND (@Seg IS NULL OR Seg = @Seg)
      AND FName NOT IN (SELECT FName FROM dbo.UploadFileName WITH (NOLOCK))
    ORDER BY SeqNo
END
GO
IF OBJECT_ID('dbo.Proc_GetURL') IS NOT NULL DROP PROCEDURE dbo.Proc_GetURL
GO
-- xAutoProcess GetURL: columns URL, UsrName, Pwd of the exchange's SPAN source.
CREATE PROCEDURE dbo.Proc_GetURL
    @Exch varchar(10),
    @Seg int = NULL
AS
BEGIN
    SET NOCOUNT ON
    SELECT TOP 1 URL, UsrName, Pwd FROM dbo.SpanDownloadURL WITH (NOLOCK)
    WHERE Exch = @Exch AND (@Seg IS NULL OR Seg = @Seg)
END
GO
IF OBJECT_ID('dbo.Proc_getLastSpanStatus') IS NOT NULL DROP PROCEDURE dbo.Proc_getLastSpanStatus
GO
-- xAutoProcess getLastSpanStatus: FType, FName, DataDt of the last SPAN file uploaded (read by position too) of the segment
-- (@Seg, else the file code @Exch: SN NSE F&O, SC NSE currency, MC MCX, TX MCX currency, NX NCDEX), under the FType
-- its import gives it (db/200 Proc_SPANImportRows).
CREATE PROCEDURE dbo.Proc_getLastSpanStatus
    @Exch varchar(10),
    @Seg int = NULL
AS
BEGIN
    SET NOCOUNT ON
    SELECT Top 1 FType,FName,DataDt FROM UploadFileName WITH(NOLOCK)
    WHERE FType = CASE WHEN @Seg = 3 OR (@Seg IS NULL AND @Exch LIKE 'SC%') THEN 'SPANNSECurr' WHEN @Seg = 4 OR (@Seg IS NULL AND @Exch = 'MC') THEN 'SPANMCX'
                       WHEN @Seg = 5 OR (@Seg IS NULL AND @Exch = 'TX') THEN 'SPANMCXCurr' WHEN @Seg = 6 OR (@Seg IS NULL AND @Exch = 'NX') THEN 'SPANNCDEX'
                       WHEN @Seg = 8 THEN 'SPANBSE' ELSE 'SPAN' END
    ORDER BY DataDt Desc
END
GO
