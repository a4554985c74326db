Imports System.Data.SqlClient
Imports xHawkEyeStructures.clsUtilityStructures
Imports ClassLibrary.mdlCommon

Partial Public Class clsBusLogic
    Inherits clsLimit

#Region "Utility Module"
    Public Function GetGroups(ByVal stGrpReq As AssetUtility) As ClassLibrary.mdlStructure.FuncResponse
        ' Purpose : This Function is Used to Get Groups
        Dim stRetValues As New ClassLibrary.mdlStructure.FuncResponse
        Dim dt As DataTable
        Dim adoPro As ClassLibrary.clsADO
        Dim sqlQuery As String
        Dim Msg As String
        Try

            stRetValues.bStatus = False

            adoPro = New ClassLibrary.clsADO
            sqlQuery = ""
            Msg = ""

            If stGrpReq.GrpId = 0 Then
                sqlQuery = "SELECT GrpId,GrpName FROM Util_GroupMaster WITH (NOLOCK) WHERE ParentGrp IS NULL OR ParentGrp=0"
                Msg = "Groups"
            Else
                sqlQuery = "SELECT GrpId,GrpName FROM Util_GroupMaster WITH (NOLOCK) WHERE ParentGrp ='" & stGrpReq.GrpId & "'"
                Msg = "Sub-Groups"
            End If

            dt = adoPro.GetDataTable(sqlQuery, ConnectionString)

            If Not IsNothing(dt) Then
                If (dt.Rows.Count >= 1) Then

                    stRetValues.bStatus = True
                    stRetValues.Msg = ""

                    stRetValues.oRetObject = dt
                Else
                    stRetValues.Msg = "No " & Msg & " found"
                End If
            Else
                stRetValues.Msg = "Unable to get " & Msg
            End If

        Catch ex As Exception
            ErrorLog(ex)
            stRetValues.bStatus = False
            stRetValues.Msg = "Failed to Process Request"
        End Try
        Return stRetValues
    End Function
    Public Function GetAssetCondtion() As ClassLibrary.mdlStructure.FuncResponse
        ' Purpose : THis Function is Used to Get Asset Conditions
        Dim stRetValues As New ClassLibrary.mdlStructure.FuncResponse
        Dim dt As DataTable
        Dim adoPro As ClassLibrary.clsADO
        Dim sqlQuery As String
        Try

            stRetValues.bStatus = False

            adoPro = New ClassLibrary.clsADO
            sqlQuery = ""

            sqlQuery = "SELECT CondId,condition FROM Util_ConditionMaster WITH (NOLOCK)"

            dt = adoPro.GetDataTable(sqlQuery, ConnectionString)

            If Not IsNothing(dt) Then
                If (dt.Rows.Count >= 1) Then

                    stRetValues.bStatus = True
                    stRetValues.Msg = ""

                    stRetValues.oRetObject = dt
                Else
                    stRetValues.Msg = "No condition Found"
                End If
            Else
                stRetValues.Msg = "Unable to get Asset Conditions"
            End If

        Catch ex As Exception
            ErrorLog(ex)
            stRetValues.bStatus = False
            stRetValues.Msg = "Failed to Process Request"
        End Try
        Return stRetValues
    End Function
    Public Function GetPendingAssets(ByVal sBranchId As String, ByVal isHO As Byte) As ClassLibrary.mdlStructure.FuncResponse
        ' Purpose : This Function is Used to Get Asset which are pending 
        ' For Checker Screen
        Dim stRetValues As New ClassLibrary.mdlStructure.FuncResponse
        Dim dt As DataTable
        Dim adoPro As ClassLibrary.clsADO
        Dim sqlQuery As String
        Try

            stRetValues.bStatus = False

            adoPro = New ClassLibrary.clsADO
            sqlQuery = ""

            sqlQuery = "SELECT AT.AssetId,GM.GrpName Grp,GM1.GrpName SubGrp,AT.Descriptn,AT.Supplier,AT.Make,AT.Qty,AT.Model,AT.MfrSerialNo," & _
                       "CM.Condition,AT.Location,AT.PurchasedOn,AT.BillNo,AT.Notes,AT.WarrDesc,AT.WarrExp,AT.Branch " & _
                       "FROM Util_AssetTransaction AT WITH (NOLOCK) INNER JOIN Util_GroupMaster GM ON GM.GrpId=AT.GrpId INNER JOIN Util_ConditionMaster CM ON CM.CondId=AT.CondId " & _
                       "INNER JOIN Util_GroupMaster GM1 ON GM1.GrpId=AT.subGrpId WHERE StatusId=0"

            'if not ho then maker can only get data of that particular branch only, he cannot get data of other branch
            If isHO = 0 Then
                sqlQuery = sqlQuery & " AND Branch='" & Replace(sBranchId.Trim, "'", "''") & "'"
            End If

            sqlQuery = sqlQuery & " ORDER BY UpdatedOn DESC"

            dt = adoPro.GetDataTable(sqlQuery, ConnectionString)

            If Not IsNothing(dt) Then
                If (dt.Rows.Count >= 1) Then

                    stRetValues.bStatus = True
                    stRetValues.Msg = ""

                    stRetValues.oRetObject = dt
                Else
                    stRetValues.Msg = "No Pending Assets"
                End If
            Else
                stRetValues.Msg = "Unable to get Assets"
            End If

        Catch ex As Exception
            ErrorLog(ex)
            stRetValues.bStatus = False
            stRetValues.Msg = "Failed to Process Request"
        End Try
        Return stRetValues
    End Function
    Public Function SaveAsset(ByVal stAsset As AssetUtility) As ClassLibrary.mdlStructure.FuncResponse
        'Purpose: This Function is used to save an asset request
        Dim stRetvalues As New ClassLibrary.mdlStructure.FuncResponse
        Dim dt As DataTable
        Dim iAssetId As Integer
        Dim adoPro As ClassLibrary.clsADO
        Try

            adoPro = New ClassLibrary.clsADO
            adoPro.BuildNewSQLCommand("Proc_Util_SaveAsset")
            adoPro.AddParameterToSQLCommand(SqlDbType.VarChar, "@AssetId", stAsset.AssetId.Trim, ParameterDirection.Input)
            adoPro.AddParameterToSQLCommand(SqlDbType.VarChar, "@GrpId", stAsset.GrpId, ParameterDirection.Input)
            adoPro.AddParameterToSQLCommand(SqlDbType.VarChar, "@SubGrpId", stAsset.SubGrpId, ParameterDirection.Input)
            adoPro.AddParameterToSQLCommand(SqlDbType.VarChar, "@Descriptn", stAsset.Descriptn.Trim, ParameterDirection.Input)
            adoPro.AddParameterToSQLCommand(SqlDbType.VarChar, "@Supplier", stAsset.Supplier.Trim, ParameterDirection.Input)
            adoPro.AddParameterToSQLCommand(SqlDbType.VarChar, "@Make", stAsset.Make.Trim, ParameterDirection.Input)
            adoPro.AddParameterToSQLCommand(SqlDbType.Int, "@Qty", stAsset.Qty, ParameterDirection.Input)
            adoPro.AddParameterToSQLCommand(SqlDbType.VarChar, "@Model", stAsset.Model.Trim, ParameterDirection.Input)
            adoPro.AddParameterToSQLCommand(SqlDbType.VarChar, "@MfrSerialNo", stAsset.MfrSerialNo.Trim, ParameterDirection.Input)
            adoPro.AddParameterToSQLCommand(SqlDbType.VarChar, "@CondId", stAsset.CondId, ParameterDirection.Input)
            adoPro.AddParameterToSQLCommand(SqlDbType.VarChar, "@Location", stAsset.Location.Trim, ParameterDirection.Input)
            adoPro.AddParameterToSQLCommand(SqlDbType.BigInt, "@PurchasedOn", stAsset.PurchasedOn, ParameterDirection.Input)
            adoPro.AddParameterToSQLCommand(SqlDbType.Int, "@BillNo", stAsset.BillNo, ParameterDirection.Input)
            adoPro.AddParameterToSQLCommand(SqlDbType.VarChar, "@Notes", stAsset.Notes.Trim, ParameterDirection.Input)
            adoPro.AddParameterToSQLCommand(SqlDbType.VarChar, "@WarrDesc", stAsset.WarrDesc.Trim, ParameterDirection.Input)
            adoPro.AddParameterToSQLCommand(SqlDbType.BigInt, "@WarrExp", stAsset.WarrExp, ParameterDirection.Input)
            adoPro.AddParameterToSQLCommand(SqlDbType.VarChar, "@Branch", stAsset.Branch.Trim, ParameterDirection.Input)
            adoPro.AddParameterToSQLCommand(SqlDbType.VarChar, "@EnteredBy", stAsset.Enteredby.Trim, ParameterDirection.Input)

            dt = adoPro.GetDataTableFromSP(ConnectionString)
            iAssetId = 0
            If Not IsNothing(dt) AndAlso dt.Rows.Count >= 1 Then
                stRetvalues.Msg = dt.Rows(0)("Msg")
                iAssetId = dt.Rows(0)("AssetId")
            Else
                stRetvalues.Msg = "Unable to Save Asset"
            End If

            If iAssetId = 0 Then
                stRetvalues.bStatus = False
            Else
                stRetvalues.bStatus = True
            End If
        Catch ex As Exception
            ErrorLog(ex)
            stRetvalues.bStatus = False
            stRetvalues.Msg = "Failed to Process request"
        End Try
        Return stRetvalues
    End Function
    Public Function AccRejAsset(ByVal stAsset As AssetUtility) As ClassLibrary.mdlStructure.FuncResponse
        'Purpose: This Function is used to accept or reject an asset request
        Dim stRetvalues As New ClassLibrary.mdlStructure.FuncResponse
        Dim iStatusID As Integer
        Dim sMsg As String
        Dim sqlQuery As String
        Dim adoPro As ClassLibrary.clsADO
        Try
            iStatusID = stAsset.iStatusID
            sMsg = ""
            sqlQuery = "UPDATE Util_AssetTransaction SET StatusId=" & iStatusID & ",Checkedby='" & Replace(stAsset.Enteredby.Trim, "'", "''") _
                       & "',Checkedon=dbo.dton(getdate()),UpdatedOn=dbo.dton(getdate()) WHERE AssetId='" & Replace(stAsset.AssetId, "'", "''") & "'"
            If iStatusID = 1 Then
                sMsg = "Accept"
            ElseIf iStatusID = 2 Then
                sMsg = "Reject"
            End If

            adoPro = New ClassLibrary.clsADO
            stRetvalues.bStatus = adoPro.ExecuteNonQuery(sqlQuery, ConnectionString)
            If stRetvalues.bStatus Then
                stRetvalues.Msg = "Assset " & sMsg & "ed Successfully"
            Else
                stRetvalues.Msg = "Failed to " & sMsg & " Asset"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            stRetvalues.bStatus = False
            stRetvalues.Msg = "Failed to Process request"
        End Try
        Return stRetvalues
    End Function
    Public Function GetSearchData(ByVal stReportReq As ReportReq) As ClassLibrary.mdlStructure.FuncResponse
        ' Purpose Function is used to get the Rerpots 
        Dim stRetValues As New ClassLibrary.mdlStructure.FuncResponse
        Dim dt As DataTable
        Dim adoPro As ClassLibrary.clsADO
        Dim sqlQuery As String
        Dim Msg As String
        Try

            stRetValues.bStatus = False

            adoPro = New ClassLibrary.clsADO
            sqlQuery = ""
            Msg = ""
            Select Case stReportReq.iReportType

                Case eUtilReportType.P

                    '' Payment
                    sqlQuery = " SELECT PT.PUSrNo,PM.PUtype,PT.PartyName,PT.PUAmount,PT.DtOfPayment,PT.ReqBy " & _
                               " FROM PaymentUtilityTransaction PT WITH (NOLOCK) INNER JOIN PaymentUtilityMaster PM WITH (NOLOCK) ON PT.PUId=PM.PUId WHERE PT.StatusId="
                    sqlQuery = sqlQuery & stReportReq.iStatus

                    ' Search with Valid logic Id with Login id
                    If Not stReportReq.LoginId.Trim = "" AndAlso Not stReportReq.LoginId.Trim = "" Then
                        sqlQuery &= " AND ReqBy='" & Replace(stReportReq.LoginId.Trim, "'", "''") & "' "
                    End If

                    'Condition to Search by Date 
                    If stReportReq.IsSearchByDate = 1 Then
                        sqlQuery = sqlQuery & " AND DtOfPayment Between " & stReportReq.dtFrom & " AND " & stReportReq.dtTo
                    End If
                    Msg = "Payment"

                Case eUtilReportType.C

                    '' Circular
                    sqlQuery = "SELECT CUSrNo,CM.CUType,CUTitle,CUDetails,ISNULL(UpldFileName,'') UpldFileName " & _
                               " FROM Util_CircularTransaction CT WITH(NOLOCK) INNER JOIN Util_CircularMaster CM WITH (NOLOCK)ON CT.CUId =CM.CUId WHERE 1=1 "

                    If Not stReportReq.LoginId.Trim = "" AndAlso Not stReportReq.LoginId.Trim = "" Then
                        sqlQuery &= " AND ReqBy='" & Replace(stReportReq.LoginId.Trim, "'", "''") & "' "
                    End If

                    'Condition to Search by Date 
                    If stReportReq.IsSearchByDate = 1 Then
                        sqlQuery = sqlQuery & " AND ReqOn Between " & stReportReq.dtFrom & " AND " & stReportReq.dtTo
                    End If
                    Msg = "Circular"

                Case eUtilReportType.JV
                    '' JV

                    sqlQuery = "SELECT JT.JVSrNo,JT.ClientCode,JT.DtOfPayment,JT.JVAmount ,JT.JVRemarks,RM.ReasonDesc,JT.CreditFrom,JT.CreditTo " & _
                               "FROM Util_JVTransaction JT WITH (NOLOCK) LEFT JOIN Util_ReasonMaster RM WITH (NOLOCK) ON RM.ReasonId=JT.ReasonId WHERE JT.StatusId="
                    sqlQuery = sqlQuery & stReportReq.iStatus

                    ' Search with Valid logic Id with Login id
                    If Not stReportReq.LoginId.Trim = "" AndAlso Not stReportReq.LoginId.Trim = "" Then
                        sqlQuery &= " AND ReqBy='" & Replace(stReportReq.LoginId.Trim, "'", "''") & "' "
                    End If

                    'Condition to Search by Date 
                    If stReportReq.IsSearchByDate = 1 Then
                        sqlQuery = sqlQuery & " AND DtOfPayment Between " & stReportReq.dtFrom & " AND " & stReportReq.dtTo
                    End If
                    Msg = "JV"


                Case eUtilReportType.J
                    '' Journal
                    sqlQuery = "SELECT JSrNo,CrClient,DbClient,DtJournal,JAmount,JRemarks FROM Util_JournalTransaction WITH (NOLOCK) WHERE StatusId="
                    sqlQuery = sqlQuery & stReportReq.iStatus
                    If Not stReportReq.LoginId.Trim = "" AndAlso Not stReportReq.LoginId.Trim = "" Then
                        sqlQuery &= " AND ReqBy='" & Replace(stReportReq.LoginId.Trim, "'", "''") & "' "
                    End If

                    'Condition to Search by Date 
                    If stReportReq.IsSearchByDate = 1 Then
                        sqlQuery = sqlQuery & " AND DtJournal Between " & stReportReq.dtFrom & " AND " & stReportReq.dtTo
                    End If
                    Msg = "Journal"

                Case eUtilReportType.A

                    '' Assets
                    sqlQuery = "SELECT AT.AssetId,GM.GrpName Grp,GM1.GrpName SubGrp,AT.Descriptn,AT.Supplier,AT.Make,AT.Qty,AT.Model,AT.MfrSerialNo," & _
                                            "CM.Condition,AT.Location,AT.PurchasedOn,AT.BillNo,AT.Notes,AT.WarrDesc,AT.WarrExp,AT.Branch " & _
                                            "FROM Util_AssetTransaction AT WITH (NOLOCK) INNER JOIN Util_GroupMaster GM ON GM.GrpId=AT.GrpId INNER JOIN Util_ConditionMaster CM WITH (NOLOCK) ON CM.CondId=AT.CondId " & _
                                            "INNER JOIN Util_GroupMaster GM1 WITH (NOLOCK) ON GM1.GrpId=AT.subGrpId WHERE StatusId="
                    sqlQuery = sqlQuery & stReportReq.iStatus

                    '' Search with Valid logic Id with Login id
                    If Not stReportReq.LoginId.Trim = "" AndAlso Not stReportReq.LoginId.Trim = "" Then
                        sqlQuery &= " AND branch='" & Replace(stReportReq.LoginId.Trim, "'", "''") & "' "
                    End If

                    'Condition to Search by Date 
                    If stReportReq.IsSearchByDate = 1 Then
                        sqlQuery = sqlQuery & " AND PurchasedOn Between " & stReportReq.dtFrom & " AND " & stReportReq.dtTo
                    End If
                    Msg = "Assets"

                Case eUtilReportType.CMS
                    ' CMS
                    sqlQuery = "SELECT CMSSrNo,CMSBal,CMSAmount,BranchId FROM Util_CMStransaction WITH (NOLOCK) WHERE StatusId="
                    sqlQuery = sqlQuery & stReportReq.iStatus

                    If Not stReportReq.LoginId.Trim = "" AndAlso Not stReportReq.LoginId.Trim = "" Then
                        sqlQuery &= " AND ReqBy='" & Replace(stReportReq.LoginId.Trim, "'", "''") & "' "
                    End If

                    ''Condition to Search by Date 
                    If stReportReq.IsSearchByDate = 1 Then
                        sqlQuery = sqlQuery & " AND ReqOn Between " & stReportReq.dtFrom & " AND " & stReportReq.dtTo
                    End If

                    Msg = "CMS"

                Case eUtilReportType.Voucher
                    '' Voucher
                    sqlQuery = "SELECT ISNULL(VoucherNo,'') VoucherNo,ISNULL(DebitAmt,0) DebitAmt,ISNULL(Expenditure,0) Expenditure " & _
                               ",ISNULL(AccType,0) AccType,ISNULL(Remarks,'') Remarks,ISNULL(EmpCode,'') EmpCode " & _
                               ",ISNULL(Enteredby,'') Enteredby,ISNULL(EnteredOn,0) EnteredOn,ISNULL(BranchId,'') BranchId FROM Util_VoucherTransaction VT WITH (NOLOCK) WHERE StatusId ="
                    sqlQuery = sqlQuery & stReportReq.iStatus

                    If Not stReportReq.LoginId.Trim = "" AndAlso Not stReportReq.LoginId.Trim = "" Then
                        sqlQuery &= " AND BranchId='" & Replace(stReportReq.LoginId.Trim, "'", "''") & "' "
                    End If

                    'Condition to Search by Date 
                    If stReportReq.IsSearchByDate = 1 Then
                        sqlQuery = sqlQuery & " AND EnteredOn Between " & stReportReq.dtFrom & " AND " & stReportReq.dtTo
                    End If

                    Msg = "Voucher"
            End Select

            sqlQuery = sqlQuery & " ORDER BY UpdatedOn DESC"
            dt = adoPro.GetDataTable(sqlQuery, ConnectionString)
            If Not IsNothing(dt) Then
                If (dt.Rows.Count >= 1) Then

                    stRetValues.bStatus = True
                    stRetValues.Msg = ""

                    stRetValues.oRetObject = dt
                Else
                    stRetValues.Msg = "No " & Msg
                End If
            Else
                stRetValues.Msg = "Unable to get " & Msg
            End If

        Catch ex As Exception
            ErrorLog(ex)
            stRetValues.bStatus = False
            stRetValues.Msg = "Failed to Process Request"
        End Try
        Return stRetValues
    End Function
    Public Function Util_GetStatus(ByVal report As eUtilReportType) As ClassLibrary.mdlStructure.FuncResponse
        'Purpose Function is used to get the Statuses
        Dim stRetValues As New ClassLibrary.mdlStructure.FuncResponse
        Dim dt As DataTable
        Dim adoPro As ClassLibrary.clsADO
        Dim sqlQuery As String

        Try

            stRetValues.bStatus = False

            adoPro = New ClassLibrary.clsADO
            sqlQuery = ""

            If report = eUtilReportType.Voucher Then
                sqlQuery = " SELECT StatusId,StatusDesc as Status" & _
                              " FROM Util_StatusMaster WITH (NOLOCK)"
            Else
                sqlQuery = " SELECT StatusId,Status" & _
                              " FROM Util_StatusMaster WITH (NOLOCK)"

            End If
            dt = adoPro.GetDataTable(sqlQuery, ConnectionString)
            If Not IsNothing(dt) Then
                If (dt.Rows.Count >= 1) Then

                    stRetValues.bStatus = True
                    stRetValues.Msg = ""

                    stRetValues.oRetObject = dt
                Else
                    stRetValues.Msg = "No Status"
                End If
            Else
                stRetValues.Msg = "Unable to get status"
            End If

        Catch ex As Exception
            ErrorLog(ex)
            stRetValues.bStatus = False
            stRetValues.Msg = "Failed to Process Request"
        End Try
        Return stRetValues
    End Function


    Public Function GetFields() As ClassLibrary.mdlStructure.FuncResponse
        ' Purpose :  This Function is used to Get required fields
        Dim stRetValues As New ClassLibrary.mdlStructure.FuncResponse
        Dim dt As DataTable
        Dim adoPro As ClassLibrary.clsADO
        Dim sqlQuery As String
        Try

            stRetValues.bStatus = False

            adoPro = New ClassLibrary.clsADO
            sqlQuery = ""

            sqlQuery = " SELECT FieldId,IsReq FROM Util_ReqFields WITH (NOLOCK)"

            dt = adoPro.GetDataTable(sqlQuery, ConnectionString)

            If Not IsNothing(dt) Then
                If (dt.Rows.Count >= 1) Then

                    stRetValues.bStatus = True
                    stRetValues.Msg = ""

                    stRetValues.oRetObject = dt
                Else
                    stRetValues.Msg = "No Field Found"
                End If
            Else
                stRetValues.Msg = "Unable to get Fields"
            End If

        Catch ex As Exception
            ErrorLog(ex)
            stRetValues.bStatus = False
            stRetValues.Msg = "Failed to Process Request"
        End Try
        Return stRetValues
    End Function
    Public Function Util_GetchqImg(ByVal stReportReq As ReportReq) As ClassLibrary.mdlStructure.FuncResponse
        'Purpose: This function is Used to get img of cheque
        Dim stRetvalues As New ClassLibrary.mdlStructure.FuncResponse
        Dim adoPro As ClassLibrary.clsADO
        Dim dt As DataTable
        Dim sqlQuery As String
        Try

            stRetvalues.bStatus = False

            adoPro = New ClassLibrary.clsADO
            sqlQuery = " SELECT iPSrno,ImgData FROM Util_ChqImg WITH (NOLOCK) WHERE iPSrno=" & stReportReq.dtFrom
            dt = adoPro.GetDataTable(sqlQuery, ConnectionString)

            If Not IsNothing(dt) Then
                If (dt.Rows.Count >= 1) Then

                    stRetvalues.bStatus = True
                    stRetvalues.Msg = ""

                    stRetvalues.oRetObject = dt
                Else
                    stRetvalues.Msg = "No Image Found"
                End If
            Else
                stRetvalues.Msg = "Unable to get image"
            End If

        Catch ex As Exception
            ErrorLog(ex)
            stRetvalues.bStatus = False
            stRetvalues.Msg = "Failed to Process Request"
        End Try
        Return stRetvalues
    End Function
#End Region
#Region "CMS"
    Public Function GetCMSReq(ByVal sBranchId As String, ByVal isHO As Byte) As ClassLibrary.mdlStructure.FuncResponse
        'Purpose : To get pending CMS Req
        Dim stRetvalues As New ClassLibrary.mdlStructure.FuncResponse
        Dim dt As DataTable
        Dim adoPro As ClassLibrary.clsADO
        Dim sqlQuery As String
        Try

            stRetvalues.bStatus = False

            adoPro = New ClassLibrary.clsADO
            sqlQuery = "SELECT CMSSrNo,CMSBal,CMSAmount,BranchId FROM Util_CMStransaction WITH (NOLOCK) WHERE StatusId=0"
            If isHO = 0 Then
                sqlQuery = sqlQuery & " AND BranchId='" & Replace(sBranchId.Trim, "'", "''") & "' "
            End If
            dt = adoPro.GetDataTable(sqlQuery, ConnectionString)

            If Not IsNothing(dt) Then
                If (dt.Rows.Count >= 1) Then

                    stRetvalues.bStatus = True
                    stRetvalues.Msg = ""

                    stRetvalues.oRetObject = dt
                Else
                    stRetvalues.Msg = "No Request found"
                End If
            Else
                stRetvalues.Msg = "Unable to get Request"
            End If

        Catch ex As Exception
            ErrorLog(ex)
            stRetvalues.bStatus = False
            stRetvalues.Msg = "Failed to Process Request"
        End Try
        Return stRetvalues
    End Function
    Public Function CMSSaveReq(ByVal stPayUtilStruct As PaymentUtility) As ClassLibrary.mdlStructure.FuncResponse
        'Purpose; To save cms request
        Dim stRetvalues As New ClassLibrary.mdlStructure.FuncResponse
        Dim adoPro As ClassLibrary.clsADO
        Try

            adoPro = New ClassLibrary.clsADO
            adoPro.BuildNewSQLCommand("Proc_Util_SaveCMSReq")

            adoPro.AddParameterToSQLCommand(SqlDbType.BigInt, "@CMSBal", stPayUtilStruct.iPUId, ParameterDirection.Input)
            adoPro.AddParameterToSQLCommand(SqlDbType.BigInt, "@CMSAmount", stPayUtilStruct.PUAmount, ParameterDirection.Input)
            adoPro.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchId", stPayUtilStruct.BranchId.Trim, ParameterDirection.Input)
            adoPro.AddParameterToSQLCommand(SqlDbType.VarChar, "@ReqBy", stPayUtilStruct.ReqBy.Trim, ParameterDirection.Input)

            stRetvalues.bStatus = adoPro.ExecuteStoredProcedure(ConnectionString, Nothing)

            If stRetvalues.bStatus Then
                stRetvalues.Msg = "Request Saved Successfully"
            Else
                stRetvalues.Msg = "Failed to save Request"
            End If


        Catch ex As Exception
            ErrorLog(ex)
            stRetvalues.bStatus = False
            stRetvalues.Msg = "Failed to Process request"
        End Try
        Return stRetvalues
    End Function
#End Region
End Class
