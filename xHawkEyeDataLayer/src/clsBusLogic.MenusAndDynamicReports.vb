Imports ClassLibrary
Imports xHawkEyeStructures.mdlStructures

Partial Public Class clsBusLogic
    Inherits clsLimit

    Public Function getScripwiseClientPosition(stReq As ClientPosnRequest) As DataTable
        Try
            Dim clsAD As New clsADO
            Dim FR As New FuncResponse
            Dim stClient As New stClientDetails
            clsAD.BuildNewSQLCommand("proc_ScripwiseClientPosition")

            clsAD.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", stReq.LoginID, ParameterDirection.Input)

            Dim dt As DataTable = clsAD.GetDataTableFromSP(ConnectionString)
            FR.bStatus = False
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    FR.bStatus = True
                    FR.Msg = ""
                    FR.oRetObject = dt
                Else
                    FR.Msg = " ScripwiseClientPosition Data Not found "
                End If
            Else
                FR.Msg = " Unable to get ScripwiseClientPosition Data "
            End If
            clsAD = Nothing
            Return dt
        Catch ex As Exception
            Call ErrorLog(ex)
            Dim FR As New FuncResponse
            FR.bStatus = False
            FR.Msg = " Failed to Process ScripwiseClientPosition Data "
            Return Nothing
        End Try
    End Function

    Public Function GetPMLAReport(stReq As ClientPosnRequest) As DataTable
        Try
            Dim clsAD As New clsADO
            Dim FR As New FuncResponse
            Dim stClient As New stClientDetails
            clsAD.BuildNewSQLCommand("Proc_GetTextBox")

            clsAD.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", stReq.LoginID, ParameterDirection.Input)

            clsAD.AddParameterToSQLCommand(SqlDbType.VarChar, "@Scripname", stReq.ScripName.Trim(), ParameterDirection.Input)

            Dim dt As DataTable = clsAD.GetDataTableFromSP(ConnectionString)
            FR.bStatus = False
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    FR.bStatus = True
                    FR.Msg = ""
                    FR.oRetObject = dt
                Else
                    FR.Msg = " PMLAReport Data Not found "
                End If
            Else
                FR.Msg = " Unable to get PMLAReport Data "
            End If
            clsAD = Nothing
            Return dt
        Catch ex As Exception
            Call ErrorLog(ex)
            Dim FR As New FuncResponse
            FR.bStatus = False
            FR.Msg = " Failed to Process PMLAReport Data "
            Return Nothing
        End Try
    End Function

    Public Function GetMenuNames(sLoginID As String) As DataTable
        Dim sSql As String = "SELECT * FROM MenuTitle WITH(NOLOCK) "
        Try
            Dim dt As DataTable
            Dim clsAD As New clsADO
            clsAD.BuildNewSQLCommand(sSql)
            dt = clsAD.GetDataTable(sSql, ConnectionString)
            If dt.Rows.Count >= 1 Then
                Return dt
            End If
        Catch ex As Exception
            Call ErrorLog(ex)
            Dim FR As New FuncResponse
            FR.bStatus = False
            Return Nothing
        End Try
    End Function

    Public Function AMDEMailSettings(stReq As EmailSettings) As FuncResponse
        Dim FR As New FuncResponse
        Try
            Dim stEmailSettings As New EmailSettings, dt As DataTable
            Dim clsAD As New clsADO
            clsAD.BuildNewSQLCommand("Proc_amdEmailSettings")
            clsAD.AddParameterToSQLCommand(SqlDbType.VarChar, "@EmailIDs", stReq.EmailIDs, ParameterDirection.Input)
            clsAD.AddParameterToSQLCommand(SqlDbType.VarChar, "@CC", stReq.CC, ParameterDirection.Input)
            clsAD.AddParameterToSQLCommand(SqlDbType.VarChar, "@BCC", stReq.BCC, ParameterDirection.Input)
            clsAD.AddParameterToSQLCommand(SqlDbType.VarChar, "@SMTPServer", stReq.SMTPServer, ParameterDirection.Input)
            clsAD.AddParameterToSQLCommand(SqlDbType.Int, "@PORT", stReq.PORT, ParameterDirection.Input)
            clsAD.AddParameterToSQLCommand(SqlDbType.VarChar, "@SenderID", stReq.SenderID, ParameterDirection.Input)
            clsAD.AddParameterToSQLCommand(SqlDbType.VarChar, "@UserName", stReq.UserName, ParameterDirection.Input)
            clsAD.AddParameterToSQLCommand(SqlDbType.VarChar, "@Password", stReq.Password, ParameterDirection.Input)
            clsAD.AddParameterToSQLCommand(SqlDbType.Int, "@DefaultAuth", stReq.DefaultAuth, ParameterDirection.Input)
            clsAD.AddParameterToSQLCommand(SqlDbType.Int, "@SendSecured", stReq.SendSecured, ParameterDirection.Input)
            clsAD.AddParameterToSQLCommand(SqlDbType.VarChar, "@Subject", stReq.Subject, ParameterDirection.Input)
            clsAD.AddParameterToSQLCommand(SqlDbType.VarChar, "@content", stReq.content, ParameterDirection.Input)
            clsAD.AddParameterToSQLCommand(SqlDbType.Int, "@Seg", stReq.Seg, ParameterDirection.Input)
            clsAD.AddParameterToSQLCommand(SqlDbType.Int, "@amdFlag", stReq.AMDFlag, ParameterDirection.Input)

            dt = clsAD.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(dt) Then
                FR.bStatus = True
                FR.oRetObject = dt
            Else
                FR.Msg = " No Data found "
            End If
            clsAD = Nothing
        Catch ex As Exception
            Call ErrorLog(ex)
            FR.bStatus = False
            FR.Msg = " Failed to Process ClientMaster Data "
        End Try
        Return FR
    End Function

    Public Function GetDynamicReport(sLoginID As String) As FuncResponse
        Dim FR As New FuncResponse
        Try
            Dim dtCurrentTable As DataTable
            Dim clsAD As New clsADO
            Dim stClient As New stClientDetails
            clsAD.BuildNewSQLCommand("Proc_DynamicReport")

            clsAD.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", sLoginID, ParameterDirection.Input)
            dtCurrentTable = clsAD.GetDataTableFromSP(ConnectionString)
            FR.bStatus = False
            If Not IsNothing(dtCurrentTable) Then
                If dtCurrentTable.Rows.Count >= 1 Then
                    FR.bStatus = True
                    FR.Msg = ""
                    FR.oRetObject = dtCurrentTable
                Else
                    FR.Msg = " Report Data Not found "
                End If
            Else
                FR.Msg = " Unable to get Report Data "
            End If
            clsAD = Nothing
        Catch ex As Exception
            Call ErrorLog(ex)
            FR.bStatus = False
            FR.Msg = " Failed to Process Report Data "
        End Try
        Return FR
    End Function

    Public Function GetDynamicReport(stDtDetails As ClientDataNEW, ByVal msgcd As MessageCodes) As FuncResponse
        Dim FR As New FuncResponse, dt As DataTable, ID As Integer, sProcedure As String = "Proc_dspPMLA"
        Try
            Dim clsAD As New clsADO, dtSectionGroup As New DataTable
            ID = stDtDetails.ProcName.IndexOf("~")
            If ID > 0 Then
                sProcedure = stDtDetails.ProcName.Substring(0, ID)
                stDtDetails.ProcName = stDtDetails.ProcName.Substring(ID + 1)
            End If
            clsAD.BuildNewSQLCommand(sProcedure)

            Dim Arr() As String, Arr1() As String
            Arr = stDtDetails.ProcName.Split("~"c)
            If Not IsNothing(Arr) Then
                For i As Integer = 0 To Arr.Length - 1
                    Arr1 = Arr(i).Split("|"c)
                    If Arr1.Length > 1 Then
                        If isParameterExists(sProcedure, "@" & Arr1(0).Replace(" ", ""), ConnectionString) Then
                            clsAD.AddParameterToSQLCommand(SqlDbType.VarChar, "@" & Arr1(0).Replace(" ", ""), Arr1(1), ParameterDirection.Input)
                        End If
                    End If
                Next
            End If

            If isParameterExists(sProcedure, "@ReportCode", ConnectionString) Then clsAD.AddParameterToSQLCommand(SqlDbType.VarChar, "@ReportCode", stDtDetails.ReportNo, ParameterDirection.Input)
            If isParameterExists(sProcedure, "@LoginID", ConnectionString) Then clsAD.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim(), ParameterDirection.Input)
            If msgcd = MessageCodes.MSG_UPDATECLIENTMASTER Then
                If isParameterExists(sProcedure, "@amdFlag", ConnectionString) Then clsAD.AddParameterToSQLCommand(SqlDbType.Int, "@amdFlag", eAMDFlag.MODIFY, ParameterDirection.Input)
            End If

            Arr = stDtDetails.QryStr.Split("~"c)
            If Not IsNothing(Arr) Then
                For i As Integer = 0 To Arr.Length - 1
                    Arr1 = Arr(i).Split("|"c)
                    If Arr1.Length > 1 Then
                        If isParameterExists(sProcedure, "@" & Arr1(0).Replace(" ", ""), ConnectionString) Then
                            clsAD.AddParameterToSQLCommand(SqlDbType.VarChar, "@" & Arr1(0).Replace(" ", ""), Arr1(1), ParameterDirection.Input)
                        End If
                    End If
                Next
            End If

            dt = clsAD.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) AndAlso dt.Rows.Count > 0 Then
                FR.bStatus = True
                FR.oRetObject = dt
            Else
                FR.bStatus = False
                FR.Msg = "No data found"
            End If
        Catch ex As Exception
            Call ErrorLog(ex)
            FR.bStatus = False
            FR.Msg = "Failed to Process Report Data"
        End Try
        Return FR
    End Function

End Class
