' Provides the limit data layer's approval, upload and search operations, each returning a
' FuncResponse whose bStatus and Msg report the outcome. Several public methods hand their
' ArrayList straight to the shared g_oClsUserLimit object and turn any exception it throws into a
' logged, generic failure. The withdrawal-request methods work on the WithDrawalRequest table
' directly. POUTUPLD and POUTCOURUPLD unpack POUT batches and send one parameterised UPDATE per
' entry through ExecuteUpdate, while POUTCOURDLD lists processed requests whose PODNO and Vendor
' are still blank. All database work here uses LimitConnectionString.
Imports ClassLibrary
Imports ClassLibrary.clsADO
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports System.Data.SqlClient

Partial Public Class clsLimit

    ''' <summary>
    ''' Pass-through wrapper, the same shape as the other g_oClsUserLimit wrappers below. On success
    ''' the delegate's FuncResponse replaces the local one unchanged. If the call throws, the local
    ''' FuncResponse created just above gets bStatus False and the generic message instead.
    ''' </summary>
    Public Function BULIMIT(alData As ArrayList) As FuncResponse
        Dim mReturn As New FuncResponse
        Try
            mReturn = g_oClsUserLimit.BULIMIT(alData)
        Catch ex As Exception
            ErrorLog(ex)
            mReturn.bStatus = False
            mReturn.Msg = "Failed to Process Request"
        End Try
        Return mReturn
    End Function

    Public Function BUDPExChg(alData As ArrayList) As FuncResponse
        Dim mReturn As New FuncResponse
        Try
            mReturn = g_oClsUserLimit.BUDPExChg(alData)
        Catch ex As Exception
            ErrorLog(ex)
            mReturn.bStatus = False
            mReturn.Msg = "Failed to Process Request"
        End Try
        Return mReturn
    End Function

    Public Function UploadCMLED(ByVal alData As ArrayList) As FuncResponse
        Dim mReturn As New FuncResponse
        Try
            mReturn = g_oClsUserLimit.UploadCMLED(alData)
        Catch ex As Exception
            ErrorLog(ex)
            mReturn.bStatus = False
            mReturn.Msg = "Failed to Process Request"
        End Try
        Return mReturn
    End Function

    ''' <summary>
    ''' Updates one WithDrawalRequest row, matched by ReqID, for each POUTData entry with a
    ''' non-blank ClientCode. It overwrites customer, segment, approved amount, payment option,
    ''' upper-cased status, PODNO and vendor. Each update runs on its own connection, so rows
    ''' written before a later failure stay written.
    ''' </summary>
    Public Function POUTUPLD(ByVal alData As ArrayList) As FuncResponse
        Dim mReturn As New FuncResponse
        Try
            mReturn.bStatus = False
            Dim oClsPOUTData As New xHawkEyeStructures.clsLimit.POUT
            Dim oClsADO As New clsADO
            Dim sSQL As String = ""
            Dim bFlag As Boolean = False
            Dim bFailed As Boolean = False

            ' Every alData item must be a POUT. A different type makes CType throw, which ends in
            ' the Catch with "Error uploading data" after any earlier rows were already updated.
            For k = 0 To alData.Count - 1
                oClsPOUTData = CType(alData.Item(k), xHawkEyeStructures.clsLimit.POUT)
                For i As Integer = 0 To oClsPOUTData.POUTData.GetUpperBound(0)
                    ' Entries with a blank ClientCode are skipped and do not count as failures.
                    If oClsPOUTData.POUTData(i).ClientCode.Trim <> "" Then
                        sSQL = "UPDATE WithDrawalRequest SET CustomerId=@CustomerId" &
                            ",Segment=@Segment" &
                            ",ApprovedAmount=@ApprovedAmount" &
                            ",PaymentOption=@PaymentOption" &
                            ",Status=@Status" &
                            ",PODNO=@PODNO" &
                            ",Vendor=@Vendor" &
                            " WHERE ReqId=@ReqId "
                        ' bFlag is overwritten on every row, and bFailed keeps any row that failed. If
                        ' no row qualifies, bFlag stays False.
                        bFlag = ExecuteUpdate(sSQL,
                            New SqlParameter("@CustomerId", oClsPOUTData.POUTData(i).ClientCode.Trim),
                            New SqlParameter("@Segment", oClsPOUTData.POUTData(i).Segment.Trim),
                            New SqlParameter("@ApprovedAmount", oClsPOUTData.POUTData(i).Amount),
                            New SqlParameter("@PaymentOption", oClsPOUTData.POUTData(i).PayMod.Trim),
                            New SqlParameter("@Status", oClsPOUTData.POUTData(i).Status.Trim.ToUpper),
                            New SqlParameter("@PODNO", oClsPOUTData.POUTData(i).PODNO.Trim),
                            New SqlParameter("@Vendor", oClsPOUTData.POUTData(i).VENDOR.Trim),
                            New SqlParameter("@ReqId", oClsPOUTData.POUTData(i).ReqID))
                        If Not bFlag Then bFailed = True
                    End If
                Next
            Next

            ' Example: three qualifying rows where the second fails leaves bFlag True from the
            ' third and bFailed True, giving "Uploaded failed". No qualifying rows also gives
            ' "Uploaded failed". Both branches set bStatus True, so only Msg tells the caller
            ' whether the batch worked; bStatus is False only when an exception reaches the Catch.
            If bFlag = True And Not bFailed Then
                mReturn.bStatus = True
                mReturn.Msg = "Uploaded successfully"
            Else
                mReturn.bStatus = True
                mReturn.Msg = "Uploaded failed"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            mReturn.bStatus = False
            mReturn.Msg = "Error uploading data"
        End Try
        Return mReturn
    End Function

    ''' <summary>
    ''' Returns processed withdrawal requests whose PODNO and Vendor are both empty strings. In SQL,
    ''' rows holding NULL in either column do not match the = '' tests. NOLOCK lets the read see
    ''' uncommitted rows.
    ''' </summary>
    Public Function POUTCOURDLD() As FuncResponse
        Dim mReturn As New FuncResponse
        Try
            mReturn.bStatus = False
            Dim oClsADO As New clsADO
            Dim sSQL As String = ""
            Dim sFilter As String = ""
            Dim dt As New DataTable
            sSQL = "SELECT * FROM WithDrawalRequest  WITH(NOLOCK) WHERE isProcessed='True' AND PODNO='' AND Vendor=''"
            dt = oClsADO.GetDataTable(sSQL, Me.LimitConnectionString)
            ' A Nothing table and an empty table both give bStatus False with "No data" and no
            ' oRetObject, which the caller can tell apart from the "Error retrieving data" case.
            If Not IsNothing(dt) AndAlso dt.Rows.Count > 0 Then
                mReturn.bStatus = True
                mReturn.oRetObject = dt
            Else
                mReturn.bStatus = False
                mReturn.Msg = "No data"
            End If

        Catch ex As Exception
            ErrorLog(ex)
            mReturn.bStatus = False
            mReturn.Msg = "Error retrieving data"
        End Try
        Return mReturn
    End Function

    ''' <summary>
    ''' Same batch loop and result reporting as POUTUPLD, but it writes only PODNO and Vendor for
    ''' each ReqID. Entries are still filtered on a non-blank ClientCode even though that value is
    ''' not written.
    ''' </summary>
    Public Function POUTCOURUPLD(ByVal alData As ArrayList) As FuncResponse
        Dim mReturn As New FuncResponse
        Try
            mReturn.bStatus = False
            Dim oClsPOUTData As New xHawkEyeStructures.clsLimit.POUT
            Dim oClsADO As New clsADO
            Dim sSQL As String = ""
            Dim bFlag As Boolean = False
            Dim bFailed As Boolean = False

            For k = 0 To alData.Count - 1
                oClsPOUTData = CType(alData.Item(k), xHawkEyeStructures.clsLimit.POUT)
                For i As Integer = 0 To oClsPOUTData.POUTData.GetUpperBound(0)
                    If oClsPOUTData.POUTData(i).ClientCode.Trim <> "" Then
                        sSQL = "UPDATE WithDrawalRequest SET PODNO=@PODNO" &
                            ",Vendor=@Vendor" &
                            " WHERE ReqId=@ReqId "
                        bFlag = ExecuteUpdate(sSQL,
                            New SqlParameter("@PODNO", oClsPOUTData.POUTData(i).PODNO.Trim),
                            New SqlParameter("@Vendor", oClsPOUTData.POUTData(i).VENDOR.Trim),
                            New SqlParameter("@ReqId", oClsPOUTData.POUTData(i).ReqID))
                        If Not bFlag Then bFailed = True
                    End If
                Next
            Next

            If bFlag = True And Not bFailed Then
                mReturn.bStatus = True
                mReturn.Msg = "Uploaded successfully"
            Else
                mReturn.bStatus = True
                mReturn.Msg = "Uploaded failed"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            mReturn.bStatus = False
            mReturn.Msg = "Error uploading data"
        End Try
        Return mReturn
    End Function

    ''' <summary>
    ''' Opens a fresh connection for each statement and disposes it through Using. It returns True
    ''' once ExecuteNonQuery completes, even when the WHERE matches no row, so an unknown ReqId
    ''' counts as success. Any exception is logged and becomes False, so callers never see it.
    ''' </summary>
    Private Function ExecuteUpdate(ByVal sSQL As String, ByVal ParamArray aParams() As SqlParameter) As Boolean
        Try
            Using oConn As New SqlConnection(Me.LimitConnectionString)
                Using oCmd As New SqlCommand(sSQL, oConn)
                    oCmd.Parameters.AddRange(aParams)
                    oConn.Open()
                    oCmd.ExecuteNonQuery()
                End Using
            End Using
            Return True
        Catch ex As Exception
            ErrorLog(ex)
            Return False
        End Try
    End Function

    Public Function LimitApproval(ByVal alApp As ArrayList) As FuncResponse
        Dim mReturn As New FuncResponse
        Try
            mReturn = g_oClsUserLimit.LimitApproval(alApp)
        Catch ex As Exception
            ErrorLog(ex)
            mReturn.bStatus = False
            mReturn.Msg = "Failed to Process Request"
        End Try
        Return mReturn
    End Function

    Public Function LimitUpdateRMS(ByVal alApp As ArrayList) As FuncResponse
        Dim mReturn As New FuncResponse
        Try
            mReturn = g_oClsUserLimit.LimitUpdateRMS(alApp)
        Catch ex As Exception
            ErrorLog(ex)
            mReturn.bStatus = False
            mReturn.Msg = "Failed to Process Request"
        End Try
        Return mReturn
    End Function

    Public Function LimitUpdateAcc(ByVal alData As ArrayList) As FuncResponse
        Dim mReturn As New FuncResponse
        Try
            mReturn = g_oClsUserLimit.LimitUpdateAcc(alData)
        Catch ex As Exception
            ErrorLog(ex)
            mReturn.bStatus = False
            mReturn.Msg = "Failed to Process Request"
        End Try
        Return mReturn
    End Function
    ''' <summary>
    ''' Scores a login by substring matches in EntityMaster: 2 if some row's Lineage contains
    ''' LoginID, plus 1 if some row's BackOfficeLogin contains it. The result is 0 to 3; for
    ''' example, a login found in both columns returns 3.
    ''' </summary>
    Private Function Lineagefinder(ByVal LoginID As String) As Int16
        Try
            Dim dtBackOfficeLogin, dtLinLogin As DataTable
            Dim oclsADO As New clsADO
            Dim RCbolin, RCbo As Int32
            ' The constant RC column carries the weight from the query itself. Single quotes in
            ' LoginID are doubled so the value stays inside the string literal.
            Dim sSQL As String = "SELECT TOP 1 *,2 RC FROM EntityMaster WITH(NOLOCK) WHERE Lineage Like '%" & LoginID.Trim.Replace("'", "''") & "%'"
            dtLinLogin = oclsADO.GetDataTable(sSQL, Me.LimitConnectionString)
            ' A query that returns no row adds nothing. On any other error the Catch only logs, so
            ' the function then returns 0.
            RCbolin = If(dtLinLogin.Rows.Count > 0, CInt(dtLinLogin.Rows(0).Item("RC")), 0)
            sSQL = "SELECT TOP 1 *,1 RC FROM EntityMaster WITH(NOLOCK) WHERE BackOfficeLogin Like '%" & LoginID.Trim.Replace("'", "''") & "%'"
            dtBackOfficeLogin = oclsADO.GetDataTable(sSQL, Me.LimitConnectionString)
            RCbo = If(dtBackOfficeLogin.Rows.Count > 0, CInt(dtBackOfficeLogin.Rows(0).Item("RC")), 0)
            Return RCbolin + RCbo
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Runs Proc_FetchLimitRequest with every filter field from the search request, trimming the
    ''' string fields first. A Nothing string field makes Trim throw, which returns "Failed to
    ''' Process Request".
    ''' </summary>
    Public Function FetchLimitRequest(oSearchRequest As xHawkEyeStructures.clsLimit.SearchLimitRequest) As FuncResponse
        Dim oResponse As New FuncResponse
        Dim DynamicQuery As String = ""
        Try
            oResponse.bStatus = False
            Dim oADO As New ClassLibrary.clsADO
            Dim dtReqDetail As DataTable = Nothing
            Dim GetBranchid As String = GetBranchIDFORLogin(oSearchRequest.LoginID.Trim)
            oADO.BuildNewSQLCommand("Proc_FetchLimitRequest")
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", oSearchRequest.LoginID.Trim, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BRANCHIDCOND", oSearchRequest.BranchID.Trim, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.Bit, "@bDate", oSearchRequest.bDate, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.DateTime, "@FromDate", oSearchRequest.FromDate, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.DateTime, "@ToDate", oSearchRequest.ToDate, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Status", oSearchRequest.Status.Trim, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ProdType", oSearchRequest.ProdType.Trim, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@PayMode", oSearchRequest.PayMode.Trim, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@CustId", oSearchRequest.CustId.Trim, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.Decimal, "@AmtGreaterThan", oSearchRequest.AmtGreaterThan, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.Decimal, "@AmtLessThan", oSearchRequest.AmtLessThan, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ChqRefNo", oSearchRequest.ChqRefNo.Trim, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", oSearchRequest.Segment.Trim, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BankName", oSearchRequest.BankName.Trim, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.Int, "@ShowAll", oSearchRequest.bAll, ParameterDirection.Input)

            ' The command and parameters built on oADO above are executed here against
            ' LimitConnectionString.
            dtReqDetail = oADO.GetDataTableFromSP(LimitConnectionString)

            ' No rows or a Nothing table gives bStatus False with "No Details" and no oRetObject.
            If Not IsNothing(dtReqDetail) AndAlso dtReqDetail.Rows.Count > 0 Then
                oResponse.bStatus = True
                oResponse.Msg = ""
                oResponse.oRetObject = dtReqDetail
            Else
                oResponse.Msg = "No Details"
            End If

            Return oResponse
        Catch ex As Exception
            ErrorLog(ex)
            oResponse.bStatus = False
            oResponse.Msg = "Failed to Process Request"
            Return oResponse
        End Try
    End Function

    ''' <summary>
    ''' Looks up the BRANCHID of the first LOGINMASTER row whose LOGINID equals sLoginID exactly.
    ''' This method does not trim its input. It returns "" when no row is found or on any error.
    ''' </summary>
    Private Function GetBranchIDFORLogin(sLoginID As String) As String
        Try
            Dim dtLoginDetail As DataTable
            Dim oclsADO As clsADO
            Dim sBranchID As String

            sBranchID = ""
            oclsADO = New clsADO()

            Dim sSQL As String = "SELECT BRANCHID FROM LOGINMASTER  WITH(NOLOCK) WHERE LOGINID ='" & Replace(sLoginID, "'", "''") & "'"
            dtLoginDetail = oclsADO.GetDataTable(sSQL, LimitConnectionString)
            If Not IsNothing(dtLoginDetail) Then
                If dtLoginDetail.Rows.Count >= 1 Then
                    ' The implicit conversion of the cell to String throws if BranchID is DBNull.
                    ' The Catch then logs it and returns "".
                    sBranchID = dtLoginDetail.Rows(0).Item("BranchID")
                End If
            End If
            Return sBranchID
        Catch ex As Exception
            ErrorLog(ex)
            Return ""
        End Try
    End Function

End Class
