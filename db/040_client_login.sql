-- The client program's first steps on the server's socket (xHawkEyeServer mdlRequestProcessing, frmxHawkEyeServer; xHawkEyeDataLayer clsBusLogic):
-- the login (Proc_LoginUserNew, Proc_UserLoginLogs) and the request log written after every request (PROC_ClientRequestLogs).
-- The scrip master download is in 060_client_master.sql (it reads 050's ScripMaster).
-- Loaded by the SQL Server stand-in (stubs/SqlServer) at start, in file-name order, batch by batch (GO).

IF OBJECT_ID('dbo.LoginMaster') IS NOT NULL DROP TABLE dbo.LoginMaster
GO
-- Users of the client program. UserRight is an eUserLevels value, ISHO 1 for a head-office user, IsIDBound 1 when the
-- login sees only the clients bound to it (RM). The broadcast columns go into the login reply (BroadCastIP, iBCASTPort).
-- Sent after the login: EmailID, ContactNo, CanCreateMaalFodo (user details), Rights ("|"-separated menus) and EntityType
-- (menu rights); PLM 'Y' once the user set it; Sno the login's number (frmMappedEntityID lists the logins by it).
CREATE TABLE dbo.LoginMaster (
    LoginID varchar(20) NOT NULL PRIMARY KEY,
    Pwd varchar(40) NOT NULL,
    UserName varchar(100) NULL,
    BranchID varchar(15) NOT NULL DEFAULT '0',
    ISHO int NOT NULL DEFAULT 0,
    IsIDBound tinyint NOT NULL DEFAULT 0,
    UserRight int NOT NULL DEFAULT 0,
    Value int NOT NULL DEFAULT 0,
    BcastIP varchar(50) NULL,
    BcastPublicIP varchar(50) NULL,
    BcastPort int NOT NULL DEFAULT 0,
    SegAllowed int NOT NULL DEFAULT 0,
    IsActive char(1) NOT NULL DEFAULT 'Y',
    EmailID varchar(100) NULL,
    ContactNo bigint NOT NULL DEFAULT 0,
    CanCreateMaalFodo smallint NOT NULL DEFAULT 0,
    Rights varchar(8000) NULL,
    EntityType varchar(25) NULL,
    PLM char(1) NOT NULL DEFAULT 'N',
    Sno int IDENTITY(1,1) NOT NULL
)
GO
IF OBJECT_ID('dbo.UserLoginLogs') IS NOT NULL DROP TABLE dbo.UserLoginLogs
GO
-- The console's login log (frmxHawkEyeServer.UpdateLoginLogs): DateTime is a D2N time, Msg what happened ("Login", ...).
CREATE TABLE dbo.UserLoginLogs (
    LoginID varchar(20) NULL,
    DateTime int NULL,
    Msg varchar(255) NULL
)
GO
IF OBJECT_ID('dbo.ClientRequestLogs') IS NOT NULL DROP TABLE dbo.ClientRequestLogs
GO
-- One row per request the server handled (clsBusLogic.CLIENTREQUESTLOGS); StTime/EndTime are D2N times.
CREATE TABLE dbo.ClientRequestLogs (
    MsgCode int NULL,
    Msg varchar(100) NULL,
    SocketId int NULL,
    LoginID varchar(20) NULL,
    StTime varchar(20) NULL,
    EndTime varchar(20) NULL,
    LogTime datetime NULL
)
GO
IF OBJECT_ID('dbo.Proc_LoginUserNew') IS NOT NULL DROP PROCEDURE dbo.Proc_LoginUserNew
GO
-- clsBusLogic.ValidateUser: one row; STATUSCD 0 lets the user in, any other value refuses with REMARKS as the message.
-- The other columns fill the login reply (mdlRequestProcessing.ProcessLoginRequestNew); clientType and AppName come
-- from the installation's Details row.
-- @MachineID, @ITs_IP, @ServerIP, @ClientIP, @MACADD, @HDNo stay unread: no table holds a machine's ids and the login reads none back.
CREATE PROCEDURE dbo.Proc_LoginUserNew
    @LoginID varchar(20),
    @Password varchar(40),
    @MachineID varchar(20) = '',
    @ITs_IP varchar(15) = '',
    @ServerIP varchar(15) = '',
    @ClientIP varchar(15) = '',
    @MACADD varchar(20) = '',
    @HDNo varchar(15) = ''
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @StatusCd int
    DECLARE @Remarks varchar(255)
    SET @StatusCd = 0
    SET @Remarks = ''
    IF NOT EXISTS (SELECT 1 FROM dbo.LoginMaster WITH (NOLOCK) WHERE LoginID = @LoginID)
    BEGIN
        SET @StatusCd = 1
        SET @Remarks = 'Invalid Login ID'
    END
    ELSE IF NOT EXISTS (SELECT 1 FROM dbo.LoginMaster WITH (NOLOCK) WHERE LoginID = @LoginID AND Pwd = @Password)
    BEGIN
        SET @StatusCd = 2
        SET @Remarks = 'Invalid Password'
    END
    ELSE IF EXISTS (SELECT 1 FROM dbo.LoginMaster WITH (NOLOCK) WHERE LoginID = @LoginID AND IsActive <> 'Y')
    BEGIN
        SET @StatusCd = 3
        SET @Remarks = 'Login ID is disabled'
    END
    IF @StatusCd <> 0
    BEGIN
        SELECT @StatusCd AS STATUSCD, @Remarks AS REMARKS
        RETURN
    END
    SELECT TOP 1 @StatusCd AS STATUSCD, @Remarks AS REMARKS, L.ISHO AS IsHO, L.BranchID, L.UserName, L.IsIDBound,
           ISNULL(L.BcastIP, '') AS IP, ISNULL(L.BcastPublicIP, '') AS PublicIP, L.BcastPort AS iBcastPort,
           ISNULL(D.ClientType, '') AS clientType, ISNULL(D.AppName, '') AS AppName, L.Value AS value, L.UserRight,
           L.SegAllowed
    FROM dbo.LoginMaster L WITH (NOLOCK), dbo.Details D WITH (NOLOCK)
    WHERE L.LoginID = @LoginID
END
GO

IF OBJECT_ID('dbo.Proc_UserLoginLogs') IS NOT NULL DROP PROCEDURE dbo.Proc_UserLoginLogs
GO
-- frmxHawkEyeServer.UpdateLoginLogs: logs one login event of a client user.
CREATE PROCEDURE dbo.Proc_UserLoginLogs
    @LoginId varchar(20),
    @DateTime int,
    @Msg varchar(255)
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.UserLoginLogs (LoginID, DateTime, Msg) VALUES (@LoginId, @DateTime, @Msg)
END
GO

IF OBJECT_ID('dbo.PROC_ClientRequestLogs') IS NOT NULL DROP PROCEDURE dbo.PROC_ClientRequestLogs
GO
-- clsBusLogic.CLIENTREQUESTLOGS: logs one handled request.
CREATE PROCEDURE dbo.PROC_ClientRequestLogs
    @MsgCode int,
    @Msg varchar(100),
    @SocketId int,
    @Loginid varchar(20),
    @StTime varchar(20),
    @Endtime varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.ClientRequestLogs (MsgCode, Msg, SocketId, LoginID, StTime, EndTime, LogTime)
    VALUES (@MsgCode, @Msg, @SocketId, @Loginid, @StTime, @Endtime, GETDATE())
END
GO

-- The one client user: login CLIENT1, password CLIENT@123.
INSERT INTO dbo.LoginMaster (LoginID, Pwd, UserName, BranchID, ISHO, IsIDBound, UserRight, Value, BcastIP, BcastPublicIP, BcastPort, SegAllowed, IsActive, EmailID, ContactNo, CanCreateMaalFodo, Rights, EntityType)
VALUES ('CLIENT1', 'CLIENT@123', 'Client One', 'HO', 1, 0, 1, 0, '127.0.0.1', '127.0.0.1', 0, 32767, 'Y', 'client1@example.com', 9800000001, 1, '1|2|3', 'HO')
GO
