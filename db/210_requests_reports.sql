-- The client program's login-time requests and its session, settings and master requests (xHawkEyeServer mdlRequestProcessing,
-- mdlReq_Masters; xHawkEyeDataLayer clsBusLogic.vb, .ClientMaster, .MastersAlertsAndApprovals, .MenusAndDynamicReports): user details, menu rights, menu names, dynamic reports, e-mail
-- settings, the client lists and expiry dates sent after the login, password and PLM changes, remarks.
-- Loaded by the SQL Server stand-in (stubs/SqlServer) at start, in file-name order, batch by batch (GO).

IF OBJECT_ID('dbo.MenuTitle') IS NOT NULL DROP TABLE dbo.MenuTitle
GO
-- The titles the client program shows on its menus (clsBusLogic.GetMenuNames reads it whole; sent after the login).
CREATE TABLE dbo.MenuTitle (
    MenuID int NOT NULL PRIMARY KEY,
    MenuName varchar(100) NOT NULL,
    Title varchar(100) NULL
)
GO
INSERT INTO dbo.MenuTitle (MenuID, MenuName, Title) VALUES (1, 'mnuClientPosition', 'Client Position')
GO
INSERT INTO dbo.MenuTitle (MenuID, MenuName, Title) VALUES (2, 'mnuMarginData', 'Margin')
GO
INSERT INTO dbo.MenuTitle (MenuID, MenuName, Title) VALUES (3, 'mnuMoreReports', 'More Reports')
GO
IF OBJECT_ID('dbo.DynamicReports') IS NOT NULL DROP TABLE dbo.DynamicReports
GO
-- Reports a login may run by name (Proc_DynamicReport lists them after the login; the client sends ProcName back with
-- MENU_DYNAMICREPORTS, "procedure~parameter|value~..."). LoginID '' offers the report to every login.
CREATE TABLE dbo.DynamicReports (
    ReportCode int NOT NULL PRIMARY KEY,
    ReportName varchar(100) NOT NULL,
    ProcName varchar(500) NOT NULL,
    LoginID varchar(20) NOT NULL DEFAULT ''
)
GO
INSERT INTO dbo.DynamicReports (ReportCode, ReportName, ProcName, LoginID) VALUES (1, 'Client List', 'PROC_ClientDetailsData~sData|CL', '')
GO
IF OBJECT_ID('dbo.EmailSettings') IS NOT NULL DROP TABLE dbo.EmailSettings
GO
-- SMTP settings per segment (mdlReq_Masters.ProcessEmailSettings saves and reads them); the lowest segment's row is the
-- mail account sent to each client at login (Proc_GETEmailDetails).
CREATE TABLE dbo.EmailSettings (
    Seg int NOT NULL PRIMARY KEY,
    EmailIDs varchar(1024) NULL,
    CC varchar(1024) NULL,
    BCC varchar(1024) NULL,
    SMTPServer varchar(255) NULL,
    Port int NOT NULL DEFAULT 25,
    SenderID varchar(100) NULL,
    UserName varchar(100) NULL,
    Password varchar(100) NULL,
    DefaultAuth int NOT NULL DEFAULT 0,
    SendSecured int NOT NULL DEFAULT 0,
    Subject varchar(255) NULL,
    content varchar(4000) NULL
)
GO
IF OBJECT_ID('dbo.AlertSettings') IS NOT NULL DROP TABLE dbo.AlertSettings
GO
-- How alerts of a segment reach the user (mdlReq_Masters.ProcessAlertSettings): 1 = on.
CREATE TABLE dbo.AlertSettings (
    Seg int NOT NULL PRIMARY KEY,
    Ticker int NOT NULL DEFAULT 0,
    Popup int NOT NULL DEFAULT 0,
    Sound int NOT NULL DEFAULT 0,
    Email int NOT NULL DEFAULT 0
)
GO

IF OBJECT_ID('dbo.PROC_GetUserDetails') IS NOT NULL DROP PROCEDURE dbo.PROC_GetUserDetails
GO
-- clsBusLogic.getUserDetails (mdlRequestProcessing.SendUserDetails, after the login): the user's own details.
CREATE PROCEDURE dbo.PROC_GetUserDetails
    @Loginid varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT LoginID, UserName, CanCreateMaalFodo, ISNULL(EmailID, '') AS EmailID, ContactNo
    FROM dbo.LoginMaster WITH (NOLOCK) WHERE LoginID = @Loginid
END
GO
IF OBJECT_ID('dbo.Proc_GETUSERRIGHTS') IS NOT NULL DROP PROCEDURE dbo.Proc_GETUSERRIGHTS
GO
-- clsBusLogic.GetUsrMenu (mdlRequestProcessing.SendUsrMenuRights): the menus the login may open and its entity type.
CREATE PROCEDURE dbo.Proc_GETUSERRIGHTS
    @LOGINID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ISNULL(Rights, '') AS Rights, ISNULL(EntityType, '') AS EntityType
    FROM dbo.LoginMaster WITH (NOLOCK) WHERE LoginID = @LOGINID
END
GO
IF OBJECT_ID('dbo.Proc_DynamicReport') IS NOT NULL DROP PROCEDURE dbo.Proc_DynamicReport
GO
-- clsBusLogic.MenusAndDynamicReports GetDynamicReport(sLoginID) (mdlRequestProcessing.SendDynamicMenus): the reports offered to the login,
-- sent to the client as a table.
CREATE PROCEDURE dbo.Proc_DynamicReport
    @Loginid varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ReportCode, ReportName, ProcName FROM dbo.DynamicReports WITH (NOLOCK)
    WHERE LoginID = '' OR LoginID = @Loginid ORDER BY ReportCode
END
GO
IF OBJECT_ID('dbo.Proc_GETEmailDetails') IS NOT NULL DROP PROCEDURE dbo.Proc_GETEmailDetails
GO
-- clsBusLogic.GetEmailDetails (mdlRequestProcessing.SendEmailDetails): the mail account the clients send with.
CREATE PROCEDURE dbo.Proc_GETEmailDetails
AS
BEGIN
    SET NOCOUNT ON
    SELECT TOP 1 ISNULL(SMTPServer, '') AS Host, ISNULL(SenderID, '') AS FromEmailAdd, ISNULL(BCC, '') AS BCCEmailAdd,
           ISNULL(CC, '') AS CCEmailAdd, ISNULL(UserName, '') AS DisplayName, ISNULL(Password, '') AS EmailPwd
    FROM dbo.EmailSettings WITH (NOLOCK) ORDER BY Seg
END
GO
IF OBJECT_ID('dbo.Proc_amdEmailSettings') IS NOT NULL DROP PROCEDURE dbo.Proc_amdEmailSettings
GO
-- clsBusLogic.MenusAndDynamicReports AMDEMailSettings (mdlReq_Masters.ProcessEmailSettings): @amdFlag 1 reads the segment's settings, any
-- other value saves them and answers with msG.
CREATE PROCEDURE dbo.Proc_amdEmailSettings
    @EmailIDs varchar(1024), @CC varchar(1024), @BCC varchar(1024), @SMTPServer varchar(255), @PORT int,
    @SenderID varchar(100), @UserName varchar(100), @Password varchar(100), @DefaultAuth int, @SendSecured int,
    @Subject varchar(255), @content varchar(4000), @Seg int, @amdFlag int
AS
BEGIN
    SET NOCOUNT ON
    IF @amdFlag = 1
    BEGIN
        SELECT EmailIDs, CC, BCC, SMTPServer, Port, SenderID, UserName, Password, DefaultAuth, SendSecured, Subject, content
        FROM dbo.EmailSettings WITH (NOLOCK) WHERE Seg = @Seg
        RETURN
    END
    DELETE FROM dbo.EmailSettings WHERE Seg = @Seg
    INSERT INTO dbo.EmailSettings (Seg, EmailIDs, CC, BCC, SMTPServer, Port, SenderID, UserName, Password, DefaultAuth, SendSecured, Subject, content)
    VALUES (@Seg, @EmailIDs, @CC, @BCC, @SMTPServer, @PORT, @SenderID, @UserName, @Password, @DefaultAuth, @SendSecured, @Subject, @content)
    SELECT 'Email Settings Saved' AS msG
END
GO
IF OBJECT_ID('dbo.Proc_amdAlertSettings') IS NOT NULL DROP PROCEDURE dbo.Proc_amdAlertSettings
GO
-- clsBusLogic.MastersAlertsAndApprovals AMDAlertSettings (mdlReq_Masters.ProcessAlertSettings): @amdFlag 1 reads the segment's settings, any
-- other value saves them and answers with msG.
CREATE PROCEDURE dbo.Proc_amdAlertSettings
    @Ticker int, @Popup int, @Sound int, @Email int, @Seg int, @amdFlag int
AS
BEGIN
    SET NOCOUNT ON
    IF @amdFlag = 1
    BEGIN
        SELECT Email, Popup, Sound, Ticker FROM dbo.AlertSettings WITH (NOLOCK) WHERE Seg = @Seg
        RETURN
    END
    DELETE FROM dbo.AlertSettings WHERE Seg = @Seg
    INSERT INTO dbo.AlertSettings (Seg, Ticker, Popup, Sound, Email) VALUES (@Seg, @Ticker, @Popup, @Sound, @Email)
    SELECT 'Alert Settings Saved' AS msG
END
GO
IF OBJECT_ID('dbo.Proc_ChangePassword') IS NOT NULL DROP PROCEDURE dbo.Proc_ChangePassword
GO
-- clsBusLogic.ChangePassword (mdlRequestProcessing.ProcessChangePwdRequest): Msg tells the user what happened.
CREATE PROCEDURE dbo.Proc_ChangePassword
    @LoginId varchar(20),
    @OldPwd varchar(40),
    @NewPwd varchar(40)
AS
BEGIN
    SET NOCOUNT ON
    IF NOT EXISTS (SELECT 1 FROM dbo.LoginMaster WITH (NOLOCK) WHERE LoginID = @LoginId AND Pwd = @OldPwd)
    BEGIN
        SELECT 'Old password is wrong' AS Msg
        RETURN
    END
    UPDATE dbo.LoginMaster SET Pwd = @NewPwd WHERE LoginID = @LoginId
    SELECT 'Password changed' AS Msg
END
GO
IF OBJECT_ID('dbo.Proc_UpdatePLM') IS NOT NULL DROP PROCEDURE dbo.Proc_UpdatePLM
GO
-- clsBusLogic.SETPLM (mdlRequestProcessing.ProcessPLMRequest): marks the login's PLM as set.
CREATE PROCEDURE dbo.Proc_UpdatePLM
    @ClientCode varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.LoginMaster SET PLM = 'Y' WHERE LoginID = @ClientCode
END
GO
IF OBJECT_ID('dbo.PROC_ZONERMKRGHT') IS NOT NULL DROP PROCEDURE dbo.PROC_ZONERMKRGHT
GO
-- clsBusLogic.ZoneRemarksValidateRequest: ZLOGINID 1 when the server's zone form lists the login.
CREATE PROCEDURE dbo.PROC_ZONERMKRGHT
    @LOGINID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT COUNT(*) AS ZLOGINID FROM dbo.ZoneId WITH (NOLOCK) WHERE LoginID = @LOGINID
END
GO
IF OBJECT_ID('dbo.Proc_GetRemarks') IS NOT NULL DROP PROCEDURE dbo.Proc_GetRemarks
GO
-- clsBusLogic.GetRemarksData (mdlRequestProcessing.ProcessGetRemarks): the remarks the server's zone form saved.
CREATE PROCEDURE dbo.Proc_GetRemarks
AS
BEGIN
    SET NOCOUNT ON
    SELECT Remarks FROM dbo.ZoneRmrk WITH (NOLOCK) ORDER BY Remarks
END
GO
IF OBJECT_ID('dbo.Proc_ZoneRemarks') IS NOT NULL DROP PROCEDURE dbo.Proc_ZoneRemarks
GO
-- mdlReq_MoreReports ProcessZoneRemarks: saves a zone's remark on a client.
CREATE PROCEDURE dbo.Proc_ZoneRemarks
    @ClientCode varchar(20),
    @Amount money,
    @Remarks varchar(500),
    @LoginID varchar(20),
    @BranchID varchar(15)
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.ZoneRemarks (ClientCode, Amount, Remarks, LoginID, BranchID, EntryTime)
    VALUES (@ClientCode, @Amount, @Remarks, @LoginID, @BranchID, GETDATE())
END
GO
IF OBJECT_ID('dbo.PROC_ClientRemark') IS NOT NULL DROP PROCEDURE dbo.PROC_ClientRemark
GO
-- clsBusLogic.ClientPositionsAndRemarks ClientRemarks (mdlReq_MoreReports, mdlreq_Utils): saves a user's remark on a client.
CREATE PROCEDURE dbo.PROC_ClientRemark
    @ClientCode varchar(20),
    @Remark varchar(500),
    @LoginID varchar(20),
    @Segment varchar(10)
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.ClientRemarks (ClientCode, Remark, LoginID, Segment, EntryTime)
    VALUES (@ClientCode, @Remark, @LoginID, @Segment, GETDATE())
END
GO

IF OBJECT_ID('dbo.ExchangeMaster') IS NOT NULL DROP TABLE dbo.ExchangeMaster
GO
-- The exchanges a segment trades on (mdlReq_Masters.ProcessMaster, eExchangeMasterReq); Status 1 = active.
CREATE TABLE dbo.ExchangeMaster (
    ExchCode varchar(20) NOT NULL PRIMARY KEY,
    ExchName varchar(255) NULL,
    Descr varchar(1024) NULL,
    Status int NOT NULL DEFAULT 1,
    Seg int NOT NULL DEFAULT 0
)
GO
IF OBJECT_ID('dbo.UnderlyingMaster') IS NOT NULL DROP TABLE dbo.UnderlyingMaster
GO
-- Underlyings with their margin rate and delivery days (mdlReq_Masters.ProcessMaster, eUnderlyingMaster).
CREATE TABLE dbo.UnderlyingMaster (
    Symbol varchar(255) NOT NULL,
    Seg int NOT NULL DEFAULT 0,
    Descr varchar(1024) NULL,
    MgnRatePerc float NOT NULL DEFAULT 0,
    NoOfDays int NOT NULL DEFAULT 0,
    TenderType int NOT NULL DEFAULT 0,
    PRIMARY KEY (Symbol, Seg)
)
GO
IF OBJECT_ID('dbo.ExpiryMaster') IS NOT NULL DROP TABLE dbo.ExpiryMaster
GO
-- Expiry dates of an underlying (mdlReq_Masters.ProcessMaster, eExpiryMaster); ExpiryDate a D2N date.
CREATE TABLE dbo.ExpiryMaster (
    Symbol varchar(255) NOT NULL,
    Seg int NOT NULL DEFAULT 0,
    ExpiryDate int NOT NULL,
    PRIMARY KEY (Symbol, Seg, ExpiryDate)
)
GO
IF OBJECT_ID('dbo.Proc_amdeExchangeMasterReq') IS NOT NULL DROP PROCEDURE dbo.Proc_amdeExchangeMasterReq
GO
-- clsBusLogic.ClientMaster AMDMaster for eExchangeMasterReq ("Proc_amd" & the code's name): @AmdFlag 1 adds, 2 modifies, 3 deletes
-- (answering Status and Msg); adding, modifying and viewing answer with the segment's exchanges.
CREATE PROCEDURE dbo.Proc_amdeExchangeMasterReq
    @ExchCode varchar(20), @ExchName varchar(255), @Desc varchar(1024), @Status int, @seg int, @AmdFlag int
AS
BEGIN
    SET NOCOUNT ON
    IF @AmdFlag = 1 OR @AmdFlag = 2 OR @AmdFlag = 3
        DELETE FROM dbo.ExchangeMaster WHERE ExchCode = @ExchCode
    IF @AmdFlag = 1 OR @AmdFlag = 2
        INSERT INTO dbo.ExchangeMaster (ExchCode, ExchName, Descr, Status, Seg) VALUES (@ExchCode, @ExchName, @Desc, @Status, @seg)
    IF @AmdFlag = 3
    BEGIN
        SELECT 1 AS Status, 'Exchange ' + @ExchCode + ' deleted' AS Msg
        RETURN
    END
    SELECT ExchCode, ExchName, Descr AS [Desc], Status, Seg FROM dbo.ExchangeMaster WITH (NOLOCK) WHERE Seg = @seg ORDER BY ExchCode
END
GO
IF OBJECT_ID('dbo.Proc_amdeUnderlyingMaster') IS NOT NULL DROP PROCEDURE dbo.Proc_amdeUnderlyingMaster
GO
-- clsBusLogic.ClientMaster AMDMaster for eUnderlyingMaster: as Proc_amdeExchangeMasterReq, for the segment's underlyings.
CREATE PROCEDURE dbo.Proc_amdeUnderlyingMaster
    @Symbol varchar(255), @Desc varchar(1024), @MgnRatePerc decimal(18, 4), @NoOfDays int, @TenderType int, @seg int, @AmdFlag int
AS
BEGIN
    SET NOCOUNT ON
    IF @AmdFlag = 1 OR @AmdFlag = 2 OR @AmdFlag = 3
        DELETE FROM dbo.UnderlyingMaster WHERE Symbol = @Symbol AND Seg = @seg
    IF @AmdFlag = 1 OR @AmdFlag = 2
        INSERT INTO dbo.UnderlyingMaster (Symbol, Seg, Descr, MgnRatePerc, NoOfDays, TenderType)
        VALUES (@Symbol, @seg, @Desc, @MgnRatePerc, @NoOfDays, @TenderType)
    IF @AmdFlag = 3
    BEGIN
        SELECT 1 AS Status, 'Underlying ' + @Symbol + ' deleted' AS Msg
        RETURN
    END
    SELECT Symbol, Descr AS [Desc], MgnRatePerc, NoOfDays, TenderType, Seg FROM dbo.UnderlyingMaster WITH (NOLOCK)
    WHERE Seg = @seg ORDER BY Symbol
END
GO
IF OBJECT_ID('dbo.Proc_amdeExpiryMaster') IS NOT NULL DROP PROCEDURE dbo.Proc_amdeExpiryMaster
GO
-- clsBusLogic.ClientMaster AMDMaster for eExpiryMaster: as Proc_amdeExchangeMasterReq, for the expiry dates of the segment.
CREATE PROCEDURE dbo.Proc_amdeExpiryMaster
    @Symbol varchar(255), @Date int, @seg int, @AmdFlag int
AS
BEGIN
    SET NOCOUNT ON
    IF @AmdFlag = 1 OR @AmdFlag = 2 OR @AmdFlag = 3
        DELETE FROM dbo.ExpiryMaster WHERE Symbol = @Symbol AND Seg = @seg AND ExpiryDate = @Date
    IF @AmdFlag = 1 OR @AmdFlag = 2
        INSERT INTO dbo.ExpiryMaster (Symbol, Seg, ExpiryDate) VALUES (@Symbol, @seg, @Date)
    IF @AmdFlag = 3
    BEGIN
        SELECT 1 AS Status, 'Expiry deleted' AS Msg
        RETURN
    END
    SELECT Symbol, ExpiryDate AS [Date], Seg FROM dbo.ExpiryMaster WITH (NOLOCK) WHERE Seg = @seg ORDER BY Symbol, ExpiryDate
END
GO
IF OBJECT_ID('dbo.PROC_AutoSaveTime') IS NOT NULL DROP PROCEDURE dbo.PROC_AutoSaveTime
GO
-- clsBusLogic.OpenInterestAndCircuits GetAutoSaveTimeData (mdlRequestProcessing.ProcessAutoSaveTime, at a MINEZO client's login).
CREATE PROCEDURE dbo.PROC_AutoSaveTime
AS
BEGIN
    SET NOCOUNT ON
    SELECT Report AS ReportName, Time FROM dbo.AUTOSAVETIME WITH (NOLOCK) ORDER BY Report
END
GO
