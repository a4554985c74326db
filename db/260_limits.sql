-- The limit, withdrawal (payout) and cheque calls of the data layer (xHawkEyeDataLayer clsLimit*, clsUser; public calls that
-- clsBusLogic inherits): a client's limit request paid by cheque, DD or net transfer, its approvals by the branch (status 2),
-- RMS (5, 6) and accounts (7, 8, 9, 17), the LD files, the limit release requests, and the withdrawal (payout) requests with
-- their processing. The tables keep the names and columns of the code's own SQL text; dates are D2N numbers (seconds from
-- 1980-01-01, dbo.dton / dbo.ntod).
-- Loaded by the SQL Server stand-in (stubs/SqlServer) at start, in file-name order, batch by batch (GO).

IF OBJECT_ID('dbo.LimitRequest') IS NOT NULL DROP TABLE dbo.LimitRequest
GO
-- One row per request (clsUser SaveLimitRequest; ReqId is MAX+1, SrNo the row's own number). Its steps and their status
-- stand in LimitRequestTransaction alone (the code's joins name Status and UpdatedOn bare); Approved, ApprovedBy, Remark and
-- HORemark are what the branch's and the accounts' rejections (LimitRejection, ACCReject) write.
CREATE TABLE dbo.LimitRequest (
    SrNo int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    ReqId int NOT NULL,
    Segment varchar(10) NULL,
    ProductType varchar(10) NULL,
    BranchId varchar(20) NULL,
    CustomerId varchar(20) NULL,
    ReqDateTime bigint NULL,
    ClientName varchar(100) NULL,
    RequestedBy varchar(20) NULL,
    isDeleted varchar(5) NOT NULL DEFAULT 'false',
    Approved varchar(10) NULL,
    ApprovedBy varchar(20) NULL,
    Remark varchar(100) NULL,
    HORemark varchar(100) NULL
)
GO
IF OBJECT_ID('dbo.LimitRequestPaymentDetails') IS NOT NULL DROP TABLE dbo.LimitRequestPaymentDetails
GO
-- The payment of a request (cheque, DD or net transfer), as SaveLimitRequest inserts it and LimitUpdateAcc updates it.
CREATE TABLE dbo.LimitRequestPaymentDetails (
    SrNo int NOT NULL,
    ReqId int NOT NULL,
    Comp_Bank_Name varchar(50) NULL,
    Comp_Bank_AcNo varchar(30) NULL,
    PaymentMode varchar(20) NULL,
    IsNewAc varchar(5) NULL,
    Client_Bank_Name varchar(50) NULL,
    ClientBankAccNo varchar(30) NULL,
    DepositDate bigint NULL,
    MicrNo varchar(20) NULL,
    ChqRefNo varchar(20) NULL,
    Remarks varchar(100) NULL,
    Chq_Date bigint NULL,
    ReqAmt float NOT NULL DEFAULT 0,
    DepositMode varchar(20) NULL
)
GO
IF OBJECT_ID('dbo.LimitRequestTransaction') IS NOT NULL DROP TABLE dbo.LimitRequestTransaction
GO
-- Every step of a request: Status is a LimitStatusMaster code, Amt its amount, UpdatedBy the login, UpdatedOn a D2N time.
-- The code inserts VALUES(...) of these eight columns in this order.
CREATE TABLE dbo.LimitRequestTransaction (
    SrNo int NOT NULL,
    ReqId int NOT NULL,
    Status int NOT NULL,
    Amt float NOT NULL DEFAULT 0,
    UpdatedBy varchar(20) NULL,
    UpdatedOn bigint NOT NULL,
    TypeofUser varchar(5) NULL DEFAULT 'X',
    iReRequested int NOT NULL DEFAULT 0
)
GO
IF OBJECT_ID('dbo.LimitStatusMaster') IS NOT NULL DROP TABLE dbo.LimitStatusMaster
GO
-- The status codes the code writes to LimitRequestTransaction: 1 request (SaveLimitRequest), 2 branch approval
-- (LimitApproval), 5 RMS approval (LimitUpdateRMS), 6 RMS rejection (RMSUnCheck), 7/8/9 accounts' updated, bounced and
-- rejected (LimitUpdateAcc, BUStatus), 10 and 14 put in an LD / extra LD file (getLDFileData, getEXLDFileData), 11 deleted
-- (DELREJBOUNREQ), 17 verified by accounts (LimitUpdateAcc; clsLimit.AccountsLimitRequestsOld shows it as IN PROCESS).
CREATE TABLE dbo.LimitStatusMaster (
    StatusCode int NOT NULL PRIMARY KEY,
    StatusDesc varchar(50) NOT NULL
)
GO
INSERT INTO dbo.LimitStatusMaster (StatusCode, StatusDesc) VALUES (1, 'IN PROCESS')
INSERT INTO dbo.LimitStatusMaster (StatusCode, StatusDesc) VALUES (2, 'APPROVED')
INSERT INTO dbo.LimitStatusMaster (StatusCode, StatusDesc) VALUES (5, 'RMS APPROVED')
INSERT INTO dbo.LimitStatusMaster (StatusCode, StatusDesc) VALUES (6, 'RMS REJECTED')
INSERT INTO dbo.LimitStatusMaster (StatusCode, StatusDesc) VALUES (7, 'UPDATED')
INSERT INTO dbo.LimitStatusMaster (StatusCode, StatusDesc) VALUES (8, 'BOUNCED')
INSERT INTO dbo.LimitStatusMaster (StatusCode, StatusDesc) VALUES (9, 'REJECTED')
INSERT INTO dbo.LimitStatusMaster (StatusCode, StatusDesc) VALUES (10, 'LD GENERATED')
INSERT INTO dbo.LimitStatusMaster (StatusCode, StatusDesc) VALUES (11, 'DELETED')
INSERT INTO dbo.LimitStatusMaster (StatusCode, StatusDesc) VALUES (14, 'EXLD GENERATED')
INSERT INTO dbo.LimitStatusMaster (StatusCode, StatusDesc) VALUES (17, 'ACC VERIFIED')
GO
IF OBJECT_ID('dbo.ChequeImageDetails') IS NOT NULL DROP TABLE dbo.ChequeImageDetails
GO
-- The scanned cheque of a request (Proc_ChqImage writes it, GetChequeImage / GetCheques4Update read it).
CREATE TABLE dbo.ChequeImageDetails (
    ReqId int NOT NULL,
    ChqImg image NULL
)
GO
IF OBJECT_ID('dbo.EntityLimits') IS NOT NULL DROP TABLE dbo.EntityLimits
GO
-- How much an approver (entity or login) may approve (BULIMIT's upload; LimitApproval sums Amount).
CREATE TABLE dbo.EntityLimits (
    EntityId varchar(20) NOT NULL,
    Amount float NOT NULL DEFAULT 0
)
GO
IF OBJECT_ID('dbo.EntityLimitsUpload') IS NOT NULL DROP TABLE dbo.EntityLimitsUpload
GO
-- BULIMIT's bulk load (by position: EntityId, Amount); Proc_EntityLimitsUploadUploadNew moves it into EntityLimits.
CREATE TABLE dbo.EntityLimitsUpload (
    EntityId varchar(20) NOT NULL,
    Amount float NULL
)
GO
IF OBJECT_ID('dbo.DPExtraCharges') IS NOT NULL DROP TABLE dbo.DPExtraCharges
GO
-- The DP extra charges of each client (BUDPExChg truncates and fills it).
CREATE TABLE dbo.DPExtraCharges (
    ClientCode varchar(20) NOT NULL,
    Total float NOT NULL DEFAULT 0
)
GO
IF OBJECT_ID('dbo.CommoditiesLED') IS NOT NULL DROP TABLE dbo.CommoditiesLED
GO
-- The commodity ledger balance of each client (UploadCMLED truncates and fills it; FetchMarginCM reads LedBal).
CREATE TABLE dbo.CommoditiesLED (
    ClientCode varchar(20) NOT NULL,
    ClientName varchar(100) NULL,
    LedBal float NOT NULL DEFAULT 0
)
GO
IF OBJECT_ID('dbo.CompanyBankMaster') IS NOT NULL DROP TABLE dbo.CompanyBankMaster
GO
-- The broker's own bank accounts that clients pay into, per business (Type EQUITY, COMMODITY or Both; GETBANKNAMES);
-- LDCode is the account's code in the LD file (getLDFileData joins Comp_Bank_AcNo = AccountNumber). Nothing writes it.
CREATE TABLE dbo.CompanyBankMaster (
    [Bank Name] varchar(50) NOT NULL,
    [Type] varchar(10) NOT NULL,
    AccountNumber varchar(30) NOT NULL,
    LDCode varchar(10) NULL
)
GO
INSERT INTO dbo.CompanyBankMaster ([Bank Name], [Type], AccountNumber, LDCode) VALUES ('HDFC BANK', 'EQUITY', '00011001', 'HDFCE')
INSERT INTO dbo.CompanyBankMaster ([Bank Name], [Type], AccountNumber, LDCode) VALUES ('HDFC BANK', 'COMMODITY', '00011002', 'HDFCC')
INSERT INTO dbo.CompanyBankMaster ([Bank Name], [Type], AccountNumber, LDCode) VALUES ('HDFC BANK', 'Both', '00011001', 'HDFCE')
GO
IF OBJECT_ID('dbo.BrokerBankDetails') IS NOT NULL DROP TABLE dbo.BrokerBankDetails
GO
-- The broker's accounts that payouts are paid from (GetBrokerBankAccDetails lists them). Nothing writes it.
CREATE TABLE dbo.BrokerBankDetails (
    BankName varchar(50) NOT NULL,
    BankAccNo varchar(30) NOT NULL,
    Segment varchar(10) NULL
)
GO
INSERT INTO dbo.BrokerBankDetails (BankName, BankAccNo, Segment) VALUES ('HDFC BANK', '00011001', 'E')
INSERT INTO dbo.BrokerBankDetails (BankName, BankAccNo, Segment) VALUES ('HDFC BANK', '00011002', 'C')
GO
IF OBJECT_ID('dbo.BankMaster') IS NOT NULL DROP TABLE dbo.BankMaster
GO
-- The banks a client may pay from (FetchBankNames4rmMaster); BankCode is the bank's code in the LD file. Nothing writes it.
CREATE TABLE dbo.BankMaster (
    BankName varchar(50) NOT NULL PRIMARY KEY,
    BankCode varchar(10) NULL
)
GO
INSERT INTO dbo.BankMaster (BankName, BankCode) VALUES ('HDFC BANK', 'HDFC')
INSERT INTO dbo.BankMaster (BankName, BankCode) VALUES ('ICICI BANK', 'ICIC')
INSERT INTO dbo.BankMaster (BankName, BankCode) VALUES ('STATE BANK OF INDIA', 'SBIN')
GO
IF OBJECT_ID('dbo.BusinessMaster') IS NOT NULL DROP TABLE dbo.BusinessMaster
GO
-- The segments a limit or payout is asked for (GETSEGMENTLMT): E equity, C commodity, the codes getCASHWD and PROCESSPAYOUTS
-- compare. Nothing writes it.
CREATE TABLE dbo.BusinessMaster (
    Segment varchar(10) NOT NULL PRIMARY KEY,
    SegmentName varchar(50) NOT NULL
)
GO
INSERT INTO dbo.BusinessMaster (Segment, SegmentName) VALUES ('E', 'EQUITY')
INSERT INTO dbo.BusinessMaster (Segment, SegmentName) VALUES ('C', 'COMMODITY')
GO
IF OBJECT_ID('dbo.ProductMaster') IS NOT NULL DROP TABLE dbo.ProductMaster
GO
-- The products a limit is asked for (FetchProductList lists the Active ones; LimitRequest.ProductType). Nothing writes it.
CREATE TABLE dbo.ProductMaster (
    ProductCode varchar(10) NOT NULL PRIMARY KEY,
    ProductName varchar(50) NOT NULL,
    Active int NOT NULL DEFAULT 1
)
GO
INSERT INTO dbo.ProductMaster (ProductCode, ProductName, Active) VALUES ('CASH', 'Cash', 1)
INSERT INTO dbo.ProductMaster (ProductCode, ProductName, Active) VALUES ('FNO', 'Futures and Options', 1)
INSERT INTO dbo.ProductMaster (ProductCode, ProductName, Active) VALUES ('COMM', 'Commodity', 1)
GO
IF OBJECT_ID('dbo.LIMITRELEASEREQUESTS') IS NOT NULL DROP TABLE dbo.LIMITRELEASEREQUESTS
GO
-- An approver's request to free the limit it gave (LIMITRELEASEREQ inserts VALUES of these seven columns in this order);
-- isFreed 0 pending, 1 released, 2 refused (Proc_ReleaseLimits).
CREATE TABLE dbo.LIMITRELEASEREQUESTS (
    ReqId int NOT NULL,
    RequestBy varchar(20) NOT NULL,
    ClientCode varchar(20) NOT NULL,
    BranchCode varchar(20) NULL,
    LimitAmount float NOT NULL DEFAULT 0,
    BlockedAmount float NOT NULL DEFAULT 0,
    isFreed int NOT NULL DEFAULT 0
)
GO
IF OBJECT_ID('dbo.WithDrawalRequest') IS NOT NULL DROP TABLE dbo.WithDrawalRequest
GO
-- A client's payout request (clsUser SaveWithDrawal / UpdateWithDrawal) and its processing: PROCESSPAYOUTS approves or
-- rejects it (Status, ApprovedAmount, ProcessedDate, isProcessed), POUTUPD marks it fetched, POUTCOURUPLD fills the
-- courier's PODNO and Vendor, Proc_UpdatePayoutRemarks its Remarks. The flags hold 'True' / 'False' as the code compares them.
CREATE TABLE dbo.WithDrawalRequest (
    ReqId int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    CustomerId varchar(20) NOT NULL,
    ClientName varchar(100) NULL,
    BranchId varchar(20) NULL,
    Segment varchar(10) NULL,
    LedBal float NOT NULL DEFAULT 0,
    NetMargin float NOT NULL DEFAULT 0,
    WithDrawalAmount float NOT NULL DEFAULT 0,
    ApprovedAmount float NOT NULL DEFAULT 0,
    PaymentOption varchar(20) NULL,
    BankName varchar(50) NULL,
    BankAccNo varchar(30) NULL,
    Remark varchar(100) NULL,
    Remarks varchar(100) NULL,
    Status varchar(20) NOT NULL DEFAULT 'IN PROCESS',
    RequestedBy varchar(20) NULL,
    ReqDate bigint NULL,
    ProcessDate bigint NULL,
    ProcessedDate bigint NULL,
    TimeofLastRequisition bigint NULL,
    isProcessed varchar(5) NOT NULL DEFAULT 'False',
    isModify varchar(5) NOT NULL DEFAULT 'False',
    isFetched4Updation varchar(5) NOT NULL DEFAULT 'False',
    PODNO varchar(30) NOT NULL DEFAULT '',
    Vendor varchar(50) NOT NULL DEFAULT ''
)
GO
IF OBJECT_ID('dbo.TempPayouts') IS NOT NULL DROP TABLE dbo.TempPayouts
GO
-- The trial run of the payouts (PROCESSPAYOUTSRPT truncates it and inserts SELECTs of these nine columns in this order;
-- PROCESSPAYOUTS sets Status APPROVED / REJECTED; FetchDataPOUT2B lists the rest).
CREATE TABLE dbo.TempPayouts (
    ReqId int NOT NULL,
    BranchId varchar(20) NULL,
    ClientCode varchar(20) NOT NULL,
    ClientName varchar(100) NULL,
    Amount float NOT NULL DEFAULT 0,
    ReqDate bigint NULL,
    Status varchar(20) NULL,
    ProcessDate bigint NULL,
    Segment varchar(10) NULL
)
GO

IF OBJECT_ID('dbo.GETMAX') IS NOT NULL DROP FUNCTION dbo.GETMAX
GO
-- The largest of three amounts (the limit searches of clsLimit.BMLimitRequests, .RMLimitRequests, .AccountsLimitRequestsOld and .AccountsLimitRequests: DBO.GETMAX(ACCUPD,ACCBOU,ACCREJ)).
CREATE FUNCTION dbo.GETMAX (@a float, @b float, @c float)
RETURNS float
AS
BEGIN
    RETURN CASE WHEN @a >= @b AND @a >= @c THEN @a WHEN @b >= @c THEN @b ELSE @c END
END
GO
IF OBJECT_ID('dbo.LimitRequestList') IS NOT NULL DROP VIEW dbo.LimitRequestList
GO
-- Each limit request with its payment, its latest step (the highest status of its newest transactions; the accounts'
-- verification, 17, which LimitUpdateAcc writes beside their update in the same second, only where it stands alone) and
-- that step's description, and the branch's and RMS's approved amounts: the rows the limit searches and lists return.
CREATE VIEW dbo.LimitRequestList AS
SELECT LR.ReqId, LR.Segment, LR.ProductType, LR.BranchId, LR.CustomerId, LR.ClientName, LR.ReqDateTime, LR.RequestedBy,
       LP.PaymentMode, LP.Comp_Bank_Name, LP.Comp_Bank_AcNo, LP.Client_Bank_Name, LP.ClientBankAccNo, LP.MicrNo, LP.ChqRefNo,
       LP.Chq_Date, LP.DepositDate, LP.DepositMode, LP.Remarks, LP.ReqAmt,
       S.Status, LSM.StatusDesc,
       (SELECT ISNULL(SUM(A.Amt), 0) FROM dbo.LimitRequestTransaction A WHERE A.ReqId = LR.ReqId AND A.Status = 2) AS BMAPP,
       (SELECT ISNULL(SUM(A.Amt), 0) FROM dbo.LimitRequestTransaction A WHERE A.ReqId = LR.ReqId AND A.Status = 5) AS RMSAPP
FROM dbo.LimitRequest LR
JOIN dbo.LimitRequestPaymentDetails LP ON LP.ReqId = LR.ReqId
JOIN (SELECT T.ReqId, ISNULL(MAX(NULLIF(T.Status, 17)), 17) AS Status FROM dbo.LimitRequestTransaction T
      WHERE T.UpdatedOn = (SELECT MAX(I.UpdatedOn) FROM dbo.LimitRequestTransaction I WHERE I.ReqId = T.ReqId)
      GROUP BY T.ReqId) S ON S.ReqId = LR.ReqId
JOIN dbo.LimitStatusMaster LSM ON LSM.StatusCode = S.Status
GO

IF OBJECT_ID('dbo.Proc_ChqImage') IS NOT NULL DROP PROCEDURE dbo.Proc_ChqImage
GO
-- clsUser SaveImage2DB (SaveLimitRequest): the cheque image of a request.
CREATE PROCEDURE dbo.Proc_ChqImage
    @ReqId bigint, @Image image
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.ChequeImageDetails WHERE ReqId = @ReqId
    INSERT INTO dbo.ChequeImageDetails (ReqId, ChqImg) VALUES (@ReqId, @Image)
END
GO
IF OBJECT_ID('dbo.Proc_LimitDetailsDisp') IS NOT NULL DROP PROCEDURE dbo.Proc_LimitDetailsDisp
GO
-- clsUser LimitApproval (reads Rows(1)(1), what the approver has approved), clsLimit FETCHLIMITDETAILSDISP: the approver's
-- limit, what it has approved (status 2) less what was released, and what is left.
CREATE PROCEDURE dbo.Proc_LimitDetailsDisp
    @EntityId varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @Limit float, @Approved float
    SELECT @Limit = ISNULL(SUM(Amount), 0) FROM dbo.EntityLimits WHERE EntityId = @EntityId
    SELECT @Approved = ISNULL(SUM(Amt), 0) FROM dbo.LimitRequestTransaction WHERE UpdatedBy = @EntityId AND Status = 2
    SELECT @Approved = @Approved - ISNULL(SUM(LimitAmount), 0) FROM dbo.LIMITRELEASEREQUESTS WHERE RequestBy = @EntityId AND isFreed = 1
    SELECT 'Limit' AS Particulars, @Limit AS Amount
    UNION ALL SELECT 'Approved', @Approved
    UNION ALL SELECT 'Available', @Limit - @Approved
END
GO
IF OBJECT_ID('dbo.Proc_GetLimits4Approval') IS NOT NULL DROP PROCEDURE dbo.Proc_GetLimits4Approval
GO
-- clsUser ViewLimitRequest (login only), GetLimitData (login and branch): the requests of the login's clients that wait for
-- the branch's approval (latest step 1), of one branch when a branch is given.
CREATE PROCEDURE dbo.Proc_GetLimits4Approval
    @LoginId varchar(20), @BranchId varchar(20) = ''
AS
BEGIN
    SET NOCOUNT ON
    SELECT L.* FROM dbo.LimitRequestList L
    WHERE L.Status = 1 AND L.CustomerId IN (SELECT ClientCode FROM dbo.LoginClients WHERE LoginID = @LoginId)
      AND (ISNULL(@BranchId, '') IN ('', '@') OR L.BranchId = @BranchId)
    ORDER BY L.ReqId
END
GO
IF OBJECT_ID('dbo.Proc_GETREJBOUNREQ') IS NOT NULL DROP PROCEDURE dbo.Proc_GETREJBOUNREQ
GO
-- clsUser GETREJBOUNREQ: the login's requests that RMS rejected or accounts bounced or rejected (latest step 6, 8 or 9), for
-- the branch to delete (DELREJBOUNREQ) or ask again.
CREATE PROCEDURE dbo.Proc_GETREJBOUNREQ
    @LoginId varchar(20), @BranchId varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT L.* FROM dbo.LimitRequestList L
    WHERE L.Status IN (6, 8, 9) AND L.CustomerId IN (SELECT ClientCode FROM dbo.LoginClients WHERE LoginID = @LoginId)
      AND (ISNULL(@BranchId, '') IN ('', '@') OR L.BranchId = @BranchId)
    ORDER BY L.ReqId
END
GO
IF OBJECT_ID('dbo.Proc_FetchLimitRequest') IS NOT NULL DROP PROCEDURE dbo.Proc_FetchLimitRequest
GO
-- clsLimit FetchLimitRequest: the login's requests by the search fields ('@' or '' is no filter, an amount bound of 0 is
-- none; the status is the latest step's description; the dates bound the request's time when @bDate is set).
CREATE PROCEDURE dbo.Proc_FetchLimitRequest
    @Loginid varchar(20), @BRANCHIDCOND varchar(20), @bDate bit, @FromDate datetime, @ToDate datetime, @Status varchar(20),
    @ProdType varchar(10), @PayMode varchar(20), @CustId varchar(20), @AmtGreaterThan decimal(18,2), @AmtLessThan decimal(18,2),
    @ChqRefNo varchar(20), @Segment varchar(10), @BankName varchar(50), @ShowAll int
AS
BEGIN
    SET NOCOUNT ON
    SELECT L.* FROM dbo.LimitRequestList L
    WHERE L.CustomerId IN (SELECT ClientCode FROM dbo.LoginClients WHERE LoginID = @Loginid)
      AND (@ShowAll = 1 OR L.Status <> 11)
      AND (ISNULL(@BRANCHIDCOND, '') IN ('', '@') OR L.BranchId = @BRANCHIDCOND)
      AND (ISNULL(@Status, '') IN ('', '@') OR L.StatusDesc = @Status)
      AND (ISNULL(@ProdType, '') IN ('', '@') OR L.ProductType = @ProdType)
      AND (ISNULL(@PayMode, '') IN ('', '@') OR L.PaymentMode = @PayMode)
      AND (ISNULL(@CustId, '') IN ('', '@') OR L.CustomerId = @CustId)
      AND (ISNULL(@ChqRefNo, '') IN ('', '@') OR L.ChqRefNo = @ChqRefNo)
      AND (ISNULL(@Segment, '') IN ('', '@') OR L.Segment = @Segment)
      AND (ISNULL(@BankName, '') IN ('', '@') OR L.Comp_Bank_Name = @BankName)
      AND (ISNULL(@AmtGreaterThan, 0) = 0 OR L.ReqAmt >= @AmtGreaterThan)
      AND (ISNULL(@AmtLessThan, 0) = 0 OR L.ReqAmt <= @AmtLessThan)
      AND (@bDate = 0 OR L.ReqDateTime BETWEEN dbo.dton(@FromDate) AND dbo.dton(@ToDate) + 86399)
    ORDER BY L.ReqId
END
GO
IF OBJECT_ID('dbo.PROC_FetchLimitRequestACC') IS NOT NULL DROP PROCEDURE dbo.PROC_FetchLimitRequestACC
GO
-- clsLimit FetchLimitRequestACC: the accounts' list of the login's requests that RMS approved or that wait for accounts
-- (latest step 5, 7, 8, 9 or 17; all steps with @All), by the search fields as Proc_FetchLimitRequest; @verified 1 keeps
-- the verified ones (a step 17), 2 the others, 0 or -1 both; dates are D2N bounds of the request's time.
CREATE PROCEDURE dbo.PROC_FetchLimitRequestACC
    @All int, @status varchar(20), @verified int, @loginid varchar(20), @BranchID varchar(20), @ProdType varchar(10),
    @PayMode varchar(20), @CustId varchar(20), @AmtGreaterThan bigint, @AmtLessThan bigint, @ChqRefNo varchar(20),
    @Segment varchar(10), @BankName varchar(50), @isDate varchar(5), @FromDate bigint, @ToDate bigint
AS
BEGIN
    SET NOCOUNT ON
    SELECT L.*, CASE WHEN EXISTS (SELECT 1 FROM dbo.LimitRequestTransaction V WHERE V.ReqId = L.ReqId AND V.Status = 17) THEN 1 ELSE 0 END AS Verified
    FROM dbo.LimitRequestList L
    WHERE L.CustomerId IN (SELECT ClientCode FROM dbo.LoginClients WHERE LoginID = @loginid)
      AND (@All = 1 OR L.Status IN (5, 7, 8, 9, 17))
      AND (ISNULL(@verified, 0) IN (0, -1)
           OR (@verified = 1 AND EXISTS (SELECT 1 FROM dbo.LimitRequestTransaction V WHERE V.ReqId = L.ReqId AND V.Status = 17))
           OR (@verified = 2 AND NOT EXISTS (SELECT 1 FROM dbo.LimitRequestTransaction V WHERE V.ReqId = L.ReqId AND V.Status = 17)))
      AND (ISNULL(@status, '') IN ('', '@') OR L.StatusDesc = @status)
      AND (ISNULL(@BranchID, '') IN ('', '@') OR L.BranchId = @BranchID)
      AND (ISNULL(@ProdType, '') IN ('', '@') OR L.ProductType = @ProdType)
      AND (ISNULL(@PayMode, '') IN ('', '@') OR L.PaymentMode = @PayMode)
      AND (ISNULL(@CustId, '') IN ('', '@') OR L.CustomerId = @CustId)
      AND (ISNULL(@ChqRefNo, '') IN ('', '@') OR L.ChqRefNo = @ChqRefNo)
      AND (ISNULL(@Segment, '') IN ('', '@') OR L.Segment = @Segment)
      AND (ISNULL(@BankName, '') IN ('', '@') OR L.Comp_Bank_Name = @BankName)
      AND (ISNULL(@AmtGreaterThan, 0) = 0 OR L.ReqAmt >= @AmtGreaterThan)
      AND (ISNULL(@AmtLessThan, 0) = 0 OR L.ReqAmt <= @AmtLessThan)
      AND (ISNULL(@isDate, '') NOT IN ('1', 'True') OR L.ReqDateTime BETWEEN @FromDate AND @ToDate + 86399)
    ORDER BY L.ReqId
END
GO
IF OBJECT_ID('dbo.PROC_GETLDDATA') IS NOT NULL DROP PROCEDURE dbo.PROC_GETLDDATA
GO
-- clsLimit getLDFileData (which then writes step 10 for each row): the segment's verified requests (a step 17) whose
-- latest step is accounts' update or bounce (7, 8) and that no LD file holds yet, with the banks' LD codes.
CREATE PROCEDURE dbo.PROC_GETLDDATA
    @Segment varchar(10)
AS
BEGIN
    SET NOCOUNT ON
    SELECT L.ReqId, L.Status, L.Segment, C.LDCode, L.BranchId, L.ReqAmt, L.CustomerId, B.BankCode, L.ClientBankAccNo, L.ChqRefNo
    FROM dbo.LimitRequestList L
    JOIN dbo.BankMaster B ON B.BankName = L.Client_Bank_Name
    JOIN dbo.CompanyBankMaster C ON C.AccountNumber = L.Comp_Bank_AcNo AND C.[Type] <> 'Both'
    WHERE L.Status IN (7, 8) AND (ISNULL(@Segment, '') = '' OR L.Segment = @Segment)
      AND L.ReqId IN (SELECT ReqId FROM dbo.LimitRequestTransaction WHERE Status = 17)
      AND L.ReqId NOT IN (SELECT ReqId FROM dbo.LimitRequestTransaction WHERE Status IN (10, 11))
    ORDER BY L.ReqId
END
GO
IF OBJECT_ID('dbo.Proc_ONLCL') IS NOT NULL DROP PROCEDURE dbo.Proc_ONLCL
GO
-- clsLimit ONLCL: the day's limit requests paid online (net transfer), asked between the two D2N times.
CREATE PROCEDURE dbo.Proc_ONLCL
    @StartDate bigint, @EndDate bigint
AS
BEGIN
    SET NOCOUNT ON
    SELECT L.* FROM dbo.LimitRequestList L
    WHERE L.PaymentMode = 'NET TRANSFER' AND L.ReqDateTime BETWEEN @StartDate AND @EndDate AND L.Status <> 11
    ORDER BY L.ReqId
END
GO
IF OBJECT_ID('dbo.Proc_OFFLCL') IS NOT NULL DROP PROCEDURE dbo.Proc_OFFLCL
GO
-- clsLimit OFFLCL: the day's limit requests paid offline (cheque, DD), asked between the two D2N times.
CREATE PROCEDURE dbo.Proc_OFFLCL
    @StartDate bigint, @EndDate bigint
AS
BEGIN
    SET NOCOUNT ON
    SELECT L.* FROM dbo.LimitRequestList L
    WHERE ISNULL(L.PaymentMode, '') <> 'NET TRANSFER' AND L.ReqDateTime BETWEEN @StartDate AND @EndDate AND L.Status <> 11
    ORDER BY L.ReqId
END
GO
IF OBJECT_ID('dbo.PROC_LIMIT4RELEASE') IS NOT NULL DROP PROCEDURE dbo.PROC_LIMIT4RELEASE
GO
-- clsLimit LIMITRELEASEDET: the limits the approver gave (step 2) that no release request holds yet, with the amount still
-- blocked (what the accounts have not yet updated, step 7).
CREATE PROCEDURE dbo.PROC_LIMIT4RELEASE
    @EntityId varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT T.ReqId, T.UpdatedBy AS EntityId, L.CustomerId AS ClientCode, L.BranchId AS BranchCode, SUM(T.Amt) AS LimitAmount,
           SUM(T.Amt) - (SELECT ISNULL(SUM(U.Amt), 0) FROM dbo.LimitRequestTransaction U WHERE U.ReqId = T.ReqId AND U.Status = 7) AS BlockedAmount
    FROM dbo.LimitRequestTransaction T JOIN dbo.LimitRequest L ON L.ReqId = T.ReqId
    WHERE T.Status = 2 AND T.UpdatedBy = @EntityId
      AND T.ReqId NOT IN (SELECT ReqId FROM dbo.LIMITRELEASEREQUESTS WHERE RequestBy = @EntityId AND isFreed IN (0, 1))
    GROUP BY T.ReqId, T.UpdatedBy, L.CustomerId, L.BranchId
    ORDER BY T.ReqId
END
GO
IF OBJECT_ID('dbo.Proc_ReleaseLimits') IS NOT NULL DROP PROCEDURE dbo.Proc_ReleaseLimits
GO
-- clsLimit RELEASELIMIT: settles the approver's pending release request of a limit; @Type 1 releases it (the approver's
-- approved sum, Proc_LimitDetailsDisp, drops by the amount), any other refuses it.
CREATE PROCEDURE dbo.Proc_ReleaseLimits
    @EntityId varchar(20), @ReqId int, @Type smallint, @AMT money
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.LIMITRELEASEREQUESTS SET isFreed = CASE WHEN @Type = 1 THEN 1 ELSE 2 END, LimitAmount = CASE WHEN @Type = 1 THEN @AMT ELSE LimitAmount END
    WHERE RequestBy = @EntityId AND ReqId = @ReqId AND isFreed = 0
END
GO
IF OBJECT_ID('dbo.Proc_EntityLimitsUploadUploadNew') IS NOT NULL DROP PROCEDURE dbo.Proc_EntityLimitsUploadUploadNew
GO
-- clsUser BULIMIT, after its bulk load into EntityLimitsUpload: the uploaded approvers' limits replace theirs.
CREATE PROCEDURE dbo.Proc_EntityLimitsUploadUploadNew
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.EntityLimits WHERE EntityId IN (SELECT EntityId FROM dbo.EntityLimitsUpload)
    INSERT INTO dbo.EntityLimits (EntityId, Amount) SELECT EntityId, ISNULL(SUM(Amount), 0) FROM dbo.EntityLimitsUpload GROUP BY EntityId
    DELETE FROM dbo.EntityLimitsUpload
END
GO
IF OBJECT_ID('dbo.Proc_CommLedUploadNew') IS NOT NULL DROP PROCEDURE dbo.Proc_CommLedUploadNew
GO
-- clsUser UploadCMLED, after it has filled CommoditiesLED: the morning liquidation's commodity balance of every client is the
-- uploaded one (0 for a client the file leaves out).
CREATE PROCEDURE dbo.Proc_CommLedUploadNew
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.MorningLiquidation SET ComdtyLEDBal = ISNULL((SELECT SUM(C.LedBal) FROM dbo.CommoditiesLED C WHERE C.ClientCode = MorningLiquidation.ClientCode), 0)
END
GO
IF OBJECT_ID('dbo.Proc_GetCustomerBanks') IS NOT NULL DROP PROCEDURE dbo.Proc_GetCustomerBanks
GO
-- clsUser getClientBankDetails: the client's bank accounts of the business (Customer_BankMaster, the client bank import).
CREATE PROCEDURE dbo.Proc_GetCustomerBanks
    @ClientCode varchar(20), @BSTYPE varchar(10)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, AccNo, BankAccountType, BankName, BrCode, BankCode, Segment FROM dbo.Customer_BankMaster
    WHERE ClientCode = @ClientCode AND (ISNULL(@BSTYPE, '') = '' OR Segment = @BSTYPE) AND ISNULL(Active, 'Y') <> 'N'
END
GO
IF OBJECT_ID('dbo.Proc_GetBranchOfEntityNew') IS NOT NULL DROP PROCEDURE dbo.Proc_GetBranchOfEntityNew
GO
-- clsLimit.LimitRequestsAndReleases FetchBranchListNew, clsLimit.PayoutsAndWithdrawals FetcBrIDs: the branches a login sees (all for a head-office login, else its own
-- or those under it in the entity tree).
CREATE PROCEDURE dbo.Proc_GetBranchOfEntityNew
    @LoginCode varchar(20), @Type varchar(10)
AS
BEGIN
    SET NOCOUNT ON
    SELECT DISTINCT C.BranchID, ISNULL(E.EntityName, C.BranchID) AS BranchName
    FROM dbo.CUSTOMERMASTER C JOIN dbo.LoginClients L ON L.ClientCode = C.ClientCode AND L.LoginID = @LoginCode
    LEFT JOIN dbo.EntityMaster E ON E.EntityId = C.BranchID
    WHERE ISNULL(C.BranchID, '') <> ''
    ORDER BY C.BranchID
END
GO
IF OBJECT_ID('dbo.Proc_GetBranchOfEntity') IS NOT NULL DROP PROCEDURE dbo.Proc_GetBranchOfEntity
GO
-- clsLimit.LimitRequestsAndReleases FetchBranchList: as Proc_GetBranchOfEntityNew, of the branches with clients of the business (@BStype E, C).
CREATE PROCEDURE dbo.Proc_GetBranchOfEntity
    @LoginCode varchar(20), @Type varchar(10), @BStype varchar(10)
AS
BEGIN
    SET NOCOUNT ON
    SELECT DISTINCT C.BranchID, ISNULL(E.EntityName, C.BranchID) AS BranchName
    FROM dbo.CUSTOMERMASTER C JOIN dbo.LoginClients L ON L.ClientCode = C.ClientCode AND L.LoginID = @LoginCode
    LEFT JOIN dbo.EntityMaster E ON E.EntityId = C.BranchID
    WHERE ISNULL(C.BranchID, '') <> '' AND (ISNULL(@BStype, '') = '' OR C.BusinessType = @BStype)
    ORDER BY C.BranchID
END
GO
IF OBJECT_ID('dbo.Proc_GetClients4Branch') IS NOT NULL DROP PROCEDURE dbo.Proc_GetClients4Branch
GO
-- clsLimit.LimitRequestsAndReleases FetchClients4Branch: the branch's clients of the business, or the one client asked for.
CREATE PROCEDURE dbo.Proc_GetClients4Branch
    @BranchCode varchar(20), @ClientCode varchar(20), @BSType varchar(10)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ClientCode, ClientName, BranchID FROM dbo.CUSTOMERMASTER
    WHERE (ISNULL(@BranchCode, '') IN ('', '@') OR BranchID = @BranchCode) AND (ISNULL(@ClientCode, '') = '' OR ClientCode = @ClientCode)
      AND (ISNULL(@BSType, '') = '' OR BusinessType = @BSType)
    ORDER BY ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_GetCompBanks') IS NOT NULL DROP PROCEDURE dbo.Proc_GetCompBanks
GO
-- clsLimit.LimitRequestsAndReleases FetchCompanyBankList: the broker's accounts of the business that clients pay into.
CREATE PROCEDURE dbo.Proc_GetCompBanks
    @Type varchar(10)
AS
BEGIN
    SET NOCOUNT ON
    SELECT [Bank Name] AS BankName, AccountNumber, LDCode FROM dbo.CompanyBankMaster WHERE [Type] = @Type ORDER BY [Bank Name]
END
GO

IF OBJECT_ID('dbo.Proc_chkUniqueReq') IS NOT NULL DROP PROCEDURE dbo.Proc_chkUniqueReq
GO
-- clsUser SaveWithDrawal: a client may ask one payout a segment a process day (Status 0 with the reason, else 1).
CREATE PROCEDURE dbo.Proc_chkUniqueReq
    @ClientCode varchar(20), @segment varchar(10), @ProcessDate bigint
AS
BEGIN
    SET NOCOUNT ON
    IF EXISTS (SELECT 1 FROM dbo.WithDrawalRequest WHERE CustomerId = @ClientCode AND Segment = @segment
               AND DATEDIFF(day, dbo.ntod(ProcessDate), dbo.ntod(@ProcessDate)) = 0 AND Status <> 'REJECTED')
        SELECT CAST(0 AS bit) AS Status, 'Payout already requested for this client and segment on this day' AS Msg
    ELSE
        SELECT CAST(1 AS bit) AS Status, '' AS Msg
END
GO
IF OBJECT_ID('dbo.FindNextWrkingDay') IS NOT NULL DROP PROCEDURE dbo.FindNextWrkingDay
GO
-- clsUser GetProcessDate (a payout asked after 13:00 is processed the next working day): the next day after @CurrDate that
-- is not a Saturday or Sunday.
CREATE PROCEDURE dbo.FindNextWrkingDay
    @CurrDate datetime
AS
BEGIN
    SET NOCOUNT ON
    SELECT CAST(1 AS bit) AS isDateFound,
           DATEADD(day, CASE DATENAME(weekday, @CurrDate) WHEN 'Friday' THEN 3 WHEN 'Saturday' THEN 2 ELSE 1 END, @CurrDate) AS [Date]
END
GO
IF OBJECT_ID('dbo.Proc_GetWithDrawalRecords') IS NOT NULL DROP PROCEDURE dbo.Proc_GetWithDrawalRecords
GO
-- clsUser GetWithDrawalRecords: the payout requests of the login's clients still to be processed.
CREATE PROCEDURE dbo.Proc_GetWithDrawalRecords
    @LOGINID varchar(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT W.* FROM dbo.WithDrawalRequest W
    WHERE W.isProcessed = 'False' AND W.CustomerId IN (SELECT ClientCode FROM dbo.LoginClients WHERE LoginID = @LOGINID)
    ORDER BY W.ReqId
END
GO
IF OBJECT_ID('dbo.Proc_FetchProcessedRequests') IS NOT NULL DROP PROCEDURE dbo.Proc_FetchProcessedRequests
GO
-- clsLimit FetchProcessedRequests: the login's payout requests by the search fields ('@', 'ALL' or '' is no filter; @ProdType
-- is the payment option); @bReq bounds the request day, @bProcess the D2N process time; without @All only processed ones.
CREATE PROCEDURE dbo.Proc_FetchProcessedRequests
    @Loginid varchar(20), @BranchID varchar(20), @Status varchar(20), @CustID varchar(20), @SegMent varchar(10),
    @ProdType varchar(20), @bReq bit, @ReqFromDate datetime, @ReqToDate datetime, @bProcess bit, @ProcessFromDate bigint,
    @ProcessToDate bigint, @All bit
AS
BEGIN
    SET NOCOUNT ON
    SELECT W.* FROM dbo.WithDrawalRequest W
    WHERE W.CustomerId IN (SELECT ClientCode FROM dbo.LoginClients WHERE LoginID = @Loginid)
      AND (@All = 1 OR W.isProcessed = 'True')
      AND (ISNULL(@BranchID, '') IN ('', '@') OR W.BranchId = @BranchID)
      AND (ISNULL(@Status, '') IN ('', '@', 'ALL') OR W.Status = @Status)
      AND (ISNULL(@CustID, '') IN ('', '@') OR W.CustomerId = @CustID)
      AND (ISNULL(@SegMent, '') IN ('', '@') OR W.Segment = @SegMent)
      AND (ISNULL(@ProdType, '') IN ('', '@') OR W.PaymentOption = @ProdType)
      AND (@bReq = 0 OR W.ReqDate BETWEEN dbo.dton(@ReqFromDate) AND dbo.dton(@ReqToDate) + 86399)
      AND (@bProcess = 0 OR W.ProcessDate BETWEEN @ProcessFromDate AND @ProcessToDate + 86399)
    ORDER BY W.ReqId
END
GO
IF OBJECT_ID('dbo.Proc_NetMarginPayout') IS NOT NULL DROP PROCEDURE dbo.Proc_NetMarginPayout
GO
-- clsLimit PROCESSPAYOUTS, PROCESSPAYOUTSRPT, PayoutReport (no parameters: the payout requests still in process) and
-- PayoutReportSearch (by branch, request or process D2N days, or all): each request with the client's balances that
-- PerformCalc weighs (the morning liquidation's ledger, holding value, margin, commodity ledger and DP charges, the
-- day's open payout requests of the client as WDREQ).
CREATE PROCEDURE dbo.Proc_NetMarginPayout
    @BrId varchar(20) = '', @isReq bit = 0, @isPro bit = 0, @isAll bit = 0, @FrmReq bigint = 0, @ToReq bigint = 0,
    @FrmPro bigint = 0, @ToPro bigint = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT W.ReqId, W.CustomerId AS ClientCode, W.ClientName, W.BranchId, W.Segment, W.WithDrawalAmount, W.Status, W.ReqDate, W.ProcessDate,
           0 AS POA, ISNULL(M.HoldingValue, 0) AS StockValuation, 0.0 AS BSEO, 0.0 AS BSER, 0.0 AS NSEN, 0.0 AS NSEW, 0.0 AS FNOMTM,
           0.0 AS MarginShortSell, 0.0 AS NODELivery, ISNULL(M.Margin, 0) AS FNOMargin, ISNULL(M.ComdtyLEDBal, 0) AS ComdtyLedBal,
           ISNULL(M.LedBal, 0) AS LedgerBal, ISNULL(M.DPExtraCharges, 0) AS DPExtracharges, 0.0 AS OptBuyPrem, 0.0 AS OptSellPrem,
           (SELECT ISNULL(SUM(O.WithDrawalAmount), 0) FROM dbo.WithDrawalRequest O WHERE O.CustomerId = W.CustomerId AND O.Segment = W.Segment
            AND O.isProcessed = 'False' AND O.ReqId < W.ReqId) AS WDREQ
    FROM dbo.WithDrawalRequest W LEFT JOIN dbo.MorningLiquidation M ON M.ClientCode = W.CustomerId
    WHERE (@isAll = 1 OR W.isProcessed = 'False')
      AND (ISNULL(@BrId, '') IN ('', '@') OR W.BranchId = @BrId)
      AND (@isReq = 0 OR W.ReqDate BETWEEN @FrmReq AND @ToReq + 86399)
      AND (@isPro = 0 OR W.ProcessDate BETWEEN @FrmPro AND @ToPro + 86399)
    ORDER BY W.ReqId
END
GO
IF OBJECT_ID('dbo.Proc_NetMarginClient') IS NOT NULL DROP PROCEDURE dbo.Proc_NetMarginClient
GO
-- clsLimit FetchMargin (before a payout is asked): the client's balances as Proc_NetMarginPayout weighs them, with the payout
-- requests of the business still open as WDREQ.
CREATE PROCEDURE dbo.Proc_NetMarginClient
    @ClientCode varchar(20), @BSType varchar(10)
AS
BEGIN
    SET NOCOUNT ON
    SELECT M.ClientCode, @BSType AS Segment, 0 AS POA, M.HoldingValue AS StockValuation, 0.0 AS BSEO, 0.0 AS BSER, 0.0 AS NSEN,
           0.0 AS NSEW, 0.0 AS FNOMTM, 0.0 AS MarginShortSell, 0.0 AS NODELivery, M.Margin AS FNOMargin, ISNULL(M.ComdtyLEDBal, 0) AS ComdtyLedBal,
           M.LedBal AS LedgerBal, ISNULL(M.DPExtraCharges, 0) AS DPExtracharges, 0.0 AS OptBuyPrem, 0.0 AS OptSellPrem,
           (SELECT ISNULL(SUM(O.WithDrawalAmount), 0) FROM dbo.WithDrawalRequest O WHERE O.CustomerId = M.ClientCode
            AND (ISNULL(@BSType, '') = '' OR O.Segment = @BSType) AND O.isProcessed = 'False') AS WDREQ
    FROM dbo.MorningLiquidation M WHERE M.ClientCode = @ClientCode
END
GO
IF OBJECT_ID('dbo.Proc_getLDFileDataPOut') IS NOT NULL DROP PROCEDURE dbo.Proc_getLDFileDataPOut
GO
-- clsLimit getLDFileDataPOUT: the approved payouts of the segment processed between the two D2N times, for the bank's LD
-- file (@isHO: every branch's; else the same rows, the branch sees its own in the client).
CREATE PROCEDURE dbo.Proc_getLDFileDataPOut
    @Segment varchar(10), @isHO bit, @LdFrom bigint, @Ldto bigint
AS
BEGIN
    SET NOCOUNT ON
    SELECT W.ReqId, W.CustomerId, W.ClientName, W.BranchId, W.Segment, W.ApprovedAmount, W.PaymentOption, W.BankName, W.BankAccNo,
           B.BankCode, W.ProcessedDate
    FROM dbo.WithDrawalRequest W LEFT JOIN dbo.BankMaster B ON B.BankName = W.BankName
    WHERE W.Status = 'APPROVED' AND (ISNULL(@Segment, '') = '' OR W.Segment = @Segment) AND W.ProcessedDate BETWEEN @LdFrom AND @Ldto
    ORDER BY W.ReqId
END
GO
IF OBJECT_ID('dbo.Proc_UpdatePayoutRemarks') IS NOT NULL DROP PROCEDURE dbo.Proc_UpdatePayoutRemarks
GO
-- clsLimit ProcessUpdatePayoutRemarks: the processor's remarks on a payout request.
CREATE PROCEDURE dbo.Proc_UpdatePayoutRemarks
    @ReqID int, @Remarks varchar(100)
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.WithDrawalRequest SET Remarks = @Remarks WHERE ReqId = @ReqID
END
GO
IF OBJECT_ID('dbo.PROC_GETLASTPROCESSTIME') IS NOT NULL DROP PROCEDURE dbo.PROC_GETLASTPROCESSTIME
GO
-- clsLimit GetLastProcessTime: when the payouts were last processed (PROCESSPAYOUTS' ProcessedDate, D2N and as a date).
CREATE PROCEDURE dbo.PROC_GETLASTPROCESSTIME
AS
BEGIN
    SET NOCOUNT ON
    SELECT MAX(ProcessedDate) AS LastProcessTime, dbo.ntod(MAX(ProcessedDate)) AS LastProcessDate FROM dbo.WithDrawalRequest WHERE isProcessed = 'True'
END
GO
IF OBJECT_ID('dbo.Proc_StartLimitTesting') IS NOT NULL DROP PROCEDURE dbo.Proc_StartLimitTesting
GO
-- clsLimit CLEARDATA: clears the payouts' trial run (TempPayouts) before a new one.
CREATE PROCEDURE dbo.Proc_StartLimitTesting
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.TempPayouts
END
GO
