' Builds and serves limit and payout records from the database named by LimitConnectionString,
' mostly by running stored procedures or SQL through clsADO. Results come back in a FuncResponse,
' which carries a DataTable in oRetObject when rows come back and a message otherwise. The payout
' path runs in order: PROCESSPAYOUTSRPT stages each row from Proc_NetMarginPayout into TempPayouts
' with a verdict from PerformCalc, FetchDataPOUT2B reads the staged rows still open, and POUTUPD
' hands out processed withdrawal requests once each by flagging them. The LD file methods read
' pending requests and append one transaction row per request. Bounced cheque and BU status calls
' pass straight to a clsUser instance that shares the same connection string, so the property must
' be set before any call.
Imports xHawkEyeStructures
Imports ClassLibrary
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure

Partial Public Class clsLimit
    ' Its request structures (clsLimit.LimitApproval, ...) are xHawkEyeStructures', reached through this base.
    Inherits xHawkEyeStructures.clsLimit

    ''' <summary>
    ''' Receives every connection string assigned through LimitConnectionString;
    ''' FetchBouncedCheques, BUStatus and BUBouncedChqStatus hand their work to it, so replacing
    ''' this instance without reassigning the property would not carry the connection string over.
    ''' </summary>
    Public g_oClsUserLimit As New clsUser

    Private _ConnectionString As String
    ''' <summary>
    ''' Setting this writes the value both to the local field used by every clsADO call below and to
    ''' g_oClsUserLimit, keeping the two paths on one database; reading it returns only the local
    ''' copy.
    ''' </summary>
    Public Property LimitConnectionString() As String
        Get
            Return Me._ConnectionString
        End Get
        Set(ByVal Value As String)
            Me._ConnectionString = Value
            g_oClsUserLimit.ConnectionString = Value
        End Set
    End Property

    ''' <summary>
    ''' Delegates to g_oClsUserLimit; the catch here only covers exceptions that escape that call,
    ''' replacing the response with a failed one carrying a generic message.
    ''' </summary>
    Public Function FetchBouncedCheques() As FuncResponse
        Dim stRespose As New FuncResponse
        Try
            stRespose = g_oClsUserLimit.FetchBouncedCheques()
        Catch ex As Exception
            ErrorLog(ex)
            stRespose.bStatus = False
            stRespose.Msg = "Failed to Process Request"
        End Try
        Return stRespose
    End Function

    ''' <summary>
    ''' Runs Proc_getLDFileDataPOut with the trimmed segment, the head-office flag and the LdFrom to
    ''' LdTo range passed as BigInt values. bStatus starts false, so both an empty result and an
    ''' exception leave it false, differing only in Msg; a Nothing SEGMENT makes Trim throw, which
    ''' lands in the catch.
    ''' </summary>
    Public Function getLDFileDataPOUT(ByVal stLdDate As xHawkEyeStructures.clsLimit.LDDate) As FuncResponse
        Dim stResponse As New FuncResponse
        stResponse.bStatus = False
        Try

            Dim sql As String = ""
            Dim Oclsado As New clsADO
            Dim DtLds As New DataTable

            Oclsado.BuildNewSQLCommand("Proc_getLDFileDataPOut")
            Oclsado.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stLdDate.SEGMENT.Trim, ParameterDirection.Input)
            Oclsado.AddParameterToSQLCommand(SqlDbType.Bit, "@isHO", stLdDate.bIsHO, ParameterDirection.Input)
            Oclsado.AddParameterToSQLCommand(SqlDbType.BigInt, "@LdFrom", stLdDate.LdFrom, ParameterDirection.Input)
            Oclsado.AddParameterToSQLCommand(SqlDbType.BigInt, "@Ldto", stLdDate.LdTo, ParameterDirection.Input)

            DtLds = Oclsado.GetDataTableFromSP(LimitConnectionString)

            ' Only a non-empty table counts as success; an empty or Nothing result leaves
            ' oRetObject unset.
            If Not IsNothing(DtLds) AndAlso DtLds.Rows.Count >= 1 Then
                stResponse.oRetObject = DtLds
                stResponse.bStatus = True
            Else
                stResponse.bStatus = False
                stResponse.Msg = " No data available for LD file data"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            stResponse.Msg = " Unable to get LD file data"
        End Try
        Return stResponse
    End Function

    ''' <summary>
    ''' Rebuilds the TempPayouts staging table from Proc_NetMarginPayout: each returned row is
    ''' judged by PerformCalc, and the matching unprocessed WithDrawalRequest row is copied in with
    ''' its verdict. TempPayouts is emptied only when the procedure returns rows, so an empty result
    ''' leaves the previous staging intact and reports No requests to be processed.
    ''' </summary>
    Public Function PROCESSPAYOUTSRPT() As FuncResponse
        Dim stResponse As New FuncResponse

        Try

            stResponse.bStatus = False
            Dim sql As String = ""
            Dim Oclsado As New clsADO
            Dim DtToPROCESS As New DataTable
            Dim bSuccess As Boolean = False
            Dim sInsert As String = ""
            Dim sqlDATA As String = ""

            Dim bWillBeApproved As Boolean
            'POA value will be considered as 1000 for PO if client is marked as POA by accounts team
            'trades in BSE FNO and MCX value will be considered as 0
            Oclsado.BuildNewSQLCommand("Proc_NetMarginPayout")
            DtToPROCESS = Oclsado.GetDataTableFromSP(LimitConnectionString)
            If Not IsNothing(DtToPROCESS) AndAlso DtToPROCESS.Rows.Count > 0 Then
                ' Truncation happens before any insert, so an exception part way through the loop
                ' leaves TempPayouts holding only the rows staged so far.
                sqlDATA = "TRUNCATE TABLE TempPayouts"
                Oclsado.ExecuteNonQuery(sqlDATA, LimitConnectionString)
                For inu As Integer = 0 To DtToPROCESS.Rows.Count - 1
                    ' A row that PerformCalc cannot evaluate comes back False and is staged as
                    ' rejected rather than skipped.
                    bWillBeApproved = PerformCalc(DtToPROCESS.Rows(inu))
                    If bWillBeApproved Then
                        ' The date window starts at yesterday's midnight, since formatting to
                        ' dd-MMM-yyyy drops the time before CDate reparses it, and ends at the
                        ' current moment. Both ends go through D2N to compare with ProcessDate.
                        ' Only rows still flagged isProcessed='False' with this row's ReqId are
                        ' copied, keeping the requested WithDrawalAmount.
                        sInsert = "INSERT INTO TempPayouts SELECT ReqID,BranchId,CustomerId,ClientName,WithDrawalAmount,ReqDate,'Will be approved',ProcessDate,Segment FROM WithDrawalRequest WITH(NOLOCK) WHERE CustomerId='" & CStr(DtToPROCESS.Rows(inu)("ClientCode")).Trim.Replace("'", "''") & "' AND ProcessDate BETWEEN " & D2N(CDate(DateAdd(DateInterval.Day, -1, System.DateTime.Now).ToString("dd-MMM-yyyy"))) & " AND " & D2N(Date.Now) & "  AND isProcessed='False' AND ReqId=" & CInt(DtToPROCESS.Rows(inu)("ReqId")) & " "
                    Else
                        ' Same selection as the approved branch, but the amount column is staged
                        ' as 0.0, so a rejected request carries no payable amount.
                        sInsert = "INSERT INTO TempPayouts SELECT ReqID,BranchId,CustomerId,ClientName,0.0,ReqDate,'Will be rejected',ProcessDate,Segment FROM WithDrawalRequest  WITH(NOLOCK) WHERE CustomerId='" & CStr(DtToPROCESS.Rows(inu)("ClientCode")).Trim.Replace("'", "''") & "' AND ProcessDate BETWEEN " & D2N(CDate(DateAdd(DateInterval.Day, -1, System.DateTime.Now).ToString("dd-MMM-yyyy"))) & " AND " & D2N(Date.Now) & "  AND isProcessed='False' AND ReqId=" & CInt(DtToPROCESS.Rows(inu)("ReqId")) & " "

                    End If
                    ' bSuccess becomes True once any insert stages a row, so the reported status
                    ' reflects the whole run rather than the final row.
                    If Oclsado.ExecuteNonQuery(sInsert, LimitConnectionString) Then bSuccess = True
                Next
            End If

            If bSuccess Then
                stResponse.bStatus = True
            Else
                stResponse.bStatus = False
                stResponse.Msg = "No requests to be processed"
            End If


        Catch ex As Exception
            ' An exception anywhere, including after some rows were staged, replaces any success
            ' with a failed status; rows already inserted stay in TempPayouts.
            ErrorLog(ex)
            stResponse.bStatus = False
            stResponse.Msg = "Process completed with errors"
        End Try
        Return stResponse
    End Function

    ''' <summary>
    ''' Decides whether the withdrawal in one Proc_NetMarginPayout row can be paid. It reads the
    ''' row's balances, obligations and charges as Doubles and passes them to getCASHWD for
    ''' NetMargin and to getNETMGNWD for NETMarginWD. The two results are then compared after
    ''' rounding to two decimals. Any conversion or lookup failure, such as a missing column or a
    ''' DBNull value, is logged and yields False, so the caller stages the row as rejected.
    ''' </summary>
    Public Function PerformCalc(ByVal dtRow As DataRow) As Boolean
        Dim RetVal As Boolean = False
        Try
            'POA value will be considered as 1000 for PO if client is marked as POA by accounts team
            'trades in BSE FNO and MCX value will be considered as 0
            Dim ApprovedByCash As Boolean = False
            Dim ApprovedByMargin As Boolean = False
            Dim dblNSEN As Double
            Dim dblNSEW As Double
            Dim dblBSEO As Double
            Dim dblBSER As Double
            Dim dblFNOMTM As Double
            Dim dblMSHORTSELL As Double
            Dim dblNODELIVERY As Double
            Dim dblFNOMargin As Double
            Dim dblCommLdgrBal As Double

            Dim dblStockVal As Double
            Dim dblLedgerBal As Double
            Dim dbOptBuyPrem As Double

            Dim dblWithDrawalRequest As Double
            Dim dblPOA As Double
            Dim dblDPExtracharges As Double
            Dim sSegment As String
            Dim dblBuySellPrem As Double


            Dim NetMargin As Double
            Dim NETMarginWD As Double
            Dim Approved As Boolean

            dblPOA = 0
            ' A POA flag of 1 counts as 1000 and any other value as 0; the later POA check gives
            ' the same result, since values other than 0 or 1 keep the 0 set here.
            If CType(dtRow("POA"), Integer) = 1 Then
                dblPOA = 1000
            End If
            dblStockVal = CDbl(dtRow("StockValuation"))
            dblBSEO = CDbl(dtRow("BSEO"))
            dblBSER = CDbl(dtRow("BSER"))
            dblNSEN = CDbl(dtRow("NSEN"))
            dblNSEW = CDbl(dtRow("NSEW"))
            dblFNOMTM = CDbl(dtRow("FNOMTM"))
            dblMSHORTSELL = CDbl(dtRow("MarginShortSell"))
            dblNODELIVERY = CDbl(dtRow("NODELivery"))
            dblFNOMargin = CDbl(dtRow("FNOMargin"))
            dblCommLdgrBal = CDbl(dtRow("ComdtyLedBal"))
            dblLedgerBal = CDbl(dtRow("LedgerBal"))

            dblWithDrawalRequest = CDbl(dtRow("WDREQ"))
            dblDPExtracharges = CDbl(dtRow("DPExtracharges"))
            sSegment = CStr(dtRow("Segment")).Trim
            ' Option buy and sell premiums are summed into one value before being handed to both
            ' calculations.
            dblBuySellPrem = CDbl(dtRow("OptBuyPrem")) + CDbl(dtRow("OptSellPrem"))

            'Added on 17-03-2012
            If CType(dtRow("POA"), Integer) = 0 Then
                dblPOA = 0.0
            ElseIf CType(dtRow("POA"), Integer) = 1 Then
                dblPOA = 1000.0
            End If


            ' NetMargin is computed without StockValuation or FNOMargin; only NETMarginWD receives
            ' those two values.
            NetMargin = getCASHWD(sSegment.Trim, dblCommLdgrBal, dblLedgerBal, dblNSEN, dblNSEW, dblBSER, dblBSEO, dblFNOMTM, dblBuySellPrem, dblMSHORTSELL, dblNODELIVERY, dblWithDrawalRequest, dblPOA, dblDPExtracharges)


            NETMarginWD = 0
            NETMarginWD = getNETMGNWD(sSegment.Trim, dblStockVal, dblFNOMargin, dblCommLdgrBal, dblLedgerBal, dblNSEN, dblNSEW, dblBSER, dblBSEO, dblFNOMTM, dblBuySellPrem, dblMSHORTSELL, dblNODELIVERY, dblWithDrawalRequest, dblPOA, dblDPExtracharges)

            Approved = False
            ' A negative rounded NetMargin rejects outright, whatever NETMarginWD is; otherwise
            ' approval needs the rounded sum to reach zero. Example: NetMargin 500.004 rounds to
            ' 500.00 and NETMarginWD -500.001 rounds to -500.00, summing to 0, so the row is
            ' approved. NetMargin -0.004 rounds to zero, which is not below zero, so it falls
            ' through to the sum test.
            If Math.Round(NetMargin, 2) < 0 Then
                Approved = False
            ElseIf Math.Round(NetMargin, 2) + Math.Round(NETMarginWD, 2) >= 0 Then
                Approved = True
            Else
                Approved = False
            End If
            If Approved Then
                RetVal = True
            End If

        Catch ex As Exception
            ErrorLog(ex)
            Return False
        End Try
        Return RetVal
    End Function


    ''' <summary>
    ''' Returns the staged TempPayouts rows whose Status is neither APPROVED nor REJECTED, which
    ''' includes the Will be approved and Will be rejected verdicts written by PROCESSPAYOUTSRPT;
    ''' DISTINCT collapses rows identical in every column.
    ''' </summary>
    Public Function FetchDataPOUT2B() As FuncResponse
        Dim stResponse As New FuncResponse
        Try
            'Added where condition so that fetch records which are not processed
            stResponse.bStatus = False
            Dim sql As String = ""
            Dim Oclsado As New clsADO
            Dim DtProcessTable As New DataTable

            sql = "SELECT DISTINCT * FROM TempPayouts WITH(NOLOCK) WHERE Status NOT IN ('APPROVED','REJECTED')"
            DtProcessTable = Oclsado.GetDataTable(sql, LimitConnectionString)

            If Not IsNothing(DtProcessTable) AndAlso DtProcessTable.Rows.Count > 0 Then
                stResponse.bStatus = True
                stResponse.oRetObject = DtProcessTable
            Else
                stResponse.bStatus = False
                stResponse.Msg = "No payouts to be processed"
            End If

        Catch ex As Exception
            ErrorLog(ex)
            stResponse.bStatus = False
            stResponse.Msg = "Error obtaining data"
        End Try
        Return stResponse
    End Function

    ''' <summary>
    ''' Hands out WithDrawalRequest rows that are processed but not yet fetched, then flags each by
    ''' ReqId as fetched, so a later call does not return them again. The returned table is the
    ''' snapshot read before the updates, and bStatus is already true before any update runs. An
    ''' exception mid-loop reports failure, while rows flagged before it stay flagged and will not
    ''' be returned again.
    ''' </summary>
    Public Function POUTUPD() As FuncResponse
        Dim stResponse As New FuncResponse
        Try
            stResponse.bStatus = False
            Dim Oclsado As New clsADO
            Dim sql As String = ""
            Dim sUpd As String = ""
            Dim DtUpdateTable As New DataTable

            sql = "SELECT * FROM WithDrawalRequest WITH(NOLOCK) WHERE isProcessed='True' AND isFetched4Updation='False'"
            DtUpdateTable = Oclsado.GetDataTable(sql, LimitConnectionString)

            If Not IsNothing(DtUpdateTable) AndAlso DtUpdateTable.Rows.Count > 0 Then
                stResponse.bStatus = True
                stResponse.oRetObject = DtUpdateTable
                For intU As Integer = 0 To DtUpdateTable.Rows.Count - 1
                    sUpd = "UPDATE WithDrawalRequest SET isFetched4Updation='True' WHERE ReqId=" & CInt(DtUpdateTable.Rows(intU)("ReqId")) & ""
                    Oclsado.ExecuteNonQuery(sUpd, LimitConnectionString)
                Next
            Else
                stResponse.bStatus = False
                stResponse.Msg = "No data"
            End If

        Catch ex As Exception
            ErrorLog(ex)
            stResponse.bStatus = False
            stResponse.Msg = "Error retrieving data"
        End Try
        Return stResponse
    End Function

    ''' <summary>
    ''' Runs Proc_ONLCL for the current local date, passing midnight and 23:59:59 through D2N as
    ''' BigInt bounds; both bounds come from one reading of Date.Now, so the window cannot straddle
    ''' two days.
    ''' </summary>
    Public Function ONLCL() As FuncResponse
        Dim stResponse As New FuncResponse
        Try
            stResponse.bStatus = False
            Dim Oclsado As New clsADO
            Dim dtbl As New DataTable
            Dim sDate, E_Date As Date
            Dim TodaysDate As Date
            TodaysDate = Date.Now()
            sDate = New Date(TodaysDate.Year, TodaysDate.Month, TodaysDate.Day, 0, 0, 0)
            E_Date = New Date(TodaysDate.Year, TodaysDate.Month, TodaysDate.Day, 23, 59, 59)
            Oclsado.BuildNewSQLCommand("Proc_ONLCL")
            Oclsado.AddParameterToSQLCommand(SqlDbType.BigInt, "@StartDate", D2N(sDate), ParameterDirection.Input)
            Oclsado.AddParameterToSQLCommand(SqlDbType.BigInt, "@EndDate", D2N(E_Date), ParameterDirection.Input)
            dtbl = Oclsado.GetDataTableFromSP(LimitConnectionString)
            If Not IsNothing(dtbl) AndAlso dtbl.Rows.Count > 0 Then
                stResponse.bStatus = True
                stResponse.oRetObject = dtbl
            Else
                stResponse.bStatus = False
                stResponse.Msg = "No data"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            stResponse.bStatus = False
            stResponse.Msg = "Error getting file details"
        End Try
        Return stResponse
    End Function

    ''' <summary>
    ''' Same as ONLCL but runs Proc_OFFLCL with the identical day window.
    ''' </summary>
    Public Function OFFLCL() As FuncResponse
        Dim stResponse As New FuncResponse

        Try
            stResponse.bStatus = False
            Dim Oclsado As New clsADO
            Dim dtbl As New DataTable
            Dim sDate, E_Date As Date
            Dim TodaysDate As Date
            TodaysDate = Date.Now()
            sDate = New Date(TodaysDate.Year, TodaysDate.Month, TodaysDate.Day, 0, 0, 0)
            E_Date = New Date(TodaysDate.Year, TodaysDate.Month, TodaysDate.Day, 23, 59, 59)
            Oclsado.BuildNewSQLCommand("Proc_OFFLCL")
            Oclsado.AddParameterToSQLCommand(SqlDbType.BigInt, "@StartDate", D2N(sDate), ParameterDirection.Input)
            Oclsado.AddParameterToSQLCommand(SqlDbType.BigInt, "@EndDate", D2N(E_Date), ParameterDirection.Input)
            dtbl = Oclsado.GetDataTableFromSP(LimitConnectionString)
            If Not IsNothing(dtbl) AndAlso dtbl.Rows.Count > 0 Then
                stResponse.bStatus = True
                stResponse.oRetObject = dtbl
            Else
                stResponse.bStatus = False
                stResponse.Msg = "No data"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            stResponse.bStatus = False
            stResponse.Msg = "Error getting file details"
        End Try
        Return stResponse
    End Function

    ''' <summary>
    ''' Returns every BusinessMaster row unfiltered; an empty table is reported as a failure with a
    ''' message.
    ''' </summary>
    Public Function GETSEGMENTLMT() As FuncResponse
        Dim stResponse As New FuncResponse

        Try
            stResponse.bStatus = False
            Dim Sql As String = ""
            Dim oclsado As New clsADO
            Dim dtSegments As New DataTable

            Sql = "SELECT * FROM BusinessMaster WITH(NOLOCK)"
            dtSegments = oclsado.GetDataTable(Sql, LimitConnectionString)
            If Not IsNothing(dtSegments) AndAlso dtSegments.Rows.Count > 0 Then
                stResponse.bStatus = True
                stResponse.oRetObject = dtSegments
            Else
                stResponse.bStatus = False
                stResponse.Msg = "No details available for segment"
            End If

        Catch ex As Exception
            ErrorLog(ex)
            stResponse.bStatus = False
            stResponse.Msg = "Error fetching segment list"
        End Try
        Return stResponse
    End Function

    ''' <summary>
    ''' Reads requests for one segment from PROC_GETLDDATA and, for each returned row, appends a
    ''' LimitRequestTransaction row with status 10, the request's amount, the trimmed login id and
    ''' the current time through dbo.dton. The inserts run one by one without a shared transaction,
    ''' so an exception part way leaves earlier rows written while the response reports failure and
    ''' carries no table.
    ''' </summary>
    Public Function getLDFileData(ByVal sLoginId As String, ByVal sSegment As String) As FuncResponse

        Dim stResponse As New FuncResponse
        stResponse.bStatus = False


        Try

            Dim Oclsado As New clsADO
            Dim sql As String
            Dim DtLds As New DataTable
            Dim iSrno As Integer
            Dim idx As Integer
            Dim iRequestId As Integer
            Dim sInsert As String

            sql = " SELECT DISTINCT(T.REQID),T.Status,T.UpdatedOn,Segment,C.LDCode,BranchID,ReqAmt,
 CustomerId,B.BankCode,ClientBankAccNo,ChqRefNo FROM (
 SELECT REQID,Status,MAX(UpdatedOn) UpdatedOn FROM LimitRequestTransaction LT WITH(NOLOCK)
 WHERE UpdatedOn IN 
 (SELECT UPDATEDOn FROM LimitRequestTransaction LIN WITH(NOLOCK) WHERE LIN.REQID=LT.REQID
 AND Status IN (7,8)) GROUP BY REQID,Status ) AS T 
 INNER JOIN LimitRequestTransaction LRT  WITH(NOLOCK) ON LRT.REQID=T.REQID 
 INNER JOIN LimitRequest LR WITH(NOLOCK) ON LR.ReqId=T.ReqId 
 INNER JOIN LimitRequestPaymentDetails LP WITH(NOLOCK) ON T.ReqId=LP.ReqId 
 INNER JOIN BankMaster B  WITH(NOLOCK) ON LP.Client_Bank_Name=B.BankName 
 INNER JOIN CompanyBankMaster C  WITH(NOLOCK) ON LP.Comp_Bank_AcNo=C.AccountNumber
 WHERE T.REQID IN (SELECT REQID FROM LimitRequestTransaction LIN  WITH(NOLOCK) WHERE Status=17)
 AND T.Status<>17 
 AND T.REQID NOT IN (SELECT REQID FROM LimitRequestTransaction LIN  WITH(NOLOCK) GROUP BY REQID HAVING MAX(Status)=10 )
 AND T.Status IN (SELECT Status FROM LimitRequestTransaction LI  WITH(NOLOCK) WHERE LI.REQID=T.REQID AND UpdatedON IN 
 (SELECT MAX(UpdatedON) FROM LimitRequestTransaction LIN  WITH(NOLOCK) WHERE LIN.REQID=T.REQID))
"
            Oclsado.BuildNewSQLCommand("PROC_GETLDDATA")
            Oclsado.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", sSegment.Trim, ParameterDirection.Input)
            DtLds = Oclsado.GetDataTableFromSP(LimitConnectionString)
            If Not IsNothing(DtLds) AndAlso DtLds.Rows.Count >= 1 Then

                'insert current date into LimitRequestTransaction to mark as mail sent
                For idx = 0 To DtLds.Rows.Count - 1
                    ' Srno is the highest Srno recorded in LimitRequest for that ReqId and becomes
                    ' the first value of the new transaction row; the insert lists no column
                    ' names, so its values must stay in the table's column order.
                    iSrno = Oclsado.ExecuteScalarQuery("SELECT MAX(Srno) FROM LimitRequest  WITH(NOLOCK) WHERE ReqId=" & CInt(DtLds.Rows(idx)("ReqId")) & "", LimitConnectionString)
                    iRequestId = CInt(DtLds.Rows(idx)("ReqId"))
                    ' Doubling single quotes keeps a login id containing an apostrophe inside its
                    ' SQL string literal.
                    sInsert = "INSERT INTO LimitRequestTransaction VALUES(" & iSrno & "," & CInt(DtLds.Rows(idx)("ReqId")) & ",10," & CDbl(DtLds.Rows(idx)("ReqAmt")) & ",'" & sLoginId.Trim.Replace("'", "''") & "',dbo.dton(GetDate()),'X',0)"
                    Oclsado.ExecuteNonQuery(sInsert, LimitConnectionString)
                Next

                stResponse.oRetObject = DtLds
                stResponse.bStatus = True
            Else
                stResponse.bStatus = False
                stResponse.Msg = " No data available for LD file data"
            End If

        Catch ex As Exception
            ErrorLog(ex)
            stResponse.Msg = " Unable to get LD file data"
        End Try

        Return stResponse
    End Function

    ''' <summary>
    ''' Selects requests whose latest LimitRequestTransaction status is 7 or 8, joined to their
    ''' payment, bank and company bank details. It skips any request that ever reached status 14, 11
    ''' or 17, or whose latest status is 9. Each returned request then gets a status 14 transaction
    ''' row, which by itself keeps that request out of every later call's result.
    ''' </summary>
    Public Function getEXLDFileData(ByVal sLoginId As String) As FuncResponse

        Dim stResponse As New FuncResponse
        stResponse.bStatus = False

        Try

            Dim Oclsado As New clsADO
            Dim sql As String
            Dim DtLds As New DataTable
            Dim iSrno As Integer
            Dim idx As Integer
            Dim iRequestId As Integer
            Dim sInsert As String

            'Modified 03/09/2013 (from 19Aug2013 CDSL and HO INFRA)
            sql = "SELECT T.ReqId,Segment,C.LDCode,BranchID,ReqAmt,CustomerId,B.BankCode,ClientBankAccNo,ChqRefNo,LSM.StatusCode Status  FROM (  SELECT REQID,STATUS FROM LIMITREQUESTTRANSACTION LRTOUT WITH(NOLOCK) 
 WHERE STATUS NOT IN(17,14)  AND STATUS IN(7,8) 
 AND UPDATEDON IN (SELECT MAX(UPDATEDON) FROM LIMITREQUESTTRANSACTION LRTIN  WITH(NOLOCK) WHERE LRTIN.REQID =LRTOUT.REQID)) AS T 
 INNER JOIN LIMITREQUEST LR WITH(NOLOCK) ON LR.REQID = T.REQID 
 INNER JOIN LIMITSTATUSMASTER LSM WITH(NOLOCK) ON LSM.STATUSCODE = T.STATUS 
 INNER JOIN LimitRequestPaymentDetails LP WITH(NOLOCK) ON T.ReqId=LP.ReqId  
  INNER JOIN BankMaster B WITH(NOLOCK) ON LP.Client_Bank_Name=B.BankName  
  INNER JOIN CompanyBankMaster C WITH(NOLOCK) ON LP.Comp_Bank_AcNo=C.AccountNumber  
 WHERE T.REQID NOT IN (SELECT REQID FROM LimitRequestTransaction  WITH(NOLOCK) WHERE Status =14)
 AND T.REQID NOT IN (SELECT REQID FROM LimitRequestTransaction LI  WITH(NOLOCK) WHERE UpdatedOn 
 IN (SELECT MAX(UpdatedOn) FROM LimitRequestTransaction LIN  WITH(NOLOCK) WHERE LIN.REQID=LI.REQID )AND Status=9) 
 AND T.REQID NOT IN (SELECT REQID FROM LimitRequestTransaction  WITH(NOLOCK) WHERE Status=11)
 AND T.REQID NOT IN (SELECT REQID FROM LimitRequestTransaction  WITH(NOLOCK) WHERE Status=17)
"

            ' Unlike getLDFileData, this runs the inline query directly and takes no segment, so
            ' requests from all segments are returned.
            DtLds = Oclsado.GetDataTable(sql, LimitConnectionString)
            If Not IsNothing(DtLds) AndAlso DtLds.Rows.Count >= 1 Then

                'insert current date into LimitRequestTransaction to mark as mail sent
                For idx = 0 To DtLds.Rows.Count - 1
                    iSrno = Oclsado.ExecuteScalarQuery("SELECT MAX(Srno) FROM LimitRequest  WITH(NOLOCK) WHERE ReqId=" & CInt(DtLds.Rows(idx)("ReqId")) & "", LimitConnectionString)
                    iRequestId = CInt(DtLds.Rows(idx)("ReqId"))
                    ' Same insert shape as in getLDFileData, with status 14 in place of 10; if an
                    ' exception stops the loop, requests already given status 14 will not be
                    ' returned again even though this call reports failure.
                    sInsert = "INSERT INTO LimitRequestTransaction VALUES(" & iSrno & "," & CInt(DtLds.Rows(idx)("ReqId")) & ",14," & CDbl(DtLds.Rows(idx)("ReqAmt")) & ",'" & sLoginId.Trim.Replace("'", "''") & "',dbo.dton(GetDate()),'X',0)"
                    Oclsado.ExecuteNonQuery(sInsert, LimitConnectionString)
                Next

                stResponse.oRetObject = DtLds
                stResponse.bStatus = True
            Else
                stResponse.bStatus = False
                stResponse.Msg = " No data available for LD file data"
            End If

        Catch ex As Exception
            ErrorLog(ex)
            stResponse.Msg = " Unable to get LD file data"
        End Try

        Return stResponse
    End Function
    ''' <summary>
    ''' Passes the ArrayList unchanged to g_oClsUserLimit.BUStatus; only exceptions escaping that
    ''' call are turned into the generic failure here.
    ''' </summary>
    Public Function BUStatus(ByVal alData As ArrayList) As FuncResponse
        Dim stResponse As New FuncResponse
        Try
            stResponse = g_oClsUserLimit.BUStatus(alData)
        Catch ex As Exception
            ErrorLog(ex)
            stResponse.bStatus = False
            stResponse.Msg = "Failed to Process Request"
        End Try
        Return stResponse
    End Function
    ''' <summary>
    ''' Same pattern as BUStatus, forwarding the ArrayList to g_oClsUserLimit.BUBouncedChqStatus.
    ''' </summary>
    Public Function BUBouncedChqStatus(ByVal alData As ArrayList) As FuncResponse
        Dim stResponse As New FuncResponse
        Try
            stResponse = g_oClsUserLimit.BUBouncedChqStatus(alData)
        Catch ex As Exception
            ErrorLog(ex)
            stResponse.bStatus = False
            stResponse.Msg = "Failed to Process Request"
        End Try
        Return stResponse
    End Function

End Class
