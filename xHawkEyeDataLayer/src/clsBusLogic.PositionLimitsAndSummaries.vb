Imports xHawkEyeStructures
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public Class clsBusLogic
    Inherits clsLimit
#Region "Variable"


#End Region


#Region "Member Position Limit Settings"

    Function GetTMemberWisePositionLimit(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim ob_clsADO As clsADO
            Dim oRetData As FuncResponse
            Dim dtResponse As DataTable
            oRetData = New FuncResponse

            ob_clsADO = New clsADO
            ob_clsADO.BuildNewSQLCommand(g_SP_Proc_CommodityMemberWisePosnLimit)
            ob_clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, ParameterDirection.Input)
            dtResponse = ob_clsADO.GetDataTableFromSP(ConnectionString)

            oRetData.bStatus = False
            If Not IsNothing(dtResponse) Then
                If dtResponse.Rows.Count >= 1 Then
                    oRetData.bStatus = True
                    oRetData.Msg = ""
                    oRetData.oRetObject = dtResponse
                Else
                    oRetData.bStatus = False
                    oRetData.Msg = "Member Wise Position Limit Data not found "
                End If
            Else
                oRetData.Msg = " Unable to get Member Wise Position Limit Data "
            End If

            Return oRetData
        Catch Ex As Exception
            Call ErrorLog(Ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Member Wise Position Limit Data "}
        End Try
    End Function
#End Region

#Region "Client Position Limit Settings"

    Function CurrGetClientWisePositionLimit(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim ob_clsADO As clsADO
            Dim oRetData As FuncResponse
            Dim dtResponse As DataTable
            oRetData = New FuncResponse

            ob_clsADO = New clsADO
            ob_clsADO.BuildNewSQLCommand(g_SP_Proc_CurrencyClientWisePosnLimit)
            ob_clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, ParameterDirection.Input)
            dtResponse = ob_clsADO.GetDataTableFromSP(ConnectionString)

            oRetData.bStatus = False
            If Not IsNothing(dtResponse) Then
                If dtResponse.Rows.Count >= 1 Then
                    oRetData.bStatus = True
                    oRetData.Msg = ""
                    oRetData.oRetObject = dtResponse
                Else
                    oRetData.bStatus = False
                    oRetData.Msg = "Client Wise Position Limit Data not found "
                End If
            Else
                oRetData.Msg = " Unable to get Client Wise Position Limit Data "
            End If

            Return oRetData
        Catch Ex As Exception
            Call ErrorLog(Ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Client Wise Position Limit Data "}
        End Try
    End Function

    Function CurrGetContractWisePositionLimit(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim ob_clsADO As clsADO
            Dim oRetData As FuncResponse
            Dim dtResponse As DataTable
            oRetData = New FuncResponse

            ob_clsADO = New clsADO
            ob_clsADO.BuildNewSQLCommand(g_SP_Proc_CurrencyContractWisePosnLimit)
            ob_clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, ParameterDirection.Input)
            ob_clsADO.AddParameterToSQLCommand(SqlDbType.SmallInt, "@ClientMember", ReqStru.DataWithZero, ParameterDirection.Input)
            dtResponse = ob_clsADO.GetDataTableFromSP(ConnectionString)

            oRetData.bStatus = False
            If Not IsNothing(dtResponse) Then
                If dtResponse.Rows.Count >= 1 Then
                    oRetData.bStatus = True
                    oRetData.Msg = ""
                    oRetData.oRetObject = dtResponse
                Else
                    oRetData.bStatus = False
                    oRetData.Msg = "Contract Wise Position Limit Data not found "
                End If
            Else
                oRetData.Msg = " Unable to get Contract Wise Position Limit Data "
            End If

            Return oRetData
        Catch Ex As Exception
            Call ErrorLog(Ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Contract Wise Position Limit Data "}
        End Try
    End Function

    Function CurrGetTMemberWisePositionLimit(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim ob_clsADO As clsADO
            Dim oRetData As FuncResponse
            Dim dtResponse As DataTable
            oRetData = New FuncResponse

            ob_clsADO = New clsADO
            ob_clsADO.BuildNewSQLCommand(g_SP_Proc_CurrencyMemberWisePosnLimit)
            ob_clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, ParameterDirection.Input)
            dtResponse = ob_clsADO.GetDataTableFromSP(ConnectionString)

            oRetData.bStatus = False
            If Not IsNothing(dtResponse) Then
                If dtResponse.Rows.Count >= 1 Then
                    oRetData.bStatus = True
                    oRetData.Msg = ""
                    oRetData.oRetObject = dtResponse
                Else
                    oRetData.bStatus = False
                    oRetData.Msg = "Member Wise Position Limit Data not found "
                End If
            Else
                oRetData.Msg = " Unable to get Member Wise Position Limit Data "
            End If

            Return oRetData
        Catch Ex As Exception
            Call ErrorLog(Ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Member Wise Position Limit Data "}
        End Try
    End Function

#End Region

#Region "Summary Report"

    Public Function GetGalroriaSummaryReportData(ByVal ReqStru As ClientPosnRequest) As FuncResponse

        Try

            Dim oRetData As New FuncResponse
            oRetData.bStatus = False
            Dim dTable As DataTable
            Dim ob_clsADO As clsADO
            ob_clsADO = New clsADO
            Dim sFilter As String = ""
            Dim sWhere As String = ""
            Dim sWhereMbrclientSumm As String = ""
            Dim sWhereMbrclientMTM As String = ""

            Dim oMTMFilter As Match = GetSummaryMTMFilter(ReqStru.Series.Trim)
            If ReqStru.Series.Trim <> "" AndAlso Not oMTMFilter.Success Then
                Return New FuncResponse With {.bStatus = False, .Msg = "Invalid MTM Filter For Summary Report"}
            End If
            ' The operator goes into the filter; its figure goes to the procedure as @MTMPerc.
            Dim sMTMFilter As String = oMTMFilter.Groups("op").Value + " @MTMPerc"

            If Not (ReqStru.ClientCode.Trim = "" OrElse ReqStru.Series.Trim = "") Then
                sWhere = " WHERE C.BranchID = '" + ReqStru.ClientCode.Trim.Replace("'", "''") + "'"
                sWhereMbrclientMTM = "AND X.MTMPerc " + sMTMFilter + ""
            ElseIf ReqStru.ClientCode.Trim <> "" AndAlso ReqStru.Series.Trim = "" Then
                sWhere = " WHERE C.BranchID = '" + ReqStru.ClientCode.Trim.Replace("'", "''") + "'"
            ElseIf ReqStru.ClientCode.Trim = "" AndAlso ReqStru.Series.Trim <> "" Then
                sWhereMbrclientMTM = " X.MTMPerc " + sMTMFilter + ""
            End If

            If ReqStru.LoginID.Trim = "" Then
                sWhereMbrclientSumm = ""
            Else
                sWhereMbrclientSumm = " INNER JOIN EntityMaster E  WITH(NOLOCK) ON E.EntityID=T1.ClientCode "
                sWhereMbrclientSumm = sWhereMbrclientSumm & " WHERE ParentID in ( SELECT EntityID FROM EntityMaster WITH(NOLOCK) WHERE backofficelogin LIKE '%\" + ReqStru.LoginID.Trim.Replace("'", "''") + "\%')"
            End If


            ob_clsADO.BuildNewSQLCommand(g_SP_Proc_Shi_SummaryReport)
            ob_clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@SearchByBranch", sWhere.Trim, ParameterDirection.Input)
            ob_clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@SearchByMTMPerc", sWhereMbrclientMTM.Trim, ParameterDirection.Input)
            ob_clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@SearchByLogin", sWhereMbrclientSumm.Trim, ParameterDirection.Input)
            ob_clsADO.AddParameterToSQLCommand(SqlDbType.Float, "@MTMPerc", Val(oMTMFilter.Groups("value").Value), ParameterDirection.Input)
            dTable = ob_clsADO.GetDataTableFromSP(ConnectionString)


            If Not IsNothing(dTable) Then
                If dTable.Rows.Count >= 1 Then

                    oRetData.bStatus = True
                    oRetData.Msg = ""
                    oRetData.oRetObject = dTable

                Else
                    oRetData.Msg = "No Data For Summary  Report"
                End If
            Else
                oRetData.Msg = "Unable to Get Data For Summary Report"
            End If

            Return oRetData
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For Summary Report"}
        End Try
    End Function

    Private Function GetSummaryMTMFilter(ByVal sSeries As String) As Match
        Return Regex.Match(sSeries, "^\s*(?<op><=|>=|<>|!=|=|<|>)\s*(?<value>-?[0-9]+(\.[0-9]+)?)\s*$")
    End Function


    Public Function GlobeM2MReportData(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim ob_clsADO As clsADO
            Dim oRetData As FuncResponse
            Dim dtResponse As DataTable
            oRetData = New FuncResponse
            ob_clsADO = New clsADO
            ob_clsADO.BuildNewSQLCommand(g_SP_PROC_Globe_M2MReport)
            ob_clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", ReqStru.LoginID.Trim, ParameterDirection.Input)
            ob_clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@TrdToday", ReqStru.DataWithZero, ParameterDirection.Input)
            dtResponse = ob_clsADO.GetDataTableFromSP(ConnectionString)
            oRetData.bStatus = False
            If Not IsNothing(dtResponse) Then
                If dtResponse.Rows.Count >= 1 Then
                    oRetData.bStatus = True
                    oRetData.Msg = ""
                    oRetData.oRetObject = dtResponse
                Else
                    oRetData.bStatus = False
                    oRetData.Msg = " No M2M Report Data Not found "
                End If
            Else
                oRetData.Msg = " Unable to get M2M Report details."
            End If
            Return oRetData
        Catch Ex As Exception
            Call ErrorLog(Ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get M2M Report details."}
        End Try

    End Function

    Public Function TMReportData(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim ob_clsADO As clsADO
            Dim oRetData As FuncResponse
            Dim dtResponse As DataTable
            oRetData = New FuncResponse
            ob_clsADO = New clsADO
            ob_clsADO.BuildNewSQLCommand(g_SP_PROC_Globe_TMReport)
            ob_clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", ReqStru.LoginID.Trim, ParameterDirection.Input)
            ob_clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@TrdToday", ReqStru.DataWithZero, ParameterDirection.Input)
            dtResponse = ob_clsADO.GetDataTableFromSP(ConnectionString)
            oRetData.bStatus = False
            If Not IsNothing(dtResponse) Then
                If dtResponse.Rows.Count >= 1 Then
                    oRetData.bStatus = True
                    oRetData.Msg = ""
                    oRetData.oRetObject = dtResponse
                Else
                    oRetData.bStatus = False
                    oRetData.Msg = " No TM Report Data Not found "
                End If
            Else
                oRetData.Msg = " Unable to get TM Report details."
            End If
            Return oRetData
        Catch Ex As Exception
            Call ErrorLog(Ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get TM Report details."}
        End Try
    End Function

    Public Function GlobeCombinedSummaryData(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim ob_clsADO As clsADO
            Dim oRetData As FuncResponse
            Dim dtResponse As DataTable
            oRetData = New FuncResponse
            ob_clsADO = New clsADO

            ob_clsADO.BuildNewSQLCommand(g_SP_PROC_Globe_CombinedSummary)
            ob_clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", ReqStru.LoginID.Trim, ParameterDirection.Input)

            dtResponse = ob_clsADO.GetDataTableFromSP(ConnectionString)

            oRetData.bStatus = False
            If Not IsNothing(dtResponse) Then
                If dtResponse.Rows.Count >= 1 Then
                    oRetData.bStatus = True
                    oRetData.Msg = ""
                    oRetData.oRetObject = dtResponse
                Else
                    oRetData.bStatus = False
                    oRetData.Msg = " No Data found For Combined Summary "
                End If
            Else
                oRetData.Msg = " Unable to get Comnbined Summary details."
            End If
            Return oRetData
        Catch Ex As Exception
            Call ErrorLog(Ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Combined Summary details."}
        End Try
    End Function

    Public Function GlobeExchangeWiseMarginData(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim ob_clsADO As clsADO
            Dim oRetData As FuncResponse
            Dim dtResponse As DataTable
            oRetData = New FuncResponse
            ob_clsADO = New clsADO

            ob_clsADO.BuildNewSQLCommand(g_SP_PROC_Globe_ExchangeWiseMargin)
            ob_clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, ParameterDirection.Input)

            dtResponse = ob_clsADO.GetDataTableFromSP(ConnectionString)

            oRetData.bStatus = False
            If Not IsNothing(dtResponse) Then
                If dtResponse.Rows.Count >= 1 Then
                    oRetData.bStatus = True
                    oRetData.Msg = ""
                    oRetData.oRetObject = dtResponse
                Else
                    oRetData.bStatus = False
                    oRetData.Msg = " No Data found For All Segment Summary"
                End If
            Else
                oRetData.Msg = " Unable to get All Segment Summary"
            End If
            Return oRetData
        Catch Ex As Exception
            Call ErrorLog(Ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get All Segment Summary."}
        End Try

    End Function

    Public Function GlobeSmsReportData(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim ob_clsADO As clsADO
            Dim oRetData As FuncResponse
            Dim dtResponse As DataTable
            oRetData = New FuncResponse
            ob_clsADO = New clsADO
            ob_clsADO.BuildNewSQLCommand(g_SP_PROC_Globe_SmsReport)
            ob_clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, ParameterDirection.Input)
            dtResponse = ob_clsADO.GetDataTableFromSP(ConnectionString)
            oRetData.bStatus = False
            If Not IsNothing(dtResponse) Then
                If dtResponse.Rows.Count >= 1 Then
                    oRetData.bStatus = True
                    oRetData.Msg = ""
                    oRetData.oRetObject = dtResponse
                Else
                    oRetData.bStatus = False
                    oRetData.Msg = " No Data found "
                End If
            Else
                oRetData.Msg = " Unable to get Data"
            End If
            Return oRetData
        Catch Ex As Exception
            Call ErrorLog(Ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process."}
        End Try
    End Function


#End Region


#Region "FNOM2MMargin Report Data"
    Public Function DorlalixSummaryData(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim ob_clsADO As clsADO
            Dim oRetData As FuncResponse
            Dim dtResponse As DataTable
            oRetData = New FuncResponse
            Dim sWhere As String = ""

            ob_clsADO = New clsADO
            ob_clsADO.BuildNewSQLCommand(g_SP_Proc_Dorlalix_Summary)
            ob_clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@sLoginID", ReqStru.LoginID.Trim, ParameterDirection.Input)
            dtResponse = ob_clsADO.GetDataTableFromSP(ConnectionString)
            oRetData.bStatus = False
            If Not IsNothing(dtResponse) Then
                If dtResponse.Rows.Count >= 1 Then
                    oRetData.bStatus = True
                    oRetData.Msg = ""
                    oRetData.oRetObject = dtResponse
                Else
                    oRetData.bStatus = False
                    oRetData.Msg = " No Data found For Dorlalix Summary "
                End If
            Else
                oRetData.Msg = " Unable to get Dorlalix Summary details."
            End If
            Return oRetData
        Catch Ex As Exception
            Call ErrorLog(Ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Dorlalix Summary details."}
        End Try

    End Function

    Public Function GetDorlalixFNOM2MSummaryData(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim ob_clsADO As clsADO
            Dim oRetData As FuncResponse
            Dim dtResponse As DataTable
            oRetData = New FuncResponse
            Dim sWhere As String = ""

            ob_clsADO = New clsADO
            ob_clsADO.BuildNewSQLCommand(g_SP_PROC_Dorlalix_FNOM2MSummary)
            ob_clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, ParameterDirection.Input)
            dtResponse = ob_clsADO.GetDataTableFromSP(ConnectionString)
            oRetData.bStatus = False
            If Not IsNothing(dtResponse) Then
                If dtResponse.Rows.Count >= 1 Then
                    oRetData.bStatus = True
                    oRetData.Msg = ""
                    oRetData.oRetObject = dtResponse
                Else
                    oRetData.bStatus = False
                    oRetData.Msg = " No Data found For FNO M2M Summary "
                End If
            Else
                oRetData.Msg = " Unable to get FNO M2M Summary Data."
            End If
            Return oRetData
        Catch Ex As Exception
            Call ErrorLog(Ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get FNO M2M Summary Data."}
        End Try

    End Function

    Public Function GetKNAFNOM2MSummaryData(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim ob_clsADO As clsADO
            Dim oRetData As FuncResponse
            Dim dtResponse As DataTable
            oRetData = New FuncResponse
            Dim sWhere As String = ""

            ob_clsADO = New clsADO

            ob_clsADO.BuildNewSQLCommand(g_SP_PROC_KYN_FNOM2MSummary)
            ob_clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, ParameterDirection.Input)
            dtResponse = ob_clsADO.GetDataTableFromSP(ConnectionString)
            oRetData.bStatus = False
            If Not IsNothing(dtResponse) Then
                If dtResponse.Rows.Count >= 1 Then
                    oRetData.bStatus = True
                    oRetData.Msg = ""
                    oRetData.oRetObject = dtResponse
                Else
                    oRetData.bStatus = False
                    oRetData.Msg = " No Data found For FNO M2M Summary "
                End If
            Else
                oRetData.Msg = " Unable to get FNO M2M Summary Data."
            End If
            Return oRetData
        Catch Ex As Exception
            Call ErrorLog(Ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get FNO M2M Summary Data."}
        End Try

    End Function
    Public Function GetFNOM2MSummaryNewData(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim ob_clsADO As clsADO
            Dim oRetData As FuncResponse
            Dim dtResponse As DataTable
            oRetData = New FuncResponse
            Dim sWhere As String = ""

            ob_clsADO = New clsADO

            ob_clsADO.BuildNewSQLCommand(g_SP_PROC_KYN_FNOM2MSummary)
            ob_clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, ParameterDirection.Input)
            dtResponse = ob_clsADO.GetDataTableFromSP(ConnectionString)
            oRetData.bStatus = False
            If Not IsNothing(dtResponse) Then
                If dtResponse.Rows.Count >= 1 Then
                    oRetData.bStatus = True
                    oRetData.Msg = ""
                    oRetData.oRetObject = dtResponse
                Else
                    oRetData.bStatus = False
                    oRetData.Msg = " No Data found For GalroFen FNO M2M Summary New "
                End If
            Else
                oRetData.Msg = " Unable to get GalroFen FNO M2M Summary New Data."
            End If
            Return oRetData
        Catch Ex As Exception
            Call ErrorLog(Ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get GalroFen FNO M2M Summary New Data."}
        End Try

    End Function

    Public Function GetDorlalixCombinedReportData(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim ob_clsADO As clsADO
            Dim oRetData As FuncResponse
            Dim dtResponse As DataTable
            oRetData = New FuncResponse
            Dim sWhere As String = ""

            ob_clsADO = New clsADO
            ob_clsADO.BuildNewSQLCommand(g_SP_PROC_Dorlalix_CombinedReport)
            ob_clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, ParameterDirection.Input)
            ob_clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", ReqStru.ClientCode.Trim, ParameterDirection.Input)
            ob_clsADO.AddParameterToSQLCommand(SqlDbType.Int, "@Type", ReqStru.DataWithZero, ParameterDirection.Input)
            ob_clsADO.AddParameterToSQLCommand(SqlDbType.Int, "@Filter", ReqStru.Filter, ParameterDirection.Input)

            dtResponse = ob_clsADO.GetDataTableFromSP(ConnectionString)

            oRetData.bStatus = False
            If Not IsNothing(dtResponse) Then
                If dtResponse.Rows.Count >= 1 Then
                    oRetData.bStatus = True
                    oRetData.Msg = ""
                    oRetData.oRetObject = dtResponse
                Else
                    oRetData.bStatus = False
                    oRetData.Msg = "Combined Report Data not found "
                End If
            Else
                oRetData.Msg = " Unable to get Combined Report Data "
            End If

            Return oRetData
        Catch Ex As Exception
            Call ErrorLog(Ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Combined Report Data "}
        End Try
    End Function
#End Region

End Class
