Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeStructures.clsBLStructure
Imports ClassLibrary.mdlStructure
Imports System.Runtime.CompilerServices

Partial Public Class clsBusLogic
    Inherits clsLimit

    Public Function GetCommITMOTM(stDtDetails As ClientPosnRequest) As DataTable
        Try
            Dim oSQL As New ClassLibrary.clsADO
            Dim dtData As DataTable
            Dim dtRetData As New DataTable
            Dim TotRows As String = ""
            Dim MaximumRows As String = ""
            Dim HaveLimitation As Boolean
            dtData = Nothing


            '31-12-2016 STARTS
            oSQL.BuildNewSQLCommand("PROC_CommodityITMOTM")
            oSQL.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim(), ParameterDirection.Input)
            oSQL.AddParameterToSQLCommand(SqlDbType.Int, "@TickValue", stDtDetails.Filter, ParameterDirection.Input) ' TickValue
            oSQL.AddParameterToSQLCommand(SqlDbType.Int, "@Option", stDtDetails.DataWithZero, ParameterDirection.Input)
            If isParameterExists("PROC_CommodityITMOTM", "@ExpiryOption", ConnectionString) Then
                oSQL.AddParameterToSQLCommand(SqlDbType.Int, "@ExpiryOption", stDtDetails.Filter1, ParameterDirection.Input) 'ExpiryOption
            End If
            oSQL.AddParameterToSQLCommand(SqlDbType.Int, "@Expiry", stDtDetails.Expiry, ParameterDirection.Input)
            oSQL.AddParameterToSQLCommand(SqlDbType.VarChar, "@Exchange", stDtDetails.Segment, ParameterDirection.Input)
            '31-12-2016 ENDS

            dtData = oSQL.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dtData) Then
                Return dtData
            Else
                Return Nothing
            End If

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Dim oResp As New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Online Risk Report Family"}

            Return Nothing
        End Try
    End Function


    Public Function GetPledgeHistory(stDtDetails As ClientPosnRequest) As DataTable
        Try
            Dim oSQL As New ClassLibrary.clsADO
            Dim dtData As DataTable
            Dim dtRetData As New DataTable
            Dim TotRows As String = ""
            Dim MaximumRows As String = ""
            Dim HaveLimitation As Boolean
            dtData = Nothing


            oSQL.BuildNewSQLCommand("PROC_GetPledgeHistData")
            oSQL.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim(), ParameterDirection.Input)
            oSQL.AddParameterToSQLCommand(SqlDbType.VarChar, "@Filter", stDtDetails.DealerID, ParameterDirection.Input)

            dtData = oSQL.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dtData) Then

                Return dtData
            Else
                Return Nothing
            End If

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Dim oResp As New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Online Risk Report"}

            Return Nothing
        End Try
    End Function

    Public Function GetPledgeHistDates(stDtDetails As ClientPosnRequest) As DataTable
        Try
            Dim oSQL As New ClassLibrary.clsADO
            Dim dtData As DataTable
            Dim dtRetData As New DataTable
            Dim TotRows As String = ""
            Dim MaximumRows As String = ""
            Dim HaveLimitation As Boolean
            dtData = Nothing


            oSQL.BuildNewSQLCommand("PROC_GetPledgeHistDates")
            oSQL.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim(), ParameterDirection.Input)

            dtData = oSQL.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dtData) Then

                Return dtData
            Else
                Return Nothing
            End If

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Dim oResp As New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Pledge Historical Dates"}
            Return Nothing
        End Try
    End Function

    Public Function GetPhysicalDelivery(ByVal oClientReq As xHawkEyeStructures.mdlStructures.ClientReq) As ClassLibrary.mdlStructure.FuncResponse
        Try

            Dim oResp As New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False}
            Dim dtData As DataTable
            Dim ErrMsg As String = ""
            Dim oSQL As New ClassLibrary.clsADO

            oSQL.BuildNewSQLCommand("Proc_DispPhysicalDelivery")
            oSQL.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", oClientReq.Loginid.Trim(), ParameterDirection.Input)
            oSQL.AddParameterToSQLCommand(SqlDbType.SmallInt, "@Filter", oClientReq.filter, ParameterDirection.Input)
            dtData = oSQL.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dtData) Then
                If dtData.Rows.Count >= 1 Then
                    oResp.bStatus = True
                    oResp.Msg = ""

                    oResp.oRetObject = dtData
                Else
                    oResp.Msg = "No Data For Physical Delivery"
                End If

            Else
                oResp.Msg = "Unable to get Physical Delivery"
            End If

            Return oResp

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process Physical Delivery"}
        End Try
    End Function

    Public Function PhysicalDeliveryDetails(pClientCode As String, pLoginID As String) As ClassLibrary.mdlStructure.FuncResponse
        Try

            Dim oResp As New FuncResponse
            Dim dtClientDetails As DataTable
            Dim oSQL As New ClassLibrary.clsADO
            Dim stClientDetails As New stClientDetails
            Dim strProcName As String = "Proc_PhysicalDeliveryDetails"
            oSQL.BuildNewSQLCommand(strProcName)
            oSQL.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", pClientCode.Trim, ParameterDirection.Input)
            oSQL.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", pLoginID.Trim, ParameterDirection.Input)
            dtClientDetails = oSQL.GetDataTableFromSP(ConnectionString)
            oResp.bStatus = False
            If Not IsNothing(dtClientDetails) Then
                If dtClientDetails.Rows.Count >= 1 Then
                    oResp.bStatus = True
                    oResp.Msg = ""

                    stClientDetails.dtClientData = dtClientDetails
                    oResp.oRetObject = stClientDetails
                Else
                    oResp.Msg = " Client Position Not found "
                End If

            Else
                oResp.Msg = " Unable to get Client Position Details."
            End If
            oSQL = Nothing

            Return oResp

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Client Position details."}
        End Try
    End Function

    Public Function GetOnlineRiskMonitorDetails(stDtDetails As JmPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim oSQL As New ClassLibrary.clsADO
            Dim dtRetData As New DataTable
            Dim TotRows As String = ""
            Dim MaximumRows As String = ""
            Dim HaveLimitation As Boolean


            Dim oResp As New FuncResponse
            Dim dtClientDetails As DataTable
            Dim stClientDetails As New stClientDetails

            oSQL.BuildNewSQLCommand("PROC_OnlineRiskMonitorDetails")
            oSQL.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim(), ParameterDirection.Input)
            oSQL.AddParameterToSQLCommand(SqlDbType.VarChar, "@Family", stDtDetails.Family.Trim(), ParameterDirection.Input)

            dtClientDetails = oSQL.GetDataTableFromSP(ConnectionString)
            oResp.bStatus = False
            If Not IsNothing(dtClientDetails) Then
                If dtClientDetails.Rows.Count >= 1 Then
                    oResp.bStatus = True
                    oResp.Msg = ""

                    stClientDetails.dtClientData = dtClientDetails
                    oResp.oRetObject = stClientDetails
                Else
                    oResp.Msg = " Position Not found "
                End If

            Else
                oResp.Msg = " Unable to get data."
            End If
            oSQL = Nothing

            Return oResp

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Dim oRes As New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Report"}
            Return Nothing
        End Try
    End Function

    Public Function GetRaldavelNBFCReportUpper(stReq As ClientPosnRequest) As DataTable
        Try
            Dim oResp As New FuncResponse
            Dim dtClientDetails As DataTable
            Dim stClientDetails As New stClientDetails
            Dim oSQL As New ClassLibrary.clsADO

            oSQL.BuildNewSQLCommand("Proc_RaldavelNBFCReport")
            oSQL.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", stReq.LoginID, ParameterDirection.Input)

            dtClientDetails = oSQL.GetDataTableFromSP(ConnectionString)
            oResp.bStatus = False
            If Not IsNothing(dtClientDetails) Then
                If dtClientDetails.Rows.Count >= 1 Then
                    oResp.bStatus = True
                    oResp.Msg = ""
                    oResp.oRetObject = dtClientDetails
                Else
                    oResp.Msg = " NBFC Data Not found "
                End If
            Else
                oResp.Msg = " Unable to get NBFC Data "
            End If
            oSQL = Nothing
            Return dtClientDetails

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Dim oRes As New FuncResponse
            oRes.bStatus = False
            oRes.Msg = " Failed to Process NBFC Data "
            Return Nothing
        End Try
    End Function

    Public Function GetPMLALower(stReq As ClientPosnRequest) As DataTable
        Try
            Dim oResp As New FuncResponse
            Dim dtClientDetails As DataTable
            Dim stClientDetails As New stClientDetails
            Dim oSQL As New ClassLibrary.clsADO

            oSQL.BuildNewSQLCommand("Proc_PMLA1")
            oSQL.AddParameterToSQLCommand(SqlDbType.VarChar, "@clientcode", stReq.ClientCode, ParameterDirection.Input)
            oSQL.AddParameterToSQLCommand(SqlDbType.Int, "@ReportNo", stReq.BranchCode, ParameterDirection.Input)

            dtClientDetails = oSQL.GetDataTableFromSP(ConnectionString)
            oResp.bStatus = False
            If Not IsNothing(dtClientDetails) Then
                If dtClientDetails.Rows.Count >= 1 Then
                    oResp.bStatus = True
                    oResp.Msg = ""

                    oResp.oRetObject = dtClientDetails
                Else
                    oResp.Msg = " PMLA Data Not found "
                End If
            Else
                oResp.Msg = " Unable to get PMLA Data "
            End If
            oSQL = Nothing
            Return dtClientDetails

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Dim oRes As New FuncResponse
            oRes.bStatus = False
            oRes.Msg = " Failed to Process PMLA Data "
            Return Nothing
        End Try
    End Function

    Public Function GetPMLA(stDtDetails As PMLASTR, msgcd As MessageCodes) As DataTable
        Try
            Dim oSQL As New ClassLibrary.clsADO
            Dim dtData, dtPMLA As DataTable
            Dim ProcName As String = "Proc_dspPMLA"

            dtPMLA = New DataTable

            If msgcd = MessageCodes.PMLACLIENTDISPLAYNEW Then
                Dim indofProc As Integer = stDtDetails.QryStr.IndexOf("~")
                If indofProc > 0 Then
                    ProcName = stDtDetails.QryStr.Substring(0, indofProc)
                    stDtDetails.QryStr = stDtDetails.QryStr.Substring(indofProc + 1)
                End If
            End If

            oSQL.BuildNewSQLCommand(ProcName)
            If isParameterExists(ProcName, "@ReportCode", ConnectionString) Then oSQL.AddParameterToSQLCommand(SqlDbType.VarChar, "@ReportCode", stDtDetails.BranchCode, ParameterDirection.Input)
            If isParameterExists(ProcName, "@LoginID", ConnectionString) Then oSQL.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim(), ParameterDirection.Input)
            If msgcd = MessageCodes.PMLACLIENTDISPLAYAMEND AndAlso isParameterExists(ProcName, "@amdFlag", ConnectionString) Then oSQL.AddParameterToSQLCommand(SqlDbType.Int, "@amdFlag", eAMDFlag.PMLA, ParameterDirection.Input)

            Dim fldarr As String() = stDtDetails.QryStr.Split("~")
            If Not IsNothing(fldarr) Then
                For ind = 0 To fldarr.Length - 1

                    Dim fldArrData As String() = fldarr(ind).Split("|")
                    If fldArrData.Length > 1 Then
                        If isParameterExists(ProcName, "@" & fldArrData(0).Replace(" ", ""), ConnectionString) Then oSQL.AddParameterToSQLCommand(SqlDbType.VarChar, "@" & fldArrData(0).Replace(" ", ""), fldArrData(1), ParameterDirection.Input)
                    End If
                Next
            End If

            dtData = oSQL.GetDataTableFromSP(ConnectionString)
            Return dtData

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Dim oResp As New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = "Failed to Process PMLA Client Display Data"}
            Return Nothing
        End Try
    End Function

    Public Function GetRaldavelNBFCReportLower(stReq As ClientPosnRequest) As DataTable
        Try
            Dim oResp As New FuncResponse
            Dim dtClientDetails As DataTable
            Dim stClientDetails As New stClientDetails
            Dim oSQL As New ClassLibrary.clsADO

            oSQL.BuildNewSQLCommand("Proc_RaldavelNBFCReport1")
            oSQL.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", stReq.LoginID, ParameterDirection.Input)

            dtClientDetails = oSQL.GetDataTableFromSP(ConnectionString)
            oResp.bStatus = False
            If Not IsNothing(dtClientDetails) Then
                If dtClientDetails.Rows.Count >= 1 Then
                    oResp.bStatus = True
                    oResp.Msg = ""

                    oResp.oRetObject = dtClientDetails
                Else
                    oResp.Msg = " NBFC Data Not found "
                End If
            Else
                oResp.Msg = " Unable to get NBFC Data "
            End If
            oSQL = Nothing
            Return dtClientDetails

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Dim oRes As New FuncResponse
            oRes.bStatus = False
            oRes.Msg = " Failed to Process NBFC Data "
            Return Nothing
        End Try
    End Function
    Public Function GetDealMoneyReport(stReq As ClientPosnRequest) As DataTable
        Try
            Dim oResp As New FuncResponse
            Dim dtClientDetails As DataTable
            Dim stClientDetails As New stClientDetails
            Dim oSQL As New ClassLibrary.clsADO

            oSQL.BuildNewSQLCommand("Proc_DealMoneyReport")
            oSQL.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", stReq.LoginID, ParameterDirection.Input)

            dtClientDetails = oSQL.GetDataTableFromSP(ConnectionString)
            oResp.bStatus = False
            If Not IsNothing(dtClientDetails) Then
                If dtClientDetails.Rows.Count >= 1 Then
                    oResp.bStatus = True
                    oResp.Msg = ""

                    oResp.oRetObject = dtClientDetails
                Else
                    oResp.Msg = " DealMoney Data Not found "
                End If
            Else
                oResp.Msg = " Unable to get DealMoney Data "
            End If
            oSQL = Nothing
            Return dtClientDetails

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Dim oRes As New FuncResponse
            oRes.bStatus = False
            oRes.Msg = " Failed to Process DealMoney Data "
            Return Nothing
        End Try
    End Function

    Public Function Getsp1(stReq As ClientPosnRequest) As DataTable
        Try
            Dim oResp As New FuncResponse
            Dim dtClientDetails As DataTable
            Dim stClientDetails As New stClientDetails
            Dim oSQL As New ClassLibrary.clsADO

            oSQL.BuildNewSQLCommand("Proc_sp1")
            oSQL.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", stReq.LoginID, ParameterDirection.Input)

            dtClientDetails = oSQL.GetDataTableFromSP(ConnectionString)
            oResp.bStatus = False
            If Not IsNothing(dtClientDetails) Then
                If dtClientDetails.Rows.Count >= 1 Then
                    oResp.bStatus = True
                    oResp.Msg = ""

                    oResp.oRetObject = dtClientDetails
                Else
                    oResp.Msg = " Data Not found "
                End If
            Else
                oResp.Msg = " Unable to get  Data "
            End If
            oSQL = Nothing
            Return dtClientDetails

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Dim oRes As New FuncResponse
            oRes.bStatus = False
            oRes.Msg = " Failed to Process  Data "
            Return Nothing
        End Try
    End Function

    Public Function Getsp2(stReq As ClientPosnRequest) As DataTable
        Try
            Dim oResp As New FuncResponse
            Dim dtClientDetails As DataTable
            Dim stClientDetails As New stClientDetails
            Dim oSQL As New ClassLibrary.clsADO

            oSQL.BuildNewSQLCommand("Proc_sp2")
            oSQL.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", stReq.LoginID, ParameterDirection.Input)

            dtClientDetails = oSQL.GetDataTableFromSP(ConnectionString)
            oResp.bStatus = False
            If Not IsNothing(dtClientDetails) Then
                If dtClientDetails.Rows.Count >= 1 Then
                    oResp.bStatus = True
                    oResp.Msg = ""

                    oResp.oRetObject = dtClientDetails
                Else
                    oResp.Msg = " Data Not found "
                End If
            Else
                oResp.Msg = " Unable to get  Data "
            End If
            oSQL = Nothing
            Return dtClientDetails

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Dim oRes As New FuncResponse
            oRes.bStatus = False
            oRes.Msg = " Failed to Process  Data "
            Return Nothing
        End Try
    End Function

    Public Function Getsp5(ReqStru As ClientPositionDataRequest) As DataTable
        Try
            Dim oResp As New FuncResponse
            Dim dtClientDetails As DataTable
            Dim stClientDetails As New stClientDetails
            Dim oSQL As New ClassLibrary.clsADO

            oSQL.BuildNewSQLCommand("Proc_sp5")
            oSQL.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", ReqStru.LoginID, ParameterDirection.Input)
            oSQL.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", ReqStru.ClientCode, ParameterDirection.Input)

            dtClientDetails = oSQL.GetDataTableFromSP(ConnectionString)
            oResp.bStatus = False
            If Not IsNothing(dtClientDetails) Then
                If dtClientDetails.Rows.Count >= 1 Then
                    oResp.bStatus = True
                    oResp.Msg = ""

                    oResp.oRetObject = dtClientDetails
                Else
                    oResp.Msg = " Data Not found "
                End If
            Else
                oResp.Msg = " Unable to get  Data "
            End If
            oSQL = Nothing
            Return dtClientDetails

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Dim oRes As New FuncResponse
            oRes.bStatus = False
            oRes.Msg = " Failed to Process  Data "
            Return Nothing
        End Try
    End Function

    Public Function Getsp6(stReq As ClientPositionDataRequest) As DataTable
        Try
            Dim oResp As New FuncResponse
            Dim dtClientDetails As DataTable
            Dim stClientDetails As New stClientDetails
            Dim oSQL As New ClassLibrary.clsADO

            oSQL.BuildNewSQLCommand("Proc_sp6")
            oSQL.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", stReq.LoginID, ParameterDirection.Input)
            oSQL.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stReq.ClientCode, ParameterDirection.Input)

            dtClientDetails = oSQL.GetDataTableFromSP(ConnectionString)
            oResp.bStatus = False
            If Not IsNothing(dtClientDetails) Then
                If dtClientDetails.Rows.Count >= 1 Then
                    oResp.bStatus = True
                    oResp.Msg = ""

                    oResp.oRetObject = dtClientDetails
                Else
                    oResp.Msg = " Data Not found "
                End If
            Else
                oResp.Msg = " Unable to get  Data "
            End If
            oSQL = Nothing
            Return dtClientDetails

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Dim oRes As New FuncResponse
            oRes.bStatus = False
            oRes.Msg = " Failed to Process  Data "
            Return Nothing
        End Try
    End Function

    Public Function GetQuavetixreport(stReq As ClientPosnRequest) As DataTable
        Try
            Dim oResp As New FuncResponse
            Dim dtClientDetails As DataTable
            Dim stClientDetails As New stClientDetails
            Dim oSQL As New ClassLibrary.clsADO

            oSQL.BuildNewSQLCommand("Proc_Quavetixreport")
            oSQL.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", stReq.LoginID, ParameterDirection.Input)

            dtClientDetails = oSQL.GetDataTableFromSP(ConnectionString)
            oResp.bStatus = False
            If Not IsNothing(dtClientDetails) Then
                If dtClientDetails.Rows.Count >= 1 Then
                    oResp.bStatus = True
                    oResp.Msg = ""

                    oResp.oRetObject = dtClientDetails
                Else
                    oResp.Msg = " Quavetix Data Not found "
                End If
            Else
                oResp.Msg = " Unable to get Quavetix Data "
            End If
            oSQL = Nothing
            Return dtClientDetails

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Dim oRes As New FuncResponse
            oRes.bStatus = False
            oRes.Msg = " Failed to Process Quavetix Data "
            Return Nothing
        End Try
    End Function

End Class
