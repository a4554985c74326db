Imports System.Data.SqlClient
Imports xHawkEyeStructures.clsUtilityStructures
Imports xHawkEyeStructures.clsCTCLStructures
Imports ClassLibrary
Imports ClassLibrary.clsADO
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports xHawkEyeStructures
Partial Public Class clsBusLogic
    Inherits clsLimit

#Region "Reject/Accept CMS Transaction"

    Public Function AccRejCMS(ByVal stPayUtilStruct As clsUtilityStructures.PaymentUtility) As mdlStructure.FuncResponse
        Dim oFuncResp As New mdlStructure.FuncResponse
        Try
            Dim iStatus As Integer = stPayUtilStruct.Status
            Dim ssql As String = ""
            Dim SType As String = ""
            ssql = "UPDATE Util_CMStransaction SET StatusId=" & iStatus & ",ClearedBy='" & stPayUtilStruct.ClearedBy.Trim.Replace("'", "''") & "',ClearedOn=dbo.dton(getdate()),UpdatedOn=dbo.dton(getdate()) WHERE CMSSrNo='" & stPayUtilStruct.iPUSrNo & "'"
            If iStatus = 1 Then
                SType = "Accept"
            ElseIf iStatus = 2 Then
                SType = "Reject"
            End If
            Dim objado As New clsADO
            oFuncResp.bStatus = objado.ExecuteNonQuery(ssql, Me.ConnectionString)
            If oFuncResp.bStatus = True Then
                oFuncResp.Msg = "CMS Request " & SType & " Successfully"
            Else
                oFuncResp.Msg = "Failed to " & SType & " CMS Request"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            oFuncResp.bStatus = False
            oFuncResp.Msg = "Failed to Process request"
        End Try
        Return oFuncResp
    End Function

#End Region

#Region "Save Voucher"

    Public Function SaveVoucher(ByVal stVoucher As clsUtilityStructures.VoucherUtility) As mdlStructure.FuncResponse
        Dim oFuncResp As New mdlStructure.FuncResponse
        Try
            Dim objado As New clsADO
            objado.BuildNewSQLCommand("Proc_Util_SaveVoucher")
            objado.AddParameterToSQLCommand(SqlDbType.VarChar, "@VoucherNo", stVoucher.VoucherNo.Trim, ParameterDirection.Input)
            objado.AddParameterToSQLCommand(SqlDbType.Money, "@Amount", stVoucher.Amount, ParameterDirection.Input)
            objado.AddParameterToSQLCommand(SqlDbType.Int, "@ExpendId", stVoucher.ExpenditureId, ParameterDirection.Input)
            objado.AddParameterToSQLCommand(SqlDbType.Int, "@AccTypeId", stVoucher.AccTypeId, ParameterDirection.Input)
            objado.AddParameterToSQLCommand(SqlDbType.VarChar, "@Remarks", stVoucher.Remarks.Trim, ParameterDirection.Input)
            objado.AddParameterToSQLCommand(SqlDbType.VarChar, "@EmpCd", stVoucher.EmpCd.Trim, ParameterDirection.Input)
            objado.AddParameterToSQLCommand(SqlDbType.VarChar, "@Enteredby", stVoucher.Enteredby.Trim, ParameterDirection.Input)
            objado.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchId", stVoucher.Branch.Trim, ParameterDirection.Input)
            objado.AddParameterToSQLCommand(SqlDbType.SmallInt, "@StatusId", stVoucher.iStatusID, ParameterDirection.Input)
            oFuncResp.bStatus = objado.ExecuteStoredProcedure(Me.ConnectionString, Nothing)
            If oFuncResp.bStatus = True Then
                oFuncResp.Msg = "Voucher Entered Successfully"
            Else
                oFuncResp.Msg = "Failed to enter the Voucher"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            oFuncResp.bStatus = False
            oFuncResp.Msg = "Failed to Process request"
        End Try
        Return oFuncResp
    End Function

#End Region

#Region "Get Next Voucher No"

    Public Function GetNextVchr(ByVal sBranch As String) As mdlStructure.FuncResponse
        Dim oFuncResp As New mdlStructure.FuncResponse
        Try
            oFuncResp.bStatus = False
            Dim dt As DataTable
            Dim objado As New clsADO
            objado.BuildNewSQLCommand("PROC_NEXTVOUCHERNO")
            objado.AddParameterToSQLCommand(SqlDbType.VarChar, "@Branch", sBranch.Trim, ParameterDirection.Input)
            dt = objado.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    oFuncResp.bStatus = True
                    oFuncResp.Msg = ""
                    oFuncResp.oRetObject = dt
                Else
                    oFuncResp.Msg = "failed to get next voucher no."
                End If
            Else
                oFuncResp.Msg = "failed to get next voucher no."
            End If
        Catch ex As Exception
            ErrorLog(ex)
            oFuncResp.bStatus = False
            oFuncResp.Msg = "Failed to Process Request"
        End Try
        Return oFuncResp
    End Function

#End Region

#Region "Get Unchecked Vouchers"

    Public Function GetUnCheckedvouchers(ByVal sBranchId As String, ByVal isHO As Byte) As mdlStructure.FuncResponse
        Dim oFuncResp As New mdlStructure.FuncResponse
        Try
            oFuncResp.bStatus = False
            Dim dt As DataTable
            Dim objado As New clsADO
            Dim ssql As String = "SELECT ISNULL(VoucherNo,'') VoucherNo,ISNULL(DebitAmt,0) DebitAmt,ISNULL(Expenditure,0) Expenditure " & _
                ",ISNULL(AccType,0) AccType,ISNULL(Remarks,'') Remarks,ISNULL(EmpCode,'') EmpCode " & _
                ",ISNULL(Enteredby,'') Enteredby,ISNULL(EnteredOn,0) EnteredOn,ISNULL(BranchId,'') BranchId" & _
                " FROM Util_VoucherTransaction VT WITH (NOLOCK) WHERE StatusId = 0"
            If isHO = 0 Then
                ssql = ssql + " AND BranchId='" & sBranchId.Trim.Replace("'", "''") & "'"
            End If
            ssql += " ORDER BY UpdatedOn DESC"
            dt = objado.GetDataTable(ssql, Me.ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    oFuncResp.bStatus = True
                    oFuncResp.Msg = ""
                    oFuncResp.oRetObject = dt
                Else
                    oFuncResp.Msg = "No Pending Vouchers"
                End If
            Else
                oFuncResp.Msg = "Unable to get Vouchers"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            oFuncResp.bStatus = False
            oFuncResp.Msg = "Failed to Process Request"
        End Try
        Return oFuncResp
    End Function

#End Region

#Region "Reject/Accept Vouchers"

    Public Function AccRejVchr(ByVal stVoucher As clsUtilityStructures.VoucherUtility) As mdlStructure.FuncResponse
        Dim oFuncResp As New mdlStructure.FuncResponse
        Try
            Dim iStatus As Integer = stVoucher.iStatusID
            Dim ssql As String = ""
            Dim SType As String = ""
            ssql = "UPDATE Util_VoucherTransaction SET StatusId=" & iStatus & ",CheckedBy='" & stVoucher.Enteredby.Trim.Replace("'", "''") & "',CheckedOn=dbo.dton(getdate()),UpdatedOn=dbo.dton(getdate()) WHERE VoucherNo='" & stVoucher.VoucherNo.Trim.Replace("'", "''") & "'"
            If iStatus = 1 Then
                SType = "Check"
            ElseIf iStatus = 2 Then
                SType = "Reject"
            End If

            Dim objado As New clsADO
            oFuncResp.bStatus = objado.ExecuteNonQuery(ssql, Me.ConnectionString)
            If oFuncResp.bStatus = True Then
                oFuncResp.Msg = "Voucher " & SType & "ed "
            Else
                oFuncResp.Msg = "Failed to " & SType & " Voucher"
            End If

        Catch ex As Exception
            ErrorLog(ex)
            oFuncResp.bStatus = False
            oFuncResp.Msg = "Failed to Process request"
        End Try
        Return oFuncResp
    End Function

#End Region

#Region "Get UserId "

    Public Function GetUserId() As mdlStructure.FuncResponse
        Try
            Dim sSQL As String = ""
            Dim objCLSADO As New clsADO
            Dim oFnRes As New mdlStructure.FuncResponse
            Dim dt As DataTable
            oFnRes.oRetObject = Nothing
            sSQL = "SELECT UserId,segment FROM NEATMaster WITH(NOLOCK) "
            dt = objCLSADO.GetDataTable(sSQL, Me.ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    oFnRes.bStatus = True
                    oFnRes.Msg = ""
                    oFnRes.oRetObject = dt
                Else
                    oFnRes.Msg = "No UserID Details found"
                End If
            Else
                oFnRes.Msg = "Unable to get UserID Details"
            End If
            Return oFnRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process for UserID Request"}
        End Try
    End Function

#End Region

#Region "Get Terminal Id"
    Public Function GetData2Display(ByVal sTerminalID As String) As mdlStructure.FuncResponse
        Try
            Dim sSQL As String = ""
            Dim objCLSADO As New clsADO
            Dim oFnRes As New mdlStructure.FuncResponse
            Dim dt As DataTable
            oFnRes.oRetObject = Nothing
            sSQL = "SELECT * FROM CTCL WITH(NOLOCK) WHERE CtclTerminalID='" & sTerminalID.Trim.Replace("'", "''") & "'"
            dt = objCLSADO.GetDataTable(sSQL, Me.ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    oFnRes.bStatus = True
                    oFnRes.Msg = ""
                    oFnRes.oRetObject = dt
                Else
                    oFnRes.Msg = "No TerminalID Details found "
                End If
            Else
                oFnRes.Msg = "Unable to get TerminalID Details "
            End If

            Return oFnRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process for TerminalID Request"}
        End Try
    End Function
#End Region

#Region "Add CTCL-Save Data For CTCL Activation"

    Public Function GetCTCLActivationData(ByVal ReqData As clsCTCLStructures.stCtclRequest) As mdlStructure.FuncResponse
        Try
            Dim oFuncRes As New mdlStructure.FuncResponse
            Dim objCLSADO As New clsADO
            Dim sSql As String = ""
            sSql = "INSERT INTO CTCL(CTCLData,MarketSegment,NEATUserID,CTCLTerminalId,LoginIdOfCTCL,PurposeOfID, " & _
                    "DateOFActivation,StatusOfOffice,Address1,Address2,Address3,City,PinCode,State,PhoneNo,ModeOFConnectivity," & _
                    "NBTest,RegistrationNo,RefresherCourse,LetterRefernceNo,PersonName,FathersName,DOBOfApprovedPerson,ValidityofTest," & _
                    "MapInNo,PanNo,RelationshipWithMember,SubBrokerRegNo,SubBrokerName) " & _
                    "VALUES('" & ReqData.CtclReqData.CTCLData.Trim.Replace("'", "''") & "','" & _
                    ReqData.CtclReqData.MarketSegment.Trim.Replace("'", "''") & "', '" & _
                    ReqData.CtclReqData.NeatUserID.Trim.Replace("'", "''") & "','" & _
                    ReqData.CtclReqData.TerminalID.Trim.Replace("'", "''") & "','" & _
                    ReqData.CtclReqData.LoginID.Trim.Replace("'", "''") & "','" & _
                    ReqData.CtclReqData.PurposeOfId.Trim.Replace("'", "''") & "','" & _
                    ReqData.CtclReqData.DateOfActivation & "','" & _
                    ReqData.CtclReqData.StatusOfOffice.Trim.Replace("'", "''") & "','" & _
                    ReqData.CtclReqData.Address1.Trim.Replace("'", "''") & "','" & _
                    ReqData.CtclReqData.Address2.Trim.Replace("'", "''") & "','" & _
                    ReqData.CtclReqData.Address3.Trim.Replace("'", "''") & "','" & _
                    ReqData.CtclReqData.City.Trim.Replace("'", "''") & "', " & _
                    ReqData.CtclReqData.Pincode & ",'" & _
                    ReqData.CtclReqData.State.Trim.Replace("'", "''") & "'," & _
                    ReqData.CtclReqData.PhoneNo & ",'" & _
                    ReqData.CtclReqData.ModeOFConnectivity.Trim.Replace("'", "''") & "','" & _
                    ReqData.CtclReqData.NBTest.Trim.Replace("'", "''") & "', '" & _
                    ReqData.CtclReqData.RegistrationNo.Trim.Replace("'", "''") & "'," & _
                    ReqData.CtclReqData.RefresherCourse & ",'" & _
                    ReqData.CtclReqData.LetterRefernceNo.Trim.Replace("'", "''") & "','" & _
                    ReqData.CtclReqData.PersonName.Trim.Replace("'", "''") & "','" & _
                    ReqData.CtclReqData.FathersName.Trim.Replace("'", "''") & "','" & _
                    ReqData.CtclReqData.DOBOfApprovedPerson & "','" & _
                    ReqData.CtclReqData.ValidityOfTest & "','" & _
                    ReqData.CtclReqData.MapInNo.Trim.Replace("'", "''") & "','" & _
                    ReqData.CtclReqData.PanNo.Trim.Replace("'", "''") & "','" & _
                    ReqData.CtclReqData.RelationshipWithMember.Trim.Replace("'", "''") & "','" & _
                    ReqData.CtclReqData.SubBrokerRegNo.Trim.Replace("'", "''") & "','" & _
                    ReqData.CtclReqData.SubBrokerName.Trim.Replace("'", "''") & "')"
            oFuncRes.bStatus = objCLSADO.ExecuteNonQuery(sSql, Me.ConnectionString)
            If oFuncRes.bStatus = True Then
                oFuncRes.Msg = "CTCL Activation Data Saved Successfully"
            ElseIf oFuncRes.bStatus = False Then
                oFuncRes.Msg = "Failed to Save CTCL Activation Data"
            End If
            Return oFuncRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process CTCL Activation Request"}
        End Try
    End Function
#End Region

#Region "Display For Update"
    Public Function GetDisplayData(ByVal oDataRequest As clsCTCLStructures.stDisplayRequest) As mdlStructure.FuncResponse
        Try
            Dim objCLSADO As New clsADO
            Dim oFuncRes As mdlStructure.FuncResponse
            Dim sSql As String = ""
            Dim dt As DataTable
            Dim cmdDisplay As New SqlCommand()
            oFuncRes.oRetObject = Nothing
            sSql = "SELECT * From CTCL WITH(NOLOCK) WHERE "

            If Not oDataRequest.DisplayRqData.MarketSegment.Trim = Nothing Then
                sSql += "MarketSegment IN(" & AddDisplayInListParameters(cmdDisplay, "@MarketSegment", oDataRequest.DisplayRqData.MarketSegment.Trim) & ")"
            End If
            If Not oDataRequest.DisplayRqData.NBTest.Trim = Nothing Then
                If Not oDataRequest.DisplayRqData.MarketSegment.Trim = Nothing Then
                    sSql += "AND "
                End If
                sSql += "NBTest IN(" & AddDisplayInListParameters(cmdDisplay, "@NBTest", oDataRequest.DisplayRqData.NBTest.Trim) & ")"
            End If
            If Not oDataRequest.DisplayRqData.PurposeOfId.Trim = Nothing Then
                If Not oDataRequest.DisplayRqData.MarketSegment.Trim = Nothing Or Not oDataRequest.DisplayRqData.NBTest.Trim = Nothing Then
                    sSql += "AND "
                End If
                sSql += "PurposeOfID IN(" & AddDisplayInListParameters(cmdDisplay, "@PurposeOfId", oDataRequest.DisplayRqData.PurposeOfId.Trim) & ")"
            End If
            If Not oDataRequest.DisplayRqData.DateFrom = Nothing And Not oDataRequest.DisplayRqData.DateTo = Nothing Then
                If Not oDataRequest.DisplayRqData.MarketSegment.Trim = Nothing Or Not oDataRequest.DisplayRqData.NBTest.Trim = Nothing Or Not oDataRequest.DisplayRqData.PurposeOfId.Trim = Nothing Then
                    sSql += "AND "
                End If
                sSql += "DateOfActivation BETWEEN @DateFrom AND @DateTo"
                cmdDisplay.Parameters.AddWithValue("@DateFrom", CStr(oDataRequest.DisplayRqData.DateFrom))
                cmdDisplay.Parameters.AddWithValue("@DateTo", CStr(oDataRequest.DisplayRqData.DateTo))
            End If
            If sSql.EndsWith("WHERE ") Then sSql = sSql.Substring(0, sSql.Length - 6)
            cmdDisplay.CommandText = sSql
            Using cnDisplay As New SqlConnection(Me.ConnectionString)
                cmdDisplay.Connection = cnDisplay
                Using daDisplay As New SqlDataAdapter(cmdDisplay)
                    dt = New DataTable()
                    daDisplay.Fill(dt)
                End Using
            End Using
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    oFuncRes.bStatus = True
                    oFuncRes.Msg = ""
                    oFuncRes.oRetObject = dt
                Else
                    oFuncRes.Msg = "No Display Data found "
                End If
            Else
                oFuncRes.Msg = "Unable to get Data to Display "
            End If
            Return oFuncRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Display Data Request"}
        End Try
    End Function

    Private Function AddDisplayInListParameters(ByVal cmd As SqlCommand, ByVal sPrefix As String, ByVal sList As String) As String
        Dim sItems() As String = sList.Split(","c)
        Dim sNames(sItems.Length - 1) As String
        For iIdx As Integer = 0 To sItems.Length - 1
            Dim sValue As String = sItems(iIdx).Trim
            If sValue.Length >= 2 AndAlso sValue.StartsWith("'") AndAlso sValue.EndsWith("'") Then
                sValue = sValue.Substring(1, sValue.Length - 2).Replace("''", "'")
            End If
            sNames(iIdx) = sPrefix & iIdx.ToString()
            cmd.Parameters.AddWithValue(sNames(iIdx), sValue)
        Next
        Return String.Join(",", sNames)
    End Function

#End Region

#Region "Update CTCL-Ok Button-[Updating Status From 0--->1]"

    Public Function UpdateClient(OUpdate As clsCTCLStructures.stUpdateCTCLReq) As mdlStructure.FuncResponse
        Try
            Dim oFuncRes As New FuncResponse
            Dim objCLSADO As New clsADO
            Dim sSql As String = ""
            Dim i As Integer
            oFuncRes.oRetObject = Nothing
            oFuncRes.bStatus = False
            Dim bAllOk As Boolean = True
            For i = 0 To OUpdate.DisplayUpdateData.Length - 1
                If OUpdate.DisplayUpdateData(i).TerminalID <> Nothing Then
                    sSql = "UPDATE CTCL SET status='1' WHERE ctclterminalid='" & OUpdate.DisplayUpdateData(i).TerminalID.Trim.Replace("'", "''") & "' "
                    bAllOk = objCLSADO.ExecuteNonQuery(sSql, Me.ConnectionString) AndAlso bAllOk
                    oFuncRes.bStatus = bAllOk
                End If
            Next
            Return oFuncRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Display Data Request"}
        End Try
    End Function

#End Region

#Region "SERVICETAXBPP CHECK HOLDING TABLE 26/03/2019"

    Public Function GetLastRateStatus() As mdlStructure.FuncResponse
        Try
            Dim oFuncRes As New mdlStructure.FuncResponse
            Dim dt As DataTable
            Dim sSql As String
            Dim objADO As New clsADO
            oFuncRes.bStatus = False
            sSql = ""
            sSql += " SELECT FileName,Status FROM Holding  WITH(NOLOCK) WHERE TableName IN ('BSEBhav','NSEBhav')"
            dt = objADO.GetDataTable(sSql, Me.ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count = 2 Then
                    oFuncRes.bStatus = True
                    oFuncRes.oRetObject = dt
                Else
                    oFuncRes.bStatus = False
                    oFuncRes.Msg = " No data Found"
                End If
            Else
                oFuncRes.Msg = "Unable to Process For Holding Data"
            End If
            Return oFuncRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Unable to Process For Holding Data"}
        End Try
    End Function

#End Region

#Region "Get Holding Data for Upload"

    Public Function GetDataForUpload() As mdlStructure.FuncResponse
        Try
            Dim oFuncRes As New mdlStructure.FuncResponse
            Dim dt As DataTable
            Dim sSql As String
            Dim objADO As New clsADO
            oFuncRes.bStatus = False
            sSql = ""
            sSql += " SELECT FileName FROM Holding WITH(NOLOCK) WHERE TableName NOT IN ('BSEBhav','NSEBhav') AND Status <> 1"
            dt = objADO.GetDataTable(sSql, Me.ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    oFuncRes.bStatus = True
                    oFuncRes.oRetObject = dt
                Else
                    oFuncRes.bStatus = False
                End If
            Else
                oFuncRes.Msg = "Unable to Process To Fetch Holding Data"
            End If
            Return oFuncRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Unable to Process To Fetch Holding Data"}
        End Try
    End Function

#End Region

#Region "Get Led bal Data"
    Public Function GetLedBalData(ByVal stSendReq As mdlStructures.ClientPosnRequest) As mdlStructure.FuncResponse
        Try
            Dim oFuncRes As New mdlStructure.FuncResponse
            Dim dt As DataTable
            oFuncRes.bStatus = False
            Dim sSP As String = g_SP_PROC_GetLedBalData
            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand(sSP)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stSendReq.ClientCode.Trim, ParameterDirection.Input)
            dt = objADO.GetDataTableFromSP(Me.ConnectionString)
            If Not IsNothing(dt) Then
                oFuncRes.bStatus = True
                oFuncRes.oRetObject = dt
            Else
                oFuncRes.Msg = "Unable to Process For LedgerBalance Data"
            End If
            Return oFuncRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Error to Process For LedgerBalance Data"}
        End Try
    End Function
#End Region

#Region "Get Position Data"

    ''' <summary>
    ''' To fetch Segment EXCH DGCX Data
    ''' </summary>
    Public Function GetAllDGCXEXCHSegment(ByVal stReq As mdlStructures.ClientPosnRequest) As DataTable
        Dim sMSG As String = ""

        Try
            Dim dtPos As DataTable
            Dim objADO As New clsADO
            Dim stFund As New mdlStructure.FuncResponse
            Dim stClientData As New mdlStructures.stClientDetails
            Dim sSP As String = ""


            sSP = "Proc_AllExchSummaryReport"
            objADO.BuildNewSQLCommand(sSP)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)
            dtPos = objADO.GetDataTableFromSP(Me.ConnectionString)

            stFund.bStatus = False
            If Not IsNothing(dtPos) Then
                If dtPos.Rows.Count >= 1 Then
                    stFund.bStatus = True
                    stFund.Msg = ""
                    stClientData.dtClientData = dtPos
                    stFund.oRetObject = stClientData
                Else
                    stFund.Msg = " " & sMSG.Trim & "All Segment EXCH DGCX"
                End If
            Else
                stFund.Msg = " Unable to get " & sMSG.Trim & " All Segment EXCH DGCX."
            End If
            Return dtPos
        Catch ex As Exception
            ErrorLog(ex)
            Dim stFunds As New mdlStructure.FuncResponse
            stFunds.bStatus = False
            stFunds.Msg = " Failed to Process get " & sMSG.Trim & " DGCX Report details."

        End Try
    End Function
#End Region

End Class
