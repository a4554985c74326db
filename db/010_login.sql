-- Procedures of the server's start and login (xHawkEyeDataLayer clsDAL, xHawkEyeServer mdlCommon isValidLicNew).

IF OBJECT_ID('dbo.Proc_SERVERUSERLOGIN') IS NOT NULL DROP PROCEDURE dbo.Proc_SERVERUSERLOGIN
GO
-- clsDAL.CheckLogin: first column of the first row >= 1 means the login is valid.
CREATE PROCEDURE dbo.Proc_SERVERUSERLOGIN
    @USERID varchar(20),
    @PWD varchar(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT COUNT(*) AS UserCnt FROM dbo.ServerUsers WITH (NOLOCK) WHERE LoginID = @USERID AND Pwd = @PWD
END
GO
IF OBJECT_ID('dbo.Proc_ServerUserRights') IS NOT NULL DROP PROCEDURE dbo.Proc_ServerUserRights
GO
-- clsDAL.getServerUsrRights: column Rights of the user's row.
CREATE PROCEDURE dbo.Proc_ServerUserRights
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT Rights FROM dbo.ServerUsers WITH (NOLOCK) WHERE LoginID = @LoginID
END
GO
IF OBJECT_ID('dbo.Proc_ServerUserMenus') IS NOT NULL DROP PROCEDURE dbo.Proc_ServerUserMenus
GO
-- clsDAL.getServerMenus: the menus whose MenuID is among the user's rights.
CREATE PROCEDURE dbo.Proc_ServerUserMenus
    @LoginID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Rights varchar(2000)
    SELECT @Rights = Rights FROM dbo.ServerUsers WITH (NOLOCK) WHERE LoginID = @LoginID
    SELECT Caption, Name, Seg, Type, Param1, Param2, Param3, Param4, Param5, Param6, Param7, Param8, Param9, Param10
    FROM dbo.ServerMenus WITH (NOLOCK)
    WHERE '|' + @Rights + '|' LIKE '%|' + CONVERT(varchar(10), MenuID) + '|%'
    ORDER BY MenuID
END
GO
IF OBJECT_ID('dbo.Proc_getServerUserRights') IS NOT NULL DROP PROCEDURE dbo.Proc_getServerUserRights
GO
-- clsDAL.getSegAllowed and AutoDownload mdlCommon: the mask of allowed segments.
CREATE PROCEDURE dbo.Proc_getServerUserRights
AS
BEGIN
    SET NOCOUNT ON
    SELECT TOP 1 SegAllowed FROM dbo.Details WITH (NOLOCK)
END
GO
IF OBJECT_ID('dbo.Proc_GetUserCnt') IS NOT NULL DROP PROCEDURE dbo.Proc_GetUserCnt
GO
-- xHawkEyeServer mdlCommon.isValidLicNew: the number of users, compared with the licence.
CREATE PROCEDURE dbo.Proc_GetUserCnt
AS
BEGIN
    SET NOCOUNT ON
    SELECT COUNT(*) AS UserCnt FROM dbo.ServerUsers WITH (NOLOCK)
END
GO
