-- Schema of the scrip masters: the master table the server reads (xHawkEyeServer/xHawkEyeDataLayer "FROM scripmaster") and the staging table
-- and procedure of MasterUpdates' NSE cash reader (clsNCMasterUpdate.ReadCMMaster).
-- Loaded by the SQL Server stand-in (stubs/SqlServer) at start, in file-name order, batch by batch (GO).

IF OBJECT_ID('dbo.ScripMaster') IS NOT NULL DROP TABLE dbo.ScripMaster
GO
-- One row per scrip of a segment (Exch N/B/M/..., ExchType C/D/U/...). Expiry, RecordUpdatedOn and LastTradeTime count seconds from
-- 1980-01-01 (dbo.ntod, ClassLibrary D2N). AllowedInMaster 'Y' lists the scrip to the clients. InstrumentName the F&O
-- contract's instrument (FUTSTK, OPTIDX, ...; frmBulkPortfolioFile).
CREATE TABLE dbo.ScripMaster (
    Exch varchar(2) NOT NULL,
    ExchType varchar(2) NOT NULL,
    ScripCode int NOT NULL,
    Name varchar(50) NULL,
    Series varchar(10) NULL,
    MktLot int NULL,
    Expiry int NULL DEFAULT 0,
    CPType varchar(2) NULL DEFAULT '',
    StrikeRate float NULL DEFAULT 0,
    LastRate float NULL DEFAULT 0,
    PreviousClose float NULL DEFAULT 0,
    TickSize float NULL,
    RecordUpdatedOn int NULL DEFAULT 0,
    AllowedToTrade char(1) NULL,
    AllowedInMaster char(1) NULL,
    ISIN varchar(20) NULL,
    LowerCIR float NULL,
    UpperCIR float NULL,
    BrokerCirFilt varchar(50) NULL,
    TradeForTrade varchar(1) NULL,
    LastTradeTime int NULL DEFAULT 0,
    InstrumentName varchar(20) NULL,
    PRIMARY KEY (Exch, ExchType, ScripCode)
)
GO
IF OBJECT_ID('dbo.scripmastertempnc') IS NOT NULL DROP TABLE dbo.scripmastertempnc
GO
-- Staging of the NSE cash security file (NEATCM|): ReadCMMaster empties it, bulk copies the file's rows into it
-- (columns by position, in this order) and runs Proc_scripMasterUploadNC.
CREATE TABLE dbo.scripmastertempnc (
    exch varchar(2) NULL,
    exchtype varchar(2) NULL,
    scripcode int NULL,
    name varchar(50) NULL,
    series varchar(10) NULL,
    allowedtotrade char(1) NULL,
    allowedinmaster char(1) NULL,
    mktlot int NULL,
    ISIN varchar(20) NULL,
    LowerCIR float NULL,
    UpperCIR float NULL,
    ticksize float NULL,
    BrokerCirFilt varchar(50) NULL
)
GO
IF OBJECT_ID('dbo.Proc_scripMasterUploadNC') IS NOT NULL DROP PROCEDURE dbo.Proc_scripMasterUploadNC
GO
-- Carries the staged NSE cash rows into ScripMaster: scrips already there take the file's values (their rates stay),
-- new scrips are added; each row is stamped with the time of the upload.
CREATE PROCEDURE dbo.Proc_scripMasterUploadNC
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Now int
    SET @Now = DATEDIFF(second, '1980-01-01', GETDATE())
    UPDATE S SET Name = T.name, Series = T.series, MktLot = T.mktlot, TickSize = T.ticksize,
        AllowedToTrade = T.allowedtotrade, AllowedInMaster = T.allowedinmaster, ISIN = T.ISIN,
        LowerCIR = T.LowerCIR, UpperCIR = T.UpperCIR, BrokerCirFilt = T.BrokerCirFilt, RecordUpdatedOn = @Now
    FROM dbo.ScripMaster S INNER JOIN dbo.scripmastertempnc T
        ON S.Exch = T.exch AND S.ExchType = T.exchtype AND S.ScripCode = T.scripcode
    INSERT INTO dbo.ScripMaster (Exch, ExchType, ScripCode, Name, Series, MktLot, TickSize, AllowedToTrade, AllowedInMaster,
        ISIN, LowerCIR, UpperCIR, BrokerCirFilt, RecordUpdatedOn)
    SELECT T.exch, T.exchtype, T.scripcode, T.name, T.series, T.mktlot, T.ticksize, T.allowedtotrade, T.allowedinmaster,
        T.ISIN, T.LowerCIR, T.UpperCIR, T.BrokerCirFilt, @Now
    FROM dbo.scripmastertempnc T
    WHERE NOT EXISTS (SELECT 1 FROM dbo.ScripMaster S WHERE S.Exch = T.exch AND S.ExchType = T.exchtype AND S.ScripCode = T.scripcode)
END
GO
IF OBJECT_ID('dbo.ScripMasterImport') IS NOT NULL DROP TABLE dbo.ScripMasterImport
GO
-- The files of the scrip master import screen (MasterUpdates frmMasterImport): one row per master file, under its FileGroup
-- ("Masters"). Segment is the ExchSegment that ProcessScripMasterUpdate takes; FileName is the last file imported.
CREATE TABLE dbo.ScripMasterImport (
    FileGroup varchar(50) NOT NULL,
    FileType varchar(100) NOT NULL,
    FileName varchar(300) NULL,
    Segment int NOT NULL,
    TableName varchar(100) NULL,
    Description varchar(200) NULL,
    Fields varchar(1000) NULL,
    IgnoreFirstLine bit NOT NULL DEFAULT 0,
    Separator varchar(5) NULL,
    PreSP varchar(100) NULL,
    PostSP varchar(100) NULL,
    Sequence int NOT NULL DEFAULT 0
)
GO
INSERT INTO dbo.ScripMasterImport (FileGroup, FileType, FileName, Segment, TableName, Description, Fields, IgnoreFirstLine, Separator, PreSP, PostSP, Sequence)
VALUES ('Masters', 'NSE Cash Master', 'Masters\security.txt', 0, 'scripmastertempnc', 'NSE cash security file (NEATCM|)', '', 1, '|', '', 'Proc_scripMasterUploadNC', 1),
    ('Masters', 'BSE Cash Master', 'Masters\SCRIP.dat', 1, 'scripmastertemp', 'BSE cash scrip file', '', 0, '|', '', 'Proc_scripMasterUploadBCNew', 2),
    ('Masters', 'NSE F&O Master', 'Masters\contract.txt', 2, 'scripmastertempfno', 'NSE F&O contract file (NEATFO|)', '', 1, '|', '', 'Proc_scripMasterUploadFNO', 3),
    ('Masters', 'NSE Currency Master', 'Masters\cd_contract.txt', 3, 'scripmastertemp', 'NSE currency contract file', '', 1, '|', '', 'Proc_scripMasterUploadNSECurr', 4),
    ('Masters', 'MCX Master', 'Masters\MCXScrip.csv', 4, 'MCXScripMaster', 'MCX contract file', '', 1, ',', '', 'Proc_scripMasterUploadMCX', 5),
    ('Masters', 'MCX Currency Master', 'Masters\MCXCurrScrip.csv', 5, 'MCXScripMaster', 'MCX-SX currency contract file', '', 1, ',', '', 'Proc_scripMasterUploadMCXCurr', 6),
    ('Masters', 'NCDEX Master', 'Masters\NCDEXScrip.txt', 6, 'ScripMastertempNCDEX', 'NCDEX contract file', '', 1, '|', '', 'PROC_ScripMasterUploadNCDEX', 7),
    ('Masters', 'BSE Derivatives Master', 'Masters\BSEContract.csv', 8, 'bsecontMasternew', 'BSE scrip file (comma-separated)', '', 1, ',', '', 'Proc_scripMasterUploadBCOnew', 8),
    ('Masters', 'BSE Currency Master', 'Masters\BSECurr.txt', 16, 'ScripMasterBSESX', 'BSE currency contract file', '', 1, '|', '', 'Proc_scripMasterUploadBSECurr', 9),
    ('Masters', 'BSE Commodity Master', 'Masters\BSEComm.csv', 18, 'ScripMasterTempBseComm', 'BSE commodity contract file', '', 1, ',', 'Proc_ScripMasterUploadnew_PRE', 'Proc_scripMasterUploadBseComm', 10),
    ('Masters', 'NSE Commodity Master', 'Masters\NSEComm.txt', 17, 'ScripMasterTempNseComm', 'NSE commodity contract file (NEATCO|)', '', 1, '|', 'Proc_ScripMasterUploadnew_PRE', 'Proc_scripMasterUploadNseComm', 11)
GO
IF OBJECT_ID('dbo.PROC_GetAllScripMasters') IS NOT NULL DROP PROCEDURE dbo.PROC_GetAllScripMasters
GO
-- MasterUpdates clsFormFunction.PopulateData: the files of a group; @Segment is "-1" for every segment or a comma list ("0,2").
CREATE PROCEDURE dbo.PROC_GetAllScripMasters
    @FileGroup varchar(50),
    @Segment varchar(200) = '-1'
AS
BEGIN
    SET NOCOUNT ON
    SELECT FileName, FileType, Segment, TableName, Description, Fields, IgnoreFirstLine, Separator, PreSP, PostSP
    FROM dbo.ScripMasterImport WITH (NOLOCK)
    WHERE FileGroup = @FileGroup
      AND (@Segment = '-1' OR CHARINDEX(',' + CONVERT(varchar(10), Segment) + ',', ',' + @Segment + ',') > 0)
    ORDER BY Sequence
END
GO
IF OBJECT_ID('dbo.Proc_UpdateFileImport') IS NOT NULL DROP PROCEDURE dbo.Proc_UpdateFileImport
GO
-- MasterUpdates frmMasterImport closing: keeps the file last picked for a file type, the next opening's default.
CREATE PROCEDURE dbo.Proc_UpdateFileImport
    @FullPath varchar(300),
    @Filetype varchar(100),
    @Filegroup varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.ScripMasterImport SET FileName = @FullPath WHERE FileType = @Filetype AND FileGroup = @Filegroup
END
GO
