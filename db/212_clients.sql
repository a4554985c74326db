-- The client lists a client program gets at login and the client master requests (xHawkEyeServer mdlRequestProcessing,
-- mdlReq_Masters, mdlReq_CSS; xHawkEyeDataLayer clsBusLogic.vb, .ClientMaster, .MastersAlertsAndApprovals, clsDashBoard): clients, branches, families, ledger balances
-- and expiry dates of the login, the client master's add/modify/delete and its RMS settings, non-stock collateral, and the
-- client service screen. Clients come from CUSTOMERMASTER and ledgers from Ledger (db/001), scrips from the scrip
-- masters (050, 070).
-- Loaded by the SQL Server stand-in (stubs/SqlServer) at start, in file-name order, batch by batch (GO).

IF OBJECT_ID('dbo.LoginSeesClient') IS NOT NULL DROP FUNCTION dbo.LoginSeesClient
GO
-- 1 when a login sees the clients of a branch: '' (the server's head-office call) and a head-office login see all, any
-- other login its own branch and the branches of the clients it sees (db/100 LoginClients).
CREATE FUNCTION dbo.LoginSeesClient (@LoginID varchar(20), @BranchID varchar(20))
RETURNS int
AS
BEGIN
    IF @LoginID = '' RETURN 1
    IF EXISTS (SELECT 1 FROM dbo.LoginMaster WHERE LoginID = @LoginID AND (ISHO = 1 OR BranchID = @BranchID)) RETURN 1
    IF EXISTS (SELECT 1 FROM dbo.LoginClients L JOIN dbo.CUSTOMERMASTER C ON C.ClientCode = L.ClientCode WHERE L.LoginID = @LoginID AND C.BranchID = @BranchID) RETURN 1
    RETURN 0
END
GO
IF OBJECT_ID('dbo.LedgerBalance') IS NOT NULL DROP VIEW dbo.LedgerBalance
GO
-- A client's ledger balances (credit positive) from the back office's vouchers (db/001 Ledger), per exchange code of
-- the voucher: NSE/BSE cash, NFO F&O, CDS currency, MCX, NCDEX, MCXCD MCX currency; CurrBal the whole balance and
-- T_4 ... T_30 the part booked more than that many days ago; Cheques the cheques credited in 30 days, Unclr_Cheques
-- those dated after today (not yet cleared), Bncd_Chq_30_days the bounced cheques debited in 30 days.
CREATE VIEW dbo.LedgerBalance AS
SELECT ClientCode, SUM(CASE WHEN DrCr = 'C' THEN Amount ELSE -Amount END) AS LedgerBal,
       SUM(CASE WHEN ISNULL(Exchange, '') IN ('NSE', 'BSE', '') AND Segment = 'EQUITY' THEN CASE WHEN DrCr = 'C' THEN Amount ELSE -Amount END ELSE 0 END) AS CashLedBal,
       SUM(CASE WHEN Exchange = 'NFO' THEN CASE WHEN DrCr = 'C' THEN Amount ELSE -Amount END ELSE 0 END) AS FNOLedBal,
       SUM(CASE WHEN Exchange = 'CDS' THEN CASE WHEN DrCr = 'C' THEN Amount ELSE -Amount END ELSE 0 END) AS CurrLedBal,
       SUM(CASE WHEN Exchange = 'MCX' THEN CASE WHEN DrCr = 'C' THEN Amount ELSE -Amount END ELSE 0 END) AS MCXLedBal,
       SUM(CASE WHEN Exchange = 'NCDEX' THEN CASE WHEN DrCr = 'C' THEN Amount ELSE -Amount END ELSE 0 END) AS NCDEXLedBal,
       SUM(CASE WHEN Exchange = 'MCXCD' THEN CASE WHEN DrCr = 'C' THEN Amount ELSE -Amount END ELSE 0 END) AS MCXCurrLedBal,
       SUM(CASE WHEN DrCr = 'C' THEN Amount ELSE -Amount END) AS CurrBal,
       SUM(CASE WHEN DATEDIFF(day, VoucherDate, GETDATE()) > 4 THEN CASE WHEN DrCr = 'C' THEN Amount ELSE -Amount END ELSE 0 END) AS T_4,
       SUM(CASE WHEN DATEDIFF(day, VoucherDate, GETDATE()) > 7 THEN CASE WHEN DrCr = 'C' THEN Amount ELSE -Amount END ELSE 0 END) AS T_7,
       SUM(CASE WHEN DATEDIFF(day, VoucherDate, GETDATE()) > 15 THEN CASE WHEN DrCr = 'C' THEN Amount ELSE -Amount END ELSE 0 END) AS T_15,
       SUM(CASE WHEN DATEDIFF(day, VoucherDate, GETDATE()) > 30 THEN CASE WHEN DrCr = 'C' THEN Amount ELSE -Amount END ELSE 0 END) AS T_30,
       SUM(CASE WHEN DrCr = 'C' AND Narration LIKE '%CHEQUE%' AND DATEDIFF(day, VoucherDate, GETDATE()) <= 30 THEN Amount ELSE 0 END) AS Cheques,
       SUM(CASE WHEN DrCr = 'C' AND Narration LIKE '%CHEQUE%' AND VoucherDate > GETDATE() THEN Amount ELSE 0 END) AS Unclr_Cheques,
       SUM(CASE WHEN DrCr = 'D' AND Narration LIKE '%BOUNCE%' AND DATEDIFF(day, VoucherDate, GETDATE()) <= 30 THEN Amount ELSE 0 END) AS Bncd_Chq_30_days
FROM dbo.Ledger
GROUP BY ClientCode
GO
IF OBJECT_ID('dbo.tmp_RMSCheckDtls') IS NOT NULL DROP TABLE dbo.tmp_RMSCheckDtls
GO
-- Staging of a client's RMS checks per exchange (clsBusLogic.ClientMaster bulk copies the client's table, by position, before
-- each Proc_amdClientMaster<Type>): Checked 1 = the check applies, Value its limit.
CREATE TABLE dbo.tmp_RMSCheckDtls (
    Exchange varchar(20) NULL,
    Checked int NULL,
    Value float NULL
)
GO
IF OBJECT_ID('dbo.ClientRMSCheck') IS NOT NULL DROP TABLE dbo.ClientRMSCheck
GO
-- The RMS checks of a client: Type SPAN, Exposure, MTM, PositionLimit or CMTMLink, per exchange.
CREATE TABLE dbo.ClientRMSCheck (
    ClientCode varchar(20) NOT NULL,
    Type varchar(20) NOT NULL,
    Exchange varchar(20) NOT NULL,
    Checked int NOT NULL DEFAULT 0,
    Value float NOT NULL DEFAULT 0
)
GO
IF OBJECT_ID('dbo.ClientAdvSettings') IS NOT NULL DROP TABLE dbo.ClientAdvSettings
GO
-- A client's advanced margin settings per exchange (mdlReq_Masters.ProcessAdvClientMaster).
CREATE TABLE dbo.ClientAdvSettings (
    ClientCode varchar(20) NOT NULL,
    ExchName varchar(20) NOT NULL,
    ExcludeFromBrokerMargin int NULL, CrossMargin int NULL, InterestRate float NULL, MTMinFundDeploy int NULL,
    MarginAlert float NULL, PositionLimitAlert float NULL, ConsiderinMarginUtilisation varchar(20) NULL, Suspended int NULL,
    MarginMode varchar(20) NULL, AdditionalMarginMode varchar(20) NULL, AddtionalMargin float NULL,
    MinimumAddtionalMargin float NULL, RMSCheckedREquired int NULL, SPAN int NULL, Exposure int NULL, MTM int NULL,
    PositionLimit int NULL, SPAN_SPAN int NULL, SPAN_MTM int NULL, SPAN_Exposure int NULL, MTM_MTM int NULL,
    MTM_MTMPremium int NULL
)
GO
IF OBJECT_ID('dbo.tmp_NonStockData') IS NOT NULL DROP TABLE dbo.tmp_NonStockData
GO
-- Staging of the non-stock collateral the client program sends (clsBusLogic.MastersAlertsAndApprovals AMDNonStockUpdation bulk copies it).
CREATE TABLE dbo.tmp_NonStockData (
    ClientCode varchar(20) NULL,
    Particulars varchar(100) NULL,
    Amount float NULL
)
GO
IF OBJECT_ID('dbo.NonStockData') IS NOT NULL DROP TABLE dbo.NonStockData
GO
-- Collateral other than shares (fixed deposits, bank guarantees) per client.
CREATE TABLE dbo.NonStockData (
    ClientCode varchar(20) NOT NULL,
    Particulars varchar(100) NOT NULL,
    Amount float NOT NULL DEFAULT 0
)
GO

IF OBJECT_ID('dbo.PROC_ClientDetailsData') IS NOT NULL DROP PROCEDURE dbo.PROC_ClientDetailsData
GO
-- clsBusLogic.GetClientDetailsData (mdlRequestProcessing.SendClientDetailsData, after the login): @sData CL the login's
-- clients (parent and lineage from the entity tree, EntityMaster), BR their branches (named there), FM their families,
-- LB their ledger balances.
CREATE PROCEDURE dbo.PROC_ClientDetailsData
    @LOGINID varchar(20),
    @sData varchar(2)
AS
BEGIN
    SET NOCOUNT ON
    IF @sData = 'CL'
        SELECT C.ClientCode, ISNULL(C.ClientName, '') AS ClientName, ISNULL(C.BranchID, '') AS BranchCode,
               ISNULL(C.Email, '') AS EmailID, CASE WHEN ISNUMERIC(C.Mobile) = 1 THEN CAST(C.Mobile AS bigint) ELSE 0 END AS ContactNo,
               ISNULL(E.ParentId, ISNULL(C.BranchID, '')) AS ParentID, ISNULL(E.Lineage, '\' + ISNULL(C.BranchID, '') + '\' + C.ClientCode + '\') AS Lineage
        FROM dbo.CUSTOMERMASTER C WITH (NOLOCK) LEFT JOIN dbo.EntityMaster E ON E.EntityId = C.ClientCode
        WHERE dbo.LoginSeesClient(@LOGINID, C.BranchID) = 1 ORDER BY C.ClientCode
    ELSE IF @sData = 'BR'
        SELECT DISTINCT C.BranchID, ISNULL((SELECT MAX(E.EntityName) FROM dbo.EntityMaster E WHERE E.EntityId = C.BranchID), C.BranchID) AS BranchName
        FROM dbo.CUSTOMERMASTER C WITH (NOLOCK)
        WHERE ISNULL(C.BranchID, '') <> '' AND dbo.LoginSeesClient(@LOGINID, C.BranchID) = 1 ORDER BY C.BranchID
    ELSE IF @sData = 'FM'
        SELECT DISTINCT C.FamilyCode, C.FamilyCode AS FamilyName FROM dbo.CUSTOMERMASTER C WITH (NOLOCK)
        WHERE ISNULL(C.FamilyCode, '') <> '' AND dbo.LoginSeesClient(@LOGINID, C.BranchID) = 1 ORDER BY C.FamilyCode
    ELSE IF @sData = 'LB'
        SELECT L.ClientCode, L.CashLedBal, L.FNOLedBal, L.LedgerBal, L.MCXLedBal, L.NCDEXLedBal, L.CurrLedBal, L.MCXCurrLedBal
        FROM dbo.LedgerBalance L WITH (NOLOCK) INNER JOIN dbo.CUSTOMERMASTER C WITH (NOLOCK) ON C.ClientCode = L.ClientCode
        WHERE dbo.LoginSeesClient(@LOGINID, C.BranchID) = 1 ORDER BY L.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_ClientDetailsDataMemory') IS NOT NULL DROP PROCEDURE dbo.PROC_ClientDetailsDataMemory
GO
-- clsBusLogic.GetClientMemoryData (mdlRequestProcessing.SendClientMemData, VALIDATE_ENTITY): the login's clients.
-- @sTime (clients opened since then; the server sends 0) stays unread: the client master keeps no opening time.
CREATE PROCEDURE dbo.PROC_ClientDetailsDataMemory
    @LoginId varchar(20),
    @sTime int
AS
BEGIN
    SET NOCOUNT ON
    SELECT C.ClientCode, ISNULL(C.ClientName, '') AS ClientName FROM dbo.CUSTOMERMASTER C WITH (NOLOCK)
    WHERE dbo.LoginSeesClient(@LoginId, C.BranchID) = 1 ORDER BY C.ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_GetCustOfEntity') IS NOT NULL DROP PROCEDURE dbo.Proc_GetCustOfEntity
GO
-- clsBusLogic.GetRMClients (mdlRequestProcessing AddRMClientsToCollection, RemoveEntityClients): the clients of an
-- entity (RM) login.
CREATE PROCEDURE dbo.Proc_GetCustOfEntity
    @LoginCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT C.ClientCode FROM dbo.CUSTOMERMASTER C WITH (NOLOCK)
    WHERE dbo.LoginSeesClient(@LoginCode, C.BranchID) = 1 ORDER BY C.ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_GetAllExpiry') IS NOT NULL DROP PROCEDURE dbo.PROC_GetAllExpiry
GO
-- clsBusLogic.GetAllExpiry (mdlRequestProcessing.SendClientDetailsData): every expiry date of the scrip masters, with
-- its exchange (Exch); Expiry a D2N date.
CREATE PROCEDURE dbo.PROC_GetAllExpiry
AS
BEGIN
    SET NOCOUNT ON
    SELECT Exch AS Exchange, Expiry FROM dbo.ScripMaster WITH (NOLOCK) WHERE Expiry > 0
    UNION
    SELECT Exch AS Exchange, Expiry FROM dbo.ScripMasterMCX WITH (NOLOCK) WHERE Expiry > 0
    ORDER BY 1, 2
END
GO

IF OBJECT_ID('dbo.Proc_amdClientMaster') IS NOT NULL DROP PROCEDURE dbo.Proc_amdClientMaster
GO
-- clsBusLogic.ClientMaster AMDClientMaster (mdlReq_Masters.ProcessClientMaster): @AmdFlag 1 adds, 2 modifies (both answer with
-- the client's row), 3 deletes, 4 views (answering Status and Msg). @Clientstatus 1 = active; @CPCode is the client's
-- sub-broker (trading member), @TradingCode its dealer; the rest is kept as the screen (xHawkeyeClientUtil frmClientMaster) reads it back.
CREATE PROCEDURE dbo.Proc_amdClientMaster
    @ClientCode varchar(20), @ClientName varchar(100), @RegionCode varchar(20), @BranchCode varchar(20),
    @FamilyCode varchar(20), @CurrCode varchar(20), @CLPosnCat varchar(20), @ExchName varchar(20), @TradingCode varchar(20),
    @CPCode varchar(20), @ClientType varchar(20), @Add1 varchar(100), @Add2 varchar(100), @Add3 varchar(100),
    @Add4 varchar(100), @PhnNo varchar(20), @MobNo varchar(20), @EmailId varchar(100), @LimitType varchar(20), @seg int,
    @Clientstatus int, @AmdFlag int
AS
BEGIN
    SET NOCOUNT ON
    IF @AmdFlag = 1 AND EXISTS (SELECT 1 FROM dbo.CUSTOMERMASTER WHERE ClientCode = @ClientCode)
    BEGIN
        SELECT 0 AS Status, 'Client ' + @ClientCode + ' already exists' AS Msg
        RETURN
    END
    IF @AmdFlag = 1
        INSERT INTO dbo.CUSTOMERMASTER (ClientCode, ClientName, BranchID, GroupCode, FamilyCode, SubBrokerCode, DealerCode, Mobile, Email, Active)
        VALUES (@ClientCode, @ClientName, @BranchCode, @RegionCode, @FamilyCode, @CPCode, @TradingCode, @MobNo, @EmailId,
                CASE WHEN @Clientstatus = 1 THEN 'Y' ELSE 'N' END)
    IF @AmdFlag = 2
        UPDATE dbo.CUSTOMERMASTER SET ClientName = @ClientName, BranchID = @BranchCode, GroupCode = @RegionCode,
               FamilyCode = @FamilyCode, SubBrokerCode = @CPCode, DealerCode = @TradingCode, Mobile = @MobNo, Email = @EmailId, Active = CASE WHEN @Clientstatus = 1 THEN 'Y' ELSE 'N' END
        WHERE ClientCode = @ClientCode
    IF @AmdFlag IN (1, 2)
        UPDATE dbo.CUSTOMERMASTER SET CurrCode = @CurrCode, ClientPosnCat = @CLPosnCat, ExchName = @ExchName, ClientType = @ClientType, Seg = @seg,
               Address1 = @Add1, Address2 = @Add2, Address3 = @Add3, Address4 = @Add4, PhoneNo = @PhnNo, PositionLimitCPTM = @LimitType
        WHERE ClientCode = @ClientCode
    IF @AmdFlag = 3
    BEGIN
        DELETE FROM dbo.CUSTOMERMASTER WHERE ClientCode = @ClientCode
        DELETE FROM dbo.ClientRMSCheck WHERE ClientCode = @ClientCode
        SELECT 1 AS Status, 'Client ' + @ClientCode + ' deleted' AS Msg
        RETURN
    END
    IF @AmdFlag = 4
    BEGIN
        SELECT COUNT(*) AS Status, ISNULL(MAX(ClientCode + ' ' + ISNULL(ClientName, '') + ' ' + ISNULL(BranchID, '')), 'Client not found') AS Msg
        FROM dbo.CUSTOMERMASTER WITH (NOLOCK) WHERE ClientCode = @ClientCode
        RETURN
    END
    SELECT ClientCode, ClientName, GroupCode AS RegionCode, BranchID AS BranchCode, FamilyCode, SubBrokerCode AS CPCode,
           DealerCode AS TradingCode, Mobile AS MobNo, Email AS EmailId,
           CASE WHEN Active = 'Y' THEN 1 ELSE 0 END AS Clientstatus, CurrCode, ClientPosnCat, ExchName, ClientType, Seg,
           Address1, Address2, Address3, Address4, PhoneNo, Mobile AS MobileNo, PositionLimitCPTM
    FROM dbo.CUSTOMERMASTER WITH (NOLOCK) WHERE ClientCode = @ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_getClientMasterData') IS NOT NULL DROP PROCEDURE dbo.Proc_getClientMasterData
GO
-- clsBusLogic.ClientMaster getClientMasterData (mdlReq_Masters.SendClientMasterData): the client's RMS checks of one @Type.
CREATE PROCEDURE dbo.Proc_getClientMasterData
    @Clientcode varchar(20),
    @Type varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT Exchange, Checked, Value FROM dbo.ClientRMSCheck WITH (NOLOCK)
    WHERE ClientCode = @Clientcode AND Type = @Type ORDER BY Exchange
END
GO
IF OBJECT_ID('dbo.Proc_amdClientMasterRMS') IS NOT NULL DROP PROCEDURE dbo.Proc_amdClientMasterRMS
GO
-- Replaces the client's RMS checks of one @Type with the staged rows of tmp_RMSCheckDtls (the five procedures below).
CREATE PROCEDURE dbo.Proc_amdClientMasterRMS
    @Clientcode varchar(20),
    @Type varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.ClientRMSCheck WHERE ClientCode = @Clientcode AND Type = @Type
    INSERT INTO dbo.ClientRMSCheck (ClientCode, Type, Exchange, Checked, Value)
    SELECT @Clientcode, @Type, ISNULL(Exchange, ''), ISNULL(Checked, 0), ISNULL(Value, 0) FROM dbo.tmp_RMSCheckDtls
    DELETE FROM dbo.tmp_RMSCheckDtls
END
GO
IF OBJECT_ID('dbo.Proc_amdClientMasterSPAN') IS NOT NULL DROP PROCEDURE dbo.Proc_amdClientMasterSPAN
GO
-- clsBusLogic.ClientMaster AMDClientMasterSPAN (mdlReq_Masters eClientMasterSPAN).
CREATE PROCEDURE dbo.Proc_amdClientMasterSPAN @Clientcode varchar(20)
AS
EXEC dbo.Proc_amdClientMasterRMS @Clientcode, 'SPAN'
GO
IF OBJECT_ID('dbo.Proc_amdClientMasterExposure') IS NOT NULL DROP PROCEDURE dbo.Proc_amdClientMasterExposure
GO
-- clsBusLogic.ClientMaster AMDClientMasterExposure (mdlReq_Masters eClientMasterExposure).
CREATE PROCEDURE dbo.Proc_amdClientMasterExposure @Clientcode varchar(20)
AS
EXEC dbo.Proc_amdClientMasterRMS @Clientcode, 'Exposure'
GO
IF OBJECT_ID('dbo.Proc_amdClientMasterMTM') IS NOT NULL DROP PROCEDURE dbo.Proc_amdClientMasterMTM
GO
-- clsBusLogic.ClientMaster AMDClientMasterMTM (mdlReq_Masters eClientMasterMTM).
CREATE PROCEDURE dbo.Proc_amdClientMasterMTM @Clientcode varchar(20)
AS
EXEC dbo.Proc_amdClientMasterRMS @Clientcode, 'MTM'
GO
IF OBJECT_ID('dbo.Proc_amdClientMasterPositionLimit') IS NOT NULL DROP PROCEDURE dbo.Proc_amdClientMasterPositionLimit
GO
-- clsBusLogic.ClientMaster AMDClientMasterPositionLimit (mdlReq_Masters eClientMasterPositionLimit).
CREATE PROCEDURE dbo.Proc_amdClientMasterPositionLimit @Clientcode varchar(20)
AS
EXEC dbo.Proc_amdClientMasterRMS @Clientcode, 'PositionLimit'
GO
IF OBJECT_ID('dbo.Proc_amdClientMasterCMTMLink') IS NOT NULL DROP PROCEDURE dbo.Proc_amdClientMasterCMTMLink
GO
-- clsBusLogic.ClientMaster AMDClientMasterCMTMLink (mdlReq_Masters eClientMasterCMTMLink).
CREATE PROCEDURE dbo.Proc_amdClientMasterCMTMLink @Clientcode varchar(20)
AS
EXEC dbo.Proc_amdClientMasterRMS @Clientcode, 'CMTMLink'
GO
IF OBJECT_ID('dbo.Proc_amdAdvClientMaster') IS NOT NULL DROP PROCEDURE dbo.Proc_amdAdvClientMaster
GO
-- clsBusLogic.ClientMaster AMDClientMasterAdv (mdlReq_Masters.ProcessAdvClientMaster): saves the client's settings of an exchange.
CREATE PROCEDURE dbo.Proc_amdAdvClientMaster
    @ClientCode varchar(20), @ExchName varchar(20), @ExcludeFromBrokerMargin int, @CrossMargin int, @InterestRate float,
    @MTMinFundDeploy int, @MarginAlert float, @PositionLimitAlert float, @ConsiderinMarginUtilisation varchar(20),
    @Suspended int, @MarginMode varchar(20), @AdditionalMarginMode varchar(20), @AddtionalMargin float,
    @MinimumAddtionalMargin float, @RMSCheckedREquired int, @SPAN int, @Exposure int, @MTM int, @PositionLimit int,
    @SPAN_SPAN int, @SPAN_MTM int, @SPAN_Exposure int, @MTM_MTM int, @MTM_MTMPremium int
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.ClientAdvSettings WHERE ClientCode = @ClientCode AND ExchName = @ExchName
    INSERT INTO dbo.ClientAdvSettings (ClientCode, ExchName, ExcludeFromBrokerMargin, CrossMargin, InterestRate, MTMinFundDeploy,
        MarginAlert, PositionLimitAlert, ConsiderinMarginUtilisation, Suspended, MarginMode, AdditionalMarginMode, AddtionalMargin,
        MinimumAddtionalMargin, RMSCheckedREquired, SPAN, Exposure, MTM, PositionLimit, SPAN_SPAN, SPAN_MTM, SPAN_Exposure, MTM_MTM,
        MTM_MTMPremium)
    VALUES (@ClientCode, @ExchName, @ExcludeFromBrokerMargin, @CrossMargin, @InterestRate, @MTMinFundDeploy, @MarginAlert,
        @PositionLimitAlert, @ConsiderinMarginUtilisation, @Suspended, @MarginMode, @AdditionalMarginMode, @AddtionalMargin,
        @MinimumAddtionalMargin, @RMSCheckedREquired, @SPAN, @Exposure, @MTM, @PositionLimit, @SPAN_SPAN, @SPAN_MTM, @SPAN_Exposure,
        @MTM_MTM, @MTM_MTMPremium)
    SELECT ClientCode, ExchName FROM dbo.ClientAdvSettings WITH (NOLOCK) WHERE ClientCode = @ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_getNonStockData') IS NOT NULL DROP PROCEDURE dbo.Proc_getNonStockData
GO
-- clsBusLogic.MastersAlertsAndApprovals getNonStockData (mdlReq_Masters eNonStockMasterReq): every client's non-stock collateral.
CREATE PROCEDURE dbo.Proc_getNonStockData
AS
BEGIN
    SET NOCOUNT ON
    SELECT N.ClientCode, ISNULL(C.ClientName, '') AS ClientName, N.Particulars, N.Amount
    FROM dbo.NonStockData N WITH (NOLOCK) LEFT JOIN dbo.CUSTOMERMASTER C WITH (NOLOCK) ON C.ClientCode = N.ClientCode
    ORDER BY N.ClientCode, N.Particulars
END
GO
IF OBJECT_ID('dbo.Proc_amdNonStockData') IS NOT NULL DROP PROCEDURE dbo.Proc_amdNonStockData
GO
-- clsBusLogic.MastersAlertsAndApprovals AMDNonStockUpdation (mdlReq_Masters eNonStockMasterUpdation): the staged rows replace the collateral of
-- the clients they name.
CREATE PROCEDURE dbo.Proc_amdNonStockData
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.NonStockData WHERE ClientCode IN (SELECT ClientCode FROM dbo.tmp_NonStockData)
    INSERT INTO dbo.NonStockData (ClientCode, Particulars, Amount)
    SELECT ClientCode, ISNULL(Particulars, ''), ISNULL(Amount, 0) FROM dbo.tmp_NonStockData WHERE ISNULL(ClientCode, '') <> ''
    DELETE FROM dbo.tmp_NonStockData
END
GO
