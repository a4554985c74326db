-- Schema of the server's start and login (read by 005 clsDAL and 004 frmServerLogin / MDIRiskPert).
-- Loaded by the SQL Server stand-in (stubs/SqlServer) at start, in file-name order, batch by batch (GO).

IF OBJECT_ID('dbo.ServerUsers') IS NOT NULL DROP TABLE dbo.ServerUsers
GO
-- Users of the server program. Rights holds the menu tags the user may open, separated by "|" (MDIRiskPert GetMenuStatus).
CREATE TABLE dbo.ServerUsers (
    LoginID varchar(20) NOT NULL PRIMARY KEY,
    Pwd varchar(50) NOT NULL,
    UserName varchar(50) NULL,
    Rights varchar(2000) NULL
)
GO
IF OBJECT_ID('dbo.ServerMenus') IS NOT NULL DROP TABLE dbo.ServerMenus
GO
-- Menus a user sees: MenuID is one of the user's Rights; Seg is an ExchSegment, Type an UploadCategory.
CREATE TABLE dbo.ServerMenus (
    MenuID int NOT NULL PRIMARY KEY,
    Caption varchar(100) NULL,
    Name varchar(100) NULL,
    Seg int NOT NULL DEFAULT 0,
    Type int NOT NULL DEFAULT 0,
    Param1 varchar(200) NULL, Param2 varchar(200) NULL, Param3 varchar(200) NULL, Param4 varchar(200) NULL, Param5 varchar(200) NULL,
    Param6 varchar(200) NULL, Param7 varchar(200) NULL, Param8 varchar(200) NULL, Param9 varchar(200) NULL, Param10 varchar(200) NULL
)
GO
IF OBJECT_ID('dbo.Details') IS NOT NULL DROP TABLE dbo.Details
GO
-- One row of installation settings (frmServerLogin popGblVar); SegAllowed is the mask of segments (bit n = ExchSegment n).
CREATE TABLE dbo.Details (
    ClientType varchar(10) NULL,
    AppName varchar(100) NULL,
    AutoSpanReload bit NOT NULL DEFAULT 0,
    NoofScansAllowedEQ smallint NULL,
    NoofScansAllowedCOMM smallint NULL,
    CalcSpanDealerWise char(1) NULL,
    CalcSpanTMWise char(1) NULL,
    ReloadAllTrades char(1) NULL,
    ReloadAutoSpan char(1) NULL,
    withthreading char(1) NULL,
    SegAllowed int NOT NULL DEFAULT 0,
    BaseCapital money NULL,
    PublicIP varchar(50) NULL, IP varchar(50) NULL, TradePlusIP varchar(50) NULL, TradePlusDBName varchar(100) NULL
)
GO
INSERT INTO dbo.Details (ClientType, AppName, AutoSpanReload, NoofScansAllowedEQ, NoofScansAllowedCOMM, CalcSpanDealerWise, CalcSpanTMWise, ReloadAllTrades, ReloadAutoSpan, withthreading, SegAllowed,
    BaseCapital, PublicIP, IP, TradePlusIP, TradePlusDBName)
VALUES ('STD', 'Risk Server', 0, 10, 10, 'N', 'N', 'N', 'N', 'N', 32767, 10000000, '127.0.0.1', '127.0.0.1', '127.0.0.1', 'TradePlus')
GO
-- The one server user: login ADMIN, password ADMIN123 (the login form upper-cases both; its password box takes letters and
-- digits only). Rights: every menu tag but 9 (File > Database Process), so one tagged menu stays hidden.
INSERT INTO dbo.ServerUsers (LoginID, Pwd, UserName, Rights) VALUES ('ADMIN', 'ADMIN123', 'Administrator', '1|2|3|4|5|6|7|8|10|11|12|13|14|15|16|17|18|19|20|21|22|23|24|25|26|27|28|29|30|31|32|33|34|35|36|37|38|39|40|41|42|43|44|45|46|47|48|49|50|51|52|53|54|55|56|57|58|59|60|61|62|63|64|65|66|67|68|69|70|71|72|73|74|75|76|77|78|79|80|81|82|83|84|85|86|87|88|89|90|91|92|93|94|95|96|97|98|99|100|101|102|103|104|105|106|107|108|109|110|111|112|113|114|115|116|117|118|119|120|121|122|123|124|125|126|127|128|129|130|131|132|133|134|135|136|137|138|139|140|141|142|143|144|145|146|147|148|149|150|151|152|153|154|155|156|157|158|159|160|161|162|163|164|165|166|167|168|169|170|171|172|173|174|175|176|177|178|179|180|181|182|183|184|185|186|187|188|189|190')
GO

-- procs (menus, processes, settings, reports): the morning liquidation of the day end process (250 Proc_DER_MorningLiquidation
-- writes it, the limit requests update Payouts): each client's ledger, stock value, margin, payouts and shortfall.
IF OBJECT_ID('dbo.MorningLiquidation') IS NOT NULL DROP TABLE dbo.MorningLiquidation
GO
CREATE TABLE dbo.MorningLiquidation (
    ClientCode varchar(20) NOT NULL,
    LedBal float NOT NULL DEFAULT 0,
    HoldingValue float NOT NULL DEFAULT 0,
    Margin float NOT NULL DEFAULT 0,
    Payouts float NOT NULL DEFAULT 0,
    Shortfall float NOT NULL DEFAULT 0
)
GO
