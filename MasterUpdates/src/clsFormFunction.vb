' Reads upload-file definitions from the scrip database and records imported file paths. Both
' methods use stored procedures through clsADO on the shared g_sScripConnStr connection.
Imports ClassLibrary

Public Class clsFormFunction
    ''' <summary>
    ''' Returns one clsUploadData per row of PROC_GetAllScripMasters, in the procedure's row order.
    ''' It returns Nothing when there are no rows or any error occurs, so callers must check for
    ''' Nothing.
    ''' </summary>
    Function PopulateData(ByVal sFileGroup As String, ByVal sSegment As String) As clsUploadData()
        Try
            Dim objADO As New ClassLibrary.clsADO
            objADO.BuildNewSQLCommand("PROC_GetAllScripMasters")
            ' Only the file group is trimmed. The segment is passed as given.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@FileGroup", sFileGroup.Trim, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", sSegment, ParameterDirection.Input)
            Dim objDT As DataTable = objADO.GetDataTableFromSP(g_sScripConnStr)
            If objDT Is Nothing OrElse objDT.Rows.Count <= 0 Then
                PopulateData = Nothing
            Else
                Dim arrData(objDT.Rows.Count - 1) As clsUploadData
                For N As Integer = 0 To objDT.Rows.Count - 1
                    arrData(N) = New clsUploadData
                    ' FileName goes through Update rather than a property assignment.
                    arrData(N).Update(objDT.Rows(N).Item("FileName").ToString())
                    arrData(N).FileType = objDT.Rows(N).Item("FileType").ToString()
                    ' CShort and CBool throw on a null or non-numeric value. That drops the whole
                    ' result to Nothing through the catch, not just the bad row.
                    arrData(N).Segment = CShort(objDT.Rows(N).Item("Segment"))
                    ' TableName is trimmed and upper-cased so later comparisons can ignore case
                    ' and padding.
                    arrData(N).TableName = objDT.Rows(N).Item("TableName").ToString.Trim.ToUpper
                    arrData(N).Description = objDT.Rows(N).Item("Description").ToString
                    arrData(N).Fields = objDT.Rows(N).Item("Fields").ToString
                    arrData(N).IgnoreFirstLine = CBool(objDT.Rows(N).Item("IgnoreFirstLine"))
                    arrData(N).Separator = objDT.Rows(N).Item("Separator").ToString
                    arrData(N).PreSP = objDT.Rows(N).Item("PreSP").ToString
                    arrData(N).PostSP = objDT.Rows(N).Item("PostSP").ToString
                Next
                PopulateData = arrData

            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            PopulateData = Nothing
        End Try
        Return PopulateData
    End Function
    ''' <summary>
    ''' Passes the path, type and group to Proc_UpdateFileImport. Failures are logged and not
    ''' reported to the caller, so it cannot tell whether the update happened.
    ''' </summary>
    Sub UpdateFileNameInDataBase(ByVal sFullpath As String, ByVal sFiletype As String, ByVal sFilegroup As String)
        Try
            Dim objAdoUtils As New ClassLibrary.clsADO
            With objAdoUtils
                .BuildNewSQLCommand("Proc_UpdateFileImport")
                .AddParameterToSQLCommand(SqlDbType.VarChar, "@FullPath", sFullpath, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "@Filetype", sFiletype, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "@Filegroup", sFilegroup, ParameterDirection.Input)
                .ExecuteStoredProcedure(g_sScripConnStr)
            End With
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
End Class
