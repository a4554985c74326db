Imports xHawkEyeDataLayer
Imports Lmt = xHawkEyeStructures.clsLimit

''' <summary>
''' The limit calls of the data layer (clsLimit and clsUser, which clsBusLogic inherits and holds) against the SQL Server
''' stand-in, as the program reaches them: a clsBusLogic with its connection string set.
''' </summary>
Public Class LimitTests

    ''' <summary>
    ''' A cheque request of 50000 saved with its scanned cheque, read back as waiting for the branch (Proc_GetLimits4Approval),
    ''' approved by the branch for 40000 within its limit of 100000, then found by the limit search with that approval.
    ''' </summary>
    <Fact>
    Public Sub LimitRequest_SavedWithItsCheque_IsReadBackApprovedAndFound()
        DatabaseTests.Exec("DELETE FROM LimitRequestTransaction WHERE ReqId IN (SELECT ReqId FROM LimitRequest WHERE CustomerId = 'LMTCL1')",
                           "DELETE FROM LimitRequestPaymentDetails WHERE ReqId IN (SELECT ReqId FROM LimitRequest WHERE CustomerId = 'LMTCL1')",
                           "DELETE FROM LimitRequest WHERE CustomerId = 'LMTCL1'", "DELETE FROM EntityLimits WHERE EntityId = 'LMTBM1'",
                           "DELETE FROM LimitRequestTransaction WHERE UpdatedBy = 'LMTBM1'",
                           "DELETE FROM CUSTOMERMASTER WHERE ClientCode = 'LMTCL1'",
                           "INSERT INTO CUSTOMERMASTER (ClientCode, ClientName, BranchID) VALUES ('LMTCL1', 'Limit Client', 'BR01')",
                           "INSERT INTO EntityLimits (EntityId, Amount) VALUES ('LMTBM1', 100000)")
        Dim oBL As New clsBusLogic
        oBL.ConnectionString = DatabaseTests.ConnStr()

        Dim stReq As New Lmt.LimitRequest
        stReq.CustId = "LMTCL1" : stReq.ClientName = "Limit Client" : stReq.BranchID = "BR01" : stReq.Segment = "E" : stReq.ProdType = "CASH"
        stReq.PaymentOption = "CHEQUE" : stReq.Mode = "BRANCH" : stReq.CompanyBankName = "HDFC BANK" : stReq.CompanyBankAccNo = "00011001"
        stReq.BankName = "ICICI BANK" : stReq.BankAccNo = "LMT-AC-1" : stReq.MicrNo = "400229001" : stReq.ChqRefNo = "LMT778" : stReq.Remark = "margin"
        stReq.RequestedBy = "CLIENT1" : stReq.ReqAmt = 50000 : stReq.ReqDate = Date.Today : stReq.ChqDate = Date.Today
        Dim stImg As New Lmt.ChequeImage
        stImg.ImageData = New Byte(14999) {}
        stImg.ImageData(0) = 71 : stImg.ImageData(1) = 73 : stImg.ImageData(2) = 70
        stImg.DataRange = 3
        Dim alImg As New ArrayList From {stImg}
        Assert.True(oBL.SaveLimitRequest(stReq, alImg).bStatus)
        ' The same cheque of the same account again is refused.
        Dim oDup As ClassLibrary.mdlStructure.FuncResponse = oBL.SaveLimitRequest(stReq, Nothing)
        Assert.False(oDup.bStatus)
        Assert.Equal("ChqNo/RefNo/DDNo invalid", oDup.Msg)

        Dim stPre As New Lmt.Req_LimitReqPreFillData
        stPre.LoginID = "CLIENT1" : stPre.BranchID = "BR01"
        Dim oRes As ClassLibrary.mdlStructure.FuncResponse = oBL.GetLimitData(stPre)
        Assert.True(oRes.bStatus, oRes.Msg)
        Dim dr As DataRow = CType(oRes.oRetObject, DataTable).Select("CustomerId = 'LMTCL1'").Single
        Assert.Equal("IN PROCESS", dr("StatusDesc").ToString)
        Assert.Equal(50000.0, CDbl(dr("ReqAmt")))
        Assert.Equal("LMT778", dr("ChqRefNo").ToString)
        Assert.Equal("ICICI BANK", dr("Client_Bank_Name").ToString)
        Dim iReqId As Integer = CInt(dr("ReqId"))
        Assert.Equal(New Byte() {71, 73, 70}, CType(oBL.GetChequeImage(iReqId).oRetObject, Byte()))

        Dim stApp As New Lmt.LimitApproval
        stApp.ApprovedBy = "LMTBM1"
        stApp.LimitApprovalArray = New Lmt.LimitApprovalData(49) {}
        stApp.LimitApprovalArray(0).ReqID = iReqId : stApp.LimitApprovalArray(0).AppAmt = 40000
        Assert.True(oBL.LimitApproval(New ArrayList From {stApp}).bStatus)
        ' The approver's limit is spent: 40000 approved, 70000 more goes over 100000.
        stApp.LimitApprovalArray(0).AppAmt = 70000
        Dim oOver As ClassLibrary.mdlStructure.FuncResponse = oBL.LimitApproval(New ArrayList From {stApp})
        Assert.False(oOver.bStatus)
        Assert.Contains("you have already approved Rs. 40000", oOver.Msg)

        Dim stSearch As New Lmt.SearchLimitRequest
        stSearch.LoginID = "CLIENT1" : stSearch.BranchID = "@" : stSearch.CustId = "LMTCL1" : stSearch.Status = "APPROVED"
        stSearch.ProdType = "" : stSearch.PayMode = "@" : stSearch.ChqRefNo = "" : stSearch.Segment = "" : stSearch.BankName = "@"
        oRes = oBL.FetchLimitRequest(stSearch)
        Assert.True(oRes.bStatus, oRes.Msg)
        dr = CType(oRes.oRetObject, DataTable).Rows.Cast(Of DataRow).Single
        Assert.Equal(iReqId, CInt(dr("ReqId")))
        Assert.Equal(40000.0, CDbl(dr("BMAPP")))
        ' Two approval entries of 30000 each fill the 60000 left: each entry is checked with its own sum.
        stApp.LimitApprovalArray(0).AppAmt = 30000
        Assert.True(oBL.LimitApproval(New ArrayList From {stApp, stApp}).bStatus)
        ' A status file whose first row has a status the upload does not know fails, though its last row is stored.
        Dim stBU As New Lmt.BUBranchRequest
        stBU.BUploadDet = New Lmt.BUploadData(49) {}
        stBU.BUploadDet(0).LimitId = iReqId : stBU.BUploadDet(0).StatusFile = "CLEARED" : stBU.BUploadDet(0).UpdatedBy = "LMTBM1" : stBU.BUploadDet(0).Remark = "x"
        stBU.BUploadDet(1).LimitId = iReqId : stBU.BUploadDet(1).StatusFile = "UPDATED" : stBU.BUploadDet(1).UpdatedBy = "LMTBM1" : stBU.BUploadDet(1).Remark = "cleared"
        Assert.False(oBL.BUStatus(New ArrayList From {stBU}).bStatus)
        Assert.False(oBL.BUBouncedChqStatus(New ArrayList From {stBU}).bStatus)
    End Sub
End Class
