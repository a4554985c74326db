-- The server's other menus (004 MDIRiskPert and its forms): settings (corporate action, pledge, auto save, zone remarks,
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
IF OBJECT_ID('dbo.AUTOSAVETIME') IS NOT NULL DROP TABLE dbo.AUTOSAVETIME
GO
-- frmAutoSaveUpdate: the minutes between the automatic saves of each report (its grid updates Time by Report).
CREATE TABLE dbo.AUTOSAVETIME (
    Srno int NOT NULL PRIMARY KEY,
    Report varchar(100) NOT NULL,
    Time int NOT NULL DEFAULT 1
)
GO
INSERT INTO dbo.AUTOSAVETIME (Srno, Report, Time) VALUES (1, 'Client Position', 5)
INSERT INTO dbo.AUTOSAVETIME (Srno, Report, Time) VALUES (2, 'Margin Report', 10)
GO
IF OBJECT_ID('dbo.ZoneId') IS NOT NULL DROP TABLE dbo.ZoneId
GO
-- frmZoneDALNELIX: the logins of the zone (replaced as a whole: TRUNCATE + bulk copy) and the zone remarks.
CREATE TABLE dbo.ZoneId (
    LoginID varchar(20) NULL
)
GO
IF OBJECT_ID('dbo.ZoneRmrk') IS NOT NULL DROP TABLE dbo.ZoneRmrk
GO
CREATE TABLE dbo.ZoneRmrk (
    Remarks varchar(200) NULL
)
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
-- frmChgSym.btnChgSym_Click: renames a symbol in the scrip master of the checked segments (@Seg: bit n = ExchSegment n,
-- 0 NSE cash, 1 BSE cash, 2 NSE F&O) and answers Msg.
CREATE PROCEDURE dbo.Proc_ChgSymb
    @OldSym varchar(50),
    @NewSym varchar(50),
    @Seg int
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @iCount int
    UPDATE dbo.ScripMaster SET Name = @NewSym
    WHERE Name = @OldSym AND ((@Seg & 1 <> 0 AND Exch = 'N' AND ExchType = 'C') OR (@Seg & 2 <> 0 AND Exch = 'B' AND ExchType = 'C')
        OR (@Seg & 4 <> 0 AND Exch = 'N' AND ExchType = 'D'))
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
