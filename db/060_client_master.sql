-- The scrip master download of the client program (xHawkEyeServer clsMastReq.GetMasterData, ProcessCashMasterDwnldReq): the per-scrip
-- details the download carries beside 050's ScripMaster, and the procedure. No scrips ship here: the scrip-master imports write them.
-- Loaded by the SQL Server stand-in (stubs/SqlServer) at start, in file-name order, batch by batch (GO); after 050_scripmaster.sql.

IF OBJECT_ID('dbo.ScripMasterDetails') IS NOT NULL DROP TABLE dbo.ScripMasterDetails
GO
-- One row per scrip of ScripMaster (same Exch, ExchType, ScripCode): face value, the corporate action dates (record, ex,
-- book closure, no delivery; N2D day numbers, 0 = none) and its purpose, category and group, pre-open permission, haircut
-- (%); Price_Numerator/Price_Denominator as SPANNEW reads them.
CREATE TABLE dbo.ScripMasterDetails (
    Exch varchar(2) NOT NULL,
    ExchType varchar(2) NOT NULL,
    ScripCode int NOT NULL,
    FaceValue float NOT NULL DEFAULT 0,
    RecordDate int NOT NULL DEFAULT 0,
    ExDate int NOT NULL DEFAULT 0,
    BCStartDt int NOT NULL DEFAULT 0,
    BCEndDt int NOT NULL DEFAULT 0,
    NDStartDt int NOT NULL DEFAULT 0,
    NDEndDt int NOT NULL DEFAULT 0,
    Purpose varchar(25) NULL,
    Category varchar(10) NULL,
    AllowedInPreOpen char(1) NULL,
    GrpName varchar(5) NULL,
    HairCut float NOT NULL DEFAULT 0,
    Price_Numerator float NULL,
    Price_Denominator float NULL,
    PRIMARY KEY (Exch, ExchType, ScripCode)
)
GO

IF OBJECT_ID('dbo.Proc_GetMasterData') IS NOT NULL DROP PROCEDURE dbo.Proc_GetMasterData
GO
-- clsMastReq.GetMasterData: the scrips of one segment that are listed to the clients (AllowedInMaster 'Y'). @Seg is an
-- ExchSegment: 0 NSE cash, 1 BSE cash. All of them when @LastUpdatedOn is 0, else those updated after it (D2N times).
-- The columns are the ones the cash download reads.
CREATE PROCEDURE dbo.Proc_GetMasterData
    @Seg int,
    @LastUpdatedOn int = 0
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Exch varchar(2)
    DECLARE @ExchType varchar(2)
    SET @Exch = ''
    SET @ExchType = ''
    IF @Seg = 0
    BEGIN
        SET @Exch = 'N'
        SET @ExchType = 'C'
    END
    IF @Seg = 1
    BEGIN
        SET @Exch = 'B'
        SET @ExchType = 'C'
    END
    SELECT S.ScripCode, S.Name, ISNULL(S.Series, '') AS Series, ISNULL(S.MktLot, 1) AS MktLot, ISNULL(S.PreviousClose, 0) AS PreviousClose,
           ISNULL(S.TradeForTrade, 'N') AS TradeForTrade, ISNULL(S.TickSize, 0) AS TickSize, ISNULL(D.FaceValue, 0) AS FaceValue,
           ISNULL(S.ISIN, '') AS ISIN, ISNULL(D.RecordDate, 0) AS RecordDate, ISNULL(D.ExDate, 0) AS ExDate,
           ISNULL(D.BCStartDt, 0) AS BCStartDt, ISNULL(D.BCEndDt, 0) AS BCEndDt, ISNULL(D.NDStartDt, 0) AS NDStartDt,
           ISNULL(D.NDEndDt, 0) AS NDEndDt, ISNULL(D.Purpose, '') AS Purpose, ISNULL(D.Category, '') AS Category,
           ISNULL(D.AllowedInPreOpen, 'N') AS allowedinPreOpen, ISNULL(S.RecordUpdatedOn, 0) AS recordupdatedon,
           ISNULL(D.GrpName, '') AS grpName, ISNULL(D.HairCut, 0) AS HairCut
    FROM dbo.ScripMaster S WITH (NOLOCK)
    LEFT JOIN dbo.ScripMasterDetails D WITH (NOLOCK) ON D.Exch = S.Exch AND D.ExchType = S.ExchType AND D.ScripCode = S.ScripCode
    WHERE S.Exch = @Exch AND S.ExchType = @ExchType AND S.AllowedInMaster = 'Y'
      AND (@LastUpdatedOn = 0 OR S.RecordUpdatedOn > @LastUpdatedOn)
    ORDER BY S.ScripCode
END
GO
