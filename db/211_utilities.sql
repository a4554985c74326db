-- The utility requests (xHawkEyeServer mdlReq_Utilities; xHawkEyeDataLayer clsBusLogic.ArbitrageAndUtilityRequests, .AssetsAndCMS, .VouchersAndCTCL, clsBusLogic.PaymentsCircularsAndJournals): payment, circular, JV,
-- journal, asset, CMS and voucher entries that a branch makes and the head office accepts or rejects. The tables keep the
-- names and columns of the code's own SQL text (the lists and the accept/reject updates); dates are D2N numbers.
-- Loaded by the SQL Server stand-in (stubs/SqlServer) at start, in file-name order, batch by batch (GO).

IF OBJECT_ID('dbo.PaymentUtilityMaster') IS NOT NULL DROP TABLE dbo.PaymentUtilityMaster
GO
CREATE TABLE dbo.PaymentUtilityMaster (
    PUId bigint NOT NULL PRIMARY KEY,
    PUType varchar(100) NOT NULL
)
GO
INSERT INTO dbo.PaymentUtilityMaster (PUId, PUType) VALUES (1, 'Client Payout')
GO
INSERT INTO dbo.PaymentUtilityMaster (PUId, PUType) VALUES (2, 'Vendor Payment')
GO
IF OBJECT_ID('dbo.PaymentUtilityTransaction') IS NOT NULL DROP TABLE dbo.PaymentUtilityTransaction
GO
-- StatusId 0 pending, 1 accepted, 2 rejected (as in every *Transaction table below).
CREATE TABLE dbo.PaymentUtilityTransaction (
    PUSrNo bigint IDENTITY(1,1) NOT NULL PRIMARY KEY,
    PUId bigint NOT NULL,
    PartyName varchar(100) NULL,
    PUAmount money NULL,
    DtOfPayment bigint NULL,
    ReqBy varchar(20) NULL,
    StatusId int NOT NULL DEFAULT 0,
    ClearedBy varchar(20) NULL,
    ClearedOn bigint NULL,
    UpdatedOn bigint NULL
)
GO
IF OBJECT_ID('dbo.Util_ChqImg') IS NOT NULL DROP TABLE dbo.Util_ChqImg
GO
-- The cheque image of a payment request (iPSrno = PUSrNo).
CREATE TABLE dbo.Util_ChqImg (
    iPSrno bigint NOT NULL,
    ImgData image NULL
)
GO
IF OBJECT_ID('dbo.Util_CircularMaster') IS NOT NULL DROP TABLE dbo.Util_CircularMaster
GO
CREATE TABLE dbo.Util_CircularMaster (
    CUId bigint NOT NULL PRIMARY KEY,
    CUType varchar(100) NOT NULL
)
GO
INSERT INTO dbo.Util_CircularMaster (CUId, CUType) VALUES (1, 'Exchange Circular')
GO
INSERT INTO dbo.Util_CircularMaster (CUId, CUType) VALUES (2, 'Internal Circular')
GO
IF OBJECT_ID('dbo.Util_CircularTransaction') IS NOT NULL DROP TABLE dbo.Util_CircularTransaction
GO
CREATE TABLE dbo.Util_CircularTransaction (
    CUSrNo bigint IDENTITY(1,1) NOT NULL PRIMARY KEY,
    CUId bigint NOT NULL,
    CUTitle varchar(200) NULL,
    CUDetails varchar(4000) NULL,
    ReqBy varchar(20) NULL,
    ReqOn bigint NULL,
    UpldFileName varchar(300) NULL,
    UpdatedOn bigint NULL
)
GO
IF OBJECT_ID('dbo.Util_ReasonMaster') IS NOT NULL DROP TABLE dbo.Util_ReasonMaster
GO
CREATE TABLE dbo.Util_ReasonMaster (
    ReasonId int NOT NULL PRIMARY KEY,
    ReasonDesc varchar(100) NOT NULL
)
GO
INSERT INTO dbo.Util_ReasonMaster (ReasonId, ReasonDesc) VALUES (1, 'Interest reversal')
GO
INSERT INTO dbo.Util_ReasonMaster (ReasonId, ReasonDesc) VALUES (2, 'Brokerage reversal')
GO
IF OBJECT_ID('dbo.Util_JVTransaction') IS NOT NULL DROP TABLE dbo.Util_JVTransaction
GO
CREATE TABLE dbo.Util_JVTransaction (
    JVSrNo bigint IDENTITY(1,1) NOT NULL PRIMARY KEY,
    ClientCode varchar(20) NOT NULL,
    DtOfPayment bigint NULL,
    JVAmount money NULL,
    JVRemarks varchar(500) NULL,
    ReasonId int NULL,
    CreditFrom bigint NULL,
    CreditTo bigint NULL,
    ReqBy varchar(20) NULL,
    StatusId int NOT NULL DEFAULT 0,
    ClearedBy varchar(20) NULL,
    ClearedOn bigint NULL,
    UpdatedOn bigint NULL
)
GO
IF OBJECT_ID('dbo.Util_JournalTransaction') IS NOT NULL DROP TABLE dbo.Util_JournalTransaction
GO
CREATE TABLE dbo.Util_JournalTransaction (
    JSrNo bigint IDENTITY(1,1) NOT NULL PRIMARY KEY,
    CrClient varchar(20) NULL,
    DbClient varchar(20) NULL,
    DtJournal bigint NULL,
    JAmount money NULL,
    JRemarks varchar(500) NULL,
    ReqBy varchar(20) NULL,
    StatusId int NOT NULL DEFAULT 0,
    ClearedBy varchar(20) NULL,
    ClearedOn bigint NULL,
    UpdatedOn bigint NULL
)
GO
IF OBJECT_ID('dbo.Util_GroupMaster') IS NOT NULL DROP TABLE dbo.Util_GroupMaster
GO
-- Asset groups; a sub-group names its group in ParentGrp (0 for a group).
CREATE TABLE dbo.Util_GroupMaster (
    GrpId int NOT NULL PRIMARY KEY,
    GrpName varchar(100) NOT NULL,
    ParentGrp int NOT NULL DEFAULT 0
)
GO
INSERT INTO dbo.Util_GroupMaster (GrpId, GrpName, ParentGrp) VALUES (1, 'Computers', 0)
GO
INSERT INTO dbo.Util_GroupMaster (GrpId, GrpName, ParentGrp) VALUES (2, 'Desktop', 1)
GO
IF OBJECT_ID('dbo.Util_ConditionMaster') IS NOT NULL DROP TABLE dbo.Util_ConditionMaster
GO
CREATE TABLE dbo.Util_ConditionMaster (
    CondId int NOT NULL PRIMARY KEY,
    Condition varchar(100) NOT NULL
)
GO
INSERT INTO dbo.Util_ConditionMaster (CondId, Condition) VALUES (1, 'New')
GO
INSERT INTO dbo.Util_ConditionMaster (CondId, Condition) VALUES (2, 'Used')
GO
IF OBJECT_ID('dbo.Util_AssetTransaction') IS NOT NULL DROP TABLE dbo.Util_AssetTransaction
GO
CREATE TABLE dbo.Util_AssetTransaction (
    AssetId int NOT NULL PRIMARY KEY,
    GrpId int NULL,
    SubGrpId int NULL,
    Descriptn varchar(500) NULL,
    Supplier varchar(100) NULL,
    Make varchar(100) NULL,
    Qty int NULL,
    Model varchar(100) NULL,
    MfrSerialNo varchar(100) NULL,
    CondId int NULL,
    Location varchar(100) NULL,
    PurchasedOn bigint NULL,
    BillNo int NULL,
    Notes varchar(500) NULL,
    WarrDesc varchar(200) NULL,
    WarrExp bigint NULL,
    Branch varchar(15) NULL,
    EnteredBy varchar(20) NULL,
    StatusId int NOT NULL DEFAULT 0,
    Checkedby varchar(20) NULL,
    Checkedon bigint NULL,
    UpdatedOn bigint NULL
)
GO
IF OBJECT_ID('dbo.Util_CMStransaction') IS NOT NULL DROP TABLE dbo.Util_CMStransaction
GO
CREATE TABLE dbo.Util_CMStransaction (
    CMSSrNo bigint IDENTITY(1,1) NOT NULL PRIMARY KEY,
    CMSBal bigint NULL,
    CMSAmount bigint NULL,
    BranchId varchar(15) NULL,
    ReqBy varchar(20) NULL,
    ReqOn bigint NULL,
    StatusId int NOT NULL DEFAULT 0,
    ClearedBy varchar(20) NULL,
    ClearedOn bigint NULL,
    UpdatedOn bigint NULL
)
GO
IF OBJECT_ID('dbo.Util_VoucherTransaction') IS NOT NULL DROP TABLE dbo.Util_VoucherTransaction
GO
CREATE TABLE dbo.Util_VoucherTransaction (
    VoucherNo varchar(30) NOT NULL PRIMARY KEY,
    DebitAmt money NULL,
    Expenditure int NULL,
    AccType int NULL,
    Remarks varchar(500) NULL,
    EmpCode varchar(20) NULL,
    Enteredby varchar(20) NULL,
    EnteredOn bigint NULL,
    BranchId varchar(15) NULL,
    StatusId int NOT NULL DEFAULT 0,
    CheckedBy varchar(20) NULL,
    CheckedOn bigint NULL,
    UpdatedOn bigint NULL
)
GO

IF OBJECT_ID('dbo.Proc_Util_SavePayReq') IS NOT NULL DROP PROCEDURE dbo.Proc_Util_SavePayReq
GO
-- clsBusLogic.ArbitrageAndUtilityRequests SavePaymentReq, clsBusLogic.PaymentsCircularsAndJournals SavePaymentRequestwithChq (the cheque image is saved under iPSrNo).
CREATE PROCEDURE dbo.Proc_Util_SavePayReq
    @PUId bigint, @PartyName varchar(100), @PUAmount money, @DtOfPayment bigint, @ReqBy varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.PaymentUtilityTransaction (PUId, PartyName, PUAmount, DtOfPayment, ReqBy, StatusId, UpdatedOn)
    VALUES (@PUId, @PartyName, @PUAmount, @DtOfPayment, @ReqBy, 0, DATEDIFF(second, '1980-01-01', GETDATE()))
    SELECT SCOPE_IDENTITY() AS iPSrNo
END
GO
IF OBJECT_ID('dbo.Proc_Util_SaveCirUpload') IS NOT NULL DROP PROCEDURE dbo.Proc_Util_SaveCirUpload
GO
-- clsBusLogic.PaymentsCircularsAndJournals SaveCircularUpload: saves a circular; its file is kept under CUSrNo.
CREATE PROCEDURE dbo.Proc_Util_SaveCirUpload
    @CUId bigint, @CUTitle varchar(200), @CUDetails varchar(4000), @ReqBy varchar(20), @FileName varchar(300)
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.Util_CircularTransaction (CUId, CUTitle, CUDetails, ReqBy, ReqOn, UpldFileName, UpdatedOn)
    VALUES (@CUId, @CUTitle, @CUDetails, @ReqBy, DATEDIFF(second, '1980-01-01', GETDATE()), @FileName, DATEDIFF(second, '1980-01-01', GETDATE()))
    SELECT SCOPE_IDENTITY() AS CUSrNo
END
GO
IF OBJECT_ID('dbo.Proc_Util_SaveJVEntry') IS NOT NULL DROP PROCEDURE dbo.Proc_Util_SaveJVEntry
GO
-- clsBusLogic.PaymentsCircularsAndJournals SaveJVEntry.
CREATE PROCEDURE dbo.Proc_Util_SaveJVEntry
    @clientCode varchar(20), @DtOfPayment bigint, @JVAmount money, @Remarks varchar(500), @Reason smallint,
    @DtCreditFrom bigint, @DtCreditTo bigint, @ReqBy varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.Util_JVTransaction (ClientCode, DtOfPayment, JVAmount, JVRemarks, ReasonId, CreditFrom, CreditTo, ReqBy, StatusId, UpdatedOn)
    VALUES (@clientCode, @DtOfPayment, @JVAmount, @Remarks, @Reason, @DtCreditFrom, @DtCreditTo, @ReqBy, 0, DATEDIFF(second, '1980-01-01', GETDATE()))
END
GO
IF OBJECT_ID('dbo.Proc_Util_SaveJournal') IS NOT NULL DROP PROCEDURE dbo.Proc_Util_SaveJournal
GO
-- clsBusLogic.PaymentsCircularsAndJournals SaveJournal.
CREATE PROCEDURE dbo.Proc_Util_SaveJournal
    @CrClient varchar(20), @DbClient varchar(20), @DtJournal bigint, @JAmount money, @JRemarks varchar(500), @ReqBy varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.Util_JournalTransaction (CrClient, DbClient, DtJournal, JAmount, JRemarks, ReqBy, StatusId, UpdatedOn)
    VALUES (@CrClient, @DbClient, @DtJournal, @JAmount, @JRemarks, @ReqBy, 0, DATEDIFF(second, '1980-01-01', GETDATE()))
END
GO
IF OBJECT_ID('dbo.Proc_Util_SaveAsset') IS NOT NULL DROP PROCEDURE dbo.Proc_Util_SaveAsset
GO
-- clsBusLogic.AssetsAndCMS SaveAsset: a new asset (@AssetId '' or 0) gets the next number, a known one is updated and set pending
-- again; answers with the asset's number and Msg.
CREATE PROCEDURE dbo.Proc_Util_SaveAsset
    @AssetId varchar(20), @GrpId varchar(10), @SubGrpId varchar(10), @Descriptn varchar(500), @Supplier varchar(100),
    @Make varchar(100), @Qty int, @Model varchar(100), @MfrSerialNo varchar(100), @CondId varchar(10), @Location varchar(100),
    @PurchasedOn bigint, @BillNo int, @Notes varchar(500), @WarrDesc varchar(200), @WarrExp bigint, @Branch varchar(15),
    @EnteredBy varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @iAssetId int
    SET @iAssetId = CASE WHEN ISNUMERIC(@AssetId) = 1 THEN CAST(@AssetId AS int) ELSE 0 END
    IF @iAssetId = 0
        SELECT @iAssetId = ISNULL(MAX(AssetId), 0) + 1 FROM dbo.Util_AssetTransaction
    DELETE FROM dbo.Util_AssetTransaction WHERE AssetId = @iAssetId
    INSERT INTO dbo.Util_AssetTransaction (AssetId, GrpId, SubGrpId, Descriptn, Supplier, Make, Qty, Model, MfrSerialNo, CondId,
        Location, PurchasedOn, BillNo, Notes, WarrDesc, WarrExp, Branch, EnteredBy, StatusId, UpdatedOn)
    VALUES (@iAssetId, @GrpId, @SubGrpId, @Descriptn, @Supplier, @Make, @Qty, @Model, @MfrSerialNo, @CondId,
        @Location, @PurchasedOn, @BillNo, @Notes, @WarrDesc, @WarrExp, @Branch, @EnteredBy, 0, DATEDIFF(second, '1980-01-01', GETDATE()))
    SELECT @iAssetId AS AssetId, 'Asset ' + CAST(@iAssetId AS varchar(10)) + ' Saved Successfully' AS Msg
END
GO
IF OBJECT_ID('dbo.Proc_Util_SaveCMSReq') IS NOT NULL DROP PROCEDURE dbo.Proc_Util_SaveCMSReq
GO
-- clsBusLogic.AssetsAndCMS CMSSaveReq.
CREATE PROCEDURE dbo.Proc_Util_SaveCMSReq
    @CMSBal bigint, @CMSAmount bigint, @BranchId varchar(15), @ReqBy varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.Util_CMStransaction (CMSBal, CMSAmount, BranchId, ReqBy, ReqOn, StatusId, UpdatedOn)
    VALUES (@CMSBal, @CMSAmount, @BranchId, @ReqBy, DATEDIFF(second, '1980-01-01', GETDATE()), 0, DATEDIFF(second, '1980-01-01', GETDATE()))
END
GO
IF OBJECT_ID('dbo.PROC_NEXTVOUCHERNO') IS NOT NULL DROP PROCEDURE dbo.PROC_NEXTVOUCHERNO
GO
-- clsBusLogic.VouchersAndCTCL GetNextVchr: the branch's next voucher number, "<branch>/<n>".
CREATE PROCEDURE dbo.PROC_NEXTVOUCHERNO
    @Branch varchar(15)
AS
BEGIN
    SET NOCOUNT ON
    SELECT @Branch + '/' + CAST(COUNT(*) + 1 AS varchar(10)) AS VoucherNo
    FROM dbo.Util_VoucherTransaction WITH (NOLOCK) WHERE BranchId = @Branch
END
GO
IF OBJECT_ID('dbo.Proc_Util_SaveVoucher') IS NOT NULL DROP PROCEDURE dbo.Proc_Util_SaveVoucher
GO
-- clsBusLogic.VouchersAndCTCL SaveVoucher.
CREATE PROCEDURE dbo.Proc_Util_SaveVoucher
    @VoucherNo varchar(30), @Amount money, @ExpendId int, @AccTypeId int, @Remarks varchar(500), @EmpCd varchar(20),
    @Enteredby varchar(20), @BranchId varchar(15), @StatusId smallint
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.Util_VoucherTransaction WHERE VoucherNo = @VoucherNo
    INSERT INTO dbo.Util_VoucherTransaction (VoucherNo, DebitAmt, Expenditure, AccType, Remarks, EmpCode, Enteredby, EnteredOn, BranchId, StatusId, UpdatedOn)
    VALUES (@VoucherNo, @Amount, @ExpendId, @AccTypeId, @Remarks, @EmpCd, @Enteredby, DATEDIFF(second, '1980-01-01', GETDATE()), @BranchId, @StatusId,
            DATEDIFF(second, '1980-01-01', GETDATE()))
END
GO
IF OBJECT_ID('dbo.Proc_Util_ChqImage') IS NOT NULL DROP PROCEDURE dbo.Proc_Util_ChqImage
GO
-- clsBusLogic.PaymentsCircularsAndJournals SaveImage2DB (a payment request with its cheque, SUTIL_SAVEREQUESTWITHCHQ): keeps the cheque image
-- of the request (@ReqId = PUSrNo); Util_GetchqImg reads it back.
CREATE PROCEDURE dbo.Proc_Util_ChqImage
    @ReqId bigint, @Image image
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.Util_ChqImg WHERE iPSrno = @ReqId
    INSERT INTO dbo.Util_ChqImg (iPSrno, ImgData) VALUES (@ReqId, @Image)
END
GO

-- ===== The statuses and required fields of the utility screens (clsBusLogic.AssetsAndCMS Util_GetStatus, GetFields) =====
IF OBJECT_ID('dbo.Util_StatusMaster') IS NOT NULL DROP TABLE dbo.Util_StatusMaster
GO
-- The StatusId of every *Transaction table above: its name (Status) and, for the vouchers, its description (StatusDesc).
CREATE TABLE dbo.Util_StatusMaster (
    StatusId int NOT NULL PRIMARY KEY,
    Status varchar(50) NOT NULL,
    StatusDesc varchar(100) NULL
)
GO
INSERT INTO dbo.Util_StatusMaster (StatusId, Status, StatusDesc) VALUES (0, 'Pending', 'Pending'), (1, 'Accepted', 'Accepted'), (2, 'Rejected', 'Rejected')
GO
IF OBJECT_ID('dbo.Util_ReqFields') IS NOT NULL DROP TABLE dbo.Util_ReqFields
GO
-- The fields of the utility forms (FieldId, the client's numbering) and whether each must be filled (IsReq 1);
-- set by the broker (Util_GetReqdFields sends them).
CREATE TABLE dbo.Util_ReqFields (
    FieldId int NOT NULL PRIMARY KEY,
    IsReq bit NOT NULL DEFAULT 0
)
GO
